' Draws false-colour maps of a ClsPonte section, and related charts, onto the bitmap held in img.
' ImpostaGraf creates the bitmap and sets mScala, x0, y0, wPix and hPix. Every later
' pixel-to-model conversion depends on those fields, so it must run before DisegnaRis, ValPunto,
' VediValori and the coordinate helpers. DisegnaRis scans every pixel, turns it into model
' coordinates and asks mPonte for a value. It then colours the pixel through ColPonte and finally
' adds overlays: a marker, contour dots from DisegnaVcost, and the subclass's own drawing.
' Subclasses supply the geometry, mainly VerBordo, which decides which pixels are skipped, plus
' the text, border and flow-line routines. DisegnaTempSup is separate: it replaces img with a line
' chart of mPonte's Xsup/TempSup series.
Imports System.Collections.ObjectModel
Imports it.zenvozo.base

Public MustInherit Class ClsGraf
    ''' <summary>
    ''' Model queried for every value drawn here; the GF branches cast it to ClsPonteGF when Cat is
    ''' "GF".
    ''' </summary>
    Protected mPonte As ClsPonte
    ''' <summary>
    ''' Set by ImpostaGraf. x0 and y0 are the pixel of the drawing's model origin, with y0 at the
    ''' bottom because screen y grows downward. wPix and hPix are the section size in pixels, and
    ''' wImg and hImg are the bitmap size.
    ''' </summary>
    Protected x0, y0, hPix, wPix, hImg, wImg As Integer
    ''' <summary>
    ''' Pixels per model unit; one value serves both axes, so the section keeps its proportions.
    ''' </summary>
    Protected mScala As Double
    Public img As Image
    ''' <summary>
    ''' Range used by ColPonte during DisegnaRis; filled by CalcMinMax or by the caller's explicit
    ''' bounds.
    ''' </summary>
    Private mValMax As Double
    Private mValMin As Double
    ''' <summary>
    ''' Indexed by series in DisegnaTempSup: the value 2 draws that series backwards from its last
    ''' nonzero abscissa; any other value draws it forwards.
    ''' </summary>
    Protected bDirTsup(3) As Byte
    Protected nx(), ny() As Single
    Public SelMat As New Collection(Of Integer())
    ''' <summary>
    ''' In GF mode the drawing origin sits at (terreno.larghEst - LarghGF, terreno.profond -
    ''' LarghGF) in model units. For example, larghEst 2 puts pixel column x0 at model x 1.5.
    ''' </summary>
    Protected LarghGF As Double = 0.5

    Sub New(ByRef po As ClsPonte)
        mPonte = po
    End Sub

    Public ReadOnly Property ValMin As Double
        Get
            Return mValMin
        End Get
    End Property

    Public ReadOnly Property ValMax As Double
        Get
            Return mValMax
        End Get
    End Property

    ''' <summary>
    ''' Subclass hooks. Pixels for which VerBordo returns True are skipped by every scan in this
    ''' class, and ValPunto and VediValori report 1000 for them.
    ''' </summary>
    Protected MustOverride Sub DisegnaLineeFlusso(ByRef g As Drawing.Graphics)
    Public MustOverride Function PuntoToInd(p As Drawing.Point) As Integer()
    Public MustOverride Sub EvidMat(indX As Integer, indY As Integer)
    Protected MustOverride Sub CalcDim(bDef As Byte)
    Protected MustOverride Function VerBordo(ByVal x As Single, ByVal y As Single) As Boolean
    Protected MustOverride Sub ScriviNumeri(ByRef g As Drawing.Graphics)
    Protected MustOverride Sub ScriviNumStrutt(ByRef g As Drawing.Graphics)
    Protected MustOverride Sub ScriviNumAmb(ByRef g As Drawing.Graphics, AltFont As Integer)
    Protected MustOverride Sub ScriviAB(ByRef g As Drawing.Graphics)
    Protected MustOverride Sub DisegnaBordi(ByRef g As Drawing.Graphics)
    Protected MustOverride Sub DisegnaEstInt(ByRef g As Drawing.Graphics)

    ''' <summary>
    ''' Without a Graphics argument this creates a new bitmap; because g is ByRef, the new Graphics
    ''' reaches the caller. When g is supplied, as from DisegnaRis, the existing scale is kept and
    ''' only CalcDim(1) runs.
    ''' </summary>
    Public Overridable Sub DisegnaPonteMat(dimX As Integer, dimY As Integer, bCol As Byte, Optional ByRef g As Drawing.Graphics = Nothing)
        If g Is Nothing Then
            If bCol > 1 Then
                ' bCol 2 and 3 use a 2-pixel margin instead of 40, so the section fills almost all
                ' of the image.
                g = ImpostaGraf(dimX, dimY, 2, 2)
            Else
                g = ImpostaGraf(dimX, dimY, 40, 40)
            End If
        End If
        ' ImpostaGraf returns Nothing when the bitmap cannot be created or the section has zero
        ' area; in that case CalcDim is not called.
        If Not g Is Nothing Then
            CalcDim(1)
        End If
    End Sub

    ''' <summary>
    ''' Last stage of a drawing: adds the layer chosen by bCol, then flushes and disposes g, so the
    ''' caller must not use g afterwards while img stays usable. Case 1 keeps the current CalcDim
    ''' dimensions; values above 3 only flush and dispose.
    ''' </summary>
    Protected Sub CompletaGraf(bCol As Byte, ByRef g As Drawing.Graphics)
        Select Case bCol
            Case 0
                CalcDim(0)
                ScriviNumStrutt(g)
            Case 1
                ScriviNumeri(g)
            Case 2
                CalcDim(0)
                DisegnaEstInt(g)
            Case 3
                CalcDim(0)
                DisegnaBordi(g)
        End Select

        ' Errors on flush or dispose are shown in a message box, not rethrown.
        Try
            g.Flush()
            g.Dispose()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns a brush for category bInt: 0 gives blues, 1 greens, any other value reds. The ByRef
    ''' counter of that category picks the shade and is then increased, so the caller keeps its
    ''' state across calls. For example, with nG = 0, two calls with bInt 1 give Green and then
    ''' LimeGreen, leaving nG = 2. From the fourth call in a category the counter is 3 or more and
    ''' Black is returned.
    ''' </summary>
    Protected Function DefColBrush(ByVal bInt As Integer, ByRef nR As Integer, ByRef nG As Integer, ByRef nB As Integer) As Drawing.Brush
        DefColBrush = Drawing.Brushes.Black
        Select Case bInt
            Case 0
                Select Case nB
                    Case 0
                        DefColBrush = Drawing.Brushes.Blue
                    Case 1
                        DefColBrush = Drawing.Brushes.SteelBlue
                    Case 2
                        DefColBrush = Drawing.Brushes.DodgerBlue
                End Select
                nB += 1
            Case 1
                Select Case nG
                    Case 0
                        DefColBrush = Drawing.Brushes.Green
                    Case 1
                        DefColBrush = Drawing.Brushes.LimeGreen
                    Case 2
                        DefColBrush = Drawing.Brushes.LawnGreen
                End Select
                nG += 1
            Case Else
                Select Case nR
                    Case 0
                        DefColBrush = Drawing.Brushes.Red
                    Case 1
                        DefColBrush = Drawing.Brushes.Coral
                    Case 2
                        DefColBrush = Drawing.Brushes.DarkRed
                End Select
                nR += 1
        End Select

    End Function

    ''' <summary>
    ''' Same category and counter scheme as DefColBrush, but returns new pens 2 pixels wide. A
    ''' counter of 3 or more gives the default black pen, 1 pixel wide. The pen is created here, so
    ''' the caller owns it.
    ''' </summary>
    Protected Function DefColPenna(ByVal bInt As Integer, ByRef nR As Integer, ByRef nG As Integer, ByRef nB As Integer) As Drawing.Pen
        DefColPenna = New Drawing.Pen(Drawing.Color.Black)
        Select Case bInt
            Case 0
                Select Case nB
                    Case 0
                        DefColPenna = New Drawing.Pen(Drawing.Color.Blue, 2)
                    Case 1
                        DefColPenna = New Drawing.Pen(Drawing.Color.SteelBlue, 2)
                    Case 2
                        DefColPenna = New Drawing.Pen(Drawing.Color.DodgerBlue, 2)
                End Select
                nB += 1
            Case 1
                Select Case nG
                    Case 0
                        DefColPenna = New Drawing.Pen(Drawing.Color.Green, 2)
                    Case 1
                        DefColPenna = New Drawing.Pen(Drawing.Color.LimeGreen, 2)
                    Case 2
                        DefColPenna = New Drawing.Pen(Drawing.Color.LawnGreen, 2)
                End Select
                nG += 1
            Case Else
                Select Case nR
                    Case 0
                        DefColPenna = New Drawing.Pen(Drawing.Color.Red, 2)
                    Case 1
                        DefColPenna = New Drawing.Pen(Drawing.Color.Coral, 2)
                    Case 2
                        DefColPenna = New Drawing.Pen(Drawing.Color.DarkRed, 2)
                End Select
                nR += 1
        End Select
    End Function

    ''' <summary>
    ''' Draws streamlines. Seeds lie every 10 pixels along the axis chosen by bDir (1 = +x, -1 = -x,
    ''' 2 = +y, -2 = -y), starting 5 pixels from (xIni, yIni) and stopping before fine pixels. Each
    ''' line steps along the FluXY direction until VerBordo becomes True or the step cap is reached.
    ''' </summary>
    Protected Sub DisegnaLinee(ByVal fine As Double, ByVal xIni As Single, ByVal yIni As Single, ByVal bDir As Integer, ByVal g As Drawing.Graphics)
        Dim dx, dy As Double
        Dim du, dv As Single
        Dim Vect(1) As Double
        Dim Vmat As StrVettToMat
        ' Length in pixels of each segment.
        Const lungh As Integer = 3
        Dim mod1 As Double
        Dim i As Integer = 5

        Dim x1, y1, x2, y2 As Single

        Dim fine1 As Boolean
        '*** riduce lunghezza programma
        Dim ind As Integer = 0
        ' Per-line cap on segments, so a line circling in the field still ends.
        Const indmax As Integer = 1000
        ' Example: with fine = 50, seeds fall at offsets 5, 15, 25, 35 and 45.
        While i < fine
            Select Case bDir
                Case 1
                    x1 = xIni + i
                    y1 = yIni
                Case -1
                    x1 = xIni - i
                    y1 = yIni
                Case 2
                    x1 = xIni
                    y1 = yIni + i
                Case -2
                    x1 = xIni
                    y1 = yIni - i
            End Select
            fine1 = False
            While Not fine1
                ' Pixel to model units; the y difference is reversed because screen y points down.
                dx = (x1 - x0) / mScala
                dy = (y0 - y1) / mScala
                If mPonte.Cat = "GF" Then
                    dx += DirectCast(mPonte, ClsPonteGF).terreno.larghEst - LarghGF
                    dy += DirectCast(mPonte, ClsPonteGF).terreno.profond - LarghGF
                End If


                Vmat = mPonte.VtoEF(dx, dy, 0)
                Vect = mPonte.FluXY(dx, dy, Vmat)

                mod1 = ZenvozoUtil.Modulo(Vect(0), Vect(1))

                ' Normalising by the Modulo makes every segment 3 pixels long whatever the field
                ' strength, so only direction matters.
                du = lungh * Vect(0) / mod1
                dv = lungh * Vect(1) / mod1

                x2 = x1 + du
                ' Subtracted because a positive model y component moves up on screen.
                y2 = y1 - dv

                g.DrawLine(Drawing.Pens.Black, x1, y1, x2, y2)

                x1 = x2
                y1 = y2
                ' The check comes after drawing, so the last segment may end past the edge tested
                ' by VerBordo.
                fine1 = VerBordo(x1, y1)
                ind += 1
                If ind > indmax Then
                    Exit While
                End If
            End While
            ' The step counter is reset for each seed line.
            ind = 0
            i += 10
        End While

    End Sub

    ''' <summary>
    ''' Value at a pixel. bTipo 0 gives TempXY; 1 gives the Modulo of the FluXY components; 2 gives
    ''' 100 times TempXY with VtoEF index 1 over PressSat of the index-0 TempXY, capped at 100.
    ''' Pixels where VerBordo is True give 1000; any other bTipo gives 0.
    ''' </summary>
    Public Function ValPunto(xGraf As Integer, yGraf As Integer, bTipo As Byte) As Double
        ValPunto = 0
        Dim du, v, dum, dvm As Double
        Dim Vect(1) As Double
        Dim p As Drawing.Point = New Drawing.Point(xGraf, yGraf)
        ' CoordGrafToFis does not apply the GF shift, so it is added just below.
        Dim pFis As Double() = CoordGrafToFis(p)
        Dim Vmat As StrVettToMat
        If mPonte.Cat = "GF" Then
            pFis(0) += DirectCast(mPonte, ClsPonteGF).terreno.larghEst - LarghGF
            pFis(1) += DirectCast(mPonte, ClsPonteGF).terreno.profond - LarghGF
        End If
        ' VerBordo is tested on the original pixel coordinates, not on the shifted model point.
        If Not VerBordo(xGraf, yGraf) Then
            Select Case bTipo
                Case 0
                    Vmat = mPonte.VtoEF(pFis(0), pFis(1), 0)
                    ValPunto = mPonte.TempXY(pFis(0), pFis(1), Vmat)
                Case 1
                    Vmat = mPonte.VtoEF(pFis(0), pFis(1), 0)
                    Vect = mPonte.FluXY(pFis(0), pFis(1), Vmat)
                    ValPunto = ZenvozoUtil.Modulo(Vect(0), Vect(1))
                Case 2
                    Vmat = mPonte.VtoEF(pFis(0), pFis(1), 0)
                    dum = mPonte.TempXY(pFis(0), pFis(1), Vmat)
                    Vmat = mPonte.VtoEF(pFis(0), pFis(1), 1)
                    dvm = mPonte.TempXY(pFis(0), pFis(1), Vmat)
                    v = ZenvozoUtil.PressSat(dum, 0)
                    ' Example: dvm 1200 over v 2400 gives 50; a ratio above 1 is limited to 100.
                    ValPunto = 100 * dvm / v
                    If ValPunto > 100 Then
                        ValPunto = 100
                    End If
            End Select
        Else
            ValPunto = 1000
        End If

    End Function

    ''' <summary>
    ''' Model to pixel, the inverse of the mapping used by the scans. Example: x0 = 100, mScala =
    ''' 20, p(0) = 2.5 gives 150. In GF mode the offset is subtracted inside p itself, so the
    ''' caller's array is changed.
    ''' </summary>
    Protected Function CoordFisToGraf(p As Double()) As Single()
        Dim pgraf(1) As Single
        If mPonte.Cat = "GF" Then
            With DirectCast(mPonte, ClsPonteGF)
                p(0) -= (.terreno.larghEst - LarghGF)
                p(1) -= (.terreno.profond - LarghGF)
            End With
        End If
        pgraf(0) = x0 + p(0) * mScala
        pgraf(1) = y0 - p(1) * mScala
        Return pgraf
    End Function

    ''' <summary>
    ''' Pixel to model without the GF shift. Pixels where VerBordo is True give {-1, -1}, and pixels
    ''' left of x0 are clamped to x = 0. Example: y0 = 300, p.Y = 260, mScala = 20 gives yr = 2.
    ''' </summary>
    Protected Function CoordGrafToFis(p As Drawing.Point) As Double()
        Dim xr, yr As Double
        If VerBordo(p.X, p.Y) Then
            xr = -1
            yr = -1
        Else
            yr = (y0 - p.Y) / mScala
            Dim ndx As Integer = p.X - x0
            If ndx < 0 Then
                ndx = 0
            End If
            xr = ndx / mScala
        End If

        Return New Double() {xr, yr}
    End Function

    ''' <summary>
    ''' Replaces img with a line chart of up to four TempSup series against Xsup. The frame uses a
    ''' 40-pixel left, 10 right, 10 top and 30 bottom margin. Axes and curves are drawn only when
    ''' Tmax &gt; Tmin; otherwise only the frame remains.
    ''' </summary>
    Public Sub DisegnaTempSup(dimX As Integer, dimY As Integer, bVis() As Boolean, Tmin As Double, Tmax As Double)

        ' Both bounds zero means automatic range: the extremes widened by 1 and stored back in
        ' TSupMax and TSupMin. Example: TempSupMin 12 and TempSupMax 18.2 give an axis from 11 to
        ' 19.2.
        If Tmin = 0 And Tmax = 0 Then
            mPonte.TSupMax = mPonte.TempSupMax + 1
            mPonte.TSupMin = mPonte.TempSupMin - 1
            Tmax = mPonte.TSupMax
            Tmin = mPonte.TSupMin
        End If


        Dim x, h As Single
        Dim alt As Integer = 40
        Dim larg As Integer = 10
        Dim top As Integer = 10
        Dim bas As Integer = 30
        Dim g As Drawing.Graphics
        Dim font As Drawing.Font
        Dim dy As Single
        Dim x1, y1, x2, y2 As Single
        Dim zz As Double
        Dim penR, penR1, penR2, penB, penB1, penB2, penG, penG1, penG2, cpen As Drawing.Pen
        Dim indR, indB, indG As Integer
        Dim k As Integer

        img = New Bitmap(dimX, dimY)
        g = Drawing.Graphics.FromImage(img)
        g.FillRectangle(Drawing.Brushes.White, 0, 0, dimX, dimY)
        g.DrawRectangle(Drawing.Pens.Black, alt, top, dimX - alt - larg, dimY - top - bas)


        If Tmax > Tmin Then
            x = CSng(mPonte.XsupMax)
            font = New Drawing.Font("Microsoft sans serif", 10, FontStyle.Bold)
            g.DrawString("A", font, Drawing.Brushes.Black, alt, dimY - 25)
            g.DrawString("B", font, Drawing.Brushes.Black, dimX - larg - font.Size, dimY - 25)

            ' The whole 0..XsupMax span maps onto the plot width; for example, dimX 450 leaves 400
            ' pixels.
            Dim ScalaX As Single = (dimX - alt - larg) / x
            Dim ScalaY As Single = (dimY - top - bas) / (Tmax - Tmin)

            font.Dispose()
            font = New Drawing.Font("Microsoft sans serif", 8)
            ' Four grid lines split the range into fifths. Example: Tmax 20 and Tmin 10 give
            ' labels 18, 16, 14 and 12.
            dy = (dimY - top - bas) / 5
            For i = 1 To 4
                zz = Tmax - (i * (Tmax - Tmin) / 5)
                g.DrawLine(Drawing.Pens.Blue, alt, top + (i * dy), dimX - larg, top + (i * dy))
                g.DrawString(zz.ToString("0.0°C"), font, Drawing.Brushes.Black, 0, top + (dy * i) - 4)
            Next
            If x > 0 Then
                g.DrawLine(Drawing.Pens.Blue, alt, top, alt, dimY - bas)
                g.DrawString("0", font, Drawing.Brushes.Black, alt - 5, dimY - 25)

            End If
            ' The penR* pens hold blue shades and the penB* pens hold red ones. The Select below
            ' assigns them to match DefColPenna's category colours.
            penR = New Drawing.Pen(Drawing.Color.Blue, 2)
            penR1 = New Drawing.Pen(Drawing.Color.SteelBlue, 2)
            penR2 = New Drawing.Pen(Drawing.Color.DodgerBlue, 2)
            penB = New Drawing.Pen(Drawing.Color.Red, 2)
            penB1 = New Drawing.Pen(Drawing.Color.Coral, 2)
            penB2 = New Drawing.Pen(Drawing.Color.DarkRed, 2)
            penG = New Drawing.Pen(Drawing.Color.Green, 2)
            penG1 = New Drawing.Pen(Drawing.Color.LimeGreen, 2)
            penG2 = New Drawing.Pen(Drawing.Color.LawnGreen, 2)
            ' A series' colour comes from cli.Bint(j): 0 or 10 blue, 1 or 11 green, anything else
            ' red. The group counters advance even for hidden series, so a shade depends on the
            ' series' position within its group, not on what is shown.
            For j = 0 To 3

                Select Case mPonte.cli.Bint(j)
                    Case 0, 10
                        Select Case indB
                            Case 0
                                cpen = penR
                            Case 1
                                cpen = penR1
                            Case 2
                                cpen = penR2
                        End Select
                        indB += 1
                    Case 1, 11
                        Select Case indG
                            Case 0
                                cpen = penG
                            Case 1
                                cpen = penG1
                            Case 2
                                cpen = penG2
                        End Select
                        indG += 1
                    Case Else
                        Select Case indR
                            Case 0
                                cpen = penB
                            Case 1
                                cpen = penB1
                            Case 2
                                cpen = penB2
                        End Select
                        indR += 1
                End Select

                If bVis(j) Then
                    ' Trailing zero entries in Xsup are unused slots. Going back to the last
                    ' nonzero entry needs at least one nonzero value. The series is then drawn in
                    ' reverse, with x = xFin - Xsup, so its end point lands on the left axis.
                    If bDirTsup(j) = 2 Then
                        h = alt
                        x1 = h
                        k = mPonte.TempSup(j).Length - 1
                        While mPonte.Xsup(j)(k) = 0
                            k -= 1
                        End While
                        ' Screen y is the plot bottom minus the scaled offset from Tmin.
                        y1 = (dimY - bas) - CSng((mPonte.TempSup(j)(k) - Tmin) * ScalaY)
                        Dim xFin As Double = mPonte.Xsup(j)(k)
                        While k > 0
                            k -= 1
                            x2 = h + CSng((xFin - mPonte.Xsup(j)(k)) * ScalaX)
                            y2 = (dimY - bas) - CSng((mPonte.TempSup(j)(k) - Tmin) * ScalaY)
                            g.DrawLine(cpen, x1, y1, x2, y2)
                            x1 = x2
                            y1 = y2
                        End While
                    Else
                        h = alt
                        x1 = h
                        ' The forward walk starts at index 0 and stops at the first entry after
                        ' index 0 that is not positive, so the data must be followed by such an
                        ' entry inside the array.
                        y1 = (dimY - bas) - CSng((mPonte.TempSup(j)(0) - Tmin) * ScalaY)
                        k = 1
                        While mPonte.Xsup(j)(k) > 0
                            x2 = h + CSng(mPonte.Xsup(j)(k) * ScalaX)
                            y2 = (dimY - bas) - CSng((mPonte.TempSup(j)(k) - Tmin) * ScalaY)
                            g.DrawLine(cpen, x1, y1, x2, y2)
                            x1 = x2
                            y1 = y2
                            k += 1
                        End While
                    End If
                End If
            Next
            penR.Dispose()
            penR1.Dispose()
            penR2.Dispose()
            penB.Dispose()
            penB1.Dispose()
            penB2.Dispose()
            penG.Dispose()
            penG1.Dispose()
            penG2.Dispose()
            font.Dispose()
        End If
        g.Dispose()

    End Sub

    ''' <summary>
    ''' Marks the point given by IndTempSupMin with an 8-pixel black dot centred on it; errors go to
    ''' a message box.
    ''' </summary>
    Private Sub DisegnaTmin(ByRef g As Drawing.Graphics)
        Try
            Dim pGraf As Single() = CoordFisToGraf(mPonte.IndToCoord(mPonte.IndTempSupMin))
            g.FillEllipse(Drawing.Brushes.Black, pGraf(0) - 4, pGraf(1) - 4, 8, 8)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the colour range. tipo 0: over cli.Temper, index 0 always counts and indices 1 to 3
    ''' only when their Bint is above -1; the result is copied to mPonte's default and scale fields.
    ''' tipo 1: the minimum is 0 and the maximum is the largest flux Modulo over the current pixel
    ''' grid, so ImpostaGraf must have set the scale. tipo 2: a fixed range of 40 to 100.
    ''' </summary>
    Public Sub CalcMinMax(tipo As Byte)
        Select Case tipo
            Case 0
                mValMax = mPonte.cli.Temper(0)
                mValMin = mPonte.cli.Temper(0)
                For i = 1 To 3
                    If mPonte.cli.Bint(i) > -1 Then
                        If mValMax < mPonte.cli.Temper(i) Then
                            mValMax = mPonte.cli.Temper(i)
                        End If
                        If mValMin > mPonte.cli.Temper(i) Then
                            mValMin = mPonte.cli.Temper(i)
                        End If
                    End If
                Next
                mPonte.defTMax = mValMax
                mPonte.defTmin = mValMin
                mPonte.TMaxScala = mValMax
                mPonte.TMinScala = mValMin
            Case 1
                mValMin = 0
                mValMax = 0
                Dim dx, dy As Double
                Dim x, y As Single
                Dim Vmat As StrVettToMat
                Dim flusso As Double
                Dim Vect(2) As Double
                For i = 1 To hPix
                    ' Row i is screen y0 - i + 1 and model y i / mScala. These are the same
                    ' mappings DisegnaRis uses, except that here the rows run up to hPix.
                    y = y0 - i + 1
                    dy = i / mScala
                    If mPonte.Cat = "GF" Then
                        dy += DirectCast(mPonte, ClsPonteGF).terreno.profond - LarghGF
                    End If
                    For j = 1 To wPix
                        x = x0 + j
                        dx = j / mScala
                        If mPonte.Cat = "GF" Then
                            dx += DirectCast(mPonte, ClsPonteGF).terreno.larghEst - LarghGF
                        End If
                        If Not VerBordo(x, y) Then
                            Vmat = mPonte.VtoEF(dx, dy, 0)
                            Vect = mPonte.FluXY(dx, dy, Vmat)
                            flusso = ZenvozoUtil.Modulo(Vect(0), Vect(1))
                            If mValMax < flusso Then
                                mValMax = flusso
                            End If
                        End If
                    Next
                Next
                mPonte.defFmax = mValMax
                mPonte.FMin = 0
                mPonte.FMax = mValMax
            Case 2
                mValMax = 100
                mValMin = 40
                mPonte.UMin = 40
                mPonte.UMax = 100
        End Select
    End Sub

    ''' <summary>
    ''' Main map. Both bounds zero asks CalcMinMax for the range; otherwise the given bounds are
    ''' used as they are. tipo 0 draws the TempXY field, 1 the flux Modulo, and 2 the percentage
    ''' ratio; bGr = 1 turns the tipo 0 map grey.
    ''' </summary>
    Public Sub DisegnaRis(dimX As Integer, dimY As Integer, tipo As Byte, bGr As Byte, VMax As Double, VMin As Double)
        If VMax = 0 And VMin = 0 Then
            CalcMinMax(tipo)
        Else
            mValMax = VMax
            mValMin = VMin
        End If
        ' A new bitmap with 40-pixel margins; this also resets the scale and origin used by the
        ' loops below.
        Dim g As Drawing.Graphics = ImpostaGraf(dimX, dimY, 40, 40)
        CalcDim(0)
        Dim dx, dy, valore, pVap, pSat As Double
        Dim x, y As Single
        Dim Vmat As StrVettToMat
        Dim Vect(2) As Double
        For i = 1 To hPix - 1
            y = y0 - i + 1
            dy = i / mScala
            If mPonte.Cat = "GF" Then
                dy += DirectCast(mPonte, ClsPonteGF).terreno.profond - LarghGF
            End If
            For j = 1 To wPix
                x = x0 + j
                dx = j / mScala
                If Not VerBordo(x, y) Then
                    Try
                        ' dx is recomputed for every column, so the GF shift is applied again on
                        ' each pass.
                        If mPonte.Cat = "GF" Then
                            dx += DirectCast(mPonte, ClsPonteGF).terreno.larghEst - LarghGF
                        End If
                        Vmat = mPonte.VtoEF(dx, dy, 0)
                        Select Case tipo
                            Case 0
                                valore = mPonte.TempXY(dx, dy, Vmat)
                                DisegnaPunto(g, x, y, 1, ColPonte(valore, mValMax, mValMin, 0, bGr))
                            Case 1
                                Vect = mPonte.FluXY(dx, dy, Vmat)
                                valore = ZenvozoUtil.Modulo(Vect(0), Vect(1))
                                DisegnaPunto(g, x, y, 1, ColPonte(valore, mValMax, mValMin, 0, 0))
                            Case 2
                                Dim temp As Double = mPonte.TempXY(dx, dy, Vmat)
                                Vmat = mPonte.VtoEF(dx, dy, 1)
                                pVap = mPonte.TempXY(dx, dy, Vmat)
                                pSat = ZenvozoUtil.PressSat(temp, 0)
                                valore = 100 * pVap / pSat
                                ' Saturated points, 100 % or more, are painted dark grey.
                                If valore >= 100 Then
                                    DisegnaPunto(g, x, y, 1, Drawing.Color.DarkGray)
                                Else
                                    ' The value is mirrored within the range, so high percentages
                                    ' take the low end of the palette. Example: range 40 to 100
                                    ' and valore 90 give 50, which falls in the 46 to 52 band,
                                    ' giving the colour (0, 85, 255).
                                    DisegnaPunto(g, x, y, 1, ColPonte(mValMin + mValMax - valore, mValMax, mValMin, 1, 0))
                                End If
                        End Select
                    Catch ex As Exception
                        ' The first failure stops the whole drawing, leaving the image partly
                        ' filled and without overlays.
                        MessageBox.Show(ex.Message)
                        Exit Sub
                    End Try
                End If
            Next
        Next
        ' Overlays on the same Graphics. Passing g to DisegnaPonteMat keeps the current scale
        ' instead of creating a new bitmap. tipo 0 contours use light colours on the colour map
        ' and white and black on the grey map.
        Select Case tipo
            Case 0
                DisegnaTmin(g)
                If bGr = 1 Then
                    DisegnaVcost(g, mPonte.cli.TemperSupMin100, 0, Drawing.Color.Cyan)
                    DisegnaVcost(g, mPonte.cli.TemperSupMin80, 0, Drawing.Color.SpringGreen)
                Else
                    DisegnaVcost(g, mPonte.cli.TemperSupMin100, 0, Drawing.Color.White)
                    DisegnaVcost(g, mPonte.cli.TemperSupMin80, 0, Drawing.Color.Black)
                End If
                DisegnaPonteMat(dimX, dimY, 0, g)
            Case 1
                DisegnaLineeFlusso(g)
            Case 2
                DisegnaPonteMat(dimX, dimY, 0, g)
        End Select
    End Sub

    ''' <summary>
    ''' Marks, with 2-pixel dots, where the field crosses val. Rows are walked left to right, then
    ''' columns bottom to top, so contours in any direction are caught. bUr = 1 tests the percentage
    ''' ratio instead of TempXY.
    ''' </summary>
    Private Sub DisegnaVcost(ByRef g As Drawing.Graphics, val As Double, bUr As Byte, col As Drawing.Color)
        Dim vAtt, vPrec, dx, dy, pVap, pSat As Double
        Dim x, y As Single
        Dim Vmat As StrVettToMat
        For i = 1 To hPix - 1
            Dim n As Integer = 1
            y = y0 - i + 1
            x = x0 + n
            Dim bordo As Boolean = VerBordo(x, y)
            ' Leading pixels where VerBordo is True are skipped; a row made only of such pixels
            ' gets no dots.
            While bordo And n < wPix
                n += 1
                x = x0 + n
                bordo = VerBordo(x, y)
            End While
            Try
                If Not bordo Then
                    dy = i / mScala
                    dx = n / mScala
                    If mPonte.Cat = "GF" Then
                        dy += DirectCast(mPonte, ClsPonteGF).terreno.profond - LarghGF
                        dx += DirectCast(mPonte, ClsPonteGF).terreno.larghEst - LarghGF
                    End If
                    Vmat = mPonte.VtoEF(dx, dy, 0)
                    vPrec = mPonte.TempXY(dx, dy, Vmat)
                    If bUr = 1 Then
                        Vmat = mPonte.VtoEF(dx, dy, 1)
                        pVap = mPonte.TempXY(dx, dy, Vmat)
                        pSat = ZenvozoUtil.PressSat(vPrec, 0)
                        vPrec = 100 * pVap / pSat
                    End If
                    For j = n To wPix - 1
                        x = x0 + j
                        dx = j / mScala
                        If mPonte.Cat = "GF" Then
                            dx += DirectCast(mPonte, ClsPonteGF).terreno.larghEst - LarghGF
                        End If
                        If Not VerBordo(x, y) Then
                            Vmat = mPonte.VtoEF(dx, dy, 0)
                            vAtt = mPonte.TempXY(dx, dy, Vmat)
                            If bUr = 1 Then
                                Vmat = mPonte.VtoEF(dx, dy, 1)
                                pVap = mPonte.TempXY(dx, dy, Vmat)
                                pSat = ZenvozoUtil.PressSat(vAtt, 0)
                                vAtt = 100 * pVap / pSat
                            End If
                            ' A dot goes where val lies strictly between the previous and current
                            ' value, rising or falling. Example: vPrec 9.8, vAtt 10.3 and val 10
                            ' give a dot. A rise to 1000 or more gives no dot.
                            If vAtt > vPrec And vAtt < 1000 Then
                                If vPrec < val And val < vAtt Then
                                    DisegnaPunto(g, x, y, 2, col)
                                End If
                            ElseIf vAtt < val And val < vPrec Then
                                DisegnaPunto(g, x, y, 2, col)
                            End If
                            ' Only non-border pixels update vPrec, so a gap of border pixels is
                            ' bridged by comparing across it.
                            vPrec = vAtt
                        End If
                    Next
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        Next
        ' Column pass. Starting from the bottom row, it moves up to the first pixel outside the
        ' border before walking.
        For j = 1 To wPix - 1
            Dim n As Integer = 1
            y = y0 - n + 1
            x = x0 + j
            Dim bordo As Boolean = VerBordo(x, y)
            While bordo And n < hPix
                n += 1
                y = y0 - n + 1
                bordo = VerBordo(x, y)
            End While
            If Not bordo Then
                dy = n / mScala
                dx = j / mScala
                If mPonte.Cat = "GF" Then
                    dy += DirectCast(mPonte, ClsPonteGF).terreno.profond - LarghGF
                    dx += DirectCast(mPonte, ClsPonteGF).terreno.larghEst - LarghGF
                End If
                Vmat = mPonte.VtoEF(dx, dy, 0)
                vPrec = mPonte.TempXY(dx, dy, Vmat)
                If bUr = 1 Then
                    Vmat = mPonte.VtoEF(dx, dy, 1)
                    pVap = mPonte.TempXY(dx, dy, Vmat)
                    pSat = ZenvozoUtil.PressSat(vPrec, 0)
                    vPrec = 100 * pVap / pSat
                End If
                Try
                    For i = n To hPix - 1
                        y = y0 - i + 1
                        dy = i / mScala
                        If mPonte.Cat = "GF" Then
                            dy += DirectCast(mPonte, ClsPonteGF).terreno.profond - LarghGF
                        End If
                        If Not VerBordo(x, y) Then
                            Vmat = mPonte.VtoEF(dx, dy, 0)
                            vAtt = mPonte.TempXY(dx, dy, Vmat)
                            If bUr = 1 Then
                                Vmat = mPonte.VtoEF(dx, dy, 1)
                                pVap = mPonte.TempXY(dx, dy, Vmat)
                                pSat = ZenvozoUtil.PressSat(vAtt, 0)
                                vAtt = 100 * pVap / pSat
                            End If
                            If vAtt > vPrec And vAtt < 1000 Then
                                If vPrec < val And val < vAtt Then
                                    DisegnaPunto(g, x, y, 2, col)
                                End If
                            ElseIf vAtt < val And val < vPrec Then
                                DisegnaPunto(g, x, y, 2, col)
                            End If
                            vPrec = vAtt
                        End If
                    Next
                Catch ex As Exception
                    MessageBox.Show(ex.Message & " " & CStr(dx) & " " & CStr(dy))
                    ' This Catch lies outside the row loop, so Exit For ends the whole column
                    ' pass. In the row pass above, an error only drops the rest of that row.
                    Exit For
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills a spess-by-spess square whose top-left corner is one pixel up and left of (x, y).
    ''' </summary>
    Private Sub DisegnaPunto(g As Drawing.Graphics, x As Single, y As Single, spess As Integer, c As Drawing.Color)
        Using br As New Drawing.SolidBrush(c)
            g.FillRectangle(br, x - 1, y - 1, spess, spess)
        End Using
    End Sub

    ''' <summary>
    ''' bCol 1 fills the rectangle and outlines it. Any other value only outlines it, and not at all
    ''' for a transparent brush.
    ''' </summary>
    Protected Sub DisegnaMat(ByRef g As Drawing.Graphics, bCol As Byte, br As Drawing.SolidBrush, x1 As Single, x2 As Single, y1 As Single, y2 As Single)
        If bCol = 1 Then
            g.FillRectangle(br, x1, y1, x2 - x1, y2 - y1)
            g.DrawRectangle(Drawing.Pens.Black, x1, y1, x2 - x1, y2 - y1)
        ElseIf br.Color <> Drawing.Color.Transparent Then
            g.DrawRectangle(Drawing.Pens.Black, x1, y1, x2 - x1, y2 - y1)
        End If
    End Sub

    ''' <summary>
    ''' Linear grey from black at vMin to white at vMax; an empty range gives white. Example: range
    ''' 10 to 20 and v = 15 give 128. v must lie within the range, because FromArgb accepts only 0
    ''' to 255.
    ''' </summary>
    Public Function ColPonteGrigio(v As Double, vMax As Double, vMin As Double) As Drawing.Color
        Dim delta As Double
        Dim col As Drawing.Color = Drawing.Color.White
        If vMax - vMin = 0 Then
            ColPonteGrigio = col
        Else
            delta = vMax - vMin
            Dim liv As Integer = CInt(255 * (v - vMin) / delta)
            col = Drawing.Color.FromArgb(liv, liv, liv)
            ColPonteGrigio = col
        End If
    End Function

    ''' <summary>
    ''' Palette with seven thresholds. bUr 0 splits the range into six equal bands. bUr 1 uses
    ''' tenths for the first four bands, then two bands of three tenths each. Select Case ranges are
    ''' inclusive and the first match wins, so a boundary value takes the lower band. Example: range
    ''' 0 to 60 and v = 25 fall in band 2 to 3, giving (0, 127, 128).
    ''' </summary>
    Public Function ColPonte(v As Double, vMax As Double, vMin As Double, bUr As Byte, bGr As Byte) As Drawing.Color
        Dim soglie(7) As Double
        Dim passo As Double
        Dim col As Drawing.Color = Drawing.Color.White
        If vMax - vMin = 0 Then
            ColPonte = col
        Else
            Dim c1, c2 As Integer
            If bUr = 1 Then
                passo = (vMax - vMin) / 10
                For i = 0 To 4
                    soglie(i) = vMin + i * passo
                Next
                soglie(5) = soglie(4) + 3 * passo
                soglie(6) = vMax
            Else
                passo = (vMax - vMin) / 6
                For i = 0 To 6
                    soglie(i) = vMin + i * passo
                Next
            End If
            Select Case v
                ' Values from -1000 up to vMin are purple. Values above vMax, and values below
                ' -1000, fall to Case Else and are pure red.
                Case -1000 To soglie(0)
                    col = Drawing.Color.FromArgb(127, 0, 127)
                Case soglie(0) To soglie(1)
                    ' Band 0 to 1 runs from purple to blue; the two channels move in opposite
                    ' directions from mid-level.
                    c1 = CInt(255 * (0.5 - 0.5 * (v - soglie(0)) / passo))
                    If c1 < 0 Then
                        c1 = 0
                    End If
                    If c1 > 255 Then
                        c1 = 255
                    End If
                    c2 = CInt(255 * (0.5 + 0.5 * (v - soglie(0)) / passo))
                    If c2 < 0 Then
                        c2 = 0
                    End If
                    If c2 > 255 Then
                        c2 = 255
                    End If
                    col = Drawing.Color.FromArgb(c1, 0, c2)
                Case soglie(1) To soglie(2)
                    ' Band 1 to 2 keeps blue full while green rises to about half.
                    c1 = CInt(255 * (0.5 * (v - soglie(1)) / passo))
                    If c1 < 0 Then
                        c1 = 0
                    End If
                    If c1 > 255 Then
                        c1 = 255
                    End If
                    col = Drawing.Color.FromArgb(0, c1, 255)
                Case soglie(2) To soglie(3)
                    c1 = CInt(255 * (1 - (v - soglie(2)) / passo))
                    If c1 < 0 Then
                        c1 = 0
                    End If
                    If c1 > 255 Then
                        c1 = 255
                    End If
                    col = Drawing.Color.FromArgb(0, 127, c1)
                Case soglie(3) To soglie(4)
                    ' Band 3 to 4 raises red from 0 and green from half, ending at yellow.
                    c1 = CInt(255 * ((v - soglie(3)) / passo))
                    If c1 < 0 Then
                        c1 = 0
                    End If
                    If c1 > 255 Then
                        c1 = 255
                    End If
                    c2 = CInt(255 * (0.5 + 0.5 * (v - soglie(3)) / passo))
                    If c2 < 0 Then
                        c2 = 0
                    End If
                    If c2 > 255 Then
                        c2 = 255
                    End If
                    col = Drawing.Color.FromArgb(c1, c2, 0)
                Case soglie(4) To soglie(5)
                    If bUr = 1 Then
                        ' The upper bands use 3 * passo in the bUr 1 case, because those bands are
                        ' three tenths wide.
                        c1 = CInt(255 * (1 - 0.5 * (v - soglie(4)) / (3 * passo)))
                    Else
                        c1 = CInt(255 * (1 - 0.5 * (v - soglie(4)) / passo))
                    End If
                    If c1 < 0 Then
                        c1 = 0
                    End If
                    If c1 > 255 Then
                        c1 = 255
                    End If
                    col = Drawing.Color.FromArgb(255, c1, 0)
                Case soglie(5) To soglie(6)
                    If bUr = 1 Then
                        c1 = CInt(255 * (0.5 - 0.5 * (v - soglie(5)) / (3 * passo)))
                    Else
                        c1 = CInt(255 * (0.5 - 0.5 * (v - soglie(5)) / passo))
                    End If
                    If c1 < 0 Then
                        c1 = 0
                    End If
                    If c1 > 255 Then
                        c1 = 255
                    End If
                    col = Drawing.Color.FromArgb(255, c1, 0)
                Case Else
                    col = Drawing.Color.FromArgb(255, 0, 0)
            End Select
            ' Grey mode replaces the colour with a linear grey, clamped to 0..255 outside the
            ' range.
            If bGr = 1 Then
                Try
                    Dim liv As Integer
                    If v < vMin Then
                        liv = 0
                    ElseIf v > vMax Then
                        liv = 255
                    Else
                        liv = CInt(255 * (v - vMin) / (vMax - vMin))
                    End If
                    col = Drawing.Color.FromArgb(liv, liv, liv)
                Catch ex As Exception
                End Try
            End If
            ColPonte = col
        End If
    End Function

    ''' <summary>
    ''' Creates a white wImg-by-wImg bitmap into img and fits the section inside it, with margins
    ''' ofX and ofY on each side, using the smaller of the two axis scales. The result is centred.
    ''' Example: 400x300 image, margins 40, section 4 wide and 2 high give scales 80 and 110, so
    ''' mScala = 80, wPix = 320, hPix = 160, x0 = 40 and y0 = 230.
    ''' </summary>
    Protected Function ImpostaGraf(dimX As Integer, dimY As Integer, Optional ofX As Integer = 40, Optional ofY As Integer = 40) As Drawing.Graphics
        wImg = dimX
        hImg = dimY
        Dim g As Drawing.Graphics
        Dim larghezza, altezza, scalaY, scalaX As Double
        Try
            img = New Bitmap(wImg, hImg)
        Catch ex As Exception
            Return Nothing
        End Try
        g = Drawing.Graphics.FromImage(img)
        g.FillRectangle(Drawing.Brushes.White, 0, 0, wImg, hImg)
        altezza = mPonte.DimPonte()(0)
        larghezza = mPonte.DimPonte()(1)
        If mPonte.Cat = "GF" Then
            ' In GF mode only the part from profond and larghEst minus LarghGF onward is sized and
            ' drawn.
            altezza += LarghGF - DirectCast(mPonte, ClsPonteGF).terreno.profond
            larghezza += LarghGF - DirectCast(mPonte, ClsPonteGF).terreno.larghEst
        End If
        ' A zero height or width returns Nothing and leaves mScala and the origin unchanged.
        If altezza * larghezza = 0 Then
            ImpostaGraf = Nothing
        Else
            scalaX = CSng((wImg - 2 * ofX) / larghezza)
            scalaY = CSng((hImg - 2 * ofY) / altezza)
            If scalaY < scalaX Then
                mScala = scalaY
            Else
                mScala = scalaX
            End If
            wPix = CInt(larghezza * mScala)
            hPix = CInt(altezza * mScala)
            y0 = CInt(hPix + (hImg - hPix) / 2)
            x0 = CInt((wImg - wPix) / 2)
            ImpostaGraf = g
        End If
    End Function

    ''' <summary>
    ''' Returns {TempXY, flux Modulo} for a pixel, both 1000 when VerBordo is True. It uses the same
    ''' GF shift as ValPunto.
    ''' </summary>
    Public Function VediValori(p As Drawing.Point) As Double()
        Dim temp As Double = 1000
        Dim flusso As Double = 1000
        If Not VerBordo(p.X, p.Y) Then
            Dim pFis As Double() = CoordGrafToFis(p)
            If mPonte.Cat = "GF" Then
                pFis(0) += DirectCast(mPonte, ClsPonteGF).terreno.larghEst - LarghGF
                pFis(1) += DirectCast(mPonte, ClsPonteGF).terreno.profond - LarghGF
            End If
            Dim Vmat As StrVettToMat = mPonte.VtoEF(pFis(0), pFis(1), 0)
            temp = mPonte.TempXY(pFis(0), pFis(1), Vmat)
            flusso = ZenvozoUtil.Modulo(mPonte.FluXY(pFis(0), pFis(1), Vmat)(0), mPonte.FluXY(pFis(0), pFis(1), Vmat)(1))
        End If
        Return New Double() {temp, flusso}
    End Function

    End Class
