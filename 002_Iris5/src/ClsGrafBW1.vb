' Draws a layered cross-section on a Graphics surface and maps clicks back to its cells,
' overriding drawing steps of ClsGraf. CalcDim fills the pixel node arrays nx and ny from mPonte's
' layer thicknesses, scaled by mScala from the origin x0, y0. Every other method reads those
' nodes, so CalcDim has to run before any drawing or hit-testing. DisegnaPonteMat paints the
' material cells, DisegnaBordi and DisegnaLineeFlusso trace three boundary outlines whose colour
' or presence depends on cli.Bint, and ScriviNumeri, ScriviAB and ScriviNumAmb add labels.
' PuntoToInd turns a point into a column and row index pair, and EvidMat outlines the cell for
' such a pair on img.
Imports it.zenvozo.base

''' <summary>
''' Pixel y grows downward: y0 is the bottom baseline, y0 - hPix the top edge, and x0 to x0 + wPix
''' the horizontal extent. Every thickness Spess or length Lungh is multiplied by mScala to become
''' pixels, and layers stack upward by subtracting from y.
''' </summary>
Public Class ClsGrafBW1
    Inherits ClsGraf

    ''' <summary>
    ''' Writes the three structure numbers 1 to 3 in 20-point bold black. 1 is centred on the ParInf
    ''' thickness at the baseline, 2 sits at the right edge halfway between ny(3) and ny(6), and 3
    ''' sits above the top edge between nx(5 + Madd1) and nx(6 + Madd1). The fixed -10, -20 and -30
    ''' pixel offsets pull the text off those anchor points.
    ''' </summary>
    Protected Overrides Sub ScriviNumStrutt(ByRef g As Graphics)
        Dim col As Brush = Brushes.Black
        Dim fn As New Font("Microsoft sans serif", 20, FontStyle.Bold)
        Dim xp As Single, yp As Single
        For i As Integer = 0 To 2
            col = Brushes.Black
            Select Case i
                Case 0
                    ' Half the scaled ParInf.Spess centres the label on that column. E.g. nx(5) =
                    ' 100, Spess = 0.3 and mScala = 200 give xp = 100 + 30 - 10 = 120.
                    xp = nx(5) + mScala * CType(mPonte.ParInf, ClsPareteBase).Spess / 2 - 10
                    yp = y0
                Case 1
                    xp = x0 + wPix
                    yp = (ny(3) + ny(6)) / 2 - 20
                Case 2
                    xp = (nx(5 + mPonte.nodo.Madd1) + nx(6 + mPonte.nodo.Madd1)) / 2 - 10
                    yp = y0 - hPix - 30
            End Select
            g.DrawString((i + 1).ToString, fn, col, xp, yp)
        Next
        fn.Dispose()
    End Sub

    ''' <summary>
    ''' Traces the outline of each of the three boundary groups through DisegnaLinee, but only for a
    ''' group whose cli.Bint entry is above zero. Lengths passed with codes 1 and -1 are nx
    ''' differences (horizontal runs), and lengths with 2 and -2 are ny differences (vertical runs).
    ''' DisegnaBordi draws the same segment sequence with explicit DrawLine calls, so a change to
    ''' one outline has to be made in both.
    ''' </summary>
    Protected Overrides Sub DisegnaLineeFlusso(ByRef g As Graphics)
        ' j is the last index of nx as sized by CalcDim (8 + 2 * Madd1), so nx(j), nx(j - 1) and
        ' nx(j - 2) are the three rightmost nodes. With Madd1 = 1, j = 10.
        Dim lungh As Single, xs As Single, ys As Single, j As Integer = 8 + 2 * mPonte.nodo.Madd1 'per L-ponti etc.
        'PARETE SUPERIORE
        If mPonte.cli.Bint(1) > 0 Then
            '--------------------------------------------
            lungh = y0 - ny(0) + ny(1) - ny(2)
            ' When ny(0), ny(1) and ny(2) are equal, as in CalcDim's default branch, lungh reduces
            ' to y0 - ny(0), and this vertical run rises from y0 to ny(0) at x = nx(j - 2).
            xs = nx(j - 2) : ys = y0 - lungh
            DisegnaLinee(lungh, xs, ys, 2, g)

            ' ys is left at the top of the previous run, so each segment starts where the last one
            ' ended.
            lungh = nx(j - 1) - nx(j - 2)
            xs = nx(j - 2) 'ys=ok
            DisegnaLinee(lungh, xs, ys, 1, g)

            lungh = ny(0) - ny(1) + ny(2) - ny(3)
            xs = nx(j - 1) ': ys = ok
            DisegnaLinee(lungh, xs, ys, -2, g)

            lungh = nx(j) - nx(j - 1)
            ys = ny(3) - 1
            DisegnaLinee(lungh, xs, ys, 1, g)
        End If

        If mPonte.cli.Bint(2) > 0 Then
            'SOPP
            lungh = nx(j) - nx(j - 2)
            ' The SOPP group starts with one horizontal run along ny(6) spanning the three
            ' rightmost nodes.
            xs = nx(j - 2) : ys = ny(6)
            DisegnaLinee(lungh, xs, ys, 1, g)

            ' Each step i moves one column to the left (nx(j - 2 - i) to nx(j - 1 - i)) and one
            ' Madd1 layer up. The horizontal run lies on ny(6) for the first step and on ny(7 + i)
            ' after that, and the vertical run climbs to ny(8 + i). With Madd1 = 0 the loop does
            ' not run.
            For i As Integer = 1 To mPonte.nodo.Madd1
                lungh = nx(j - 1 - i) - nx(j - 2 - i)
                xs = nx(j - 2 - i)
                If i = 1 Then ys = ny(6) Else ys = ny(7 + i)
                DisegnaLinee(lungh, xs, ys, 1, g)

                If i = 1 Then lungh = ny(6) - ny(8 + i) Else lungh = ny(7 + i) - ny(8 + i)
                DisegnaLinee(lungh, xs, ys, -2, g)
            Next
        End If
        'PARETE INFERIORE
        If mPonte.cli.Bint(0) > 0 Then
            '--------------------------------------------
            lungh = y0 - ny(1)
            ' The lower-wall outline starts at (nx(5), y0) and climbs leftward through nx(2),
            ' nx(1) and x0. It then turns right through nx(3) and nx(4) back to nx(5), each turn
            ' at the next ny level.
            xs = nx(5) : ys = y0
            DisegnaLinee(lungh, xs, ys, -2, g)

            ys = ny(1) - 1
            lungh = nx(5) - nx(2)
            DisegnaLinee(lungh, xs, ys, -1, g)

            xs = nx(2)
            lungh = ny(1) - ny(3)
            DisegnaLinee(lungh, xs, ys, -2, g)

            lungh = nx(2) - nx(1)
            ys = ny(3) - 1
            DisegnaLinee(lungh, xs, ys, -1, g)

            lungh = ny(3) - ny(4)
            xs = nx(1)
            DisegnaLinee(lungh, xs, ys, -2, g)

            lungh = nx(1) - x0
            ys = ny(4) - 1
            DisegnaLinee(lungh, xs, ys, -1, g)

            lungh = ny(4) - ny(5)
            xs = x0
            DisegnaLinee(lungh, xs, ys, -2, g)

            lungh = nx(3) - x0
            ys = ny(5)
            DisegnaLinee(lungh, xs, ys, 1, g)

            lungh = ny(5) - ny(6)
            xs = nx(3)
            DisegnaLinee(lungh, xs, ys, -2, g)

            lungh = nx(4) - nx(3)
            ys = ny(6)
            DisegnaLinee(lungh, xs, ys, 1, g)

            lungh = ny(6) - ny(7)
            xs = nx(4)
            DisegnaLinee(lungh, xs, ys, -2, g)

            lungh = nx(5) - nx(4)
            ys = ny(7)
            DisegnaLinee(lungh, xs, ys, 1, g)

            ' For each Madd1 layer, a horizontal run ends at nx(i + 5) on ny(i + 7). That height
            ' is clamped to ny(7) on the first step, or whenever ny(i + 7) lies below ny(7) on
            ' screen. The vertical run then climbs from that height to ny(i + 8).
            For i As Integer = 1 To mPonte.nodo.Madd1
                lungh = nx(i + 5) - nx(i + 4)
                xs = nx(i + 5)
                ys = ny(i + 7)
                If i = 1 Or ys > ny(7) Then ys = ny(7)
                DisegnaLinee(lungh, xs, ys, -1, g)

                lungh = ys - ny(i + 8)
                DisegnaLinee(lungh, xs, ys, -2, g)
            Next
        End If
    End Sub

    ''' <summary>
    ''' After MyBase.DisegnaPonteMat runs, fills each material cell as a rectangle through
    ''' DisegnaMat, block by block; each cell spans xp to xs horizontally and ys to yp vertically.
    ''' Every loop moves its start coordinate to the end of the cell just drawn, so cells tile
    ''' without gaps. A SolidBrush is made per cell from the material's Colore and disposed right
    ''' after use, and CompletaGraf is called once all blocks are painted.
    ''' </summary>
    Public Overloads Overrides Sub DisegnaPonteMat(ByVal dimX As Integer, ByVal dimY As Integer, ByVal bCol As Byte, Optional ByRef g As Graphics = Nothing)
        MyBase.DisegnaPonteMat(dimX, dimY, bCol, g)
        Dim nd As ClsNodo, xs As Single, xp As Single, ys As Single, yp As Single
        Dim mt As SolidBrush

        nd = mPonte.nodo
        'solaio solaio (sopra)
        xp = nx(7 + 2 * mPonte.nodo.Madd1)
        xs = x0 + wPix
        ys = ny(6)
        For i As Integer = 0 To CType(mPonte.SolDx, ClsPareteBase).materiali.Count - 1
            yp = ys + CType(mPonte.SolDx, ClsPareteBase).materiali(i).Spess * mScala
            mt = New SolidBrush(CType(mPonte.SolDx, ClsPareteBase).materiali(i).Colore)
            DisegnaMat(g, bCol, mt, xp, xs, ys, yp)
            mt.Dispose()
            ys = yp
        Next

        ' Second block: the grid where SolDx rows cross the ParInf columns starting at nx(5). Row
        ' j and column i take the colour of nd.mat(j, i), so mat is indexed row first, column
        ' second.
        ys = ny(6)
        For j As Integer = 0 To CType(mPonte.SolDx, ClsPareteBase).materiali.Count - 1
            xp = nx(5)
            yp = ys + CType(mPonte.SolDx, ClsPareteBase).materiali(j).Spess * mScala
            'solaio solaio                                  (sopra)
            For i As Integer = 0 To CType(mPonte.ParInf, ClsPareteBase).materiali.Count - 1
                'parinf parinf               (sopra)
                xs = xp + CType(mPonte.ParInf, ClsPareteBase).materiali(i).Spess * mScala
                mt = New SolidBrush(nd.mat(j, i).Colore)
                DisegnaMat(g, bCol, mt, xp, xs, ys, yp)
                mt.Dispose()
                xp = xs
            Next
            ys = yp
        Next

        ' Third block: the Madd1 layers from the top edge downward. The loop runs from i = Madd1 -
        ' 1 to 0, so the topmost layer comes first; layer i ends at ny(8 + i), and the lowest (i =
        ' 0) ends at ny(6). Each layer is painted across the Nadd1 columns from x0 and then across
        ' the ParInf columns from nx(5).
        ys = y0 - hPix
        For i As Integer = nd.Madd1 - 1 To 0 Step -1
            If i = 0 Then
                yp = ny(6)
            Else
                yp = ny(8 + i)
            End If
            'SolSol            Nord
            xp = x0
            ' The Nadd1 columns are read in reverse (column N + Nadd + Nadd1 - 1 - j), so the last
            ' column of that group lies against x0. Widths come from row 0 of mat, while colours
            ' come from the layer's own row.
            For j As Integer = 0 To nd.Nadd1 - 1
                xs = xp + nd.mat(0, nd.N + nd.Nadd + nd.Nadd1 - 1 - j).Spess * mScala
                mt = New SolidBrush(nd.mat(nd.M + nd.Madd + i, nd.N + nd.Nadd + nd.Nadd1 - 1 - j).Colore)
                DisegnaMat(g, bCol, mt, xp, xs, ys, yp)
                mt.Dispose()
                xp = xs
            Next
            'parinf parinf          SUD
            xp = nx(5)
            For j As Integer = 0 To CType(mPonte.ParInf, ClsPareteBase).materiali.Count - 1
                xs = xp + CType(mPonte.ParInf, ClsPareteBase).materiali(j).Spess * mScala
                mt = New SolidBrush(nd.mat(nd.M + nd.Madd + i, j).Colore)
                DisegnaMat(g, bCol, mt, xp, xs, ys, yp)
                mt.Dispose()
                xp = xs
            Next
            ys = yp
        Next
        ' Skipped when there is no width left of nx(5). In that case ys is set straight to the
        ' lower face of the slab.
        If nx(5) - x0 > 0 Then
            ys = ny(6)
            For i As Integer = 0 To CType(mPonte.SolDx, ClsPareteBase).materiali.Count - 1
                xp = x0
                yp = ys + CType(mPonte.SolDx, ClsPareteBase).materiali(i).Spess * mScala
                ' Same reverse column order as the Nadd1 columns above, this time for the SolDx
                ' rows between x0 and nx(5).
                For j As Integer = nd.Nadd + nd.Nadd1 - 1 To nd.Nadd Step -1
                    xs = xp + nd.mat(0, nd.N + j).Spess * mScala
                    mt = New SolidBrush(nd.mat(i, nd.N + j).Colore)
                    DisegnaMat(g, bCol, mt, xp, xs, ys, yp) '306
                    mt.Dispose()
                    xp = xs
                Next
                ys = yp
            Next
        Else
            ys = ny(6) + CType(mPonte.SolDx, ClsPareteBase).Spess * mScala
        End If
        ' Fourth block: the Madd rows M to M + Madd - 1 below the SolDx band, each spanning the
        ' ParInf, Nadd and Nadd1 columns. A row with zero thickness is skipped and does not move
        ' ys.
        For i As Integer = 0 To nd.Madd - 1 'mp #
            If nd.mat(nd.M + i, 0).Spess > 0 Then
                '--------------------------------------------------------------------------------------------------------
                yp = ys + nd.mat(nd.M + i, 0).Spess * mScala
                'parinf parinf
                xp = nx(5)
                ' The column count here is nd.N, while widths are read from ParInf.materiali(j),
                ' so ParInf needs at least N materials.
                For j As Integer = 0 To nd.N - 1
                    xs = xp + CType(mPonte.ParInf, ClsPareteBase).materiali(j).Spess * mScala
                    mt = New SolidBrush(nd.mat(nd.M + i, j).Colore)
                    DisegnaMat(g, bCol, mt, xp, xs, ys, yp)
                    mt.Dispose()
                    xp = xs
                Next
                'rivest verticale    o  connessione
                For j As Integer = 0 To nd.Nadd - 1
                    xs = xp + nd.mat(0, nd.N + j).Spess * mScala
                    mt = New SolidBrush(nd.mat(nd.M + i, nd.N + j).Colore)
                    DisegnaMat(g, bCol, mt, xp, xs, ys, yp) '306
                    mt.Dispose()
                    xp = xs
                Next
                'solSol                   Nord
                xp = x0
                For j As Integer = 0 To nd.Nadd1 - 1
                    xs = xp + nd.mat(0, nd.N + nd.Nadd + nd.Nadd1 - 1 - j).Spess * mScala
                    mt = New SolidBrush(nd.mat(nd.M + i, nd.N + nd.Nadd + nd.Nadd1 - 1 - j).Colore)
                    DisegnaMat(g, bCol, mt, xp, xs, ys, yp) '306
                    mt.Dispose()
                    xp = xs
                Next
                ys = yp
            End If
        Next
        'SOLsOL     #
        xp = nx(5)
        ' Fifth block: the ParInf column, from ys (now below the last painted Madd row) down to
        ' the baseline y0.
        yp = y0
        For j As Integer = 0 To CType(mPonte.ParInf, ClsPareteBase).materiali.Count - 1
            xs = xp + CType(mPonte.ParInf, ClsPareteBase).materiali(j).Spess * mScala
            mt = New SolidBrush(CType(mPonte.ParInf, ClsPareteBase).materiali(j).Colore)
            DisegnaMat(g, bCol, mt, xp, xs, ys, yp)
            mt.Dispose()
            xp = xs
        Next
        'rivestVert              est Colore
        xp = nx(6 + 2 * nd.Madd1)
        ' Sixth block: each Nadd column with nonzero width, starting at nx(6 + 2 * Madd1), gets
        ' the SolDx rows stacked from ny(6). Zero-width columns are skipped without moving xp.
        For i As Integer = 0 To nd.Nadd - 1
            If nd.mat(0, nd.N + i).Spess > 0 Then
                xs = xp + nd.mat(0, nd.N + i).Spess * mScala
                ys = ny(6)
                For j As Integer = 0 To CType(mPonte.SolDx, ClsPareteBase).materiali.Count - 1
                    yp = ys + CType(mPonte.SolDx, ClsPareteBase).materiali(j).Spess * mScala
                    mt = New SolidBrush(nd.mat(j, nd.N + i).Colore)
                    DisegnaMat(g, bCol, mt, xp, xs, ys, yp)
                    mt.Dispose()
                    ys = yp
                Next
                'connessione
                If nd.mat(nd.M, 0).Spess > 0 Then
                    ' The connection cell takes its height from row M of column 0 and its colour
                    ' from row M of this column, and is drawn only when that height is nonzero.
                    yp = ys + nd.mat(nd.M, 0).Spess * mScala
                    mt = New SolidBrush(nd.mat(nd.M, nd.N + i).Colore)
                    DisegnaMat(g, bCol, mt, xp, xs, ys, yp)
                    mt.Dispose()
                End If
                xp = xs
            End If
        Next
        nd = Nothing
        CompletaGraf(bCol, g)
    End Sub
    ''' <summary>
    ''' Marks the two faces of the ParInf column with 2-pixel red and blue lines, choosing one of
    ''' six layouts by which cli.Bint entries are below 2 or equal to 2. A combination matching none
    ''' of the six, such as all three equal to 2, gets no red or blue line. The layouts come in
    ''' pairs with the same geometry and the colours swapped. Two orange lines are drawn in every
    ''' case.
    ''' </summary>
    Protected Overrides Sub DisegnaEstInt(ByRef g As Graphics)
        Dim penR As New Pen(Color.Red, 2), penB As New Pen(Color.Blue, 2)
        ' SpMm totals the Madd row thicknesses, and SpM1 totals the Madd1 row thicknesses. They
        ' give the two levels used below: the lower level y0 - (ParInf.Lungh + SpMm) * mScala and
        ' the upper level y0 - hPix + SpM1 * mScala.
        Dim xp As Single, xs As Single, yp As Single, ys As Single, SpMm As Double = 0.0, SpM1 As Double = 0.0
        Dim pn As Pen

        'PALIFICATE
        '----------------------------------------------------------------------------
        For i As Integer = 0 To mPonte.nodo.Madd - 1
            SpMm += mPonte.nodo.mat(mPonte.nodo.M + i, 0).Spess
        Next
        For i As Integer = 0 To mPonte.nodo.Madd1 - 1
            SpM1 += mPonte.nodo.mat(mPonte.nodo.M + mPonte.nodo.Madd + i, 0).Spess
        Next
        ' Only Bint(2) equals 2. Blue climbs the left face from the lower level to the top and
        ' runs across to the right edge. Red descends the right face from the top to the upper
        ' level and runs across.
        If mPonte.cli.Bint(0) < 2 And mPonte.cli.Bint(1) < 2 And mPonte.cli.Bint(2) = 2 Then
            ' x0 + mPonte(5) * mScala is the left face, the same value CalcDim's non-default
            ' branch stores in nx(5); adding ParInf.Spess gives the right face.
            xp = x0 + mPonte(5) * mScala : xs = xp
            yp = y0 - (mPonte.ParInf.Lungh + SpMm) * mScala : ys = y0 - hPix
            g.DrawLine(penB, xp, yp, xs, ys)

            xp = x0 + mPonte(5) * mScala : xs = x0 + wPix
            yp = y0 - (mPonte.ParInf.Lungh + SpMm) * mScala
            ys = yp
            g.DrawLine(penB, xp, yp, xs, ys)

            xp = x0 + (mPonte(5) + CType(mPonte.ParInf, ClsPareteBase).Spess) * mScala : xs = xp
            yp = y0 - hPix : ys = y0 - hPix + SpM1 * mScala
            g.DrawLine(penR, xp, yp, xs, ys)

            xp = x0 + (mPonte(5) + CType(mPonte.ParInf, ClsPareteBase).Spess) * mScala : xs = x0 + wPix
            ys = y0 - hPix + SpM1 * mScala
            yp = ys
            g.DrawLine(penR, xp, yp, xs, ys)
            'anche int
        End If
        ' Only Bint(1) equals 2. Blue runs on the left face from the upper level down to y0 and
        ' across at that level. Red runs on the right face from the lower level down to y0 and
        ' across.
        If mPonte.cli.Bint(0) < 2 And mPonte.cli.Bint(1) = 2 And mPonte.cli.Bint(2) < 2 Then
            'def
            xp = x0 + mPonte(5) * mScala : xs = xp
            yp = y0 - hPix + SpM1 * mScala : ys = y0
            g.DrawLine(penB, xp, yp, xs, ys)

            xp = x0 + mPonte(5) * mScala : xs = x0 + wPix
            yp = y0 - hPix + SpM1 * mScala
            ys = yp
            g.DrawLine(penB, xp, yp, xs, ys)

            xp = x0 + (mPonte(5) + CType(mPonte.ParInf, ClsPareteBase).Spess) * mScala : xs = xp
            ys = y0 : yp = y0 - (mPonte.ParInf.Lungh + SpMm) * mScala
            g.DrawLine(penR, xp, yp, xs, ys)

            xp = x0 + (mPonte(5) + CType(mPonte.ParInf, ClsPareteBase).Spess) * mScala : xs = x0 + wPix
            yp = y0 - (mPonte.ParInf.Lungh + SpMm) * mScala : ys = yp
            g.DrawLine(penR, xp, yp, xs, ys)
        End If
        'anche int
        If mPonte.cli.Bint(0) < 2 And mPonte.cli.Bint(1) = 2 And mPonte.cli.Bint(2) = 2 Then
            xp = x0 + mPonte(5) * mScala
            xs = x0 + mPonte(5) * mScala
            yp = y0
            ys = y0 - hPix
            g.DrawLine(penB, xp, yp, xs, ys)

            xp = x0 + (mPonte(5) + CType(mPonte.ParInf, ClsPareteBase).Spess) * mScala
            xs = xp
            yp = y0 : ys = y0 - (mPonte.ParInf.Lungh + SpMm) * mScala
            g.DrawLine(penR, xp, yp, xs, ys)
            'anche int
            yp = y0 - hPix
            ys = y0 - hPix + SpM1 * mScala
            g.DrawLine(penR, xp, yp, xs, ys)
        End If
        ' Only Bint(0) equals 2: the previous layout with red and blue swapped.
        If mPonte.cli.Bint(0) = 2 And mPonte.cli.Bint(1) < 2 And mPonte.cli.Bint(2) < 2 Then
            xp = x0 + mPonte(5) * mScala : xs = xp
            yp = y0 : ys = y0 - hPix
            g.DrawLine(penR, xp, yp, xs, ys)

            xp = x0 + (mPonte(5) + CType(mPonte.ParInf, ClsPareteBase).Spess) * mScala : xs = xp
            yp = y0 : ys = y0 - (mPonte.ParInf.Lungh + SpMm) * mScala
            g.DrawLine(penB, xp, yp, xs, ys)
            'anche int
            yp = y0 - hPix : ys = y0 - hPix + SpM1 * mScala
            g.DrawLine(penB, xp, yp, xs, ys)
        End If
        ' Bint(0) and Bint(2) equal 2: the layout for Bint(1) alone with the colours swapped.
        If mPonte.cli.Bint(0) = 2 And mPonte.cli.Bint(1) < 2 And mPonte.cli.Bint(2) = 2 Then
            xp = x0 + mPonte(5) * mScala : xs = xp
            yp = y0 - hPix + SpM1 * mScala : ys = y0
            g.DrawLine(penR, xp, yp, xs, ys)

            xp = x0 + mPonte(5) * mScala : xs = x0 + wPix
            yp = y0 - hPix + SpM1 * mScala
            ys = yp
            g.DrawLine(penR, xp, yp, xs, ys)

            xp = x0 + (mPonte(5) + CType(mPonte.ParInf, ClsPareteBase).Spess) * mScala : xs = xp
            ys = y0 : yp = y0 - (mPonte.ParInf.Lungh + SpMm) * mScala
            g.DrawLine(penB, xp, yp, xs, ys)

            xp = x0 + (mPonte(5) + CType(mPonte.ParInf, ClsPareteBase).Spess) * mScala : xs = x0 + wPix
            yp = y0 - (mPonte.ParInf.Lungh + SpMm) * mScala : ys = yp
            g.DrawLine(penB, xp, yp, xs, ys)
        End If
        ' Bint(0) and Bint(1) equal 2: the layout for Bint(2) alone with the colours swapped.
        If mPonte.cli.Bint(0) = 2 And mPonte.cli.Bint(1) = 2 And mPonte.cli.Bint(2) < 2 Then
            xp = x0 + mPonte(5) * mScala : xs = xp
            yp = y0 - (mPonte.ParInf.Lungh + SpMm) * mScala : ys = y0 - hPix
            g.DrawLine(penR, xp, yp, xs, ys)

            xp = x0 + mPonte(5) * mScala : xs = x0 + wPix
            yp = y0 - (mPonte.ParInf.Lungh + SpMm) * mScala
            ys = yp
            g.DrawLine(penR, xp, yp, xs, ys)

            xp = x0 + (mPonte(5) + CType(mPonte.ParInf, ClsPareteBase).Spess) * mScala : xs = xp
            yp = y0 - hPix : ys = y0 - hPix + SpM1 * mScala
            g.DrawLine(penB, xp, yp, xs, ys)

            xp = x0 + (mPonte(5) + CType(mPonte.ParInf, ClsPareteBase).Spess) * mScala : xs = x0 + wPix
            ys = y0 - hPix + SpM1 * mScala
            yp = ys
            g.DrawLine(penB, xp, yp, xs, ys)
        End If
        ' The orange lines run along y0 across the ParInf thickness and along the right edge x0 +
        ' wPix between the upper and lower levels.
        pn = New Pen(Color.Orange, 2)
        xp = x0 + mPonte(5) * mScala : xs = x0 + (mPonte(5) + CType(mPonte.ParInf, ClsPareteBase).Spess) * mScala
        yp = y0 : ys = yp
        g.DrawLine(pn, xp, yp, xs, ys)

        xp = x0 + wPix : xs = xp
        yp = y0 - hPix + SpM1 * mScala : ys = y0 - (mPonte.ParInf.Lungh + SpMm) * mScala
        g.DrawLine(pn, xp, yp, xs, ys)
        pn.Dispose() : penR.Dispose() : penB.Dispose()

    End Sub

    ''' <summary>
    ''' Writes 8-point material numbers: along the right edge for the horizontal layers, top to
    ''' bottom, and above the baseline for the columns, left to right. Vertical labels number the
    ''' Madd1 layers 1 to Madd1, the SolDx materials Madd1 + 1 to Madd1 + M, and the Madd rows from
    ''' M + Madd1 + 1, which equals EvidMat's indY. Column labels equal EvidMat's indX plus one. The
    ''' method ends by writing the structure and environment numbers.
    ''' </summary>
    Protected Overrides Sub ScriviNumeri(ByRef g As Graphics)
        Dim fn As New Font("Microsoft sans serif", 8)
        Dim xp As Single, xs As Single, yp As Single, ys As Single
        Dim nd As ClsNodo

        nd = mPonte.nodo
        '--- ETICHETTE (riferimenti numerici ai materiali) ---
        xs = x0 + wPix - 10
        yp = y0 - hPix : ys = yp
        ' Labels 1 to Madd1 run from the top edge downward, with i = 1 reading row M + Madd +
        ' Madd1 - 1, the topmost layer. Each label is centred on its layer at the midpoint of yp
        ' and ys.
        For i As Integer = 1 To nd.Madd1
            'solaio solaio
            yp = ys
            ys = yp + nd.mat(nd.M + nd.Madd + nd.Madd1 - i, 0).Spess * mScala
            g.DrawString(i.ToString, fn, Brushes.Black, xs, (yp + ys) / 2 - fn.Size)
        Next
        'solaio solaio         -> calcestr
        yp = ys + CType(mPonte.SolDx, ClsPareteBase).Spess * mScala : ys = yp + nd.mat(nd.M, 0).Spess * mScala
        ' The SolDx band is stepped over here because it is labelled separately below, which
        ' reaches row M, labelled M + Madd1 + 1.
        g.DrawString((nd.M + nd.Madd1 + 1).ToString, fn, Brushes.Black, xs, (yp + ys) / 2 - fn.Size)

        ' The remaining Madd rows follow downward. The loop starts at 1 because row M was labelled
        ' just above.
        For i As Integer = 1 To nd.Madd - 1    '(calcestr 0)
            'solaio solaio
            yp = ys
            ys = yp + nd.mat(nd.M + i, 0).Spess * mScala
            g.DrawString((nd.M + nd.Madd1 + 1 + i).ToString, fn, Brushes.Black, xs, (yp + ys) / 2 - fn.Size)
        Next

        Dim sp As Double = 0.0
        For i As Integer = 0 To nd.Madd1 - 1
            sp = sp + nd.mat(nd.M + nd.Madd + i, 0).Spess 'spess tot solaio
        Next

        ' The SolDx labels start below the whole Madd1 stack (sp). Each one moves 10 pixels
        ' further left, so consecutive labels do not share an x position.
        ys = y0 - hPix + sp * mScala
        xs = x0 + wPix - 10
        For i As Integer = 0 To nd.M - 1   'solaio solaio                SUD
            yp = ys
            ys = yp + CType(mPonte.SolDx, ClsPareteBase).materiali(i).Spess * mScala
            xs -= 10
            g.DrawString((i + nd.Madd1 + 1).ToString, fn, Brushes.Black, xs, (yp + ys) / 2 - fn.Size)
        Next
        Dim ar As Single
        ' Column labels sit 10 pixels above y0. The Nadd1 columns are read in the same reverse
        ' order as in DisegnaPonteMat, from x0 rightwards.
        ys = y0 - 10 : xp = x0 : ar = xp
        For i As Integer = 1 To nd.Nadd1 'parinf parinf                 NORD
            ar = xp
            xp = ar + nd.mat(0, nd.N + nd.Nadd + nd.Nadd1 - i).Spess * mScala
            g.DrawString(i.ToString, fn, Brushes.Black, (ar + xp) / 2 - fn.Size / 2, ys)
        Next 'parinf parinf                     SUD  (calcestr 0)
        ' ar skips the ParInf thickness so the Nadd labels land right of ParInf. The ParInf
        ' materials are labelled afterwards from nx(5), each raised a further 10 pixels.
        ar = xp + CType(mPonte.ParInf, ClsPareteBase).Spess * mScala
        For i As Integer = 0 To nd.Nadd - 1
            xp = ar + nd.mat(0, nd.N + i).Spess * mScala
            g.DrawString((nd.N + nd.Nadd1 + 1 + i).ToString, fn, Brushes.Black, (ar + xp) / 2 - fn.Size / 2, ys)
            ar = xp
        Next
        xp = nx(5) : ys = y0 - 10
        For i As Integer = 0 To nd.N - 1
            xs = xp + CType(mPonte.ParInf, ClsPareteBase).materiali(i).Spess * mScala
            ys -= 10
            g.DrawString((i + nd.Nadd1 + 1).ToString, fn, Brushes.Black, (xp + xs) / 2 - fn.Size / 2, ys)
            xp = xs
        Next
        fn.Dispose()
        nd = Nothing
        ScriviNumStrutt(g)
        ScriviNumAmb(g, 20)
    End Sub
    ''' <summary>
    ''' Draws the three boundary outlines with one pen each, from DefColPenna for the matching
    ''' cli.Bint entry. It follows the same segments DisegnaLineeFlusso passes to DisegnaLinee, but
    ''' without the Bint &gt; 0 test, so every outline is drawn. It ends with ScriviAB for the A and
    ''' B letters.
    ''' </summary>
    Protected Overrides Sub DisegnaBordi(ByRef g As Graphics)
        Dim lungh As Single, xs As Single, ys As Single
        Dim pe As Pen, R1 As Integer, G1 As Integer, B1 As Integer, j As Integer = 8 + 2 * mPonte.nodo.Madd1 'per L-ponti etc.

        'PARINF------------------------------------------------------------------------------------
        pe = DefColPenna(mPonte.cli.Bint(0), R1, G1, B1)
        'verticale sud
        lungh = y0 - ny(1)
        xs = nx(5) : ys = y0
        g.DrawLine(pe, xs, ys - lungh, xs, ys)
        'orrizontale
        ys = ny(1) - 1
        lungh = nx(5) - nx(2) ': ys = ok
        g.DrawLine(pe, xs - lungh, ys, xs, ys)
        'verticale
        xs = nx(2)
        lungh = ny(1) - ny(3)
        g.DrawLine(pe, xs, ys - lungh, xs, ys) 'xs = ok 
        'orizzontale
        lungh = nx(2) - nx(1)
        ys = ny(3) - 1 'xs = ok
        g.DrawLine(pe, xs - lungh, ys, xs, ys)
        'verticale
        lungh = ny(3) - ny(4)
        xs = nx(1)
        g.DrawLine(pe, xs, ys - lungh, xs, ys)
        'orizontale
        lungh = nx(1) - x0
        ys = ny(4) - 1 'xs = ok
        g.DrawLine(pe, xs - lungh, ys, xs, ys)
        'verticale
        lungh = ny(4) - ny(5)
        xs = x0
        g.DrawLine(pe, xs, ys - lungh, xs, ys)
        'orrizontale
        lungh = nx(3) - x0
        ys = ny(5) 'xs = ok
        g.DrawLine(pe, xs, ys, xs + lungh, ys)
        'verticale
        lungh = ny(5) - ny(6)
        xs = nx(3)
        g.DrawLine(pe, xs, ys - lungh, xs, ys)
        'orrizontale
        lungh = nx(4) - nx(3)
        ys = ny(6) 'xs = ok
        g.DrawLine(pe, xs, ys, xs + lungh, ys)
        'verticale
        lungh = ny(6) - ny(7)
        xs = nx(4)
        g.DrawLine(pe, xs, ys - lungh, xs, ys)
        'orrizontale
        lungh = nx(5) - nx(4)
        ys = ny(7) 'xs = ok
        g.DrawLine(pe, xs, ys, xs + lungh, ys)

        'parinf
        For i As Integer = 1 To mPonte.nodo.Madd1
            lungh = nx(i + 5) - nx(i + 4)
            xs = nx(i + 5)
            ys = ny(i + 7)
            ' Same clamp to ny(7) as in DisegnaLineeFlusso, so both outlines keep the same
            ' corners.
            If i = 1 Or ys > ny(7) Then ys = ny(7)
            'orizzontale
            g.DrawLine(pe, xs - lungh, ys, xs, ys)

            lungh = ys - ny(i + 8)
            'verticale
            g.DrawLine(pe, xs, ys - lungh, xs, ys)
        Next

        'PARETE SUPERIORE
        '----------------------------------------------------------------------------------------
        pe = DefColPenna(mPonte.cli.Bint(1), R1, G1, B1)
        lungh = y0 - ny(0) + ny(1) - ny(2)
        xs = nx(j - 2)
        ' ys is raised by lungh, so this first vertical run is drawn from ny level down to y0.
        ys = y0 - lungh
        'verticale ovest
        g.DrawLine(pe, xs, ys, xs, ys + lungh)

        'orizontale
        lungh = nx(j - 1) - nx(j - 2)
        xs = nx(j - 2) 'ys=ok
        g.DrawLine(pe, xs, ys, xs + lungh, ys)

        'verticale
        lungh = ny(0) - ny(1) + ny(2) - ny(3)
        xs = nx(j - 1)
        g.DrawLine(pe, xs, ys - lungh, xs, ys)

        'oriz
        lungh = nx(j) - nx(j - 1)
        ys = ny(3) - 1
        g.DrawLine(pe, xs, ys, xs + lungh, ys)

        'SOPP
        '----------------------------------------------------------------------------------------
        pe = DefColPenna(mPonte.cli.Bint(2), R1, G1, B1)
        lungh = nx(j) - nx(j - 2)
        xs = nx(j - 2) : ys = ny(6)
        g.DrawLine(pe, xs, ys, xs + lungh, ys)

        For i As Integer = 1 To mPonte.nodo.Madd1
            lungh = nx(j - 1 - i) - nx(j - 2 - i)
            xs = nx(j - 2 - i)
            If i = 1 Then ys = ny(6) Else ys = ny(7 + i)
            g.DrawLine(pe, xs, ys, xs + lungh, ys)

            If i = 1 Then lungh = ny(6) - ny(8 + i) Else lungh = ny(7 + i) - ny(8 + i)
            g.DrawLine(pe, xs, ys - lungh, xs, ys)
        Next
        ScriviAB(g)
    End Sub
    ''' <summary>
    ''' Writes an A and a B in 10-point bold at the two ends of each boundary group, in the colour
    ''' DefColBrush gives for that group's cli.Bint entry. A letter placed at the top edge is
    ''' clamped to yp no greater than ny(6) - fn.Size - 5, so it stays above the ny(6) line.
    ''' </summary>
    Protected Overrides Sub ScriviAB(ByRef g As Graphics)
        Dim xp As Single, yp As Single
        Dim fn As New Font("Microsoft sans serif", 10, FontStyle.Bold), col As Brush = Brushes.Black
        Dim R1 As Integer, G1 As Integer, B1 As Integer

        For i As Integer = 0 To 2
            col = DefColBrush(mPonte.cli.Bint(i), R1, G1, B1)
            Select Case i
                Case 0
                    'A
                    xp = nx(5) - fn.Size - 5
                    yp = y0 - fn.Size
                    g.DrawString("A", fn, col, xp, yp)
                    'B
                    xp = nx(5) - fn.Size - 5
                    yp = y0 - hPix
                    If yp > ny(6) - fn.Size - 5 Then yp = ny(6) - fn.Size - 5
                    g.DrawString("B", fn, col, xp, yp)
                Case 1
                    'A
                    xp = nx(6 + 2 * mPonte.nodo.Madd1)
                    yp = y0 - fn.Size
                    g.DrawString("A", fn, col, xp, yp)
                    'B
                    xp = x0 + wPix - fn.Size
                    yp = ny(3)
                    g.DrawString("B", fn, col, xp, yp)
                Case 2
                    'B
                    xp = x0 + wPix - fn.Size
                    yp = ny(6) - fn.Size - 5
                    g.DrawString("B", fn, col, xp, yp)
                    'A
                    xp = nx(6 + 2 * mPonte.nodo.Madd1)
                    yp = y0 - hPix
                    If yp > ny(6) - fn.Size - 5 Then yp = ny(6) - fn.Size - 5
                    g.DrawString("A", fn, col, xp, yp)
            End Select
        Next
        fn.Dispose()
    End Sub

    ''' <summary>
    ''' Writes the numbers 1 to 3 in bold at AltFont points, coloured by cli.Bint(i): 0 blue, 1
    ''' green, 2 red. Any other value keeps the colour of the previous number, or black for the
    ''' first. 1 goes left of x0 at mid height; 2 and 3 go right of nx(7 + 2 * Madd1), near the
    ''' baseline and near the top edge.
    ''' </summary>
    Protected Overrides Sub ScriviNumAmb(ByRef g As Graphics, ByVal AltFont As Integer)
        Dim fn As New Font("Microsoft sans serif", AltFont, FontStyle.Bold), xp As Single, yp As Single
        Dim col As Brush = Brushes.Black

        For i As Integer = 0 To 2
            Select Case mPonte.cli.Bint(i)
                Case 0
                    col = Brushes.Blue
                Case 1
                    col = Brushes.Green
                Case 2
                    col = Brushes.Red
            End Select
            Select Case i
                Case 0
                    xp = x0 - 2 * fn.Size
                    yp = y0 - (hPix / 2 + fn.Size)
                Case 1
                    xp = nx(7 + 2 * mPonte.nodo.Madd1) + mScala * 0.5 + fn.Size
                    yp = y0 - mScala * 0.5
                Case 2
                    xp = nx(7 + 2 * mPonte.nodo.Madd1) + mScala * 0.5 + fn.Size
                    yp = y0 - hPix - 0.5 * fn.Size
            End Select
            g.DrawString((i + 1).ToString, fn, col, xp, yp)
        Next
        fn.Dispose()
    End Sub

    ''' <summary>
    ''' Outlines on img, with a 3-pixel black rectangle, the cell chosen by column index indX and
    ''' row index indY, the same pair PuntoToInd returns. Each index range selects one group, and
    ''' the cell's start is found by summing the widths or thicknesses before it. An index outside
    ''' every range leaves its coordinates at zero. An empty group gives an inverted range, such as
    ''' 0 To -1, which matches nothing.
    ''' </summary>
    Public Overrides Sub EvidMat(ByVal indX As Integer, ByVal indY As Integer)
        'utile anche per selezionare dove va scritta la nota, in base all'oggetto cliccato
        Dim g As Graphics, xs As Single, xp As Single, ys As Single, yp As Single, sc As Double, nd As ClsNodo
        ' Negative indices, such as the -1 PuntoToInd leaves for a point left of or below the
        ' drawing, return without touching the image.
        If indX < 0 Or indY < 0 Then Exit Sub
        g = Graphics.FromImage(img)

        nd = mPonte.nodo
        Select Case indX
            ' Columns 0 to Nadd1 - 1 count from x0 in the reverse storage order used when drawing.
            ' E.g. indX = 1 adds the width of column N + Nadd + Nadd1 - 1 and then spans column N
            ' + Nadd + Nadd1 - 2.
            Case 0 To nd.Nadd1 - 1 'sol sol
                sc = 0
                For i As Integer = 0 To indX - 1
                    sc += nd.mat(0, nd.N + nd.Nadd + nd.Nadd1 - 1 - i).Spess
                Next
                xp = x0 + sc * mScala : xs = xp + mPonte.nodo.mat(0, nd.N + nd.Nadd + nd.Nadd1 - 1 - indX).Spess * mScala
            Case nd.Nadd1 To nd.Nadd1 + nd.N - 1 'parinf parinf
                sc = 0.0
                For i As Integer = 0 To indX - nd.Nadd1 - 1
                    sc += CType(mPonte.ParInf, ClsPareteBase).materiali(i).Spess
                Next
                xp = nx(5) + sc * mScala : xs = xp + CType(mPonte.ParInf, ClsPareteBase).materiali(indX - nd.Nadd1).Spess * mScala
            Case nd.Nadd1 + nd.N To nd.Nadd1 + nd.N + nd.Nadd - 1 'rivestVert
                sc = CType(mPonte.ParInf, ClsPareteBase).Spess
                For i As Integer = 0 To indX - nd.Nadd1 - nd.N - 1
                    sc += nd.mat(0, i + nd.N).Spess
                Next
                xp = nx(5) + mScala * sc : xs = xp + nd.mat(0, indX - nd.Nadd1).Spess * mScala
            ' The last column index, Nadd1 + N + Nadd, is the right strip: SolDx.Lungh wide and
            ' ending at the right edge.
            Case nd.Nadd1 + nd.N + nd.Nadd 'solSol
                xp = x0 + wPix - mPonte.SolDx.Lungh * mScala
                xs = x0 + wPix
        End Select

        Select Case indY
            ' Row 0 is the band ParInf.Lungh tall under the top edge. Rows then count downward
            ' through the Madd1 layers, the SolDx materials and the Madd rows, and index M + Madd
            ' + Madd1 + 1 is the band ParInf.Lungh tall above the baseline.
            Case 0    'parinf parinf
                yp = y0 - hPix : ys = yp + mPonte.ParInf.Lungh * mScala
            ' Madd1 layers count from the top: indY = 1 is row M + Madd + Madd1 - 1, and each
            ' later index adds the layer above it to the offset.
            Case 1 To nd.Madd1    'solaio solaio
                sc = 0.0
                For i As Integer = 1 To indY - 1
                    sc += nd.mat(nd.M + nd.Madd1 + nd.Madd - i, 0).Spess
                Next
                yp = y0 - hPix + mScala * sc
                ys = yp + mScala * nd.mat(nd.M + nd.Madd1 + nd.Madd - indY, 0).Spess
            ' SolDx materials start below the whole Madd1 stack. E.g. Madd1 = 2, indY = 3 spans
            ' material 0 just below the stack, and indY = 4 adds material 0 to the offset.
            Case nd.Madd1 + 1 To nd.Madd1 + nd.M  'solaio solaio
                sc = 0.0
                For i As Integer = 1 To nd.Madd1
                    sc += nd.mat(nd.M + nd.Madd1 + nd.Madd - i, 0).Spess
                Next
                For i As Integer = 0 To indY - nd.Madd1 - 2
                    sc += CType(mPonte.SolDx, ClsPareteBase).materiali(i).Spess
                Next
                yp = y0 - hPix + mScala * sc
                ys = yp + mScala * CType(mPonte.SolDx, ClsPareteBase).materiali(indY - nd.Madd1 - 1).Spess
            ' Madd rows are measured up from y0. sc adds ParInf.Lungh and the rows from the
            ' lowest, M + Madd - 1, up to the chosen one, giving its top edge. E.g. M = 3, Madd =
            ' 2, Madd1 = 1: indY = 5 is row 3 and sums rows 4 and 3, while indY = 6 is row 4 and
            ' sums row 4 only.
            Case nd.M + nd.Madd1 + 1 To nd.M + nd.Madd1 + nd.Madd    'rivestVert
                sc = mPonte.ParInf.Lungh
                For i As Integer = nd.M + nd.Madd - 1 To indY - nd.Madd1 - 1 Step -1
                    sc += nd.mat(i, 0).Spess
                Next
                yp = y0 - mScala * sc : ys = yp + mScala * nd.mat(indY - nd.Madd1 - 1, 0).Spess
            Case nd.M + nd.Madd + nd.Madd1 + 1     'solsol
                yp = y0 - mPonte.ParInf.Lungh * mScala : ys = y0
        End Select
        nd = Nothing
        Dim pn As New Pen(Color.Black, 3)
        g.DrawRectangle(pn, xp, yp, xs - xp, ys - yp)
        pn.Dispose() : g.Dispose()
    End Sub

    ''' <summary>
    ''' Converts a point into the column and row pair EvidMat accepts. It works in the physical
    ''' units from CoordGrafToFis, where x runs from the left and y upward from the baseline. Each
    ''' axis is first split into group bands by cumulative thickness, then the loop inside the
    ''' matching band walks entries until the running total passes the coordinate. A negative
    ''' coordinate leaves that index at -1.
    ''' </summary>
    Public Overrides Function PuntoToInd(ByVal p As Point) As Integer()
        Dim xyN As Double(), ris(1) As Integer, deb As Double, fin As Double, yp As Double, nd As ClsNodo, i As Integer
        xyN = CoordGrafToFis(p)
        ris(0) = -1 : ris(1) = -1
        nd = mPonte.nodo
        ' deb ends at the total Nadd1 width, and fin adds ParInf.Spess. yp, reused here as an x
        ' bound, adds the Nadd widths. Select Case takes the first matching range, so a point
        ' exactly on a boundary goes to the group on its left.
        deb = 0 'x
        For i = nd.N + nd.Nadd To nd.N + nd.Nadd + nd.Nadd1 - 1
            deb += nd.mat(0, i).Spess
        Next
        fin = deb + CType(mPonte.ParInf, ClsPareteBase).Spess
        yp = fin
        For i = nd.N To nd.N + nd.Nadd - 1
            yp += nd.mat(0, i).Spess
        Next
        If xyN(0) >= 0 Then
            'FISSO 0
            Select Case xyN(0)
                Case 0 To deb 'SOLSOL
                    yp = nd.mat(0, nd.N + nd.Nadd + nd.Nadd1 - 1).Spess : ris(0) = 0
                    Do While xyN(0) > yp
                        ris(0) = ris(0) + 1
                        yp += nd.mat(0, nd.N + nd.Nadd + nd.Nadd1 - 1 - ris(0)).Spess
                    Loop
                Case deb To fin 'PARINF
                    yp = deb + CType(mPonte.ParInf, ClsPareteBase).materiali(0).Spess : ris(0) = nd.Nadd1
                    Do While xyN(0) > yp
                        ris(0) = ris(0) + 1
                        yp += CType(mPonte.ParInf, ClsPareteBase).materiali(ris(0) - nd.Nadd1).Spess
                    Loop
                Case fin To yp 'RIVESTVERT
                    yp = deb + CType(mPonte.ParInf, ClsPareteBase).Spess + nd.mat(0, nd.N).Spess : ris(0) = nd.N + nd.Nadd1
                    Do While xyN(0) > yp
                        ris(0) = ris(0) + 1
                        yp += nd.mat(0, ris(0) - nd.Nadd1).Spess
                    Loop
                ' Anything right of the Nadd columns is the right strip, the last column index.
                Case Else
                    ris(0) = nd.N + nd.Nadd + nd.Nadd1
            End Select
        End If

        ' For y, deb is ParInf.Lungh plus all Madd rows, and fin adds SolDx.Spess. From the
        ' baseline upward, the bands are the bottom strip, the Madd rows, the SolDx materials and
        ' then the Madd1 layers.
        deb = mPonte.ParInf.Lungh
        For i = nd.M To nd.M + nd.Madd - 1
            deb += nd.mat(i, 0).Spess
        Next
        fin = deb + CType(mPonte.SolDx, ClsPareteBase).Spess
        If xyN(1) >= 0 Then
            Select Case xyN(1)
                Case 0 To mPonte.ParInf.Lungh  'PARINF
                    ris(1) = nd.M + nd.Madd1 + nd.Madd + 1
                ' The index counts down as y rises. It starts at M + Madd + Madd1 for the lowest
                ' row, M + Madd - 1, with c counting the rows passed. E.g. M = 3, Madd = 2, Madd1
                ' = 1: a point in row 4 gives 6 and one in row 3 gives 5, matching EvidMat.
                Case mPonte.ParInf.Lungh To deb  'RIVESTVERT
                    yp = mPonte.ParInf.Lungh + nd.mat(nd.M + nd.Madd - 1, 0).Spess
                    ris(1) = nd.M + nd.Madd + nd.Madd1
                    Dim c As Integer = 1
                    Do While xyN(1) > yp
                        ris(1) -= 1
                        c += 1
                        yp += nd.mat(nd.M + nd.Madd - c, 0).Spess
                    Loop
                Case deb To fin 'SOLSUD ??
                    yp = deb + CType(mPonte.SolDx, ClsPareteBase).materiali(CType(mPonte.SolDx, ClsPareteBase).materiali.Count - 1).Spess
                    ' SolDx materials are walked from the last one upward, with the index starting
                    ' at M + Madd1 and decreasing.
                    ris(1) = nd.M + nd.Madd1
                    Do While xyN(1) > yp
                        ris(1) -= 1
                        yp += CType(mPonte.SolDx, ClsPareteBase).materiali(ris(1) - nd.Madd1 - 1).Spess
                    Loop
                Case Else
                    ' Above the SolDx band, the Madd1 layers are walked from row M + Madd upward,
                    ' with the index starting at Madd1. Past the top layer the loop stops at 0,
                    ' EvidMat's index for the top band.
                    yp = fin + nd.mat(nd.M + nd.Madd, 0).Spess : ris(1) = nd.Madd1
                    Do While xyN(1) > yp
                        ris(1) -= 1
                        If ris(1) = 0 Then Exit Do
                        yp += nd.mat(nd.M + nd.Madd + nd.Madd1 - ris(1), 0).Spess
                    Loop
            End Select
        End If
        nd = Nothing
        Return ris
    End Function


    ''' <summary>
    ''' Sizes nx to 9 + 2 * Madd1 entries and ny to 9 + Madd1 entries, then fills them with pixel
    ''' positions. With bDef = 1 the positions are built from layer thicknesses. Otherwise nx(i)
    ''' comes from mPonte(i) and ny(i) from SpessEfY(i), both scaled from x0 and y0.
    ''' </summary>
    Protected Overrides Sub CalcDim(ByVal bDef As Byte)
        'dimensioni finestra
        ReDim nx(8 + 2 * mPonte.nodo.Madd1)
        ReDim ny(8 + mPonte.nodo.Madd1)
        If bDef = 1 Then
            ' In the default branch, ny(0) to ny(2) share the level ParInf.Lungh above y0, one
            ' pixel higher. ny(3) and ny(4) sit above the Madd rows, ny(5) and ny(6) above the
            ' SolDx band, and ny(9 + i) at the top of Madd1 layer i, with ny(7) and ny(8) at the
            ' top of the stack. E.g. y0 = 500, Lungh = 1, mScala = 100, Madd total 0.2 and
            ' SolDx.Spess 0.3 give ny(0) = 399, ny(3) = 379 and ny(6) = 349.
            ny(0) = y0 - mPonte.ParInf.Lungh * mScala - 1
            ny(1) = ny(0)
            ny(2) = ny(0)
            Dim sp As Double = 0.0
            For i As Integer = 0 To mPonte.nodo.Madd - 1
                sp += mPonte.nodo.mat(mPonte.nodo.M + i, 0).Spess
            Next
            ny(3) = ny(0) - sp * mScala
            ny(4) = ny(3)
            ny(6) = ny(3) - CType(mPonte.SolDx, ClsPareteBase).Spess * mScala
            ny(5) = ny(6)
            sp = 0.0
            For i As Integer = 0 To mPonte.nodo.Madd1 - 1
                sp += mPonte.nodo.mat(mPonte.nodo.M + mPonte.nodo.Madd + i, 0).Spess
                ny(9 + i) = ny(6) - sp * mScala
            Next
            ny(8) = ny(6) - sp * mScala
            ny(7) = ny(8)
            'dimensioni orrizontali
            For i As Integer = 1 To 4
                ' nx(1) to nx(4) sit on x0, nx(5) after the Nadd1 widths, and nx(6 + 2 * Madd1)
                ' after ParInf.Spess. The Madd1 nodes in between copy these two faces, followed by
                ' the Nadd widths and ParInf.Lungh. E.g. Madd1 = 1: nx(5) = nx(6) and nx(7) =
                ' nx(8) are the two faces, and nx(9) and nx(10) lie to the right.
                nx(i) = x0
            Next
            sp = 0.0
            For i As Integer = 0 To mPonte.nodo.Nadd1 - 1
                sp += mPonte.nodo.mat(0, mPonte.nodo.N + mPonte.nodo.Nadd + i).Spess
            Next
            nx(5) = x0 + sp * mScala
            nx(6 + 2 * mPonte.nodo.Madd1) = nx(5) + CType(mPonte.ParInf, ClsPareteBase).Spess * mScala
            For i As Integer = 1 To mPonte.nodo.Madd1
                nx(5 + i) = nx(5)
                nx(6 + 2 * mPonte.nodo.Madd1 - i) = nx(6 + 2 * mPonte.nodo.Madd1)
            Next
            sp = 0.0
            For i As Integer = 0 To mPonte.nodo.Nadd - 1
                sp += mPonte.nodo.mat(0, mPonte.nodo.N + i).Spess
            Next
            nx(7 + 2 * mPonte.nodo.Madd1) = nx(6 + 2 * mPonte.nodo.Madd1) + sp * mScala
            nx(8 + 2 * mPonte.nodo.Madd1) = nx(7 + 2 * mPonte.nodo.Madd1) + mPonte.ParInf.Lungh * mScala
            Exit Sub
        End If


        For i As Integer = 0 To 8 + 2 * mPonte.nodo.Madd1 'pareti verticali
            ' In the non-default branch, each nx(i) is mPonte(i), in physical units, scaled from
            ' x0.
            nx(i) = x0 + mPonte(i) * mScala
        Next
        For i As Integer = 0 To 8 + mPonte.nodo.Madd1 'PARETE ORIZ
            ' ny(i) is SpessEfY(i) above y0. Nodes 0 to 4 are then moved one pixel up and nodes 5
            ' onward one pixel down.
            ny(i) = y0 - mPonte.SpessEfY(i) * mScala
            If i > 4 Then
                ny(i) += 1
            Else
                ny(i) -= 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns False when (x, y) lies in one of the outline's height bands and within that band's x
    ''' range; otherwise it returns True. Each Case covers the band between consecutive ny values,
    ''' smaller y first because y grows downward, and tests x against the nodes bounding that band.
    ''' A y on a shared boundary belongs to the first matching Case. Any y outside every band from
    ''' ny(6) to y0 falls through to the Madd1 layers.
    ''' </summary>
    Protected Overrides Function VerBordo(ByVal x As Single, ByVal y As Single) As Boolean
        VerBordo = True
        Dim j As Integer = 8 + 2 * mPonte.nodo.Madd1 'pareti verticali

        Select Case y
            Case ny(6) To ny(5) 'solaio inf
                If x >= nx(3) And x <= nx(j) Then VerBordo = False
            Case ny(5) To ny(4)
                If x >= x0 And x <= nx(j) Then VerBordo = False
            Case ny(4) To ny(3)
                If x >= nx(1) And x <= nx(j) Then VerBordo = False
            Case ny(3) To ny(2)
                If x >= nx(2) And x <= nx(j - 1) Then VerBordo = False
            Case ny(2) To ny(1)
                If x >= nx(2) And x <= nx(j - 2) Then VerBordo = False
            Case ny(1) To ny(0)
                If x >= nx(5) And x <= nx(j - 1) Then VerBordo = False
            Case ny(0) To y0
                If x >= nx(5) And x <= nx(j - 2) Then VerBordo = False
            Case Else
                Dim mp As ClsNodo, sy As Single, syp As Single
                mp = mPonte.nodo
                ' Madd1 layer i spans ny(i + 8) to ny(i + 7), or to ny(6) for the first layer. Its
                ' left limit is nx(4) while ny(7) lies above the layer's lower edge, and nx(5 + i)
                ' otherwise; the first layer that contains y decides.
                For i As Integer = 1 To mp.Madd1
                    syp = ny(i + 8)
                    sy = ny(i + 7) : If i = 1 Then sy = ny(6)
                    If y >= syp And y <= sy Then
                        If ny(7) < sy Then
                            If x >= nx(4) And x <= nx(2 * mp.Madd1 + 6 - i) Then VerBordo = False
                        Else
                            If x >= nx(5 + i) And x <= nx(2 * mp.Madd1 + 6 - i) Then VerBordo = False
                        End If
                        Exit For
                    End If
                Next
                mp = Nothing
        End Select
    End Function

    ''' <summary>
    ''' Runs the base constructor with po, then sets bDirTsup(2) to 2, replacing whatever the base
    ''' left in that slot.
    ''' </summary>
    Sub New(ByRef po As ClsPonte)
        MyBase.New(po)
        Me.bDirTsup(2) = 2
    End Sub
End Class
