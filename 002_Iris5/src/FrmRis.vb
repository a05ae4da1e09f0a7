' Shows the results of one ClsPonte, taken from prog.ponti by IDpon, as pictures and grids. These
' are two drawings of the ponte (DisegnaPonteMat), a surface-temperature chart, three colour maps
' (temperature in °C, flux in W/m², relative humidity in %, going by the tooltip units) with
' 25-row legends, and tables of flows, Psi values and surface temperatures. Each activation picks
' a ClsGraf drawer from ponte.Cat and redraws everything, and every later handler reuses that same
' ponte and grafica. Each drawing call is followed by copying grafica.img into one picture box
' before the next call. Scale textboxes write straight into ponte, then trigger a redraw and a
' legend refresh.
Imports it.zenvozo.base

Public Class FrmRis

    ''' <summary>
    ''' The entry of prog.ponti shown by this form; reloaded on every activation and read by every
    ''' handler afterwards.
    ''' </summary>
    Private ponte As ClsPonte
    ''' <summary>
    ''' Drawing object chosen in Activated from ponte.Cat. All drawing goes through it, and each
    ''' handler copies grafica.img into its picture box straight after the drawing call.
    ''' </summary>
    Private grafica As ClsGraf

    ''' <summary>
    ''' Rebuilds the whole form each time it becomes active, so any zoom is dropped. The steps keep
    ''' a set order: grafica first, then the checkboxes, drawings, grids and scale boxes, and the
    ''' button visibility last.
    ''' </summary>
    Private Sub FrmRis_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated

        Dim j As Integer
        ' IDpon is used one-based: IDpon = 1 reads prog.ponti(0).
        ponte = prog.ponti(IDpon - 1)


        ' definisco il tipo di generatore della grafica per la ponte
        Select Case ponte.Cat
            ' Several categories share a drawer: B, IF, NF and SF all use ClsGrafB, and S and P
            ' use ClsGrafP. There is no Case Else, so a Cat not listed leaves grafica as it was
            ' from the previous activation, or Nothing on the first one.
            Case "B", "IF", "NF", "SF"
                grafica = New ClsGrafB(ponte)
            Case "R"
                grafica = New ClsGrafR(ponte)
            Case "C"
                grafica = New ClsGrafC(ponte)
            Case "PP"
                grafica = New ClsGrafPP(ponte)
            Case "S", "P"
                grafica = New ClsGrafP(ponte)
            Case "W"
                grafica = New ClsGrafW(ponte)
            Case "IW"
                grafica = New ClsGrafIW(ponte)
            Case "SN"
                grafica = New ClsGrafSN(ponte)
            Case "GF"
                grafica = New ClsGrafGF(ponte)
            Case "BW1"
                grafica = New ClsGrafBW1(ponte)
            Case "BW2"
                grafica = New ClsGrafBW2(ponte)
            Case "T"
                grafica = New ClsGrafT(ponte)
            Case "A"
                grafica = New ClsGrafA(ponte)
        End Select
        ' aggiorno le checkbox delle temperature visualizzate

        Dim msa As CheckBox
        ' Counts how many boxes have already taken a colour of each family, to pick the shade for
        ' the next one. The counts restart at zero on every activation.
        Dim nRossi As Integer = 0

        Dim nVerdi As Integer = 0
        Dim nBlu As Integer = 0
        ' Tags 0 to 3 are handled in order, so shades go out by tag. With Bint = {0, 2, 0, -1},
        ' tag 0 gets Blue, tag 1 Red, tag 2 SteelBlue, and tag 3 is hidden and unchecked. A fourth
        ' box of one family keeps whatever ForeColor it already had.
        For j = 0 To 3
            ' Every control in GrpAmb is taken as a CheckBox; a control of another type there
            ' would raise an InvalidCastException.
            For Each msa In Me.GrpAmb.Controls
                ' Tag must hold a number from 0 to 3, because it indexes both Bint and bVisTsup.
                If CInt(msa.Tag) = j Then

                    ' Codes 0 and 10 draw in blues, 1 and 11 in greens, 2 and 12 in reds, and -1
                    ' hides the box. Any other value matches no case and leaves the box as it was.
                    Select Case ponte.cli.Bint(j)
                        Case 0, 10
                            msa.Visible = True
                            ' If the box is one of ChkAmb1 to ChkAmb4, changing Checked raises
                            ' ChkAmb_CheckedChanged, which draws through grafica. That is why
                            ' grafica is built before this loop.
                            msa.Checked = True
                            If nBlu = 0 Then
                                msa.ForeColor = Color.Blue
                            ElseIf nBlu = 1 Then
                                msa.ForeColor = Color.SteelBlue
                            ElseIf nBlu = 2 Then
                                msa.ForeColor = Color.DodgerBlue
                            End If
                            nBlu = nBlu + 1
                        Case 1, 11
                            msa.Visible = True
                            msa.Checked = True
                            If nVerdi = 0 Then
                                msa.ForeColor = Color.Green
                            ElseIf nVerdi = 1 Then
                                msa.ForeColor = Color.LimeGreen
                            ElseIf nVerdi = 2 Then
                                msa.ForeColor = Color.LawnGreen
                            End If
                            nVerdi = nVerdi + 1
                        Case 2, 12
                            msa.Visible = True
                            msa.Checked = True
                            If nRossi = 0 Then
                                msa.ForeColor = Color.Red
                            ElseIf nRossi = 1 Then
                                msa.ForeColor = Color.Coral
                            ElseIf nRossi = 2 Then
                                msa.ForeColor = Color.DarkRed
                            End If
                            nRossi = nRossi + 1
                        Case -1
                            msa.Visible = False
                            msa.Checked = False
                    End Select

                    ' Copied after the Select so the flag follows the box even when Bint matched
                    ' no case.
                    bVisTsup(j) = msa.Checked

                End If
            Next
        Next
        ' traccio l'immagine chiara con i bordi
        grafica.DisegnaPonteMat(PicBordi.Width, PicBordi.Height, 3, Nothing)
        ' Read before the next drawing call, since img is read again after DisegnaTempSup for
        ' picTsup.
        PicBordi.Image = grafica.img
        ' traccio il grafico delle temperature 
        grafica.DisegnaTempSup(picTsup.Width, picTsup.Height, bVisTsup, ponte.TSupMin, ponte.TSupMax)
        ' disegno le temperature superficiali
        picTsup.Image = grafica.img
        ' disegno i vari grafici
        DisegnaGrafici()
        ' visualizzo i flussi
        ScriviFlussi()
        ' visualizzo le trasmittanze lineari
        ScriviPsi()
        ' scrivo le temperature superficiali sulla griglia
        ScriviTempSup()

        ' Setting Text from code raises no KeyUp, so filling these boxes does not run the redraw
        ' handlers below.
        TxtTMaxScala.Text = ponte.TMaxScala.ToString("0.0")
        TxtTMinScala.Text = ponte.TMinScala.ToString("0.0")
        txtFMax.Text = ponte.FMax.ToString("0.0")
        txtFMin.Text = ponte.FMin.ToString("0.0")
        txtUMax.Text = ponte.UMax.ToString("0.0")
        txtUMin.Text = ponte.UMin.ToString("0.0")
        TxtTmax.Text = ponte.TSupMax.ToString("0.0")
        TxtTmin.Text = ponte.TSupMin.ToString("0.0")

        ' Runs after ScriviPsi, which sets BtnCalcPsi visible (and hides it for SN). What this
        ' block decides for both buttons is what stands.
        If bVal Then
            btnVal.Visible = True
            BtnCalcPsi.Visible = False
        Else
            btnVal.Visible = False
            BtnCalcPsi.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Fills GrdFlussi and pnlL2d. Row 0 holds the two interior flows and their total, and row 1
    ''' the exterior ones. The column headers name which structures the two flows cross, chosen from
    ''' the Bint codes by the same rules as in ScriviPsi.
    ''' </summary>
    Private Sub ScriviFlussi()

        pnlL2d.Visible = True
        lblL2d.Text = ponte.L2d.ToString("0.000")
        ' Each label is the sum of Area × U × Btr over the two flows of that side. For example,
        ' Area 2, U 0.5, Btr 1 plus Area 3, U 0.4, Btr 1 gives 1 + 1.2 = 2.200.
        lblUxAi.Text = (ponte.FlInt1.Area * ponte.FlInt1.U * ponte.FlInt1.Btr + ponte.FlInt2.Area * ponte.FlInt2.U * ponte.FlInt2.Btr).ToString("0.000")
        lblUxAe.Text = (ponte.FlEst1.Area * ponte.FlEst1.U * ponte.FlEst1.Btr + ponte.FlEst2.Area * ponte.FlEst2.U * ponte.FlEst2.Btr).ToString("0.000")

        With GrdFlussi
            ' Both columns are shown again first, because a previous SN ponte may have hidden them
            ' on this reused form.
            .Columns(0).Visible = True
            .Columns(1).Visible = True
            Select Case ponte.Cat
                Case "SN"
                    ' SN hides the two per-structure columns and the L2d panel. The headers stay
                    ' unchanged, and the row values are still written below.
                    .Columns(0).Visible = False
                    .Columns(1).Visible = False
                    pnlL2d.Visible = False
                Case "B", "IF", "NF", "SF", "BW1", "BW2", "IW"
                    ' Headers depend on which codes equal 2, the red family in Activated. With {0,
                    ' 2, 0}, Bint(1) differs from Bint(2), so the first test fails and the second
                    ' matches, giving 1 and 2. With {2, 0, 0}, Bint(1) = Bint(2), giving 1 and 3.
                    ' The third test repeats the pattern for code 12. VB And does not
                    ' short-circuit, so every Bint in a test is read.
                    If ponte.cli.Bint(1) = ponte.cli.Bint(2) Or (ponte.cli.Bint(0) = 2 And ponte.cli.Bint(1) < 2 And ponte.cli.Bint(2) < 2) Then
                        .Columns(0).HeaderCell.Value = "attraverso struttura 1"
                        .Columns(1).HeaderCell.Value = "attraverso struttura 3"
                    ElseIf (ponte.cli.Bint(0) < 2 And ponte.cli.Bint(1) = 2 And ponte.cli.Bint(2) < 2) Or (ponte.cli.Bint(0) = 2 And ponte.cli.Bint(1) < 2 And ponte.cli.Bint(2) = 2) Then
                        .Columns(0).HeaderCell.Value = "attraverso struttura 1"
                        .Columns(1).HeaderCell.Value = "attraverso struttura 2"
                    ElseIf (ponte.cli.Bint(0) < 12 And ponte.cli.Bint(1) = 12 And ponte.cli.Bint(2) < 12) Or (ponte.cli.Bint(0) = 12 And ponte.cli.Bint(1) < 12 And ponte.cli.Bint(2) = 12) Then
                        .Columns(0).HeaderCell.Value = "attraverso struttura 1"
                        .Columns(1).HeaderCell.Value = "attraverso struttura 2"
                    Else
                        .Columns(0).HeaderCell.Value = "attraverso struttura 2"
                        .Columns(1).HeaderCell.Value = "attraverso struttura 3"
                    End If
                Case "T"
                    ' T compares the first two codes. {0, 0, x} or {2, 2, x} give 1 and 3, {2, 0,
                    ' 0} gives 1 and 2, and anything else gives 2 and 3.
                    If (ponte.cli.Bint(0) = 2 And ponte.cli.Bint(1) = 2) Or (ponte.cli.Bint(0) < 2 And ponte.cli.Bint(1) < 2) Then
                        .Columns(0).HeaderCell.Value = "attraverso struttura 1"
                        .Columns(1).HeaderCell.Value = "attraverso struttura 3"
                    ElseIf (ponte.cli.Bint(0) = 2 And ponte.cli.Bint(1) < 2 And ponte.cli.Bint(2) < 2) Or (ponte.cli.Bint(0) < 2 And ponte.cli.Bint(1) = 2 And ponte.cli.Bint(2) = 2) Then
                        .Columns(0).HeaderCell.Value = "attraverso struttura 1"
                        .Columns(1).HeaderCell.Value = "attraverso struttura 2"
                    Else
                        .Columns(0).HeaderCell.Value = "attraverso struttura 2"
                        .Columns(1).HeaderCell.Value = "attraverso struttura 3"
                    End If
                Case "A"
                    ' Six patterns over four codes, each paired with its mirror (2 swapped with
                    ' below 2). {2, 2, 0, 0} gives 1 and 3, and {2, 0, 0, 2} gives 2 and 4. There
                    ' is no Else, so a mix that matches none, such as one with code 12, keeps the
                    ' headers from the previous fill.
                    If (ponte.cli.Bint(0) = 2 And ponte.cli.Bint(1) = 2 And ponte.cli.Bint(2) < 2 And ponte.cli.Bint(3) < 2) Or (ponte.cli.Bint(0) < 2 And ponte.cli.Bint(1) < 2 And ponte.cli.Bint(2) = 2 And ponte.cli.Bint(3) = 2) Then
                        .Columns(0).HeaderCell.Value = "attraverso struttura 1"
                        .Columns(1).HeaderCell.Value = "attraverso struttura 3"
                    ElseIf (ponte.cli.Bint(0) = 2 And ponte.cli.Bint(3) = 2 And ponte.cli.Bint(1) < 2 And ponte.cli.Bint(2) < 2) Or (ponte.cli.Bint(0) < 2 And ponte.cli.Bint(3) < 2 And ponte.cli.Bint(1) = 2 And ponte.cli.Bint(2) = 2) Then
                        .Columns(0).HeaderCell.Value = "attraverso struttura 2"
                        .Columns(1).HeaderCell.Value = "attraverso struttura 4"
                    ElseIf (ponte.cli.Bint(0) = 2 And ponte.cli.Bint(1) < 2 And ponte.cli.Bint(2) < 2 And ponte.cli.Bint(3) < 2) Or (ponte.cli.Bint(0) < 2 And ponte.cli.Bint(1) = 2 And ponte.cli.Bint(2) = 2 And ponte.cli.Bint(3) = 2) Then
                        .Columns(0).HeaderCell.Value = "attraverso struttura 1"
                        .Columns(1).HeaderCell.Value = "attraverso struttura 2"
                    ElseIf (ponte.cli.Bint(0) < 2 And ponte.cli.Bint(1) = 2 And ponte.cli.Bint(2) < 2 And ponte.cli.Bint(3) < 2) Or (ponte.cli.Bint(0) = 2 And ponte.cli.Bint(1) < 2 And ponte.cli.Bint(2) = 2 And ponte.cli.Bint(3) = 2) Then
                        .Columns(0).HeaderCell.Value = "attraverso struttura 2"
                        .Columns(1).HeaderCell.Value = "attraverso struttura 3"
                    ElseIf (ponte.cli.Bint(0) < 2 And ponte.cli.Bint(1) < 2 And ponte.cli.Bint(2) = 2 And ponte.cli.Bint(3) < 2) Or (ponte.cli.Bint(0) = 2 And ponte.cli.Bint(1) = 2 And ponte.cli.Bint(2) < 2 And ponte.cli.Bint(3) = 2) Then
                        .Columns(0).HeaderCell.Value = "attraverso struttura 3"
                        .Columns(1).HeaderCell.Value = "attraverso struttura 4"
                    ElseIf (ponte.cli.Bint(0) < 2 And ponte.cli.Bint(1) < 2 And ponte.cli.Bint(2) < 2 And ponte.cli.Bint(3) = 2) Or (ponte.cli.Bint(0) = 2 And ponte.cli.Bint(1) = 2 And ponte.cli.Bint(2) = 2 And ponte.cli.Bint(3) < 2) Then
                        .Columns(0).HeaderCell.Value = "attraverso struttura 1"
                        .Columns(1).HeaderCell.Value = "attraverso struttura 4"
                    End If
                Case Else
                    ' Categories with no rule above, such as R, C, PP, S, P, W and GF, get 1 and
                    ' 2.
                    .Columns(0).HeaderCell.Value = "attraverso struttura 1"
                    .Columns(1).HeaderCell.Value = "attraverso struttura 2"
            End Select
            ' compilo il resto della tabella
            .Rows(0).Cells(0).Value = ponte.FlInt1.Flusso.ToString("0.000")
            .Rows(0).Cells(1).Value = ponte.FlInt2.Flusso.ToString("0.000")
            .Rows(0).Cells(2).Value = ponte.FlussoInt.ToString("0.000")
            .Rows(1).Cells(0).Value = ponte.FlEst1.Flusso.ToString("0.000")
            .Rows(1).Cells(1).Value = ponte.FlEst2.Flusso.ToString("0.000")
            .Rows(1).Cells(2).Value = ponte.FlussoEst.ToString("0.000")

        End With

    End Sub

    ''' <summary>
    ''' Mirrors ScriviFlussi for GrdPsi, with the same header rules and headers without the word
    ''' attraverso. For SN the Psi grid is swapped for pnlRT, which shows Um and Rm.
    ''' </summary>
    Private Sub ScriviPsi()

        ' All four visibilities are reset first, because the end of this method changes them for
        ' SN and the form is reused for the next ponte.
        lblPsi.Visible = True
        GrdPsi.Visible = True
        BtnCalcPsi.Visible = True
        pnlRT.Visible = False
        With GrdPsi
            .Columns(0).Visible = True
            .Columns(1).Visible = True

            Select Case ponte.Cat
                Case "B", "IF", "NF", "SF", "BW1", "BW2", "IW"
                    If ponte.cli.Bint(1) = ponte.cli.Bint(2) Or (ponte.cli.Bint(0) = 2 And ponte.cli.Bint(1) < 2 And ponte.cli.Bint(2) < 2) Then
                        .Columns(0).HeaderCell.Value = "struttura 1"
                        .Columns(1).HeaderCell.Value = "struttura 3"
                    ElseIf (ponte.cli.Bint(0) < 2 And ponte.cli.Bint(1) = 2 And ponte.cli.Bint(2) < 2) Or (ponte.cli.Bint(0) = 2 And ponte.cli.Bint(1) < 2 And ponte.cli.Bint(2) = 2) Then
                        .Columns(0).HeaderCell.Value = "struttura 1"
                        .Columns(1).HeaderCell.Value = "struttura 2"
                    ElseIf (ponte.cli.Bint(0) < 12 And ponte.cli.Bint(1) = 12 And ponte.cli.Bint(2) < 12) Or (ponte.cli.Bint(0) = 12 And ponte.cli.Bint(1) < 12 And ponte.cli.Bint(2) = 12) Then
                        .Columns(0).HeaderCell.Value = "struttura 1"
                        .Columns(1).HeaderCell.Value = "struttura 2"
                    Else
                        .Columns(0).HeaderCell.Value = "struttura 2"
                        .Columns(1).HeaderCell.Value = "struttura 3"
                    End If
                Case "SN"
                    .Columns(0).Visible = False
                    .Columns(1).Visible = False
                Case "A"
                    If (ponte.cli.Bint(0) = 2 And ponte.cli.Bint(1) = 2 And ponte.cli.Bint(2) < 2 And ponte.cli.Bint(3) < 2) Or (ponte.cli.Bint(0) < 2 And ponte.cli.Bint(1) < 2 And ponte.cli.Bint(2) = 2 And ponte.cli.Bint(3) = 2) Then
                        .Columns(0).HeaderCell.Value = "struttura 1"
                        .Columns(1).HeaderCell.Value = "struttura 3"
                    ElseIf (ponte.cli.Bint(0) = 2 And ponte.cli.Bint(3) = 2 And ponte.cli.Bint(1) < 2 And ponte.cli.Bint(2) < 2) Or (ponte.cli.Bint(0) < 2 And ponte.cli.Bint(3) < 2 And ponte.cli.Bint(1) = 2 And ponte.cli.Bint(2) = 2) Then
                        .Columns(0).HeaderCell.Value = "struttura 2"
                        .Columns(1).HeaderCell.Value = "struttura 4"
                    ElseIf (ponte.cli.Bint(0) = 2 And ponte.cli.Bint(1) < 2 And ponte.cli.Bint(2) < 2 And ponte.cli.Bint(3) < 2) Or (ponte.cli.Bint(0) < 2 And ponte.cli.Bint(1) = 2 And ponte.cli.Bint(2) = 2 And ponte.cli.Bint(3) = 2) Then
                        .Columns(0).HeaderCell.Value = "struttura 1"
                        .Columns(1).HeaderCell.Value = "struttura 2"
                    ElseIf (ponte.cli.Bint(0) < 2 And ponte.cli.Bint(1) = 2 And ponte.cli.Bint(2) < 2 And ponte.cli.Bint(3) < 2) Or (ponte.cli.Bint(0) = 2 And ponte.cli.Bint(1) < 2 And ponte.cli.Bint(2) = 2 And ponte.cli.Bint(3) = 2) Then
                        .Columns(0).HeaderCell.Value = "struttura 2"
                        .Columns(1).HeaderCell.Value = "struttura 3"
                    ElseIf (ponte.cli.Bint(0) < 2 And ponte.cli.Bint(1) < 2 And ponte.cli.Bint(2) = 2 And ponte.cli.Bint(3) < 2) Or (ponte.cli.Bint(0) = 2 And ponte.cli.Bint(1) = 2 And ponte.cli.Bint(2) < 2 And ponte.cli.Bint(3) = 2) Then
                        .Columns(0).HeaderCell.Value = "struttura 3"
                        .Columns(1).HeaderCell.Value = "struttura 4"
                    ElseIf (ponte.cli.Bint(0) < 2 And ponte.cli.Bint(1) < 2 And ponte.cli.Bint(2) < 2 And ponte.cli.Bint(3) = 2) Or (ponte.cli.Bint(0) = 2 And ponte.cli.Bint(1) = 2 And ponte.cli.Bint(2) = 2 And ponte.cli.Bint(3) < 2) Then
                        .Columns(0).HeaderCell.Value = "struttura 1"
                        .Columns(1).HeaderCell.Value = "struttura 4"
                    End If
                Case "T"
                    If (ponte.cli.Bint(0) = 2 And ponte.cli.Bint(1) = 2) Or (ponte.cli.Bint(0) < 2 And ponte.cli.Bint(1) < 2) Then
                        .Columns(0).HeaderCell.Value = "struttura 1"
                        .Columns(1).HeaderCell.Value = "struttura 3"
                    ElseIf (ponte.cli.Bint(0) = 2 And ponte.cli.Bint(1) < 2 And ponte.cli.Bint(2) < 2) Or (ponte.cli.Bint(0) < 2 And ponte.cli.Bint(1) = 2 And ponte.cli.Bint(2) = 2) Then
                        .Columns(0).HeaderCell.Value = "struttura 1"
                        .Columns(1).HeaderCell.Value = "struttura 2"
                    Else
                        .Columns(0).HeaderCell.Value = "struttura 2"
                        .Columns(1).HeaderCell.Value = "struttura 3"
                    End If
                Case Else
                    .Columns(0).HeaderCell.Value = "struttura 1"
                    .Columns(1).HeaderCell.Value = "struttura 2"
            End Select
            .Rows(0).Cells(0).Value = ponte.FlInt1.Psi.ToString("0.000")
            .Rows(0).Cells(1).Value = ponte.FlInt2.Psi.ToString("0.000")
            .Rows(0).Cells(2).Value = ponte.PsiInt.ToString("0.000")
            .Rows(1).Cells(0).Value = ponte.FlEst1.Psi.ToString("0.000")
            .Rows(1).Cells(1).Value = ponte.FlEst2.Psi.ToString("0.000")
            .Rows(1).Cells(2).Value = ponte.PsiEst.ToString("0.000")
        End With

        ' Runs after the grid fill, so for SN the values are written but the grid is hidden.
        If ponte.Cat = "SN" Then
            lblPsi.Visible = False
            GrdPsi.Visible = False
            BtnCalcPsi.Visible = False
            pnlRT.Visible = True
            ' Both are shown with two decimals, against three in the Psi grid.
            lblU.Text = (ponte.Um).ToString("0.00")
            lblRT.Text = (ponte.Rm).ToString("0.00")
        End If

    End Sub

    'top: stampa le temperature superficiali con e senza condensa e muffa
    Private Sub ScriviTempSup()


        ' Rows 0 and 1 take the two limit temperatures from ponte.cli, and row 2 takes the lowest
        ' interior surface temperature of the ponte. Only row 1 is coloured, according to Bmuffa.
        With grdCond
            .Rows(0).Cells(0).Value = ponte.cli.TemperSupMin100.ToString("0.0")
            .Rows(1).Cells(0).Value = ponte.cli.TemperSupMin80.ToString("0.0")
            .Rows(2).Cells(0).Value = ponte.TempSupIntMin.ToString("0.0")
            ' Bmuffa = 0 colours the cell light green; any other value colours it red.
            If ponte.Bmuffa = 0 Then
                .Rows(1).Cells(0).Style.BackColor = Color.LightGreen
            Else
                .Rows(1).Cells(0).Style.BackColor = Color.Red
            End If
            ' The selection back colour follows the cell colour, so a selected cell keeps its
            ' green or red.
            .Rows(1).Cells(0).Style.SelectionBackColor = .Rows(1).Cells(0).Style.BackColor
        End With

    End Sub

    ''' <summary>
    ''' Resets the three maps to their unzoomed size, draws the hatched ponte picture and the
    ''' temperature map, and fills the temperature legend. The flux and humidity maps are drawn at
    ''' full size only when their tab is chosen or they are zoomed.
    ''' </summary>
    Private Sub DisegnaGrafici()

        With PicTemp
            ' Each picture is 10 pixels smaller than its panel in both directions and sits at the
            ' panel origin. The zoom-out and tab handlers return to this same size.
            .Width = PnlTemp.Width - 10
            .Height = PnlTemp.Height - 10
            .Top = 0
            .Left = 0
            .Image = Nothing

        End With

        With picFlux
            .Width = pnlFlux.Width - 10
            .Height = pnlFlux.Height - 10
            .Top = 0
            .Left = 0
            .Image = Nothing

        End With

        With picUr
            .Width = pnlUr.Width - 10
            .Height = pnlUr.Height - 10
            .Top = 0
            .Left = 0
            .Image = Nothing

        End With

        ' Matches the unzoomed state, where only zoom-in is enabled.
        btnZoomMenoFlux.Enabled = False
        btnZoomMenoTemp.Enabled = False
        btnZoomMenoUr.Enabled = False
        btnZoomPiuFlux.Enabled = True
        btnZoomPiuTemp.Enabled = True
        btnZoomPiuUr.Enabled = True

        ' traccio la ponte per la temperatura
        ponte.CalcSpess()
        ' traccio la ponte tratteggiata
        grafica.DisegnaPonteMat(picEstInt.Width, picEstInt.Height, 2, Nothing)
        ' Copied before the DisegnaRis calls below, which draw again.
        picEstInt.Image = grafica.img

        ' The flux (tipo 1) and humidity (tipo 2) calls draw at 10 × 10, and their img is never
        ' assigned. Only the temperature call that follows is shown.
        grafica.DisegnaRis(10, 10, 1, 0, ponte.FMax, ponte.FMin)
        grafica.DisegnaRis(10, 10, 2, 0, ponte.UMax, ponte.UMin)
        ' Tipo 0 is the temperature map and the only one that takes Bgrigio; the flux and humidity
        ' calls pass 0 everywhere.
        grafica.DisegnaRis(PicTemp.Width, PicTemp.Height, 0, Bgrigio, ponte.TMaxScala, ponte.TMinScala)

        PicTemp.Image = grafica.img

        ' coloro le colonne delle legende
        ColLegenda(0)
        ' If this changes the index, TabGraf_SelectedIndexChanged runs and redraws the temperature
        ' map and legend again. If the index is already 0, no event is raised.
        tabGraf.SelectedIndex = 0
        PicTemp.Focus()

    End Sub

    ''' <summary>
    ''' Fills the 25-row legend of one map with values and colours: 0 is temperature, 1 flux and 2
    ''' humidity. Any other tipo picks grdTemp but gets no colour. It reads grafica.ValMax and
    ''' ValMin, and every call site draws the same tipo with DisegnaRis just before calling it.
    ''' </summary>
    Private Sub ColLegenda(tipo As Byte)

        Dim grigio, scarto As Double
        Dim grd As DataGridView
        Dim val As Double
        Dim i As Integer

        Select Case tipo
            Case 1
                grd = grdFlux
            Case 2
                grd = grdUr
            Case Else
                grd = grdTemp
        End Select

        With grafica
            If tipo = 0 And Bgrigio = 1 Then
                grigio = .ValMax - .ValMin
                scarto = .ValMax - .ValMin
            End If

            ' li coloro con la scala cromatica
            For i = 0 To 24
                ' Rows run from ValMax down to ValMin in 24 equal steps, so ValMax 20 and ValMin
                ' -4 give 20, 19, ..., -4. The grids have exactly 25 rows from the constructor,
                ' matching i from 0 to 24.
                val = .ValMax - i * (.ValMax - .ValMin) / 24
                Select Case tipo
                    Case 0
                        If Bgrigio = 1 Then
                            If grigio > Math.Abs(val - ponte.cli.TemperSupMin80) Then
                                grigio = Math.Abs(val - ponte.cli.TemperSupMin80)
                            End If
                            If scarto > Math.Abs(val - ponte.cli.TemperSupMin100) Then
                                scarto = Math.Abs(val - ponte.cli.TemperSupMin100)
                            End If
                        End If
                        ' Text is white when the red channel of the background is below 128, and
                        ' black otherwise; for example, R = 200 gives black.
                        grd.Rows(i).Cells(0).Style.BackColor = .ColPonte(val, .ValMax, .ValMin, 0, Bgrigio)
                        If Bgrigio = 1 Then
                            If grd.Rows(i).Cells(0).Style.BackColor.R < 128 Then
                                grd.Rows(i).Cells(0).Style.ForeColor = Color.White
                            Else
                                grd.Rows(i).Cells(0).Style.ForeColor = Color.Black
                            End If
                        Else
                            If grd.Rows(i).Cells(0).Style.BackColor.R < 128 Then
                                grd.Rows(i).Cells(0).Style.ForeColor = Color.White
                            Else
                                grd.Rows(i).Cells(0).Style.ForeColor = Color.Black
                            End If
                        End If
                        ' The condensation and mould limit labels are refreshed together with the
                        ' temperature legend.
                        LblTempCond.Text = ponte.cli.TemperSupMin100.ToString("0.0")
                        LblTempMuf.Text = ponte.cli.TemperSupMin80.ToString("0.0")
                    Case 1
                        grd.Rows(i).Cells(0).Style.BackColor = .ColPonte(val, .ValMax, .ValMin, 0, 0)
                        If grd.Rows(i).Cells(0).Style.BackColor.R < 128 Then
                            grd.Rows(i).Cells(0).Style.ForeColor = Color.White
                        Else
                            grd.Rows(i).Cells(0).Style.ForeColor = Color.Black
                        End If
                    Case 2
                        ' The value is mirrored inside the range before colouring, so the humidity
                        ' scale runs the other way. With ValMax 100 and ValMin 40, the top row
                        ' (100) is coloured as 40 and the bottom row as 100.
                        grd.Rows(i).Cells(0).Style.BackColor = .ColPonte(.ValMax + .ValMin - val, .ValMax, .ValMin, 1, 0)
                        If grd.Rows(i).Cells(0).Style.BackColor.R < 128 Then
                            grd.Rows(i).Cells(0).Style.ForeColor = Color.White
                        Else
                            grd.Rows(i).Cells(0).Style.ForeColor = Color.Black
                        End If

                End Select
                grd.Rows(i).Cells(0).Value = (val).ToString("0.0")
            Next

            ' tolgo il colore verde per due colonne
            If ponte.UMax = 100 And tipo = 2 Then
                ' Applies only when UMax is exactly 100. The top humidity row, whose value is then
                ' 100, is greyed with black text.
                grd.Rows(0).Cells(0).Style.BackColor = Color.LightGray
                grd.Rows(0).Cells(0).Style.ForeColor = Color.Black
            End If

        End With

        ' imposto il colore di selezione
        For i = 0 To 24
            'scelgo il colore della cella selezionata
            grd.Rows(i).Cells(0).Style.SelectionBackColor = grd.Rows(i).Cells(0).Style.BackColor
            ' Selection colours copy the cell colours, so clicking a legend row does not hide its
            ' colour. This runs after all colouring, so it picks up the final colours, including
            ' the grey top row.
            grd.Rows(i).Cells(0).Style.SelectionForeColor = grd.Rows(i).Cells(0).Style.ForeColor
        Next

    End Sub

    ''' <summary>
    ''' Grid rows are created here once, not in Activated. Reactivating the form therefore only
    ''' rewrites values and never adds rows.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        ' imposto la dimensione e il colore della form
        MdiParent = FrmMainIris
        ' Size comes from FrmMainIris.MisuraInt, and the form is a child of the FrmMainIris
        ' default instance.
        Size = FrmMainIris.MisuraInt
        ZenvozoForm.ColForm(Me, My.Resources.iris, applCol)
        ' inizializzo i colori
        LblTempCond.BackColor = Color.Cyan
        LblTempMuf.BackColor = Color.SpringGreen
        BtnInfoSim.BackColor = Color.White
        ' Each legend grid gets 25 rows, matching the 0 to 24 loop in ColLegenda.
        grdTemp.Rows.Add(25)
        grdFlux.Rows.Add(25)
        grdUr.Rows.Add(25)
        With GrdFlussi
            ' Two rows, interior then exterior, in the order ScriviFlussi writes them.
            .Rows.Add(2)
            .Rows(0).HeaderCell.Value = "Interno"
            .Rows(1).HeaderCell.Value = "Esterno"
        End With
        With GrdPsi
            .Rows.Add(2)
            .Rows(0).HeaderCell.Value = "Interno"
            .Rows(1).HeaderCell.Value = "Esterno"
            ' Interior Psi shows in red and exterior in blue. The white selection back colour
            ' means selecting a cell does not change its look.
            .Rows(0).DefaultCellStyle.ForeColor = Color.Red
            .Rows(1).DefaultCellStyle.ForeColor = Color.Blue
            .Rows(0).DefaultCellStyle.SelectionForeColor = Color.Red
            .Rows(1).DefaultCellStyle.SelectionForeColor = Color.Blue
            .Rows(0).DefaultCellStyle.SelectionBackColor = Color.White
            .Rows(1).DefaultCellStyle.SelectionBackColor = Color.White
        End With

        With grdCond
            ' Three rows in the order ScriviTempSup fills them.
            .Rows.Add(3)
            .Rows(0).HeaderCell.Value = "Per evitare condensa"
            .Rows(1).HeaderCell.Value = "Per evitare formazione di muffe"
            .Rows(2).HeaderCell.Value = "Di progetto"
            'elimino la selezione di colore
            .DefaultCellStyle.SelectionBackColor = .DefaultCellStyle.BackColor
            .DefaultCellStyle.SelectionForeColor = .DefaultCellStyle.ForeColor
        End With

    End Sub


    ''' <summary>
    ''' Hover tooltip with the value under the pointer: ValPunto takes the pixel position and the
    ''' map tipo (0 here, in °C). A result of 1000 or more clears the tooltip instead of showing a
    ''' number.
    ''' </summary>
    Private Sub PicTemp_MouseMove(sender As Object, e As MouseEventArgs) Handles PicTemp.MouseMove

        Dim valore As Double

        valore = grafica.ValPunto(CDbl(e.X), CDbl(e.Y), 0)
        If valore < 1000 Then
            tipVal.SetToolTip(PicTemp, valore.ToString("0.00") & "°C")
        Else
            tipVal.SetToolTip(PicTemp, "")
        End If

    End Sub

    ''' <summary>
    ''' Same as the temperature tooltip, but for the flux map (tipo 1), with one decimal, in W/m².
    ''' </summary>
    Private Sub PicFlux_MouseMove(sender As Object, e As MouseEventArgs) Handles picFlux.MouseMove

        Dim valore As Double

        valore = grafica.ValPunto(CDbl(e.X), CDbl(e.Y), 1)
        If valore < 1000 Then
            tipVal.SetToolTip(picFlux, valore.ToString("0.0") & "W/m²")
        Else
            tipVal.SetToolTip(picFlux, "")
        End If

    End Sub

    ''' <summary>
    ''' Same again for the humidity map (tipo 2), in %.
    ''' </summary>
    Private Sub PicUr_MouseMove(sender As Object, e As MouseEventArgs) Handles picUr.MouseMove

        Dim valore As Double

        valore = grafica.ValPunto(CDbl(e.X), CDbl(e.Y), 2)
        If valore < 1000 Then
            tipVal.SetToolTip(picUr, valore.ToString("0.0") & "%")
        Else
            tipVal.SetToolTip(picUr, "")
        End If

    End Sub

    ''' <summary>
    ''' Doubles the current size of the temperature map, redraws it at that size, then scrolls the
    ''' panel so the middle is in view. The zoom-in button is then disabled, so only one doubling
    ''' happens before zooming out.
    ''' </summary>
    Private Sub BtnZoomPiu_Click(sender As Object, e As EventArgs) Handles btnZoomPiuTemp.Click

        Dim pos As Point

        With PicTemp
            .Width = 2 * .Width
            .Height = 2 * .Height
            grafica.DisegnaRis(.Width, .Height, 0, Bgrigio, ponte.TMaxScala, ponte.TMinScala)
            .Image = grafica.img
            ' The offset is half the overflow. A 400 × 300 panel with a 390 × 290 picture becomes
            ' 780 × 580, giving (190, 140). The halves are Double and are converted to integers
            ' for Point.
            pos = New Point((.Width - PnlTemp.Width) / 2, (.Height - PnlTemp.Height) / 2)
            PnlTemp.AutoScrollPosition = pos
            btnZoomPiuTemp.Enabled = False
            btnZoomMenoTemp.Enabled = True
        End With

    End Sub

    ''' <summary>
    ''' Returns the temperature map to the unzoomed size used by DisegnaGrafici and redraws it. The
    ''' legend is not refreshed here.
    ''' </summary>
    Private Sub BtnZoomMeno_Click(sender As Object, e As EventArgs) Handles btnZoomMenoTemp.Click

        With PicTemp
            .Width = PnlTemp.Width - 10
            .Height = PnlTemp.Height - 10
            grafica.DisegnaRis(.Width, .Height, 0, Bgrigio, ponte.TMaxScala, ponte.TMinScala)
            .Image = grafica.img
            .Top = 0
            .Left = 0
            .Focus()
            btnZoomMenoTemp.Enabled = False
            btnZoomPiuTemp.Enabled = True
        End With

    End Sub

    ''' <summary>
    ''' Unlike the temperature and humidity zoom, this doubles the panel size rather than the
    ''' picture size: a 400 × 300 panel gives 800 × 600 and a scroll of (200, 150). The legend is
    ''' refreshed after the redraw.
    ''' </summary>
    Private Sub BtnZoomPiuFlux_Click(sender As Object, e As EventArgs) Handles btnZoomPiuFlux.Click

        Dim pos As Point

        With picFlux
            .Width = 2 * pnlFlux.Width
            .Height = 2 * pnlFlux.Height
            grafica.DisegnaRis(.Width, .Height, 1, 0, ponte.FMax, ponte.FMin)
            .Image = grafica.img
            pos = New Point((.Width - pnlFlux.Width) / 2, (.Height - pnlFlux.Height) / 2)
            pnlFlux.AutoScrollPosition = pos
            ColLegenda(1)
            btnZoomMenoFlux.Enabled = True
            btnZoomPiuFlux.Enabled = False
        End With

    End Sub

    ''' <summary>
    ''' Returns the flux map to panel size minus 10, redraws it and refreshes the legend.
    ''' </summary>
    Private Sub BtnZoomMenoFlux_Click(sender As Object, e As EventArgs) Handles btnZoomMenoFlux.Click

        With picFlux
            .Width = pnlFlux.Width - 10
            .Height = pnlFlux.Height - 10
            grafica.DisegnaRis(.Width, .Height, 1, 0, ponte.FMax, ponte.FMin)
            .Image = grafica.img
            .Top = 0
            .Left = 0
            ColLegenda(1)
            btnZoomMenoFlux.Enabled = False
            btnZoomPiuFlux.Enabled = True
        End With

    End Sub

    ''' <summary>
    ''' Same steps as the temperature zoom-in, applied to the humidity map with UMax and UMin.
    ''' </summary>
    Private Sub BtnZoomPiuUr_Click(sender As Object, e As EventArgs) Handles btnZoomPiuUr.Click
        Dim pos As Point

        With picUr
            .Width = 2 * .Width
            .Height = 2 * .Height
            grafica.DisegnaRis(.Width, .Height, 2, 0, ponte.UMax, ponte.UMin)
            .Image = grafica.img
            pos = New Point((.Width - pnlUr.Width) / 2, (.Height - pnlUr.Height) / 2)
            pnlUr.AutoScrollPosition = pos
            btnZoomMenoUr.Enabled = True
            btnZoomPiuUr.Enabled = False
        End With

    End Sub

    ''' <summary>
    ''' Returns the humidity map to its unzoomed size and redraws it; the legend is not refreshed
    ''' here.
    ''' </summary>
    Private Sub BtnZoomMenoUr_Click(sender As Object, e As EventArgs) Handles btnZoomMenoUr.Click

        With picUr
            .Width = pnlUr.Width - 10
            .Height = pnlUr.Height - 10
            grafica.DisegnaRis(.Width, .Height, 2, 0, ponte.UMax, ponte.UMin)
            .Image = grafica.img
            .Top = 0
            .Left = 0
            .Focus()
            btnZoomMenoUr.Enabled = False
            btnZoomPiuUr.Enabled = True

        End With

    End Sub

    ''' <summary>
    ''' Choosing a tab always redraws that map unzoomed and refreshes its legend, so any zoom on it
    ''' is dropped. The zoom buttons are reset to match.
    ''' </summary>
    Private Sub TabGraf_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tabGraf.SelectedIndexChanged

        Select Case tabGraf.SelectedIndex
            Case 0
                btnZoomMenoTemp.Enabled = False
                btnZoomPiuTemp.Enabled = True
                With PicTemp
                    .Width = PnlTemp.Width - 10
                    .Height = PnlTemp.Height - 10
                    .Top = 0
                    .Left = 0
                    grafica.DisegnaRis(.Width, .Height, 0, Bgrigio, ponte.TMaxScala, ponte.TMinScala)
                    .Image = grafica.img
                End With
                ColLegenda(0)
                PicTemp.Focus()
            Case 1
                btnZoomMenoFlux.Enabled = False
                btnZoomPiuFlux.Enabled = True
                With picFlux
                    .Width = pnlFlux.Width - 10
                    .Height = pnlFlux.Height - 10
                    .Top = 0
                    .Left = 0
                    grafica.DisegnaRis(.Width, .Height, 1, 0, ponte.FMax, ponte.FMin)
                    .Image = grafica.img
                End With
                ColLegenda(1)
                picFlux.Focus()
            Case 2
                btnZoomMenoUr.Enabled = False
                btnZoomPiuUr.Enabled = True
                With picUr
                    .Width = pnlUr.Width - 10
                    .Height = pnlUr.Height - 10
                    .Top = 0
                    .Left = 0
                    grafica.DisegnaRis(.Width, .Height, 2, 0, ponte.UMax, ponte.UMin)
                    .Image = grafica.img
                End With
                ColLegenda(2)
                picUr.Focus()
        End Select

    End Sub

    ''' <summary>
    ''' Opens the frmIter default instance modally, so this form waits until it closes.
    ''' </summary>
    Private Sub BtnIter_Click(sender As Object, e As EventArgs) Handles btnIter.Click

        frmIter.ShowDialog()

    End Sub

    ''' <summary>
    ''' Opens the FrmVal default instance modally; the button is visible only when bVal is set.
    ''' </summary>
    Private Sub BtnVal_Click(sender As Object, e As EventArgs) Handles btnVal.Click

        FrmVal.ShowDialog()

    End Sub

    ''' <summary>
    ''' One visibility flag per checkbox, with indexes 0 to 3 matching the checkbox Tag values. It
    ''' is shared by Activated, ChkAmb_CheckedChanged and the TSup scale handlers, which all pass it
    ''' to DisegnaTempSup.
    ''' </summary>
    Private bVisTsup(3) As Boolean

    ''' <summary>
    ''' Runs for ChkAmb1 to ChkAmb4, including when Activated sets Checked. It redraws the
    ''' surface-temperature chart with the current flags and the TSup scale.
    ''' </summary>
    Private Sub ChkAmb_CheckedChanged(sender As Object, e As EventArgs) Handles ChkAmb4.CheckedChanged, ChkAmb3.CheckedChanged, ChkAmb2.CheckedChanged, ChkAmb1.CheckedChanged

        Dim msa As CheckBox

        ' aggiorno le checkbox
        msa = CType(sender, CheckBox)
        bVisTsup(CInt(msa.Tag)) = msa.Checked
        ' traccio il grafico delle temperature
        grafica.DisegnaTempSup(picTsup.Width, picTsup.Height, bVisTsup, ponte.TSupMin, ponte.TSupMax)
        ' disegno le temperature superficiali
        picTsup.Image = grafica.img

    End Sub

    Private Sub BtnInfo_Click(sender As Object, e As EventArgs)

        MessageBox.Show("La simulazione mostra la distribuzione dell’umidità relativa nel ponte termico considerando il solo effetto della diffusione del vapore nei materiali (non sono considerati fenomeni igroscopici inerziali e di risalita capillare).", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' Holds 0 or 1, and 1 selects the grey rendering of the temperature map and its legend. It is
    ''' a form field, so it keeps its value across activations, as the ChkGrigi box does.
    ''' </summary>
    Private Bgrigio As Byte = 0

    ''' <summary>
    ''' Redraws at the current PicTemp size, so a zoomed temperature map stays zoomed.
    ''' </summary>
    Private Sub ChkGrigi_CheckedChanged(sender As Object, e As EventArgs) Handles ChkGrigi.CheckedChanged

        If ChkGrigi.Checked Then
            Bgrigio = 1
            PnlTempG.Visible = True
        Else
            Bgrigio = 0
            PnlTempG.Visible = False
        End If
        grafica.DisegnaRis(PicTemp.Width, PicTemp.Height, 0, Bgrigio, ponte.TMaxScala, ponte.TMinScala)
        PicTemp.Image = grafica.img
        ColLegenda(0)

    End Sub

    ''' <summary>
    ''' Opens the FrmCalcPsi default instance modally.
    ''' </summary>
    Private Sub BtnCalcPsi_Click(sender As Object, e As EventArgs) Handles BtnCalcPsi.Click

        FrmCalcPsi.ShowDialog()

    End Sub

    Private Sub TxtT_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtTmin.KeyPress, TxtTmax.KeyPress

        ' Only these two boxes filter keystrokes through ZenvozoUtil.Reali. The map scale boxes do
        ' not.
        e.KeyChar = ZenvozoUtil.Reali(e.KeyChar)

    End Sub

    ''' <summary>
    ''' Hands the current ponte and grafica to CreaZip.
    ''' </summary>
    Private Sub BtnExp_Click(sender As Object, e As EventArgs) Handles BtnExp.Click
        CreaZip(ponte, grafica)
    End Sub

    Private Sub BtnInfoSim_Click(sender As Object, e As EventArgs) Handles BtnInfoSim.Click
        MessageBox.Show("Attenzione: la simulazione mostra la distribuzione dell’umidità relativa nel ponte termico considerando il solo effetto della diffusione del vapore nei materiali (non sono considerati fenomeni igroscopici inerziali e di risalita capillare).", "Umidità relativa", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' Applies the typed value at each key release and redraws the temperature map at its current
    ''' size. Empty text restores ponte.defTMax and writes it back, so the box is not left empty.
    ''' Val reads the leading number and stops at the first character it cannot use, giving 0 if
    ''' there is none; for example, "12.5x" gives 12.5.
    ''' </summary>
    Private Sub TxtTMaxScala_KeyUp(sender As Object, e As EventArgs) Handles TxtTMaxScala.KeyUp
        If TxtTMaxScala.Text.Length = 0 Then
            ponte.TMaxScala = ponte.defTMax
            TxtTMaxScala.Text = ponte.defTMax.ToString("0.0")
        Else
            ponte.TMaxScala = Val(ZenvozoUtil.VirgPunto(TxtTMaxScala.Text))
        End If
        ' ritraccio la grafica
        grafica.DisegnaRis(PicTemp.Width, PicTemp.Height, 0, Bgrigio, ponte.TMaxScala, ponte.TMinScala)
        PicTemp.Image = grafica.img
        ColLegenda(0)

    End Sub

    ''' <summary>
    ''' Same as TxtTMaxScala_KeyUp for the lower end, falling back to ponte.defTmin.
    ''' </summary>
    Private Sub TxtTMinScala_KeyUp(sender As Object, e As EventArgs) Handles TxtTMinScala.KeyUp
        If TxtTMinScala.Text.Length = 0 Then
            ponte.TMinScala = ponte.defTmin
            TxtTMinScala.Text = ponte.defTmin.ToString("0.0")
        Else
            ponte.TMinScala = Val(ZenvozoUtil.VirgPunto(TxtTMinScala.Text))
        End If
        ' ritraccio la grafica
        grafica.DisegnaRis(PicTemp.Width, PicTemp.Height, 0, Bgrigio, ponte.TMaxScala, ponte.TMinScala)
        PicTemp.Image = grafica.img
        ColLegenda(0)
    End Sub

    ''' <summary>
    ''' Sets the top of the flux scale, with empty text falling back to ponte.defFmax. Redraws the
    ''' flux map and its legend.
    ''' </summary>
    Private Sub TxtFmax_KeyUp(sender As Object, e As KeyEventArgs) Handles txtFMax.KeyUp
        If txtFMax.Text.Length = 0 Then
            ponte.FMax = ponte.defFmax
            txtFMax.Text = ponte.defFmax.ToString("0.0")
        Else
            ponte.FMax = Val(ZenvozoUtil.VirgPunto(txtFMax.Text))
        End If
        ' ritraccio la grafica
        grafica.DisegnaRis(picFlux.Width, picFlux.Height, 1, 0, ponte.FMax, ponte.FMin)
        picFlux.Image = grafica.img
        ColLegenda(1)

    End Sub

    ''' <summary>
    ''' Empty text sets the lower flux bound to a fixed 0 rather than a ponte default.
    ''' </summary>
    Private Sub TxtFMin_KeyUp(sender As Object, e As KeyEventArgs) Handles txtFMin.KeyUp
        If txtFMin.Text.Length = 0 Then
            ponte.FMin = 0
            txtFMin.Text = ponte.FMin.ToString("0.0")
        Else
            ponte.FMin = Val(ZenvozoUtil.VirgPunto(txtFMin.Text))
        End If
        ' ritraccio la grafica
        grafica.DisegnaRis(picFlux.Width, picFlux.Height, 1, 0, ponte.FMax, ponte.FMin)
        picFlux.Image = grafica.img
        ColLegenda(1)

    End Sub

    ''' <summary>
    ''' Empty text sets the top humidity bound to 100, which also brings back the grey top legend
    ''' row in ColLegenda.
    ''' </summary>
    Private Sub TxtUMax_KeyUp(sender As Object, e As KeyEventArgs) Handles txtUMax.KeyUp
        If txtUMax.Text.Length = 0 Then
            ponte.UMax = 100
            txtUMax.Text = ponte.UMax.ToString("0.0")
        Else
            ponte.UMax = Val(ZenvozoUtil.VirgPunto(txtUMax.Text))
        End If
        ' ritraccio la grafica
        grafica.DisegnaRis(picUr.Width, picUr.Height, 2, 0, ponte.UMax, ponte.UMin)
        picUr.Image = grafica.img
        ColLegenda(2)

    End Sub

    ''' <summary>
    ''' Empty text sets the lower humidity bound to a fixed 40.
    ''' </summary>
    Private Sub TxtUMin_KeyUp(sender As Object, e As KeyEventArgs) Handles txtUMin.KeyUp
        If txtUMin.Text.Length = 0 Then
            ponte.UMin = 40
            txtUMin.Text = ponte.UMin.ToString("0.0")
        Else
            ponte.UMin = Val(ZenvozoUtil.VirgPunto(txtUMin.Text))
        End If
        ' ritraccio la grafica
        grafica.DisegnaRis(picUr.Width, picUr.Height, 2, 0, ponte.UMax, ponte.UMin)
        picUr.Image = grafica.img
        ColLegenda(2)

    End Sub
    ''' <summary>
    ''' Empty text sets the chart top one degree above ponte.TempSupMax, so 18.3 gives 19.3.
    ''' </summary>
    Private Sub TxtTmax_KeyUp(sender As Object, e As KeyEventArgs) Handles TxtTmax.KeyUp
        If TxtTmax.Text.Length = 0 Then
            ponte.TSupMax = ponte.TempSupMax + 1
            TxtTmax.Text = ponte.TSupMax.ToString("0.0")
        Else
            ponte.TSupMax = Val(ZenvozoUtil.VirgPunto(TxtTmax.Text))
        End If
        ' ritraccio la grafica
        grafica.DisegnaTempSup(picTsup.Width, picTsup.Height, bVisTsup, ponte.TSupMin, ponte.TSupMax)
        ' disegno le temperature superficiali
        picTsup.Image = grafica.img

    End Sub

    ''' <summary>
    ''' Empty text sets the chart bottom one degree below ponte.TempSupMin, so 12.4 gives 11.4.
    ''' </summary>
    Private Sub TxtTmin_KeyUp(sender As Object, e As KeyEventArgs) Handles TxtTmin.KeyUp
        If TxtTmin.Text.Length = 0 Then
            ponte.TSupMin = ponte.TempSupMin - 1
            TxtTmin.Text = ponte.TSupMin.ToString("0.0")
        Else
            ponte.TSupMin = Val(ZenvozoUtil.VirgPunto(TxtTmin.Text))
        End If
        ' ritraccio la grafica
        grafica.DisegnaTempSup(picTsup.Width, picTsup.Height, bVisTsup, ponte.TSupMin, ponte.TSupMax)
        ' disegno le temperature superficiali
        picTsup.Image = grafica.img

    End Sub

    Private Sub GrdFlussi_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles GrdFlussi.CellContentClick

    End Sub

    Private Sub GrdPsi_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles GrdPsi.CellContentClick

    End Sub
End Class
