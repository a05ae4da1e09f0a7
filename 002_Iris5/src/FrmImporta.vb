' Lets the user pick an Access .mdb file of company materials, lists its materials in a grid with
' a checkbox per row, and copies the checked ones into the SQLite user database. BtnDB_Click opens
' the shared OleDb connection and fills the grid through CaricaMatAzienda. Each row header keeps
' the source ID, which ImportaMat reads back to fetch that material's rows. The file must be
' opened before loading or importing, because both use connImpMdb. The Bannulla flag is set by the
' interrupt button and checked inside loops that call DoEvents, so a click can stop a load or
' import midway.
Imports it.zenvozo.base
Public Class FrmImporta
    Dim fName As String
    ''' <summary>
    ''' One connection is reused for every chosen file; BtnDB_Click closes it before pointing it at
    ''' a new file.
    ''' </summary>
    Dim connImpMdb As OleDb.OleDbConnection = New OleDb.OleDbConnection
    ''' <summary>
    ''' Each long loop clears this flag at its start. The loops see it change only because they
    ''' yield with DoEvents.
    ''' </summary>
    Dim Bannulla As Boolean = False
    Public Sub New()
        ' La chiamata è richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        ColForm(Me, My.Resources.iris, applCol)
    End Sub
    ''' <summary>
    ''' Row headers here hold the ind value, not ID, and the third column comes from nome.
    ''' </summary>
    Private Sub CaricaMatMdb()
        'materiali di default
        With New OleDb.OleDbCommand("", connImpMdb)
            Dim i As Integer
            Dim rdr As OleDb.OleDbDataReader
            .CommandText = "SELECT * FROM materiali ORDER BY ind"
            rdr = .ExecuteReader
            With grdImp.Rows
                i = 0
                .Clear()
                While rdr.Read
                    .Add()
                    With .Item(i)
                        .HeaderCell.Value = rdr.Item("ind").ToString
                        .Cells(0).Value = True
                        .Cells(1).Value = rdr.Item("cat").ToString
                        .Cells(2).Value = rdr.Item("nome")
                    End With
                    i = i + 1
                End While
            End With
            rdr.Close()
        End With
    End Sub
    Private Sub CaricaMatAzienda()
        With New OleDb.OleDbCommand("", connImpMdb)
            Dim maxid As Integer = 0
            Dim rdr As OleDb.OleDbDataReader
            Dim i As Integer
            Try
                ' If the table is empty or the query fails, maxid stays 0 and the progress bar
                ' maximum is left as it was.
                .CommandText = "SELECT MAX(ID) FROM materiali"
                maxid = .ExecuteScalar
            Catch ex As Exception
            End Try
            If maxid > 0 Then
                prgImporta.Maximum = maxid
                prgImporta.Value = 0
            End If
            ' Tries to list one row per material (nr below 1). If the query fails, for example
            ' because the table has no nr column, it falls back to every row.
            .CommandText = "SELECT * FROM materiali WHERE nr<1 ORDER BY ID"
            Try
                rdr = .ExecuteReader
            Catch ex As Exception
                .CommandText = "SELECT * FROM materiali ORDER BY ID"
                rdr = .ExecuteReader
            End Try

            i = 0
            Bannulla = False
            With grdImp.Rows
                .Clear()
                While rdr.Read
                    .Add()
                    With .Item(i)
                        .HeaderCell.Value = rdr.Item("ID").ToString
                        .Cells(0).Value = True
                        .Cells(1).Value = rdr.Item("cat").ToString
                        .Cells(2).Value = rdr.Item("descr")
                    End With
                    i = i + 1
                    prgImporta.Value = i
                    If Bannulla Then Exit While
                    Application.DoEvents
                End While
            End With
            rdr.Close()
        End With
    End Sub

    Private Sub CboImporta_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboImporta.SelectedIndexChanged
        If cboImporta.SelectedIndex >= 0 Then
            ' The category column is shown only for the first two choices.
            If cboImporta.SelectedIndex < 2 Then grdImp.Columns(1).Visible = True Else grdImp.Columns(1).Visible = False
            Select Case cboImporta.SelectedIndex
                Case 0
                    Call CaricaMatAzienda()
                Case 1
            End Select
            btnImporta.Enabled = True
        End If
    End Sub

    Private Sub GrdPar_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdImp.CellClick
        If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then
            ' Clicking toggles the checkbox in code. Checking a box enables import, but unchecking
            ' never disables it.
            grdImp.Rows(e.RowIndex).Cells(0).Value = Not CBool(grdImp.Rows(e.RowIndex).Cells(0).Value)
            If CBool(grdImp.Rows(e.RowIndex).Cells(0).Value) Then btnImporta.Enabled = True
        End If
    End Sub

    Private Sub BtnAnnulla_Click(sender As Object, e As EventArgs) Handles btnAnnulla.Click
        'Annullo l'importazione
        Me.Close()
    End Sub

    Private Sub BtnImporta_Click(sender As Object, e As EventArgs) Handles btnImporta.Click
        'setto indicatore di avanzamento
        Cursor = Cursors.WaitCursor
        'effettuo l'importazione
        Call ImportaMat(2)
        Cursor = Cursors.Default
        MessageBox.Show("Importazione effettuata")
        btnImporta.Enabled = False
    End Sub
    Private Sub ImportaMat(tdb As Byte)
        'identifico le tabelle di destinazione in base al database di origine
        Dim cmdIns As SQLite.SQLiteCommand = New SQLite.SQLiteCommand("", ZenvozoIO.connUte)
        Dim i As Integer
        Dim maxid As Integer
        ' New IDs continue after the destination's current maximum. On failure or an empty table
        ' they start from 0, so the first import gets ID 1.
        cmdIns.CommandText = "SELECT MAX(ID) FROM materiali"
        Try
            maxid = cmdIns.ExecuteScalar
        Catch ex As Exception
            maxid = 0
        End Try
        prgImporta.Maximum = grdImp.Rows.Count
        prgImporta.Value = 0
        Bannulla = False
        ' The counter is 1-based, so each row is read at index i-1.
        For i = 1 To grdImp.Rows.Count
            prgImporta.Value += 1
            'importo i materiali selezionati
            If CBool(grdImp.Rows(i - 1).Cells(0).Value) Then
                'leggo i dati originali
                With New OleDb.OleDbCommand("SELECT * FROM materiali WHERE ID=" & CInt(grdImp.Rows(i - 1).HeaderCell.Value) & " ORDER BY nr", connImpMdb)
                    'dati originali
                    Dim rdr As OleDb.OleDbDataReader = .ExecuteReader
                    ' se si tratta di un materiale multiplo tento di concatenare prima di inserire nella tabella di destinazione
                    Dim mat(0) As ClsMateriale
                    Dim j As Integer = 0
                    While rdr.Read
                        ' The array grows by one element for each source row read.
                        ReDim Preserve mat(j)
                        mat(j) = New ClsMateriale
                        mat(j).Apri(rdr)
                        j = j + 1
                    End While
                    rdr.Close()
                    ' Each checked material gets one new ID, even when it spans several rows. For
                    ' example, with a maximum of 40 and three checked materials, they get 41, 42
                    ' and 43.
                    maxid = maxid + 1
                    If mat.Length = 1 Then
                        mat(0).Salva(ZenvozoIO.connUte, "materiali", maxid, 0, 0)
                    Else
                        ' All pieces share maxid. The last Salva argument marks the piece: -1 for
                        ' the first, then its index. Three pieces get -1, 1 and 2.
                        For j = 0 To mat.Length - 1
                            Dim k As Integer = j
                            If k = 0 Then k = -1
                            mat(j).Salva(ZenvozoIO.connUte, "materiali", maxid, 0, k)
                        Next
                    End If

                    .Dispose()
                End With
            End If
            ' Yielding lets an interrupt click set Bannulla. The check runs after each grid row,
            ' so materials already saved stay in the destination.
            My.Application.DoEvents
            If Bannulla Then Exit For
        Next
    End Sub

    Private Sub BtnDB_Click(sender As Object, e As EventArgs) Handles btnDB.Click
        'seleziona un database come azienda
        Dim lFile = New OpenFileDialog
        lFile.Filter = "File materiali azienda ZENVOZO(*.mdb)|*.mdb"
        lFile.ShowDialog()
        ' FileName is empty when the dialog is cancelled, which skips the reload below.
        fName = lFile.FileName
        ' The default file name is an empty string.
        If fName <> "" Then
            If connImpMdb.State = ConnectionState.Open Then
                connImpMdb.Close()
            End If
            grdImp.Rows.Clear()
            ' Setting the index to -1 raises the selection handler, which ignores negative
            ' indexes.
            cboImporta.SelectedIndex = -1
            Try
                ' Opens the file with the Jet 4.0 OLE DB provider.
                connImpMdb.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fName
                connImpMdb.Open()
                'leggo la tabella materiali
                Call CaricaMatAzienda()
                btnImporta.Enabled = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Importa", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' After a failed open the source combo stays disabled.
                cboImporta.Enabled = False
            End Try
        End If
    End Sub

    Private Sub BtnSel_Click(sender As Object, e As EventArgs) Handles btnSel.Click
        For Each el As DataGridViewRow In grdImp.Rows
            el.Cells(0).Value = True
        Next
        btnImporta.Enabled = True
    End Sub

    Private Sub BtnDesel_Click(sender As Object, e As EventArgs) Handles btnDesel.Click
        For Each el As DataGridViewRow In grdImp.Rows
            el.Cells(0).Value = False
        Next
        ' With every row unchecked there is nothing to import, so the button is disabled.
        btnImporta.Enabled = False
    End Sub

    Private Sub BtnInterrompi_Click(sender As Object, e As EventArgs) Handles BtnInterrompi.Click
        Bannulla = True
    End Sub
End Class
