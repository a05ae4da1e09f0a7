' Adapts the base thermal-bridge class to a junction of a lower wall (mParInf) and a slab
' (mSolDx), laid out on the grid nodo.mat. In that grid, rows 0 to M-1 follow the slab layers and
' are followed by Madd and then Madd1 added rows, while columns 0 to N-1 follow the wall layers
' and are followed by Nadd added columns. Each added row keeps its thickness in column 0, and each
' added column keeps its thickness in row 0. GetMat, SetMat, DivStrato, ElimStrato and ValidaMat
' translate user grid coordinates into this layout, and the split and delete routines shift rows
' or columns to keep it packed. Mesh data depends on a fixed order: CalcDelta sets nX/nY, Ridim
' totals them into elFin.N and elFin.M, and then DefDeltaElFin and DefLambda fill elFin in the
' same row-by-row order.
Imports it.zenvozo.base

''' <summary>
''' User grid coordinates used here: indY 0 is the mParInf row, and 1 to Madd1 are the Madd1 rows in
''' reverse (nodo row M+Madd+Madd1-indY). The next M values are slab rows and the remaining ones are
''' Madd rows, both at nodo row indY-Madd1-1. On the other axis, indX below N is a wall layer, the
''' next Nadd values are added columns, and N+Nadd is the slab's own material.
''' </summary>
Public Class ClsPontePP
 Inherits ClsPonte
    ''' <summary>
    ''' Index 0 sets the Rse side and Index 1 sets the Rsi side of mParSup and mSolDx, and U is then
    ''' recomputed for both. Any other Index value only recomputes U.
    ''' </summary>
    Public Overrides Sub DefRs(ByVal Index As Integer)
        Select Case Index
            Case 0 'interno
                ' A zero Bint flag gives both elements elFin.Rse. Otherwise the slab takes RsiOb
                ' or RsiOa, depending on which Temper value is higher, and mParSup takes RsiV.
                If cli.Bint(0) = 0 Then
                    mParSup.Rse = elFin.Rse
                    mSolDx.Rse = elFin.Rse
                Else
                    If cli.Temper(1) > cli.Temper(0) Then
                        mSolDx.Rse = elFin.RsiOb
                    Else
                        mSolDx.Rse = elFin.RsiOa
                    End If
                    mParSup.Rse = elFin.RsiV
                End If
            Case 1 'esterno
                If cli.Bint(1) = 0 Then
                    mParSup.Rsi = elFin.Rse
                    mSolDx.Rsi = elFin.Rse
                Else
                    ' Unlike Index 0, equal temperatures choose RsiOb here, because the test is >=
                    ' rather than >.
                    If cli.Temper(1) >= cli.Temper(0) Then
                        mSolDx.Rsi = elFin.RsiOb
                    Else
                        mSolDx.Rsi = elFin.RsiOa
                    End If
                    mParSup.Rsi = elFin.RsiV
                End If
        End Select
        ' Recomputed after either branch, so U always reflects the resistances just assigned.
        mParSup.CalcU()
        mSolDx.CalcU()
    End Sub
    ''' <summary>
    ''' After the base subdivision, this splits added columns and added rows into elements whose
    ''' count scales with their thickness relative to the reference element.
    ''' </summary>
    Protected Overrides Sub CalcDelta()
        MyBase.CalcDelta()

        'altezze
        Dim a As Integer

        'orizzontale
        For k = nodo.N To nodo.N + nodo.Nadd - 1
            ' Layers with zero thickness are skipped and keep whatever nX they held before.
            If nodo.mat(0, k).Spess > 0 Then
                ' Example: with mNfix 10, Spess 0.1 and mParInf.Spess 0.3, CInt(3.33) gives 3
                ' elements, so deltaX is 0.0333. CInt rounds halves to even.
                a = CInt(mNfix * nodo.mat(0, k).Spess / mParInf.Spess)
                ' Never fewer than one element, so a very thin layer still appears in the mesh.
                If a < 1 Then a = 1
                nodo.mat(0, k).nX = a
                nodo.mat(0, k).deltaX = nodo.mat(0, k).Spess / a
            End If
        Next

        ' Added rows (Madd, then Madd1) are scaled against mSolDx.Spess instead of the wall
        ' thickness.
        For k = nodo.M To nodo.M + nodo.Madd + nodo.Madd1 - 1
            If nodo.mat(k, 0).Spess > 0 Then
                a = CInt(mNfix * nodo.mat(k, 0).Spess / mSolDx.Spess)
                If a < 1 Then a = 1
                nodo.mat(k, 0).nY = a
                nodo.mat(k, 0).deltaY = nodo.mat(k, 0).Spess / a
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds cumulative coordinates of the geometry, which DimPonte reads for the overall size.
    ''' </summary>
    Public Overrides Sub CalcSpess()
        'calcola le spessore relative alla geometria
        mParInf.CalcTot()
        mSolDx.CalcTot()

        ' ReDim discards the previous values; each entry below is a running sum.
        ReDim mSpessX(2), mSpessY(3)

        'orizzonte
        mSpessX(0) = mParInf.Spess
        mSpessX(1) = mSpessX(0)
        For i = 0 To nodo.Nadd - 1
            mSpessX(1) += nodo.mat(0, nodo.N + i).Spess
        Next
        ' Example: wall 0.3 plus one added column of 0.1 gives mSpessX(1) = 0.4, and adding a slab
        ' Lungh of 1.0 gives mSpessX(2) = 1.4.
        mSpessX(2) = mSpessX(1) + mSolDx.Lungh
        'verticale
        mSpessY(0) = 0
        For i = 0 To nodo.Madd - 1
            mSpessY(0) += nodo.mat(nodo.M + i, 0).Spess
        Next
        ' The vertical stack is Madd rows, then the slab thickness, then the Madd1 rows, and
        ' finally mParInf.Lungh.
        mSpessY(1) = mSpessY(0) + mSolDx.Spess
        mSpessY(2) = mSpessY(1)
        For i = 0 To nodo.Madd1 - 1
            mSpessY(2) += nodo.mat(nodo.M + nodo.Madd + i, 0).Spess
        Next
        mSpessY(3) = mSpessY(2) + mParInf.Lungh

    End Sub
    ''' <summary>
    ''' Writes the element sizes into elFin.deltaX and elFin.deltaY, starting at index 1. The order
    ''' used here must match the element order in DefLambda.
    ''' </summary>
    Protected Overrides Sub DefDeltaElFin()
        'definisce le spessore dei layer di elementi finiti
        Dim i, ii As Integer

        'layer orizzontali inf
        For j = 0 To mParInf.materiali.Count - 1 'esamina tutti materiali in verticale
            ' i starts at 0, so the first element index is 1, and ii..i is the range written for
            ' one layer.
            ii = i + 1
            i += mParInf.materiali(j).nX
            For k = ii To i
                elFin.deltaX(k) = mParInf.materiali(j).deltaX
            Next k
        Next j

        'intonaco parere inferiore
        For j = 0 To nodo.Nadd - 1
            ii = i + 1
            i += nodo.mat(0, nodo.N + j).nX
            For k = ii To i
                elFin.deltaX(k) = nodo.mat(0, nodo.N + j).deltaX
            Next
        Next

        ' The start offset N(0)+N(1)+N(2)-mNfix equals the element count already written, because
        ' Ridim only moves columns between N(1) and N(2). MeshGeom then handles the last mNfix
        ' elements over mSolDx.Lungh.
        elFin.MeshGeom(5, mNfix, mSolDx.Lungh, elFin.deltaX, elFin.N(0) + elFin.N(1) + elFin.N(2) - mNfix, False)


        ' The cursor is reset, because deltaY is a separate vector that also starts at index 1.
        i = 0

        'layer orizzontali verso il solaio sup
        'layer verticali  
        For j = nodo.Madd - 1 To 0 Step -1
            ii = i + 1
            i += nodo.mat(nodo.M + j, 0).nY
            For k = ii To i
                elFin.deltaY(k) = nodo.mat(nodo.M + j, 0).deltaY
            Next k
        Next j

        'layer orizzontali interno
        For j = mSolDx.materiali.Count - 1 To 0 Step -1
            ii = i + 1
            i += mSolDx.materiali(j).nY
            For k = ii To i
                elFin.deltaY(k) = mSolDx.materiali(j).deltaY
            Next k
        Next j


        'intonaco solaio inf
        For j = 0 To nodo.Madd1 - 1
            ii = i + 1
            i += nodo.mat(nodo.M + nodo.Madd + j, 0).nY
            For k = ii To i
                elFin.deltaY(k) = nodo.mat(nodo.M + nodo.Madd + j, 0).deltaY
            Next k
        Next j

        ' The final mNfix rows span mParInf.Lungh, with the same offset rule as the horizontal
        ' call.
        elFin.MeshGeom(5, mNfix, mParInf.Lungh, elFin.deltaY, elFin.M(0) + elFin.M(1) + elFin.M(2) - mNfix, False)
    End Sub
    ''' <summary>
    ''' Fills elFin.lambda and elFin.mu1 (reciprocal of Mu) element by element, row by row in deltaY
    ''' order. Within a row, the running index ii runs across the wall columns, then the added
    ''' columns, then any trailing mNfix columns.
    ''' </summary>
    Protected Overrides Sub DefLambda()
        'definisce lambda in tutti gli elementi della mesh

        'elementi del materiale della ponte
        Dim i, j, a, aa, ii As Integer
        ' i is the column cursor within a row, a is the row cursor, and ii is the global element
        ' index, which is never reset.
        i = 0 'conta layer
        'parte orizzontale
        a = 0 'indice riga
        'la lambda deve seguire la deltaY: il vettore deltaY è scritto dall'alto al basso (link viene girato)
        For j = nodo.Madd - 1 To 0 Step -1
            ' aa is reused below as a column start; that is harmless, because a VB For loop
            ' evaluates its bounds only once on entry.
            aa = a + 1
            a += nodo.mat(nodo.M + j, 0).nY
            For k = aa To a
                i = 0
                For jj = 0 To mParInf.materiali.Count - 1 'verso estremo 0
                    ' Wall columns with zero lambda in this row add no elements, so the row is
                    ' shorter there.
                    If nodo.mat(nodo.M + j, jj).Lambda > 0 Then
                        aa = i + 1
                        i += mParInf.materiali(jj).nX
                        For kk = aa To i
                            ii += 1
                            elFin.lambda(ii) = nodo.mat(nodo.M + j, jj).Lambda
                            elFin.mu1(ii) = 1 / nodo.mat(nodo.M + j, jj).Mu
                        Next
                    End If
                Next
                For jj = 0 To nodo.Nadd - 1
                    ' The test uses row nodo.M for every Madd row, matching Ridim, which drops the
                    ' same added columns from N(1).
                    If nodo.mat(nodo.M, nodo.N + jj).Lambda > 0 Then
                        aa = i + 1
                        i += nodo.mat(0, nodo.N + jj).nX
                        For kk = aa To i
                            ii += 1
                            elFin.lambda(ii) = nodo.mat(nodo.M + j, nodo.N + jj).Lambda
                            elFin.mu1(ii) = 1 / nodo.mat(nodo.M + j, nodo.N + jj).Mu
                        Next
                    End If
                Next
            Next
        Next
        'esamina dx via via definendo le lambda nella stesso ordine dei nodi
        'solaio superiore
        For j = mSolDx.materiali.Count - 1 To 0 Step -1
            ' Slab rows: nodo row j lines up with slab layer j, and both are walked from the last
            ' layer to the first.
            aa = a + 1
            a += mSolDx.materiali(j).nY
            For k = aa To a
                i = 0
                For jj = 0 To mParInf.materiali.Count - 1
                    aa = i + 1
                    i += mParInf.materiali(jj).nX
                    For kk = aa To i
                        ii += 1
                        elFin.lambda(ii) = nodo.mat(j, jj).Lambda
                        elFin.mu1(ii) = 1 / nodo.mat(j, jj).Mu
                    Next
                Next
                For jj = 0 To nodo.Nadd - 1
                    aa = i + 1
                    i += nodo.mat(0, nodo.N + jj).nX
                    For kk = aa To i
                        ii += 1
                        elFin.lambda(ii) = nodo.mat(j, nodo.N + jj).Lambda
                        elFin.mu1(ii) = 1 / nodo.mat(j, nodo.N + jj).Mu
                    Next
                Next
                'intonaco parete inf
                aa = i + 1
                i += mNfix
                For kk = aa To i
                    ii += 1
                    elFin.lambda(ii) = mSolDx.materiali(j).Lambda
                    elFin.mu1(ii) = 1 / mSolDx.materiali(j).Mu
                Next
            Next
        Next
        'strati orizzontali inferiore
        'intonaco solaio inf
        For j = 0 To nodo.Madd1 - 1
            ' Madd1 rows only span the wall columns, with no added columns.
            aa = a + 1
            a += nodo.mat(nodo.M + nodo.Madd + j, 0).nY
            For k = aa To a
                i = 0
                For jj = 0 To mParInf.materiali.Count - 1
                    aa = i + 1
                    i += mParInf.materiali(jj).nX
                    For kk = aa To i
                        ii += 1
                        elFin.lambda(ii) = nodo.mat(nodo.M + nodo.Madd + j, jj).Lambda
                        elFin.mu1(ii) = 1 / nodo.mat(nodo.M + nodo.Madd + j, jj).Mu
                    Next
                Next
            Next
        Next

        ' The last mNfix rows, over mParInf.Lungh, take each wall layer's own properties.
        aa = a + 1
        a += mNfix
        For k = aa To a
            i = 0
            For jj = 0 To mParInf.materiali.Count - 1
                aa = i + 1
                i += mParInf.materiali(jj).nX
                For kk = aa To i
                    ii += 1
                    elFin.lambda(ii) = mParInf.materiali(jj).Lambda
                    elFin.mu1(ii) = 1 / mParInf.materiali(jj).Mu
                Next
            Next
        Next

    End Sub
    ''' <summary>
    ''' Returns {height, width} taken from the last cumulative coordinates. Both values stay 0 if
    ''' reading them throws.
    ''' </summary>
    Public Overrides Function DimPonte() As Double()
        Dim Lint, Hint As Double

        CalcSpess()

        Try
            'inferiore
            Hint = mSpessY(3)
            Lint = mSpessX(2)
        Catch ex As Exception

        End Try
        Return {Hint, Lint}
    End Function
    ''' <summary>
    ''' Splits the layer at user coordinates into two halves. A material list or nodo block grows by
    ''' one, and neighbouring grid data is shifted to make room.
    ''' </summary>
    Public Overrides Sub DivStrato(ByVal indOrizz As Integer, indVert As Integer)
        'divide in 2 uno strato
        Dim Mt As ClsMateriale
        Select Case indVert
            Case 0
                ' Example: a 0.3 layer is cloned, and both the clone and the original become 0.15.
                ' The clone is inserted before the original.
                Mt = mParInf.materiali(indOrizz).Clone
                Mt.Spess = 0.5 * Mt.Spess
                mParInf.materiali(indOrizz).Spess = Mt.Spess
                mParInf.materiali.Insert(indOrizz, Mt)
                nodo.N += 1
                'sposta i dati a destra
                For i = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                    ' Columns are copied right to left, so column indOrizz is duplicated into
                    ' indOrizz+1 without overwriting the data still needed.
                    For j = nodo.N - 1 To indOrizz + 1 Step -1
                        nodo.mat(i, j) = nodo.mat(i, j - 1).Clone
                    Next
                Next
            ' Madd1 rows: indVert 1 is the last Madd1 row, so the row halved is
            ' M+Madd+Madd1-indVert.
            Case 1 To nodo.Madd1
                nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indVert, 0).Spess = 0.5 * nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indVert, 0).Spess
                nodo.Madd1 += 1
                'sposta i dati verso il basso partendo dall'indice indirizz
                For j = nodo.Madd1 - 1 To nodo.Madd1 - indVert Step -1
                    For k = 0 To nodo.N - 1
                        nodo.mat(nodo.M + nodo.Madd + j, k) = nodo.mat(nodo.M + nodo.Madd + j - 1, k).Clone
                    Next k
                Next j
            Case nodo.Madd1 + 1 To nodo.Madd1 + nodo.M

                'parete sx inferiore
                Select Case indOrizz
                    ' Added column: its thickness sits in row 0. Columns are shifted right for the
                    ' slab and Madd rows.
                    Case nodo.N To nodo.N + nodo.Nadd - 1
                        nodo.mat(0, indOrizz).Spess = 0.5 * nodo.mat(0, indOrizz).Spess
                        nodo.Nadd += 1
                        'sposta i dati verso il basso partendo dall'indice indirizz
                        For j = nodo.N + nodo.Nadd - 1 To indOrizz + 1 Step -1
                            For k = 0 To nodo.M + nodo.Madd - 1
                                nodo.mat(k, j) = nodo.mat(k, j - 1).Clone
                            Next k
                        Next j
                    Case nodo.N + nodo.Nadd
                        'solaio verticale
                        Mt = mSolDx.materiali(indVert - nodo.Madd1 - 1).Clone
                        Mt.Spess = 0.5 * Mt.Spess
                        mSolDx.materiali(indVert - nodo.Madd1 - 1).Spess = Mt.Spess
                        mSolDx.materiali.Insert(indVert - nodo.Madd1 - 1, Mt)
                        nodo.M += 1
                        For j = nodo.M - 1 To indVert - nodo.Madd1 Step -1
                            For k = 0 To nodo.N + nodo.Nadd - 1
                                nodo.mat(j, k) = nodo.mat(j - 1, k).Clone
                            Next
                        Next
                End Select
            Case Else

                'parete dx
                If indOrizz < nodo.N Then

                    ' Madd row: its thickness sits in column 0, and the rows below are shifted
                    ' down so the halved row is duplicated.
                    nodo.mat(indVert - nodo.Madd1 - 1, 0).Spess = 0.5 * nodo.mat(indVert - nodo.Madd1 - 1, 0).Spess
                    nodo.Madd += 1
                    For j = nodo.Madd - 1 To indVert - nodo.M - nodo.Madd1 Step -1
                        For k = 0 To nodo.N + nodo.Nadd - 1
                            nodo.mat(nodo.M + j, k) = nodo.mat(nodo.M + j - 1, k).Clone
                        Next
                    Next
                Else
                    'indOrizz > nodo.N

                End If

        End Select

    End Sub
    ''' <summary>
    ''' Deletes the layer at user coordinates after confirmation. When the layer is the last of its
    ''' group, it is blanked instead, so each group keeps at least one entry.
    ''' </summary>
    Public Overrides Sub ElimStrato(ByVal indOrizz As Integer, indVert As Integer)
        'elimina uno strato
        'controllo e conferma
        If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
            'indVert riferito a nodo
            Select Case indVert
                Case 0 'solaio infer
                    ' With a single wall layer, only its lambda and cat are cleared, so N and the
                    ' list keep one entry.
                    If nodo.N = 1 Then
                        'ultimo elemento: non lo elimina
                        mParInf.materiali(0).Lambda = 0
                        mParInf.materiali(0).cat = ""
                    Else
                        mParInf.materiali.RemoveAt(indOrizz)
                        For i As Integer = indOrizz + 1 To nodo.N - 1
                            For j As Integer = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                                ' Column 0 carries the thickness of the added rows, so that
                                ' thickness is kept when another column's data is moved into it.
                                If i = 1 Then 'var spess è in 0
                                    Dim ss As Double = nodo.mat(j, i - 1).Spess
                                    nodo.mat(j, i - 1) = nodo.mat(j, i).Clone
                                    nodo.mat(j, i - 1).Spess = ss
                                Else
                                    nodo.mat(j, i - 1) = nodo.mat(j, i).Clone
                                End If

                            Next
                        Next
                        nodo.N -= 1
                    End If
                Case 1 To nodo.Madd1
                    If nodo.Madd1 = 1 Then
                        'ultimo elemento: non lo elimina
                        nodo.mat(nodo.M + nodo.Madd, 0).Spess = 0
                    Else
                        ' Rows below the deleted Madd1 row move up by one.
                        For i As Integer = nodo.M + nodo.Madd + nodo.Madd1 - indVert To nodo.M + nodo.Madd + nodo.Madd1 - 2
                            For j As Integer = 0 To nodo.N - 1
                                nodo.mat(i, j) = nodo.mat(i + 1, j).Clone
                            Next
                        Next
                        nodo.Madd1 -= 1
                    End If
                Case nodo.Madd1 + 1 To nodo.Madd1 + nodo.M

                    'parete sx inferiore
                    Select Case indOrizz
                        Case nodo.N To nodo.N + nodo.Nadd - 1
                            ' A single added column is kept with zero thickness rather than
                            ' removed.
                            If nodo.Nadd = 1 Then
                                'ultimo elemento: non lo elimina
                                nodo.mat(0, nodo.N).Spess = 0
                            Else
                                For j As Integer = indOrizz To nodo.N + nodo.Nadd - 2
                                    For k As Integer = 0 To nodo.M + nodo.Madd - 1
                                        nodo.mat(k, j) = nodo.mat(k, j + 1).Clone
                                    Next
                                Next
                                nodo.Nadd -= 1
                            End If

                        Case nodo.N + nodo.Nadd
                            'solaio verticale
                            If nodo.M = 1 Then
                                'ultimo elemento: non lo elimina
                                mSolDx.materiali(0).Lambda = 0
                                mSolDx.materiali(0).cat = ""
                            Else
                                mSolDx.materiali.RemoveAt(indVert - nodo.Madd1 - 1)
                                For i As Integer = indVert - nodo.Madd1 To nodo.M - 1
                                    For j As Integer = 0 To nodo.N + nodo.Nadd - 1
                                        ' Row 0 carries the thickness of the added columns, so
                                        ' that thickness is kept when row 1 moves into it.
                                        If i = 1 Then 'var spess è in 0
                                            Dim ss As Double = nodo.mat(i - 1, j).Spess
                                            nodo.mat(i - 1, j) = nodo.mat(i, j).Clone
                                            nodo.mat(i - 1, j).Spess = ss
                                        Else
                                            nodo.mat(i - 1, j) = nodo.mat(i, j).Clone
                                        End If

                                    Next
                                Next
                                nodo.M -= 1
                            End If
                    End Select

                Case Else
                    'parete dx: indVert > nodo.Madd + nodo.M
                    Select Case indOrizz

                        Case 0 To nodo.N - 1
                            ' A single Madd row is kept with zero thickness; otherwise the rows
                            ' below move up.
                            If nodo.Madd = 1 Then
                                'ultimo elemento: non lo elimina
                                nodo.mat(nodo.M, 0).Spess = 0
                            Else
                                For i As Integer = indVert - nodo.Madd1 - 1 To nodo.M + nodo.Madd - 2
                                    For j As Integer = 0 To nodo.N + nodo.Nadd - 1
                                        nodo.mat(i, j) = nodo.mat(i + 1, j).Clone
                                    Next
                                Next
                                nodo.Madd -= 1
                            End If
                        ' In added columns, Madd row cells are reset with Annulla rather than
                        ' removed.
                        Case nodo.N To nodo.N + nodo.Nadd - 1
                            'se non elemento esistente, annulla
                            For i As Integer = nodo.M To nodo.M + nodo.Madd - 1
                                nodo.mat(i, indOrizz).Annulla()
                            Next
                    End Select
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Maps user coordinates to a clone from the wall list, the slab list or nodo.mat. Coordinates
    ''' outside every range return a new empty ClsMateriale.
    ''' </summary>
    Protected Overrides Function GetMat(indX As Integer, indY As Integer) As ClsMateriale
        'restituisce mat secondo la rappresentazione dell'utente
        Dim MT As New ClsMateriale

        ' Case ranges are evaluated from the current counts and tested in order. An empty range
        ' such as 1 To 0 matches nothing.
        Select Case indY
            Case 0 'inferiore
                If indX < mParInf.materiali.Count Then
                    MT = mParInf.materiali(indX).Clone
                End If
            Case 1 To nodo.Madd1
                'strati orizzontali inferiori
                If indX < mParInf.materiali.Count Then
                    MT = nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indY, indX).Clone
                End If
            Case (nodo.Madd1 + 1) To (nodo.Madd1 + mSolDx.materiali.Count)
                Select Case indX
                    Case 0 To mParInf.materiali.Count + nodo.Nadd - 1
                        MT = nodo.mat(indY - nodo.Madd1 - 1, indX).Clone
                    ' The slab's own column returns the slab layer itself rather than a nodo cell.
                    Case mParInf.materiali.Count + nodo.Nadd
                        'verticale
                        MT = mSolDx.materiali(indY - nodo.Madd1 - 1).Clone
                        'lambda corretta in mesh
                End Select
            Case (mSolDx.materiali.Count + nodo.Madd1 + 1) To (mSolDx.materiali.Count + nodo.Madd1 + nodo.Madd)
                If indX < mParInf.materiali.Count + nodo.Nadd Then
                    MT = nodo.mat(indY - nodo.Madd1 - 1, indX).Clone
                End If
        End Select
        Return MT
    End Function
    ''' <summary>
    ''' Totals the element counts per band into elFin.N and elFin.M from the nX and nY set by
    ''' CalcDelta, then resizes elFin.
    ''' </summary>
    Protected Overrides Sub Ridim()
        ReDim elFin.N(2), elFin.M(2)

        elFin.N(0) = 0
        For i = 0 To mParInf.materiali.Count - 1
            elFin.N(0) += mParInf.materiali(i).nX
        Next

        elFin.N(1) = 0

        For i = 0 To nodo.Nadd - 1
            elFin.N(1) += nodo.mat(0, nodo.N + i).nX
        Next

        elFin.N(2) = mNfix

        'altezze
        elFin.M(0) = 0
        ' M(0) counts the elements in the Madd rows. When it is 0, every added column is moved
        ' into N(2).
        For i = 0 To nodo.Madd - 1
            elFin.M(0) += nodo.mat(nodo.M + i, 0).nY
        Next

        'per (elFin.M(0)=0 calcola il nodo==cordolo inferiore a sinistra
        If elFin.M(0) = 0 Then
            elFin.N(2) += elFin.N(1)
            elFin.N(1) = 0
        Else
            'parete sx inferiore non aggregata : nodo non di cordolo
            'occorre verificare quali estremi del link esistono 
            For i = 0 To nodo.Nadd - 1
                ' Example: two added columns with nX 3 and 2, where the second has zero lambda in
                ' row M, give N(1) = 3 and N(2) = mNfix + 2.
                If nodo.mat(nodo.M, nodo.N + i).Lambda = 0 Then
                    elFin.N(2) += nodo.mat(0, nodo.N + i).nX
                    elFin.N(1) -= nodo.mat(0, nodo.N + i).nX
                End If
            Next
        End If


        elFin.M(1) = 0
        For i = 0 To mSolDx.materiali.Count - 1
            elFin.M(1) += mSolDx.materiali(i).nY
        Next
        ' M(2) always includes the mNfix rows of mParInf.Lungh, plus the Madd1 rows.
        elFin.M(2) = mNfix
        For i = 0 To nodo.Madd1 - 1
            elFin.M(2) += nodo.mat(nodo.M + nodo.Madd + i, 0).nY
        Next

        elFin.Ridim
    End Sub

    ''' <summary>
    ''' Writes a clone of mtr at user coordinates, using the same mapping as GetMat. A positive
    ''' existing thickness is kept, so changing the material alone does not change the geometry.
    ''' CalcSpess is then rerun.
    ''' </summary>
    Protected Overrides Sub SetMat(indX As Integer, indY As Integer, ByRef mtr As ClsMateriale)
        'assegna materiale correttamente

        Dim spessb As Double

        Select Case indY

            Case 0 'inferiore
                If indX < mParInf.materiali.Count Then
                    spessb = mParInf.materiali(indX).Spess
                    mParInf.materiali(indX) = mtr.Clone
                    ' A zero or negative old thickness lets the new material's own Spess take
                    ' effect.
                    If spessb > 0 Then mParInf.materiali(indX).Spess = spessb
                End If
            Case 1 To nodo.Madd1
                'strati orizzontali inferiori 
                If indX < mParInf.materiali.Count Then
                    spessb = nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indY, indX).Spess
                    nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indY, indX) = mtr.Clone
                    If spessb > 0 Then nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indY, indX).Spess = spessb
                End If
            Case (nodo.Madd1 + 1) To (nodo.Madd1 + mSolDx.materiali.Count)
                Select Case indX
                    Case 0 To mParInf.materiali.Count + nodo.Nadd - 1
                        spessb = nodo.mat(indY - nodo.Madd1 - 1, indX).Spess
                        nodo.mat(indY - nodo.Madd1 - 1, indX) = mtr.Clone
                        If spessb > 0 Then nodo.mat(indY - nodo.Madd1 - 1, indX).Spess = spessb
                    Case mParInf.materiali.Count + nodo.Nadd
                        'verticale
                        spessb = mSolDx.materiali(indY - nodo.Madd1 - 1).Spess
                        mSolDx.materiali(indY - nodo.Madd1 - 1) = mtr.Clone
                        If spessb > 0 Then mSolDx.materiali(indY - nodo.Madd1 - 1).Spess = spessb
                End Select
            Case Else
                'non è editabile la lambda in parinf e sxsup
                If indX <= mParInf.materiali.Count + nodo.Nadd - 1 Then
                    spessb = nodo.mat(indY - nodo.Madd1 - 1, indX).Spess
                    nodo.mat(indY - nodo.Madd1 - 1, indX) = mtr.Clone
                    If spessb > 0 Then nodo.mat(indY - nodo.Madd1 - 1, indX).Spess = spessb
                End If
        End Select
        CalcSpess()
    End Sub

    ''' <summary>
    ''' Returns a three-entry array. err(0) holds a global error code (0, 1 or 2); otherwise err(1)
    ''' and err(2) hold the user column and row of the first offending cell. All entries are -1 when
    ''' nothing is found.
    ''' </summary>
    Public Overrides Function ValidaMat() As Integer()
        'verifica presenza di un materiale e torna posizione che non va bene nel vettore errore
        Dim i, j As Integer
        Dim err(2) As Integer

        'indice errore:  = 0 problema con temperatura: mesh non generabile
        err(0) = -1 'eventuale errore filo ambiente
        err(1) = -1 'eventuale errore filo ambiente
        err(2) = -1 'eventuale errore filo ambiente

        ' Equal temperatures are reported first and stop all further checks.
        If cli.Temper(0) = cli.Temper(1) Then
            err(0) = 0 'definisce stato errore: temperature identiche e quindi non fattibile
            'ex 1: manca elemento in parete INF
            Return err
        End If

        If mParInf.materiali.Count = 0 Then
            err(0) = 1 'definisce stato errore: manca materiale in parinf
            Return err
        End If

        'ex 2: manca elemento in parete DX
        If mSolDx.materiali.Count = 0 Then
            err(0) = 2
            Return err
        End If

        ' Only layers with positive thickness are checked for a missing lambda.
        For i = 0 To mParInf.materiali.Count - 1
            If mParInf.materiali(i).Spess > 0 Then
                'ex 3: manca T in elemento i di parete INF
                'definisce stato errore: manca materiale in parinf con indirizo interno
                If mParInf.materiali(i).Lambda = 0 Then
                    err(1) = i
                    err(2) = 0 'indice indirizz
                    Return err
                End If
            End If
        Next

        'solaio sup
        For j = 0 To mSolDx.materiali.Count - 1
            If mSolDx.materiali(j).Spess > 0 Then
                'ex 4: manca lambda in elemento j solaio sup
                If mSolDx.materiali(j).Lambda = 0 Then
                    ' A slab layer is reported in the slab's own column, at row j+Madd1+1.
                    err(1) = mParInf.materiali.Count + nodo.Nadd
                    err(2) = j + nodo.Madd1 + 1
                    Return err
                End If
            End If
        Next

        'cerca fra i solai legno innesti che non vanno bene
        For j = 0 To mSolDx.materiali.Count - 1
            If mSolDx.materiali(j).Spess > 0 Then
                For i = 0 To mParInf.materiali.Count - 1
                    If mParInf.materiali(i).Spess > 0 Then
                        If nodo.mat(j, i).Lambda = 0 Then
                            err(1) = i
                            err(2) = j + nodo.Madd1 + 1
                            Return err
                        End If
                    End If
                Next i
            End If
        Next j
        'pareti fist
        For i = 0 To mParInf.materiali.Count - 1
            If mParInf.materiali(i).Spess > 0 Then
                For j = nodo.M + nodo.Madd To nodo.M + nodo.Madd + nodo.Madd1 - 1
                    If nodo.mat(j, 0).Spess > 0 And nodo.mat(j, i).Lambda = 0 Then
                        ' Madd1 rows are reported with the reverse mapping M+Madd+Madd1-j,
                        ' matching GetMat.
                        err(1) = i : err(2) = nodo.M + nodo.Madd + nodo.Madd1 - j
                        Return err
                    End If
                Next
            End If
        Next i


        'pareti li cerca da alto verso basso su tutti i materiali di parete inferiore
        For j = 0 To nodo.Madd - 1
            If nodo.mat(nodo.M + j, 0).Spess > 0 Then
                For i = 0 To mParInf.materiali.Count - 1
                    If mParInf.materiali(i).Spess > 0 Then
                        If nodo.mat(nodo.M + j, i).Lambda = 0 Then
                            ' Madd row j is reported at user row 1+Madd1+M+j.
                            err(1) = i : err(2) = 1 + nodo.Madd1 + nodo.M + j
                            Return err
                        End If
                    End If
                Next i
            End If
        Next j
        'parete sx inf
        For i = nodo.N To nodo.N + nodo.Nadd - 1
            If nodo.mat(0, i).Spess > 0 Then
                'esamina parete superiore
                For j = 0 To mSolDx.materiali.Count - 1
                    If mSolDx.materiali(j).Spess > 0 Then
                        If nodo.mat(j, i).Lambda = 0 Then
                            err(1) = i : err(2) = j + nodo.Madd1 + 1
                            Return err
                        End If
                    End If
                Next j
                'esamina parete inf a dx
                For j = 0 To nodo.Madd - 1
                    If nodo.mat(j + nodo.M, 0).Spess > 0 Then
                        If nodo.mat(j + nodo.M, i).Lambda = 0 Then
                            ' An empty Madd cell in an added column is reported only when that
                            ' column has lambda in row M, meaning Ridim counts it in N(1).
                            If nodo.mat(nodo.M, i).Lambda > 0 And nodo.mat(0, i).Spess > 0 Then
                                'sposta via via approccio più a sx fino a limit del link
                                '(che incontra un varco o raggiunge la parete DX, anche se in teoria non dovrebbe mai avvenire
                                err(1) = i : err(2) = nodo.M + nodo.Madd1 + 1 + j
                                Return err
                            End If
                        Else
                            'cerca un materiale diverso da 0 a sx
                            For k = nodo.N To i - 1
                                ' Here an earlier added column with zero lambda is recorded
                                ' without returning, so scanning continues. The record survives
                                ' unless a later check returns.
                                If nodo.mat(nodo.M + j, k).Lambda = 0 And nodo.mat(nodo.M + j, 0).Spess > 0 Then
                                    err(1) = k : err(2) = nodo.M + nodo.Madd1 + 1 + j
                                End If
                            Next k
                        End If
                    End If
                Next j
            End If
        Next i

        'vettore errore vuoto
        Return err
    End Function
    ''' <summary>
    ''' Creates a geometry with one wall layer and one slab layer, each with Spess 0.3, and one
    ''' entry in each nodo group.
    ''' </summary>
    Public Sub New(ByVal ti As Integer)
        MyBase.New("PP", ti)

        ' elFin must exist before any mesh method runs, because each method writes into it.
        elFin = New ClsElFinPP

        'materiali di partenza
        Dim Mt As New ClsMateriale
        Mt.Spess = 0.3 : mParInf.materiali.Add(Mt)
        Mt = New ClsMateriale
        Mt.Spess = 0.3 : mSolDx.materiali.Add(Mt)
        'solaio a cavaliere
        mSolDx.Orient = -1

        'nodo iniziale 
        nodo.M = 1 'una fila sotto la base del solaio alto + 1 per la lambda infinita sul fondo 
        ' N and M start at 1, matching the single layer in each list; the split and delete
        ' routines keep them in step.
        nodo.N = 1
        'una riga in piu ogni solaio
        nodo.Madd = 1
        nodo.Madd1 = 1
        nodo.Nadd = 1

        ' When mTipo is 2, the first Madd row, the first Madd1 row and the first added column get
        ' thickness 0.1 instead of zero.
        Select Case mTipo
            Case 2
                nodo.mat(nodo.M, 0).Spess = 0.1
                'solaio sup
                nodo.mat(nodo.M + 1, 0).Spess = 0.1
                'parete sx
                nodo.mat(0, nodo.N).Spess = 0.1
        End Select

    End Sub
    Public Overrides Function Best(bStrutt As Byte, bDir As Integer, index As Integer) As Boolean
        Dim ris As Boolean = False

        Return ris
    End Function
End Class
