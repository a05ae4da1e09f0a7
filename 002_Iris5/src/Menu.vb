' Keeps a grid of materials split into three row bands and three column bands, a wall type that
' also derives a length, and a project that sets each item's boundary conditions. Changing any
' band size through its property rebuilds the grid at once: old cells are kept, the later bands
' are shifted, and new slots get fresh materials. The Clone methods copy sizes first so the target
' grid reaches full size before each material is deep-copied. DefCondInt fills four boundary
' temperatures and humidities from the outside climate, the inside conditions, or their average.
Imports it.zenvozo.base
Imports System.Collections.ObjectModel


Public Class ClsNodo
    ''' <summary>
    ''' Size is (mM+mMadd+mMadd1) rows by (mN+mNadd+mNadd1) columns, with rows grouped as M, Madd,
    ''' Madd1 bands and columns as N, Nadd, Nadd1 bands; the constructor and RidimNodo fill every
    ''' cell with an instance.
    ''' </summary>
    Public mat(,) As ClsMateriale     'matrice materiali

    Private mM As Integer = 1
    Private mN As Integer = 1
    Private mMadd As Integer = 5
    Private mNadd As Integer = 5
    ''' <summary>
    ''' The two last-band sizes start at 0, so a new node is 6 by 6: 1 + 5 + 0 rows and columns.
    ''' </summary>
    Private mNadd1 As Integer
    Private mMadd1 As Integer

    ''' <summary>
    ''' Each property set on result runs RidimNodo on it, so result.mat already has this node's size
    ''' when the cells are copied, and each cell is cloned so no material is shared.
    ''' </summary>
    Public Function Clone() As ClsNodo
        Dim result As New ClsNodo
        'proprieta'
        result.M = mM
        result.N = mN
        result.Nadd = mNadd
        result.Madd = mMadd
        result.Nadd1 = mNadd1
        result.Madd1 = mMadd1


        'oggetti
        For i As Integer = 0 To mM + mMadd + mMadd1 - 1
            For j As Integer = 0 To mN + mNadd + mNadd1 - 1
                result.mat(i, j) = mat(i, j).Clone
            Next
        Next

        Return (result)
    End Function

    Public Property M() As Integer
        Get
            Dim r As Integer = mM
            Return r
        End Get
        Set(ByVal value As Integer)
            Dim vecchioM As Integer = mM
            mM = value
            ' Only the old M is passed; every other band is passed at its current value, so
            ' RidimNodo sees just this band as changed and shifts only the bands after it.
            RidimNodo(vecchioM, mMadd, mMadd1,
                      mN, mNadd, mNadd1)
        End Set
    End Property

    Public Property N() As Integer
        Get
            Dim r As Integer = mN
            Return r
        End Get
        Set(ByVal value As Integer)
            Dim vecchioN As Integer = mN
            mN = value
            RidimNodo(mM, mMadd, mMadd1, vecchioN, mNadd, mNadd1)
        End Set
    End Property

    Public Property Nadd() As Integer
        Get
            Dim r As Integer = mNadd
            Return r
        End Get
        Set(ByVal value As Integer)
            Dim vecchioNadd As Integer = mNadd
            mNadd = value
            RidimNodo(mM, mMadd, mMadd1,
                      mN, vecchioNadd, mNadd1)

        End Set
    End Property

    Public Property Madd() As Integer
        Get
            Dim r As Integer = mMadd
            Return r
        End Get
        Set(ByVal value As Integer)
            Dim vecchioMadd As Integer = mMadd
            mMadd = value
            RidimNodo(mM, vecchioMadd, mMadd1,
                   mN, mNadd, mNadd1)
        End Set
    End Property

    Public Property Nadd1() As Integer
        Get
            Dim r As Integer = mNadd1
            Return r
        End Get
        Set(ByVal value As Integer)
            Dim vecchioNadd1 As Integer = mNadd1
            mNadd1 = value
            RidimNodo(mM, mMadd, mMadd1,
                   mN, mNadd, vecchioNadd1)

        End Set
    End Property

    Public Property Madd1() As Integer
        Get
            Dim r As Integer = mMadd1
            Return r
        End Get
        Set(ByVal value As Integer)
            Dim vecchioMadd1 As Integer = mMadd1
            mMadd1 = value
            RidimNodo(mM, mMadd, vecchioMadd1,
                   mN, mNadd, mNadd1)
        End Set
    End Property

    ''' <summary>
    ''' Parameters are the band sizes before the change; the fields already hold the new ones.
    ''' </summary>
    Private Sub RidimNodo(ByVal Mv As Integer, ByVal MaddV As Integer, ByVal Madd1V As Integer,
                      ByVal Nv As Integer, ByVal NaddV As Integer, ByVal Nadd1V As Integer)
        ' If the new grid has no cells, nothing is rebuilt and mat keeps its previous dimensions.
        If (mM + mMadd + mMadd1) * (mN + mNadd + mNadd1) > 0 Then
            Dim matTemp(,) As ClsMateriale
            'copio su variabile temporanea ad  (Mvecchia X Nvecchia)
            ReDim matTemp(Mv + MaddV + Madd1V - 1, Nv + NaddV + Nadd1V - 1)
            For i As Integer = 0 To Mv + MaddV + Madd1V - 1
                For j As Integer = 0 To Nv + NaddV + Nadd1V - 1
                    matTemp(i, j) = mat(i, j).Clone
                Next
            Next
            'riordina le prime matrici mM X mN a partire da (0,0)
            ReDim mat(mM + mMadd + mMadd1 - 1, mN + mNadd + mNadd1 - 1)
            ' Copies the top-left block shared by the old and new sizes; the band passes below
            ' then overwrite the cells whose content has to move.
            For i As Integer = 0 To Math.Min(Mv + MaddV + Madd1V - 1, mM + mMadd + mMadd1 - 1)
                For j As Integer = 0 To Math.Min(Nv + NaddV + Nadd1V - 1, mN + mNadd + mNadd1 - 1)
                    mat(i, j) = matTemp(i, j).Clone
                Next
            Next
            '----------------------------------------------------------------------------
            For i As Integer = 0 To mM + mMadd + mMadd1 - 1
                ' Column pass. If N grew, the new N columns get fresh materials and the Nadd and
                ' Nadd1 columns move right by the growth. For example, N going from 1 to 3 with
                ' Nadd=5 and Nadd1=0 makes columns 1–2 new and fills columns 3–7 from old columns
                ' 1–5. If N shrank, those columns are read from further right instead.
                If mN > Nv Then
                    For j As Integer = Nv To mN - 1
                        mat(i, j) = New ClsMateriale
                    Next
                    For j As Integer = mN To mN + mNadd + mNadd1 - 1
                        mat(i, j) = matTemp(i, j - (mN - Nv)).Clone
                    Next
                ElseIf mN < Nv Then
                    For j As Integer = mN To mN + mNadd + mNadd1 - 1
                        mat(i, j) = matTemp(i, j + (Nv - mN)).Clone
                    Next
                End If
                ' Same rule one band later: extra Nadd columns are created after the old Nadd
                ' count, and the Nadd1 columns shift by the difference.
                If mNadd > NaddV Then
                    For j As Integer = mN + NaddV To mN + mNadd - 1
                        mat(i, j) = New ClsMateriale
                    Next
                    For j As Integer = mN + mNadd To mN + mNadd + mNadd1 - 1
                        mat(i, j) = matTemp(i, j - (mNadd - NaddV)).Clone
                    Next
                ElseIf mNadd < NaddV Then
                    For j As Integer = mN + mNadd To mN + mNadd + mNadd1 - 1
                        mat(i, j) = matTemp(i, j + (NaddV - mNadd)).Clone
                    Next
                End If
                ' Growing the last band only appends fresh columns at the end; shrinking it is
                ' handled by the ReDim, which drops the trailing columns.
                If mNadd1 > Nadd1V Then
                    For j As Integer = mN + mNadd + Nadd1V To mN + mNadd + mNadd1 - 1
                        mat(i, j) = New ClsMateriale
                    Next
                End If
            Next
            '----------------------------------------------------------------------------
            For j As Integer = 0 To mN + mNadd + mNadd1 - 1
                If mM > Mv Then
                    For i As Integer = Mv To mM - 1
                        mat(i, j) = New ClsMateriale
                    Next
                    For i As Integer = mM To mM + mMadd + mMadd1 - 1
                        mat(i, j) = matTemp(i - (mM - Mv), j).Clone
                    Next
                ElseIf mM < Mv Then
                    For i As Integer = mM To mM + mMadd + mMadd1 - 1
                        mat(i, j) = matTemp(i + (Mv - mM), j).Clone
                    Next
                End If
                If mMadd > MaddV Then
                    For i As Integer = mM + MaddV To mM + mMadd - 1
                        mat(i, j) = New ClsMateriale
                    Next
                    For i As Integer = mM + mMadd To mM + mMadd + mMadd1 - 1
                        mat(i, j) = matTemp(i - (mMadd - MaddV), j).Clone
                    Next
                ElseIf mMadd < MaddV Then
                    For i As Integer = mM + mMadd To mM + mMadd + mMadd1 - 1
                        mat(i, j) = matTemp(i + (MaddV - mMadd), j).Clone
                    Next
                End If
                If mMadd1 > Madd1V Then
                    For i As Integer = mM + mMadd + Madd1V To mM + mMadd + mMadd1 - 1
                        mat(i, j) = New ClsMateriale
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sizing uses the field initial values, giving the 6 by 6 grid described at the size fields.
    ''' </summary>
    Public Sub New()

        'dimensiona matrice. inizialmente 1 quadrato
        ReDim mat(mM + mMadd + mMadd1 - 1, mN + mNadd + mNadd1 - 1)

        'istanzio i materiali
        For i As Integer = 0 To mM + mMadd + mMadd1 - 1
            For j As Integer = 0 To mN + mNadd + mNadd1 - 1
                mat(i, j) = New ClsMateriale
            Next
        Next
    End Sub


End Class

Public Class ClsPareteIris
    Inherits ClsPareteTermica

    Private mLungh As Double = 1

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Surface mass and U are recalculated on this wall before being read, so the copy gets current
    ''' values; this only happens when the wall has materials.
    ''' </summary>
    Public Function Clone() As ClsPareteIris
        Dim result As New ClsPareteIris
        'proprieta'
        result.Descr = MyBase.Descr
        result.Orient = mOrient


        'oggetti
        For Each m As ClsMateriale In materiali
            result.materiali.Add(m.Clone)
        Next

        If materiali.Count > 0 Then
            ' CalcMassaSup is overridden below, so this call also resets mLungh before it is
            ' copied.
            CalcMassaSup()
        End If
        result.Spess = mSpess
        result.MassaSup = mMassaSup
        If materiali.Count > 0 Then
            CalcU()
        End If
        result.Rse = mRse
        result.Rsi = mRsi
        result.U = mU
        result.Yie = mYie
        result.ChiInt = mChiInt
        result.SupEst = SupEst.Clone
        ' Assigned to the field directly because Lungh has no setter.
        result.mLungh = mLungh

        Return (result)
    End Function


    Public ReadOnly Property Lungh() As Double
        Get
            Dim m As Double = mLungh
            Return m
        End Get

    End Property

    ''' <summary>
    ''' The length is reset to 1 on every call, then raised to three times the thickness when that
    ''' is larger. For example, a thickness of 0.4 gives 1.2, while 0.3 gives 1, since 0.9 is less
    ''' than 1.
    ''' </summary>
    Public Overrides Sub CalcMassaSup()
        MyBase.CalcMassaSup()
        mLungh = 1
        If mLungh < 3 * mSpess Then
            mLungh = 3 * mSpess
        End If
    End Sub
End Class

Public Class ClsProgIris

    Public descr As String = ""
    Public anagr As New clsAnagr
    Public clima As New ClsClima
    ''' <summary>
    ''' Built from clima, so clima must be declared above it; field initializers run in declaration
    ''' order.
    ''' </summary>
    Public condInt As New ClsCondSup(clima)
    'classi principali
    Public ponti As New Collection(Of ClsPonte)


    ''' <summary>
    ''' Index is 1-based. Each of the four boundaries is filled according to its code: 0/10 takes
    ''' outside values, 1/11 the average of outside and inside, and 2/12 inside values. Any other
    ''' code leaves that boundary unchanged.
    ''' </summary>
    Public Sub DefCondInt(ByVal Index As Integer)
        With ponti(Index - 1).cli
            For i As Integer = 0 To 3
                Select Case .Bint(i)
                    Case 0, 10
                        .Temper(i) = .Test
                        .UR(i) = .UrEst
                    Case 1, 11
                        ' Month index 13 uses a fixed inside 20 and 0.65 instead of the monthly
                        ' tables. For example, with Test=0 this gives Temper=(0+20)/2=10 and
                        ' UR=(UrEst+0.65)/2.
                        If .IndMese = 13 Then
                            .Temper(i) = (.Test + 20) / 2
                            .UR(i) = (.UrEst + 0.65) / 2
                        Else
                            .Temper(i) = (.Test + condInt.Ti(.IndMese)) / 2
                            .UR(i) = (.UrEst + condInt.URi(.IndMese)) / 2
                        End If
                    Case 2, 12
                        If .IndMese = 13 Then
                            .Temper(i) = 20
                            .UR(i) = 0.65
                        Else
                            .Temper(i) = condInt.Ti(.IndMese)
                            .UR(i) = condInt.URi(.IndMese)
                        End If
                End Select
            Next
        End With
    End Sub

End Class
