' Shows the current project's bridge list, prog.ponti, in a grid. It keeps the bridge branch of
' the main form's tree view in step whenever entries are added, duplicated, deleted or reordered.
' Aggiorna rebuilds the grid from the list on every activation and after each change. List
' position, grid header number, tree node index and node Tag all follow the same 1-based order.
' Clicking a row stores its number in the shared IDpon, which the arrow buttons and the action
' columns then use. Saving writes one entry through the SQLite connection connUte, matched by
' description.
Imports it.zenvozo.base

Public Class FrmPonti

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        Dim cmd As New SQLite.SQLiteCommand
        ' Add any initialization after the InitializeComponent() call.
        MdiParent = FrmMainIris
        Size = FrmMainIris.MisuraInt
        ColForm(Me, My.Resources.iris, applCol)
    End Sub

    ''' <summary>
    ''' After the new-bridge dialog, a placeholder node is added only if the list now holds more
    ''' entries than the tree branch, so nothing is added when the list is unchanged. Its Tag is its
    ''' 1-based position, so a third entry gets Tag 3.
    ''' </summary>
    Private Sub BtnAgg_Click(sender As System.Object, e As System.EventArgs) Handles BtnAgg.Click
        FrmNuovoPonte.ShowDialog()
        Dim nd = FrmMainIris.trvPonti.Nodes(0).Nodes(2)
        If nd.Nodes.Count < prog.ponti.Count Then
            nd.Nodes.Add("Nuovo ponte")
            nd.Nodes(nd.Nodes.Count - 1).Tag = nd.Nodes.Count
        End If
        nd = Nothing
        Aggiorna()
    End Sub

    ''' <summary>
    ''' Refreshing on activation picks up edits made while this form was hidden, such as after the
    ''' Analizza column hands over to FrmDefPonte.
    ''' </summary>
    Private Sub FrmProg_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        Aggiorna()
    End Sub

    Private Sub Aggiorna()
        Dim Riga As DataGridViewRowCollection
        Riga = GrdPonti.Rows
        Riga.Clear()
        ' Adding a row count of zero at once throws, so an empty list just leaves the grid
        ' cleared.
        If prog.ponti.Count = 0 Then Exit Sub
        Riga.Add(prog.ponti.Count)
        Dim i As Integer
        Dim p As ClsPonte
        For i = 0 To prog.ponti.Count - 1
            p = prog.ponti(i)
            ' The header holds the 1-based position as text, and GrdPonti_CellClick reads it back
            ' into IDpon.
            Riga(i).HeaderCell.Value = (i + 1).ToString
            Riga(i).Cells(0).Value = p.Cat
            Riga(i).Cells(1).Value = p.descr
            ' Category "SN" shows dashes instead of psi values.
            If p.Cat = "SN" Then
                Riga(i).Cells(2).Value = "-"
                Riga(i).Cells(3).Value = "-"
            Else
                Riga(i).Cells(2).Value = p.PsiInt.ToString("0.000")
                Riga(i).Cells(3).Value = p.PsiEst.ToString("0.000")
            End If
            ' A flag of 1 shows the Nverif icon and any other value shows verif; Bmuffa below
            ' works the same way.
            If p.Bcond = 1 Then
                Riga(i).Cells(4).Value = My.Resources.Nverif
            Else
                Riga(i).Cells(4).Value = My.Resources.verif
            End If
            If p.Bmuffa = 1 Then
                Riga(i).Cells(5).Value = My.Resources.Nverif
            Else
                Riga(i).Cells(5).Value = My.Resources.verif
            End If
            ' These labels must stay in columns 6 to 9, which GrdPonti_CellClick matches by index.
            Riga(i).Cells(6).Value = "Analizza"
            Riga(i).Cells(7).Value = "Duplica"
            Riga(i).Cells(8).Value = "Elimina"
            Riga(i).Cells(9).Value = "Salva"
        Next
        Riga = Nothing
    End Sub


    Private Sub GrdPonti_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GrdPonti.CellClick
        ' RowIndex is -1 for header clicks, which select nothing.
        If e.RowIndex >= 0 Then
            IDpon = GrdPonti.Rows.Item(e.RowIndex).HeaderCell.Value
            BtnSu.Enabled = False
            BtnSu.Image = My.Resources.frecciaSuN
            BtnGiu.Enabled = False
            BtnGiu.Image = My.Resources.frecciaGiuN
            ' Up is offered only below the first row and down only above the last. With three
            ' entries, clicking row 3 enables up and leaves down off.
            If IDpon > 1 Then
                BtnSu.Enabled = True
                BtnSu.Image = My.Resources.frecciaSu
            End If
            If IDpon < prog.ponti.Count Then
                BtnGiu.Enabled = True
                BtnGiu.Image = My.Resources.frecciaGiu
            End If

            Select Case e.ColumnIndex

                Case 6
                    ' Node IDpon-1 of the ndPonti branch is selected in the main tree before this
                    ' form is hidden and FrmDefPonte is shown.
                    FrmMainIris.trvPonti.SelectedNode = FrmMainIris.trvPonti.Nodes(0).Nodes("ndPonti").Nodes(IDpon - 1)
                    Hide()
                    FrmDefPonte.Show()
                Case 7
                    ' duplica
                    Dim pon = prog.ponti(IDpon - 1).Clone
                    ' The duplicate goes to the end of the list, so its tree node is set at
                    ' position Count.
                    prog.ponti.Add(pon)
                    Aggiorna()
                    FrmMainIris.AggiornaNodo(pon, prog.ponti.Count)


                Case 8
                    ' elimina
                    If MessageBox.Show("Eliminare il ponte termico '" & prog.ponti(IDpon - 1).descr & "'?", "Elimina", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                        prog.ponti.RemoveAt(IDpon - 1)
                        Aggiorna()
                        Dim nd = FrmMainIris.trvPonti.Nodes(0).Nodes("ndPonti")
                        nd.Nodes.RemoveAt(IDpon - 1)
                        ' Nodes after the removed one shift up by one, so they and their first two
                        ' child nodes get Tags matching their new 1-based position. Deleting entry
                        ' 2 of 4 retags the former 3 and 4 as 2 and 3.
                        For cont = IDpon - 1 To prog.ponti.Count - 1
                            nd.Nodes(cont).Tag = cont + 1
                            If nd.Nodes(cont).Nodes.Count > 0 Then
                                For j = 0 To 1
                                    nd.Nodes(cont).Nodes(j).Tag = cont + 1
                                Next
                            End If
                        Next
                        nd = Nothing
                        ' No row is selected any more, so IDpon goes to 0 and both arrows are
                        ' disabled; BtnGiu_Click treats 0 as no selection.
                        IDpon = 0
                        BtnSu.Enabled = False
                        BtnSu.Image = My.Resources.frecciaSuN
                        BtnGiu.Enabled = False
                        BtnGiu.Image = My.Resources.frecciaGiuN
                    End If

                Case 9
                    Dim db As SQLite.SQLiteCommand
                    Dim dbr As SQLite.SQLiteDataReader
                    Dim pon As ClsPonte = prog.ponti(IDpon - 1)
                    ' An entry is matched by description alone, so a stored row with the same
                    ' descr counts as the same entry.
                    db = New SQLite.SQLiteCommand("SELECT * FROM ponti WHERE descr=@descr", connUte)
                    db.Parameters.AddWithValue("@descr", pon.descr)
                    ' A missing table is created and the query retried once. Any other error
                    ' is shown and nothing is saved.
                    Try
                        dbr = db.ExecuteReader
                    Catch ex As Exception
                        If ex.Message Like "*no such table*" Then
                            CreaTabPontiIris(connUte)
                            dbr = db.ExecuteReader
                        Else
                            MessageBox.Show(ex.Message, "Salva")
                            Exit Sub
                        End If
                    End Try

                    Dim IDprec As Integer
                    Select Case dbr Is Nothing
                        Case True
                            IDprec = 1
                        Case False
                            ' On a match the user may overwrite it, which reuses that row's ID;
                            ' answering no saves nothing.
                            If dbr.HasRows Then
                                If MessageBox.Show("Elemento già presente. Sovrascrivere?", "Salva", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                                    dbr.Close()
                                    Exit Sub
                                Else
                                    dbr.Read()
                                    IDprec = dbr("ID")
                                End If
                                dbr.Close()
                            Else
                                ' The reader is closed before the same command is rerun to find
                                ' the next free ID.
                                dbr.Close()
                                db.CommandText = "SELECT MAX(ID) FROM ponti"
                                Try
                                    ' With IDs 1 to 5 stored this gives 6. On an empty table MAX
                                    ' returns NULL, CInt of DBNull throws, and the catch starts
                                    ' numbering at 1.
                                    IDprec = CInt(db.ExecuteScalar) + 1
                                Catch ex As Exception
                                    IDprec = 1
                                End Try
                            End If
                    End Select
                    ' SalvaPonte gets either the matched row's ID or the new one.
                    SalvaPonte(IDprec, pon, connUte)
                    MessageBox.Show("Salvataggio effettuato")

            End Select
        End If
    End Sub

    Private Sub BtnArch_Click(sender As Object, e As EventArgs) Handles BtnArch.Click

        FrmApriPonte.ShowDialog()
        ' A ponte that is not Nothing means an entry was chosen in the dialog.
        If FrmApriPonte.ponte IsNot Nothing Then
            Dim pon = FrmApriPonte.ponte.Clone
            prog.ponti.Add(pon)
            Dim nd = FrmMainIris.trvPonti.Nodes(0).Nodes(2)
            If nd.Nodes.Count < prog.ponti.Count Then
                ' The node is named after the description, and its Tag is set as in BtnAgg_Click.
                nd.Nodes.Add(pon.descr)
                nd.Nodes(nd.Nodes.Count - 1).Tag = nd.Nodes.Count
            End If
            nd = Nothing
            Aggiorna()
        End If
        ' Disposing the default instance makes the next click create a fresh FrmApriPonte.
        FrmApriPonte.Close()
        FrmApriPonte.Dispose()
    End Sub

    Private Sub BtnSu_Click(sender As Object, e As EventArgs) Handles BtnSu.Click

        ' This covers both the first row and no selection (IDpon 0).
        If IDpon <= 1 Then Exit Sub
        Dim pon = prog.ponti(IDpon - 1)
        ' With IDpon 3, the entry at index 2 moves to index 1. Node 2 then gets the moved entry
        ' and node 3 gets the one it displaced.
        prog.ponti.RemoveAt(IDpon - 1)
        prog.ponti.Insert(IDpon - 2, pon)
        Aggiorna()
        FrmMainIris.AggiornaNodo(pon, IDpon - 1)
        FrmMainIris.AggiornaNodo(prog.ponti(IDpon - 1), IDpon)
        ' IDpon follows the moved entry, which now has an entry below it, so down is enabled.
        IDpon -= 1
        If IDpon <= 1 Then
            BtnSu.Enabled = False
            BtnSu.Image = My.Resources.frecciaSuN
        End If
        If IDpon < prog.ponti.Count Then
            BtnGiu.Enabled = True
            BtnGiu.Image = My.Resources.frecciaGiu
        End If
    End Sub

    Private Sub BtnGiu_Click(sender As Object, e As EventArgs) Handles BtnGiu.Click

        ' 0 means no selection, and the last entry cannot move down.
        If IDpon = 0 Or IDpon >= prog.ponti.Count Then Exit Sub
        Dim pon = prog.ponti(IDpon - 1)
        ' With IDpon 2 of 4, the entry at index 1 moves to index 2. Node 3 then gets the moved
        ' entry and node 2 gets the one that was at index 2.
        prog.ponti.RemoveAt(IDpon - 1)
        prog.ponti.Insert(IDpon, pon)
        Aggiorna()
        FrmMainIris.AggiornaNodo(pon, IDpon + 1)
        FrmMainIris.AggiornaNodo(prog.ponti(IDpon - 1), IDpon)
        IDpon += 1
        If IDpon >= prog.ponti.Count Then
            BtnGiu.Enabled = False
            BtnGiu.Image = My.Resources.frecciaGiuN
        End If
        If IDpon > 1 Then
            BtnSu.Enabled = True
            BtnSu.Image = My.Resources.frecciaSu
        End If
    End Sub


    Private Sub BtnXML_Click(sender As Object, e As EventArgs) Handles BtnXML.Click
        Dim finx = New OpenFileDialog
        ' The filter accepts both .xml and .elx files.
        finx.Filter = "File XML (*.xml)|*.xml;*.elx"
        If finx.ShowDialog(FrmMainIris) = Windows.Forms.DialogResult.Cancel Then Exit Sub
        Dim pon As ClsPonte = Nothing
        ' A file that ends before its structures do makes the reading fail; it is not read either.
        Try : pon = ImportaXML(finx.FileName) : Catch : End Try
        ' Any exception from ImportaXML leaves pon as Nothing, so every failure ends in this one
        ' message.
        If pon Is Nothing Then MsgBox("Impossibile leggere il file XML") : Exit Sub
        prog.ponti.Add(pon)
        ' The imported entry is added to the tree the same way as in BtnArch_Click, but without
        ' cloning.
        Dim nd = FrmMainIris.trvPonti.Nodes(0).Nodes(2)
        If nd.Nodes.Count < prog.ponti.Count Then
            nd.Nodes.Add(pon.descr)
            nd.Nodes(nd.Nodes.Count - 1).Tag = nd.Nodes.Count
        End If
        nd = Nothing
        Aggiorna()
    End Sub
End Class
