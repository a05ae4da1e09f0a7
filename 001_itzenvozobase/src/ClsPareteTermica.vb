''' <summary>
''' Elemento opaco a strati con le grandezze termiche: resistenze superficiali Rsi e Rse
''' [m²K/W], trasmittanza U [W/m²K] secondo UNI EN ISO 6946, trasmittanza periodica Yie [W/m²K]
''' e capacità areica interna ChiInt [kJ/m²K] (UNI EN ISO 13786, valori memorizzati), finitura
''' esterna e area [m²].
''' Archivio: una riga nella tabella dell'elemento (pareti, pannelli...) e gli strati nella
''' tabella con lo stesso nome più "Mat", ordinati per nr. La chiave è IDpar per le pareti
''' d'archivio (IDpar &gt; 0), altrimenti ID (es. il pannello di una finestra).
''' </summary>
Public Class ClsPareteTermica
    Inherits ClsPareteBase

    Public Event GetArea()

    ''' <summary>
    ''' Valori di UNI EN ISO 6946 per flusso orizzontale, finché il chiamante non li imposta.
    ''' </summary>
    Protected mRsi As Double = 0.13
    Protected mRse As Double = 0.04
    Protected mU As Double
    Protected mYie As Double
    Protected mChiInt As Double
    Private mArea As Double

    Public Property SupEst As New ClsSupEsterna

    Public Property Rsi As Double
        Get
            Return mRsi
        End Get
        Set(value As Double)
            mRsi = value
        End Set
    End Property

    Public Property Rse As Double
        Get
            Return mRse
        End Get
        Set(value As Double)
            mRse = value
        End Set
    End Property

    Public Property U As Double
        Get
            Return mU
        End Get
        Set(value As Double)
            mU = value
        End Set
    End Property

    Public Property Yie As Double
        Get
            Return mYie
        End Get
        Set(value As Double)
            mYie = value
        End Set
    End Property

    Public Property ChiInt As Double
        Get
            Return mChiInt
        End Get
        Set(value As Double)
            mChiInt = value
        End Set
    End Property

    Public Property Area As Double
        Get
            ' L'evento è sollevato a ogni lettura, così il contenitore può aggiornare l'area.
            RaiseEvent GetArea()
            Return mArea
        End Get
        Set(value As Double)
            mArea = value
        End Set
    End Property

    ''' <summary>
    ''' U = 1/(Rsi + Σ s/λ + Rse). Le celle vuote (λ = 0) non danno resistenza.
    ''' </summary>
    Public Sub CalcU()
        Dim R As Double = mRsi + mRse
        For Each m As ClsMateriale In materiali
            If m.Lambda > 0 Then R += m.Spess / m.Lambda
        Next
        If R > 0 Then mU = 1 / R Else mU = 0
    End Sub

    ''' <summary>
    ''' Aggiorna spessore, massa superficiale e trasmittanza.
    ''' </summary>
    Public Sub CalcTot()
        CalcMassaSup()
        CalcU()
    End Sub

    ''' <summary>
    ''' Capovolge la struttura: inverte l'ordine degli strati e scambia Rsi con Rse.
    ''' </summary>
    Public Sub InvertiEstInt()
        Dim strati As List(Of ClsMateriale) = materiali.Reverse().ToList()
        materiali.Clear()
        For Each m As ClsMateriale In strati
            materiali.Add(m)
        Next
        Dim r As Double = mRsi
        mRsi = mRse
        mRse = r
    End Sub

    Public Function Clone() As ClsPareteTermica
        Dim par As New ClsPareteTermica
        With par
            .Descr = Descr
            .mOrient = mOrient
            For Each m As ClsMateriale In materiali
                .materiali.Add(m.Clone)
            Next
            .mSpess = mSpess
            .mMassaSup = mMassaSup
            .mRsi = mRsi
            .mRse = mRse
            .mU = mU
            .mYie = mYie
            .mChiInt = mChiInt
            .mArea = mArea
            .SupEst = SupEst.Clone
        End With
        Return par
    End Function

    ''' <summary>
    ''' Carica l'elemento con chiave IDpar (se &gt; 0) o ID. s non è usato: i chiamanti passano "".
    ''' </summary>
    Public Sub Apri(cnn As OleDb.OleDbConnection, tabella As String, tabellaMat As String, ID As Integer, IDpar As Integer, s As String)
        ApriDb(New OleDb.OleDbCommand("", cnn), tabella, tabellaMat, ID, IDpar)
    End Sub

    Public Sub Apri(cnn As SQLite.SQLiteConnection, tabella As String, tabellaMat As String, ID As Integer, IDpar As Integer, s As String)
        ApriDb(New SQLite.SQLiteCommand("", cnn), tabella, tabellaMat, ID, IDpar)
    End Sub

    ''' <summary>
    ''' Senza riga corrispondente l'oggetto resta com'è. Se la tabella degli strati manca o non ha
    ''' righe, restano i valori memorizzati; altrimenti spessore, massa e U sono ricalcolati.
    ''' </summary>
    Private Sub ApriDb(cmd As IDbCommand, tabella As String, tabellaMat As String, ID As Integer, IDpar As Integer)
        Dim campo As String = If(IDpar > 0, "IDpar", "ID")
        cmd.CommandText = String.Format("SELECT * FROM {0} WHERE {1}=?", tabella, campo)
        AggiungiPar(cmd, If(IDpar > 0, IDpar, ID))
        Dim DR As IDataReader
        Try
            DR = cmd.ExecuteReader()
        Catch When IDpar = 0
            ' Tabelle vecchie con la chiave IDfin.
            cmd.CommandText = String.Format("SELECT * FROM {0} WHERE IDfin=?", tabella)
            DR = cmd.ExecuteReader()
        End Try
        If Not DR.Read() Then
            DR.Close()
            Exit Sub
        End If
        Try : Descr = DR("descr").ToString : Catch : End Try
        Try : mOrient = CInt(DR("orient")) : Catch : End Try
        Try : mSpess = CDbl(DR("spess")) : Catch : End Try
        Try : mMassaSup = CDbl(DR("massaSup")) : Catch : End Try
        Try : mU = CDbl(DR("U")) : Catch : End Try
        Try : mRsi = CDbl(DR("Rsi")) : Catch : End Try
        Try : mRse = CDbl(DR("Rse")) : Catch : End Try
        Try : mYie = CDbl(DR("Yie")) : Catch : End Try
        Try : mChiInt = CDbl(DR("chiInt")) : Catch : End Try
        Try : mArea = CDbl(DR("area")) : Catch : End Try
        SupEst.Apri(DR)
        DR.Close()

        materiali.Clear()
        cmd.CommandText = String.Format("SELECT * FROM {0} WHERE {1}=? ORDER BY nr", tabellaMat, campo)
        Try
            DR = cmd.ExecuteReader()
        Catch
            Exit Sub
        End Try
        While DR.Read()
            Dim m As New ClsMateriale
            m.Apri(DR)
            ' ID della riga è la chiave dell'elemento; l'ID del materiale è in IDmat.
            m.ID = 0
            Try : m.ID = CInt(DR("IDmat")) : Catch : End Try
            m.Colore = ZenvozoGraf.Colore(m.cat)
            materiali.Add(m)
        End While
        DR.Close()
        If materiali.Count > 0 Then CalcTot()
    End Sub

    ''' <summary>
    ''' Inserisce la riga dell'elemento e i suoi strati; la finitura esterna è scritta nella stessa
    ''' riga. Non cancella righe precedenti con la stessa chiave (vedi Elimina).
    ''' </summary>
    Public Sub Salva(cnn As OleDb.OleDbConnection, tabella As String, tabellaMat As String, ID As Integer, IDpar As Integer)
        SalvaRiga(New OleDb.OleDbCommand("", cnn), tabella, ID, IDpar)
        SalvaStrati(New OleDb.OleDbCommand("", cnn), tabellaMat, ID, IDpar)
        SupEst.Salva(cnn, tabella, ID, IDpar, 1)
    End Sub

    ''' <summary>
    ''' Come la versione OleDb; se una tabella manca viene creata e l'inserimento ripetuto.
    ''' </summary>
    Public Sub Salva(cnn As SQLite.SQLiteConnection, tabella As String, tabellaMat As String, ID As Integer, IDpar As Integer)
        Try
            SalvaRiga(New SQLite.SQLiteCommand("", cnn), tabella, ID, IDpar)
        Catch ex As Exception
            If ex.Message Like "*no such table*" Then
                CreaTab(cnn, tabella)
            Else
                ' Tabella con la vecchia chiave IDfin.
                Call New SQLite.SQLiteCommand(String.Format("ALTER TABLE {0} RENAME COLUMN IDfin TO ID", tabella), cnn).ExecuteNonQuery()
            End If
            SalvaRiga(New SQLite.SQLiteCommand("", cnn), tabella, ID, IDpar)
        End Try
        Try
            SalvaStrati(New SQLite.SQLiteCommand("", cnn), tabellaMat, ID, IDpar)
        Catch ex As Exception
            If Not ex.Message Like "*no such table*" Then Throw
            ' Si arriva qui solo se manca la tabella degli strati, prima di averne scritto uno.
            CreaTab(cnn, tabella)
            SalvaStrati(New SQLite.SQLiteCommand("", cnn), tabellaMat, ID, IDpar)
        End Try
        SupEst.Salva(cnn, tabella, ID, IDpar, 1)
    End Sub

    Private Sub SalvaRiga(cmd As IDbCommand, tabella As String, ID As Integer, IDpar As Integer)
        If materiali.Count > 0 Then CalcMassaSup()
        cmd.CommandText = String.Format("INSERT INTO {0} (ID, IDpar, descr, spess, massaSup, U, orient, Rsi, Rse, Yie, chiInt, area) VALUES (?,?,?,?,?,?,?,?,?,?,?,?)", tabella)
        AggiungiPar(cmd, ID, IDpar, If(Descr, ""), mSpess, mMassaSup, mU, mOrient, mRsi, mRse, mYie, mChiInt, mArea)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Gli strati portano solo la colonna chiave, così vanno bene sia paretiMat (IDpar) sia le
    ''' tabelle create da CreaTab (ID e IDpar).
    ''' </summary>
    Private Sub SalvaStrati(cmd As IDbCommand, tabellaMat As String, ID As Integer, IDpar As Integer)
        Dim campo As String = If(IDpar > 0, "IDpar", "ID")
        For nr As Integer = 1 To materiali.Count
            With materiali(nr - 1)
                cmd.Parameters.Clear()
                cmd.CommandText = String.Format("INSERT INTO {0} ({1}, nr, IDmat, cat, descr, spess, lambda, rho, c, mu, bUte) VALUES (?,?,?,?,?,?,?,?,?,?,?)", tabellaMat, campo)
                AggiungiPar(cmd, If(IDpar > 0, IDpar, ID), nr, .ID, If(.cat, ""), If(.Descr, ""), .Spess, .Lambda, .Rho, .C, .Mu, .bUte)
                cmd.ExecuteNonQuery()
            End With
        Next
    End Sub


    ''' <summary>
    ''' Cancella la riga dell'elemento e i suoi strati; campoID è la colonna chiave.
    ''' </summary>
    Public Sub Elimina(cnn As SQLite.SQLiteConnection, tabella As String, campoID As String, ID As Integer)
        Dim cmd As New SQLite.SQLiteCommand(String.Format("DELETE FROM {0} WHERE {1}=@ID", tabella, campoID), cnn)
        cmd.Parameters.AddWithValue("@ID", ID)
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            If ex.Message Like "*no such table*" Then
                CreaTab(cnn, tabella)
            Else
                Try
                    Call New SQLite.SQLiteCommand(String.Format("ALTER TABLE {0} RENAME COLUMN IDfin TO ID", tabella), cnn).ExecuteNonQuery()
                    cmd.ExecuteNonQuery()
                Catch
                End Try
            End If
        End Try
        cmd.CommandText = String.Format("DELETE FROM {0}Mat WHERE {1}=@ID", tabella, campoID)
        Try
            cmd.ExecuteNonQuery()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Crea la tabella dell'elemento e quella dei suoi strati (tabella &amp; "Mat"), se mancano.
    ''' </summary>
    Public Sub CreaTab(cnn As SQLite.SQLiteConnection, tabella As String)
        Dim sql As String = String.Format("CREATE TABLE IF NOT EXISTS {0} (
        ID INT DEFAULT 0,
        IDpar INT DEFAULT 0,
        descr TEXT DEFAULT '',
        spess DOUBLE DEFAULT 0,
        massaSup DOUBLE DEFAULT 0,
        U DOUBLE DEFAULT 0,
        orient INT DEFAULT 0,
        Rsi DOUBLE DEFAULT 0,
        Rse DOUBLE DEFAULT 0,
        Yie DOUBLE DEFAULT 0,
        chiInt DOUBLE DEFAULT 0,
        area DOUBLE DEFAULT 0,
        azienda TEXT,
        nome TEXT,
        codice TEXT,
        alpha DOUBLE DEFAULT 0.6,
        eps DOUBLE DEFAULT 0.9,
        indCol TINYINT DEFAULT 0,
        bIrr TINYINT DEFAULT 1,
        A INTEGER DEFAULT 0,
        R INTEGER DEFAULT 0,
        G INTEGER DEFAULT 0,
        B INTEGER DEFAULT 0)", tabella)
        Call New SQLite.SQLiteCommand(sql, cnn).ExecuteNonQuery()
        sql = String.Format("CREATE TABLE IF NOT EXISTS {0}Mat (
        ID INT DEFAULT 0,
        IDpar INT DEFAULT 0,
        nr INT DEFAULT 0,
        IDmat INT DEFAULT 0,
        cat VARCHAR(3),
        descr TEXT DEFAULT '',
        spess DOUBLE DEFAULT 0,
        lambda DOUBLE DEFAULT 0,
        rho DOUBLE DEFAULT 0,
        c DOUBLE DEFAULT 0,
        mu DOUBLE DEFAULT 0,
        bUte TINYINT DEFAULT 0)", tabella)
        Call New SQLite.SQLiteCommand(sql, cnn).ExecuteNonQuery()
    End Sub
End Class
