''' <summary>
''' Models a two-dimensional finite-element grid whose node rows are stored row after row in bands:
''' band 0 has rows of nTot+1 nodes, bands 1 to 3 widen the row by N(0), by N(dimN) or by both, and
''' bands 4 to dimM narrow it step by step by N(k-3)+N(dimN-k+3). Ridim sizes deltaX, deltaY,
''' lambda, mu1 and the node count mNmat from these counts. CalcSpess, VtoEF and IndToCoord convert
''' between node indices, row/column positions and coordinates by summing spacings. ScriviHsup fills
''' hv, which ScriviMat, ScriviTn and CalcPsi read, so it has to run before them. CalcTempSup walks
''' both outer contours of temp to integrate temperature and length, and CalcPsi turns those sums
''' into flux objects. All methods share one numbering scheme, so a change to a band's width must be
''' mirrored in every one of them.
''' </summary>
Public Class ClsElFinW
	Inherits ClsElFin2D
	'---------------------------------------------------------------------------------
	'nTot		=	nodi totali da ottenere sul contorno
	''' <summary>
	''' Nodi totali da ottenere lungo il Widget 2D
	''' </summary>
	Public nTot As Integer
	'---------------------------------------------------------------------------------
	Public Overrides Function IndToCoord(ByVal indice As Integer) As Double()
		'Fornisce le coordinate (x, y) del nodo di indice i 'indice' 'di temperatura...
		Dim loc_b(dimM) As Integer
		Dim sour_N, i, j As Integer
		Dim xall, yall As Double
		Dim dum1, dum2, jsup As Integer, Jinf As Integer
		'....................................
		loc_b(0) = (nTot + 1) * M(0)
		' loc_b(k) is the first index past band k. Band 1 rows are N(0) wider than band 0 rows,
		' band 2 rows are N(dimN) wider, and band 3 is wider by both. For example nTot=3, N(0)=1,
		' M(0)=2 and M(1)=1 give loc_b(0)=8 and loc_b(1)=8+5=13.
		loc_b(1) = loc_b(0) + (N(0) + nTot + 1) * M(1)
		loc_b(2) = loc_b(1) + (nTot + N(dimN) + 1) * M(2)
		' Band 3 is counted with M(3)+1 rows, so it also owns the row that closes it.
		loc_b(3) = loc_b(2) + (N(0) + nTot + N(dimN) + 1) * (M(3) + 1)
		' dum1 holds the row width minus one for each crossing band. It starts from nTot and loses
		' both step widths per band.
		dum1 = nTot
		For nloc As Integer = 4 To dimM
			dum1 -= (N(nloc - 3) + N(dimN - nloc + 3))
			' Each crossing band adds its row count times (dum1+1) nodes. A band with M(nloc)=0
			' adds nothing, but its steps still narrow dum1.
			loc_b(nloc) = loc_b(nloc - 1) + (dum1 + 1) * M(nloc)
		Next
		'....................................
		Dim somma_N As Integer
		' Rows of bands 0 and 2 begin at column N(0), and the crossing bands begin further right
		' still. jsup is that starting column, and it grows in the Else branch.
		jsup = N(0)
		Select Case indice
			' Select Case tests the ranges in order. Within a band the row comes from integer
			' division by the row width and the column from the remainder. For example, with
			' nTot=3 and N(0)=1, indice 5 gives dum2=4, Jinf=1 and j=5-4+1=2.
			Case 0 To loc_b(0) - 1
				dum2 = nTot + 1
				' Fix truncates toward zero. For these non-negative quotients that matches floor,
				' so Jinf is the row inside band 0.
				Jinf = CInt(Fix(indice / dum2))
				j = indice - Jinf * dum2 + N(0)
			Case loc_b(0) To loc_b(1) - 1
				dum2 = N(0) + nTot + 1
				Jinf = CInt(Fix((indice - loc_b(0)) / dum2))
				' Band 1 rows start at column 0, so no N(0) offset is added here.
				j = indice - loc_b(0) - Jinf * dum2
				' The row inside the band is turned into a global row by adding the rows of the
				' earlier bands.
				Jinf += M(0)
			Case loc_b(1) To loc_b(2) - 1
				dum2 = nTot + N(dimN) + 1
				Jinf = CInt(Fix((indice - loc_b(1)) / dum2))
				' Band 2 rows start at column N(0), like band 0 rows.
				j = indice - loc_b(1) - Jinf * dum2 + N(0)
				Jinf += M(0) + M(1)
			Case loc_b(2) To loc_b(3) - 1
				dum2 = N(0) + nTot + N(dimN) + 1
				Jinf = CInt(Fix((indice - loc_b(2)) / dum2))
				j = indice - loc_b(2) - Jinf * dum2
				' Band 3 rows span the full width starting at column 0.
				Jinf += M(0) + M(1) + M(2)
			Case Else			'si ricade nella regione di attraversamento...
				dum1 = nTot
				' sour_N counts the rows of bands 0 to 3 without band 3's closing row. The +1 in
				' the row formula below accounts for that row.
				sour_N = M(0) + M(1) + M(2) + M(3)
				For nloc As Integer = 4 To dimM
					dum1 -= (N(nloc - 3) + N(dimN - nloc + 3))
					' Each crossing band starts N(nloc-3) columns further right than the one
					' before it, so jsup carries the cumulative shift.
					jsup += N(nloc - 3)
					' VB's And evaluates both comparisons. Only one band can match, because the
					' loc_b bounds do not overlap.
					If (indice >= loc_b(nloc - 1)) And (indice < loc_b(nloc)) Then
						Jinf = CInt(Fix((indice - loc_b(nloc - 1)) / (dum1 + 1)))
						j = indice - loc_b(nloc - 1) - Jinf * (dum1 + 1) + jsup
						' Band rows are numbered after band 3's closing row, which gives the +1.
						Jinf += sour_N + 1
					End If
					' sour_N keeps growing after a match, so after the loop it equals the sum of
					' all M values.
					sour_N += M(nloc)
				Next
		End Select
		' Only the final node index is affected: its row is raised by one when it is below the
		' total row count. In cases 0 to 3 sour_N stays 0, so this test can only fire after the
		' Else branch.
		If (indice = mNmat - 1) AndAlso (Jinf < sour_N) Then Jinf += 1
		'....................................
		xall = 0
		' The x coordinate is the sum of deltaX(1..j) and y is the sum of deltaY(1..Jinf).
		' deltaX(0) and deltaY(0) are never added, and column or row 0 lies at coordinate 0.
		For t As Integer = 1 To j
			xall += deltaX(t)
		Next
		yall = 0
		For t As Integer = 1 To Jinf
			yall += deltaY(t)
		Next
		Return {xall, yall}
	End Function

	''' <summary>
	''' Walks the outer contour of side 1 (starting at node nTot) and then of side 0 (starting at
	''' node 0). Each visited node's temperature goes into mTempSup(side, k) and the cumulative path
	''' length into mXsup(side, k). The trapezoid rule accumulates temperature times length into
	''' sPar/lPar for vertical steps (deltaY) and into sSol/lSol for horizontal steps (deltaX).
	''' Slots 2 and 3 take the crossing bands of side 1 and side 0. When cliBint(side)=2 the lowest
	''' temperature and its node index are also tracked.
	''' </summary>
	Protected Overrides Sub CalcTempSup(ByVal cliBint() As Integer, ByRef lPar As Double(), ByRef sPar As Double(), ByRef lSol() As Double, ByRef sSol() As Double)
		'riempie mTempSup; mXsup; triSotto; calcola lPar e sPar
		Dim DimBordoTot As Integer, nodosopra, nodosotto, nodosopraR As Integer
		Dim dimAntiOrizz, nodoX1, nodoX2, nX1, nX2 As Integer
		' VB is case-insensitive, so J and the loop variable j are the same variable. Jinf starts
		' at 0 from its declaration.
		Dim J, Jinf, stepY As Integer

		' Counts every row plus the extra columns stepped over by crossing bands that have rows.
		' These counts size the contour arrays.
		DimBordoTot = M(0) + M(1) + M(2) + M(3)
		nodosopra = nTot
		nodosotto = N(0)
		nodosopraR = N(dimN)
		For j = 4 To dimM
			DimBordoTot += M(j)
			If M(j) > 0 Then
				nodosopra -= (N(j - 3) + N(dimN - j + 3))
				nodosotto += N(j - 3)
				nodosopraR += N(dimN - j + 3)
			End If
		Next

		' The arrays must hold the longer of the two contours: side 1 also crosses the
		' N(dimN)-type steps, and side 0 crosses the N(0)-type steps.
		dimAntiOrizz = DimBordoTot + nodosopraR + N(dimN)
		If dimAntiOrizz < DimBordoTot + N(0) + nodosotto Then dimAntiOrizz = DimBordoTot + N(0) + nodosotto
		' ReDim discards whatever an earlier call left in these arrays.
		ReDim mTempSup(3, dimAntiOrizz), mXsup(3, dimAntiOrizz)

		Dim conta, indrowGen, ind_prec, nX As Integer
		conta = 0
		ind_prec = nTot
		'il nodo in alto a sinistra è comune...
		mTempSup(1, 0) = temp(ind_prec)
		mXsup(1, 0) = 0
		' Minimum tracking for side 1 is seeded with the first node, so the comparisons below only
		' need to look for smaller values.
		If cliBint(1) = 2 Then
			mTempSupIntMin = mTempSup(1, 0)
			mIndTempSupMin = ind_prec
		End If
		'...........................................
		For i As Integer = 1 To M(0) - 1
			' Adding one full band-0 row width keeps the walk on column nTot of the next row.
			ind_prec += nTot + 1
			mTempSup(1, i) = temp(ind_prec)
			mXsup(1, i) = mXsup(1, i - 1) + deltaY(i)
			If cliBint(1) = 2 Then
				If mTempSupIntMin > mTempSup(1, i) Then
					mTempSupIntMin = mTempSup(1, i)
					mIndTempSupMin = ind_prec
				End If
			End If
			' Trapezoid step. For example, temperatures 20 and 22 over deltaY 0.1 add 2.1 to
			' sPar(1) and 0.1 to lPar(1).
			sPar(1) += 0.5 * (mTempSup(1, i - 1) + mTempSup(1, i)) * deltaY(i)
			lPar(1) += deltaY(i)
		Next
		conta = M(0)
		' The stride into the first row of the next band depends on that band's width. Each case
		' lands on the same outer column, N(0)+nTot in the wider rows.
		If M(1) = 0 Then
			If M(2) = 0 Then
				ind_prec += N(0) + nTot + 1
			Else
				ind_prec += nTot + 1
			End If
			mTempSup(1, M(0)) = temp(ind_prec)
			mXsup(1, M(0)) = mXsup(1, M(0) - 1) + deltaY(M(0))
			If cliBint(1) = 2 Then
				If mTempSupIntMin > mTempSup(1, M(0)) Then
					mTempSupIntMin = mTempSup(1, M(0))
					mIndTempSupMin = ind_prec
				End If
			End If
			sPar(1) += 0.5 * (mTempSup(1, M(0) - 1) + mTempSup(1, M(0))) * deltaY(M(0))
			lPar(1) += deltaY(M(0))
		Else
			' The loop starts at i=0, so the first iteration is the step from the last band-0 row
			' into band 1.
			For i As Integer = 0 To M(1)
				ind_prec += N(0) + nTot + 1
				mTempSup(1, conta + i) = temp(ind_prec)
				mXsup(1, conta + i) = mXsup(1, conta + i - 1) + deltaY(M(0) + i)
				If cliBint(1) = 2 Then
					If mTempSupIntMin > mTempSup(1, conta + i) Then
						mTempSupIntMin = mTempSup(1, conta + i)
						mIndTempSupMin = ind_prec
					End If
				End If
				sPar(1) += 0.5 * (mTempSup(1, conta + i - 1) + mTempSup(1, conta + i)) * deltaY(M(0) + i)
				lPar(1) += deltaY(M(0) + i)
			Next
		End If
		conta += M(1)
		' Crosses the N(dimN) extra columns at the start of band 2 or 3. These are horizontal
		' steps, so they go into the sSol/lSol sums.
		For i As Integer = 1 To N(dimN)
			ind_prec += 1
			mTempSup(1, conta + i) = temp(ind_prec)
			mXsup(1, conta + i) = mXsup(1, conta + i - 1) + deltaX(N(0) + nTot + i)
			If cliBint(1) = 2 Then
				If mTempSupIntMin > mTempSup(1, conta + i) Then
					mTempSupIntMin = mTempSup(1, conta + i)
					mIndTempSupMin = ind_prec
				End If
			End If
			sSol(1) += 0.5 * (mTempSup(1, conta + i - 1) + mTempSup(1, conta + i)) * deltaX(N(0) + nTot + i)
			lSol(1) += deltaX(N(0) + nTot + i)
		Next
		conta += N(dimN)
		For i As Integer = 1 To M(2) - 1
			ind_prec += nTot + N(dimN) + 1
			mTempSup(1, conta + i) = temp(ind_prec)
			mXsup(1, conta + i) = mXsup(1, conta + i - 1) + deltaY(M(0) + i)
			If cliBint(1) = 2 Then
				If mTempSupIntMin > mTempSup(1, conta + i) Then
					mTempSupIntMin = mTempSup(1, conta + i)
					mIndTempSupMin = ind_prec
				End If
			End If
			sPar(1) += 0.5 * (mTempSup(1, conta + i - 1) + mTempSup(1, conta + i)) * deltaY(M(0) + i)
			lPar(1) += deltaY(M(0) + i)
		Next
		' Leaves band 2. The stride is band 2's width when band 3 is empty and band 3's width
		' otherwise.
		If M(2) > 0 Then
			If M(3) = 0 Then
				ind_prec += nTot + N(dimN) + 1
			Else
				ind_prec += N(0) + nTot + N(dimN) + 1
			End If
			mTempSup(1, conta + M(2)) = temp(ind_prec)
			mXsup(1, conta + M(2)) = mXsup(1, conta + M(2) - 1) + deltaY(M(0) + M(2))
			If cliBint(1) = 2 Then
				If mTempSupIntMin > mTempSup(1, conta + M(2)) Then
					mTempSupIntMin = mTempSup(1, conta + M(2))
					mIndTempSupMin = ind_prec
				End If
			End If
			sPar(1) += 0.5 * (mTempSup(1, conta + M(2) - 1) + mTempSup(1, conta + M(2))) * deltaY(M(0) + M(2))
			lPar(1) += deltaY(M(0) + M(2))
		End If
		conta += M(2)
		For i As Integer = 1 To M(3)
			ind_prec += N(0) + nTot + N(dimN) + 1
			mTempSup(1, conta + i) = temp(ind_prec)
			mXsup(1, conta + i) = mXsup(1, conta + i - 1) + deltaY(M(0) + M(1) + M(2) + i)
			If cliBint(1) = 2 Then
				If mTempSupIntMin > mTempSup(1, conta + i) Then
					mTempSupIntMin = mTempSup(1, conta + i)
					mIndTempSupMin = ind_prec
				End If
			End If
			sPar(1) += 0.5 * (mTempSup(1, conta + i - 1) + mTempSup(1, conta + i)) * deltaY(M(0) + M(1) + M(2) + i)
			lPar(1) += deltaY(M(0) + M(1) + M(2) + i)
		Next
		'....................................
		conta += M(3)
		' Returns across the N(dimN) columns on band 3's closing row with decreasing indices,
		' taking the spacings in reverse order.
		For i As Integer = 1 To N(dimN)
			ind_prec -= 1
			mTempSup(1, conta + i) = temp(ind_prec)
			mXsup(1, conta + i) = mXsup(1, conta + i - 1) + deltaX(N(0) + nTot + N(dimN) + 1 - i)
			If cliBint(1) = 2 Then
				If mTempSupIntMin > mTempSup(1, conta + i) Then
					mTempSupIntMin = mTempSup(1, conta + i)
					mIndTempSupMin = ind_prec
				End If
			End If
			sSol(1) += 0.5 * (mTempSup(1, conta + i - 1) + mTempSup(1, conta + i)) * deltaX(N(0) + nTot + N(dimN) + 1 - i)
			lSol(1) += deltaX(N(0) + nTot + N(dimN) + 1 - i)
		Next
		conta += N(dimN)
		'**********************************
		'inserisco sottosotto...
		nodosopra = nTot
		nodosotto = N(0)
		nodosopraR = N(dimN)
		For j = 4 To dimM
			If M(j) > 0 Then
				nodosopra -= (N(j - 3) + N(dimN - j + 3))
				nodosotto += N(j - 3)
				nodosopraR += N(dimN - j + 3)
				'Inserisco la parte sinistra a partire da quella inferiore
				For i As Integer = 1 To N(dimN - j + 3)
					ind_prec -= 1
					mTempSup(1, conta + i) = temp(ind_prec)
					mXsup(1, conta + i) = mXsup(1, conta + i - 1) + deltaX(nodosotto + nodosopra + N(dimN - j + 3) + 1 - i)
					If cliBint(1) = 2 Then
						If mTempSupIntMin > mTempSup(1, conta + i) Then
							mTempSupIntMin = mTempSup(1, conta + i)
							mIndTempSupMin = ind_prec
						End If
					End If
					sSol(2) += 0.5 * (mTempSup(1, conta + i - 1) + mTempSup(1, conta + i)) * deltaX(nodosotto + nodosopra + N(dimN - j + 3) + 1 - i)
					lSol(2) += deltaX(nodosotto + nodosopra + N(dimN - j + 3) + 1 - i)
				Next
				conta += N(dimN - j + 3)
				'nodo B
				If Jinf = 0 Then
					ind_prec += nodosopra + nodosopraR + 1
				Else
					ind_prec += nodosopra + N(dimN - j + 3) + 1
				End If
				mTempSup(1, conta + 1) = temp(ind_prec)
				' Crossing-band rows are indexed in deltaY after all rows of bands 0 to 3 plus the
				' Jinf crossing rows already passed.
				mXsup(1, conta + 1) = mXsup(1, conta) + deltaY(M(0) + M(1) + M(2) + M(3) + Jinf + 1)
				If cliBint(1) = 2 Then
					If mTempSupIntMin > mTempSup(1, conta + 1) Then
						mTempSupIntMin = mTempSup(1, conta + 1)
						mIndTempSupMin = ind_prec
					End If
				End If
				sPar(2) += 0.5 * (mTempSup(1, conta) + mTempSup(1, conta + 1)) * deltaY(M(0) + M(1) + M(2) + M(3) + Jinf + 1)
				lPar(2) += deltaY(M(0) + M(1) + M(2) + M(3) + Jinf + 1)
				For i As Integer = 2 To M(j)
					ind_prec += nodosopra + 1
					mTempSup(1, conta + i) = temp(ind_prec)
					mXsup(1, conta + i) = mXsup(1, conta + i - 1) + deltaY(M(0) + M(1) + M(2) + M(3) + Jinf + i)
					If cliBint(1) = 2 Then
						If mTempSupIntMin > mTempSup(1, conta + i) Then
							mTempSupIntMin = mTempSup(1, conta + i)
							mIndTempSupMin = ind_prec
						End If
					End If
					sPar(2) += 0.5 * (mTempSup(1, conta + i - 1) + mTempSup(1, conta + i)) * deltaY(M(0) + M(1) + M(2) + M(3) + Jinf + i)
					lPar(2) += deltaY(M(0) + M(1) + M(2) + M(3) + Jinf + i)
				Next
				conta += M(j)
				' Jinf counts the crossing rows already walked, so the next band picks up the
				' right deltaY entries.
				Jinf += M(j)
			End If
		Next
		'%%%%%%%%%%%%%%%%%%%%%
		conta = 0
		ind_prec = 0
		mTempSup(0, 0) = temp(ind_prec)
		mXsup(0, 0) = 0
		' This reseeds the shared minimum. When both cliBint entries are 2, the value left after
		' the method is the one from side 0.
		If cliBint(0) = 2 Then
			mTempSupIntMin = mTempSup(0, 0)
			mIndTempSupMin = ind_prec
		End If
		'...........................................
		For i As Integer = 1 To M(0) - 1
			ind_prec += nTot + 1
			mTempSup(0, i) = temp(ind_prec)
			mXsup(0, i) = mXsup(0, i - 1) + deltaY(i)
			If cliBint(0) = 2 Then
				If mTempSupIntMin > mTempSup(0, conta + i) Then
					mTempSupIntMin = mTempSup(0, conta + i)
					mIndTempSupMin = ind_prec
				End If
			End If
			sPar(0) += 0.5 * (mTempSup(0, i - 1) + mTempSup(0, i)) * deltaY(i)
			lPar(0) += deltaY(i)
		Next
		conta = M(0)
		' VB's Or evaluates both sides. This branch covers the case with no middle bands and the
		' case where band 2 follows band 0: the column continues straight through, since band 2
		' rows also start at column N(0).
		If (M(1) + M(2) + M(3)) = 0 Or M(2) > 0 Then
			ind_prec += nTot + 1
			mTempSup(0, M(0)) = temp(ind_prec)
			mXsup(0, M(0)) = mXsup(0, M(0) - 1) + deltaY(M(0))
			If cliBint(0) = 2 Then
				If mTempSupIntMin > mTempSup(0, M(0)) Then
					mTempSupIntMin = mTempSup(0, M(0))
					mIndTempSupMin = ind_prec
				End If
			End If
			sPar(0) += 0.5 * (mTempSup(0, M(0) - 1) + mTempSup(0, M(0))) * deltaY(M(0))
			lPar(0) += deltaY(M(0))
			For i As Integer = 1 To M(2) - 1
				ind_prec += nTot + N(dimN) + 1
				mTempSup(0, conta + i) = temp(ind_prec)
				mXsup(0, conta + i) = mXsup(0, conta + i - 1) + deltaY(M(0) + i)
				If cliBint(0) = 2 Then
					If mTempSupIntMin > mTempSup(0, conta + i) Then
						mTempSupIntMin = mTempSup(0, conta + i)
						mIndTempSupMin = ind_prec
					End If
				End If
				sPar(0) += 0.5 * (mTempSup(0, conta + i - 1) + mTempSup(0, conta + i)) * deltaY(M(0) + i)
				lPar(0) += deltaY(M(0) + i)
			Next
			If M(2) > 0 Then
				ind_prec += N(0) + nTot + N(dimN) + 1
				mTempSup(0, conta + M(2)) = temp(ind_prec)
				mXsup(0, conta + M(2)) = mXsup(0, conta + M(2) - 1) + deltaY(M(0) + M(2))
				If cliBint(0) = 2 Then
					If mTempSupIntMin > mTempSup(0, conta + M(2)) Then
						mTempSupIntMin = mTempSup(0, conta + M(2))
						mIndTempSupMin = ind_prec
					End If
				End If
				sPar(0) += 0.5 * (mTempSup(0, conta + M(2) - 1) + mTempSup(0, conta + M(2))) * deltaY(M(0) + M(2))
				lPar(0) += deltaY(M(0) + M(2))
			End If
			conta += M(2)

		End If
		' With band 1 present the contour first moves into band 1's first row and then runs back
		' along its N(0) extra columns to column 0.
		If M(1) > 0 Then
			ind_prec += N(0) + nTot + 1
			mTempSup(0, M(0)) = temp(ind_prec)
			mXsup(0, M(0)) = mXsup(0, M(0) - 1) + deltaY(M(0))
			If cliBint(0) = 2 Then
				If mTempSupIntMin > mTempSup(0, M(0)) Then
					mTempSupIntMin = mTempSup(0, M(0))
					mIndTempSupMin = ind_prec
				End If
			End If
			sPar(0) += 0.5 * (mTempSup(0, M(0) - 1) + mTempSup(0, M(0))) * deltaY(M(0))
			lPar(0) += deltaY(M(0))
			' Indices decrease here, so deltaX(N(0)+1-i) takes those column spacings from the
			' inner side outward.
			For i As Integer = 1 To N(0)
				ind_prec -= 1
				mTempSup(0, conta + i) = temp(ind_prec)
				mXsup(0, conta + i) = mXsup(0, conta + i - 1) + deltaX(N(0) + 1 - i)
				If cliBint(0) = 2 Then
					If mTempSupIntMin > mTempSup(0, conta + i) Then
						mTempSupIntMin = mTempSup(0, conta + i)
						mIndTempSupMin = ind_prec
					End If
				End If
				sSol(0) += 0.5 * (mTempSup(0, conta + i - 1) + mTempSup(0, conta + i)) * deltaX(N(0) + 1 - i)
				lSol(0) += deltaX(N(0) + 1 - i)
			Next
			conta += N(0)
			For i As Integer = 1 To M(1)
				ind_prec += N(0) + nTot + 1
				mTempSup(0, conta + i) = temp(ind_prec)
				mXsup(0, conta + i) = mXsup(0, conta + i - 1) + deltaY(M(0) + i)
				If cliBint(0) = 2 Then
					If mTempSupIntMin > mTempSup(0, conta + i) Then
						mTempSupIntMin = mTempSup(0, conta + i)
						mIndTempSupMin = ind_prec
					End If
				End If
				sPar(0) += 0.5 * (mTempSup(0, conta + i - 1) + mTempSup(0, conta + i)) * deltaY(M(0) + i)
				lPar(0) += deltaY(M(0) + i)
			Next
			conta += M(1)
		End If
		' When band 3 follows band 0 directly, the walk first drops into band 3 and crosses its
		' N(0) columns before descending.
		If M(3) > 0 Then
			If M(1) = 0 Then
				If M(2) = 0 Then
					ind_prec += N(0) + nTot + 1
					mTempSup(0, conta + M(2)) = temp(ind_prec)
					mXsup(0, conta + M(2)) = mXsup(0, conta + M(2) - 1) + deltaY(M(0) + M(2))
					If cliBint(0) = 2 Then
						If mTempSupIntMin > mTempSup(0, conta + M(2)) Then
							mTempSupIntMin = mTempSup(0, conta + M(2))
							mIndTempSupMin = ind_prec
						End If
					End If
					sPar(0) += 0.5 * (mTempSup(0, conta + M(2) - 1) + mTempSup(0, conta + M(2))) * deltaY(M(0) + M(2))
					lPar(0) += deltaY(M(0) + M(2))
				End If
				For i As Integer = 1 To N(0)
					ind_prec -= 1
					mTempSup(0, conta + i) = temp(ind_prec)
					mXsup(0, conta + i) = mXsup(0, conta + i - 1) + deltaX(N(0) + 1 - i)
					If cliBint(0) = 2 Then
						If mTempSupIntMin > mTempSup(0, conta + i) Then
							mTempSupIntMin = mTempSup(0, conta + i)
							mIndTempSupMin = ind_prec
						End If
					End If
					sSol(0) += 0.5 * (mTempSup(0, conta + i - 1) + mTempSup(0, conta + i)) * deltaX(N(0) + 1 - i)
					lSol(0) += deltaX(N(0) + 1 - i)
				Next
				conta += N(0)
			End If

			For i As Integer = 1 To M(3)
				ind_prec += N(0) + nTot + N(dimN) + 1
				mTempSup(0, conta + i) = temp(ind_prec)
				mXsup(0, conta + i) = mXsup(0, conta + i - 1) + deltaY(M(0) + M(1) + M(2) + i)
				If cliBint(0) = 2 Then
					If mTempSupIntMin > mTempSup(0, conta + i) Then
						mTempSupIntMin = mTempSup(0, conta + i)
						mIndTempSupMin = ind_prec
					End If
				End If
				sPar(0) += 0.5 * (mTempSup(0, conta + i - 1) + mTempSup(0, conta + i)) * deltaY(M(0) + M(1) + M(2) + i)
				lPar(0) += deltaY(M(0) + M(1) + M(2) + i)
			Next
			conta += M(3)
		End If
		' Crosses back over the N(0) columns on band 3's closing row with increasing indices.
		For i As Integer = 1 To N(0)
			ind_prec += 1
			mTempSup(0, conta + i) = temp(ind_prec)
			mXsup(0, conta + i) = mXsup(0, conta + i - 1) + deltaX(i)
			If cliBint(0) = 2 Then
				If mTempSupIntMin > mTempSup(0, conta + i) Then
					mTempSupIntMin = mTempSup(0, conta + i)
					mIndTempSupMin = ind_prec
				End If
			End If
			sSol(0) += 0.5 * (mTempSup(0, conta + i - 1) + mTempSup(0, conta + i)) * deltaX(i)
			lSol(0) += deltaX(i)
		Next
		conta += N(0)
		'****************************************************************
		'inserisco sottosotto...
		nodosopra = nTot
		nodosotto = N(0)
		nodosopraR = N(dimN)
		' Jinf is reset explicitly because the side-1 pass left it at the total number of crossing
		' rows.
		Jinf = 0
		For j = 4 To dimM
			If M(j) > 0 Then
				nodosopra -= (N(j - 3) + N(dimN - j + 3))
				nodosotto += N(j - 3)
				nodosopraR += N(dimN - j + 3)
				'Inserisco la parte sinistra a partire da quella inferiore
				For i As Integer = 1 To N(j - 3)
					ind_prec += 1
					mTempSup(0, conta + i) = temp(ind_prec)
					mXsup(0, conta + i) = mXsup(0, conta + i - 1) + deltaX(nodosotto - N(j - 3) + i)
					If cliBint(0) = 2 Then
						If mTempSupIntMin > mTempSup(0, conta + i) Then
							mTempSupIntMin = mTempSup(0, conta + i)
							mIndTempSupMin = ind_prec
						End If
					End If
					sSol(3) += 0.5 * (mTempSup(0, conta + i - 1) + mTempSup(0, conta + i)) * deltaX(nodosotto - N(j - 3) + i)
					lSol(3) += deltaX(nodosotto - N(j - 3) + i)
				Next
				conta += N(j - 3)
				If Jinf = 0 Then
					ind_prec += nodosopra + nodosopraR + 1
				Else
					ind_prec += nodosopra + N(dimN - j + 3) + 1
				End If
				mTempSup(0, conta + 1) = temp(ind_prec)
				mXsup(0, conta + 1) = mXsup(0, conta) + deltaY(M(0) + M(1) + M(2) + M(3) + Jinf + 1)
				If cliBint(0) = 2 Then
					If mTempSupIntMin > mTempSup(0, conta + 1) Then
						mTempSupIntMin = mTempSup(0, conta + 1)
						mIndTempSupMin = ind_prec
					End If
				End If
				sPar(3) += 0.5 * (mTempSup(0, conta) + mTempSup(0, conta + 1)) * deltaY(M(0) + M(1) + M(2) + M(3) + Jinf + 1)
				lPar(3) += deltaY(M(0) + M(1) + M(2) + M(3) + Jinf + 1)

				For i As Integer = 2 To M(j)
					ind_prec += nodosopra + 1
					mTempSup(0, conta + i) = temp(ind_prec)
					mXsup(0, conta + i) = mXsup(0, conta + i - 1) + deltaY(M(0) + M(1) + M(2) + M(3) + Jinf + i)
					If cliBint(0) = 2 Then
						If mTempSupIntMin > mTempSup(0, conta + i) Then
							mTempSupIntMin = mTempSup(0, conta + i)
							mIndTempSupMin = ind_prec
						End If
					End If
					sPar(3) += 0.5 * (mTempSup(0, conta + i - 1) + mTempSup(0, conta + i)) * deltaY(M(0) + M(1) + M(2) + M(3) + Jinf + i)
					lPar(3) += deltaY(M(0) + M(1) + M(2) + M(3) + Jinf + i)
				Next
				conta += M(j)
				Jinf += M(j)
			End If
		Next
	End Sub
	'=================================================================================
	Protected Overrides Sub CalcPsi(ByVal cliTemp() As Double, ByVal cliBint() As Integer, ByVal Upar As Double, ByVal Usol As Double, ByVal Upar2 As Double, ByVal Usol2 As Double, ByVal lPar() As Double, ByVal sPar() As Double, ByVal lSol() As Double, ByVal sSol() As Double)
		'Calcola i flussi totali...
		Dim psisup(3) As Double, psiinf(3) As Double
		' psi = h * (Tcli * L - integral of T) = h * integral of (Tcli - T) along the contour. For
		' example, hv(1)=8, cliTemp(1)=20, lPar(1)=0.5 and sPar(1)=9 give (10-9)*8 = 8.
		psisup(1) = (cliTemp(1) * lPar(1) - sPar(1)) * hv(1)
		psiinf(1) = (cliTemp(1) * lSol(1) - sSol(1)) * hv(1)
		psisup(2) = (cliTemp(1) * lPar(2) - sPar(2)) * hv(1)
		psiinf(2) = (cliTemp(1) * lSol(2) - sSol(2)) * hv(1)
		' The horizontal part from the crossing bands is folded into slot 1 and slot 2 is cleared.
		' After this, flux 2 carries only the vertical crossing-band contribution.
		psiinf(1) += psiinf(2)
		psiinf(2) = 0
		psisup(0) = (cliTemp(0) * lPar(0) - sPar(0)) * hv(0)
		psiinf(0) = (cliTemp(0) * lSol(0) - sSol(0)) * hv(0)
		psisup(3) = (cliTemp(0) * lPar(3) - sPar(3)) * hv(0)
		psiinf(3) = (cliTemp(0) * lSol(3) - sSol(3)) * hv(0)
		psiinf(0) += psiinf(3)
		psiinf(3) = 0

		' The side with cliBint equal to 2 becomes the Int pair, and the sign of the temperature
		' difference follows it. The other side's fluxes are negated for the Est pair.
		If cliBint(0) = 2 Then
			FlEst1 = New ClsFlusso(cliTemp(0) - cliTemp(1), -1 * (psisup(1) + psiinf(1)), lPar(1), Upar, 1, 0, 0)
			FlEst2 = New ClsFlusso(cliTemp(0) - cliTemp(1), -1 * (psisup(2) + psiinf(2)), lPar(2), Upar2, 1, 0, 0)
			FlInt1 = New ClsFlusso(cliTemp(0) - cliTemp(1), (psisup(0) + psiinf(0)), lPar(0), Upar, 1, 0, 0)
			FlInt2 = New ClsFlusso(cliTemp(0) - cliTemp(1), (psisup(3) + psiinf(3)), lPar(3), Upar2, 1, 0, 0)
		Else
			FlInt1 = New ClsFlusso(cliTemp(1) - cliTemp(0), (psisup(1) + psiinf(1)), lPar(1), Upar, 1, 0, 0)
			FlInt2 = New ClsFlusso(cliTemp(1) - cliTemp(0), (psisup(2) + psiinf(2)), lPar(2), Upar2, 1, 0, 0)
			FlEst1 = New ClsFlusso(cliTemp(1) - cliTemp(0), -1 * (psisup(0) + psiinf(0)), lPar(0), Upar, 1, 0, 0)
			FlEst2 = New ClsFlusso(cliTemp(1) - cliTemp(0), -1 * (psisup(3) + psiinf(3)), lPar(3), Upar2, 1, 0, 0)
		End If
	End Sub
	'=================================================================================
	Protected Overrides Sub CalcSpess()
		'carica i mSpessX(0 to dimN), mSpessY(0 to dimM), mSpessY1(0 to dimM)
		ReDim mSpessX(dimN)
		ReDim mSpessY(dimM)
		ReDim mSpessY1(dimM)

		' The first argument selects the direction: 0 fills the x arrays over dimN, and 1 fills
		' the y arrays over dimM.
		CalcSpess(0, 0, dimN, 0)
		CalcSpess(1, 0, dimM, 0)
		' mSpessY1 marks the y where the last row of band 0 starts (or of band 2, when band 2 has
		' rows). VtoEF uses it to split that row off from the rest of the band.
		If M(2) = 0 Then mSpessY1(0) = mSpessY(0) - deltaY(M(0)) Else mSpessY1(2) = mSpessY(2) - deltaY(M(0) + M(2))

		Dim isom As Integer
		isom = M(0) + M(1) + M(2) + M(3)
		For j As Integer = 4 To dimM
			Try
				' For a crossing band, mSpessY1(j) is where its first row ends; isom counts the
				' rows before the band. Any exception here is swallowed, leaving mSpessY1(j) at
				' its ReDim value of 0.
				mSpessY1(j) = mSpessY(j - 1) + deltaY(isom + 1)
			Catch ex As Exception
			End Try
			isom += M(j)
		Next

	End Sub
	'=================================================================================
	Public Overrides Function VtoEF(ByVal x As Double, ByVal y As Double, ByVal bTipo As Byte) As StrVettToMat
		' Finds the band containing y and fills VtoEF. nLargh is the element count across the row,
		' b0 and b1 are the element and node counts before the band's first row, and j/x0/dx and
		' i/y0/dy come from XtoJ in each direction.
		Dim xx(2) As Double
		Dim xy(2) As Double

		' te is only sized here, as a 3x3 array, before the result is handed to ScriviVett.
		ReDim VtoEF.te(2, 2)
		'...........................................
		'in verticale contato dall'alto verso il basso
		'In orizzontale contato da destra verso sinistra

		Select Case y
			' Select Case ranges are tested in order, so a y exactly on a boundary belongs to the
			' lower band.
			Case 0 To mSpessY1(0)
				VtoEF.nLargh = nTot
				xx = XtoJ(x, mSpessX(0), nTot, N(0), deltaX)	' nodo verticale
				VtoEF.j = CType(xx(0), Integer)
				VtoEF.x0 = xx(1)
				VtoEF.dx = xx(2)

				xy = XtoJ(y, 0, M(0), 0, deltaY)	' nodo verticale
				VtoEF.i = CType(xy(0), Integer)
				VtoEF.y0 = xy(1)
				VtoEF.dy = xy(2)
				If (VtoEF.i = M(0)) AndAlso (VtoEF.j = nTot) Then
				End If
			' Band 0's last row uses band 1's widened element count, since it borders band 1. Its
			' bases count the M(0)-1 rows before it.
			Case mSpessY1(0) To mSpessY(0)
				VtoEF.nLargh = N(0) + nTot
				VtoEF.b0 = nTot * (M(0) - 1)
				VtoEF.b1 = (nTot + 1) * (M(0) - 1)
				xx = XtoJ(x, mSpessX(0), nTot, N(0), deltaX)	' nodo verticale
				VtoEF.j = CType(xx(0), Integer)
				VtoEF.x0 = xx(1)
				VtoEF.dx = xx(2)

				xy = XtoJ(y, mSpessY1(0), M(0), M(0) - 1, deltaY)	' nodo verticale
				VtoEF.i = CType(xy(0), Integer)
				VtoEF.y0 = xy(1)
				VtoEF.dy = xy(2)
			Case mSpessY(0) To mSpessY(1)
				VtoEF.nLargh = N(0) + nTot
				VtoEF.b0 = nTot * M(0)
				VtoEF.b1 = (nTot + 1) * M(0)
				' Band 1 rows start at x=0, so the search runs over all N(0)+nTot columns from
				' column 0.
				xx = XtoJ(x, 0, N(0) + nTot, 0, deltaX)	' nodo verticale
				VtoEF.j = CType(xx(0), Integer)
				VtoEF.x0 = xx(1)
				VtoEF.dx = xx(2)
				xy = XtoJ(y, mSpessY(0), M(1), M(0), deltaY)	' nodo verticale
				VtoEF.i = CType(xy(0), Integer)
				VtoEF.y0 = xy(1)
				VtoEF.dy = xy(2)
			Case mSpessY(1) To mSpessY1(2)
				VtoEF.nLargh = nTot + N(dimN)
				VtoEF.b0 = nTot * M(0) + (N(0) + nTot) * M(1)
				VtoEF.b1 = (nTot + 1) * M(0) + (N(0) + nTot + 1) * M(1)

				' Band 2 rows start at column N(0) and extend N(dimN) past nTot.
				xx = XtoJ(x, mSpessX(0), nTot + N(dimN), N(0), deltaX)	' nodo verticale
				VtoEF.j = CType(xx(0), Integer)
				VtoEF.x0 = xx(1)
				VtoEF.dx = xx(2)

				xy = XtoJ(y, mSpessY(1), M(2), M(0) + M(1), deltaY)	' nodo verticale
				VtoEF.i = CType(xy(0), Integer)
				VtoEF.y0 = xy(1)
				VtoEF.dy = xy(2)
			Case mSpessY1(2) To mSpessY(2)
				VtoEF.nLargh = N(0) + nTot + N(dimN)
				' The last row of band 2 counts M(2)-1 band-2 rows into its bases, and its element
				' count spans band 3's full width.
				VtoEF.b0 = nTot * M(0) + (N(0) + nTot) * M(1) + (nTot + N(dimN)) * (M(2) - 1)
				VtoEF.b1 = (nTot + 1) * M(0) + (N(0) + nTot + 1) * M(1) + (nTot + N(dimN) + 1) * (M(2) - 1)	'aggiunto 30-01-2003

				xx = XtoJ(x, mSpessX(0), nTot + N(dimN), N(0), deltaX)	' nodo verticale
				VtoEF.j = CType(xx(0), Integer)
				VtoEF.x0 = xx(1)
				VtoEF.dx = xx(2)
				xy = XtoJ(y, mSpessY1(2), M(2), M(0) + M(1) + M(2) - 1, deltaY)	' nodo verticale
				VtoEF.i = CType(xy(0), Integer)
				VtoEF.y0 = xy(1)
				VtoEF.dy = xy(2)
			Case mSpessY(2) To mSpessY(3)
				VtoEF.nLargh = N(0) + nTot + N(dimN)
				VtoEF.b0 = nTot * M(0) + (N(0) + nTot) * M(1) + (nTot + N(dimN)) * M(2)
				VtoEF.b1 = (nTot + 1) * M(0) + (N(0) + nTot + 1) * M(1) + (nTot + N(dimN) + 1) * M(2)

				' Band 3 spans the full width, from column 0 to N(0)+nTot+N(dimN).
				xx = XtoJ(x, 0, N(0) + nTot + N(dimN), 0, deltaX)	' nodo verticale
				VtoEF.j = CType(xx(0), Integer)
				VtoEF.x0 = xx(1)
				VtoEF.dx = xx(2)
				xy = XtoJ(y, mSpessY(2), M(3), M(0) + M(1) + M(2), deltaY)	' nodo verticale
				VtoEF.i = CType(xy(0), Integer)
				VtoEF.y0 = xy(1)
				VtoEF.dy = xy(2)
			Case Else
				' Crossing-band bases start after all of band 3; b1 includes band 3's closing row.
				VtoEF.b0 = nTot * M(0) + (N(0) + nTot) * M(1) + (nTot + N(dimN)) * M(2) + (N(0) + nTot + N(dimN)) * M(3)
				VtoEF.b1 = (nTot + 1) * M(0) + (N(0) + nTot + 1) * M(1) + (nTot + N(dimN) + 1) * M(2) + (N(0) + nTot + N(dimN) + 1) * (M(3) + 1)
				For j As Integer = 4 To dimM
					If y > mSpessY(j - 1) And y <= mSpessY(j) Then
						Dim dimOriz, sottoOriz, dimOrizR As Integer
						dimOriz = nTot
						sottoOriz = N(0)
						dimOrizR = N(dimN)
						Dim conta1 As Integer = M(0) + M(1) + M(2) + M(3)
						' Narrows the widths for every band up to j. Only bands before j add their
						' rows to the bases and to conta1.
						For j1 As Integer = 4 To j
							dimOriz -= (N(j1 - 3) + N(dimN - j1 + 3))
							sottoOriz += N(j1 - 3)
							dimOrizR += N(dimN - j1 + 3)
							If j1 < j Then
								conta1 += M(j1)
								VtoEF.b0 += dimOriz * M(j1)
								VtoEF.b1 += (dimOriz + 1) * M(j1)
							End If
						Next
						' The first row of a crossing band still touches the wider row below it.
						' When no earlier crossing band has rows, the element count covers
						' dimOriz+dimOrizR; otherwise it covers dimOriz plus this band's right
						' step.
						If y <= mSpessY1(j) Then
							If conta1 = M(0) + M(1) + M(2) + M(3) Then
								VtoEF.nLargh = dimOriz + dimOrizR
							Else
								VtoEF.nLargh = dimOriz + N(dimN - j + 3)
							End If
							' Moves the node base back one row of this width, so that the row
							' closing the previous band serves as row 0 here.
							VtoEF.b1 += -1 * (VtoEF.nLargh + 1)
							xx = XtoJ(x, mSpessX(j - 3), dimOriz, sottoOriz, deltaX)
							VtoEF.j = CType(xx(0), Integer)
							VtoEF.x0 = xx(1)
							VtoEF.dx = xx(2)

							xy = XtoJ(y, mSpessY(j - 1), 1, conta1, deltaY)	' nodo ve
							VtoEF.i = CType(xy(0), Integer)
							VtoEF.y0 = xy(1)
							VtoEF.dy = xy(2)
							' Exit Select leaves both the For loop and the Select, so later bands
							' are not tested.
							Exit Select
						Else
							VtoEF.nLargh = dimOriz
							VtoEF.b1 += -1 * (VtoEF.nLargh + 1)

							xx = XtoJ(x, mSpessX(j - 3), dimOriz, sottoOriz, deltaX)
							VtoEF.j = CType(xx(0), Integer)
							VtoEF.x0 = xx(1)
							VtoEF.dx = xx(2)

							xy = XtoJ(y, mSpessY(j - 1), M(j), conta1, deltaY)
							VtoEF.i = CType(xy(0), Integer)
							VtoEF.y0 = xy(1)
							VtoEF.dy = xy(2)
							Exit Select
						End If
					End If
				Next
		End Select
		'------------------------------------------
		'Scrive in oggetto Point la posizione..
		ScriviVett(VtoEF, bTipo)
		'------------------------------------------
	End Function
	'=================================================================================
	Public Overrides Sub Ridim()
		'Aggiorna le dimensioni, ricostruendo anche gli array lambda() e mu1()
		ReDim deltaX(N(0) + nTot + N(dimN))
		' deltaY gets one entry per row over all bands, with index 0 unused by the summing loops.
		Dim somma_M As Integer = 0
		For j As Integer = 0 To dimM
			somma_M += M(j)
		Next

		ReDim deltaY(somma_M)

		Dim tot_b As Integer
		Dim tot_Nin As Integer

		' tot_b counts elements, one fewer per row than nodes. For example, M(0)=2 and nTot=4
		' contribute 8.
		tot_b = M(0) * nTot
		tot_b += M(1) * (N(0) + nTot)
		tot_b += M(2) * (nTot + N(dimN))
		tot_b += M(3) * (N(0) + nTot + N(dimN))
		tot_Nin = nTot
		For j As Integer = 4 To dimM
			tot_Nin -= (N(j - 3) + N(dimN + 3 - j))
			' Crossing bands stop counting once the width reaches zero or less, so no negative
			' contribution is ever added.
			If tot_Nin <= 0 Then Exit For
			tot_b += M(j) * tot_Nin
		Next

		ReDim lambda(tot_b), mu1(tot_b)
		' mNmat counts nodes. For example nTot=4, N(0)=N(dimN)=1, M=(2,0,0,1) and no crossing band
		' gives 2*5 + 2*7 = 24.
		mNmat = M(0) * (nTot + 1)
		mNmat += M(1) * (N(0) + nTot + 1)
		mNmat += M(2) * (nTot + N(dimN) + 1)
		' Band 3 again gets M(3)+1 rows, for its closing row.
		mNmat += (M(3) + 1) * (N(0) + nTot + N(dimN) + 1)

		tot_Nin = nTot + 1
		For j As Integer = 4 To dimM
			tot_Nin -= (N(j - 3) + N(dimN + 3 - j))
			If tot_Nin <= 0 Then Exit For
			mNmat += M(j) * tot_Nin
		Next
	End Sub
	'=================================================================================
	Protected Overrides Sub ScriviHsup(ByVal Bint() As Integer, ByVal val() As Double, ByVal btipo As Byte)
		'Riempie l'array hv(0 to 1)
		If btipo = 1 Then
			' For btipo 1 both sides get hP. Otherwise each side independently takes he when its
			' Bint entry is 0 and hiV for any other value.
			hv(0) = hP
			hv(1) = hP
		Else
			If Bint(0) = 0 Then
				hv(0) = he
			Else
				hv(0) = hiV
			End If
			If Bint(1) = 0 Then
				hv(1) = he
			Else
				hv(1) = hiV
			End If
		End If
	End Sub
	'=================================================================================
	Protected Overrides Sub ScriviMat(ByVal bTipo As Byte)
		'................................................
		'Scrive nella Matlam ed Mu+
		'................................................
		'Strato sottosottosuperiore..tutti nodi uguali
		ScriviMatSotto(nTot, N(0), 0, 0, 0, 0, hv(0), hv(1), bTipo)
		'Strati interni del widget, dal penultimo al secondo sotto
		ScriviMatInt(1, M(0) - 2, nTot, nTot, nTot, N(0), 0, 0, 0, hv(0), hv(1), bTipo)
		Dim ind As Integer, ind_delt As Integer

		' The writer calls depend on which of bands 1 to 3 have rows. The branches cover
		' M(1)+M(2)=0, then M(2)=0, then M(1)=0.
		If M(3) = 0 Then
			If (M(1) + M(2)) = 0 Then
				'Strato sottosopra del Widget
				ScriviMatInt(M(0) - 1, M(0) - 1, nTot, nTot, nTot, N(0), 0, 0, 0, hv(0), hv(1), bTipo)
			ElseIf M(2) = 0 Then
				ScriviMatInt(M(0) - 1, M(0) - 1, nTot, nTot, N(0) + nTot, N(0), 0, 0, 0, hv(0), hv(1), bTipo)
				' ind and ind_delt are the element and node offsets handed to the helper.
				' Subtracting N(0) aligns them with the widened row that borders band 1.
				ind = (M(0) - 1) * nTot - N(0)
				ind_delt = (M(0) - 1) * (nTot + 1) - N(0)
				ScriviMatSottoInt(N(0), nTot, 0, M(0) - 1, ind_delt, ind, hv(0), hv(0), hv(0), hv(1), bTipo)
				'Scrittura del sottoSopraOriz inferiore
				ind = M(0) * nTot
				ind_delt = M(0) * (nTot + 1)
				ScriviMatInt(1, M(1) - 1, N(0) + nTot, N(0) + nTot, N(0) + nTot, 0, M(0), ind_delt, ind, hv(0), hv(1), bTipo)
			ElseIf M(1) = 0 Then
				ScriviMatInt(M(0) - 1, M(0) - 1, nTot, nTot, nTot, N(0), 0, 0, 0, hv(0), hv(1), bTipo)
				ind = (M(0) - 1) * nTot
				ind_delt = (M(0) - 1) * (nTot + 1)
				ScriviMatIntSotto(nTot, N(dimN), 0, M(0) - 1, ind_delt, ind, hv(1), hv(0), hv(1), hv(1), bTipo)
				ind = M(0) * nTot
				ind_delt = M(0) * (nTot + 1)
				ScriviMatInt(1, M(2) - 1, N(dimN) + nTot, N(dimN) + nTot, N(dimN) + nTot, 0, M(0), ind_delt, ind, hv(0), hv(1), bTipo)
			End If
		Else
			If (M(1) + M(2)) = 0 Then
				ScriviMatInt(M(0) - 1, M(0) - 1, nTot, nTot, N(0) + nTot, N(0), 0, 0, 0, hv(0), hv(1), bTipo)
				ind = (M(0) - 1) * nTot - N(0)
				ind_delt = M(0) * (nTot + 1) - (N(0) + nTot + 1)
				ScriviMatSottoIntSotto(N(0), nTot, N(dimN), 0, M(0) - 1, ind_delt, ind, hv(0), hv(0), hv(0), hv(1), hv(1), hv(1), bTipo)
				'Scrittura del sottoSopraOriz inferiore
				ind = M(0) * nTot
				ind_delt = M(0) * (nTot + 1)
				ScriviMatInt(1, M(3) - 1, N(0) + N(dimN) + nTot, N(0) + N(dimN) + nTot, N(0) + N(dimN) + nTot, 0, M(0), ind_delt, ind, hv(0), hv(1), bTipo)
			ElseIf M(2) = 0 Then
				ScriviMatInt(M(0) - 1, M(0) - 1, nTot, nTot, N(0) + nTot, N(0), 0, 0, 0, hv(0), hv(1), bTipo)
				ind = (M(0) - 1) * nTot - N(0)
				ind_delt = (M(0) - 1) * (nTot + 1) - N(0)
				ScriviMatSottoInt(N(0), nTot, 0, M(0) - 1, ind_delt, ind, hv(0), hv(0), hv(0), hv(1), bTipo)
				ind = M(0) * nTot
				ind_delt = M(0) * (nTot + 1)
				ScriviMatInt(1, M(1) - 1, N(0) + nTot, N(0) + nTot, N(0) + nTot, 0, M(0), ind_delt, ind, hv(0), hv(1), bTipo)
				' Advances to the last row of band 1, which borders band 3 and is written by
				' ScriviMatIntSotto.
				ind += (M(1) - 1) * (N(0) + nTot)
				ind_delt += (M(1) - 1) * (N(0) + nTot + 1)
				ScriviMatIntSotto(N(0) + nTot, N(dimN), 0, M(0) + M(1) - 1, ind_delt, ind, hv(1), hv(0), hv(1), hv(1), bTipo)
				ind += (N(0) + nTot)
				ind_delt += (N(0) + nTot + 1)
				ScriviMatInt(1, M(3) - 1, N(0) + nTot + N(dimN), N(0) + nTot + N(dimN), N(0) + nTot + N(dimN), 0, M(0) + M(1), ind_delt, ind, hv(0), hv(1), bTipo)
			ElseIf M(1) = 0 Then
				ScriviMatInt(M(0) - 1, M(0) - 1, nTot, nTot, nTot, N(0), 0, 0, 0, hv(0), hv(1), bTipo)
				ind = (M(0) - 1) * nTot
				ind_delt = (M(0) - 1) * (nTot + 1)
				ScriviMatIntSotto(nTot, N(dimN), N(0), M(0) - 1, ind_delt, ind, hv(1), hv(0), hv(1), hv(1), bTipo)
				ind = M(0) * nTot
				ind_delt = M(0) * (nTot + 1)
				' The last row of band 2 is written separately with band 3's full width, because
				' it borders band 3.
				ScriviMatInt(1, M(2) - 2, N(dimN) + nTot, N(dimN) + nTot, N(dimN) + nTot, N(0), M(0), ind_delt, ind, hv(0), hv(1), bTipo)
				ScriviMatInt(M(2) - 1, M(2) - 1, N(dimN) + nTot, N(dimN) + nTot, N(0) + N(dimN) + nTot, N(0), M(0), ind_delt, ind, hv(0), hv(1), bTipo)
				ind += ((M(2) - 1) * (nTot + N(dimN)) - N(0))
				ind_delt += ((M(2) - 1) * (nTot + N(dimN) + 1) - N(0))
				ScriviMatSottoInt(N(0), nTot + N(dimN), 0, M(0) + M(2) - 1, ind_delt, ind, hv(0), hv(0), hv(0), hv(1), bTipo)
				'Scrittura del sottoSopraOriz inferiore
				ind = M(0) * nTot + M(2) * (nTot + N(dimN))
				ind_delt = M(0) * (nTot + 1) + M(2) * (nTot + N(dimN) + 1)
				ScriviMatInt(1, M(3) - 1, N(0) + nTot + N(dimN), N(0) + nTot + N(dimN), N(0) + nTot + N(dimN), 0, M(0) + M(2), ind_delt, ind, hv(0), hv(1), bTipo)
			End If
		End If

		'\\\\\\\\\\\\\\\\\\\\\\découpage sous matrices diagonales
		Dim alfa, alfabd As Integer
		' alfa is the number of elements through band 3. alfabd is the number of nodes through
		' band 3, including its closing row.
		alfa = M(0) * nTot + M(1) * (N(0) + nTot) + M(2) * (nTot + N(dimN)) + M(3) * (N(0) + nTot + N(dimN))
		alfabd = M(0) * (nTot + 1) + M(1) * (N(0) + nTot + 1) + M(2) * (nTot + N(dimN) + 1) + (M(3) + 1) * (N(0) + nTot + N(dimN) + 1)

		'/////////////// Ambiente centrale Interno
		Dim loc_MS, Jnod, k As Integer
		Dim ris_N As Integer
		Dim res_N As Integer
		Dim sotto_N As Integer
		Dim Jdopo As Integer
		loc_MS = M(0) + M(1) + M(2) + M(3)
		For j As Integer = 4 To dimM
			If M(j) > 0 Then
				' Jnod counts the rows in earlier crossing bands; 0 means this is the first
				' crossing band that has rows.
				Jnod = 0
				For k = 4 To j - 1
					Jnod += M(k)
				Next
				If Jnod = 0 Then
					' The first crossing band joins band 3's closing row, so offsets are taken one
					' full band-3 row back.
					ind = alfa - (nTot + N(0) + N(dimN))
					res_N = nTot + N(dimN)
					ris_N = nTot
					sotto_N = N(0)

					For k = 1 To j - 3
						res_N -= N(k)
						ris_N -= (N(k) + N(dimN - k))
						sotto_N += N(k)
					Next
					'coppiatura Nodo in alto e colonna Intermedia...
					ind_delt = alfabd - (nTot + N(0) + N(dimN) + 1) - (res_N + 1)
					' The helper is chosen by whether the step on each side is empty. Both empty
					' needs a plain interior row, and otherwise the non-empty side or sides need
					' the stepped variants.
					If (N(0) + N(j - 3) = 0 And N(dimN + 3 - j) + N(dimN) = 0) Then
						ScriviMatInt(1, 1, ris_N, ris_N, ris_N, res_N, loc_MS - 1, ind_delt, ind, hv(0), hv(1), bTipo)
					ElseIf (N(dimN + 3 - j) + N(dimN)) = 0 Then
						ScriviMatSopraInt(sotto_N, ris_N, 0, loc_MS - 1, ind_delt, ind, hv(0), hv(0), hv(0), hv(1), bTipo)
					ElseIf (N(0) + N(j - 3)) = 0 Then
						ScriviMatIntSopra(ris_N, N(dimN + 3 - j) + N(dimN), 0, loc_MS - 1, ind_delt, ind, hv(1), hv(0), hv(1), hv(1), bTipo)
					Else
						ScriviMatSopraIntSopra(N(0) + N(j - 3), ris_N, N(dimN + 3 - j) + N(dimN), 0, loc_MS - 1, ind_delt, ind, hv(0), hv(0), hv(0), hv(1), hv(1), hv(1), bTipo)
					End If
					ind = alfa
					ind_delt = alfabd - (ris_N + 1)
					ScriviMatInt(1, 1, ris_N, res_N, ris_N, sotto_N, loc_MS, ind_delt, ind, hv(0), hv(1), bTipo)
				Else
					'seconda analisi orizzontale
					ind = alfa
					ind_delt = alfabd
					' nei calcoli è come se i nodi fossero nTot+N(dimN)... dopo per avere la colonna si sottrae N(dimN)
					res_N = nTot + N(dimN)
					ris_N = nTot
					sotto_N = N(0)
					For k = 4 To j - 2
						ris_N -= (N(k - 3) + N(dimN - k + 3))
						ind += M(k) * ris_N
						ind_delt += M(k) * (ris_N + 1)
						sotto_N += N(k - 3)
					Next
					ris_N -= (N(j - 1 - 3) + N(dimN - j + 1 + 3))
					ind += ((M(j - 1) - 1) * ris_N)
					ind_delt += ((M(j - 1) - 1) * (ris_N + 1))

					sotto_N += N(j - 1 - 3)

					ris_N -= N(j - 3)
					ind_delt -= (ris_N + 1)

					ris_N -= N(dimN - j + 3)
					If (N(j - 3) = 0 And N(dimN - j + 3) = 0) Then
						ScriviMatInt(1, 1, ris_N, ris_N, ris_N, sotto_N, loc_MS + Jnod - 1, ind_delt, ind, hv(0), hv(1), bTipo)
					ElseIf N(dimN + 3 - j) = 0 Then
						ScriviMatSopraInt(N(j - 3), ris_N, sotto_N, loc_MS + Jnod - 1, ind_delt, ind, hv(0), hv(0), hv(0), hv(1), bTipo)
					ElseIf N(j - 3) = 0 Then
						ScriviMatIntSopra(ris_N, N(dimN - j + 3), sotto_N, loc_MS + Jnod - 1, ind_delt, ind, hv(1), hv(0), hv(1), hv(1), bTipo)
					Else
						ScriviMatSopraIntSopra(N(j - 3), ris_N, N(dimN - j + 3), sotto_N, loc_MS + Jnod - 1, ind_delt, ind, hv(0), hv(0), hv(0), hv(1), hv(1), hv(1), bTipo)
					End If
					ind += (N(j - 3) + ris_N + N(dimN - j + 3))
					ind_delt += (N(j - 3) + ris_N + N(dimN - j + 3) + 1 + N(dimN - j + 3))
					sotto_N += N(j - 3)

					ScriviMatInt(1, 1, ris_N, ris_N + N(dimN - j + 3), ris_N, sotto_N, loc_MS + Jnod, ind_delt, ind, hv(0), hv(1), bTipo)
				End If

				' Rows 2 to M(j) of the band have a uniform width.
				ScriviMatInt(2, M(j) - 1, ris_N, ris_N, ris_N, sotto_N, loc_MS + Jnod, ind_delt, ind, hv(0), hv(1), bTipo)
				Jdopo = 0
				For k = j + 1 To dimM
					Jdopo += M(k)
				Next
				' Only when no later band has rows is the top row of this band closed off with
				' ScriviMatSopra.
				If Jdopo = 0 Then ScriviMatSopra(M(j), ris_N, sotto_N, loc_MS + Jnod, ind_delt, ind, 0, hv(0), hv(1), bTipo)
			End If
		Next
		Jnod = 0
		For j As Integer = 1 To dimM
			Jnod += M(j)
		Next
		' When no band beyond 0 has rows, band 0's own last row gets the closing write.
		If Jnod = 0 Then
			ScriviMatSopra(M(0), nTot, 0, 0, 0, 0, 0, hv(0), hv(1), bTipo)
		End If
	End Sub
	'=================================================================================
	Protected Overrides Sub ScriviTn(ByVal val As Double())
		'Scrive nella Matrice t^n  mTn(0 to mNmat)
		'Strato superiore..
		'Reso FUnzione solo temperatura 2D dipendente (04.07.2007)
		ReDim tn(mNmat)

		' Each entry is h * T * tributary length, the half-sum of the two contour segments meeting
		' at the node. For example, hv(0)=10, val(0)=20, deltaY(1)=0.02 and deltaY(2)=0.04 give
		' 10*20*0.06/2 = 6.
		Dim conta As Integer = 0
		' Node 0 is a contour end with only one segment, so it gets half of deltaY(1).
		tn(conta) = hv(0) * val(0) * deltaY(1) / 2
		For i As Integer = 1 To M(0) - 1
			conta += (nTot + 1)
			tn(conta) = hv(0) * val(0) * (deltaY(i) + deltaY(i + 1)) / 2
		Next
		If M(2) > 0 Then
			For i As Integer = 0 To M(2) - 1
				If i = 0 Then
					conta += (nTot + 1)
				Else
					conta += (nTot + N(dimN) + 1)
				End If
				tn(conta) = hv(0) * val(0) * (deltaY(M(0) + i) + deltaY(M(0) + i + 1)) / 2
			Next
		End If
		'%%%%%%%%%%%%%%%%%%%%%%
		'Determino se dopo esistono N(k) = 0 diverso da 0
		Dim sommaN As Integer

		sommaN = N(1)
		Dim bFlagBase As Boolean		'dice se gli ultimi vetrini nn ci sono quindi colonni nulle sx e dx
		' bFlagBase becomes true when the first crossing band with rows has no N(k) step on this
		' side before it. In that case the contour continues vertically and the corner uses the
		' next deltaY rather than a deltaX. For example, N(1)=0 with M(4)=3 sets it.
		bFlagBase = (sommaN = 0) And (M(4) > 0)
		Dim sommaM As Integer
		For j As Integer = 5 To dimM
			If bFlagBase = True Then Exit For
			sommaN += N(j - 3)
			sommaM += M(j - 1)
			bFlagBase = (sommaN = 0) And (sommaM = 0) And (M(j) > 0)
		Next
		'%%%%%%%%%%%%%%%%%%%%%%

		If M(1) = 0 Then
			If M(3) = 0 Then
				'spessore inferiore
				conta += (nTot + N(dimN) + 1)
				' The node where the contour leaves band 2 or 0 takes its second segment from the
				' next row, from nothing when no more rows exist, or from the first horizontal
				' spacing beyond N(0).
				If bFlagBase = True Then
					tn(conta) = hv(0) * val(0) * (deltaY(M(0) + M(2)) + deltaY(M(0) + M(2) + 1)) / 2
				ElseIf deltaY.GetLength(0) = M(0) + M(2) + 1 Then
					'Aggiunta 28.11.2016
					tn(conta) = hv(0) * val(0) * (deltaY(M(0) + M(2))) / 2
				Else
					'ultimo
					tn(conta) = hv(0) * val(0) * (deltaY(M(0) + M(2)) + deltaX(N(0) + 1)) / 2
				End If
			Else
				If M(2) = 0 Then
					conta += (N(0) + nTot + 1)
				Else
					conta += (N(0) + nTot + N(dimN) + 1)
				End If
				' Corner where the vertical run meets the N(0) horizontal step; the walk then
				' moves toward column 0 with decreasing index.
				tn(conta) = hv(0) * val(0) * (deltaY(M(0) + M(2)) + deltaX(N(0))) / 2

				For i As Integer = N(0) - 1 To 1 Step -1
					conta -= 1
					tn(conta) = hv(0) * val(0) * (deltaX(i) + deltaX(i + 1)) / 2
				Next
				conta -= 1
				tn(conta) = hv(0) * val(0) * (deltaX(1) + deltaY(M(0) + M(2) + 1)) / 2
				For i As Integer = 1 To M(3) - 1
					conta += (N(0) + nTot + N(dimN) + 1)
					tn(conta) = hv(0) * val(0) * (deltaY(M(0) + M(2) + i) + deltaY(M(0) + M(2) + i + 1)) / 2
				Next
				conta += (N(0) + nTot + N(dimN) + 1)
				tn(conta) = hv(0) * val(0) * (deltaY(M(0) + M(2) + M(3)) + deltaX(1)) / 2
				For i As Integer = 1 To N(0) - 1
					conta += 1
					tn(conta) = hv(0) * val(0) * (deltaX(i) + deltaX(i + 1)) / 2
				Next
				conta += 1
				If bFlagBase = True Then
					tn(conta) = hv(0) * val(0) * (deltaX(N(0)) + deltaY(M(0) + M(2) + M(3) + 1)) / 2
				Else
					'ultimo
					tn(conta) = hv(0) * val(0) * (deltaX(N(0)) + deltaX(N(0) + 1)) / 2
				End If
			End If
		Else
			' With band 1 present, the side-0 contour enters band 1's row and runs across its N(0)
			' columns to column 0 first.
			conta += (N(0) + nTot + 1)
			tn(conta) = hv(0) * val(0) * (deltaX(N(0)) + deltaY(M(0))) / 2
			For i As Integer = N(0) - 1 To 1 Step -1
				conta -= 1
				tn(conta) = hv(0) * val(0) * (deltaX(i) + deltaX(i + 1)) / 2
			Next
			conta -= 1
			tn(conta) = hv(0) * val(0) * (deltaY(M(0) + 1) + deltaX(1)) / 2
			For i As Integer = 1 To M(1) - 1
				conta += (N(0) + nTot + 1)
				tn(conta) = hv(0) * val(0) * (deltaY(M(0) + i) + deltaY(M(0) + i + 1)) / 2
			Next
			If M(3) > 0 Then
				For i As Integer = 0 To M(3) - 1
					If i = 0 Then
						conta += (N(0) + nTot + 1)
					Else
						conta += (N(0) + nTot + N(dimN) + 1)
					End If
					tn(conta) = hv(0) * val(0) * (deltaY(M(0) + M(1) + i) + deltaY(M(0) + M(1) + i + 1)) / 2
				Next
			End If
			conta += (N(0) + nTot + N(dimN) + 1)
			tn(conta) = hv(0) * val(0) * (deltaY(M(0) + M(1) + M(3)) + deltaX(1)) / 2
			For i As Integer = 1 To N(0) - 1
				conta += 1
				tn(conta) = hv(0) * val(0) * (deltaX(i) + deltaX(i + 1)) / 2
			Next
			conta += 1

			If bFlagBase = True Then
				tn(conta) = hv(0) * val(0) * (deltaX(N(0)) + deltaY(M(0) + M(1) + M(3) + 1)) / 2
			Else
				'ultimo
				tn(conta) = hv(0) * val(0) * (deltaX(N(0)) + deltaX(N(0) + 1)) / 2
			End If
		End If

		Dim dum, controp As Integer

		Dim somma_N_dx, somma_N_sx As Integer		'Somma j_esima di N(dimN - k + 3)
		Dim sN_mit As Integer			'Somma j_esima dei nodi N(dimN - 2*k+3)
		Dim sjNod_M As Integer
		sjNod_M = M(0) + M(1) + M(2) + M(3)

		'%%%%%%%%%%%%%%%%%%%%%%
		controp = 0
		' Crossing bands on side 0: each band with rows adds its horizontal step nodes and then
		' its vertical run.
		For j As Integer = 4 To dimM
			If M(j) > 0 Then
				somma_N_sx = N(0)
				somma_N_dx = nTot
				sN_mit = N(dimN)
				For k As Integer = 1 To j - 3
					somma_N_sx += N(k)
					somma_N_dx -= (N(k) + N(dimN - k))
					sN_mit += N(dimN - k)
				Next
				' controp counts the crossing rows before band j, and is used to index deltaY past
				' bands 0 to 3.
				If j > 4 Then controp += M(j - 1)
				'%%%%%%%%%%%%%%%%%%%%%%
				'Determino se dopo esistono M(k) = 0 diverso da 0
				dum = 0
				' dum becomes non-zero as soon as any later band has rows; 0 marks this band as
				' the last.
				For k As Integer = j + 1 To dimM
					dum += M(k)
					If dum > 0 Then Exit For
				Next
				'%%%%%%%%%%%%%%%%%%%%%%

				If N(j - 3) > 0 Then
					For i As Integer = 1 To N(j - 3) - 1
						conta += 1
						tn(conta) = hv(0) * val(0) * (deltaX(somma_N_sx - N(j - 3) + i) + deltaX(somma_N_sx - N(j - 3) + i + 1)) / 2
					Next
					conta += 1
					tn(conta) = hv(0) * val(0) * (deltaX(somma_N_sx) + deltaY(sjNod_M + controp + 1)) / 2
				End If

				For i As Integer = 1 To M(j) - 1
					If i = 1 Then
						If controp = 0 Then
							conta += (somma_N_dx + sN_mit + 1)
						Else
							conta += (somma_N_dx + N(dimN + 3 - j) + 1)
						End If
					Else
						conta += (somma_N_dx + 1)
					End If
					tn(conta) = hv(0) * val(0) * (deltaY(sjNod_M + controp + i) + deltaY(sjNod_M + controp + i + 1)) / 2
				Next
				conta += (somma_N_dx + 1)
				' At the top end of the contour only the last segment is present, so the node gets
				' half of it.
				If dum = 0 Then
					tn(conta) = hv(0) * val(0) * deltaY(sjNod_M + controp + M(j)) / 2
				Else
					'%%%%%%%%%%%%%%%%%%%%%%
					'Determino se dopo esistono ci sono colonne N(k) > 0
					Dim somma_N As Integer
					somma_N = N(j - 2)

					Dim sommaM1 As Integer
					sommaM1 = 0
					' Looks ahead for the next band's step on this side, to decide whether the
					' corner continues vertically or turns horizontally.
					bFlagBase = (somma_N = 0) And (M(j + 1) > 0)
					For k As Integer = j + 2 To dimM
						If (bFlagBase = True) Or (somma_N > 0) Then Exit For
						somma_N += N(k - 3)
						sommaM1 += M(k - 1)
						bFlagBase = (somma_N = 0) And (sommaM1 = 0) And (M(k) > 0)
					Next
					'%%%%%%%%%%%%%%%%%%%%%%
					If bFlagBase = True Then
						tn(conta) = hv(0) * val(0) * (deltaY(sjNod_M + controp + M(j)) + deltaY(sjNod_M + controp + M(j) + 1)) / 2
					Else
						tn(conta) = hv(0) * val(0) * (deltaY(sjNod_M + controp + M(j)) + deltaX(somma_N_sx + 1)) / 2
					End If
				End If
			End If
		Next

		'------------------------------------------------------------

		'Strato inferiore.. tutti nodi uguali
		conta = nTot
		' Side 1 mirrors side 0, starting from node nTot with hv(1) and val(1), and stepping
		' across N(dimN) columns instead of N(0).
		tn(conta) = hv(1) * val(1) * deltaY(1) / 2
		For i As Integer = 1 To M(0) - 1
			conta += (nTot + 1)
			tn(conta) = hv(1) * val(1) * (deltaY(i) + deltaY(i + 1)) / 2
		Next
		If M(1) > 0 Then
			For i As Integer = 0 To M(1) - 1
				conta += (N(0) + nTot + 1)
				tn(conta) = hv(1) * val(1) * (deltaY(M(0) + i) + deltaY(M(0) + i + 1)) / 2
			Next
		End If
		'%%%%%%%%%%%%%%%%%%%%
		'Determino se dopo esistono N(k) = 0 diverso da 0
		sommaN = N(dimN - 1)
		sommaM = 0
		' Same lookahead as for side 0, using the steps N(dimN-k+3) of side 1.
		bFlagBase = (sommaN = 0) And (M(4) > 0)
		For j As Integer = 5 To dimM
			If bFlagBase = True Then Exit For
			sommaN += N(dimN - j + 3)
			sommaM += M(j - 1)
			bFlagBase = (sommaN = 0) And (sommaM = 0) And (M(j) > 0)
		Next
		'%%%%%%%%%%%%%%%%%%%%
		If M(2) = 0 Then
			' Without band 2, side 1 leaves band 0 or 1 directly. Band 3, if present, adds its
			' N(dimN) horizontal runs.
			If M(3) = 0 Then
				conta += (nTot + N(0) + 1)
				If bFlagBase = True Then
					tn(conta) = hv(1) * val(1) * (deltaY(M(0) + M(1)) + deltaY(M(0) + M(1) + 1)) / 2
				ElseIf deltaY.GetLength(0) = M(0) + M(1) + 1 Then
					'Aggiunta 28.11.2016
					tn(conta) = hv(1) * val(1) * (deltaY(M(0) + M(1))) / 2
				Else
					'ultimo
					tn(conta) = hv(1) * val(1) * (deltaY(M(0) + M(1)) + deltaX(N(0) + nTot)) / 2
				End If
			Else
				conta += (N(0) + nTot + 1)
				tn(conta) = hv(1) * val(1) * (deltaY(M(0) + M(1)) + deltaX(N(0) + nTot + 1)) / 2
				For i As Integer = 1 To N(dimN) - 1
					conta += 1
					tn(conta) = hv(1) * val(1) * (deltaX(N(0) + nTot + i) + deltaX(N(0) + nTot + i + 1)) / 2
				Next
				conta += 1
				tn(conta) = hv(1) * val(1) * (deltaX(N(0) + nTot + N(dimN)) + deltaY(M(0) + M(1) + 1)) / 2
				For i As Integer = 1 To M(3) - 1
					conta += (N(0) + nTot + N(dimN) + 1)
					tn(conta) = hv(1) * val(1) * (deltaY(M(0) + M(1) + i) + deltaY(M(0) + M(1) + i + 1)) / 2
				Next
				conta += (N(0) + nTot + N(dimN) + 1)
				tn(conta) = hv(1) * val(1) * (deltaY(M(0) + M(1) + M(3)) + deltaX(N(0) + nTot + N(dimN))) / 2
				For i As Integer = N(dimN) - 1 To 1 Step -1
					conta -= 1
					tn(conta) = hv(1) * val(1) * (deltaX(N(0) + nTot + i) + deltaX(N(0) + nTot + i + 1)) / 2
				Next
				conta -= 1
				If bFlagBase = True Then
					tn(conta) = hv(1) * val(1) * (deltaX(N(0) + nTot + 1) + deltaY(M(0) + M(1) + M(3) + 1)) / 2
				Else
					'ultimo
					tn(conta) = hv(1) * val(1) * (deltaX(N(0) + nTot + 1) + deltaX(N(0) + nTot)) / 2
				End If
			End If
		Else
			' With band 2 present, the contour enters band 2's first row and crosses its N(dimN)
			' extra columns with increasing index.
			conta += (nTot + 1)
			tn(conta) = hv(1) * val(1) * (deltaX(N(0) + nTot + 1) + deltaY(M(0))) / 2
			For i As Integer = 1 To N(dimN) - 1
				conta += 1
				tn(conta) = hv(1) * val(1) * (deltaX(N(0) + nTot + i) + deltaX(N(0) + nTot + i + 1)) / 2
			Next
			conta += 1
			tn(conta) = hv(1) * val(1) * (deltaY(M(0) + 1) + deltaX(N(0) + nTot + N(dimN))) / 2
			For i As Integer = 1 To M(2) - 1
				conta += (N(dimN) + nTot + 1)
				tn(conta) = hv(1) * val(1) * (deltaY(M(0) + i) + deltaY(M(0) + i + 1)) / 2
			Next
			If M(3) > 0 Then
				For i As Integer = 0 To M(3) - 1
					conta += (N(0) + nTot + N(dimN) + 1)
					tn(conta) = hv(1) * val(1) * (deltaY(M(0) + M(2) + i) + deltaY(M(0) + M(2) + i + 1)) / 2
				Next
			End If
			conta += (N(0) + nTot + N(dimN) + 1)
			tn(conta) = hv(1) * val(1) * (deltaY(M(0) + M(2) + M(3)) + deltaX(N(0) + nTot + N(dimN))) / 2
			For i As Integer = N(dimN) - 1 To 1 Step -1
				conta -= 1
				tn(conta) = hv(1) * val(1) * (deltaX(N(0) + nTot + i) + deltaX(N(0) + nTot + i + 1)) / 2
			Next
			conta -= 1
			'%%%%%%%%%%%%%%%%%%%%%%%%
			If bFlagBase = True Then
				tn(conta) = hv(1) * val(1) * (deltaX(N(0) + nTot + 1) + deltaY(M(0) + M(2) + M(3) + 1)) / 2
			Else
				tn(conta) = hv(1) * val(1) * (deltaX(N(0) + nTot) + deltaX(N(0) + nTot + 1)) / 2
			End If
		End If
		controp = 0
		For j As Integer = 4 To dimM
			If M(j) > 0 Then
				somma_N_sx = N(0)
				somma_N_dx = nTot
				sN_mit = N(dimN)
				For k As Integer = 1 To j - 3
					somma_N_sx += N(k)
					somma_N_dx -= (N(k) + N(dimN - k))
					sN_mit += N(dimN - k)
				Next
				If j > 4 Then controp += M(j - 1)
				'%%%%%%%%%%%%%%%%%%%%%%
				'Determino se dopo esistono M(k) = 0 diverso da 0
				dum = 0
				For k As Integer = j + 1 To dimM
					dum += M(k)
					If dum > 0 Then Exit For
				Next
				'%%%%%%%%%%%%%%%%%%%%%%

				If N(dimN - j + 3) > 0 Then
					' The step nodes of side 1 are walked with decreasing index, so the spacings
					' are counted back from the far edge by sN_mit.
					For i As Integer = N(dimN - j + 3) - 1 To 1 Step -1
						conta -= 1
						tn(conta) = hv(1) * val(1) * (deltaX(N(0) + nTot + N(dimN) - sN_mit + i) + deltaX(N(0) + nTot + N(dimN) - sN_mit + i + 1)) / 2
					Next
					conta -= 1
					tn(conta) = hv(1) * val(1) * (deltaX(N(0) + nTot + N(dimN) - sN_mit + 1) + deltaY(sjNod_M + controp + 1)) / 2
				End If
				For i As Integer = 1 To M(j) - 1
					If i = 1 Then
						If controp = 0 Then
							conta += (somma_N_dx + sN_mit + 1)
						Else
							conta += (somma_N_dx + N(dimN + 3 - j) + 1)
						End If
					Else
						conta += (somma_N_dx + 1)
					End If
					tn(conta) = hv(1) * val(1) * (deltaY(sjNod_M + controp + i) + deltaY(sjNod_M + controp + i + 1)) / 2
				Next
				conta += (somma_N_dx + 1)
				If dum = 0 Then
					tn(conta) = hv(1) * val(1) * deltaY(sjNod_M + controp + M(j)) / 2
				Else
					'%%%%%%%%%%%%%%%%%%%%%%
					'Determino se dopo esistono ci sono colonne N(k) > 0
					Dim somma_N, somma_M1 As Integer
					somma_N = 0
					somma_M1 = 0
					somma_N += N(dimN - j + 2)

					' Looks ahead for the next non-empty N(dimN-k+3) step, in the same way as the
					' side-0 lookahead.
					bFlagBase = (somma_N = 0) And (M(j + 1) > 0)
					For k As Integer = j + 2 To dimM
						If (bFlagBase = True) Or (somma_N > 0) Then Exit For
						somma_N += N(dimN - k + 3)
						somma_M1 += M(k - 1)
						bFlagBase = (somma_N = 0) And (somma_M1 = 0) And (M(k) > 0)
					Next
					'%%%%%%%%%%%%%%%%%%%%%%

					If bFlagBase = True Then
						tn(conta) = hv(1) * val(1) * (deltaY(sjNod_M + controp + M(j)) + deltaY(sjNod_M + controp + M(j) + 1)) / 2
					Else
						tn(conta) = hv(1) * val(1) * (deltaY(sjNod_M + controp + M(j)) + deltaX(N(0) + nTot + N(dimN) - sN_mit)) / 2
					End If
				End If
			End If
		Next
	End Sub
	'=================================================================================
End Class
