' Models a grid of material blocks (nodo.mat) laid against soil, and turns it into a mesh in elFin
' with per-cell Lambda and 1/Mu values. The grid's rows come from the mSolDx layers plus Madd and
' Madd1 extra rows, and its columns from the mParInf layers plus Nadd and Nadd1 extra columns.
' terreno supplies the soil material and the extents that CalcSpess derives from B and the two
' stack totals. CalcDelta writes the block cell counts that Ridim sums into elFin.N and elFin.M.
' DefDeltaElFin and DefLambda then walk those counts in one shared order, so each step needs the
' output of the ones before it. GetMat, SetMat, DivStrato, ElimStrato, Best and ValidaMat share
' one editing-grid position scheme (indX, indY) that maps onto nodo.mat, mParInf.materiali and
' mSolDx.materiali.
Imports it.zenvozo.base

''' <summary>
''' Grid convention used throughout: rows 0..M-1 pair with mSolDx.materiali and are followed by the
''' Madd rows and then the Madd1 rows. Columns 0..N-1 pair with mParInf.materiali and are followed
''' by the Nadd columns and then the Nadd1 columns, the last of which is the outer soil. Row heights
''' (Spess, nY, deltaY) are kept in column 0 and column widths (Spess, nX, deltaX) in row 0, so
''' those two lines of blocks carry the geometry of the whole grid.
''' </summary>
Public Class ClsPonteGF

    Inherits ClsPonte

    ''' <summary>
    ''' Soil description: Terra is the material copied into soil blocks, and CalcSpess writes
    ''' larghInt, larghEst, profond, Muri(0) and Pavimento into it.
    ''' </summary>
    Public terreno As ClsTerra

    ''' <summary>
    ''' Sets the surface values of the two stacks for one side. Index 0 updates mParInf.Rse, and
    ''' Index 1 updates mSolDx.Rsi together with mParInf.Rsi. Each takes elFin.Rse when the matching
    ''' cli.Bint flag is 0 and another elFin value otherwise. Any other Index changes nothing but
    ''' still recomputes both U values.
    ''' </summary>
    Public Overrides Sub DefRs(ByVal Index As Integer)
        Dim i0 As Integer = Index
        Select Case i0
            Case 0
                If cli.Bint(0) = 0 Then
                    mParInf.Rse = elFin.Rse
                Else
                    mParInf.Rse = elFin.RsiV
                End If
            Case 1
                If cli.Bint(1) = 0 Then
                    mSolDx.Rsi = elFin.Rse
                    mParInf.Rsi = elFin.Rse
                Else
                    mSolDx.Rsi = elFin.RsiOb
                    mParInf.Rsi = elFin.RsiV
                End If
        End Select
        ' U is recomputed here after the surface value changes, so each stack's U matches the
        ' values just set.
        mParInf.CalcU()
        mSolDx.CalcU()
    End Sub

    ''' <summary>
    ''' Returns True only for the first block, in editing-row order, whose last-column block has
    ''' Lambda &gt; 0. Index 1..Madd1 maps to the Madd1 rows from the highest row index down; higher
    ''' indexes map to rows 0 onward and come after every Madd1 row. Example with Madd1 = 1: index 2
    ''' examines row 0 and is True only if row 0's last block has material and the single Madd1
    ''' row's last block does not.
    ''' </summary>
    Public Overrides Function Best(ByVal bStrutt As Byte, ByVal bDir As Integer, ByVal index As Integer) As Boolean

        'Valuta se il blocco (solo terreno) deve essere evidenziato o meno nel rettangolo che è stato definito 
        ' bStrutt: 0 per parete, 1 per solaio
        ' index: indice del blocco esaminato

        Best = False
        ' For an index above Madd1 the row is index - Madd1 - 1; every Madd1 row comes earlier in
        ' editing order, so any Madd1 row with material cancels the highlight.
        If index > nodo.Madd1 Then

            'blocco a solaio interno
            If nodo.mat(index - nodo.Madd1 - 1, nodo.N + nodo.Nadd + nodo.Nadd1 - 1).Lambda > 0 Then
                Best = True
                'se è presente un blocco a solaio esterno
                For i As Integer = 0 To nodo.Madd1 - 1
                    If nodo.mat(nodo.M + nodo.Madd + i, nodo.N + nodo.Nadd + nodo.Nadd1 - 1).Lambda > 0 Then
                        Best = False
                        Exit For
                    End If
                Next i
                'se è presente un blocco a solaio interno
                For i As Integer = nodo.Madd1 To index - 2
                    If nodo.mat(i - nodo.Madd1, nodo.N + nodo.Nadd + nodo.Nadd1 - 1).Lambda > 0 Then
                        Best = False
                        Exit For
                    End If
                Next i
            End If
        Else

            'blocco a solaio esterno
            If nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - index, nodo.N + nodo.Nadd + nodo.Nadd1 - 1).Lambda > 0 Then
                Best = True
                For i As Integer = 1 To index - 1
                    If nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - i, nodo.N + nodo.Nadd + nodo.Nadd1 - 1).Lambda > 0 Then
                        Best = False
                        Exit For
                    End If
                Next i
            End If
        End If
    End Function

    ''' <summary>
    ''' Replaces every block whose cat is TRN with a copy of terreno.Terra while keeping that
    ''' block's own Spess. A change to the soil material therefore reaches the grid without altering
    ''' its geometry; blocks with any other cat are left unchanged.
    ''' </summary>
    Public Sub AggTerreno()
        For i As Integer = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
            For j As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                If nodo.mat(i, j).cat = "TRN" Then
                    Dim spess As Double = nodo.mat(i, j).Spess
                    nodo.mat(i, j) = terreno.Terra.Clone()
                    ' The clone carries Terra's own Spess. Restoring the saved value keeps the row
                    ' heights held in column 0 and the column widths held in row 0.
                    nodo.mat(i, j).Spess = spess
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Derives the soil extents and the cumulative extents mSpessX and mSpessY. It stops right
    ''' after the totals if mParInf or mSolDx has zero total Spess, leaving terreno, elFin and both
    ''' arrays as they were.
    ''' </summary>
    Public Overrides Sub CalcSpess()

        ' Both totals are refreshed first because the zero check and the extents below read
        ' mParInf.Spess and mSolDx.Spess.
        mParInf.CalcTot()
        mSolDx.CalcTot()
        'Calcola gli spessori del terreno
        If mParInf.Spess * mSolDx.Spess = 0 Then Exit Sub

        'spessore del terreno sotto il pavimento
        '31/03/2012 - modificato il calcolo della lunghezza del terreno interno
        terreno.larghInt = Math.Max(0.5 * terreno.B, 3 * mParInf.Spess)
        ' The inner width is the larger of half B and three times the mParInf thickness, capped at
        ' 4. Example: B = 6 and mParInf.Spess = 0.3 give Max(3, 0.9) = 3.
        If (terreno.larghInt > 4) Then terreno.larghInt = 4
        'sottraz. spess. materiale
        For i As Integer = 0 To nodo.Nadd - 1
            ' The Nadd column widths are subtracted so that the soil plus those columns spans the
            ' computed width. With one 0.1 column the example becomes 2.9; a negative result is
            ' clamped to 0 below.
            terreno.larghInt -= nodo.mat(0, nodo.N + i).Spess
        Next i

        If terreno.larghInt < 0 Then terreno.larghInt = 0
        '31/03/2012 - modificato il calcolo della larghezza del terreno esterno
        terreno.larghEst = Math.Max(2.5 * terreno.B, 3 * mParInf.Spess)
        ' The outer width is Max(2.5 B, 3 × mParInf.Spess) with a floor of 3, so B = 6 gives 15.
        If terreno.larghEst < 3 Then terreno.larghEst = 3

        'sottraz. spess. materiale
        For i As Integer = 0 To nodo.Nadd1 - 2
            ' Only the first Nadd1 - 1 columns are subtracted, because the last Nadd1 column is
            ' the outer soil and receives the remainder below. With one 0.1 column, 15 becomes
            ' 14.9.
            terreno.larghEst -= nodo.mat(0, nodo.N + nodo.Nadd + i).Spess
        Next i
        If terreno.larghEst < 0 Then terreno.larghEst = 0
        ' Storing the remainder as the last column's width makes the grid's outer part equal to
        ' the computed outer width.
        nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - 1).Spess = terreno.larghEst

        ' The depth is Max(2.5 B, 3), reduced by the Madd row heights held in column 0. B = 6 with
        ' the default 0.5 row gives 14.5; unlike the widths, the depth has no upper cap.
        terreno.profond = Math.Max(2.5 * terreno.B, 3)
        'sottraz. spess. materiale
        For i As Integer = 0 To nodo.Madd - 1
            terreno.profond -= nodo.mat(nodo.M + i, 0).Spess
        Next i
        If terreno.profond < 0 Then terreno.profond = 0

        ' Muri(0) takes the whole mParInf stack, while the layer built next takes only the part of
        ' mSolDx that lies before its first TRN layer.
        terreno.Muri(0).FromPar(mParInf)
        Dim p As ClsPareteIris = New ClsPareteIris()
        p.Orient = -1
        Dim idx As Integer = 0
        ' Copies mSolDx materials in list order until it meets the first one with cat TRN or
        ' reaches the end of the list. If the first layer is TRN, p stays empty and Pavimento gets
        ' no layers.
        While mSolDx.materiali(idx).cat = "TRN" = False
            Dim m As ClsMateriale = mSolDx.materiali(idx).Clone()
            p.materiali.Add(m)
            idx = idx + 1
            If idx = mSolDx.materiali.Count Then
                Exit While
            End If
        End While
        p.CalcTot()
        terreno.Pavimento.FromPar(p)
        terreno.Muri(0).Z = 0
        ' Z sums, in order, the column-0 heights of the Madd1 rows whose block in column N + Nadd
        ' has Lambda > 0. The first row with no material there but a positive height ends the sum;
        ' zero-height rows are passed over.
        For i As Integer = 0 To nodo.Madd1 - 1
            If nodo.mat(nodo.M + nodo.Madd + i, nodo.N + nodo.Nadd).Lambda > 0 Then
                terreno.Muri(0).Z += nodo.mat(nodo.M + nodo.Madd + i, 0).Spess
            ElseIf nodo.mat(nodo.M + nodo.Madd + i, 0).Spess > 0 Then
                Exit For
            End If
        Next i
        terreno.CalcLs()
        ' The cast needs elFin to be a ClsElFinGF, which the constructor ensures; these three
        ' values hand the soil sizes to it.
        CType(elFin, ClsElFinGF).larghTerr = terreno.larghEst
        CType(elFin, ClsElFinGF).profTerr = terreno.profond
        CType(elFin, ClsElFinGF).spessSol = terreno.Pavimento.Spess

        'Ridefinisce mSpessX e mSpessY
        ReDim mSpessX(4)
        ' Both arrays get five cumulative boundaries. X runs through the outer soil, the outer
        ' columns, mParInf, the Nadd columns and the inner soil. Y runs through the depth, the
        ' Madd rows, mSolDx, the Madd1 rows and mParInf.Lungh. With the example values X is 14.9,
        ' 15.0, 15.3, 15.4 and 18.3.
        ReDim mSpessY(4)
        mSpessX(0) = terreno.larghEst
        mSpessX(1) = mSpessX(0)
        For i As Integer = 0 To nodo.Nadd1 - 2
            mSpessX(1) += nodo.mat(0, nodo.N + nodo.Nadd + i).Spess
        Next i
        mSpessX(2) = mSpessX(1) + mParInf.Spess
        mSpessX(3) = mSpessX(2)
        For i As Integer = 0 To nodo.Nadd - 1
            mSpessX(3) += nodo.mat(0, nodo.N + i).Spess
        Next
        mSpessX(4) = mSpessX(3) + terreno.larghInt
        mSpessY(0) = terreno.profond
        mSpessY(1) = mSpessY(0)
        For i As Integer = 0 To nodo.Madd - 1
            mSpessY(1) += nodo.mat(nodo.M + i, 0).Spess
        Next i
        mSpessY(2) = mSpessY(1) + mSolDx.Spess
        mSpessY(3) = mSpessY(2)
        For i As Integer = 0 To nodo.Madd1 - 1
            mSpessY(3) += nodo.mat(nodo.M + nodo.Madd + i, 0).Spess
        Next i
        ' Element 4 of each array is the overall size that DimPonte returns.
        mSpessY(4) = mSpessY(3) + mParInf.Lungh


    End Sub

    ''' <summary>
    ''' After the base step, sets cell counts for the extra columns (in row 0) and the extra rows
    ''' (in column 0) in proportion to their size. Columns use nX = CInt(mNfix × Spess /
    ''' mParInf.Spess), at least 1, with deltaX = Spess / nX; rows use mSolDx.Spess instead. The
    ''' last column, which holds the outer soil width, is not included.
    ''' </summary>
    Protected Overrides Sub CalcDelta()
        MyBase.CalcDelta()
        Dim nTmp As Integer
        '0-esimo indice Y + Terreno
        For i As Integer = nodo.N To nodo.N + nodo.Nadd + nodo.Nadd1 - 2
            If nodo.mat(0, i).Spess > 0 Then
                ' Example: mNfix = 10, Spess = 0.1 and mParInf.Spess = 0.3 give CInt(3.33) = 3
                ' cells of about 0.033. Zero-width blocks are skipped and keep their previous
                ' counts.
                nTmp = CInt(mNfix * nodo.mat(0, i).Spess / mParInf.Spess)
                If nTmp < 1 Then nTmp = 1
                nodo.mat(0, i).nX = nTmp
                nodo.mat(0, i).deltaX = nodo.mat(0, i).Spess / nTmp
            End If
        Next
        '0-esimo indice X + Terreno
        For i As Integer = nodo.M To nodo.M + nodo.Madd + nodo.Madd1 - 1
            If nodo.mat(i, 0).Spess > 0 Then
                ' Rows follow the same rule, scaled by the mSolDx total; this covers the Madd and
                ' Madd1 rows.
                nTmp = CInt(mNfix * nodo.mat(i, 0).Spess / mSolDx.Spess)
                If nTmp < 1 Then nTmp = 1
                nodo.mat(i, 0).nY = nTmp
                nodo.mat(i, 0).deltaY = nodo.mat(i, 0).Spess / nTmp
            End If
        Next

    End Sub

    ''' <summary>
    ''' Fills elFin.deltaX and elFin.deltaY in the order the mesh cells are numbered, from the outer
    ''' soil through the layers to the inner soil or the mParInf.Lungh band. It reads the counts set
    ''' by CalcDelta and Ridim, and nn tracks the last slot filled.
    ''' </summary>
    Protected Overrides Sub DefDeltaElFin()

        ' The loops below start at slot mNfix + 1, so the first mNfix slots come from this
        ' MeshGeom call over the outer width.
        elFin.MeshGeom(5, mNfix, terreno.larghEst, elFin.deltaX, 0, True)
        Dim nn As Integer = mNfix
        ' The Nadd1 columns are walked from the highest index down, so x runs from the outer side
        ' inward. Their slots are added to, not overwritten.
        For i As Integer = nodo.Nadd1 - 1 To 0 Step -1
            For j As Integer = nn + 1 To nn + nodo.mat(0, nodo.N + nodo.Nadd + i).nX
                elFin.deltaX(j) += nodo.mat(0, nodo.N + nodo.Nadd + i).deltaX
            Next
            nn += nodo.mat(0, nodo.N + nodo.Nadd + i).nX
        Next i
        ' The mParInf layers follow in list order, and then the Nadd columns, each writing its own
        ' deltaX into its nX slots.
        For i As Integer = 0 To mParInf.materiali.Count - 1
            For j As Integer = nn + 1 To nn + mParInf.materiali(i).nX
                elFin.deltaX(j) = mParInf.materiali(i).deltaX
            Next
            nn += mParInf.materiali(i).nX
        Next i
        For i As Integer = nodo.N To nodo.N + nodo.Nadd - 1
            For j As Integer = nn + 1 To nn + nodo.mat(0, i).nX
                elFin.deltaX(j) = nodo.mat(0, i).deltaX
            Next
            nn += nodo.mat(0, i).nX
        Next i
        ' The inner soil goes into the last mNfix slots. Ridim sets N(2) to mNfix plus the Nadd
        ' cells, so N(0) + N(1) + N(2) - mNfix is the slot right after the Nadd columns.
        elFin.MeshGeom(5, mNfix, terreno.larghInt, elFin.deltaX, elFin.N(0) + elFin.N(1) + elFin.N(2) - mNfix, False)

        elFin.MeshGeom(5, mNfix, terreno.profond, elFin.deltaY, 0, True)
        nn = mNfix
        ' Rows use the same outer-first order: the Madd rows from the highest index down, then the
        ' mSolDx layers in reverse list order, then the Madd1 rows in increasing order.
        For i As Integer = nodo.Madd - 1 To 0 Step -1
            For j As Integer = nn + 1 To nn + nodo.mat(nodo.M + i, 0).nY
                elFin.deltaY(j) += nodo.mat(nodo.M + i, 0).deltaY
            Next
            nn += nodo.mat(nodo.M + i, 0).nY
        Next i
        For i As Integer = mSolDx.materiali.Count - 1 To 0 Step -1
            For j As Integer = nn + 1 To nn + mSolDx.materiali(i).nY
                elFin.deltaY(j) = mSolDx.materiali(i).deltaY
            Next
            nn += mSolDx.materiali(i).nY

        Next
        For i As Integer = 0 To nodo.Madd1 - 1
            For j As Integer = nn + 1 To nn + nodo.mat(nodo.M + nodo.Madd + i, 0).nY
                elFin.deltaY(j) += nodo.mat(nodo.M + nodo.Madd + i, 0).deltaY
            Next
            nn += nodo.mat(nodo.M + nodo.Madd + i, 0).nY
        Next i
        ' mParInf.Lungh fills the last mNfix rows, which start after the M(0) to M(3) total minus
        ' mNfix.
        elFin.MeshGeom(5, mNfix, mParInf.Lungh, elFin.deltaY, elFin.M(0) + elFin.M(1) + elFin.M(2) + elFin.M(3) - mNfix, False)


    End Sub
    ''' <summary>
    ''' Writes elFin.lambda and elFin.mu1 (the reciprocal of Mu) cell by cell, one mesh row after
    ''' another, in the y order used for deltaY. nnX is the single running index for all cells.
    ''' Blocks whose Lambda is 0 get no entries and do not advance nnX, so each row lists only cells
    ''' with material; nn advances regardless and only bounds each block's loop.
    ''' </summary>
    Protected Overrides Sub DefLambda()

        ' nnX starts at 0, so the first cell written is index 1.
        Dim nnY As Integer
        Dim nnX As Integer
        Dim nss As Integer = 1
        'terreno sopra il pavimento
        nnY = mNfix
        ' The first mNfix mesh rows are the profond band, and all N(0) + N(1) + N(2) columns in it
        ' take the soil material.
        For i As Integer = nss To mNfix
            For j As Integer = 1 To elFin.N(0) + elFin.N(1) + elFin.N(2)
                nnX += 1
                elFin.lambda(nnX) = terreno.Terra.Lambda
                elFin.mu1(nnX) = 1 / terreno.Terra.Mu
            Next
        Next
        'strato dal pavimento in giù
        For ii As Integer = nodo.M + nodo.Madd - 1 To nodo.M Step -1
            nnY += nodo.mat(ii, 0).nY
            For jj As Integer = nnY - nodo.mat(ii, 0).nY + 1 To nnY
                'terreno in parete esterna
                Dim nn As Integer = 0
                ' Only mesh rows up to M(0) carry the mNfix outer soil cells; Ridim counts into
                ' M(0) the rows whose last-column block has material.
                If jj <= elFin.M(0) Then
                    For i As Integer = 1 To mNfix
                        nnX += 1
                        elFin.lambda(nnX) = terreno.Terra.Lambda
                        elFin.mu1(nnX) = 1 / terreno.Terra.Mu
                    Next
                End If
                'strato di parete interna
                For j As Integer = nodo.N + nodo.Nadd + nodo.Nadd1 - 2 To nodo.N + nodo.Nadd Step -1
                    If nodo.mat(ii, j).Lambda > 0 Then
                        For i As Integer = nn + 1 To nn + nodo.mat(0, j).nX
                            nnX += 1
                            elFin.lambda(nnX) = nodo.mat(ii, j).Lambda
                            elFin.mu1(nnX) = 1 / nodo.mat(ii, j).Mu
                        Next
                    End If
                    nn += nodo.mat(0, j).nX
                Next
                'Isolante
                For i As Integer = 0 To nodo.N - 1
                    ' mParInf columns take their cell count from the layer's own nX, while the
                    ' Nadd1 and Nadd columns use the counts held in row 0.
                    If nodo.mat(ii, i).Lambda > 0 Then
                        For j As Integer = nn + 1 To nn + mParInf.materiali(i).nX
                            nnX += 1
                            elFin.lambda(nnX) = nodo.mat(ii, i).Lambda
                            elFin.mu1(nnX) = 1 / nodo.mat(ii, i).Mu
                        Next
                    End If
                    nn += mParInf.materiali(i).nX
                Next
                'Terreno nei solai interni
                For j As Integer = nodo.N To nodo.N + nodo.Nadd - 1
                    If nodo.mat(ii, j).Lambda > 0 Then
                        For i As Integer = nn + 1 To nn + nodo.mat(0, j).nX
                            nnX += 1
                            elFin.lambda(nnX) = nodo.mat(ii, j).Lambda
                            elFin.mu1(nnX) = 1 / nodo.mat(ii, j).Mu
                        Next
                    End If
                    nn += nodo.mat(0, j).nX
                Next
                'terreno esterno
                For i As Integer = 1 To mNfix
                    ' Each of these rows ends with mNfix inner soil cells, which match the
                    ' larghInt slots at the end of deltaX.
                    nnX += 1
                    elFin.lambda(nnX) = terreno.Terra.Lambda
                    elFin.mu1(nnX) = 1 / terreno.Terra.Mu
                Next
            Next
        Next
        'Blocchi a partire dal pavimento verso il solaio inferiore
        For ii As Integer = nodo.M - 1 To 0 Step -1
            ' The mSolDx rows are walked in reverse list order. Here the outer cells take the
            ' row's last-column material and the inner cells take the mSolDx layer, instead of
            ' Terra.
            nnY += mSolDx.materiali(ii).nY
            For jj As Integer = nnY - mSolDx.materiali(ii).nY + 1 To nnY
                'terreno in parete esterna
                Dim nn As Integer = 0
                ' The outer cells and the Nadd1 columns are written only up to M(0); lower rows
                ' start directly at the mParInf columns.
                If jj <= elFin.M(0) Then
                    For i As Integer = 1 To mNfix
                        nnX += 1
                        elFin.lambda(nnX) = nodo.mat(ii, nodo.N + nodo.Nadd + nodo.Nadd1 - 1).Lambda
                        elFin.mu1(nnX) = 1 / nodo.mat(ii, nodo.N + nodo.Nadd + nodo.Nadd1 - 1).Mu
                    Next
                    'strato di parete interna
                    For j As Integer = nodo.N + nodo.Nadd + nodo.Nadd1 - 2 To nodo.N + nodo.Nadd Step -1
                        If nodo.mat(ii, j).Lambda > 0 Then
                            For i As Integer = nn + 1 To nn + nodo.mat(0, j).nX
                                nnX += 1
                                elFin.lambda(nnX) = nodo.mat(ii, j).Lambda
                                elFin.mu1(nnX) = 1 / nodo.mat(ii, j).Mu
                            Next
                        End If
                        nn += nodo.mat(0, j).nX
                    Next
                End If
                'Isolante
                For j As Integer = 0 To nodo.N - 1
                    If mParInf.materiali(j).Lambda > 0 Then
                        For i As Integer = nn + 1 To nn + mParInf.materiali(j).nX
                            nnX += 1
                            elFin.lambda(nnX) = nodo.mat(ii, j).Lambda
                            elFin.mu1(nnX) = 1 / nodo.mat(ii, j).Mu
                        Next
                    End If
                    nn += mParInf.materiali(j).nX
                Next
                'Terreno nei solai interni
                For j As Integer = nodo.N To nodo.N + nodo.Nadd - 1
                    If nodo.mat(ii, j).Lambda > 0 Then
                        For i As Integer = nn + 1 To nn + nodo.mat(0, j).nX
                            nnX += 1
                            elFin.lambda(nnX) = nodo.mat(ii, j).Lambda
                            elFin.mu1(nnX) = 1 / nodo.mat(ii, j).Mu
                        Next
                    End If
                    nn += nodo.mat(0, j).nX
                Next
                'terreno esterno
                For i As Integer = 1 To mNfix
                    nnX += 1
                    elFin.lambda(nnX) = mSolDx.materiali(ii).Lambda
                    elFin.mu1(nnX) = 1 / mSolDx.materiali(ii).Mu
                Next
            Next
        Next
        'parte di terreno esterno al solaio inferiore
        For ii As Integer = nodo.M + nodo.Madd To nodo.M + nodo.Madd + nodo.Madd1 - 1
            nnY += nodo.mat(ii, 0).nY
            For jj As Integer = nnY - nodo.mat(ii, 0).nY + 1 To nnY
                Dim nn As Integer = 0
                'terreno in parete esterna
                If jj <= elFin.M(0) + elFin.M(2) Then
                    For i As Integer = 1 To mNfix
                        nnX += 1
                        elFin.lambda(nnX) = nodo.mat(ii, nodo.N + nodo.Nadd + nodo.Nadd1 - 1).Lambda
                        elFin.mu1(nnX) = 1 / nodo.mat(ii, nodo.N + nodo.Nadd + nodo.Nadd1 - 1).Mu
                    Next
                    'strato di parete interna
                    For j As Integer = nodo.N + nodo.Nadd + nodo.Nadd1 - 2 To nodo.N + nodo.Nadd Step -1
                        If nodo.mat(ii, j).Lambda > 0 Then
                            For i As Integer = nn + 1 To nn + nodo.mat(0, j).nX
                                nnX += 1
                                elFin.lambda(nnX) = nodo.mat(ii, j).Lambda
                                elFin.mu1(nnX) = 1 / nodo.mat(ii, j).Mu
                            Next
                        End If
                        nn += nodo.mat(0, j).nX
                    Next
                End If
                'Isolante
                For j As Integer = 0 To nodo.N - 1
                    If nodo.mat(ii, j).Lambda > 0 Then
                        For i As Integer = nn + 1 To nn + mParInf.materiali(j).nX
                            nnX += 1
                            elFin.lambda(nnX) = nodo.mat(ii, j).Lambda
                            elFin.mu1(nnX) = 1 / nodo.mat(ii, j).Mu
                        Next
                    End If
                    nn += mParInf.materiali(j).nX
                Next
            Next
        Next

        'ultimo strato di terreno (coincide con il solaio inferiore)
        nnY += mNfix
        ' The last mNfix mesh rows, the mParInf.Lungh band, hold only the mParInf layers with
        ' their own Lambda and Mu.
        For jj As Integer = nnY - mNfix + 1 To nnY
            Dim nn As Integer = 0
            'Isolante
            For j As Integer = 0 To nodo.N - 1
                If mParInf.materiali(j).Lambda > 0 Then
                    For i As Integer = nn + 1 To nn + mParInf.materiali(j).nX
                        nnX += 1
                        elFin.lambda(nnX) = mParInf.materiali(j).Lambda
                        elFin.mu1(nnX) = 1 / mParInf.materiali(j).Mu
                    Next
                End If
                nn += mParInf.materiali(j).nX
            Next
        Next

    End Sub

    ''' <summary>
    ''' Runs CalcSpess and returns the overall size as {height, width}, that is mSpessY(4) then
    ''' mSpessX(4). If CalcSpess exits early, whatever the arrays already held is returned.
    ''' </summary>
    Public Overrides Function DimPonte() As Double()
        CalcSpess()

        Return {mSpessY(4), mSpessX(4)}

    End Function
    ''' <summary>
    ''' Splits the item at an editing position into two equal halves. The material, row or column is
    ''' duplicated, both copies get half the Spess, and the matching count grows by one. nodo.mat is
    ''' then shifted so the copy sits next to the original. Positions not matched by a case change
    ''' nothing.
    ''' </summary>
    Public Overrides Sub DivStrato(ByVal indOrizz As Integer, ByVal indVert As Integer)
        Dim matTmp As ClsMateriale
        Select Case indVert
            Case 0
                ' Editing row 0 is the mParInf stack, and indOrizz - Nadd1 is the layer index:
                ' indOrizz 2 with Nadd1 = 2 splits layer 0. The clone is inserted before the
                ' original, and both have half the thickness.
                matTmp = mParInf.materiali(indOrizz - nodo.Nadd1).Clone()
                matTmp.Spess = 0.5 * matTmp.Spess
                mParInf.materiali(indOrizz - nodo.Nadd1).Spess = matTmp.Spess
                mParInf.materiali.Insert(indOrizz - nodo.Nadd1, matTmp)
                ' N is raised before the shift, so the loop copies each column from its left
                ' neighbour, down to the column just after the split layer.
                nodo.N += 1
                For j As Integer = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                    For i As Integer = nodo.N - 1 To indOrizz - nodo.Nadd1 + 1 Step -1
                        nodo.mat(j, i) = nodo.mat(j, i - 1).Clone()
                    Next

                Next
                Exit Sub

            ' Madd1 rows are counted from the highest row index down, so the row is M + Madd +
            ' Madd1 - indVert. Its column-0 height is halved before the rows from it onward shift
            ' down.
            Case 1 To nodo.Madd1
                nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indVert, 0).Spess = 0.5 * nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indVert, 0).Spess
                nodo.Madd1 += 1
                For j As Integer = nodo.M + nodo.Madd + nodo.Madd1 - 1 To nodo.M + nodo.Madd + nodo.Madd1 - indVert Step -1
                    For i As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                        nodo.mat(j, i) = nodo.mat(j - 1, i).Clone()
                    Next
                Next
                Exit Sub

            ' In the mSolDx rows only the outer Nadd1 columns, the Nadd columns and the mSolDx
            ' column can be split; any other indOrizz changes nothing.
            Case nodo.Madd1 + 1 To nodo.Madd1 + nodo.M
                Select Case indOrizz

                    'Colonna Terreno
                    Case 1 To nodo.Nadd1 - 1
                        ' Nadd1 columns are also counted from the highest index down, so indOrizz
                        ' 1 is the second-to-last column. indOrizz 0, the outer soil column, has
                        ' no case here.
                        nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indOrizz).Spess = 0.5 * nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indOrizz).Spess
                        nodo.Nadd1 += 1
                        For i As Integer = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indOrizz Step -1
                            For j As Integer = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                                nodo.mat(j, i) = nodo.mat(j, i - 1).Clone()
                            Next
                        Next
                        'Colonna interna
                    Case nodo.Nadd1 + nodo.N To nodo.Nadd1 + nodo.N + nodo.Nadd - 1
                        ' For a Nadd column the width in row 0 is halved, and columns then shift
                        ' right in rows 0..M.
                        nodo.mat(0, indOrizz - nodo.Nadd1).Spess = 0.5 * nodo.mat(0, indOrizz - nodo.Nadd1).Spess
                        nodo.Nadd += 1
                        For i As Integer = nodo.N + nodo.Nadd - 1 To indOrizz - nodo.Nadd1 + 1 Step -1
                            For j As Integer = 0 To nodo.M
                                nodo.mat(j, i) = nodo.mat(j, i - 1).Clone()
                            Next
                        Next
                        'Colonna esterna
                    Case nodo.Nadd1 + nodo.N + nodo.Nadd
                        ' The last editing column splits this row's mSolDx layer. A half-thickness
                        ' clone is inserted and all later rows shift down, the row-wise
                        ' counterpart of case 0.
                        matTmp = mSolDx.materiali(indVert - nodo.Madd1 - 1).Clone()
                        matTmp.Spess = 0.5 * matTmp.Spess
                        mSolDx.materiali(indVert - nodo.Madd1 - 1).Spess = matTmp.Spess
                        mSolDx.materiali.Insert(indVert - nodo.Madd1 - 1, matTmp)
                        nodo.M += 1
                        For i As Integer = nodo.M - 1 To indVert - nodo.Madd1 Step -1
                            For j As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                nodo.mat(i, j) = nodo.mat(i - 1, j).Clone()
                            Next
                        Next
                        Exit Sub


                End Select
            ' A Madd row maps to row indVert - Madd1 - 1. Its height is halved, and the rows from
            ' it to the end shift down.
            Case nodo.Madd1 + nodo.M + 1 To nodo.Madd1 + nodo.M + nodo.Madd
                nodo.mat(indVert - nodo.Madd1 - 1, 0).Spess = 0.5 * nodo.mat(indVert - nodo.Madd1 - 1, 0).Spess
                nodo.Madd += 1
                For j As Integer = nodo.M + nodo.Madd - 1 To indVert - nodo.Madd1 Step -1
                    For i As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                        nodo.mat(j, i) = nodo.mat(j - 1, i).Clone()
                    Next
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Deletes a layer, row or column at an editing position after a Yes/No prompt; any answer
    ''' other than No goes ahead. Depending on the position, it removes a list material and closes
    ''' the gap in nodo.mat, clears blocks with Annulla, or drops a whole row or column and lowers
    ''' the matching count.
    ''' </summary>
    Public Overrides Sub ElimStrato(ByVal indOrizz As Integer, ByVal indVert As Integer)
        Select Case indVert
            Case 0
                If MessageBox.Show("Eliminare " + Mtrl(indOrizz, indVert).Descr + "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                    'Solo per strati di parete

                    mParInf.materiali.RemoveAt(indOrizz - nodo.Nadd1)
                    For i As Integer = indOrizz - nodo.Nadd1 + 1 To nodo.N - 1
                        For j As Integer = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                            ' Column 0 holds every row's height, so the block moved into column 0
                            ' keeps column 0's old Spess. Without this, removing layer 0 would
                            ' overwrite the row heights.
                            If i = 1 Then
                                Dim spess As Double = nodo.mat(j, i - 1).Spess
                                nodo.mat(j, i - 1) = nodo.mat(j, i).Clone()
                                nodo.mat(j, i - 1).Spess = spess
                            Else
                                nodo.mat(j, i - 1) = nodo.mat(j, i).Clone()
                            End If
                        Next
                    Next
                    nodo.N -= 1

                End If
            Case 1 To nodo.Madd1
                Select Case indOrizz
                    Case 0
                        If MessageBox.Show("Eliminare " + Mtrl(indOrizz, indVert).Descr + "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then


                            ' Clicking column 0 of a Madd1 row clears that row's Nadd1 blocks
                            ' instead of removing the row, so the grid sizes stay the same.
                            For i As Integer = 0 To nodo.Nadd1 - 1
                                nodo.mat(nodo.Madd1 + nodo.M + nodo.Madd - indVert, nodo.Nadd1 + nodo.N + nodo.Nadd - 1 - i).Annulla()
                            Next

                        End If
                        Exit Sub

                    Case Else
                        ' Any other column of a Madd1 row removes the whole row: the rows after it
                        ' move up one and Madd1 shrinks.
                        If MessageBox.Show("Eliminare l'intera riga?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                            'Aria Interna
                            For j As Integer = nodo.M + nodo.Madd + nodo.Madd1 - indVert To nodo.M + nodo.Madd + nodo.Madd1 - 2
                                For i As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                    nodo.mat(j, i) = nodo.mat(j + 1, i).Clone()

                                Next

                            Next
                            nodo.Madd1 -= 1

                        End If
                        Exit Sub

                End Select
            Case nodo.Madd1 + 1 To nodo.Madd1 + nodo.M
                Select Case indOrizz
                    Case 0

                        'Aria Esterna
                        If MessageBox.Show("Eliminare lo strato di terreno?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then

                            ' Clears the Nadd1 blocks of this mSolDx row and leaves all counts
                            ' unchanged.
                            For i As Integer = 0 To nodo.Nadd1 - 1
                                nodo.mat(indVert - nodo.Madd1 - 1, nodo.Nadd1 + nodo.N + nodo.Nadd - 1 - i).Annulla()
                            Next
                        End If
                        Exit Sub


                    Case 1 To nodo.Nadd1 - 1

                        ' Removes one of the outer columns other than the soil column itself.
                        ' Columns shift left in rows 0..M-1 only, and Nadd1 shrinks.
                        If MessageBox.Show("Eliminare l'intera colonna?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                            'Sinistra solaio interno
                            For i As Integer = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indOrizz To nodo.N + nodo.Nadd + nodo.Nadd1 - 2
                                For j As Integer = 0 To nodo.M - 1

                                    nodo.mat(j, i) = nodo.mat(j, i + 1).Clone()

                                Next

                            Next
                            nodo.Nadd1 -= 1

                        End If
                        Exit Sub

                    ' This case covers the Nadd columns from the second one on; the first Nadd
                    ' column, at Nadd1 + N, is not matched.
                    Case nodo.Nadd1 + nodo.N + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd - 1
                        If MessageBox.Show("Eliminare l'intera colonna?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then

                            For i As Integer = indOrizz - nodo.Nadd1 To nodo.N + nodo.Nadd - 2
                                For j As Integer = 0 To nodo.M - 1
                                    nodo.mat(j, i) = nodo.mat(j, i + 1).Clone()

                                Next
                            Next
                            nodo.Nadd -= 1

                        End If
                        Exit Sub

                    Case nodo.Nadd1 + nodo.N + nodo.Nadd
                        If MessageBox.Show("Eliminare " + Mtrl(indOrizz, indVert).Descr + "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then

                            ' The mSolDx layer is removed before the grid rows close up, keeping
                            ' the materiali list and rows 0..M-1 in step.
                            mSolDx.materiali.RemoveAt(indVert - nodo.Madd1 - 1)
                            For i As Integer = indVert - nodo.Madd1 To nodo.M - 1
                                For j As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                    ' Row 0 holds every column's width, so the block moved into
                                    ' row 0 keeps the old Spess, mirroring the column case for
                                    ' indVert 0.
                                    If i = 1 Then
                                        Dim spess As Double = nodo.mat(i - 1, j).Spess
                                        nodo.mat(i - 1, j) = nodo.mat(i, j).Clone()
                                        nodo.mat(i - 1, j).Spess = spess
                                    Else
                                        nodo.mat(i - 1, j) = nodo.mat(i, j).Clone()
                                    End If
                                Next
                            Next
                            nodo.M -= 1

                        End If
                        Exit Sub

                End Select
            ' In the Madd rows, only a click in the mParInf columns removes the row.
            Case nodo.Madd1 + nodo.M + 1 To nodo.M + nodo.Madd + nodo.Madd1

                Select Case indOrizz
                    Case nodo.Nadd1 To nodo.Nadd1 + nodo.N - 1
                        If MessageBox.Show("Eliminare l'intera riga?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then


                            For j As Integer = indVert - nodo.Madd1 To nodo.M + nodo.Madd - 2
                                For i As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                    nodo.mat(j, i) = nodo.mat(j + 1, i).Clone()

                                Next

                            Next
                            nodo.Madd -= 1

                        End If

                End Select
        End Select
    End Sub


    ''' <summary>
    ''' Maps an editing position to a copy of its material. Row 0 holds the mParInf layers, and rows
    ''' 1..Madd1 hold the Madd1 rows from the highest index down. These are followed by the mSolDx
    ''' rows, the Madd rows and a final soil row. Columns run through the Nadd1 columns from the
    ''' highest index down, then the N and Nadd columns, then the mSolDx column. With the
    ''' constructor sizes, (0, 1) reads nodo.mat(2, 3).
    ''' </summary>
    Protected Overrides Function GetMat(indX As Integer, indY As Integer) As ClsMateriale
        ' A blank material is returned for any position that no case below matches.
        Dim mtrTmp As ClsMateriale = New ClsMateriale()
        Select Case indY

            'solo strati parete
            Case 0
                If indX > nodo.Nadd1 - 1 And indX <= mParInf.materiali.Count + nodo.Nadd1 - 1 Then
                    mtrTmp = mParInf.materiali(indX - nodo.Nadd1).Clone()
                End If
            Case 1 To nodo.Madd1
                Select Case indX
                    Case 0 To nodo.Nadd1 - 1
                        mtrTmp = nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indY, nodo.Nadd1 + nodo.N + nodo.Nadd - 1 - indX).Clone()
                    Case nodo.Nadd1 To nodo.Nadd1 + nodo.N - 1
                        mtrTmp = nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indY, indX - nodo.Nadd1).Clone()
                End Select
            ' mSolDx rows map to row indY - Madd1 - 1, and for these rows the editing grid reaches
            ' the Nadd columns as well as the N columns.
            Case nodo.Madd1 + 1 To nodo.Madd1 + mSolDx.materiali.Count
                Select Case indX
                    Case 0 To nodo.Nadd1 - 1
                        mtrTmp = nodo.mat(indY - nodo.Madd1 - 1, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indX).Clone()
                    Case nodo.Nadd1 To nodo.Nadd1 + mParInf.materiali.Count + nodo.Nadd - 1
                        mtrTmp = nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1).Clone()

                    Case mParInf.materiali.Count + nodo.Nadd + nodo.Nadd1
                        mtrTmp = mSolDx.materiali(indY - nodo.Madd1 - 1).Clone()
                End Select
            Case nodo.M + nodo.Madd1 + 1 To nodo.M + nodo.Madd1 + nodo.Madd
                Select Case indX
                    Case 0 To nodo.Nadd1 - 1
                        mtrTmp = nodo.mat(indY - nodo.Madd1 - 1, nodo.Nadd1 + nodo.N + nodo.Nadd - 1 - indX).Clone()
                    Case nodo.Nadd1 To nodo.Nadd1 + nodo.N + nodo.Nadd - 1
                        mtrTmp = nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1).Clone()
                    Case Else
                        mtrTmp = terreno.Terra.Clone()
                End Select
            ' The row after all the layer rows shows the soil material.
            Case mSolDx.materiali.Count + nodo.Madd1 + nodo.Madd + 1
                mtrTmp = terreno.Terra.Clone()


        End Select

        ' Every result is a clone, so changing the returned material does not change the grid.
        Return mtrTmp
    End Function


    ''' <summary>
    ''' Stores the mesh sizes in elFin. N(0), N(1) and N(2) count the cells of the outer part, the
    ''' mParInf layers and the inner part; the outer and inner parts each include mNfix soil cells.
    ''' M(0) to M(3) split the rows by whether their last-column block has material. The method
    ''' reads the nX and nY counts written by CalcDelta, and elFin.Ridim runs only after every count
    ''' is final.
    ''' </summary>
    Protected Overrides Sub Ridim()

        ReDim elFin.N(2)
        ReDim elFin.M(3)
        elFin.N(0) = mNfix
        For i As Integer = 0 To nodo.Nadd1 - 2
            elFin.N(0) += nodo.mat(0, nodo.N + nodo.Nadd + i).nX
        Next
        elFin.N(1) = 0
        For i As Integer = 0 To mParInf.materiali.Count - 1
            elFin.N(1) += mParInf.materiali(i).nX
        Next
        elFin.N(2) = mNfix
        For i As Integer = nodo.N To nodo.N + nodo.Nadd - 1
            elFin.N(2) += nodo.mat(0, i).nX
        Next
        elFin.M(0) = mNfix
        elFin.M(1) = 0
        elFin.M(2) = 0
        elFin.M(3) = mNfix
        ' Rows 0..M+Madd-1 go to M(0) when their last block has material and to M(1) otherwise.
        ' The Madd1 rows go to M(2) or M(3) by the same test, with M(3) starting at mNfix.
        For i As Integer = 0 To nodo.M - 1
            If nodo.mat(i, nodo.N + nodo.Nadd + nodo.Nadd1 - 1).Lambda > 0 Then
                elFin.M(0) += mSolDx.materiali(i).nY
            Else
                elFin.M(1) += mSolDx.materiali(i).nY
            End If
        Next
        For i As Integer = nodo.M To nodo.M + nodo.Madd - 1
            If nodo.mat(i, nodo.N + nodo.Nadd + nodo.Nadd1 - 1).Lambda > 0 Then
                elFin.M(0) += nodo.mat(i, 0).nY
            Else
                elFin.M(1) += nodo.mat(i, 0).nY
            End If
        Next
        For i As Integer = nodo.M + nodo.Madd To nodo.M + nodo.Madd + nodo.Madd1 - 1
            If nodo.mat(i, nodo.N + nodo.Nadd + nodo.Nadd1 - 1).Lambda > 0 Then
                elFin.M(2) += nodo.mat(i, 0).nY
            Else
                elFin.M(3) += nodo.mat(i, 0).nY
            End If
        Next
        ' When the Madd1 rows with material add up to a single cell, each such row is forced to nY
        ' = 2 with half the spacing, which gives M(2) = 2.
        If elFin.M(2) = 1 Then
            'aggiunto un elemento se solaio a media altezza
            For i As Integer = 0 To nodo.Madd1 - 1
                If nodo.mat(nodo.M + nodo.Madd + i, nodo.N + nodo.Nadd + nodo.Nadd1 - 1).Lambda <> 0 Then
                    nodo.mat(nodo.M + nodo.Madd + i, 0).nY = 2
                    nodo.mat(nodo.M + nodo.Madd + i, 0).deltaY /= 2
                    elFin.M(2) = 2
                End If
            Next
        End If


        elFin.Ridim()
    End Sub

    ''' <summary>
    ''' Stores a clone of mtr at an editing position, using the same mapping as GetMat. The position
    ''' keeps its previous Spess when that was positive, so replacing a material changes its
    ''' properties but not the geometry; a zero Spess takes mtr's own value. The soil row, the
    ''' mSolDx column of the Madd rows and any unmatched positions store nothing.
    ''' </summary>
    Protected Overrides Sub SetMat(ByVal indX As Integer, indY As Integer, ByRef mtr As ClsMateriale)
        Dim spess As Double
        Select Case indY
            Case 0
                'Solo Strati di parete
                If indX > nodo.Nadd1 - 1 And indX <= mParInf.materiali.Count + nodo.Nadd1 - 1 Then


                    spess = mParInf.materiali(indX - nodo.Nadd1).Spess
                    mParInf.materiali(indX - nodo.Nadd1) = mtr.Clone()
                    If spess > 0 Then
                        mParInf.materiali(indX - nodo.Nadd1).Spess = spess
                    End If
                End If
            Case 1 To nodo.Madd1
                Select Case indX
                    Case 0 To nodo.Nadd1 - 1
                        spess = nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indY, nodo.Nadd1 + nodo.N + nodo.Nadd - 1 - indX).Spess
                        nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indY, nodo.Nadd1 + nodo.N + nodo.Nadd - 1 - indX) = mtr.Clone()
                        If spess > 0 Then
                            nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indY, nodo.Nadd1 + nodo.N + nodo.Nadd - 1 - indX).Spess = spess
                        End If
                    Case nodo.Nadd1 To nodo.Nadd1 + nodo.N - 1
                        'Aria Interna
                        spess = nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indY, indX - nodo.Nadd1).Spess
                        nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indY, indX - nodo.Nadd1) = mtr.Clone()
                        If spess > 0 Then
                            nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indY, indX - nodo.Nadd1).Spess = spess
                        End If
                End Select

            Case nodo.Madd1 + 1 To nodo.Madd1 + mSolDx.materiali.Count
                'Solo Strati di solaio

                Select Case indX
                    Case 0 To nodo.Nadd1 - 1
                        spess = nodo.mat(indY - nodo.Madd1 - 1, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indX).Spess
                        nodo.mat(indY - nodo.Madd1 - 1, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indX) = mtr.Clone()
                        If spess > 0 Then
                            nodo.mat(indY - nodo.Madd1 - 1, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indX).Spess = spess
                        End If
                    Case nodo.Nadd1 To nodo.Nadd1 + mParInf.materiali.Count + nodo.Nadd - 1
                        'Aria Interna
                        spess = nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1).Spess
                        nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1) = mtr.Clone()
                        If spess > 0 Then
                            nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1).Spess = spess
                        End If
                    Case mParInf.materiali.Count + nodo.Nadd + nodo.Nadd1
                        'Aria Esterna
                        spess = mSolDx.materiali(indY - nodo.Madd1 - 1).Spess
                        mSolDx.materiali(indY - nodo.Madd1 - 1) = mtr.Clone()
                        If spess > 0 Then
                            mSolDx.materiali(indY - nodo.Madd1 - 1).Spess = spess
                        End If
                End Select

            Case nodo.M + nodo.Madd1 + 1 To nodo.M + nodo.Madd1 + nodo.Madd
                Select Case indX
                    Case 0 To nodo.Nadd1 - 1
                        spess = nodo.mat(indY - nodo.Madd1 - 1, nodo.Nadd1 + nodo.N + nodo.Nadd - 1 - indX).Spess
                        nodo.mat(indY - nodo.Madd1 - 1, nodo.Nadd1 + nodo.N + nodo.Nadd - 1 - indX) = mtr.Clone()
                        If spess > 0 Then
                            nodo.mat(indY - nodo.Madd1 - 1, nodo.Nadd1 + nodo.N + nodo.Nadd - 1 - indX).Spess = spess
                        End If
                    Case nodo.Nadd1 To nodo.Nadd1 + nodo.N + nodo.Nadd - 1
                        spess = nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1).Spess
                        nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1) = mtr.Clone()
                        If spess > 0 Then
                            nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1).Spess = spess
                        End If
                End Select
        End Select

    End Sub
    ''' <summary>
    ''' Checks the setup and returns three values. Element 0 is an error code: 0 for equal
    ''' temperatures, 1 for no mParInf layer, 2 for no mSolDx layer. Elements 1 and 2 give the
    ''' editing column and row of the first block with positive Spess and zero Lambda. All three
    ''' stay -1 when nothing is found.
    ''' </summary>
    Public Overrides Function ValidaMat() As Integer()
        Dim topRet() As Integer = New Integer(2) {}
        topRet(0) = -1
        topRet(1) = -1
        topRet(2) = -1

        ' Equal cli.Temper values end the check at once with code 0.
        If cli.Temper(0) = cli.Temper(1) Then
            topRet(0) = 0
            Return topRet
        End If

        If mParInf.materiali.Count() = 0 Then
            topRet(0) = 1
            Return topRet
        End If
        If mSolDx.materiali.Count() = 0 Then
            topRet(0) = 2
            Return topRet
        End If
        ' cc tracks the list index. With Nadd1 = 2, a failing layer 0 is reported at column 2, row
        ' 0, the same position GetMat uses for it.
        Dim cc As Integer = 0
        For Each mtrInT As ClsMateriale In mParInf.materiali
            If mtrInT.Spess > 0 Then
                If mtrInT.Lambda = 0 Then
                    topRet(1) = cc + nodo.Nadd1
                    topRet(2) = 0
                    Return topRet
                End If
            End If
            cc += 1
        Next

        cc = 0
        'controllo che uno qualunque dei materiali dell'aria esterna 
        'non sia nullo; i due controlli nel for evidenziano il materiale
        'nullo e il secondo l'indice assoluto della posizione in pMat
        For Each mtrExT As ClsMateriale In mSolDx.materiali
            If mtrExT.Spess > 0 Then
                If mtrExT.Lambda = 0 Then
                    topRet(1) = CInt(mParInf.materiali.Count() + nodo.Nadd + nodo.Nadd1)
                    topRet(2) = CInt(1 + cc + nodo.Madd1)
                    Return topRet
                End If
            End If
            cc += 1
        Next

        'Terreno Parete interna
        For i As Integer = 0 To mSolDx.materiali.Count - 1
            ' For the mSolDx rows, the N columns are checked when their mParInf layer has
            ' thickness and the Nadd columns when their row-0 width is positive. The reported row
            ' 1 + i + Madd1 inverts GetMat's indY - Madd1 - 1.
            If mSolDx.materiali(i).Spess() > 0 Then
                For j As Integer = 0 To mParInf.materiali.Count - 1
                    If mParInf.materiali(j).Spess > 0 Then
                        If nodo.mat(i, j).Lambda = 0 Then
                            topRet(1) = j + nodo.Nadd1
                            topRet(2) = 1 + i + nodo.Madd1
                            Return topRet

                        End If
                    End If
                Next j
                For j As Integer = mParInf.materiali.Count To mParInf.materiali.Count + nodo.Nadd - 1
                    If nodo.mat(0, j).Spess > 0 Then
                        If nodo.mat(i, j).Lambda = 0 Then
                            topRet(1) = j + nodo.Nadd1
                            topRet(2) = 1 + i + nodo.Madd1
                            Return topRet
                        End If
                    End If
                Next j

            End If

        Next i
        'Terreno Solaio interno
        For i As Integer = mSolDx.materiali.Count To mSolDx.materiali.Count + nodo.Madd - 1
            ' The Madd rows get the same column checks, but only rows with a positive height in
            ' column 0 are checked.
            If nodo.mat(i, 0).Spess > 0 Then
                For j As Integer = 0 To mParInf.materiali.Count - 1
                    If mParInf.materiali(j).Spess > 0 Then
                        If nodo.mat(i, j).Lambda = 0 Then
                            topRet(1) = j + nodo.Nadd1
                            topRet(2) = 1 + i + nodo.Madd1
                            Return topRet
                        End If
                    End If
                Next j
                For j As Integer = mParInf.materiali.Count To mParInf.materiali.Count + nodo.Nadd - 1
                    If nodo.mat(0, j).Spess > 0 Then
                        If nodo.mat(i, j).Lambda = 0 Then
                            topRet(1) = j + nodo.Nadd1
                            topRet(2) = 1 + i + nodo.Madd1
                            Return topRet
                        End If
                    End If
                Next j
            End If

        Next i
        'Solaio interno esterno
        For i As Integer = mSolDx.materiali.Count + nodo.Madd To mSolDx.materiali.Count + nodo.Madd + nodo.Madd1 - 1
            If nodo.mat(i, 0).Spess > 0 Then
                For j As Integer = 0 To mParInf.materiali.Count - 1
                    If mParInf.materiali(j).Spess > 0 Then
                        If nodo.mat(i, j).Lambda = 0 Then
                            topRet(1) = j + nodo.Nadd1
                            ' The Madd1 rows are numbered from the highest index down in the
                            ' editing grid, so row i is reported as Count + Madd + Madd1 - i.
                            ' These rows check only the N columns.
                            topRet(2) = mSolDx.materiali.Count + nodo.Madd + nodo.Madd1 - i
                            Return topRet
                        End If
                    End If
                Next j
            End If
        Next i
        Return topRet
    End Function

    ''' <summary>
    ''' Creates a default setup with one layer each in mParInf and mSolDx, both of thickness 0.3.
    ''' The grid has three rows (M, Madd and Madd1 all 1) and four columns (N = 1, Nadd = 1, Nadd1 =
    ''' 2). mTipo decides which outer blocks start as soil, and the extra rows and columns get
    ''' starting sizes.
    ''' </summary>
    Public Sub New(ti As Integer)
        MyBase.New("GF", ti)

        terreno = New ClsTerra(0)
        ' elFin must be a ClsElFinGF because CalcSpess casts it to that type.
        elFin = New ClsElFinGF()
        Dim mat As ClsMateriale = New ClsMateriale()
        mat.Spess = 0.3
        mParInf.materiali.Add(mat)
        mat = New ClsMateriale()
        mat.Spess = 0.3
        mSolDx.materiali.Add(mat)
        mSolDx.Orient = -1


        nodo.M = 1
        nodo.Madd = 1
        nodo.Madd1 = 1
        nodo.N = 1
        nodo.Nadd = 1
        nodo.Nadd1 = 2
        ' mTipo below 3 puts soil in the outer columns of the mSolDx rows. Row 1, the Madd row
        ' with these sizes, gets soil for every mTipo, and mTipo 2 also fills the Madd1 rows.
        If mTipo < 3 Then
            For i As Integer = 0 To nodo.M - 1
                For j As Integer = 0 To nodo.Nadd1 - 1
                    nodo.mat(i, nodo.N + nodo.Nadd + j) = terreno.Terra.Clone()

                Next

            Next
        End If
        For i As Integer = nodo.Madd To nodo.M + nodo.Madd - 1
            For j As Integer = 0 To nodo.Nadd1 - 1
                nodo.mat(i, nodo.N + nodo.Nadd + j) = terreno.Terra.Clone()
            Next
        Next
        If mTipo = 2 Then
            For i As Integer = nodo.M + nodo.Madd To nodo.M + nodo.Madd + nodo.Madd1 - 1
                For j As Integer = 0 To nodo.Nadd1 - 1
                    nodo.mat(i, nodo.N + nodo.Nadd + j) = terreno.Terra.Clone()
                Next

            Next
        End If
        'Spessori == 0 al posto di vuoto
        nodo.mat(nodo.M, 0).Spess = 0.5
        ' Row heights go in column 0 and column widths in row 0. With the line above, the Madd row
        ' gets 0.5 and the Madd1 row 0.1; below, the first Nadd1 column and the Nadd column each
        ' get 0.1, and the block at (M, N) becomes soil.
        nodo.mat(nodo.M + nodo.Madd, 0).Spess = 0.1
        'terreno interno solaio inferiore
        nodo.mat(0, nodo.N + nodo.Nadd).Spess = 0.1
        nodo.mat(nodo.M, nodo.N) = terreno.Terra.Clone()

        'Terreno Esterno solaio interno
        nodo.mat(0, nodo.N).Spess = 0.1

        ' Pavimento starts from the whole mSolDx stack; CalcSpess later rebuilds it from the
        ' layers before the first TRN layer.
        terreno.Pavimento.FromPar(mSolDx)
    End Sub

End Class
