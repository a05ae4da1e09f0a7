Imports it.zenvozo.base

''' <summary>
''' Monthly interior conditions, indexes 1 to 12; element 0 is never filled. Each setter recomputes
''' pressures and factors with a fixed method, so the last setter called decides where the pressures
''' come from.
''' </summary>
Public Class ClsCondSup

#Region "clima"
    Private clima As ClsClima
#End Region

#Region "condizioni al contorno"
    Private mTipoCalcSup As Byte = 0
    Private mBterra As Byte = 0
    Private mTterra(12) As Double
    Private mLambdaTerra As Double = 2
#End Region

#Region "variabili"
    Private mResInt As Double = 0.25
    Private mDpMin As Double = 100
    Private mDpMax As Double = 810
    Private mIndClass As Byte = 3
    Private mPhiI As Double = 65
    Private mG As Double = 0.25
    Private mRicAria As Double = 0.3
    Private mVol As Double = 0
#End Region


    Public Property Tint() As Double
        Get
            Return mTint
        End Get
        Set(ByVal Value As Double)
            mTint = Value
            Call calcTint()
            Call calcFattTemp(1)
        End Set
    End Property

    Public Property bTerra() As Byte
        Get
            Return mBterra
        End Get
        Set(ByVal value As Byte)
            mBterra = value
            Call calcFattTemp(mTipoCalcSup)
        End Set
    End Property

    Public Property indClass() As Byte
        Get
            Return mIndClass
        End Get
        Set(ByVal Value As Byte)
            mIndClass = Value
            ' Humidity classes 1 to 5 set the vapour-pressure excess range. Any other value gives
            ' zero excess, so interior pressure equals exterior.
            Select Case mIndClass
                Case 1
                    mDpMin = 100
                    mDpMax = 270
                Case 2
                    mDpMin = 100
                    mDpMax = 540
                Case 3
                    mDpMin = 100
                    mDpMax = 810
                Case 4
                    mDpMin = 100
                    mDpMax = 1080
                Case 5
                    mDpMin = 200
                    mDpMax = 1360
                Case Else
                    mDpMin = 0
                    mDpMax = 0
            End Select
            Call calcFattTemp(0)
        End Set
    End Property

    Public Property G() As Double
        Get
            Return mG
        End Get
        Set(ByVal Value As Double)
            mG = Value
            Call calcFattTemp(2)
        End Set
    End Property

    Public Property ricAria() As Double
        Get
            Return mRicAria
        End Get
        Set(ByVal Value As Double)
            mRicAria = Value
            Call calcFattTemp(2)
        End Set
    End Property

    Public Property tipoCalcSup() As Byte
        Get
            Return mTipoCalcSup
        End Get
        Set(ByVal Value As Byte)
            mTipoCalcSup = Value
            ' mTemp must be refreshed first, since the pressures and factors read it.
            Call calcTint()
            Call calcFattTemp(mTipoCalcSup)
        End Set
    End Property


    Public Property vol() As Double
        Get
            Return mVol
        End Get
        Set(ByVal Value As Double)
            mVol = Value
            Call calcFattTemp(2)
        End Set
    End Property


    Public Property PhiI() As Double
        Get
            Return mPhiI
        End Get
        Set(ByVal Value As Double)
            mPhiI = Value
            Call calcFattTemp(1)
        End Set
    End Property

    Public Property ResInt() As Double
        Get
            Return mResInt
        End Get
        Set(ByVal Value As Double)
            mResInt = Value
        End Set
    End Property

    ''' <summary>
    ''' The reference is kept and read on every recompute, so it must be set before any setter runs.
    ''' </summary>
    Public Sub New(ByRef cli As ClsClima)
        clima = cli
    End Sub

    Private mPress(12) As Double
    Private mTemp(12) As Double
    Private mTint As Double = 20
    Private mUR(12) As Double
    Private mPsat80(12) As Double
    Private mTsupMin80(12) As Double
    Private mTsupMin100(12) As Double
    Private mFattTemp80(12) As Double
    Private mFattTemp100(12) As Double

    Public ReadOnly Property fRsiMax80() As Double
        Get
            Return mFrsiMax80
        End Get
    End Property
    Public ReadOnly Property fRsiMax100() As Double
        Get
            Return mFrsiMax100
        End Get
    End Property
    Private mFrsiMax80 As Double
    Private mFrsiMax100 As Double
    Private mIndMese80 As Integer
    Private mIndMese100 As Integer
    Private mResMin80 As Double
    Private mResMin100 As Double
    Public ReadOnly Property IndMese80 As Integer
        Get
            Return mIndMese80
        End Get
    End Property
    Public ReadOnly Property IndMese100 As Integer
        Get
            Return mIndMese100
        End Get
    End Property
    ''' <summary>
    ''' Interior relative humidity (0..1) at the winter design condition: outside Tprog with the
    ''' January humidity, inside 20 °C. Nothing while no month has been found critical.
    ''' </summary>
    Public ReadOnly Property URInv As Double?
        Get
            If mIndMese100 = 0 Then Return Nothing
            Dim Pe As Double = clima.Urel(1) * PressSat(clima.Tprog)
            Dim deltaP As Double = 0
            Dim ur As Double
            Select Case mTipoCalcSup
                Case 1
                    Return mPhiI / 100
                Case 0
                    deltaP = mDpMax
                    If clima.Tprog > 0 Then deltaP = mDpMin + (mDpMax - mDpMin) * (20 - clima.Tprog) / 20
                Case 2
                    If mRicAria * mVol > 0 Then deltaP = 462 * ((20 + clima.Tprog) / 2 + 273) * mG / (mRicAria * mVol)
            End Select
            ur = (Pe + deltaP) / PressSat(20)
            If ur > 1 Then ur = 1
            Return ur
        End Get
    End Property
    Public ReadOnly Property ResMin80() As Double
        Get
            Return mResMin80
        End Get
    End Property

    Public ReadOnly Property ResMin100() As Double
        Get
            Return mResMin100
        End Get
    End Property

    Default Public ReadOnly Property Press(ByVal Index As Integer) As Double
        Get
            Return mPress(Index)
        End Get
    End Property

    Public ReadOnly Property URi(ByVal Index As Integer) As Double
        Get
            Return mUR(Index)
        End Get
    End Property

    Public ReadOnly Property pSat80(ByVal Index As Integer) As Double
        Get
            Return mPsat80(Index)
        End Get
    End Property

    Public Property Ti(ByVal Index As Integer) As Double
        Get
            Return mTemp(Index)
        End Get
        Set(Value As Double)
            mTemp(Index) = Value
            Call calcFattTemp(1)
        End Set
    End Property

    Public ReadOnly Property TsupMin80(ByVal Index As Integer) As Double
        Get
            Return mTsupMin80(Index)
        End Get
    End Property

    Public ReadOnly Property TsupMin100(ByVal Index As Integer) As Double
        Get
            Return mTsupMin100(Index)
        End Get
    End Property

    Public ReadOnly Property FattTemp80(ByVal Index As Integer) As Double
        Get
            Return mFattTemp80(Index)
        End Get
    End Property

    Public ReadOnly Property FattTemp100(ByVal Index As Integer) As Double
        Get
            Return mFattTemp100(Index)
        End Get
    End Property

    ''' <summary>
    ''' Method 1 uses Tint for every month. Otherwise heated months use the interior setpoint, and
    ''' unheated months use Te, but never below 18 °C.
    ''' </summary>
    Public Sub calcTint()
        If mTipoCalcSup = 1 Then
            For m As Integer = 1 To 12
                mTemp(m) = mTint
            Next
        Else
            For m As Integer = 1 To 12
                If clima.Risc(m) > 0 Then
                    mTemp(m) = mTint
                ElseIf clima.Te(m) < 18 Then
                    mTemp(m) = 18
                Else
                    mTemp(m) = clima.Te(m)
                End If
            Next
        End If
        Call calcFattTemp(mTipoCalcSup)
    End Sub

    'routines
    Private Sub calcUr()
        For m As Integer = 1 To 12
            mUR(m) = mPress(m) / PressSat(mTemp(m))
            ' Pressure above saturation is capped at 100%.
            If mUR(m) > 1 Then mUR(m) = 1
        Next

    End Sub

    Private Sub calcFattTemp(ByRef TipoCalc As Byte)
        Dim pSatUr100 As Double
        Dim P As Double
        Dim deltaP As Double

        Select Case TipoCalc
            Case 0
                For m As Integer = 1 To 12
                    If clima.Te(m) > 0 Then
                        If clima.Te(m) > 20 Then
                            deltaP = mDpMin
                        Else
                            ' Linear between DpMax at 0 °C and DpMin at 20 °C. Example for class 3
                            ' at Te 10: 100 + 710 × 10/20 = 455 Pa.
                            deltaP = mDpMin + (mDpMax - mDpMin) * (20 - clima.Te(m)) / 20
                        End If
                    Else
                        deltaP = mDpMax
                    End If
                    mPress(m) = clima.Press(m) + deltaP
                Next
            Case 1
                ' Saturation at January's interior temperature is used for all months. PhiI is in
                ' percent.
                pSatUr100 = PressSat(mTemp(1))
                For m As Integer = 1 To 12
                    mPress(m) = pSatUr100 * mPhiI / 100
                Next
            Case 2
                For m As Integer = 1 To 12
                    ' 462 is the gas constant of water vapour, and the temperature is the mean of
                    ' inside and outside in kelvin. Example: 20 and 0 °C give 283 K; with G 0.25,
                    ' ricAria 0.3 and vol 100 this gives 462 × 283 × 0.25 / 30 ≈ 1090 Pa. Zero or
                    ' negative ricAria × vol adds no excess.
                    If mRicAria * mVol > 0 Then
                        'p = r * t * g / v
                        deltaP = 462 * ((mTemp(m) + clima.Te(m)) / 2 + 273) * mG / (mRicAria * mVol)
                    Else
                        deltaP = 0
                    End If

                    mPress(m) = clima.Press(m) + deltaP
                Next
        End Select
        Call calcUr()
        For m As Integer = 1 To 12
            mPsat80(m) = mPress(m) / 0.8
            mTsupMin80(m) = ZenvozoUtil.InvPressSat(mPsat80(m))
            mTsupMin100(m) = ZenvozoUtil.InvPressSat(mPress(m))
            ' With no temperature difference the factor is 0, which avoids dividing by zero.
            If mTemp(m) - clima.Te(m) = 0 Then
                mFattTemp80(m) = 0
                mFattTemp100(m) = 0
            Else
                ' fRsi = (Tsi,min − Te) / (Ti − Te). Example: Ti 20, Te 0, Tsi,min 12.6 gives
                ' 0.63.
                mFattTemp80(m) = (mTsupMin80(m) - clima.Te(m)) / (mTemp(m) - clima.Te(m))
                mFattTemp100(m) = (mTsupMin100(m) - clima.Te(m)) / (mTemp(m) - clima.Te(m))
            End If
        Next

        mFrsiMax80 = 0
        mFrsiMax100 = 0
        mIndMese80 = 0
        mIndMese100 = 0
        ' Only heated months from January to April and October to December are checked. With none
        ' heated, or all factors at or below 0, the maximum stays 0 and the month 0. On ties the
        ' earlier month stays.
        For m As Integer = 1 To 4
            If clima.Risc(m) > 0 Then
                If mFrsiMax80 < mFattTemp80(m) Then
                    mFrsiMax80 = mFattTemp80(m)
                    mIndMese80 = m
                End If
                If mFrsiMax100 < mFattTemp100(m) Then
                    mFrsiMax100 = mFattTemp100(m)
                    mIndMese100 = m
                End If
            End If
        Next
        For m As Integer = 10 To 12
            If clima.Risc(m) > 0 Then
                If mFrsiMax80 < mFattTemp80(m) Then
                    mFrsiMax80 = mFattTemp80(m)
                    mIndMese80 = m
                End If
                If mFrsiMax100 < mFattTemp100(m) Then
                    mFrsiMax100 = mFattTemp100(m)
                    mIndMese100 = m
                End If
            End If
        Next
        ' Rmin = Rsi / (1 − fRsi). Example: 0.25 / (1 − 0.75) = 1.0. A factor of 1 gives infinity.
        mResMin80 = mResInt / (1 - mFrsiMax80)
        mResMin100 = mResInt / (1 - mFrsiMax100)
    End Sub


    ''' <summary>
    ''' Saturation pressure in Pa from °C, with separate coefficients above and below 0 °C. At 0 °C
    ''' it gives 610.5 Pa.
    ''' </summary>
    Private Function PressSat(ByRef Temper As Double) As Double

        If Temper > 0 Then
            PressSat = 610.5 * Math.Exp(17.269 * Temper / (237.3 + Temper))
        Else
            PressSat = 610.5 * Math.Exp(21.875 * Temper / (265.5 + Temper))
        End If


    End Function

End Class
