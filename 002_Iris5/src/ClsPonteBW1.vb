' Builds a grid of layered materials and turns it into finite-element input. mParInf supplies the
' columns and mSolDx the rows. nodo.mat holds every cell plus two extra bands each way: Madd and
' Madd1 rows, Nadd and Nadd1 columns. Each column's thickness is stored in row 0 and each row's
' thickness in column 0. GetMat, SetMat, DivStrato and ElimStrato turn a displayed grid position
' into those indices and edit it; ValidaMat reports problem cells in the same coordinates. For
' meshing, CalcDelta sets per-band element counts, Ridim groups them into elFin.N and elFin.M, and
' DefDeltaElFin and DefLambda then write element sizes and cell properties in one shared order.
Imports it.zenvozo.base

''' <summary>
''' Declares no fields of its own; every method reads and writes the inherited mParSup, mParInf,
''' mSolDx, nodo, elFin, cli, mNfix and mSpessParSup.
''' </summary>
Public Class ClsPonteBW1
    Inherits ClsPonte

    ''' <summary>
    ''' Chooses the surface resistance values for one side (Index 0, 1 or 2) from the cli settings.
    ''' A Bint of 0 for that side puts elFin.Rse on both faces meeting there; any other value
    ''' switches to one of the elFin inside values.
    ''' </summary>
    Public Overrides Sub DefRs(Index As Integer)
        Select Case Index
            Case 0
                ' Side 0 sets the same face value on mParSup and mParInf; a nonzero Bint(0) gives
                ' both RsiV.
                If cli.Bint(0) = 0 Then
                    'ambiente unico verticale
                    mParSup.Rse = elFin.Rse
                    mParInf.Rse = elFin.Rse
                Else
                    mParSup.Rse = elFin.RsiV
                    mParInf.Rse = elFin.RsiV
                End If
            Case 1
                ' Side 1 sets the inner face of mSolDx and of mParInf. With a separate
                ' environment, mSolDx takes RsiOb only when Temper(2) is strictly greater than
                ' Temper(1), so equal temperatures give RsiOa.
                If cli.Bint(1) = 0 Then
                    'ambiente unico orizzontale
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
                ' Side 2 sets the outer face of mSolDx and the inner face of mParSup. The test
                ' here is >=, so equal temperatures give RsiOb, unlike side 1.
                If cli.Bint(2) = 0 Then
                    'ambiente unico orizzontale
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
        End Select
        ' U depends on the values just assigned, so all three components recompute it. This runs
        ' for any Index, so a value outside 0 to 2 only refreshes U.
        mParSup.CalcU()
        mParInf.CalcU()
        mSolDx.CalcU()
    End Sub


    ''' <summary>
    ''' Refreshes the totals of mParInf and mSolDx and derives mParSup.U from the outermost Madd1
    ''' row that has thickness. That row is treated as one layer per mParInf column, in series: U =
    ''' 1 / (Rse + RsiV + sum of column thickness / cell Lambda). For example, with Rse 0.04, RsiV
    ''' 0.13 and one 0.3 column whose cell has Lambda 0.5, the sum is 0.17 + 0.6 = 0.77 and U is
    ''' about 1.3.
    ''' </summary>
    Public Overrides Sub CalcSpess()
        Dim iMatSp As Integer
        mParInf.CalcTot()
        mSolDx.CalcTot()
        ' A zero product means one of the two totals is zero. The method then returns before
        ' touching mParSup.U or mSpessParSup, so both keep their previous values.
        If mParInf.Spess * mSolDx.Spess = 0 Then Exit Sub

        ' The two surface terms start the sum. If no usable Madd1 row is found below, U becomes
        ' the reciprocal of these alone.
        Dim mU As Double = elFin.Rse + elFin.RsiV

        'trova l'elemento finale dello strato in alto
        iMatSp = nodo.Madd1 - 1
        'richiamata osniega gestione nodi aggiuntivi
        Do While nodo.mat(nodo.M + nodo.Madd + iMatSp, 0).Spess = 0
            ' Steps from the last Madd1 row toward the first, past rows whose thickness (kept in
            ' column 0) is zero. Reaching -1 means every Madd1 row had zero thickness.
            iMatSp -= 1
            If iMatSp = -1 Then Exit Do
        Loop

        If iMatSp >= 0 Then
            mSpessParSup = 0
            For i As Integer = 0 To mParInf.materiali.Count - 1
                ' Void cells (Lambda 0) are skipped, so they add neither resistance nor thickness.
                ' The thickness used is the mParInf layer's, because column widths come from
                ' mParInf.
                If nodo.mat(nodo.M + nodo.Madd + iMatSp, i).Lambda > 0 Then
                    mU += mParInf.materiali(i).Spess / nodo.mat(nodo.M + nodo.Madd + iMatSp, i).Lambda
                    ' mSpessParSup ends up as the width of the solid part of that row only.
                    mSpessParSup += mParInf.materiali(i).Spess
                End If
            Next
        End If
        ' Reached with iMatSp below 0 too, giving U = 1 / (Rse + RsiV).
        mParSup.U = 1 / mU
    End Sub

    ''' <summary>
    ''' After the base step, gives each extra column and row an element count proportional to its
    ''' thickness. Columns are measured against the mParInf total and rows against the mSolDx total;
    ''' element size is thickness / count. For example, mNfix 10, a 0.1 column and an mParInf total
    ''' of 0.3 give 10 × 0.1 / 0.3 = 3.33, stored as 3 with deltaX about 0.033. Bands of zero
    ''' thickness keep whatever nX, nY and deltas they had.
    ''' </summary>
    Protected Overrides Sub CalcDelta()
        MyBase.CalcDelta()
        Dim n As Integer
        For indStr As Integer = nodo.N To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
            If nodo.mat(0, indStr).Spess > 0 Then
                ' Assigning the Double result to an Integer rounds to the nearest whole number,
                ' with ties to even: 2.5 becomes 2 and 3.5 becomes 4.
                n = mNfix * nodo.mat(0, indStr).Spess / mParInf.Spess
                ' A thin band would round to 0. Forcing 1 keeps every band at least one element
                ' wide and avoids dividing by zero on the next line.
                If n < 1 Then n = 1
                nodo.mat(0, indStr).nX = n
                nodo.mat(0, indStr).deltaX = nodo.mat(0, indStr).Spess / n
            End If
        Next
        For indStr As Integer = nodo.M To nodo.M + nodo.Madd + nodo.Madd1 - 1
            If nodo.mat(indStr, 0).Spess > 0 Then
                n = mNfix * nodo.mat(indStr, 0).Spess / mSolDx.Spess
                If n < 1 Then n = 1
                nodo.mat(indStr, 0).nY = n
                nodo.mat(indStr, 0).deltaY = nodo.mat(indStr, 0).Spess / n
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes elFin.deltaX and elFin.deltaY as 1-based sequences. x runs through the Nadd1 columns
    ''' from last to first, then the mParInf layers, then the Nadd columns. y leaves slots 1 to
    ''' mNfix, then runs through the Madd rows from last to first, the mSolDx layers from last to
    ''' first, and the Madd1 rows from first to last. DefLambda walks cells in this same order, so
    ''' changing one order means changing the other.
    ''' </summary>
    Protected Overrides Sub DefDeltaElFin()
        Dim ind As Integer
        Dim iFin As Integer
        For j As Integer = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 To nodo.N + nodo.Nadd Step -1
            ' iFin is never assigned before this point, so it starts at 0 and the first element
            ' gets index 1.
            ind = iFin + 1
            iFin += nodo.mat(0, j).nX
            For iel As Integer = ind To iFin
                elFin.deltaX(iel) = nodo.mat(0, j).deltaX
            Next
        Next
        For i As Integer = 0 To mParInf.materiali.Count - 1
            ind = iFin + 1
            iFin += mParInf.materiali(i).nX
            For iel As Integer = ind To iFin
                elFin.deltaX(iel) = mParInf.materiali(i).deltaX
            Next
        Next
        For j As Integer = nodo.N To nodo.N + nodo.Nadd - 1
            ind = iFin + 1
            iFin += nodo.mat(0, j).nX
            For iel As Integer = ind To iFin
                elFin.deltaX(iel) = nodo.mat(0, j).deltaX
            Next
        Next
        ' The offset argument is built from the counts Ridim stored in elFin.N and from nTot.
        ' Ridim must therefore have run on the current layout. elFin must also be a ClsElFinBW1,
        ' or the CType cast throws InvalidCastException.
        elFin.MeshGeom(5, mNfix, mSolDx.Lungh, elFin.deltaX, elFin.N(0) + elFin.N(1) + elFin.N(2) + CType(elFin, ClsElFinBW1).nTot + elFin.N(elFin.dimN - 1) + elFin.N(elFin.dimN) - mNfix, False)

        elFin.MeshGeom(5, mNfix, mParInf.Lungh, elFin.deltaY, 0, True)
        ' Filling resumes after the first mNfix slots of deltaY; this method never writes those
        ' slots itself.
        iFin = mNfix
        For i As Integer = nodo.M + nodo.Madd - 1 To nodo.M Step -1
            ind = iFin + 1
            iFin += nodo.mat(i, 0).nY
            For iel As Integer = ind To iFin
                elFin.deltaY(iel) = nodo.mat(i, 0).deltaY
            Next
        Next
        For i As Integer = mSolDx.materiali.Count - 1 To 0 Step -1
            ind = iFin + 1
            iFin += mSolDx.materiali(i).nY
            For iel As Integer = ind To iFin
                elFin.deltaY(iel) = mSolDx.materiali(i).deltaY
            Next
        Next
        For i As Integer = nodo.M + nodo.Madd To nodo.M + nodo.Madd + nodo.Madd1 - 1
            ind = iFin + 1
            iFin += nodo.mat(i, 0).nY
            For iel As Integer = ind To iFin
                elFin.deltaY(iel) = nodo.mat(i, 0).deltaY
            Next
        Next
    End Sub

    ''' <summary>
    ''' Fills elFin.lambda and elFin.mu1 (the reciprocal of Mu) one cell at a time, row by row, in
    ''' the x and y order used by DefDeltaElFin. indice advances only for cells actually written, so
    ''' cells skipped as void get no slot and the arrays stay without gaps.
    ''' </summary>
    Protected Overrides Sub DefLambda()
        Dim indice As Integer
        Dim indY As Integer = mNfix
        Dim indDisMat As Integer
        Dim indX As Integer
        Dim indIniY As Integer
        ' First band: mNfix rows spanning only the mParInf layers, each layer repeated over its nX
        ' cells. Layers with Lambda 0 produce no cells here.
        For iY As Integer = 1 To indY
            indX = 0
            For i As Integer = 0 To mParInf.materiali.Count - 1
                If mParInf.materiali(i).Lambda > 0 Then
                    indDisMat = indX + 1
                    indX += mParInf.materiali(i).nX
                    For index As Integer = indDisMat To indX
                        indice += 1
                        elFin.lambda(indice) = mParInf.materiali(i).Lambda
                        elFin.mu1(indice) = 1 / mParInf.materiali(i).Mu
                    Next
                End If
            Next
        Next
        ' Madd rows, from last to first. Each covers the Nadd1 columns in reverse, then the
        ' mParInf columns, then the Nadd columns, taking values from nodo.mat.
        For m As Integer = nodo.M + nodo.Madd - 1 To nodo.M Step -1
            indIniY = indY + 1
            indY += nodo.mat(m, 0).nY
            For iY As Integer = indIniY To indY
                indX = 0
                For n As Integer = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 To nodo.N + nodo.Nadd Step -1
                    If nodo.mat(m, n).Lambda > 0 Then
                        indDisMat = indX + 1
                        indX += nodo.mat(0, n).nX
                        For iX As Integer = indDisMat To indX
                            indice += 1
                            elFin.lambda(indice) = nodo.mat(m, n).Lambda
                            elFin.mu1(indice) = 1 / nodo.mat(m, n).Mu
                        Next
                    End If
                Next
                ' The mParInf layer's Lambda decides whether these cells exist, but their values
                ' come from this row's nodo.mat cell.
                For n As Integer = 0 To mParInf.materiali.Count - 1
                    If mParInf.materiali(n).Lambda > 0 Then
                        indDisMat = indX + 1
                        indX += mParInf.materiali(n).nX
                        For iX As Integer = indDisMat To indX
                            indice += 1
                            elFin.lambda(indice) = nodo.mat(m, n).Lambda
                            elFin.mu1(indice) = 1 / nodo.mat(m, n).Mu
                        Next
                    End If
                Next
                For n2 As Integer = nodo.N To nodo.N + nodo.Nadd - 1
                    If nodo.mat(m, n2).Lambda > 0 Then
                        indDisMat = indX + 1
                        indX += nodo.mat(0, n2).nX
                        For iX As Integer = indDisMat To indX
                            indice += 1
                            elFin.lambda(indice) = nodo.mat(m, n2).Lambda
                            elFin.mu1(indice) = 1 / nodo.mat(m, n2).Mu
                        Next
                    End If
                Next
            Next
        Next
        ' mSolDx layers from last to first. Row m of nodo.mat lines up with layer m.
        For m As Integer = mSolDx.materiali.Count - 1 To 0 Step -1
            indIniY = indY + 1
            indY += mSolDx.materiali(m).nY
            For iY As Integer = indIniY To indY
                indX = 0
                ' The Nadd1 block is written only when the row's first Nadd1 cell is solid.
                ' ValidaMat can fill that cell's Lambda from its neighbours when the column has no
                ' width, so it still tells whether the block has material.
                If nodo.Nadd1 > 0 Then
                    If nodo.mat(m, nodo.N + nodo.Nadd).Lambda > 0 Then
                        For i As Integer = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 To nodo.N + nodo.Nadd Step -1
                            indDisMat = indX + 1
                            indX += nodo.mat(0, i).nX
                            If nodo.mat(m, i).Lambda > 0 Then
                                For n As Integer = indDisMat To indX
                                    indice += 1
                                    elFin.lambda(indice) = nodo.mat(m, i).Lambda
                                    elFin.mu1(indice) = 1 / nodo.mat(m, i).Mu
                                Next
                            End If
                        Next
                    End If
                End If
                ' In these rows the core and Nadd columns are written for every layer without a
                ' Lambda test, so every such position takes a slot.
                For n2 As Integer = 0 To mParInf.materiali.Count - 1
                    indDisMat = indX + 1
                    indX += mParInf.materiali(n2).nX
                    For iX As Integer = indDisMat To indX
                        indice += 1
                        elFin.lambda(indice) = nodo.mat(m, n2).Lambda
                        elFin.mu1(indice) = 1 / nodo.mat(m, n2).Mu
                    Next
                Next
                For n2 As Integer = nodo.N To nodo.N + nodo.Nadd - 1
                    indDisMat = indX + 1
                    indX += nodo.mat(0, n2).nX
                    For iX As Integer = indDisMat To indX
                        indice += 1
                        elFin.lambda(indice) = nodo.mat(m, n2).Lambda
                        elFin.mu1(indice) = 1 / nodo.mat(m, n2).Mu
                    Next
                Next
                ' The last mNfix cells of each row carry the mSolDx layer itself.
                indDisMat = indX + 1
                indX += mNfix
                For iX As Integer = indDisMat To indX
                    indice += 1
                    elFin.lambda(indice) = mSolDx.materiali(m).Lambda
                    elFin.mu1(indice) = 1 / mSolDx.materiali(m).Mu
                Next
            Next
        Next
        ' Madd1 rows, from first to last. They hold only Nadd1 and mParInf columns, and only cells
        ' whose nodo.mat material is solid.
        For m As Integer = nodo.M + nodo.Madd To nodo.M + nodo.Madd + nodo.Madd1 - 1
            indIniY = indY + 1
            indY += nodo.mat(m, 0).nY
            For iY As Integer = indIniY To indY
                indX = 0
                If nodo.Nadd1 > 0 Then
                    For i As Integer = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 To nodo.N + nodo.Nadd Step -1
                        If nodo.mat(m, i).Lambda > 0 Then
                            indDisMat = indX + 1
                            indX += nodo.mat(0, i).nX
                            For iX As Integer = indDisMat To indX
                                indice += 1
                                elFin.lambda(indice) = nodo.mat(m, i).Lambda
                                elFin.mu1(indice) = 1 / nodo.mat(m, i).Mu
                            Next
                        End If
                    Next
                End If
                For i As Integer = 0 To mParInf.materiali.Count - 1
                    If nodo.mat(m, i).Lambda > 0 Then
                        indDisMat = indX + 1
                        indX += mParInf.materiali(i).nX
                        For iX As Integer = indDisMat To indX
                            indice += 1
                            elFin.lambda(indice) = nodo.mat(m, i).Lambda
                            elFin.mu1(indice) = 1 / nodo.mat(m, i).Mu
                        Next
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns the overall sizes. Element 0 is mParInf.Lungh plus the mSolDx thickness plus every
    ''' Madd and Madd1 row thickness. Element 1 is mSolDx.Lungh plus the mParInf thickness plus
    ''' every Nadd and Nadd1 column thickness. With the constructor's bands the rows add 0.1 + 0.1
    ''' and the columns 0.1 + 0.5.
    ''' </summary>
    Public Overrides Function DimPonte() As Double()
        Dim result(1) As Double
        ' Run first so that the Spess totals of mParInf and mSolDx are current.
        CalcSpess()
        ' Any exception is swallowed, and the partly summed array is returned.
        Try
            result(0) = mParInf.Lungh + mSolDx.Spess
            For m1 As Integer = nodo.M To nodo.M + nodo.Madd + nodo.Madd1 - 1
                result(0) += nodo.mat(m1, 0).Spess
            Next
            result(1) = mSolDx.Lungh + mParInf.Spess
            For n As Integer = nodo.N To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                result(1) += nodo.mat(0, n).Spess
            Next
        Catch ex As Exception
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Splits the layer or band at a displayed grid position (GetMat's coordinates) into two halves
    ''' of equal thickness. It raises the matching count (N, Madd1, Nadd1, Nadd, M or Madd) by one.
    ''' Neighbouring rows or columns of nodo.mat are copied one place outward, so the new band
    ''' starts as a copy of the split one. In core rows, positions under the mParInf columns match
    ''' no inner case and change nothing.
    ''' </summary>
    Public Overrides Sub DivStrato(ByVal indOrizz As Integer, ByVal indVert As Integer)
        Dim ptr As ClsMateriale
        Select Case indVert
            Case 0, nodo.M + nodo.Madd + nodo.Madd1 + 1
                'sto sulla parte inferiore
                ptr = mParInf.materiali(indOrizz - nodo.Nadd1).Clone
                ptr.Spess = 0.5 * ptr.Spess
                mParInf.materiali(indOrizz - nodo.Nadd1).Spess = ptr.Spess
                mParInf.materiali.Insert(indOrizz - nodo.Nadd1, ptr)
                'aggiunta di un elemento alla matrice e aggiornamento 
                nodo.N += 1
                For i1 As Integer = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                    ' Copies run from the high end down, so each source column is read before it
                    ' is overwritten.
                    For i2 As Integer = nodo.N - 1 To indOrizz - nodo.Nadd1 + 1 Step -1
                        nodo.mat(i1, i2) = nodo.mat(i1, i2 - 1).Clone
                    Next
                Next
            Case 1 To nodo.Madd1
                ' Madd1 rows are displayed in reverse, so displayed row indVert maps to stored row
                ' M+Madd+Madd1-indVert. Its thickness lives in column 0.
                nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indVert, 0).Spess = 0.5 * nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indVert, 0).Spess
                nodo.Madd1 += 1
                For i1 As Integer = nodo.M + nodo.Madd + nodo.Madd1 - 1 To nodo.M + nodo.Madd + nodo.Madd1 - indVert Step -1
                    For i2 As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                        nodo.mat(i1, i2) = nodo.mat(i1 - 1, i2).Clone
                    Next
                Next
            Case nodo.Madd1 + 1 To nodo.Madd1 + nodo.M
                Select Case indOrizz
                    Case 0 To nodo.Nadd1 - 1
                        ' Nadd1 columns are displayed in reverse as well: displayed column 0 is
                        ' the last stored Nadd1 column.
                        nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indOrizz).Spess = 0.5 * nodo.mat(0, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indOrizz).Spess
                        nodo.Nadd1 += 1
                        For i1 As Integer = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indOrizz Step -1
                            For i2 As Integer = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                                nodo.mat(i2, i1) = nodo.mat(i2, i1 - 1).Clone
                            Next
                        Next
                    Case nodo.Nadd1 + nodo.N To nodo.Nadd1 + nodo.N + nodo.Nadd - 1
                        nodo.mat(0, indOrizz - nodo.Nadd1).Spess = 0.5 * nodo.mat(0, indOrizz - nodo.Nadd1).Spess
                        nodo.Nadd += 1
                        'per l'inserimento verso l'alto
                        'per l'inserimento verso il basto è sbagliato
                        For i1 As Integer = nodo.N + nodo.Nadd - 1 To indOrizz - nodo.Nadd1 + 1 Step -1
                            ' Only rows 0 to M are copied for an Nadd split.
                            For i2 As Integer = 0 To nodo.M
                                nodo.mat(i2, i1) = nodo.mat(i2, i1 - 1).Clone
                            Next
                        Next
                    Case nodo.Nadd1 + nodo.N + nodo.Nadd
                        ' Splitting an mSolDx layer adds a row to the core block, so M grows and
                        ' the rows after the split are copied one place down.
                        ptr = mSolDx.materiali(indVert - nodo.Madd1 - 1).Clone
                        ptr.Spess = 0.5 * ptr.Spess
                        mSolDx.materiali(indVert - nodo.Madd1 - 1).Spess = ptr.Spess
                        mSolDx.materiali.Insert(indVert - nodo.Madd1 - 1, ptr)
                        'aggiunta dell'elemento e aggiornamento
                        nodo.M += 1
                        For i1 As Integer = nodo.M - 1 To indVert - nodo.Madd1 Step -1
                            For i2 As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                nodo.mat(i1, i2) = nodo.mat(i1 - 1, i2).Clone
                            Next
                        Next
                End Select
            Case nodo.Madd1 + nodo.M + 1 To nodo.Madd1 + nodo.M + nodo.Madd
                ' Madd rows are displayed in stored order, so indVert-Madd1-1 is the stored row.
                nodo.mat(indVert - nodo.Madd1 - 1, 0).Spess = 0.5 * nodo.mat(indVert - nodo.Madd1 - 1, 0).Spess
                nodo.Madd += 1
                For i1 As Integer = nodo.M + nodo.Madd - 1 To indVert - nodo.Madd1 Step -1
                    For i2 As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                        nodo.mat(i1, i2) = nodo.mat(i1 - 1, i2).Clone
                    Next
                Next

        End Select
    End Sub

    ''' <summary>
    ''' Returns True unless a solid layer (Lambda &gt; 0) lies beyond index in the chosen direction.
    ''' Kind 0 checks mParInf layers after index. Kind 2 checks mParSup layers after index, counting
    ''' with mParInf's length. Kind 3 checks core rows after index when bDir is -1 and before it
    ''' otherwise. Any other kind returns True.
    ''' </summary>
    Public Overrides Function Best(bStrutt As Byte, bDir As Integer, index As Integer) As Boolean
        Best = True
        Select Case bStrutt
            Case 0 '0=bordo inferiore 1=bordo superiore
                For i As Integer = mParInf.materiali.Count - 1 To index + 1 Step -1
                    If mParInf.materiali(i).Lambda > 0 Then
                        Best = False
                        Exit For
                    End If
                Next
            Case 2
                For i As Integer = mParInf.materiali.Count - 1 To index + 1 Step -1
                    If mParSup.materiali(i).Lambda > 0 Then
                        Best = False
                        Exit For
                    End If
                Next
            Case 3

                If bDir = -1 Then ' verso destra
                    For i As Integer = mSolDx.materiali.Count - 1 To index + 1 Step -1
                        ' Summing over the first and every later Nadd1 cell lets one test cover
                        ' the whole Nadd1 block of row i.
                        Dim ptr_sum As Double = nodo.mat(i, nodo.N + nodo.Nadd).Lambda
                        For i1 As Integer = nodo.N + nodo.Nadd + 1 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                            ptr_sum += nodo.mat(i, i1).Lambda
                        Next
                        If ptr_sum > 0 Then
                            Best = False
                            Exit For
                        End If
                    Next
                Else 'verso sinistra
                    For i As Integer = 0 To index - 1
                        Dim ptr_sum As Double = nodo.mat(i, nodo.N + nodo.Nadd).Lambda
                        For i1 As Integer = nodo.N + nodo.Nadd + 1 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                            ptr_sum += nodo.mat(i, i1).Lambda
                        Next
                        If ptr_sum > 0 Then
                            Best = False
                            Exit For
                        End If
                    Next
                End If
        End Select
    End Function

    ''' <summary>
    ''' Removes or empties what sits at a displayed grid position after a Yes/No prompt; answering
    ''' No changes nothing. A core layer of mParInf or mSolDx is removed from its list, the matching
    ''' nodo.mat columns or rows shift inward, and N or M drops by one. The last remaining layer is
    ''' only emptied with Annulla. For extra bands, the position decides whether a whole column or
    ''' row is deleted or a single cell is emptied.
    ''' </summary>
    Public Overrides Sub ElimStrato(indOrizz As Integer, indVert As Integer)
        Dim i1 As Integer
        Dim i2 As Integer
        Dim spessore As Double
        Select Case indVert
            Case 0
                ' On the top row, both lists lose the layer when Best finds a solid mParSup layer
                ' further on, or when the mParInf layer is void. Otherwise only the mParSup layer
                ' is emptied, along with the cells below it in Madd1 rows whose cell in the last
                ' Nadd column is void.
                If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                If Best(2, -1, indOrizz - nodo.Nadd1) Then
                    If mParInf.materiali(indOrizz - nodo.Nadd1).Lambda = 0 Then
                        If nodo.N = 1 Then
                            mParInf.materiali(0).Annulla()
                            mParSup.materiali(0).Annulla()
                        Else
                            mParInf.materiali.RemoveAt(indOrizz - nodo.Nadd1)
                            mParSup.materiali.RemoveAt(indOrizz - nodo.Nadd1)
                            For i2 = indOrizz - nodo.Nadd1 + 1 To nodo.N - 1
                                For i1 = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                                    ' Column 0 also stores each row's thickness. When column 1
                                    ' moves into column 0, that thickness is kept while the rest
                                    ' of the cell is replaced.
                                    If i2 = 1 Then
                                        spessore = nodo.mat(i1, i2 - 1).Spess    'queste tre righe 
                                        nodo.mat(i1, i2 - 1) = nodo.mat(i1, i2).Clone
                                        nodo.mat(i1, i2 - 1).Spess = spessore    'per salvaguardare gli spessori
                                    Else
                                        nodo.mat(i1, i2 - 1) = nodo.mat(i1, i2).Clone
                                    End If
                                Next
                            Next
                            nodo.N = nodo.N - 1
                        End If
                    Else
                        mParSup.materiali(indOrizz - nodo.Nadd1).Annulla()
                        For i2 = nodo.Madd To nodo.Madd + nodo.Madd1 - 1
                            If nodo.mat(nodo.M + i2, nodo.N + nodo.Nadd - 1).Lambda = 0 Then
                                nodo.mat(nodo.M + i2, indOrizz - nodo.Nadd1).Annulla()
                            End If
                        Next
                    End If
                Else
                    If nodo.N = 1 Then
                        mParInf.materiali(0).Annulla()
                        mParSup.materiali(0).Annulla()
                    Else
                        mParInf.materiali.RemoveAt(indOrizz - nodo.Nadd1)
                        mParSup.materiali.RemoveAt(indOrizz - nodo.Nadd1)
                        For i2 = indOrizz - nodo.Nadd1 + 1 To nodo.N - 1
                            For i1 = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                                If i2 = 1 Then
                                    spessore = nodo.mat(i1, i2 - 1).Spess    'queste tre righe 
                                    nodo.mat(i1, i2 - 1) = nodo.mat(i1, i2).Clone
                                    nodo.mat(i1, i2 - 1).Spess = spessore    'per salvaguardare gli spessori
                                Else
                                    nodo.mat(i1, i2 - 1) = nodo.mat(i1, i2).Clone
                                End If
                            Next
                        Next
                        nodo.N = nodo.N - 1
                    End If
                End If
            ' Madd1 rows use the reversed row mapping of GetMat; only the cell is emptied and no
            ' count changes.
            Case 1 To nodo.Madd1 - 1
                If indOrizz < nodo.Nadd1 Then
                    If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                    nodo.mat(nodo.Madd1 + nodo.M + nodo.Madd - indVert, nodo.Nadd1 + nodo.N + nodo.Nadd - 1 - indOrizz).Annulla()
                Else
                    If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                    nodo.mat(nodo.Madd1 + nodo.M + nodo.Madd - indVert, indOrizz - nodo.Nadd1).Annulla()
                End If
            Case nodo.Madd1
                If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                If indOrizz < nodo.Nadd1 Then
                    nodo.mat(nodo.M + nodo.Madd, nodo.Nadd1 + nodo.N + nodo.Nadd - 1 - indOrizz).Annulla()
                Else
                    nodo.mat(nodo.M + nodo.Madd, indOrizz - nodo.Nadd1).Annulla()
                End If
            Case nodo.Madd1 + 1 To nodo.Madd1 + nodo.M
                Select Case indOrizz
                    ' In core rows, an outer Nadd1 column is deleted whole: columns shift left
                    ' over rows 0 to M-1 and Nadd1 drops by one.
                    Case 0 To nodo.Nadd1 - 2
                        If MessageBox.Show("Eliminare l'intera colonna?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                        For i2 = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indOrizz To nodo.N + nodo.Nadd + nodo.Nadd1 - 2
                            For i1 = 0 To nodo.M - 1
                                nodo.mat(i1, i2) = nodo.mat(i1, i2 + 1).Clone
                            Next
                        Next
                        nodo.Nadd1 -= 1
                    ' The innermost displayed Nadd1 column (stored N+Nadd) empties this row across
                    ' every Nadd1 column. This happens only when Best finds no solid Nadd1 cell on
                    ' at least one side of the row.
                    Case nodo.Nadd1 - 1
                        If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                        If Best(3, 1, indVert - nodo.Madd1 - 1) Or Best(3, -1, indVert - nodo.Madd1 - 1) Then
                            For i1 = nodo.N + nodo.Nadd To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                nodo.mat(indVert - nodo.Madd1 - 1, i1).Annulla()
                            Next
                        End If
                    ' Nadd columns after the first are deleted whole. The first Nadd column and
                    ' the mParInf columns have no branch in core rows, so choosing them does
                    ' nothing.
                    Case nodo.Nadd1 + nodo.N + 1 To nodo.Nadd1 + nodo.N + nodo.Nadd - 1
                        If MessageBox.Show("Eliminare l'intera colonna?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                        For i2 = indOrizz - nodo.Nadd1 To nodo.N + nodo.Nadd - 2
                            For i1 = 0 To nodo.M - 1
                                nodo.mat(i1, i2) = nodo.mat(i1, i2 + 1).Clone
                            Next
                        Next
                        nodo.Nadd -= 1
                    Case nodo.Nadd1 + nodo.N + nodo.Nadd
                        If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                        ' Row 0 stores each column's thickness, so when row 1 moves into row 0
                        ' that thickness is kept.
                        If nodo.M = 1 Then
                            mSolDx.materiali(0).Annulla()
                        Else
                            mSolDx.materiali.RemoveAt(indVert - nodo.Madd1 - 1)
                            For i1 = indVert - nodo.Madd1 To nodo.M - 1
                                For i2 = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                    If i1 = 1 Then
                                        spessore = nodo.mat(i1 - 1, i2).Spess    'queste tre righe 
                                        nodo.mat(i1 - 1, i2) = nodo.mat(i1, i2).Clone
                                        nodo.mat(i1 - 1, i2).Spess = spessore    'per salvaguardare gli spessori
                                    Else
                                        nodo.mat(i1 - 1, i2) = nodo.mat(i1, i2).Clone
                                    End If
                                Next
                            Next
                            nodo.M -= 1
                        End If
                End Select
            Case nodo.Madd1 + nodo.M + 1 To nodo.M + nodo.Madd + nodo.Madd1
                Select Case indOrizz
                    Case 0 To nodo.Nadd1 - 1
                        If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                        nodo.mat(indVert - 1 - nodo.Madd1, nodo.Nadd1 + nodo.N + nodo.Nadd - 1 - indOrizz).Annulla()
                    ' Choosing a core column on a Madd row deletes that whole row and lowers Madd.
                    Case nodo.Nadd1 To nodo.Nadd1 + nodo.N - 1
                        If MessageBox.Show("Eliminare l'intera riga?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                        For i1 = indVert - nodo.Madd1 - 1 To nodo.M + nodo.Madd - 2
                            For i2 = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                                nodo.mat(i1, i2) = nodo.mat(i1 + 1, i2).Clone
                            Next
                        Next
                        nodo.Madd -= 1
                    Case nodo.Nadd1 + nodo.N To nodo.Nadd1 + nodo.N + nodo.Nadd - 1
                        If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub

                        nodo.mat(indVert - 1 - nodo.Madd1, indOrizz - nodo.Nadd1).Annulla()
                        ' Emptying the first Nadd cell also clears this row's cells under void
                        ' mParInf layers. The scan starts at the last layer and stops at the first
                        ' solid one; Lambda is read as a Boolean here, true when nonzero.
                        If indOrizz = nodo.Nadd1 + nodo.N Then
                            For i1 = mParInf.materiali.Count - 1 To 0 Step -1
                                If mParInf.materiali(i1).Lambda Then Exit For
                                nodo.mat(indVert - 1 - nodo.Madd1, i1).Annulla()
                            Next
                        End If
                End Select
            ' The bottom row removes the layer from mParInf only; mParSup keeps its layer.
            Case nodo.M + nodo.Madd + nodo.Madd1 + 1
                If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                If nodo.N = 1 Then
                    mParInf.materiali(0).Annulla()
                Else
                    mParInf.materiali.RemoveAt(indOrizz - nodo.Nadd1)
                    For i2 = indOrizz - nodo.Nadd1 + 1 To nodo.N - 1
                        For i1 = 0 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                            If i2 = 1 Then
                                spessore = nodo.mat(i1, i2 - 1).Spess    'queste tre righe 
                                nodo.mat(i1, i2 - 1) = nodo.mat(i1, i2).Clone
                                nodo.mat(i1, i2 - 1).Spess = spessore    'per salvaguardare gli spessori
                            Else
                                nodo.mat(i1, i2 - 1) = nodo.mat(i1, i2).Clone
                            End If
                        Next
                    Next
                    nodo.N = nodo.N - 1
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Groups the element counts of the bands into the x regions of elFin.N and the y regions of
    ''' elFin.M. N(0..5) classify the Nadd1 columns, N(6) to N(Madd1+6) and N(Madd1+7) to N(dimN-2)
    ''' take mParInf columns per Madd1 row, and the last two slots hold the Nadd columns. A region
    ''' one element high is raised to two by doubling nY and halving deltaY, which keeps nY × deltaY
    ''' unchanged. Running CalcDelta again afterwards would undo that adjustment.
    ''' </summary>
    Protected Overrides Sub Ridim()
        Dim i As Integer

        elFin.dimM = nodo.Madd1 + 8
        elFin.dimN = 2 * nodo.Madd1 + 8
        ' ReDim without Preserve clears both arrays, so every slot starts at 0. With Madd1 = 1
        ' they become N(0..10) and M(0..9).
        ReDim elFin.N(elFin.dimN)
        ReDim elFin.M(elFin.dimM)
        'in questa prima versione la fase di dimensionamento è effettuata direttamente qui
        elFin.N(0) = 0 'nX indirizzato sullo zero
        elFin.N(1) = 0 'nX ambiente 1
        elFin.N(2) = 0 'nX ambiente 2
        elFin.N(3) = 0 'primo nX h
        elFin.N(4) = 0
        elFin.N(5) = 0
        If nodo.Nadd1 > 0 Then
            ' Each Nadd1 column is counted twice. N(0)-N(2) sort it by its cells in the last core
            ' row and the first Madd row. N(3)-N(5) sort it by its cells in the first core row and
            ' the first Madd1 row.
            For i = nodo.N + nodo.Nadd To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                If nodo.mat(nodo.M - 1, i).Lambda = 0 Then
                    elFin.N(0) += nodo.mat(0, i).nX
                ElseIf nodo.mat(nodo.M, i).Lambda = 0 Then
                    elFin.N(1) += nodo.mat(0, i).nX
                Else
                    elFin.N(2) += nodo.mat(0, i).nX
                End If
                If nodo.mat(0, i).Lambda = 0 Then
                    elFin.N(3) += nodo.mat(0, i).nX
                ElseIf nodo.mat(nodo.M + nodo.Madd, i).Lambda = 0 Then
                    elFin.N(4) += nodo.mat(0, i).nX
                Else
                    elFin.N(5) += nodo.mat(0, i).nX
                End If

            Next
        End If

        For i = 0 To nodo.Madd1 - 1
            ' M(9 + i) holds the element rows of Madd1 row i; a count of exactly one is raised to
            ' two.
            elFin.M(9 + i) = nodo.mat(nodo.M + nodo.Madd + i, 0).nY
            If elFin.M(9 + i) = 1 Then
                nodo.mat(nodo.M + nodo.Madd + i, 0).nY = 2
                nodo.mat(nodo.M + nodo.Madd + i, 0).deltaY = nodo.mat(nodo.M + nodo.Madd + i, 0).deltaY / 2
                elFin.M(9 + i) = 2
            End If
        Next
        Dim indMat As Integer = 0
        For i = 0 To nodo.Madd1 - 1
            If elFin.M(9 + i) > 0 Then
                ' indMat is not reset between rows, so each Madd1 row carries on from where the
                ' previous one stopped. N(6 + i) gathers the following mParInf columns that are
                ' void in row i or have no thickness.
                While nodo.mat(nodo.M + nodo.Madd + i, indMat).Lambda = 0 Or _
                     mParInf.materiali(indMat).Spess = 0
                    elFin.N(6 + i) += mParInf.materiali(indMat).nX 'strato aggiunto
                    indMat += 1
                    If indMat = mParInf.materiali.Count Then Exit While
                End While
            End If
        Next
        i = nodo.Madd1 + 6
        ' The next slot gathers the columns after that which are solid in the last Madd1 row, or
        ' have no thickness.
        While nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - 1, indMat).Lambda > 0 Or _
                     mParInf.materiali(indMat).Spess = 0
            elFin.N(i) += mParInf.materiali(indMat).nX 'strato aggiunto
            indMat += 1
            If indMat = mParInf.materiali.Count Then Exit While
        End While
        'adesso devo inserire quello aggiuntivo
        indMat = mParInf.materiali.Count - 1
        ' Counting again from the last mParInf layer backward, N(dimN-2-i) gathers the trailing
        ' void or zero-width columns for each Madd1 row.
        For i = 0 To nodo.Madd1 - 1
            If elFin.M(9 + i) > 0 Then

                While nodo.mat(nodo.M + nodo.Madd + i, indMat).Lambda = 0 Or _
                     mParInf.materiali(indMat).Spess = 0
                    elFin.N(elFin.dimN - 2 - i) += mParInf.materiali(indMat).nX 'strato aggiunto
                    indMat -= 1
                    If indMat < 0 Then Exit While
                End While
            End If
        Next
        ' The first Nadd column seeds N(dimN-1) and mNfix seeds N(dimN). Each later Nadd column
        ' joins N(dimN) when its cell in the first Madd row is void, and N(dimN-1) otherwise.
        elFin.N(elFin.dimN - 1) = nodo.mat(0, nodo.N).nX
        elFin.N(elFin.dimN) = mNfix

        For i = 1 To nodo.Nadd - 1
            If nodo.mat(nodo.M, nodo.N + i).Lambda = 0 Then
                elFin.N(elFin.dimN) += nodo.mat(0, nodo.N + i).nX
            Else
                elFin.N(elFin.dimN - 1) += nodo.mat(0, nodo.N + i).nX
            End If
        Next

        elFin.M(0) = mNfix
        elFin.M(1) = 0
        elFin.M(2) = 0
        elFin.M(3) = 0

        ' Madd rows go to M(0) or M(1) according to whether their first Nadd cell is solid. When
        ' the row's first Nadd1 cell is solid and that column has width, M(2) and M(3) make the
        ' same split instead, also treating a zero-width Nadd column as void.
        For i = 0 To nodo.Madd - 1
            If nodo.Nadd1 = 0 Then
                If nodo.mat(nodo.M + i, nodo.N).Lambda = 0 Then
                    elFin.M(0) += nodo.mat(nodo.M + i, 0).nY
                Else
                    elFin.M(1) += nodo.mat(nodo.M + i, 0).nY
                End If
            Else
                If nodo.mat(nodo.M + i, nodo.N + nodo.Nadd).Lambda = 0 Or _
                     nodo.mat(0, nodo.N + nodo.Nadd).Spess = 0 Then
                    If nodo.mat(nodo.M + i, nodo.N).Lambda = 0 Then
                        elFin.M(0) += nodo.mat(nodo.M + i, 0).nY
                    Else
                        elFin.M(1) += nodo.mat(nodo.M + i, 0).nY
                    End If
                Else
                    If nodo.mat(nodo.M + i, nodo.N).Lambda = 0 Or _
                        nodo.mat(0, nodo.N).Spess = 0 Then
                        elFin.M(2) += nodo.mat(nodo.M + i, 0).nY
                    Else
                        elFin.M(3) += nodo.mat(nodo.M + i, 0).nY
                    End If
                End If
            End If
        Next

        ' A region with no width cannot keep any height. If the first Nadd column contributes no x
        ' elements, or its first Madd cell is void, M(1) and M(3) fold into M(0): for example M(0)
        ' 10, M(1) 2, M(3) 0 become 12, 0, 0.
        If elFin.N(elFin.dimN - 1) = 0 Or nodo.mat(nodo.M, nodo.N).Lambda = 0 Then
            elFin.M(0) += elFin.M(1) + elFin.M(3)
            elFin.M(1) = 0
            elFin.M(3) = 0
        End If
        If (elFin.M(1) + elFin.M(3)) = 0 Or nodo.mat(nodo.M, nodo.N).Lambda = 0 Then
            elFin.N(elFin.dimN) += elFin.N(elFin.dimN - 1)
            elFin.N(elFin.dimN - 1) = 0
        End If
        ' The same folding on the Nadd1 side: M(2) and M(3) join M(0). Then N(2) joins N(1) once
        ' M(2) + M(3) is zero.
        If nodo.Nadd1 > 0 Then
            If elFin.N(2) = 0 Or nodo.mat(nodo.M, nodo.N + nodo.Nadd).Lambda = 0 Then
                elFin.M(0) += elFin.M(2) + elFin.M(3)
                elFin.M(2) = 0
                elFin.M(3) = 0
            End If
        End If

        If (elFin.M(2) + elFin.M(3)) = 0 Then
            elFin.N(1) += elFin.N(2)
            elFin.N(2) = 0
        End If

        ' A single element row left in M(1), M(2) or M(3) is doubled on every Madd row that falls
        ' in that region, and the region then reports 2.
        If elFin.M(1) = 1 AndAlso nodo.Nadd1 > 0 Then
            For i = 0 To nodo.Madd - 1
                If (nodo.mat(nodo.M + i, nodo.N + nodo.Nadd).Lambda = 0 Or _
                    nodo.mat(0, nodo.N + nodo.Nadd).Spess = 0) AndAlso _
                    nodo.mat(nodo.M + i, nodo.N).Lambda > 0 Then
                    nodo.mat(nodo.M + i, 0).nY = 2
                    nodo.mat(nodo.M + i, 0).deltaY = nodo.mat(nodo.M + i, 0).deltaY / 2
                    elFin.M(1) = 2
                End If
            Next
        End If
        If elFin.M(2) = 1 Then
            For i = 0 To nodo.Madd - 1
                If Not (nodo.mat(nodo.M + i, nodo.N + nodo.Nadd).Lambda = 0 Or _
                     nodo.mat(0, nodo.N + nodo.Nadd).Spess = 0) AndAlso _
                     (nodo.mat(nodo.M + i, nodo.N).Lambda = 0 Or _
                     nodo.mat(0, nodo.N).Spess = 0) Then
                    nodo.mat(nodo.M + i, 0).nY = 2
                    nodo.mat(nodo.M + i, 0).deltaY = nodo.mat(nodo.M + i, 0).deltaY / 2
                    elFin.M(2) = 2
                End If
            Next
        End If
        If elFin.M(3) = 1 Then
            For i = 0 To nodo.Madd - 1
                If Not (nodo.mat(nodo.M + i, nodo.N + nodo.Nadd).Lambda = 0 Or _
                    nodo.mat(0, nodo.N + nodo.Nadd).Spess = 0) AndAlso _
                    Not (nodo.mat(nodo.M + i, nodo.N).Lambda = 0 Or _
                    nodo.mat(0, nodo.N).Spess = 0) Then
                    nodo.mat(nodo.M + i, 0).nY = 2
                    nodo.mat(nodo.M + i, 0).deltaY = nodo.mat(nodo.M + i, 0).deltaY / 2
                    elFin.M(3) = 2
                End If
            Next
        End If

        elFin.M(4) = 0
        elFin.M(5) = 0
        elFin.M(6) = 0
        ' Without Nadd1 columns, every mSolDx element row goes to M(5).
        If nodo.Nadd1 = 0 Then
            For i = 0 To mSolDx.materiali.Count - 1
                elFin.M(5) += mSolDx.materiali(i).nY
            Next
        Else
            ' parte aggiunta
            i = 0
            ' With Nadd1 columns, mSolDx layers are read from index 0 into up to three consecutive
            ' runs. M(6) runs while the last Nadd1 cell is void, M(5) while the last Nadd1 column
            ' with width is solid, and then M(4). Every run stops at a layer that has thickness
            ' but Lambda 0.
            While i < mSolDx.materiali.Count And _
                (mSolDx.materiali(i).Lambda > 0 Or mSolDx.materiali(i).Spess = 0) And _
                nodo.mat(i, nodo.N + nodo.Nadd + nodo.Nadd1 - 1).Lambda = 0
                elFin.M(6) += mSolDx.materiali(i).nY
                i += 1
                If i = mSolDx.materiali.Count Then Exit While
            End While
            Dim indVert As Integer = nodo.N + nodo.Nadd + nodo.Nadd1 - 1
            ' Steps back from the last Nadd1 column past zero-width ones, never going below the
            ' first Nadd1 column.
            While nodo.mat(0, indVert).Spess = 0 And _
                indVert > nodo.N + nodo.Nadd
                indVert -= 1
            End While
            If i < mSolDx.materiali.Count Then 'si vuole evitare il 9 != 3
                While i < mSolDx.materiali.Count And _
                    (mSolDx.materiali(i).Lambda > 0 Or mSolDx.materiali(i).Spess = 0) And _
                    nodo.mat(i, indVert).Lambda > 0
                    elFin.M(5) += mSolDx.materiali(i).nY
                    i += 1
                    If i = mSolDx.materiali.Count Then Exit While
                End While
            End If

            If i < mSolDx.materiali.Count Then 'si vuole evitare il 9 != 3
                While i < mSolDx.materiali.Count And _
                    (mSolDx.materiali(i).Lambda > 0 Or mSolDx.materiali(i).Spess = 0)
                    elFin.M(4) += mSolDx.materiali(i).nY
                    i += 1
                    If i = mSolDx.materiali.Count Then Exit While
                End While
            End If

        End If
        ' A one-element run is widened the same way on its end layer: index M-1 for M(4) and index
        ' 0 for M(6).
        If elFin.M(4) = 1 Then
            mSolDx.materiali(nodo.M - 1).nY = 2
            mSolDx.materiali(nodo.M - 1).deltaY = mSolDx.materiali(nodo.M - 1).deltaY / 2
            elFin.M(4) = 2
        End If
        If elFin.M(6) = 1 Then
            mSolDx.materiali(0).nY = 2
            mSolDx.materiali(0).deltaY = mSolDx.materiali(0).deltaY / 2
            elFin.M(6) = 2
        End If

        elFin.M(7) = 0
        elFin.M(8) = 0
        ' Madd1 rows go to M(7) when their first Nadd1 cell is solid and to M(8) otherwise;
        ' without Nadd1 columns all of them go to M(8).
        If nodo.Nadd1 > 0 Then
            For i = nodo.M + nodo.Madd To nodo.M + nodo.Madd + nodo.Madd1 - 1
                If nodo.mat(i, nodo.N + nodo.Nadd).Lambda = 0 Then
                    elFin.M(8) += nodo.mat(i, 0).nY
                Else
                    elFin.M(7) += nodo.mat(i, 0).nY
                End If
            Next
        Else
            For i = nodo.M + nodo.Madd To nodo.M + nodo.Madd + nodo.Madd1 - 1
                elFin.M(8) += nodo.mat(i, 0).nY
            Next
        End If
        If elFin.M(7) = 1 Then
            For i = nodo.M + nodo.Madd To nodo.M + nodo.Madd + nodo.Madd1 - 1
                If nodo.mat(i, nodo.N + nodo.Nadd).Lambda > 0 Then
                    nodo.mat(i, 0).nY = 2
                    nodo.mat(i, 0).deltaY = nodo.mat(i, 0).deltaY / 2
                    elFin.M(7) = 2
                End If
            Next
        End If
        ' Called only after every count above is final.
        elFin.Ridim()
    End Sub

    ''' <summary>
    ''' Checks the layout for gaps and detached material and returns at the first problem found.
    ''' ris(0) becomes 1 or 2 when the mParInf or mSolDx list is empty. ris(1) and ris(2) give the
    ''' problem's indX and indY in GetMat's grid coordinates. Some steps also edit the model:
    ''' trailing zero-width Madd1 rows are dropped, and some Lambda values are filled in. With no
    ''' problem, ris is returned as the base left it.
    ''' </summary>
    Public Overrides Function ValidaMat() As Integer()
        Dim ris As Integer() = MyBase.ValidaMat()
        If mParInf.materiali.Count = 0 Then
            ris(0) = 1
            Return ris
        End If

        If mSolDx.materiali.Count = 0 Then
            ris(0) = 2
            Return ris
        End If
        For i As Integer = nodo.Madd1 - 1 To 0 Step -1
            ' A thickness read as a Boolean is true when nonzero, which stops the trimming. Each
            ' zero-width trailing row lowers Madd1: thicknesses 0.1, 0, 0 leave Madd1 at 1. If
            ' even the first row is zero, it gets 0.1 and is reported.
            If nodo.mat(nodo.M + nodo.Madd + i, 0).Spess Then Exit For
            If i = 0 Then
                nodo.mat(nodo.M + nodo.Madd + i, 0).Spess = 0.1
                ris(1) = nodo.Nadd1
                ris(2) = 1
                Return ris
            End If
            nodo.Madd1 -= 1
        Next

        Dim iSum As Double
        'prima verifico che dietro il parametro inferiore di collegamento ci sia qualcosa 
        For i As Integer = nodo.Madd1 - 1 To 0 Step -1
            ' Each remaining Madd1 row needs at least one solid cell under the mParInf columns.
            ' The reported indY, Madd1 - i, is the reversed display row.
            iSum = 0
            For j As Integer = 0 To nodo.N - 1
                iSum += nodo.mat(i + nodo.M + nodo.Madd, j).Lambda
                If iSum > 0 Then Exit For
            Next
            If iSum = 0 Then
                ris(1) = nodo.Nadd1
                ris(2) = nodo.Madd1 - i
                Return ris
            End If
        Next

        'adesso in direzione orizzontale verifico che non
        'ci siano spazi interclusi lato freddo
        iSum = 0
        ' Every mParInf layer with thickness must be solid, and at least one solid layer must
        ' exist. A failure is reported on the bottom display row.
        Dim indice As Integer = 0
        For Each mtr As ClsMateriale In mParInf.materiali
            If mtr.Spess > 0 Then
                iSum += mParInf.materiali(indice).Lambda
                If mtr.Lambda = 0 Then
                    ris(1) = indice + nodo.Nadd1
                    ris(2) = mSolDx.materiali.Count + nodo.Madd + nodo.Madd1 + 1
                    Return ris
                End If
            End If
            indice += 1
        Next
        If iSum = 0 Then
            ris(1) = nodo.Nadd1
            ris(2) = mSolDx.materiali.Count + nodo.Madd + nodo.Madd1 + 1
            Return ris
        End If
        'adesso verifico lato caldo
        indice = 0
        ' The same rule for mSolDx layers, reported in the rightmost display column.
        For Each mtr As ClsMateriale In mSolDx.materiali
            If mtr.Spess > 0 AndAlso mtr.Lambda = 0 Then
                ris(1) = mParInf.materiali.Count + nodo.Nadd + nodo.Nadd1
                ris(2) = indice + nodo.Madd1 + 1
                Return ris
            End If
            indice += 1
        Next

        'adesso controllo dal primo materiale verticale verso basso 
        'che non si abbiano spazi inclusi

        For i As Integer = 0 To mSolDx.materiali.Count - 1
            ' Every core cell where both layers have thickness must be solid.
            If mSolDx.materiali(i).Spess > 0 Then
                For j As Integer = 0 To mParInf.materiali.Count - 1
                    If mParInf.materiali(j).Spess > 0 AndAlso nodo.mat(i, j).Lambda = 0 Then
                        ris(1) = j + nodo.Nadd1
                        ris(2) = i + nodo.Madd1 + 1
                        Return ris
                    End If
                Next
            End If
        Next
        'su colonna aggiunta uguale sopra
        If nodo.Nadd1 > 0 Then
            ' When the first Nadd1 column has no width, its Lambda in each core row is overwritten
            ' with the sum of the other Nadd1 cells in that row. Later tests and DefLambda read
            ' that value to tell whether the row has Nadd1 material.
            If nodo.mat(0, nodo.N + nodo.Nadd).Spess = 0 Then
                For i As Integer = 0 To mSolDx.materiali.Count - 1
                    nodo.mat(i, nodo.N + nodo.Nadd).Lambda = 0
                    For j As Integer = 1 To nodo.Nadd1 - 1
                        nodo.mat(i, nodo.N + nodo.Nadd).Lambda += nodo.mat(i, nodo.N + nodo.Nadd + j).Lambda
                    Next
                Next
            End If

            ' Each Nadd1 column with width needs a solid cell among the core rows. The reported
            ' indX reverses the stored index: with N 1, Nadd 1 and Nadd1 2, stored column 3 shows
            ' as 0.
            For i As Integer = nodo.N + nodo.Nadd To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                iSum = 0
                If nodo.mat(0, i).Spess > 0 Then
                    For j As Integer = 0 To mSolDx.materiali.Count - 1
                        iSum += nodo.mat(j, i).Lambda
                    Next

                    If iSum = 0 Then
                        ris(1) = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - i
                        ris(2) = nodo.Madd1 + 1
                        Return ris
                    End If

                End If
            Next
            ' A core row whose first Nadd1 cell is void must have no solid Nadd1 cell with width
            ' further out.
            For i As Integer = 0 To mSolDx.materiali.Count - 1
                If nodo.mat(i, nodo.N + nodo.Nadd).Lambda = 0 Then
                    For j As Integer = nodo.N + nodo.Nadd + 1 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                        If nodo.mat(0, j).Spess > 0 AndAlso _
                            nodo.mat(i, j).Lambda > 0 Then
                            ris(1) = nodo.Nadd1 - 1
                            ris(2) = nodo.Madd1 + 1
                            Return ris
                        End If
                    Next
                End If
            Next
        End If

        ' Madd rows with height must be solid under every solid mParInf layer that has thickness.
        For i As Integer = nodo.M To nodo.M + nodo.Madd - 1
            If nodo.mat(i, 0).Spess > 0 Then
                For j As Integer = 0 To mParInf.materiali.Count - 1
                    If mParInf.materiali(j).Spess > 0 And _
                        mParInf.materiali(j).Lambda > 0 AndAlso _
                        nodo.mat(i, j).Lambda = 0 Then
                        ris(1) = j + nodo.Nadd1
                        ris(2) = i + nodo.Madd1 + 1
                        Return ris
                    End If
                Next
            End If
        Next
        'aggiustamento su strato esterno posteriore in caso di strato verticale aggiunto 2409
        If nodo.Nadd > 1 Then
            ' When the first Nadd column has no width but the second has, the first Madd row
            ' copies the second column's Lambda. Ridim's tests on mat(M, N) then follow the column
            ' that has width.
            If nodo.mat(0, nodo.N).Spess = 0 And nodo.mat(0, nodo.N + 1).Spess > 0 And nodo.mat(nodo.M, 0).Spess > 0 Then
                nodo.mat(nodo.M, nodo.N).Lambda = nodo.mat(nodo.M, nodo.N + 1).Lambda
            End If
        End If
        ' Each Nadd column with width must be solid across every mSolDx layer that has thickness.
        For i As Integer = nodo.N To nodo.N + nodo.Nadd - 1
            If nodo.mat(0, i).Spess > 0 Then
                For j As Integer = 0 To mSolDx.materiali.Count - 1
                    If mSolDx.materiali(j).Spess > 0 AndAlso _
                        nodo.mat(j, i).Lambda = 0 Then
                        ris(1) = i + nodo.Nadd1
                        ris(2) = j + nodo.Madd1 + 1
                        Return ris
                    End If
                Next
                ' In a Madd row, a solid Nadd cell needs solid cells toward the core along its row
                ' and up its column, counting only bands with width.
                For m As Integer = nodo.M To nodo.M + nodo.Madd - 1
                    If nodo.mat(m, 0).Spess > 0 Then
                        If nodo.mat(m, i).Lambda > 0 Then
                            For m2 As Integer = nodo.N To i - 1
                                If nodo.mat(m, m2).Lambda = 0 And nodo.mat(0, m2).Spess > 0 Then
                                    ris(1) = m2 + nodo.Nadd1
                                    ris(2) = m + nodo.Madd1 + 1
                                    Return ris
                                End If
                            Next
                            For m2 As Integer = nodo.M To m - 1
                                If nodo.mat(m2, i).Lambda = 0 And nodo.mat(m2, 0).Spess > 0 Then
                                    ris(1) = i + nodo.Nadd1
                                    ris(2) = m2 + nodo.Madd1 + 1
                                    Return ris
                                End If
                            Next
                            ' Void mParInf layers next to it, scanned from the last until a solid
                            ' layer, must not leave a void cell in this row.
                            For m2 As Integer = nodo.N - 1 To 0 Step -1
                                If mParInf.materiali(m2).Spess > 0 Then
                                    If mParInf.materiali(m2).Lambda = 0 Then
                                        If nodo.mat(m, m2).Lambda = 0 And nodo.mat(m, 0).Spess > 0 Then
                                            ris(1) = nodo.Nadd1 + m2
                                            ris(2) = m + nodo.Madd1 + 1
                                            Return ris
                                        End If
                                    Else
                                        Exit For
                                    End If

                                End If
                            Next
                        Else
                            ' A void Nadd cell with solid cells both earlier in its row and higher
                            ' in its column is reported as an enclosed gap.
                            Dim b As Boolean = False
                            For m2 As Integer = nodo.N To i - 1
                                If nodo.mat(m, m2).Lambda > 0 And nodo.mat(0, m2).Spess > 0 Then
                                    b = True
                                End If
                            Next
                            If b Then
                                For m2 As Integer = nodo.M To m - 1
                                    If nodo.mat(m2, i).Lambda > 0 And nodo.mat(m2, 0).Spess > 0 Then
                                        ris(1) = i + nodo.Nadd1
                                        ris(2) = m + nodo.Madd1 + 1
                                        Return ris
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next
                '07.02.014
            End If
        Next
        '14.06.2014
        For i As Integer = nodo.M To nodo.M + nodo.Madd - 1
            ' The same enclosure rules apply to Nadd1 columns in Madd rows, walking toward the
            ' first Nadd1 column and up toward row M.
            If nodo.mat(i, 0).Spess > 0 Then
                For j As Integer = nodo.N + nodo.Nadd To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                    If nodo.mat(0, j).Spess > 0 Then
                        If nodo.mat(i, j).Lambda > 0 Then
                            For j2 As Integer = j - 1 To nodo.N + nodo.Nadd Step -1
                                If nodo.mat(i, j2).Lambda = 0 Then
                                    ris(1) = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - j2
                                    ris(2) = i + nodo.Madd1 + 1
                                    Return ris
                                End If
                            Next
                            For m2 As Integer = i - 1 To nodo.M Step -1
                                If nodo.mat(m2, j).Lambda = 0 Then
                                    ris(1) = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - j
                                    ris(2) = m2 + nodo.Madd1 + 1
                                    Return ris
                                End If
                            Next
                            ' Only row M-1 is tested: the loop leaves or returns on its first
                            ' pass.
                            For m2 As Integer = nodo.M - 1 To 0 Step -1
                                If nodo.mat(m2, j).Lambda <> 0 Then Exit For
                                ris(1) = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - j
                                ris(2) = m2 + nodo.Madd1 + 1
                                Return ris
                            Next
                        Else
                            Dim b As Boolean = False
                            For j2 As Integer = j - 1 To nodo.N + nodo.Nadd Step -1
                                If nodo.mat(i, j2).Lambda > 0 And nodo.mat(0, j2).Spess > 0 Then
                                    b = True
                                End If
                            Next
                            If b Then
                                For m2 As Integer = nodo.M To i - 1
                                    If nodo.mat(m2, j).Lambda > 0 And nodo.mat(m2, 0).Spess > 0 Then
                                        ris(1) = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - j
                                        ris(2) = i + nodo.Madd1 + 1
                                        Return ris
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next
            End If
        Next

        ' In Madd1 rows with height, a solid Nadd1 cell needs solid cells above it back to row
        ' M+Madd and a solid cell in core row 0. Rows are reported with the reversed display
        ' index.
        For i As Integer = nodo.M + nodo.Madd To nodo.M + nodo.Madd + nodo.Madd1 - 1
            If nodo.mat(i, 0).Spess > 0 Then
                For j As Integer = nodo.N + nodo.Nadd To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
                    If nodo.mat(0, j).Spess > 0 AndAlso _
                        nodo.mat(i, j).Lambda > 0 Then
                        For m2 As Integer = i - 1 To nodo.M + nodo.Madd Step -1
                            If nodo.mat(m2, j).Lambda = 0 Then
                                ris(1) = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - j
                                ris(2) = nodo.M + nodo.Madd + nodo.Madd1 - i
                                Return ris
                            End If
                        Next
                        ' Only core row 0 is tested: the loop leaves or returns on its first pass.
                        For m2 As Integer = 0 To nodo.M - 1
                            If nodo.mat(m2, j).Lambda <> 0 Then Exit For
                            ris(1) = nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - j
                            ris(2) = nodo.Madd1 + 1 + m2
                            Return ris
                        Next
                    End If
                Next
                ' When the row's first Nadd1 cell is void, a void run lying between two solid core
                ' cells is reported. Otherwise any void core cell followed by a solid one is
                ' reported.
                If nodo.Nadd1 > 0 And nodo.mat(i, nodo.N + nodo.Nadd).Lambda = 0 Then
                    For j As Integer = 0 To nodo.N - 1
                        If nodo.mat(i, j).Lambda > 0 Then
                            For j2 As Integer = j + 1 To nodo.N - 1
                                If nodo.mat(i, j2).Lambda = 0 Then
                                    For jx As Integer = j2 + 1 To nodo.N - 1
                                        If nodo.mat(i, jx).Lambda > 0 Then
                                            ris(1) = nodo.Nadd1 + j2
                                            ris(2) = nodo.M + nodo.Madd + nodo.Madd1 - i
                                            Return ris
                                        End If
                                    Next

                                End If
                            Next
                        End If
                    Next
                Else
                    For j2 As Integer = 0 To nodo.N - 1
                        If nodo.mat(i, j2).Lambda = 0 Then
                            For j As Integer = j2 + 1 To nodo.N - 1
                                If nodo.mat(i, j).Lambda > 0 Then
                                    ris(1) = nodo.Nadd1 + j2
                                    ris(2) = nodo.M + nodo.Madd + nodo.Madd1 - i
                                    Return ris
                                End If
                            Next
                        End If
                    Next

                End If
            End If
            ' Runs even for rows with no height: a void core cell with a solid cell in a later
            ' Madd1 row of the same column is reported.
            For j As Integer = 0 To nodo.N - 1
                If nodo.mat(i, j).Lambda = 0 Then
                    For m As Integer = i + 1 To nodo.M + nodo.Madd + nodo.Madd1 - 1
                        If nodo.mat(m, j).Lambda > 0 Then
                            ris(1) = nodo.Nadd1 + j
                            ris(2) = nodo.M + nodo.Madd + nodo.Madd1 - i
                            Return ris
                        End If
                    Next
                End If
            Next
        Next

        ' Reached only when every check has passed.
        Return ris
    End Function

    ''' <summary>
    ''' Starts with one 0.3 layer in mParInf and one in mSolDx, plus one band of each extra kind.
    ''' The Madd row, Nadd column and Madd1 row are 0.1 thick and the Nadd1 column is 0.5, stored in
    ''' column 0 and row 0 of nodo.mat. elFin is created as ClsElFinBW1, which DefDeltaElFin relies
    ''' on through its cast.
    ''' </summary>
    Public Sub New(ti As Integer)
        MyBase.New("BW1", ti)
        elFin = New ClsElFinBW1
        Dim strato As ClsMateriale = New ClsMateriale()
        strato.Spess = 0.3
        mParInf.materiali.Add(strato)

        strato = New ClsMateriale()
        strato.Spess = 0.3
        mSolDx.materiali.Add(strato)
        mSolDx.Orient = 0

        nodo.M = 1
        nodo.N = 1
        nodo.Madd = 1
        nodo.Nadd = 1
        nodo.Madd1 = 1
        nodo.Nadd1 = 1

        nodo.mat(nodo.M, 0).Spess = 0.1
        nodo.mat(0, nodo.N).Spess = 0.1
        nodo.mat(nodo.M + 1, 0).Spess = 0.1
        nodo.mat(0, nodo.N + 1).Spess = 0.5
        ' Bint(0) = 0 makes DefRs side 0 use elFin.Rse on both of its faces.
        cli.Bint(0) = 0
        cli.Bint(1) = 2
        cli.Bint(2) = 2
        cli.Bint(3) = -1
    End Sub

    ''' <summary>
    ''' Maps a displayed position to the stored material. Row 0 and the last row show mParInf
    ''' layers, rows 1 to Madd1 show the Madd1 rows reversed, the next rows show mSolDx layers with
    ''' the layer itself in the last column, and then come the Madd rows in order. Columns open with
    ''' the Nadd1 block reversed: with N, Nadd and Nadd1 all 1, indX 0 reads stored column 2, indX 1
    ''' column 0 and indX 2 column 1. Other positions give a new empty material.
    ''' </summary>
    Protected Overrides Function GetMat(indX As Integer, indY As Integer) As ClsMateriale
        GetMat = New ClsMateriale

        Select Case indY
            Case 0
                If indX > nodo.Nadd1 - 1 And indX <= mParInf.materiali.Count + nodo.Nadd1 - 1 Then
                    GetMat = mParInf.materiali(indX - nodo.Nadd1).Clone
                End If
            Case 1 To nodo.Madd1
                Select Case indX
                    Case 0 To nodo.Nadd1 - 1
                        GetMat = nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indY, nodo.Nadd1 + nodo.N + nodo.Nadd - 1 - indX).Clone
                    ' Madd1 rows display no Nadd columns; positions past the core columns give the
                    ' empty material.
                    Case nodo.Nadd1 To nodo.Nadd1 + nodo.N - 1
                        GetMat = nodo.mat(nodo.M + nodo.Madd + nodo.Madd1 - indY, indX - nodo.Nadd1).Clone
                End Select
            Case nodo.Madd1 + 1 To nodo.Madd1 + mSolDx.materiali.Count
                Select Case indX
                    Case 0 To nodo.Nadd1 - 1
                        GetMat = nodo.mat(indY - nodo.Madd1 - 1, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indX).Clone
                    Case nodo.Nadd1 To nodo.Nadd1 + mParInf.materiali.Count + nodo.Nadd - 1
                        GetMat = nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1).Clone

                    Case nodo.Nadd1 + mParInf.materiali.Count + nodo.Nadd
                        GetMat = mSolDx.materiali(indY - nodo.Madd1 - 1).Clone
                End Select



            Case nodo.M + nodo.Madd1 + 1 To nodo.M + nodo.Madd1 + nodo.Madd
                Select Case indX
                    Case 0 To nodo.Nadd1 - 1
                        GetMat = nodo.mat(indY - nodo.Madd1 - 1, nodo.Nadd1 + nodo.N + nodo.Nadd - 1 - indX).Clone
                    Case nodo.Nadd1 To nodo.Nadd1 + nodo.N + nodo.Nadd - 1
                        GetMat = nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1).Clone
                End Select
            Case mSolDx.materiali.Count + nodo.Madd1 + nodo.Madd + 1
                If indX >= nodo.Nadd1 And indX < mParInf.materiali.Count + nodo.Nadd1 Then
                    GetMat = mParInf.materiali(indX - nodo.Nadd1).Clone
                End If
        End Select
    End Function

    ''' <summary>
    ''' Stores a clone of mtr at a displayed position, using GetMat's mapping, except that row 0
    ''' writes to mParSup while GetMat reads mParInf there. A positive old thickness is kept,
    ''' because thickness belongs to the row or column band rather than to the material chosen; a
    ''' zero old thickness takes mtr's value. Madd rows in the Nadd1 block are replaced without
    ''' keeping thickness.
    ''' </summary>
    Protected Overrides Sub SetMat(indX As Integer, indY As Integer, ByRef mtr As ClsMateriale)
        Dim spessore_ex As Double
        Select Case indY
            Case 0
                If indX >= nodo.Nadd1 And indX < mParInf.materiali.Count + nodo.Nadd1 Then
                    spessore_ex = mParSup.materiali(indX - nodo.Nadd1).Spess
                    mParSup.materiali(indX - nodo.Nadd1) = mtr.Clone
                    If spessore_ex > 0 Then mParSup.materiali(indX - nodo.Nadd1).Spess = spessore_ex
                End If
            Case 1 To nodo.Madd1
                Select Case indX
                    Case 0 To nodo.Nadd1 - 1
                        spessore_ex = nodo.mat(nodo.M + nodo.Madd1 + nodo.Madd - indY, nodo.Nadd1 + nodo.N + nodo.Nadd - 1 - indX).Spess
                        nodo.mat(nodo.M + nodo.Madd1 + nodo.Madd - indY, nodo.Nadd1 + nodo.N + nodo.Nadd - 1 - indX) = mtr.Clone
                        If spessore_ex > 0 Then nodo.mat(nodo.M + nodo.Madd1 + nodo.Madd - indY, nodo.Nadd1 + nodo.N + nodo.Nadd - 1 - indX).Spess = spessore_ex
                    Case nodo.Nadd1 To nodo.Nadd1 + mParInf.materiali.Count - 1
                        spessore_ex = nodo.mat(nodo.M + nodo.Madd1 + nodo.Madd - indY, indX - nodo.Nadd1).Spess
                        nodo.mat(nodo.M + nodo.Madd1 + nodo.Madd - indY, indX - nodo.Nadd1) = mtr.Clone
                        If spessore_ex > 0 Then nodo.mat(nodo.M + nodo.Madd1 + nodo.Madd - indY, indX - nodo.Nadd1).Spess = spessore_ex
                End Select
            Case nodo.Madd1 + 1 To nodo.Madd1 + mSolDx.materiali.Count
                Select Case indX
                    Case 0 To nodo.Nadd1 - 1
                        spessore_ex = nodo.mat(indY - nodo.Madd1 - 1, nodo.N + nodo.Nadd1 + nodo.Nadd - 1 - indX).Spess
                        nodo.mat(indY - nodo.Madd1 - 1, nodo.N + nodo.Nadd1 + nodo.Nadd - 1 - indX) = mtr.Clone
                        If spessore_ex > 0 Then nodo.mat(indY - nodo.Madd1 - 1, nodo.N + nodo.Nadd1 + nodo.Nadd - 1 - indX).Spess = spessore_ex
                    Case nodo.Nadd1 To nodo.Nadd1 + mParInf.materiali.Count + nodo.Nadd - 1
                        spessore_ex = nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1).Spess
                        nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1) = mtr.Clone
                        If spessore_ex > 0 Then nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1).Spess = spessore_ex
                    Case nodo.Nadd1 + mParInf.materiali.Count + nodo.Nadd
                        spessore_ex = mSolDx.materiali(indY - nodo.Madd1 - 1).Spess
                        mSolDx.materiali(indY - nodo.Madd1 - 1) = mtr.Clone
                        If spessore_ex > 0 Then mSolDx.materiali(indY - nodo.Madd1 - 1).Spess = spessore_ex
                End Select
            Case nodo.M + nodo.Madd1 + 1 To nodo.M + nodo.Madd1 + nodo.Madd
                Select Case indX
                    Case 0 To nodo.Nadd1 - 1
                        nodo.mat(indY - nodo.Madd1 - 1, nodo.N + nodo.Nadd + nodo.Nadd1 - 1 - indX) = mtr.Clone
                    Case nodo.Nadd1 To nodo.Nadd1 + nodo.N + nodo.Nadd - 1
                        spessore_ex = nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1).Spess
                        nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1) = mtr.Clone
                        If spessore_ex > 0 Then nodo.mat(indY - nodo.Madd1 - 1, indX - nodo.Nadd1).Spess = spessore_ex
                End Select
            Case mSolDx.materiali.Count + nodo.Madd1 + nodo.Madd + 1
                If indX >= nodo.Nadd1 And indX < mParInf.materiali.Count + nodo.Nadd1 Then
                    spessore_ex = mParInf.materiali(indX - nodo.Nadd1).Spess
                    mParInf.materiali(indX - nodo.Nadd1) = mtr.Clone
                    If spessore_ex > 0 Then mParInf.materiali(indX - nodo.Nadd1).Spess = spessore_ex
                End If
        End Select
        ' Refreshes the totals and mParSup.U after every edit, since the new material's Lambda can
        ' change U.
        Me.CalcSpess()
    End Sub


End Class
