''' <summary>
''' Ponte termico lineare o giunto: trasmittanza lineica Psi [W/mK] su una lunghezza totale
''' LunghTot [m]. Come ClsTelaio, il contenitore aggiorna i valori sugli eventi GetLunghTot e
''' GetPsi, sollevati a ogni lettura; SetUcalc segnala che la U del contenitore va ricalcolata.
''' Archivio: tabella finGiunti (ID, tipo, psi, lungh, bMiglio); per le finestre tipo 1 è il
''' distanziatore delle vetrate, tipo 2 il giunto del pannello.
''' </summary>
Public Class ClsGiunto
    Public Event GetLunghTot()
    Public Event GetPsi()
    Public Event SetUcalc()

    Private mPsi As Double
    Private mLunghTot As Double

    ''' <summary>
    ''' 1 = distanziatore migliorato (valori di Psi più bassi).
    ''' </summary>
    Public Property BMiglio As Byte

    Public Property Psi As Double
        Get
            RaiseEvent GetPsi()
            Return mPsi
        End Get
        Set(value As Double)
            ' SetUcalc solo se il valore cambia.
            If mPsi <> value Then
                mPsi = value
                RaiseEvent SetUcalc()
            End If
        End Set
    End Property

    Public Property LunghTot As Double
        Get
            RaiseEvent GetLunghTot()
            Return mLunghTot
        End Get
        Set(value As Double)
            mLunghTot = value
        End Set
    End Property

    ''' <summary>
    ''' Copia i campi senza sollevare eventi.
    ''' </summary>
    Public Function Clone() As ClsGiunto
        Dim g As New ClsGiunto
        g.mPsi = mPsi
        g.mLunghTot = mLunghTot
        g.BMiglio = BMiglio
        Return g
    End Function

    Public Sub Apri(cnn As OleDb.OleDbConnection, ID As Integer, tipo As Integer, tabella As String)
        ApriDb(New OleDb.OleDbCommand("", cnn), ID, tipo, tabella)
    End Sub

    Public Sub Apri(cnn As SQLite.SQLiteConnection, ID As Integer, tipo As Integer, tabella As String)
        ApriDb(New SQLite.SQLiteCommand("", cnn), ID, tipo, tabella)
    End Sub

    ''' <summary>
    ''' Senza riga corrispondente l'oggetto resta com'è. I campi sono caricati direttamente, senza
    ''' eventi.
    ''' </summary>
    Private Sub ApriDb(cmd As IDbCommand, ID As Integer, tipo As Integer, tabella As String)
        Dim sql As String = String.Format("SELECT * FROM {0} WHERE ID=? AND tipo=?", tabella)
        cmd.CommandText = sql
        AggiungiPar(cmd, ID, tipo)
        Dim DR As IDataReader
        Try
            DR = cmd.ExecuteReader()
        Catch
            ' Tabelle vecchie con la chiave IDfin.
            cmd.CommandText = sql.Replace("ID=", "IDfin=")
            DR = cmd.ExecuteReader()
        End Try
        If DR.Read() Then
            mPsi = CDbl(DR("psi"))
            mLunghTot = CDbl(DR("lungh"))
            BMiglio = CByte(DR("bMiglio"))
        End If
        DR.Close()
    End Sub

    Public Sub Salva(cnn As OleDb.OleDbConnection, ID As Integer, tipo As Integer, tabella As String)
        Dim cmd As IDbCommand = ComandoInsert(New OleDb.OleDbCommand("", cnn), ID, tipo, tabella)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Se la tabella manca viene creata; con la vecchia chiave IDfin la colonna è rinominata. In
    ''' entrambi i casi l'inserimento è ripetuto.
    ''' </summary>
    Public Sub Salva(cnn As SQLite.SQLiteConnection, ID As Integer, tipo As Integer, tabella As String)
        Dim cmd As IDbCommand = ComandoInsert(New SQLite.SQLiteCommand("", cnn), ID, tipo, tabella)
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            If ex.Message Like "*no such table*" Then
                CreaTab(cnn, tabella)
            Else
                Call New SQLite.SQLiteCommand(String.Format("ALTER TABLE {0} RENAME COLUMN IDfin TO ID", tabella), cnn).ExecuteNonQuery()
            End If
            cmd.ExecuteNonQuery()
        End Try
    End Sub

    Private Function ComandoInsert(cmd As IDbCommand, ID As Integer, tipo As Integer, tabella As String) As IDbCommand
        cmd.CommandText = String.Format("INSERT INTO {0} (ID, tipo, psi, lungh, bMiglio) VALUES (?,?,?,?,?)", tabella)
        AggiungiPar(cmd, ID, tipo, Psi, LunghTot, BMiglio)
        Return cmd
    End Function


    ''' <summary>
    ''' Cancella il giunto di tipo tipo della finestra ID dalla tabella finGiunti.
    ''' </summary>
    Public Sub Elimina(cnn As SQLite.SQLiteConnection, ID As Integer, tipo As Integer)
        Dim cmd As New SQLite.SQLiteCommand("DELETE FROM finGiunti WHERE ID=@ID AND tipo=@tipo", cnn)
        cmd.Parameters.AddWithValue("@ID", ID)
        cmd.Parameters.AddWithValue("@tipo", tipo)
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            If ex.Message Like "*no such table*" Then
                CreaTab(cnn, "finGiunti")
            Else
                Try
                    Call New SQLite.SQLiteCommand("ALTER TABLE finGiunti RENAME COLUMN IDfin TO ID", cnn).ExecuteNonQuery()
                    cmd.ExecuteNonQuery()
                Catch
                End Try
            End If
        End Try
    End Sub

    Public Sub CreaTab(cnn As SQLite.SQLiteConnection, tabella As String)
        Dim sql As String = String.Format("CREATE TABLE {0} (
        ID INT DEFAULT 0,
        tipo TINYINT DEFAULT 0,
        psi DOUBLE DEFAULT 0,
        lungh DOUBLE DEFAULT 0,
        bMiglio TINYINT DEFAULT 0)", tabella)
        Call New SQLite.SQLiteCommand(sql, cnn).ExecuteNonQuery()
    End Sub
End Class
