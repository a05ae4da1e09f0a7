<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPW
    Inherits System.Windows.Forms.Form

    'La classe Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPW))
        Me.lblTempo = New System.Windows.Forms.Label()
        Me.btnAvanti = New System.Windows.Forms.Button()
        Me.txtSN = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtPW = New System.Windows.Forms.TextBox()
        Me.btnSoci = New System.Windows.Forms.Button()
        Me.btnAltri = New System.Windows.Forms.Button()
        Me.pnlRiga1 = New System.Windows.Forms.Panel()
        Me.pnlAttivAltri = New System.Windows.Forms.Panel()
        Me.PnlRiga5 = New System.Windows.Forms.Panel()
        Me.PnlRiga4 = New System.Windows.Forms.Panel()
        Me.lnkMailSoftware = New System.Windows.Forms.LinkLabel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lnkMailCom = New System.Windows.Forms.LinkLabel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.pnlAttivSocio = New System.Windows.Forms.Panel()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.PnlRiga3 = New System.Windows.Forms.Panel()
        Me.lnkZenvozo = New System.Windows.Forms.LinkLabel()
        Me.PnlRiga2 = New System.Windows.Forms.Panel()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtPass = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.btnAttiv = New System.Windows.Forms.Button()
        Me.btnAnnSocio = New System.Windows.Forms.Button()
        Me.PnlLicenza = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ChkAccetto2 = New System.Windows.Forms.CheckBox()
        Me.LnkLicenza = New System.Windows.Forms.LinkLabel()
        Me.ChkAccetto1 = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.BtnDisatt = New System.Windows.Forms.Button()
        Me.pnlAttivAltri.SuspendLayout()
        Me.pnlAttivSocio.SuspendLayout()
        Me.PnlLicenza.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTempo
        '
        Me.lblTempo.AutoSize = True
        Me.lblTempo.Location = New System.Drawing.Point(24, 26)
        Me.lblTempo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTempo.Name = "lblTempo"
        Me.lblTempo.Size = New System.Drawing.Size(52, 16)
        Me.lblTempo.TabIndex = 0
        Me.lblTempo.Text = "Tempo"
        '
        'btnAvanti
        '
        Me.btnAvanti.Location = New System.Drawing.Point(489, 53)
        Me.btnAvanti.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Size = New System.Drawing.Size(120, 60)
        Me.btnAvanti.TabIndex = 3
        Me.btnAvanti.Text = "Utilizza versione" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "a tempo"
        Me.btnAvanti.UseVisualStyleBackColor = True
        '
        'txtSN
        '
        Me.txtSN.Location = New System.Drawing.Point(178, 112)
        Me.txtSN.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSN.Name = "txtSN"
        Me.txtSN.ReadOnly = True
        Me.txtSN.Size = New System.Drawing.Size(400, 22)
        Me.txtSN.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(59, 115)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Codice macchina"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(53, 145)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(118, 16)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Codice attivazione"
        '
        'txtPW
        '
        Me.txtPW.Location = New System.Drawing.Point(178, 142)
        Me.txtPW.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPW.Name = "txtPW"
        Me.txtPW.Size = New System.Drawing.Size(400, 22)
        Me.txtPW.TabIndex = 6
        '
        'btnSoci
        '
        Me.btnSoci.Location = New System.Drawing.Point(21, 53)
        Me.btnSoci.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSoci.Name = "btnSoci"
        Me.btnSoci.Size = New System.Drawing.Size(120, 60)
        Me.btnSoci.TabIndex = 23
        Me.btnSoci.Text = "Attivazione" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Soci Individuali"
        Me.btnSoci.UseVisualStyleBackColor = True
        '
        'btnAltri
        '
        Me.btnAltri.Location = New System.Drawing.Point(333, 53)
        Me.btnAltri.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAltri.Name = "btnAltri"
        Me.btnAltri.Size = New System.Drawing.Size(120, 60)
        Me.btnAltri.TabIndex = 24
        Me.btnAltri.Text = "Attivazione" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Soci Azienda"
        Me.btnAltri.UseVisualStyleBackColor = True
        '
        'pnlRiga1
        '
        Me.pnlRiga1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pnlRiga1.Location = New System.Drawing.Point(21, 123)
        Me.pnlRiga1.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlRiga1.Name = "pnlRiga1"
        Me.pnlRiga1.Size = New System.Drawing.Size(750, 2)
        Me.pnlRiga1.TabIndex = 25
        '
        'pnlAttivAltri
        '
        Me.pnlAttivAltri.Controls.Add(Me.PnlRiga5)
        Me.pnlAttivAltri.Controls.Add(Me.PnlRiga4)
        Me.pnlAttivAltri.Controls.Add(Me.Label2)
        Me.pnlAttivAltri.Controls.Add(Me.txtPW)
        Me.pnlAttivAltri.Controls.Add(Me.Label1)
        Me.pnlAttivAltri.Controls.Add(Me.txtSN)
        Me.pnlAttivAltri.Controls.Add(Me.lnkMailSoftware)
        Me.pnlAttivAltri.Controls.Add(Me.Label5)
        Me.pnlAttivAltri.Controls.Add(Me.Label3)
        Me.pnlAttivAltri.Controls.Add(Me.Label4)
        Me.pnlAttivAltri.Location = New System.Drawing.Point(13, 134)
        Me.pnlAttivAltri.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlAttivAltri.Name = "pnlAttivAltri"
        Me.pnlAttivAltri.Size = New System.Drawing.Size(774, 184)
        Me.pnlAttivAltri.TabIndex = 26
        Me.pnlAttivAltri.Visible = False
        '
        'PnlRiga5
        '
        Me.PnlRiga5.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PnlRiga5.Location = New System.Drawing.Point(8, 180)
        Me.PnlRiga5.Margin = New System.Windows.Forms.Padding(4)
        Me.PnlRiga5.Name = "PnlRiga5"
        Me.PnlRiga5.Size = New System.Drawing.Size(750, 2)
        Me.PnlRiga5.TabIndex = 32
        '
        'PnlRiga4
        '
        Me.PnlRiga4.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PnlRiga4.Location = New System.Drawing.Point(8, 93)
        Me.PnlRiga4.Margin = New System.Windows.Forms.Padding(4)
        Me.PnlRiga4.Name = "PnlRiga4"
        Me.PnlRiga4.Size = New System.Drawing.Size(750, 2)
        Me.PnlRiga4.TabIndex = 26
        '
        'lnkMailSoftware
        '
        Me.lnkMailSoftware.AutoSize = True
        Me.lnkMailSoftware.Location = New System.Drawing.Point(529, 10)
        Me.lnkMailSoftware.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lnkMailSoftware.Name = "lnkMailSoftware"
        Me.lnkMailSoftware.Size = New System.Drawing.Size(142, 16)
        Me.lnkMailSoftware.TabIndex = 8
        Me.lnkMailSoftware.TabStop = True
        Me.lnkMailSoftware.Text = "comunicazione@esempio.example"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(11, 70)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(687, 16)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "ATTENZIONE: se il CODICE MACCHINA presenta il segno meno (ad es. -12345678) occor" &
    "re indicare anche quello."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 40)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(701, 16)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Nel testo della mail deve essere specificato il nome dell’utente, l'azienda e il C" &
    "ODICE MACCHINA (riportato qui sotto)."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 10)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(522, 16)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "I SOCI AZIENDE ZENVOZO possono richiedere il codice di attivazione inviando una emai" &
    "l a "
        '
        'lnkMailCom
        '
        Me.lnkMailCom.AutoSize = True
        Me.lnkMailCom.Location = New System.Drawing.Point(273, 39)
        Me.lnkMailCom.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lnkMailCom.Name = "lnkMailCom"
        Me.lnkMailCom.Size = New System.Drawing.Size(72, 16)
        Me.lnkMailCom.TabIndex = 8
        Me.lnkMailCom.TabStop = True
        Me.lnkMailCom.Text = "questo link"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(11, 5)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(730, 32)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Inserire di seguito le credenziali di accesso al sito ZENVOZO come SOCIO INDIVIDUALE " &
    "(il computer deve essere connesso a " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "internet)"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(11, 40)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(266, 16)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "In caso di problemi di attivazione consultate"
        '
        'pnlAttivSocio
        '
        Me.pnlAttivSocio.Controls.Add(Me.LinkLabel1)
        Me.pnlAttivSocio.Controls.Add(Me.PnlRiga3)
        Me.pnlAttivSocio.Controls.Add(Me.lnkZenvozo)
        Me.pnlAttivSocio.Controls.Add(Me.PnlRiga2)
        Me.pnlAttivSocio.Controls.Add(Me.Label14)
        Me.pnlAttivSocio.Controls.Add(Me.txtUser)
        Me.pnlAttivSocio.Controls.Add(Me.Label12)
        Me.pnlAttivSocio.Controls.Add(Me.txtPass)
        Me.pnlAttivSocio.Controls.Add(Me.Label13)
        Me.pnlAttivSocio.Controls.Add(Me.lnkMailCom)
        Me.pnlAttivSocio.Controls.Add(Me.Label8)
        Me.pnlAttivSocio.Controls.Add(Me.Label6)
        Me.pnlAttivSocio.Location = New System.Drawing.Point(13, 133)
        Me.pnlAttivSocio.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlAttivSocio.Name = "pnlAttivSocio"
        Me.pnlAttivSocio.Size = New System.Drawing.Size(774, 187)
        Me.pnlAttivSocio.TabIndex = 29
        Me.pnlAttivSocio.Visible = False
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(604, 70)
        Me.LinkLabel1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(72, 16)
        Me.LinkLabel1.TabIndex = 32
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "questo link"
        '
        'PnlRiga3
        '
        Me.PnlRiga3.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PnlRiga3.Location = New System.Drawing.Point(8, 180)
        Me.PnlRiga3.Margin = New System.Windows.Forms.Padding(4)
        Me.PnlRiga3.Name = "PnlRiga3"
        Me.PnlRiga3.Size = New System.Drawing.Size(750, 2)
        Me.PnlRiga3.TabIndex = 31
        '
        'lnkZenvozo
        '
        Me.lnkZenvozo.AutoSize = True
        Me.lnkZenvozo.Location = New System.Drawing.Point(197, 70)
        Me.lnkZenvozo.Name = "lnkZenvozo"
        Me.lnkZenvozo.Size = New System.Drawing.Size(68, 16)
        Me.lnkZenvozo.TabIndex = 28
        Me.lnkZenvozo.TabStop = True
        Me.lnkZenvozo.Text = "www.esempio.example"
        '
        'PnlRiga2
        '
        Me.PnlRiga2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PnlRiga2.Location = New System.Drawing.Point(8, 93)
        Me.PnlRiga2.Margin = New System.Windows.Forms.Padding(4)
        Me.PnlRiga2.Name = "PnlRiga2"
        Me.PnlRiga2.Size = New System.Drawing.Size(750, 2)
        Me.PnlRiga2.TabIndex = 26
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(11, 70)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(599, 16)
        Me.Label14.TabIndex = 10
        Me.Label14.Text = "Accedendo come socio al sito www.esempio.example   potete verificare l’elenco delle attiv" &
    "azioni già eseguite su "
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(179, 111)
        Me.txtUser.Margin = New System.Windows.Forms.Padding(4)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(400, 22)
        Me.txtUser.TabIndex = 0
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(102, 142)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(68, 16)
        Me.Label12.TabIndex = 7
        Me.Label12.Text = "Password"
        '
        'txtPass
        '
        Me.txtPass.Location = New System.Drawing.Point(179, 139)
        Me.txtPass.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPass.Name = "txtPass"
        Me.txtPass.Size = New System.Drawing.Size(400, 22)
        Me.txtPass.TabIndex = 1
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(66, 103)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(104, 32)
        Me.Label13.TabIndex = 5
        Me.Label13.Text = "Nome utente" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(indirizzo e-mail)"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnAttiv
        '
        Me.btnAttiv.Location = New System.Drawing.Point(184, 157)
        Me.btnAttiv.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAttiv.Name = "btnAttiv"
        Me.btnAttiv.Size = New System.Drawing.Size(400, 40)
        Me.btnAttiv.TabIndex = 2
        Me.btnAttiv.Text = "Attiva"
        Me.btnAttiv.UseVisualStyleBackColor = True
        '
        'btnAnnSocio
        '
        Me.btnAnnSocio.Location = New System.Drawing.Point(645, 53)
        Me.btnAnnSocio.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAnnSocio.Name = "btnAnnSocio"
        Me.btnAnnSocio.Size = New System.Drawing.Size(120, 60)
        Me.btnAnnSocio.TabIndex = 1
        Me.btnAnnSocio.Text = "Annulla"
        Me.btnAnnSocio.UseVisualStyleBackColor = True
        '
        'PnlLicenza
        '
        Me.PnlLicenza.Controls.Add(Me.Label9)
        Me.PnlLicenza.Controls.Add(Me.ChkAccetto2)
        Me.PnlLicenza.Controls.Add(Me.LnkLicenza)
        Me.PnlLicenza.Controls.Add(Me.ChkAccetto1)
        Me.PnlLicenza.Controls.Add(Me.Label7)
        Me.PnlLicenza.Controls.Add(Me.btnAttiv)
        Me.PnlLicenza.Location = New System.Drawing.Point(7, 320)
        Me.PnlLicenza.Name = "PnlLicenza"
        Me.PnlLicenza.Size = New System.Drawing.Size(780, 213)
        Me.PnlLicenza.TabIndex = 30
        Me.PnlLicenza.Visible = False
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(6, 78)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(754, 48)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = resources.GetString("Label9.Text")
        '
        'ChkAccetto2
        '
        Me.ChkAccetto2.AutoSize = True
        Me.ChkAccetto2.Location = New System.Drawing.Point(185, 123)
        Me.ChkAccetto2.Name = "ChkAccetto2"
        Me.ChkAccetto2.Size = New System.Drawing.Size(131, 20)
        Me.ChkAccetto2.TabIndex = 3
        Me.ChkAccetto2.Text = "Ho letto e accetto"
        Me.ChkAccetto2.UseVisualStyleBackColor = True
        '
        'LnkLicenza
        '
        Me.LnkLicenza.AutoSize = True
        Me.LnkLicenza.Location = New System.Drawing.Point(520, 10)
        Me.LnkLicenza.Name = "LnkLicenza"
        Me.LnkLicenza.Size = New System.Drawing.Size(257, 16)
        Me.LnkLicenza.TabIndex = 2
        Me.LnkLicenza.TabStop = True
        Me.LnkLicenza.Text = "LICENZA D’USO DEI ""SOFTWARE ZENVOZO"""
        '
        'ChkAccetto1
        '
        Me.ChkAccetto1.AutoSize = True
        Me.ChkAccetto1.Location = New System.Drawing.Point(184, 49)
        Me.ChkAccetto1.Name = "ChkAccetto1"
        Me.ChkAccetto1.Size = New System.Drawing.Size(131, 20)
        Me.ChkAccetto1.TabIndex = 2
        Me.ChkAccetto1.Text = "Ho letto e accetto"
        Me.ChkAccetto1.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(6, 10)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(769, 49)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = resources.GetString("Label7.Text")
        '
        'BtnDisatt
        '
        Me.BtnDisatt.Location = New System.Drawing.Point(177, 53)
        Me.BtnDisatt.Margin = New System.Windows.Forms.Padding(4)
        Me.BtnDisatt.Name = "BtnDisatt"
        Me.BtnDisatt.Size = New System.Drawing.Size(120, 60)
        Me.BtnDisatt.TabIndex = 32
        Me.BtnDisatt.Text = "Disattiva socio individuale su questa macchina"
        Me.BtnDisatt.UseVisualStyleBackColor = True
        '
        'FrmPW
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(790, 535)
        Me.Controls.Add(Me.BtnDisatt)
        Me.Controls.Add(Me.pnlRiga1)
        Me.Controls.Add(Me.btnAltri)
        Me.Controls.Add(Me.btnSoci)
        Me.Controls.Add(Me.btnAvanti)
        Me.Controls.Add(Me.lblTempo)
        Me.Controls.Add(Me.PnlLicenza)
        Me.Controls.Add(Me.btnAnnSocio)
        Me.Controls.Add(Me.pnlAttivSocio)
        Me.Controls.Add(Me.pnlAttivAltri)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FrmPW"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Iris"
        Me.pnlAttivAltri.ResumeLayout(False)
        Me.pnlAttivAltri.PerformLayout()
        Me.pnlAttivSocio.ResumeLayout(False)
        Me.pnlAttivSocio.PerformLayout()
        Me.PnlLicenza.ResumeLayout(False)
        Me.PnlLicenza.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblTempo As Label
    Friend WithEvents btnAvanti As Button
    Friend WithEvents txtSN As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txtPW As TextBox
    Friend WithEvents btnSoci As Button
    Friend WithEvents btnAltri As Button
    Friend WithEvents pnlRiga1 As Panel
    Friend WithEvents pnlAttivAltri As Panel
    Friend WithEvents lnkMailSoftware As LinkLabel
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents lnkMailCom As LinkLabel
    Friend WithEvents Label8 As Label
    Friend WithEvents pnlAttivSocio As Panel
    Friend WithEvents Label12 As Label
    Friend WithEvents txtPass As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents btnAttiv As Button
    Friend WithEvents btnAnnSocio As Button
    Friend WithEvents txtUser As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents PnlRiga2 As Panel
    Friend WithEvents PnlRiga4 As Panel
    Friend WithEvents lnkZenvozo As LinkLabel
    Friend WithEvents PnlLicenza As Panel
    Friend WithEvents Label9 As Label
    Friend WithEvents ChkAccetto2 As CheckBox
    Friend WithEvents LnkLicenza As LinkLabel
    Friend WithEvents Label7 As Label
    Friend WithEvents ChkAccetto1 As CheckBox
    Friend WithEvents PnlRiga3 As Panel
    Friend WithEvents PnlRiga5 As Panel
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents BtnDisatt As Button
End Class
