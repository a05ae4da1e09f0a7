' Draws a layered cross-section from the ClsPonte data onto a bitmap as one ClsGraf variant, and
' maps pixels back to grid cells. CalcDim turns the object's thickness offsets into the pixel grid
' nx/ny. Every other method here reads nx and ny, so those arrays must be filled first.
' DisegnaPonteMat paints the material cells, and the border, flow-line, label and marker overrides
' draw on top using the same x0, y0, wPix, hPix and mScala. EvidMat takes the same {horizontal,
' vertical} index pair that PuntoToInd returns. Horizontal index 0 is the left strip, then the
' Nadd1, N and Nadd column groups, then the right strip. Vertical index 0 is the top band, then
' the Madd1, M and Madd row groups, then the bottom band.
Imports it.zenvozo.base

Public Class ClsGrafA
    Inherits ClsGraf

    ''' <summary>
    ''' Sets the four bDirTsup entries for this layout after the base constructor runs: entries 0
    ''' and 1 become 1, entries 2 and 3 become 2.
    ''' </summary>
    Public Sub New(ByRef po As ClsPonte)
        MyBase.New(po)
        bDirTsup(0) = 1
        bDirTsup(1) = 1
        bDirTsup(2) = 2
        bDirTsup(3) = 2
    End Sub


    ''' <summary>
    ''' Paints the cell grid bottom-up as filled rectangles through DisegnaMat, between the base
    ''' drawing and CompletaGraf. The N structure columns take their widths from ParInf, and the
    ''' other columns take theirs from row 0 of nodo.mat. Wall rows take their heights from SolDx,
    ''' and the other rows from column 0 of nodo.mat. x0 is set to the previous x1 after each cell
    ''' so cells abut, and y1 carries each band's top edge into the band above.
    ''' </summary>
    Public Overrides Sub DisegnaPonteMat(ByVal dimX As Integer, ByVal dimY As Integer, ByVal bCol As Byte, Optional ByRef g As Graphics = Nothing)
        MyBase.DisegnaPonteMat(dimX, dimY, bCol, g)
        ' Bottom band: only the N structure columns, starting at nx(1) and running from ny(0) down
        ' to the baseline y0. With mScala 20 and thicknesses 0.2 and 0.3, the cells are 4 and 6
        ' pixels wide.
        Dim x0 As Single = nx(1)
        Dim x1 As Single
        Dim y0 As Single = ny(0)
        Dim y1 As Single = Me.y0
        Dim sb As SolidBrush
        With mPonte.nodo
            For k As Integer = 0 To .N - 1
                x1 = x0 + mPonte.ParInf.materiali(k).Spess * mScala
                sb = New SolidBrush(mPonte.ParInf.materiali(k).Colore)
                DisegnaMat(g, bCol, sb, x0, x1, y0, y1)
                sb.Dispose()
                x0 = x1
            Next
            y1 = y0
            ' Rows M+Madd-1 down to M, stacked upward so row M ends on top. Each row restarts at
            ' nx(0) and lays its columns left to right in the order EvidMat and PuntoToInd number
            ' them.
            For r As Integer = .Madd - 1 To 0 Step -1
                y0 = y1 - .mat(.M + r, 0).Spess * mScala
                'prima gli additizi dx
                x0 = nx(0)
                For i As Integer = .Nadd1 - 1 To 0 Step -1
                    x1 = x0 + .mat(0, .N + .Nadd + i).Spess * mScala
                    sb = New SolidBrush(.mat(.M + r, .N + .Nadd + i).Colore)
                    DisegnaMat(g, bCol, sb, x0, x1, y0, y1)
                    sb.Dispose()
                    x0 = x1
                Next
                'poi gli struttura inf
                For k As Integer = 0 To .N - 1
                    x1 = x0 + mPonte.ParInf.materiali(k).Spess * mScala
                    sb = New SolidBrush(.mat(.M + r, k).Colore)
                    DisegnaMat(g, bCol, sb, x0, x1, y0, y1)
                    sb.Dispose()
                    x0 = x1
                Next
                'poi gli additizi sx
                For i As Integer = 0 To .Nadd - 1
                    x1 = x0 + .mat(0, .N + i).Spess * mScala
                    sb = New SolidBrush(.mat(.M + r, .N + i).Colore)
                    DisegnaMat(g, bCol, sb, x0, x1, y0, y1)
                    sb.Dispose()
                    x0 = x1
                Next
                y1 = y0
            Next r

            'panni sx
            For h As Integer = .M - 1 To 0 Step -1
                y0 = y1 - mPonte.SolDx.materiali(h).Spess * mScala
                x0 = Me.x0
                x1 = nx(0)
                sb = New SolidBrush(mPonte.SolSx.materiali(h).Colore)
                DisegnaMat(g, bCol, sb, x0, x1, y0, y1)
                sb.Dispose()
                x0 = x1
                'prima gli additizi dx
                For i As Integer = .Nadd1 - 1 To 0 Step -1
                    x1 = x0 + .mat(0, .N + .Nadd + i).Spess * mScala
                    sb = New SolidBrush(.mat(h, .N + .Nadd + i).Colore)
                    DisegnaMat(g, bCol, sb, x0, x1, y0, y1)
                    sb.Dispose()
                    x0 = x1
                Next
                'poi gli struttura inf
                For k As Integer = 0 To .N - 1
                    x1 = x0 + mPonte.ParInf.materiali(k).Spess * mScala
                    sb = New SolidBrush(.mat(h, k).Colore)
                    DisegnaMat(g, bCol, sb, x0, x1, y0, y1)
                    sb.Dispose()
                    x0 = x1
                Next
                'poi gli additizi sx
                For i As Integer = 0 To .Nadd - 1
                    x1 = x0 + .mat(0, .N + i).Spess * mScala
                    sb = New SolidBrush(.mat(h, .N + i).Colore)
                    DisegnaMat(g, bCol, sb, x0, x1, y0, y1)
                    sb.Dispose()
                    x0 = x1
                Next
                x1 = Me.x0 + wPix
                sb = New SolidBrush(mPonte.SolDx.materiali(h).Colore)
                DisegnaMat(g, bCol, sb, x0, x1, y0, y1)
                sb.Dispose()
                y1 = y0
            Next h

            'struttura superiore
            For r As Integer = 0 To .Madd1 - 1
                y0 = y1 - .mat(.M + .Madd + r, 0).Spess * mScala
                'prima gli additizi sx
                x0 = nx(0)
                For i As Integer = .Nadd1 - 1 To 0 Step -1
                    x1 = x0 + .mat(0, .N + .Nadd + i).Spess * mScala
                    sb = New SolidBrush(.mat(.M + .Madd + r, .N + .Nadd + i).Colore)
                    DisegnaMat(g, bCol, sb, x0, x1, y0, y1)
                    sb.Dispose()
                    x0 = x1
                Next
                'poi gli struttura inf
                For k As Integer = 0 To .N - 1
                    x1 = x0 + mPonte.ParInf.materiali(k).Spess * mScala
                    sb = New SolidBrush(.mat(.M + .Madd + r, k).Colore)
                    DisegnaMat(g, bCol, sb, x0, x1, y0, y1)
                    sb.Dispose()
                    x0 = x1
                Next
                'poi gli additizi dx
                For i As Integer = 0 To .Nadd - 1
                    x1 = x0 + .mat(0, .N + i).Spess * mScala
                    sb = New SolidBrush(.mat(.M + .Madd + r, .N + i).Colore)
                    DisegnaMat(g, bCol, sb, x0, x1, y0, y1)
                    sb.Dispose()
                    x0 = x1
                Next i
                y1 = y0
            Next r
        End With
        'struttura sup
        y0 = Me.y0 - hPix
        x0 = nx(1)
        For k As Integer = 0 To mPonte.ParInf.materiali.Count - 1
            x1 = x0 + mPonte.ParInf.materiali(k).Spess * mScala
            sb = New SolidBrush(mPonte.ParSup.materiali(k).Colore)
            DisegnaMat(g, bCol, sb, x0, x1, y0, y1)
            sb.Dispose()
            x0 = x1
        Next
        ' CompletaGraf runs after all the cells, so whatever it draws lands over them.
        CompletaGraf(bCol, g)
    End Sub

    ''' <summary>
    ''' Outlines one cell with a 3-pixel black rectangle drawn straight into img, taking the same
    ''' index pair PuntoToInd returns. A negative index on either axis draws nothing. Each branch
    ''' finds the cell's start by summing the thicknesses that precede it in painting order, then
    ''' adds the cell's own thickness.
    ''' </summary>
    Public Overrides Sub EvidMat(ByVal indX As Integer, ByVal indY As Integer)
        Dim x0, x1 As Single
        Dim y0, y1 As Single
        If indX >= 0 And indY >= 0 Then
            Dim g As Graphics = Graphics.FromImage(Me.img)
            With mPonte.nodo
                Select Case indX
                    Case 0
                        x0 = Me.x0
                        x1 = x0 + mPonte.SolDx.Lungh * mScala
                    ' Left additive columns: index 1 is column N+Nadd+Nadd1-1, the first one
                    ' painted after nx(0). With Nadd1 2, indX 2 skips the width of column N+Nadd+1
                    ' and outlines column N+Nadd.
                    Case 1 To .Nadd1
                        Dim y As Double = 0.0
                        For i As Integer = 0 To indX - 2
                            y += .mat(0, .N + .Nadd + .Nadd1 - 1 - i).Spess
                        Next
                        x0 = nx(0) + y * mScala
                        x1 = x0 + mPonte.nodo.mat(0, .N + .Nadd + .Nadd1 - indX).Spess * mScala
                    ' Structure columns start at nx(1), and indX Nadd1+1 is ParInf material 0.
                    ' With Nadd1 2, indX 5 sums materials 0 and 1 and outlines material 2.
                    Case .Nadd1 + 1 To .Nadd1 + .N
                        Dim y As Double = 0.0
                        For i As Integer = 0 To indX - .Nadd1 - 2
                            y += mPonte.ParInf.materiali(i).Spess
                        Next
                        x0 = nx(1) + y * mScala
                        x1 = x0 + mPonte.ParInf.materiali(indX - .Nadd1 - 1).Spess * mScala
                    ' Right additive columns start at nx(4). indX-Nadd1-1 equals N plus the
                    ' column's position in this group, which matches the mat(0, N+i) widths used
                    ' when painting.
                    Case .Nadd1 + .N + 1 To .Nadd1 + .N + .Nadd

                        Dim y As Double = 0.0
                        For i As Integer = 0 To indX - .Nadd1 - .N - 2
                            y += .mat(0, i + .N).Spess
                        Next
                        x0 = nx(4) + mScala * y
                        x1 = x0 + .mat(0, indX - .Nadd1 - 1).Spess * mScala
                    ' The right strip is measured back from the right edge x0+wPix by SolDx.Lungh,
                    ' mirroring case 0.
                    Case .Nadd1 + .N + .Nadd + 1
                        x0 = Me.x0 + wPix - mPonte.SolDx.Lungh * mScala
                        x1 = Me.x0 + wPix
                End Select
                ' Vertical offsets are measured down from the top edge y0-hPix, except for the
                ' lower rows, which are measured up from the baseline. The top band is given the
                ' height ParInf.Lungh here.
                Select Case indY
                    Case 0
                        y0 = Me.y0 - Me.hPix
                        y1 = y0 + mPonte.ParInf.Lungh * mScala
                    ' Upper rows are counted downward from the top: indY 1 is row M+Madd+Madd1-1,
                    ' the last one painted.
                    Case 1 To .Madd1
                        Dim y As Double = mPonte.ParInf.Lungh
                        'prima gli additizi della trave sopra
                        For i As Integer = 1 To indY - 1
                            y += .mat(.M + .Madd1 + .Madd - i, 0).Spess
                        Next
                        y0 = Me.y0 - Me.hPix + mScala * y
                        y1 = y0 + mScala * .mat(.M + .Madd1 + .Madd - indY, 0).Spess
                    ' All Madd1 upper rows are skipped first, then indY-Madd1-1 selects the wall
                    ' row, so wall row 0 is the topmost, as painted.
                    Case .Madd1 + 1 To .Madd1 + .M
                        Dim y As Double = mPonte.ParInf.Lungh
                        'prima gli additizi della trave sopra
                        For i As Integer = 1 To .Madd1
                            y += .mat(.M + .Madd1 + .Madd - i, 0).Spess
                        Next
                        'che provengono dall'alto gli struttura sx
                        For i As Integer = 0 To indY - .Madd1 - 2
                            y += mPonte.SolDx.materiali(i).Spess
                        Next
                        y0 = Me.y0 - Me.hPix + mScala * y
                        y1 = y0 + mScala * mPonte.SolDx.materiali(indY - .Madd1 - 1).Spess
                    ' The loop sums the bottom band plus every lower row from M+Madd-1 up to and
                    ' including the target, which gives the target's top edge. With M 3, Madd1 1
                    ' and Madd 2, indY 5 targets row 3 and sums rows 4 and 3, while indY 6 targets
                    ' row 4 and sums only row 4.
                    Case .M + .Madd1 + 1 To .M + .Madd1 + .Madd
                        Dim y As Double = mPonte.ParInf.Lungh
                        For i As Integer = .M + .Madd - 1 To indY - .Madd1 - 1 Step -1
                            y += .mat(i, 0).Spess
                        Next
                        y0 = Me.y0 - mScala * y
                        y1 = y0 + mScala * .mat(indY - .Madd1 - 1, 0).Spess
                    ' The bottom band sits directly on the baseline y0.
                    Case .M + .Madd + .Madd1 + 1
                        y0 = Me.y0 - mPonte.ParInf.Lungh * mScala
                        y1 = Me.y0
                End Select
            End With

            Dim pen As Pen = New Pen(Color.Black, 3)
            g.DrawRectangle(pen, x0, y0, x1 - x0, y1 - y0)
            pen.Dispose()
            g.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Draws the border of each wall as line segments with a pen chosen from cli.Bint. Walls 0 and
    ''' 1 share Bint(0), and walls 2, 3 and 4 use Bint(1), Bint(2) and Bint(3). The three extra
    ''' DefColPenna arguments are not read afterwards. Ends by writing the A/B markers.
    ''' </summary>
    Protected Overrides Sub DisegnaBordi(ByRef g As Graphics)
        Dim x As Single, y As Single, h As Single
        'Parete 0
        Dim dum1, dum2, dum3 As Integer
        Dim p As Pen = DefColPenna(mPonte.cli.Bint(0), dum1, dum2, dum3)
        x = nx(9)
        y = ny(1)
        ' A vertical stroke runs along nx(9) from ny(1) down to the baseline, then a horizontal
        ' stroke runs left from nx(9) to nx(0) at height ny(1).
        h = Me.y0 - ny(1)
        g.DrawLine(p, x, y, x, y + h)
        h = nx(9) - nx(0)
        g.DrawLine(p, x - h, y, x, y)
        'parete 1
        x = nx(0)
        ' ny(3)-ny(4)+ny(5) is ny(5) shifted by the gap between ny(3) and ny(4); for example, 300,
        ' 320 and 250 give 230.
        y = ny(3) - ny(4) + ny(5)
        h = ny(1) - ny(5)
        g.DrawLine(p, x, y, x, y + h)
        h = nx(0) - x0
        g.DrawLine(p, x - h, y, x, y)
        'parete 2
        '(è un po differente per la presenza della soletta superiore)
        p = DefColPenna(mPonte.cli.Bint(1), dum1, dum2, dum3)
        ' When nx(5) equals nx(10), wall 2 is a single corner at (nx(4), ny(4)). Otherwise it is
        ' stepped: a vertical at nx(4) and a horizontal to nx(5), then a second vertical and
        ' horizontal pair starting at nx(5).
        If nx(5) - nx(10) = 0 Then
            x = nx(4)
            y = ny(4)
            h = Me.y0 - ny(4)
            g.DrawLine(p, x, y, x, y + h)
            h = nx(6) - nx(4)
            g.DrawLine(p, x, y, x + h, y)
        Else
            x = nx(4)
            y = ny(0) - ny(1) + ny(2)
            h = Me.y0 - ny(0) + ny(1) - ny(2)
            g.DrawLine(p, x, y, x, y + h)
            h = nx(5) - nx(4)
            g.DrawLine(p, x, y, x + h, y)
            x = nx(5)
            y = ny(4)
            h = ny(0) - ny(1) + ny(2) - ny(4)
            g.DrawLine(p, x, y, x, y + h)
            h = nx(6) - nx(5)
            g.DrawLine(p, x, y, x + h, y)
        End If
        'parete 3
        p = DefColPenna(mPonte.cli.Bint(2), dum1, dum2, dum3)
        ' Wall 3 strokes run upward from the given point (y-h to y) and rightward, the last one
        ' reaching nx(12).
        x = nx(10)
        y = ny(10)
        h = ny(10) - ny(12)
        g.DrawLine(p, x, y - h, x, y)
        h = nx(11) - nx(10)
        g.DrawLine(p, x, y, x + h, y)
        x = nx(11)
        y = ny(6) - ny(7) + ny(8)
        h = ny(6) - ny(7) + ny(8) - ny(10)
        g.DrawLine(p, x, y - h, x, y)
        h = nx(12) - nx(11)
        g.DrawLine(p, x, y, x + h, y)
        'parete 4
        p = DefColPenna(mPonte.cli.Bint(3), dum1, dum2, dum3)
        ' Wall 4 strokes run upward and leftward, the last one reaching the left edge x0.
        x = nx(2)
        y = ny(11)
        h = ny(11) - ny(12)
        g.DrawLine(p, x, y - h, x, y)
        h = nx(2) - nx(7)
        g.DrawLine(p, x - h, y, x, y)
        x = nx(7)
        y = ny(6)
        h = ny(6) - ny(11)
        g.DrawLine(p, x, y - h, x, y)
        h = nx(7) - Me.x0
        g.DrawLine(p, x - h, y, x, y)
        ScriviAB(g)
    End Sub

    ''' <summary>
    ''' Adds flow lines along the same segments DisegnaBordi draws, but only for walls whose
    ''' cli.Bint entry is at least 1. The fourth DisegnaLinee argument follows each segment's
    ''' direction: 2 runs down from (x, y), -2 runs up, 1 runs right and -1 runs left. The length is
    ''' passed in s, and some start points are raised 1 or 2 pixels above the border line.
    ''' </summary>
    Protected Overrides Sub DisegnaLineeFlusso(ByRef g As Graphics)
        Dim s As Double
        Dim x, y As Single
        If Me.mPonte.cli.Bint(0) >= 1 Then
            x = nx(9)
            y = ny(1) - 1
            s = Me.y0 - ny(1)
            DisegnaLinee(s, x, y, 2, g)
            s = nx(9) - nx(0)
            DisegnaLinee(s, x, y, -1, g)
            'parete 1
            x = nx(0)
            y = ny(3) - ny(4) + ny(5) - 2
            s = ny(1) - ny(5)
            DisegnaLinee(s, x, y, 2, g)
            s = nx(0) - Me.x0
            DisegnaLinee(s, x, y, -1, g)
        End If
        If mPonte.cli.Bint(1) >= 1 Then
            'parete 2
            If nx(5) - nx(10) = 0 Then
                x = nx(4)
                y = ny(4) - 2
                s = Me.y0 - ny(4)
                DisegnaLinee(s, x, y, 2, g)
                s = nx(6) - nx(4)
                DisegnaLinee(s, x, y, 1, g)
            Else
                x = nx(4)
                y = ny(0) - ny(1) + ny(2) - 1
                s = Me.y0 - ny(0) + ny(1) - ny(2)
                DisegnaLinee(s, x, y, 2, g)
                s = nx(5) - nx(4)
                DisegnaLinee(s, x, y, 1, g)
                x = nx(5)
                y = ny(4) - 2
                s = ny(0) - ny(1) + ny(2) - ny(4)
                DisegnaLinee(s, x, y, 2, g)
                s = nx(6) - nx(5)
                DisegnaLinee(s, x, y, 1, g)
            End If
        End If
        If mPonte.cli.Bint(2) >= 1 Then
            'parete 3
            x = nx(10)
            y = ny(10)
            s = ny(10) - ny(12)
            DisegnaLinee(s, x, y, -2, g)
            s = nx(11) - nx(10)
            DisegnaLinee(s, x, y, 1, g)
            x = nx(11)
            y = ny(6) - ny(7) + ny(8)
            s = (ny(6) - ny(7) + ny(8)) - ny(10)
            DisegnaLinee(s, x, y, -2, g)
            s = nx(12) - nx(11)
            DisegnaLinee(s, x, y, 1, g)
        End If
        If mPonte.cli.Bint(3) >= 1 Then
            'parete 4
            x = nx(2)
            y = ny(11)
            s = ny(11) - ny(12)
            DisegnaLinee(s, x, y, -2, g)
            s = nx(2) - nx(7)
            DisegnaLinee(s, x, y, -1, g)
            x = nx(7)
            y = ny(6)
            s = ny(6) - ny(11)
            DisegnaLinee(s, x, y, -2, g)
            s = nx(7) - Me.x0
            DisegnaLinee(s, x, y, -1, g)
        End If
    End Sub

    ''' <summary>
    ''' Writes the row and column numbers that EvidMat and PuntoToInd use, in an 8-point font, then
    ''' the structure and corner numbers. Row numbers sit 10 pixels inside the right edge and column
    ''' numbers 10 pixels above the baseline. Each label is centered on its cell by averaging the
    ''' cell's edges and shifting by the font size.
    ''' </summary>
    Protected Overrides Sub ScriviNumeri(ByRef g As Graphics)
        Dim fnt As Font = New Font("Microsoft sans serif", 8)
        Dim x0, x1 As Single
        Dim y0, y1 As Single
        Dim stringaNum As String
        With mPonte.nodo
            'solletta dx
            x0 = Me.x0 + wPix - 10
            y0 = Me.y0 - hPix
            y1 = y0 + mPonte.ParInf.Lungh * mScala
            ' Upper rows are numbered 1 to Madd1, walking down from the bottom of the top band
            ' (ParInf.Lungh) with the highest row index first.
            For i As Integer = 1 To .Madd1
                y0 = y1
                y1 = y0 + .mat(.M + .Madd + .Madd1 - i, 0).Spess * mScala
                g.DrawString(CStr(i), fnt, Brushes.Black, x0, (y0 + y1) / 2 - fnt.Size)
            Next
            ' Skips the wall block by SolDx.Spess, then labels the lower rows from row M downward,
            ' starting at M+Madd1+1, which matches the indices EvidMat accepts for them.
            y0 = y1 + mPonte.SolDx.Spess * mScala
            y1 = y0 + .mat(.M, 0).Spess * mScala
            g.DrawString(CStr(.M + .Madd1 + 1), fnt, Brushes.Black, x0, (y0 + y1) / 2 - fnt.Size)
            For i As Integer = 1 To .Madd - 1
                y0 = y1
                y1 = y0 + .mat(.M + i, 0).Spess * mScala
                g.DrawString(CStr(.M + .Madd1 + 1 + i), fnt, Brushes.Black, x0, (y0 + y1) / 2 - fnt.Size)
            Next
            ' Wall-row labels restart below the top band and all the upper rows. Each label moves
            ' 10 pixels further left, so with M 3 they sit at x0+wPix-20, -30 and -40.
            Dim y As Double = mPonte.ParInf.Lungh
            For j As Integer = 0 To .Madd1 - 1
                y += .mat(.M + .Madd + j, 0).Spess
            Next
            y0 = Me.y0 - Me.hPix + y * mScala
            x0 = Me.x0 + wPix - 10
            For i As Integer = 0 To .M - 1
                y1 = y0 + mPonte.SolDx.materiali(i).Spess * mScala
                x0 = x0 - 10
                g.DrawString(CStr(i + .Madd1 + 1), fnt, Brushes.Black, x0, (y0 + y1) / 2 - fnt.Size)
                y0 = y1
            Next
            y0 = Me.y0 - 10
            x0 = nx(0)
            x1 = x0
            ' Left additive columns are numbered 1 to Nadd1 from nx(0). The structure block is
            ' then skipped by ParInf.Spess, and the right additive columns are numbered from
            ' N+Nadd1+1.
            For i As Integer = 1 To .Nadd1
                x1 = x0 + .mat(0, .N + .Nadd + .Nadd1 - i).Spess * mScala
                g.DrawString(CStr(i), fnt, Brushes.Black, (x0 + x1) / 2 - fnt.Size / 2, y0)
                x0 = x1
            Next
            x0 = x1 + mPonte.ParInf.Spess * mScala
            For i As Integer = 0 To .Nadd - 1
                x1 = x0 + .mat(0, .N + i).Spess * mScala
                stringaNum = CStr(.N + .Nadd1 + 1 + i)
                g.DrawString(stringaNum, fnt, Brushes.Black, (x0 + x1) / 2 - fnt.Size / 2, y0)
                x0 = x1
            Next
            x0 = nx(1)
            y0 = Me.y0 - 10
            ' Structure columns are labeled from nx(1), each label raised another 10 pixels, so
            ' the first sits 20 pixels above the baseline.
            For i As Integer = 0 To .N - 1
                x1 = x0 + mPonte.ParInf.materiali(i).Spess * mScala
                y0 = y0 - 10
                g.DrawString(CStr(i + .Nadd1 + 1), fnt, Brushes.Black, (x0 + x1) / 2 - fnt.Size / 2, y0)
                x0 = x1
            Next
        End With
        fnt.Dispose()
        ScriviNumStrutt(g)
        ScriviNumAmb(g, 20)
    End Sub
    ''' <summary>
    ''' For each of the four cli.Bint entries, writes an A and a B in the brush DefColBrush picks
    ''' for that entry. Offsets of fnt.Size and 5 pixels pull the letters inside the frame. Entries
    ''' 0 and 1 use the lower corners, with B at height ny(3). Entries 2 and 3 use the upper
    ''' corners, with B just above ny(7).
    ''' </summary>
    Protected Overrides Sub ScriviAB(ByRef g As Graphics)
        Dim x, y As Single
        Dim fnt As Font = New Font("Microsoft sans serif", 10, FontStyle.Bold)
        Dim cb As Brush = Brushes.Black
        For i As Integer = 0 To 3
            Dim dum1, dum2, dum3 As Integer
            cb = DefColBrush(mPonte.cli.Bint(i), dum1, dum2, dum3)
            Select Case i
                Case 0
                    x = Me.x0
                    y = ny(3)
                    g.DrawString("B", fnt, cb, x, y)
                    x = nx(1) - fnt.Size - 5
                    y = Me.y0 - fnt.Size
                    g.DrawString("A", fnt, cb, x, y)
                Case 1
                    x = nx(4)
                    y = Me.y0 - fnt.Size
                    g.DrawString("A", fnt, cb, x, y)
                    x = Me.x0 + wPix - fnt.Size
                    y = ny(3)
                    g.DrawString("B", fnt, cb, x, y)
                Case 2
                    x = Me.x0 + wPix - fnt.Size
                    y = ny(7) - fnt.Size - 5
                    g.DrawString("B", fnt, cb, x, y)
                    x = nx(4)
                    y = Me.y0 - Me.hPix
                    g.DrawString("A", fnt, cb, x, y)
                Case 3
                    x = nx(1) - fnt.Size - 5
                    y = Me.y0 - Me.hPix
                    g.DrawString("A", fnt, cb, x, y)
                    x = Me.x0
                    y = ny(7) - fnt.Size - 5
                    g.DrawString("B", fnt, cb, x, y)
            End Select
        Next
        fnt.Dispose()
    End Sub

    ''' <summary>
    ''' Writes 1 to 4 half a scale unit inside the corners: bottom-left, bottom-right, top-right,
    ''' top-left. The brush is blue, green or red for Bint 0, 1 or 2. Any other value keeps the
    ''' previous corner's brush, or black for the first corner.
    ''' </summary>
    Protected Overrides Sub ScriviNumAmb(ByRef g As Graphics, ByVal AltFont As Integer)
        Dim x, y As Single
        Dim fnt As Font = New Font("Microsoft sans serif", AltFont, FontStyle.Bold)
        Dim cb As Brush = Brushes.Black
        For i As Integer = 0 To 3
            Select Case mPonte.cli.Bint(i)
                Case 0
                    cb = Brushes.Blue
                Case 1
                    cb = Brushes.Green
                Case 2
                    cb = Brushes.Red
            End Select
            Select Case i
                Case 0
                    x = Me.x0 + mScala * 0.5
                    y = Me.y0 - mScala * 0.5
                Case 1
                    x = Me.x0 + wPix - mScala * 0.5
                    y = Me.y0 - mScala * 0.5
                Case 2
                    x = Me.x0 + wPix - mScala * 0.5
                    y = Me.y0 - Me.hPix + mScala * 0.5
                Case 3
                    x = Me.x0 + mScala * 0.5
                    y = Me.y0 - Me.hPix + mScala * 0.5
            End Select
            g.DrawString(CStr(i + 1), fnt, cb, x, y)
        Next
        fnt.Dispose()
    End Sub

    ''' <summary>
    ''' Writes 1 to 4 in black 20-point text just outside the frame, near each side's midpoint: left
    ''' side, below the bottom, right side, above the top.
    ''' </summary>
    Protected Overrides Sub ScriviNumStrutt(ByRef g As Graphics)
        Dim cb As Brush = Brushes.Black
        Dim fnt As Font = New Font("Microsoft sans serif", 20, FontStyle.Bold)
        Dim x, y As Single
        For i As Integer = 0 To 3
            cb = Brushes.Black
            Select Case i
                Case 0
                    x = Me.x0 - 20
                    y = Me.y0 - (Me.hPix / 2) - 20
                Case 1
                    x = Me.x0 + (Me.wPix / 2) - 10
                    y = Me.y0
                Case 2
                    x = Me.x0 + Me.wPix
                    y = Me.y0 - (Me.hPix / 2) - 20
                Case 3
                    x = Me.x0 + (Me.wPix / 2) - 10
                    y = Me.y0 - Me.hPix - 30
            End Select
            g.DrawString(CStr(i + 1), fnt, cb, x, y)
        Next
        fnt.Dispose()
    End Sub


    ''' <summary>
    ''' Draws red (penK) and blue (penB) lines chosen by which cli.Bint entries equal 2, then four
    ''' orange segments in every case. Each If tests all four entries, so at most one block runs,
    ''' and an entry above 2 passes neither "&lt; 2" nor "= 2". When no entry is 2, when all four
    ''' are, or when exactly entries 0 and 2 or exactly 1 and 3 are, only the orange segments
    ''' appear.
    ''' </summary>
    Protected Overrides Sub DisegnaEstInt(ByRef g As Graphics)
        Dim penK As Pen = New Pen(Color.Red, 2)
        Dim penB As Pen = New Pen(Color.Blue, 2)
        Dim x0Int, x1Int, y0Int, y1Int As Single
        ' Only entry 3 is 2: blue runs along ny(5) from the left edge to nx(10) and then up to the
        ' top edge. Red runs along ny(6) to nx(2) and then up to the top edge.
        If mPonte.cli.Bint(0) < 2 And mPonte.cli.Bint(1) < 2 And mPonte.cli.Bint(2) < 2 And mPonte.cli.Bint(3) = 2 Then

            x0Int = Me.x0
            x1Int = nx(10)
            y0Int = ny(5)
            y1Int = ny(5)
            g.DrawLine(penB, x0Int, y0Int, x1Int, y1Int)
            x0Int = x1Int
            y0Int = Me.y0 - Me.hPix
            g.DrawLine(penB, x0Int, y0Int, x1Int, y1Int)
            x0Int = Me.x0
            x1Int = nx(2)
            y0Int = ny(6)
            y1Int = ny(6)
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
            x0Int = x1Int
            y0Int = Me.y0 - Me.hPix
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
        End If
        If mPonte.cli.Bint(0) < 2 And mPonte.cli.Bint(1) < 2 And mPonte.cli.Bint(2) = 2 And mPonte.cli.Bint(3) < 2 Then

            x0Int = nx(2)
            x1Int = Me.x0 + Me.wPix
            y0Int = ny(4)
            y1Int = ny(4)
            g.DrawLine(penB, x0Int, y0Int, x1Int, y1Int)
            x1Int = x0Int
            y0Int = Me.y0 - Me.hPix
            g.DrawLine(penB, x0Int, y0Int, x1Int, y1Int)
            x0Int = nx(10)
            x1Int = Me.x0 + Me.wPix
            y0Int = ny(6) - ny(7) + ny(8)
            y1Int = ny(6) - ny(7) + ny(8)
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
            x1Int = x0Int
            y0Int = Me.y0 - Me.hPix
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
        End If
        If mPonte.cli.Bint(0) < 2 And mPonte.cli.Bint(1) < 2 And mPonte.cli.Bint(2) = 2 And mPonte.cli.Bint(3) = 2 Then
            x0Int = Me.x0
            x1Int = Me.x0 + Me.wPix
            y0Int = ny(5)
            y1Int = ny(5)
            g.DrawLine(penB, x0Int, y0Int, x1Int, y1Int)
            x0Int = Me.x0
            x1Int = nx(2)
            y0Int = ny(6)
            y1Int = ny(6)
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
            x0Int = nx(10)
            x1Int = Me.x0 + Me.wPix
            y0Int = ny(6) - ny(7) + ny(8)
            y1Int = ny(6) - ny(7) + ny(8)
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
        End If
        ' Only entry 1 is 2: blue runs along ny(6) from nx(9) to the right edge and down nx(9) to
        ' the baseline. Red runs along ny(4) from nx(4) and down nx(4) to the baseline.
        If mPonte.cli.Bint(0) < 2 And mPonte.cli.Bint(1) = 2 And mPonte.cli.Bint(2) < 2 And mPonte.cli.Bint(3) < 2 Then
            x0Int = nx(9)
            x1Int = Me.x0 + Me.wPix
            y0Int = ny(6)
            y1Int = ny(6)
            g.DrawLine(penB, x0Int, y0Int, x1Int, y1Int)
            x1Int = x0Int
            y1Int = Me.y0
            g.DrawLine(penB, x0Int, y0Int, x1Int, y1Int)
            x0Int = nx(4)
            x1Int = Me.x0 + Me.wPix
            y0Int = ny(4)
            y1Int = ny(4)
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
            x1Int = x0Int
            y1Int = Me.y0
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
        End If
        ' Entries 1 and 2 are 2: a full-height blue vertical sits at whichever of nx(2) and nx(9)
        ' lies further right. Red verticals run down nx(10) from the top to ny(6), and down nx(4)
        ' from ny(4) to the baseline.
        If mPonte.cli.Bint(0) < 2 And mPonte.cli.Bint(1) = 2 And mPonte.cli.Bint(2) = 2 And mPonte.cli.Bint(3) < 2 Then
            x0Int = Math.Max(nx(2), nx(9))
            x1Int = x0Int
            y0Int = Me.y0 - Me.hPix
            y1Int = Me.y0
            g.DrawLine(penB, x0Int, y0Int, x1Int, y1Int)
            x0Int = nx(10)
            x1Int = x0Int
            y0Int = Me.y0 - Me.hPix
            y1Int = ny(6)
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
            x0Int = nx(4)
            x1Int = x0Int
            y0Int = ny(4)
            y1Int = Me.y0
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
        End If
        If mPonte.cli.Bint(0) < 2 And mPonte.cli.Bint(1) = 2 And mPonte.cli.Bint(2) = 2 And mPonte.cli.Bint(3) = 2 Then
            x0Int = Me.x0
            x1Int = nx(9)
            y0Int = ny(5)
            y1Int = ny(5)
            g.DrawLine(penB, x0Int, y0Int, x1Int, y1Int)
            x0Int = x1Int
            y1Int = Me.y0
            g.DrawLine(penB, x0Int, y0Int, x1Int, y1Int)
            x0Int = Me.x0
            x1Int = nx(4)
            y0Int = ny(6) - ny(7) + ny(8)
            y1Int = ny(6) - ny(7) + ny(8)
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
            x0Int = x1Int
            y1Int = Me.y0
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
        End If

        ' Only entry 0 is 2: this uses the same segments as the case where entries 1, 2 and 3 are
        ' 2, with red and blue swapped.
        If mPonte.cli.Bint(0) = 2 And mPonte.cli.Bint(1) < 2 And mPonte.cli.Bint(2) < 2 And mPonte.cli.Bint(3) < 2 Then
            x0Int = Me.x0
            x1Int = nx(9)
            y0Int = ny(5)
            y1Int = ny(5)
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
            x0Int = x1Int
            y1Int = Me.y0
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
            x0Int = Me.x0
            x1Int = nx(4)
            y0Int = ny(6) - ny(7) + ny(8)
            y1Int = ny(6) - ny(7) + ny(8)
            g.DrawLine(penB, x0Int, y0Int, x1Int, y1Int)
            x0Int = x1Int
            y1Int = Me.y0
            g.DrawLine(penB, x0Int, y0Int, x1Int, y1Int)
        End If
        If mPonte.cli.Bint(0) = 2 And mPonte.cli.Bint(1) < 2 And mPonte.cli.Bint(2) < 2 And mPonte.cli.Bint(3) = 2 Then

            x0Int = nx(3)
            x1Int = x0Int
            y0Int = Me.y0 - Me.hPix
            y1Int = Me.y0
            g.DrawLine(penB, x0Int, y0Int, x1Int, y1Int)
            x0Int = nx(2)
            x1Int = x0Int
            y0Int = Me.y0 - Me.hPix
            y1Int = ny(6) - ny(7) + ny(8)
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
            x0Int = nx(9)
            x1Int = x0Int
            y0Int = ny(3) - ny(4) + ny(5)
            y1Int = Me.y0
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
        End If
        If mPonte.cli.Bint(0) = 2 And mPonte.cli.Bint(1) < 2 And mPonte.cli.Bint(2) = 2 And mPonte.cli.Bint(3) = 2 Then
            x0Int = nx(9)
            x1Int = Me.x0 + Me.wPix
            y0Int = ny(6)
            y1Int = ny(6)
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
            x1Int = x0Int
            y1Int = Me.y0
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
            x0Int = nx(4)
            x1Int = Me.x0 + Me.wPix
            y0Int = ny(4)
            y1Int = ny(4)
            g.DrawLine(penB, x0Int, y0Int, x1Int, y1Int)
            x1Int = x0Int
            y1Int = Me.y0
            g.DrawLine(penB, x0Int, y0Int, x1Int, y1Int)
        End If
        ' Entries 0 and 1 are 2: blue spans the full width along ny(6). Red runs along ny(5) from
        ' the left edge to nx(2), and along ny(4) from nx(10) to the right edge.
        If mPonte.cli.Bint(0) = 2 And mPonte.cli.Bint(1) = 2 And mPonte.cli.Bint(2) < 2 And mPonte.cli.Bint(3) < 2 Then

            x0Int = Me.x0
            x1Int = Me.x0 + Me.wPix
            y0Int = ny(6)
            y1Int = ny(6)
            g.DrawLine(penB, x0Int, y0Int, x1Int, y1Int)
            x0Int = Me.x0
            x1Int = nx(2)
            y0Int = ny(5)
            y1Int = ny(5)
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
            x0Int = nx(10)
            x1Int = Me.x0 + Me.wPix
            y0Int = ny(4)
            y1Int = ny(4)
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
        End If
        If mPonte.cli.Bint(0) = 2 And mPonte.cli.Bint(1) = 2 And mPonte.cli.Bint(2) < 2 And mPonte.cli.Bint(3) = 2 Then

            x0Int = nx(2)
            x1Int = Me.x0 + Me.wPix
            y0Int = ny(4)
            y1Int = ny(4)
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
            x1Int = x0Int
            y0Int = Me.y0 - Me.hPix
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
            x0Int = nx(10)
            x1Int = Me.x0 + Me.wPix
            y0Int = ny(6)
            y1Int = ny(6)
            g.DrawLine(penB, x0Int, y0Int, x1Int, y1Int)
            x1Int = x0Int
            y1Int = Me.y0 - Me.hPix
            g.DrawLine(penB, x0Int, y0Int, x1Int, y1Int)
        End If
        If mPonte.cli.Bint(0) = 2 And mPonte.cli.Bint(1) = 2 And mPonte.cli.Bint(2) = 2 And mPonte.cli.Bint(3) < 2 Then
            x0Int = Me.x0
            x1Int = nx(10)
            y0Int = ny(5)
            y1Int = ny(5)
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
            x0Int = x1Int
            y0Int = Me.y0 - Me.hPix
            g.DrawLine(penK, x0Int, y0Int, x1Int, y1Int)
            x0Int = Me.x0
            x1Int = nx(2)
            y0Int = ny(6)
            y1Int = ny(6)
            g.DrawLine(penB, x0Int, y0Int, x1Int, y1Int)
            x0Int = x1Int
            y1Int = Me.y0 - Me.hPix
            g.DrawLine(penB, x0Int, y0Int, x1Int, y1Int)
        End If
        ' Orange segments are drawn regardless of cli.Bint: on the left edge between ny(5) and
        ' ny(6), on the right edge between ny(4) and ny(6), on the baseline between nx(4) and
        ' nx(9), and on the top edge between nx(2) and nx(10).
        Dim penRe As Pen = New Pen(Color.Orange, 2)
        x0Int = Me.x0
        x1Int = x0Int
        y0Int = ny(5)
        y1Int = ny(6)
        g.DrawLine(penRe, x0Int, y0Int, x1Int, y1Int)
        x0Int = Me.x0 + Me.wPix
        x1Int = x0Int
        y0Int = ny(4)
        y1Int = ny(6)
        g.DrawLine(penRe, x0Int, y0Int, x1Int, y1Int)
        x0Int = nx(4)
        x1Int = nx(9)
        y0Int = Me.y0
        y1Int = Me.y0
        g.DrawLine(penRe, x0Int, y0Int, x1Int, y1Int)
        x0Int = nx(2)
        x1Int = nx(10)
        y0Int = Me.y0 - Me.hPix
        y1Int = Me.y0 - Me.hPix
        g.DrawLine(penRe, x0Int, y0Int, x1Int, y1Int)
        penK.Dispose()
        penB.Dispose()
        penRe.Dispose()
    End Sub
    ''' <summary>
    ''' Rebuilds nx and ny with 13 entries each. nx(i) = x0 + SpessX(i)*mScala grows rightward, and
    ''' ny(i) = y0 - SpessY(i)*mScala moves up the screen because pixel y grows downward. For
    ''' example, x0 50, SpessX(3) 2.5 and mScala 20 give nx(3) = 100. Any bDef other than 1 uses the
    ''' SpessEf arrays instead and moves ny(6) to ny(12) down one pixel.
    ''' </summary>
    Protected Overrides Sub CalcDim(ByVal bDef As Byte)
        ReDim nx(12)
        ReDim ny(12)
        If bDef = 1 Then
            For i As Integer = 0 To 12
                nx(i) = x0 + mPonte.SpessX(i) * mScala
                ny(i) = y0 - mPonte.SpessY(i) * mScala
            Next
        Else
            For i As Integer = 0 To 12
                nx(i) = x0 + mPonte.SpessEfX(i) * mScala
                ny(i) = y0 - mPonte.SpessEfY(i) * mScala
                If i >= 6 Then
                    ny(i) += 1
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Converts the pixel with CoordGrafToFis, then returns {horizontal, vertical} in the scheme
    ''' EvidMat takes. An axis whose physical coordinate is negative stays at -1. Select Case takes
    ''' the first range that matches, so a value exactly on a shared limit such as SpessX(0) falls
    ''' into the earlier band. Inside a band, the loop adds cell thicknesses to the running edge s
    ''' until s reaches the coordinate.
    ''' </summary>
    Public Overrides Function PuntoToInd(ByVal p As Point) As Integer()
        Dim sp() As Double
        sp = CoordGrafToFis(p)
        Dim indPdP As Integer = -1, indVdP As Integer = -1
        With mPonte.nodo
            If sp(0) >= 0 Then
                Select Case sp(0)
                    Case 0 To mPonte.SpessX(0) 'parete sx
                        indVdP = 0
                    ' Example: SpessX(0) 0.1 and left widths 0.2 (column N+Nadd+1) then 0.3
                    ' (column N+Nadd). For sp(0) 0.4, the loop starts at index 1 with s 0.3, moves
                    ' past it to index 2 with s 0.6, and stops.
                    Case mPonte.SpessX(0) To mPonte.SpessX(1) 'parete additivi dx
                        Dim s As Double = mPonte.SpessX(0) + .mat(0, .N + .Nadd + .Nadd1 - 1).Spess
                        indVdP = 1
                        Do While sp(0) > s
                            indVdP += 1
                            s += .mat(0, .N + .Nadd + .Nadd1 - indVdP).Spess
                        Loop
                    Case mPonte.SpessX(1) To mPonte.SpessX(4) 'struttura inferiore
                        Dim s As Double = mPonte.SpessX(1) + mPonte.ParInf.materiali(0).Spess
                        indVdP = .Nadd1 + 1
                        Do While sp(0) > s
                            indVdP += 1
                            s += mPonte.ParInf.materiali(indVdP - .Nadd1 - 1).Spess
                        Loop
                    Case mPonte.SpessX(4) To mPonte.SpessX(5) 'additivi sx
                        Dim s As Double = mPonte.SpessX(4) + .mat(0, .N).Spess
                        indVdP = .N + .Nadd1 + 1
                        Do While sp(0) > s
                            indVdP += 1
                            s += .mat(0, indVdP - .Nadd1 - 1).Spess
                        Loop
                    ' Anything beyond SpessX(5) counts as the right strip.
                    Case Else
                        indVdP = .N + .Nadd + .Nadd1 + 1 'parete dx
                End Select
            End If
            ' Small sp(1) maps to the index EvidMat places on the baseline, and the Else case maps
            ' to index 0 at the top, so the physical vertical coordinate is read as growing
            ' upward.
            If sp(1) >= 0 Then
                Select Case sp(1)
                    Case 0 To mPonte.SpessY(0) 'trave sup
                        indPdP = .M + .Madd1 + .Madd + 1
                    ' Rows M+Madd-1 down to M, walked upward, with the index counting down from
                    ' M+Madd+Madd1.
                    Case mPonte.SpessY(0) To mPonte.SpessY(3) 'additivi sopra
                        Dim s As Double = mPonte.SpessY(0) + .mat(.M + .Madd - 1, 0).Spess
                        indPdP = .M + .Madd + .Madd1
                        Dim ind As Integer = 1
                        Do While sp(1) > s
                            indPdP -= 1
                            ind += 1
                            s += .mat(.M + .Madd - ind, 0).Spess
                        Loop
                    ' Wall rows are walked upward from the last SolDx material, with the index
                    ' counting down from M+Madd1 to reach wall row 0 at Madd1+1.
                    Case mPonte.SpessY(3) To mPonte.SpessY(6) 'solletta dx
                        Dim s As Double = mPonte.SpessY(3) + mPonte.SolDx.materiali(mPonte.SolDx.materiali.Count - 1).Spess
                        indPdP = .M + .Madd1
                        Do While sp(1) > s
                            indPdP -= 1
                            s += mPonte.SolDx.materiali(indPdP - .Madd1 - 1).Spess
                        Loop
                    ' Rows above the wall block are walked upward from row M+Madd. The loop exits
                    ' at index 0 before adding a row beyond M+Madd+Madd1-1.
                    Case mPonte.SpessY(6) To mPonte.SpessY(9) 'additivi sotto
                        Dim s As Double = mPonte.SpessY(6) + .mat(.M + .Madd, 0).Spess
                        indPdP = .Madd1
                        Do While sp(1) > s
                            indPdP -= 1
                            If indPdP = 0 Then Exit Do
                            s += .mat(.M + .Madd + .Madd1 - indPdP, 0).Spess
                        Loop
                    Case Else
                        indPdP = 0 'solletta dx
                End Select
            End If
        End With

        Return {indVdP, indPdP}

    End Function
    ''' <summary>
    ''' Returns False only when x lies between the left and right limits set for the horizontal band
    ''' that contains y. The bands run between successive ny values, from ny(12) down to the
    ''' baseline. The band from 0 to ny(12), and any y above 0 or below y0, always give True. The
    ''' tests assume ny(12) &lt;= ny(11) &lt;= ... &lt;= ny(0) &lt;= y0, and a y on a shared limit
    ''' is judged by the upper band.
    ''' </summary>
    Protected Overrides Function VerBordo(ByVal x As Single, ByVal y As Single) As Boolean
        Dim ris As Boolean = False
        Dim t As Single = y
        If t >= 0 AndAlso t <= ny(12) Then
            ris = True
        ElseIf t >= ny(12) AndAlso t <= ny(11) Then
            If x < nx(2) Or x > nx(10) Then
                ris = True
            Else
                ris = False
            End If
        ElseIf t >= ny(11) AndAlso t <= ny(10) Then
            If x < nx(7) Or x > nx(10) Then
                ris = True
            Else
                ris = False
            End If
        ElseIf t >= ny(10) AndAlso t <= ny(9) Then
            If x < nx(2) Or x > nx(11) Then
                ris = True
            Else
                ris = False
            End If
        ElseIf t >= ny(9) AndAlso t <= ny(8) Then
            If x < nx(7) Or x > nx(11) Then
                ris = True
            Else
                ris = False
            End If
        ElseIf t >= ny(8) AndAlso t <= ny(7) Then
            If x < nx(7) Or x > nx(12) Then
                ris = True
            Else
                ris = False
            End If
        ElseIf t >= ny(7) AndAlso t <= ny(6) Then
            If x < x0 Or x > nx(11) Then
                ris = True
            Else
                ris = False
            End If
        ElseIf t >= ny(6) AndAlso t <= ny(5) Then
            If x < x0 Or x > nx(6) Then
                ris = True
            Else
                ris = False
            End If
        ElseIf t >= ny(5) AndAlso t <= ny(4) Then
            If x < nx(0) Or x > nx(6) Then
                ris = True
            Else
                ris = False
            End If
        ElseIf t >= ny(4) AndAlso t <= ny(3) Then
            ' The right limit is nx(5) when it lies right of nx(10), and nx(4) otherwise. These
            ' are the same two limits DisegnaBordi chooses between for wall 2.
            Dim dum As Single = nx(4)
            If nx(5) > nx(10) Then
                dum = nx(5)
            End If
            If x < x0 Or x > dum Then
                ris = True
            Else
                ris = False
            End If
        ElseIf t >= ny(3) AndAlso t <= ny(2) Then
            If x < nx(0) Or x > nx(5) Then
                ris = True
            Else
                ris = False
            End If
        ElseIf t >= ny(2) AndAlso t <= ny(1) Then
            If x < nx(0) Or x > nx(4) Then
                ris = True
            Else
                ris = False
            End If
        ElseIf t >= ny(1) AndAlso t <= ny(0) Then
            If x < nx(9) Or x > nx(5) Then
                ris = True
            Else
                ris = False
            End If
        ElseIf t >= ny(0) AndAlso t <= Me.y0 Then
            If x < nx(9) Or x > nx(4) Then
                ris = True
            Else
                ris = False
            End If
        Else
            ris = True
        End If
        Return ris
    End Function

End Class
