' Draws a corner-shaped layered cross-section (a lower wall, a nodal block and an upper wall) and
' maps screen points back to material cells. CalcDim fills the break coordinates nx and ny from
' the origin x0,y0, the pixel sizes wPix and hPix and the scale mScala. The fill, border,
' flux-line and label overrides all read those arrays. DisegnaPonteMat calls the base drawing
' first, then paints each cell bottom-up with colours taken from mPonte. EvidMat and PuntoToInd
' use the same column and row numbering: lower-wall layers first, then the nodal columns from N,
' then wall B; rows run from the top of the upper wall down, then the nodal rows from M, then the
' lower-wall band.
Imports System.Windows.Forms
Public Class ClsGrafC
    Inherits Iris5.ClsGraf

    'sovrascritura metodi virtuali
    Protected Overrides Sub DisegnaEstInt(ByRef g As Graphics)
        ' Red and blue swap roles below so that the outer faces and the inner faces always get
        ' opposite colours, chosen by the sign of Bint(0).
        Dim Pen1 As New Pen(Color.Red, 2)
        Dim Pen2 As New Pen(Color.Blue, 2)

        Dim pen As Pen
        Dim xp1, xp2, yp1, yp2 As Single
        'disegno lati esterni
        If mPonte.cli.Bint(0) > 0 Then
            pen = Pen1
        Else
            pen = Pen2
        End If
        'lato superiore
        xp1 = x0
        ' Screen y grows downward, so y0 - hPix is the top edge; this segment is the outer left
        ' side and the next one is the outer top side.
        xp2 = xp1
        yp1 = y0 - hPix
        yp2 = y0
        g.DrawLine(pen, xp1, yp1, xp2, yp2)
        xp1 = x0
        xp2 = x0 + wPix
        yp1 = y0 - hPix
        yp2 = yp1
        g.DrawLine(pen, xp1, yp1, xp2, yp2)
        If mPonte.cli.Bint(0) > 0 Then
            pen = Pen2
        Else
            pen = Pen1
        End If
        'lato inferiore
        xp1 = x0 + mPonte.ParInf.Spess * mScala
        ' The inner vertical face starts where the lower wall's thickness ends, measured from the
        ' outer left side.
        xp2 = xp1
        yp1 = y0
        ' Height of the inner corner above the base: the lower wall's free length plus every nodal
        ' row. For example, Lungh 0.3 plus rows of 0.1 and 0.05 gives 0.45, which at mScala 200
        ' puts the corner 90 px above y0.
        Dim nodoH As Double = mPonte.ParInf.Lungh
        For i = 0 To mPonte.nodo.Madd - 1
            nodoH += mPonte.nodo.mat(mPonte.nodo.M + i, 0).Spess
        Next
        yp2 = y0 - nodoH * mScala
        g.DrawLine(pen, xp1, yp1, xp2, yp2)

        xp1 = x0 + mPonte.ParInf.Spess * mScala
        xp2 = x0 + wPix
        yp2 = y0 - nodoH * mScala
        yp1 = yp2
        g.DrawLine(pen, xp1, yp1, xp2, yp2)

        'spessore dalla parte esterna
        Dim pen3 As New Pen(Drawing.Color.Orange, 2)
        ' The orange segments mark the wall thickness at the two free ends: across the base of the
        ' lower wall, and down the right end of the upper wall.
        xp1 = x0
        xp2 = x0 + mPonte.ParInf.Spess * mScala
        yp1 = y0
        yp2 = yp1
        g.DrawLine(pen3, xp1, yp1, xp2, yp2)

        xp1 = x0 + wPix
        xp2 = xp1
        yp1 = y0 - hPix
        yp2 = yp1 + mPonte.ParSup.Spess * mScala
        g.DrawLine(pen3, xp1, yp1, xp2, yp2)
        Pen1.Dispose()
        Pen2.Dispose()
        pen3.Dispose()
    End Sub

    ''' <summary>
    ''' For a positive Bint(0) the lines follow the outer left and top sides, shifted one pixel
    ''' inward. Otherwise they follow the inner stepped outline given by nx and ny. The fourth
    ''' argument is 2 for each vertical run and 1 for each horizontal run.
    ''' </summary>
    Protected Overrides Sub DisegnaLineeFlusso(ByRef g As Graphics)
        Dim elem As Double
        Dim xp, yp As Single
        If mPonte.cli.Bint(0) > 0 Then
            elem = hPix
            xp = x0 + 1
            yp = y0 - hPix
            DisegnaLinee(elem, xp, yp, 2, g)
            elem = wPix
            xp = x0
            yp = y0 - hPix + 1
            DisegnaLinee(elem, xp, yp, 1, g)
        Else
            ' First inner step: up the face of the lower wall from y0 to ny(0), then across the
            ' bottom of the nodal block to nx(1).
            xp = nx(0)
            yp = ny(0) - 1
            elem = y0 - ny(0)
            DisegnaLinee(elem, xp, yp, 2, g)
            elem = nx(1) - nx(0)
            DisegnaLinee(elem, xp, yp, 1, g)
            ' Second inner step: up the nodal block's right side from ny(0) to ny(1), then across
            ' under the upper wall to nx(2).
            xp = nx(1)
            yp = ny(1)
            elem = ny(0) - ny(1)
            DisegnaLinee(elem, xp, yp, 2, g)
            elem = nx(2) - nx(1)
            DisegnaLinee(elem, xp, yp, 1, g)
        End If
    End Sub

    Public Overrides Sub DisegnaPonteMat(ByVal dimX As Integer, ByVal dimY As Integer, ByVal bCol As Byte, Optional ByRef g As Drawing.Graphics = Nothing)
        ' The base drawing runs first, so the cells painted below end up on top of it.
        MyBase.DisegnaPonteMat(dimX, dimY, bCol, g)
        'l'origine della matrice e' x0,y0; 
        'le ordinate partono dall'ultimo elemento costituito dal bordo inferiore
        Dim xp1 As Single = x0
        Dim xp2, yp1, yp2 As Single
        ' The first band spans from the base up to ny(0), which is the lower wall's free length.
        yp2 = y0
        yp1 = ny(0)
        Dim pennello As System.Drawing.SolidBrush
        'si disegna il bordo superiore della parete inferiore (tappa di A)

        For i As Integer = 0 To mPonte.ParInf.materiali.Count - 1
            Try
                ' Column widths always come from the lower-wall layer thicknesses, so every row
                ' lines up with the columns of the lower wall.
                xp2 = xp1 + (mPonte.ParInf.materiali.Item(i).Spess * mScala)
                pennello = New System.Drawing.SolidBrush(mPonte.ParInf.materiali.Item(i).Colore)
                DisegnaMat(g, bCol, pennello, xp1, xp2, yp1, yp2)
                pennello.Dispose()
                xp1 = xp2
            Catch ex As Exception
                ' On failure xp2 is reset to xp1, so the next layer starts at the same x and the
                ' row does not shift.
                xp2 = xp1
            End Try
        Next
        'si aggiornano le ordinate
        yp2 = yp1
        'si disegnano le pareti intermedie
        For i As Integer = mPonte.nodo.Madd - 1 To 0 Step -1
            'si aggiorna yp1
            Try
                ' Rows are painted upward, so the last nodal row (index M + Madd - 1) sits
                ' directly above the lower wall. If the lookup fails, yp1 stays put and that band
                ' gets zero height.
                yp1 -= (mPonte.nodo.mat(mPonte.nodo.M + i, 0).Spess * mScala)
            Catch ex As Exception
            End Try
            'parete dalla a alla b
            xp1 = x0
            For j As Integer = 0 To mPonte.ParInf.materiali.Count - 1
                Try
                    xp2 = xp1 + (mPonte.ParInf.materiali.Item(j).Spess * mScala)
                    ' Colours come from the node matrix row, while widths come from the lower
                    ' wall, so a cell's material can differ from the layer beneath it.
                    pennello = New System.Drawing.SolidBrush(mPonte.nodo.mat(mPonte.nodo.M + i, j).Colore)
                    DisegnaMat(g, bCol, pennello, xp1, xp2, yp1, yp2)
                    pennello.Dispose()
                    xp1 = xp2
                Catch ex As Exception
                    xp2 = xp1
                End Try
            Next
            'parete nodale
            For j As Integer = 0 To mPonte.nodo.Nadd - 1
                Try
                    ' Nodal column widths are read from row 0 of the matrix, so every row uses the
                    ' same nodal column edges.
                    xp2 = xp1 + (mPonte.nodo.mat(0, mPonte.nodo.N + j).Spess * mScala)
                    pennello = New System.Drawing.SolidBrush(mPonte.nodo.mat(mPonte.nodo.M + i, mPonte.nodo.N + j).Colore)
                    DisegnaMat(g, bCol, pennello, xp1, xp2, yp1, yp2)
                    pennello.Dispose()
                    xp1 = xp2
                Catch ex As Exception
                    xp2 = xp1
                End Try
            Next
            'si aggiorna yp2
            yp2 = yp1
        Next
        'si disegna la parete superiore
        For i As Integer = mPonte.nodo.M - 1 To 0 Step -1
            'si aggiorna yp1
            Try
                ' Upper-wall rows are walked from the last index to 0, so row 0 becomes the
                ' topmost band, ending at y0 - hPix when the thicknesses add up to the height.
                yp1 -= (mPonte.ParSup.materiali.Item(i).Spess * mScala)
            Catch ex As Exception
            End Try
            'parete dalla a alla b
            xp1 = x0
            For j = 0 To mPonte.ParInf.materiali.Count - 1
                Try
                    xp2 = xp1 + (mPonte.ParInf.materiali.Item(j).Spess * mScala)
                    pennello = New System.Drawing.SolidBrush(mPonte.nodo.mat(i, j).Colore)
                    DisegnaMat(g, bCol, pennello, xp1, xp2, yp1, yp2)
                    pennello.Dispose()
                    xp1 = xp2
                Catch ex As Exception
                    xp2 = xp1
                End Try
            Next
            'parete nodale
            For j As Integer = 0 To mPonte.nodo.Nadd - 1
                Try
                    xp2 = xp1 + (mPonte.nodo.mat(0, mPonte.nodo.N + j).Spess * mScala)
                    pennello = New System.Drawing.SolidBrush(mPonte.nodo.mat(i, mPonte.nodo.N + j).Colore)
                    DisegnaMat(g, bCol, pennello, xp1, xp2, yp1, yp2)
                    pennello.Dispose()
                    xp1 = xp2
                Catch ex As Exception
                    xp2 = xp1
                End Try
            Next
            'la parete B si disegna qui
            xp2 = x0 + wPix
            Try
                ' After the node columns, the rest of the band out to the right edge is filled
                ' with the upper-wall layer's own colour.
                pennello = New System.Drawing.SolidBrush(mPonte.ParSup.materiali.Item(i).Colore)
                DisegnaMat(g, bCol, pennello, xp1, xp2, yp1, yp2)
                pennello.Dispose()
            Catch ex As Exception

            End Try
            'si aggiorna yp2
            yp2 = yp1
        Next
        'si completa l'immagine
        CompletaGraf(bCol, g)

    End Sub


    ''' <summary>
    ''' Outlines one cell directly on the image img with a 3 px black rectangle. The horizontal
    ''' bounds come from indX and the vertical bounds from indY, using the same numbering as
    ''' PuntoToInd.
    ''' </summary>
    Public Overrides Sub EvidMat(ByVal indX As Integer, ByVal indY As Integer)
        If indX < 0 Or indY < 0 Then Exit Sub
        Dim g As Graphics = Graphics.FromImage(img)
        Dim vai, vtf, hbi, hbs As Single
        Dim err As Double = 0
        ' err accumulates the thicknesses of the preceding layers. For example, with lower layers
        ' 0.01 and 0.25 and indX 1, err is 0.01, so the box spans x0+0.01·mScala to
        ' x0+0.26·mScala.
        If indX >= 0 And indX <= mPonte.ParInf.materiali.Count - 1 Then
            'materiale parete inferiore
            For k As Integer = 0 To indX - 1
                err += mPonte.ParInf.materiali.Item(k).Spess
            Next
            vai = x0 + (err * mScala)
            vtf = vai + (mPonte.ParInf.materiali.Item(indX).Spess * mScala)
        ElseIf indX >= mPonte.nodo.N And indX <= mPonte.nodo.N + mPonte.nodo.Nadd - 1 Then
            'nodale
            err = mPonte.ParInf.Spess
            ' Nodal columns start after the whole lower-wall thickness, then add the widths of the
            ' nodal columns before indX.
            For k As Integer = mPonte.nodo.N To indX - 1
                err += mPonte.nodo.mat(0, k).Spess
            Next
            vai = x0 + (mScala * err)
            vtf = vai + (mPonte.nodo.mat(0, indX).Spess * mScala)
        ElseIf indX = mPonte.nodo.N + mPonte.nodo.Nadd Then
            ' The index just past the nodal columns selects wall B; its span is ParSup.Lungh
            ' measured back from the right edge.
            vai = x0 + wPix - (mPonte.ParSup.Lungh * mScala)
            vtf = x0 + wPix
        End If

        If indY >= 0 And indY <= mPonte.ParSup.materiali.Count - 1 Then
            'materiale parete superiore
            err = 0
            For k As Integer = 0 To indY - 1
                err += mPonte.ParSup.materiali.Item(k).Spess
            Next
            ' Upper-wall rows are measured down from the top edge, so row 0 is the topmost layer.
            hbs = y0 - hPix + (mScala * err)
            hbi = hbs + (mScala * mPonte.ParSup.materiali.Item(indY).Spess)
        ElseIf indY >= mPonte.nodo.M And indY <= mPonte.nodo.M + mPonte.nodo.Madd - 1 Then
            'nodale
            err = mPonte.ParSup.Spess
            For k As Integer = mPonte.nodo.M To indY - 1
                err += mPonte.nodo.mat(k, 0).Spess
            Next
            hbs = y0 - hPix + (mScala * err)
            ' Nodal rows start below the full upper-wall thickness, with row M first, matching the
            ' bottom-up painting order.
            hbi = y0 - hPix + (mScala * (err + mPonte.nodo.mat(indY, 0).Spess))
        ElseIf indY = mPonte.nodo.M + mPonte.nodo.Madd Then
            ' The row index past the nodal rows is the lower-wall band from the base up to Lungh.
            hbs = y0 - (mPonte.ParInf.Lungh * mScala)
            hbi = y0
        End If

        Dim edpen As New Pen(Color.Black, 3)
        g.DrawRectangle(edpen, vai, hbs, vtf - vai, hbi - hbs)
        edpen.Dispose()
        g.Dispose()
    End Sub


    Public Overrides Function PuntoToInd(ByVal p As System.Drawing.Point) As Integer()

        ' The comparisons below treat pReal(0) as distance from the outer left side and pReal(1)
        ' as height above the base, both in the same units as Spess.
        Dim pReal() As Double = CoordGrafToFis(p)
        Dim rowind As Integer = -1 'init indice riga
        Dim colind As Integer = -1 'init indice colonna

        Dim top As Double = mPonte.ParInf.Spess 'limite materiali su parete A
        ' btop is the right edge of the nodal columns: the lower-wall thickness plus every nodal
        ' column width.
        Dim btop As Double = top
        For i = 0 To mPonte.nodo.Nadd - 1
            btop += mPonte.nodo.mat(0, mPonte.nodo.N + i).Spess
        Next

        ' A negative coordinate skips the search and leaves that index at -1.
        If pReal(0) >= 0 Then
            ' Select Case takes the first range that matches, so a point exactly on a boundary
            ' goes to the lower-index zone.
            Select Case pReal(0)
                Case 0 To top
                    Dim [stop] As Double = mPonte.ParInf.materiali.Item(0).Spess
                    colind = 0
                    ' Walks the cumulative layer edges until one reaches the point. With layers
                    ' 0.01, 0.25, 0.02 and x = 0.1, stop goes 0.01 then 0.26, and the result is
                    ' column 1.
                    Do While pReal(0) > [stop]
                        colind += 1
                        [stop] = [stop] + mPonte.ParInf.materiali.Item(colind).Spess
                    Loop
                Case top To btop
                    'zona nodale
                    Dim utop As Double = mPonte.ParInf.Spess + mPonte.nodo.mat(0, mPonte.nodo.N).Spess
                    ' Nodal columns are numbered on from the count of lower-wall layers.
                    colind = mPonte.ParInf.materiali.Count
                    Do While pReal(0) > utop
                        colind += 1
                        utop += mPonte.nodo.mat(0, colind).Spess
                    Loop
                Case Else
                    'parete B
                    colind = mPonte.ParInf.materiali.Count + mPonte.nodo.Nadd
            End Select
        End If


        top = mPonte.ParInf.Lungh 'limite materiali su parete S
        btop = top
        For i = 0 To mPonte.nodo.Madd - 1
            btop += mPonte.nodo.mat(mPonte.nodo.M + i, 0).Spess
        Next

        If pReal(1) >= 0 Then
            Select Case pReal(1)
                Case 0 To top
                    'parete nodale inferiore
                    rowind = mPonte.nodo.M + mPonte.nodo.Madd
                Case top To btop
                    Dim [stop] As Double = mPonte.ParInf.Lungh + mPonte.nodo.mat(mPonte.nodo.M + mPonte.nodo.Madd - 1, 0).Spess
                    ' Height increases as the row index decreases, so the search starts from the
                    ' lowest nodal row and counts down.
                    rowind = mPonte.nodo.M + mPonte.nodo.Madd - 1
                    Do While pReal(1) > [stop]
                        rowind -= 1
                        [stop] = [stop] + mPonte.nodo.mat(rowind, 0).Spess
                    Loop
                Case Else
                    'parete A
                    Dim [stop] As Double = btop + mPonte.ParSup.materiali.Item(mPonte.ParSup.materiali.Count - 1).Spess
                    ' Again the search starts from the bottom upper-wall layer and moves upward.
                    ' The check on row 0 clamps any point above the top edge to row 0.
                    rowind = mPonte.ParSup.materiali.Count - 1

                    Do While pReal(1) > [stop]
                        If rowind = 0 Then Exit Do
                        rowind -= 1
                        [stop] += mPonte.ParSup.materiali.Item(rowind).Spess
                    Loop
            End Select
        End If

        ' The result is ordered column then row, the same order EvidMat takes.
        Return New Integer() {colind, rowind}
    End Function

    Protected Overrides Sub ScriviNumeri(ByRef g As System.Drawing.Graphics)
        Dim fontnum As New Font("Microsoft sans serif", 8)
        'numerazione strati inferiori grafica prospettica
        Dim xp1, xp2, yp1, yp2 As Single
        xp1 = x0 + wPix - 10
        yp1 = y0 - hPix
        yp2 = ny(1)
        ' Nodal rows are labelled after the upper-wall layers (count + 1 onward), stacked downward
        ' from ny(1) along the right edge.
        For i As Integer = 0 To mPonte.nodo.Madd - 1
            yp1 = yp2 + (mPonte.nodo.mat(mPonte.nodo.M + i, 0).Spess * mScala)
            g.DrawString((mPonte.ParSup.materiali.Count + i + 1).ToString, fontnum, Brushes.Black, xp1, ((yp2 + yp1) / 2) - fontnum.Size)
            yp2 = yp1
        Next
        'numerazione strati lato B
        yp1 = y0 - hPix
        xp1 = x0 + wPix - 10
        For i As Integer = 0 To mPonte.ParSup.materiali.Count - 1
            yp2 = yp1 + (mPonte.ParSup.materiali.Item(i).Spess * mScala)
            ' Each upper-wall label moves 10 px further left so that labels of thin layers do not
            ' overlap.
            xp1 -= 10
            g.DrawString((i + 1).ToString, fontnum, Brushes.Black, xp1, ((yp2 + yp1) / 2) - fontnum.Size)
            yp1 = yp2
        Next
        'numerazione strati nodale
        yp1 = y0 - 10
        ' Nodal column labels run along the bottom and start at N + 1, so they continue the
        ' 1-based column numbering.
        xp1 = nx(0)
        For i As Integer = 0 To mPonte.nodo.Nadd - 1
            xp2 = xp1 + (mPonte.nodo.mat(0, mPonte.nodo.N + i).Spess * mScala)
            g.DrawString((mPonte.nodo.N + 1 + i).ToString, fontnum, Brushes.Black, (xp1 + xp2) / 2 - fontnum.Size / 2, yp1)
            xp1 = xp2
        Next

        'numerazione strati parete A
        xp1 = x0
        For i As Integer = 0 To mPonte.ParInf.materiali.Count - 1
            xp2 = xp1 + (mPonte.ParInf.materiali.Item(i).Spess * mScala)
            ' yp1 goes up 10 px before each lower-wall label, so the labels climb in a staircase
            ' starting 20 px above the base.
            yp1 -= 10
            g.DrawString((i + 1).ToString, fontnum, Brushes.Black, (xp1 + xp2) / 2 - fontnum.Size / 2, yp1)
            xp1 = xp2
        Next
        fontnum.Dispose()
        ScriviNumStrutt(g)
        ScriviNumAmb(g, 20)
    End Sub

    Protected Overrides Sub DisegnaBordi(ByRef g As System.Drawing.Graphics)
        Dim dx1, y1, dy1 As Single
        Dim r, gr, b As Integer
        'lato A (primo lato nodo inferiore)
        Dim BP As Pen
        ' Outer sides use the pen for Bint(0) and inner sides the pen for Bint(1). In the first
        ' segment y1 holds the x coordinate and dx1 holds the y coordinate.
        BP = DefColPenna(mPonte.cli.Bint(0), r, gr, b)
        dy1 = hPix
        y1 = x0 + 1
        dx1 = y0 - hPix
        g.DrawLine(BP, y1, dx1, y1, dx1 + dy1)
        dy1 = wPix
        dx1 = x0
        y1 = y0 - hPix + 1
        g.DrawLine(BP, dx1, y1, dx1 + dy1, y1)
        BP = DefColPenna(mPonte.cli.Bint(1), r, gr, b)
        'lato B (primo lato nodo superiore)
        dx1 = nx(0)
        y1 = ny(0) - 1
        dy1 = y0 - ny(0)
        g.DrawLine(BP, dx1, y1, dx1, y1 + dy1)
        dy1 = nx(1) - nx(0)
        g.DrawLine(BP, dx1, y1, dx1 + dy1, y1)

        'lato B
        dx1 = nx(1)
        y1 = ny(1)
        dy1 = ny(0) - ny(1)
        g.DrawLine(BP, dx1, y1, dx1, y1 + dy1)
        dy1 = nx(2) - nx(1)
        g.DrawLine(BP, dx1, y1, dx1 + dy1, y1)
        'scrittura lettere lati
        ScriviAB(g)

    End Sub

    Protected Overrides Sub ScriviAB(ByRef g As System.Drawing.Graphics)
        Dim xp, yp As Single
        Dim r, gr, b As Integer
        Dim AltFont As Integer
        Dim fontlett As Font
        Dim brush As Brush = Brushes.Black
        AltFont = 10
        fontlett = New Font("Microsoft sans serif", AltFont, FontStyle.Bold)

        ' Pass 0 labels the ends of the outer faces (bottom-left and top-right). Pass 1 labels the
        ' inner faces at nx(0) and ny(1), coloured by that side's environment.
        For i As Integer = 0 To 1
            brush = DefColBrush(mPonte.cli.Bint(i), r, gr, b)
            Select Case i
                Case 0
                    xp = x0
                    yp = y0 - fontlett.Size - 5
                    g.DrawString("A", fontlett, brush, xp, yp)

                    xp = x0 + wPix - fontlett.Size - 5
                    yp = y0 - hPix
                    g.DrawString("B", fontlett, brush, xp, yp)
                Case 1
                    xp = nx(0)
                    yp = y0 - fontlett.Size - 5
                    g.DrawString("A", fontlett, brush, xp, yp)

                    xp = x0 + wPix - fontlett.Size - 5
                    yp = ny(1)
                    g.DrawString("B", fontlett, brush, xp, yp)
            End Select
        Next
        fontlett.Dispose()
    End Sub


    Protected Overrides Sub ScriviNumAmb(ByRef g As Graphics, ByVal AltFont As Integer)
        Dim fonttemp As New Font("Microsoft sans serif", AltFont, FontStyle.Bold)
        Dim xp, yp As Single
        Dim brush As Brush = Brushes.Black

        ' Both numbers share the wall's mid-height. Label 1 sits left of the outer side, and label
        ' 2 is placed inside the section.
        yp = y0 - (hPix / 2 + fonttemp.Size)
        xp = x0 - 2 * fonttemp.Size
        ' espost is drawn blue, caldo green and freddo red; a value matching no case leaves the
        ' brush unchanged.
        Select Case mPonte.cli.Bint(0)
            Case TipoAmb.espost
                brush = Brushes.Blue
            Case TipoAmb.caldo
                brush = Brushes.Green
            Case TipoAmb.freddo
                brush = Brushes.Red
        End Select
        g.DrawString("1", fonttemp, brush, xp, yp)
        xp = x0 + (mScala * (mPonte.ParSup.Spess + 0.5)) + fonttemp.Size
        Select Case mPonte.cli.Bint(1)
            Case TipoAmb.espost
                brush = Brushes.Blue
            Case TipoAmb.caldo
                brush = Brushes.Green
            Case TipoAmb.freddo
                brush = Brushes.Red
        End Select
        g.DrawString("2", fonttemp, brush, xp, yp)
        fonttemp.Dispose()
    End Sub

    Protected Overrides Sub CalcDim(ByVal bDef As Byte)
        'torna gli elementi di nx() e ny() : 
        '(iniziano dalla base della parete inferiore A verso l'alto, appena prima della parete nodale)
        ReDim nx(2), ny(2)
        ' With bDef 1, the breaks come from the layer thicknesses. For example, x0 50,
        ' ParInf.Spess 0.3, mScala 200 and nodal widths 0.05+0.05 give nx(0)=110 and nx(1)=130.
        If bDef = 1 Then
            'definizione iniziale
            nx(0) = x0 + (mPonte.ParInf.Spess * mScala)

            Dim nodoW As Double = 0
            For i As Integer = 0 To mPonte.nodo.Nadd - 1
                nodoW += mPonte.nodo.mat(0, mPonte.nodo.N + i).Spess
            Next
            nx(1) = nx(0) + (nodoW * mScala)
            nx(2) = x0 + wPix

            ny(0) = y0 - mPonte.ParInf.Lungh * mScala
            Dim nodoH As Double = 0
            For i As Integer = 0 To mPonte.nodo.Madd - 1
                nodoH += mPonte.nodo.mat(mPonte.nodo.M + i, 0).Spess
            Next
            ' ny(1) lies above ny(0) by the total nodal row height, and ny(2) is the top edge;
            ' these are the three rising breaks of the stepped inner outline.
            ny(1) = ny(0) - (nodoH * mScala)
            ny(2) = y0 - hPix

        Else
            'calcolo delel subordinate
            For i As Integer = 0 To 2
                ' SpessEfX and SpessEfY must hold offsets from the origin, not single thicknesses,
                ' for indices 0 to 2.
                nx(i) = x0 + (mPonte.SpessEfX(i) * mScala)
                ny(i) = y0 - (mPonte.SpessEfY(i) * mScala)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the point falls outside the stepped section. Each horizontal band between
    ''' ny values allows a different right limit: nx(2) under the top edge, nx(1) across the nodal
    ''' block, nx(0) along the lower wall.
    ''' </summary>
    Protected Overrides Function VerBordo(ByVal x As Single, ByVal y As Single) As Boolean
        Dim res As Boolean = False
        Select Case y
            ' Pixel y values above the top edge, and any y outside 0 to y0, count as outside.
            Case 0 To ny(2) 'lato esterno parete c 
                res = True
            Case ny(2) To ny(1) 'estremo laterale parete B
                If x < x0 Or x > nx(2) Then
                    res = True
                Else
                    res = False
                End If
            Case ny(1) To ny(0) 'estremo laterale nodale
                If x < x0 Or x > nx(1) Then
                    res = True
                Else
                    res = False
                End If
            Case ny(0) To y0 'estremo laterale parete inferiore
                If x < x0 Or x > nx(0) Then
                    res = True
                Else
                    res = False
                End If
            Case Else
                res = True
        End Select
        Return res
    End Function

    Public Sub New(ByRef po As ClsPonte)

        ' All geometry comes from the shared ClsPonte passed to the base class.
        MyBase.New(po)
    End Sub

    Protected Overrides Sub ScriviNumStrutt(ByRef g As System.Drawing.Graphics)
        Dim xs, ys As Single
        Dim fontnum As New Font("Microsoft sans serif", 20, FontStyle.Bold)
        Dim brush As Brush = Brushes.Black
        For i = 0 To 1
            brush = Brushes.Black
            Select Case i
                Case 0
                    ' Structure label 1 sits under the lower wall, centred on its thickness. Label
                    ' 2 sits right of the upper wall, centred between ny(1) and ny(2); the fixed
                    ' offsets roughly centre the 20 pt digits.
                    xs = (x0 + nx(0)) / 2 - 10
                    ys = y0
                Case 1
                    xs = x0 + wPix
                    ys = (ny(1) + ny(2)) / 2 - 20

            End Select
            g.DrawString((i + 1).ToString, fontnum, brush, xs, ys)
        Next
        fontnum.Dispose()
    End Sub
End Class
