Imports it.zenvozo.base

''' <summary>
''' Classe per il Disegno dello schema di calcolo
''' utilizzato in ClsPonte (Drawing3F-case)
''' Progettata con la ClsGrafBW (o ClsParAQ)- 
''' Modif 30.5.12
''' </summary>
Public Class ClsGrafBW2 : Inherits ClsGraf

	Private dimNx As Integer
	''' <summary>
	''' Scrive i Numeri delle strutture in campana
	''' </summary>
	Protected Overrides Sub ScriviNumStrutt(ByRef g As Graphics)
		Dim black As Brush = Brushes.Black
		Dim font As New Font("Microsoft sans serif", 20, FontStyle.Bold)
		Dim x, y As Single

		For i As Integer = 0 To 2
			black = Brushes.Black
			Select Case i
				Case 0
					x = (nx(mPonte.nodo.Madd) + nx(mPonte.nodo.Madd + 1)) / 2 - 10
					y = y0
				Case 1
					x = x0 + wPix
					y = (ny(mPonte.nodo.Madd + 1) + ny(mPonte.nodo.Madd + 3)) / 2 - 20
				Case 2
					x = (nx(2 * mPonte.nodo.Madd + mPonte.nodo.Madd1) + nx(2 * mPonte.nodo.Madd + mPonte.nodo.Madd1 + 1)) / 2 - 10
					y = y0 - hPix - 30

			End Select
			g.DrawString((i + 1).ToString, font, black, x, y)

		Next
		font.Dispose()
	End Sub

	''' <summary>
	''' Disegna le linee di flusso alla Barbero
	''' </summary>
	Protected Overrides Sub DisegnaLineeFlusso(ByRef g As Graphics)
		Dim l As Double
		Dim x, y As Single
		Dim nod As ClsNodo = mPonte.nodo

		If mPonte.cli.Bint(2) > 0 Then
			'Appoggio inferiore - linea orizzontale in basso
			l = mScala * mPonte.SolDx.Lungh
			x = nx(dimNx - 1)
			y = ny(nod.Madd + 3) + 1
			Me.DisegnaLinee(l, x, y, 1, g)

			'Prima parete sotto S.D. (in mod presenza)
			For i As Integer = 1 To nod.Madd1
				x = nx(dimNx - 1 - i)
				y = ny(nod.Madd + 2 + i)
				l = nx(dimNx - i) - nx(dimNx - 1 - i)
				Me.DisegnaLinee(l, x, y, 1, g)
				l = ny(nod.Madd + 2 + i) - ny(nod.Madd + 3 + i)
				Me.DisegnaLinee(l, x, y, -2, g)

			Next
		End If


		'S.D.
		'if parete Sup opzionata
		If mPonte.cli.Bint(1) > 0 Then
			For i As Integer = 1 To nod.Madd
				x = nx(mPonte.nodo.Madd + i)
				y = ny(i) - 1
				If i = mPonte.nodo.Madd Then
					l = nx(2 * mPonte.nodo.Madd + 2 * mPonte.nodo.Madd1 + 1) - nx(mPonte.nodo.Madd + i)
				Else

					l = nx(mPonte.nodo.Madd + i + 1) - nx(mPonte.nodo.Madd + i)
				End If
				Me.DisegnaLinee(l, x, y, 1, g)
				l = ny(i - 1) - ny(i)
				Me.DisegnaLinee(l, x, y, 2, g)
			Next
			'Appoggio superiore oriz in alto
			l = mScala * mPonte.SolDx.Lungh
			x = nx(dimNx - 1)
			y = ny(mPonte.nodo.Madd) - 1
			Me.DisegnaLinee(l, x, y, 1, g)
		End If


		'Sin e soletta superiore
		If mPonte.cli.Bint(0) > 0 Then
			'Sinistra
			For i As Integer = 1 To nod.Madd
				x = nx(i)
				y = ny(nod.Madd + 1 - i)
				l = nx(i) - nx(i - 1)
				Me.DisegnaLinee(l, x, y, -1, g)
				l = ny(nod.Madd - i) - ny(nod.Madd + 1 - i)
				Me.DisegnaLinee(l, x, y, 2, g)
			Next
			'Sns appoggio sup
			x = nx(0)
			y = ny(nod.Madd + 1) - 1
			l = nx(0) - x0
			Me.DisegnaLinee(l, x, y, -1, g)
			l = ny(nod.Madd) - ny(nod.Madd + 1)
			Me.DisegnaLinee(l, x, y, 2, g)
			x = x0
			l = ny(nod.Madd + 1) - ny(nod.Madd + 2)
			Me.DisegnaLinee(l, x, y, -2, g)
			'sns appoggio inf
			x = nx(0)
			y = ny(nod.Madd + 2)
			l = nx(0) - x0
			Me.DisegnaLinee(l, x, y, -1, g)
			l = ny(nod.Madd + 2) - ny(nod.Madd + 3)
			Me.DisegnaLinee(l, x, y, -2, g)


			'Soletta superiore
			'Prima parete
			For i As Integer = 1 To mPonte.nodo.Madd1
				x = nx(2 * mPonte.nodo.Madd + i)
				y = ny(mPonte.nodo.Madd + 2 + i)
				If i = 1 Then
					l = nx(2 * mPonte.nodo.Madd + i) - nx(0)
				Else
					l = nx(2 * mPonte.nodo.Madd + i) - nx(2 * mPonte.nodo.Madd + i - 1)
				End If
				Me.DisegnaLinee(l, x, y, -1, g)
				l = ny(mPonte.nodo.Madd + 2 + i) - ny(mPonte.nodo.Madd + 3 + i)
				Me.DisegnaLinee(l, x, y, -2, g)
			Next
		End If

		nod = Nothing
	End Sub

	''' <summary>
	''' Disegna pontemat date le dimensioni in spessori dimx e dimy
	''' rimpicciolite per ingrandire il ponte
	''' </summary>
	Public Overrides Sub DisegnaPonteMat(ByVal dimX As Integer, ByVal dimY As Integer, ByVal bCol As Byte, Optional ByRef g As Graphics = Nothing)
		MyBase.DisegnaPonteMat(dimX, dimY, bCol, g)

		Dim newx, newy, oldx, oldy As Single
		Dim b As SolidBrush
		Dim nod As ClsNodo = mPonte.nodo

		'Sinistra
		oldy = y0 - hPix
		' oldy carries over between the three band loops. Each band starts where the previous one
		' ended, from y0 - hPix downward, so the loop order fixes the vertical order.
		For j As Integer = nod.Madd1 - 1 To 0 Step -1
			newy = oldy + nod.mat(nod.M + nod.Madd + j, 0).Spess * mScala
			oldx = nx(0)
			For i As Integer = 0 To nod.Nadd - 1
				' Every row takes its column widths from row 0 of mat. Only the colour comes from
				' row j.
				newx = oldx + nod.mat(0, i).Spess * mScala
				b = New SolidBrush(nod.mat(nod.M + nod.Madd + j, i).Colore)
				Me.DisegnaMat(g, bCol, b, oldx, newx, oldy, newy)
				b.Dispose()
				oldx = newx
			Next
			oldy = newy
		Next

		'Appoggio inf e dx fino a appoggio inf
		For j As Integer = 0 To nod.M - 1
			newy = oldy + CType(mPonte.SolDx, ClsPareteBase).materiali(j).Spess * mScala
			oldx = x0
			' This band starts at x0 with the Nadd1 columns in reverse order, then the Nadd
			' columns. It then fills up to x0 + wPix with the SolDx colour.
			For i As Integer = nod.Nadd1 - 1 To 0 Step -1
				newx = oldx + nod.mat(0, nod.Nadd + i).Spess * mScala
				b = New SolidBrush(nod.mat(j, nod.Nadd + i).Colore)
				Me.DisegnaMat(g, bCol, b, oldx, newx, oldy, newy)
				b.Dispose()
				oldx = newx
			Next
			For i As Integer = 0 To nod.Nadd - 1
				newx = oldx + nod.mat(0, i).Spess * mScala
				b = New SolidBrush(nod.mat(j, i).Colore)
				Me.DisegnaMat(g, bCol, b, oldx, newx, oldy, newy)
				b.Dispose()
				oldx = newx
			Next
			newx = x0 + wPix
			b = New SolidBrush(CType(mPonte.SolDx, ClsPareteBase).materiali(j).Colore)
			Me.DisegnaMat(g, bCol, b, oldx, newx, oldy, newy)
			b.Dispose()
			oldy = newy
		Next

		'Sopra
		For j As Integer = 0 To nod.Madd - 1
			newy = oldy + nod.mat(nod.M + j, 0).Spess * mScala
			newx = nx(0)
			For i As Integer = 0 To nod.Nadd - 1
				oldx = newx
				newx = oldx + nod.mat(0, i).Spess * mScala
				b = New SolidBrush(nod.mat(nod.M + j, i).Colore)
				Me.DisegnaMat(g, bCol, b, oldx, newx, oldy, newy)
				b.Dispose()
			Next
			oldy = newy
		Next
		nod = Nothing
		' Called last so that it draws over the material fills.
		CompletaGraf(bCol, g)
	End Sub


	''' <summary>
	''' Disegna Le Frecce della S.D. e S.S. qualsivoglia siano i Vincoli e colora il Ponte in modo diverso a seconda
	''' dei vincoli e dello schema
	''' </summary>
	Protected Overrides Sub DisegnaEstInt(ByRef g As System.Drawing.Graphics)
		Dim pSin As New Pen(Color.Red, 2)
		Dim pDx As New Pen(Color.Blue, 2)
		Dim pP As Pen
		Dim x1, y1, x2, y2 As Single
		Dim Hsin, Hdex As Double

		'Caduta in Metri sx e dx
		For i As Integer = 0 To mPonte.nodo.Madd - 1
			' Hsin sums the Madd rows starting at row M and is measured up from y0. Hdex sums the
			' Madd1 rows starting at M + Madd and is measured down from y0 - hPix.
			Hsin += mPonte.nodo.mat(mPonte.nodo.M + i, 0).Spess
		Next
		For i As Integer = 0 To mPonte.nodo.Madd1 - 1
			Hdex += mPonte.nodo.mat(mPonte.nodo.M + mPonte.nodo.Madd + i, 0).Spess
		Next

		'Caso Schema 3F tipo ponte qualsivoglia sx1
		If mPonte.cli.Bint(0) < 2 And mPonte.cli.Bint(1) < 2 And mPonte.cli.Bint(2) = 2 Then

			'Sin 
			x1 = nx(0) : x2 = x1
			y1 = y0 - CSng(Hsin * mScala) : y2 = y0 - hPix
			g.DrawLine(pDx, x1, y1, x2, y2)
			'sotto
			x1 = nx(0) : x2 = x0 + wPix
			y1 = y0 - CSng(Hsin * mScala) : y2 = y1
			g.DrawLine(pDx, x1, y1, x2, y2)
			'Dx
			x1 = nx(dimNx - 1) : x2 = x1
			y1 = y0 - hPix : y2 = y0 - hPix + Hdex * mScala
			g.DrawLine(pSin, x1, y1, x2, y2)
			'sotto
			x1 = nx(dimNx - 1) : x2 = x0 + wPix
			y2 = y0 - hPix + Hdex * mScala : y1 = y2
			g.DrawLine(pSin, x1, y1, x2, y2)
		End If

		'Caso Schema 3F tipo ponte qualsivoglia sup 2
		If mPonte.cli.Bint(0) < 2 And mPonte.cli.Bint(1) = 2 And mPonte.cli.Bint(2) < 2 Then
			'Sin estremo inf
			x1 = nx(0) : x2 = x1
			y1 = y0 - hPix + Hdex * mScala : y2 = y0
			g.DrawLine(pDx, x1, y1, x2, y2)
			'sotto estremo inf
			x1 = nx(0) : x2 = x0 + wPix
			y1 = y0 - hPix + Hdex * mScala : y2 = y1
			g.DrawLine(pDx, x1, y1, x2, y2)
			'Dx estremo supe
			x1 = nx(dimNx - 1) : x2 = x1
			y1 = y0 : y2 = y0 - Hsin * mScala
			g.DrawLine(pSin, x1, y1, x2, y2)
			'sotto estremo sup
			x1 = nx(dimNx - 1) : x2 = x0 + wPix
			y2 = y0 - Hsin * mScala : y1 = y2
			g.DrawLine(pSin, x1, y1, x2, y2)
		End If

		'Caso Schema 3F tipo ponte qualsivoglia sup sx 3 sinis sotto
		If mPonte.cli.Bint(0) < 2 And mPonte.cli.Bint(1) = 2 And mPonte.cli.Bint(2) = 2 Then
			'Sin estremo 
			x1 = nx(0) : x2 = x1
			y1 = y0 : y2 = y0 - hPix
			g.DrawLine(pDx, x1, y1, x2, y2)
			'Dx estremo supe = Vecchio parete sup
			x1 = nx(dimNx - 1) : x2 = x1
			y1 = y0 : y2 = y0 - Hsin * mScala
			g.DrawLine(pSin, x1, y1, x2, y2)
			'Vecchio parete inf dx
			y1 = y0 - hPix : y2 = y0 - hPix + Hdex * mScala
			g.DrawLine(pSin, x1, y1, x2, y2)
		End If

		'Caso Schema 3F tipo ponte qualsivoglia sup dx 4
		If mPonte.cli.Bint(0) = 2 And mPonte.cli.Bint(1) < 2 And mPonte.cli.Bint(2) < 2 Then
			'Sin estremo 
			x1 = nx(0) : x2 = x1
			y1 = y0 : y2 = y0 - hPix
			g.DrawLine(pSin, x1, y1, x2, y2)

			'Dx estremo supe
			x1 = nx(dimNx - 1) : x2 = x1
			y1 = y0 : y2 = y0 - Hsin * mScala
			g.DrawLine(pDx, x1, y1, x2, y2)
			'Vecchio parete inf dx
			y1 = y0 - hPix : y2 = y0 - hPix + Hdex * mScala
			g.DrawLine(pDx, x1, y1, x2, y2)
		End If

		'Caso Schema 3F tipo ponte qualsivoglia sup dx inf sx 8
		If mPonte.cli.Bint(0) = 2 And mPonte.cli.Bint(1) < 2 And mPonte.cli.Bint(2) = 2 Then
			'Sin estremo 
			x1 = nx(0) : x2 = x1
			y1 = y0 - hPix + Hdex * mScala : y2 = y0
			g.DrawLine(pSin, x1, y1, x2, y2)
			'sotto estremo sin
			x1 = nx(0) : x2 = x0 + wPix
			y1 = y0 - hPix + Hdex * mScala : y2 = y1
			g.DrawLine(pSin, x1, y1, x2, y2)

			'Dx estremo supe
			x1 = nx(dimNx - 1) : x2 = x1
			y1 = y0 : y2 = y0 - Hsin * mScala
			g.DrawLine(pDx, x1, y1, x2, y2)
			'sotto estremo dx
			x1 = nx(dimNx - 1) : x2 = x0 + wPix
			y2 = y0 - Hsin * mScala : y1 = y2
			g.DrawLine(pDx, x1, y1, x2, y2)
		End If

		'Caso Schema 3F tipo ponte qualsivoglia SOLO sup sx
		If mPonte.cli.Bint(0) = 2 And mPonte.cli.Bint(1) = 2 And mPonte.cli.Bint(2) < 2 Then
			'Sin estremo sup
			x1 = nx(0) : x2 = x1
			y1 = y0 - Hsin * mScala : y2 = y0 - hPix
			g.DrawLine(pSin, x1, y1, x2, y2)
			'Sin estremo inf
			x1 = nx(0) : x2 = x0 + wPix
			y1 = y0 - Hsin * mScala : y2 = y1
			g.DrawLine(pSin, x1, y1, x2, y2)

			'Dx estremo inf
			x1 = nx(dimNx - 1) : x2 = x1
			y1 = y0 - hPix : y2 = y0 - hPix + Hdex * mScala
			g.DrawLine(pDx, x1, y1, x2, y2)
			'Dx estremo sup
			x1 = nx(dimNx - 1) : x2 = x0 + wPix
			y2 = y0 - hPix + Hdex * mScala : y1 = y2
			g.DrawLine(pDx, x1, y1, x2, y2)
		End If

		'Duc SD('A')
		pP = New Pen(Color.Orange, 2)
		x1 = x0 + wPix : x2 = x1
		' The orange segment joins the two heights on the right edge, from y0 - hPix + Hdex down
		' to y0 - Hsin.
		y1 = y0 - hPix + Hdex * mScala : y2 = y0 - Hsin * mScala
		g.DrawLine(pP, x1, y1, x2, y2)
		pP.Dispose()
		pSin.Dispose()
		pDx.Dispose()

	End Sub

	''' <summary>
	''' Scrive i numeri delle strutture  contate dall'alto a sinistra e per strutture, e dopo a Dx 
	''' </summary>
	Protected Overrides Sub ScriviNumeri(ByRef g As Graphics)
		Dim f As New Font("Microsoft sans serif", 8)
		Dim x, x1, y, y1 As Single
		Dim h As Double

		With mPonte.nodo

			'''''''''''''''''''''''''Sin 3F sup
			x = x0 + wPix - 10 : y = y0 - hPix : y1 = y

			'Strutture superiori
			For i As Integer = 1 To .Madd1
				y = y1
				y1 = y + .mat(.M + .Madd + .Madd1 - i, 0).Spess * mScala
				g.DrawString(i.ToString, f, Brushes.Black, x, (y + y1) / 2 - f.Size)
			Next
			'Soletta superiore e relativa parete coperta
			y = y1 + CType(mPonte.SolDx, ClsPareteBase).Spess * mScala
			y1 = y + .mat(.M, 0).Spess * mScala
			g.DrawString((.M + .Madd1 + 1).ToString, f, Brushes.Black, x, (y + y1) / 2 - f.Size)
			For i As Integer = 1 To .Madd - 1
				y = y1
				y1 = y + .mat(.M + i, 0).Spess * mScala
				g.DrawString((.M + .Madd1 + 1 + i).ToString, f, Brushes.Black, x, (y + y1) / 2 - f.Size)
			Next

			For i As Integer = 0 To .Madd1 - 1
				h += .mat(.M + .Madd + i, 0).Spess
			Next

			''''''''''''''''''''''''''''''' Sin3f Inf
			y = y0 - hPix + h * mScala
			x = x0 + wPix - 10

			For i As Integer = 0 To .M - 1
				y1 = y + CType(mPonte.SolDx, ClsPareteBase).materiali(i).Spess * mScala
				' Each label moves 10 pixels further left, giving a staircase so that labels on
				' thin layers do not overlap.
				x -= 10
				g.DrawString((i + .Madd1 + 1).ToString, f, Brushes.Black, x, (y + y1) / 2 - f.Size)
				y = y1
			Next

			'''''''''''''''''''''''''''''''Sup
			y = y0 - 10 : x = x0 : x1 = x
			For i As Integer = 1 To .Nadd1
				x1 = x + .mat(0, .N + .Nadd + .Nadd1 - i).Spess * mScala
				g.DrawString(i.ToString, f, Brushes.Black, (x + x1) / 2 - f.Size / 2, y)
				x = x1
			Next
			' Soletta Inf
			x = x1 + CType(mPonte.ParInf, ClsPareteBase).Spess * mScala

			For i As Integer = 0 To .Nadd - 1
				x1 = x + .mat(0, .N + i).Spess * mScala
				g.DrawString((.N + .Nadd1 + 1 + i).ToString, f, Brushes.Black, (x + x1) / 2 - f.Size / 2, y)
				x = x1
			Next


			''''''''''''''''''''''''''''sx 3f = oriz
			x = nx(0) : y = y0 - 10
			'Ciclo strutture 
			For i As Integer = 0 To .N - 1
				x1 = x + .mat(0, i).Spess * mScala
				' Each label moves 10 pixels further up, for the same reason.
				y -= 10
				g.DrawString((i + .Nadd1 + 1).ToString, f, Brushes.Black, (x + x1) / 2 - f.Size / 2, y)
				x = x1
			Next
		End With
		f.Dispose()
		' Structure numbers and side numbers are drawn after the layer numbers, so they appear on
		' top.
		ScriviNumStrutt(g)
		ScriviNumAmb(g, 20)
	End Sub

	''' <summary>
	''' Disegna i bordi dei materiali con spessore principale lw
	''' </summary>
	Protected Overrides Sub DisegnaBordi(ByRef g As System.Drawing.Graphics)
		Dim dimn As Integer = 8 + 2 * mPonte.nodo.Madd1
		Dim pBordo As Pen
		Dim x, y, len As Single
		Dim r, c, t As Integer
		'*****************************************************
		'Calcolo bordi da ametà di addolcimento
		'Utilizza coordinate addolcimento Nx,Ny ponte intero
		'*****************************************************
		''''''''''''''''''' Sin 3F sup
		'Strutture superiori
		pBordo = DefColPenna(mPonte.cli.Bint(0), r, c, t)
		' Side 1 uses the pen chosen from Bint(0), side 2 the pen from Bint(1), and the third side
		' the pen from Bint(2).
		For i As Integer = 1 To mPonte.nodo.Madd
			x = nx(i) : y = ny(mPonte.nodo.Madd + 1 - i)
			len = nx(i) - nx(i - 1)
			g.DrawLine(pBordo, x - len, y, x, y)
			len = ny(mPonte.nodo.Madd - i) - ny(mPonte.nodo.Madd + 1 - i)
			g.DrawLine(pBordo, x, y, x, y + len)
		Next
		'Soletta Superiore e relativa parete sottile
		x = nx(0) : y = ny(mPonte.nodo.Madd + 1) - 1
		len = nx(0) - x0
		g.DrawLine(pBordo, x - len, y, x, y)
		len = ny(mPonte.nodo.Madd) - ny(mPonte.nodo.Madd + 1)
		g.DrawLine(pBordo, x, y, x, y + len)

		'Coordinate appoggio superiore
		x = x0
		len = ny(mPonte.nodo.Madd + 1) - ny(mPonte.nodo.Madd + 2)
		g.DrawLine(pBordo, x, y - len, x, y)
		x = nx(0) : y = ny(mPonte.nodo.Madd + 2)
		len = nx(0) - x0
		g.DrawLine(pBordo, x - len, y, x, y)
		len = ny(mPonte.nodo.Madd + 2) - ny(mPonte.nodo.Madd + 3)
		g.DrawLine(pBordo, x, y - len, x, y)

		'Soletta superiore
		'Ciclo prima parete sup
		For i As Integer = 1 To mPonte.nodo.Madd1
			x = nx(2 * mPonte.nodo.Madd + i)
			y = ny(mPonte.nodo.Madd + 2 + i)
			'modif 25.2.15
			If i = 1 Then
				len = nx(2 * mPonte.nodo.Madd + i) - nx(0)
			Else
				len = nx(2 * mPonte.nodo.Madd + i) - nx(2 * mPonte.nodo.Madd + i - 1)
			End If
			g.DrawLine(pBordo, x - len, y, x, y)
			len = ny(mPonte.nodo.Madd + 2 + i) - ny(mPonte.nodo.Madd + 3 + i)
			g.DrawLine(pBordo, x, y - len, x, y)

		Next

		pBordo = DefColPenna(mPonte.cli.Bint(1), r, c, t)
		For i As Integer = 1 To mPonte.nodo.Madd
			x = nx(mPonte.nodo.Madd + i) : y = ny(i) - 1
			' The last step runs on to nx(2 * Madd + 2 * Madd1 + 1) instead of the next column.
			If i = mPonte.nodo.Madd Then
				len = nx(2 * mPonte.nodo.Madd + 2 * mPonte.nodo.Madd1 + 1) - nx(mPonte.nodo.Madd + i)
			Else

				len = nx(mPonte.nodo.Madd + i + 1) - nx(mPonte.nodo.Madd + i)
			End If
			g.DrawLine(pBordo, x, y, x + len, y)
			len = ny(i - 1) - ny(i)
			g.DrawLine(pBordo, x, y, x, y + len)
		Next
		len = mScala * mPonte.SolDx.Lungh
		x = nx(dimNx - 1) : y = ny(mPonte.nodo.Madd) - 1
		g.DrawLine(pBordo, x, y, x + len, y)


		' ---------------------------  terzo lato 3F

		pBordo = DefColPenna(mPonte.cli.Bint(2), r, c, t)
		' Sides 1 and 2 are always outlined, but the third side only when Bint(2) > 0.
		If mPonte.cli.Bint(2) > 0 Then 'Appoggio inferiore - linea orizzontale in basso
			len = mScala * mPonte.SolDx.Lungh
			x = nx(dimNx - 1) : y = ny(mPonte.nodo.Madd + 3) + 1
			g.DrawLine(pBordo, x, y, x + len, y)
			'Prima parete sotto S.D. (in mod presenza)
			For i As Integer = 1 To mPonte.nodo.Madd1
				x = nx(dimNx - 1 - i)
				y = ny(mPonte.nodo.Madd + 2 + i)
				len = nx(dimNx - i) - nx(dimNx - 1 - i)

				g.DrawLine(pBordo, x, y, x + len, y)
				len = ny(mPonte.nodo.Madd + 2 + i) - ny(mPonte.nodo.Madd + 3 + i)
				g.DrawLine(pBordo, x, y, x, y - len)
			Next
		End If

		'Scrive etichette A e B con colore e dimensione fonte

		ScriviAB(g)

	End Sub

	Protected Overrides Sub ScriviAB(ByRef g As System.Drawing.Graphics)
		Dim x, y As Single
		Dim TextFont As New Font("Microsoft sans serif", 10, FontStyle.Bold)
		Dim ab As Brush = Brushes.Black
		Dim r, c, t As Integer

		For j As Integer = 0 To 2
			ab = DefColBrush(mPonte.cli.Bint(j), r, c, t)

			Select Case j
				Case 0
					x = nx(1) - TextFont.Size - 5
					y = y0 - TextFont.Size
					' Screen y grows downward. This keeps the label from rising above ny(Madd).
					If y < ny(mPonte.nodo.Madd) Then y = ny(mPonte.nodo.Madd)
					g.DrawString("A", TextFont, ab, x, y)
					x = nx(1) - TextFont.Size - 5
					y = y0 - hPix
					' Keeps the label at least one font size plus 5 pixels above ny(Madd + 3).
					If y > ny(mPonte.nodo.Madd + 3) - TextFont.Size - 5 Then y = ny(mPonte.nodo.Madd + 3) - TextFont.Size - 5
					g.DrawString("B", TextFont, ab, x, y)
				Case 1

					x = nx(2 * mPonte.nodo.Madd + 2 * mPonte.nodo.Madd1 + 1)
					y = y0 - TextFont.Size
					If y < ny(mPonte.nodo.Madd) Then y = ny(mPonte.nodo.Madd)
					g.DrawString("A", TextFont, ab, x, y)
					x = x0 + wPix - TextFont.Size
					y = ny(mPonte.nodo.Madd)
					g.DrawString("B", TextFont, ab, x, y)
				Case 2
					x = nx(2 * mPonte.nodo.Madd + 2 * mPonte.nodo.Madd1 + 1)
					y = y0 - hPix
					If y > ny(mPonte.nodo.Madd + 3) - TextFont.Size - 5 Then y = ny(mPonte.nodo.Madd + 3) - TextFont.Size - 5
					g.DrawString("A", TextFont, ab, x, y)
					x = x0 + wPix - TextFont.Size
					y = ny(mPonte.nodo.Madd + 3) - TextFont.Size - 5
					g.DrawString("B", TextFont, ab, x, y)
			End Select

		Next
		TextFont.Dispose()

	End Sub

	''' <summary>
	''' Scrive a fianco delle strutture i numeri alternativo a fontsize=altFont
	''' <seealso cref="ClsGraf.ScriviNumAmb"></seealso>
	''' </summary>
	Protected Overrides Sub ScriviNumAmb(ByRef g As Graphics, ByVal AltFont As Integer)
		'Scriv Ambiente a sinistra A e a sinistra B
		Dim f As New Font("Microsoft sans serif", AltFont, FontStyle.Bold)
		Dim x, y As Single
		Dim bru As Brush = Brushes.Black

		' Bint values 0, 1 and 2 map to blue, green and red. Any other value keeps the brush left
		' from the previous side, which is black for side 1.
		Select Case mPonte.cli.Bint(0)
			Case 0
				bru = Brushes.Blue
			Case 1
				bru = Brushes.Green
			Case 2
				bru = Brushes.Red
		End Select
		x = x0 - 1.5 * f.Size
		y = y0 - hPix / 2 - f.Size
		g.DrawString("1", f, bru, x, y)

		Select Case mPonte.cli.Bint(1)
			Case 0
				bru = Brushes.Blue
			Case 1
				bru = Brushes.Green
			Case 2
				bru = Brushes.Red
		End Select
		x = nx(dimNx - 1) + mScala * 0.5 + f.Size
		y = y0 - 1.5 * f.Size
		g.DrawString("2", f, bru, x, y)

		Select Case mPonte.cli.Bint(2)
			Case 0
				bru = Brushes.Blue
			Case 1
				bru = Brushes.Green
			Case 2
				bru = Brushes.Red
		End Select

		' Label 3 reuses the x of label 2, one hPix higher.
		y = y0 - hPix
		g.DrawString("3", f, bru, x, y)
		f.Dispose()

	End Sub

	''' <summary>
	''' Evidenzia la struttura adiacente al mezzo indY-Esimo parete sinistra - indx esimo adiacente
	''' al terreno
	''' </summary>
	Public Overrides Sub EvidMat(ByVal indX As Integer, ByVal indY As Integer)


		Dim xsin, xdx, yalto, ybasso As Single
		Dim [dim] As Double
		Dim r As Integer

		' A negative index means nothing is selected, and nothing is drawn.
		If indX < 0 Or indY < 0 Then
			Exit Sub
		Else
			' The rectangle is drawn into img, not onto the screen Graphics.
			Dim grafico As Graphics = Graphics.FromImage(img)

			With mPonte.nodo

				r = indX
				'Sin
				Select Case r
					'sup_sx
					Case 0 To .Nadd1 - 1
						[dim] = 0
						For i As Integer = 0 To indX - 1
							[dim] += .mat(0, .N + .Nadd + .Nadd1 - 1 - i).Spess
						Next
						xsin = x0 + [dim] * mScala
						xdx = xsin + mPonte.nodo.mat(0, .N + .Nadd + .Nadd1 - 1 - indX).Spess * mScala
						'sup_dx
					Case .Nadd1 To .Nadd1 + .Nadd - 1
						xsin = nx(0)
						For i As Integer = 0 To indX - .Nadd1 - 1
							xsin += mScala * .mat(0, i).Spess
						Next
						xdx = xsin + .mat(0, indX - .Nadd1).Spess * mScala
						'Inf
					Case .Nadd1 + .N + .Nadd
						xsin = x0 + wPix - mPonte.SolDx.Lungh * mScala
						xdx = x0 + wPix
				End Select

				r = indY
				'Evidenzia Sin
				Select Case r
					' indY follows the same order as PuntoToInd. 0..Madd1-1 are the upper layers,
					' Madd1..Madd1+M-1 are the SolDx materials, and M+Madd1 onward are the lower
					' layers.
					Case 0 To .Madd1 - 1
						[dim] = 0
						For i As Integer = 0 To indY - 1
							[dim] += .mat(.M + .Madd1 + .Madd - 1 - i, 0).Spess
						Next

						yalto = y0 - hPix + mScala * [dim]
						ybasso = yalto + mScala * .mat(.M + .Madd1 + .Madd - 1 - indY, 0).Spess

					Case .Madd1 To .Madd1 + .M - 1
						[dim] = 0
						For i As Integer = 1 To .Madd1 'i=M+Mad1+1 s.d sup 1a parete
							[dim] += .mat(.M + .Madd1 + .Madd - i, 0).Spess
						Next

						For i As Integer = 0 To indY - .Madd1 - 1
							[dim] += CType(mPonte.SolDx, ClsPareteBase).materiali(i).Spess
						Next

						yalto = y0 - hPix + mScala * [dim]
						ybasso = yalto + mScala * CType(mPonte.SolDx, ClsPareteBase).materiali(indY - .Madd1).Spess
					Case .M + .Madd1 To .M + .Madd1 + .Madd - 1
						[dim] = 0
						For i As Integer = .M + .Madd - 1 To indY - .Madd1 Step -1
							[dim] += .mat(i, 0).Spess
						Next

						' The lower group is measured upward from y0, the others downward from y0
						' - hPix.
						yalto = y0 - mScala * [dim]
						ybasso = yalto + mScala * .mat(indY - .Madd1, 0).Spess
				End Select

			End With

			Dim p As New Pen(Color.Black, 3)

			grafico.DrawRectangle(p, xsin, yalto, xdx - xsin, ybasso - yalto)
			p.Dispose()
			grafico.Dispose()

		End If


	End Sub

	''' <summary>
	''' Dato il punto p sullo schermo restituisce
	''' l'indice x della struttura corrispondente se sotto le 
	''' soletta superiore
	''' </summary>
	Public Overrides Function PuntoToInd(ByVal p As Point) As Integer()
		' Both coordinates default to -1 when the physical point is negative.
		Dim pt() As Double = CoordGrafToFis(p)
		Dim ix As Integer = -1
		Dim iy As Integer = -1
		With mPonte.nodo
			Dim h As Double
			Dim h0 As Double
			Dim hinf As Double
			h0 = 0
			For i As Integer = 0 To .Nadd1 - 1
				h0 += .mat(0, .Nadd + i).Spess
			Next
			h = h0 + CType(mPonte.ParInf, ClsPareteBase).Spess
			hinf = h
			For i As Integer = 0 To .Nadd - 1
				hinf += .mat(0, i).Spess
			Next


			'Se pt(0)>=0 saltavo p con x<0 come areaex e mandavo ix=-1
			If pt(0) >= 0 Then
				Select Case pt(0)
					' Select Case takes the first range that matches. A point exactly on h0 or h
					' therefore belongs to the earlier range.
					Case 0 To h0
						'sup_sx
						Dim k As Double = .mat(0, .N + .Nadd + .Nadd1 - 1).Spess
						ix = 0
						Do While pt(0) > k
							ix += 1
							k = k + .mat(0, .N + .Nadd + .Nadd1 - 1 - ix).Spess
						Loop
					Case h0 To h
						'sup_dx
						Dim k As Double = h0 + .mat(0, 0).Spess
						ix = .Nadd1
						Do While pt(0) > k
							ix += 1
							k += .mat(0, ix - .Nadd1).Spess
						Loop

					Case h To hinf
						'Inf
						Dim k As Double = h0 + CType(mPonte.ParInf, ClsPareteBase).Spess + .mat(0, .N).Spess
						ix = .N + .Nadd1
						Do While pt(0) > k
							ix += 1
							k += .mat(0, ix - .Nadd1).Spess
						Loop
					Case Else
						' A point past hinf returns N + Nadd + Nadd1 as the out-of-bounds index.
						ix = .N + .Nadd + .Nadd1 'Siamo fuori ponte
				End Select
			End If

			h0 = 0
			'altezze sotto S.SX e S.D.
			For i As Integer = 0 To .Madd - 1
				h0 += .mat(.M + i, 0).Spess
			Next

			h = h0 + CType(mPonte.SolDx, ClsPareteBase).Spess

			If pt(1) >= 0 Then
				Select Case pt(1)
					'Sn
					Case 0 To h0
						'Sin sotto S.Sin
						Dim hloc As Double
						'Partendo da sotto
						hloc = .mat(.M + .Madd - 1, 0).Spess
						' iy starts at the bottom layer and decreases as pt(1) rises.
						iy = .M + .Madd + .Madd1 - 1
						Dim i As Integer = 0
						Do While pt(1) > hloc
							iy -= 1
							i += 1
							hloc += .mat(.M + .Madd - 1 - i, 0).Spess
						Loop
						'Sin tra le 2 sol
					Case h0 To h
						Dim hloc As Double
						hloc = h0 + CType(mPonte.SolDx, ClsPareteBase).materiali(CType(mPonte.SolDx, ClsPareteBase).materiali.Count - 1).Spess
						iy = .M + .Madd1 - 1
						Do While pt(1) > hloc
							iy -= 1
							hloc += CType(mPonte.SolDx, ClsPareteBase).materiali(iy - .Madd1).Spess
						Loop
					Case Else

						'Dx
						Dim hloc As Double
						hloc = h + .mat(.M + .Madd, 0).Spess
						iy = .Madd1 - 1
						Do While pt(1) > hloc
							' Stops at 0, so iy never goes negative in this branch.
							If iy = 0 Then Exit Do
							iy -= 1
							hloc += .mat(.M + .Madd + .Madd1 - iy - 1, 0).Spess
						Loop
				End Select
			End If
		End With
		'aggiunto 7.10.14
		Return {ix, iy}
	End Function

	''' <summary>
	''' Calcola le dimensioni di schermo di tutte le strutture data la
	''' dim x0-y0 dello schema 
	''' Con bdef=0 calcola le dimensioni usando gli spessori delle strutture
	''' delle azioni idrauliche con bdef=1 calcola le dimensioni nominali
	''' </summary>
	Protected Overrides Sub CalcDim(ByVal bDef As Byte)
		' dimNx must be set here before any drawing method runs, because they all read nx(dimNx -
		' 1). While it is still 0 that index is -1. Example: Madd = 2 and Madd1 = 1 give dimNx =
		' 8, so nx has indices 0..8.
		dimNx = 2 * mPonte.nodo.Madd1 + 2 * mPonte.nodo.Madd + 2

		ReDim nx(dimNx) 'Compresi stacchi addolcimento 2 in soletta inf
		' ny holds Madd + Madd1 + 4 entries. With Madd = 2 and Madd1 = 1 the indices run 0..6.
		ReDim ny(3 + mPonte.nodo.Madd1 + mPonte.nodo.Madd) 'Comprese soletta e parete inferiore - Solo a sinistra

		' bDef = 1 lays out nominal thicknesses and returns early. Any other value takes the
		' positions from mPonte(i) and SpessEfY below.
		If bDef = 1 Then
			With mPonte.nodo
				Dim [dim] As Double
				ny(0) = y0
				'Da sotto 3-sol1
				For i As Integer = 1 To .Madd
					' Screen y shrinks as thickness is added, so a higher ny index lies higher on
					' screen. Example: y0 = 400, mScala = 100 and a 0.3 layer give ny(1) = 370.
					ny(i) = ny(i - 1) - mScala * .mat(.M + .Madd - i, 0).Spess
				Next
				'Sotto Sx
				ny(.Madd + 1) = ny(.Madd)
				'Appoggio ()
				ny(.Madd + 2) = ny(.Madd) - mScala * .Madd1 * .mat(.M + .Madd, 0).Spess
				'Prima parete
				ny(.Madd + 3) = ny(.Madd) - mScala * CType(mPonte.SolDx, ClsPareteBase).Spess
				For i As Integer = 1 To .Madd1
					ny(.Madd + 3 + i) = ny(.Madd + 3 + i - 1) - mScala * .mat(.M + .Madd - 1 + i, 0).Spess
				Next

				'Ascissa sin 3f a x0
				nx(0) = x0
				'(Primo Appoggio)
				For i As Integer = 0 To .Nadd1 - 1
					[dim] += mScala * .mat(0, .Nadd + i).Spess
				Next
				' nx(0) ends up to the right of x0 by the scaled sum of the Nadd1 thicknesses that
				' start at column Nadd.
				nx(0) = x0 + [dim]
				'Sn per il triplice lato 3F
				nx(dimNx) = x0 + wPix
				' The last interior column sits SolDx.Lungh, scaled, to the left of the right edge
				' x0 + wPix.
				nx(dimNx - 1) = nx(dimNx) - mScala * mPonte.SolDx.Lungh
				'Ristrutture i x sin 3f oriz
				'Le Campane sinistre vengono allargate su tutto dim x 
				'rispetto ST_sx - st_dx della soletta
				For i As Integer = 1 To .Madd
					' In nominal mode every inner column collapses onto nx(0) or nx(dimNx - 1).
					' The step widths between them are then zero.
					nx(i) = nx(0) 'ST sx + Dcampana
					nx(2 * .Madd - i + 1) = nx(dimNx - 1) 'ST sin - dcamp
				Next

				'Soletta orizzontale
				For i As Integer = 1 To .Madd1
					nx(2 * .Madd + i) = nx(0) 'ST sujp sx
					nx(2 * .Madd + 2 * .Madd1 - i + 1) = nx(dimNx - 1) 'STsup dx
				Next
			End With
			Exit Sub
		End If

		For i As Integer = 0 To dimNx
			nx(i) = x0 + mPonte(i) * mScala
		Next

		For i As Integer = 0 To 3 + mPonte.nodo.Madd1 + mPonte.nodo.Madd
			ny(i) = y0 - mPonte.SpessEfY(i) * mScala
			' Rows above index Madd + 1 are moved one pixel down, toward larger y.
			If i > mPonte.nodo.Madd + 1 Then ny(i) += 1
		Next

	End Sub



	Protected Overrides Function VerBordo(x As Single, y As Single) As Boolean
		Dim ok As Boolean = True
		Dim ygraf As Single = y
		' Select Case takes the first range that matches, so the order of the cases decides shared
		' boundaries. The first case covers everything above the topmost ny.
		Select Case ygraf
			Case 0 To ny(3 + mPonte.nodo.Madd1 + mPonte.nodo.Madd) 'soletta inferiore
				ok = True
			Case ny(mPonte.nodo.Madd + 3) To ny(mPonte.nodo.Madd + 2) 'Zona parete inferiore e addolcimento

				' Returns False inside a structure band and True outside it.
				If x >= nx(0) And x <= nx(dimNx) Then ok = False Else ok = True
			Case ny(mPonte.nodo.Madd + 2) To ny(mPonte.nodo.Madd + 1) 'Piano Appoggio
				If x >= x0 And x <= nx(dimNx) Then ok = False Else ok = True
			Case ny(mPonte.nodo.Madd + 1) To ny(mPonte.nodo.Madd) 'parete inf piccola
				If x >= nx(0) And x <= nx(dimNx) Then ok = False Else ok = True
			Case ny(3 + mPonte.nodo.Madd1 + mPonte.nodo.Madd) To ny(mPonte.nodo.Madd + 3) 'soletta-sup
				' If no sub-band contains y, ok stays at its initial True.
				For i As Integer = 1 To mPonte.nodo.Madd1
					If y > ny(mPonte.nodo.Madd + 3 + i) And y <= ny(mPonte.nodo.Madd + 3 + i - 1) Then
						If x >= nx(2 * mPonte.nodo.Madd + i) And x <= nx(dimNx - 1 - i) Then
							ok = False
						Else
							ok = True
						End If

					End If
				Next
			Case ny(mPonte.nodo.Madd) To ny(0) 'Parete sup
				For i As Integer = 1 To mPonte.nodo.Madd
					If y > ny(i) And y <= ny(i - 1) Then
						If x >= nx(mPonte.nodo.Madd + 1 - i) And x <= nx(mPonte.nodo.Madd + i) Then
							ok = False
						Else
							ok = True
						End If
					End If
				Next
			Case Else
				ok = True
		End Select
		Return ok
	End Function

	Public Sub New(ByRef po As ClsPonte)
		MyBase.New(po)
		bDirTsup(2) = 2

	End Sub
End Class
