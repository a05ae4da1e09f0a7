' Holds four layered material stacks and a grid, nodo.mat, of extra rows and columns between them,
' and turns that layout into element data on elFin. The editing methods map a clicked (horizontal,
' vertical) position to a stack entry or a grid cell. They split, blank or remove it while keeping
' the nodo counts and list lengths in step. Subdivision counts set by CalcDelta feed the slot
' tallies, the spacings and the per-element Lambda and 1/Mu, all written in one shared row and
' column order. Row 0 of the grid carries each column's thickness and subdivisions, and column 0
' carries each row's, so removals that overwrite them restore Spess.
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Two index systems meet here. Editing calls take a (horizontal, vertical) position. Vertically, 0
''' is mParSup, then come the nodo.Madd1 rows in reverse, the nodo.M rows, the nodo.Madd rows, and
''' the last index is mParInf. Horizontally, 0 is mSolSx, then come the nodo.Nadd1 columns in
''' reverse, the nodo.N and nodo.Nadd columns, and the last index is mSolDx. Storage in nodo.mat
''' holds rows M, then Madd, then Madd1, and columns N, then Nadd, then Nadd1. Example with all
''' counts 1: horizontal 1 maps to column 2, horizontal 2 to column 0, horizontal 3 to column 1 and
''' horizontal 4 to mSolDx.
''' </summary>
Public Class ClsPonteA
    Inherits ClsPonte

    ''' <summary>
    ''' Starts every nodo count at 1 and each of the four stacks with a single entry of Spess 0.3,
    ''' after the base constructor has run with "A" and ti.
    ''' </summary>
    Public Sub New(ByVal ti As Integer)
        MyBase.New("A", ti)

        ' elFin is the object that Ridim, DefDeltaElFin and DefLambda fill and that DefRs reads
        ' surface values from.
        elFin = New ClsElFinA
        Dim mt As New it.zenvozo.base.ClsMateriale
        mt.Spess = 0.3
        mParInf.materiali.Add(mt)
        ' mParSup is cloned only after mParInf has its entry, so both start with one entry; mSolSx
        ' is made the same way from mSolDx below.
        mParSup = mParInf.Clone
        mt = New it.zenvozo.base.ClsMateriale
        mt.Spess = 0.3
        mSolDx.materiali.Add(mt)
        mSolDx.Orient = 0
        mSolSx = mSolDx.Clone

        ' With all six counts at 1, the grid spans indices 0 to 2 in both directions: index 0 for
        ' the rows of the mSolDx stack and the columns of the mParInf stack, 1 for the Madd/Nadd
        ' band and 2 for the Madd1/Nadd1 band.
        nodo.M = 1
        nodo.N = 1
        nodo.Madd = 1
        nodo.Nadd = 1
        nodo.Madd1 = 1
        nodo.Nadd1 = 1

        ' Only for mTipo 2 do the first extra row and column of both bands get Spess 0.1. Row
        ' thickness sits in column 0 and column thickness in row 0, which is where CalcDelta and
        ' CalcSpess read them.
        If mTipo = 2 Then
            nodo.mat(nodo.M, 0).Spess = 0.1
            nodo.mat(0, nodo.N).Spess = 0.1
            nodo.mat(nodo.M + 1, 0).Spess = 0.1
            nodo.mat(0, nodo.N + 1).Spess = 0.1
        End If
        ' All four cli.Bint flags start at 0, so DefRs gives every boundary elFin.Rse until a
        ' caller changes them.
        cli.Bint(0) = 0
        cli.Bint(1) = 0
        cli.Bint(2) = 0
        cli.Bint(3) = 0
    End Sub
    ''' <summary>
    ''' After the base step, gives each extra column and row a subdivision count in proportion to
    ''' its Spess. The scale is set so that a column as thick as mParInf.Spess, or a row as thick as
    ''' mSolDx.Spess, gets mNfix subdivisions.
    ''' </summary>
    Protected Overrides Sub CalcDelta()
        Dim i As Integer
        Dim nfix As Integer
        MyBase.CalcDelta()


        ' Extra columns are the row-0 cells from nodo.N through both the Nadd and the Nadd1 bands.
        For i = nodo.N To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
            ' A column with Spess 0 is skipped and keeps whatever nX and deltaX it already had.
            If nodo.mat(0, i).Spess > 0 Then
                ' Example: mNfix 10, column Spess 0.1 and mParInf.Spess 0.3 give CInt(3.33) = 3
                ' subdivisions of about 0.0333 each. CInt rounds halves to even, so 2.5 becomes 2.
                nfix = CInt(mNfix * nodo.mat(0, i).Spess / mParInf.Spess)
                ' The floor of 1 gives even very thin layers one element and keeps the division on
                ' the next line from being by zero.
                If nfix < 1 Then nfix = 1
                nodo.mat(0, i).nX = nfix
                nodo.mat(0, i).deltaX = nodo.mat(0, i).Spess / nfix
            End If
        Next

        ' Extra rows are the column-0 cells from nodo.M through both the Madd and the Madd1 bands.
        For i = nodo.M To nodo.M + nodo.Madd + nodo.Madd1 - 1
            If nodo.mat(i, 0).Spess > 0 Then
                ' Rows scale against mSolDx.Spess, so with mNfix 10 a row as thick as that total
                ' gets 10 subdivisions.
                nfix = CInt(mNfix * nodo.mat(i, 0).Spess / mSolDx.Spess)
                If nfix < 1 Then nfix = 1
                nodo.mat(i, 0).nY = nfix
                nodo.mat(i, 0).deltaY = nodo.mat(i, 0).Spess / nfix
            End If
        Next
    End Sub
    ''' <summary>
    ''' Splits the layer at the clicked position into two halves of equal Spess, puts the copy next
    ''' to it and grows the matching count by one. indVert chooses the stack or band; for the nodo.M
    ''' rows, indOrizz chooses as well. A click on a central cell (within the N columns and the M
    ''' rows) matches no inner case and changes nothing.
    ''' </summary>
    Public Overrides Sub DivStrato(ByVal indOrizz As Integer, ByVal indVert As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim mt As it.zenvozo.base.ClsMateriale


        Select Case indVert

            ' Top or bottom edge: the mParInf and mParSup entries of that column are split
            ' together, so the two lists grow by the same amount. indOrizz must lie between
            ' nodo.Nadd1 + 1 and nodo.Nadd1 + nodo.N for the list index to exist.
            Case 0, nodo.M + nodo.Madd + nodo.Madd1 + 1

                mt = mParInf.materiali(indOrizz - nodo.Nadd1 - 1).Clone
                ' The clone is halved and its Spess written back to the original, so both pieces
                ' carry half: 0.3 becomes 0.15 and 0.15.
                mt.Spess = 0.5 * mt.Spess
                mParInf.materiali(indOrizz - nodo.Nadd1 - 1).Spess = mt.Spess
                mParInf.materiali.Insert(indOrizz - nodo.Nadd1 - 1, mt)

                mt = mParSup.materiali(indOrizz - nodo.Nadd1 - 1).Clone
                mt.Spess = 0.5 * mt.Spess
                mParSup.materiali(indOrizz - nodo.Nadd1 - 1).Spess = mt.Spess
                mParSup.materiali.Insert(indOrizz - nodo.Nadd1 - 1, mt)

                ' nodo.N grows before the shift, so the loop bound already counts the new column.
                ' Copying runs right to left (Step -1), so each column reads its left neighbour
                ' before that neighbour is overwritten, and the clicked column ends up duplicated
                ' at indOrizz - nodo.Nadd1.
                nodo.N += 1
                For i = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                    For j = nodo.N - 1 To indOrizz - nodo.Nadd1 Step -1
                        nodo.mat(i, j) = nodo.mat(i, j - 1).Clone
                    Next j
                Next i

            ' Madd1 band: the row's thickness lives in column 0, so only that cell is halved
            ' before the whole row is duplicated. Example with M, Madd and Madd1 all 1 and indVert
            ' 1: row 2 is halved, Madd1 becomes 2, and row 3 is copied from row 2, so both hold
            ' the half thickness.
            Case 1 To nodo.Madd1
                nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indVert, 0).Spess = 0.5 * nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indVert, 0).Spess
                nodo.Madd1 += 1
                ' The lower bound is computed after the increment, so it falls one past the halved
                ' row, and the halved row itself is kept.
                For i = nodo.M + nodo.Madd + nodo.Madd1 - 1 To nodo.M + nodo.Madd + nodo.Madd1 - indVert Step -1
                    For j = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                        nodo.mat(i, j) = nodo.mat(i - 1, j).Clone
                    Next j
                Next i

            ' Rows of the nodo.M band: what gets split depends on the horizontal index.
            Case nodo.Madd1 + 1 To nodo.Madd1 + nodo.M

                Select Case indOrizz

                    ' Side edges: the mSolDx and mSolSx entries at indVert - nodo.Madd1 - 1 are
                    ' split together, nodo.M grows, and rows shift down from the end so that the
                    ' clicked row is duplicated below itself.
                    Case 0, nodo.Nadd1 + nodo.N + nodo.Nadd + 1
                        mt = mSolDx.materiali(indVert - nodo.Madd1 - 1).Clone
                        mt.Spess = 0.5 * mt.Spess
                        mSolDx.materiali(indVert - nodo.Madd1 - 1).Spess = mt.Spess
                        mSolDx.materiali.Insert(indVert - nodo.Madd1 - 1, mt)

                        mt = mSolSx.materiali(indVert - nodo.Madd1 - 1).Clone
                        mt.Spess = 0.5 * mt.Spess
                        mSolSx.materiali(indVert - nodo.Madd1 - 1).Spess = mt.Spess
                        mSolSx.materiali.Insert(indVert - nodo.Madd1 - 1, mt)

                        nodo.M += 1
                        For i = nodo.M - 1 To indVert - nodo.Madd1 Step -1
                            For j = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                nodo.mat(i, j) = nodo.mat(i - 1, j).Clone
                            Next j
                        Next i

                    ' Nadd1 column: its thickness is in row 0, so that cell is halved and the
                    ' column duplicated. Example with N, Nadd and Nadd1 all 1 and indOrizz 1:
                    ' column 2 is halved, Nadd1 becomes 2, and column 3 is copied from column 2.
                    Case 1 To nodo.Nadd1
                        nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - indOrizz).Spess = 0.5 * nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - indOrizz).Spess
                        nodo.Nadd1 += 1
                        For i = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 To nodo.N + nodo.Nadd + nodo.Nadd1 - indOrizz Step -1
                            For j = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                                nodo.mat(j, i) = nodo.mat(j, i - 1).Clone
                            Next j
                        Next i

                    ' Nadd column: storage column indOrizz - nodo.Nadd1 - 1 is halved in row 0 and
                    ' copied one place to the right after nodo.Nadd grows.
                    Case nodo.Nadd1 + nodo.N + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd
                        nodo.mat(0, indOrizz - nodo.Nadd1 - 1).Spess = 0.5 * nodo.mat(0, indOrizz - nodo.Nadd1 - 1).Spess
                        nodo.Nadd += 1
                        For i = nodo.N + nodo.Nadd - 1 To indOrizz - nodo.Nadd1 Step -1
                            For j = 0 To nodo.M
                                nodo.mat(j, i) = nodo.mat(j, i - 1).Clone
                            Next j
                        Next i
                End Select

            ' Madd band: storage row indVert - nodo.Madd1 - 1 is halved in column 0 and duplicated
            ' below it after nodo.Madd grows.
            Case nodo.Madd1 + nodo.M + 1 To nodo.Madd1 + nodo.M + nodo.Madd

                nodo.mat(indVert - nodo.Madd1 - 1, 0).Spess = 0.5 * nodo.mat(indVert - nodo.Madd1 - 1, 0).Spess
                nodo.Madd += 1
                For i = nodo.M + nodo.Madd - 1 To indVert - nodo.Madd1 Step -1
                    For j = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                        nodo.mat(i, j) = nodo.mat(i - 1, j).Clone
                    Next j
                Next i

        End Select

    End Sub
    ''' <summary>
    ''' Removes or blanks the layer at the clicked position after a Yes/No prompt; answering No
    ''' leaves everything as it was. Whole columns or rows are removed only in the cases below;
    ''' elsewhere the single cell or stack entry gets Annulla. Where a removal would take a count
    ''' below one, the last item is instead blanked (Annulla, or Spess set to 0) and the method
    ''' exits.
    ''' </summary>
    Public Overrides Sub ElimStrato(ByVal indOrizz As Integer, ByVal indVert As Integer)
        Dim i As Integer
        Dim j As Integer

        Dim sp As Double

        Select Case indVert

            Case 0

                ' With these buttons, any answer other than No is Yes, so the removal goes ahead.
                If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then

                    ' Best is True when mParSup has no entry with positive Lambda on one side of
                    ' this one, that is, when the entry sits at an outer end of the filled part.
                    If Me.Best(2, -1, indOrizz - nodo.Nadd1 - 1) Or Me.Best(2, 1, indOrizz - nodo.Nadd1 - 1) Then

                        ' At an outer end, the column is removed only if the mParInf entry under
                        ' it is empty too (Lambda 0). Otherwise only the mParSup entry is
                        ' annulled, and the column stays for mParInf.
                        If mParInf.materiali(indOrizz - nodo.Nadd1 - 1).Lambda = 0 Then

                            ' With a single column left, both entries are annulled instead of
                            ' removed, so the lists keep one entry each.
                            If nodo.N = 1 Then
                                mParInf.materiali(0).Annulla()
                                mParSup.materiali(0).Annulla()
                                Exit Sub
                            End If

                            ' Both lists lose the same index, so they stay the same length, and
                            ' nodo.N drops by one after the shift.
                            mParInf.materiali.RemoveAt(indOrizz - nodo.Nadd1 - 1)
                            mParSup.materiali.RemoveAt(indOrizz - nodo.Nadd1 - 1)
                            ' Columns to the right of the removed one move left by one. When
                            ' column 0 is overwritten, its old Spess is put back in every row.
                            ' Column 0 cells hold the row thicknesses that CalcDelta, CalcSpess
                            ' and DefDeltaElFin read for the extra rows.
                            For j = indOrizz - nodo.Nadd1 To nodo.N - 1
                                For i = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                                    If j = 1 Then
                                        sp = nodo.mat(i, j - 1).Spess
                                        nodo.mat(i, j - 1) = nodo.mat(i, j).Clone
                                        nodo.mat(i, j - 1).Spess = sp
                                    Else
                                        nodo.mat(i, j - 1) = nodo.mat(i, j).Clone
                                    End If
                                Next
                            Next
                            nodo.N -= 1
                        Else
                            mParSup.materiali(indOrizz - nodo.Nadd1 - 1).Annulla()
                        End If

                    Else

                        If nodo.N = 1 Then
                            mParInf.materiali(0).Annulla()
                            mParSup.materiali(0).Annulla()
                            Exit Sub
                        End If

                        mParInf.materiali.RemoveAt(indOrizz - nodo.Nadd1 - 1)
                        mParSup.materiali.RemoveAt(indOrizz - nodo.Nadd1 - 1)
                        For j = indOrizz - nodo.Nadd1 To nodo.N - 1
                            For i = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                                If j = 1 Then
                                    sp = nodo.mat(i, j - 1).Spess
                                    nodo.mat(i, j - 1) = nodo.mat(i, j).Clone
                                    nodo.mat(i, j - 1).Spess = sp
                                Else
                                    nodo.mat(i, j - 1) = nodo.mat(i, j).Clone
                                End If
                            Next
                        Next
                        nodo.N -= 1

                    End If
                End If

            ' Madd1 rows: storage row is nodo.M + nodo.Madd + nodo.Madd1 - indVert, in reverse of
            ' the clicked order.
            Case 1 To nodo.Madd1

                Select Case indOrizz
                    Case 1 To nodo.Nadd1
                        If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                            ' A cell in the Nadd1 columns is only annulled; both storage indices
                            ' are reversed here.
                            nodo.mat(nodo.Madd1 + nodo.M + nodo.Madd - indVert, nodo.Nadd1 + nodo.N + nodo.Nadd - indOrizz).Annulla()
                        End If
                    Case nodo.Nadd1 + 1 To nodo.Nadd1 + nodo.N

                        ' When Mtrl reports Lambda 0 for a central cell of this row, the prompt
                        ' offers to remove the entire row instead of one cell.
                        If Me.Mtrl(indOrizz, indVert).Lambda = 0 Then
                            If MessageBox.Show("Eliminare l'intera riga?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                                ' The last Madd1 row is kept with Spess 0 in column 0. CalcDelta
                                ' then skips it, CalcSpess adds nothing for it and the
                                ' zero-thickness search in Ridim passes over it.
                                If nodo.Madd1 = 1 Then
                                    nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - 1, 0).Spess = 0
                                    Exit Sub
                                End If
                                ' Rows from the clicked one onward slide down one index.
                                For i = nodo.M + nodo.Madd + nodo.Madd1 - indVert To nodo.M + nodo.Madd + nodo.Madd1 - 2
                                    For j = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                        nodo.mat(i, j) = nodo.mat(i + 1, j).Clone
                                    Next
                                Next
                                nodo.Madd1 -= 1
                            End If
                        Else
                            ' A filled central cell is only annulled; the row stays.
                            If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                                nodo.mat(nodo.Madd1 + nodo.M + nodo.Madd - indVert, indOrizz - nodo.Nadd1 - 1).Annulla()
                            End If
                        End If

                    Case nodo.Nadd1 + nodo.N + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd
                        If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                            nodo.mat(nodo.Madd1 + nodo.M + nodo.Madd - indVert, indOrizz - nodo.Nadd1 - 1).Annulla()
                        End If
                End Select

            ' Rows of the nodo.M band, whose thickness data lives in the mSolDx and mSolSx
            ' entries.
            Case nodo.Madd1 + 1 To nodo.Madd1 + nodo.M

                Select Case indOrizz

                    Case 0
                        If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                            ' Same end test as the mParSup case, here on mSolSx (bStrutt 3), with
                            ' mSolDx playing the part mParInf plays there.
                            If Me.Best(3, 1, indVert - nodo.Madd1 - 1) Or Me.Best(3, -1, indVert - nodo.Madd1 - 1) Then

                                If mSolDx.materiali(indVert - nodo.Madd1 - 1).Lambda = 0 Then
                                    ' With one row left, only mSolSx(0) is annulled, so the mSolDx
                                    ' entry keeps its data.
                                    If nodo.M = 1 Then
                                        mSolSx.materiali(0).Annulla()
                                        Exit Sub
                                    Else
                                        mSolDx.materiali.RemoveAt(indVert - nodo.Madd1 - 1)
                                        mSolSx.materiali.RemoveAt(indVert - nodo.Madd1 - 1)
                                        ' Rows below the removed one move up by one. When row 0 is
                                        ' overwritten, its Spess is put back in each column,
                                        ' because row 0 cells hold the column thicknesses read by
                                        ' CalcDelta, CalcSpess and DefDeltaElFin.
                                        For i = indVert - nodo.Madd1 - 1 To nodo.M - 2
                                            For j = 0 To nodo.Nadd1 + nodo.N + nodo.Nadd - 1
                                                If i = 0 Then sp = nodo.mat(i, j).Spess
                                                nodo.mat(i, j) = nodo.mat(i + 1, j).Clone
                                                If i = 0 Then nodo.mat(i, j).Spess = sp
                                            Next
                                        Next
                                        nodo.M -= 1
                                    End If
                                Else
                                    mSolSx.materiali(indVert - nodo.Madd1 - 1).Annulla()
                                End If
                            Else
                                ' An interior mSolSx entry takes the whole row out of both side
                                ' stacks and the grid.
                                If nodo.M = 1 Then
                                    mSolSx.materiali(0).Annulla()
                                    Exit Sub
                                Else
                                    mSolDx.materiali.RemoveAt(indVert - nodo.Madd1 - 1)
                                    mSolSx.materiali.RemoveAt(indVert - nodo.Madd1 - 1)
                                    For i = indVert - nodo.Madd1 - 1 To nodo.M - 2
                                        For j = 0 To nodo.Nadd1 + nodo.N + nodo.Nadd - 1
                                            If i = 0 Then sp = nodo.mat(i, j).Spess
                                            nodo.mat(i, j) = nodo.mat(i + 1, j).Clone
                                            If i = 0 Then nodo.mat(i, j).Spess = sp
                                        Next
                                    Next
                                    nodo.M -= 1
                                End If
                            End If
                        End If

                    Case 1 To nodo.Nadd1
                        ' Nadd1 column: a filled cell is annulled, and an empty one offers to
                        ' remove the whole column.
                        If Me.Mtrl(indOrizz, indVert).Lambda > 0 Then
                            If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                                nodo.mat(indVert - nodo.Madd1 - 1, nodo.N + nodo.Nadd + nodo.Nadd1 - indOrizz).Annulla()
                            End If
                        Else
                            If MessageBox.Show("Eliminare l'intera colonna?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                                ' The single Nadd1 column is kept with its row-0 Spess set to 0,
                                ' which CalcDelta and CalcSpess then skip or add as nothing.
                                If nodo.Nadd1 = 1 Then
                                    nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - 1).Spess = 0
                                    Exit Sub
                                End If
                                ' The start index maps indOrizz back through the reversed Nadd1
                                ' order; columns from there to the end move left by one.
                                For i = nodo.N + nodo.Nadd + nodo.Nadd1 - indOrizz To nodo.N + nodo.Nadd + nodo.Nadd1 - 2
                                    For j = 0 To nodo.M - 1
                                        nodo.mat(j, i) = nodo.mat(j, i + 1).Clone
                                    Next
                                Next
                                nodo.Nadd1 -= 1
                            End If
                        End If

                    ' A central cell is only annulled; no row or column goes away.
                    Case nodo.Nadd1 + 1 To nodo.Nadd1 + nodo.N
                        If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                            nodo.mat(indVert - nodo.Madd1 - 1, indOrizz - nodo.Nadd1 - 1).Annulla()
                        End If

                    Case nodo.Nadd1 + nodo.N + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd
                        ' Nadd column: same pattern as the Nadd1 case, and a lone Nadd column is
                        ' kept with Spess 0 at mat(0, nodo.N).
                        If Me.Mtrl(indOrizz, indVert).Lambda > 0 Then
                            If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                                nodo.mat(indVert - nodo.Madd1 - 1, indOrizz - nodo.Nadd1 - 1).Annulla()
                            End If
                        Else
                            If MessageBox.Show("Eliminare l'intera colonna?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                                If nodo.Nadd = 1 Then
                                    nodo.mat(0, nodo.N).Spess = 0
                                    Exit Sub
                                End If
                                ' Columns from the clicked one to the end of the Nadd band move
                                ' left by one.
                                For i = indOrizz - nodo.Nadd1 - 1 To nodo.N + nodo.Nadd - 2
                                    For j = 0 To nodo.M - 1
                                        nodo.mat(j, i) = nodo.mat(j, i + 1).Clone
                                    Next
                                Next
                                nodo.Nadd -= 1
                            End If
                        End If

                    Case nodo.Nadd1 + nodo.N + nodo.Nadd + 1

                        If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                            ' Mirror for the mSolDx side, tested against mSolSx; with one row left
                            ' only mSolDx(0) is annulled.
                            If Me.Best(1, 1, indVert - nodo.Madd1 - 1) Or Me.Best(1, -1, indVert - nodo.Madd1 - 1) Then
                                If mSolSx.materiali(indVert - nodo.Madd1 - 1).Lambda = 0 Then
                                    If nodo.M = 1 Then
                                        mSolDx.materiali(0).Annulla()
                                        Exit Sub
                                    Else
                                        mSolDx.materiali.RemoveAt(indVert - nodo.Madd1 - 1)
                                        mSolSx.materiali.RemoveAt(indVert - nodo.Madd1 - 1)
                                        For i = indVert - nodo.Madd1 - 1 To nodo.M - 2
                                            For j = 0 To nodo.Nadd1 + nodo.N + nodo.Nadd - 1
                                                If i = 0 Then sp = nodo.mat(i, j).Spess
                                                nodo.mat(i, j) = nodo.mat(i + 1, j).Clone
                                                If i = 0 Then nodo.mat(i, j).Spess = sp
                                            Next
                                        Next
                                        nodo.M -= 1
                                    End If
                                Else
                                    mSolDx.materiali(indVert - nodo.Madd1 - 1).Annulla()
                                End If
                            Else
                                If nodo.M = 1 Then
                                    mSolDx.materiali(0).Annulla()
                                    Exit Sub
                                Else
                                    mSolDx.materiali.RemoveAt(indVert - nodo.Madd1 - 1)
                                    mSolSx.materiali.RemoveAt(indVert - nodo.Madd1 - 1)
                                    For i = indVert - nodo.Madd1 - 1 To nodo.M - 2
                                        For j = 0 To nodo.Nadd1 + nodo.N + nodo.Nadd - 1
                                            If i = 0 Then sp = nodo.mat(i, j).Spess
                                            nodo.mat(i, j) = nodo.mat(i + 1, j).Clone
                                            If i = 0 Then nodo.mat(i, j).Spess = sp
                                        Next
                                    Next
                                    nodo.M -= 1
                                End If
                            End If
                        End If
                End Select

            ' Madd rows: same choices as the Madd1 band, but storage rows run forward from nodo.M.
            Case nodo.Madd1 + nodo.M + 1 To nodo.M + nodo.Madd + nodo.Madd1

                Select Case indOrizz

                    Case 1 To nodo.Nadd1
                        If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                            nodo.mat(indVert - nodo.Madd1 - 1, nodo.Nadd1 + nodo.N + nodo.Nadd - indOrizz).Annulla()
                        End If

                    Case nodo.Nadd1 + 1 To nodo.Nadd1 + nodo.N

                        If Me.Mtrl(indOrizz, indVert).Lambda = 0 Then
                            If MessageBox.Show("Eliminare l'intera riga?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                                ' The single Madd row is kept with Spess 0 at mat(nodo.M, 0).
                                If nodo.Madd = 1 Then
                                    nodo.mat(nodo.M, 0).Spess = 0
                                    Exit Sub
                                End If
                                ' Rows from the clicked one to the end of the Madd band move up by
                                ' one.
                                For i = indVert - nodo.Madd1 - 1 To nodo.M + nodo.Madd - 2
                                    For j = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                        nodo.mat(i, j) = nodo.mat(i + 1, j).Clone
                                    Next
                                Next
                                nodo.Madd -= 1
                            End If
                        Else
                            If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                                nodo.mat(indVert - nodo.Madd1 - 1, indOrizz - nodo.Nadd1 - 1).Annulla()
                            End If
                        End If

                    Case nodo.Nadd1 + nodo.N + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd
                        If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                            nodo.mat(indVert - nodo.Madd1 - 1, indOrizz - nodo.Nadd1 - 1).Annulla()
                        End If

                End Select

            ' Bottom edge, which maps to mParInf; the end test uses Best with bStrutt 0.
            Case nodo.M + nodo.Madd + nodo.Madd1 + 1
                If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                    If Me.Best(0, -1, indOrizz - nodo.Nadd1 - 1) Or Me.Best(0, 1, indOrizz - nodo.Nadd1 - 1) Then
                        ' The column is removed only when the mParSup entry is empty as well;
                        ' otherwise mParSup still uses it.
                        If mParSup.materiali(indOrizz - nodo.Nadd1 - 1).Lambda = 0 Then

                            If nodo.N = 1 Then
                                mParInf.materiali(0).Annulla()
                                mParSup.materiali(0).Annulla()
                                Exit Sub
                            End If

                            mParInf.materiali.RemoveAt(indOrizz - nodo.Nadd1 - 1)
                            mParSup.materiali.RemoveAt(indOrizz - nodo.Nadd1 - 1)
                            For j = indOrizz - nodo.Nadd1 To nodo.N - 1
                                For i = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                                    If j = 1 Then
                                        sp = nodo.mat(i, j - 1).Spess
                                        nodo.mat(i, j - 1) = nodo.mat(i, j).Clone
                                        nodo.mat(i, j - 1).Spess = sp
                                    Else
                                        nodo.mat(i, j - 1) = nodo.mat(i, j).Clone
                                    End If
                                Next
                            Next
                            nodo.N -= 1
                        Else
                            ' Only the mParInf entry is annulled here. Cells of the Madd rows are
                            ' annulled too where the cell at column nodo.N + nodo.Nadd - 1 has
                            ' Lambda 0.
                            mParInf.materiali(indOrizz - nodo.Nadd1 - 1).Annulla()
                            For i = nodo.M To nodo.M + nodo.Madd - 1
                                If nodo.mat(i, nodo.N + nodo.Nadd - 1).Lambda = 0 Then
                                    nodo.mat(i, indOrizz - nodo.Nadd1).Annulla()
                                End If
                            Next
                        End If
                    Else
                        ' An interior mParInf entry removes the column from both lists, as for the
                        ' top edge.
                        If nodo.N = 1 Then
                            mParInf.materiali(0).Annulla()
                            mParSup.materiali(0).Annulla()
                            Exit Sub
                        End If

                        mParInf.materiali.RemoveAt(indOrizz - nodo.Nadd1 - 1)
                        mParSup.materiali.RemoveAt(indOrizz - nodo.Nadd1 - 1)
                        For j = indOrizz - nodo.Nadd1 To nodo.N - 1
                            For i = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                                If j = 1 Then
                                    sp = nodo.mat(i, j - 1).Spess
                                    nodo.mat(i, j - 1) = nodo.mat(i, j).Clone
                                    nodo.mat(i, j - 1).Spess = sp
                                Else
                                    nodo.mat(i, j - 1) = nodo.mat(i, j).Clone
                                End If
                            Next
                        Next
                        nodo.N -= 1
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Returns True when every entry of the chosen stack on one side of index has Lambda 0 or less.
    ''' bStrutt picks the stack: 0 mParInf, 1 mSolDx, 2 mParSup, 3 mSolSx; any other value returns
    ''' True. bDir -1 checks the entries after index, and any other value checks those before it.
    ''' </summary>
    Public Overrides Function Best(ByVal bStrutt As Byte, ByVal bDir As Integer, ByVal index As Integer) As Boolean
        Dim i As Integer
        Best = True
        Select Case bStrutt
            Case 0
                If bDir = -1 Then
                    ' Example: Lambdas 1, 2, 0 and index 1. bDir -1 checks only entry 2 and
                    ' returns True; bDir 1 checks entry 0 and returns False. At either end of the
                    ' list the loop is empty and the result is True.
                    For i = mParInf.materiali.Count - 1 To index + 1 Step -1
                        If mParInf.materiali(i).Lambda > 0 Then
                            Best = False
                            Exit For
                        End If
                    Next
                Else
                    For i = 0 To index - 1
                        If mParInf.materiali(i).Lambda > 0 Then
                            Best = False
                            Exit For
                        End If
                    Next
                End If
            Case 2
                If bDir = -1 Then
                    For i = mParInf.materiali.Count - 1 To index + 1 Step -1
                        If mParSup.materiali(i).Lambda > 0 Then
                            Best = False
                            Exit For
                        End If
                    Next
                Else
                    For i = 0 To index - 1
                        If mParSup.materiali(i).Lambda > 0 Then
                            Best = False
                            Exit For
                        End If
                    Next
                End If
            Case 1
                If bDir = -1 Then
                    For i = mSolDx.materiali.Count - 1 To index + 1 Step -1
                        If mSolDx.materiali(i).Lambda > 0 Then
                            Best = False
                            Exit For
                        End If
                    Next
                Else
                    For i = 0 To index - 1
                        If mSolDx.materiali(i).Lambda > 0 Then
                            Best = False
                            Exit For
                        End If
                    Next
                End If
            Case 3
                If bDir = -1 Then
                    For i = mSolSx.materiali.Count - 1 To index + 1 Step -1
                        If mSolSx.materiali(i).Lambda > 0 Then
                            Best = False
                            Exit For
                        End If
                    Next
                Else
                    For i = 0 To index - 1
                        If mSolSx.materiali(i).Lambda > 0 Then
                            Best = False
                            Exit For
                        End If
                    Next
                End If
        End Select
    End Function
    ''' <summary>
    ''' Refreshes the totals of the four stacks and their thicknesses, then builds 13 cumulative
    ''' coordinates per axis in mSpessX and mSpessY. A slot equal to the one before it marks a step
    ''' of zero width.
    ''' </summary>
    Public Overrides Sub CalcSpess()
        Dim i As Integer

        mParInf.CalcTot()
        mParSup.CalcTot()
        mSolDx.CalcTot()
        mSolSx.CalcTot()

        mSpessParInf = Me.SpessMat(mParInf)
        mSpessParSup = Me.SpessMat(mParSup)
        mSpessSolDx = Me.SpessMat(mSolDx)
        mSpessSolSx = Me.SpessMat(mSolSx)

        ' ReDim without Preserve rebuilds both arrays as 13 zeroed entries, 0 to 12, on every
        ' call.
        ReDim mSpessX(12), mSpessY(12)

        ' Example: mSolDx.Lungh 0.5, one Nadd1 column of 0.1, mParInf.Spess 0.3 and one Nadd
        ' column of 0.1 give X slots 0 to 6 of 0.5, 0.6, 0.6, 0.9, 0.9, 1.0 and 1.5.
        mSpessX(0) = mSolDx.Lungh

        mSpessX(1) = mSpessX(0)
        For i = 0 To nodo.Nadd1 - 1
            mSpessX(1) += nodo.mat(0, nodo.N + nodo.Nadd + i).Spess
        Next

        mSpessX(2) = mSpessX(1)

        mSpessX(3) = mSpessX(2) + mParInf.Spess

        mSpessX(4) = mSpessX(3)

        mSpessX(5) = mSpessX(4)
        For i = 0 To nodo.Nadd - 1
            mSpessX(5) += nodo.mat(0, nodo.N + i).Spess
        Next

        mSpessX(6) = mSpessX(5) + mSolDx.Lungh

        ' Slots 7 to 9 repeat slots 0 to 2, and slots 10 to 12 repeat slots 4 to 6; in the example
        ' they are 0.5, 0.6, 0.6 and 0.9, 1.0, 1.5, so slot 12 is the full width.
        For i = 7 To 9
            mSpessX(i) = mSpessX(i - 7)
        Next

        For i = 10 To 12
            mSpessX(i) = mSpessX(i - 6)
        Next

        ' Y starts at mParInf.Lungh, adds the Madd rows, then mSolDx.Spess for the middle band,
        ' then the Madd1 rows, and finally mParInf.Lungh again; slot 12 is the full height that
        ' DimPonte reports.
        mSpessY(0) = mParInf.Lungh

        mSpessY(1) = mSpessY(0)

        mSpessY(2) = mSpessY(1)

        mSpessY(3) = mSpessY(2)
        For i = 0 To nodo.Madd - 1
            mSpessY(3) += nodo.mat(nodo.M + i, 0).Spess
        Next

        mSpessY(4) = mSpessY(3)

        mSpessY(5) = mSpessY(4)

        mSpessY(6) = mSpessY(5) + mSolDx.Spess

        mSpessY(7) = mSpessY(6)

        mSpessY(8) = mSpessY(7)

        mSpessY(9) = mSpessY(8)
        For i = 0 To nodo.Madd1 - 1
            mSpessY(9) += nodo.mat(nodo.M + nodo.Madd + i, 0).Spess
        Next

        mSpessY(10) = mSpessY(9)
        mSpessY(11) = mSpessY(10)
        mSpessY(12) = mSpessY(11) + mParInf.Lungh

    End Sub

    ''' <summary>
    ''' Tallies element subdivisions into 13 slots per axis: elFin.N for columns and elFin.M for
    ''' rows. Each column's nX or row's nY lands in a slot chosen by whether the cells it crosses
    ''' have Lambda 0, so filled and empty runs are counted apart. It reads the nX and nY that
    ''' CalcDelta sets, and calls elFin.Ridim once every slot is filled.
    ''' </summary>
    Protected Overrides Sub Ridim()
        Dim i, j As Integer
        Dim k As Integer
        Dim l As Integer
        ' ReDim zeroes every slot, so the additions below start from 0 except in the slots seeded
        ' with mNfix.
        ReDim elFin.N(12), elFin.M(12)

        elFin.N(0) = mNfix
        elFin.N(7) = mNfix

        ' j stops at the first Madd1 row with nonzero Spess, or at nodo.Madd1 when none has one. k
        ' does the same for the Madd rows just below, and these two rows decide the slot of each
        ' column.
        j = 0
        Do While nodo.mat(nodo.M + nodo.Madd + j, 0).Spess = 0
            j += 1
            If j = nodo.Madd1 Then
                Exit Do
            End If
        Loop
        k = 0
        Do While nodo.mat(nodo.M + k, 0).Spess = 0
            k += 1
            If k = nodo.Madd Then
                Exit Do
            End If
        Loop

        ' When no Madd row has thickness, every Nadd1 column's nX goes into slot 0. Otherwise an
        ' empty cell in row nodo.M + k sends it to slot 0 and a filled one to slot 1. Slots 7 and
        ' 8 split the same way on Madd1 row j.
        If k = nodo.Madd Then
            If j = nodo.Madd1 Then
                For i = 0 To nodo.Nadd1 - 1
                    elFin.N(0) += nodo.mat(0, nodo.N + nodo.Nadd + i).nX
                    elFin.N(7) += nodo.mat(0, nodo.N + nodo.Nadd + i).nX
                Next
            Else
                For i = 0 To nodo.Nadd1 - 1
                    elFin.N(0) += nodo.mat(0, nodo.N + nodo.Nadd + i).nX
                    If nodo.mat(nodo.M + nodo.Madd + j, nodo.N + nodo.Nadd + i).Lambda = 0 Then
                        elFin.N(7) += nodo.mat(0, nodo.N + nodo.Nadd + i).nX
                    Else
                        elFin.N(8) += nodo.mat(0, nodo.N + nodo.Nadd + i).nX
                    End If
                Next
            End If
        Else
            If j = nodo.Madd1 Then
                For i = 0 To nodo.Nadd1 - 1
                    If nodo.mat(nodo.M + k, nodo.N + nodo.Nadd + i).Lambda = 0 Then
                        elFin.N(0) += nodo.mat(0, nodo.N + nodo.Nadd + i).nX
                    Else
                        elFin.N(1) += nodo.mat(0, nodo.N + nodo.Nadd + i).nX
                    End If
                    elFin.N(7) += nodo.mat(0, nodo.N + nodo.Nadd + i).nX
                Next
            Else
                For i = 0 To nodo.Nadd1 - 1
                    If nodo.mat(nodo.M + k, nodo.N + nodo.Nadd + i).Lambda = 0 Then
                        elFin.N(0) += nodo.mat(0, nodo.N + nodo.Nadd + i).nX
                    Else
                        elFin.N(1) += nodo.mat(0, nodo.N + nodo.Nadd + i).nX
                    End If
                    If nodo.mat(nodo.M + nodo.Madd + j, nodo.N + nodo.Nadd + i).Lambda = 0 Then
                        elFin.N(7) += nodo.mat(0, nodo.N + nodo.Nadd + i).nX
                    Else
                        elFin.N(8) += nodo.mat(0, nodo.N + nodo.Nadd + i).nX
                    End If
                Next
            End If
        End If

        ' mParInf columns fall into three runs. A leading run where either stack is empty goes to
        ' slot 2 if mParSup is empty, else slot 9. A middle run where both have positive Lambda
        ' goes to slot 3. The rest go to slot 4 or 10. Example: (inf, sup) Lambda pairs (1,0),
        ' (1,1), (0,1) send their nX to slots 2, 3 and 10.
        i = 0
        Do While mParInf.materiali(i).Lambda * mParSup.materiali(i).Lambda = 0
            If mParSup.materiali(i).Lambda = 0 Then
                elFin.N(2) += mParInf.materiali(i).nX
            Else
                elFin.N(9) += mParInf.materiali(i).nX
            End If
            i += 1
            If i = nodo.N Then Exit Do
        Loop
        If i < nodo.N Then
            Do While mParInf.materiali(i).Lambda * mParSup.materiali(i).Lambda > 0
                elFin.N(3) += mParInf.materiali(i).nX
                i += 1
                If i = nodo.N Then Exit Do
            Loop
        End If
        ' The trailing loop places every remaining column by mParSup alone, including any later
        ' column where both stacks are filled.
        If i < nodo.N Then
            Do While i < nodo.N
                If mParSup.materiali(i).Lambda = 0 Then
                    elFin.N(4) += mParInf.materiali(i).nX
                Else
                    elFin.N(10) += mParInf.materiali(i).nX
                End If
                i += 1
            Loop
        End If

        ' Nadd columns mirror the Nadd1 case, with slots 6/5 on the Madd row and 12/11 on the
        ' Madd1 row, both seeded with mNfix.
        elFin.N(6) = mNfix
        elFin.N(12) = mNfix
        If k = nodo.Madd Then
            If j = nodo.Madd1 Then
                For i = 0 To nodo.Nadd - 1
                    elFin.N(6) += nodo.mat(0, nodo.N + i).nX
                    elFin.N(12) += nodo.mat(0, nodo.N + i).nX
                Next
            Else
                For i = 0 To nodo.Nadd - 1
                    elFin.N(6) += nodo.mat(0, nodo.N + i).nX
                    If nodo.mat(nodo.M + nodo.Madd + j, nodo.N + i).Lambda = 0 Then
                        elFin.N(12) += nodo.mat(0, nodo.N + i).nX
                    Else
                        elFin.N(11) += nodo.mat(0, nodo.N + i).nX
                    End If
                Next
            End If
        Else
            If j = nodo.Madd1 Then
                For i = 0 To nodo.Nadd - 1
                    If nodo.mat(nodo.M + k, nodo.N + i).Lambda = 0 Then
                        elFin.N(6) += nodo.mat(0, nodo.N + i).nX
                    Else
                        elFin.N(5) += nodo.mat(0, nodo.N + i).nX
                    End If
                    elFin.N(12) += nodo.mat(0, nodo.N + i).nX
                Next
            Else
                For i = 0 To nodo.Nadd - 1
                    If nodo.mat(nodo.M + k, nodo.N + i).Lambda = 0 Then
                        elFin.N(6) += nodo.mat(0, nodo.N + i).nX
                    Else
                        elFin.N(5) += nodo.mat(0, nodo.N + i).nX
                    End If
                    If nodo.mat(nodo.M + nodo.Madd + j, nodo.N + i).Lambda = 0 Then
                        elFin.N(12) += nodo.mat(0, nodo.N + i).nX
                    Else
                        elFin.N(11) += nodo.mat(0, nodo.N + i).nX
                    End If
                Next
            End If
        End If

        ' For the rows, i and j now become the first Nadd and Nadd1 columns with nonzero Spess, or
        ' the band counts when none has one; these loops stop on >=.
        elFin.M(0) = mNfix
        i = 0
        Do While nodo.mat(0, nodo.N + i).Spess = 0
            i += 1
            If i >= nodo.Nadd Then Exit Do
        Loop
        j = 0
        Do While nodo.mat(0, nodo.N + nodo.Nadd + j).Spess = 0
            j += 1
            If j >= nodo.Nadd1 Then Exit Do
        Loop
        ' Each Madd row's nY is placed by the pair (cell in column nodo.N + i, cell in column
        ' nodo.N + nodo.Nadd + j). Both empty go to slot 0, only the second filled to slot 2, only
        ' the first filled to slot 1, and both filled to slot 3. A band with no thick column
        ' counts as empty.
        If i = nodo.Nadd Then
            If j = nodo.Nadd1 Then
                For k = 0 To nodo.Madd - 1
                    elFin.M(0) += nodo.mat(nodo.M + k, 0).nY
                Next
            Else
                For k = 0 To nodo.Madd - 1
                    If nodo.mat(nodo.M + k, nodo.N + nodo.Nadd + j).Lambda = 0 Then
                        elFin.M(0) += nodo.mat(nodo.M + k, 0).nY
                    Else
                        elFin.M(2) += nodo.mat(nodo.M + k, 0).nY
                    End If
                Next
            End If
        Else
            If j = nodo.Nadd1 Then
                For k = 0 To nodo.Madd - 1
                    If nodo.mat(nodo.M + k, nodo.N + i).Lambda = 0 Then
                        elFin.M(0) += nodo.mat(nodo.M + k, 0).nY
                    Else
                        elFin.M(1) += nodo.mat(nodo.M + k, 0).nY
                    End If
                Next
            Else
                For k = 0 To nodo.Madd - 1
                    If nodo.mat(nodo.M + k, nodo.N + i).Lambda = 0 Then
                        If nodo.mat(nodo.M + k, nodo.N + nodo.Nadd + j).Lambda = 0 Then
                            elFin.M(0) += nodo.mat(nodo.M + k, 0).nY
                        Else
                            elFin.M(2) += nodo.mat(nodo.M + k, 0).nY
                        End If
                    Else
                        If nodo.mat(nodo.M + k, nodo.N + nodo.Nadd + j).Lambda = 0 Then
                            elFin.M(1) += nodo.mat(nodo.M + k, 0).nY
                        Else
                            elFin.M(3) += nodo.mat(nodo.M + k, 0).nY
                        End If
                    End If
                Next
            End If
        End If

        ' mSolDx rows are walked from nodo.M - 1 down to 0 in three runs like the mParInf columns.
        ' Leading rows where either side is empty go to slot 4 if mSolDx is empty, else slot 5.
        ' Rows with both sides filled go to slot 6. The rest go to slot 8 if mSolSx is empty, else
        ' slot 7.
        l = nodo.M - 1
        Do While mSolDx.materiali(l).Lambda * mSolSx.materiali(l).Lambda = 0
            If mSolDx.materiali(l).Lambda = 0 Then
                elFin.M(4) += mSolDx.materiali(l).nY
            Else
                elFin.M(5) += mSolDx.materiali(l).nY
            End If
            l -= 1
            If l < 0 Then Exit Do
        Loop
        ' If slot 5 got a single subdivision, the entry at nodo.M - 1 is set to two subdivisions
        ' of half its deltaY and the slot is recorded as 2.
        If elFin.M(5) = 1 Then

            mSolDx.materiali(nodo.M - 1).nY = 2
            mSolDx.materiali(nodo.M - 1).deltaY /= 2
            elFin.M(5) = 2

        End If

        ' l is still at the first row not taken by the leading run, so the middle run picks up
        ' from there; below zero, both later loops are skipped.
        If l >= 0 Then
            Do While mSolDx.materiali(l).Lambda * mSolSx.materiali(l).Lambda > 0
                elFin.M(6) += mSolDx.materiali(l).nY
                l -= 1
                If l < 0 Then Exit Do
            Loop
        End If
        If l >= 0 Then
            Do While l >= 0
                If mSolSx.materiali(l).Lambda = 0 Then
                    elFin.M(8) += mSolDx.materiali(l).nY
                Else
                    elFin.M(7) += mSolDx.materiali(l).nY
                End If
                l -= 1
            Loop
        End If

        ' Madd1 rows use slots 12, 11, 10 and 9 with the same pairing as the Madd rows use for
        ' slots 0, 2, 1 and 3; slot 12 is seeded with mNfix.
        elFin.M(12) = mNfix
        If i = nodo.Nadd Then
            If j = nodo.Nadd1 Then
                For k = 0 To nodo.Madd1 - 1
                    elFin.M(12) += nodo.mat(nodo.M + nodo.Madd + k, 0).nY
                Next
            Else
                For k = 0 To nodo.Madd1 - 1
                    If nodo.mat(nodo.M + nodo.Madd + k, nodo.N + nodo.Nadd + j).Lambda = 0 Then
                        elFin.M(12) += nodo.mat(nodo.M + nodo.Madd + k, 0).nY
                    Else
                        elFin.M(11) += nodo.mat(nodo.M + nodo.Madd + k, 0).nY
                    End If
                Next
            End If
        Else
            If j = nodo.Nadd1 Then
                For k = 0 To nodo.Madd1 - 1
                    If nodo.mat(nodo.M + nodo.Madd + k, nodo.N + i).Lambda = 0 Then
                        elFin.M(12) += nodo.mat(nodo.M + nodo.Madd + k, 0).nY
                    Else
                        elFin.M(10) += nodo.mat(nodo.M + nodo.Madd + k, 0).nY
                    End If
                Next
            Else
                For k = 0 To nodo.Madd1 - 1
                    If nodo.mat(nodo.M + nodo.Madd + k, nodo.N + i).Lambda = 0 Then

                        If nodo.mat(nodo.M + nodo.Madd + k, nodo.N + nodo.Nadd + j).Lambda = 0 Then
                            elFin.M(12) += nodo.mat(nodo.M + nodo.Madd + k, 0).nY
                        Else
                            elFin.M(11) += nodo.mat(nodo.M + nodo.Madd + k, 0).nY
                        End If

                    Else
                        If nodo.mat(nodo.M + nodo.Madd + k, nodo.N + nodo.Nadd + j).Lambda = 0 Then
                            elFin.M(10) += nodo.mat(nodo.M + nodo.Madd + k, 0).nY
                        Else
                            elFin.M(9) += nodo.mat(nodo.M + nodo.Madd + k, 0).nY
                        End If
                    End If
                Next
            End If
        End If

        elFin.Ridim()
    End Sub
    ''' <summary>
    ''' Writes each element's Lambda and 1/Mu into elFin.lambda and elFin.mu1, numbered from 1 by
    ''' ind, row by row. Rows run: mNfix over the mParInf columns, Madd in reverse, mSolDx in
    ''' reverse, Madd1, then mNfix over mParSup. Within a row, columns run Nadd1 in reverse, then
    ''' mParInf, then Nadd, with mNfix outer columns on both sides only in the mSolDx rows. Cells
    ''' without positive Lambda get no number.
    ''' </summary>
    Protected Overrides Sub DefLambda()
        Dim i, j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim ind As Integer
        Dim nIn, nFin As Integer
        Dim nInY, nFinY As Integer

        ind = 0
        nFinY = mNfix

        ' The first band is mNfix element rows, each taking only the filled mParInf columns, nX
        ' elements per column.
        For j = 1 To nFinY
            nFin = 0
            For i = 0 To mParInf.materiali.Count - 1
                If mParInf.materiali(i).Lambda > 0 Then
                    nIn = nFin + 1
                    nFin += mParInf.materiali(i).nX
                    For k = nIn To nFin
                        ind += 1
                        elFin.lambda(ind) = mParInf.materiali(i).Lambda
                        elFin.mu1(ind) = 1 / mParInf.materiali(i).Mu
                    Next
                End If
            Next
        Next

        ' Madd rows run from nodo.M + nodo.Madd - 1 down to nodo.M, the same reversed order
        ' DefDeltaElFin uses for the y spacings.
        For j = nodo.M + nodo.Madd - 1 To nodo.M Step -1
            ' nInY and nFinY only drive the per-row repeat; the element number comes from ind
            ' alone.
            nInY = nFinY + 1
            nFinY += nodo.mat(j, 0).nY
            For k = nInY To nFinY
                nFin = 0
                For i = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 To nodo.N + nodo.Nadd Step -1
                    If nodo.mat(j, i).Lambda > 0 Then
                        nIn = nFin + 1
                        nFin += nodo.mat(0, i).nX
                        For l = nIn To nFin
                            ind += 1
                            elFin.lambda(ind) = nodo.mat(j, i).Lambda
                            elFin.mu1(ind) = 1 / nodo.mat(j, i).Mu
                        Next l
                    End If
                Next
                ' Central columns take their width from the mParInf nX but their Lambda and Mu
                ' from grid row j.
                For i = 0 To mParInf.materiali.Count - 1
                    If nodo.mat(j, i).Lambda > 0 Then
                        nIn = nFin + 1
                        nFin += mParInf.materiali(i).nX
                        For l = nIn To nFin
                            ind += 1
                            elFin.lambda(ind) = nodo.mat(j, i).Lambda
                            elFin.mu1(ind) = 1 / nodo.mat(j, i).Mu
                        Next l
                    End If
                Next i
                For i = nodo.N To nodo.N + nodo.Nadd - 1
                    If nodo.mat(j, i).Lambda > 0 Then
                        nIn = nFin + 1
                        nFin += nodo.mat(0, i).nX
                        For l = nIn To nFin
                            ind += 1
                            elFin.lambda(ind) = nodo.mat(j, i).Lambda
                            elFin.mu1(ind) = 1 / nodo.mat(j, i).Mu
                        Next l
                    End If
                Next i
            Next
        Next

        ' mSolDx rows run in reverse too. Here nIn and nFin advance over every column even when a
        ' cell is skipped, while numbering still follows ind.
        For j = mSolDx.materiali.Count - 1 To 0 Step -1
            nInY = nFinY + 1
            nFinY += mSolDx.materiali(j).nY
            For k = nInY To nFinY
                nIn = 1
                nFin = mNfix
                ' Outer mNfix columns on the mSolSx side take that stack's entry for the row.
                If mSolSx.materiali(j).Lambda > 0 Then
                    For l = nIn To nFin
                        ind += 1
                        elFin.lambda(ind) = mSolSx.materiali(j).Lambda
                        elFin.mu1(ind) = 1 / mSolSx.materiali(j).Mu
                    Next
                End If
                For i = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 To nodo.N + nodo.Nadd Step -1
                    nIn = nFin + 1
                    nFin += nodo.mat(0, i).nX
                    If nodo.mat(j, i).Lambda > 0 Then
                        For l = nIn To nFin
                            ind += 1
                            elFin.lambda(ind) = nodo.mat(j, i).Lambda
                            elFin.mu1(ind) = 1 / nodo.mat(j, i).Mu
                        Next
                    End If
                Next i
                For i = 0 To mParInf.materiali.Count - 1
                    nIn = nFin + 1
                    nFin += mParInf.materiali(i).nX
                    If nodo.mat(j, i).Lambda > 0 Then
                        For l = nIn To nFin
                            ind += 1
                            elFin.lambda(ind) = nodo.mat(j, i).Lambda
                            elFin.mu1(ind) = 1 / nodo.mat(j, i).Mu
                        Next l
                    End If
                Next i
                For i = nodo.N To nodo.N + nodo.Nadd - 1
                    nIn = nFin + 1
                    nFin += nodo.mat(0, i).nX
                    If nodo.mat(j, i).Lambda > 0 Then
                        For l = nIn To nFin
                            ind += 1
                            elFin.lambda(ind) = nodo.mat(j, i).Lambda
                            elFin.mu1(ind) = 1 / nodo.mat(j, i).Mu
                        Next l
                    End If
                Next i
                ' Outer mNfix columns on the mSolDx side close each row of this band.
                nIn = nFin + 1
                nFin += mNfix
                If mSolDx.materiali(j).Lambda > 0 Then
                    For l = nIn To nFin
                        ind += 1
                        elFin.lambda(ind) = mSolDx.materiali(j).Lambda
                        elFin.mu1(ind) = 1 / mSolDx.materiali(j).Mu
                    Next
                End If
            Next
        Next

        ' Madd1 rows run forward, with the same three column groups as the Madd rows and no outer
        ' columns.
        For j = nodo.M + nodo.Madd To nodo.M + nodo.Madd + nodo.Madd1 - 1
            nInY = nFinY + 1
            nFinY += nodo.mat(j, 0).nY
            For k = nInY To nFinY
                nFin = 0
                For i = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 To nodo.N + nodo.Nadd Step -1
                    If nodo.mat(j, i).Lambda > 0 Then
                        nIn = nFin + 1
                        nFin += nodo.mat(0, i).nX
                        For l = nIn To nFin
                            ind += 1
                            elFin.lambda(ind) = nodo.mat(j, i).Lambda
                            elFin.mu1(ind) = 1 / nodo.mat(j, i).Mu
                        Next l
                    End If
                Next
                For i = 0 To mParInf.materiali.Count - 1
                    If nodo.mat(j, i).Lambda > 0 Then
                        nIn = nFin + 1
                        nFin += mParInf.materiali(i).nX
                        If nodo.mat(j, i).Lambda > 0 Then
                            For l = nIn To nFin
                                ind += 1
                                elFin.lambda(ind) = nodo.mat(j, i).Lambda
                                elFin.mu1(ind) = 1 / nodo.mat(j, i).Mu
                            Next l
                        End If
                    End If
                Next i
                For i = nodo.N To nodo.N + nodo.Nadd - 1
                    If nodo.mat(j, i).Lambda > 0 Then
                        nIn = nFin + 1
                        nFin += nodo.mat(0, i).nX
                        For l = nIn To nFin
                            ind += 1
                            elFin.lambda(ind) = nodo.mat(j, i).Lambda
                            elFin.mu1(ind) = 1 / nodo.mat(j, i).Mu
                        Next l
                    End If
                Next i
            Next
        Next

        ' The last band is mNfix rows using mParSup's Lambda and Mu, with column widths still
        ' taken from the mParInf nX.
        nInY = nFinY + 1
        nFinY += mNfix
        For j = nInY To nFinY
            nFin = 0
            For i = 0 To mParInf.materiali.Count - 1
                If mParSup.materiali(i).Lambda > 0 Then
                    nIn = nFin + 1
                    nFin += mParInf.materiali(i).nX
                    For k = nIn To nFin
                        ind += 1
                        elFin.lambda(ind) = mParSup.materiali(i).Lambda
                        elFin.mu1(ind) = 1 / mParSup.materiali(i).Mu
                    Next
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Fills the 1-based spacing arrays elFin.deltaX and elFin.deltaY in the same column and row
    ''' order that DefLambda numbers elements. Each axis opens and closes with an elFin.MeshGeom
    ''' call given mNfix and a Lungh: start 0 and True first, then ind and False. ind tracks the
    ''' last position written by hand.
    ''' </summary>
    Protected Overrides Sub DefDeltaElFin()
        Dim i As Integer
        Dim j As Integer
        Dim ind As Integer


        elFin.MeshGeom(5, mNfix, mSolDx.Lungh, elFin.deltaX, 0, True)
        ' ind starts at mNfix, so the Nadd1 spacings begin at position mNfix + 1, just after those
        ' given to the first MeshGeom call.
        ind = mNfix
        ' Nadd1 columns in reverse: with mNfix 10 and one Nadd1 column of nX 3, positions 11 to 13
        ' receive its deltaX.
        For i = nodo.Nadd1 - 1 To 0 Step -1
            For j = ind + 1 To ind + nodo.mat(0, nodo.N + nodo.Nadd + i).nX
                elFin.deltaX(j) = nodo.mat(0, nodo.N + nodo.Nadd + i).deltaX
            Next
            ind += nodo.mat(0, nodo.N + nodo.Nadd + i).nX
        Next
        For i = 0 To nodo.N - 1
            For j = ind + 1 To ind + mParInf.materiali(i).nX
                elFin.deltaX(j) = mParInf.materiali(i).deltaX
            Next
            ind += mParInf.materiali(i).nX
        Next
        For i = 0 To nodo.Nadd - 1
            For j = ind + 1 To ind + nodo.mat(0, nodo.N + i).nX
                elFin.deltaX(j) = nodo.mat(0, nodo.N + i).deltaX
            Next
            ind += nodo.mat(0, nodo.N + i).nX
        Next
        elFin.MeshGeom(5, mNfix, mSolDx.Lungh, elFin.deltaX, ind, False)

        ' Y uses mParInf.Lungh at both ends. Rows go Madd in reverse, mSolDx from nodo.M - 1 down
        ' to 0, then Madd1 forward.
        elFin.MeshGeom(5, mNfix, mParInf.Lungh, elFin.deltaY, 0, True)
        ind = mNfix
        For i = nodo.Madd - 1 To 0 Step -1
            For j = ind + 1 To ind + nodo.mat(nodo.M + i, 0).nY
                elFin.deltaY(j) = nodo.mat(nodo.M + i, 0).deltaY
            Next
            ind += nodo.mat(nodo.M + i, 0).nY
        Next
        For i = nodo.M - 1 To 0 Step -1
            For j = ind + 1 To ind + mSolDx.materiali(i).nY
                elFin.deltaY(j) = mSolDx.materiali(i).deltaY
            Next
            ind += mSolDx.materiali(i).nY
        Next
        For i = 0 To nodo.Madd1 - 1
            For j = ind + 1 To ind + nodo.mat(nodo.M + nodo.Madd + i, 0).nY
                elFin.deltaY(j) = nodo.mat(nodo.M + nodo.Madd + i, 0).deltaY
            Next
            ind += nodo.mat(nodo.M + nodo.Madd + i, 0).nY
        Next
        elFin.MeshGeom(5, mNfix, mParInf.Lungh, elFin.deltaY, ind, False)

    End Sub
    ''' <summary>
    ''' Stores mtr.Clone at the storage spot for a clicked position, using the same mapping as
    ''' GetMat. The old Spess is kept when it was positive, so changing material leaves the geometry
    ''' alone: old 0.2 with mtr.Spess 0.5 stays 0.2, while old 0 takes 0.5. Unmapped positions
    ''' change nothing, and CalcSpess runs at the end in every case.
    ''' </summary>
    Protected Overrides Sub SetMat(ByVal indX As Integer, ByVal indY As Integer, ByRef mtr As it.zenvozo.base.ClsMateriale)
        Dim Sp As Double

        Select Case indY

            Case 0
                ' The top edge writes mParSup; indX must lie above nodo.Nadd1 and within the
                ' mParInf entry count past it.
                If indX > nodo.Nadd1 And indX <= mParInf.materiali.Count + nodo.Nadd1 Then
                    Sp = mParSup.materiali(indX - nodo.Nadd1 - 1).Spess
                    mParSup.materiali(indX - nodo.Nadd1 - 1) = mtr.Clone
                    If Sp > 0 Then mParSup.materiali(indX - nodo.Nadd1 - 1).Spess = Sp
                End If

            Case 1 To nodo.Madd1
                Select Case indX

                    Case 1 To nodo.Nadd1
                        Sp = nodo.mat(nodo.M + nodo.Madd1 + nodo.Madd - indY, nodo.Nadd1 + nodo.N + nodo.Nadd - indX).Spess
                        nodo.mat(nodo.M + nodo.Madd1 + nodo.Madd - indY, nodo.Nadd1 + nodo.N + nodo.Nadd - indX) = mtr.Clone
                        If Sp > 0 Then nodo.mat(nodo.M + nodo.Madd1 + nodo.Madd - indY, nodo.Nadd1 + nodo.N + nodo.Nadd - indX).Spess = Sp

                    Case nodo.Nadd1 + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd
                        Sp = nodo.mat(nodo.M + nodo.Madd1 + nodo.Madd - indY, indX - nodo.Nadd1 - 1).Spess
                        nodo.mat(nodo.M + nodo.Madd1 + nodo.Madd - indY, indX - nodo.Nadd1 - 1) = mtr.Clone
                        If Sp > 0 Then nodo.mat(nodo.M + nodo.Madd1 + nodo.Madd - indY, indX - nodo.Nadd1 - 1).Spess = Sp

                End Select

            Case nodo.Madd1 + 1 To nodo.Madd1 + nodo.M

                Select Case indX

                    ' Horizontal 0 of a nodo.M row is mSolSx, and the last horizontal index is
                    ' mSolDx.
                    Case 0

                        Sp = mSolSx.materiali(indY - nodo.Madd1 - 1).Spess
                        mSolSx.materiali(indY - nodo.Madd1 - 1) = mtr.Clone
                        If Sp > 0 Then mSolSx.materiali(indY - nodo.Madd1 - 1).Spess = Sp

                    Case 1 To nodo.Nadd1
                        Sp = nodo.mat(indY - nodo.Madd1 - 1, nodo.N + nodo.Nadd1 + nodo.Nadd - indX).Spess
                        nodo.mat(indY - nodo.Madd1 - 1, nodo.N + nodo.Nadd1 + nodo.Nadd - indX) = mtr.Clone
                        If Sp > 0 Then nodo.mat(indY - nodo.Madd1 - 1, nodo.N + nodo.Nadd1 + nodo.Nadd - indX).Spess = Sp

                    Case nodo.Nadd1 + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd

                        Sp = nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1 - 1).Spess
                        nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1 - 1) = mtr.Clone
                        If Sp > 0 Then nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1 - 1).Spess = Sp

                    Case nodo.Nadd1 + nodo.N + nodo.Nadd + 1

                        Sp = mSolDx.materiali(indY - nodo.Madd1 - 1).Spess
                        mSolDx.materiali(indY - nodo.Madd1 - 1) = mtr.Clone
                        If Sp > 0 Then mSolDx.materiali(indY - nodo.Madd1 - 1).Spess = Sp

                End Select

            Case nodo.M + nodo.Madd1 + 1 To nodo.M + nodo.Madd1 + nodo.Madd

                Select Case indX

                    Case 1 To nodo.Nadd1

                        Sp = nodo.mat(indY - nodo.Madd1 - 1, nodo.N + nodo.Nadd + nodo.Nadd1 - indX).Spess
                        nodo.mat(indY - nodo.Madd1 - 1, nodo.N + nodo.Nadd + nodo.Nadd1 - indX) = mtr.Clone
                        If Sp > 0 Then nodo.mat(indY - nodo.Madd1 - 1, nodo.N + nodo.Nadd + nodo.Nadd1 - indX).Spess = Sp

                    Case nodo.Nadd1 + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd

                        Sp = nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1 - 1).Spess
                        nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1 - 1) = mtr.Clone
                        If Sp > 0 Then nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1 - 1).Spess = Sp

                End Select

            ' The bottom edge writes mParInf, bounded by nodo.N rather than the list count.
            Case nodo.M + nodo.Madd1 + nodo.Madd + 1
                If indX > nodo.Nadd1 And indX <= nodo.N + nodo.Nadd1 Then
                    Sp = mParInf.materiali(indX - nodo.Nadd1 - 1).Spess
                    mParInf.materiali(indX - nodo.Nadd1 - 1) = mtr.Clone
                    If Sp > 0 Then mParInf.materiali(indX - nodo.Nadd1 - 1).Spess = Sp
                End If

        End Select

        CalcSpess()
    End Sub
    ''' <summary>
    ''' Returns a clone of the material at a clicked position, or a new ClsMateriale where no
    ''' mapping applies. Examples of unmapped spots: horizontal 0 in the Madd1 or Madd rows, or edge
    ''' columns outside the mParInf range. With all counts 1, (2, 0) gives mParSup entry 0 and (1,
    ''' 3) gives grid cell (1, 2).
    ''' </summary>
    Protected Overrides Function GetMat(ByVal indX As Integer, ByVal indY As Integer) As it.zenvozo.base.ClsMateriale
        GetMat = New it.zenvozo.base.ClsMateriale

        Select Case indY

            Case 0

                If indX > nodo.Nadd1 And indX <= nodo.N + nodo.Nadd1 Then
                    GetMat = mParSup.materiali(indX - nodo.Nadd1 - 1).Clone
                End If

            Case 1 To nodo.Madd1
                Select Case indX

                    Case 1 To nodo.Nadd1
                        GetMat = nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indY, nodo.Nadd1 + nodo.N + nodo.Nadd - indX).Clone
                    Case nodo.Nadd1 + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd
                        GetMat = nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indY, indX - nodo.Nadd1 - 1).Clone

                End Select

            Case nodo.Madd1 + 1 To nodo.Madd1 + nodo.M

                Select Case indX

                    Case 0

                        GetMat = mSolSx.materiali(indY - nodo.Madd1 - 1).Clone

                    Case 1 To nodo.Nadd1
                        GetMat = nodo.mat(indY - nodo.Madd1 - 1, nodo.N + nodo.Nadd + nodo.Nadd1 - indX).Clone

                    Case nodo.Nadd1 + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd

                        GetMat = nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1 - 1).Clone

                    Case nodo.N + nodo.Nadd + nodo.Nadd1 + 1
                        GetMat = mSolDx.materiali(indY - nodo.Madd1 - 1).Clone

                End Select

            Case nodo.M + nodo.Madd1 + 1 To nodo.M + nodo.Madd1 + nodo.Madd

                Select Case indX

                    Case 1 To nodo.Nadd1
                        GetMat = nodo.mat(indY - nodo.Madd1 - 1, nodo.Nadd1 + nodo.N + nodo.Nadd - indX).Clone

                    Case nodo.Nadd1 + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd

                        GetMat = nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1 - 1).Clone

                End Select

            Case nodo.M + nodo.Madd1 + nodo.Madd + 1
                If indX > nodo.Nadd1 And indX <= nodo.N + nodo.Nadd1 Then
                    GetMat = mParInf.materiali(indX - nodo.Nadd1 - 1).Clone
                End If
        End Select

    End Function
    ''' <summary>
    ''' Recomputes the coordinates first, then returns full height in element 0 (mSpessY(12)) and
    ''' full width in element 1 (mSpessX(12)).
    ''' </summary>
    Public Overrides Function DimPonte() As Double()
        CalcSpess()
        ReDim DimPonte(1)
        DimPonte(0) = mSpessY(12)
        DimPonte(1) = mSpessX(12)
    End Function
    ''' <summary>
    ''' Starts from the base result and overwrites element 0. It becomes 1 when an mPar stack is
    ''' missing or has zero thickness, then 2 for the mSol stacks; the second test runs last, so 2
    ''' wins when both fail.
    ''' </summary>
    Public Overrides Function ValidaMat() As Integer()
        ValidaMat = MyBase.ValidaMat()

        If mParInf Is Nothing Or mParSup Is Nothing Then
            ValidaMat(0) = 1
        End If
        ' The thickness fields are those left by the last CalcSpess, and a zero product means at
        ' least one of the pair is zero.
        If mSpessParSup * mSpessParInf = 0 Then ValidaMat(0) = 1


        If mSolDx Is Nothing Or mSolSx Is Nothing Then
            ValidaMat(0) = 2
        End If
        If mSpessSolDx * mSpessSolSx = 0 Then ValidaMat(0) = 2
    End Function
    ''' <summary>
    ''' Sets the surface values of the two stacks that meet at boundary Index (0 to 3), then reruns
    ''' CalcU on all four. With cli.Bint(Index) 0, both get elFin.Rse. Otherwise the mSol stack gets
    ''' elFin.RsiOb or elFin.RsiOa from a cli.Temper comparison and the mPar stack gets elFin.RsiV.
    ''' Other Index values only rerun CalcU.
    ''' </summary>
    Overrides Public Sub DefRs(ByVal Index As Integer)
        Select Case Index

            Case 0
                If cli.Bint(0) = 0 Then
                    mSolSx.Rsi = elFin.Rse
                    mParInf.Rse = elFin.Rse
                Else
                    ' Cases 0 and 1 compare with a strict >, but cases 2 and 3 use >=. Equal
                    ' temperatures therefore give RsiOa at boundaries 0 and 1 and RsiOb at 2 and
                    ' 3.
                    If cli.Temper(3) > cli.Temper(0) Then
                        mSolSx.Rsi = elFin.RsiOb
                    Else
                        mSolSx.Rsi = elFin.RsiOa
                    End If
                    mParInf.Rse = elFin.RsiV
                End If

            Case 1
                If cli.Bint(1) = 0 Then
                    mSolDx.Rsi = elFin.Rse
                    mParInf.Rsi = elFin.Rse
                Else
                    If cli.Temper(2) > cli.Temper(1) Then
                        mSolDx.Rsi = elFin.RsiOb
                    Else
                        mSolDx.Rsi = elFin.RsiOa
                    End If
                    mParInf.Rsi = elFin.RsiV
                End If

            Case 2
                If cli.Bint(2) = 0 Then
                    mSolDx.Rse = elFin.Rse
                    mParSup.Rsi = elFin.Rse
                Else
                    If cli.Temper(2) >= cli.Temper(1) Then
                        mSolDx.Rse = elFin.RsiOb
                    Else
                        mSolDx.Rse = elFin.RsiOa
                    End If
                    mParSup.Rsi = elFin.RsiV
                End If

            Case 3
                If cli.Bint(3) = 0 Then
                    mSolSx.Rse = elFin.Rse
                    mParSup.Rse = elFin.Rse
                Else
                    If cli.Temper(3) >= cli.Temper(0) Then
                        mSolSx.Rse = elFin.RsiOb
                    Else
                        mSolSx.Rse = elFin.RsiOa
                    End If
                    mParSup.Rse = elFin.RsiV
                End If
        End Select

        ' All four stacks recompute, not only the two just changed, so each call leaves every
        ' stack consistent with its current surface values.
        mParSup.CalcU()
        mParInf.CalcU()
        mSolDx.CalcU()
        mSolSx.CalcU()
    End Sub

End Class
