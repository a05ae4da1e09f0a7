<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmApriPar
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboOrient = New System.Windows.Forms.ComboBox()
        Me.GrpDb = New System.Windows.Forms.GroupBox()
        Me.RbtDbUte = New System.Windows.Forms.RadioButton()
        Me.RbtDb11552 = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtFiltro = New System.Windows.Forms.TextBox()
        Me.btnPrec = New System.Windows.Forms.Button()
        Me.btnSucc = New System.Windows.Forms.Button()
        Me.lblNrElem = New System.Windows.Forms.Label()
        Me.GrdPar = New System.Windows.Forms.DataGridView()
        Me.descr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.spess = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.massaSup = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.U = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ChkStrutt12 = New System.Windows.Forms.CheckBox()
        Me.ChkStrutt34 = New System.Windows.Forms.CheckBox()
        Me.BtnApri = New System.Windows.Forms.Button()
        Me.BtnAnnulla = New System.Windows.Forms.Button()
        Me.GrpDb.SuspendLayout()
        CType(Me.GrdPar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(83, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Tipo di struttura"
        '
        'cboOrient
        '
        Me.cboOrient.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOrient.FormattingEnabled = True
        Me.cboOrient.Items.AddRange(New Object() {"Strutture orizzontali (solai, coperture)", "Strutture verticali (pareti)", "Pavimenti (flusso verso il basso)"})
        Me.cboOrient.Location = New System.Drawing.Point(20, 21)
        Me.cboOrient.Name = "cboOrient"
        Me.cboOrient.Size = New System.Drawing.Size(250, 21)
        Me.cboOrient.TabIndex = 1
        '
        'GrpDb
        '
        Me.GrpDb.Controls.Add(Me.RbtDbUte)
        Me.GrpDb.Controls.Add(Me.RbtDb11552)
        Me.GrpDb.Location = New System.Drawing.Point(290, 5)
        Me.GrpDb.Name = "GrpDb"
        Me.GrpDb.Size = New System.Drawing.Size(290, 42)
        Me.GrpDb.TabIndex = 2
        Me.GrpDb.TabStop = False
        Me.GrpDb.Text = "Archivio"
        '
        'RbtDbUte
        '
        Me.RbtDbUte.AutoSize = True
        Me.RbtDbUte.Location = New System.Drawing.Point(140, 17)
        Me.RbtDbUte.Name = "RbtDbUte"
        Me.RbtDbUte.Size = New System.Drawing.Size(99, 17)
        Me.RbtDbUte.TabIndex = 1
        Me.RbtDbUte.Text = "Strutture utente"
        Me.RbtDbUte.UseVisualStyleBackColor = True
        '
        'RbtDb11552
        '
        Me.RbtDb11552.AutoSize = True
        Me.RbtDb11552.Checked = True
        Me.RbtDb11552.Location = New System.Drawing.Point(10, 17)
        Me.RbtDb11552.Name = "RbtDb11552"
        Me.RbtDb11552.Size = New System.Drawing.Size(95, 17)
        Me.RbtDb11552.TabIndex = 0
        Me.RbtDb11552.TabStop = True
        Me.RbtDb11552.Text = "UNI/TR 11552"
        Me.RbtDb11552.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 50)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Cerca"
        '
        'TxtFiltro
        '
        Me.TxtFiltro.Location = New System.Drawing.Point(20, 66)
        Me.TxtFiltro.Name = "TxtFiltro"
        Me.TxtFiltro.Size = New System.Drawing.Size(250, 20)
        Me.TxtFiltro.TabIndex = 4
        '
        'btnPrec
        '
        Me.btnPrec.Enabled = False
        Me.btnPrec.Location = New System.Drawing.Point(425, 64)
        Me.btnPrec.Name = "btnPrec"
        Me.btnPrec.Size = New System.Drawing.Size(75, 23)
        Me.btnPrec.TabIndex = 6
        Me.btnPrec.Text = "precedenti"
        Me.btnPrec.UseVisualStyleBackColor = True
        '
        'btnSucc
        '
        Me.btnSucc.Enabled = False
        Me.btnSucc.Location = New System.Drawing.Point(505, 64)
        Me.btnSucc.Name = "btnSucc"
        Me.btnSucc.Size = New System.Drawing.Size(75, 23)
        Me.btnSucc.TabIndex = 7
        Me.btnSucc.Text = "successivi"
        Me.btnSucc.UseVisualStyleBackColor = True
        '
        'lblNrElem
        '
        Me.lblNrElem.AutoSize = True
        Me.lblNrElem.Location = New System.Drawing.Point(290, 69)
        Me.lblNrElem.Name = "lblNrElem"
        Me.lblNrElem.Size = New System.Drawing.Size(0, 13)
        Me.lblNrElem.TabIndex = 5
        '
        'GrdPar
        '
        Me.GrdPar.AllowUserToAddRows = False
        Me.GrdPar.AllowUserToDeleteRows = False
        Me.GrdPar.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.GrdPar.BackgroundColor = System.Drawing.SystemColors.ControlDark
        Me.GrdPar.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GrdPar.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdPar.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.descr, Me.spess, Me.massaSup, Me.U})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GrdPar.DefaultCellStyle = DataGridViewCellStyle1
        Me.GrdPar.Location = New System.Drawing.Point(20, 95)
        Me.GrdPar.MultiSelect = False
        Me.GrdPar.Name = "GrdPar"
        Me.GrdPar.ReadOnly = True
        Me.GrdPar.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.GrdPar.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.GrdPar.Size = New System.Drawing.Size(560, 300)
        Me.GrdPar.TabIndex = 8
        '
        'descr
        '
        Me.descr.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.descr.HeaderText = "Descrizione"
        Me.descr.MinimumWidth = 100
        Me.descr.Name = "descr"
        Me.descr.ReadOnly = True
        '
        'spess
        '
        Me.spess.HeaderText = "Spessore [m]"
        Me.spess.Name = "spess"
        Me.spess.ReadOnly = True
        Me.spess.Width = 70
        '
        'massaSup
        '
        Me.massaSup.HeaderText = "Massa superficiale [kg/m²]"
        Me.massaSup.Name = "massaSup"
        Me.massaSup.ReadOnly = True
        Me.massaSup.Width = 80
        '
        'U
        '
        Me.U.HeaderText = "Trasmittanza [W/m²K]"
        Me.U.Name = "U"
        Me.U.ReadOnly = True
        Me.U.Width = 80
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 410)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Assegna a:"
        '
        'ChkStrutt12
        '
        Me.ChkStrutt12.AutoSize = True
        Me.ChkStrutt12.Checked = True
        Me.ChkStrutt12.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkStrutt12.Location = New System.Drawing.Point(20, 428)
        Me.ChkStrutt12.Name = "ChkStrutt12"
        Me.ChkStrutt12.Size = New System.Drawing.Size(76, 17)
        Me.ChkStrutt12.TabIndex = 10
        Me.ChkStrutt12.Text = "Struttura 1"
        Me.ChkStrutt12.UseVisualStyleBackColor = True
        '
        'ChkStrutt34
        '
        Me.ChkStrutt34.AutoSize = True
        Me.ChkStrutt34.Checked = True
        Me.ChkStrutt34.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkStrutt34.Location = New System.Drawing.Point(110, 428)
        Me.ChkStrutt34.Name = "ChkStrutt34"
        Me.ChkStrutt34.Size = New System.Drawing.Size(76, 17)
        Me.ChkStrutt34.TabIndex = 11
        Me.ChkStrutt34.Text = "Struttura 3"
        Me.ChkStrutt34.UseVisualStyleBackColor = True
        '
        'BtnApri
        '
        Me.BtnApri.Enabled = False
        Me.BtnApri.Location = New System.Drawing.Point(414, 410)
        Me.BtnApri.Name = "BtnApri"
        Me.BtnApri.Size = New System.Drawing.Size(80, 40)
        Me.BtnApri.TabIndex = 12
        Me.BtnApri.Text = "Apri"
        Me.BtnApri.UseVisualStyleBackColor = True
        '
        'BtnAnnulla
        '
        Me.BtnAnnulla.Location = New System.Drawing.Point(500, 410)
        Me.BtnAnnulla.Name = "BtnAnnulla"
        Me.BtnAnnulla.Size = New System.Drawing.Size(80, 40)
        Me.BtnAnnulla.TabIndex = 13
        Me.BtnAnnulla.Text = "Annulla"
        Me.BtnAnnulla.UseVisualStyleBackColor = True
        '
        'FrmApriPar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(600, 465)
        Me.ControlBox = False
        Me.Controls.Add(Me.BtnAnnulla)
        Me.Controls.Add(Me.BtnApri)
        Me.Controls.Add(Me.ChkStrutt34)
        Me.Controls.Add(Me.ChkStrutt12)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.GrdPar)
        Me.Controls.Add(Me.lblNrElem)
        Me.Controls.Add(Me.btnSucc)
        Me.Controls.Add(Me.btnPrec)
        Me.Controls.Add(Me.TxtFiltro)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GrpDb)
        Me.Controls.Add(Me.cboOrient)
        Me.Controls.Add(Me.Label2)
        Me.Name = "FrmApriPar"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Apri struttura da archivio"
        Me.GrpDb.ResumeLayout(False)
        Me.GrpDb.PerformLayout()
        CType(Me.GrdPar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents cboOrient As System.Windows.Forms.ComboBox
    Friend WithEvents GrpDb As System.Windows.Forms.GroupBox
    Friend WithEvents RbtDbUte As System.Windows.Forms.RadioButton
    Friend WithEvents RbtDb11552 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtFiltro As System.Windows.Forms.TextBox
    Friend WithEvents btnPrec As System.Windows.Forms.Button
    Friend WithEvents btnSucc As System.Windows.Forms.Button
    Friend WithEvents lblNrElem As System.Windows.Forms.Label
    Friend WithEvents GrdPar As System.Windows.Forms.DataGridView
    Friend WithEvents descr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents spess As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents massaSup As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents U As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents ChkStrutt12 As System.Windows.Forms.CheckBox
    Public WithEvents ChkStrutt34 As System.Windows.Forms.CheckBox
    Friend WithEvents BtnApri As System.Windows.Forms.Button
    Friend WithEvents BtnAnnulla As System.Windows.Forms.Button
End Class
