' Keeps a form for browsing, adding, editing and deleting rows of the SQLite table materiali
' through connUte. The grid is filtered by category (cat), company (azienda) and data source
' (provDato) and paged by iIni and nRec, and every change to these is passed to CaricaMat together
' with the grid, the counter label and the next-page button. Clicking a row loads the record into
' mat and then into the text boxes. Key-up handlers write each typed value back into mat, and
' Salva validates mat, saves it and reloads the grid.
Imports System.Data.SQLite
Imports it.zenvozo.base
Public Class FrmArchMat
    ''' <summary>
    ''' Material being edited: the text boxes write into it, row clicks load it, and Salva persists
    ''' it.
    ''' </summary>
    Dim mat As New ClsMateriale
    ''' <summary>
    ''' Taken from the header cell of the clicked row; rows whose header value is below 1 are not
    ''' loaded.
    ''' </summary>
    Dim IDmat As Integer
    ''' <summary>
    ''' Empty means every company; "UTE" is set when the last company item is chosen.
    ''' </summary>
    Dim azienda As String
    ''' <summary>
    ''' Empty for the first category item, otherwise the first three characters of the selected
    ''' category text.
    ''' </summary>
    Dim cat As String
    Dim provDato As String
    ''' <summary>
    ''' Offset of the first row of the current page, stepped by nRec and set back to 0 on every
    ''' filter change.
    ''' </summary>
    Dim iIni As Integer
    Dim nRec As Integer = 50

    Private Sub PulisciCampi()
        ' Only controls whose type is exactly TextBox are cleared, in the group and one panel
        ' level down. Numeric values in mat are not reset, because they update on KeyUp, not on
        ' text change. The ID is, so the next Salva adds a new material.
        mat.ID = 0
        For Each ctr As Control In GrpMat.Controls
            If ctr.GetType().Name = "TextBox" Then ctr.Text = ""
            If ctr.GetType().Name = "Panel" Then
                For Each ctr2 As Control In ctr.Controls
                    If ctr2.GetType().Name = "TextBox" Then ctr2.Text = ""
                Next
            End If
        Next
    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        If CboCat.SelectedIndex >= 0 Then
            ' Index 0 is the all-categories entry here, so it becomes -1 on FrmParete and clears
            ' its selection; every other index moves down by one.
            FrmParete.cboCat.SelectedIndex = CboCat.SelectedIndex - 1
        End If
        FrmParete.rbtDatoUte.Checked = True
        Me.Close()
        MyBase.Dispose()
    End Sub
    Private Sub GrdMat_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles GrdMat.CellClick
        ' A negative row index is the header row, which holds no material, so deleting is
        ' disabled.
        If e.RowIndex < 0 Then
            BtnElim.Enabled = False
            Exit Sub
        End If
        IDmat = GrdMat.Rows(e.RowIndex).HeaderCell.Value
        If IDmat >= 1 Then
            ' With no category filter the grid mixes categories, so the category is read from
            ' column 0 of the clicked row.
            If cat = "" Then
                mat.cat = GrdMat.Rows(e.RowIndex).Cells(0).Value.ToString
            Else
                mat.cat = cat
            End If
            Dim sql As String = "SELECT * FROM materiali WHERE ID=" & IDmat
            Dim cmdSel As New SQLiteCommand("", connUte)
            ' The company filter is added as a parameter only for a real company; the
            ' all-companies value and "UTE" search by ID alone.
            If Not (azienda = "" Or azienda = "UTE") Then
                sql &= " AND azienda=@azienda"
                cmdSel.Parameters.AddWithValue("@azienda", azienda)
            End If
            cmdSel.CommandText = sql
            Dim dr As SQLiteDataReader = cmdSel.ExecuteReader()
            dr.Read()
            ' Only the first row returned is read into mat.
            mat.Apri(dr)
            dr.Close()
            With mat
                TxtDescr.Text = .Descr
                TxtSpess.Text = .Spess.ToString("0.000")
                TxtMassaSup.Text = .MassaSup.ToString("0.0")
                TxtRho.Text = .Rho.ToString("0.0")
                TxtR.Text = .Res.ToString("0.00")
                TxtLambda.Text = .Lambda.ToString("0.000")
                TxtMu.Text = .Mu.ToString("0.0")
                ' C is kept in mat in the unit of TxtCJ; TxtC shows it divided by CalToJ, so both
                ' boxes show the same value.
                TxtC.Text = (.C / ZenvozoCostanti.CalToJ).ToString("0.000")
                TxtCJ.Text = .C.ToString("0")
            End With
            BtnElim.Enabled = True
        End If
    End Sub

    Private Sub TxtDescr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtDescr.TextChanged
        mat.Descr = Trim(TxtDescr.Text)
    End Sub

    Private Sub TxtSpess_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtSpess.KeyPress
        ' Reali gets each typed character and returns the one that reaches the box; the other
        ' numeric boxes use the same handler.
        e.KeyChar = ZenvozoUtil.Reali(e.KeyChar)
    End Sub

    Private Sub TxtSpess_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtSpess.KeyUp
        ' Val reads only a period as the decimal separator and gives 0 for empty text, so the text
        ' goes through VirgPunto first.
        mat.Spess = Val(ZenvozoUtil.VirgPunto(TxtSpess.Text))
        ' MassaSup and Res are read back from mat after Spess changes, so their boxes follow the
        ' new thickness.
        TxtMassaSup.Text = mat.MassaSup.ToString("0.0")
        TxtR.Text = mat.Res.ToString("0.00")
    End Sub

    Private Sub TxtMassaSup_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMassaSup.KeyPress
        e.KeyChar = ZenvozoUtil.Reali(e.KeyChar)
    End Sub

    Private Sub TxtMassaSup_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMassaSup.KeyUp
        ' Density is surface mass divided by thickness, e.g. 180 / 0.120 = 1500; with zero
        ' thickness Rho stays unchanged.
        If mat.Spess > 0 Then mat.Rho = Val(ZenvozoUtil.VirgPunto(TxtMassaSup.Text)) / mat.Spess
    End Sub

    Private Sub TxtRho_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtRho.KeyPress
        e.KeyChar = ZenvozoUtil.Reali(e.KeyChar)
    End Sub

    Private Sub TxtRho_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtRho.KeyUp
        mat.Rho = Val(ZenvozoUtil.VirgPunto(TxtRho.Text))
    End Sub

    Private Sub TxtR_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtR.KeyPress
        e.KeyChar = ZenvozoUtil.Reali(e.KeyChar)
    End Sub

    Private Sub TxtR_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtR.KeyUp
        ' Conductivity is derived as thickness over resistance, e.g. 0.30 / 0.60 = 0.5; a zero or
        ' negative resistance stores 0.
        If Val(ZenvozoUtil.VirgPunto(TxtR.Text)) > 0 Then
            mat.Lambda = mat.Spess / Val(ZenvozoUtil.VirgPunto(TxtR.Text))
        Else
            mat.Lambda = 0
        End If
    End Sub

    Private Sub TxtLambda_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtLambda.KeyPress
        e.KeyChar = ZenvozoUtil.Reali(e.KeyChar)
    End Sub

    Private Sub TxtLambda_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtLambda.KeyUp
        mat.Lambda = Val(ZenvozoUtil.VirgPunto(TxtLambda.Text))
    End Sub

    Private Sub TxtMu_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMu.KeyPress
        e.KeyChar = ZenvozoUtil.Reali(e.KeyChar)
    End Sub

    Private Sub TxtMu_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMu.KeyUp
        mat.Mu = Val(ZenvozoUtil.VirgPunto(TxtMu.Text))
    End Sub

    Private Sub TxtC_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtC.KeyPress
        e.KeyChar = ZenvozoUtil.Reali(e.KeyChar)
    End Sub

    Private Sub TxtC_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtC.KeyUp
        ' When TxtC is emptied, C is taken from TxtCJ. Otherwise the value typed is multiplied by
        ' CalToJ and shown again in TxtCJ.
        If TxtC.Text = "" Then
            mat.C = Val(ZenvozoUtil.VirgPunto(TxtCJ.Text))
        Else
            mat.C = Val(ZenvozoUtil.VirgPunto(TxtC.Text)) * ZenvozoCostanti.CalToJ
            TxtCJ.Text = mat.C.ToString("0")
        End If
    End Sub

    Private Sub TxtCJ_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtCJ.KeyPress
        e.KeyChar = ZenvozoUtil.Reali(e.KeyChar)
    End Sub

    Private Sub TxtCJ_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtCJ.KeyUp
        ' Mirror of TxtC_KeyUp: an empty TxtCJ falls back to TxtC, and otherwise TxtC is refilled
        ' from the new C.
        If TxtCJ.Text = "" Then
            mat.C = Val(ZenvozoUtil.VirgPunto(TxtC.Text)) * ZenvozoCostanti.CalToJ
        Else
            mat.C = Val(ZenvozoUtil.VirgPunto(TxtCJ.Text))
            TxtC.Text = (mat.C / ZenvozoCostanti.CalToJ).ToString("0.000")
        End If
    End Sub

    Private Sub BtnSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSalva.Click
        Dim cmd As New SQLiteCommand
        ' Checks run in order and stop at the first missing value, putting focus on its field.
        If mat.cat = "" Then
            MsgBox("Selezionare il tipo di materiale")
            CboCat.Focus()

            Exit Sub
        ElseIf mat.Descr = "" Then
            MsgBox("Inserire la descrizione del materiale")
            TxtDescr.Focus()
            Exit Sub
        End If
        ' MUR and SOL materials need thickness, surface mass and resistance. Every other category
        ' needs density and conductivity instead.
        If mat.cat = "MUR" Or mat.cat = "SOL" Then
            If mat.Spess = 0 Then
                MsgBox("Inserire lo spessore del materiale")
                TxtSpess.Focus()
                Exit Sub
            ElseIf mat.MassaSup = 0 Then
                MsgBox("Inserire la massa superficiale del materiale")
                TxtMassaSup.Focus()
                Exit Sub
            ElseIf mat.Res = 0 Then
                MsgBox("Inserire la resistenza del materiale")
                TxtR.Focus()
                Exit Sub

            End If

        Else
            If mat.Rho = 0 Then
                MsgBox("Inserire la densità del materiale")
                TxtRho.Focus()
                Exit Sub
            ElseIf mat.Lambda = 0 Then
                MsgBox("Inserire la conduttività del materiale")
                TxtLambda.Focus()
                Exit Sub
            End If
        End If
        ' Vapour factor and heat capacity are required for every category; PCM only gets a
        ' different message.
        If mat.Mu = 0 Then
            MsgBox("Inserire il fattore di resistenza al vapore del materiale")
            TxtMu.Focus()
            Exit Sub
        ElseIf mat.C = 0 Then
            If mat.cat = "PCM" Then
                MsgBox("Inserire il calore specifico medio del materiale")
            Else
                MsgBox("Inserire il calore specifico del materiale")
            End If
            TxtC.Focus()
            Exit Sub
        End If
        mat.Salva(connUte, "materiali")
        ZenvozoForm.CaricaMat(GrdMat, LblNrElem, BtnSucc, cat, azienda, provDato, iIni, nRec)
        ' The fields are cleared after saving unless the category is PCM, in which case the
        ' entered values stay in the boxes.
        If mat.cat <> "PCM" Then PulisciCampi()
    End Sub

    Private Sub BtnElim_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnElim.Click
        Dim cmd As New SQLiteCommand("", connUte)
        Dim cat As String
        Dim IDmat As Integer
        If MsgBox("Eliminare gli elementi selezionati?", vbYesNo, "Elimina") = MsgBoxResult.No Then Exit Sub
        cat = ""
        For Each rg As DataGridViewRow In GrdMat.Rows
            ' Column 9 holds the selection tick, which ChkSelTutto can also set; an empty cell
            ' converts to False and the row is skipped.
            If rg.Cells(9).Value Then
                If Me.cat = "" Then
                    ' Each row is deleted by both category and ID, with the category read from
                    ' column 0 when no category filter is set.
                    cat = rg.Cells(0).Value.ToString
                Else
                    cat = Me.cat
                End If
                IDmat = rg.HeaderCell.Value
                cmd.CommandText = "DELETE FROM materiali WHERE cat=@cat AND ID = " & IDmat
                ' The command is reused for every row, so the parameter from the previous row is
                ' removed before @cat is added again.
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@cat", cat)
                cmd.ExecuteNonQuery()
            End If
        Next
        ' Me.cat is used because the local cat holds the category of the last deleted row, not the
        ' filter.
        ZenvozoForm.CaricaMat(GrdMat, LblNrElem, BtnSucc, Me.cat, azienda, provDato, iIni, nRec)
    End Sub

    Private Sub CboCat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboCat.SelectedIndexChanged
        If CboCat.SelectedIndex < 0 Then Exit Sub
        IDmat = 0
        ' The first item is the all-categories entry; any other item must start with its
        ' three-letter category code.
        If CboCat.SelectedIndex = 0 Then
            cat = ""
        Else
            cat = CboCat.Text.Substring(0, 3)
        End If
        mat.cat = cat
        ' MUR and SOL are edited by resistance and the other categories by conductivity, so only
        ' one of the two panels is shown.
        If cat = "MUR" Or cat = "SOL" Then
            PnlLambda.Visible = False
            PnlR.Visible = True
        Else
            PnlLambda.Visible = True
            PnlR.Visible = False
        End If
        ' The offset goes back to the first page, because an old offset may go past the rows of
        ' the new filter.
        iIni = 0
        ZenvozoForm.CaricaMat(GrdMat, LblNrElem, BtnSucc, cat, azienda, provDato, iIni, nRec)
    End Sub

    Private Sub FrmArch_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim cmd As New SQLiteCommand("SELECT DISTINCT azienda FROM materiali ORDER BY azienda", connUte)
        Dim dr As SQLiteDataReader = Nothing
        Try
            dr = cmd.ExecuteReader()
            With CboAziende
                .Items.Clear()
                .Items.Add("Tutte le aziende")
                While dr.Read
                    ' Blank and "UTE" company values are skipped, because they are covered by the
                    ' fixed items before and after the loop.
                    If Not (dr("azienda").ToString = "" Or dr("azienda").ToString = "UTE") Then .Items.Add(dr("azienda"))
                End While
                .Items.Add("Materiali utente")
                If .Items.Count > 1 Then
                    PnlAziende.Visible = True
                Else
                    PnlAziende.Visible = False
                End If
            End With
        Catch ex As Exception
            ' If the query fails, the company filter is hidden and the form opens without it.
            PnlAziende.Visible = False
        Finally
            If dr IsNot Nothing Then dr.Close()
            cmd.Dispose()
        End Try
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' ColForm runs after InitializeComponent, so the form it receives already has its
        ' controls.
        ZenvozoForm.ColForm(Me, My.Resources.iris, applCol)
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub CboAziende_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboAziende.SelectedIndexChanged
        If CboAziende.SelectedIndex < 0 Then Exit Sub
        ' Index 0 clears the company filter. Picking the last item maps it to "UTE" and the "ute"
        ' source, and every other item uses the "azienda" source.
        If CboAziende.SelectedIndex = 0 Then
            azienda = ""
        Else
            azienda = CboAziende.SelectedItem.ToString
        End If
        If azienda = "Materiali utente" Then
            azienda = "UTE"
            provDato = "ute"
        Else
            provDato = "azienda"
        End If
        iIni = 0
        ZenvozoForm.CaricaMat(GrdMat, LblNrElem, BtnSucc, cat, azienda, provDato, iIni, nRec)
    End Sub

    Private Sub BtnPrec_Click(sender As System.Object, e As System.EventArgs) Handles BtnPrec.Click
        ' Steps back one page and stops at 0, e.g. 100 goes to 50 and Prec stays enabled, while 50
        ' goes to 0 and Prec is disabled.
        iIni -= nRec
        If iIni <= 0 Then
            iIni = 0
            BtnPrec.Enabled = False
        End If
        ZenvozoForm.CaricaMat(GrdMat, LblNrElem, BtnSucc, cat, azienda, provDato, iIni, nRec)
    End Sub

    Private Sub GrdMat_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles GrdMat.CellContentClick

    End Sub

    Private Sub LblNrElem_Click(sender As Object, e As EventArgs) Handles LblNrElem.Click

    End Sub

    Private Sub TxtR_TextChanged(sender As Object, e As EventArgs) Handles TxtR.TextChanged

    End Sub

    Private Sub TxtMassaSup_TextChanged(sender As Object, e As EventArgs) Handles TxtMassaSup.TextChanged

    End Sub

    Private Sub BtnSucc_Click(sender As Object, e As EventArgs) Handles BtnSucc.Click
        ' Moves forward one page of nRec rows; since the offset is now above 0, going back is
        ' enabled again.
        iIni += nRec
        ZenvozoForm.CaricaMat(GrdMat, LblNrElem, BtnSucc, cat, azienda, provDato, iIni, nRec)
        BtnPrec.Enabled = True
    End Sub

    Private Sub ChkSelTutto_CheckedChanged(sender As Object, e As EventArgs) Handles ChkSelTutto.CheckedChanged
        ' Writes the tick state into column 9 of every grid row, which is the column BtnElim_Click
        ' reads.
        For Each rg As DataGridViewRow In GrdMat.Rows
            rg.Cells(9).Value = ChkSelTutto.Checked
        Next
    End Sub
End Class
