' Shared Windows Forms drawing helpers that share no state beyond the public color fields. One set
' builds a chart area whose X axis is labelled by months, days or hours, adds line series, and
' fills them from hourly vectors. Another shrinks images, either in memory or into a temporary
' file sized in centimetres. Grafico draws a layered wall section with one colour per layer
' category from Colore, and ScriviGraf numbers the layers using the same layout arithmetic. Chart
' points use OLE Automation date X values, the same unit DisegnaArea uses for the X axis limits.
Imports System
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting

Public NotInheritable Class ZenvozoGraf

    ''' <summary>
    ''' Public shared fields rather than constants, so any caller can reassign a palette color for
    ''' the whole process.
    ''' </summary>
    Public Shared colPan As Color = Color.FromArgb(252, 231, 78)
    Public Shared colEcho As Color = Color.FromArgb(74, 190, 255)
    Public Shared colLeto As Color = Color.FromArgb(154, 195, 85)
    Public Shared colIris As Color = Color.FromArgb(247, 147, 35)
    Public Shared colApollo As Color = Color.FromArgb(221, 83, 81)
    Public Shared colIcaro As Color = Color.FromArgb(132, 114, 179)
    Public Shared colEureka As Color = Color.FromArgb(100, 183, 153)
    Public Shared colGea As Color = Color.FromArgb(212, 102, 150)
    Public Shared colClio As Color = Color.FromArgb(197, 170, 24)

    ''' <summary>
    ''' Turns a color into an opaque gray whose level is the mean of R, G and B; the source alpha is
    ''' dropped.
    ''' </summary>
    Public Shared Function Grigio(ByVal col As Color) As Color
        ' Int widens the first byte so the sum of up to 765 is not done in Byte arithmetic. The
        ' Double from / is rounded on assignment, so (200, 100, 51) sums to 351 and gives 117.
        Dim valGr As Integer = (Int(col.R) + col.G + col.B) / 3
        Dim newCol As Color = Color.FromArgb(valGr, valGr, valGr)
        Return newCol
    End Function

    ''' <summary>
    ''' Always replaces every chart area with one new area that has X and Y user cursors. Axis setup
    ''' happens only when both ranges are in order.
    ''' </summary>
    Public Shared Sub DisegnaArea(ByRef chart As Charting.Chart, dtIni As Date, dtFin As Date, valMin As Double, valMax As Double, um As String)
        chart.ChartAreas.Clear()
        Dim ca As New Charting.ChartArea
        ca.CursorY.IsUserEnabled = True
        ca.CursorY.IsUserSelectionEnabled = True
        ca.CursorY.IntervalType = Charting.DateTimeIntervalType.Number
        ca.CursorX.IsUserEnabled = True
        ca.CursorX.IsUserSelectionEnabled = True
        ca.CursorX.IntervalType = Charting.DateTimeIntervalType.Hours
        chart.ChartAreas.Add(ca)

        ' With inverted limits, the area is still added but keeps default axes.
        If valMin > valMax OrElse dtIni > dtFin Then
            Return
        End If

        With ca.AxisY
            .Title = String.Format("[{0}]", um)
            .TitleAlignment = StringAlignment.Far
            .TextOrientation = CType(-2, TextOrientation)
            .IntervalType = Charting.DateTimeIntervalType.Number
            ' The step is the power of ten just below valMax (below -valMin when valMax is not above
            ' zero, 1 when both are zero), and the limits are rounded outward to it. For valMin -20
            ' and valMax 350: log10 is 2.54, so the step is 100 and the axis runs from -100 to 400.
            .Interval = CDbl(10 ^ (Math.Floor(Math.Log10(If(valMax > 0, valMax, If(valMin < 0, -valMin, 1))))))
            .Minimum = (Math.Floor(valMin / .Interval)) * .Interval
            .Maximum = (Math.Ceiling(valMax / .Interval)) * .Interval
            .MajorGrid.LineColor = Color.Gray
            .MajorGrid.LineDashStyle = ChartDashStyle.Solid
            .LabelStyle.Format = "0"
        End With

        With ca.AxisX

            .TitleAlignment = StringAlignment.Far
            .IntervalType = Charting.DateTimeIntervalType.Hours
            .CustomLabels.Clear()
            Dim i As Date
            ' A later month or year selects month labels. A later day in the same month selects
            ' day labels. Otherwise only the 24 hours from dtIni are shown, and dtFin is ignored.
            If dtFin.Month > dtIni.Month OrElse dtFin.Year > dtIni.Year Then
                .Title = "[Mesi]"
                .Minimum = dtIni.ToOADate
                ' The axis ends one day after dtFin so the whole last day is visible. Interval 24
                ' with Hours type puts a step at each day.
                .Maximum = dtFin.AddDays(1).ToOADate
                .Interval = 24
                .MajorGrid.Enabled = False
                ' Starts at the first of dtIni's month. Label ranges are clamped to the axis
                ' limits, so for 15 Jan to 10 Mar the labels span 15 Jan–1 Feb, Feb, and 1 Mar–11
                ' Mar.
                i = New Date(dtIni.Year, dtIni.Month, 1)
                While i <= dtFin
                    Dim fin As Date = i.AddMonths(1)
                    ' StrConv with vbProperCase capitalises the culture's month name for the label
                    ' text.
                    .CustomLabels.Add(If(i.ToOADate < .Minimum, .Minimum, i.ToOADate), If(fin.ToOADate > .Maximum, .Maximum, fin.ToOADate), StrConv(i.ToString("MMMM"), vbProperCase))
                    i = fin
                    ' The strip line is added after i advances, so it marks the end of the month
                    ' just labelled (1 Feb, 1 Mar, 1 Apr in the example above).
                    .StripLines.Add(New StripLine With {.IntervalOffset = i.ToOADate, .BorderColor = Color.Gray, .BorderDashStyle = ChartDashStyle.Solid})
                End While
                ' Closes the frame one second before the axis maximum, at the end of dtFin's day.
                .StripLines.Add(New StripLine With {.IntervalOffset = dtFin.AddDays(1).AddSeconds(-1).ToOADate, .BorderColor = Color.Gray, .BorderDashStyle = ChartDashStyle.Solid})
            ElseIf dtFin.Day > dtIni.Day Then
                .Title = "[Giorni]"
                .Minimum = dtIni.ToOADate
                .Maximum = dtFin.AddDays(1).ToOADate
                .Interval = 24
                .MajorGrid.Enabled = False
                i = dtIni
                ' Each day gets a dd/MM label spanning that day and a strip line at its start. The
                ' loop also includes the day after dtFin.
                While i <= dtFin.AddDays(1)
                    .CustomLabels.Add(i.ToOADate, i.AddDays(1).ToOADate, String.Format("{0}/{1}", i.Day.ToString("00"), i.Month.ToString("00")))
                    .StripLines.Add(New StripLine With {.IntervalOffset = i.ToOADate, .BorderColor = Color.Gray, .BorderDashStyle = ChartDashStyle.Solid})
                    i = i.AddDays(1)
                End While
                .StripLines.Add(New StripLine With {.IntervalOffset = dtFin.AddDays(1).AddSeconds(-1).ToOADate, .BorderColor = Color.Gray, .BorderDashStyle = ChartDashStyle.Solid})
            Else
                ' Shows one full day from dtIni with hourly gridlines and two-digit hour labels.
                .Title = "[Ore]"
                .Minimum = dtIni.ToOADate
                .Maximum = dtIni.AddDays(1).ToOADate
                .Interval = 1
                .MajorGrid.Enabled = True
                .MajorGrid.LineColor = Color.Gray
                .LabelStyle.Format = "HH"
            End If
        End With
    End Sub
    ''' <summary>
    ''' X values are typed Double because DisegnaVett supplies OADate numbers; vis only controls
    ''' whether the series appears in the legend.
    ''' </summary>
    Public Shared Sub AddSerie(ByRef chart As Charting.Chart, name As String, col As Color, Optional bw As Double = 1, Optional bds As ChartDashStyle = ChartDashStyle.Solid, Optional vis As Boolean = True)
        chart.Series.Add(New Charting.Series With {.Name = name, .ChartType = Charting.SeriesChartType.Line, .Color = col, .BorderDashStyle = bds, .BorderWidth = bw, .XValueType = Charting.ChartValueType.Double, .IsVisibleInLegend = vis})
    End Sub
    ''' <summary>
    ''' Replaces the series points with 24 points per day, from dtIni through the day after dtFin.
    ''' Each point is placed at the start of its hour and scaled by molt; the time of day of dtIni
    ''' carries into every point.
    ''' </summary>
    Public Shared Sub DisegnaVett(ByRef serie As Charting.Series, dtIni As Date, dtFin As Date, Vett() As Double, Optional molt As Double = 1)
        serie.Points.Clear()

        ' Hour counter starts 24 before the value ZenvozoUtil.DataToOra returns for dtIni.
        Dim iOra As Integer = ZenvozoUtil.DataToOra(dtIni) - 24

        Dim d As Date = dtIni
        While d <= dtFin.AddDays(1)
            For h As Integer = 1 To 24
                ' Wraps the counter into 1..8760, so Vett must have at least 8761 elements with
                ' slot 0 unused: a counter of 8759 reads 8760, and 8760 reads 1.
                Dim ind As Integer = iOra Mod 8760 + 1
                serie.Points.AddXY(d.AddHours(h - 1).ToOADate, Vett(ind) * molt)
                iOra += 1
            Next
            d = d.AddDays(1)
        End While
    End Sub

    ''' <summary>
    ''' Returns the image unchanged when it already fits maxW×maxH or both sides are below maxQuadr.
    ''' Otherwise it scales to width maxW, or, if that is too tall, fits the longer side to
    ''' maxQuadr. For 4000×3000 with 800, 500, 600: height 600 exceeds 500, so the result is
    ''' 600×450.
    ''' </summary>
    Public Shared Function RidFoto(Img As Image, maxW As Double, maxH As Double, maxQuadr As Double) As Image
        If Img Is Nothing Then Return Nothing

        ' And binds tighter than Or, so each pair of size tests is grouped before the two are
        ' combined.
        If Img.Width < maxW And Img.Height < maxH Or Img.Width < maxQuadr And Img.Height < maxQuadr Then Return Img

        Dim w As Double
        Dim h As Double

        h = maxW * Img.Height / Img.Width
        If h > maxH Then
            If Img.Height < Img.Width Then
                w = maxQuadr
                h = w * Img.Height / Img.Width
            Else
                h = maxQuadr
                w = h * Img.Width / Img.Height
            End If
        Else
            w = maxW
        End If

        ' Assigning to Integer rounds the computed sizes to whole pixels.
        Dim W1 As Integer = w
        Dim h1 As Integer = h

        If Img.Width = W1 And Img.Height = h1 Then Return Img

        Dim ResizedImage As New Bitmap(W1, h1)
        Dim graphic As Graphics = Graphics.FromImage(ResizedImage)
        graphic.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        graphic.DrawImage(Img, 0, 0, W1, h1)
        ' Callers receive a clone of the drawn bitmap, not the input image.
        Return ResizedImage.Clone
    End Function

    ''' <summary>
    ''' w and maxH are centimetres. The image is redrawn at 150 dpi into a new file in the temp
    ''' folder, whose path is returned; Nothing is returned when the source cannot be loaded.
    ''' </summary>
    Public Shared Function RidFoto(foto As String, w As Double, maxH As Double) As String
        ' The file name includes the current time as a binary value so successive calls get
        ' different names.
        Dim sNewFoto As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, "foto" & CStr(Now.ToBinary) & "Rid.png")
        Dim Img As Image
        Try
            Img = Image.FromFile(foto)
        Catch ex As Exception
            Return Nothing
        End Try
        Dim h As Double
        h = w * Img.Height / Img.Width
        ' A maxH of zero or less disables the height cap. Otherwise the height is capped and the
        ' width shrinks to keep the aspect ratio.
        If maxH > 0 AndAlso
            h > maxH Then
            h = maxH
            w = h * Img.Width / Img.Height
        End If
        Dim dpi As Integer = 150
        ' Centimetres to pixels: a width of 10 cm gives 10 * 150 / 2.54 = 590.55, stored as 591.
        Dim w1 As Integer = w * dpi / 2.54
        Dim h1 As Integer = h * dpi / 2.54

        Dim resizedImage As New Bitmap(w1, h1)
        resizedImage.SetResolution(dpi, dpi)
        Dim graphic As Graphics = Graphics.FromImage(resizedImage)
        graphic.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        graphic.DrawImage(Img, 0, 0, w1, h1)
        resizedImage.Save(sNewFoto, System.Drawing.Imaging.ImageFormat.Jpeg)
        graphic.Dispose()
        resizedImage.Dispose()
        ' Disposing the source releases the file handle that Image.FromFile holds.
        Img.Dispose()
        Return sNewFoto
    End Function

    ''' <summary>
    ''' The dictionary is rebuilt on every call. Lookup uses the default case-sensitive string
    ''' comparer, and any unknown code yields white.
    ''' </summary>
    Public Shared Function Colore(ByVal sig As String) As Color

        Dim dicColori As New Dictionary(Of String, Color) From {
             {"CLS", Color.FromArgb(128, 128, 128)}, {"IMP", Color.FromArgb(128, 128, 255)}, {"INA", Color.FromArgb(192, 255, 255)},
             {"INI", Color.FromArgb(192, 255, 255)}, {"INT", Color.FromArgb(255, 255, 128)}, {"ISO", Color.FromArgb(128, 255, 128)},
             {"LEG", Color.FromArgb(128, 64, 0)}, {"MET", Color.FromArgb(0, 128, 128)}, {"MUR", Color.FromArgb(255, 128, 0)},
             {"PLA", Color.FromArgb(255, 255, 0)}, {"TUB", Color.FromArgb(255, 255, 0)}, {"ROC", Color.FromArgb(255, 128, 128)},
             {"SOL", Color.FromArgb(0, 128, 0)}, {"VAR", Color.FromArgb(192, 0, 192)}, {"UTE", Color.FromArgb(255, 255, 255)},
             {"PCM", Color.FromArgb(166, 0, 55)}, {"GOM", Color.FromArgb(255, 153, 0)}, {"PAV", Color.FromArgb(0, 204, 0)},
             {"SIG", Color.FromArgb(102, 51, 153)}, {"RES", Color.FromArgb(102, 255, 204)}, {"TRN", Color.SandyBrown},
             {"CPT", Color.FromArgb(0, 105, 180)}, {"NUL", Color.FromArgb(200, 200, 200)}, {"SER", Color.FromArgb(255, 255, 192)},
             {"WIN", Color.FromArgb(255, 255, 192)}, {"CAS", Color.FromArgb(255, 255, 192)}, {"LAS", Color.FromArgb(238, 238, 238)}
        }


        If Not dicColori.ContainsKey(sig) Then
            Return Color.White
        End If

        Return dicColori(sig)
    End Function

    ''' <summary>
    ''' L and H default to the picture box size. An orient of 100 means use par.Orient. Nothing is
    ''' drawn, and the picture stays cleared, when par has no layers.
    ''' </summary>
    Shared Sub Grafico(ByRef pic As PictureBox, ByRef par As ClsPareteBase, bSx As Single, bDx As Single, bSopra As Single, bSotto As Single, bNumeri As Byte, Optional sFile As String = "", Optional L As Integer = 0, Optional H As Integer = 0, Optional orient As Integer = 100)
        If L = 0 Then L = pic.Width
        If H = 0 Then H = pic.Height

        Dim bi As New Bitmap(L, H)
        Dim g As Graphics
        g = Graphics.FromImage(bi)

        Dim nOrient As Integer
        If orient = 100 Then
            nOrient = par.Orient
        Else
            nOrient = orient
        End If

        If pic IsNot Nothing Then pic.Image = Nothing

        If par.materiali.Any Then
            g.FillRectangle(Brushes.White, 0, 0, L, H)
            g.DrawRectangle(Pens.Black, bSx, bSopra, L - bSx - bDx, H - bSopra - bSotto)
            Dim xSpessore As Single, yLung As Single
            Dim xStart As Single, yStart As Single
            ' Positive orientation lays layers left to right at full height. Otherwise they are
            ' stacked at full width, each layer's share proportional to its Spess over par.Spess.
            If nOrient > 0 Then
                xStart = bSx
                yStart = bSopra
                yLung = H - bSopra - bSotto
            Else
                xStart = bSx
                xSpessore = L - bSx - bDx
                yStart = bSopra
            End If

            ' Called before drawing, once per call.
            par.CalcMassaSup()

            Dim colMateriale As Color
            Dim brushMateriale As SolidBrush
            Dim hatchBrush As HatchBrush

            For Each mat In par.materiali
                colMateriale = Colore(mat.cat)
                brushMateriale = New SolidBrush(colMateriale)
                hatchBrush = New HatchBrush(HatchStyle.BackwardDiagonal, Color.Black, colMateriale)
                If nOrient > 0 Then
                    ' For par.Spess 30, a 10-thick layer and a 300-pixel frame, the layer is 100
                    ' pixels wide.
                    xSpessore = mat.Spess * (L - bSx - bDx) / par.Spess
                Else
                    yLung = mat.Spess * (H - bSopra - bSotto) / par.Spess
                End If

                Select Case nOrient
                    Case -2, 0
                        'sopra-sotto
                        If mat.bUte = 1 Then
                            g.FillRectangle(hatchBrush, xStart, yStart, xSpessore, yLung)
                        Else
                            g.FillRectangle(brushMateriale, xStart, yStart, xSpessore, yLung)
                        End If

                        g.DrawRectangle(Pens.Black, xStart, yStart, xSpessore, yLung)
                        yStart += yLung
                    ' Layers are stacked upward from H - bSotto instead of downward from bSopra.
                    Case -1
                        'sotto-sopra
                        If mat.bUte = 1 Then
                            ' With yStart starting at bSopra, the first layer's bottom edge lands
                            ' on H - bSotto. For H 400, bSopra 10, bSotto 20 and yLung 100, y is
                            ' 280 and the layer ends at 380.
                            g.FillRectangle(hatchBrush, xStart, H - bSotto + bSopra - yStart - yLung, xSpessore, yLung)
                        Else
                            g.FillRectangle(brushMateriale, xStart, H - bSotto + bSopra - yStart - yLung, xSpessore, yLung)
                        End If
                        g.DrawRectangle(Pens.Black, xStart, H - bSotto + bSopra - yStart - yLung, xSpessore, yLung)
                        yStart += yLung
                    Case Else
                        'dx-sx
                        If mat.bUte = 1 Then
                            g.FillRectangle(hatchBrush, xStart, yStart, xSpessore, yLung)
                        Else
                            g.FillRectangle(brushMateriale, xStart, yStart, xSpessore, yLung)
                        End If

                        g.DrawRectangle(Pens.Black, xStart, yStart, xSpessore, yLung)
                        xStart += xSpessore
                End Select

                brushMateriale.Dispose()
                hatchBrush.Dispose()

            Next

            ' Numbers are drawn on the same Graphics before it is flushed, so they appear in both
            ' the picture and the saved file.
            If bNumeri = 1 Then
                ScriviGraf(g, par, bSx, bDx, bSopra, bSotto, L, H, nOrient)
            End If

            g.Flush()
            ' A clone is assigned so the working bitmap can be disposed below.
            If pic IsNot Nothing Then pic.Image = bi.Clone

            If Not String.IsNullOrEmpty(sFile) Then bi.Save(sFile, Imaging.ImageFormat.Png)

            g.Dispose()
            bi.Dispose()

        End If
    End Sub

    ''' <summary>
    ''' Writes each layer's 1-based position, in collection order, using the same proportional
    ''' layout as Grafico. Stacked layers get their number right of the frame at mid-height;
    ''' side-by-side layers get it centred near the frame's bottom edge.
    ''' </summary>
    Public Shared Sub ScriviGraf(ByRef g As Graphics, ByRef par As ClsPareteBase, bSx As Single, bDx As Single, bSopra As Single, bSotto As Single, L As Single, H As Single, Optional orient As Integer = 100)
        Dim xSpessore As Single, yLung As Single
        Dim xStart As Single, yStart As Single
        Dim font As New Font("MS Sans Serif", 10)

        Dim mater As Collection(Of ClsMateriale) = par.materiali
        If mater.Any Then
            ' 100 means take the orientation from par, as in Grafico.
            If orient = 100 Then orient = par.Orient
            If orient > 0 Then
                xStart = bSx
                yStart = bSopra
                yLung = H - bSopra - bSotto
            Else
                xStart = bSx
                xSpessore = L - bSx - bDx
                yStart = bSopra
            End If

            For i As Integer = 1 To mater.Count
                With mater(i - 1)
                    If orient > 0 Then
                        xSpessore = .Spess * (L - bSx - bDx) / par.Spess
                    Else
                        yLung = .Spess * (H - bSopra - bSotto) / par.Spess
                    End If

                    Select Case orient
                        Case -2, 0
                            g.DrawString(i.ToString, font, Brushes.Black, L - bDx, yStart + yLung / 2 - font.Size)
                            yStart += yLung
                        Case -1
                            g.DrawString(i.ToString, font, Brushes.Black, L - bDx, H - bSotto + bSopra - yStart - yLung / 2 - font.Size / 2)
                            yStart += yLung
                        Case Else
                            g.DrawString(i.ToString, font, Brushes.Black, xStart + xSpessore / 2 - font.Size / 2, H - bSotto - font.Size)
                            xStart += xSpessore
                    End Select
                End With
            Next

            mater = Nothing
            g.Flush()
        End If
    End Sub

    ''' <summary>
    ''' Averages nOre = giorni * 24 hourly values from a window starting nOre \ 2 before Index,
    ''' wrapping cyclically over positions 1..Length-1. A zero-length window leaves Average an empty
    ''' sequence, which throws.
    ''' </summary>
    Public Shared Function ValMediaGiorni(vett() As Double, Index As Integer, giorni As Double) As Double


        Dim nOre As Integer = giorni * 24
        ' For Length 8761, Index 5 and giorni 1, j runs from -7 to 16. j = -7 reads position 8754,
        ' j = 0 reads 1, and j = 16 reads 17.
        Return Linq.Enumerable.Range(Index - nOre \ 2, nOre).Select(Function(j) vett((j + vett.Length - 1) Mod (vett.Length - 1) + 1)).Average

    End Function

    ''' <summary>
    ''' Centres a checkbox over a grid column header and paints it with col. Passing column 0 picks
    ''' the first checkbox column, so column 0 itself cannot be named explicitly.
    ''' </summary>
    Public Shared Sub DisegnaChkSelInGrd(ByRef chkSel As CheckBox, ByRef grd As DataGridView, col As Color, Optional column As Integer = 0)
        If column = 0 Then column = grd.Columns.IndexOf(grd.Columns.OfType(Of DataGridViewCheckBoxColumn).FirstOrDefault)

        ' Row index -1 selects the header cell.
        Dim Rect = grd.GetCellDisplayRectangle(column, -1, True)
        ' A 60-pixel header with a 13-pixel checkbox gives (60 - 13 - 0.5) / 2 = 23.25, stored as
        ' 23. A header narrower than the checkbox hides it instead.
        Dim offsetX As Integer = ((Rect.Width - chkSel.Width - 0.5) / 2)
        Dim offsetY As Integer = ((Rect.Height - chkSel.Height) / 2)
        If offsetX < 0 Then
            chkSel.Visible = False
        Else
            With chkSel
                .Visible = True
                ' Adding the grid's Location gives a point in the coordinate space of the grid's
                ' parent.
                .Location = New Point(grd.Location.X + Rect.Location.X + offsetX, grd.Location.Y + Rect.Location.Y + offsetY)
                .BackColor = col
            End With
        End If
    End Sub

End Class
