<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmImporta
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
        Me.grdImp = New System.Windows.Forms.DataGridView()
        Me.Column3 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cboImporta = New System.Windows.Forms.ComboBox()
        Me.btnImporta = New System.Windows.Forms.Button()
        Me.btnAnnulla = New System.Windows.Forms.Button()
        Me.btnDB = New System.Windows.Forms.Button()
        Me.btnSel = New System.Windows.Forms.Button()
        Me.btnDesel = New System.Windows.Forms.Button()
        Me.prgImporta = New System.Windows.Forms.ProgressBar()
        Me.BtnInterrompi = New System.Windows.Forms.Button()
        CType(Me.grdImp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdImp
        '
        Me.grdImp.AllowUserToAddRows = False
        Me.grdImp.AllowUserToDeleteRows = False
        Me.grdImp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grdImp.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.grdImp.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdImp.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grdImp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdImp.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column3, Me.Column1, Me.Column2})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdImp.DefaultCellStyle = DataGridViewCellStyle2
        Me.grdImp.Location = New System.Drawing.Point(26, 61)
        Me.grdImp.Name = "grdImp"
        Me.grdImp.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdImp.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.grdImp.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.grdImp.Size = New System.Drawing.Size(545, 365)
        Me.grdImp.TabIndex = 0
        '
        'Column3
        '
        Me.Column3.HeaderText = ""
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column3.Width = 50
        '
        'Column1
        '
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle4
        Me.Column1.HeaderText = "Tipo"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'Column2
        '
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column2.DefaultCellStyle = DataGridViewCellStyle5
        Me.Column2.HeaderText = "Descrizione"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 300
        '
        'cboImporta
        '
        Me.cboImporta.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboImporta.Enabled = False
        Me.cboImporta.FormattingEnabled = True
        Me.cboImporta.Items.AddRange(New Object() {"Materiali", "Elementi opachi"})
        Me.cboImporta.Location = New System.Drawing.Point(147, 31)
        Me.cboImporta.Name = "cboImporta"
        Me.cboImporta.Size = New System.Drawing.Size(301, 21)
        Me.cboImporta.TabIndex = 1
        Me.cboImporta.Visible = False
        '
        'btnImporta
        '
        Me.btnImporta.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnImporta.Enabled = False
        Me.btnImporta.Location = New System.Drawing.Point(26, 435)
        Me.btnImporta.Name = "btnImporta"
        Me.btnImporta.Size = New System.Drawing.Size(80, 40)
        Me.btnImporta.TabIndex = 2
        Me.btnImporta.Text = "Importa"
        Me.btnImporta.UseVisualStyleBackColor = True
        '
        'btnAnnulla
        '
        Me.btnAnnulla.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAnnulla.Location = New System.Drawing.Point(491, 12)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(80, 40)
        Me.btnAnnulla.TabIndex = 3
        Me.btnAnnulla.Text = "Esci"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        '
        'btnDB
        '
        Me.btnDB.Location = New System.Drawing.Point(26, 12)
        Me.btnDB.Name = "btnDB"
        Me.btnDB.Size = New System.Drawing.Size(80, 40)
        Me.btnDB.TabIndex = 4
        Me.btnDB.Text = "Seleziona database"
        Me.btnDB.UseVisualStyleBackColor = True
        '
        'btnSel
        '
        Me.btnSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSel.Location = New System.Drawing.Point(214, 435)
        Me.btnSel.Name = "btnSel"
        Me.btnSel.Size = New System.Drawing.Size(80, 40)
        Me.btnSel.TabIndex = 5
        Me.btnSel.Text = "Seleziona tutto"
        Me.btnSel.UseVisualStyleBackColor = True
        '
        'btnDesel
        '
        Me.btnDesel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDesel.Location = New System.Drawing.Point(300, 435)
        Me.btnDesel.Name = "btnDesel"
        Me.btnDesel.Size = New System.Drawing.Size(80, 40)
        Me.btnDesel.TabIndex = 6
        Me.btnDesel.Text = "Deseleziona tutto"
        Me.btnDesel.UseVisualStyleBackColor = True
        '
        'prgImporta
        '
        Me.prgImporta.Location = New System.Drawing.Point(26, 481)
        Me.prgImporta.Name = "prgImporta"
        Me.prgImporta.Size = New System.Drawing.Size(545, 23)
        Me.prgImporta.TabIndex = 7
        '
        'BtnInterrompi
        '
        Me.BtnInterrompi.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnInterrompi.Location = New System.Drawing.Point(491, 435)
        Me.BtnInterrompi.Name = "BtnInterrompi"
        Me.BtnInterrompi.Size = New System.Drawing.Size(80, 40)
        Me.BtnInterrompi.TabIndex = 8
        Me.BtnInterrompi.Text = "Annulla"
        Me.BtnInterrompi.UseVisualStyleBackColor = True
        '
        'FrmImporta
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(594, 516)
        Me.Controls.Add(Me.BtnInterrompi)
        Me.Controls.Add(Me.prgImporta)
        Me.Controls.Add(Me.btnDesel)
        Me.Controls.Add(Me.btnSel)
        Me.Controls.Add(Me.btnDB)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnImporta)
        Me.Controls.Add(Me.cboImporta)
        Me.Controls.Add(Me.grdImp)
        Me.Name = "FrmImporta"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Importazione"
        CType(Me.grdImp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdImp As Windows.Forms.DataGridView
    Friend WithEvents Column3 As Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column1 As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cboImporta As Windows.Forms.ComboBox
    Friend WithEvents btnImporta As Windows.Forms.Button
    Friend WithEvents btnAnnulla As Windows.Forms.Button
    Friend WithEvents btnDB As Windows.Forms.Button
    Friend WithEvents btnSel As Windows.Forms.Button
    Friend WithEvents btnDesel As Windows.Forms.Button
    Friend WithEvents prgImporta As Windows.Forms.ProgressBar
    Friend WithEvents BtnInterrompi As Windows.Forms.Button
End Class
