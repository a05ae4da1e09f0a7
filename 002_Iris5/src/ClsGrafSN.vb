' Draws a layered cross-section onto a Graphics surface using the origin (x0, y0) at the
' lower-left corner, the pixel extent wPix × hPix and the pixels-per-unit factor mScala inherited
' from ClsGraf. Layers of mPonte.ParInf.materiali stack upward from y0 in reverse index order, and
' columns take their widths from row 0 of mPonte.nodo.mat and run rightward from x0.
' DisegnaPonteMat, EvidMat, PuntoToInd and ScriviNumeri each rebuild the same cell boundaries by
' summing these thicknesses, so painting, highlighting, hit-testing and labels line up. Flow lines
' are traced by repeatedly stepping along the vector returned by mPonte.FluXY.
Imports System.Drawing
Imports it.zenvozo.base

Public Class ClsGrafSN
    Inherits ClsGraf
    Protected Overrides Sub ScriviNumStrutt(ByRef g As Graphics)
    End Sub

    Protected Overrides Sub DisegnaEstInt(ByRef g As Graphics)
        Dim p As Pen = New Pen(Color.Red, 2)
        g.DrawLine(p, x0, y0, x0 + wPix, y0)

        p = New Pen(Color.Blue, 2)
        g.DrawLine(p, x0, y0 - hPix, x0 + wPix, y0 - hPix)

        p = New Pen(Color.Orange, 2)
        g.DrawLine(p, x0, y0, x0, y0 - hPix)
        g.DrawLine(p, x0 + wPix, y0, x0 + wPix, y0 - hPix)
    End Sub

    Protected Overrides Sub DisegnaLineeFlusso(ByRef g As Graphics)
        ' SI DISEGNA UNA LINEA ALLA VOLTA
        Dim y1() As Double = New Double(1) {}
        Dim ef As StrVettToMat
        Dim Sint As Integer, ModInt As Double
        Sint = 3
        ' One streamline starts every 10 pixels along the lower edge y0, the first at 5 pixels
        ' from x0.
        For i As Integer = 5 To wPix - 1 Step 10
            Dim x1, y2 As Single
            y2 = hImg
            Dim y As Single = y0
            Dim x As Single = x0 + i
            Dim Staziona As Boolean = False
            ' The only exit is y reaching (hImg - hPix) / 2 pixels or above, and there is no step
            ' limit.
            Do Until Staziona
                ' Converts the pixel position back to physical units, flipping y because pixel
                ' rows grow downward.
                Dim xx As Double = (x - x0) / mScala
                Dim yy As Double = (y0 - y) / mScala

                ef = mPonte.VtoEF(xx, yy, 0)
                y1 = mPonte.FluXY(xx, yy, ef)
                ModInt = ZenvozoUtil.Modulo(y1(0), y1(1))
                ' Scales the flux components by Sint / ModInt. For flux (3, 4) with ModInt 5 the
                ' step is a = 1.8, b = 2.4 pixels.
                Dim a As Single = Sint * y1(0) / ModInt
                Dim b As Single = Sint * y1(1) / ModInt
                ' When the vertical component is not positive, both components are negated so that
                ' y never increases. Every segment therefore moves up the screen or stays level.
                If y1(1) > 0 Then
                    x1 = x + a
                    y2 = y - b
                Else
                    x1 = x - a
                    y2 = y + b
                End If


                g.DrawLine(Pens.Black, x, y, x1, y2)
                x = x1
                y = y2
                If y > (hImg - hPix) / 2 Then
                    Staziona = False
                Else
                    Staziona = True
                End If
            Loop
        Next
        ' SI RIPULISCE IL BORDO INFERIORE GRAFICO
        g.FillRectangle(Brushes.White, 0.0F, 0.0F, CSng(wImg), CSng(y0 - mPonte.ParInf.Spess * mScala))
        g.FillRectangle(Brushes.White, 0, y0, wImg, hPix)
    End Sub

    Public Overrides Sub DisegnaPonteMat(dimX As Integer, dimY As Integer, bCol As Byte, Optional ByRef g As Graphics = Nothing)
        MyBase.DisegnaPonteMat(dimX, dimY, bCol, g)
        Dim xs As Single, xp As Single, ys As Single, yp As Single
        yp = y0
        ' The last layer is the bottom band. yp holds the lower edge of the current band and
        ' becomes the next band's lower edge.
        For j As Integer = mPonte.ParInf.materiali.Count - 1 To 0 Step -1
            xp = x0
            ys = yp - CSng(mPonte.ParInf.materiali(j).Spess * mScala)
            For i As Integer = 0 To mPonte.nodo.N - 1
                xs = xp
                ' Column widths always come from row 0, so every layer shares the same vertical
                ' boundaries. Only the colour comes from row j.
                xp = xs + CSng(mPonte.nodo.mat(0, i).Spess * mScala)
                ' If creating the brush or drawing fails for one cell, that cell is skipped and
                ' the loop goes on.
                Try
                    Using brushS As New SolidBrush(mPonte.nodo.mat(j, i).Colore)
                        DisegnaMat(g, bCol, brushS, xs, xp, ys, yp)
                    End Using
                Catch ex As Exception
                End Try
            Next
            yp = ys
        Next
        CompletaGraf(bCol, g)
    End Sub
    Public Overrides Sub EvidMat(indX As Integer, indY As Integer)
        Dim xs, xp, ys, yp As Single, depx As Double, depy As Double
        ' A negative index, such as the -1 that PuntoToInd returns, means nothing is highlighted.
        If indX < 0 Or indY < 0 Then Exit Sub
        Dim g As Graphics = Graphics.FromImage(img)
        For i As Integer = 0 To indX - 1
            depx += mPonte.nodo.mat(0, i).Spess
        Next
        xs = x0 + CSng(depx * mScala)
        xp = xs + CSng(mPonte.nodo.mat(0, indX).Spess * mScala)
        depy = 0
        ' Sums the layers below indY, which have higher indices, to find its lower edge. With
        ' thicknesses 1, 2, 3 and indY = 0, depy = 5, so the box spans 5 to 6 units above y0.
        For i As Integer = indY + 1 To mPonte.ParInf.materiali.Count - 1
            depy += mPonte.ParInf.materiali(i).Spess
        Next
        ys = y0 - CSng(depy * mScala)
        yp = ys - CSng(mPonte.ParInf.materiali(indY).Spess * mScala)
        Dim p As Pen = New Pen(Color.Black, 3)
        Dim w, h As Single
        w = xp - xs
        h = ys - yp
        g.DrawRectangle(p, xs, yp, w, h)
        p.Dispose()
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Returns {column, row}. Both are -1 when the point is left of x0.
    ''' </summary>
    Public Overrides Function PuntoToInd(p As Point) As Integer()
        Dim i, j As Integer
        Dim x As Double, y As Double
        Dim vr() As Double
        Dim depx As Double

        vr = CoordGrafToFis(p)
        x = vr(0)
        y = vr(1)
        i = -1
        j = -1
        If x >= 0 Then ' efettuato click all'interno della zona dove esistono i vari materiali

            depx = mPonte.ParInf.Spess
            ' depx starts at the total thickness and drops by each layer from index 0 until y
            ' reaches it. With total 6, layers 1, 2, 3 and y = 4.5, the loop stops at i = 1. The
            ' result is capped at the last layer.
            Do Until y >= depx Or i >= mPonte.ParInf.materiali.Count - 1
                i = i + 1
                depx -= mPonte.ParInf.materiali(i).Spess
            Loop
            depx = 0
            ' The same walk runs over column widths and is capped at N - 1. x = 0 stops
            ' immediately and leaves j at -1.
            Do Until x <= depx Or j >= mPonte.nodo.N - 1
                j = j + 1
                depx += mPonte.nodo.mat(0, j).Spess
            Loop
        End If
        Return {j, i}
    End Function

    Protected Overrides Sub ScriviNumeri(ByRef g As Graphics)
        Dim f As Font
        Dim x, y, y1 As Single
        Dim i As Integer

        f = New Font("Microsoft sans serif", 8)

        ' Row labels step 10 pixels right per layer, starting far enough left that the last label
        ' stays inside wPix.
        x = x0 + wPix - 10 * (mPonte.ParInf.materiali.Count + 1)
        y = y0
        For i = mPonte.ParInf.materiali.Count - 1 To 0 Step -1
            y1 = y - CSng(mPonte.ParInf.materiali(i).Spess * mScala)
            g.DrawString((i + 1).ToString, f, Brushes.Black, x, (y1 + y) / 2 - f.Size)
            x += 10
            y = y1
        Next

        x = x0 + CSng(0.5 * mPonte.nodo.mat(0, 0).Spess * mScala)
        g.DrawString("1", f, Brushes.Black, x - 5, y0)
        For i = 2 To mPonte.nodo.N
            ' Moves from one column centre to the next by adding half of the previous width and
            ' half of the current width.
            x += CSng((0.5 * mPonte.nodo.mat(0, i - 2).Spess + 0.5 * mPonte.nodo.mat(0, i - 1).Spess) * mScala)
            g.DrawString(i.ToString, f, Brushes.Black, x - 5, y0)
        Next

        ScriviNumAmb(g, 20)
    End Sub

    Protected Overrides Sub DisegnaBordi(ByRef g As Graphics)
        Dim r As Integer, b As Integer, v As Integer
        ' Bint(0) sets the colour of the top edge and Bint(1) the colour of the bottom edge,
        ' matching the label colours in ScriviAB.
        Dim p As Pen = DefColPenna(mPonte.cli.Bint(0), r, b, v)
        g.DrawLine(p, x0, y0 - hPix, x0 + wPix, y0 - hPix)
        p = DefColPenna(mPonte.cli.Bint(1), r, b, v)
        g.DrawLine(p, x0, y0, x0 + wPix, y0)

        ScriviAB(g)
    End Sub

    Protected Overrides Sub ScriviAB(ByRef g As Graphics)
        Dim f As Font
        Dim x, y As Single
        Dim r, v, b As Integer
        Dim b0 As Brush = Brushes.Black
        f = New Font("Microsoft sans serif", 10, FontStyle.Bold)
        For i As Integer = 0 To 1
            b0 = DefColBrush(mPonte.cli.Bint(i), r, v, b)
            Select Case i
                Case 0
                    x = x0
                    y = y0 - hPix - f.Size - 5
                    g.DrawString("A", f, b0, x, y)
                    x = x0 + wPix - f.Size - 5
                    y = y0 - hPix - f.Size - 5

                    g.DrawString("B", f, b0, x, y)
                Case 1
                    x = x0
                    y = y0
                    g.DrawString("A", f, b0, x, y)
                    x = x0 + wPix - f.Size - 5
                    y = y0
                    g.DrawString("B", f, b0, x, y)
            End Select
        Next

    End Sub

    Protected Overrides Sub ScriviNumAmb(ByRef g As Graphics, AltFont As Integer)
        Dim f As Font = New Font("Microsoft sans serif", AltFont, FontStyle.Bold)
        Dim x, y As Single
        x = x0 + CSng(wPix / 2 - 0.5 * f.Size)
        y = y0 - hPix - 2 * f.Size
        g.DrawString("e", f, Brushes.Blue, x, y)

        y = y0 + f.Size
        g.DrawString("i", f, Brushes.Red, x, y)
    End Sub

    Protected Overrides Sub CalcDim(bDef As Byte)
    End Sub

    ''' <summary>
    ''' Returns False only inside the rectangle spanned by x0..x0+wPix and y0-hPix..y0, and True
    ''' everywhere else.
    ''' </summary>
    Protected Overrides Function VerBordo(x As Single, y As Single) As Boolean
        Dim vb As Boolean = False ' indica che non ci si trova in prossimita di un bordo
        If y > y0 Then   ' SI E' SOTTO LA LINEA DEL BORDO INTERNA
            vb = True
        ElseIf y >= y0 - hPix Then
            If x < x0 Or x > x0 + wPix Then ' SI E' A DX O SX
                vb = True
            Else
                vb = False
            End If
        Else 'SI E' AL DI SOPRA DELLA LINEA DEL BORDO INTERNO
            vb = True
        End If
        Return vb
    End Function
    Public Sub New(ByRef po As ClsPonte)
        MyBase.New(po)
    End Sub
End Class
