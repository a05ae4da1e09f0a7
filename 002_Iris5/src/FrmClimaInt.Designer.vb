<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmClimaInt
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
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.grpMetodo = New System.Windows.Forms.GroupBox()
        Me.rbtClasse = New System.Windows.Forms.RadioButton()
        Me.rbtCost = New System.Windows.Forms.RadioButton()
        Me.rbtRicAria = New System.Windows.Forms.RadioButton()
        Me.grpDati = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtTint = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboClasse = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtPhiI = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtRicAria = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtG = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtVol = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.grdCond = New System.Windows.Forms.DataGridView()
        Me.colTi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colURi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grpRis = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblMese80 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lblFrsi = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lblMese100 = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMetodo.SuspendLayout()
        Me.grpDati.SuspendLayout()
        CType(Me.grdCond, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRis.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Indoor
        Me.PictureBox1.Location = New System.Drawing.Point(20, 20)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(50, 50)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 83
        Me.PictureBox1.TabStop = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(76, 45)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(224, 25)
        Me.Label9.TabIndex = 72
        Me.Label9.Text = "Dati climatici interni"
        '
        'grpMetodo
        '
        Me.grpMetodo.Controls.Add(Me.rbtClasse)
        Me.grpMetodo.Controls.Add(Me.rbtCost)
        Me.grpMetodo.Controls.Add(Me.rbtRicAria)
        Me.grpMetodo.Location = New System.Drawing.Point(81, 90)
        Me.grpMetodo.Name = "grpMetodo"
        Me.grpMetodo.Size = New System.Drawing.Size(500, 100)
        Me.grpMetodo.TabIndex = 0
        Me.grpMetodo.TabStop = False
        Me.grpMetodo.Text = "Metodo di calcolo delle condizioni interne (UNI EN ISO 13788)"
        '
        'rbtClasse
        '
        Me.rbtClasse.AutoSize = True
        Me.rbtClasse.Location = New System.Drawing.Point(15, 22)
        Me.rbtClasse.Name = "rbtClasse"
        Me.rbtClasse.Size = New System.Drawing.Size(226, 17)
        Me.rbtClasse.TabIndex = 0
        Me.rbtClasse.TabStop = True
        Me.rbtClasse.Tag = "0"
        Me.rbtClasse.Text = "Classe di concentrazione di vapore"
        Me.rbtClasse.UseVisualStyleBackColor = True
        '
        'rbtCost
        '
        Me.rbtCost.AutoSize = True
        Me.rbtCost.Location = New System.Drawing.Point(15, 46)
        Me.rbtCost.Name = "rbtCost"
        Me.rbtCost.Size = New System.Drawing.Size(330, 17)
        Me.rbtCost.TabIndex = 1
        Me.rbtCost.Tag = "1"
        Me.rbtCost.Text = "Temperatura interna e umidità interna relativa costanti"
        Me.rbtCost.UseVisualStyleBackColor = True
        '
        'rbtRicAria
        '
        Me.rbtRicAria.AutoSize = True
        Me.rbtRicAria.Location = New System.Drawing.Point(15, 70)
        Me.rbtRicAria.Name = "rbtRicAria"
        Me.rbtRicAria.Size = New System.Drawing.Size(290, 17)
        Me.rbtRicAria.TabIndex = 2
        Me.rbtRicAria.Tag = "2"
        Me.rbtRicAria.Text = "Ricambio d'aria e produzione di vapore"
        Me.rbtRicAria.UseVisualStyleBackColor = True
        '
        'grpDati
        '
        Me.grpDati.Controls.Add(Me.Label1)
        Me.grpDati.Controls.Add(Me.txtTint)
        Me.grpDati.Controls.Add(Me.Label2)
        Me.grpDati.Controls.Add(Me.Label3)
        Me.grpDati.Controls.Add(Me.cboClasse)
        Me.grpDati.Controls.Add(Me.Label4)
        Me.grpDati.Controls.Add(Me.txtPhiI)
        Me.grpDati.Controls.Add(Me.Label5)
        Me.grpDati.Controls.Add(Me.Label6)
        Me.grpDati.Controls.Add(Me.txtRicAria)
        Me.grpDati.Controls.Add(Me.Label7)
        Me.grpDati.Controls.Add(Me.Label8)
        Me.grpDati.Controls.Add(Me.txtG)
        Me.grpDati.Controls.Add(Me.Label10)
        Me.grpDati.Controls.Add(Me.Label11)
        Me.grpDati.Controls.Add(Me.txtVol)
        Me.grpDati.Controls.Add(Me.Label12)
        Me.grpDati.Location = New System.Drawing.Point(81, 200)
        Me.grpDati.Name = "grpDati"
        Me.grpDati.Size = New System.Drawing.Size(500, 190)
        Me.grpDati.TabIndex = 1
        Me.grpDati.TabStop = False
        Me.grpDati.Text = "Dati"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Temperatura interna"
        '
        'txtTint
        '
        Me.txtTint.Location = New System.Drawing.Point(170, 24)
        Me.txtTint.Name = "txtTint"
        Me.txtTint.Size = New System.Drawing.Size(60, 20)
        Me.txtTint.TabIndex = 1
        Me.txtTint.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(236, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(18, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "°C"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 57)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(140, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Classe di concentrazione"
        '
        'cboClasse
        '
        Me.cboClasse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboClasse.DropDownWidth = 600
        Me.cboClasse.FormattingEnabled = True
        Me.cboClasse.Location = New System.Drawing.Point(170, 54)
        Me.cboClasse.Name = "cboClasse"
        Me.cboClasse.Size = New System.Drawing.Size(310, 21)
        Me.cboClasse.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 87)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(130, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Umidità relativa interna"
        '
        'txtPhiI
        '
        Me.txtPhiI.Location = New System.Drawing.Point(170, 84)
        Me.txtPhiI.Name = "txtPhiI"
        Me.txtPhiI.Size = New System.Drawing.Size(60, 20)
        Me.txtPhiI.TabIndex = 6
        Me.txtPhiI.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(236, 87)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(15, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "%"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 117)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(86, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Ricambio d'aria"
        '
        'txtRicAria
        '
        Me.txtRicAria.Location = New System.Drawing.Point(170, 114)
        Me.txtRicAria.Name = "txtRicAria"
        Me.txtRicAria.Size = New System.Drawing.Size(60, 20)
        Me.txtRicAria.TabIndex = 9
        Me.txtRicAria.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(236, 117)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(34, 13)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "vol/h"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(15, 147)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(120, 13)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "Produzione di vapore"
        '
        'txtG
        '
        Me.txtG.Location = New System.Drawing.Point(170, 144)
        Me.txtG.Name = "txtG"
        Me.txtG.Size = New System.Drawing.Size(60, 20)
        Me.txtG.TabIndex = 12
        Me.txtG.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(236, 147)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(29, 13)
        Me.Label10.TabIndex = 13
        Me.Label10.Text = "kg/h"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(290, 147)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 13)
        Me.Label11.TabIndex = 14
        Me.Label11.Text = "Volume"
        '
        'txtVol
        '
        Me.txtVol.Location = New System.Drawing.Point(370, 144)
        Me.txtVol.Name = "txtVol"
        Me.txtVol.Size = New System.Drawing.Size(60, 20)
        Me.txtVol.TabIndex = 15
        Me.txtVol.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(436, 147)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(21, 13)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "m³"
        '
        'grdCond
        '
        Me.grdCond.AllowUserToAddRows = False
        Me.grdCond.AllowUserToDeleteRows = False
        Me.grdCond.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.grdCond.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdCond.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colTi, Me.colURi})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdCond.DefaultCellStyle = DataGridViewCellStyle1
        Me.grdCond.Location = New System.Drawing.Point(612, 90)
        Me.grdCond.Name = "grdCond"
        Me.grdCond.ReadOnly = True
        Me.grdCond.RowHeadersWidth = 100
        Me.grdCond.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.grdCond.Size = New System.Drawing.Size(260, 330)
        Me.grdCond.TabIndex = 2
        '
        'colTi
        '
        Me.colTi.HeaderText = "Temperatura interna [°C]"
        Me.colTi.Name = "colTi"
        Me.colTi.ReadOnly = True
        Me.colTi.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colTi.Width = 75
        '
        'colURi
        '
        Me.colURi.HeaderText = "Umidità relativa interna [%]"
        Me.colURi.Name = "colURi"
        Me.colURi.ReadOnly = True
        Me.colURi.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colURi.Width = 75
        '
        'grpRis
        '
        Me.grpRis.Controls.Add(Me.Label13)
        Me.grpRis.Controls.Add(Me.lblMese80)
        Me.grpRis.Controls.Add(Me.Label14)
        Me.grpRis.Controls.Add(Me.lblFrsi)
        Me.grpRis.Controls.Add(Me.Label15)
        Me.grpRis.Controls.Add(Me.lblMese100)
        Me.grpRis.Location = New System.Drawing.Point(81, 400)
        Me.grpRis.Name = "grpRis"
        Me.grpRis.Size = New System.Drawing.Size(500, 110)
        Me.grpRis.TabIndex = 3
        Me.grpRis.TabStop = False
        Me.grpRis.Text = "Mesi critici"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(15, 27)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(250, 13)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Mese critico per la formazione di muffa (80%)"
        '
        'lblMese80
        '
        Me.lblMese80.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMese80.Location = New System.Drawing.Point(330, 23)
        Me.lblMese80.Name = "lblMese80"
        Me.lblMese80.Size = New System.Drawing.Size(100, 20)
        Me.lblMese80.TabIndex = 1
        Me.lblMese80.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(15, 53)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(250, 13)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Fattore di temperatura di progetto fRsi,max (80%)"
        '
        'lblFrsi
        '
        Me.lblFrsi.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFrsi.Location = New System.Drawing.Point(330, 49)
        Me.lblFrsi.Name = "lblFrsi"
        Me.lblFrsi.Size = New System.Drawing.Size(100, 20)
        Me.lblFrsi.TabIndex = 3
        Me.lblFrsi.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(15, 79)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(260, 13)
        Me.Label15.TabIndex = 4
        Me.Label15.Text = "Mese critico per la condensa superficiale (100%)"
        '
        'lblMese100
        '
        Me.lblMese100.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMese100.Location = New System.Drawing.Point(330, 75)
        Me.lblMese100.Name = "lblMese100"
        Me.lblMese100.Size = New System.Drawing.Size(100, 20)
        Me.lblMese100.TabIndex = 5
        Me.lblMese100.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FrmClimaInt
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1280, 878)
        Me.ControlBox = False
        Me.Controls.Add(Me.grpRis)
        Me.Controls.Add(Me.grdCond)
        Me.Controls.Add(Me.grpDati)
        Me.Controls.Add(Me.grpMetodo)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "FrmClimaInt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dati climatici interni"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMetodo.ResumeLayout(False)
        Me.grpMetodo.PerformLayout()
        Me.grpDati.ResumeLayout(False)
        Me.grpDati.PerformLayout()
        CType(Me.grdCond, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRis.ResumeLayout(False)
        Me.grpRis.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label9 As Label
    Friend WithEvents grpMetodo As GroupBox
    Friend WithEvents rbtClasse As RadioButton
    Friend WithEvents rbtCost As RadioButton
    Friend WithEvents rbtRicAria As RadioButton
    Friend WithEvents grpDati As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents txtTint As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents cboClasse As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txtPhiI As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents txtRicAria As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents txtG As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents txtVol As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents grdCond As DataGridView
    Friend WithEvents colTi As DataGridViewTextBoxColumn
    Friend WithEvents colURi As DataGridViewTextBoxColumn
    Friend WithEvents grpRis As GroupBox
    Friend WithEvents Label13 As Label
    Friend WithEvents lblMese80 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents lblFrsi As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents lblMese100 As Label
End Class
