' Models a junction between a lower wall (mParInf) and an upper wall (mParSup) as a grid of
' materials in nodo.mat, and turns it into a finite-element mesh in elFin. Rows 0 to M-1 of the
' grid follow the upper-wall layers and columns 0 to N-1 follow the lower-wall layers; rows and
' columns past those are extra strips whose thickness is kept in column 0 and row 0. The editing
' methods (DivStrato, ElimStrato, SetMat) change the layer lists and the grid together. CalcDelta,
' Ridim, DefDeltaElFin and DefLambda then derive subdivision counts, block sizes, cell sizes and
' cell properties from the same nX/nY values, so they depend on each other's results. For types 1
' and 4 both walls are one shared object, and the grid is rebuilt from its layers.
Imports it.zenvozo.base

''' <summary>
''' In GetMat/SetMat coordinates, column N+Nadd stands for the upper wall itself and row M+Madd for
''' the lower wall. Every other in-range position addresses a cell of nodo.mat.
''' </summary>
Public Class ClsPonteC
    Inherits ClsPonte

    ''' <summary>
    ''' Index 0 sets the Rse side and index 1 sets the Rsi side of both walls. A Bint value of 0
    ''' picks elFin.Rse and any other value picks elFin.RsiV. Any other index only recomputes U.
    ''' </summary>
    Public Overrides Sub DefRs(ByVal Index As Integer)
        Select Case Index
            Case 0 'sup
                If cli.Bint(0) = 0 Then
                    mParSup.Rse = elFin.Rse
                    mParInf.Rse = elFin.Rse
                Else
                    mParSup.Rse = elFin.RsiV
                    mParInf.Rse = elFin.RsiV
                End If
            Case 1 'inf
                If cli.Bint(1) = 0 Then
                    mParSup.Rsi = elFin.Rse
                    mParInf.Rsi = elFin.Rse
                Else
                    mParSup.Rsi = elFin.RsiV
                    mParInf.Rsi = elFin.RsiV
                End If
        End Select
        ' U is recomputed on both walls even when no resistance changed, so callers can use this
        ' to refresh U.
        mParSup.CalcU()
        mParInf.CalcU()
    End Sub
    ''' <summary>
    ''' After the base setter, N is resynced to the new layer count. For types 1 and 4 the upper
    ''' wall becomes the same object, so later edits to either wall apply to both.
    ''' </summary>
    Public Overrides Property ParInf() As ClsPareteIris
        Get
            Return MyBase.ParInf
        End Get
        Set(ByVal Value As ClsPareteIris)
            MyBase.ParInf = Value
            nodo.N = mParInf.materiali.Count
            If mTipo = 1 Or mTipo = 4 Then
                mParSup = mParInf
                RiempiNodo()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fills the square block of cells under the shared layers with mat(i, j) = clone of layer
    ''' min(i, j). With layers A, B, C, the rows are A A A / A B B / A B C. It reads only mParInf,
    ''' so it relies on both walls being the same object. Extra rows and columns are left untouched.
    ''' </summary>
    Private Sub RiempiNodo()
        nodo.N = mParInf.materiali.Count
        nodo.M = mParSup.materiali.Count
        For i As Integer = 0 To mParInf.materiali.Count - 1
            For j As Integer = 0 To i
                nodo.mat(i, j) = mParInf.materiali(j).Clone
            Next
            For j As Integer = i + 1 To mParInf.materiali.Count - 1
                nodo.mat(i, j) = mParInf.materiali(i).Clone
            Next
        Next
    End Sub

    ''' <summary>
    ''' Mirrors the ParInf setter. M is resynced, and types 1 and 4 alias the walls and rebuild the
    ''' grid.
    ''' </summary>
    Public Overrides Property ParSup() As ClsPareteIris
        Get
            Return MyBase.ParSup
        End Get
        Set(ByVal Value As ClsPareteIris)
            MyBase.ParSup = Value
            nodo.M = mParSup.materiali.Count
            If mTipo = 1 Or mTipo = 4 Then
                mParInf = mParSup
                RiempiNodo()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Both wall totals must be current before DimPonte or CalcDelta reads Spess.
    ''' </summary>
    Public Overrides Sub CalcSpess()
        mParInf.CalcTot()
        mParSup.CalcTot()
    End Sub

    ''' <summary>
    ''' The base runs first. Here, upper-wall layers get nY/deltaY, and extra columns and rows get
    ''' nX/deltaX and nY/deltaY, each in proportion to its share of the related wall's total
    ''' thickness.
    ''' </summary>
    Protected Overrides Sub CalcDelta()
        Dim i, j As Integer
        Dim nx As Integer
        MyBase.CalcDelta()
        '*******************************************************************************
        'pareti verticali
        '*******************************************************************************
        For j = 0 To nodo.M - 1 'le lunghezze (spessori) che sono dichiarate 0 o negative sono estensibili
            'All'interno di nx viene messo il numero di suddivisioni effettive in cui vengono suddivisi gli spessori
            'pareti
            If mParSup.materiali(j).Spess > 0 Then
                ' The Double result is rounded to an Integer on assignment. For example, mNfix =
                ' 10 and a layer of 0.25 in a 0.4 total gives 6.25, so nx = 6 and deltaY = 0.25 /
                ' 6. Thin layers are clamped to at least one cell.
                nx = mNfix * mParSup.materiali(j).Spess / mParSup.Spess
                If nx < 1 Then
                    nx = 1
                End If
                mParSup.materiali(j).nY = nx
                mParSup.materiali(j).deltaY = mParSup.materiali(j).Spess / nx
            ElseIf j = 0 Then
                mParSup.materiali(j).nY = 0
                mParSup.materiali(j).deltaY = mParSup.materiali(j).Spess / nx
            End If
        Next
        '*******************************************************************************
        'pareti orizzontali
        '*******************************************************************************
        For i = nodo.N To nodo.N + nodo.Nadd - 1
            ' The thickness of an extra column is read from its row-0 cell and scaled against the
            ' lower wall's total.
            If nodo.mat(0, i).Spess > 0 Then
                nx = mNfix * nodo.mat(0, i).Spess / mParInf.Spess
                If nx < 1 Then
                    nx = 1
                End If
                nodo.mat(0, i).nX = nx
                nodo.mat(0, i).deltaX = nodo.mat(0, i).Spess / nx
            End If
        Next
        ' The thickness of an extra row is read from its column-0 cell and scaled against the
        ' upper wall's total.
        For j = nodo.M To nodo.M + nodo.Madd - 1
            If nodo.mat(j, 0).Spess > 0 Then
                nx = mNfix * nodo.mat(j, 0).Spess / mParSup.Spess
                If nx < 1 Then
                    nx = 1
                End If
                nodo.mat(j, 0).nY = nx
                nodo.mat(j, 0).deltaY = nodo.mat(j, 0).Spess / nx
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes cell widths and heights into elFin.deltaX/deltaY, which are 1-based. Each strip
    ''' contributes nX or nY consecutive entries of its own delta. The order of strips here has to
    ''' match the order in which DefLambda walks the cells.
    ''' </summary>
    Protected Overrides Sub DefDeltaElFin()
        Dim i, j As Integer
        Dim inizio As Integer
        ' j starts at 0, so the first entry written is index 1. With lower layers of nX 3 and 2,
        ' entries 1 to 3 and 4 to 5 are filled, and the extra columns continue from 6.
        For i = 0 To mParInf.materiali.Count - 1
            inizio = j + 1
            j += mParInf.materiali(i).nX
            For k As Integer = inizio To j
                elFin.deltaX(k) = mParInf.materiali(i).deltaX
            Next
        Next
        '*******************************************************************************
        ' nodo
        '*******************************************************************************
        For ii As Integer = nodo.N To nodo.N + nodo.Nadd - 1
            inizio = j + 1
            j += nodo.mat(0, ii).nX
            For k As Integer = inizio To j
                elFin.deltaX(k) = nodo.mat(0, ii).deltaX
            Next
        Next
        '*******************************************************************************
        'parete sup
        '*******************************************************************************
        elFin.MeshGeom(5, mNfix, mParSup.Lungh, elFin.deltaX, elFin.N(0) + elFin.N(1) + elFin.N(2) - mNfix, False)
        ' The call above starts deltaX at N(0)+N(1)+N(2)-mNfix, which is the count of entries
        ' already written, since Ridim sums the same nX values. This call fills deltaY from offset
        ' 0, and the loops below continue after its mNfix entries.
        elFin.MeshGeom(5, mNfix, mParInf.Lungh, elFin.deltaY, 0, True)
        '----------------------------------------------------------------------------------------------
        'nodo
        '----------------------------------------------------------------------------------------------
        j = mNfix
        For i = nodo.M + nodo.Madd - 1 To nodo.M Step -1

            inizio = j + 1
            j += nodo.mat(i, 0).nY
            For k As Integer = inizio To j
                elFin.deltaY(k) = nodo.mat(i, 0).deltaY
            Next
        Next
        '----------------------------------------------------------------------------------------------
        'parete sup
        '----------------------------------------------------------------------------------------------
        For i = mParSup.materiali.Count - 1 To 0 Step -1

            ' Upper-wall layers come last, also in reverse order, so deltaY runs from the outer
            ' band through the extra rows to the first upper layer.
            inizio = j + 1
            j += mParSup.materiali(i).nY
            For k As Integer = inizio To j
                elFin.deltaY(k) = mParSup.materiali(i).deltaY
            Next
        Next
    End Sub


    ''' <summary>
    ''' Assigns lambda and mu1 = 1/Mu to each cell, in the same row order as deltaY: mNfix outer
    ''' rows, then extra rows in reverse, then upper layers in reverse. indEf is raised before each
    ''' write, so cell numbering starts at 1.
    ''' </summary>
    Protected Overrides Sub DefLambda()
        Dim i, j As Integer 'indici per le dimensioni del quadrato
        Dim indEf As Integer 'indice di tutti gli elementi finiti
        Dim k As Integer
        ' Each of the mNfix rows holds only the lower-wall layers whose Lambda is positive. Layers
        ' with Lambda ≤ 0 add no cells to these rows.
        For i = 1 To mNfix 'mantello esterno
            k = 0
            For ii As Integer = 0 To mParInf.materiali.Count - 1
                If mParInf.materiali(ii).Lambda > 0 Then
                    j = k + 1
                    k = k + mParInf.materiali(ii).nX
                    For kk As Integer = j To k
                        indEf += 1
                        elFin.lambda(indEf) = mParInf.materiali(ii).Lambda
                        elFin.mu1(indEf) = 1 / mParInf.materiali(ii).Mu
                    Next
                End If
            Next
        Next
        '************************************************************************************************
        'Strutture ad L
        '************************************************************************************************

        For nn As Integer = nodo.Madd - 1 To 0 Step -1
            ' i goes on from mNfix + 1, where the first loop left it, and only the span j..i
            ' matters. VB evaluates For bounds once, so reusing j inside as a column counter does
            ' not change how many rows run.
            j = i + 1
            i = i + nodo.mat(nodo.M + nn, 0).nY
            For kk As Integer = j To i
                k = 0
                'strati paralleli alla parete inferiore
                For ii As Integer = 0 To mParInf.materiali.Count - 1
                    ' The lower layer's own Lambda decides whether its columns exist, but the
                    ' value written comes from this extra row's cell.
                    If mParInf.materiali(ii).Lambda > 0 Then
                        j = k + 1
                        k = k + mParInf.materiali(ii).nX
                        For kkk As Integer = j To k
                            indEf += 1
                            elFin.lambda(indEf) = nodo.mat(nodo.M + nn, ii).Lambda
                            elFin.mu1(indEf) = 1 / nodo.mat(nodo.M + nn, ii).Mu
                        Next
                    End If
                Next
                'strati paralleli alla parete orizzontale
                For ik As Integer = 0 To nodo.Nadd - 1
                    ' For extra columns, the cell in this extra row decides inclusion, while the
                    ' width comes from the row-0 cell of that column.
                    If nodo.mat(nodo.M + nn, nodo.N + ik).Lambda > 0 Then
                        j = k + 1
                        k = k + nodo.mat(0, nodo.N + ik).nX
                        For kkk As Integer = j To k
                            indEf += 1
                            elFin.lambda(indEf) = nodo.mat(nodo.M + nn, nodo.N + ik).Lambda
                            elFin.mu1(indEf) = 1 / nodo.mat(nodo.M + nn, nodo.N + ik).Mu
                        Next
                    End If
                Next
            Next
        Next
        '************************************************************************************************
        'Parete verticale
        '************************************************************************************************
        For ii As Integer = mParSup.materiali.Count - 1 To 0 Step -1
            ' Rows of the upper wall span the full width: every lower-layer column and every extra
            ' column without any Lambda check, then mNfix cells of the upper layer itself. This
            ' gives N(0)+N(1)+N(2) cells per row.
            j = i + 1
            i = i + mParSup.materiali(ii).nY
            For jj As Integer = j To i
                k = 0
                'strati paralleli alla parete inferiore
                For ll As Integer = 0 To mParInf.materiali.Count - 1
                    ' No Lambda filter here, unlike the lower-wall and extra rows above.
                    j = k + 1
                    k = k + mParInf.materiali(ll).nX
                    For kkk As Integer = j To k
                        indEf += 1
                        elFin.lambda(indEf) = nodo.mat(ii, ll).Lambda
                        elFin.mu1(indEf) = 1 / nodo.mat(ii, ll).Mu
                    Next
                Next
                'strati paralleli alla parete orizzontale
                For kk As Integer = nodo.N To nodo.N + nodo.Nadd - 1
                    j = k + 1
                    k = k + nodo.mat(0, kk).nX
                    For kkk As Integer = j To k
                        indEf += 1
                        elFin.lambda(indEf) = nodo.mat(ii, kk).Lambda
                        elFin.mu1(indEf) = 1 / nodo.mat(ii, kk).Mu
                    Next
                Next
                ' The trailing mNfix cells carry the upper layer's own material.
                j = k + 1
                k = k + mNfix
                For kkk As Integer = j To k
                    indEf += 1
                    elFin.lambda(indEf) = mParSup.materiali(ii).Lambda
                    elFin.mu1(indEf) = 1 / mParSup.materiali(ii).Mu
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Overall size of the junction is computed from current wall totals. Each extent is one wall's
    ''' thickness plus the other wall's length plus the thicknesses of the extra strips. If any step
    ''' throws, the sums reached so far are returned.
    ''' </summary>
    Public Overrides Function DimPonte() As Double()
        Dim d1, d2 As Double
        CalcSpess()
        Try
            'spesso nodo
            d2 = mParSup.Spess + mParInf.Lungh
            For i As Integer = 0 To nodo.Madd - 1
                d2 += nodo.mat(nodo.M + i, 0).Spess
            Next
            d1 = mParInf.Spess + mParSup.Lungh
            For j As Integer = 0 To nodo.Nadd - 1
                d1 += nodo.mat(0, nodo.N + j).Spess
            Next
        Catch ex As Exception
        End Try
        ' The first element is the extent built from the upper wall's thickness and the extra
        ' rows. The second is built from the lower wall's thickness and the extra columns.
        Return {d2, d1}
    End Function

    ''' <summary>
    ''' Splits the layer or strip at the given grid position into two equal halves. The Case order
    ''' matters: a lower-layer column goes first, then an extra column, then the upper-wall column.
    ''' Other values of indOrizz change nothing.
    ''' </summary>
    Public Overrides Sub DivStrato(ByVal indOrizz As Integer, ByVal indVert As Integer)
        Select Case indOrizz
            Case 0 To nodo.N - 1
                If indVert = nodo.M + nodo.Madd Then 'parte dalla parete inferiore
                    ' The half-thick clone is inserted before the original, so both halves have
                    ' equal thickness and separate objects. For example, 0.3 becomes 0.15 + 0.15.
                    Dim m As ClsMateriale = mParInf.materiali(indOrizz).Clone
                    m.Spess = 0.5 * m.Spess
                    mParInf.materiali(indOrizz).Spess = m.Spess
                    mParInf.materiali.Insert(indOrizz, m)
                    nodo.N += 1
                    'aggiorna nodo
                    For j As Integer = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                        ' Columns indOrizz+1 to the new N-1 each take a clone of the column to
                        ' their left. The split layer's column therefore appears twice, and the
                        ' rows covered include the Madd1 count.
                        For k As Integer = nodo.N - 1 To indOrizz + 1 Step -1
                            nodo.mat(j, k) = nodo.mat(j, k - 1).Clone
                        Next
                    Next
                    ' For types 1 and 4 the Insert already grew the shared upper wall too, so the
                    ' rows are shifted the same way to keep the grid square.
                    If mTipo = 1 Or mTipo = 4 Then
                        nodo.M += 1
                        For i As Integer = nodo.M - 1 To indOrizz + 1 Step -1
                            For k As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                nodo.mat(i, k) = nodo.mat(i - 1, k).Clone
                            Next
                        Next
                    End If
                Else
                    ' Splitting an extra row halves only its column-0 cell, because CalcDelta
                    ' reads the row thickness from there.
                    nodo.Madd += 1
                    nodo.mat(indVert, 0).Spess = 0.5 * nodo.mat(indVert, 0).Spess
                    ' Each row takes a clone of the one before it, so after the split rows indVert
                    ' and indVert + 1 both have the halved thickness, each in objects of its own.
                    For j As Integer = nodo.M + nodo.Madd - 1 To indVert + 1 Step -1
                        For i As Integer = 0 To nodo.N + nodo.Nadd - 1
                            nodo.mat(j, i) = nodo.mat(j - 1, i).Clone
                        Next
                    Next


                End If

            ' Splitting an extra column halves only its row-0 cell, the cell that holds the column
            ' thickness.
            Case nodo.N To nodo.N + nodo.Nadd - 1
                nodo.Nadd += 1
                nodo.mat(0, indOrizz).Spess = 0.5 * nodo.mat(0, indOrizz).Spess

                ' Each column takes a clone of the one before it, so the split column and its copy
                ' keep material objects of their own.
                For j As Integer = nodo.N + nodo.Nadd - 1 To indOrizz + 1 Step -1
                    For i As Integer = 0 To nodo.M + nodo.Madd - 1
                        nodo.mat(i, j) = nodo.mat(i, j - 1).Clone
                    Next
                Next

            ' The upper-wall column splits the upper layer at indVert. The halves are inserted as
            ' for the lower wall, and the grid rows are shifted down.
            Case nodo.N + nodo.Nadd
                Dim m As ClsMateriale = mParSup.materiali(indVert).Clone
                m.Spess = 0.5 * m.Spess
                mParSup.materiali(indVert).Spess = m.Spess
                mParSup.materiali.Insert(indVert, m)
                nodo.M += 1
                'aggiorna nodo
                For j As Integer = nodo.M - 1 To indVert + 1 Step -1
                    For k As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                        nodo.mat(j, k) = nodo.mat(j - 1, k).Clone
                    Next
                Next
                ' For types 1 and 4 the shared lower wall also grew, so the columns are shifted to
                ' match.
                If mTipo = 1 Or mTipo = 4 Then
                    nodo.N += 1
                    For j As Integer = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                        For k As Integer = nodo.N - 1 To indVert + 1 Step -1
                            nodo.mat(j, k) = nodo.mat(j, k - 1).Clone
                        Next
                    Next
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Returns True unless an insulating layer or cell with Lambda &gt; 0 is found in the checked
    ''' range. Any bStrutt other than 0, 2 or 3 always returns True.
    ''' </summary>
    Public Overrides Function Best(ByVal bStrutt As Byte, ByVal bDir As Integer, ByVal index As Integer) As Boolean
        Best = True
        Select Case bStrutt
            Case 0
                'Se sono cordoli non deve più inserire isolante
                For i As Integer = mParInf.materiali.Count - 1 To index + 1 Step -1
                    ' Only layers after index are checked, from the last one back.
                    If mParInf.materiali(i).Lambda > 0 Then
                        Return False
                    End If
                Next
            Case 2
                'Se ci sono cordoli a metà su una struttura ad L, non più isolante nell'ala superiore
                For i As Integer = mParInf.materiali.Count - 1 To index + 1 Step -1
                    ' Fixed rows M+2 to M+4 are read whatever Madd is, so these positions must
                    ' exist in nodo.mat.
                    If nodo.mat(nodo.M + 2, i).Lambda > 0 Or nodo.mat(nodo.M + 3, i).Lambda > 0 Or nodo.mat(nodo.M + 4, i).Lambda > 0 Then
                        Return False
                    End If
                Next
            Case 3
                'Se ci sono cordoli a metà su una struttura a T superiore, non più isolante nel tratto verticale
                If bDir = -1 Then
                    ' bDir = -1 scans upper layers after index, and any other direction scans
                    ' those before index. Both read the fixed columns N+2 to N+4.
                    For i As Integer = mParSup.materiali.Count - 1 To index + 1 Step -1
                        If nodo.mat(i, nodo.N + 4).Lambda > 0 Or nodo.mat(i, nodo.N + 3).Lambda > 0 Or nodo.mat(i, nodo.N + 2).Lambda > 0 Then
                            Return False
                        End If
                    Next
                Else
                    For i As Integer = 0 To index - 1
                        If nodo.mat(i, nodo.N + 4).Lambda > 0 Or nodo.mat(i, nodo.N + 3).Lambda > 0 Or nodo.mat(i, nodo.N + 2).Lambda > 0 Then
                            Return False
                        End If
                    Next
                End If
        End Select

    End Function

    ''' <summary>
    ''' Removes a layer, strip or cell after the user confirms. The thickness cells in row 0 and
    ''' column 0 are kept in place when the grid is shifted.
    ''' </summary>
    Public Overrides Sub ElimStrato(ByVal indOrizz As Integer, ByVal indVert As Integer)
        Select Case indVert
            Case 0 To nodo.M - 1 'è uno strato verticale
                If indOrizz = nodo.N + nodo.Nadd Then 'è a contatto con parete orizz.
                    ' Any answer other than No goes ahead.
                    If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.No Then
                        ' A single remaining layer is blanked instead of removed, so the wall
                        ' always keeps at least one layer.
                        If nodo.M = 1 Then
                            mParSup.materiali(0).Lambda = 0
                            mParSup.materiali(0).cat = ""
                        Else
                            mParSup.materiali.RemoveAt(indVert)
                            'scala strati
                            For i As Integer = indVert + 1 To nodo.M + nodo.Madd - 1
                                For j As Integer = 0 To nodo.N + nodo.Nadd - 1
                                    ' When row 1 moves into row 0, row 0 keeps its old Spess
                                    ' values, because the extra-column thicknesses are read from
                                    ' row 0.
                                    If i = 1 Then
                                        Dim spess As Double = nodo.mat(i - 1, j).Spess
                                        nodo.mat(i - 1, j) = nodo.mat(i, j).Clone
                                        nodo.mat(i - 1, j).Spess = spess
                                    Else
                                        nodo.mat(i - 1, j) = nodo.mat(i, j).Clone
                                    End If

                                Next
                            Next
                            nodo.M -= 1
                            ' For types 1 and 4, RemoveAt has already shortened the shared lower
                            ' wall, so the columns are shifted the same way.
                            If mTipo = 1 Or mTipo = 4 Then
                                'scala strati
                                For i As Integer = 0 To nodo.M + nodo.Madd - 1
                                    For j As Integer = indVert + 1 To nodo.N + nodo.Nadd - 1
                                        ' Column 0 keeps its old Spess when column 1 moves over
                                        ' it, because the extra-row thicknesses are read from
                                        ' column 0.
                                        If j = 1 Then
                                            Dim spess As Double = nodo.mat(i, j - 1).Spess
                                            nodo.mat(i, j - 1) = nodo.mat(i, j).Clone
                                            nodo.mat(i, j - 1).Spess = spess
                                        Else
                                            nodo.mat(i, j - 1) = nodo.mat(i, j).Clone
                                        End If

                                    Next
                                Next
                                nodo.N -= 1

                            End If
                        End If
                    End If
                Else
                    If MessageBox.Show("Eliminare  l'intera colonna?", "Elimina", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.No Then
                        ' With one extra column left, its thickness is set to 0 instead of
                        ' removing it. The Nadd = 1 structure stays.
                        If nodo.Nadd = 1 Then
                            nodo.mat(0, indOrizz).Spess = 0
                        Else
                            For i As Integer = indOrizz To nodo.N + nodo.Nadd - 2
                                For j As Integer = 0 To nodo.M + nodo.Madd - 1
                                    nodo.mat(j, i) = nodo.mat(j, i + 1).Clone
                                Next
                            Next
                            nodo.Nadd -= 1
                        End If

                    End If

                End If
            Case nodo.M To nodo.M + nodo.Madd - 1 'è un mtrl del nodo
                If indOrizz < nodo.N Then
                    If MessageBox.Show("Eliminare  l'intera riga?", "Elimina", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.No Then
                        ' Likewise, the last extra row is kept and given zero thickness in its
                        ' column-0 cell.
                        If nodo.Madd = 1 Then
                            nodo.mat(nodo.M, 0).Spess = 0
                        Else
                            For i As Integer = indVert To nodo.M + nodo.Madd - 2
                                For j As Integer = 0 To nodo.N + nodo.Nadd - 1
                                    nodo.mat(i, j) = nodo.mat(i + 1, j).Clone
                                Next
                            Next
                            nodo.Madd -= 1
                        End If
                    End If
                Else
                    If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.No Then
                        ' A single cell in an extra row outside the lower-layer columns is cleared
                        ' in place, without shifting.
                        nodo.mat(indVert, indOrizz).Annulla()
                    End If
                End If

            Case nodo.M + nodo.Madd 'è a contatto con la parete inferiore
                If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.No Then
                    ' Mirrors the upper-wall case: the last lower layer is blanked, and otherwise
                    ' the columns shift left, keeping column 0's thickness.
                    If nodo.N = 1 Then
                        mParInf.materiali(0).Lambda = 0
                        mParInf.materiali(0).cat = ""
                    Else
                        mParInf.materiali.RemoveAt(indOrizz)
                        'scala strati
                        For i As Integer = 0 To nodo.M + nodo.Madd - 1
                            For j As Integer = indOrizz + 1 To nodo.N + nodo.Nadd - 1
                                ' This is the same column-0 thickness rule as above.
                                If j = 1 Then
                                    Dim spess As Double = nodo.mat(i, j - 1).Spess
                                    nodo.mat(i, j - 1) = nodo.mat(i, j).Clone
                                    nodo.mat(i, j - 1).Spess = spess
                                Else
                                    nodo.mat(i, j - 1) = nodo.mat(i, j).Clone
                                End If

                            Next
                        Next
                        nodo.N -= 1
                        If mTipo = 1 Or mTipo = 4 Then
                            'scala strati
                            For i As Integer = indOrizz + 1 To nodo.M + nodo.Madd - 1
                                For j As Integer = 0 To nodo.N + nodo.Nadd - 1
                                    If i = 1 Then
                                        Dim spess As Double = nodo.mat(i - 1, j).Spess
                                        nodo.mat(i - 1, j) = nodo.mat(i, j).Clone
                                        nodo.mat(i - 1, j).Spess = spess
                                    Else
                                        nodo.mat(i - 1, j) = nodo.mat(i, j).Clone
                                    End If

                                Next
                            Next
                            nodo.M -= 1
                        End If
                    End If
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Computes the block sizes of the mesh. N(0) counts the lower-layer cells. N(1) and N(2) split
    ''' the extra columns by whether their cell in the first extra row has nonzero Lambda, and N(2)
    ''' also holds mNfix. M(0), M(1) and M(2) are built likewise. For example, mNfix 20, lower nX 15
    ''' and 5, and one Lambda-0 extra column with nX 4 give N = {20, 0, 24}.
    ''' </summary>
    Protected Overrides Sub Ridim()
        ReDim elFin.N(2)
        ReDim elFin.M(2)
        elFin.N(0) = 0
        For i As Integer = 0 To mParInf.materiali.Count - 1
            elFin.N(0) += mParInf.materiali(i).nX
        Next
        elFin.N(1) = 0
        elFin.N(2) = mNfix
        For i As Integer = 0 To nodo.Nadd - 1
            ' The test reads row M, the first extra row, for every extra column.
            If nodo.mat(nodo.M, nodo.N + i).Lambda = 0 Then
                elFin.N(2) += nodo.mat(0, nodo.N + i).nX
            Else
                elFin.N(1) += nodo.mat(0, nodo.N + i).nX
            End If
        Next
        elFin.M(0) = mNfix
        elFin.M(1) = 0
        For i As Integer = 0 To nodo.Madd - 1
            ' The test reads column N, the first extra column, for every extra row.
            If nodo.mat(nodo.M + i, nodo.N).Lambda = 0 Then
                elFin.M(0) += nodo.mat(nodo.M + i, 0).nY
            Else
                elFin.M(1) += nodo.mat(nodo.M + i, 0).nY
            End If
        Next
        elFin.M(2) = 0
        For i As Integer = 0 To mParSup.materiali.Count - 1
            elFin.M(2) += mParSup.materiali(i).nY
        Next
        elFin.Ridim()
    End Sub

    ''' <summary>
    ''' Returns {code, column, row}, with all three set to -1 when nothing is wrong. Code 0 means
    ''' equal temperatures, and codes 1 and 2 mean an empty lower or upper wall. Otherwise the first
    ''' layer or cell with thickness but zero Lambda is reported through its position. The checks
    ''' run in a fixed order and stop at the first hit.
    ''' </summary>
    Public Overrides Function ValidaMat() As Integer()
        'se sia le temperature esterna che interna sono uguali viene invalidato il layer
        Dim i As Integer
        Dim Appo(2) As Integer
        Appo(0) = -1
        Appo(1) = -1
        Appo(2) = -1
        ' This test comes before the layer tests, so equal temperatures hide every other problem.
        If cli.Temper(0) = cli.Temper(1) Then
            Appo(0) = 0
            Return Appo
        End If
        If mParInf.materiali.Count = 0 Then
            Appo(0) = 1
            Return Appo
        End If
        If mParSup.materiali.Count = 0 Then
            Appo(0) = 2
            Return Appo
        End If

        'la parete inferiore deve avere strati non nulli
        For Each m As ClsMateriale In mParInf.materiali
            ' A lower layer is reported with its index as the column and upper count + 2 as the
            ' row. i starts at the Integer default of 0.
            If m.Spess > 0 AndAlso m.Lambda = 0 Then
                Appo(1) = i
                Appo(2) = mParSup.materiali.Count + 2
                Return Appo
            End If
            i += 1
        Next
        i = 0

        For Each m As ClsMateriale In mParSup.materiali
            If m.Spess > 0 AndAlso m.Lambda = 0 Then
                Appo(1) = mParInf.materiali.Count + 2
                Appo(2) = i
                Return Appo
            End If
            i += 1
        Next
        ' Grid cells are checked only where both the upper layer and the lower layer have positive
        ' thickness.
        For j As Integer = 0 To mParSup.materiali.Count - 1
            If mParSup.materiali(j).Spess > 0 Then
                For ii As Integer = 0 To mParInf.materiali.Count - 1
                    If mParInf.materiali(ii).Spess > 0 Then
                        If nodo.mat(j, ii).Lambda = 0 Then
                            Appo(1) = ii
                            Appo(2) = j
                            Return Appo
                        End If
                    End If
                Next
            End If
        Next
        ' Extra rows with positive thickness are checked against each lower layer that has
        ' thickness.
        For j As Integer = nodo.M To nodo.M + nodo.Madd - 1
            If nodo.mat(j, 0).Spess > 0 Then
                For ii As Integer = 0 To mParInf.materiali.Count - 1
                    If mParInf.materiali(ii).Spess > 0 Then
                        If nodo.mat(j, ii).Lambda = 0 Then
                            Appo(1) = ii
                            Appo(2) = j
                            Return Appo
                        End If
                    End If
                Next
            End If
        Next
        ' Extra columns with positive thickness are checked against each upper layer. The position
        ' is reported as column j, row ii.
        For j As Integer = nodo.N To nodo.N + nodo.Nadd - 1
            If nodo.mat(0, j).Spess > 0 Then
                For ii As Integer = 0 To mParSup.materiali.Count - 1
                    If mParSup.materiali(ii).Spess > 0 Then
                        If nodo.mat(ii, j).Lambda = 0 Then
                            Appo(1) = j
                            Appo(2) = ii
                            Return Appo
                        End If
                    End If
                Next
            End If
        Next
        Return Appo
    End Function

    ''' <summary>
    ''' Starts with one 0.3 layer per wall and one extra row and one extra column, giving Madd =
    ''' Nadd = 1.
    ''' </summary>
    Public Sub New(ByVal ti As Integer)
        MyBase.New("C", ti)
        elFin = New ClsElFinC
        Dim m1 As New ClsMateriale
        m1.Spess = 0.3
        mParInf.materiali.Add(m1)
        m1 = New ClsMateriale
        m1.Spess = 0.3
        mParSup.materiali.Add(m1)

        nodo.M = 1
        nodo.N = 1
        nodo.Madd = 1
        nodo.Nadd = 1
        Select Case Tipo
            ' Aliasing drops the upper wall's own new layer, so both walls share the one lower
            ' layer.
            Case 1, 4
                mParSup = mParInf
                nodo.mat(0, 0).Lambda = mParInf.materiali(0).Lambda
            Case 3, 6
                ' For types 3 and 6 the extra row and column get thickness 0.1 through their
                ' thickness cells.
                nodo.mat(nodo.M, 0).Spess = 0.1
                nodo.mat(0, nodo.N).Spess = 0.1
        End Select
        ' Sets the boundary data per side. Through DefRs, a Bint value of 0 selects Rse for that
        ' side and any other value selects RsiV.
        If Tipo > 3 Then
            cli.Bint(0) = 2
            cli.Temper(0) = 20
            cli(0) = 0.65
            cli.Bint(1) = 0
            cli.Temper(1) = -5
            cli(1) = 0.9
        Else
            cli.Bint(0) = 0
            cli.Bint(1) = 2

        End If
    End Sub

    ''' <summary>
    ''' Returns a clone, so changing the result leaves the model unchanged, and SetMat is needed to
    ''' store a change. Positions outside the mapped regions get a new, blank material.
    ''' </summary>
    Protected Overrides Function GetMat(ByVal indX As Integer, ByVal indY As Integer) As ClsMateriale
        Dim m As New ClsMateriale
        Select Case indY
            Case 0 To nodo.M - 1
                Select Case indX
                    Case 0 To nodo.N + nodo.Nadd - 1
                        m = nodo.mat(indY, indX).Clone
                    Case nodo.N + nodo.Nadd
                        m = mParSup.materiali(indY).Clone
                End Select
            Case nodo.M To nodo.M + nodo.Madd - 1
                If indX <= nodo.N + nodo.Nadd - 1 Then m = nodo.mat(indY, indX).Clone
            ' On the lower-wall row, only columns of lower layers map to a material.
            Case nodo.M + nodo.Madd
                If indX < nodo.N Then
                    m = mParInf.materiali(indX).Clone
                End If
        End Select
        Return m
    End Function

    ''' <summary>
    ''' Stores a clone of mtr at a grid position using the same mapping as GetMat, then refreshes
    ''' the wall totals.
    ''' </summary>
    Protected Overrides Sub SetMat(ByVal indX As Integer, ByVal indY As Integer, ByRef mtr As ClsMateriale)
        Dim spess As Double
        Select Case indY
            Case 0 To nodo.M - 1
                Select Case indX
                    Case 0 To nodo.N + nodo.Nadd - 1
                        spess = nodo.mat(indY, indX).Spess
                        nodo.mat(indY, indX) = mtr.Clone
                        ' An existing positive thickness is kept, so choosing a material does not
                        ' change the geometry. For example, an old 0.3 cell given a 0.1 material
                        ' stays 0.3, while a cell of thickness 0 takes mtr's value.
                        If spess > 0 Then
                            nodo.mat(indY, indX).Spess = spess
                        End If
                    Case nodo.N + nodo.Nadd
                        spess = mParSup.materiali(indY).Spess
                        mParSup.materiali(indY) = mtr.Clone
                        If spess > 0 Then
                            mParSup.materiali(indY).Spess = spess
                        End If
                End Select
            Case nodo.M To nodo.M + nodo.Madd - 1
                If indX <= nodo.N + nodo.Nadd - 1 Then
                    spess = nodo.mat(indY, indX).Spess
                    nodo.mat(indY, indX) = mtr.Clone
                    If spess > 0 Then
                        nodo.mat(indY, indX).Spess = spess
                    End If
                End If
            Case nodo.M + nodo.Madd
                If indX < nodo.N Then
                    spess = mParInf.materiali(indX).Spess
                    mParInf.materiali(indX) = mtr.Clone
                    If spess > 0 Then
                        mParInf.materiali(indX).Spess = spess
                    End If
                End If
        End Select
        mParInf.CalcTot()
        mParSup.CalcTot()
        ' For types 1 and 4 the square block is rebuilt from the shared layers, which overwrites
        ' any direct edit inside it.
        If mTipo = 1 Or mTipo = 4 Then
            RiempiNodo()
        End If
    End Sub

End Class
