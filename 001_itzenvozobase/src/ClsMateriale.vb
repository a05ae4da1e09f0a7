''' <summary>
''' Uno strato di materiale. Spess in m, Lambda in W/mK, Rho in kg/m³, C in J/kgK, Mu adimensionale.
''' Lambda 0 indica una cella vuota. nX, nY, deltaX e deltaY sono il numero e la dimensione [m]
''' degli elementi di calcolo dello strato.
''' </summary>
Public Class ClsMateriale
    Public Property ID As Integer
    Public Property cat As String = ""
    Public Property Descr As String = ""
    Public Property Spess As Double
    Public Property Lambda As Double
    Public Property Rho As Double
    Public Property C As Double
    Public Property Mu As Double
    ''' <summary>
    ''' 1 = materiale dell'archivio utente o di un'azienda (disegnato tratteggiato).
    ''' </summary>
    Public Property bUte As Byte
    ''' <summary>
    ''' Bianco, come ZenvozoGraf.Colore per una categoria sconosciuta: una cella vuota resta bianca.
    ''' </summary>
    Public Property Colore As Color = Color.White
    Public Property nX As Integer
    Public Property nY As Integer
    Public Property deltaX As Double
    Public Property deltaY As Double

    ''' <summary>
    ''' Azienda di provenienza letta dall'archivio; vuota per i materiali dell'utente.
    ''' </summary>
    Private mAzienda As String = ""

    ''' <summary>
    ''' Massa superficiale ρ·s [kg/m²].
    ''' </summary>
    Public ReadOnly Property MassaSup As Double
        Get
            Return Rho * Spess
        End Get
    End Property

    ''' <summary>
    ''' Resistenza termica s/λ [m²K/W]; 0 per una cella vuota (λ = 0).
    ''' </summary>
    Public ReadOnly Property Res As Double
        Get
            If Lambda = 0 Then Return 0
            Return Spess / Lambda
        End Get
    End Property

    Public Function Clone() As ClsMateriale
        Return New ClsMateriale With {.ID = ID, .cat = cat, .Descr = Descr, .Spess = Spess, .Lambda = Lambda, .Rho = Rho,
            .C = C, .Mu = Mu, .bUte = bUte, .Colore = Colore, .nX = nX, .nY = nY, .deltaX = deltaX, .deltaY = deltaY,
            .mAzienda = mAzienda}
    End Function

    ''' <summary>
    ''' Svuota la cella: toglie il materiale e ne tiene lo spessore e la suddivisione in elementi.
    ''' </summary>
    Public Sub Annulla()
        ID = 0
        cat = ""
        Descr = ""
        Lambda = 0
        Rho = 0
        C = 0
        Mu = 0
        bUte = 0
        Colore = Color.White
        mAzienda = ""
    End Sub

    ''' <summary>
    ''' Legge la riga corrente di una tabella materiali: l'archivio utente (SQLite), la tabella
    ''' standard di zenvozo.mdb o quella di un'azienda (OleDb). Una colonna assente lascia il valore
    ''' com'è, un NULL numerico vale 0. La tabella standard dà massaSup e res per murature e solai:
    ''' se rho o lambda mancano sono ricavati da questi e dallo spessore.
    ''' </summary>
    Public Sub Apri(DR As IDataReader)
        Try : ID = CInt(Num(DR("ID"))) : Catch : End Try
        Try : cat = DR("cat").ToString : Catch : End Try
        Try : Descr = DR("descr").ToString : Catch : End Try
        Try : Spess = Num(DR("spess")) : Catch : End Try
        Try : Rho = Num(DR("rho")) : Catch : End Try
        Try : Lambda = Num(DR("lambda")) : Catch : End Try
        Try : C = Num(DR("c")) : Catch : End Try
        Try : Mu = Num(DR("mu")) : Catch : End Try
        Try : bUte = CByte(Num(DR("bUte"))) : Catch : End Try
        Try : mAzienda = DR("azienda").ToString : Catch : End Try
        If Spess > 0 Then
            If Lambda = 0 Then
                Try
                    Dim r As Double = Num(DR("res"))
                    If r > 0 Then Lambda = Spess / r
                Catch
                End Try
            End If
            If Rho = 0 Then
                Try
                    Rho = Num(DR("massaSup")) / Spess
                Catch
                End Try
            End If
        End If
    End Sub

    Private Shared Function Num(v As Object) As Double
        If IsDBNull(v) Then Return 0
        Return CDbl(v)
    End Function

    ''' <summary>
    ''' Salva il materiale nella tabella d'archivio (schema di ZenvozoIO.CreaTabMateriali).
    ''' Con ID = 0 un materiale già in archivio (Me.ID &gt; 0) viene aggiornato nella sua riga
    ''' principale (nr &lt;= 0); altrimenti è inserito con MAX(ID)+1. Con ID &gt; 0 la riga è
    ''' inserita con quell'ID e quel nr (nr 0 materiale singolo; -1, 1, 2... parti di un materiale
    ''' multiplo). La tabella d'archivio non ha la colonna IDpar, per cui IDpar non è scritto.
    ''' </summary>
    Public Sub Salva(cnn As SQLite.SQLiteConnection, tabella As String, Optional ID As Integer = 0, Optional IDpar As Integer = 0, Optional nr As Integer = 0)
        Dim cmd As New SQLite.SQLiteCommand("", cnn)
        If ID = 0 AndAlso Me.ID > 0 Then
            cmd.CommandText = String.Format("UPDATE {0} SET cat=@cat, descr=@descr, spess=@spess, rho=@rho, lambda=@lambda, c=@c, mu=@mu, bUte=@bUte WHERE ID=@ID AND nr<=0", tabella)
            AggiungiValori(cmd)
            cmd.Parameters.AddWithValue("@ID", Me.ID)
            Dim nRighe As Integer = 0
            Try
                nRighe = cmd.ExecuteNonQuery()
            Catch
            End Try
            If nRighe > 0 Then Exit Sub
            cmd.Parameters.Clear()
        End If
        If ID = 0 Then
            cmd.CommandText = String.Format("SELECT MAX(ID) FROM {0}", tabella)
            Try
                ' Una tabella vuota dà NULL e una tabella assente un errore: si parte da 1.
                ID = CInt(cmd.ExecuteScalar) + 1
            Catch
                ID = 1
            End Try
        End If
        cmd.CommandText = String.Format("INSERT INTO {0} (ID, nr, cat, descr, spess, rho, lambda, c, mu, bUte, azienda) VALUES (@ID, @nr, @cat, @descr, @spess, @rho, @lambda, @c, @mu, @bUte, @azienda)", tabella)
        AggiungiValori(cmd)
        cmd.Parameters.AddWithValue("@ID", ID)
        cmd.Parameters.AddWithValue("@nr", nr)
        cmd.Parameters.AddWithValue("@azienda", If(String.IsNullOrEmpty(mAzienda), "UTE", mAzienda))
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            If ex.Message Like "*no such table*" AndAlso tabella = "materiali" Then
                ZenvozoIO.CreaTabMateriali(cnn)
                cmd.ExecuteNonQuery()
            Else
                Throw
            End If
        End Try
        Me.ID = ID
    End Sub

    Private Sub AggiungiValori(cmd As SQLite.SQLiteCommand)
        With cmd.Parameters
            .AddWithValue("@cat", If(cat, ""))
            .AddWithValue("@descr", If(Descr, ""))
            .AddWithValue("@spess", Spess)
            .AddWithValue("@rho", Rho)
            .AddWithValue("@lambda", Lambda)
            .AddWithValue("@c", C)
            .AddWithValue("@mu", Mu)
            .AddWithValue("@bUte", bUte)
        End With
    End Sub
End Class
