' Draws one cross-section layout of layered materials and maps between screen points and cells of
' its material grid. CalcDim first fills nx (11 entries) and ny (9 entries) with pixel positions,
' built either from the Spess and Lungh values scaled by mScala or from mPonte.SpessEfX/SpessEfY.
' The drawing overrides all read those arrays, so they rely on CalcDim having run with the current
' scale. DisegnaPonteMat paints the cells bottom-up and ends with CompletaGraf; ScriviNumeri
' chains into ScriviNumStrutt and ScriviNumAmb; DisegnaBordi ends with ScriviAB. The three entries
' of mPonte.cli.Bint choose colours and which outlines and split lines appear, while EvidMat and
' PuntoToInd share one index scheme for the cells.
Imports it.zenvozo.base
''' <summary>
''' Cells live in mPonte.nodo.mat: columns 0..N-1 take their widths from ParInf materials, then
''' N..N+Nadd-1 and N+Nadd..N+Nadd+Nadd1-1 follow. Rows 0..M-1 pair with SolDx materials, then come
''' Madd and Madd1 rows. Row 0 supplies column widths and column 0 supplies row heights.
''' </summary>
Public Class ClsGrafB
    Inherits ClsGraf

#Region "Overrides"
    ''' <summary>
    ''' Writes 20pt bold labels 1, 2 and 3 in black. Label 1 is centred between nx(5) and nx(6) at
    ''' y0. Label 2 sits at x0+Wpix, half of Hpix up, moved 20 higher. Label 3 is centred like 1 but
    ''' 30 above y0-Hpix. The -10 moves each label left of the centre.
    ''' </summary>
    Protected Overrides Sub ScriviNumStrutt(ByRef g As Graphics)
        Dim br As Brush = Brushes.Black
        'setto il carattere da usare per le scritte
        Dim fo As New Font("Microsoft sans serif", 20, FontStyle.Bold)
        Dim indStrutt As Integer, x1, y1 As Single

        For indStrutt = 0 To 2
            br = Brushes.Black
            Select Case indStrutt
                Case 0
                    x1 = (nx(5) + nx(6)) / 2 - 10
                    y1 = y0
                Case 1
                    x1 = x0 + Wpix
                    y1 = y0 - Hpix / 2 - 20
                Case 2
                    x1 = (nx(5) + nx(6)) / 2 - 10
                    y1 = y0 - Hpix - 30
            End Select


            g.DrawString((indStrutt + 1).ToString, fo, br, x1, y1)
        Next
        ' Only the font is created here; the brush is a shared system brush and is not disposed.
        fo.Dispose()
    End Sub
    ''' <summary>
    ''' For each Bint entry of at least 1, passes DisegnaLinee the same start points and lengths
    ''' that DisegnaBordi uses for its outline segments of that entry. Each call gets a length, the
    ''' current x,y and a code of 2, -2, 1 or -1. Horizontal calls reuse the x,y of the vertical
    ''' call before them, as DisegnaBordi does.
    ''' </summary>
    Protected Overrides Sub DisegnaLineeFlusso(ByRef g As Graphics)
        'qui sto disegnando le linee che indicano la direzione del flusso dei dati in ingresso
        Dim dL As Double, x, y As Single
        ' Bint values 1 and 2 both pass; 0 or negative values skip this outline.
        If mPonte.cli.Bint(0) >= 1 Then
            'setto il punto di partenza
            x = nx(2)
            y = ny(1) - 1
            dL = y0 - ny(1)
            DisegnaLinee(dL, x, y, 2, g)
            dL = nx(2) - nx(1)
            DisegnaLinee(dL, x, y, -1, g)
            x = nx(1)
            y = ny(3) - 1
            dL = ny(1) - ny(3)
            DisegnaLinee(dL, x, y, 2, g)
            dL = nx(1) - nx(0)
            DisegnaLinee(dL, x, y, -1, g)
            x = nx(0)
            y = ny(4) - 1
            dL = ny(3) - ny(4)
            DisegnaLinee(dL, x, y, 2, g)
            dL = nx(0) - x0
            DisegnaLinee(dL, x, y, -1, g)

            ' Second half of the first outline, stepping up from ny(4) to ny(8) while moving right
            ' through nx(3), nx(4) and nx(5). When CalcDim ran with bDef = 1, nx(3) and nx(4)
            ' equal x0, so the horizontal lengths here are zero.
            x = x0
            y = ny(4)
            dL = ny(4) - ny(5)
            DisegnaLinee(dL, x, y, -2, g)
            x = nx(3)
            y = ny(5)
            dL = nx(3) - x0
            DisegnaLinee(dL, x, y, -1, g)
            dL = ny(5) - ny(6)
            DisegnaLinee(dL, x, y, -2, g)
            x = nx(4)
            y = ny(6)
            dL = nx(4) - nx(3)
            DisegnaLinee(dL, x, y, -1, g)
            dL = ny(6) - ny(7)
            DisegnaLinee(dL, x, y, -2, g)
            x = nx(5)
            y = ny(7)
            dL = nx(5) - nx(4)
            DisegnaLinee(dL, x, y, -1, g)
            dL = ny(7) - ny(8)
            DisegnaLinee(dL, x, y, -2, g)

        End If


        ' Outline for Bint(1), starting at nx(7) and stepping right to nx(9) and then nx(10).
        If mPonte.cli.Bint(1) >= 1 Then
            'setto il punto di partenza
            x = nx(7)
            y = ny(2) - 1
            dL = y0 - ny(2)
            DisegnaLinee(dL, x, y, 2, g)
            dL = nx(9) - nx(7)
            DisegnaLinee(dL, x, y, 1, g)
            x = nx(9)
            y = ny(3) - 1
            ' Spans two vertical gaps at once. For example, ny(0)=500, ny(1)=490, ny(2)=480 and
            ' ny(3)=400 give 10+80 = 90. With bDef = 1, ny(0)=ny(1)=ny(2), so only ny(2)-ny(3)
            ' remains.
            dL = ny(0) - ny(1) + ny(2) - ny(3)
            DisegnaLinee(dL, x, y, 2, g)
            dL = nx(10) - nx(9)
            DisegnaLinee(dL, x, y, 1, g)
        End If
        ' Outline for Bint(2): a vertical from ny(6) up to ny(8) at nx(8), then a horizontal to
        ' nx(10).
        If mPonte.cli.Bint(2) >= 1 Then
            'setto il punto di partenza
            x = nx(8)
            y = ny(6)
            dL = ny(6) - ny(8)
            DisegnaLinee(dL, x, y, -2, g)
            dL = nx(10) - nx(8)
            DisegnaLinee(dL, x, y, 1, g)
        End If

    End Sub
    ''' <summary>
    ''' Calls the base first, then fills one rectangle per material from the bottom upward. The
    ''' order is the ParInf slab, the Madd rows, the M rows with their SolDx tail, the Madd1 rows,
    ''' and finally the ParSup slab. Each rectangle's top becomes the next row's bottom through y2 =
    ''' y1.
    ''' </summary>
    Public Overrides Sub DisegnaPonteMat(ByVal dimX As Integer, ByVal dimY As Integer, ByVal bCol As Byte, Optional ByRef g As Graphics = Nothing)
        'qui disegno la struttura
        MyBase.DisegnaPonteMat(dimX, dimY, bCol, g)
        Dim x1, x2, y1, y2 As Single
        Dim br As SolidBrush
        Dim i, j As Integer
        'posizione del bordo inferiore
        y1 = ny(0)
        y2 = y0
        'prima scrivo il solaio inferiore che è già impostato
        x1 = nx(5)
        ' The ParInf materials are laid left to right from nx(5), each Spess*mScala wide.
        For i = 0 To mPonte.ParInf.materiali.Count - 1
            x2 = x1 + mPonte.ParInf.materiali(i).Spess * mScala
            br = New SolidBrush(mPonte.ParInf.materiali(i).Colore)
            DisegnaMat(g, bCol, br, x1, x2, y1, y2)
            br.Dispose()
            x1 = x2
        Next
        ' Qua disegno i pilastri della struttura e i materiali del front
        Dim n As ClsNodo
        n = mPonte.nodo
        ' The bottom row of cells starts on the top edge of the slab.
        y2 = y1
        For j = n.Madd - 1 To 0 Step -1
            ' j runs downward, so row M+Madd-1 is drawn lowest and row M highest among the Madd
            ' rows.
            y1 = y2 - n.mat(n.M + j, 0).Spess * mScala
            x1 = x0
            For i = n.Nadd1 - 1 To 0 Step -1
                x2 = x1 + n.mat(0, n.N + n.Nadd + i).Spess * mScala
                br = New SolidBrush(n.mat(n.M + j, n.N + n.Nadd + i).Colore)
                DisegnaMat(g, bCol, br, x1, x2, y1, y2)
                br.Dispose()
                x1 = x2
            Next
            For i = 0 To n.N - 1
                ' The middle columns take their widths from ParInf materials rather than from
                ' mat(0,i), so they line up with the bottom slab drawn above.
                x2 = x1 + mPonte.ParInf.materiali(i).Spess * mScala
                br = New SolidBrush(n.mat(n.M + j, i).Colore)
                DisegnaMat(g, bCol, br, x1, x2, y1, y2)
                br.Dispose()
                x1 = x2
            Next
            For i = 0 To n.Nadd - 1
                x2 = x1 + n.mat(0, n.N + i).Spess * mScala
                br = New SolidBrush(n.mat(n.M + j, n.N + i).Colore)
                DisegnaMat(g, bCol, br, x1, x2, y1, y2)
                br.Dispose()
                x1 = x2
            Next
            y2 = y1
        Next
        For j = n.M - 1 To 0 Step -1

            ' Row heights come from SolDx.materiali(j), so SolDx needs at least M materials.
            ' Because j counts down, row 0 ends up topmost.
            y1 = y2 - mPonte.SolDx.materiali(j).Spess * mScala
            x1 = x0
            'disegno il front
            For i = n.Nadd1 - 1 To 0 Step -1
                x2 = x1 + n.mat(0, n.N + n.Nadd + i).Spess * mScala
                br = New SolidBrush(n.mat(j, n.N + n.Nadd + i).Colore)
                DisegnaMat(g, bCol, br, x1, x2, y1, y2)
                br.Dispose()
                x1 = x2
            Next
            'disegno il lato orizzontale
            For i = 0 To n.N - 1
                x2 = x1 + mPonte.ParInf.materiali(i).Spess * mScala
                br = New SolidBrush(n.mat(j, i).Colore)
                DisegnaMat(g, bCol, br, x1, x2, y1, y2)
                br.Dispose()
                x1 = x2
            Next
            For i = 0 To n.Nadd - 1
                x2 = x1 + n.mat(0, n.N + i).Spess * mScala
                br = New SolidBrush(n.mat(j, n.N + i).Colore)
                DisegnaMat(g, bCol, br, x1, x2, y1, y2)
                br.Dispose()
                x1 = x2
            Next
            'solaio superiore lato dx
            x2 = x0 + Wpix
            br = New SolidBrush(mPonte.SolDx.materiali(j).Colore)
            DisegnaMat(g, bCol, br, x1, x2, y1, y2)
            br.Dispose()
            y2 = y1

        Next
        'solaio superiore lato dell'add
        For j = 0 To n.Madd1 - 1
            y1 = y2 - n.mat(n.M + n.Madd + j, 0).Spess * mScala
            x1 = x0
            For i = n.Nadd1 - 1 To 0 Step -1
                x2 = x1 + n.mat(0, n.N + n.Nadd + i).Spess * mScala

                br = New SolidBrush(n.mat(n.M + n.Madd + j, n.N + n.Nadd + i).Colore)
                DisegnaMat(g, bCol, br, x1, x2, y1, y2)
                br.Dispose()
                x1 = x2
            Next
            ' This loop indexes ParInf.materiali with the column number, so it needs at least N
            ' entries.
            For i = 0 To n.N - 1

                x2 = x1 + mPonte.ParInf.materiali(i).Spess * mScala
                br = New SolidBrush(n.mat(n.M + n.Madd + j, i).Colore)
                DisegnaMat(g, bCol, br, x1, x2, y1, y2)
                br.Dispose()
                x1 = x2
            Next
            y2 = y1
        Next
        'solaio superiore
        y1 = y0 - Hpix
        x1 = nx(5)
        For i = 0 To mPonte.ParInf.materiali.Count - 1
            x2 = x1 + mPonte.ParInf.materiali(i).Spess * mScala
            br = New SolidBrush(mPonte.ParSup.materiali(i).Colore)
            DisegnaMat(g, bCol, br, x1, x2, y1, y2)
            br.Dispose()
            x1 = x2
        Next
        n = Nothing

        ' Runs after every fill, so anything it draws lands on top of the cells.
        CompletaGraf(bCol, g)

    End Sub
    ''' <summary>
    ''' Draws split lines in red (pen) and blue (penB) for six combinations of Bint values against
    ''' 2. Each combination's complement (for example &lt;2,&lt;2,2 against 2,2,&lt;2) draws the
    ''' same lines with the colours swapped. With all three below 2 or all equal to 2, only the
    ''' orange lines are drawn.
    ''' </summary>
    Protected Overrides Sub DisegnaEstInt(ByRef g As Graphics)
        'disegno delle linee indicanti gli estremi intermedi e le linee di separazione tra i diversi blocchi elementari

        Dim pen As New Pen(Drawing.Color.Red, 2)
        Dim penB As New Pen(Drawing.Color.Blue, 2)
        Dim x1, x2, y1, y2 As Single
        ' Only Bint(2) is 2: a blue L along nx(5) and ny(3), and a red L along nx(8) and ny(6),
        ' both reaching x0+Wpix.
        If mPonte.cli.Bint(0) < 2 And mPonte.cli.Bint(1) < 2 And mPonte.cli.Bint(2) = 2 Then
            x1 = nx(5)
            x2 = x1
            y1 = ny(3)
            y2 = y0 - Hpix
            g.DrawLine(penB, x1, y1, x2, y2)
            x1 = nx(5)
            x2 = x0 + Wpix
            y1 = ny(3)
            y2 = y1
            g.DrawLine(penB, x1, y1, x2, y2)

            x1 = nx(8)
            x2 = x1
            y1 = y0 - Hpix
            y2 = ny(6)
            g.DrawLine(pen, x1, y1, x2, y2)
            x1 = nx(8)
            x2 = x0 + Wpix
            y2 = ny(6)
            y1 = y2
            g.DrawLine(pen, x1, y1, x2, y2)

        End If
        ' Only Bint(1) is 2: a blue L at nx(5) from ny(6) down to y0 and along ny(6), and a red L
        ' at nx(7) from y0 to ny(3) and along ny(3).
        If mPonte.cli.Bint(0) < 2 And mPonte.cli.Bint(1) = 2 And mPonte.cli.Bint(2) < 2 Then
            x1 = nx(5)
            x2 = x1
            y1 = ny(6)
            y2 = y0
            g.DrawLine(penB, x1, y1, x2, y2)

            x1 = nx(5)
            x2 = x0 + Wpix
            y1 = ny(6)
            y2 = y1
            g.DrawLine(penB, x1, y1, x2, y2)

            x1 = nx(7)
            x2 = x1
            y1 = y0
            y2 = ny(3)
            g.DrawLine(pen, x1, y1, x2, y2)
            x1 = nx(7)
            x2 = x0 + Wpix
            y2 = ny(3)
            y1 = y2
            g.DrawLine(pen, x1, y1, x2, y2)

        End If

        ' Bint(1) and Bint(2) are both 2: a full-height blue vertical at nx(5), plus red partial
        ' verticals at nx(7) and nx(8), with no horizontals.
        If mPonte.cli.Bint(0) < 2 And mPonte.cli.Bint(1) = 2 And mPonte.cli.Bint(2) = 2 Then
            x1 = nx(5)
            x2 = x1
            y1 = y0
            y2 = y0 - Hpix
            g.DrawLine(penB, x1, y1, x2, y2)


            x1 = nx(7)
            x2 = x1
            y1 = y0
            y2 = ny(3)
            g.DrawLine(pen, x1, y1, x2, y2)


            x1 = nx(8)
            x2 = x1
            y1 = y0 - Hpix
            y2 = ny(6)
            g.DrawLine(pen, x1, y1, x2, y2)
        End If
        'se il bordo sx ha tutti i giunti aperti
        If mPonte.cli.Bint(0) = 2 And mPonte.cli.Bint(1) < 2 And mPonte.cli.Bint(2) < 2 Then
            ' Same three verticals as the block for Bint(1)=Bint(2)=2, with red and blue
            ' exchanged.
            x1 = nx(5)
            x2 = x1
            y1 = y0
            y2 = y0 - Hpix
            g.DrawLine(pen, x1, y1, x2, y2)

            x1 = nx(7)
            x2 = x1
            y1 = y0
            y2 = ny(3)
            g.DrawLine(penB, x1, y1, x2, y2)

            x1 = nx(8)
            x2 = x1
            y1 = y0 - Hpix
            y2 = ny(6)
            g.DrawLine(penB, x1, y1, x2, y2)
        End If
        ' Mirror of the Bint(1)-only case: the same lines at nx(5)/ny(6) and nx(7)/ny(3), with red
        ' and blue exchanged.
        If mPonte.cli.Bint(0) = 2 And mPonte.cli.Bint(1) < 2 And mPonte.cli.Bint(2) = 2 Then
            x1 = nx(5)
            x2 = x1
            y1 = ny(6)
            y2 = y0
            g.DrawLine(pen, x1, y1, x2, y2)

            x1 = nx(5)
            x2 = x0 + Wpix
            y1 = ny(6)
            y2 = y1
            g.DrawLine(pen, x1, y1, x2, y2)

            x1 = nx(7)
            x2 = x1
            y1 = y0
            y2 = ny(3)
            g.DrawLine(penB, x1, y1, x2, y2)

            x1 = nx(7)
            x2 = x0 + Wpix
            y2 = ny(3)
            y1 = y2
            g.DrawLine(penB, x1, y1, x2, y2)
        End If
        ' Mirror of the Bint(2)-only case: the same lines at nx(5)/ny(3) and nx(8)/ny(6), with red
        ' and blue exchanged.
        If mPonte.cli.Bint(0) = 2 And mPonte.cli.Bint(1) = 2 And mPonte.cli.Bint(2) < 2 Then
            x1 = nx(5)
            x2 = x1
            y1 = ny(3)
            y2 = y0 - Hpix
            g.DrawLine(pen, x1, y1, x2, y2)

            x1 = nx(5)
            x2 = x0 + Wpix
            y1 = ny(3)
            y2 = y1
            g.DrawLine(pen, x1, y1, x2, y2)

            x1 = nx(8)
            x2 = x1
            y1 = y0 - Hpix
            y2 = ny(6)
            g.DrawLine(penB, x1, y1, x2, y2)

            x1 = nx(8)
            x2 = x0 + Wpix
            y2 = ny(6)
            y1 = y2
            g.DrawLine(penB, x1, y1, x2, y2)
        End If


        'disegno le linee che taglieranno in due il bordo dx
        Dim penD As New Pen(Drawing.Color.Orange, 2)
        'estremo tra A e B del solaio sup
        x1 = nx(5)
        ' The three orange lines are drawn on every call regardless of Bint: along y0 from nx(5)
        ' to nx(7), along the top from nx(5) to nx(8), and down the right edge from ny(6) to
        ' ny(3).
        x2 = nx(7)
        y1 = y0
        y2 = y1
        g.DrawLine(penD, x1, y1, x2, y2)
        'estremo tra ultimo blocco del solaio sup e solaio dx
        x1 = nx(5)
        x2 = nx(8)
        y1 = y0 - Hpix
        y2 = y1
        g.DrawLine(penD, x1, y1, x2, y2)
        'estremo tra A e B del lato dx
        x1 = x0 + Wpix
        x2 = x1
        y1 = ny(6)
        y2 = ny(3)
        g.DrawLine(penD, x1, y1, x2, y2)
        pen.Dispose()
        penB.Dispose()
        penD.Dispose()

    End Sub
    ''' <summary>
    ''' Each label equals the cell index that EvidMat accepts and PuntoToInd returns. Row labels
    ''' equal indY directly, and column labels are indX+1. ind and n refer to the same mPonte.nodo
    ''' object.
    ''' </summary>
    Protected Overrides Sub ScriviNumeri(ByRef g As Graphics)
        'scrivo a lato delle strutture il numero progressivo dei diversi materiali componenti la parete
        'setto il carattere da usare per la scrittura

        Dim Fo As New Font("Microsoft sans serif", 8)

        Dim ind, n As ClsNodo
        n = mPonte.nodo
        Dim x1, x2, y1, y2 As Single
        Dim scrL As Double
        Dim i As Integer
        'scrivo l'indicativo del bordo sinistro
        ind = mPonte.nodo

        ' Row labels go 10 pixels inside the right edge. The first label starts below the top
        ' slab, offset here by ParInf.Lungh.
        x1 = x0 + Wpix - 10
        y2 = y0 - Hpix
        y1 = y2 + mPonte.ParInf.Lungh * mScala
        For i = 1 To ind.Madd1

            y2 = y1
            y1 = y2 + n.mat(n.M + ind.Madd + ind.Madd1 - i, 0).Spess * mScala
            ' Each label is centred on its strip, shifted up by the font size taken as pixels.
            g.DrawString(i.ToString, Fo, Brushes.Black, x1, (y2 + y1) / 2 - Fo.Size)
        Next
        'scrivo la stringa relativo alla griglia 
        y2 = y1 + mPonte.SolDx.Spess * mScala
        ' SolDx.Spess is skipped, then the Madd rows are labelled. Row M gets M+Madd1+1, and row
        ' M+i gets M+Madd1+1+i.
        y1 = y2 + n.mat(n.M, 0).Spess * mScala
        g.DrawString((n.M + ind.Madd1 + 1).ToString, Fo, Brushes.Black, x1, (y2 + y1) / 2 - Fo.Size)
        For i = 1 To ind.Madd - 1
            y2 = y1
            y1 = y2 + n.mat(n.M + i, 0).Spess * mScala
            g.DrawString((n.M + ind.Madd1 + 1 + i).ToString, Fo, Brushes.Black, x1, (y2 + y1) / 2 - Fo.Size)
        Next
        'scrivo il lato destro
        scrL = mPonte.ParInf.Lungh
        For i = 0 To ind.Madd1 - 1
            scrL += n.mat(n.M + ind.Madd + i, 0).Spess
        Next
        y2 = y0 - Hpix + scrL * mScala
        x1 = x0 + Wpix - 10
        ' The M rows are labelled i+Madd1+1. x1 drops 10 more pixels each time, so the labels step
        ' left: first at x0+Wpix-20, then -30, and so on.
        For i = 0 To n.M - 1

            y1 = y2 + mPonte.SolDx.materiali(i).Spess * mScala
            x1 -= 10
            g.DrawString((i + ind.Madd1 + 1).ToString, Fo, Brushes.Black, x1, (y2 + y1) / 2 - Fo.Size)
            y2 = y1
        Next

        ' Column labels along the bottom sit 10 above y0. Nadd1 columns are numbered 1..Nadd1 from
        ' the left, starting with matrix column N+Nadd+Nadd1-1.
        y2 = y0 - 10
        x1 = x0
        ' cambio la coordinata x1
        Dim xPrec As Single = x0
        For i = 1 To ind.Nadd1
            xPrec = x1
            x1 = x1 + n.mat(0, n.N + n.Nadd + n.Nadd1 - i).Spess * mScala
            g.DrawString(i.ToString, Fo, Brushes.Black, (xPrec + x1) / 2 - Fo.Size / 2, y2)
        Next
        xPrec = x1
        ' The ParInf width is skipped without a label before the Nadd columns, which are numbered
        ' N+Nadd1+1 onward.
        x1 = x1 + mPonte.ParInf.Spess * mScala
        For i = 0 To ind.Nadd - 1
            xPrec = x1
            x1 = x1 + n.mat(0, n.N + i).Spess * mScala
            g.DrawString((n.N + ind.Nadd1 + 1 + i).ToString, Fo, Brushes.Black, (xPrec + x1) / 2 - Fo.Size / 2, y2)
        Next

        'scrivo il bordo superiore
        x1 = nx(5)
        ' The N columns are labelled i+Nadd1+1. y2 is lowered by 10 before each draw, so the first
        ' label is at y0-20 and each later one 10 higher.
        y2 = y0 - 10
        For i = 0 To n.N - 1
            xPrec = x1
            x1 = x1 + mPonte.ParInf.materiali(i).Spess * mScala
            y2 -= 10
            g.DrawString((i + ind.Nadd1 + 1).ToString, Fo, Brushes.Black, (xPrec + x1) / 2 - Fo.Size / 2, y2)
        Next
        Fo.Dispose()

        ind = Nothing
        ' The structure and side labels follow the material numbers in the same call.
        ScriviNumStrutt(g)
        ScriviNumAmb(g, 20)
    End Sub
    ''' <summary>
    ''' Labels 1..3 are coloured by their Bint value: 0 blue, 1 green, 2 red. Any other value keeps
    ''' the brush of the previous iteration, which starts as black. AltFont sets the font size, and
    ''' positions are offset by multiples of that size.
    ''' </summary>
    Protected Overrides Sub ScriviNumAmb(ByRef g As Graphics, ByVal AltFont As Integer)
        Dim x1, y1 As Single
        Dim Fo As New Font("Microsoft sans serif", AltFont, FontStyle.Bold)
        Dim br As Brush = Brushes.Black

        Dim ind As Integer
        For ind = 0 To 2
            Dim Bint As Integer = mPonte.cli.Bint(ind)
            Select Case Bint
                Case 0
                    br = Brushes.Blue
                Case 1
                    br = Brushes.Green
                Case 2
                    br = Brushes.Red
            End Select

            Select Case ind
                Case 0
                    x1 = x0 - 2 * Fo.Size
                    y1 = y0 - (Hpix / 2 + Fo.Size)
                Case 1
                    ' Label 2 sits half a metre (in mScala units) past the ParInf thickness right
                    ' of nx(5), just above y0. Label 3 uses the same x near the top.
                    x1 = nx(5) + mScala * (mPonte.ParInf.Spess + 0.5F) + Fo.Size
                    y1 = y0 - mScala * 0.5F
                Case 2
                    x1 = nx(5) + mScala * (mPonte.ParInf.Spess + 0.5F) + Fo.Size
                    y1 = y0 - Hpix + mScala * 0.5F

            End Select
            g.DrawString((ind + 1).ToString, Fo, br, x1, y1)
        Next
        Fo.Dispose()
    End Sub
    ''' <summary>
    ''' Outlines the three boundaries, each with a pen that DefColPenna derives from its Bint entry.
    ''' The segments match those in DisegnaLineeFlusso, and ScriviAB runs last so the letters sit
    ''' over the lines.
    ''' </summary>
    Protected Overrides Sub DisegnaBordi(ByRef g As Graphics)
        Dim pen As Pen
        Dim x1, x2, y1, y2 As Single
        Dim nProp, nComp1, nComp2 As Integer
        pen = DefColPenna(mPonte.cli.Bint(0), nProp, nComp1, nComp2)

        x1 = nx(2)
        y1 = ny(1) - 1
        ' Here y2 is a length, not a coordinate: the line runs from ny(1)-1 down to y0-1.
        y2 = y0 - ny(1)
        g.DrawLine(pen, x1, y1, x1, y1 + y2)
        x2 = nx(2) - nx(1)
        g.DrawLine(pen, x1 - x2, y1, x1, y1)
        x1 = nx(1)
        y1 = ny(3) - 1
        y2 = ny(1) - ny(3)
        g.DrawLine(pen, x1, y1, x1, y1 + y2)
        x2 = nx(1) - nx(0)
        g.DrawLine(pen, x1 - x2, y1, x1, y1)
        x1 = nx(0)
        y1 = ny(4) - 1
        y2 = ny(3) - ny(4)
        g.DrawLine(pen, x1, y1, x1, y1 + y2)
        x2 = nx(0) - x0
        g.DrawLine(pen, x1 - x2, y1, x1, y1)

        x1 = x0
        y1 = ny(4)
        y2 = ny(4) - ny(5)
        g.DrawLine(pen, x1, y1 - y2, x1, y1)
        x1 = nx(3)
        y1 = ny(5)
        x2 = nx(3) - x0
        g.DrawLine(pen, x1 - x2, y1, x1, y1)
        y2 = ny(5) - ny(6)
        g.DrawLine(pen, x1, y1 - y2, x1, y1)
        x1 = nx(4)
        y1 = ny(6)
        x2 = nx(4) - nx(3)
        g.DrawLine(pen, x1 - x2, y1, x1, y1)
        y2 = ny(6) - ny(7)
        g.DrawLine(pen, x1, y1 - y2, x1, y1)
        x1 = nx(5)
        y1 = ny(7)
        x2 = nx(5) - nx(4)
        g.DrawLine(pen, x1 - x2, y1, x1, y1)
        y2 = ny(7) - ny(8)
        g.DrawLine(pen, x1, y1 - y2, x1, y1)

        ' disegno i bordi laterali della struttura
        pen = DefColPenna(mPonte.cli.Bint(1), nProp, nComp1, nComp2)
        x1 = nx(7)
        y1 = ny(2) - 1
        y2 = y0 - ny(2)
        g.DrawLine(pen, x1, y1, x1, y1 + y2)
        x2 = nx(9) - nx(7)
        ' For the Bint(1) and Bint(2) outlines the horizontals run rightward, from x1+x2 back to
        ' x1.
        g.DrawLine(pen, x1 + x2, y1, x1, y1)
        x1 = nx(9)
        y1 = ny(3) - 1
        y2 = ny(0) - ny(1) + ny(2) - ny(3)
        g.DrawLine(pen, x1, y1, x1, y1 + y2)
        x2 = nx(10) - nx(9)
        g.DrawLine(pen, x1 + x2, y1, x1, y1)

        ' disegno il bordo superiore

        pen = DefColPenna(mPonte.cli.Bint(2), nProp, nComp1, nComp2)
        x1 = nx(8)
        y1 = ny(6)
        y2 = ny(6) - ny(8)
        g.DrawLine(pen, x1, y1 - y2, x1, y1)
        x2 = nx(10) - nx(8)
        g.DrawLine(pen, x1 + x2, y1, x1, y1)

        ScriviAB(g)
    End Sub
    ''' <summary>
    ''' Marks the ends of each outline with A and B in 10pt bold, coloured by DefColBrush for that
    ''' boundary's Bint entry. Font.Size serves as a pixel offset to keep the letters off the lines.
    ''' </summary>
    Protected Overrides Sub ScriviAB(ByRef g As Graphics)
        'per disegnare la lettera A e B 
        Dim Fo As New Font("Microsoft sans serif", 10, FontStyle.Bold)
        Dim br As Brush = Brushes.Black
        Dim x, y As Single
        Dim nP, nC1, nC2 As Integer
        Dim indBint As Integer
        For indBint = 0 To 2
            br = DefColBrush(mPonte.cli.Bint(indBint), nP, nC1, nC2)
            Select Case indBint
                Case 0
                    x = nx(2) - Fo.Size - 5
                    y = y0 - Fo.Size
                    g.DrawString("A", Fo, br, x, y)
                    x = nx(5) - Fo.Size - 5
                    y = y0 - Hpix
                    g.DrawString("B", Fo, br, x, y)
                Case 1
                    x = nx(8)
                    y = y0 - Fo.Size
                    g.DrawString("A", Fo, br, x, y)
                    x = x0 + Wpix - Fo.Size
                    y = ny(3)
                    g.DrawString("B", Fo, br, x, y)
                Case 2
                    x = x0 + Wpix - Fo.Size
                    y = ny(6) - Fo.Size - 5
                    g.DrawString("A", Fo, br, x, y)
                    x = nx(8)
                    y = y0 - Hpix
                    g.DrawString("B", Fo, br, x, y)
            End Select

        Next
        Fo.Dispose()

    End Sub
#End Region
    ''' <summary>
    ''' Hands the ClsPonte to the base class, which is where mPonte comes from.
    ''' </summary>
    Public Sub New(ByRef po As ClsPonte)
        MyBase.New(po)
    End Sub


    ''' <summary>
    ''' Draws a 3-pixel black rectangle straight onto img around cell (indX, indY). It finds the
    ''' column band and the row band separately, using the same index scheme that ScriviNumeri
    ''' labels and PuntoToInd returns. If an index matches no band, the matching coordinates stay 0.
    ''' </summary>
    Public Overrides Sub EvidMat(ByVal indX As Integer, ByVal indY As Integer)
        ' metodo per evidenziare il materiale con indice i,j con un rettangolo nero.
        If indX < 0 Or indY < 0 Then Exit Sub

        ' This Graphics object is disposed at the end, after the rectangle is drawn.
        Dim g As Graphics = Graphics.FromImage(img)

        'coordinate x relative al materiale individuato
        Dim x_1, x_2, y_1, y_2 As Single


        Dim s As Double
        Dim nod As ClsNodo = mPonte.nodo
        'calcolo le coordinate x
        ' qui distinguo se x è all'interno del bordo sx,sul bordo di front o bordo inferiore
        'x è all'interno del bordo di sx
        If indX >= 0 And indX <= nod.Nadd1 - 1 Then
            ' Left columns are stored in reverse, so indX 0 maps to column N+Nadd+Nadd1-1. For
            ' example, with Nadd1=2, widths 0.3 and 0.2, and indX=1, the cell starts 0.3*mScala
            ' right of x0 and is 0.2*mScala wide.
            s = 0
            For i = 0 To indX - 1
                s = s + nod.mat(0, nod.N + nod.Nadd + nod.Nadd1 - 1 - i).Spess
            Next
            x_1 = x0 + s * mScala
            x_2 = x_1 + mPonte.nodo.mat(0, nod.N + nod.Nadd + nod.Nadd1 - 1 - indX).Spess * mScala
            'x è sull'add di front e sul blocco iniziale del solaio inferiore
        ElseIf indX >= nod.Nadd1 And indX <= nod.Nadd1 + nod.N - 1 Then
            ' Middle columns start at nx(5) and add up ParInf material widths.
            s = 0
            For i = 0 To indX - nod.Nadd1 - 1
                s = s + mPonte.ParInf.materiali(i).Spess
            Next
            x_1 = nx(5) + s * mScala
            x_2 = x_1 + mPonte.ParInf.materiali(indX - nod.Nadd1).Spess * mScala

            'x è sull'add di front e sui primi blocchi del solaio dx
        ElseIf indX >= nod.Nadd1 + nod.N And indX <= nod.Nadd1 + nod.N + nod.Nadd - 1 Then
            ' The Nadd columns start past the full ParInf thickness, and matrix column N+k is
            ' reached as indX-Nadd1.
            s = mPonte.ParInf.Spess
            For i = 0 To indX - nod.Nadd1 - nod.N - 1
                s = s + nod.mat(0, i + nod.N).Spess
            Next
            x_1 = nx(5) + mScala * s
            x_2 = x_1 + nod.mat(0, indX - nod.Nadd1).Spess * mScala
            'x è sull'ultimo blocco del solaio dx
        ElseIf indX = nod.Nadd1 + nod.N + nod.Nadd Then
            ' The last index covers SolDx.Lungh measured back from the right edge.
            x_1 = x0 + Wpix - mPonte.SolDx.Lungh * mScala
            x_2 = x0 + Wpix
        End If
        'calcolo le coordinate y
        Select Case indY
            ' indY 0 is the top slab, ParSup.Lungh tall from y0-Hpix.
            Case 0
                y_1 = y0 - Hpix
                y_2 = y_1 + mPonte.ParSup.Lungh * mScala
            ' Select Case takes the first matching range; when Madd1 is 0, the range 1 To 0
            ' matches nothing.
            Case 1 To nod.Madd1
                s = mPonte.ParSup.Lungh
                For i = 1 To indY - 1
                    s = s + nod.mat(nod.M + nod.Madd1 + nod.Madd - i, 0).Spess
                Next
                y_1 = y0 - Hpix + mScala * s
                y_2 = y_1 + mScala * nod.mat(nod.M + nod.Madd1 + nod.Madd - indY, 0).Spess
            ' For M rows, s adds every Madd1 row plus the SolDx materials above the chosen one.
            Case nod.Madd1 + 1 To nod.Madd1 + nod.M
                s = mPonte.ParSup.Lungh
                For i = 1 To nod.Madd1
                    s = s + nod.mat(nod.M + nod.Madd1 + nod.Madd - i, 0).Spess
                Next
                For i = 0 To indY - nod.Madd1 - 2
                    s = s + mPonte.SolDx.materiali(i).Spess
                Next
                y_1 = y0 - Hpix + mScala * s
                y_2 = y_1 + mScala * mPonte.SolDx.materiali(indY - nod.Madd1 - 1).Spess
            ' Madd rows are measured up from y0. For example, with M=2, Madd=2, Madd1=1 and
            ' indY=4, s = ParInf.Lungh + h(3) + h(2), and the rectangle is row 2, the upper Madd
            ' row.
            Case nod.M + nod.Madd1 + 1 To nod.M + nod.Madd1 + nod.Madd
                s = mPonte.ParInf.Lungh
                For i = nod.M + nod.Madd - 1 To indY - nod.Madd1 - 1 Step -1
                    s = s + nod.mat(i, 0).Spess
                Next
                y_1 = y0 - mScala * s
                y_2 = y_1 + mScala * nod.mat(indY - nod.Madd1 - 1, 0).Spess
            ' The largest index is the bottom slab, ParInf.Lungh tall above y0.
            Case nod.M + nod.Madd + nod.Madd1 + 1
                y_1 = y0 - mScala * mPonte.ParInf.Lungh
                y_2 = y0
        End Select
        ' disegno un rettangolo nero
        nod = Nothing
        Dim PenE As Pen = New Pen(Color.Black, 3)
        g.DrawRectangle(PenE, x_1, y_1, x_2 - x_1, y_2 - y_1)
        PenE.Dispose()
        g.Dispose()


    End Sub

    ''' <summary>
    ''' Returns {column, row} for the cell under p, or -1 for an axis whose physical coordinate is
    ''' negative. Physical X grows rightward from the left edge, and physical Y grows upward from
    ''' the bottom, since values up to ParInf.Lungh give the bottom-slab row.
    ''' </summary>
    Public Overrides Function PuntoToInd(ByVal p As Point) As Integer()
        'restituisce gli indici della matrice struttura interessata dall'evento mouse
        Dim p_f As Double() = CoordGrafToFis(p)
        Dim ki, kj As Integer
        ki = -1
        kj = -1
        'qui devo calcolare la posizione x0,y0 del bordo superiore sinistro
        Dim hF, haF, wfr As Double
        Dim t As ClsNodo = mPonte.nodo
        'per dimensione h bordo superiore
        hF = 0
        ' hF is the total width of the Nadd1 columns, haF adds the ParInf thickness, and wfr adds
        ' the Nadd columns.
        For i = t.N + t.Nadd To t.N + t.Nadd + t.Nadd1 - 1
            hF = hF + t.mat(0, i).Spess
        Next

        'per dimensione delta h del bordo superiore
        haF = hF + mPonte.ParInf.Spess
        'per dimensione bordo frontale
        wfr = haF
        For i = t.N To t.N + t.Nadd - 1
            wfr = wfr + t.mat(0, i).Spess
        Next

        If p_f(0) < 0 Then
            'fuori dalla superifice disegnata
        Else
            'coordinata X
            Select Case p_f(0)
                ' Select Case uses the first range that matches, so a value exactly on a shared
                ' bound such as hF falls into the earlier band.
                Case 0 To hF
                    'sono sul bordo superiore
                    Dim z As Double = t.mat(0, t.N + t.Nadd + t.Nadd1 - 1).Spess
                    ki = 0
                    ' Adds widths from the leftmost column until the running edge reaches the
                    ' point. For example, with widths 0.3 and 0.2 and X=0.4, z goes from 0.3 to
                    ' 0.5 and ki stops at 1.
                    Do Until p_f(0) <= z
                        ki = ki + 1
                        z = z + t.mat(0, t.N + t.Nadd + t.Nadd1 - 1 - ki).Spess
                    Loop
                Case hF To haF
                    'sono sull'ultimo blocco dell'add del bordo superiore

                    Dim z As Double = hF + mPonte.ParInf.materiali(0).Spess
                    ' Index Nadd1 is the first ParInf material, and ki-Nadd1 walks along
                    ' ParInf.materiali.
                    ki = t.Nadd1
                    Do Until p_f(0) <= z
                        ki = ki + 1
                        z = z + mPonte.ParInf.materiali(ki - (t.Nadd1)).Spess
                    Loop

                Case haF To wfr
                    'sono sul bordo pilastro di front
                    Dim z As Double = hF + mPonte.ParInf.Spess + t.mat(0, t.N).Spess
                    ki = t.N + t.Nadd1
                    Do Until p_f(0) <= z
                        ki = ki + 1
                        z = z + t.mat(0, ki - (t.Nadd1)).Spess
                    Loop
                ' Anything past wfr is the right-hand SolDx block, the same last index that
                ' EvidMat handles.
                Case Else
                    'sono sul blocco finale dell'add del front
                    ki = t.N + t.Nadd + t.Nadd1
            End Select
        End If

        'qui devo calcolare la posizione y0 del bordo inferiore
        Dim hE As Double
        hF = 0
        'hE è il bordo inferiore esterno
        hE = mPonte.ParInf.Lungh
        For i = 0 To t.Madd - 1
            hE = hE + t.mat(t.M + i, 0).Spess
        Next
        'hF è il bordo inferiore interno

        hF = hE + mPonte.SolDx.Spess

        If p_f(1) < 0 Then
            'fuori dalla superifice disegnata
        Else
            'coordinata Y
            'dato scorretto se nello stesso punto c'è il cambio di materiale e ho aggiunto alla x/y anche lo spessore dello stesso
            Select Case p_f(1)
                ' From 0 up to ParInf.Lungh is the bottom slab, which is the highest row index.
                Case 0 To mPonte.ParInf.Lungh
                    'se il punto è compreso tra 0 e la lungh del solaio
                    kj = t.M + t.Madd1 + t.Madd + 1
                ' Walks up from row M+Madd-1, the lowest Madd row, counting kj down from its label
                ' M+Madd+Madd1.
                Case mPonte.ParInf.Lungh To hE
                    'se il punto è compreso tra ponte.parInf.lungh e l'hE totale
                    Dim z As Double = mPonte.ParInf.Lungh + t.mat(t.M + t.Madd - 1, 0).Spess
                    kj = t.M + t.Madd + t.Madd1
                    Dim j As Integer = 1
                    Do Until p_f(1) <= z
                        kj = kj - 1
                        j = j + 1
                        z = z + t.mat(t.M + t.Madd - j, 0).Spess
                    Loop
                ' Starts from the last SolDx material with kj = M+Madd1, then moves up, reading
                ' materiali(kj-Madd1-1).
                Case hE To hF
                    'se il punto è compreso tra le linee hE e hF totali comprese delle lungh dei materiali del solaio dx
                    Dim z As Double = hE + mPonte.SolDx.materiali(mPonte.SolDx.materiali.Count - 1).Spess
                    kj = t.M + t.Madd1
                    Do Until p_f(1) <= z
                        kj = kj - 1
                        z = z + mPonte.SolDx.materiali(kj - t.Madd1 - 1).Spess
                    Loop
                ' Walks the Madd1 rows from kj = Madd1 downward. Reaching 0 ends the loop, which
                ' means the top slab.
                Case Else
                    'se il punto è compreso tra la linea hF e il bordo superiore
                    Dim z As Double = hF + t.mat(t.M + t.Madd, 0).Spess
                    kj = t.Madd1
                    Do Until p_f(1) <= z
                        kj = kj - 1
                        If kj = 0 Then
                            Exit Do
                        End If

                        z = z + t.mat(t.M + t.Madd + t.Madd1 - kj, 0).Spess
                    Loop

            End Select
        End If

        t = Nothing

        ' Both indices are computed independently, so one may be -1 while the other is valid.
        Return New Integer() {ki, kj}
    End Function

    ''' <summary>
    ''' bDef = 1 builds the positions from thicknesses. Any other value copies SpessEfX/SpessEfY. In
    ''' both cases x grows right from x0 and y shrinks upward from y0.
    ''' </summary>
    Protected Overrides Sub CalcDim(ByVal bDef As Byte)
        'qui calcolo le coordinate x relative a 0,0 degli spessori e degli elementi dei materiali
        'faccio una procedura diversa per i materiali. Se il punto indicato è una inizio di materiale allora considero tale, altrimenti considero il fine materiale che coincide (salvo piccole differenze di arrotondamento) con l'inizio del m
        ReDim nx(10)
        ReDim ny(8)
        Dim x, s As Single
        Dim s_f As Double
        Dim nod As ClsNodo
        Dim j As Integer
        ' In this branch several positions coincide: nx(0)=nx(1)=nx(3)=nx(4)=x0, nx(5)=nx(2),
        ' nx(6)=nx(7)=nx(8), ny(0)=ny(1)=ny(2), ny(3)=ny(4) and ny(5)=ny(6). As a result the
        ' stepped outline segments between them have zero length.
        If bDef = 1 Then
            'setto le coordinate relative ai bordi in modo da poter unire ,in modo grezzo ma rapido, i planare con l'xls (verrnano visualizzate anche le linee di giunto)
            nx(0) = x0
            nx(1) = x0
            nx(3) = x0
            nx(4) = x0
            nod = mPonte.nodo
            s_f = 0
            For i = 0 To nod.Nadd1 - 1
                s_f = s_f + nod.mat(0, nod.N + nod.Nadd + i).Spess
            Next
            ' For example, x0=50, mScala=100 and Nadd1 widths summing to 0.3 give nx(2)=nx(5)=80.
            ' A ParInf.Spess of 0.2 then gives nx(6)=nx(7)=nx(8)=100.
            nx(2) = x0 + mScala * s_f
            nx(5) = nx(2)
            nx(6) = nx(5) + mScala * mPonte.ParInf.Spess
            nx(7) = nx(6)
            nx(8) = nx(6)
            s_f = 0
            For i = 0 To nod.Nadd - 1
                s_f = s_f + nod.mat(0, nod.N + i).Spess
            Next
            nx(9) = nx(8) + mScala * s_f
            nx(10) = nx(9) + mScala * mPonte.SolDx.Lungh

            ' Moving upward, the levels are: ny(0) is the top of the ParInf slab, ny(3) adds the
            ' Madd rows, ny(5) adds SolDx.Spess, ny(7) adds the Madd1 rows, and ny(8) adds
            ' ParSup.Lungh.
            ny(0) = y0 - mScala * mPonte.ParInf.Lungh
            ny(1) = ny(0)
            ny(2) = ny(1)
            s_f = 0
            For i = 0 To nod.Madd - 1
                s_f = s_f + nod.mat(nod.M + i, 0).Spess
            Next
            ny(3) = ny(2) - mScala * s_f
            ny(4) = ny(3)
            ny(5) = ny(4) - mScala * mPonte.SolDx.Spess
            ny(6) = ny(5)
            s_f = 0
            For i = 0 To nod.Madd1 - 1
                s_f = s_f + nod.mat(nod.M + nod.Madd + i, 0).Spess
            Next
            ny(7) = ny(6) - mScala * s_f
            ny(8) = ny(7) - mScala * mPonte.ParSup.Lungh
            nod = Nothing
            ' Return skips the copy from SpessEfX/SpessEfY below.
            Return
        End If

        ' Any other bDef takes positions from mPonte.SpessEfX and SpessEfY, which need at least 11 and 9
        ' entries.
        For i = 0 To 10
            nx(i) = x0 + mPonte.SpessEfX(i) * mScala
        Next
        For i = 0 To 8
            ny(i) = y0 - mPonte.SpessEfY(i) * mScala
            ' Only ny(5)..ny(8) are moved one pixel down.
            If i > 4 Then
                ny(i) += 1
            End If
        Next

    End Sub
    ''' <summary>
    ''' Returns True when (x,y) lies outside the shape for its height band. Bands follow ny from the
    ''' top; inside each band, x must stay between that band's left and right limits. Any y above
    ''' ny(8), below y0 or negative returns True.
    ''' </summary>
    Protected Overrides Function VerBordo(ByVal x As Single, ByVal y As Single) As Boolean
        'funzione che restituisce l'indicazione del bordo che contiene il punto di coordianate x,y passati.

        Dim B As Boolean = False
        Dim yT As Single = y
        Select Case yT
            ' The ranges rely on 0 ≤ ny(8) ≤ … ≤ ny(0) ≤ y0. A range whose low end exceeds its
            ' high end never matches, and a y on a shared bound goes to the upper band.
            Case 0 To ny(8)
                B = True
            Case ny(8) To ny(7)
                If x < nx(5) Or x > nx(8) Then
                    B = True
                Else
                    B = False
                End If
            Case ny(7) To ny(6)
                If x < nx(4) Or x > nx(8) Then
                    B = True
                Else
                    B = False
                End If
            Case ny(6) To ny(5)
                If x < nx(3) Or x > nx(10) Then
                    B = True
                Else
                    B = False
                End If
            Case ny(5) To ny(4)
                If x < x0 Or x > nx(10) Then
                    B = True
                Else
                    B = False
                End If
            Case ny(4) To ny(3)
                If x < nx(0) Or x > nx(10) Then
                    B = True
                Else
                    B = False
                End If
            Case ny(3) To ny(2)
                If x < nx(1) Or x > nx(9) Then
                    B = True
                Else
                    B = False
                End If
            Case ny(2) To ny(1)
                If x < nx(1) Or x > nx(7) Then
                    B = True
                Else
                    B = False
                End If
            Case ny(1) To ny(0)
                If x < nx(2) Or x > nx(9) Then
                    B = True
                Else
                    B = False
                End If
            Case ny(0) To y0
                If x < nx(2) Or x > nx(7) Then
                    B = True
                Else
                    B = False
                End If
            Case Else
                B = True

        End Select


        Return B
    End Function
End Class
