Partial Class FrmDefPonte
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.Label3 = New System.Windows.Forms.Label
        Me.CboCat = New System.Windows.Forms.ComboBox
        Me.GrdMat = New System.Windows.Forms.DataGridView
        Me.GrpDati = New System.Windows.Forms.GroupBox
        Me.RbtDatoLett = New System.Windows.Forms.RadioButton
        Me.RbtDato6946 = New System.Windows.Forms.RadioButton
        Me.RbtDato11552 = New System.Windows.Forms.RadioButton
        Me.CboAziende = New System.Windows.Forms.ComboBox
        Me.RbtDatoAziende = New System.Windows.Forms.RadioButton
        Me.RbtDato10351n = New System.Windows.Forms.RadioButton
        Me.RbtDatoUte = New System.Windows.Forms.RadioButton
        Me.RbtDato10355 = New System.Windows.Forms.RadioButton
        Me.RbtDato10456 = New System.Windows.Forms.RadioButton
        Me.RbtDato10351 = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.BtnInfoMat = New System.Windows.Forms.Button
        Me.TxtDescrMat = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.CboCatMat = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.TxtMu = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.TxtLambda = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.GrdSpessOrizz = New System.Windows.Forms.DataGridView
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.GrdSpessVert = New System.Windows.Forms.DataGridView
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CtmMat = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MnuCopia = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuIns = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuDiv = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuElim = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuCol = New System.Windows.Forms.ToolStripMenuItem
        Me.PicGraf = New System.Windows.Forms.PictureBox
        Me.BtnCalc = New System.Windows.Forms.Button
        Me.Label16 = New System.Windows.Forms.Label
        Me.TxtDescrPonte = New System.Windows.Forms.TextBox
        Me.GrdU = New System.Windows.Forms.DataGridView
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.PnlGraf = New System.Windows.Forms.Panel
        Me.BtnZoomPiu = New System.Windows.Forms.Button
        Me.BtnZoomMeno = New System.Windows.Forms.Button
        Me.TabPonte = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GrdStrutt = New System.Windows.Forms.DataGridView
        Me.Column13 = New System.Windows.Forms.DataGridViewButtonColumn
        Me.Column14 = New System.Windows.Forms.DataGridViewButtonColumn
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.BtnSucc = New System.Windows.Forms.Button
        Me.BtnPrec = New System.Windows.Forms.Button
        Me.LblNrElem = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.TabAmb = New System.Windows.Forms.TabControl
        Me.TpgAmb1 = New System.Windows.Forms.TabPage
        Me.PnlBtr0 = New System.Windows.Forms.Panel
        Me.BtnBtr0 = New System.Windows.Forms.Button
        Me.Label12 = New System.Windows.Forms.Label
        Me.TxtBtr0 = New System.Windows.Forms.TextBox
        Me.CboBtr0 = New System.Windows.Forms.ComboBox
        Me.Label40 = New System.Windows.Forms.Label
        Me.TxtUr0 = New System.Windows.Forms.TextBox
        Me.TxtT0 = New System.Windows.Forms.TextBox
        Me.Label41 = New System.Windows.Forms.Label
        Me.Label46 = New System.Windows.Forms.Label
        Me.Label42 = New System.Windows.Forms.Label
        Me.CboBint0 = New System.Windows.Forms.ComboBox
        Me.TpgAmb2 = New System.Windows.Forms.TabPage
        Me.PnlBtr1 = New System.Windows.Forms.Panel
        Me.BtnBtr1 = New System.Windows.Forms.Button
        Me.CboBtr1 = New System.Windows.Forms.ComboBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.TxtBtr1 = New System.Windows.Forms.TextBox
        Me.Label47 = New System.Windows.Forms.Label
        Me.TxtUr1 = New System.Windows.Forms.TextBox
        Me.TxtT1 = New System.Windows.Forms.TextBox
        Me.Label48 = New System.Windows.Forms.Label
        Me.Label50 = New System.Windows.Forms.Label
        Me.Label49 = New System.Windows.Forms.Label
        Me.CboBint1 = New System.Windows.Forms.ComboBox
        Me.TpgAmb3 = New System.Windows.Forms.TabPage
        Me.PnlBtr2 = New System.Windows.Forms.Panel
        Me.BtnBtr2 = New System.Windows.Forms.Button
        Me.CboBtr2 = New System.Windows.Forms.ComboBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.TxtBtr2 = New System.Windows.Forms.TextBox
        Me.Label51 = New System.Windows.Forms.Label
        Me.TxtUr2 = New System.Windows.Forms.TextBox
        Me.TxtT2 = New System.Windows.Forms.TextBox
        Me.Label56 = New System.Windows.Forms.Label
        Me.Label58 = New System.Windows.Forms.Label
        Me.Label57 = New System.Windows.Forms.Label
        Me.CboBint2 = New System.Windows.Forms.ComboBox
        Me.TpgAmb4 = New System.Windows.Forms.TabPage
        Me.PnlBtr3 = New System.Windows.Forms.Panel
        Me.BtnBtr3 = New System.Windows.Forms.Button
        Me.CboBtr3 = New System.Windows.Forms.ComboBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.TxtBtr3 = New System.Windows.Forms.TextBox
        Me.Label59 = New System.Windows.Forms.Label
        Me.TxtUr3 = New System.Windows.Forms.TextBox
        Me.TxtT3 = New System.Windows.Forms.TextBox
        Me.Label60 = New System.Windows.Forms.Label
        Me.Label62 = New System.Windows.Forms.Label
        Me.Label61 = New System.Windows.Forms.Label
        Me.CboBint3 = New System.Windows.Forms.ComboBox
        Me.ChkBcondDef = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.BtnInfo = New System.Windows.Forms.Button
        Me.TxtRsiOb = New System.Windows.Forms.TextBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.TxtRsiOa = New System.Windows.Forms.TextBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.TxtRsiV = New System.Windows.Forms.TextBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.TxtRse = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.GrpEst = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.TxtURest = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TxtTest = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.CboMese = New System.Windows.Forms.ComboBox
        Me.TbpTerra = New System.Windows.Forms.TabPage
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.LblUbw = New System.Windows.Forms.Label
        Me.LblUbf = New System.Windows.Forms.Label
        Me.Label52 = New System.Windows.Forms.Label
        Me.Label53 = New System.Windows.Forms.Label
        Me.Label54 = New System.Windows.Forms.Label
        Me.Label55 = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.LblMuG = New System.Windows.Forms.Label
        Me.LblLambdaG = New System.Windows.Forms.Label
        Me.Label43 = New System.Windows.Forms.Label
        Me.Label44 = New System.Windows.Forms.Label
        Me.Label45 = New System.Windows.Forms.Label
        Me.CboTerreno = New System.Windows.Forms.ComboBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lblD = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.txtPerimetro = New System.Windows.Forms.TextBox
        Me.txtArea = New System.Windows.Forms.TextBox
        Me.btnC = New System.Windows.Forms.Button
        Me.LblB = New System.Windows.Forms.Label
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.Label36 = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.Label37 = New System.Windows.Forms.Label
        Me.Label38 = New System.Windows.Forms.Label
        Me.TipMat = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label21 = New System.Windows.Forms.Label
        Me.GrdRT = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LblIsokorb = New System.Windows.Forms.Label
        Me.BtnUndo = New System.Windows.Forms.Button
        Me.BtnRedo = New System.Windows.Forms.Button
        Me.PanelV = New System.Windows.Forms.Panel
        Me.PanelO = New System.Windows.Forms.Panel
        Me.BtnSalva = New System.Windows.Forms.Button
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.GrdMat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpDati.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.GrdSpessOrizz, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrdSpessVert, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CtmMat.SuspendLayout()
        CType(Me.PicGraf, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrdU, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlGraf.SuspendLayout()
        Me.TabPonte.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.GrdStrutt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabAmb.SuspendLayout()
        Me.TpgAmb1.SuspendLayout()
        Me.PnlBtr0.SuspendLayout()
        Me.TpgAmb2.SuspendLayout()
        Me.PnlBtr1.SuspendLayout()
        Me.TpgAmb3.SuspendLayout()
        Me.PnlBtr2.SuspendLayout()
        Me.TpgAmb4.SuspendLayout()
        Me.PnlBtr3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GrpEst.SuspendLayout()
        Me.TbpTerra.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.GrdRT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Tipo di materiale"
        '
        'CboCat
        '
        Me.CboCat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboCat.FormattingEnabled = True
        Me.CboCat.Items.AddRange(New Object() {"CLS - Calcestruzzi", "GOM - Gomme", "IMP - Impermeabilizzanti", "INI - Intercapedini d'aria", "INT - Intonaci", "ISO - Isolanti", "LEG - Legni", "MET - Metalli", "MUR - Murature", "NUL - Materiale assente", "PAV - Pavimentazioni", "PLA - Plastiche", "ROC - Rocce", "SIG - Sigillanti", "SOL - Solai", "VAR - Materiali vari"})
        Me.CboCat.Location = New System.Drawing.Point(6, 28)
        Me.CboCat.Name = "CboCat"
        Me.CboCat.Size = New System.Drawing.Size(276, 21)
        Me.CboCat.TabIndex = 4
        '
        'GrdMat
        '
        Me.GrdMat.AllowUserToAddRows = False
        Me.GrdMat.AllowUserToDeleteRows = False
        Me.GrdMat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrdMat.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.GrdMat.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GrdMat.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.GrdMat.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdMat.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column15, Me.Column1, Me.Column16, Me.Column2, Me.Column3, Me.Column7, Me.Column8, Me.Column4, Me.Column5, Me.Column17})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GrdMat.DefaultCellStyle = DataGridViewCellStyle2
        Me.GrdMat.EnableHeadersVisualStyles = False
        Me.GrdMat.Location = New System.Drawing.Point(290, 12)
        Me.GrdMat.Name = "GrdMat"
        Me.GrdMat.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GrdMat.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.GrdMat.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        Me.GrdMat.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.GrdMat.Size = New System.Drawing.Size(932, 213)
        Me.GrdMat.TabIndex = 8
        '
        'GrpDati
        '
        Me.GrpDati.Controls.Add(Me.RbtDatoLett)
        Me.GrpDati.Controls.Add(Me.RbtDato6946)
        Me.GrpDati.Controls.Add(Me.RbtDato11552)
        Me.GrpDati.Controls.Add(Me.CboAziende)
        Me.GrpDati.Controls.Add(Me.RbtDatoAziende)
        Me.GrpDati.Controls.Add(Me.RbtDato10351n)
        Me.GrpDati.Controls.Add(Me.RbtDatoUte)
        Me.GrpDati.Controls.Add(Me.RbtDato10355)
        Me.GrpDati.Controls.Add(Me.RbtDato10456)
        Me.GrpDati.Controls.Add(Me.RbtDato10351)
        Me.GrpDati.Location = New System.Drawing.Point(6, 62)
        Me.GrpDati.Name = "GrpDati"
        Me.GrpDati.Size = New System.Drawing.Size(276, 142)
        Me.GrpDati.TabIndex = 36
        Me.GrpDati.TabStop = False
        Me.GrpDati.Text = "Provenienza dei dati"
        '
        'RbtDatoLett
        '
        Me.RbtDatoLett.AutoSize = True
        Me.RbtDatoLett.Enabled = False
        Me.RbtDatoLett.Location = New System.Drawing.Point(141, 89)
        Me.RbtDatoLett.Name = "RbtDatoLett"
        Me.RbtDatoLett.Size = New System.Drawing.Size(87, 17)
        Me.RbtDatoLett.TabIndex = 14
        Me.RbtDatoLett.TabStop = True
        Me.RbtDatoLett.Tag = "letteratura"
        Me.RbtDatoLett.Text = "da letteratura"
        Me.RbtDatoLett.UseVisualStyleBackColor = True
        '
        'RbtDato6946
        '
        Me.RbtDato6946.AutoSize = True
        Me.RbtDato6946.Enabled = False
        Me.RbtDato6946.Location = New System.Drawing.Point(141, 67)
        Me.RbtDato6946.Name = "RbtDato6946"
        Me.RbtDato6946.Size = New System.Drawing.Size(110, 17)
        Me.RbtDato6946.TabIndex = 13
        Me.RbtDato6946.TabStop = True
        Me.RbtDato6946.Tag = "6946"
        Me.RbtDato6946.Text = "UNI EN ISO 6946"
        Me.RbtDato6946.UseVisualStyleBackColor = True
        '
        'RbtDato11552
        '
        Me.RbtDato11552.AutoSize = True
        Me.RbtDato11552.Enabled = False
        Me.RbtDato11552.Location = New System.Drawing.Point(5, 67)
        Me.RbtDato11552.Name = "RbtDato11552"
        Me.RbtDato11552.Size = New System.Drawing.Size(95, 17)
        Me.RbtDato11552.TabIndex = 12
        Me.RbtDato11552.TabStop = True
        Me.RbtDato11552.Tag = "11552"
        Me.RbtDato11552.Text = "UNI TR 11552"
        Me.RbtDato11552.UseVisualStyleBackColor = True
        '
        'CboAziende
        '
        Me.CboAziende.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAziende.FormattingEnabled = True
        Me.CboAziende.Location = New System.Drawing.Point(138, 108)
        Me.CboAziende.Name = "CboAziende"
        Me.CboAziende.Size = New System.Drawing.Size(132, 21)
        Me.CboAziende.TabIndex = 10
        Me.CboAziende.Tag = "0"
        Me.CboAziende.Visible = False
        '
        'RbtDatoAziende
        '
        Me.RbtDatoAziende.AutoSize = True
        Me.RbtDatoAziende.Enabled = False
        Me.RbtDatoAziende.Location = New System.Drawing.Point(5, 112)
        Me.RbtDatoAziende.Name = "RbtDatoAziende"
        Me.RbtDatoAziende.Size = New System.Drawing.Size(132, 17)
        Me.RbtDatoAziende.TabIndex = 7
        Me.RbtDatoAziende.TabStop = True
        Me.RbtDatoAziende.Tag = "azienda"
        Me.RbtDatoAziende.Text = "Materiali aziende ZENVOZO"
        Me.RbtDatoAziende.UseVisualStyleBackColor = True
        '
        'RbtDato10351n
        '
        Me.RbtDato10351n.AutoSize = True
        Me.RbtDato10351n.Enabled = False
        Me.RbtDato10351n.Location = New System.Drawing.Point(141, 22)
        Me.RbtDato10351n.Name = "RbtDato10351n"
        Me.RbtDato10351n.Size = New System.Drawing.Size(131, 17)
        Me.RbtDato10351n.TabIndex = 6
        Me.RbtDato10351n.TabStop = True
        Me.RbtDato10351n.Tag = "10351pA"
        Me.RbtDato10351n.Text = "UNI 10351 - prosp.A.1"
        Me.RbtDato10351n.UseVisualStyleBackColor = True
        '
        'RbtDatoUte
        '
        Me.RbtDatoUte.AutoSize = True
        Me.RbtDatoUte.Enabled = False
        Me.RbtDatoUte.Location = New System.Drawing.Point(5, 89)
        Me.RbtDatoUte.Name = "RbtDatoUte"
        Me.RbtDatoUte.Size = New System.Drawing.Size(97, 17)
        Me.RbtDatoUte.TabIndex = 5
        Me.RbtDatoUte.TabStop = True
        Me.RbtDatoUte.Tag = "ute"
        Me.RbtDatoUte.Text = "Materiali utente"
        Me.RbtDatoUte.UseVisualStyleBackColor = True
        '
        'RbtDato10355
        '
        Me.RbtDato10355.AutoSize = True
        Me.RbtDato10355.Enabled = False
        Me.RbtDato10355.Location = New System.Drawing.Point(5, 45)
        Me.RbtDato10355.Name = "RbtDato10355"
        Me.RbtDato10355.Size = New System.Drawing.Size(77, 17)
        Me.RbtDato10355.TabIndex = 2
        Me.RbtDato10355.TabStop = True
        Me.RbtDato10355.Tag = "10355"
        Me.RbtDato10355.Text = "UNI 10355"
        Me.RbtDato10355.UseVisualStyleBackColor = True
        '
        'RbtDato10456
        '
        Me.RbtDato10456.AutoSize = True
        Me.RbtDato10456.Enabled = False
        Me.RbtDato10456.Location = New System.Drawing.Point(141, 44)
        Me.RbtDato10456.Name = "RbtDato10456"
        Me.RbtDato10456.Size = New System.Drawing.Size(116, 17)
        Me.RbtDato10456.TabIndex = 1
        Me.RbtDato10456.TabStop = True
        Me.RbtDato10456.Tag = "10456"
        Me.RbtDato10456.Text = "UNI EN ISO 10456"
        Me.RbtDato10456.UseVisualStyleBackColor = True
        '
        'RbtDato10351
        '
        Me.RbtDato10351.AutoSize = True
        Me.RbtDato10351.Enabled = False
        Me.RbtDato10351.Location = New System.Drawing.Point(5, 22)
        Me.RbtDato10351.Name = "RbtDato10351"
        Me.RbtDato10351.Size = New System.Drawing.Size(121, 17)
        Me.RbtDato10351.TabIndex = 0
        Me.RbtDato10351.TabStop = True
        Me.RbtDato10351.Tag = "10351p2"
        Me.RbtDato10351.Text = "UNI 10351 - prosp.2"
        Me.RbtDato10351.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.BtnInfoMat)
        Me.GroupBox1.Controls.Add(Me.TxtDescrMat)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.CboCatMat)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.TxtMu)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.TxtLambda)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(982, 271)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(261, 203)
        Me.GroupBox1.TabIndex = 37
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Materiale in uso"
        Me.TipMat.SetToolTip(Me.GroupBox1, "Dati editabili del materiale selezionato/creato. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Per inserire il materiale nel nodo s" & _
                "elezionare il comando " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "«inserisci materiale» dal tasto destro del mouse")
        '
        'BtnInfoMat
        '
        Me.BtnInfoMat.AutoSize = True
        Me.BtnInfoMat.BackColor = System.Drawing.Color.White
        Me.BtnInfoMat.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.BtnInfoMat.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BtnInfoMat.FlatAppearance.BorderSize = 0
        Me.BtnInfoMat.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.BtnInfoMat.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnInfoMat.Image = My.Resources.Resources.info
        Me.BtnInfoMat.Location = New System.Drawing.Point(193, -1)
        Me.BtnInfoMat.Name = "BtnInfoMat"
        Me.BtnInfoMat.Size = New System.Drawing.Size(38, 38)
        Me.BtnInfoMat.TabIndex = 48
        Me.BtnInfoMat.UseVisualStyleBackColor = True
        '
        'TxtDescrMat
        '
        Me.TxtDescrMat.Location = New System.Drawing.Point(11, 90)
        Me.TxtDescrMat.Multiline = True
        Me.TxtDescrMat.Name = "TxtDescrMat"
        Me.TxtDescrMat.Size = New System.Drawing.Size(220, 33)
        Me.TxtDescrMat.TabIndex = 25
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 74)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 13)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Descrizione"
        '
        'CboCatMat
        '
        Me.CboCatMat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboCatMat.FormattingEnabled = True
        Me.CboCatMat.Items.AddRange(New Object() {"CLS - Calcestruzzi", "GOM - Gomme", "IMP - Impermeabilizzanti", "INT - Intonaci", "ISO - Isolanti", "LEG - Legni", "MET - Metalli", "MUR - Murature", "PAV - Pavimentazioni", "PLA - Plastiche", "ROC - Rocce", "SIG - Sigillanti", "SOL - Solai", "VAR - Materiali vari", "INI - Intercapedini d'aria", "NUL - Materiale assente"})
        Me.CboCatMat.Location = New System.Drawing.Point(8, 40)
        Me.CboCatMat.Name = "CboCatMat"
        Me.CboCatMat.Size = New System.Drawing.Size(223, 21)
        Me.CboCatMat.TabIndex = 23
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 13)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Tipo di materiale"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(21, 160)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(102, 26)
        Me.Label13.TabIndex = 20
        Me.Label13.Text = "Fattore di resistenza al vapore"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TxtMu
        '
        Me.TxtMu.Location = New System.Drawing.Point(129, 166)
        Me.TxtMu.Name = "TxtMu"
        Me.TxtMu.Size = New System.Drawing.Size(50, 20)
        Me.TxtMu.TabIndex = 21
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(186, 137)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(38, 13)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "W/mK"
        '
        'TxtLambda
        '
        Me.TxtLambda.Location = New System.Drawing.Point(129, 134)
        Me.TxtLambda.Name = "TxtLambda"
        Me.TxtLambda.Size = New System.Drawing.Size(50, 20)
        Me.TxtLambda.TabIndex = 18
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(60, 137)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(63, 13)
        Me.Label11.TabIndex = 17
        Me.Label11.Text = "Conduttività"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GrdSpessOrizz
        '
        Me.GrdSpessOrizz.AllowUserToAddRows = False
        Me.GrdSpessOrizz.AllowUserToDeleteRows = False
        Me.GrdSpessOrizz.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrdSpessOrizz.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllHeaders
        Me.GrdSpessOrizz.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GrdSpessOrizz.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdSpessOrizz.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column6, Me.Column9})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GrdSpessOrizz.DefaultCellStyle = DataGridViewCellStyle5
        Me.GrdSpessOrizz.Location = New System.Drawing.Point(12, 13)
        Me.GrdSpessOrizz.Name = "GrdSpessOrizz"
        Me.GrdSpessOrizz.RowHeadersWidth = 80
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GrdSpessOrizz.RowsDefaultCellStyle = DataGridViewCellStyle6
        Me.GrdSpessOrizz.Size = New System.Drawing.Size(878, 91)
        Me.GrdSpessOrizz.TabIndex = 41
        '
        'Column6
        '
        Me.Column6.HeaderText = "1"
        Me.Column6.Name = "Column6"
        Me.Column6.Width = 60
        '
        'Column9
        '
        Me.Column9.HeaderText = "2"
        Me.Column9.Name = "Column9"
        Me.Column9.Width = 60
        '
        'GrdSpessVert
        '
        Me.GrdSpessVert.AllowUserToAddRows = False
        Me.GrdSpessVert.AllowUserToDeleteRows = False
        Me.GrdSpessVert.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrdSpessVert.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GrdSpessVert.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdSpessVert.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column10})
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GrdSpessVert.DefaultCellStyle = DataGridViewCellStyle7
        Me.GrdSpessVert.Location = New System.Drawing.Point(896, 13)
        Me.GrdSpessVert.Name = "GrdSpessVert"
        Me.GrdSpessVert.RowHeadersWidth = 60
        Me.GrdSpessVert.Size = New System.Drawing.Size(140, 220)
        Me.GrdSpessVert.TabIndex = 42
        '
        'Column10
        '
        Me.Column10.HeaderText = "Spessore [m]"
        Me.Column10.Name = "Column10"
        Me.Column10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column10.Width = 60
        '
        'CtmMat
        '
        Me.CtmMat.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuCopia, Me.MnuIns, Me.MnuDiv, Me.MnuElim, Me.MnuCol})
        Me.CtmMat.Name = "ContextMenuStrip1"
        Me.CtmMat.Size = New System.Drawing.Size(169, 114)
        '
        'MnuCopia
        '
        Me.MnuCopia.Name = "MnuCopia"
        Me.MnuCopia.Size = New System.Drawing.Size(168, 22)
        Me.MnuCopia.Text = "Copia materiale"
        '
        'MnuIns
        '
        Me.MnuIns.Name = "MnuIns"
        Me.MnuIns.Size = New System.Drawing.Size(168, 22)
        Me.MnuIns.Text = "Inserisci materiale"
        '
        'MnuDiv
        '
        Me.MnuDiv.Name = "MnuDiv"
        Me.MnuDiv.Size = New System.Drawing.Size(168, 22)
        Me.MnuDiv.Text = "Dividi strato"
        '
        'MnuElim
        '
        Me.MnuElim.Name = "MnuElim"
        Me.MnuElim.Size = New System.Drawing.Size(168, 22)
        Me.MnuElim.Text = "Elimina strato"
        '
        'MnuCol
        '
        Me.MnuCol.Name = "MnuCol"
        Me.MnuCol.Size = New System.Drawing.Size(168, 22)
        Me.MnuCol.Text = "Seleziona colore"
        '
        'PicGraf
        '
        Me.PicGraf.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PicGraf.Location = New System.Drawing.Point(0, 0)
        Me.PicGraf.Name = "PicGraf"
        Me.PicGraf.Size = New System.Drawing.Size(606, 295)
        Me.PicGraf.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicGraf.TabIndex = 43
        Me.PicGraf.TabStop = False
        '
        'BtnCalc
        '
        Me.BtnCalc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCalc.Location = New System.Drawing.Point(982, 11)
        Me.BtnCalc.Name = "BtnCalc"
        Me.BtnCalc.Size = New System.Drawing.Size(80, 40)
        Me.BtnCalc.TabIndex = 47
        Me.BtnCalc.Text = "Calcola il ponte termico"
        Me.BtnCalc.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(7, 17)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(119, 13)
        Me.Label16.TabIndex = 49
        Me.Label16.Text = "Nome del ponte termico"
        '
        'TxtDescrPonte
        '
        Me.TxtDescrPonte.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtDescrPonte.Location = New System.Drawing.Point(129, 14)
        Me.TxtDescrPonte.Name = "TxtDescrPonte"
        Me.TxtDescrPonte.Size = New System.Drawing.Size(784, 20)
        Me.TxtDescrPonte.TabIndex = 50
        '
        'GrdU
        '
        Me.GrdU.AllowUserToAddRows = False
        Me.GrdU.AllowUserToDeleteRows = False
        Me.GrdU.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrdU.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllHeaders
        Me.GrdU.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GrdU.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdU.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column11, Me.Column12})
        Me.GrdU.Location = New System.Drawing.Point(981, 57)
        Me.GrdU.Name = "GrdU"
        Me.GrdU.ReadOnly = True
        Me.GrdU.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.GrdU.Size = New System.Drawing.Size(258, 100)
        Me.GrdU.TabIndex = 52
        '
        'Column11
        '
        Me.Column11.HeaderText = "Spessore [m]"
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        Me.Column11.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column11.Width = 70
        '
        'Column12
        '
        Me.Column12.HeaderText = "Trasmittanza [W/m²K]"
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = True
        Me.Column12.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column12.Width = 70
        '
        'PnlGraf
        '
        Me.PnlGraf.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlGraf.AutoScroll = True
        Me.PnlGraf.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PnlGraf.Controls.Add(Me.PicGraf)
        Me.PnlGraf.Location = New System.Drawing.Point(8, 46)
        Me.PnlGraf.Name = "PnlGraf"
        Me.PnlGraf.Size = New System.Drawing.Size(967, 428)
        Me.PnlGraf.TabIndex = 53
        '
        'BtnZoomPiu
        '
        Me.BtnZoomPiu.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnZoomPiu.BackColor = System.Drawing.Color.White
        Me.BtnZoomPiu.Image = My.Resources.Resources.Zoom_Piu
        Me.BtnZoomPiu.Location = New System.Drawing.Point(919, 11)
        Me.BtnZoomPiu.Name = "BtnZoomPiu"
        Me.BtnZoomPiu.Size = New System.Drawing.Size(25, 25)
        Me.BtnZoomPiu.TabIndex = 55
        Me.BtnZoomPiu.UseVisualStyleBackColor = False
        '
        'BtnZoomMeno
        '
        Me.BtnZoomMeno.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnZoomMeno.BackColor = System.Drawing.Color.White
        Me.BtnZoomMeno.Enabled = False
        Me.BtnZoomMeno.Image = My.Resources.Resources.Zoom_Meno
        Me.BtnZoomMeno.Location = New System.Drawing.Point(950, 11)
        Me.BtnZoomMeno.Name = "BtnZoomMeno"
        Me.BtnZoomMeno.Size = New System.Drawing.Size(25, 25)
        Me.BtnZoomMeno.TabIndex = 54
        Me.BtnZoomMeno.UseVisualStyleBackColor = False
        '
        'TabPonte
        '
        Me.TabPonte.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabPonte.Controls.Add(Me.TabPage1)
        Me.TabPonte.Controls.Add(Me.TabPage2)
        Me.TabPonte.Controls.Add(Me.TabPage3)
        Me.TabPonte.Controls.Add(Me.TabPage4)
        Me.TabPonte.Controls.Add(Me.TbpTerra)
        Me.TabPonte.Location = New System.Drawing.Point(10, 501)
        Me.TabPonte.Name = "TabPonte"
        Me.TabPonte.SelectedIndex = 0
        Me.TabPonte.Size = New System.Drawing.Size(1236, 263)
        Me.TabPonte.TabIndex = 54
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GrdStrutt)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1228, 237)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Inserisci strutture"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GrdStrutt
        '
        Me.GrdStrutt.AllowUserToAddRows = False
        Me.GrdStrutt.AllowUserToDeleteRows = False
        Me.GrdStrutt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GrdStrutt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdStrutt.ColumnHeadersVisible = False
        Me.GrdStrutt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column13, Me.Column14})
        Me.GrdStrutt.Location = New System.Drawing.Point(15, 16)
        Me.GrdStrutt.Name = "GrdStrutt"
        Me.GrdStrutt.ReadOnly = True
        Me.GrdStrutt.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.GrdStrutt.RowTemplate.Height = 40
        Me.GrdStrutt.Size = New System.Drawing.Size(459, 197)
        Me.GrdStrutt.TabIndex = 41
        '
        'Column13
        '
        Me.Column13.HeaderText = "da archivio"
        Me.Column13.Name = "Column13"
        Me.Column13.ReadOnly = True
        Me.Column13.Width = 80
        '
        'Column14
        '
        Me.Column14.HeaderText = "crea struttura"
        Me.Column14.Name = "Column14"
        Me.Column14.ReadOnly = True
        Me.Column14.Width = 80
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.BtnSucc)
        Me.TabPage2.Controls.Add(Me.BtnPrec)
        Me.TabPage2.Controls.Add(Me.LblNrElem)
        Me.TabPage2.Controls.Add(Me.GrpDati)
        Me.TabPage2.Controls.Add(Me.CboCat)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.GrdMat)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1228, 237)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Seleziona materiali"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'BtnSucc
        '
        Me.BtnSucc.Enabled = False
        Me.BtnSucc.Location = New System.Drawing.Point(209, 202)
        Me.BtnSucc.Name = "BtnSucc"
        Me.BtnSucc.Size = New System.Drawing.Size(75, 23)
        Me.BtnSucc.TabIndex = 44
        Me.BtnSucc.Text = "successivi"
        Me.BtnSucc.UseVisualStyleBackColor = True
        '
        'BtnPrec
        '
        Me.BtnPrec.Enabled = False
        Me.BtnPrec.Location = New System.Drawing.Point(129, 202)
        Me.BtnPrec.Name = "BtnPrec"
        Me.BtnPrec.Size = New System.Drawing.Size(75, 23)
        Me.BtnPrec.TabIndex = 43
        Me.BtnPrec.Text = "precedenti"
        Me.BtnPrec.UseVisualStyleBackColor = True
        '
        'LblNrElem
        '
        Me.LblNrElem.AutoSize = True
        Me.LblNrElem.Location = New System.Drawing.Point(8, 207)
        Me.LblNrElem.Name = "LblNrElem"
        Me.LblNrElem.Size = New System.Drawing.Size(92, 13)
        Me.LblNrElem.TabIndex = 42
        Me.LblNrElem.Text = "0 elementi caricati"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GrdSpessVert)
        Me.TabPage3.Controls.Add(Me.GrdSpessOrizz)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(1228, 237)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Modifica spessori"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.AutoScroll = True
        Me.TabPage4.Controls.Add(Me.GroupBox4)
        Me.TabPage4.Controls.Add(Me.TabAmb)
        Me.TabPage4.Controls.Add(Me.ChkBcondDef)
        Me.TabPage4.Controls.Add(Me.GroupBox2)
        Me.TabPage4.Controls.Add(Me.GrpEst)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(1228, 237)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Condizioni al contorno"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.TextBox1)
        Me.GroupBox4.Controls.Add(Me.TextBox2)
        Me.GroupBox4.Controls.Add(Me.Label14)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.Location = New System.Drawing.Point(972, 8)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(253, 70)
        Me.GroupBox4.TabIndex = 41
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Condizioni interne"
        Me.GroupBox4.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(53, 19)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(67, 13)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "Temperatura"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(123, 42)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(50, 20)
        Me.TextBox1.TabIndex = 24
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(123, 16)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(50, 20)
        Me.TextBox2.TabIndex = 21
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(41, 45)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(79, 13)
        Me.Label14.TabIndex = 23
        Me.Label14.Text = "Umidità relativa"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(179, 45)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(15, 13)
        Me.Label15.TabIndex = 25
        Me.Label15.Text = "%"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(179, 19)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(18, 13)
        Me.Label17.TabIndex = 22
        Me.Label17.Text = "°C"
        '
        'TabAmb
        '
        Me.TabAmb.Controls.Add(Me.TpgAmb1)
        Me.TabAmb.Controls.Add(Me.TpgAmb2)
        Me.TabAmb.Controls.Add(Me.TpgAmb3)
        Me.TabAmb.Controls.Add(Me.TpgAmb4)
        Me.TabAmb.Location = New System.Drawing.Point(265, 17)
        Me.TabAmb.Name = "TabAmb"
        Me.TabAmb.SelectedIndex = 0
        Me.TabAmb.Size = New System.Drawing.Size(470, 180)
        Me.TabAmb.TabIndex = 40
        '
        'TpgAmb1
        '
        Me.TpgAmb1.Controls.Add(Me.PnlBtr0)
        Me.TpgAmb1.Controls.Add(Me.Label40)
        Me.TpgAmb1.Controls.Add(Me.TxtUr0)
        Me.TpgAmb1.Controls.Add(Me.TxtT0)
        Me.TpgAmb1.Controls.Add(Me.Label41)
        Me.TpgAmb1.Controls.Add(Me.Label46)
        Me.TpgAmb1.Controls.Add(Me.Label42)
        Me.TpgAmb1.Controls.Add(Me.CboBint0)
        Me.TpgAmb1.Location = New System.Drawing.Point(4, 22)
        Me.TpgAmb1.Name = "TpgAmb1"
        Me.TpgAmb1.Padding = New System.Windows.Forms.Padding(3)
        Me.TpgAmb1.Size = New System.Drawing.Size(462, 154)
        Me.TpgAmb1.TabIndex = 0
        Me.TpgAmb1.Tag = "0"
        Me.TpgAmb1.Text = "Ambiente 1"
        Me.TpgAmb1.UseVisualStyleBackColor = True
        '
        'PnlBtr0
        '
        Me.PnlBtr0.Controls.Add(Me.BtnBtr0)
        Me.PnlBtr0.Controls.Add(Me.Label12)
        Me.PnlBtr0.Controls.Add(Me.TxtBtr0)
        Me.PnlBtr0.Controls.Add(Me.CboBtr0)
        Me.PnlBtr0.Location = New System.Drawing.Point(6, 33)
        Me.PnlBtr0.Name = "PnlBtr0"
        Me.PnlBtr0.Size = New System.Drawing.Size(457, 59)
        Me.PnlBtr0.TabIndex = 28
        Me.PnlBtr0.Tag = "0"
        Me.PnlBtr0.Visible = False
        '
        'BtnBtr0
        '
        Me.BtnBtr0.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnBtr0.BackColor = System.Drawing.Color.White
        Me.BtnBtr0.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.BtnBtr0.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BtnBtr0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnBtr0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnBtr0.Image = My.Resources.Resources.info
        Me.BtnBtr0.Location = New System.Drawing.Point(185, 24)
        Me.BtnBtr0.Name = "BtnBtr0"
        Me.BtnBtr0.Size = New System.Drawing.Size(32, 32)
        Me.BtnBtr0.TabIndex = 48
        Me.BtnBtr0.UseVisualStyleBackColor = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(95, 34)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(19, 13)
        Me.Label12.TabIndex = 26
        Me.Label12.Text = "btr"
        '
        'TxtBtr0
        '
        Me.TxtBtr0.Location = New System.Drawing.Point(123, 31)
        Me.TxtBtr0.Name = "TxtBtr0"
        Me.TxtBtr0.Size = New System.Drawing.Size(50, 20)
        Me.TxtBtr0.TabIndex = 27
        Me.TxtBtr0.Tag = "0"
        '
        'CboBtr0
        '
        Me.CboBtr0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboBtr0.FormattingEnabled = True
        Me.CboBtr0.Location = New System.Drawing.Point(0, 3)
        Me.CboBtr0.Name = "CboBtr0"
        Me.CboBtr0.Size = New System.Drawing.Size(450, 21)
        Me.CboBtr0.TabIndex = 28
        Me.CboBtr0.Tag = "0"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(53, 104)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(67, 13)
        Me.Label40.TabIndex = 20
        Me.Label40.Text = "Temperatura"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TxtUr0
        '
        Me.TxtUr0.Location = New System.Drawing.Point(129, 127)
        Me.TxtUr0.Name = "TxtUr0"
        Me.TxtUr0.Size = New System.Drawing.Size(50, 20)
        Me.TxtUr0.TabIndex = 24
        Me.TxtUr0.Tag = "0"
        '
        'TxtT0
        '
        Me.TxtT0.Location = New System.Drawing.Point(129, 101)
        Me.TxtT0.Name = "TxtT0"
        Me.TxtT0.Size = New System.Drawing.Size(50, 20)
        Me.TxtT0.TabIndex = 21
        Me.TxtT0.Tag = "0"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(41, 130)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(79, 13)
        Me.Label41.TabIndex = 23
        Me.Label41.Text = "Umidità relativa"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(188, 104)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(18, 13)
        Me.Label46.TabIndex = 22
        Me.Label46.Text = "°C"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(188, 130)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(15, 13)
        Me.Label42.TabIndex = 25
        Me.Label42.Text = "%"
        '
        'CboBint0
        '
        Me.CboBint0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboBint0.FormattingEnabled = True
        Me.CboBint0.Items.AddRange(New Object() {"Ambiente riscaldato", "Ambiente non riscaldato", "Ambiente esterno"})
        Me.CboBint0.Location = New System.Drawing.Point(6, 6)
        Me.CboBint0.Name = "CboBint0"
        Me.CboBint0.Size = New System.Drawing.Size(450, 21)
        Me.CboBint0.TabIndex = 0
        Me.CboBint0.Tag = "0"
        '
        'TpgAmb2
        '
        Me.TpgAmb2.Controls.Add(Me.PnlBtr1)
        Me.TpgAmb2.Controls.Add(Me.Label47)
        Me.TpgAmb2.Controls.Add(Me.TxtUr1)
        Me.TpgAmb2.Controls.Add(Me.TxtT1)
        Me.TpgAmb2.Controls.Add(Me.Label48)
        Me.TpgAmb2.Controls.Add(Me.Label50)
        Me.TpgAmb2.Controls.Add(Me.Label49)
        Me.TpgAmb2.Controls.Add(Me.CboBint1)
        Me.TpgAmb2.Location = New System.Drawing.Point(4, 22)
        Me.TpgAmb2.Name = "TpgAmb2"
        Me.TpgAmb2.Padding = New System.Windows.Forms.Padding(3)
        Me.TpgAmb2.Size = New System.Drawing.Size(462, 154)
        Me.TpgAmb2.TabIndex = 1
        Me.TpgAmb2.Text = "Ambiente 2"
        Me.TpgAmb2.UseVisualStyleBackColor = True
        '
        'PnlBtr1
        '
        Me.PnlBtr1.Controls.Add(Me.BtnBtr1)
        Me.PnlBtr1.Controls.Add(Me.CboBtr1)
        Me.PnlBtr1.Controls.Add(Me.Label18)
        Me.PnlBtr1.Controls.Add(Me.TxtBtr1)
        Me.PnlBtr1.Location = New System.Drawing.Point(6, 33)
        Me.PnlBtr1.Name = "PnlBtr1"
        Me.PnlBtr1.Size = New System.Drawing.Size(456, 59)
        Me.PnlBtr1.TabIndex = 36
        Me.PnlBtr1.Tag = "1"
        Me.PnlBtr1.Visible = False
        '
        'BtnBtr1
        '
        Me.BtnBtr1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnBtr1.BackColor = System.Drawing.Color.White
        Me.BtnBtr1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.BtnBtr1.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BtnBtr1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnBtr1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnBtr1.Image = My.Resources.Resources.info
        Me.BtnBtr1.Location = New System.Drawing.Point(185, 24)
        Me.BtnBtr1.Name = "BtnBtr1"
        Me.BtnBtr1.Size = New System.Drawing.Size(32, 32)
        Me.BtnBtr1.TabIndex = 48
        Me.BtnBtr1.UseVisualStyleBackColor = False
        '
        'CboBtr1
        '
        Me.CboBtr1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboBtr1.FormattingEnabled = True
        Me.CboBtr1.Location = New System.Drawing.Point(0, 3)
        Me.CboBtr1.Name = "CboBtr1"
        Me.CboBtr1.Size = New System.Drawing.Size(450, 21)
        Me.CboBtr1.TabIndex = 28
        Me.CboBtr1.Tag = "1"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(95, 34)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(19, 13)
        Me.Label18.TabIndex = 26
        Me.Label18.Text = "btr"
        '
        'TxtBtr1
        '
        Me.TxtBtr1.Location = New System.Drawing.Point(123, 31)
        Me.TxtBtr1.Name = "TxtBtr1"
        Me.TxtBtr1.Size = New System.Drawing.Size(50, 20)
        Me.TxtBtr1.TabIndex = 27
        Me.TxtBtr1.Tag = "1"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(53, 104)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(67, 13)
        Me.Label47.TabIndex = 20
        Me.Label47.Text = "Temperatura"
        Me.Label47.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TxtUr1
        '
        Me.TxtUr1.Location = New System.Drawing.Point(129, 127)
        Me.TxtUr1.Name = "TxtUr1"
        Me.TxtUr1.Size = New System.Drawing.Size(50, 20)
        Me.TxtUr1.TabIndex = 24
        Me.TxtUr1.Tag = "1"
        '
        'TxtT1
        '
        Me.TxtT1.Location = New System.Drawing.Point(129, 101)
        Me.TxtT1.Name = "TxtT1"
        Me.TxtT1.Size = New System.Drawing.Size(50, 20)
        Me.TxtT1.TabIndex = 21
        Me.TxtT1.Tag = "1"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(41, 130)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(79, 13)
        Me.Label48.TabIndex = 23
        Me.Label48.Text = "Umidità relativa"
        Me.Label48.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(188, 104)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(18, 13)
        Me.Label50.TabIndex = 22
        Me.Label50.Text = "°C"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(188, 130)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(15, 13)
        Me.Label49.TabIndex = 25
        Me.Label49.Text = "%"
        '
        'CboBint1
        '
        Me.CboBint1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboBint1.FormattingEnabled = True
        Me.CboBint1.Items.AddRange(New Object() {"Ambiente riscaldato", "Ambiente non riscaldato", "Ambiente esterno"})
        Me.CboBint1.Location = New System.Drawing.Point(6, 6)
        Me.CboBint1.Name = "CboBint1"
        Me.CboBint1.Size = New System.Drawing.Size(450, 21)
        Me.CboBint1.TabIndex = 35
        Me.CboBint1.Tag = "1"
        '
        'TpgAmb3
        '
        Me.TpgAmb3.Controls.Add(Me.PnlBtr2)
        Me.TpgAmb3.Controls.Add(Me.Label51)
        Me.TpgAmb3.Controls.Add(Me.TxtUr2)
        Me.TpgAmb3.Controls.Add(Me.TxtT2)
        Me.TpgAmb3.Controls.Add(Me.Label56)
        Me.TpgAmb3.Controls.Add(Me.Label58)
        Me.TpgAmb3.Controls.Add(Me.Label57)
        Me.TpgAmb3.Controls.Add(Me.CboBint2)
        Me.TpgAmb3.Location = New System.Drawing.Point(4, 22)
        Me.TpgAmb3.Name = "TpgAmb3"
        Me.TpgAmb3.Padding = New System.Windows.Forms.Padding(3)
        Me.TpgAmb3.Size = New System.Drawing.Size(462, 154)
        Me.TpgAmb3.TabIndex = 2
        Me.TpgAmb3.Text = "Ambiente 3"
        Me.TpgAmb3.UseVisualStyleBackColor = True
        '
        'PnlBtr2
        '
        Me.PnlBtr2.Controls.Add(Me.BtnBtr2)
        Me.PnlBtr2.Controls.Add(Me.CboBtr2)
        Me.PnlBtr2.Controls.Add(Me.Label19)
        Me.PnlBtr2.Controls.Add(Me.TxtBtr2)
        Me.PnlBtr2.Location = New System.Drawing.Point(6, 33)
        Me.PnlBtr2.Name = "PnlBtr2"
        Me.PnlBtr2.Size = New System.Drawing.Size(456, 59)
        Me.PnlBtr2.TabIndex = 36
        Me.PnlBtr2.Tag = "2"
        Me.PnlBtr2.Visible = False
        '
        'BtnBtr2
        '
        Me.BtnBtr2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnBtr2.BackColor = System.Drawing.Color.White
        Me.BtnBtr2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.BtnBtr2.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BtnBtr2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnBtr2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnBtr2.Image = My.Resources.Resources.info
        Me.BtnBtr2.Location = New System.Drawing.Point(185, 24)
        Me.BtnBtr2.Name = "BtnBtr2"
        Me.BtnBtr2.Size = New System.Drawing.Size(32, 32)
        Me.BtnBtr2.TabIndex = 48
        Me.BtnBtr2.UseVisualStyleBackColor = False
        '
        'CboBtr2
        '
        Me.CboBtr2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboBtr2.FormattingEnabled = True
        Me.CboBtr2.Location = New System.Drawing.Point(0, 3)
        Me.CboBtr2.Name = "CboBtr2"
        Me.CboBtr2.Size = New System.Drawing.Size(450, 21)
        Me.CboBtr2.TabIndex = 28
        Me.CboBtr2.Tag = "2"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(95, 34)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(19, 13)
        Me.Label19.TabIndex = 26
        Me.Label19.Text = "btr"
        '
        'TxtBtr2
        '
        Me.TxtBtr2.Location = New System.Drawing.Point(123, 31)
        Me.TxtBtr2.Name = "TxtBtr2"
        Me.TxtBtr2.Size = New System.Drawing.Size(50, 20)
        Me.TxtBtr2.TabIndex = 27
        Me.TxtBtr2.Tag = "2"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(53, 104)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(67, 13)
        Me.Label51.TabIndex = 20
        Me.Label51.Text = "Temperatura"
        Me.Label51.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TxtUr2
        '
        Me.TxtUr2.Location = New System.Drawing.Point(129, 127)
        Me.TxtUr2.Name = "TxtUr2"
        Me.TxtUr2.Size = New System.Drawing.Size(50, 20)
        Me.TxtUr2.TabIndex = 24
        Me.TxtUr2.Tag = "2"
        '
        'TxtT2
        '
        Me.TxtT2.Location = New System.Drawing.Point(129, 101)
        Me.TxtT2.Name = "TxtT2"
        Me.TxtT2.Size = New System.Drawing.Size(50, 20)
        Me.TxtT2.TabIndex = 21
        Me.TxtT2.Tag = "2"
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(41, 130)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(79, 13)
        Me.Label56.TabIndex = 23
        Me.Label56.Text = "Umidità relativa"
        Me.Label56.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(188, 104)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(18, 13)
        Me.Label58.TabIndex = 22
        Me.Label58.Text = "°C"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(188, 130)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(15, 13)
        Me.Label57.TabIndex = 25
        Me.Label57.Text = "%"
        '
        'CboBint2
        '
        Me.CboBint2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboBint2.FormattingEnabled = True
        Me.CboBint2.Items.AddRange(New Object() {"Ambiente riscaldato", "Ambiente non riscaldato", "Ambiente esterno"})
        Me.CboBint2.Location = New System.Drawing.Point(6, 6)
        Me.CboBint2.Name = "CboBint2"
        Me.CboBint2.Size = New System.Drawing.Size(450, 21)
        Me.CboBint2.TabIndex = 35
        Me.CboBint2.Tag = "2"
        '
        'TpgAmb4
        '
        Me.TpgAmb4.Controls.Add(Me.PnlBtr3)
        Me.TpgAmb4.Controls.Add(Me.Label59)
        Me.TpgAmb4.Controls.Add(Me.TxtUr3)
        Me.TpgAmb4.Controls.Add(Me.TxtT3)
        Me.TpgAmb4.Controls.Add(Me.Label60)
        Me.TpgAmb4.Controls.Add(Me.Label62)
        Me.TpgAmb4.Controls.Add(Me.Label61)
        Me.TpgAmb4.Controls.Add(Me.CboBint3)
        Me.TpgAmb4.Location = New System.Drawing.Point(4, 22)
        Me.TpgAmb4.Name = "TpgAmb4"
        Me.TpgAmb4.Padding = New System.Windows.Forms.Padding(3)
        Me.TpgAmb4.Size = New System.Drawing.Size(462, 154)
        Me.TpgAmb4.TabIndex = 3
        Me.TpgAmb4.Text = "Ambiente 4"
        Me.TpgAmb4.UseVisualStyleBackColor = True
        '
        'PnlBtr3
        '
        Me.PnlBtr3.Controls.Add(Me.BtnBtr3)
        Me.PnlBtr3.Controls.Add(Me.CboBtr3)
        Me.PnlBtr3.Controls.Add(Me.Label20)
        Me.PnlBtr3.Controls.Add(Me.TxtBtr3)
        Me.PnlBtr3.Location = New System.Drawing.Point(6, 33)
        Me.PnlBtr3.Name = "PnlBtr3"
        Me.PnlBtr3.Size = New System.Drawing.Size(456, 59)
        Me.PnlBtr3.TabIndex = 36
        Me.PnlBtr3.Tag = "3"
        Me.PnlBtr3.Visible = False
        '
        'BtnBtr3
        '
        Me.BtnBtr3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnBtr3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.BtnBtr3.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BtnBtr3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnBtr3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnBtr3.Image = My.Resources.Resources.info
        Me.BtnBtr3.Location = New System.Drawing.Point(185, 24)
        Me.BtnBtr3.Name = "BtnBtr3"
        Me.BtnBtr3.Size = New System.Drawing.Size(32, 32)
        Me.BtnBtr3.TabIndex = 48
        Me.BtnBtr3.UseVisualStyleBackColor = True
        '
        'CboBtr3
        '
        Me.CboBtr3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboBtr3.FormattingEnabled = True
        Me.CboBtr3.Location = New System.Drawing.Point(0, 3)
        Me.CboBtr3.Name = "CboBtr3"
        Me.CboBtr3.Size = New System.Drawing.Size(450, 21)
        Me.CboBtr3.TabIndex = 28
        Me.CboBtr3.Tag = "3"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(95, 34)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(19, 13)
        Me.Label20.TabIndex = 26
        Me.Label20.Text = "btr"
        '
        'TxtBtr3
        '
        Me.TxtBtr3.Location = New System.Drawing.Point(123, 31)
        Me.TxtBtr3.Name = "TxtBtr3"
        Me.TxtBtr3.Size = New System.Drawing.Size(50, 20)
        Me.TxtBtr3.TabIndex = 27
        Me.TxtBtr3.Tag = "3"
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Location = New System.Drawing.Point(53, 104)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(67, 13)
        Me.Label59.TabIndex = 20
        Me.Label59.Text = "Temperatura"
        Me.Label59.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TxtUr3
        '
        Me.TxtUr3.Location = New System.Drawing.Point(129, 127)
        Me.TxtUr3.Name = "TxtUr3"
        Me.TxtUr3.Size = New System.Drawing.Size(50, 20)
        Me.TxtUr3.TabIndex = 24
        Me.TxtUr3.Tag = "3"
        '
        'TxtT3
        '
        Me.TxtT3.Location = New System.Drawing.Point(129, 101)
        Me.TxtT3.Name = "TxtT3"
        Me.TxtT3.Size = New System.Drawing.Size(50, 20)
        Me.TxtT3.TabIndex = 21
        Me.TxtT3.Tag = "3"
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Location = New System.Drawing.Point(41, 130)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(79, 13)
        Me.Label60.TabIndex = 23
        Me.Label60.Text = "Umidità relativa"
        Me.Label60.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(188, 104)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(18, 13)
        Me.Label62.TabIndex = 22
        Me.Label62.Text = "°C"
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(188, 130)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(15, 13)
        Me.Label61.TabIndex = 25
        Me.Label61.Text = "%"
        '
        'CboBint3
        '
        Me.CboBint3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboBint3.FormattingEnabled = True
        Me.CboBint3.Items.AddRange(New Object() {"Ambiente riscaldato", "Ambiente non riscaldato", "Ambiente esterno"})
        Me.CboBint3.Location = New System.Drawing.Point(6, 6)
        Me.CboBint3.Name = "CboBint3"
        Me.CboBint3.Size = New System.Drawing.Size(450, 21)
        Me.CboBint3.TabIndex = 35
        Me.CboBint3.Tag = "3"
        '
        'ChkBcondDef
        '
        Me.ChkBcondDef.AutoSize = True
        Me.ChkBcondDef.Location = New System.Drawing.Point(21, 13)
        Me.ChkBcondDef.Name = "ChkBcondDef"
        Me.ChkBcondDef.Size = New System.Drawing.Size(202, 17)
        Me.ChkBcondDef.TabIndex = 39
        Me.ChkBcondDef.Text = "Condizioni esterne e interne di default"
        Me.ChkBcondDef.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.BtnInfo)
        Me.GroupBox2.Controls.Add(Me.TxtRsiOb)
        Me.GroupBox2.Controls.Add(Me.Label28)
        Me.GroupBox2.Controls.Add(Me.Label29)
        Me.GroupBox2.Controls.Add(Me.TxtRsiOa)
        Me.GroupBox2.Controls.Add(Me.Label26)
        Me.GroupBox2.Controls.Add(Me.Label27)
        Me.GroupBox2.Controls.Add(Me.TxtRsiV)
        Me.GroupBox2.Controls.Add(Me.Label24)
        Me.GroupBox2.Controls.Add(Me.Label25)
        Me.GroupBox2.Controls.Add(Me.TxtRse)
        Me.GroupBox2.Controls.Add(Me.Label22)
        Me.GroupBox2.Controls.Add(Me.Label23)
        Me.GroupBox2.Location = New System.Drawing.Point(741, 32)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(278, 163)
        Me.GroupBox2.TabIndex = 38
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Resistenze superficiali"
        '
        'BtnInfo
        '
        Me.BtnInfo.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BtnInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnInfo.Image = My.Resources.Resources.info
        Me.BtnInfo.Location = New System.Drawing.Point(231, 61)
        Me.BtnInfo.Name = "BtnInfo"
        Me.BtnInfo.Size = New System.Drawing.Size(32, 32)
        Me.BtnInfo.TabIndex = 47
        Me.BtnInfo.UseVisualStyleBackColor = True
        '
        'TxtRsiOb
        '
        Me.TxtRsiOb.Location = New System.Drawing.Point(119, 120)
        Me.TxtRsiOb.Name = "TxtRsiOb"
        Me.TxtRsiOb.Size = New System.Drawing.Size(50, 20)
        Me.TxtRsiOb.TabIndex = 45
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(15, 117)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(95, 26)
        Me.Label28.TabIndex = 44
        Me.Label28.Text = "Interna" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "flusso discendente"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(175, 124)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(41, 13)
        Me.Label29.TabIndex = 46
        Me.Label29.Text = "m²K/W"
        '
        'TxtRsiOa
        '
        Me.TxtRsiOa.Location = New System.Drawing.Point(119, 89)
        Me.TxtRsiOa.Name = "TxtRsiOa"
        Me.TxtRsiOa.Size = New System.Drawing.Size(50, 20)
        Me.TxtRsiOa.TabIndex = 42
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(15, 86)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(93, 26)
        Me.Label26.TabIndex = 41
        Me.Label26.Text = "Interna" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "flusso ascendente"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(175, 93)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(41, 13)
        Me.Label27.TabIndex = 43
        Me.Label27.Text = "m²K/W"
        '
        'TxtRsiV
        '
        Me.TxtRsiV.Location = New System.Drawing.Point(119, 58)
        Me.TxtRsiV.Name = "TxtRsiV"
        Me.TxtRsiV.Size = New System.Drawing.Size(50, 20)
        Me.TxtRsiV.TabIndex = 39
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(15, 55)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(87, 26)
        Me.Label24.TabIndex = 38
        Me.Label24.Text = "Interna" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "flusso orizzontale"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(175, 62)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(41, 13)
        Me.Label25.TabIndex = 40
        Me.Label25.Text = "m²K/W"
        '
        'TxtRse
        '
        Me.TxtRse.Location = New System.Drawing.Point(119, 29)
        Me.TxtRse.Name = "TxtRse"
        Me.TxtRse.Size = New System.Drawing.Size(50, 20)
        Me.TxtRse.TabIndex = 36
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(15, 33)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(43, 13)
        Me.Label22.TabIndex = 35
        Me.Label22.Text = "Esterna"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(175, 33)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(41, 13)
        Me.Label23.TabIndex = 37
        Me.Label23.Text = "m²K/W"
        '
        'GrpEst
        '
        Me.GrpEst.Controls.Add(Me.Label6)
        Me.GrpEst.Controls.Add(Me.TxtURest)
        Me.GrpEst.Controls.Add(Me.Label4)
        Me.GrpEst.Controls.Add(Me.TxtTest)
        Me.GrpEst.Controls.Add(Me.Label8)
        Me.GrpEst.Controls.Add(Me.Label7)
        Me.GrpEst.Controls.Add(Me.Label5)
        Me.GrpEst.Controls.Add(Me.CboMese)
        Me.GrpEst.Location = New System.Drawing.Point(11, 32)
        Me.GrpEst.Name = "GrpEst"
        Me.GrpEst.Size = New System.Drawing.Size(240, 165)
        Me.GrpEst.TabIndex = 33
        Me.GrpEst.TabStop = False
        Me.GrpEst.Text = "Condizioni esterne"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(54, 86)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(67, 13)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "Temperatura"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TxtURest
        '
        Me.TxtURest.Location = New System.Drawing.Point(124, 109)
        Me.TxtURest.Name = "TxtURest"
        Me.TxtURest.Size = New System.Drawing.Size(50, 20)
        Me.TxtURest.TabIndex = 24
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(13, 38)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(108, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Valori da dati climatici"
        '
        'TxtTest
        '
        Me.TxtTest.Location = New System.Drawing.Point(124, 83)
        Me.TxtTest.Name = "TxtTest"
        Me.TxtTest.Size = New System.Drawing.Size(50, 20)
        Me.TxtTest.TabIndex = 21
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(42, 112)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(79, 13)
        Me.Label8.TabIndex = 23
        Me.Label8.Text = "Umidità relativa"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(180, 112)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(15, 13)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "%"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(180, 86)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(18, 13)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "°C"
        '
        'CboMese
        '
        Me.CboMese.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboMese.FormattingEnabled = True
        Me.CboMese.Items.AddRange(New Object() {"Gennaio", "Febbraio", "Marzo", "Aprile", "Maggio", "Giugno", "Luglio", "Agosto", "Settembre", "Ottobre", "Novembre", "Dicembre", "Di progetto"})
        Me.CboMese.Location = New System.Drawing.Point(124, 35)
        Me.CboMese.Name = "CboMese"
        Me.CboMese.Size = New System.Drawing.Size(85, 21)
        Me.CboMese.TabIndex = 1
        '
        'TbpTerra
        '
        Me.TbpTerra.Controls.Add(Me.GroupBox6)
        Me.TbpTerra.Controls.Add(Me.GroupBox5)
        Me.TbpTerra.Controls.Add(Me.GroupBox3)
        Me.TbpTerra.Location = New System.Drawing.Point(4, 22)
        Me.TbpTerra.Name = "TbpTerra"
        Me.TbpTerra.Size = New System.Drawing.Size(1228, 237)
        Me.TbpTerra.TabIndex = 4
        Me.TbpTerra.Text = "Controterra"
        Me.TbpTerra.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.LblUbw)
        Me.GroupBox6.Controls.Add(Me.LblUbf)
        Me.GroupBox6.Controls.Add(Me.Label52)
        Me.GroupBox6.Controls.Add(Me.Label53)
        Me.GroupBox6.Controls.Add(Me.Label54)
        Me.GroupBox6.Controls.Add(Me.Label55)
        Me.GroupBox6.Location = New System.Drawing.Point(486, 12)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(188, 195)
        Me.GroupBox6.TabIndex = 54
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Trasmittanze equivalenti"
        '
        'LblUbw
        '
        Me.LblUbw.BackColor = System.Drawing.SystemColors.Control
        Me.LblUbw.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblUbw.Location = New System.Drawing.Point(60, 110)
        Me.LblUbw.Name = "LblUbw"
        Me.LblUbw.Size = New System.Drawing.Size(50, 20)
        Me.LblUbw.TabIndex = 50
        Me.LblUbw.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblUbf
        '
        Me.LblUbf.BackColor = System.Drawing.SystemColors.Control
        Me.LblUbf.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblUbf.Location = New System.Drawing.Point(60, 63)
        Me.LblUbf.Name = "LblUbf"
        Me.LblUbf.Size = New System.Drawing.Size(50, 20)
        Me.LblUbf.TabIndex = 49
        Me.LblUbf.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(114, 113)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(41, 13)
        Me.Label52.TabIndex = 44
        Me.Label52.Text = "W/m²K"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(25, 67)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(24, 13)
        Me.Label53.TabIndex = 40
        Me.Label53.Text = "Ubf"
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(20, 114)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(29, 13)
        Me.Label54.TabIndex = 43
        Me.Label54.Text = "Ubw"
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Location = New System.Drawing.Point(114, 66)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(41, 13)
        Me.Label55.TabIndex = 41
        Me.Label55.Text = "W/m²K"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.LblMuG)
        Me.GroupBox5.Controls.Add(Me.LblLambdaG)
        Me.GroupBox5.Controls.Add(Me.Label43)
        Me.GroupBox5.Controls.Add(Me.Label44)
        Me.GroupBox5.Controls.Add(Me.Label45)
        Me.GroupBox5.Controls.Add(Me.CboTerreno)
        Me.GroupBox5.Location = New System.Drawing.Point(15, 12)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(243, 195)
        Me.GroupBox5.TabIndex = 53
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Tipo di terreno"
        '
        'LblMuG
        '
        Me.LblMuG.BackColor = System.Drawing.SystemColors.Control
        Me.LblMuG.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblMuG.Location = New System.Drawing.Point(119, 129)
        Me.LblMuG.Name = "LblMuG"
        Me.LblMuG.Size = New System.Drawing.Size(50, 20)
        Me.LblMuG.TabIndex = 58
        Me.LblMuG.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblLambdaG
        '
        Me.LblLambdaG.BackColor = System.Drawing.SystemColors.Control
        Me.LblLambdaG.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblLambdaG.Location = New System.Drawing.Point(119, 92)
        Me.LblLambdaG.Name = "LblLambdaG"
        Me.LblLambdaG.Size = New System.Drawing.Size(50, 20)
        Me.LblLambdaG.TabIndex = 57
        Me.LblLambdaG.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(50, 96)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(63, 13)
        Me.Label43.TabIndex = 53
        Me.Label43.Text = "Conduttività"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(12, 126)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(101, 26)
        Me.Label44.TabIndex = 55
        Me.Label44.Text = "Fattore di resistenza" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "al vapore"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(176, 96)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(38, 13)
        Me.Label45.TabIndex = 54
        Me.Label45.Text = "W/mK"
        '
        'CboTerreno
        '
        Me.CboTerreno.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboTerreno.FormattingEnabled = True
        Me.CboTerreno.Location = New System.Drawing.Point(15, 32)
        Me.CboTerreno.Name = "CboTerreno"
        Me.CboTerreno.Size = New System.Drawing.Size(210, 21)
        Me.CboTerreno.TabIndex = 52
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblD)
        Me.GroupBox3.Controls.Add(Me.Label31)
        Me.GroupBox3.Controls.Add(Me.Label32)
        Me.GroupBox3.Controls.Add(Me.txtPerimetro)
        Me.GroupBox3.Controls.Add(Me.txtArea)
        Me.GroupBox3.Controls.Add(Me.btnC)
        Me.GroupBox3.Controls.Add(Me.LblB)
        Me.GroupBox3.Controls.Add(Me.Label34)
        Me.GroupBox3.Controls.Add(Me.Label35)
        Me.GroupBox3.Controls.Add(Me.Label36)
        Me.GroupBox3.Controls.Add(Me.Label39)
        Me.GroupBox3.Controls.Add(Me.Label37)
        Me.GroupBox3.Controls.Add(Me.Label38)
        Me.GroupBox3.Location = New System.Drawing.Point(263, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(218, 195)
        Me.GroupBox3.TabIndex = 51
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Dati geometrici del pavimento"
        '
        'lblD
        '
        Me.lblD.BackColor = System.Drawing.SystemColors.Control
        Me.lblD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblD.Location = New System.Drawing.Point(99, 148)
        Me.lblD.Name = "lblD"
        Me.lblD.Size = New System.Drawing.Size(50, 20)
        Me.lblD.TabIndex = 56
        Me.lblD.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(33, 145)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(62, 26)
        Me.Label31.TabIndex = 54
        Me.Label31.Text = "Spessore" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "equivalente"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(156, 152)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(15, 13)
        Me.Label32.TabIndex = 55
        Me.Label32.Text = "m"
        '
        'txtPerimetro
        '
        Me.txtPerimetro.Location = New System.Drawing.Point(99, 84)
        Me.txtPerimetro.Name = "txtPerimetro"
        Me.txtPerimetro.Size = New System.Drawing.Size(50, 20)
        Me.txtPerimetro.TabIndex = 53
        '
        'txtArea
        '
        Me.txtArea.Location = New System.Drawing.Point(99, 54)
        Me.txtArea.Name = "txtArea"
        Me.txtArea.Size = New System.Drawing.Size(50, 20)
        Me.txtArea.TabIndex = 52
        '
        'btnC
        '
        Me.btnC.BackColor = System.Drawing.Color.White
        Me.btnC.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnC.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnC.FlatAppearance.BorderSize = 0
        Me.btnC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnC.Image = My.Resources.Resources.info
        Me.btnC.Location = New System.Drawing.Point(159, 7)
        Me.btnC.Name = "btnC"
        Me.btnC.Size = New System.Drawing.Size(38, 36)
        Me.btnC.TabIndex = 51
        Me.btnC.UseVisualStyleBackColor = False
        '
        'LblB
        '
        Me.LblB.BackColor = System.Drawing.SystemColors.Control
        Me.LblB.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblB.Location = New System.Drawing.Point(99, 114)
        Me.LblB.Name = "LblB"
        Me.LblB.Size = New System.Drawing.Size(50, 20)
        Me.LblB.TabIndex = 48
        Me.LblB.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(156, 118)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(15, 13)
        Me.Label34.TabIndex = 47
        Me.Label34.Text = "m"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(18, 111)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(77, 26)
        Me.Label35.TabIndex = 46
        Me.Label35.Text = "Dimensione" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "caratteristica B"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(156, 88)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(15, 13)
        Me.Label36.TabIndex = 44
        Me.Label36.Text = "m"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(66, 58)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(29, 13)
        Me.Label39.TabIndex = 40
        Me.Label39.Text = "Area"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(44, 88)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(51, 13)
        Me.Label37.TabIndex = 43
        Me.Label37.Text = "Perimetro"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(156, 58)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(18, 13)
        Me.Label38.TabIndex = 41
        Me.Label38.Text = "m²"
        '
        'TipMat
        '
        Me.TipMat.AutoPopDelay = 5000
        Me.TipMat.InitialDelay = 500
        Me.TipMat.ReshowDelay = 100
        '
        'Label21
        '
        Me.Label21.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(10, 477)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(216, 20)
        Me.Label21.TabIndex = 56
        Me.Label21.Text = "Inserimento/modifica dati "
        '
        'GrdRT
        '
        Me.GrdRT.AllowUserToAddRows = False
        Me.GrdRT.AllowUserToDeleteRows = False
        Me.GrdRT.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrdRT.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.GrdRT.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GrdRT.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdRT.ColumnHeadersVisible = False
        Me.GrdRT.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1})
        Me.GrdRT.Location = New System.Drawing.Point(981, 58)
        Me.GrdRT.Name = "GrdRT"
        Me.GrdRT.ReadOnly = True
        Me.GrdRT.RowHeadersWidth = 100
        Me.GrdRT.Size = New System.Drawing.Size(258, 206)
        Me.GrdRT.TabIndex = 57
        Me.GrdRT.Visible = False
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Spessore [m]"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'LblIsokorb
        '
        Me.LblIsokorb.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblIsokorb.Location = New System.Drawing.Point(985, 477)
        Me.LblIsokorb.Name = "LblIsokorb"
        Me.LblIsokorb.Size = New System.Drawing.Size(258, 41)
        Me.LblIsokorb.TabIndex = 58
        Me.LblIsokorb.Text = "Attenzione! Questo tipo di elemento deve essere dimensionato correttamente con il " & _
            "software ISOKORB fornito da Schoeck."
        Me.LblIsokorb.Visible = False
        '
        'BtnUndo
        '
        Me.BtnUndo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnUndo.BackgroundImage = My.Resources.Resources.undo
        Me.BtnUndo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BtnUndo.Enabled = False
        Me.BtnUndo.Location = New System.Drawing.Point(1154, 12)
        Me.BtnUndo.Name = "BtnUndo"
        Me.BtnUndo.Size = New System.Drawing.Size(40, 40)
        Me.BtnUndo.TabIndex = 59
        Me.BtnUndo.UseVisualStyleBackColor = True
        '
        'BtnRedo
        '
        Me.BtnRedo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnRedo.BackgroundImage = My.Resources.Resources.redo
        Me.BtnRedo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BtnRedo.Enabled = False
        Me.BtnRedo.Location = New System.Drawing.Point(1200, 12)
        Me.BtnRedo.Name = "BtnRedo"
        Me.BtnRedo.Size = New System.Drawing.Size(40, 40)
        Me.BtnRedo.TabIndex = 60
        Me.BtnRedo.UseVisualStyleBackColor = True
        '
        'PanelV
        '
        Me.PanelV.BackColor = System.Drawing.Color.Maroon
        Me.PanelV.Location = New System.Drawing.Point(0, 0)
        Me.PanelV.Name = "PanelV"
        Me.PanelV.Size = New System.Drawing.Size(9, 655)
        Me.PanelV.TabIndex = 61
        '
        'PanelO
        '
        Me.PanelO.BackColor = System.Drawing.Color.Maroon
        Me.PanelO.Location = New System.Drawing.Point(0, 0)
        Me.PanelO.Name = "PanelO"
        Me.PanelO.Size = New System.Drawing.Size(851, 20)
        Me.PanelO.TabIndex = 62
        '
        'BtnSalva
        '
        Me.BtnSalva.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSalva.Location = New System.Drawing.Point(1068, 12)
        Me.BtnSalva.Name = "BtnSalva"
        Me.BtnSalva.Size = New System.Drawing.Size(80, 40)
        Me.BtnSalva.TabIndex = 63
        Me.BtnSalva.Text = "Salva il ponte termico"
        Me.BtnSalva.UseVisualStyleBackColor = True
        '
        'Column15
        '
        Me.Column15.HeaderText = "Tipo"
        Me.Column15.Name = "Column15"
        Me.Column15.ReadOnly = True
        Me.Column15.Visible = False
        Me.Column15.Width = 60
        '
        'Column1
        '
        Me.Column1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle8
        Me.Column1.HeaderText = "Descrizione"
        Me.Column1.MinimumWidth = 100
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'Column16
        '
        Me.Column16.HeaderText = "Spessore [m]"
        Me.Column16.Name = "Column16"
        Me.Column16.ReadOnly = True
        Me.Column16.Visible = False
        Me.Column16.Width = 60
        '
        'Column2
        '
        Me.Column2.HeaderText = "Densità [kg/m³]"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 60
        '
        'Column3
        '
        Me.Column3.HeaderText = "Conduttività  [W/mK]"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 60
        '
        'Column7
        '
        Me.Column7.HeaderText = "Massa superficiale [kg/m²]"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Visible = False
        Me.Column7.Width = 60
        '
        'Column8
        '
        Me.Column8.HeaderText = "Resistenza [m²K/W]"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Visible = False
        Me.Column8.Width = 60
        '
        'Column4
        '
        Me.Column4.HeaderText = "Calore specifico [kcal/kgK]"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Width = 60
        '
        'Column5
        '
        Me.Column5.HeaderText = "Fattore resistenza vapore"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Width = 60
        '
        'Column17
        '
        Me.Column17.HeaderText = "Rigidità dinamica"
        Me.Column17.Name = "Column17"
        Me.Column17.ReadOnly = True
        Me.Column17.Visible = False
        Me.Column17.Width = 60
        '
        'FrmDefPonte
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1258, 768)
        Me.ControlBox = False
        Me.Controls.Add(Me.BtnSalva)
        Me.Controls.Add(Me.BtnRedo)
        Me.Controls.Add(Me.BtnUndo)
        Me.Controls.Add(Me.LblIsokorb)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.BtnZoomPiu)
        Me.Controls.Add(Me.BtnZoomMeno)
        Me.Controls.Add(Me.BtnCalc)
        Me.Controls.Add(Me.TxtDescrPonte)
        Me.Controls.Add(Me.TabPonte)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.PnlGraf)
        Me.Controls.Add(Me.PanelV)
        Me.Controls.Add(Me.GrdRT)
        Me.Controls.Add(Me.PanelO)
        Me.Controls.Add(Me.GrdU)
        Me.Name = "FrmDefPonte"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Definizione ponte termico"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.GrdMat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpDati.ResumeLayout(False)
        Me.GrpDati.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.GrdSpessOrizz, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrdSpessVert, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CtmMat.ResumeLayout(False)
        CType(Me.PicGraf, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrdU, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlGraf.ResumeLayout(False)
        Me.TabPonte.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.GrdStrutt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.TabAmb.ResumeLayout(False)
        Me.TpgAmb1.ResumeLayout(False)
        Me.TpgAmb1.PerformLayout()
        Me.PnlBtr0.ResumeLayout(False)
        Me.PnlBtr0.PerformLayout()
        Me.TpgAmb2.ResumeLayout(False)
        Me.TpgAmb2.PerformLayout()
        Me.PnlBtr1.ResumeLayout(False)
        Me.PnlBtr1.PerformLayout()
        Me.TpgAmb3.ResumeLayout(False)
        Me.TpgAmb3.PerformLayout()
        Me.PnlBtr2.ResumeLayout(False)
        Me.PnlBtr2.PerformLayout()
        Me.TpgAmb4.ResumeLayout(False)
        Me.TpgAmb4.PerformLayout()
        Me.PnlBtr3.ResumeLayout(False)
        Me.PnlBtr3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GrpEst.ResumeLayout(False)
        Me.GrpEst.PerformLayout()
        Me.TbpTerra.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.GrdRT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
