' Shows a read-only breakdown of the psi values stored for one thermal bridge of the current
' project, picked by the shared index IDpon, in a four-row grid plus three summary labels. The
' constructor creates the rows once, and the Load/Activated handler fills them from the bridge's
' FlInt1, FlInt2, FlEst1 and FlEst2 records. Row labels are chosen from the bridge's Cat and its
' cli.Bint values, so they can change between activations while the data rows stay in a fixed
' order.
Imports it.zenvozo.base

Public Class FrmCalcPsi

	Sub New()

		' Chiamata richiesta dalla finestra di progettazione.
		InitializeComponent()

		' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
		ZenvozoForm.ColForm(Me, My.Resources.iris, applCol)
		' The grid gets exactly four rows here, once per form instance; every later Rows(0) to
		' Rows(3) access depends on them existing.
		GrdPsi.Rows.Add(4)
	End Sub

	Private Sub FrmCalcPsi_Load(sender As Object, e As EventArgs) Handles MyBase.Load

	End Sub

	''' <summary>
	''' This runs on Load (Mono raises no Activated for a dialog) and every time the form regains
	''' focus, so every header, cell and label is rewritten on each call rather than added to.
	''' </summary>
	Private Sub FrmCalcPsi_Activated(sender As Object, e As EventArgs) Handles MyBase.Load, MyBase.Activated

		' IDpon is treated as 1-based: zero or negative means no bridge is selected, and the grid
		' keeps whatever it showed before.
		If IDpon <= 0 Then Exit Sub

		Dim p As ClsPonte = prog.ponti(IDpon - 1)
		' These defaults are written before the Select so that any category not listed below, and
		' any "A" bridge whose Bint values match none of its branches, still gets a full set of
		' headers instead of labels left from an earlier bridge.
		GrdPsi.Rows(0).HeaderCell.Value = "Psi interno struttura 1"
		GrdPsi.Rows(1).HeaderCell.Value = "Psi interno struttura 2"
		GrdPsi.Rows(2).HeaderCell.Value = "Psi esterno struttura 1"
		GrdPsi.Rows(3).HeaderCell.Value = "Psi esterno struttura 2"
		' Rows 1 and 3 are made visible again on every call; nothing below hides them.
		GrdPsi.Rows(1).Visible = True
		GrdPsi.Rows(3).Visible = True
		Select Case p.Cat
			Case "B", "IF", "SF", "NF", "BW1", "BW2", "IW"
				' Example: Bint = {0, 1, 1} matches the first test because Bint(1) = Bint(2), so
				' the rows are labelled structures 1 and 3. Bint = {0, 2, 0} fails it and matches
				' the next branch, giving structures 1 and 2.
				If p.cli.Bint(1) = p.cli.Bint(2) Or
				  (p.cli.Bint(0) = 2 And p.cli.Bint(1) < 2 And p.cli.Bint(2) < 2) Then
					GrdPsi.Rows(0).HeaderCell.Value = "Psi interno struttura 1"
					GrdPsi.Rows(1).HeaderCell.Value = "Psi interno struttura 3"
					GrdPsi.Rows(2).HeaderCell.Value = "Psi esterno struttura 1"
					GrdPsi.Rows(3).HeaderCell.Value = "Psi esterno struttura 3"
				ElseIf (p.cli.Bint(0) < 2 And p.cli.Bint(1) = 2 And p.cli.Bint(2) < 2) _
					Or (p.cli.Bint(0) = 2 And p.cli.Bint(1) < 2 And p.cli.Bint(2) = 2) Then
					GrdPsi.Rows(0).HeaderCell.Value = "Psi interno struttura 1"
					GrdPsi.Rows(1).HeaderCell.Value = "Psi interno struttura 2"
					GrdPsi.Rows(2).HeaderCell.Value = "Psi esterno struttura 1"
					GrdPsi.Rows(3).HeaderCell.Value = "Psi esterno struttura 2"

				ElseIf (p.cli.Bint(0) < 12 And p.cli.Bint(1) = 12 And p.cli.Bint(2) < 12) _
				Or (p.cli.Bint(0) = 12 And p.cli.Bint(1) < 12 And p.cli.Bint(2) = 12) Then
					GrdPsi.Rows(0).HeaderCell.Value = "Psi interno struttura 1"
					GrdPsi.Rows(1).HeaderCell.Value = "Psi interno struttura 2"
					GrdPsi.Rows(2).HeaderCell.Value = "Psi esterno struttura 1"
					GrdPsi.Rows(3).HeaderCell.Value = "Psi esterno struttura 2"
				Else
					GrdPsi.Rows(0).HeaderCell.Value = "Psi interno struttura 2"
					GrdPsi.Rows(1).HeaderCell.Value = "Psi interno struttura 3"
					GrdPsi.Rows(2).HeaderCell.Value = "Psi esterno struttura 2"
					GrdPsi.Rows(3).HeaderCell.Value = "Psi esterno struttura 3"
				End If
			Case "T"
				' Unlike the group above, the "T" test compares Bint(0) with Bint(1), not Bint(1)
				' with Bint(2).
				If p.cli.Bint(0) = p.cli.Bint(1) Then

					GrdPsi.Rows(0).HeaderCell.Value = "Psi interno struttura 1"
					GrdPsi.Rows(1).HeaderCell.Value = "Psi interno struttura 3"
					GrdPsi.Rows(2).HeaderCell.Value = "Psi esterno struttura 1"
					GrdPsi.Rows(3).HeaderCell.Value = "Psi esterno struttura 3"
				ElseIf (p.cli.Bint(0) = 2 And p.cli.Bint(1) < 2 And p.cli.Bint(2) < 2) _
				   Or (p.cli.Bint(0) < 2 And p.cli.Bint(1) = 2 And p.cli.Bint(2) = 2) Then
					GrdPsi.Rows(0).HeaderCell.Value = "Psi interno struttura 1"
					GrdPsi.Rows(1).HeaderCell.Value = "Psi interno struttura 2"
					GrdPsi.Rows(2).HeaderCell.Value = "Psi esterno struttura 1"
					GrdPsi.Rows(3).HeaderCell.Value = "Psi esterno struttura 2"
				Else
					GrdPsi.Rows(0).HeaderCell.Value = "Psi interno struttura 2"
					GrdPsi.Rows(1).HeaderCell.Value = "Psi interno struttura 3"
					GrdPsi.Rows(2).HeaderCell.Value = "Psi esterno struttura 2"
					GrdPsi.Rows(3).HeaderCell.Value = "Psi esterno struttura 3"
				End If
			Case "A"
				' Checked in order; the first pattern that matches Bint(0) to Bint(3) decides
				' which two structures the rows name, so reordering these branches changes the
				' labels when several could match.
				If (p.cli.Bint(0) = 2 And p.cli.Bint(1) = 2 And p.cli.Bint(2) < 2 And p.cli.Bint(3) < 2) _
				Or (p.cli.Bint(0) < 2 And p.cli.Bint(1) < 2 And p.cli.Bint(2) = 2 And p.cli.Bint(3) = 2) Then

					GrdPsi.Rows(0).HeaderCell.Value = "Psi interno struttura 1"
					GrdPsi.Rows(1).HeaderCell.Value = "Psi interno struttura 3"
					GrdPsi.Rows(2).HeaderCell.Value = "Psi esterno struttura 1"
					GrdPsi.Rows(3).HeaderCell.Value = "Psi esterno struttura 3"
				ElseIf (p.cli.Bint(0) = 2 And p.cli.Bint(3) = 2 And p.cli.Bint(1) < 2 And p.cli.Bint(2) < 2) _
				   Or (p.cli.Bint(0) < 2 And p.cli.Bint(3) < 2 And p.cli.Bint(1) = 2 And p.cli.Bint(2) = 2) Then
					GrdPsi.Rows(0).HeaderCell.Value = "Psi interno struttura 2"
					GrdPsi.Rows(1).HeaderCell.Value = "Psi interno struttura 4"
					GrdPsi.Rows(2).HeaderCell.Value = "Psi esterno struttura 2"
					GrdPsi.Rows(3).HeaderCell.Value = "Psi esterno struttura 4"
				ElseIf (p.cli.Bint(0) = 2 And p.cli.Bint(1) < 2 And p.cli.Bint(2) < 2 And p.cli.Bint(3) < 2) _
				  Or (p.cli.Bint(0) < 2 And p.cli.Bint(1) = 2 And p.cli.Bint(2) = 2 And p.cli.Bint(3) = 2) Then
					GrdPsi.Rows(0).HeaderCell.Value = "Psi interno struttura 1"
					GrdPsi.Rows(1).HeaderCell.Value = "Psi interno struttura 2"
					GrdPsi.Rows(2).HeaderCell.Value = "Psi esterno struttura 1"
					GrdPsi.Rows(3).HeaderCell.Value = "Psi esterno struttura 2"
				ElseIf (p.cli.Bint(0) < 2 And p.cli.Bint(1) = 2 And p.cli.Bint(2) < 2 And p.cli.Bint(3) < 2) _
							Or (p.cli.Bint(0) = 2 And p.cli.Bint(1) < 2 And p.cli.Bint(2) = 2 And p.cli.Bint(3) = 2) Then
					GrdPsi.Rows(0).HeaderCell.Value = "Psi interno struttura 2"
					GrdPsi.Rows(1).HeaderCell.Value = "Psi interno struttura 3"
					GrdPsi.Rows(2).HeaderCell.Value = "Psi esterno struttura 2"
					GrdPsi.Rows(3).HeaderCell.Value = "Psi esterno struttura 3"
				ElseIf (p.cli.Bint(0) < 2 And p.cli.Bint(1) < 2 And p.cli.Bint(2) = 2 And p.cli.Bint(3) < 2) _
				Or (p.cli.Bint(0) = 2 And p.cli.Bint(1) = 2 And p.cli.Bint(2) < 2 And p.cli.Bint(3) = 2) Then
					GrdPsi.Rows(0).HeaderCell.Value = "Psi interno struttura 3"
					GrdPsi.Rows(1).HeaderCell.Value = "Psi interno struttura 4"
					GrdPsi.Rows(2).HeaderCell.Value = "Psi esterno struttura 3"
					GrdPsi.Rows(3).HeaderCell.Value = "Psi esterno struttura 4"
				ElseIf (p.cli.Bint(0) < 2 And p.cli.Bint(1) < 2 And p.cli.Bint(2) < 2 And p.cli.Bint(3) = 2) _
				Or (p.cli.Bint(0) = 2 And p.cli.Bint(1) = 2 And p.cli.Bint(2) = 2 And p.cli.Bint(3) < 2) Then
					GrdPsi.Rows(0).HeaderCell.Value = "Psi interno struttura 1"
					GrdPsi.Rows(1).HeaderCell.Value = "Psi interno struttura 4"
					GrdPsi.Rows(2).HeaderCell.Value = "Psi esterno struttura 1"
					GrdPsi.Rows(3).HeaderCell.Value = "Psi esterno struttura 4"
				End If
		End Select
		' Columns 0 to 3 and 6 are filled for every bridge. Column 0 is computed here as Flusso
		' divided by DeltaT rather than read from a stored field.
		With p.FlInt1
			GrdPsi.Rows(0).Cells(0).Value = (.Flusso / .DeltaT).ToString("0.000")
			GrdPsi.Rows(0).Cells(1).Value = .Area.ToString("0.000")
			GrdPsi.Rows(0).Cells(2).Value = .U.ToString("0.000")
			GrdPsi.Rows(0).Cells(3).Value = .Btr.ToString("0.000")
			GrdPsi.Rows(0).Cells(6).Value = .Psi.ToString("0.000")
		End With
		With p.FlInt2
			GrdPsi.Rows(1).Cells(0).Value = (.Flusso / .DeltaT).ToString("0.000")
			GrdPsi.Rows(1).Cells(1).Value = .Area.ToString("0.000")
			GrdPsi.Rows(1).Cells(2).Value = .U.ToString("0.000")
			GrdPsi.Rows(1).Cells(3).Value = .Btr.ToString("0.000")
			GrdPsi.Rows(1).Cells(6).Value = .Psi.ToString("0.000")
		End With
		With p.FlEst1
			GrdPsi.Rows(2).Cells(0).Value = (.Flusso / .DeltaT).ToString("0.000")
			GrdPsi.Rows(2).Cells(1).Value = .Area.ToString("0.000")
			GrdPsi.Rows(2).Cells(2).Value = .U.ToString("0.000")
			GrdPsi.Rows(2).Cells(3).Value = .Btr.ToString("0.000")
			GrdPsi.Rows(2).Cells(6).Value = .Psi.ToString("0.000")
		End With
		With p.FlEst2
			GrdPsi.Rows(3).Cells(0).Value = (.Flusso / .DeltaT).ToString("0.000")
			GrdPsi.Rows(3).Cells(1).Value = .Area.ToString("0.000")
			GrdPsi.Rows(3).Cells(2).Value = .U.ToString("0.000")
			GrdPsi.Rows(3).Cells(3).Value = .Btr.ToString("0.000")
			GrdPsi.Rows(3).Cells(6).Value = .Psi.ToString("0.000")
		End With
		' Only "GF" bridges show columns 4 and 5, and only rows 0 and 2 (FlInt1, FlEst1) get
		' values there; rows 1 and 3 stay blank in those columns.
		If p.Cat = "GF" Then
			With p.FlInt1
				GrdPsi.Rows(0).Cells(4).Value = .AreaGf.ToString("0.000")
				GrdPsi.Rows(0).Cells(5).Value = .Ugf.ToString("0.000")
			End With
			With p.FlEst1
				GrdPsi.Rows(2).Cells(4).Value = .AreaGf.ToString("0.000")
				GrdPsi.Rows(2).Cells(5).Value = .Ugf.ToString("0.000")
			End With
			' Visibility is set in both branches because the same form instance can show a "GF"
			' bridge and then a non-"GF" one.
			GrdPsi.Columns(4).Visible = True
			GrdPsi.Columns(5).Visible = True
		Else
			GrdPsi.Columns(4).Visible = False
			GrdPsi.Columns(5).Visible = False
		End If
		LblFlusso.Text = p.FlussoInt.ToString("0.000")
		' The temperature difference label is taken from FlInt1 only and shown with one decimal,
		' while every other value uses three.
		LblDT.Text = p.FlInt1.DeltaT.ToString("0.0")
		LblL2d.Text = p.L2d.ToString("0.000")

	End Sub

	Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
		' Dispose follows Close, so this instance cannot be shown again; a fresh FrmCalcPsi, with
		' its four rows re-added in New, is needed each time.
		Me.Close()
		Me.Dispose()

	End Sub
End Class
