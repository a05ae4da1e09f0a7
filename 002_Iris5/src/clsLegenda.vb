Public Class clsLegenda
    Private mValMax As Double
    Private mValMin As Double
    Private mValori(24) As Double


    Public Property valMax() As Double
        Get
            Return mValMax
        End Get
        Set(ByVal Value As Double)
            mValMax = Value
            Call calcValori()
        End Set
    End Property

    Public Property valMin() As Double
        Get
            Return mValMin
        End Get
        Set(ByVal Value As Double)
            mValMin = Value
            Call calcValori()
        End Set
    End Property

    Public ReadOnly Property valori() As Double()
        Get
            Return mValori
        End Get
    End Property

    ''' <summary>
    ''' Twenty-five evenly spaced values, from valMax at index 0 down to valMin at index 24.
    ''' Example: 0 to 24 gives steps of 1. If valMin is above valMax the order is reversed.
    ''' </summary>
    Private Sub calcValori()
        For i As Integer = 0 To 24
            mValori(24 - i) = mValMin + i * (mValMax - mValMin) / 24
        Next
    End Sub

    'routines
    Public Sub New()

    End Sub

End Class
