''' <summary>
''' Models a stepped two-dimensional grid of three stacked bands whose nodes are numbered row by row
''' from the bottom-left. The bottom band has M(0) node rows of N(0)+N(1)+1 nodes, the middle band
''' M(1)+1 rows of N(0)+N(1)+N(2)+1, and the top band M(2) rows of N(0)+1. Ridim sizes the arrays
''' for this layout, and ScriviHsup picks the coefficients hv and ho for sides 0 and 1. ScriviMat
''' and ScriviTn use those coefficients to fill the matrix and the vector tn. From temp, CalcTempSup
''' walks two boundary paths, and CalcPsi turns the sums it collects into ClsFlusso objects.
''' </summary>
Public Class ClsElFinPP
    Inherits ClsElFin2D
    Public Overrides Function IndToCoord(indice As Integer) As Double()
        Dim arr(1) As Double
        Dim xx, yy As Integer
        Dim x, y As Double
        Dim ix, k1, k2 As Integer
        ' k1 is the index of the first middle-band node and k2 that of the first top-band node.
        ' With N=(2,1,1) and M=(1,1,2), k1=4 and k2=4+5*2=14.
        k1 = (N(0) + N(1) + 1) * M(0)
        k2 = k1 + (N(0) + N(1) + N(2) + 1) * (M(1) + 1)
        ' Case ranges are inclusive, so index k1 matches the first case, with xx=0 and yy=M(0),
        ' which is exactly what the second case would give; the same holds at k2. For index 7 in
        ' the example: ix=5, yy=0, xx=3, and yy then becomes 1.
        Select Case indice
            Case 0 To k1
                ix = N(0) + N(1) + 1
                yy = CInt(Fix(indice / ix))
                xx = indice - yy * ix
            Case k1 To k2
                ix = N(0) + N(1) + N(2) + 1
                yy = CInt(Fix((indice - k1) / ix))
                xx = indice - k1 - yy * ix
                yy = yy + M(0)
            Case Else
                ix = N(0) + 1
                yy = CInt(Fix((indice - k2) / ix))
                xx = indice - k2 - yy * ix
                yy = yy + M(0) + M(1) + 1
        End Select
        x = 0.0
        y = 0.0

        ' Coordinates are cumulative sums of spacings, starting at deltaX(1) and deltaY(1). k1 is
        ' no longer needed, so it is reused as the loop counter.
        For k1 = 1 To xx
            x = x + deltaX(k1)
        Next
        For k1 = 1 To yy
            y = y + deltaY(k1)
        Next
        arr(0) = x
        arr(1) = y
        Return arr
    End Function
    ''' <summary>
    ''' Row 1 of mTempSup walks down the top band's right face at column N(0), then right along the
    ''' middle band's top row. Row 0 walks down the left edge to node 0, along the bottom, up the
    ''' step face at column N(0)+N(1), then right along the middle band's first row. mXsup holds the
    ''' running distance along each path. The l and s arrays are added to, not reset, so the caller
    ''' must pass them zeroed.
    ''' </summary>
    Protected Overrides Sub CalcTempSup(cliBint() As Integer, ByRef lPar() As Double, ByRef sPar() As Double, ByRef lSol() As Double, ByRef sSol() As Double)
        Dim i, j, k As Integer
        Dim tetmn As Double
        Dim Ki As Integer

        ' Ki is the longer path in segments. The second term counts path 0: M(2)+M(1)+M(0) down,
        ' N(0)+N(1) across, M(0) up and N(2) across.
        Ki = M(2) + N(1) + N(2)
        If Ki < M(2) + M(1) + 2 * M(0) + N(0) + N(1) + N(2) Then Ki = M(2) + M(1) + 2 * M(0) + N(0) + N(1) + N(2)
        ReDim mTempSup(3, Ki)
        ReDim mXsup(3, Ki)
        k = 0
        ' This is the last node, column N(0) of the top row. The minimum and its node index are
        ' tracked along path 1 only.
        i = M(0) * (N(0) + N(1) + 1) + (M(1) + 1) * (N(0) + N(1) + N(2) + 1) + M(2) * (N(0) + 1) - 1
        mTempSup(1, 0) = temp(i)
        mXsup(1, 0) = 0.0
        mTempSupIntMin = mTempSup(1, 0)
        mIndTempSupMin = i
        For j = 1 To M(2) - 1
            i = i - (N(0) + 1)
            mTempSup(1, j) = temp(i)
            ' j=1 uses deltaY(M(0)+M(1)+M(2)), the topmost row height, because the walk runs
            ' downward.
            mXsup(1, j) = mXsup(1, j - 1) + deltaY(M(0) + M(1) + M(2) - j + 1)
            If mTempSupIntMin > mTempSup(1, j) Then
                mTempSupIntMin = mTempSup(1, j)
                mIndTempSupMin = i
            End If
            ' Trapezoid rule: the mean of the two end temperatures times the segment length.
            ' Vertical segments accumulate in the Par arrays and horizontal ones in the Sol
            ' arrays.
            tetmn = mTempSup(1, j - 1) + mTempSup(1, j)
            sPar(1) += 0.5 * tetmn * deltaY(M(0) + M(1) + M(2) - j + 1)
            lPar(1) += deltaY(M(0) + M(1) + M(2) - j + 1)
        Next

        ' Subtracting a middle-band row width from column N(0) of the first top-band row lands on
        ' column N(0) of the middle band's top row. The indexing at M(2)-1 needs M(2) of at least
        ' 1.
        i = i - (N(0) + N(1) + N(2) + 1)
        mTempSup(1, M(2)) = temp(i)
        mXsup(1, M(2)) = mXsup(1, M(2) - 1) + deltaY(M(0) + M(1) + 1)
        If mTempSupIntMin > mTempSup(1, M(2)) Then
            mTempSupIntMin = mTempSup(1, M(2))
            mIndTempSupMin = i
        End If
        tetmn = mTempSup(1, M(2) - 1) + mTempSup(1, M(2))
        sPar(1) += 0.5 * tetmn * deltaY(M(0) + M(1) + 1)
        lPar(1) += deltaY(M(0) + M(1) + 1)


        k = M(2)
        For j = 1 To N(1) + N(2)
            i = i + 1
            mTempSup(1, k + j) = temp(i)
            mXsup(1, k + j) = mXsup(1, k + j - 1) + deltaX(N(0) + j)
            If mTempSupIntMin > mTempSup(1, k + j) Then
                mTempSupIntMin = mTempSup(1, k + j)
                mIndTempSupMin = i
            End If
            tetmn = mTempSup(1, k + j - 1) + mTempSup(1, k + j)
            sSol(1) += 0.5 * tetmn * deltaX(N(0) + j)
            lSol(1) += deltaX(N(0) + j)
        Next

        ' This is column 0 of the top band's top row, the start of path 0.
        i = M(0) * (N(0) + N(1) + 1) + (M(1) + 1) * (N(0) + N(1) + N(2) + 1) + (M(2) - 1) * (N(0) + 1)
        mTempSup(0, 0) = temp(i)
        mXsup(0, 0) = 0.0
        For j = 1 To M(2) - 1
            i = i - (N(0) + 1)
            mTempSup(0, j) = temp(i)
            mXsup(0, j) = mXsup(0, j - 1) + deltaY(M(0) + M(1) + M(2) - j + 1)
            tetmn = mTempSup(0, j - 1) + mTempSup(0, j)
            sPar(0) += 0.5 * tetmn * deltaY(M(0) + M(1) + M(2) - j + 1)
            lPar(0) += deltaY(M(0) + M(1) + M(2) - j + 1)
        Next

        i = i - (N(0) + N(1) + N(2) + 1)
        mTempSup(0, M(2)) = temp(i)
        mXsup(0, M(2)) = mXsup(0, M(2) - 1) + deltaY(M(0) + M(1) + 1)
        tetmn = mTempSup(0, M(2) - 1) + mTempSup(0, M(2))
        sPar(0) += 0.5 * tetmn * deltaY(M(0) + M(1) + 1)
        lPar(0) += deltaY(M(0) + M(1) + 1)

        k = M(2)
        For j = 1 To M(1)
            i = i - (N(0) + N(1) + N(2) + 1)
            mTempSup(0, k + j) = temp(i)
            mXsup(0, k + j) = mXsup(0, k + j - 1) + deltaY(M(0) + M(1) - j + 1)
            tetmn = mTempSup(0, k + j - 1) + mTempSup(0, k + j)
            sPar(0) += 0.5 * tetmn * deltaY(M(0) + M(1) - j + 1)
            lPar(0) += deltaY(M(0) + M(1) - j + 1)
        Next

        k = k + M(1)
        For j = 1 To M(0)
            ' Bottom rows are narrower, so the step shrinks. After M(0) steps i reaches node 0.
            i = i - (N(0) + N(1) + 1)
            mTempSup(0, k + j) = temp(i)
            mXsup(0, k + j) = mXsup(0, k + j - 1) + deltaY(M(0) - j + 1)
            tetmn = mTempSup(0, k + j - 1) + mTempSup(0, k + j)
            sPar(0) += 0.5 * tetmn * deltaY(M(0) - j + 1)
            lPar(0) += deltaY(M(0) - j + 1)
        Next

        k = k + M(0)
        For j = 1 To N(0) + N(1)
            i = i + 1
            mTempSup(0, k + j) = temp(i)
            mXsup(0, k + j) = mXsup(0, k + j - 1) + deltaX(j)
            sSol(2) += 0.5 * (mTempSup(0, k + j - 1) + mTempSup(0, k + j)) * deltaX(j)
            lSol(2) += deltaX(j)
        Next

        k = k + N(0) + N(1)

        ' Adding a bottom row width climbs column N(0)+N(1). The M(0)th step lands on index
        ' k1+N(0)+N(1) in the middle band's first row, and this vertical part goes into sPar(2).
        If M(0) > 0 Then
            For j = 1 To M(0)
                i = i + N(0) + N(1) + 1
                mTempSup(0, k + j) = temp(i)
                mXsup(0, k + j) = mXsup(0, k + j - 1) + deltaY(j)
                sPar(2) += 0.5 * (mTempSup(0, k + j - 1) + mTempSup(0, k + j)) * deltaY(j)
                lPar(2) += deltaY(j)
            Next
            k = k + M(0)
        End If

        ' When M(0) is 0, this simply continues along the bottom row to the right edge.
        For j = 1 To N(2)
            i = i + 1
            mTempSup(0, k + j) = temp(i)
            mXsup(0, k + j) = mXsup(0, k + j - 1) + deltaX(N(0) + N(1) + j)
            sSol(0) += 0.5 * (mTempSup(0, k + j - 1) + mTempSup(0, k + j)) * deltaX(N(0) + N(1) + j)
            lSol(0) += deltaX(N(0) + N(1) + j)
        Next

    End Sub


    ''' <summary>
    ''' Each P is h times the trapezoidal integral of cliTemp minus T, computed as cliTemp times
    ''' length minus the s sum. For example, cliTemp(1)=20, lPar(1)=2, sPar(1)=30 and hv(1)=5 give
    ''' PPar(1)=50. Group 2 uses side 0's temperature and coefficients.
    ''' </summary>
    Protected Overrides Sub CalcPsi(cliTemp() As Double, cliBint() As Integer, Upar As Double, Usol As Double, Upar2 As Double, Usol2 As Double, lPar() As Double, sPar() As Double, lSol() As Double, sSol() As Double)
        Dim PPar() As Double = New Double(2) {}
        Dim PSol() As Double = New Double(2) {}
        PPar(1) = (cliTemp(1) * lPar(1) - sPar(1)) * hv(1)
        PSol(1) = (cliTemp(1) * lSol(1) - sSol(1)) * ho(1)
        PPar(0) = (cliTemp(0) * lPar(0) - sPar(0)) * hv(0)
        PSol(0) = (cliTemp(0) * lSol(0) - sSol(0)) * ho(0)
        PPar(2) = (cliTemp(0) * lPar(2) - sPar(2)) * hv(0)
        PSol(2) = (cliTemp(0) * lSol(2) - sSol(2)) * ho(0)

        ' When cliBint(0) is 2, side 1's groups become FlEst, side 0's groups become FlInt, and
        ' the difference is cliTemp(0)-cliTemp(1); otherwise the roles and the difference are
        ' reversed. FlEst always receives the negated P. The step-face term PPar(2) is grouped
        ' with the horizontal faces of side 0.
        If cliBint(0) = 2 Then
            FlEst1 = New ClsFlusso(cliTemp(0) - cliTemp(1), -PPar(1), lPar(1), Upar, 1.0, 0.0, 0.0)
            FlEst2 = New ClsFlusso(cliTemp(0) - cliTemp(1), -PSol(1), lSol(1), Usol, 1.0, 0.0, 0.0)
            FlInt1 = New ClsFlusso(cliTemp(0) - cliTemp(1), PPar(0), lPar(0) - lPar(2), Upar, 1.0, 0.0, 0.0)
            FlInt2 = New ClsFlusso(cliTemp(0) - cliTemp(1), PSol(0) + PSol(2) + PPar(2), lSol(0) + lSol(2), Usol, 1.0, 0.0, 0.0)
        Else
            FlInt1 = New ClsFlusso(cliTemp(1) - cliTemp(0), PPar(1), lPar(1), Upar, 1.0, 0.0, 0.0)
            FlInt2 = New ClsFlusso(cliTemp(1) - cliTemp(0), PSol(1), lSol(1), Usol, 1.0, 0.0, 0.0)
            FlEst1 = New ClsFlusso(cliTemp(1) - cliTemp(0), -PPar(0), lPar(0) - lPar(2), Upar, 1.0, 0.0, 0.0)
            FlEst2 = New ClsFlusso(cliTemp(1) - cliTemp(0), -PSol(0) - PSol(2) - PPar(2), lSol(0) + lSol(2), Usol, 1.0, 0.0, 0.0)
        End If

    End Sub
    Protected Overrides Sub CalcSpess()
        ReDim mSpessX(2)
        ReDim mSpessY(2)
        ReDim mSpessY1(2)
        CalcSpess(0, 0, 2, 0)
        CalcSpess(1, 0, 2, 0)
        ' mSpessY1(1) adds the height of the first top-band row. VtoEF uses it as the upper limit
        ' of its third y range.
        mSpessY1(1) = mSpessY(1) + deltaY(M(0) + M(1) + 1)
    End Sub
    ''' <summary>
    ''' Select Case takes the first matching range, so a y on a band boundary goes to the lower
    ''' band. Any y outside the first three ranges, negative ones included, takes the last branch.
    ''' b0 counts the elements below the band. XtoJ's three results are stored as the cell index,
    ''' cell start and cell size.
    ''' </summary>
    Public Overrides Function VtoEF(x As Double, y As Double, bTipo As Byte) As StrVettToMat
        Dim VtemE As StrVettToMat
        Dim arr() As Double = New Double(2) {}
        ReDim VtemE.te(2, 2)
        Select Case y
            Case 0 To mSpessY(0)
                VtemE.nLargh = N(0) + N(1)
                arr = XtoJ(x, 0.0, N(0) + N(1), 0, deltaX)
                VtemE.j = CInt(arr(0)) : VtemE.x0 = arr(1) : VtemE.dx = arr(2)
                arr = XtoJ(y, 0.0, M(0), 0, deltaY)
                VtemE.i = CInt(arr(0)) : VtemE.y0 = arr(1) : VtemE.dy = arr(2)
            Case mSpessY(0) To mSpessY(1)
                VtemE.nLargh = N(0) + N(1) + N(2)
                VtemE.b0 = (N(0) + N(1)) * M(0)
                VtemE.b1 = (N(0) + N(1) + 1) * M(0)
                arr = XtoJ(x, 0.0, N(0) + N(1) + N(2), 0, deltaX)
                VtemE.j = CInt(arr(0)) : VtemE.x0 = arr(1) : VtemE.dx = arr(2)
                arr = XtoJ(y, mSpessY(0), M(1), M(0), deltaY)
                VtemE.i = CInt(arr(0)) : VtemE.y0 = arr(1) : VtemE.dy = arr(2)
            ' The first top-band row sits on a full middle-width node row, so nLargh and b1 use
            ' the middle width, while x is searched over only N(0) columns.
            Case mSpessY(1) To mSpessY1(1)
                VtemE.nLargh = N(0) + N(1) + N(2)
                VtemE.b0 = (N(0) + N(1)) * M(0) + (N(0) + N(1) + N(2)) * M(1)
                VtemE.b1 = (N(0) + N(1) + 1) * M(0) + (N(0) + N(1) + N(2) + 1) * M(1)
                arr = XtoJ(x, 0.0, N(0), 0, deltaX)
                VtemE.j = CInt(arr(0)) : VtemE.x0 = arr(1) : VtemE.dx = arr(2)
                arr = XtoJ(y, mSpessY(1), 1, M(0) + M(1), deltaY)
                VtemE.i = CInt(arr(0)) : VtemE.y0 = arr(1) : VtemE.dy = arr(2)
            Case Else
                VtemE.nLargh = N(0)
                VtemE.b0 = (N(0) + N(1)) * M(0) + (N(0) + N(1) + N(2)) * M(1)
                ' b1 is k2 minus one top-band row width of N(0)+1 nodes.
                VtemE.b1 = (N(0) + N(1) + 1) * M(0) + (N(0) + N(1) + N(2) + 1) * (M(1) + 1) - (N(0) + 1)
                arr = XtoJ(x, 0.0, N(0), 0, deltaX)
                VtemE.j = CInt(arr(0)) : VtemE.x0 = arr(1) : VtemE.dx = arr(2)
                arr = XtoJ(y, mSpessY(1), M(2), M(0) + M(1), deltaY)
                VtemE.i = CInt(arr(0)) : VtemE.y0 = arr(1) : VtemE.dy = arr(2)
        End Select
        ScriviVett(VtemE, bTipo)
        Return VtemE
    End Function
    ''' <summary>
    ''' deltaX and deltaY take upper bounds equal to the column and row counts, and the other
    ''' methods read them from index 1. With N=(2,1,1) and M=(1,1,2), Nele=3+4+4=11 and
    ''' mNmat=4+10+6=20.
    ''' </summary>
    Public Overrides Sub Ridim()
        Dim Nele As Integer
        ReDim deltaX(N(0) + N(1) + N(2))
        ReDim deltaY(M(0) + M(1) + M(2))
        Nele = M(0) * (N(0) + N(1))
        Nele = Nele + M(1) * (N(0) + N(1) + N(2))
        Nele = Nele + M(2) * N(0)
        ReDim lambda(Nele)
        ReDim mu1(Nele)
        mNmat = M(0) * (N(0) + N(1) + 1)
        mNmat += (M(1) + 1) * (N(0) + N(1) + N(2) + 1)
        mNmat += M(2) * (N(0) + 1)
    End Sub
    ''' <summary>
    ''' btipo 1 sets all four entries to hP and ignores Bint. Otherwise Bint(k)=0 gives he to both
    ''' orientations of side k, and any other value gives hiV to the vertical entry and hiOa or hiOb
    ''' to the horizontal one.
    ''' </summary>
    Protected Overrides Sub ScriviHsup(Bint() As Integer, val() As Double, btipo As Byte)
        If btipo = 1 Then
            For j = 0 To 3
                hv(j) = hP : ho(j) = hP
            Next j
            Exit Sub
        End If
        If Bint(0) = 0 Then
            hv(0) = he : ho(0) = he
        Else
            hv(0) = hiV : ho(0) = hiOa
        End If
        If Bint(1) = 0 Then
            hv(1) = he : ho(1) = he
        Else
            hv(1) = hiV : ho(1) = hiOb
        End If
    End Sub

    ''' <summary>
    ''' Rows are written bottom to top, with c and a holding the node and element counts that
    ''' precede the current row, as in Ridim. When M(0) is 0, one bottom-edge call spans the full
    ''' width. Side 1 coefficients enter only from the transition into the top band upward.
    ''' </summary>
    Protected Overrides Sub ScriviMat(bTipo As Byte)
        Dim a, c As Integer

        If M(0) = 0 Then
            ScriviMatSotto(N(0) + N(1) + N(2), 0, 0, 0, 0, ho(0), hv(0), 0.0, bTipo)
        Else

            ScriviMatSotto(N(0) + N(1), 0, 0, 0, 0, ho(0), hv(0), hv(0), bTipo)

            ScriviMatInt(1, M(0) - 1, N(0) + N(1), N(0) + N(1), N(0) + N(1), 0, 0, 0, 0, hv(0), hv(0), bTipo)

            a = (M(0) - 1) * (N(0) + N(1))
            c = (M(0) - 1) * (N(0) + N(1) + 1)
            ScriviMatIntSotto(N(0) + N(1), N(2), 0, M(0) - 1, c, a, ho(0), hv(0), hv(0), 0.0, bTipo)
        End If

        a = M(0) * (N(0) + N(1))
        c = M(0) * (N(0) + N(1) + 1)
        ScriviMatInt(1, M(1) - 1, N(0) + N(1) + N(2), N(0) + N(1) + N(2), N(0) + N(1) + N(2), 0, M(0), c, a, hv(0), 0.0, bTipo)
        a = a + (M(1) - 1) * (N(0) + N(1) + N(2))
        c = c + (M(1) - 1) * (N(0) + N(1) + N(2) + 1)
        ScriviMatIntSopra(N(0), N(1) + N(2), 0, M(0) + M(1) - 1, c, a, ho(1), hv(0), hv(1), 0.0, bTipo)

        a = a + (N(0) + N(1) + N(2))
        ' c passes a full middle row plus N(1)+N(2) more nodes, while a passes one middle row of
        ' elements. In the example a becomes 7 and c becomes 11.
        c = c + (N(0) + N(1) + N(2) + 1 + N(1) + N(2))
        ScriviMatInt(1, 1, N(0), N(0) + N(1) + N(2), N(0), 0, M(0) + M(1), c, a, hv(0), hv(1), bTipo)

        ScriviMatInt(2, M(2) - 1, N(0), N(0), N(0), 0, M(0) + M(1), c, a, hv(0), hv(1), bTipo)

        ScriviMatSopra(M(2), N(0), 0, M(0) + M(1), c, a, 0.0, hv(0), hv(1), bTipo)


    End Sub
    ''' <summary>
    ''' tn is recreated zeroed. Each node on the faces walked by CalcTempSup then gets h times val
    ''' times half the spacings beside it, and corners get one horizontal and one vertical half.
    ''' Other nodes stay zero.
    ''' </summary>
    Protected Overrides Sub ScriviTn(val() As Double)

        ReDim tn(mNmat)
        Dim i As Integer = 0
        ' For node 0 with ho(0)=hv(0)=10, val(0)=20 and spacings of 0.1, the result is 10+10=20.
        tn(i) = ho(0) * val(0) * deltaX(1) / 2 + hv(0) * val(0) * deltaY(1) / 2
        For j = 1 To N(0) + N(1) - 1
            i = i + 1
            tn(i) = ho(0) * val(0) * (deltaX(j) + deltaX(j + 1)) / 2
        Next
        ' When M(0) is 0, node N(0)+N(1) is an ordinary bottom-row node; otherwise it is the lower
        ' corner of the step face.
        If M(0) = 0 Then
            i = i + 1
            tn(i) = ho(0) * val(0) * (deltaX(N(0) + N(1)) + deltaX(N(0) + N(1) + 1)) / 2
        Else
            i = i + 1
            tn(i) = ho(0) * val(0) * deltaX(N(0) + N(1)) / 2 + hv(0) * val(0) * deltaY(1) / 2
            For j = 1 To M(0) - 1
                i = i + N(0) + N(1) + 1
                tn(i) = hv(0) * val(0) * (deltaY(j) + deltaY(j + 1)) / 2
            Next j
            ' One bottom row width up lands on k1+N(0)+N(1), the step face's top corner.
            i = i + N(0) + N(1) + 1
            tn(i) = hv(0) * val(0) * deltaY(M(0)) / 2 + ho(0) * val(0) * deltaX(N(0) + N(1) + 1) / 2
        End If

        For j = N(0) + N(1) + 1 To N(0) + N(1) + N(2) - 1
            i = i + 1
            tn(i) = ho(0) * val(0) * (deltaX(j) + deltaX(j + 1)) / 2
        Next
        i = i + 1
        tn(i) = ho(0) * val(0) * deltaX(N(0) + N(1) + N(2)) / 2

        ' The left-edge walk restarts at node 0 and climbs by each band's row width. The M(1)+1
        ' loop ends at k2.
        i = 0
        For j = 1 To M(0)
            i = i + N(0) + N(1) + 1
            tn(i) = hv(0) * val(0) * (deltaY(j) + deltaY(j + 1)) / 2
        Next
        For j = 1 To M(1) + 1
            i = i + N(0) + N(1) + N(2) + 1
            tn(i) = hv(0) * val(0) * (deltaY(M(0) + j) + deltaY(M(0) + j + 1)) / 2
        Next
        For j = 2 To M(2) - 1
            i = i + N(0) + 1
            tn(i) = hv(0) * val(0) * (deltaY(M(0) + M(1) + j) + deltaY(M(0) + M(1) + j + 1)) / 2
        Next
        i = i + N(0) + 1
        tn(i) = hv(0) * val(0) * deltaY(M(0) + M(1) + M(2)) / 2

        ' Column N(0) of the middle band's top row is where side 1's two faces meet, so it gets
        ' both halves.
        i = M(0) * (N(0) + N(1) + 1) + M(1) * (N(0) + N(1) + N(2) + 1) + N(0)
        tn(i) = ho(1) * val(1) * deltaX(N(0) + 1) / 2 + hv(1) * val(1) * deltaY(M(0) + M(1) + 1) / 2
        For j = 1 To N(1) + N(2) - 1
            i = i + 1
            tn(i) = ho(1) * val(1) * (deltaX(N(0) + j) + deltaX(N(0) + j + 1)) / 2
        Next

        i = i + 1
        tn(i) = ho(1) * val(1) * deltaX(N(0) + N(1) + N(2)) / 2

        ' Column N(0) of the first top-band row starts the right face of the top band.
        i = M(0) * (N(0) + N(1) + 1) + (M(1) + 1) * (N(0) + N(1) + N(2) + 1) + N(0)
        tn(i) = hv(1) * val(1) * (deltaY(M(0) + M(1) + 1) + deltaY(M(0) + M(1) + 2)) / 2
        For j = 2 To M(2) - 1
            i = i + N(0) + 1
            tn(i) = hv(1) * val(1) * (deltaY(M(0) + M(1) + j) + deltaY(M(0) + M(1) + j + 1)) / 2
        Next
        i = i + N(0) + 1
        tn(i) = hv(1) * val(1) * deltaY(M(0) + M(1) + M(2)) / 2

    End Sub
End Class
