<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSelRel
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
        Me.ClbPonti = New System.Windows.Forms.CheckedListBox()
        Me.BtnCrea = New System.Windows.Forms.Button()
        Me.BtnAnnulla = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(250, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Ponti termici da includere nella relazione"
        '
        'ClbPonti
        '
        Me.ClbPonti.CheckOnClick = True
        Me.ClbPonti.FormattingEnabled = True
        Me.ClbPonti.Location = New System.Drawing.Point(12, 32)
        Me.ClbPonti.Name = "ClbPonti"
        Me.ClbPonti.Size = New System.Drawing.Size(400, 214)
        Me.ClbPonti.TabIndex = 1
        '
        'BtnCrea
        '
        Me.BtnCrea.Location = New System.Drawing.Point(212, 258)
        Me.BtnCrea.Name = "BtnCrea"
        Me.BtnCrea.Size = New System.Drawing.Size(110, 25)
        Me.BtnCrea.TabIndex = 2
        Me.BtnCrea.Text = "Crea relazione"
        Me.BtnCrea.UseVisualStyleBackColor = True
        '
        'BtnAnnulla
        '
        Me.BtnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnAnnulla.Location = New System.Drawing.Point(328, 258)
        Me.BtnAnnulla.Name = "BtnAnnulla"
        Me.BtnAnnulla.Size = New System.Drawing.Size(84, 25)
        Me.BtnAnnulla.TabIndex = 3
        Me.BtnAnnulla.Text = "Annulla"
        Me.BtnAnnulla.UseVisualStyleBackColor = True
        '
        'FrmSelRel
        '
        Me.AcceptButton = Me.BtnCrea
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BtnAnnulla
        Me.ClientSize = New System.Drawing.Size(424, 295)
        Me.Controls.Add(Me.BtnAnnulla)
        Me.Controls.Add(Me.BtnCrea)
        Me.Controls.Add(Me.ClbPonti)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSelRel"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Relazione di calcolo"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ClbPonti As System.Windows.Forms.CheckedListBox
    Friend WithEvents BtnCrea As System.Windows.Forms.Button
    Friend WithEvents BtnAnnulla As System.Windows.Forms.Button
End Class
