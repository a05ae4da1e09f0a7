''' <summary>
''' Notes on the floor data of a ground-contact bridge (UNI EN ISO 13370), shown from the
''' information button of the "Dati geometrici del pavimento" box in FrmDefPonte.
''' </summary>
Public Class FrmInfoContro

    Sub New()
        InitializeComponent()
        ColForm(Me, My.Resources.iris, applCol)
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        Me.Close()
        Me.Dispose()
    End Sub
End Class
