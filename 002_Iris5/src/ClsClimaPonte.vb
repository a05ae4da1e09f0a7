Imports it.zenvozo.base

''' <summary>
''' Boundary climate for four environments, indexes 0 to 3, with temperature, relative humidity (0
''' to 1), vapour pressure and a Bint code for each. Environments with Bint 0 follow Test and UrEst.
''' </summary>
Public Class ClsClimaPonte
    Public IndMese As Integer
    Public Bdefault As Byte = 1
    Private mTest As Double
    Private mUrEst As Double
    Private mTemper(3) As Double
    Private mUR(3) As Double
    Private mPress(3) As Double
    Private mBint(3) As Integer
    Public BambNrisc(3) As Integer
    Private mBtr(3) As Double
    Private mLambdaTerra As Double = 2

#Region "'creazione clone"
    Public Function Clone() As ClsClimaPonte
        Dim res As New ClsClimaPonte
        With res
            .IndMese = Me.IndMese
            .Bdefault = Me.Bdefault
            ' Test and UrEst run against the clone's default Bint, but the copies of Temper and UR
            ' below overwrite whatever they set.
            .Test = Me.mTest
            .UrEst = Me.mUrEst
            For i As Integer = 0 To 3
                ' Temper must be copied before UR, because the UR setter recomputes the pressure
                ' from the temperature already in place.
                .Temper(i) = Me.mTemper(i)
                .UR(i) = Me.mUR(i)
                .Bint(i) = Me.mBint(i)
                .BambNrisc(i) = Me.BambNrisc(i)
                ' For Bint 1 or 11 this setter overwrites the temperature just copied, using Test,
                ' IndMese and the Bint copied above. It does not refresh the pressure.
                .Btr(i) = mBtr(i)
            Next
            .LambdaTerra = Me.mLambdaTerra
        End With
        Return res
    End Function
#End Region

    Public Property Test As Double
        Get
            Return Me.mTest
        End Get
        Set(value As Double)
            ' The pressure of the environments that follow Test is not recomputed here.
            Me.mTest = value
            For t = 0 To 3
                If (mBint(t) = 0) Then Me.mTemper(t) = Me.mTest
            Next
        End Set
    End Property
    Public Property UrEst As Double
        Get
            Return Me.mUrEst
        End Get
        Set(value As Double)
            Me.mUrEst = value
            For t = 0 To 3
                If (mBint(t) = 0) Then mUR(t) = Me.mUrEst
            Next
        End Set
    End Property
    ''' <summary>
    ''' Minimum surface temperatures for 100% and 80% surface humidity. The results go to single
    ''' fields, so the last index computed wins. With UR 0 nothing is recomputed and earlier values
    ''' remain.
    ''' </summary>
    Public Sub CalcTsiMin(ByVal Index As Integer)
        If (mUR(Index) <> 0) Then
            mPress(Index) = mUR(Index) * ZenvozoUtil.PressSat(mTemper(Index), 0)
            mTemperSupMin100 = ZenvozoUtil.InvPressSat(mPress(Index))
            ' Example: 1000 Pa gives 1250 Pa, so the surface must reach the temperature whose
            ' saturation pressure is 1250 Pa.
            Dim pSat80 As Double = mPress(Index) / 0.8
            mTemperSupMin80 = ZenvozoUtil.InvPressSat(pSat80)
        End If
    End Sub
    Public Property Bint() As Integer()
        Get
            Return Me.mBint
        End Get
        Set(value As Integer())
            Me.mBint = value
        End Set
    End Property
    Default Public Property UR(ByVal Index As Integer) As Double
        Get
            Return mUR(Index)
        End Get
        Set(value As Double)
            mUR(Index) = value
            ' Values above 1 are taken as percent, so 65 becomes 0.65. Exactly 1 stays as 100%.
            If (mUR(Index) > 1) Then mUR(Index) = mUR(Index) * 0.01
            Dim pSat As Double = ZenvozoUtil.PressSat(mTemper(Index), 0)
            mPress(Index) = mUR(Index) * pSat
        End Set
    End Property

    Public Property Temper As Double()
        Get
            Return Me.mTemper
        End Get
        Set(value As Double())
            ' The caller's array is kept by reference, so later writes to it bypass this pressure
            ' refresh.
            Me.mTemper = value
            Dim pSat(3) As Double
            For t As Integer = 0 To 3
                pSat(t) = ZenvozoUtil.PressSat(mTemper(t), 0)
                mPress(t) = mUR(t) * pSat(t)
            Next
        End Set
    End Property

    Public Property Btr(ByVal Index As Integer) As Double
        Get
            Return mBtr(Index)
        End Get
        Set(value As Double)
            mBtr(Index) = value
            ' Weighted between interior and exterior: Btr 1 gives Test and Btr 0 gives Ti.
            ' Example: Ti 20, Test -5, Btr 0.5 gives 7.5. When IndMese is 13 or more, Ti is 20.
            If (mBint(Index) = 1 Or mBint(Index) = 11) Then
                Dim Ti As Double = 20
                If (IndMese < 13) Then
                    Ti = prog.condInt.Ti(IndMese)
                End If
                mTemper(Index) = Ti * (1 - mBtr(Index)) + mTest * mBtr(Index)
            End If
        End Set
    End Property

    Public Property LambdaTerra() As Double
        Get
            Return mLambdaTerra
        End Get
        Set(value As Double)
            mLambdaTerra = value
        End Set
    End Property

    Private mTemperSupMin80 As Double
    Public ReadOnly Property TemperSupMin80 As Double
        Get
            Return mTemperSupMin80
        End Get
    End Property

    Private mTemperSupMin100 As Double
    Public ReadOnly Property TemperSupMin100 As Double
        Get
            Return mTemperSupMin100
        End Get
    End Property

    Public ReadOnly Property Press() As Double()
        Get
            Return mPress
        End Get
    End Property

    'routines
    Public Sub New()
        ' Defaults: exterior -5 °C at 90%, interior 20 °C at 65%, environments 2 and 3 marked -1.
        mTemper(0) = -5
        mUR(0) = 0.9
        mBtr(0) = 1
        For t As Integer = 1 To 3
            mTemper(t) = 20
            mUR(t) = 0.65
            mBtr(t) = 1
        Next
        For t As Integer = 0 To 3
            mPress(t) = mUR(t) * ZenvozoUtil.PressSat(mTemper(t), 0)
        Next
        mBint(0) = 0
        mBint(1) = 2
        For t As Integer = 2 To 3
            mBint(t) = -1
        Next
    End Sub

End Class
