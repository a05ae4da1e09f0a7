''' <summary>
''' Name and version of the program, from the assembly information.
''' </summary>
Public Class FrmAbout

    Private Sub FrmAbout_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ColForm(Me, My.Resources.iris, applCol)
        Me.Text = "Informazioni su " & My.Application.Info.Title
        lblNome.Text = My.Application.Info.Title
        lblVersione.Text = "Versione " & My.Application.Info.Version.ToString
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        Me.Close()
    End Sub
End Class
