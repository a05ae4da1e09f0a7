' Builds and checks a two-dimensional layer layout made of a vertical wall (mSolDx), a lower wall
' and an upper wall, then turns it into finite-element input for ClsElFinBW2. The editing methods
' GetMat, SetMat, DivStrato, ElimStrato and ValidaMat all address cells through the same indX/indY
' numbering, and SetMat refreshes the wall U values through CalcSpess. CalcDelta sets each layer's
' nX/nY subdivisions from mNfix. Ridim reads those counts to size the band arrays M() and N().
' DefDeltaElFin reads N() from Ridim, and with DefLambda fills deltaX, deltaY, lambda and mu1 in
' matching row order. DefRs picks surface resistances from the cli flags and temperatures and
' recomputes every U.
Option Strict Off
Option Explicit On

Imports it.zenvozo.base


''' <summary>
''' Grid layout used throughout: nodo.mat(r, c) rows 0..M-1 pair with mSolDx.materiali(r), rows
''' M..M+Madd-1 are the lower wall and rows M+Madd..M+Madd+Madd1-1 the upper wall; columns
''' N..N+Nadd-1 are the slab columns and N+Nadd..N+Nadd+Nadd1-1 the fuori spessore columns. Column
''' widths live in row 0 (mat(0, c).Spess) and added-row thicknesses in column 0 (mat(r, 0).Spess
''' for r &gt;= M), which is why the shifting code keeps those Spess values.
''' </summary>
Public Class ClsPonteBW2
    Inherits ClsPonte

    ''' <summary>
    ''' Imposta le resistenze terminali interne/esterne
    ''' </summary>
    ''' <param name="Index">0=soffitto, 1=lato sx, 2=lato dx</param>
    Public Overrides Sub DefRs(ByVal Index As Integer)
        '----
        '   Imposta le resistenze terminali interne/esterne
        '   Index = 0 -> soffitto
        '           1 -> lato sx
        '           2 -> lato dx
        '----
        Select Case Index
            Case 0 'parete soffitto
                ' cli.Bint holds integers (the constructor stores 0, 2, 2 and -1) tested as
                ' Boolean under Option Strict Off, so any nonzero value, 2 or -1 included, selects
                ' the RsiV/RsiO resistances instead of elFin.Rse.
                If cli.Bint(0) Then
                    mParSup.Rse = elFin.RsiV
                    mParInf.Rse = elFin.RsiV
                Else
                    mParSup.Rse = elFin.Rse
                    mParInf.Rse = elFin.Rse
                End If
            Case 1 'parete sx
                If cli.Bint(1) Then
                    ' Strict comparison: equal temperatures give RsiOa for mSolDx.Rsi.
                    If cli.Temper(2) > cli.Temper(1) Then
                        mSolDx.Rsi = elFin.RsiOb
                    Else
                        mSolDx.Rsi = elFin.RsiOa
                    End If

                    mParInf.Rsi = elFin.RsiV
                Else
                    mSolDx.Rsi = elFin.Rse
                    mParInf.Rsi = elFin.Rse
                End If
            Case 2 'parete dx
                If cli.Bint(2) Then
                    ' Here the test is >=, so equal temperatures give RsiOb for mSolDx.Rse.
                    If cli.Temper(2) >= cli.Temper(1) Then
                        mSolDx.Rse = elFin.RsiOb
                    Else
                        mSolDx.Rse = elFin.RsiOa
                    End If
                    mParSup.Rsi = elFin.RsiV
                Else
                    mSolDx.Rse = elFin.Rse
                    mParSup.Rsi = elFin.Rse
                End If
        End Select
        ' All three U values are recomputed whatever Index was, so each call refreshes every wall
        ' even though only one side's resistances changed.
        mParSup.CalcU()
        mParInf.CalcU()
        mSolDx.CalcU()
    End Sub

    ''' <summary>
    ''' Overwrites mParInf.U and mParSup.U with a series resistance: Rse + RsiV plus Spess/Lambda of
    ''' each slab column that has material in the last wall row with nonzero thickness. Example: Rse
    ''' + RsiV = 0.17 and one column 0.3 wide with Lambda 1.5 adds 0.2, so Rs = 0.37 and U ≈ 2.70.
    ''' </summary>
    Public Overrides Sub CalcSpess()
        Dim Rs As Double
        Dim B As Integer
        Dim I As Integer

        mSolDx.CalcTot()
        ' mSolDx.Spess, a Double, is tested as a Boolean, so nothing past CalcTot runs while
        ' mSolDx has zero thickness.
        If mSolDx.Spess Then
            Rs = elFin.Rse + elFin.RsiV
            ' Scan lower rows from the last one (B = Madd-1) back to the first, stopping at the
            ' first with nonzero thickness; B ends at -1 when every lower row is empty.
            B = nodo.Madd - 1
            Do
                If nodo.mat(nodo.M + B, 0).Spess = 0 Then
                    B = B - 1
                    If B = -1 Then Exit Do
                Else
                    Exit Do
                End If
            Loop
            ' With B = -1 the sum is skipped, U becomes 1/(Rse + RsiV) and mSpessParInf keeps
            ' whatever value it had before.
            If B >= 0 Then
                mSpessParInf = 0
                For I = 0 To nodo.Nadd - 1
                    If nodo.mat(nodo.M + B, I).Lambda > 0 Then
                        ' Width comes from row 0, Lambda from the chosen row; columns with Lambda
                        ' 0 add neither resistance nor thickness.
                        Rs = Rs + nodo.mat(0, I).Spess / nodo.mat(nodo.M + B, I).Lambda
                        mSpessParInf = mSpessParInf + nodo.mat(0, I).Spess
                    End If
                Next
            End If

            mParInf.U = 1 / Rs

            Rs = elFin.Rse + elFin.RsiV
            ' Same search over the upper-wall rows, which start right after the Madd lower rows.
            B = nodo.Madd1 - 1
            Do
                If nodo.mat(nodo.M + nodo.Madd + B, 0).Spess = 0 Then
                    B = B - 1
                    If B = -1 Then Exit Do
                Else
                    Exit Do
                End If
            Loop
            If B >= 0 Then
                mSpessParSup = 0
                For I = 0 To nodo.Nadd - 1
                    If nodo.mat(nodo.M + nodo.Madd + B, I).Lambda > 0 Then
                        Rs = Rs + nodo.mat(0, I).Spess / nodo.mat(nodo.M + nodo.Madd + B, I).Lambda
                        mSpessParSup = mSpessParSup + nodo.mat(0, I).Spess
                    End If
                Next
            End If
            ' Without any upper row of nonzero thickness this is 1/(Rse + RsiV) and mSpessParSup
            ' is left untouched.
            mParSup.U = 1 / Rs
        End If
    End Sub

    ''' <summary>
    ''' Definisce il delta per ogni elemento
    ''' </summary>
    Protected Overrides Sub CalcDelta()
        ' The base subdivision runs first; the loops below then override nX/nY for every column
        ' and added row with positive Spess.
        MyBase.CalcDelta()
        Dim i, k As Integer

        'nodi orizzontali del solaio
        For k = nodo.N To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
            ' Columns of zero width keep whatever nX and deltaX they had.
            If nodo.mat(0, k).Spess > 0 Then
                ' mNfix·Spess/mSolDx.Spess is rounded to Integer on assignment and raised to at
                ' least 1, and deltaX is Spess/nX so the pieces add up to Spess. Example: mNfix
                ' 10, Spess 0.5, mSolDx.Spess 0.3 gives 16.67, so nX = 17 and deltaX ≈ 0.0294.
                i = mNfix * (nodo.mat(0, k).Spess) / mSolDx.Spess
                If i < 1 Then i = 1
                nodo.mat(0, k).nX = i
                nodo.mat(0, k).deltaX = nodo.mat(0, k).Spess / i
            End If
        Next
        'for nodi verticali
        For k = nodo.M To nodo.M + nodo.Madd + nodo.Madd1 - 1
            ' Added rows get nY and deltaY by the same rule; mSolDx rows are left to the base
            ' step.
            If nodo.mat(k, 0).Spess > 0 Then
                i = mNfix * nodo.mat(k, 0).Spess / mSolDx.Spess
                If i < 1 Then i = 1
                nodo.mat(k, 0).nY = i
                nodo.mat(k, 0).deltaY = nodo.mat(k, 0).Spess / i
            End If
        Next


    End Sub

    ''' <summary>
    ''' Writes deltaX and deltaY as 1-based arrays, each layer's step repeated nX or nY times, with
    ''' nn as the running position; the order matches the cell order DefLambda writes.
    ''' </summary>
    Protected Overrides Sub DefDeltaElFin()
        Dim nn As Integer
        Dim j, k As Integer

        'compila delta in orientazione x
        nn = 0

        ' Fuori spessore columns go first, highest index first, then the slab columns from 0
        ' upward.
        For j = nodo.Nadd1 + nodo.Nadd - 1 To nodo.Nadd Step -1
            For k = nn + 1 To nn + nodo.mat(0, j).nX
                elFin.deltaX(k) = nodo.mat(0, j).deltaX
            Next
            nn = nn + nodo.mat(0, j).nX
        Next


        For j = 0 To nodo.Nadd - 1
            For k = nn + 1 To nn + nodo.mat(0, j).nX
                elFin.deltaX(k) = nodo.mat(0, j).deltaX
            Next
            nn = nn + nodo.mat(0, j).nX
        Next
        ' The count passed is N(0) + Ntot + N(dimN) - mNfix; Ridim sets N(dimN) = mNfix, N(0) to
        ' the fuori spessore nX sum and Ntot to the slab nX sum, so it equals the deltaX entries
        ' just written and Ridim's values must be current.
        elFin.MeshGeom(5, mNfix, mSolDx.Lungh, elFin.deltaX, elFin.N(0) + CType(elFin, ClsElFinBW2).Ntot + elFin.N(elFin.dimN) - mNfix, False)

        'definisce delta in orientazione y
        nn = 0

        ' Rows run lower wall from its last row back to M, then mSolDx materials from last to
        ' first, then upper rows upward.
        For j = nodo.M + nodo.Madd - 1 To nodo.M Step -1
            For k = nn + 1 To nn + nodo.mat(j, 0).nY
                elFin.deltaY(k) = nodo.mat(j, 0).deltaY
            Next
            nn = nn + nodo.mat(j, 0).nY
        Next

        For j = mSolDx.materiali.Count - 1 To 0 Step -1
            For k = nn + 1 To nn + mSolDx.materiali(j).nY
                elFin.deltaY(k) = mSolDx.materiali(j).deltaY
            Next
            nn = nn + mSolDx.materiali(j).nY
        Next

        For j = nodo.M + nodo.Madd To nodo.M + nodo.Madd + nodo.Madd1 - 1
            For k = nn + 1 To nn + nodo.mat(j, 0).nY
                elFin.deltaY(k) = nodo.mat(j, 0).deltaY
            Next
            nn = nn + nodo.mat(j, 0).nY
        Next
    End Sub

    ''' <summary>
    ''' Flattens the grid row by row into elFin.lambda and elFin.mu1, where mu1 stores 1/Mu; M1 is
    ''' the running 1-based index and each cell is repeated nX times across and nY times down, in
    ''' the row order used for deltaY.
    ''' </summary>
    Protected Overrides Sub DefLambda()
        Dim Nt, Mt, N1, M1 As Integer
        Dim I, J As Integer

        'trasfoprm i dati rappresentati in un array bidimensionale
        'nei dati allineati richiesti da IRIS

        M1 = 0
        Mt = 0
        For J = nodo.M + nodo.Madd - 1 To nodo.M Step -1
            For K As Integer = Mt + 1 To Mt + nodo.mat(J, 0).nY
                Nt = 0
                ' In wall rows a column with Lambda 0 is skipped entirely, so only cells with
                ' material take positions; Nt just tracks the span of the current cell.
                For I = 0 To nodo.Nadd - 1 'nodi verticali
                    If nodo.mat(J, I).Lambda > 0 Then
                        N1 = Nt + 1
                        Nt = Nt + nodo.mat(0, I).nX
                        For p As Integer = N1 To Nt
                            M1 = M1 + 1
                            elFin.lambda(M1) = nodo.mat(J, I).Lambda
                            elFin.mu1(M1) = 1 / nodo.mat(J, I).Mu
                        Next
                    End If
                Next
            Next
            ' Mt counts rows written so far and only sets the bounds of the next row loop.
            Mt = Mt + nodo.mat(J, 0).nY
        Next

        For K1 As Integer = mSolDx.materiali.Count - 1 To 0 Step -1
            For J = Mt + 1 To Mt + mSolDx.materiali(K1).nY
                Nt = 0
                ' Fuori spessore cells are written only when the row has material in column Nadd;
                ' inside the block, columns with Lambda 0 advance Nt but write nothing.
                If nodo.Nadd1 > 0 Then 'se esiste il fuori spessore
                    If nodo.mat(K1, nodo.Nadd).Lambda > 0 Then
                        For I = nodo.Nadd + nodo.Nadd1 - 1 To nodo.Nadd Step -1
                            N1 = Nt + 1
                            Nt = Nt + nodo.mat(0, I).nX
                            If nodo.mat(K1, I).Lambda > 0 Then
                                For p As Integer = N1 To Nt
                                    M1 = M1 + 1
                                    elFin.lambda(M1) = nodo.mat(K1, I).Lambda 'elemento fuori spessore
                                    elFin.mu1(M1) = 1 / nodo.mat(K1, I).Mu
                                Next
                            End If
                        Next
                    End If
                End If

                ' Slab columns in mSolDx rows are written with no Lambda test, unlike the wall
                ' rows.
                For I = 0 To nodo.Nadd - 1
                    N1 = Nt + 1
                    Nt = Nt + nodo.mat(0, I).nX
                    For p As Integer = N1 To Nt
                        M1 = M1 + 1
                        elFin.lambda(M1) = nodo.mat(K1, I).Lambda
                        elFin.mu1(M1) = 1 / nodo.mat(K1, I).Mu
                    Next
                Next

                ' The mSolDx material fills the last mNfix positions of each of its rows.
                N1 = Nt + 1
                Nt = Nt + mNfix
                For p As Integer = N1 To Nt
                    M1 = M1 + 1
                    elFin.lambda(M1) = mSolDx.materiali(K1).Lambda
                    elFin.mu1(M1) = 1 / mSolDx.materiali(K1).Mu
                Next

            Next
            Mt = Mt + mSolDx.materiali(K1).nY
        Next

        ' Upper rows are written in increasing order with the same skip of empty cells as the
        ' lower rows.
        For K1 As Integer = nodo.M + nodo.Madd To nodo.M + nodo.Madd + nodo.Madd1 - 1
            For J = Mt + 1 To Mt + nodo.mat(K1, 0).nY
                Nt = 0
                For I = 0 To nodo.Nadd - 1
                    If nodo.mat(K1, I).Lambda > 0 Then
                        N1 = Nt + 1
                        Nt = Nt + nodo.mat(0, I).nX
                        For p As Integer = N1 To Nt
                            M1 = M1 + 1
                            elFin.lambda(M1) = nodo.mat(K1, I).Lambda
                            elFin.mu1(M1) = 1 / nodo.mat(K1, I).Mu
                        Next
                    End If
                Next
            Next
            Mt = Mt + nodo.mat(K1, 0).nY
        Next
    End Sub


    ''' <summary>
    ''' ritorna le dimensioni della ponteggio
    ''' </summary>
    ''' <returns>Array delle dimensioni della ponte</returns>
    Public Overrides Function DimPonte() As Double()
        ' Calls CalcSpess, then adds each added-row thickness to mSolDx.Spess and each column
        ' width to mSolDx.Lungh; an exception in the Try is dropped and the partial sums are
        ' returned. With the constructor's grid the result is {mSolDx.Spess + 0.2, mSolDx.Lungh +
        ' 0.8}.
        Dim ll As Double
        Dim ss As Double
        Dim M, N As Integer

        CalcSpess()
        Try
            ss = mSolDx.Spess
            For N = nodo.M To nodo.M + nodo.Madd + nodo.Madd1 - 1
                ss = ss + nodo.mat(N, 0).Spess
            Next
            ll = mSolDx.Lungh
            For M = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                ll = ll + nodo.mat(0, M).Spess
            Next
        Catch ex As Exception
        End Try

        Return New Double() {ss, ll}
    End Function

    ''' <summary>
    ''' Splits the layer at (indOrizz, indVert) in two: halves its Spess, raises the matching count,
    ''' and copies rows or columns one place toward the end with Clone so the halved layer appears
    ''' twice. indVert picks upper wall, mSolDx rows or lower wall; within mSolDx rows indOrizz
    ''' picks the column block.
    ''' </summary>
    Public Overrides Sub DivStrato(ByVal indOrizz As Integer, ByVal indVert As Integer)
        Dim i As Integer


        Select Case indVert
            ' Upper indVert counts from the top, mapping to row M+Madd+Madd1-1-indVert. Example
            ' with the constructor grid: indVert 0 halves row 2 to 0.05, Madd1 becomes 2 and row 3
            ' receives a clone of row 2.
            Case 0 To nodo.Madd1 - 1
                'divide le parete superiore
                nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - 1 - indVert, 0).Spess = _
                0.5 * nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - 1 - indVert, 0).Spess

                ' Madd1 is raised first, so the loop starts at the new last row and ends at the
                ' row just after the halved one.
                nodo.Madd1 += 1
                For k As Integer = nodo.M + nodo.Madd + nodo.Madd1 - 1 To nodo.M + nodo.Madd + nodo.Madd1 - 1 - indVert Step -1
                    For i = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                        nodo.mat(k, i) = nodo.mat(k - 1, i).Clone
                    Next
                Next

            Case nodo.Madd1 To nodo.Madd1 + nodo.M - 1
                Select Case indOrizz
                    ' Fuori spessore columns are numbered in reverse: indOrizz maps to column
                    ' N+Nadd+Nadd1-1-indOrizz.
                    Case 0 To nodo.Nadd1 - 1
                        'colonna fuori spessore
                        nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indOrizz).Spess = _
                        0.5 * nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indOrizz).Spess
                        nodo.Nadd1 += 1
                        For k As Integer = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indOrizz Step -1
                            For j As Integer = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                                nodo.mat(j, k) = nodo.mat(j, k - 1).Clone
                            Next

                        Next


                    ' Slab column indOrizz-Nadd1 is halved, then columns from the new N+Nadd-1
                    ' down to the one after it are copied one place right.
                    Case nodo.Nadd1 To nodo.Nadd1 + nodo.Nadd - 1
                        'colonna dello spessore del solaio
                        nodo.mat(0, indOrizz - nodo.Nadd1).Spess = _
                        0.5 * nodo.mat(0, indOrizz - nodo.Nadd1).Spess
                        nodo.Nadd += 1
                        For k As Integer = nodo.N + nodo.Nadd - 1 To indOrizz - nodo.Nadd1 + 1 Step -1
                            For j As Integer = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                                nodo.mat(j, k) = nodo.mat(j, k - 1).Clone
                            Next

                        Next

                    ' Last column is the mSolDx material: clone and original both get half the
                    ' thickness, the clone is inserted at the same index, M grows by one, and grid
                    ' rows from the split row on are copied one place further.
                    Case (nodo.Nadd1 + nodo.Nadd)
                        'materiale della parete verticale
                        Dim m As ClsMateriale = mSolDx.materiali(indVert - nodo.Madd1).Clone
                        m.Spess = 0.5 * m.Spess
                        mSolDx.materiali(indVert - nodo.Madd1).Spess = m.Spess
                        mSolDx.materiali.Insert(indVert - nodo.Madd1, m)

                        nodo.M += 1
                        For k As Integer = nodo.M - 1 To indVert - nodo.Madd1 + 1 Step -1
                            For j As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                nodo.mat(k, j) = nodo.mat(k - 1, j).Clone
                            Next

                        Next

                End Select

            ' Lower rows follow mSolDx rows in both numberings, so row indVert-Madd1 is used
            ' directly.
            Case nodo.Madd1 + nodo.M To nodo.Madd1 + nodo.M + nodo.Madd - 1
                'divide le parete inferiore
                nodo.mat(indVert - nodo.Madd1, 0).Spess = _
                0.5 * nodo.mat(indVert - nodo.Madd1, 0).Spess

                nodo.Madd += 1
                For k As Integer = nodo.M + nodo.Madd - 1 To indVert - nodo.Madd1 + 1 Step -1
                    For i = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                        nodo.mat(k, i) = nodo.mat(k - 1, i).Clone
                    Next
                Next

        End Select
    End Sub

    ''' <summary>
    ''' Returns False when a layer with Lambda &gt; 0 lies past index in the tested direction, so
    ''' only the last layer with material can go; bStrutt values other than 0, 2 and 3 return True,
    ''' and so does any case that finds no such layer.
    ''' </summary>
    Public Overrides Function Best(ByVal bStrutt As Byte, ByVal bDir As Integer, ByVal index As Integer) As Boolean
        Dim ritorno As Boolean = True
        Dim M As Integer

        '----
        '   Stabilisce se il materiale può essere eliminato
        '   bStrutt = 0 -> elimina parete sotto (mParInf)
        '           2 -> elimina parete sopra (mParSup)
        '           3 -> elimina parete verticale (mSoldx)
        '   bDir = -1 -> strato più esterno
        '   bDir =  1 -> strato più interno
        '   index = indice dello strato
        '----
        Select Case bStrutt
            Case 0 'Elimina parete sotto (mParInf)
                For M = mParInf.materiali.Count - 1 To index + 1 Step -1
                    If mParInf.materiali(M).Lambda > 0 Then
                        'c'è materiale dopo quello da eliminare
                        Return False
                    End If
                Next
            Case 2 'Elimina parete sopra (mParSup)
                For M = mParInf.materiali.Count - 1 To index + 1 Step -1
                    If mParSup.materiali(M).Lambda > 0 Then
                        'c'è materiale dopo quello da eliminare
                        Return False
                    End If
                Next
            Case 3 'eliminazione dello spessore intermedio nella
                If bDir = -1 Then
                    For M = mSolDx.materiali.Count - 1 To index + 1 Step -1
                        ' For a mSolDx row, material counts as present when Lambda summed over
                        ' columns N+Nadd to the last column is positive.
                        With nodo.mat(M, nodo.N + nodo.Nadd)
                            Dim bit As Double = .Lambda
                            For bit2 As Integer = nodo.N + nodo.Nadd + 1 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                bit = bit + nodo.mat(M, bit2).Lambda
                            Next
                            If bit > 0 Then
                                Return False
                            End If
                        End With
                    Next
                Else
                    ' Any other bDir checks the rows before index instead of those after it.
                    For M = 0 To index - 1
                        With nodo.mat(M, nodo.N + nodo.Nadd)
                            Dim bit As Double = .Lambda
                            For bit2 As Integer = nodo.N + nodo.Nadd + 1 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                bit = bit + nodo.mat(M, bit2).Lambda
                            Next

                            If bit > 0 Then
                                Return False
                            End If
                        End With
                    Next
                End If
            Case Else
                Return True
        End Select
        Return ritorno
    End Function

    ''' <summary>
    ''' Removes a row or column, or clears one cell with Annulla, after a MessageBox.Show
    ''' confirmation; answering No leaves the grid unchanged. An empty cell (Lambda 0) leads to an
    ''' offer to delete its whole row or column, and the count is lowered after the shift.
    ''' </summary>
    Public Overrides Sub ElimStrato(ByVal indOrizz As Integer, ByVal indVert As Integer)

        Dim I, J As Integer
        Dim ris As Boolean

        Select Case indVert
            Case 0 To nodo.Madd1 - 1 'parete superiore
                ' Upper row M+Madd+Madd1-1-indVert: the whole-row offer comes only for an empty
                ' cell with more than one upper row; otherwise the code falls through and asks
                ' again before clearing the cell.
                If nodo.mat(nodo.Madd1 + nodo.M + nodo.Madd - 1 - indVert, indOrizz - nodo.Nadd1).Lambda = 0 Then
                    'elimina tutta la parete
                    If nodo.Madd1 > 1 Then
                        ris = (MessageBox.Show("Eliminare l'intera riga?", _
                                "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No)
                        If ris Then
                            ' Rows after the removed one are copied one place back; the last row
                            ' stays in memory but drops out of range when Madd1 is lowered.
                            For I = nodo.Madd1 + nodo.M + nodo.Madd - 1 - indVert To nodo.Madd1 + nodo.M + nodo.Madd - 2
                                For J = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                    nodo.mat(I, J) = nodo.mat(I + 1, J).Clone
                                Next
                            Next

                            nodo.Madd1 -= 1
                            Exit Sub
                        Else
                            Exit Sub
                        End If
                    End If
                End If

                'mette a 0 il lambda del muro selezionato 
                If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                    nodo.mat(nodo.Madd1 + nodo.M + nodo.Madd - 1 - indVert, indOrizz - nodo.Nadd1).Annulla()
                Else
                    Exit Sub
                End If

            Case nodo.Madd1 To nodo.Madd1 + nodo.M - 1
                Select Case indOrizz
                    Case 0 To nodo.Nadd1 - 1 'fuori spessore
                        ' Fuori spessore cell: an empty one offers deleting the whole column with
                        ' no count check; a cell with material is cleared with no prompt.
                        If nodo.mat(indVert - nodo.Madd1, nodo.Nadd + nodo.Nadd1 - 1 - indOrizz).Lambda = 0 Then
                            'elimina tutta la colonna
                            ris = (MessageBox.Show("Eliminare l'intera colonna?", _
                                    "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No)
                            If ris Then
                                ' Only rows 0 to M-1 are shifted left here.
                                For J = nodo.Nadd + nodo.Nadd1 - 1 - indOrizz To nodo.N + nodo.Nadd + nodo.Nadd1 - 2
                                    For I = 0 To nodo.M - 1
                                        nodo.mat(I, J) = nodo.mat(I, J + 1).Clone
                                    Next
                                Next
                                nodo.Nadd1 -= 1
                                Exit Sub
                            Else
                                Exit Sub

                            End If

                        End If

                        'mette a 0 il lambda del muro selezionato 
                        nodo.mat(indVert - nodo.Madd1, nodo.Nadd + nodo.Nadd1 - 1 - indOrizz).Annulla()
                    ' Slab column: deletion needs more than one slab column and a Yes; otherwise
                    ' nothing changes for this cell.
                    Case nodo.Nadd1 To nodo.Nadd1 + nodo.Nadd - 1 'elimina spessore
                        'elimina tutta la colonna
                        If nodo.Nadd > 1 AndAlso _
                            MessageBox.Show("Eliminare l'intera colonna?", _
                                            "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then

                            Dim BIT As Double
                            For J = indOrizz - nodo.Nadd1 To nodo.Nadd - 2
                                For I = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                                    BIT = nodo.mat(I, J).Spess
                                    nodo.mat(I, J) = nodo.mat(I, J + 1).Clone
                                    ' Column 0 holds each added row's thickness, so rows after row
                                    ' 0 keep their old column 0 Spess when column 1 moves into it,
                                    ' while row 0 takes the new width.
                                    If J = 0 And I > 0 Then
                                        nodo.mat(I, J).Spess = BIT
                                    End If
                                Next
                            Next

                            nodo.Nadd -= 1
                            Exit Sub
                        End If


                    ' With a single mSolDx material it is cleared instead of removed, so this path
                    ' never empties mSolDx.materiali.
                    Case nodo.Nadd1 + nodo.N + nodo.Nadd 'parete verticale
                        If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
                            If nodo.M = 1 Then
                                mSolDx.materiali(0).Annulla()
                                Exit Sub
                            Else
                                mSolDx.materiali.RemoveAt(indVert - nodo.Madd1)
                                For I = indVert - nodo.Madd1 + 1 To nodo.M - 1
                                    For J = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                        ' Row 0 carries the column widths, so it keeps its Spess
                                        ' values when row 1 moves into it.
                                        If I = 1 Then
                                            Dim bit As Double = nodo.mat(I - 1, J).Spess
                                            nodo.mat(I - 1, J) = nodo.mat(I, J).Clone
                                            nodo.mat(I - 1, J).Spess = bit
                                        Else
                                            nodo.mat(I - 1, J) = nodo.mat(I, J).Clone
                                        End If
                                    Next
                                Next
                                nodo.M -= 1
                                Exit Sub
                            End If
                        Else
                            Exit Sub
                        End If
                End Select
            ' Lower wall: an empty cell offers deleting the whole row with no check on Madd; a
            ' cell with material is cleared with no prompt.
            Case nodo.Madd1 + nodo.M To nodo.M + nodo.Madd + nodo.Madd1 - 1
                'parete inferiore
                'elimina tutta la parete
                If nodo.mat(indVert - nodo.Madd1, indOrizz - nodo.Nadd1).Lambda = 0 Then
                    ris = (MessageBox.Show("Eliminare l'intera riga?", _
                            "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No)
                    If ris Then
                        ' Rows up to the last lower row are copied one place back before Madd is
                        ' lowered.
                        For I = indVert - nodo.Madd1 To nodo.M + nodo.Madd - 2
                            For J = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                nodo.mat(I, J) = nodo.mat(I + 1, J).Clone
                            Next
                        Next

                        nodo.Madd -= 1
                        Exit Sub
                    Else
                        Exit Sub
                    End If
                End If

                'mette a 0 il lambda del muro selezionato 
                nodo.mat(indVert - nodo.Madd1, indOrizz - nodo.Nadd1).Annulla()
        End Select
    End Sub

    ''' <summary>
    ''' Builds the ClsElFinBW2 band sizes from the grid: M() holds y subdivision counts per band and
    ''' N() x subdivision counts per band. ReDim without Preserve zeroes both arrays, which the +=
    ''' sums below rely on.
    ''' </summary>
    Protected Overrides Sub Ridim()
        Dim I, J As Integer
        Dim ElemSX As Integer
        Dim sNod As Integer

        CType(elFin, ClsElFinBW2).dimMsopra = nodo.Madd1
        CType(elFin, ClsElFinBW2).dimMsotto = nodo.Madd
        ' Example with the constructor grid (Madd = Madd1 = 1): dimM = 4 and dimN = 7.
        elFin.dimM = 2 + nodo.Madd + nodo.Madd1
        elFin.dimN = 2 * nodo.Madd + 2 * nodo.Madd1 + 3
        ReDim elFin.N(elFin.dimN)
        ReDim elFin.M(elFin.dimM)

        ElemSX = 0

        'determina il num totale di elementi verticali
        elFin.M(1) = 0
        elFin.M(0) = 0 'elementi elimanati
        elFin.M(2) = 0 'elemnti dello spessore della parete verticale

        ' M(1) starts as every mSolDx row; rows with no material in column Nadd are then moved
        ' out, from index 0 upward into M(2) and from M-1 downward into M(0), the downward scan
        ' stopping before index 0.
        For I = 0 To nodo.M - 1
            elFin.M(1) += mSolDx.materiali(I).nY
        Next
        If nodo.Nadd1 > 0 Then
            'esaminare lo strato "esterno allo spessore di calcolo"
            Do While ElemSX < nodo.M
                ' Lambda is tested as a Boolean, so any nonzero value ends the scan.
                If nodo.mat(ElemSX, nodo.Nadd).Lambda Then Exit Do
                elFin.M(2) += mSolDx.materiali(ElemSX).nY
                elFin.M(1) -= mSolDx.materiali(ElemSX).nY
                ElemSX += 1
            Loop

            ElemSX = nodo.M - 1
            Do While ElemSX > 0
                If nodo.mat(ElemSX, nodo.Nadd).Lambda Then Exit Do
                elFin.M(0) += mSolDx.materiali(ElemSX).nY
                elFin.M(1) -= mSolDx.materiali(ElemSX).nY
                ElemSX -= 1
            Loop
            ' A band of exactly one row is widened to two by doubling nY and halving deltaY of the
            ' end material, keeping its thickness; M(1) is unaffected since that row was already
            ' subtracted.
            If elFin.M(0) = 1 Then
                mSolDx.materiali(nodo.M - 1).nY = 2
                mSolDx.materiali(nodo.M - 1).deltaY /= 2
                elFin.M(0) = 2
            End If
            If elFin.M(2) = 1 Then
                mSolDx.materiali(0).nY = 2
                mSolDx.materiali(0).deltaY /= 2
                elFin.M(2) = 2
            End If
        End If

        CType(elFin, ClsElFinBW2).Ntot = 0


        ' Ntot is the x subdivision count of all slab columns.
        For I = 0 To nodo.Nadd - 1
            CType(elFin, ClsElFinBW2).Ntot += nodo.mat(0, I).nX
        Next

        'materiali della parete inferiore
        CType(elFin, ClsElFinBW2).MtotSotto = 0


        For J = 0 To nodo.Madd - 1
            ' Lower rows are stored in reverse: M(3) is the last lower row and M(3+Madd-1) the
            ' first; each one-row band is widened to two the same way.
            elFin.M(3 + J) = nodo.mat(nodo.M + nodo.Madd - 1 - J, 0).nY
            If elFin.M(3 + J) = 1 Then
                nodo.mat(nodo.M + nodo.Madd - 1 - J, 0).nY = 2
                nodo.mat(nodo.M + nodo.Madd - 1 - J, 0).deltaY /= 2
                elFin.M(3 + J) = 2
            End If
            CType(elFin, ClsElFinBW2).MtotSotto += elFin.M(3 + J)
        Next


        'materiali della parete superiore
        CType(elFin, ClsElFinBW2).MtotSopra = 0


        For J = 0 To nodo.Madd1 - 1
            ' Upper rows follow in increasing order from M(3+Madd), with the same widening.
            elFin.M(3 + nodo.Madd + J) = nodo.mat(nodo.M + nodo.Madd + J, 0).nY
            If elFin.M(3 + nodo.Madd + J) = 1 Then
                nodo.mat(nodo.M + nodo.Madd + J, 0).nY = 2
                nodo.mat(nodo.M + nodo.Madd + J, 0).deltaY /= 2
                elFin.M(3 + nodo.Madd + J) = 2
            End If
            CType(elFin, ClsElFinBW2).MtotSopra += elFin.M(3 + nodo.Madd + J)
        Next

        '#############################################################
        'vengono definite le dimensioni della fascia h

        elFin.N(0) = 0
        'stabilisce le dimensioni nel 
        For I = 0 To nodo.Nadd1 - 1
            ' N(0) counts the x subdivisions of all fuori spessore columns.
            elFin.N(0) = elFin.N(0) + nodo.mat(0, nodo.Nadd + I).nX
        Next
        ' N() layout: N(0) fuori spessore, N(1..Madd) empty leading columns per lower row,
        ' N(Madd+1) columns filled in the last lower row, N(Madd+2..2Madd+1) empty trailing
        ' columns (first lower row highest), then the same three groups for the upper wall and
        ' N(dimN) = mNfix. With dimN = 7: N(1) lower left, N(2) lower middle, N(3) lower right,
        ' N(4) upper left, N(5) upper middle, N(6) upper right.
        sNod = 0
        For I = 0 To nodo.Madd - 1
            ' M(2+Madd-I) is the count of lower row M+I. sNod is not reset between rows, so each
            ' row resumes where the previous stopped; a column counts as empty when the row has
            ' Lambda 0 there or the column has no width.
            If elFin.M(2 + nodo.Madd - I) > 0 Then
                Do While nodo.mat(I + nodo.M, sNod).Lambda = 0 Or _
                                    nodo.mat(0, sNod).Spess = 0
                    elFin.N(1 + I) = elFin.N(1 + I) + nodo.mat(0, sNod).nX
                    sNod = sNod + 1
                    If sNod = nodo.Nadd Then
                        Exit Do
                    End If
                Loop
            End If
        Next
        J = nodo.Madd + 1
        ' Middle band: columns after the leading empties that are filled in the last lower row or
        ' have no width.
        Do While nodo.mat(nodo.M + nodo.Madd - 1, sNod).Lambda > 0 Or _
                            nodo.mat(0, sNod).Spess = 0

            elFin.N(J) = elFin.N(J) + nodo.mat(0, sNod).nX
            sNod = sNod + 1
            If sNod = nodo.Nadd Then
                Exit Do
            End If
        Loop

        ' Trailing empties are scanned from the last slab column backward.
        sNod = nodo.Nadd - 1
        For I = 0 To nodo.Madd - 1
            If elFin.M(2 + nodo.Madd - I) > 0 Then
                Do While nodo.mat(I + nodo.M, sNod).Lambda = 0 Or _
                                nodo.mat(0, sNod).Spess = 0
                    elFin.N(2 * nodo.Madd + 1 - I) = _
                        elFin.N(2 * nodo.Madd + 1 - I) + nodo.mat(0, sNod).nX
                    sNod = sNod - 1
                    If sNod < 0 Then
                        Exit Do
                    End If
                Loop
            End If
        Next
        'parete superiore
        sNod = 0
        ' sNod restarts at 0 for the upper wall; M(3+Madd+I) is the count of upper row M+Madd+I.
        For I = 0 To nodo.Madd1 - 1
            If elFin.M(2 + nodo.Madd + 1 + I) > 0 Then
                Do While nodo.mat(nodo.M + nodo.Madd + I, sNod).Lambda = 0 Or _
                            nodo.mat(0, sNod).Spess = 0
                    elFin.N(2 * nodo.Madd + 2 + I) = elFin.N(2 * nodo.Madd + 2 + I) + nodo.mat(0, sNod).nX
                    sNod = sNod + 1
                    If sNod = nodo.Nadd Then
                        Exit Do
                    End If
                Loop
            End If
        Next

        J = 2 * nodo.Madd + 2 + nodo.Madd1
        ' Middle band of the upper wall, judged on the top row.
        Do While nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - 1, sNod).Lambda > 0 Or _
                        nodo.mat(0, sNod).Spess = 0

            elFin.N(J) = elFin.N(J) + nodo.mat(0, sNod).nX
            sNod = sNod + 1
            If sNod = nodo.Nadd Then
                Exit Do
            End If
        Loop

        sNod = nodo.Nadd - 1
        For I = 0 To nodo.Madd1 - 1
            If elFin.M(3 + nodo.Madd + I) > 0 Then
                Do While nodo.mat(I + nodo.M + nodo.Madd, sNod).Lambda = 0 Or _
                         nodo.mat(0, sNod).Spess = 0
                    elFin.N(elFin.dimN - 1 - I) = _
                        elFin.N(elFin.dimN - 1 - I) + nodo.mat(0, sNod).nX
                    sNod = sNod - 1
                    If sNod < 0 Then
                        Exit Do
                    End If
                Loop
            End If
        Next

        ' Last band is the mSolDx width in subdivisions, which DefDeltaElFin subtracts back out of
        ' its count.
        elFin.N(elFin.dimN) = mNfix

        elFin.Ridim()

    End Sub

    ''' <summary>
    ''' Starts from the base result and returns at the first problem: rit(1) and rit(2) then hold
    ''' indX and indY of the offending cell in GetMat's numbering, and rit(0) = 2 when mSolDx has no
    ''' materials. It also edits the grid, trimming empty upper rows and filling Lambda values in
    ''' columns N+Nadd and N.
    ''' </summary>
    Public Overrides Function ValidaMat() As Integer()
        Dim rit() As Integer
        Dim somma As Double
        Dim I, J As Integer
        Dim BIBO As Integer
        Dim L, K As Integer


        rit = MyBase.ValidaMat()


        If mSolDx.materiali.Count = 0 Then
            rit(0) = 2
            Return rit
        End If

        ' Upper rows of zero thickness are dropped from the top by lowering Madd1; if even row J =
        ' 0 is empty it gets thickness 0.1 and the cell (Nadd1, 0) is reported.
        For J = nodo.Madd1 - 1 To 0 Step -1

            If nodo.mat(nodo.M + nodo.Madd + J, 0).Spess Then Exit For
            If J = 0 Then
                'la parete j non esiste più
                nodo.mat(nodo.M + nodo.Madd + J, 0).Spess = 0.1
                rit(1) = nodo.Nadd1
                rit(2) = 0
                Return rit
            Else
                nodo.Madd1 -= 1
            End If

        Next
        ' An upper row with no positive Lambda in any slab column is reported; upper rows appear
        ' reversed, so row J maps to indY = Madd1-1-J.
        For J = nodo.Madd1 - 1 To 0 Step -1
            somma = 0
            For I = 0 To nodo.Nadd - 1
                somma += nodo.mat(J + nodo.M + nodo.Madd, I).Lambda
                If somma > 0 Then Exit For
            Next
            If somma = 0 Then
                'non esiste nessun materiale alla riga inferiore
                rit(1) = nodo.Nadd1
                rit(2) = nodo.Madd1 - 1 - J
                Return rit
            End If
        Next

        'verifica che il fuori spessore abbia tutti spessori di materiali 
        somma = 0
        BIBO = 0
        Dim mattX As ClsMateriale
        ' A mSolDx material with thickness but Lambda 0 is reported; BIBO is its index.
        For Each mattX In mSolDx.materiali
            If mattX.Spess > 0 AndAlso mattX.Lambda = 0 Then
                rit(1) = mParInf.materiali.Count + nodo.Nadd + _
                                    nodo.Nadd1
                rit(2) = BIBO + nodo.Madd1
                Return rit
            End If
            BIBO += 1
        Next

        ' Each mSolDx row with thickness must have material under every mParInf material with
        ' thickness.
        For L = 0 To mSolDx.materiali.Count - 1
            If mSolDx.materiali(L).Spess > 0 Then
                For K = 0 To mParInf.materiali.Count - 1
                    If mParInf.materiali(K).Spess > 0 Then
                        With nodo.mat(L, K)
                            If .Lambda = 0 Then
                                rit(1) = K + nodo.Nadd1
                                rit(2) = L + nodo.Madd1
                                Return rit
                            End If
                        End With
                    End If
                Next
            End If
        Next

        'validazione riga del fuori spessore
        If nodo.Nadd1 > 0 Then
            ' When the first fuori spessore column has no width, its Lambda in each mSolDx row
            ' becomes the sum over the other such columns, so one test on this column tells
            ' whether the row has material anywhere in the block.
            If nodo.mat(0, nodo.N + nodo.Nadd).Spess = 0 Then
                For L = 0 To mSolDx.materiali.Count - 1
                    nodo.mat(L, nodo.N + nodo.Nadd).Lambda = 0
                    For K = 1 To nodo.Nadd1 - 1
                        nodo.mat(L, nodo.N + nodo.Nadd).Lambda += nodo.mat(L, _
                                        nodo.N + nodo.Nadd + K).Lambda
                    Next
                Next

            End If

            ' Each fuori spessore column with width needs material in some mSolDx row; the column
            ' is reported in reversed numbering.
            For K = nodo.N + nodo.Nadd To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                somma = 0
                If nodo.mat(0, K).Spess > 0 Then
                    For L = 0 To mSolDx.materiali.Count - 1
                        somma += nodo.mat(L, K).Lambda
                    Next
                    If somma = 0 Then
                        rit(1) = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - K
                        rit(2) = nodo.Madd1
                        Return rit
                    End If
                End If
            Next
            ' A row empty in the first fuori spessore column may not have material in a later one
            ' of nonzero width.
            For L = 0 To mSolDx.materiali.Count - 1
                If nodo.mat(L, nodo.N + nodo.Nadd).Lambda = 0 Then
                    For K = nodo.N + nodo.Nadd + 1 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                        If nodo.mat(0, K).Spess > 0 AndAlso nodo.mat(L, K).Lambda > 0 Then
                            rit(1) = nodo.Nadd1 - 1
                            rit(2) = L + nodo.Madd1
                            Return rit
                        End If
                    Next
                End If
            Next
        End If

        'validazione parete verticale
        For J = nodo.M To nodo.M + nodo.Madd - 1
            ' A lower row with thickness needs material under each mParInf material that has both
            ' thickness and Lambda.
            If nodo.mat(J, 0).Spess > 0 Then
                For K = 0 To mParInf.materiali.Count - 1
                    If mParInf.materiali(K).Spess > 0 And _
                         mParInf.materiali(K).Lambda > 0 AndAlso nodo.mat(J, K).Lambda = 0 Then
                        rit(1) = K + nodo.Nadd1
                        rit(2) = J + nodo.Madd1
                        Return rit
                    End If
                Next
            End If
        Next

        ' When the first slab column has no width but the second has, and row M has thickness,
        ' cell (M, N) takes the Lambda of (M, N+1).
        If nodo.Nadd > 1 AndAlso (nodo.mat(0, nodo.N).Spess = 0 And _
                                 nodo.mat(0, nodo.N + 1).Spess > 0 And _
                                 nodo.mat(nodo.M, 0).Spess > 0) Then
            nodo.mat(nodo.M, nodo.N).Lambda = nodo.mat(nodo.M, nodo.N + 1).Lambda
        End If

        For K = nodo.N To nodo.N + nodo.Nadd - 1
            ' For each slab column with width: every mSolDx row with thickness needs material, and
            ' a lower row with material needs material in every lower row with thickness before
            ' it.
            If nodo.mat(0, K).Spess > 0 Then
                For J = 0 To mSolDx.materiali.Count - 1
                    If mSolDx.materiali(J).Spess > 0 AndAlso nodo.mat(J, K).Lambda = 0 Then
                        rit(1) = K + nodo.Nadd1
                        rit(2) = J + nodo.Madd1
                        Return rit
                    End If
                Next


                For J = nodo.M To nodo.M + nodo.Madd - 1
                    If nodo.mat(J, 0).Spess > 0 AndAlso nodo.mat(J, K).Lambda > 0 Then
                        For I = nodo.M To J - 1
                            If nodo.mat(I, K).Lambda = 0 And nodo.mat(I, 0).Spess > 0 Then
                                rit(1) = K + nodo.Nadd1
                                rit(2) = I + nodo.Madd1
                                Return rit
                            End If
                        Next


                        ' Scan stops at the first mParInf material with thickness and nonzero
                        ' Lambda, tested as a Boolean.
                        For I = nodo.N - 1 To 0 Step -1
                            If mParInf.materiali(I).Spess > 0 Then
                                If mParInf.materiali(I).Lambda Then Exit For
                                If nodo.mat(J, I).Lambda = 0 And nodo.mat(J, 0).Spess > 0 Then
                                    rit(1) = nodo.Nadd1 + I
                                    rit(2) = J + nodo.Madd1
                                    Return rit
                                End If
                            End If
                        Next

                    End If
                Next
            End If
        Next

        'validazione del rivestimento lato verticale

        For J = nodo.M To nodo.M + nodo.Madd - 1
            ' Fuori spessore cells in lower rows: a filled cell needs filled cells toward the slab
            ' in its row, in earlier lower rows of its column and in mSolDx row M-1.
            If nodo.mat(J, 0).Spess > 0 Then
                For K = nodo.N + nodo.Nadd To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                    If nodo.mat(0, K).Spess > 0 Then
                        If nodo.mat(J, K).Lambda > 0 Then
                            For I = K - 1 To nodo.N + nodo.Nadd Step -1
                                If nodo.mat(J, I).Lambda = 0 Then
                                    rit(1) = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - I
                                    rit(2) = J + nodo.Madd1
                                    Return rit
                                End If
                            Next

                            For I = J - 1 To nodo.M Step -1
                                If nodo.mat(I, K).Lambda = 0 Then
                                    rit(1) = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - K
                                    rit(2) = I + nodo.Madd1
                                    Return rit
                                End If
                            Next
                            ' The Exit For after the test limits this loop to one pass, so only
                            ' mSolDx row M-1 is checked.
                            For I = nodo.M - 1 To 0 Step -1
                                If nodo.mat(I, K).Lambda = 0 Then
                                    rit(1) = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - K
                                    rit(2) = I + nodo.Madd1
                                    Return rit
                                End If
                                Exit For
                            Next
                        Else
                            ' An empty cell is reported when some column toward the slab in the
                            ' same row has material and an earlier lower row with thickness has
                            ' material in column K.
                            Dim giuK As Boolean = False
                            For I = K - 1 To nodo.N + nodo.Nadd Step -1
                                If nodo.mat(J, I).Lambda > 0 And _
                                    nodo.mat(0, I).Spess > 0 Then
                                    giuK = True
                                End If
                            Next
                            If giuK Then
                                For I = nodo.M To J - 1
                                    If nodo.mat(I, K).Lambda > 0 And _
                                             nodo.mat(I, 0).Spess > 0 Then
                                        rit(1) = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - K
                                        rit(2) = J + nodo.Madd1
                                        Return rit
                                    End If
                                Next
                            End If

                        End If
                    End If

                Next
            End If
        Next

        'validazione riga inferiore

        For J = nodo.M + nodo.Madd To nodo.M + nodo.Madd + nodo.Madd1 - 1
            ' Upper rows with thickness: a filled fuori spessore cell needs filled cells in
            ' earlier upper rows of that column and in mSolDx row 0.
            If nodo.mat(J, 0).Spess > 0 Then
                For K = nodo.N + nodo.Nadd To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                    If nodo.mat(0, K).Spess > 0 AndAlso _
                        nodo.mat(J, K).Lambda > 0 Then
                        For I = J - 1 To nodo.M + nodo.Madd Step -1
                            If nodo.mat(I, K).Lambda = 0 Then
                                rit(1) = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - K
                                rit(2) = nodo.M + nodo.Madd + nodo.Madd1 - 1 - J
                                Return rit
                            End If
                        Next
                        ' Only mSolDx row 0 is checked: nonzero Lambda exits, otherwise the cell
                        ' is reported.
                        For I = 0 To nodo.M - 1
                            If nodo.mat(I, K).Lambda Then Exit For
                            rit(1) = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - K
                            rit(2) = nodo.Madd1 + I
                            Return rit
                        Next

                    End If
                Next
                ' With the row empty in the first fuori spessore column, a gap between filled slab
                ' columns is reported; otherwise any empty slab column followed by a filled one
                ' is.
                If nodo.Nadd1 > 0 And nodo.mat(J, nodo.N + nodo.Nadd).Lambda = 0 Then
                    For I = 0 To nodo.N - 1
                        If nodo.mat(J, I).Lambda > 0 Then
                            For K1 As Integer = I + 1 To nodo.N - 1
                                If nodo.mat(J, K1).Lambda = 0 Then
                                    For K2 As Integer = K1 + 1 To nodo.N - 1
                                        If nodo.mat(J, K2).Lambda > 0 Then
                                            rit(1) = nodo.Nadd1 + K1
                                            rit(2) = nodo.M + nodo.Madd + nodo.Madd1 - 1 - J
                                            Return rit
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                Else
                    For I = 0 To nodo.N - 1
                        If nodo.mat(J, I).Lambda = 0 Then
                            For K1 As Integer = I + 1 To nodo.N - 1
                                If nodo.mat(J, K1).Lambda > 0 Then
                                    rit(1) = nodo.Nadd1 + I
                                    rit(2) = nodo.M + nodo.Madd + nodo.Madd1 - 1 - J
                                    Return rit
                                End If
                            Next
                        End If
                    Next
                End If
            End If
            ' For each upper row, even one with zero thickness, an empty slab cell may not have
            ' material in any later upper row.
            For I = 0 To nodo.N - 1
                If nodo.mat(J, I).Lambda = 0 Then
                    For K1 As Integer = J + 1 To _
                                        nodo.M + nodo.Madd + nodo.Madd1 - 1
                        If nodo.mat(K1, I).Lambda > 0 Then
                            rit(1) = nodo.Nadd1 + I
                            rit(2) = nodo.M + nodo.Madd + nodo.Madd1 - 1 - J
                            Return rit
                        End If
                    Next
                End If
            Next
        Next

        Return rit
    End Function

    ''' <summary>
    ''' Default grid: one mSolDx material 0.3 thick, slab column 0 of width 0.3, fuori spessore
    ''' column 1 of width 0.5, and lower row 1 and upper row 2 each 0.1 thick.
    ''' </summary>
    Public Sub New(ByVal ti As Integer)
        MyBase.New("BW2", ti)
        Dim solX As ClsMateriale
        ' The CType casts to ClsElFinBW2 in Ridim and DefDeltaElFin depend on elFin being this
        ' type.
        elFin = New ClsElFinBW2

        solX = New ClsMateriale

        solX = New ClsMateriale
        solX.Spess = 0.3
        mSolDx.materiali.Add(solX)

        mSolDx.Orient = 0
        nodo.M = 1
        nodo.N = 0
        nodo.Madd = 1
        nodo.Nadd = 1
        nodo.Madd1 = 1
        nodo.Nadd1 = 1


        nodo.mat(0, 0).Spess = 0.3
        nodo.mat(0, 1).Spess = 0.5
        nodo.mat(1, 0).Spess = 0.1
        nodo.mat(2, 0).Spess = 0.1

        'definisce le condizioni al contorno
        cli.Bint(0) = 0
        ' DefRs reads these as Booleans, so 2 counts as True and 0 as False.
        cli.Bint(1) = 2
        cli.Bint(2) = 2
        cli.Bint(3) = -1

    End Sub

    ''' <summary>
    ''' Maps (indX, indY) to a cell and returns a Clone; writes go through SetMat. Coordinates
    ''' outside every case, and lower cells with indX &lt; Nadd1, give a new empty ClsMateriale.
    ''' Example with the constructor grid: indY 0 is row 2, 1 is mSolDx row 0, 2 is row 1; indX 0 is
    ''' column 1, 1 is column 0, 2 is the mSolDx material.
    ''' </summary>
    Protected Overrides Function GetMat(ByVal indX As Integer, ByVal indY As Integer) As ClsMateriale
        Dim rit As New ClsMateriale
        Select Case indY
            Case 0 To nodo.Madd1 - 1
                rit = nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - 1 - indY, indX - nodo.Nadd1).Clone
            Case nodo.Madd1 To nodo.Madd1 + nodo.M - 1
                Select Case indX
                    Case 0 To nodo.Nadd1 - 1
                        rit = nodo.mat(indY - nodo.Madd1, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indX).Clone
                    Case nodo.Nadd1 To nodo.Nadd1 + nodo.Nadd - 1
                        rit = nodo.mat(indY - nodo.Madd1, indX - nodo.Nadd1).Clone
                    Case (nodo.Nadd + nodo.Nadd1)
                        rit = mSolDx.materiali(indY - nodo.Madd1).Clone
                End Select
            ' Lower rows follow mSolDx rows directly, so indY-Madd1 is the grid row.
            Case nodo.M + nodo.Madd1 To nodo.M + nodo.Madd1 + nodo.Madd - 1
                If indX >= nodo.Nadd1 Then
                    rit = nodo.mat(indY - nodo.Madd1, indX - nodo.Nadd1).Clone
                End If
        End Select
        Return rit
    End Function

    ''' <summary>
    ''' Stores a Clone of mtr where GetMat reads, but restores the cell's previous Spess when it was
    ''' positive, so layer thickness stays with the grid and only a zero-thickness cell takes
    ''' mtr.Spess; mtr itself is left unchanged.
    ''' </summary>
    Protected Overrides Sub SetMat(ByVal indX As Integer, ByVal indY As Integer, ByRef mtr As ClsMateriale)
        Dim bit As Double
        Select Case indY
            Case 0 To nodo.Madd1 - 1
                bit = nodo.mat(nodo.M + nodo.Madd1 + nodo.Madd - 1 - indY, indX - nodo.Nadd1).Spess
                nodo.mat(nodo.M + nodo.Madd1 + nodo.Madd - 1 - indY, indX - nodo.Nadd1) = mtr.Clone
                If bit > 0 Then
                    nodo.mat(nodo.M + nodo.Madd1 + nodo.Madd - 1 - indY, indX - nodo.Nadd1).Spess = bit
                End If

            Case nodo.Madd1 To nodo.Madd1 + nodo.M - 1
                Select Case indX
                    Case 0 To nodo.Nadd1 - 1
                        bit = nodo.mat(indY - nodo.Madd1, nodo.N + nodo.Nadd1 + nodo.Nadd - 1 - indX).Spess
                        nodo.mat(indY - nodo.Madd1, nodo.N + nodo.Nadd1 + nodo.Nadd - 1 - indX) = mtr.Clone
                        If bit > 0 Then
                            nodo.mat(indY - nodo.Madd1, nodo.N + nodo.Nadd1 + nodo.Nadd - 1 - indX).Spess = bit
                        End If
                    Case nodo.Nadd1 To nodo.Nadd1 + nodo.Nadd - 1
                        bit = nodo.mat(indY - nodo.Madd1, indX - nodo.Nadd1).Spess
                        nodo.mat(indY - nodo.Madd1, indX - nodo.Nadd1) = mtr.Clone
                        If bit > 0 Then
                            nodo.mat(indY - nodo.Madd1, indX - nodo.Nadd1).Spess = bit
                        End If
                    Case (nodo.Nadd1 + nodo.Nadd)
                        bit = mSolDx.materiali(indY - nodo.Madd1).Spess
                        mSolDx.materiali(indY - nodo.Madd1) = mtr.Clone
                        If bit > 0 Then
                            mSolDx.materiali(indY - nodo.Madd1).Spess = bit
                        End If
                End Select
            Case nodo.M + nodo.Madd1 To nodo.M + nodo.Madd1 + nodo.Madd - 1
                bit = nodo.mat(indY - nodo.Madd1, indX - nodo.Nadd1).Spess
                nodo.mat(indY - nodo.Madd1, indX - nodo.Nadd1) = mtr.Clone
                If bit > 0 Then
                    nodo.mat(indY - nodo.Madd1, indX - nodo.Nadd1).Spess = bit
                End If
        End Select
        ' Recomputes the wall U values after every write.
        CalcSpess()
    End Sub

End Class
