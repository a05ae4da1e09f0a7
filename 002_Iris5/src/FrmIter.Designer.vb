<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmIter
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
        Me.GrdIter = New System.Windows.Forms.DataGridView()
        Me.colNmat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFlusso = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDiff = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colL2d = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colVar = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BtnOK = New System.Windows.Forms.Button()
        CType(Me.GrdIter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GrdIter
        '
        Me.GrdIter.AllowUserToAddRows = False
        Me.GrdIter.AllowUserToDeleteRows = False
        Me.GrdIter.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GrdIter.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdIter.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colNmat, Me.colFlusso, Me.colDiff, Me.colL2d, Me.colVar})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GrdIter.DefaultCellStyle = DataGridViewCellStyle1
        Me.GrdIter.Location = New System.Drawing.Point(20, 20)
        Me.GrdIter.Name = "GrdIter"
        Me.GrdIter.ReadOnly = True
        Me.GrdIter.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.GrdIter.Size = New System.Drawing.Size(560, 250)
        Me.GrdIter.TabIndex = 0
        '
        'colNmat
        '
        Me.colNmat.HeaderText = "Numero di elementi"
        Me.colNmat.Name = "colNmat"
        Me.colNmat.ReadOnly = True
        Me.colNmat.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colNmat.Width = 90
        '
        'colFlusso
        '
        Me.colFlusso.HeaderText = "Flusso esterno + interno [W/m]"
        Me.colFlusso.Name = "colFlusso"
        Me.colFlusso.ReadOnly = True
        Me.colFlusso.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colFlusso.Width = 100
        '
        'colDiff
        '
        Me.colDiff.HeaderText = "Differenza tra flusso esterno e interno [W/m]"
        Me.colDiff.Name = "colDiff"
        Me.colDiff.ReadOnly = True
        Me.colDiff.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colDiff.Width = 110
        '
        'colL2d
        '
        Me.colL2d.HeaderText = "L2D [W/mK]"
        Me.colL2d.Name = "colL2d"
        Me.colL2d.ReadOnly = True
        Me.colL2d.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colL2d.Width = 90
        '
        'colVar
        '
        Me.colVar.HeaderText = "Variazione del flusso [%]"
        Me.colVar.Name = "colVar"
        Me.colVar.ReadOnly = True
        Me.colVar.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colVar.Width = 90
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(20, 280)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(560, 30)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Il reticolo viene infittito finché la variazione del flusso non supera l'1%, la differenza tra flusso esterno e interno non supera 0,0001 W/m e gli elementi sono almeno 500."
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(260, 318)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(80, 40)
        Me.BtnOK.TabIndex = 2
        Me.BtnOK.Text = "OK"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'FrmIter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 370)
        Me.ControlBox = False
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GrdIter)
        Me.Name = "FrmIter"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Iterazioni del calcolo"
        CType(Me.GrdIter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GrdIter As DataGridView
    Friend WithEvents colNmat As DataGridViewTextBoxColumn
    Friend WithEvents colFlusso As DataGridViewTextBoxColumn
    Friend WithEvents colDiff As DataGridViewTextBoxColumn
    Friend WithEvents colL2d As DataGridViewTextBoxColumn
    Friend WithEvents colVar As DataGridViewTextBoxColumn
    Friend WithEvents Label1 As Label
    Friend WithEvents BtnOK As Button
End Class
