<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmParete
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtDescr = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboCat = New System.Windows.Forms.ComboBox()
        Me.GrpDati = New System.Windows.Forms.GroupBox()
        Me.RbtDato10351 = New System.Windows.Forms.RadioButton()
        Me.RbtDato10351n = New System.Windows.Forms.RadioButton()
        Me.RbtDato10355 = New System.Windows.Forms.RadioButton()
        Me.RbtDato10456 = New System.Windows.Forms.RadioButton()
        Me.RbtDato11552 = New System.Windows.Forms.RadioButton()
        Me.RbtDato6946 = New System.Windows.Forms.RadioButton()
        Me.rbtDatoUte = New System.Windows.Forms.RadioButton()
        Me.RbtDatoLett = New System.Windows.Forms.RadioButton()
        Me.RbtDatoAziende = New System.Windows.Forms.RadioButton()
        Me.CboAziende = New System.Windows.Forms.ComboBox()
        Me.BtnArch = New System.Windows.Forms.Button()
        Me.GrdMat = New System.Windows.Forms.DataGridView()
        Me.colCat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDescr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSpess = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRho = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLambda = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMassaSup = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMu = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRigDin = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LblNrElem = New System.Windows.Forms.Label()
        Me.BtnPrec = New System.Windows.Forms.Button()
        Me.BtnSucc = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxtSpess = New System.Windows.Forms.TextBox()
        Me.BtnAggiungi = New System.Windows.Forms.Button()
        Me.GrdStrati = New System.Windows.Forms.DataGridView()
        Me.colStrDescr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStrSpess = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStrLambda = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStrRes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BtnElimina = New System.Windows.Forms.Button()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.BtnAnnulla = New System.Windows.Forms.Button()
        Me.GrpDati.SuspendLayout()
        CType(Me.GrdMat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrdStrati, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Descrizione"
        '
        'TxtDescr
        '
        Me.TxtDescr.Location = New System.Drawing.Point(12, 28)
        Me.TxtDescr.Name = "TxtDescr"
        Me.TxtDescr.Size = New System.Drawing.Size(276, 20)
        Me.TxtDescr.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Tipo di materiale"
        '
        'cboCat
        '
        Me.cboCat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCat.FormattingEnabled = True
        Me.cboCat.Items.AddRange(New Object() {"CLS - Calcestruzzi", "GOM - Gomme", "IMP - Impermeabilizzanti", "INT - Intonaci", "ISO - Isolanti", "LEG - Legni", "MET - Metalli", "MUR - Murature", "PAV - Pavimentazioni", "PLA - Plastiche", "ROC - Rocce", "SIG - Sigillanti", "SOL - Solai", "VAR - Materiali vari"})
        Me.cboCat.Location = New System.Drawing.Point(12, 72)
        Me.cboCat.Name = "cboCat"
        Me.cboCat.Size = New System.Drawing.Size(276, 21)
        Me.cboCat.TabIndex = 3
        '
        'GrpDati
        '
        Me.GrpDati.Controls.Add(Me.RbtDato10351)
        Me.GrpDati.Controls.Add(Me.RbtDato10351n)
        Me.GrpDati.Controls.Add(Me.RbtDato10355)
        Me.GrpDati.Controls.Add(Me.RbtDato10456)
        Me.GrpDati.Controls.Add(Me.RbtDato11552)
        Me.GrpDati.Controls.Add(Me.RbtDato6946)
        Me.GrpDati.Controls.Add(Me.rbtDatoUte)
        Me.GrpDati.Controls.Add(Me.RbtDatoLett)
        Me.GrpDati.Controls.Add(Me.RbtDatoAziende)
        Me.GrpDati.Controls.Add(Me.CboAziende)
        Me.GrpDati.Location = New System.Drawing.Point(12, 100)
        Me.GrpDati.Name = "GrpDati"
        Me.GrpDati.Size = New System.Drawing.Size(276, 142)
        Me.GrpDati.TabIndex = 4
        Me.GrpDati.TabStop = False
        Me.GrpDati.Text = "Provenienza dei dati"
        '
        'RbtDato10351
        '
        Me.RbtDato10351.AutoSize = True
        Me.RbtDato10351.Enabled = False
        Me.RbtDato10351.Location = New System.Drawing.Point(5, 22)
        Me.RbtDato10351.Name = "RbtDato10351"
        Me.RbtDato10351.Size = New System.Drawing.Size(136, 17)
        Me.RbtDato10351.TabIndex = 0
        Me.RbtDato10351.Tag = "10351p2"
        Me.RbtDato10351.Text = "UNI 10351 - prosp.2"
        Me.RbtDato10351.UseVisualStyleBackColor = True
        '
        'RbtDato10351n
        '
        Me.RbtDato10351n.AutoSize = True
        Me.RbtDato10351n.Enabled = False
        Me.RbtDato10351n.Location = New System.Drawing.Point(141, 22)
        Me.RbtDato10351n.Name = "RbtDato10351n"
        Me.RbtDato10351n.Size = New System.Drawing.Size(148, 17)
        Me.RbtDato10351n.TabIndex = 1
        Me.RbtDato10351n.Tag = "10351pA"
        Me.RbtDato10351n.Text = "UNI 10351 - prosp.A.1"
        Me.RbtDato10351n.UseVisualStyleBackColor = True
        '
        'RbtDato10355
        '
        Me.RbtDato10355.AutoSize = True
        Me.RbtDato10355.Enabled = False
        Me.RbtDato10355.Location = New System.Drawing.Point(5, 45)
        Me.RbtDato10355.Name = "RbtDato10355"
        Me.RbtDato10355.Size = New System.Drawing.Size(76, 17)
        Me.RbtDato10355.TabIndex = 2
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
        Me.RbtDato10456.Size = New System.Drawing.Size(118, 17)
        Me.RbtDato10456.TabIndex = 3
        Me.RbtDato10456.Tag = "10456"
        Me.RbtDato10456.Text = "UNI EN ISO 10456"
        Me.RbtDato10456.UseVisualStyleBackColor = True
        '
        'RbtDato11552
        '
        Me.RbtDato11552.AutoSize = True
        Me.RbtDato11552.Enabled = False
        Me.RbtDato11552.Location = New System.Drawing.Point(5, 67)
        Me.RbtDato11552.Name = "RbtDato11552"
        Me.RbtDato11552.Size = New System.Drawing.Size(94, 17)
        Me.RbtDato11552.TabIndex = 4
        Me.RbtDato11552.Tag = "11552"
        Me.RbtDato11552.Text = "UNI TR 11552"
        Me.RbtDato11552.UseVisualStyleBackColor = True
        '
        'RbtDato6946
        '
        Me.RbtDato6946.AutoSize = True
        Me.RbtDato6946.Enabled = False
        Me.RbtDato6946.Location = New System.Drawing.Point(141, 67)
        Me.RbtDato6946.Name = "RbtDato6946"
        Me.RbtDato6946.Size = New System.Drawing.Size(112, 17)
        Me.RbtDato6946.TabIndex = 5
        Me.RbtDato6946.Tag = "6946"
        Me.RbtDato6946.Text = "UNI EN ISO 6946"
        Me.RbtDato6946.UseVisualStyleBackColor = True
        '
        'rbtDatoUte
        '
        Me.rbtDatoUte.AutoSize = True
        Me.rbtDatoUte.Enabled = False
        Me.rbtDatoUte.Location = New System.Drawing.Point(5, 89)
        Me.rbtDatoUte.Name = "rbtDatoUte"
        Me.rbtDatoUte.Size = New System.Drawing.Size(118, 17)
        Me.rbtDatoUte.TabIndex = 6
        Me.rbtDatoUte.Tag = "ute"
        Me.rbtDatoUte.Text = "Materiali utente"
        Me.rbtDatoUte.UseVisualStyleBackColor = True
        '
        'RbtDatoLett
        '
        Me.RbtDatoLett.AutoSize = True
        Me.RbtDatoLett.Enabled = False
        Me.RbtDatoLett.Location = New System.Drawing.Point(141, 89)
        Me.RbtDatoLett.Name = "RbtDatoLett"
        Me.RbtDatoLett.Size = New System.Drawing.Size(106, 17)
        Me.RbtDatoLett.TabIndex = 7
        Me.RbtDatoLett.Tag = "letteratura"
        Me.RbtDatoLett.Text = "da letteratura"
        Me.RbtDatoLett.UseVisualStyleBackColor = True
        '
        'RbtDatoAziende
        '
        Me.RbtDatoAziende.AutoSize = True
        Me.RbtDatoAziende.Enabled = False
        Me.RbtDatoAziende.Location = New System.Drawing.Point(5, 112)
        Me.RbtDatoAziende.Name = "RbtDatoAziende"
        Me.RbtDatoAziende.Size = New System.Drawing.Size(124, 17)
        Me.RbtDatoAziende.TabIndex = 8
        Me.RbtDatoAziende.Tag = "azienda"
        Me.RbtDatoAziende.Text = "Materiali aziende"
        Me.RbtDatoAziende.UseVisualStyleBackColor = True
        '
        'CboAziende
        '
        Me.CboAziende.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAziende.FormattingEnabled = True
        Me.CboAziende.Location = New System.Drawing.Point(138, 108)
        Me.CboAziende.Name = "CboAziende"
        Me.CboAziende.Size = New System.Drawing.Size(132, 21)
        Me.CboAziende.TabIndex = 9
        Me.CboAziende.Tag = "0"
        Me.CboAziende.Visible = False
        '
        'BtnArch
        '
        Me.BtnArch.Location = New System.Drawing.Point(12, 250)
        Me.BtnArch.Name = "BtnArch"
        Me.BtnArch.Size = New System.Drawing.Size(130, 30)
        Me.BtnArch.TabIndex = 5
        Me.BtnArch.Text = "Archivio materiali"
        Me.BtnArch.UseVisualStyleBackColor = True
        '
        'GrdMat
        '
        Me.GrdMat.AllowUserToAddRows = False
        Me.GrdMat.AllowUserToDeleteRows = False
        Me.GrdMat.AllowUserToResizeRows = False
        Me.GrdMat.BackgroundColor = System.Drawing.SystemColors.ControlDark
        Me.GrdMat.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GrdMat.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdMat.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colCat, Me.colDescr, Me.colSpess, Me.colRho, Me.colLambda, Me.colMassaSup, Me.colRes, Me.colC, Me.colMu, Me.colRigDin})
        Me.GrdMat.Location = New System.Drawing.Point(300, 12)
        Me.GrdMat.MultiSelect = False
        Me.GrdMat.Name = "GrdMat"
        Me.GrdMat.ReadOnly = True
        Me.GrdMat.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.GrdMat.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.GrdMat.Size = New System.Drawing.Size(620, 230)
        Me.GrdMat.TabIndex = 6
        '
        'colCat
        '
        Me.colCat.HeaderText = "Tipo"
        Me.colCat.Name = "colCat"
        Me.colCat.ReadOnly = True
        Me.colCat.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colCat.Visible = False
        Me.colCat.Width = 60
        '
        'colDescr
        '
        Me.colDescr.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colDescr.MinimumWidth = 100
        Me.colDescr.HeaderText = "Descrizione"
        Me.colDescr.Name = "colDescr"
        Me.colDescr.ReadOnly = True
        Me.colDescr.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colSpess
        '
        Me.colSpess.HeaderText = "Spessore [m]"
        Me.colSpess.Name = "colSpess"
        Me.colSpess.ReadOnly = True
        Me.colSpess.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colSpess.Width = 60
        '
        'colRho
        '
        Me.colRho.HeaderText = "Densità [kg/m³]"
        Me.colRho.Name = "colRho"
        Me.colRho.ReadOnly = True
        Me.colRho.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colRho.Width = 60
        '
        'colLambda
        '
        Me.colLambda.HeaderText = "Conduttività [W/mK]"
        Me.colLambda.Name = "colLambda"
        Me.colLambda.ReadOnly = True
        Me.colLambda.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colLambda.Width = 60
        '
        'colMassaSup
        '
        Me.colMassaSup.HeaderText = "Massa superficiale [kg/m²]"
        Me.colMassaSup.Name = "colMassaSup"
        Me.colMassaSup.ReadOnly = True
        Me.colMassaSup.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colMassaSup.Visible = False
        Me.colMassaSup.Width = 60
        '
        'colRes
        '
        Me.colRes.HeaderText = "Resistenza [m²K/W]"
        Me.colRes.Name = "colRes"
        Me.colRes.ReadOnly = True
        Me.colRes.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colRes.Visible = False
        Me.colRes.Width = 60
        '
        'colC
        '
        Me.colC.HeaderText = "Calore specifico [kcal/kgK]"
        Me.colC.Name = "colC"
        Me.colC.ReadOnly = True
        Me.colC.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colC.Width = 60
        '
        'colMu
        '
        Me.colMu.HeaderText = "Fattore resistenza vapore"
        Me.colMu.Name = "colMu"
        Me.colMu.ReadOnly = True
        Me.colMu.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colMu.Width = 60
        '
        'colRigDin
        '
        Me.colRigDin.HeaderText = "Rigidità dinamica"
        Me.colRigDin.Name = "colRigDin"
        Me.colRigDin.ReadOnly = True
        Me.colRigDin.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colRigDin.Visible = False
        Me.colRigDin.Width = 60
        '
        'LblNrElem
        '
        Me.LblNrElem.AutoSize = True
        Me.LblNrElem.Location = New System.Drawing.Point(300, 253)
        Me.LblNrElem.Name = "LblNrElem"
        Me.LblNrElem.Size = New System.Drawing.Size(0, 13)
        Me.LblNrElem.TabIndex = 7
        '
        'BtnPrec
        '
        Me.BtnPrec.Enabled = False
        Me.BtnPrec.Location = New System.Drawing.Point(765, 248)
        Me.BtnPrec.Name = "BtnPrec"
        Me.BtnPrec.Size = New System.Drawing.Size(75, 23)
        Me.BtnPrec.TabIndex = 8
        Me.BtnPrec.Text = "precedenti"
        Me.BtnPrec.UseVisualStyleBackColor = True
        '
        'BtnSucc
        '
        Me.BtnSucc.Enabled = False
        Me.BtnSucc.Location = New System.Drawing.Point(845, 248)
        Me.BtnSucc.Name = "BtnSucc"
        Me.BtnSucc.Size = New System.Drawing.Size(75, 23)
        Me.BtnSucc.TabIndex = 9
        Me.BtnSucc.Text = "successivi"
        Me.BtnSucc.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 292)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(127, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Spessore dello strato [m]"
        '
        'TxtSpess
        '
        Me.TxtSpess.Location = New System.Drawing.Point(140, 289)
        Me.TxtSpess.Name = "TxtSpess"
        Me.TxtSpess.Size = New System.Drawing.Size(70, 20)
        Me.TxtSpess.TabIndex = 11
        '
        'BtnAggiungi
        '
        Me.BtnAggiungi.Enabled = False
        Me.BtnAggiungi.Location = New System.Drawing.Point(220, 284)
        Me.BtnAggiungi.Name = "BtnAggiungi"
        Me.BtnAggiungi.Size = New System.Drawing.Size(110, 30)
        Me.BtnAggiungi.TabIndex = 12
        Me.BtnAggiungi.Text = "Aggiungi strato"
        Me.BtnAggiungi.UseVisualStyleBackColor = True
        '
        'GrdStrati
        '
        Me.GrdStrati.AllowUserToAddRows = False
        Me.GrdStrati.AllowUserToDeleteRows = False
        Me.GrdStrati.AllowUserToResizeRows = False
        Me.GrdStrati.BackgroundColor = System.Drawing.SystemColors.ControlDark
        Me.GrdStrati.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GrdStrati.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdStrati.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colStrDescr, Me.colStrSpess, Me.colStrLambda, Me.colStrRes})
        Me.GrdStrati.Location = New System.Drawing.Point(12, 322)
        Me.GrdStrati.MultiSelect = False
        Me.GrdStrati.Name = "GrdStrati"
        Me.GrdStrati.ReadOnly = True
        Me.GrdStrati.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.GrdStrati.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.GrdStrati.Size = New System.Drawing.Size(908, 180)
        Me.GrdStrati.TabIndex = 13
        '
        'colStrDescr
        '
        Me.colStrDescr.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colStrDescr.MinimumWidth = 100
        Me.colStrDescr.HeaderText = "Descrizione"
        Me.colStrDescr.Name = "colStrDescr"
        Me.colStrDescr.ReadOnly = True
        Me.colStrDescr.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colStrSpess
        '
        Me.colStrSpess.HeaderText = "Spessore [m]"
        Me.colStrSpess.Name = "colStrSpess"
        Me.colStrSpess.ReadOnly = True
        Me.colStrSpess.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colStrSpess.Width = 80
        '
        'colStrLambda
        '
        Me.colStrLambda.HeaderText = "Conduttività [W/mK]"
        Me.colStrLambda.Name = "colStrLambda"
        Me.colStrLambda.ReadOnly = True
        Me.colStrLambda.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colStrLambda.Width = 80
        '
        'colStrRes
        '
        Me.colStrRes.HeaderText = "Resistenza [m²K/W]"
        Me.colStrRes.Name = "colStrRes"
        Me.colStrRes.ReadOnly = True
        Me.colStrRes.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colStrRes.Width = 80
        '
        'BtnElimina
        '
        Me.BtnElimina.Location = New System.Drawing.Point(12, 512)
        Me.BtnElimina.Name = "BtnElimina"
        Me.BtnElimina.Size = New System.Drawing.Size(110, 30)
        Me.BtnElimina.TabIndex = 14
        Me.BtnElimina.Text = "Elimina strato"
        Me.BtnElimina.UseVisualStyleBackColor = True
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(754, 512)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(80, 40)
        Me.BtnOK.TabIndex = 15
        Me.BtnOK.Text = "Conferma"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'BtnAnnulla
        '
        Me.BtnAnnulla.Location = New System.Drawing.Point(840, 512)
        Me.BtnAnnulla.Name = "BtnAnnulla"
        Me.BtnAnnulla.Size = New System.Drawing.Size(80, 40)
        Me.BtnAnnulla.TabIndex = 16
        Me.BtnAnnulla.Text = "Annulla"
        Me.BtnAnnulla.UseVisualStyleBackColor = True
        '
        'FrmParete
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(932, 565)
        Me.ControlBox = False
        Me.Controls.Add(Me.BtnAnnulla)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.BtnElimina)
        Me.Controls.Add(Me.GrdStrati)
        Me.Controls.Add(Me.BtnAggiungi)
        Me.Controls.Add(Me.TxtSpess)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.BtnSucc)
        Me.Controls.Add(Me.BtnPrec)
        Me.Controls.Add(Me.LblNrElem)
        Me.Controls.Add(Me.GrdMat)
        Me.Controls.Add(Me.BtnArch)
        Me.Controls.Add(Me.GrpDati)
        Me.Controls.Add(Me.cboCat)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TxtDescr)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "FrmParete"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Crea struttura"
        Me.GrpDati.ResumeLayout(False)
        Me.GrpDati.PerformLayout()
        CType(Me.GrdMat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrdStrati, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtDescr As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents cboCat As System.Windows.Forms.ComboBox
    Friend WithEvents GrpDati As System.Windows.Forms.GroupBox
    Friend WithEvents RbtDato10351 As System.Windows.Forms.RadioButton
    Friend WithEvents RbtDato10351n As System.Windows.Forms.RadioButton
    Friend WithEvents RbtDato10355 As System.Windows.Forms.RadioButton
    Friend WithEvents RbtDato10456 As System.Windows.Forms.RadioButton
    Friend WithEvents RbtDato11552 As System.Windows.Forms.RadioButton
    Friend WithEvents RbtDato6946 As System.Windows.Forms.RadioButton
    Public WithEvents rbtDatoUte As System.Windows.Forms.RadioButton
    Friend WithEvents RbtDatoLett As System.Windows.Forms.RadioButton
    Friend WithEvents RbtDatoAziende As System.Windows.Forms.RadioButton
    Friend WithEvents CboAziende As System.Windows.Forms.ComboBox
    Friend WithEvents BtnArch As System.Windows.Forms.Button
    Friend WithEvents GrdMat As System.Windows.Forms.DataGridView
    Friend WithEvents colCat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDescr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSpess As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRho As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLambda As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMassaSup As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRes As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMu As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRigDin As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LblNrElem As System.Windows.Forms.Label
    Friend WithEvents BtnPrec As System.Windows.Forms.Button
    Friend WithEvents BtnSucc As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TxtSpess As System.Windows.Forms.TextBox
    Friend WithEvents BtnAggiungi As System.Windows.Forms.Button
    Friend WithEvents GrdStrati As System.Windows.Forms.DataGridView
    Friend WithEvents colStrDescr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStrSpess As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStrLambda As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStrRes As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BtnElimina As System.Windows.Forms.Button
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents BtnAnnulla As System.Windows.Forms.Button
End Class
