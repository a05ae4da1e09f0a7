''' <summary>
''' Models a rectangular 2D finite-element grid of (N(0)+1) by (M(0)+1) nodes, numbering the node in
''' column i and row j as j*(N(0)+1)+i, with i along x and j along y. Row 0 is tied to the inner
''' coefficient hiV and row M(0) to the outer coefficient he. The x=0 column is also tied to he, but
''' only when he exceeds hP. ScriviHsup sets the hv and ho coefficients, which ScriviMat and
''' ScriviTn then use to build the matrix and the load vector. CalcTempSup reads the solved temp
''' array and integrates boundary temperatures, and CalcPsi turns those integrals into heat flows.
''' </summary>
Public Class ClsElFinSN
    Inherits ClsElFin2D


    Protected Overrides Sub CalcTempSup(ByVal cliBint() As Integer, ByRef lPar() As Double, ByRef sPar() As Double, ByRef lSol() As Double, ByRef sSol() As Double)

        Dim j As Integer
        Dim Ln() As Double

        ' Calcolo la temperatura superficiale
        ReDim mTempSup(3, N(0))
        ReDim mXsup(3, N(0))
        mTempSup(1, 0) = temp(0)
        mXsup(1, 0) = 0
        mTempSupIntMin = temp(0)
        mIndTempSupMin = 0
        For j = 1 To N(0)
            mTempSup(1, j) = temp(j)
            mXsup(1, j) = mXsup(1, j - 1) + deltaX(j)
            If mTempSupIntMin > mTempSup(1, j) Then
                mTempSupIntMin = mTempSup(1, j)
                mIndTempSupMin = j
            End If
            ' Trapezoid rule: sPar(1) gains the integral of temperature along the bottom row and
            ' lPar(1) gains its length; both are added to, so they hold only these sums if passed
            ' in at zero.
            sPar(1) += 0.5 * (mTempSup(1, j - 1) + mTempSup(1, j)) * deltaX(j)
            lPar(1) += deltaX(j)
        Next

        ' The top row starts at node M(0)*(N(0)+1); for example, N(0)=4 and M(0)=3 give nodes 15
        ' to 19.
        mTempSup(0, 0) = temp(M(0) * (N(0) + 1))
        mXsup(0, 0) = 0
        For j = 1 To N(0)
            mTempSup(0, j) = temp(M(0) * (N(0) + 1) + j)
            mXsup(0, j) = mXsup(0, j - 1) + deltaX(j)
            sPar(0) += 0.5 * (mTempSup(0, j - 1) + mTempSup(0, j)) * deltaX(j)
            lPar(0) += deltaX(j)
        Next
        ReDim Ln(M(0))
        Ln(0) = temp(0)
        For j = 1 To M(0)
            ' Left column at x=0: each node is j*(N(0)+1), and it is integrated over deltaY into
            ' sSol(0) and lSol(0).
            Ln(j) = temp(j * (N(0) + 1))
            sSol(0) += 0.5 * (Ln(j - 1) + Ln(j)) * deltaY(j)
            lSol(0) += deltaY(j)
        Next


    End Sub

    Protected Overrides Sub CalcPsi(ByVal cliTemp() As Double, ByVal cliBint() As Integer, ByVal Upar As Double, ByVal Usol As Double, ByVal Upar2 As Double, ByVal Usol2 As Double, ByVal lPar() As Double, ByVal sPar() As Double, ByVal lSol() As Double, ByVal sSol() As Double)


        Dim mPsi(1) As Double
        Dim g As Double

        ' The inner flow is hiV times the integral of (cliTemp(1) - T) along the bottom row,
        ' written as the inner temperature times the length minus the temperature integral.
        mPsi(1) = (cliTemp(1) * lPar(1) - sPar(1)) * hiV
        ' The left side adds an outer exchange only when he exceeds hP, the same test ScriviHsup
        ' uses for ho(0).
        If he > hP Then
            g = he
        Else
            g = 0
        End If
        mPsi(0) = (sPar(0) - cliTemp(0) * lPar(0)) * he + (sSol(0) - cliTemp(0) * lSol(0)) * g

        ' All four flows get the same inner-minus-outer temperature difference, and only the first
        ' two get a nonzero computed flow.
        FlInt1 = New ClsFlusso(cliTemp(1) - cliTemp(0), mPsi(1), 0, 0, 1, 0, 0)
        FlEst1 = New ClsFlusso(cliTemp(1) - cliTemp(0), mPsi(0), 0, 0, 1, 0, 0)
        FlInt2 = New ClsFlusso(cliTemp(1) - cliTemp(0), 0, 0, 0, 1, 0, 0)
        FlEst2 = New ClsFlusso(cliTemp(1) - cliTemp(0), 0, 0, 0, 1, 0, 0)

    End Sub

    Protected Overrides Sub CalcSpess()
    End Sub


    Public Overrides Function VtoEF(ByVal x As Double, ByVal y As Double, ByVal bTipo As Byte) As StrVettToMat

        Dim svm As New StrVettToMat
        Dim val() As Double
        ReDim val(2)

        ReDim svm.te(2, 2)
        svm.nLargh = N(0)
        ' The three results of XtoJ are stored as the column j, x0 and dx, and the call on y below
        ' fills i, y0 and dy the same way.
        val = XtoJ(x, 0, N(0), 0, deltaX)
        svm.j = val(0)
        svm.x0 = val(1)
        svm.dx = val(2)
        val = XtoJ(y, 0, M(0), 0, deltaY)
        svm.i = val(0)
        svm.y0 = val(1)
        svm.dy = val(2)

        ScriviVett(svm, bTipo)
        VtoEF = svm
    End Function

    Public Overrides Function IndToCoord(ByVal indice As Integer) As Double()

        Dim coord(1) As Double
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        ' Inverse of the node numbering: with N(0)=4, indice 7 gives j=1 and i=2, so
        ' x=deltaX(1)+deltaX(2) and y=deltaY(1).
        j = CInt(Fix(indice / (N(0) + 1)))
        i = indice - j * (N(0) + 1)
        coord(0) = 0
        For k = 1 To i
            coord(0) += deltaX(k)
        Next
        coord(1) = 0
        For k = 1 To j
            coord(1) += deltaY(k)
        Next
        Return coord

    End Function

    Public Overrides Sub Ridim()

        ReDim deltaX(N(0))
        ReDim deltaY(M(0))
        ' deltaX and deltaY are used at indices 1..N(0) and 1..M(0), and mNmat counts the grid
        ' nodes.
        ReDim lambda(N(0) * M(0))
        ReDim mu1(N(0) * M(0))
        mNmat = (M(0) + 1) * (N(0) + 1)

    End Sub

    Protected Overrides Sub ScriviHsup(ByVal Bint() As Integer, ByVal val() As Double, ByVal btipo As Byte)

        ' bTipo 1 puts hP on both faces and drops the left-side term.
        If btipo = 1 Then
            hv(0) = hP
            ho(0) = 0
            hv(1) = hP
            Exit Sub
        End If

        hv(1) = hiV
        hv(0) = he
        If he > hP Then
            ho(0) = he
        Else
            ho(0) = 0
        End If

    End Sub

    ''' <summary>
    ''' The bottom row is written with hv(1), rows 1 to M(0)-1 come next, and the top row is written
    ''' with hv(0), with ho(0) passed for the left side; hv and ho come from ScriviHsup.
    ''' </summary>
    Protected Overrides Sub ScriviMat(ByVal bTipo As Byte)

        'parete sotto
        ScriviMatSotto(N(0), 0, 0, 0, 0, hv(1), ho(0), 0, bTipo)

        'Interni
        ScriviMatInt(1, M(0) - 1, N(0), N(0), N(0), 0, 0, 0, 0, ho(0), 0, bTipo)

        'parete sopra
        ScriviMatSopra(M(0), N(0), 0, 0, 0, 0, hv(0), ho(0), 0, bTipo)

    End Sub

    Protected Overrides Sub ScriviTn(ByVal val() As Double)

        Dim i As Integer
        Dim j As Integer
        ReDim tn(mNmat)
        ' Each boundary node gets h times temperature times half the length of its adjacent edges,
        ' and node 0 also gets the left-side share. For example, deltaX(1)=0.1 and deltaX(2)=0.2
        ' give node 1 the value hv(1)*val(1)*0.15.
        tn(0) = hv(1) * val(1) * deltaX(1) / 2 + ho(0) * val(0) * deltaY(1) / 2

        For i = 1 To N(0) - 1
            tn(i) = hv(1) * val(1) * (deltaX(i) + deltaX(i + 1)) / 2

        Next

        tn(N(0)) = hv(1) * val(1) * deltaX(N(0)) / 2
        ' sez intermedie
        If ho(0) > 0 Then
            For j = 1 To M(0) - 1
                tn(j * (N(0) + 1)) = ho(0) * val(0) * (deltaY(j) + deltaY(j + 1)) / 2
            Next j
        End If
        ' Top-left corner: the outer share over its x edge plus the side share over deltaY(M(0)).
        tn(M(0) * (N(0) + 1)) = hv(0) * val(0) * deltaX(1) / 2 + ho(0) * val(0) * deltaY(M(0)) / 2

        ' parete sopra
        For i = 1 To N(0) - 1
            tn(M(0) * (N(0) + 1) + i) = hv(0) * val(0) * (deltaX(i) + deltaX(i + 1)) / 2
        Next
        tn(M(0) * (N(0) + 1) + N(0)) = hv(0) * val(0) * deltaX(N(0)) / 2


    End Sub
#Region "Costruzioni"

    Public Sub New()

    End Sub
#End Region

End Class
