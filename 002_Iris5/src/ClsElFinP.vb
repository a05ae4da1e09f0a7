''' <summary>
''' Finite-element model of a 2D section whose nodes form three stacked bands. The top band has M(0)
''' rows of N(1)+1 nodes starting at grid column N(0), the middle band has M(1)+1 full-width rows,
''' and the bottom band has M(2) rows of N(4)+1 nodes starting at column N(3). Ridim sizes the
''' arrays from these counts, and the index-walking methods visit nodes in this band order; their
''' jumps between bands land on the right node only when N(3)+N(4)+N(5) equals N(0)+N(1)+N(2).
''' ScriviHsup sets hv, which ScriviMat, ScriviTn and CalcPsi read, and CalcPsi consumes the surface
''' integrals that CalcTempSup accumulates.
''' </summary>
Public Class ClsElFinP
    Inherits ClsElFin2D
    ''' <summary>
    ''' Only read in CalcTempSup, where twice its value is subtracted from the summed x spacings;
    ''' nothing in this class assigns it.
    ''' </summary>
    Public LunghPar As Double
    ''' <summary>
    ''' Turns a node index into {x, y} by finding its band, its row Jind and column Iind on the full
    ''' grid, then summing deltaX(1..Iind) and deltaY(1..Jind); index 0 of either spacing array is
    ''' never added, so grid column 0 and row 0 sit at coordinate 0.
    ''' </summary>
    Public Overrides Function IndToCoord(ByVal indice As Integer) As Double()
        ' kmin1 is the node count of the top band and kmin2 the first index of the bottom band.
        ' Example with N(0)=2, N(1)=3, N(2)=2, M(0)=2, M(1)=1: kmin1 = 4·2 = 8 and kmin2 = 8 + 8·2
        ' = 24.
        Dim kmin1 As Integer = (N(1) + 1) * M(0)
        Dim kmin2 As Integer = kmin1 + (N(0) + N(1) + N(2) + 1) * (M(1) + 1)
        Dim Jind As Integer, Iind As Integer, Ncol As Integer
        Dim XC As Double, YC As Double

        Select Case indice
            Case 0 To kmin1 - 1        '---sopra parabola
                Ncol = N(1) + 1
                Jind = indice \ Ncol
                ' Top-band rows start at grid column N(0). Example with the numbers above: index 5
                ' gives Ncol=4, Jind=1 and Iind=5−4+2=3.
                Iind = indice - Jind * Ncol + N(0)
            Case kmin1 To kmin2 - 1          '---in mezzo parabola
                Ncol = N(0) + N(1) + N(2) + 1
                Jind = (indice - kmin1) \ Ncol
                Iind = indice - kmin1 - Jind * Ncol

                ' Middle-band rows come after the M(0) top rows; the columns need no shift because
                ' this band spans the full width.
                Jind = Jind + M(0)
            Case Else                  '---sotto parabola
                Ncol = N(4) + 1
                Jind = (indice - kmin2) \ Ncol
                Iind = indice - kmin2 - Jind * Ncol + N(3)

                ' The bottom band starts one row after the last middle row M(0)+M(1), and its
                ' columns start at N(3).
                Jind = Jind + M(0) + M(1) + 1
        End Select

        XC = 0
        ' deltaX(i) is the gap between grid columns i−1 and i, so the running sum gives the
        ' column's x.
        For i = 1 To Iind
            XC = XC + deltaX(i)
        Next
        YC = 0
        For i = 1 To Jind
            YC = YC + deltaY(i)
        Next

        Return {XC, YC}
    End Function

    '----Calcolo temperature sulla superficie di scambio tp-------------
    Protected Overrides Sub CalcTempSup(ByVal cliBint() As Integer, ByRef lPar() As Double, ByRef sPar() As Double, ByRef lSol() As Double, ByRef sSol() As Double)

        'nota che nel caso di due elementi verticali paralleli adiacenti al paretale
        'si devono PROLUNGARE i lati del paretale dell'elemento sotto
        Dim NXpar As Integer = N(0) + N(1) + N(2)
        ' NXpar counts the points of the profile around the top band: one per horizontal step,
        ' plus M(0) for each wall. A wall is walked only when the shoulder beside it exists, so
        ' each nonzero N(0) or N(2) adds M(0).
        If N(0) > 0 And N(2) > 0 Then
            NXpar = NXpar + 2 * M(0)
        ElseIf N(0) > 0 Or N(2) > 0 Then
            NXpar = NXpar + M(0)
        End If

        ' Same count for the bottom-side profile: M(2)-high walls beside the N(3) and N(5)
        ' shoulders.
        Dim NXsol As Integer = N(3) + N(4) + N(5)
        If N(3) > 0 And N(5) > 0 Then
            NXsol = NXsol + 2 * M(2)
        ElseIf N(3) > 0 Or N(5) > 0 Then
            NXsol = NXsol + M(2)
        End If

        Dim Nrig As Integer = NXpar
        If Nrig < NXsol Then Nrig = NXsol
        ' Row 1 holds the top-side profile and row 0 the bottom-side one, both sized for the
        ' longer profile. ReDim zeroes them on every call, and mXsup stores the running arc length
        ' to each profile point.
        ReDim mTempSup(3, Nrig)
        ReDim mXsup(3, Nrig)

        Dim Jstart As Integer, start As Integer

        Dim Lnodi As Double = 0
        Dim i As Integer
        For i = 1 To deltaX.Length - 1
            Lnodi = Lnodi + deltaX(i)
        Next
        Lnodi = Lnodi - 2 * LunghPar

        'superficie interna verso iride (includendo primo e ultimo nodo paretale) 
        'e superficie superiore verso aria(primo elemento verticale)--per contatto 1 e 4
        If N(0) = 0 Then
            ' Without a left shoulder the profile starts at node 0.
            Jstart = 0
            mTempSup(1, 0) = temp(Jstart)
            mXsup(1, 0) = 0
            ' When side 1 has boundary type 2, the lowest profile temperature and its node index
            ' are tracked in mTempSupIntMin and mIndTempSupMin, seeded with the first point.
            If cliBint(1) = 2 Then
                mTempSupIntMin = temp(Jstart)
                mIndTempSupMin = 0
            End If
        Else
            ' With a left shoulder the walk starts at the first node of the middle band's first
            ' row and runs right across the N(0) shoulder nodes.
            Jstart = M(0) * (N(1) + 1)
            mTempSup(1, 0) = temp(Jstart)
            mXsup(1, 0) = 0
            If cliBint(1) = 2 Then
                mTempSupIntMin = temp(Jstart)
                mIndTempSupMin = Jstart
            End If

            For j = 1 To N(0)
                Jstart = Jstart + 1
                mTempSup(1, j) = temp(Jstart)
                mXsup(1, j) = mXsup(1, j - 1) + deltaX(j)
                If cliBint(1) = 2 Then
                    If mTempSupIntMin > mTempSup(1, j) Then
                        mTempSupIntMin = mTempSup(1, j)
                        mIndTempSupMin = Jstart
                    End If
                End If

                ' Trapezoid rule: sPar(1) gains the mean of the two endpoint temperatures times
                ' the segment length, and lPar(1) gains the length, so their ratio is the mean
                ' shoulder temperature. Both are ByRef and accumulate onto whatever the caller
                ' passed in.
                sPar(1) += 0.5 * (mTempSup(1, j - 1) + mTempSup(1, j)) * deltaX(j)
                lPar(1) += deltaX(j)
            Next

            ' start marks the profile position of the last written point, so each later segment
            ' writes from start+1.
            start = start + N(0)
            ' Climbing the left wall: the first step goes back N(0)+N(1)+1 indices, from
            ' middle-band column N(0) to the same column in the last top-band row, and later steps
            ' go back one top row (N(1)+1). Example with N(0)=2, N(1)=3, M(0)=2: 10 → 4 → 0.
            For j = M(0) To 1 Step -1
                If j = M(0) Then      '---primo elemento verticale (sono sempre n+2 elementi, se non esistono collegamenti verticali, 
                    Jstart = Jstart - (N(0) + N(1) + 1)   'gli elementi "fantasma" hanno conduttività idraulica alta) 
                Else
                    Jstart = Jstart - (N(1) + 1)
                End If
                ' The profile position start+M(0)−j+1 runs 1, 2, … as j counts down, and the arc
                ' length adds deltaY(j), the gap between rows j−1 and j.
                mTempSup(1, start + M(0) - j + 1) = temp(Jstart)
                mXsup(1, start + M(0) - j + 1) = mXsup(1, start + M(0) - j) + deltaY(j)

                If cliBint(1) = 2 Then
                    If mTempSupIntMin > mTempSup(1, start + M(0) - j + 1) Then
                        mTempSupIntMin = mTempSup(1, start + M(0) - j + 1)
                        mIndTempSupMin = Jstart
                    End If
                End If

                ' Left-wall integrals go to sPar(2) and lPar(2).
                sPar(2) += 0.5 * (mTempSup(1, start + M(0) - j) + mTempSup(1, start + M(0) - j + 1)) * deltaY(j)
                lPar(2) += deltaY(j)
            Next
            start = start + M(0)

            '---completamento terzo segmento
        End If
        ' Across the top of the band, N(1) steps, into sPar(0) and lPar(0); without a left
        ' shoulder the walk begins here.
        For j = 1 To N(1)
            Jstart = Jstart + 1
            mTempSup(1, start + j) = temp(Jstart)
            mXsup(1, start + j) = mXsup(1, start + j - 1) + deltaX(N(0) + j)
            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, start + j) Then
                    mTempSupIntMin = mTempSup(1, start + j)
                    mIndTempSupMin = Jstart
                End If
            End If

            sPar(0) += 0.5 * (mTempSup(1, start + j - 1) + mTempSup(1, start + j)) * deltaX(N(0) + j)
            lPar(0) += deltaX(N(0) + j)
        Next
        '---superficie laterale e di uscita verso aria
        If N(2) > 0 Then
            start = start + N(1)
            ' Right wall going down, one top row per step. The last step jumps N(0)+N(1)+1 to
            ' column N(0)+N(1) of the middle band's first row, mirroring the climb.
            For j = 1 To M(0)
                If j = M(0) Then      '---ultimo elemento verticale
                    Jstart = Jstart + (N(0) + N(1) + 1)
                Else
                    Jstart = Jstart + (N(1) + 1)
                End If
                mTempSup(1, start + j) = temp(Jstart)
                mXsup(1, start + j) = mXsup(1, start + j - 1) + deltaY(j)
                If cliBint(1) = 2 Then
                    If mTempSupIntMin > mTempSup(1, start + j) Then
                        mTempSupIntMin = mTempSup(1, start + j)
                        mIndTempSupMin = Jstart
                    End If
                End If

                ' Right-wall integrals go to sSol(2) and lSol(2), and the right shoulder below
                ' goes to sSol(1) and lSol(1).
                sSol(2) += 0.5 * (mTempSup(1, start + j - 1) + mTempSup(1, start + j)) * deltaY(j)
                lSol(2) += deltaY(j)
            Next
            start = start + M(0)

            For j = 1 To N(2)
                Jstart = Jstart + 1
                mTempSup(1, start + j) = temp(Jstart)
                mXsup(1, start + j) = mXsup(1, start + j - 1) + deltaX(N(0) + N(1) + j)
                If cliBint(1) = 2 Then
                    If mTempSupIntMin > mTempSup(1, start + j) Then
                        mTempSupIntMin = mTempSup(1, start + j)
                        mIndTempSupMin = Jstart
                    End If
                End If
                sSol(1) += 0.5 * (mTempSup(1, start + j - 1) + mTempSup(1, start + j)) * deltaX(N(0) + N(1) + j)
                lSol(1) += deltaX(N(0) + N(1) + j)

            Next
        End If

        'superficie inferiore verso il ltro elemento(solo sopra solo sotto o nessuno di loro), laterale verso neverl/aria e verso iride
        start = 0
        ' The bottom-side profile goes into row 0 with the same pattern: shoulder N(3) on the last
        ' middle row, wall down M(2) rows, bottom N(4), wall up, then shoulder N(5). Without a
        ' left shoulder it starts at the first node of the last bottom-band row.
        If N(3) = 0 Then
            Jstart = M(0) * (N(1) + 1) + (M(1) + 1) * (N(0) + N(1) + N(2) + 1) + (M(2) - 1) * (N(4) + 1)
            mTempSup(0, 0) = temp(Jstart)
            mXsup(0, 0) = 0
            ' Type 2 on side 0 reseeds the minimum here and in the other branch, so when both
            ' sides are type 2 only the bottom-side lowest node is kept.
            If cliBint(0) = 2 Then
                mTempSupIntMin = mTempSup(0, 0)
                mIndTempSupMin = Jstart
            End If
        Else
            ' Index of the first node of the last middle-band row.
            Jstart = M(0) * (N(1) + 1) + M(1) * (N(0) + N(1) + N(2) + 1)
            mTempSup(0, 0) = temp(Jstart)
            mXsup(0, 0) = 0
            If cliBint(0) = 2 Then
                mTempSupIntMin = mTempSup(0, 0)
                mIndTempSupMin = Jstart
            End If

            For j = 1 To N(3)
                Jstart = Jstart + 1
                mTempSup(0, j) = temp(Jstart)
                mXsup(0, j) = mXsup(0, j - 1) + deltaX(j)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, j) Then
                        mTempSupIntMin = mTempSup(0, j)
                        mIndTempSupMin = Jstart
                    End If
                End If
                sPar(3) += 0.5 * (mTempSup(0, j - 1) + mTempSup(0, j)) * deltaX(j)
                lPar(3) += deltaX(j)
            Next
            start = start + N(3)
            For j = 1 To M(2)
                ' The first step down adds N(4)+N(5)+1 to go from middle-band column N(3) to the
                ' first bottom-band row, which begins at column N(3).
                If j = 1 Then         '--ultimo elemento verticale sotto
                    Jstart = Jstart + (N(4) + N(5) + 1)
                Else
                    Jstart = Jstart + (N(4) + 1)
                End If
                mTempSup(0, start + j) = temp(Jstart)
                ' Bottom-band rows use deltaY from index M(0)+M(1)+1 onward.
                mXsup(0, start + j) = mXsup(0, start + j - 1) + deltaY(M(0) + M(1) + j)

                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, start + j) Then
                        mTempSupIntMin = mTempSup(0, start + j)
                        mIndTempSupMin = Jstart
                    End If
                End If
                sPar(4) += 0.5 * (mTempSup(0, start + j - 1) + mTempSup(0, start + j)) * deltaY(M(0) + M(1) + j)
                lPar(4) += deltaY(M(0) + M(1) + j)
            Next
            start = start + M(2)
            '---completamento
        End If
        ' Along the bottom, into sSol(0) and lSol(0).
        For j = 1 To N(4)
            Jstart = Jstart + 1
            mTempSup(0, start + j) = temp(Jstart)
            mXsup(0, start + j) = mXsup(0, start + j - 1) + deltaX(N(3) + j)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, start + j) Then
                    mTempSupIntMin = mTempSup(0, start + j)
                    mIndTempSupMin = Jstart
                End If
            End If
            sSol(0) += 0.5 * (mTempSup(0, start + j - 1) + mTempSup(0, start + j)) * deltaX(N(3) + j)
            lSol(0) += deltaX(N(3) + j)
        Next
        If N(5) > 0 Then  '--superficie verso l'aria
            start = start + N(4)
            ' Back up the right wall one bottom row at a time. The final step subtracts
            ' N(4)+N(5)+1 to return to column N(3)+N(4) of the last middle row, and the N(5)
            ' shoulder follows. The integrals go to sSol(4) and sSol(3).
            For j = M(2) To 1 Step -1
                If j = 1 Then     '--ultimo elemento verticale sotto
                    Jstart = Jstart - (N(4) + N(5) + 1)
                Else
                    Jstart = Jstart - (N(4) + 1)
                End If
                mTempSup(0, start + M(2) - j + 1) = temp(Jstart)
                mXsup(0, start + M(2) - j + 1) = mXsup(0, start + M(2) - j) + deltaY(M(0) + M(1) + j)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, start + M(2) - j + 1) Then
                        mTempSupIntMin = mTempSup(0, start + M(2) - j + 1)
                        mIndTempSupMin = Jstart
                    End If
                End If
                sSol(4) += 0.5 * (mTempSup(0, start + M(2) - j + 1) + mTempSup(0, start + M(2) - j)) * deltaY(M(0) + M(1) + j)
                lSol(4) += deltaY(M(0) + M(1) + j)
            Next
            start = start + M(2)

            For j = 1 To N(5)                 '---esterno sinistra (l'ultimo nodo è il primo nodo della cavità centrale)
                Jstart = Jstart + 1
                mTempSup(0, start + j) = temp(Jstart)
                mXsup(0, start + j) = mXsup(0, start + j - 1) + deltaX(N(3) + N(4) + j)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, start + j) Then
                        mTempSupIntMin = mTempSup(0, start + j)
                        mIndTempSupMin = Jstart
                    End If
                End If
                sSol(3) += 0.5 * (mTempSup(0, start + j - 1) + mTempSup(0, start + j)) * deltaX(N(3) + N(4) + j)
                lSol(3) += deltaX(N(3) + N(4) + j)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds FlInt1, FlInt2, FlEst1 and FlEst2 from the per-segment lengths and temperature
    ''' integrals filled by CalcTempSup.
    ''' </summary>
    Protected Overrides Sub CalcPsi(ByVal cliTemp() As Double, ByVal cliBint() As Integer, ByVal Upar As Double, Usol As Double, Upar2 As Double, Usol2 As Double, ByVal lPar() As Double, ByVal sPar() As Double, ByVal lSol() As Double, ByVal sSol() As Double)

        '      indici -----> E(parete,1)--E(parete,2)--E(parete,3)--F(nev.caldo)--F(nev.caldo)

        Dim VTf(4) As Double, VTc(4) As Double
        ' Each term is hv·(fluid temperature·length − ∫T dl), that is hv·length·(fluid − mean
        ' surface temperature). Side 1 segments use cliTemp(1) and hv(1), side 0 ones cliTemp(0)
        ' and hv(0). Example: length 2, ∫T = 30, fluid 20, hv 5 gives 5·(40−30) = 50.
        VTf(0) = (cliTemp(1) * lPar(0) - sPar(0)) * hv(1)
        VTf(1) = (cliTemp(1) * lPar(1) - sPar(1)) * hv(1)
        VTf(2) = (cliTemp(1) * lPar(2) - sPar(2)) * hv(1)
        VTc(1) = (cliTemp(1) * lSol(1) - sSol(1)) * hv(1)
        VTc(2) = (cliTemp(1) * lSol(2) - sSol(2)) * hv(1)
        VTc(0) = (cliTemp(0) * lSol(0) - sSol(0)) * hv(0)
        VTf(3) = (cliTemp(0) * lPar(3) - sPar(3)) * hv(0)
        VTf(4) = (cliTemp(0) * lPar(4) - sPar(4)) * hv(0)
        VTc(3) = (cliTemp(0) * lSol(3) - sSol(3)) * hv(0)
        VTc(4) = (cliTemp(0) * lSol(4) - sSol(4)) * hv(0)

        Dim PortataM1, PortataM2, Entalpia1, Entalpia2 As Double

        ' With side 1 of type 2, the bottom-side sums are negated, the top-side sums kept, and
        ' FlInt takes the top side. Otherwise the signs and the roles of the two sides swap.
        If cliBint(1) = 2 Then   'interno freddo

            ' Entalpia1 collects the bottom-side left shoulder and wall, and Entalpia2 the right
            ' ones.
            Entalpia1 = -VTf(3) - VTf(4)
            Entalpia2 = -VTc(3) - VTc(4)
            ' The shared bottom segment VTc(0) and its length go wholly to a side whose sum is
            ' exactly zero while the other is positive. Any other case, including both zero or a
            ' negative sum, splits them in halves. Example: sums 0 and 8 give side 1 all of
            ' −VTc(0).
            If Entalpia1 = 0 And Entalpia2 > 0 Then
                Entalpia1 = -VTc(0)
                ' lPar and lSol arrive ByVal, but these element changes are still made in the
                ' caller's arrays.
                lPar(3) += lSol(0)
            ElseIf Entalpia1 > 0 And Entalpia2 = 0 Then
                Entalpia2 = -VTc(0)
                lSol(3) += lSol(0)
            Else
                Entalpia1 = Entalpia1 - VTc(0) / 2
                Entalpia2 = Entalpia2 - VTc(0) / 2
                lPar(3) += lSol(0) / 2
                lSol(3) += lSol(0) / 2
            End If

            ' Same rule on the top side: the top segment VTf(0) is shared between the left
            ' shoulder-plus-wall sum and the right one.
            PortataM1 = VTf(1) + VTf(2)
            PortataM2 = VTc(1) + VTc(2)

            If PortataM1 = 0 And PortataM2 > 0 Then
                PortataM1 = VTf(0)
                lPar(1) += lPar(0)
            ElseIf PortataM1 > 0 And PortataM2 = 0 Then
                PortataM2 = VTf(0)
                lSol(1) += lPar(0)
            Else
                PortataM1 = PortataM1 + VTf(0) / 2
                PortataM2 = PortataM2 + VTf(0) / 2
                lPar(1) += lPar(0) / 2
                lSol(1) += lPar(0) / 2
            End If

            ' Each ClsFlusso gets the fluid temperature difference, a heat sum, its exchange
            ' length and Upar for the left part or Upar2 for the right, with 1, 0, 0 for the
            ' remaining arguments.
            FlInt1 = New ClsFlusso(cliTemp(1) - cliTemp(0), PortataM1, lPar(1), Upar, 1, 0, 0)
            FlInt2 = New ClsFlusso(cliTemp(1) - cliTemp(0), PortataM2, lSol(1), Upar2, 1, 0, 0)

            FlEst1 = New ClsFlusso(cliTemp(1) - cliTemp(0), Entalpia1, lPar(3), Upar, 1, 0, 0)
            FlEst2 = New ClsFlusso(cliTemp(1) - cliTemp(0), Entalpia2, lSol(3), Upar2, 1, 0, 0)

        Else

            Entalpia1 = VTf(3) + VTf(4)
            Entalpia2 = VTc(3) + VTc(4)
            If Entalpia1 = 0 And Entalpia2 > 0 Then
                Entalpia1 = VTc(0)
                lPar(3) += lSol(0)
            ElseIf Entalpia1 > 0 And Entalpia2 = 0 Then
                Entalpia2 = VTc(0)
                lSol(3) += lSol(0)
            Else
                Entalpia1 = Entalpia1 + VTc(0) / 2
                Entalpia2 = Entalpia2 + VTc(0) / 2
                lPar(3) += lSol(0) / 2
                lSol(3) += lSol(0) / 2
            End If


            PortataM1 = -VTf(1) - VTf(2)
            PortataM2 = -VTc(1) - VTc(2)
            If PortataM1 = 0 And PortataM2 > 0 Then
                PortataM1 = -VTf(0)
                lPar(1) += lPar(0)
            ElseIf PortataM1 > 0 And PortataM2 = 0 Then
                PortataM2 = -VTf(0)
                lSol(1) += lPar(0)
            Else
                PortataM1 = PortataM1 - VTf(0) / 2
                PortataM2 = PortataM2 - VTf(0) / 2
                lPar(1) += lPar(0) / 2
                lSol(1) += lPar(0) / 2
            End If

            ' Roles swap here: FlInt takes the bottom-side sums and FlEst the top-side ones, with
            ' the difference cliTemp(0)−cliTemp(1).
            FlInt1 = New ClsFlusso(cliTemp(0) - cliTemp(1), Entalpia1, lPar(3), Upar, 1, 0, 0)
            FlInt2 = New ClsFlusso(cliTemp(0) - cliTemp(1), Entalpia2, lSol(3), Upar2, 1, 0, 0)

            FlEst1 = New ClsFlusso(cliTemp(0) - cliTemp(1), PortataM1, lPar(1), Upar, 1, 0, 0)
            FlEst2 = New ClsFlusso(cliTemp(0) - cliTemp(1), PortataM2, lSol(1), Upar2, 1, 0, 0)

        End If
        
    End Sub

    Protected Overrides Sub CalcSpess()
        ReDim mSpessX(5)
        ReDim mSpessY(2)
        ReDim mSpessY1(2)
        ' The arrays are filled through the four-argument overload and then read below.
        CalcSpess(0, 0, 2, 0)
        CalcSpess(0, 3, 5, 0)
        CalcSpess(1, 0, 2, 0)
        If M(0) > 0 Then
            ' mSpessY1(0) is smaller than mSpessY(0) by the last top-row spacing, and mSpessY1(1)
            ' larger than mSpessY(1) by the first bottom-row spacing. VtoEF uses them to isolate
            ' the last top-band row and the first bottom-band row; with M(0) or M(2) at zero they
            ' stay 0.
            mSpessY1(0) = mSpessY(0) - deltaY(M(0))
        End If
        If M(2) > 0 Then
            mSpessY1(1) = mSpessY(1) + deltaY(M(0) + M(1) + 1)
        End If
    End Sub

    ''' <summary>
    ''' Locates the element under point (x, y). y picks a horizontal strip, XtoJ gives the column or
    ''' row index, start coordinate and spacing, b0 and b1 give the strip's element and node
    ''' offsets, and the result goes through ScriviVett before being returned.
    ''' </summary>
    Public Overrides Function VtoEF(ByVal x As Double, ByVal y As Double, ByVal bTipo As Byte) As StrVettToMat
        Dim VToM As StrVettToMat
        Dim Appo(2) As Double
        ReDim VToM.te(2, 2)

        ' Select Case takes the first matching range, so a y exactly on a strip boundary falls
        ' into the earlier case.
        Select Case y
            Case 0 To mSpessY1(0)  'nel primo primo rettangolo sotto
                VToM.nLargh = N(1)
                Appo = XtoJ(x, mSpessX(0), N(1), N(0), deltaX)
                VToM.j = Appo(0)
                VToM.x0 = Appo(1)
                VToM.dx = Appo(2)

                Appo = XtoJ(y, 0, M(0), 0, deltaY)
                VToM.i = Appo(0)
                VToM.y0 = Appo(1)
                VToM.dy = Appo(2)
            Case mSpessY1(0) To mSpessY(0) '--nella terrza parete inferiore del parallelepipedo
                VToM.nLargh = N(0) + N(1)
                ' b0 and b1 count the elements (N(1) per row) and nodes (N(1)+1 per row) in the
                ' M(0)−1 top rows before this one. Example with N(1)=3, M(0)=2: b0=3, b1=4.
                VToM.b0 = N(1) * (M(0) - 1)
                VToM.b1 = (N(1) + 1) * (M(0) - 1)
                Appo = XtoJ(x, mSpessX(0), N(1), N(0), deltaX)
                VToM.j = Appo(0)
                VToM.x0 = Appo(1)
                VToM.dx = Appo(2)

                Appo = XtoJ(y, mSpessY1(0), M(0), M(0) - 1, deltaY)
                VToM.i = Appo(0)
                VToM.y0 = Appo(1)
                VToM.dy = Appo(2)
            Case mSpessY(0) To mSpessY(1)  '--nelle due pareti laterali
                VToM.nLargh = N(0) + N(1) + N(2)
                ' Offsets past the whole top band: N(1)·M(0) elements and (N(1)+1)·M(0) nodes.
                VToM.b0 = N(1) * M(0)
                VToM.b1 = (N(1) + 1) * M(0)
                Appo = XtoJ(x, 0, N(0) + N(1) + N(2), 0, deltaX)
                VToM.j = Appo(0)
                VToM.x0 = Appo(1)
                VToM.dx = Appo(2)

                Appo = XtoJ(y, mSpessY(0), M(1), M(0), deltaY)
                VToM.i = Appo(0)
                VToM.y0 = Appo(1)
                VToM.dy = Appo(2)
            Case mSpessY(1) To mSpessY1(1)   '--centrali per iride (gli estremi fanno parte dei paretali
                VToM.nLargh = N(4) + N(5)
                VToM.b0 = N(1) * M(0) + (N(0) + N(1) + N(2)) * M(1)
                ' b1 also skips the M(1) full middle rows and the first N(3) nodes of the last
                ' middle row, where this strip's nodes start.
                VToM.b1 = (N(1) + 1) * M(0) + (N(0) + N(1) + N(2) + 1) * M(1) + N(3)
                Appo = XtoJ(x, mSpessX(3), N(4), N(3), deltaX)
                VToM.j = Appo(0)
                VToM.x0 = Appo(1)
                VToM.dx = Appo(2)
                Appo = XtoJ(y, mSpessY(1), 1, M(0) + M(1), deltaY)
                VToM.i = Appo(0)
                VToM.y0 = Appo(1)
                VToM.dy = Appo(2)
            Case Else   '--inferiori
                VToM.nLargh = N(4)
                VToM.b0 = N(1) * M(0) + (N(0) + N(1) + N(2)) * M(1) + N(4)
                ' b1 equals the first bottom-band node index, kmin2 in IndToCoord.
                VToM.b1 = (N(1) + 1) * M(0) + (N(0) + N(1) + N(2) + 1) * (M(1) + 1)
                Appo = XtoJ(x, mSpessX(3), N(4), N(3), deltaX)
                VToM.j = Appo(0)
                VToM.x0 = Appo(1)
                VToM.dx = Appo(2)
                Appo = XtoJ(y, mSpessY1(1), M(2) - 1, M(0) + M(1) + 1, deltaY)
                VToM.i = Appo(0)
                VToM.y0 = Appo(1)
                VToM.dy = Appo(2)
        End Select

        ScriviVett(VToM, bTipo)
        Return VToM
    End Function

    ''' <summary>
    ''' ReDim gives each array one slot beyond its count. lambda and mu1 get one entry per element
    ''' and mNmat is the node count, matching IndToCoord's bands. Example with N(0..2)=2,3,2,
    ''' N(4)=3, M=2,1,2: elements 6+7+6=19 and nodes 8+16+8=32.
    ''' </summary>
    Public Overrides Sub Ridim()
        ReDim deltaX(N(0) + N(1) + N(2))
        ReDim deltaY(M(0) + M(1) + M(2))
        Dim j As Integer = M(0) * N(1)
        j = j + M(1) * (N(0) + N(1) + N(2))
        j = j + M(2) * N(4)
        ReDim lambda(j)
        ReDim mu1(j)
        mNmat = M(0) * (N(1) + 1)
        mNmat += (M(1) + 1) * (N(0) + N(1) + N(2) + 1)
        mNmat += M(2) * (N(4) + 1)
    End Sub

    ''' <summary>
    ''' btipo 1 gives hP to both sides. Otherwise each side takes he when its Bint entry is 0 and
    ''' hiV for any other value. CalcPsi, ScriviMat and ScriviTn read the hv values set here.
    ''' </summary>
    Protected Overrides Sub ScriviHsup(ByVal Bint() As Integer, ByVal val() As Double, btipo As Byte)

        '-----elementi sottili continua---se fosse l'ultimo della galleria e non ci fossero gli elem. sottili si devono eliminare h esterni
        If btipo = 1 Then
            hv(0) = hP
            hv(1) = hP
        Else
            'parte superiore (prima era solo sotto)
            If Bint(0) = 0 Then
                hv(0) = he
            Else
                hv(0) = hiV
            End If

            'parte inferiore (prima era solo sopra)
            If Bint(1) = 0 Then
                hv(1) = he
            Else
                hv(1) = hiV
            End If
        End If
    End Sub

    ''' <summary>
    ''' Assembles the matrix band by band through the ScriviMat helpers. The top-band variant is
    ''' picked from M(0), N(0) and N(2), and the bottom-band variant from M(2), N(3) and N(5). hv(1)
    ''' goes in the slots of top-side surfaces, hv(0) in those of bottom-side ones, and 0 elsewhere.
    ''' </summary>
    Protected Overrides Sub ScriviMat(bTipo As Byte)
        '--salva la matrice, gli elementi spess. vengono calcolati solo nel parallelepipedo, NON dovrebbe orientare verso l'iride controllare
        Dim start1 As Integer, start2 As Integer
        ' With no top band, the middle band's first row is the top-side surface across the full
        ' width.
        If M(0) = 0 Then
            ScriviMatSotto(N(0) + N(1) + N(2), 0, 0, 0, 0, hv(1), 0, 0, bTipo)
        Else
            If N(0) = 0 Then
                ScriviMatSotto(N(1), 0, 0, 0, 0, hv(1), 0, hv(1), bTipo)
                ScriviMatInt(1, M(0) - 1, N(1), N(1), N(1), 0, 0, 0, 0, 0, hv(1), bTipo)

                ' start1 counts the elements and start2 the nodes already passed, N(1) and N(1)+1
                ' per top-band row. Example with N(1)=3, M(0)=2: start1=3, start2=4.
                start1 = (M(0) - 1) * N(1)
                start2 = (M(0) - 1) * (N(1) + 1)
                ScriviMatIntSotto(N(1), N(2), 0, M(0) - 1, start2, start1, hv(1), 0, hv(1), 0, bTipo)
                start1 = start1 + N(1)
                start2 = start2 + N(1) + 1

            Else
                If N(2) = 0 Then
                    ScriviMatSotto(N(1), N(0), 0, 0, 0, hv(1), hv(1), 0, bTipo)
                    ScriviMatInt(1, M(0) - 2, N(1), N(1), N(1), N(0), 0, 0, 0, hv(1), 0, bTipo)

                    If M(0) > 1 Then
                        ScriviMatInt(M(0) - 1, M(0) - 1, N(1), N(1), N(0) + N(1), N(0), 0, 0, 0, hv(1), 0, bTipo)
                    End If

                    ' Example with N(1)=3, M(0)=2, N(0)=2: start1=1, start2=2.
                    start1 = N(1) * (M(0) - 1) - N(0)
                    start2 = (N(1) + 1) * (M(0) - 1) - N(0)
                    ScriviMatSottoInt(N(0), N(1), 0, M(0) - 1, start2, start1, hv(1), 0, hv(1), 0, bTipo)
                Else
                    ScriviMatSotto(N(1), N(0), 0, 0, 0, hv(1), hv(1), hv(1), bTipo)
                    ScriviMatInt(1, M(0) - 2, N(1), N(1), N(1), N(0), 0, 0, 0, hv(1), hv(1), bTipo)

                    ScriviMatInt(M(0) - 1, M(0) - 1, N(1), N(1), N(0) + N(1), N(0), 0, 0, 0, hv(1), hv(1), bTipo)

                    start1 = N(1) * (M(0) - 1) - N(0)
                    start2 = (N(1) + 1) * (M(0) - 1) - N(0)
                    ScriviMatSottoIntSotto(N(0), N(1), N(2), 0, M(0) - 1, start2, start1, hv(1), 0, hv(1), hv(1), hv(1), 0, bTipo)
                End If
            End If
        End If

        ' Offsets are rebuilt here for the middle band from all top-band elements and nodes; sEle
        ' counts the element rows already written.
        start1 = N(1) * M(0)  'fatto
        start2 = (N(1) + 1) * M(0)
        Dim sEle As Integer = M(0)
        ' Interior middle-band rows 1 to M(1)−1, with no surface terms.
        ScriviMatInt(1, M(1) - 1, N(0) + N(1) + N(2), N(0) + N(1) + N(2), N(0) + N(1) + N(2), 0, sEle, start2, start1, 0, 0, bTipo)

        ' Without a bottom band, the last middle-band element row carries hv(0) as the bottom-side
        ' surface.
        If M(2) = 0 Then
            ScriviMatSopra(M(1), N(3) + N(4) + N(5), 0, sEle, start2, start1, hv(0), 0, 0, bTipo)
        Else
            ' Advance past the M(1)−1 interior middle rows; start2 also skips the first N(3) nodes
            ' of the last middle row.
            start1 = start1 + (N(0) + N(1) + N(2)) * (M(1) - 1)  'fatto
            start2 = start2 + (N(0) + N(1) + N(2) + 1) * (M(1) - 1) + N(3)
            sEle = sEle + M(1) - 1

            If N(3) = 0 Then
                ScriviMatIntSopra(N(4), N(5), 0, sEle, start2, start1, hv(0), 0, hv(0), 0, bTipo)
                start2 = start2 + N(0) + N(1) + N(2) + 1 + N(5)   'fatto
                start1 = start1 + N(0) + N(1) + N(2)              'fatto
                sEle = sEle + 1

                If M(2) > 1 Then
                    ScriviMatInt(1, 1, N(4), N(4) + N(5), N(4), 0, sEle, start2, start1, 0, hv(0), bTipo)
                End If
                ScriviMatInt(2, M(2) - 1, N(4), N(4), N(4), 0, sEle, start2, start1, 0, hv(0), bTipo)
                ScriviMatSopra(M(2), N(4), 0, sEle, start2, start1, hv(0), 0, hv(0), bTipo)

            ElseIf N(5) = 0 Then
                ScriviMatSopraInt(N(3), N(4), 0, sEle, start2, start1, hv(0), 0, hv(0), 0, bTipo)
                start2 = start2 + N(3) + N(4) + 1   'fatto (se ultimo elemento mancano N(5)
                start1 = start1 + N(0) + N(1) + N(2)  'fatto
                sEle = sEle + 1

                ScriviMatInt(1, M(2) - 1, N(4), N(4), N(4), N(3), sEle, start2, start1, hv(0), 0, bTipo)
                ScriviMatSopra(M(2), N(4), N(3), sEle, start2, start1, hv(0), hv(0), 0, bTipo)

            Else
                ScriviMatSopraIntSopra(N(3), N(4), N(5), 0, sEle, start2, start1, hv(0), 0, hv(0), hv(0), hv(0), 0, bTipo)
                start2 = start2 + N(0) + N(1) + N(2) + N(5) + 1
                start1 = start1 + N(0) + N(1) + N(2) 'fatto
                sEle = sEle + 1

                ScriviMatInt(1, 1, N(4), N(4) + N(5), N(4), N(3), sEle, start2, start1, hv(0), hv(0), bTipo)
                ScriviMatInt(2, M(2) - 1, N(4), N(4), N(4), N(3), sEle, start2, start1, hv(0), hv(0), bTipo)
                ScriviMatSopra(M(2), N(4), N(3), sEle, start2, start1, hv(0), hv(0), hv(0), bTipo)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Fills tn with surface load terms. Each surface node gets hv·val times half the spacing to
    ''' each neighbour along the surface, and corner nodes mix one x and one y spacing; nodes are
    ''' visited as in CalcTempSup. Example: deltaX(1)=2, deltaX(2)=4, hv(1)=10, val(1)=3 gives the
    ''' second node 10·3·3 = 90.
    ''' </summary>
    Protected Overrides Sub ScriviTn(val() As Double)

        '---NOTA solo le parti in contatto parallelepipedo altezzaW
        Dim i As Integer
        ' ReDim zeroes tn, so nodes off both surfaces keep 0; the array has mNmat+1 slots.
        ReDim tn(mNmat)
        Dim indtn As Integer = 0

        If M(0) = 0 Then
            indtn = 0
            ' With no top band, the whole first middle row is the top-side surface, and its end
            ' nodes get half of their single spacing.
            tn(indtn) = hv(1) * val(1) * deltaX(1) / 2
            For i = 1 To N(0) + N(1) + N(2) - 1
                indtn = indtn + 1
                tn(indtn) = hv(1) * val(1) * (deltaX(i) + deltaX(i + 1)) / 2
            Next
            indtn = indtn + 1
            tn(indtn) = hv(1) * val(1) * deltaX(N(0) + N(1) + N(2)) / 2
        Else
            If N(0) = 0 Then
                indtn = 0
                tn(indtn) = hv(1) * val(1) * deltaX(1) / 2
            Else
                indtn = M(0) * (N(1) + 1)
                tn(indtn) = hv(1) * val(1) * deltaX(1) / 2
                For i = 1 To N(0) - 1
                    indtn = indtn + 1
                    tn(indtn) = hv(1) * val(1) * (deltaX(i) + deltaX(i + 1)) / 2
                Next
                indtn = indtn + 1
                tn(indtn) = hv(1) * val(1) * (deltaX(N(0)) + deltaY(M(0))) / 2
                ' Back to column 0 of the middle row; subtracting N(1)+1 then lands on column N(0)
                ' of the row above, because top rows start there. Example with N(0)=2, N(1)=3,
                ' M(0)=2: 10 → 8 → 4 → 0.
                indtn = indtn - N(0)
                For j = M(0) - 1 To 1 Step -1
                    indtn = indtn - N(1) - 1
                    tn(indtn) = hv(1) * val(1) * (deltaY(j) + deltaY(j + 1)) / 2
                Next
                indtn = indtn - (N(1) + 1)
                ' Top-left corner: half the first wall spacing plus half the first top spacing.
                tn(indtn) = hv(1) * val(1) * (deltaY(1) + deltaX(N(0) + 1)) / 2
            End If
            For i = 1 To N(1) - 1
                indtn = indtn + 1
                tn(indtn) = hv(1) * val(1) * (deltaX(N(0) + i) + deltaX(N(0) + i + 1)) / 2
            Next
            ' Without a right shoulder the right wall gets no load, matching CalcTempSup.
            If N(2) = 0 Then
                indtn = indtn + 1
                tn(indtn) = hv(1) * val(1) * deltaX(N(0) + N(1)) / 2
            Else
                indtn = indtn + 1
                tn(indtn) = hv(1) * val(1) * (deltaX(N(0) + N(1)) + deltaY(1)) / 2
                For j = 1 To M(0) - 1
                    indtn = indtn + N(1) + 1
                    tn(indtn) = hv(1) * val(1) * (deltaY(j) + deltaY(j + 1)) / 2
                Next
                ' Jumps from the right node of the last top row to column N(0)+N(1) of the middle
                ' band's first row.
                indtn = indtn + N(0) + N(1) + 1
                tn(indtn) = hv(1) * val(1) * (deltaY(M(0)) + deltaX(N(0) + N(1) + 1)) / 2
                For i = 1 To N(2) - 1
                    indtn = indtn + 1
                    tn(indtn) = hv(1) * val(1) * (deltaX(N(0) + N(1) + i) + deltaX(N(0) + N(1) + i + 1)) / 2
                Next
                indtn = indtn + 1
                tn(indtn) = hv(1) * val(1) * deltaX(N(0) + N(1) + N(2)) / 2
            End If
        End If

        '---superiore
        If M(2) = 0 Then
            ' Start of the last middle row. Its width is written as N(3)+N(4)+N(5)+1, which
            ' matches the middle band under the width equality the class relies on.
            indtn = M(0) * (N(1) + 1) + M(1) * (N(3) + N(4) + N(5) + 1)
            tn(indtn) = hv(0) * val(0) * deltaX(1) / 2
            For i = 1 To N(3) + N(4) + N(5) - 1
                indtn = indtn + 1
                tn(indtn) = hv(0) * val(0) * (deltaX(i) + deltaX(i + 1)) / 2
            Next
            indtn = indtn + 1
            tn(indtn) = hv(0) * val(0) * deltaX(N(3) + N(4) + N(5)) / 2
        Else
            If N(3) = 0 Then
                ' Without a left shoulder, loading starts at the first node of the last
                ' bottom-band row.
                indtn = M(0) * (N(1) + 1) + (M(1) + 1) * (N(3) + N(4) + N(5) + 1) + (M(2) - 1) * (N(4) + 1)
                tn(indtn) = hv(0) * val(0) * deltaX(1) / 2
            Else
                indtn = M(0) * (N(1) + 1) + M(1) * (N(3) + N(4) + N(5) + 1)
                tn(indtn) = hv(0) * val(0) * deltaX(1) / 2
                For i = 1 To N(3) - 1
                    indtn = indtn + 1
                    tn(indtn) = hv(0) * val(0) * (deltaX(i) + deltaX(i + 1)) / 2
                Next
                indtn = indtn + 1
                tn(indtn) = hv(0) * val(0) * (deltaX(N(3)) + deltaY(M(0) + M(1) + 1)) / 2
                ' Same N(4)+N(5)+1 jump as in CalcTempSup, from the corner to the first
                ' bottom-band row.
                indtn = indtn + N(4) + N(5) + 1
                tn(indtn) = hv(0) * val(0) * (deltaY(M(0) + M(1) + 1) + deltaY(M(0) + M(1) + 2)) / 2
                For j = 2 To M(2) - 1
                    indtn = indtn + N(4) + 1
                    tn(indtn) = hv(0) * val(0) * (deltaY(M(0) + M(1) + j) + deltaY(M(0) + M(1) + j + 1)) / 2
                Next
                indtn = indtn + N(4) + 1
                tn(indtn) = hv(0) * val(0) * (deltaY(M(0) + M(1) + M(2)) + deltaX(N(3) + 1)) / 2
            End If
            For i = 1 To N(4) - 1
                indtn = indtn + 1
                tn(indtn) = hv(0) * val(0) * (deltaX(N(3) + i) + deltaX(N(3) + i + 1)) / 2
            Next
            If N(5) = 0 Then
                indtn = indtn + 1
                tn(indtn) = hv(0) * val(0) * deltaX(N(3) + N(4)) / 2
            Else
                indtn = indtn + 1
                tn(indtn) = hv(0) * val(0) * (deltaX(N(3) + N(4)) + deltaY(M(0) + M(1) + M(2))) / 2
                ' Back up the right wall one bottom row at a time, then N(4)+N(5)+1 to the inner
                ' corner on the last middle row before the N(5) shoulder is loaded.
                For j = M(2) - 1 To 1 Step -1
                    indtn = indtn - N(4) - 1
                    tn(indtn) = hv(0) * val(0) * (deltaY(M(0) + M(1) + j) + deltaY(M(0) + M(1) + j + 1)) / 2
                Next
                indtn = indtn - N(4) - N(5) - 1
                tn(indtn) = hv(0) * val(0) * (deltaY(M(0) + M(1) + 1) + deltaX(N(3) + N(4) + 1)) / 2
                For i = 1 To N(5) - 1
                    indtn = indtn + 1
                    tn(indtn) = hv(0) * val(0) * (deltaX(N(3) + N(4) + i) + deltaX(N(3) + N(4) + i + 1)) / 2
                Next
                indtn = indtn + 1
                tn(indtn) = hv(0) * val(0) * deltaX(N(3) + N(4) + N(5)) / 2
            End If
        End If

    End Sub
End Class
