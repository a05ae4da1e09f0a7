''' <summary>
''' Abstract base for a two-dimensional finite-element solver on a rectangular mesh of bilinear
''' four-node elements, solved once for temperature (bTipo 0, coefficients from lambda) and once for
''' pressure (bTipo 1, coefficients from mu1). Calcola drives each solve: a derived class writes
''' surface coefficients, matrix rows and the right-hand side through the overridden ScriviHsup,
''' ScriviMat and ScriviTn. Risolvi then factors mat by Cholesky in place and leaves the solution in
''' tn, which is copied to temp or press. The ScriviMat* helpers choose which of the four elements
''' around each node exist and pass them to ElementoMatrice, which takes its element integrals from
''' IntegrFzBase. Between the two solves CalcFlusso computes thicknesses and surface results from
''' temp, while MeshGeom, XtoJ and ScriviVett build interval widths, locate points and read element
''' corner values for derived classes.
''' </summary>
Public MustInherit Class ClsElFin2D
    ' Campi protetti
    Protected mRse As Double = 0.04                   ' valore di resistenza termica esterna
    Protected mRsiV As Double = 0.13      'Valore di resistenza termica verticale
    Protected mRsiOa As Double = 0.1      'Valore di resistenza termica orizzontale ascendente
    Protected mRsiOb As Double = 0.17     'Valore di resistenza termica orizzontale discendente
    ''' <summary>
    ''' Initialisers run in declaration order, so these read the defaults above: hiV is about 7.69,
    ''' hiOa is 10, hiOb about 5.88 and he is 25. After construction only the matching property
    ''' setters update them.
    ''' </summary>
    Protected hiV As Double = 1 / mRsiV
    Protected hiOa As Double = 1 / mRsiOa
    Protected hiOb As Double = 1 / mRsiOb
    Protected he As Double = 1 / mRse
    Protected hP As Double = 1000     'Coefficiente liminare "adiabatico"
    Protected hv(3) As Double
    Protected ho(3) As Double
    ''' <summary>
    ''' Interval widths along x and y. MeshGeom and CalcSpess address a segment from index st+1
    ''' onward, and IntegrFzBase and ElementoMatrice index them by node position plus a step offset.
    ''' </summary>
    Public deltaX() As Double
    Public deltaY() As Double
    ''' <summary>
    ''' Per-element coefficients: lambda feeds the temperature system (bTipo 0) and mu1 the pressure
    ''' system (bTipo 1). Elements are numbered row by row, nl per row, from a block base lBase.
    ''' </summary>
    Public lambda() As Double
    Public mu1() As Double
    ''' <summary>
    ''' Right-hand side written by ScriviTn; Risolvi overwrites it in place with the solution, so it
    ''' holds nodal values only after a solve.
    ''' </summary>
    Protected tn() As Double
    ''' <summary>
    ''' Square system matrix of side mNmat+1, reallocated by Calcola before each solve so entries
    ''' not written by ElementoMatrice start at zero; Risolvi replaces its lower triangle with the
    ''' Cholesky factor.
    ''' </summary>
    Protected mat(,) As Double
    ''' <summary>
    ''' Nodal results copied from tn after each solve; ScriviVett reads element corners from them.
    ''' </summary>
    Public temp() As Double
    Public press() As Double
    Protected mTempSup(,) As Double
    Protected mTempSupIntMin As Double
    Protected mXsup(,) As Double
    Protected mIndTempSupMin As Integer
    Protected mBtr As Double = 1
    Public dimN As Integer
    Public dimM As Integer
    ''' <summary>
    ''' Element counts of each x block (N) and y block (M); CalcSpess sums that many widths per
    ''' block.
    ''' </summary>
    Public N() As Integer
    Public M() As Integer
    Protected mNmat As Integer
    Public FlInt1 As ClsFlusso
    Public FlInt2 As ClsFlusso
    Public FlEst1 As ClsFlusso
    Public FlEst2 As ClsFlusso
    Protected mSpessX() As Double
    Protected mSpessY() As Double
    Protected mSpessY1() As Double, mB0() As Integer, mB1() As Integer, mNl() As Integer
    Public annulla As Byte
    Private mErrRisolvi As Boolean
    Public MustOverride Function IndToCoord(indice As Integer) As Double()
    Public MustOverride Function VtoEF(x As Double, y As Double, bTipo As Byte) As StrVettToMat
    Protected MustOverride Sub CalcSpess()
    Public MustOverride Sub Ridim()
    Protected MustOverride Sub ScriviHsup(Bint() As Integer, val() As Double, btipo As Byte)
    Protected MustOverride Sub ScriviMat(bTipo As Byte)
    Protected MustOverride Sub ScriviTn(val() As Double)
    Protected MustOverride Sub CalcTempSup(cliBint() As Integer, ByRef lPar() As Double, ByRef sPar() As Double, ByRef lSol() As Double, ByRef sSol() As Double)
    Protected MustOverride Sub CalcPsi(cliTemp() As Double, cliBint() As Integer, Upar As Double, Usol As Double, Upar2 As Double, Usol2 As Double, lPar() As Double, sPar() As Double, lSol() As Double, sSol() As Double)

    ''' <summary>
    ''' Turns block element counts into cumulative thicknesses: block i adds its widths to the
    ''' running total and the total is carried into entry i+1, so each entry ends as the far side of
    ''' its block. Only entry Iini keeps what it held before; later entries are overwritten. Example
    ''' with st 0, N = {2, 3} and widths 0.1, 0.1, 0.2, 0.2, 0.2 from index 1, starting from 0:
    ''' mSpessX(0) = 0.2 and mSpessX(1) = 0.8.
    ''' </summary>
    Protected Sub CalcSpess(bY As Byte, Iini As Integer, Ifin As Integer, st As Integer)
        Dim i As Integer, j As Integer
        If bY = 0 Then
            For i = Iini To Ifin
                For j = 1 To N(i)
                    ' Stops summing at the end of deltaX instead of raising an index error, so a
                    ' block running past the array gets a partial sum.
                    If st + j >= deltaX.Length Then Exit For
                    mSpessX(i) += deltaX(st + j)
                Next j
                st += N(i)
                ' Once the offset reaches the last index it wraps to 0, so the next block reads
                ' from the start of deltaX.
                If st >= deltaX.Length - 1 Then st = 0
                If i < Ifin Then mSpessX(i + 1) = mSpessX(i)
            Next i
        Else
            ' Here M must not index past the end of deltaY, since no check stops the sum; each
            ' cumulative value is also mirrored into mSpessY1.
            For i = Iini To Ifin
                For j = 1 To M(i)
                    mSpessY(i) += deltaY(st + j)
                Next j
                mSpessY1(i) = mSpessY(i)
                st += M(i)
                If i < Ifin Then mSpessY(i + 1) = mSpessY(i)
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Runs after the temperature solve and before the pressure one, so CalcTempSup and CalcPsi see
    ''' the new temp but press still holds the previous call's values, if any. The four eight-slot
    ''' arrays are filled by CalcTempSup and handed on to CalcPsi.
    ''' </summary>
    Private Sub CalcFlusso(cliTemp() As Double, cliBint() As Integer, Upar As Double, Usol As Double, Upar2 As Double, Usol2 As Double)
        CalcSpess()
        Dim lPar(7) As Double, sPar(7) As Double, lSol(7) As Double, sSol(7) As Double
        CalcTempSup(cliBint, lPar, sPar, lSol, sSol)
        CalcPsi(cliTemp, cliBint, Upar, Usol, Upar2, Usol2, lPar, sPar, lSol, sSol)
    End Sub

    ''' <summary>
    ''' Default property, so obj(i) returns the cumulative x thickness of block i as left by
    ''' CalcSpess.
    ''' </summary>
    Default Public ReadOnly Property SpessX(Index As Integer) As Double
        Get
            Return mSpessX(Index)
        End Get
    End Property

    Public ReadOnly Property SpessY(Index As Integer) As Double
        Get
            Return mSpessY(Index)
        End Get
    End Property

    'Restituisce 0 se ok, 1 se errore
    Public Function Calcola(Bint() As Integer, te() As Double, pr() As Double, UparStt As Double, UparSpr As Double, UsolDx As Double, UsolSx As Double) As Byte
        ' ris1 stays 0 unless reallocating mat throws; a cancelled Cholesky solve also returns 1
        ' through mErrRisolvi.
        Dim ris1 As Byte = 0
        Try
            ' Any exception from allocating the dense square matrix becomes return code 1 rather
            ' than propagating.
            ReDim mat(mNmat, mNmat)
        Catch ex As Exception
            ris1 = 1
            Return ris1
        End Try
        ReDim temp(mNmat)
        ' The three overridden writers run in this order before every solve; bTipo 0 selects
        ' lambda and the temperature boundary values te.
        ScriviHsup(Bint, te, 0)
        ScriviMat(0)
        ScriviTn(te)
        Risolvi()
        If mErrRisolvi Then Return 1
        ' Copies mNmat+1 values, one per node.
        For i = 0 To mNmat
            temp(i) = tn(i)
        Next
        ' CalcFlusso lists Upar, Usol, Upar2, Usol2, so UparStt, UsolDx, UparSpr and UsolSx reach
        ' CalcPsi in that order.
        CalcFlusso(te, Bint, UparStt, UsolDx, UparSpr, UsolSx)
        Try
            ' The pressure pass repeats the same sequence on a fresh zeroed matrix, with bTipo 1
            ' selecting mu1 and the values pr.
            ReDim mat(mNmat, mNmat)
        Catch ex As Exception
            ris1 = 1
            Return ris1
        End Try
        ReDim press(mNmat)
        ScriviHsup(Bint, pr, 1)
        ScriviMat(1)
        ScriviTn(pr)
        Risolvi()
        If mErrRisolvi Then Return 1
        For i = 0 To mNmat
            press(i) = tn(i)
        Next
        Return ris1
    End Function

    ''' <summary>
    ''' Splits length L into N intervals that grow linearly, the last r times the first, and writes
    ''' them to delta(st+1) onward, or in reverse order when bInv is set. The parameter N hides the
    ''' N array field inside this method.
    ''' </summary>
    Public Sub MeshGeom(r As Integer, N As Integer, L As Double, delta() As Double, st As Integer, bInv As Boolean)
        Dim d1 As Double, d As Double, i As Integer
        ' A single interval takes the whole length and avoids dividing by N-1 = 0.
        If N = 1 Then
            d1 = L
            d = 0
        Else
            ' First width d1 and step d make the widths sum to L, since N*d1 + d*N*(N-1)/2 =
            ' N*d1*(1+(r-1)/2). Example L = 1, N = 4, r = 3: d1 = 0.125, d about 0.0833, widths
            ' 0.125, 0.2083, 0.2917, 0.375. With r = 1 every width is L/N.
            d1 = L / (N * (1 + (r - 1) / 2))
            d = (d1 * (r - 1)) / (N - 1)
        End If
        For i = 0 To N - 1
            If bInv Then
                delta(st + N - i) = d1 + i * d
            Else
                delta(st + 1 + i) = d1 + i * d
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Finds which interval of a segment holds coordinate x, walking cumulative widths from xIni
    ''' over delta(sX+1) to delta(sX+jFin). Returns {j, start of interval j, its width} as Doubles,
    ''' with j counted from 1 inside the segment.
    ''' </summary>
    Protected Function XtoJ(x As Double, xIni As Double, jFin As Integer, sX As Integer, delta() As Double) As Double()
        If delta Is Nothing Then Return {0, 0, 0}

        Dim j As Integer, xAbs As Double = xIni
        j = 0
        ' Advances until the running end reaches x or jFin intervals are used; an index past the
        ' array ends the walk through the catch instead of failing.
        Do While xAbs < x And j < jFin
            j += 1
            Try
                xAbs += delta(j + sX)
            Catch ex As Exception
                Exit Do
            End Try
        Loop
        ' When no interval was taken (x at or before xIni, or jFin below 1), j becomes 1 and xAbs
        ' stays at xIni; otherwise xAbs is the end of interval j and its width is subtracted to
        ' give its start.
        Dim bNoPassi As Boolean = (j = 0)
        If j = 0 Then j = 1
        ' Clamps j to the last entry of delta so the read below stays in range.
        If j + sX >= delta.Length Then j = delta.Length - sX - 1
        Dim d As Double = delta(j + sX)
        ' Example with xIni 0, widths 0.1, 0.2, 0.3 and sX 0: x = 0.25 stops at j = 2 with end
        ' 0.3, so the result is {2, 0.1, 0.2}.
        If Not bNoPassi Then xAbs -= d
        ' A negative start is reported as 0.
        If xAbs < 0 Then xAbs = 0
        Return {j, xAbs, d}
    End Function

    ''' <summary>
    ''' Fills an element descriptor with its 2 by 2 corner values from press (tipo 1) or temp (other
    ''' values) and its coefficient from mu1 or lambda. Nodes are numbered from vToM.b1 with
    ''' nLargh+1 per row, elements from vToM.b0 with nLargh per row, and element (i, j) has corners
    ''' in rows i-1 and i, columns j-1 and j.
    ''' </summary>
    Protected Sub ScriviVett(ByRef vToM As StrVettToMat, tipo As Byte)
        ' Indices of 0 are treated as 1; a zero width returns after only that change, leaving te
        ' and la as they were.
        If vToM.i = 0 Then vToM.i = 1
        If vToM.j = 0 Then vToM.j = 1
        If vToM.nLargh = 0 Then Exit Sub
        ' Example with b1 0, nLargh 3, i 2, j 1: the corners are nodes 4, 5, 8 and 9.
        Dim b0 As Integer = vToM.b1 + (vToM.i - 1) * (vToM.nLargh + 1) + vToM.j - 1
        Dim b1 As Integer = vToM.b1 + (vToM.i - 1) * (vToM.nLargh + 1) + vToM.j
        Dim b2 As Integer = vToM.b1 + (vToM.i) * (vToM.nLargh + 1) + vToM.j - 1
        Dim b3 As Integer = vToM.b1 + (vToM.i) * (vToM.nLargh + 1) + vToM.j
        ' A corner numbered past the last node reads node 0 instead of raising an index error.
        If b0 > mNmat Then b0 = 0
        If b1 > mNmat Then b1 = 0
        If b2 > mNmat Then b2 = 0
        If b3 > mNmat Then b3 = 0
        If tipo = 1 Then
            Dim tr1(,) As Double = {{press(b0), press(b1)}, {press(b2), press(b3)}}
            vToM.te = tr1
            vToM.la = mu1(vToM.b0 + (vToM.i - 1) * vToM.nLargh + vToM.j)
        Else
            Dim tr1(,) As Double = {{temp(b0), temp(b1)}, {temp(b2), temp(b3)}}
            vToM.te = tr1
            vToM.la = lambda(vToM.b0 + (vToM.i - 1) * vToM.nLargh + vToM.j)
        End If
    End Sub

    ''' <summary>
    ''' Integrals of products of bilinear shape-function gradients over each of the four elements
    ''' around node (indX, indY) for a unit coefficient; b(r, c) = 0 drops an element, with row 0
    ''' the elements below the node (deltaY(indY)) and column 0 those to its left (deltaX(indX)).
    ''' Slot 0 of the result pairs the node with itself, 1 with its x neighbour, 2 with its y
    ''' neighbour, 3 with its diagonal neighbour.
    ''' </summary>
    Protected Function IntegrFzBase(indX As Integer, indY As Integer, b(,) As Byte) As Double(,,)
        Dim mTerm(2, 2) As Double, dxdyX(2, 2) As Double, dx2dyY(2, 2) As Double, dxdy(2, 2) As Double

        'prodotto termico [1,1]
        If b(0, 0) = 0 Then
            mTerm(0, 0) = 0
            dxdyX(0, 0) = 0
            dx2dyY(0, 0) = 0
            dxdy(0, 0) = 0
        Else
            ' For a square element these give 2/3, -1/6, -1/6 and -1/3, which sum to 0, so a
            ' uniform field yields no flux. In general the x-neighbour term is -dy/(3dx) +
            ' dx/(6dy).
            mTerm(0, 0) = (deltaY(indY) / deltaX(indX) + deltaX(indX) / deltaY(indY)) / 3
            dxdyX(0, 0) = (-deltaY(indY) / deltaX(indX) + 0.5 * deltaX(indX) / deltaY(indY)) / 3
            dx2dyY(0, 0) = (0.5 * deltaY(indY) / deltaX(indX) - deltaX(indX) / deltaY(indY)) / 3
            dxdy(0, 0) = -(deltaY(indY) / deltaX(indX) + deltaX(indX) / deltaY(indY)) / 6
        End If
        'prodotto termico [1,2]
        If b(0, 1) = 0 Then
            mTerm(0, 1) = 0
            dxdyX(0, 1) = 0
            dx2dyY(0, 1) = 0
            dxdy(0, 1) = 0
        Else
            mTerm(0, 1) = (deltaY(indY) / deltaX(indX + 1) + deltaX(indX + 1) / deltaY(indY)) / 3
            dxdyX(0, 1) = (-deltaY(indY) / deltaX(indX + 1) + 0.5 * deltaX(indX + 1) / deltaY(indY)) / 3
            dx2dyY(0, 1) = (0.5 * deltaY(indY) / deltaX(indX + 1) - deltaX(indX + 1) / deltaY(indY)) / 3
            dxdy(0, 1) = -(deltaY(indY) / deltaX(indX + 1) + deltaX(indX + 1) / deltaY(indY)) / 6
        End If
        'prodotto termico [2,1]
        If b(1, 0) = 0 Then
            mTerm(1, 0) = 0
            dxdyX(1, 0) = 0
            dx2dyY(1, 0) = 0
            dxdy(1, 0) = 0
        Else
            mTerm(1, 0) = (deltaY(indY + 1) / deltaX(indX) + deltaX(indX) / deltaY(indY + 1)) / 3
            dxdyX(1, 0) = (-deltaY(indY + 1) / deltaX(indX) + 0.5 * deltaX(indX) / deltaY(indY + 1)) / 3
            dx2dyY(1, 0) = (0.5 * deltaY(indY + 1) / deltaX(indX) - deltaX(indX) / deltaY(indY + 1)) / 3
            dxdy(1, 0) = -(deltaY(indY + 1) / deltaX(indX) + deltaX(indX) / deltaY(indY + 1)) / 6
        End If
        'prodotto termico [2,2]
        If b(1, 1) = 0 Then
            mTerm(1, 1) = 0
            dxdyX(1, 1) = 0
            dx2dyY(1, 1) = 0
            dxdy(1, 1) = 0
        Else
            mTerm(1, 1) = (deltaY(indY + 1) / deltaX(indX + 1) + deltaX(indX + 1) / deltaY(indY + 1)) / 3
            dxdyX(1, 1) = (-deltaY(indY + 1) / deltaX(indX + 1) + 0.5 * deltaX(indX + 1) / deltaY(indY + 1)) / 3
            dx2dyY(1, 1) = (0.5 * deltaY(indY + 1) / deltaX(indX + 1) - deltaX(indX + 1) / deltaY(indY + 1)) / 3
            dxdy(1, 1) = -(deltaY(indY + 1) / deltaX(indX + 1) + deltaX(indX + 1) / deltaY(indY + 1)) / 6
        End If
        ' Packed as (slot, row, column) so ElementoMatrice can unpack all four tables from one
        ' call.
        Dim tr(3, 1, 1) As Double
        For i As Integer = 0 To 1
            For j As Integer = 0 To 1
                tr(0, i, j) = mTerm(i, j)
                tr(1, i, j) = dxdyX(i, j)
                tr(2, i, j) = dx2dyY(i, j)
                tr(3, i, j) = dxdy(i, j)
            Next j
        Next i
        Return tr
    End Function

    ''' <summary>
    ''' Writes the whole row of mat for node (indX, indY) of a block: node number kBase +
    ''' indY*(nl+1) + indX, element coefficients from lBase with nl elements per row. Each present
    ''' element adds coefficient times its integral to the node and its neighbours; nSotto and
    ''' nSopra are the element counts of the rows below and above, so vertical neighbours sit at
    ''' curCol - nSotto - 1 and curCol + nSopra + 1 even when rows differ in width.
    ''' </summary>
    Private Sub ElementoMatrice(indX As Integer, indY As Integer, b(,) As Byte, nl As Integer, nSotto As Integer, nSopra As Integer, stepX As Integer, stepY As Integer, kBase As Integer, lBase As Integer, hX As Double, hY As Double, bTipo As Byte)
        Dim tr(,,) As Double = IntegrFzBase(indX + stepX, indY + stepY, b), mTerm(1, 1) As Double, dxdyX(1, 1) As Double, dx2dyY(1, 1) As Double, dxdy(1, 1) As Double
        For i As Integer = 0 To 1
            For j As Integer = 0 To 1
                mTerm(i, j) = tr(0, i, j)
                dxdyX(i, j) = tr(1, i, j)
                dx2dyY(i, j) = tr(2, i, j)
                dxdy(i, j) = tr(3, i, j)
            Next j
        Next i
        Dim mu As Double(,)   'matrcie con i lambda
        Dim curCol As Integer                                         'la colonna corrente

        ' Elements absent from b keep coefficient 0 and, with the flag checks below, add nothing.
        ReDim mu(1, 1)
        If bTipo = 1 Then
            If b(0, 0) = 1 Then mu(0, 0) = mu1(lBase + (indY - 1) * nl + indX)
            If b(0, 1) = 1 Then mu(0, 1) = mu1(lBase + (indY - 1) * nl + indX + 1)
            If b(1, 0) = 1 Then mu(1, 0) = mu1(lBase + indY * nl + indX)
            If b(1, 1) = 1 Then mu(1, 1) = mu1(lBase + indY * nl + indX + 1)
        Else
            If b(0, 0) = 1 Then mu(0, 0) = lambda(lBase + (indY - 1) * nl + indX)
            If b(0, 1) = 1 Then mu(0, 1) = lambda(lBase + (indY - 1) * nl + indX + 1)
            If b(1, 0) = 1 Then mu(1, 0) = lambda(lBase + indY * nl + indX)
            If b(1, 1) = 1 Then mu(1, 1) = lambda(lBase + indY * nl + indX + 1)
        End If
        curCol = kBase + indY * (nl + 1) + indX
        ' Entries are reset before summing, so a second call for the same node replaces its row
        ' rather than adding to it.
        mat(curCol, curCol) = 0
        If b(0, 0) = 1 Then mat(curCol, curCol) += mu(0, 0) * mTerm(0, 0)
        If b(0, 1) = 1 Then mat(curCol, curCol) += mu(0, 1) * mTerm(0, 1)
        If b(1, 0) = 1 Then mat(curCol, curCol) += mu(1, 0) * mTerm(1, 0)
        If b(1, 1) = 1 Then mat(curCol, curCol) += mu(1, 1) * mTerm(1, 1)
        ' When exactly one of the two elements on a side exists, the node has an exposed edge
        ' there; the surface coefficient adds h*L/3 to the diagonal and h*L/6 to the neighbour
        ' along that edge, the integral of two linear functions on an edge of length L. hX goes
        ' with horizontal edges (deltaX), hY with vertical ones (deltaY).
        If b(0, 0) + b(1, 0) = 1 Then mat(curCol, curCol) += hX * deltaX(stepX + indX) / 3
        If b(0, 1) + b(1, 1) = 1 Then mat(curCol, curCol) += hX * deltaX(stepX + indX + 1) / 3
        If b(0, 0) + b(0, 1) = 1 Then mat(curCol, curCol) += hY * deltaY(stepY + indY) / 3
        If b(1, 0) + b(1, 1) = 1 Then mat(curCol, curCol) += hY * deltaY(stepY + indY + 1) / 3
        ' Neighbour entries are written only when a bordering element exists, leaving other
        ' columns at the zero given by the ReDim.
        If b(0, 0) + b(1, 0) > 0 Then
            mat(curCol, curCol - 1) = 0
            If b(0, 0) = 1 Then mat(curCol, curCol - 1) += mu(0, 0) * dxdyX(0, 0)
            If b(1, 0) = 1 Then mat(curCol, curCol - 1) += mu(1, 0) * dxdyX(1, 0)
            If b(0, 0) + b(1, 0) = 1 Then mat(curCol, curCol - 1) += hX * deltaX(stepX + indX) / 6
        End If
        If b(0, 1) + b(1, 1) > 0 Then
            mat(curCol, curCol + 1) = 0
            If b(0, 1) = 1 Then mat(curCol, curCol + 1) += mu(0, 1) * dxdyX(0, 1)
            If b(1, 1) = 1 Then mat(curCol, curCol + 1) += mu(1, 1) * dxdyX(1, 1)
            If b(0, 1) + b(1, 1) = 1 Then mat(curCol, curCol + 1) += hX * deltaX(stepX + indX + 1) / 6
        End If
        If b(0, 0) + b(0, 1) > 0 Then
            mat(curCol, curCol - nSotto - 1) = 0
            If b(0, 0) = 1 Then mat(curCol, curCol - nSotto - 1) += mu(0, 0) * dx2dyY(0, 0)
            If b(0, 1) = 1 Then mat(curCol, curCol - nSotto - 1) += mu(0, 1) * dx2dyY(0, 1)
            If b(0, 0) + b(0, 1) = 1 Then mat(curCol, curCol - nSotto - 1) += hY * deltaY(stepY + indY) / 6
        End If
        If b(1, 0) + b(1, 1) > 0 Then
            mat(curCol, curCol + nSopra + 1) = 0
            If b(1, 0) = 1 Then mat(curCol, curCol + nSopra + 1) += mu(1, 0) * dx2dyY(1, 0)
            If b(1, 1) = 1 Then mat(curCol, curCol + nSopra + 1) += mu(1, 1) * dx2dyY(1, 1)
            If b(1, 0) + b(1, 1) = 1 Then mat(curCol, curCol + nSopra + 1) += hY * deltaY(stepY + indY + 1) / 6
        End If
        ' Diagonal neighbours touch one element each, so they are assigned directly: below-left at
        ' curCol - nSotto - 2, below-right at curCol - nSotto, above-left at curCol + nSopra,
        ' above-right at curCol + nSopra + 2.
        If b(0, 0) = 1 Then mat(curCol, curCol - nSotto - 2) = mu(0, 0) * dxdy(0, 0)
        If b(0, 1) = 1 Then mat(curCol, curCol - nSotto) = mu(0, 1) * dxdy(0, 1)
        If b(1, 0) = 1 Then mat(curCol, curCol + nSopra) = mu(1, 0) * dxdy(1, 0)
        If b(1, 1) = 1 Then mat(curCol, curCol + nSopra + 2) = mu(1, 1) * dxdy(1, 1)
    End Sub

    ''' <summary>
    ''' Prints i,j to the console for each pair where the matrix is not symmetric, without stopping
    ''' the solve; column 0 and the diagonal are not compared. Risolvi reads only the lower
    ''' triangle, so any asymmetry does not reach the solve.
    ''' </summary>
    Private Sub VerMat()
        For i As Integer = 0 To mNmat
            For j As Integer = 1 To i - 1
                If mat(i, j) <> mat(j, i) Then
                    Console.WriteLine(i & "," & j)
                End If
            Next
        Next
    End Sub

    'Risolve la matrice tramite l'algoritmo di Choleski
    Protected Sub Risolvi()
        ' Three passes over indices 0 to mNmat-1: factor mat = L*L^T writing L into the lower
        ' triangle, forward-substitute L*y = tn, then back-substitute L^T*x = y. The matrix must
        ' be symmetric positive definite for the result to hold.
        mErrRisolvi = False
        VerMat()
        ' Each pass advances the bar once per row; the Try blocks below discard any error from
        ' setting Value.
        FrmMainIris.prbCalc.Maximum = 6 * mNmat
        FrmMainIris.prbCalc.Value = 0
        Dim s As Double
        For i As Integer = 0 To mNmat - 1
            For j As Integer = 0 To i - 1
                ' Entry L(i,j) is a(i,j) minus the dot product of rows i and j of L so far,
                ' divided by L(j,j).
                s = 0
                For k As Integer = 0 To j - 1
                    s += mat(i, k) * mat(j, k)
                Next
                ' A zero pivot shows a dialog. OK carries on with the division, while Cancel
                ' stops the solve and Calcola returns 1 without copying tn.
                If mat(j, j) = 0 Then
                    If MessageBox.Show(j & " - " & s, "Errore", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then mErrRisolvi = True : Exit Sub
                End If
                mat(i, j) = (mat(i, j) - s) / mat(j, j)
            Next
            s = 0
            For k As Integer = 0 To i - 1
                s += mat(i, k) * mat(i, k)
            Next
            ' A negative remainder means the matrix is not positive definite; choosing OK goes on
            ' and Math.Sqrt returns NaN, which then spreads through tn.
            If mat(i, i) - s < 0 Then
                If MessageBox.Show(i & "-" & s, "Errore", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then mErrRisolvi = True : Exit Sub
            End If
            mat(i, i) = Math.Sqrt(mat(i, i) - s)
            ' DoEvents lets the window repaint and respond during a long factorisation.
            My.Application.DoEvents()
            Try
                FrmMainIris.prbCalc.Value += 1
            Catch ex As Exception

            End Try
        Next
        ' Forward pass overwrites tn(i) with y(i), using the y values already computed for earlier
        ' rows.
        For i As Integer = 0 To mNmat - 1
            s = 0
            For j As Integer = 0 To i - 1
                s += mat(i, j) * tn(j)
            Next
            If mat(i, i) = 0 Then
                If MessageBox.Show(i & "-" & s, "Errore", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then mErrRisolvi = True : Exit Sub
            End If
            tn(i) = (tn(i) - s) / mat(i, i)
            My.Application.DoEvents()
            Try
                FrmMainIris.prbCalc.Value += 1
            Catch ex As Exception

            End Try
        Next
        ' Backward pass walks from the last row up, reading mat(j, i) so the lower-triangular
        ' factor serves as its transpose.
        For i As Integer = mNmat - 1 To 0 Step -1
            s = 0
            For j As Integer = i + 1 To mNmat - 1
                s += mat(j, i) * tn(j)
            Next
            If mat(i, i) = 0 Then
                ' Cancel here leaves the loop with Exit For; mErrRisolvi is set, so Calcola
                ' returns 1.
                If MessageBox.Show(i & "-" & s, "Errore", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then mErrRisolvi = True : Exit For
            End If
            tn(i) = (tn(i) - s) / mat(i, i)
            My.Application.DoEvents()
            Try
                FrmMainIris.prbCalc.Value += 1
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Writes the bottom node row (indY 0) of a block with nEl elements: every node has only
    ''' elements above it, so h acts on the exposed bottom edges, while hs and hd act on the
    ''' vertical edges at the left and right end nodes. Middle nodes pass 0 for the vertical
    ''' coefficient.
    ''' </summary>
    Protected Sub ScriviMatSotto(nEl As Integer, sX As Integer, sY As Integer, kb As Integer, lb As Integer, h As Double, hs As Double, hd As Double, bTipo As Byte)
        ' Declared 3 by 3 but only entries (0..1, 0..1) are read: row 0 is the element below the
        ' node, row 1 above, column 0 left, column 1 right.
        Dim b(2, 2) As Byte
        b(0, 0) = 0
        b(0, 1) = 0
        b(1, 0) = 0
        b(1, 1) = 1
        ElementoMatrice(0, 0, b, nEl, nEl, nEl, sX, sY, kb, lb, h, hs, bTipo)
        For i As Integer = 1 To nEl - 1
            b(0, 0) = 0
            b(0, 1) = 0
            b(1, 0) = 1
            b(1, 1) = 1
            ElementoMatrice(i, 0, b, nEl, nEl, nEl, sX, sY, kb, lb, h, 0, bTipo)
        Next
        b(0, 0) = 0
        b(0, 1) = 0
        b(1, 0) = 1
        b(1, 1) = 0
        ElementoMatrice(nEl, 0, b, nEl, nEl, nEl, sX, sY, kb, lb, h, hd, bTipo)
    End Sub

    ''' <summary>
    ''' Writes node rows iIni to iFin in the body of a block: the first node has only right-hand
    ''' elements and takes hs on its left face, middle nodes are fully surrounded, the last has only
    ''' left-hand elements and takes hd; no horizontal edge is exposed, so hX is 0.
    ''' </summary>
    Protected Sub ScriviMatInt(iIni As Integer, iFin As Integer, nEl As Integer, nSotto As Integer, nSopra As Integer, sX As Integer, sY As Integer, kb As Integer, lb As Integer, hs As Double, hd As Double, bTipo As Byte)
        Dim b(2, 2) As Byte
        For jj As Integer = iIni To iFin
            b(0, 0) = 0
            b(0, 1) = 1
            b(1, 0) = 0
            b(1, 1) = 1
            ElementoMatrice(0, jj, b, nEl, nSotto, nSopra, sX, sY, kb, lb, 0, hs, bTipo)
            For i As Integer = 1 To nEl - 1
                b(0, 0) = 1
                b(0, 1) = 1
                b(1, 0) = 1
                b(1, 1) = 1
                ElementoMatrice(i, jj, b, nEl, nSotto, nSopra, sX, sY, kb, lb, 0, 0, bTipo)
            Next
            b(0, 0) = 1
            b(0, 1) = 0
            b(1, 0) = 1
            b(1, 1) = 0
            ElementoMatrice(nEl, jj, b, nEl, nSotto, nSopra, sX, sY, kb, lb, 0, hd, bTipo)
        Next
    End Sub

    ''' <summary>
    ''' Writes top node row i of a block, where nodes have only the elements below them; h acts on
    ''' the exposed top edges and hs, hd on the vertical edges of the end nodes.
    ''' </summary>
    Protected Sub ScriviMatSopra(i As Integer, nEl As Integer, sX As Integer, sY As Integer, kb As Integer, lb As Integer, h As Double, hs As Double, hd As Double, bTipo As Byte)
        Dim b(2, 2) As Byte
        b(0, 0) = 0
        b(0, 1) = 1
        b(1, 0) = 0
        b(1, 1) = 0
        ElementoMatrice(0, i, b, nEl, nEl, nEl, sX, sY, kb, lb, h, hs, bTipo)
        For j As Integer = 1 To nEl - 1
            b(0, 0) = 1
            b(0, 1) = 1
            b(1, 0) = 0
            b(1, 1) = 0
            ElementoMatrice(j, i, b, nEl, nEl, nEl, sX, sY, kb, lb, h, 0, bTipo)
        Next
        b(0, 0) = 1
        b(0, 1) = 0
        b(1, 0) = 0
        b(1, 1) = 0
        ElementoMatrice(nEl, i, b, nEl, nEl, nEl, sX, sY, kb, lb, h, hd, bTipo)
    End Sub

    ''' <summary>
    ''' Writes node row 1 where the upper element row is ns + nd wide and the lower row ns. Nodes up
    ''' to ns-1 are interior apart from hs on node 0's left face; node ns misses its lower-right
    ''' element, so h goes on the underside edge to its right and hc on the vertical face below;
    ''' nodes further right have only upper elements with h beneath them, and the last takes hd on
    ''' its right face.
    ''' </summary>
    Protected Sub ScriviMatIntSotto(ns As Integer, nd As Integer, sX As Integer, sY As Integer, kb As Integer, lb As Integer, h As Double, hs As Double, hc As Double, hd As Double, bTipo As Byte)
        Dim b(2, 2) As Byte
        b(0, 0) = 0
        b(0, 1) = 1
        b(1, 0) = 0
        b(1, 1) = 1
        ElementoMatrice(0, 1, b, ns, ns, ns + nd, sX, sY, kb, lb, 0, hs, bTipo)
        For i As Integer = 1 To ns - 1
            b(0, 0) = 1
            b(0, 1) = 1
            b(1, 0) = 1
            b(1, 1) = 1
            ElementoMatrice(i, 1, b, ns, ns, ns + nd, sX, sY, kb, lb, 0, 0, bTipo)
        Next
        b(0, 0) = 1
        b(0, 1) = 0
        b(1, 0) = 1
        b(1, 1) = 1
        ElementoMatrice(ns, 1, b, ns, ns, ns + nd, sX, sY, kb, lb, h, hc, bTipo)
        For i As Integer = ns + 1 To ns + nd - 1
            b(0, 0) = 0
            b(0, 1) = 0
            b(1, 0) = 1
            b(1, 1) = 1
            ElementoMatrice(i, 1, b, ns, ns, ns + nd, sX, sY, kb, lb, h, 0, bTipo)
        Next
        b(0, 0) = 0
        b(0, 1) = 0
        b(1, 0) = 1
        b(1, 1) = 0
        ElementoMatrice(ns + nd, 1, b, ns, ns, ns + nd, sX, sY, kb, lb, h, hd, bTipo)
    End Sub

    ''' <summary>
    ''' Node row 1 with no elements below nodes 0 to ns-1, so h acts on their undersides and node 0
    ''' takes hs on its left face; node ns misses its lower-left element and takes h on the edge to
    ''' its left and hc on the vertical face below; nodes ns+1 to ns+nd-1 are interior and the last
    ''' takes hd on its right face.
    ''' </summary>
    Protected Sub ScriviMatSottoInt(ns As Integer, nd As Integer, sX As Integer, sY As Integer, kb As Integer, lb As Integer, h As Double, hs As Double, hc As Double, hd As Double, bTipo As Byte)
        Dim b(2, 2) As Byte
        b(0, 0) = 0
        b(0, 1) = 0
        b(1, 0) = 0
        b(1, 1) = 1
        ElementoMatrice(0, 1, b, ns + nd, ns + nd, ns + nd, sX, sY, kb, lb, h, hs, bTipo)
        For i As Integer = 1 To ns - 1
            b(0, 0) = 0
            b(0, 1) = 0
            b(1, 0) = 1
            b(1, 1) = 1
            ElementoMatrice(i, 1, b, ns + nd, 0, ns + nd, sX, sY, kb, lb, h, 0, bTipo)
        Next
        b(0, 0) = 0
        b(0, 1) = 1
        b(1, 0) = 1
        b(1, 1) = 1
        ElementoMatrice(ns, 1, b, ns + nd, ns + nd, ns + nd, sX, sY, kb, lb, h, hc, bTipo)
        For i As Integer = ns + 1 To ns + nd - 1
            b(0, 0) = 1
            b(0, 1) = 1
            b(1, 0) = 1
            b(1, 1) = 1
            ElementoMatrice(i, 1, b, ns + nd, ns + nd, ns + nd, sX, sY, kb, lb, 0, 0, bTipo)
        Next
        b(0, 0) = 1
        b(0, 1) = 0
        b(1, 0) = 1
        b(1, 1) = 0
        ElementoMatrice(ns + nd, 1, b, ns + nd, ns + nd, ns + nd, sX, sY, kb, lb, 0, hd, bTipo)
    End Sub

    ''' <summary>
    ''' Node row 1 across three spans: the first ns nodes have only elements above (hs on their
    ''' undersides), the middle nc span is interior, and past ns+nc only elements below remain (hd
    ''' on their top edges). Corner node ns takes hsd on the vertical face below it, corner node
    ''' ns+nc takes hds on the face above it, and the end nodes take hss and hdd on their outer
    ''' faces.
    ''' </summary>
    Protected Sub ScriviMatSottoIntSopra(ns As Integer, nc As Integer, nd As Integer, sX As Integer, sY As Integer, kb As Integer, lb As Integer, hs As Double, hss As Double, hsd As Double, hd As Double, hds As Double, hdd As Double, bTipo As Byte)
        Dim b(2, 2) As Byte
        b(0, 0) = 0
        b(0, 1) = 0
        b(1, 0) = 0
        b(1, 1) = 1
        ElementoMatrice(0, 1, b, ns + nc, ns + nc, ns + nc + nd, sX, sY, kb, lb, hs, hss, bTipo)
        For i As Integer = 1 To ns - 1
            b(0, 0) = 0
            b(0, 1) = 0
            b(1, 0) = 1
            b(1, 1) = 1
            ElementoMatrice(i, 1, b, ns + nc, ns + nc, ns + nc + nd, sX, sY, kb, lb, hs, 0, bTipo)
        Next
        b(0, 0) = 0
        b(0, 1) = 1
        b(1, 0) = 1
        b(1, 1) = 1
        ElementoMatrice(ns, 1, b, ns + nc, ns + nc, ns + nc + nd, sX, sY, kb, lb, hs, hsd, bTipo)
        For i As Integer = ns + 1 To ns + nc - 1
            b(0, 0) = 1
            b(0, 1) = 1
            b(1, 0) = 1
            b(1, 1) = 1
            ElementoMatrice(i, 1, b, ns + nc, ns + nc, ns + nc + nd, sX, sY, kb, lb, 0, 0, bTipo)
        Next
        b(0, 0) = 1
        b(0, 1) = 1
        b(1, 0) = 1
        b(1, 1) = 0
        ElementoMatrice(ns + nc, 1, b, nc + nd, ns + nc + nd, nc + nd, sX, sY, kb, lb, hd, hds, bTipo)
        For i As Integer = ns + nc + 1 To ns + nc + nd - 1
            b(0, 0) = 1
            b(0, 1) = 1
            b(1, 0) = 0
            b(1, 1) = 0
            ElementoMatrice(i, 1, b, nc + nd, ns + nc + nd, nc + nd, sX, sY, kb, lb, hd, 0, bTipo)
        Next
        b(0, 0) = 1
        b(0, 1) = 0
        b(1, 0) = 0
        b(1, 1) = 0
        ElementoMatrice(ns + nc + nd, 1, b, nc + nd, ns + nc + nd, nc + nd, sX, sY, kb, lb, hd, hdd, bTipo)
    End Sub

    ''' <summary>
    ''' Node row 1 where the middle span is fully surrounded and both side spans have only elements
    ''' below, so hs and hd act on their top edges; corner nodes ns and ns+nc each miss one upper
    ''' element and take hsd and hds on the vertical face above, and the end nodes take hss and hdd
    ''' on their outer faces.
    ''' </summary>
    Protected Sub ScriviMatSopraIntSopra(ns As Integer, nc As Integer, nd As Integer, sX As Integer, sY As Integer, kb As Integer, lb As Integer, hs As Double, hss As Double, hsd As Double, hd As Double, hds As Double, hdd As Double, bTipo As Byte)
        Dim b(2, 2) As Byte
        b(0, 0) = 0
        b(0, 1) = 1
        b(1, 0) = 0
        b(1, 1) = 0
        ElementoMatrice(0, 1, b, nc + nd, ns + nc + nd, nc + nd, sX, sY, kb, lb, hs, hss, bTipo)
        For i As Integer = 1 To ns - 1
            b(0, 0) = 1
            b(0, 1) = 1
            b(1, 0) = 0
            b(1, 1) = 0
            ElementoMatrice(i, 1, b, nc + nd, ns + nc + nd, nc + nd, sX, sY, kb, lb, hs, 0, bTipo)
        Next
        b(0, 0) = 1
        b(0, 1) = 1
        b(1, 0) = 0
        b(1, 1) = 1
        ElementoMatrice(ns, 1, b, nc + nd, ns + nc + nd, nc + nd, sX, sY, kb, lb, hs, hsd, bTipo)
        For i As Integer = ns + 1 To ns + nc - 1
            b(0, 0) = 1
            b(0, 1) = 1
            b(1, 0) = 1
            b(1, 1) = 1
            ElementoMatrice(i, 1, b, nc + nd, ns + nc + nd, nc + nd, sX, sY, kb, lb, 0, 0, bTipo)
        Next
        b(0, 0) = 1
        b(0, 1) = 1
        b(1, 0) = 1
        b(1, 1) = 0
        ElementoMatrice(ns + nc, 1, b, nc + nd, ns + nc + nd, nc + nd, sX, sY, kb, lb, hd, hds, bTipo)
        For i As Integer = ns + nc + 1 To ns + nc + nd - 1
            b(0, 0) = 1
            b(0, 1) = 1
            b(1, 0) = 0
            b(1, 1) = 0
            ElementoMatrice(i, 1, b, nc + nd, ns + nc + nd, nc + nd, sX, sY, kb, lb, hd, 0, bTipo)
        Next
        b(0, 0) = 1
        b(0, 1) = 0
        b(1, 0) = 0
        b(1, 1) = 0
        ElementoMatrice(ns + nc + nd, 1, b, nc + nd, ns + nc + nd, nc + nd, sX, sY, kb, lb, hd, hdd, bTipo)
    End Sub

    ''' <summary>
    ''' Node row 1 where nodes 0 to ns-1 have only elements below, with h on their top edges and hs
    ''' on node 0's left face; node ns misses its upper-left element and takes hc on the vertical
    ''' face above; nodes ns+1 to ns+nd-1 are interior and the last takes hd on its right face.
    ''' </summary>
    Protected Sub ScriviMatSopraInt(ns As Integer, nd As Integer, sX As Integer, sY As Integer, kb As Integer, lb As Integer, h As Double, hs As Double, hc As Double, hd As Double, bTipo As Byte)
        Dim b(2, 2) As Byte
        b(0, 0) = 0
        b(0, 1) = 1
        b(1, 0) = 0
        b(1, 1) = 0
        ElementoMatrice(0, 1, b, nd, (nd + ns), nd, sX, sY, kb, lb, h, hs, bTipo)
        For i As Integer = 1 To ns - 1
            b(0, 0) = 1
            b(0, 1) = 1
            b(1, 0) = 0
            b(1, 1) = 0
            ElementoMatrice(i, 1, b, nd, (nd + ns), nd, sX, sY, kb, lb, h, 0, bTipo)
        Next
        b(0, 0) = 1
        b(0, 1) = 1
        b(1, 0) = 0
        b(1, 1) = 1
        ElementoMatrice(ns, 1, b, nd, (nd + ns), nd, sX, sY, kb, lb, h, hc, bTipo)
        For i As Integer = ns + 1 To ns + nd - 1
            b(0, 0) = 1
            b(0, 1) = 1
            b(1, 0) = 1
            b(1, 1) = 1
            ElementoMatrice(i, 1, b, nd, (nd + ns), nd, sX, sY, kb, lb, 0, 0, bTipo)
        Next
        b(0, 0) = 1
        b(0, 1) = 0
        b(1, 0) = 1
        b(1, 1) = 0
        ElementoMatrice(ns + nd, 1, b, nd, (nd + ns), nd, sX, sY, kb, lb, 0, hd, bTipo)
    End Sub

    ''' <summary>
    ''' Node row 1 interior from node 0 (hs on its left face) up to node ns, which misses its
    ''' upper-right element and takes h on the top edge to its right and hc on the face above; the
    ''' remaining nodes have only elements below with h on their top edges, and the last takes hd on
    ''' its right face.
    ''' </summary>
    Protected Sub ScriviMatIntSopra(ns As Integer, nd As Integer, sX As Integer, sY As Integer, kb As Integer, lb As Integer, h As Double, hs As Double, hc As Double, hd As Double, bTipo As Byte)
        Dim b(2, 2) As Byte
        b(0, 0) = 0
        b(0, 1) = 1
        b(1, 0) = 0
        b(1, 1) = 1
        ElementoMatrice(0, 1, b, ns + nd, ns + nd, ns + nd, sX, sY, kb, lb, 0, hs, bTipo)
        For i As Integer = 1 To ns - 1
            b(0, 0) = 1
            b(0, 1) = 1
            b(1, 0) = 1
            b(1, 1) = 1
            ElementoMatrice(i, 1, b, ns + nd, ns + nd, ns + nd, sX, sY, kb, lb, 0, 0, bTipo)
        Next
        b(0, 0) = 1
        b(0, 1) = 1
        b(1, 0) = 1
        b(1, 1) = 0
        ElementoMatrice(ns, 1, b, ns + nd, ns + nd, ns + nd, sX, sY, kb, lb, h, hc, bTipo)
        For i As Integer = ns + 1 To ns + nd - 1
            b(0, 0) = 1
            b(0, 1) = 1
            b(1, 0) = 0
            b(1, 1) = 0
            ElementoMatrice(i, 1, b, ns + nd, ns + nd, ns + nd, sX, sY, kb, lb, h, 0, bTipo)
        Next
        b(0, 0) = 1
        b(0, 1) = 0
        b(1, 0) = 0
        b(1, 1) = 0
        ElementoMatrice(ns + nd, 1, b, ns + nd, ns + nd, ns + nd, sX, sY, kb, lb, h, hd, bTipo)
    End Sub

    ''' <summary>
    ''' Node row 1 where both side spans have only elements above, so hs and hd act on their
    ''' undersides and the middle nc span is interior; corner nodes ns and ns+nc each miss one lower
    ''' element and take hsd and hds on the vertical face below, and the end nodes take hss and hdd
    ''' on their outer faces.
    ''' </summary>
    Protected Sub ScriviMatSottoIntSotto(ns As Integer, nc As Integer, nd As Integer, sX As Integer, sY As Integer, kb As Integer, lb As Integer, hs As Double, hss As Double, hsd As Double, hd As Double, hds As Double, hdd As Double, bTipo As Byte)
        Dim b(2, 2) As Byte
        b(0, 0) = 0
        b(0, 1) = 0
        b(1, 0) = 0
        b(1, 1) = 1
        ElementoMatrice(0, 1, b, ns + nc, ns + nc, ns + nc + nd, sX, sY, kb, lb, hs, hss, bTipo)
        For i As Integer = 1 To ns - 1
            b(0, 0) = 0
            b(0, 1) = 0
            b(1, 0) = 1
            b(1, 1) = 1
            ElementoMatrice(i, 1, b, ns + nc, ns + nc, ns + nc + nd, sX, sY, kb, lb, hs, 0, bTipo)
        Next
        b(0, 0) = 0
        b(0, 1) = 1
        b(1, 0) = 1
        b(1, 1) = 1
        ElementoMatrice(ns, 1, b, ns + nc, ns + nc, ns + nc + nd, sX, sY, kb, lb, hs, hsd, bTipo)
        For i As Integer = ns + 1 To ns + nc - 1
            b(0, 0) = 1
            b(0, 1) = 1
            b(1, 0) = 1
            b(1, 1) = 1
            ElementoMatrice(i, 1, b, ns + nc, ns + nc, ns + nc + nd, sX, sY, kb, lb, 0, 0, bTipo)
        Next
        b(0, 0) = 1
        b(0, 1) = 0
        b(1, 0) = 1
        b(1, 1) = 1
        ElementoMatrice(ns + nc, 1, b, ns + nc, ns + nc, ns + nc + nd, sX, sY, kb, lb, hd, hds, bTipo)
        For i As Integer = ns + nc + 1 To ns + nc + nd - 1
            b(0, 0) = 0
            b(0, 1) = 0
            b(1, 0) = 1
            b(1, 1) = 1
            ElementoMatrice(i, 1, b, ns + nc, ns + nc, ns + nc + nd, sX, sY, kb, lb, hd, 0, bTipo)
        Next
        b(0, 0) = 0
        b(0, 1) = 0
        b(1, 0) = 1
        b(1, 1) = 0
        ElementoMatrice(ns + nc + nd, 1, b, ns + nc, ns + nc, ns + nc + nd, sX, sY, kb, lb, hd, hdd, bTipo)
    End Sub

    Public ReadOnly Property Nmat As Integer
        Get
            Return mNmat
        End Get
    End Property

    ''' <summary>
    ''' Setting a resistance also refreshes its coefficient as 1/value; zero or negative values are
    ''' stored but leave the previous coefficient in place, so Rse = 0.04 gives he = 25 and a later
    ''' Rse = 0 keeps 25.
    ''' </summary>
    Public Property Rse As Double
        Get
            Return mRse
        End Get
        Set(value As Double)
            mRse = value
            If mRse > 0 Then he = 1 / mRse
        End Set
    End Property

    Public Property RsiV As Double
        Get
            Return mRsiV
        End Get
        Set(value As Double)
            mRsiV = value
            If mRsiV > 0 Then hiV = 1 / mRsiV
        End Set
    End Property

    Public Property RsiOa As Double
        Get
            Return mRsiOa
        End Get
        Set(value As Double)
            mRsiOa = value
            If mRsiOa > 0 Then hiOa = 1 / mRsiOa
        End Set
    End Property

    Public Property RsiOb As Double
        Get
            Return mRsiOb
        End Get
        Set(value As Double)
            mRsiOb = value
            If mRsiOb > 0 Then hiOb = 1 / mRsiOb
        End Set
    End Property

    Public ReadOnly Property Btr As Double
        Get
            Return mBtr
        End Get
    End Property

    ''' <summary>
    ''' Copies row Index of mTempSup into an array sized nC+1, so its last slot stays 0 after the nC
    ''' values are copied; Xsup below works the same way on mXsup.
    ''' </summary>
    Public ReadOnly Property TempSup(Index As Integer) As Double()
        Get
            Dim nC As Integer = mTempSup.GetLength(1)
            Dim tr(nC) As Double
            For i As Integer = 0 To nC - 1
                tr(i) = mTempSup(Index, i)
            Next
            Return tr
        End Get
    End Property

    Public ReadOnly Property Xsup(Index As Integer) As Double()
        Get
            Dim nC As Integer = mXsup.GetLength(1)
            Dim tr(nC) As Double
            For i As Integer = 0 To nC - 1
                tr(i) = mXsup(Index, i)
            Next
            Return tr
        End Get
    End Property

    Public ReadOnly Property TempSupIntMin As Double
        Get
            Return mTempSupIntMin
        End Get
    End Property

    Public ReadOnly Property IndTempSupMin As Integer
        Get
            Return mIndTempSupMin
        End Get
    End Property

End Class
