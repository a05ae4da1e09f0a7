' Sets up and shares the program's database access, keeping paths and open connections in shared
' fields that the loaders read. ImpostaDB resolves the application folder, a user folder under
' Documents and a data folder read from percorsoDb.txt. It then opens the Jet connection to the
' bundled database, loads its legenda table, opens the per-user SQLite database and, for the Echo
' title, the ECHO database. ImpostaDB must therefore run before any loader or update helper. When
' the user database cannot be opened in place, ApriConnUte works on a copy in the temp folder and
' sets bDatiServer, and ChiudiConnServer later copies that copy back.
Imports System.Data.OleDb
Imports System.Data.SQLite
Imports System.IO
Imports System.IO.StreamReader
Public NotInheritable Class ZenvozoIO
    ''' <summary>
    ''' Set by ImpostaDB to the executable's folder; its DATI subfolder holds the bundled Jet
    ''' database and the templates copied into the user's folders.
    ''' </summary>
    Public Shared percorsoAppl As String
    Public Shared percorsoUte As String 'percorso del db utente
    ''' <summary>
    ''' Starts equal to percorsoUte, then ImpostaDB replaces it with the first line of
    ''' percorsoDb.txt; zenvozoU.db and the ECHO folder are looked up here.
    ''' </summary>
    Public Shared percorsoDb As String 'percorso dei database generici (per ora solo materiali)
    ''' <summary>
    ''' Keeps the Documents-based folder that percorsoDb held before percorsoDb.txt was read, so
    ''' ApriConnAcuFreq can copy the ECHO data from there.
    ''' </summary>
    Public Shared old_percorsoDb As String 'percorso dei database generici (per ora solo materiali)
    ''' <summary>
    ''' True only while connUte is open on the temp-folder copy; ChiudiConnServer acts only in that
    ''' case.
    ''' </summary>
    Public Shared bDatiServer As Boolean = False
    Public Shared connUte As New SQLiteConnection
    Public Shared conn As New OleDbConnection
    Public Shared connAcuFreq As New OleDbConnection
    Public Shared psswd As String = "DB_PASSWORD_PLACEHOLDER" 'password accesso database
    Public Shared psswdTEP As String = "DB_PASSWORD_PLACEHOLDER_2" 'password accesso database
    ''' <summary>
    ''' Recreated on every ImpostaDB call and filled with the legenda table read through conn.
    ''' </summary>
    Public Shared dsZenvozo As New DataSet

    ''' <summary>
    ''' Values are paired by sign: Sì and No are 1 and -1, the Tutti variants 2 and -2, so the sign
    ''' alone separates saving from not saving.
    ''' </summary>
    Public Enum Salva
        Sì = 1
        No = -1
        SìTutti = 2
        NoTutti = -2
        Nessuna = 0
        ''' <summary>Ask once with a plain Sì/No, then go on as Sì.</summary>
        Chiedi = 0
    End Enum

    ''' <summary>
    ''' Chooses the connection string format in StringaConn; any value other than Sqlite gets the
    ''' Jet format.
    ''' </summary>
    Public Enum TipoConn
        OleDb = 1
        Sqlite = 2
    End Enum

    ''' <summary>
    ''' The psswd parameter hides the shared field of the same name, so the shared passwords are
    ''' used only when a caller passes them, as ImpostaDB and ApriConnAcuFreq do. For example,
    ''' StringaConn(TipoConn.Sqlite, "C:\d\zenvozoU.db") returns "Data
    ''' Source=C:\d\zenvozoU.db;Version=3;Pooling=true; ". An empty or Nothing password adds no
    ''' password key.
    ''' </summary>
    Public Shared Function StringaConn(tc As TipoConn, sFile As String, Optional psswd As String = "") As String
        Dim s As String = ""
        If tc = TipoConn.Sqlite Then
            s = "Data Source=" & sFile & ";Version=3;"
            s &= "Pooling=true; "
            If Not String.IsNullOrEmpty(psswd) Then
                s &= "Password='" & psswd & "';"
            End If
        Else
            s = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sFile & ";"
            If Not String.IsNullOrEmpty(psswd) Then
                s &= "Jet OLEDB:Database Password='" & psswd & "';"
            End If
        End If
        Return s
    End Function


    ''' <summary>Adds the values to cmd as unnamed parameters, in order (for "?" markers).</summary>
    Friend Shared Sub AggiungiPar(cmd As IDbCommand, ParamArray valori() As Object)
        ' Each value is appended after any parameters already on cmd and gets no name, so values
        ' must be passed in the order their markers appear in CommandText.
        For Each v As Object In valori
            Dim p As IDbDataParameter = cmd.CreateParameter()
            p.Value = v
            cmd.Parameters.Add(p)
        Next
    End Sub

    ''' <summary>
    ''' Each step that fails shows a numbered message box and the method goes on, so later steps can
    ''' run with an empty path or a closed connection.
    ''' </summary>
    Public Shared Sub ImpostaDB()
        Dim fso As StreamReader
        Try
            percorsoAppl = My.Application.Info.DirectoryPath
        Catch ex As Exception
            MessageBox.Show("impostaDB 1 " & ex.Message & " " & percorsoAppl)
        End Try
        Try
            percorsoUte = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Software ZENVOZO"
        Catch ex As Exception
            ' The folder dialog is offered only when the exception text contains "Documenti"; any
            ' other error just shows message 2.
            If ex.Message Like "*Documenti*" Then
                Dim fbd As New FolderBrowserDialog
                fbd.Description = "Selezionare la cartella contenente il database utente"
                fbd.ShowDialog()
                percorsoUte = fbd.SelectedPath
            Else
                MessageBox.Show("impostaDB 2 " & ex.Message)
            End If
        End Try
        percorsoDb = percorsoUte
        old_percorsoDb = percorsoDb
        ' The shared database lives under the application folder, not under the user folder, and
        ' opens with the shared psswd.
        conn = New OleDbConnection With {.ConnectionString = StringaConn(TipoConn.OleDb, percorsoAppl & "\DATI\zenvozo.mdb", psswd)}
        Try
            conn.Open()
        Catch ex As Exception
            MessageBox.Show("impostaDB 3 " & ex.Message)
        End Try
        dsZenvozo = New DataSet()
        ' The Fill is outside any Try, so an error reading legenda leaves ImpostaDB before the
        ' user folder, percorsoDb.txt and the user database are handled.
        Dim da As New OleDbDataAdapter("SELECT * FROM legenda ORDER BY ID", conn)
        da.Fill(dsZenvozo, "legenda")
        If Not My.Computer.FileSystem.DirectoryExists(percorsoUte) Then
            Try
                My.Computer.FileSystem.CreateDirectory(percorsoUte)
            Catch ex As Exception
                MessageBox.Show("impostaDB 4 " & ex.Message)
            End Try
        End If
        ' On first run the file is written with percorsoUte, so percorsoDb equals the user folder
        ' until the file is edited to name another folder.
        If Not My.Computer.FileSystem.FileExists(percorsoUte & "\percorsoDb.txt") Then
            Try
                Dim fso2 As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(percorsoUte & "\percorsoDb.txt", False)
                fso2.WriteLine(percorsoUte)
                fso2.Close()
            Catch ex As Exception
                MessageBox.Show("impostaDB 5 " & ex.Message)
            End Try
        End If
        ' Only the first line of percorsoDb.txt is read, and it becomes the folder of zenvozoU.db
        ' and of the ECHO data.
        fso = My.Computer.FileSystem.OpenTextFileReader(percorsoUte & "\percorsoDb.txt")
        Try
            percorsoDb = fso.ReadLine
            fso.Close()
        Catch ex As Exception
            MessageBox.Show("impostaDB 6 " & ex.Message)
        End Try
        ' Must follow the read of percorsoDb.txt, because ApriConnUte builds every path from
        ' percorsoDb.
        ApriConnUte()
        ' The ECHO database is opened only when the application title is exactly "Echo".
        If My.Application.Info.Title = "Echo" Then 'apro il database degli acufeni solo per la Echo
            ApriConnAcuFreq()
        End If
    End Sub

    ''' <summary>
    ''' When zenvozoU.db is missing and no zenvozoU.temp marker exists, the DATI template is copied
    ''' in. The method then tries to open the database in place. If that fails, it moves the file to
    ''' the temp folder and opens it there.
    ''' </summary>
    Public Shared Sub ApriConnUte()
        If Not My.Computer.FileSystem.FileExists(percorsoDb & "\zenvozoU.db") Then 'database assente INIZIALIZZARE CON DB VUOTO
            ' zenvozoU.temp without zenvozoU.db means another instance has moved the database to
            ' its own temp folder. Copying the template here would create a second, divergent
            ' database.
            If My.Computer.FileSystem.FileExists(percorsoDb & "\zenvozoU.temp") Then 'database in uso da altro utente non copio
                MessageBox.Show("Il database è in uso da altro utente. Impossibile proseguire.", "Database condiviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Closes any connUte left open by an earlier call, so callers end up with a closed
                ' connection after this warning.
                If connUte.State = ConnectionState.Open Then connUte.Close()
                Exit Sub
            End If
            Try
                My.Computer.FileSystem.CopyFile(percorsoAppl & "\DATI\zenvozoU.db", percorsoDb & "\zenvozoU.db")
            Catch ex As Exception
                MessageBox.Show("apri connUte 1 " & ex.Message)
            End Try
        End If
        connUte = New SQLiteConnection With {.ConnectionString = StringaConn(TipoConn.Sqlite, percorsoDb & "\zenvozoU.db")}
        ' Reset before each attempt, so a later successful open in place ends an earlier
        ' temp-folder session.
        bDatiServer = False
        Try
            ' Any exception from Open, whatever its cause, leads to the temp-folder fallback
            ' below.
            connUte.Open()
        Catch ex As Exception
            Try
                bDatiServer = True
                ' A stale copy from an earlier session is deleted first, because MoveFile without
                ' overwrite throws when the target already exists.
                If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.SpecialDirectories.Temp & "\zenvozoU.db") Then My.Computer.FileSystem.DeleteFile(My.Computer.FileSystem.SpecialDirectories.Temp & "\zenvozoU.db")
                Try
                    My.Computer.FileSystem.CopyFile(percorsoDb & "\zenvozoU.db", percorsoDb & "\zenvozoU.temp")
                Catch ex1 As Exception
                    MessageBox.Show("apri connUte 3 " & ex1.Message)
                End Try
                ' Moving the file removes zenvozoU.db from the shared folder, so other instances
                ' then find only zenvozoU.temp and stop; a failed move is reported as message 5
                ' and connUte stays closed.
                My.Computer.FileSystem.MoveFile(percorsoDb & "\zenvozoU.db", My.Computer.FileSystem.SpecialDirectories.Temp & "\zenvozoU.db")
                Try
                    ' The same connUte object is reused, which is possible because its failed Open
                    ' left it closed.
                    connUte.ConnectionString = StringaConn(TipoConn.Sqlite, My.Computer.FileSystem.SpecialDirectories.Temp & "\zenvozoU.db")
                    connUte.Open()
                Catch ex2 As Exception
                    MessageBox.Show("apri connUte 4 " & ex2.Message)
                End Try
            Catch ex2 As Exception
                MessageBox.Show("apri connUte 5 " & ex2.Message)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Uses the ECHO database under percorsoDb. If that copy is missing, the whole ECHO folder is
    ''' copied from old_percorsoDb when that folder has the database, and otherwise only the
    ''' template file is copied.
    ''' </summary>
    Public Shared Sub ApriConnAcuFreq()
        If Not My.Computer.FileSystem.FileExists(percorsoDb & "\ECHO\CERTIFICATI\dbAcuFreq.mdb") Then
            If My.Computer.FileSystem.FileExists(old_percorsoDb & "\ECHO\CERTIFICATI\dbAcuFreq.mdb") Then
                Directory.CreateDirectory(percorsoDb & "\ECHO")
                ' If percorsoDb.txt names the Documents folder itself, both existence checks test
                ' the same path, so a missing database always takes the template branch instead of
                ' this one.
                CopyFolder(old_percorsoDb & "\ECHO", percorsoDb & "\ECHO")
            Else
                My.Computer.FileSystem.CopyFile(percorsoAppl & "\DATI\dbAcuFreq.mdb", percorsoDb & "\ECHO\CERTIFICATI\dbAcuFreq.mdb")
            End If

        End If
        ' Opened with psswdTEP, not psswd.
        connAcuFreq = New OleDbConnection With {.ConnectionString = StringaConn(TipoConn.OleDb, percorsoDb & "\ECHO\CERTIFICATI\dbAcuFreq.mdb", psswdTEP)}
        Try
            connAcuFreq.Open()
        Catch ex As Exception
            MessageBox.Show("apri connCertif " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Recursively copies every file and subfolder, overwriting files of the same name. The
    ''' destination root must already exist, because only subfolders are created here. Files that
    ''' exist only in the destination are left in place.
    ''' </summary>
    Public Shared Sub CopyFolder(sourceFolderPath As String, destinationFolderPath As String)
        ' Copia i file dalla cartella source alla cartella destination
        For Each filePath As String In Directory.GetFiles(sourceFolderPath)
            Dim fileName As String = Path.GetFileName(filePath)
            Dim destinationFilePath As String = Path.Combine(destinationFolderPath, fileName)
            File.Copy(filePath, destinationFilePath, True)
        Next

        ' Copia ricorsivamente le sottodirectory
        For Each sourceSubDirectoryPath As String In Directory.GetDirectories(sourceFolderPath)
            Dim subDirectoryName As String = New DirectoryInfo(sourceSubDirectoryPath).Name
            Dim destinationSubDirectoryPath As String = Path.Combine(destinationFolderPath, subDirectoryName)
            Directory.CreateDirectory(destinationSubDirectoryPath)
            CopyFolder(sourceSubDirectoryPath, destinationSubDirectoryPath)
        Next
    End Sub

    ''' <summary>
    ''' Used only in temp-folder mode: it replaces the shared zenvozoU.db with the temp copy and
    ''' then removes the zenvozoU.temp marker. If the copy throws, the catch skips the marker
    ''' deletion, so other instances keep refusing to copy the template.
    ''' </summary>
    Public Shared Sub ChiudiConnServer()
        If bDatiServer Then
            Try
                If My.Computer.FileSystem.FileExists(percorsoDb & "\zenvozoU.db") Then My.Computer.FileSystem.DeleteFile(percorsoDb & "\zenvozoU.db")
                My.Computer.FileSystem.CopyFile(My.Computer.FileSystem.SpecialDirectories.Temp & "\zenvozoU.db", percorsoDb & "\zenvozoU.db")
                If My.Computer.FileSystem.FileExists(percorsoDb & "\zenvozoU.temp") Then My.Computer.FileSystem.DeleteFile(percorsoDb & "\zenvozoU.temp")
            Catch ex As Exception
                MessageBox.Show("chiudi conn " & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Puts val into the SQL text as given, so text values must carry their own quotes. For
    ''' example, UpdateCampo(cnn, "pareti", "note", "TEXT", "''", "'x'", 5, "nr", 2) runs "UPDATE
    ''' pareti SET note='x' WHERE ID=5 AND nr=2". If the update fails, the method adds campo with
    ''' type tipo and default val0, sets every row to val0, and retries the update. Any error in
    ''' that path is swallowed.
    ''' </summary>
    Public Shared Sub UpdateCampo(ByRef cnn As OleDbConnection, tabella As String, campo As String, tipo As String, val0 As String, val As String, ID As Integer, Optional sID1 As String = "", Optional ID1 As Integer = 0)
        Dim cmd As OleDbCommand
        Dim sSql As String

        sSql = String.Format("UPDATE {0} SET {1}={2} WHERE ID={3}", tabella, campo, val, ID)
        ' With sID1 empty only the ID condition is used and ID1 is ignored.
        If sID1 <> "" Then
            sSql &= String.Format(" AND {0}={1}", sID1, ID1)
        End If

        cmd = New OleDbCommand("", cnn)
        cmd.CommandText = sSql
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Try
                cmd.CommandText = String.Format("ALTER TABLE {0} ADD {1} {2} DEFAULT {3}", tabella, campo, tipo, val0)
                cmd.ExecuteNonQuery()
                If val0 <> "" Then
                    cmd.CommandText = String.Format("UPDATE {0} SET {1}={2}", tabella, campo, val0)
                    cmd.ExecuteNonQuery()
                End If
                cmd.CommandText = sSql
                cmd.ExecuteNonQuery()
            Catch
            End Try
        End Try
    End Sub


    ''' <summary>
    ''' Same steps as the OleDb overload, run through a SQLite command.
    ''' </summary>
    Public Shared Sub UpdateCampo(ByRef cnn As SQLiteConnection, tabella As String, campo As String, tipo As String, val0 As String, val As String, ID As Integer, Optional sID1 As String = "", Optional ID1 As Integer = 0)
        Dim cmd As SQLiteCommand
        Dim sSql As String

        sSql = String.Format("UPDATE {0} SET {1}={2} WHERE ID={3}", tabella, campo, val, ID)
        If sID1 <> "" Then
            sSql &= String.Format(" AND {0}={1}", sID1, ID1)
        End If

        cmd = New SQLiteCommand("", cnn)
        cmd.CommandText = sSql
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Try
                cmd.CommandText = String.Format("ALTER TABLE {0} ADD {1} {2} DEFAULT {3}", tabella, campo, tipo, val0)
                cmd.ExecuteNonQuery()
                If val0 <> "" Then
                    cmd.CommandText = String.Format("UPDATE {0} SET {1}={2}", tabella, campo, val0)
                    cmd.ExecuteNonQuery()
                End If
                cmd.CommandText = sSql
                cmd.ExecuteNonQuery()
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Copies colOrig into colDest row by row, in IDtab order, but only where the value is above 0;
    ''' rows with 0 or less keep their colDest value. A value that cannot convert to Double ends the
    ''' whole loop, so later rows are not copied. Errors are swallowed.
    ''' </summary>
    Public Shared Sub CopiaColonna(cnn As SQLiteConnection, tabella As String, IDtab As String, colOrig As String, colDest As String)
        Try
            ' A separate command does the updates, because the reader keeps its own command busy
            ' while rows are being read.
            Dim cmd As New SQLiteCommand(cnn)
            Dim dr As SQLiteDataReader = New SQLiteCommand(String.Format("SELECT * FROM {0} ORDER BY {1}", tabella, IDtab), cnn).ExecuteReader
            While dr.Read
                Try
                    Dim colV = CDbl(dr(colOrig))
                    If colV > 0 Then
                        Dim ID = CInt(dr(IDtab))
                        ' The number's text is passed through ZenvozoUtil.VirgPunto before it goes
                        ' into the SQL.
                        cmd.CommandText = String.Format("UPDATE {0} SET {1}={2} WHERE {3}={4}", tabella, colDest, ZenvozoUtil.VirgPunto(colV.ToString), IDtab, ID)
                        cmd.ExecuteNonQuery()
                    End If
                Catch
                    Exit While
                End Try
            End While
            dr.Close()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Plain CREATE TABLE, so it throws if materiali already exists. ID is an ordinary INT with
    ''' default 0, not a key, so callers must supply IDs.
    ''' </summary>
    Public Shared Sub CreaTabMateriali(cnn As SQLiteConnection)
        Dim sSql As String
        Dim cmd As SQLiteCommand

        sSql = "CREATE TABLE materiali("
        sSql &= "ID INT DEFAULT 0,"
        sSql &= "nr INT DEFAULT 0,"
        sSql &= "cat VARCHAR(3),"
        sSql &= "descr VARCHAR(255),"
        sSql &= "spess DOUBLE DEFAULT 0,"
        sSql &= "rho DOUBLE DEFAULT 0,"
        sSql &= "lambda DOUBLE DEFAULT 0,"
        sSql &= "c DOUBLE DEFAULT 0,"
        sSql &= "mu DOUBLE DEFAULT 0,"
        sSql &= "bUte TINYINT DEFAULT 0,"
        sSql &= "azienda VARCHAR(255),"
        sSql &= "lambdaD DOUBLE DEFAULT 0,"
        sSql &= "tipo INTEGER DEFAULT 0,"
        sSql &= "Tprog DOUBLE DEFAULT 0,"
        sSql &= "fT DOUBLE DEFAULT 0,"
        sSql &= "W100 DOUBLE DEFAULT 0,"
        sSql &= "URrif DOUBLE DEFAULT 0,"
        sSql &= "Wrif DOUBLE DEFAULT 0,"
        sSql &= "fw DOUBLE DEFAULT 0,"
        sSql &= "URprog DOUBLE DEFAULT 0,"
        sSql &= "rigDin DOUBLE DEFAULT 0)"
        cmd = New SQLiteCommand(sSql, cnn)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Like CreaTabMateriali, this throws if paretiMat already exists; rows link to a wall through
    ''' IDpar and to a material through IDmat.
    ''' </summary>
    Public Shared Sub CreaTabParetiMat(cnn As SQLiteConnection)
        Dim sSql As String
        Dim cmd As SQLiteCommand

        sSql = "CREATE TABLE paretiMat("
        sSql &= "IDpar INT DEFAULT 0,"
        sSql &= "nr INT DEFAULT 0,"
        sSql &= "IDmat INT DEFAULT 0,"
        sSql &= "cat VARCHAR(3),"
        sSql &= "descr TEXT DEFAULT '',"
        sSql &= "descrMulti TEXT DEFAULT '',"
        sSql &= "spess DOUBLE DEFAULT 0,"
        sSql &= "lambda DOUBLE DEFAULT 0,"
        sSql &= "rho DOUBLE DEFAULT 0,"
        sSql &= "c DOUBLE DEFAULT 0,"
        sSql &= "mu DOUBLE DEFAULT 0,"
        sSql &= "epsInt DOUBLE DEFAULT 0,"
        sSql &= "epsEst DOUBLE DEFAULT 0,"
        sSql &= "vent TINYINT DEFAULT 0,"
        sSql &= "areaVent DOUBLE DEFAULT 0,"
        sSql &= "bUte TINYINT DEFAULT 0)"
        cmd = New SQLiteCommand(sSql, cnn)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Creates sdvar, one row per (IDmat, ur) pair with its sd value; it throws if the table
    ''' exists.
    ''' </summary>
    Public Shared Sub CreaTabSdVar(cnn As SQLiteConnection)
        Dim sSql As String
        Dim cmd As SQLiteCommand

        sSql = "CREATE TABLE sdvar ("
        sSql &= "IDmat INTEGER DEFAULT 0,"
        sSql &= "ur DOUBLE DEFAULT 0,"
        sSql &= "sd DOUBLE DEFAULT 0)"
        cmd = New SQLiteCommand(sSql, cnn)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Returns the total number of matching walls but adds to the grid only those with index iIni
    ''' to iIni+nRec-1. For example, with 35 matches, iIni 20 and nRec 10, rows 21 to 30 are shown
    ''' and 35 is returned. bDb 1 reads pareti11552 through conn; any other value reads pareti
    ''' through connUte.
    ''' </summary>
    Public Shared Function CaricaPareti(bOrient As Integer, ByRef grdPar As DataGridView, sFiltro As String, bDb As Byte, nRec As Integer, iIni As Integer) As Integer
        Dim oCmd As IDbCommand
        Dim sSql As String
        Dim dr As IDataReader
        Dim i As Integer
        If bOrient = -1 Then
            CaricaPareti = 0
            Exit Function
        End If
        If bDb = 1 Then
            oCmd = New OleDbCommand With {.Connection = conn}
            sSql = "SELECT * FROM pareti11552 WHERE U>0"
        Else
            oCmd = New SQLiteCommand With {.Connection = connUte}
            sSql = "SELECT * FROM pareti WHERE U>0"
        End If
        ' bOrient 0 keeps orient=0, 1 keeps orient>0 and 2 keeps orient=-1; any other value adds
        ' no orientation filter.
        Select Case bOrient
            Case 0
                sSql &= " AND orient=0"
            Case 1
                sSql &= " AND orient>0"
            Case 2
                sSql &= " AND orient=-1"
        End Select
        If Not String.IsNullOrEmpty(sFiltro) Then
            ' The "?" marker is positional, so the one unnamed parameter works with both the OleDb
            ' and the SQLite command.
            sSql &= " AND descr LIKE ?"
            Dim pFiltro As IDbDataParameter = oCmd.CreateParameter()
            pFiltro.Value = "%" & sFiltro & "%"
            oCmd.Parameters.Add(pFiltro)
        End If
        sSql &= " ORDER BY IDpar"
        oCmd.CommandText = sSql
        Try
            ' On a query error the grid is left as it was and 0 is returned.
            dr = oCmd.ExecuteReader
        Catch
            CaricaPareti = 0
            Exit Function
        End Try
        With grdPar
            .Rows.Clear()
            i = 0
            ' bOrient -1 has already returned, but any other negative value stops the loop after
            ' one Read, so the grid is cleared and 0 is returned.
            While dr.Read AndAlso bOrient >= 0
                If i >= iIni And i < iIni + nRec Then
                    .Rows.Add()
                    ' The grid must have columns named descr, spess, massaSup and U.
                    .Rows(.RowCount - 1).HeaderCell.Value = dr("IDpar").ToString
                    .Rows(.RowCount - 1).Cells("descr").Value = dr("descr").ToString
                    .Rows(.RowCount - 1).Cells("spess").Value = CDbl(dr("spess"))
                    .Rows(.RowCount - 1).Cells("massaSup").Value = CDbl(dr("massaSup"))
                    .Rows(.RowCount - 1).Cells("U").Value = CDbl(dr("U"))
                End If
                i += 1
            End While
            .CurrentCell = Nothing
            .ClearSelection()
        End With
        dr.Close()
        ' The count includes rows outside the window and is what ScriviNr expects as nr.
        CaricaPareti = i
    End Function

    ''' <summary>
    ''' Takes g from finTrasp when a matching row exists and from finestre otherwise. GROUP BY gives
    ''' one row per window.
    ''' </summary>
    Public Shared Sub CaricaFinestre(ByRef grd As DataGridView, sFiltro As String)
        Dim sSql As String = "SELECT DISTINCT(finestre.ID), finestre.descr, finestre.U, finestre.area, COALESCE(finTrasp.g, finestre.g) AS g "
        sSql &= "FROM finestre "
        sSql &= "LEFT JOIN finTrasp ON finestre.ID=finTrasp.ID "
        If Not String.IsNullOrEmpty(sFiltro) Then sSql &= "WHERE finestre.descr LIKE @filtro "
        sSql &= "GROUP BY finestre.ID "
        sSql &= "ORDER BY finestre.ID"
        Dim cmd As New SQLiteCommand(sSql, connUte)
        If Not String.IsNullOrEmpty(sFiltro) Then cmd.Parameters.AddWithValue("@filtro", "%" & sFiltro & "%")
        Dim dr As SQLiteDataReader
        Try
            dr = cmd.ExecuteReader
        Catch
            ' Replace changes every "ID" in the text, so "finestre.ID=finTrasp.ID" becomes
            ' "finestre.IDfin=finTrasp.IDfin"; this serves tables keyed by IDfin.
            cmd.CommandText = cmd.CommandText.Replace("ID", "IDfin")
            Try
                dr = cmd.ExecuteReader
            Catch
                Exit Sub
            End Try
        End Try
        With grd.Rows
            .Clear()
            While dr.Read
                .Add()
                Try
                    ' Which column exists depends on which of the two queries succeeded.
                    .Item(.Count - 1).HeaderCell.Value = dr("ID").ToString
                Catch
                    .Item(.Count - 1).HeaderCell.Value = dr("IDfin").ToString
                End Try
                ' Cells are filled by position, so the grid's first four columns must be
                ' description, U, area and g.
                .Item(.Count - 1).Cells(0).Value = dr("descr").ToString
                .Item(.Count - 1).Cells(1).Value = CDbl(dr("U"))
                .Item(.Count - 1).Cells(2).Value = CDbl(dr("area"))
                .Item(.Count - 1).Cells(3).Value = CDbl(dr("g"))
            End While
        End With
        dr.Close()
        grd.CurrentCell = Nothing
        grd.ClearSelection()
    End Sub

    ''' <summary>
    ''' Category aliases widen the match. For example, cat "Bw" gives "WHERE (cat='Bw' OR cat='BW1'
    ''' OR cat='BW2' OR cat='BW')". SQLite's = is case-sensitive by default, so "Bw" and "BW" are
    ''' separate values.
    ''' </summary>
    Public Shared Sub CaricaPonti(cat As String, ByRef grd As DataGridView, sFiltro As String)
        Dim sSql As String = "SELECT * FROM ponti "
        If Not String.IsNullOrEmpty(cat) Then
            sSql &= String.Format(" WHERE (cat='{0}'", cat)
            Select Case cat
                Case "Wa"
                    sSql &= " OR cat='W'"
                Case "Ca"
                    sSql &= " OR cat='C'"
                Case "Bw"
                    sSql &= " OR cat='BW1' OR cat='BW2' OR cat='BW'"
            End Select
            sSql &= ")"
        End If
        ' WHERE or AND is chosen by whether a category clause was already written.
        If Not String.IsNullOrEmpty(sFiltro) Then
            If String.IsNullOrEmpty(cat) Then
                sSql &= " WHERE"
            Else
                sSql &= " AND"
            End If
            sSql &= " descr LIKE @filtro"
        End If
        sSql &= " ORDER BY ID"
        Dim cmd As New SQLiteCommand With {.CommandText = sSql, .Connection = connUte}
        If Not String.IsNullOrEmpty(sFiltro) Then cmd.Parameters.AddWithValue("@filtro", "%" & sFiltro & "%")
        Dim dr As SQLiteDataReader
        Try
            dr = cmd.ExecuteReader
        Catch
            Exit Sub
        End Try
        ' iRow always indexes the row just added, which holds because the grid is cleared before
        ' reading.
        Dim iRow As Integer = 0
        With grd
            grd.Rows.Clear()
            While dr.Read
                .Rows.Add()
                .Rows(iRow).HeaderCell.Value = dr("ID").ToString
                .Rows(iRow).Cells(0).Value = ZenvozoUtil.NomeCatPonti(dr("cat").ToString)
                .Rows(iRow).Cells(1).Value = dr("descr").ToString
                .Rows(iRow).Cells(2).Value = CDbl(dr("PsiInt"))
                .Rows(iRow).Cells(3).Value = CDbl(dr("PsiEst"))
                iRow += 1
            End While
            grd.CurrentCell = Nothing
            grd.ClearSelection()
        End With
        dr.Close()
    End Sub

    ''' <summary>
    ''' For example, nr 35, iIni 20 and nRec 10 give "Elementi 21-30 di 35" with Next enabled. iIni
    ''' 30 gives "Elementi 31-35 di 35" with Next disabled. Prev is enabled whenever iIni is above
    ''' 0.
    ''' </summary>
    Public Shared Sub ScriviNr(nr As Integer, iIni As Integer, nRec As Integer, ByRef btnPrec As Button, ByRef btnSucc As Button, ByRef lblNrElem As Label)
        btnPrec.Enabled = iIni > 0
        If nr > iIni + nRec Then
            btnSucc.Enabled = True
            lblNrElem.Text = String.Format("Elementi {0}-{1} di {2}", iIni + 1, iIni + nRec, nr)
        Else
            btnSucc.Enabled = False
            lblNrElem.Text = String.Format("Elementi {0}-{1} di {2}", iIni + 1, nr, nr)
        End If
    End Sub
End Class
