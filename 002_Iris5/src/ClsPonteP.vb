' Holds a cross-section as a grid of materials and turns it into the mesh data of elFin. Rows are
' layers shared by the mParInf and mParSup lists, and the middle columns are nodo.mat cells. Grid
' column 0 maps to mParInf, column nodo.Nadd+1 maps to mParSup, and each column in between maps to
' nodo.mat(row, column-1). Row 0 of nodo.mat also carries the column widths in Spess. CalcDelta
' writes the nX, nY and delta values that Ridim, DefDeltaElFin and DefLambda then read. Cells with
' Lambda 0 are treated as empty: they get no mesh entries, and Best, ElimStrato and ValidaMat use
' them to locate the edges of the filled region.
Imports System.Math
Imports System.Windows.Forms
Imports it.zenvozo.base

Public Class ClsPonteP
	Inherits ClsPonte

#Region "Calcolo"
	''' <summary>
	''' Index 0 sets Rse and Index 1 sets Rsi on both lists to one shared value: elFin.Rse when the
	''' matching cli.Bint flag is 0, otherwise elFin.RsiV. Any other Index skips the assignment.
	''' CalcU then runs on both lists in every case.
	''' </summary>
	Public Overrides Sub DefRs(ByVal Index As Integer)

		Select Case Index
			Case 0
				With mParInf
					If cli.Bint(0) = 0 Then
						mParSup.Rse = elFin.Rse
						mParInf.Rse = elFin.Rse
					Else
						mParSup.Rse = elFin.RsiV
						mParInf.Rse = elFin.RsiV
					End If
				End With

			Case 1
				If cli.Bint(1) = 0 Then
					mParSup.Rsi = elFin.Rse
					mParInf.Rsi = elFin.Rse
				Else
					mParSup.Rsi = elFin.RsiV
					mParInf.Rsi = elFin.RsiV
				End If
		End Select
		mParSup.CalcU()
		mParInf.CalcU()
	End Sub
	Protected Overrides Sub CalcDelta()
		Dim ix, nx As Integer
		Dim iy As Integer
		' Counts are reset first so that a layer or column which now has zero thickness keeps no
		' division count from an earlier layout.
		For iy = 0 To mParInf.materiali.Count - 1
			mParInf.materiali(iy).nX = 0
			mParInf.materiali(iy).nY = 0
		Next
		For ix = 0 To nodo.mat.GetLength(0) - 1
			' Stops one short of the last column slot of nodo.mat, so that slot is not reset here.
			For iy = 0 To nodo.mat.GetLength(1) - 2
				nodo.mat(ix, iy).nX = 0
				nodo.mat(ix, iy).nY = 0
			Next
		Next
		Dim ii As New Integer
		For ii = 0 To nodo.N + nodo.Nadd - 1
			If nodo.mat(0, ii).Spess > 0 Then
				' The divisions are proportional to the width relative to mParInf.Spess. For
				' example, mNfix 10, width 0.1 and Spess 0.3 give Round(3.33) = 3 divisions with
				' deltaX about 0.0333. Math.Round rounds halves to even, so 2.5 becomes 2.
				nx = Round(mNfix * nodo.mat(0, ii).Spess / mParInf.Spess)
				' At least two divisions per non-empty column, however narrow it is.
				If nx < 2 Then nx = 2
				nodo.mat(0, ii).nX = nx
				nodo.mat(0, ii).deltaX = nodo.mat(0, ii).Spess / nx
			Else
				' A zero-width column gets 0 divisions, so it adds nothing to the later sums of
				' nX.
				nodo.mat(0, ii).nX = 0
			End If
		Next
		' The two wall strips always get the fixed mNfix horizontal divisions, whatever their
		' material.
		mParInf.materiali(0).nX = mNfix
		For iy = 0 To mParInf.materiali.Count - 1
			If mParInf.materiali(iy).Spess > 0 Then
				' Layers use the same proportion. For example, mNfix 10 and one layer equal to the
				' whole 0.3 thickness give 10 rows of 0.03.
				nx = Round(mNfix * mParInf.materiali(iy).Spess / mParInf.Spess)
				If nx < 2 Then nx = 2
				mParInf.materiali(iy).nY = nx
				mParInf.materiali(iy).deltaY = mParInf.materiali(iy).Spess / nx
			Else
				mParInf.materiali(iy).nY = 0
			End If
		Next
		mParSup.materiali(0).nX = mNfix
	End Sub
	''' <summary>
	''' Returns True unless a cell with Lambda &gt; 0 lies on the searched side. For bStrutt 0
	''' (mParInf) or 2 (mParSup), bDir -1 searches the rows after index and any other bDir searches
	''' the rows before it. For bStrutt 1, bDir is a row and index a middle column, and the result
	''' is True when the nearest non-zero-width neighbour on either side has Lambda 0.
	''' </summary>
	Public Overrides Function Best(ByVal bStrutt As Byte, ByVal bDir As Integer, ByVal index As Integer) As Boolean
		Dim res As Boolean = True
		Select Case bStrutt
			Case 0
				If bDir = -1 Then
					For ii As Integer = mParInf.materiali.Count - 1 To index + 1 Step -1
						If mParInf.materiali(ii).Lambda > 0 Then
							res = False
							Exit For
						End If
					Next
				Else
					For ii As Integer = 0 To index - 1
						If mParInf.materiali(ii).Lambda > 0 Then
							res = False
							Exit For
						End If
					Next
				End If
			Case 2
				If bDir = -1 Then
					' The bound comes from mParInf's count. This works because rows are inserted
					' and removed in both lists together.
					For ii As Integer = mParInf.materiali.Count - 1 To index + 1 Step -1
						If mParSup.materiali(ii).Lambda > 0 Then
							res = False
							Exit For
						End If
					Next
				Else
					For ii As Integer = 0 To index - 1
						If mParSup.materiali(ii).Lambda > 0 Then
							res = False
							Exit For
						End If
					Next
				End If
			Case 1
				Dim jj As Integer
				' Walks left past zero-width columns to find the real neighbour; reaching -1 means
				' the neighbour is the mParInf strip.
				Dim ii As Integer = index - 1
				Do While ii >= 0
					If nodo.mat(0, ii).Spess <> 0 Then Exit Do
					ii -= 1
				Loop
				res = False
				If ii = -1 Then
					If mParInf.materiali(bDir).Lambda = 0 Then res = True
				ElseIf nodo.mat(bDir, ii).Lambda = 0 Then
					res = True
				End If
				If Not res Then
					' Only checked when the left neighbour is filled. It walks right the same way,
					' and reaching nodo.Nadd means the neighbour is the mParSup strip.
					jj = index + 1
					Do While jj < nodo.Nadd
						If nodo.mat(0, jj).Spess <> 0 Then Exit Do
						jj += 1
					Loop
					If jj = nodo.Nadd Then
						If mParSup.materiali(bDir).Lambda = 0 Then res = True
					ElseIf nodo.mat(bDir, jj).Lambda = 0 Then
						res = True
					End If
				End If
		End Select
		Return res
	End Function
	Public Overrides Sub CalcSpess()
		' Totals are recomputed before SpessMat reads the two lists.
		mParInf.CalcTot()
		mParSup.CalcTot()
		mSpessParInf = SpessMat(mParInf)
		mSpessParSup = SpessMat(mParSup)
	End Sub
	Protected Overrides Sub DefDeltaElFin()
		' deltaX is 1-based. Column spacings are written from index mNfix+1 on, in the order of
		' the columns, each column repeating its deltaX nX times.
		elFin.MeshGeom(5, mNfix, mParInf.Lungh, elFin.deltaX, 0, True)
		Dim i0, j0, i1 As Integer
		i0 = mNfix
		For ii As Integer = 0 To nodo.Nadd - 1
			j0 = i0 + 1
			i0 += nodo.mat(0, ii).nX
			For i1 = j0 To i0
				elFin.deltaX(i1) = nodo.mat(0, ii).deltaX
			Next
		Next
		' The offset N(0)+N(1)+N(2)-mNfix depends on Ridim having filled elFin.N beforehand.
		elFin.MeshGeom(5, mNfix, mParInf.Lungh, elFin.deltaX, elFin.N(0) + elFin.N(1) + elFin.N(2) - mNfix, False)
		i0 = 0
		' deltaY is filled from the last layer down to layer 0. Ridim and DefLambda scan the
		' layers in the same order.
		For io As Integer = mParInf.materiali.Count - 1 To 0 Step -1
			j0 = i0 + 1
			i0 += mParInf.materiali(io).nY
			For i1 = j0 To i0
				elFin.deltaY(i1) = mParInf.materiali(io).deltaY
			Next
		Next
	End Sub
	Protected Overrides Sub DefLambda()
		' i starts at 0, so the first cell written is index 1, matching the 1-based delta arrays.
		Dim i, j, i0, j0 As Integer
		i0 = 0
		For io As Integer = mParInf.materiali.Count - 1 To 0 Step -1
			j0 = i0 + 1
			i0 += mParInf.materiali(io).nY
			For i1 As Integer = j0 To i0
				j = 0
				' An empty strip writes nothing and uses up no index. elFin.lambda therefore holds
				' only the filled cells, packed row by row from left to right.
				If mParInf.materiali(io).Lambda > 0.0 Then
					Dim j1 As Integer = j + 1
					j += mNfix
					For jj As Integer = j1 To j
						i += 1
						elFin.lambda(i) = mParInf.materiali(io).Lambda
						' mu1 stores the reciprocal of Mu. A Mu of 0 yields infinity under Double
						' division, not an exception.
						elFin.mu1(i) = 1 / mParInf.materiali(io).Mu
					Next
				End If
				For io2 As Integer = 0 To nodo.Nadd - 1
					' The material comes from layer io, but the number of cells comes from the
					' row-0 nX of that column.
					If nodo.mat(io, io2).Lambda > 0.0 Then
						Dim j1 As Integer = j + 1
						j += nodo.mat(0, io2).nX
						For jj As Integer = j1 To j
							i += 1
							elFin.lambda(i) = nodo.mat(io, io2).Lambda
							elFin.mu1(i) = 1 / nodo.mat(io, io2).Mu
						Next
					End If
				Next

				If mParSup.materiali(io).Lambda > 0.0 Then
					Dim j1 As Integer = j + 1
					j += mNfix
					For jj As Integer = j1 To j
						i += 1
						elFin.lambda(i) = mParSup.materiali(io).Lambda
						elFin.mu1(i) = 1 / mParSup.materiali(io).Mu
					Next
				End If
			Next
		Next
	End Sub

	''' <summary>
	''' Returns {height, length}. For example, the Tipo 2 columns 0.1, 0.3 and 0.1 give a length of
	''' 2*Lungh + 0.5. CalcSpess runs first so that mParInf.Spess is current.
	''' </summary>
	Public Overrides Function DimPonte() As Double()
		CalcSpess()
		Dim Hi, Lu As Double
		Hi = mParInf.Spess
		Lu = 2.0 * mParInf.Lungh
		For ii As Integer = 0 To nodo.N + nodo.Nadd + nodo.Nadd1 - 1
			Lu += nodo.mat(0, ii).Spess
		Next
		Return {Hi, Lu}
	End Function
#End Region

#Region "Edit"
	Public Overrides Sub DivStrato(ByVal indOrizz As Integer, ByVal indVert As Integer)
		Dim mtr As ClsMateriale
		Dim ii As Integer
		' Clicking a wall column splits a layer into two halves in both lists. Clicking a middle
		' column splits that column instead.
		If indOrizz = 0 Or indOrizz = nodo.Nadd + 1 Then
			mtr = mParInf.materiali(indVert).Clone
			mtr.Spess = 0.5 * mtr.Spess
			mParInf.materiali(indVert).Spess = mtr.Spess
			mParInf.materiali.Insert(indVert + 1, mtr)
			mtr = mParSup.materiali(indVert).Clone
			mtr.Spess = 0.5 * mtr.Spess
			mParSup.materiali(indVert).Spess = mtr.Spess
			mParSup.materiali.Insert(indVert + 1, mtr)
			nodo.M = mParInf.materiali.Count
			' Rows are shifted from the bottom up so that none is overwritten before it is copied.
			' The new row indVert+1 ends up as a copy of row indVert's middle cells.
			For jj As Integer = mParInf.materiali.Count - 1 To indVert + 1 Step -1
				For ii = 0 To nodo.Nadd - 1
					nodo.mat(jj, ii) = nodo.mat(jj - 1, ii).Clone
				Next
			Next
		Else
			With nodo
				.Nadd += 1
				' The width is halved before the shift, so the original column and its clone each
				' carry half. For example, 0.3 becomes two columns of 0.15.
				.mat(0, indOrizz - 1).Spess = 0.5 * .mat(0, indOrizz - 1).Spess
				For ii = .Nadd - 1 To indOrizz Step -1
					For jj As Integer = 0 To .M - 1
						.mat(jj, ii) = .mat(jj, ii - 1).Clone
					Next
				Next
			End With
		End If
	End Sub
	''' <summary>
	''' Every branch asks for confirmation first and returns unchanged on No. In a wall column, a
	''' layer at the edge of the filled region is either cleared or, if already empty, removed. An
	''' interior layer is always removed as a whole row.
	''' </summary>
	Public Overrides Sub ElimStrato(ByVal indOrizz As Integer, ByVal indVert As Integer)
		Select Case indOrizz
			Case 0
				' The only layer cannot be removed, so it is cleared through Annulla instead.
				If mParInf.materiali.Count = 1 Then
					If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
					mParInf.materiali(0).Annulla()

				Else
					If Best(0, 1, indVert) Or Best(0, -1, indVert) Then
						If mParInf.materiali(indVert).Lambda = 0 Then
							If MessageBox.Show("Eliminare l'intera riga?", "Elimina", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
							EliminaRiga(indVert)
						Else
							If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
							mParInf.materiali(indVert).Annulla()
						End If
					Else
						If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
						EliminaRiga(indVert)
					End If
				End If
			Case nodo.Nadd + 1
				If mParSup.materiali.Count = 1 Then
					If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
					mParSup.materiali(0).Annulla()
				Else
					If Best(2, 1, indVert) Or Best(2, -1, indVert) Then
						If mParSup.materiali(indVert).Lambda = 0 Then
							If MessageBox.Show("Eliminare l'intera riga?", "Elimina", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
							EliminaRiga(indVert)
						Else
							If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
							mParSup.materiali(indVert).Annulla()
						End If
					Else
						If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
						EliminaRiga(indVert)
					End If
				End If

			Case Else
				' A middle cell next to an empty neighbour is cleared, or its column removed if
				' the cell is already empty. Any other middle cell removes the whole column.
				If Best(1, indVert, indOrizz - 1) Then
					If nodo.mat(indVert, indOrizz - 1).Lambda = 0 Then
						If MessageBox.Show("Eliminare l'intera colonna?", "Elimina" _
															, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
						EliminaColonna(indOrizz - 1)

					Else
						If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina" _
															, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
						nodo.mat(indVert, indOrizz - 1).Annulla()
					End If
				Else
					If MessageBox.Show("Eliminare l'intera colonna?", "Elimina" _
														, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
					EliminaColonna(indOrizz - 1)
				End If

		End Select
	End Sub
	''' <summary>
	''' Shifts later columns one place left in every row and decrements Nadd. The removed column's
	''' width leaves the total length.
	''' </summary>
	Private Sub EliminaColonna(ByVal Index As Integer)
		Dim ii, jj As Integer
		For ii = 0 To nodo.M - 1
			For jj = Index + 1 To nodo.Nadd - 1
				nodo.mat(ii, jj - 1) = nodo.mat(ii, jj).Clone
			Next
		Next
		nodo.Nadd -= 1
	End Sub

	''' <summary>
	''' Removes the layer from both lists and moves later nodo.mat rows up one place.
	''' </summary>
	Private Sub EliminaRiga(ByVal Index As Integer)
		Dim rowSpess As Double
		mParInf.materiali.RemoveAt(Index)
		mParSup.materiali.RemoveAt(Index)
		For jj As Integer = Index + 1 To nodo.M - 1
			For ii As Integer = 0 To nodo.Nadd - 1
				' Row 0 holds the column widths. When row 1 moves into row 0, the widths already
				' in row 0 are kept.
				If jj = 1 Then
					rowSpess = nodo.mat(jj - 1, ii).Spess
					nodo.mat(jj - 1, ii) = nodo.mat(jj, ii).Clone
					nodo.mat(jj - 1, ii).Spess = rowSpess
				Else
					nodo.mat(jj - 1, ii) = nodo.mat(jj, ii).Clone
				End If
			Next
		Next
		nodo.M = mParInf.materiali.Count
	End Sub
	''' <summary>
	''' Always returns a copy, so edits to it do not reach the grid. A row outside the list yields a
	''' new blank material. The column index is used as given.
	''' </summary>
	Protected Overrides Function GetMat(ByVal indX As Integer, ByVal indY As Integer) As ClsMateriale
		Dim mtr As New ClsMateriale
		If indY >= 0 And indY < mParInf.materiali.Count Then
			Select Case indX
				Case 0
					mtr = mParInf.materiali(indY).Clone

				Case nodo.Nadd + 1
					mtr = mParSup.materiali(indY).Clone


				Case Else
					mtr = nodo.mat(indY, indX - 1).Clone
			End Select
		End If
		Return mtr
	End Function
	''' <summary>
	''' Splits the mesh into bands. M(0..2) are vertical bands scanned from the last layer down, in
	''' deltaY order: leading layers with an empty wall strip, then layers with both strips filled,
	''' then the rest. N(0..2) and N(3..5) split the mesh columns of the last layer and of layer 0
	''' into empty, filled and empty runs.
	''' </summary>
	Protected Overrides Sub Ridim()
		elFin.N = New Integer(5) {}
		elFin.M = New Integer(2) {}
		elFin.M(0) = 0
		elFin.M(1) = 0
		elFin.M(2) = 0
		Dim ii As Integer = mParInf.materiali.Count - 1
		' The first band follows whichever wall strip is empty in the last layer. If neither is
		' empty, M(0) stays 0.
		If mParInf.materiali(ii).Lambda = 0 Then
			While mParInf.materiali(ii).Lambda = 0
				elFin.M(0) += mParInf.materiali(ii).nY
				ii -= 1
				If ii < 0 Then Exit While
			End While
		Else
			If mParSup.materiali(ii).Lambda = 0 Then
				While mParSup.materiali(ii).Lambda = 0
					elFin.M(0) += mParInf.materiali(ii).nY
					ii -= 1
					If ii < 0 Then Exit While
				End While
			End If
		End If
		If ii >= 0 Then
			While mParInf.materiali(ii).Lambda > 0 And mParSup.materiali(ii).Lambda > 0
				elFin.M(1) += mParInf.materiali(ii).nY
				ii -= 1
				If ii < 0 Then Exit While
			End While
		End If
		If ii >= 0 Then
			While mParInf.materiali(ii).Lambda = 0 Or mParSup.materiali(ii).Lambda = 0
				elFin.M(2) += mParInf.materiali(ii).nY
				ii -= 1
				If ii < 0 Then Exit While
			End While
		End If
		elFin.N(0) = 0
		elFin.N(1) = 0
		elFin.N(2) = 0
		elFin.N(3) = 0
		elFin.N(4) = 0
		elFin.N(5) = 0
		' Without a first band, the columns split as mNfix, all middle divisions, mNfix.
		If elFin.M(0) = 0 Then
			elFin.N(0) = mNfix
			elFin.N(2) = mNfix
			For ii = 0 To nodo.N + nodo.Nadd - 1
				elFin.N(1) += nodo.mat(0, ii).nX
			Next
		Else
			Dim jj As Integer = 0
			If mParInf.materiali(mParInf.materiali.Count - 1).Lambda = 0 Then
				elFin.N(0) = mNfix
				' Zero-width columns join whatever run is current, adding their nX of 0. For
				' example, an empty mParInf strip followed by filled columns gives N(0) = mNfix
				' and N(1) = the sum of their nX.
				While nodo.mat(mParInf.materiali.Count - 1, jj).Lambda = 0 Or nodo.mat(0, jj).Spess = 0
					elFin.N(0) += nodo.mat(0, jj).nX
					jj += 1
					If jj = nodo.N + nodo.Nadd Then Exit While
				End While
				If jj < nodo.N + nodo.Nadd Then
					While nodo.mat(mParInf.materiali.Count - 1, jj).Lambda > 0 Or nodo.mat(0, jj).Spess = 0
						elFin.N(1) += nodo.mat(0, jj).nX
						jj += 1
						If jj = nodo.N + nodo.Nadd Then Exit While
					End While
				End If
			Else
				elFin.N(1) = mNfix
				While nodo.mat(mParInf.materiali.Count - 1, jj).Lambda > 0 Or nodo.mat(0, jj).Spess = 0
					elFin.N(1) += nodo.mat(0, jj).nX
					jj += 1
					If jj = nodo.N + nodo.Nadd Then Exit While
				End While
			End If
			If jj < nodo.N + nodo.Nadd Then
				While nodo.mat(mParInf.materiali.Count - 1, jj).Lambda = 0 Or nodo.mat(0, jj).Spess = 0
					elFin.N(2) += nodo.mat(0, jj).nX
					jj += 1
					If jj = nodo.N + nodo.Nadd Then Exit While
				End While
			End If
			' The mParSup strip's mNfix divisions join the final empty run or the filled run,
			' depending on its Lambda.
			If mParSup.materiali(mParInf.materiali.Count - 1).Lambda = 0 Then
				elFin.N(2) += mNfix
			Else
				elFin.N(1) += mNfix
			End If

		End If
		If elFin.M(2) = 0 Then
			elFin.N(3) = mNfix
			elFin.N(5) = mNfix
			For ii = 0 To nodo.N + nodo.Nadd - 1
				elFin.N(4) += nodo.mat(0, ii).nX
			Next
		Else
			Dim kk As Integer = 0
			' Same split as above, but along layer 0 instead of the last layer.
			If (mParInf.materiali(0).Lambda = 0) Then
				elFin.N(3) = mNfix
				While nodo.mat(0, kk).Lambda = 0 Or nodo.mat(0, kk).Spess = 0
					elFin.N(3) += nodo.mat(0, kk).nX
					kk += 1
					If kk = nodo.N + nodo.Nadd Then Exit While
				End While
				If kk < nodo.N + nodo.Nadd Then
					While nodo.mat(0, kk).Lambda > 0 Or nodo.mat(0, kk).Spess = 0
						elFin.N(4) += nodo.mat(0, kk).nX
						kk += 1
						If kk = nodo.N + nodo.Nadd Then Exit While
					End While
				End If
			Else
				elFin.N(4) = mNfix
				While nodo.mat(0, kk).Lambda > 0 Or nodo.mat(0, kk).Spess = 0
					elFin.N(4) += nodo.mat(0, kk).nX
					kk += 1
					If kk = nodo.N + nodo.Nadd Then Exit While
				End While
			End If
			If kk < nodo.N + nodo.Nadd Then
				While nodo.mat(0, kk).Lambda = 0 Or nodo.mat(0, kk).Spess = 0
					elFin.N(5) += nodo.mat(0, kk).nX
					kk += 1
					If kk = nodo.N + nodo.Nadd Then Exit While
				End While
			End If
			If mParSup.materiali(0).Lambda = 0 Then
				elFin.N(5) += mNfix
			Else
				elFin.N(4) += mNfix
			End If
		End If
		elFin.Ridim()
	End Sub
	''' <summary>
	''' Replaces a cell with a copy of mtr but keeps the cell's existing Spess, so thickness and
	''' width never change through this call. Totals are refreshed afterwards.
	''' </summary>
	Protected Overrides Sub SetMat(ByVal indX As Integer, ByVal indY As Integer, ByRef mtr As ClsMateriale)
		If indX >= 0 And indY >= 0 Then
			Dim spess As Double
			Select Case indX
				Case 0
					spess = mParInf.materiali(indY).Spess
					mParInf.materiali(indY) = mtr.Clone
					mParInf.materiali(indY).Spess = spess
				Case nodo.Nadd + 1
					' The kept thickness is read from the mParInf layer with the same index.
					spess = mParInf.materiali(indY).Spess
					mParSup.materiali(indY) = mtr.Clone
					mParSup.materiali(indY).Spess = spess
				Case Else
					spess = nodo.mat(indY, indX - 1).Spess
					nodo.mat(indY, indX - 1) = mtr.Clone
					nodo.mat(indY, indX - 1).Spess = spess
			End Select
			Me.CalcSpess()
		End If
	End Sub
	''' <summary>
	''' res(0) = 0 when both cli.Temper values are equal, and 1 when there are no layers. Otherwise
	''' res(0) stays -1 and res(1), res(2) give the column and layer of the first cell that fails
	''' the checks. All three remain -1 when every check passes.
	''' </summary>
	Public Overrides Function ValidaMat() As Integer()
		' on return : {tipo, Colonna, Riga                            }

		Dim res(2) As Integer
		res(0) = -1
		res(1) = -1
		res(2) = -1
		Dim iRie As Integer
		Dim inf, sup As Byte
		Dim trovato As Byte
		Dim iCol As Integer
		If cli.Temper(0) = cli.Temper(1) Then
			res(0) = 0
			Return res
		End If
		If mParInf.materiali.Count = 0 Then
			res(0) = 1
			Return res
		End If


		For iRie = 0 To mParInf.materiali.Count - 1
			If mParInf.materiali(iRie).Spess > 0 Then
				If mParInf.materiali(iRie).Lambda = 0 Then
					' An empty wall cell with filled layers on both sides is an enclosed gap and
					' is reported.
					If Not Best(0, 1, iRie) Then
						If Not Best(0, -1, iRie) Then
							res(1) = 0
							res(2) = iRie
							Return res
						End If
					End If
				End If
				If mParSup.materiali(iRie).Lambda = 0 Then
					If Not Best(2, 1, iRie) Then
						If Not Best(2, -1, iRie) Then
							res(1) = nodo.Nadd + 1
							res(2) = iRie
							Return res
						End If
					End If
				End If
				' When both wall cells are empty, an empty column lying between two filled columns
				' is reported. A layer with no filled column at all reports column 3.
				If mParInf.materiali(iRie).Lambda = 0 And mParSup.materiali(iRie).Lambda = 0 Then
					trovato = 0
					For iCol = 0 To nodo.Nadd - 1
						If nodo.mat(0, iCol).Spess > 0 Then
							If nodo.mat(iRie, iCol).Lambda > 0 Then
								trovato = 1
								For jCol As Integer = iCol + 1 To nodo.Nadd - 1
									If nodo.mat(0, jCol).Spess > 0 Then
										If nodo.mat(iRie, jCol).Lambda = 0 Then
											For kCol As Integer = jCol + 1 To nodo.Nadd - 1
												If nodo.mat(0, kCol).Spess > 0 Then
													If nodo.mat(iRie, kCol).Lambda > 0 Then
														res(1) = jCol + 1
														res(2) = iRie
														Return res
													End If
												End If
											Next
										End If
									End If
								Next
							End If
						End If
					Next
					If trovato = 0 Then
						res(1) = 3
						res(2) = iRie
						Return res
					End If
					' sup and inf are set here and never reset, so they affect the checks on every
					' later layer.
					If Best(0, 1, iRie) Then
						sup = 1
					Else
						inf = 1
					End If
				End If
				' When both walls are filled, the first empty non-zero-width column is reported.
				If mParInf.materiali(iRie).Lambda > 0 And mParSup.materiali(iRie).Lambda > 0 Then
					'forare gli isolanti
					' trovo la prima colonna dove è nullo
					For iCol = 0 To nodo.Nadd - 1
						If nodo.mat(0, iCol).Spess > 0 Then
							If nodo.mat(iRie, iCol).Lambda = 0 Then
								res(1) = iCol + 1
								res(2) = iRie
								Return res
							End If
						End If
					Next
				End If
				If mParInf.materiali(iRie).Lambda = 0 And mParSup.materiali(iRie).Lambda > 0 Then
					' And binds tighter than Or, so this reads (edge upward and sup) or (edge
					' downward and inf).
					If Best(0, 1, iRie) And sup = 1 Or Best(0, -1, iRie) And inf = 1 Then
						res(1) = 0
						res(2) = iRie
						Return res
					Else
						' Otherwise the first empty column to the right of a filled one is
						' reported.
						For icol = 0 To nodo.Nadd - 1
							If nodo.mat(0, icol).Spess > 0 Then
								If nodo.mat(iRie, icol).Lambda > 0 Then
									For jcol As Integer = icol + 1 To nodo.Nadd - 1
										If nodo.mat(0, jcol).Spess > 0 Then
											If nodo.mat(iRie, jcol).Lambda = 0 Then
												res(1) = jcol + 1
												res(2) = iRie
												Return res
											End If
										End If
									Next

								End If
							End If
						Next
					End If
				End If
				If mParSup.materiali(iRie).Lambda = 0 And mParInf.materiali(iRie).Lambda > 0 Then
					If Best(2, 1, iRie) And sup = 1 Or Best(2, -1, iRie) And inf = 1 Then
						res(1) = nodo.Nadd + 1
						res(2) = iRie
						Return res
					Else
						' The mirror case scans right to left, reporting the first empty column
						' found left of a filled one.
						For icol = nodo.Nadd - 1 To 1 Step -1
							If nodo.mat(0, icol).Spess > 0 Then
								If nodo.mat(iRie, icol).Lambda > 0 Then
									For jcol As Integer = icol - 1 To 0 Step -1
										If nodo.mat(0, jcol).Spess > 0 Then
											If nodo.mat(iRie, jcol).Lambda = 0 Then
												res(1) = jcol + 1
												res(2) = iRie
												Return res
											End If
										End If
									Next
								End If
							End If
						Next
					End If
				End If
			End If
		Next


		' a questo punto ho linee tutte uguali
		' se non ho isolante sulla 0 occorre eliminare in verticale

		If mParInf.materiali(0).Lambda = 0 And mParSup.materiali(0).Lambda = 0 Then
			' When layer 0 is empty on both sides, the first later layer with exactly one empty
			' wall strip is reported. The scan stops at the first fully filled layer.
			For iRie = 1 To mParInf.materiali.Count - 1
				If mParInf.materiali(iRie).Spess > 0 Then
					If mParInf.materiali(iRie).Lambda = 0 And mParSup.materiali(iRie).Lambda > 0 Then
						res(1) = 0
						res(2) = iRie
						Return res
					ElseIf mParInf.materiali(iRie).Lambda > 0 And mParSup.materiali(iRie).Lambda = 0 Then
						res(1) = nodo.N + nodo.Nadd + 1
						res(2) = iRie
						Return res
					ElseIf mParInf.materiali(iRie).Lambda > 0 And mParSup.materiali(iRie).Lambda > 0 Then
						Exit For
					End If
				End If
			Next
		End If
		If mParInf.materiali(mParInf.materiali.Count - 1).Lambda = 0 And mParSup.materiali(mParInf.materiali.Count - 1).Lambda = 0 Then
			' Same search from the last layer backwards.
			For iRie = mParInf.materiali.Count - 2 To 0 Step -1
				If mParInf.materiali(iRie).Spess > 0 Then
					If mParInf.materiali(iRie).Lambda = 0 And mParSup.materiali(iRie).Lambda > 0 Then
						res(1) = 0
						res(2) = iRie
						Return res
					ElseIf mParInf.materiali(iRie).Lambda > 0 And mParSup.materiali(iRie).Lambda = 0 Then
						res(1) = nodo.Nadd + 1
						res(2) = iRie
						Return res
					ElseIf mParInf.materiali(iRie).Lambda > 0 And mParSup.materiali(iRie).Lambda > 0 Then
						Exit For
					End If
				End If
			Next
		End If
		Return res


	End Function

#End Region
	''' <summary>
	''' Starts with one layer of 0.3 in each list. Tipo chooses the middle columns: one of 0.3,
	''' three of 0.1, 0.3 and 0.1, or one of 0.1.
	''' </summary>
	Public Sub New(ByVal ti As Integer)
		MyBase.New("P", ti)
		elFin = New ClsElFinP
		nodo.N = 0
		nodo.M = 1
		nodo.Nadd = 1
		' Any other Tipo leaves the single column's width as the base class set it.
		Select Case Tipo
			Case 1
				nodo.mat(0, 0).Spess = 0.3
			Case 2
				nodo.Nadd = 3
				nodo.mat(0, 0).Spess = 0.1
				nodo.mat(0, 1).Spess = 0.3
				nodo.mat(0, 2).Spess = 0.1
			Case 3
				nodo.mat(0, 0).Spess = 0.1
		End Select
		Dim mtr As New ClsMateriale
		mtr.Spess = 0.3
		mParInf.materiali.Add(mtr)
		mtr = New ClsMateriale
		mtr.Spess = 0.3
		mParSup.materiali.Add(mtr)
		mSolDx.Spess = 1.0
	End Sub

End Class
