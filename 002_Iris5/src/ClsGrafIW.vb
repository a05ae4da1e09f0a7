''' <summary>
''' Draws and hit-tests a T-shaped section: a full-width band of SolDx layers across the top, from
''' y0 - hPix down to ny(0), and below it a column of ParInf materials between nx(0) and nx(1)
''' reaching y0, with extra node columns from mPonte.nodo on either side of the column and extra
''' rows beneath the top band. CalcDim fills the break points nx and ny, which the drawing,
''' labelling and hit-test methods all read. DisegnaPonteMat paints the cells left to right and top
''' to bottom, EvidMat outlines one cell on img from a column and row index, and PuntoToInd turns a
''' pixel into the same indices returned as {row, column}. The three boundaries take their state
''' from mPonte.cli.Bint(0..2), and the colour and edge logic treats values 10 to 12 like 0 to 2.
''' </summary>
Public Class ClsGrafIW
    Inherits ClsGraf


    Public Sub New(ByRef po As ClsPonte)
        MyBase.New(po)
    End Sub


    ''' <summary>
    ''' Numbers the three section edges that DisegnaEstInt strokes in orange: 1 just left of x0 at
    ''' mid-height of the top band, 2 under the centre of the column at y0, and 3 just right of the
    ''' right edge. The -20 and -10 offsets roughly centre the 20-point digits on those points.
    ''' </summary>
    Protected Overrides Sub ScriviNumStrutt(ByRef g As Graphics)
        Dim coBru As Brush = Brushes.Black
        Dim myfontaccesso As New Font("Microsoft sans serif", 20, FontStyle.Bold)
        Dim X, Y As Single
        For i = 0 To 2
            coBru = Brushes.Black
            Select Case i
                Case 0
                    X = x0 - 20
                    Y = (ny(0) + ny(1)) / 2 - 20
                Case 1
                    X = (nx(0) + nx(1)) / 2 - 10
                    Y = y0
                Case 2
                    X = x0 + wPix
                    Y = (ny(0) + ny(1)) / 2 - 20
            End Select
            g.DrawString((i + 1).ToString, myfontaccesso, coBru, X, Y)
        Next
        myfontaccesso.Dispose()
    End Sub

    ''' <summary>
    ''' Draws red (penTrave) and blue (penPilastro) outlines whose layout depends on which
    ''' boundaries are in state 2. Only the six mixed combinations draw here. When no boundary or
    ''' every boundary is in state 2, only the orange edges at the end are drawn.
    ''' </summary>
    Protected Overrides Sub DisegnaEstInt(ByRef g As Graphics)
        Dim penTrave As New Pen(Color.Red, 2)
        Dim penPilastro As New Pen(Color.Blue, 2)
        Dim xp, x2p, yp, y2p As Single
        'Ridimesiona indici - Part3 - 20/08/2014
        Dim ipo(2) As Integer
        ' Folds the codes above 2 down by 10 so the tests below treat them alike, e.g. Bint = 12
        ' gives ipo = 2 and Bint = 10 gives 0.
        For k As Integer = 0 To 2
            ipo(k) = mPonte.cli.Bint(k)
            If ipo(k) > 2 Then ipo(k) -= 10
        Next k
        '-----
        If ipo(0) < 2 And ipo(1) < 2 And ipo(2) = 2 Then
            ' With only boundary 2 in state 2: blue along the top from nx(0) to the right edge and
            ' down x = nx(0) to y0, red along y = ny(0) from nx(1) to the right edge and down x =
            ' nx(1).
            xp = nx(0)
            x2p = x0 + wPix
            yp = y0 - hPix
            y2p = y0 - hPix
            g.DrawLine(penPilastro, xp, yp, x2p, y2p)
            ' Setting the end x equal to the start x turns the next segment into a vertical drop
            ' from the same start point; the later branches use the same trick.
            x2p = xp
            y2p = y0
            g.DrawLine(penPilastro, xp, yp, x2p, y2p)
            xp = nx(1)
            x2p = x0 + wPix
            yp = ny(0)
            y2p = yp
            g.DrawLine(penTrave, xp, yp, x2p, y2p)
            x2p = xp
            y2p = y0
            g.DrawLine(penTrave, xp, yp, x2p, y2p)
        End If
        If ipo(0) < 2 And ipo(1) = 2 And ipo(2) < 2 Then
            xp = x0
            x2p = nx(1)
            yp = y0 - hPix
            y2p = y0 - hPix
            g.DrawLine(penPilastro, xp, yp, x2p, y2p)
            xp = x2p
            y2p = y0
            g.DrawLine(penPilastro, xp, yp, x2p, y2p)
            xp = x0
            x2p = nx(0)
            yp = ny(0)
            y2p = yp
            g.DrawLine(penTrave, xp, yp, x2p, y2p)
            xp = x2p
            y2p = y0
            g.DrawLine(penTrave, xp, yp, x2p, y2p)
        End If
        If ipo(0) < 2 And ipo(1) = 2 And ipo(2) = 2 Then
            xp = x0
            x2p = x0 + wPix
            yp = y0 - hPix
            y2p = y0 - hPix
            g.DrawLine(penPilastro, xp, yp, x2p, y2p)
            xp = x0
            x2p = nx(0)
            yp = ny(0)
            y2p = yp
            g.DrawLine(penTrave, xp, yp, x2p, y2p)
            xp = nx(1)
            x2p = x0 + wPix
            g.DrawLine(penTrave, xp, yp, x2p, y2p)
        End If
        If ipo(0) = 2 And ipo(1) < 2 And ipo(2) < 2 Then
            xp = x0
            x2p = x0 + wPix
            yp = y0 - hPix
            y2p = y0 - hPix
            g.DrawLine(penTrave, xp, yp, x2p, y2p)
            xp = x0
            x2p = nx(0)
            yp = ny(0)
            y2p = yp
            g.DrawLine(penPilastro, xp, yp, x2p, y2p)
            xp = nx(1)
            x2p = x0 + wPix
            g.DrawLine(penPilastro, xp, yp, x2p, y2p)
        End If
        If ipo(0) = 2 And ipo(1) < 2 And ipo(2) = 2 Then
            xp = x0
            x2p = nx(1)
            yp = y0 - hPix
            y2p = y0 - hPix
            g.DrawLine(penTrave, xp, yp, x2p, y2p)
            xp = x2p
            y2p = y0
            g.DrawLine(penTrave, xp, yp, x2p, y2p)
            xp = x0
            x2p = nx(0)
            yp = ny(0)
            y2p = yp
            g.DrawLine(penPilastro, xp, yp, x2p, y2p)
            xp = x2p
            y2p = y0
            g.DrawLine(penPilastro, xp, yp, x2p, y2p)
        End If
        If ipo(0) = 2 And ipo(1) = 2 And ipo(2) < 2 Then
            xp = nx(0)
            x2p = x0 + wPix
            yp = y0 - hPix
            y2p = y0 - hPix
            g.DrawLine(penTrave, xp, yp, x2p, y2p)
            x2p = xp
            y2p = y0
            g.DrawLine(penTrave, xp, yp, x2p, y2p)
            xp = nx(1)
            x2p = x0 + wPix
            yp = ny(0)
            y2p = yp
            g.DrawLine(penPilastro, xp, yp, x2p, y2p)
            x2p = xp
            y2p = y0
            g.DrawLine(penPilastro, xp, yp, x2p, y2p)
        End If

        ' The orange segments are drawn in every case and after the coloured ones, so they sit on
        ' top: both vertical ends of the top band and the bottom of the column at y0.
        Dim tboaPen As New Pen(Color.Orange, 2)
        xp = x0
        x2p = xp
        yp = y0 - hPix
        y2p = ny(0)
        g.DrawLine(tboaPen, xp, yp, x2p, y2p)
        xp = x0 + wPix
        x2p = xp
        yp = y0 - hPix
        y2p = ny(0)
        g.DrawLine(tboaPen, xp, yp, x2p, y2p)
        xp = nx(0)
        x2p = nx(1)
        yp = y0
        y2p = yp
        g.DrawLine(tboaPen, xp, yp, x2p, y2p)
        penTrave.Dispose()
        penPilastro.Dispose()
        tboaPen.Dispose()

    End Sub

    ''' <summary>
    ''' Adds DisegnaLinee strokes along each boundary whose state is neither 0 nor 10. The code
    ''' passes 1 for runs extending right of the start point, -1 for the run from nx(0) back towards
    ''' x0, and 2 for the vertical runs of length y0 - ny(0).
    ''' </summary>
    Protected Overrides Sub DisegnaLineeFlusso(ByRef g As Graphics)
        Dim lun As Double
        Dim x, y As Single
        ' DX
        If mPonte.cli.Bint(0) <> 0 And Not mPonte.cli.Bint(0) = 10 Then
            x = x0 : y = y0 - hPix
            lun = wPix
            DisegnaLinee(lun, x, y, 1, g)
        End If
        'SX
        If mPonte.cli.Bint(1) <> 0 And Not mPonte.cli.Bint(1) = 10 Then
            'Verticale
            lun = y0 - ny(0)
            x = nx(0)
            ' The vertical runs start one pixel above ny(0), the same start point DisegnaBordi
            ' uses for the matching edges.
            y = ny(0) - 1
            DisegnaLinee(lun, x, y, 2, g)
            'Orizzontale
            lun = nx(0) - x0
            ' Keeps the start point at nx(0), ny(0) - 1 with length nx(0) - x0, so the horizontal
            ' run covers the step between x0 and the column.
            DisegnaLinee(lun, x, y, -1, g)
        End If
        'INT
        If mPonte.cli.Bint(2) <> 0 And Not mPonte.cli.Bint(2) = 10 Then
            'Verticale
            lun = y0 - ny(0)
            x = nx(1)
            y = ny(0) - 1
            DisegnaLinee(lun, x, y, 2, g)
            'Orizzontale
            lun = nx(0) - x0 : lun = nx(2) - nx(1)
            ' Horizontal run from nx(1) to nx(2), the right edge, along the step under the top
            ' band.
            DisegnaLinee(lun, x, y, 1, g)
        End If

    End Sub


    ''' <summary>
    ''' Lets the base draw first, then fills every material cell through DisegnaMat and finishes
    ''' with CompletaGraf. Node column widths are read from row 0 of mPonte.nodo.mat and row heights
    ''' from column 0, while each cell's colour comes from the cell itself.
    ''' </summary>
    Public Overrides Sub DisegnaPonteMat(ByVal dimX As Integer, ByVal dimY As Integer, ByVal bCol As Byte, Optional ByRef g As Graphics = Nothing)
        Dim solidBrush As SolidBrush
        Dim xi, xf As Single
        Dim yp, ya As Single
        MyBase.DisegnaPonteMat(dimX, dimY, bCol, g)

        '----------------
        ' PARAMENTO DX
        '.................
        ya = y0 - hPix
        ' One pass per SolDx layer, with ya carrying the bottom of the previous layer, e.g. with
        ' mScala = 100 and layers 0.2 and 0.3 thick, the second spans y0 - hPix + 20 to y0 - hPix
        ' + 50. The pass also reads SolSx.materiali(j), so SolSx needs at least as many layers as
        ' SolDx.
        For j As Integer = 0 To mPonte.SolDx.materiali.Count - 1
            yp = ya
            ya = yp + mPonte.SolDx.materiali(j).Spess * mScala
            'Materiale SX
            xi = x0 : xf = xi + mPonte.SolSx.Lungh * mScala
            solidBrush = New SolidBrush(mPonte.SolSx.materiali(j).Colore)
            DisegnaMat(g, bCol, solidBrush, xi, xf, yp, ya)
            solidBrush.Dispose()
            ' Extra left columns are laid out from index Nadd1 - 1 down to 0, so the one stored
            ' last sits next to the left strip. EvidMat, PuntoToInd and ScriviNumeri count them in
            ' this same order.
            For k As Integer = mPonte.nodo.Nadd1 - 1 To 0 Step -1
                xi = xf : xf = xi + mPonte.nodo.mat(0, mPonte.nodo.N + mPonte.nodo.Nadd + k).Spess * mScala
                solidBrush = New SolidBrush(mPonte.nodo.mat(j, mPonte.nodo.N + mPonte.nodo.Nadd + k).Colore)
                DisegnaMat(g, bCol, solidBrush, xi, xf, yp, ya)
                solidBrush.Dispose()
            Next
            '' Int
            For k As Integer = 0 To mPonte.ParInf.materiali.Count - 1
                ' Interior cells take their widths from ParInf but their colours from node row j,
                ' so each layer can colour each interior cell differently.
                xi = xf : xf = xi + mPonte.ParInf.materiali(k).Spess * mScala
                solidBrush = New SolidBrush(mPonte.nodo.mat(j, k).Colore)
                DisegnaMat(g, bCol, solidBrush, xi, xf, yp, ya)
                solidBrush.Dispose()
            Next
            For k As Integer = 0 To mPonte.nodo.Nadd - 1
                xi = xf : xf = xi + mPonte.nodo.mat(0, mPonte.nodo.N + k).Spess * mScala
                solidBrush = New SolidBrush(mPonte.nodo.mat(j, mPonte.nodo.N + k).Colore)
                DisegnaMat(g, bCol, solidBrush, xi, xf, yp, ya)
                solidBrush.Dispose()
            Next
            ' The last strip of the row is stretched to x0 + wPix instead of summed, so the row
            ' always ends exactly at the right edge.
            xi = xf : xf = x0 + wPix
            solidBrush = New SolidBrush(mPonte.SolDx.materiali(j).Colore)
            DisegnaMat(g, bCol, solidBrush, xi, xf, yp, ya)
            solidBrush.Dispose()
        Next
        '--------------------
        ' PARAMENTO INFERIORE
        '....................

        For i As Integer = mPonte.nodo.M To mPonte.nodo.M + mPonte.nodo.Madd - 1
            ' Extra rows below the top band cover only the column, starting at nx(0) and crossing
            ' the ParInf widths, with each row's height taken from mat(i, 0).
            yp = ya
            ya = yp + mPonte.nodo.mat(i, 0).Spess * mScala
            xf = nx(0)
            For j As Integer = 0 To mPonte.ParInf.materiali.Count - 1
                xi = xf
                xf = xi + mPonte.ParInf.materiali(j).Spess * mScala
                solidBrush = New SolidBrush(mPonte.nodo.mat(i, j).Colore)
                DisegnaMat(g, bCol, solidBrush, xi, xf, yp, ya)
                solidBrush.Dispose()
            Next
        Next
        ' The final band runs from the last extra row down to y0 and uses the plain ParInf
        ' colours.
        yp = ya : ya = y0
        xf = nx(0)
        For j As Integer = 0 To mPonte.ParInf.materiali.Count - 1
            xi = xf
            xf = xi + mPonte.ParInf.materiali(j).Spess * mScala
            solidBrush = New SolidBrush(mPonte.ParInf.materiali(j).Colore)
            DisegnaMat(g, bCol, solidBrush, xi, xf, yp, ya)
            solidBrush.Dispose()
        Next
        '-----
        CompletaGraf(bCol, g)
    End Sub

    ''' <summary>
    ''' Outlines one cell with a 3-pixel black rectangle drawn straight onto img, and does nothing
    ''' for a negative index. Columns: 0 the left strip, 1 to Nadd1 the extra left columns, then the
    ''' ParInf materials, then the Nadd extra right columns, then one index for the right strip.
    ''' Rows: the SolDx layers, then M to M + Madd - 1, then M + Madd for the bottom band.
    ''' </summary>
    Public Overrides Sub EvidMat(ByVal indX As Integer, ByVal indY As Integer)
        If indX < 0 Or indY < 0 Then Exit Sub
        Dim graf As Graphics = Graphics.FromImage(img)
        Dim lun As Double
        Dim X, X2, Y, Y2 As Single
        Select Case indX
            Case 0
                X = x0 : X2 = X + mPonte.SpessX(0) * mScala
            Case 1 To mPonte.nodo.Nadd1
                lun = mPonte.SpessX(0)
                ' With Nadd1 = 2, indX = 2 adds the width of column N + Nadd + 1 to SpessX(0) and
                ' outlines column N + Nadd, matching the reversed order the cells are painted in.
                For i As Integer = 0 To indX - 2
                    lun += mPonte.nodo.mat(0, mPonte.nodo.N + mPonte.nodo.Nadd + mPonte.nodo.Nadd1 - 1 - i).Spess
                Next
                X = x0 + lun * mScala
                X2 = X + mPonte.nodo.mat(0, mPonte.nodo.N + mPonte.nodo.Nadd + mPonte.nodo.Nadd1 - indX).Spess * mScala
            Case mPonte.nodo.Nadd1 + 1 To mPonte.ParInf.materiali.Count + mPonte.nodo.Nadd1
                ' ParInf cells start at SpessX(1) and add the widths of the materials before
                ' material indX - Nadd1 - 1.
                lun = mPonte.SpessX(1)
                For k As Integer = 0 To indX - mPonte.nodo.Nadd1 - 2
                    lun += mPonte.ParInf.materiali(k).Spess
                Next
                X = x0 + lun * mScala
                X2 = X + mPonte.ParInf.materiali(indX - mPonte.nodo.Nadd1 - 1).Spess * mScala
            Case mPonte.ParInf.materiali.Count + mPonte.nodo.Nadd1 + 1 To mPonte.ParInf.materiali.Count + mPonte.nodo.Nadd1 + mPonte.nodo.Nadd
                lun = mPonte.SpessX(2)
                For k As Integer = 0 To indX - mPonte.nodo.Nadd1 - mPonte.nodo.N - 2
                    lun += mPonte.nodo.mat(0, mPonte.nodo.N + k).Spess
                Next
                X = x0 + lun * mScala
                X2 = X + mPonte.nodo.mat(0, indX - mPonte.nodo.Nadd1 - 1).Spess * mScala
            Case mPonte.ParInf.materiali.Count + mPonte.nodo.Nadd1 + mPonte.nodo.Nadd + 1
                ' The right strip spans from SpessX(3) to the right edge.
                X = x0 + mPonte.SpessX(3) * mScala
                X2 = x0 + wPix
        End Select
        Select Case indY
            Case 0 To mPonte.SolDx.materiali.Count - 1
                ' SolDx rows are measured down from the top edge by summing the layers above indY.
                lun = 0
                For j As Integer = 0 To indY - 1
                    lun += mPonte.SolDx.materiali(j).Spess
                Next
                Y = y0 - hPix + mScala * lun
                Y2 = Y + mScala * mPonte.SolDx.materiali(indY).Spess
            Case mPonte.nodo.M To mPonte.nodo.M + mPonte.nodo.Madd - 1
                ' Extra rows start below the whole SolDx thickness.
                lun = mPonte.SolDx.Spess
                For i As Integer = 0 To indY - mPonte.nodo.M - 1
                    lun += mPonte.nodo.mat(mPonte.nodo.M + i, 0).Spess
                Next
                Y = y0 - hPix + lun * mScala
                Y2 = Y + mPonte.nodo.mat(indY, 0).Spess * mScala
            Case mPonte.nodo.M + mPonte.nodo.Madd
                ' The bottom band reaches from ParInf.Lungh above y0 down to y0.
                Y = y0 - mPonte.ParInf.Lungh * mScala
                Y2 = y0
        End Select
        Dim pen As New Pen(Color.Black, 3)
        graf.DrawRectangle(pen, X, Y, X2 - X, Y2 - Y)
        pen.Dispose()
        graf.Dispose()
    End Sub


    ''' <summary>
    ''' Maps a pixel to {row, column}, the reverse of EvidMat's argument order. It uses the physical
    ''' coordinates from CoordGrafToFis, which the cases below read as x from the left edge and y
    ''' upward from the bottom. An entry stays -1 when its coordinate is negative.
    ''' </summary>
    Public Overrides Function PuntoToInd(ByVal p As Point) As Integer()
        Dim ind(1) As Integer
        ind(0) = -1 : ind(1) = -1
        Dim pb() As Double = CoordGrafToFis(p)
        '  COORDINATA X 
        If pb(0) >= 0 Then
            ' Select Case takes the first matching range, so a point exactly on a shared limit
            ' such as SolSx.Lungh falls in the earlier cell.
            Select Case pb(0)
                Case 0 To mPonte.SolSx.Lungh
                    ind(1) = 0
                Case mPonte.SolSx.Lungh To mPonte.SpessX(1)
                    Dim lim As Double = mPonte.SolSx.Lungh + mPonte.nodo.mat(0, mPonte.nodo.N + mPonte.nodo.Nadd + mPonte.nodo.Nadd1 - 1).Spess
                    ind(1) = 1
                    ' Walks right through the extra left columns in painted order until the
                    ' running limit passes the point, e.g. with SolSx.Lungh = 1 and widths 0.2
                    ' then 0.3, x = 1.35 ends at index 2.
                    While pb(0) > lim
                        ind(1) += 1
                        lim += mPonte.nodo.mat(0, mPonte.nodo.N + mPonte.nodo.Nadd + mPonte.nodo.Nadd1 - ind(1)).Spess
                    End While
                Case mPonte.SpessX(1) To mPonte.SpessX(2)
                    Dim lim As Double = mPonte.SpessX(1) + mPonte.ParInf.materiali(0).Spess
                    ind(1) = mPonte.nodo.Nadd1 + 1
                    While pb(0) > lim
                        ind(1) += 1
                        ' This count check ends the walk before reading past the last ParInf
                        ' material when the point lies beyond their total width.
                        If ind(1) - mPonte.nodo.Nadd1 > mPonte.ParInf.materiali.Count Then
                            Exit While
                        End If
                        lim += mPonte.ParInf.materiali(ind(1) - mPonte.nodo.Nadd1 - 1).Spess
                    End While
                Case mPonte.SpessX(2) To mPonte.SpessX(3)
                    ind(1) = mPonte.ParInf.materiali.Count + mPonte.nodo.Nadd1 + 1
                    Dim lim As Double = mPonte.SpessX(2) + mPonte.nodo.mat(0, mPonte.nodo.N).Spess
                    While pb(0) > lim
                        ind(1) += 1
                        lim += mPonte.nodo.mat(0, ind(1) - mPonte.nodo.Nadd1 - 1).Spess
                    End While
                Case Else
                    ' Anything beyond SpessX(3) is the right strip, the highest column index.
                    ind(1) = mPonte.ParInf.materiali.Count + mPonte.nodo.Nadd1 + mPonte.nodo.Nadd + 1
            End Select
        End If
        'COORDINATA Y 
        If pb(1) >= 0 Then
            Select Case pb(1)
                Case 0 To mPonte.ParInf.Lungh
                    ' The bottom band's row index is SolDx count + Madd, one past the extra rows.
                    ind(0) = mPonte.SolDx.materiali.Count + mPonte.nodo.Madd
                Case mPonte.ParInf.Lungh To mPonte.SpessY(1)
                    Dim lim As Double = mPonte.ParInf.Lungh + mPonte.nodo.mat(mPonte.nodo.M + mPonte.nodo.Madd - 1, 0).Spess
                    ' Extra rows are walked upward from the lowest, so the index falls as the
                    ' limit grows.
                    ind(0) = mPonte.SolDx.materiali.Count + mPonte.nodo.Madd - 1
                    While pb(1) > lim
                        ind(0) -= 1
                        lim += mPonte.nodo.mat(ind(0), 0).Spess
                    End While
                Case Else
                    Dim lim As Double = mPonte.SpessY(1) + mPonte.SolDx.materiali(mPonte.SolDx.materiali.Count - 1).Spess
                    ind(0) = mPonte.SolDx.materiali.Count - 1
                    ' SolDx layers are walked upward from the bottom layer, and the ind(0) > 0
                    ' guard leaves points above the top edge in layer 0.
                    While pb(1) > lim AndAlso ind(0) > 0
                        ind(0) -= 1
                        lim += mPonte.SolDx.materiali(ind(0)).Spess
                    End While
            End Select
        End If
        Return ind
    End Function


    ''' <summary>
    ''' Writes 1-based cell numbers in 8-point type: row numbers inside the right edge and column
    ''' numbers just above y0. It then adds the edge numbers and the size-20 surround numbers.
    ''' </summary>
    Protected Overrides Sub ScriviNumeri(ByRef g As Graphics)
        Dim gotgf As New Font("Microsoft sans serif", 8)
        Dim x, y, x2, y2 As Single
        x = x0 + wPix - 10
        y = y0 - hPix + mPonte.SolDx.Spess * mScala
        ' Extra rows are numbered after the SolDx layers, e.g. with three layers the first extra
        ' row shows 4.
        For i As Integer = 0 To mPonte.nodo.Madd - 1
            y2 = y + mPonte.nodo.mat(mPonte.nodo.M + i, 0).Spess * mScala
            g.DrawString((mPonte.SolDx.materiali.Count + i + 1).ToString, gotgf, Brushes.Black, x, (y + y2) / 2 - gotgf.Size)
            y = y2
        Next
        y = y0 - hPix
        x = x0 + wPix - 10
        For i = 0 To mPonte.SolDx.materiali.Count - 1
            y2 = y + mPonte.SolDx.materiali(i).Spess * mScala
            ' Each SolDx label moves 10 pixels further left than the last, so labels of thin
            ' layers do not print over each other.
            x -= 10
            g.DrawString((i + 1).ToString, gotgf, Brushes.Black, x, (y + y2) / 2 - gotgf.Size)
            y = y2
        Next
        'NODI
        ''''''''''''''''''''''''''
        y = y0 - 10
        ' DX
        x = x0 + mPonte.SolSx.Lungh * mScala
        ' Extra left columns are numbered 1 to Nadd1 in the reversed storage order they are
        ' painted in.
        For i = 0 To mPonte.nodo.Nadd1 - 1
            x2 = x + mPonte.nodo.mat(0, mPonte.nodo.N + mPonte.nodo.Nadd + mPonte.nodo.Nadd1 - 1 - i).Spess * mScala
            g.DrawString((i + 1).ToString, gotgf, Brushes.Black, (x + x2) / 2 - gotgf.Size / 2, y)
            x = x2
        Next
        ' Skips the ParInf width to reach the extra right columns, which are numbered from Nadd1 +
        ' N + 1.
        x = x + mPonte.ParInf.Spess * mScala
        For i = 0 To mPonte.nodo.Nadd - 1
            x2 = x + mPonte.nodo.mat(0, mPonte.nodo.N + i).Spess * mScala
            g.DrawString((mPonte.nodo.Nadd1 + mPonte.nodo.N + i + 1).ToString, gotgf, Brushes.Black, (x + x2) / 2 - gotgf.Size / 2, y)
            x = x2
        Next
        ' INT
        x = x0 + mPonte.SpessX(1) * mScala
        For i = 0 To mPonte.ParInf.materiali.Count - 1
            x2 = x + mPonte.ParInf.materiali(i).Spess * mScala
            ' Interior labels climb 10 pixels each, staggering them the same way.
            y -= 10
            g.DrawString((i + mPonte.nodo.Nadd1 + 1).ToString, gotgf, Brushes.Black, (x + x2) / 2 - gotgf.Size / 2, y)
            x = x2
        Next
        gotgf.Dispose()
        ScriviNumStrutt(g)
        ScriviNumAmb(g, 20)
    End Sub

    ''' <summary>
    ''' Strokes each boundary with the pen DefColPenna gives for its Bint state: boundary 0 along
    ''' the top edge, boundary 1 as the drop at nx(0) plus the step back to x0, and boundary 2 as
    ''' the drop at nx(1) plus the step to nx(2). It then labels the ends with ScriviAB.
    ''' </summary>
    Protected Overrides Sub DisegnaBordi(ByRef g As Graphics)
        Dim koPen As Pen
        Dim lun As Single
        Dim x, y As Single
        Dim vo, ou, fo As Integer
        ' SX
        koPen = DefColPenna(mPonte.cli.Bint(0), vo, ou, fo)
        x = x0 : y = y0 - hPix
        lun = wPix
        g.DrawLine(koPen, x, y, x + lun, y)
        'DX
        'Verticale
        koPen = DefColPenna(mPonte.cli.Bint(1), vo, ou, fo)
        lun = y0 - ny(0)
        x = nx(0)
        y = ny(0) - 1
        g.DrawLine(koPen, x, y, x, y + lun)
        'Orizzontale
        lun = nx(0) - x0
        g.DrawLine(koPen, x - lun, y, x, y)
        'INT
        'Verticale
        koPen = DefColPenna(mPonte.cli.Bint(2), vo, ou, fo)
        lun = y0 - ny(0)
        x = nx(1)
        y = ny(0) - 1
        g.DrawLine(koPen, x, y, x, y + lun)
        'Orizzontale
        lun = nx(0) - x0 : lun = nx(2) - nx(1)
        g.DrawLine(koPen, x, y, x + lun, y)

        ScriviAB(g)

    End Sub
    ''' <summary>
    ''' Marks both ends of each boundary with A and B in that boundary's DefColBrush colour.
    ''' Subtracting the font size plus 5 pixels pulls the letters at the top and right ends back
    ''' inside the drawing.
    ''' </summary>
    Protected Overrides Sub ScriviAB(ByRef g As Graphics)
        Dim X, Y As Single
        Dim myfontaccesso As New Font("Microsoft sans serif", 10, FontStyle.Bold)
        Dim solidBrush As Brush = Brushes.Black
        Dim vo, ou, fo As Integer
        For i = 0 To 2
            solidBrush = DefColBrush(mPonte.cli.Bint(i), vo, ou, fo)
            Select Case i
                Case 0
                    X = x0
                    Y = y0 - hPix - myfontaccesso.Size - 5
                    g.DrawString("A", myfontaccesso, solidBrush, X, Y)
                    X = x0 + wPix - myfontaccesso.Size - 5
                    Y = y0 - hPix - myfontaccesso.Size - 5
                    g.DrawString("B", myfontaccesso, solidBrush, X, Y)
                Case 1
                    X = x0
                    Y = ny(0)
                    g.DrawString("A", myfontaccesso, solidBrush, X, Y)
                    X = nx(0) - myfontaccesso.Size - 5
                    Y = y0 - myfontaccesso.Size
                    g.DrawString("B", myfontaccesso, solidBrush, X, Y)
                Case 2
                    X = nx(1)
                    Y = y0 - myfontaccesso.Size
                    g.DrawString("A", myfontaccesso, solidBrush, X, Y)
                    X = x0 + wPix - myfontaccesso.Size - 5
                    Y = ny(0)
                    g.DrawString("B", myfontaccesso, solidBrush, X, Y)
            End Select
        Next i
        myfontaccesso.Dispose()
    End Sub
    ''' <summary>
    ''' Numbers the three surroundings: 1 centred above the top edge, and 2 and 3 half a physical
    ''' unit in from the bottom-left and bottom-right corners. The colour follows the state: 0/10
    ''' blue, 1/11 green, 2/12 red. Any other state keeps the previous label's brush, starting from
    ''' black.
    ''' </summary>
    Protected Overrides Sub ScriviNumAmb(ByRef g As Graphics, ByVal AltFont As Integer)
        Dim myfontaccesso As New Font("Microsoft sans serif", AltFont, FontStyle.Bold)
        Dim solidBrush As Brush = Brushes.Black
        Dim x, y As Single
        x = x0 + wPix / 2 - myfontaccesso.Size / 2
        y = (y0 - hPix) / 2 - myfontaccesso.Size
        ''AMB 1
        Select Case mPonte.cli.Bint(0)
            Case 0, 10
                solidBrush = Brushes.Blue
            Case 1, 11
                solidBrush = Brushes.Green
            Case 2, 12
                solidBrush = Brushes.Red
        End Select
        g.DrawString("1", myfontaccesso, solidBrush, x, y)

        ''AMB 2
        x = x0 + mScala * 0.5
        y = y0 - mScala * 0.5
        Select Case mPonte.cli.Bint(1)
            Case 0, 10
                solidBrush = Brushes.Blue
            Case 1, 11
                solidBrush = Brushes.Green
            Case 2, 12
                solidBrush = Brushes.Red
        End Select
        g.DrawString("2", myfontaccesso, solidBrush, x, y)
        '' AMB 3
        x = x0 + wPix - mScala * 0.5
        Select Case mPonte.cli.Bint(2)
            Case 0, 10
                solidBrush = Brushes.Blue
            Case 1, 11
                solidBrush = Brushes.Green
            Case 2, 12
                solidBrush = Brushes.Red
        End Select
        g.DrawString("3", myfontaccesso, solidBrush, x, y)
        myfontaccesso.Dispose()

    End Sub

    ''' <summary>
    ''' Fills nx(0..2) and ny(0..1): nx(0) and nx(1) bound the column, nx(2) is the right edge,
    ''' ny(0) the underside of the top band and ny(1) the top edge. With bDef = 1 they are rebuilt
    ''' from the materials, otherwise taken from SpessX and SpessY.
    ''' </summary>
    Protected Overrides Sub CalcDim(ByVal bDef As Byte)
        Dim lun As Double
        ReDim nx(2), ny(1)
        If bDef = 1 Then
            'Dinamica
            lun = mPonte.SolSx.Lungh
            For i As Integer = 0 To mPonte.nodo.Nadd1 - 1
                lun += mPonte.nodo.mat(0, mPonte.nodo.N + mPonte.nodo.Nadd + i).Spess
            Next
            ' e.g. x0 = 50, mScala = 100, SolSx.Lungh = 1 and extra left widths 0.2 and 0.3 give
            ' nx(0) = 50 + 100 * 1.5 = 200.
            nx(0) = x0 + mScala * lun
            nx(1) = nx(0) + mScala * mPonte.ParInf.Spess
            lun = mPonte.SolSx.Lungh
            For i As Integer = 0 To mPonte.nodo.Nadd
                lun += mPonte.nodo.mat(0, mPonte.nodo.N + i).Spess
            Next
            nx(2) = x0 + wPix
            '--- Y
            lun = mPonte.ParInf.Lungh
            For i As Integer = 0 To mPonte.nodo.Madd - 1
                lun += mPonte.nodo.mat(mPonte.nodo.M + i, 0).Spess
            Next
            ' ny(0) lies ParInf.Lungh plus every extra row height above y0.
            ny(0) = y0 - mScala * lun
            ny(1) = y0 - hPix
        Else
            'Statica
            For i As Integer = 0 To 2
                nx(i) = x0 + mScala * mPonte.SpessX(i)
            Next
            For i As Integer = 0 To 1
                ny(i) = y0 - mScala * mPonte.SpessY(i)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the pixel is outside the section: above the top edge, beside the top band
    ''' outside x0 to nx(2), beside the column outside nx(0) to nx(1), or outside every band. It
    ''' returns False inside the material, and a y equal to a band limit takes the earlier branch.
    ''' E.g. with nx(0) = 200 and nx(1) = 260, x = 150 between ny(0) and y0 gives True.
    ''' </summary>
    Protected Overrides Function VerBordo(ByVal x As Single, ByVal y As Single) As Boolean
        VerBordo = False
        Dim ly As Single = y
        If ly >= 0 And ly <= ny(1) Then
            'zona niY4-5
            VerBordo = True
        ElseIf ly >= ny(1) And ly <= ny(0) Then
            'zona niY2-niY1
            If x < x0 Or x > nx(2) Then
                VerBordo = True
            Else
                VerBordo = False
            End If
        ElseIf ly >= ny(0) And ly <= y0 Then
            'zona niY2-Y0
            If x < nx(0) Or x > nx(1) Then
                VerBordo = True
            Else
                VerBordo = False
            End If
        Else
            'zona niY3
            VerBordo = True
        End If
    End Function

End Class
