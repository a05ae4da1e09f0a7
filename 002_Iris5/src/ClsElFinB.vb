''' <summary>
''' Describes one mesh of nodes numbered row by row through nine bands of rows and overrides the
''' base-class steps for that layout. Band k has M(k) rows (band 5 has one more), and each band's
''' row width and start column are built from sums of N entries. Ridim sizes deltaX, deltaY and the
''' running node totals mB0 and mB1. IndToCoord turns an index into x and y by summing those steps,
''' and VtoEF searches the other way using the y limits that CalcSpess fills in. ScriviHsup sets the
''' hv and ho coefficients read by ScriviMat, ScriviTn and CalcPsi. CalcTempSup walks three boundary
''' paths over temp and accumulates lengths and trapezoid sums, which CalcPsi turns into ClsFlusso
''' objects and mBtr.
''' </summary>
Public Class ClsElFinB
    Inherits ClsElFin2D

    ''' <summary>
    ''' Indices run row by row through the bands, and each row of a band holds a fixed count of
    ''' indices (Largh). The Select Case finds the band; integer division by Largh gives the row
    ''' inside it and the remainder gives the position in the row. Both are then shifted into a
    ''' global row i and column j, and x and y are the sums of the first j deltaX steps and the
    ''' first i deltaY steps.
    ''' </summary>
    Public Overrides Function IndToCoord(ByVal indice As Integer) As Double()
        ' i0 to i7 are running totals, so iK is the first index of band K+1. Each term is row
        ' length times row count: for example, N(6)+N(7) = 4 and M(0) = 3 give i0 = 5 * 3 = 15.
        Dim i0 As Integer = (N(6) + N(7) + 1) * M(0)
        Dim i1 As Integer = i0 + (N(6) + N(7) + N(8) + N(9) + 1) * M(1)
        Dim i2 As Integer = i1 + (N(2) + N(6) + N(7) + 1) * M(2)
        Dim i3 As Integer = i2 + (N(2) + N(6) + N(7) + N(8) + N(9) + 1) * M(3)
        Dim i4 As Integer = i3 + (N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1) * M(4)
        ' Band 5 is counted with M(5) + 1 rows, so every later band adds an extra 1 to its row
        ' offset. Ridim builds mB1 with the same extra row, so mB1(K) equals iK.
        Dim i5 As Integer = i4 + (N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1) * (M(5) + 1)
        Dim i6 As Integer = i5 + (N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10) + 1) * M(6)
        Dim i7 As Integer = i6 + (N(5) + N(6) + N(8) + 1) * M(7)
        Dim i8 As Integer = i7 + (N(6) + N(8) + 1) * M(8)

        Dim i, j, Largh As Integer
        Select Case indice
            ' Each range ends one index before the next band starts, so index iK is resolved with
            ' the formulas of the band that begins there. Example: with N(6)+N(7) = 4 (five nodes
            ' per row) and N(0)+N(1)+N(2) = 3, index 7 is row 1, column 2 + 3 = 5.
            Case 0 To i0 - 1
                Largh = (N(6) + N(7) + 1)
                i = indice \ Largh
                ' The remainder is the position inside the row, and each band adds its own start
                ' column; rows of band 0 begin at column N(0) + N(1) + N(2).
                j = indice - i * Largh + N(0) + N(1) + N(2)
            Case i0 To i1 - 1
                Largh = (N(6) + N(7) + N(8) + N(9) + 1)
                i = (indice - i0) \ Largh
                j = indice - i0 - i * Largh + N(0) + N(1) + N(2)
                ' The row inside the band becomes a global row by adding the rows of all earlier
                ' bands.
                i = i + M(0)
            Case i1 To i2 - 1
                Largh = (N(2) + N(6) + N(7) + 1)
                i = (indice - i1) \ Largh
                j = indice - i1 - i * Largh + N(0) + N(1)
                i = i + M(0) + M(1)
            Case i2 To i3 - 1
                Largh = (N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + 1)
                i = (indice - i2) \ Largh
                j = indice - i2 - i * Largh + N(0)
                i = i + M(0) + M(1) + M(2)
            Case i3 To i4 - 1
                Largh = (N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1)
                i = (indice - i3) \ Largh
                j = indice - i3 - i * Largh + N(0)
                i = i + M(0) + M(1) + M(2) + M(3)
            Case i4 To i5 - 1
                Largh = (N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1)
                i = (indice - i4) \ Largh
                j = indice - i4 - i * Largh
                i = i + M(0) + M(1) + M(2) + M(3) + M(4)
            Case i5 To i6 - 1
                Largh = (N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10) + 1)
                i = (indice - i5) \ Largh
                j = indice - i5 - i * Largh + N(3)
                ' The + 1 is band 5's extra row. Example: if M(0) to M(5) sum to 10, band 5 ends
                ' at global row 10, so an index in the first row of band 6 gets i = 0 + 10 + 1 =
                ' 11.
                i = i + M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + 1
            Case i6 To i7 - 1
                Largh = (N(5) + N(6) + N(8) + 1)
                i = (indice - i6) \ Largh
                j = indice - i6 - i * Largh + N(3) + N(4)
                i = i + M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + 1
            ' Every index from i7 upward is resolved with band 8's row length and its start column
            ' N(0) + N(1) + N(2).
            Case Else
                Largh = (N(6) + N(8) + 1)
                i = (indice - i7) \ Largh
                j = indice - i7 - i * Largh + N(0) + N(1) + N(2)
                i = i + M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + M(7) + 1
        End Select

        Dim x As Double = 0
        ' deltaX and deltaY are read from slot 1 onward; when j or i is 0 the loop does not run
        ' and the coordinate stays 0. Example: j = 2, deltaX(1) = 0.5 and deltaX(2) = 0.25 give x
        ' = 0.75.
        For k As Integer = 1 To j
            x = x + deltaX(k)
        Next
        Dim y As Double = 0
        For k As Integer = 1 To i
            y = y + deltaY(k)
        Next

        Return New Double() {x, y}
    End Function


    ''' <summary>
    ''' Walks three boundary paths through the node numbering. For each path it stores the temp
    ''' value of every visited node in row k of mTempSup and the cumulative path length in mXsup.
    ''' Each step adds a trapezoid, 0.5 * (previous + current) * step, to sPar when the step is
    ''' along y (a deltaY) or to sSol when it is along x (a deltaX), and adds the step itself to
    ''' lPar or lSol. The arrays are only added to, so values passed in are kept. It also tracks the
    ''' lowest temp value, and its index, over the walks whose cliBint entry is 2.
    ''' </summary>
    Protected Overrides Sub CalcTempSup(ByVal cliBint() As Integer, ByRef lPar() As Double, ByRef sPar() As Double, ByRef lSol() As Double, ByRef sSol() As Double)
        ' Ntot is the longest walk in steps. The first expression counts the steps of row 1's
        ' walk, the second those of row 2's, and the third those of row 0's. Each walk writes
        ' positions 0 to its step count, so every row of mTempSup and mXsup fits.
        Dim Ntot As Integer = Math.Max(M(0) + M(1) + M(2) + M(3) + N(8) + N(9) + N(10), M(7) + M(8) + N(7) + N(9) + N(10))
        Ntot = Math.Max(Ntot, M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + M(7) + M(8) + (N(0) + N(1) + N(2) + N(3) + N(4) + N(5)))
        ReDim mTempSup(3, Ntot), mXsup(3, Ntot)

        Dim i00, i0 As Integer
        Dim cN0, ind0 As Integer

        'FLANGIA
        i00 = 0
        i0 = 0
        ' N(6) + N(7) is the last index of row 0, since that row holds N(6) + N(7) + 1 nodes. Row
        ' 1's walk starts there at path length 0.
        ind0 = N(6) + N(7)
        mTempSup(1, 0) = temp(ind0)
        mXsup(1, 0) = 0
        ' The walks run in the order 1, 2, 0. The first walk whose cliBint entry is 2 seeds the
        ' minimum with its start value, and a later walk seeds it only if the earlier walks had
        ' cliBint below 2.
        If cliBint(1) = 2 Then
            mTempSupIntMin = mTempSup(1, 0)
            mIndTempSupMin = ind0
        End If
        For i As Integer = 1 To M(0)
            ' Adding one full row length reaches the same column one row down, as long as the next
            ' row begins at the same start column.
            ind0 = ind0 + N(6) + N(7) + 1
            ' At the last step, the row below belongs to a band whose rows begin further left, so
            ' the same column lies further along that row. The step is the row length plus the
            ' current start column minus the next one; a band-2 row starts N(2) columns before a
            ' band-0 row, hence the extra N(2).
            If i = M(0) And M(1) = 0 Then
                If M(2) + M(3) > 0 Then
                    ind0 = ind0 + N(2)
                Else
                    ind0 = ind0 + N(1)
                End If
            End If
            mTempSup(1, i) = temp(ind0)
            ' mXsup(k, n) is the distance from the walk's start to its n-th node; a step down into
            ' row i adds deltaY(i).
            mXsup(1, i) = mXsup(1, i - 1) + deltaY(i)
            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, i) Then
                    mTempSupIntMin = mTempSup(1, i)
                    mIndTempSupMin = ind0
                End If
            End If
            ' Trapezoid rule on the segment just walked. With temp values 20 and 24 over a step of
            ' 0.5, sPar(1) grows by 0.5 * 44 * 0.5 = 11 and lPar(1) by 0.5, so sPar / lPar is the
            ' length-weighted mean over these segments.
            sPar(1) += (0.5 * (mTempSup(1, i - 1) + mTempSup(1, i)) * deltaY(i))
            lPar(1) += deltaY(i)
        Next
        i00 = i00 + M(0)
        i0 = i0 + M(0)
        ' cN0 is the column of row 0's last node, so deltaX(cN0 + i) is the width of the i-th step
        ' to the right of it.
        cN0 = N(0) + N(1) + N(2) + N(6) + N(7)
        'In verticale verso il basso
        If M(2) = 0 Then
            ' This sideways run across N(8) + N(9) columns happens here only when band 2 is empty;
            ' when band 2 has rows, the same run is walked after them. The two conditions exclude
            ' each other, so the run is taken once.
            For i As Integer = 1 To N(8) + N(9)
                ind0 = ind0 + 1
                mTempSup(1, i00 + i) = temp(ind0)
                mXsup(1, i00 + i) = mXsup(1, i00 + i - 1) + deltaX(cN0 + i)
                If cliBint(1) = 2 Then
                    If mTempSupIntMin > mTempSup(1, i00 + i) Then
                        mTempSupIntMin = mTempSup(1, i00 + i)
                        mIndTempSupMin = ind0
                    End If
                End If
                ' Steps along x feed the sSol and lSol pair instead of sPar and lPar.
                sSol(1) += (0.5 * (mTempSup(1, i00 + i - 1) + mTempSup(1, i00 + i)) * deltaX(cN0 + i))
                lSol(1) += deltaX(cN0 + i)
            Next
            i00 = i00 + N(8) + N(9)
        End If
        For i As Integer = 1 To M(1)
            ' Steps down one full band-1 row. On the last step it also adds N(2) when band 3
            ' follows, or N(1) otherwise, to reach the same column in the row below.
            ind0 = ind0 + (N(6) + N(7) + N(8) + N(9) + 1)
            If i = M(1) Then
                If M(3) > 0 Then
                    ind0 = ind0 + N(2)
                Else
                    ind0 = ind0 + N(1)
                End If
            End If
            mTempSup(1, i00 + i) = temp(ind0)
            mXsup(1, i00 + i) = mXsup(1, i00 + i - 1) + deltaY(i0 + i)
            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, i00 + i) Then
                    mTempSupIntMin = mTempSup(1, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sPar(1) += (0.5 * (mTempSup(1, i00 + i - 1) + mTempSup(1, i00 + i)) * deltaY(i0 + i))
            ' deltaY(M(0) + i) is the same entry as deltaY(i0 + i), because i0 equals M(0) at this
            ' point.
            lPar(1) += deltaY(M(0) + i)
        Next
        i00 = i00 + M(1)
        i0 = i0 + M(1)
        For i As Integer = 1 To M(2)
            ' Rows of band 2 hold N(2) + N(6) + N(7) + 1 nodes. The last step adds N(1) only when
            ' band 3 is empty.
            ind0 = ind0 + (N(2) + N(6) + N(7) + 1)
            If i = M(2) And M(3) = 0 Then
                ind0 = ind0 + N(1)
            End If
            mTempSup(1, i00 + i) = temp(ind0)
            mXsup(1, i00 + i) = mXsup(1, i00 + i - 1) + deltaY(i0 + i)
            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, i00 + i) Then
                    mTempSupIntMin = mTempSup(1, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sPar(1) += (0.5 * (mTempSup(1, i00 + i - 1) + mTempSup(1, i00 + i)) * deltaY(i0 + i))
            lPar(1) += deltaY(i0 + i)
        Next
        i00 = i00 + M(2)
        i0 = i0 + M(2)
        ' When band 2 has rows, the sideways run across N(8) + N(9) columns comes after them and
        ' reuses the deltaX entries from cN0 + 1 onward.
        If M(2) > 0 Then
            'In verticale verso il basso
            For i As Integer = 1 To N(8) + N(9)
                ind0 = ind0 + 1
                mTempSup(1, i00 + i) = temp(ind0)
                mXsup(1, i00 + i) = mXsup(1, i00 + i - 1) + deltaX(cN0 + i)
                If cliBint(1) = 2 Then
                    If mTempSupIntMin > mTempSup(1, i00 + i) Then
                        mTempSupIntMin = mTempSup(1, i00 + i)
                        mIndTempSupMin = ind0
                    End If
                End If
                sSol(1) += (0.5 * (mTempSup(1, i00 + i - 1) + mTempSup(1, i00 + i)) * deltaX(cN0 + i))
                lSol(1) += deltaX(cN0 + i)
            Next
            i00 = i00 + N(8) + N(9)
        End If
        For i As Integer = 1 To M(3)
            ' Band-3 row steps; the last one adds N(1) for the longer row that follows.
            ind0 = ind0 + (N(2) + N(6) + N(7) + N(8) + N(9) + 1)
            If i = M(3) Then
                ind0 = ind0 + N(1)
            End If
            mTempSup(1, i00 + i) = temp(ind0)
            mXsup(1, i00 + i) = mXsup(1, i00 + i - 1) + deltaY(i0 + i)
            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, i00 + i) Then
                    mTempSupIntMin = mTempSup(1, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sPar(1) += (0.5 * (mTempSup(1, i00 + i - 1) + mTempSup(1, i00 + i)) * deltaY(i0 + i))
            lPar(1) += deltaY(i0 + i)
        Next
        i00 = i00 + M(3)
        i0 = i0 + M(3)
        ' cN0 now lies past the N(8) + N(9) columns already walked, so the final run across N(10)
        ' columns continues with the next deltaX entries.
        cN0 = N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9)
        'In orizzontale verso sinistra
        For i As Integer = 1 To N(10)
            ind0 = ind0 + 1
            mTempSup(1, i00 + i) = temp(ind0)
            mXsup(1, i00 + i) = mXsup(1, i00 + i - 1) + deltaX(cN0 + i)
            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, i00 + i) Then
                    mTempSupIntMin = mTempSup(1, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sSol(1) += (0.5 * (mTempSup(1, i00 + i - 1) + mTempSup(1, i00 + i)) * deltaX(cN0 + i))
            lSol(1) += deltaX(cN0 + i)
        Next

        'ANIMA (PARETE E FLANGIA INF)
        i00 = 0
        ' Skips over bands 4, 5 and 6 in whole rows: M(4) band-4 rows plus N(0) for the shift into
        ' the band-5 row, then M(5) band-5 rows and M(6) band-6 rows. This lands on the node where
        ' row 2's walk begins.
        If M(4) > 0 Then
            ind0 = ind0 + M(4) * (N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1) + N(0)
        End If
        ind0 = ind0 + M(5) * (N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1)
        ind0 = ind0 + M(6) * (N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10) + 1)
        ' i0 moves past the rows of bands 4 to 6, so deltaY(i0 + i) below reads the steps of the
        ' band-7 and band-8 rows, one slot past the extra band-5 row.
        i0 = i0 + M(4) + M(5) + M(6)
        mTempSup(2, 0) = temp(ind0)
        mXsup(2, 0) = 0
        ' Row 2 seeds the minimum only if row 1's walk did not take part; otherwise its start
        ' value is compared like any other point.
        If cliBint(2) = 2 And cliBint(1) < 2 Then
            mTempSupIntMin = mTempSup(2, 0)
            mIndTempSupMin = ind0
        End If
        If cliBint(2) = 2 Then
            If mTempSupIntMin > mTempSup(2, 0) Then
                mTempSupIntMin = mTempSup(2, 0)
                mIndTempSupMin = ind0
            End If
        End If
        'In orizzontale verso sinistra
        cN0 = N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10)
        ' Runs left across N(7) + N(9) + N(10) columns. The index falls by one per step and deltaX
        ' is read backwards, so the first step uses deltaX(cN0), the width of the last column.
        For i As Integer = 1 To N(7) + N(9) + N(10)
            ind0 = ind0 - 1
            mTempSup(2, i00 + i) = temp(ind0)
            mXsup(2, i00 + i) = mXsup(2, i00 + i - 1) + deltaX(cN0 + 1 - i)
            If cliBint(2) = 2 Then
                If mTempSupIntMin > mTempSup(2, i00 + i) Then
                    mTempSupIntMin = mTempSup(2, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sSol(2) += (0.5 * (mTempSup(2, i00 + i - 1) + mTempSup(2, i00 + i)) * deltaX(cN0 + 1 - i))
            lSol(2) += deltaX(cN0 + 1 - i)
        Next
        i00 = i00 + N(7) + N(9) + N(10)
        ' Moves ind0 back to the node where the leftward run began, so the row steps below are
        ' measured from that node and not from the run's far end.
        ind0 = ind0 + (N(7) + N(9) + N(10))
        For i As Integer = 1 To M(7)
            ' Steps down one band-7 row, which holds N(5) + N(6) + N(8) + 1 nodes.
            ind0 = ind0 + N(5) + N(6) + N(8) + 1
            mTempSup(2, i00 + i) = temp(ind0)
            mXsup(2, i00 + i) = mXsup(2, i00 + i - 1) + deltaY(i0 + i)
            If cliBint(2) = 2 Then
                If mTempSupIntMin > mTempSup(2, i00 + i) Then
                    mTempSupIntMin = mTempSup(2, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sPar(2) += (0.5 * (mTempSup(2, i00 + i - 1) + mTempSup(2, i00 + i)) * deltaY(i0 + i))
            lPar(2) += deltaY(i0 + i)
        Next
        i00 = i00 + M(7)
        i0 = i0 + M(7)
        ' Band-8 rows hold N(6) + N(8) + 1 nodes; their vertical sums continue into slot 2.
        For i As Integer = 1 To M(8)
            ind0 = ind0 + N(6) + N(8) + 1
            mTempSup(2, i00 + i) = temp(ind0)
            mXsup(2, i00 + i) = mXsup(2, i00 + i - 1) + deltaY(i0 + i)
            If cliBint(2) = 2 Then
                If mTempSupIntMin > mTempSup(2, i00 + i) Then
                    mTempSupIntMin = mTempSup(2, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sPar(2) += (0.5 * (mTempSup(2, i00 + i - 1) + mTempSup(2, i00 + i)) * deltaY(i0 + i))
            lPar(2) += deltaY(i0 + i)
        Next

        'COPERTURA
        i00 = 0
        ' Row 0's walk restarts at index 0, the first node of row 0, with fresh counters; ind0
        ' from the earlier walks is discarded.
        ind0 = 0
        i0 = 0
        mTempSup(0, 0) = temp(ind0)
        mXsup(0, 0) = 0
        ' Seeds the minimum only when neither row 1 nor row 2 had cliBint equal to 2 (both below
        ' 2).
        If cliBint(0) = 2 And cliBint(1) < 2 And cliBint(2) < 2 Then
            mTempSupIntMin = mTempSup(0, 0)
            mIndTempSupMin = ind0
        End If
        If cliBint(0) = 2 Then
            If mTempSupIntMin > mTempSup(0, 0) Then
                mTempSupIntMin = mTempSup(0, 0)
                mIndTempSupMin = ind0
            End If
        End If

        For i As Integer = 1 To M(0)
            ' Going straight down a column uses the same increments whatever column is followed,
            ' so these steps match row 1's first leg, including the N(2) or N(1) shift at the band
            ' boundary.
            ind0 = ind0 + N(6) + N(7) + 1
            If i = M(0) And M(1) = 0 Then
                If M(2) + M(3) > 0 Then
                    ind0 = ind0 + N(2)
                Else
                    ind0 = ind0 + N(1)
                End If
            End If
            mTempSup(0, i) = temp(ind0)
            mXsup(0, i) = mXsup(0, i - 1) + deltaY(i)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i) Then
                    mTempSupIntMin = mTempSup(0, i)
                    mIndTempSupMin = ind0
                End If
            End If
            ' Vertical steps of this walk go to slot 3 and horizontal ones to slot 3 of sSol and
            ' lSol, until band 5 uses slot 0; from there on, slot 4 is used.
            sPar(3) += (0.5 * (mTempSup(0, i - 1) + mTempSup(0, i)) * deltaY(i))
            lPar(3) += deltaY(i)
        Next
        i00 = i00 + M(0)
        i0 = i0 + M(0)
        For i As Integer = 1 To M(1)
            ind0 = ind0 + (N(6) + N(7) + N(8) + N(9) + 1)
            If i = M(1) Then
                If M(3) > 0 Then
                    ind0 = ind0 + N(2)
                Else
                    ind0 = ind0 + N(1)
                End If
            End If
            mTempSup(0, i00 + i) = temp(ind0)
            mXsup(0, i00 + i) = mXsup(0, i00 + i - 1) + deltaY(i0 + i)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i00 + i) Then
                    mTempSupIntMin = mTempSup(0, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sPar(3) += (0.5 * (mTempSup(0, i00 + i - 1) + mTempSup(0, i00 + i)) * deltaY(i0 + i))
            lPar(3) += deltaY(i0 + i)
        Next
        i00 = i00 + M(1)
        i0 = i0 + M(1)
        cN0 = N(0) + N(1) + N(2)
        'In verticale verso il basso
        For i As Integer = 1 To N(2)
            ind0 = ind0 - 1
            mTempSup(0, i00 + i) = temp(ind0)
            mXsup(0, i00 + i) = mXsup(0, i00 + i - 1) + deltaX(cN0 + 1 - i)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i00 + i) Then
                    mTempSupIntMin = mTempSup(0, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sSol(3) += (0.5 * (mTempSup(0, i00 + i - 1) + mTempSup(0, i00 + i)) * deltaX(cN0 + 1 - i))
            lSol(3) += deltaX(cN0 + 1 - i)
        Next
        'In verticale verso il basso
        i00 = i00 + N(2)
        ' The leftward run ended at the first node of a band-2 row, and full row steps keep the
        ' walk on the first node of each following row.
        For i As Integer = 1 To M(2)
            ind0 = ind0 + N(2) + N(6) + N(7) + 1
            If i = M(2) And M(3) = 0 Then
                ind0 = ind0 + N(1)
            End If
            mTempSup(0, i00 + i) = temp(ind0)
            mXsup(0, i00 + i) = mXsup(0, i00 + i - 1) + deltaY(i0 + i)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i00 + i) Then
                    mTempSupIntMin = mTempSup(0, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sPar(3) += (0.5 * (mTempSup(0, i00 + i - 1) + mTempSup(0, i00 + i)) * deltaY(i0 + i))
            lPar(3) += deltaY(i0 + i)
        Next
        i00 = i00 + M(2)
        i0 = i0 + M(2)
        For i As Integer = 1 To M(3)
            ind0 = ind0 + (N(2) + N(6) + N(7) + N(8) + N(9) + 1)
            If i = M(3) Then
                ind0 = ind0 + N(1)
            End If
            mTempSup(0, i00 + i) = temp(ind0)
            mXsup(0, i00 + i) = mXsup(0, i00 + i - 1) + deltaY(i0 + i)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i00 + i) Then
                    mTempSupIntMin = mTempSup(0, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sPar(3) += (0.5 * (mTempSup(0, i00 + i - 1) + mTempSup(0, i00 + i)) * deltaY(i0 + i))
            lPar(3) += deltaY(i0 + i)
        Next
        i00 = i00 + M(3)
        i0 = i0 + M(3)
        'In orizzontale verso sinistra
        cN0 = N(0) + N(1)
        ' Left across N(1) columns, reading deltaX downward from column N(0) + N(1).
        For i As Integer = 1 To N(1)
            ind0 = ind0 - 1
            mTempSup(0, i00 + i) = temp(ind0)
            mXsup(0, i00 + i) = mXsup(0, i00 + i - 1) + deltaX(cN0 + 1 - i)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i00 + i) Then
                    mTempSupIntMin = mTempSup(0, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sSol(3) += (0.5 * (mTempSup(0, i00 + i - 1) + mTempSup(0, i00 + i)) * deltaX(cN0 + 1 - i))
            lSol(3) += deltaX(cN0 + 1 - i)
        Next
        i00 = i00 + N(1)
        For i As Integer = 1 To M(4)
            ' Full band-4 row steps. On the last one, N(0) more reaches the same column in the
            ' band-5 row, which starts at column 0.
            ind0 = ind0 + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1
            If i = M(4) Then
                ind0 = ind0 + N(0)
            End If
            mTempSup(0, i00 + i) = temp(ind0)
            mXsup(0, i00 + i) = mXsup(0, i00 + i - 1) + deltaY(i0 + i)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i00 + i) Then
                    mTempSupIntMin = mTempSup(0, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sPar(3) += (0.5 * (mTempSup(0, i00 + i - 1) + mTempSup(0, i00 + i)) * deltaY(i0 + i))
            lPar(3) += deltaY(i0 + i)
        Next
        i00 = i00 + M(4)
        i0 = i0 + M(4)
        'In orizzontale verso sinistra
        cN0 = N(0)
        ' Left across the N(0) columns to column 0, where every band-5 row begins.
        For i As Integer = 1 To N(0)
            ind0 = ind0 - 1
            mTempSup(0, i00 + i) = temp(ind0)
            mXsup(0, i00 + i) = mXsup(0, i00 + i - 1) + deltaX(cN0 + 1 - i)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i00 + i) Then
                    mTempSupIntMin = mTempSup(0, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sSol(3) += (0.5 * (mTempSup(0, i00 + i - 1) + mTempSup(0, i00 + i)) * deltaX(cN0 + 1 - i))
            lSol(3) += deltaX(cN0 + 1 - i)
        Next
        i00 = i00 + N(0)
        ' Band 5's vertical sums go to slot 0 instead of slot 3; CalcPsi handles slot 0 separately
        ' and halves it in some cases.
        For i As Integer = 1 To M(5)
            ind0 = ind0 + N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1
            mTempSup(0, i00 + i) = temp(ind0)
            mXsup(0, i00 + i) = mXsup(0, i00 + i - 1) + deltaY(i0 + i)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i00 + i) Then
                    mTempSupIntMin = mTempSup(0, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sPar(0) += (0.5 * (mTempSup(0, i00 + i - 1) + mTempSup(0, i00 + i)) * deltaY(i0 + i))
            lPar(0) += deltaY(i0 + i)
        Next
        i00 = i00 + M(5)
        i0 = i0 + M(5)
        'In orizzontale verso destra
        cN0 = 0
        ' Turns right from column 0 across N(3) columns, so deltaX is read forward from slot 1;
        ' these sums go to slot 4.
        For i As Integer = 1 To N(3)
            ind0 = ind0 + 1
            mTempSup(0, i00 + i) = temp(ind0)
            mXsup(0, i00 + i) = mXsup(0, i00 + i - 1) + deltaX(i)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i00 + i) Then
                    mTempSupIntMin = mTempSup(0, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sSol(4) += (0.5 * (mTempSup(0, i00 + i - 1) + mTempSup(0, i00 + i)) * deltaX(i))
            lSol(4) += deltaX(i)
        Next
        i00 = i00 + N(3)
        For i As Integer = 1 To M(6)
            ' Band-6 rows start at column N(3), so each step adds a full band-6 row length.
            ind0 = ind0 + N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10) + 1
            mTempSup(0, i00 + i) = temp(ind0)
            mXsup(0, i00 + i) = mXsup(0, i00 + i - 1) + deltaY(i0 + i)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i00 + i) Then
                    mTempSupIntMin = mTempSup(0, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sPar(4) += (0.5 * (mTempSup(0, i00 + i - 1) + mTempSup(0, i00 + i)) * deltaY(i0 + i))
            lPar(4) += deltaY(i0 + i)
        Next
        i00 = i00 + M(6)
        i0 = i0 + M(6)
        'In orizzontale verso destra
        cN0 = N(3)
        ' Right across N(4) columns, with deltaX read from N(3) + 1 onward.
        For i As Integer = 1 To N(4)
            ind0 = ind0 + 1
            mTempSup(0, i00 + i) = temp(ind0)
            mXsup(0, i00 + i) = mXsup(0, i00 + i - 1) + deltaX(cN0 + i)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i00 + i) Then
                    mTempSupIntMin = mTempSup(0, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sSol(4) += (0.5 * (mTempSup(0, i00 + i - 1) + mTempSup(0, i00 + i)) * deltaX(cN0 + i))
            lSol(4) += deltaX(cN0 + i)
        Next
        i00 = i00 + N(4)
        For i As Integer = 1 To M(7)
            ind0 = ind0 + N(5) + N(6) + N(8) + 1
            ' The first band-7 step comes from the last band-6 row, whose row runs N(7) + N(9) +
            ' N(10) columns further right than a band-7 row. Those extra indices are skipped once:
            ' N(4)+...+N(10)+1 + N(3) - (N(3)+N(4)) = N(5)+N(6)+N(8)+1 + N(7)+N(9)+N(10).
            If i = 1 Then
                ind0 = ind0 + N(7) + N(9) + N(10)
            End If
            mTempSup(0, i00 + i) = temp(ind0)
            mXsup(0, i00 + i) = mXsup(0, i00 + i - 1) + deltaY(i0 + i)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i00 + i) Then
                    mTempSupIntMin = mTempSup(0, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sPar(4) += (0.5 * (mTempSup(0, i00 + i - 1) + mTempSup(0, i00 + i)) * deltaY(i0 + i))
            lPar(4) += deltaY(i0 + i)
        Next
        i00 = i00 + M(7)
        i0 = i0 + M(7)
        'XP
        cN0 = N(3) + N(4)
        ' Right across N(5) columns, with deltaX read from N(3) + N(4) + 1 onward.
        For i As Integer = 1 To N(5)
            ind0 = ind0 + 1
            mTempSup(0, i00 + i) = temp(ind0)
            mXsup(0, i00 + i) = mXsup(0, i00 + i - 1) + deltaX(cN0 + i)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i00 + i) Then
                    mTempSupIntMin = mTempSup(0, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sSol(4) += (0.5 * (mTempSup(0, i00 + i - 1) + mTempSup(0, i00 + i)) * deltaX(cN0 + i))
            lSol(4) += deltaX(cN0 + i)
        Next
        i00 = i00 + N(5)
        For i As Integer = 1 To M(8)
            ind0 = ind0 + N(6) + N(8) + 1
            ' When band 7 is empty, the step from band 6 straight into band 8 needs the same extra
            ' N(7) + N(9) + N(10) that the first band-7 step takes.
            If i = 1 And M(7) = 0 Then
                ind0 = ind0 + N(7) + N(9) + N(10)
            End If
            mTempSup(0, i00 + i) = temp(ind0)
            mXsup(0, i00 + i) = mXsup(0, i00 + i - 1) + deltaY(i0 + i)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i00 + i) Then
                    mTempSupIntMin = mTempSup(0, i00 + i)
                    mIndTempSupMin = ind0
                End If
            End If
            sPar(4) += (0.5 * (mTempSup(0, i00 + i - 1) + mTempSup(0, i00 + i)) * deltaY(i0 + i))
            lPar(4) += deltaY(i0 + i)
        Next

    End Sub


    ''' <summary>
    ''' Combines the lengths and trapezoid sums from CalcTempSup with the ScriviHsup coefficients
    ''' into the terms DPsi and DHi. It then builds FlInt1, FlInt2, FlEst1 and FlEst2 according to
    ''' which cliBint entries equal 2, and sets mBtr. The six branches cover exactly one or exactly
    ''' two entries equal to 2 with the others below 2. For any other combination no ClsFlusso is
    ''' built here.
    ''' </summary>
    Protected Overrides Sub CalcPsi(ByVal cliTemp() As Double, ByVal cliBint() As Integer, ByVal Upar As Double, ByVal Usol As Double, ByVal Upar2 As Double, ByVal Usol2 As Double, ByVal lPar() As Double, ByVal sPar() As Double, ByVal lSol() As Double, ByVal sSol() As Double)
        ' Each term is a coefficient times (cliTemp * length - trapezoid sum), which is the
        ' integral of cliTemp minus the walked temp values. Example: cliTemp 30, length 2, sum 50
        ' and hv 10 give (60 - 50) * 10 = 100. DPsi uses the sPar/lPar slots with hv, and DHi uses
        ' the sSol/lSol slots with ho.
        Dim DPsi(4) As Double, DHi(4) As Double
        Dim Tmax, Tint As Double
        'Dettaglio di DPsi

        DPsi(1) = (cliTemp(1) * lPar(1) - sPar(1)) * hv(1)
        DHi(1) = (cliTemp(1) * lSol(1) - sSol(1)) * ho(1)

        DPsi(2) = (cliTemp(2) * lPar(2) - sPar(2)) * hv(2)
        DHi(2) = (cliTemp(2) * lSol(2) - sSol(2)) * ho(2)

        ' Slots 0, 3 and 4 all come from row 0's walk, so they share cliTemp(0), hv(0) and ho(0).
        DPsi(0) = (cliTemp(0) * lPar(0) - sPar(0)) * hv(0)
        DPsi(3) = (cliTemp(0) * lPar(3) - sPar(3)) * hv(0)
        DPsi(4) = (cliTemp(0) * lPar(4) - sPar(4)) * hv(0)
        DHi(3) = (cliTemp(0) * lSol(3) - sSol(3)) * ho(0)
        DHi(4) = (cliTemp(0) * lSol(4) - sSol(4)) * ho(0)

        Dim po As Double
        ' po sums deltaX over the N(6) + N(7) + N(8) columns after column N(0) + N(1) + N(2).
        ' Several branches add it to a length.
        For i As Integer = 1 To N(6) + N(7) + N(8)
            po = po + deltaX(N(0) + N(1) + N(2) + i)
        Next

        ' Both ratios start at 1 and only the one-flag branches overwrite them, so after a
        ' two-flag branch mBtr is 1.
        Dim btr2 As Double = 1, btr1 As Double = 1
        ' With exactly one entry equal to 2, Tint is that entry's cliTemp and Tmax is the lower of
        ' the other two.
        If (cliBint(0) < 2 And cliBint(1) < 2 And cliBint(2) = 2) Then
            Tmax = Math.Min(cliTemp(0), cliTemp(1))
            Tint = cliTemp(2)
            ' Each ratio is the flagged value's difference to one side over its difference to
            ' Tmax. Example: cliTemp(2) = 20, cliTemp(0) = 0 and cliTemp(1) = 5 give Tmax = 0,
            ' btr2 = 20 / 20 = 1 and btr1 = 15 / 20 = 0.75. The side at Tmax gets 1.
            btr2 = (cliTemp(2) - cliTemp(0)) / (cliTemp(2) - Tmax)
            btr1 = (cliTemp(2) - cliTemp(1)) / (cliTemp(2) - Tmax)
            ' Slot 2's terms form the inner pair, while the remaining slots enter the outer pair
            ' with their sign reversed and their lengths summed alongside.
            FlInt2 = New ClsFlusso(Tint - Tmax, DPsi(2), lPar(2), Upar2, btr2, 0, 0)
            FlInt1 = New ClsFlusso(Tint - Tmax, DHi(2), lSol(2), Usol, btr1, 0, 0)
            FlEst2 = New ClsFlusso(Tint - Tmax, -DPsi(0) - DPsi(4) - DHi(3) - DHi(4), lPar(4) + lPar(0), Upar2, btr2, 0, 0)
            FlEst1 = New ClsFlusso(Tint - Tmax, -DPsi(1) - DHi(1) - DPsi(3), lSol(1) + po, Usol, btr1, 0, 0)
        ElseIf (cliBint(0) < 2 And cliBint(1) = 2 And cliBint(2) < 2) Then
            Tmax = Math.Min(cliTemp(0), cliTemp(2))
            Tint = cliTemp(1)
            btr2 = (cliTemp(1) - cliTemp(0)) / (cliTemp(1) - Tmax)
            btr1 = (cliTemp(1) - cliTemp(2)) / (cliTemp(1) - Tmax)
            FlInt1 = New ClsFlusso(Tint - Tmax, DPsi(1), lPar(1), Upar, btr2, 0, 0)
            FlInt2 = New ClsFlusso(Tint - Tmax, DHi(1), lSol(1), Usol, btr1, 0, 0)
            FlEst1 = New ClsFlusso(Tint - Tmax, -DPsi(0) - DPsi(3) - DHi(3) - DHi(4), lPar(3) + lPar(0), Upar, btr2, 0, 0)
            FlEst2 = New ClsFlusso(Tint - Tmax, -DPsi(2) - DHi(2) - DPsi(4), lSol(2) + po, Usol, btr1, 0, 0)
        ElseIf (cliBint(0) < 2 And cliBint(1) = 2 And cliBint(2) = 2) Then
            ' With two flagged entries, Tint is the larger flagged cliTemp and Tmax is the
            ' unflagged one, and no ratio is computed.
            Tint = Math.Max(cliTemp(2), cliTemp(1))
            Tmax = cliTemp(0)
            FlInt1 = New ClsFlusso(Tint - Tmax, DPsi(1) + DHi(1), lPar(1), Upar, btr2, 0, 0)
            FlInt2 = New ClsFlusso(Tint - Tmax, DPsi(2) + DHi(2), lPar(2), Upar2, btr1, 0, 0)
            ' Slot 0, band 5's vertical sums, is split evenly between FlEst1 and FlEst2, and each
            ' also gets half of lPar(0).
            FlEst1 = New ClsFlusso(Tint - Tmax, -0.5 * DPsi(0) - DPsi(3) - DHi(3), lPar(3) + 0.5 * lPar(0), Upar, btr2, 0, 0)
            FlEst2 = New ClsFlusso(Tint - Tmax, -0.5 * DPsi(0) - DPsi(4) - DHi(4), lPar(4) + 0.5 * lPar(0), Upar2, btr1, 0, 0)
        ElseIf (cliBint(0) = 2 And cliBint(1) < 2 And cliBint(2) < 2) Then
            Tmax = Math.Min(cliTemp(1), cliTemp(2))
            Tint = cliTemp(0)
            btr2 = (cliTemp(0) - cliTemp(1)) / (cliTemp(0) - Tmax)
            btr1 = (cliTemp(0) - cliTemp(2)) / (cliTemp(0) - Tmax)
            FlInt1 = New ClsFlusso(Tint - Tmax, 0.5 * DPsi(0) + DPsi(3) + DHi(3), lPar(3) + 0.5 * lPar(0), Upar, btr2, 0, 0)
            FlInt2 = New ClsFlusso(Tint - Tmax, 0.5 * DPsi(0) + DPsi(4) + DHi(4), lPar(4) + 0.5 * lPar(0), Upar2, btr1, 0, 0)
            FlEst1 = New ClsFlusso(Tint - Tmax, -DPsi(1) - DHi(1), lPar(1), Upar, btr2, 0, 0)
            FlEst2 = New ClsFlusso(Tint - Tmax, -DPsi(2) - DHi(2), lPar(2), Upar2, btr1, 0, 0)
        ElseIf (cliBint(0) = 2 And cliBint(1) < 2 And cliBint(2) = 2) Then
            ' In this two-flag branch, and in the next, Tint is the mean of the two flagged values
            ' instead of the larger one.
            Tint = (cliTemp(0) + cliTemp(2)) / 2
            Tmax = cliTemp(1)
            FlInt1 = New ClsFlusso(Tint - Tmax, DPsi(0) + DPsi(3) + DPsi(4) + DHi(3) + DHi(4), lPar(3) + lPar(0), Upar, btr2, 0, 0)
            FlInt2 = New ClsFlusso(Tint - Tmax, DPsi(2) + DHi(2), lSol(2) + po, Usol, btr1, 0, 0)
            FlEst1 = New ClsFlusso(Tint - Tmax, -DPsi(1), lPar(1), Upar, btr2, 0, 0)
            FlEst2 = New ClsFlusso(Tint - Tmax, -DHi(1), lSol(1), Usol, btr1, 0, 0)
        ElseIf (cliBint(0) = 2 And cliBint(1) = 2 And cliBint(2) < 2) Then
            Tint = (cliTemp(0) + cliTemp(1)) / 2
            Tmax = cliTemp(2)
            FlInt2 = New ClsFlusso(Tint - Tmax, DPsi(0) + DPsi(3) + DPsi(4) + DHi(3) + DHi(4), lPar(4) + lPar(0), Upar2, btr2, 0, 0)
            FlInt1 = New ClsFlusso(Tint - Tmax, DPsi(1) + DHi(1), lSol(1) + po, Usol, btr1, 0, 0)
            FlEst2 = New ClsFlusso(Tint - Tmax, -DPsi(2), lPar(2), Upar2, btr2, 0, 0)
            FlEst1 = New ClsFlusso(Tint - Tmax, -DHi(2), lSol(2), Usol, btr1, 0, 0)
        End If

        ' mBtr takes btr1 when it is below 1, otherwise btr2; with the example above, btr1 = 0.75
        ' is taken.
        If btr1 < 1 Then
            mBtr = btr1
        Else
            mBtr = btr2
        End If
    End Sub

    ''' <summary>
    ''' Resizes mSpessX to 11 entries and mSpessY and mSpessY1 to 9 entries each, then fills them
    ''' through the four-argument CalcSpess overload: first with 0 as the first argument, then with
    ''' 1. VtoEF passes mSpessX values to XtoJ as x origins and uses mSpessY and mSpessY1 as the y
    ''' limits of its cases.
    ''' </summary>
    Protected Overrides Sub CalcSpess()
        ReDim mSpessX(10), mSpessY(8), mSpessY1(8)

        CalcSpess(0, 0, 2, 0)
        CalcSpess(0, 3, 7, 0)
        Dim i0 As Integer = N(3) + N(4) + N(5) + N(6)
        ' Entry 8 is preset to mSpessX(6) before the overload runs for it with start i0 = N(3) +
        ' N(4) + N(5) + N(6).
        mSpessX(8) = mSpessX(6)
        CalcSpess(0, 8, 8, i0)
        ' Entry 9 is preset to the larger of entries 7 and 8. Entries 9 and 10 then run with i0
        ' advanced by N(7) + N(8).
        mSpessX(9) = Math.Max(mSpessX(7), mSpessX(8))
        i0 = i0 + N(7) + N(8)
        CalcSpess(0, 9, 10, i0)

        CalcSpess(1, 0, 8, 0)

        ' mSpessY1(k) is mSpessY(k) minus band k's last deltaY, the y one row before band k ends,
        ' and VtoEF treats the strip between them as the band's last row. Example: mSpessY(0) =
        ' 1.0 and deltaY(M(0)) = 0.25 give mSpessY1(0) = 0.75.
        If M(1) = 0 Then
            mSpessY1(0) = mSpessY(0) - deltaY(M(0))
        End If
        If M(1) > 0 Then
            mSpessY1(1) = mSpessY(1) - deltaY(M(0) + M(1))
        End If
        If M(2) > 0 And M(3) = 0 Then
            mSpessY1(2) = mSpessY(2) - deltaY(M(0) + M(1) + M(2))
        End If
        If M(3) > 0 Then
            mSpessY1(3) = mSpessY(3) - deltaY(M(0) + M(1) + M(2) + M(3))
        End If
        If M(4) > 0 Then
            mSpessY1(4) = mSpessY(4) - deltaY(M(0) + M(1) + M(2) + M(3) + M(4))
        End If
        ' mSpessY1(6) lies one row below mSpessY(6), using the deltaY of the row after band 6; the
        ' + 1 again reflects band 5's extra row. VtoEF treats this strip as a one-row case.
        mSpessY1(6) = mSpessY(6) + deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + 1)
    End Sub

    ''' <summary>
    ''' Locates point (x, y): the Select Case on y picks a band, or the strip holding a band's last
    ''' row. XtoJ then searches x and y, and its three results go into j, x0 and dx, and into i, y0
    ''' and dy. b0 counts the preceding rows at mNl per row and b1 at mNl + 1 per row, matching mB0
    ''' and mB1 in Ridim. The filled structure goes to ScriviVett and is then returned.
    ''' </summary>
    Public Overrides Function VtoEF(ByVal x As Double, ByVal y As Double, ByVal bTipo As Byte) As StrVettToMat

        Dim Vv As StrVettToMat
        Dim vx(2) As Double
        ReDim Vv.te(2, 2)
        ' Select Case takes the first range that contains y, so a y lying exactly on a limit goes
        ' to the earlier case. A range whose upper limit is below its lower one matches nothing,
        ' and that case is skipped.
        Select Case y
            ' Band 0 above its last-row strip: no rows come before it, so b0 and b1 stay 0 and
            ' XtoJ counts rows from 0.
            Case 0 To mSpessY1(0)
                Vv.nLargh = N(6) + N(7)
                vx = XtoJ(x, mSpessX(2), N(6) + N(7), N(0) + N(1) + N(2), deltaX)
                Vv.j = vx(0)
                Vv.x0 = vx(1)
                Vv.dx = vx(2)
                vx = XtoJ(y, 0, M(0), 0, deltaY)
                Vv.i = vx(0)
                Vv.y0 = vx(1)
                Vv.dy = vx(2)
            ' In band 0's last-row strip, nLargh takes a width chosen by which of N(2), N(1) and
            ' M(4) is non-zero, and b0 and b1 point at row M(0) - 1.
            Case mSpessY1(0) To mSpessY(0)
                If N(2) > 0 Then
                    Vv.nLargh = N(2) + N(6) + N(7)
                ElseIf N(1) > 0 Then
                    Vv.nLargh = N(1) + N(6) + N(7)
                ElseIf M(4) = 0 Then
                    Vv.nLargh = N(0) + N(6) + N(7)
                Else
                    Vv.nLargh = N(6) + N(7)
                End If
                Vv.b0 = (N(6) + N(7)) * (M(0) - 1)
                Vv.b1 = (N(6) + N(7) + 1) * (M(0) - 1)
                vx = XtoJ(x, mSpessX(2), N(6) + N(7), N(0) + N(1) + N(2), deltaX)
                Vv.j = vx(0)
                Vv.x0 = vx(1)
                Vv.dx = vx(2)
                vx = XtoJ(y, mSpessY1(0), M(0), M(0) - 1, deltaY)
                Vv.i = vx(0)
                Vv.y0 = vx(1)
                Vv.dy = vx(2)
            ' Band 1's rows: b0 and b1 skip all M(0) rows of band 0, and XtoJ counts rows from
            ' M(0).
            Case mSpessY(0) To mSpessY1(1)
                Vv.nLargh = N(6) + N(7) + N(8) + N(9)
                Vv.b0 = (N(6) + N(7)) * M(0)
                Vv.b1 = (N(6) + N(7) + 1) * M(0)
                vx = XtoJ(x, mSpessX(2), N(6) + N(7) + N(8) + N(9), N(0) + N(1) + N(2), deltaX)
                Vv.j = vx(0)
                Vv.x0 = vx(1)
                Vv.dx = vx(2)
                vx = XtoJ(y, mSpessY(0), M(1), M(0), deltaY)
                Vv.i = vx(0)
                Vv.y0 = vx(1)
                Vv.dy = vx(2)
            Case mSpessY1(1) To mSpessY(1)
                If M(3) = 0 And M(4) = 0 Then
                    Vv.nLargh = N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9)
                Else
                    Vv.nLargh = N(2) + N(6) + N(7) + N(8) + N(9)
                End If
                ' b0 and b1 point at band 1's last row, mirroring the last-row strip handling of
                ' band 0.
                Vv.b0 = (N(6) + N(7)) * M(0) + (N(6) + N(7) + N(8) + N(9)) * (M(1) - 1)
                Vv.b1 = (N(6) + N(7) + 1) * M(0) + (N(6) + N(7) + N(8) + N(9) + 1) * (M(1) - 1)
                vx = XtoJ(x, mSpessX(2), N(6) + N(7) + N(8) + N(9), N(0) + N(1) + N(2), deltaX)
                Vv.j = vx(0)
                Vv.x0 = vx(1)
                Vv.dx = vx(2)
                vx = XtoJ(y, mSpessY1(1), M(1), M(0) + M(1) - 1, deltaY)
                Vv.i = vx(0)
                Vv.y0 = vx(1)
                Vv.dy = vx(2)
            Case mSpessY(1) To mSpessY1(2)
                Vv.nLargh = N(2) + N(6) + N(7)
                Vv.b0 = (N(6) + N(7)) * M(0)
                Vv.b1 = (N(6) + N(7) + 1) * M(0)
                vx = XtoJ(x, mSpessX(1), N(2) + N(6) + N(7), N(0) + N(1), deltaX)
                Vv.j = vx(0)
                Vv.x0 = vx(1)
                Vv.dx = vx(2)
                vx = XtoJ(y, mSpessY(1), M(2), M(0) + M(1), deltaY)
                Vv.i = vx(0)
                Vv.y0 = vx(1)
                Vv.dy = vx(2)
            Case mSpessY1(2) To mSpessY(2)
                Vv.nLargh = N(1) + N(2) + N(6) + N(7)
                Vv.b0 = (N(6) + N(7)) * M(0) + (N(2) + N(6) + N(7)) * (M(2) - 1)
                Vv.b1 = (N(6) + N(7) + 1) * M(0) + (N(2) + N(6) + N(7) + 1) * (M(2) - 1)
                vx = XtoJ(x, mSpessX(1), N(2) + N(6) + N(7), N(0) + N(1), deltaX)
                Vv.j = vx(0)
                Vv.x0 = vx(1)
                Vv.dx = vx(2)
                vx = XtoJ(y, mSpessY1(2), M(2), M(0) + M(1) + M(2) - 1, deltaY)
                Vv.i = vx(0)
                Vv.y0 = vx(1)
                Vv.dy = vx(2)
            Case mSpessY(2) To mSpessY1(3)
                Vv.nLargh = N(2) + N(6) + N(7) + N(8) + N(9)
                Vv.b0 = (N(6) + N(7)) * M(0) + (N(6) + N(7) + N(8) + N(9)) * M(1) + (N(2) + N(6) + N(7)) * M(2)
                Vv.b1 = (N(6) + N(7) + 1) * M(0) + (N(6) + N(7) + N(8) + N(9) + 1) * M(1) + (N(2) + N(6) + N(7) + 1) * M(2)
                vx = XtoJ(x, mSpessX(1), N(2) + N(6) + N(7) + N(8) + N(9), N(0) + N(1), deltaX)
                Vv.j = vx(0)
                Vv.x0 = vx(1)
                Vv.dx = vx(2)
                vx = XtoJ(y, mSpessY(2), M(3), M(0) + M(1) + M(2), deltaY)
                Vv.i = vx(0)
                Vv.y0 = vx(1)
                Vv.dy = vx(2)
            Case mSpessY1(3) To mSpessY(3)
                Vv.nLargh = N(1) + N(2) + N(6) + N(7) + N(8) + N(9)
                Vv.b0 = (N(6) + N(7)) * M(0) + (N(6) + N(7) + N(8) + N(9)) * M(1) + (N(2) + N(6) + N(7)) * M(2) + (N(2) + N(6) + N(7) + N(8) + N(9)) * (M(3) - 1)
                Vv.b1 = (N(6) + N(7) + 1) * M(0) + (N(6) + N(7) + N(8) + N(9) + 1) * M(1) + (N(2) + N(6) + N(7) + 1) * M(2) + (N(2) + N(6) + N(7) + N(8) + N(9) + 1) * (M(3) - 1)
                vx = XtoJ(x, mSpessX(1), N(2) + N(6) + N(7) + N(8) + N(9), N(0) + N(1), deltaX)
                Vv.j = vx(0)
                Vv.x0 = vx(1)
                Vv.dx = vx(2)
                vx = XtoJ(y, mSpessY1(3), M(3), M(0) + M(1) + M(2) + M(3) - 1, deltaY)
                Vv.i = vx(0)
                Vv.y0 = vx(1)
                Vv.dy = vx(2)
            Case mSpessY(3) To mSpessY1(4)
                Vv.nLargh = N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10)
                Vv.b0 = (N(6) + N(7)) * M(0) + (N(6) + N(7) + N(8) + N(9)) * M(1) + (N(2) + N(6) + N(7)) * M(2) + (N(2) + N(6) + N(7) + N(8) + N(9)) * M(3)
                Vv.b1 = (N(6) + N(7) + 1) * M(0) + (N(6) + N(7) + N(8) + N(9) + 1) * M(1) + (N(2) + N(6) + N(7) + 1) * M(2) + (N(2) + N(6) + N(7) + N(8) + N(9) + 1) * M(3)
                vx = XtoJ(x, mSpessX(0), N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10), N(0), deltaX)
                Vv.j = vx(0)
                Vv.x0 = vx(1)
                Vv.dx = vx(2)
                vx = XtoJ(y, mSpessY(3), M(4), M(0) + M(1) + M(2) + M(3), deltaY)
                Vv.i = vx(0)
                Vv.y0 = vx(1)
                Vv.dy = vx(2)
            Case mSpessY1(4) To mSpessY(4)
                Vv.nLargh = N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10)
                Vv.b0 = (N(6) + N(7)) * M(0) + (N(6) + N(7) + N(8) + N(9)) * M(1) + (N(2) + N(6) + N(7)) * M(2) + (N(2) + N(6) + N(7) + N(8) + N(9)) * M(3) + (N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10)) * (M(4) - 1)
                Vv.b1 = (N(6) + N(7) + 1) * M(0) + (N(6) + N(7) + N(8) + N(9) + 1) * M(1) + (N(2) + N(6) + N(7) + 1) * M(2) + (N(2) + N(6) + N(7) + N(8) + N(9) + 1) * M(3) + (N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1) * (M(4) - 1)
                vx = XtoJ(x, mSpessX(0), N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10), N(0), deltaX)
                Vv.j = vx(0)
                Vv.x0 = vx(1)
                Vv.dx = vx(2)
                vx = XtoJ(y, mSpessY1(4), M(4), M(0) + M(1) + M(2) + M(3) + M(4) - 1, deltaY)
                Vv.i = vx(0)
                Vv.y0 = vx(1)
                Vv.dy = vx(2)
            Case mSpessY(4) To mSpessY(5)
                Vv.nLargh = N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10)
                Vv.b0 = (N(6) + N(7)) * M(0) + (N(6) + N(7) + N(8) + N(9)) * M(1) + (N(2) + N(6) + N(7)) * M(2) + (N(2) + N(6) + N(7) + N(8) + N(9)) * M(3) + (N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10)) * M(4)
                Vv.b1 = (N(6) + N(7) + 1) * M(0) + (N(6) + N(7) + N(8) + N(9) + 1) * M(1) + (N(2) + N(6) + N(7) + 1) * M(2) + (N(2) + N(6) + N(7) + N(8) + N(9) + 1) * M(3) + (N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1) * M(4)
                vx = XtoJ(x, 0, N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10), 0, deltaX)
                Vv.j = vx(0)
                Vv.x0 = vx(1)
                Vv.dx = vx(2)
                vx = XtoJ(y, mSpessY(4), M(5), M(0) + M(1) + M(2) + M(3) + M(4), deltaY)
                Vv.i = vx(0)
                Vv.y0 = vx(1)
                Vv.dy = vx(2)
            Case mSpessY(5) To mSpessY(6)
                Vv.nLargh = N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10)
                Vv.b0 = (N(6) + N(7)) * M(0) + _
                        (N(6) + N(7) + N(8) + N(9)) * M(1) + _
                        (N(2) + N(6) + N(7)) * M(2) + _
                        (N(2) + N(6) + N(7) + N(8) + N(9)) * M(3) + _
                        (N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10)) * M(4) + _
                        (N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10)) * M(5)
                ' From band 6 on, b1 counts band 5 with M(5) + 1 rows and then subtracts nLargh +
                ' 1, one row of this case's width.
                Vv.b1 = (N(6) + N(7) + 1) * M(0) + _
                        (N(6) + N(7) + N(8) + N(9) + 1) * M(1) + _
                        (N(2) + N(6) + N(7) + 1) * M(2) + _
                        (N(2) + N(6) + N(7) + N(8) + N(9) + 1) * M(3) + _
                        (N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1) * M(4) + _
                        (N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1) * (M(5) + 1) - (Vv.nLargh + 1)
                vx = XtoJ(x, mSpessX(3), N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10), N(3), deltaX)
                Vv.j = vx(0)
                Vv.x0 = vx(1)
                Vv.dx = vx(2)
                vx = XtoJ(y, mSpessY(5), M(6), M(0) + M(1) + M(2) + M(3) + M(4) + M(5), deltaY)
                Vv.i = vx(0)
                Vv.y0 = vx(1)
                Vv.dy = vx(2)
            Case mSpessY(6) To mSpessY1(6)
                Vv.nLargh = N(5) + N(6) + N(7) + N(8) + N(9) + N(10)
                Vv.b0 = (N(6) + N(7)) * M(0) + _
                        (N(6) + N(7) + N(8) + N(9)) * M(1) + _
                        (N(2) + N(6) + N(7)) * M(2) + _
                        (N(2) + N(6) + N(7) + N(8) + N(9)) * M(3) + _
                        (N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10)) * M(4) + _
                        (N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10)) * M(5) + _
                        (N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10)) * M(6)
                Vv.b1 = (N(6) + N(7) + 1) * M(0) + _
                        (N(6) + N(7) + N(8) + N(9) + 1) * M(1) + _
                        (N(2) + N(6) + N(7) + 1) * M(2) + _
                        (N(2) + N(6) + N(7) + N(8) + N(9) + 1) * M(3) + _
                        (N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1) * M(4) + _
                        (N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1) * (M(5) + 1) + _
                        (N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10) + 1) * M(6) - (Vv.nLargh + 1)
                ' x is searched among band 7's N(5) + N(6) + N(8) columns starting at column N(3)
                ' + N(4), and the y search covers one row starting at mSpessY(6).
                vx = XtoJ(x, mSpessX(4), N(5) + N(6) + N(8), N(3) + N(4), deltaX)
                Vv.j = vx(0)
                Vv.x0 = vx(1)
                Vv.dx = vx(2)
                vx = XtoJ(y, mSpessY(6), 1, M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6), deltaY)
                Vv.i = vx(0)
                Vv.y0 = vx(1)
                Vv.dy = vx(2)
            Case mSpessY1(6) To mSpessY(7)
                Vv.nLargh = N(5) + N(6) + N(8)
                Vv.b0 = (N(6) + N(7)) * M(0) + _
                        (N(6) + N(7) + N(8) + N(9)) * M(1) + _
                        (N(2) + N(6) + N(7)) * M(2) + _
                        (N(2) + N(6) + N(7) + N(8) + N(9)) * M(3) + _
                        (N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10)) * M(4) + _
                        (N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10)) * M(5) + _
                        (N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10)) * M(6)
                Vv.b1 = (N(6) + N(7) + 1) * M(0) + _
                        (N(6) + N(7) + N(8) + N(9) + 1) * M(1) + _
                        (N(2) + N(6) + N(7) + 1) * M(2) + _
                        (N(2) + N(6) + N(7) + N(8) + N(9) + 1) * M(3) + _
                        (N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1) * M(4) + _
                        (N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1) * (M(5) + 1) + _
                        (N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10) + 1) * M(6) - (Vv.nLargh + 1)
                vx = XtoJ(x, mSpessX(4), N(5) + N(6) + N(8), N(3) + N(4), deltaX)
                Vv.j = vx(0)
                Vv.x0 = vx(1)
                Vv.dx = vx(2)
                vx = XtoJ(y, mSpessY(6), M(7), M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6), deltaY)
                Vv.i = vx(0)
                Vv.y0 = vx(1)
                Vv.dy = vx(2)
            ' Any y that matches no earlier range lands here, including y below 0. x is then
            ' searched from column N(0) + N(1) + N(2), with rows counted from M(0) + ... + M(7).
            Case Else
                Vv.nLargh = N(6) + N(8)
                Vv.b0 = (N(6) + N(7)) * M(0) + _
                        (N(6) + N(7) + N(8) + N(9)) * M(1) + _
                        (N(2) + N(6) + N(7)) * M(2) + _
                        (N(2) + N(6) + N(7) + N(8) + N(9)) * M(3) + _
                        (N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10)) * M(4) + _
                        (N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10)) * M(5) + _
                        (N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10)) * M(6) + _
                        (N(5) + N(6) + N(8)) * M(7)
                Vv.b1 = (N(6) + N(7) + 1) * M(0) + _
                        (N(6) + N(7) + N(8) + N(9) + 1) * M(1) + _
                        (N(2) + N(6) + N(7) + 1) * M(2) + _
                        (N(2) + N(6) + N(7) + N(8) + N(9) + 1) * M(3) + _
                        (N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1) * M(4) + _
                        (N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1) * (M(5) + 1) + _
                        (N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10) + 1) * M(6) + _
                        (N(5) + N(6) + N(8) + 1) * M(7) - (N(6) + N(8) + 1)
                vx = XtoJ(x, mSpessX(5), N(6) + N(8), N(0) + N(1) + N(2), deltaX)
                Vv.j = vx(0)
                Vv.x0 = vx(1)
                Vv.dx = vx(2)
                vx = XtoJ(y, mSpessY(7), M(8), M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + M(7), deltaY)
                Vv.i = vx(0)
                Vv.y0 = vx(1)
                Vv.dy = vx(2)
        End Select

        ' te was sized 3 by 3 at the start, so it exists when ScriviVett receives the structure.
        ScriviVett(Vv, bTipo)
        Return Vv
    End Function


    ''' <summary>
    ''' Sizes the step arrays and per-band tables from N and M. mNl(k) + 1 is the node count of one
    ''' band-k row, as in IndToCoord, and mB0 and mB1 are running totals at mNl and mNl + 1 per row.
    ''' mNmat = mB1(8) is the total node count, and ScriviTn sizes tn by it.
    ''' </summary>
    Public Overrides Sub Ridim()
        ' Slot 0 of each array is allocated, but the summing loops in IndToCoord start at 1.
        ReDim deltaX(N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10))
        ReDim deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + M(7) + M(8))

        ReDim mNl(8), mB0(8), mB1(8)
        mNl(0) = N(6) + N(7)
        mNl(1) = N(6) + N(7) + N(8) + N(9)
        mNl(2) = N(2) + N(6) + N(7)
        mNl(3) = N(2) + N(6) + N(7) + N(8) + N(9)
        mNl(4) = N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10)
        mNl(5) = N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10)
        mNl(6) = N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10)
        mNl(7) = N(5) + N(6) + N(8)
        mNl(8) = N(6) + N(8)

        ' Example: M(0) = 3 and mNl(0) = 4 give mB0(0) = 12 and mB1(0) = 15, which is i0 in
        ' IndToCoord.
        mB0(0) = M(0) * mNl(0)
        mB1(0) = M(0) * (mNl(0) + 1)
        For i As Integer = 1 To 8
            mB0(i) = mB0(i - 1) + M(i) * mNl(i)
            mB1(i) = mB1(i - 1) + M(i) * (mNl(i) + 1)
            ' Band 5 gets its extra row only in mB1, matching the M(5) + 1 rows IndToCoord gives
            ' it; mB0 leaves it out.
            If i = 5 Then mB1(i) += (mNl(i) + 1)
        Next
        ' ReDim to mB0(8) gives lambda and mu1 mB0(8) + 1 slots each.
        ReDim lambda(mB0(8)), mu1(mB0(8))
        mNmat = mB1(8)
    End Sub

    ''' <summary>
    ''' Chooses, per group k, hv(k), which ScriviTn and CalcPsi apply to deltaY lengths, and ho(k),
    ''' which they apply to deltaX lengths.
    ''' </summary>
    Protected Overrides Sub ScriviHsup(ByVal Bint() As Integer, ByVal val() As Double, ByVal btipo As Byte)
        ' With btipo = 1, entries 0 to 3 of both arrays become hP and Bint and val are ignored.
        If btipo = 1 Then
            For i As Integer = 0 To 3
                ho(i) = hP : hv(i) = hP
            Next
            Exit Sub
        End If

        'COPERTURA
        If Bint(0) = 0 Then
            hv(0) = he
        Else
            hv(0) = hiV
        End If
        ' Group 0 uses one value for both directions: he when Bint(0) is 0, and hiV for any other
        ' value.
        ho(0) = hv(0)

        'FLANGIE E PARETE
        If Bint(1) = 0 Then
            hv(1) = he
            ho(1) = he
        Else
            hv(1) = hiV
            ' Groups 1 and 2 split ties differently: with val(1) = val(2), ho(1) becomes hiOa
            ' through >= while ho(2) becomes hiOb through >.
            If val(1) >= val(2) Then
                ho(1) = hiOa
            Else
                ho(1) = hiOb
            End If
        End If

        'FLANGIA INFERIORE
        If Bint(2) = 0 Then
            hv(2) = he
            ho(2) = he
        Else
            hv(2) = hiV
            If val(1) > val(2) Then
                ho(2) = hiOa
            Else
                ho(2) = hiOb
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the matrix band by band, top to bottom, through the ScriviMat* helpers. cJsorg counts
    ''' rows, while cJdest0 and cJdest count nodes at mNl and mNl + 1 per row, mirroring mB0 and
    ''' mB1. Each band is written as its inner rows, then its last row with a widened width, then a
    ''' junction call chosen by which bands and N entries are zero. The cursors then advance past
    ''' the band.
    ''' </summary>
    Protected Overrides Sub ScriviMat(ByVal bTipo As Byte)
        Dim Nl, cN0, cJdest0, cJdest, cJsorg As Integer
        cJsorg = 0
        cJdest = 0
        Nl = N(6) + N(7)

        'FLANGIA
        ScriviMatSotto(N(6) + N(7), N(0) + N(1) + N(2), 0, 0, 0, 0, hv(0), hv(1), bTipo)
        ' Band 0's inner rows use one width, N(6) + N(7), for every width argument; the last row
        ' gets Nl2 in the third width slot.
        ScriviMatInt(1, M(0) - 2, N(6) + N(7), N(6) + N(7), N(6) + N(7), N(0) + N(1) + N(2), 0, 0, 0, hv(0), hv(1), bTipo)
        ' Nl2 widens band 0's width when band 1 is empty: by N(2) if band 2 or 3 follows,
        ' otherwise by N(1). This is the same choice CalcTempSup makes at that boundary.
        Dim Nl2 As Integer = N(6) + N(7)
        If M(1) = 0 Then
            If M(2) + M(3) > 0 Then
                Nl2 += N(2)
            Else
                Nl2 += N(1)
            End If
        End If
        ScriviMatInt(M(0) - 1, M(0) - 1, N(6) + N(7), N(6) + N(7), Nl2, N(0) + N(1) + N(2), 0, 0, 0, hv(0), hv(1), bTipo)

        ' The cursors now stand at band 0's last row: cJsorg = M(0) - 1, and both node offsets
        ' count M(0) - 1 rows.
        cJsorg = M(0) - 1
        cJdest0 = (M(0) - 1) * Nl
        cJdest = (M(0) - 1) * (Nl + 1)
        'Trasformare in cond. convettivo l'interfaccia con l'esterno a destra della flangia
        If M(1) + M(2) + M(3) = 0 Then
            If N(1) = 0 Then
                ScriviMatIntSotto(N(6) + N(7), N(8) + N(9) + N(10), N(0) + N(1) + N(2), cJsorg, cJdest, cJdest0, ho(1), hv(0), hv(1), 0, bTipo)
            Else 'Va messo tra flangia e parete il nodetto di interfaccia a SX
                ' The cursors move back by the leading width only for the call and are restored
                ' right after, so the advance below is unaffected.
                cJdest0 = cJdest0 - N(1)
                cJdest = cJdest - N(1)
                ScriviMatSottoIntSotto(N(1), N(6) + N(7), N(8) + N(9) + N(10), N(0), cJsorg, cJdest, cJdest0, ho(0), hv(0), hv(0), ho(1), hv(1), 0, bTipo)
                cJdest0 = cJdest0 + N(1)
                cJdest = cJdest + N(1)
            End If
        Else
            'Trasformare in cond. convettivo l'interfaccia con l'esterno a destra della flangia
            If M(1) + M(2) = 0 Then
                cJdest0 -= N(2)
                cJdest -= N(2)
                ScriviMatSottoIntSotto(N(2), N(6) + N(7), N(8) + N(9), N(0) + N(1), cJsorg, cJdest, cJdest0, ho(0), hv(0), hv(0), ho(1), hv(1), hv(1), bTipo)
                cJdest0 += N(2)
                cJdest += N(2)
            Else
                If M(1) = 0 Then
                    cJdest0 -= N(2)
                    cJdest -= N(2)
                    ScriviMatSottoInt(N(2), N(6) + N(7), N(0) + N(1), cJsorg, cJdest, cJdest0, ho(0), hv(0), hv(0), hv(1), bTipo)
                    cJdest0 += N(2)
                    cJdest += N(2)
                Else
                    ScriviMatIntSotto(N(6) + N(7), N(8) + N(9), N(0) + N(1) + N(2), cJsorg, cJdest, cJdest0, ho(1), hv(0), hv(1), hv(1), bTipo)
                End If
            End If
        End If

        ' Advances past band 0's last row by one row of its width.
        cJsorg = cJsorg + 1
        cJdest0 = cJdest0 + N(6) + N(7)
        cJdest = cJdest + N(6) + N(7) + 1
        ' Band 1 is written only when it has rows. Before its junction the cursors advance M(1) -
        ' 1 rows, and after it one more.
        If M(1) > 0 Then
            ScriviMatInt(1, M(1) - 2, N(6) + N(7) + N(8) + N(9), N(6) + N(7) + N(8) + N(9), N(6) + N(7) + N(8) + N(9), N(0) + N(1) + N(2), cJsorg, cJdest, cJdest0, hv(0), hv(1), bTipo)
            ' The separate last-row call is made only when band 1 has at least two rows; with one
            ' row, the junction call is made at that row.
            If M(1) > 1 Then
                Nl2 = N(6) + N(7) + N(8) + N(9)
                If N(2) > 0 Then
                    Nl2 = Nl2 + N(2)
                ElseIf N(1) > 0 Then
                    Nl2 = Nl2 + N(1)
                End If
                ScriviMatInt(M(1) - 1, M(1) - 1, N(6) + N(7) + N(8) + N(9), N(6) + N(7) + N(8) + N(9), Nl2, N(0) + N(1) + N(2), cJsorg, cJdest, cJdest0, hv(0), hv(1), bTipo)
            End If
            cJdest0 = cJdest0 + (M(1) - 1) * (N(6) + N(7) + N(8) + N(9))
            cJdest = cJdest + (M(1) - 1) * (N(6) + N(7) + N(8) + N(9) + 1)
            cJsorg = cJsorg + (M(1) - 1)
            If M(3) > 0 Then
                cJdest0 = cJdest0 - N(2)
                cJdest = cJdest - N(2)
                ScriviMatSottoInt(N(2), N(6) + N(7) + N(8) + N(9), N(0) + N(1), cJsorg, cJdest, cJdest0, ho(0), hv(0), hv(0), hv(1), bTipo)
                cJdest0 = cJdest0 + N(2)
                cJdest = cJdest + N(2)
            Else
                If N(1) = 0 Then
                    ScriviMatIntSotto(N(6) + N(7) + N(8) + N(9), N(10), N(0) + N(1) + N(2), cJsorg, cJdest, cJdest0, ho(1), hv(0), hv(1), 0, bTipo)
                Else 'Va messo tra flangia e parete il nodetto di interfaccia a SX
                    cJdest0 = cJdest0 - N(1)
                    cJdest = cJdest - N(1)
                    ScriviMatSottoIntSotto(N(1), N(6) + N(7) + N(8) + N(9), N(10), N(0), cJsorg, cJdest, cJdest0, ho(0), hv(0), hv(0), ho(1), hv(1), 0, bTipo)
                    cJdest0 = cJdest0 + N(1)
                    cJdest = cJdest + N(1)
                End If
            End If
            cJsorg = cJsorg + 1
            cJdest0 = cJdest0 + N(6) + N(7) + N(8) + N(9)
            cJdest = cJdest + N(6) + N(7) + N(8) + N(9) + 1
        End If

        If M(2) > 0 Then
            ScriviMatInt(1, M(2) - 2, N(2) + N(6) + N(7), N(2) + N(6) + N(7), N(2) + N(6) + N(7), N(0) + N(1), cJsorg, cJdest, cJdest0, hv(0), hv(1), bTipo)
            Nl2 = N(2) + N(6) + N(7)
            If M(3) = 0 Then
                If N(1) > 0 Then Nl2 = Nl2 + N(1)
            End If
            ScriviMatInt(M(2) - 1, M(2) - 1, N(2) + N(6) + N(7), N(2) + N(6) + N(7), Nl2, N(0) + N(1), cJsorg, cJdest, cJdest0, hv(0), hv(1), bTipo)
            cJdest0 = cJdest0 + (M(2) - 1) * (N(2) + N(6) + N(7))
            cJdest = cJdest + (M(2) - 1) * (N(2) + N(6) + N(7) + 1)
            cJsorg = cJsorg + (M(2) - 1)
            If M(3) > 0 Then
                ScriviMatIntSotto(N(2) + N(6) + N(7), N(8) + N(9), N(0) + N(1), cJsorg, cJdest, cJdest0, ho(1), hv(0), hv(1), hv(1), bTipo)
            Else
                If N(1) = 0 Then
                    ScriviMatIntSotto(N(2) + N(6) + N(7), N(8) + N(9) + N(10), N(0) + N(1), cJsorg, cJdest, cJdest0, ho(1), hv(0), hv(1), 0, bTipo)
                Else 'Va messo tra flangia e parete il nodetto di interfaccia a SX
                    cJdest0 = cJdest0 - N(1)
                    cJdest = cJdest - N(1)
                    ScriviMatSottoIntSotto(N(1), N(2) + N(6) + N(7), N(8) + N(9) + N(10), N(0), cJsorg, cJdest, cJdest0, ho(0), hv(0), hv(0), ho(1), hv(1), 0, bTipo)
                    cJdest0 = cJdest0 + N(1)
                    cJdest = cJdest + N(1)
                End If
            End If
            cJsorg = cJsorg + 1
            cJdest0 = cJdest0 + N(2) + N(6) + N(7)
            cJdest = cJdest + N(2) + N(6) + N(7) + 1
        End If

        If M(3) > 0 Then
            ScriviMatInt(1, M(3) - 2, N(2) + N(6) + N(7) + N(8) + N(9), N(2) + N(6) + N(7) + N(8) + N(9), N(2) + N(6) + N(7) + N(8) + N(9), N(0) + N(1), cJsorg, cJdest, cJdest0, hv(0), hv(1), bTipo)
            Nl2 = N(2) + N(6) + N(7) + N(8) + N(9)
            If N(1) > 0 Then
                Nl2 = Nl2 + N(1)
            End If
            ScriviMatInt(M(3) - 1, M(3) - 1, N(2) + N(6) + N(7) + N(8) + N(9), N(2) + N(6) + N(7) + N(8) + N(9), Nl2, N(0) + N(1), cJsorg, cJdest, cJdest0, hv(0), hv(1), bTipo)
            cJdest0 = cJdest0 + (M(3) - 1) * (N(2) + N(6) + N(7) + N(8) + N(9))
            cJdest = cJdest + (M(3) - 1) * (N(2) + N(6) + N(7) + N(8) + N(9) + 1)
            cJsorg = cJsorg + (M(3) - 1)
            If N(1) = 0 Then
                ScriviMatIntSotto(N(2) + N(6) + N(7) + N(8) + N(9), N(10), N(0) + N(1), cJsorg, cJdest, cJdest0, ho(1), hv(0), hv(1), 0, bTipo)
            Else 'Va messo tra flangia e parete il nodetto di interfaccia a SX
                cJdest0 = cJdest0 - N(1)
                cJdest = cJdest - N(1)
                ScriviMatSottoIntSotto(N(1), N(2) + N(6) + N(7) + N(8) + N(9), N(10), N(0), cJsorg, cJdest, cJdest0, ho(0), hv(0), hv(0), ho(1), hv(1), 0, bTipo)
                cJdest0 = cJdest0 + N(1)
                cJdest = cJdest + N(1)
            End If
            cJsorg = cJsorg + 1
            cJdest0 = cJdest0 + N(2) + N(6) + N(7) + N(8) + N(9)
            cJdest = cJdest + N(2) + N(6) + N(7) + N(8) + N(9) + 1
        End If

        If M(4) > 0 Then
            ScriviMatInt(1, M(4) - 2, N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10), N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10), N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10), N(0), cJsorg, cJdest, cJdest0, hv(0), 0, bTipo)
            Nl2 = N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10)
            ScriviMatInt(M(4) - 1, M(4) - 1, N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10), N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10), Nl2, N(0), cJsorg, cJdest, cJdest0, hv(0), 0, bTipo)
            cJdest0 = cJdest0 + (M(4) - 1) * (N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10))
            cJdest = cJdest + (M(4) - 1) * (N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1)
            cJsorg = cJsorg + (M(4) - 1)
            ' The junction into band 5 shifts the cursors back by N(0), the columns by which a
            ' band-5 row starts before a band-4 row, and restores them after the call.
            cJdest0 = cJdest0 - N(0)
            cJdest = cJdest - N(0)
            ScriviMatSottoInt(N(0), N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10), 0, cJsorg, cJdest, cJdest0, ho(0), hv(0), hv(0), 0, bTipo)
            cJdest0 = cJdest0 + N(0)
            cJdest = cJdest + N(0)
            cJsorg = cJsorg + 1
            cJdest0 = cJdest0 + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10)
            cJdest = cJdest + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1
        End If

        ' Band 5 passes one width for every width argument, and 0 in the slot where bands 0 to 3
        ' passed hv(1).
        ScriviMatInt(1, M(5) - 1, N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10), N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10), N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10), 0, cJsorg, cJdest, cJdest0, hv(0), 0, bTipo)
        cJdest0 = cJdest0 + (M(5) - 1) * (N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10))
        cJdest = cJdest + (M(5) - 1) * (N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1)
        cJsorg = cJsorg + (M(5) - 1)

        If M(6) > 0 Then
            ' cJdest alone moves forward by N(3) for the junction into band 6, whose rows start at
            ' column N(3), and is not moved back afterwards.
            cJdest = cJdest + N(3)
            ScriviMatSopraInt(N(3), N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10), 0, cJsorg, cJdest, cJdest0, ho(0), hv(0), hv(0), 0, bTipo)
            cJsorg = cJsorg + 1
            cJdest0 = cJdest0 + N(3) + N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10)
            cJdest = cJdest + N(3) + N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10) + 1
            ScriviMatInt(1, M(6) - 1, N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10), N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10), N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10), N(3), cJsorg, cJdest, cJdest0, hv(0), 0, bTipo)
            cJdest0 = cJdest0 + (M(6) - 1) * (N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10))
            cJdest = cJdest + (M(6) - 1) * (N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10) + 1)
            cJsorg = cJsorg + (M(6) - 1)
        End If

        If M(7) > 0 Then
            If N(4) > 0 Then
                cJdest = cJdest + N(4)
                ScriviMatSopraIntSopra(N(4), N(5) + N(6) + N(8), N(7) + N(9) + N(10), N(3), cJsorg, cJdest, cJdest0, ho(0), hv(0), hv(0), ho(2), hv(2), 0, bTipo)
            Else 'N(4)=0 materiale generatore di coerenza (sempre)
                ScriviMatIntSopra(N(5) + N(6) + N(8), N(7) + N(9) + N(10), N(3) + N(4), cJsorg, cJdest, cJdest0, ho(2), hv(0), hv(2), 0, bTipo)
            End If
            cJsorg = cJsorg + 1
            cJdest0 = cJdest0 + N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10)
            cJdest = cJdest + N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10) + 1
            ' The row above band 7's first row is wider by N(7) + N(9) + N(10), so cJdest skips
            ' those nodes. Row 1 of band 7 is then written with that wider width before rows 2 to
            ' M(7) - 1.
            cJdest = cJdest + (N(7) + N(9) + N(10))
            ScriviMatInt(1, 1, N(5) + N(6) + N(8), N(5) + N(6) + N(7) + N(8) + N(9) + N(10), N(5) + N(6) + N(8), N(3) + N(4), cJsorg, cJdest, cJdest0, hv(0), hv(2), bTipo)
            ScriviMatInt(2, M(7) - 1, N(5) + N(6) + N(8), N(5) + N(6) + N(8), N(5) + N(6) + N(8), N(3) + N(4), cJsorg, cJdest, cJdest0, hv(0), hv(2), bTipo)
            cJdest0 = cJdest0 + (M(7) - 1) * (N(5) + N(6) + N(8))
            cJdest = cJdest + (M(7) - 1) * (N(5) + N(6) + N(8) + 1)
            cJsorg = cJsorg + (M(7) - 1)
        End If

        ' The junction into band 8 takes N(5), or N(4) + N(5), or no leading columns. In the N(4)
        ' case cJdest is shifted only for the call.
        If N(5) > 0 Then
            cJdest = cJdest + N(5)
            ScriviMatSopraInt(N(5), N(6) + N(8), N(3) + N(4), cJsorg, cJdest, cJdest0, ho(0), hv(0), hv(0), hv(2), bTipo)
        ElseIf N(4) > 0 Then
            cJdest = cJdest + N(4)
            ScriviMatSopraIntSopra(N(4) + N(5), N(6) + N(8), N(7) + N(9) + N(10), N(3), cJsorg, cJdest, cJdest0, ho(0), hv(0), hv(0), ho(2), hv(2), 0, bTipo)
            cJdest = cJdest - N(4)
        Else
            ScriviMatIntSopra(N(6) + N(8), N(7) + N(9) + N(10), N(3) + N(4) + N(5), cJsorg, cJdest, cJdest0, ho(2), hv(0), hv(2), 0, bTipo)
        End If
        cJsorg = cJsorg + 1
        If N(5) > 0 Then
            cJdest0 = cJdest0 + N(5) + N(6) + N(8)
            cJdest = cJdest + N(5) + N(6) + N(8) + 1
        Else
            cJdest0 = cJdest0 + N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10)
            cJdest = cJdest + N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10) + (N(4) + N(7) + N(9) + N(10)) + 1
        End If

        ' cN0 is N(6) + N(8), widened by N(7) + N(9) + N(10) when band 7 is empty, and it is
        ' passed as the second width for band 8's first row.
        cN0 = N(6) + N(8)
        If M(7) = 0 Then cN0 = cN0 + N(7) + N(9) + N(10)
        ScriviMatInt(1, 1, N(6) + N(8), cN0, N(6) + N(8), N(3) + N(4) + N(5), cJsorg, cJdest, cJdest0, hv(0), hv(2), bTipo)
        ScriviMatInt(2, M(8) - 1, N(6) + N(8), N(6) + N(8), N(6) + N(8), N(3) + N(4) + N(5), cJsorg, cJdest, cJdest0, hv(0), hv(2), bTipo)

        ' The final call receives M(8) and closes band 8 with hv(0) and hv(2).
        ScriviMatSopra(M(8), N(6) + N(8), N(3) + N(4) + N(5), cJsorg, cJdest, cJdest0, 0, hv(0), hv(2), bTipo)

    End Sub

    ''' <summary>
    ''' Builds tn with mNmat + 1 entries, zero from ReDim, and sets only the nodes along boundary
    ''' walks that step like those in CalcTempSup. Each such node gets val(k) times a coefficient
    ''' times half the segment lengths on both sides: between steps of 0.1 and 0.2, with hv 10 and
    ''' val 20, that is 20 * 10 * 0.3 / 2 = 3. Corner nodes mix half a deltaY with hv and half a
    ''' deltaX with ho, and end nodes take one half. The first pass uses val(1), the next val(2),
    ''' and the last, from index 0, val(0).
    ''' </summary>
    Protected Overrides Sub ScriviTn(ByVal val() As Double)
        Dim cJdest, cJsorg, cJsorgsup As Integer
        ReDim tn(mNmat)
        ' Starts at the last node of row 0, as row 1's walk in CalcTempSup does; this top node
        ' gets only half of deltaY(1).
        cJdest = N(6) + N(7)
        'BAGNATO
        tn(cJdest) = hv(1) * val(1) * deltaY(1) / 2
        For i As Integer = 1 To M(0) - 1
            cJdest = cJdest + N(6) + N(7) + 1
            ' The node in row i lies between steps deltaY(i) and deltaY(i + 1), so it gets half of
            ' each.
            tn(cJdest) = val(1) * hv(1) * (deltaY(i) + deltaY(i + 1)) / 2
        Next

        'Bagnato
        cJsorgsup = M(0)
        ' cJsorgsup counts the rows already walked and cJsorg is the column before the sideways
        ' run, so deltaY(cJsorgsup + l) and deltaX(cJsorg + l) pick the steps next to each node.
        cJsorg = N(0) + N(1) + N(2) + N(6) + N(7)
        If M(1) = 0 Then
            If M(2) = 0 Then
                If M(3) = 0 Then
                    cJdest = cJdest + N(1) + N(2) + N(6) + N(7) + 1
                    ' Corner where the vertical edge meets the sideways run: half of the last
                    ' deltaY with hv(1), plus half of the first deltaX with ho(1).
                    tn(cJdest) = val(1) * (hv(1) * deltaY(M(0)) + ho(1) * deltaX(cJsorg + 1)) / 2
                    For l As Integer = 1 To N(8)
                        cJdest = cJdest + 1
                        tn(cJdest) = val(1) * (ho(1) * deltaX(cJsorg + l) + ho(1) * deltaX(cJsorg + l + 1)) / 2
                    Next
                Else
                    cJdest = cJdest + N(2) + N(6) + N(7) + 1
                    tn(cJdest) = val(1) * (hv(1) * deltaY(M(0)) + ho(1) * deltaX(cJsorg + 1)) / 2
                    For l As Integer = 1 To N(8) + N(9) - 1
                        cJdest = cJdest + 1
                        tn(cJdest) = val(1) * (ho(1) * deltaX(cJsorg + l) + ho(1) * deltaX(cJsorg + l + 1)) / 2
                    Next
                    cJdest = cJdest + 1
                    ' Corner where the sideways run turns down into band 3: half of the last
                    ' deltaX with ho(1), plus half of the next deltaY with hv(1).
                    tn(cJdest) = val(1) * (ho(1) * deltaX(cJsorg + N(8) + N(9)) + hv(1) * deltaY(cJsorgsup + 1)) / 2
                    For l As Integer = 1 To M(3) - 1
                        cJdest = cJdest + N(2) + N(6) + N(7) + N(8) + N(9) + 1
                        tn(cJdest) = val(1) * (hv(1) * (deltaY(cJsorgsup + l) + deltaY(cJsorgsup + l + 1))) / 2
                    Next
                    cJdest = cJdest + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + 1
                    tn(cJdest) = val(1) * (hv(1) * deltaY(cJsorgsup + M(3)) + ho(1) * deltaX(cJsorg + N(8) + N(9) + 1)) / 2
                End If
            Else
                cJdest = cJdest + N(2) + N(6) + N(7) + 1
                tn(cJdest) = val(1) * hv(1) * (deltaY(M(0)) + deltaY(M(0) + 1)) / 2
                For l As Integer = 1 To M(2) - 1
                    cJdest = cJdest + N(2) + N(6) + N(7) + 1
                    tn(cJdest) = val(1) * hv(1) * (deltaY(cJsorgsup + l) + deltaY(cJsorgsup + l + 1)) / 2
                Next
                If M(3) = 0 Then
                    cJdest = cJdest + N(1) + N(2) + N(6) + N(7) + 1
                    tn(cJdest) = val(1) * (hv(1) * deltaY(cJsorgsup + M(2)) + ho(1) * deltaX(cJsorg + 1)) / 2
                    For l As Integer = 1 To N(8)
                        cJdest = cJdest + 1
                        tn(cJdest) = val(1) * (ho(1) * deltaX(cJsorg + l) + ho(1) * deltaX(cJsorg + l + 1)) / 2
                    Next
                Else
                    cJdest = cJdest + N(2) + N(6) + N(7) + 1
                    tn(cJdest) = val(1) * (hv(1) * deltaY(cJsorgsup + M(2)) + ho(1) * deltaX(cJsorg + 1)) / 2
                    For l As Integer = 1 To N(8) + N(9) - 1
                        cJdest = cJdest + 1
                        tn(cJdest) = val(1) * (ho(1) * deltaX(cJsorg + l) + ho(1) * deltaX(cJsorg + l + 1)) / 2
                    Next
                    cJdest = cJdest + 1
                    tn(cJdest) = val(1) * (ho(1) * deltaX(cJsorg + N(8) + N(9)) + hv(1) * deltaY(cJsorgsup + M(2) + 1)) / 2
                    For l As Integer = 1 To M(3) - 1
                        cJdest = cJdest + N(2) + N(6) + N(7) + N(8) + N(9) + 1
                        tn(cJdest) = val(1) * (hv(1) * (deltaY(cJsorgsup + M(2) + l) + deltaY(cJsorgsup + M(2) + l + 1))) / 2
                    Next
                    cJdest = cJdest + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + 1
                    tn(cJdest) = val(1) * (hv(1) * deltaY(cJsorgsup + M(2) + M(3)) + ho(1) * deltaX(cJsorg + N(8) + N(9) + 1)) / 2
                End If
            End If
        Else
            ' With band 1 present, the node below band 0's last row is a corner and the run across
            ' N(8) + N(9) columns follows in that row, before band 1's rows.
            cJdest = cJdest + N(6) + N(7) + 1
            tn(cJdest) = val(1) * (hv(1) * deltaY(M(0)) + ho(1) * deltaX(cJsorg + 1)) / 2
            For l As Integer = 1 To N(8) + N(9) - 1
                cJdest = cJdest + 1
                tn(cJdest) = val(1) * (ho(1) * deltaX(cJsorg + l) + ho(1) * deltaX(cJsorg + l + 1)) / 2
            Next
            cJdest = cJdest + 1
            tn(cJdest) = val(1) * (ho(1) * deltaX(cJsorg + N(8) + N(9)) + hv(1) * deltaY(cJsorgsup + 1)) / 2
            For l As Integer = 1 To M(1) - 1
                cJdest = cJdest + N(6) + N(7) + N(8) + N(9) + 1
                tn(cJdest) = val(1) * hv(1) * (deltaY(cJsorgsup + l) + deltaY(cJsorgsup + l + 1)) / 2
            Next
            If M(3) = 0 Then
                cJdest = cJdest + N(1) + N(6) + N(7) + N(8) + N(9) + 1
                tn(cJdest) = val(1) * (hv(1) * deltaY(cJsorgsup + M(1)) + ho(1) * deltaX(cJsorg + N(8) + N(9) + 1)) / 2
            Else
                cJdest = cJdest + N(2) + N(6) + N(7) + N(8) + N(9) + 1
                tn(cJdest) = val(1) * (hv(1) * deltaY(cJsorgsup + M(1)) + hv(1) * deltaY(cJsorgsup + M(1) + 1)) / 2
                For l As Integer = 1 To M(3) - 1
                    cJdest = cJdest + N(2) + N(6) + N(7) + N(8) + N(9) + 1
                    tn(cJdest) = val(1) * hv(1) * (deltaY(cJsorgsup + M(1) + l) + deltaY(cJsorgsup + M(1) + l + 1)) / 2
                Next
                cJdest = cJdest + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + 1
                tn(cJdest) = val(1) * (hv(1) * deltaY(cJsorgsup + M(1) + M(3)) + ho(1) * deltaX(cJsorg + N(8) + N(9) + 1)) / 2

            End If
        End If

        'IN ASCISSA
        cJsorg = cJsorg + N(8) + N(9)
        ' The last horizontal run, across N(10) columns, ends in a node that gets half of its
        ' final step only.
        For l As Integer = 1 To N(10) - 1
            cJdest = cJdest + 1
            tn(cJdest) = val(1) * (ho(1) * deltaX(cJsorg + l) + ho(1) * deltaX(cJsorg + l + 1)) / 2
        Next
        cJdest = cJdest + 1
        tn(cJdest) = val(1) * ho(1) * deltaX(cJsorg + N(10)) / 2


        'Parete
        'In ordinata
        If M(4) > 0 Then
            ' Skips over the rows of bands 4 to 6 in whole row lengths, with band 4's last step
            ' taking the wider band-5 length, to reach the node where the val(2) pass begins. No
            ' entries are set in between.
            cJdest = cJdest + (M(4) - 1) * (N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1)
            cJdest = cJdest + (N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1)
        End If
        cJdest = cJdest + (M(5)) * (N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1)
        cJdest = cJdest + (M(6)) * (N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10) + 1)
        'In ascissa verso sinistra
        cJsorg = N(3) + N(4) + N(5) + N(6) + N(8)
        cJsorgsup = M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6)
        ' The val(2) pass first runs left across N(7) + N(9) + N(10) columns, reading deltaX
        ' backwards, and then turns down through bands 7 and 8.
        tn(cJdest) = ho(2) * val(2) * deltaX(cJsorg + N(7) + N(9) + N(10)) / 2
        For l As Integer = N(7) + N(9) + N(10) - 1 To 1 Step -1
            cJdest = cJdest - 1
            tn(cJdest) = ho(2) * val(2) * (deltaX(cJsorg + l) + deltaX(cJsorg + l + 1)) / 2
        Next
        cJdest = cJdest - 1
        ' The left end of that run is a corner: half of the first deltaX in the run with ho(2),
        ' plus half of the next deltaY with hv(2).
        tn(cJdest) = ho(2) * val(2) * deltaX(cJsorg + 1) / 2 + hv(2) * val(2) * deltaY(cJsorgsup + 1) / 2

        'In ascissa verso destra
        If M(7) = 0 Then
            cJdest = cJdest + N(6) + N(7) + N(8) + N(9) + N(10) + 1
        Else
            cJdest = cJdest + N(5) + N(6) + N(7) + N(8) + N(9) + N(10) + 1
        End If
        ' Nodes down bands 7 and 8 get half of each neighbouring deltaY. The loops start at 2
        ' because the first row was set just above.
        tn(cJdest) = hv(2) * val(2) * (deltaY(cJsorgsup + 1) + deltaY(cJsorgsup + 2)) / 2
        For l As Integer = 2 To M(7)
            cJdest = cJdest + N(5) + N(6) + N(8) + 1
            tn(cJdest) = hv(2) * val(2) * (deltaY(cJsorgsup + l) + deltaY(cJsorgsup + l + 1)) / 2
        Next
        If M(7) > 0 Then
            cJdest = cJdest + N(6) + N(8) + 1
            tn(cJdest) = hv(2) * val(2) * (deltaY(cJsorgsup + M(7) + 1) + deltaY(cJsorgsup + M(7) + 2)) / 2
        End If
        For l As Integer = 2 To M(8) - 1
            cJdest = cJdest + N(6) + N(8) + 1
            tn(cJdest) = hv(2) * val(2) * (deltaY(cJsorgsup + M(7) + l) + deltaY(cJsorgsup + M(7) + l + 1)) / 2
        Next
        cJdest = cJdest + N(6) + N(8) + 1
        ' The last node of band 8 takes only half of the final deltaY.
        tn(cJdest) = hv(2) * val(2) * deltaY(cJsorgsup + M(7) + M(8)) / 2


        'COPERTURA
        'In ordinata
        'Discretizzazione normale ed esterno (coperto dalla guaina)
        cJdest = 0
        ' The val(0) pass starts at index 0 with half of deltaY(1) and follows the first node of
        ' each band-0 row.
        tn(cJdest) = hv(0) * val(0) * deltaY(1) / 2
        For l As Integer = 1 To M(0) - 1
            cJdest = cJdest + N(6) + N(7) + 1
            tn(cJdest) = hv(0) * val(0) * (deltaY(l) + deltaY(l + 1)) / 2
        Next
        'Parete
        If M(1) = 0 Then
            If M(2) = 0 Then
                If M(3) = 0 Then
                    cJdest = cJdest + N(1) + N(2) + N(6) + N(7) + 1
                    ' With N(1) + N(2) = 0 there is no sideways run and the node gets two deltaY
                    ' halves. Otherwise it is a corner, and a leftward run follows that ends in
                    ' another corner turning down.
                    If N(1) + N(2) = 0 Then
                        tn(cJdest) = val(0) * hv(0) * (deltaY(M(0)) + deltaY(M(0) + 1)) / 2
                    Else
                        tn(cJdest) = val(0) * (hv(0) * deltaY(M(0)) + ho(0) * deltaX(N(0) + N(1) + N(2))) / 2
                        ' Leftward runs count k down, so deltaX is read from the higher column to
                        ' the lower one.
                        For k As Integer = N(1) + N(2) - 1 To 1 Step -1
                            cJdest = cJdest - 1
                            tn(cJdest) = ho(0) * val(0) * (deltaX(N(0) + k) + deltaX(N(0) + k + 1)) / 2
                        Next
                        cJdest = cJdest - 1
                        tn(cJdest) = val(0) * (ho(0) * deltaX(N(0) + 1) + hv(0) * deltaY(M(0) + 1)) / 2
                    End If

                Else
                    cJdest = cJdest + N(2) + N(6) + N(7) + 1
                    tn(cJdest) = val(0) * (hv(0) * deltaY(M(0)) + ho(0) * deltaX(N(0) + N(1) + N(2))) / 2
                    For k As Integer = N(2) - 1 To 1 Step -1
                        cJdest = cJdest - 1
                        tn(cJdest) = val(0) * ho(0) * (deltaX(N(0) + N(1) + k) + deltaX(N(0) + N(1) + k + 1)) / 2
                    Next
                    cJdest = cJdest - 1
                    tn(cJdest) = val(0) * (ho(0) * deltaX(N(0) + N(1) + 1) + hv(0) * deltaY(M(0) + 1)) / 2

                    For l As Integer = 1 To M(3) - 1
                        cJdest = cJdest + N(2) + N(6) + N(7) + N(8) + N(9) + 1
                        tn(cJdest) = hv(0) * val(0) * (deltaY(M(0) + l) + deltaY(M(0) + l + 1)) / 2
                    Next
                    If N(1) > 0 Then
                        cJdest = cJdest + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + 1
                        tn(cJdest) = val(0) * (hv(0) * deltaY(M(0) + M(3)) + ho(0) * deltaX(N(0) + N(1))) / 2
                        For k As Integer = N(1) - 1 To 1 Step -1
                            cJdest = cJdest - 1
                            tn(cJdest) = ho(0) * val(0) * (deltaX(N(0) + k) + deltaX(N(0) + k + 1)) / 2
                        Next
                        cJdest = cJdest - 1
                        tn(cJdest) = val(0) * (ho(0) * deltaX(N(0) + 1) + hv(0) * deltaY(M(0) + M(3) + 1)) / 2
                    Else
                        cJdest = cJdest + N(2) + N(6) + N(7) + N(8) + N(9) + 1
                        tn(cJdest) = val(0) * (hv(0) * deltaY(M(0) + M(3)) + hv(0) * deltaY(M(0) + M(3) + 1)) / 2
                    End If
                End If
            Else
                cJdest = cJdest + N(2) + N(6) + N(7) + 1
                tn(cJdest) = val(0) * (hv(0) * deltaY(M(0)) + ho(0) * deltaX(N(0) + N(1) + N(2))) / 2
                For k As Integer = N(2) - 1 To 1 Step -1
                    cJdest = cJdest - 1
                    tn(cJdest) = val(0) * ho(0) * (deltaX(N(0) + N(1) + k) + deltaX(N(0) + N(1) + k + 1)) / 2
                Next
                cJdest = cJdest - 1
                tn(cJdest) = val(0) * (ho(0) * deltaX(N(0) + N(1) + 1) + hv(0) * deltaY(M(0) + 1)) / 2

                For l As Integer = 1 To M(2) - 1
                    cJdest = cJdest + N(2) + N(6) + N(7) + 1
                    tn(cJdest) = hv(0) * val(0) * (deltaY(M(0) + l) + deltaY(M(0) + l + 1)) / 2
                Next
                If M(3) = 0 Then
                    If N(1) > 0 Then
                        cJdest = cJdest + N(1) + N(2) + N(6) + N(7) + 1
                        tn(cJdest) = val(0) * (hv(0) * deltaY(M(0) + M(2)) + ho(0) * deltaX(N(0) + N(1))) / 2
                        For k As Integer = N(1) - 1 To 1 Step -1
                            cJdest = cJdest - 1
                            tn(cJdest) = ho(0) * val(0) * (deltaX(N(0) + k) + deltaX(N(0) + k + 1)) / 2
                        Next
                        cJdest = cJdest - 1
                        tn(cJdest) = val(0) * (ho(0) * deltaX(N(0) + 1) + hv(0) * deltaY(M(0) + M(2) + 1)) / 2
                    Else
                        cJdest = cJdest + N(2) + N(6) + N(7) + 1
                        tn(cJdest) = val(0) * (hv(0) * deltaY(M(0) + M(2)) + hv(0) * deltaY(M(0) + M(2) + 1)) / 2
                    End If

                Else
                    cJdest = cJdest + N(2) + N(6) + N(7) + 1
                    tn(cJdest) = val(0) * (hv(0) * deltaY(M(0) + M(2)) + hv(0) * deltaY(M(0) + M(2) + 1)) / 2
                    For l As Integer = 1 To M(3) - 1
                        cJdest = cJdest + N(2) + N(6) + N(7) + N(8) + N(9) + 1
                        tn(cJdest) = hv(0) * val(0) * (deltaY(M(0) + M(2) + l) + deltaY(M(0) + M(2) + l + 1)) / 2
                    Next
                    If N(1) > 0 Then
                        cJdest = cJdest + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + 1
                        tn(cJdest) = val(0) * (hv(0) * deltaY(M(0) + M(2) + M(3)) + ho(0) * deltaX(N(0) + N(1))) / 2
                        For k As Integer = N(1) - 1 To 1 Step -1
                            cJdest = cJdest - 1
                            tn(cJdest) = ho(0) * val(0) * (deltaX(N(0) + k) + deltaX(N(0) + k + 1)) / 2
                        Next
                        cJdest = cJdest - 1
                        tn(cJdest) = val(0) * (ho(0) * deltaX(N(0) + 1) + hv(0) * deltaY(M(0) + M(2) + M(3) + 1)) / 2
                    Else
                        cJdest = cJdest + N(2) + N(6) + N(7) + N(8) + N(9) + 1
                        tn(cJdest) = val(0) * (hv(0) * deltaY(M(0) + M(2) + M(3)) + hv(0) * deltaY(M(0) + M(2) + M(3) + 1)) / 2
                    End If
                End If
            End If
        Else
            cJdest = cJdest + N(6) + N(7) + 1
            tn(cJdest) = val(0) * (hv(0) * deltaY(M(0)) + hv(0) * deltaY(M(0) + 1)) / 2
            For l As Integer = 1 To M(1) - 1
                cJdest = cJdest + N(6) + N(7) + N(8) + N(9) + 1
                tn(cJdest) = hv(0) * val(0) * (deltaY(M(0) + l) + deltaY(M(0) + l + 1)) / 2
            Next
            If M(3) = 0 Then
                If N(1) > 0 Then
                    cJdest = cJdest + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + 1
                    tn(cJdest) = val(0) * (hv(0) * deltaY(M(0) + M(1) + M(2)) + ho(0) * deltaX(N(0) + N(1))) / 2
                    For k As Integer = N(1) - 1 To 1 Step -1
                        cJdest = cJdest - 1
                        tn(cJdest) = ho(0) * val(0) * (deltaX(N(0) + k) + deltaX(N(0) + k + 1)) / 2
                    Next
                    cJdest = cJdest - 1
                    tn(cJdest) = val(0) * (ho(0) * deltaX(N(0) + 1) + hv(0) * deltaY(M(0) + M(1) + M(2) + 1)) / 2
                Else
                    cJdest = cJdest + N(6) + N(7) + N(8) + N(9) + 1
                    tn(cJdest) = val(0) * (hv(0) * deltaY(M(0) + M(1) + M(2)) + hv(0) * deltaY(M(0) + M(1) + M(2) + 1)) / 2
                End If

            Else
                cJdest = cJdest + N(2) + N(6) + N(7) + N(8) + N(9) + 1
                tn(cJdest) = val(0) * (hv(0) * deltaY(M(0) + M(1)) + ho(0) * deltaX(N(0) + N(1) + N(2))) / 2
                For k As Integer = N(2) - 1 To 1 Step -1
                    cJdest = cJdest - 1
                    tn(cJdest) = ho(0) * val(0) * (deltaX(N(0) + N(1) + k) + deltaX(N(0) + N(1) + k + 1)) / 2
                Next
                cJdest = cJdest - 1
                tn(cJdest) = val(0) * (hv(0) * deltaY(M(0) + M(1) + 1) + ho(0) * deltaX(N(0) + N(1) + 1)) / 2

                For l As Integer = 1 To M(3) - 1
                    cJdest = cJdest + N(2) + N(6) + N(7) + N(8) + N(9) + 1
                    tn(cJdest) = hv(0) * val(0) * (deltaY(M(0) + M(1) + l) + deltaY(M(0) + M(1) + l + 1)) / 2
                Next
                If N(1) > 0 Then
                    cJdest = cJdest + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + 1
                    tn(cJdest) = val(0) * (hv(0) * deltaY(M(0) + M(1) + M(2) + M(3)) + ho(0) * deltaX(N(0) + N(1))) / 2
                    For k As Integer = N(1) - 1 To 1 Step -1
                        cJdest = cJdest - 1
                        tn(cJdest) = ho(0) * val(0) * (deltaX(N(0) + k) + deltaX(N(0) + k + 1)) / 2
                    Next
                    cJdest = cJdest - 1
                    tn(cJdest) = val(0) * (ho(0) * deltaX(N(0) + 1) + hv(0) * deltaY(M(0) + M(1) + M(2) + M(3) + 1)) / 2
                Else
                    cJdest = cJdest + N(2) + N(6) + N(7) + N(8) + N(9) + 1
                    tn(cJdest) = val(0) * (hv(0) * deltaY(M(0) + M(1) + M(2) + M(3)) + hv(0) * deltaY(M(0) + M(1) + M(2) + M(3) + 1)) / 2
                End If
            End If
        End If


        ' Band-4 rows come next, then a left run across N(0) columns to column 0, where band 5
        ' begins.
        cJsorgsup = M(0) + M(1) + M(2) + M(3)
        If M(4) > 0 Then
            For l As Integer = 1 To M(4) - 1
                cJdest = cJdest + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1
                tn(cJdest) = hv(0) * val(0) * (deltaY(cJsorgsup + l) + deltaY(cJsorgsup + l + 1)) / 2
            Next
            cJdest = cJdest + N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1
            tn(cJdest) = val(0) * (hv(0) * deltaY(cJsorgsup + M(4)) + ho(0) * deltaX(N(0))) / 2
            For l As Integer = N(0) - 1 To 1 Step -1
                cJdest = cJdest - 1
                tn(cJdest) = ho(0) * val(0) * (deltaX(l) + deltaX(l + 1)) / 2
            Next
            cJdest = cJdest - 1
            tn(cJdest) = val(0) * (ho(0) * deltaX(1) + hv(0) * deltaY(cJsorgsup + M(4) + 1)) / 2
        End If
        cJsorgsup = cJsorgsup + M(4)
        For l As Integer = 1 To M(5) - 1
            cJdest = cJdest + N(0) + N(1) + N(2) + N(6) + N(7) + N(8) + N(9) + N(10) + 1
            tn(cJdest) = hv(0) * val(0) * (deltaY(cJsorgsup + l) + deltaY(cJsorgsup + l + 1)) / 2
        Next
        cJsorgsup = cJsorgsup + M(5)
        ' With N(0) + N(1) + N(2) = 0 the pass goes straight down two rows with no sideways runs.
        ' Otherwise it can run right across N(3), N(4) and N(5) columns at the band-6, band-7 and
        ' band-8 boundaries.
        If (N(0) + N(1) + N(2)) = 0 Then
            cJdest = cJdest + N(6) + N(7) + N(8) + N(9) + N(10) + 1
            tn(cJdest) = hv(0) * val(0) * (deltaY(cJsorgsup) + deltaY(cJsorgsup + 1)) / 2
            cJdest = cJdest + N(6) + N(7) + N(8) + N(9) + N(10) + 1
            tn(cJdest) = hv(0) * val(0) * (deltaY(cJsorgsup + 1) + deltaY(cJsorgsup + 2)) / 2
        Else
            cJdest = cJdest + N(3) + N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10) + 1
            ' This node is a corner only when a rightward run follows; with N(3) + N(4) = 0, both
            ' halves are deltaY.
            If N(3) + N(4) = 0 Then
                tn(cJdest) = val(0) * (hv(0) * deltaY(cJsorgsup) + hv(0) * deltaY(cJsorgsup + 1)) / 2
            Else
                tn(cJdest) = val(0) * (hv(0) * deltaY(cJsorgsup) + ho(0) * deltaX(1)) / 2
            End If
            If M(6) > 0 Then
                For l As Integer = 1 To N(3) - 1
                    cJdest = cJdest + 1
                    tn(cJdest) = val(0) * (ho(0) * deltaX(l) + ho(0) * deltaX(l + 1)) / 2
                Next
                cJdest = cJdest + 1
                tn(cJdest) = val(0) * (ho(0) * deltaX(N(3)) + hv(0) * deltaY(cJsorgsup + 1)) / 2
                For l As Integer = 1 To M(6) - 1
                    cJdest = cJdest + N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10) + 1
                    tn(cJdest) = hv(0) * val(0) * (deltaY(cJsorgsup + l) + deltaY(cJsorgsup + l + 1)) / 2
                Next
                cJdest = cJdest + N(4) + N(5) + N(6) + N(7) + N(8) + N(9) + N(10) + 1
                If N(4) + N(5) = 0 Then
                    tn(cJdest) = val(0) * (hv(0) * deltaY(cJsorgsup + M(6)) + hv(0) * deltaY(cJsorgsup + M(6) + 1)) / 2
                Else
                    tn(cJdest) = val(0) * (hv(0) * deltaY(cJsorgsup + M(6)) + ho(0) * deltaX(N(3) + 1)) / 2
                End If
                cJsorgsup = cJsorgsup + M(6)
            End If

            For l As Integer = 1 To N(4) - 1
                cJdest = cJdest + 1
                tn(cJdest) = val(0) * (ho(0) * deltaX(N(3) + l) + ho(0) * deltaX(N(3) + l + 1)) / 2

            Next
            If N(4) > 0 Then
                cJdest = cJdest + 1
                tn(cJdest) = val(0) * (ho(0) * deltaX(N(3) + N(4)) + hv(0) * deltaY(cJsorgsup + 1)) / 2
            End If
            ' Steps into the row below with the rest of a band-6 row length, and that node gets
            ' two deltaY halves.
            cJdest = cJdest + N(5) + N(6) + N(7) + N(8) + N(9) + N(10) + 1
            tn(cJdest) = val(0) * (hv(0) * deltaY(cJsorgsup + 1) + hv(0) * deltaY(cJsorgsup + 2)) / 2
            If M(7) > 0 Then
                For l As Integer = 2 To M(7) - 1
                    cJdest = cJdest + N(5) + N(6) + N(8) + 1
                    tn(cJdest) = hv(0) * val(0) * (deltaY(cJsorgsup + l) + deltaY(cJsorgsup + l + 1)) / 2
                Next
                cJdest = cJdest + N(5) + N(6) + N(8) + 1
                tn(cJdest) = val(0) * (hv(0) * deltaY(cJsorgsup + M(7)) + ho(0) * deltaX(N(3) + N(4) + 1)) / 2
                For l As Integer = 1 To N(5) - 1
                    cJdest = cJdest + 1
                    tn(cJdest) = val(0) * (ho(0) * deltaX(N(3) + N(4) + l) + ho(0) * deltaX(N(3) + N(4) + l + 1)) / 2
                Next
                cJdest = cJdest + 1
                tn(cJdest) = val(0) * (ho(0) * deltaX(N(3) + N(4) + N(5)) + hv(0) * deltaY(cJsorgsup + M(7) + 1)) / 2
                cJsorgsup = cJsorgsup + M(7)
                cJdest = cJdest + N(6) + N(8) + 1
                tn(cJdest) = val(0) * (hv(0) * deltaY(cJsorgsup + 1) + hv(0) * deltaY(cJsorgsup + 2)) / 2
            End If
        End If

        ' Band-8 rows from the second onward; the first was set above.
        For l As Integer = 2 To M(8) - 1
            cJdest = cJdest + N(6) + N(8) + 1
            tn(cJdest) = hv(0) * val(0) * (deltaY(cJsorgsup + l) + deltaY(cJsorgsup + l + 1)) / 2
        Next
        cJdest = cJdest + N(6) + N(8) + 1
        ' The bottom node of the val(0) pass takes only half of band 8's last deltaY.
        tn(cJdest) = hv(0) * val(0) * deltaY(cJsorgsup + M(8)) / 2

    End Sub
End Class
