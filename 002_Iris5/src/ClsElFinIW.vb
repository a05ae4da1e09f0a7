''' <summary>
''' Models a T-shaped grid: a narrow stem of M(0) node rows, each N(1)+1 wide and shifted N(0)
''' columns right, topped by M(1)+1 full-width rows of N(0)+N(1)+N(2)+1 nodes, numbered row by row
''' from the stem's bottom. Ridim sizes the spacing, element and node arrays from those counts.
''' ScriviHsup picks the surface conductances hv and ho for the three exposed boundaries, and
''' ScriviMat and ScriviTn use them to assemble the matrix and the known vector. From the nodal
''' temperatures in temp, CalcTempSup walks the same boundaries and records integrals that CalcPsi
''' turns into fluxes and ClsFlusso objects. VtoEF and IndToCoord map between coordinates and node
''' or element indices.
''' </summary>
Public Class ClsElFinIW
    Inherits ClsElFin2D

    Sub New()
    End Sub

    ''' <summary>
    ''' Walks three boundaries. Boundary 1 runs along the left flange's underside inward, then down
    ''' the stem's left wall. Boundary 2 runs up the stem's right wall, then out along the right
    ''' flange's underside. Boundary 0 runs along the top row from left to right. Each point's
    ''' temperature and running distance go to mTempSup and mXsup. Trapezoid sums go to sSol/lSol
    ''' for horizontal runs and to sPar/lPar for walls and the top stretch over the stem. The sums
    ''' use +=, so the arrays must arrive zeroed.
    ''' </summary>
    Protected Overrides Sub CalcTempSup(cliBint() As Integer, ByRef lPar() As Double, ByRef sPar() As Double,
                                            ByRef lSol() As Double, ByRef sSol() As Double)
        ' The second index must hold the longest walk: N(0)+M(0) steps on boundary 1, M(0)+N(2) on
        ' boundary 2, N(0)+N(1)+N(2) on boundary 0.
        Dim n_max_temp As Integer
        n_max_temp = N(0) + M(0)
        If n_max_temp < M(0) + N(2) Then
            n_max_temp = M(0) + N(2)
        End If
        If n_max_temp < N(0) + N(1) + N(2) Then
            n_max_temp = N(0) + N(1) + N(2)
        End If

        ReDim mTempSup(3, n_max_temp) : ReDim mXsup(3, n_max_temp)

        Dim i, l As Integer

        i = 0
        ' Node M(0)*(N(1)+1) is column 0 of row M(0), the first full-width row.
        l = M(0) * (N(1) + 1)
        mTempSup(1, i) = temp(l)
        mXsup(1, i) = 0.0
        ' The minimum starts at 100.0, so only boundary temperatures below it are recorded; if
        ' none qualifies, mIndTempSupMin stays 0. It is tracked only on boundaries whose cliBint
        ' code is 2 or 12, and carries across all three walks.
        mTempSupIntMin = 100.0 : mIndTempSupMin = 0
        For j As Integer = 1 To N(0)
            l = l + 1
            mTempSup(1, j) = temp(l)
            mXsup(1, j) = mXsup(1, j - 1) + deltaX(j)

            If (cliBint(1) = 2 Or cliBint(1) = 12) AndAlso
           mTempSupIntMin > mTempSup(1, j) Then
                mTempSupIntMin = mTempSup(1, j)
                mIndTempSupMin = l
            End If
            ' Trapezoid rule: neighbouring temperatures 10 and 14 over a step of 0.5 add 6 to
            ' sSol(1) and 0.5 to lSol(1).
            sSol(1) += 0.5 * (mTempSup(1, j - 1) + mTempSup(1, j)) * deltaX(j)
            lSol(1) += deltaX(j)
        Next
        i = N(0)
        For j As Integer = 1 To M(0)
            ' Leaving row M(0) at column N(0) means stepping back over that row's N(0)+N(1)+1
            ' nodes to reach the stem's left node in row M(0)-1; lower stem rows are N(1)+1 nodes
            ' apart.
            If j = 1 Then
                l = l - (N(0) + N(1) + 1)
            Else
                l = l - (N(1) + 1)
            End If
            mTempSup(1, i + j) = temp(l)
            ' deltaY is read from the top of the stem downward, matching the descending walk.
            mXsup(1, i + j) = mXsup(1, i + j - 1) + deltaY(M(0) - j + 1)

            If (cliBint(1) = 2 Or cliBint(1) = 12) AndAlso
           mTempSupIntMin > mTempSup(1, i + j) Then
                mTempSupIntMin = mTempSup(1, i + j)
                mIndTempSupMin = l
            End If
            sPar(1) += 0.5 * (mTempSup(1, i + j - 1) + mTempSup(1, i + j)) * deltaY(M(0) - j + 1)
            lPar(1) += deltaY(M(0) - j + 1)
        Next
        ' Boundary 2 starts at node N(1), the right end of stem row 0, and its starting point is
        ' also checked for the minimum.
        i = 0
        l = N(1)
        mTempSup(2, i) = temp(l)
        mXsup(2, i) = 0.0
        If (cliBint(2) = 2 Or cliBint(2) = 12) AndAlso
           mTempSupIntMin > mTempSup(2, i) Then
            mTempSupIntMin = mTempSup(2, i)
            mIndTempSupMin = l
        End If
        For j As Integer = 1 To M(0)
            ' The last step up crosses from stem row M(0)-1 into row M(0); adding N(0)+N(1)+1
            ' lands on column N(0)+N(1), the stem's right corner in the full-width row.
            If j = M(0) Then
                l = l + N(0) + N(1) + 1
            Else
                l = l + N(1) + 1
            End If
            mTempSup(2, i + j) = temp(l)
            mXsup(2, i + j) = mXsup(2, i + j - 1) + deltaY(j)

            If (cliBint(2) = 2 Or cliBint(2) = 12) AndAlso
           mTempSupIntMin > mTempSup(2, i + j) Then
                mTempSupIntMin = mTempSup(2, i + j)
                mIndTempSupMin = l
            End If
            sPar(2) += 0.5 * (mTempSup(2, i + j - 1) + mTempSup(2, i + j)) * deltaY(j)
            lPar(2) += deltaY(j)
        Next
        i += M(0)
        ' Continues right along row M(0) over the right flange, whose widths start at
        ' deltaX(N(0)+N(1)+1).
        For j As Integer = 1 To N(2)
            l = l + 1
            mTempSup(2, i + j) = temp(l)
            mXsup(2, i + j) = mXsup(2, i + j - 1) + deltaX(N(0) + N(1) + j)

            If (cliBint(2) = 2 Or cliBint(2) = 12) AndAlso
           mTempSupIntMin > mTempSup(2, i + j) Then
                mTempSupIntMin = mTempSup(2, i + j)
                mIndTempSupMin = l
            End If
            sSol(2) += 0.5 * (mTempSup(2, i + j - 1) + mTempSup(2, i + j)) * deltaX(N(0) + N(1) + j)
            lSol(2) += deltaX(N(0) + N(1) + j)
        Next

        i = 0
        ' First node of the top row: all stem nodes plus M(1) full-width rows.
        l = M(0) * (N(1) + 1) + M(1) * (N(0) + N(1) + N(2) + 1)
        mTempSup(0, i) = temp(l)
        mXsup(0, i) = 0.0
        For j As Integer = 1 To N(0)
            l = l + 1
            mTempSup(0, j) = temp(l)
            mXsup(0, j) = mXsup(0, j - 1) + deltaX(j)

            If (cliBint(0) = 2 Or cliBint(0) = 12) AndAlso
           mTempSupIntMin > mTempSup(0, i + j) Then
                mTempSupIntMin = mTempSup(0, i + j)
                mIndTempSupMin = l
            End If
            sSol(0) += 0.5 * (mTempSup(0, j - 1) + mTempSup(0, j)) * deltaX(j)
            lSol(0) += deltaX(j)
        Next
        i += N(0)
        ' The stretch over the stem's N(1) columns goes to sPar(0)/lPar(0), while the flanks go to
        ' sSol(0) and sSol(3).
        For j As Integer = 1 To N(1)
            l = l + 1
            mTempSup(0, i + j) = temp(l)
            mXsup(0, i + j) = mXsup(0, i + j - 1) + deltaX(N(0) + j)

            If (cliBint(0) = 2 Or cliBint(0) = 12) AndAlso
           mTempSupIntMin > mTempSup(0, i + j) Then
                mTempSupIntMin = mTempSup(0, i + j)
                mIndTempSupMin = l
            End If
            sPar(0) += 0.5 * (mTempSup(0, i + j - 1) + mTempSup(0, i + j)) * deltaX(N(0) + j)
            lPar(0) += deltaX(N(0) + j)
        Next
        i += N(1)
        For j As Integer = 1 To N(2)
            l = l + 1
            mTempSup(0, i + j) = temp(l)
            mXsup(0, i + j) = mXsup(0, i + j - 1) + deltaX(N(0) + N(1) + j)

            If (cliBint(0) = 2 Or cliBint(0) = 12) AndAlso
           mTempSupIntMin > mTempSup(0, i + j) Then
                mTempSupIntMin = mTempSup(0, i + j)
                mIndTempSupMin = l
            End If
            sSol(3) += 0.5 * (mTempSup(0, i + j - 1) + mTempSup(0, i + j)) * deltaX(N(0) + N(1) + j)
            lSol(3) += deltaX(N(0) + N(1) + j)
        Next
    End Sub


    ''' <summary>
    ''' Each flux is h times the integral of ambient minus surface temperature, computed as
    ''' cliTemp*length minus the trapezoid sum from CalcTempSup. Which boundaries carry a cliBint
    ''' code of 2 or 12 selects one of six branches. Each branch fixes the span Ubound-lbound and
    ''' builds FlInt1, FlInt2, FlEst1 and FlEst2 from grouped fluxes and lengths. If none or all
    ''' three codes qualify, no branch runs and those fields keep their earlier values.
    ''' </summary>
    Protected Overrides Sub CalcPsi(cliTemp() As Double, cliBint() As Integer,
                                    Upar As Double, Usol As Double, Upar2 As Double, Usol2 As Double,
                                        lPar() As Double, sPar() As Double, lSol() As Double, sSol() As Double)
        Dim Abound, Hbound As Double
        ' Abound is the stem's width and Hbound the full-width band's height; some branches add
        ' them to a wall or flange length.
        For k As Integer = 1 To N(1)
            Abound += deltaX(N(0) + k)
        Next
        For k As Integer = 1 To M(1)
            Hbound += deltaY(M(0) + k)
        Next

        Dim FluPar(2) As Double
        Dim FluSol(3) As Double

        ' Example: ambient 20, length 2, temperature integral 30 and hv(1)=5 give FluPar(1) =
        ' (40-30)*5 = 50.
        FluPar(1) = (cliTemp(1) * lPar(1) - sPar(1)) * hv(1)
        FluPar(2) = (cliTemp(2) * lPar(2) - sPar(2)) * hv(2)
        FluSol(1) = (cliTemp(1) * lSol(1) - sSol(1)) * ho(1)
        FluSol(2) = (cliTemp(2) * lSol(2) - sSol(2)) * ho(2)

        ' Boundary 0 uses ho for all three of its segments, including the one over the stem.
        FluPar(0) = (cliTemp(0) * lPar(0) - sPar(0)) * ho(0)
        FluSol(0) = (cliTemp(0) * lSol(0) - sSol(0)) * ho(0)
        FluSol(3) = (cliTemp(0) * lSol(3) - sSol(3)) * ho(0)


        Dim lbound, Ubound As Double
        Dim psiHor, psiVer As Double
        psiHor = 1.0 : psiVer = 1.0

        ' Only boundary 2 qualifies. With cliTemp = 0, 5, 20 for boundaries 0, 1, 2, this gives
        ' lbound 0, Ubound 20, psiVer = 20/20 = 1 and psiHor = 15/20 = 0.75.
        If Not (cliBint(0) = 2) And Not (cliBint(0) = 12) And
            Not (cliBint(1) = 2) And Not (cliBint(1) = 12) And
                (cliBint(2) = 2 Or cliBint(2) = 12) Then

            lbound = System.Math.Min(cliTemp(0), cliTemp(1))
            Ubound = cliTemp(2)
            psiVer = (cliTemp(2) - cliTemp(0)) / (cliTemp(2) - lbound)
            psiHor = (cliTemp(2) - cliTemp(1)) / (cliTemp(2) - lbound)

            FlInt1 = New ClsFlusso(Ubound - lbound, FluPar(2), lPar(2), Upar, psiHor, 0.0, 0.0)
            FlInt2 = New ClsFlusso(Ubound - lbound, FluSol(2), lSol(2), Usol, psiVer, 0.0, 0.0)
            FlEst1 = New ClsFlusso(Ubound - lbound, -FluPar(1) - FluSol(1) - FluSol(0),
                               lPar(2) + Hbound, Upar, psiHor, 0.0, 0.0)
            FlEst2 = New ClsFlusso(Ubound - lbound, -FluPar(0) - FluSol(3),
                               lSol(2) + Abound, Usol, psiVer, 0.0, 0.0)
        End If

        ' Only boundary 1 qualifies, so cliTemp(1) is the upper bound; the internal objects take
        ' boundary 1's wall and flange fluxes and the external ones collect the rest.
        If Not (cliBint(0) = 2) And Not (cliBint(0) = 12) And
            (cliBint(1) = 2 Or cliBint(1) = 12) And
                Not (cliBint(2) = 2) And Not (cliBint(2) = 12) Then

            lbound = System.Math.Min(cliTemp(0), cliTemp(2))
            Ubound = cliTemp(1)
            psiVer = (cliTemp(1) - cliTemp(0)) / (cliTemp(1) - lbound)
            psiHor = (cliTemp(1) - cliTemp(2)) / (cliTemp(1) - lbound)

            FlInt2 = New ClsFlusso(Ubound - lbound, FluPar(1), lPar(1), Upar, psiHor, 0.0, 0.0)
            FlInt1 = New ClsFlusso(Ubound - lbound, FluSol(1), lSol(1), Usol2, psiVer, 0.0, 0.0)
            FlEst2 = New ClsFlusso(Ubound - lbound, -FluPar(2) - FluSol(2) - FluSol(3),
                               lPar(1) + Hbound, Upar, psiHor, 0.0, 0.0)
            FlEst1 = New ClsFlusso(Ubound - lbound, -FluSol(0) - FluPar(0),
                               lSol(1) + Abound, Usol2, psiVer, 0.0, 0.0)
        End If

        ' Boundaries 1 and 2 qualify. The internal objects combine each side's wall and flange
        ' fluxes, and the top flux FluPar(0) and length lPar(0) are split half to each external
        ' object; psiHor and psiVer stay 1.0.
        If Not (cliBint(0) = 2) And Not (cliBint(0) = 12) And
            (cliBint(1) = 2 Or cliBint(1) = 12) And
                (cliBint(2) = 2 Or cliBint(2) = 12) Then

            lbound = cliTemp(0)
            Ubound = System.Math.Max(cliTemp(2), cliTemp(1))
            FlInt1 = New ClsFlusso(Ubound - lbound, FluPar(1) + FluSol(1), lSol(1), Usol2, psiHor, 0.0, 0.0)
            FlInt2 = New ClsFlusso(Ubound - lbound, FluPar(2) + FluSol(2), lSol(2), Usol, psiVer, 0.0, 0.0)
            FlEst1 = New ClsFlusso(Ubound - lbound, -0.5 * FluPar(0) - FluSol(0),
                               lSol(0) + 0.5 * lPar(0), Usol2, psiHor, 0.0, 0.0)
            FlEst2 = New ClsFlusso(Ubound - lbound, -0.5 * FluPar(0) - FluSol(3),
                               lSol(3) + 0.5 * lPar(0), Usol, psiVer, 0.0, 0.0)

        End If

        ' Only boundary 0 qualifies; half of the top flux over the stem joins each flank on the
        ' internal side.
        If (cliBint(0) = 2 Or cliBint(0) = 12) And
            Not (cliBint(1) = 2) And Not (cliBint(1) = 12) And
                Not (cliBint(2) = 2) And Not (cliBint(2) = 12) Then

            lbound = System.Math.Min(cliTemp(1), cliTemp(2))
            Ubound = cliTemp(0)
            psiHor = (cliTemp(0) - cliTemp(1)) / (cliTemp(0) - lbound)
            psiVer = (cliTemp(0) - cliTemp(2)) / (cliTemp(0) - lbound)

            FlInt1 = New ClsFlusso(Ubound - lbound, 0.5 * FluPar(0) + FluSol(0),
                               lSol(0) + 0.5 * lPar(0), Usol2, psiHor, 0.0, 0.0)
            FlInt2 = New ClsFlusso(Ubound - lbound, 0.5 * FluPar(0) + FluSol(3),
                               lSol(3) + 0.5 * lPar(0), Usol, psiVer, 0.0, 0.0)
            FlEst1 = New ClsFlusso(Ubound - lbound, -FluPar(1) - FluSol(1), lSol(1), Usol2, psiHor, 0.0, 0.0)
            FlEst2 = New ClsFlusso(Ubound - lbound, -FluPar(2) - FluSol(2), lSol(2), Usol, psiVer, 0.0, 0.0)
        End If

        ' Boundaries 0 and 2 qualify. Ubound is the mean of their ambient temperatures, so 20 and
        ' 10 give 15, and both psi values stay 1.0.
        If (cliBint(0) = 2 Or cliBint(0) = 12) And
            Not (cliBint(1) = 2) And Not (cliBint(1) = 12) And
                (cliBint(2) = 2 Or cliBint(2) = 12) Then

            Ubound = (cliTemp(0) + cliTemp(2)) / 2
            lbound = cliTemp(1)

            FlInt2 = New ClsFlusso(Ubound - lbound, FluPar(2) + FluSol(2) + FluSol(3),
                                   lPar(2) + Hbound, Upar, psiHor, 0.0, 0.0)
            FlInt1 = New ClsFlusso(Ubound - lbound, FluSol(0) + FluPar(0),
                                   lSol(0) + Abound, Usol2, psiVer, 0.0, 0.0)
            FlEst2 = New ClsFlusso(Ubound - lbound, -FluPar(1), lPar(1), Upar, psiHor, 0.0, 0.0)
            FlEst1 = New ClsFlusso(Ubound - lbound, -FluSol(1), lSol(1), Usol2, psiVer, 0.0, 0.0)

        End If

        ' Boundaries 0 and 1 qualify, mirroring the previous branch with the sides exchanged.
        If (cliBint(0) = 2 Or cliBint(0) = 12) And
            (cliBint(1) = 2 Or cliBint(1) = 12) And
                Not (cliBint(2) = 2) And Not (cliBint(2) = 12) Then

            Ubound = (cliTemp(0) + cliTemp(1)) / 2
            lbound = cliTemp(2)
            FlInt1 = New ClsFlusso(Ubound - lbound, FluPar(1) + FluSol(1) + FluSol(0),
                                   lPar(1) + Hbound, Upar, psiHor, 0.0, 0.0)
            FlInt2 = New ClsFlusso(Ubound - lbound, FluPar(0) + FluSol(3),
                                   lSol(3) + Abound, Usol, psiVer, 0.0, 0.0)
            FlEst1 = New ClsFlusso(Ubound - lbound, -FluPar(2), lPar(2), Upar, psiHor, 0.0, 0.0)
            FlEst2 = New ClsFlusso(Ubound - lbound, -FluSol(2), lSol(2), Usol, psiVer, 0.0, 0.0)

        End If

        ' mBtr takes psiVer when it is below 1, otherwise psiHor; the example above gives 0.75.
        mBtr = 1.0
        If psiVer < 1.0 Then
            mBtr = psiVer
        Else
            mBtr = psiHor
        End If
    End Sub


    Protected Overrides Sub CalcSpess()
        ReDim mSpessX(2), mSpessY(1), mSpessY1(1)
        CalcSpess(0, 0, 2, 0)
        CalcSpess(1, 0, 1, 0)
        ' mSpessY1(0) lies one stem row below mSpessY(0), the height at which VtoEF starts the
        ' full-width band.
        mSpessY1(0) = mSpessY(0) - deltaY(M(0))
    End Sub

    ''' <summary>
    ''' Picks one of three bands by y and converts x and y through XtoJ into an element column and
    ''' row, with origin and size, then hands the result to ScriviVett. nLargh is the row width in
    ''' elements. b0 and b1 count the stem elements and nodes below the chosen row, matching the
    ''' layout Ridim sizes.
    ''' </summary>
    Public Overrides Function VtoEF(x As Double, y As Double, bTipo As Byte) As StrVettToMat
        Dim sVet As New StrVettToMat
        Dim vRead(2) As Double
        ReDim sVet.te(2, 2)

        ' Select Case takes the first matching range, so a y equal to mSpessY1(0) goes to the
        ' lower stem band and one equal to mSpessY(0) goes to the last stem row.
        Select Case y
            Case 0.0 To mSpessY1(0)
                sVet.nLargh = N(1)
                vRead = XtoJ(x, mSpessX(0), N(1), N(0), deltaX)
                sVet.j = vRead(0) : sVet.x0 = vRead(1) : sVet.dx = vRead(2)

                vRead = XtoJ(y, 0.0, M(0) - 1, 0, deltaY)
                sVet.i = vRead(0) : sVet.y0 = vRead(1) : sVet.dy = vRead(2)
            Case mSpessY1(0) To mSpessY(0)
                sVet.nLargh = N(0) + N(1)
                sVet.b0 = N(1) * (M(0) - 1)
                sVet.b1 = (N(1) + 1) * (M(0) - 1)

                vRead = XtoJ(x, mSpessX(0), N(1), N(0), deltaX)
                sVet.j = vRead(0) : sVet.x0 = vRead(1) : sVet.dx = vRead(2)

                vRead = XtoJ(y, mSpessY1(0), M(0), M(0) - 1, deltaY)
                sVet.i = vRead(0) : sVet.y0 = vRead(1) : sVet.dy = vRead(2)
            Case Else
                sVet.nLargh = N(0) + N(1) + N(2)
                sVet.b0 = N(1) * M(0)
                sVet.b1 = (N(1) + 1) * M(0)

                vRead = XtoJ(x, 0.0, N(0) + N(1) + N(2), 0, deltaX)
                sVet.j = vRead(0) : sVet.x0 = vRead(1) : sVet.dx = vRead(2)

                vRead = XtoJ(y, mSpessY(0), M(1), M(0), deltaY)
                sVet.i = vRead(0) : sVet.y0 = vRead(1) : sVet.dy = vRead(2)
        End Select

        ScriviVett(sVet, bTipo)
        Return sVet
    End Function
    ''' <summary>
    ''' Finds the node's row i and global column j, then sums deltaX(1..j) and deltaY(1..i). With N
    ''' = 2, 3, 2 and M(0) = 4, nodi1 = 16; index 5 gives i = 1, j = 3, and index 18 gives i = 4, j
    ''' = 2.
    ''' </summary>
    Public Overrides Function IndToCoord(indice As Integer) As Double()
        Dim nodi1 As Integer
        Dim i As Integer
        Dim j As Integer
        Dim Xi As Double
        Dim Yi As Double
        Dim di As Integer

        nodi1 = (N(1) + 1) * M(0)

        Select Case indice
            ' Stem nodes run from 0 to nodi1 - 1; their columns are offset by N(0). Index nodi1
            ' is column 0 of row M(0) and goes to the second branch.
            Case 0 To nodi1 - 1
                di = N(1) + 1
                i = CInt(Fix(indice / di))
                j = (indice - i * di) + N(0)
            Case Else
                di = N(0) + N(1) + N(2) + 1
                i = CInt(Fix((indice - nodi1) / di))
                j = ((indice - nodi1) - i * di)
                i = i + M(0)
        End Select

        Xi = 0.0 : Yi = 0.0
        For k As Integer = 1 To j
            Xi += deltaX(k)
        Next
        For k As Integer = 1 To i
            Yi += deltaY(k)
        Next

        Return {Xi, Yi}

    End Function

    ''' <summary>
    ''' deltaX and deltaY get one slot per gap, read from index 1. With N = 2, 3, 2 and M = 4, 2,
    ''' lambda and mu1 cover 4*3 + 2*7 = 26 elements, and mNmat = 4*4 + 3*8 = 40 nodes.
    ''' </summary>
    Public Overrides Sub Ridim()
        Dim nmat As Integer
        ReDim deltaX(N(0) + N(1) + N(2))
        ReDim deltaY(M(0) + M(1))

        nmat = M(0) * N(1)
        nmat += M(1) * (N(0) + N(1) + N(2))
        ReDim lambda(nmat)
        ReDim mu1(nmat)

        mNmat = M(0) * (N(1) + 1)
        mNmat += (M(1) + 1) * (N(0) + N(1) + N(2) + 1)
    End Sub

    ''' <summary>
    ''' Assegna al vettore he i valori di conduttanza superficiale stabiliti dalla condizione al contorno imposta
    ''' </summary>
    Protected Overrides Sub ScriviHsup(Bint() As Integer, val() As Double, btipo As Byte)
        ' In this mode every boundary gets hP and the codes are ignored.
        If btipo = 1 Then 'calcolo corrente elettrica
            For i As Integer = 0 To 3
                hv(i) = hP
                ho(i) = hP
            Next
            Exit Sub
        End If

        'interfaccia bassa
        If Bint(0) = 0 Or Bint(0) = 10 Then
            ' Codes 0 and 10 take he for both hv and ho.
            hv(0) = he : ho(0) = he
        ElseIf Bint(0) < 10 Then
            ' Other codes below 10 choose hiOa when val(0) is under the mean of val(1) and val(2),
            ' as with 10 against 8 and 16 (mean 12), and hiOb otherwise; codes above 10 take hiV.
            If val(0) < (val(1) + val(2)) / 2 Then
                hv(0) = hiOa : ho(0) = hiOa
            Else
                hv(0) = hiOb : ho(0) = hiOb
            End If
        Else
            hv(0) = hiV : ho(0) = hiV
        End If

        'interfaccia sinistra
        If Bint(1) = 0 Or Bint(1) = 10 Then
            hv(1) = he : ho(1) = he
        Else
            ' On the sides hv is hiV for any code other than 0 and 10. Below 10, ho is hiOa when
            ' val(0) does not exceed that side's value, and hiOb otherwise.
            hv(1) = hiV
            If Bint(1) < 10 Then
                If val(0) <= val(1) Then
                    ho(1) = hiOa
                Else
                    ho(1) = hiOb
                End If
            Else
                ho(1) = hiV
            End If
        End If

        'interfaccia destra
        If Bint(2) = 0 Or Bint(2) = 10 Then
            hv(2) = he : ho(2) = he
        Else
            ' Same rule as the left side, compared against val(2).
            hv(2) = hiV
            If Bint(2) < 10 Then
                If val(0) <= val(2) Then
                    ho(2) = hiOa
                Else
                    ho(2) = hiOb
                End If
            Else
                ho(2) = hiV
            End If
        End If
    End Sub


    Protected Overrides Sub ScriviMat(bTipo As Byte)

        ' Assembles bottom to top: stem row 0, stem rows 1 to M(0)-2, stem row M(0)-1, the
        ' junction row M(0), the inner full-width rows and the top row. The stem walls use hv(1)
        ' and hv(2), the flange undersides ho(1) and ho(2), and the top ho(0).
        ScriviMatSotto(N(1), N(0), 0, 0, 0, 0.0, hv(1), hv(2), bTipo)

        ScriviMatInt(1, M(0) - 2, N(1), N(1), N(1), N(0), 0, 0, 0, hv(1), hv(2), bTipo)

        ScriviMatInt(M(0) - 1, M(0) - 1, N(1), N(1), N(0) + N(1), N(0), 0, 0, 0, hv(1), hv(2), bTipo)

        Dim k As Integer

        k = M(0) * N(1) - (N(0) + N(1))
        ' i works out to (M(0)-1)*(N(1)+1) - N(0), the first node of stem row M(0)-1 moved back
        ' N(0) columns; k = (M(0)-1)*N(1) - N(0) does the same for elements.
        Dim i As Integer = M(0) * (N(1) + 1) - (N(0) + N(1) + 1)

        ScriviMatSottoIntSotto(N(0), N(1), N(2), 0, M(0) - 1, i, k, ho(1), 0.0, hv(1), ho(2), hv(2), 0.0, bTipo)

        ' From here on, i and k are the full stem's node and element counts, where the full-width
        ' band begins.
        k = M(0) * N(1)
        i = M(0) * (N(1) + 1)
        ScriviMatInt(1, M(1) - 1, N(0) + N(1) + N(2), N(0) + N(1) + N(2), N(0) + N(1) + N(2),
                     0, M(0), i, k, 0.0, 0.0, bTipo)

        ScriviMatSopra(M(1), N(0) + N(1) + N(2), 0, M(0), i, k, ho(0), 0.0, 0.0, bTipo)

    End Sub


    ''' <summary>
    ''' Calcola il vettore noto tn
    ''' </summary>
    Protected Overrides Sub ScriviTn(val() As Double)
        ' Each exposed boundary node gets h times ambient temperature times half its neighbouring
        ' segment lengths. ReDim zeroes the vector, so nodes off these boundaries, including the
        ' inner nodes of stem row 0, stay 0.
        ReDim tn(mNmat)
        dim j as Integer
        ' sotto
        j = 0
        ' Left wall from stem row 0 upward: end nodes get half a segment, inner nodes half of each
        ' neighbour.
        tn(j) = hv(1) * val(1) * deltaY(1) / 2
        For i As Integer = 1 To M(0) - 1
            j = j + N(1) + 1
            tn(j) = hv(1) * val(1) * (deltaY(i) + deltaY(i + 1)) / 2
        Next
        ' sinistra
        j = j + N(0) + N(1) + 1
        ' j is now column N(0) of row M(0), the corner where the left wall meets the flange
        ' underside, so it takes both a vertical and a horizontal half segment.
        tn(j) = hv(1) * val(1) * deltaY(M(0)) / 2 + ho(1) * val(1) * deltaX(N(0)) / 2
        ' Walks left along the underside. With N(0) = 2, column 1 gets
        ' ho(1)*val(1)*(deltaX(1)+deltaX(2))/2 and column 0 gets ho(1)*val(1)*deltaX(1)/2.
        For i As Integer = N(0) - 1 To 1 Step -1
            j = j - 1
            tn(j) = ho(1) * val(1) * (deltaX(i) + deltaX(i + 1)) / 2
        Next
        j = j - 1
        tn(j) = ho(1) * val(1) * deltaX(1) / 2

        ' sotto
        j = N(1)
        ' Right wall from node N(1) of stem row 0 upward, with the same half-segment weights.
        tn(j) = hv(2) * val(2) * deltaY(1) / 2
        For i As Integer = 1 To M(0) - 1
            j = j + N(1) + 1
            tn(j) = hv(2) * val(2) * (deltaY(i) + deltaY(i + 1)) / 2
        Next
        ' destra
        j = j + N(0) + N(1) + 1
        ' Column N(0)+N(1) of row M(0) is the right corner; its horizontal half segment uses the
        ' first right-flange width deltaX(N(0)+N(1)+1).
        tn(j) = hv(2) * val(2) * deltaY(M(0)) / 2 + ho(2) * val(2) * deltaX(N(0) + N(1) + 1) / 2
        For i As Integer = 1 To N(2) - 1
            j = j + 1
            tn(j) = ho(2) * val(2) * (deltaX(N(0) + N(1) + i) + deltaX(N(0) + N(1) + i + 1)) / 2
        Next
        j = j + 1
        tn(j) = ho(2) * val(2) * deltaX(N(0) + N(1) + N(2)) / 2
        ' sopra
        j = M(0) * (N(1) + 1) + M(1) * (N(0) + N(1) + N(2) + 1)
        ' The top row spans all N(0)+N(1)+N(2) gaps, weighted with ho(0) and val(0).
        tn(j) = ho(0) * val(0) * deltaX(1) / 2
        For i As Integer = 1 To N(0) + N(1) + N(2) - 1
            j = j + 1
            tn(j) = ho(0) * val(0) * (deltaX(i) + deltaX(i + 1)) / 2
        Next
        j = j + 1
        tn(j) = ho(0) * val(0) * deltaX(N(0) + N(1) + N(2)) / 2

    End Sub
End Class
