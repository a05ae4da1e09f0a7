<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmInfoContro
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
        Me.PicControterra = New System.Windows.Forms.PictureBox()
        Me.PicVespaio = New System.Windows.Forms.PictureBox()
        Me.PicNota = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.BtnOK = New System.Windows.Forms.Button()
        CType(Me.PicControterra, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicVespaio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicNota, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PicControterra
        '
        Me.PicControterra.Image = My.Resources.Resources.controterra
        Me.PicControterra.Location = New System.Drawing.Point(20, 40)
        Me.PicControterra.Name = "PicControterra"
        Me.PicControterra.Size = New System.Drawing.Size(350, 230)
        Me.PicControterra.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PicControterra.TabIndex = 0
        Me.PicControterra.TabStop = False
        '
        'PicVespaio
        '
        Me.PicVespaio.Image = My.Resources.Resources.vespaio
        Me.PicVespaio.Location = New System.Drawing.Point(390, 40)
        Me.PicVespaio.Name = "PicVespaio"
        Me.PicVespaio.Size = New System.Drawing.Size(350, 230)
        Me.PicVespaio.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PicVespaio.TabIndex = 1
        Me.PicVespaio.TabStop = False
        '
        'PicNota
        '
        Me.PicNota.Image = My.Resources.Resources.controterra_nota
        Me.PicNota.Location = New System.Drawing.Point(20, 280)
        Me.PicNota.Name = "PicNota"
        Me.PicNota.Size = New System.Drawing.Size(720, 150)
        Me.PicNota.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PicNota.TabIndex = 2
        Me.PicNota.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(180, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Pavimento controterra"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(390, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(180, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Pavimento su vespaio aerato"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(20, 440)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(720, 80)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Area: superficie del pavimento A [m²]." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "Perimetro: perimetro esposto P [m], lunghezza delle pareti che separano il pavimento dall'esterno." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "Dimensione caratteristica B = A / (0,5 P)." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "Spessore equivalente dt = w + λ / U: spessore medio delle pareti perimetrali più la conduttività del terreno divisa per la trasmittanza del pavimento (UNI EN ISO 13370)."
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(340, 528)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(80, 40)
        Me.BtnOK.TabIndex = 6
        Me.BtnOK.Text = "OK"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'FrmInfoContro
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(760, 580)
        Me.ControlBox = False
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PicNota)
        Me.Controls.Add(Me.PicVespaio)
        Me.Controls.Add(Me.PicControterra)
        Me.Name = "FrmInfoContro"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dati del pavimento controterra"
        CType(Me.PicControterra, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicVespaio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicNota, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PicControterra As PictureBox
    Friend WithEvents PicVespaio As PictureBox
    Friend WithEvents PicNota As PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents BtnOK As Button
End Class
