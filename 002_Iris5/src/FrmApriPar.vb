
Public Class FrmApriPar
    ''' <summary>
    ''' The structure opened from the archive; Nothing when the form is left with Annulla.
    ''' </summary>
    Public parete As ClsPareteIris
    Dim IDpar As Integer
    Dim sFiltro As String = ""
    Private iIni As Integer
    Dim nRec As Integer = 50

    Public Sub New()
        ' La chiamata è richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        ColForm(Me, My.Resources.iris, applCol)
    End Sub

    ''' <summary>
    ''' The index of cboOrient is the orientation code of CaricaPareti: 0 horizontal structures
    ''' (orient=0), 1 vertical walls (orient&gt;0), 2 floors (orient=-1). With no selection (-1)
    ''' CaricaPareti lists nothing. The UNI/TR 11552 button reads pareti11552 of zenvozo.mdb, the
    ''' other the user's pareti of zenvozoU.db.
    ''' </summary>
    Private Sub AggiornaPar()
        Dim bDb As Byte = If(RbtDb11552.Checked, 1, 0)
        Dim n As Integer = CaricaPareti(cboOrient.SelectedIndex, GrdPar, sFiltro, bDb, nRec, iIni)
        btnSucc.Enabled = n > iIni + nRec
        btnPrec.Enabled = iIni > 0
        If n > 0 Then
            lblNrElem.Text = "Elementi " & (iIni + 1).ToString & "-" & Math.Min(n, iIni + nRec) & " su " & n
        Else
            GrdPar.Rows.Clear()
            lblNrElem.Text = ""
        End If
        IDpar = 0
        BtnApri.Enabled = False
    End Sub

    Private Sub cboOrient_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboOrient.SelectedIndexChanged
        iIni = 0
        AggiornaPar()
    End Sub

    Private Sub RbtDb_CheckedChanged(sender As Object, e As EventArgs) Handles RbtDb11552.CheckedChanged, RbtDbUte.CheckedChanged
        ' Both buttons raise the event when the choice changes; only the one now checked reloads.
        If CType(sender, RadioButton).Checked Then
            iIni = 0
            AggiornaPar()
        End If
    End Sub

    Private Sub TxtFiltro_TextChanged(sender As Object, e As EventArgs) Handles TxtFiltro.TextChanged
        sFiltro = TxtFiltro.Text
        iIni = 0
        AggiornaPar()
    End Sub

    Private Sub btnPrec_Click(sender As Object, e As EventArgs) Handles btnPrec.Click
        iIni -= nRec
        If iIni < 0 Then iIni = 0
        AggiornaPar()
    End Sub

    Private Sub btnSucc_Click(sender As Object, e As EventArgs) Handles btnSucc.Click
        iIni += nRec
        AggiornaPar()
    End Sub

    Private Sub GrdPar_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles GrdPar.CellClick
        If e.RowIndex >= 0 Then
            ' The structure's IDpar is in the row header, where CaricaPareti wrote it as text.
            IDpar = CInt(GrdPar.Rows(e.RowIndex).HeaderCell.Value)
            BtnApri.Enabled = True
        End If
    End Sub

    Private Sub BtnApri_Click(sender As Object, e As EventArgs) Handles BtnApri.Click
        If IDpar = 0 Then Exit Sub
        parete = New ClsPareteIris
        ' With IDpar above zero Apri keys the structure and its layers on IDpar.
        If RbtDb11552.Checked Then
            parete.Apri(conn, "pareti11552", "paretiMat11552", 0, IDpar, "")
        Else
            parete.Apri(connUte, "pareti", "paretiMat", 0, IDpar, "")
        End If
        ' DialogResult hides the form without closing it, so the caller can still read parete and the check boxes.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub BtnAnnulla_Click(sender As Object, e As EventArgs) Handles BtnAnnulla.Click
        parete = Nothing
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
