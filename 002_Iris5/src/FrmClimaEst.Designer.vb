<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmClimaEst
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmClimaEst))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboComune = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtAlt = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblGG = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblTprog = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblTmeR = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.grdCli = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblZona = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.lblTme = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.cboProv = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.lblLatGr = New System.Windows.Forms.Label()
        Me.lblLatPr = New System.Windows.Forms.Label()
        Me.lblLongGr = New System.Windows.Forms.Label()
        Me.lblLongPr = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblTgennaio = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblProv = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cboProv2 = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.grdUlim = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grdUrif = New System.Windows.Forms.DataGridView()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.rbtNorma94 = New System.Windows.Forms.RadioButton()
        Me.rbtNorma16 = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.grpGG = New System.Windows.Forms.GroupBox()
        Me.rbtGGdpr = New System.Windows.Forms.RadioButton()
        Me.rbtGGnorma = New System.Windows.Forms.RadioButton()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.grdCli, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdUlim, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdUrif, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.grpGG.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 137)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(127, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Comuni della provincia  di"
        '
        'cboComune
        '
        Me.cboComune.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboComune.FormattingEnabled = True
        Me.cboComune.Location = New System.Drawing.Point(20, 171)
        Me.cboComune.Name = "cboComune"
        Me.cboComune.Size = New System.Drawing.Size(240, 21)
        Me.cboComune.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(430, 140)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Altitudine s.l.m."
        '
        'txtAlt
        '
        Me.txtAlt.Location = New System.Drawing.Point(513, 141)
        Me.txtAlt.Name = "txtAlt"
        Me.txtAlt.Size = New System.Drawing.Size(50, 20)
        Me.txtAlt.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(569, 140)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(15, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "m"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(442, 323)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Gradi giorno"
        '
        'lblGG
        '
        Me.lblGG.BackColor = System.Drawing.SystemColors.Control
        Me.lblGG.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblGG.Location = New System.Drawing.Point(513, 322)
        Me.lblGG.Name = "lblGG"
        Me.lblGG.Size = New System.Drawing.Size(50, 20)
        Me.lblGG.TabIndex = 6
        Me.lblGG.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(445, 105)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(62, 13)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Longitudine"
        '
        'lblTprog
        '
        Me.lblTprog.BackColor = System.Drawing.SystemColors.Control
        Me.lblTprog.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTprog.Location = New System.Drawing.Point(513, 178)
        Me.lblTprog.Name = "lblTprog"
        Me.lblTprog.Size = New System.Drawing.Size(50, 20)
        Me.lblTprog.TabIndex = 10
        Me.lblTprog.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(440, 173)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(67, 26)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "Temperatura" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "di progetto"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(569, 181)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(18, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "°C"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(569, 253)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(18, 13)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "°C"
        '
        'lblTmeR
        '
        Me.lblTmeR.BackColor = System.Drawing.SystemColors.Control
        Me.lblTmeR.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTmeR.Location = New System.Drawing.Point(513, 250)
        Me.lblTmeR.Name = "lblTmeR"
        Me.lblTmeR.Size = New System.Drawing.Size(50, 20)
        Me.lblTmeR.TabIndex = 19
        Me.lblTmeR.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(383, 244)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(126, 26)
        Me.Label14.TabIndex = 18
        Me.Label14.Text = "Temperatura media della" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "stagione di riscaldamento"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grdCli
        '
        Me.grdCli.AllowUserToAddRows = False
        Me.grdCli.AllowUserToDeleteRows = False
        Me.grdCli.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdCli.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grdCli.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdCli.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column12, Me.Column13})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdCli.DefaultCellStyle = DataGridViewCellStyle2
        Me.grdCli.Location = New System.Drawing.Point(612, 73)
        Me.grdCli.Name = "grdCli"
        Me.grdCli.ReadOnly = True
        Me.grdCli.RowHeadersWidth = 100
        Me.grdCli.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.grdCli.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.grdCli.Size = New System.Drawing.Size(361, 305)
        Me.grdCli.TabIndex = 21
        '
        'Column1
        '
        Me.Column1.HeaderText = "Temperatura [°C]"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column1.Width = 60
        '
        'Column12
        '
        Me.Column12.HeaderText = "Pressione [Pa]"
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = True
        Me.Column12.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column12.Width = 60
        '
        'Column13
        '
        Me.Column13.HeaderText = "Umidità rel. [%]"
        Me.Column13.Name = "Column13"
        Me.Column13.ReadOnly = True
        Me.Column13.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column13.Width = 60
        '
        'lblZona
        '
        Me.lblZona.BackColor = System.Drawing.SystemColors.Control
        Me.lblZona.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblZona.Location = New System.Drawing.Point(513, 358)
        Me.lblZona.Name = "lblZona"
        Me.lblZona.Size = New System.Drawing.Size(50, 20)
        Me.lblZona.TabIndex = 25
        Me.lblZona.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(432, 359)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(76, 13)
        Me.Label17.TabIndex = 24
        Me.Label17.Text = "Zona climatica"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(569, 287)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(18, 13)
        Me.Label20.TabIndex = 37
        Me.Label20.Text = "°C"
        '
        'lblTme
        '
        Me.lblTme.BackColor = System.Drawing.SystemColors.Control
        Me.lblTme.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTme.Location = New System.Drawing.Point(513, 286)
        Me.lblTme.Name = "lblTme"
        Me.lblTme.Size = New System.Drawing.Size(50, 20)
        Me.lblTme.TabIndex = 36
        Me.lblTme.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(430, 280)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(76, 26)
        Me.Label23.TabIndex = 35
        Me.Label23.Text = "Temperatura" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "media annuale"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(453, 70)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(53, 13)
        Me.Label24.TabIndex = 38
        Me.Label24.Text = "Latitudine"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(532, 70)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(11, 13)
        Me.Label22.TabIndex = 43
        Me.Label22.Text = "°"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(562, 70)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(9, 13)
        Me.Label25.TabIndex = 44
        Me.Label25.Text = "'"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(562, 107)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(9, 13)
        Me.Label26.TabIndex = 46
        Me.Label26.Text = "'"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(532, 107)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(11, 13)
        Me.Label27.TabIndex = 45
        Me.Label27.Text = "°"
        '
        'cboProv
        '
        Me.cboProv.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProv.FormattingEnabled = True
        Me.cboProv.Location = New System.Drawing.Point(20, 104)
        Me.cboProv.Name = "cboProv"
        Me.cboProv.Size = New System.Drawing.Size(240, 21)
        Me.cboProv.TabIndex = 0
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(17, 88)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(130, 13)
        Me.Label28.TabIndex = 47
        Me.Label28.Text = "Provincia di appartenenza"
        '
        'lblLatGr
        '
        Me.lblLatGr.BackColor = System.Drawing.SystemColors.Control
        Me.lblLatGr.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLatGr.Location = New System.Drawing.Point(513, 69)
        Me.lblLatGr.Name = "lblLatGr"
        Me.lblLatGr.Size = New System.Drawing.Size(21, 20)
        Me.lblLatGr.TabIndex = 49
        '
        'lblLatPr
        '
        Me.lblLatPr.BackColor = System.Drawing.SystemColors.Control
        Me.lblLatPr.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLatPr.Location = New System.Drawing.Point(542, 69)
        Me.lblLatPr.Name = "lblLatPr"
        Me.lblLatPr.Size = New System.Drawing.Size(21, 20)
        Me.lblLatPr.TabIndex = 50
        '
        'lblLongGr
        '
        Me.lblLongGr.BackColor = System.Drawing.SystemColors.Control
        Me.lblLongGr.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLongGr.Location = New System.Drawing.Point(513, 104)
        Me.lblLongGr.Name = "lblLongGr"
        Me.lblLongGr.Size = New System.Drawing.Size(21, 20)
        Me.lblLongGr.TabIndex = 51
        '
        'lblLongPr
        '
        Me.lblLongPr.BackColor = System.Drawing.SystemColors.Control
        Me.lblLongPr.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLongPr.Location = New System.Drawing.Point(542, 104)
        Me.lblLongPr.Name = "lblLongPr"
        Me.lblLongPr.Size = New System.Drawing.Size(21, 20)
        Me.lblLongPr.TabIndex = 52
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(569, 216)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(18, 13)
        Me.Label8.TabIndex = 60
        Me.Label8.Text = "°C"
        '
        'lblTgennaio
        '
        Me.lblTgennaio.BackColor = System.Drawing.SystemColors.Control
        Me.lblTgennaio.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTgennaio.Location = New System.Drawing.Point(513, 214)
        Me.lblTgennaio.Name = "lblTgennaio"
        Me.lblTgennaio.Size = New System.Drawing.Size(50, 20)
        Me.lblTgennaio.TabIndex = 59
        Me.lblTgennaio.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(410, 208)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(99, 26)
        Me.Label12.TabIndex = 58
        Me.Label12.Text = "Temperatura media" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "del mese più freddo"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblProv
        '
        Me.lblProv.AutoSize = True
        Me.lblProv.Location = New System.Drawing.Point(17, 155)
        Me.lblProv.Name = "lblProv"
        Me.lblProv.Size = New System.Drawing.Size(0, 13)
        Me.lblProv.TabIndex = 61
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(90, 45)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(226, 25)
        Me.Label9.TabIndex = 70
        Me.Label9.Text = "Dati climatici esterni"
        '
        'cboProv2
        '
        Me.cboProv2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProv2.FormattingEnabled = True
        Me.cboProv2.Location = New System.Drawing.Point(20, 223)
        Me.cboProv2.Name = "cboProv2"
        Me.cboProv2.Size = New System.Drawing.Size(240, 21)
        Me.cboProv2.TabIndex = 71
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(17, 207)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(252, 13)
        Me.Label10.TabIndex = 72
        Me.Label10.Text = "Provincia di riferimento per il calcolo dei dati climatici"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(17, 409)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(338, 13)
        Me.Label13.TabIndex = 76
        Me.Label13.Text = "Trasmittanze termiche limite per edifici esistenti secondo DM 26/06/15"
        '
        'grdUlim
        '
        Me.grdUlim.AllowUserToAddRows = False
        Me.grdUlim.AllowUserToDeleteRows = False
        Me.grdUlim.BackgroundColor = System.Drawing.Color.LightGray
        Me.grdUlim.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdUlim.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.grdUlim.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdUlim.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdUlim.DefaultCellStyle = DataGridViewCellStyle5
        Me.grdUlim.Location = New System.Drawing.Point(20, 425)
        Me.grdUlim.Name = "grdUlim"
        Me.grdUlim.ReadOnly = True
        Me.grdUlim.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.grdUlim.Size = New System.Drawing.Size(335, 153)
        Me.grdUlim.TabIndex = 75
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Dal 1°ottobre 2015 "
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Dal 1°gennaio 2021"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        '
        'grdUrif
        '
        Me.grdUrif.AllowUserToAddRows = False
        Me.grdUrif.AllowUserToDeleteRows = False
        Me.grdUrif.BackgroundColor = System.Drawing.Color.LightGray
        Me.grdUrif.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdUrif.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.grdUrif.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdUrif.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column9, Me.Column10})
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdUrif.DefaultCellStyle = DataGridViewCellStyle7
        Me.grdUrif.Location = New System.Drawing.Point(20, 273)
        Me.grdUrif.Name = "grdUrif"
        Me.grdUrif.ReadOnly = True
        Me.grdUrif.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.grdUrif.Size = New System.Drawing.Size(335, 134)
        Me.grdUrif.TabIndex = 74
        '
        'Column9
        '
        Me.Column9.HeaderText = "Dal 1°ottobre 2015 "
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        Me.Column9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column10
        '
        Me.Column10.HeaderText = "Dal 1°gennaio 2019/2021"
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        Me.Column10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(17, 257)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(285, 13)
        Me.Label16.TabIndex = 73
        Me.Label16.Text = "Trasmittanze termiche di riferimento secondo DM 26/06/15"
        '
        'rbtNorma94
        '
        Me.rbtNorma94.AutoSize = True
        Me.rbtNorma94.Location = New System.Drawing.Point(16, 43)
        Me.rbtNorma94.Name = "rbtNorma94"
        Me.rbtNorma94.Size = New System.Drawing.Size(104, 17)
        Me.rbtNorma94.TabIndex = 78
        Me.rbtNorma94.TabStop = True
        Me.rbtNorma94.Tag = "0"
        Me.rbtNorma94.Text = "UNI 10349:1994"
        Me.rbtNorma94.UseVisualStyleBackColor = True
        '
        'rbtNorma16
        '
        Me.rbtNorma16.AutoSize = True
        Me.rbtNorma16.Location = New System.Drawing.Point(16, 20)
        Me.rbtNorma16.Name = "rbtNorma16"
        Me.rbtNorma16.Size = New System.Drawing.Size(104, 17)
        Me.rbtNorma16.TabIndex = 77
        Me.rbtNorma16.TabStop = True
        Me.rbtNorma16.Tag = "1"
        Me.rbtNorma16.Text = "UNI 10349:2016"
        Me.rbtNorma16.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbtNorma16)
        Me.GroupBox1.Controls.Add(Me.rbtNorma94)
        Me.GroupBox1.Location = New System.Drawing.Point(456, 410)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(136, 70)
        Me.GroupBox1.TabIndex = 80
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Fonte dei dati climatici"
        '
        'grpGG
        '
        Me.grpGG.Controls.Add(Me.rbtGGdpr)
        Me.grpGG.Controls.Add(Me.rbtGGnorma)
        Me.grpGG.Location = New System.Drawing.Point(456, 489)
        Me.grpGG.Name = "grpGG"
        Me.grpGG.Size = New System.Drawing.Size(137, 70)
        Me.grpGG.TabIndex = 79
        Me.grpGG.TabStop = False
        Me.grpGG.Text = "Fonte dei gradi giorno"
        '
        'rbtGGdpr
        '
        Me.rbtGGdpr.AutoSize = True
        Me.rbtGGdpr.Location = New System.Drawing.Point(16, 20)
        Me.rbtGGdpr.Name = "rbtGGdpr"
        Me.rbtGGdpr.Size = New System.Drawing.Size(86, 17)
        Me.rbtGGdpr.TabIndex = 65
        Me.rbtGGdpr.TabStop = True
        Me.rbtGGdpr.Tag = "0"
        Me.rbtGGdpr.Text = "DPR 412/93"
        Me.rbtGGdpr.UseVisualStyleBackColor = True
        '
        'rbtGGnorma
        '
        Me.rbtGGnorma.AutoSize = True
        Me.rbtGGnorma.Location = New System.Drawing.Point(16, 42)
        Me.rbtGGnorma.Name = "rbtGGnorma"
        Me.rbtGGnorma.Size = New System.Drawing.Size(104, 17)
        Me.rbtGGnorma.TabIndex = 64
        Me.rbtGGnorma.TabStop = True
        Me.rbtGGnorma.Tag = "1"
        Me.rbtGGnorma.Text = "UNI 10349:2016"
        Me.rbtGGnorma.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.World
        Me.PictureBox1.Location = New System.Drawing.Point(20, 20)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(50, 50)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 83
        Me.PictureBox1.TabStop = False
        '
        'FrmClimaEst
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1280, 878)
        Me.ControlBox = False
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpGG)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.grdUlim)
        Me.Controls.Add(Me.grdUrif)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.cboProv2)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.lblProv)
        Me.Controls.Add(Me.grdCli)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cboProv)
        Me.Controls.Add(Me.lblTgennaio)
        Me.Controls.Add(Me.cboComune)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.lblLongPr)
        Me.Controls.Add(Me.lblLongGr)
        Me.Controls.Add(Me.lblLatPr)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblLatGr)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtAlt)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.lblGG)
        Me.Controls.Add(Me.lblTme)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblTprog)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblZona)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.lblTmeR)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label9)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmClimaEst"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dati climatici esterni"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.grdCli, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdUlim, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdUrif, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grpGG.ResumeLayout(False)
        Me.grpGG.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents cboComune As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents txtAlt As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents lblGG As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents lblTprog As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents lblTmeR As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents grdCli As DataGridView
    Friend WithEvents lblZona As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents lblTme As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents cboProv As ComboBox
    Friend WithEvents Label28 As Label
    Friend WithEvents lblLatGr As Label
    Friend WithEvents lblLatPr As Label
    Friend WithEvents lblLongGr As Label
    Friend WithEvents lblLongPr As Label
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column12 As DataGridViewTextBoxColumn
    Friend WithEvents Column13 As DataGridViewTextBoxColumn
    Friend WithEvents Label8 As Label
    Friend WithEvents lblTgennaio As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents lblProv As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents cboProv2 As ComboBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents grdUlim As DataGridView
    Friend WithEvents grdUrif As DataGridView
    Friend WithEvents Column9 As DataGridViewTextBoxColumn
    Friend WithEvents Column10 As DataGridViewTextBoxColumn
    Friend WithEvents Label16 As Label
    Friend WithEvents rbtNorma94 As RadioButton
    Friend WithEvents rbtNorma16 As RadioButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents grpGG As GroupBox
    Friend WithEvents rbtGGdpr As RadioButton
    Friend WithEvents rbtGGnorma As RadioButton
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents PictureBox1 As PictureBox
End Class
