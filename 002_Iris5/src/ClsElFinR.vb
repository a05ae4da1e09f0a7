''' <summary>
''' Models a two-dimensional grid of nodes stacked in horizontal bands of rows. The cell counts
''' N(0..4) along x and M(0..5) along y, with the spacings deltaX and deltaY, set the width and left
''' offset of each band's rows. Ridim sizes the spacing, cell and node arrays from those counts.
''' IndToCoord and VtoEF turn node indices and points into positions and cell data. ScriviHsup picks
''' the surface coefficients that ScriviMat and ScriviTn use to fill the matrix and right-hand side.
''' CalcTempSup walks the node values in temp along two boundary surfaces, and CalcPsi turns its
''' sums into flux objects.
''' </summary>
Public Class ClsElFinR
    Inherits ClsElFin2D
    ''' <summary>
    ''' Maps a node index to its (x, y) position. Nodes are numbered row by row from y = 0 upward,
    ''' and left to right within a row. The index first picks the band whose cumulative node count
    ''' it falls below. Integer division by that band's row width then gives the row jj, and the
    ''' remainder gives the column ii. The position is the sum of the first ii x spacings and the
    ''' first jj y spacings, so deltaX and deltaY must already hold the mesh spacing.
    ''' </summary>
    Public Overrides Function IndToCoord(ByVal indice As Integer) As Double()

        '****************************************************************************
        'DIVIDO IL DOMINIO IN 6 AREE ED AD OGNUNA ASSEGNO UNA DIVERSA SPAZIATURA
        'INDICI INCREMENTALI PER elementi nell'ordine
        'I AREA: superiore sinistro
        'II AREA: intermedio sinistro
        'III AREA: centrale
        'IV AREA: superiore destro
        'V AREA: intermedio destro
        'VI AREA: inferiore destro
        'EVENTUALE VII AREA, COINCIDENTE COL SOLO CUORE
        'A CILINDRI CONCENTRICI
        '****************************************************************************
        Dim Area1, Area2, Area3, Area4, Area5 As Integer
        Dim ii, jj As Integer
        Dim SpazI As Integer
        Dim i, j As Double
        Dim Coord(1) As Double
        ' Area1 to Area5 are running node totals at the end of each band: each band adds rows
        ' times nodes per row, and a row of k cells holds k+1 nodes. With N = (1,2,1,1,1) and M =
        ' (2,1,1,1,1,1) they are 8, 13, 19, 33 and 39.
        Area1 = (N(1) + N(2) + 1) * M(0)
        Area2 = Area1 + (N(1) + N(2) + N(3) + 1) * M(1)
        Area3 = Area2 + (N(1) + N(2) + N(3) + N(4) + 1) * M(2)
        ' The full-width band has M(3)+1 node rows because a node row on the line between two
        ' bands is counted in the wider band, and both of its boundary rows are full width.
        Area4 = Area3 + (N(0) + N(1) + N(2) + N(3) + N(4) + 1) * (M(3) + 1)
        Area5 = Area4 + (N(1) + N(2) + N(3) + N(4) + 1) * M(4)
        ' Each branch subtracts the nodes of the lower bands and splits the rest by the row width
        ' SpazI. It shifts the column by N(0) where the band's rows start N(0) columns in from x =
        ' 0, and shifts the row by the node rows below. For index 20 in the example above: it lies
        ' in the full-width band (19 to 32), SpazI = 7, jj = 0, ii = 1, and jj becomes 0 + 2 + 1 +
        ' 1 = 4.
        Select Case indice
            Case 0 To Area1 - 1
                SpazI = N(1) + N(2) + 1
                jj = indice \ SpazI
                ii = indice - jj * SpazI + N(0)
            Case Area1 To Area2 - 1
                SpazI = N(1) + N(2) + N(3) + 1
                jj = (indice - Area1) \ SpazI
                ii = indice - Area1 - jj * SpazI + N(0)
                jj = jj + M(0)
            Case Area2 To Area3 - 1
                SpazI = N(1) + N(2) + N(3) + N(4) + 1
                jj = (indice - Area2) \ SpazI
                ii = indice - Area2 - jj * SpazI + N(0)
                jj = jj + M(0) + M(1)
            Case Area3 To Area4 - 1
                SpazI = N(0) + N(1) + N(2) + N(3) + N(4) + 1
                jj = (indice - Area3) \ SpazI
                ii = indice - Area3 - jj * SpazI
                jj = jj + M(0) + M(1) + M(2)
            Case Area4 To Area5 - 1
                SpazI = N(1) + N(2) + N(3) + N(4) + 1
                jj = (indice - Area4) \ SpazI
                ii = indice - Area4 - jj * SpazI + N(0)
                ' The + 1 accounts for the extra node row of the full-width band below.
                jj = jj + M(0) + M(1) + M(2) + M(3) + 1
            ' Every index from Area5 on lands here, in the narrow top band whose rows hold N(1)+1
            ' nodes starting at column N(0).
            Case Else
                SpazI = N(1) + 1
                jj = (indice - Area5) \ SpazI
                ii = indice - Area5 - jj * SpazI + N(0)
                jj = jj + M(0) + M(1) + M(2) + M(3) + M(4) + 1
        End Select
        ' The x coordinate sums the first ii spacings, so column 0 gives x = 0 and the loop does
        ' not run.
        j = 0.0#
        For a = 1 To ii
            j = j + deltaX(a)
        Next a
        i = 0.0#
        For a = 1 To jj
            i = i + deltaY(a)
        Next a
        ' Coord(0) is x, built in j from the column count ii, and Coord(1) is y, built in i from
        ' the row count jj.
        Coord(0) = j
        Coord(1) = i
        Return Coord

    End Function
    ''' <summary>
    ''' Walks the boundary nodes of two surfaces in order, reading each value from temp. For each
    ''' point it records the value in mTempSup and the distance along the surface in mxsup: row 1
    ''' for the stepped surface on the right of the narrow bands, row 0 for the outline on the left
    ''' and top. Each step adds the trapezoid area of the value to the s arrays and the segment
    ''' length to the l arrays, Par for steps along y and Sol for steps along x. The sums are added
    ''' to, not reset, so the caller must clear them before CalcPsi uses them.
    ''' </summary>
    Protected Overrides Sub CalcTempSup(ByVal cliBint() As Integer, ByRef lPar() As Double, ByRef sPar() As Double, ByRef lSol() As Double, ByRef sSol() As Double)
        Dim ii, jj, i, Dim2 As Integer
        Dim Numpunti As Integer
        ' Numpunti is the larger of the two point counts. Surface 1 has M(0)+N(3)+M(1)+N(4)
        ' points. Surface 0 climbs every band once, crosses the notch of N(0) twice, goes up and
        ' down the narrow band (2*M(5)) and runs along the top.
        Numpunti = M(0) + N(3) + M(1) + N(4)
        If Numpunti < M(0) + M(1) + M(2) + M(3) + M(4) + 2 * M(5) + 2 * N(0) + N(1) + N(2) + N(3) + N(4) Then
            Numpunti = M(0) + M(1) + M(2) + M(3) + M(4) + 2 * M(5) + 2 * N(0) + N(1) + N(2) + N(3) + N(4)
        End If
        ' ReDim discards earlier values, so both arrays are rebuilt on every call.
        ReDim mTempSup(3, Numpunti)
        ReDim mxsup(3, Numpunti)
        i = 0
        ' Dim2 is the node index being read; N(1)+N(2) is the last node of the first row, where
        ' surface 1 starts at distance 0.
        Dim2 = N(1) + N(2)
        'ESAME SUPERFICIE SUPERIORE DELLA REGIONE "PARIETALE"
        mTempSup(1, 0) = temp(Dim2)
        mxsup(1, 0) = 0
        ' When cliBint(1) is 2, the smallest value on surface 1 and its node index are tracked,
        ' starting from this first node.
        If cliBint(1) = 2 Then
            mTempSupIntMin = mTempSup(1, 0)
            mIndTempSupMin = Dim2
        End If
        ' Climbing the right end of the first band: each step adds one row width, N(1)+N(2)+1, to
        ' stay in the same column.
        For ii = 1 To M(0) - 1
            Dim2 = Dim2 + N(1) + N(2) + 1
            mTempSup(1, ii) = temp(Dim2)
            mxsup(1, ii) = mxsup(1, ii - 1) + deltaY(ii)
            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, ii) Then
                    mTempSupIntMin = mTempSup(1, ii)
                    mIndTempSupMin = Dim2
                End If
            End If
            ' Trapezoid rule: the mean of the two end values times the segment length. With values
            ' 18 and 22 over a deltaY of 0.5, this adds 10 to sPar(1) and 0.5 to lPar(1).
            sPar(1) += 0.5 * (mTempSup(1, ii - 1) + mTempSup(1, ii)) * deltaY(ii)
            lPar(1) += deltaY(ii)
        Next ii

        ' Moving up from a row's last node adds the next row's nodes left of the same column, plus
        ' one. That is N(0)+N(1)+N(2)+1 if the next row is full width (both middle bands empty),
        ' else N(1)+N(2)+1. Either way the walk lands on column N(0)+N(1)+N(2).
        If M(1) + M(2) = 0 Then
            Dim2 = Dim2 + N(0) + N(1) + N(2) + 1
        Else
            Dim2 = Dim2 + N(1) + N(2) + 1
        End If
        mTempSup(1, M(0)) = temp(Dim2)
        mxsup(1, M(0)) = mxsup(1, M(0) - 1) + deltaY(M(0))
        If cliBint(1) = 2 Then
            If mTempSupIntMin > mTempSup(1, M(0)) Then
                mTempSupIntMin = mTempSup(1, M(0))
                mIndTempSupMin = Dim2
            End If
        End If
        sPar(1) += 0.5 * (mTempSup(1, M(0) - 1) + mTempSup(1, M(0))) * deltaY(M(0))
        lPar(1) += deltaY(M(0))
        i = i + M(0)
        ' At the top of the step the surface runs along x for N(3) nodes, one index to the right
        ' each; these segments go to the Sol sums.
        For ii = 1 To N(3)
            Dim2 += 1
            mTempSup(1, i + ii) = temp(Dim2)
            mxsup(1, i + ii) = mxsup(1, i + ii - 1) + deltaX(N(0) + N(1) + N(2) + ii)
            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, i + ii) Then
                    mTempSupIntMin = mTempSup(1, i + ii)
                    mIndTempSupMin = Dim2
                End If
            End If
            sSol(1) += 0.5 * (mTempSup(1, i + ii - 1) + mTempSup(1, i + ii)) * deltaX(N(0) + N(1) + N(2) + ii)
            lSol(1) += deltaX(N(0) + N(1) + N(2) + ii)
        Next ii
        ' i is the running position in mTempSup, advanced after each leg so the legs follow one
        ' another.
        i = i + N(3)
        ' Climbing the second band's right end, whose rows hold N(1)+N(2)+N(3)+1 nodes; the last
        ' step is handled below because the next row may be wider.
        For jj = 1 To M(1) - 1
            Dim2 += N(1) + N(2) + N(3) + 1
            mTempSup(1, i + jj) = temp(Dim2)
            mxsup(1, i + jj) = mxsup(1, i + jj - 1) + deltaY(M(0) + jj)
            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, i + jj) Then
                    mTempSupIntMin = mTempSup(1, i + jj)
                    mIndTempSupMin = Dim2
                End If
            End If
            sPar(1) += 0.5 * (mTempSup(1, i + jj - 1) + mTempSup(1, i + jj)) * deltaY(M(0) + jj)
            lPar(1) += deltaY(M(0) + jj)
        Next jj
        ' This step runs only when the second band has rows; otherwise the N(4) leg starts from
        ' the end of the N(3) leg.
        If M(1) > 0 Then
            If M(2) = 0 Then
                ' When the third band is empty the row above is full width, which adds N(0) to the
                ' step.
                Dim2 += N(0) + N(1) + N(2) + N(3) + 1
            Else
                Dim2 += N(1) + N(2) + N(3) + 1
            End If
            mTempSup(1, i + M(1)) = temp(Dim2)
            mxsup(1, i + M(1)) = mxsup(1, i + M(1) - 1) + deltaY(M(0) + M(1))
            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, i + M(1)) Then
                    mTempSupIntMin = mTempSup(1, i + M(1))
                    mIndTempSupMin = Dim2
                End If
            End If
            sPar(1) += 0.5 * (mTempSup(1, i + M(1) - 1) + mTempSup(1, i + M(1))) * deltaY(M(0) + M(1))
            lPar(1) += deltaY(M(0) + M(1))
        End If
        i = i + M(1)
        ' The last leg runs along x for N(4) nodes and ends surface 1.
        For ii = 1 To N(4)
            Dim2 += 1
            mTempSup(1, i + ii) = temp(Dim2)
            mxsup(1, i + ii) = mxsup(1, i + ii - 1) + deltaX(N(0) + N(1) + N(2) + N(3) + ii)
            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, i + ii) Then
                    mTempSupIntMin = mTempSup(1, i + ii)
                    mIndTempSupMin = Dim2
                End If
            End If
            sSol(1) += 0.5 * (mTempSup(1, i + ii - 1) + mTempSup(1, i + ii)) * deltaX(N(0) + N(1) + N(2) + N(3) + ii)
            lSol(1) += deltaX(N(0) + N(1) + N(2) + N(3) + ii)
        Next ii
        'ESAME LATO SUPERIORE
        i = 0
        ' Surface 0 starts at node 0, the left end of the first row, and climbs the left edge of
        ' the bands.
        Dim2 = 0
        mTempSup(0, 0) = temp(Dim2)
        mxsup(0, 0) = 0
        ' When cliBint(0) is 2 the minimum restarts here, so if both flags are 2 the recorded
        ' minimum and index come from surface 0 alone.
        If cliBint(0) = 2 Then
            mTempSupIntMin = mTempSup(0, 0)
            mIndTempSupMin = Dim2
        End If
        For ii = 1 To M(0) - 1
            Dim2 = Dim2 + N(1) + N(2) + 1
            mTempSup(0, ii) = temp(Dim2)
            mxsup(0, ii) = mxsup(0, ii - 1) + deltaY(ii)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i + ii) Then
                    mTempSupIntMin = mTempSup(0, i + ii)
                    mIndTempSupMin = Dim2
                End If
            End If
            sPar(0) += 0.5 * (mTempSup(0, ii - 1) + mTempSup(0, ii)) * deltaY(ii)
            lPar(0) += deltaY(ii)
        Next ii

        ' With N(0) = 0 every row starts at x = 0, so the left edge is a straight climb with no
        ' notch. Moving up one row adds the width of the current row.
        If N(0) = 0 Then
            Dim2 = Dim2 + N(1) + N(2) + 1
            mTempSup(0, M(0)) = temp(Dim2)
            mxsup(0, M(0)) = mxsup(0, M(0) - 1) + deltaY(M(0))
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, M(0)) Then
                    mTempSupIntMin = mTempSup(0, M(0))
                    mIndTempSupMin = Dim2
                End If
            End If
            sPar(0) += 0.5 * (mTempSup(0, M(0) - 1) + mTempSup(0, M(0))) * deltaY(M(0))
            lPar(0) += deltaY(M(0))
            i = M(0)
            For jj = 1 To M(1)
                Dim2 = Dim2 + N(1) + N(2) + N(3) + 1
                mTempSup(0, i + jj) = temp(Dim2)
                mxsup(0, i + jj) = mxsup(0, i + jj - 1) + deltaY(M(0) + jj)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, i + jj) Then
                        mTempSupIntMin = mTempSup(0, i + jj)
                        mIndTempSupMin = Dim2
                    End If
                End If
                sPar(0) += 0.5 * (mTempSup(0, i + jj - 1) + mTempSup(0, i + jj)) * deltaY(M(0) + jj)
                lPar(0) += deltaY(M(0) + jj)
            Next jj
            i = i + M(1)
            For jj = 1 To M(3)
                Dim2 = Dim2 + N(1) + N(2) + N(3) + N(4) + 1
                mTempSup(0, i + jj) = temp(Dim2)
                mxsup(0, i + jj) = mxsup(0, i + jj - 1) + deltaY(M(0) + M(1) + jj)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, i + jj) Then
                        mTempSupIntMin = mTempSup(0, i + jj)
                        mIndTempSupMin = Dim2
                    End If
                End If
                sPar(0) += 0.5 * (mTempSup(0, i + jj - 1) + mTempSup(0, i + jj)) * deltaY(M(0) + M(1) + jj)
                lPar(0) += deltaY(M(0) + M(1) + jj)
            Next jj
            i = i + M(3)
        Else
            ' With N(0) > 0 the first three bands start at column N(0) while the full-width band
            ' starts at 0. The edge therefore runs up to the full-width band, steps left along its
            ' bottom row, climbs it at x = 0, and steps back right along its top row.
            If M(1) + M(2) = 0 Then
                ' From the first node of the current row, adding N(0)+N(1)+N(2)+1 lands on column
                ' N(0) in the bottom full-width row, the corner where the notch begins.
                Dim2 += N(0) + N(1) + N(2) + 1
                mTempSup(0, M(0)) = temp(Dim2)
                mxsup(0, M(0)) = mxsup(0, M(0) - 1) + deltaY(M(0))
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, M(0)) Then
                        mTempSupIntMin = mTempSup(0, M(0))
                        mIndTempSupMin = Dim2
                    End If
                End If
                sPar(0) += 0.5 * (mTempSup(0, M(0) - 1) + mTempSup(0, M(0))) * deltaY(M(0))
                lPar(0) += deltaY(M(0))
                i = i + M(0)
            Else
                Dim2 += N(1) + N(2) + 1
                mTempSup(0, M(0)) = temp(Dim2)
                mxsup(0, M(0)) = mxsup(0, M(0) - 1) + deltaY(M(0))
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, M(0)) Then
                        mTempSupIntMin = mTempSup(0, M(0))
                        mIndTempSupMin = Dim2
                    End If
                End If
                sPar(0) += 0.5 * (mTempSup(0, M(0) - 1) + mTempSup(0, M(0))) * deltaY(M(0))
                lPar(0) += deltaY(M(0))
                i = i + M(0)

                ' The second band is climbed at column N(0). Its last step reaches a full-width
                ' row when the third band is empty (adding N(0) more), or a third-band row
                ' otherwise.
                If M(1) > 0 Then
                    For jj = 1 To M(1) - 1
                        Dim2 += N(1) + N(2) + N(3) + 1
                        mTempSup(0, i + jj) = temp(Dim2)
                        mxsup(0, i + jj) = mxsup(0, i + jj - 1) + deltaY(M(0) + jj)
                        If cliBint(0) = 2 Then
                            If mTempSupIntMin > mTempSup(0, i + jj) Then
                                mTempSupIntMin = mTempSup(0, i + jj)
                                mIndTempSupMin = Dim2
                            End If
                        End If
                        sPar(0) += 0.5 * (mTempSup(0, i + jj - 1) + mTempSup(0, i + jj)) * deltaY(M(0) + jj)
                        lPar(0) += deltaY(M(0) + jj)
                    Next jj
                    If M(2) = 0 Then
                        Dim2 = Dim2 + N(0) + N(1) + N(2) + N(3) + 1
                        mTempSup(0, i + M(1)) = temp(Dim2)
                        mxsup(0, i + M(1)) = mxsup(0, i + M(1) - 1) + deltaY(M(0) + M(1))
                        If cliBint(0) = 2 Then
                            If mTempSupIntMin > mTempSup(0, i + M(1)) Then
                                mTempSupIntMin = mTempSup(0, i + M(1))
                                mIndTempSupMin = Dim2
                            End If
                        End If
                        sPar(0) += 0.5 * (mTempSup(0, i + M(1) - 1) + mTempSup(0, i + M(1))) * deltaY(M(0) + M(1))
                        lPar(0) += deltaY(M(0) + M(1))
                        i = i + M(1)
                    Else
                        Dim2 += N(1) + N(2) + N(3) + 1
                        mTempSup(0, i + M(1)) = temp(Dim2)
                        mxsup(0, i + M(1)) = mxsup(0, i + M(1) - 1) + deltaY(M(0) + M(1))
                        If cliBint(0) = 2 Then
                            If mTempSupIntMin > mTempSup(0, i + M(1)) Then
                                mTempSupIntMin = mTempSup(0, i + M(1))
                                mIndTempSupMin = Dim2
                            End If
                        End If
                        sPar(0) += 0.5 * (mTempSup(0, i + M(1) - 1) + mTempSup(0, i + M(1))) * deltaY(M(0) + M(1))
                        lPar(0) += deltaY(M(0) + M(1))
                        i = i + M(1)

                    End If
                End If
                ' The third band is climbed the same way, and its final step always lands in the
                ' bottom full-width row at column N(0).
                If M(2) > 0 Then
                    For jj = 1 To M(2) - 1
                        Dim2 += N(1) + N(2) + N(3) + N(4) + 1
                        mTempSup(0, i + jj) = temp(Dim2)
                        mxsup(0, i + jj) = mxsup(0, i + jj - 1) + deltaY(M(0) + M(1) + jj)
                        If cliBint(0) = 2 Then
                            If mTempSupIntMin > mTempSup(0, i + jj) Then
                                mTempSupIntMin = mTempSup(0, i + jj)
                                mIndTempSupMin = Dim2
                            End If
                        End If
                        sPar(0) += 0.5 * (mTempSup(0, i + jj - 1) + mTempSup(0, i + jj)) * deltaY(M(0) + M(1) + jj)
                        lPar(0) += deltaY(M(0) + M(1) + jj)
                    Next jj
                    Dim2 = Dim2 + N(0) + N(1) + N(2) + N(3) + N(4) + 1
                    mTempSup(0, i + M(2)) = temp(Dim2)
                    mxsup(0, i + M(2)) = mxsup(0, i + M(2) - 1) + deltaY(M(0) + M(1) + M(2))
                    If cliBint(0) = 2 Then
                        If mTempSupIntMin > mTempSup(0, i + M(2)) Then
                            mTempSupIntMin = mTempSup(0, i + M(2))
                            mIndTempSupMin = Dim2
                        End If
                    End If
                    sPar(0) += 0.5 * (mTempSup(0, i + M(2) - 1) + mTempSup(0, i + M(2))) * deltaY(M(0) + M(1) + M(2))
                    lPar(0) += deltaY(M(0) + M(1) + M(2))
                    i = i + M(2)
                End If
            End If

            ' Stepping left along the bottom full-width row from column N(0) to 0, with spacings
            ' from deltaX(N(0)) down to deltaX(1). These notch segments go to sSol(3) and lSol(3),
            ' kept apart from the other x segments; CalcPsi adds them back to surface 0 with the
            ' same coefficient.
            For ii = 1 To N(0)
                Dim2 = Dim2 - 1
                mTempSup(0, i + ii) = temp(Dim2)
                mxsup(0, i + ii) = mxsup(0, i + ii - 1) + deltaX(N(0) - ii + 1)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, i + ii) Then
                        mTempSupIntMin = mTempSup(0, i + ii)
                        mIndTempSupMin = Dim2
                    End If
                End If
                sSol(3) += 0.5 * (mTempSup(0, i + ii - 1) + mTempSup(0, i + ii)) * deltaX(N(0) - ii + 1)
                lSol(3) += deltaX(N(0) - ii + 1)
            Next ii
            i = i + N(0)
            ' Climbing the full-width band at x = 0: each step adds the full row width
            ' N(0)+...+N(4)+1.
            For jj = 1 To M(3)
                Dim2 = Dim2 + N(0) + N(1) + N(2) + N(3) + N(4) + 1
                mTempSup(0, i + jj) = temp(Dim2)
                mxsup(0, i + jj) = mxsup(0, i + jj - 1) + deltaY(M(0) + M(1) + M(2) + jj)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, i + jj) Then
                        mTempSupIntMin = mTempSup(0, i + jj)
                        mIndTempSupMin = Dim2
                    End If
                End If
                sPar(0) += 0.5 * (mTempSup(0, i + jj - 1) + mTempSup(0, i + jj)) * deltaY(M(0) + M(1) + M(2) + jj)
                lPar(0) += deltaY(M(0) + M(1) + M(2) + jj)
            Next jj
            i = i + M(3)
            ' Stepping back right along the top full-width row to column N(0); these segments also
            ' go to the index-3 Sol sums.
            For ii = 1 To N(0)
                Dim2 += 1
                mTempSup(0, i + ii) = temp(Dim2)
                mxsup(0, i + ii) = mxsup(0, i + ii - 1) + deltaX(ii)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, i + ii) Then
                        mTempSupIntMin = mTempSup(0, i + ii)
                        mIndTempSupMin = Dim2
                    End If
                End If
                sSol(3) += 0.5 * (mTempSup(0, i + ii - 1) + mTempSup(0, i + ii)) * deltaX(ii)
                lSol(3) += deltaX(ii)
            Next ii
            i = i + N(0)
            ' Climbing the band above at column N(0); its rows hold N(1)+...+N(4)+1 nodes.
            For jj = 1 To M(4)
                Dim2 = Dim2 + N(1) + N(2) + N(3) + N(4) + 1
                mTempSup(0, i + jj) = temp(Dim2)
                mxsup(0, i + jj) = mxsup(0, i + jj - 1) + deltaY(M(0) + M(1) + M(2) + M(3) + jj)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, i + jj) Then
                        mTempSupIntMin = mTempSup(0, i + jj)
                        mIndTempSupMin = Dim2
                    End If
                End If
                sPar(0) += 0.5 * (mTempSup(0, i + jj - 1) + mTempSup(0, i + jj)) * deltaY(M(0) + M(1) + M(2) + M(3) + jj)
                lPar(0) += deltaY(M(0) + M(1) + M(2) + M(3) + jj)
            Next jj
            i = i + M(4)
        End If
        ' Without a narrow top band, surface 0 ends by running right along the top row to its last
        ' node, and the method returns here.
        If M(5) = 0 Then
            For ii = 1 To N(1) + N(2) + N(3) + N(4)
                Dim2 += 1
                mTempSup(0, i + ii) = temp(Dim2)
                mxsup(0, i + ii) = mxsup(0, i + ii - 1) + deltaX(N(0) + ii)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, i + ii) Then
                        mTempSupIntMin = mTempSup(0, i + ii)
                        mIndTempSupMin = Dim2
                    End If
                End If
                sSol(0) += 0.5 * (mTempSup(0, i + ii - 1) + mTempSup(0, i + ii)) * deltaX(N(0) + ii)
                lSol(0) += deltaX(N(0) + ii)
            Next ii
            Exit Sub
        End If

        ' With a narrow top band, the surface climbs its left side, crosses its top, goes down its
        ' right side, then runs right along the row below. All vertical steps here go to sPar(3)
        ' and lPar(3). This first step adds the width of the row below, landing on the first node
        ' of the narrow band.
        Dim2 += N(1) + N(2) + N(3) + N(4) + 1
        mTempSup(0, i + 1) = temp(Dim2)
        mxsup(0, i + 1) = mxsup(0, i) + deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + 1)
        If cliBint(0) = 2 Then
            If mTempSupIntMin > mTempSup(0, i + 1) Then
                mTempSupIntMin = mTempSup(0, i + 1)
                mIndTempSupMin = Dim2
            End If
        End If
        sPar(3) += 0.5 * (mTempSup(0, i) + mTempSup(0, i + 1)) * deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + 1)
        lPar(3) += deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + 1)
        ' Each narrow row has N(1)+1 nodes, so the same column is N(1)+1 indices up.
        For jj = 2 To M(5)
            Dim2 += N(1) + 1
            mTempSup(0, i + jj) = temp(Dim2)
            mxsup(0, i + jj) = mxsup(0, i + jj - 1) + deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + jj)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i + jj) Then
                    mTempSupIntMin = mTempSup(0, i + jj)
                    mIndTempSupMin = Dim2
                End If
            End If
            sPar(3) += 0.5 * (mTempSup(0, i + jj - 1) + mTempSup(0, i + jj)) * deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + jj)
            lPar(3) += deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + jj)
        Next jj
        i = i + M(5)
        For ii = 1 To N(1)
            Dim2 += 1
            mTempSup(0, i + ii) = temp(Dim2)
            mxsup(0, i + ii) = mxsup(0, i + ii - 1) + deltaX(N(0) + ii)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i + ii) Then
                    mTempSupIntMin = mTempSup(0, i + ii)
                    mIndTempSupMin = Dim2
                End If
            End If
            sSol(0) += 0.5 * (mTempSup(0, i + ii - 1) + mTempSup(0, i + ii)) * deltaX(N(0) + ii)
            lSol(0) += deltaX(N(0) + ii)
        Next ii
        i = i + N(1)
        ' Going down the right side subtracts the narrow row width. Spacings are read from the top
        ' row down, so distances in mxsup keep growing along the path.
        For jj = 1 To M(5) - 1
            Dim2 = Dim2 - (N(1) + 1)
            mTempSup(0, i + jj) = temp(Dim2)
            mxsup(0, i + jj) = mxsup(0, i + jj - 1) + deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + M(5) - jj + 1)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i + jj) Then
                    mTempSupIntMin = mTempSup(0, i + jj)
                    mIndTempSupMin = Dim2
                End If
            End If
            sPar(3) += 0.5 * (mTempSup(0, i + jj - 1) + mTempSup(0, i + jj)) * deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + M(5) - jj + 1)
            lPar(3) += deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + M(5) - jj + 1)
        Next jj
        ' The last step down re-enters the top row of the wider band at column N(0)+N(1), using
        ' the first spacing of the narrow band.
        Dim2 = Dim2 - (N(1) + N(2) + N(3) + N(4) + 1)
        mTempSup(0, i + M(5)) = temp(Dim2)
        mxsup(0, i + M(5)) = mxsup(0, i + M(5) - 1) + deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + 1)
        If cliBint(0) = 2 Then
            If mTempSupIntMin > mTempSup(0, i + M(5)) Then
                mTempSupIntMin = mTempSup(0, i + M(5))
                mIndTempSupMin = Dim2
            End If
        End If
        sPar(3) += 0.5 * (mTempSup(0, i + M(5) - 1) + mTempSup(0, i + M(5))) * deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + 1)
        lPar(3) += deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + 1)
        i = i + M(5)
        ' The walk ends with the remaining N(2)+N(3)+N(4) segments of that row.
        For ii = 1 To N(2) + N(3) + N(4)
            Dim2 += 1
            mTempSup(0, i + ii) = temp(Dim2)
            mxsup(0, i + ii) = mxsup(0, i + ii - 1) + deltaX(N(0) + N(1) + ii)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i + ii) Then
                    mTempSupIntMin = mTempSup(0, i + ii)
                    mIndTempSupMin = Dim2
                End If
            End If
            sSol(0) += 0.5 * (mTempSup(0, i + ii - 1) + mTempSup(0, i + ii)) * deltaX(N(0) + N(1) + ii)
            lSol(0) += deltaX(N(0) + N(1) + ii)
        Next ii

    End Sub

    ''' <summary>
    ''' Turns the sums from CalcTempSup into flux objects. For each part, h times (fluid value times
    ''' length minus the integral of the surface value) equals h times the integral of their
    ''' difference. For example, with cliTemp(1) = 20, lpar(1) = 2, spar(1) = 36 and hV(1) = 8,
    ''' psiint1(1) = (40 - 36) * 8 = 32. hV weighs the Par parts and hO the Sol parts, as set by
    ''' ScriviHsup.
    ''' </summary>
    Protected Overrides Sub CalcPsi(ByVal cliTemp() As Double, ByVal cliBint() As Integer, ByVal Upar As Double, ByVal Usol As Double, ByVal Upar2 As Double, ByVal Usol2 As Double, ByVal lpar() As Double, ByVal spar() As Double, ByVal lsol() As Double, ByVal ssol() As Double)
        Dim psiint1(3), psiint2(3) As Double
        psiint1(1) = (cliTemp(1) * lpar(1) - spar(1)) * hV(1)
        psiint2(1) = (cliTemp(1) * lsol(1) - ssol(1)) * hO(1)
        psiint1(0) = (cliTemp(0) * lpar(0) - spar(0)) * hV(0)
        psiint2(0) = (cliTemp(0) * lsol(0) - ssol(0)) * hO(0)
        ' The index-3 parts lie on surface 0, so they use cliTemp(0) and its coefficients and are
        ' added to the index-0 parts below.
        psiint1(3) = (cliTemp(0) * lpar(3) - spar(3)) * hV(0)
        psiint2(3) = (cliTemp(0) * lsol(3) - ssol(3)) * hO(0)
        ' cliBint(0) = 2 makes surface 0 the inner side (FlInt) and surface 1 the outer side
        ' (FlEst); otherwise the roles swap. In both cases the value difference is inner minus
        ' outer, and the outer side's psi is negated.
        If cliBint(0) = 2 Then
            FlEst1 = New ClsFlusso(cliTemp(0) - cliTemp(1), -psiint1(1), lpar(1), Upar, 1, 0, 0)
            FlEst2 = New ClsFlusso(cliTemp(0) - cliTemp(1), -psiint2(1), lsol(1), Usol, 1, 0, 0)
            FlInt1 = New ClsFlusso(cliTemp(0) - cliTemp(1), psiint1(0) + psiint1(3), lpar(0), Upar, 1, 0, 0)
            FlInt2 = New ClsFlusso(cliTemp(0) - cliTemp(1), psiint2(0) + psiint2(3), lsol(0), Usol, 1, 0, 0)
        Else
            FlInt1 = New ClsFlusso(cliTemp(1) - cliTemp(0), psiint1(1), lpar(1), Upar, 1, 0, 0)
            FlInt2 = New ClsFlusso(cliTemp(1) - cliTemp(0), psiint2(1), lsol(1), Usol, 1, 0, 0)
            FlEst1 = New ClsFlusso(cliTemp(1) - cliTemp(0), -psiint1(0) - psiint1(3), lpar(0), Upar, 1, 0, 0)
            FlEst2 = New ClsFlusso(cliTemp(1) - cliTemp(0), -psiint2(0) - psiint2(3), lsol(0), Usol, 1, 0, 0)

        End If
    End Sub
    ''' <summary>
    ''' Rebuilds mSpessX for five x bands and mSpessY and mSpessY1 for six y bands, then calls the
    ''' overload once per direction with upper indices 4 and 5, matching those sizes. It then shifts
    ''' some mSpessY1 entries by one row spacing. VtoEF uses mSpessY1 as the edge of the single cell
    ''' row where node rows change width, so each shift must match the band tests there.
    ''' </summary>
    Protected Overrides Sub CalcSpess()
        ReDim mSpessX(4)
        ReDim mSpessY(5)
        ReDim mSpessY1(5)
        CalcSpess(0, 0, 4, 0)
        CalcSpess(1, 0, 5, 0)
        'sottrae gli abbassamenti di livello
        If M(1) + M(2) = 0 Then
            ' With both middle bands empty, the first band's last cell row borders the full-width
            ' band, so that edge moves down by deltaY(M(0)).
            mSpessY1(0) -= deltaY(M(0))
        End If

        ' The band whose top borders the full-width band gets the same one-row shift: the second
        ' band if the third is empty, else the third.
        If M(2) = 0 Then
            mSpessY1(1) -= deltaY(M(0) + M(1))
        Else
            mSpessY1(2) -= deltaY(M(0) + M(1) + M(2))
        End If

        ' With a narrow top band, mSpessY1(4) moves up by the first narrow row spacing, marking
        ' the single row where the node rows narrow.
        If M(5) > 0 Then
            mSpessY1(4) += deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + 1)
        End If

    End Sub

    ''' <summary>
    ''' Finds the cell holding point (x, y), fills a StrVettToMat for it, and passes it to
    ''' ScriviVett with bTipo. The y band is picked against mSpessY and mSpessY1, so CalcSpess must
    ''' run first. nLargh is the cell count across the band, b0 and b1 are the cells and nodes in
    ''' all rows below its first cell row, and XtoJ supplies the index, start and spacing on each
    ''' axis.
    ''' </summary>
    Public Overrides Function VtoEF(ByVal x As Double, ByVal y As Double, ByVal bTipo As Byte) As StrVettToMat

        Dim vetto As StrVettToMat
        Dim SpJ() As Double
        ReDim SpJ(2)
        ' te is allocated as a 3 by 3 array before any case runs.
        ReDim vetto.te(2, 2)
        ' Select Case takes the first matching range, so a y exactly on a band edge goes to the
        ' lower band. A y outside every range matches nothing, and the vector goes out with only
        ' te set.
        Select Case y
            ' No b0 or b1 is set in the first band, so they keep their default zero: no rows lie
            ' below it.
            Case 0 To mSpessY1(0)
                vetto.nLargh = N(1) + N(2)
                SpJ = XtoJ(x, mSpessX(0), N(1) + N(2), N(0), deltaX)
                vetto.j = SpJ(0)
                vetto.x0 = SpJ(1)
                vetto.dx = SpJ(2)
                SpJ = XtoJ(y, 0, M(0), 0, deltaY)
                vetto.i = SpJ(0)
                vetto.y0 = SpJ(1)
                vetto.dy = SpJ(2)
            ' The last cell row of the first band, which reaches a wider node row above; y is
            ' counted from mSpessY1(0) with row offset M(0)-1.
            Case mSpessY1(0) To mSpessY(0)
                vetto.nLargh = N(0) + N(1) + N(2)
                ' With N = (1,2,1,1,1) and M(0) = 2, b0 = 3 * 1 = 3 cells and b1 = 4 * 1 = 4 nodes
                ' lie below this row.
                vetto.b0 = (N(1) + N(2)) * (M(0) - 1)
                vetto.b1 = (N(1) + N(2) + 1) * (M(0) - 1)
                SpJ = XtoJ(x, mSpessX(0), N(1) + N(2), N(0), deltaX)
                vetto.j = SpJ(0)
                vetto.x0 = SpJ(1)
                vetto.dx = SpJ(2)
                SpJ = XtoJ(y, mSpessY1(0), M(0), M(0) - 1, deltaY)
                vetto.i = SpJ(0)
                vetto.y0 = SpJ(1)
                vetto.dy = SpJ(2)
            Case mSpessY(0) To mSpessY1(1)
                vetto.nLargh = N(1) + N(2) + N(3)
                vetto.b0 = (N(1) + N(2)) * M(0)
                vetto.b1 = (N(1) + N(2) + 1) * M(0)
                SpJ = XtoJ(x, mSpessX(0), N(1) + N(2) + N(3), N(0), deltaX)
                vetto.j = SpJ(0)
                vetto.x0 = SpJ(1)
                vetto.dx = SpJ(2)
                SpJ = XtoJ(y, mSpessY(0), M(1), M(0), deltaY)
                vetto.i = SpJ(0)
                vetto.y0 = SpJ(1)
                vetto.dy = SpJ(2)
            Case mSpessY1(1) To mSpessY(1)
                vetto.nLargh = N(0) + N(1) + N(2) + N(3)
                vetto.b0 = (N(1) + N(2)) * M(0) + (N(1) + N(2) + N(3)) * (M(1) - 1)
                vetto.b1 = (N(1) + N(2) + 1) * M(0) + (N(1) + N(2) + N(3) + 1) * (M(1) - 1)
                SpJ = XtoJ(x, mSpessX(0), N(1) + N(2) + N(3), N(0), deltaX)
                vetto.j = SpJ(0)
                vetto.x0 = SpJ(1)
                vetto.dx = SpJ(2)
                SpJ = XtoJ(y, mSpessY1(1), M(1), M(0) + M(1) - 1, deltaY)
                vetto.i = SpJ(0)
                vetto.y0 = SpJ(1)
                vetto.dy = SpJ(2)
            Case mSpessY(1) To mSpessY1(2)
                vetto.nLargh = N(1) + N(2) + N(3) + N(4)
                vetto.b0 = (N(1) + N(2)) * M(0) + (N(1) + N(2) + N(3)) * M(1)
                vetto.b1 = (N(1) + N(2) + 1) * M(0) + (N(1) + N(2) + N(3) + 1) * M(1)
                SpJ = XtoJ(x, mSpessX(0), N(1) + N(2) + N(3) + N(4), N(0), deltaX)
                vetto.j = SpJ(0)
                vetto.x0 = SpJ(1)
                vetto.dx = SpJ(2)
                SpJ = XtoJ(y, mSpessY(1), M(2), M(0) + M(1), deltaY)
                vetto.i = SpJ(0)
                vetto.y0 = SpJ(1)
                vetto.dy = SpJ(2)
            Case mSpessY1(2) To mSpessY(2)
                vetto.nLargh = N(0) + N(1) + N(2) + N(3) + N(4)
                vetto.b0 = (N(1) + N(2)) * M(0) + (N(1) + N(2) + N(3)) * M(1) + (N(1) + N(2) + N(3) + N(4)) * (M(2) - 1)
                vetto.b1 = (N(1) + N(2) + 1) * M(0) + (N(1) + N(2) + N(3) + 1) * M(1) + (N(1) + N(2) + N(3) + N(4) + 1) * (M(2) - 1)
                SpJ = XtoJ(x, mSpessX(0), N(1) + N(2) + N(3) + N(4), N(0), deltaX)
                vetto.j = SpJ(0)
                vetto.x0 = SpJ(1)
                vetto.dx = SpJ(2)
                SpJ = XtoJ(y, mSpessY1(2), M(2), M(0) + M(1) + M(2) - 1, deltaY)
                vetto.i = SpJ(0)
                vetto.y0 = SpJ(1)
                vetto.dy = SpJ(2)
            ' The full-width band is the only one whose x is measured from 0 with no N(0) offset.
            Case mSpessY(2) To mSpessY(3)
                vetto.nLargh = N(0) + N(1) + N(2) + N(3) + N(4)
                vetto.b0 = (N(1) + N(2)) * M(0) + (N(1) + N(2) + N(3)) * M(1) + (N(1) + N(2) + N(3) + N(4)) * M(2)
                vetto.b1 = (N(1) + N(2) + 1) * M(0) + (N(1) + N(2) + N(3) + 1) * M(1) + (N(1) + N(2) + N(3) + N(4) + 1) * M(2)
                SpJ = XtoJ(x, 0, N(0) + N(1) + N(2) + N(3) + N(4), 0, deltaX)
                vetto.j = SpJ(0)
                vetto.x0 = SpJ(1)
                vetto.dx = SpJ(2)
                SpJ = XtoJ(y, mSpessY(2), M(3), M(0) + M(1) + M(2), deltaY)
                vetto.i = SpJ(0)
                vetto.y0 = SpJ(1)
                vetto.dy = SpJ(2)
            ' b1 adds N(0) to the nodes of the lower M(3) full-width rows, pointing at column N(0)
            ' of the top full-width row, where this band's cells start.
            Case mSpessY(3) To mSpessY(4)
                vetto.nLargh = N(1) + N(2) + N(3) + N(4)
                vetto.b0 = (N(1) + N(2)) * M(0) + (N(1) + N(2) + N(3)) * M(1) + (N(1) + N(2) + N(3) + N(4)) * M(2) + (N(0) + N(1) + N(2) + N(3) + N(4)) * M(3)
                vetto.b1 = (N(1) + N(2) + 1) * M(0) + (N(1) + N(2) + N(3) + 1) * M(1) + (N(1) + N(2) + N(3) + N(4) + 1) * M(2) + (N(0) + N(1) + N(2) + N(3) + N(4) + 1) * M(3) + N(0)
                SpJ = XtoJ(x, mSpessX(0), N(1) + N(2) + N(3) + N(4), N(0), deltaX)
                vetto.j = SpJ(0)
                vetto.x0 = SpJ(1)
                vetto.dx = SpJ(2)
                SpJ = XtoJ(y, mSpessY(3), M(4), M(0) + M(1) + M(2) + M(3), deltaY)
                vetto.i = SpJ(0)
                vetto.y0 = SpJ(1)
                vetto.dy = SpJ(2)
            ' The single cell row between the fifth band's top and mSpessY1(4), where node rows
            ' narrow to N(1)+1; x is mapped over N(1) cells and y over one row.
            Case mSpessY(4) To mSpessY1(4)
                vetto.nLargh = N(1) + N(2) + N(3) + N(4)
                vetto.b0 = (N(1) + N(2)) * M(0) + (N(1) + N(2) + N(3)) * M(1) + (N(1) + N(2) + N(3) + N(4)) * M(2) + (N(0) + N(1) + N(2) + N(3) + N(4)) * M(3) + (N(1) + N(2) + N(3) + N(4)) * M(4)
                vetto.b1 = (N(1) + N(2) + 1) * M(0) + (N(1) + N(2) + N(3) + 1) * M(1) + (N(1) + N(2) + N(3) + N(4) + 1) * M(2) + (N(0) + N(1) + N(2) + N(3) + N(4) + 1) * (M(3) + 1) + (N(1) + N(2) + N(3) + N(4) + 1) * (M(4) - 1)
                SpJ = XtoJ(x, mSpessX(0), N(1), N(0), deltaX)
                vetto.j = SpJ(0)
                vetto.x0 = SpJ(1)
                vetto.dx = SpJ(2)
                SpJ = XtoJ(y, mSpessY(4), 1, M(0) + M(1) + M(2) + M(3) + M(4), deltaY)
                vetto.i = SpJ(0)
                vetto.y0 = SpJ(1)
                vetto.dy = SpJ(2)
            ' Cells of the narrow top band, M(5) rows of N(1) cells, with y counted from
            ' mSpessY(4).
            Case mSpessY1(4) To mSpessY(5)
                vetto.nLargh = N(1)
                vetto.b0 = (N(1) + N(2)) * M(0) + (N(1) + N(2) + N(3)) * M(1) + (N(1) + N(2) + N(3) + N(4)) * M(2) + (N(0) + N(1) + N(2) + N(3) + N(4)) * M(3) + (N(1) + N(2) + N(3) + N(4)) * M(4)
                vetto.b1 = (N(1) + N(2) + 1) * M(0) + (N(1) + N(2) + N(3) + 1) * M(1) + (N(1) + N(2) + N(3) + N(4) + 1) * M(2) + (N(0) + N(1) + N(2) + N(3) + N(4) + 1) * (M(3) + 1) + (N(1) + N(2) + N(3) + N(4) + 1) * M(4) - (N(1) + 1)
                SpJ = XtoJ(x, mSpessX(0), N(1), N(0), deltaX)
                vetto.j = SpJ(0)
                vetto.x0 = SpJ(1)
                vetto.dx = SpJ(2)
                SpJ = XtoJ(y, mSpessY(4), M(5), M(0) + M(1) + M(2) + M(3) + M(4), deltaY)
                vetto.i = SpJ(0)
                vetto.y0 = SpJ(1)
                vetto.dy = SpJ(2)
        End Select
        ' ScriviVett is called with the vector as filled above, whichever branch ran.
        ScriviVett(vetto, bTipo)
        Return vetto
    End Function

    ''' <summary>
    ''' Sizes the arrays from the current N and M. deltaX and deltaY get one slot per cell along
    ''' each axis plus slot 0, and lambda and mu1 one slot per cell plus one. mNmat is set to the
    ''' node count that ScriviTn uses, so this must run again whenever N or M change.
    ''' </summary>
    Public Overrides Sub Ridim()
        ReDim deltaX(N(0) + N(1) + N(2) + N(3) + N(4))
        ReDim deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + M(5))
        Dim nn As Integer
        ' nn counts cells band by band, rows times cells per row. With N = (1,2,1,1,1) and M =
        ' (2,1,1,1,1,1) it is 6 + 4 + 5 + 6 + 5 + 2 = 28.
        nn = M(0) * (N(1) + N(2))
        nn = nn + M(1) * (N(1) + N(2) + N(3))
        nn = nn + M(2) * (N(1) + N(2) + N(3) + N(4))
        nn = nn + M(3) * (N(0) + N(1) + N(2) + N(3) + N(4))
        nn = nn + M(4) * (N(1) + N(2) + N(3) + N(4))
        nn = nn + M(5) * N(1)
        ReDim lambda(nn)
        ReDim mu1(nn)
        ' mNmat counts nodes the same way, with one more node per row and M(3)+1 rows for the
        ' full-width band. The example gives 8 + 5 + 6 + 14 + 6 + 3 = 42, matching Area5 = 39 plus
        ' one narrow row of 3 nodes in IndToCoord.
        mNmat = M(0) * (N(1) + N(2) + 1)
        mNmat += +M(1) * (N(1) + N(2) + N(3) + 1)
        mNmat += +M(2) * (N(1) + N(2) + N(3) + N(4) + 1)
        mNmat += (M(3) + 1) * (N(0) + N(1) + N(2) + N(3) + N(4) + 1)
        mNmat += +M(4) * (N(1) + N(2) + N(3) + N(4) + 1)
        mNmat += +M(5) * (N(1) + 1)
    End Sub
    ''' <summary>
    ''' Chooses the coefficients for each surface: hV for segments along y and hO for segments along
    ''' x, index 0 for surface 0 and 1 for surface 1. With btipo = 1, entries 0 to 3 all become hP
    ''' and the flags and values are ignored.
    ''' </summary>
    Protected Overrides Sub ScriviHsup(ByVal Bint() As Integer, ByVal val() As Double, ByVal btipo As Byte)
        If btipo = 1 Then
            For ii = 0 To 3
                hV(ii) = hP
                hO(ii) = hP
            Next ii
            Exit Sub
        End If
        ' A flag of 0 gives the surface he in both directions; any other flag gives hiV along y
        ' and either hiOa or hiOb along x.
        If Bint(0) = 0 Then
            hV(0) = he
            hO(0) = he
        Else
            hV(0) = hiV
            ' Surface 0 takes hiOa only when val(0) is strictly below val(1), while surface 1 also
            ' takes it on equality. So equal values give surface 0 hiOb and surface 1 hiOa.
            If val(0) < val(1) Then
                hO(0) = hiOa
            Else
                hO(0) = hiOb
            End If
        End If
        If Bint(1) = 0 Then
            hV(1) = he
            hO(1) = he
        Else
            hV(1) = hiV
            If val(0) <= val(1) Then
                hO(1) = hiOa
            Else
                hO(1) = hiOb
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the system matrix by calling the base-class row helpers from y = 0 upward. Each call
    ''' covers a row or run of rows and passes its counts, starting row, offsets and the
    ''' coefficients of the surfaces it touches. bBoundr and bBoundc are running counts of cells and
    ''' nodes before the current row, the same quantities as b0 and b1 in VtoEF. ScriviHsup must
    ''' have set hV and hO first.
    ''' </summary>
    Protected Overrides Sub ScriviMat(ByVal bTipo As Byte)
        Dim bBoundr, bBoundc As Integer
        ' The first row, then rows 1 to M(0)-2 of the first band, all start at offset 0.
        ScriviMatSotto(N(1) + N(2), N(0), 0, 0, 0, 0, hV(0), hV(1), bTipo)
        ScriviMatInt(1, M(0) - 2, N(1) + N(2), N(1) + N(2), N(1) + N(2), N(0), 0, 0, 0, hV(0), hV(1), bTipo)
        ' Four layouts for the first three bands: both middle bands empty, only the second empty,
        ' only the third empty, or neither.
        If M(1) + M(2) = 0 Then
            ScriviMatInt(M(0) - 1, M(0) - 1, N(1) + N(2), N(1) + N(2), N(0) + N(1) + N(2), N(0), 0, 0, 0, hV(0), hV(1), bTipo)
            ' Before a row with N(0) more nodes on the left, both offsets are shifted back by
            ' N(0), and the sums after the call undo this. With N = (1,2,1,1,1) and M(0) = 2,
            ' bBoundr goes 3 - 1 = 2, then 2 + 4 = 6 = 2 * 3 cells. bBoundc goes 4 - 1 = 3, then 3
            ' + 5 = 8 = 2 * 4 nodes.
            bBoundr = (M(0) - 1) * (N(1) + N(2)) - N(0)
            bBoundc = (M(0) - 1) * (N(1) + N(2) + 1) - N(0)
            ' With N(0) = 0 there is no notch, so the transition row needs only the single-step
            ' helper.
            If N(0) = 0 Then
                ScriviMatIntSotto(N(1) + N(2), N(3) + N(4), 0, M(0) - 1, bBoundc, bBoundr, hO(1), hV(0), hV(1), 0, bTipo)
            Else
                ScriviMatSottoIntSotto(N(0), N(1) + N(2), N(3) + N(4), 0, M(0) - 1, bBoundc, bBoundr, hO(0), hV(0), hV(0), hO(1), hV(1), 0, bTipo)
            End If
            bBoundr = bBoundr + (N(0) + N(1) + N(2))
            bBoundc = bBoundc + (N(0) + N(1) + N(2) + 1)
        ElseIf M(1) = 0 Then
            ScriviMatInt(M(0) - 1, M(0) - 1, N(1) + N(2), N(1) + N(2), N(1) + N(2), N(0), 0, 0, 0, hV(0), hV(1), bTipo)
            bBoundr = (M(0) - 1) * (N(1) + N(2))
            bBoundc = (M(0) - 1) * (N(1) + N(2) + 1)
            ScriviMatIntSotto(N(1) + N(2), N(3) + N(4), N(0), M(0) - 1, bBoundc, bBoundr, hO(1), hV(0), hV(1), 0, bTipo)
            bBoundr = bBoundr + (N(1) + N(2))
            bBoundc = bBoundc + (N(1) + N(2) + 1)
            ScriviMatInt(1, M(2) - 2, N(1) + N(2) + N(3) + N(4), N(1) + N(2) + N(3) + N(4), N(1) + N(2) + N(3) + N(4), N(0), M(0), bBoundc, bBoundr, hV(0), 0, bTipo)
            If M(2) > 1 Then
                ScriviMatInt(M(2) - 1, M(2) - 1, N(1) + N(2) + N(3) + N(4), N(1) + N(2) + N(3) + N(4), N(0) + N(1) + N(2) + N(3) + N(4), N(0), M(0), bBoundc, bBoundr, hV(0), 0, bTipo)
            End If
            bBoundr = bBoundr + ((M(2) - 1) * (N(1) + N(2) + N(3) + N(4)) - N(0))
            bBoundc = bBoundc + ((M(2) - 1) * (N(1) + N(2) + N(3) + N(4) + 1) - N(0))
            ScriviMatSottoInt(N(0), N(1) + N(2) + N(3) + N(4), 0, M(0) + M(2) - 1, bBoundc, bBoundr, hO(0), hV(0), hV(0), 0, bTipo)
            bBoundr = bBoundr + (N(0) + N(1) + N(2) + N(3) + N(4))
            bBoundc = bBoundc + (N(0) + N(1) + N(2) + N(3) + N(4) + 1)
        ElseIf M(2) = 0 Then
            ScriviMatInt(M(0) - 1, M(0) - 1, N(1) + N(2), N(1) + N(2), N(1) + N(2), N(0), 0, 0, 0, hV(0), hV(1), bTipo)
            bBoundr = (M(0) - 1) * (N(1) + N(2))
            bBoundc = (M(0) - 1) * (N(1) + N(2) + 1)
            ScriviMatIntSotto(N(1) + N(2), N(3), N(0), M(0) - 1, bBoundc, bBoundr, hO(1), hV(0), hV(1), hV(1), bTipo)
            bBoundr = bBoundr + (N(1) + N(2))
            bBoundc = bBoundc + (N(1) + N(2) + 1)
            ScriviMatInt(1, M(1) - 2, N(1) + N(2) + N(3), N(1) + N(2) + N(3), N(1) + N(2) + N(3), N(0), M(0), bBoundc, bBoundr, hV(0), hV(1), bTipo)
            If M(1) > 1 Then
                ScriviMatInt(M(1) - 1, M(1) - 1, N(1) + N(2) + N(3), N(1) + N(2) + N(3), N(0) + N(1) + N(2) + N(3), N(0), M(0), bBoundc, bBoundr, hV(0), hV(1), bTipo)
            End If
            bBoundr = bBoundr + ((M(1) - 1) * (N(1) + N(2) + N(3)) - N(0))
            bBoundc = bBoundc + ((M(1) - 1) * (N(1) + N(2) + N(3) + 1) - N(0))
            If N(0) = 0 Then
                ScriviMatIntSotto(N(1) + N(2) + N(3), N(4), 0, M(0) + M(1) - 1, bBoundc, bBoundr, hO(1), hV(0), hV(1), 0, bTipo)
            Else
                ScriviMatSottoIntSotto(N(0), N(1) + N(2) + N(3), N(4), 0, M(0) + M(1) - 1, bBoundc, bBoundr, hO(0), hV(0), hV(0), hO(1), hV(1), 0, bTipo)
            End If
            bBoundc = bBoundc + (N(0) + N(1) + N(2) + N(3) + 1)
            bBoundr = bBoundr + (N(0) + N(1) + N(2) + N(3))
        Else
            ScriviMatInt(M(0) - 1, M(0) - 1, N(1) + N(2), N(1) + N(2), N(1) + N(2), N(0), 0, 0, 0, hV(0), hV(1), bTipo)
            bBoundr = (M(0) - 1) * (N(1) + N(2))
            bBoundc = (M(0) - 1) * (N(1) + N(2) + 1)
            ScriviMatIntSotto(N(1) + N(2), N(3), N(0), M(0) - 1, bBoundc, bBoundr, hO(1), hV(0), hV(1), hV(1), bTipo)
            bBoundr = bBoundr + (N(1) + N(2))
            bBoundc = bBoundc + (N(1) + N(2) + 1)
            ScriviMatInt(1, M(1) - 1, N(1) + N(2) + N(3), N(1) + N(2) + N(3), N(1) + N(2) + N(3), N(0), M(0), bBoundc, bBoundr, hV(0), hV(1), bTipo)
            bBoundc = bBoundc + (M(1) - 1) * (N(1) + N(2) + N(3) + 1)
            bBoundr = bBoundr + (M(1) - 1) * (N(1) + N(2) + N(3))
            ScriviMatIntSotto(N(1) + N(2) + N(3), N(4), N(0), M(0) + M(1) - 1, bBoundc, bBoundr, hO(1), hV(0), hV(1), 0, bTipo)
            bBoundc = bBoundc + (N(1) + N(2) + N(3) + 1)
            bBoundr = bBoundr + (N(1) + N(2) + N(3))
            ScriviMatInt(1, M(2) - 2, N(1) + N(2) + N(3) + N(4), N(1) + N(2) + N(3) + N(4), N(1) + N(2) + N(3) + N(4), N(0), M(0) + M(1), bBoundc, bBoundr, hV(0), 0, bTipo)
            ScriviMatInt(M(2) - 1, M(2) - 1, N(1) + N(2) + N(3) + N(4), N(1) + N(2) + N(3) + N(4), N(0) + N(1) + N(2) + N(3) + N(4), N(0), M(0) + M(1), bBoundc, bBoundr, hV(0), 0, bTipo)
            If N(0) = 0 Then
                ScriviMatInt(M(2), M(2), N(1) + N(2) + N(3) + N(4), N(1) + N(2) + N(3) + N(4), N(1) + N(2) + N(3) + N(4), N(0), M(0) + M(1), bBoundc, bBoundr, hV(0), 0, bTipo)
            Else
                bBoundc = bBoundc + ((M(2) - 1) * (N(1) + N(2) + N(3) + N(4) + 1) - N(0))
                bBoundr = bBoundr + ((M(2) - 1) * (N(1) + N(2) + N(3) + N(4)) - N(0))
                ScriviMatSottoInt(N(0), N(1) + N(2) + N(3) + N(4), 0, M(0) + M(1) + M(2) - 1, bBoundc, bBoundr, hO(0), hV(0), hV(0), 0, bTipo)
                bBoundc = bBoundc + (N(0) + N(1) + N(2) + N(3) + N(4) + 1)
                bBoundr = bBoundr + (N(0) + N(1) + N(2) + N(3) + N(4))
            End If
        End If
        ' Interior rows of the full-width band are written the same way whichever layout came
        ' before.
        ScriviMatInt(1, M(3) - 1, N(0) + N(1) + N(2) + N(3) + N(4), N(0) + N(1) + N(2) + N(3) + N(4), N(0) + N(1) + N(2) + N(3) + N(4), 0, M(0) + M(1) + M(2), bBoundc, bBoundr, hV(0), 0, bTipo)

        ' Four layouts above the full-width band: nothing, a fifth band only, a narrow band only,
        ' or both. The first three return early.
        If M(4) + M(5) = 0 Then

            ScriviMatSopra(M(3), N(0) + N(1) + N(2) + N(3) + N(4), 0, M(0) + M(1) + M(2), bBoundc, bBoundr, hO(0), hV(0), 0, bTipo)
            Exit Sub

        End If
        If M(5) = 0 Then
            ' The offsets passed here point to the top full-width row at column N(0), where the
            ' fifth band's nodes begin, without changing bBoundr or bBoundc.
            ScriviMatSopraInt(N(0), N(1) + N(2) + N(3) + N(4), 0, M(0) + M(1) + M(2) + M(3) - 1, bBoundc + (M(3) - 1) * (N(0) + N(1) + N(2) + N(3) + N(4) + 1) + N(0), bBoundr + (M(3) - 1) * (N(0) + N(1) + N(2) + N(3) + N(4)), hO(0), hV(0), hV(0), 0, bTipo)
            bBoundr = bBoundr + M(3) * (N(0) + N(1) + N(2) + N(3) + N(4))
            bBoundc = bBoundc + (M(3) * (N(0) + N(1) + N(2) + N(3) + N(4) + 1) + N(0))
            ScriviMatInt(1, M(4) - 1, N(1) + N(2) + N(3) + N(4), N(1) + N(2) + N(3) + N(4), N(1) + N(2) + N(3) + N(4), N(0), M(0) + M(1) + M(2) + M(3), bBoundc, bBoundr, hV(0), 0, bTipo)
            ScriviMatSopra(M(4), N(1) + N(2) + N(3) + N(4), N(0), M(0) + M(1) + M(2) + M(3), bBoundc, bBoundr, hO(0), hV(0), 0, bTipo)
            Exit Sub
        End If
        If M(4) = 0 Then

            bBoundr = bBoundr + (M(3) - 1) * (N(0) + N(1) + N(2) + N(3) + N(4))
            bBoundc = bBoundc + ((M(3) - 1) * (N(0) + N(1) + N(2) + N(3) + N(4) + 1) + N(0))
            If N(0) = 0 Then
                ScriviMatIntSopra(N(1), N(2) + N(3) + N(4), 0, M(0) + M(1) + M(2) + M(3) - 1, bBoundc, bBoundr, hO(0), hV(0), hV(0), 0, bTipo)
            Else
                ScriviMatSopraIntSopra(N(0), N(1), N(2) + N(3) + N(4), 0, M(0) + M(1) + M(2) + M(3) - 1, bBoundc, bBoundr, hO(0), hV(0), hV(0), hO(0), hV(0), 0, bTipo)
            End If
            bBoundr = bBoundr + (N(0) + N(1) + N(2) + N(3) + N(4))
            ' bBoundc adds N(2)+N(3)+N(4) beyond one full row of nodes before the narrow band's
            ' rows are written.
            bBoundc = bBoundc + (N(0) + N(1) + N(2) + N(3) + N(4) + 1 + N(2) + N(3) + N(4))
            ' The first narrow row is written against the wider row below it, then rows 2 to
            ' M(5)-1, then the top row.
            ScriviMatInt(1, 1, N(1), N(1) + N(2) + N(3) + N(4), N(1), N(0), M(0) + M(1) + M(2) + M(3), bBoundc, bBoundr, hV(0), hV(0), bTipo)
            ScriviMatInt(2, M(5) - 1, N(1), N(1), N(1), N(0), M(0) + M(1) + M(2) + M(3), bBoundc, bBoundr, hV(0), hV(0), bTipo)
            ScriviMatSopra(M(5), N(1), N(0), M(0) + M(1) + M(2) + M(3), bBoundc, bBoundr, hO(0), hV(0), hV(0), bTipo)
            Exit Sub
        End If

        ' With both upper bands present, the same steps run in turn: the fifth band's rows, its
        ' top row stepping into the narrow band, then the narrow band.
        ScriviMatSopraInt(N(0), N(1) + N(2) + N(3) + N(4), 0, M(0) + M(1) + M(2) + M(3) - 1, bBoundc + (M(3) - 1) * (N(0) + N(1) + N(2) + N(3) + N(4) + 1) + N(0), bBoundr + (M(3) - 1) * (N(0) + N(1) + N(2) + N(3) + N(4)), hO(0), hV(0), hV(0), 0, bTipo)
        bBoundr = bBoundr + M(3) * (N(0) + N(1) + N(2) + N(3) + N(4))
        bBoundc = bBoundc + M(3) * (N(0) + N(1) + N(2) + N(3) + N(4) + 1)
        ScriviMatInt(1, M(4) - 1, N(1) + N(2) + N(3) + N(4), N(1) + N(2) + N(3) + N(4), N(1) + N(2) + N(3) + N(4), N(0), M(0) + M(1) + M(2) + M(3), bBoundc + N(0), bBoundr, hV(0), 0, bTipo)
        bBoundr = bBoundr + (M(4) - 1) * (N(1) + N(2) + N(3) + N(4))
        bBoundc = bBoundc + ((M(4) - 1) * (N(1) + N(2) + N(3) + N(4) + 1) + N(0))
        ScriviMatIntSopra(N(1), N(2) + N(3) + N(4), N(0), M(0) + M(1) + M(2) + M(3) + M(4) - 1, bBoundc, bBoundr, hO(0), hV(0), hV(0), 0, bTipo)
        bBoundr = bBoundr + (N(1) + N(2) + N(3) + N(4))
        bBoundc = bBoundc + (N(1) + N(2) + N(3) + N(4) + 1 + (N(2) + N(3) + N(4)))
        ScriviMatInt(1, 1, N(1), N(1) + N(2) + N(3) + N(4), N(1), N(0), M(0) + M(1) + M(2) + M(3) + M(4), bBoundc, bBoundr, hV(0), hV(0), bTipo)
        ScriviMatInt(2, M(5) - 1, N(1), N(1), N(1), N(0), M(0) + M(1) + M(2) + M(3) + M(4), bBoundc, bBoundr, hV(0), hV(0), bTipo)
        ScriviMatSopra(M(5), N(1), N(0), M(0) + M(1) + M(2) + M(3) + M(4), bBoundc, bBoundr, hO(0), hV(0), hV(0), bTipo)
    End Sub
    ''' <summary>
    ''' Builds the right-hand side tn. Each surface node gets h times the surface's value times half
    ''' the length of its two neighbouring segments; a corner node gets half of its vertical and
    ''' half of its horizontal segment, each with its own coefficient. Node order follows the walks
    ''' in CalcTempSup, and other entries stay zero from the ReDim. mNmat from Ridim and hV and hO
    ''' from ScriviHsup must be set first.
    ''' </summary>
    Protected Overrides Sub ScriviTn(ByVal val() As Double)
        Dim IndTn As Integer
        ReDim tn(mNmat)
        'scrive tn sinistra ad alta temperatura (sopra) 
        IndTn = N(1) + N(2)
        ' The first node of surface 1 has only the segment above it, so it gets half of deltaY(1).
        tn(IndTn) = hV(1) * val(1) * deltaY(1) / 2
        For ii = 1 To M(0) - 1
            IndTn = IndTn + (N(1) + N(2) + 1)
            ' An edge node between two segments: with hV(1) = 10, val(1) = 20 and spacings 0.1 and
            ' 0.2, tn = 10 * 20 * 0.15 = 30.
            tn(IndTn) = hV(1) * val(1) * (deltaY(ii) + deltaY(ii + 1)) / 2
        Next ii
        If M(1) + M(2) = 0 Then
            IndTn = IndTn + (N(0) + N(1) + N(2) + 1)
        Else
            IndTn = IndTn + (N(1) + N(2) + 1)
        End If
        ' Corner where surface 1 turns from y to x: half the last vertical spacing with hV(1),
        ' plus half the first horizontal spacing with hO(1).
        tn(IndTn) = hV(1) * val(1) * deltaY(M(0)) / 2 + hO(1) * val(1) * deltaX(N(0) + N(1) + N(2) + 1) / 2
        ' The N(3) leg, the second band's climb and its top corner run only when the second band
        ' has rows.
        If M(1) > 0 Then
            For Jj = 1 To N(3) - 1
                IndTn = IndTn + 1
                tn(IndTn) = hO(1) * val(1) * (deltaX(N(0) + N(1) + N(2) + Jj) + deltaX(N(0) + N(1) + N(2) + Jj + 1)) / 2
            Next Jj
            IndTn = IndTn + 1
            tn(IndTn) = hO(1) * val(1) * deltaX(N(0) + N(1) + N(2) + N(3)) / 2 + hV(1) * val(1) * deltaY(M(0) + 1) / 2
            For ii = 1 To M(1) - 1
                IndTn = IndTn + N(1) + N(2) + N(3) + 1
                tn(IndTn) = hV(1) * val(1) * (deltaY(M(0) + ii) + deltaY(M(0) + ii + 1)) / 2
            Next ii
            If M(2) = 0 Then
                IndTn = IndTn + N(0) + N(1) + N(2) + N(3) + 1
            Else
                IndTn = IndTn + N(1) + N(2) + N(3) + 1
            End If
            tn(IndTn) = hV(1) * val(1) * deltaY(M(0) + M(1)) / 2 + hO(1) * val(1) * deltaX(N(0) + N(1) + N(2) + N(3) + 1) / 2
        End If
        For ii = 1 To N(4) - 1
            IndTn = IndTn + 1
            tn(IndTn) = hO(1) * val(1) * (deltaX(N(0) + N(1) + N(2) + N(3) + ii) + deltaX(N(0) + N(1) + N(2) + N(3) + ii + 1)) / 2
        Next ii
        IndTn = IndTn + 1
        ' The last node of surface 1 has only the segment to its left.
        tn(IndTn) = hO(1) * val(1) * deltaX(N(0) + N(1) + N(2) + N(3) + N(4)) / 2

        'scrive tn sinistra ad alta temperatura (sotto) 
        IndTn = 0
        ' Surface 0 starts at node 0 with half the first vertical spacing; the bottom row's own
        ' segments add nothing to tn.
        tn(IndTn) = hV(0) * val(0) * deltaY(1) / 2
        For ii = 1 To M(0) - 1
            IndTn = IndTn + N(1) + N(2) + 1
            tn(IndTn) = hV(0) * val(0) * (deltaY(ii) + deltaY(ii + 1)) / 2
        Next ii
        ' With N(0) = 0 there is no notch, and the climb runs straight up the left edge.
        If N(0) = 0 Then
            IndTn = IndTn + N(1) + N(2) + 1
            tn(IndTn) = hV(0) * val(0) * (deltaY(M(0)) + deltaY(M(0) + 1)) / 2
            For ii = 1 To M(1)
                IndTn = IndTn + N(1) + N(2) + N(3) + 1
                tn(IndTn) = hV(0) * val(0) * (deltaY(M(0) + ii) + deltaY(M(0) + ii + 1)) / 2
            Next ii
            For ii = 1 To M(3) - 1
                IndTn = IndTn + N(1) + N(2) + N(3) + N(4) + 1
                tn(IndTn) = hV(0) * val(0) * (deltaY(M(0) + M(1) + ii) + deltaY(M(0) + M(1) + ii + 1)) / 2
            Next ii
            If M(5) = 0 Then
                IndTn = IndTn + N(1) + N(2) + N(3) + N(4) + 1
                tn(IndTn) = hV(0) * val(0) * deltaY(M(0) + M(1) + M(3)) / 2 + hO(0) * val(0) * deltaX(N(0) + 1) / 2
            Else
                IndTn = IndTn + N(1) + N(2) + N(3) + N(4) + 1
                tn(IndTn) = hV(0) * val(0) * (deltaY(M(0) + M(1) + M(3)) + deltaY(M(0) + M(1) + M(3) + 1)) / 2
            End If

        Else
            ' With N(0) > 0 the climb reaches the notch corner at column N(0) in the bottom
            ' full-width row, which gets half a vertical and half a horizontal spacing.
            If M(1) + M(2) = 0 Then
                IndTn = IndTn + (N(0) + N(1) + N(2) + 1)
                tn(IndTn) = hV(0) * val(0) * deltaY(M(0)) / 2 + hO(0) * val(0) * deltaX(N(0)) / 2
            Else
                IndTn = IndTn + (N(1) + N(2) + 1)
                tn(IndTn) = hV(0) * val(0) * (deltaY(M(0)) + deltaY(M(0) + 1)) / 2
                For ii = 1 To M(1) - 1
                    IndTn = IndTn + (N(1) + N(2) + N(3) + 1)
                    tn(IndTn) = hV(0) * val(0) * (deltaY(M(0) + ii) + deltaY(M(0) + ii + 1)) / 2
                Next ii
                If M(2) = 0 Then
                    IndTn = IndTn + (N(0) + N(1) + N(2) + N(3) + 1)
                    tn(IndTn) = hV(0) * val(0) * deltaY(M(0) + M(1)) / 2 + hO(0) * val(0) * deltaX(N(0)) / 2
                Else
                    If M(1) > 0 Then
                        IndTn = IndTn + (N(1) + N(2) + N(3) + 1)
                        tn(IndTn) = hV(0) * val(0) * (deltaY(M(0) + M(1)) + deltaY(M(0) + M(1) + 1)) / 2
                    End If
                    For ii = 1 To M(2) - 1
                        IndTn = IndTn + (N(1) + N(2) + N(3) + N(4) + 1)
                        tn(IndTn) = hV(0) * val(0) * (deltaY(M(0) + M(1) + ii) + deltaY(M(0) + M(1) + ii + 1)) / 2
                    Next ii
                    IndTn = IndTn + (N(0) + N(1) + N(2) + N(3) + N(4) + 1)
                    tn(IndTn) = hV(0) * val(0) * deltaY(M(0) + M(1) + M(2)) / 2 + hO(0) * val(0) * deltaX(N(0)) / 2
                End If
            End If
            ' Walking left along the notch with decreasing indices; the node at column 0 then
            ' combines deltaX(1) with the first full-width row spacing.
            For ii = N(0) - 1 To 1 Step -1
                IndTn = IndTn - 1
                tn(IndTn) = hO(0) * val(0) * (deltaX(ii) + deltaX(ii + 1)) / 2
            Next ii
            IndTn = IndTn - 1
            tn(IndTn) = val(0) * (hO(0) * deltaX(1) + hV(0) * deltaY(M(0) + M(1) + M(2) + 1)) / 2
            ' Up the full-width band at x = 0, then right along its top row back to column N(0).
            For ii = 1 To M(3) - 1
                IndTn = IndTn + (N(0) + N(1) + N(2) + N(3) + N(4) + 1)
                tn(IndTn) = hV(0) * val(0) * (deltaY(M(0) + M(1) + M(2) + ii) + deltaY(M(0) + M(1) + M(2) + ii + 1)) / 2
            Next ii
            IndTn = IndTn + (N(0) + N(1) + N(2) + N(3) + N(4) + 1)
            tn(IndTn) = hV(0) * val(0) * deltaY(M(0) + M(1) + M(2) + M(3)) / 2 + hO(0) * val(0) * deltaX(1) / 2
            For ii = 1 To N(0) - 1
                IndTn = IndTn + 1
                tn(IndTn) = hO(0) * val(0) * (deltaX(ii) + deltaX(ii + 1)) / 2
            Next ii
            ' What lies above the full-width band decides how the node at column N(0) on its top
            ' row is weighted. With nothing above it is a plain horizontal node; otherwise it is a
            ' corner.
            If M(4) + M(5) = 0 Then
                IndTn = IndTn + 1
                tn(IndTn) = hO(0) * val(0) * (deltaX(N(0)) + deltaX(N(0) + 1)) / 2
            ElseIf M(4) = 0 Then
                IndTn = IndTn + 1
                tn(IndTn) = hV(0) * val(0) * deltaY(M(0) + M(1) + M(2) + M(3) + 1) / 2 + hO(0) * val(0) * deltaX(N(0)) / 2
            Else
                IndTn = IndTn + 1
                tn(IndTn) = hV(0) * val(0) * deltaY(M(0) + M(1) + M(2) + M(3) + 1) / 2 + hO(0) * val(0) * deltaX(N(0)) / 2
                For ii = 1 To M(4) - 1
                    IndTn = IndTn + (N(1) + N(2) + N(3) + N(4) + 1)
                    tn(IndTn) = hV(0) * val(0) * (deltaY(M(0) + M(1) + M(2) + M(3) + ii) + deltaY(M(0) + M(1) + M(2) + M(3) + ii + 1)) / 2
                Next ii
                If M(5) = 0 Then
                    IndTn = IndTn + (N(1) + N(2) + N(3) + N(4) + 1)
                    tn(IndTn) = hV(0) * val(0) * deltaY(M(0) + M(1) + M(2) + M(3) + M(4)) / 2 + hO(0) * val(0) * deltaX(N(0) + 1) / 2
                Else
                    IndTn = IndTn + (N(1) + N(2) + N(3) + N(4) + 1)
                    tn(IndTn) = hV(0) * val(0) * (deltaY(M(0) + M(1) + M(2) + M(3) + M(4)) + deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + 1)) / 2
                End If
            End If

        End If

        ' Without a narrow band, the top row's remaining horizontal nodes follow. With one, its
        ' left side is climbed, its top crossed, and its right side descended with IndTn moving
        ' down by N(1)+1; the row below is then finished to the right.
        If M(5) = 0 Then
            For ii = 1 To N(1) + N(2) + N(3) + N(4) - 1
                IndTn = IndTn + 1
                tn(IndTn) = hO(0) * val(0) * (deltaX(N(0) + ii) + deltaX(N(0) + ii + 1)) / 2
            Next ii
        Else
            IndTn = IndTn + (N(1) + N(2) + N(3) + N(4) + 1)
            tn(IndTn) = hV(0) * val(0) * (deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + 1) + deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + 2)) / 2

            For ii = 2 To M(5) - 1
                IndTn += N(1) + 1
                tn(IndTn) = hV(0) * val(0) * (deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + ii) + deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + ii + 1)) / 2
            Next ii
            IndTn += N(1) + 1
            tn(IndTn) = hV(0) * val(0) * deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + M(5)) / 2 + hO(0) * val(0) * deltaX(N(0) + 1) / 2
            For ii = 1 To N(1) - 1
                IndTn += 1
                tn(IndTn) = hO(0) * val(0) * (deltaX(N(0) + ii) + deltaX(N(0) + ii + 1)) / 2
            Next ii
            IndTn += 1
            tn(IndTn) = hV(0) * val(0) * deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + M(5)) / 2 + hO(0) * val(0) * deltaX(N(0) + N(1)) / 2

            For ii = M(5) - 1 To 1 Step -1
                IndTn -= (N(1) + 1)
                tn(IndTn) = hV(0) * val(0) * (deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + ii) + deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + ii + 1)) / 2
            Next ii
            ' Back down to column N(0)+N(1) in the top row of the band below, a corner weighted by
            ' half the first narrow spacing and half of deltaX(N(0)+N(1)+1).
            IndTn -= (N(1) + N(2) + N(3) + N(4) + 1)
            tn(IndTn) = hV(0) * val(0) * deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + 1) / 2 + hO(0) * val(0) * deltaX(N(0) + N(1) + 1) / 2
            For ii = 1 To N(2) + N(3) + N(4) - 1
                IndTn += 1
                tn(IndTn) = hO(0) * val(0) * (deltaX(N(0) + N(1) + ii) + deltaX(N(0) + N(1) + ii + 1)) / 2
            Next ii
        End If
        ' The last node of surface 0, at the right end of the top row, has only the segment to its
        ' left.
        IndTn += 1
        tn(IndTn) = hO(0) * val(0) * deltaX(N(0) + N(1) + N(2) + N(3) + N(4)) / 2

    End Sub

End Class
