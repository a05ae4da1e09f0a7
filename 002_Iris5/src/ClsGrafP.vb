' Draws and hit-tests a layered cross-section of a ClsPonte as a ClsGraf specialization. CalcDim
' fills six x and three y pixel breakpoints (nx, ny), which the interface, border, flow-line and
' edge-test routines all read, so those arrays must be filled first. Layers come from
' ParInf.materiali and are stacked upward from y0, with index 0 on top. Each row is split into the
' ParInf strip, then Nadd column cells from nodo.mat, then the ParSup strip up to x0 + wPix. The
' two interfaces, cli.Bint(0) at the top and Bint(1) at the bottom, pick the colors and pens and
' decide whether flow lines are drawn. PuntoToInd and EvidMat share the same column and layer
' indexing, so indices returned by one outline the matching cell in the other.
Imports System.Math


Public Class ClsGrafP
    Inherits ClsGraf
    ''' <summary>
    ''' Traces both interface profiles as three horizontal runs each. The lower one (Bint(1)) goes
    ''' x0 to nx(0) at ny(0), nx(0) to nx(1) at y0, and nx(1) to nx(2) at ny(0). The upper one
    ''' (Bint(0)) uses nx(3..5) with ny(1) and ny(2). Red marks an Elastico interface and blue any
    ''' other type.
    ''' </summary>
    Protected Overrides Sub DisegnaEstInt(ByRef g As Graphics)
        'Interno fra pareti
        Dim pnever As New Pen(Color.Black, 2)
        Dim lato1, lato2, y As Single
        If mPonte.cli.Bint(1) = TipoIntfB.Elastico Then
            pnever.Color = Color.Red
        Else
            pnever.Color = Color.Blue
        End If
        lato1 = x0
        lato2 = nx(0)
        y = ny(0)
        g.DrawLine(pnever, lato1, y, lato2, y)
        lato1 = nx(0)
        lato2 = nx(1)
        y = y0
        g.DrawLine(pnever, lato1, y, lato2, y)
        lato1 = nx(1)
        lato2 = nx(2)
        y = ny(0)
        g.DrawLine(pnever, lato1, y, lato2, y)
        If mPonte.cli.Bint(0) = TipoIntfB.Elastico Then
            pnever.Color = Color.Red
        Else
            pnever.Color = Color.Blue
        End If
        lato1 = x0
        lato2 = nx(3)
        y = ny(1)
        g.DrawLine(pnever, lato1, y, lato2, y)
        lato1 = nx(3)
        lato2 = nx(4)
        y = ny(2)
        g.DrawLine(pnever, lato1, y, lato2, y)
        lato1 = nx(4)
        lato2 = nx(5)
        y = ny(1)
        g.DrawLine(pnever, lato1, y, lato2, y)
        'estradosso
        pnever.Color = Color.Orange
        ' Each orange side edge picks its end points so that it meets the profile run touching
        ' that side. For example, when nx(0) = x0 the lower run starts at y0, so the left edge
        ' also starts at y0.
        Dim x As Single = x0
        Dim l As Single = x0 + wPix
        Dim y1, y2 As Single
        If nx(0) = x0 Then
            y1 = y0
        Else
            y1 = ny(0)
        End If

        If nx(3) = x0 Then
            y2 = ny(2)
        Else
            y2 = ny(1)
        End If
        g.DrawLine(pnever, x, y1, x, y2)

        If nx(1) = nx(2) Then
            y1 = y0
        Else
            y1 = ny(0)
        End If

        If nx(4) = nx(5) Then
            y2 = ny(2)
        Else
            y2 = ny(1)
        End If
        g.DrawLine(pnever, l, y1, l, y2)
        pnever.Dispose()
    End Sub
    ''' <summary>
    ''' Flow lines are drawn only for interfaces whose type compares above Rigido. Each DisegnaLinee
    ''' call gets a pixel length, the starting x, the run's y and a direction code. The length is
    ''' either a horizontal run or the vertical step (y0 - ny(0) or ny(1) - ny(2)). The lower
    ''' profile is shifted one pixel up, as in DisegnaBordi.
    ''' </summary>
    Protected Overrides Sub DisegnaLineeFlusso(ByRef g As Graphics)
        Dim y As Single
        Dim x As Double
        If mPonte.cli.Bint(1) > TipoIntfB.Rigido Then 'non rigido
            'interfaccia.int(0).a verso sin.
            y = ny(0) - 1
            x = nx(0) - x0
            Call DisegnaLinee(x, nx(0), y, -1, g)
            'interfaccia.int(0).b verso su
            x = y0 - ny(0)
            Call DisegnaLinee(x, nx(0), y, 2, g)
            'interfaccia.int(1).a verso su            
            y = y0 - 1
            x = nx(1) - nx(0)
            Call DisegnaLinee(x, nx(0), y, 1, g)
            'interfaccia.int(1).b verso sin
            y = ny(0) - 1
            x = nx(2) - nx(1)
            Call DisegnaLinee(x, nx(1), y, 1, g)

            'interfaccia.int(0).a verso su            
            x = y0 - ny(0)
            Call DisegnaLinee(x, nx(1), y, 2, g)
        End If
        If mPonte.cli.Bint(0) > TipoIntfB.Rigido Then 'non rigido

            'interfaccia.int(0).a verso sin.
            y = ny(1)
            x = nx(3) - x0
            Call DisegnaLinee(x, nx(3), y, -1, g)
            'interfaccia.int(0).b verso giu
            x = ny(1) - ny(2)
            Call DisegnaLinee(x, nx(3), y, -2, g)
            'interfaccia.int(1).a verso dx            
            y = ny(2)
            x = nx(4) - nx(3)
            Call DisegnaLinee(x, nx(3), y, 1, g)
            'interfaccia.int(1).b verso sin
            y = ny(1)
            x = nx(5) - nx(4)
            Call DisegnaLinee(x, nx(4), y, 1, g)

            'interfaccia.int(1).a verso giu            
            x = ny(1) - ny(2)
            Call DisegnaLinee(x, nx(4), y, -2, g)
        End If


    End Sub
    ''' <summary>
    ''' After the base drawing, fills one rectangle per layer and per horizontal part. Rows go from
    ''' the last material index down to 0, each starting where the previous one ended. With mScala =
    ''' 100 and thicknesses 0.1, 0.2, 0.3, layer 2 spans y0 to y0 - 30, layer 1 reaches y0 - 50 and
    ''' layer 0 reaches y0 - 60, so index 0 ends on top.
    ''' </summary>
    Public Overrides Sub DisegnaPonteMat(ByVal dimX As Integer, ByVal dimY As Integer, ByVal bCol As Byte, Optional ByRef g As Graphics = Nothing)
        Call MyBase.DisegnaPonteMat(dimX, dimY, bCol, g)
        Dim x As Single = Me.x0
        Dim l As Single
        Dim y2 As Single = Me.y0
        Dim sng1 As Single
        Dim sb As SolidBrush
        Dim i As Integer
        For i = mPonte.ParInf.materiali.Count - 1 To 0 Step -1
            sng1 = y2 - mPonte.ParInf.materiali(i).Spess * mScala
            l = x + mPonte.ParInf.Lungh * mScala
            sb = New SolidBrush(mPonte.ParInf.materiali(i).Colore)
            Call DisegnaMat(g, bCol, sb, x, l, sng1, y2)
            sb.Dispose()

            ' Column widths come from row 0 of nodo.mat, so every row splits at the same x, while
            ' the fill color comes from the current row i.
            For j As Integer = 0 To mPonte.nodo.Nadd - 1
                x = l
                l = x + mPonte.nodo.mat(0, j).Spess * mScala
                sb = New SolidBrush(mPonte.nodo.mat(i, j).Colore)
                Call DisegnaMat(g, bCol, sb, x, l, sng1, y2)
                sb.Dispose()
            Next
            x = l
            ' The ParSup strip takes the width left over up to x0 + wPix. ParSup.materiali is
            ' indexed with the same i, so it needs at least as many entries as ParInf.materiali.
            l = Me.x0 + wPix
            sb = New SolidBrush(mPonte.ParSup.materiali(i).Colore)
            Call DisegnaMat(g, bCol, sb, x, l, sng1, y2)
            sb.Dispose()

            y2 = sng1
            x = Me.x0
        Next
        Call CompletaGraf(bCol, g)
    End Sub

    ''' <summary>
    ''' Outlines one cell in black on img, using the indices PuntoToInd returns. indX 0 is the
    ''' ParInf strip, 1 to Nadd are the columns and Nadd + 1 is the ParSup strip; indY is the
    ''' material layer. A negative index draws nothing.
    ''' </summary>
    Public Overrides Sub EvidMat(ByVal indX As Integer, ByVal indY As Integer)
        Dim g As Graphics
        Dim xStart, xStop As Single
        If indX < 0 Or indY < 0 Then Exit Sub

        g = Graphics.FromImage(img)
        Select Case indX 'analizza indice x
            Case 0 'piattabanda inf
                xStart = Me.x0
                xStop = Me.x0 + mPonte.ParInf.Lungh * mScala
            Case 1 To mPonte.nodo.Nadd 'montanti
                Dim intervX As Double = 0
                ' Column indX starts after the ParInf strip plus the widths of columns 0 to indX -
                ' 2. For example, indX = 3 adds the widths of columns 0 and 1.
                For j As Integer = 0 To indX - 2
                    intervX += mPonte.nodo.mat(0, j).Spess
                Next
                xStart = Me.x0 + (mPonte.ParInf.Lungh + intervX) * mScala
                xStop = xStart + mPonte.nodo.mat(0, indX - 1).Spess * mScala
            Case mPonte.nodo.Nadd + 1 'piattabanda sup
                xStart = Me.x0 + Me.wPix - mPonte.ParInf.Lungh * mScala
                xStop = Me.x0 + Me.wPix

        End Select
        Dim yStart As Single
        Dim yStop As Single
        Dim intervY As Double = 0
        ' Layers with an index above indY lie below it, so the sum of their thicknesses is the
        ' distance from y0 to the cell's lower edge, yStart; yStop is the cell's upper edge.
        For j As Integer = indY + 1 To mPonte.ParInf.materiali.Count - 1
            intervY += mPonte.ParInf.materiali(j).Spess
        Next
        yStart = Me.y0 - intervY * mScala
        yStop = yStart - mPonte.ParInf.materiali(indY).Spess * mScala
        Dim pen As New Pen(Color.Black, 3)
        g.DrawRectangle(pen, xStart, yStop, xStop - xStart, yStart - yStop)
        pen.Dispose()
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Maps a screen point to {column, layer} in the indexing EvidMat uses. Both values stay -1
    ''' when the physical x falls outside 0 to DimPonte()(1).
    ''' </summary>
    Public Overrides Function PuntoToInd(p As Point) As Integer()
        Dim coord As Double() = Me.CoordGrafToFis(p)
        Dim x As Double = coord(0)
        Dim y As Double = coord(1)
        Dim i As Integer = -1
        Dim j As Integer = -1

        Dim ydMat As Double 'quota corrente dell'estradosso del materiale
        ''se fuori piattaforma..esce        
        If x >= 0 And x <= mPonte.DimPonte()(1) Then
            ydMat = mPonte.ParInf.Spess
            ' Walks down from the top level ParInf.Spess, subtracting each layer's thickness until
            ' y is no longer below the running level; i is capped at the last index. With
            ' thicknesses 0.1, 0.2, 0.3, ParInf.Spess = 0.6 and y = 0.35: i = 0 leaves 0.5, i = 1
            ' leaves 0.3, and 0.35 < 0.3 fails, so i = 1. A y at or above ParInf.Spess leaves i at
            ' -1.
            Do While y < ydMat And i < mPonte.ParInf.materiali.Count - 1
                i += 1
                ydMat -= mPonte.ParInf.materiali(i).Spess
            Loop

            'individua colonne. Se il punto è a sinistra di un montante
            'lo associa al montante alla sua dx

            Select Case x
                Case 0 To mPonte.ParInf.Lungh
                    j = 0
                ' The first matching Case wins, so an x exactly equal to ParInf.Lungh goes to the
                ' ParInf strip.
                Case mPonte.ParInf.Lungh To (mPonte.DimPonte()(1) - mPonte.ParInf.Lungh)
                    j = 0
                    Dim x1 As Double = mPonte.ParInf.Lungh
                    ' Counts columns until the running right edge reaches x, giving a 1-based
                    ' column index capped at Nadd. With Lungh = 1, widths 0.5 and 0.5 and x = 1.7,
                    ' x1 grows to 1.5 and then 2.0, so j = 2.
                    Do While x > x1 And j < mPonte.nodo.Nadd
                        x1 += mPonte.nodo.mat(0, j).Spess
                        j += 1
                    Loop
                Case Else
                    ' Points beyond the middle range map to the ParSup strip, index Nadd + 1.
                    j = mPonte.nodo.Nadd + 1
            End Select
        End If
        Return {j, i}
    End Function
    Protected Overrides Sub ScriviNumeri(ByRef g As Graphics)

        Dim f As Font
        Dim x, y, y2 As Single

        f = New Font("Microsoft sans serif", 8)
        ' Layer labels start one step more than the layer count, at 10 pixels per step, left of
        ' the right edge. They move 10 pixels right per layer, each at its layer's vertical
        ' midpoint, so the bottom layer's number is leftmost.
        x = Me.x0 + Me.wPix - 10 * (mPonte.ParInf.materiali.Count + 1)
        y = y0

        Dim i As Integer
        For i = mPonte.ParInf.materiali.Count - 1 To 0 Step -1
            y2 = y - mPonte.ParInf.materiali(i).Spess * Me.mScala
            g.DrawString((i + 1).ToString, f, Brushes.Black, x, (y + y2) / 2 - f.Size)
            x += 10
            y = y2
        Next

        'numerazione campate
        x = Me.x0 + (mPonte.ParInf.Lungh + 0.5 * mPonte.nodo.mat(0, 0).Spess) * mScala
        g.DrawString("1", f, Brushes.Black, x - 5, y0)

        For j As Integer = 1 To mPonte.nodo.Nadd - 1
            x += (0.5 * mPonte.nodo.mat(0, j - 1).Spess + 0.5 * mPonte.nodo.mat(0, j).Spess) * mScala
            g.DrawString((j + 1).ToString, f, Brushes.Black, x - 5, y0)
        Next

        Call ScriviNumStrutt(g)
        ' 20 is the font size used for the interface numbers.
        Call ScriviNumAmb(g, 20)
        f.Dispose()
    End Sub


    ''' <summary>
    ''' Draws both interface outlines with pens that DefColPenna chooses by interface type. A
    ''' vertical step is added only where the adjoining horizontal run has positive length. The
    ''' lower outline sits one pixel above its y values.
    ''' </summary>
    Protected Overrides Sub DisegnaBordi(ByRef g As Graphics)
        Dim col, tratt, Spex As Integer
        Dim x, y, l As Single

        'bordi A e B
        Dim pnever As Pen = Me.DefColPenna(mPonte.cli.Bint(0), col, tratt, Spex)
        x = nx(3)
        y = ny(1)
        l = nx(3) - x0
        g.DrawLine(pnever, x - l, y, x, y)
        If l > 0 Then
            l = ny(1) - ny(2)
            g.DrawLine(pnever, x, y - l, x, y)
        End If
        y = ny(2)
        l = nx(4) - nx(3)
        g.DrawLine(pnever, x, y, x + l, y)
        x = nx(4)
        y = ny(1)
        l = nx(5) - nx(4)
        g.DrawLine(pnever, x, y, x + l, y)
        If l > 0 Then
            l = ny(1) - ny(2)
            g.DrawLine(pnever, x, y - l, x, y)
        End If
        pnever = Me.DefColPenna(mPonte.cli.Bint(1), col, tratt, Spex)
        x = nx(0)
        y = ny(0) - 1
        l = nx(0) - x0
        g.DrawLine(pnever, x - l, y, x, y)
        If l > 0 Then
            l = y0 - ny(0)
            g.DrawLine(pnever, x, y, x, y + l)
        End If
        y = y0 - 1
        l = nx(1) - nx(0)
        g.DrawLine(pnever, x, y, x + l, y)
        x = nx(1)
        y = ny(0) - 1
        l = nx(2) - nx(1)
        g.DrawLine(pnever, x, y, x + l, y)
        If l > 0 Then
            l = y0 - ny(0)
            g.DrawLine(pnever, x, y, x, y + l)
        End If

        Call ScriviAB(g)
    End Sub
    ''' <summary>
    ''' Labels each interface with A on the left and B on the right, colored by DefColBrush for its
    ''' type. Bint(0) is labelled above the top edge and Bint(1) from y0 downward.
    ''' </summary>
    Protected Overrides Sub ScriviAB(ByRef g As Graphics)
        Dim f As Font
        Dim bru As Brush
        Dim col, tratt, Spex As Integer
        Dim x, y As Single

        f = New Font("Microsoft sans serif", 10, FontStyle.Bold)
        bru = Brushes.Black
        Dim i As Integer
        For i = 0 To 1
            bru = Me.DefColBrush(mPonte.cli.Bint(i), col, tratt, Spex)
            Select Case i
                Case 0
                    x = Me.x0
                    y = Me.y0 - Me.hPix - f.Size - 5
                    g.DrawString("A", f, bru, x, y)
                    x = Me.x0 + Me.wPix - f.Size - 5
                    y = Me.y0 - Me.hPix - f.Size - 5
                    g.DrawString("B", f, bru, x, y)
                Case 1
                    x = Me.x0
                    y = Me.y0
                    g.DrawString("A", f, bru, x, y)
                    x = Me.x0 + Me.wPix - f.Size - 5
                    y = Me.y0
                    g.DrawString("B", f, bru, x, y)
            End Select
        Next
        f.Dispose()
    End Sub
    ''' <summary>
    ''' Writes "1" centered above the drawing and "2" below y0. The color is blue for Rigido, green
    ''' for Collaborante, red for Elastico and black for any other type.
    ''' </summary>
    Protected Overrides Sub ScriviNumAmb(ByRef g As Graphics, AltFont As Integer)
        Dim f As Font
        Dim bru As Brush
        Dim x, y As Single

        f = New Font("Microsoft sans serif", AltFont, FontStyle.Bold)
        bru = Brushes.Black

        x = Me.x0 + Me.wPix / 2 - 0.5 * f.Size
        y = Me.y0 - Me.hPix - 2 * f.Size
        Select Case mPonte.cli.Bint(0)
            Case TipoIntfB.Rigido
                bru = Brushes.Blue
            Case TipoIntfB.Collaborante
                bru = Brushes.Green
            Case TipoIntfB.Elastico
                bru = Brushes.Red
        End Select
        g.DrawString("1", f, bru, x, y)
        y = Me.y0 + f.Size
        ' Reset so that an unmatched Bint(1) prints in black instead of keeping the color picked
        ' for Bint(0).
        bru = Brushes.Black
        Select Case mPonte.cli.Bint(1)
            Case TipoIntfB.Rigido
                bru = Brushes.Blue
            Case TipoIntfB.Collaborante
                bru = Brushes.Green
            Case TipoIntfB.Elastico
                bru = Brushes.Red
        End Select
        g.DrawString("2", f, bru, x, y)
        f.Dispose()
    End Sub
    ''' <summary>
    ''' Fills the breakpoints nx(0..5) and ny(0..2). With bDef = 1 the profiles collapse to the
    ''' outer rectangle: left points at x0, right points at x0 + wPix, ny(0) at y0, and ny(1) and
    ''' ny(2) at y0 - hPix. Otherwise each value is a physical coordinate from mPonte(i) or
    ''' SpessEfY(i), scaled and offset. The y values are subtracted because screen y grows downward.
    ''' </summary>
    Protected Overrides Sub CalcDim(ByVal bDef As Byte)
        ReDim nx(5)
        ReDim ny(2)

        If bDef = 1 Then 'disegno a sx...considera l'aggetto

            nx(0) = Me.x0
            nx(1) = Me.x0 + Me.wPix
            nx(2) = Me.x0 + Me.wPix
            nx(3) = Me.x0
            nx(4) = Me.x0 + Me.wPix
            nx(5) = Me.x0 + Me.wPix

            ny(0) = Me.y0
            ny(1) = Me.y0 - Me.hPix
            ny(2) = Me.y0 - Me.hPix

        Else
            For i As Integer = 0 To 5
                nx(i) = Me.x0 + Me.mScala * mPonte(i)
            Next

            For i As Integer = 0 To 2
                ny(i) = Me.y0 - Me.mScala * mPonte.SpessEfY(i)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Tells whether (x, y) lies outside the section, checking bands from the top. Above ny(2) is
    ''' always outside; then outside nx(3) to nx(4); then outside x0 to nx(5); then outside nx(0) to
    ''' nx(1); below y0 is always outside. The bands rely on ny(2) ≤ ny(1) ≤ ny(0) ≤ y0. A Case with
    ''' reversed bounds matches nothing, and a y on a shared bound falls in the upper band.
    ''' </summary>
    Protected Overrides Function VerBordo(ByVal x As Single, ByVal y As Single) As Boolean
        VerBordo = False
        Dim y2 As Single = y
        'bordo sup inf
        Select Case y2
            Case 0 To ny(2)
                VerBordo = True
            Case ny(2) To ny(1)
                If x < nx(3) Or x > nx(4) Then
                    VerBordo = True
                Else
                    VerBordo = False
                End If
            Case ny(1) To ny(0)
                If x < Me.x0 Or x > nx(5) Then
                    VerBordo = True
                Else
                    VerBordo = False
                End If
            Case ny(0) To y0
                If x < nx(0) Or x > nx(1) Then
                    VerBordo = True
                Else
                    VerBordo = False
                End If
            Case Else 'il bordo interno
                VerBordo = True

        End Select

    End Function
    Public Sub New(ByRef po As ClsPonte)
        MyBase.New(po)

    End Sub
    ''' <summary>
    ''' Writes "1" just left of x0 and "2" at the right edge, both halfway between ny(0) and ny(1)
    ''' and shifted 20 pixels up.
    ''' </summary>
    Protected Overrides Sub ScriviNumStrutt(ByRef g As Graphics)
        Dim b As Brush = Brushes.Black
        Dim f As New Font("Microsoft sans serif", 20, FontStyle.Bold)

        Dim x, y As Single
        For i As Integer = 0 To 1

            b = Brushes.Black
            Select Case i
                Case 0
                    x = Me.x0 - 20
                    y = (ny(0) + ny(1)) / 2 - 20
                Case 1
                    x = Me.x0 + Me.wPix
                    y = (ny(0) + ny(1)) / 2 - 20
            End Select

            g.DrawString((i + 1).ToString, f, b, x, y)

        Next
        f.Dispose()

    End Sub

End Class
