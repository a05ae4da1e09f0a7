' Holds the display and surface settings of one external surface record (company, name, code,
' colour index, alpha, eps, irradiation flag and an ARGB colour) and moves them to and from a
' table through either OleDb or SQLite. Apri reads one row by ID, and by IDpar when that is
' positive, and fills the fields; it tolerates absent columns. Salva first writes the numeric
' fields with an UPDATE, or with an INSERT when bPar is 0, and then writes the colour and the text
' columns in separate statements. When a statement fails, Salva creates the table or adds the
' missing columns and runs the statement again, so older tables gain the current columns as
' records are saved. Salva calls CreaTabella only when the error text contains "no such table".
Imports System.Data.OleDb
Imports System.Data.SQLite


Public Class ClsSupEsterna

    ''' <summary>
    ''' Colour index. Setting it through IndCol also remaps mAlpha, but Apri assigns this field
    ''' directly, so an alpha value loaded from the row is not replaced.
    ''' </summary>
    Protected mIndCol As Byte
    ''' <summary>
    ''' These defaults, 0.6 and 0.9, are the same values Salva writes into every row when it adds
    ''' the alpha and eps columns.
    ''' </summary>
    Protected mAlpha As Double = 0.6
    Protected mEps As Double = 0.9

    ' Secondo me manda in palla l'ottimizzazione del DEBUG/RELEASE di Visual Studio
    ' quando invoco il metodo Clone senza istanziare il tipo della funzione, rimane agganciata al riferimento
    ' originale, per forzare il "clone" istanzio e copio a manetta!
    Public Function Clone() As ClsSupEsterna
        ' The initializer assigns IndCol before Alpha. The IndCol setter may remap alpha, but
        ' Alpha then overwrites it, so the copy keeps the source's alpha exactly. Colore is a
        ' Color structure and is copied by value.
        Return New ClsSupEsterna() With {.azienda = Me.azienda, .nome = Me.nome, .codice = Me.codice, .IndCol = Me.mIndCol,
                .Alpha = Me.mAlpha, .Eps = Me.mEps, .bIrr = Me.bIrr, .Colore = Me.Colore}
    End Function

    ''' <summary>
    ''' The default is Transparent, so A is 0. If a row has R, G and B but no A column, Apri loads
    ''' the colour fully opaque, with alpha 255.
    ''' </summary>
    Public Colore As Color = Color.Transparent
    Public Property Alpha As Double
        Get
            Return mAlpha
        End Get
        Set(value As Double)
            mAlpha = value
        End Set
    End Property
    Public Property Eps As Double
        Get
            Return mEps
        End Get
        Set(value As Double)
            mEps = value
        End Set
    End Property
    Public Property IndCol As Byte
        Get
            Return mIndCol
        End Get
        Set(value As Byte)
            mIndCol = value
            ' Only 1, 2 and 3 change alpha, to 0.3, 0.6 and 0.9. For example, IndCol = 2 gives
            ' Alpha 0.6, while 0 or 4 leaves Alpha at its previous value.
            Select Case mIndCol
                Case 1 : mAlpha = 0.3
                Case 2 : mAlpha = 0.6
                Case 3 : mAlpha = 0.9
            End Select
        End Set
    End Property
    ''' <summary>
    ''' The default of 1 matches the value Salva writes when it adds the bIrr column.
    ''' </summary>
    Public bIrr As Byte = 1
    Public azienda As String
    Public nome As String
    Public codice As String

    Public Sub Apri(ByVal cnn As SQLiteConnection, ByVal tabella As String, ByVal ID As Integer, ByVal IDpar As Integer)
        ' ID always filters the query. IDpar is added only when it is positive, so an IDpar of 0
        ' matches any parent. For example, ID=5 and IDpar=0 give "SELECT * FROM t WHERE ID=5".
        Dim st = String.Format("SELECT * FROM {0} WHERE ID={1}", tabella, ID)
        If IDpar > 0 Then st += String.Format(" AND IDpar={0}", IDpar)
        Dim comando = New SQLiteCommand(st, cnn)
        Dim DR As SQLiteDataReader
        Try
            ' If the query fails, for instance because the table does not exist, the method
            ' returns and every field keeps its previous value.
            DR = comando.ExecuteReader()
        Catch ex As Exception
            Return
        End Try
        ' The result of Read is not checked. When no row matches, each column access in Apri(DR)
        ' throws and is swallowed, so the fields stay unchanged.
        DR.Read()
        Apri(DR)
        DR.Close()
    End Sub
    ''' <summary>
    ''' Each field is read in its own Try. A missing column or a failed conversion skips only that
    ''' field, which keeps its current value.
    ''' </summary>
    Public Sub Apri(ByVal DR As IDataReader)
        Try : azienda = DR("azienda").ToString() : Catch : End Try
        Try : nome = DR("nome").ToString() : Catch : End Try
        Try : codice = DR("codice").ToString() : Catch : End Try
        ' This is a late-bound conversion from Object to Byte. A NULL or a value outside 0–255
        ' throws, so the field is skipped.
        Try : mIndCol = DR("indCol") : Catch : End Try
        Try : mAlpha = DR("alpha") : Catch : End Try
        Try : bIrr = DR("bIrr") : Catch : End Try
        Try : mEps = DR("eps") : Catch : End Try
        Try
            ' The full ARGB colour is tried first. If A is missing or invalid, R, G and B are used
            ' with full opacity; if that also fails, Colore is left as it was. For example, A=128,
            ' R=255, G=0, B=0 gives a half-transparent red.
            Colore = Color.FromArgb(CByte(DR("A")), CByte(DR("R")), CByte(DR("G")), CByte(DR("B")))
        Catch ex As Exception
            Try
                Colore = Color.FromArgb(CByte(DR("R")), CByte(DR("G")), CByte(DR("B")))
            Catch
            End Try
        End Try

    End Sub


    ''' <summary>
    ''' The query, the filter rule and the behaviour on failure are the same as in the SQLite Apri
    ''' above.
    ''' </summary>
    Public Sub Apri(ByVal cnn As OleDbConnection, ByVal tabella As String, ByVal ID As Integer, ByVal IDpar As Integer)
        Dim st = String.Format("SELECT * FROM {0} WHERE ID={1}", tabella, ID)
        If IDpar > 0 Then st += String.Format(" AND IDpar={0}", IDpar)
        Dim comando = New OleDbCommand(st, cnn)
        Dim DR As OleDbDataReader
        Try
            DR = comando.ExecuteReader()
        Catch ex As Exception
            Return
        End Try
        DR.Read()
        Apri(DR)
        DR.Close()
    End Sub

    ''' <summary>
    ''' bPar tells whether the row already exists. A non-zero value gives an UPDATE of the numeric
    ''' columns for ID and IDpar, and 0 gives an INSERT. Doubles pass through ZenvozoUtil.VirgPunto
    ''' before going into the SQL text. An UPDATE that matches no row raises no error, so nothing is
    ''' written and no INSERT follows.
    ''' </summary>
    Public Sub Salva(ByVal cnn As OleDbConnection, ByVal tabella As String, ByVal ID As Int32, ByVal IDpar As Int32, ByVal bPar As Byte)
        ' Creo la stringa di Inserimento con i parametri
        Dim st As String = String.Format("UPDATE {0} SET indCol={1}, alpha={2}, bIrr={3}, eps={4} " _
                                         + "WHERE ID={5} And IDpar={6}", tabella, mIndCol, ZenvozoUtil.VirgPunto(mAlpha.ToString()),
                                         bIrr, ZenvozoUtil.VirgPunto(mEps.ToString()), ID, IDpar)
        ' se bPar = 0 è andato male l'aggiornamento e quindi si procede con l'inserimento
        If bPar = 0 Then
            ' This INSERT carries only the numeric columns. Colour and text reach the new row
            ' through the UPDATEs further down.
            st = String.Format("INSERT INTO {0} (ID, IDpar, indCol, alpha, bIrr, eps) VALUES ({1},{2},{3}, " _
                               + "{4},{5}, {6})", tabella, ID, IDpar, mIndCol, ZenvozoUtil.VirgPunto(mAlpha.ToString()),
                                         bIrr, ZenvozoUtil.VirgPunto(mEps.ToString()))
        End If
        ' creo il comando
        Dim comando = New OleDbCommand(st, cnn)
        ' ed eseguo
        Try
            comando.ExecuteNonQuery()
        Catch ex As Exception
            ' Any error other than a missing table is treated as missing columns, and each of
            ' those columns is added in turn.
            If ex.Message Like "*no such table*" Then
                ' creo la tabella 
                CreaTabella(cnn, tabella)
                ' eseguo l'inserimento senza chiedere più nulla
                comando.CommandText = String.Format("INSERT INTO {0} (ID, IDpar, azienda, nome, codice, indCol, alpha, bIrr, eps) VALUES ({1},{2},'{3}','{4}','{5}',{6}, " _
                                  + "{7},{8}, {9})", tabella, ID, IDpar, ZenvozoUtil.Apo2(azienda), ZenvozoUtil.Apo2(nome), ZenvozoUtil.Apo2(codice), mIndCol, ZenvozoUtil.VirgPunto(mAlpha.ToString()),
                                         bIrr, ZenvozoUtil.VirgPunto(mEps.ToString()))
                comando.ExecuteNonQuery()
            Else
                ' Provo a creare il campo Indcol e farlo 0
                Try
                    ' Each column is added inside its own Try. If the column already exists, the
                    ' ALTER throws and the UPDATE that follows is skipped. That matters because
                    ' that UPDATE sets the column in every row, and running it would erase stored
                    ' values.
                    comando.CommandText = String.Format("ALTER TABLE {0} ADD indCol TINYINT DEFAULT 0", tabella)
                    comando.ExecuteNonQuery()
                    ' Provo a mettere 0 ad indCol visto che è stato creato
                    comando.CommandText = String.Format("UPDATE {0} SET indCol=0", tabella)
                    comando.ExecuteNonQuery()
                Catch
                End Try
                ' Aggiungo anche il campo Alpha
                Try
                    ' Same pattern as above. The 0.6 written into existing rows equals the field
                    ' default of mAlpha.
                    comando.CommandText = String.Format("ALTER TABLE {0} ADD alpha DOUBLE DEFAULT 0.6", tabella)
                    comando.ExecuteNonQuery()
                    ' Provo a mettere 0.6 ad alpha visto che è stato creato
                    comando.CommandText = String.Format("UPDATE {0} SET alpha=0.6", tabella)
                    comando.ExecuteNonQuery()
                Catch
                End Try
                ' Aggiungo anche il campo Irraggiamento ambiente
                Try
                    ' Same pattern. Existing rows receive bIrr=1, the field default.
                    comando.CommandText = String.Format("ALTER TABLE {0} ADD bIrr TINYINT DEFAULT 1", tabella)
                    comando.ExecuteNonQuery()
                    ' Provo a mettere 1 ad bIrr visto che è stato creato
                    comando.CommandText = String.Format("UPDATE {0} SET bIrr=1", tabella)
                    comando.ExecuteNonQuery()
                Catch
                End Try
                ' Aggiungo anche il campo Epsilon
                Try
                    ' Same pattern. Existing rows receive eps=0.9, the field default of mEps.
                    comando.CommandText = String.Format("ALTER TABLE {0} ADD eps DOUBLE DEFAULT 0.9", tabella)
                    comando.ExecuteNonQuery()
                    ' Provo a mettere 0.9 ad eps visto che è stato creato
                    comando.CommandText = String.Format("UPDATE {0} SET eps=0.9", tabella)
                    comando.ExecuteNonQuery()
                Catch
                End Try
                ' RIproverò a fare l'update (o l'inserimento)
                comando.CommandText = st
                ' The retry repeats the first statement, UPDATE or INSERT. It is not wrapped, so a
                ' second failure propagates to the caller.
                comando.ExecuteNonQuery()
            End If
        End Try
        ' Ora l'agiornamento individuale dei singoli colori, lo faccio più "zoppo"
        Try
            ' A is written on its own, apart from R, G and B. The catch assumes the only cause of
            ' failure is a missing A column. Its statements are not wrapped, so any failure inside
            ' it propagates.
            comando.CommandText = String.Format("UPDATE {0} SET A={1} WHERE ID={2} AND IDpar={3}", tabella, Colore.A, ID, IDpar)
            comando.ExecuteNonQuery()
        Catch
            comando.CommandText = String.Format("ALTER TABLE {0} ADD A BYTE DEFAULT 0", tabella)
            comando.ExecuteNonQuery()
            ' This sets A=0 on every existing row before this row gets its own value.
            comando.CommandText = String.Format("UPDATE {0} SET A=0", tabella)
            comando.ExecuteNonQuery()
            comando.CommandText = String.Format("UPDATE {0} SET A={1} WHERE ID={2} AND IDpar={3}", tabella, Colore.A, ID, IDpar)
            comando.ExecuteNonQuery()
        End Try

        Try
            ' R, G and B are written together. In the catch, the three columns are added one after
            ' another with unwrapped ALTERs, then every row is zeroed, then this row's values are
            ' written.
            comando.CommandText = String.Format("UPDATE {0} SET R={1}, G={2}, B={3} WHERE ID={4} AND IDpar={5}", tabella, Colore.R, Colore.G, Colore.B, ID, IDpar)
            comando.ExecuteNonQuery()
        Catch
            comando.CommandText = String.Format("ALTER TABLE {0} ADD R BYTE DEFAULT 0", tabella)
            comando.ExecuteNonQuery()
            comando.CommandText = String.Format("ALTER TABLE {0} ADD G BYTE DEFAULT 0", tabella)
            comando.ExecuteNonQuery()
            comando.CommandText = String.Format("ALTER TABLE {0} ADD B BYTE DEFAULT 0", tabella)
            comando.ExecuteNonQuery()
            comando.CommandText = String.Format("UPDATE {0} SET R=0, G=0, B=0", tabella)
            comando.ExecuteNonQuery()
            comando.CommandText = String.Format("UPDATE {0} SET R={1}, G={2}, B={3} WHERE ID={4} AND IDpar={5}", tabella, Colore.R, Colore.G, Colore.B, ID, IDpar)
            comando.ExecuteNonQuery()
        End Try
        ' Ora devo aggiornare l'azienda
        Try
            ' Each text value passes through ZenvozoUtil.Apo2 before it is put between single
            ' quotes.
            comando.CommandText = String.Format("UPDATE {0} SET azienda='{1}', nome='{2}', codice='{3}' WHERE ID={4} AND IDpar={5}", tabella, ZenvozoUtil.Apo2(azienda), ZenvozoUtil.Apo2(nome), ZenvozoUtil.Apo2(codice), ID, IDpar)
            comando.ExecuteNonQuery()
        Catch
            Try
                ' Each ALTER is wrapped on its own, so columns that already exist are skipped and
                ' the others are still added.
                comando.CommandText = String.Format("ALTER TABLE {0} ADD azienda TEXT", tabella)
                comando.ExecuteNonQuery()
            Catch
            End Try
            Try
                comando.CommandText = String.Format("ALTER TABLE {0} ADD nome TEXT", tabella)
                comando.ExecuteNonQuery()
            Catch
            End Try
            Try
                comando.CommandText = String.Format("ALTER TABLE {0} ADD codice TEXT", tabella)
                comando.ExecuteNonQuery()
            Catch
            End Try
            ' Blanks only the empty (NULL) cells of these three columns, as those of a column
            ' just added; the values already stored stay.
            comando.CommandText = String.Format("UPDATE {0} SET azienda=IIF(azienda IS NULL,'',azienda), nome=IIF(nome IS NULL,'',nome), codice=IIF(codice IS NULL,'',codice)", tabella)
            comando.ExecuteNonQuery()
            ' poi riesco
            comando.CommandText = String.Format("UPDATE {0} SET azienda='{1}', nome='{2}', codice='{3}' WHERE ID={4} AND IDpar={5}", tabella, ZenvozoUtil.Apo2(azienda), ZenvozoUtil.Apo2(nome), ZenvozoUtil.Apo2(codice), ID, IDpar)
            comando.ExecuteNonQuery()
        End Try


    End Sub

    ''' <summary>
    ''' Mirrors the OleDb overload.
    ''' </summary>
    Public Sub Salva(ByVal cnn As SQLiteConnection, ByVal tabella As String, ByVal ID As Int32, ByVal IDpar As Int32, ByVal bPar As Byte)
        ' Creo la stringa di Inserimento con i parametri
        Dim st As String = String.Format("UPDATE {0} SET indCol={1}, alpha={2}, bIrr={3}, eps={4} " _
                                         + "WHERE ID={5} AND IDpar={6}", tabella, mIndCol, ZenvozoUtil.VirgPunto(mAlpha.ToString()),
                                         bIrr, ZenvozoUtil.VirgPunto(mEps.ToString()), ID, IDpar)
        ' se bPar = 0 è andato male l'aggiornamento e quindi si procede con l'inserimento
        If bPar = 0 Then
            ' As in the OleDb overload, this INSERT leaves colour and text to the UPDATEs below.
            st = String.Format("INSERT INTO {0} (ID, IDpar, indCol, alpha, bIrr, eps) VALUES ({1},{2},{3}, " _
                               + "{4},{5}, {6})", tabella, ID, IDpar, mIndCol, ZenvozoUtil.VirgPunto(mAlpha.ToString()),
                                         bIrr, ZenvozoUtil.VirgPunto(mEps.ToString()))
        End If
        ' creo il comando
        Dim comando = New SQLiteCommand(st, cnn)
        ' ed eseguo
        Try
            comando.ExecuteNonQuery()
        Catch ex As Exception
            ' SQLite reports a missing table with an error text containing "no such table", which
            ' this branch matches.
            If ex.Message Like "*no such table*" Then
                ' creo la tabella 
                CreaTabella(cnn, tabella)
                ' eseguo l'inserimento senza chiedere più nulla
                comando.CommandText = String.Format("INSERT INTO {0} (ID, IDpar, azienda, nome, codice, indCol, alpha, bIrr, eps) VALUES ({1},{2},'{3}','{4}','{5}',{6}, " _
                                  + "{7},{8}, {9})", tabella, ID, IDpar, ZenvozoUtil.Apo2(azienda), ZenvozoUtil.Apo2(nome), ZenvozoUtil.Apo2(codice), mIndCol, ZenvozoUtil.VirgPunto(mAlpha.ToString()),
                                         bIrr, ZenvozoUtil.VirgPunto(mEps.ToString()))
                comando.ExecuteNonQuery()
            Else
                ' Provo a creare il campo Indcol e farlo 0
                Try
                    comando.CommandText = String.Format("ALTER TABLE {0} ADD indCol TINYINT DEFAULT 0", tabella)
                    comando.ExecuteNonQuery()
                    ' Provo a mettere 0 ad indCol visto che è stato creato
                    comando.CommandText = String.Format("UPDATE {0} SET indCol=0", tabella)
                    comando.ExecuteNonQuery()
                Catch
                End Try
                ' Aggiungo anche il campo Alpha
                Try
                    comando.CommandText = String.Format("ALTER TABLE {0} ADD alpha DOUBLE DEFAULT 0.6", tabella)
                    comando.ExecuteNonQuery()
                    ' Provo a mettere 0.6 ad alpha visto che è stato creato
                    comando.CommandText = String.Format("UPDATE {0} SET alpha=0.6", tabella)
                    comando.ExecuteNonQuery()
                Catch
                End Try
                ' Aggiungo anche il campo Irraggiamento ambiente
                Try
                    comando.CommandText = String.Format("ALTER TABLE {0} ADD bIrr TINYINT DEFAULT 1", tabella)
                    comando.ExecuteNonQuery()
                    ' Provo a mettere 1 ad bIrr visto che è stato creato
                    comando.CommandText = String.Format("UPDATE {0} SET bIrr=1", tabella)
                    comando.ExecuteNonQuery()
                Catch
                End Try
                ' Aggiungo anche il campo Epsilon
                Try
                    comando.CommandText = String.Format("ALTER TABLE {0} ADD eps DOUBLE DEFAULT 0.9", tabella)
                    comando.ExecuteNonQuery()
                    ' Provo a mettere 0.9 ad eps visto che è stato creato
                    comando.CommandText = String.Format("UPDATE {0} SET eps=0.9", tabella)
                    comando.ExecuteNonQuery()
                Catch
                End Try
                ' RIproverò a fare l'update (o l'inserimento)
                comando.CommandText = st
                ' This retry is not wrapped, so a second failure propagates to the caller.
                comando.ExecuteNonQuery()
            End If
        End Try
        ' Ora dovrei aggiornare i singoli colori e l'azienda ma lo faccio, per non complicarmi la vita, casinando un po'
        Dim cmdA As New SQLiteCommand(String.Format("UPDATE {0} SET A=@A WHERE ID=@ID AND IDpar=@IDpar", tabella), cnn)
        ' Unlike the other statements, A is bound through parameters rather than formatted into
        ' the SQL text.
        cmdA.Parameters.AddWithValue("@A", Colore.A) : cmdA.Parameters.AddWithValue("@ID", ID) : cmdA.Parameters.AddWithValue("@IDpar", IDpar)
        ' A failure here is swallowed and no A column is added. On a table without A, the alpha
        ' component is not saved, and Apri later loads the colour as opaque.
        Try : cmdA.ExecuteNonQuery() : Catch : End Try
        Try
            comando.CommandText = String.Format("UPDATE {0} SET R={1}, G={2}, B={3} WHERE ID={4} AND IDpar={5}", tabella, Colore.R, Colore.G, Colore.B, ID, IDpar)
            comando.ExecuteNonQuery()
        Catch
            ' Same recovery as the OleDb overload: add R, G and B, zero them in every row, then
            ' write this row.
            comando.CommandText = String.Format("ALTER TABLE {0} ADD R BYTE DEFAULT 0", tabella)
            comando.ExecuteNonQuery()
            comando.CommandText = String.Format("ALTER TABLE {0} ADD G BYTE DEFAULT 0", tabella)
            comando.ExecuteNonQuery()
            comando.CommandText = String.Format("ALTER TABLE {0} ADD B BYTE DEFAULT 0", tabella)
            comando.ExecuteNonQuery()
            comando.CommandText = String.Format("UPDATE {0} SET R=0, G=0, B=0", tabella)
            comando.ExecuteNonQuery()
            comando.CommandText = String.Format("UPDATE {0} SET R={1}, G={2}, B={3} WHERE ID={4} AND IDpar={5}", tabella, Colore.R, Colore.G, Colore.B, ID, IDpar)
            comando.ExecuteNonQuery()
        End Try
        ' E l'azienda
        Try
            comando.CommandText = String.Format("UPDATE {0} SET azienda='{1}', nome='{2}', codice='{3}' WHERE ID={4} AND IDpar={5}", tabella, ZenvozoUtil.Apo2(azienda), ZenvozoUtil.Apo2(nome), ZenvozoUtil.Apo2(codice), ID, IDpar)
            comando.ExecuteNonQuery()
        Catch
            Try
                comando.CommandText = String.Format("ALTER TABLE {0} ADD azienda TEXT", tabella)
                comando.ExecuteNonQuery()
            Catch
            End Try
            Try
                comando.CommandText = String.Format("ALTER TABLE {0} ADD nome TEXT", tabella)
                comando.ExecuteNonQuery()
            Catch
            End Try
            Try
                comando.CommandText = String.Format("ALTER TABLE {0} ADD codice TEXT", tabella)
                comando.ExecuteNonQuery()
            Catch
            End Try
            ' COALESCE turns NULL into an empty string in every row and leaves stored text as it
            ' is.
            comando.CommandText = String.Format("UPDATE {0} SET azienda=COALESCE(azienda,''), nome=COALESCE(nome,''), codice=COALESCE(codice,'')", tabella)
            comando.ExecuteNonQuery()
            ' poi riesco
            comando.CommandText = String.Format("UPDATE {0} SET azienda='{1}', nome='{2}', codice='{3}' WHERE ID={4} AND IDpar={5}", tabella, ZenvozoUtil.Apo2(azienda), ZenvozoUtil.Apo2(nome), ZenvozoUtil.Apo2(codice), ID, IDpar)
            comando.ExecuteNonQuery()
        End Try

    End Sub

    ''' <summary>
    ''' Creates every column that Apri and Salva use. The defaults of alpha, eps and bIrr are 0
    ''' here, but Salva's INSERT right after writes those three values explicitly.
    ''' </summary>
    Private Sub CreaTabella(ByRef cnn As SQLiteConnection, ByVal tabella As String)
        ' devo creare la tabella
        Dim CommandoCreateTable = New SQLiteCommand(String.Format("CREATE TABLE {0}(
	    ID INTEGER DEFAULT 0,
        IDpar INTEGER DEFAULT 0,
	    azienda TEXT,
	    nome TEXT,
        codice TEXT,
        alpha DOUBLE DEFAULT 0,
        eps DOUBLE DEFAULT 0,
        indCol TINYINT DEFAULT 0,
        bIrr TINYINT DEFAULT 0,
        A INTEGER DEFAULT 0,
	    R INTEGER DEFAULT 0,
	    G INTEGER DEFAULT 0,
	    B INTEGER DEFAULT 0)", tabella), cnn)
        ' A failure here is not caught in Salva's catch block, so it propagates to Salva's caller.
        CommandoCreateTable.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Same table layout for the OleDb connection, used by the OleDb Salva when the table is
    ''' missing.
    ''' </summary>
    Private Sub CreaTabella(ByRef cnn As OleDbConnection, ByVal tabella As String)
        ' devo creare la tabella
        Dim CommandoCreateTable = New OleDbCommand(String.Format("CREATE TABLE {0}(
	    ID INTEGER DEFAULT 0,
        IDpar INTEGER DEFAULT 0,
	    azienda TEXT,
	    nome TEXT,
        codice TEXT,
        alpha DOUBLE DEFAULT 0,
        eps DOUBLE DEFAULT 0,
        indCol TINYINT DEFAULT 0,
        bIrr TINYINT DEFAULT 0,
        A INTEGER DEFAULT 0,	    
        R INTEGER DEFAULT 0,
	    G INTEGER DEFAULT 0,
	    B INTEGER DEFAULT 0)", tabella), cnn)
        CommandoCreateTable.ExecuteNonQuery()
    End Sub

End Class
