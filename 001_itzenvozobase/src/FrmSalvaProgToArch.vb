Public Class FrmSalvaProgToArch
    ''' <summary>
    ''' The answer, with the numbers of ZenvozoIO.Salva: Sì 1, Sì a tutti 2, No -1, No a tutti -2.
    ''' A negative answer means the element is not overwritten.
    ''' </summary>
    Public DR As ZenvozoIO.Salva = ZenvozoIO.Salva.Nessuna

    Private Sub BtnSi_Click(sender As Object, e As EventArgs) Handles BtnSi.Click
        DR = ZenvozoIO.Salva.Sì
        Me.Close()
    End Sub

    Private Sub BtnSiTutti_Click(sender As Object, e As EventArgs) Handles BtnSiTutti.Click
        DR = ZenvozoIO.Salva.SìTutti
        Me.Close()
    End Sub

    Private Sub BtnNo_Click(sender As Object, e As EventArgs) Handles BtnNo.Click
        DR = ZenvozoIO.Salva.No
        Me.Close()
    End Sub

    Private Sub BtnNoTutti_Click(sender As Object, e As EventArgs) Handles BtnNoTutti.Click
        DR = ZenvozoIO.Salva.NoTutti
        Me.Close()
    End Sub
End Class
