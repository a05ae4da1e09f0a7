' Models a window-like element whose Area is split between a ClsTelaio part and a ClsTrasp part, a
' ClsPareteTermica part or both, depending on BOpa. Two ClsGiunto edge items, shading, screening
' and per-orientation counts belong to it as well. The constructors subscribe to events of the
' child objects, so the children can pull their areas, lengths and Psi from this object and can
' flag U for recomputation. The setters that replace those children attach the same handlers
' again. U is cached and rebuilt lazily by CalcU, and Ushut, Ucorr, Hpl and the Asol functions
' build on it with Scherm.Fshut and the month-by-orientation mFw table. Apri loads the finestre
' row first and then the children its BOpa calls for, Salva writes them the same way, and the
' SQLite paths create tables or rename an IDfin column when a statement fails.
Imports System.Collections.ObjectModel
Imports System.Data.OleDb
Imports System.Windows.Forms

Public Class ClsFinestra
    Inherits ClsInvolucro
    Private mTipoDato As Byte
    ''' <summary>
    ''' Zero means "no explicit area": the Area getter then returns Lw * Hw instead.
    ''' </summary>
    Private mArea As Double
    ''' <summary>
    ''' Element count per orientation, indices 0 to 8; Nr, NrTot, AreaTot and the Asol functions
    ''' multiply by it.
    ''' </summary>
    Private mNr(8) As Integer
    ''' <summary>
    ''' Share of Area given to Telaio; the remaining (1 - Ff) goes to Trasp or Pann in the area
    ''' handlers below.
    ''' </summary>
    Private mFf As Double = 0.2
    Private mU As Double
    Private mOmbre As ClsOmbre
    ''' <summary>
    ''' Nine slots are allocated here, but the ClsClima constructor replaces the array with Nothing,
    ''' so code that walks it must allow for a missing array.
    ''' </summary>
    Private mOmbreOra(8) As ClsOmbreOra
    ''' <summary>
    ''' Indexed (orientation 0-8, month); only months 1-12 are filled, first with 1 by the
    ''' constructors and then by AggiornaFw.
    ''' </summary>
    Private mFw(8, 12) As Double
    Public phiSol(12), phiEx(12), phiSolRif(12) As Double
    Private mOscur As New ClsOscur
    Private mScherm As New ClsScherm
    ''' <summary>
    ''' The value 1 acts as "not set": the Q getter then falls back to the IndQ table.
    ''' </summary>
    Private mQ As Double = 1
    Private mIndQ As Byte
    ''' <summary>
    ''' Dirty flag read by the U getter; while True, the next read of U calls CalcU and caches the
    ''' result.
    ''' </summary>
    Private _bCalcU As Boolean = False
    Private mTelaio As New ClsTelaio, mTrasp As New ClsTrasp, mPann As New ClsPareteTermica
    Private mGiuntoTrasp As New ClsGiunto, mGiuntoPann As New ClsGiunto
    Private mTipo As Byte
    Private mBopa As Byte, mLw As Double, mHw As Double, mLg As Double, mHg As Double, mHg2 As Double
    Public Overridable Sub ScriviRiga(ByRef grd As DataGridView, ByVal index As Integer)
    End Sub
    ''' <summary>
    ''' Wires the child events to this object's handlers, creates the monthly shading object and
    ''' leaves the hourly shading array empty.
    ''' </summary>
    Sub New(ByRef cli As ClsClima)
        MyBase.New()
        AddHandler Trasp.NrVetriChanged, AddressOf AggiornaFw
        AddHandler Telaio.GetArea, AddressOf TelaioArea
        AddHandler Trasp.GetArea, AddressOf TraspArea
        AddHandler GiuntoTrasp.GetLunghTot, AddressOf GiuntoTraspLunghTot
        AddHandler Pann.GetArea, AddressOf PannArea
        AddHandler GiuntoPann.GetLunghTot, AddressOf GiuntoPannLunghTot
        AddHandler GiuntoTrasp.GetPsi, AddressOf GiuntoTraspPsi
        AddHandler Scherm.GetFshut, AddressOf Me.SchermFshut
        AddHandler Trasp.SetUcalc, AddressOf SetUcalc
        AddHandler Telaio.SetUcalc, AddressOf SetUcalc
        AddHandler GiuntoTrasp.SetUcalc, AddressOf SetUcalc
        AddHandler GiuntoPann.SetUcalc, AddressOf SetUcalc
        Ombre = New ClsOmbre(cli, 1)
        ' A Nothing OmbreOra is the marker Clone and the five-argument Salva test to tell this
        ' variant from the hourly one.
        OmbreOra = Nothing
        ' Starts every month and orientation at 1, so mFw multiplies nothing until AggiornaFw
        ' loads real values.
        For mese As Integer = 1 To 12
            For orient As Integer = 0 To 8
                mFw(orient, mese) = 1
            Next
        Next
    End Sub
    ''' <summary>
    ''' Same wiring as the other constructor, plus one ClsOmbreOra per orientation index with its
    ''' Beta and Gamma angles.
    ''' </summary>
    Sub New(ByRef cli As ClsClimaOra)
        MyBase.New()
        AddHandler Trasp.NrVetriChanged, AddressOf AggiornaFw
        AddHandler Telaio.GetArea, AddressOf TelaioArea
        AddHandler Trasp.GetArea, AddressOf TraspArea
        AddHandler GiuntoTrasp.GetLunghTot, AddressOf GiuntoTraspLunghTot
        AddHandler Pann.GetArea, AddressOf PannArea
        AddHandler GiuntoPann.GetLunghTot, AddressOf GiuntoPannLunghTot
        AddHandler GiuntoTrasp.GetPsi, AddressOf GiuntoTraspPsi
        AddHandler Scherm.GetFshut, AddressOf Me.SchermFshut
        AddHandler Trasp.SetUcalc, AddressOf SetUcalc
        AddHandler Telaio.SetUcalc, AddressOf SetUcalc
        AddHandler GiuntoTrasp.SetUcalc, AddressOf SetUcalc
        AddHandler GiuntoPann.SetUcalc, AddressOf SetUcalc
        Ombre = New ClsOmbre(cli, 1)
        For mese As Integer = 1 To 12
            For orient As Integer = 0 To 8
                mFw(orient, mese) = 1
            Next
        Next
        'ombre orarie
        For h As Integer = 0 To 8
            OmbreOra(h) = New ClsOmbreOra(cli)
            ' Index 0 gets Beta 0 and no Gamma; indices 1-8 get Beta pi/2 and a Gamma stepping
            ' pi/4 per index.
            If h = 0 Then
                OmbreOra(h).Beta = 0
            Else
                OmbreOra(h).Beta = Math.PI / 2
                ' Gamma runs 0, -pi/4, ... for h = 1..5 (h = 5 gives exactly -pi and stays); h = 6
                ' gives -5pi/4, below -pi, so the next line wraps it to 3pi/4, and h = 8 ends at
                ' pi/4.
                OmbreOra(h).Gamma = -(h - 1) * Math.PI / 4
                If OmbreOra(h).Gamma < -Math.PI Then OmbreOra(h).Gamma = (9 - h) * Math.PI / 4
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds a new element on the same climate object, picking the constructor by whether hourly
    ''' shading exists, then copies the scalar fields and clones each child part that the BOpa value
    ''' uses.
    ''' </summary>
    Public Overridable Function Clone() As ClsFinestra
        Dim elem As ClsFinestra
        If OmbreOra Is Nothing Then
            elem = New ClsFinestra(Ombre.Clima)
        Else
            elem = New ClsFinestra(OmbreOra(1).Clima)
        End If
        With elem
            .Descr = Descr
            .mTipo = mTipo
            .mBopa = mBopa
            .mLw = mLw
            .mHw = mHw
            .mLg = mLg
            .mHg = mHg
            .mHg2 = mHg2
            .mArea = mArea
            .mTipoDato = mTipoDato
            .mFf = mFf
            .mU = mU
            .Eps = Eps
            .mIndQ = mIndQ : .mQ = mQ
            ' In a single-line If, every statement after Then is conditional, so both Trasp and
            ' GiuntoTrasp are cloned only when BOpa < 2; the same holds for Pann and GiuntoPann on
            ' the next line.
            .Telaio = mTelaio.Clone : If mBopa < 2 Then .Trasp = mTrasp.Clone : .GiuntoTrasp = mGiuntoTrasp.Clone
            If mBopa > 0 Then .Pann = mPann.Clone : .GiuntoPann = mGiuntoPann.Clone
            .mOscur = mOscur.Clone : .mFw = mFw.Clone
            ' With TipoCalc 0 the copy keeps the fresh ClsScherm made by its constructor, matching
            ' Salva, which also skips Scherm in that case.
            If mScherm.TipoCalc > 0 Then .Scherm = mScherm.Clone
            For i As Integer = 0 To 8
                .mNr(i) = mNr(i)
                ' Shading is copied only if some orientation has elements; the Try absorbs the
                ' failure when the hourly array is Nothing.
                If .mNr(i) > 0 Then
                    .mOmbre = mOmbre.Clone
                    Try
                        .mOmbreOra(i) = mOmbreOra(i).Clone
                    Catch
                    End Try
                End If
            Next
        End With
        Return elem
    End Function
    Public ReadOnly Property TipoDescr As String
        Get
            ' BOpa 2 takes precedence over Tipo; otherwise Tipo 1-4, 5-8 and everything else map
            ' to three labels.
            If BOpa = 2 Then Return "Chiusura opaca"
            Select Case Tipo
                Case 1 To 4 : Return "Finestra"
                Case 5 To 8 : Return "Porta-finestra"
                Case Else : Return "Serramento"
            End Select
        End Get
    End Property
    Public Property Lw As Double
        Get
            Return mLw
        End Get
        Set(value As Double)
            ' An unchanged value returns early, so Area is not reset and U is not flagged.
            If mLw = value Then Exit Property
            mLw = value
            ' Pushes the width into every hourly shading object; when OmbreOra is Nothing the loop
            ' throws and the Catch skips it.
            Try
                For i As Integer = 0 To 8
                    OmbreOra(i).Lw = Lw
                Next i
            Catch
            End Try
            ' Clearing the explicit area makes Area follow Lw * Hw again, and U is flagged for
            ' recomputation.
            Me.Area = 0 : BcalcU = True
        End Set
    End Property
    Public Property Hw As Double
        Get
            Return mHw
        End Get
        Set(value As Double)
            If mHw = value Then Exit Property
            mHw = value
            Try
                For i As Integer = 0 To 8
                    OmbreOra(i).Hw = Hw
                Next i
            Catch
            End Try
            Me.Area = 0 : BcalcU = True
        End Set
    End Property
    Public Property Lg As Double
        Get
            Return mLg
        End Get
        Set(value As Double)
            mLg = value
        End Set
    End Property
    Public Property Hg As Double
        Get
            Return mHg
        End Get
        Set(value As Double)
            mHg = value
        End Set
    End Property
    Public Property Hg2 As Double
        Get
            Return mHg2
        End Get
        Set(value As Double)
            mHg2 = value
        End Set
    End Property
    Public Property Area As Double
        Get
            ' Example: with mArea 0, Lw 1.2 and Hw 1.5, Area returns 1.8; any positive mArea
            ' overrides the product.
            If mArea > 0 Then Return mArea
            Return Lw * Hw
        End Get
        Set(value As Double)
            If mArea = value Then Exit Property
            mArea = value
            BcalcU = True
        End Set
    End Property
    Public ReadOnly Property AreaTot As Double
        Get
            ' Sums Area * Nr(i) over the nine orientations, e.g. Area 1.8 with Nr(2) = 3 and Nr(4)
            ' = 1 gives 7.2.
            Return Enumerable.Range(0, 9).Sum(Function(i) Area * Nr(i))
        End Get
    End Property
    ''' <summary>
    ''' Default property, so a ClsFinestra can be indexed directly by orientation; indices outside
    ''' 0-8 raise the array bound error.
    ''' </summary>
    Default Public Property Nr(ByVal Index As Integer) As Integer
        Get
            Nr = mNr(Index)
        End Get
        Set(ByVal Value As Integer)
            mNr(Index) = Value
        End Set
    End Property
    Public ReadOnly Property NrTot As Integer
        Get
            Return Enumerable.Range(0, 9).Sum(Function(i) Nr(i))
        End Get
    End Property
    Public Property Tipo As Byte
        Get
            Return mTipo
        End Get
        Set(value As Byte)
            mTipo = value
        End Set
    End Property
    Public ReadOnly Property NrAnte As Integer
        Get
            ' Tipo 1-4 returns itself, 5-8 returns Tipo - 4 and 9 or more returns Tipo - 8; e.g.
            ' Tipo 6 gives 2, and Tipo 0 gives 0.
            If Tipo < 5 Then Return Tipo
            If Tipo < 9 Then Return Tipo - 4
            Return Tipo - 8
        End Get
    End Property
    Public Property BOpa As Byte
        Get
            Return mBopa
        End Get
        Set(value As Byte)
            mBopa = value
        End Set
    End Property
    Public Property Ombre As ClsOmbre
        Get
            Return mOmbre
        End Get
        Set(ByVal Value As ClsOmbre)
            mOmbre = Value
        End Set
    End Property
    Public Property OmbreOra As ClsOmbreOra()
        Get
            Return mOmbreOra
        End Get
        Set(ByVal Value As ClsOmbreOra())
            mOmbreOra = Value
        End Set
    End Property
    Public Property Oscur As ClsOscur
        Get
            Return mOscur
        End Get
        Set(ByVal Value As ClsOscur)
            mOscur = Value
        End Set
    End Property
    Public Property Scherm As ClsScherm
        Get
            Return mScherm
        End Get
        Set(ByVal Value As ClsScherm)
            mScherm = Value
            ' The new screen object needs the handler attached again, otherwise its GetFshut event
            ' would reach no one.
            AddHandler Scherm.GetFshut, AddressOf Me.SchermFshut
        End Set
    End Property
    Public Property Telaio As ClsTelaio
        Get
            Return mTelaio
        End Get
        Set(ByVal Value As ClsTelaio)
            mTelaio = Value
            AddHandler Telaio.GetArea, AddressOf TelaioArea
            AddHandler Telaio.SetUcalc, AddressOf SetUcalc
        End Set
    End Property
    Public Property Trasp As ClsTrasp
        Get
            Return mTrasp
        End Get
        Set(ByVal Value As ClsTrasp)
            mTrasp = Value
            AddHandler Trasp.NrVetriChanged, AddressOf AggiornaFw
            AddHandler Trasp.GetArea, AddressOf TraspArea
            AddHandler Trasp.SetUcalc, AddressOf SetUcalc
        End Set
    End Property
    Public Property Pann As ClsPareteTermica
        Get
            Return mPann
        End Get
        Set(ByVal Value As ClsPareteTermica)
            mPann = Value
            AddHandler Pann.GetArea, AddressOf PannArea
        End Set
    End Property

    Public Property GiuntoTrasp As ClsGiunto
        Get
            Return mGiuntoTrasp
        End Get
        Set(ByVal Value As ClsGiunto)
            mGiuntoTrasp = Value
            AddHandler GiuntoTrasp.GetLunghTot, AddressOf GiuntoTraspLunghTot
            AddHandler GiuntoTrasp.GetPsi, AddressOf GiuntoTraspPsi
            AddHandler GiuntoTrasp.SetUcalc, AddressOf SetUcalc
        End Set
    End Property

    Public Property GiuntoPann As ClsGiunto
        Get
            Return mGiuntoPann
        End Get
        Set(ByVal Value As ClsGiunto)
            mGiuntoPann = Value
            AddHandler GiuntoPann.GetLunghTot, AddressOf GiuntoPannLunghTot
            AddHandler GiuntoPann.SetUcalc, AddressOf SetUcalc
        End Set
    End Property
    Public Property IndQ As Byte
        Get
            Return mIndQ
        End Get
        Set(value As Byte)
            ' Any change of IndQ also resets Q to 1, so an explicitly entered Q is dropped in
            ' favour of the table value.
            If mIndQ = value Then Exit Property
            mIndQ = value
            Q = 1
        End Set
    End Property
    Public Property Q As Double
        Get
            ' Only the value 1 is treated as unset; e.g. IndQ 4 with mQ 1 returns QDef(3) = 2.5,
            ' and IndQ 0 or above 13 returns 1.
            If mQ <> 1 Then Return mQ
            Dim QDef() As Double = {1, 2, 2, 2.5, 3.5, 3.5, 4, 4.5, 6, 10, 10, 10, 10}
            If IndQ >= 1 AndAlso IndQ <= QDef.Length Then Return QDef(IndQ - 1)
            Return 1
        End Get
        Set(value As Double)
            mQ = value
        End Set
    End Property
    Public Property Eps As Double
        Get
            ' Eps is not stored here but on Trasp.EpsEst, so replacing Trasp changes what Eps
            ' returns.
            Return Trasp.EpsEst
        End Get
        Set(ByVal Value As Double)
            Trasp.EpsEst = Value
        End Set
    End Property
    Public ReadOnly Property Hpl(bShut As Byte) As Double
        Get
            ' bShut 0 works from U, any other value from Ushut, subtracting 0.17 from the
            ' reciprocal; e.g. U = 2 gives 1 / (0.5 - 0.17) ≈ 3.03.
            If bShut = 0 Then
                Return 1 / (1 / U - 0.17)
            Else
                Return 1 / (1 / Ushut - 0.17)
            End If
        End Get
    End Property
    Public Property TipoDato As Byte
        Get
            Return mTipoDato
        End Get
        Set(ByVal Value As Byte)
            mTipoDato = Value
            ' Keeps Telaio's TipoDato in step with this object's.
            Telaio.TipoDato = mTipoDato
        End Set
    End Property
    Public Overridable Sub TelaioArea()
        ' Handler for Telaio.GetArea: e.g. Area 2 with Ff 0.2 gives Telaio an area of 0.4.
        Telaio.Area = Ff * Area
    End Sub
    Public Overridable Sub TraspArea()
        ' BOpa 2 gives Trasp no area, BOpa 0 gives it the remaining (1 - Ff) * Area, and BOpa 1
        ' leaves Trasp.Area as it is.
        If BOpa = 2 Then Trasp.Area = 0 : Exit Sub
        If BOpa = 0 Then Trasp.Area = (1 - Ff) * Area
    End Sub
    ''' <summary>
    ''' Deliberately does nothing here; a subclass can override it to set the glazing joint length.
    ''' </summary>
    Public Overridable Sub GiuntoTraspLunghTot()
    End Sub
    Public Overridable Sub PannArea()
        ' Mirror of TraspArea: BOpa 0 zeroes Pann.Area, BOpa 2 gives it (1 - Ff) * Area, and BOpa
        ' 1 leaves it unchanged.
        If BOpa = 0 Then Pann.Area = 0 : Exit Sub
        If BOpa = 2 Then Pann.Area = (1 - Ff) * Area
    End Sub
    Public Sub GiuntoPannLunghTot()
        ' Sets the length only for Tipo below 5 with BOpa 1 or 2, or Tipo 5-8 with BOpa exactly 1;
        ' Tipo 9 and above are never set.
        If Tipo >= 9 Then Exit Sub
        If Tipo < 5 AndAlso BOpa < 1 Then Exit Sub
        If Tipo >= 5 AndAlso BOpa <> 1 Then Exit Sub
        ' Perimeter per sash times the number of sashes; e.g. Tipo 2, Lg 0.5 and Hg 0.4 give 2 *
        ' 0.9 * 2 = 3.6. Tipo 5-8 uses Hg2 instead of Hg.
        GiuntoPann.LunghTot = 2 * (Lg + If(Tipo < 5, Hg, Hg2)) * NrAnte
    End Sub
    Public Sub GiuntoTraspPsi()
        ' With fewer than two panes, the glazing joint gets Psi 0 and none of the tables below
        ' apply.
        If Trasp.NrVetri < 2 Then
            GiuntoTrasp.Psi = 0
            Exit Sub
        End If
        ' Counts low-emissivity faces (at most 0.8): the inner face of pane 1, the outer face of
        ' the last pane, and each middle pane once if either of its faces qualifies.
        Dim bVetrBasso As Integer = 0
        If Trasp(1).epsInt <= 0.8 Then bVetrBasso += 1
        For i As Integer = 2 To Trasp.NrVetri
            If i = Trasp.NrVetri Then
                If Trasp(i).epsEst <= 0.8 Then bVetrBasso += 1
            ElseIf Trasp(i).epsInt <= 0.8 Or Trasp(i).epsEst <= 0.8 Then
                bVetrBasso += 1
            End If
        Next i
        ' Example: three panes with one counted face leave 3 - 1 = 2 > 1, so the first table
        ' applies; Telaio.IndMat 6, 7 or any other value then picks the pair, and BMiglio = 1
        ' picks the lower value of each pair.
        If Trasp.NrVetri - bVetrBasso > 1 Then
            Select Case Telaio.IndMat
                Case 6
                    GiuntoTrasp.Psi = If(GiuntoTrasp.BMiglio = 1, 0.01, 0.02)
                Case 7
                    GiuntoTrasp.Psi = If(GiuntoTrasp.BMiglio = 1, 0.06, 0.08)
                Case Else
                    GiuntoTrasp.Psi = If(GiuntoTrasp.BMiglio = 1, 0.05, 0.06)
            End Select
        Else
            Select Case Telaio.IndMat
                Case 6
                    GiuntoTrasp.Psi = If(GiuntoTrasp.BMiglio = 1, 0.04, 0.05)
                Case 7
                    GiuntoTrasp.Psi = If(GiuntoTrasp.BMiglio = 1, 0.08, 0.11)
                Case Else
                    GiuntoTrasp.Psi = If(GiuntoTrasp.BMiglio = 1, 0.06, 0.08)
            End Select
        End If
    End Sub
    Public Sub SchermFshut()
        ' Fshut becomes GglSh / Ggl, or 1 when Ggl is 0 to avoid dividing by zero. With TipoCalc
        ' 1, GglSh is Ggl * Fshut, so the ratio gives back the current Fshut.
        Scherm.Fshut = If(Trasp.Ggl = 0, 1, GglSh / Trasp.Ggl)
    End Sub
    Public Property Ff As Double
        Get
            Return mFf
        End Get
        Set(ByVal Value As Double)
            If mFf = Value Then Exit Property
            mFf = Value
            ' The flag set is Telaio's own, not this object's _bCalcU.
            Telaio.BcalcU = True
        End Set
    End Property
    Public ReadOnly Property GglSh As Double
        Get
            ' TipoCalc 0 returns Ggl unchanged, 1 scales it by Fshut, and 2 computes it from the
            ' screen's Tau, Rho and Alpha according to Besterna.
            Select Case Scherm.TipoCalc
                Case 0 : Return Trasp.Ggl
                Case 1 : Return Trasp.Ggl * Scherm.Fshut
                Case 2
                    Dim Uest, Uvetro, Rse As Double
                    Select Case Scherm.Besterna
                        Case 0
                            Rse = 30
                            ' Uest is the reciprocal sum of Trasp.U and Rse; Trasp.U = 0 is
                            ' handled separately because 1 / 0 would otherwise enter the sum.
                            Uest = If(Trasp.U = 0, Rse, 1 / (1 / Trasp.U + 1 / Rse))
                            Return Trasp.Ggl * (1 - Trasp.Ggl * Scherm.Rho - Scherm.Alpha * Uest / Rse)
                        Case 1 'interna all'intercapedine
                            ' With the screen in the cavity, a fixed Uvetro of 5 and Rse of 10
                            ' join Trasp.U in the reciprocal sum.
                            Uvetro = 5 : Rse = 10
                            If Trasp.U = 0 Then
                                Uest = 1 / (1 / Uvetro + 1 / Rse)
                            Else
                                Uest = 1 / (1 / Trasp.U + 1 / Uvetro + 1 / Rse)
                            End If
                            Return Scherm.Tau * Trasp.Ggl + Scherm.Alpha * Uest / Rse + Scherm.Tau * (1 - Trasp.Ggl) * Uest / Uvetro
                        Case 2 'direttamente a contatto con il vetro
                            Uvetro = 3
                            ' With the screen on the glass, only Trasp.U and Uvetro 3 enter Uest.
                            If Trasp.U = 0 Then Uest = Uvetro Else Uest = 1 / (1 / Trasp.U + 1 / Uvetro)
                            Return Trasp.Ggl * Scherm.Tau + Trasp.Ggl * (Scherm.Alpha + (1 - Trasp.Ggl) * Scherm.Rho) * Uest / Uvetro
                    End Select
            End Select
            ' Reached for any TipoCalc above 2 or any Besterna above 2, making GglSh 0 and
            ' therefore Fshut 0 in SchermFshut.
            Return 0
        End Get
    End Property
    Public ReadOnly Property Ggln As Double
        Get
            Return Trasp.Ggln
        End Get
    End Property
    Public Property U As Double
        Get
            ' A lazy cache: the first read after a child's SetUcalc, a size change or Area change
            ' calls CalcU once and then serves the stored value.
            If _bCalcU Then
                mU = CalcU()
                _bCalcU = False
            End If
            Return mU
        End Get
        Set(ByVal Value As Double)
            ' An explicit assignment clears the dirty flag so the value sticks; assigning the
            ' value already stored returns early and leaves a pending recomputation in place.
            If mU = Value Then Exit Property
            mU = Value
            _bCalcU = False
        End Set
    End Property
    Public Property BcalcU As Boolean
        Get
            Return _bCalcU
        End Get
        Set(ByVal Value As Boolean)
            _bCalcU = Value
        End Set
    End Property
    ''' <summary>
    ''' Shared handler for the SetUcalc events of Trasp, Telaio and both joints.
    ''' </summary>
    Public Sub SetUcalc()
        _bCalcU = True
    End Sub
    Public Function CalcU() As Double
        ' A zero Area returns 0 instead of dividing by zero.
        If Area = 0 Then Return 0
        ' Sums U times area for the glazing, Telaio and Pann and Psi times length for both joints,
        ' then divides by Area. A part contributes only through its own nonzero area or length,
        ' which the area handlers set according to BOpa.
        Return (Trasp.U * Trasp.Area + Telaio.U * Telaio.Area + Pann.U * Pann.Area + GiuntoTrasp.Psi * GiuntoTrasp.LunghTot + GiuntoPann.Psi * GiuntoPann.LunghTot) / Area
    End Function
    Public ReadOnly Property Ushut As Double
        Get
            ' U = 0 returns 0 and avoids the reciprocal.
            If U = 0 Then Return U
            ' Example: U 2 with DeltaR 0.2 gives 1 / (0.5 + 0.2) ≈ 1.43.
            Return 1 / (1 / U + Oscur.DeltaR)
        End Get
    End Property
    Public ReadOnly Property Ucorr As Double
        Get
            If U = 0 Then Return U
            ' Blends the two by Scherm.Fshut; with Fshut 0.6 and the figures above, 0.6 * 1.43 +
            ' 0.4 * 2 ≈ 1.66.
            Return Ushut * Scherm.Fshut + U * (1 - Scherm.Fshut)
        End Get
    End Property
    ''' <summary>
    ''' Runs when Trasp reports a new pane count, reading the Fw rows for that count through the
    ''' shared conn connection.
    ''' </summary>
    Private Sub AggiornaFw()
        Dim cmd As New OleDbCommand(String.Format("SELECT * FROM Fw WHERE vetri={0} ORDER BY ID", Trasp.NrVetri), conn)
        Dim DR As OleDbDataReader = cmd.ExecuteReader
        While DR.Read
            For orient As Integer = 0 To 8
                ' Columns 3 to 11 of each row feed orientations 0 to 8 for the row's month; months
                ' with no row keep their previous values.
                mFw(orient, DR("mese")) = DR(orient + 3)
            Next
        End While
        DR.Close()
    End Sub
    ''' <summary>
    ''' Blends a diffuse factor of 0.8 and a direct factor that depends on the sun angle, weighting
    ''' them by the two irradiances; Idiff + Idir = 0 gives 0 / 0.
    ''' </summary>
    Public Function Fw(ByVal Idiff As Double, ByVal Idir As Double, ByVal angSole As Double) As Double
        Dim trasfDif As Double = 0.8
        Dim trasfDir As Double
        Dim ang As Double = angSole / 90
        trasfDir = 1 - 0.25 / Q * ang * ang
        ' Exp(k * Log(ang)) is ang to the power k, and it is guarded by ang > 0 because Log(0) is
        ' minus infinity; at ang = 0, trasfDir is exactly 1.
        If ang > 0 Then _
            trasfDir += -8 * Math.Exp((5.2 + 0.7 * Q) * Math.Log(ang)) + (7 + 0.25 / Q) * Math.Exp((5.26 + 0.06 * Trasp.NrVetri + (0.73 + 0.04 * Trasp.NrVetri) * Q) * Math.Log(ang))
        ' Clamps the direct factor at 0 so high angles cannot give a negative contribution.
        If trasfDir < 0 Then trasfDir = 0
        Return (trasfDif * Idiff + trasfDir * Idir) / (Idiff + Idir)
    End Function
    Public Function AsolEst(ByVal indOrient As Integer) As Double
        ' Uses month 7 of mFw and the current Fshut instead of the monthly shading factors.
        Return Scherm.Fshut * Trasp.Ggln * mFw(indOrient, 7) * (1 - Ff) * Area * Nr(indOrient)
    End Function
    Public Function Asol(ByVal indOrient As Integer, ByVal indMese As Integer) As Double
        ' CalcFshGl must run first, because the next line reads the FshGl value it fills for that
        ' orientation and month.
        Ombre.CalcFshGl(Scherm.Fshut, indOrient, indMese)
        Return Ombre.FshGl(indOrient, indMese) * Trasp.Ggln * mFw(indOrient, indMese) * (1 - Ff) * Area * Nr(indOrient)
    End Function
    Public Function AsolRif(ByVal indOrient As Integer, ByVal indMese As Integer) As Double
        ' Same pattern as Asol, but uses the reference Fshut and the Rif factor pair.
        Ombre.CalcFshGlRif(Scherm.FshutRif, indOrient, indMese)
        Return Ombre.FshGlRif(indOrient, indMese) * Trasp.Ggln * mFw(indOrient, indMese) * (1 - Ff) * Area * Nr(indOrient)
    End Function
    Public Function UcorrRif(ByVal Ur As Double) As Double
        If Ur = 0 Then Return 0
        ' Same blend as Ucorr, but applied to a given Ur; the local Ushut hides the property of
        ' the same name.
        Dim Ushut As Double = 1 / (1 / Ur + Oscur.DeltaR)
        Return Scherm.Fshut * Ushut + (1 - Scherm.Fshut) * Ur
    End Function

    ''' <summary>
    ''' Lists the stored windows in the import grid: the row header holds the ID, and columns 2-4
    ''' hold descr, U and area.
    ''' </summary>
    Public Overrides Sub LoadGrdImp(ByRef cmd As IDbCommand, ByRef grdImp As DataGridView)
        cmd.CommandText = "SELECT * FROM finestre ORDER BY ID"
        grdImp.Columns(1).Visible = False : grdImp.Columns(3).Visible = True : grdImp.Columns(4).Visible = True
        grdImp.Columns(3).HeaderCell.Value = "Uw [W/m²K]"
        grdImp.Columns(4).HeaderCell.Value = "Aw [m²]"
        grdImp.Columns(3).DefaultCellStyle.Format = "N3"
        grdImp.Columns(4).DefaultCellStyle.Format = "N2"
        Dim DR As IDataReader
        ' Tables whose key column is still named IDfin make the first query fail, so the query is
        ' retried with that name.
        Try
            DR = cmd.ExecuteReader()
        Catch
            cmd.CommandText = cmd.CommandText.Replace("ID", "IDfin")
            DR = cmd.ExecuteReader()
        End Try

        With grdImp.Rows
            .Clear() : Dim i As Integer = 0
            While DR.Read()
                .Add()
                With .Item(i)
                    Try
                        .HeaderCell.Value = DR("ID").ToString
                    Catch
                        .HeaderCell.Value = DR("IDfin").ToString
                    End Try
                    .Cells(2).Value = DR("descr").ToString
                    .Cells(3).Value = CDbl(DR("U"))
                    .Cells(4).Value = CDbl(DR("area"))
                End With
                i = i + 1
            End While
        End With
        DR.Close()
        ' Leaves the grid with no selected cell after reloading it.
        grdImp.CurrentCell = Nothing
    End Sub
    ''' <summary>
    ''' Builds one ClsFinestra for each ticked grid row, advancing the progress bar once per row
    ''' whether or not the row is imported.
    ''' </summary>
    Public Overrides Function Importa(ByRef cmd As IDbCommand, ByRef grdImp As DataGridView, ByRef prgImporta As ProgressBar, Optional ByVal clima As ClsClimaOra = Nothing, Optional ByVal bMisInt As Byte = 0) As IEnumerable(Of ClsInvolucro)
        prgImporta.Maximum = grdImp.Rows.Count
        prgImporta.Value = 0
        Dim elenco As New ObservableCollection(Of ClsInvolucro)
        For i As Integer = 0 To grdImp.Rows.Count - 1
            prgImporta.Value += 1
            If CBool(grdImp.Rows(i).Cells(0).Value) Then
                Dim id As Integer = CInt(grdImp.Rows(i).HeaderCell.Value)
                Dim finestra As New ClsFinestra(clima)
                ' The reader overload is chosen by the command's runtime type: OleDb commands use
                ' the OleDb Apri, and all others are cast to a SQLite connection.
                If TypeOf cmd Is OleDbCommand Then finestra.Apri(CType(cmd.Connection, OleDbConnection), id) Else finestra.Apri(CType(cmd.Connection, SQLite.SQLiteConnection), id)
                elenco.Add(finestra)
            End If
        Next
        Return elenco
    End Function

    ''' <summary>
    ''' Fills fields straight from the reader, so the Area and U setters are bypassed and the stored
    ''' U is kept without recomputation.
    ''' </summary>
    Public Overridable Sub Apri(DR As IDataReader)
        Descr = DR("descr").ToString
        ' Columns read inside this Try are optional: the first missing one skips the rest of the
        ' block, and those fields keep their previous values.
        Try
            mTipo = CByte(DR("tipo"))
            mLw = CDbl(DR("Lw"))
            mHw = CDbl(DR("Hw"))
            mLg = CDbl(DR("Lg"))
            mHg = CDbl(DR("Hg"))
            mHg2 = CDbl(DR("Hg2"))
            mBopa = CByte(DR("opa"))
        Catch
        End Try
        ' Area, the Trasp indices, Ff, U and eps are read outside any Try, so a missing column
        ' there raises an error to the caller.
        mArea = CDbl(DR("area"))
        Try
            mTipoDato = CByte(DR("tipoDato"))
        Catch
        End Try
        Trasp.IndSpess = CByte(DR("indSpess")) : Trasp.IndEps = CByte(DR("indEps")) : Trasp.IndGas = CByte(DR("indGas"))
        mFf = CDbl(DR("Ff")) : mU = CDbl(DR("U")) : Eps = CDbl(DR("eps"))
        Try
            mIndQ = CByte(DR("indQ")) : mQ = CDbl(DR("Q"))
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Reads the finestre row and then the child parts; the row must be applied first because BOpa
    ''' decides which children are loaded.
    ''' </summary>
    Public Overridable Sub Apri(cnn As OleDbConnection, ID As Integer)
        Dim cmd As New OleDbCommand

        Dim sql As String = String.Format("SELECT * FROM finestre WHERE ID={0}", ID)
        cmd.Connection = cnn
        cmd.CommandText = sql
        Dim DR As OleDbDataReader
        Try
            DR = cmd.ExecuteReader
        Catch
            cmd.CommandText = sql.Replace("ID", "IDfin")
            DR = cmd.ExecuteReader
        End Try
        If DR.HasRows Then
            DR.Read()
            Apri(DR) : DR.Close()
            Telaio.Apri(cnn, ID)
            ' Trasp and its joint are loaded only for BOpa 0 or 1, and Pann with its joint only
            ' for BOpa 1 or 2; Oscur and Scherm are always loaded.
            If BOpa < 2 Then Trasp.Apri(cnn, ID) : GiuntoTrasp.Apri(cnn, ID, 1, "finGiunti")
            If BOpa > 0 Then Pann.Apri(cnn, "pannelli", "pannelliMat", ID, 0, "") : GiuntoPann.Apri(cnn, ID, 2, "finGiunti")
            Oscur.Apri(cnn, ID)
            Scherm.Apri(cnn, ID)
        End If
    End Sub
    ''' <summary>
    ''' SQLite counterpart of the OleDb Apri, with the same IDfin fallback and the same BOpa rules
    ''' for the children.
    ''' </summary>
    Public Overridable Sub Apri(cnn As SQLite.SQLiteConnection, ID As Integer)
        Dim cmd As New SQLite.SQLiteCommand

        Dim sql As String = String.Format("SELECT * FROM finestre WHERE ID={0}", ID)
        cmd.Connection = cnn
        cmd.CommandText = sql
        Dim DR As SQLite.SQLiteDataReader
        Try
            DR = cmd.ExecuteReader
        Catch
            cmd.CommandText = sql.Replace("ID", "IDfin")
            DR = cmd.ExecuteReader
        End Try

        If DR.HasRows Then
            DR.Read()
            Apri(DR) : DR.Close()
            Telaio.Apri(cnn, ID)
            If BOpa < 2 Then Trasp.Apri(cnn, ID) : GiuntoTrasp.Apri(cnn, ID, 1, "finGiunti")
            If BOpa > 0 Then Pann.Apri(cnn, "pannelli", "pannelliMat", ID, 0, "") : GiuntoPann.Apri(cnn, ID, 2, "finGiunti")
            Oscur.Apri(cnn, ID)
            Scherm.Apri(cnn, ID)
        End If
    End Sub
    ''' <summary>
    ''' Applies one finOrient row: its count goes into Nr, and its sizes and angles go into Ombre
    ''' for that orientation.
    ''' </summary>
    Public Sub ApriOrient(ByVal DR As IDataReader)
        Dim IO As Integer = CInt(DR("orient"))
        Nr(IO) = CInt(DR("nr"))
        With Ombre
            ' The L0-H2 columns are optional per pair; a missing pair leaves the earlier values in
            ' Ombre.
            For i As Integer = 0 To 2
                Try
                    .L(i, IO) = CDbl(DR("L" & i))
                    .H(i, IO) = CDbl(DR("H" & i))
                Catch
                End Try
            Next
            .Ang(0, IO) = CDbl(DR("angOstrEst"))
            .Ang(1, IO) = CDbl(DR("angAggOrizz"))
            .Ang(2, IO) = CDbl(DR("angAggVert"))
        End With
    End Sub
    ''' <summary>
    ''' Inserts the finestre row and then saves the children with the same BOpa rules as Apri;
    ''' reading U here recomputes it first if it is flagged.
    ''' </summary>
    Public Overridable Sub Salva(ByVal cnn As OleDbConnection, ByVal ID As Integer)
        Dim cmd As New OleDbCommand("", cnn)
        cmd.CommandText = "INSERT INTO finestre (ID, Descr, Area, Ff, U, Eps, TipoDato, IndSpess, IndEps, IndGas, IndQ, Q, Tipo, opa, Lw, Hw, Lg, Hg, Hg2) VALUES (@ID, @descr, @area, @Ff, @U, @eps, @tipoDato, @indSpess, @indEps, @indGas, @indQ, @Q, @tipo, @opa, @Lw, @Hw, @Lg, @Hg, @Hg2)"
        ' OleDb binds parameters by position, not by name, so the order of these AddWithValue
        ' calls must match the column list.
        With cmd.Parameters
            .AddWithValue("@ID", ID)
            .AddWithValue("@descr", If(Descr, ""))
            .AddWithValue("@area", Area)
            .AddWithValue("@Ff", Ff)
            .AddWithValue("@U", U)
            .AddWithValue("@eps", Eps)
            .AddWithValue("@tipoDato", TipoDato)
            .AddWithValue("@indSpess", Trasp.IndSpess)
            .AddWithValue("@indEps", Trasp.IndEps)
            .AddWithValue("@indGas", Trasp.IndGas)
            .AddWithValue("@indQ", IndQ)
            ' Writes mQ rather than Q, so a value derived from IndQ is stored as 1 and derived
            ' again on load.
            .AddWithValue("@Q", mQ)
            .AddWithValue("@tipo", Tipo)
            .AddWithValue("@opa", BOpa)
            .AddWithValue("@Lw", Lw)
            .AddWithValue("@Hw", Hw)
            .AddWithValue("@Lg", Lg)
            .AddWithValue("@Hg", Hg)
            .AddWithValue("@Hg2", Hg2)
        End With
        cmd.ExecuteNonQuery()
        Telaio.Salva(cnn, ID)
        If BOpa < 2 Then Trasp.Salva(cnn, ID) : GiuntoTrasp.Salva(cnn, ID, 1, "finGiunti")
        If BOpa > 0 Then Pann.Salva(cnn, "pannelli", "pannelliMat", ID, 0) : GiuntoPann.Salva(cnn, ID, 2, "finGiunti")
        Oscur.Salva(cnn, ID)
        If Scherm.TipoCalc > 0 Then Scherm.Salva(cnn, ID)
    End Sub
    ''' <summary>
    ''' Saves shading and updates the count only for orientations with elements; the UPDATE changes
    ''' nothing if no finOrient row matches.
    ''' </summary>
    Public Sub SalvaOrient(ByVal cnn As OleDbConnection, ByVal ID As Integer)
        Dim cmd As New OleDbCommand("", cnn)
        For i As Integer = 0 To 8
            If mNr(i) > 0 Then
                Ombre.Salva(cnn, ID, i)
                cmd.CommandText = String.Format("UPDATE finOrient SET nr={0} WHERE ID={1} AND orient={2}", Nr(i), ID, i)
                cmd.ExecuteNonQuery()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Records the link in finProg, copies the size to the finestre row keyed by IDprog, and writes
    ''' one finOrient row for each of the nine orientations, including those with count 0.
    ''' </summary>
    Public Sub Salva(ByVal cnn As OleDbConnection, ByVal IDzona As Integer, ByVal IDstrutt As Integer, ByVal IDfin As Integer, ByVal IDprog As Integer)
        Dim cmd As New OleDbCommand("INSERT INTO finProg (IDzona,IDstrutt,IDfin,IDprog) VALUES (" & IDzona & "," & IDstrutt & "," & IDfin & "," & IDprog & ")", cnn)
        cmd.ExecuteNonQuery()
        ' Size is written only when both Lw and Hw are nonzero.
        If Lw * Hw > 0 Then
            cmd.CommandText = "UPDATE finestre SET Lw=" & VirgPunto(Lw.ToString) & ", Hw=" & VirgPunto(Hw.ToString) & " WHERE ID=" & IDprog
            cmd.ExecuteNonQuery()
        End If

        With Ombre
            For h As Integer = 0 To 8
                cmd.CommandText = "INSERT INTO finOrient (ID,orient,nr,angOstrEst,angAggOrizz,angAggVert)" &
                    " VALUES (" & IDfin & "," & h & "," & Nr(h) & "," & VirgPunto(.Ang(0, h).ToString) & "," & VirgPunto(.Ang(1, h).ToString) & "," & VirgPunto(.Ang(2, h).ToString) & ")"
                cmd.ExecuteNonQuery()
            Next
        End With
        ' Hourly shading is saved only when the hourly array exists.
        If OmbreOra Is Nothing Then Exit Sub
        For h As Integer = 0 To 8
            OmbreOra(h).Salva(cnn, 0, IDfin, h)
        Next
    End Sub
    ''' <summary>
    ''' Inserts the core columns first and then fills the rest with separate UPDATEs, so each
    ''' optional column can fail on its own.
    ''' </summary>
    Public Overridable Sub Salva(ByVal cnn As SQLite.SQLiteConnection, ByVal ID As Integer)
        Dim cmd As New SQLite.SQLiteCommand("", cnn)
        cmd.CommandText = String.Format("INSERT INTO finestre (ID,descr,area,Ff,U,eps) VALUES ({0},@descr,{1},{2},{3},{4})", ID, VirgPunto(Area.ToString), VirgPunto(Ff.ToString), VirgPunto(U.ToString), VirgPunto(Eps.ToString))
        cmd.Parameters.AddWithValue("@descr", If(Descr, ""))
        ' On a missing table it creates the schema; on any other error it tries renaming IDfin to
        ' ID. Either way the insert is then retried once.
        Try
            cmd.ExecuteNonQuery()
        Catch err As Exception
            If err.Message Like "*no such table*" Then
                CreaTab(cnn)
            Else
                Try
                    Dim cmdRename As New SQLite.SQLiteCommand("ALTER TABLE finestre RENAME COLUMN IDfin TO ID", cnn) : cmdRename.ExecuteNonQuery()
                Catch
                End Try
            End If
            cmd.ExecuteNonQuery()
        End Try
        cmd.Parameters.Clear()
        Try
            cmd.CommandText = String.Format("UPDATE finestre SET tipoDato={0} WHERE ID={1}", TipoDato, ID) : cmd.ExecuteNonQuery()
        Catch
        End Try
        cmd.CommandText = String.Format("UPDATE finestre SET indSpess={0}, indEps={1}, indGas={2} WHERE ID={3}", Trasp.IndSpess, Trasp.IndEps, Trasp.IndGas, ID) : cmd.ExecuteNonQuery()
        ' If the indQ column is missing it is added, existing rows are set to 0, and the update is
        ' run again.
        Try
            cmd.CommandText = String.Format("UPDATE finestre SET indQ={0} WHERE ID={1}", IndQ, ID) : cmd.ExecuteNonQuery()
        Catch
            cmd.CommandText = "ALTER TABLE finestre ADD indQ INTEGER DEFAULT 0" : cmd.ExecuteNonQuery()
            cmd.CommandText = "UPDATE finestre SET indQ=0" : cmd.ExecuteNonQuery()
            cmd.CommandText = String.Format("UPDATE finestre SET indQ={0} WHERE ID={1}", IndQ, ID) : cmd.ExecuteNonQuery()
        End Try
        cmd.CommandText = String.Format("UPDATE finestre SET tipo={0},opa={1},Lw={2},Hw={3},Lg={4},Hg={5},Hg2={6} WHERE ID={7}", Tipo, BOpa, VirgPunto(Lw.ToString), VirgPunto(Hw.ToString), VirgPunto(Lg.ToString), VirgPunto(Hg.ToString), VirgPunto(Hg2.ToString), ID)
        cmd.ExecuteNonQuery()
        Try
            ' Parameters were cleared earlier, so only @Q and @ID are bound here; a failure is
            ' ignored and leaves Q at its column default.
            cmd.CommandText = "UPDATE finestre SET Q=@Q WHERE ID=@ID" : cmd.Parameters.AddWithValue("@Q", mQ) : cmd.Parameters.AddWithValue("@ID", ID) : cmd.ExecuteNonQuery()
        Catch
        End Try

        Telaio.Salva(cnn, ID)
        If BOpa < 2 Then Trasp.Salva(cnn, ID) : GiuntoTrasp.Salva(cnn, ID, 1, "finGiunti")
        If BOpa > 0 Then Pann.Salva(cnn, "pannelli", "pannelliMat", ID, 0) : GiuntoPann.Salva(cnn, ID, 2, "finGiunti")
        Oscur.Salva(cnn, ID)
        If Scherm.TipoCalc > 0 Then Scherm.Salva(cnn, ID)
    End Sub
    ''' <summary>
    ''' Saves under the ID of an existing row with the same descr, after deleting that row, or under
    ''' MAX(ID) + 1; bSalva is passed by reference so the chosen overwrite mode carries over to
    ''' later calls.
    ''' </summary>
    Public Overridable Sub Salva(ByVal cnn As SQLite.SQLiteConnection, ByRef bSalva As ZenvozoIO.Salva)
        Dim cmd As New SQLite.SQLiteCommand("SELECT * FROM finestre WHERE descr=@descr", cnn)
        cmd.Parameters.AddWithValue("@descr", If(Descr, ""))
        Dim DR As SQLite.SQLiteDataReader
        Dim IDfinestra As Integer = 1
        Try
            DR = cmd.ExecuteReader
            If DR.HasRows Then
                ' In the Sì and No modes a dialog asks and its result becomes the new mode; a
                ' negative result returns without saving.
                If bSalva = ZenvozoIO.Salva.Sì Or bSalva = ZenvozoIO.Salva.No Then
                    Dim frmSalva As New FrmSalvaProgToArch
                    frmSalva.lblSalva.Text = String.Format("Elemento '{0}' già presente, sovrascrivere?", Descr)
                    frmSalva.ShowDialog() : bSalva = frmSalva.DR
                    If bSalva < 0 Then Exit Sub
                ElseIf bSalva = ZenvozoIO.Salva.Chiedi Then
                    If MessageBox.Show(String.Format("Elemento '{0}' già presente, sovrascrivere?", Descr), "Salva", MessageBoxButtons.YesNo) = DialogResult.No Then DR.Close() : Exit Sub
                    bSalva = ZenvozoIO.Salva.Sì
                End If
                DR.Read()
                Try
                    IDfinestra = CInt(DR("ID"))
                Catch
                    IDfinestra = CInt(DR("IDfin"))
                End Try
                DR.Close()
                ' The old row and all its children are deleted so the following Salva can insert
                ' afresh under the same ID.
                Elimina(cnn, IDfinestra)
            Else
                DR.Close()
                cmd.Parameters.Clear()
                cmd.CommandText = "SELECT MAX(ID) FROM finestre"
                Try
                    ' An empty table or a missing ID column makes this fail and falls back to
                    ' IDfin; if that also fails, the ID stays at 1.
                    IDfinestra = CType(cmd.ExecuteScalar, Integer) + 1
                Catch
                    cmd.CommandText = cmd.CommandText.Replace("ID", "IDfin")
                    Try
                        IDfinestra = CType(cmd.ExecuteScalar, Integer) + 1
                    Catch
                    End Try
                End Try

                If bSalva = ZenvozoIO.Salva.Chiedi Then bSalva = ZenvozoIO.Salva.Sì
            End If
        Catch err As Exception
            ' A missing table is created so the Salva below can insert; other errors fall through
            ' to the save with the current ID.
            If err.Message Like "*no such table*" Then CreaTab(cnn)
            If bSalva = ZenvozoIO.Salva.Chiedi Then bSalva = ZenvozoIO.Salva.Sì
        End Try
        Salva(cnn, IDfinestra)
    End Sub
    ''' <summary>
    ''' Saves the shading first and then sets nr on each orientation row, renaming IDfin to ID once
    ''' if an UPDATE fails.
    ''' </summary>
    Public Sub SalvaOrient(ByVal cnn As SQLite.SQLiteConnection, ByVal ID As Integer)
        Ombre.Salva(cnn, ID)
        Dim cmd As New SQLite.SQLiteCommand(cnn)
        For i As Integer = 0 To 8
            cmd.CommandText = String.Format("UPDATE finOrient SET nr={0} WHERE ID={1} AND orient={2}", Nr(i), ID, i)
            Try
                cmd.ExecuteNonQuery()
            Catch
                Dim cmdRename As New SQLite.SQLiteCommand("ALTER TABLE finOrient RENAME COLUMN IDfin TO ID", cnn) : cmdRename.ExecuteNonQuery()
                cmd.ExecuteNonQuery()
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Deletes the row with the same missing-table and rename fallbacks as Salva, then removes
    ''' every child part regardless of BOpa and finally the orientation rows.
    ''' </summary>
    Public Overridable Sub Elimina(cnn As SQLite.SQLiteConnection, ID As Integer)
        Dim cmd As New SQLite.SQLiteCommand(String.Format("DELETE FROM finestre WHERE ID={0}", ID), cnn)
        Try
            cmd.ExecuteNonQuery()
        Catch err As Exception
            If err.Message Like "*no such table*" Then
                CreaTab(cnn)
            Else
                Try
                    Dim cmdRename As New SQLite.SQLiteCommand("ALTER TABLE finestre RENAME COLUMN IDfin TO ID", cnn) : cmdRename.ExecuteNonQuery()
                    cmd.ExecuteNonQuery()
                Catch
                End Try
            End If
        End Try
        Telaio.Elimina(cnn, ID)
        Trasp.Elimina(cnn, ID) : GiuntoTrasp.Elimina(cnn, ID, 1)
        Pann.Elimina(cnn, "pannelli", "ID", ID) : GiuntoPann.Elimina(cnn, ID, 2)
        Oscur.Elimina(cnn, ID)
        Scherm.Elimina(cnn, ID)
        cmd.CommandText = String.Format("DELETE FROM finOrient WHERE ID={0}", ID)

        Try
            cmd.ExecuteNonQuery()
        Catch
            Dim cmdRename As New SQLite.SQLiteCommand("ALTER TABLE finOrient RENAME COLUMN IDfin TO ID", cnn) : cmdRename.ExecuteNonQuery()
            cmd.ExecuteNonQuery()
        End Try

    End Sub

    ''' <summary>
    ''' Creates finestre with every column the Salva and Apri methods use, then asks each child to
    ''' create its own tables, and finally creates finOrient. Q defaults to 1 to match the "unset"
    ''' value of mQ.
    ''' </summary>
    Public Overridable Sub CreaTab(ByVal cnn As SQLite.SQLiteConnection)
        Dim sql As String = "CREATE TABLE finestre (
        ID INT DEFAULT 0,
        descr VARCHAR(255),
        area DOUBLE DEFAULT 0,
        Ff DOUBLE DEFAULT 0,
        U DOUBLE DEFAULT 0,
        eps DOUBLE DEFAULT 0,

        tipoDato TINYINT DEFAULT 0,
        indSpess TINYINT DEFAULT 0,
        indEps TINYINT DEFAULT 0,
        indGas TINYINT DEFAULT 0,

        tipo TINYINT DEFAULT 0,
        opa TINYINT DEFAULT 0,
        Lw DOUBLE DEFAULT 0,
        Hw DOUBLE DEFAULT 0,
        Lg DOUBLE DEFAULT 0,
        Hg DOUBLE DEFAULT 0,
        Hg2 DOUBLE DEFAULT 0,

        indQ TINYINT DEFAULT 0,
        Q DOUBLE DEFAULT 1,
        g DOUBLE DEFAULT 0)"
        Dim cmd As New SQLite.SQLiteCommand(sql, cnn) : cmd.ExecuteNonQuery()
        Telaio.CreaTab(cnn)
        Trasp.CreaTab(cnn)
        GiuntoTrasp.CreaTab(cnn, "finGiunti")
        Pann.CreaTab(cnn, "pannelli")
        Oscur.CreaTab(cnn)
        Scherm.CreaTab(cnn)

        ' One row per element and orientation, keyed by ID and orient, holding the count, three
        ' angles and up to three size pairs read by ApriOrient.
        sql = "CREATE TABLE finOrient (
        ID INT DEFAULT 0,
        orient TINYINT DEFAULT 0,
        nr INT DEFAULT 0,
        angOstrEst DOUBLE DEFAULT 0,
        angAggOrizz DOUBLE DEFAULT 0,
        angAggVert DOUBLE DEFAULT 0,
        L0 DOUBLE DEFAULT 0,
        H0 DOUBLE DEFAULT 0,
        L1 DOUBLE DEFAULT 0,
        H1 DOUBLE DEFAULT 0,
        L2 DOUBLE DEFAULT 0,
        H2 DOUBLE DEFAULT 0)"
        cmd.CommandText = sql : cmd.ExecuteNonQuery()
    End Sub

End Class
