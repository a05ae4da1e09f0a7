<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmArchMat
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmArchMat))
        Me.GrdMat = New System.Windows.Forms.DataGridView()
        Me.ColCat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColRho = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColLambda = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColMassa = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.GrpMat = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.BtnSalva = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TxtCJ = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TxtC = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.BtnElim = New System.Windows.Forms.Button()
        Me.TxtMu = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxtSpess = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TxtDescr = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PnlR = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TxtR = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TxtMassaSup = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PnlLambda = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TxtLambda = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TxtRho = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.CboCat = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.CboAziende = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.PnlAziende = New System.Windows.Forms.Panel()
        Me.BtnSucc = New System.Windows.Forms.Button()
        Me.BtnPrec = New System.Windows.Forms.Button()
        Me.LblNrElem = New System.Windows.Forms.Label()
        Me.ChkSelTutto = New System.Windows.Forms.CheckBox()
        CType(Me.GrdMat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpMat.SuspendLayout()
        Me.PnlR.SuspendLayout()
        Me.PnlLambda.SuspendLayout()
        Me.PnlAziende.SuspendLayout()
        Me.SuspendLayout()
        '
        'GrdMat
        '
        Me.GrdMat.AllowUserToAddRows = False
        Me.GrdMat.AllowUserToDeleteRows = False
        Me.GrdMat.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.GrdMat.BackgroundColor = System.Drawing.SystemColors.ControlDark
        Me.GrdMat.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GrdMat.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdMat.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColCat, Me.Column1, Me.Column2, Me.ColRho, Me.ColLambda, Me.ColMassa, Me.ColR, Me.Column8, Me.Column7, Me.Column3})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GrdMat.DefaultCellStyle = DataGridViewCellStyle4
        Me.GrdMat.Location = New System.Drawing.Point(12, 97)
        Me.GrdMat.Name = "GrdMat"
        Me.GrdMat.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.GrdMat.Size = New System.Drawing.Size(702, 234)
        Me.GrdMat.TabIndex = 0
        '
        'ColCat
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColCat.DefaultCellStyle = DataGridViewCellStyle5
        Me.ColCat.HeaderText = "Tipo di materiale"
        Me.ColCat.Name = "ColCat"
        Me.ColCat.ReadOnly = True
        Me.ColCat.Visible = False
        Me.ColCat.Width = 60
        '
        'Column1
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle6
        Me.Column1.HeaderText = "Descrizione"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 180
        '
        'Column2
        '
        Me.Column2.HeaderText = "Spessore [m]"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 60
        '
        'ColRho
        '
        Me.ColRho.HeaderText = "Densità [kg/m³]"
        Me.ColRho.Name = "ColRho"
        Me.ColRho.ReadOnly = True
        Me.ColRho.Width = 60
        '
        'ColLambda
        '
        Me.ColLambda.HeaderText = "Conduttività [W/mK]"
        Me.ColLambda.Name = "ColLambda"
        Me.ColLambda.ReadOnly = True
        Me.ColLambda.Width = 60
        '
        'ColMassa
        '
        Me.ColMassa.HeaderText = "Massa sup.[kg/m²]"
        Me.ColMassa.Name = "ColMassa"
        Me.ColMassa.ReadOnly = True
        Me.ColMassa.Visible = False
        Me.ColMassa.Width = 60
        '
        'ColR
        '
        Me.ColR.HeaderText = "Resistenza [m²K/W]"
        Me.ColR.Name = "ColR"
        Me.ColR.ReadOnly = True
        Me.ColR.Visible = False
        Me.ColR.Width = 60
        '
        'Column8
        '
        Me.Column8.HeaderText = "Cal.spec. [kcal/kgK]"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Width = 60
        '
        'Column7
        '
        Me.Column7.HeaderText = "Fattore res.vap."
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Width = 60
        '
        'Column3
        '
        Me.Column3.HeaderText = "Elimina"
        Me.Column3.Name = "Column3"
        Me.Column3.Width = 60
        '
        'GrpMat
        '
        Me.GrpMat.Controls.Add(Me.Label13)
        Me.GrpMat.Controls.Add(Me.BtnSalva)
        Me.GrpMat.Controls.Add(Me.Label16)
        Me.GrpMat.Controls.Add(Me.TxtCJ)
        Me.GrpMat.Controls.Add(Me.Label14)
        Me.GrpMat.Controls.Add(Me.TxtC)
        Me.GrpMat.Controls.Add(Me.Label15)
        Me.GrpMat.Controls.Add(Me.BtnElim)
        Me.GrpMat.Controls.Add(Me.TxtMu)
        Me.GrpMat.Controls.Add(Me.Label3)
        Me.GrpMat.Controls.Add(Me.TxtSpess)
        Me.GrpMat.Controls.Add(Me.Label2)
        Me.GrpMat.Controls.Add(Me.TxtDescr)
        Me.GrpMat.Controls.Add(Me.Label1)
        Me.GrpMat.Controls.Add(Me.PnlR)
        Me.GrpMat.Controls.Add(Me.PnlLambda)
        Me.GrpMat.ForeColor = System.Drawing.Color.Black
        Me.GrpMat.Location = New System.Drawing.Point(12, 354)
        Me.GrpMat.Name = "GrpMat"
        Me.GrpMat.Size = New System.Drawing.Size(702, 199)
        Me.GrpMat.TabIndex = 1
        Me.GrpMat.TabStop = False
        Me.GrpMat.Text = "Dati materiale"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(334, 101)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(102, 26)
        Me.Label13.TabIndex = 17
        Me.Label13.Text = "Fattore di resistenza al vapore"
        '
        'BtnSalva
        '
        Me.BtnSalva.Location = New System.Drawing.Point(184, 139)
        Me.BtnSalva.Name = "BtnSalva"
        Me.BtnSalva.Size = New System.Drawing.Size(80, 40)
        Me.BtnSalva.TabIndex = 26
        Me.BtnSalva.Text = "Salva"
        Me.BtnSalva.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(498, 162)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(39, 13)
        Me.Label16.TabIndex = 25
        Me.Label16.Text = "J/kg K"
        '
        'TxtCJ
        '
        Me.TxtCJ.Location = New System.Drawing.Point(442, 159)
        Me.TxtCJ.Name = "TxtCJ"
        Me.TxtCJ.Size = New System.Drawing.Size(50, 20)
        Me.TxtCJ.TabIndex = 24
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(498, 136)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(54, 13)
        Me.Label14.TabIndex = 22
        Me.Label14.Text = "kcal/kg K"
        '
        'TxtC
        '
        Me.TxtC.Location = New System.Drawing.Point(442, 133)
        Me.TxtC.Name = "TxtC"
        Me.TxtC.Size = New System.Drawing.Size(50, 20)
        Me.TxtC.TabIndex = 21
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(334, 133)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(92, 52)
        Me.Label15.TabIndex = 20
        Me.Label15.Text = "Calore specifico (inserire il valore in kcal/kg K oppure in J/kg K)"
        '
        'BtnElim
        '
        Me.BtnElim.Location = New System.Drawing.Point(602, 139)
        Me.BtnElim.Name = "BtnElim"
        Me.BtnElim.Size = New System.Drawing.Size(80, 40)
        Me.BtnElim.TabIndex = 27
        Me.BtnElim.Text = "Elimina"
        Me.BtnElim.UseVisualStyleBackColor = True
        '
        'TxtMu
        '
        Me.TxtMu.Location = New System.Drawing.Point(442, 107)
        Me.TxtMu.Name = "TxtMu"
        Me.TxtMu.Size = New System.Drawing.Size(50, 20)
        Me.TxtMu.TabIndex = 18
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(498, 30)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(15, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "m"
        '
        'TxtSpess
        '
        Me.TxtSpess.Location = New System.Drawing.Point(442, 27)
        Me.TxtSpess.Name = "TxtSpess"
        Me.TxtSpess.Size = New System.Drawing.Size(50, 20)
        Me.TxtSpess.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(334, 30)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Spessore"
        '
        'TxtDescr
        '
        Me.TxtDescr.Location = New System.Drawing.Point(14, 48)
        Me.TxtDescr.Multiline = True
        Me.TxtDescr.Name = "TxtDescr"
        Me.TxtDescr.Size = New System.Drawing.Size(250, 80)
        Me.TxtDescr.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Descrizione"
        '
        'PnlR
        '
        Me.PnlR.Controls.Add(Me.Label8)
        Me.PnlR.Controls.Add(Me.TxtR)
        Me.PnlR.Controls.Add(Me.Label9)
        Me.PnlR.Controls.Add(Me.Label4)
        Me.PnlR.Controls.Add(Me.TxtMassaSup)
        Me.PnlR.Controls.Add(Me.Label5)
        Me.PnlR.Location = New System.Drawing.Point(324, 49)
        Me.PnlR.Name = "PnlR"
        Me.PnlR.Size = New System.Drawing.Size(234, 53)
        Me.PnlR.TabIndex = 28
        Me.PnlR.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(174, 34)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 13)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "m²K/W"
        '
        'TxtR
        '
        Me.TxtR.Location = New System.Drawing.Point(118, 31)
        Me.TxtR.Name = "TxtR"
        Me.TxtR.Size = New System.Drawing.Size(50, 20)
        Me.TxtR.TabIndex = 12
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(10, 34)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(59, 13)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "Resistenza"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(174, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "kg/m²"
        '
        'TxtMassaSup
        '
        Me.TxtMassaSup.Location = New System.Drawing.Point(118, 5)
        Me.TxtMassaSup.Name = "TxtMassaSup"
        Me.TxtMassaSup.Size = New System.Drawing.Size(50, 20)
        Me.TxtMassaSup.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(91, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Massa supeficiale"
        '
        'PnlLambda
        '
        Me.PnlLambda.Controls.Add(Me.Label10)
        Me.PnlLambda.Controls.Add(Me.TxtLambda)
        Me.PnlLambda.Controls.Add(Me.Label11)
        Me.PnlLambda.Controls.Add(Me.Label6)
        Me.PnlLambda.Controls.Add(Me.TxtRho)
        Me.PnlLambda.Controls.Add(Me.Label7)
        Me.PnlLambda.Location = New System.Drawing.Point(324, 48)
        Me.PnlLambda.Name = "PnlLambda"
        Me.PnlLambda.Size = New System.Drawing.Size(372, 53)
        Me.PnlLambda.TabIndex = 27
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(175, 34)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(41, 13)
        Me.Label10.TabIndex = 16
        Me.Label10.Text = "W/m K"
        '
        'TxtLambda
        '
        Me.TxtLambda.Location = New System.Drawing.Point(118, 31)
        Me.TxtLambda.Name = "TxtLambda"
        Me.TxtLambda.Size = New System.Drawing.Size(50, 20)
        Me.TxtLambda.TabIndex = 15
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(11, 34)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(63, 13)
        Me.Label11.TabIndex = 14
        Me.Label11.Text = "Conduttività"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(175, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(35, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "kg/m³"
        '
        'TxtRho
        '
        Me.TxtRho.Location = New System.Drawing.Point(118, 5)
        Me.TxtRho.Name = "TxtRho"
        Me.TxtRho.Size = New System.Drawing.Size(50, 20)
        Me.TxtRho.TabIndex = 9
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(11, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(43, 13)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Densità"
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(634, 7)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(80, 40)
        Me.BtnOK.TabIndex = 28
        Me.BtnOK.Text = "Esci"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'CboCat
        '
        Me.CboCat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboCat.FormattingEnabled = True
        Me.CboCat.Items.AddRange(New Object() {"Tutti i materiali utente", "CLS - Calcestruzzi", "GOM - Gomme", "IMP - Impermeabilizzanti", "INT - Intonaci", "ISO - Isolanti", "LEG - Legni", "MET - Metalli", "MUR - Murature", "PAV - Pavimentazioni", "PLA - Plastiche", "ROC - Rocce", "SIG - Sigillanti", "SOL - Solai", "VAR - Materiali vari"})
        Me.CboCat.Location = New System.Drawing.Point(104, 18)
        Me.CboCat.Name = "CboCat"
        Me.CboCat.Size = New System.Drawing.Size(197, 21)
        Me.CboCat.TabIndex = 30
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 21)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(84, 13)
        Me.Label12.TabIndex = 29
        Me.Label12.Text = "Tipo di materiale"
        '
        'CboAziende
        '
        Me.CboAziende.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAziende.FormattingEnabled = True
        Me.CboAziende.Items.AddRange(New Object() {"Tutti le aziende"})
        Me.CboAziende.Location = New System.Drawing.Point(65, 10)
        Me.CboAziende.Name = "CboAziende"
        Me.CboAziende.Size = New System.Drawing.Size(239, 21)
        Me.CboAziende.TabIndex = 34
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(14, 13)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(34, 13)
        Me.Label17.TabIndex = 33
        Me.Label17.Text = "Fonte"
        '
        'PnlAziende
        '
        Me.PnlAziende.Controls.Add(Me.CboAziende)
        Me.PnlAziende.Controls.Add(Me.Label17)
        Me.PnlAziende.Location = New System.Drawing.Point(307, 7)
        Me.PnlAziende.Name = "PnlAziende"
        Me.PnlAziende.Size = New System.Drawing.Size(321, 40)
        Me.PnlAziende.TabIndex = 35
        '
        'BtnSucc
        '
        Me.BtnSucc.Enabled = False
        Me.BtnSucc.Location = New System.Drawing.Point(279, 55)
        Me.BtnSucc.Name = "BtnSucc"
        Me.BtnSucc.Size = New System.Drawing.Size(75, 23)
        Me.BtnSucc.TabIndex = 38
        Me.BtnSucc.Text = "successivi"
        Me.BtnSucc.UseVisualStyleBackColor = True
        '
        'BtnPrec
        '
        Me.BtnPrec.Enabled = False
        Me.BtnPrec.Location = New System.Drawing.Point(199, 55)
        Me.BtnPrec.Name = "BtnPrec"
        Me.BtnPrec.Size = New System.Drawing.Size(75, 23)
        Me.BtnPrec.TabIndex = 37
        Me.BtnPrec.Text = "precedenti"
        Me.BtnPrec.UseVisualStyleBackColor = True
        '
        'LblNrElem
        '
        Me.LblNrElem.AutoSize = True
        Me.LblNrElem.Location = New System.Drawing.Point(12, 60)
        Me.LblNrElem.Name = "LblNrElem"
        Me.LblNrElem.Size = New System.Drawing.Size(92, 13)
        Me.LblNrElem.TabIndex = 36
        Me.LblNrElem.Text = "0 elementi caricati"
        '
        'ChkSelTutto
        '
        Me.ChkSelTutto.AutoSize = True
        Me.ChkSelTutto.Location = New System.Drawing.Point(581, 68)
        Me.ChkSelTutto.Name = "ChkSelTutto"
        Me.ChkSelTutto.Size = New System.Drawing.Size(133, 30)
        Me.ChkSelTutto.TabIndex = 39
        Me.ChkSelTutto.Text = "Selezione/deseleziona" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "tutti per eliminazione"
        Me.ChkSelTutto.UseVisualStyleBackColor = True
        '
        'FrmArchMat
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(731, 567)
        Me.ControlBox = False
        Me.Controls.Add(Me.BtnSucc)
        Me.Controls.Add(Me.BtnPrec)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.LblNrElem)
        Me.Controls.Add(Me.PnlAziende)
        Me.Controls.Add(Me.CboCat)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.GrpMat)
        Me.Controls.Add(Me.GrdMat)
        Me.Controls.Add(Me.ChkSelTutto)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmArchMat"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Materiali utente"
        CType(Me.GrdMat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpMat.ResumeLayout(False)
        Me.GrpMat.PerformLayout()
        Me.PnlR.ResumeLayout(False)
        Me.PnlR.PerformLayout()
        Me.PnlLambda.ResumeLayout(False)
        Me.PnlLambda.PerformLayout()
        Me.PnlAziende.ResumeLayout(False)
        Me.PnlAziende.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GrdMat As System.Windows.Forms.DataGridView
    Friend WithEvents GrpMat As System.Windows.Forms.GroupBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TxtCJ As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TxtC As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TxtMu As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TxtLambda As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TxtR As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TxtRho As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TxtMassaSup As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TxtSpess As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TxtDescr As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnSalva As System.Windows.Forms.Button
    Friend WithEvents BtnElim As System.Windows.Forms.Button
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents CboCat As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents PnlR As System.Windows.Forms.Panel
    Friend WithEvents PnlLambda As System.Windows.Forms.Panel
    Friend WithEvents CboAziende As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents PnlAziende As System.Windows.Forms.Panel
    Friend WithEvents ColCat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColRho As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColLambda As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColMassa As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColR As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents BtnSucc As System.Windows.Forms.Button
    Friend WithEvents BtnPrec As System.Windows.Forms.Button
    Friend WithEvents LblNrElem As System.Windows.Forms.Label
    Friend WithEvents ChkSelTutto As System.Windows.Forms.CheckBox
End Class
