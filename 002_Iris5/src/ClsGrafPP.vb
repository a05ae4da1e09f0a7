''' <summary>
''' Elaborazione di figure (sezioni trasversali di ponti a piu untere con paramento appoggiato permanente
''' </summary>
Public Class ClsGrafPP
    Inherits ClsGraf
    ''' <summary>
    ''' Writes the two structure numbers in 20-point bold. "1" is centred over the span from x0 to
    ''' nx(0), 30 pixels above the top edge. "2" sits just right of the drawing, halfway between
    ''' ny(0) and ny(1). Both positions read the node arrays that CalcDim fills.
    ''' </summary>
    Protected Overrides Sub ScriviNumStrutt(ByRef g As Graphics)
        Dim col As Brush = Brushes.Black
        Dim fo As New Font("Microsoft sans serif", 20, FontStyle.Bold)
        Dim x, y As Single
        For i As Integer = 0 To 1
            col = Brushes.Black
            Select Case i
                Case 0
                    x = (Me.x0 + nx(0)) / 2 - 10
                    y = Me.y0 - Me.hPix - 30
                Case 1
                    x = Me.x0 + Me.wPix
                    y = (Me.ny(0) + Me.ny(1)) / 2 - 20

            End Select
            g.DrawString((i + 1).ToString, fo, col, x, y)
        Next
    End Sub
    ''' <summary>
    ''' Traces the two boundaries, each blue when its Bint entry is 0 and red otherwise. The wall
    ''' runs down x0 from the top to ny(0), then right to the right edge. The slab runs down nx(0)
    ''' to ny(1), then right. The orange segments join them along the top edge and down the right
    ''' edge between ny(1) and ny(0), closing the outline.
    ''' </summary>
    Protected Overrides Sub DisegnaEstInt(ByRef g As Graphics)
        Dim pBint As New Pen(Color.Red, 2)
        Dim pEst As New Pen(Color.Blue, 2)
        Dim col As Pen
        Dim x1, y1, x2, y2 As Single
        'PARATIE
        If mPonte.cli.Bint(0) = 0 Then
            col = pEst
        Else
            col = pBint
        End If
        x1 = Me.x0 : x2 = x1 : y1 = Me.y0 - hPix : y2 = Me.ny(0)
        g.DrawLine(col, x1, y1, x2, y2)
        x1 = Me.x0 : x2 = Me.x0 + Me.wPix : y1 = Me.ny(0) : y2 = y1
        g.DrawLine(col, x1, y1, x2, y2)
        'SOLETTA
        If mPonte.cli.Bint(1) = 0 Then
            col = pEst
        Else
            col = pBint
        End If
        x1 = Me.nx(0) : x2 = x1 : y1 = Me.y0 - hPix : y2 = Me.ny(1)
        g.DrawLine(col, x1, y1, x2, y2)
        x1 = Me.nx(0) : x2 = Me.x0 + Me.wPix : y2 = Me.ny(1) : y1 = y2
        g.DrawLine(col, x1, y1, x2, y2)
        'COLLEGAMENTO
        Dim pColl As New Pen(Color.Orange, 2)
        x1 = Me.x0 : x2 = Me.nx(0) : y1 = Me.y0 - hPix : y2 = y1
        g.DrawLine(pColl, x1, y1, x2, y2)
        x1 = Me.x0 + Me.wPix : x2 = x1 : y1 = Me.ny(1) : y2 = Me.ny(0)
        g.DrawLine(pColl, x1, y1, x2, y2)
    End Sub
    ''' <summary>
    ''' Draws flow lines only on boundaries whose Bint entry is above zero. Each boundary is walked
    ''' as a chain of DisegnaLinee calls, each taking a pixel length, a start point and a direction
    ''' code. The segments follow the same paths that DisegnaBordi strokes.
    ''' </summary>
    Protected Overrides Sub DisegnaLineeFlusso(ByRef g As System.Drawing.Graphics)
        Dim len As Double
        Dim x, y As Single
        ' Slab boundary: first the face at nx(0) spanning ny(1) - ny(2) pixels with code -2, then
        ' the run along ny(1) over nx(2) - nx(0) pixels with code 1.
        If mPonte.cli.Bint(1) > 0 Then
            x = Me.nx(0)
            y = Me.ny(1)
            len = Me.ny(1) - Me.ny(2)
            Me.DisegnaLinee(len, x, y, -2, g)
            len = Me.nx(2) - Me.nx(0)
            Me.DisegnaLinee(len, x, y, 1, g)
        End If
        If mPonte.cli.Bint(0) > 0 Then
            x = Me.x0
            ' Starts one pixel above y0, the same start point DisegnaBordi uses for this boundary.
            y = Me.y0 - 1
            len = Me.hPix
            Me.DisegnaLinee(len, x, y, -2, g)
            ' When ny(0) equals y0 there is no step at the bottom, so one run covers the whole
            ' width. Otherwise the path goes along the bottom to nx(1), covers the step between
            ' ny(0) and y0 with code 2, then continues along ny(0) to nx(2).
            If Me.ny(0) = Me.y0 Then
                len = Me.wPix
                Me.DisegnaLinee(len, x, y, 1, g)
            Else
                len = Me.nx(1) - Me.x0
                Me.DisegnaLinee(len, x, y, 1, g)
                x = Me.nx(1)
                y = Me.ny(0)
                len = Me.y0 - Me.ny(0)
                Me.DisegnaLinee(len, x, y, 2, g)
                len = Me.nx(2) - Me.nx(1)
                Me.DisegnaLinee(len, x, y, 1, g)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills the material grid after the base drawing, top to bottom in four bands: the wall's top
    ''' band of height ParInf.Lungh split into the wall layer widths, then Madd1 added rows, then
    ''' the M slab rows, then the Madd added rows; CompletaGraf runs last. Each cell is one
    ''' DisegnaMat rectangle with its own SolidBrush, disposed right after. Row heights come from
    ''' column 0 of nodo.mat and the extra column widths from row 0, so those cells carry the size
    ''' of their whole row or column.
    ''' </summary>
    Public Overrides Sub DisegnaPonteMat(ByVal dimX As Integer, ByVal dimY As Integer, ByVal bCol As Byte, Optional ByRef g As System.Drawing.Graphics = Nothing)
        MyBase.DisegnaPonteMat(dimX, dimY, bCol, g)
        Dim x1, x2, y1, y2 As Single
        Dim br As Brush
        ''coordinate dx top del paramento 
        y1 = Me.y0 - Me.hPix
        y2 = y1 + mPonte.ParInf.Lungh * Me.mScala
        x1 = Me.x0
        ' x1 advances by each layer's width, so cell s starts where cell s-1 ends. For example,
        ' with scale 100 and widths 0.2 and 0.3, the cells span x0..x0+20 and x0+20..x0+50.
        For s As Integer = 0 To mPonte.ParInf.materiali.Count - 1
            x2 = x1 + mPonte.ParInf.materiali(s).Spess * Me.mScala
            br = New SolidBrush(mPonte.ParInf.materiali(s).Colore)
            Me.DisegnaMat(g, bCol, br, x1, x2, y1, y2)
            br.Dispose()
            x1 = x2
        Next
        y1 = y2
        ' The top added rows are stored at the end of nodo.mat, after the M slab rows and Madd
        ' rows, and are drawn in reverse. With M = 3, Madd = 1 and Madd1 = 2, the first band drawn
        ' is row 5 and the second is row 4.
        For i As Integer = 0 To mPonte.nodo.Madd1 - 1
            y2 = y1 + Me.mScala * mPonte.nodo.mat(mPonte.nodo.M + mPonte.nodo.Madd + mPonte.nodo.Madd1 - 1 - i, 0).Spess
            x1 = Me.x0
            ''PARAMENTO INF
            For j As Integer = 0 To mPonte.nodo.N - 1
                x2 = x1 + Me.mScala * mPonte.ParInf.materiali(j).Spess
                br = New SolidBrush(mPonte.nodo.mat(mPonte.nodo.M + mPonte.nodo.Madd + mPonte.nodo.Madd1 - 1 - i, j).Colore)
                Me.DisegnaMat(g, bCol, br, x1, x2, y1, y2)
                br.Dispose()
                x1 = x2
            Next
            y1 = y2
        Next
        ''MATERIALI SOLETTA SX 
        For i As Integer = 0 To mPonte.nodo.M - 1
            ''EST 
            y2 = y1 + Me.mScala * mPonte.SolDx.materiali(i).Spess
            ' Slab row i takes its height from SolDx.materiali(i) and its colour in the wall
            ' columns from nodo.mat(i, j).
            x1 = Me.x0
            ''PARAMENTO INF
            For j As Integer = 0 To mPonte.nodo.N - 1
                x2 = x1 + Me.mScala * mPonte.ParInf.materiali(j).Spess
                br = New SolidBrush(mPonte.nodo.mat(i, j).Colore)
                Me.DisegnaMat(g, bCol, br, x1, x2, y1, y2)
                br.Dispose()
                x1 = x2
            Next
            ''BINT
            For j As Integer = 0 To mPonte.nodo.Nadd - 1
                x2 = x1 + Me.mScala * mPonte.nodo.mat(0, mPonte.nodo.N + j).Spess
                br = New SolidBrush(mPonte.nodo.mat(i, mPonte.nodo.N + j).Colore)
                Me.DisegnaMat(g, bCol, br, x1, x2, y1, y2)
                br.Dispose()
                x1 = x2
            Next
            ''MAT. CAP.
            x2 = Me.x0 + Me.wPix
            br = New SolidBrush(mPonte.SolDx.materiali(i).Colore)
            Me.DisegnaMat(g, bCol, br, x1, x2, y1, y2)
            br.Dispose()
            y1 = y2
        Next
        ''MAT. ADD X LETTO INT INF
        For i As Integer = 0 To mPonte.nodo.Madd - 1
            ' The bottom added rows are nodo.mat rows M to M+Madd-1 in natural order. They have no
            ' trailing slab cell, so they end after the Nadd columns.
            y2 = y1 + Me.mScala * mPonte.nodo.mat(mPonte.nodo.M + i, 0).Spess
            x1 = Me.x0
            ''PARAMENTO INF
            For j As Integer = 0 To mPonte.nodo.N - 1
                x2 = x1 + Me.mScala * mPonte.ParInf.materiali(j).Spess
                br = New SolidBrush(mPonte.nodo.mat(mPonte.nodo.M + i, j).Colore)
                Me.DisegnaMat(g, bCol, br, x1, x2, y1, y2)
                br.Dispose()
                x1 = x2
            Next
            ''MAT ADD 
            For j As Integer = 0 To mPonte.nodo.Nadd - 1
                x2 = x1 + Me.mScala * mPonte.nodo.mat(0, mPonte.nodo.N + j).Spess
                br = New SolidBrush(mPonte.nodo.mat(mPonte.nodo.M + i, mPonte.nodo.N + j).Colore)
                Me.DisegnaMat(g, bCol, br, x1, x2, y1, y2)
                br.Dispose()
                x1 = x2
            Next
            y1 = y2
        Next

        CompletaGraf(bCol, g)
    End Sub
    ''' <summary>
    ''' Draws a 3-pixel black rectangle around one cell directly onto img. It uses the same
    ''' numbering that PuntoToInd returns and ScriviNumeri prints: column label = index + 1, row
    ''' label = index. Either index negative, which is what PuntoToInd gives for a miss, does
    ''' nothing.
    ''' </summary>
    Public Overrides Sub EvidMat(ByVal indX As Integer, ByVal indY As Integer)
        ''metodo che evidenzia un solo materiale indicato in input
        If indX < 0 Or indY < 0 Then Exit Sub
        ''defnizione coordinate
        Dim g As Graphics
        Dim x1, x2, y1, y2 As Single
        g = Graphics.FromImage(img)
        ''colonne
        Select Case indX
            ' Wall columns: x1 is x0 plus the widths of the layers to the left. For example, indX
            ' = 2 with widths 0.2 and 0.3 at scale 100 gives x1 = x0 + 50.
            Case 0 To mPonte.ParInf.materiali.Count - 1
                Dim somy As Double = 0
                For i As Integer = 0 To indX - 1
                    somy = somy + mPonte.ParInf.materiali(i).Spess
                Next
                x1 = Me.x0 + somy * mScala
                x2 = x1 + mPonte.ParInf.materiali(indX).Spess * Me.mScala
            ' Extra columns start after the whole wall thickness ParInf.Spess. indX doubles as the
            ' nodo.mat column here, because this numbering continues straight after the N wall
            ' columns.
            Case mPonte.ParInf.materiali.Count To mPonte.ParInf.materiali.Count + mPonte.nodo.Nadd - 1
                ''parametni bint 
                Dim somy As Double = mPonte.ParInf.Spess
                For i As Integer = mPonte.nodo.N To indX - 1
                    somy = somy + mPonte.nodo.mat(0, i).Spess
                Next
                x1 = Me.x0 + somy * mScala
                x2 = x1 + mPonte.nodo.mat(0, indX).Spess * mScala
            ' The single index after the extra columns is the slab's own column, measured back
            ' from the right edge by SolDx.Lungh.
            Case mPonte.ParInf.materiali.Count + mPonte.nodo.Nadd
                ''sol dx
                x1 = Me.x0 + Me.wPix - mPonte.SolDx.Lungh * mScala
                x2 = Me.x0 + Me.wPix
        End Select
        ''righe
        Select Case indY
            Case 0
                ''primo materiale int inf
                y1 = Me.y0 - Me.hPix
                y2 = y1 + mPonte.ParInf.Lungh * mScala
            ' indY = k picks nodo.mat row M + Madd + Madd1 - k, the reverse order used when
            ' filling. The heights of the k - 1 rows above it are added under the top band of
            ' height ParInf.Lungh. For example, with Madd1 = 2 and indY = 2, row M+Madd+1 is
            ' summed and the height comes from row M+Madd.
            Case 1 To mPonte.nodo.Madd1
                ''mat aggiunti int inf
                Dim somy As Double = mPonte.ParInf.Lungh
                For j As Integer = 1 To indY - 1
                    somy = somy + mPonte.nodo.mat(mPonte.nodo.M + mPonte.nodo.Madd + mPonte.nodo.Madd1 - j, 0).Spess
                Next
                y1 = Me.y0 - Me.hPix + somy * Me.mScala
                y2 = y1 + mScala * mPonte.nodo.mat(mPonte.nodo.M + mPonte.nodo.Madd + mPonte.nodo.Madd1 - indY, 0).Spess
            ' Slab row indY - Madd1 - 1 is measured down from ny(1). For example, Madd1 = 2 and
            ' indY = 4 gives slab row 1, offset by the height of row 0.
            Case mPonte.nodo.Madd1 + 1 To mPonte.nodo.Madd1 + mPonte.nodo.M
                ''soletta sx
                Dim somy As Double = 0
                For j As Integer = 0 To indY - mPonte.nodo.Madd1 - 2
                    somy = somy + mPonte.SolDx.materiali(j).Spess
                Next
                y1 = ny(1) + mScala * somy
                y2 = y1 + mScala * mPonte.SolDx.materiali(indY - mPonte.nodo.Madd1 - 1).Spess
            ' Bottom added rows are measured from ny(0). indY - Madd1 - 1 equals M plus the row's
            ' position in that band, so it indexes nodo.mat directly.
            Case mPonte.nodo.Madd1 + mPonte.nodo.M + 1 To mPonte.nodo.Madd + mPonte.nodo.Madd1 + mPonte.nodo.M
                ''mat add impalcato int sup 
                Dim somy As Double = 0
                For j As Integer = 0 To indY - mPonte.nodo.Madd1 - mPonte.nodo.M - 2
                    somy = somy + mPonte.nodo.mat(mPonte.nodo.M + j, 0).Spess
                Next
                y1 = ny(0) + mScala * somy
                y2 = y1 + mScala * mPonte.nodo.mat(indY - mPonte.nodo.Madd1 - 1, 0).Spess
        End Select
        ''coordinate terminate
        Dim pen As New Pen(Color.Black, 3)
        g.DrawRectangle(pen, x1, y1, x2 - x1, y2 - y1)
        pen.Dispose()
        g.Dispose()
    End Sub
    ''' <summary>
    ''' Maps a clicked pixel to {column, row} in EvidMat's numbering, with -1 for a coordinate that
    ''' lands in no band. CoordGrafToFis gives physical coordinates. The y value is read as height
    ''' above the bottom, and SpessY(0), SpessY(1) and SpessY(2) bound the bottom added band, the
    ''' slab band and the top added band.
    ''' </summary>
    Public Overrides Function PuntoToInd(ByVal p As System.Drawing.Point) As Integer()
        ''metodo che ritorna la riga e la colonna del punto cliccato sullo schema dei ponti a pi' campate
        Dim co() As Double = CoordGrafToFis(p)
        Dim r, c As Integer
        r = -1
        c = -1
        ''indice colonna
        If co(0) >= 0 Then
            Dim sox As Double = co(0)
            ' Select Case takes the first matching range, so a value exactly on SpessX(0) counts
            ' as a wall column.
            Select Case sox
                Case 0 To mPonte.SpessX(0)
                    Dim somy As Double = mPonte.ParInf.materiali(0).Spess
                    c = 0
                    ' Walks the layer widths until their running sum reaches co(0). For example,
                    ' widths 0.2 and 0.3 with co(0) = 0.35 give c = 1, since 0.35 > 0.2 but not >
                    ' 0.5.
                    Do While co(0) > somy
                        c = c + 1
                        somy = somy + mPonte.ParInf.materiali(c).Spess
                    Loop
                ' Extra columns are counted from ParInf.materiali.Count and read from row 0 of
                ' nodo.mat, so c is already the nodo.mat column.
                Case mPonte.SpessX(0) To mPonte.SpessX(1)
                    ''soletta destra
                    Dim somy As Double = mPonte.ParInf.Spess + mPonte.nodo.mat(0, mPonte.nodo.N).Spess
                    c = mPonte.ParInf.materiali.Count
                    Do While co(0) > somy
                        c = c + 1
                        somy = somy + mPonte.nodo.mat(0, c).Spess
                    Loop
                ' Anything right of SpessX(1) is the slab's own column.
                Case Else
                    c = mPonte.ParInf.materiali.Count + mPonte.nodo.Nadd
            End Select
        End If
        ''indice riga
        '' riferimento al paramento: ELEMENTI AGGIUNTI
        '' SOLETTA DESTRA  --> ELEMENTI AGGIUNTI INTRADOSSO
        '' PIATTABANDA SUP
        Dim sol As ClsNodo = mPonte.nodo
        If co(1) >= 0 Then
            Dim soy As Double = co(1)
            Select Case soy
                ' Bottom band: r starts at the lowest row, M+Madd-1, and moves up one row per
                ' height passed. Adding Madd1 + 1 turns the nodo.mat row into the row number; for
                ' example, M = 3, Madd1 = 2 and r = 3 gives 6.
                Case 0 To mPonte.SpessY(0)
                    '' SOLO AGGIUNTI
                    Dim somy As Double = sol.mat(sol.M + sol.Madd - 1, 0).Spess
                    r = sol.M + sol.Madd - 1
                    Do While co(1) > somy
                        r = r - 1
                        somy = somy + sol.mat(r, 0).Spess
                    Loop
                    r = r + (sol.Madd1 + 1)
                ' Slab band: the same climb over SolDx heights, starting at the slab's bottom
                ' layer M-1 and offset by the band's base SpessY(0).
                Case mPonte.SpessY(0) To mPonte.SpessY(1)
                    ''SOLETTA DESTRA
                    Dim somy As Double = mPonte.SpessY(0) + mPonte.SolDx.materiali(sol.M - 1).Spess
                    r = sol.M - 1
                    Do While co(1) > somy
                        r = r - 1
                        somy = somy + mPonte.SolDx.materiali(r).Spess
                    Loop
                    r = r + (sol.Madd1 + 1)
                ' Top added band: r counts down from Madd1, which is row M+Madd, the lowest of
                ' these rows because they are drawn reversed. The height added at each step is
                ' that of row M+Madd+Madd1-r, matching EvidMat's indexing.
                Case mPonte.SpessY(1) To mPonte.SpessY(2)
                    ''PIATTABANDA
                    Dim somy As Double = mPonte.SpessY(1) + mPonte.nodo.mat(sol.M + sol.Madd, 0).Spess
                    r = sol.Madd1
                    Do While co(1) > somy
                        r = r - 1
                        somy = somy + sol.mat(sol.M + sol.Madd + sol.Madd1 - r, 0).Spess
                    Loop
                Case Else
            End Select
        End If
        sol = Nothing
        Return New Integer() {c, r}
    End Function
    ''' <summary>
    ''' Labels every row and column with the numbers EvidMat and PuntoToInd use. Row labels go near
    ''' the right edge, band by band, with slab rows and bottom rows each stepped 10 pixels further
    ''' left, which spreads adjacent labels apart. Column labels go along the top: the extra columns
    ''' first at one height, then the wall layers, each 10 pixels lower. Finally the structure and
    ''' side numbers are added.
    ''' </summary>
    Protected Overrides Sub ScriviNumeri(ByRef g As System.Drawing.Graphics)
        Dim fo As New Font("Microsoft sans serif", 8)
        ''soletta destra
        Dim x, y As Single
        x = Me.x0 + Me.wPix - 10
        ' y is carried through the three row loops in drawing order, so each band's labels
        ' continue where the previous band ended.
        y = Me.y0 - Me.hPix + mPonte.ParInf.Lungh * mScala
        For i As Integer = 0 To mPonte.nodo.Madd1 - 1
            Dim yy As Single = y + mPonte.nodo.mat(mPonte.nodo.M + mPonte.nodo.Madd + mPonte.nodo.Madd1 - 1 - i, 0).Spess * Me.mScala
            ' (y + yy) / 2 - fo.Size places the text just above the row's mid-height; fo.Size is
            ' in points but is used here as a pixel offset.
            g.DrawString((i + 1).ToString, fo, Brushes.Black, x, (y + yy) / 2 - fo.Size)
            y = yy
        Next
        x = Me.x0 + Me.wPix - 10
        For i As Integer = 0 To mPonte.SolDx.materiali.Count - 1
            Dim yy As Single = y + mPonte.SolDx.materiali(i).Spess * Me.mScala
            x = x - 10
            g.DrawString((i + mPonte.nodo.Madd1 + 1).ToString, fo, Brushes.Black, x, (y + yy) / 2 - fo.Size)
            y = yy
        Next
        x = Me.x0 + Me.wPix - 10
        For i As Integer = 0 To mPonte.nodo.Madd - 1
            Dim yy As Single = y + mPonte.nodo.mat(mPonte.nodo.M + i, 0).Spess * Me.mScala
            x = x - 10
            g.DrawString((mPonte.nodo.Madd1 + mPonte.nodo.M + i + 1).ToString, fo, Brushes.Black, x, (y + yy) / 2 - fo.Size)
            y = yy
        Next
        ' y is reset because the row loops left it at the bottom; column labels start 10 pixels
        ' below the top edge.
        y = Me.y0 - Me.hPix + 10
        x = Me.x0 + Me.mPonte.ParInf.Spess * Me.mScala
        For i As Integer = 0 To mPonte.nodo.Nadd - 1
            Dim xx As Single = x + mPonte.nodo.mat(0, mPonte.nodo.N + i).Spess * Me.mScala
            g.DrawString((mPonte.nodo.N + 1 + i).ToString, fo, Brushes.Black, (x + xx) / 2 - fo.Size / 2, y)
            x = xx
        Next

        x = Me.x0
        For i As Integer = 0 To mPonte.ParInf.materiali.Count - 1
            Dim xx As Single = x + mPonte.ParInf.materiali(i).Spess * Me.mScala
            ' Wall labels start at top + 20, since y already holds top + 10, and each one steps
            ' another 10 pixels down.
            y = y + 10
            g.DrawString((i + 1).ToString, fo, Brushes.Black, (x + xx) / 2 - fo.Size / 2, y)
            x = xx
        Next
        'lettere strutture a sx
        ScriviNumStrutt(g)
        'numeri appoggi
        ScriviNumAmb(g, 20)

    End Sub
    ''' <summary>
    ''' Strokes the two boundaries in the colour DefColPenna gives for each Bint value. The paths
    ''' match DisegnaLineeFlusso segment for segment, and ScriviAB then letters the ends.
    ''' </summary>
    Protected Overrides Sub DisegnaBordi(ByRef g As System.Drawing.Graphics)
        Dim pen As Pen
        Dim x, y, l As Single
        ''BINT
        Dim R, Gr, B As Integer
        pen = DefColPenna(mPonte.cli.Bint(0), R, Gr, B)
        x = Me.x0
        y = Me.y0 - 1
        l = Me.hPix
        g.DrawLine(pen, x, y - l, x, y)
        If Me.ny(0) = Me.y0 Then
            l = Me.wPix
            g.DrawLine(pen, x + l, y, x, y)
        Else
            l = Me.nx(1) - Me.x0
            g.DrawLine(pen, x + l, y, x, y)
            x = Me.nx(1) : y = Me.ny(0)
            l = Me.y0 - Me.ny(0)
            g.DrawLine(pen, x, y, x, y + l)
            l = Me.nx(2) - Me.nx(1)
            g.DrawLine(pen, x + l, y, x, y)
        End If
        ''SOLETTA
        pen = DefColPenna(mPonte.cli.Bint(1), R, Gr, B)
        x = Me.nx(0)
        y = Me.ny(1)
        l = Me.ny(1) - Me.ny(2)
        g.DrawLine(pen, x, y - l, x, y)
        l = Me.nx(2) - Me.nx(0)
        g.DrawLine(pen, x + l, y, x, y)
        ScriviAB(g)
    End Sub
    ''' <summary>
    ''' Letters each boundary "A" near its right end, just above ny(0) or ny(1), and "B" at the top
    ''' of its vertical face at x0 or nx(0). The colour comes from DefColBrush for that boundary's
    ''' Bint value.
    ''' </summary>
    Protected Overrides Sub ScriviAB(ByRef g As System.Drawing.Graphics)
        Dim x, y As Single
        Dim ft As New Font("Microsoft sans serif", 10, FontStyle.Bold)
        Dim br As Brush = Brushes.Black
        Dim R, Gr, B As Integer
        For i As Integer = 0 To 1
            br = DefColBrush(mPonte.cli.Bint(i), R, Gr, B)
            Select Case i
                Case 0
                    ''PARETE
                    x = Me.x0 + Me.wPix - ft.Size - 5
                    y = Me.ny(0) - ft.Size - 5
                    g.DrawString("A", ft, br, x, y)
                    x = Me.x0
                    y = Me.y0 - Me.hPix
                    g.DrawString("B", ft, br, x, y)
                Case 1
                    ''SOLDX
                    x = Me.x0 + Me.wPix - ft.Size - 5
                    y = Me.ny(1) - ft.Size - 5
                    g.DrawString("A", ft, br, x, y)
                    x = Me.nx(0)
                    y = Me.y0 - Me.hPix
                    g.DrawString("B", ft, br, x, y)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Writes "1" left of the wall, halfway up, and "2" past the wall thickness plus half a unit,
    ''' at the same height. The colour encodes Bint: 0 blue, 1 green, 2 red, any other value black.
    ''' </summary>
    Protected Overrides Sub ScriviNumAmb(ByRef g As System.Drawing.Graphics, ByVal AltFont As Integer)
        Dim ft As New Font("Microsoft sans serif", AltFont, FontStyle.Bold)
        Dim col As Brush = Brushes.Black
        Dim x, y As Single
        ''LATO A
        y = Me.y0 - (Me.hPix / 2 + ft.Size)
        x = Me.x0 - 40
        Select Case Me.mPonte.cli.Bint(0)
            ''VERIFICA ATTIVA O MENO
            Case 0
                col = Brushes.Blue
            Case 1
                col = Brushes.Green
            Case 2
                col = Brushes.Red
        End Select
        g.DrawString("1", ft, col, x, y)
        ''LATO B
        x = Me.x0 + mScala * (mPonte.ParInf.Spess + 0.5) + ft.Size
        col = Brushes.Black

        Select Case Me.mPonte.cli.Bint(1)
            ''VERIFICA ATTIVA O MENO
            Case 0
                col = Brushes.Blue
            Case 1
                col = Brushes.Green
            Case 2
                col = Brushes.Red
        End Select
        g.DrawString("2", ft, col, x, y)
    End Sub
    ''' <summary>
    ''' Fills nx (3 entries) and ny (4 entries) from the cumulative thicknesses. x grows rightward
    ''' from x0, while y is subtracted from y0 so that thickness rises up the screen. For example,
    ''' y0 = 400, scale 100 and SpessY(0) = 0.5 give ny(0) = 350. ReDim without Preserve zeroes both
    ''' arrays first.
    ''' </summary>
    Protected Overrides Sub CalcDim(ByVal bDef As Byte)
        ReDim nx(2), ny(3)
        Dim i As Integer
        ''bDef = 1 DEFINITIVA
        If bDef = 1 Then
            For i = 0 To 2
                nx(i) = x0 + Me.mScala * mPonte.SpessX(i)
                ny(i) = y0 - Me.mScala * mPonte.SpessY(i)
            Next
            ' Only this branch sets ny(3) to the top edge; in the other branch it stays 0.
            ny(3) = y0 - hPix
            Exit Sub
        End If
        ''bDef=0 ELEMENTI AGGIUNTI
        For i = 0 To 2
            nx(i) = x0 + Me.mScala * mPonte.SpessEfX(i)
            ny(i) = y0 - Me.mScala * mPonte.SpessEfY(i)
        Next
        ny(1) += 1
    End Sub
    ''' <summary>
    ''' Returns True when (x, y) is outside the stepped outline. That means above ny(3); or between
    ''' ny(3) and ny(1) and outside x0..nx(0); or between ny(1) and ny(0) and outside x0..nx(2); or
    ''' between ny(0) and y0 and outside x0..nx(1); or any other y. Select Case takes the first
    ''' match, so a y on a shared bound uses the upper band. The bands expect ny(3) ≤ ny(1) ≤ ny(0)
    ''' ≤ y0, since a reversed range matches nothing.
    ''' </summary>
    Protected Overrides Function VerBordo(ByVal x As Single, ByVal y As Single) As Boolean
        Dim esito As Boolean = False
        Select Case y
            Case 0 To Me.ny(3)
                esito = True
            Case Me.ny(3) To Me.ny(1)
                If x < Me.x0 Or x > Me.nx(0) Then
                    esito = True
                Else
                    esito = False
                End If
            Case Me.ny(1) To Me.ny(0)
                If x < Me.x0 Or x > Me.nx(2) Then
                    esito = True
                Else
                    esito = False
                End If
            Case Me.ny(0) To Me.y0
                If x < Me.x0 Or x > Me.nx(1) Then
                    esito = True
                Else
                    esito = False
                End If
            Case Else
                Return True
        End Select
        Return esito
    End Function
    Public Sub New(ByRef po As ClsPonte)
        MyBase.New(po)
    End Sub
End Class
