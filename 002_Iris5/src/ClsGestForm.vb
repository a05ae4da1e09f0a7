''' <summary>
''' Keeps two flat thickness vectors, one horizontal and one vertical, that mirror thicknesses held
''' in a ClsPonte model, and lets callers edit them by index. The base constructor stores the model
''' and calls the subclass's CalcDim, which sizes both vectors and copies thicknesses in from the
''' node grid nodo.mat and the material lists ParInf, ParSup and SolDx. Writing through SpessOrizz
''' or SpessVert stores the value in the vector first, then calls the subclass's SetSpess routine,
''' which maps the index back to its source object and calls mPonte.CalcSpess. All subclasses except
''' ClsGestFormC order each vector as mirrored leading extras, then main materials, then trailing
''' extras. Each VisMenu reports, for one grid cell, which of the two thicknesses may be edited.
''' </summary>
Public MustInherit Class ClsGestForm
    ''' <summary>
    ''' Model whose nodo grid, wall material lists and CalcSpess recalculation the subclasses read
    ''' and write; the same reference is also exposed as Ponte.
    ''' </summary>
    Protected mPonte As ClsPonte
    ''' <summary>
    ''' Vertical thickness vector; only CalcDim reallocates it, so its length stays fixed until
    ''' CalcDim runs again.
    ''' </summary>
    Protected mSpessVert() As Double
    ''' <summary>
    ''' Horizontal thickness vector, filled and resized by CalcDim in the same way as mSpessVert.
    ''' </summary>
    Protected mSpessOrizz() As Double
    ''' <summary>
    ''' Used as the ReDim upper bound, so the vector has mDimOrizz + 1 slots. CalcDim fills indices
    ''' 0 to mDimOrizz - 1, and the last slot keeps 0 unless it is written through SpessOrizz.
    ''' </summary>
    Protected mDimOrizz As Integer
    Protected mDimVert As Integer
    ''' <summary>
    ''' Start indices returned by InitOrizz and InitVert. They are 0 unless a subclass constructor
    ''' sets them, which happens only after CalcDim has already run.
    ''' </summary>
    Protected mInitOrizz As Byte
    Protected mInitVert As Byte
    ''' <summary>Indice vettore spessori orizzontale di partenza</summary>
    ReadOnly Property InitOrizz As Byte
        Get
            Return mInitOrizz
        End Get
    End Property
    ''' <summary>Indice vettore spessori verticale di partenza</summary>
    ReadOnly Property InitVert As Byte
        Get
            Return mInitVert
        End Get
    End Property
    ReadOnly Property Ponte() As ClsPonte
        Get
            Return mPonte
        End Get
    End Property
    ''' <summary>Restituisce o imposta lo spessore di un materiale orizzontale</summary>
    Default Property SpessOrizz(Index As Integer) As Double
        Get
            Return mSpessOrizz(Index)
        End Get
        Set(ByVal value As Double)
            ' The value is stored before SetSpessOrizz is called because each override reads the
            ' new thickness back from mSpessOrizz(Index), not from value. As the Default property,
            ' obj(i) = x also reaches this setter.
            mSpessOrizz(Index) = value
            SetSpessOrizz(Index)
        End Set
    End Property
    ''' <summary>Restituisce o imposta lo spessore di un materiale verticale</summary>
    Property SpessVert(Index As Integer) As Double
        Get
            Return mSpessVert(Index)
        End Get
        Set(ByVal value As Double)
            ' Same order as the horizontal setter: store first, because SetSpessVert reads
            ' mSpessVert(Index).
            mSpessVert(Index) = value
            SetSpessVert(Index)
        End Set
    End Property
    ReadOnly Property DimVert() As Integer
        Get
            Return mDimVert
        End Get
    End Property
    ReadOnly Property DimOrizz() As Integer
        Get
            Return mDimOrizz
        End Get
    End Property

    ''' <summary>Imposta lo spessore di un materiale orizzontale</summary>
    Protected MustOverride Sub SetSpessOrizz(ByVal Index As Integer)
    ''' <summary>Imposta lo spessore di un materiale verticale</summary>
    Protected MustOverride Sub SetSpessVert(ByVal Index As Integer)

    ''' <summary>Calcola le dimensioni del vettore spessori rispetto ai materiali ed ai nodi... definisce anche gli spessori principali!!!</summary>
    ''' <remarks>Non modificare i messori degli oggetti parete qui!!!</remarks>
    Public MustOverride Sub CalcDim()

    ''' <summary>Index relativo al numero di proxy</summary>
    ''' <param name="indOrizz">0 bordo sinistro, N+1 bordo destro</param>
    ''' <param name="indVert">0 bordo inferiore, M bordo superiore</param>
    ''' <returns>Restituisce un vettore che descrive lo spessore o meno delle finestre, nell'ordine {Orizz,Vert}</returns>
    ''' <remarks>True se modificabile, false se non modificabile</remarks>
    Public MustOverride Function VisMenu(indOrizz As Integer, indVert As Integer) As Boolean()

    Sub New(ByRef po As ClsPonte)
        ' The model must be assigned before CalcDim, because every override dereferences mPonte.
        mPonte = po
        ' CalcDim is overridable and runs here, before any derived constructor body. It therefore
        ' cannot rely on InitOrizz or InitVert, which the subclasses set afterwards.
        CalcDim()
    End Sub


End Class

''' <summary>Travature ortogonali</summary>
Public Class ClsGestFormA : Inherits ClsGestForm

    Sub New(ByRef po As ClsPonte)
        MyBase.New(po)
        ' Set after MyBase.New has already filled the vectors; this layout starts both indices at
        ' 1.
        mInitVert = 1
        mInitOrizz = 1
    End Sub

    ''' <summary>
    ''' Horizontal layout: slots 0..Nadd1-1 hold the leading extra columns of nodo.mat row 0 in
    ''' reverse, then N ParInf materials, then columns N..N+Nadd-1. Example with N=3, Nadd=2,
    ''' Nadd1=2: DimOrizz=7, slot 0 reads column 6, slot 1 reads column 5, slots 2-4 hold ParInf
    ''' 0-2, and slots 5-6 hold columns 3-4.
    ''' </summary>
    Public Overrides Sub CalcDim()

        Dim nod As ClsNodo
        nod = mPonte.nodo

        mDimOrizz = nod.N + nod.Nadd + nod.Nadd1
        ReDim mSpessOrizz(mDimOrizz)

        ' Mirrored copy: i = 0 reads the highest column, N+Nadd+Nadd1-1. An Nadd1 of 0 makes the
        ' loop empty.
        For i As Integer = 0 To nod.Nadd1 - 1 Step 1
            mSpessOrizz(i) = nod.mat(0, nod.N + nod.Nadd + nod.Nadd1 - 1 - i).Spess
        Next

        For i As Integer = 0 To nod.N - 1 Step 1
            ' Only ParInf is read here; SetSpessOrizz keeps ParSup equal to it by writing both
            ' lists.
            mSpessOrizz(i + nod.Nadd1) = mPonte.ParInf.materiali(i).Spess
        Next

        For i As Integer = 0 To nod.Nadd - 1 Step 1
            ' The slot index Nadd1 + N + i places the trailing columns directly after the main
            ' block.
            mSpessOrizz(nod.Nadd1 + nod.N + i) = nod.mat(0, nod.N + i).Spess
        Next


        ' The vertical vector uses the same three-block scheme along column 0, with rows in place
        ' of columns.
        mDimVert = nod.M + nod.Madd + nod.Madd1
        ReDim mSpessVert(mDimVert)

        For i As Integer = 0 To nod.Madd1 - 1 Step 1
            ' Rows M+Madd..M+Madd+Madd1-1 are read highest first, mirrored like the horizontal
            ' leading block.
            mSpessVert(i) = nod.mat(nod.M + nod.Madd + nod.Madd1 - 1 - i, 0).Spess
        Next

        For i As Integer = 0 To nod.M - 1 Step 1
            ' Main rows come from SolDx only; SetSpessVert writes SolDx and SolSx alike.
            mSpessVert(i + nod.Madd1) = mPonte.SolDx.materiali(i).Spess
        Next

        For i As Integer = 0 To nod.Madd - 1 Step 1
            ' mDimVert - Madd + i equals Madd1 + M + i, so these rows follow the main block
            ' directly.
            mSpessVert(mDimVert - nod.Madd + i) = nod.mat(nod.M + i, 0).Spess
        Next

        nod = Nothing

    End Sub

    ''' <summary>
    ''' Inverse of the horizontal mapping in CalcDim; each range sends the slot back to the object
    ''' it was read from.
    ''' </summary>
    Protected Overrides Sub SetSpessOrizz(ByVal Index As Integer)
        Dim nodo As ClsNodo = mPonte.nodo
        Select Case Index
            ' Select Case takes the first matching range. With Nadd1 = 0 this range is 0 To -1 and
            ' never matches.
            Case 0 To nodo.Nadd1 - 1
                nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - Index).Spess = mSpessOrizz(Index)
            Case nodo.Nadd1 To nodo.Nadd1 + nodo.N - 1
                ' A main index writes ParInf and ParSup at the same position, so both walls keep
                ' equal thicknesses.
                mPonte.ParInf.materiali(Index - nodo.Nadd1).Spess = mSpessOrizz(Index)
                mPonte.ParSup.materiali(Index - nodo.Nadd1).Spess = mSpessOrizz(Index)
            Case nodo.Nadd1 + nodo.N To nodo.Nadd1 + nodo.N + nodo.Nadd - 1
                ' Index - Nadd1 gives column N + i, the same column CalcDim read for this slot.
                mPonte.nodo.mat(0, Index - nodo.Nadd1).Spess = mSpessOrizz(Index)
        End Select

        nodo = Nothing

        ' This call runs even when Index matches no range, for example Index = DimOrizz. In that
        ' case the model was not changed.
        mPonte.CalcSpess()

    End Sub


    ''' <summary>
    ''' Inverse of the vertical mapping in CalcDim. Example with M=2, Madd=1, Madd1=1: index 0 maps
    ''' to row 3, indices 1-2 map to SolDx and SolSx 0-1, and index 3 maps to row 2.
    ''' </summary>
    Protected Overrides Sub SetSpessVert(ByVal Index As Integer)
        Dim nodo As ClsNodo = mPonte.nodo
        Select Case Index
            Case 0 To nodo.Madd1 - 1
                nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - 1 - Index, 0).Spess = mSpessVert(Index)
            Case nodo.Madd1 To nodo.Madd1 + nodo.M - 1
                mPonte.SolDx.materiali(Index - nodo.Madd1).Spess = mSpessVert(Index)
                ' SolSx receives the same value as SolDx, so the two sides stay equal.
                mPonte.SolSx.materiali(Index - nodo.Madd1).Spess = mSpessVert(Index)
            Case nodo.Madd1 + nodo.M To nodo.Madd1 + nodo.M + nodo.Madd - 1
                nodo.mat(Index - nodo.Madd1, 0).Spess = mSpessVert(Index)
        End Select

        nodo = Nothing

        mPonte.CalcSpess()

    End Sub

    ''' <summary>Index relativo al numero di proxy</summary>
    ''' <param name="indOrizz">0 bordo sinistro, N+1 bordo destro</param>
    ''' <param name="indVert">0 bordo inferiore, M bordo superiore</param>
    ''' <returns>Restituisce un vettore che descrive lo spessore o meno delle finestre, nell'ordine {Orizz,Vert}</returns>
    ''' <remarks>True se modificabile, false se non modificabile</remarks>
    Public Overrides Function VisMenu(indOrizz As Integer, indVert As Integer) As Boolean()
        ' Result is {horizontal editable, vertical editable}. Both start False, so any indVert
        ' outside the ranges below, and any unlisted indOrizz, returns {False, False}.
        Dim retVal(1) As Boolean
        retVal(0) = False
        retVal(1) = False
        Dim nod As ClsNodo = mPonte.nodo
        ' indVert counts grid lines: 0 is the bottom edge, then Madd1 leading rows, M main rows,
        ' Madd trailing rows, and mDimVert + 1 is the top edge.
        Select Case indVert
            Case 0
                retVal(0) = True
                retVal(1) = True
            ' In leading rows, only cells over the main span (Nadd1 < indOrizz <= Nadd1 + N) get
            ' an editable horizontal thickness. Example with Nadd1=2, N=3: indOrizz 3 to 5.
            Case 1 To nod.Madd1
                retVal(1) = True
                If indOrizz > nod.Nadd1 And indOrizz <= nod.Nadd1 + nod.N Then
                    retVal(0) = True
                End If
            Case nod.Madd1 + 1 To nod.Madd1 + nod.M
                ' In main rows, the main span allows only vertical edits, while the columns on
                ' either side allow both. The right range runs one past the last extra column so
                ' that it includes the right edge.
                Select Case indOrizz
                    Case 0 To nod.Nadd1
                        retVal(0) = True
                        retVal(1) = True
                    Case nod.Nadd1 + 1 To nod.Nadd1 + nod.N
                        retVal(1) = True
                    Case nod.Nadd1 + nod.N + 1 To nod.Nadd1 + nod.N + nod.Nadd + 1
                        retVal(0) = True
                        retVal(1) = True

                End Select
            Case nod.Madd1 + nod.M + 1 To nod.Madd1 + nod.M + nod.Madd
                retVal(1) = True
                If indOrizz > nod.Nadd1 And indOrizz <= nod.Nadd1 + nod.N Then
                    retVal(0) = True
                End If
            ' mDimVert + 1 equals M + Madd + Madd1 + 1, the top edge, where both thicknesses are
            ' editable.
            Case mDimVert + 1
                retVal(0) = True
                retVal(1) = True
        End Select
        nod = Nothing
        Return retVal
    End Function

End Class

''' <summary>Travature accostate prima torre</summary>
Public Class ClsGestFormB : Inherits ClsGestForm

    ''' <summary>
    ''' Same vector layout as ClsGestFormA.CalcDim; only the write-back mapping and VisMenu differ.
    ''' </summary>
    Public Overrides Sub CalcDim()

        Dim nod As ClsNodo
        nod = mPonte.nodo

        mDimOrizz = nod.N + nod.Nadd + nod.Nadd1
        ReDim mSpessOrizz(mDimOrizz)

        For i As Integer = 0 To nod.Nadd1 - 1 Step 1
            mSpessOrizz(i) = nod.mat(0, nod.N + nod.Nadd + nod.Nadd1 - 1 - i).Spess
        Next

        For i As Integer = 0 To nod.N - 1 Step 1
            mSpessOrizz(i + nod.Nadd1) = mPonte.ParInf.materiali(i).Spess
        Next

        For i As Integer = 0 To nod.Nadd - 1 Step 1
            mSpessOrizz(nod.Nadd1 + nod.N + i) = nod.mat(0, nod.N + i).Spess
        Next

        mDimVert = nod.M + nod.Madd + nod.Madd1
        ReDim mSpessVert(mDimVert)

        For i As Integer = 0 To nod.Madd1 - 1 Step 1
            mSpessVert(i) = nod.mat(nod.M + nod.Madd + nod.Madd1 - 1 - i, 0).Spess
        Next

        For i As Integer = 0 To nod.M - 1 Step 1
            mSpessVert(i + nod.Madd1) = mPonte.SolDx.materiali(i).Spess
        Next

        For i As Integer = 0 To nod.Madd - 1 Step 1
            mSpessVert(mDimVert - nod.Madd + i) = nod.mat(nod.M + i, 0).Spess
        Next

        nod = Nothing
    End Sub


    Protected Overrides Sub SetSpessOrizz(ByVal Index As Integer)

        Dim nodo As ClsNodo = mPonte.nodo

        Select Case Index
            Case 0 To nodo.Nadd1 - 1
                nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - Index).Spess = mSpessOrizz(Index)
            ' mDimOrizz - Nadd equals Nadd1 + N, so this range is the trailing block. It is tested
            ' before Case Else, so Else receives the main block.
            Case mDimOrizz - nodo.Nadd To mDimOrizz - 1
                mPonte.nodo.mat(0, Index - nodo.Nadd1).Spess = mSpessOrizz(Index)
            ' Case Else takes every index not matched above, including DimOrizz itself. Callers
            ' must keep Index below Nadd1 + N + Nadd so that it maps to a real ParInf or ParSup
            ' position.
            Case Else
                mPonte.ParInf.materiali(Index - nodo.Nadd1).Spess = mSpessOrizz(Index)
                mPonte.ParSup.materiali(Index - nodo.Nadd1).Spess = mSpessOrizz(Index)
        End Select

        nodo = Nothing

        mPonte.CalcSpess()

    End Sub


    Protected Overrides Sub SetSpessVert(ByVal Index As Integer)

        Dim nodo As ClsNodo = mPonte.nodo

        Select Case Index
            Case 0 To nodo.Madd1 - 1
                nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - 1 - Index, 0).Spess = mSpessVert(Index)
            ' mDimVert - Madd equals Madd1 + M. Index - Madd1 then gives row M + i, matching the
            ' trailing rows CalcDim read.
            Case mDimVert - nodo.Madd To mDimVert - 1
                nodo.mat(Index - nodo.Madd1, 0).Spess = mSpessVert(Index)
            Case Else
                ' Only SolDx is written here, unlike ClsGestFormA, which also updates SolSx.
                mPonte.SolDx.materiali(Index - nodo.Madd1).Spess = mSpessVert(Index)
        End Select

        nodo = Nothing

        mPonte.CalcSpess()

    End Sub

    Sub New(ByRef po As ClsPonte)
        MyBase.New(po)
        ' mInitOrizz stays at the Byte default of 0; only the vertical start moves to 1.
        mInitVert = 1
    End Sub

    ''' <summary>Index relativo al numero di proxy</summary>
    ''' <param name="indOrizz">0 bordo sinistro, N+1 bordo destro</param>
    ''' <param name="indVert">0 bordo inferiore, M bordo superiore</param>
    ''' <returns>Restituisce un vettore che descrive lo spessore o meno delle finestre, nell'ordine {Orizz,Vert}</returns>
    ''' <remarks>True se modificabile, false se non modificabile</remarks>
    Public Overrides Function VisMenu(indOrizz As Integer, indVert As Integer) As Boolean()

        ' Same {horizontal, vertical} convention as ClsGestFormA. Cells with no matching case
        ' return {False, False}.
        Dim retVal(1) As Boolean
        retVal(0) = False
        retVal(1) = False
        Dim nod As ClsNodo = mPonte.nodo

        Select Case indVert
            Case 0
                retVal(0) = True
                retVal(1) = True
            ' Leading rows below Madd1: vertical is always editable, and horizontal is editable
            ' from column Nadd1 rightwards.
            Case 1 To nod.Madd1 - 1
                retVal(1) = True
                If indOrizz >= nod.Nadd1 Then
                    retVal(0) = True
                End If
            ' On row Madd1 the two flags exclude each other. Example with Nadd1=1: indOrizz 0
            ' gives {False, True}, and indOrizz 2 gives {True, False}.
            Case nod.Madd1
                If indOrizz >= nod.Nadd1 Then
                    retVal(0) = True
                Else
                    retVal(1) = True
                End If
            Case nod.Madd1 + 1 To nod.Madd1 + nod.M
                ' Main-span columns Nadd1..Nadd1+N-1 match no case and stay {False, False}; column
                ' Nadd1 + N is horizontal-only.
                Select Case indOrizz
                    Case 0 To nod.Nadd1 - 1
                        retVal(0) = True
                        retVal(1) = True
                    Case nod.Nadd1 + nod.N
                        retVal(0) = True
                    Case nod.Nadd1 + nod.N + 1 To DimOrizz
                        retVal(0) = True
                        retVal(1) = True
                End Select
            Case nod.Madd1 + nod.M + 1 To nod.Madd1 + nod.M + nod.Madd
                ' Inside the main span only horizontal is editable, outside it only vertical. When
                ' Madd > 1 the vertical flag is set for every cell in these rows, so the span
                ' returns {True, True}.
                If indOrizz >= nod.Nadd1 And indOrizz < nod.Nadd1 + nod.N Then
                    retVal(0) = True
                Else
                    retVal(1) = True
                End If
                If nod.Madd > 1 Then
                    retVal(1) = True
                End If
            ' The top edge allows both, as in ClsGestFormA.
            Case mDimVert + 1
                retVal(0) = True
                retVal(1) = True
        End Select
        nod = Nothing
        Return retVal
    End Function
End Class

''' <summary>Travature con tipologia superiore, accostate prima torre</summary>
Public Class ClsGestFormBW1 : Inherits ClsGestForm

    ''' <summary>
    ''' Same vector layout as ClsGestFormA and ClsGestFormB.
    ''' </summary>
    Public Overrides Sub CalcDim()

        Dim nod As ClsNodo
        nod = mPonte.nodo

        mDimOrizz = nod.N + nod.Nadd + nod.Nadd1
        ReDim mSpessOrizz(mDimOrizz)

        For i As Integer = 0 To nod.Nadd1 - 1 Step 1
            mSpessOrizz(i) = nod.mat(0, nod.N + nod.Nadd + nod.Nadd1 - 1 - i).Spess
        Next

        For i As Integer = 0 To nod.N - 1 Step 1
            mSpessOrizz(i + nod.Nadd1) = mPonte.ParInf.materiali(i).Spess
        Next

        For i As Integer = 0 To nod.Nadd - 1 Step 1
            mSpessOrizz(nod.Nadd1 + nod.N + i) = nod.mat(0, nod.N + i).Spess
        Next

        mDimVert = nod.M + nod.Madd + nod.Madd1
        ReDim mSpessVert(mDimVert)

        For i As Integer = 0 To nod.Madd1 - 1 Step 1
            mSpessVert(i) = nod.mat(nod.M + nod.Madd + nod.Madd1 - 1 - i, 0).Spess
        Next

        For i As Integer = 0 To nod.M - 1 Step 1
            mSpessVert(i + nod.Madd1) = mPonte.SolDx.materiali(i).Spess
        Next

        For i As Integer = 0 To nod.Madd - 1 Step 1
            mSpessVert(mDimVert - nod.Madd + i) = nod.mat(nod.M + i, 0).Spess
        Next

        nod = Nothing
    End Sub


    ''' <summary>
    ''' Same index ranges as ClsGestFormB, but the main block updates only ParInf, not ParSup.
    ''' </summary>
    Protected Overrides Sub SetSpessOrizz(ByVal Index As Integer)

        Dim nodo As ClsNodo = mPonte.nodo

        Select Case Index
            Case 0 To nodo.Nadd1 - 1
                nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - Index).Spess = mSpessOrizz(Index)
            Case mDimOrizz - nodo.Nadd To mDimOrizz - 1
                mPonte.nodo.mat(0, Index - nodo.Nadd1).Spess = mSpessOrizz(Index)
            Case Else
                mPonte.ParInf.materiali(Index - nodo.Nadd1).Spess = mSpessOrizz(Index)

        End Select

        nodo = Nothing

        mPonte.CalcSpess()

    End Sub


    ''' <summary>
    ''' Same mapping as ClsGestFormB: main rows update SolDx only.
    ''' </summary>
    Protected Overrides Sub SetSpessVert(ByVal Index As Integer)

        Dim nodo As ClsNodo = mPonte.nodo

        Select Case Index
            Case 0 To nodo.Madd1 - 1
                nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - 1 - Index, 0).Spess = mSpessVert(Index)
            Case mDimVert - nodo.Madd To mDimVert - 1
                nodo.mat(Index - nodo.Madd1, 0).Spess = mSpessVert(Index)
            Case Else
                mPonte.SolDx.materiali(Index - nodo.Madd1).Spess = mSpessVert(Index)

        End Select

        nodo = Nothing

        mPonte.CalcSpess()

    End Sub

    Sub New(ByRef po As ClsPonte)
        MyBase.New(po)
        ' Only the vertical start is moved; mInitOrizz remains 0.
        mInitVert = 1
    End Sub


    ''' <summary>Index relativo al numero di proxy</summary>
    ''' <param name="indOrizz">0 bordo sinistro, N+1 bordo destro</param>
    ''' <param name="indVert">0 bordo inferiore, M bordo superiore</param>
    ''' <returns>Restituisce un vettore che descrive lo spessore o meno delle finestre, nell'ordine {Orizz,Vert}</returns>
    ''' <remarks>True se modificabile, false se non modificabile</remarks>
    Public Overrides Function VisMenu(indOrizz As Integer, indVert As Integer) As Boolean()
        Dim retVal(1) As Boolean
        retVal(0) = False
        retVal(1) = False
        Dim nod As ClsNodo = mPonte.nodo
        Select Case indVert
            Case 0
                retVal(0) = True
                retVal(1) = True

            Case 1 To nod.Madd1 - 1
                retVal(1) = True
                If indOrizz >= nod.Nadd1 Then
                    retVal(0) = True
                End If
            ' Row Madd1 always allows vertical edits, plus horizontal from column Nadd1 on, so
            ' unlike ClsGestFormB the two flags can both be True.
            Case nod.Madd1
                retVal(1) = True
                If indOrizz >= nod.Nadd1 Then
                    retVal(0) = True
                End If

            Case nod.Madd1 + 1 To nod.Madd1 + nod.M
                Select Case indOrizz
                    ' Columns up to Nadd1 - 2 allow both. The column just left of the main span,
                    ' Nadd1 - 1, is decided separately below.
                    Case 0 To nod.Nadd1 - 2
                        retVal(0) = True
                        retVal(1) = True
                    Case nod.Nadd1 - 1
                        retVal(0) = True
                        ' Vertical editing here depends on mPonte.Best with first argument 3 and
                        ' second argument 1 or -1. The third argument, indVert - Madd1 - 1, is the
                        ' 0-based main row, so indVert = Madd1 + 1 gives 0. Or evaluates both
                        ' calls.
                        If (mPonte.Best(3, 1, indVert - nod.Madd1 - 1) Or mPonte.Best(3, -1, indVert - nod.Madd1 - 1)) Then
                            retVal(1) = True
                        Else
                            retVal(1) = False
                        End If
                    ' The column right after the main span is horizontal-only, as in ClsGestFormB.
                    Case nod.Nadd1 + nod.N
                        retVal(0) = True
                    Case nod.Nadd1 + nod.N + 1 To DimOrizz
                        retVal(0) = True
                        retVal(1) = True
                End Select
            Case nod.Madd1 + nod.M + 1 To nod.Madd1 + nod.M + nod.Madd
                ' In trailing rows, horizontal is editable only inside the main span, and vertical
                ' always.
                If indOrizz >= nod.Nadd1 And indOrizz < nod.Nadd1 + nod.N Then
                    retVal(0) = True
                End If
                retVal(1) = True
            Case mDimVert + 1
                retVal(0) = True
                retVal(1) = True
        End Select
        nod = Nothing
        Return retVal
    End Function
End Class


''' <summary>Travature accostate seconda torre</summary>
Public Class ClsGestFormBW2 : Inherits ClsGestForm

    ''' <summary>
    ''' Same three-block layout, except the main horizontal block comes from nodo.mat row 0, columns
    ''' 0..N-1, rather than ParInf.
    ''' </summary>
    Public Overrides Sub CalcDim()

        Dim nod As ClsNodo
        nod = mPonte.nodo

        mDimOrizz = nod.N + nod.Nadd + nod.Nadd1
        ReDim mSpessOrizz(mDimOrizz)

        For i As Integer = 0 To nod.Nadd1 - 1 Step 1
            mSpessOrizz(i) = nod.mat(0, nod.N + nod.Nadd + nod.Nadd1 - 1 - i).Spess
        Next

        For i As Integer = 0 To nod.N - 1 Step 1
            ' Read from nodo.mat, while SetSpessOrizz writes this same block to ParInf.materiali.
            mSpessOrizz(i + nod.Nadd1) = nod.mat(0, i).Spess
        Next

        For i As Integer = 0 To nod.Nadd - 1 Step 1
            mSpessOrizz(nod.Nadd1 + nod.N + i) = nod.mat(0, nod.N + i).Spess
        Next

        mDimVert = nod.M + nod.Madd + nod.Madd1
        ReDim mSpessVert(mDimVert)

        For i As Integer = 0 To nod.Madd1 - 1 Step 1
            mSpessVert(i) = nod.mat(nod.M + nod.Madd + nod.Madd1 - 1 - i, 0).Spess
        Next

        For i As Integer = 0 To nod.M - 1 Step 1
            mSpessVert(i + nod.Madd1) = mPonte.SolDx.materiali(i).Spess
        Next

        For i As Integer = 0 To nod.Madd - 1 Step 1
            mSpessVert(mDimVert - nod.Madd + i) = nod.mat(nod.M + i, 0).Spess
        Next

        nod = Nothing
    End Sub

    ''' <summary>
    ''' Same index mapping as ClsGestFormBW1: leading, trailing, and main block to ParInf only.
    ''' </summary>
    Protected Overrides Sub SetSpessOrizz(ByVal Index As Integer)
        Dim nodo As ClsNodo = mPonte.nodo

        Select Case Index
            Case 0 To nodo.Nadd1 - 1
                nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - Index).Spess = mSpessOrizz(Index)
            Case mDimOrizz - nodo.Nadd To mDimOrizz - 1
                mPonte.nodo.mat(0, Index - nodo.Nadd1).Spess = mSpessOrizz(Index)
            Case Else
                mPonte.ParInf.materiali(Index - nodo.Nadd1).Spess = mSpessOrizz(Index)
        End Select

        nodo = Nothing

        mPonte.CalcSpess()

    End Sub

    Protected Overrides Sub SetSpessVert(ByVal Index As Integer)

        Dim nodo As ClsNodo = mPonte.nodo

        Select Case Index
            Case 0 To nodo.Madd1 - 1
                nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - 1 - Index, 0).Spess = mSpessVert(Index)
            Case mDimVert - nodo.Madd To mDimVert - 1
                nodo.mat(Index - nodo.Madd1, 0).Spess = mSpessVert(Index)
            Case Else
                mPonte.SolDx.materiali(Index - nodo.Madd1).Spess = mSpessVert(Index)

        End Select

        nodo = Nothing

        mPonte.CalcSpess()

    End Sub

    Sub New(ByRef po As ClsPonte)
        MyBase.New(po)
        ' Set explicitly to 0, which is also the Byte default; mInitOrizz is likewise 0.
        mInitVert = 0
    End Sub
    ''' <summary>Index relativo al numero di proxy</summary>
    ''' <param name="indOrizz">0 bordo sinistro, N+1 bordo destro</param>
    ''' <param name="indVert">0 bordo inferiore, M bordo superiore</param>
    ''' <returns>Restituisce un vettore che descrive lo spessore o meno delle finestre, nell'ordine {Orizz,Vert}</returns>
    ''' <remarks>True se modificabile, false se non modificabile</remarks>
    Public Overrides Function VisMenu(indOrizz As Integer, indVert As Integer) As Boolean()
        ' Every cell reports both thicknesses as editable whatever the indices, and each call
        ' returns a new array.
        Return New Boolean() {True, True}
    End Function
End Class

''' <summary>Ponte con spessori laterali uguali</summary>
Public Class ClsGestFormC : Inherits ClsGestForm

    ''' <summary>
    ''' No leading extras. Horizontal is the ParInf materials followed by Nadd trailing columns;
    ''' vertical is the ParSup materials, not SolDx, followed by Madd trailing rows. Sizes come from
    ''' list counts rather than from N and M.
    ''' </summary>
    Public Overrides Sub CalcDim()

        mDimOrizz = mPonte.ParInf.materiali.Count + mPonte.nodo.Nadd
        ReDim mSpessOrizz(mDimOrizz)

        For i As Integer = 0 To mPonte.ParInf.materiali.Count - 1 Step 1
            mSpessOrizz(i) = mPonte.ParInf.materiali(i).Spess
        Next

        For i As Integer = 0 To mPonte.nodo.Nadd - 1 Step 1
            ' Ponte and mPonte are the same reference. mDimOrizz - Nadd + i equals
            ' ParInf.materiali.Count + i, directly after the materials.
            mSpessOrizz(mDimOrizz - mPonte.nodo.Nadd + i) = Ponte.nodo.mat(0, Ponte.nodo.N + i).Spess
        Next

        mDimVert = mPonte.ParSup.materiali.Count + mPonte.nodo.Madd
        ReDim mSpessVert(mDimVert)

        For i As Integer = 0 To mPonte.ParSup.materiali.Count - 1 Step 1
            mSpessVert(i) = mPonte.ParSup.materiali(i).Spess
        Next

        For i As Integer = 0 To mPonte.nodo.Madd - 1 Step 1
            ' Trailing rows M..M+Madd-1 of column 0 follow the ParSup materials.
            mSpessVert(mDimVert - mPonte.nodo.Madd + i) = mPonte.nodo.mat(mPonte.nodo.M + i, 0).Spess
        Next

    End Sub

    Protected Overrides Sub SetSpessOrizz(ByVal Index As Integer)

        ' Splits at nodo.N, while CalcDim placed the trailing block at ParInf.materiali.Count; the
        ' two agree when Count equals N. Example with N=3: Index 4 writes nodo.mat(0, 4), the
        ' column CalcDim read into slot 4.
        If Index < mPonte.nodo.N Then
            mPonte.ParInf.materiali(Index).Spess = mSpessOrizz(Index)
        Else
            ' N + Index - N reduces to Index, so the column number equals the vector index.
            mPonte.nodo.mat(0, mPonte.nodo.N + Index - mPonte.nodo.N).Spess = mSpessOrizz(Index)
        End If

        mPonte.CalcSpess()

    End Sub
    Protected Overrides Sub SetSpessVert(ByVal Index As Integer)

        ' Same split for ParSup at nodo.M; trailing rows go to nodo.mat(Index, 0), which agrees
        ' with CalcDim when the ParSup count equals M.
        If Index < mPonte.nodo.M Then
            mPonte.ParSup.materiali(Index).Spess = mSpessVert(Index)
        Else
            mPonte.nodo.mat(Index, 0).Spess = mSpessVert(Index)
        End If

        mPonte.CalcSpess()

    End Sub

    ''' <summary>Index relativo al numero di proxy</summary>
    ''' <param name="indOrizz">0 bordo sinistro, N+1 bordo destro</param>
    ''' <param name="indVert">0 bordo inferiore, M bordo superiore</param>
    ''' <returns>Restituisce un vettore che descrive lo spessore o meno delle finestre, nell'ordine {Orizz,Vert}</returns>
    ''' <remarks>True se modificabile, false se non modificabile</remarks>
    Public Overrides Function VisMenu(indOrizz As Integer, indVert As Integer) As Boolean()
        ' Uses If chains instead of Select Case, and retVal starts all False. Example with N=3,
        ' Nadd=1, M=2, Madd=1: (5,0) gives {True, True}, (3,2) gives {False, True}, and (1,1)
        ' gives {False, False}.
        Dim retVal(1) As Boolean
        ' Past the outer edges (indOrizz > N + Nadd or indVert > M + Madd), both thicknesses are
        ' editable.
        If indOrizz > mPonte.nodo.N + mPonte.nodo.Nadd Or indVert > mPonte.nodo.M + mPonte.nodo.Madd Then
            retVal(0) = True
            retVal(1) = True
        ElseIf indOrizz >= mPonte.nodo.N Then
            retVal(1) = True
            If indVert < mPonte.nodo.M Then
                retVal(0) = True
            Else
                retVal(0) = False
            End If
        ElseIf indVert >= mPonte.nodo.M Then
            retVal(1) = True
            If indOrizz < mPonte.nodo.N Then
                retVal(0) = True
            Else
                retVal(0) = False
            End If
        Else
            retVal(0) = False
            retVal(1) = False
        End If
        Return retVal
    End Function

    Sub New(ByRef po As ClsPonte)
        ' Leaves mInitOrizz and mInitVert at 0.
        MyBase.New(po)
    End Sub

End Class

''' <summary>Ponte con spessori laterali uguali non ortogonale</summary>
Public Class ClsGestFormGF : Inherits ClsGestForm

    ''' <summary>
    ''' Like ClsGestFormA, but the leading horizontal block has one slot fewer, so every later
    ''' horizontal slot shifts left by one. The vertical layout is unchanged.
    ''' </summary>
    Public Overrides Sub CalcDim()

        Dim nod As ClsNodo
        nod = mPonte.nodo

        ' One less than in the other layouts, because the leading loop skips i = 0.
        mDimOrizz = nod.N + nod.Nadd + nod.Nadd1 - 1
        ReDim mSpessOrizz(mDimOrizz)

        ' Starts at i = 1, so column N + Nadd + Nadd1 - 1 is never copied. Example with N=2,
        ' Nadd=1, Nadd1=3: DimOrizz=5, slot 0 comes from column 4, slot 1 from column 3, slots 2-3
        ' from ParInf 0-1, and slot 4 from column 2.
        For i As Integer = 1 To nod.Nadd1 - 1 Step 1
            mSpessOrizz(i - 1) = nod.mat(0, nod.N + nod.Nadd + nod.Nadd1 - 1 - i).Spess
        Next

        For i As Integer = 0 To nod.N - 1 Step 1
            ' The Nadd1 - 1 offset requires Nadd1 of at least 1; with Nadd1 = 0 the first write
            ' would target slot -1.
            mSpessOrizz(i + nod.Nadd1 - 1) = mPonte.ParInf.materiali(i).Spess
        Next

        For i As Integer = 0 To nod.Nadd - 1 Step 1
            mSpessOrizz(nod.Nadd1 + nod.N + i - 1) = nod.mat(0, nod.N + i).Spess
        Next

        mDimVert = nod.M + nod.Madd + nod.Madd1
        ReDim mSpessVert(mDimVert)

        For i As Integer = 0 To nod.Madd1 - 1 Step 1
            mSpessVert(i) = nod.mat(nod.M + nod.Madd + nod.Madd1 - 1 - i, 0).Spess
        Next

        For i As Integer = 0 To nod.M - 1 Step 1
            mSpessVert(i + nod.Madd1) = mPonte.SolDx.materiali(i).Spess
        Next

        For i As Integer = 0 To nod.Madd - 1 Step 1
            mSpessVert(mDimVert - nod.Madd + i) = nod.mat(nod.M + i, 0).Spess
        Next

        nod = Nothing

    End Sub

    Protected Overrides Sub SetSpessOrizz(ByVal Index As Integer)

        Dim nodo As ClsNodo = mPonte.nodo

        Select Case Index
            Case 0 To nodo.Nadd1 - 2
                ' The Nadd1 - 2 offset matches the shifted block in CalcDim: Index 0 maps to
                ' column N + Nadd + Nadd1 - 2, the column slot 0 was read from.
                nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - 2 - Index).Spess = mSpessOrizz(Index)
            Case mDimOrizz - nodo.Nadd To mDimOrizz - 1
                ' mDimOrizz - Nadd equals Nadd1 + N - 1, and Index - Nadd1 + 1 yields column N +
                ' i. In the example above, Index 4 maps to column 2.
                mPonte.nodo.mat(0, Index - nodo.Nadd1 + 1).Spess = mSpessOrizz(Index)
            Case Else
                ' Main block: ParInf position Index - Nadd1 + 1, undoing the one-slot shift.
                mPonte.ParInf.materiali(Index - nodo.Nadd1 + 1).Spess = mSpessOrizz(Index)
        End Select

        nodo = Nothing

        mPonte.CalcSpess()

    End Sub

    ''' <summary>
    ''' Vertical mapping is identical to ClsGestFormB, with main rows written to SolDx only.
    ''' </summary>
    Protected Overrides Sub SetSpessVert(ByVal Index As Integer)

        Dim nodo As ClsNodo = mPonte.nodo

        Select Case Index
            Case 0 To nodo.Madd1 - 1
                nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - 1 - Index, 0).Spess = mSpessVert(Index)
            Case mDimVert - nodo.Madd To mDimVert - 1
                nodo.mat(Index - nodo.Madd1, 0).Spess = mSpessVert(Index)
            Case Else
                mPonte.SolDx.materiali(Index - nodo.Madd1).Spess = mSpessVert(Index)

        End Select

        nodo = Nothing

        mPonte.CalcSpess()

    End Sub
    ''' <summary>Index relativo al numero di proxy</summary>
    ''' <param name="indOrizz">0 bordo sinistro, N+1 bordo destro</param>
    ''' <param name="indVert">0 bordo inferiore, M bordo superiore</param>
    ''' <returns>Restituisce un vettore che descrive lo spessore o meno delle finestre, nell'ordine {Orizz,Vert}</returns>
    ''' <remarks>True se modificabile, false se non modificabile</remarks>
    Public Overrides Function VisMenu(indOrizz As Integer, indVert As Integer) As Boolean()
        ' There is no mDimVert + 1 case, so the top edge and every unmatched cell return {False,
        ' False}.
        Dim retVal(1) As Boolean
        retVal(0) = False
        retVal(1) = False
        Dim nod As ClsNodo = mPonte.nodo
        Select Case indVert
            ' Bottom edge: horizontal always editable, vertical only when there is more than one
            ' main column (N > 1).
            Case 0  'bordo inferiore
                retVal(0) = True
                If mPonte.nodo.N > 1 Then
                    retVal(1) = True
                End If
            Case 1 To nod.Madd1
                Select Case indOrizz 'bordo sinistro
                    Case 0
                        ' Left-edge cells depend on mPonte.Best(0, 0, indVert), which takes the
                        ' grid row directly rather than a 0-based main row.
                        If mPonte.Best(0, 0, indVert) Then
                            retVal(1) = True
                        End If
                    ' Main span in the leading rows: horizontal always editable, vertical only
                    ' when Madd1 > 1.
                    Case nod.Nadd1 To nod.Nadd1 + nod.N - 1
                        retVal(0) = True
                        If mPonte.nodo.Madd1 > 1 Then
                            retVal(1) = True
                        End If
                End Select
            Case nod.Madd1 + 1 To nod.Madd1 + nod.M
                Select Case indOrizz
                    Case 0
                        If mPonte.Best(0, 0, indVert) Then
                            retVal(1) = True
                        End If
                    ' Leading extra columns in the main rows: vertical editable only when Nadd1 >
                    ' 2.
                    Case 1 To nod.Nadd1 - 1
                        retVal(0) = True
                        If mPonte.nodo.Nadd1 > 2 Then
                            retVal(1) = True
                        End If
                    ' Trailing columns through the right edge: vertical editable only when M > 1.
                    Case nod.Nadd1 + nod.N To nod.Nadd1 + nod.N + nod.Nadd
                        retVal(0) = True
                        If mPonte.nodo.M > 1 Then
                            retVal(1) = True
                        End If
                End Select
            Case nod.Madd1 + nod.M + 1 To nod.Madd1 + nod.M + nod.Madd
                Select Case indOrizz
                    ' Trailing rows accept only main-span cells, and vertical editing there needs
                    ' Madd > 1.
                    Case nod.Nadd1 To nod.Nadd1 + nod.N - 1
                        retVal(0) = True
                        If mPonte.nodo.Madd > 1 Then
                            retVal(1) = True
                        End If

                End Select
        End Select
        nod = Nothing
        Return retVal
    End Function

    Sub New(ByRef po As ClsPonte)
        MyBase.New(po)
        mInitVert = 1
        ' Both start indices are set to 1 after CalcDim has already built the shifted vectors.
        mInitOrizz = 1
    End Sub

End Class
