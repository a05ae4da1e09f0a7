''' <summary>
''' Draws and hit-tests one layout of the bridge cross-section on top of the base graph class.
''' CalcDim fills the node coordinates nx(0..4) and ny(0..5) from the bridge's thicknesses, and
''' every drawing, labelling and lookup routine here reads those arrays together with x0, y0, wPix,
''' hPix and mScala. Screen y grows downward, so bands are stacked by subtracting scaled thicknesses
''' from y0. Material cells come from the node matrix, indexed in groups bounded by M, Madd and
''' Madd1 for rows and N, Nadd and Nadd1 for columns. DisegnaPonteMat, ScriviNumeri, EvidMat and
''' PuntoToInd walk these groups in the same on-screen order, so a clicked cell index and its
''' highlighted rectangle agree, while the environment codes in cli.Bint(0) and cli.Bint(1) choose
''' the flow lines and the colours of borders and labels.
''' </summary>
Public Class ClsGrafR
	Inherits ClsGraf

	''' <summary>
	''' Writes the large labels "1" and "2". The first is centred on the span nx(0)..nx(1) at y0,
	''' and the second sits right of x0 + wPix, midway between ny(2) and ny(3); the -10 and -20
	''' offsets shift each text box toward those points.
	''' </summary>
	Protected Overrides Sub ScriviNumStrutt(ByRef g As System.Drawing.Graphics)
		Dim br As Brush = Brushes.Black
		Dim f As Font = New Font("Microsoft sans serif", 20, FontStyle.Bold), xx, yy As Single

		For i As Integer = 0 To 1
			br = Brushes.Black
			Select Case i
				Case 0
					xx = (nx(0) + nx(1)) / 2 - 10
					yy = y0
				Case 1
					xx = x0 + wPix
					yy = (ny(2) + ny(3)) / 2 - 20
			End Select
			g.DrawString((i + 1).ToString, f, br, xx, yy)
		Next
		' Only the font is created here, so only the font is disposed; the stock black brush must
		' not be.
		f.Dispose()
	End Sub

	''' <summary>
	''' Flow lines are drawn only for an environment whose code in cli.Bint is above zero. Each
	''' DisegnaLinee call starts from the current x and y, so a horizontal stroke begins where the
	''' vertical stroke before it began; the ±1 on y moves strokes one pixel off the node line.
	''' </summary>
	Protected Overrides Sub DisegnaLineeFlusso(ByRef g As System.Drawing.Graphics)
		Dim lung As Double, x, y As Single
		'ponte intermedia
		If mPonte.cli.Bint(1) > 0 Then
			'linea verticale di heat flow
			x = nx(2)
			y = ny(0) - 1
			lung = y0 - ny(0)
			DisegnaLinee(lung, x, y, 2, g)
			'linea orizzontale
			lung = nx(3) - nx(2)
			DisegnaLinee(lung, x, y, 1, g)
			'tiro secondo tratto di ventilazione
			x = nx(3)
			y = ny(1) - 1
			lung = ny(0) - ny(1)
			DisegnaLinee(lung, x, y, 2, g)
			'tiro orizzontale
			lung = nx(4) - nx(3)
			DisegnaLinee(lung, x, y, 1, g)
		End If
		'intonaco
		If mPonte.cli.Bint(0) > 0 Then
			'tiro verticale
			x = nx(0)
			y = ny(2) - 1
			lung = y0 - ny(2)
			DisegnaLinee(lung, x, y, 2, g)
			'linea orizzontale sx
			lung = nx(0) - x0
			DisegnaLinee(lung, x, y, -1, g)
			'linea verticale SX
			x = x0
			lung = ny(2) - ny(3)
			DisegnaLinee(lung, x, y, -2, g)
			'linea orizzontale 
			x = nx(0)
			y = ny(3) + 1
			lung = ny(3) - ny(5)
			DisegnaLinee(lung, x, y, -2, g)
			lung = nx(0) - x0
			DisegnaLinee(lung, x, y, -1, g)

			y = ny(5) + 1
			lung = nx(1) - nx(0)
			DisegnaLinee(lung, x, y, 1, g)
			'linea verticale alta 
			x = nx(1)
			y = ny(4) + 1
			lung = ny(4) - ny(5)
			DisegnaLinee(lung, x, y, -2, g)
			lung = nx(4) - nx(1)
			DisegnaLinee(lung, x, y, 1, g)
		End If
	End Sub


	''' <summary>
	''' Draws the base layer first, then fills the material cells from the bottom up: the ParInf
	''' band at nx(0), the rows from index M+Madd-1 down to M, the side-wall rows across the full
	''' width, and finally the top rows. y1 carries the top of each band into the next loop, so the
	''' loop order fixes the vertical stacking.
	''' </summary>
	Public Overrides Sub DisegnaPonteMat(ByVal dimX As Integer, ByVal dimY As Integer, ByVal bCol As Byte, Optional ByRef g As System.Drawing.Graphics = Nothing)
		Dim x1, x2 As Single
		Dim y1, y2 As Single
		Dim ss As SolidBrush
		'Prima parte collegata alla parete
		MyBase.DisegnaPonteMat(dimX, dimY, bCol, g)
		x1 = nx(0) : y1 = y0
		' The first band is ParInf.Lungh tall, and its column widths come from the ParInf
		' materials.
		y2 = y0 - mPonte.ParInf.Lungh * mScala
		For j As Integer = 0 To mPonte.ParInf.materiali.Count - 1
			x2 = x1 + mPonte.ParInf.materiali(j).Spess * mScala
			ss = New SolidBrush(mPonte.ParInf.materiali(j).Colore)
			DisegnaMat(g, bCol, ss, x1, x2, y2, y1)
			' Each cell gets a new brush, which is disposed right after DisegnaMat.
			ss.Dispose()
			x1 = x2
		Next
		y1 = y2
		'globale
		For k As Integer = mPonte.nodo.Madd - 1 To 0 Step -1
			y2 = y1 - mPonte.nodo.mat(mPonte.nodo.M + k, 0).Spess * mScala
			x1 = nx(0)
			For i As Integer = 0 To mPonte.nodo.N - 1
				x2 = x1 + mPonte.ParInf.materiali(i).Spess * mScala
				ss = New SolidBrush(mPonte.nodo.mat(mPonte.nodo.M + k, i).Colore)
				DisegnaMat(g, bCol, ss, x1, x2, y2, y1)
				ss.Dispose()
				x1 = x2
			Next
			For i As Integer = 0 To mPonte.nodo.Nadd - 1
				x2 = x1 + mPonte.nodo.mat(0, mPonte.nodo.N + i).Spess * mScala
				ss = New SolidBrush(mPonte.nodo.mat(mPonte.nodo.M + k, mPonte.nodo.N + i).Colore)
				DisegnaMat(g, bCol, ss, x1, x2, y2, y1)
				ss.Dispose()
				x1 = x2
			Next
			y1 = y2
		Next
		'seconda parte collegata alla parete
		For j As Integer = mPonte.nodo.M - 1 To 0 Step -1
			y2 = y1 - mPonte.SolDx.materiali(j).Spess * mScala
			x1 = x0
			For i As Integer = mPonte.nodo.Nadd1 - 1 To 0 Step -1
				x2 = x1 + mPonte.nodo.mat(0, mPonte.nodo.N + mPonte.nodo.Nadd + i).Spess * mScala
				ss = New SolidBrush(mPonte.nodo.mat(j, mPonte.nodo.N + mPonte.nodo.Nadd + i).Colore)
				DisegnaMat(g, bCol, ss, x1, x2, y2, y1)
				ss.Dispose()
				x1 = x2
			Next

			For i As Integer = 0 To mPonte.nodo.N - 1
				x2 = x1 + mPonte.ParInf.materiali(i).Spess * mScala
				ss = New SolidBrush(mPonte.nodo.mat(j, i).Colore)
				DisegnaMat(g, bCol, ss, x1, x2, y2, y1)
				ss.Dispose()
				x1 = x2
			Next

			For i As Integer = 0 To mPonte.nodo.Nadd - 1
				x2 = x1 + mPonte.nodo.mat(0, mPonte.nodo.N + i).Spess * mScala
				ss = New SolidBrush(mPonte.nodo.mat(j, mPonte.nodo.N + i).Colore)
				DisegnaMat(g, bCol, ss, x1, x2, y2, y1)
				ss.Dispose()
				x1 = x2
			Next
			x2 = x0 + wPix
			ss = New SolidBrush(mPonte.SolDx.materiali(j).Colore)
			DisegnaMat(g, bCol, ss, x1, x2, y2, y1)
			ss.Dispose()
			y1 = y2
		Next

		' The top rows cover only the first N columns, starting from nx(0).
		For k As Integer = 0 To mPonte.nodo.Madd1 - 1
			y2 = y1 - mPonte.nodo.mat(mPonte.nodo.M + mPonte.nodo.Madd + k, 0).Spess * mScala
			x1 = nx(0)
			For j As Integer = 0 To mPonte.nodo.N - 1
				x2 = x1 + mPonte.ParInf.materiali(j).Spess * mScala
				ss = New SolidBrush(mPonte.nodo.mat(mPonte.nodo.M + mPonte.nodo.Madd + k, j).Colore)
				DisegnaMat(g, bCol, ss, x1, x2, y2, y1)
				ss.Dispose()
				x1 = x2
			Next
			y1 = y2
		Next
		CompletaGraf(bCol, g)
	End Sub

	''' <summary>
	''' Environment boundary lines are red when the code is 2 and blue otherwise. Environment 0
	''' follows nx(0) from y0 up to ny(4), then runs right to x0 + wPix. Environment 1 follows nx(2)
	''' up to ny(1), then runs right the same way. Orange marks the bottom span nx(0)..nx(1) and the
	''' right-hand span ny(4)..ny(1).
	''' </summary>
	Protected Overrides Sub DisegnaEstInt(ByRef g As System.Drawing.Graphics)
		Dim penRosso As Pen = New Pen(Color.Red, 2)
		Dim penBlu As Pen = New Pen(Color.Blue, 2)
		Dim x1, x2, y1, y2 As Single

		x1 = nx(0)
		x2 = x1
		y1 = ny(4)
		y2 = y0
		If mPonte.cli.Bint(0) = 2 Then
			g.DrawLine(penRosso, x1, y1, x2, y2)
		Else
			g.DrawLine(penBlu, x1, y1, x2, y2)
		End If
		x2 = x0 + wPix
		y2 = y1
		If mPonte.cli.Bint(0) = 2 Then
			g.DrawLine(penRosso, x1, y1, x2, y2)
		Else
			g.DrawLine(penBlu, x1, y1, x2, y2)
		End If

		x1 = nx(2)
		x2 = x1
		y1 = ny(1)
		y2 = y0

		If mPonte.cli.Bint(1) = 2 Then
			g.DrawLine(penRosso, x1, y1, x2, y2)
		Else
			g.DrawLine(penBlu, x1, y1, x2, y2)
		End If
		x2 = x0 + wPix
		y2 = y1
		If mPonte.cli.Bint(1) = 2 Then
			g.DrawLine(penRosso, x1, y1, x2, y2)
		Else
			g.DrawLine(penBlu, x1, y1, x2, y2)
		End If

		Dim penArancio As Pen = New Pen(Color.Orange, 2)
		x1 = nx(0)
		x2 = nx(1)
		y1 = y0
		y2 = y1

		g.DrawLine(penArancio, x1, y1, x2, y2)

		x1 = x0 + wPix
		x2 = x1
		y1 = ny(4)
		y2 = ny(1)
		g.DrawLine(penArancio, x1, y1, x2, y2)
		penRosso.Dispose()
		penBlu.Dispose()
		penArancio.Dispose()
	End Sub


	''' <summary>
	''' Writes layer numbers: rows along x0 + wPix from top to bottom, and columns along y0 from
	''' left to right, with each group numbered on from the last. Example with Madd1 = 1, three
	''' SolDx layers and Madd = 2: top row 1, side-wall rows 2 to 4, added rows 5 and 6.
	''' </summary>
	Protected Overrides Sub ScriviNumeri(ByRef g As System.Drawing.Graphics)

		Dim x1, x2, y1, y2 As Single
		Dim f As New Font("Microsoft sans serif", 8)
		'sinistra
		x1 = x0 + wPix - 10
		y1 = y0 - hPix
		For k As Integer = 0 To mPonte.nodo.Madd1 - 1
			' The row index is reversed so that k = 0 picks row M+Madd+Madd1-1, the topmost one
			' drawn.
			y2 = y1 + mPonte.nodo.mat(mPonte.nodo.M + mPonte.nodo.Madd + mPonte.nodo.Madd1 - 1 - k, 0).Spess * mScala
			g.DrawString((k + 1).ToString, f, Brushes.Black, x1, (y1 + y2) / 2 - f.Size)
			y1 = y2
		Next
		' Skips the whole side-wall height, because those layers are labelled after the added
		' rows.
		y1 = y1 + mPonte.SolDx.Spess * mScala
		For k As Integer = 0 To mPonte.nodo.Madd - 1
			y2 = y1 + mPonte.nodo.mat(mPonte.nodo.M + k, 0).Spess * mScala
			g.DrawString((mPonte.SolDx.materiali.Count + mPonte.nodo.Madd1 + 1 + k).ToString, f, Brushes.Black, x1, (y1 + y2) / 2 - f.Size)
			y1 = y2
		Next
		'destra
		y1 = ny(4)
		x1 = x0 + wPix - 10
		For k As Integer = 0 To mPonte.SolDx.materiali.Count - 1
			y2 = y1 + mPonte.SolDx.materiali(k).Spess * mScala
			' Each side-wall label moves 10 pixels further left, which staggers the labels.
			x1 -= 10
			g.DrawString((k + mPonte.nodo.Madd1 + 1).ToString, f, Brushes.Black, x1, (y1 + y2) / 2 - f.Size)
			y1 = y2
		Next
		'alto SX
		y1 = y0 - 10
		x1 = x0
		For k As Integer = 0 To mPonte.nodo.Nadd1 - 1
			' The columns are reversed as in DisegnaPonteMat, so k = 0 is column N+Nadd+Nadd1-1.
			x2 = x1 + mPonte.nodo.mat(0, mPonte.nodo.N + mPonte.nodo.Nadd + mPonte.nodo.Nadd1 - 1 - k).Spess * mScala
			g.DrawString((k + 1).ToString, f, Brushes.Black, (x1 + x2) / 2 - f.Size / 2, y1)
			x1 = x2
		Next
		' Skips the ParInf width, because its layers are labelled in the last loop, numbered right
		' after the Nadd1 columns.
		x1 = x1 + mPonte.ParInf.Spess * mScala
		For k As Integer = 0 To mPonte.nodo.Nadd - 1
			x2 = x1 + mPonte.nodo.mat(0, mPonte.nodo.N + k).Spess * mScala
			g.DrawString((mPonte.nodo.N + mPonte.nodo.Nadd1 + 1 + k).ToString, f, Brushes.Black, (x1 + x2) / 2 - f.Size / 2, y1)
			x1 = x2
		Next

		x1 = nx(0)
		y1 = y0 - 10

		For k As Integer = 0 To mPonte.ParInf.materiali.Count - 1
			x2 = x1 + mPonte.ParInf.materiali(k).Spess * mScala
			' Each label moves 10 pixels up, so labels of narrow layers do not overlap.
			y1 = y1 - 10
			g.DrawString((k + mPonte.nodo.Nadd1 + 1).ToString, f, Brushes.Black, (x1 + x2) / 2 - f.Size / 2, y1)
			x1 = x2
		Next

		ScriviNumAmb(g, 20)
		f.Dispose()
	End Sub

	''' <summary>
	''' Draws the plaster and intermediate boundaries as straight lines along the same paths as
	''' DisegnaLineeFlusso, with the pen from DefColPenna for each environment code, then adds the
	''' A/B labels. y2 holds lengths here, not coordinates.
	''' </summary>
	Protected Overrides Sub DisegnaBordi(ByRef g As System.Drawing.Graphics)
		Dim y2, x1, y1 As Single, PColR, Pcolg, PcolB As Integer
		'intonaco
		Dim pp As Pen = DefColPenna(mPonte.cli.Bint(0), PColR, Pcolg, PcolB)
		'linea verticale
		x1 = nx(0) : y1 = ny(2) - 1
		y2 = y0 - ny(2)
		g.DrawLine(pp, x1, y1, x1, y1 + y2)
		y2 = nx(0) - x0
		g.DrawLine(pp, x1 - y2, y1, x1, y1)
		'linea orizzontale
		x1 = x0
		y2 = ny(2) - ny(3)
		g.DrawLine(pp, x1, y1 - y2, x1, y1)
		x1 = nx(0) : y1 = ny(3) + 1
		y2 = ny(3) - ny(5)
		g.DrawLine(pp, x1, y1 - y2, x1, y1)
		y2 = nx(0) - x0
		g.DrawLine(pp, x1 - y2, y1, x1, y1)
		'linea orizzontale inf

		y1 = ny(5) + 1
		y2 = nx(1) - nx(0)
		g.DrawLine(pp, x1, y1, x1 + y2, y1)
		x1 = nx(1) : y1 = ny(4) + 1
		y2 = ny(4) - ny(5)
		g.DrawLine(pp, x1, y1 - y2, x1, y1)
		y2 = nx(4) - nx(1)
		g.DrawLine(pp, x1, y1, x1 + y2, y1)

		'intermedia
		pp = DefColPenna(mPonte.cli.Bint(1), PColR, Pcolg, PcolB)
		x1 = nx(2) : y1 = ny(0) - 1
		y2 = y0 - ny(0)
		g.DrawLine(pp, x1, y1, x1, y1 + y2)
		y2 = nx(3) - nx(2)
		g.DrawLine(pp, x1, y1, x1 + y2, y1)
		x1 = nx(3) : y1 = ny(1) - 1
		y2 = ny(0) - ny(1)
		g.DrawLine(pp, x1, y1, x1, y1 + y2)
		y2 = nx(4) - nx(3)
		g.DrawLine(pp, x1, y1, x1 + y2, y1)
		ScriviAB(g)
	End Sub


	''' <summary>
	''' Marks both ends of each environment boundary with A and B, in the brush DefColBrush returns
	''' for that code.
	''' </summary>
	Protected Overrides Sub ScriviAB(ByRef g As System.Drawing.Graphics)
		'centri interni
		Dim x1, y1 As Single, colore As System.Drawing.Brush
		Dim f As New Font("Microsoft sans serif", 10, FontStyle.Bold)
		colore = Brushes.Black
		Dim rr, gg, bb As Integer
		For i As Integer = 0 To 1
			colore = DefColBrush(mPonte.cli.Bint(i), rr, gg, bb)
			Select Case i
				Case 0
					x1 = nx(0) - f.Size - 5
					' When nx(0) equals x0, the A is kept at x0 rather than shifted left of it.
					If nx(0) = x0 Then x1 = x0
					y1 = y0 - f.Size - 5
					g.DrawString("A", f, colore, x1, y1)
					x1 = x0 + wPix - f.Size - 5
					y1 = ny(4) - f.Size - 5
					' When ny(4) equals y0 - hPix, the B is kept at that height rather than raised
					' above it.
					If ny(4) = y0 - hPix Then y1 = y0 - hPix
					g.DrawString("B", f, colore, x1, y1)
				Case 1
					x1 = nx(1)
					y1 = y0 - f.Size - 5
					g.DrawString("A", f, colore, x1, y1)
					x1 = x0 + wPix - f.Size - 5
					y1 = ny(1)
					g.DrawString("B", f, colore, x1, y1)
			End Select
		Next
		f.Dispose()
	End Sub


	''' <summary>
	''' Colours the environment numbers: code 0 blue, 1 green, 2 red. Any other code keeps the
	''' current brush, which is black for "1", while "2" reuses whatever "1" used. Both labels sit
	''' half a scale unit above y0.
	''' </summary>
	Protected Overrides Sub ScriviNumAmb(ByRef g As System.Drawing.Graphics, ByVal AltFont As Integer)
		'centri ambienti
		Dim xx As Single, yy As Single
		Dim f As Font, ss As Brush
		ss = Brushes.Black
		f = New Font("Microsoft sans serif", AltFont, System.Drawing.FontStyle.Bold)
		'interno
		xx = x0 - 2 * f.Size
		yy = y0 - mScala * 0.5
		Select Case mPonte.cli.Bint(0)
			Case 0
				ss = Brushes.Blue
			Case 1
				ss = Brushes.Green
			Case 2
				ss = Brushes.Red
		End Select

		g.DrawString("1", f, ss, xx, yy)
		'esterno
		xx = nx(2) + mScala * 0.5 + f.Size
		Select Case mPonte.cli.Bint(1)
			Case 0
				ss = Brushes.Blue
			Case 1
				ss = Brushes.Green
			Case 2
				ss = Brushes.Red
		End Select
		g.DrawString("2", f, ss, xx, yy)
		f.Dispose()
	End Sub

	''' <summary>
	''' Outlines cell (indX, indY) with a 3-pixel black rectangle drawn directly onto img. indX
	''' covers the Nadd1 reversed columns, then the N ParInf columns, then the Nadd columns, and
	''' Nadd1+N+Nadd for the SolDx strip ending at x0 + wPix. indY covers the Madd1 top rows, the M
	''' side-wall rows, the Madd rows, and Madd1+M+Madd for the ParInf band. An index that matches
	''' no case leaves its coordinates at zero.
	''' </summary>
	Public Overrides Sub EvidMat(ByVal indX As Integer, ByVal indY As Integer)
		If indX < 0 Or indY < 0 Then Exit Sub
		Dim gT As Graphics = Graphics.FromImage(img)
		Dim x1, y1, x2, y2 As Single
		Dim kk As Double
		'individuo a quale struttura riferito
		'x
		With mPonte.nodo
			Select Case indX
				Case 0 To .Nadd1 - 1
					kk = 0
					' The offset from x0 adds up the widths of the reversed columns that come
					' before indX.
					For i As Integer = 0 To indX - 1
						kk = kk + .mat(0, .N + .Nadd + .Nadd1 - 1 - i).Spess
					Next
					x1 = x0 + kk * mScala
					x2 = x1 + .mat(0, .N + .Nadd + .Nadd1 - 1 - indX).Spess * mScala
				Case .Nadd1 To .Nadd1 + .N - 1
					kk = 0
					For i As Integer = 0 To indX - .Nadd1 - 1
						kk = kk + mPonte.ParInf.materiali(i).Spess
					Next
					x1 = nx(0) + kk * mScala
					x2 = x1 + mPonte.ParInf.materiali(indX - .Nadd1).Spess * mScala
				Case .Nadd1 + .N To .Nadd1 + .N + .Nadd - 1
					kk = 0
					For i As Integer = 0 To indX - .Nadd1 - .N - 1
						kk = kk + .mat(0, .N + i).Spess
					Next
					x1 = nx(2) + kk * mScala
					' indX - Nadd1 gives the matrix column. With Nadd1 = 1, N = 3 and indX = 4 it
					' gives column 3, the first added column, which starts at nx(2).
					x2 = x1 + .mat(0, indX - .Nadd1).Spess * mScala
				Case .Nadd1 + .N + .Nadd
					x1 = x0 + wPix - mPonte.SolDx.Lungh * mScala
					x2 = x0 + wPix
			End Select
			'y
			Select Case indY
				Case 0 To .Madd1 - 1
					kk = 0
					For i As Integer = 0 To indY - 1
						kk = kk + .mat(.M + .Madd + .Madd1 - 1 - i, 0).Spess
					Next
					y1 = y0 - hPix + kk * mScala
					y2 = y1 + .mat(.M + .Madd + .Madd1 - 1 - indY, 0).Spess * mScala
				Case .Madd1 To .M + .Madd1 - 1
					kk = 0
					For i As Integer = 0 To indY - .Madd1 - 1
						kk = kk + mPonte.SolDx.materiali(i).Spess
					Next
					y1 = ny(4) + mScala * kk
					y2 = y1 + mScala * mPonte.SolDx.materiali(indY - .Madd1).Spess
				Case .M + .Madd1 To .Madd1 + .M + .Madd - 1
					kk = 0
					' i counts in display indices, so i - Madd1 turns it back into a matrix row
					' starting at M.
					For i As Integer = .M + .Madd1 To indY - 1
						kk = kk + .mat(i - .Madd1, 0).Spess
					Next
					y1 = ny(1) + mScala * kk
					y2 = y1 + mScala * .mat(indY - .Madd1, 0).Spess
				Case .Madd1 + .M + .Madd
					y1 = y0 - mPonte.ParInf.Lungh * mScala
					y2 = y0
			End Select

		End With
		Dim penNero As Pen = New Pen(Color.Black, 3)
		gT.DrawRectangle(penNero, x1, y1, x2 - x1, y2 - y1)
		penNero.Dispose()
		gT.Dispose()
	End Sub

	''' <summary>
	''' Reverses EvidMat: it converts the point to physical coordinates and returns {column, row} in
	''' the same index scheme, with -1 where a coordinate is out of range. Each branch starts at the
	''' far edge of the first layer and steps one layer at a time until the coordinate fits. Select
	''' Case ranges share their end values, so a value exactly on a boundary goes to the earlier
	''' case.
	''' </summary>
	Public Overrides Function PuntoToInd(ByVal p As Point) As Integer()
		Dim a() As Double = CoordGrafToFis(p)
		Dim i1 As Integer = -1, i2 As Integer = -1
		If a(0) > 0 Then
			With mPonte.nodo
				Select Case a(0)
					Case 0 To mPonte.SpessX(0)	 'sinistra
						' Column Nadd1+N+Nadd-1 is the same as N+Nadd+Nadd1-1, the leftmost cell.
						Dim t As Double = .mat(0, .Nadd1 + .N + .Nadd - 1).Spess
						i2 = 0
						Do Until a(0) <= t
							i2 += 1
							t += .mat(0, .N + .Nadd + .Nadd1 - 1 - i2).Spess
						Loop
					Case mPonte.SpessX(0) To mPonte.SpessX(1)	 'parte piena sinistra
						Dim t As Double = mPonte.SpessX(0) + mPonte.ParInf.materiali(0).Spess
						i2 = .Nadd1
						Do Until a(0) <= t
							i2 += 1
							t += mPonte.ParInf.materiali(i2 - .Nadd1).Spess
						Loop
					Case mPonte.SpessX(1) To mPonte.SpessX(2)
						Dim t As Double = mPonte.SpessX(1) + .mat(0, mPonte.nodo.N).Spess
						i2 = .N + .Nadd1
						Do Until a(0) <= t
							i2 += 1
							t += .mat(0, i2 - .Nadd1).Spess
						Loop
					Case Else
						i2 = .N + .Nadd + .Nadd1
				End Select

			End With
		End If

		'y
		If a(1) >= 0 Then
			With mPonte.nodo
				Select Case a(1)
					' Physical y grows upward from y0, so the lowest band maps to the ParInf index
					' M+Madd+Madd1.
					Case 0 To mPonte.SpessY(0)	 'sopra
						i1 = .M + .Madd + .Madd1
					Case mPonte.SpessY(0) To mPonte.SpessY(1)  'parte piena
						' The walk starts at matrix row M+Madd-1, the one just above ParInf, and
						' lowers the display index as it climbs.
						Dim t As Double = mPonte.ParInf.Lungh + .mat(.M + .Madd - 1, 0).Spess
						i1 = .M + .Madd + .Madd1 - 1
						Do Until a(1) <= t
							i1 -= 1
							t += .mat(i1 - .Madd1, 0).Spess
						Loop
					Case mPonte.SpessY(1) To mPonte.SpessY(2) 'parte piena DX
						Dim t As Double = mPonte.SpessY(1) + mPonte.SolDx.materiali(.M - 1).Spess
						i1 = mPonte.SolDx.materiali.Count + mPonte.nodo.Madd1 - 1
						Do Until a(1) <= t
							' The walk stops at the first side-wall layer, so a coordinate beyond
							' the summed thickness cannot step past the list.
							If i1 = .Madd1 Then Exit Do
							i1 -= 1
							t += mPonte.SolDx.materiali(i1 - .Madd1).Spess
						Loop
					Case Else
						Dim t As Double = mPonte.SpessY(2) + mPonte.nodo.mat(mPonte.nodo.M + mPonte.nodo.Madd, 0).Spess
						i1 = mPonte.nodo.Madd1 - 1
						Do Until a(1) <= t
							' The same guard applies to the top rows, where index 0 is the
							' topmost.
							If i1 = 0 Then Exit Do
							i1 -= 1
							t += .mat(.M + .Madd + .Madd1 - 1 - i1, 0).Spess
						Loop
				End Select
			End With
		End If
		Return New Integer() {i2, i1}
	End Function

	''' <summary>
	''' When bDef = 1 it builds the nodal outline, in which nx(2) = nx(1), ny(2) = ny(1) and ny(4) =
	''' ny(3), so some bands have zero size. Otherwise the nodes come from the bridge's default
	''' indexer and from SpessEfY. Both arrays are reallocated on every call.
	''' </summary>
	Protected Overrides Sub CalcDim(ByVal bDef As Byte)
		'ritorna struttura dimensioni
		ReDim nx(4), ny(5)
		If bDef = 1 Then
			'nodali
			For i As Integer = 0 To 1
				nx(i) = x0 + mPonte.SpessX(i) * mScala
			Next
			nx(2) = nx(1)
			For i As Integer = 3 To 4
				nx(i) = x0 + mPonte.SpessX(i - 1) * mScala
			Next

			For i As Integer = 0 To 1
				ny(i) = y0 - mPonte.SpessY(i) * mScala
			Next
			ny(2) = ny(1)
			ny(3) = y0 - mPonte.SpessY(2) * mScala
			ny(4) = ny(3)
			ny(5) = y0 - mPonte.SpessY(3) * mScala
		Else
			'effettive
			For i As Integer = 0 To 4
				nx(i) = x0 + mPonte(i) * mScala
			Next
			For i As Integer = 0 To 5
				ny(i) = y0 - mPonte.SpessEfY(i) * mScala
			Next
		End If
	End Sub

	''' <summary>
	''' Returns False when (x, y) lies inside the outline and True otherwise, by testing x against
	''' the horizontal extent of the band that contains y. The ElseIf chain gives a y that lies on a
	''' shared node line to the upper band. Example: a y between ny(1) and ny(0) counts as inside
	''' only for nx(0) &lt;= x &lt;= nx(3). A negative y, or a y below y0, counts as outside.
	''' </summary>
	Protected Overrides Function VerBordo(ByVal x As Single, ByVal y As Single) As Boolean
		Dim ris As Boolean = False
		Dim yy As Single = y
		If yy >= 0 AndAlso yy <= ny(5) Then
			ris = True
		ElseIf yy >= ny(5) AndAlso yy <= ny(4) + 1 Then
			If x < nx(0) Or x > nx(1) Then
				ris = True
			Else
				ris = False
			End If
		ElseIf yy >= ny(4) AndAlso yy <= ny(3) Then
			If x < nx(0) Or x > nx(4) Then
				ris = True
			Else
				ris = False
			End If
		ElseIf yy >= ny(3) AndAlso yy <= ny(2) Then
			If x < x0 Or x > nx(4) Then
				ris = True
			Else
				ris = False
			End If

		ElseIf yy >= ny(2) AndAlso yy <= ny(1) Then
			If x < nx(0) Or x > nx(4) Then
				ris = True
			Else
				ris = False
			End If
		ElseIf yy >= ny(1) AndAlso yy <= ny(0) Then
			If x < nx(0) Or x > nx(3) Then
				ris = True
			Else
				ris = False
			End If
		ElseIf yy >= ny(0) AndAlso yy <= y0 Then
			If x < nx(0) Or x > nx(2) Then
				ris = True
			Else
				ris = False
			End If
		Else
			ris = True
		End If
		Return ris
	End Function
	Public Sub New(ByRef po As ClsPonte)
		MyBase.New(po)
	End Sub
End Class
