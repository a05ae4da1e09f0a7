' Moves the shared prog object between memory and SQLite project files. Apri opens a file, or a
' temp copy of it, and ApriProg rebuilds prog from the prog, anagr and ponti tables, calling
' ApriPonte once per ponti row to rebuild each element with its layers, node grid, boundary rows
' and terreno data. Salva works on a temp copy: it copies either the template or the current file,
' writes into the copy through SalvaProg (whole project) or SalvaPonte (one element), then copies
' it back over sFile. Most writes try an UPDATE first; if it throws, they add the columns with
' ALTER TABLE, set every existing row to a default and repeat the UPDATE, so tables lacking those
' columns are extended in place. SalvaArch and SalvaPonArch push elements into the connUte
' connection, matching existing rows by descr.
Imports it.zenvozo.Base
Imports System.Data.OleDb

Imports System.Data.SQLite


Module modIO


    ''' <summary>
    ''' Path of the project file in use. Salva prompts for a name when it is empty, Apri sets it,
    ''' and Salva may replace it with a timestamped name when copying back fails. It keeps the
    ''' chosen path even when Apri had to open a temp copy, so the window title and a later Salva
    ''' use that path.
    ''' </summary>
    Public sFile As String

    ''' <summary>
    ''' Creates the terreno table used for GF elements. A failure, for example because the table
    ''' already exists, is only shown in a message box and not thrown, so the caller continues and
    ''' re-runs the statement that found the table missing.
    ''' </summary>
    Public Sub CreaTabTerraGF(ByRef cnn As SQLiteConnection)
        Dim Sql As String = "CREATE TABLE terreno ("
        Sql &= "IDponte INTEGER DEFAULT (0),"
        Sql &= "IDterr TINYINT DEFAULT (0),"
        Sql &= "area DOUBLE DEFAULT (0),"
        Sql &= "perimetro DOUBLE DEFAULT (0),"
        Sql &= "lambda DOUBLE DEFAULT (0),"
        Sql &= "mu DOUBLE DEFAULT (0))"

        Dim cmd As New SQLiteCommand(Sql, cnn)

        Try
            cmd.ExecuteNonQuery()
        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the ponti table, one row per element keyed by ID. It holds every column SalvaPonte
    ''' writes except Test and URest, so the first save of an element into a table created here goes
    ''' through the ALTER TABLE branch that adds those two. Errors are reported in a message box,
    ''' not thrown.
    ''' </summary>
    Public Sub CreaTabPontiIris(ByRef cnn As SQLiteConnection)
        Dim Sql As String = "CREATE TABLE ponti ("
        Sql &= "ID INTEGER DEFAULT (0),"
        Sql &= "cat TEXT,"
        Sql &= "tipo INTEGER DEFAULT (0),"
        Sql &= "descr TEXT,"
        Sql &= "Te DOUBLE DEFAULT (0),"
        Sql &= "Ti DOUBLE DEFAULT (0),"
        Sql &= "URe DOUBLE DEFAULT (0),"
        Sql &= "URi DOUBLE DEFAULT (0),"
        Sql &= "bNrisc INTEGER DEFAULT (-1),"
        Sql &= "Ti2 DOUBLE DEFAULT (0),"
        Sql &= "URi2 DOUBLE DEFAULT (0),"
        Sql &= "indMese INTEGER DEFAULT (0),"
        Sql &= "bCliDefault TINYINT DEFAULT (0),"
        Sql &= "m INTEGER DEFAULT (0),"
        Sql &= "n INTEGER DEFAULT (0),"
        Sql &= "mAdd INTEGER DEFAULT (0),"
        Sql &= "nAdd INTEGER DEFAULT (0),"
        Sql &= "mAdd1 INTEGER DEFAULT (0),"
        Sql &= "nAdd1 INTEGER DEFAULT (0),"
        Sql &= "PsiInt DOUBLE DEFAULT (0),"
        Sql &= "PsiEst DOUBLE DEFAULT (0), "
        Sql &= "bCond TINYINT DEFAULT (0),"
        Sql &= "bMuffa TINYINT DEFAULT (0),"
        Sql &= "Rse DOUBLE DEFAULT (0),"
        Sql &= "RsiV DOUBLE DEFAULT (0),"
        Sql &= "RsiOa DOUBLE DEFAULT (0),"
        Sql &= "RsiOb DOUBLE DEFAULT (0))"

        Dim cmd As New SQLiteCommand(Sql, cnn)

        Try
            cmd.ExecuteNonQuery()
        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates condContorno, holding one row per boundary index nr for each element ID. Because
    ''' bAmbNrisc and btr are already declared here, the ALTER TABLE fallback in SalvaCondContorno
    ''' only runs on tables created without them.
    ''' </summary>
    Public Sub CreaTabCondContorno(ByRef cnn As SQLiteConnection)
        Dim Sql As String = "CREATE TABLE condContorno (
        ID INTEGER DEFAULT 0,
        nr TINYINT Default 0,
        bInt INTEGER DEFAULT -1,
        temp DOUBLE Default 0,
        ur DOUBLE DEFAULT 0,
        bAmbNrisc INTEGER DEFAULT 0,
        btr DOUBLE DEFAULT 0)"

        Dim cmd As New SQLiteCommand(Sql, cnn)

        Try
            cmd.ExecuteNonQuery()
        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates matPonti, which holds the material layers and node cells of every element. tipo
    ''' tells which list a row belongs to. n is the 1-based layer position for wall rows, while m
    ''' and n are the 0-based grid cell for tipo 'nodo'. The colour columns default to 255, which
    ''' ApriPonte reads as no stored colour.
    ''' </summary>
    Public Sub CreaTabMatPonti(ByRef cnn As SQLiteConnection)
        Dim Sql As String = "CREATE TABLE matPonti ("
        Sql &= "ID INTEGER DEFAULT (0),"
        Sql &= "tipo TEXT,"
        Sql &= "n INTEGER DEFAULT (0),"
        Sql &= "m INTEGER DEFAULT (0),"
        Sql &= "cat TEXT,"
        Sql &= "descr TEXT,"
        Sql &= "lambda DOUBLE DEFAULT (0),"
        Sql &= "mu DOUBLE DEFAULT (0),"
        Sql &= "spess DOUBLE DEFAULT (0),"
        Sql &= "colR	INTEGER DEFAULT 255,"
        Sql &= "colG	INTEGER DEFAULT 255,"
        Sql &= "colB INTEGER DEFAULT 255)"

        Dim cmd As New SQLiteCommand(Sql, cnn)

        Try
            cmd.ExecuteNonQuery()
        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Replaces prog with a new project read from the open connection: header and climate data come
    ''' from the first prog row, owner data from anagr if present, then one element per ponti row
    ''' via ApriPonte. Columns that may be absent are read inside Try blocks that keep the new
    ''' object's defaults. IDcom and alt are required, and an exception from them reaches Apri,
    ''' which restores the cursor and rethrows.
    ''' </summary>
    Public Sub ApriProg(ByRef cnn As SQLiteConnection)
        ' Assigned before any read, so a file that fails halfway leaves a partly filled new
        ' project in prog rather than the previous one.
        prog = New ClsProgIris
        Dim cmd As New SQLiteCommand("SELECT * FROM prog", cnn)

        Dim rsProg As SQLiteDataReader = Nothing
        ' If prog cannot be queried, the same command is retried on clima. When both fail, rsProg
        ' stays Nothing and the whole header block is skipped, leaving descr, climate and condInt
        ' at their defaults.
        Try
            rsProg = cmd.ExecuteReader
        Catch ex As System.Exception
            'In versioni precedenti non erano previsti più clima! Es. 384
            cmd.CommandText = "SELECT * FROM clima"
            Try
                rsProg = cmd.ExecuteReader
            Catch ex2 As System.Exception

            End Try

        End Try
        If Not rsProg Is Nothing Then

            ' Only the first row of the result is used.
            rsProg.Read()
            Try
                prog.descr = rsProg("descr").ToString
            Catch
            End Try
            With prog.clima
                ' When sigla or siglaRif cannot be read, the code reads IDprov instead and looks
                ' up sigla in the prov table through the climate object's OleDb connection
                ' ConnCli. SiglaRif then keeps whatever value it had before the failing read.
                Try
                    .Sigla = rsProg("sigla").ToString
                    .SiglaRif = rsProg("siglaRif").ToString
                Catch
                    Dim idProv As Integer = CInt(rsProg("IDprov"))
                    Dim cmdProv As New OleDbCommand("SELECT sigla FROM prov WHERE ID=" & idProv, .ConnCli)
                    .Sigla = cmdProv.ExecuteScalar.ToString
                End Try
                .IDcomune = CInt(rsProg("IDcom"))
                .Alt = CInt(rsProg("alt"))
            End With
            ' All condInt fields share one Try. If a column is missing, the fields assigned before
            ' it keep their file values and the rest keep the defaults of the new project.
            Try
                With prog.condInt
                    .IndClass = rsProg("indClass")
                    .Tint = rsProg("Tint")
                    .PhiI = rsProg("PhiI")
                    .G = rsProg("prodVap")
                    .RicAria = rsProg("ricAria")
                    .Vol = rsProg("vol")
                    .TipoCalcSup = rsProg("tipoCondInt")
                End With
            Catch
            End Try

            rsProg.Close()
        End If

        ' anagr is optional. When the query fails nothing is assigned, and when it has rows only
        ' the first is read. The Catch closes any reader left open before the ponti query is run.
        Try
            cmd.CommandText = "SELECT * FROM anagr" 'introdotta con INVELOP 378
            rsProg = cmd.ExecuteReader()
            If rsProg.HasRows Then
                rsProg.Read()
                With prog.anagr
                    .committente = rsProg("committente").ToString
                    .indirizzo = rsProg("indirizzo").ToString
                    .telefono = rsProg("telefono").ToString
                    .email = rsProg("email").ToString
                    .esecutore = rsProg("esecutore").ToString
                    .commento = rsProg("commento").ToString
                End With
            End If

            rsProg.Close()
        Catch ex As System.Exception
            If Not rsProg Is Nothing Then
                If rsProg.IsClosed = False Then
                    rsProg.Close()
                End If
            End If
        End Try
        ' Elements are loaded in ID order, so list position follows stored ID. SalvaProg numbers
        ' them 1..Count by position, and Salva(ID) reads prog.ponti(ID - 1). Only this failure is
        ' reported to the user; it ends ApriProg with the header filled and no elements loaded.
        cmd.CommandText = "SELECT * FROM ponti ORDER BY ID"
        Try
            rsProg = cmd.ExecuteReader
        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try
        Do While rsProg.Read()
            ' ApriPonte returns Nothing for an unhandled cat, a missing row or a failed query, and
            ' such rows are skipped rather than added. The outer reader stays open while ApriPonte
            ' runs its own queries on the same connection.
            Dim pon As ClsPonte = ApriPonte(CInt(rsProg("ID")), cnn)
            If pon IsNot Nothing Then prog.ponti.Add(pon)
        Loop
        rsProg.Close()

    End Sub

    ''' <summary>
    ''' Writes the whole project into the open connection. It writes one prog row with header,
    ''' climate and condInt data, then one anagr row, then every element through SalvaPonte with IDs
    ''' 1..Count, updating the main form's progress bar and label as it goes. Only the first DELETE
    ''' is reported and aborts. The other statements, including those in the ALTER TABLE branches,
    ''' are unguarded here, so their exceptions propagate to Salva.
    ''' </summary>
    Public Sub SalvaProg(ByRef cnn As SQLiteConnection)
        ' The table is emptied first so it holds just the row inserted next, which is why the
        ' UPDATEs below need no WHERE clause.
        Dim cmd As New SQLiteCommand("DELETE FROM prog", cnn)
        Try
            cmd.ExecuteNonQuery()
        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try
        With prog.clima
            cmd.CommandText = "INSERT INTO prog (descr, IDcom, alt) VALUES('" &
                ZenvozoUtil.Apo2(prog.descr) & "'," &
                .IDcomune & "," &
                ZenvozoUtil.VirgPunto(.Alt.ToString) & ")"
            cmd.ExecuteNonQuery()
        End With
        ' Stored with an UPDATE rather than in the INSERT. If the sigla columns are missing, the
        ' UPDATE throws, both columns are added as VARCHAR(2), and the UPDATE is repeated.
        With prog.clima
            Try
                cmd.CommandText = "UPDATE prog SET sigla='" &
                    ZenvozoUtil.Apo2(.Sigla) & "', siglaRif='" & ZenvozoUtil.Apo2(.SiglaRif) & "'"
                cmd.ExecuteNonQuery()
            Catch
                cmd.CommandText = "ALTER TABLE prog ADD sigla VARCHAR(2)"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "ALTER TABLE prog ADD siglaRif VARCHAR(2)"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "UPDATE prog SET sigla='" &
                    ZenvozoUtil.Apo2(.Sigla) & "', siglaRif='" & ZenvozoUtil.Apo2(.SiglaRif) & "'"
                cmd.ExecuteNonQuery()
            End Try

        End With
        ' Same pattern for condInt: on failure the columns are added with the defaults given in
        ' the ALTER statement, the row is set to those defaults, and it is then overwritten with
        ' the current values. Numeric values pass through VirgPunto before being concatenated into
        ' the SQL.
        Try
            With prog.condInt
                cmd.CommandText = "UPDATE prog SET tipoCondInt=" & .TipoCalcSup &
                    ", indClass=" & .IndClass &
                    ", Tint=" & ZenvozoUtil.VirgPunto(.Tint.ToString) &
                    ", PhiI=" & ZenvozoUtil.VirgPunto(.PhiI.ToString) &
                    ", prodVap=" & ZenvozoUtil.VirgPunto(.G.ToString) &
                    ", ricAria=" & ZenvozoUtil.VirgPunto(.RicAria.ToString) &
                    ",vol=" & ZenvozoUtil.VirgPunto(.Vol.ToString)
            End With
            cmd.ExecuteNonQuery()
        Catch
            cmd.CommandText = "ALTER TABLE prog ADD tipoCondInt TINYINT DEFAULT 1, indClass  TINYINT DEFAULT 0, Tint DOUBLE DEFAULT 20, PhiI  DOUBLE DEFAULT 65, prodVap  DOUBLE DEFAULT 0.25, ricAria  DOUBLE DEFAULT 0.3,vol DOUBLE DEFAULT 0"
            cmd.ExecuteNonQuery()
            cmd.CommandText = "UPDATE prog SET tipoCondInt=1, indClass=0, Tint=20, PhiI=65, prodVap=0.25, ricAria=0.3,vol=0"
            cmd.ExecuteNonQuery()
            With prog.condInt
                cmd.CommandText = "UPDATE prog SET tipoCondInt=" & .TipoCalcSup &
                    ", indClass=" & .IndClass &
                    ", Tint=" & ZenvozoUtil.VirgPunto(.Tint.ToString) &
                    ", PhiI=" & ZenvozoUtil.VirgPunto(.PhiI.ToString) &
                    ", prodVap=" & ZenvozoUtil.VirgPunto(.G.ToString) &
                    ", ricAria=" & ZenvozoUtil.VirgPunto(.RicAria.ToString) &
                    ",vol=" & ZenvozoUtil.VirgPunto(.Vol.ToString)
            End With
            cmd.ExecuteNonQuery()
        End Try

        ' A failing DELETE, for example when there is no anagr table, is ignored; the INSERT that
        ' follows is not guarded.
        cmd.CommandText = "DELETE FROM anagr" 'introdotta con INVELOP 378
        Try
            cmd.ExecuteNonQuery()
        Catch ex As System.Exception
        End Try

        With prog.anagr
            cmd.CommandText = "INSERT INTO anagr (committente, indirizzo, telefono, email, esecutore, commento) VALUES ('" &
                ZenvozoUtil.Apo2(.committente) & "', '" &
                ZenvozoUtil.Apo2(.indirizzo) & "', '" &
                ZenvozoUtil.Apo2(.telefono) & "', '" &
                ZenvozoUtil.Apo2(.email) & "', '" &
                ZenvozoUtil.Apo2(.esecutore) & "', '" &
                ZenvozoUtil.Apo2(.commento) & "')"
            cmd.ExecuteNonQuery()
        End With
        Dim ID As Integer

        ' IDs come from the list position starting at 1, and the bar is set before the increment.
        ' With three elements, SalvaPonte gets IDs 1, 2 and 3 while the bar shows 0, 1 and 2
        ' against a maximum of 3.
        FrmMainIris.prbCalc.Maximum = prog.ponti.Count
        For Each pon As ClsPonte In prog.ponti
            FrmMainIris.prbCalc.Value = ID
            ID += 1
            FrmMainIris.lblIDpon.Text = "Ponte " & ID & " su " & prog.ponti.Count
            SalvaPonte(ID, pon, cnn)

            ' Processes pending window messages so the bar and label repaint between elements.
            My.Application.DoEvents()
        Next


    End Sub


    ''' <summary>
    ''' Rewrites one element under the given ID. It writes the ponti row (basic columns by INSERT,
    ''' the rest by separate UPDATEs with ALTER TABLE fallbacks), the matPonti rows for the four
    ''' layer lists and the node grid, the terreno row for cat GF, and finally the condContorno
    ''' rows. Earlier rows for that ID are deleted first, so calling it again for the same ID
    ''' replaces that element's rows. It serves project files and, through SalvaPonArch, the archive
    ''' connection.
    ''' </summary>
    Public Sub SalvaPonte(ByVal ID As Integer,
                          ByRef pon As ClsPonte,
                          ByRef cnn As SQLiteConnection)
        ' If the DELETE fails, the ponti table is assumed missing: it is created and the DELETE
        ' re-run, and a second failure propagates to the caller.
        Dim cmd As New SQLiteCommand("DELETE FROM ponti WHERE ID=" & ID, cnn)
        Dim i As Integer

        Try
            cmd.ExecuteNonQuery()
        Catch ex As System.Exception
            CreaTabPontiIris(cnn)
            cmd.ExecuteNonQuery()
        End Try

        With pon
            ' Only these columns go into the INSERT; each later group is written by its own
            ' UPDATE, so a missing column affects only its group. The row's other columns hold
            ' their column defaults until those UPDATEs run.
            cmd.CommandText = "INSERT INTO ponti (ID,cat,tipo,descr,m,n) VALUES (" &
                              ID & ",'" & ZenvozoUtil.Apo2(.Cat) & "'," & .Tipo & ",'" &
                              ZenvozoUtil.Apo2(.descr) & "'," & .nodo.M & "," & .nodo.N & ")"
            cmd.ExecuteNonQuery()
            ' Pattern repeated below: try the UPDATE; if it throws, add the group's columns, set
            ' them on every existing row of the table, then repeat the UPDATE for this ID. Here
            ' and in several groups below the fallback is unguarded, so an error inside it ends
            ' SalvaPonte with an exception.
            Try
                cmd.CommandText = "UPDATE ponti SET mAdd=" & .nodo.Madd &
                        ", nAdd=" & .nodo.Nadd &
                        ", mAdd1=" & .nodo.Madd1 &
                        ", nAdd1=" & .nodo.Nadd1 & " WHERE ID=" & ID
                cmd.ExecuteNonQuery()

            Catch ex As System.Exception
                cmd.CommandText = "ALTER TABLE ponti ADD mAdd INTEGER DEFAULT 0"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "ALTER TABLE ponti ADD nAdd INTEGER DEFAULT 0"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "ALTER TABLE ponti ADD mAdd1 INTEGER DEFAULT 0"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "ALTER TABLE ponti ADD nAdd1 INTEGER DEFAULT 0"
                cmd.ExecuteNonQuery()
                ' The values written to all rows here (4, 4, 0, 0) differ from the ALTER defaults
                ' of 0, so other elements already in the table end up with these values.
                cmd.CommandText = "UPDATE ponti SET mAdd=4, nAdd=4, mAdd1=0, nAdd1=0"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "UPDATE ponti SET mAdd=" & .nodo.Madd &
                    ", nAdd=" & .nodo.Nadd &
                    ", mAdd1=" & .nodo.Madd1 &
                    ", nAdd1=" & .nodo.Nadd1 & " WHERE ID=" & ID
                cmd.ExecuteNonQuery()

            End Try
            Try
                'Versione 4.7.0.3-----------------------------------------------------------------------
                cmd.CommandText = "UPDATE ponti SET indMese=" & .cli.IndMese & " WHERE ID=" & ID
                cmd.ExecuteNonQuery()
            Catch ex As System.Exception
                cmd.CommandText = "ALTER TABLE ponti ADD indMese INTEGER DEFAULT (0)"
                cmd.ExecuteNonQuery()

                cmd.CommandText = "UPDATE ponti SET indMese=0"
                cmd.ExecuteNonQuery()

                cmd.CommandText = "UPDATE ponti SET indMese=" & .cli.IndMese & " WHERE ID=" & ID
                cmd.ExecuteNonQuery()

            End Try
            With .cli
                'Versione 4.9.0.3-----------------------------------------------------------------------
                Try
                    cmd.CommandText = "UPDATE ponti SET bCliDefault=" & .Bdefault & " WHERE ID=" & ID
                    cmd.ExecuteNonQuery()
                Catch ex As System.Exception
                    ' Unlike most added columns, bCliDefault defaults to 1, and every existing row
                    ' is set to 1 before this element's value is written.
                    cmd.CommandText = "ALTER TABLE ponti ADD bCliDefault TINYINT DEFAULT (1)"
                    cmd.ExecuteNonQuery()

                    cmd.CommandText = "UPDATE ponti SET bCliDefault=1"
                    cmd.ExecuteNonQuery()

                    cmd.CommandText = "UPDATE ponti SET bCliDefault=" & .Bdefault & " WHERE ID=" & ID
                    cmd.ExecuteNonQuery()
                End Try
                'Versione 5.1.0.5-----------------------------------------------------------------------
                Try
                    ' Test and URest are not created by CreaTabPontiIris, so on a table made there
                    ' this UPDATE fails the first time and the branch below adds the two columns;
                    ' later saves find them present.
                    cmd.CommandText = "UPDATE ponti SET Test=" & ZenvozoUtil.VirgPunto(.Test.ToString) & ", URest=" & ZenvozoUtil.VirgPunto(.UrEst.ToString) & " WHERE ID=" & ID
                    cmd.ExecuteNonQuery()
                Catch ex As System.Exception
                    cmd.CommandText = "ALTER TABLE ponti ADD Test DOUBLE DEFAULT 0"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "ALTER TABLE ponti ADD URest DOUBLE DEFAULT 0"
                    cmd.ExecuteNonQuery()

                    cmd.CommandText = "UPDATE ponti SET Test=0, URest=0"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "UPDATE ponti SET Test=" & ZenvozoUtil.VirgPunto(.Test.ToString) & ", URest=" & ZenvozoUtil.VirgPunto(.UrEst.ToString) & " WHERE ID=" & ID
                    cmd.ExecuteNonQuery()
                End Try
            End With

            'Versione 409 Infiltrazioni----------------------------------------------------
            Try
                cmd.CommandText = "UPDATE ponti SET bCond=" & .Bcond & ", bMuffa=" & .Bmuffa & " WHERE ID=" & ID
                cmd.ExecuteNonQuery()
            Catch ex As System.Exception
                ' Here and in the Psi group the fallback has its own Try, so a failure leaves
                ' those columns unwritten and the save continues.
                Try
                    cmd.CommandText = "ALTER TABLE ponti ADD bCond TINYINT DEFAULT 0"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "ALTER TABLE ponti ADD bMuffa TINYINT DEFAULT 0"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "UPDATE ponti SET bCond=0, bMuffa=0"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "UPDATE ponti SET bCond=" & .Bcond & ", bMuffa=" & .Bmuffa & " WHERE ID=" & ID
                    cmd.ExecuteNonQuery()
                Catch ex2 As System.Exception

                End Try
            End Try
            Try
                cmd.CommandText = "UPDATE ponti SET PsiInt=" & ZenvozoUtil.VirgPunto(.PsiInt.ToString) &
                ", PsiEst=" & ZenvozoUtil.VirgPunto(.PsiEst.ToString) & " WHERE ID=" & ID
                cmd.ExecuteNonQuery()
            Catch ex As System.Exception
                Try
                    cmd.CommandText = "ALTER TABLE ponti ADD PsiInt DOUBLE DEFAULT 0"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "ALTER TABLE ponti ADD PsiEst DOUBLE DEFAULT 0"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "UPDATE ponti SET PsiInt=0, PsiEst=0"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "UPDATE ponti SET PsiInt=" & ZenvozoUtil.VirgPunto(.PsiInt.ToString) &
                    ", PsiEst=" & ZenvozoUtil.VirgPunto(.PsiEst.ToString) & " WHERE ID=" & ID
                    cmd.ExecuteNonQuery()
                Catch ex2 As System.Exception

                End Try
            End Try

            ' Rse, RsiV, RsiOa and RsiOb are written together; as in most groups, the fallback is
            ' unguarded.
            Try
                cmd.CommandText = "UPDATE ponti SET Rse=" & ZenvozoUtil.VirgPunto(.Rse.ToString) & ", RsiV=" & ZenvozoUtil.VirgPunto(.RsiV.ToString) & ", RsiOa=" & ZenvozoUtil.VirgPunto(.RsiOa.ToString) _
            & ", RsiOb=" & ZenvozoUtil.VirgPunto(.RsiOb.ToString) & " WHERE ID=" & ID
                cmd.ExecuteNonQuery()

            Catch ex As System.Exception
                cmd.CommandText = "ALTER TABLE ponti ADD Rse DOUBLE DEFAULT 0"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "ALTER TABLE ponti ADD RsiV DOUBLE DEFAULT 0"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "ALTER TABLE ponti ADD RsiOa DOUBLE DEFAULT 0"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "ALTER TABLE ponti ADD RsiOb DOUBLE DEFAULT 0"
                cmd.ExecuteNonQuery()

                cmd.CommandText = "UPDATE ponti SET Rse=0, RsiV=0, RsiOa=0, RsiOb=0"
                cmd.ExecuteNonQuery()

                cmd.CommandText = "UPDATE ponti SET Rse=" & ZenvozoUtil.VirgPunto(.Rse.ToString) & ", RsiV=" & ZenvozoUtil.VirgPunto(.RsiV.ToString) & ", RsiOa=" & ZenvozoUtil.VirgPunto(.RsiOa.ToString) _
            & ", RsiOb=" & ZenvozoUtil.VirgPunto(.RsiOb.ToString) & " WHERE ID=" & ID
                cmd.ExecuteNonQuery()

            End Try

            'Fine versione 409 ---------------------------------------------------
        End With
        ' This element's layer and node rows are cleared before being rewritten. Only an error
        ' whose message contains "no such table" leads to creating matPonti and retrying. Any
        ' other error ends SalvaPonte here, so no layer, node, terreno or condContorno rows are
        ' written in this call.
        cmd.CommandText = "DELETE FROM matPonti WHERE ID=" & ID
        Try
            cmd.ExecuteNonQuery()
        Catch ex As System.Exception
            If ex.Message Like "*no such table*" Then
                CreaTabMatPonti(cnn)
                cmd.ExecuteNonQuery()
            Else
                Exit Sub
            End If
        End Try
        ' i counts every layer in list order, including skipped ones, so n records the position in
        ' the list. For layers A, B and C, where B has Lambda and Spess both 0, the rows get n = 1
        ' and n = 3. ApriPonte reads them back ordered by n and appends them, so C becomes the
        ' second layer.
        i = 0
        For Each mat In pon.ParInf.materiali
            i += 1
            With mat
                ' A layer is stored only when Lambda or Spess is positive; layers with both at or
                ' below zero are not written.
                If .Lambda > 0 Or .Spess > 0 Then
                    cmd.CommandText = "INSERT INTO matPonti (ID,tipo,n,cat,descr,lambda,mu,spess) VALUES (" &
                        ID & ",'par'," & i & ",'" & ZenvozoUtil.Apo2(.cat) & "','" & ZenvozoUtil.Apo2(.Descr) & "'," &
                        ZenvozoUtil.VirgPunto(.Lambda.ToString) & "," & ZenvozoUtil.VirgPunto(.Mu.ToString) & "," &
                        ZenvozoUtil.VirgPunto(.Spess.ToString) & ")"
                    cmd.ExecuteNonQuery()

                    ' Colours are written by a separate UPDATE matched on ID, tipo and n, so a
                    ' table without colR, colG and colB still receives the layer row. The fallback
                    ' adds the three columns, sets every row to 255 and retries, and its own
                    ' errors are ignored.
                    Try
                        cmd.CommandText = "UPDATE matPonti SET colR=" & .Colore.R & ", colG=" & .Colore.G & ", colB=" &
                            .Colore.B & " WHERE ID=" & ID & " AND tipo='par' AND n=" & i
                        cmd.ExecuteNonQuery()
                    Catch ex As System.Exception
                        Try
                            cmd.CommandText = "ALTER TABLE matPonti ADD colR INTEGER DEFAULT 255"
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "ALTER TABLE matPonti ADD colG INTEGER DEFAULT 255"
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "ALTER TABLE matPonti ADD colB INTEGER DEFAULT 255"
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "UPDATE matPonti SET colR=255, colG=255, colB=255"
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "UPDATE matPonti SET colR=" & .Colore.R & ", colG=" & .Colore.G & ", colB=" &
                            .Colore.B & " WHERE ID=" & ID & " AND tipo='par' AND n=" & i
                            cmd.ExecuteNonQuery()
                        Catch

                        End Try

                    End Try

                End If

            End With
        Next
        ' Same as above for SolDx with tipo 'sol'. i restarts at 0, so n is 1-based within each
        ' list.
        i = 0
        For Each mat In pon.SolDx.materiali
            i += 1
            With mat
                If .Lambda > 0 Or .Spess > 0 Then
                    cmd.CommandText = "INSERT INTO matPonti (ID,tipo,n,cat,descr,lambda,mu,spess) VALUES (" &
                        ID & ",'sol'," & i & ",'" & ZenvozoUtil.Apo2(.cat) & "','" & ZenvozoUtil.Apo2(.Descr) & "'," &
                        ZenvozoUtil.VirgPunto(.Lambda.ToString) & "," & ZenvozoUtil.VirgPunto(.Mu.ToString) & "," &
                        ZenvozoUtil.VirgPunto(.Spess.ToString) & ")"
                    cmd.ExecuteNonQuery()

                    Try
                        cmd.CommandText = "UPDATE matPonti SET colR=" & .Colore.R & ", colG=" & .Colore.G & ", colB=" &
                            .Colore.B & " WHERE ID=" & ID & " AND tipo='sol' AND n=" & i
                        cmd.ExecuteNonQuery()
                    Catch ex As System.Exception
                        Try
                            cmd.CommandText = "ALTER TABLE matPonti ADD colR INTEGER DEFAULT 255"
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "ALTER TABLE matPonti ADD colG INTEGER DEFAULT 255"
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "ALTER TABLE matPonti ADD colB INTEGER DEFAULT 255"
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "UPDATE matPonti SET colR=255, colG=255, colB=255"
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "UPDATE matPonti SET colR=" & .Colore.R & ", colG=" & .Colore.G & ", colB=" &
                            .Colore.B & " WHERE ID=" & ID & " AND tipo='sol' AND n=" & i
                            cmd.ExecuteNonQuery()
                        Catch

                        End Try

                    End Try

                End If
            End With
        Next


        ' ParSup rows use tipo 'par2'.
        i = 0
        For Each mat In pon.ParSup.materiali
            i += 1
            With mat
                If .Lambda > 0 Or .Spess > 0 Then
                    cmd.CommandText = "INSERT INTO matPonti (ID,tipo,n,cat,descr,lambda,mu,spess) VALUES (" &
                        ID & ",'par2'," & i & ",'" & ZenvozoUtil.Apo2(.cat) & "','" & ZenvozoUtil.Apo2(.Descr) & "'," &
                        ZenvozoUtil.VirgPunto(.Lambda.ToString) & "," & ZenvozoUtil.VirgPunto(.Mu.ToString) & "," &
                        ZenvozoUtil.VirgPunto(.Spess.ToString) & ")"
                    cmd.ExecuteNonQuery()
                    Try
                        cmd.CommandText = "UPDATE matPonti SET colR=" & .Colore.R & ", colG=" & .Colore.G & ", colB=" &
                            .Colore.B & " WHERE ID=" & ID & " AND tipo='par2' AND n=" & i
                        cmd.ExecuteNonQuery()
                    Catch ex As System.Exception
                        Try
                            cmd.CommandText = "ALTER TABLE matPonti ADD colR INTEGER DEFAULT 255"
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "ALTER TABLE matPonti ADD colG INTEGER DEFAULT 255"
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "ALTER TABLE matPonti ADD colB INTEGER DEFAULT 255"
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "UPDATE matPonti SET colR=255, colG=255, colB=255"
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "UPDATE matPonti SET colR=" & .Colore.R & ", colG=" & .Colore.G & ", colB=" &
                            .Colore.B & " WHERE ID=" & ID & " AND tipo='par2' AND n=" & i
                            cmd.ExecuteNonQuery()
                        Catch

                        End Try

                    End Try

                End If
            End With
        Next
        ' SolSx rows use tipo 'sol2'.
        i = 0
        For Each mat In pon.SolSx.materiali
            i += 1
            With mat
                If .Lambda > 0 Or .Spess > 0 Then
                    cmd.CommandText = "INSERT INTO matPonti (ID,tipo,n,cat,descr,lambda,mu,spess) VALUES (" &
                        ID & ",'sol2'," & i & ",'" & ZenvozoUtil.Apo2(.cat) & "','" & ZenvozoUtil.Apo2(.Descr) & "'," &
                        ZenvozoUtil.VirgPunto(.Lambda.ToString) & "," & ZenvozoUtil.VirgPunto(.Mu.ToString) & "," &
                        ZenvozoUtil.VirgPunto(.Spess.ToString) & ")"
                    cmd.ExecuteNonQuery()
                    Try
                        cmd.CommandText = "UPDATE matPonti SET colR=" & .Colore.R & ", colG=" & .Colore.G & ", colB=" &
                            .Colore.B & " WHERE ID=" & ID & " AND tipo='sol2' AND n=" & i
                        cmd.ExecuteNonQuery()
                    Catch ex As System.Exception
                        Try
                            cmd.CommandText = "ALTER TABLE matPonti ADD colR INTEGER DEFAULT 255"
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "ALTER TABLE matPonti ADD colG INTEGER DEFAULT 255"
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "ALTER TABLE matPonti ADD colB INTEGER DEFAULT 255"
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "UPDATE matPonti SET colR=255, colG=255, colB=255"
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "UPDATE matPonti SET colR=" & .Colore.R & ", colG=" & .Colore.G & ", colB=" &
                            .Colore.B & " WHERE ID=" & ID & " AND tipo='sol2' AND n=" & i
                            cmd.ExecuteNonQuery()
                        Catch

                        End Try

                    End Try

                End If
            End With
        Next

        ' Node cells are walked over the full grid: rows 0 to M + Madd + Madd1 - 1 and columns 0
        ' to N + Nadd + Nadd1 - 1. With M = 1, Madd = 2 and Madd1 = 3, that is m = 0..5. Cells are
        ' stored with their 0-based m and n, the same indices ApriPonte uses to put them back into
        ' nodo.mat.
        For m As Integer = 0 To pon.nodo.M + pon.nodo.Madd + pon.nodo.Madd1 - 1
            For n As Integer = 0 To pon.nodo.N + pon.nodo.Nadd + pon.nodo.Nadd1 - 1
                With pon.nodo.mat(m, n)
                    If .Lambda > 0 Or .Spess > 0 Then
                        cmd.CommandText = "INSERT INTO matPonti (ID,tipo,m,n,cat,descr,lambda,mu,spess) VALUES (" &
                            ID & ",'nodo'," & m & "," & n & ",'" & ZenvozoUtil.Apo2(.cat) & "','" & ZenvozoUtil.Apo2(.Descr) & "'," &
                            ZenvozoUtil.VirgPunto(.Lambda.ToString) & "," & ZenvozoUtil.VirgPunto(.Mu.ToString) & "," &
                            ZenvozoUtil.VirgPunto(.Spess.ToString) & ")"
                        cmd.ExecuteNonQuery()
                        Try
                            cmd.CommandText = "UPDATE matPonti SET colR=" & .Colore.R & ", colG=" & .Colore.G & ", colB=" &
                                .Colore.B & " WHERE ID=" & ID & " AND tipo='nodo' AND m=" & m & " AND n=" & n
                            cmd.ExecuteNonQuery()
                        Catch ex As System.Exception
                            Try
                                cmd.CommandText = "ALTER TABLE matPonti ADD colR INTEGER DEFAULT 255"
                                cmd.ExecuteNonQuery()
                                cmd.CommandText = "ALTER TABLE matPonti ADD colG INTEGER DEFAULT 255"
                                cmd.ExecuteNonQuery()
                                cmd.CommandText = "ALTER TABLE matPonti ADD colB INTEGER DEFAULT 255"
                                cmd.ExecuteNonQuery()
                                cmd.CommandText = "UPDATE matPonti SET colR=255, colG=255, colB=255"
                                cmd.ExecuteNonQuery()
                                cmd.CommandText = "UPDATE matPonti SET colR=" & .Colore.R & ", colG=" & .Colore.G & ", colB=" &
                                    .Colore.B & " WHERE ID=" & ID & " AND tipo='nodo' AND m=" & m & " AND n=" & n
                                cmd.ExecuteNonQuery()
                            Catch

                            End Try
                        End Try
                    End If
                End With
            Next

        Next

        ' Only elements with cat GF get a terreno row; the element is cast to ClsPonteGF to reach
        ' its terreno data.
        If pon.Cat = "GF" Then
            With CType(pon, ClsPonteGF).terreno
                ' The DELETE passes ID as a parameter, and its errors, such as a missing table,
                ' are ignored. Clear removes the parameter before the command text is replaced.
                cmd.CommandText = "DELETE FROM terreno WHERE IDponte=@ID"
                cmd.Parameters.AddWithValue("@ID", ID)
                Try
                    cmd.ExecuteNonQuery()
                Catch
                End Try
                cmd.Parameters.Clear()
                cmd.CommandText = "INSERT INTO terreno (IDponte,IDterr,lambda,mu) VALUES (" &
                    ID & "," & .Terra.ID & "," & ZenvozoUtil.VirgPunto(.Terra.Lambda.ToString) & "," & ZenvozoUtil.VirgPunto(.Terra.Mu.ToString) & ")"
                Try

                    cmd.ExecuteNonQuery()
                Catch ex As System.Exception
                    ' If the INSERT failed because terreno is missing, the table is created and
                    ' the INSERT retried once with errors ignored; any other error leaves this
                    ' element without a terreno row.
                    If ex.Message Like "*no such table*" Then
                        CreaTabTerraGF(cnn)
                        Try
                            cmd.ExecuteNonQuery()
                        Catch
                        End Try
                    End If
                End Try
                ' area comes from Pavimento.Area and perimetro from the first wall's P. Missing
                ' columns are added, set to 0 on every row, and the UPDATE is repeated.
                Try
                    cmd.CommandText = "UPDATE terreno SET area=" & ZenvozoUtil.VirgPunto(.Pavimento.Area.ToString) & ", perimetro=" & ZenvozoUtil.VirgPunto(.Muri(0).P.ToString) &
                        " WHERE IDponte=" & ID
                    cmd.ExecuteNonQuery()
                Catch ex As System.Exception
                    cmd.CommandText = "ALTER TABLE terreno ADD area DOUBLE DEFAULT 0"
                    cmd.ExecuteNonQuery()

                    cmd.CommandText = "ALTER TABLE terreno ADD perimetro DOUBLE DEFAULT 0"
                    cmd.ExecuteNonQuery()

                    cmd.CommandText = "UPDATE terreno SET area=0, perimetro=0"
                    cmd.ExecuteNonQuery()

                    cmd.CommandText = "UPDATE terreno SET area=" & ZenvozoUtil.VirgPunto(.Pavimento.Area.ToString) & ", perimetro=" & ZenvozoUtil.VirgPunto(.Muri(0).P.ToString) &
                        " WHERE IDponte=" & ID
                    cmd.ExecuteNonQuery()
                End Try

            End With
        End If

        ' Boundary rows are written last, after all ponti, matPonti and terreno writes for this
        ' ID.
        SalvaCondContorno(ID, pon.cli, cnn)

    End Sub
    ''' <summary>
    ''' Replaces the condContorno rows of one element with four rows, nr = 0..3, taking Bint, Temper
    ''' and Ur from the same index of cli's arrays. bAmbNrisc and btr are written only for rows
    ''' whose Bint is 1 or 11; the other rows keep the column default 0.
    ''' </summary>
    Private Sub SalvaCondContorno(ByVal ID As Integer,
                                  ByRef cli As ClsClimaPonte,
                                  ByRef cnn As SQLiteConnection)
        Dim cmd As New SQLiteCommand("DELETE FROM condContorno WHERE ID=" & ID, cnn)

        ' A failing DELETE is taken to mean the table is missing: condContorno is created and the
        ' DELETE repeated.
        Try
            cmd.ExecuteNonQuery()
        Catch ex As System.Exception
            CreaTabCondContorno(cnn)
            cmd.ExecuteNonQuery()
        End Try
        With cli
            For n As Integer = 0 To 3
                cmd.CommandText = "INSERT INTO condContorno (ID, nr, bInt, temp, ur) VALUES (" &
                            ID & ", " & n & ", " & .Bint(n) & ", " & ZenvozoUtil.VirgPunto(.Temper(n).ToString) & ", " &
                            ZenvozoUtil.VirgPunto(.Ur(n).ToString) & ")"
                cmd.ExecuteNonQuery()
                If .Bint(n) = 1 Or .Bint(n) = 11 Then
                    Try
                        cmd.CommandText = "UPDATE condContorno SET bAmbNrisc=" & .BambNrisc(n) &
                                            ", btr=" & ZenvozoUtil.VirgPunto(.Btr(n).ToString) & " WHERE ID=" & ID & " AND nr=" & n
                        cmd.ExecuteNonQuery()
                    Catch ex As System.Exception
                        ' Each ALTER has its own Try, so if one of the two columns already exists
                        ' the other can still be added. Then every row of the table gets bAmbNrisc
                        ' = 0 and btr = 0, and this row is updated again.
                        Try
                            cmd.CommandText = "ALTER TABLE condContorno ADD bAmbNrisc INTEGER DEFAULT 0"
                            cmd.ExecuteNonQuery()

                        Catch

                        End Try
                        Try
                            cmd.CommandText = "ALTER TABLE condContorno ADD btr DOUBLE DEFAULT 0"
                            cmd.ExecuteNonQuery()
                        Catch

                        End Try
                        cmd.CommandText = "UPDATE condContorno SET bAmbNrisc=0, btr=0"
                        cmd.ExecuteNonQuery()
                        cmd.CommandText = "UPDATE condContorno SET bAmbNrisc=" & .BambNrisc(n) &
                                            ", btr=" & ZenvozoUtil.VirgPunto(.Btr(n).ToString) & " WHERE ID=" & ID & " AND nr=" & n
                        cmd.ExecuteNonQuery()

                    End Try
                End If
            Next
        End With
    End Sub


    ''' <summary>
    ''' Builds one element from the ponti row with this ID and its condContorno, matPonti and
    ''' terreno rows. It returns Nothing if the ponti query fails, no row matches, or cat is not a
    ''' handled code. The class is chosen from cat and constructed with tipo. Optional columns are
    ''' read in Try blocks that keep the constructor's values. Then layer lists are loaded, CalcTot
    ''' runs on non-empty lists, paired walls are aligned and the node grid is filled.
    ''' </summary>
    Public Function ApriPonte(ByVal ID As Integer,
                              ByRef cnn As SQLiteConnection) As ClsPonte
        Dim pon As ClsPonte
        Dim materiale As ClsMateriale
        Dim i As Integer

        Dim cmd As New SQLiteCommand("SELECT * FROM ponti WHERE ID=" & ID, cnn)
        Dim rsPonti As SQLiteDataReader

        ' Only a failure of this first query returns Nothing; the matPonti queries further down
        ' are not guarded and throw to ApriProg.
        Try
            rsPonti = cmd.ExecuteReader
        Catch ex As System.Exception
            Return Nothing
        End Try

        If rsPonti Is Nothing Then Return Nothing
        If rsPonti.IsClosed Then Return Nothing
        If rsPonti.HasRows = False Then
            rsPonti.Close()
            Return Nothing
        End If

        rsPonti.Read()
        ' Several codes share a class: B, IF, NF and SF all build ClsPonteB, while S and P both
        ' build ClsPonteP. tipo is converted with CInt and passed to the constructor; any other
        ' code gives Nothing.
        Select Case rsPonti("cat").ToString
            Case "B", "IF", "NF", "SF"
                pon = New ClsPonteB(CInt(rsPonti("tipo")))
            Case "R"
                pon = New ClsPonteR(CInt(rsPonti("tipo")))
            Case "C"
                pon = New ClsPonteC(CInt(rsPonti("tipo")))
            Case "PP"
                pon = New ClsPontePP(CInt(rsPonti("tipo")))
            Case "S", "P"
                pon = New ClsPonteP(CInt(rsPonti("tipo")))
            Case "W"
                pon = New ClsPonteW(CInt(rsPonti("tipo")))
            Case "IW"
                pon = New ClsPonteIW(CInt(rsPonti("tipo")))
            Case "SN"
                pon = New ClsPonteSN(CInt(rsPonti("tipo")))
            Case "GF"
                pon = New ClsPonteGF(CInt(rsPonti("tipo")))
            Case "BW1"
                pon = New ClsPonteBW1(CInt(rsPonti("tipo")))
            Case "BW2"
                pon = New ClsPonteBW2(CInt(rsPonti("tipo")))
            Case "T"
                pon = New ClsPonteT(CInt(rsPonti("tipo")))
            Case "A"
                pon = New ClsPonteA(CInt(rsPonti("tipo")))
            Case Else
                pon = Nothing
        End Select
        If pon Is Nothing Then
            rsPonti.Close()
            ApriPonte = Nothing
            Exit Function
        End If
        pon.descr = rsPonti("descr").ToString
        pon.nodo.N = CInt(rsPonti("n"))
        pon.nodo.M = CInt(rsPonti("m"))

        ' mAdd, nAdd, mAdd1 and nAdd1 are read together; if any is missing, the Catch assigns
        ' fixed values by cat. Codes without a case there (SN, GF, BW1, BW2, A) return Nothing, so
        ' such elements are not loaded from a table lacking these columns.
        Try
            pon.nodo.Madd = CInt(rsPonti("mAdd"))
            pon.nodo.Nadd = CInt(rsPonti("nAdd"))
            pon.nodo.Madd1 = CInt(rsPonti("mAdd1"))
            pon.nodo.Nadd1 = CInt(rsPonti("nAdd1"))

            ' For cat R, a stored Nadd1 of 0 is replaced by the same four values the Catch uses
            ' for R.
            If rsPonti("cat").ToString = "R" AndAlso pon.nodo.Nadd1 = 0 Then
                pon.nodo.Madd = 2 : pon.nodo.Nadd = 2 : pon.nodo.Madd1 = 3 : pon.nodo.Nadd1 = 3
            End If

        Catch ex As System.Exception
            ' Besides the four counts, the Catch forces N to 0 for P and S and M to 0 for W, and
            ' raises M from 0 to 1 for R.
            Select Case rsPonti("cat").ToString
                Case "B"
                    pon.nodo.Madd = 2 : pon.nodo.Nadd = 2 : pon.nodo.Madd1 = 2 : pon.nodo.Nadd1 = 3
                Case "IF", "NF", "SF"
                    pon.nodo.Madd = 2 : pon.nodo.Nadd = 2 : pon.nodo.Madd1 = 2 : pon.nodo.Nadd1 = 0
                Case "P", "S"
                    pon.nodo.N = 0
                    pon.nodo.Madd = 0 : pon.nodo.Nadd = 1 : pon.nodo.Madd1 = 0 : pon.nodo.Nadd1 = 0

                Case "R"
                    If pon.nodo.M = 0 Then pon.nodo.M = 1
                    pon.nodo.Madd = 2 : pon.nodo.Nadd = 2 : pon.nodo.Madd1 = 3 : pon.nodo.Nadd1 = 3
                Case "C"
                    pon.nodo.Madd = 1 : pon.nodo.Nadd = 1 : pon.nodo.Madd1 = 0 : pon.nodo.Nadd1 = 0
                Case "PP"
                    pon.nodo.Madd = 2 : pon.nodo.Nadd = 2 : pon.nodo.Madd1 = 2 : pon.nodo.Nadd1 = 0
                Case "W"
                    pon.nodo.M = 0
                    pon.nodo.Madd = 4 : pon.nodo.Nadd = 2 : pon.nodo.Madd1 = 4 : pon.nodo.Nadd1 = 0
                Case "IW"
                    pon.nodo.Madd = 2 : pon.nodo.Nadd = 2 : pon.nodo.Madd1 = 2 : pon.nodo.Nadd1 = 0
                Case "T"
                    pon.nodo.Madd = 1 : pon.nodo.Nadd = 1 : pon.nodo.Madd1 = 1 : pon.nodo.Nadd1 = 0
                Case Else
                    rsPonti.Close()
                    Return Nothing
            End Select
        End Try
        ' These adjustments apply whether or not the columns were present. For T, Nadd is raised
        ' from 0 to 1 and Nadd1 is set to 1 whatever its value; for B, Nadd1 and Madd1 are raised
        ' from 0 to 1; for IF, NF and SF, Madd1 is set to 1. A T element stored with Nadd = 0 and
        ' Nadd1 = 2 therefore loads with Nadd = 1 and Nadd1 = 1.
        If pon.nodo.Nadd = 0 AndAlso pon.Cat = "T" Then pon.nodo.Nadd = 1
        If (pon.nodo.Nadd1 = 0 AndAlso pon.Cat = "B") Or pon.Cat = "T" Then
            pon.nodo.Nadd1 = 1
        End If
        If (pon.nodo.Madd1 = 0 AndAlso pon.Cat = "B") Or
            pon.Cat = "IF" Or pon.Cat = "NF" Or pon.Cat = "SF" Then
            pon.nodo.Madd1 = 1
        End If

        ' A W element with M above 0 is set back to M = 0 with the same additions the Catch gives
        ' W, overriding what the file stored.
        If pon.Cat = "W" AndAlso pon.nodo.M > 0 Then 'Parete interna bagno associato a W
            pon.nodo.M = 0
            pon.nodo.Madd = 4 : pon.nodo.Nadd = 2 : pon.nodo.Madd1 = 4 : pon.nodo.Nadd1 = 0
        End If
        ' IndMese, Test and UrEst share one Try, and so do the six values Te..URi2, which go into
        ' Temper and Ur at indices 0 to 2. condContorno rows read below overwrite those slots for
        ' each nr they contain.
        With pon.cli
            Try
                .IndMese = CInt(rsPonti("indMese")) 'Versione 4.7.0.3-----------------------------------------------------------------------
                .Test = rsPonti("Test") 'Versione 5
                .UrEst = rsPonti("URest") 'Versione 5
            Catch ex As System.Exception
            End Try

            Try
                .Temper(0) = CDbl(rsPonti("Te"))
                .Temper(1) = CDbl(rsPonti("Ti"))
                .Ur(0) = CDbl(rsPonti("URe"))
                .Ur(1) = CDbl(rsPonti("URi"))
                .Temper(2) = CDbl(rsPonti("Ti2"))
                .Ur(2) = CDbl(rsPonti("URi2"))

            Catch ex As System.Exception
            End Try
        End With
        ' Each remaining optional group has its own Try, so a missing column leaves only that
        ' group at the constructor's values.
        Try
            pon.cli.Bdefault = rsPonti("bCliDefault") 'Versione 4.9.0.3-----------------------------------------------------------------------
        Catch ex As System.Exception
        End Try
        Try
            pon.PsiInt = rsPonti("PsiInt") 'Versione 40901-----------------------------------------------------------------------
            pon.PsiEst = rsPonti("PsiEst")
        Catch ex As System.Exception

        End Try
        Try
            pon.Bcond = rsPonti("bCond")
            pon.Bmuffa = rsPonti("bMuffa")
        Catch ex As System.Exception

        End Try
        Try
            pon.Rse = rsPonti("Rse")
            pon.RsiV = rsPonti("RsiV")
            pon.RsiOa = rsPonti("RsiOa")
            pon.RsiOb = rsPonti("RsiOb")


        Catch ex As System.Exception

        End Try
        rsPonti.Close()

        If pon Is Nothing Then Return Nothing
        'Condizioni al contorno ------------------------------------------------------
        Try
            ' Rows are applied in nr order, each using nr directly as the index into Bint, Temper,
            ' Ur, BambNrisc and Btr. A missing table or any failure here is swallowed, keeping the
            ' values already read from ponti.
            cmd.CommandText = "SELECT * FROM condContorno WHERE ID = " & ID & " ORDER BY nr"
            rsPonti = cmd.ExecuteReader
            If rsPonti Is Nothing = False Then
                If rsPonti.IsClosed = False Then

                    Dim j As Integer
                    Do While rsPonti.Read
                        j = CInt(rsPonti("nr"))
                        pon.cli.Bint(j) = CInt(rsPonti("bInt"))
                        pon.cli.Temper(j) = rsPonti("temp")
                        pon.cli.Ur(j) = rsPonti("UR")
                        Try
                            pon.cli.BambNrisc(j) = CInt(rsPonti("bAmbNrisc"))
                            pon.cli.Btr(j) = rsPonti("btr")
                        Catch ex As System.Exception

                        End Try

                    Loop
                    rsPonti.Close()
                End If

            End If
        Catch ex As System.Exception
            'Versioni iniziali non disponeveno di questa funzione
        End Try

        'Parete interna--------------------------------------------------------
        cmd.CommandText = "SELECT * FROM matPonti WHERE ID=" & ID & " AND tipo='par' ORDER BY n"
        ' ParInf is replaced only when 'par' rows exist, so with none it keeps the list the
        ' constructor gave. This differs from the 'sol' and 'par2' blocks, which replace their
        ' list even when it comes back empty.
        rsPonti = cmd.ExecuteReader

        If rsPonti Is Nothing = False Then
            If rsPonti.IsClosed = False Then

                If rsPonti.HasRows Then
                    Dim strPar As New ClsPareteIris
                    Do While rsPonti.Read
                        materiale = New ClsMateriale
                        materiale.cat = rsPonti("cat").ToString
                        materiale.Descr = rsPonti("descr").ToString
                        materiale.Lambda = CDbl(rsPonti("lambda"))
                        materiale.Mu = CDbl(rsPonti("mu"))
                        materiale.Spess = CDbl(rsPonti("spess"))
                        Try
                            ' Colour rule used for every matPonti row. A stored black (sum 0) or
                            ' white (255, 255, 255, the column default) means no chosen colour, so
                            ' the Colore helper supplies the colour for the layer's cat. Any other
                            ' triple, such as 200, 10, 10, is used as stored. If the colour
                            ' columns are missing, the category colour is used.
                            If CInt(rsPonti("colR")) + CInt(rsPonti("colG")) + CInt(rsPonti("colB")) = 0 Or
                               (CInt(rsPonti("colR")) = 255 And CInt(rsPonti("colG")) = 255 And CInt(rsPonti("colB")) = 255) Then
                                materiale.Colore = ZenvozoGraf.Colore(materiale.cat)
                            Else
                                materiale.Colore = Color.FromArgb(CInt(rsPonti("colR")), CInt(rsPonti("colG")), CInt(rsPonti("colB")))
                            End If
                        Catch ex As System.Exception
                            materiale.Colore = ZenvozoGraf.Colore(materiale.cat)

                        End Try

                        strPar.materiali.Add(materiale)
                        i += 1
                    Loop
                    pon.ParInf = strPar
                End If
                rsPonti.Close()
            End If
        End If


        'Parete esterna--------------------------------------------------------
        cmd.CommandText = "SELECT * FROM matPonti WHERE ID=" & ID & " AND tipo='sol' ORDER BY n"
        ' SolDx is replaced by what is read, even an empty list. The exception is an R element
        ' with no 'sol' rows, which gets a single new ClsMateriale with Spess 0.3.
        rsPonti = cmd.ExecuteReader

        If rsPonti Is Nothing = False Then
            If rsPonti.IsClosed = False Then

                Dim strPar As New ClsPareteIris
                Do While rsPonti.Read
                    materiale = New ClsMateriale
                    materiale.cat = rsPonti("cat").ToString
                    materiale.Descr = rsPonti("descr").ToString
                    materiale.Lambda = CDbl(rsPonti("lambda"))
                    materiale.Mu = CDbl(rsPonti("mu"))
                    materiale.Spess = CDbl(rsPonti("spess"))
                    Try
                        If CInt(rsPonti("colR")) + CInt(rsPonti("colG")) + CInt(rsPonti("colB")) = 0 Or
                               (CInt(rsPonti("colR")) = 255 And CInt(rsPonti("colG")) = 255 And CInt(rsPonti("colB")) = 255) Then
                            materiale.Colore = ZenvozoGraf.Colore(materiale.cat)
                        Else
                            materiale.Colore = Color.FromArgb(CInt(rsPonti("colR")), CInt(rsPonti("colG")), CInt(rsPonti("colB")))
                        End If
                    Catch ex As System.Exception
                        materiale.Colore = ZenvozoGraf.Colore(materiale.cat)

                    End Try

                    strPar.materiali.Add(materiale)
                    i += 1
                Loop
                rsPonti.Close()
                If pon.Cat = "R" AndAlso strPar.materiali.Count = 0 Then
                    Dim strmat As New ClsMateriale
                    strmat.Spess = 0.3
                    strPar.materiali.Add(strmat)
                End If
                pon.SolDx = strPar
            End If
        End If


        'Parete interna2--------------------------------------------------------
        cmd.CommandText = "SELECT * FROM matPonti WHERE ID=" & ID & " AND tipo='par2' ORDER BY n"
        ' ParSup is replaced even when no 'par2' rows exist; the alignment further down may then
        ' rebuild it from ParInf.
        rsPonti = cmd.ExecuteReader

        If rsPonti Is Nothing = False Then
            If rsPonti.IsClosed = False Then

                Dim strPar As New ClsPareteIris
                Do While rsPonti.Read
                    materiale = New ClsMateriale
                    materiale.cat = rsPonti("cat").ToString
                    materiale.Descr = rsPonti("descr").ToString
                    materiale.Lambda = CDbl(rsPonti("lambda"))
                    materiale.Mu = CDbl(rsPonti("mu"))
                    materiale.Spess = CDbl(rsPonti("spess"))
                    Try
                        If CInt(rsPonti("colR")) + CInt(rsPonti("colG")) + CInt(rsPonti("colB")) = 0 Or
                               (CInt(rsPonti("colR")) = 255 And CInt(rsPonti("colG")) = 255 And CInt(rsPonti("colB")) = 255) Then
                            materiale.Colore = ZenvozoGraf.Colore(materiale.cat)
                        Else
                            materiale.Colore = Color.FromArgb(CInt(rsPonti("colR")), CInt(rsPonti("colG")), CInt(rsPonti("colB")))
                        End If
                    Catch ex As System.Exception
                        materiale.Colore = ZenvozoGraf.Colore(materiale.cat)

                    End Try

                    strPar.materiali.Add(materiale)
                    i += 1
                Loop
                rsPonti.Close()
                pon.ParSup = strPar
            End If
        End If


        'Parete esterna2--------------------------------------------------------
        cmd.CommandText = "SELECT * FROM matPonti WHERE ID=" & ID & " AND tipo='sol2' ORDER BY n"
        ' SolSx is replaced only when 'sol2' rows exist.
        rsPonti = cmd.ExecuteReader

        If rsPonti Is Nothing = False Then
            If rsPonti.IsClosed = False Then

                Dim strPar As New ClsPareteIris
                Do While rsPonti.Read
                    materiale = New ClsMateriale
                    materiale.cat = rsPonti("cat").ToString
                    materiale.Descr = rsPonti("descr").ToString
                    materiale.Lambda = CDbl(rsPonti("lambda"))
                    materiale.Mu = CDbl(rsPonti("mu"))
                    materiale.Spess = CDbl(rsPonti("spess"))
                    Try
                        If CInt(rsPonti("colR")) + CInt(rsPonti("colG")) + CInt(rsPonti("colB")) = 0 Or
                               (CInt(rsPonti("colR")) = 255 And CInt(rsPonti("colG")) = 255 And CInt(rsPonti("colB")) = 255) Then
                            materiale.Colore = ZenvozoGraf.Colore(materiale.cat)
                        Else
                            materiale.Colore = Color.FromArgb(CInt(rsPonti("colR")), CInt(rsPonti("colG")), CInt(rsPonti("colB")))
                        End If
                    Catch ex As System.Exception
                        materiale.Colore = ZenvozoGraf.Colore(materiale.cat)

                    End Try

                    strPar.materiali.Add(materiale)
                    i += 1
                Loop
                rsPonti.Close()
                If strPar.materiali.Count > 0 Then
                    pon.SolSx = strPar
                End If
            End If
        End If

        ' DefRs runs for indices 0 to 3 after boundary data and layers are loaded and before
        ' CalcTot.
        For i = 0 To 3
            pon.DefRs(i)
        Next


        'Materiali parete interna
        If pon.ParInf.materiali.Count > 0 Then pon.ParInf.CalcTot()
        'Materiali parete esterna
        If pon.ParSup.materiali.Count > 0 Then pon.ParSup.CalcTot()
        'Materiali parete dx
        If pon.SolDx.materiali.Count > 0 Then pon.SolDx.CalcTot()
        'Materiali parete sx
        If pon.SolSx.materiali.Count > 0 Then pon.SolSx.CalcTot()

        'gestione spessori bagni esterni associati
        Dim bSpessParInfModif As Boolean = False

        ' ParSup is made to follow ParInf for any cat ending in F (GF as well as IF, NF and SF),
        ' and for B and P. If the two lists differ in length, ParSup becomes a Clone of ParInf and
        ' the flag is set. Otherwise only each layer's Spess is copied from ParInf, and ParSup
        ' keeps its own materials. With three ParInf layers and two ParSup layers, ParSup is
        ' replaced by a copy of the three.
        If pon.Cat Like "*F" Or pon.Cat = "B" Or pon.Cat = "P" Then ' 'Versione 422-----------------------------------------------------------------------
            If pon.ParSup.materiali.Count <> pon.ParInf.materiali.Count Then
                pon.ParSup = pon.ParInf.Clone
                bSpessParInfModif = True
            Else

                For i = 0 To pon.ParInf.materiali.Count - 1
                    pon.ParSup.materiali(i).Spess = pon.ParInf.materiali(i).Spess
                Next
            End If
        End If

        ' Same for any cat starting with IW: SolSx follows SolDx, cloned when the counts differ
        ' and otherwise matched thickness by thickness. The flag is not touched here.
        If pon.Cat Like "IW*" Then 'Versione 422-----------------------------------------------------------------------

            If pon.SolSx.materiali.Count <> pon.SolDx.materiali.Count Then
                pon.SolSx = pon.SolDx.Clone
            Else

                For i = 0 To pon.SolDx.materiali.Count - 1
                    pon.SolSx.materiali(i).Spess = pon.SolDx.materiali(i).Spess
                Next
            End If
        End If
        'Nodo---------------------------------------------------------------------
        For i = 0 To pon.nodo.mat.GetLength(0) - 1
            For j = 0 To pon.nodo.mat.GetLength(1) - 1
                pon.nodo.mat(i, j) = New ClsMateriale
            Next
        Next
        ' Every cell of nodo.mat, sized from the existing array, was just reset to a new
        ' ClsMateriale, so cells without a stored row are empty materials. Rows carry their own m
        ' and n, so no ordering is needed.
        cmd.CommandText = "SELECT * FROM matPonti WHERE ID=" & ID & " AND tipo='nodo'"

        'Materiali nodo
        rsPonti = cmd.ExecuteReader
        If rsPonti Is Nothing = False Then
            If rsPonti.IsClosed = False Then
                Do While rsPonti.Read
                    Dim mat As New ClsMateriale
                    mat.cat = rsPonti("cat").ToString
                    mat.Descr = rsPonti("descr").ToString
                    mat.Lambda = CDbl(rsPonti("lambda"))
                    mat.Mu = CDbl(rsPonti("mu"))
                    mat.Spess = CDbl(rsPonti("spess"))
                    Try
                        If CInt(rsPonti("colR")) + CInt(rsPonti("colG")) + CInt(rsPonti("colB")) = 0 Or
                               (CInt(rsPonti("colR")) = 255 And CInt(rsPonti("colG")) = 255 And CInt(rsPonti("colB")) = 255) Then
                            mat.Colore = ZenvozoGraf.Colore(mat.cat)
                        Else
                            mat.Colore = Color.FromArgb(CInt(rsPonti("colR")), CInt(rsPonti("colG")), CInt(rsPonti("colB")))
                        End If
                    Catch ex As System.Exception
                        mat.Colore = ZenvozoGraf.Colore(mat.cat)

                    End Try
                    ' A row whose m or n falls outside the array is skipped silently.
                    Try
                        pon.nodo.mat(CInt(rsPonti("m")), CInt(rsPonti("n"))) = mat
                    Catch

                    End Try


                Loop
                rsPonti.Close()

            End If
        End If

        ' When a P element's ParSup had to be rebuilt from ParInf, the thickness of cell (0, 0) is
        ' doubled, so 0.12 becomes 0.24. The flag is set only by the count-mismatch branch, so a
        ' file whose lists already match is not affected.
        If pon.Cat = "P" And bSpessParInfModif Then 'Versione 406

            pon.nodo.mat(0, 0).Spess = 2 * pon.nodo.mat(0, 0).Spess

        End If

        ' The whole terreno read is in one Try, so a missing table or row leaves the constructor's
        ' terreno values. Terra's cat, Descr and colour are fixed rather than read.
        If pon.Cat = "GF" Then
            cmd.CommandText = "SELECT * FROM terreno WHERE IDponte = " & ID

            Try
                rsPonti = cmd.ExecuteReader
                If rsPonti Is Nothing = False Then
                    If rsPonti.IsClosed = False Then
                        rsPonti.Read()
                        With CType(pon, ClsPonteGF).terreno
                            .Terra.ID = CInt(rsPonti("IDterr"))
                            Try
                                .Pavimento.Area = rsPonti("area")
                                .Muri(0).P = rsPonti("perimetro")
                            Catch ex As System.Exception
                                ' Without area and perimetro columns, the values are derived from
                                ' largh and lungh. For lungh 5 and largh 4, Area = 20 and
                                ' Muri(0).P = 2 * (5 + 4) = 18.
                                Dim larg As Double = rsPonti("largh")
                                Dim lung As Double = rsPonti("lungh")
                                .Pavimento.Area = lung * larg
                                .Muri(0).P = 2 * (lung + larg)
                            End Try


                            .Terra.cat = "TRN"
                            .Terra.Descr = "Terreno"
                            .Terra.Colore = ZenvozoGraf.Colore("TRN")
                            .Terra.Lambda = rsPonti("lambda")
                            .Terra.Mu = rsPonti("mu")
                        End With
                        rsPonti.Close()


                    End If
                End If


            Catch ex As System.Exception

            End Try

        End If

        ApriPonte = pon
    End Function

    ''' <summary>
    ''' Saves the whole project when ID is 0; otherwise it saves only the element at prog.ponti(ID -
    ''' 1) under that ID. The work is done on a copy in the temp folder. For a whole-project save,
    ''' the copy starts from PROG\prog.iris under percorsoAppl; for a single element, it starts from
    ''' the current file. After writing, sFile is deleted and the copy put in its place, with a
    ''' timestamped fallback name if that fails.
    ''' </summary>
    Public Sub Salva(ID As Integer)
        ' An empty sFile means there is no file yet. Cancelling the dialog yields an empty
        ' FileName and ends the save with nothing written.
        If sFile = "" Then
            Dim dlg As New SaveFileDialog
            dlg.Filter = "File Iris (*.iris)|*.iris"
            dlg.ShowDialog(FrmMainIris)
            sFile = dlg.FileName
            If sFile = "" Then Exit Sub
        End If

        ' A project that has no file yet is written whole, whichever bridge asked for the save.
        If Not My.Computer.FileSystem.FileExists(sFile) Then ID = 0

        Application.UseWaitCursor = True

        ' temp.iris in the user's temp folder is reused. If a leftover cannot be deleted,
        ' Now.ToBinary is appended to the name so the copy goes to a fresh file instead.
        Dim sTemp As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\temp.iris"
        If My.Computer.FileSystem.FileExists(sTemp) Then

            Try
                My.Computer.FileSystem.DeleteFile(sTemp)
            Catch ex As System.Exception
                sTemp &= Now.ToBinary
            End Try
        End If
        Try
            If ID = 0 Then
                ' A whole-project save therefore writes into the template's content rather than
                ' into the previous content of sFile.
                My.Computer.FileSystem.CopyFile(ZenvozoIO.percorsoAppl & "\PROG\prog.iris", sTemp)
            Else
                My.Computer.FileSystem.CopyFile(sFile, sTemp)
            End If

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Salva", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If ex.Message Like "*Caratteri*" Then
                MessageBox.Show("sFile=" & sFile & " sTemp=" & sTemp)
            End If
            Application.UseWaitCursor = False
            Exit Sub
        End Try
        ' The connection points at the temp copy, so sFile is untouched until the writes finish.
        ' An exception from SalvaProg or SalvaPonte hides the progress controls, restores the
        ' cursor and is rethrown, and Finally closes the connection in both cases.
        Dim cnn As New SQLiteConnection
        cnn.ConnectionString = "Data Source=" & sTemp & ";"

        cnn.Open()
        Try
        With FrmMainIris
            .Text = "IRIS 5 - " & sFile
            .prbCalc.Visible = True
            .lblIDpon.Visible = True
            If ID = 0 Then
                SalvaProg(cnn)
            Else
                ' Relies on the element's ID being its list position plus 1, as SalvaProg assigns.
                SalvaPonte(ID, modIris.prog.ponti(ID - 1), cnn)

            End If

            .prbCalc.Visible = False
            .lblIDpon.Visible = False

        End With
        Catch
            FrmMainIris.prbCalc.Visible = False
            FrmMainIris.lblIDpon.Visible = False
            Application.UseWaitCursor = False
            Throw
        Finally
            cnn.Close()
            cnn.Dispose()
        End Try

        ' sFile is deleted before the copy, so if the copy then fails, the temp file is the only
        ' complete copy; the Catch below therefore copies it to another name.
        Try
            If My.Computer.FileSystem.FileExists(sFile) Then
                My.Computer.FileSystem.DeleteFile(sFile)
            End If

            My.Computer.FileSystem.CopyFile(sTemp, sFile)

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Salva", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' A message containing "Caratteri" leads to a new save dialog; if that is cancelled, a
            ' name is built from the previous one.
            If ex.Message Like "*Caratteri*" Then
                'Nel nome file sono stati inseriti caratteri non validi
                Dim sTmp As String = sFile
                Dim dlg As New SaveFileDialog
                dlg.Filter = "File Iris (*.iris)|*.iris"
                dlg.ShowDialog(FrmMainIris)
                sFile = dlg.FileName
                If sFile = "" Then
                    ' Drops the last five characters (the ".iris" extension) and appends the
                    ' Now.ToBinary number. casa.iris becomes casa followed by that number and
                    ' ".iris".
                    sFile = sTmp.Substring(0, sTmp.Length - 5)
                    sFile &= Now.ToBinary & ".iris"
                End If

                ' When this copy succeeds, the method carries on: it deletes the temp file and
                ' reports success under the new sFile.
                Try
                    My.Computer.FileSystem.CopyFile(sTemp, sFile)

                Catch ex2 As System.Exception
                    MessageBox.Show(ex2.Message)
                    Application.UseWaitCursor = False
                    Exit Sub
                End Try
            Else

                ' For any other error, the same timestamped name is used without asking. The user
                ' is told where the project went and the method ends, leaving the temp file in
                ' place.
                sFile = sFile.Substring(0, sFile.Length - 5)
                sFile &= Now.ToBinary & ".iris"
                Try
                    My.Computer.FileSystem.CopyFile(sTemp, sFile)
                    MessageBox.Show("Problema di salvataggio: progetto recuperato nel file: " & sFile)
                    Application.UseWaitCursor = False
                    Exit Sub
                Catch ex2 As System.Exception
                    MessageBox.Show(ex2.Message)
                    Application.UseWaitCursor = False
                    Exit Sub
                End Try
            End If

        End Try
        ' Errors deleting the temp copy are ignored; the next Salva deletes it or picks a new
        ' name.
        Try
            My.Computer.FileSystem.DeleteFile(sTemp)
        Catch ex As System.Exception

        End Try

        Application.UseWaitCursor = False

        MsgBox("Salvataggio effettuato")
    End Sub


    ''' <summary>
    ''' Opens a project file and loads it into prog. An empty nf shows an open dialog, and
    ''' cancelling leaves everything unchanged. An nf ending in ".iris" is used as given. Anything
    ''' else has its first and last characters removed, so "C:\x.iris" in quotes becomes C:\x.iris.
    ''' </summary>
    Public Sub Apri(nf As String)
        If nf = "" Then
            Dim dlg As New OpenFileDialog
            dlg.Filter = "File Iris (*.iris)|*.iris"
            If dlg.ShowDialog(FrmMainIris) = DialogResult.Cancel Then Exit Sub
            sFile = dlg.FileName
        ElseIf nf.Substring(nf.Length - 5, 5) = ".iris" Then
            sFile = nf
        Else
            sFile = nf.Substring(1, nf.Length - 2)
        End If

        Dim cnn As New SQLiteConnection
        cnn.ConnectionString = "Data Source=" & sFile & ";"
        Try
            ' If opening fails, the file is copied to temp.iris in an IRIS folder under the temp
            ' directory and that copy is opened. sFile still holds the chosen path, so the title
            ' and later saves use it.
            cnn.Open()
        Catch ex As System.Exception
            'versione 4.6 problemi con nome file troppo lungo e password
            Dim sTemp As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\IRIS\temp.iris"
            Try
                My.Computer.FileSystem.DeleteFile(sTemp)
            Catch ex2 As System.Exception
                sTemp &= Now.ToBinary
            End Try
            My.Computer.FileSystem.CopyFile(sFile, sTemp)
            cnn.ConnectionString = "Data Source=" & sTemp & ";"
            cnn.Open()

        End Try

        Application.UseWaitCursor = True

        ' Errors from ApriProg restore the cursor and are rethrown to the caller. The connection
        ' is closed either way, and the title is updated only after a successful load.
        Try
            ApriProg(cnn)
        Catch
            Application.UseWaitCursor = False
            Throw
        Finally
            cnn.Close()
            cnn.Dispose()
        End Try

        FrmMainIris.Text = "IRIS 5 - " & sFile

        Application.UseWaitCursor = False


    End Sub

    ''' <summary>
    ''' Copies every element of prog into the connUte archive with one SalvaPonArch call per
    ''' element, starting from code 1 and feeding each call the code returned by the previous one. A
    ''' return of -2 stops the loop, and the last code is returned to the caller.
    ''' </summary>
    Public Function SalvaArch() As Integer
        Dim bProg As Integer = 1

        With FrmMainIris
            .prbCalc.Visible = True
            .prbCalc.Maximum = modIris.prog.ponti.Count
            .lblIDpon.Visible = True

            For i As Integer = 1 To modIris.prog.ponti.Count
                .prbCalc.Value = i
                ' Passing the code on is what lets one answer govern later duplicates. With 1 or
                ' -1 the dialog is shown, with 0 a Yes/No box appears, and any other value
                ' overwrites without asking.
                bProg = SalvaPonArch(i, bProg)
                If bProg = -2 Then Exit For
            Next
            .prbCalc.Visible = False
            .lblIDpon.Visible = False
        End With
        Return bProg
    End Function
    ''' <summary>
    ''' Saves element IDprog (its 1-based list position) into the connUte archive. It reuses the ID
    ''' of an archive row with the same descr or takes MAX(ID) + 1, and returns the code to pass to
    ''' the next call. A negative answer from the dialog returns at once without saving.
    ''' </summary>
    Public Function SalvaPonArch(ByVal IDprog As Integer, bProg As Integer) As Integer
        Dim pon As ClsPonte
        pon = modIris.prog.ponti(IDprog - 1)
        ' descr, trimmed and passed through Apo2, is used as a LIKE pattern, so the match follows
        ' SQLite LIKE rules, which by default ignore ASCII case: 'Muro' finds 'muro'. If the query
        ' fails, the ponti table is created in the archive and the query re-run.
        Dim cmd As New SQLiteCommand("SELECT * FROM ponti WHERE descr LIKE '" & Trim(ZenvozoUtil.Apo2(pon.descr)) & "'", ZenvozoIO.connUte)
        Dim rsPon As SQLiteDataReader
        Try
            rsPon = cmd.ExecuteReader
        Catch ex As System.Exception
            CreaTabPontiIris(ZenvozoIO.connUte)
            rsPon = cmd.ExecuteReader

        End Try
        'Aggiornamento IRIS 5.1
        Dim bProgb As Integer = bProg
        Dim ID As Integer
        If rsPon.HasRows Then
            '0=non sovrascrivere e continua
            '1=sovrascrivi e continua
            '-1=non sovrascrivere e poni bDef=0
            '-2=interrompi
            If bProg = 1 Or bProg = -1 Then

                ' The dialog's R replaces the incoming code. A negative R returns immediately
                ' without saving, while 0 or 1 goes on to overwrite this element and is passed to
                ' the next call.
                With frmSalvaProgToArch
                    .lblSalva.Text = "Elemento " & pon.descr & " già presente. Sovrascrivere?"
                    .ShowDialog()
                    bProgb = frmSalvaProgToArch.R
                    .Close()
                    .Dispose()
                    If bProgb < 0 Then
                        rsPon.Close()
                        Return bProgb
                    End If
                End With

            ElseIf bProg = 0 Then
                ' With an incoming 0 the user gets a Yes/No box: No returns 0 without saving, and
                ' Yes overwrites and returns 1.
                If MessageBox.Show("Elemento " & pon.descr & " già presente, sovrascrivere?", "Salva", MessageBoxButtons.YesNo) = DialogResult.No Then
                    rsPon.Close()
                    bProgb = 0
                    Return bProgb

                End If
                bProgb = 1 'sovrascrivi e continua

            End If
            ' Reached after an accepted overwrite, or for an incoming code other than 1, -1 and 0,
            ' which overwrites without asking and returns the code unchanged. Only the first
            ' matching row's ID is used. Its ponti row is deleted here, and SalvaPonte rewrites
            ' all rows for that ID.
            rsPon.Read()
            ID = CInt(rsPon("ID"))
            rsPon.Close()
            cmd.CommandText = "DELETE FROM ponti WHERE ID = " & ID
            cmd.ExecuteNonQuery()
        Else
            rsPon.Close()
            ' New elements get one more than the largest ID. On an empty table MAX(ID) is NULL, so
            ' CInt fails and ID becomes 1.
            cmd.CommandText = "SELECT MAX(ID) FROM ponti"
            Try
                ID = CInt(cmd.ExecuteScalar) + 1
            Catch ex As System.Exception
                ID = 1
            End Try
        End If

        ' SalvaPonte deletes and rewrites the ponti, matPonti, terreno and condContorno rows for
        ' this ID in the archive, just as it does in a project file.
        SalvaPonte(ID, pon, ZenvozoIO.connUte)

        Return bProgb
    End Function

End Module
