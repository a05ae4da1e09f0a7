<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPonti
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPonti))
        Me.GrdPonti = New System.Windows.Forms.DataGridView()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.colMod = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.colDupl = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.colElim = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.BtnAgg = New System.Windows.Forms.Button()
        Me.BtnArch = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.BtnGiu = New System.Windows.Forms.Button()
        Me.BtnSu = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.BtnXML = New System.Windows.Forms.Button()
        CType(Me.GrdPonti, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GrdPonti
        '
        Me.GrdPonti.AllowUserToAddRows = False
        Me.GrdPonti.AllowUserToDeleteRows = False
        Me.GrdPonti.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GrdPonti.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.GrdPonti.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GrdPonti.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdPonti.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column7, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.colMod, Me.colDupl, Me.colElim, Me.Column1})
        Me.GrdPonti.Location = New System.Drawing.Point(54, 136)
        Me.GrdPonti.Name = "GrdPonti"
        Me.GrdPonti.ReadOnly = True
        Me.GrdPonti.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.GrdPonti.Size = New System.Drawing.Size(1024, 743)
        Me.GrdPonti.TabIndex = 62
        '
        'Column7
        '
        Me.Column7.HeaderText = "Tipo"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Width = 50
        '
        'Column2
        '
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column2.DefaultCellStyle = DataGridViewCellStyle1
        Me.Column2.HeaderText = "Descrizione"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 250
        '
        'Column3
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column3.DefaultCellStyle = DataGridViewCellStyle2
        Me.Column3.HeaderText = "Trasmittanza lineare interna Ψi [W/mK] "
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 82
        '
        'Column4
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column4.DefaultCellStyle = DataGridViewCellStyle3
        Me.Column4.HeaderText = "Trasmittanza lineare esterna Ψe [W/mK] "
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Width = 82
        '
        'Column5
        '
        Me.Column5.HeaderText = "Rischio condensa"
        Me.Column5.Image = My.Resources.Resources.blank
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Width = 60
        '
        'Column6
        '
        Me.Column6.HeaderText = "Rischio muffa"
        Me.Column6.Image = My.Resources.Resources.blank
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 60
        '
        'colMod
        '
        Me.colMod.HeaderText = ""
        Me.colMod.Name = "colMod"
        Me.colMod.ReadOnly = True
        Me.colMod.Width = 80
        '
        'colDupl
        '
        Me.colDupl.HeaderText = ""
        Me.colDupl.Name = "colDupl"
        Me.colDupl.ReadOnly = True
        Me.colDupl.Width = 80
        '
        'colElim
        '
        Me.colElim.HeaderText = ""
        Me.colElim.Name = "colElim"
        Me.colElim.ReadOnly = True
        Me.colElim.Width = 80
        '
        'Column1
        '
        Me.Column1.HeaderText = "Salva nell'archivio locale"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column1.Width = 80
        '
        'BtnAgg
        '
        Me.BtnAgg.Location = New System.Drawing.Point(81, 84)
        Me.BtnAgg.Name = "BtnAgg"
        Me.BtnAgg.Size = New System.Drawing.Size(80, 40)
        Me.BtnAgg.TabIndex = 63
        Me.BtnAgg.Text = "Aggiungi nuovo"
        Me.BtnAgg.UseVisualStyleBackColor = True
        '
        'BtnArch
        '
        Me.BtnArch.Location = New System.Drawing.Point(168, 84)
        Me.BtnArch.Name = "BtnArch"
        Me.BtnArch.Size = New System.Drawing.Size(80, 40)
        Me.BtnArch.TabIndex = 64
        Me.BtnArch.Text = "Aggiungi da archivio"
        Me.BtnArch.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(76, 45)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(259, 25)
        Me.Label9.TabIndex = 72
        Me.Label9.Text = "Elenco dei ponti termici"
        '
        'BtnGiu
        '
        Me.BtnGiu.Enabled = False
        Me.BtnGiu.Image = My.Resources.Resources.frecciaGiu
        Me.BtnGiu.Location = New System.Drawing.Point(20, 233)
        Me.BtnGiu.Name = "BtnGiu"
        Me.BtnGiu.Size = New System.Drawing.Size(28, 25)
        Me.BtnGiu.TabIndex = 74
        Me.BtnGiu.UseVisualStyleBackColor = True
        '
        'BtnSu
        '
        Me.BtnSu.Enabled = False
        Me.BtnSu.Image = My.Resources.Resources.frecciaSu
        Me.BtnSu.Location = New System.Drawing.Point(20, 202)
        Me.BtnSu.Name = "BtnSu"
        Me.BtnSu.Size = New System.Drawing.Size(28, 25)
        Me.BtnSu.TabIndex = 73
        Me.BtnSu.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Elenco
        Me.PictureBox1.Location = New System.Drawing.Point(20, 20)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(50, 50)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 83
        Me.PictureBox1.TabStop = False
        '
        'BtnXML
        '
        Me.BtnXML.Location = New System.Drawing.Point(255, 84)
        Me.BtnXML.Name = "BtnXML"
        Me.BtnXML.Size = New System.Drawing.Size(80, 40)
        Me.BtnXML.TabIndex = 84
        Me.BtnXML.Text = "Importa da XML"
        Me.BtnXML.UseVisualStyleBackColor = True
        '
        'FrmPonti
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1280, 878)
        Me.ControlBox = False
        Me.Controls.Add(Me.BtnXML)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.BtnGiu)
        Me.Controls.Add(Me.BtnSu)
        Me.Controls.Add(Me.BtnAgg)
        Me.Controls.Add(Me.GrdPonti)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.BtnArch)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmPonti"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ponti termici"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.GrdPonti, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GrdPonti As DataGridView
    Friend WithEvents BtnAgg As Button
    Friend WithEvents BtnArch As Button
    Friend WithEvents Label9 As Label
    Friend WithEvents BtnGiu As Button
    Friend WithEvents BtnSu As Button
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents BtnXML As Button
    Friend WithEvents Column7 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewImageColumn
    Friend WithEvents Column6 As DataGridViewImageColumn
    Friend WithEvents colMod As DataGridViewButtonColumn
    Friend WithEvents colDupl As DataGridViewButtonColumn
    Friend WithEvents colElim As DataGridViewButtonColumn
    Friend WithEvents Column1 As DataGridViewButtonColumn
End Class
