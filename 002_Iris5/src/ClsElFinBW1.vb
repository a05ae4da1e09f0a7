''' <summary>
''' Solves a two-dimensional finite-element field on a stepped grid made of horizontal bands. M(k)
''' gives the row count of band k, and sums of N entries give each band's column count and starting
''' column, while deltaX and deltaY hold the spacings between node columns and node rows. Nodes and
''' elements are numbered row by row from row 0 upward, so every method rebuilds the same cumulative
''' band offsets. Ridim must run first: it sets nTot, sizes the spacing and coefficient arrays, and
''' records node and element counts that ScriviMat reuses. ScriviHsup picks surface coefficients,
''' ScriviMat and ScriviTn write the system, CalcTempSup reads the temp vector along three
''' boundaries to build the totals that CalcPsi turns into ClsFlusso objects, and CalcSpess prepares
''' the thicknesses that VtoEF uses to map a point to its element.
''' </summary>
Public Class ClsElFinBW1
    Inherits ClsElFin2D

    ''' <summary>
    ''' Number of node columns spanned by N(6) through N(dimN - 2), recomputed by Ridim; every band
    ''' width in the class is nTot plus some of the outer N entries. Example: dimN = 9 with N(6) = 3
    ''' and N(7) = 4 gives nTot = 7.
    ''' </summary>
    Public nTot As Integer
    ''' <summary>
    ''' Element count of bands 0 to 6, stored by Ridim before the rows of band 7 and the upper bands
    ''' are added; ScriviMat starts the element offsets of the upper bands from this value.
    ''' </summary>
    Public nVett0 As Integer
    ''' <summary>
    ''' Node count of bands 0 to 6, including the extra top row of band 5, stored by Ridim;
    ''' ScriviMat starts the node offsets of the upper bands from this value.
    ''' </summary>
    Public nMat0 As Integer

    ''' <summary>
    ''' Converts a zero-based node number into its (x, y) position in three steps: find the band
    ''' that holds the node, split the offset inside the band into a row and a column, then add up
    ''' the spacings. vetPart(k) holds the number of the last node of band k, so band k covers
    ''' vetPart(k - 1) + 1 to vetPart(k).
    ''' </summary>
    Public Overrides Function IndToCoord(ByVal indice As Integer) As Double()
        'calcola le coordinate dell'ite-esimo nodo e ne restituisce le coordinate

        Dim vetPart(dimM) As Integer
        ' Number of nodes in one row of the band found below; integer division by it separates the
        ' row index from the column index.
        Dim nColonne As Integer

        'calolo l'indice del primo nodo in ciascuna parte e la salvo in vetPart
        vetPart(0) = (nTot + 1) * M(0) - 1
        ' Each band adds rows times nodes per row, and a row spanning w elements holds w + 1
        ' nodes. Example: nTot = 4 and M(0) = 3 give vetPart(0) = 14; with N(dimN - 1) = 2 and
        ' M(1) = 2, band 1 adds 7 * 2 nodes, so vetPart(1) = 28.
        vetPart(1) = vetPart(0) + ((nTot + N(dimN - 1) + 1) * M(1))
        vetPart(2) = vetPart(1) + ((N(2) + nTot + 1) * M(2))
        vetPart(3) = vetPart(2) + ((N(2) + nTot + N(dimN - 1) + 1) * (M(3)))
        vetPart(4) = vetPart(3) + ((N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1) * (M(4)))
        ' Band 5 contributes M(5) + 1 rows, one more than its row count, so the full-width row at
        ' its top is numbered inside band 5; the row offset used for band 6 below adds the
        ' matching + 1.
        vetPart(5) = vetPart(4) + ((N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1) * (M(5) + 1))
        vetPart(6) = vetPart(5) + ((N(4) + N(5) + nTot + N(dimN - 1) + N(dimN) + 1) * (M(6)))
        ' Bands 7 and 8 get no nodes of their own: their last-node numbers equal that of band 6,
        ' their ranges are empty, and numbering of the upper bands continues straight after band
        ' 6.
        vetPart(7) = vetPart(6) 'PROVVISORIO
        vetPart(8) = vetPart(7)
        Dim cont As Integer = 0
        Dim cont_int As Integer
        ' cont_int is the inner width still open in the current upper band: it starts at nTot and
        ' each band i from 9 on removes N(i - 3) columns on one side and N(dimN - i + 7) on the
        ' other.
        cont_int = nTot
        Dim indY, indX As Integer
        Dim nodoDaVerificare As Integer
        For i = 9 To dimM
            cont_int -= N(i - 3) + N(dimN - i + 7)
            ' cont sums the rows of upper bands already passed; while it is below M(7) every row
            ' keeps the extra N(5) columns, afterwards a row has cont_int + 1 nodes. The Case Else
            ' branch below repeats the same test so both loops agree on each band's row width.
            If M(7) <= cont Then 'DA RIVEDERE (e possibile che il condensatore ci sia)
                vetPart(i) = vetPart(i - 1) + (cont_int + 1) * M(i)
            Else
                vetPart(i) = vetPart(i - 1) + (N(5) + cont_int + 1) * M(i)
            End If
            cont += M(i)
        Next

        nodoDaVerificare = indice

        ' Case ranges are tried in order, so a node equal to a band's last number lands in that
        ' band; a band with zero rows yields a range whose lower end exceeds its upper end and
        ' matches nothing.
        Select Case nodoDaVerificare
            Case 0 To vetPart(0) 'siamo nella parte 0
                nColonne = nTot + 1
                indY = nodoDaVerificare \ nColonne
                ' indY comes from integer division and the column is the remainder shifted right
                ' by N(0) + N(1) + N(2), the columns left of band 0. Example: nTot = 4, shift 2
                ' and node 7 give indY = 1 and indX = 7 - 5 + 2 = 4.
                indX = nodoDaVerificare - (indY * nColonne) + N(0) + N(1) + N(2)
            Case vetPart(0) + 1 To vetPart(1) 'siamo nella prima parte
                nColonne = nTot + N(dimN - 1) + 1
                ' In later bands the node number is first made relative to the band's first node
                ' (previous band's last number plus one), split the same way, and then the rows of
                ' all lower bands are added to indY.
                indY = (nodoDaVerificare - vetPart(0) - 1) \ nColonne
                indX = (nodoDaVerificare - vetPart(0) - 1) - (indY * nColonne) + N(0) + N(1) + N(2)
                indY += M(0)
            Case vetPart(1) + 1 To vetPart(2) 'siamo nella seconda parte
                nColonne = N(2) + nTot + 1
                indY = (nodoDaVerificare - vetPart(1) - 1) \ nColonne
                indX = (nodoDaVerificare - vetPart(1) - 1) - (indY * nColonne) + N(0) + N(1)
                indY += M(0) + M(1)
            Case vetPart(2) + 1 To vetPart(3) 'siamo nella terza parte
                nColonne = N(2) + nTot + N(dimN - 1) + 1
                indY = (nodoDaVerificare - vetPart(2) - 1) \ nColonne
                indX = (nodoDaVerificare - vetPart(2) - 1) - (indY * nColonne) + N(0) + N(1)
                indY += M(0) + M(1) + M(2)
            Case vetPart(3) + 1 To vetPart(4) 'siamo nella quarta parte
                nColonne = N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1
                indY = (nodoDaVerificare - vetPart(3) - 1) \ nColonne
                ' Band 4 also covers the N(1) and N(2) columns, so only N(0) remains as left
                ' shift; band 5 spans every column and has no shift.
                indX = (nodoDaVerificare - vetPart(3) - 1) - (indY * nColonne) + N(0)
                indY += M(0) + M(1) + M(2) + M(3)
            Case vetPart(4) + 1 To vetPart(5) 'siamo nella quinta parte
                nColonne = N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1
                indY = (nodoDaVerificare - vetPart(4) - 1) \ nColonne
                indX = (nodoDaVerificare - vetPart(4) - 1) - (indY * nColonne)
                indY += M(0) + M(1) + M(2) + M(3) + M(4)
            Case vetPart(5) + 1 To vetPart(6) 'siamo nella sesta parte
                nColonne = N(4) + N(5) + nTot + N(dimN - 1) + N(dimN) + 1
                indY = (nodoDaVerificare - vetPart(5) - 1) \ nColonne
                ' Band 6 begins after the first N(3) columns, and its row offset includes the
                ' extra top row counted in band 5.
                indX = (nodoDaVerificare - vetPart(5) - 1) - (indY * nColonne) + N(3)
                indY += M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + 1
            Case Else
                ' The upper bands are searched with the same running widths as the setup loop.
                ' indY_prec is the row count of bands 0 to 6 and indX_prec sums the N(i - 3)
                ' columns removed on the left so far, including the current band.
                cont_int = nTot
                cont = 0
                Dim indY_prec As Integer
                Dim indX_prec As Integer = 0
                indY_prec = M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6)
                For i = 9 To dimM
                    cont_int -= N(i - 3) + N(dimN - i + 7)
                    indX_prec += N(i - 3)
                    ' A band is chosen when the node comes after the last node of the previous
                    ' band and not after the band's own last node.
                    If nodoDaVerificare > vetPart(i - 1) And nodoDaVerificare <= vetPart(i) Then
                        'siamo nell'i-esima parte
                        If M(7) > cont Then
                            nColonne = N(5) + cont_int + 1
                        Else
                            nColonne = cont_int + 1
                        End If
                        ' Here the offset is not reduced by one, so in the first row it runs from
                        ' 1 to nColonne and a zero remainder means the last column of the row
                        ' before. Example: nColonne = 5 and offset 10 give indY = 2, indX = 0,
                        ' corrected to indY = 1, indX = 5.
                        indY = (nodoDaVerificare - vetPart(i - 1)) \ nColonne 'calcolo l'indice dei sotto vettori
                        indX = (nodoDaVerificare - vetPart(i - 1)) - (indY * nColonne)
                        If indX = 0 Then 'caso particolare
                            indY -= 1
                            indX += nColonne
                        End If
                        ' After the correction indX is one-based, hence the - 1 in both shifts:
                        ' while rows keep the N(5) columns they start after N(3) + N(4), later
                        ' after the N(0) to N(2) columns plus the left columns already removed.
                        If M(7) > cont Then
                            indX += N(3) + N(4) - 1
                        Else
                            indX += N(0) + N(1) + N(2) + indX_prec - 1
                        End If
                        ' The row is placed above band 6 by adding the upper-band rows already
                        ' passed (cont) and the row count of bands 0 to 6, plus one.
                        indY += (cont + indY_prec + 1)
                        ' When the row index equals the length of deltaY's first dimension, it is
                        ' moved back one row and the column advanced by one row width, so the
                        ' deltaY sum below stays inside the array.
                        If indY = Me.deltaY.GetLength(0) Then
                            indY -= 1
                            indX += nColonne
                        End If
                        Exit For
                    End If
                    cont += M(i)
                Next
        End Select

        'calcolo le coodinate dell'ite-esimo nodo
        Dim vetTot(1) As Double
        ' x is the sum of deltaX(1..indX) and y the sum of deltaY(1..indY); slot 0 of each spacing
        ' array is never added, and an index of 0 gives a coordinate of 0.
        vetTot(0) = 0
        For i = 1 To indX
            vetTot(0) += Me.deltaX(i)
        Next
        vetTot(1) = 0
        For i = 1 To indY
            vetTot(1) += Me.deltaY(i)
        Next

        'restituisco il risultato
        Return vetTot

    End Function

    ''' <summary>
    ''' Walks the solved temp vector along three boundaries of the grid, storing temperatures in
    ''' mTempSup(k, pos) and running arc length in mXsup(k, pos). Each step also adds to the ByRef
    ''' totals: lPar and sPar collect length and trapezoid integral of temperature over vertical
    ''' pieces (deltaY spacings), lSol and sSol over horizontal pieces (deltaX spacings), with the
    ''' slot telling which stretch of boundary a piece belongs to. On boundaries with cliBint(k) = 2
    ''' the lowest temperature and its node number are kept. Totals are only added to, so the caller
    ''' sets their starting values.
    ''' </summary>
    Protected Overrides Sub CalcTempSup(ByVal cliBint() As Integer, ByRef lPar() As Double, ByRef sPar() As Double, ByRef lSol() As Double, ByRef sSol() As Double)


        'CALCOLO LE TEMPERATURE SUPERIFICIALI DI BARA D'ERRORE PARALLELA
        '*****************************************************************

        'modifico lo studio geometrico del campo

        Dim xMax As Integer
        ' The arrays are sized by the longest of the three walks, counted in nodes: the first
        ' climbs bands 0 to 3 and crosses the outer N(dimN - 1) + N(dimN) columns, the second
        ' crosses the outer and right-side upper columns and climbs rows of bands 7 and 8, the
        ' third climbs bands 0 to 8 and crosses the left columns twice plus the left-side upper
        ' columns.
        xMax = M(0) + M(1) + M(2) + M(3) + N(dimN - 1) + N(dimN)
        Dim xFin As Integer
        xFin = M(7) + M(8) + N(dimN - 1) + N(dimN)

        'conto il numero di colonne che mi interessano
        For i = 9 To dimM
            xFin += N(dimN - i + 7)
        Next

        If xMax < xFin Then xMax = xFin
        xFin = M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + M(7) + M(8) + (2 * (N(0) + N(1) + N(2)))
        For i = 9 To dimM
            xFin += N(i - 3)
        Next
        If xMax < xFin Then xMax = xFin

        ' ReDim recreates both arrays, discarding profiles from an earlier call; boundary slot 3
        ' is allocated but not written by this method.
        ReDim mTempSup(3, xMax)
        ReDim mXsup(3, xMax)

        'CONTROLLI

        mTempSupIntMin = 30
        'Parete sinistra (int.)	
        '-------------------

        Dim cont0 As Integer = 0 'conta le ascisse sulla parete
        Dim cont1 As Integer 'conta l'indice dell'ultimo elemento del vettore temp


        ' mTempSupIntMin starts at 30 and each check only replaces it with a lower temperature, so
        ' mIndTempSupMin changes only if a boundary with cliBint = 2 has a node below 30. The
        ' first walk starts at node nTot, the last node of row 0.
        cont1 = nTot
        mTempSup(1, 0) = temp(cont1)
        mXsup(1, 0) = 0

        If cliBint(1) = 2 Then
            If mTempSupIntMin > mTempSup(1, 0) Then
                mTempSupIntMin = mTempSup(1, 0)
                mIndTempSupMin = cont1
            End If
        End If

        ' Within band 0 every row has nTot + 1 nodes, so adding that count moves to the node
        ' directly above. Each step adds its spacing to lPar(1) and the trapezoid 0.5 * (Tprev +
        ' Tcur) * dy to sPar(1). Example: 20 and 22 over dy = 0.1 add 2.1.
        For i = 1 To M(0) - 1
            cont1 += nTot + 1
            mTempSup(1, i) = temp(cont1)
            mXsup(1, i) = mXsup(1, i - 1) + deltaY(i)
            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, i) Then
                    mTempSupIntMin = mTempSup(1, i)
                    mIndTempSupMin = cont1
                End If
            End If
            lPar(1) += deltaY(i)
            sPar(1) += (0.5 * (mTempSup(1, i - 1) + mTempSup(1, i))) * deltaY(i)
        Next
        ' From the last node of a row, the node with the same x in the next row is one plus that
        ' x's position inside the next row further on. Example: with bands 1 to 3 empty the next
        ' row is band 4, where band 0's right edge sits at position N(1) + N(2) + nTot, so N(1) +
        ' N(2) = 3 and nTot = 4 give a step of 8. The nested tests choose the next band that has
        ' rows.
        If M(1) = 0 Then
            If M(2) = 0 Then
                If M(3) = 0 Then
                    cont1 += N(1) + N(2) + nTot + 1
                    mTempSup(1, M(0)) = temp(cont1)
                    mXsup(1, M(0)) = mXsup(1, M(0) - 1) + deltaY(M(0))
                    If cliBint(1) = 2 Then
                        If mTempSupIntMin > mTempSup(1, M(0)) Then
                            mTempSupIntMin = mTempSup(1, M(0))
                            mIndTempSupMin = cont1
                        End If
                    End If
                    sPar(1) += ((0.5 * (mTempSup(1, M(0) - 1) + mTempSup(1, M(0)))) * deltaY(M(0)))
                    lPar(1) += deltaY(M(0))
                    cont0 += M(0)
                    ' Horizontal run along the first row above band 0, moving right one node at a
                    ' time over the outer N(dimN - 1) + N(dimN) columns; the deltaX index starts
                    ' just past band 0's right edge and the pieces go to lSol(1) and sSol(1).
                    For i = 1 To N(dimN - 1) + N(dimN)
                        cont1 += 1
                        mTempSup(1, cont0 + i) = temp(cont1)
                        mXsup(1, cont0 + i) = mXsup(1, cont0 + i - 1) + deltaX(N(0) + N(1) + N(2) + nTot + i)
                        If cliBint(1) = 2 Then
                            If mTempSupIntMin > mTempSup(1, cont0 + i) Then
                                mTempSupIntMin = mTempSup(1, cont0 + i)
                                mIndTempSupMin = cont1
                            End If
                        End If
                        sSol(1) += (0.5 * (mTempSup(1, cont0 + i - 1) + mTempSup(1, cont0 + i))) * deltaX(N(0) + N(1) + N(2) + nTot + i)
                        lSol(1) += deltaX(N(0) + N(1) + N(2) + nTot + i)
                    Next

                Else
                    ' Band 3 exists while bands 1 and 2 do not: its rows reach only N(dimN - 1)
                    ' further right, so the walk crosses those columns, climbs band 3 on its right
                    ' edge, then crosses the last N(dimN) columns inside band 4.
                    cont1 += N(2) + nTot + 1
                    mTempSup(1, M(0)) = temp(cont1)
                    mXsup(1, M(0)) = mXsup(1, M(0) - 1) + deltaY(M(0))
                    If cliBint(1) = 2 Then
                        If mTempSupIntMin > mTempSup(1, M(0)) Then
                            mTempSupIntMin = mTempSup(1, M(0))
                            mIndTempSupMin = cont1
                        End If
                    End If
                    sPar(1) += (0.5 * (mTempSup(1, M(0) - 1) + mTempSup(1, M(0)))) * deltaY(M(0))
                    lPar(1) += deltaY(M(0))
                    cont0 += M(0)
                    For i = 1 To N(dimN - 1)
                        cont1 += 1
                        mTempSup(1, cont0 + i) = temp(cont1)
                        mXsup(1, cont0 + i) = mXsup(1, cont0 + i - 1) + deltaX(N(0) + N(1) + N(2) + nTot + i)
                        If cliBint(1) = 2 Then
                            If mTempSupIntMin > mTempSup(1, cont0 + i) Then
                                mTempSupIntMin = mTempSup(1, cont0 + i)
                                mIndTempSupMin = cont1
                            End If
                        End If
                        sSol(1) += (0.5 * (mTempSup(1, cont0 + i - 1) + mTempSup(1, cont0 + i))) * deltaX(N(0) + N(1) + N(2) + nTot + i)
                        lSol(1) += deltaX(N(0) + N(1) + N(2) + nTot + i)
                    Next
                    cont0 += N(dimN - 1)
                    ' On band 3's right edge a step is one full row, N(2) + nTot + N(dimN - 1) + 1
                    ' nodes; the last step into band 4 instead adds one plus the edge's position
                    ' in band 4's row.
                    For i = 1 To M(3) - 1
                        cont1 += N(2) + nTot + N(dimN - 1) + 1
                        mTempSup(1, cont0 + i) = temp(cont1)
                        mXsup(1, cont0 + i) = mXsup(1, cont0 + i - 1) + deltaY(M(0) + i)
                        If cliBint(1) = 2 Then
                            If mTempSupIntMin > mTempSup(1, cont0 + i) Then
                                mTempSupIntMin = mTempSup(1, cont0 + i)
                                mIndTempSupMin = cont1
                            End If
                        End If
                        sPar(1) += (0.5 * (mTempSup(1, cont0 + i - 1) + mTempSup(1, cont0 + i))) * deltaY(M(0) + i)
                        lPar(1) += deltaY(M(0) + i)
                    Next
                    cont1 += N(1) + N(2) + nTot + N(dimN - 1) + 1
                    mTempSup(1, cont0 + M(3)) = temp(cont1)
                    mXsup(1, cont0 + M(3)) = mXsup(1, cont0 + M(3) - 1) + deltaY(M(0) + M(3))
                    If cliBint(1) = 2 Then
                        If mTempSupIntMin > mTempSup(1, cont0 + M(3)) Then
                            mTempSupIntMin = mTempSup(1, cont0 + M(3))
                            mIndTempSupMin = cont1
                        End If
                    End If
                    sPar(1) += (0.5 * (mTempSup(1, cont0 + M(3) - 1) + mTempSup(1, cont0 + M(3)))) * deltaY(M(0) + M(3))
                    lPar(1) += deltaY(M(0) + M(3))
                    cont0 += M(3)
                    For i = 1 To N(dimN)
                        cont1 += 1
                        mTempSup(1, cont0 + i) = temp(cont1)
                        mXsup(1, cont0 + i) = mXsup(1, cont0 + i - 1) + deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + i)
                        If cliBint(1) = 2 Then
                            If mTempSupIntMin > mTempSup(1, cont0 + i) Then
                                mTempSupIntMin = mTempSup(1, cont0 + i)
                                mIndTempSupMin = cont1
                            End If
                        End If
                        sSol(1) += (0.5 * (mTempSup(1, cont0 + i - 1) + mTempSup(1, cont0 + i))) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + i)
                        lSol(1) += deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + i)
                    Next
                End If

            Else

                ' Band 2 exists but band 1 does not: band 2 reaches no further right than band 0,
                ' so the walk climbs straight on through band 2 before any horizontal run.
                cont1 += N(2) + nTot + 1
                mTempSup(1, M(0)) = temp(cont1)
                mXsup(1, M(0)) = mXsup(1, M(0) - 1) + deltaY(M(0))
                If cliBint(1) = 2 Then
                    If mTempSupIntMin > mTempSup(1, M(0)) Then
                        mTempSupIntMin = mTempSup(1, M(0))
                        mIndTempSupMin = cont1
                    End If
                End If
                sPar(1) += (0.5 * (mTempSup(1, M(0) - 1) + mTempSup(1, M(0)))) * deltaY(M(0))
                lPar(1) += deltaY(M(0))
                cont0 += M(0)
                For i = 1 To M(2) - 1
                    cont1 += N(2) + nTot + 1
                    mTempSup(1, cont0 + i) = temp(cont1)
                    mXsup(1, cont0 + i) = mXsup(1, cont0 + i - 1) + deltaY(M(0) + i)
                    If cliBint(1) = 2 Then
                        If mTempSupIntMin > mTempSup(1, cont0 + i) Then
                            mTempSupIntMin = mTempSup(1, cont0 + i)
                            mIndTempSupMin = cont1
                        End If
                    End If
                    sPar(1) += (0.5 * (mTempSup(1, cont0 + i - 1) + mTempSup(1, cont0 + i))) * deltaY(M(0) + i)
                    lPar(1) += deltaY(M(0) + i)
                Next
                ' The last climb lands in band 4 when band 3 is empty, else in band 3's first row,
                ' and the edge's position in that row sets the step size.
                If M(3) = 0 Then
                    cont1 += N(1) + N(2) + nTot + 1
                Else
                    cont1 += N(2) + nTot + 1
                End If
                mTempSup(1, cont0 + M(2)) = temp(cont1)
                mXsup(1, cont0 + M(2)) = mXsup(1, cont0 + M(2) - 1) + deltaY(M(0) + M(2))
                If cliBint(1) = 2 Then
                    If mTempSupIntMin > mTempSup(1, cont0 + M(2)) Then
                        mTempSupIntMin = mTempSup(1, cont0 + M(2))
                        mIndTempSupMin = cont1
                    End If
                End If
                sPar(1) += (0.5 * (mTempSup(1, cont0 + M(2) - 1) + mTempSup(1, cont0 + M(2)))) * deltaY(M(0) + M(2))
                lPar(1) += deltaY(M(0) + M(2))
                cont0 += M(2)

                ' Without band 3 the whole outer width N(dimN - 1) + N(dimN) is crossed in one
                ' run; with band 3 the run is split around the climb through band 3.
                If M(3) = 0 Then
                    For i = 1 To N(dimN - 1) + N(dimN)
                        cont1 += 1
                        mTempSup(1, cont0 + i) = temp(cont1)
                        mXsup(1, cont0 + i) = mXsup(1, cont0 + i - 1) + deltaX(N(0) + N(1) + N(2) + nTot + i)
                        If cliBint(1) = 2 Then
                            If mTempSupIntMin > mTempSup(1, cont0 + i) Then
                                mTempSupIntMin = mTempSup(1, cont0 + i)
                                mIndTempSupMin = cont1
                            End If
                        End If
                        sSol(1) += (0.5 * (mTempSup(1, cont0 + i - 1) + mTempSup(1, cont0 + i))) * deltaX(N(0) + N(1) + N(2) + nTot + i)
                        lSol(1) += deltaX(N(0) + N(1) + N(2) + nTot + i)
                    Next
                Else
                    For i = 1 To N(dimN - 1)
                        cont1 += 1
                        mTempSup(1, cont0 + i) = temp(cont1)
                        mXsup(1, cont0 + i) = mXsup(1, cont0 + i - 1) + deltaX(N(0) + N(1) + N(2) + nTot + i)
                        If cliBint(1) = 2 Then
                            If mTempSupIntMin > mTempSup(1, cont0 + i) Then
                                mTempSupIntMin = mTempSup(1, cont0 + i)
                                mIndTempSupMin = cont1
                            End If
                        End If
                        sSol(1) += (0.5 * (mTempSup(1, cont0 + i - 1) + mTempSup(1, cont0 + i))) * deltaX(N(0) + N(1) + N(2) + nTot + i)
                        lSol(1) += deltaX(N(0) + N(1) + N(2) + nTot + i)
                    Next
                    cont0 += N(dimN - 1)
                    For i = 1 To M(3) - 1
                        cont1 += N(2) + nTot + N(dimN - 1) + 1
                        mTempSup(1, cont0 + i) = temp(cont1)
                        mXsup(1, cont0 + i) = mXsup(1, cont0 + i - 1) + deltaY(M(0) + M(1) + M(2) + i)
                        If cliBint(1) = 2 Then
                            If mTempSupIntMin > mTempSup(1, cont0 + i) Then
                                mTempSupIntMin = mTempSup(1, cont0 + i)
                                mIndTempSupMin = cont1
                            End If
                        End If
                        sPar(1) += (0.5 * (mTempSup(1, cont0 + i - 1) + mTempSup(1, cont0 + i))) * deltaY(M(0) + M(1) + M(2) + i)
                        lPar(1) += deltaY(M(0) + M(1) + M(2) + i)
                    Next
                    cont1 += N(1) + N(2) + nTot + N(dimN - 1) + 1
                    mTempSup(1, cont0 + M(3)) = temp(cont1)
                    mXsup(1, cont0 + M(3)) = mXsup(1, cont0 + M(3) - 1) + deltaY(M(0) + M(1) + M(2) + M(3))
                    If cliBint(1) = 2 Then
                        If mTempSupIntMin > mTempSup(1, cont0 + M(3)) Then
                            mTempSupIntMin = mTempSup(1, cont0 + M(3))
                            mIndTempSupMin = cont1
                        End If
                    End If
                    sPar(1) += (0.5 * (mTempSup(1, cont0 + M(3) - 1) + mTempSup(1, cont0 + M(3)))) * deltaY(M(0) + M(1) + M(2) + M(3))
                    lPar(1) += deltaY(M(0) + M(1) + M(2) + M(3))

                    cont0 += M(3)
                    For i = 1 To N(dimN)
                        cont1 += 1
                        mTempSup(1, cont0 + i) = temp(cont1)
                        mXsup(1, cont0 + i) = mXsup(1, cont0 + i - 1) + deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + i)
                        If cliBint(1) = 2 Then
                            If mTempSupIntMin > mTempSup(1, cont0 + i) Then
                                mTempSupIntMin = mTempSup(1, cont0 + i)
                                mIndTempSupMin = cont1
                            End If
                        End If
                        sSol(1) += (0.5 * (mTempSup(1, cont0 + i - 1) + mTempSup(1, cont0 + i))) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + i)
                        lSol(1) += deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + i)
                    Next

                End If
            End If
        Else
            ' Band 1 exists and already reaches N(dimN - 1) further right, so the walk enters band
            ' 1's first row at position nTot, crosses those columns, then climbs band 1 with rows
            ' of nTot + N(dimN - 1) + 1 nodes.
            cont1 += nTot + 1
            mTempSup(1, M(0)) = temp(cont1)
            mXsup(1, M(0)) = mXsup(1, M(0) - 1) + deltaY(M(0))
            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, M(0)) Then
                    mTempSupIntMin = mTempSup(1, M(0))
                    mIndTempSupMin = cont1
                End If
            End If
            sPar(1) += (0.5 * (mTempSup(1, M(0) - 1) + mTempSup(1, M(0)))) * deltaY(M(0))
            lPar(1) += deltaY(M(0))
            cont0 += M(0)

            For i = 1 To N(dimN - 1)
                cont1 += 1
                mTempSup(1, cont0 + i) = temp(cont1)
                mXsup(1, cont0 + i) = mXsup(1, cont0 + i - 1) + deltaX(N(0) + N(1) + N(2) + nTot + i)
                If cliBint(1) = 2 Then
                    If mTempSupIntMin > mTempSup(1, cont0 + i) Then
                        mTempSupIntMin = mTempSup(1, cont0 + i)
                        mIndTempSupMin = cont1
                    End If
                End If
                sSol(1) += (0.5 * (mTempSup(1, cont0 + i - 1) + mTempSup(1, cont0 + i))) * deltaX(N(0) + N(1) + N(2) + nTot + i)
                lSol(1) += deltaX(N(0) + N(1) + N(2) + nTot + i)
            Next
            cont0 += N(dimN - 1)
            For i = 1 To M(1) - 1
                cont1 += nTot + N(dimN - 1) + 1
                mTempSup(1, cont0 + i) = temp(cont1)
                mXsup(1, cont0 + i) = mXsup(1, cont0 + i - 1) + deltaY(M(0) + i)
                If cliBint(1) = 2 Then
                    If mTempSupIntMin > mTempSup(1, cont0 + i) Then
                        mTempSupIntMin = mTempSup(1, cont0 + i)
                        mIndTempSupMin = cont1
                    End If
                End If
                sPar(1) += (0.5 * (mTempSup(1, cont0 + i - 1) + mTempSup(1, cont0 + i))) * deltaY(M(0) + i)
                lPar(1) += deltaY(M(0) + i)
            Next
            ' From the top of band 1 the walk enters band 4 when band 3 is empty, otherwise band
            ' 3, and in both cases ends with a run over the N(dimN) columns.
            If M(3) = 0 Then
                cont1 += N(1) + N(2) + nTot + N(dimN - 1) + 1
                mTempSup(1, cont0 + M(1)) = temp(cont1)
                mXsup(1, cont0 + M(1)) = mXsup(1, cont0 + M(1) - 1) + deltaY(M(0) + M(1))
                If cliBint(1) = 2 Then
                    If mTempSupIntMin > mTempSup(1, cont0 + M(1)) Then
                        mTempSupIntMin = mTempSup(1, cont0 + M(1))
                        mIndTempSupMin = cont1
                    End If
                End If
                sPar(1) += (0.5 * (mTempSup(1, cont0 + M(1) - 1) + mTempSup(1, cont0 + M(1)))) * deltaY(M(0) + M(1))
                lPar(1) += deltaY(M(0) + M(1))
                cont0 += M(1)
                For i = 1 To N(dimN)
                    cont1 += 1

                    mTempSup(1, cont0 + i) = temp(cont1)
                    mXsup(1, cont0 + i) = mXsup(1, cont0 + i - 1) + deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + i)
                    If cliBint(1) = 2 Then
                        If mTempSupIntMin > mTempSup(1, cont0 + i) Then
                            mTempSupIntMin = mTempSup(1, cont0 + i)
                            mIndTempSupMin = cont1
                        End If
                    End If
                    sSol(1) += (0.5 * (mTempSup(1, cont0 + i - 1) + mTempSup(1, cont0 + i))) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + i)
                    lSol(1) += deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + i)
                Next

            Else
                cont1 += N(2) + nTot + N(dimN - 1) + 1
                mTempSup(1, cont0 + M(1)) = temp(cont1)
                mXsup(1, cont0 + M(1)) = mXsup(1, cont0 + M(1) - 1) + deltaY(M(0) + M(1))
                If cliBint(1) = 2 Then
                    If mTempSupIntMin > mTempSup(1, cont0 + M(1)) Then
                        mTempSupIntMin = mTempSup(1, cont0 + M(1))
                        mIndTempSupMin = cont1
                    End If
                End If
                sPar(1) += (0.5 * (mTempSup(1, cont0 + M(1) - 1) + mTempSup(1, cont0 + M(1)))) * deltaY(M(0) + M(1))
                lPar(1) += deltaY(M(0) + M(1))
                cont0 += M(1)
                For i = 1 To M(3) - 1
                    cont1 += N(2) + nTot + N(dimN - 1) + 1
                    mTempSup(1, cont0 + i) = temp(cont1)
                    mXsup(1, cont0 + i) = mXsup(1, cont0 + i - 1) + deltaY(M(0) + M(1) + i)
                    If cliBint(1) = 2 Then
                        If mTempSupIntMin > mTempSup(1, cont0 + i) Then
                            mTempSupIntMin = mTempSup(1, cont0 + i)
                            mIndTempSupMin = cont1
                        End If
                    End If
                    sPar(1) += (0.5 * (mTempSup(1, cont0 + i - 1) + mTempSup(1, cont0 + i))) * deltaY(M(0) + M(1) + i)
                    lPar(1) += deltaY(M(0) + M(1) + i)
                Next
                cont1 += N(1) + N(2) + nTot + N(dimN - 1) + 1
                mTempSup(1, cont0 + M(3)) = temp(cont1)
                mXsup(1, cont0 + M(3)) = mXsup(1, cont0 + M(3) - 1) + deltaY(M(0) + M(1) + M(3))
                If cliBint(1) = 2 Then
                    If mTempSupIntMin > mTempSup(1, cont0 + M(3)) Then
                        mTempSupIntMin = mTempSup(1, cont0 + M(3))
                        mIndTempSupMin = cont1
                    End If
                End If
                sPar(1) += (0.5 * (mTempSup(1, cont0 + M(3) - 1) + mTempSup(1, cont0 + M(3)))) * deltaY(M(0) + M(1) + M(3))
                lPar(1) += deltaY(M(0) + M(1) + M(3))
                cont0 += M(3)
                For i = 1 To N(dimN)
                    cont1 += 1
                    mTempSup(1, cont0 + i) = temp(cont1)
                    mXsup(1, cont0 + i) = mXsup(1, cont0 + i - 1) + deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + i)
                    If cliBint(1) = 2 Then
                        If mTempSupIntMin > mTempSup(1, cont0 + i) Then
                            mTempSupIntMin = mTempSup(1, cont0 + i)
                            mIndTempSupMin = cont1
                        End If
                    End If
                    sSol(1) += (0.5 * (mTempSup(1, cont0 + i - 1) + mTempSup(1, cont0 + i))) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + i)
                    lSol(1) += deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + i)
                Next

            End If
        End If

        'Parete sup (ext.)	
        '------------------
        'conto il numero di elementi del vettore temp che mi servono

        cont0 = 0
        ' Adding the node count of the next row moves from the last node of one row to the last
        ' node of the next. The first walk ended at the last node of the first row above band 3;
        ' this skips the rest of band 4, whose final step lands N(0) nodes short of the wider band
        ' 5 row, then every row of bands 5 and 6, reaching the last node of band 6's top row.
        If M(4) > 0 Then
            cont1 += M(4) * (N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1) + N(0)
        End If
        cont1 += M(5) * (N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1) + M(6) * (N(4) + N(5) + nTot + N(dimN - 1) + N(dimN) + 1)
        mTempSup(2, 0) = temp(cont1)
        mXsup(2, 0) = 0
        If cliBint(2) = 2 Then
            If mTempSupIntMin > mTempSup(2, 0) Then
                mTempSupIntMin = mTempSup(2, 0)
                mIndTempSupMin = cont1
            End If
        End If
        ' The second walk runs left along that top row with cont1 decreasing, over the outer
        ' N(dimN - 1) + N(dimN) columns; deltaX is read from the right end backwards so each
        ' spacing matches the pair of nodes just passed.
        For i = 1 To N(dimN - 1) + N(dimN)
            cont1 -= 1
            mTempSup(2, cont0 + i) = temp(cont1)
            mXsup(2, cont0 + i) = mXsup(2, cont0 + i - 1) + deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1 - i)
            If cliBint(2) = 2 Then
                If mTempSupIntMin > mTempSup(2, cont0 + i) Then
                    mTempSupIntMin = mTempSup(2, cont0 + i)
                    mIndTempSupMin = cont1
                End If
            End If
            sSol(2) += (0.5 * (mTempSup(2, cont0 + i - 1) + mTempSup(2, cont0 + i))) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1 - i)
            lSol(2) += deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1 - i)
        Next

        Dim indice As Integer
        cont0 += N(dimN - 1) + N(dimN)
        ' indice is the row count of bands 0 to 6, the base for deltaY indices of the upper bands;
        ' cont_int, xFin and xMax are reused as counters of upper rows passed, right-side columns
        ' removed and left-side columns removed.
        indice = M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6)
        Dim cont_int As Integer = 0
        xFin = 0
        xMax = 0

        ' For each upper band the walk first moves left over the N(dimN - i + 7) columns the band
        ' loses on the right (into lSol(5) and sSol(5)), then climbs its M(i) rows along the new
        ' right edge (into lPar(5) and sPar(5)).
        For i = 9 To dimM
            For j = 1 To N(dimN - i + 7)
                cont1 -= 1
                mTempSup(2, cont0 + j) = temp(cont1)
                mXsup(2, cont0 + j) = mXsup(2, cont0 + j - 1) + deltaX(N(0) + N(1) + N(2) + nTot - xFin + 1 - j)
                If cliBint(2) = 2 Then
                    If mTempSupIntMin > mTempSup(2, cont0 + j) Then
                        mTempSupIntMin = mTempSup(2, cont0 + j)
                        mIndTempSupMin = cont1
                    End If
                End If
                sSol(5) += (0.5 * (mTempSup(2, cont0 + j - 1) + mTempSup(2, cont0 + j))) * deltaX(N(0) + N(1) + N(2) + nTot - xFin + 1 - j)
                lSol(5) += deltaX(N(0) + N(1) + N(2) + nTot - xFin + 1 - j)
            Next
            cont0 += N(dimN - i + 7)
            cont_int += M(i)
            xMax += N(i - 3)
            ' The first climb step of a band depends on whether M(7) is below the upper rows
            ' counted so far including this band, which decides if the rows above still carry
            ' N(5). For i = 9 the step also passes the outer N(dimN - 1) + N(dimN) nodes at the
            ' right end of band 6's top row.
            If M(7) < cont_int Then
                If i = 9 Then
                    cont1 += nTot - xMax + N(dimN - 1) + N(dimN) + 1
                Else
                    cont1 += nTot - xFin - xMax + 1
                End If
            Else
                If i = 9 Then
                    cont1 += N(5) + nTot + N(dimN - 1) + N(dimN) + 1
                Else
                    cont1 += N(5) + nTot - xFin + 1
                End If
            End If
            mTempSup(2, cont0 + 1) = temp(cont1)
            ' The first climbed node uses deltaY(indice + 1), the band's first row spacing; later
            ' ones use indice + j, and indice grows by M(i) after the band.
            mXsup(2, cont0 + 1) = mXsup(2, cont0) + deltaY(indice + 1)
            If cliBint(2) = 2 Then
                If mTempSupIntMin > mTempSup(2, cont0 + 1) Then
                    mTempSupIntMin = mTempSup(2, cont0 + 1)
                    mIndTempSupMin = cont1
                End If
            End If
            sPar(5) += (0.5 * (mTempSup(2, cont0) + mTempSup(2, cont0 + 1))) * deltaY(indice + 1)
            lPar(5) += deltaY(indice + 1)
            xFin += N(dimN - i + 7)
            For j = 2 To M(i)
                If M(7) < cont_int Then
                    cont1 += nTot - xFin - xMax + 1
                Else
                    cont1 += N(5) + nTot - xFin + 1
                End If
                mTempSup(2, cont0 + j) = temp(cont1)
                mXsup(2, cont0 + j) = mXsup(2, cont0 + j - 1) + deltaY(indice + j)
                If cliBint(2) = 2 Then
                    If mTempSupIntMin > mTempSup(2, cont0 + j) Then
                        mTempSupIntMin = mTempSup(2, cont0 + j)
                        mIndTempSupMin = cont1
                    End If
                End If
                sPar(5) += (0.5 * (mTempSup(2, cont0 + j - 1) + mTempSup(2, cont0 + j))) * deltaY(indice + j)
                lPar(5) += deltaY(indice + j)
            Next
            cont0 += M(i)
            indice += M(i)
        Next
        'Parete dx (int.)
        '----------------
        cont0 = 0
        ' The third walk starts at node 0 and climbs the first node of each row; adding the
        ' current row's node count moves from a row's first node to the first node of the next
        ' row.
        cont1 = 0
        mTempSup(0, 0) = temp(cont1)
        mXsup(0, 0) = 0
        If cliBint(0) = 2 Then
            If mTempSupIntMin > mTempSup(0, 0) Then
                mTempSupIntMin = mTempSup(0, 0)
                mIndTempSupMin = 0
            End If
        End If
        For i = 1 To M(0) - 1
            cont1 += nTot + 1
            mTempSup(0, i) = temp(cont1)
            mXsup(0, i) = mXsup(0, i - 1) + deltaY(i)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i) Then
                    mTempSupIntMin = mTempSup(0, i)
                    mIndTempSupMin = cont1
                End If
            End If
            lPar(0) += deltaY(i)
            sPar(0) += (0.5 * (mTempSup(0, i - 1) + mTempSup(0, i))) * deltaY(i)
        Next

        ' With no columns left of band 0, bands 0 and 1 share the left edge, so this branch only
        ' climbs: band 0 rows add nTot + 1, band 1 rows add nTot + N(dimN - 1) + 1, and no
        ' horizontal totals are touched.
        If N(0) + N(1) + N(2) = 0 Then
            cont1 += nTot + 1
            mTempSup(0, M(0)) = temp(cont1)
            mXsup(0, M(0)) = mXsup(0, M(0) - 1) + deltaY(M(0))
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, M(0)) Then
                    mTempSupIntMin = mTempSup(0, M(0))
                    mIndTempSupMin = cont1
                End If
            End If
            lPar(0) += deltaY(M(0))
            sPar(0) += (0.5 * (mTempSup(0, M(0) - 1) + mTempSup(0, M(0)))) * deltaY(M(0))
            cont0 = M(0)
            For i = 1 To M(1)
                cont1 += nTot + N(dimN - 1) + 1
                mTempSup(0, cont0 + i) = temp(cont1)
                mXsup(0, cont0 + i) = mXsup(0, cont0 + i - 1) + deltaY(M(0) + i)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, cont0 + i) Then
                        mTempSupIntMin = mTempSup(0, cont0 + i)
                        mIndTempSupMin = cont1
                    End If
                End If
                lPar(0) += deltaY(M(0) + i)
                sPar(0) += (0.5 * (mTempSup(0, cont0 + i - 1) + mTempSup(0, cont0 + i))) * deltaY(M(0) + i)
            Next

            cont0 += M(1)
        Else

            ' Columns lie left of band 0, so the edge steps outward. Climbing onto a row that
            ' starts further left adds the current row's node count plus the position of the same
            ' x in the new row, after which the walk moves left with cont1 decreasing, reading
            ' deltaX backwards into lSol(0) and sSol(0).
            If M(1) = 0 Then
                If M(2) = 0 Then
                    If M(3) = 0 Then
                        cont1 += N(1) + N(2) + nTot + 1
                        mTempSup(0, M(0)) = temp(cont1)
                        mXsup(0, M(0)) = mXsup(0, M(0) - 1) + deltaY(M(0))
                        If cliBint(0) = 2 Then
                            ' Unlike the other checks, this one also replaces the minimum when it
                            ' is exactly 0.
                            If mTempSupIntMin > mTempSup(0, M(0)) Or mTempSupIntMin = 0 Then
                                mTempSupIntMin = mTempSup(0, M(0))
                                mIndTempSupMin = cont1
                            End If
                        End If
                        lPar(0) += deltaY(M(0))
                        sPar(0) += (0.5 * (mTempSup(0, M(0) - 1) + mTempSup(0, M(0)))) * deltaY(M(0))
                        cont0 = M(0)
                    Else

                        cont1 += N(2) + nTot + 1
                        mTempSup(0, M(0)) = temp(cont1)
                        mXsup(0, M(0)) = mXsup(0, M(0) - 1) + deltaY(M(0))
                        If cliBint(0) = 2 Then
                            If mTempSupIntMin > mTempSup(0, M(0)) Then
                                mTempSupIntMin = mTempSup(0, M(0))
                                mIndTempSupMin = cont1
                            End If
                        End If
                        lPar(0) += deltaY(M(0))
                        sPar(0) += (0.5 * (mTempSup(0, M(0) - 1) + mTempSup(0, M(0)))) * deltaY(M(0))
                        cont0 = M(0)
                        ' Band 3 (band 2 empty) starts N(2) columns further left than band 0, so
                        ' the walk lands at position N(2) of band 3's first row and moves left
                        ' over those N(2) columns before climbing.
                        For i = 1 To N(2)
                            cont1 -= 1
                            mTempSup(0, cont0 + i) = temp(cont1)
                            mXsup(0, cont0 + i) = mXsup(0, cont0 + i - 1) + deltaX(N(0) + N(1) + N(2) + 1 - i)
                            If cliBint(0) = 2 Then
                                If mTempSupIntMin > mTempSup(0, cont0 + i) Then
                                    mTempSupIntMin = mTempSup(0, cont0 + i)
                                    mIndTempSupMin = cont1
                                End If
                            End If
                            sSol(0) += (0.5 * (mTempSup(0, cont0 + i - 1) + mTempSup(0, cont0 + i))) * deltaX(N(0) + N(1) + N(2) + 1 - i)
                            lSol(0) += deltaX(N(0) + N(1) + N(2) + 1 - i)
                        Next
                        cont0 += N(2)
                        ' Inside band 3 each step adds one row of N(2) + nTot + N(dimN - 1) + 1
                        ' nodes; the last step lands in band 4, whose row starts N(1) further
                        ' left, so it adds N(1) more.
                        For i = 1 To M(3)
                            If i = M(3) Then
                                cont1 += N(1) + N(2) + nTot + N(dimN - 1) + 1
                            Else
                                cont1 += N(2) + nTot + N(dimN - 1) + 1
                            End If

                            mTempSup(0, cont0 + i) = temp(cont1)
                            mXsup(0, cont0 + i) = mXsup(0, cont0 + i - 1) + deltaY(M(0) + i)
                            If cliBint(0) = 2 Then
                                If mTempSupIntMin > mTempSup(0, cont0 + i) Then
                                    mTempSupIntMin = mTempSup(0, cont0 + i)
                                    mIndTempSupMin = cont1
                                End If
                            End If
                            sPar(0) += (0.5 * (mTempSup(0, cont0 + i - 1) + mTempSup(0, cont0 + i))) * deltaY(M(0) + i)
                            lPar(0) += deltaY(M(0) + i)
                        Next
                        cont0 += M(3)
                    End If

                Else
                    cont1 += N(2) + nTot + 1
                    mTempSup(0, M(0)) = temp(cont1)
                    mXsup(0, M(0)) = mXsup(0, M(0) - 1) + deltaY(M(0))
                    If cliBint(0) = 2 Then
                        If mTempSupIntMin > mTempSup(0, cont0 + M(0)) Then
                            mTempSupIntMin = mTempSup(0, cont0 + M(0))
                            mIndTempSupMin = cont1
                        End If
                    End If
                    lPar(0) += deltaY(M(0))
                    sPar(0) += (0.5 * (mTempSup(0, M(0) - 1) + mTempSup(0, M(0)))) * deltaY(M(0))
                    cont0 = M(0)
                    For i = 1 To N(2)
                        cont1 -= 1
                        mTempSup(0, cont0 + i) = temp(cont1)
                        mXsup(0, cont0 + i) = mXsup(0, cont0 + i - 1) + deltaX(N(0) + N(1) + N(2) + 1 - i)
                        If cliBint(0) = 2 Then
                            If mTempSupIntMin > mTempSup(0, cont0 + i) Then
                                mTempSupIntMin = mTempSup(0, cont0 + i)
                                mIndTempSupMin = cont1
                            End If
                        End If
                        sSol(0) += (0.5 * (mTempSup(0, cont0 + i - 1) + mTempSup(0, cont0 + i))) * deltaX(N(0) + N(1) + N(2) + 1 - i)
                        lSol(0) += deltaX(N(0) + N(1) + N(2) + 1 - i)
                    Next
                    cont0 += N(2)
                    For i = 1 To M(2)
                        ' With band 3 empty the last climb of band 2 lands in band 4 at position
                        ' N(1), hence the extra N(1); otherwise band 3 starts at the same column
                        ' as band 2 and a plain row count is added.
                        If i = M(2) And M(3) = 0 Then
                            cont1 += N(1) + N(2) + nTot + 1
                        Else
                            cont1 += N(2) + nTot + 1
                        End If

                        mTempSup(0, cont0 + i) = temp(cont1)
                        mXsup(0, cont0 + i) = mXsup(0, cont0 + i - 1) + deltaY(M(0) + i)
                        If cliBint(0) = 2 Then
                            If mTempSupIntMin > mTempSup(0, cont0 + i) Then
                                mTempSupIntMin = mTempSup(0, cont0 + i)
                                mIndTempSupMin = cont1
                            End If
                        End If
                        sPar(0) += (0.5 * (mTempSup(0, cont0 + i - 1) + mTempSup(0, cont0 + i))) * deltaY(M(0) + i)
                        lPar(0) += deltaY(M(0) + i)
                    Next

                    cont0 += M(2)
                    If M(3) > 0 Then
                        For i = 1 To M(3)
                            If i = M(3) Then
                                cont1 += N(1) + N(2) + nTot + N(dimN - 1) + 1
                            Else
                                cont1 += N(2) + nTot + N(dimN - 1) + 1
                            End If

                            mTempSup(0, cont0 + i) = temp(cont1)
                            mXsup(0, cont0 + i) = mXsup(0, cont0 + i - 1) + deltaY(M(0) + M(2) + i)
                            If cliBint(0) = 2 Then
                                If mTempSupIntMin > mTempSup(0, cont0 + i) Then
                                    mTempSupIntMin = mTempSup(0, cont0 + i)
                                    mIndTempSupMin = cont1
                                End If
                            End If
                            sPar(0) += (0.5 * (mTempSup(0, cont0 + i - 1) + mTempSup(0, cont0 + i))) * deltaY(M(0) + M(2) + i)
                            lPar(0) += deltaY(M(0) + M(2) + i)
                        Next
                        cont0 += M(3)
                    End If
                End If
            Else
                cont1 += nTot + 1
                mTempSup(0, M(0)) = temp(cont1)
                mXsup(0, M(0)) = mXsup(0, M(0) - 1) + deltaY(M(0))
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, cont0 + M(0)) Then
                        mTempSupIntMin = mTempSup(0, cont0 + M(0))
                        mIndTempSupMin = cont1
                    End If
                End If
                lPar(0) += deltaY(M(0))
                sPar(0) += (0.5 * (mTempSup(0, M(0) - 1) + mTempSup(0, M(0)))) * deltaY(M(0))
                cont0 = M(0)
                ' Inside band 1 each step adds its row count; the last step adds an extra shift to
                ' reach the same x in the next, further-left row, chosen by whether band 3 exists.
                For i = 1 To M(1)
                    If i = M(1) Then
                        If M(3) = 0 Then
                            cont1 += N(1) + nTot + N(dimN - 1) + 1
                        Else
                            cont1 += N(2) + nTot + N(dimN - 1) + 1
                        End If
                    Else
                        cont1 += nTot + N(dimN - 1) + 1
                    End If

                    mTempSup(0, cont0 + i) = temp(cont1)
                    mXsup(0, cont0 + i) = mXsup(0, cont0 + i - 1) + deltaY(M(0) + i)
                    If cliBint(0) = 2 Then
                        If mTempSupIntMin > mTempSup(0, cont0 + i) Then
                            mTempSupIntMin = mTempSup(0, cont0 + i)
                            mIndTempSupMin = cont1
                        End If
                    End If
                    lPar(0) += deltaY(M(0) + i)
                    sPar(0) += (0.5 * (mTempSup(0, cont0 + i - 1) + mTempSup(0, cont0 + i))) * deltaY(M(0) + i)
                Next

                cont0 += M(1)
                ' Band 3 follows band 1: the walk moves left over N(2) columns, climbs band 3 and
                ' lands in band 4 with the N(1) shift on its last step.
                If M(3) > 0 Then
                    For i = 1 To N(2)
                        cont1 -= 1
                        mTempSup(0, cont0 + i) = temp(cont1)
                        mXsup(0, cont0 + i) = mXsup(0, cont0 + i - 1) + deltaX(N(0) + N(1) + N(2) + 1 - i)
                        If cliBint(0) = 2 Then
                            If mTempSupIntMin > mTempSup(0, cont0 + i) Then
                                mTempSupIntMin = mTempSup(0, cont0 + i)
                                mIndTempSupMin = cont1
                            End If
                        End If
                        sSol(0) += (0.5 * (mTempSup(0, cont0 + i - 1) + mTempSup(0, cont0 + i))) * deltaX(N(0) + N(1) + N(2) + 1 - i)
                        lSol(0) += deltaX(N(0) + N(1) + N(2) + 1 - i)
                    Next
                    cont0 += N(2)
                    For i = 1 To M(3)
                        If i = M(3) Then
                            cont1 += N(1) + N(2) + nTot + N(dimN - 1) + 1
                        Else
                            cont1 += N(2) + nTot + N(dimN - 1) + 1
                        End If
                        mTempSup(0, cont0 + i) = temp(cont1)
                        mXsup(0, cont0 + i) = mXsup(0, cont0 + i - 1) + deltaY(M(0) + M(1) + i)
                        If cliBint(0) = 2 Then
                            If mTempSupIntMin > mTempSup(0, cont0 + i) Then
                                mTempSupIntMin = mTempSup(0, cont0 + i)
                                mIndTempSupMin = cont1
                            End If
                        End If
                        sPar(0) += (0.5 * (mTempSup(0, cont0 + i - 1) + mTempSup(0, cont0 + i))) * deltaY(M(0) + M(1) + i)
                        lPar(0) += deltaY(M(0) + M(1) + i)
                    Next
                    cont0 += M(3)
                End If
            End If

            ' All branches meet here: move left over N(1) columns, climb band 4 (its last step
            ' adds N(0) to reach the same x in the full-width band 5 row), move left over N(0),
            ' climb band 5. Vertical pieces of bands 4 and 5 go to lPar(3) and sPar(3), horizontal
            ' ones to lSol(0) and sSol(0).
            For i = 1 To N(1)
                cont1 -= 1
                mTempSup(0, cont0 + i) = temp(cont1)
                mXsup(0, cont0 + i) = mXsup(0, cont0 + i - 1) + deltaX(N(0) + N(1) + 1 - i)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, cont0 + i) Then
                        mTempSupIntMin = mTempSup(0, cont0 + i)
                        mIndTempSupMin = cont1
                    End If
                End If
                sSol(0) += (0.5 * (mTempSup(0, cont0 + i - 1) + mTempSup(0, cont0 + i))) * deltaX(N(0) + N(1) + 1 - i)
                lSol(0) += deltaX(N(0) + N(1) + 1 - i)
            Next
            cont0 += N(1)
            For i = 1 To M(4)
                If i = M(4) Then
                    cont1 += N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1
                Else
                    cont1 += N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1
                End If
                mTempSup(0, cont0 + i) = temp(cont1)
                mXsup(0, cont0 + i) = mXsup(0, cont0 + i - 1) + deltaY(M(0) + M(1) + M(2) + M(3) + i)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, cont0 + i) Then
                        mTempSupIntMin = mTempSup(0, cont0 + i)
                        mIndTempSupMin = cont1
                    End If
                End If
                sPar(3) += (0.5 * (mTempSup(0, cont0 + i - 1) + mTempSup(0, cont0 + i))) * deltaY(M(0) + M(1) + M(2) + M(3) + i)
                lPar(3) += deltaY(M(0) + M(1) + M(2) + M(3) + i)
            Next
            cont0 += M(4)
            For i = 1 To N(0)
                cont1 -= 1
                mTempSup(0, cont0 + i) = temp(cont1)
                mXsup(0, cont0 + i) = mXsup(0, cont0 + i - 1) + deltaX(N(0) + 1 - i)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, cont0 + i) Then
                        mTempSupIntMin = mTempSup(0, cont0 + i)
                        mIndTempSupMin = cont1
                    End If
                End If

                sSol(0) += (0.5 * (mTempSup(0, cont0 + i - 1) + mTempSup(0, cont0 + i))) * deltaX(N(0) + 1 - i)
                lSol(0) += deltaX(N(0) + 1 - i)
            Next
            cont0 += N(0)
            For i = 1 To M(5)
                cont1 += N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1
                mTempSup(0, cont0 + i) = temp(cont1)
                mXsup(0, cont0 + i) = mXsup(0, cont0 + i - 1) + deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + i)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, cont0 + i) Then
                        mTempSupIntMin = mTempSup(0, cont0 + i)
                        mIndTempSupMin = cont1
                    End If
                End If
                sPar(3) += (0.5 * (mTempSup(0, cont0 + i - 1) + mTempSup(0, cont0 + i))) * deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + i)
                lPar(3) += deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + i)
            Next
            cont0 += M(5)
        End If
        ' From the first node of band 5's top row the walk turns right: over N(3) columns, up band
        ' 6 whose rows start after N(3), then over N(4) columns. Horizontal pieces go to lSol(3)
        ' and sSol(3) with deltaX read forwards from index 1, vertical ones to lPar(3) and
        ' sPar(3).
        indice = M(0) + M(1) + M(2) + M(3) + M(4) + M(5)

        For i = 1 To N(3)
            cont1 += 1
            mTempSup(0, cont0 + i) = temp(cont1)
            mXsup(0, cont0 + i) = mXsup(0, cont0 + i - 1) + deltaX(i)

            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, cont0 + i) Then
                    mTempSupIntMin = mTempSup(0, cont0 + i)
                    mIndTempSupMin = cont1
                End If
            End If

            sSol(3) += 0.5 * (mTempSup(0, cont0 + i - 1) + mTempSup(0, cont0 + i)) * deltaX(i)
            lSol(3) += deltaX(i)
        Next
        cont0 += N(3)
        For i = 1 To M(6)
            cont1 += N(4) + N(5) + nTot + N(dimN - 1) + N(dimN) + 1
            mTempSup(0, cont0 + i) = temp(cont1)
            mXsup(0, cont0 + i) = mXsup(0, cont0 + i - 1) + deltaY(indice + i)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, cont0 + i) Then
                    mTempSupIntMin = mTempSup(0, cont0 + i)
                    mIndTempSupMin = cont1
                End If
            End If
            sPar(3) += (0.5 * (mTempSup(0, cont0 + i - 1) + mTempSup(0, cont0 + i))) * deltaY(indice + i)
            lPar(3) += deltaY(indice + i)
        Next
        cont0 += M(6)

        For i = 1 To N(4)
            cont1 += 1
            mTempSup(0, cont0 + i) = temp(cont1)
            mXsup(0, cont0 + i) = mXsup(0, cont0 + i - 1) + deltaX(N(3) + i)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, cont0 + i) Then
                    mTempSupIntMin = mTempSup(0, cont0 + i)
                    mIndTempSupMin = cont1
                End If
            End If
            sSol(3) += (0.5 * (mTempSup(0, cont0 + i - 1) + mTempSup(0, cont0 + i))) * deltaX(N(3) + i)
            lSol(3) += deltaX(N(3) + i)
        Next
        cont0 += N(4)
        ' indice is now the row count of bands 0 to 6; the upper climbs read deltaY at indice +
        ' xMax + j, xMax counting upper rows already climbed.
        indice += M(6)

        'PARTI VERTICALI 
        '***************
        'VALORI NECESSARI:
        'xFin: ascissa in x dell'ultimo nodo del campo prima dei condensatori
        'xMax: ascissa in x dell'ultimo nodo del condensatore sx

        Dim xPrec As Integer = N(5) + nTot
        ' xPrec is the number of nodes right of the walk in the current row, starting at N(5) +
        ' nTot; a climb adds xPrec + 1 to reach the node above on the inner edge. The N(5) columns
        ' are crossed together with N(i - 3) in the band whose starting row count xMax equals
        ' M(7); other bands cross only their N(i - 3).
        xFin = 0
        xMax = 0
        For i = 9 To dimM
            If M(7) = xMax Then
                For j = 1 To N(5) + N(i - 3)
                    cont1 += 1
                    mTempSup(0, cont0 + j) = temp(cont1)
                    mXsup(0, cont0 + j) = mXsup(0, cont0 + j - 1) + deltaX(N(3) + N(4) + j)
                    If cliBint(0) = 2 Then
                        If mTempSupIntMin > mTempSup(0, cont0 + j) Then
                            mTempSupIntMin = mTempSup(0, cont0 + j)
                            mIndTempSupMin = cont1
                        End If
                    End If
                    sSol(4) += (0.5 * (mTempSup(0, cont0 + j - 1) + mTempSup(0, cont0 + j))) * deltaX(N(3) + N(4) + j)
                    lSol(4) += deltaX(N(3) + N(4) + j)
                Next
                cont0 += N(5) + N(i - 3)
                xPrec -= (N(5) + N(i - 3))
                xFin += N(i - 3)
            Else
                For j = 1 To N(i - 3)
                    cont1 += 1
                    mTempSup(0, cont0 + j) = temp(cont1)
                    mXsup(0, cont0 + j) = mXsup(0, cont0 + j - 1) + deltaX(N(0) + N(1) + N(2) + xFin + j)
                    If cliBint(0) = 2 Then
                        If mTempSupIntMin > mTempSup(0, cont0 + j) Then
                            mTempSupIntMin = mTempSup(0, cont0 + j)
                            mIndTempSupMin = cont1
                        End If
                    End If
                    sSol(4) += (0.5 * (mTempSup(0, cont0 + j - 1) + mTempSup(0, cont0 + j))) * deltaX(N(0) + N(1) + N(2) + xFin + j)
                    lSol(4) += deltaX(N(0) + N(1) + N(2) + xFin + j)
                Next
                cont0 += N(i - 3)
                xPrec -= N(i - 3)
                xFin += N(i - 3)
            End If

            ' For i = 9 the climb also passes the outer N(dimN - 1) + N(dimN) nodes at the right
            ' end of band 6's top row, which upper rows do not have.
            If i = 9 Then
                cont1 += xPrec + N(dimN - 1) + N(dimN) + 1
            Else
                cont1 += xPrec + 1
            End If

            mTempSup(0, cont0 + 1) = temp(cont1)
            mXsup(0, cont0 + 1) = mXsup(0, cont0) + deltaY(indice + xMax + 1)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, cont0 + 1) Then
                    mTempSupIntMin = mTempSup(0, cont0 + 1)
                    mIndTempSupMin = cont1
                End If
            End If
            sPar(4) += (0.5 * (mTempSup(0, cont0) + mTempSup(0, cont0 + 1))) * deltaY(indice + xMax + 1)
            lPar(4) += deltaY(indice + xMax + 1)
            ' After the first climb the rows have lost the N(dimN - i + 7) right-side columns, so
            ' the remaining steps of this band add the reduced xPrec + 1.
            xPrec -= N(dimN - i + 7)
            For j = 2 To M(i)
                cont1 += xPrec + 1
                mTempSup(0, cont0 + j) = temp(cont1)
                mXsup(0, cont0 + j) = mXsup(0, cont0 + j - 1) + deltaY(indice + xMax + j)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, cont0 + j) Then
                        mTempSupIntMin = mTempSup(0, cont0 + j)
                        mIndTempSupMin = cont1
                    End If
                End If
                sPar(4) += (0.5 * (mTempSup(0, cont0 + j - 1) + mTempSup(0, cont0 + j))) * deltaY(indice + xMax + j)
                lPar(4) += deltaY(indice + xMax + j)
            Next
            cont0 += M(i)
            xMax += M(i)
        Next

    End Sub

    ''' <summary>
    ''' Turns the boundary totals of CalcTempSup into heat-flow objects. Each Psi term is h times
    ''' (boundary temperature times length minus temperature integral), that is h times the integral
    ''' of the difference between boundary and surface temperature over one stretch. The cliBint
    ''' pattern then selects reference temperatures and builds FlInt1, FlInt2, FlEst1 and FlEst2
    ''' from sums of these terms with matching lengths. Patterns with all three boundaries at 2, or
    ''' none, match no If and leave the four objects as they were; mBtr is set in every case.
    ''' </summary>
    Protected Overrides Sub CalcPsi(ByVal cliTemp() As Double, ByVal cliBint() As Integer, ByVal Upar As Double, ByVal Usol As Double, ByVal Upar2 As Double, ByVal Usol2 As Double, ByVal lPar() As Double, ByVal sPar() As Double, ByVal lSol() As Double, ByVal sSol() As Double)

        'calcolo dei Psi interni al campo
        'dimensione dei vettori corrisponde al numero di controlli interni
        Dim PsiInt(3) As Double
        Dim PsiIntSol(3) As Double
        Dim PsiIntPar(2) As Double
        ' Example: cliTemp(1) = 20, lPar(1) = 2, sPar(1) = 36 (mean surface temperature 18) and
        ' hv(1) = 8 give PsiInt(1) = (40 - 36) * 8 = 32. Vertical pieces use hv and horizontal
        ' ones ho of the same boundary.
        PsiInt(1) = (cliTemp(1) * lPar(1) - sPar(1)) * hv(1)
        PsiIntSol(1) = (cliTemp(1) * lSol(1) - sSol(1)) * ho(1)
        ' For boundary 2, PsiIntPar(2) joins the vertical and horizontal pieces collected on the
        ' upper bands (slot 5), while PsiIntSol(2) keeps the first horizontal run (slot 2) apart.
        PsiIntPar(2) = (cliTemp(2) * lPar(5) - sPar(5)) * hv(2) + (cliTemp(2) * lSol(5) - sSol(5)) * ho(2)
        PsiIntSol(2) = (cliTemp(2) * lSol(2) - sSol(2)) * ho(2)

        PsiInt(0) = (cliTemp(0) * lPar(0) - sPar(0)) * hv(0)
        ' Boundary 0 keeps five terms, matching CalcTempSup's slots: climbs of the lower bands
        ' (Par 0), leftward runs (Sol 0), climbs of bands 4 to 6 (Par 3), rightward runs over N(3)
        ' and N(4) (Sol 3), and the upper bands (slot 4, vertical and horizontal together).
        PsiIntPar(0) = (cliTemp(0) * lSol(4) - sSol(4)) * ho(0) + (cliTemp(0) * lPar(4) - sPar(4)) * hv(0)
        PsiIntSol(0) = (cliTemp(0) * lSol(0) - sSol(0)) * ho(0)
        PsiIntSol(3) = (cliTemp(0) * lSol(3) - sSol(3)) * ho(0)
        PsiInt(3) = (cliTemp(0) * lPar(3) - sPar(3)) * hv(0)

        Dim Te, Ta, Tb As Double
        Dim Btr1 As Double = 1
        Dim Btr2 As Double = 1
        ' Length_scaled is the x extent of the nTot middle columns, summing deltaX from N(0) +
        ' N(1) + N(2) + 1 onward; some reference lengths below include it.
        Dim Length_scaled As Double

        'calcolo del Btr
        For i = 1 To nTot
            Length_scaled += deltaX(N(0) + N(1) + N(2) + i)
        Next

        ' Only boundary 2 has cliBint = 2: Te is its temperature, Tb and Ta the lower and higher
        ' of the other two. The boundary at Tb keeps Btr = 1, the other gets (Te - Ta)/(Te - Tb).
        ' Example: Te = 20, cliTemp(0) = 10, cliTemp(1) = 0 give Btr1 = 0.5 and Btr2 = 1; equal
        ' temperatures on boundaries 0 and 1 give 1 to both.
        If cliBint(0) < 2 And cliBint(1) < 2 And cliBint(2) = 2 Then 'parete inf
            'calcolo delle Te, Ta, Tb
            Te = cliTemp(2)
            Tb = Math.Min(cliTemp(0), cliTemp(1))
            Ta = Math.Max(cliTemp(0), cliTemp(1))

            'calcolo dei Btr necessari per ricalcolare alcuni Psi 
            'OCCHIO! Il calcolo dei flussi di calore invece deve essere fatto utilizzando Btr pari a 1

            If cliTemp(0) = Tb Then Btr1 = 1 Else Btr1 = (Te - Ta) / (Te - Tb)
            If cliTemp(1) = Tb Then Btr2 = 1 Else Btr2 = (Te - Ta) / (Te - Tb)

            'calcolo dei flussi di calore
            'flussi interni
            FlInt1 = New ClsFlusso(Te - Tb, PsiIntSol(2), lSol(2), Usol, Btr2, 0, 0)
            FlInt2 = New ClsFlusso(Te - Tb, PsiIntPar(2), lPar(5), Upar2, Btr1, 0, 0)
            'flussi esterni
            FlEst1 = New ClsFlusso(Te - Tb, -PsiIntSol(1) - PsiInt(1), lPar(3) + lSol(1) + Length_scaled, Usol, Btr2, 0, 0)
            FlEst2 = New ClsFlusso(Te - Tb, -PsiInt(0) - PsiIntSol(0) - PsiInt(3) - PsiIntSol(3) - PsiIntPar(0), lPar(4), Upar2, Btr1, 0, 0)

        End If

        ' Only boundary 1 has cliBint = 2; the same Te, Tb, Ta rules apply, with Btr1 following
        ' boundary 0 and Btr2 boundary 2.
        If cliBint(0) < 2 And cliBint(1) = 2 And cliBint(2) < 2 Then 'parete sup

            'calcolo delle Te, Ta, Tb
            Te = cliTemp(1)
            Tb = Math.Min(cliTemp(0), cliTemp(2))
            Ta = Math.Max(cliTemp(0), cliTemp(2))

            'calcolo dei Btr necessari per ricalcolare alcuni Psi 
            'OCCHIO! Il calcolo dei flussi di calore invece deve essere fatto utilizzando Btr pari a 1

            If cliTemp(0) = Tb Then Btr1 = 1 Else Btr1 = (Te - Ta) / (Te - Tb)
            If cliTemp(2) = Tb Then Btr2 = 1 Else Btr2 = (Te - Ta) / (Te - Tb)

            'calcolo dei flussi di calore
            'flussi interni
            FlInt1 = New ClsFlusso(Te - Tb, PsiInt(1), lPar(1), Upar, Btr1, 0, 0)
            FlInt2 = New ClsFlusso(Te - Tb, PsiIntSol(1), lSol(1), Usol, Btr2, 0, 0)
            'flussi esterni
            FlEst1 = New ClsFlusso(Te - Tb, -PsiInt(0) - PsiIntSol(0) - PsiInt(3) - PsiIntSol(3) - PsiIntPar(0), lPar(1) + lPar(3), Upar, Btr1, 0, 0)
            FlEst2 = New ClsFlusso(Te - Tb, -PsiIntSol(2) - PsiIntPar(2), lSol(2) + Length_scaled, Usol, Btr2, 0, 0)

        End If

        ' Boundaries 1 and 2 have cliBint = 2: Te is the mean of their temperatures and Tb that of
        ' boundary 0. Btr1 and Btr2 keep their starting value 1 and Ta is not used.
        If cliBint(0) < 2 And cliBint(1) = 2 And cliBint(2) = 2 Then 'pareti sup e inf

            'calcolo delle Te, Ta, Tb
            Te = (cliTemp(1) + cliTemp(2)) / 2
            Tb = cliTemp(0)
            'calcolo dei flussi di calore
            'flussi interni
            FlInt1 = New ClsFlusso(Te - Tb, PsiIntSol(1) + PsiInt(1), lPar(1), Upar, Btr1, 0, 0)
            FlInt2 = New ClsFlusso(Te - Tb, PsiIntSol(2) + PsiIntPar(2), lPar(5), Upar2, Btr2, 0, 0)
            'flussi esterni
            FlEst1 = New ClsFlusso(Te - Tb, -PsiInt(0) - PsiIntSol(0) - PsiInt(3), lPar(1) + lPar(3) / 2, Upar, Btr1, 0, 0)
            FlEst2 = New ClsFlusso(Te - Tb, -PsiIntPar(0) - PsiIntSol(3), lPar(4) + lPar(3) / 2, Upar2, Btr2, 0, 0)

        End If

        ' Only boundary 0 has cliBint = 2; Btr1 follows boundary 1 and Btr2 boundary 2, and half
        ' of lPar(3) goes into each internal reference length.
        If cliBint(0) = 2 And cliBint(1) < 2 And cliBint(2) < 2 Then 'sx

            'calcolo delle Te, Ta, Tb
            Te = cliTemp(0)
            Tb = Math.Min(cliTemp(1), cliTemp(2))
            Ta = Math.Max(cliTemp(1), cliTemp(2))

            'calcolo dei Btr necessari per ricalcolare alcuni Psi 
            'OCCHIO! Il calcolo dei flussi di calore invece deve essere fatto utilizzando Btr pari a 1

            If cliTemp(1) = Tb Then Btr1 = 1 Else Btr1 = (Te - Ta) / (Te - Tb)
            If cliTemp(2) = Tb Then Btr2 = 1 Else Btr2 = (Te - Ta) / (Te - Tb)

            'calcolo dei flussi di calore
            'flussi interni
            FlInt1 = New ClsFlusso(Te - Tb, PsiInt(0) + PsiIntSol(0) + PsiInt(3), lPar(1) + lPar(3) / 2, Upar, Btr1, 0, 0)
            FlInt2 = New ClsFlusso(Te - Tb, PsiIntPar(0) + PsiIntSol(3), lPar(4) + lPar(3) / 2, Upar2, Btr2, 0, 0)
            'flussi esterni
            FlEst1 = New ClsFlusso(Te - Tb, -PsiIntSol(1) - PsiInt(1), lPar(1), Upar, Btr1, 0, 0)
            FlEst2 = New ClsFlusso(Te - Tb, -PsiIntSol(2) - PsiIntPar(2), lPar(5), Upar2, Btr2, 0, 0)

        End If

        ' Boundaries 0 and 2 have cliBint = 2: Tb is boundary 1's temperature, Te the mean of the
        ' other two, and both Btr stay 1.
        If cliBint(0) = 2 And cliBint(1) < 2 And cliBint(2) = 2 Then
            'calcolo delle Te, Ta, Tb
            Tb = cliTemp(1)
            Te = (cliTemp(0) + cliTemp(2)) / 2
            'calcolo dei flussi di calore
            'flussi interni
            FlInt1 = New ClsFlusso(Te - Tb, -PsiInt(0) - PsiIntSol(0) - PsiInt(3) - PsiIntSol(3) - PsiIntPar(0), lPar(1) + lPar(3), Upar, Btr1, 0, 0)
            FlInt2 = New ClsFlusso(Te - Tb, -PsiIntSol(2) - PsiIntPar(2), lSol(2) + Length_scaled, Usol, Btr2, 0, 0)
            'flussi esterni
            FlEst1 = New ClsFlusso(Te - Tb, PsiInt(1), lPar(1), Upar, Btr1, 0, 0)
            FlEst2 = New ClsFlusso(Te - Tb, PsiIntSol(1), lSol(1), Usol, Btr2, 0, 0)

        End If


        ' Boundaries 0 and 1 have cliBint = 2: Tb is boundary 2's temperature, Te the mean of the
        ' other two, and both Btr stay 1.
        If cliBint(0) = 2 And cliBint(1) = 2 And cliBint(2) < 2 Then
            'calcolo delle Te, Ta, Tb
            Tb = cliTemp(2)
            Te = (cliTemp(0) + cliTemp(1)) / 2
            'calcolo dei flussi di calore
            'flussi interni
            FlInt1 = New ClsFlusso(Te - Tb, PsiInt(0) + PsiIntSol(0) + PsiInt(3) + PsiIntSol(3) + PsiIntPar(0), lPar(4), Upar2, Btr1, 0, 0)
            FlInt2 = New ClsFlusso(Te - Tb, PsiIntSol(1) + PsiInt(1), lPar(3) + lSol(1) + Length_scaled, Usol, Btr2, 0, 0)
            'flussi esterni
            FlEst1 = New ClsFlusso(Te - Tb, -PsiIntPar(2), lPar(5), Upar2, Btr1, 0, 0)
            FlEst2 = New ClsFlusso(Te - Tb, -PsiIntSol(2), lSol(2), Usol, Btr2, 0, 0)
        End If

        'resetto i Btr
        If Btr2 < 1 Then
            'entrambi potrebbero essere < 1?????
            mBtr = Btr2
        Else
            ' mBtr takes Btr2 when it is below 1, else Btr1; in the two-boundary patterns, and
            ' when no pattern matched, both are 1 so mBtr becomes 1.
            mBtr = Btr1
        End If

    End Sub

    ''' <summary>
    ''' Builds cumulative thicknesses for VtoEF. mSpessY(i) is the y of band i's top; mSpessY1(i) is
    ''' the y where band i's last row begins when the conditions below call for it, otherwise equal
    ''' to mSpessY(i), and for band 6 and bands from 9 on it lies one row above the band top.
    ''' mSpessX(k) holds cumulative x widths of the outer column groups.
    ''' </summary>
    Protected Overrides Sub CalcSpess()

        ReDim mSpessY(dimM)
        ReDim mSpessY1(dimM)
        mSpessY(0) = 0
        Dim contY As Integer = 0
        ' Each band's top is the previous top plus its own spacings, carried forward by copying
        ' into the next slot before summing. Example: deltaY(1..3) = 0.1, 0.2, 0.3 with M(0) = 2
        ' and M(1) = 1 give mSpessY(0) = 0.3 and mSpessY(1) = 0.6.
        For i = 0 To 8
            For j = 1 To M(i)
                mSpessY(i) += deltaY(contY + j)
            Next

            mSpessY(i + 1) = mSpessY(i)

            contY += M(i)
            mSpessY1(i) = mSpessY(i)
        Next

        ' Bands 9 onward read deltaY from the index right after band 6, so the spacings counted
        ' for bands 7 and 8 are read again for them.
        contY -= (M(7) + M(8))

        ' Replaces the value carried from band 8 so band 9 is measured from the top of band 6.
        mSpessY(9) = mSpessY(6)  'OCCHIO!!!!!!!!DA RIVEDRE!!!

        For i = 9 To dimM
            For j = 1 To M(i)
                mSpessY(i) += deltaY(contY + j)
            Next
            contY += M(i)
            ' For these bands mSpessY1 lies one row above the band top, using the first spacing
            ' after it; the last band gets no such value.
            If i < dimM Then
                mSpessY(i + 1) = mSpessY(i)
                mSpessY1(i) = mSpessY(i) + deltaY(contY + 1)
            End If
        Next
        ' The tests below lower mSpessY1 by the band's last row spacing only in the listed M and N
        ' cases, giving VtoEF a separate strip for that last row.
        mSpessY1(0) = mSpessY(0)
        If N(1) + N(2) > 0 And M(1) = 0 Then
            mSpessY1(0) = mSpessY(0) - deltaY(M(0))
        ElseIf M(1) + M(2) + M(3) + M(4) = 0 Then
            mSpessY1(0) = mSpessY(0) - deltaY(M(0))
        End If
        mSpessY1(1) = mSpessY(1)
        If M(4) = 0 Then
            If M(1) > 0 And N(0) + N(1) + N(2) > 0 Then
                mSpessY1(1) = mSpessY(1) - deltaY(M(0) + M(1))
            End If
        Else
            If M(1) > 0 And N(2) > 0 Then
                mSpessY1(1) = mSpessY(1) - deltaY(M(0) + M(1))
            End If
        End If

        If M(2) > 0 And M(3) = 0 And N(1) > 0 Then
            mSpessY1(2) = mSpessY(2) - deltaY(M(0) + M(1) + M(2))
        Else
            mSpessY1(2) = mSpessY(2)
        End If
        If M(3) > 0 And N(1) > 0 Then
            mSpessY1(3) = mSpessY(3) - deltaY(M(0) + M(1) + M(2) + M(3))
        Else
            mSpessY1(3) = mSpessY(3)
        End If
        If M(4) > 0 And N(0) > 0 Then
            mSpessY1(4) = mSpessY(4) - deltaY(M(0) + M(1) + M(2) + M(3) + M(4))
        Else
            mSpessY1(4) = mSpessY(4)
        End If
        ' One row above band 6's top, using the first spacing after band 6; VtoEF uses it as the
        ' upper limit of band 9's first row.
        mSpessY1(6) = mSpessY(6) + deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + 1)

        'OCCHIO DA RIVEDERE
        ReDim mSpessX(dimN)

        ' mSpessX(1) and mSpessX(2) measure N(0) and N(0) + N(1) columns from x = 0; mSpessX(3) to
        ' (5) start again at 0 with N(3), N(4), N(5); entries 6 onward continue from mSpessX(5)
        ' with the spacings after the first N(0) + N(1) + N(2) columns.
        For i = 1 To N(0)
            mSpessX(1) += deltaX(i)
        Next
        mSpessX(2) = mSpessX(1)
        For i = 1 To N(1)
            mSpessX(2) += deltaX(N(0) + i)
        Next
        For i = 1 To N(3)
            mSpessX(3) += deltaX(i)
        Next
        mSpessX(4) = mSpessX(3)
        For i = 1 To N(4)
            mSpessX(4) += deltaX(N(3) + i)
        Next
        mSpessX(5) = mSpessX(4)
        For i = 1 To N(5)
            mSpessX(5) += deltaX(N(3) + N(4) + i)
        Next
        Dim indice As Integer = N(0) + N(1) + N(2)
        mSpessX(6) = mSpessX(5)
        For i = 6 To dimN
            For j = 1 To N(i)
                mSpessX(i) += deltaX(indice + j)
            Next
            indice += N(i)
            If i < dimN Then
                mSpessX(i + 1) = mSpessX(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Finds the element holding point (x, y) and fills a StrVettToMat: the y tests pick a
    ''' horizontal strip, nLargh gets a row width in elements, b0 and b1 the element and node counts
    ''' of the rows below, and two XtoJ calls supply column data (j, x0, dx) and row data (i, y0,
    ''' dy). Strips are tested in increasing y, so a y on a shared limit goes to the lower strip.
    ''' The record goes to ScriviVett with bTipo before it is returned.
    ''' </summary>
    Public Overrides Function VtoEF(ByVal x As Double, ByVal y As Double, ByVal bTipo As Byte) As StrVettToMat

        Dim sTemp As StrVettToMat
        Dim vet(2) As Double
        ' te is sized 3 by 3 here and not filled by this method.
        ReDim sTemp.te(2, 2)

        ' Band 0 up to the start of its last row. XtoJ receives the value, an origin, a count, a
        ' starting index and a spacing array; the x origin mSpessX(5) goes with starting column
        ' N(0) + N(1) + N(2).
        If y >= 0 And y <= mSpessY1(0) Then
            'fascia 0
            sTemp.nLargh = nTot

            vet = XtoJ(x, mSpessX(5), nTot, N(0) + N(1) + N(2), deltaX)
            sTemp.j = vet(0)
            sTemp.x0 = vet(1)
            sTemp.dx = vet(2)

            vet = XtoJ(y, 0, M(0), 0, deltaY)
            sTemp.i = vet(0)
            sTemp.y0 = vet(1)
            sTemp.dy = vet(2)

        ElseIf y >= mSpessY1(0) And y <= mSpessY(0) Then
            'fascia 0 int sotto (ostacolo)
            If N(2) = 0 Then
                ' In this last-row strip nLargh takes a wider width than band 0's, picked by which
                ' of N(2), M(2), M(3) and M(4) are zero.
                sTemp.nLargh = N(1) + nTot
            Else
                'OCCHIO, LA FORMULA QUI SEGUENTE NON VA BENE PER LA FASCIA PRECEDENTE (solo x condensatore)
                If M(2) + M(3) + M(4) = 0 Then
                    sTemp.nLargh = N(0) + N(1) + N(2) + nTot
                Else
                    sTemp.nLargh = N(2) + nTot
                End If
            End If
            ' b0 and b1 count the M(0) - 1 rows below, nTot elements and nTot + 1 nodes each.
            ' Example: nTot = 4 and M(0) = 3 give b0 = 8 and b1 = 10.
            sTemp.b0 = nTot * (M(0) - 1)
            sTemp.b1 = (nTot + 1) * (M(0) - 1)

            vet = XtoJ(x, mSpessX(5), nTot, N(0) + N(1) + N(2), deltaX)
            sTemp.j = vet(0)
            sTemp.x0 = vet(1)
            sTemp.dx = vet(2)

            vet = XtoJ(y, mSpessY1(0), M(0), M(0) - 1, deltaY)
            sTemp.i = vet(0)
            sTemp.y0 = vet(1)
            sTemp.dy = vet(2)

        ElseIf y >= mSpessY(0) And y <= mSpessY1(1) Then
            'fascia 1
            sTemp.nLargh = nTot + N(dimN - 1)

            ' Band 1 sits on band 0 only, so b0 and b1 are band 0's full element and node counts.
            sTemp.b0 = nTot * M(0)
            sTemp.b1 = (nTot + 1) * M(0)
            vet = XtoJ(x, mSpessX(5), nTot + N(dimN - 1), N(0) + N(1) + N(2), deltaX)
            sTemp.j = vet(0)
            sTemp.x0 = vet(1)
            sTemp.dx = vet(2)

            vet = XtoJ(y, mSpessY(0), M(1), M(0), deltaY)
            sTemp.i = vet(0)
            sTemp.y0 = vet(1)
            sTemp.dy = vet(2)

        ElseIf y >= mSpessY1(1) And y <= mSpessY(1) Then
            If M(3) = 0 And M(4) = 0 Then
                sTemp.nLargh = N(0) + N(1) + N(2) + nTot + N(dimN - 1)
            Else
                sTemp.nLargh = N(2) + nTot + N(dimN - 1)
            End If

            ' Last row of band 1: b0 and b1 also add band 1's first M(1) - 1 rows, nTot + N(dimN -
            ' 1) elements and one more node each.
            sTemp.b0 = (nTot * M(0)) + ((nTot + N(dimN - 1)) * (M(1) - 1))
            sTemp.b1 = (nTot + 1) * M(0) + (nTot + N(dimN - 1) + 1) * (M(1) - 1)

            vet = XtoJ(x, mSpessX(5), nTot + N(dimN - 1), N(0) + N(1) + N(2), deltaX)
            sTemp.j = vet(0)
            sTemp.x0 = vet(1)
            sTemp.dx = vet(2)

            vet = XtoJ(y, mSpessY1(1), M(1), M(0) + M(1) - 1, deltaY)
            sTemp.i = vet(0)
            sTemp.y0 = vet(1)
            sTemp.dy = vet(2)
        ElseIf y >= mSpessY(1) And y <= mSpessY1(2) Then
            'fascia 2
            sTemp.nLargh = N(2) + nTot

            ' Band 2 starts after N(0) + N(1) columns, so x is measured from mSpessX(2); b0 and b1
            ' here hold band 0's counts.
            sTemp.b0 = nTot * M(0)
            sTemp.b1 = (nTot + 1) * M(0)

            vet = XtoJ(x, mSpessX(2), N(2) + nTot, N(0) + N(1), deltaX)
            sTemp.j = vet(0)
            sTemp.x0 = vet(1)
            sTemp.dx = vet(2)

            vet = XtoJ(y, mSpessY(1), M(2), M(0) + M(1), deltaY)
            sTemp.i = vet(0)
            sTemp.y0 = vet(1)
            sTemp.dy = vet(2)

        ElseIf y >= mSpessY1(2) And y <= mSpessY(2) Then
            sTemp.nLargh = N(0) + N(1) + N(2) + nTot

            ' Last row of band 2 adds its first M(2) - 1 rows of N(2) + nTot elements (one more
            ' node each).
            sTemp.b0 = nTot * M(0) + (N(2) + nTot) * (M(2) - 1)
            sTemp.b1 = (nTot + 1) * M(0) + (N(2) + nTot + 1) * (M(2) - 1)

            vet = XtoJ(x, mSpessX(2), N(2) + nTot, N(0) + N(1), deltaX)
            sTemp.j = vet(0)
            sTemp.x0 = vet(1)
            sTemp.dx = vet(2)

            vet = XtoJ(y, mSpessY1(2), M(2), M(0) + M(1) + M(2) - 1, deltaY)
            sTemp.i = vet(0)
            sTemp.y0 = vet(1)
            sTemp.dy = vet(2)

        ElseIf y >= mSpessY(2) And y <= mSpessY1(3) Then

            sTemp.nLargh = N(2) + nTot + N(dimN - 1)

            ' Band 3 counts every row of bands 0, 1 and 2: each term is rows times elements per
            ' row, and b1 uses one more node per row.
            sTemp.b0 = nTot * M(0) + (nTot + N(dimN - 1)) * M(1) + (N(2) + nTot) * M(2)
            sTemp.b1 = (nTot + 1) * M(0) + (nTot + N(dimN - 1) + 1) * M(1) + (N(2) + nTot + 1) * M(2)

            vet = XtoJ(x, mSpessX(2), N(2) + nTot + N(dimN - 1), N(0) + N(1), deltaX)
            sTemp.j = vet(0)
            sTemp.x0 = vet(1)
            sTemp.dx = vet(2)

            vet = XtoJ(y, mSpessY(2), M(3), M(0) + M(1) + M(2), deltaY)
            sTemp.i = vet(0)
            sTemp.y0 = vet(1)
            sTemp.dy = vet(2)

        ElseIf y >= mSpessY1(3) And y <= mSpessY(3) Then
            sTemp.nLargh = N(1) + N(2) + nTot + N(dimN - 1)

            sTemp.b0 = nTot * M(0) + (nTot + N(dimN - 1)) * M(1) + (N(2) + nTot) * M(2) + (N(2) + nTot + N(dimN - 1)) * (M(3) - 1)
            sTemp.b1 = (nTot + 1) * M(0) + (nTot + N(dimN - 1) + 1) * M(1) + (N(2) + nTot + 1) * M(2) + (N(2) + nTot + N(dimN - 1) + 1) * (M(3) - 1)

            vet = XtoJ(x, mSpessX(2), N(2) + nTot + N(dimN - 1), N(0) + N(1), deltaX)
            sTemp.j = vet(0)
            sTemp.x0 = vet(1)
            sTemp.dx = vet(2)

            vet = XtoJ(y, mSpessY1(3), M(3), M(0) + M(1) + M(2) + M(3) - 1, deltaY)
            sTemp.i = vet(0)
            sTemp.y0 = vet(1)
            sTemp.dy = vet(2)

        ElseIf y >= mSpessY(3) And y <= mSpessY1(4) Then
            sTemp.nLargh = N(1) + N(2) + nTot + N(dimN - 1) + N(dimN)

            ' Band 4 starts after N(0) columns, so x is measured from mSpessX(1) with starting
            ' column N(0).
            sTemp.b0 = nTot * M(0) + (nTot + N(dimN - 1)) * M(1) + (N(2) + nTot) * M(2) + (N(2) + nTot + N(dimN - 1)) * M(3)
            sTemp.b1 = (nTot + 1) * M(0) + (nTot + N(dimN - 1) + 1) * M(1) + (N(2) + nTot + 1) * M(2) + (N(2) + nTot + N(dimN - 1) + 1) * M(3)

            vet = XtoJ(x, mSpessX(1), N(1) + N(2) + nTot + N(dimN - 1) + N(dimN), N(0), deltaX)
            sTemp.j = vet(0)
            sTemp.x0 = vet(1)
            sTemp.dx = vet(2)

            vet = XtoJ(y, mSpessY(3), M(4), M(0) + M(1) + M(2) + M(3), deltaY)
            sTemp.i = vet(0)
            sTemp.y0 = vet(1)
            sTemp.dy = vet(2)

        ElseIf y >= mSpessY1(4) And y <= mSpessY(4) Then
            sTemp.nLargh = N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN)

            sTemp.b0 = nTot * M(0) + (nTot + N(dimN - 1)) * M(1) + (N(2) + nTot) * M(2) + (N(2) + nTot + N(dimN - 1)) * M(3) + (N(1) + N(2) + nTot + N(dimN - 1) + N(dimN)) * (M(4) - 1)
            sTemp.b1 = (nTot + 1) * M(0) + (nTot + N(dimN - 1) + 1) * M(1) + (N(2) + nTot + 1) * M(2) + (N(2) + nTot + N(dimN - 1) + 1) * M(3) + (N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1) * (M(4) - 1)

            vet = XtoJ(x, mSpessX(1), N(1) + N(2) + nTot + N(dimN - 1) + N(dimN), N(0), deltaX)
            sTemp.j = vet(0)
            sTemp.x0 = vet(1)
            sTemp.dx = vet(2)

            vet = XtoJ(y, mSpessY1(4), M(4), M(0) + M(1) + M(2) + M(3) + M(4) - 1, deltaY)
            sTemp.i = vet(0)
            sTemp.y0 = vet(1)
            sTemp.dy = vet(2)

        ElseIf y >= mSpessY(4) And y <= mSpessY(5) Then
            sTemp.nLargh = N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN)

            ' Band 5 spans all columns, so x is measured from 0 with starting column 0; its strip
            ' runs to mSpessY(5) with no separate last-row strip.
            sTemp.b0 = nTot * M(0) + (nTot + N(dimN - 1)) * M(1) + (N(2) + nTot) * M(2) + (N(2) + nTot + N(dimN - 1)) * M(3) + (N(1) + N(2) + nTot + N(dimN - 1) + N(dimN)) * M(4)
            sTemp.b1 = (nTot + 1) * M(0) + (nTot + N(dimN - 1) + 1) * M(1) + (N(2) + nTot + 1) * M(2) + (N(2) + nTot + N(dimN - 1) + 1) * M(3) + (N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1) * M(4)

            vet = XtoJ(x, 0, N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN), 0, deltaX)
            sTemp.j = vet(0)
            sTemp.x0 = vet(1)
            sTemp.dx = vet(2)

            vet = XtoJ(y, mSpessY(4), M(5), M(0) + M(1) + M(2) + M(3) + M(4), deltaY)
            sTemp.i = vet(0)
            sTemp.y0 = vet(1)
            sTemp.dy = vet(2)
        ElseIf y >= mSpessY(5) And y <= mSpessY(6) Then
            sTemp.nLargh = N(4) + N(5) + nTot + N(dimN - 1) + N(dimN)

            sTemp.b0 = nTot * M(0) + (nTot + N(dimN - 1)) * M(1) + (N(2) + nTot) * M(2) + (N(2) + nTot + N(dimN - 1)) * M(3) + (N(1) + N(2) + nTot + N(dimN - 1) + N(dimN)) * M(4) + (N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN)) * M(5)
            ' b1 counts band 5 with M(5) + 1 rows, matching the node numbering, then subtracts one
            ' band 6 row of nodes.
            sTemp.b1 = (nTot + 1) * M(0) + (nTot + N(dimN - 1) + 1) * M(1) + (N(2) + nTot + 1) * M(2) + (N(2) + nTot + N(dimN - 1) + 1) * M(3) + (N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1) * M(4) + (N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1) * (M(5) + 1) - (N(4) + N(5) + nTot + N(dimN - 1) + N(dimN) + 1)

            vet = XtoJ(x, mSpessX(3), N(4) + N(5) + nTot + N(dimN - 1) + N(dimN), N(3), deltaX)
            sTemp.j = vet(0)
            sTemp.x0 = vet(1)
            sTemp.dx = vet(2)

            vet = XtoJ(y, mSpessY(5), M(6), M(0) + M(1) + M(2) + M(3) + M(4) + M(5), deltaY)
            sTemp.i = vet(0)
            sTemp.y0 = vet(1)
            sTemp.dy = vet(2)

        Else

            ' Above band 6: b0 and b1 start as the counts of bands 0 to 6 (band 5 again with M(5)
            ' + 1 rows in b1), and the loop adds each upper band lying wholly below y.
            sTemp.b0 = nTot * M(0) + (nTot + N(dimN - 1)) * M(1) + (N(2) + nTot) * M(2) + (N(2) + nTot + N(dimN - 1)) * M(3) + (N(1) + N(2) + nTot + N(dimN - 1) + N(dimN)) * M(4) + (N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN)) * M(5) + (N(4) + N(5) + nTot + N(dimN - 1) + N(dimN)) * M(6)
            sTemp.b1 = (nTot + 1) * M(0) + (nTot + N(dimN - 1) + 1) * M(1) + (N(2) + nTot + 1) * M(2) + (N(2) + nTot + N(dimN - 1) + 1) * M(3) + (N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1) * M(4) + (N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1) * (M(5) + 1) + (N(4) + N(5) + nTot + N(dimN - 1) + N(dimN) + 1) * M(6)
            Dim contY As Integer
            contY = M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6)
            ' cont_i is the element width still open, cont_j the starting column, cont_k the
            ' right-side columns removed so far including the outer ones, and cont_m the upper
            ' rows passed; the N(5) columns move from cont_i to cont_j in the band where cont_m
            ' equals M(7).
            Dim cont_i As Integer = N(5) + nTot
            Dim cont_j As Integer = N(3) + N(4)
            Dim cont_k As Integer = N(dimN) + N(dimN - 1)
            Dim cont_m As Integer = 0
            Dim yInf, ySup, ySupPcond As Double
            For i = 9 To dimM

                If M(7) = cont_m Then
                    cont_i -= N(5)
                    cont_j += N(5)
                End If

                cont_i -= (N(i - 3) + N(dimN - i + 7))
                cont_j += N(i - 3)
                cont_k += N(dimN - i + 7)
                If i = 9 Then
                    yInf = mSpessY(6)
                    ySupPcond = mSpessY1(6)
                Else
                    yInf = mSpessY(i - 1)
                    ySupPcond = mSpessY1(i - 1)
                End If
                ySup = mSpessY(i)


                ' A band whose range holds y either has y in its first row (up to ySupPcond),
                ' handled as one row, or in the rows above, handled with M(i) rows of width
                ' cont_i; both take nLargh + 1 nodes off b1 and leave the loop. If y lies above
                ' every band, the loop ends without setting i or j.
                If y > yInf And y <= ySup Then
                    If y <= ySupPcond Then
                        'COPIANDO DA SOPRA NON SONO SICURO CHE VADA BENE, OCCHIO
                        If cont_m = 0 Then
                            ' With no upper rows passed, the first row also carries every
                            ' right-side column removed so far (cont_k); later bands add only the
                            ' columns this band loses.
                            sTemp.nLargh = cont_i + cont_k
                        Else
                            sTemp.nLargh = cont_i + N(dimN - i + 7)
                        End If

                        sTemp.b1 -= (sTemp.nLargh + 1)

                        'Come calcolo le ascisse?
                        If M(7) > cont_m Then
                            ' x is measured from mSpessX(4) while rows still keep the N(5)
                            ' columns, otherwise from mSpessX(i - 3).
                            vet = XtoJ(x, mSpessX(4), cont_i, cont_j, deltaX)
                        Else
                            vet = XtoJ(x, mSpessX(i - 3), cont_i, cont_j, deltaX)
                        End If

                        sTemp.j = vet(0)
                        sTemp.x0 = vet(1)
                        sTemp.dx = vet(2)

                        vet = XtoJ(y, yInf, 1, contY + cont_m, deltaY)
                        sTemp.i = vet(0)
                        sTemp.y0 = vet(1)
                        sTemp.dy = vet(2)

                        'AVENDO solo due condensatori questa sezione verrà eseguita al più due volte

                        Exit For
                    Else

                        'l'ite-esimo nodo appartiene alla parte sopra il condensatore
                        sTemp.nLargh = cont_i

                        sTemp.b1 -= (sTemp.nLargh + 1)
                        'Come calcolo le ascisse?
                        If M(7) > cont_m Then
                            vet = XtoJ(x, mSpessX(4), cont_i, cont_j, deltaX)
                        Else
                            vet = XtoJ(x, mSpessX(i - 3), cont_i, cont_j, deltaX)
                        End If
                        sTemp.j = vet(0)
                        sTemp.x0 = vet(1)
                        sTemp.dx = vet(2)

                        vet = XtoJ(y, yInf, M(i), contY + cont_m, deltaY)
                        sTemp.i = vet(0)
                        sTemp.y0 = vet(1)
                        sTemp.dy = vet(2)

                        Exit For

                    End If
                Else
                    ' A band lying wholly below y adds cont_i elements per row to b0 and cont_i +
                    ' 1 nodes per row to b1.
                    sTemp.b0 += cont_i * M(i)
                    sTemp.b1 += (cont_i + 1) * M(i)
                End If
                cont_m += M(i)

            Next

        End If
        ScriviVett(sTemp, bTipo)

        Return sTemp

    End Function

    ''' <summary>
    ''' Must run before the other methods: computes nTot, sizes deltaX and deltaY, counts elements
    ''' for lambda and mu1 and nodes for mNmat band by band, and keeps the counts up to band 6 in
    ''' nVett0 and nMat0 for ScriviMat.
    ''' </summary>
    Public Overrides Sub Ridim()

        'CALCOLO IL NUMERO DEI PARAMETRI GEOM. IMPORTANTI

        'nTot: numero totale dei nodi fascia di interesse: fascia0+fascia1+fascia2
        nTot = 0
        For i = 6 To dimN - 2
            nTot += N(i)
        Next
        ' deltaX has a slot per column spacing across the full width and deltaY a slot per row
        ' spacing of bands 0 to 8, each with an extra slot 0.
        ReDim deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN))
        ReDim deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + M(7) + M(8))

        Dim TotEl_VetY As Integer

        ' Elements: each band adds rows times width. Example: nTot = 4, M(0) = 3, N(dimN - 1) = 2
        ' and M(1) = 2 give 12 + 12 = 24 elements so far.
        TotEl_VetY = M(0) * nTot
        TotEl_VetY += M(1) * (nTot + N(dimN - 1))
        TotEl_VetY += M(2) * (N(2) + nTot)
        TotEl_VetY += M(3) * (N(2) + nTot + N(dimN - 1))
        TotEl_VetY += M(4) * (N(1) + N(2) + nTot + N(dimN - 1) + N(dimN))
        TotEl_VetY += M(5) * (N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN))
        TotEl_VetY += M(6) * (N(4) + N(5) + nTot + N(dimN - 1) + N(dimN))
        nVett0 = TotEl_VetY

        Dim Nodi_Par As Integer
        ' Above band 6, M(7) rows of N(5) elements are added, then upper band 9 + k has nTot minus
        ' the columns N(6 + k) and N(dimN - 2 - k) removed cumulatively.
        TotEl_VetY += M(7) * N(5)

        Nodi_Par = nTot
        For i = 0 To dimM - 9
            Nodi_Par -= N(6 + i) + N(dimN - 2 - i)
            TotEl_VetY += M(i + 9) * Nodi_Par
        Next

        'dimensiono lambda e mu1
        ReDim lambda(TotEl_VetY)
        ' ReDim with an upper bound of TotEl_VetY gives TotEl_VetY + 1 slots to each array.
        ReDim mu1(TotEl_VetY)


        ' Nodes use width + 1 per row, and band 5 contributes M(5) + 1 rows as in IndToCoord.
        ' Example: nTot = 4 and M(0) = 3 give 15 nodes for band 0.
        mNmat = M(0) * (nTot + 1)
        mNmat += M(1) * (nTot + N(dimN - 1) + 1)
        mNmat += M(2) * (N(2) + nTot + 1)
        mNmat += M(3) * (N(2) + nTot + N(dimN - 1) + 1)
        mNmat += M(4) * (N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1)
        mNmat += (M(5) + 1) * (N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1)
        mNmat += M(6) * (N(4) + N(5) + nTot + N(dimN - 1) + N(dimN) + 1)
        nMat0 = mNmat
        ' M(7) rows add N(5) nodes each, not N(5) + 1, and each upper row adds Nodi_Par + 1.
        mNmat += M(7) * N(5)

        Nodi_Par = nTot
        For i = 0 To dimM - 9
            Nodi_Par -= N(6 + i) + N(dimN - 2 - i)
            mNmat += M(i + 9) * (Nodi_Par + 1)
        Next
    End Sub

    ''' <summary>
    ''' Picks surface coefficients for the three boundaries: hv for vertical pieces, ho for
    ''' horizontal ones. With btipo = 1 all four slots get hP and the method stops; otherwise Bint =
    ''' 0 selects he, any other value selects hiV for vertical and, on boundaries 1 and 2, hiOa or
    ''' hiOb from comparing val(1) with val(2). Boundary 0 uses its hv value for ho, and slot 3 is
    ''' written only when btipo = 1.
    ''' </summary>
    Protected Overrides Sub ScriviHsup(ByVal Bint() As Integer, ByVal val() As Double, ByVal btipo As Byte)

        If btipo = 1 Then
            For i = 0 To 3
                hv(i) = hP
                ho(i) = hP
            Next
            Exit Sub
        End If

        'sx
        '--
        If Bint(0) = 0 Then
            hv(0) = he
        Else
            hv(0) = hiV
        End If
        ho(0) = hv(0)

        'sup
        '---
        If Bint(1) = 0 Then
            hv(1) = he
            ho(1) = he
        Else
            hv(1) = hiV
            ' Ties differ: val(1) = val(2) gives hiOa on boundary 1 (>=) but hiOb on boundary 2
            ' (>).
            If val(1) >= val(2) Then
                ho(1) = hiOa
            Else
                ho(1) = hiOb
            End If
        End If

        'inf
        '---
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
    ''' Writes the system band by band from row 0 upward through the ScriviMat* calls, passing the
    ''' widths of the rows involved, the starting column, the row index conty and the running
    ''' offsets cont1 (nodes) and cont0 (elements). After each call the offsets advance by the rows
    ''' it covered, following the numbering used by Ridim and IndToCoord, so every branch must leave
    ''' them pointing at the right place for the next call.
    ''' </summary>
    Protected Overrides Sub ScriviMat(ByVal bTipo As Byte)

        Dim cont0, cont1, conty As Integer
        'somma di tre lambda
        'cont1 è il numero degli elementi del vettore temp
        'conty serve a far uscire il condensatore sx dallo studio
        'cont0 Ha il ruolo che già gli conosciamo. Conta le ordinate 
        '         a partire dalla numero 1 (0 è sxInt) a dimM


        'FASCIA 0: sx parti internamente (sxInt è esclusa)
        '-------------------------------------------------
        'sfruttando il fatto che non ho condensatore internamente 
        'a sx posso svincolarmi dallo studio scomponendo in parti
        'xFin è fisso ed è pari al numero di nodi che ho in orizx
        '                           nfasce (compresa sx e dx)
        'sarà pari a nTot  

        Call ScriviMatSotto(nTot, N(0) + N(1) + N(2), 0, 0, 0, 0, hv(0), hv(1), bTipo)

        ' Rows 1 to M(0) - 2 of band 0 are written as interior rows; the top row is written
        ' separately once it is known what lies above it.
        Call ScriviMatInt(1, M(0) - 2, nTot, nTot, nTot, N(0) + N(1) + N(2), 0, 0, 0, hv(0), hv(1), bTipo)

        'PROBLEMA OCCHIO: Se N(0)+(N(1) = ?
        If N(0) + N(1) + N(2) = 0 Then
            ' With no columns left of band 0, its top row is an ordinary interior row; the next
            ' call covers the row where the band above extends right by N(dimN - 1), or by N(dimN
            ' - 1) + N(dimN) when band 1 is absent.
            Call ScriviMatInt(M(0) - 1, M(0) - 1, nTot, nTot, nTot, 0, 0, 0, 0, hv(0), hv(1), bTipo)

            ' Offsets of band 0's top row: M(0) - 1 rows of nTot + 1 nodes and nTot elements.
            ' Example: nTot = 4 and M(0) = 3 give cont1 = 10 and cont0 = 8.
            cont0 = (M(0) - 1) * nTot
            cont1 = (M(0) - 1) * (nTot + 1)

            If M(1) = 0 Then
                Call ScriviMatIntSotto(nTot, N(dimN - 1) + N(dimN), 0, M(0) - 1, cont1, cont0, ho(1), hv(0), hv(1), 0, bTipo)
                cont0 = M(0) * nTot
                cont1 = M(0) * (nTot + 1)
            Else
                Call ScriviMatIntSotto(nTot, N(dimN - 1), 0, M(0) - 1, cont1, cont0, ho(1), hv(0), hv(1), hv(1), bTipo)
                cont0 = M(0) * nTot
                cont1 = M(0) * (nTot + 1)


                Call ScriviMatInt(1, M(1) - 1, nTot + N(dimN - 1), nTot + N(dimN - 1), nTot + N(dimN - 1), 0, M(0), cont1, cont0, hv(0), hv(1), bTipo)
                cont0 += (M(1) - 1) * (nTot + N(dimN - 1))
                cont1 += (M(1) - 1) * (nTot + N(dimN - 1) + 1)
                'fascia sopra a fascia0 (condensatori fianco a fianco)
                Call ScriviMatIntSotto(nTot + N(dimN - 1), N(dimN), 0, M(0) + M(1) - 1, cont1, cont0, ho(1), hv(0), hv(1), 0, bTipo)

                cont0 += nTot + N(dimN - 1)
                cont1 += nTot + N(dimN - 1) + 1

            End If
        Else


            'FASCIA 1: sotto fasce 0-1-2-3-4
            '-------------------------------
            If M(1) = 0 Then
                If M(2) = 0 Then
                    If M(3) = 0 Then
                        ' In each branch band 0's top row is written with the width of the row
                        ' above, then a transition call is chosen by whether the wider row also
                        ' adds columns on the left (N(1) + N(2) > 0).
                        Call ScriviMatInt(M(0) - 1, M(0) - 1, nTot, nTot, N(1) + N(2) + nTot, N(0) + N(1) + N(2), 0, 0, 0, hv(0), hv(1), bTipo)
                        ' Offsets are set back by the extra left columns of the wider row.
                        ' Example: nTot = 4, M(0) = 3 and N(1) + N(2) = 2 give cont0 = 8 - 2 = 6
                        ' and cont1 = 15 - 7 = 8.
                        cont0 = (M(0) - 1) * nTot - (N(1) + N(2))
                        cont1 = M(0) * (nTot + 1) - (N(1) + N(2) + nTot + 1)


                        If N(1) + N(2) = 0 Then
                            Call ScriviMatIntSotto(nTot, N(dimN - 1) + N(dimN), N(0), M(0) - 1, cont1, cont0, ho(1), hv(0), hv(1), 0, bTipo)
                        Else
                            Call ScriviMatSottoIntSotto(N(1) + N(2), nTot, N(dimN - 1) + N(dimN), N(0), M(0) - 1, cont1, cont0, ho(0), hv(0), hv(0), ho(1), hv(1), 0, bTipo)
                        End If
                        ' After the transition the offsets are reset to the first node and element
                        ' after band 0, and conty to band 0's row count.
                        cont0 = M(0) * nTot
                        cont1 = M(0) * (nTot + 1)
                        conty = M(0)

                    Else
                        Call ScriviMatInt(M(0) - 1, M(0) - 1, nTot, nTot, N(2) + nTot, N(0) + N(1) + N(2), 0, 0, 0, hv(0), hv(1), bTipo)
                        cont0 = (M(0) - 1) * nTot - N(2)
                        cont1 = M(0) * (nTot + 1) - (N(2) + nTot + 1)
                        Call ScriviMatSottoIntSotto(N(2), nTot, N(dimN - 1), N(0) + N(1), M(0) - 1, cont1, cont0, ho(0), hv(0), hv(0), ho(1), hv(1), hv(1), bTipo)
                        cont0 = M(0) * nTot
                        cont1 = M(0) * (nTot + 1)
                        ' Band 3 is split like band 0: rows 1 to M(3) - 2 are interior, row M(3) -
                        ' 1 takes the wider width of band 4 above it.
                        Call ScriviMatInt(1, M(3) - 2, N(2) + nTot + N(dimN - 1), N(2) + nTot + N(dimN - 1), N(2) + nTot + N(dimN - 1), N(0) + N(1), M(0), cont1, cont0, hv(0), hv(1), bTipo)
                        Call ScriviMatInt(M(3) - 1, M(3) - 1, N(2) + nTot + N(dimN - 1), N(2) + nTot + N(dimN - 1), N(1) + N(2) + nTot + N(dimN - 1), N(0) + N(1), M(0), cont1, cont0, hv(0), hv(1), bTipo)
                        cont0 += (M(3) - 1) * (N(2) + nTot + N(dimN - 1)) - N(1)
                        cont1 += (M(3)) * (N(2) + nTot + N(dimN - 1) + 1) - (N(1) + N(2) + nTot + N(dimN - 1) + 1)
                        conty = M(0) + M(3) - 1
                        If N(1) = 0 Then
                            Call ScriviMatIntSotto(N(2) + nTot + N(dimN - 1), N(dimN), N(0), conty, cont1, cont0, ho(1), hv(0), hv(1), 0, bTipo)
                        Else

                            Call ScriviMatSottoIntSotto(N(1), N(2) + nTot + N(dimN - 1), N(dimN), N(0), conty, cont1, cont0, ho(0), hv(0), hv(0), ho(1), hv(1), 0, bTipo)
                        End If
                        cont0 += N(1) + N(2) + nTot + N(dimN - 1)
                        cont1 += N(1) + N(2) + nTot + N(dimN - 1) + 1
                        conty += 1
                    End If
                Else
                    ' Band 2 starts N(2) further left: band 0's top row is written with width N(2)
                    ' + nTot, then ScriviMatSottoInt covers the row where the edge moves left over
                    ' N(2).
                    Call ScriviMatInt(M(0) - 1, M(0) - 1, nTot, nTot, N(2) + nTot, N(0) + N(1) + N(2), 0, 0, 0, hv(0), hv(1), bTipo)
                    cont0 = (M(0) - 1) * nTot - N(2)
                    cont1 = M(0) * (nTot + 1) - (N(2) + nTot + 1)
                    conty = M(0) - 1
                    Call ScriviMatSottoInt(N(2), nTot, N(0) + N(1), conty, cont1, cont0, ho(0), hv(0), hv(0), hv(1), bTipo)
                    cont0 += N(2) + nTot
                    cont1 += N(2) + nTot + 1
                    conty += 1
                    Call ScriviMatInt(1, M(2) - 2, N(2) + nTot, N(2) + nTot, N(2) + nTot, N(0) + N(1), conty, cont1, cont0, hv(0), hv(1), bTipo)
                    If M(3) = 0 Then
                        Call ScriviMatInt(M(2) - 1, M(2) - 1, N(2) + nTot, N(2) + nTot, N(1) + N(2) + nTot, N(0) + N(1), conty, cont1, cont0, hv(0), hv(1), bTipo)
                        cont0 += (M(2) - 1) * (N(2) + nTot) - N(1)
                        cont1 += (M(2) - 1) * (N(2) + nTot + 1) - N(1)
                        conty += M(2) - 1

                        If N(1) = 0 Then
                            Call ScriviMatIntSotto(N(2) + nTot, N(dimN - 1) + N(dimN), N(0) + N(1), conty, cont1, cont0, ho(1), hv(0), hv(1), 0, bTipo)
                        Else
                            Call ScriviMatSottoIntSotto(N(1), N(2) + nTot, N(dimN - 1) + N(dimN), N(0), conty, cont1, cont0, ho(0), hv(0), hv(0), ho(1), hv(1), 0, bTipo)
                        End If
                        cont0 += N(1) + N(2) + nTot
                        cont1 += N(1) + N(2) + nTot + 1
                        conty += 1

                    Else
                        Call ScriviMatInt(M(2) - 1, M(2) - 1, N(2) + nTot, N(2) + nTot, N(2) + nTot, N(0) + N(1), conty, cont1, cont0, hv(0), hv(1), bTipo)
                        cont0 += (M(2) - 1) * (N(2) + nTot)
                        cont1 += (M(2) - 1) * (N(2) + nTot + 1)
                        conty += M(2) - 1
                        Call ScriviMatIntSotto(N(2) + nTot, N(dimN - 1), N(0) + N(1), conty, cont1, cont0, ho(1), hv(0), hv(1), hv(1), bTipo)
                        cont0 += N(2) + nTot
                        cont1 += N(2) + nTot + 1
                        conty += 1
                        Call ScriviMatInt(1, M(3) - 2, N(2) + nTot + N(dimN - 1), N(2) + nTot + N(dimN - 1), N(2) + nTot + N(dimN - 1), N(0) + N(1), conty, cont1, cont0, hv(0), hv(1), bTipo)
                        Call ScriviMatInt(M(3) - 1, M(3) - 1, N(2) + nTot + N(dimN - 1), N(2) + nTot + N(dimN - 1), N(1) + N(2) + nTot + N(dimN - 1), N(0) + N(1), conty, cont1, cont0, hv(0), hv(1), bTipo)

                        cont0 += (M(3) - 1) * (N(2) + nTot + N(dimN - 1)) - N(1)
                        cont1 += (M(3) - 1) * (N(2) + nTot + N(dimN - 1) + 1) - N(1)
                        conty += M(3) - 1
                        If N(1) = 0 Then
                            Call ScriviMatIntSotto(N(2) + nTot + N(dimN - 1), N(dimN), N(0) + N(1), conty, cont1, cont0, ho(1), hv(0), hv(1), 0, bTipo)
                        Else

                            Call ScriviMatSottoIntSotto(N(1), N(2) + nTot + N(dimN - 1), N(dimN), N(0), conty, cont1, cont0, ho(0), hv(0), hv(0), ho(1), hv(1), 0, bTipo)
                        End If
                        cont0 += N(1) + N(2) + nTot + N(dimN - 1)
                        cont1 += N(1) + N(2) + nTot + N(dimN - 1) + 1
                        conty += 1
                    End If

                End If
            Else


                ' Band 1 present: band 0's top row borders band 1, which reaches N(dimN - 1)
                ' further right; band 1's top row then takes the width of band 3 or band 4,
                ' whichever lies above it.
                Call ScriviMatInt(M(0) - 1, M(0) - 1, nTot, nTot, nTot, N(0) + N(1) + N(2), 0, 0, 0, hv(0), hv(1), bTipo)
                cont0 = (M(0) - 1) * nTot
                cont1 = (M(0) - 1) * (nTot + 1)
                conty = M(0) - 1
                Call ScriviMatIntSotto(nTot, N(dimN - 1), N(0) + N(1) + N(2), conty, cont1, cont0, ho(1), hv(0), hv(1), hv(1), bTipo)
                cont0 += nTot
                cont1 += nTot + 1
                conty += 1
                Call ScriviMatInt(1, M(1) - 2, nTot + N(dimN - 1), nTot + N(dimN - 1), nTot + N(dimN - 1), N(0) + N(1) + N(2), conty, cont1, cont0, hv(0), hv(1), bTipo)
                If M(3) = 0 Then
                    Call ScriviMatInt(M(1) - 1, M(1) - 1, nTot + N(dimN - 1), nTot + N(dimN - 1), N(1) + nTot + N(dimN - 1), N(0) + N(1) + N(2), conty, cont1, cont0, hv(0), hv(1), bTipo)
                    cont0 += (M(1) - 1) * (nTot + N(dimN - 1)) - N(1)
                    cont1 += (M(1) - 1) * (nTot + N(dimN - 1) + 1) - N(1)
                    conty += M(1) - 1
                Else
                    Call ScriviMatInt(M(1) - 1, M(1) - 1, nTot + N(dimN - 1), nTot + N(dimN - 1), N(2) + nTot + N(dimN - 1), N(0) + N(1) + N(2), conty, cont1, cont0, hv(0), hv(1), bTipo)
                    cont0 += (M(1) - 1) * (nTot + N(dimN - 1)) - N(2)
                    cont1 += (M(1) - 1) * (nTot + N(dimN - 1) + 1) - N(2)
                    conty += M(1) - 1
                    Call ScriviMatSottoInt(N(2), nTot + N(dimN - 1), N(0) + N(1), conty, cont1, cont0, ho(0), hv(0), hv(0), hv(1), bTipo)
                    cont0 += N(2) + nTot + N(dimN - 1)
                    cont1 += N(2) + nTot + N(dimN - 1) + 1
                    conty += 1
                    Call ScriviMatInt(1, M(3) - 2, N(2) + nTot + N(dimN - 1), N(2) + nTot + N(dimN - 1), N(2) + nTot + N(dimN - 1), N(0) + N(1), conty, cont1, cont0, hv(0), hv(1), bTipo)
                    Call ScriviMatInt(M(3) - 1, M(3) - 1, N(2) + nTot + N(dimN - 1), N(2) + nTot + N(dimN - 1), N(1) + N(2) + nTot + N(dimN - 1), N(0) + N(1), conty, cont1, cont0, hv(0), hv(1), bTipo)
                    cont0 += (M(3) - 1) * (N(2) + nTot + N(dimN - 1)) - N(1)
                    cont1 += (M(3) - 1) * (N(2) + nTot + N(dimN - 1) + 1) - N(1)
                    conty += M(3) - 1
                End If
                If N(1) = 0 Then
                    Call ScriviMatIntSotto(N(2) + nTot + N(dimN - 1), N(dimN), N(0), conty, cont1, cont0, ho(1), hv(0), hv(1), 0, bTipo)
                Else
                    Call ScriviMatSottoIntSotto(N(1), N(2) + nTot + N(dimN - 1), N(dimN), N(0), conty, cont1, cont0, ho(0), hv(0), hv(0), ho(1), hv(1), 0, bTipo)
                End If
                cont0 += N(1) + N(2) + nTot + N(dimN - 1)
                cont1 += N(1) + N(2) + nTot + N(dimN - 1) + 1
                conty += 1
            End If
        End If

        ' Band 4 rows start after N(0); its top row borders the full-width band 5, and
        ' ScriviMatSottoInt covers the N(0) step. These calls pass 0 in the slot where earlier
        ' calls passed hv(1).
        If M(4) > 0 Then

            'conty minore strettamente sia  M(0)+M(1)+M(2)+M(3)-1
            Call ScriviMatInt(1, M(4) - 2, N(1) + N(2) + nTot + N(dimN - 1) + N(dimN), N(1) + N(2) + nTot + N(dimN - 1) + N(dimN), N(1) + N(2) + nTot + N(dimN - 1) + N(dimN), N(0), conty, cont1, cont0, hv(0), 0, bTipo)
            Call ScriviMatInt(M(4) - 1, M(4) - 1, N(1) + N(2) + nTot + N(dimN - 1) + N(dimN), N(1) + N(2) + nTot + N(dimN - 1) + N(dimN), N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN), N(0), conty, cont1, cont0, hv(0), 0, bTipo)
            cont0 += (M(4) - 1) * (N(1) + N(2) + nTot + N(dimN - 1) + N(dimN)) - N(0)
            cont1 += (M(4) - 1) * (N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1) - N(0)
            conty += M(4) - 1
            Call ScriviMatSottoInt(N(0), N(1) + N(2) + nTot + N(dimN - 1) + N(dimN), 0, conty, cont1, cont0, ho(0), hv(0), hv(0), 0, bTipo)
            cont0 += N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN)
            cont1 += N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1
            conty += 1
        End If

        ' Band 5 spans all columns with no left offset; rows 1 to M(5) - 1 are written as interior
        ' rows.
        Call ScriviMatInt(1, M(5) - 1, N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN), N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN), N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN), 0, conty, cont1, cont0, hv(0), 0, bTipo)
        conty += M(5)
        cont0 += (M(5) - 1) * (N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN))
        ' With band 6 present, cont1 ends one band 6 row (N(4) + N(5) + nTot + N(dimN - 1) +
        ' N(dimN) + 1 nodes) before the first node of band 5's extra top row once N(4) + N(5) is
        ' also taken off.
        cont1 += M(5) * (N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1) - (nTot + N(dimN - 1) + N(dimN) + 1)

        If M(6) > 0 Then

            cont1 -= (N(4) + N(5))
            Call ScriviMatSopraInt(N(3), N(4) + N(5) + nTot + N(dimN - 1) + N(dimN), 0, conty - 1, cont1, cont0, ho(0), hv(0), hv(0), 0, bTipo)

            cont0 += N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN)
            cont1 += N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1
            Call ScriviMatInt(1, M(6) - 1, N(4) + N(5) + nTot + N(dimN - 1) + N(dimN), N(4) + N(5) + nTot + N(dimN - 1) + N(dimN), N(4) + N(5) + nTot + N(dimN - 1) + N(dimN), N(3), conty, cont1, cont0, hv(0), 0, bTipo)
            cont0 += (M(6) - 1) * (N(4) + N(5) + nTot + N(dimN - 1) + N(dimN))
            cont1 += (M(6) - 1) * (N(4) + N(5) + nTot + N(dimN - 1) + N(dimN) + 1)
            conty += M(6)

        End If
        ' The upper bands continue from the totals of bands 0 to 6 stored by Ridim. ind_yPar is
        ' the inner width still open, ind_ySol the columns lost on the left in this band,
        ' ind_ySolDx those lost on the right, and ind_x the starting column of the inner part.
        Dim cont0To2 As Integer = nVett0
        Dim cont1To2 As Integer = nMat0
        Dim ind_yPar As Integer
        Dim ind_ySolDx As Integer
        Dim ind_ySol As Integer
        Dim conty1 As Integer = 0
        Dim cont_ver As Integer = M(7) + M(8)
        Dim ind_x As Integer = N(3)
        'ind_yPar conta l'indice y  a partire dall'ultimo nodo
        'della parte verticale precedente 
        'ind_ySol indica l'indice y solamente per
        'le fasce 2a e 6a
        ind_yPar = nTot + N(5) 'OCCHIO CAMBIA NEI VARI PROGRAMMI!!!!!!!!!!!!!!!!!
        For i = 9 To dimM
            If M(i) > 0 Then
                ind_ySol = N(i - 3)
                ind_yPar -= N(i - 3) + N(dimN - i + 7)
                ind_ySolDx = N(dimN - i + 7)
                ' The N(5) columns leave the inner width in the band whose starting upper-row
                ' count conty1 equals M(7).
                If M(7) = conty1 Then
                    ind_ySol += N(5)
                    ind_yPar -= N(5)
                End If

                'OCCHIO! Se sono qua, significa che M(i)>0
                cont_ver -= M(i)

                ' For the first upper band the row below is band 6's top row, which also carries
                ' N(4) on the left and the outer N(dimN - 1) + N(dimN) columns on the right, so
                ' these join the lost widths and the offsets are taken back by the node counts of
                ' two rows.
                If conty1 = 0 Then 'ho a che fare con la fascia 2
                    'OCCHIO!!!!!!!!!!!!!!!!!! E PER RINGRANDIMENTI DIVERSI DA N(5)?
                    ind_ySol += N(4)
                    ind_ySolDx += N(dimN - 1) + N(dimN)
                    cont1 = cont1To2 - (ind_yPar + ind_ySolDx + 1) - (ind_ySol + ind_yPar + ind_ySolDx + 1)
                    cont0 = cont0To2 - (ind_ySol + ind_yPar + ind_ySolDx)

                    'verificare come agire in caso di Rif. con Rif.
                    'analisi della 2
                    If M(7) = 0 Then
                        If M(6) = 0 Then
                            Call ScriviMatSopraIntSopra(ind_x + ind_ySol, ind_yPar, ind_ySolDx, 0, conty - 1, cont1, cont0, ho(0), hv(0), hv(0), ho(2), hv(2), 0, bTipo)
                        Else
                            'consiste in altri due casi
                            If ind_ySol = 0 Then
                                Call ScriviMatIntSopra(ind_yPar, ind_ySolDx, ind_x, conty - 1, cont1, cont0, ho(2), hv(0), hv(2), 0, bTipo)
                            Else
                                Call ScriviMatSopraIntSopra(ind_ySol, ind_yPar, ind_ySolDx, ind_x, conty - 1, cont1, cont0, ho(0), hv(0), hv(0), ho(2), hv(2), 0, bTipo)
                            End If
                        End If
                    Else
                        'analisi della 6
                        If N(4) = 0 Then
                            Call ScriviMatIntSopra(ind_yPar, ind_ySolDx, ind_x, conty - 1, cont1, cont0, ho(2), hv(0), hv(2), 0, bTipo)
                        Else
                            Call ScriviMatSopraIntSopra(ind_ySol, ind_yPar, ind_ySolDx, ind_x, conty - 1, cont1, cont0, ho(0), hv(0), hv(0), ho(2), hv(2), 0, bTipo)
                        End If
                    End If
                    ' After the transition the offsets sit one inner row (ind_yPar + 1 nodes)
                    ' before the stored totals, and a single interior row is written there.
                    cont1 = cont1To2 - (ind_yPar + 1)
                    cont0 = cont0To2
                    Call ScriviMatInt(1, 1, ind_yPar, ind_yPar + ind_ySolDx, ind_yPar, ind_x + ind_ySol, conty, cont1, cont0, hv(0), hv(2), bTipo)
                Else
                    'ho a che fare con una parte interna
                    cont1 = cont1To2 - (ind_ySol + ind_yPar + ind_ySolDx + 1) - (ind_yPar + ind_ySolDx + 1)
                    cont0 = cont0To2 - (ind_ySol + ind_yPar + ind_ySolDx)

                    ' Case conty1 comes first, so the band where M(7) equals the upper rows passed
                    ' takes it; Case 0 To conty1 then covers M(7) below conty1 and Case Else M(7)
                    ' above it. Inside, the call is chosen by which of the left and right losses
                    ' are zero.
                    Select Case M(7)
                        Case conty1
                            If N(dimN - i + 7) = 0 Then
                                Call ScriviMatSopraInt(ind_ySol, ind_yPar, ind_x, conty + conty1 - 1, cont1, cont0, ho(0), hv(0), hv(0), hv(2), bTipo)
                            Else
                                Call ScriviMatSopraIntSopra(ind_ySol, ind_yPar, ind_ySolDx, ind_x, conty + conty1 - 1, cont1, cont0, ho(0), hv(0), hv(0), ho(2), hv(2), hv(2), bTipo)
                            End If
                        Case 0 To conty1
                            If N(i - 3) + N(dimN - i + 7) = 0 Then
                                Call ScriviMatInt(1, 1, ind_yPar, ind_yPar, ind_yPar, ind_x + ind_ySol, conty + conty1 - 1, cont1, cont0, hv(0), hv(2), bTipo)
                            ElseIf N(i - 3) = 0 Then
                                Call ScriviMatIntSopra(ind_yPar, ind_ySolDx, ind_x, conty + conty1 - 1, cont1, cont0, ho(2), hv(0), hv(2), hv(2), bTipo)
                            ElseIf N(dimN - i + 7) = 0 Then
                                Call ScriviMatSopraInt(ind_ySol, ind_yPar, ind_x, conty + conty1 - 1, cont1, cont0, ho(0), hv(0), hv(0), hv(2), bTipo)
                            Else
                                Call ScriviMatSopraIntSopra(ind_ySol, ind_yPar, ind_ySolDx, ind_x, conty + conty1 - 1, cont1, cont0, ho(0), hv(0), hv(0), ho(2), hv(2), hv(2), bTipo)
                            End If
                        Case Else
                            If N(dimN - i + 7) = 0 Then
                                Call ScriviMatInt(1, 1, ind_yPar, ind_yPar, ind_yPar, ind_x, conty + conty1 - 1, cont1, cont0, hv(0), hv(2), bTipo)
                            Else
                                Call ScriviMatIntSopra(ind_yPar, ind_ySolDx, ind_x, conty + conty1 - 1, cont1, cont0, ho(2), hv(0), hv(2), hv(2), bTipo)
                            End If
                    End Select

                    cont1 = cont1To2 - (ind_yPar + 1)
                    cont0 = cont0To2
                    Call ScriviMatInt(1, 1, ind_yPar, ind_yPar + N(dimN - i + 7), ind_yPar, ind_x + ind_ySol, conty + conty1, cont1, cont0, hv(0), hv(2), bTipo)
                End If


                'generalizzazione di MezzoInt
                Call ScriviMatInt(2, M(i) - 1, ind_yPar, ind_yPar, ind_yPar, ind_x + ind_ySol, conty + conty1, cont1, cont0, hv(0), hv(2), bTipo)

                ' cont_ver starts at M(7) + M(8) and drops by each upper band's rows; at 0 this
                ' band's top row is written by ScriviMatSopra.
                If cont_ver = 0 Then
                    Call ScriviMatSopra(M(i), ind_yPar, ind_x + ind_ySol, conty + conty1, cont1, cont0, 0, hv(0), hv(2), bTipo)
                End If

                ' The stored totals advance by this band's rows: ind_yPar elements and ind_yPar +
                ' 1 nodes per row.
                cont0To2 += M(i) * (ind_yPar)
                cont1To2 += M(i) * (ind_yPar + 1)
                ind_x += ind_ySol
                conty1 += M(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the right-hand vector tn with Nmat + 1 slots: each boundary node gets h * T times
    ''' half the sum of its neighbouring spacings, with val(k) as boundary temperature and hv or ho
    ''' by spacing direction. The three boundaries are walked along node numbers as in CalcTempSup;
    ''' nodes off the boundary keep 0 from the ReDim.
    ''' </summary>
    Protected Overrides Sub ScriviTn(ByVal val() As Double)

        ReDim tn(Nmat)
        Dim nRiga, cont0, cont1 As Integer
        nRiga = nTot
        ' An end node gets half of its single spacing, inner nodes half of both. Example: hv(1) =
        ' 8, val(1) = 20 and spacings 0.1 and 0.2 give 8 * 20 * 0.3 / 2 = 24.
        tn(nRiga) = (hv(1) * val(1) * deltaY(1)) / 2

        For i = 1 To M(0) - 1
            nRiga += nTot + 1
            tn(nRiga) = (hv(1) * val(1) * (deltaY(i) + deltaY(i + 1))) / 2
        Next

        If M(1) = 0 Then
            If M(2) = 0 Then
                If M(3) = 0 Then
                    nRiga += N(1) + N(2) + nTot + 1
                    ' At a corner the node takes half the vertical spacing below with hv and half
                    ' the horizontal spacing beside it with ho.
                    tn(nRiga) = ((hv(1) * val(1) * deltaY(M(0))) / 2) + ((ho(1) * val(1) * deltaX(N(0) + N(1) + N(2) + nTot + 1)) / 2)
                    For i = 1 To N(dimN - 1) + N(dimN) - 1
                        nRiga += 1
                        tn(nRiga) = (ho(1) * val(1) * (deltaX(N(0) + N(1) + N(2) + nTot + i) + deltaX(N(0) + N(1) + N(2) + nTot + i + 1))) / 2
                    Next
                    nRiga += 1
                    tn(nRiga) = (ho(1) * val(1) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN))) / 2

                Else

                    nRiga += N(2) + nTot + 1
                    tn(nRiga) = ((hv(1) * val(1) * deltaY(M(0))) / 2) + ((ho(1) * val(1) * deltaX(N(0) + N(1) + N(2) + nTot + 1)) / 2)

                    For i = 1 To N(dimN - 1) - 1
                        nRiga += 1
                        tn(nRiga) = (ho(1) * val(1) * (deltaX(N(0) + N(1) + N(2) + nTot + i) + deltaX(N(0) + N(1) + N(2) + nTot + i + 1))) / 2
                    Next
                    nRiga += 1
                    tn(nRiga) = (ho(1) * val(1) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1))) / 2 + ((hv(1) * val(1) * deltaY(M(0) + 1)) / 2)

                    For i = 1 To M(3) - 1
                        nRiga += N(2) + nTot + N(dimN - 1) + 1
                        tn(nRiga) = (hv(1) * val(1) * (deltaY(M(0) + i) + deltaY(M(0) + i + 1))) / 2
                    Next

                    nRiga += N(1) + N(2) + nTot + N(dimN - 1) + 1
                    tn(nRiga) = ((hv(1) * val(1) * deltaY(M(0) + M(3))) / 2) + ((ho(1) * val(1) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + 1)) / 2)

                    For i = 1 To N(dimN) - 1
                        nRiga += 1
                        tn(nRiga) = (ho(1) * val(1) * (deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + i) + deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + i + 1))) / 2
                    Next
                    nRiga += 1

                    tn(nRiga) = (ho(1) * val(1) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN))) / 2
                End If
            Else

                For i = 0 To M(2) - 1
                    nRiga += N(2) + nTot + 1
                    tn(nRiga) = (hv(1) * val(1) * (deltaY(M(0) + i) + deltaY(M(0) + i + 1))) / 2
                Next

                If M(3) = 0 Then
                    nRiga += N(1) + N(2) + nTot + 1
                    tn(nRiga) = ((hv(1) * val(1) * deltaY(M(0) + M(2))) / 2) + ((ho(1) * val(1) * deltaX(N(0) + N(1) + N(2) + nTot + 1)) / 2)
                    For i = 1 To N(dimN - 1) + N(dimN) - 1
                        nRiga += 1
                        tn(nRiga) = (ho(1) * val(1) * (deltaX(N(0) + N(1) + N(2) + nTot + i) + deltaX(N(0) + N(1) + N(2) + nTot + i + 1))) / 2
                    Next
                    nRiga += 1
                    tn(nRiga) = (ho(1) * val(1) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN))) / 2
                Else
                    nRiga += N(2) + nTot + 1
                    tn(nRiga) = ((hv(1) * val(1) * deltaY(M(0) + M(2))) / 2) + ((ho(1) * val(1) * deltaX(N(0) + N(1) + N(2) + nTot + 1)) / 2)

                    For i = 1 To N(dimN - 1) - 1
                        nRiga += 1
                        tn(nRiga) = (ho(1) * val(1) * (deltaX(N(0) + N(1) + N(2) + nTot + i) + deltaX(N(0) + N(1) + N(2) + nTot + i + 1))) / 2
                    Next
                    nRiga += 1
                    tn(nRiga) = (ho(1) * val(1) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1))) / 2 + ((hv(1) * val(1) * deltaY(M(0) + M(2) + 1)) / 2)

                    For i = 1 To M(3) - 1
                        nRiga += N(2) + nTot + N(dimN - 1) + 1
                        tn(nRiga) = (hv(1) * val(1) * (deltaY(M(0) + M(2) + i) + deltaY(M(0) + M(2) + i + 1))) / 2
                    Next

                    nRiga += N(1) + N(2) + nTot + N(dimN - 1) + 1
                    tn(nRiga) = ((hv(1) * val(1) * deltaY(M(0) + M(2) + M(3))) / 2) + ((ho(1) * val(1) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + 1)) / 2)

                    For i = 1 To N(dimN) - 1
                        nRiga += 1
                        tn(nRiga) = (ho(1) * val(1) * (deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + i) + deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + i + 1))) / 2
                    Next
                    nRiga += 1
                    tn(nRiga) = (ho(1) * val(1) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN))) / 2
                End If
            End If
        Else

            nRiga += nTot + 1
            tn(nRiga) = ((hv(1) * val(1) * deltaY(M(0))) / 2) + ((ho(1) * val(1) * deltaX(N(0) + N(1) + N(2) + nTot + 1)) / 2)

            For i = 1 To N(dimN - 1) - 1
                nRiga += 1
                tn(nRiga) = (ho(1) * val(1) * (deltaX(N(0) + N(1) + N(2) + nTot + i) + deltaX(N(0) + N(1) + N(2) + nTot + i + 1))) / 2
            Next
            nRiga += 1
            tn(nRiga) = (ho(1) * val(1) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1))) / 2 + ((hv(1) * val(1) * deltaY(M(0) + 1)) / 2)

            For i = 1 To M(1) - 1
                nRiga += nTot + N(dimN - 1) + 1
                tn(nRiga) = (hv(1) * val(1) * (deltaY(M(0) + i) + deltaY(M(0) + i + 1))) / 2
            Next

            If M(3) = 0 Then
                nRiga += N(1) + N(2) + nTot + N(dimN - 1) + 1
                tn(nRiga) = ((hv(1) * val(1) * deltaY(M(0) + M(1))) / 2) + ((ho(1) * val(1) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + 1)) / 2)
                For i = 1 To N(dimN) - 1
                    nRiga += 1
                    tn(nRiga) = (ho(1) * val(1) * (deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + i) + deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + i + 1))) / 2
                Next

                nRiga += 1
                tn(nRiga) = (ho(1) * val(1) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN))) / 2
            Else
                For i = 0 To M(3) - 1
                    nRiga += N(2) + nTot + N(dimN - 1) + 1
                    tn(nRiga) = (hv(1) * val(1) * (deltaY(M(0) + M(1) + i) + deltaY(M(0) + M(1) + i + 1))) / 2
                Next

                nRiga += N(1) + N(2) + nTot + N(dimN - 1) + 1
                tn(nRiga) = ((hv(1) * val(1) * deltaY(M(0) + M(1) + M(3))) / 2) + ((ho(1) * val(1) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + 1)) / 2)

                For i = 1 To N(dimN) - 1
                    nRiga += 1
                    tn(nRiga) = (ho(1) * val(1) * (deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + i) + deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + i + 1))) / 2
                Next
                nRiga += 1

                tn(nRiga) = (ho(1) * val(1) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN))) / 2
            End If
        End If

        ' cont1 is reused as the row count of bands 0 to 6, the base for deltaY indices above band
        ' 6.
        cont1 = M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6)

        'end fascia 1
        If M(4) > 0 Then
            nRiga += (M(4) - 1) * (N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1)
            nRiga += N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1
        End If

        ' nRiga moves from the last node of the first row above band 3 to the last node of band
        ' 6's top row, each row count moving from one row's last node to the next; boundary 2 then
        ' runs leftward from there.
        nRiga += M(5) * (N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1)
        nRiga += M(6) * (N(4) + N(5) + nTot + N(dimN - 1) + N(dimN) + 1)

        tn(nRiga) = (ho(2) * val(2) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN))) / 2
        ' deltaX is read from the right end backwards while nRiga steps back one node each time.
        For i = N(dimN - 1) + N(dimN) - 1 To 1 Step -1
            nRiga -= 1
            tn(nRiga) = (ho(2) * val(2) * (deltaX(N(0) + N(1) + N(2) + nTot + i) + deltaX(N(0) + N(1) + N(2) + nTot + i + 1))) / 2
        Next

        ' With N(dimN - 2) zero the first upper band loses no right columns, so this node is a
        ' corner and also takes half the first upper row spacing with hv.
        If N(dimN - 2) = 0 Then

            nRiga -= 1
            tn(nRiga) = ((ho(2) * val(2) * deltaX(N(0) + N(1) + N(2) + nTot + 1)) / 2) + (hv(2) * val(2) * deltaY(cont1 + 1) / 2)
        Else

            nRiga -= 1
            tn(nRiga) = (ho(2) * val(2) * (deltaX(N(0) + N(1) + N(2) + nTot) + deltaX(N(0) + N(1) + N(2) + nTot + 1))) / 2
        End If

        'smaltire tutte le variabili
        'necessarie a calcolare le ordinate  delle 
        'parti verticali, è un casino se le lasci tutte in giro qua
        Dim contY_min, contY_pre, contY_1, contY_2 As Integer

        ' Trackers for the upper part: contY_min counts rows left of M(7) + M(8), contY_2 the
        ' inner width, contY_pre the right-side columns removed including the outer ones, and
        ' cont0 (0 from its declaration) the upper rows passed.
        contY_min = M(7) + M(8)
        contY_1 = N(3) + N(4)
        contY_2 = nTot + N(5)
        contY_pre = N(dimN - 1) + N(dimN)
        Dim new_contY2 As Integer

        For i = 9 To dimM
            If M(i) > 0 Then
                contY_min -= M(i)
                contY_1 += N(i - 3)
                contY_2 -= N(i - 3) + N(dimN - i + 7)
                contY_pre += N(dimN - i + 7)
                ' cont0 holds the rows before this band; the N(5) columns leave the inner width in
                ' the band where it equals M(7).
                If M(7) = cont0 Then
                    contY_1 += N(5)
                    contY_2 -= N(5)

                End If
                'PROBLEMI COL RIGAMENTO!!!! INDICE***********************
                If N(dimN - i + 7) > 0 Then
                    For j = N(dimN - i + 7) - 1 To 1 Step -1
                        nRiga -= 1
                        tn(nRiga) = (ho(2) * val(2) * (deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) - contY_pre + j) + deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) - contY_pre + j + 1))) / 2
                    Next
                    'caso particolare
                    nRiga -= 1
                    tn(nRiga) = ((ho(2) * val(2) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) - contY_pre + 1)) / 2) + (hv(2) * val(2) * deltaY(cont1 + cont0 + 1)) / 2
                End If
                ' Climbing a band, the first step also skips the right-side columns of the row
                ' below (all of contY_pre for the first band, N(dimN - i + 7) later); further
                ' steps add contY_2 + 1.
                For j = 1 To M(i) - 1
                    If j = 1 Then
                        If cont0 = 0 Then
                            nRiga += contY_2 + contY_pre + 1
                        Else
                            nRiga += contY_2 + N(dimN - i + 7) + 1
                        End If

                    Else
                        nRiga += contY_2 + 1
                    End If
                    tn(nRiga) = (hv(2) * val(2) * (deltaY(cont1 + cont0 + j) + deltaY(cont1 + cont0 + j + 1))) / 2
                Next
                'caso particolare particolare
                nRiga += contY_2 + 1
                ' At the band top: with no rows left the node gets only the spacing below;
                ' otherwise a look-ahead decides between a straight edge (both vertical spacings
                ' with hv) and a corner (adding the horizontal spacing with ho).
                If contY_min = 0 Then
                    tn(nRiga) = (hv(2) * val(2) * (deltaY(cont1 + cont0 + M(i)))) / 2
                Else
                    new_contY2 = 0
                    Dim new_contY3 As Integer = 0
                    new_contY2 += N(dimN - i + 6)
                    ' reg turns true when a later band has rows while every band in between lost
                    ' no right columns and had no rows; the loop stops at the first such band or
                    ' at dimM.
                    Dim reg As Boolean = new_contY2 = 0 And M(i + 1) > 0
                    For k = i + 2 To dimM
                        If reg Then Exit For
                        new_contY2 += N(dimN - k + 6)
                        new_contY3 += M(k - 1)
                        reg = new_contY2 = 0 And new_contY3 = 0 And M(k) > 0
                    Next
                    If reg Then
                        tn(nRiga) = (hv(2) * val(2) * (deltaY(cont1 + cont0 + M(i)) + deltaY(cont1 + cont0 + M(i) + 1))) / 2
                    Else
                        tn(nRiga) = (hv(2) * val(2) * deltaY(cont1 + cont0 + M(i))) / 2 + (ho(2) * val(2) * deltaX(N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) - contY_pre)) / 2
                    End If
                End If

            End If
            cont0 += M(i)
        Next

        ' Boundary 0 restarts at node 0 and climbs the first node of each row, adding the current
        ' row's node count per step.
        nRiga = 0
        tn(nRiga) = (hv(0) * val(0) * deltaY(1)) / 2

        For i = 1 To M(0) - 1
            nRiga += nTot + 1
            tn(nRiga) = (hv(0) * val(0) * (deltaY(i) + deltaY(i + 1))) / 2
        Next
        If M(1) = 0 Then
            'sx esterna
            If M(2) = 0 Then
                If M(3) = 0 Then
                    nRiga += N(1) + N(2) + nTot + 1
                    If N(1) + N(2) = 0 Then
                        tn(nRiga) = (hv(0) * val(0) * (deltaY(M(0)) + deltaY(M(0) + 1))) / 2
                    Else
                        ' Corner where the edge steps out to the left: half the last vertical
                        ' spacing with hv plus half the horizontal spacing with ho, then the walk
                        ' goes back along the row with nRiga decreasing to the far-left corner.
                        tn(nRiga) = (val(0) * ((hv(0) * deltaY(M(0))) + (ho(0) * deltaX(N(0) + N(1) + N(2))))) / 2
                        For i = N(1) + N(2) - 1 To 1 Step -1
                            nRiga -= 1
                            tn(nRiga) = (ho(0) * val(0) * (deltaX(N(0) + i) + deltaX(N(0) + i + 1))) / 2
                        Next
                        nRiga -= 1
                        tn(nRiga) = (val(0) * ((ho(0) * deltaX(N(0) + 1)) + (hv(0) * deltaY(M(0) + 1)))) / 2
                    End If
                Else
                    nRiga += N(2) + nTot + 1
                    tn(nRiga) = ((hv(0) * val(0) * deltaY(M(0))) / 2) + ((ho(0) * val(0) * deltaX(N(0) + N(1) + N(2))) / 2)
                    For i = N(2) - 1 To 1 Step -1
                        nRiga -= 1
                        tn(nRiga) = (ho(0) * val(0) * (deltaX(N(0) + N(1) + i) + deltaX(N(0) + N(1) + i + 1))) / 2
                    Next
                    nRiga -= 1
                    tn(nRiga) = (val(0) * ((ho(0) * deltaX(N(0) + N(1) + 1)) + (hv(0) * deltaY(M(0) + 1)))) / 2
                    For i = 1 To M(3) - 1
                        nRiga += N(2) + nTot + N(dimN - 1) + 1
                        tn(nRiga) = (hv(0) * val(0) * (deltaY(M(0) + i) + deltaY(M(0) + i + 1))) / 2
                    Next
                    nRiga += N(1) + N(2) + nTot + N(dimN - 1) + 1
                    If N(1) = 0 Then
                        tn(nRiga) = (hv(0) * val(0) * (deltaY(M(0) + M(3)) + deltaY(M(0) + M(3) + 1))) / 2
                    Else
                        tn(nRiga) = (val(0) * ((hv(0) * deltaY(M(0) + M(3))) + (ho(0) * deltaX(N(0) + N(1) + 1)))) / 2
                        For i = N(1) - 1 To 1 Step -1
                            nRiga -= 1
                            tn(nRiga) = (ho(0) * val(0) * (deltaX(N(0) + i) + deltaX(N(0) + i + 1))) / 2
                        Next
                        nRiga -= 1
                        tn(nRiga) = (val(0) * ((ho(0) * deltaX(N(0) + 1)) + (hv(0) * deltaY(M(0) + M(3) + 1)))) / 2
                    End If
                End If

            Else

                nRiga += N(2) + nTot + 1
                tn(nRiga) = (val(0) * ((hv(0) * deltaY(M(0))) + (ho(0) * deltaX(N(0) + N(1) + N(2))))) / 2

                For i = N(2) - 1 To 1 Step -1
                    nRiga -= 1
                    tn(nRiga) = (ho(0) * val(0) * (deltaX(N(0) + N(1) + i) + deltaX(N(0) + N(1) + i + 1))) / 2
                Next
                nRiga -= 1
                tn(nRiga) = (val(0) * ((hv(0) * deltaY(M(0) + 1)) + (ho(0) * deltaX(N(0) + N(1) + 1)))) / 2

                For i = 1 To M(2) - 1
                    nRiga += N(2) + nTot + 1
                    tn(nRiga) = (hv(0) * val(0) * (deltaY(M(0) + i) + deltaY(M(0) + i + 1))) / 2
                Next
                If M(3) = 0 Then
                    nRiga += N(1) + N(2) + nTot + 1
                    If N(1) = 0 Then
                        tn(nRiga) = (hv(0) * val(0) * (deltaY(M(0) + M(2)) + deltaY(M(0) + M(2) + 1))) / 2
                    Else
                        tn(nRiga) = (val(0) * ((hv(0) * deltaY(M(0) + M(2))) + (ho(0) * deltaX(N(0) + N(1) + 1)))) / 2
                        For i = N(1) - 1 To 1 Step -1
                            nRiga -= 1
                            tn(nRiga) = (val(0) * ((ho(0) * deltaX(N(0) + i) + ho(0) * deltaX(N(0) + i + 1)))) / 2
                        Next

                        nRiga -= 1
                        tn(nRiga) = (val(0) * ((ho(0) * deltaX(N(0) + 1)) + (hv(0) * deltaY(M(0) + M(2) + 1)))) / 2
                    End If

                Else
                    nRiga += N(2) + nTot + 1
                    tn(nRiga) = (hv(0) * val(0) * (deltaY(M(0) + M(2)) + deltaY(M(0) + M(2) + 1))) / 2
                    For i = 1 To M(3) - 1
                        nRiga += N(2) + nTot + N(dimN - 1) + 1
                        tn(nRiga) = (hv(0) * val(0) * (deltaY(M(0) + M(2) + i) + deltaY(M(0) + M(2) + i + 1))) / 2
                    Next

                    nRiga += N(1) + N(2) + nTot + N(dimN - 1) + 1
                    If N(1) = 0 Then
                        tn(nRiga) = (hv(0) * val(0) * (deltaY(M(0) + M(2) + M(3)) + deltaY(M(0) + M(2) + M(3) + 1))) / 2
                    Else
                        tn(nRiga) = (val(0) * ((hv(0) * deltaY(M(0) + M(2) + M(3))) + (ho(0) * deltaX(N(0) + N(1))))) / 2
                        For i = N(1) - 1 To 1 Step -1
                            nRiga -= 1
                            tn(nRiga) = (val(0) * ((ho(0) * deltaX(N(0) + i) + ho(0) * deltaX(N(0) + i + 1)))) / 2
                        Next
                        nRiga -= 1
                        tn(nRiga) = (val(0) * ((ho(0) * deltaX(N(0) + 1)) + (hv(0) * deltaY(M(0) + M(2) + M(3) + 1)))) / 2
                    End If
                End If
            End If
        Else
            nRiga += nTot + 1
            tn(nRiga) = (hv(0) * val(0) * (deltaY(M(0)) + deltaY(M(0) + 1))) / 2

            For i = 1 To M(1) - 1
                nRiga += nTot + N(dimN - 1) + 1
                tn(nRiga) = (hv(0) * val(0) * (deltaY(M(0) + i) + deltaY(M(0) + i + 1))) / 2
            Next

            If M(3) = 0 Then
                nRiga += N(1) + N(2) + nTot + N(dimN - 1) + 1
                If N(1) = 0 Then
                    tn(nRiga) = (hv(0) * val(0) * (deltaY(M(0) + M(1)) + deltaY(M(0) + M(1) + 1))) / 2
                Else
                    tn(nRiga) = (val(0) * ((hv(0) * deltaY(M(0) + M(1)) / 2) + (ho(0) * deltaX(N(0) + N(1)) / 2)))

                    For i = N(1) - 1 To 1 Step -1
                        nRiga -= 1
                        tn(nRiga) = ((val(0) * ((ho(0) * deltaX(N(0) + i) + ho(0) * deltaX(N(0) + i + 1))))) / 2
                    Next
                    nRiga -= 1
                    tn(nRiga) = (val(0) * ((ho(0) * deltaX(N(0) + 1) + hv(0) * deltaY(M(0) + M(1) + 1)))) / 2
                End If
            Else
                nRiga += N(2) + nTot + N(dimN - 1) + 1
                tn(nRiga) = (val(0) * ((hv(0) * deltaY(M(0) + M(1))) + (ho(0) * deltaX(N(0) + N(1) + N(2))))) / 2

                For i = N(2) - 1 To 1 Step -1
                    nRiga -= 1
                    tn(nRiga) = (ho(0) * val(0) * (deltaX(N(0) + N(1) + i) + deltaX(N(0) + N(1) + i + 1))) / 2
                Next

                nRiga -= 1
                tn(nRiga) = (val(0) * ((ho(0) * deltaX(N(0) + N(1) + 1)) + (hv(0) * deltaY(M(0) + M(1) + 1)))) / 2
                For i = 1 To M(3) - 1
                    nRiga += N(2) + nTot + N(dimN - 1) + 1
                    tn(nRiga) = (hv(0) * val(0) * (deltaY(M(0) + M(1) + i) + deltaY(M(0) + M(1) + i + 1))) / 2
                Next
                nRiga += N(1) + N(2) + nTot + N(dimN - 1) + 1
                If N(1) = 0 Then
                    tn(nRiga) = (hv(0) * val(0) * (deltaY(M(0) + M(1) + M(3)) + deltaY(M(0) + M(1) + M(3) + 1))) / 2
                Else
                    'semplificazione ho(0)=hv(0)
                    tn(nRiga) = (val(0) * ((hv(0) * deltaY(M(0) + M(1) + M(3))) + (ho(0) * deltaX(N(0) + N(1))))) / 2

                    For i = N(1) - 1 To 1 Step -1
                        nRiga -= 1
                        tn(nRiga) = (ho(0) * val(0) * (deltaX(N(0) + i) + deltaX(N(0) + i + 1))) / 2
                    Next
                    nRiga -= 1
                    tn(nRiga) = (val(0) * ((ho(0) * deltaX(N(0) + 1)) + hv(0) * deltaY(M(0) + M(1) + M(3) + 1))) / 2
                End If
            End If
        End If

        ' cont_TRasim counts the rows of bands 0 to 3, then of bands 4 and 5 as they are passed,
        ' giving the deltaY base for the climbs below.
        Dim cont_TRasim As Integer = M(0) + M(1) + M(2) + M(3)

        'end fascia 1
        If M(4) > 0 Then
            For i = 1 To M(4) - 1
                nRiga += N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1
                tn(nRiga) = (hv(0) * val(0) * (deltaY(cont_TRasim + i) + deltaY(cont_TRasim + i + 1))) / 2
            Next
            nRiga += N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1
            tn(nRiga) = (val(0) * ((hv(0) * deltaY(cont_TRasim + M(4))) + (ho(0) * deltaX(N(0))))) / 2
            For i = N(0) - 1 To 1 Step -1
                nRiga -= 1
                tn(nRiga) = (val(0) * ((ho(0) * deltaX(i) + ho(0) * deltaX(i + 1)))) / 2
            Next

            nRiga -= 1
            tn(nRiga) = (val(0) * ((ho(0) * deltaX(1)) + (hv(0) * deltaY(cont_TRasim + M(4) + 1)))) / 2
        End If
        cont_TRasim += M(4)

        For i = 1 To M(5) - 1
            nRiga += N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1
            tn(nRiga) = (hv(0) * val(0) * (deltaY(cont_TRasim + i) + deltaY(cont_TRasim + i + 1))) / 2
        Next
        cont_TRasim += M(5)

        nRiga += N(0) + N(1) + N(2) + nTot + N(dimN - 1) + N(dimN) + 1
        ' Top of band 5: a straight edge when no columns lie left of band 0, or in the N(3) + N(4)
        ' = 0 with M(7) > 0 case; otherwise a corner taking the first horizontal spacing with ho.
        If N(0) + N(1) + N(2) = 0 Then
            tn(nRiga) = (hv(0) * val(0) * (deltaY(cont_TRasim) + deltaY(cont_TRasim + 1))) / 2
        Else
            If N(3) + N(4) = 0 And M(7) > 0 Then 'SCELTA DIFFICILE NON VADO A CONTROLLARE SE N(3) PIÙ N(4) SIA NULLO, PER CICLI DI CONDENSATORI INFINITI CONTROLLO M(7)
                tn(nRiga) = (hv(0) * val(0) * (deltaY(cont_TRasim) + deltaY(cont_TRasim + 1))) / 2
            Else
                tn(nRiga) = (val(0) * ((hv(0) * deltaY(cont_TRasim)) + (ho(0) * deltaX(1)))) / 2
            End If
            ' With band 6 present the walk goes right over N(3), up band 6 and right over N(4);
            ' the corner at band 6's top uses ho unless N(4) + N(5) + N(6) is zero.
            If M(6) > 0 Then
                For i = 1 To N(3) - 1
                    nRiga += 1
                    tn(nRiga) = (val(0) * ((ho(0) * deltaX(i) + ho(0) * deltaX(i + 1)))) / 2
                Next
                nRiga += 1
                tn(nRiga) = (val(0) * ((ho(0) * deltaX(N(3))) + (hv(0) * deltaY(cont_TRasim + 1)))) / 2
                For i = 1 To M(6) - 1
                    nRiga += N(4) + N(5) + nTot + N(dimN - 1) + N(dimN) + 1
                    tn(nRiga) = (val(0) * ((hv(0) * deltaY(cont_TRasim + i) + hv(0) * deltaY(cont_TRasim + i + 1)))) / 2
                Next

                nRiga += N(4) + N(5) + nTot + N(dimN - 1) + N(dimN) + 1
                If N(4) + N(5) + N(6) = 0 Then
                    tn(nRiga) = (val(0) * ((hv(0) * deltaY(cont_TRasim + M(6))) + (hv(0) * deltaY(cont_TRasim + M(6) + 1)))) / 2
                Else
                    tn(nRiga) = (val(0) * ((hv(0) * deltaY(cont_TRasim + M(6))) + (ho(0) * deltaX(N(3) + 1)))) / 2
                End If
            End If

            If N(4) > 0 Then
                For i = 1 To N(4) - 1
                    nRiga += 1
                    tn(nRiga) = (val(0) * ((ho(0) * deltaX(N(3) + i) + ho(0) * deltaX(N(3) + i + 1)))) / 2
                Next
                nRiga += 1
                If N(6) > 0 Then
                    tn(nRiga) = (val(0) * ((ho(0) * deltaX(N(3) + N(4)) + ho(0) * deltaX(N(3) + N(4) + 1)))) / 2
                Else
                    tn(nRiga) = (val(0) * ((ho(0) * deltaX(N(3) + N(4))) + (hv(0) * deltaY(cont_TRasim + M(6) + 1)))) / 2
                End If
            End If

        End If

        'parte verticale interna
        'contY_2    parte da nTot+N(5) e poi decresce
        cont0 = 0
        ' Upper part of boundary 0: for each band with rows it moves right over N(5) (in the band
        ' where cont0 equals M(7)) and over N(i - 3), then climbs the band with the same step
        ' rules as boundary 2.
        contY_min = M(7) + M(8)
        contY_1 = N(3) + N(4)
        contY_2 = nTot + N(5)
        contY_pre = N(dimN - 1) + N(dimN)

        For i = 9 To dimM
            If M(i) > 0 Then
                contY_min -= M(i)
                contY_2 -= N(dimN - i + 7)
                contY_pre += N(dimN - i + 7)
                If M(7) = cont0 Then
                    contY_1 += N(5)
                    contY_2 -= N(5)

                    For j = 1 To N(5) - 1
                        nRiga += 1
                        tn(nRiga) = (hv(0) * val(0) * (deltaX(N(3) + N(4) + j) + deltaX(N(3) + N(4) + j + 1))) / 2
                    Next
                    If N(5) > 0 Then
                        nRiga += 1
                        If N(i - 3) > 0 Then
                            tn(nRiga) = (hv(0) * val(0) * (deltaX(N(3) + N(4) + N(5)) + deltaX(N(3) + N(4) + N(5) + 1))) / 2
                        Else
                            ' If the band loses no left columns, the last node of the N(5) run is
                            ' a corner and pairs the last horizontal spacing with the band's first
                            ' row spacing.
                            tn(nRiga) = (hv(0) * val(0) * (deltaX(N(3) + N(4) + N(5)) + deltaY(cont1 + cont0 + 1))) / 2
                        End If
                    End If

                End If
                If N(i - 3) > 0 Then
                    For j = 1 To N(i - 3) - 1
                        nRiga += 1

                        tn(nRiga) = (hv(0) * val(0) * (deltaX(contY_1 + j) + deltaX(contY_1 + j + 1))) / 2
                    Next

                    nRiga += 1
                    tn(nRiga) = (hv(0) * val(0) * (deltaX(contY_1 + N(i - 3)) + deltaY(cont1 + cont0 + 1))) / 2
                End If

                contY_1 += N(i - 3)
                contY_2 -= N(i - 3)

                For j = 1 To M(i) - 1
                    If j = 1 Then
                        If cont0 = 0 Then
                            nRiga += contY_2 + contY_pre + 1
                        Else
                            nRiga += contY_2 + N(dimN - i + 7) + 1
                        End If
                    Else
                        nRiga += contY_2 + 1
                    End If
                    tn(nRiga) = (hv(0) * val(0) * (deltaY(cont1 + cont0 + j) + deltaY(cont1 + cont0 + j + 1))) / 2
                Next
                nRiga += contY_2 + 1
                ' At the band top: only the spacing below if no rows remain; if the N(5) columns
                ' end right after this band, the next horizontal spacing is added; otherwise N(i -
                ' 2), the left loss of the next band, chooses between a straight edge and a
                ' corner.
                If contY_min = 0 Then
                    tn(nRiga) = (hv(0) * val(0) * deltaY(cont1 + cont0 + M(i))) / 2
                ElseIf M(7) = cont0 + M(i) Then
                    tn(nRiga) = (hv(0) * val(0) * (deltaY(cont1 + cont0 + M(i)) + deltaX(contY_1 + 1))) / 2
                Else
                    new_contY2 = 0
                    Dim new_contY3 As Integer = 0
                    new_contY2 += N(i - 4) 'ATTENZIONE, inizializzare la somma ad N(i-4) necessaria posizionarsi occorre una indicizzazione progressiva
                    Dim reg As Boolean = new_contY2 = 0 And M(i + 1) > 0
                    For k = i + 2 To dimM
                        If reg Then Exit For
                        new_contY2 += N(i - 4)
                        new_contY3 += M(k - 1)
                        reg = new_contY2 = 0 And new_contY3 = 0 And M(k) > 0
                    Next
                    If N(i - 2) = 0 Then 'Analizzo la parete destra intera
                        tn(nRiga) = (hv(0) * val(0) * (deltaY(cont1 + cont0 + M(i)) + deltaY(cont1 + cont0 + M(i) + 1))) / 2
                    Else
                        tn(nRiga) = (hv(0) * val(0) * (deltaY(cont1 + cont0 + M(i)) + deltaX(contY_1 + 1))) / 2
                    End If
                End If
            End If
            cont0 += M(i)
        Next

    End Sub

    ''' <summary>
    ''' Only calls the base constructor; this class adds no construction steps of its own.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

End Class
