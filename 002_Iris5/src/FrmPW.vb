' Runs the activation step before the main window opens. The four choice buttons (plain start,
' member activation, code activation, member deactivation) each show the license panel, move it,
' relabel btnAttiv and set TipoAtt. btnAttiv then checks the two license checkboxes through
' VerifLicenza and acts on TipoAtt. The user and pass fields mirror their text boxes. On success
' this form closes and FrmMainIris is shown, except that a successful deactivation ends the
' application.
Imports it.zenvozo.base
Imports it.zenvozo.base.ZenvozoAttiv

Public Class FrmPW
    Dim user As String
    Dim pass As String
    ''' <summary>
    ''' Chooses what btnAttiv does: 0 starts directly, 1 activates with member credentials, 2
    ''' activates with a numeric code, 3 deactivates the member. Only the choice buttons set it.
    ''' </summary>
    Dim TipoAtt As Byte = 0
    Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        ColForm(Me, My.Resources.iris, applCol)
        pnlRiga1.BackColor = colIris
        PnlRiga2.BackColor = colIris
        PnlRiga3.BackColor = colIris
        PnlRiga4.BackColor = colIris
        PnlRiga5.BackColor = colIris
    End Sub
    Private Sub BtnAnnulla_Click(sender As Object, e As EventArgs)
        End
    End Sub


    ''' <summary>
    ''' The license panel sits higher here (225 rather than 320) because both activation panels
    ''' above it are hidden.
    ''' </summary>
    Private Sub BtnAvanti_Click(sender As Object, e As EventArgs) Handles btnAvanti.Click
        pnlAttivSocio.Visible = False
        pnlAttivAltri.Visible = False
        PnlLicenza.Top = 225
        btnAttiv.Text = "Avvia"
        PnlLicenza.Visible = True
        TipoAtt = 0
    End Sub


    Private Sub BtnMem_Click(sender As Object, e As EventArgs)
        Dim ok As Boolean
        ok = VerifLicenza(ChkAccetto1, ChkAccetto2)
        If ok Then
            Try
                ' If the text is not an integer or is out of range, CInt throws and PW falls back
                ' to 0, so MemCod still runs.
                PW = CInt(txtPW.Text)
            Catch ex As Exception
                PW = 0
            End Try
            If MemCod() Then
                Me.Close()
                FrmMainIris.Show()
            End If
        End If
    End Sub
    Private Sub TxtPW_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPW.KeyPress
        'Accetta solo Numeri
        e.KeyChar = Interi(e.KeyChar)
    End Sub
    Private Sub FrmPW_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtSN.Text = SN
        BtnDisatt.Enabled = False
        ' Deactivation is offered only when the stored activation type is ANITsoM or ANITsoAz.
        If bTipoAttiv = TipoAttiv.ANITsoM Or bTipoAttiv = TipoAttiv.ANITsoAz Then BtnDisatt.Enabled = True
    End Sub

    Private Sub LblZenvozo_Click(sender As Object, e As EventArgs)
        Process.Start("www.esempio.example")
    End Sub

    ''' <summary>
    ''' Shows the credential panel, so btnAttiv will call VerifSocio with user and pass.
    ''' </summary>
    Private Sub BtnSoci_Click(sender As Object, e As EventArgs) Handles btnSoci.Click
        pnlAttivSocio.Visible = True
        pnlAttivAltri.Visible = False
        PnlLicenza.Top = 320
        btnAttiv.Text = "Attiva"
        PnlLicenza.Visible = True
        TipoAtt = 1
    End Sub

    Private Sub LnkMailSoftware_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkMailSoftware.LinkClicked
        Process.Start("mailto:comunicazione@esempio.example")
    End Sub

    ''' <summary>
    ''' Shows the code panel, so btnAttiv will read txtPW and call MemCod.
    ''' </summary>
    Private Sub BtnAltri_Click(sender As Object, e As EventArgs) Handles btnAltri.Click
        pnlAttivSocio.Visible = False
        pnlAttivAltri.Visible = True
        PnlLicenza.Top = 320
        btnAttiv.Text = "Attiva"
        PnlLicenza.Visible = True
        TipoAtt = 2
    End Sub

    Private Sub BtnBack_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub LnkSito_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)

    End Sub

    Private Sub LnkMailCom_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkMailCom.LinkClicked
        Process.Start("https://www.esempio.example/istruzioni-per-luso/")
    End Sub

    ''' <summary>
    ''' End stops the whole process at once, without closing forms in the usual way.
    ''' </summary>
    Private Sub BtnAnnSocio_Click(sender As Object, e As EventArgs) Handles btnAnnSocio.Click
        End
    End Sub

    Private Sub TxtUser_TextChanged(sender As Object, e As EventArgs) Handles txtUser.TextChanged
        ' user and pass are refreshed on every edit, so btnAttiv reads these fields rather than
        ' the text boxes.
        user = txtUser.Text
    End Sub

    Private Sub TxtPass_TextChanged(sender As Object, e As EventArgs) Handles txtPass.TextChanged
        pass = txtPass.Text
    End Sub

    ''' <summary>
    ''' One handler serves all four modes. If VerifLicenza returns False, nothing else happens and
    ''' the form stays open.
    ''' </summary>
    Private Sub BtnAttivSocio_Click(sender As Object, e As EventArgs) Handles btnAttiv.Click
        Dim ris As Integer
        Dim ok As Boolean

        ok = VerifLicenza(ChkAccetto1, ChkAccetto2)
        If Not ok Then Exit Sub

        Select Case TipoAtt
            Case 1
                ' Only a result of 1 counts as success. Any other value leaves the form open so
                ' the user can retry.
                ris = VerifSocio(user, pass, "")
                If ris <> 1 Then
                    Exit Sub
                Else
                    Me.Close()
                    FrmMainIris.Show()
                End If
            Case 2
                Try
                    PW = CInt(txtPW.Text)
                Catch ex As Exception
                    PW = 0
                End Try
                If Not MemCod() Then
                    Exit Sub
                Else
                    Me.Close()
                    FrmMainIris.Show()
                End If
            Case 3
                ' The result is converted with CDbl and compared to 1. On success End terminates
                ' the application, so the main form is never shown.
                If CDbl(DisattivaSocio(user, pass, "")) <> 1 Then
                    Exit Sub
                Else
                    End
                End If
            ' Mode 0 (the "Avvia" choice) opens the main form once the license boxes pass.
            Case Else
                Me.Close()
                FrmMainIris.Show()
        End Select
    End Sub

    Private Sub ChkAccetto_CheckedChanged(sender As Object, e As EventArgs) Handles ChkAccetto1.CheckedChanged, ChkAccetto2.CheckedChanged
        ' Both checkboxes share this handler. It restores black text when a box is ticked, and
        ' unticking leaves the color unchanged.
        Dim chk As CheckBox = sender
        If chk.Checked = True Then chk.ForeColor = Color.Black
    End Sub

    Private Sub LnkLicenza_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LnkLicenza.LinkClicked
        Process.Start("http://www.esempio.example/docs/software/LicenzaSoftware.pdf")
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Process.Start("https://www.esempio.example/software-soci-download-e-attivazione/")
    End Sub

    ''' <summary>
    ''' Deactivation reuses the member credential panel but sets TipoAtt to 3, so btnAttiv calls
    ''' DisattivaSocio.
    ''' </summary>
    Private Sub BtnDisatt_Click(sender As Object, e As EventArgs) Handles BtnDisatt.Click
        pnlAttivSocio.Visible = True
        pnlAttivAltri.Visible = False
        PnlLicenza.Top = 320
        btnAttiv.Text = "Disattiva"
        PnlLicenza.Visible = True
        TipoAtt = 3
    End Sub

    Private Sub LnkZenvozo_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkZenvozo.LinkClicked
        Process.Start("http://www.esempio.example")
    End Sub
End Class
