' Models a layered section as a grid and turns it into mesh data on elFin. Base columns live in
' mParInf.materiali. Rows stacked above them live in nodo.mat, first the Madd rows and then the
' Madd1 rows, and column 0 of each row also carries that row's thickness. A right column sits at
' index N and a left column at N+1. GetMat, SetMat, DivStrato and ElimStrato map display
' coordinates to grid indexes: indY counts from the outermost row toward the base, reaching the
' base at Madd + Madd1, and indX 0 is the left column. ValidaMat checks and trims the grid, and
' CalcSpess derives extents and an upper U value. CalcDelta, DefDeltaElFin, Ridim and DefLambda
' then fill elFin with cell sizes, block counts and per-cell properties.
Imports it.zenvozo.base

Public Class ClsPonteW
    Inherits ClsPonte

    ''' <summary>
    ''' Thickness per horizontal mesh block, indexed like elFin.N (0 to dimN); Ridim fills it and
    ''' the SpessFin property reads it.
    ''' </summary>
    Private mSpessFin() As Double

    ''' <summary>
    ''' Returns whether a cell may be chosen: bStrutt 0 checks the base row, bStrutt 1 checks row
    ''' ind0 of the grid, and any other bStrutt leaves the result True.
    ''' </summary>
    Public Overrides Function Best(ByVal bStrutt As Byte, ByVal ind0 As Integer, ByVal index As Integer) As Boolean

        Best = True
        Select Case bStrutt
            Case 0
                ' ind0 = -1 tests the columns after index, any other value the columns before it;
                ' the cell passes only if none of them has Lambda above zero. For example, with
                ' three columns and index 1, -1 tests column 2 only.
                If ind0 = -1 Then
                    For i As Integer = mParInf.materiali.Count - 1 To index + 1 Step -1
                        If mParInf.materiali(i).Lambda > 0 Then
                            Best = False
                            Exit For
                        End If
                    Next
                Else
                    For i As Integer = 0 To index - 1
                        If mParInf.materiali(i).Lambda > 0 Then
                            Best = False
                            Exit For
                        End If
                    Next
                End If
            Case 1
                ' Rows below Madd accept only the two side columns, N and N+1.
                If ind0 < nodo.Madd Then
                    If index = nodo.N + 1 Or index = nodo.N Then
                        Best = True
                    Else
                        Best = False
                    End If
                Else
                    ' For other rows the cell passes when its nearest left neighbour of nonzero
                    ' thickness is empty (Lambda 0) in row ind0, or when no such neighbour exists;
                    ' zero-thickness columns are skipped. Failing that, the same test runs toward
                    ' the right, where running off the last column also passes.
                    Dim k As Integer = index - 1
                    Do While k >= 0
                        If mParInf.materiali(k).Spess <> 0 Then Exit Do
                        k -= 1
                    Loop
                    Best = False
                    If k = -1 Then
                        Best = True
                    ElseIf nodo.mat(ind0, k).Lambda = 0 Then
                        Best = True
                    End If
                    If Best = False Then
                        k = index + 1
                        Do While k < mParInf.materiali.Count
                            If mParInf.materiali(k).Spess <> 0 Then Exit Do
                            k += 1
                        Loop
                        If k = mParInf.materiali.Count Then
                            Best = True
                        ElseIf nodo.mat(ind0, k).Lambda = 0 Then
                            Best = True
                        End If
                    End If
                End If
        End Select
    End Function

    ''' <summary>
    ''' After the base subdivision from MyBase, gives each side column and each added row a cell
    ''' count proportional to its thickness. A thickness equal to mParInf.Spess gets mNfix cells,
    ''' and the cell size is thickness divided by count. Entries of zero thickness keep whatever
    ''' counts they held.
    ''' </summary>
    Protected Overrides Sub CalcDelta()

        Dim dX As Integer

        MyBase.CalcDelta()

        If nodo.mat(0, nodo.N).Spess > 0 Then
            ' dX is an Integer, so the quotient is rounded to the nearest whole number, ties to
            ' even. With mNfix 10, Spess 0.1 and mParInf.Spess 0.3, the quotient 3.33 gives 3
            ' cells of about 0.033.
            dX = mNfix * nodo.mat(0, nodo.N).Spess / mParInf.Spess
            ' A floor of two cells, so a very thin column still gets 2 cells, each half its
            ' thickness.
            If dX < 2 Then dX = 2
            nodo.mat(0, nodo.N).nX = dX
            nodo.mat(0, nodo.N).deltaX = nodo.mat(0, nodo.N).Spess / dX
        End If
        If nodo.mat(0, nodo.N + 1).Spess > 0 Then
            dX = mNfix * nodo.mat(0, nodo.N + 1).Spess / mParInf.Spess
            If dX < 2 Then dX = 2
            nodo.mat(0, nodo.N + 1).nX = dX
            nodo.mat(0, nodo.N + 1).deltaX = nodo.mat(0, nodo.N + 1).Spess / dX
        End If

        ' Row thicknesses live in column 0, so only that cell's nY and deltaY are set for each
        ' row.
        For i As Integer = 0 To nodo.Madd + nodo.Madd1 - 1
            If nodo.mat(i, 0).Spess > 0 Then
                dX = mNfix * nodo.mat(i, 0).Spess / mParInf.Spess
                If dX < 2 Then dX = 2
                nodo.mat(i, 0).nY = dX
                nodo.mat(i, 0).deltaY = nodo.mat(i, 0).Spess / dX
            End If
        Next

    End Sub

    ''' <summary>
    ''' Index 0 sets mParInf.Rse and index 1 sets mParInf.Rsi, taking elFin.Rse when the matching
    ''' cli.Bint flag is 0 and elFin.RsiV otherwise. CalcU then runs for any index, even one that
    ''' changed nothing.
    ''' </summary>
    Public Overrides Sub DefRs(ByVal Index As Integer)

        Select Case Index
            Case 0
                If cli.Bint(0) = 0 Then
                    mParInf.Rse = elFin.Rse
                Else
                    mParInf.Rse = elFin.RsiV
                End If
            Case 1
                If cli.Bint(1) = 0 Then
                    mParInf.Rsi = elFin.Rse
                Else
                    mParInf.Rsi = elFin.RsiV
                End If
        End Select
        mParInf.CalcU()

    End Sub

    ''' <summary>
    ''' Builds cumulative extents: mSpessY runs from the base length through the Madd rows to the
    ''' Madd1 rows, and mSpessX from the left column through the base to the right column. It then
    ''' sums thickness over Lambda across the filled columns of the outermost row with thickness,
    ''' adds elFin.Rse and RsiV, and stores the reciprocal in mParSup.U.
    ''' </summary>
    Public Overrides Sub CalcSpess()

        Dim R As Double
        Dim i, j As Integer

        mParInf.CalcTot()

        ReDim mSpessX(2)
        ReDim mSpessY(2)

        ' Example: Lungh 1, one Madd row of 0.1 and one Madd1 row of 0.1 give mSpessY = 1, 1.1,
        ' 1.2.
        mSpessY(0) = mParInf.Lungh
        mSpessY(1) = mSpessY(0)
        For i = 0 To nodo.Madd - 1
            mSpessY(1) += nodo.mat(i, 0).Spess
        Next
        mSpessY(2) = mSpessY(1)
        For i = nodo.Madd To nodo.Madd + nodo.Madd1 - 1
            mSpessY(2) += nodo.mat(i, 0).Spess
        Next

        ' Left column first, then base thickness, then right column; side columns of 0.1 around a
        ' base of 0.3 give 0.1, 0.4, 0.5.
        mSpessX(0) = nodo.mat(0, nodo.N + 1).Spess
        mSpessX(1) = mSpessX(0) + mParInf.Spess
        mSpessX(2) = mSpessX(1) + nodo.mat(0, nodo.N).Spess

        R = elFin.Rse + elFin.RsiV

        ' Walks back from the last row to the outermost row with nonzero thickness. If every row
        ' is zero it stops at -1, R keeps only the surface terms and mSpessParSup keeps its
        ' previous value.
        i = nodo.Madd + nodo.Madd1 - 1
        Do While nodo.mat(i, 0).Spess = 0
            i -= 1
            If i = -1 Then
                Exit Do
            End If
        Loop
        If i >= 0 Then
            mSpessParSup = 0
            For j = 0 To mParInf.materiali.Count - 1
                ' Empty cells (Lambda 0) add neither resistance nor thickness; one filled column
                ' 0.3 thick with Lambda 0.5 adds 0.6 to R.
                If nodo.mat(i, j).Lambda > 0 Then
                    R += mParInf.materiali(j).Spess / nodo.mat(i, j).Lambda
                    mSpessParSup += mParInf.materiali(j).Spess
                End If
            Next
        End If
        mParSup.U = 1 / R

    End Sub

    ''' <summary>
    ''' Fills elFin.deltaX from index 1 in the order left column, each base column, right column,
    ''' each repeated nX times; DefLambda writes cells in the same column order. deltaY gets the
    ''' mNfix base cells from MeshGeom, then each added row's nY cells from index mNfix + 1. Both
    ''' read the counts and sizes CalcDelta stored.
    ''' </summary>
    Protected Overrides Sub DefDeltaElFin()

        Dim i0 As Integer
        Dim i1 As Integer

        i1 = 1
        i0 = nodo.mat(0, nodo.N + 1).nX
        For i As Integer = 1 To i0
            elFin.deltaX(i) = nodo.mat(0, nodo.N + 1).deltaX
        Next
        For i As Integer = 0 To mParInf.materiali.Count - 1
            ' i1 and i0 bound the index run of the current column; a left column of 3 cells and a
            ' first base column of 4 fill indexes 1-3 and 4-7.
            i1 = i0 + 1
            i0 += mParInf.materiali(i).nX
            For k As Integer = i1 To i0
                elFin.deltaX(k) = mParInf.materiali(i).deltaX
            Next
        Next
        i1 = i0 + 1
        i0 += nodo.mat(0, nodo.N).nX
        For i As Integer = i1 To i0
            elFin.deltaX(i) = nodo.mat(0, nodo.N).deltaX
        Next

        elFin.MeshGeom(5, mNfix, mParInf.Lungh, elFin.deltaY, 0, True)

        i0 = mNfix
        For i As Integer = 0 To nodo.Madd + nodo.Madd1 - 1
            i1 = i0 + 1
            i0 += nodo.mat(i, 0).nY
            For k As Integer = i1 To i0
                elFin.deltaY(k) = nodo.mat(i, 0).deltaY
            Next
        Next

    End Sub

    ''' <summary>
    ''' Writes Lambda and the reciprocal of Mu into elFin.lambda and elFin.mu1, mesh row by mesh
    ''' row, for each cell whose material has Lambda above zero. Empty cells are skipped, so the
    ''' arrays hold only filled cells, packed from index 1.
    ''' </summary>
    Protected Overrides Sub DefLambda()

        Dim j As Integer
        Dim j0 As Integer
        Dim j1 As Integer
        Dim k As Integer

        ' The first mNfix mesh rows hold the base columns only.
        j0 = mNfix
        For i0 As Integer = 1 To j0
            j1 = 0
            For i1 As Integer = 0 To mParInf.materiali.Count - 1
                If mParInf.materiali(i1).Lambda > 0 Then
                    k = j1 + 1
                    j1 += mParInf.materiali(i1).nX
                    For i2 As Integer = k To j1
                        ' j is not assigned before this point, so it starts from 0 and the first
                        ' cell lands at index 1; it keeps counting through the added rows below.
                        j += 1
                        elFin.lambda(j) = mParInf.materiali(i1).Lambda
                        elFin.mu1(j) = 1 / mParInf.materiali(i1).Mu
                    Next
                End If
            Next
        Next

        For i As Integer = 0 To nodo.Madd + nodo.Madd1 - 1
            k = j0 + 1
            j0 += nodo.mat(i, 0).nY
            ' For bounds are fixed when the loop starts, so reusing k inside the body does not
            ' change how many mesh rows are written.
            For n As Integer = k To j0
                k = 1
                j1 = 0
                If nodo.mat(i, nodo.N + 1).Lambda > 0 Then
                    ' The left column's cell count is read from row 0, where CalcDelta stored it.
                    j1 = nodo.mat(0, nodo.N + 1).nX
                    For i0 As Integer = k To j1
                        j += 1
                        elFin.lambda(j) = nodo.mat(i, nodo.N + 1).Lambda
                        elFin.mu1(j) = 1 / nodo.mat(i, nodo.N + 1).Mu
                    Next
                End If
                ' The bound runs one past the last base column so that ii = Count reaches the
                ' right column N, whose cell count is read from row 0.
                For ii As Integer = 0 To mParInf.materiali.Count
                    If nodo.mat(i, ii).Lambda > 0 Then
                        k = j1 + 1
                        If ii = mParInf.materiali.Count Then
                            j1 += nodo.mat(0, ii).nX
                        Else
                            j1 += mParInf.materiali(ii).nX
                        End If
                        For i0 As Integer = k To j1
                            j += 1
                            elFin.lambda(j) = nodo.mat(i, ii).Lambda
                            elFin.mu1(j) = 1 / nodo.mat(i, ii).Mu
                        Next
                    End If
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Refreshes the extents and returns total height (mSpessY(2)) in element 0 and total width
    ''' (mSpessX(2)) in element 1.
    ''' </summary>
    Public Overrides Function DimPonte() As Double()

        Dim x(1) As Double

        CalcSpess()

        x(1) = mSpessX(2)
        x(0) = mSpessY(2)
        Return x

    End Function

    ''' <summary>
    ''' Splits the selected layer in two. indVert = Madd + Madd1 means a base column: column
    ''' indOrizz - 1 is halved, a clone is inserted before it, N grows by one, and each row's cells
    ''' shift right so the new column inherits them. Other indVert values halve the matching row and
    ''' duplicate it inside the Madd1 or the Madd block, growing that block's count.
    ''' </summary>
    Public Overrides Sub DivStrato(ByVal indOrizz As Integer, ByVal indVert As Integer)

        Dim m As ClsMateriale

        If indVert = nodo.Madd + nodo.Madd1 Then
            m = mParInf.materiali(indOrizz - 1).Clone
            ' Both halves share the halved thickness, so 0.3 becomes two columns of 0.15.
            m.Spess = 0.5 * m.Spess
            mParInf.materiali(indOrizz - 1).Spess = m.Spess
            mParInf.materiali.Insert(indOrizz - 1, m)
            nodo.N += 1
            For i As Integer = 0 To nodo.Madd + nodo.Madd1 - 1
                For k As Integer = nodo.N - 1 To indOrizz Step -1
                    nodo.mat(i, k) = nodo.mat(i, k - 1).Clone
                Next
            Next
        Else
            ' The copy loops below clone the halved row into the slot after it. Their lower bound
            ' is evaluated after the count grows, so it equals the split row plus one.
            nodo.mat(nodo.Madd + nodo.Madd1 - 1 - indVert, 0).Spess = 0.5 * nodo.mat(nodo.Madd + nodo.Madd1 - 1 - indVert, 0).Spess
            ' indVert below Madd1 addresses a Madd1 row, because display rows count from the
            ' outermost row toward the base.
            If indVert < nodo.Madd1 Then
                nodo.Madd1 += 1
                For i As Integer = nodo.Madd + nodo.Madd1 - 1 To nodo.Madd + nodo.Madd1 - 1 - indVert Step -1
                    For j As Integer = 0 To nodo.N + 1
                        nodo.mat(i, j) = nodo.mat(i - 1, j).Clone
                    Next
                Next
            Else
                nodo.Madd += 1
                For i As Integer = nodo.Madd - 1 To nodo.Madd + nodo.Madd1 - 1 - indVert Step -1
                    For j As Integer = 0 To nodo.N + 1
                        nodo.mat(i, j) = nodo.mat(i - 1, j).Clone
                    Next
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Removes or clears the selected layer, asking for confirmation before removing a base column
    ''' or a whole row.
    ''' </summary>
    Public Overrides Sub ElimStrato(ByVal indOrizz As Integer, ByVal indVert As Integer)

        Dim spess As Double

        If indVert = nodo.Madd + nodo.Madd1 Then
            If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then
                Exit Sub
            End If
            ' The last base column is never removed; it is blanked (Lambda 0, empty cat) so N
            ' stays at least 1.
            If nodo.N = 1 Then
                mParInf.materiali(0).Lambda = 0
                mParInf.materiali(0).cat = ""
            Else
                mParInf.materiali.RemoveAt(indOrizz - 1)
                For j As Integer = indOrizz To nodo.N - 1
                    For i As Integer = 0 To nodo.Madd + nodo.Madd1 - 1
                        ' Column 0 also carries each row's thickness, so that thickness is saved
                        ' before column 1 is copied over it and restored afterwards.
                        If j = 1 Then spess = nodo.mat(i, 0).Spess
                        nodo.mat(i, j - 1) = nodo.mat(i, j).Clone
                        If j = 1 Then nodo.mat(i, 0).Spess = spess
                    Next
                Next
                nodo.N -= 1
            End If
        Else
            Dim j As Integer
            ' Display column 0 is the left column N+1; other values map to indOrizz - 1, so
            ' indOrizz = N+1 reaches the right column N.
            If indOrizz = 0 Then j = nodo.N + 1 Else j = indOrizz - 1
            If indVert < nodo.Madd1 Then
                ' In a Madd1 row a filled cell is only cleared. An already empty cell leads to
                ' removing the whole row, and only if more than one Madd1 row exists.
                If nodo.mat(nodo.Madd + nodo.Madd1 - 1 - indVert, j).Lambda > 0 Then
                    nodo.mat(nodo.Madd + nodo.Madd1 - 1 - indVert, j).Annulla()
                Else
                    If nodo.Madd1 > 1 Then
                        If MessageBox.Show("Eliminare l'intera riga?", "Elimina", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.OK Then
                            ' Rows from the deleted one outward move down one slot; with Madd 1
                            ' and Madd1 3, indVert 1 targets row 2, which receives row 3 before
                            ' Madd1 drops to 2.
                            For i As Integer = indVert To 1 Step -1
                                For jj As Integer = 0 To nodo.N + 1
                                    nodo.mat(nodo.Madd1 + nodo.Madd - 1 - i, jj) = nodo.mat(nodo.Madd1 + nodo.Madd - i, jj).Clone
                                Next
                            Next
                            nodo.Madd1 -= 1
                        End If
                    End If
                End If
            Else
                ' In Madd rows only side-column cells can be cleared one at a time. Choosing a
                ' base column instead offers to delete the whole row, if more than one Madd row
                ' exists.
                If indOrizz = 0 Or indOrizz = nodo.N + 1 Then
                    nodo.mat(nodo.Madd + nodo.Madd1 - 1 - indVert, j).Annulla()
                Else
                    If nodo.Madd > 1 Then
                        If MessageBox.Show("Eliminare l'intera riga?", "Elimina", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.OK Then
                            ' indVert - Madd1 is the row's distance from the last Madd row, so the
                            ' rows between the target and that last row move down by one.
                            For i As Integer = indVert - nodo.Madd1 To 1 Step -1
                                For jj As Integer = 0 To nodo.N + 1
                                    nodo.mat(nodo.Madd - 1 - i, jj) = nodo.mat(nodo.Madd - i, jj).Clone
                                Next
                            Next
                            nodo.Madd -= 1
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns a clone, so callers edit a copy; a base-row request outside 1 to Count yields a new
    ''' default ClsMateriale.
    ''' </summary>
    Protected Overrides Function GetMat(ByVal indX As Integer, ByVal indY As Integer) As ClsMateriale

        GetMat = New ClsMateriale
        If indY = nodo.Madd + nodo.Madd1 Then
            If indX > 0 And indX <= mParInf.materiali.Count Then
                GetMat = mParInf.materiali(indX - 1).Clone
            End If
        Else
            If indX = 0 Then
                GetMat = nodo.mat(nodo.Madd + nodo.Madd1 - 1 - indY, nodo.N + 1).Clone
            Else
                GetMat = nodo.mat(nodo.Madd + nodo.Madd1 - 1 - indY, indX - 1).Clone
            End If
        End If

    End Function

    ''' <summary>
    ''' Sizes elFin's block tables from the grid. M(0..3) collect the mesh rows of the Madd rows,
    ''' grouped by which side columns they use, and M(4 + k) holds the mesh rows of Madd1 row k.
    ''' N(0) and N(dimN) are the side columns, and N(1 + k) and N(dimN - 1 - k) are the empty base
    ''' columns trimmed from left and right by Madd1 row k. N(Madd1 + 1) is the filled middle.
    ''' </summary>
    Protected Overrides Sub Ridim()

        Dim nN As Integer
        Dim idx As Integer

        ' With Madd1 = 1, dimN is 4 (left, left gap, middle, right gap, right) and dimM is 4, just
        ' enough for M(4 + Madd1 - 1).
        elFin.dimN = 2 * nodo.Madd1 + 2
        elFin.dimM = nodo.Madd1 + 3
        ReDim elFin.N(elFin.dimN)
        ReDim elFin.M(elFin.dimM)
        ReDim mSpessFin(elFin.dimN)
        ' M(0) starts with the mNfix base mesh rows.
        elFin.M(0) = mNfix
        elFin.M(1) = 0
        elFin.M(2) = 0
        elFin.M(3) = 0

        ' A Madd row goes to M(0) when neither side column has material in it, M(1) when only the
        ' left (N+1) has, M(2) when only the right (N) has, and M(3) when both have.
        If nodo.mat(0, nodo.N + 1).Spess = 0 And nodo.mat(0, nodo.N).Spess = 0 Then
            For k As Integer = 0 To nodo.Madd - 1
                elFin.M(0) += nodo.mat(k, 0).nY
            Next
        Else
            If nodo.mat(0, nodo.N).Spess = 0 Then
                ' Nessun materiale a destra
                For k As Integer = 0 To nodo.Madd - 1
                    If nodo.mat(k, nodo.N + 1).Lambda = 0 Then
                        elFin.M(0) += nodo.mat(k, 0).nY
                    Else
                        elFin.M(1) += nodo.mat(k, 0).nY
                    End If
                Next
            Else
                If nodo.mat(0, nodo.N + 1).Spess = 0 Then
                    ' Nessun materiale a sinistra
                    For k As Integer = 0 To nodo.Madd - 1
                        If nodo.mat(k, nodo.N).Lambda = 0 Then
                            elFin.M(0) += nodo.mat(k, 0).nY
                        Else
                            elFin.M(2) += nodo.mat(k, 0).nY
                        End If
                    Next
                Else
                    ' Materiale a destra e a sinistra
                    For k As Integer = 0 To nodo.Madd - 1
                        If nodo.mat(k, nodo.N + 1).Lambda = 0 And nodo.mat(k, nodo.N).Lambda = 0 Then
                            elFin.M(0) += nodo.mat(k, 0).nY
                        Else
                            If nodo.mat(k, nodo.N).Lambda = 0 Then
                                elFin.M(1) += nodo.mat(k, 0).nY
                            Else
                                If nodo.mat(k, nodo.N + 1).Lambda = 0 Then
                                    elFin.M(2) += nodo.mat(k, 0).nY
                                Else
                                    elFin.M(3) += nodo.mat(k, 0).nY
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End If

        For k As Integer = 0 To nodo.Madd1 - 1
            elFin.M(4 + k) = nodo.mat(nodo.Madd + k, 0).nY
        Next

        For k As Integer = 0 To elFin.dimN
            elFin.N(k) = 0
            mSpessFin(k) = 0
        Next
        ' A side column gets mesh columns only if some Madd row uses it.
        If elFin.M(1) > 0 Or elFin.M(3) > 0 Then
            elFin.N(0) = nodo.mat(0, nodo.N + 1).nX
            mSpessFin(0) = nodo.mat(0, nodo.N + 1).Spess
        End If
        If elFin.M(2) > 0 Or elFin.M(3) > 0 Then
            elFin.N(elFin.dimN) = nodo.mat(0, nodo.N).nX
            mSpessFin(elFin.dimN) = nodo.mat(0, nodo.N).Spess
        End If

        nN = 0
        ' nN carries over between Madd1 rows, so each row continues where the previous one stopped
        ' and the gaps step inward; zero-thickness columns are absorbed into the gap.
        For k As Integer = 0 To nodo.Madd1 - 1
            If elFin.M(4 + k) > 0 Then
                Do While nodo.mat(nodo.Madd + k, nN).Lambda = 0 Or mParInf.materiali(nN).Spess = 0
                    elFin.N(1 + k) += mParInf.materiali(nN).nX
                    mSpessFin(1 + k) += mParInf.materiali(nN).Spess
                    nN += 1
                    If nN = mParInf.materiali.Count Then Exit Do
                Loop
            End If
        Next
        ' The middle block takes the columns filled in the outermost Madd1 row, starting where the
        ' left gaps ended.
        idx = nodo.Madd1 + 1
        Do While nodo.mat(nodo.Madd + nodo.Madd1 - 1, nN).Lambda > 0 Or mParInf.materiali(nN).Spess = 0
            elFin.N(idx) += mParInf.materiali(nN).nX
            mSpessFin(idx) += mParInf.materiali(nN).Spess
            nN += 1
            If nN = mParInf.materiali.Count Then Exit Do
        Loop

        ' Right gaps are counted the same way, from the last base column backward.
        nN = mParInf.materiali.Count - 1
        For k As Integer = 0 To nodo.Madd1 - 1
            If elFin.M(4 + k) > 0 Then
                Do While nodo.mat(nodo.Madd + k, nN).Lambda = 0 Or mParInf.materiali(nN).Spess = 0
                    elFin.N(elFin.dimN - 1 - k) += mParInf.materiali(nN).nX
                    mSpessFin(elFin.dimN - 1 - k) += mParInf.materiali(nN).Spess
                    nN -= 1
                    If nN < 0 Then Exit Do
                Loop
            End If
        Next

        ' nTot is the base width in mesh columns; the cast relies on the constructor having
        ' created elFin as a ClsElFinW.
        DirectCast(elFin, ClsElFinW).nTot = 0
        For i As Integer = 0 To mParInf.materiali.Count - 1
            DirectCast(elFin, ClsElFinW).nTot += mParInf.materiali(i).nX
        Next

        ' When no Madd row uses a side column, leading Madd1 rows with no gap on either side span
        ' the full width. Their mesh rows merge into M(0) and their own entries are zeroed,
        ' stopping at the first row with a gap.
        If elFin.M(1) + elFin.M(2) + elFin.M(3) = 0 Then
            For k As Integer = 0 To nodo.Madd1 - 1
                If elFin.N(1 + k) + elFin.N(elFin.dimN - 1 - k) <> 0 Then Exit For
                elFin.M(0) += elFin.M(4 + k)
                elFin.M(4 + k) = 0
            Next
        End If

        elFin.Ridim()

    End Sub

    ''' <summary>
    ''' Index runs 0 to dimN, as set by the last Ridim call.
    ''' </summary>
    Default ReadOnly Property SpessFin(ByVal Index As Integer) As Double
        Get
            SpessFin = mSpessFin(Index)
        End Get
    End Property

    ''' <summary>
    ''' Stores a clone of mtr in the addressed cell but keeps the cell's previous Spess, because
    ''' thickness belongs to the row or column, not the material. CalcSpess then refreshes the
    ''' extents and mParSup.U, and negative indexes are ignored.
    ''' </summary>
    Protected Overrides Sub SetMat(ByVal indX As Integer, ByVal indY As Integer, ByRef mtr As ClsMateriale)

        Dim s As Double

        If indX < 0 Or indY < 0 Then Return

        If indY = nodo.Madd + nodo.Madd1 Then
            s = mParInf.materiali(indX - 1).Spess
            mParInf.materiali(indX - 1) = mtr.Clone
            mParInf.materiali(indX - 1).Spess = s
        Else
            If indX = 0 Then
                ' materiali.Count + 1 is the left column N+1, since the edits keep N equal to
                ' Count.
                s = nodo.mat(nodo.Madd + nodo.Madd1 - 1 - indY, mParInf.materiali.Count + 1).Spess
                nodo.mat(nodo.Madd + nodo.Madd1 - 1 - indY, mParInf.materiali.Count + 1) = mtr.Clone
                nodo.mat(nodo.Madd + nodo.Madd1 - 1 - indY, mParInf.materiali.Count + 1).Spess = s
            Else
                s = nodo.mat(nodo.Madd + nodo.Madd1 - 1 - indY, indX - 1).Spess
                nodo.mat(nodo.Madd + nodo.Madd1 - 1 - indY, indX - 1) = mtr.Clone
                nodo.mat(nodo.Madd + nodo.Madd1 - 1 - indY, indX - 1).Spess = s
            End If
        End If

        CalcSpess()

    End Sub

    ''' <summary>
    ''' Returns three integers, all -1 when no problem is found. Element 0 set to 0 means the two
    ''' cli.Temper values are equal, and 1 means there are no base columns. Otherwise elements 1 and
    ''' 2 give the display indX and indY of the offending cell. Along the way it zeroes the
    ''' thickness of rows and side columns that hold no filled cell.
    ''' </summary>
    Public Overrides Function ValidaMat() As Integer()

        Dim indErrato(2) As Integer

        indErrato(0) = -1
        indErrato(1) = -1
        indErrato(2) = -1

        If cli.Temper(0) = cli.Temper(1) Then
            indErrato(0) = 0
            Return indErrato
        End If

        If mParInf.materiali.Count = 0 Then
            indErrato(0) = 1
            Return indErrato
        End If

        Dim tot As Double = 0
        ' Rows whose cells all have Lambda 0, counting side columns for Madd rows, get thickness
        ' 0.
        For j As Integer = 0 To nodo.Madd + nodo.Madd1 - 1
            tot = 0
            If nodo.mat(j, 0).Spess > 0 Then
                For i As Integer = 0 To mParInf.materiali.Count - 1
                    tot += nodo.mat(j, i).Lambda
                Next
                If j < nodo.Madd Then
                    For i As Integer = mParInf.materiali.Count To mParInf.materiali.Count + 1
                        tot += nodo.mat(j, i).Lambda
                    Next
                End If
                If tot = 0 Then
                    nodo.mat(j, 0).Spess = 0
                End If
            End If
        Next

        ' Each base column with thickness must be filled, and so must its cell in every Madd row
        ' that has thickness.
        For j As Integer = 0 To mParInf.materiali.Count - 1
            If mParInf.materiali(j).Spess > 0 Then
                If mParInf.materiali(j).Lambda = 0 Then
                    indErrato(1) = j + 1
                    indErrato(2) = nodo.Madd + nodo.Madd1
                    Return indErrato
                Else
                    For i As Integer = 0 To nodo.Madd - 1
                        If nodo.mat(i, 0).Spess > 0 Then
                            If nodo.mat(i, j).Lambda = 0 Then
                                indErrato(1) = j + 1
                                indErrato(2) = nodo.Madd + nodo.Madd1 - 1 - i
                                Return indErrato
                            End If
                        End If
                    Next
                End If
            End If
        Next

        tot = 0
        ' Scanning Madd rows from 0 outward, once a left-column cell is filled every later row
        ' with thickness must be filled too; with rows filled, empty, filled, the empty one is
        ' reported.
        If nodo.mat(0, nodo.N + 1).Spess > 0 Then
            For i As Integer = 0 To nodo.Madd - 1
                If nodo.mat(i, 0).Spess > 0 Then
                    tot += nodo.mat(i, nodo.N + 1).Lambda
                    If tot > 0 Then
                        For j As Integer = i + 1 To nodo.Madd - 1
                            If nodo.mat(j, nodo.N + 1).Lambda = 0 And nodo.mat(j, 0).Spess > 0 Then
                                indErrato(1) = 0
                                indErrato(2) = nodo.Madd + nodo.Madd1 - 1 - j
                                Return indErrato
                            End If
                        Next
                    End If
                End If
            Next
            ' A left column with no filled cell is set to zero thickness, and the method returns
            ' at once with no error, so the checks below are skipped on that call.
            If tot = 0 Then
                nodo.mat(0, nodo.N + 1).Spess = 0
                Return indErrato
            End If
        End If

        tot = 0
        ' Same rule for the right column, reported at display column N + 1.
        If nodo.mat(0, nodo.N).Spess > 0 Then
            For i As Integer = 0 To nodo.Madd - 1
                If nodo.mat(i, 0).Spess > 0 Then
                    tot += nodo.mat(i, nodo.N).Lambda
                    If tot > 0 Then
                        For j As Integer = i + 1 To nodo.Madd - 1
                            If nodo.mat(j, nodo.N).Lambda = 0 And nodo.mat(j, 0).Spess > 0 Then
                                indErrato(1) = nodo.N + 1
                                indErrato(2) = nodo.Madd + nodo.Madd1 - 1 - j
                                Return indErrato
                            End If
                        Next
                    End If
                End If
            Next
            If tot = 0 Then
                nodo.mat(0, nodo.N).Spess = 0
                Return indErrato
            End If
        End If

        ' Each Madd1 row with thickness must hold one unbroken run of filled base columns,
        ' ignoring zero-thickness columns; a filled column after the run ends is reported. A row
        ' with no filled cell, or with zero thickness, is set to zero and ends the check with no
        ' error.
        For i As Integer = nodo.Madd To nodo.Madd + nodo.Madd1 - 1
            tot = 0
            If nodo.mat(i, 0).Spess > 0 Then
                Dim k As Integer = 0
                Do While nodo.mat(i, k).Lambda = 0 Or mParInf.materiali(k).Spess = 0
                    k += 1
                    If k = mParInf.materiali.Count Then Exit Do
                Loop
                If k < mParInf.materiali.Count Then
                    Do While nodo.mat(i, k).Lambda > 0 Or mParInf.materiali(k).Spess = 0
                        tot += nodo.mat(i, k).Lambda
                        k += 1
                        If k = mParInf.materiali.Count Then Exit Do
                    Loop
                End If
                If k < mParInf.materiali.Count Then
                    Do While nodo.mat(i, k).Lambda = 0 Or mParInf.materiali(k).Spess = 0
                        k += 1
                        If k = mParInf.materiali.Count Then Exit Do
                    Loop
                End If
                If k < mParInf.materiali.Count Then
                    indErrato(1) = k + 1
                    indErrato(2) = nodo.Madd + nodo.Madd1 - 1 - i
                    Return indErrato
                End If
            End If
            If tot = 0 Then
                nodo.mat(i, 0).Spess = 0
                Return indErrato
            End If
        Next

        ' In each base column with thickness, scanning the Madd1 rows from the outermost inward:
        ' once a filled cell is met, every row down to the first Madd1 row must be filled too. The
        ' first empty or zero-thickness row after the run is reported.
        For i As Integer = 0 To mParInf.materiali.Count - 1
            If mParInf.materiali(i).Spess > 0 Then
                Dim k As Integer = nodo.Madd + nodo.Madd1 - 1
                Do While nodo.mat(k, i).Lambda = 0 Or nodo.mat(k, 0).Spess = 0
                    k -= 1
                    If k = nodo.Madd - 1 Then Exit Do
                Loop
                If k > nodo.Madd - 1 Then
                    Do While nodo.mat(k, i).Lambda > 0 And nodo.mat(k, 0).Spess > 0
                        k -= 1
                        If k = nodo.Madd - 1 Then Exit Do
                    Loop
                End If
                If k > nodo.Madd - 1 Then
                    indErrato(1) = i + 1
                    indErrato(2) = nodo.Madd + nodo.Madd1 - 1 - k
                    Return indErrato
                End If
            End If
        Next

        Return indErrato

    End Function

    ''' <summary>
    ''' Creates elFin as a ClsElFinW, which Ridim relies on. The grid starts with one base column
    ''' 0.3 thick, plus one Madd row, one Madd1 row and both side columns, each 0.1 thick.
    ''' </summary>
    Public Sub New(ByVal ti As Integer)

        MyBase.New("W", ti)

        elFin = New ClsElFinW

        Dim m As ClsMateriale

        nodo.N = 1
        nodo.Nadd = 2
        nodo.M = 0
        nodo.Madd = 1
        nodo.Madd1 = 1
        ' With Madd and Madd1 both 1, the bound Madd + Madd - 1 covers rows 0 and 1, the two
        ' initial rows.
        For i As Integer = 0 To nodo.Madd + nodo.Madd - 1
            nodo.mat(i, 0).Spess = 0.1
        Next
        nodo.mat(0, nodo.N + 1).Spess = 0.1
        nodo.mat(0, nodo.N).Spess = 0.1
        m = New ClsMateriale
        m.Spess = 0.3
        mParInf.materiali.Add(m)
        mSolDx.Spess = 1

    End Sub

End Class
