<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSalvaProgToArch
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
        Me.lblSalva = New System.Windows.Forms.Label()
        Me.BtnSi = New System.Windows.Forms.Button()
        Me.BtnSiTutti = New System.Windows.Forms.Button()
        Me.BtnNo = New System.Windows.Forms.Button()
        Me.BtnNoTutti = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblSalva
        '
        Me.lblSalva.Location = New System.Drawing.Point(20, 20)
        Me.lblSalva.Name = "lblSalva"
        Me.lblSalva.Size = New System.Drawing.Size(380, 50)
        Me.lblSalva.TabIndex = 0
        Me.lblSalva.Text = "Elemento già presente. Sovrascrivere?"
        '
        'BtnSi
        '
        Me.BtnSi.Location = New System.Drawing.Point(20, 85)
        Me.BtnSi.Name = "BtnSi"
        Me.BtnSi.Size = New System.Drawing.Size(89, 40)
        Me.BtnSi.TabIndex = 1
        Me.BtnSi.Text = "Sì"
        Me.BtnSi.UseVisualStyleBackColor = True
        '
        'BtnSiTutti
        '
        Me.BtnSiTutti.Location = New System.Drawing.Point(117, 85)
        Me.BtnSiTutti.Name = "BtnSiTutti"
        Me.BtnSiTutti.Size = New System.Drawing.Size(89, 40)
        Me.BtnSiTutti.TabIndex = 2
        Me.BtnSiTutti.Text = "Sì a tutti"
        Me.BtnSiTutti.UseVisualStyleBackColor = True
        '
        'BtnNo
        '
        Me.BtnNo.Location = New System.Drawing.Point(214, 85)
        Me.BtnNo.Name = "BtnNo"
        Me.BtnNo.Size = New System.Drawing.Size(89, 40)
        Me.BtnNo.TabIndex = 3
        Me.BtnNo.Text = "No"
        Me.BtnNo.UseVisualStyleBackColor = True
        '
        'BtnNoTutti
        '
        Me.BtnNoTutti.Location = New System.Drawing.Point(311, 85)
        Me.BtnNoTutti.Name = "BtnNoTutti"
        Me.BtnNoTutti.Size = New System.Drawing.Size(89, 40)
        Me.BtnNoTutti.TabIndex = 4
        Me.BtnNoTutti.Text = "No a tutti"
        Me.BtnNoTutti.UseVisualStyleBackColor = True
        '
        'FrmSalvaProgToArch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(420, 145)
        Me.ControlBox = False
        Me.Controls.Add(Me.BtnNoTutti)
        Me.Controls.Add(Me.BtnNo)
        Me.Controls.Add(Me.BtnSiTutti)
        Me.Controls.Add(Me.BtnSi)
        Me.Controls.Add(Me.lblSalva)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "FrmSalvaProgToArch"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Salva in archivio"
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents lblSalva As System.Windows.Forms.Label
    Friend WithEvents BtnSi As System.Windows.Forms.Button
    Friend WithEvents BtnSiTutti As System.Windows.Forms.Button
    Friend WithEvents BtnNo As System.Windows.Forms.Button
    Friend WithEvents BtnNoTutti As System.Windows.Forms.Button
End Class
