<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRis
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.PicTemp = New System.Windows.Forms.PictureBox()
        Me.grdTemp = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tabGraf = New System.Windows.Forms.TabControl()
        Me.tabTemp = New System.Windows.Forms.TabPage()
        Me.grpT = New System.Windows.Forms.GroupBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TxtTMaxScala = New System.Windows.Forms.TextBox()
        Me.TxtTMinScala = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.PnlTempG = New System.Windows.Forms.Panel()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.LblTempMuf = New System.Windows.Forms.Label()
        Me.LblTempCond = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.ChkGrigi = New System.Windows.Forms.CheckBox()
        Me.btnZoomPiuTemp = New System.Windows.Forms.Button()
        Me.btnZoomMenoTemp = New System.Windows.Forms.Button()
        Me.PnlTemp = New System.Windows.Forms.Panel()
        Me.tabFlux = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtFMin = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtFMax = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.lblFMax = New System.Windows.Forms.Label()
        Me.btnZoomPiuFlux = New System.Windows.Forms.Button()
        Me.btnZoomMenoFlux = New System.Windows.Forms.Button()
        Me.grdFlux = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnlFlux = New System.Windows.Forms.Panel()
        Me.picFlux = New System.Windows.Forms.PictureBox()
        Me.tabUr = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txtUMax = New System.Windows.Forms.TextBox()
        Me.txtUMin = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.BtnInfoSim = New System.Windows.Forms.Button()
        Me.btnZoomPiuUr = New System.Windows.Forms.Button()
        Me.btnZoomMenoUr = New System.Windows.Forms.Button()
        Me.grdUr = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnlUr = New System.Windows.Forms.Panel()
        Me.picUr = New System.Windows.Forms.PictureBox()
        Me.tabTsup = New System.Windows.Forms.TabPage()
        Me.picTsup = New System.Windows.Forms.PictureBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TxtTmin = New System.Windows.Forms.TextBox()
        Me.TxtTmax = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PicBordi = New System.Windows.Forms.PictureBox()
        Me.GrpAmb = New System.Windows.Forms.GroupBox()
        Me.ChkAmb4 = New System.Windows.Forms.CheckBox()
        Me.ChkAmb3 = New System.Windows.Forms.CheckBox()
        Me.ChkAmb2 = New System.Windows.Forms.CheckBox()
        Me.ChkAmb1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.pnlL2d = New System.Windows.Forms.Panel()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.lblUxAe = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lblUxAi = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblL2d = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.BtnExp = New System.Windows.Forms.Button()
        Me.btnIter = New System.Windows.Forms.Button()
        Me.picEstInt = New System.Windows.Forms.PictureBox()
        Me.grdCond = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblPsi = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GrdFlussi = New System.Windows.Forms.DataGridView()
        Me.colFluxPar = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFluxSol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFluxTot = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnlBtr = New System.Windows.Forms.Panel()
        Me.lblBtr = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.pnlRT = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblRT = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lblU = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.BtnCalcPsi = New System.Windows.Forms.Button()
        Me.GrdPsi = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnVal = New System.Windows.Forms.Button()
        Me.tipVal = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelO = New System.Windows.Forms.Panel()
        CType(Me.PicTemp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdTemp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabGraf.SuspendLayout()
        Me.tabTemp.SuspendLayout()
        Me.grpT.SuspendLayout()
        Me.PnlTempG.SuspendLayout()
        Me.PnlTemp.SuspendLayout()
        Me.tabFlux.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.grdFlux, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFlux.SuspendLayout()
        CType(Me.picFlux, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabUr.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.grdUr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlUr.SuspendLayout()
        CType(Me.picUr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabTsup.SuspendLayout()
        CType(Me.picTsup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PicBordi, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpAmb.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlL2d.SuspendLayout()
        CType(Me.picEstInt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdCond, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrdFlussi, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBtr.SuspendLayout()
        Me.pnlRT.SuspendLayout()
        CType(Me.GrdPsi, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PicTemp
        '
        Me.PicTemp.Location = New System.Drawing.Point(0, 0)
        Me.PicTemp.Name = "PicTemp"
        Me.PicTemp.Size = New System.Drawing.Size(793, 617)
        Me.PicTemp.TabIndex = 0
        Me.PicTemp.TabStop = False
        '
        'grdTemp
        '
        Me.grdTemp.AllowUserToAddRows = False
        Me.grdTemp.AllowUserToDeleteRows = False
        Me.grdTemp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdTemp.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.grdTemp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdTemp.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1})
        Me.grdTemp.Location = New System.Drawing.Point(852, 71)
        Me.grdTemp.Name = "grdTemp"
        Me.grdTemp.ReadOnly = True
        Me.grdTemp.RowHeadersVisible = False
        Me.grdTemp.Size = New System.Drawing.Size(111, 593)
        Me.grdTemp.TabIndex = 3
        '
        'Column1
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle1
        Me.Column1.HeaderText = "Temperatura [°C]"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column1.Width = 70
        '
        'tabGraf
        '
        Me.tabGraf.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabGraf.Controls.Add(Me.tabTemp)
        Me.tabGraf.Controls.Add(Me.tabFlux)
        Me.tabGraf.Controls.Add(Me.tabUr)
        Me.tabGraf.Controls.Add(Me.tabTsup)
        Me.tabGraf.Location = New System.Drawing.Point(8, 14)
        Me.tabGraf.Name = "tabGraf"
        Me.tabGraf.SelectedIndex = 0
        Me.tabGraf.Size = New System.Drawing.Size(993, 859)
        Me.tabGraf.TabIndex = 4
        '
        'tabTemp
        '
        Me.tabTemp.Controls.Add(Me.grpT)
        Me.tabTemp.Controls.Add(Me.PnlTempG)
        Me.tabTemp.Controls.Add(Me.ChkGrigi)
        Me.tabTemp.Controls.Add(Me.btnZoomPiuTemp)
        Me.tabTemp.Controls.Add(Me.btnZoomMenoTemp)
        Me.tabTemp.Controls.Add(Me.PnlTemp)
        Me.tabTemp.Controls.Add(Me.grdTemp)
        Me.tabTemp.Location = New System.Drawing.Point(4, 22)
        Me.tabTemp.Name = "tabTemp"
        Me.tabTemp.Padding = New System.Windows.Forms.Padding(3)
        Me.tabTemp.Size = New System.Drawing.Size(985, 833)
        Me.tabTemp.TabIndex = 0
        Me.tabTemp.Text = "Temperatura"
        Me.tabTemp.UseVisualStyleBackColor = True
        '
        'grpT
        '
        Me.grpT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpT.Controls.Add(Me.Label18)
        Me.grpT.Controls.Add(Me.TxtTMaxScala)
        Me.grpT.Controls.Add(Me.TxtTMinScala)
        Me.grpT.Controls.Add(Me.Label23)
        Me.grpT.Controls.Add(Me.Label17)
        Me.grpT.Controls.Add(Me.Label22)
        Me.grpT.Location = New System.Drawing.Point(817, 669)
        Me.grpT.Name = "grpT"
        Me.grpT.Size = New System.Drawing.Size(151, 77)
        Me.grpT.TabIndex = 68
        Me.grpT.TabStop = False
        Me.grpT.Text = "Definisci scala temperatura"
        '
        'Label18
        '
        Me.Label18.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(21, 49)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(31, 13)
        Me.Label18.TabIndex = 65
        Me.Label18.Text = "TMin"
        '
        'TxtTMaxScala
        '
        Me.TxtTMaxScala.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtTMaxScala.Location = New System.Drawing.Point(56, 19)
        Me.TxtTMaxScala.Name = "TxtTMaxScala"
        Me.TxtTMaxScala.Size = New System.Drawing.Size(47, 20)
        Me.TxtTMaxScala.TabIndex = 62
        '
        'TxtTMinScala
        '
        Me.TxtTMinScala.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtTMinScala.Location = New System.Drawing.Point(56, 45)
        Me.TxtTMinScala.Name = "TxtTMinScala"
        Me.TxtTMinScala.Size = New System.Drawing.Size(47, 20)
        Me.TxtTMinScala.TabIndex = 63
        '
        'Label23
        '
        Me.Label23.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(103, 49)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(18, 13)
        Me.Label23.TabIndex = 67
        Me.Label23.Text = "°C"
        '
        'Label17
        '
        Me.Label17.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(18, 23)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(34, 13)
        Me.Label17.TabIndex = 64
        Me.Label17.Text = "TMax"
        '
        'Label22
        '
        Me.Label22.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(103, 23)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(18, 13)
        Me.Label22.TabIndex = 66
        Me.Label22.Text = "°C"
        '
        'PnlTempG
        '
        Me.PnlTempG.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlTempG.Controls.Add(Me.Label32)
        Me.PnlTempG.Controls.Add(Me.Label12)
        Me.PnlTempG.Controls.Add(Me.LblTempMuf)
        Me.PnlTempG.Controls.Add(Me.LblTempCond)
        Me.PnlTempG.Controls.Add(Me.Label9)
        Me.PnlTempG.Controls.Add(Me.Label33)
        Me.PnlTempG.Location = New System.Drawing.Point(800, 754)
        Me.PnlTempG.Name = "PnlTempG"
        Me.PnlTempG.Size = New System.Drawing.Size(163, 78)
        Me.PnlTempG.TabIndex = 1
        Me.PnlTempG.Visible = False
        '
        'Label32
        '
        Me.Label32.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(140, 50)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(18, 13)
        Me.Label32.TabIndex = 69
        Me.Label32.Text = "°C"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(13, 9)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(87, 26)
        Me.Label12.TabIndex = 65
        Me.Label12.Text = "Temperatura di" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "formazione muffe"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LblTempMuf
        '
        Me.LblTempMuf.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblTempMuf.Location = New System.Drawing.Point(104, 12)
        Me.LblTempMuf.Name = "LblTempMuf"
        Me.LblTempMuf.Size = New System.Drawing.Size(33, 20)
        Me.LblTempMuf.TabIndex = 63
        '
        'LblTempCond
        '
        Me.LblTempCond.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblTempCond.Location = New System.Drawing.Point(104, 46)
        Me.LblTempCond.Name = "LblTempCond"
        Me.LblTempCond.Size = New System.Drawing.Size(32, 20)
        Me.LblTempCond.TabIndex = 62
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label9.Location = New System.Drawing.Point(21, 43)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(78, 26)
        Me.Label9.TabIndex = 64
        Me.Label9.Text = "Temperatura di" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "condensa"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label33
        '
        Me.Label33.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(140, 16)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(18, 13)
        Me.Label33.TabIndex = 68
        Me.Label33.Text = "°C"
        '
        'ChkGrigi
        '
        Me.ChkGrigi.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChkGrigi.AutoSize = True
        Me.ChkGrigi.Location = New System.Drawing.Point(852, 39)
        Me.ChkGrigi.Name = "ChkGrigi"
        Me.ChkGrigi.Size = New System.Drawing.Size(84, 30)
        Me.ChkGrigi.TabIndex = 61
        Me.ChkGrigi.Text = "Visualizza in" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "scala di grigi"
        Me.ChkGrigi.UseVisualStyleBackColor = True
        '
        'btnZoomPiuTemp
        '
        Me.btnZoomPiuTemp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnZoomPiuTemp.BackColor = System.Drawing.Color.White
        Me.btnZoomPiuTemp.Image = My.Resources.Zoom_Piu
        Me.btnZoomPiuTemp.Location = New System.Drawing.Point(852, 8)
        Me.btnZoomPiuTemp.Name = "btnZoomPiuTemp"
        Me.btnZoomPiuTemp.Size = New System.Drawing.Size(25, 25)
        Me.btnZoomPiuTemp.TabIndex = 58
        Me.btnZoomPiuTemp.UseVisualStyleBackColor = False
        '
        'btnZoomMenoTemp
        '
        Me.btnZoomMenoTemp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnZoomMenoTemp.BackColor = System.Drawing.Color.White
        Me.btnZoomMenoTemp.Enabled = False
        Me.btnZoomMenoTemp.Image = My.Resources.Zoom_Meno
        Me.btnZoomMenoTemp.Location = New System.Drawing.Point(883, 8)
        Me.btnZoomMenoTemp.Name = "btnZoomMenoTemp"
        Me.btnZoomMenoTemp.Size = New System.Drawing.Size(25, 25)
        Me.btnZoomMenoTemp.TabIndex = 57
        Me.btnZoomMenoTemp.UseVisualStyleBackColor = False
        '
        'PnlTemp
        '
        Me.PnlTemp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlTemp.AutoScroll = True
        Me.PnlTemp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PnlTemp.Controls.Add(Me.PicTemp)
        Me.PnlTemp.Location = New System.Drawing.Point(6, 6)
        Me.PnlTemp.Name = "PnlTemp"
        Me.PnlTemp.Size = New System.Drawing.Size(841, 817)
        Me.PnlTemp.TabIndex = 60
        '
        'tabFlux
        '
        Me.tabFlux.Controls.Add(Me.GroupBox3)
        Me.tabFlux.Controls.Add(Me.btnZoomPiuFlux)
        Me.tabFlux.Controls.Add(Me.btnZoomMenoFlux)
        Me.tabFlux.Controls.Add(Me.grdFlux)
        Me.tabFlux.Controls.Add(Me.pnlFlux)
        Me.tabFlux.Location = New System.Drawing.Point(4, 22)
        Me.tabFlux.Name = "tabFlux"
        Me.tabFlux.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFlux.Size = New System.Drawing.Size(985, 833)
        Me.tabFlux.TabIndex = 1
        Me.tabFlux.Text = "Flusso"
        Me.tabFlux.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.txtFMin)
        Me.GroupBox3.Controls.Add(Me.Label25)
        Me.GroupBox3.Controls.Add(Me.txtFMax)
        Me.GroupBox3.Controls.Add(Me.Label24)
        Me.GroupBox3.Controls.Add(Me.Label26)
        Me.GroupBox3.Controls.Add(Me.lblFMax)
        Me.GroupBox3.Location = New System.Drawing.Point(817, 669)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(148, 77)
        Me.GroupBox3.TabIndex = 69
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Definisci scala flusso"
        '
        'txtFMin
        '
        Me.txtFMin.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFMin.Location = New System.Drawing.Point(56, 47)
        Me.txtFMin.Name = "txtFMin"
        Me.txtFMin.Size = New System.Drawing.Size(47, 20)
        Me.txtFMin.TabIndex = 69
        '
        'Label25
        '
        Me.Label25.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(106, 51)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(34, 13)
        Me.Label25.TabIndex = 72
        Me.Label25.Text = "W/m²"
        '
        'txtFMax
        '
        Me.txtFMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFMax.Location = New System.Drawing.Point(56, 19)
        Me.txtFMax.Name = "txtFMax"
        Me.txtFMax.Size = New System.Drawing.Size(46, 20)
        Me.txtFMax.TabIndex = 68
        '
        'Label24
        '
        Me.Label24.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(106, 23)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(34, 13)
        Me.Label24.TabIndex = 73
        Me.Label24.Text = "W/m²"
        '
        'Label26
        '
        Me.Label26.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(22, 51)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(30, 13)
        Me.Label26.TabIndex = 71
        Me.Label26.Text = "FMin"
        '
        'lblFMax
        '
        Me.lblFMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFMax.AutoSize = True
        Me.lblFMax.Location = New System.Drawing.Point(19, 23)
        Me.lblFMax.Name = "lblFMax"
        Me.lblFMax.Size = New System.Drawing.Size(33, 13)
        Me.lblFMax.TabIndex = 70
        Me.lblFMax.Text = "FMax"
        '
        'btnZoomPiuFlux
        '
        Me.btnZoomPiuFlux.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnZoomPiuFlux.BackColor = System.Drawing.Color.White
        Me.btnZoomPiuFlux.Image = My.Resources.Zoom_Piu
        Me.btnZoomPiuFlux.Location = New System.Drawing.Point(852, 8)
        Me.btnZoomPiuFlux.Name = "btnZoomPiuFlux"
        Me.btnZoomPiuFlux.Size = New System.Drawing.Size(25, 25)
        Me.btnZoomPiuFlux.TabIndex = 61
        Me.btnZoomPiuFlux.UseVisualStyleBackColor = False
        '
        'btnZoomMenoFlux
        '
        Me.btnZoomMenoFlux.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnZoomMenoFlux.BackColor = System.Drawing.Color.White
        Me.btnZoomMenoFlux.Enabled = False
        Me.btnZoomMenoFlux.Image = My.Resources.Zoom_Meno
        Me.btnZoomMenoFlux.Location = New System.Drawing.Point(883, 8)
        Me.btnZoomMenoFlux.Name = "btnZoomMenoFlux"
        Me.btnZoomMenoFlux.Size = New System.Drawing.Size(25, 25)
        Me.btnZoomMenoFlux.TabIndex = 60
        Me.btnZoomMenoFlux.UseVisualStyleBackColor = False
        '
        'grdFlux
        '
        Me.grdFlux.AllowUserToAddRows = False
        Me.grdFlux.AllowUserToDeleteRows = False
        Me.grdFlux.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdFlux.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.grdFlux.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdFlux.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1})
        Me.grdFlux.Location = New System.Drawing.Point(852, 71)
        Me.grdFlux.Name = "grdFlux"
        Me.grdFlux.ReadOnly = True
        Me.grdFlux.RowHeadersVisible = False
        Me.grdFlux.Size = New System.Drawing.Size(111, 593)
        Me.grdFlux.TabIndex = 4
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewTextBoxColumn1.HeaderText = "Flusso         [W/m²]"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn1.Width = 70
        '
        'pnlFlux
        '
        Me.pnlFlux.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFlux.AutoScroll = True
        Me.pnlFlux.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlFlux.Controls.Add(Me.picFlux)
        Me.pnlFlux.Location = New System.Drawing.Point(6, 6)
        Me.pnlFlux.Name = "pnlFlux"
        Me.pnlFlux.Size = New System.Drawing.Size(841, 817)
        Me.pnlFlux.TabIndex = 63
        '
        'picFlux
        '
        Me.picFlux.Location = New System.Drawing.Point(0, 0)
        Me.picFlux.Name = "picFlux"
        Me.picFlux.Size = New System.Drawing.Size(832, 615)
        Me.picFlux.TabIndex = 0
        Me.picFlux.TabStop = False
        '
        'tabUr
        '
        Me.tabUr.Controls.Add(Me.GroupBox4)
        Me.tabUr.Controls.Add(Me.BtnInfoSim)
        Me.tabUr.Controls.Add(Me.btnZoomPiuUr)
        Me.tabUr.Controls.Add(Me.btnZoomMenoUr)
        Me.tabUr.Controls.Add(Me.grdUr)
        Me.tabUr.Controls.Add(Me.pnlUr)
        Me.tabUr.Location = New System.Drawing.Point(4, 22)
        Me.tabUr.Name = "tabUr"
        Me.tabUr.Padding = New System.Windows.Forms.Padding(3)
        Me.tabUr.Size = New System.Drawing.Size(985, 833)
        Me.tabUr.TabIndex = 2
        Me.tabUr.Text = "Umidità relativa"
        Me.tabUr.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.Label31)
        Me.GroupBox4.Controls.Add(Me.Label29)
        Me.GroupBox4.Controls.Add(Me.Label28)
        Me.GroupBox4.Controls.Add(Me.txtUMax)
        Me.GroupBox4.Controls.Add(Me.txtUMin)
        Me.GroupBox4.Controls.Add(Me.Label30)
        Me.GroupBox4.Location = New System.Drawing.Point(817, 669)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(148, 77)
        Me.GroupBox4.TabIndex = 80
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Definisci scala umidità"
        '
        'Label31
        '
        Me.Label31.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(9, 23)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(43, 13)
        Me.Label31.TabIndex = 76
        Me.Label31.Text = "URMax"
        '
        'Label29
        '
        Me.Label29.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(107, 49)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(15, 13)
        Me.Label29.TabIndex = 78
        Me.Label29.Text = "%"
        '
        'Label28
        '
        Me.Label28.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(107, 23)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(15, 13)
        Me.Label28.TabIndex = 79
        Me.Label28.Text = "%"
        '
        'txtUMax
        '
        Me.txtUMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUMax.Location = New System.Drawing.Point(56, 19)
        Me.txtUMax.Name = "txtUMax"
        Me.txtUMax.Size = New System.Drawing.Size(47, 20)
        Me.txtUMax.TabIndex = 74
        '
        'txtUMin
        '
        Me.txtUMin.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUMin.Location = New System.Drawing.Point(56, 45)
        Me.txtUMin.Name = "txtUMin"
        Me.txtUMin.Size = New System.Drawing.Size(47, 20)
        Me.txtUMin.TabIndex = 75
        '
        'Label30
        '
        Me.Label30.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(12, 49)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(40, 13)
        Me.Label30.TabIndex = 77
        Me.Label30.Text = "URMin"
        '
        'BtnInfoSim
        '
        Me.BtnInfoSim.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnInfoSim.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.BtnInfoSim.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnInfoSim.Image = My.Resources.info
        Me.BtnInfoSim.Location = New System.Drawing.Point(931, 5)
        Me.BtnInfoSim.Name = "BtnInfoSim"
        Me.BtnInfoSim.Size = New System.Drawing.Size(33, 30)
        Me.BtnInfoSim.TabIndex = 49
        Me.BtnInfoSim.UseVisualStyleBackColor = False
        '
        'btnZoomPiuUr
        '
        Me.btnZoomPiuUr.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnZoomPiuUr.BackColor = System.Drawing.Color.White
        Me.btnZoomPiuUr.Image = My.Resources.Zoom_Piu
        Me.btnZoomPiuUr.Location = New System.Drawing.Point(852, 8)
        Me.btnZoomPiuUr.Name = "btnZoomPiuUr"
        Me.btnZoomPiuUr.Size = New System.Drawing.Size(25, 25)
        Me.btnZoomPiuUr.TabIndex = 61
        Me.btnZoomPiuUr.UseVisualStyleBackColor = False
        '
        'btnZoomMenoUr
        '
        Me.btnZoomMenoUr.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnZoomMenoUr.BackColor = System.Drawing.Color.White
        Me.btnZoomMenoUr.Enabled = False
        Me.btnZoomMenoUr.Image = My.Resources.Zoom_Meno
        Me.btnZoomMenoUr.Location = New System.Drawing.Point(883, 8)
        Me.btnZoomMenoUr.Name = "btnZoomMenoUr"
        Me.btnZoomMenoUr.Size = New System.Drawing.Size(25, 25)
        Me.btnZoomMenoUr.TabIndex = 60
        Me.btnZoomMenoUr.UseVisualStyleBackColor = False
        '
        'grdUr
        '
        Me.grdUr.AllowUserToAddRows = False
        Me.grdUr.AllowUserToDeleteRows = False
        Me.grdUr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdUr.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.grdUr.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdUr.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2})
        Me.grdUr.Location = New System.Drawing.Point(852, 71)
        Me.grdUr.Name = "grdUr"
        Me.grdUr.ReadOnly = True
        Me.grdUr.RowHeadersVisible = False
        Me.grdUr.Size = New System.Drawing.Size(112, 581)
        Me.grdUr.TabIndex = 5
        '
        'DataGridViewTextBoxColumn2
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle11
        Me.DataGridViewTextBoxColumn2.HeaderText = "Umid.Rel. [%]"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.Width = 70
        '
        'pnlUr
        '
        Me.pnlUr.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlUr.AutoScroll = True
        Me.pnlUr.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlUr.Controls.Add(Me.picUr)
        Me.pnlUr.Location = New System.Drawing.Point(6, 6)
        Me.pnlUr.Name = "pnlUr"
        Me.pnlUr.Size = New System.Drawing.Size(840, 802)
        Me.pnlUr.TabIndex = 64
        '
        'picUr
        '
        Me.picUr.Location = New System.Drawing.Point(0, 0)
        Me.picUr.Name = "picUr"
        Me.picUr.Size = New System.Drawing.Size(778, 601)
        Me.picUr.TabIndex = 0
        Me.picUr.TabStop = False
        '
        'tabTsup
        '
        Me.tabTsup.Controls.Add(Me.picTsup)
        Me.tabTsup.Controls.Add(Me.GroupBox2)
        Me.tabTsup.Controls.Add(Me.PicBordi)
        Me.tabTsup.Controls.Add(Me.GrpAmb)
        Me.tabTsup.Location = New System.Drawing.Point(4, 22)
        Me.tabTsup.Name = "tabTsup"
        Me.tabTsup.Padding = New System.Windows.Forms.Padding(3)
        Me.tabTsup.Size = New System.Drawing.Size(985, 833)
        Me.tabTsup.TabIndex = 3
        Me.tabTsup.Text = "Temperature superficiali"
        Me.tabTsup.UseVisualStyleBackColor = True
        '
        'picTsup
        '
        Me.picTsup.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picTsup.Location = New System.Drawing.Point(161, 21)
        Me.picTsup.Margin = New System.Windows.Forms.Padding(0)
        Me.picTsup.Name = "picTsup"
        Me.picTsup.Size = New System.Drawing.Size(805, 794)
        Me.picTsup.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picTsup.TabIndex = 8
        Me.picTsup.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.TxtTmin)
        Me.GroupBox2.Controls.Add(Me.TxtTmax)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 320)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(147, 102)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Estremi asse Y"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(97, 38)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(18, 13)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "°C"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(97, 76)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(18, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "°C"
        '
        'TxtTmin
        '
        Me.TxtTmin.Location = New System.Drawing.Point(41, 72)
        Me.TxtTmin.Name = "TxtTmin"
        Me.TxtTmin.Size = New System.Drawing.Size(50, 20)
        Me.TxtTmin.TabIndex = 1
        '
        'TxtTmax
        '
        Me.TxtTmax.Location = New System.Drawing.Point(41, 34)
        Me.TxtTmax.Name = "TxtTmax"
        Me.TxtTmax.Size = New System.Drawing.Size(50, 20)
        Me.TxtTmax.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(13, 18)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(110, 13)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "Temperatura massima"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Temperatura minima"
        '
        'PicBordi
        '
        Me.PicBordi.Location = New System.Drawing.Point(5, 149)
        Me.PicBordi.Name = "PicBordi"
        Me.PicBordi.Size = New System.Drawing.Size(153, 157)
        Me.PicBordi.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicBordi.TabIndex = 5
        Me.PicBordi.TabStop = False
        '
        'GrpAmb
        '
        Me.GrpAmb.Controls.Add(Me.ChkAmb4)
        Me.GrpAmb.Controls.Add(Me.ChkAmb3)
        Me.GrpAmb.Controls.Add(Me.ChkAmb2)
        Me.GrpAmb.Controls.Add(Me.ChkAmb1)
        Me.GrpAmb.Location = New System.Drawing.Point(15, 15)
        Me.GrpAmb.Name = "GrpAmb"
        Me.GrpAmb.Size = New System.Drawing.Size(138, 127)
        Me.GrpAmb.TabIndex = 5
        Me.GrpAmb.TabStop = False
        Me.GrpAmb.Text = "Visualizza temperatura superficiale"
        '
        'ChkAmb4
        '
        Me.ChkAmb4.AutoSize = True
        Me.ChkAmb4.Location = New System.Drawing.Point(27, 104)
        Me.ChkAmb4.Name = "ChkAmb4"
        Me.ChkAmb4.Size = New System.Drawing.Size(79, 17)
        Me.ChkAmb4.TabIndex = 4
        Me.ChkAmb4.Tag = "3"
        Me.ChkAmb4.Text = "Ambiente 4"
        Me.ChkAmb4.UseVisualStyleBackColor = True
        '
        'ChkAmb3
        '
        Me.ChkAmb3.AutoSize = True
        Me.ChkAmb3.Location = New System.Drawing.Point(27, 81)
        Me.ChkAmb3.Name = "ChkAmb3"
        Me.ChkAmb3.Size = New System.Drawing.Size(79, 17)
        Me.ChkAmb3.TabIndex = 3
        Me.ChkAmb3.Tag = "2"
        Me.ChkAmb3.Text = "Ambiente 3"
        Me.ChkAmb3.UseVisualStyleBackColor = True
        '
        'ChkAmb2
        '
        Me.ChkAmb2.AutoSize = True
        Me.ChkAmb2.Location = New System.Drawing.Point(27, 58)
        Me.ChkAmb2.Name = "ChkAmb2"
        Me.ChkAmb2.Size = New System.Drawing.Size(79, 17)
        Me.ChkAmb2.TabIndex = 2
        Me.ChkAmb2.Tag = "1"
        Me.ChkAmb2.Text = "Ambiente 2"
        Me.ChkAmb2.UseVisualStyleBackColor = True
        '
        'ChkAmb1
        '
        Me.ChkAmb1.AutoSize = True
        Me.ChkAmb1.Location = New System.Drawing.Point(27, 35)
        Me.ChkAmb1.Name = "ChkAmb1"
        Me.ChkAmb1.Size = New System.Drawing.Size(79, 17)
        Me.ChkAmb1.TabIndex = 1
        Me.ChkAmb1.Tag = "0"
        Me.ChkAmb1.Text = "Ambiente 1"
        Me.ChkAmb1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.AutoSize = True
        Me.GroupBox1.Controls.Add(Me.pnlL2d)
        Me.GroupBox1.Controls.Add(Me.BtnExp)
        Me.GroupBox1.Controls.Add(Me.btnIter)
        Me.GroupBox1.Controls.Add(Me.picEstInt)
        Me.GroupBox1.Controls.Add(Me.grdCond)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.lblPsi)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.GrdFlussi)
        Me.GroupBox1.Controls.Add(Me.pnlBtr)
        Me.GroupBox1.Controls.Add(Me.pnlRT)
        Me.GroupBox1.Controls.Add(Me.BtnCalcPsi)
        Me.GroupBox1.Controls.Add(Me.GrdPsi)
        Me.GroupBox1.Controls.Add(Me.btnVal)
        Me.GroupBox1.Location = New System.Drawing.Point(1005, 28)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(301, 827)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Risultati"
        '
        'pnlL2d
        '
        Me.pnlL2d.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlL2d.Controls.Add(Me.Label19)
        Me.pnlL2d.Controls.Add(Me.lblUxAe)
        Me.pnlL2d.Controls.Add(Me.Label21)
        Me.pnlL2d.Controls.Add(Me.Label15)
        Me.pnlL2d.Controls.Add(Me.lblUxAi)
        Me.pnlL2d.Controls.Add(Me.Label20)
        Me.pnlL2d.Controls.Add(Me.Label4)
        Me.pnlL2d.Controls.Add(Me.lblL2d)
        Me.pnlL2d.Controls.Add(Me.Label3)
        Me.pnlL2d.Location = New System.Drawing.Point(5, 151)
        Me.pnlL2d.Name = "pnlL2d"
        Me.pnlL2d.Size = New System.Drawing.Size(282, 74)
        Me.pnlL2d.TabIndex = 32
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(237, 51)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(38, 13)
        Me.Label19.TabIndex = 31
        Me.Label19.Text = "W/mK"
        '
        'lblUxAe
        '
        Me.lblUxAe.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblUxAe.Location = New System.Drawing.Point(181, 47)
        Me.lblUxAe.Name = "lblUxAe"
        Me.lblUxAe.Size = New System.Drawing.Size(50, 20)
        Me.lblUxAe.TabIndex = 30
        Me.lblUxAe.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(17, 51)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(158, 13)
        Me.Label21.TabIndex = 29
        Me.Label21.Text = "Dispersioni UxA (misure esterne)"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(237, 29)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(38, 13)
        Me.Label15.TabIndex = 28
        Me.Label15.Text = "W/mK"
        '
        'lblUxAi
        '
        Me.lblUxAi.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblUxAi.Location = New System.Drawing.Point(181, 25)
        Me.lblUxAi.Name = "lblUxAi"
        Me.lblUxAi.Size = New System.Drawing.Size(50, 20)
        Me.lblUxAi.TabIndex = 27
        Me.lblUxAi.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(20, 29)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(155, 13)
        Me.Label20.TabIndex = 26
        Me.Label20.Text = "Dispersioni UxA (misure interne)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(237, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "W/mK"
        '
        'lblL2d
        '
        Me.lblL2d.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblL2d.Location = New System.Drawing.Point(181, 2)
        Me.lblL2d.Name = "lblL2d"
        Me.lblL2d.Size = New System.Drawing.Size(50, 20)
        Me.lblL2d.TabIndex = 4
        Me.lblL2d.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(171, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Coefficiente di accoppiamento L2d"
        '
        'BtnExp
        '
        Me.BtnExp.Location = New System.Drawing.Point(208, 408)
        Me.BtnExp.Name = "BtnExp"
        Me.BtnExp.Size = New System.Drawing.Size(80, 40)
        Me.BtnExp.TabIndex = 25
        Me.BtnExp.Text = "Esporta XML"
        Me.BtnExp.UseVisualStyleBackColor = True
        '
        'btnIter
        '
        Me.btnIter.Location = New System.Drawing.Point(12, 408)
        Me.btnIter.Name = "btnIter"
        Me.btnIter.Size = New System.Drawing.Size(80, 40)
        Me.btnIter.TabIndex = 20
        Me.btnIter.Text = "Visualizza iterazioni"
        Me.btnIter.UseVisualStyleBackColor = True
        '
        'picEstInt
        '
        Me.picEstInt.Location = New System.Drawing.Point(6, 456)
        Me.picEstInt.Name = "picEstInt"
        Me.picEstInt.Size = New System.Drawing.Size(285, 191)
        Me.picEstInt.TabIndex = 16
        Me.picEstInt.TabStop = False
        '
        'grdCond
        '
        Me.grdCond.AllowUserToAddRows = False
        Me.grdCond.AllowUserToDeleteRows = False
        Me.grdCond.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllHeaders
        Me.grdCond.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.grdCond.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdCond.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn4})
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdCond.DefaultCellStyle = DataGridViewCellStyle12
        Me.grdCond.Location = New System.Drawing.Point(12, 671)
        Me.grdCond.Name = "grdCond"
        Me.grdCond.ReadOnly = True
        Me.grdCond.RowHeadersWidth = 180
        Me.grdCond.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdCond.Size = New System.Drawing.Size(276, 137)
        Me.grdCond.TabIndex = 15
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Temperatura superficiale minima [°C]"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn4.Width = 80
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(9, 653)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(132, 16)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Condensa e muffa"
        '
        'lblPsi
        '
        Me.lblPsi.AutoSize = True
        Me.lblPsi.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPsi.Location = New System.Drawing.Point(9, 285)
        Me.lblPsi.Name = "lblPsi"
        Me.lblPsi.Size = New System.Drawing.Size(214, 16)
        Me.lblPsi.TabIndex = 2
        Me.lblPsi.Text = "Trasmittanze lineari Ψ [W/mK]"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Flussi [W]"
        '
        'GrdFlussi
        '
        Me.GrdFlussi.AllowUserToAddRows = False
        Me.GrdFlussi.AllowUserToDeleteRows = False
        Me.GrdFlussi.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GrdFlussi.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdFlussi.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colFluxPar, Me.colFluxSol, Me.colFluxTot})
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle20.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle20.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle20.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle20.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle20.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GrdFlussi.DefaultCellStyle = DataGridViewCellStyle20
        Me.GrdFlussi.Location = New System.Drawing.Point(12, 48)
        Me.GrdFlussi.Name = "GrdFlussi"
        Me.GrdFlussi.ReadOnly = True
        Me.GrdFlussi.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.GrdFlussi.Size = New System.Drawing.Size(276, 102)
        Me.GrdFlussi.TabIndex = 0
        '
        'colFluxPar
        '
        Me.colFluxPar.HeaderText = "attraverso struttura 1"
        Me.colFluxPar.Name = "colFluxPar"
        Me.colFluxPar.ReadOnly = True
        Me.colFluxPar.Width = 60
        '
        'colFluxSol
        '
        Me.colFluxSol.HeaderText = "attraverso struttura 2"
        Me.colFluxSol.Name = "colFluxSol"
        Me.colFluxSol.ReadOnly = True
        Me.colFluxSol.Width = 60
        '
        'colFluxTot
        '
        Me.colFluxTot.HeaderText = "totale"
        Me.colFluxTot.Name = "colFluxTot"
        Me.colFluxTot.ReadOnly = True
        Me.colFluxTot.Width = 60
        '
        'pnlBtr
        '
        Me.pnlBtr.Controls.Add(Me.lblBtr)
        Me.pnlBtr.Controls.Add(Me.Label11)
        Me.pnlBtr.Location = New System.Drawing.Point(109, 8)
        Me.pnlBtr.Name = "pnlBtr"
        Me.pnlBtr.Size = New System.Drawing.Size(98, 38)
        Me.pnlBtr.TabIndex = 17
        Me.pnlBtr.Visible = False
        '
        'lblBtr
        '
        Me.lblBtr.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBtr.Location = New System.Drawing.Point(31, 10)
        Me.lblBtr.Name = "lblBtr"
        Me.lblBtr.Size = New System.Drawing.Size(50, 20)
        Me.lblBtr.TabIndex = 15
        Me.lblBtr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(6, 14)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(19, 13)
        Me.Label11.TabIndex = 14
        Me.Label11.Text = "btr"
        '
        'pnlRT
        '
        Me.pnlRT.Controls.Add(Me.Label10)
        Me.pnlRT.Controls.Add(Me.lblRT)
        Me.pnlRT.Controls.Add(Me.Label13)
        Me.pnlRT.Controls.Add(Me.Label14)
        Me.pnlRT.Controls.Add(Me.lblU)
        Me.pnlRT.Controls.Add(Me.Label16)
        Me.pnlRT.Location = New System.Drawing.Point(19, 225)
        Me.pnlRT.Name = "pnlRT"
        Me.pnlRT.Size = New System.Drawing.Size(269, 57)
        Me.pnlRT.TabIndex = 19
        Me.pnlRT.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(223, 7)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(41, 13)
        Me.Label10.TabIndex = 11
        Me.Label10.Text = "W/m²K"
        '
        'lblRT
        '
        Me.lblRT.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRT.Location = New System.Drawing.Point(167, 33)
        Me.lblRT.Name = "lblRT"
        Me.lblRT.Size = New System.Drawing.Size(50, 20)
        Me.lblRT.TabIndex = 10
        Me.lblRT.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(64, 7)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(98, 13)
        Me.Label13.TabIndex = 9
        Me.Label13.Text = "Trasmittanza media"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(223, 37)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(41, 13)
        Me.Label14.TabIndex = 8
        Me.Label14.Text = "m²K/W"
        '
        'lblU
        '
        Me.lblU.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblU.Location = New System.Drawing.Point(167, 3)
        Me.lblU.Name = "lblU"
        Me.lblU.Size = New System.Drawing.Size(50, 20)
        Me.lblU.TabIndex = 7
        Me.lblU.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(72, 37)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(90, 13)
        Me.Label16.TabIndex = 6
        Me.Label16.Text = "Resistenza media"
        '
        'BtnCalcPsi
        '
        Me.BtnCalcPsi.Location = New System.Drawing.Point(110, 408)
        Me.BtnCalcPsi.Name = "BtnCalcPsi"
        Me.BtnCalcPsi.Size = New System.Drawing.Size(80, 40)
        Me.BtnCalcPsi.TabIndex = 24
        Me.BtnCalcPsi.Text = "Dettagli calcolo Psi" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.BtnCalcPsi.UseVisualStyleBackColor = True
        '
        'GrdPsi
        '
        Me.GrdPsi.AllowUserToAddRows = False
        Me.GrdPsi.AllowUserToDeleteRows = False
        Me.GrdPsi.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GrdPsi.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdPsi.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6})
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle21.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle21.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle21.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle21.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GrdPsi.DefaultCellStyle = DataGridViewCellStyle21
        Me.GrdPsi.Location = New System.Drawing.Point(12, 304)
        Me.GrdPsi.Name = "GrdPsi"
        Me.GrdPsi.ReadOnly = True
        Me.GrdPsi.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.GrdPsi.Size = New System.Drawing.Size(276, 102)
        Me.GrdPsi.TabIndex = 21
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "struttura 1"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 60
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "struttura 2"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Width = 60
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "psi totale"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 60
        '
        'btnVal
        '
        Me.btnVal.Location = New System.Drawing.Point(110, 408)
        Me.btnVal.Name = "btnVal"
        Me.btnVal.Size = New System.Drawing.Size(80, 40)
        Me.btnVal.TabIndex = 23
        Me.btnVal.Text = "Visualizza validazione"
        Me.btnVal.UseVisualStyleBackColor = True
        Me.btnVal.Visible = False
        '
        'tipVal
        '
        '
        'PanelO
        '
        Me.PanelO.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PanelO.Location = New System.Drawing.Point(0, 0)
        Me.PanelO.Name = "PanelO"
        Me.PanelO.Size = New System.Drawing.Size(816, 20)
        Me.PanelO.TabIndex = 6
        '
        'FrmRis
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(1301, 873)
        Me.ControlBox = False
        Me.Controls.Add(Me.tabGraf)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PanelO)
        Me.Name = "FrmRis"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Risultati del calcolo"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.PicTemp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdTemp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabGraf.ResumeLayout(False)
        Me.tabTemp.ResumeLayout(False)
        Me.tabTemp.PerformLayout()
        Me.grpT.ResumeLayout(False)
        Me.grpT.PerformLayout()
        Me.PnlTempG.ResumeLayout(False)
        Me.PnlTempG.PerformLayout()
        Me.PnlTemp.ResumeLayout(False)
        Me.tabFlux.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.grdFlux, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFlux.ResumeLayout(False)
        CType(Me.picFlux, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabUr.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.grdUr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlUr.ResumeLayout(False)
        CType(Me.picUr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabTsup.ResumeLayout(False)
        CType(Me.picTsup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PicBordi, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpAmb.ResumeLayout(False)
        Me.GrpAmb.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlL2d.ResumeLayout(False)
        Me.pnlL2d.PerformLayout()
        CType(Me.picEstInt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdCond, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrdFlussi, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBtr.ResumeLayout(False)
        Me.pnlBtr.PerformLayout()
        Me.pnlRT.ResumeLayout(False)
        Me.pnlRT.PerformLayout()
        CType(Me.GrdPsi, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PicTemp As PictureBox
    Friend WithEvents grdTemp As DataGridView
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents tabGraf As TabControl
    Friend WithEvents tabTemp As TabPage
    Friend WithEvents tabFlux As TabPage
    Friend WithEvents grdFlux As DataGridView
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GrdFlussi As DataGridView
    Friend WithEvents Label1 As Label
    Friend WithEvents lblPsi As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents lblL2d As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents grdCond As DataGridView
    Friend WithEvents Label6 As Label
    Friend WithEvents tipVal As ToolTip
    Friend WithEvents tabUr As TabPage
    Friend WithEvents grdUr As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents btnZoomPiuTemp As Button
    Friend WithEvents btnZoomMenoTemp As Button
    Friend WithEvents PnlTemp As Panel
    Friend WithEvents btnZoomPiuFlux As Button
    Friend WithEvents btnZoomMenoFlux As Button
    Friend WithEvents btnZoomPiuUr As Button
    Friend WithEvents btnZoomMenoUr As Button
    Friend WithEvents pnlFlux As Panel
    Friend WithEvents picFlux As PictureBox
    Friend WithEvents pnlUr As Panel
    Friend WithEvents picUr As PictureBox
    Friend WithEvents tabTsup As TabPage
    Friend WithEvents picEstInt As PictureBox
    Friend WithEvents pnlBtr As Panel
    Friend WithEvents lblBtr As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents pnlRT As Panel
    Friend WithEvents Label10 As Label
    Friend WithEvents lblRT As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents lblU As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents btnIter As Button
    Friend WithEvents GrdPsi As DataGridView
    Friend WithEvents btnVal As Button
    Friend WithEvents GrpAmb As GroupBox
    Friend WithEvents ChkAmb4 As CheckBox
    Friend WithEvents ChkAmb3 As CheckBox
    Friend WithEvents ChkAmb2 As CheckBox
    Friend WithEvents ChkAmb1 As CheckBox
    Friend WithEvents ChkGrigi As CheckBox
    Friend WithEvents PanelO As Panel
    Friend WithEvents BtnCalcPsi As Button
    Friend WithEvents colFluxPar As DataGridViewTextBoxColumn
    Friend WithEvents colFluxSol As DataGridViewTextBoxColumn
    Friend WithEvents colFluxTot As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Friend WithEvents PicBordi As PictureBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label7 As Label
    Friend WithEvents TxtTmax As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents TxtTmin As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents BtnExp As Button
    Friend WithEvents BtnInfoSim As Button
    Friend WithEvents LblTempMuf As Label
    Friend WithEvents LblTempCond As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents PnlTempG As Panel
    Friend WithEvents Label19 As Label
    Friend WithEvents lblUxAe As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents lblUxAi As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents TxtTMinScala As TextBox
    Friend WithEvents TxtTMaxScala As TextBox
    Friend WithEvents Label23 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents lblFMax As Label
    Friend WithEvents txtFMin As TextBox
    Friend WithEvents txtFMax As TextBox
    Friend WithEvents Label28 As Label
    Friend WithEvents Label29 As Label
    Friend WithEvents Label30 As Label
    Friend WithEvents Label31 As Label
    Friend WithEvents txtUMin As TextBox
    Friend WithEvents txtUMax As TextBox
    Friend WithEvents grpT As GroupBox
    Friend WithEvents Label32 As Label
    Friend WithEvents Label33 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents pnlL2d As Panel
    Friend WithEvents picTsup As PictureBox
End Class
