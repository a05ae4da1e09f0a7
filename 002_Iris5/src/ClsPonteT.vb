''' <summary>
''' Builds a T-shaped layered cross-section for a finite-element grid. mSolSx and mSolDx stack their
''' layers along Y and fill the first and last X spans. mParInf lays its layers side by side along X
''' and alone fills the last Y band. The Madd extra rows and the Nadd and Nadd1 extra columns of
''' nodo.mat fill the space between them: row 0 holds the extra-column widths and column 0 the
''' extra-row heights. CalcSpess and DefRs set surface resistances from cli, CalcDelta and Ridim
''' count cells per band, and DefDeltaElFin and DefLambda fill elFin's arrays in one shared order.
''' GetMat, SetMat, DivStrato and ElimStrato address slots as (indX, indY): indY 0 is mParInf,
''' 1..Madd the extra rows last-first, then the bar layers; indX 0 is mSolSx, 1..Nadd1 the Nadd1
''' columns last-first, then the mParInf, Nadd and mSolDx columns.
''' </summary>
Public Class ClsPonteT
    Inherits ClsPonte
    ''' <summary>
    ''' Starts with one 0.3-thick layer in mParInf and one in mSolDx, and gives nodo one row and
    ''' column of each kind.
    ''' </summary>
    Public Sub New(ByVal ti As Integer)
        MyBase.New("T", ti)
        elFin = New ClsElFinT
        Dim m As New it.zenvozo.base.ClsMateriale
        m.Spess = 0.3
        mParInf.materiali.Add(m)
        m = New it.zenvozo.base.ClsMateriale
        m.Spess = 0.3
        mSolDx.materiali.Add(m)
        mSolDx.Orient = 0
        ' mSolSx starts from mSolDx.Clone, so both sides begin with the same layer list and the
        ' same count, which Ridim and DefLambda index in step.
        mSolSx = mSolDx.Clone

        ' With every count at 1, nodo.mat(1,0) is the single extra row, nodo.mat(0,1) the single
        ' Nadd column and nodo.mat(0,2) the single Nadd1 column, because extra rows follow rows
        ' 0..M-1 and the Nadd columns, then the Nadd1 columns, follow columns 0..N-1.
        nodo.M = 1
        nodo.N = 1
        nodo.Madd = 1
        nodo.Nadd = 1
        nodo.Nadd1 = 1
        ' Only when mTipo is 2 do those three slots get a size. A zero Spess marks a slot as
        ' absent, because CalcDelta, Ridim and CalcSpess skip or add nothing for zero thicknesses.
        If mTipo = 2 Then
            nodo.mat(nodo.M, 0).Spess = 0.1
            nodo.mat(0, nodo.N).Spess = 0.1
            nodo.mat(0, nodo.N + 1).Spess = 0.1
        End If
        ' DefRs and CalcSpess read cli.Bint(0..2) per boundary: 0 selects elFin.Rse and any other
        ' value the interior resistances. Here boundary 0 starts with Rse and boundaries 1 and 2
        ' with interior values.
        cli.Bint(0) = 0 : cli.Bint(1) = 2 : cli.Bint(2) = 2
        cli.Bint(3) = -1
    End Sub
    ''' <summary>
    ''' Updates only the faces tied to boundary Index and then recomputes U for all three stacks.
    ''' Boundary 0 touches mParInf.Rse and mSolSx.Rse, boundary 1 touches mParInf.Rsi and
    ''' mSolDx.Rse, and boundary 2 touches the Rsi of both bar stacks. Any other Index changes no
    ''' resistance but still recomputes U.
    ''' </summary>
    Public Overrides Sub DefRs(ByVal Index As Integer)
        Select Case Index
            Case 0
                If cli.Bint(0) = 0 Then
                    mParInf.Rse = elFin.Rse
                    mSolSx.Rse = elFin.Rse
                Else
                    mParInf.Rse = elFin.RsiV
                    ' For equal temperatures, the >= here and the > in case 2 give RsiOb on the
                    ' Rse face and RsiOa on the Rsi face, the same pair CalcSpess picks.
                    If cli.Temper(0) >= cli.Temper(2) Then mSolSx.Rse = elFin.RsiOb Else mSolSx.Rse = elFin.RsiOa
                End If
            Case 1
                If cli.Bint(1) = 0 Then
                    mParInf.Rsi = elFin.Rse
                    mSolDx.Rse = elFin.Rse
                Else
                    mParInf.Rsi = elFin.RsiV
                    If cli.Temper(1) >= cli.Temper(2) Then mSolDx.Rse = elFin.RsiOb Else mSolDx.Rse = elFin.RsiOa
                End If
            Case 2
                If cli.Bint(2) = 0 Then
                    mSolSx.Rsi = elFin.Rse
                    mSolDx.Rsi = elFin.Rse
                Else
                    ' mSolSx is compared through Temper(0) and mSolDx through Temper(1), each
                    ' against Temper(2). For example, Temper(0)=20 and Temper(2)=20 is not
                    ' greater, so it gives RsiOa.
                    If cli.Temper(0) > cli.Temper(2) Then mSolSx.Rsi = elFin.RsiOb Else mSolSx.Rsi = elFin.RsiOa
                    If cli.Temper(1) > cli.Temper(2) Then mSolDx.Rsi = elFin.RsiOb Else mSolDx.Rsi = elFin.RsiOa
                End If
        End Select
        ' All three U values are recomputed whatever Index was, so a stack whose faces did not
        ' change is still refreshed.
        mParInf.CalcU()
        mSolDx.CalcU()
        mSolSx.CalcU()
    End Sub

    ''' <summary>
    ''' Sets every surface resistance from scratch and totals the three stacks. Then, only when all
    ''' three have nonzero thickness, it rebuilds the cumulative X and Y limits mSpessX and mSpessY
    ''' that DimPonte reads.
    ''' </summary>
    Public Overrides Sub CalcSpess()
        ' These defaults come before the cli.Bint overrides below: mParInf gets RsiV on both
        ' faces, and each bar stack gets a pair chosen by comparing its own temperature with
        ' Temper(2).
        mParInf.Rse = elFin.RsiV
        mParInf.Rsi = elFin.RsiV
        ' Equal temperatures give Rse=RsiOb and Rsi=RsiOa. A lower side temperature gives RsiOa on
        ' both faces and a higher one gives RsiOb on both.
        If cli.Temper(1) = cli.Temper(2) Then
            mSolDx.Rse = elFin.RsiOb
            mSolDx.Rsi = elFin.RsiOa
        ElseIf cli.Temper(1) < cli.Temper(2) Then
            mSolDx.Rse = elFin.RsiOa
            mSolDx.Rsi = elFin.RsiOa
        Else
            mSolDx.Rse = elFin.RsiOb
            mSolDx.Rsi = elFin.RsiOb
        End If
        If cli.Temper(0) = cli.Temper(2) Then
            mSolSx.Rse = elFin.RsiOb
            mSolSx.Rsi = elFin.RsiOa
        ElseIf cli.Temper(0) < cli.Temper(2) Then
            mSolSx.Rse = elFin.RsiOa
            mSolSx.Rsi = elFin.RsiOa
        Else
            mSolSx.Rse = elFin.RsiOb
            mSolSx.Rsi = elFin.RsiOb
        End If
        ' Boundaries marked 0 in cli.Bint replace the temperature-based values with elFin.Rse, and
        ' they run last so they win. In a single-line If, every colon-joined statement after Then
        ' belongs to the condition, so both assignments are conditional.
        If cli.Bint(0) = 0 Then mParInf.Rse = elFin.Rse : mSolSx.Rse = elFin.Rse
        If cli.Bint(1) = 0 Then mParInf.Rsi = elFin.Rse : mSolDx.Rse = elFin.Rse
        If cli.Bint(2) = 0 Then mSolDx.Rsi = elFin.Rse : mSolSx.Rsi = elFin.Rse
        ' The totals are recomputed only after every resistance has its final value.
        mParInf.CalcTot()
        mSolDx.CalcTot()
        mSolSx.CalcTot()
        ' If any stack has zero thickness, mSpessX and mSpessY keep whatever they held before.
        If mParInf.Spess * mSolSx.Spess * mSolDx.Spess <> 0 Then
            mSpessSolDx = SpessMat(mSolDx)
            mSpessSolSx = SpessMat(mSolSx)
            ' mSpessX holds five cumulative X limits: end of mSolSx.Lungh, end of the Nadd1
            ' columns, end of the mParInf thickness, end of the Nadd columns and end of
            ' mSolDx.Lungh. Example: Lungh 1.0 on each side, one 0.1 Nadd1 column, mParInf 0.3 and
            ' one 0.1 Nadd column give 1.0, 1.1, 1.4, 1.5, 2.5.
            ReDim mSpessX(4)
            ReDim mSpessY(6)
            mSpessX(0) = mSolSx.Lungh
            mSpessX(1) = mSpessX(0)
            ' Nadd1 widths sit in row 0 at columns N+Nadd onward. The Nadd widths, added further
            ' down, sit at columns N..N+Nadd-1.
            For k = 0 To nodo.Nadd1 - 1
                mSpessX(1) += nodo.mat(0, nodo.N + nodo.Nadd + k).Spess
            Next
            mSpessX(2) = mSpessX(1) + mParInf.Spess

            mSpessX(3) = mSpessX(2)
            For k = 0 To nodo.Nadd - 1
                mSpessX(3) += nodo.mat(0, nodo.N + k).Spess
            Next
            mSpessX(4) = mSpessX(3) + mSolDx.Lungh

            ' Of the seven entries, 0-2 equal the mSolDx thickness, 3-5 add the extra-row heights
            ' from column 0, and 6 adds mParInf.Lungh. Example: a 0.3 stack, one 0.1 row and Lungh
            ' 1.0 give 0.3, 0.3, 0.3, 0.4, 0.4, 0.4, 1.4. Only mSolDx sets the bar height.
            mSpessY(0) = mSolDx.Spess
            For k = 1 To 3
                mSpessY(k) = mSpessY(0)
            Next
            For k = 0 To nodo.Madd - 1
                mSpessY(3) += nodo.mat(nodo.M + k, 0).Spess
            Next

            For k = 4 To 5
                mSpessY(k) = mSpessY(3)
            Next
            mSpessY(6) = mSpessY(5) + mParInf.Lungh
        End If
    End Sub

    ''' <summary>
    ''' Counts mesh cells per band into elFin.N (five X bands) and elFin.M (seven Y bands) from the
    ''' nX and nY counts on the layers, including those CalcDelta sets on the extra rows and
    ''' columns. Extra columns and rows are assigned to bands by whether the cells they cross
    ''' conduct (Lambda &gt; 0). Some single-row bands are widened to two rows, which rewrites those
    ''' layers' nY and deltaY, before elFin.Ridim is called.
    ''' </summary>
    Protected Overrides Sub Ridim()
        Dim i As Integer, j As Integer
        ReDim elFin.N(4), elFin.M(6)
        Dim k As Integer = 0
        ' k ends at the first extra row with nonzero height, or at Madd when every extra row is
        ' empty. That row's cells decide which X band each extra column joins.
        Do While nodo.mat(nodo.M + k, 0).Spess = 0
            k += 1
            If k = nodo.Madd Then Exit Do
        Loop
        ' Bands 0 and 4 start at mNfix, matching the mNfix entries DefDeltaElFin reserves for each
        ' outer span.
        elFin.N(0) = mNfix
        elFin.N(1) = 0
        ' With no extra row, every Nadd1 column joins band 0. Otherwise a column whose cell in row
        ' M+k has Lambda 0 joins band 0 and a conducting one joins band 1. Example: two Nadd1
        ' columns of nX 2 and 3, only the second conducting, give N(0)=mNfix+2 and N(1)=3.
        If k = nodo.Madd Then
            For i = 0 To nodo.Nadd1 - 1
                elFin.N(0) += nodo.mat(0, nodo.N + nodo.Nadd + i).nX
            Next
        Else
            For i = 0 To nodo.Nadd1 - 1
                If nodo.mat(nodo.M + k, nodo.N + nodo.Nadd + i).Lambda = 0 Then
                    elFin.N(0) += nodo.mat(0, nodo.N + nodo.Nadd + i).nX
                Else
                    elFin.N(1) += nodo.mat(0, nodo.N + nodo.Nadd + i).nX
                End If
            Next
        End If
        elFin.N(2) = 0
        For i = 0 To mParInf.materiali.Count - 1
            elFin.N(2) += mParInf.materiali(i).nX
        Next
        ' Band 3 collects the conducting Nadd columns and band 4 the rest plus mNfix, mirroring
        ' bands 1 and 0 on the other side.
        elFin.N(3) = 0
        elFin.N(4) = mNfix
        If k = nodo.Madd Then
            For i = 0 To nodo.Nadd - 1
                elFin.N(4) += nodo.mat(0, nodo.N + i).nX
            Next
        Else
            For i = 0 To nodo.Nadd - 1
                If nodo.mat(nodo.M + k, nodo.N + i).Lambda = 0 Then
                    elFin.N(4) += nodo.mat(0, nodo.N + i).nX
                Else
                    elFin.N(3) += nodo.mat(0, nodo.N + i).nX
                End If
            Next
        End If

        ' Bar layers with thickness are grouped by which sides conduct: both sides go to M(0),
        ' only mSolDx to M(1) and only mSolSx to M(2). Layers conducting on neither side add no
        ' rows. The row count always comes from mSolDx's nY.
        elFin.M(0) = 0 : elFin.M(1) = 0 : elFin.M(2) = 0
        For i = 0 To mSolDx.materiali.Count - 1
            If mSolDx.materiali(i).Spess > 0 Then
                ' Both sides are read at index i, so mSolSx must hold at least as many layers as
                ' mSolDx. DivStrato and ElimStrato keep the two lists the same length.
                If mSolDx.materiali(i).Lambda > 0 And mSolSx.materiali(i).Lambda > 0 Then
                    elFin.M(0) += mSolDx.materiali(i).nY
                ElseIf mSolDx.materiali(i).Lambda > 0 Then
                    elFin.M(1) += mSolDx.materiali(i).nY
                ElseIf mSolSx.materiali(i).Lambda > 0 Then
                    elFin.M(2) += mSolDx.materiali(i).nY
                End If
            End If
        Next
        ' A band holding a single row is widened to two. Each layer feeding it gets nY = 2 and a
        ' spacing of half its thickness, so one 0.04 layer becomes two rows of 0.02.
        If elFin.M(1) = 1 Then
            elFin.M(1) = 2
            For i = 0 To mSolDx.materiali.Count - 1
                If mSolDx.materiali(i).Spess > 0 AndAlso (mSolDx.materiali(i).Lambda > 0 And mSolSx.materiali(i).Lambda = 0) Then
                    mSolDx.materiali(i).nY = 2
                    mSolDx.materiali(i).deltaY = mSolDx.materiali(i).Spess / 2
                End If
            Next
        End If
        ' This is the same widening for the band where only mSolSx conducts. The change is still
        ' made on mSolDx's layer because the counts are taken from mSolDx.nY.
        If elFin.M(2) = 1 Then
            elFin.M(2) = 2
            For i = 0 To mSolDx.materiali.Count - 1
                If mSolDx.materiali(i).Spess > 0 AndAlso (mSolDx.materiali(i).Lambda = 0 And mSolSx.materiali(i).Lambda > 0) Then
                    mSolDx.materiali(i).nY = 2
                    mSolDx.materiali(i).deltaY = mSolDx.materiali(i).Spess / 2
                End If
            Next
        End If
        ' i ends at the first Nadd column with nonzero width, or at Nadd when none has any. The
        ' next loop does the same for j over the Nadd1 columns.
        i = 0
        Do While nodo.mat(0, nodo.N + i).Spess = 0
            i += 1
            If i = nodo.Nadd Then Exit Do
        Loop

        ' j is never assigned before this loop, so it starts from the Integer default of 0.
        Do While nodo.mat(0, nodo.N + nodo.Nadd + j).Spess = 0
            j += 1
            If j = nodo.Nadd1 Then Exit Do
        Loop

        ' An extra row goes to M(3) when it conducts in both chosen columns, to M(4) in the Nadd
        ' column only, to M(5) in the Nadd1 column only, and otherwise to M(6). M(6) also holds
        ' the mNfix rows of mParInf.Lungh. When a column kind is absent, its test is dropped.
        elFin.M(3) = 0 : elFin.M(4) = 0 : elFin.M(5) = 0
        elFin.M(6) = mNfix
        If i = nodo.Nadd Then 'Solo destra
            If j = nodo.Nadd1 Then 'sotto ponte
                For k = nodo.M To nodo.M + nodo.Madd - 1
                    elFin.M(6) += nodo.mat(k, 0).nY
                Next
            Else 'Nadd1
                For k = nodo.M To nodo.M + nodo.Madd - 1
                    If nodo.mat(k, nodo.N + nodo.Nadd + j).Lambda > 0 Then
                        elFin.M(5) += nodo.mat(k, 0).nY
                    Else
                        elFin.M(6) += nodo.mat(k, 0).nY
                    End If
                Next
            End If
        Else 'add
            If j = nodo.Nadd1 Then 'Solo sotto
                For k = nodo.M To nodo.M + nodo.Madd - 1
                    If nodo.mat(k, nodo.N + i).Lambda > 0 Then
                        elFin.M(4) += nodo.mat(k, 0).nY
                    Else
                        elFin.M(6) += nodo.mat(k, 0).nY
                    End If
                Next
            Else 'send-sotto
                For k = nodo.M To nodo.M + nodo.Madd - 1
                    ' Multiplying the two Lambdas tests both cells at once: with non-negative
                    ' values, the product is positive only when both conduct.
                    If nodo.mat(k, nodo.N + i).Lambda * nodo.mat(k, nodo.N + nodo.Nadd + j).Lambda > 0 Then
                        elFin.M(3) += nodo.mat(k, 0).nY
                    ElseIf nodo.mat(k, nodo.N + i).Lambda > 0 Then
                        elFin.M(4) += nodo.mat(k, 0).nY
                    ElseIf nodo.mat(k, nodo.N + nodo.Nadd + j).Lambda > 0 Then
                        elFin.M(5) += nodo.mat(k, 0).nY
                    Else
                        elFin.M(6) += nodo.mat(k, 0).nY
                    End If
                Next
            End If
        End If

        ' As with the bar bands, a lone row in band 3 is doubled, but only when there is a single
        ' extra row. nY becomes 2 and deltaY halves, so one 0.1 cell becomes two of 0.05.
        If nodo.Madd = 1 And elFin.M(3) = 1 Then
            nodo.mat(nodo.M, 0).nY = 2
            nodo.mat(nodo.M, 0).deltaY /= 2
            elFin.M(3) = 2
        End If
        ' Only the first extra row that conducts in the Nadd1 column but not in the Nadd column
        ' (or with no Nadd column) is doubled; Exit For stops after it.
        If elFin.M(5) = 1 Then
            For k = nodo.M To nodo.M + nodo.Madd - 1
                If nodo.mat(k, nodo.N + nodo.Nadd + j).Lambda > 0 And _
                        (nodo.mat(k, nodo.N + i).Lambda = 0 Or i = nodo.Nadd) Then
                    nodo.mat(k, 0).nY = 2
                    nodo.mat(k, 0).deltaY /= 2
                    elFin.M(5) = 2
                    Exit For
                End If
            Next
        End If

        elFin.Ridim()
    End Sub


    ''' <summary>
    ''' Fills elFin.lambda and elFin.mu1 (the reciprocal of Mu) with one entry per conducting cell.
    ''' It walks rows along Y and cells left to right along X, in the same order DefDeltaElFin uses:
    ''' mSolSx, the Nadd1 columns last-first, the mParInf columns, the Nadd columns, then mSolDx.
    ''' ind starts at 0 and is incremented before each write, so entries begin at index 1.
    ''' Non-conducting cells in extra columns and bar stacks get no entry, while mParInf columns are
    ''' always written.
    ''' </summary>
    Protected Overrides Sub DefLambda()
        Dim ind As Integer, Ntot As Integer = 0, i As Integer, i1 As Integer
        ' Bar layers are walked from the last list entry to the first, matching DefDeltaElFin's Y
        ' order. Each layer is repeated once per nY mesh row.
        For nm As Integer = mSolDx.materiali.Count - 1 To 0 Step -1
            Dim n1 As Integer = Ntot + 1
            Ntot += mSolDx.materiali(nm).nY
            For nt As Integer = n1 To Ntot
                i1 = 0
                ' mSolSx contributes mNfix cells to each of its rows, and only when its layer
                ' conducts.
                If mSolSx.materiali(nm).Lambda > 0 Then
                    Dim n11 As Integer = i1 + 1
                    i1 += mNfix
                    For i2 As Integer = n11 To i1
                        ind += 1
                        elFin.lambda(ind) = mSolSx.materiali(nm).Lambda
                        elFin.mu1(ind) = 1 / mSolSx.materiali(nm).Mu
                    Next
                End If
                For i = 0 To nodo.Nadd1 - 1
                    ' The index N+Nadd+Nadd1-1-i walks the Nadd1 columns from last to first.
                    ' Widths (nX) come from row 0, while Lambda and Mu come from the current row
                    ' nm.
                    If nodo.mat(nm, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - i).Lambda > 0 Then
                        Dim n11 As Integer = i1 + 1
                        i1 += nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - i).nX
                        For i2 As Integer = n11 To i1
                            ind += 1
                            elFin.lambda(ind) = nodo.mat(nm, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - i).Lambda
                            elFin.mu1(ind) = 1 / nodo.mat(nm, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - i).Mu
                        Next
                    End If
                Next
                ' The mParInf columns take conductivity from nodo.mat(nm, j) but the cell count
                ' from mParInf.materiali(j).nX. Row nm of nodo.mat therefore lines up with bar
                ' layer nm, and column j with mParInf layer j.
                For j As Integer = 0 To mParInf.materiali.Count - 1
                    Dim n11 As Integer = i1 + 1
                    i1 += mParInf.materiali(j).nX
                    For ii As Integer = n11 To i1
                        ind += 1
                        elFin.lambda(ind) = nodo.mat(nm, j).Lambda
                        elFin.mu1(ind) = 1 / nodo.mat(nm, j).Mu
                    Next
                Next
                ' Nadd columns follow in their natural order, unlike the reversed Nadd1 columns.
                For i = 0 To nodo.Nadd - 1
                    If nodo.mat(nm, nodo.N + i).Lambda > 0 Then
                        Dim n11 As Integer = i1 + 1
                        i1 += nodo.mat(0, nodo.N + i).nX
                        For j As Integer = n11 To i1
                            ind += 1
                            elFin.lambda(ind) = nodo.mat(nm, nodo.N + i).Lambda
                            elFin.mu1(ind) = 1 / nodo.mat(nm, nodo.N + i).Mu
                        Next
                    End If
                Next
                ' Each bar row ends with mSolDx's mNfix cells, again only when its layer conducts.
                If mSolDx.materiali(nm).Lambda > 0 Then
                    Dim n11 As Integer = i1 + 1
                    i1 += mNfix
                    For i2 As Integer = n11 To i1
                        ind += 1
                        elFin.lambda(ind) = mSolDx.materiali(nm).Lambda
                        elFin.mu1(ind) = 1 / mSolDx.materiali(nm).Mu
                    Next
                End If
            Next
        Next

        ' Extra rows have no bar cells: only the Nadd1, mParInf and Nadd columns are written.
        For nm As Integer = nodo.M To nodo.M + nodo.Madd - 1
            Dim n1 As Integer = Ntot + 1
            Ntot += nodo.mat(nm, 0).nY
            For nt As Integer = n1 To Ntot
                i1 = 0
                For i = 0 To nodo.Nadd1 - 1
                    If nodo.mat(nm, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - i).Lambda > 0 Then
                        Dim n11 As Integer = i1 + 1
                        i1 += nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - i).nX
                        For j As Integer = n11 To i1
                            ind += 1
                            elFin.lambda(ind) = nodo.mat(nm, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - i).Lambda
                            elFin.mu1(ind) = 1 / nodo.mat(nm, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - i).Mu
                        Next
                    End If
                Next
                For j As Integer = 0 To mParInf.materiali.Count - 1
                    Dim n11 As Integer = i1 + 1
                    i1 += mParInf.materiali(j).nX
                    For i2 As Integer = n11 To i1
                        ind += 1
                        elFin.lambda(ind) = nodo.mat(nm, j).Lambda
                        elFin.mu1(ind) = 1 / nodo.mat(nm, j).Mu
                    Next
                Next
                For i = 0 To nodo.Nadd - 1
                    If nodo.mat(nm, nodo.N + i).Lambda > 0 Then
                        Dim n11 As Integer = i1 + 1
                        i1 += nodo.mat(0, nodo.N + i).nX
                        For j As Integer = n11 To i1
                            ind += 1
                            elFin.lambda(ind) = nodo.mat(nm, nodo.N + i).Lambda
                            elFin.mu1(ind) = 1 / nodo.mat(nm, nodo.N + i).Mu
                        Next
                    End If
                Next
            Next
        Next
        ' The final mNfix rows cover mParInf.Lungh. They read Lambda and Mu from mParInf's own
        ' materials rather than from nodo.mat, one entry per nX cell of each layer.
        Dim n12 As Integer = Ntot + 1
        Ntot += mNfix
        For nt As Integer = n12 To Ntot
            i1 = 0
            For j As Integer = 0 To mParInf.materiali.Count - 1
                Dim n111 As Integer = i1 + 1
                i1 += mParInf.materiali(j).nX
                For i2 As Integer = n111 To i1
                    ind += 1
                    elFin.lambda(ind) = mParInf.materiali(j).Lambda
                    elFin.mu1(ind) = 1 / mParInf.materiali(j).Mu
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes the cell sizes elFin.deltaX and elFin.deltaY in the order DefLambda walks. A running
    ''' index Nx is kept, and each block writes entries Nx+1 through Nx plus its count, so both
    ''' arrays are filled from index 1.
    ''' </summary>
    Protected Overrides Sub DefDeltaElFin()
        Dim Nx As Integer
        ' MeshGeom fills the mSolSx.Lungh span. The running index then resumes at mNfix, so that
        ' span occupies entries 1..mNfix.
        elFin.MeshGeom(5, mNfix, mSolSx.Lungh, elFin.deltaX, 0, True)
        Nx = mNfix
        ' The Nadd1 columns go last-first, then the mParInf layers, then the Nadd columns in
        ' order, each cell taking its slot's deltaX.
        For i As Integer = 0 To nodo.Nadd1 - 1
            Dim i1 As Integer = Nx + 1
            Nx += nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - i).nX
            For j As Integer = i1 To Nx
                elFin.deltaX(j) = nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - i).deltaX
            Next
        Next
        For i As Integer = 0 To mParInf.materiali.Count - 1
            Dim i1 As Integer = Nx + 1
            Nx += mParInf.materiali(i).nX
            For j As Integer = i1 To Nx
                elFin.deltaX(j) = mParInf.materiali(i).deltaX
            Next
        Next
        For i As Integer = 0 To nodo.Nadd - 1
            Dim i1 As Integer = Nx + 1
            Nx += nodo.mat(0, nodo.N + i).nX
            For j As Integer = i1 To Nx
                elFin.deltaX(j) = nodo.mat(0, nodo.N + i).deltaX
            Next
        Next

        ' The mSolDx.Lungh span follows at offset Nx, called with False where the mSolSx span used
        ' True.
        elFin.MeshGeom(5, mNfix, mSolDx.Lungh, elFin.deltaX, Nx, False)


        ' Y restarts at 0. The bar layers go last-first, taking mSolDx's deltaY for both sides,
        ' followed by the extra rows from column 0.
        Nx = 0
        For i As Integer = mSolDx.materiali.Count - 1 To 0 Step -1
            Dim i1 As Integer = Nx + 1
            Nx += mSolDx.materiali(i).nY
            For j As Integer = i1 To Nx
                elFin.deltaY(j) = mSolDx.materiali(i).deltaY
            Next
        Next
        For i As Integer = nodo.M To nodo.M + nodo.Madd - 1
            Dim i1 As Integer = Nx + 1
            Nx += nodo.mat(i, 0).nY
            For j As Integer = i1 To Nx
                elFin.deltaY(j) = nodo.mat(i, 0).deltaY
            Next
        Next
        ' The mParInf.Lungh span gets its mNfix entries after every bar and extra row.
        elFin.MeshGeom(5, mNfix, mParInf.Lungh, elFin.deltaY, Nx, False)
    End Sub

    ''' <summary>
    ''' Returns {height, width} = {mSpessY(6), mSpessX(4)} after running CalcSpess. With the sample
    ''' sizes under CalcSpess this gives {1.4, 2.5}. The call also resets every surface resistance.
    ''' </summary>
    Public Overrides Function DimPonte() As Double()
        Dim db(), L, H As Double
        CalcSpess()
        L = mSpessX(4)
        H = mSpessY(6)
        db = {H, L}
        Return db
    End Function
    ''' <summary>
    ''' If the base result's first entry is already nonnegative, that result is returned unchanged.
    ''' Otherwise the layout is checked, and the first problem is reported either as a code in
    ''' inderr(0) or as a column in inderr(1) and a row in inderr(2). The codes are 1 for no mParInf
    ''' layers, 2 for no mSolDx layers, and 3 for a bar stack with no conducting layer.
    ''' </summary>
    Public Overrides Function ValidaMat() As Integer()
        Dim inderr(), i As Integer
        inderr = MyBase.ValidaMat()
        If inderr(0) >= 0 Then Return inderr

        ' Empty lists are reported before any indexed check, because every check below indexes
        ' into mParInf and both bar stacks.
        If mParInf.materiali.Count = 0 Then
            inderr(0) = 1
            Return inderr
        ElseIf mSolDx.materiali.Count = 0 Then
            inderr(0) = 2
            Return inderr
        Else
            ' rif ends at the first positive Lambda in the stack; if it stays 0, no layer
            ' conducts.
            Dim rif As Double = 0
            For i = 0 To mSolDx.materiali.Count - 1
                If mSolDx.materiali(i).Lambda > 0 Then
                    rif = mSolDx.materiali(i).Lambda
                    Exit For
                End If
            Next
            If rif = 0 Then
                inderr(0) = 3
                Return inderr
            End If
            rif = 0
            For i = 0 To mSolSx.materiali.Count - 1
                If mSolSx.materiali(i).Lambda > 0 Then
                    rif = mSolSx.materiali(i).Lambda
                    Exit For
                End If
            Next
            If rif = 0 Then
                inderr(0) = 3
                Return inderr
            End If

            ' Every mParInf layer with thickness must conduct. The column i1+Nadd1+1 is its indX
            ' in GetMat's numbering, and row 0 is the mParInf band.
            For i1 As Integer = 0 To nodo.N - 1
                If mParInf.materiali(i1).Spess > 0 And mParInf.materiali(i1).Lambda = 0 Then
                    inderr(1) = i1 + nodo.Nadd1 + 1
                    inderr(2) = 0
                    Return inderr
                End If
            Next
            ' A non-conducting bar layer is accepted only when Best finds no thick conducting
            ' layer before it in the same stack. Example: (0.02, Lambda 0) followed by (0.2,
            ' Lambda 1.5) passes, but swapping them fails at index 1.
            For i = 0 To nodo.M - 1
                If mSolDx.materiali(i).Spess > 0 And mSolDx.materiali(i).Lambda = 0 And Not Best(1, -1, i) Then
                    inderr(1) = 1 + nodo.Nadd1 + nodo.N + nodo.Nadd
                    inderr(2) = 1 + nodo.Madd + i
                    Return inderr
                ElseIf mSolSx.materiali(i).Spess > 0 And mSolSx.materiali(i).Lambda = 0 And Not Best(2, -1, i) Then
                    inderr(1) = 1
                    inderr(2) = 1 + nodo.Madd + i
                    Return inderr
                End If
            Next

            ' Every cell in rows 0..M-1 and columns 0..N-1 must conduct, whatever its thickness.
            For i = 0 To nodo.M - 1
                For i1 As Integer = 0 To nodo.N - 1
                    If nodo.mat(i, i1).Lambda = 0 Then
                        inderr(1) = i1 + nodo.Nadd1 + 1
                        inderr(2) = i + nodo.Madd + 1
                        Return inderr
                    End If
                Next
            Next
            ' Extra rows with height must conduct across columns 0..N-1. Madd - i maps row M+i
            ' back to GetMat's reversed numbering; with Madd = 2, row M is indY 2.
            For i = 0 To nodo.Madd - 1
                If nodo.mat(nodo.M + i, 0).Spess > 0 Then
                    For i1 As Integer = 0 To nodo.N - 1
                        If nodo.mat(nodo.M + i, i1).Lambda = 0 Then
                            inderr(1) = i1 + nodo.Nadd1 + 1
                            inderr(2) = nodo.Madd - i
                            Return inderr
                        End If
                    Next
                End If
            Next

            ' In a Nadd column with width, a cell may be non-conducting only where that row's
            ' mSolDx layer is non-conducting too. The next block applies the same rule to the
            ' Nadd1 columns using mSolSx.
            For i1 As Integer = 0 To nodo.Nadd - 1
                If nodo.mat(0, nodo.N + i1).Spess > 0 Then
                    For i = 0 To nodo.M - 1
                        If nodo.mat(i, nodo.N + i1).Lambda = 0 And mSolDx.materiali(i).Lambda > 0 Then
                            inderr(1) = i1 + nodo.Nadd1 + nodo.N + 1
                            inderr(2) = i + nodo.Madd + 1
                            Return inderr
                        End If
                    Next
                End If
            Next

            For i1 As Integer = 0 To nodo.Nadd1 - 1
                If nodo.mat(0, nodo.N + nodo.Nadd + i1).Spess > 0 Then
                    For i = 0 To nodo.M - 1
                        If nodo.mat(i, nodo.N + nodo.Nadd + i1).Lambda = 0 And mSolSx.materiali(i).Lambda > 0 Then
                            ' Nadd1 columns are numbered last-first in indX, so column N+Nadd+i1
                            ' is reported as Nadd1 - i1.
                            inderr(1) = nodo.Nadd1 - i1
                            inderr(2) = i + nodo.Madd + 1
                            Return inderr
                        End If
                    Next
                End If
            Next
        End If
        Return inderr
    End Function
    ''' <summary>
    ''' Returns True when none of the first index layers of the chosen stack (1 for mSolDx, 2 for
    ''' mSolSx) has both thickness and Lambda &gt; 0. An index of 0, or any other bStrutt, gives
    ''' True.
    ''' </summary>
    Public Overrides Function Best(ByVal bStrutt As Byte, _
                          ByVal bDir As Integer, _
                          ByVal index As Integer) As Boolean
        Best = True
        Select Case bStrutt
            Case 1
                For i1 As Integer = 0 To index - 1
                    If mSolDx.materiali(i1).Spess > 0 And mSolDx.materiali(i1).Lambda > 0 Then
                        Best = False
                        Exit For
                    End If
                Next
            Case 2
                For i1 As Integer = 0 To index - 1
                    If mSolSx.materiali(i1).Spess > 0 And mSolSx.materiali(i1).Lambda > 0 Then
                        Best = False
                        Exit For
                    End If
                Next
        End Select
    End Function
    ''' <summary>
    ''' Splits the slot at (indX, indY) into two equal halves and shifts nodo.mat so the copy sits
    ''' beside the original. Positions that match no case change nothing.
    ''' </summary>
    Public Overrides Sub DivStrato(ByVal indX As Integer, ByVal indY As Integer)
        Dim m As it.zenvozo.base.ClsMateriale
        Select Case indY
            Case 0
                If indX > nodo.Nadd1 And indX <= nodo.Nadd1 + mParInf.materiali.Count Then
                    ' The clone is halved and inserted before the original, which is halved too,
                    ' so a 0.3 layer becomes two 0.15 layers of the same material.
                    m = mParInf.materiali(indX - nodo.Nadd1 - 1).Clone()
                    m.Spess *= 0.5
                    mParInf.materiali(indX - nodo.Nadd1 - 1).Spess = m.Spess
                    mParInf.materiali.Insert(indX - nodo.Nadd1 - 1, m)
                    ' N is raised first, so the copy loop starts at the new last column. Each
                    ' column takes a clone of its left neighbour down to the split position, which
                    ' leaves that column duplicated.
                    nodo.N += 1
                    For j As Integer = 0 To nodo.M + nodo.Madd - 1
                        For i As Integer = nodo.N - 1 To indX - nodo.Nadd1 Step -1
                            nodo.mat(j, i) = nodo.mat(j, i - 1).Clone()
                        Next
                    Next
                End If
            ' An extra row is split by halving its height in column 0 before copying, so both
            ' copies carry half. Rows from the split one onward move down one place; for example,
            ' Madd 1 with indY 1 turns row M into rows M and M+1.
            Case 1 To nodo.Madd
                If indX > nodo.Nadd1 And indX <= nodo.Nadd1 + mParInf.materiali.Count Then
                    nodo.mat(nodo.M + nodo.Madd - indY, 0).Spess *= 0.5
                    nodo.Madd += 1
                    For j As Integer = nodo.M + nodo.Madd - 1 To nodo.M + nodo.Madd - indY Step -1
                        For i As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                            nodo.mat(j, i) = nodo.mat(j - 1, i).Clone()
                        Next
                    Next
                End If
            ' A bar layer is split on both sides at once so mSolDx and mSolSx stay the same
            ' length, and the matching nodo.mat row is duplicated. Both outer X positions, 0 and
            ' the mSolDx column, lead here.
            Case nodo.Madd + 1 To nodo.Madd + mSolDx.materiali.Count
                Select Case indX
                    Case 0, nodo.N + nodo.Nadd + nodo.Nadd1 + 1
                        m = mSolDx.materiali(indY - nodo.Madd - 1).Clone()
                        m.Spess *= 0.5
                        mSolDx.materiali(indY - nodo.Madd - 1).Spess = m.Spess
                        mSolDx.materiali.Insert(indY - nodo.Madd - 1, m)
                        m = mSolSx.materiali(indY - nodo.Madd - 1).Clone()
                        m.Spess *= 0.5
                        mSolSx.materiali(indY - nodo.Madd - 1).Spess = m.Spess
                        mSolSx.materiali.Insert(indY - nodo.Madd - 1, m)
                        nodo.M += 1
                        For j As Integer = nodo.M - 1 To indY - nodo.Madd Step -1
                            For i As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                nodo.mat(j, i) = nodo.mat(j - 1, i).Clone()
                            Next
                        Next
                    ' Nadd1 columns map to N+Nadd+Nadd1-indX. After Nadd1 grows, copying from the
                    ' new last column down to that index plus one duplicates the split column
                    ' across rows 0..M-1.
                    Case 1 To nodo.Nadd1
                        nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - indX).Spess *= 0.5
                        nodo.Nadd1 += 1
                        For j As Integer = nodo.Nadd1 + nodo.N + nodo.Nadd - 1 To nodo.Nadd1 + nodo.N + nodo.Nadd - indX Step -1
                            For i As Integer = 0 To nodo.M - 1
                                nodo.mat(i, j) = nodo.mat(i, j - 1).Clone()
                            Next
                        Next
                    ' Nadd columns map to indX-Nadd1-1 and are halved and duplicated the same way.
                    Case nodo.Nadd1 + nodo.N + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd
                        nodo.mat(0, indX - nodo.Nadd1 - 1).Spess *= 0.5
                        nodo.Nadd += 1
                        For j As Integer = nodo.N + nodo.Nadd - 1 To indX - nodo.Nadd1 Step -1
                            For i As Integer = 0 To nodo.M - 1
                                nodo.mat(i, j) = nodo.mat(i, j - 1).Clone()
                            Next
                        Next
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Removes the slot at (indX, indY) after a Yes/No confirmation. It resets the slot with
    ''' Annulla instead when it is the last of its kind or when only one cell is meant, and a No
    ''' answer leaves everything unchanged. Removing a row or column shifts nodo.mat to close the
    ''' gap and lowers the matching count.
    ''' </summary>
    Public Overrides Sub ElimStrato(ByVal indX As Integer, ByVal indY As Integer)
        Select Case indY
            Case 0
                ' AndAlso shows the confirmation box only when indX falls within the mParInf
                ' columns.
                If indX > nodo.Nadd1 And indX <= nodo.Nadd1 + mParInf.materiali.Count _
                            AndAlso MessageBox.Show("Eliminare " & Mtrl(indX, indY).Descr & _
                            "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                    ' The last mParInf layer is only reset, never removed, so the list never
                    ' becomes empty.
                    If mParInf.materiali.Count = 1 Then
                        mParInf.materiali(0).Annulla()
                        Exit Sub
                    Else
                        mParInf.materiali.RemoveAt(indX - nodo.Nadd1 - 1)
                        For i As Integer = indX - nodo.Nadd1 To nodo.N - 1
                            For j As Integer = 0 To nodo.M + nodo.Madd - 1
                                ' When a column is shifted into column 0, its old Spess is kept,
                                ' because column 0 carries the extra-row heights read by
                                ' CalcSpess, CalcDelta and Ridim.
                                If i = 1 Then
                                    Dim sp = nodo.mat(j, i - 1).Spess
                                    nodo.mat(j, i - 1) = nodo.mat(j, i).Clone()
                                    nodo.mat(j, i - 1).Spess = sp
                                Else
                                    nodo.mat(j, i - 1) = nodo.mat(j, i).Clone()
                                End If
                            Next
                        Next
                        nodo.N -= 1
                    End If
                End If
            Case 1 To nodo.Madd
                Select Case indX
                    Case 1 To nodo.Nadd1
                        If MessageBox.Show("Eliminare " & Mtrl(indX, indY).Descr & _
                            "?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                            ' In an extra row, a Nadd1 or Nadd cell is reset alone; the row itself
                            ' stays.
                            nodo.mat(nodo.M + nodo.Madd - indY, nodo.N + nodo.Nadd + nodo.Nadd1 - indX).Annulla()
                            Exit Sub
                        End If
                    Case nodo.Nadd1 + 1 To nodo.Nadd1 + nodo.N
                        ' Choosing a column in the mParInf range removes the whole extra row.
                        If MessageBox.Show("Eliminare l'intera riga?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                            ' A single extra row is kept but reset and given zero height, which
                            ' CalcSpess, CalcDelta and Ridim read as no extra row.
                            If nodo.Madd = 1 Then
                                For i As Integer = 0 To nodo.N
                                    nodo.mat(nodo.M, i).Annulla()
                                Next

                                nodo.mat(nodo.M, 0).Spess = 0
                                Exit Sub
                            End If
                            ' Rows after the removed one move up one place, then Madd shrinks. For
                            ' example, Madd 3 with indY 3 removes row M and moves rows M+1 and M+2
                            ' up.
                            For j As Integer = nodo.M + nodo.Madd - indY To nodo.M + nodo.Madd - 2
                                For i As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                    nodo.mat(j, i) = nodo.mat(j + 1, i).Clone()
                                Next
                            Next
                            nodo.Madd -= 1
                        Else
                            Exit Sub
                        End If
                    Case nodo.Nadd1 + nodo.N + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd
                        If MessageBox.Show("Eliminare " & Mtrl(indX, indY).Descr & _
                    "?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                            nodo.mat(nodo.M + nodo.Madd - indY, indX - nodo.Nadd1 - 1).Annulla()
                            Exit Sub
                        End If
                End Select
            Case nodo.Madd + 1 To nodo.Madd + mSolDx.materiali.Count
                Select Case indX
                    Case 0
                        ' For a layer with no thick conducting mSolSx layer before it, whole-row
                        ' removal is offered when either side does not conduct. When both sides
                        ' conduct, only the mSolSx layer is reset.
                        If Best(2, -1, indY - nodo.Madd - 1) Then
                            If mSolSx.materiali(indY - nodo.Madd - 1).Lambda = 0 Or _
                                mSolDx.materiali(indY - nodo.Madd - 1).Lambda = 0 Then
                                If MessageBox.Show("Eliminare l'intera riga?", "Elimina", _
                                        MessageBoxButtons.YesNo) <> DialogResult.No Then
                                    ' Both lists lose the same index so they stay aligned, and the
                                    ' nodo.mat rows after it move up. Overwriting row 0 keeps its
                                    ' Spess because row 0 carries the extra-column widths.
                                    mSolSx.materiali.RemoveAt(indY - nodo.Madd - 1)
                                    mSolDx.materiali.RemoveAt(indY - nodo.Madd - 1)
                                    For j As Integer = indY - nodo.Madd To nodo.M - 1
                                        For i As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                            If j = 1 Then
                                                Dim sp = nodo.mat(j - 1, i).Spess
                                                nodo.mat(j - 1, i) = nodo.mat(j, i).Clone()
                                                nodo.mat(j - 1, i).Spess = sp
                                            Else
                                                nodo.mat(j - 1, i) = nodo.mat(j, i).Clone()
                                            End If
                                        Next
                                    Next
                                    ' M drops only after the rows have moved, because the copy
                                    ' loop bound uses the old value.
                                    nodo.M -= 1
                                Else
                                    Exit Sub
                                End If
                            ElseIf MessageBox.Show("Eliminare " & Mtrl(indX, indY).Descr & _
                           "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                                mSolSx.materiali(indY - nodo.Madd - 1).Annulla()
                                Exit Sub
                            End If
                        Else
                            ' Past a conducting mSolSx layer, only whole-row removal is offered.
                            If MessageBox.Show("Eliminare l'intera riga?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                                mSolSx.materiali.RemoveAt(indY - nodo.Madd - 1)
                                mSolDx.materiali.RemoveAt(indY - nodo.Madd - 1)
                                For j As Integer = indY - nodo.Madd To nodo.M - 1
                                    For i As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                        If j = 1 Then
                                            Dim sp = nodo.mat(j - 1, i).Spess
                                            nodo.mat(j - 1, i) = nodo.mat(j, i).Clone()
                                            nodo.mat(j - 1, i).Spess = sp
                                        Else
                                            nodo.mat(j - 1, i) = nodo.mat(j, i).Clone()
                                        End If
                                    Next
                                Next
                                nodo.M -= 1
                            Else
                                Exit Sub
                            End If
                        End If
                    Case 1 To nodo.Nadd1
                        ' A conducting Nadd1 cell beside a non-conducting mSolSx layer is reset
                        ' alone; otherwise the whole Nadd1 column is offered for removal.
                        If nodo.mat(indY - nodo.Madd - 1, nodo.Nadd1 + nodo.N + nodo.Nadd - indX).Lambda > 0 And _
                        mSolSx.materiali(indY - nodo.Madd - 1).Lambda = 0 Then
                            If MessageBox.Show("Eliminare " & nodo.mat(indY - nodo.Madd - 1, nodo.Nadd1 + _
                                    nodo.N + nodo.Nadd - indX).Descr & _
                                    "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                                nodo.mat(indY - nodo.Madd - 1, nodo.Nadd1 + nodo.N + nodo.Nadd - indX).Annulla()
                                Exit Sub
                            End If
                        Else
                            If MessageBox.Show("Eliminare l'intera colonna?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                                ' A single Nadd1 column is kept with zero width instead of being
                                ' removed; N+Nadd is its index.
                                If nodo.Nadd1 = 1 Then
                                    For i As Integer = 0 To nodo.M
                                        nodo.mat(i, nodo.N + nodo.Nadd).Annulla()
                                    Next

                                    nodo.mat(0, nodo.N + nodo.Nadd).Spess = 0
                                    Exit Sub
                                End If

                                ' Columns after the removed one shift left across rows 0..M-1,
                                ' then Nadd1 shrinks.
                                For j As Integer = 0 To nodo.M - 1
                                    For i As Integer = nodo.Nadd1 + nodo.N + nodo.Nadd - indX To nodo.Nadd1 + nodo.N + nodo.Nadd - 2
                                        nodo.mat(j, i) = nodo.mat(j, i + 1).Clone()
                                    Next
                                Next

                                nodo.Nadd1 -= 1
                            Else
                                Exit Sub
                            End If
                        End If
                    Case nodo.Nadd1 + nodo.N + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd
                        ' This mirrors the Nadd1 case for the Nadd columns, checked against the
                        ' mSolDx layer of that row.
                        If nodo.mat(indY - nodo.Madd - 1, indX - nodo.Nadd1 - 1).Lambda > 0 And mSolDx.materiali(indY - nodo.Madd - 1).Lambda = 0 Then
                            If MessageBox.Show("Eliminare " & nodo.mat(indY - nodo.Madd - 1, indX - nodo.Nadd1 - 1).Descr & _
                                    "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                                nodo.mat(indY - nodo.Madd - 1, indX - nodo.Nadd1 - 1).Annulla()
                                Exit Sub
                            End If
                        Else
                            If MessageBox.Show("Eliminare l'intera colonna?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                                ' A single Nadd column is kept with zero width; N is its index.
                                If nodo.Nadd = 1 Then
                                    For i As Integer = 0 To nodo.M
                                        nodo.mat(i, nodo.N).Annulla()
                                    Next

                                    nodo.mat(0, nodo.N).Spess = 0
                                    Exit Sub
                                End If

                                For j As Integer = 0 To nodo.M - 1
                                    For i As Integer = indX - nodo.Nadd1 - 1 To nodo.N + nodo.Nadd - 2
                                        nodo.mat(j, i) = nodo.mat(j, i + 1).Clone()
                                    Next
                                Next
                                nodo.Nadd -= 1
                            Else
                                Exit Sub
                            End If
                        End If
                    ' This mirrors the indX 0 case for the mSolDx column, using Best over mSolDx
                    ' and resetting the mSolDx layer when only one layer is meant.
                    Case nodo.Nadd1 + nodo.N + nodo.Nadd + 1
                        If Best(1, -1, indY - nodo.Madd - 1) Then
                            If mSolSx.materiali(indY - nodo.Madd - 1).Lambda = 0 Or mSolDx.materiali(indY - nodo.Madd - 1).Lambda = 0 Then
                                If MessageBox.Show("Eliminare l'intera riga?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                                    mSolSx.materiali.RemoveAt(indY - nodo.Madd - 1)
                                    mSolDx.materiali.RemoveAt(indY - nodo.Madd - 1)
                                    For j As Integer = indY - nodo.Madd To nodo.M - 1
                                        For i As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                            If j = 1 Then
                                                Dim sp = nodo.mat(j - 1, i).Spess
                                                nodo.mat(j - 1, i) = nodo.mat(j, i).Clone()
                                                nodo.mat(j - 1, i).Spess = sp
                                            Else
                                                nodo.mat(j - 1, i) = nodo.mat(j, i).Clone()
                                            End If
                                        Next
                                    Next
                                    nodo.M -= 1
                                Else
                                    Exit Sub
                                End If
                            ElseIf MessageBox.Show("Eliminare " & Mtrl(indX, indY).Descr & _
                           "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                                mSolDx.materiali(indY - nodo.Madd - 1).Annulla()
                                Exit Sub
                            End If
                        Else
                            If MessageBox.Show("Eliminare l'intera riga?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                                mSolSx.materiali.RemoveAt(indY - nodo.Madd - 1)
                                mSolDx.materiali.RemoveAt(indY - nodo.Madd - 1)
                                For j As Integer = indY - nodo.Madd To nodo.M - 1
                                    For i As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                        If j = 1 Then
                                            Dim sp = nodo.mat(j - 1, i).Spess
                                            nodo.mat(j - 1, i) = nodo.mat(j, i).Clone()
                                            nodo.mat(j - 1, i).Spess = sp
                                        Else
                                            nodo.mat(j - 1, i) = nodo.mat(j, i).Clone()
                                        End If
                                    Next
                                Next
                                nodo.M -= 1
                            End If
                        End If
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Stores a clone of mtr at (indX, indY). If the slot's previous thickness was positive, that
    ''' thickness is kept, so replacing a material leaves the sizes unchanged; for example, a 0.2
    ''' slot given a 0.05 material stays 0.2. A zero-thickness slot takes mtr's own thickness, and
    ''' positions that match no case are ignored.
    ''' </summary>
    Protected Overrides Sub SetMat(ByVal indX As Integer, ByVal indY As Integer, ByRef mtr As it.zenvozo.base.ClsMateriale)
        Select Case indY
            Case 0
                If indX > nodo.Nadd1 And indX <= mParInf.materiali.Count + nodo.Nadd1 Then
                    Dim sp As Double = mParInf.materiali(indX - nodo.Nadd1 - 1).Spess
                    mParInf.materiali(indX - nodo.Nadd1 - 1) = mtr.Clone()
                    If sp > 0 Then
                        mParInf.materiali(indX - nodo.Nadd1 - 1).Spess = sp
                    End If
                End If
            ' In extra rows, the mParInf and Nadd ranges share the mapping indX-Nadd1-1, because
            ' the Nadd columns directly follow columns 0..N-1 in nodo.mat.
            Case 1 To nodo.Madd
                Select Case indX
                    Case 1 To nodo.Nadd1
                        Dim sp As Double = nodo.mat(nodo.M + nodo.Madd - indY, nodo.N + nodo.Nadd + nodo.Nadd1 - indX).Spess
                        nodo.mat(nodo.M + nodo.Madd - indY, nodo.N + nodo.Nadd + nodo.Nadd1 - indX) = mtr.Clone()
                        If sp > 0 Then
                            nodo.mat(nodo.M + nodo.Madd - indY, nodo.N + nodo.Nadd + nodo.Nadd1 - indX).Spess = sp
                        End If
                    Case nodo.Nadd1 + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd
                        Dim sp As Double = nodo.mat(nodo.M + nodo.Madd - indY, indX - nodo.Nadd1 - 1).Spess
                        nodo.mat(nodo.M + nodo.Madd - indY, indX - nodo.Nadd1 - 1) = mtr.Clone()
                        If sp > 0 Then
                            nodo.mat(nodo.M + nodo.Madd - indY, indX - nodo.Nadd1 - 1).Spess = sp
                        End If
                End Select
            Case nodo.Madd + 1 To nodo.Madd + mSolDx.materiali.Count
                Select Case indX
                    ' indX 0 and the last column address mSolSx and mSolDx by layer index
                    ' indY-Madd-1, while the columns in between address nodo.mat row indY-Madd-1.
                    Case 0
                        Dim sp As Double = mSolSx.materiali(indY - nodo.Madd - 1).Spess
                        mSolSx.materiali(indY - nodo.Madd - 1) = mtr.Clone()
                        If sp > 0 Then
                            mSolSx.materiali(indY - nodo.Madd - 1).Spess = sp
                        End If
                    Case 1 To nodo.Nadd1
                        Dim sp As Double = nodo.mat(indY - nodo.Madd - 1, nodo.N + nodo.Nadd + nodo.Nadd1 - indX).Spess
                        nodo.mat(indY - nodo.Madd - 1, nodo.N + nodo.Nadd + nodo.Nadd1 - indX) = mtr.Clone()
                        If sp > 0 Then
                            nodo.mat(indY - nodo.Madd - 1, nodo.N + nodo.Nadd + nodo.Nadd1 - indX).Spess = sp
                        End If
                    Case nodo.Nadd1 + 1 To nodo.Nadd1 + nodo.N
                        Dim sp As Double = nodo.mat(indY - nodo.Madd - 1, indX - nodo.Nadd1 - 1).Spess
                        nodo.mat(indY - nodo.Madd - 1, indX - nodo.Nadd1 - 1) = mtr.Clone()
                        If sp > 0 Then
                            nodo.mat(indY - nodo.Madd - 1, indX - nodo.Nadd1 - 1).Spess = sp
                        End If
                    Case nodo.Nadd1 + nodo.N + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd
                        Dim sp As Double = nodo.mat(indY - nodo.Madd - 1, indX - nodo.Nadd1 - 1).Spess
                        nodo.mat(indY - nodo.Madd - 1, indX - nodo.Nadd1 - 1) = mtr.Clone()
                        If sp > 0 Then
                            nodo.mat(indY - nodo.Madd - 1, indX - nodo.Nadd1 - 1).Spess = sp
                        End If
                    Case nodo.Nadd1 + nodo.N + nodo.Nadd + 1
                        Dim sp As Double = mSolDx.materiali(indY - nodo.Madd - 1).Spess
                        mSolDx.materiali(indY - nodo.Madd - 1) = mtr.Clone()
                        If sp > 0 Then
                            mSolDx.materiali(indY - nodo.Madd - 1).Spess = sp
                        End If
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Returns a clone of the material at (indX, indY) using the same mapping as SetMat. Positions
    ''' that match no case return a newly constructed ClsMateriale, so a result object is always
    ''' returned.
    ''' </summary>
    Protected Overrides Function GetMat(ByVal indX As Integer, ByVal indY As Integer) As it.zenvozo.base.ClsMateriale
        GetMat = New it.zenvozo.base.ClsMateriale
        Select Case indY
            Case 0
                If indX > nodo.Nadd1 And indX <= mParInf.materiali.Count + nodo.Nadd1 Then _
                    GetMat = mParInf.materiali(indX - nodo.Nadd1 - 1).Clone()
            Case 1 To nodo.Madd
                Select Case indX
                    Case 1 To nodo.Nadd1
                        GetMat = nodo.mat(nodo.M + nodo.Madd - indY, nodo.Nadd1 + nodo.N + nodo.Nadd - indX).Clone()
                    Case nodo.Nadd1 + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd
                        GetMat = nodo.mat(nodo.M + nodo.Madd - indY, indX - nodo.Nadd1 - 1).Clone()
                End Select
            Case nodo.Madd + 1 To nodo.Madd + nodo.M
                Select Case indX
                    Case 0
                        GetMat = mSolSx.materiali(indY - nodo.Madd - 1).Clone()
                    Case 1 To nodo.Nadd1
                        GetMat = nodo.mat(indY - nodo.Madd - 1, nodo.Nadd1 + nodo.N + nodo.Nadd - indX).Clone()
                    Case nodo.Nadd1 + 1 To nodo.Nadd1 + nodo.N
                        GetMat = nodo.mat(indY - nodo.Madd - 1, indX - nodo.Nadd1 - 1).Clone()
                    Case nodo.Nadd1 + nodo.N + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd
                        GetMat = nodo.mat(indY - nodo.Madd - 1, indX - nodo.Nadd1 - 1).Clone()
                    Case nodo.Nadd1 + nodo.N + nodo.Nadd + 1
                        GetMat = mSolDx.materiali(indY - nodo.Madd - 1).Clone()
                End Select
        End Select
    End Function

    ''' <summary>
    ''' After the base spacing, assigns cell counts and spacing to the extra rows and columns. Each
    ''' count is CInt(mNfix times slot thickness divided by a reference thickness), at least 1, and
    ''' the spacing is thickness divided by count. Only slots with positive thickness are touched.
    ''' </summary>
    Protected Overrides Sub CalcDelta()
        MyBase.CalcDelta()
        Dim i As Integer, ny_ As Integer
        For i = nodo.M To nodo.M + nodo.Madd - 1
            If nodo.mat(i, 0).Spess > 0 Then
                ' Extra-row heights are scaled by the mSolDx thickness. Example: mNfix 10, a 0.1
                ' row and mSolDx 0.3 give CInt(3.33) = 3 rows of about 0.0333. CInt rounds halves
                ' to even, so 2.5 becomes 2.
                ny_ = CInt(mNfix * nodo.mat(i, 0).Spess / mSolDx.Spess)
                ' Very thin slots round to 0 cells and are raised to one cell.
                If ny_ < 1 Then ny_ = 1
                nodo.mat(i, 0).nY = ny_
                nodo.mat(i, 0).deltaY = nodo.mat(i, 0).Spess / ny_
            End If
        Next
        For i = nodo.N To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
            If nodo.mat(0, i).Spess > 0 Then
                ' Extra-column widths are scaled by the mParInf thickness and stored as nX and
                ' deltaX; for example, mNfix 10, a 0.1 column and mParInf 0.3 give 3 cells.
                ny_ = CInt(mNfix * nodo.mat(0, i).Spess / mParInf.Spess)
                If ny_ < 1 Then ny_ = 1
                nodo.mat(0, i).nX = ny_
                nodo.mat(0, i).deltaX = nodo.mat(0, i).Spess / ny_
            End If
        Next
    End Sub
End Class
