' Event handlers for a form that edits one node object, ponte: its walls, its grid of materials,
' its surface resistances, its boundary temperatures, humidities and btr factors, and its ground
' data. Most handlers that change ponte call AddPonte first. They then write the typed or picked
' value into ponte or ponte.cli and refresh through AggPonte, AggU, AggTerreno or Aggiorna. Undo
' and Redo step IDvers through the ponti list and put a clone of the chosen version back into
' prog.ponti(IDpon - 1). The material grid on the right is paged with iIni and nRec through
' ZenvozoForm.CaricaMat.
Imports System.Math
Imports it.zenvozo.base

Partial Public Class FrmDefPonte
    Inherits System.Windows.Forms.Form

    ' indici materiali

    Private Sub GrdStrutt_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GrdStrutt.CellClick
        ' parete starts as a new object but is always replaced, either by a clone from a dialog or
        ' by Nothing. Both flags default to True, so after the wall editor (column 1) both SolSx
        ' and SolDx receive the wall.
        Dim parete As New ClsPareteIris
        Dim bStrutt12 As Boolean = True, bStrutt34 As Boolean = True

        AddPonte()

        ' Column 1 opens the wall editor; any other column opens the archive dialog FrmApriPar.
        If e.ColumnIndex = 1 Then
            ' modifica parete
            With FrmParete
                .Owner = Me
                .ShowDialog()
                If Not .parete Is Nothing Then
                    ' A wall returned with no materials counts as no wall, so the node is left
                    ' unchanged.
                    If .parete.Materiali.Count = 0 Then
                        parete = Nothing
                    Else
                        parete = .parete.Clone
                    End If
                Else
                    parete = Nothing
                End If
                .Close()
                .Dispose()
            End With

        Else
            With FrmApriPar
                .Owner = Me
                ' Orientation index 1 is forced for category "C" and for "IW" with Tipo above 2.
                ' Otherwise it follows the row: row 0 gives 1 and row 1 gives 0.
                If (ponte.Cat = "C") Or (ponte.Cat = "IW" And ponte.Tipo > 2) Then
                    .cboOrient.SelectedIndex = 1
                Else
                    .cboOrient.SelectedIndex = 1 - e.RowIndex
                End If

                .ShowDialog()

                If Not .parete Is Nothing Then
                    parete = .parete.Clone
                Else
                    parete = Nothing
                End If
                ' The ticks are kept here: the form is disposed below.
                bStrutt12 = .ChkStrutt12.Checked : bStrutt34 = .ChkStrutt34.Checked
                .Close()
                .Dispose()
            End With
        End If

        If Not parete Is Nothing Then

            ' For category "C" with Tipo 4 or more, every wall is flipped outside/inside before it
            ' is placed.
            If ponte.Cat = "C" And ponte.Tipo > 3 Then
                parete.InvertiEstInt()
            End If

            ' Row 1 holds the upper or vertical structure; row 0 holds the horizontal or lower
            ' one.
            If e.RowIndex = 1 Then
                ' parete solaio superiore/solaio superiore (verticale)

                If parete.Orient = -1 Then
                    parete.InvertiEstInt()
                End If

                Select Case ponte.Cat
                    Case "C"
                        ponte.ParSup = parete
                    Case "A", "IW", "T"
                        ' The check boxes of the archive dialog decide whether SolSx, SolDx or both
                        ' receive the wall (both for a wall from "Crea struttura"). MergePar then
                        ' runs on the pair either way.
                        If bStrutt12 Then
                            ' When both boxes are ticked, SolSx and SolDx are set to the same
                            ' parete object, not to two clones.
                            ponte.SolSx = parete
                        End If
                        If bStrutt34 Then
                            ponte.SolDx = parete
                        End If
                        ponte.MergePar(ponte.SolSx, ponte.SolDx)
                    Case Else
                        ponte.SolDx = parete
                End Select
            Else
                ' parete orizzontale / solaio inferiore
                Select Case ponte.Cat
                    ' Multi-structure categories open FrmApriPar again so the user can choose
                    ' which structures receive the wall. The check-box captions are renamed first
                    ' for "S", "P" and "A".
                    Case "A", "B", "IF", "NF", "SF", "S", "P"
                        ' elementi multistrutt
                        If ponte.Cat = "S" Or ponte.Cat = "P" Then
                            frmApriPar.ChkStrutt34.Text = "Struttura 2"
                        End If
                        If ponte.Cat = "A" Then
                            FrmApriPar.ChkStrutt12.Text = "Struttura 2"
                            FrmApriPar.ChkStrutt34.Text = "Struttura 4"

                        End If

                        FrmApriPar.ShowDialog()
                        If FrmApriPar.ChkStrutt12.Checked Then
                            ' ParInf and ParSup each get their own clone, so a later change to one
                            ' does not reach the other. MergePar then runs on the pair even if
                            ' only one was replaced.
                            ponte.ParInf = parete.Clone
                        End If
                        If FrmApriPar.ChkStrutt34.Checked Then
                            ponte.ParSup = parete.Clone
                        End If
                        ponte.MergePar(ponte.ParInf, ponte.ParSup)
                        FrmApriPar.Close()
                        FrmApriPar.Dispose()
                    Case Else
                        'elementi monostrutt
                        ponte.ParInf = parete
                End Select
            End If

            ' Sizes are recalculated and the form refreshed only when a wall was placed; a
            ' cancelled dialog leaves the node as it was.
            gestFrm.CalcDim()
            Aggiorna()

        End If
    End Sub

    Private Sub PicGraf_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicGraf.MouseMove

        ' The mouse position is scaled from the current zoom Nzoom back to the base zoom Nzoom0
        ' before lookup. For example, Nzoom0 = 1, Nzoom = 2 and a mouse at (100, 50) give the grid
        ' point (50, 25).
        Dim pp As Point = New Point(CInt(Nzoom0 * e.X / Nzoom), CInt(Nzoom0 * e.Y / Nzoom))
        Dim ind() As Integer = grafica.PuntoToInd(pp)

        indOrizz = ind(0)
        indVert = ind(1)
        ' A negative index means the point lies outside the material grid; the tooltip is cleared
        ' rather than reading Mtrl out of range.
        If indOrizz < 0 Or indVert < 0 Then
            TipMat.SetToolTip(PicGraf, "")
            Exit Sub
        End If

        Dim infoMat As String = ponte.Mtrl(indOrizz, indVert).Descr & vbCrLf
        infoMat &= "Conduttività: " & ponte.Mtrl(indOrizz, indVert).Lambda.ToString("0.000") & "W/mK" & vbCrLf
        infoMat &= "Fatt. res. vapore: " & ponte.Mtrl(indOrizz, indVert).Mu.ToString
        TipMat.SetToolTip(PicGraf, infoMat)
    End Sub

    Private Sub TxtRs_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtRsiV.KeyPress, TxtRsiOa.KeyPress,
        TxtRse.KeyPress, TxtRsiOb.KeyPress
        e.KeyChar = ZenvozoUtil.Reali(e.KeyChar)
    End Sub

    ''' <summary>
    ''' Val reads only a period as the decimal separator and returns 0 for empty or non-numeric
    ''' text, so the typed text goes through ZenvozoUtil.VirgPunto first. The same holds in every
    ''' Val call below.
    ''' </summary>
    Private Sub TxtRse_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtRse.TextChanged
        AddPonte()
        ponte.Rse = Val(ZenvozoUtil.VirgPunto(TxtRse.Text))
        AggPonte()
    End Sub
    Private Sub TxtRsiV_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtRsiV.TextChanged
        AddPonte()
        ponte.RsiV = Val(ZenvozoUtil.VirgPunto(TxtRsiV.Text))
        AggPonte()
    End Sub

    Private Sub TxtRsiOa_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtRsiOa.TextChanged
        AddPonte()
        ponte.RsiOa = Val(ZenvozoUtil.VirgPunto(TxtRsiOa.Text))
        AggPonte()
    End Sub

    Private Sub TxtRsiOb_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtRsiOb.TextChanged
        AddPonte()
        ponte.RsiOb = Val(ZenvozoUtil.VirgPunto(TxtRsiOb.Text))
        AggPonte()
    End Sub

    Private Sub CboAziende_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboAziende.SelectedIndexChanged
        ' SelectedIndex is -1 while the list is cleared or empty. Picking a new supplier restarts
        ' paging at the first record.
        If CboAziende.SelectedIndex >= 0 Then
            azienda = CboAziende.SelectedItem.ToString
            iIni = 0
            ZenvozoForm.CaricaMat(GrdMat, LblNrElem, BtnSucc, catMat, azienda, provDato, iIni, nRec)
        End If
    End Sub

    Private Sub BtnSucc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSucc.Click

        ' Each press moves one page forward; with nRec = 50, iIni goes 0, 50, 100. CaricaMat
        ' receives the new start and BtnSucc, and the Previous button is enabled again.
        iIni += nRec
        ZenvozoForm.CaricaMat(GrdMat, LblNrElem, BtnSucc, catMat, azienda, provDato, iIni, nRec)


        BtnPrec.Enabled = True

    End Sub

    Private Sub BtnPrec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrec.Click

        iIni -= nRec
        ' The start is clamped at 0, and Previous is disabled on the first page. For example, with
        ' nRec = 50 and iIni = 30, iIni becomes -20, then 0.
        If iIni <= 0 Then
            iIni = 0
            BtnPrec.Enabled = False
        End If
        ZenvozoForm.CaricaMat(GrdMat, LblNrElem, BtnSucc, catMat, azienda, provDato, iIni, nRec)

    End Sub

    Private Sub ChkBcondDef_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkBcondDef.CheckedChanged

        If ChkBcondDef.Checked Then
            ponte.cli.Bdefault = 1
            ' Setting -1 first makes SelectedIndexChanged fire even when the default month is
            ' already selected. IndMese80 is 1-based, hence the - 1.
            CboMese.SelectedIndex = -1
            CboMese.SelectedIndex = prog.condInt.IndMese80 - 1
            ' With default conditions, the outdoor group cannot be edited.
            GrpEst.Enabled = False
        Else
            ponte.cli.Bdefault = 0
            GrpEst.Enabled = True
        End If

    End Sub

    Private Sub CboTerreno_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboTerreno.SelectedIndexChanged
        ' The soil handling casts ponte to ClsPonteGF, so it works only on that kind of node.
        If CboTerreno.SelectedIndex >= 0 Then
            AddPonte()
            Dim cbo As ComboBox = sender
            Dim tere As ClsTerra = CType(ponte, ClsPonteGF).terreno
            ' The soil ID is 1-based: list index 0 gives ID 1. Conductivity and vapour factor come
            ' from the item's valore and valore2.
            tere.Terra.ID = CboTerreno.SelectedIndex + 1
            tere.Terra.Lambda = CType(CboTerreno.SelectedItem, ClsCboItem).valore
            tere.Terra.Mu = CType(CboTerreno.SelectedItem, ClsCboItem).valore2
            CType(ponte, ClsPonteGF).AggTerreno()
            LblLambdaG.Text = tere.Terra.Lambda.ToString
            LblMuG.Text = tere.Terra.Mu.ToString
            AggTerreno()
        End If
    End Sub

    Private Sub CboBint_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboBint0.SelectedIndexChanged, CboBint1.SelectedIndexChanged, CboBint2.SelectedIndexChanged,
        CboBint3.SelectedIndexChanged
        Dim Cbo As ComboBox = CType(sender, ComboBox)
        ' The list index is stored reversed: index 0 gives 2, 1 gives 1 and 2 gives 0. For "IW"
        ' with Tipo above 2, 10 is added, so index 1 gives 11.
        ponte.cli.Bint(Cbo.Tag) = 2 - Cbo.SelectedIndex
        If ponte.Cat = "IW" And ponte.Tipo > 2 Then
            ponte.cli.Bint(Cbo.Tag) += 10
        End If
        ' Indoor conditions are rebuilt before the surface resistance of this side, and both come
        ' before the temperatures, U values and drawing are refreshed.
        prog.DefCondInt(IDpon)
        ponte.DefRs(Cbo.Tag)
        ScriviTemper()
        AggU()
        With grafica
            .DisegnaPonteMat(Wimg, Himg, 1, Nothing)
        End With
        PicGraf.Image = grafica.img

        ' disattiva il controllo principale quando si seleziona "non riscaldato"
        For Each ctl As Control In Cbo.Parent.Controls
            If ctl.GetType.Name = "Panel" Then
                If Cbo.SelectedIndex = 1 Then
                    ctl.Visible = True
                Else ' cbo.selectedindex = 2
                    ctl.Visible = False
                End If
            End If
        Next
    End Sub

    Private Sub TxtTrr_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.KeyChar = ZenvozoUtil.Reali(e.KeyChar)
    End Sub


    ''' <summary>
    ''' Both text boxes share this handler, so both values are read again on any change. The floor
    ''' area is copied to SolDx.Area as well.
    ''' </summary>
    Private Sub TxtAreaPer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArea.TextChanged,
        txtPerimetro.TextChanged
        AddPonte()

        Dim tere As ClsTerra = CType(ponte, ClsPonteGF).terreno
        tere.Pavimento.Area = Val(ZenvozoUtil.VirgPunto(txtArea.Text))
        tere.Muri(0).P = Val(ZenvozoUtil.VirgPunto(txtPerimetro.Text))
        ponte.SolDx.Area = tere.Pavimento.Area
        AggTerreno()

    End Sub

    Private Sub AggTerreno()
        Dim tere As ClsTerra = CType(ponte, ClsPonteGF).terreno

        ' CalcLs runs before AggPonte and before the labels are filled, so B, D and both Ub values
        ' shown are the recalculated ones.
        tere.CalcLs()
        AggPonte()
        LblB.Text = tere.B.ToString("0.00")
        lblD.Text = tere.Pavimento.D.ToString("0.00")
        LblUbf.Text = tere.Pavimento.Ub.ToString("0.000")
        LblUbw.Text = tere.Muri(0).Ub.ToString("0.000")

    End Sub
    Private Sub MnuCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCol.Click
        AddPonte()
        Dim mat As ClsMateriale
        Dim Col As Color
        Dim ColDial As New ColorDialog
        ' Cancelling the colour dialog changes nothing. Otherwise every selected cell in
        ' grafica.SelMat gets the colour, each material is written back into Mtrl, and the picture
        ' is redrawn once.
        If ColDial.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            Col = ColDial.Color
            For Each ind As Integer() In grafica.SelMat
                mat = ponte.Mtrl(ind(0), ind(1))
                mat.Colore = Col
                ponte.Mtrl(ind(0), ind(1)) = mat
            Next
            grafica.DisegnaPonteMat(Wimg, Himg, 1, Nothing)
            PicGraf.Image = grafica.img
        End If
    End Sub

    Private Sub BtnUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUndo.Click

        ' When IDvers equals ponti.Count, AddPonte is called and IDvers steps back one extra place
        ' before the usual step back.
        If IDvers = ponti.Count Then
            AddPonte()
            IDvers -= 1
        End If

        IDvers -= 1
        ' A clone of the chosen version replaces both the form's ponte and the project entry;
        ' IDpon is 1-based. AssociaPonteGrafForm then runs before Aggiorna.
        ponte = ponti(IDvers).Clone
        prog.ponti(IDpon - 1) = ponte
        AssociaPonteGrafForm()

        Aggiorna()
        ' Undo stops at the oldest version, index 0, and any Undo leaves something to Redo.
        If IDvers = 0 Then
            BtnUndo.Enabled = False
        End If
        BtnRedo.Enabled = True
    End Sub


    Private Sub BtnRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRedo.Click
        IDvers += 1
        ' Undo leaves the shown version at ponti(IDvers), so Redo loads the next one and
        ' disables itself on the newest, ponti.Count - 1.
        ponte = ponti(IDvers).Clone
        ' As in Undo, the project slot and the drawing are set to the clone before the form is
        ' refreshed.
        prog.ponti(IDpon - 1) = ponte
        AssociaPonteGrafForm()
        Aggiorna()
        BtnUndo.Enabled = True
        If IDvers = ponti.Count - 1 Then BtnRedo.Enabled = False
    End Sub

    Private Sub BtnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnInfo.Click
        MessageBox.Show("Il calcolo tiene conto della geometria e degli angoli descritti nel nodo ed è condotto in " &
             "assenza di mobili, tende o controsoffitti." & vbCrLf & "Nel caso si voglia considerare l’effetto di questi " &
             "fattori per le verifiche igrotermiche superficiali la norma UNI EN ISO 13788:2013 suggerisce di utilizzare " &
             "un fattore di Rsi pari a 0.25 m²K/W.", "Resistenza Rsi", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub TxtAmb_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtUr3.KeyPress, TxtUr2.KeyPress, TxtUr1.KeyPress, TxtUr0.KeyPress,
        TxtT3.KeyPress, TxtT2.KeyPress, TxtT1.KeyPress, TxtT0.KeyPress
        e.KeyChar = ZenvozoUtil.Reali(e.KeyChar)
    End Sub

    Private Sub BtnInfoMat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnInfoMat.Click
        MessageBox.Show("Dati editabili del materiale selezionato/creato." & vbCrLf &
            "Per inserire il materiale selezionare il comando «inserisci materiale» dal tasto destro del mouse.", "Materiale in uso", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub BtnBtr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBtr3.Click, BtnBtr2.Click, BtnBtr1.Click, BtnBtr0.Click
        MessageBox.Show("Il coefficiente btr è il fattore di temperatura indicato nella norma UNI/TS 11300-1 per ipotizzare la temperatura di un ambiente non riscaldato. " &
            "Il coefficiente btr può assumere un valore tra 0 e 1, può essere richiamato da tendina per alcuni valori standard suggeriti dalla norma oppure può essere inserito dall’utente." &
                            vbCrLf & "La temperatura dell’ambiente è ricavata come:" &
                            vbCr & "Temperatura = θᵢ x (1 - btr) + (θₑ x btr)" &
                            vbCr & "L’umidità relativa dell’ambiente è ricavata come media tra l’umidità esterna del mese critico e l’umidità interna (il valore suggerito può essere modificato dall’utente).", "Info btr", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' BambNrisc is the 1-based list index, and Btr is taken from the item's valore. The btr text
    ''' box next to the combo is then rewritten, and so are the TxtT boxes one container level up.
    ''' </summary>
    Private Sub CboBtr_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboBtr3.SelectedIndexChanged, CboBtr2.SelectedIndexChanged, CboBtr1.SelectedIndexChanged, CboBtr0.SelectedIndexChanged
        Dim cbo As ComboBox = CType(sender, ComboBox)
        ponte.cli.BambNrisc(cbo.Tag) = cbo.SelectedIndex + 1
        ponte.cli.Btr(cbo.Tag) = CType(cbo.SelectedItem, ClsCboItem).valore
        For Each ctl As Control In cbo.Parent.Controls
            If ctl.GetType.Name = "TextBox" Then
                ctl.Text = ponte.cli.Btr(cbo.Tag).ToString
            End If
        Next

        For Each ctl As Control In cbo.Parent.Parent.Controls
            ' Controls whose names start with "TxtT" show this side's temperature with one
            ' decimal.
            If ctl.Name.Substring(0, 4) = "TxtT" Then
                ctl.Text = ponte.cli.Temper(cbo.Tag).ToString("0.0")
            End If
        Next

    End Sub

    Private Sub BtnSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSalva.Click
        Salva(IDpon)
    End Sub

    Private Sub TxtT_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtT3.KeyUp, TxtT2.KeyUp, TxtT1.KeyUp, TxtT0.KeyUp
        Dim TB As TextBox = CType(sender, TextBox)
        ' A temperature change recomputes the surface resistance of all four sides, 0 to 3, not
        ' only the edited one, and then the U values.
        ponte.cli.Temper(TB.Tag) = Val(ZenvozoUtil.VirgPunto(TB.Text))
        For i As Integer = 0 To 3
            ponte.DefRs(i)
        Next
        AggU()
    End Sub

    Private Sub BtnC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnC.Click
        FrmInfoContro.ShowDialog()
    End Sub

    Private Sub PicGraf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicGraf.Click

    End Sub
    Private Sub TxtUr_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtUr3.KeyUp, TxtUr2.KeyUp, TxtUr1.KeyUp, TxtUr0.KeyUp

        Dim TB As TextBox = CType(sender, TextBox)
        ' Humidity is stored through ponte.cli's default indexer, using the box's Tag as the key.
        ponte.cli(TB.Tag) = Val(ZenvozoUtil.VirgPunto(TB.Text))
    End Sub

    Private Sub FrmDefPonte_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub GroupBox4_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox4.Enter

    End Sub

    Private Sub TxtBtr0_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtBtr3.KeyUp, TxtBtr2.KeyUp, TxtBtr1.KeyUp, TxtBtr0.KeyUp

        Dim TB As TextBox = CType(sender, TextBox)

        ' btr must lie from 0 to 1 inclusive: "1" is accepted and "1.2" is rejected. A rejected
        ' value shows a message and leaves the stored Btr and the temperatures unchanged.
        If CDbl(Val(ZenvozoUtil.VirgPunto(TB.Text))) < 0.0 Or CDbl(Val(ZenvozoUtil.VirgPunto(TB.Text))) > 1.0 Then
            MessageBox.Show("Valore di btr non valido.", "Errore", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ponte.cli.Btr(TB.Tag) = Val(ZenvozoUtil.VirgPunto(TB.Text))

        ' After a valid btr, the temperature boxes in the grandparent container are refreshed from
        ' ponte.cli.Temper.
        For Each ctl As Control In TB.Parent.Parent.Controls
            If ctl.Name.Substring(0, 4) = "TxtT" Then
                ctl.Text = ponte.cli.Temper(TB.Tag).ToString("0.0")
            End If
        Next
    End Sub

    Private Sub CtmMat_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CtmMat.Opening

    End Sub

    Private Sub TabPage4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage4.Click

    End Sub

    Private Sub TxtBtr1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtBtr1.TextChanged

    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub GrdMat_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GrdMat.CellContentClick

    End Sub

    Private Sub TxtBtr3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtBtr3.KeyPress, TxtBtr2.KeyPress, TxtBtr1.KeyPress, TxtBtr0.KeyPress
        e.KeyChar = ZenvozoUtil.Reali(e.KeyChar)
    End Sub

    Private Sub PicGraf_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicGraf.Paint

    End Sub

    Private Sub PnlGraf_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlGraf.Paint

    End Sub
End Class
