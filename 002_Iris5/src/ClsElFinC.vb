#Region "elementi finiti corpo cilindrico"
''' <remarks>Questa classe è specializzata per la Soluzione delle equazioni del calore nei pezzi massicci
''' in coordinate cilindriche a Simmetria Cilindrica
''' </remarks>
Public Class ClsElFinC
    Inherits ClsElFin2D

    ''' <summary>
    ''' Nodes are numbered row by row in three bands of rows. The rows in band 0 each hold N(0)+1
    ''' nodes, the rows in band 1 hold N(0)+N(1)+1 nodes, and the rest hold N(0)+N(1)+N(2)+1 nodes.
    ''' The method finds the column and row of a node, then returns {r, t} as the prefix sums
    ''' deltaX(1..column) and deltaY(1..row).
    ''' </summary>
    Public Overrides Function IndToCoord(ByVal indice As Integer) As Double()
        Dim n1, IndVertR, IndVertT As Integer
        Dim deltaR As Integer
        Dim r, t As Double
        ' n1 counts the nodes in the M(0) rows of band 0, and som2 adds the nodes in the M(1) rows
        ' of band 1.
        n1 = (N(0) + 1) * M(0)
        Dim som2 As Integer = n1 + (N(0) + N(1) + 1) * M(1)
        ' Select Case takes the first matching range, so indice = n1 falls in the first branch. It
        ' gives row M(0), column 0 either way. Example: N(0)=2 and M(0)=3 give deltaR=3 and n1=9;
        ' indice 7 gives row 2, column 1.
        Select Case indice
            Case 0 To n1
                deltaR = N(0) + 1
                IndVertT = indice \ deltaR
                IndVertR = indice - IndVertT * deltaR
            Case n1 To som2
                deltaR = N(0) + N(1) + 1
                IndVertT = (indice - n1) \ deltaR
                IndVertR = indice - n1 - IndVertT * deltaR
                ' The row is local to the band, so the rows of the earlier bands are added back
                ' before deltaY is summed.
                IndVertT += M(0)
            Case Else
                deltaR = N(0) + N(1) + N(2) + 1
                IndVertT = (indice - som2) \ deltaR
                IndVertR = indice - som2 - IndVertT * deltaR
                IndVertT += M(0) + M(1)
        End Select
        r = 0
        For i As Integer = 1 To IndVertR
            r += deltaX(i)
        Next i
        t = 0
        For i As Integer = 1 To IndVertT
            t += deltaY(i)
        Next i
        Return New Double() {r, t}
    End Function

    ''' <summary>
    ''' Walks two boundary paths node by node. Path 1 climbs from the right end of row 0, turning
    ''' right at each widening. Path 0 climbs the left column and then runs along the top row. Each
    ''' node's temperature goes into mTempSup(side, k) and its running path length into mXsup(side,
    ''' k). Vertical segments add trapezoid integrals and lengths to sPar/lPar, horizontal ones to
    ''' sSol/lSol. These are added with += and never reset here.
    ''' </summary>
    Protected Overrides Sub CalcTempSup(ByVal cliBint() As Integer, ByRef lPar() As Double, ByRef sPar() As Double, ByRef lSol() As Double, ByRef sSol() As Double)
        Dim numIntSupx, numIntSupy As Integer
        Dim i As Integer
        ' The second dimension must hold the longer of the two paths. Path 1 has
        ' M(0)+N(1)+M(1)+N(2) segments, and path 0 has all M and N counts.
        numIntSupy = M(0) + N(1) + M(1) + N(2)
        If numIntSupy < M(0) + M(1) + M(2) + N(0) + N(1) + N(2) Then numIntSupy = M(0) + M(1) + M(2) + N(0) + N(1) + N(2)
        ReDim mTempSup(3, numIntSupy), mXsup(3, numIntSupy)
        numIntSupx = 0
        ' Node N(0) is the last node of row 0, the right edge of band 0.
        i = N(0)
        mTempSup(1, 0) = temp(i)
        mXsup(1, 0) = 0
        ' The minimum temperature and its node index are tracked only along a side whose code is
        ' 2.
        If cliBint(1) = 2 Then
            mTempSupIntMin = mTempSup(1, 0) : mIndTempSupMin = i
        End If
        For j As Integer = 1 To M(0)
            ' A stride of N(0)+1 moves up one row of band 0 in the same column. On the last step
            ' it lands in row M(0), the first wider row.
            i += N(0) + 1
            mTempSup(1, j) = temp(i)
            mXsup(1, j) = mXsup(1, j - 1) + deltaY(j)
            If cliBint(1) = 2 AndAlso mTempSupIntMin > mTempSup(1, j) Then mTempSupIntMin = mTempSup(1, j) : mIndTempSupMin = i
            sPar(1) += 0.5 * (mTempSup(1, j - 1) + mTempSup(1, j)) * deltaY(j)
            lPar(1) += deltaY(j)
        Next j
        numIntSupx = M(0)
        ' Runs right along row M(0) over the N(1) extra columns, to column N(0)+N(1).
        For j As Integer = 1 To N(1)
            i += 1
            mTempSup(1, numIntSupx + j) = temp(i)
            mXsup(1, numIntSupx + j) = mXsup(1, numIntSupx + j - 1) + deltaX(N(0) + j)
            If cliBint(1) = 2 AndAlso mTempSupIntMin > mTempSup(1, numIntSupx + j) Then mTempSupIntMin = mTempSup(1, numIntSupx + j) : mIndTempSupMin = i
            sSol(1) += 0.5 * (mTempSup(1, numIntSupx + j - 1) + mTempSup(1, numIntSupx + j)) * deltaX(N(0) + j)
            lSol(1) += deltaX(N(0) + j)
        Next j
        numIntSupx += N(1)
        For j As Integer = 1 To M(1)
            ' Each band 1 row holds N(0)+N(1)+1 nodes. After M(1) steps the walk reaches row
            ' M(0)+M(1), the first row of band 2.
            i += N(0) + N(1) + 1
            mTempSup(1, numIntSupx + j) = temp(i)
            mXsup(1, numIntSupx + j) = mXsup(1, numIntSupx + j - 1) + deltaY(M(0) + j)
            If cliBint(1) = 2 AndAlso mTempSupIntMin > mTempSup(1, numIntSupx + j) Then mTempSupIntMin = mTempSup(1, numIntSupx + j) : mIndTempSupMin = i
            sPar(1) += 0.5 * (mTempSup(1, numIntSupx + j - 1) + mTempSup(1, numIntSupx + j)) * deltaY(M(0) + j)
            lPar(1) += deltaY(M(0) + j)
        Next j
        numIntSupx += M(1)
        ' The last run reaches the final column of row M(0)+M(1), where path 1 ends.
        For j As Integer = 1 To N(2)
            i += 1
            mTempSup(1, numIntSupx + j) = temp(i)
            mXsup(1, numIntSupx + j) = mXsup(1, numIntSupx + j - 1) + deltaX(N(0) + N(1) + j)
            If cliBint(1) = 2 AndAlso mTempSupIntMin > mTempSup(1, numIntSupx + j) Then mTempSupIntMin = mTempSup(1, numIntSupx + j) : mIndTempSupMin = i
            sSol(1) += 0.5 * (mTempSup(1, numIntSupx + j - 1) + mTempSup(1, numIntSupx + j)) * deltaX(N(0) + N(1) + j)
            lSol(1) += deltaX(N(0) + N(1) + j)
        Next j
        numIntSupx = 0
        i = 0
        mTempSup(0, 0) = temp(i)
        mXsup(0, 0) = 0
        ' When side 0 has code 2, the minimum restarts at node 0 and replaces any value found on
        ' path 1.
        If cliBint(0) = 2 Then mTempSupIntMin = mTempSup(0, 0) : mIndTempSupMin = 0
        For j As Integer = 1 To M(0)
            i += N(0) + 1
            mTempSup(0, j) = temp(i)
            mXsup(0, j) = mXsup(0, j - 1) + deltaY(j)
            If cliBint(0) = 2 AndAlso mTempSupIntMin > mTempSup(0, j) Then mTempSupIntMin = mTempSup(0, j) : mIndTempSupMin = i
            sPar(0) += 0.5 * (mTempSup(0, j - 1) + mTempSup(0, j)) * deltaY(j)
            lPar(0) += deltaY(j)
        Next j
        numIntSupx = M(0)
        For j As Integer = 1 To M(1)
            i += N(0) + N(1) + 1
            mTempSup(0, numIntSupx + j) = temp(i)
            mXsup(0, numIntSupx + j) = mXsup(0, numIntSupx + j - 1) + deltaY(M(0) + j)
            If cliBint(0) = 2 AndAlso mTempSupIntMin > mTempSup(0, numIntSupx + j) Then mTempSupIntMin = mTempSup(0, numIntSupx + j) : mIndTempSupMin = i
            sPar(0) += 0.5 * (mTempSup(0, numIntSupx + j - 1) + mTempSup(0, numIntSupx + j)) * deltaY(M(0) + j)
            lPar(0) += deltaY(M(0) + j)
        Next j
        numIntSupx += M(1)
        ' After the M(2) steps in band 2, i is at the first node of the top row, M(0)+M(1)+M(2).
        For j As Integer = 1 To M(2)
            i += N(0) + N(1) + N(2) + 1
            mTempSup(0, numIntSupx + j) = temp(i)
            mXsup(0, numIntSupx + j) = mXsup(0, numIntSupx + j - 1) + deltaY(M(0) + M(1) + j)
            If cliBint(0) = 2 AndAlso mTempSupIntMin > mTempSup(0, numIntSupx + j) Then mTempSupIntMin = mTempSup(0, numIntSupx + j) : mIndTempSupMin = i
            sPar(0) += 0.5 * (mTempSup(0, numIntSupx + j - 1) + mTempSup(0, numIntSupx + j)) * deltaY(M(0) + M(1) + j)
            lPar(0) += deltaY(M(0) + M(1) + j)
        Next j
        numIntSupx += M(2)
        ' Runs along the whole top row, using deltaX from column 1.
        For j As Integer = 1 To N(0) + N(1) + N(2)
            i += 1
            mTempSup(0, numIntSupx + j) = temp(i)
            mXsup(0, numIntSupx + j) = mXsup(0, numIntSupx + j - 1) + deltaX(j)
            If cliBint(0) = 2 AndAlso mTempSupIntMin > mTempSup(0, numIntSupx + j) Then mTempSupIntMin = mTempSup(0, numIntSupx + j) : mIndTempSupMin = i
            sSol(0) += 0.5 * (mTempSup(0, numIntSupx + j - 1) + mTempSup(0, numIntSupx + j)) * deltaX(j)
            lSol(0) += deltaX(j)
        Next j
    End Sub

    Protected Overrides Sub CalcPsi(ByVal cliTemp() As Double, ByVal cliBint() As Integer, ByVal Upar As Double, ByVal Usol As Double, ByVal Upar2 As Double, ByVal Usol2 As Double, ByVal lPar() As Double, ByVal sPar() As Double, ByVal lSol() As Double, ByVal sSol() As Double)
        Dim psi2(1), psi4(1) As Double
        ' sPar is the trapezoid integral of T along the path, so cliTemp*lPar - sPar is the
        ' integral of (cliTemp - T). Multiplying by hv gives the convective term. Example: cliTemp
        ' 300, lPar 0.1, sPar 29, hv 10 give psi 10.
        psi2(0) = (cliTemp(0) * lPar(0) - sPar(0)) * hv(0)
        psi4(0) = (cliTemp(0) * lSol(0) - sSol(0)) * hv(0)
        psi2(1) = (cliTemp(1) * lPar(1) - sPar(1)) * hv(1)
        psi4(1) = (cliTemp(1) * lSol(1) - sSol(1)) * hv(1)
        ' The side whose code is 2 feeds FlInt with its own flows and lengths, and the other side
        ' feeds FlEst with its flows negated; the temperature difference is the first minus the second.
        If cliBint(1) = 2 Then
            FlInt1 = New ClsFlusso(cliTemp(1) - cliTemp(0), psi2(1), lPar(1), Upar, 1, 0, 0)
            FlInt2 = New ClsFlusso(cliTemp(1) - cliTemp(0), psi4(1), lSol(1), Upar2, 1, 0, 0)
            FlEst1 = New ClsFlusso(cliTemp(1) - cliTemp(0), -psi2(0), lPar(0), Upar, 1, 0, 0)
            FlEst2 = New ClsFlusso(cliTemp(1) - cliTemp(0), -psi4(0), lSol(0), Upar2, 1, 0, 0)
        Else
            FlInt1 = New ClsFlusso(cliTemp(0) - cliTemp(1), psi2(0), lPar(0), Upar, 1, 0, 0)
            FlInt2 = New ClsFlusso(cliTemp(0) - cliTemp(1), psi4(0), lSol(0), Upar2, 1, 0, 0)
            FlEst1 = New ClsFlusso(cliTemp(0) - cliTemp(1), -psi2(1), lPar(1), Upar, 1, 0, 0)
            FlEst2 = New ClsFlusso(cliTemp(0) - cliTemp(1), -psi4(1), lSol(1), Upar2, 1, 0, 0)
        End If
    End Sub

    Protected Overrides Sub CalcSpess()
        ' ReDim without Preserve gives three zeroed slots per array before the two overload calls.
        ReDim mSpessX(2) : ReDim mSpessY(2) : ReDim mSpessY1(2)
        Call CalcSpess(0, 0, 2, 0)
        Call CalcSpess(1, 0, 2, 0)
    End Sub

    ''' <summary>converte la coord. x in coord ((B_elem),x0,dx)  
    ''' </summary>
    ''' <param name="bTipo">=0 gli elementi matriciali sono riferiti all'isola liquida ->
    ''' quindi devono essere legati alle celle dell'ambiente con Bint=2
    ''' =1 la matrice è riferita ai nodi sup materiale-> collegati  solo ai nodi Bint=1  
    ''' </param>
    Public Overrides Function VtoEF(ByVal x As Double, ByVal y As Double, ByVal bTipo As Byte) As StrVettToMat
        ' The band is chosen from y. Up to mSpessY(0) it is the material, up to mSpessY(1) the
        ' wall, and otherwise the outer band. On a boundary value, the first matching Case wins.
        Dim VetFin As New StrVettToMat, v(2) As Double
        VetFin.te = New Double(2, 2) {}
        'imposta xo del primo elemento (0,span(i),Dx(i)
        Select Case y
            Case 0 To mSpessY(0)
                'caso MATERIALE
                VetFin.nLargh = N(0)
                v = XtoJ(x, 0, N(0), 0, deltaX)
                VetFin.j = CInt(v(0))
                VetFin.x0 = v(1) : VetFin.dx = v(2)
                v = XtoJ(y, 0, M(0), 0, deltaY)
                VetFin.i = CInt(v(0))
                VetFin.y0 = v(1) : VetFin.dy = v(2)
            Case mSpessY(0) To mSpessY(1)
                'caso PARETE
                VetFin.nLargh = N(0) + N(1)
                ' b0 counts the elements in band 0 and b1 its nodes. Example: N(0)=2 and M(0)=3
                ' give b0=6 and b1=9. The material case leaves both at their initial values.
                VetFin.b0 = N(0) * M(0) : VetFin.b1 = (N(0) + 1) * M(0)
                v = XtoJ(x, 0, N(0) + N(1), 0, deltaX)
                VetFin.j = CInt(v(0))
                VetFin.x0 = v(1) : VetFin.dx = v(2)
                ' For y, XtoJ gets the band's start coordinate, its row count and the number of
                ' rows before it, so the returned row index is global.
                v = XtoJ(y, mSpessY(0), M(1), M(0), deltaY)
                VetFin.i = CInt(v(0))
                VetFin.y0 = v(1) : VetFin.dy = v(2)
            Case Else
                'caso ESTERNO
                VetFin.nLargh = N(0) + N(1) + N(2)
                VetFin.b0 = N(0) * M(0) + (N(0) + N(1)) * M(1)
                VetFin.b1 = (N(0) + 1) * M(0) + (N(0) + N(1) + 1) * M(1)
                v = XtoJ(x, 0, N(0) + N(1) + N(2), 0, deltaX)
                VetFin.j = CInt(v(0))
                VetFin.x0 = v(1) : VetFin.dx = v(2)
                v = XtoJ(y, mSpessY(1), M(2), M(0) + M(1), deltaY)
                VetFin.i = CInt(v(0))
                VetFin.y0 = v(1) : VetFin.dy = v(2)
        End Select
        ' The element data is handed to ScriviVett with the caller's bTipo before the structure is
        ' returned.
        Call ScriviVett(VetFin, bTipo)
        Return VetFin
    End Function

    ''' <summary>Ridimensiona i vettori sulle dimensioni in elementi Finiti dopo aver reimpostato
    ''' la struttura dei nodi
    ''' </summary>
    Public Overrides Sub Ridim()
        Dim i As Integer
        ' The upper bounds equal the total column and row counts, so the 1-based loops elsewhere
        ' fit; index 0 is not read there.
        ReDim deltaX(N(0) + N(1) + N(2)), deltaY(M(0) + M(1) + M(2))
        ' Counts the elements in the three bands. Example: N=(2,1,1) and M=(3,2,2) give 6+6+8 =
        ' 20.
        i = M(0) * N(0)
        i += M(1) * (N(0) + N(1))
        i += M(2) * (N(0) + N(1) + N(2))
        ReDim lambda(i), mu1(i)
        '--calcola la dimensione du tn
        mNmat = M(0) * (N(0) + 1)
        ' Counts the nodes. Band 2 contributes M(2)+1 rows because the top row closes the mesh.
        ' The same example gives 9+8+15 = 32.
        mNmat += M(1) * (N(0) + N(1) + 1)
        mNmat += (M(2) + 1) * (N(0) + N(1) + N(2) + 1)
    End Sub


    Protected Overrides Sub ScriviHsup(ByVal Bint() As Integer, ByVal val() As Double, ByVal btipo As Byte)
        ' With btipo 1, both sides use hP. Otherwise the side whose Bint is 0 gets he and the
        ' other gets hiV.
        If btipo = 1 Then
            hv(0) = hP : hv(1) = hP
        Else
            If Bint(0) = 0 Then
                hv(0) = he : hv(1) = hiV
            Else
                hv(0) = hiV : hv(1) = he
            End If
        End If
    End Sub

    Protected Overrides Sub ScriviMat(ByVal bTipo As Byte)
        Dim sp1, sp2 As Integer
        '--linea M(0) massiccio
        Call ScriviMatSotto(N(0), 0, 0, 0, 0, 0, hv(0), hv(1), bTipo)
        Call ScriviMatInt(1, M(0) - 1, N(0), N(0), N(0), 0, 0, 0, 0, hv(0), hv(1), bTipo)
        '--linea parete
        sp1 = (M(0) - 1) * N(0)
        sp2 = (M(0) - 1) * (N(0) + 1)
        ' With M(1)=0, the wall helpers are skipped, and the band 0 offsets are reused for the
        ' band 0 to band 2 interface.
        If M(1) > 0 Then
            Call ScriviMatIntSotto(N(0), N(1), 0, M(0) - 1, sp2, sp1, hv(1), hv(0), hv(1), hv(1), bTipo)
            sp1 = M(0) * N(0)
            sp2 = M(0) * (N(0) + 1)
            Call ScriviMatInt(1, M(1) - 1, N(0) + N(1), N(0) + N(1), N(0) + N(1), 0, M(0), sp2, sp1, hv(0), hv(1), bTipo)
            sp1 += (M(1) - 1) * (N(0) + N(1))
            sp2 += (M(1) - 1) * (N(0) + N(1) + 1)
        End If
        '--linea 2 parete-esterno
        Call ScriviMatIntSotto(N(0) + N(1), N(2), 0, M(0) + M(1) - 1, sp2, sp1, hv(1), hv(0), hv(1), 0, bTipo)
        ' These offsets skip all of bands 0 and 1 before the rows of band 2 are written.
        sp1 = M(0) * N(0) + M(1) * (N(0) + N(1))
        sp2 = M(0) * (N(0) + 1) + M(1) * (N(0) + N(1) + 1)
        '--linee interna esterna
        Call ScriviMatInt(1, M(2) - 1, N(0) + N(1) + N(2), N(0) + N(1) + N(2), N(0) + N(1) + N(2), 0, M(0) + M(1), sp2, sp1, hv(0), 0, bTipo)
        '--linea superiore isoterma
        Call ScriviMatSopra(M(2), N(0) + N(1) + N(2), 0, M(0) + M(1), sp2, sp1, hv(0), hv(0), 0, bTipo)
    End Sub

    ''' <summary>
    ''' Lumped boundary load: each boundary node gets hv*val times half the total length of its
    ''' adjacent boundary segments. Side 1 follows path 1 of CalcTempSup, and side 0 follows the
    ''' left column and the top row. Example: hv 10, val 300, deltaY(1)=0.02 and deltaY(2)=0.04 give
    ''' 30 at node N(0) and 90 at the next node.
    ''' </summary>
    Protected Overrides Sub ScriviTn(ByVal val() As Double)
        Dim indTn As Integer
        ' ReDim to mNmat gives indices 0..mNmat and clears entries from any earlier call.
        ReDim tn(mNmat)
        '--spessore sinistro (materiale)
        indTn = N(0)
        tn(indTn) = (hv(1) * val(1) * deltaY(1)) / 2
        For i As Integer = 1 To M(0) - 1
            indTn += N(0) + 1
            tn(indTn) = hv(1) * val(1) * (deltaY(i) + deltaY(i + 1)) / 2
        Next
        indTn += N(0) + 1
        ' At the corner, half a vertical segment and half a horizontal segment meet.
        tn(indTn) = hv(1) * val(1) * (deltaY(M(0)) + deltaX(N(0) + 1)) / 2
        '--lato superiore 
        For i As Integer = 1 To N(1) - 1
            indTn += 1
            tn(indTn) = hv(1) * val(1) * (deltaX(N(0) + i) + deltaX(N(0) + i + 1)) / 2
        Next
        ' With N(1)=0, no horizontal run exists, so the last band 0 node already carries the
        ' corner term.
        If N(1) > 0 Then
            indTn += 1
            tn(indTn) = hv(1) * val(1) * (deltaX(N(0) + N(1)) + deltaY(M(0) + 1)) / 2
        End If
        '--linea verticale interna
        For i As Integer = 1 To M(1) - 1
            indTn += N(0) + N(1) + 1
            tn(indTn) = hv(1) * val(1) * (deltaY(M(0) + i) + deltaY(M(0) + i + 1)) / 2
        Next
        If M(1) > 0 Then
            indTn += N(0) + N(1) + 1
            tn(indTn) = hv(1) * val(1) * (deltaY(M(0) + M(1)) + deltaX(N(0) + N(1) + 1)) / 2
        End If
        '--lato inferiore
        For i As Integer = 1 To N(2) - 1
            indTn += 1
            tn(indTn) = hv(1) * val(1) * (deltaX(N(0) + N(1) + i) + deltaX(N(0) + N(1) + i + 1)) / 2
        Next
        'linea verticale esterna 
        indTn += 1
        ' The end node of path 1 has only one adjacent segment, so it gets half of it.
        tn(indTn) = hv(1) * val(1) * deltaX(N(0) + N(1) + N(2)) / 2
        '--spessore destro linea verticale interna (ambiente)
        indTn = 0
        tn(indTn) = hv(0) * val(0) * deltaY(1) / 2
        ' The loop runs to M(0), not M(0)-1, because the left column continues into band 1 and
        ' node M(0) there is interior.
        For i As Integer = 1 To M(0)
            indTn += N(0) + 1
            tn(indTn) = hv(0) * val(0) * (deltaY(i) + deltaY(i + 1)) / 2
        Next i
        For i As Integer = 1 To M(1)
            indTn += N(0) + N(1) + 1
            tn(indTn) = hv(0) * val(0) * (deltaY(M(0) + i) + deltaY(M(0) + i + 1)) / 2
        Next
        For i As Integer = 1 To M(2) - 1
            indTn += N(0) + N(1) + N(2) + 1
            tn(indTn) = hv(0) * val(0) * (deltaY(M(0) + M(1) + i) + deltaY(M(0) + M(1) + i + 1)) / 2
        Next
        indTn += N(0) + N(1) + N(2) + 1
        ' The top-left corner joins the last vertical segment to the first top-row segment.
        tn(indTn) = hv(0) * val(0) * (deltaY(M(0) + M(1) + M(2)) + deltaX(1)) / 2
        For i As Integer = 1 To N(0) + N(1) + N(2) - 1
            indTn += 1
            tn(indTn) = hv(0) * val(0) * (deltaX(i) + deltaX(i + 1)) / 2
        Next
        indTn += 1
        ' The last top-row node borders one segment only.
        tn(indTn) = hv(0) * val(0) * deltaX(N(0) + N(1) + N(2)) / 2
    End Sub

End Class
#End Region
