' Draws the input picture of a wall section whose joint has three sides and is set into the floor,
' and maps clicks on that picture back to layer indices. CalcDim fills the pixel breakpoints
' nx(0..4) and ny(0..6) from the physical widths and heights in mPonte, scaled by mScala around
' the origin x0, y0. Every drawing, highlighting and hit-test method reads those arrays, so
' CalcDim has to run first. Columns are indexed as 0 for the left slab, then Nadd1 auxiliary
' columns, N lower-wall columns and Nadd inner-slab columns, and lastly the right slab. Rows are
' indexed as 0 for the top band, 1..Madd for joint rows and Madd+1..Madd+M for right-slab layers;
' EvidMat, PuntoToInd and ScriviNumeri all use this same numbering.
Imports it.zenvozo.base

Public Class ClsGrafT
    ' Contenuti:
    '   Classe di gestione della grafica di input per la geometria della parete
    '   con giunto a tre lati incastrato nel pavimento

    Inherits ClsGraf

    ''' <summary>
    ''' Writes the structure numbers 1, 2 and 3 in large bold type. Label 1 sits just left of x0,
    ''' halfway between y0 and ny(0). Label 2 is centred between nx(1) and nx(2), 30 pixels above
    ''' the top edge y0 - hPix. Label 3 sits at the right edge x0 + wPix at the same height as label
    ''' 1.
    ''' </summary>
    Protected Overrides Sub ScriviNumStrutt(ByRef g As System.Drawing.Graphics)
        Dim sBrush As Brush
        Dim sFont As Font
        Dim s As String
        Dim xx, yy As Single

        sBrush = Brushes.Black
        ' One font serves all three labels and is disposed after the loop; the brushes are stock
        ' brushes and are not disposed.
        sFont = New Font("Microsoft sans serif", 20, FontStyle.Bold)
        For i = 0 To 2
            sBrush = Brushes.Black
            ' inizializzazione coordinate stringa
            Select Case i
                Case 0
                    xx = x0 - 20
                    yy = (y0 + ny(0)) / 2 - 20
                Case 1
                    xx = (nx(1) + nx(2)) / 2 - 10
                    yy = y0 - hPix - 30
                Case 2
                    xx = x0 + wPix
                    yy = (y0 + ny(0)) / 2 - 20
            End Select
            ' scrittura del numero di struttura sull'img
            s = (i + 1).ToString
            g.DrawString(s, sFont, sBrush, xx, yy)
        Next
        sFont.Dispose()
    End Sub
    ''' <summary>
    ''' Sets entry 1 of the base array bDirTsup only after MyBase.New has run, so the base
    ''' initialisation cannot overwrite it.
    ''' </summary>
    Public Sub New(ByRef po As ClsPonte)
        MyBase.New(po)

        bDirTsup(1) = 2
    End Sub
    ''' <summary>
    ''' The base drawing runs first, then every layer is filled as a rectangle by advancing x1/x2
    ''' and y1/y2 by Spess * mScala, so neighbouring cells share edges exactly. Bands are filled
    ''' from the top edge downward: the lower wall, then the joint rows, then the right-slab rows.
    ''' CompletaGraf is called last so its output lands on top of the fills.
    ''' </summary>
    Public Overrides Sub DisegnaPonteMat(ByVal dimX As Integer, ByVal dimY As Integer, ByVal bCol As Byte, Optional ByRef g As Graphics = Nothing)
        MyBase.DisegnaPonteMat(dimX, dimY, bCol, g)

        Dim x1, x2, y1, y2 As Single
        Dim sBrush As SolidBrush

        '	SOLETTA INFERIORE
        x1 = nx(1)
        y2 = y0 - hPix
        ' The first band runs from the top edge y0 - hPix down by ParInf.Lungh; y1 is its lower
        ' edge and becomes the top of the next band.
        y1 = y2 + mPonte.ParInf.Lungh * mScala

        ' Each ParInf material is a vertical strip starting at nx(1). For example, thicknesses 0.1
        ' and 0.2 with mScala 100 give strips nx(1)..nx(1)+10 and nx(1)+10..nx(1)+30.
        For i As Integer = 0 To mPonte.ParInf.materiali.Count - 1
            x2 = x1 + mPonte.ParInf.materiali(i).Spess * mScala
            sBrush = New SolidBrush(mPonte.ParInf.materiali(i).Colore)

            DisegnaMat(g, bCol, sBrush, x1, x2, y2, y1)
            sBrush.Dispose()

            x1 = x2
        Next


        '	NODO
        '   verticale
        For j As Integer = mPonte.nodo.Madd - 1 To 0 Step -1
            ' Joint rows are taken from j = Madd-1 down to 0, each stacked below the previous one.
            ' Row height comes from mat(M+j, 0) and every colour in the row comes from mat(M+j,
            ' column), so joint row indY on screen pairs with mat row M+Madd-indY.
            y2 = y1
            y1 = y2 + mPonte.nodo.mat(mPonte.nodo.M + j, 0).Spess * mScala

            '   orizzontale nodo
            x2 = nx(0)
            '   ambiente ausiliario
            For i As Integer = mPonte.nodo.Nadd1 - 1 To 0 Step -1
                ' Auxiliary columns start at nx(0) and use mat columns N+Nadd+i with i descending,
                ' so the highest-numbered auxiliary column is drawn leftmost.
                x1 = x2
                x2 = x1 + mPonte.nodo.mat(0, mPonte.nodo.N + mPonte.nodo.Nadd + i).Spess * mScala

                sBrush = New SolidBrush(mPonte.nodo.mat(mPonte.nodo.M + j, mPonte.nodo.N + mPonte.nodo.Nadd + i).Colore)
                DisegnaMat(g, bCol, sBrush, x1, x2, y2, y1)
                sBrush.Dispose()
            Next

            '   inferiore 
            For i As Integer = 0 To mPonte.ParInf.materiali.Count - 1
                ' Widths here come from ParInf materials while colours come from mat column i,
                ' which ties mat column i to ParInf material i.
                x1 = x2
                x2 = x1 + mPonte.ParInf.materiali(i).Spess * mScala

                sBrush = New SolidBrush(mPonte.nodo.mat(mPonte.nodo.M + j, i).Colore)
                DisegnaMat(g, bCol, sBrush, x1, x2, y2, y1)
                sBrush.Dispose()
            Next

            '   soletta interna
            For i As Integer = 0 To mPonte.nodo.Nadd - 1
                ' Inner-slab columns use mat columns N..N+Nadd-1, both for width (from row 0) and
                ' for colour.
                x1 = x2
                x2 = x1 + mPonte.nodo.mat(0, mPonte.nodo.N + i).Spess * mScala

                sBrush = New SolidBrush(mPonte.nodo.mat(mPonte.nodo.M + j, mPonte.nodo.N + i).Colore)
                DisegnaMat(g, bCol, sBrush, x1, x2, y2, y1)
                sBrush.Dispose()
            Next
        Next

        '	SOLETTA DESTRA
        For i As Integer = 0 To mPonte.SolDx.materiali.Count - 1
            ' Each right-slab layer i becomes a full-width row whose height is its own thickness.
            ' The row opens with a block SolSx.Lungh wide coloured by SolSx material i, so SolSx
            ' needs at least as many materials as SolDx.
            y2 = y1
            y1 = y2 + mScala * mPonte.SolDx.materiali(i).Spess
            x1 = x0
            x2 = x1 + mScala * mPonte.SolSx.Lungh

            '   soletta interna
            sBrush = New SolidBrush(mPonte.SolSx.materiali(i).Colore)
            DisegnaMat(g, bCol, sBrush, x1, x2, y2, y1)
            sBrush.Dispose()
            '   ambiente ausiliario
            For k As Integer = mPonte.nodo.Nadd1 - 1 To 0 Step -1
                x1 = x2
                x2 = x1 + mScala * mPonte.nodo.mat(0, mPonte.nodo.N + mPonte.nodo.Nadd + k).Spess

                ' Colours in these rows come from mat rows 0..SolDx count-1, while the joint rows
                ' above used rows M..M+Madd-1.
                sBrush = New SolidBrush(mPonte.nodo.mat(i, mPonte.nodo.N + mPonte.nodo.Nadd + k).Colore)
                DisegnaMat(g, bCol, sBrush, x1, x2, y2, y1)
                sBrush.Dispose()
            Next

            '   nodo orizzontale 
            '   - triangolo rettangolo sovrapposto
            For k As Integer = 0 To mPonte.nodo.N - 1
                ' These widths repeat the ParInf strips drawn above, so the right-slab rows stay
                ' aligned with the lower wall columns.
                x1 = x2
                x2 = x1 + mScala * mPonte.ParInf.materiali(k).Spess

                sBrush = New SolidBrush(mPonte.nodo.mat(i, k).Colore)
                DisegnaMat(g, bCol, sBrush, x1, x2, y2, y1)
                sBrush.Dispose()
            Next
            '   - rettangolo
            For k As Integer = 0 To mPonte.nodo.Nadd - 1
                x1 = x2
                x2 = x1 + mScala * mPonte.nodo.mat(0, mPonte.nodo.N + k).Spess

                sBrush = New SolidBrush(mPonte.nodo.mat(i, mPonte.nodo.N + k).Colore)
                DisegnaMat(g, bCol, sBrush, x1, x2, y2, y1)
                sBrush.Dispose()
            Next
            '   - triangolo rettangolo verticale
            x1 = x2
            ' The last block stretches to the right edge x0 + wPix, covering whatever width the
            ' earlier blocks left over.
            x2 = x0 + wPix
            sBrush = New SolidBrush(mPonte.SolDx.materiali(i).Colore)
            DisegnaMat(g, bCol, sBrush, x1, x2, y2, y1)
            sBrush.Dispose()
        Next

        CompletaGraf(bCol, g)
    End Sub
    ''' <summary>
    ''' Outlines the cell at column indX and row indY with a 3-pixel black rectangle drawn on img,
    ''' rebuilding the cell bounds from the layer thicknesses with the same index scheme PuntoToInd
    ''' returns. A negative index returns before any Graphics object is created. An index outside
    ''' every case leaves its coordinates at zero.
    ''' </summary>
    Public Overrides Sub EvidMat(ByVal indX As Integer, ByVal indY As Integer)
        Dim g As Graphics
        Dim x1, x2, y1, y2 As Single

        If indX < 0 Or indY < 0 Then
            Exit Sub
        End If

        ' This Graphics object is released at the end of the method, after the rectangle has been
        ' drawn.
        g = Graphics.FromImage(img)

        With mPonte.nodo
            '   ORIZZONTALE
            Select Case indX
                Case 0 'soletta sinistra
                    x1 = x0
                    x2 = x1 + mPonte.SolSx.Lungh * mScala
                ' Auxiliary column indX maps to mat column N+Nadd+Nadd1-indX, which reverses the
                ' order. For example, with N=3, Nadd=1 and Nadd1=2, indX 1 is column 5 and indX 2
                ' is column 4; for indX 2 the loop first adds the width of column 5 as the offset.
                ' If Nadd1 is 0 this range is empty.
                Case 1 To 0 + .Nadd1 'ambiente ausiliario
                    Dim sp As Double

                    sp = mPonte.SolSx.Lungh
                    For i As Integer = 0 To indX - 2
                        sp = sp + mPonte.nodo.mat(0, mPonte.nodo.N + mPonte.nodo.Nadd + mPonte.nodo.Nadd1 - 1 - i).Spess
                    Next
                    x1 = x0 + sp * mScala
                    x2 = x1 + mPonte.nodo.mat(0, mPonte.nodo.N + mPonte.nodo.Nadd + mPonte.nodo.Nadd1 - (indX)).Spess * mScala
                ' The offset sums the ParInf materials before material indX-Nadd1-1, measured from
                ' nx(1).
                Case 1 + .Nadd1 To .Nadd1 + .N  'triangolo rettangolo inferiore
                    Dim sp As Double

                    sp = 0
                    For i As Integer = 0 To indX - .Nadd1 - 2
                        sp = sp + mPonte.ParInf.materiali(i).Spess
                    Next
                    x1 = nx(1) + sp * mScala
                    x2 = x1 + mPonte.ParInf.materiali(indX - .Nadd1 - 1).Spess * mScala
                Case 1 + .Nadd1 + .N To .Nadd1 + .N + .Nadd  'rettangolo soletta interna
                    Dim sp As Double

                    sp = 0
                    For i As Integer = 0 To indX - mPonte.nodo.Nadd1 - mPonte.nodo.N - 2
                        sp = sp + mPonte.nodo.mat(0, mPonte.nodo.N + i).Spess
                    Next
                    x1 = nx(2) + sp * mScala
                    ' For indX = Nadd1+N+1 the index indX-Nadd1-1 equals N, the first inner-slab
                    ' column, matching the offset sum that starts at mat(0, N).
                    x2 = x1 + mPonte.nodo.mat(0, indX - .Nadd1 - 1).Spess * mScala
                Case .Nadd1 + .N + .Nadd + 1 'soletta destra
                    x1 = x0 + wPix - mPonte.SolDx.Lungh * mScala
                    x2 = x0 + wPix
            End Select

            '	VERTICALE
            Select Case indY
                Case 0
                    y1 = y0 - hPix
                    y2 = y1 + (mPonte.ParInf.Lungh * mScala)
                ' Joint row indY reads mat row M+Madd-indY, starting at ny(3); indY 1 is therefore
                ' the row the drawing placed first, j = Madd-1.
                Case 1 To .Madd
                    Dim sp As Double

                    sp = 0
                    For i As Integer = 1 To indY - 1
                        sp = sp + .mat(.M + .Madd - i, 0).Spess
                    Next
                    y1 = ny(3) + mScala * sp
                    y2 = y1 + mScala * .mat(.M + .Madd - indY, 0).Spess
                ' Right-slab rows start at ny(0) and use SolDx material indY-Madd-1.
                Case .Madd + 1 To .Madd + .M
                    Dim sp As Double

                    sp = 0
                    For i As Integer = 0 To indY - .Madd - 2
                        sp = sp + mPonte.SolDx.materiali(i).Spess
                    Next
                    y1 = ny(0) + sp * mScala
                    y2 = y1 + mScala * mPonte.SolDx.materiali(indY - .Madd - 1).Spess
            End Select

            Dim p As Pen = New Pen(Color.Black, 3)

            g.DrawRectangle(p, x1, y1, x2 - x1, y2 - y1)
            p.Dispose()
            g.Dispose()
        End With
    End Sub
    ''' <summary>
    ''' For each boundary whose Bint value is above 0, calls DisegnaLinee with a length and an
    ''' anchor point. The anchors and lengths are the same ones DisegnaBordi uses for its segments.
    ''' Code -2 pairs with the vertical segment that rises from the anchor, -1 with the horizontal
    ''' segment ending at the anchor from the left, and 1 with the one running right from it.
    ''' </summary>
    Protected Overrides Sub DisegnaLineeFlusso(ByRef g As System.Drawing.Graphics)
        Dim x, y As Single
        Dim a As Double

        'AB sup- laterale sx
        If mPonte.cli.Bint(0) > 0 Then
            x = nx(0)
            ' The anchor height combines three breakpoints. For example, ny(0)=300, ny(1)=250 and
            ' ny(2)=240 give y = 290.
            y = ny(0) - ny(1) + ny(2)
            a = ny(0) - ny(1) + ny(2) - ny(3) + ny(4) - ny(5)
            DisegnaLinee(a, x, y, -2, g)
            a = nx(0) - x0
            DisegnaLinee(a, x, y, -1, g)

            x = nx(1)
            y = ny(3) - ny(4) + ny(5)
            a = ny(3) - ny(4) + ny(5) - ny(6)
            DisegnaLinee(a, x, y, -2, g)
            a = nx(1) - nx(0)
            DisegnaLinee(a, x, y, -1, g)
        End If

        'AB int - sup-dx
        If mPonte.cli.Bint(1) > 0 Then
            '   soletta superiore
            x = nx(2)
            y = ny(4)
            a = ny(4) - ny(6)
            DisegnaLinee(a, x, y, -2, g)
            a = nx(3) - nx(2)
            DisegnaLinee(a, x, y, 1, g)

            '   diagonale e parete orizzontale
            x = nx(3)
            y = ny(1)
            a = ny(1) - ny(4)
            DisegnaLinee(a, x, y, -2, g)
            a = nx(4) - nx(3)
            DisegnaLinee(a, x, y, 1, g)
        End If

        'AB int - inf-dx
        If mPonte.cli.Bint(2) > 0 Then
            ' Boundary 3 is the bottom line, which runs from x0 across the full width wPix.
            x = x0
            y = y0
            a = Me.wPix
            DisegnaLinee(a, x, y, 1, g)
        End If
    End Sub
    ''' <summary>
    ''' Writes the small row and column index labels, then the boundary numbers and the structure
    ''' numbers. Font Size, in points, is used directly as a pixel offset to centre the labels.
    ''' </summary>
    Protected Overrides Sub ScriviNumeri(ByRef g As System.Drawing.Graphics)
        Dim xx, yy, x2 As Single
        With mPonte.nodo
            Dim s As String

            '   disegno numerazioni nodo
            '   - verticale sinistra
            Dim grSt As Font

            grSt = New Font("Microsoft sans serif", 8)

            xx = x0 + wPix - 10

            yy = y0 - hPix

            Dim y2 As Single
            y2 = yy + mPonte.ParInf.Lungh * mScala
            ' Joint row i is labelled i and centred on a row whose height comes from mat(M+Madd-i,
            ' 0), matching the row numbering in EvidMat. Labels start below the top band, whose
            ' height is ParInf.Lungh.
            For i As Integer = 1 To .Madd
                yy = y2
                y2 = yy + .mat(.M + .Madd - i, 0).Spess * mScala

                s = (i).ToString
                g.DrawString(s, grSt, Brushes.Black, xx, (yy + y2) / 2 - grSt.Size)
            Next

            '   - verticale destra
            yy = y2
            xx = x0 + wPix - 10
            For i As Integer = 0 To .M - 1
                y2 = yy + mPonte.SolDx.materiali(i).Spess * mScala
                ' Each right-slab label moves 10 pixels further left than the previous one, so
                ' labels on thin layers do not overlap.
                xx = xx - 10

                s = (i + .Madd + 1).ToString
                g.DrawString(s, grSt, Brushes.Black, xx, (yy + y2) / 2 - grSt.Size)
                yy = y2
            Next
            '   - orizzontale inferiore
            yy = y0 - 15
            xx = x0 + mPonte.SolSx.Lungh * mScala
            x2 = xx

            ' Auxiliary columns are labelled 1..Nadd1 starting after the left slab, using the same
            ' reversed mat columns as the drawing.
            For i As Integer = 1 To .Nadd1
                x2 = xx + .mat(0, .N + .Nadd + .Nadd1 - i).Spess * mScala
                g.DrawString(i.ToString, grSt, Brushes.Black, (xx + x2) / 2 - grSt.Size / 2, yy)
                xx = x2
            Next
            ' Skips the width ParInf.Spess of the lower wall, then labels the inner-slab columns
            ' from N+Nadd1+1 upward.
            xx = x2 + mPonte.ParInf.Spess * mScala
            For i As Integer = 0 To .Nadd - 1
                x2 = xx + .mat(0, .N + i).Spess * mScala
                g.DrawString((.N + .Nadd1 + 1 + i).ToString, grSt, Brushes.Black, (xx + x2) / 2 - grSt.Size / 2, yy)
                xx = x2
            Next

            '   - orizzontale inferiore soletta interna
            xx = nx(1)
            yy = y0 - 10
            For i As Integer = 0 To .N - 1
                x2 = xx + mPonte.ParInf.materiali(i).Spess * mScala
                ' Lower-wall labels start 10 pixels above y0, and each one is drawn 10 more pixels
                ' higher than the last, so narrow columns do not collide.
                yy = yy - 10
                g.DrawString((i + .Nadd1 + 1).ToString, grSt, Brushes.Black, (xx + x2) / 2 - grSt.Size / 2, yy)
                xx = x2
            Next
            grSt.Dispose()
        End With

        ScriviNumAmb(g, 20)
        ScriviNumStrutt(g)
    End Sub
    ''' <summary>
    ''' Draws the outline of the three boundaries, each in the pen colour DefColPenna picks from its
    ''' Bint value, then adds the A/B end labels. The r, gv and b values it returns are not used
    ''' here. Boundary 1 is drawn as two L shapes that end at nx(0) and nx(1); boundary 2 as two L
    ''' shapes that start at nx(2) and nx(3) and run right; boundary 3 as the bottom line.
    ''' </summary>
    Protected Overrides Sub DisegnaBordi(ByRef g As System.Drawing.Graphics)
        Dim x, y, a As Single
        Dim p1 As Pen
        Dim r, gv, b As Integer

        'AB sup- laterale sx
        p1 = DefColPenna(mPonte.cli.Bint(0), r, gv, b)
        x = nx(0)
        y = ny(0) - ny(1) + ny(2)
        a = ny(0) - ny(1) + ny(2) - ny(3) + ny(4) - ny(5)
        g.DrawLine(p1, x, y - a, x, y)
        a = nx(0) - x0
        g.DrawLine(p1, x - a, y, x, y)

        x = nx(1)
        y = ny(3) - ny(4) + ny(5)
        a = ny(3) - ny(4) + ny(5) - ny(6)
        g.DrawLine(p1, x, y - a, x, y)
        a = nx(1) - nx(0)
        g.DrawLine(p1, x - a, y, x, y)

        'AB int - sup-dx
        p1 = DefColPenna(mPonte.cli.Bint(1), r, gv, b)

        '   soletta superiore
        x = nx(2)
        y = ny(4)
        a = ny(4) - ny(6)
        g.DrawLine(p1, x, y - a, x, y)
        a = nx(3) - nx(2)
        g.DrawLine(p1, x, y, x + a, y)

        '   diagonale e parete orizzontale
        x = nx(3)
        y = ny(1)
        a = ny(1) - ny(4)
        g.DrawLine(p1, x, y - a, x, y)
        a = nx(4) - nx(3)
        g.DrawLine(p1, x, y, x + a, y)

        'AB int - inf-dx
        p1 = DefColPenna(mPonte.cli.Bint(2), r, gv, b)
        x = x0
        y = y0
        a = Me.wPix
        g.DrawLine(p1, x, y, x + a, y)

        ScriviAB(g)
    End Sub
    ''' <summary>
    ''' Writes the letters A and B at the two ends of each boundary, coloured by DefColBrush from
    ''' that boundary's Bint value. Letters near the right edge are pulled in by f.Size + 5 so they
    ''' stay inside the picture.
    ''' </summary>
    Protected Overrides Sub ScriviAB(ByRef g As System.Drawing.Graphics)
        Dim x, y As Single
        Dim f As Font
        Dim sBrush As Brush

        f = New Font("Microsoft sans serif", 10, FontStyle.Bold)
        sBrush = Brushes.Black

        Dim r, gv, b As Integer

        For i As Integer = 0 To 2
            sBrush = DefColBrush(mPonte.cli.Bint(i), r, gv, b)
            Select Case i
                Case 0
                    x = x0
                    y = ny(0) - f.Size - 5
                    g.DrawString("A", f, sBrush, x, y)
                    x = nx(1) - f.Size - 5
                    y = y0 - hPix
                    g.DrawString("B", f, sBrush, x, y)
                Case 1
                    x = nx(2)
                    y = y0 - hPix
                    g.DrawString("A", f, sBrush, x, y)

                    x = x0 + wPix - f.Size - 5
                    y = ny(0) - f.Size - 5
                    g.DrawString("B", f, sBrush, x, y)
                Case 2
                    x = x0
                    y = y0
                    g.DrawString("A", f, sBrush, x, y)
                    x = x0 + wPix - f.Size - 5
                    y = y0
                    g.DrawString("B", f, sBrush, x, y)
            End Select
        Next
        f.Dispose()
    End Sub
    ''' <summary>
    ''' Writes the boundary numbers 1..3 at AltFont size, coloured by Bint: 0 gives blue, 1 green
    ''' and 2 red. Any other value keeps the brush from the previous pass, which starts as black.
    ''' </summary>
    Protected Overrides Sub ScriviNumAmb(ByRef g As System.Drawing.Graphics, ByVal AltFont As Integer)
        Dim xx, yy As Single
        Dim sFont As Font
        Dim s As String

        Dim sBrush As Brush = Brushes.Black
        sFont = New Font("Microsoft sans serif", AltFont, FontStyle.Bold)

        For i As Integer = 0 To 2
            Select Case mPonte.cli.Bint(i)
                Case 0
                    sBrush = Brushes.Blue
                Case 1
                    sBrush = Brushes.Green
                Case 2
                    sBrush = Brushes.Red
            End Select

            Select Case i
                Case 0
                    xx = x0 + (nx(0) - x0) / 2 - sFont.Size / 2
                    ' Centres the number vertically in the height left after removing SolDx.Spess.
                    ' For example, hPix 200 and SolDx.Spess * mScala 40 put it 80 pixels below the
                    ' top edge, less half the font size.
                    yy = (y0 - hPix) + (hPix - mPonte.SolDx.Spess * mScala) / 2 - sFont.Size / 2
                Case 1
                    xx = x0 + (wPix - (mPonte.SolDx.Lungh + mPonte.SpessNodo) * mScala / 2) - sFont.Size / 2
                    yy = (y0 - hPix) + (hPix - mPonte.SolDx.Spess * mScala) / 2 - sFont.Size / 2
                Case 2
                    xx = x0 + wPix / 2 - sFont.Size / 2
                    yy = y0 + 10
            End Select

            s = (i + 1).ToString
            g.DrawString(s, sFont, sBrush, xx, yy)

        Next
        sFont.Dispose()
    End Sub
    ''' <summary>
    ''' Marks which sides face outward or inward with red and blue lines, depending on which
    ''' boundaries have Bint equal to 2. Six patterns are handled, and at most one can match; when
    ''' all three values are 2, or none is, only the orange lines at the end are drawn. Each
    ''' matching block starts with the red pen, or swaps to blue first when Bint(0) is 2, and
    ''' switches colour before its second group of lines.
    ''' </summary>
    Protected Overrides Sub DisegnaEstInt(ByRef g As System.Drawing.Graphics)
        Dim p As Pen
        Dim x1, x2, y1, y2 As Single

        p = New Pen(Color.Red, 2)

        If mPonte.cli.Bint(0) < 2 And mPonte.cli.Bint(1) < 2 And mPonte.cli.Bint(2) = 2 Then
            x1 = x0
            x2 = x0 + wPix
            y1 = y0
            y2 = y0
            g.DrawLine(p, x1, y1, x2, y2)

            x2 = nx(1)
            y1 = ny(0) - ny(1) + ny(2)
            y2 = y1
            p.Dispose()
            p = New Pen(Color.Blue, 2)
            g.DrawLine(p, x1, y1, x2, y2)

            x1 = nx(1)
            x2 = nx(2)
            y1 = ny(0) - ny(1) + ny(2)
            y2 = y1
            g.DrawLine(p, x1, y1, x2, y2)

            x1 = nx(2)
            x2 = x0 + wPix
            y1 = ny(1)
            y2 = y1
            g.DrawLine(p, x1, y1, x2, y2)
        End If

        If mPonte.cli.Bint(1) = 2 And mPonte.cli.Bint(0) < 2 And mPonte.cli.Bint(2) < 2 Then
            x1 = nx(2)
            x2 = x1
            y1 = y0 - hPix
            y2 = ny(1)
            g.DrawLine(p, x1, y1, x2, y2)
            x2 = x0 + wPix
            y1 = y2
            g.DrawLine(p, x1, y1, x2, y2)

            x1 = nx(1)
            x2 = x1
            y1 = y0 - hPix
            y2 = y0
            p.Dispose()
            p = New Pen(Color.Blue, 2)
            g.DrawLine(p, x1, y1, x2, y2)
            x2 = x0 + wPix
            y1 = y2
            g.DrawLine(p, x1, y1, x2, y2)
        End If

        If mPonte.cli.Bint(0) < 2 And mPonte.cli.Bint(1) = 2 And mPonte.cli.Bint(2) = 2 Then
            x1 = x0
            x2 = nx(2)
            y1 = y0
            y2 = y0
            g.DrawLine(p, x1, y1, x2, y2)
            x1 = x2
            y2 = y0 - hPix
            g.DrawLine(p, x1, y1, x2, y2)

            x1 = x0
            x2 = nx(1)
            y1 = ny(0) - ny(1) + ny(2)
            y2 = y1
            p.Dispose()
            p = New Pen(Color.Blue, 2)
            g.DrawLine(p, x1, y1, x2, y2)
            x1 = x2
            y2 = y0 - hPix
            g.DrawLine(p, x1, y1, x2, y2)
        End If

        If mPonte.cli.Bint(0) = 2 And mPonte.cli.Bint(1) < 2 And mPonte.cli.Bint(2) < 2 Then
            x1 = x0
            x2 = nx(2)
            y1 = y0
            y2 = y0
            p.Dispose()
            p = New Pen(Color.Blue, 2)
            g.DrawLine(p, x1, y1, x2, y2)
            x1 = x2
            y2 = y0 - hPix
            g.DrawLine(p, x1, y1, x2, y2)

            x1 = x0
            x2 = nx(1)
            y1 = ny(0) - ny(1) + ny(2)
            y2 = y1
            p.Dispose()
            p = New Pen(Color.Red, 2)
            g.DrawLine(p, x1, y1, x2, y2)
            x1 = x2
            y2 = y0 - hPix
            g.DrawLine(p, x1, y1, x2, y2)
        End If

        If mPonte.cli.Bint(0) = 2 And mPonte.cli.Bint(1) < 2 And mPonte.cli.Bint(2) = 2 Then
            x1 = nx(2)
            x2 = x1
            y1 = y0 - hPix
            y2 = ny(1)
            p.Dispose()
            p = New Pen(Color.Blue, 2)
            g.DrawLine(p, x1, y1, x2, y2)
            x2 = x0 + wPix
            y1 = y2
            g.DrawLine(p, x1, y1, x2, y2)

            x1 = nx(1)
            x2 = x1
            y1 = y0 - hPix
            y2 = y0
            p.Dispose()
            p = New Pen(Color.Red, 2)
            g.DrawLine(p, x1, y1, x2, y2)
            x2 = x0 + wPix
            y1 = y2
            g.DrawLine(p, x1, y1, x2, y2)
        End If

        If mPonte.cli.Bint(0) = 2 And mPonte.cli.Bint(1) = 2 And mPonte.cli.Bint(2) < 2 Then
            x1 = x0
            x2 = x0 + wPix
            y1 = y0
            y2 = y0
            p.Dispose()
            p = New Pen(Color.Blue, 2)
            g.DrawLine(p, x1, y1, x2, y2)

            x2 = nx(1)
            y1 = ny(0) - ny(1) + ny(2)
            y2 = y1
            p.Dispose()
            p = New Pen(Color.Red, 2)
            g.DrawLine(p, x1, y1, x2, y2)

            x1 = nx(2)
            x2 = x0 + wPix
            y1 = ny(1)
            y2 = y1
            g.DrawLine(p, x1, y1, x2, y2)
        End If

        ' These orange lines are always drawn: the left edge up to the same anchor height as
        ' boundary 1, the right edge up to ny(1), and the top segment over the auxiliary columns.
        p.Dispose()
        p = New Pen(Color.Orange, 2)
        x1 = x0
        x2 = x0
        y1 = y0
        y2 = ny(0) - ny(1) + ny(2)
        g.DrawLine(p, x1, y1, x2, y2)
        x1 = x0 + wPix
        x2 = x0 + wPix
        y1 = y0
        y2 = ny(1)
        g.DrawLine(p, x1, y1, x2, y2)
        '   ambiente ausiliario
        x1 = nx(1)
        x2 = nx(2)
        y1 = y0 - hPix
        y2 = y1
        g.DrawLine(p, x1, y1, x2, y2)
        p.Dispose()
    End Sub
    ''' <summary>
    ''' Converts a picture point to physical coordinates and returns {column, row} using the index
    ''' scheme EvidMat takes. A coordinate that is negative leaves its index at -1. Because the
    ''' range tests use both &gt;= and &lt;=, a point exactly on a breakpoint goes to the earlier
    ''' branch.
    ''' </summary>
    Public Overrides Function PuntoToInd(ByVal p As System.Drawing.Point) As Integer()
        Dim k1 As Double() = CoordGrafToFis(p)
        Dim s(1) As Integer
        Dim ii, jj As Integer
        ii = -1
        jj = -1

        With mPonte.nodo
            If k1(0) >= 0 Then
                Dim sp As Double
                sp = k1(0)
                If sp >= 0 And sp <= mPonte.SpessX(0) Then
                    ii = 0
                ElseIf sp >= mPonte.SpessX(0) And sp <= mPonte.SpessX(1) Then
                    Dim sp1 As Double
                    sp1 = mPonte.SpessX(0) + mPonte.nodo.mat(0, mPonte.nodo.N + mPonte.nodo.Nadd + mPonte.nodo.Nadd1 - 1).Spess
                    ii = 1
                    While k1(0) > sp1
                        ii = ii + 1
                        sp1 = sp1 + mPonte.nodo.mat(0, mPonte.nodo.N + mPonte.nodo.Nadd + mPonte.nodo.Nadd1 - (ii)).Spess
                    End While
                ElseIf sp >= mPonte.SpessX(1) And sp <= mPonte.SpessX(2) Then
                    Dim sp1 As Double
                    sp1 = mPonte.SpessX(1) + mPonte.ParInf.materiali(0).Spess
                    ii = mPonte.nodo.Nadd1 + 1
                    While k1(0) > sp1
                        ii = ii + 1
                        sp1 = sp1 + mPonte.ParInf.materiali(ii - mPonte.nodo.Nadd1 - 1).Spess
                    End While
                ElseIf sp >= mPonte.SpessX(2) And sp <= mPonte.SpessX(3) Then
                    Dim sp1 As Double
                    sp1 = mPonte.SpessX(2) + mPonte.nodo.mat(0, mPonte.nodo.N).Spess
                    ii = mPonte.nodo.Nadd1 + mPonte.nodo.N + 1
                    While k1(0) > sp1
                        ii = ii + 1
                        sp1 = sp1 + mPonte.nodo.mat(0, ii - mPonte.nodo.Nadd1 - 1).Spess
                    End While
                End If

                ' A point past SpessX(3), beyond every other range, maps to the right-slab column.
                If ii = -1 Then
                    'soletta destra

                    ii = .Nadd1 + .N + .Nadd + 1
                End If
            End If

            If k1(1) >= 0 Then
                Dim sp As Double
                sp = k1(1)
                ' Physical height is measured upward from y0, so the walk starts at the lowest
                ' layer, the last SolDx material, which is row M+Madd. It then steps the row index
                ' down while adding each layer above.
                If sp >= 0 And sp <= mPonte.SpessY(0) Then
                    '   soletta destra
                    Dim sp1 As Double
                    sp1 = mPonte.SolDx.materiali(mPonte.SolDx.materiali.Count - 1).Spess
                    jj = .M + .Madd
                    While k1(1) > sp1
                        jj = jj - 1
                        sp1 = sp1 + mPonte.SolDx.materiali(jj - .Madd - 1).Spess
                    End While
                ElseIf sp >= mPonte.SpessY(0) And sp <= mPonte.SpessY(3) Then
                    '   nodo
                    Dim sp1 As Double
                    ' The joint walk starts at row Madd, which is mat row M, the lowest joint row.
                    ' It stops at row 0, so any height above the joint rows, and anything past
                    ' SpessY(3), lands in the top band.
                    sp1 = mPonte.SpessY(0) + .mat(.M, 0).Spess

                    jj = .Madd
                    While k1(1) > sp1
                        jj = jj - 1
                        If jj = 0 Then
                            Exit While
                        End If
                        sp1 = sp1 + .mat(.M + .Madd - (jj), 0).Spess
                    End While
                Else
                    jj = 0
                End If
            End If
        End With

        s(0) = ii
        s(1) = jj

        Return s
    End Function
    ''' <summary>
    ''' Resizes nx to five entries and ny to seven, then fills them from physical positions times
    ''' mScala. y is subtracted because screen y grows downward; for example, y0=400, position 1.5
    ''' and mScala 100 give ny = 251, including the extra 1 pixel. When bDef is 1 the SpessX/SpessY
    ''' positions are used; otherwise the x values come from indexing mPonte directly and the y
    ''' values from SpessEfY.
    ''' </summary>
    Protected Overrides Sub CalcDim(ByVal bDef As Byte)
        ReDim Preserve nx(4)
        ReDim Preserve ny(6)

        If bDef = 1 Then
            For i As Integer = 0 To 4
                nx(i) = x0 + Me.mPonte.SpessX(i) * mScala
            Next
            For i As Integer = 0 To 6
                ny(i) = y0 - Me.mPonte.SpessY(i) * mScala + 1
            Next
        Else
            For i As Integer = 0 To 4
                nx(i) = x0 + Me.mPonte(i) * mScala
            Next

            For i As Integer = 0 To 6
                ny(i) = y0 - Me.mPonte.SpessEfY(i) * mScala + 1
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns True when the point lies outside the drawn section. The y bands are tested from
    ''' ny(6) down to y0, each with its own allowed x range, so a y on a shared edge is judged by
    ''' the first band that contains it. Everything from 0 to ny(6), and anything below y0, counts
    ''' as outside.
    ''' </summary>
    Protected Overrides Function VerBordo(ByVal x As Single, ByVal y As Single) As Boolean
        Dim b As Boolean = False
        Dim coordy As Single

        coordy = y
        If coordy >= 0 And coordy <= ny(6) Then
            '   verifica ambiente ausiliario
            b = True
        ElseIf coordy >= ny(6) And coordy <= ny(5) Then
            '   soletta inferiore
            If x < nx(1) Or x > nx(2) Then
                b = True
            Else
                b = False
            End If
        ElseIf coordy >= ny(5) And coordy <= ny(4) Then
            '   triangolo rettangolo inferiore
            If x < nx(0) Or x > nx(2) Then
                b = True
            Else
                b = False
            End If
        ElseIf coordy >= ny(4) And coordy <= ny(3) Then
            '   soletta interna sup destra
            If x < nx(1) Or x > nx(3) Then
                b = True
            Else
                b = False
            End If
        ElseIf coordy >= ny(3) And coordy <= ny(2) Then
            '   triangolo rettangolo sup dx
            If x < nx(0) Or x > nx(3) Then
                b = True
            Else
                b = False
            End If
        ElseIf coordy >= ny(2) And coordy <= ny(1) Then
            '   triangolo rettangolo verticale
            If x < x0 Or x > nx(3) Then
                b = True
            Else
                b = False
            End If
        ElseIf coordy >= ny(1) And coordy <= ny(0) Then
            '   soletta superiore
            If x < nx(0) Or x > nx(4) Then
                b = True
            Else
                b = False
            End If
        ElseIf coordy >= ny(0) And coordy <= y0 Then
            '   soletta superiore
            If x < x0 Or x > nx(4) Then
                b = True
            Else
                b = False
            End If
        Else
            b = True
        End If
        Return b
    End Function
End Class
