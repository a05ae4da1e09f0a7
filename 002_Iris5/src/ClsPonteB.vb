' Models a two-dimensional junction where a lower wall, an upper wall and a slab on the right meet
' in a grid of junction cells held in nodo.mat, and turns it into a finite-element mesh in elFin.
' GetMat, SetMat, DivStrato and ElimStrato translate display coordinates into either a wall or
' slab layer list or a nodo.mat cell, and keep the layer lists and the counts nodo.N, M, Nadd,
' Madd, Nadd1 and Madd1 in step. Meshing runs in stages that build on each other. CalcDelta sizes
' the junction cells, and Ridim counts cells per band into elFin.N and elFin.M. DefDeltaElFin and
' DefLambda then write cell sizes and conductivities in one shared order, and DefDeltaElFin reads
' the counts Ridim left. ValidaMat walks the same layout to report the first inconsistent slot,
' and DefRs sets surface resistances from cli before recomputing each structure's U.
Imports it.zenvozo.base

''' <summary>
''' Layout rule used by every member: nodo.mat columns 0 to N-1 line up with the wall layers, and N
''' moves together with mParInf.materiali.Count in DivStrato and ElimStrato. Columns N to N+Nadd-1,
''' then N+Nadd to N+Nadd+Nadd1-1, are extra junction columns. Rows 0 to M-1 line up with the slab
''' layers, followed by the Madd rows and then the Madd1 rows. Row 0 of a column holds that column's
''' thickness, nX and deltaX, and column 0 of a row holds the row's thickness, nY and deltaY.
''' </summary>
Public Class ClsPonteB
    Inherits ClsPonte
    'ponte ventilato
    '**************************************************************************************************************
    Public Overrides Sub DefRs(Index As Integer)
        ' Sets the surface resistances of one boundary, chosen by Index, from elFin's constants. A
        ' cli.Bint flag of 0 selects elFin.Rse for both faces involved. Any other flag selects
        ' RsiV, or, on the slab face, RsiOb or RsiOa by comparing the two cli temperatures. All
        ' three structures are recomputed afterwards whatever Index was, so an Index outside 0 to
        ' 2 only refreshes the U values.
        Select Case Index
            Case 0 'parete non ventilata
                If Me.cli.Bint(0) = 0 Then
                    ' Both walls get the same outer resistance because they share the exposed face
                    ' on this boundary.
                    Me.mParSup.Rse = Me.elFin.Rse
                    Me.mParInf.Rse = Me.elFin.Rse
                Else
                    Me.mParSup.Rse = Me.elFin.RsiV
                    Me.mParInf.Rse = Me.elFin.RsiV
                End If
            Case 1 'solaio non ventilato
                If Me.cli.Bint(1) = 0 Then
                    Me.mSolDx.Rsi = Me.elFin.Rse
                    Me.mParInf.Rsi = Me.elFin.Rse
                Else
                    ' The comparison is strict, so with equal temperatures this boundary takes
                    ' RsiOa, while case 2 uses >= and takes RsiOb. For the constructor's types 5
                    ' and 6 (Temper(2)=20, Temper(1)=10, Bint(1)=1) this branch yields RsiOb.
                    If Me.cli.Temper(2) > Me.cli.Temper(1) Then
                        Me.mSolDx.Rsi = Me.elFin.RsiOb
                    Else
                        Me.mSolDx.Rsi = Me.elFin.RsiOa
                    End If
                    Me.mParInf.Rsi = Me.elFin.RsiV
                End If
            Case 2 'solaio ventilato
                If Me.cli.Bint(2) = 0 Then
                    Me.mSolDx.Rse = Me.elFin.Rse
                    Me.mParSup.Rsi = Me.elFin.Rse
                Else
                    ' For the constructor's types 7 and 8 (Temper(2)=10, Temper(1)=20, Bint(2)=1)
                    ' this test fails and the slab's outer face takes RsiOa.
                    If Me.cli.Temper(2) >= Me.cli.Temper(1) Then
                        Me.mSolDx.Rse = Me.elFin.RsiOb
                    Else
                        Me.mSolDx.Rse = Me.elFin.RsiOa
                    End If
                    Me.mParSup.Rsi = Me.elFin.RsiV
                End If
        End Select
        ' Recalculated after the switch so that every U value reflects whichever resistance was
        ' just changed.
        Me.mParSup.CalcU()
        Me.mParInf.CalcU()
        Me.mSolDx.CalcU()
    End Sub
    ''' <summary>
    ''' Totals each structure before SpessMat measures the two walls. DimPonte and SetMat call this,
    ''' so the wall thicknesses follow every edit.
    ''' </summary>
    Public Overrides Sub CalcSpess()
        Me.mParInf.CalcTot()
        Me.mParSup.CalcTot()
        Me.mSolDx.CalcTot()
        Me.mSpessParInf = Me.SpessMat(Me.mParInf)
        Me.mSpessParSup = Me.SpessMat(Me.mParSup)
    End Sub
    ''' <summary>
    ''' After the base sizing, gives each extra junction column or row of nonzero thickness a cell
    ''' count proportional to its share of the wall or slab thickness. Example: mNfix 10, a 0.1
    ''' column and mParInf.Spess 0.3 give CInt(3.33) = 3 cells of 0.0333 each. CInt rounds halves to
    ''' even, and a result below 1 is raised to 1 so a thin layer still gets one cell. Columns or
    ''' rows of zero thickness keep whatever nX, nY and deltas they already had.
    ''' </summary>
    Protected Overrides Sub CalcDelta()
        ' Calcolo dei delta della mesh alla spessore delle pareti
        MyBase.CalcDelta()
        For i As Integer = Me.nodo.N To Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1
            If Me.nodo.mat(0, i).Spess > 0 Then
                Dim tmp As Integer = CInt(Me.mNfix * Me.nodo.mat(0, i).Spess / mParInf.Spess)
                If tmp < 1 Then tmp = 1
                Me.nodo.mat(0, i).nX = tmp
                ' deltaX is recomputed from the rounded count, so nX cells of deltaX add back
                ' exactly to the column thickness.
                Me.nodo.mat(0, i).deltaX = Me.nodo.mat(0, i).Spess / tmp
            End If
        Next
        For i As Integer = Me.nodo.M To Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - 1
            If Me.nodo.mat(i, 0).Spess > 0 Then
                ' Rows are scaled against the slab thickness mSolDx.Spess rather than the wall's.
                Dim tmp As Integer = CInt(Me.mNfix * Me.nodo.mat(i, 0).Spess / Me.mSolDx.Spess)
                If tmp < 1 Then tmp = 1
                Me.nodo.mat(i, 0).nY = tmp
                Me.nodo.mat(i, 0).deltaY = Me.nodo.mat(i, 0).Spess / tmp
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes horizontal cell widths into elFin.deltaX from index 1: the Nadd1 block in reverse,
    ''' then every wall layer, then the Nadd block, then a MeshGeom call for the last block.
    ''' Vertical sizes in elFin.deltaY go from a MeshGeom block over mParInf.Lungh, through the Madd
    ''' rows reversed, the slab layers reversed and the Madd1 rows, to a final MeshGeom block.
    ''' DefLambda must walk cells in this same order. The MeshGeom offsets depend on the nX, nY and
    ''' counts left by CalcDelta and Ridim.
    ''' </summary>
    Protected Overrides Sub DefDeltaElFin()
        ' indC holds the last index written; each block fills indC+1 to indC+count, so blocks sit
        ' back to back without gaps.
        Dim indC As Integer
        'spessori orizzontali di nodo
        For i As Integer = Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1 To Me.nodo.N + Me.nodo.Nadd Step -1
            Dim indI As Integer = indC + 1
            indC += Me.nodo.mat(0, i).nX
            ' Every cell of one column or layer gets the same width, repeated nX times.
            For j As Integer = indI To indC
                Me.elFin.deltaX(j) = Me.nodo.mat(0, i).deltaX
            Next
        Next
        'spessori orizzontali parete inferiore
        For i As Integer = 0 To Me.mParInf.materiali.Count - 1
            Dim indI As Integer = indC + 1
            indC += Me.mParInf.materiali(i).nX
            For j As Integer = indI To indC
                Me.elFin.deltaX(j) = Me.mParInf.materiali(i).deltaX
            Next
        Next
        'spessori orizzontali di nodo
        For i As Integer = Me.nodo.N To Me.nodo.N + Me.nodo.Nadd - 1
            Dim indI As Integer = indC + 1
            indC += Me.nodo.mat(0, i).nX
            For j As Integer = indI To indC
                Me.elFin.deltaX(j) = Me.nodo.mat(0, i).deltaX
            Next
        Next
        'mesh uniforme nella zona adiacente al nodo
        Me.elFin.MeshGeom(5, Me.mNfix, Me.mSolDx.Lungh, elFin.deltaX, Me.elFin.N(0) + Me.elFin.N(1) + Me.elFin.N(2) + Me.elFin.N(6) + Me.elFin.N(7) + Me.elFin.N(8) + Me.elFin.N(9) + Me.elFin.N(10) - Me.mNfix, False)
        ' The first mNfix vertical slots, from offset 0, go to MeshGeom over mParInf.Lungh, which
        ' is why indC restarts at mNfix just below.
        Me.elFin.MeshGeom(5, Me.mNfix, Me.mParInf.Lungh, elFin.deltaY, 0, True)
        indC = Me.mNfix
        'spessori verticali di nodo
        For i As Integer = Me.nodo.M + Me.nodo.Madd - 1 To Me.nodo.M Step -1
            Dim indI As Integer = indC + 1
            indC += Me.nodo.mat(i, 0).nY
            For j As Integer = indI To indC
                Me.elFin.deltaY(j) = Me.nodo.mat(i, 0).deltaY
            Next
        Next
        'spessori verticali di parete destra
        For i As Integer = Me.mSolDx.materiali.Count - 1 To 0 Step -1
            Dim indI As Integer = indC + 1
            indC += Me.mSolDx.materiali(i).nY
            For j As Integer = indI To indC
                Me.elFin.deltaY(j) = Me.mSolDx.materiali(i).deltaY
            Next
        Next
        'spessori verticali di nodo
        For i As Integer = Me.nodo.M + Me.nodo.Madd To Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - 1
            Dim indI As Integer = indC + 1
            indC += Me.nodo.mat(i, 0).nY
            For j As Integer = indI To indC
                Me.elFin.deltaY(j) = Me.nodo.mat(i, 0).deltaY
            Next
        Next
        'mesh uniforme nella zona adiacente al nodo
        Me.elFin.MeshGeom(5, Me.mNfix, Me.mParSup.Lungh, Me.elFin.deltaY, Me.elFin.M(0) + Me.elFin.M(1) + Me.elFin.M(2) + Me.elFin.M(3) + Me.elFin.M(4) + Me.elFin.M(5) + Me.elFin.M(6) + Me.elFin.M(7) + Me.elFin.M(8) - Me.mNfix, False)
    End Sub
    ''' <summary>
    ''' Fills elFin.lambda and elFin.mu1 (the reciprocal of each Mu) one cell at a time from index
    ''' 1. Rows follow the vertical order of DefDeltaElFin, and cells within a row follow its
    ''' horizontal order. Cells whose material has Lambda 0 mostly get no index, so the numbering
    ''' holds mainly conducting cells and the count per row varies with the layout. The bands are:
    ''' mNfix rows of lower-wall layers, the Madd rows, the slab layers, the Madd1 rows, and mNfix
    ''' rows of upper-wall layers.
    ''' </summary>
    Protected Overrides Sub DefLambda()
        Dim indC As Integer = 0
        Dim indCX, indICX As Integer
        'conducibilita' verticali di parete inferiore
        For nY As Integer = 1 To Me.mNfix
            indICX = 0
            For i As Integer = 0 To Me.mParInf.materiali.Count - 1
                If Me.mParInf.materiali(i).Lambda > 0 Then
                    indCX = indICX + 1
                    indICX += Me.mParInf.materiali(i).nX
                    ' indCX to indICX is this layer's horizontal cell range; only the count
                    ' matters here, because indC alone numbers the cells.
                    For nX As Integer = indCX To indICX
                        indC += 1
                        Me.elFin.lambda(indC) = Me.mParInf.materiali(i).Lambda
                        Me.elFin.mu1(indC) = 1 / Me.mParInf.materiali(i).Mu
                    Next
                End If
            Next
        Next
        'conducibilita' verticali di solaio non ventilato
        For indY As Integer = Me.nodo.M + Me.nodo.Madd - 1 To Me.nodo.M Step -1
            For nY As Integer = 1 To Me.nodo.mat(indY, 0).nY
                indICX = 0
                'conducibilita' verticali di nodo
                For indX As Integer = Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1 To Me.nodo.N + Me.nodo.Nadd Step -1
                    If Me.nodo.mat(indY, indX).Lambda > 0 Then
                        indCX = indICX + 1
                        indICX += Me.nodo.mat(0, indX).nX
                        For nX As Integer = indCX To indICX
                            indC += 1
                            Me.elFin.lambda(indC) = Me.nodo.mat(indY, indX).Lambda
                            Me.elFin.mu1(indC) = 1 / Me.nodo.mat(indY, indX).Mu
                        Next
                    End If
                Next
                'conducibilita' verticali di parete inferiore
                For indX As Integer = 0 To Me.mParInf.materiali.Count - 1
                    ' In these rows both the test and the values come from the nodo cell in this
                    ' row, not from the wall layer.
                    If Me.nodo.mat(indY, indX).Lambda > 0 Then
                        indCX = indICX + 1
                        indICX += Me.mParInf.materiali(indX).nX
                        For nX As Integer = indCX To indICX
                            indC += 1
                            Me.elFin.lambda(indC) = Me.nodo.mat(indY, indX).Lambda
                            Me.elFin.mu1(indC) = 1 / Me.nodo.mat(indY, indX).Mu
                        Next
                    End If
                Next
                'conducibilita' verticali di nodo
                For indX As Integer = Me.nodo.N To Me.nodo.N + Me.nodo.Nadd - 1
                    If Me.nodo.mat(indY, indX).Lambda > 0 Then
                        indCX = indICX + 1
                        indICX += Me.nodo.mat(0, indX).nX
                        For nX As Integer = indCX To indICX
                            indC += 1
                            Me.elFin.lambda(indC) = Me.nodo.mat(indY, indX).Lambda
                            Me.elFin.mu1(indC) = 1 / Me.nodo.mat(indY, indX).Mu
                        Next
                    End If
                Next
            Next
        Next
        ' Slab layers in reverse order. Unlike the other bands, wall and Nadd cells here are
        ' written without a Lambda test. Each row ends with mNfix cells carrying the slab layer's
        ' own Lambda and Mu.
        For indY As Integer = Me.mSolDx.materiali.Count - 1 To 0 Step -1
            For nY As Integer = 1 To Me.mSolDx.materiali(indY).nY
                indICX = 0
                'conducibilita' verticali di nodo
                If Me.nodo.Nadd1 > 0 Then
                    If Me.nodo.mat(indY, Me.nodo.N + Me.nodo.Nadd).Lambda > 0 Then
                        For indX As Integer = Me.nodo.N + Me.nodo.Nadd1 + Me.nodo.Nadd - 1 To Me.nodo.N + Me.nodo.Nadd Step -1
                            indCX = indICX + 1
                            indICX += Me.nodo.mat(0, indX).nX
                            If Me.nodo.mat(indY, indX).Lambda > 0 Then
                                For nX As Integer = indCX To indICX
                                    indC += 1
                                    Me.elFin.lambda(indC) = Me.nodo.mat(indY, indX).Lambda
                                    Me.elFin.mu1(indC) = 1 / Me.nodo.mat(indY, indX).Mu
                                Next
                            End If
                        Next
                    End If
                End If
                'conducibilita' verticali di parete inferiore
                For indX As Integer = 0 To Me.mParInf.materiali.Count - 1
                    indCX = indICX + 1
                    indICX += Me.mParInf.materiali(indX).nX
                    For nX As Integer = indCX To indICX
                        indC += 1
                        Me.elFin.lambda(indC) = Me.nodo.mat(indY, indX).Lambda
                        Me.elFin.mu1(indC) = 1 / Me.nodo.mat(indY, indX).Mu
                    Next
                Next
                'conducibilita' verticali di nodo
                For indX As Integer = Me.nodo.N To Me.nodo.N + Me.nodo.Nadd - 1
                    indCX = indICX + 1
                    indICX += Me.nodo.mat(0, indX).nX
                    For nX As Integer = indCX To indICX
                        indC += 1
                        Me.elFin.lambda(indC) = Me.nodo.mat(indY, indX).Lambda
                        Me.elFin.mu1(indC) = 1 / Me.nodo.mat(indY, indX).Mu
                    Next
                Next
                'conducibilita' verticali di parete destra
                indCX = indICX + 1
                ' The mNfix cells here match the last mNfix horizontal slots that DefDeltaElFin
                ' handed to MeshGeom.
                indICX += Me.mNfix
                For nX As Integer = indCX To indICX
                    indC += 1
                    Me.elFin.lambda(indC) = Me.mSolDx.materiali(indY).Lambda
                    Me.elFin.mu1(indC) = 1 / Me.mSolDx.materiali(indY).Mu
                Next
            Next
        Next
        'conducibilita' verticali di solaio ventilato
        For indY As Integer = Me.nodo.M + Me.nodo.Madd To Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - 1
            For nY As Integer = 1 To Me.nodo.mat(indY, 0).nY
                indICX = 0
                'conducibilita' verticali di nodo
                If Me.nodo.Nadd1 > 0 Then
                    For indX As Integer = Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1 To Me.nodo.N + Me.nodo.Nadd Step -1
                        If Me.nodo.mat(indY, indX).Lambda > 0 Then
                            indCX = indICX + 1
                            indICX += Me.nodo.mat(0, indX).nX
                            For nX As Integer = indCX To indICX
                                indC += 1
                                Me.elFin.lambda(indC) = Me.nodo.mat(indY, indX).Lambda
                                Me.elFin.mu1(indC) = 1 / Me.nodo.mat(indY, indX).Mu
                            Next
                        End If
                    Next
                End If
                'conducibilita' verticali di parete inferiore
                For indX As Integer = 0 To Me.mParInf.materiali.Count - 1
                    If Me.mParSup.materiali(indX).Lambda > 0 Then
                        indCX = indICX + 1
                        indICX += Me.mParInf.materiali(indX).nX
                        For nX As Integer = indCX To indICX
                            indC += 1
                            Me.elFin.lambda(indC) = Me.nodo.mat(indY, indX).Lambda
                            Me.elFin.mu1(indC) = 1 / Me.nodo.mat(indY, indX).Mu
                        Next
                    End If
                Next
            Next
        Next
        'conducibilita' verticali di parete superiore
        For nY As Integer = 1 To Me.mNfix
            indICX = 0
            For indX As Integer = 0 To Me.mParInf.materiali.Count - 1
                If Me.mParSup.materiali(indX).Lambda > 0 Then
                    indCX = indICX + 1
                    indICX += Me.mParInf.materiali(indX).nX
                    For nX As Integer = indCX To indICX
                        indC += 1
                        Me.elFin.lambda(indC) = Me.mParSup.materiali(indX).Lambda
                        Me.elFin.mu1(indC) = 1 / Me.mParSup.materiali(indX).Mu
                    Next
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Returns the overall extent. Element 0 adds both wall lengths, the slab thickness and every
    ''' Madd and Madd1 row thickness. Element 1 adds the slab length, the lower wall thickness and
    ''' every Nadd and Nadd1 column thickness. With the constructor's type 2 layout the rows
    ''' contribute 0.1 + 0.1 and the columns 0.1 + 0.5. CalcSpess runs first so the wall and slab
    ''' thicknesses are current.
    ''' </summary>
    Public Overrides Function DimPonte() As Double()
        'calcola la dimesione in pianta della parete esterna
        Me.CalcSpess()
        Dim tmp(1) As Double
        ' Any exception is swallowed, and the array comes back with whatever was summed so far;
        ' elements not yet reached stay 0.
        Try
            tmp(0) = Me.mParInf.Lungh + Me.mParSup.Lungh + Me.mSolDx.Spess
            For i As Integer = Me.nodo.M To Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - 1
                tmp(0) += Me.nodo.mat(i, 0).Spess
            Next
            tmp(1) = Me.mSolDx.Lungh + Me.mParInf.Spess
            For i As Integer = Me.nodo.N To Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1
                tmp(1) += Me.nodo.mat(0, i).Spess
            Next
        Catch ex As Exception

        End Try
        Return tmp
    End Function
    ''' <summary>
    ''' Splits the layer at display coordinates (indOrizz, indVert) into two halves. The chosen
    ''' thickness is halved, a clone is inserted next to it, and the matching nodo.mat rows or
    ''' columns shift outward by one. The shift duplicates the split line, so both halves keep the
    ''' same cell materials. Branches follow the display bands of GetMat, and a slot that falls in
    ''' no branch is left unchanged.
    ''' </summary>
    Public Overrides Sub DivStrato(indOrizz As Integer, indVert As Integer)
        Dim mtr As ClsMateriale
        Select Case indVert
            ' A wall split changes both walls at once, since their layer lists must stay the same
            ' length, and adds one nodo column. Example: a 0.3 layer becomes two 0.15 layers.
            Case 0, Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 + 1 'parete esterna
                mtr = Me.mParInf.materiali(indOrizz - Me.nodo.Nadd1).Clone()
                mtr.Spess *= 0.5
                Me.mParInf.materiali(indOrizz - Me.nodo.Nadd1).Spess = mtr.Spess
                ' The clone goes in at the same index, so the original half moves one place on.
                Me.mParInf.materiali.Insert(indOrizz - Me.nodo.Nadd1, mtr)
                mtr = Me.mParSup.materiali(indOrizz - Me.nodo.Nadd1).Clone()
                mtr.Spess *= 0.5
                Me.mParSup.materiali(indOrizz - Me.nodo.Nadd1).Spess = mtr.Spess
                Me.mParSup.materiali.Insert(indOrizz - Me.nodo.Nadd1, mtr)
                ' N grows before the shift, so the loop copies from the new last column down to
                ' the column just after the split one.
                Me.nodo.N += 1
                For i As Integer = 0 To Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - 1
                    For j As Integer = Me.nodo.N - 1 To indOrizz - Me.nodo.Nadd1 + 1 Step -1
                        Me.nodo.mat(i, j) = Me.nodo.mat(i, j - 1).Clone()
                    Next
                Next
            ' Madd1 rows are shown mirrored: indVert 1 is the last nodo row and indVert Madd1 is
            ' row M+Madd.
            Case 1 To Me.nodo.Madd1 'corilii inferiori esterni
                Me.nodo.mat(Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - indVert, 0).Spess *= 0.5
                Me.nodo.Madd1 += 1
                ' Bounds use the already incremented Madd1. Rows from the split row plus one up to
                ' the new last row take the row above, so the split row appears twice, each copy
                ' with half the thickness.
                For i As Integer = Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - 1 To Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - indVert Step -1
                    For j As Integer = 0 To Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1
                        Me.nodo.mat(i, j) = Me.nodo.mat(i - 1, j).Clone()
                    Next
                Next
            Case Me.nodo.Madd1 + 1 To Me.nodo.Madd1 + Me.nodo.M 'corpo centrale
                Select Case indOrizz
                    ' Nadd1 columns are shown mirrored: indOrizz 0 is the outermost column
                    ' N+Nadd+Nadd1-1.
                    Case 0 To Me.nodo.Nadd1 - 1 'corilii esterni di sinistra
                        Me.nodo.mat(0, Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1 - indOrizz).Spess *= 0.5
                        Me.nodo.Nadd1 += 1
                        For i As Integer = Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1 To Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1 - indOrizz Step -1
                            For j As Integer = 0 To Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - 1
                                Me.nodo.mat(j, i) = Me.nodo.mat(j, i - 1).Clone()
                            Next
                        Next
                    Case Me.nodo.Nadd1 + Me.nodo.N To Me.nodo.Nadd1 + Me.nodo.N + Me.nodo.Nadd - 1 'corilii interni
                        Me.nodo.mat(0, indOrizz - Me.nodo.Nadd1).Spess *= 0.5
                        Me.nodo.Nadd += 1
                        ' Only rows 0 to M take part in this shift, and columns move only up to
                        ' the new end of the Nadd block.
                        For i As Integer = Me.nodo.N + Me.nodo.Nadd - 1 To indOrizz - Me.nodo.Nadd1 + 1 Step -1
                            For j As Integer = 0 To Me.nodo.M
                                Me.nodo.mat(j, i) = Me.nodo.mat(j, i - 1).Clone()
                            Next
                        Next
                    ' The slab column splits the slab layer on this row and adds a nodo row for
                    ' it, as the wall case does for columns.
                    Case Me.nodo.Nadd1 + Me.nodo.N + Me.nodo.Nadd 'mesh su solaio non ventilato
                        mtr = Me.mSolDx.materiali(indVert - Me.nodo.Madd1 - 1).Clone()
                        mtr.Spess *= 0.5
                        Me.mSolDx.materiali(indVert - Me.nodo.Madd1 - 1).Spess = mtr.Spess
                        Me.mSolDx.materiali.Insert(indVert - Me.nodo.Madd1 - 1, mtr)
                        Me.nodo.M += 1
                        For i As Integer = Me.nodo.M - 1 To indVert - Me.nodo.Madd1 Step -1
                            For j As Integer = 0 To Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1
                                Me.nodo.mat(i, j) = Me.nodo.mat(i - 1, j).Clone()
                            Next
                        Next

                End Select
            ' Madd rows are not mirrored: display row Madd1+M+1 is nodo row M.
            Case Me.nodo.Madd1 + Me.nodo.M + 1 To Me.nodo.Madd1 + Me.nodo.M + Me.nodo.Madd 'corilii superiori esterni
                Me.nodo.mat(indVert - Me.nodo.Madd1 - 1, 0).Spess *= 0.5
                Me.nodo.Madd += 1
                For i As Integer = Me.nodo.M + Me.nodo.Madd - 1 To indVert - Me.nodo.Madd1 Step -1
                    For j As Integer = 0 To Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1
                        Me.nodo.mat(i, j) = Me.nodo.mat(i - 1, j).Clone()
                    Next
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Returns False as soon as a conducting layer (Lambda &gt; 0) lies beyond index on the side
    ''' searched, and True otherwise, including for any bStrutt other than 0, 2 or 3. Cases 0 and 2
    ''' search later layers of the lower or upper wall. Case 3 searches slab rows after index (bDir
    ''' -1) or before it (any other bDir). Example: wall Lambdas 0, 0, 0.5 give False for index 1
    ''' and True for index 2.
    ''' </summary>
    Public Overrides Function Best(bStrutt As Byte, bDir As Integer, index As Integer) As Boolean
        Best = True
        Select Case bStrutt
            Case 0 'parete esterna inferiore
                For i As Integer = Me.mParInf.materiali.Count - 1 To index + 1 Step -1
                    If Me.mParInf.materiali(i).Lambda > 0 Then
                        Best = False
                        Exit For
                    End If
                Next
            Case 2 'parete esterna superiore
                ' The upper-wall search is bounded by the lower wall's count, which is valid
                ' because both walls hold the same number of layers.
                For i As Integer = Me.mParInf.materiali.Count - 1 To index + 1 Step -1
                    If Me.mParSup.materiali(i).Lambda > 0 Then
                        Best = False
                        Exit For
                    End If
                Next
            Case 3 'solaio non ventilato
                If bDir = -1 Then 'da destra
                    For i As Integer = Me.mSolDx.materiali.Count - 1 To index + 1 Step -1
                        ' A slab row counts as conducting when the Lambdas across its Nadd1 cells,
                        ' starting at column N+Nadd, add up to more than zero.
                        Dim tmp As Double = Me.nodo.mat(i, Me.nodo.N + Me.nodo.Nadd).Lambda
                        For j As Integer = Me.nodo.N + Me.nodo.Nadd + 1 To Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1
                            tmp += Me.nodo.mat(i, j).Lambda
                        Next
                        If tmp > 0 Then
                            Best = False
                            Exit For
                        End If
                    Next
                Else 'da sinistra
                    For i As Integer = 0 To index - 1
                        Dim tmp As Double = Me.nodo.mat(i, Me.nodo.N + Me.nodo.Nadd).Lambda
                        For j As Integer = Me.nodo.N + Me.nodo.Nadd + 1 To Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1
                            tmp += Me.nodo.mat(i, j).Lambda
                        Next
                        If tmp > 0 Then
                            Best = False
                            Exit For
                        End If
                    Next
                End If
        End Select
    End Function
    ''' <summary>
    ''' Deletes or empties the layer at display coordinates (indOrizz, indVert) after a Yes/No
    ''' prompt; answering No leaves everything unchanged. Deleting removes the layer or nodo row or
    ''' column and decrements the matching count. Emptying calls Annulla on the material in place.
    ''' With N = 1 or M = 1 the last wall or slab layer is only emptied, so each structure keeps one
    ''' layer.
    ''' </summary>
    Public Overrides Sub ElimStrato(indOrizz As Integer, indVert As Integer)
        Select Case indVert
            Case 0 'parete interna
                If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                ' If no later upper-wall layer conducts and this lower-wall layer is empty, the
                ' column is removed. If the lower-wall layer conducts, only the upper-wall layer
                ' and some Madd1 cells are emptied.
                If Me.Best(2, -1, indOrizz - Me.nodo.Nadd1) Then
                    If Me.mParInf.materiali(indOrizz - Me.nodo.Nadd1).Lambda = 0 Then
                        If Me.nodo.N = 1 Then
                            Me.mParInf.materiali(0).Annulla()
                            Me.mParSup.materiali(0).Annulla()
                            Exit Sub
                        Else
                            Me.mParInf.materiali.RemoveAt(indOrizz - Me.nodo.Nadd1)
                            Me.mParSup.materiali.RemoveAt(indOrizz - Me.nodo.Nadd1)
                            ' Columns shift left by one. When column 1 moves into column 0, column
                            ' 0's old Spess is restored, because column 0 of each row carries that
                            ' row's thickness.
                            For j1 As Integer = indOrizz - Me.nodo.Nadd1 + 1 To Me.nodo.N - 1
                                For i1 As Integer = 0 To Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - 1
                                    If j1 = 1 Then
                                        Dim tmp1 As Double = Me.nodo.mat(i1, j1 - 1).Spess
                                        Me.nodo.mat(i1, j1 - 1) = Me.nodo.mat(i1, j1).Clone
                                        Me.nodo.mat(i1, j1 - 1).Spess = tmp1
                                    Else
                                        Me.nodo.mat(i1, j1 - 1) = Me.nodo.mat(i1, j1).Clone
                                    End If
                                Next
                            Next
                            ' N drops only after the shift, since the loop bound uses the old
                            ' column count.
                            Me.nodo.N -= 1
                        End If
                    Else
                        Me.mParSup.materiali(indOrizz - Me.nodo.Nadd1).Annulla()
                        ' Loops over the Madd1 rows (from M+Madd upward). A cell in this wall
                        ' column is emptied only where the same row's last Nadd cell is also
                        ' empty.
                        For i1 As Integer = Me.nodo.Madd To Me.nodo.Madd + Me.nodo.Madd1 - 1
                            If Me.nodo.mat(Me.nodo.M + i1, Me.nodo.N + Me.nodo.Nadd - 1).Lambda = 0 Then
                                Me.nodo.mat(Me.nodo.M + i1, indOrizz - Me.nodo.Nadd1).Annulla()
                            End If
                        Next
                    End If
                Else
                    If Me.nodo.N = 1 Then
                        Me.mParInf.materiali(0).Annulla()
                        Me.mParSup.materiali(0).Annulla()
                        Exit Sub
                    Else
                        Me.mParInf.materiali.RemoveAt(indOrizz - Me.nodo.Nadd1)
                        Me.mParSup.materiali.RemoveAt(indOrizz - Me.nodo.Nadd1)
                        For j1 As Integer = indOrizz - Me.nodo.Nadd1 + 1 To Me.nodo.N - 1
                            For i1 As Integer = 0 To Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - 1
                                If j1 = 1 Then
                                    Dim tmp1 As Double = Me.nodo.mat(i1, j1 - 1).Spess
                                    Me.nodo.mat(i1, j1 - 1) = Me.nodo.mat(i1, j1).Clone
                                    Me.nodo.mat(i1, j1 - 1).Spess = tmp1
                                Else
                                    Me.nodo.mat(i1, j1 - 1) = Me.nodo.mat(i1, j1).Clone
                                End If
                            Next
                        Next
                        Me.nodo.N -= 1
                    End If
                End If
            ' Within the Nadd1 part of a mirrored Madd1 row only the chosen cell is emptied.
            ' Elsewhere the whole row is removed and Madd1 shrinks by one.
            Case 1 To Me.nodo.Madd1 - 1 'parete esterna
                If indOrizz < Me.nodo.Nadd1 Then
                    If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                    Me.nodo.mat(Me.nodo.Madd1 + Me.nodo.M + Me.nodo.Madd - indVert, Me.nodo.Nadd1 + Me.nodo.N + Me.nodo.Nadd - 1 - indOrizz).Annulla()
                Else
                    If MessageBox.Show("Eliminare l'intera riga?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                    For i As Integer = Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - indVert To Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - 2
                        For j As Integer = 0 To Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1
                            Me.nodo.mat(i, j) = Me.nodo.mat(i + 1, j).Clone
                        Next
                    Next
                    Me.nodo.Madd1 -= 1
                End If
            ' Display row Madd1 maps to nodo row M+Madd, which this method only empties cell by
            ' cell.
            Case Me.nodo.Madd1 'parete esterna superiore
                If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                Me.nodo.mat(Me.nodo.M + Me.nodo.Madd, Me.nodo.Nadd1 + Me.nodo.N + Me.nodo.Nadd - 1 - indOrizz).Annulla()
            Case Me.nodo.Madd1 + 1 To Me.nodo.Madd1 + Me.nodo.M
                Select Case indOrizz
                    Case 0 To Me.nodo.Nadd1 - 1 'corilii interni
                        ' If the slab row has no conducting Nadd1 material on at least one side
                        ' and this cell conducts, all of the row's Nadd1 cells are emptied.
                        ' Otherwise the column is removed.
                        If (Me.Best(3, 1, indVert - Me.nodo.Madd1 - 1) Or Me.Best(3, -1, indVert - Me.nodo.Madd1 - 1)) And Me.Mtrl(indOrizz, indVert).Lambda > 0 Then
                            If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                            For i As Integer = Me.nodo.N + Me.nodo.Nadd To Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1
                                Me.nodo.mat(indVert - Me.nodo.Madd1 - 1, i).Annulla()
                            Next
                        Else
                            If MessageBox.Show("Eliminare l'intera colonna?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                            ' Only slab rows 0 to M-1 are shifted left.
                            For j As Integer = Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1 - indOrizz To Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 2
                                For i As Integer = 0 To Me.nodo.M - 1
                                    Me.nodo.mat(i, j) = Me.nodo.mat(i, j + 1).Clone
                                Next
                            Next
                            ' The only Nadd1 column is kept but emptied and given zero thickness,
                            ' so Nadd1 stays at 1.
                            If Me.nodo.Nadd1 = 1 Then
                                For i As Integer = 0 To Me.nodo.M - 1
                                    Me.nodo.mat(i, Me.nodo.N + Me.nodo.Nadd).Annulla()
                                Next
                                Me.nodo.mat(0, Me.nodo.N + Me.nodo.Nadd).Spess = 0
                            Else
                                Me.nodo.Nadd1 -= 1
                            End If
                        End If
                    ' The first Nadd column (indOrizz = Nadd1+N) lies outside this range, so it is
                    ' never removed here.
                    Case Me.nodo.Nadd1 + Me.nodo.N + 1 To Me.nodo.Nadd1 + Me.nodo.N + Me.nodo.Nadd - 1 'corilli esterni di sinistra
                        If MessageBox.Show("Eliminare l'intera colonna?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                        For j As Integer = indOrizz - Me.nodo.Nadd1 To Me.nodo.N + Me.nodo.Nadd - 2
                            For i As Integer = 0 To Me.nodo.M - 1
                                Me.nodo.mat(i, j) = Me.nodo.mat(i, j + 1).Clone
                            Next
                        Next
                        Me.nodo.Nadd -= 1
                    Case Me.nodo.Nadd1 + Me.nodo.N + Me.nodo.Nadd 'solaio non ventilato
                        If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                        If Me.nodo.M = 1 Then
                            Me.mSolDx.materiali(0).Annulla()
                            Exit Sub
                        Else
                            ' Rows shift up by one. When row 1 moves into row 0, row 0's old Spess
                            ' is restored, because row 0 holds each column's thickness.
                            Me.mSolDx.materiali.RemoveAt(indVert - Me.nodo.Madd1 - 1)
                            For i1 As Integer = indVert - Me.nodo.Madd1 To Me.nodo.M - 1
                                For j1 As Integer = 0 To Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1
                                    If i1 = 1 Then
                                        Dim tmp1 As Double = Me.nodo.mat(i1 - 1, j1).Spess
                                        Me.nodo.mat(i1 - 1, j1) = Me.nodo.mat(i1, j1).Clone
                                        Me.nodo.mat(i1 - 1, j1).Spess = tmp1
                                    Else
                                        Me.nodo.mat(i1 - 1, j1) = Me.nodo.mat(i1, j1).Clone
                                    End If
                                Next
                            Next
                            Me.nodo.M -= 1
                        End If
                End Select
            Case Me.nodo.Madd1 + Me.nodo.M + 1 To Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 'corilii superiori esterni
                Select Case indOrizz
                    Case 0 To Me.nodo.Nadd1 - 1
                        If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                        Me.nodo.mat(indVert - 1 - Me.nodo.Madd1, Me.nodo.Nadd1 + Me.nodo.N + Me.nodo.Nadd - 1 - indOrizz).Annulla()
                    ' Inside the wall columns the whole Madd row is removed and Madd shrinks by
                    ' one.
                    Case Me.nodo.Nadd1 To Me.nodo.Nadd1 + Me.nodo.N - 1
                        If MessageBox.Show("Eliminare l'intera riga?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                        For i As Integer = indVert - Me.nodo.Madd1 - 1 To Me.nodo.M + Me.nodo.Madd - 2
                            For j As Integer = 0 To Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1
                                Me.nodo.mat(i, j) = Me.nodo.mat(i + 1, j).Clone
                            Next
                        Next
                        Me.nodo.Madd -= 1
                    Case Me.nodo.Nadd1 + Me.nodo.N To Me.nodo.Nadd1 + Me.nodo.N + Me.nodo.Nadd - 1
                        If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                        Me.nodo.mat(indVert - 1 - Me.nodo.Madd1, indOrizz - Me.nodo.Nadd1).Annulla()
                        ' Emptying the first Nadd cell also empties this row's wall-column cells.
                        ' The walk starts from the last wall layer and moves toward the first
                        ' while the lower-wall layer is empty, stopping at the first conducting
                        ' one.
                        If indOrizz = Me.nodo.Nadd1 + Me.nodo.N Then
                            For j As Integer = Me.mParInf.materiali.Count - 1 To 0 Step -1
                                If Me.mParInf.materiali(j).Lambda = 0 Then
                                    Me.nodo.mat(indVert - 1 - Me.nodo.Madd1, j).Annulla()
                                Else
                                    Exit For
                                End If
                            Next
                        End If
                End Select
            Case Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 + 1 'parete esterna inferiore
                If MessageBox.Show("Eliminare " & Me.Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
                ' Mirrors the case 0 branch with the walls swapped: Best checks later lower-wall
                ' layers, and the cells emptied lie in the Madd rows.
                If Me.Best(0, -1, indOrizz - Me.nodo.Nadd1) Then
                    If Me.mParSup.materiali(indOrizz - Me.nodo.Nadd1).Lambda = 0 Then
                        If Me.nodo.N = 1 Then
                            Me.mParInf.materiali(0).Annulla()
                            Me.mParSup.materiali(0).Annulla()
                            Exit Sub
                        Else
                            Me.mParInf.materiali.RemoveAt(indOrizz - Me.nodo.Nadd1)
                            Me.mParSup.materiali.RemoveAt(indOrizz - Me.nodo.Nadd1)
                            For j1 As Integer = indOrizz - Me.nodo.Nadd1 + 1 To Me.nodo.N - 1
                                For i1 As Integer = 0 To Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - 1
                                    If j1 = 1 Then
                                        Dim tmp1 As Double = Me.nodo.mat(i1, j1 - 1).Spess
                                        Me.nodo.mat(i1, j1 - 1) = Me.nodo.mat(i1, j1).Clone
                                        Me.nodo.mat(i1, j1 - 1).Spess = tmp1
                                    Else
                                        Me.nodo.mat(i1, j1 - 1) = Me.nodo.mat(i1, j1).Clone
                                    End If
                                Next
                            Next
                            Me.nodo.N -= 1
                        End If
                    Else
                        Me.mParInf.materiali(indOrizz - Me.nodo.Nadd1).Annulla()
                        For i1 As Integer = Me.nodo.M To Me.nodo.M + Me.nodo.Madd - 1
                            If Me.nodo.mat(i1, Me.nodo.N + Me.nodo.Nadd - 1).Lambda = 0 Then
                                Me.nodo.mat(i1, indOrizz - Me.nodo.Nadd1).Annulla()
                            End If
                        Next
                    End If
                Else
                    If Me.nodo.N = 1 Then
                        Me.mParInf.materiali(0).Annulla()
                        Me.mParSup.materiali(0).Annulla()
                        Exit Sub
                    Else
                        Me.mParInf.materiali.RemoveAt(indOrizz - Me.nodo.Nadd1)
                        Me.mParSup.materiali.RemoveAt(indOrizz - Me.nodo.Nadd1)
                        For j1 As Integer = indOrizz - Me.nodo.Nadd1 + 1 To Me.nodo.N - 1
                            For i1 As Integer = 0 To Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - 1
                                If j1 = 1 Then
                                    Dim tmp1 As Double = Me.nodo.mat(i1, j1 - 1).Spess
                                    Me.nodo.mat(i1, j1 - 1) = Me.nodo.mat(i1, j1).Clone
                                    Me.nodo.mat(i1, j1 - 1).Spess = tmp1
                                Else
                                    Me.nodo.mat(i1, j1 - 1) = Me.nodo.mat(i1, j1).Clone
                                End If
                            Next
                        Next
                        Me.nodo.N -= 1
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Counts mesh cells per band: elFin.N gets eleven horizontal counts and elFin.M nine vertical
    ''' counts. Each is a sum of nX or nY over the columns, layers or rows that fall in that band,
    ''' according to which neighbouring cells conduct. N(10), M(0) and M(8) start from mNfix so they
    ''' include the fixed end bands. Some one-row bands are split into two by doubling nY and
    ''' halving deltaY. elFin.Ridim runs only after every count is final.
    ''' </summary>
    Protected Overrides Sub Ridim()
        Dim i As Integer
        Dim j As Integer
        ReDim Me.elFin.N(10)
        ReDim Me.elFin.M(8)
        Me.elFin.N(0) = 0 'intercapedine esterna dritta sotto
        Me.elFin.N(1) = 0 'intercapedine esterna dritta sopra
        Me.elFin.N(2) = 0 'intercapedine esterna dritta in mezzo
        Me.elFin.N(3) = 0 'intercapedine esterna rovescia sotto
        Me.elFin.N(4) = 0 'intercapedine esterna rovescia sopra
        Me.elFin.N(5) = 0 'intercapedine esterna rovescia in mezzo
        ' Each Nadd1 column is counted twice: once into N(0) to N(2) by its cells in rows M-1 and
        ' M, and once into N(3) to N(5) by rows 0 and M+Madd. DefDeltaElFin adds only the first
        ' group.
        If Me.nodo.Nadd1 > 0 Then
            For i = Me.nodo.N + Me.nodo.Nadd To Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1
                If Me.nodo.mat(Me.nodo.M - 1, i).Lambda = 0 Then
                    elFin.N(0) += Me.nodo.mat(0, i).nX
                ElseIf Me.nodo.mat(Me.nodo.M, i).Lambda = 0 Then
                    elFin.N(1) += Me.nodo.mat(0, i).nX
                Else
                    elFin.N(2) += Me.nodo.mat(0, i).nX
                End If
                If Me.nodo.mat(0, i).Lambda = 0 Then
                    elFin.N(3) += Me.nodo.mat(0, i).nX
                ElseIf Me.nodo.mat(Me.nodo.M + Me.nodo.Madd, i).Lambda = 0 Then
                    elFin.N(4) += Me.nodo.mat(0, i).nX
                Else
                    elFin.N(5) += Me.nodo.mat(0, i).nX
                End If
            Next
        End If
        elFin.N(6) = 0 'paramento verso il basso
        elFin.N(7) = 0 'isolanti
        elFin.N(8) = 0 'paramento verso l'alto
        i = 0
        ' Leading wall layers go into N(6) while both walls conduct or the layer has no thickness.
        ' And/Or evaluate both sides, so the Exit Do is what stops the condition from indexing
        ' past the list.
        Do While i < Me.mParInf.materiali.Count And ((Me.mParInf.materiali(i).Lambda > 0 And Me.mParSup.materiali(i).Lambda > 0) Or (Me.mParInf.materiali(i).Spess = 0))
            elFin.N(6) += Me.mParInf.materiali(i).nX
            i += 1
            If i = Me.mParInf.materiali.Count Then Exit Do
        Loop
        If i < Me.mParInf.materiali.Count Then
            ' The next layers where the lower wall conducts go into N(7).
            Do While Me.mParInf.materiali(i).Lambda > 0
                elFin.N(7) += Me.mParInf.materiali(i).nX
                i += 1
                If i = Me.mParInf.materiali.Count Then Exit Do
            Loop
        End If
        If i < Me.mParInf.materiali.Count Then
            ' Then the layers where the upper wall conducts go into N(8), still summed with the
            ' lower wall's nX because horizontal sizes come from mParInf.
            Do While Me.mParSup.materiali(i).Lambda > 0
                elFin.N(8) += Me.mParInf.materiali(i).nX
                i += 1
                If i = Me.mParInf.materiali.Count Then Exit Do
            Loop
        End If
        ' Nadd columns are split by their cell in row M. Empty ones join N(10), which already
        ' holds the mNfix end band, and conducting ones go to N(9).
        elFin.N(9) = 0 'mesh verticale di nodo lungo x
        elFin.N(10) = Me.mNfix
        For i = 0 To Me.nodo.Nadd - 1
            If Me.nodo.mat(Me.nodo.M, Me.nodo.N + i).Lambda = 0 Then
                Me.elFin.N(10) += Me.nodo.mat(0, Me.nodo.N + i).nX
            Else
                Me.elFin.N(9) += Me.nodo.mat(0, Me.nodo.N + i).nX
            End If
        Next
        Me.elFin.M(0) = Me.mNfix 'intercapedine dritta fuori dai bordi
        Me.elFin.M(1) = 0 'intercapedine dritta al bordidi sotto
        Me.elFin.M(2) = 0 'intercapedine dritta al bordidi sopra
        Me.elFin.M(3) = 0 'intercapedine dritta al bordidi entrambi
        ' Madd rows are classified by their cell in the first Nadd column (N) and, when Nadd1
        ' columns exist, in the first Nadd1 column. A column of zero thickness counts as empty.
        For i = 0 To Me.nodo.Madd - 1
            If Me.nodo.Nadd1 = 0 Then
                If Me.nodo.mat(Me.nodo.M + i, Me.nodo.N).Lambda = 0 Then
                    Me.elFin.M(0) += Me.nodo.mat(Me.nodo.M + i, 0).nY
                Else
                    Me.elFin.M(1) += Me.nodo.mat(Me.nodo.M + i, 0).nY
                End If
            Else
                If (Me.nodo.mat(Me.nodo.M + i, Me.nodo.N + Me.nodo.Nadd).Lambda = 0 Or Me.nodo.mat(0, Me.nodo.N + Me.nodo.Nadd).Spess = 0) Then
                    If Me.nodo.mat(Me.nodo.M + i, Me.nodo.N).Lambda = 0 Then
                        Me.elFin.M(0) += Me.nodo.mat(Me.nodo.M + i, 0).nY
                    Else
                        Me.elFin.M(1) += Me.nodo.mat(Me.nodo.M + i, 0).nY
                    End If
                Else
                    If Me.nodo.mat(Me.nodo.M + i, Me.nodo.N).Lambda = 0 Or Me.nodo.mat(0, Me.nodo.N).Spess = 0 Then
                        Me.elFin.M(2) += Me.nodo.mat(Me.nodo.M + i, 0).nY
                    Else
                        Me.elFin.M(3) += Me.nodo.mat(Me.nodo.M + i, 0).nY
                    End If
                End If
            End If
        Next
        ' A band of exactly one mesh row is doubled: the matching row gets nY 2 and half its
        ' deltaY, keeping its thickness. Example: nY 1 with deltaY 0.04 becomes nY 2 with deltaY
        ' 0.02, and M(1) becomes 2.
        If Me.elFin.M(1) = 1 And Me.nodo.Nadd1 > 0 Then
            For i = 0 To Me.nodo.Madd - 1 'caso di isolante fino al nodo di basso e no alto
                If (Me.nodo.mat(Me.nodo.M + i, Me.nodo.N + Me.nodo.Nadd).Lambda = 0 Or Me.nodo.mat(0, Me.nodo.N + Me.nodo.Nadd).Spess = 0) And Me.nodo.mat(Me.nodo.M + i, Me.nodo.N).Lambda > 0 Then
                    Me.nodo.mat(Me.nodo.M + i, 0).nY = 2
                    Me.nodo.mat(Me.nodo.M + i, 0).deltaY /= 2
                    Me.elFin.M(1) = 2
                End If
            Next
        End If
        ' Same doubling for a one-row M(2) band: cell conducting at N+Nadd and empty, or of zero
        ' width, at N.
        If Me.elFin.M(2) = 1 Then
            For i = 0 To Me.nodo.Madd - 1 'caso di isolante fino al nodo di alto e no di basso
                If Not (Me.nodo.mat(Me.nodo.M + i, Me.nodo.N + Me.nodo.Nadd).Lambda = 0 Or Me.nodo.mat(0, Me.nodo.N + Me.nodo.Nadd).Spess = 0) And (Me.nodo.mat(Me.nodo.M + i, Me.nodo.N).Lambda = 0 Or Me.nodo.mat(0, Me.nodo.N).Spess = 0) Then
                    Me.nodo.mat(Me.nodo.M + i, 0).nY = 2
                    Me.nodo.mat(Me.nodo.M + i, 0).deltaY /= 2
                    Me.elFin.M(2) = 2
                End If
            Next
        End If
        ' Same doubling for a one-row M(3) band, where both tested columns conduct and have width.
        If Me.elFin.M(3) = 1 Then
            For i = 0 To Me.nodo.Madd - 1 'caso di isolante fino al nodo di alto e no di basso
                If (Not (Me.nodo.mat(Me.nodo.M + i, Me.nodo.N + Me.nodo.Nadd).Lambda = 0 Or Me.nodo.mat(0, Me.nodo.N + Me.nodo.Nadd).Spess = 0)) And (Not (Me.nodo.mat(Me.nodo.M + i, Me.nodo.N).Lambda = 0 Or Me.nodo.mat(0, Me.nodo.N).Spess = 0)) Then
                    Me.nodo.mat(Me.nodo.M + i, 0).nY = 2
                    Me.nodo.mat(Me.nodo.M + i, 0).deltaY /= 2
                    Me.elFin.M(3) = 2
                End If
            Next
        End If
        Me.elFin.M(4) = 0 'intercapedine rovescia al bordi di sotto
        Me.elFin.M(5) = 0 'intercapedine rovescia al bordi di sopra
        Me.elFin.M(6) = 0 'intercapedine rovescia al bordi di entrambi
        ' With no Nadd1 columns every slab layer counts in M(5).
        If Me.nodo.Nadd1 = 0 Then 'nodo di destra senza derivazioni a sinistra
            For i = 0 To Me.mSolDx.materiali.Count - 1
                Me.elFin.M(5) += Me.mSolDx.materiali(i).nY
            Next
        Else
            ' Otherwise slab layers are taken in order: first those whose cell in the last Nadd1
            ' column is empty go to M(6). Then those conducting in column j go to M(5), and the
            ' rest go to M(4). Each run accepts only layers that conduct or have zero thickness,
            ' so an empty slab layer of real thickness ends the counting.
            i = 0
            Do While i < Me.mSolDx.materiali.Count And (Me.mSolDx.materiali(i).Lambda > 0 Or Me.mSolDx.materiali(i).Spess = 0) And Me.nodo.mat(i, Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1).Lambda = 0
                Me.elFin.M(6) += Me.mSolDx.materiali(i).nY
                i += 1
                If i = Me.mSolDx.materiali.Count Then Exit Do
            Loop
            ' j moves in from the last Nadd1 column past columns of zero thickness, stopping at
            ' N+Nadd at the latest.
            j = Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1
            Do While Me.nodo.mat(0, j).Spess = 0 And j > Me.nodo.N + Me.nodo.Nadd
                j -= 1
            Loop
            If i < Me.mSolDx.materiali.Count Then
                Do While i < Me.mSolDx.materiali.Count And (Me.mSolDx.materiali(i).Lambda > 0 Or Me.mSolDx.materiali(i).Spess = 0) And Me.nodo.mat(i, j).Lambda > 0
                    Me.elFin.M(5) += Me.mSolDx.materiali(i).nY
                    i += 1
                    If i = Me.mSolDx.materiali.Count Then Exit Do
                Loop
            End If
            If i < Me.mSolDx.materiali.Count Then
                Do While i < Me.mSolDx.materiali.Count And (Me.mSolDx.materiali(i).Lambda > 0 Or Me.mSolDx.materiali(i).Spess = 0)
                    Me.elFin.M(4) += Me.mSolDx.materiali(i).nY
                    i += 1
                    If i = Me.mSolDx.materiali.Count Then Exit Do
                Loop
            End If
        End If
        ' A one-row M(4) band is doubled on slab layer M-1.
        If Me.elFin.M(4) = 1 Then 'solo se intercapedine rovescia adiacente al pannello di destra
            Me.mSolDx.materiali(Me.nodo.M - 1).nY = 2
            Me.mSolDx.materiali(Me.nodo.M - 1).deltaY /= 2
            Me.elFin.M(4) = 2
        End If
        Me.elFin.M(7) = 0 'quota di solaio ventilato radiante
        Me.elFin.M(8) = Me.mNfix 'paramento di sotto
        ' Madd1 rows are split by their cell in column N+Nadd. Empty ones join M(8), which holds
        ' the mNfix end band, and conducting ones go to M(7). Without Nadd1 columns they all go to
        ' M(8).
        If Me.nodo.Nadd1 > 0 Then
            For i = Me.nodo.M + Me.nodo.Madd To Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - 1
                If Me.nodo.mat(i, Me.nodo.N + Me.nodo.Nadd).Lambda = 0 Then
                    Me.elFin.M(8) += Me.nodo.mat(i, 0).nY
                Else
                    Me.elFin.M(7) += Me.nodo.mat(i, 0).nY
                End If
            Next
        Else
            For i = Me.nodo.M + Me.nodo.Madd To Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - 1
                Me.elFin.M(8) += Me.nodo.mat(i, 0).nY
            Next
        End If
        ' A one-row M(7) band is doubled on the conducting row, as above.
        If Me.elFin.M(7) = 1 Then
            For i = Me.nodo.M + Me.nodo.Madd To Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - 1
                If Me.nodo.mat(i, Me.nodo.N + Me.nodo.Nadd).Lambda > 0 Then
                    Me.nodo.mat(i, 0).nY = 2
                    Me.nodo.mat(i, 0).deltaY /= 2
                    Me.elFin.M(7) = 2
                End If
            Next
        End If
        'aggiorno gli altri array
        elFin.Ridim()
    End Sub
    ''' <summary>
    ''' Checks the layout and returns at the first inconsistency found. Element 0 is a code: 1 for
    ''' no wall layers, 2 for no slab layers, 3 when the first Nadd1 column has no thickness, and
    ''' otherwise the base value. Elements 1 and 2 give the display column and row of the offending
    ''' slot in GetMat's coordinates. The checks run in a fixed order, so the reported slot is the
    ''' first rule broken. If nothing is found, the base result is returned.
    ''' </summary>
    Public Overrides Function ValidaMat() As Integer()
        Dim tmp() As Integer = MyBase.ValidaMat()
        If Me.mParInf.materiali.Count = 0 Then
            tmp(0) = 1
            Return tmp
        ElseIf Me.mSolDx.materiali.Count = 0 Then
            tmp(0) = 2
            Return tmp
        End If
        Dim i As Integer = 0
        Dim j As Integer
        Dim condA As Double = 0
        Dim condB As Double = 0
        ' Wall pass, over layers with thickness only. A slot is reported when both walls are empty
        ' at that layer, or when one wall's layer is empty while a later layer of the same wall
        ' conducts. A tmp(2) of Count+Madd+Madd1+1 is the last display row (lower wall); 0 is row
        ' 0 (upper wall).
        For Each mtr As ClsMateriale In Me.mParInf.materiali
            If mtr.Spess > 0 Then
                condA += Me.mParInf.materiali(i).Lambda
                condB += Me.mParSup.materiali(i).Lambda
                If mtr.Lambda = 0 And Me.mParSup.materiali(i).Lambda = 0 Then
                    tmp(1) = i + Me.nodo.Nadd1
                    tmp(2) = Me.mSolDx.materiali.Count + Me.nodo.Madd + Me.nodo.Madd1 + 1
                    Return tmp
                ElseIf Me.Best(0, -1, i) = False And mtr.Lambda = 0 Then
                    tmp(1) = i + Me.nodo.Nadd1
                    tmp(2) = Me.mSolDx.materiali.Count + Me.nodo.Madd + Me.nodo.Madd1 + 1
                    Return tmp
                ElseIf Me.Best(2, -1, i) = False And Me.mParSup.materiali(i).Lambda = 0 Then
                    tmp(1) = i + Me.nodo.Nadd1
                    tmp(2) = 0
                    Return tmp
                End If
            End If
            i += 1
        Next
        ' A wall with no conducting layer of any thickness is reported at its first display
        ' column.
        If condA = 0 Then
            tmp(1) = Me.nodo.Nadd1
            tmp(2) = Me.mSolDx.materiali.Count + Me.nodo.Madd + Me.nodo.Madd1 + 1
            Return tmp
        ElseIf condB = 0 Then
            tmp(1) = Me.nodo.Nadd1
            tmp(2) = 0
            Return tmp
        End If
        i = 0
        ' A slab layer with thickness but no conductivity is reported in the slab column.
        For Each mtrD As ClsMateriale In Me.mSolDx.materiali
            If mtrD.Spess > 0 Then
                If mtrD.Lambda = 0 Then
                    tmp(1) = Me.mParInf.materiali.Count + Me.nodo.Nadd + Me.nodo.Nadd1
                    tmp(2) = i + Me.nodo.Madd1 + 1
                    Return tmp
                End If
            End If
            i += 1
        Next
        ' Every cell where a slab layer and a wall layer, both with thickness, cross must conduct.
        For i = 0 To Me.mSolDx.materiali.Count - 1
            If Me.mSolDx.materiali(i).Spess > 0 Then
                For j = 0 To Me.mParInf.materiali.Count - 1 'isolanti
                    If Me.mParInf.materiali(j).Spess > 0 Then
                        If Me.nodo.mat(i, j).Lambda = 0 Then
                            tmp(1) = j + Me.nodo.Nadd1
                            tmp(2) = i + Me.nodo.Madd1 + 1
                            Return tmp
                        End If
                    End If
                Next
            End If
        Next
        ' In Madd1 rows each wall-column cell must match the upper wall: conducting under a
        ' conducting upper-wall layer and empty under an empty one. The row is reported mirrored
        ' as M+Madd+Madd1-j.
        For i = 0 To Me.mParInf.materiali.Count - 1
            If Me.mParInf.materiali(i).Spess > 0 Then
                If Me.mParSup.materiali(i).Lambda > 0 Then
                    For j = Me.nodo.M + Me.nodo.Madd To Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - 1
                        If Me.nodo.mat(j, 0).Spess > 0 And Me.nodo.mat(j, i).Lambda = 0 Then
                            tmp(1) = i + Me.nodo.Nadd1
                            tmp(2) = Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - j
                            Return tmp
                        End If
                    Next
                End If
                If Me.mParSup.materiali(i).Lambda = 0 Then
                    For j = Me.nodo.M + Me.nodo.Madd To Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - 1
                        If Me.nodo.mat(j, 0).Spess > 0 And Me.nodo.mat(j, i).Lambda > 0 Then
                            tmp(1) = i + Me.nodo.Nadd1
                            tmp(2) = Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - j
                            Return tmp
                        End If
                    Next
                End If
            End If
        Next
        ' Nadd1 checks, in order. The first Nadd1 column must have thickness (code 3). A slab row
        ' with conducting Nadd1 material on both sides may not contain an empty Nadd1 cell. Each
        ' Nadd1 column with thickness needs some conducting cell across the slab rows. If a row's
        ' first Nadd1 cell is empty, no later one may conduct.
        If Me.nodo.Nadd1 > 0 Then
            If Me.nodo.mat(0, Me.nodo.N + Me.nodo.Nadd).Spess = 0 Then
                tmp(0) = 3
                tmp(1) = Me.nodo.Nadd1 - 1
                tmp(2) = Me.nodo.Madd1 + 1
                Return tmp
            End If
            For i = 0 To Me.mSolDx.materiali.Count - 1
                If Me.mSolDx.materiali(i).Spess > 0 Then
                    If Me.Best(3, +1, i) = False And Me.Best(3, -1, i) = False Then
                        For j = Me.nodo.N + Me.nodo.Nadd To Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1
                            If Me.nodo.mat(0, j).Spess > 0 And Me.nodo.mat(i, j).Lambda = 0 Then
                                ' Nadd1 columns are reported mirrored, with column N+Nadd at
                                ' display column Nadd1-1.
                                tmp(1) = Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1 - j
                                tmp(2) = i + Me.nodo.Madd1 + 1
                                Return tmp
                            End If
                        Next
                    End If
                End If
            Next
            For j = Me.nodo.N + Me.nodo.Nadd To Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1
                condA = 0
                If Me.nodo.mat(0, j).Spess > 0 Then
                    For i = 0 To Me.mSolDx.materiali.Count - 1
                        condA += Me.nodo.mat(i, j).Lambda
                    Next
                    If condA = 0 Then
                        tmp(1) = Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1 - j
                        tmp(2) = Me.nodo.Madd1 + 1
                        Return tmp
                    End If
                End If
            Next
            For i = 0 To Me.mSolDx.materiali.Count - 1
                If Me.nodo.mat(i, Me.nodo.N + Me.nodo.Nadd).Lambda = 0 Then
                    For j = Me.nodo.N + Me.nodo.Nadd + 1 To Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1
                        If Me.nodo.mat(0, j).Spess > 0 Then
                            If Me.nodo.mat(i, j).Lambda > 0 Then
                                tmp(1) = Me.nodo.Nadd1 - 1
                                tmp(2) = Me.nodo.Madd1 + 1
                                Return tmp
                            End If
                        End If
                    Next
                End If
            Next
        End If
        ' Madd rows with thickness must be filled under every conducting wall layer.
        For i = Me.nodo.M To Me.nodo.M + Me.nodo.Madd - 1 'isolanti del solaio ventilato radiante
            If Me.nodo.mat(i, 0).Spess > 0 Then
                For j = 0 To Me.mParInf.materiali.Count - 1
                    If Me.mParInf.materiali(j).Spess > 0 And Me.mParInf.materiali(j).Lambda > 0 Then
                        If Me.nodo.mat(i, j).Lambda = 0 Then
                            tmp(1) = j + Me.nodo.Nadd1
                            tmp(2) = i + Me.nodo.Madd1 + 1
                            Return tmp
                        End If
                    End If
                Next
            End If
        Next
        ' Side effect during validation: when the first Nadd column has no thickness but the
        ' second has, the row-M cell of the first takes the second's Lambda.
        If Me.nodo.Nadd > 1 Then
            If Me.nodo.mat(0, Me.nodo.N).Spess = 0 And Me.nodo.mat(0, Me.nodo.N + 1).Spess > 0 And Me.nodo.mat(Me.nodo.M, 0).Spess > 0 Then
                Me.nodo.mat(Me.nodo.M, Me.nodo.N).Lambda = Me.nodo.mat(Me.nodo.M, Me.nodo.N + 1).Lambda
            End If
        End If
        'isolanti fra lo zoccolo e il resto
        Dim j1, i1 As Integer
        Dim trovato As Boolean
        ' Nadd columns with thickness: each slab-row cell must conduct. In the Madd rows, a
        ' conducting cell may not have an empty thick cell at a lower Nadd column or Madd row
        ' index in line with it. It also may not have an empty cell in a wall column before the
        ' first conducting wall layer. An empty cell is reported when a cell before it in the row
        ' conducts and one above it in the column conducts.
        For j = Me.nodo.N To Me.nodo.N + Me.nodo.Nadd - 1
            If Me.nodo.mat(0, j).Spess > 0 Then
                'mollette solaio
                For i = 0 To Me.mSolDx.materiali.Count - 1
                    If Me.mSolDx.materiali(i).Spess > 0 And Me.nodo.mat(i, j).Lambda = 0 Then
                        tmp(1) = j + Me.nodo.Nadd1
                        tmp(2) = i + Me.nodo.Madd1 + 1
                        Return tmp
                    End If
                Next
                'caso di isolante zoccolo
                For i = Me.nodo.M To Me.nodo.M + Me.nodo.Madd - 1
                    If Me.nodo.mat(i, 0).Spess > 0 Then
                        If Me.nodo.mat(i, j).Lambda > 0 Then
                            'esiste un isolante zoccolo in riga i
                            'cerco a sinistra
                            For j1 = Me.nodo.N To j - 1
                                If Me.nodo.mat(i, j1).Lambda = 0 And Me.nodo.mat(0, j1).Spess > 0 Then
                                    tmp(1) = j1 + Me.nodo.Nadd1
                                    tmp(2) = i + Me.nodo.Madd1 + 1
                                    Return tmp
                                End If
                            Next
                            'cerco l'alto
                            For i1 = Me.nodo.M To i - 1
                                If Me.nodo.mat(i1, j).Lambda = 0 And Me.nodo.mat(i1, 0).Spess > 0 Then
                                    tmp(1) = j + Me.nodo.Nadd1
                                    tmp(2) = i1 + Me.nodo.Madd1 + 1
                                    Return tmp
                                End If
                            Next
                            'cerco a destra
                            For j1 = Me.nodo.N - 1 To 0 Step -1
                                If Me.mParInf.materiali(j1).Spess > 0 Then
                                    If Me.mParInf.materiali(j1).Lambda <> 0 Then
                                        'esiste un tbr
                                        Exit For
                                    Else 'esiste un vuoto
                                        If Me.nodo.mat(i, j1).Lambda = 0 And Me.nodo.mat(i, 0).Spess > 0 Then 'se lo pananello esterno
                                            tmp(1) = Me.nodo.Nadd1 + j1
                                            tmp(2) = i + Me.nodo.Madd1 + 1
                                            Return tmp
                                        End If
                                    End If
                                End If
                            Next
                        Else
                            'caso di andamento orizzontale dell'isolante radiante fino al nodo
                            trovato = False
                            For j1 = j - 1 To Me.nodo.N Step -1
                                If Me.nodo.mat(i, j1).Lambda > 0 And Me.nodo.mat(0, j1).Spess > 0 Then
                                    trovato = True
                                End If
                            Next
                            If trovato Then
                                'trovato testa a isolante nodo
                                'cerco alto
                                For i1 = i - 1 To Me.nodo.M Step -1
                                    If Me.nodo.mat(i1, j).Lambda > 0 And Me.nodo.mat(i1, 0).Spess > 0 Then
                                        tmp(1) = j + Me.nodo.Nadd1
                                        tmp(2) = i + Me.nodo.Madd1 + 1
                                        Return tmp
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next
            End If
        Next
        ' The same neighbour checks applied to the Nadd1 columns in the Madd rows, reported with
        ' mirrored display columns.
        For i = Me.nodo.M To Me.nodo.M + Me.nodo.Madd - 1
            If Me.nodo.mat(i, 0).Spess > 0 Then 'nodo presente 
                'mollette solaio
                For j = Me.nodo.N + Me.nodo.Nadd To Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1
                    If Me.nodo.mat(0, j).Spess > 0 Then 'nodo presente
                        If Me.nodo.mat(i, j).Lambda > 0 Then
                            For j1 = j - 1 To Me.nodo.N + Me.nodo.Nadd Step -1
                                If Me.nodo.mat(i, j1).Lambda = 0 Then
                                    tmp(1) = Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1 - j1
                                    tmp(2) = i + Me.nodo.Madd1 + 1
                                    Return tmp
                                End If
                            Next
                            For i1 = i - 1 To Me.nodo.M Step -1
                                If Me.nodo.mat(i1, j).Lambda = 0 Then
                                    tmp(1) = Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1 - j
                                    tmp(2) = i1 + Me.nodo.Madd1 + 1
                                    Return tmp
                                End If
                            Next
                            'cerco a destra
                            For i1 = Me.nodo.M - 1 To 0 Step -1
                                If Me.nodo.mat(i1, j).Lambda = 0 Then
                                    tmp(1) = Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1 - j
                                    tmp(2) = i1 + Me.nodo.Madd1 + 1
                                    Return tmp
                                Else
                                    Exit For
                                End If
                            Next
                        Else
                            'caso di andamento orizzontale dell'isolante radiante fino al nodo
                            trovato = False
                            For j1 = j - 1 To Me.nodo.N + Me.nodo.Nadd Step -1
                                If Me.nodo.mat(i, j1).Lambda > 0 And Me.nodo.mat(0, j1).Spess > 0 Then
                                    trovato = True
                                End If
                            Next
                            If trovato Then
                                'trovato testa a isolante nodo
                                'cerco alto
                                For i1 = i - 1 To Me.nodo.M Step -1
                                    If Me.nodo.mat(i1, j).Lambda > 0 And Me.nodo.mat(i1, 0).Spess > 0 Then
                                        tmp(1) = Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1 - j
                                        tmp(2) = i + Me.nodo.Madd1 + 1
                                        Return tmp
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next
            End If
        Next
        'isolante nodo fra lo spigolo e il semipannello
        For i = Me.nodo.M + Me.nodo.Madd To Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - 1 'isolanti del solaio ventilato radiante
            If Me.nodo.mat(i, 0).Spess > 0 Then
                For j = Me.nodo.N + Me.nodo.Nadd To Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1
                    If Me.nodo.mat(0, j).Spess > 0 Then
                        If Me.nodo.mat(i, j).Lambda > 0 Then
                            For i1 = i - 1 To Me.nodo.M + Me.nodo.Madd Step -1 'cerco dall'alto verso il basso
                                If Me.nodo.mat(i1, j).Lambda = 0 Then
                                    tmp(1) = Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1 - j
                                    tmp(2) = Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - i
                                    Return tmp
                                End If
                            Next
                            ' Both branches leave on the first pass, so only slab row 0 is tested
                            ' here.
                            For i1 = 0 To Me.nodo.M - 1 'non trovato, allora cerco l'assenza di materiale
                                If Me.nodo.mat(i1, j).Lambda > 0 Then
                                    Exit For
                                Else
                                    tmp(1) = Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1 - j
                                    tmp(2) = Me.nodo.Madd1 + 1 + i1
                                    Return tmp
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        Next
        Return tmp
    End Function
    '**************************************************************************************************************
    Public Sub New(ti As Integer)
        ' Builds the default layout: one 0.3 layer in each wall and in the slab, and one nodo row
        ' or column per group, with Nadd1 present only for types below 3. Type-specific
        ' thicknesses and boundary settings follow. Example: type 6 first gets category "IF" and
        ' 0.1 insulation rows and columns; the mTipo > 4 block then overwrites the category with
        ' "SF" and sets Bint(1)=1, Bint(2)=2 and temperatures 10 and 20.
        MyBase.New("B", ti)
        Me.elFin = New ClsElFinB
        Dim mtr As New ClsMateriale
        mtr.Spess = 0.3
        Me.mParInf.materiali.Add(mtr)
        ' The upper wall starts as a clone of the lower one, so both hold the same number of
        ' layers, as the layout rule needs.
        Me.mParSup = Me.mParInf.Clone
        mtr = New ClsMateriale
        mtr.Spess = 0.3
        Me.mSolDx.materiali.Add(mtr)
        Me.mSolDx.Orient = 0
        Me.nodo.M = 1
        Me.nodo.N = 1
        Me.nodo.Madd = 1
        Me.nodo.Nadd = 1
        Me.nodo.Madd1 = 1
        If Me.mTipo < 3 Then
            Me.nodo.Nadd1 = 1
        Else
            Me.nodo.Nadd1 = 0
        End If
        Select Case Me.mTipo
            Case 1
                'ponte in legno vert-orizz comune non isolato
                Me.nodo.mat(0, Me.nodo.N + 1).Spess = 0.5
            Case 2
                'ponte in legno vert-orizz comune isolato
                Me.nodo.mat(Me.nodo.M, 0).Spess = 0.1  'isolante lungo la parete esterna
                Me.nodo.mat(0, Me.nodo.N).Spess = 0.1  'isolante lungo la parete interna
                Me.nodo.mat(Me.nodo.M + 1, 0).Spess = 0.1  'isolante lungo la parete inferiore
                Me.nodo.mat(0, Me.nodo.N + 1).Spess = 0.5 'trave
            Case 3, 5, 7
                'balconi
                Me.mCat = "IF"
            Case 4, 6, 8
                'terrazzi
                Me.mCat = "IF"
                Me.nodo.mat(Me.nodo.M, 0).Spess = 0.1  'isolante lungo la parete esterna
                Me.nodo.mat(0, Me.nodo.N).Spess = 0.1  'isolante lungo la parete interna
                Me.nodo.mat(Me.nodo.M + 1, 0).Spess = 0.1  'isolante lungo la parete inferiore
        End Select
        If Me.mTipo > 4 Then
            'ponte in legno verticale solaio non ventilato freddo
            'ponte in legno verticale solaio non ventilato caldo
            'ponte in legno verticale solaio ventilato freddo
            'ponte in legno verticale solaio ventilato caldo
            If Me.mTipo < 7 Then 'solaio non ventilato
                ' Bint 1 and 2 both take the non-zero branch in DefRs. Only a 0 selects elFin.Rse.
                Me.cli.Bint(1) = 1
                Me.cli.Bint(2) = 2
                Me.mCat = "SF" 'solaio freddo
                Me.cli.Temper(1) = 10 'esterno
                Me.cli.Temper(2) = 20 'interno
            Else 'solaio ventilato
                Me.cli.Bint(1) = 2
                Me.cli.Bint(2) = 1
                Me.mCat = "NF" 'solaio radiante freddo
                Me.cli.Temper(1) = 20 'esterno
                Me.cli.Temper(2) = 10 'interno
            End If
        Else
            'ponte in legno comune o verticale a parete esterna ventilata
            Me.cli.Bint(1) = 2
            Me.cli.Bint(2) = 2
        End If
    End Sub
    ''' <summary>
    ''' Maps display coordinates to storage and returns a clone of the stored material. A slot
    ''' outside every band gets a new blank ClsMateriale. Display row 0 is the upper wall and the
    ''' last row (slab count + Madd1 + Madd + 1) the lower wall. Rows 1 to Madd1 and columns 0 to
    ''' Nadd1-1 are mirrored. Example with every count at 1: (indX 0, indY 1) is nodo cell (2, 2),
    ''' and (3, 2) is slab layer 0.
    ''' </summary>
    Protected Overrides Function GetMat(indX As Integer, indY As Integer) As ClsMateriale
        'restituisce il materiale della mesh(indX,indY)
        'evita il lavoro di controllare che qualunque sia l'indY o l'indX il materiale viene comunque restituito giusto
        Dim tmp As New ClsMateriale
        Select Case indY
            Case 0 'parete esterna
                If indX > Me.nodo.Nadd1 - 1 And indX <= Me.mParInf.materiali.Count + Me.nodo.Nadd1 - 1 Then
                    Return Me.mParSup.materiali(indX - Me.nodo.Nadd1).Clone
                End If
            Case 1 To Me.nodo.Madd1 'corilii inferiori esterni
                Select Case indX
                    Case 0 To Me.nodo.Nadd1 - 1
                        Return Me.nodo.mat(Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - indY, Me.nodo.Nadd1 + Me.nodo.N + Me.nodo.Nadd - 1 - indX).Clone
                    Case Me.nodo.Nadd1 To Me.nodo.Nadd1 + Me.nodo.N - 1
                        Return Me.nodo.mat(Me.nodo.M + Me.nodo.Madd + Me.nodo.Madd1 - indY, indX - Me.nodo.Nadd1).Clone
                End Select
            ' The central band covers the slab layers, and the column right after the Nadd block
            ' is the slab itself.
            Case Me.nodo.Madd1 + 1 To Me.nodo.Madd1 + Me.mSolDx.materiali.Count 'corpo central
                Select Case indX
                    Case 0 To Me.nodo.Nadd1 - 1 'corilii esterni di sinistra
                        Return Me.nodo.mat(indY - Me.nodo.Madd1 - 1, Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1 - indX).Clone
                    Case Me.nodo.Nadd1 To Me.nodo.Nadd1 + Me.mParInf.materiali.Count + Me.nodo.Nadd - 1
                        Return Me.nodo.mat(indY - Me.nodo.Madd1 - 1, indX - Me.nodo.Nadd1).Clone
                    Case Me.nodo.Nadd1 + Me.mParInf.materiali.Count + Me.nodo.Nadd
                        Return Me.mSolDx.materiali(indY - Me.nodo.Madd1 - 1).Clone
                End Select
            Case Me.nodo.M + Me.nodo.Madd1 + 1 To Me.nodo.M + Me.nodo.Madd1 + Me.nodo.Madd
                Select Case indX
                    Case 0 To Me.nodo.Nadd1 - 1
                        Return Me.nodo.mat(indY - Me.nodo.Madd1 - 1, Me.nodo.Nadd1 + Me.nodo.N + Me.nodo.Nadd - 1 - indX).Clone
                    Case Me.nodo.Nadd1 To Me.nodo.Nadd1 + Me.nodo.N + Me.nodo.Nadd - 1
                        Return Me.nodo.mat(indY - Me.nodo.Madd1 - 1, indX - Me.nodo.Nadd1).Clone
                End Select
            Case Me.mSolDx.materiali.Count + Me.nodo.Madd1 + Me.nodo.Madd + 1 'parete interna
                If indX >= Me.nodo.Nadd1 And indX < Me.mParInf.materiali.Count + Me.nodo.Nadd1 Then
                    Return Me.mParInf.materiali(indX - Me.nodo.Nadd1).Clone
                End If
        End Select
        Return tmp
    End Function
    ''' <summary>
    ''' Stores a clone of mtr in the slot GetMat would read, keeping the slot's existing thickness
    ''' when it was above zero. Assigning a material therefore changes Lambda and the other
    ''' properties without altering the geometry, while a zero-thickness slot takes mtr's thickness.
    ''' This matters because row 0 and column 0 of nodo.mat carry column and row thicknesses.
    ''' CalcSpess runs at the end so the totals follow the change.
    ''' </summary>
    Protected Overrides Sub SetMat(indX As Integer, indY As Integer, ByRef mtr As ClsMateriale)
        Dim tmp As Double
        Select Case indY
            Case 0 'parete esterna
                If indX >= Me.nodo.Nadd1 And indX < Me.mParInf.materiali.Count + Me.nodo.Nadd1 Then
                    tmp = Me.mParSup.materiali(indX - Me.nodo.Nadd1).Spess
                    Me.mParSup.materiali(indX - Me.nodo.Nadd1) = mtr.Clone
                    If tmp > 0 Then
                        Me.mParSup.materiali(indX - Me.nodo.Nadd1).Spess = tmp
                    End If
                End If
            Case 1 To Me.nodo.Madd1 'corilii inferiori esterni
                Select Case indX
                    Case 0 To Me.nodo.Nadd1 - 1
                        tmp = Me.nodo.mat(Me.nodo.M + Me.nodo.Madd1 + Me.nodo.Madd - indY, Me.nodo.Nadd1 + Me.nodo.N + Me.nodo.Nadd - 1 - indX).Spess
                        Me.nodo.mat(Me.nodo.M + Me.nodo.Madd1 + Me.nodo.Madd - indY, Me.nodo.Nadd1 + Me.nodo.N + Me.nodo.Nadd - 1 - indX) = mtr.Clone
                        If tmp > 0 Then
                            Me.nodo.mat(Me.nodo.M + Me.nodo.Madd1 + Me.nodo.Madd - indY, Me.nodo.Nadd1 + Me.nodo.N + Me.nodo.Nadd - 1 - indX).Spess = tmp
                        End If
                    Case Me.nodo.Nadd1 To Me.nodo.Nadd1 + Me.mParInf.materiali.Count - 1
                        tmp = Me.nodo.mat(Me.nodo.M + Me.nodo.Madd1 + Me.nodo.Madd - indY, indX - Me.nodo.Nadd1).Spess
                        Me.nodo.mat(Me.nodo.M + Me.nodo.Madd1 + Me.nodo.Madd - indY, indX - Me.nodo.Nadd1) = mtr.Clone
                        If tmp > 0 Then
                            Me.nodo.mat(Me.nodo.M + Me.nodo.Madd1 + Me.nodo.Madd - indY, indX - Me.nodo.Nadd1).Spess = tmp
                        End If
                End Select
            Case Me.nodo.Madd1 + 1 To Me.nodo.Madd1 + Me.mSolDx.materiali.Count 'corpo central
                Select Case indX
                    Case 0 To Me.nodo.Nadd1 - 1 'corilii esterni di sinistra
                        tmp = Me.nodo.mat(indY - Me.nodo.Madd1 - 1, Me.nodo.N + Me.nodo.Nadd1 + Me.nodo.Nadd - 1 - indX).Spess
                        Me.nodo.mat(indY - Me.nodo.Madd1 - 1, Me.nodo.N + Me.nodo.Nadd1 + Me.nodo.Nadd - 1 - indX) = mtr.Clone
                        If tmp > 0 Then
                            Me.nodo.mat(indY - Me.nodo.Madd1 - 1, Me.nodo.N + Me.nodo.Nadd1 + Me.nodo.Nadd - 1 - indX).Spess = tmp
                        End If
                    Case Me.nodo.Nadd1 To Me.nodo.Nadd1 + Me.mParInf.materiali.Count + Me.nodo.Nadd - 1
                        tmp = Me.nodo.mat(indY - Me.nodo.Madd1 - 1, indX - Me.nodo.Nadd1).Spess
                        Me.nodo.mat(indY - Me.nodo.Madd1 - 1, indX - Me.nodo.Nadd1) = mtr.Clone
                        If tmp > 0 Then
                            Me.nodo.mat(indY - Me.nodo.Madd1 - 1, indX - Me.nodo.Nadd1).Spess = tmp
                        End If
                    Case Me.nodo.Nadd1 + Me.mParInf.materiali.Count + Me.nodo.Nadd
                        tmp = Me.mSolDx.materiali(indY - Me.nodo.Madd1 - 1).Spess
                        Me.mSolDx.materiali(indY - Me.nodo.Madd1 - 1) = mtr.Clone
                        If tmp > 0 Then
                            Me.mSolDx.materiali(indY - Me.nodo.Madd1 - 1).Spess = tmp
                        End If
                End Select
            Case Me.nodo.M + Me.nodo.Madd1 + 1 To Me.nodo.M + Me.nodo.Madd1 + Me.nodo.Madd
                Select Case indX
                    Case 0 To Me.nodo.Nadd1 - 1
                        ' In this branch the old thickness is not kept; the clone's Spess replaces
                        ' it.
                        Me.nodo.mat(indY - Me.nodo.Madd1 - 1, Me.nodo.N + Me.nodo.Nadd + Me.nodo.Nadd1 - 1 - indX) = mtr.Clone
                    Case Me.nodo.Nadd1 To Me.nodo.Nadd1 + Me.nodo.N + Me.nodo.Nadd - 1
                        tmp = Me.nodo.mat(indY - Me.nodo.Madd1 - 1, indX - Me.nodo.Nadd1).Spess
                        Me.nodo.mat(indY - Me.nodo.Madd1 - 1, indX - Me.nodo.Nadd1) = mtr.Clone
                        If tmp > 0 Then
                            Me.nodo.mat(indY - Me.nodo.Madd1 - 1, indX - Me.nodo.Nadd1).Spess = tmp
                        End If
                End Select
            Case Me.mSolDx.materiali.Count + Me.nodo.Madd1 + Me.nodo.Madd + 1 'parete interna
                If indX >= Me.nodo.Nadd1 And indX < Me.mParInf.materiali.Count + Me.nodo.Nadd1 Then
                    tmp = Me.mParInf.materiali(indX - Me.nodo.Nadd1).Spess
                    Me.mParInf.materiali(indX - Me.nodo.Nadd1) = mtr.Clone
                    If tmp > 0 Then
                        Me.mParInf.materiali(indX - Me.nodo.Nadd1).Spess = tmp
                    End If
                End If
        End Select
        ' Runs on every path, including slots outside all bands, where nothing was stored.
        Me.CalcSpess()
    End Sub
End Class
