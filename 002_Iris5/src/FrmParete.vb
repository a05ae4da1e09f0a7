
Public Class FrmParete
    ''' <summary>
    ''' The new structure, layer by layer; Nothing when the form is left with Annulla.
    ''' </summary>
    Public parete As New ClsPareteIris
    Private mtrl As New ClsMateriale
    Dim IDmat As Integer
    Dim catMat As String = ""
    Dim provDato As String = ""
    Dim azienda As String = ""
    Dim iIni As Integer
    Dim nRec As Integer = 50

    Public Sub New()
        ' La chiamata è richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        ColForm(Me, My.Resources.iris, applCol)
    End Sub

    Private Sub cboCat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCat.SelectedIndexChanged
        IDmat = 0
        BtnAggiungi.Enabled = False
        ' Every source starts disabled; only the sources found for this category are enabled again.
        For Each ofg As Control In GrpDati.Controls
            ofg.Enabled = False
        Next
        CboAziende.Enabled = True
        CboAziende.Visible = False
        CboAziende.Items.Clear()

        If cboCat.SelectedIndex < 0 Then
            ' No category (the archive's "Tutti i materiali utente"): all the user's materials.
            catMat = ""
            rbtDatoUte.Enabled = True
        Else
            ' The category code is the first three characters of the item.
            catMat = cboCat.SelectedItem.ToString.Substring(0, 3)

            ' The standards of zenvozo.mdb that hold this category; each radio button's Tag is a
            ' standard name ("norma").
            Dim cmdMat As New OleDb.OleDbCommand("SELECT DISTINCT norma FROM materiali WHERE cat=?", conn)
            cmdMat.Parameters.AddWithValue("?", catMat)
            Dim ricMat As OleDb.OleDbDataReader = cmdMat.ExecuteReader
            While ricMat.Read
                For Each ofg As Control In GrpDati.Controls
                    If ofg.Tag.ToString = ricMat("norma").ToString Then ofg.Enabled = True
                Next
            End While
            ricMat.Close()

            ' User and company materials of the archive: an empty or "UTE" company is the user's
            ' own, any other value a company listed in CboAziende.
            Dim cmdUte As New SQLiteCommand("SELECT DISTINCT azienda FROM materiali WHERE cat=@cat ORDER BY azienda", connUte)
            cmdUte.Parameters.AddWithValue("@cat", catMat)
            Try
                Dim ricAz As SQLiteDataReader = cmdUte.ExecuteReader
                While ricAz.Read
                    Dim codAz As String = ricAz("azienda").ToString
                    If codAz = "" Or codAz = "UTE" Then
                        rbtDatoUte.Enabled = True
                    Else
                        RbtDatoAziende.Enabled = True
                        CboAziende.Items.Add(codAz)
                    End If
                End While
                ricAz.Close()
            Catch ex As Exception
                rbtDatoUte.Enabled = True
            End Try
        End If

        ' A checked source that is now disabled is cleared, so the grid is never loaded from a
        ' source this category lacks.
        For Each ofg As Control In GrpDati.Controls
            If Not ofg.Enabled AndAlso TypeOf ofg Is RadioButton Then
                If CType(ofg, RadioButton).Checked Then
                    CType(ofg, RadioButton).Checked = False
                    provDato = ""
                End If
            End If
        Next
        azienda = ""
        iIni = 0
        BtnPrec.Enabled = False
        If provDato = "azienda" Then
            CboAziende.Visible = True
            GrdMat.Rows.Clear()
            If CboAziende.Items.Count = 1 Then CboAziende.SelectedIndex = 0
        Else
            CaricaMat(GrdMat, LblNrElem, BtnSucc, catMat, azienda, provDato, iIni, nRec)
        End If
    End Sub

    Private Sub RbtDato_CheckedChanged(sender As Object, e As EventArgs) Handles rbtDatoUte.CheckedChanged, RbtDato6946.CheckedChanged, RbtDato11552.CheckedChanged, RbtDato10351.CheckedChanged, RbtDato10456.CheckedChanged, RbtDato10355.CheckedChanged, RbtDatoAziende.CheckedChanged, RbtDato10351n.CheckedChanged, RbtDatoLett.CheckedChanged
        Dim rbtCorr As RadioButton = CType(sender, RadioButton)
        ' The event of the button being cleared is skipped.
        If Not rbtCorr.Checked Then Exit Sub
        provDato = rbtCorr.Tag.ToString
        azienda = ""
        IDmat = 0
        BtnAggiungi.Enabled = False
        iIni = 0
        BtnPrec.Enabled = False
        If provDato = "azienda" Then
            ' The company list waits for a company; a single company is chosen straight away.
            CboAziende.Visible = True
            CboAziende.SelectedIndex = -1
            GrdMat.Rows.Clear()
            If CboAziende.Items.Count = 1 Then CboAziende.SelectedIndex = 0
        Else
            CboAziende.Visible = False
            CaricaMat(GrdMat, LblNrElem, BtnSucc, catMat, azienda, provDato, iIni, nRec)
        End If
    End Sub

    Private Sub CboAziende_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboAziende.SelectedIndexChanged
        If CboAziende.SelectedIndex < 0 Then Exit Sub
        azienda = CboAziende.SelectedItem.ToString
        iIni = 0
        BtnPrec.Enabled = False
        CaricaMat(GrdMat, LblNrElem, BtnSucc, catMat, azienda, provDato, iIni, nRec)
    End Sub

    Private Sub BtnSucc_Click(sender As Object, e As EventArgs) Handles BtnSucc.Click
        iIni += nRec
        CaricaMat(GrdMat, LblNrElem, BtnSucc, catMat, azienda, provDato, iIni, nRec)
        BtnPrec.Enabled = True
    End Sub

    Private Sub BtnPrec_Click(sender As Object, e As EventArgs) Handles BtnPrec.Click
        iIni -= nRec
        If iIni <= 0 Then
            iIni = 0
            BtnPrec.Enabled = False
        End If
        CaricaMat(GrdMat, LblNrElem, BtnSucc, catMat, azienda, provDato, iIni, nRec)
    End Sub

    Private Sub BtnArch_Click(sender As Object, e As EventArgs) Handles BtnArch.Click
        ' On exit the archive sets this form's category and chooses the user materials.
        FrmArchMat.Owner = Me
        FrmArchMat.ShowDialog()
    End Sub

    Private Sub GrdMat_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles GrdMat.CellClick
        If e.RowIndex < 0 Then Exit Sub
        ' The material ID is in the row header and its category in the first column.
        IDmat = GrdMat.Rows(e.RowIndex).HeaderCell.Value
        Dim cat As String = GrdMat.Rows(e.RowIndex).Cells(0).Value.ToString
        mtrl = New ClsMateriale
        If provDato = "ute" Or provDato = "azienda" Then
            Dim cmdUte As New SQLiteCommand("SELECT * FROM materiali WHERE cat=@cat AND ID=@id AND nr<=0", connUte)
            cmdUte.Parameters.AddWithValue("@cat", cat)
            cmdUte.Parameters.AddWithValue("@id", IDmat)
            Dim ricMat As SQLiteDataReader = cmdUte.ExecuteReader()
            ricMat.Read()
            mtrl.Apri(ricMat)
            ricMat.Close()
            mtrl.bUte = 1
        Else
            ' For the standard materials provDato is the standard's name.
            Dim cmdStd As New OleDb.OleDbCommand("SELECT * FROM materiali WHERE cat=? AND norma=? AND ID=?", conn)
            cmdStd.Parameters.AddWithValue("?", cat)
            cmdStd.Parameters.AddWithValue("?", provDato)
            cmdStd.Parameters.AddWithValue("?", IDmat)
            Dim ricMat As OleDb.OleDbDataReader = cmdStd.ExecuteReader()
            ricMat.Read()
            mtrl.Apri(ricMat)
            ricMat.Close()
            mtrl.bUte = 0
        End If
        ' A layer needs a conductivity above zero.
        If mtrl.Lambda = 0 Then
            MsgBox("Selezionare un materiale con conduttività maggiore di zero")
            IDmat = 0
            BtnAggiungi.Enabled = False
            Exit Sub
        End If
        mtrl.Colore = Colore(mtrl.cat)
        TxtSpess.Text = mtrl.Spess.ToString
        BtnAggiungi.Enabled = True
    End Sub

    Private Sub TxtSpess_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtSpess.KeyPress
        e.KeyChar = ZenvozoUtil.Reali(e.KeyChar)
    End Sub

    Private Sub BtnAggiungi_Click(sender As Object, e As EventArgs) Handles BtnAggiungi.Click
        If IDmat = 0 Then Exit Sub
        Dim spess As Double = Val(VirgPunto(TxtSpess.Text))
        If spess <= 0 Then
            MsgBox("Inserire lo spessore dello strato")
            Exit Sub
        End If
        ' Each layer is a copy, so the same material can be added more than once.
        Dim strato As ClsMateriale = mtrl.Clone
        strato.Spess = spess
        parete.materiali.Add(strato)
        ScriviStrati()
    End Sub

    Private Sub BtnElimina_Click(sender As Object, e As EventArgs) Handles BtnElimina.Click
        If GrdStrati.CurrentRow Is Nothing Then Exit Sub
        parete.materiali.RemoveAt(GrdStrati.CurrentRow.Index)
        ScriviStrati()
    End Sub

    ''' <summary>
    ''' One row per layer, in the order they were added; the row header is the layer number.
    ''' </summary>
    Private Sub ScriviStrati()
        With GrdStrati
            .Rows.Clear()
            For i As Integer = 0 To parete.materiali.Count - 1
                With parete.materiali(i)
                    GrdStrati.Rows.Add(.Descr, .Spess.ToString("0.000"), .Lambda.ToString("0.000"), .Res.ToString("0.000"))
                End With
                .Rows(i).HeaderCell.Value = (i + 1).ToString
            Next
            .CurrentCell = Nothing
        End With
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        parete.Descr = TxtDescr.Text
        ' DialogResult hides the form without closing it, so the caller can still read parete.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub BtnAnnulla_Click(sender As Object, e As EventArgs) Handles BtnAnnulla.Click
        parete = Nothing
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
