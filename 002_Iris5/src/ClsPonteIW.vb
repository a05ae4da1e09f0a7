' Models a junction of a left wall (mSolSx), a right wall (mSolDx) and mParInf, whose layers run
' along X, on a display grid. Its X indices run: left wall, left added columns, mParInf layers,
' right added columns, right wall. Its Y indices run: wall layers, added rows, mParInf row.
' GetMat, SetMat, DivStrato and ElimStrato translate grid indices into the three layer lists and
' the shared nodo.mat table, where left added columns sit after the right ones in reverse order,
' row 0 holds column thicknesses and column 0 holds added-row thicknesses. Meshing needs CalcDelta
' (cell counts) before Ridim (block sizes), then DefDeltaElFin and DefLambda walking slots in one
' agreed order so their running indices match. CalcSpess gives cumulative coordinates, ValidaMat
' reports the first cell lacking Lambda, and DefRs picks per-side resistances.
Option Strict Off
Option Explicit On

Imports System.Math
Imports it.zenvozo.base
Public Class ClsPonteIW
    Inherits ClsPonte

    ''' <summary>
    ''' Sets the Rse/Rsi values for one boundary Index (0, 1 or 2), then recomputes CalcU on all
    ''' three parts. Bint values 0 and 10 take the elFin.Rse path. Otherwise mTipo above 2 gives
    ''' RsiV, and lower mTipo chooses RsiOb or RsiOa by comparing Temper(0) with the neighbouring
    ''' temperature.
    ''' </summary>
    Public Overrides Sub DefRs(Index As Integer)
        Select Case Index
            Case 0
                If cli.Bint(0) = 0 Or cli.Bint(0) = 10 Then
                    mSolSx.Rse = elFin.Rse
                    mSolDx.Rse = elFin.Rse
                Else
                    If mTipo > 2 Then
                        mSolSx.Rse = elFin.RsiV
                        mSolDx.Rse = elFin.RsiV
                    Else
                        ' Ties go to RsiOb here (>=), while Index 1 and 2 use a strict > and send
                        ' ties to RsiOa. With Temper(0) = Temper(1) = 20, this branch sets
                        ' mSolSx.Rse = RsiOb, but Index 1 sets mSolSx.Rsi = RsiOa.
                        If cli.Temper(0) >= cli.Temper(1) Then
                            mSolSx.Rse = elFin.RsiOb
                        Else
                            mSolSx.Rse = elFin.RsiOa
                        End If
                        If cli.Temper(0) >= cli.Temper(2) Then
                            mSolDx.Rse = elFin.RsiOb
                        Else
                            mSolDx.Rse = elFin.RsiOa
                        End If
                    End If

                End If
            Case 1
                If cli.Bint(1) = 0 Or cli.Bint(1) = 10 Then
                    mSolSx.Rsi = elFin.Rse
                    mParInf.Rse = elFin.Rse
                Else
                    If mTipo > 2 Then
                        mSolSx.Rsi = elFin.RsiV
                    Else
                        If cli.Temper(0) > cli.Temper(1) Then
                            mSolSx.Rsi = elFin.RsiOb
                        Else
                            mSolSx.Rsi = elFin.RsiOa
                        End If
                    End If

                    ' Once Bint(1) is neither 0 nor 10, mParInf.Rse takes RsiV whatever mTipo or
                    ' the temperatures are; Index 2 does the same for mParInf.Rsi.
                    mParInf.Rse = elFin.RsiV
                End If
            Case 2
                If cli.Bint(2) = 0 Or cli.Bint(2) = 10 Then
                    mSolDx.Rsi = elFin.Rse
                    mParInf.Rsi = elFin.Rse
                Else
                    If mTipo > 2 Then
                        mSolDx.Rsi = elFin.RsiV
                    Else
                        If cli.Temper(0) > cli.Temper(2) Then
                            mSolDx.Rsi = elFin.RsiOb
                        Else
                            mSolDx.Rsi = elFin.RsiOa
                        End If
                    End If

                    mParInf.Rsi = elFin.RsiV
                End If
        End Select
        ' All three parts are recomputed whatever Index was, so a caller need not know which parts
        ' the chosen branch touched.
        mParInf.CalcU()
        mSolDx.CalcU()
        mSolSx.CalcU()
    End Sub
    ''' <summary>
    ''' After the base pass, sizes the mesh of the added columns and rows. Each gets mNfix cells
    ''' scaled by its thickness relative to mParInf (columns) or mSolDx (rows), with at least one
    ''' cell and an even width. Example: mNfix = 10, Spess = 0.1, mParInf.Spess = 0.3 gives 3.33,
    ''' stored in the Integer n as 3, so nX = 3 and deltaX ≈ 0.0333.
    ''' </summary>
    Protected Overrides Sub CalcDelta()
        Dim i, n As Integer
        MyBase.CalcDelta()
        For i = nodo.N To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
            ' Slots with zero thickness are skipped and keep whatever nX and deltaX they already
            ' had.
            If nodo.mat(0, i).Spess > 0 Then
                n = mNfix * nodo.mat(0, i).Spess / mParInf.Spess
                ' A thin slot can round to 0 cells; the floor of 1 keeps the division below from
                ' being by zero.
                If n < 1 Then n = 1
                nodo.mat(0, i).nX = n
                nodo.mat(0, i).deltaX = nodo.mat(0, i).Spess / n
            End If
        Next
        ' Added rows keep their thickness in column 0, so only that column's nY and deltaY are
        ' set.
        For i = nodo.M To nodo.M + nodo.Madd - 1
            If nodo.mat(i, 0).Spess > 0 Then
                n = mNfix * nodo.mat(i, 0).Spess / mSolDx.Spess
                If n < 1 Then n = 1
                nodo.mat(i, 0).nY = n
                nodo.mat(i, 0).deltaY = nodo.mat(i, 0).Spess / n
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns False for every argument combination.
    ''' </summary>
    Public Overrides Function Best(ByVal bStrutt As Byte, ByVal bDir As Integer, ByVal index As Integer) As Boolean
        Best = False
    End Function

    ''' <summary>
    ''' Refreshes totals and builds cumulative edge coordinates. mSpessX holds five X boundaries
    ''' (left wall length, left added columns, mParInf thickness, right added columns, right wall
    ''' length) and mSpessY holds three. Example: Lungh 1, one 0.1 left column, mParInf 0.3, one 0.1
    ''' right column and right Lungh 1 give 1, 1.1, 1.4, 1.5, 2.5.
    ''' </summary>
    Public Overrides Sub CalcSpess()
        Dim i As Integer
        mParInf.CalcTot()
        mSolDx.CalcTot()
        mSolSx.CalcTot()
        mSpessSolDx = SpessMat(mSolDx)
        mSpessSolSx = SpessMat(mSolSx)
        ' If any of the three parts has zero total thickness, the coordinate arrays are not
        ' rebuilt and keep their earlier contents.
        If mParInf.Spess * mSolDx.Spess * mSolSx.Spess <> 0 Then
            ReDim mSpessX(4)
            ReDim mSpessY(2)

            mSpessX(0) = mSolSx.Lungh
            mSpessX(1) = mSpessX(0)
            For i = 0 To nodo.Nadd1 - 1
                ' Left added columns are read from the tail of nodo.mat, after the right ones;
                ' order does not matter for a sum.
                mSpessX(1) += nodo.mat(0, nodo.N + nodo.Nadd + i).Spess
            Next
            mSpessX(2) = mSpessX(1) + mParInf.Spess
            mSpessX(3) = mSpessX(2)
            For i = 0 To nodo.Nadd - 1
                mSpessX(3) += nodo.mat(0, nodo.N + i).Spess
            Next
            mSpessX(4) = mSpessX(3) + mSolDx.Lungh

            mSpessY(0) = mParInf.Lungh
            mSpessY(1) = mSpessY(0)
            For i = 0 To nodo.Madd - 1
                mSpessY(1) += nodo.mat(nodo.M + i, 0).Spess
            Next
            ' Only mSolDx.Spess enters the height; the thickness of mSolSx is not used here.
            mSpessY(2) = mSpessY(1) + mSolDx.Spess
        End If
    End Sub
    ''' <summary>
    ''' Fills elFin.deltaX and deltaY from index 1 in mesh order; n starts at mNfix, leaving the
    ''' first mNfix cells to the MeshGeom call. X runs left to right: left-wall stretch, left added
    ''' columns in display order, mParInf layers, right added columns, right-wall stretch. Y starts
    ''' with the mParInf stretch, then takes added rows and wall layers from last index to first,
    ''' the reverse of the display order.
    ''' </summary>
    Protected Overrides Sub DefDeltaElFin()
        Dim i, j, n, st As Integer
        elFin.MeshGeom(5, mNfix, mSolSx.Lungh, elFin.deltaX, 0, True)
        n = mNfix
        ' Counting down from Nadd1-1 visits stored columns from the tail backwards, which is
        ' display order 1..Nadd1, because GetMat maps indX to N+Nadd+Nadd1-indX.
        For i = nodo.Nadd1 - 1 To 0 Step -1
            With elFin
                st = n + 1
                n += nodo.mat(0, nodo.N + nodo.Nadd + i).nX
                For j = st To n
                    .deltaX(j) = nodo.mat(0, nodo.N + nodo.Nadd + i).deltaX
                Next
            End With
        Next
        For i = 0 To mParInf.materiali.Count - 1

            With elFin
                st = n + 1
                n += mParInf.materiali(i).nX
                For j = st To n
                    .deltaX(j) = mParInf.materiali(i).deltaX
                Next
            End With
        Next
        For i = 0 To nodo.Nadd - 1
            With elFin
                st = n + 1
                n += nodo.mat(0, nodo.N + i).nX
                For j = st To n
                    .deltaX(j) = nodo.mat(0, nodo.N + i).deltaX
                Next
            End With
        Next

        ' The start offset N(0)+N(1)+N(2)-mNfix equals n at this point, since Ridim puts mNfix in
        ' both N(0) and N(2). The right-wall cells therefore follow the right added columns
        ' directly. Example: mNfix 10, a left column of 3, mParInf 5 and a right column of 3 give
        ' N = 13, 5, 13 and offset 21.
        elFin.MeshGeom(5, mNfix, mSolDx.Lungh, elFin.deltaX, elFin.N(0) + elFin.N(1) + elFin.N(2) - mNfix, False)

        elFin.MeshGeom(5, mNfix, mParInf.Lungh, elFin.deltaY, 0, True)
        n = mNfix
        ' Added rows run from last to first, the same order DefLambda uses, so each deltaY matches
        ' the row whose Lambda is written at that height.
        For i = nodo.Madd - 1 To 0 Step -1
            With elFin
                st = n + 1
                n += nodo.mat(nodo.M + i, 0).nY
                For j = st To n
                    .deltaY(j) = nodo.mat(nodo.M + i, 0).deltaY
                Next
            End With
        Next
        ' Wall layers also run last to first, so the layer at display row 0 fills the last cells
        ' of deltaY.
        For i = mSolDx.materiali.Count - 1 To 0 Step -1
            With elFin
                st = n + 1
                n += mSolDx.materiali(i).nY
                For j = st To n
                    .deltaY(j) = mSolDx.materiali(i).deltaY
                Next
            End With
        Next

    End Sub
    ''' <summary>
    ''' Writes Lambda and mu1 = 1/Mu for every element through one running index n, row by row in
    ''' the same vertical order as deltaY. The first mNfix rows and the added rows span only the
    ''' mParInf columns. Each wall-layer row spans the full width: mNfix cells of the mSolSx layer,
    ''' left added columns, mParInf columns, right added columns and mNfix cells of the mSolDx
    ''' layer.
    ''' </summary>
    Protected Overrides Sub DefLambda()
        Dim i, j, k, h, n, nr, nc, sr, st As Integer
        n = 0
        nr = mNfix
        For i = 1 To nr
            With elFin
                nc = 0
                For k = 0 To mParInf.materiali.Count - 1
                    ' In this block and the next, layers with Lambda 0 contribute no cells, so n
                    ' advances only over layers that have one. ValidaMat rejects mParInf layers
                    ' that have thickness but Lambda 0.
                    If mParInf.materiali(k).Lambda > 0 Then
                        st = nc + 1
                        nc += mParInf.materiali(k).nX
                        For j = st To nc
                            n += 1
                            .Lambda(n) = mParInf.materiali(k).Lambda
                            .mu1(n) = 1 / mParInf.materiali(k).Mu
                        Next
                    End If
                Next
            End With
        Next

        ' Each added row M+i is repeated over its nY mesh rows. Column widths still come from the
        ' nX of mParInf, while the material comes from nodo.mat(M+i, k).
        For i = nodo.Madd - 1 To 0 Step -1
            sr = nr + 1
            nr += nodo.mat(nodo.M + i, 0).nY
            For h = sr To nr
                With elFin
                    nc = 0
                    For k = 0 To mParInf.materiali.Count - 1
                        If mParInf.materiali(k).Lambda > 0 Then
                            st = nc + 1
                            nc += mParInf.materiali(k).nX
                            For j = st To nc
                                n += 1
                                .Lambda(n) = nodo.mat(nodo.M + i, k).Lambda
                                .mu1(n) = 1 / nodo.mat(nodo.M + i, k).Mu
                            Next
                        End If
                    Next
                End With
            Next
        Next

        ' Indexes mSolSx.materiali with the same i as mSolDx, relying on DivStrato and ElimStrato
        ' inserting or removing wall layers in both lists together.
        For i = mSolDx.materiali.Count - 1 To 0 Step -1
            sr = nr + 1
            nr += mSolDx.materiali(i).nY
            For h = sr To nr
                With elFin
                    nc = mNfix
                    For j = 1 To nc
                        n += 1
                        .Lambda(n) = mSolSx.materiali(i).Lambda
                        .mu1(n) = 1 / mSolSx.materiali(i).Mu
                    Next
                    ' For left added columns, widths come from row 0 of the stored column and the
                    ' material from wall row i of that same column.
                    For k = nodo.Nadd1 - 1 To 0 Step -1
                        st = nc + 1
                        nc += nodo.mat(0, nodo.N + nodo.Nadd + k).nX
                        For j = st To nc
                            n += 1
                            .Lambda(n) = nodo.mat(i, nodo.N + nodo.Nadd + k).Lambda
                            .mu1(n) = 1 / nodo.mat(i, nodo.N + nodo.Nadd + k).Mu
                        Next
                    Next
                    ' Unlike the first two blocks, every mParInf layer is emitted here, with no
                    ' Lambda > 0 check.
                    For k = 0 To mParInf.materiali.Count - 1
                        st = nc + 1
                        nc += mParInf.materiali(k).nX
                        For j = st To nc
                            n += 1
                            .Lambda(n) = nodo.mat(i, k).Lambda
                            .mu1(n) = 1 / nodo.mat(i, k).Mu
                        Next
                    Next
                    For k = 0 To nodo.Nadd - 1
                        st = nc + 1
                        nc += nodo.mat(0, nodo.N + k).nX
                        For j = st To nc
                            n += 1
                            .Lambda(n) = nodo.mat(i, nodo.N + k).Lambda
                            .mu1(n) = 1 / nodo.mat(i, nodo.N + k).Mu
                        Next
                    Next
                    ' The last mNfix cells of the row take the right wall layer, matching the
                    ' right-wall stretch that DefDeltaElFin places at offset N(0)+N(1)+N(2)-mNfix.
                    st = nc + 1
                    nc += mNfix
                    For j = st To nc
                        n += 1
                        .Lambda(n) = mSolDx.materiali(i).Lambda
                        .mu1(n) = 1 / mSolDx.materiali(i).Mu
                    Next
                End With
            Next
        Next
    End Sub
    ''' <summary>
    ''' Recomputes geometry and returns {total height, total width}, the last entries of mSpessY and
    ''' mSpessX. With the CalcSpess example, res(1) is 2.5.
    ''' </summary>
    Public Overrides Function DimPonte() As Double()
        Dim res(1) As Double
        CalcSpess()
        res(0) = mSpessY(2)
        res(1) = mSpessX(4)
        DimPonte = res
    End Function
    ''' <summary>
    ''' Splits the clicked layer, column or row into two equal halves. The slot keeps half its
    ''' thickness, a copy with the other half goes next to it, and the matching nodo counter grows
    ''' by one. Later rows or columns of nodo.mat are moved by copying from the end backwards, so
    ''' nothing is overwritten before it is copied. Example: a 0.3 wall layer becomes two 0.15
    ''' layers.
    ''' </summary>
    Public Overrides Sub DivStrato(ByVal indOrizz As Integer, ByVal indVert As Integer)
        Dim mat As New ClsMateriale

        Select Case indVert
            Case 0 To nodo.M - 1 'verticale esterno
                Select Case indOrizz
                    ' A click on either wall splits both mSolDx and mSolSx at indVert, keeping
                    ' their layer lists the same length, as DefLambda requires.
                    Case 0, nodo.Nadd1 + nodo.N + nodo.Nadd + 1 'verticale esterno Bx o Dx
                        mat = mSolDx.materiali(indVert).Clone
                        mat.Spess = 0.5 * mat.Spess
                        mSolDx.materiali(indVert).Spess = mat.Spess
                        mSolDx.materiali.Insert(indVert, mat)
                        nodo.M += 1
                        ' Ends by copying row indVert into indVert+1 across all stored columns, so
                        ' the new row starts with the same materials.
                        For i As Integer = nodo.M - 1 To indVert + 1 Step -1
                            For j As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                nodo.mat(i, j) = nodo.mat(i - 1, j).Clone
                            Next
                        Next
                        mat = mSolSx.materiali(indVert).Clone
                        mat.Spess = 0.5 * mat.Spess
                        mSolSx.materiali(indVert).Spess = mat.Spess
                        mSolSx.materiali.Insert(indVert, mat)
                    Case 1 To nodo.Nadd1 'nodi a bx : solo verticale
                        ' Halves the stored column behind display column indOrizz. The copy loop
                        ' then duplicates it, and after Nadd1 grows the two halves sit at display
                        ' columns indOrizz and indOrizz+1.
                        nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - indOrizz).Spess = 0.5 * nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - indOrizz).Spess
                        nodo.Nadd1 += 1
                        ' The lower bound uses the larger Nadd1, so it is one above the halved
                        ' column; that column is copied exactly once into its neighbour.
                        For i As Integer = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 To nodo.N + nodo.Nadd + nodo.Nadd1 - indOrizz Step -1
                            For j As Integer = 0 To nodo.M - 1
                                nodo.mat(j, i) = nodo.mat(j, i - 1).Clone
                            Next
                        Next
                    Case nodo.Nadd1 + nodo.N + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd 'nodi a dx : solo verticale
                        ' Right added display column indOrizz is stored at indOrizz-Nadd1-1;
                        ' halving it and shifting from the next index duplicates it to the right.
                        nodo.mat(0, indOrizz - nodo.Nadd1 - 1).Spess = 0.5 * nodo.mat(0, indOrizz - nodo.Nadd1 - 1).Spess
                        nodo.Nadd += 1
                        For i As Integer = nodo.N + nodo.Nadd - 1 To indOrizz - nodo.Nadd1 Step -1
                            For j As Integer = 0 To nodo.M - 1
                                nodo.mat(j, i) = nodo.mat(j, i - 1).Clone
                            Next
                        Next
                End Select
            Case nodo.M To nodo.M + nodo.Madd - 1
                ' Added rows keep their thickness in column 0, so only that entry is halved; the
                ' shift then copies the row over mParInf columns 0..N-1.
                nodo.mat(indVert, 0).Spess = 0.5 * nodo.mat(indVert, 0).Spess
                nodo.Madd += 1
                For i As Integer = nodo.M + nodo.Madd - 1 To indVert + 1 Step -1
                    For j As Integer = 0 To nodo.N - 1
                        nodo.mat(i, j) = nodo.mat(i - 1, j).Clone
                    Next
                Next

            Case nodo.M + nodo.Madd 'nodi a bx
                ' On the mParInf row, indOrizz-Nadd1-1 is the mParInf layer index. The halved
                ' layer is duplicated in the list, and its nodo.mat column is copied for every
                ' row.
                mat = mParInf.materiali(indOrizz - nodo.Nadd1 - 1).Clone
                mat.Spess = 0.5 * mat.Spess
                mParInf.materiali(indOrizz - nodo.Nadd1 - 1).Spess = mat.Spess
                mParInf.materiali.Insert(indOrizz - nodo.Nadd1 - 1, mat)
                nodo.N += 1

                For j As Integer = 0 To nodo.M + nodo.Madd - 1
                    For i As Integer = nodo.N - 1 To indOrizz - nodo.Nadd1 Step -1
                        nodo.mat(j, i) = nodo.mat(j, i - 1).Clone
                    Next
                Next

        End Select
    End Sub
    ''' <summary>
    ''' Removes the clicked layer, column or row after a Yes/No MessageBox; any answer other than No
    ''' goes ahead. When only one item of that kind remains, it is emptied instead of removed:
    ''' layers get Lambda 0 and an empty cat, and added columns or rows get Spess 0. Removal shifts
    ''' later rows or columns one place toward the start, then lowers the count.
    ''' </summary>
    Public Overrides Sub ElimStrato(ByVal indOrizz As Integer, ByVal indVert As Integer)
        Dim i, r, j As Integer
        Dim temp As Double
        Select Case indVert
            Case 0 To nodo.M - 1 'verticale esterno
                Select Case indOrizz
                    Case 0, nodo.N + nodo.Nadd + nodo.Nadd1 + 1 'verticale esterno Bx o Dx
                        r = MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo)
                        If r <> DialogResult.No Then
                            If nodo.M = 1 Then
                                If indOrizz = 0 Then
                                    mSolSx.materiali(0).Lambda = 0
                                    mSolSx.materiali(0).cat = ""
                                Else
                                    mSolDx.materiali(0).Lambda = 0
                                    mSolDx.materiali(0).cat = ""
                                End If
                                Exit Sub
                            End If
                            ' Both walls lose the layer, keeping their lists equal in length.
                            mSolDx.materiali.RemoveAt(indVert)
                            mSolSx.materiali.RemoveAt(indVert)
                            For i = indVert + 1 To nodo.M - 1
                                For j = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                    ' Row 0 carries the column thicknesses that CalcDelta and
                                    ' CalcSpess read from mat(0, j).Spess. When row 1 moves into
                                    ' row 0, the old thickness is put back so column widths
                                    ' survive.
                                    If i = 1 Then
                                        temp = nodo.mat(i - 1, j).Spess
                                        nodo.mat(i - 1, j) = nodo.mat(i, j).Clone
                                        nodo.mat(i - 1, j).Spess = temp
                                    Else
                                        nodo.mat(i - 1, j) = nodo.mat(i, j).Clone
                                    End If
                                Next
                            Next
                            nodo.M -= 1
                        End If
                    Case 1 To nodo.Nadd1 'nodi a bx : solo verticale
                        r = MessageBox.Show("Eliminare l'intera colonna?", "Elimina", MessageBoxButtons.YesNo)
                        If r <> DialogResult.No Then
                            If nodo.Nadd1 = 1 Then
                                nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - indOrizz).Spess = 0
                                Exit Sub
                            End If
                            For i = nodo.N + nodo.Nadd + nodo.Nadd1 - indOrizz + 1 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                For j = 0 To nodo.M
                                    If i = 1 Then
                                        temp = nodo.mat(j, i - 1).Spess
                                        nodo.mat(j, i - 1) = nodo.mat(j, i).Clone
                                        nodo.mat(j, i - 1).Spess = temp

                                    Else
                                        nodo.mat(j, i - 1) = nodo.mat(j, i).Clone
                                    End If
                                Next
                            Next
                            nodo.Nadd1 -= 1
                        End If

                    Case nodo.Nadd1 + nodo.N + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd 'nodi a dx : solo verticale
                        r = MessageBox.Show("Eliminare l'intera colonna?", "Elimina", MessageBoxButtons.YesNo)
                        If r <> DialogResult.No Then
                            If nodo.Nadd = 1 Then
                                nodo.mat(0, indOrizz - nodo.Nadd1 - 1).Spess = 0
                                Exit Sub
                            End If
                            For i = indOrizz - nodo.Nadd1 To nodo.N + nodo.Nadd - 1
                                For j = 0 To nodo.M - 1
                                    If i = 1 Then
                                        temp = nodo.mat(j, i - 1).Spess
                                        nodo.mat(j, i - 1) = nodo.mat(j, i).Clone
                                        nodo.mat(j, i - 1).Spess = temp
                                    Else
                                        nodo.mat(j, i - 1) = nodo.mat(j, i).Clone
                                    End If
                                Next
                            Next
                            nodo.Nadd -= 1
                        End If
                End Select
            Case nodo.M To nodo.M + nodo.Madd - 1
                ' Added rows exist only under the mParInf columns, so clicks outside that range do
                ' nothing.
                If indOrizz > nodo.Nadd1 And indOrizz <= nodo.N + nodo.Nadd1 Then
                    r = MessageBox.Show("Eliminare l'intera riga?", "Elimina", MessageBoxButtons.YesNo)
                    If r <> DialogResult.No Then
                        If nodo.Madd = 1 Then
                            nodo.mat(nodo.M, 0).Spess = 0
                            Exit Sub
                        End If
                        For i = indVert + 1 To nodo.M + nodo.Madd - 1
                            For j = 0 To nodo.N - 1
                                If i = 1 Then
                                    temp = nodo.mat(i - 1, j).Spess
                                    nodo.mat(i - 1, j) = nodo.mat(i, j).Clone
                                    nodo.mat(i - 1, j).Spess = temp
                                Else
                                    nodo.mat(i - 1, j) = nodo.mat(i, j).Clone
                                End If
                            Next
                        Next
                        nodo.Madd -= 1
                    End If
                End If
            Case nodo.M + nodo.Madd 'nodi a bx
                If indOrizz > nodo.Nadd1 And indOrizz <= nodo.N + nodo.Nadd1 Then
                    r = MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo)
                    If r <> DialogResult.No Then
                        If nodo.N = 1 Then
                            mParInf.materiali(0).Lambda = 0
                            mParInf.materiali(0).cat = ""
                            Exit Sub
                        End If

                        ' Removes the mParInf layer, then shifts every stored column after it,
                        ' added ones included, one place left across all rows.
                        mParInf.materiali.RemoveAt(indOrizz - nodo.Nadd1 - 1)
                        For i = indOrizz - nodo.Nadd1 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                            For j = 0 To nodo.M + nodo.Madd - 1

                                ' Column 0 carries the thickness of each added row, so a column
                                ' moved into column 0 keeps the Spess that was already there.
                                If i = 1 Then
                                    temp = nodo.mat(j, i - 1).Spess
                                    nodo.mat(j, i - 1) = nodo.mat(j, i).Clone
                                    nodo.mat(j, i - 1).Spess = temp
                                Else
                                    nodo.mat(j, i - 1) = nodo.mat(j, i).Clone
                                End If
                            Next
                        Next
                        nodo.N -= 1
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Translates display coordinates into storage and returns a clone, so callers can edit the
    ''' result without touching the model. Cells with no storage, such as an added row outside the
    ''' mParInf columns, return a fresh ClsMateriale. Example: with N, Nadd and Nadd1 all 1, indX 0
    ''' maps to mSolSx, 1 to stored column 2, 2 to column 0, 3 to column 1, and 4 to mSolDx.
    ''' </summary>
    Protected Overrides Function GetMat(ByVal indX As Integer, ByVal indY As Integer) As ClsMateriale
        Dim mat As New ClsMateriale

        Select Case indY
            Case 0 To nodo.M - 1 'verticale esterno
                Select Case indX
                    Case 0 'verticale esterno bx
                        mat = mSolSx.materiali(indY).Clone
                    Case 1 To nodo.Nadd1 'nodi a bx : solo verticale
                        mat = nodo.mat(indY, nodo.N + nodo.Nadd + nodo.Nadd1 - indX).Clone
                    Case nodo.Nadd1 + 1 To nodo.Nadd1 + nodo.N 'primo tratto orizzontale
                        mat = nodo.mat(indY, indX - nodo.Nadd1 - 1).Clone
                    Case nodo.Nadd1 + nodo.N + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd 'unico tratto orizzontale
                        mat = nodo.mat(indY, indX - nodo.Nadd1 - 1).Clone
                    Case nodo.Nadd1 + nodo.N + nodo.Nadd + 1
                        mat = mSolDx.materiali(indY).Clone
                End Select
            Case nodo.M To nodo.M + nodo.Madd - 1
                If indX > nodo.Nadd1 And indX <= nodo.Nadd1 + nodo.N Then
                    mat = nodo.mat(indY, indX - nodo.Nadd1 - 1).Clone
                End If
            Case nodo.M + nodo.Madd 'nodi a bx
                If indX > nodo.Nadd1 And indX <= nodo.Nadd1 + nodo.N Then
                    mat = mParInf.materiali(indX - nodo.Nadd1 - 1).Clone
                End If
        End Select
        GetMat = mat
    End Function
    ''' <summary>
    ''' Sizes the mesh blocks from the nX and nY set by CalcDelta, so it must run after it. N(0) is
    ''' the left-wall stretch plus left added columns, N(1) the mParInf layers, and N(2) the right
    ''' added columns plus the right-wall stretch. M(0) is the mParInf stretch plus added rows, and
    ''' M(1) the wall layers.
    ''' </summary>
    Protected Overrides Sub Ridim()
        Dim i As Integer

        ReDim elFin.N(2)
        ReDim elFin.M(1)

        elFin.N(0) = mNfix
        For i = 0 To nodo.Nadd1 - 1
            elFin.N(0) += nodo.mat(0, nodo.N + nodo.Nadd + i).nX
        Next
        elFin.N(1) = 0
        For i = 0 To mParInf.materiali.Count - 1
            elFin.N(1) += mParInf.materiali(i).nX
        Next
        elFin.N(2) = mNfix
        For i = 0 To nodo.Nadd - 1
            elFin.N(2) += nodo.mat(0, nodo.N + i).nX
        Next

        elFin.M(0) = mNfix
        For i = 0 To nodo.Madd - 1
            elFin.M(0) += nodo.mat(nodo.M + i, 0).nY
        Next

        elFin.M(1) = 0
        For i = 0 To mSolDx.materiali.Count - 1
            elFin.M(1) += mSolDx.materiali(i).nY
        Next
        elFin.Ridim()
    End Sub
    ''' <summary>
    ''' Stores a clone of mtr at the display cell, using the same mapping as GetMat. The slot's
    ''' previous thickness is kept whenever it was above zero, so assigning a material changes its
    ''' properties without moving the geometry; only an empty slot takes mtr.Spess. Totals are
    ''' recalculated afterwards.
    ''' </summary>
    Protected Overrides Sub SetMat(ByVal indX As Integer, ByVal indY As Integer, ByRef mtr As ClsMateriale)
        Dim i As Double
        Select Case indY
            Case 0 To nodo.M - 1 'verticale esterno
                Select Case indX
                    Case 0 'verticale esterno bx
                        ' Only the clicked wall changes, so mSolSx and mSolDx can hold different
                        ' materials at the same layer index.
                        i = mSolSx.materiali(indY).Spess
                        mSolSx.materiali(indY) = mtr.Clone
                        If i > 0 Then mSolSx.materiali(indY).Spess = i
                    Case 1 To nodo.Nadd1 'nodi a bx : solo verticale
                        i = nodo.mat(indY, nodo.N + nodo.Nadd + nodo.Nadd1 - indX).Spess
                        nodo.mat(indY, nodo.N + nodo.Nadd + nodo.Nadd1 - indX) = mtr.Clone
                        If i > 0 Then nodo.mat(indY, nodo.N + nodo.Nadd + nodo.Nadd1 - indX).Spess = i
                    Case nodo.Nadd1 + 1 To nodo.Nadd1 + nodo.N 'primo tratto orizzontale
                        i = nodo.mat(indY, indX - nodo.Nadd1 - 1).Spess
                        nodo.mat(indY, indX - nodo.Nadd1 - 1) = mtr.Clone
                        If i > 0 Then nodo.mat(indY, indX - nodo.Nadd1 - 1).Spess = i
                    Case nodo.Nadd1 + nodo.N + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd 'unico tratto orizzontale
                        i = nodo.mat(indY, indX - nodo.Nadd1 - 1).Spess
                        nodo.mat(indY, indX - nodo.Nadd1 - 1) = mtr.Clone
                        If i > 0 Then nodo.mat(indY, indX - nodo.Nadd1 - 1).Spess = i
                    Case nodo.Nadd1 + nodo.N + nodo.Nadd + 1 'nodi a dx
                        i = mSolDx.materiali(indY).Spess
                        mSolDx.materiali(indY) = mtr.Clone
                        If i > 0 Then mSolDx.materiali(indY).Spess = i
                End Select
            Case nodo.M To nodo.M + nodo.Madd - 1
                If indX > nodo.Nadd1 And indX <= nodo.N + nodo.Nadd1 Then
                    i = nodo.mat(indY, indX - nodo.Nadd1 - 1).Spess
                    nodo.mat(indY, indX - nodo.Nadd1 - 1) = mtr.Clone
                    If i > 0 Then nodo.mat(indY, indX - nodo.Nadd1 - 1).Spess = i
                End If
            Case nodo.M + nodo.Madd 'nodi a bx
                If indX > nodo.Nadd1 And indX <= nodo.N + nodo.Nadd1 Then
                    i = mParInf.materiali(indX - nodo.Nadd1 - 1).Spess
                    mParInf.materiali(indX - nodo.Nadd1 - 1) = mtr.Clone
                    If i > 0 Then mParInf.materiali(indX - nodo.Nadd1 - 1).Spess = i
                End If
        End Select
        mParInf.CalcTot()
        mSolDx.CalcTot()
        mSolSx.CalcTot()
    End Sub
    ''' <summary>
    ''' Starts from the base result and returns at the first problem. err(0) is 1 when there are no
    ''' mParInf layers and 2 when there are no wall layers. Otherwise err(1) and err(2) give a
    ''' column and row for the first slot with thickness but Lambda 0. The order checked is mParInf,
    ''' the right wall, wall-row cells, added-row cells, then stored columns N and N+1. Positions
    ''' are fixed offsets, e.g. mParInf layer i reports column i+2.
    ''' </summary>
    Public Overrides Function ValidaMat() As Integer()
        Dim err As Integer()
        err = MyBase.ValidaMat()
        Dim i, j As Integer
        If mParInf.materiali.Count = 0 Then
            err(0) = 1
            Return err
        ElseIf mSolDx.materiali.Count = 0 Then
            err(0) = 2
            Return err
        End If
        i = 0
        For Each mtrl As ClsMateriale In mParInf.materiali
            If mtrl.Spess > 0 AndAlso mtrl.Lambda = 0 Then
                err(1) = i + 2
                err(2) = mSolDx.materiali.Count + 2
                Return err
            End If
            i += 1
        Next
        'di seguito forzo i numeri in cifre in quanto il sistema va in errore senza indicazione
        'di casella salvo se viene fatto qui
        i = 0
        For Each mtrl As ClsMateriale In mSolDx.materiali
            If mtrl.Spess > 0 AndAlso mtrl.Lambda = 0 Then
                err(1) = mParInf.materiali.Count + 3
                err(2) = i
                Return err
            End If
            i += 1
        Next

        ' A cell where a wall layer meets an mParInf layer is checked only when both of them have
        ' thickness.
        For i = 0 To mSolDx.materiali.Count - 1
            If mSolDx.materiali(i).Spess > 0 Then
                For j = 0 To mParInf.materiali.Count - 1
                    If mParInf.materiali(j).Spess > 0 Then
                        If nodo.mat(i, j).Lambda = 0 Then
                            err(1) = j + 2
                            err(2) = i
                            Return err
                        End If
                    End If
                Next

            End If
        Next

        'Ricerca materiale in presenza di verticali interni

        For i = nodo.M To nodo.M + nodo.Madd - 1
            If nodo.mat(i, 0).Spess > 0 Then
                For j = 0 To mParInf.materiali.Count - 1
                    If mParInf.materiali(j).Spess > 0 Then
                        If nodo.mat(i, j).Lambda = 0 Then
                            err(1) = j + 2
                            err(2) = i
                            Return err
                        End If
                    End If
                Next
            End If
        Next

        'ricerca verticali speculari
        If nodo.mat(0, nodo.N).Spess > 0 Then
            ' Stored column N is the first right added column; its cells are checked against each
            ' wall layer that has thickness.
            For i = 0 To mSolDx.materiali.Count - 1 'verticale dx
                If mSolDx.materiali(i).Spess > 0 Then
                    If nodo.mat(i, nodo.N).Lambda = 0 Then
                        err(1) = nodo.N + 2
                        err(2) = i
                        Return err
                    End If
                End If
            Next
        End If
        ' Stored column N+1 is checked the same way, but problems in it are reported as column 1.
        If nodo.mat(0, nodo.N + 1).Spess > 0 Then
            For i = 0 To mSolDx.materiali.Count - 1
                If mSolDx.materiali(i).Spess > 0 Then
                    If nodo.mat(i, nodo.N + 1).Lambda = 0 Then
                        err(1) = 1
                        err(2) = i
                        Return err
                    End If
                End If
            Next
        End If
        ValidaMat = err
    End Function

    ''' <summary>
    ''' Builds the smallest model: one 0.3 mParInf layer, one 0.3 right wall layer, a left wall
    ''' cloned from it, and one slot of each added kind. For ti 2 or 4, the right column, left
    ''' column and added row, stored at (0,1), (0,2) and (1,0) while N and Nadd are 1, get thickness
    ''' 0.1. For ti above 2, Bint becomes 10/12/12 and RsiOa and RsiOb become 0.13.
    ''' </summary>
    Public Sub New(ti As Integer)
        MyBase.New("IW", ti)
        elFin = New ClsElFinIW
        Dim mat As New ClsMateriale
        mat.Spess = 0.3
        mParInf.materiali.Add(mat)
        mat = New ClsMateriale
        mat.Spess = 0.3
        mSolDx.materiali.Add(mat)
        ' The clone gives the left wall its own list with the same layer count as the right, which
        ' DefLambda and the wall edits rely on.
        mSolSx = mSolDx.Clone
        nodo.M = 1
        nodo.N = 1
        nodo.Nadd1 = 1
        nodo.Nadd = 1
        nodo.Madd = 1
        If ti = 2 Or ti = 4 Then
            nodo.mat(0, 1).Spess = 0.1
            nodo.mat(0, 2).Spess = 0.1
            nodo.mat(1, 0).Spess = 0.1
        End If
        cli.Bint(0) = 0
        cli.Bint(1) = 2
        cli.Bint(2) = 2
        If ti > 2 Then
            cli.Bint(0) = 10
            cli.Bint(1) = 12
            cli.Bint(2) = 12
            elFin.RsiOa = 0.13
            elFin.RsiOb = 0.13
        End If
    End Sub
End Class
