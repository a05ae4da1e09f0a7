''' <summary>
''' grafico per ponti singoli
''' </summary>
Public Class ClsGrafW
    Inherits ClsGraf

    ''' <summary>
    ''' Passes the bridge to the base constructor; this class declares no fields of its own and
    ''' reads everything through the inherited members.
    ''' </summary>
    Sub New(ByRef po As ClsPonte)
        MyBase.New(po)
    End Sub

    Protected Overrides Sub ScriviNumStrutt(ByRef g As System.Drawing.Graphics)
        Dim brs As Brush = Brushes.Black
        Dim fnt As Font = New Font("Microsoft sans serif", 20, FontStyle.Bold)
        Dim x, y As Single


        ' Draws the two large structure labels: "1" centred on the bottom slab at the bottom edge
        ' y0, and "2" above the drawing, between nx(Madd1) and nx(Madd1+1). With the CalcDim
        ' layout for bDef = 1 those two points are the inner left and inner right edges, so both
        ' labels sit over the same span.
        For nn = 0 To 1
            brs = Brushes.Black
            Select Case nn
                Case 0 'soffitto inf
                    x = nx(0) + (mPonte.ParInf.Spess * mScala) / 2 - 10
                    y = y0
                Case 1 'piedritto centrale
                    x = (nx(mPonte.nodo.Madd1) + nx(1 + mPonte.nodo.Madd1)) / 2 - 10
                    y = y0 - hPix - 30
            End Select
            g.DrawString((nn + 1).ToString, fnt, brs, x, y)
        Next
        ' Only the font is created here; Brushes.Black is a shared system brush and is not
        ' disposed.
        fnt.Dispose()
    End Sub

    ''' <summary>
    ''' disegna retino in corrsipondenza dei giunti interni
    ''' </summary>
    Protected Overrides Sub DisegnaEstInt(ByRef g As System.Drawing.Graphics)
        Dim xx, yy, xx1, yy1 As Single

        Dim pBlu As New Pen(Color.Blue, 2)
        Dim pRed As New Pen(Color.Red, 2)

        ' Bint(1) = 2 is the manual-constraint case (0 environment, 1 elastic, 2 manual, as
        ' ScriviNumAmb colours them). It draws a blue line on the left inner edge nx(0) and a red
        ' one on the right inner edge, both running from ny(3) down to y0.
        If mPonte.cli.Bint(1) = 2 Then
            'piedritto superiore => nod centro sopra
            xx = nx(0)
            xx1 = xx
            yy = ny(3)
            yy1 = y0
            g.DrawLine(pBlu, xx, yy, xx1, yy1)
            'piedritto inferiore => nod centro sopra
            xx = nx(2 * mPonte.nodo.Madd1 + 1)
            xx1 = xx
            g.DrawLine(pRed, xx, yy, xx1, yy1)
        End If

        ' Same lines with the colours swapped. If both Bint values are 2, this block draws over
        ' the previous one, so the side-0 colours are the ones left visible.
        If mPonte.cli.Bint(0) = 2 Then
            'piedritto superiore => nod centro sopra
            xx = nx(0)
            xx1 = xx
            yy = ny(3)
            yy1 = y0
            g.DrawLine(pRed, xx, yy, xx1, yy1)
            'piedritto inferiore => nod centro sopra
            xx = nx(2 * mPonte.nodo.Madd1 + 1)
            xx1 = xx
            g.DrawLine(pBlu, xx, yy, xx1, yy1)
        End If

        ' The orange line along the bottom edge y0, from the left inner edge to the right inner
        ' edge, is drawn whatever the Bint values are.
        Dim pOran As New Pen(Color.Orange, 2)
        xx = nx(0)
        xx1 = nx(2 * mPonte.nodo.Madd1 + 1)
        yy = y0
        yy1 = yy
        g.DrawLine(pOran, xx, yy, xx1, yy1)

        pBlu.Dispose()
        pRed.Dispose()
        pOran.Dispose()
    End Sub

    Protected Overrides Sub DisegnaLineeFlusso(ByRef g As System.Drawing.Graphics)
        Dim lnum As Double
        Dim x, y As Single
        Dim nP1, nP2 As Integer

        'disegno linee di integrazione bordo sup
        If mPonte.cli.Bint(1) > 0 Then
            'piedritto superiore
            nP1 = 2 * mPonte.nodo.Madd1 + 1
            nP2 = 2 * mPonte.nodo.Madd1 + 2
            x = nx(nP1)
            y = ny(1) - 1
            lnum = y0 - ny(1)

            DisegnaLinee(lnum, x, y, 2, g)

            lnum = nx(nP2) - nx(nP1)
            DisegnaLinee(lnum, x, y, 1, g)

            'piedritto inferiore
            x = nx(nP2)
            lnum = ny(1) - ny(3)
            DisegnaLinee(lnum, x, y, -2, g)

            For i = 0 To mPonte.nodo.Madd1 - 1
                x = nx(2 * mPonte.nodo.Madd1 - i)
                y = ny(3 + i)

                lnum = nx(2 * mPonte.nodo.Madd1 + 1 - i) - nx(2 * mPonte.nodo.Madd1 - i)
                ' On the first step the horizontal run also covers the outer right column,
                ' nx(2M+2) − nx(2M+1). With the bDef = 1 layout, nx(2M+1) − nx(2M) is 0, so only
                ' the column width remains.
                If i = 0 Then lnum += nx(2 * mPonte.nodo.Madd1 + 2) - nx(2 * mPonte.nodo.Madd1 + 1)

                DisegnaLinee(lnum, x, y, 1, g)
                lnum = ny(3 + i) - ny(4 + i)
                DisegnaLinee(lnum, x, y, -2, g)
            Next

        End If

        'disegno linee di integrazione bordo inf
        If mPonte.cli.Bint(0) > 0 Then
            'piedritto superiore
            x = nx(0)
            ' Expression for the side-0 start height. With the bDef = 1 layout, ny(0), ny(1) and
            ' ny(2) are equal, so y = ny(0) − 1 and the length on the next line reduces to y0 −
            ' ny(0).
            y = ny(0) - ny(1) + ny(2) - 1

            lnum = y0 - ny(0) + ny(1) - ny(2)
            DisegnaLinee(lnum, x, y, 2, g)

            ' nx(0) − x0 is the scaled width of the outer left column, mat(0, N+1).Spess × mScala.
            lnum = nx(0) - x0
            DisegnaLinee(lnum, x, y, -1, g)

            'piedritto inferiore
            x = x0
            lnum = ny(0) - ny(1) + ny(2) - ny(3)
            DisegnaLinee(lnum, x, y, -2, g)
            For i = 0 To mPonte.nodo.Madd1 - 1
                x = nx(1 + i)
                y = ny(3 + i)

                lnum = nx(1 + i) - nx(i)
                ' As on the right side, the first step's horizontal length is widened by the outer
                ' left column so the traced line reaches x0.
                If i = 0 Then lnum += nx(0) - x0

                DisegnaLinee(lnum, x, y, -1, g)

                lnum = ny(3 + i) - ny(4 + i)
                DisegnaLinee(lnum, x, y, -2, g)
            Next
        End If

    End Sub

    ''' <summary>
    ''' disegna la ponte nell'immagine selezionata
    ''' </summary>
    Public Overrides Sub DisegnaPonteMat(ByVal dimX As Integer, ByVal dimY As Integer, ByVal bCol As Byte, Optional ByRef g As Graphics = Nothing)
        ' The base drawing runs first. The loops below then fill material rectangles over it, and
        ' CompletaGraf finishes the image.
        MyBase.DisegnaPonteMat(dimX, dimY, bCol, g)

        Dim x1, x2, y1, y2 As Single

        ' Filling starts right of the outer left column. The bottom slab spans from y0 up by
        ' ParInf.Lungh × mScala and is split into the ParInf.materiali strips.
        x1 = x0 + mPonte.nodo.mat(0, mPonte.nodo.N + 1).Spess * mScala
        y2 = y0
        y1 = y2 - mPonte.ParInf.Lungh * mScala

        Dim brs As SolidBrush


        'disegno sinistra colonne minore
        For j = 0 To mPonte.ParInf.materiali.Count - 1
            x2 = x1 + mPonte.ParInf.materiali(j).Spess * mScala
            brs = New SolidBrush(mPonte.ParInf.materiali(j).Colore)
            DisegnaMat(g, bCol, brs, x1, x2, y1, y2)
            brs.Dispose()
            x1 = x2
        Next

        With mPonte.nodo

            ' Rows are stacked upward from the top of the slab, each mat(i, 0).Spess tall. Only
            ' the first Madd rows get the outer left and right cells.
            For i = 0 To .Madd + .Madd1 - 1

                y2 = y1         'y ultima
                y1 = y2 - .mat(i, 0).Spess * mScala 'y attuale
                x1 = x0 ' x attuale
                ' x2 is advanced past the outer left column even when that cell is not filled, so
                ' the inner strips of every row stay aligned with the slab strips.
                x2 = x1 + .mat(0, .N + 1).Spess * mScala ' x successiva
                If i < .Madd Then
                    brs = New SolidBrush(.mat(i, .N + 1).Colore)
                    DisegnaMat(g, bCol, brs, x1, x2, y1, y2)
                    brs.Dispose()
                End If
                'disegna colonne
                For j = 0 To mPonte.ParInf.materiali.Count - 1

                    x1 = x2
                    ' Strip widths come from ParInf.materiali, while colours come from the row's
                    ' own mat(i, j). Every row therefore shares the slab's column grid.
                    x2 = x1 + mPonte.ParInf.materiali(j).Spess * mScala

                    brs = New SolidBrush(.mat(i, j).Colore)
                    DisegnaMat(g, bCol, brs, x1, x2, y1, y2)
                    brs.Dispose()
                Next

                If i < .Madd Then
                    x1 = x2
                    x2 = x1 + .mat(0, .N).Spess * mScala
                    brs = New SolidBrush(.mat(i, .N).Colore)
                    DisegnaMat(g, bCol, brs, x1, x2, y1, y2)
                    brs.Dispose()
                End If
            Next
        End With

        CompletaGraf(bCol, g)

    End Sub

    Public Overrides Sub EvidMat(ByVal indX As Integer, ByVal indY As Integer)
        ' A -1 index (PuntoToInd's miss value) or any negative index draws nothing.
        If indX < 0 Or indY < 0 Then Exit Sub

        Dim g As Graphics
        ' Outlines one material cell directly on img with a 3-pixel black rectangle. The Graphics
        ' object is disposed at the end.
        g = Graphics.FromImage(img)

        Dim x1, x2, y1, y2, ln As Single
        'definisco la x in base all'indice posizione
        Select Case indX

            ' indX uses the same numbering as the drawing: 0 is the outer left column,
            ' materiali.Count + 1 is the outer right column, and 1..Count are the slab strips
            ' 0..Count−1.
            Case 0 'colonna print esterno sx
                x1 = x0
                x2 = x0 + mPonte.nodo.mat(0, mPonte.nodo.N + 1).Spess * mScala

            Case mPonte.ParInf.materiali.Count + 1 'colonna print esterno dx
                x1 = x0 + wPix - mPonte.nodo.mat(0, mPonte.nodo.N).Spess * mScala
                x2 = x0 + wPix

            Case Else 'colonne interne
                Dim ls As Double
                ls = mPonte.nodo.mat(0, mPonte.nodo.N + 1).Spess
                ' The left offset is the outer left column plus every strip before this one. For
                ' example, indX = 3 sums the left column, materiali(0) and materiali(1), and the
                ' cell is materiali(2) wide.
                For i = 0 To indX - 2
                    ls += mPonte.ParInf.materiali(i).Spess
                Next

                x1 = x0 + ls * mScala
                x2 = x1 + mPonte.ParInf.materiali(indX - 1).Spess * mScala


        End Select

        'definisco la y in base all'indice posizione
        If indY = mPonte.nodo.Madd + mPonte.nodo.Madd1 Then
            'materiale soffitto infer
            y1 = y0 - mPonte.ParInf.Lungh * mScala
            y2 = y0

        Else 'materiali laterali
            ln = 0
            With mPonte.nodo
                For i = 0 To indY - 1
                    ln += .mat(.Madd + .Madd1 - 1 - i, 0).Spess
                Next
                ' The top of the cell is the top of the drawing, y0 − hPix, moved down by the
                ' scaled thickness of every row above it.
                y1 = y0 - hPix + mScala * ln
                y2 = y1 + mScala * .mat(.Madd + .Madd1 - 1 - indY, 0).Spess
            End With


        End If


        Dim pn As New Pen(Color.Black, 3)
        g.DrawRectangle(pn, x1, y1, x2 - x1, y2 - y1)
        pn.Dispose()
        g.Dispose()
    End Sub

    ''' <summary>
    ''' definisce la posizione funzione di un punto della finestra grafica
    ''' </summary>
    Public Overrides Function PuntoToInd(ByVal p As System.Drawing.Point) As Integer()
        Dim indX, indY As Integer
        Dim ptFis() As Double
        ' Returns {indX, indY} in the numbering that EvidMat accepts, with -1 where the point
        ' falls outside. The comparisons treat ptFis(0) as the distance from the left edge and
        ' ptFis(1) as the distance up from the bottom edge.
        ptFis = CoordGrafToFis(p)

        indY = -1
        indX = -1

        Dim xNm1, xNm, xNm2 As Double
        ' Cumulative x limits: the end of the outer left column, the end of the slab
        ' (ParInf.Spess), and the end of the outer right column. A point exactly on a limit takes
        ' the first branch that matches.
        xNm1 = mPonte.nodo.mat(0, mPonte.nodo.N + 1).Spess
        xNm = xNm1 + mPonte.ParInf.Spess
        xNm2 = xNm + mPonte.nodo.mat(0, mPonte.nodo.N).Spess

        'mi muovo da nello spazio piedritti
        If ptFis(0) >= 0 Then
            Dim xx As Double
            xx = ptFis(0)
            If xx >= 0 AndAlso xx <= xNm1 Then
                'qui sono in spazio di spess nodo prima coll
                indX = 0

            ElseIf xx >= xNm1 AndAlso xx <= xNm Then
                'qui sono in spazio di soffitto
                'ciclo per ogni materiale del soffitto
                Dim xNm_cur As Double = xNm1 + mPonte.ParInf.materiali(0).Spess
                indX = 1
                ' Walks the strip ends until the point is passed. The count is capped at
                ' materiali.Count, so indX stays in 1..Count; for example, with three strips a
                ' point in the last strip stops at indX = 3.
                Do While ptFis(0) > xNm_cur
                    xNm_cur += mPonte.ParInf.materiali(indX).Spess
                    indX += 1
                    If indX = mPonte.ParInf.materiali.Count Then Exit Do
                Loop

            ElseIf xx >= xNm AndAlso xx <= xNm2 Then
                'qui sono nel nodo successivo alla colonna principale
                indX = mPonte.ParInf.materiali.Count + 1
            End If
        End If

        With mPonte.nodo
            If ptFis(1) >= 0 Then
                Dim yy As Double
                yy = ptFis(1)
                If yy <= mPonte.ParInf.Lungh Then
                    'soffitto
                    indY = .Madd + .Madd1
                Else
                    Dim hL As Double
                    hL = mPonte.ParInf.Lungh + .mat(0, 0).Spess
                    indY = .Madd + .Madd1 - 1

                    ' Climbs row by row from the row just above the slab, lowering indY as heights
                    ' are added. For example, with three rows, a point between Lungh + t0 and
                    ' Lungh + t0 + t1 loops once and gives indY = 1. A point above the top row
                    ' ends at -1.
                    Do While yy > hL
                        indY -= 1
                        If indY < 0 Then Exit Do
                        hL += .mat(.Madd + .Madd1 - 1 - indY, 0).Spess
                    Loop
                End If
            End If
        End With

        Return {indX, indY}
    End Function

    ''' <summary>
    ''' scrive i numeri progressivi delle colonne e dei nodi rigidi
    ''' </summary>
    Protected Overrides Sub ScriviNumeri(ByRef g As System.Drawing.Graphics)

        Dim fnt As New Font("Microsoft sans serif", 8)

        Dim xx1, yy1, xx2, yy2 As Single
        ' Row numbers are written right of the drawing from the top down, 1..Madd + Madd1, which
        ' is EvidMat's indY + 1. The slab gets Madd + Madd1 + 1.
        xx1 = x0 + wPix + 10

        yy2 = y0 - hPix

        With mPonte.nodo
            For i = 1 To .Madd + .Madd1
                yy1 = yy2 + .mat(.Madd + .Madd1 - i, 0).Spess * mScala
                g.DrawString(i.ToString, fnt, Brushes.Black, xx1, (yy2 + yy1) / 2 - fnt.Size)
                yy2 = yy1
            Next
            yy1 = y0
            g.DrawString((.Madd + .Madd1 + 1).ToString, fnt, Brushes.Black, xx1, (yy2 + yy1) / 2 - fnt.Size)
        End With
        yy2 = y0 - 10
        xx1 = x0
        xx2 = xx1 + mPonte.nodo.mat(0, mPonte.nodo.N + 1).Spess * mScala

        g.DrawString("1", fnt, Brushes.Black, (xx1 + xx2) / 2 - fnt.Size / 2, yy2)

        xx1 = xx2
        yy2 = y0 - 10
        For i = 0 To mPonte.ParInf.materiali.Count - 1
            xx2 = xx1 + mPonte.ParInf.materiali(i).Spess * mScala
            ' Each strip label is raised 10 pixels more than the previous one, starting 20 above
            ' y0, so labels on narrow strips do not overlap.
            yy2 -= 10
            g.DrawString((i + 2).ToString, fnt, Brushes.Black, (xx1 + xx2) / 2 - fnt.Size / 2, yy2)
            xx1 = xx2
        Next
        yy2 = y0 - 10
        xx2 = xx1 + mPonte.nodo.mat(0, mPonte.nodo.N).Spess * mScala

        ' The right column's label is N + 2.
        g.DrawString((mPonte.nodo.N + 2).ToString, fnt, Brushes.Black, (xx1 + xx2) / 2 - fnt.Size / 2, yy2)

        ' Adds the large side labels (size 20) and the structure labels.
        ScriviNumAmb(g, 20) 'A e B
        ScriviNumStrutt(g)
        fnt.Dispose()

    End Sub

    ''' <summary>
    ''' scrive i bordi manuali o elastici
    ''' </summary>
    Protected Overrides Sub DisegnaBordi(ByRef g As System.Drawing.Graphics)
        Dim pn As Pen
        Dim X, Y, lung As Single
        Dim xx, yy, ln As Single


        Dim r, gg, b As Integer
        ' The pen colour for the side-0 outline depends on that side's Bint value. The segments
        ' match those DisegnaLineeFlusso traces for side 0.
        pn = DefColPenna(mPonte.cli.Bint(0), r, gg, b)

        'piedritto superiore
        X = nx(0)
        Y = ny(0) - ny(1) + ny(2) - 1
        lung = y0 - ny(0) + ny(1) - ny(2)

        xx = X
        yy = Y
        ln = lung

        g.DrawLine(pn, X, Y, xx, yy + ln)

        'lato superiore
        lung = nx(0) - x0

        ' Runs left by the outer column width, so with the bDef = 1 layout xx ends exactly at x0.
        xx = X - lung
        yy = Y
        ln = lung
        g.DrawLine(pn, xx, yy, X, Y)
        'piedritto inferiore
        X = x0

        lung = ny(0) - ny(1) + ny(2) - ny(3)

        xx = X
        yy = Y
        ln = lung
        g.DrawLine(pn, X, Y - ln, xx, yy)

        For i = 0 To mPonte.nodo.Madd1 - 1
            X = nx(1 + i)
            Y = ny(3 + i)

            lung = nx(1 + i) - nx(i) 'spessore soffitto
            If i = 0 Then lung += (nx(0) - x0)
            xx = X
            yy = Y
            ln = lung
            ' Each step draws its horizontal part ending at X, then its vertical part rising lung
            ' pixels from Y.
            g.DrawLine(pn, X - ln, Y, xx, yy)


            lung = ny(3 + i) - ny(4 + i)   'piedritto
            xx = X
            yy = Y
            ln = lung
            g.DrawLine(pn, X, Y - ln, xx, yy)


        Next


        ' Side 1 uses its own Bint value for the pen and mirrors the side-0 segments on the right
        ' edge.
        pn = DefColPenna(mPonte.cli.Bint(1), r, gg, b)

        'piedritto superiore
        X = nx(2 * mPonte.nodo.Madd1 + 1)
        Y = ny(1) - 1
        lung = y0 - ny(1)

        xx = X
        yy = Y
        ln = lung

        g.DrawLine(pn, X, Y, xx, yy + ln)

        'lato superiore
        lung = nx(2 * mPonte.nodo.Madd1 + 2) - nx(2 * mPonte.nodo.Madd1 + 1)

        xx = X
        yy = Y
        ln = lung
        g.DrawLine(pn, X, Y, xx + ln, yy)
        'piedritto inferiore
        X = nx(2 * mPonte.nodo.Madd1 + 2)
        lung = ny(1) - ny(3) ' piedritto inferiore


        xx = X
        yy = Y
        ln = lung
        g.DrawLine(pn, X, Y - ln, xx, yy)


        For i = 0 To mPonte.nodo.Madd1 - 1
            X = nx(2 * mPonte.nodo.Madd1 - i)
            Y = ny(3 + i)

            lung = nx(2 * mPonte.nodo.Madd1 + 1 - i) - nx(2 * mPonte.nodo.Madd1 - i)  'spessore soffitto
            If i = 0 Then lung += (nx(2 * mPonte.nodo.Madd1 + 2) - nx(2 * mPonte.nodo.Madd1 + 1))


            xx = X
            yy = Y
            ln = lung
            g.DrawLine(pn, X, Y, xx + ln, yy)


            lung = ny(3 + i) - ny(4 + i)  'piedritto
            yy = Y
            ln = lung
            g.DrawLine(pn, X, Y - ln, xx, yy)


        Next

        ' The A/B side markers are drawn last, over the outline.
        ScriviAB(g)
    End Sub

    ''' <summary>
    ''' scrive i punti cardinali per individuare i lati sulla mappa
    ''' </summary>
    Protected Overrides Sub ScriviAB(ByRef g As System.Drawing.Graphics)
        Dim xx, yy As Single

        Dim fnt As Font = New Font("Microsoft sans serif", 10, FontStyle.Bold)
        Dim brsCol As Brush = Brushes.Black
        Dim r, gr, b As Integer

        'soffitto inferiore
        For i = 0 To 1
            ' Each side's A marker goes near the bottom edge and its B marker at the top of the
            ' drawing. Side 0 is placed just left of nx(0), side 1 at nx(2M+1), and the colour
            ' comes from that side's Bint value.
            brsCol = DefColBrush(mPonte.cli.Bint(i), r, gr, b)
            Select Case i
                Case 0
                    xx = nx(0) - fnt.Size - 5
                    yy = y0 - fnt.Size
                    g.DrawString("A", fnt, brsCol, xx, yy)

                    xx = nx(0) - fnt.Size - 5
                    yy = y0 - hPix
                    g.DrawString("B", fnt, brsCol, xx, yy)
                Case 1
                    xx = nx(2 * mPonte.nodo.Madd1 + 1)
                    yy = y0 - fnt.Size
                    g.DrawString("A", fnt, brsCol, xx, yy)

                    xx = nx(2 * mPonte.nodo.Madd1 + 1)
                    yy = y0 - hPix
                    g.DrawString("B", fnt, brsCol, xx, yy)
            End Select


        Next

        fnt.Dispose()
    End Sub

    ''' <summary>
    ''' scrive A e B vincoli ambientali
    ''' </summary>
    Protected Overrides Sub ScriviNumAmb(ByRef g As System.Drawing.Graphics, ByVal AltFont As Integer)
        Dim fnt As New Font("Microsoft sans serif", AltFont, FontStyle.Bold)
        Dim xx, yy As Single

        Dim brsCol As Brush = Brushes.Black

        'bordo AMBIENTE=0, VINCOLO ELASTICO=1, VINCOLO MANUALE=2
        Select Case mPonte.cli.Bint(0)
            Case 0
                brsCol = Brushes.Blue
            Case 1
                brsCol = Brushes.Green
            Case 2
                brsCol = Brushes.Red
        End Select

        ' "1" sits two font sizes left of x0 and "2" two font sizes right of x0 + wPix. Both are
        ' vertically centred on the drawing height.
        xx = x0 - 2 * fnt.Size
        yy = y0 - (hPix / 2 + fnt.Size)
        g.DrawString("1", fnt, brsCol, xx, yy)

        'bordo AMBIENTE=0, VINCOLO ELASTICO=1, VINCOLO MANUALE=2
        Select Case mPonte.cli.Bint(1)
            Case 0
                brsCol = Brushes.Blue
            Case 1
                brsCol = Brushes.Green
            Case 2
                brsCol = Brushes.Red
        End Select
        xx = (x0 + wPix) + 2 * fnt.Size

        g.DrawString("2", fnt, brsCol, xx, yy)
        fnt.Dispose()
    End Sub

    ''' <summary>
    ''' calcola le dimensioni per la rappresentazione grafica
    ''' </summary>
    Protected Overrides Sub CalcDim(ByVal bDef As Byte)
        Dim i As Integer
        ' nx gets 2·Madd1 + 3 entries and ny gets Madd1 + 4, matching every index read by the
        ' drawing and hit-test routines.
        ReDim nx(2 * mPonte.nodo.Madd1 + 2), ny(mPonte.nodo.Madd1 + 3)

        If bDef = 1 Then
            'aggiorna coordinate grafiche

            'colonna sx
            nx(0) = x0 + mPonte.nodo.mat(0, mPonte.nodo.N + 1).Spess * mScala
            'nodi rigidi sx
            For i = 1 To mPonte.nodo.Madd1
                nx(i) = nx(0)
            Next
            'colonna principale sx
            For i = mPonte.nodo.Madd1 + 1 To 2 * mPonte.nodo.Madd1 + 1
                nx(i) = nx(0) + mPonte.ParInf.Spess * mScala
            Next

            'colonna dx
            nx(2 * mPonte.nodo.Madd1 + 2) = x0 + wPix

            ' Worked example: with y0 = 500 and a 40-pixel slab, ny(0..2) = 461. A single 30-pixel
            ' Madd row gives ny(3) = 431, and a 20-pixel Madd1 row then gives ny(4) = 411.
            ny(0) = y0 - mPonte.ParInf.Lungh * mScala + 1
            ny(1) = ny(0)
            ny(2) = ny(0)
            ny(3) = ny(0)

            For i = 0 To mPonte.nodo.Madd - 1
                ny(3) -= mPonte.nodo.mat(i, 0).Spess * mScala
            Next

            For i = 0 To mPonte.nodo.Madd1 - 1
                ny(4 + i) = ny(3 + i) - mPonte.nodo.mat(mPonte.nodo.Madd + i, 0).Spess * mScala
            Next
        Else
            For i = 0 To 2 * mPonte.nodo.Madd1 + 2
                ' Otherwise, positions come from the bridge's default indexed value and SpessEfY.
                ' Only indices from 3 up get the 1-pixel shift.
                nx(i) = x0 + mPonte(i) * mScala
            Next

            For i = 0 To mPonte.nodo.Madd1 + 3

                ny(i) = y0 - mPonte.SpessEfY(i) * mScala
                If i > 2 Then ny(i) += 1
            Next
        End If


    End Sub

    ''' <summary>
    ''' verifica che il punto sia un bordo
    ''' </summary>
    ''' <returns>true o false</returns>
    Protected Overrides Function VerBordo(ByVal x As Single, ByVal y As Single) As Boolean
        'segno della y invertita(per verifiche)
        Dim yy As Single
        Dim bBordo As Boolean = False

        yy = y

        ' Bands are tested in screen order and the first band that matches wins. With the bDef = 1
        ' layout, ny(0), ny(1) and ny(2) coincide, so the middle bands shrink to a single line.
        If yy >= ny(3) AndAlso yy <= ny(2) Then 'piedritto inf sx
            If x < x0 Or x > x0 + wPix Then
                bBordo = True
            Else
                bBordo = False
            End If

        ElseIf yy >= ny(2) AndAlso yy <= ny(1) Then 'soffitto inf
            If x < nx(0) Or x > x0 + wPix Then
                bBordo = True
            Else
                bBordo = False
            End If

        ElseIf yy >= ny(1) AndAlso yy <= ny(0) Then 'piedritto sup
            If x < x0 Or x > nx(2 * mPonte.nodo.Madd1 + 1) Then
                bBordo = True
            Else
                bBordo = False
            End If
        ElseIf yy >= ny(0) AndAlso yy <= y0 Then 'soffitto sup
            If x < nx(0) Or x > nx(2 * mPonte.nodo.Madd1 + 1) Then
                bBordo = True
            Else
                bBordo = False
            End If

        ElseIf yy >= y0 AndAlso yy <= hImg Then
            bBordo = True
        ElseIf yy >= 0 AndAlso yy <= ny(mPonte.nodo.Madd1 + 3) Then
            bBordo = True
        Else
            Dim j As Integer
            ' Each Madd1 row allows x between nx(j + 1) and nx(2·Madd1 − j). On a shared boundary
            ' the later, higher row's limits overwrite the earlier result. A point in no band
            ' stays False.
            For j = 0 To mPonte.nodo.Madd1 - 1
                If yy >= ny(j + 4) And yy <= ny(j + 3) Then
                    If x < nx(j + 1) Or x > nx(2 * mPonte.nodo.Madd1 - j) Then
                        bBordo = True
                    Else
                        bBordo = False
                    End If
                End If
            Next
        End If

        Return bBordo

    End Function

End Class
