''' <summary>
''' Elemento a contatto con il terreno (UNI EN ISO 13370): pavimento, pavimento sospeso o muro.
''' P perimetro [m], Z profondità sotto il terreno [m], H altezza fuori terra [m], D spessore
''' equivalente [m], U trasmittanza dell'elemento e Ub quella verso il terreno [W/m²K], Chi
''' capacità areica [kJ/m²K], Alpha coefficiente di assorbimento solare, Spess [m], Area [m²].
''' Archivio: tabella terraElem (ID, IDterr, tipoPar, ...) creata da ClsTerra; tipoPar -1
''' pavimento sospeso, 0 pavimento, 1..n muri.
''' </summary>
Public Class ClsElemTerra
    Public Property Descr As String = ""
    Public Property Spess As Double
    Public Property Chi As Double
    Public Property U As Double
    Public Property Area As Double
    Public Property P As Double
    Public Property Z As Double
    Public Property H As Double
    Public Property D As Double
    Public Property Ub As Double
    Public Property Alpha As Double = 0.6

    Public Function Clone() As ClsElemTerra
        Return New ClsElemTerra With {.Descr = Descr, .Spess = Spess, .Chi = Chi, .U = U, .Area = Area, .P = P, .Z = Z,
            .H = H, .D = D, .Ub = Ub, .Alpha = Alpha}
    End Function

    ''' <summary>
    ''' Prende descrizione, spessore, U, capacità areica interna e assorbimento della finitura
    ''' esterna dalla struttura, con i valori che ha già calcolato.
    ''' </summary>
    Public Sub FromPar(par As ClsPareteTermica)
        Descr = par.Descr
        Spess = par.Spess
        U = par.U
        Chi = par.ChiInt
        Alpha = par.SupEst.Alpha
    End Sub

    Public Sub Apri(cnn As OleDb.OleDbConnection, ID As Integer, IDterr As Integer, tipoPar As Integer)
        ApriDb(New OleDb.OleDbCommand("", cnn), ID, IDterr, tipoPar)
    End Sub

    Public Sub Apri(cnn As SQLite.SQLiteConnection, ID As Integer, IDterr As Integer, tipoPar As Integer)
        ApriDb(New SQLite.SQLiteCommand("", cnn), ID, IDterr, tipoPar)
    End Sub

    ''' <summary>
    ''' Con IDterr 0 la riga è cercata per ID e tipoPar, come fa ClsTerra.Apri. Senza riga
    ''' l'elemento resta com'è; senza la colonna Alpha resta il valore attuale.
    ''' </summary>
    Private Sub ApriDb(cmd As IDbCommand, ID As Integer, IDterr As Integer, tipoPar As Integer)
        If IDterr > 0 Then
            cmd.CommandText = "SELECT * FROM terraElem WHERE ID=? AND tipoPar=? AND IDterr=?"
            AggiungiPar(cmd, ID, tipoPar, IDterr)
        Else
            cmd.CommandText = "SELECT * FROM terraElem WHERE ID=? AND tipoPar=?"
            AggiungiPar(cmd, ID, tipoPar)
        End If
        Dim DR As IDataReader = cmd.ExecuteReader()
        If DR.Read() Then
            Descr = DR("descr").ToString
            Spess = CDbl(DR("spess"))
            Chi = CDbl(DR("chi"))
            U = CDbl(DR("U"))
            Area = CDbl(DR("area"))
            P = CDbl(DR("P"))
            Z = CDbl(DR("Z"))
            H = CDbl(DR("H"))
            Try : Alpha = CDbl(DR("Alpha")) : Catch : End Try
        End If
        DR.Close()
    End Sub

    Public Sub Salva(cnn As OleDb.OleDbConnection, ID As Integer, IDterr As Integer, tipoPar As Integer)
        SalvaDb(New OleDb.OleDbCommand("", cnn), ID, IDterr, tipoPar)
    End Sub

    Public Sub Salva(cnn As SQLite.SQLiteConnection, ID As Integer, IDterr As Integer, tipoPar As Integer)
        SalvaDb(New SQLite.SQLiteCommand("", cnn), ID, IDterr, tipoPar)
    End Sub

    ''' <summary>
    ''' Sostituisce la riga dell'elemento (stessi ID, IDterr e tipoPar): ClsTerra.Salva cancella
    ''' solo la propria riga di terra.
    ''' </summary>
    Private Sub SalvaDb(cmd As IDbCommand, ID As Integer, IDterr As Integer, tipoPar As Integer)
        cmd.CommandText = "DELETE FROM terraElem WHERE ID=? AND IDterr=? AND tipoPar=?"
        AggiungiPar(cmd, ID, IDterr, tipoPar)
        cmd.ExecuteNonQuery()
        cmd.Parameters.Clear()
        cmd.CommandText = "INSERT INTO terraElem (ID, IDterr, tipoPar, descr, spess, chi, U, area, P, Z, H, Alpha) VALUES (?,?,?,?,?,?,?,?,?,?,?,?)"
        AggiungiPar(cmd, ID, IDterr, tipoPar, If(Descr, ""), Spess, Chi, U, Area, P, Z, H, Alpha)
        cmd.ExecuteNonQuery()
    End Sub

End Class
