''' <summary>
''' One heat-flow result together with the area, U and btr of the flat parts that Psi subtracts.
''' </summary>
Public Class ClsFlusso
    Private mFlusso As Double
    Private mArea As Double
    Private mU As Double
    Private mDeltaT As Double
    Private mAreaGF As Double
    Private mUgf As Double
    Public mBtr As Double = 1

    Public Sub New(ByVal DT As Double, ByVal fl As Double, ByVal a As Double, ByVal u As Double, ByVal btr As Double, Optional aGf As Double = 0, Optional uGf As Double = 0)
        mDeltaT = DT
        mFlusso = fl
        mArea = a
        mU = u
        mBtr = btr
        mAreaGF = aGf
        mUgf = uGf
    End Sub

    ''' <summary>
    ''' L2D = flow / ΔT. Zero ΔT returns 0.
    ''' </summary>
    Public Function L2d() As Double
        'calcola Psi secondo norme italiane
        If (mDeltaT = 0) Then
            L2d = 0
        Else
            L2d = mFlusso / mDeltaT
        End If
    End Function

    Public Function Psi() As Double
        'calcola Psi secondo norma EN 13947
        If (mDeltaT = 0) Then
            Psi = 0
        Else
            ' Example: flow 30, ΔT 20, area 2, U 0.5, btr 1 and no second part give 1.5 − 1.0 =
            ' 0.5.
            Psi = mFlusso / mDeltaT - mArea * mU * mBtr - mAreaGF * mUgf
        End If
    End Function


    Public ReadOnly Property Flusso As Double
        Get
            Flusso = mFlusso
        End Get
    End Property

    Public ReadOnly Property Area As Double
        Get
            Area = mArea
        End Get
    End Property

    Public ReadOnly Property Ugf As Double
        Get
            Ugf = mUgf
        End Get
    End Property

    Public ReadOnly Property AreaGf As Double
        Get
            AreaGf = mAreaGF
        End Get
    End Property

    Public ReadOnly Property U As Double
        Get
            U = mU
        End Get
    End Property

    Public ReadOnly Property Btr As Double
        Get
            Btr = mBtr
        End Get
    End Property

    Public ReadOnly Property DeltaT As Double
        Get
            DeltaT = mDeltaT
        End Get
    End Property
End Class
