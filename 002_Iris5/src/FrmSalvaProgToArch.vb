Public Class FrmSalvaProgToArch
    ''' <summary>
    ''' The answer as the number SalvaArch passes on: Sì 1, Sì a tutti 2, No -1, No a tutti -2.
    ''' </summary>
    Public ReadOnly Property R As Integer
        Get
            Return CInt(DR)
        End Get
    End Property

    Public Sub New()
        ' La chiamata è richiesta da Progettazione Windows Form.
        InitializeComponent()
        ColForm(Me, My.Resources.iris, applCol)
    End Sub
End Class
