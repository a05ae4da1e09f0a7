' Lays out two layered stacks that meet each other onto the mesh held in elFin: mParInf's
' materials run along X and mSolDx's along Y. The grid nodo.mat adds extra bands of Nadd and Nadd1
' columns and Madd and Madd1 rows, whose thicknesses live in mat(0,col).Spess and
' mat(row,0).Spess. GetMat, SetMat, DivStrato and ElimStrato edit this grid through display
' coordinates: the Madd1 and Nadd1 bands appear reversed, mSolDx fills the last column and mParInf
' the last row. ValidaMat checks the layout; CalcSpess, CalcDelta and Ridim size bands and
' sections; DefDeltaElFin and DefLambda then fill elFin's cells in matching order.
Imports it.zenvozo.base

''' <summary>
''' Rows 0 to M-1 of nodo.mat match mSolDx materials and columns 0 to N-1 match mParInf materials.
''' The overrides below change nodo.M and nodo.N together with inserts and removals in those
''' material lists.
''' </summary>
Public Class ClsPonteR
Inherits ClsPonte
    ''' <summary>
    ''' Sets both stacks' surface resistances for one side: Index 0 is the outer side, 1 the inner
    ''' one. When cli.Bint for that side is 0, both stacks take elFin.Rse. Otherwise mParInf takes
    ''' RsiV, and mSolDx picks RsiOa or RsiOb from the order of the two temperatures. CalcU then
    ''' runs on both stacks whatever Index is, so any other Index only recomputes U.
    ''' </summary>
    Public Overrides Sub DefRs(Index As Int32)
        Select Case Index
            Case 0 'superficie a contatto con l'esterno
                If cli.Bint(0) = 0 Then
                    mParInf.Rse = elFin.Rse
                    mSolDx.Rse = elFin.Rse
                Else
                    ' This side uses a strict comparison while the inner side uses >=. With equal
                    ' temperatures the outer side takes RsiOb and the inner side takes RsiOa.
                    If cli.Temper(1) > cli.Temper(0) Then
                        mSolDx.Rse = elFin.RsiOa
                    Else
                        mSolDx.Rse = elFin.RsiOb
                    End If
                    mParInf.Rse = elFin.RsiV
                End If
            Case 1 'superficie a contatto con l'interno
                If cli.Bint(1) = 0 Then
                    mParInf.Rsi = elFin.Rse
                    mSolDx.Rsi = elFin.Rse
                Else
                    If cli.Temper(1) >= cli.Temper(0) Then
                        mSolDx.Rsi = elFin.RsiOa
                    Else
                        mSolDx.Rsi = elFin.RsiOb
                    End If
                    mParInf.Rsi = elFin.RsiV
                End If
        End Select
        mParInf.CalcU()
        mSolDx.CalcU()
    End Sub

    ''' <summary>
    ''' Computes cumulative band boundaries on each axis after CalcTot refreshes the stacks' totals.
    ''' X runs through the Nadd1 columns, mParInf's thickness, the Nadd columns and mSolDx's length.
    ''' Y runs through mParInf's length, the Madd rows, mSolDx's thickness and the Madd1 rows.
    ''' Example: Nadd1 total 0.3, mParInf 0.3, Nadd total 0 and mSolDx length 1 give mSpessX = 0.3,
    ''' 0.6, 0.6, 1.6.
    ''' </summary>
    Public Overrides Sub CalcSpess()
        mParInf.CalcTot()
        mSolDx.CalcTot()
        ' ReDim without Preserve discards the old values; all four entries of each array are
        ' written again below, and entry 3 is the full extent that DimPonte returns.
        ReDim mSpessX(3), mSpessY(3)
        mSpessX(0) = 0
        For i As Int32 = 0 To nodo.Nadd1 - 1
            ' Each extra column's thickness is read from row 0 of nodo.mat, and each extra row's
            ' thickness from column 0, as elsewhere in this class.
            mSpessX(0) += nodo.mat(0, nodo.N + nodo.Nadd + i).Spess
        Next
        mSpessX(1) = mSpessX(0) + mParInf.Spess
        mSpessX(2) = mSpessX(1)
        For i As Int32 = 0 To nodo.Nadd - 1
            mSpessX(2) += nodo.mat(0, nodo.N + i).Spess
        Next
        mSpessX(3) = mSpessX(2) + mSolDx.Lungh
        mSpessY(0) = mParInf.Lungh
        mSpessY(1) = mSpessY(0)
        For i As Int32 = 0 To nodo.Madd - 1
            mSpessY(1) += nodo.mat(nodo.M + i, 0).Spess
        Next
        mSpessY(2) = mSpessY(1) + mSolDx.Spess
        mSpessY(3) = mSpessY(2)
        For i As Int32 = 0 To nodo.Madd1 - 1
            mSpessY(3) += nodo.mat(nodo.M + nodo.Madd + i, 0).Spess
        Next
    End Sub

    ''' <summary>
    ''' After the base class sizes the stacks' own cells, each extra column with positive thickness
    ''' gets a cell count in proportion to its share of mParInf's thickness, and each extra row a
    ''' count in proportion to mSolDx's thickness. Example: mNfix 10, a column of 0.1 and mParInf
    ''' 0.3 give 3.33, stored as 3 cells of width about 0.0333. Bands of zero thickness keep their
    ''' previous counts and widths.
    ''' </summary>
    Protected Overrides Sub CalcDelta()
        Dim n As Int32
        MyBase.CalcDelta()
        For i = nodo.N To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
            If nodo.mat(0, i).Spess > 0 Then
                ' Assigning the Double quotient to an Int32 rounds it to the nearest whole number,
                ' with halves going to the even value (2.5 becomes 2); it does not truncate.
                n = mNfix * nodo.mat(0, i).Spess / mParInf.Spess
                ' The floor of one cell stops a thin band from getting zero cells, which would
                ' make the width below a division by zero.
                If n < 1 Then n = 1
                nodo.mat(0, i).nX = n
                nodo.mat(0, i).deltaX = nodo.mat(0, i).Spess / n
            End If
        Next
        For i = nodo.M To nodo.M + nodo.Madd + nodo.Madd1 - 1
            If nodo.mat(i, 0).Spess > 0 Then
                n = mNfix * nodo.mat(i, 0).Spess / mSolDx.Spess
                If n < 1 Then n = 1
                nodo.mat(i, 0).nY = n
                nodo.mat(i, 0).deltaY = nodo.mat(i, 0).Spess / n
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes per-cell widths into elFin.deltaX and elFin.deltaY from index 1, following the band
    ''' sequence CalcSpess uses; k is always the last index filled so far.
    ''' </summary>
    Protected Overrides Sub DefDeltaElFin()
        Dim k As Int32

        k = 0
        ' Nadd1 columns are walked from the last to the first, so the highest-index column takes
        ' the lowest cell indices, matching that band's reversed order in GetMat.
        For i = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 To nodo.N + nodo.Nadd Step -1
            For j = k + 1 To k + nodo.mat(0, i).nX
                elFin.deltaX(j) = nodo.mat(0, i).deltaX
            Next
            k += nodo.mat(0, i).nX
        Next
        For i = 0 To mParInf.materiali.Count - 1
            For j = k + 1 To k + mParInf.materiali(i).nX
                elFin.deltaX(j) = mParInf.materiali(i).deltaX
            Next
            k += mParInf.materiali(i).nX
        Next
        For i = nodo.N To nodo.N + nodo.Nadd - 1
            For j = k + 1 To k + nodo.mat(0, i).nX
                elFin.deltaX(j) = nodo.mat(0, i).deltaX
            Next
            k += nodo.mat(0, i).nX
        Next
        ' MeshGeom lays the last mNfix X cells over mSolDx.Lungh. Their start offset is the
        ' elFin.N section total minus mNfix, so Ridim must already have filled elFin.N with counts
        ' matching the cells written above.
        elFin.MeshGeom(5, mNfix, mSolDx.Lungh, elFin.deltaX, elFin.N(0) + elFin.N(1) + elFin.N(2) + elFin.N(3) + elFin.N(4) - mNfix, False)
        ' The first mNfix Y cells span mParInf.Lungh, which is why the Y loops below start at k =
        ' mNfix.
        elFin.MeshGeom(5, mNfix, mParInf.Lungh, elFin.deltaY, 0, True)

        k = mNfix
        ' After those cells, Y runs through the Madd rows from last to first, then the mSolDx
        ' materials from last to first, then the Madd1 rows from first to last.
        For i = nodo.M + nodo.Madd - 1 To nodo.M Step -1
            For j = k + 1 To k + nodo.mat(i, 0).nY
                elFin.deltaY(j) = nodo.mat(i, 0).deltaY
            Next
            k += nodo.mat(i, 0).nY
        Next
        For i = mSolDx.materiali.Count - 1 To 0 Step -1
            For j = k + 1 To k + mSolDx.materiali(i).nY
                elFin.deltaY(j) = mSolDx.materiali(i).deltaY
            Next
            k += mSolDx.materiali(i).nY
        Next
        For i = nodo.M + nodo.Madd To nodo.M + nodo.Madd + nodo.Madd1 - 1
            For j = k + 1 To k + nodo.mat(i, 0).nY
                elFin.deltaY(j) = nodo.mat(i, 0).deltaY
            Next
            k += nodo.mat(i, 0).nY
        Next
    End Sub

    ''' <summary>
    ''' Fills elFin.lambda and elFin.mu1 (the reciprocal of Mu) one cell at a time, row by row along
    ''' Y in DefDeltaElFin's order. c is a running 1-based index over only the cells that get
    ''' written, and r counts the Y rows handled so far. Each block writes a cell only where its
    ''' Lambda test passes and does not advance c otherwise, so rows can differ in length.
    ''' </summary>
    Protected Overrides Sub DefLambda()
        Dim c, k, r As Int32

        r = mNfix
        ' The first mNfix rows lie within mParInf's length and hold only its materials with Lambda
        ' above 0, each repeated nX times across the row.
        For j = 1 To mNfix
            k = 0
            For i = 0 To mParInf.materiali.Count - 1
                If mParInf.materiali(i).Lambda > 0 Then
                    For m = k + 1 To k + mParInf.materiali(i).nX
                        c += 1
                        elFin.lambda(c) = mParInf.materiali(i).Lambda
                        elFin.mu1(c) = 1 / mParInf.materiali(i).Mu
                    Next
                    k += mParInf.materiali(i).nX
                End If
            Next
        Next

        ' In the Madd rows, taken from last to first, each row first takes its own material under
        ' every mParInf column whose stack material has Lambda above 0. It then takes Nadd columns
        ' until one has Lambda 0 in that row. These rows hold no Nadd1 or mSolDx cells.
        For s = 0 To nodo.Madd - 1
            For j = r + 1 To r + nodo.mat(nodo.M + nodo.Madd - 1 - s, 0).nY

                k = 0
                For i = 0 To mParInf.materiali.Count - 1
                    If mParInf.materiali(i).Lambda > 0 Then
                        For m = k + 1 To k + mParInf.materiali(i).nX
                            c += 1
                            elFin.lambda(c) = nodo.mat(nodo.M + nodo.Madd - 1 - s, i).Lambda
                            elFin.mu1(c) = 1 / nodo.mat(nodo.M + nodo.Madd - 1 - s, i).Mu
                        Next
                        k += mParInf.materiali(i).nX
                    End If

                Next

                For h = nodo.N To nodo.N + nodo.Nadd - 1
                    ' Exit For ends the row at the first Nadd column with Lambda 0, so later Nadd
                    ' columns are left out of this row even where they have Lambda.
                    If nodo.mat(nodo.M + nodo.Madd - 1 - s, h).Lambda = 0 Then Exit For

                    For ii = k + 1 To k + nodo.mat(0, h).nX
                        c += 1
                        elFin.lambda(c) = nodo.mat(nodo.M + nodo.Madd - 1 - s, h).Lambda
                        elFin.mu1(c) = 1 / nodo.mat(nodo.M + nodo.Madd - 1 - s, h).Mu
                    Next
                    k += nodo.mat(0, h).nX

                Next
            Next
            ' r advances by this Madd row's nY, once per row rather than once per Y cell.
            r += nodo.mat(nodo.M + nodo.Madd - 1 - s, 0).nY
        Next

        ' In the mSolDx rows, taken from last to first, a row starts with all Nadd1 columns from
        ' last to first, but only if the row's first Nadd1 cell has Lambda above 0. It continues
        ' with every mParInf column and every Nadd column, with no Lambda test, and ends with
        ' mNfix cells of the mSolDx material itself.
        For i = mSolDx.materiali.Count - 1 To 0 Step -1

            For j = r + 1 To r + mSolDx.materiali(i).nY

                k = 0
                ' Only the first Nadd1 column decides whether the whole Nadd1 band enters this
                ' row.
                If nodo.mat(i, nodo.N + nodo.Nadd).Lambda > 0 Then
                    For h = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 To nodo.N + nodo.Nadd Step -1
                        For m = k + 1 To k + nodo.mat(0, h).nX
                            c += 1
                            elFin.lambda(c) = nodo.mat(i, h).Lambda
                            elFin.mu1(c) = 1 / nodo.mat(i, h).Mu
                        Next
                        k += nodo.mat(0, h).nX
                    Next
                End If

                For ii = 0 To mParInf.materiali.Count - 1
                    For q = k + 1 To k + mParInf.materiali(ii).nX
                        c += 1
                        elFin.lambda(c) = nodo.mat(i, ii).Lambda
                        elFin.mu1(c) = 1 / nodo.mat(i, ii).Mu
                    Next
                    k += mParInf.materiali(ii).nX
                Next

                For h = nodo.N To nodo.N + nodo.Nadd - 1
                    For m = k + 1 To k + nodo.mat(0, h).nX
                        c += 1
                        elFin.lambda(c) = nodo.mat(i, h).Lambda
                        elFin.mu1(c) = 1 / nodo.mat(i, h).Mu
                    Next
                    k += nodo.mat(0, h).nX
                Next

                ' These mNfix cells line up with the mNfix X cells that MeshGeom lays over
                ' mSolDx.Lungh.
                For m = k + 1 To k + mNfix
                    c += 1
                    elFin.lambda(c) = mSolDx.materiali(i).Lambda
                    elFin.mu1(c) = 1 / mSolDx.materiali(i).Mu
                Next
                k += mNfix
            Next
            r += mSolDx.materiali(i).nY
        Next

        ' The Madd1 rows, taken in forward order, cover only mParInf columns.
        If nodo.Madd1 > 0 Then
            For s = nodo.M + nodo.Madd To nodo.M + nodo.Madd + nodo.Madd1 - 1
                For j = r + 1 To r + nodo.mat(s, 0).nY

                    k = 0
                    For i = 0 To mParInf.materiali.Count - 1
                        ' Not applies to the whole comparison, so the row ends at the first cell
                        ' whose Lambda is not above 0.
                        If Not nodo.mat(s, i).Lambda > 0 Then Exit For
                        For m = k + 1 To k + mParInf.materiali(i).nX
                            c += 1
                            elFin.lambda(c) = nodo.mat(s, i).Lambda
                            elFin.mu1(c) = 1 / nodo.mat(s, i).Mu
                        Next
                        k += mParInf.materiali(i).nX

                    Next

                Next
                r += nodo.mat(s, 0).nY
            Next
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the boundaries and returns the two full extents with the Y extent first, as {Y,
    ''' X}.
    ''' </summary>
    Public Overrides Function DimPonte() As Double()
        Dim sx, s As Double

        CalcSpess()
        sx = mSpessX(3)
        s = mSpessY(3)
        Return {s, sx}
    End Function

    ''' <summary>
    ''' Splits the layer at display cell (indOrizz, indVert) into two halves. It halves the stored
    ''' thickness, raises the band's count, then shifts rows or columns outward by one with Clone so
    ''' the split layer appears twice. indVert picks the row band (Madd1, mSolDx rows, Madd, mParInf
    ''' row); within the mSolDx rows, indOrizz picks the column band.
    ''' </summary>
    Public Overrides Sub DivStrato(indOrizz As Int32, indVert As Int32)
        Select Case indVert
            Case 0 To nodo.Madd1 - 1
                ' Madd1 rows are shown reversed, so display row indVert is array row
                ' M+Madd+Madd1-1-indVert. Example with M, Madd and Madd1 all 1 and indVert 0: row
                ' 2 is halved, Madd1 becomes 2, and the loop runs once, copying row 2 into row 3.
                nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - 1 - indVert, 0).Spess *= 1 / 2
                nodo.Madd1 += 1
                ' The bounds use the raised Madd1, so the loop runs from the new last row down to
                ' the row just after the split one. Only columns 0 to N-1 are copied, the columns
                ' that DefLambda reads in Madd1 rows.
                For i As Int32 = nodo.M + nodo.Madd + nodo.Madd1 - 1 To nodo.M + nodo.Madd + nodo.Madd1 - 1 - indVert Step -1
                    For j As Int32 = 0 To nodo.N - 1
                        nodo.mat(i, j) = nodo.mat(i - 1, j).Clone()
                    Next
                Next

            Case nodo.Madd1 To nodo.Madd1 + nodo.M - 1
                Select Case indOrizz
                    Case 0 To nodo.Nadd1 - 1
                        nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indOrizz).Spess *= 1 / 2
                        nodo.Nadd1 += 1
                        For j As Int32 = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indOrizz Step -1
                            For i As Int32 = 0 To nodo.M - 1
                                nodo.mat(i, j) = nodo.mat(i, j - 1).Clone()
                            Next
                        Next
                    Case nodo.Nadd1 + nodo.N To nodo.Nadd1 + nodo.N + nodo.Nadd - 1
                        ' In the Nadd band the display column minus Nadd1 is the array column
                        ' itself, since that band is not reversed.
                        nodo.mat(0, indOrizz - nodo.Nadd1).Spess *= 1 / 2
                        nodo.Nadd += 1
                        For j As Int32 = nodo.N + nodo.Nadd - 1 To indOrizz + 1 - nodo.Nadd1 Step -1
                            For i As Int32 = 0 To nodo.M + nodo.Madd - 1
                                nodo.mat(i, j) = nodo.mat(i, j - 1).Clone()
                            Next
                        Next
                    Case nodo.Nadd1 + nodo.N + nodo.Nadd
                        ' To split an mSolDx material, a half-thickness clone is inserted before
                        ' the original, which is halved too. nodo.M grows, and grid rows from the
                        ' split point onward move down by one.
                        Dim m As ClsMateriale = mSolDx.materiali(indVert - nodo.Madd1).Clone()
                        m.Spess *= 1 / 2
                        mSolDx.materiali(indVert - nodo.Madd1).Spess = m.Spess
                        mSolDx.materiali.Insert(indVert - nodo.Madd1, m)
                        nodo.M += +1
                        For i As Int32 = nodo.M - 1 To indVert - nodo.Madd1 + 1 Step -1
                            For j As Int32 = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                nodo.mat(i, j) = nodo.mat(i - 1, j).Clone
                            Next
                        Next
                End Select
            Case nodo.Madd1 + nodo.M To nodo.Madd1 + nodo.M + nodo.Madd - 1
                nodo.mat(indVert - nodo.Madd1, 0).Spess *= 1 / 2
                nodo.Madd += 1
                For i As Int32 = nodo.M + nodo.Madd - 1 To indVert + 1 - nodo.Madd1 Step -1
                    For j As Int32 = 0 To nodo.N + nodo.Nadd - 1
                        nodo.mat(i, j) = nodo.mat(i - 1, j).Clone()
                    Next
                Next

            Case nodo.Madd1 + nodo.M + nodo.Madd
                ' Splitting an mParInf material works the same way, but with grid columns and
                ' nodo.N.
                Dim m As ClsMateriale = mParInf.materiali(indOrizz - nodo.Nadd1).Clone
                m.Spess *= 1 / 2
                mParInf.materiali(indOrizz - nodo.Nadd1).Spess = m.Spess
                mParInf.materiali.Insert(indOrizz - nodo.Nadd1, m)
                nodo.N += +1
                For i As Int32 = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                    For j As Int32 = nodo.N - 1 To indOrizz - nodo.Nadd1 + 1 Step -1
                        nodo.mat(i, j) = nodo.mat(i, j - 1).Clone()
                    Next
                Next

        End Select
    End Sub

    ''' <summary>
    ''' Returns True unless a layer after index still has Lambda above 0; for bStrutt 3 with bDir
    ''' other than -1, it looks before index instead. Case 0 checks mParInf materials, case 2 sums
    ''' each later mParInf column's Lambda over the Madd1 rows, and case 3 sums each mSolDx row's
    ''' Lambda over the Nadd1 columns. Any other bStrutt returns True. Example: mParInf Lambdas 1,
    ''' 0, 0 with index 0 give True for case 0.
    ''' </summary>
    Public Overrides Function Best(bStrutt As Byte, bDir As Int32, index As Int32) As Boolean
        Dim bUlt As Boolean = True
        Dim lmd As Double = 0.0#

        Select Case bStrutt
            Case 0
                For i As Int32 = mParInf.materiali.Count - 1 To index + 1 Step -1
                    If mParInf.materiali(i).Lambda > 0 Then bUlt = False : Exit For
                Next

            Case 2
                For i As Int32 = mParInf.materiali.Count - 1 To index + 1 Step -1
                    lmd = 0
                    For j As Int32 = 0 To nodo.Madd1 - 1
                        lmd += nodo.mat(nodo.M + nodo.Madd + j, i).Lambda
                    Next
                    If lmd > 0 Then
                        bUlt = False
                        Exit For
                    End If
                Next


            Case 3
                If bDir = -1 Then
                    For i As Int32 = mSolDx.materiali.Count - 1 To index + 1 Step -1
                        lmd = 0
                        For j As Int32 = 0 To nodo.Nadd1 - 1
                            lmd += nodo.mat(i, nodo.N + nodo.Nadd + j).Lambda
                        Next
                        If lmd > 0 Then
                            bUlt = False
                            Exit For
                        End If
                    Next

                Else
                    For i As Int32 = 0 To index - 1
                        lmd = 0
                        For j As Int32 = 0 To nodo.Nadd1 - 1
                            lmd += nodo.mat(i, nodo.N + nodo.Nadd + j).Lambda
                        Next
                        If lmd > 0 Then
                            bUlt = False
                            Exit For
                        End If
                    Next
                End If
        End Select
        Return bUlt
    End Function

    ''' <summary>
    ''' Removes the layer or cell at display position (indOrizz, indVert) after a Yes/No prompt, and
    ''' returns unchanged on No. When a band or stack list would lose its last entry, the code
    ''' instead sets that entry's thickness to 0 or clears it with Annulla, so each count stays at
    ''' least 1. In the Madd1 and Nadd1 bands, a cell with Lambda 0 removes its whole row or column,
    ''' while a cell with Lambda clears only itself.
    ''' </summary>
    Public Overrides Sub ElimStrato(indOrizz As Int32, indVert As Int32)
        Select Case indVert
            Case 0 To nodo.Madd1 - 1
                If nodo.mat(nodo.Madd1 + nodo.M + nodo.Madd - 1 - indVert, indOrizz - nodo.Nadd1).Lambda = 0 Then
                    If System.Windows.Forms.MessageBox.Show("Eliminare l'intera riga?", "Elimina", Windows.Forms.MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
                    If nodo.Madd1 = 1 Then
                        nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - 1 - indVert, 0).Spess = 0
                        Exit Sub
                    End If
                    ' Rows after the removed one move back by one, then the band count drops.
                    For i As Int32 = nodo.M + nodo.Madd + nodo.Madd1 - 1 - indVert To nodo.M + nodo.Madd + nodo.Madd1 - 2
                        For j As Int32 = 0 To nodo.N
                            nodo.mat(i, j) = nodo.mat(i + 1, j).Clone()
                        Next
                    Next
                    nodo.Madd1 -= 1
                Else
                    If System.Windows.Forms.MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", Windows.Forms.MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
                    nodo.mat(nodo.Madd1 + nodo.M + nodo.Madd - 1 - indVert, indOrizz - nodo.Nadd1).Annulla()
                End If

            Case nodo.Madd1 To nodo.Madd1 + nodo.M - 1
                Select Case indOrizz
                    Case 0 To nodo.Nadd1 - 1
                        If nodo.mat(indVert - nodo.Madd1, nodo.Nadd1 + nodo.N + nodo.Nadd - 1 - indOrizz).Lambda = 0 Then
                            If System.Windows.Forms.MessageBox.Show("Eliminare l'intera riga?", "Elimina", Windows.Forms.MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
                            If nodo.Nadd1 = 1 Then
                                nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indOrizz).Spess = 0
                                Exit Sub
                            End If
                            For i As Int32 = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indOrizz To nodo.N + nodo.Nadd + nodo.Nadd1 - 2
                                For j As Int32 = 0 To nodo.M
                                    nodo.mat(j, i) = nodo.mat(j, i + 1).Clone()
                                Next
                            Next
                            nodo.Nadd1 -= 1
                        Else
                            If System.Windows.Forms.MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", Windows.Forms.MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
                            nodo.mat(indVert - nodo.Madd1, nodo.Nadd1 + nodo.N + nodo.Nadd - 1 - indOrizz).Annulla()
                        End If

                    Case nodo.Nadd1 + nodo.N To nodo.Nadd1 + nodo.N + nodo.Nadd - 1
                        ' In the Nadd band the whole column is removed whatever its Lambda; with
                        ' one Nadd column left, only its thickness is zeroed.
                        If System.Windows.Forms.MessageBox.Show("Eliminare l'intera riga?", "Elimina", Windows.Forms.MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
                        If nodo.Nadd = 1 Then
                            nodo.mat(0, indOrizz - nodo.Nadd1).Spess = 0
                            Exit Sub

                        End If
                        For i As Int32 = indOrizz - nodo.Nadd1 To nodo.N + nodo.Nadd + nodo.Nadd1 - 2
                            For j As Int32 = 0 To nodo.M - 1
                                nodo.mat(j, i) = nodo.mat(j, i + 1).Clone()
                            Next
                        Next
                        nodo.Nadd -= 1

                    Case nodo.Nadd1 + nodo.N + nodo.Nadd
                        If System.Windows.Forms.MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", Windows.Forms.MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
                        If nodo.M = 1 Then
                            mSolDx.materiali(0).Annulla()
                            Exit Sub
                        End If
                        ' The material leaves the list first, then the grid rows after it move up
                        ' by one and nodo.M drops, keeping the list and the rows in step.
                        mSolDx.materiali.RemoveAt(indVert - nodo.Madd1)
                        For i As Int32 = indVert - nodo.Madd1 + 1 To nodo.M + nodo.Madd - 1
                            For j As Int32 = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                ' When row 1 moves into row 0, row 0 keeps its own Spess, because
                                ' row 0 carries the thicknesses of the extra columns read by
                                ' CalcSpess and CalcDelta.
                                If i = 1 Then
                                    Dim s As Double = nodo.mat(i - 1, j).Spess
                                    nodo.mat(i - 1, j) = nodo.mat(i, j).Clone()
                                    nodo.mat(i - 1, j).Spess = s
                                Else
                                    nodo.mat(i - 1, j) = nodo.mat(i, j).Clone
                                End If
                            Next
                        Next
                        nodo.M -= 1
                End Select

            ' In the Madd band, a position under an mParInf column removes the whole row, while a
            ' position under an Nadd column clears only that cell.
            Case nodo.Madd1 + nodo.M To nodo.Madd1 + nodo.M + nodo.Madd - 1
                Select Case indOrizz
                    Case nodo.Nadd1 To nodo.N + nodo.Nadd1 - 1
                        If System.Windows.Forms.MessageBox.Show("Eliminare l'intera riga?", "Elimina", Windows.Forms.MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
                        If nodo.Madd = 1 Then
                            nodo.mat(indVert - nodo.Madd1, 0).Spess = 0
                            Exit Sub

                        End If
                        For i As Int32 = indVert - nodo.Madd1 To nodo.M + nodo.Madd - 2
                            For j As Int32 = 0 To nodo.N + nodo.Nadd - 1
                                If i = 0 Then
                                    Dim s As Double = nodo.mat(i, j).Spess
                                    nodo.mat(i, j) = nodo.mat(i + 1, j).Clone()
                                    nodo.mat(i, j).Spess = s
                                Else
                                    nodo.mat(i, j) = nodo.mat(i + 1, j).Clone()
                                End If
                            Next
                        Next
                        nodo.Madd -= 1

                    Case nodo.N + nodo.Nadd1 To nodo.N + nodo.Nadd1 + nodo.Nadd - 1
                        If System.Windows.Forms.MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", Windows.Forms.MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
                        nodo.mat(indVert - nodo.Madd1, indOrizz - nodo.Nadd1).Annulla()

                End Select
            Case nodo.Madd1 + nodo.M + nodo.Madd
                If System.Windows.Forms.MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", Windows.Forms.MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
                If nodo.N = 1 Then
                    mParInf.materiali(0).Annulla()
                    Exit Sub
                End If
                mParInf.materiali.RemoveAt(indOrizz - nodo.Nadd1)
                For i As Int32 = indOrizz - nodo.Nadd1 + 1 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                    For j As Int32 = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                        ' Column 0 likewise keeps its Spess when column 1 moves into it, since
                        ' column 0 carries the extra rows' thicknesses.
                        If i = 1 Then
                            Dim s As Double = nodo.mat(j, i - 1).Spess
                            nodo.mat(j, i - 1) = nodo.mat(j, i).Clone()
                            nodo.mat(j, i - 1).Spess = s
                        Else
                            nodo.mat(j, i - 1) = nodo.mat(j, i).Clone
                        End If
                    Next
                Next
                nodo.N -= 1

        End Select

    End Sub

    ''' <summary>
    ''' Splits cell counts into elFin's sections. N(0) is the Nadd1 columns. N(1) is the leading
    ''' mParInf materials whose first Madd1 cell also has Lambda, and N(2) the next run with Lambda.
    ''' N(3) and N(4) are the Nadd columns with and without Lambda in row M, and N(4) also holds
    ''' mSolDx's mNfix cells. M(0) to M(5) do the same along Y. It reads mSpessX, so CalcSpess must
    ''' run first, and it ends with elFin.Ridim.
    ''' </summary>
    Protected Overrides Sub Ridim()
        Dim n As Int32

        ReDim elFin.N(4), elFin.M(5)
        elFin.N(0) = 0
        For i As Int32 = nodo.N + nodo.Nadd To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
            elFin.N(0) += nodo.mat(0, i).nX
        Next

        elFin.N(1) = 0
        elFin.N(2) = 0
        If nodo.Madd1 = 0 Then
            For i As Int32 = 0 To mParInf.materiali.Count - 1
                elFin.N(2) += mParInf.materiali(i).nX
            Next
        Else
            n = 0
            ' VB's And evaluates both sides, so the condition would read materiali(n) at n =
            ' Count; the Exit While after each step leaves before the condition is tested again.
            While n < mParInf.materiali.Count And mParInf.materiali(n).Lambda > 0 And nodo.mat(nodo.M + nodo.Madd, n).Lambda > 0
                elFin.N(1) += mParInf.materiali(n).nX
                n += 1
                If n = mParInf.materiali.Count Then Exit While
            End While
            If n < mParInf.materiali.Count Then
                ' Counting stops at the first mParInf material with Lambda 0; materials after it
                ' fall in neither N(1) nor N(2).
                Do While mParInf.materiali(n).Lambda > 0
                    elFin.N(2) += mParInf.materiali(n).nX
                    n += 1
                    If n = mParInf.materiali.Count Then Exit Do
                Loop
            End If
        End If

        elFin.N(3) = 0
        elFin.N(4) = mNfix
        For i As Int32 = 0 To nodo.Nadd - 1
            ' Each Nadd column is classed by its cell in row M, the first Madd row.
            If nodo.mat(nodo.M, nodo.N + i).Lambda = 0 Then
                elFin.N(4) += nodo.mat(0, nodo.N + i).nX
            Else
                elFin.N(3) += nodo.mat(0, nodo.N + i).nX
            End If
        Next

        elFin.M(0) = mNfix
        elFin.M(1) = 0
        For i As Int32 = 0 To nodo.Madd - 1
            ' Each Madd row is classed by its cell in column N, the first Nadd column; M(0) starts
            ' from the mNfix cells over mParInf's length.
            If nodo.mat(nodo.M + i, nodo.N).Lambda = 0 Then
                elFin.M(0) += nodo.mat(nodo.M + i, 0).nY
            Else
                elFin.M(1) += nodo.mat(nodo.M + i, 0).nY
            End If
        Next
        ' After these two merges, N(3) and M(1) are either both zero or both nonzero. With no Nadd
        ' cells that have Lambda, the Madd cells join M(0); with no Madd cells left in M(1), the
        ' Nadd cells join N(4). Example: N(3)=0 and M(1)=4 give M(0)+=4 and M(1)=0.
        If elFin.N(3) = 0 Then
            elFin.M(0) += elFin.M(1)
            elFin.M(1) = 0
        End If
        If elFin.M(1) = 0 Then
            elFin.N(4) += elFin.N(3)
            elFin.N(3) = 0
        End If

        elFin.M(2) = 0
        elFin.M(3) = 0
        elFin.M(4) = 0

        ' When the Nadd1 band has thickness, mSolDx materials are split in order into three
        ' groups. M(4) takes the leading ones with Lambda and thickness whose first Nadd1 cell has
        ' Lambda 0. M(3) takes the following ones whose Nadd1 cell has Lambda, or which have zero
        ' thickness. M(2) takes the next ones with Lambda. Without Nadd1 thickness, every mSolDx
        ' cell goes to M(3).
        If mSpessX(0) <> 0 Then

            n = 0
            While n < mSolDx.materiali.Count And ((mSolDx.materiali(n).Lambda > 0 And mSolDx.materiali(n).Spess > 0) And nodo.mat(n, nodo.N + nodo.Nadd).Lambda = 0)
                elFin.M(4) += mSolDx.materiali(n).nY
                n += 1
                If n = mSolDx.materiali.Count Then Exit While
            End While
            If n < mSolDx.materiali.Count Then
                Do While n < mSolDx.materiali.Count And ((mSolDx.materiali(n).Lambda > 0 And nodo.mat(n, nodo.N + nodo.Nadd).Lambda > 0) Or mSolDx.materiali(n).Spess = 0)
                    elFin.M(3) += mSolDx.materiali(n).nY
                    n += 1
                    If n = mSolDx.materiali.Count Then Exit Do
                Loop
            End If
            If n < mSolDx.materiali.Count Then
                Do While n < mSolDx.materiali.Count And (mSolDx.materiali(n).Lambda > 0)
                    elFin.M(2) += mSolDx.materiali(n).nY
                    n += 1
                    If n = mSolDx.materiali.Count Then Exit Do
                Loop
            End If
        Else
            For i As Int32 = 0 To mSolDx.materiali.Count - 1
                elFin.M(3) += mSolDx.materiali(i).nY
            Next
        End If
        ' M(5) is the total cell count of the Madd1 rows.
        elFin.M(5) = nodo.mat(nodo.M + nodo.Madd, 0).nY
        For i As Int32 = 1 To nodo.Madd1 - 1
            elFin.M(5) += nodo.mat(nodo.M + nodo.Madd + i, 0).nY
        Next
        ' If that total is one cell, the first Madd1 row is split into two cells of half height,
        ' so M(5) is never left at 1.
        If elFin.M(5) = 1 Then
            nodo.mat(nodo.M + nodo.Madd, 0).nY = 2
            nodo.mat(nodo.M + nodo.Madd, 0).deltaY /= 2
            elFin.M(5) = 2
        End If
        elFin.Ridim()
    End Sub

    ''' <summary>
    ''' Returns {code, column, row}, all -1 when every check passes. Code 0 means equal
    ''' temperatures, 1 an empty mParInf list and 2 an empty mSolDx list. Otherwise code stays -1,
    ''' and column and row give the display position, as GetMat reads it, of the first conflict
    ''' found: usually a cell with thickness but Lambda 0. It can also write to nodo.mat, through
    ''' the Lambda sums below.
    ''' </summary>
    Public Overrides Function ValidaMat() As Int32()
        Dim index As Int32
        Dim err As Int32() = New Int32() {-1, -1, -1}

        If cli.Temper(0) = cli.Temper(1) Then
            err(0) = 0
            Return err
        End If

        If mParInf.materiali.Count = 0 Then
            err(0) = 1
            Return err
        End If
        If mSolDx.materiali.Count = 0 Then
            err(0) = 2
            Return err
        End If

        For Each mtr As ClsMateriale In mParInf.materiali
            If mtr.Spess > 0 AndAlso mtr.Lambda = 0 Then
                ' Row mSolDx.Count+Madd+Madd1 is the bottom display row, where mParInf's materials
                ' are shown.
                err(1) = index + nodo.Nadd1
                err(2) = mSolDx.materiali.Count + nodo.Madd + nodo.Madd1
                Return err
            End If
            index += 1
        Next


        index = 0
        For Each mtr As ClsMateriale In mSolDx.materiali

            If mtr.Spess > 0 AndAlso mtr.Lambda = 0 Then
                ' Column mParInf.Count+Nadd+Nadd1 is the last display column, where mSolDx's
                ' materials are shown.
                err(1) = mParInf.materiali.Count + nodo.Nadd + nodo.Nadd1
                err(2) = index + nodo.Madd1
                Return err
            End If
            index += 1
        Next
        ' ricerca incontro strato strutturale con strato isolante solo sul semipiano di dx
        For index = 0 To mSolDx.materiali.Count - 1
            ' Every crossing of an mSolDx material and an mParInf material, both with thickness,
            ' must have Lambda above 0.
            If mSolDx.materiali(index).Spess > 0 Then
                For j = 0 To mParInf.materiali.Count - 1
                    If mParInf.materiali(j).Spess > 0 AndAlso nodo.mat(index, j).Lambda = 0 Then
                        err(1) = j + nodo.Nadd1
                        err(2) = index + nodo.Madd1
                        Return err
                    End If
                Next
            End If
        Next


        If nodo.Madd1 > 0 Then
            Dim s As Double
            ' When the first Madd1 row has no thickness, the other Madd1 rows' Lambdas are added
            ' into its cells. This writes to nodo.mat, and the Lambda tests below, in Ridim and in
            ' DefLambda then read the summed values.
            If nodo.mat(nodo.M + nodo.Madd, 0).Spess = 0 Then
                For index = 0 To mParInf.materiali.Count - 1
                    For j = 1 To nodo.Madd1 - 1
                        With nodo.mat(nodo.M + nodo.Madd, index)
                            .Lambda += nodo.mat(nodo.M + nodo.Madd + j, index).Lambda
                        End With
                    Next
                Next
            End If
            ' ricerca incontro strato strutturale con strato isolante solo sul semipiano sup
            For index = 0 To mParInf.materiali.Count - 1
                ' Best(2) returns False when some later column has Lambda in the Madd1 rows. For
                ' such a column with thickness, every Madd1 row with thickness needs Lambda in
                ' this column; the row is reported in reversed display order.
                If mParInf.materiali(index).Spess > 0 AndAlso Not Best(2, -1, index) Then
                    For i = nodo.M + nodo.Madd To nodo.M + nodo.Madd + nodo.Madd1 - 1
                        If nodo.mat(i, 0).Spess > 0 And nodo.mat(i, index).Lambda = 0 Then
                            err(1) = index + nodo.Nadd1
                            err(2) = nodo.M + nodo.Madd + nodo.Madd1 - 1 - i
                            Return err
                        End If
                    Next
                End If
            Next

            For i = nodo.M + nodo.Madd To nodo.M + nodo.Madd + nodo.Madd1 - 1
                ' A Madd1 row with thickness whose Lambdas sum to 0 across all mParInf columns is
                ' reported at column Nadd1, the first mParInf display column.
                If nodo.mat(i, 0).Spess > 0 Then
                    s = 0
                    For j = 0 To mParInf.materiali.Count - 1
                        s += nodo.mat(i, j).Lambda
                    Next
                    If s = 0 Then
                        err(1) = nodo.Nadd1
                        err(2) = nodo.M + nodo.Madd + nodo.Madd1 - 1 - i
                        Return err
                    End If
                End If
            Next
            For index = 0 To mParInf.materiali.Count - 1
                ' If the first Madd1 row lacks Lambda in a column, no later Madd1 row may have it
                ' there; this is reported at display row Madd1-1, which shows the first Madd1 row.
                ' If the first row does have Lambda, later cells with thickness in that column
                ' need it too.
                If nodo.mat(nodo.M + nodo.Madd, index).Lambda = 0 Then
                    For j = nodo.M + nodo.Madd + 1 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                        If nodo.mat(j, index).Lambda > 0 Then
                            err(1) = index + nodo.Nadd1
                            err(2) = nodo.Madd1 - 1
                            Return err
                        End If
                    Next
                Else
                    For j = nodo.M + nodo.Madd + 1 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                        If nodo.mat(j, index).Spess > 0 AndAlso nodo.mat(j, index).Lambda = 0 Then
                            err(1) = index + nodo.Nadd1
                            err(2) = nodo.M + nodo.Madd + nodo.Madd1 - 1 - j
                            Return err
                        End If
                    Next
                End If

            Next

        End If
        ' Runs the same checks for the Nadd1 columns against the mSolDx rows.
        If nodo.Nadd1 > 0 Then
            Dim s As Double
            If nodo.mat(0, nodo.N + nodo.Nadd).Spess = 0 Then
                For index = 0 To mSolDx.materiali.Count - 1
                    For j = 1 To nodo.Nadd1 - 1
                        nodo.mat(index, nodo.N + nodo.Nadd).Lambda += nodo.mat(index, nodo.N + nodo.Nadd + j).Lambda
                    Next
                Next
            End If
            ' ricerca incontro strato strutturale con strato isolante solo sul semipiano sx
            For index = 0 To mSolDx.materiali.Count - 1
                ' Best(3,1) looks at rows before index and Best(3,-1) at rows after it. The cell
                ' test runs only when both find Lambda in the Nadd1 band, that is, when the row is
                ' neither the first nor the last row with Lambda there.
                If mSolDx.materiali(index).Spess > 0 AndAlso Not (Best(3, 1, index) Or Best(3, -1, index)) Then
                    For i = nodo.N + nodo.Nadd To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                        If nodo.mat(0, i).Spess > 0 And nodo.mat(index, i).Lambda = 0 Then
                            err(1) = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - i
                            err(2) = index + nodo.Madd1
                            Return err
                        End If
                    Next
                End If
            Next
            For i = nodo.N + nodo.Nadd To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                If nodo.mat(0, i).Spess > 0 Then
                    s = 0
                    For j = 0 To mSolDx.materiali.Count - 1
                        s += nodo.mat(j, i).Lambda
                    Next
                    If s = 0 Then
                        err(1) = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - i
                        err(2) = nodo.Madd1
                        Return err
                    End If
                End If
            Next
            For index = 0 To mSolDx.materiali.Count - 1
                If nodo.mat(index, nodo.N + nodo.Nadd).Lambda = 0 Then
                    For j = nodo.N + nodo.Nadd + 1 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                        If nodo.mat(index, j).Lambda > 0 Then
                            err(1) = nodo.Nadd1 - 1
                            err(2) = index + nodo.Madd1
                            Return err
                        End If
                    Next
                Else
                    For j = nodo.N + nodo.Nadd + 1 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                        If nodo.mat(0, j).Spess > 0 AndAlso nodo.mat(index, j).Lambda = 0 Then
                            err(1) = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - j
                            err(2) = index + nodo.Madd1
                            Return err
                        End If
                    Next
                End If

            Next
        End If
        ' Each Madd row with thickness needs Lambda under every mParInf material with thickness;
        ' the next loop makes the same demand of Nadd columns under mSolDx materials.
        For index = nodo.M To nodo.M + nodo.Madd - 1
            If nodo.mat(index, 0).Spess > 0 Then
                For j = 0 To mParInf.materiali.Count - 1
                    If mParInf.materiali(j).Spess > 0 AndAlso nodo.mat(index, j).Lambda = 0 Then
                        err(1) = j + nodo.Nadd1
                        err(2) = index + nodo.Madd1
                        Return err
                    End If
                Next
            End If
        Next
        For index = nodo.N To nodo.N + nodo.Nadd - 1
            If nodo.mat(0, index).Spess > 0 Then
                For j = 0 To mSolDx.materiali.Count - 1
                    If mSolDx.materiali(j).Spess > 0 AndAlso nodo.mat(j, index).Lambda = 0 Then
                        err(1) = index + nodo.Nadd1
                        err(2) = j + nodo.Madd1
                        Return err
                    End If
                Next
            End If
        Next

        Return err
    End Function

    ''' <summary>
    ''' Builds the default layout: one material 0.3 thick in each stack, one row or column in every
    ''' band, and elFin as a ClsElFinR. Tipo then gives some bands an initial thickness: 1 sets the
    ''' first Madd1 row and 3 the first Nadd1 column. 2 and 4 add bands 0.1 thick in Madd and Nadd
    ''' to those, and 5 and 6 combine both sides. Any other Tipo sets none here.
    ''' </summary>
    Public Sub New(ti As Int32)
        MyBase.New("R", ti)
        Dim m As ClsMateriale
        elFin = New ClsElFinR()

        m = New ClsMateriale()
        m.Spess = 0.3
        mParInf.materiali.Add(m)
        m = New ClsMateriale()
        m.Spess = 0.3
        mSolDx.materiali.Add(m)
        mSolDx.Orient = 0
        nodo.M = 1
        nodo.N = 1
        nodo.Madd = 1
        nodo.Nadd = 1
        nodo.Madd1 = 1
        nodo.Nadd1 = 1
        Select Case Tipo
            Case 1
                ' With M, N and every band count at 1, row M+1 is the first Madd1 row and column
                ' N+1 the first Nadd1 column.
                nodo.mat(nodo.M + 1, 0).Spess = 0.3
            Case 2
                nodo.mat(nodo.M, 0).Spess = 0.1
                nodo.mat(nodo.M + 1, 0).Spess = 0.3
                nodo.mat(0, nodo.N).Spess = 0.1
            Case 3
                nodo.mat(0, nodo.N + 1).Spess = 0.3
            Case 4
                nodo.mat(0, nodo.N).Spess = 0.1
                nodo.mat(0, nodo.N + 1).Spess = 0.3
                nodo.mat(nodo.M, 0).Spess = 0.1
            Case 5
                nodo.mat(nodo.M + 1, 0).Spess = 0.3
                nodo.mat(0, nodo.N + 1).Spess = 0.3
            Case 6
                nodo.mat(nodo.M, 0).Spess = 0.1
                nodo.mat(nodo.M + 1, 0).Spess = 0.3
                nodo.mat(0, nodo.N).Spess = 0.1
                nodo.mat(0, nodo.N + 1).Spess = 0.3
        End Select

    End Sub

    ''' <summary>
    ''' Maps a display position to the Clone of the stored material, using the band layout shared
    ''' with SetMat, DivStrato and ElimStrato. Positions outside the layout, such as Madd1 rows
    ''' beyond mParInf's columns, return a newly constructed ClsMateriale. Example with every count
    ''' at 1: (0,0) is blank, (1,0) is the Madd1 cell over mParInf, (3,1) is mSolDx's material and
    ''' (1,3) is mParInf's.
    ''' </summary>
    Protected Overrides Function GetMat(indX As Int32, indY As Int32) As ClsMateriale
        Dim mtr As New ClsMateriale
        Select Case indY
            Case 0 To nodo.Madd1 - 1
                If indX >= nodo.Nadd1 And indX < mParInf.materiali.Count + nodo.Nadd1 Then
                    mtr = nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - 1 - indY, indX - nodo.Nadd1).Clone()
                End If
            Case nodo.Madd1 To nodo.Madd1 + mSolDx.materiali.Count - 1
                Select Case indX
                    Case 0 To nodo.Nadd1 - 1
                        mtr = nodo.mat(indY - nodo.Madd1, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indX).Clone()
                    Case nodo.Nadd1 To nodo.Nadd1 + mParInf.materiali.Count + nodo.Nadd - 1
                        mtr = nodo.mat(indY - nodo.Madd1, indX - nodo.Nadd1).Clone()
                    Case nodo.Nadd1 + mParInf.materiali.Count + nodo.Nadd
                        mtr = mSolDx.materiali(indY - nodo.Madd1).Clone()
                End Select
            Case mSolDx.materiali.Count + nodo.Madd1 To mSolDx.materiali.Count + nodo.Madd1 + nodo.Madd - 1
                If indX >= nodo.Nadd1 And indX < mParInf.materiali.Count + nodo.Nadd + nodo.Nadd1 Then
                    mtr = nodo.mat(indY - nodo.Madd1, indX - nodo.Nadd1).Clone
                End If
            Case mSolDx.materiali.Count + nodo.Madd1 + nodo.Madd
                If indX >= nodo.Nadd1 And indX < mParInf.materiali.Count + nodo.Nadd1 Then
                    mtr = mParInf.materiali(indX - nodo.Nadd1).Clone
                End If
        End Select
        Return mtr
    End Function

    ''' <summary>
    ''' Stores a Clone of mtr at a display position, using GetMat's layout. It keeps the old cell's
    ''' thickness whenever that was above 0, because a cell's Spess can carry its whole band's
    ''' thickness. It then refreshes both stacks' totals. Positions outside the layout change
    ''' nothing except those CalcTot calls.
    ''' </summary>
    Protected Overrides Sub SetMat(indX As Int32, indY As Int32, ByRef mtr As ClsMateriale)
        Dim spess As Double
        Select Case indY
            Case 0 To nodo.Madd1 - 1
                If indX >= nodo.Nadd1 And indX <= mParInf.materiali.Count + nodo.Nadd1 - 1 Then
                    ' Madd1 rows are reversed here too, matching GetMat, so display row indY is
                    ' array row M+Madd+Madd1-1-indY.
                    spess = nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - 1 - indY, indX - nodo.Nadd1).Spess
                    nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - 1 - indY, indX - nodo.Nadd1) = mtr.Clone()
                    If spess > 0 Then nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - 1 - indY, indX - nodo.Nadd1).Spess = spess
                End If
            Case nodo.Madd1 To mSolDx.materiali.Count + nodo.Madd1 - 1
                Select Case indX
                    Case 0 To nodo.Nadd1 - 1
                        spess = nodo.mat(indY - nodo.Madd1, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indX).Spess
                        nodo.mat(indY - nodo.Madd1, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indX) = mtr.Clone()
                        If spess > 0 Then nodo.mat(indY - nodo.Madd1, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indX).Spess = spess
                    Case nodo.Nadd1 To mParInf.materiali.Count + nodo.Nadd1 + nodo.Nadd - 1
                        spess = nodo.mat(indY - nodo.Madd1, indX - nodo.Nadd1).Spess
                        nodo.mat(indY - nodo.Madd1, indX - nodo.Nadd1) = mtr.Clone()
                        If spess > 0 Then nodo.mat(indY - nodo.Madd1, indX - nodo.Nadd1).Spess = spess
                    Case mParInf.materiali.Count + nodo.Nadd1 + nodo.Nadd
                        spess = mSolDx.materiali(indY - nodo.Madd1).Spess
                        mSolDx.materiali(indY - nodo.Madd1) = mtr.Clone()
                        If spess > 0 Then mSolDx.materiali(indY - nodo.Madd1).Spess = spess
                End Select
            Case mSolDx.materiali.Count + nodo.Madd1 To mSolDx.materiali.Count + nodo.Madd1 + nodo.Madd - 1
                If indX >= nodo.Nadd1 And indX < mParInf.materiali.Count + nodo.Nadd1 + nodo.Nadd Then
                    spess = nodo.mat(indY - nodo.Madd1, indX - nodo.Nadd1).Spess
                    nodo.mat(indY - nodo.Madd1, indX - nodo.Nadd1) = mtr.Clone
                    If spess > 0 Then nodo.mat(indY - nodo.Madd1, indX - nodo.Nadd1).Spess = spess
                End If
            Case mSolDx.materiali.Count + nodo.Madd1 + nodo.Madd
                If indX >= nodo.Nadd1 And indX < mParInf.materiali.Count + nodo.Nadd1 Then
                    spess = mParInf.materiali(indX - nodo.Nadd1).Spess
                    mParInf.materiali(indX - nodo.Nadd1) = mtr.Clone
                    If spess > 0 Then mParInf.materiali(indX - nodo.Nadd1).Spess = spess
                End If
        End Select
        mParInf.CalcTot()
        mSolDx.CalcTot()
    End Sub

End Class
