' A dialog that lists rows of the ponti table in pages of nRec rows, filtered by category and by a
' substring of descr, and lets the user open or delete one of them. Every change of filter,
' category or page sets iIni and reruns AggiornaPon, which rebuilds the grid and the count label.
' A cell click stores the row ID in IDpon. Apri loads that row into ponte and closes with OK;
' Annulla clears ponte and closes with Cancel.
Imports System.Data.SQLite
Imports it.zenvozo.base

Public Class FrmApriPonte
    Dim IDpon As Integer
    Dim sFiltro As String = ""
    Public ponte As ClsPonte
    Dim cat As String = ""
    ''' <summary>
    ''' iIni is the zero-based index of the first row on the page; iFin is the 1-based index of the
    ''' last row shown.
    ''' </summary>
    Private iIni As Integer
    Private iFin As Integer
    Dim nRec As Integer = 50
    ''' <summary>
    ''' Because this handles Activated as well as Load, the list is re-read each time the form
    ''' regains focus.
    ''' </summary>
    Private Sub FrmApriPar_Activated(sender As Object, e As EventArgs) _
            Handles MyBase.Load, MyBase.Activated
        AggiornaPon()
    End Sub

    Private Sub AggiornaPon()
        Dim i As Integer
        Dim reader As SQLite.SQLiteDataReader
        Dim sSQL As String
        Dim cmd As SQLiteCommand
        cmd = New SQLiteCommand
        cmd.Connection = connUte
        Dim GrdLoc As DataGridView
        sSQL = "SELECT * FROM ponti "
        ' WHERE is added only once. With cat "A" and a filter, the query becomes "SELECT * FROM
        ' ponti WHERE cat=@cat AND descr LIKE @filtro ORDER BY ID".
        If cat <> "" Then
            sSQL &= "WHERE cat=@cat"
            cmd.Parameters.AddWithValue("@cat", cat)
        End If
        If sFiltro <> "" Then
            If cat = "" Then
                sSQL &= " WHERE"
            Else
                sSQL &= " AND"
            End If

            sSQL &= " descr LIKE @filtro"
            cmd.Parameters.AddWithValue("@filtro", "%" & sFiltro & "%")
        End If
        sSQL &= " ORDER BY ID"
        cmd.CommandText = sSQL
        Try
            reader = cmd.ExecuteReader
        Catch ex As Exception
            ' A missing table is created and the same command retried; any other error is shown
            ' in the count label and leaves an empty grid.
            If ex.Message Like "*no such table*" Then
                CreaTabPontiIris(connUte)
                reader = cmd.ExecuteReader
            Else
                GrdPon.Rows.Clear()
                lblNrElem.Text = ex.Message
                Exit Sub
            End If
        End Try
        i = 0
        GrdLoc = GrdPon
        GrdPon.Rows.Clear()
        ' Every matching row is read so that i ends as the total count, but only rows with index
        ' iIni to iIni+nRec-1 are added. With iIni 50, rows 50 to 99 appear.
        Do While reader.Read
            If i >= iIni And i < iIni + nRec Then
                GrdLoc.Rows.Add()
                GrdLoc.Rows.Item(GrdLoc.RowCount - 1).HeaderCell.Value = reader("ID").ToString
                GrdLoc.Rows.Item(GrdLoc.RowCount - 1).Cells(0).Value = NomeCatPonti(reader("cat").ToString)
                GrdLoc.Rows.Item(GrdLoc.RowCount - 1).Cells(1).Value = reader("descr")
            End If
            i = i + 1
        Loop
        GrdLoc = Nothing
        reader.Close()
        ' With 120 rows and iIni 50, i is greater than 100, so Succ stays enabled and the label
        ' reads "Elementi 51-100 su 120".
        If i > iIni + nRec Then
            btnSucc.Enabled = True
            iFin = iIni + nRec
        Else
            btnSucc.Enabled = False
            iFin = i
        End If
        lblNrElem.Text = "Elementi " & (iIni + 1).ToString & "-" & iFin & " su " & i
        ' Open and delete wait for a new cell click, because the grid rows were rebuilt.
        BtnApri.Enabled = False
        BtnElim.Enabled = False
    End Sub

    Private Sub GrdPon_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
        Handles GrdPon.CellClick
        If e.RowIndex >= 0 Then
            ' The ID is read back from the row header cell, where AggiornaPon wrote it as text.
            IDpon = GrdPon.Rows.Item(e.RowIndex).HeaderCell.Value
            BtnApri.Enabled = True
            BtnElim.Enabled = True
        End If
    End Sub

    Private Sub BtnAnnulla_Click(sender As Object, e As EventArgs) _
        Handles BtnAnnulla.Click
        ponte = Nothing
        ' DialogResult hides the form without closing it, so the caller can still read ponte.
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
    Private Sub BtnElim_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles BtnElim.Click
        Dim cmd As SQLiteCommand
        Dim reader As SQLiteDataReader
        Dim ris As MsgBoxResult
        ' An IDpon of 0 means no row has been clicked yet.
        If IDpon = 0 Then
            MsgBox("Selezionare l'elemento da eliminare")
            Exit Sub
        End If
        ' The row is read again to check that it still exists and to show its descr in the
        ' confirmation.
        cmd = New SQLiteCommand("SELECT * FROM ponti WHERE ID = " & IDpon, connUte)
        reader = cmd.ExecuteReader
        If Not reader.HasRows Then
            reader.Close()
            MsgBox("Selezionare l'elemento da eliminare")
            Exit Sub
        End If
        reader.Read()
        ris = MsgBox("Eliminare l'elemento " & reader("descr").ToString & " ?", MsgBoxStyle.YesNo, "Elimina")
        ' The reader is closed before the same command is reused for the deletes.
        reader.Close()
        If ris = MsgBoxResult.No Then Exit Sub
        ' The row is removed from both ponti and matPonti using the same ID.
        cmd.CommandText = "DELETE FROM ponti WHERE ID = " & IDpon
        cmd.ExecuteNonQuery()
        cmd.CommandText = "DELETE FROM matPonti WHERE ID = " & IDpon
        cmd.ExecuteNonQuery()
        AggiornaPon()
    End Sub

    Private Sub BtnApri_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles BtnApri.Click
        ponte = ApriPonte(IDpon, connUte)
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    Public Sub New()
        ' La chiamata è richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        ColForm(Me, My.Resources.iris, applCol)
    End Sub
    Private Sub BtnImp_Click(sender As Object, e As EventArgs)
    End Sub
    Private Sub TxtFiltro_TextChanged(sender As Object, e As EventArgs) _
        Handles TxtFiltro.TextChanged
        sFiltro = TxtFiltro.Text
        iIni = 0
        AggiornaPon()
    End Sub

    Private Sub CboCat_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles CboCat.SelectedIndexChanged
        If CboCat.SelectedIndex >= 0 Then
            ' The last combo item selects all categories.
            If CboCat.SelectedIndex = CboCat.Items.Count - 1 Then
                cat = ""
            Else
                ' The category code is the text before the first space, up to three characters.
                ' For example, "AB xyz" gives "AB".
                If CboCat.SelectedItem.ToString.Substring(1, 1) = " " Then
                    cat = CboCat.SelectedItem.ToString.Substring(0, 1)
                ElseIf CboCat.SelectedItem.ToString.Substring(2, 1) = " " Then
                    cat = CboCat.SelectedItem.ToString.Substring(0, 2)
                Else
                    cat = CboCat.SelectedItem.ToString.Substring(0, 3)
                End If
            End If
            iIni = 0
            AggiornaPon()
        End If
    End Sub

    Private Sub FrmApriPonte_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnPrec_Click(sender As Object, e As EventArgs) Handles btnPrec.Click
        ' Moving back is clamped at the first page, which also disables Prec.
        iIni -= nRec
        If iIni <= 0 Then
            iIni = 0
            btnPrec.Enabled = False
        End If
        AggiornaPon()
    End Sub

    Private Sub btnSucc_Click(sender As Object, e As EventArgs) Handles btnSucc.Click
        ' Succ is only enabled when more rows exist, so advancing by nRec always lands on a page
        ' that has rows.
        iIni += nRec
        AggiornaPon()
        btnPrec.Enabled = True
    End Sub
End Class
