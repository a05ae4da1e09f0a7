' Keeps the bridge form's grids, tabs and picture in step with the current `ponte` object and its
' climate data `cli`. CaricaU sets only the layout: which rows of GrdStrutt and GrdU are visible
' and how they are labelled, chosen from the category code `ponte.Cat`. AggU then writes
' thicknesses and U values into those same rows, or, for "SN", fills GrdRT with resistances
' instead. Aggiorna rebuilds the thickness grids from `gestFrm` and ends in AggPonte, which
' recalculates thicknesses, calls AggU and redraws the image. CaricaCondCont sets the environment
' tabs from `Bint` and puts the user's last inputs back unless default conditions are selected.
Option Strict On

Imports it.zenvozo.base

Partial Public Class FrmDefPonte
    Inherits System.Windows.Forms.Form

#Region "Variabili private"

#End Region

#Region "Procedure e funzioni"

    ''' <summary>
    ''' Shows nothing but layout, so it must run for the current category before AggU writes values,
    ''' otherwise rows hidden by a previous category would stay hidden or wrongly labelled.
    ''' </summary>
    Private Sub CaricaU()

        'visualizza la griglia U e nasconde la griglia della resistenza totale
        GrdU.Visible = True
        GrdRT.Visible = False


        'rende visibili tutte le righe della griglia delle caratteristiche delle strutture
        GrdStrutt.Rows(0).Visible = True
        ' Both rows are made visible first because the form can be reloaded with a different
        ' category, and some cases below hide one of them; a category not listed keeps the headers
        ' set by the previous call.
        GrdStrutt.Rows(1).Visible = True

        '*** imposta il carattere di denominazione delle strutture e delle chiusure
        Select Case ponte.Cat
            Case "A"
                GrdStrutt.Rows(0).HeaderCell.Value = "Seleziona struttura 2-4"
                GrdStrutt.Rows(1).HeaderCell.Value = "Seleziona struttura 1-3"

            Case "B", "IF", "NF", "SF"
                GrdStrutt.Rows(0).HeaderCell.Value = "Seleziona struttura 1-3"
                GrdStrutt.Rows(1).HeaderCell.Value = "Seleziona struttura 2"

            Case "GF", "PP", "R", "BW1", "C"
                GrdStrutt.Rows(0).HeaderCell.Value = "Seleziona struttura 1"
                GrdStrutt.Rows(1).HeaderCell.Value = "Seleziona struttura 2"

            Case "IW", "T"
                GrdStrutt.Rows(0).HeaderCell.Value = "Seleziona struttura 2"
                GrdStrutt.Rows(1).HeaderCell.Value = "Seleziona struttura 1-3"

            ' BW2 keeps only row 1, while P, S, W and SN keep only row 0, so AggU's values for the
            ' hidden row are never seen.
            Case "BW2"
                'elimino la prima delle due strutture che non serve
                GrdStrutt.Rows(0).Visible = False

                'modifico il nome di quella che deve rimanere
                GrdStrutt.Rows(1).HeaderCell.Value = "Seleziona struttura 2"

            Case "P"
                GrdStrutt.Rows(0).HeaderCell.Value = "Seleziona struttura 1-2"

                'elimino la seconda delle due strutture che non serve
                GrdStrutt.Rows(1).Visible = False

            Case "S", "W"
                GrdStrutt.Rows(0).HeaderCell.Value = "Seleziona struttura 1"
                GrdStrutt.Rows(1).Visible = False

            Case "SN"
                GrdStrutt.Rows(0).HeaderCell.Value = "Seleziona struttura principale"
                GrdStrutt.Rows(1).Visible = False

        End Select

        'abilita la visualizzazione di tutte le righe della griglia dei parametri
        GrdU.Rows(0).Visible = True
        GrdU.Rows(1).Visible = True
        GrdU.Rows(2).Visible = True
        ' All four rows are re-enabled for the same reason as above; "A" is absent from the Select
        ' below, so it keeps all four rows, matching the four rows AggU fills for it.
        GrdU.Rows(3).Visible = True

        'Nasconde le righe non necessarie
        Select Case ponte.Cat
            ' These categories show three rows, the PP group two, matching the rows AggU fills for
            ' each.
            Case "B", "IF", "NF", "SF", "BW1", "BW2", "T", "IW"
                'in questi casi si elimina l'ultima riga
                GrdU.Rows(3).Visible = False

            Case "PP", "R", "P", "S", "C", "W", "GF"
                'in questi casi si eliminano le ultime due righe
                GrdU.Rows(2).Visible = False
                GrdU.Rows(3).Visible = False

            ' SN undoes the visibility set at the top: GrdU is hidden and GrdRT shown, since AggU
            ' writes only GrdRT for this category.
            Case "SN"
                'nasconde la griglia
                GrdU.Visible = False

                'rende visibile il grid della resistenza totale
                GrdRT.Visible = True


        End Select

    End Sub


    ''' <summary>
    ''' A value of -1 in `Bint(i)` marks environment i as unused, and it drives how many environment
    ''' tabs exist: two, three or four.
    ''' </summary>
    Private Sub CaricaCondCont()

        Dim cli As ClsClimaPonte
        Dim TestO As Double
        Dim UrEsterna As Double
        Dim AppTemp(3) As Double
        Dim AppUr(3) As Double
        Dim int As Integer

        cli = ponte.cli

        'abilita o disabilita le schede del grid in base al numero degli ambienti

        If cli.Bint(3) = -1 Then

            'elimina la scheda in quanto solo tre ambienti
            If TabAmb.TabPages.Count = 4 Then
                TabAmb.TabPages.Remove(TpgAmb4)
            End If

            ' Example: Bint(3) = -1 and Bint(2) = -1 leaves two tabs; Bint(3) = -1 with Bint(2)
            ' used leaves three; Bint(3) used gives four.
            If cli.Bint(2) = -1 Then


                If TabAmb.TabPages.Count = 3 Then
                    TabAmb.TabPages.Remove(TpgAmb3)
                End If
            Else
                If TabAmb.TabPages.Count = 2 Then
                    TabAmb.TabPages.Add(TpgAmb3)
                End If
            End If
        Else

            ' When only two tabs exist, TpgAmb3 is added first, which makes Count 3, so the next
            ' If then appends TpgAmb4 after it and the tab order stays 1-2-3-4.
            If TabAmb.TabPages.Count = 2 Then
                TabAmb.TabPages.Add(TpgAmb3)
            End If
            If TabAmb.TabPages.Count = 3 Then
                TabAmb.TabPages.Add(TpgAmb4)
            End If

        End If

        ' Copies of the outdoor and the four indoor values are taken before the checkbox and month
        ' combo are set, because the restore below writes these copies back after those
        ' assignments.
        TestO = cli.Test
        UrEsterna = cli.UrEst

        'memorizza i valori dell'ultimo input prima di caricare quelli di default
        For int = 0 To 3
            AppTemp(int) = cli.Temper(int)
            AppUr(int) = cli.Ur(int)
        Next

        If ponte.cli.Bdefault = 1 Then

            ChkBcondDef.Checked = True
            ' The handler is called explicitly, with Nothing for sender and e, so the default
            ' conditions are applied even when Checked was already True and no change event fires.
            ChkBcondDef_CheckedChanged(Nothing, Nothing)
        Else
            ChkBcondDef.Checked = False
            ' IndMese 0 means no month stored, so the fallback `prog.condInt.IndMese80` is used;
            ' the combo index is the month number minus 1, e.g. IndMese 3 selects index 2.
            If cli.IndMese = 0 Then
                CboMese.SelectedIndex = prog.condInt.IndMese80 - 1
            Else
                CboMese.SelectedIndex = cli.IndMese - 1
            End If

            ' The outdoor pair is written back only when the saved humidity is positive; with 0 or
            ' less, whatever values cli holds after the month selection are kept.
            If UrEsterna > 0 Then
                cli.Test = TestO
                cli.UrEst = UrEsterna

            End If

            'ripristina i valori dell'ultimo input
            For int = 0 To 3
                ' Only environments with Bint > 0 get their saved values back; unused (-1) and
                ' zero entries keep what cli currently holds.
                If cli.Bint(int) > 0 Then
                    cli.Temper(int) = AppTemp(int)
                    cli.Ur(int) = AppUr(int)
                End If

            Next

        End If

        ' Clears only the local reference; the climate object stays attached to `ponte.cli`.
        cli = Nothing

        'carica le temperature nel grid
        ScriviTemper()

        With ponte
            'poi carica le resistenze
            Me.TxtRse.Text = .Rse.ToString
            Me.TxtRsiV.Text = .RsiV.ToString
            Me.TxtRsiOa.Text = .RsiOa.ToString
            Me.TxtRsiOb.Text = .RsiOb.ToString





        End With

    End Sub

    'G10Giu07: sostituisce: Sub CaricaSpessParSup()

    Private Sub Aggiorna()

        ' The horizontal grid is rebuilt with its columns, because their number follows DimOrizz;
        ' the vertical grid keeps its existing columns and only its rows are rebuilt.
        Dim appGrid As DataGridView
        Dim numcolonne As Integer
        Dim i, j As Integer

        'Spessore delle strutture


        appGrid = GrdSpessOrizz
        ' Rows are cleared before columns, and both are rebuilt every call, so the grid always
        ' reflects gestFrm rather than earlier edits.
        appGrid.Rows.Clear()
        appGrid.Columns.Clear()

        numcolonne = gestFrm.DimOrizz

        ' Example: DimOrizz = 3 adds columns colOrizz1..colOrizz3 headed "1", "2", "3" at indices
        ' 0..2, hence the i - 1 indexing.
        For i = 1 To numcolonne

            appGrid.Columns.Add("colOrizz" & i, i.ToString)
            appGrid.Columns(i - 1).Width = 60
            appGrid.Columns(i - 1).DefaultCellStyle.BackColor = Color.LightYellow
        Next

        ' The single thickness row exists only when there is at least one column; with DimOrizz =
        ' 0 the grid is left empty.
        If gestFrm.DimOrizz > 0 Then
            appGrid.Rows.Add()
            appGrid.Rows(0).HeaderCell.Value = "Spessore [m]"

            For j = 0 To gestFrm.DimOrizz - 1
                appGrid.Rows(0).Cells(j).Value = gestFrm.SpessOrizz(j)
            Next
        End If

        appGrid = Nothing

        'Spessori Verticali
        'ISGG 1.1.0.2 G20Apr16
        appGrid = GrdSpessVert

        appGrid.Rows.Clear()
        If gestFrm.DimVert > 0 Then
            ' Rows.Add(n) adds all n rows in one call; e.g. DimVert = 2 gives rows headed "1" and
            ' "2" holding SpessVert(0) and SpessVert(1) in column 0, so the grid must already have
            ' that column.
            appGrid.Rows.Add(gestFrm.DimVert)

            For i = 0 To gestFrm.DimVert - 1
                appGrid.Rows(i).HeaderCell.Value = (i + 1).ToString
                appGrid.Rows(i).Cells(0).Value = gestFrm.SpessVert(i)
            Next
        End If

        appGrid = Nothing

        ' Runs after both grids are rebuilt so the recalculation and redraw follow the latest
        ' values.
        AggPonte()

    End Sub

    Private Sub AggU()
        '
        'descrizione:
        '   aggiorna per le varie casistiche i valori della trasmittanza e degli spessori
        '   della griglia U.
        '   Gestisce anche la resistenza termica totale in caso di 
        '   struttura a soletta Non Ventilata
        '

        '*** tratta il caso della soletta NV
        If ponte.Cat = "SN" Then
            'ISGG 1.2.0.3
            Dim PonteSN = CType(ponte, ClsPonteSN)

            '...calcola la Rt
            PonteSN.CalcR()

            ' The five GrdRT rows get R1T, R2T, RT, the ratio RappR and the error ErrR to two
            ' decimals; the limits 1.5 and 20% are only appended as text, not checked here.
            With GrdRT
                .Rows(0).Cells(0).Value = PonteSN.R1T.ToString("0.00") & " m²K/W"
                .Rows(1).Cells(0).Value = PonteSN.R2T.ToString("0.00") & " m²K/W"
                .Rows(2).Cells(0).Value = PonteSN.RT.ToString("0.00") & " m²K/W"
                .Rows(3).Cells(0).Value = PonteSN.RappR.ToString("0.00") & " (< 1.5)"
                .Rows(4).Cells(0).Value = PonteSN.ErrR.ToString("0.00") & " % (< 20%)"
            End With

            ' Leaves before GrdU is touched, since CaricaU hides it for SN.
            Exit Sub

        End If

        'ISGG 1.2.0.0 G27Apr23
        GrdU.Rows(2).HeaderCell.Value = "Struttura 3"

        ' Row 2's header is reset before the Select because the GF case may rename it "Parete
        ' controterra"; without the reset, the next category would keep that label.
        Select Case ponte.Cat
            Case "A"
                GrdU.Rows(0).Cells(0).Value = ponte.SpessSolSx.ToString("0.000")


                GrdU.Rows(0).Cells(1).Value = ponte.SolSx.U.ToString("0.000")


                GrdU.Rows(1).Cells(0).Value = ponte.SpessParInf.ToString("0.000")
                GrdU.Rows(1).Cells(1).Value = ponte.ParInf.U.ToString("0.000")


                GrdU.Rows(2).Cells(0).Value = ponte.SpessSolDx.ToString("0.000")
                GrdU.Rows(2).Cells(1).Value = ponte.SolDx.U.ToString("0.000")

                GrdU.Rows(3).Cells(0).Value = ponte.SpessParSup.ToString("0.000")
                GrdU.Rows(3).Cells(1).Value = ponte.ParSup.U.ToString("0.000")

            ' Depending on category, thickness comes either from a `ponte.Spess...` property or
            ' from the wall object's own Spess through ClsPareteBase; the choice per case is fixed
            ' here, and IW and GF show two decimals instead of three.
            Case "B", "IF", "NF", "SF", "BW2"


                GrdU.Rows(0).Cells(0).Value = ponte.SpessParInf.ToString("0.000")
                GrdU.Rows(0).Cells(1).Value = ponte.ParInf.U.ToString("0.000")


                GrdU.Rows(1).Cells(0).Value = CType(ponte.SolDx, ClsPareteBase).Spess.ToString("0.000")
                GrdU.Rows(1).Cells(1).Value = ponte.SolDx.U.ToString("0.000")

                GrdU.Rows(2).Cells(0).Value = ponte.SpessParSup.ToString("0.000")
                GrdU.Rows(2).Cells(1).Value = ponte.ParSup.U.ToString("0.000")

            Case "BW1"


                GrdU.Rows(0).Cells(0).Value = CType(ponte.ParInf, ClsPareteBase).Spess.ToString("0.000")
                GrdU.Rows(0).Cells(1).Value = ponte.ParInf.U.ToString("0.000")


                GrdU.Rows(1).Cells(0).Value = CType(ponte.SolDx, ClsPareteBase).Spess.ToString("0.000")
                GrdU.Rows(1).Cells(1).Value = ponte.SolDx.U.ToString("0.000")

                GrdU.Rows(2).Cells(0).Value = ponte.SpessParSup.ToString("0.000")
                GrdU.Rows(2).Cells(1).Value = ponte.ParSup.U.ToString("0.000")


            Case "IW"


                GrdU.Rows(0).Cells(0).Value = CType(ponte.SolSx, ClsPareteBase).Spess.ToString("0.00")
                GrdU.Rows(0).Cells(1).Value = ponte.SolSx.U.ToString("0.000")


                GrdU.Rows(1).Cells(0).Value = CType(ponte.ParInf, ClsPareteBase).Spess.ToString("0.00")
                GrdU.Rows(1).Cells(1).Value = ponte.ParInf.U.ToString("0.000")


                GrdU.Rows(2).Cells(0).Value = CType(ponte.SolDx, ClsPareteBase).Spess.ToString("0.00")
                GrdU.Rows(2).Cells(1).Value = ponte.SolDx.U.ToString("0.000")

            Case "T"
                GrdU.Rows(0).Cells(0).Value = ponte.SpessSolSx.ToString("0.000")


                GrdU.Rows(0).Cells(1).Value = ponte.SolSx.U.ToString("0.000")


                GrdU.Rows(1).Cells(0).Value = CType(ponte.ParInf, ClsPareteBase).Spess.ToString("0.000")
                GrdU.Rows(1).Cells(1).Value = ponte.ParInf.U.ToString("0.000")

                GrdU.Rows(2).Cells(0).Value = ponte.SpessSolDx.ToString("0.000")
                GrdU.Rows(2).Cells(1).Value = ponte.SolDx.U.ToString("0.000")

            Case "GF"


                GrdU.Rows(0).Cells(0).Value = CType(ponte.ParInf, ClsPareteBase).Spess.ToString("0.00")
                GrdU.Rows(0).Cells(1).Value = ponte.ParInf.U.ToString("0.000")

                ' For GF the second row describes the ground floor from `terreno`, and shows its
                ' Ub instead of a U value.
                GrdU.Rows(1).Cells(0).Value = CType(ponte, ClsPonteGF).terreno.Pavimento.Spess.ToString("0.00")
                GrdU.Rows(1).Cells(1).Value = CType(ponte, ClsPonteGF).terreno.Pavimento.Ub.ToString("0.000")

                '-----------------------------------------------------------
                'Riquadro controterra
                '-----------------------------------------------------------
                If CType(ponte, ClsPonteGF).terreno.Muri(0).Ub > 0 Then

                    ' Row 2 is shown only when the first below-ground wall has Ub > 0; its
                    ' thickness is taken from ParSup, and otherwise the row is hidden, as CaricaU
                    ' already does for GF.
                    GrdU.Rows(2).Visible = True

                    GrdU.Rows(2).HeaderCell.Value = "Parete" & vbCrLf &
                                                            "controterra"

                    'ISGG 5.1.0.3 G22Set23
                    GrdU.Rows(2).Cells(0).Value = CType(ponte.ParSup, ClsPareteBase).Spess.ToString("0.00")
                    GrdU.Rows(2).Cells(1).Value = CType(ponte, ClsPonteGF).terreno.Muri(0).Ub.ToString("0.000")
                Else
                    GrdU.Rows(2).Visible = False
                End If

            ' Only rows 0 and 1 are filled for PP and R, matching the two rows CaricaU leaves
            ' visible.
            Case "PP", "R"
                GrdU.Rows(0).Cells(0).Value = CType(ponte.ParInf, ClsPareteBase).Spess.ToString("0.000")
                GrdU.Rows(0).Cells(1).Value = ponte.ParInf.U.ToString("0.000")


                GrdU.Rows(1).Cells(0).Value = CType(ponte.SolDx, ClsPareteBase).Spess.ToString("0.000")
                GrdU.Rows(1).Cells(1).Value = ponte.SolDx.U.ToString("0.000")

            Case "C"
                GrdU.Rows(0).Cells(0).Value = CType(ponte.ParInf, ClsPareteBase).Spess.ToString("0.000")


                GrdU.Rows(0).Cells(1).Value = ponte.ParInf.U.ToString("0.000")


                GrdU.Rows(1).Cells(0).Value = CType(ponte.ParSup, ClsPareteBase).Spess.ToString("0.000")
                GrdU.Rows(1).Cells(1).Value = ponte.ParSup.U.ToString("0.000")
            Case "P", "S"
                GrdU.Rows(0).Cells(0).Value = ponte.SpessParInf.ToString("0.000")
                GrdU.Rows(0).Cells(1).Value = ponte.ParInf.U.ToString("0.000")

                GrdU.Rows(1).Cells(0).Value = ponte.SpessParSup.ToString("0.000")
                GrdU.Rows(1).Cells(1).Value = ponte.ParSup.U.ToString("0.000")

            Case "W"
                GrdU.Rows(0).Cells(0).Value = CType(ponte.ParInf, ClsPareteBase).Spess.ToString("0.000")
                GrdU.Rows(0).Cells(1).Value = ponte.ParInf.U.ToString("0.000")


                GrdU.Rows(1).Cells(0).Value = ponte.SpessParSup.ToString("0.000")
                GrdU.Rows(1).Cells(1).Value = ponte.ParSup.U.ToString("0.000")

        End Select


    End Sub

    ''' <summary>
    ''' CalcSpess runs first so that the thickness values AggU reads, and the drawing uses, are
    ''' recalculated from the current data.
    ''' </summary>
    Private Sub AggPonte()

        ponte.CalcSpess()

        'aggiorna la griglia delle resistenze
        AggU()

        'aggiorna l'immagine
        grafica.DisegnaPonteMat(Wimg, Himg, 1, Nothing)

        ' The picture is assigned only after DisegnaPonteMat has redrawn `grafica.img` at Wimg by
        ' Himg, so the form shows the updated drawing.
        PicGraf.Image = grafica.img

    End Sub
#End Region

End Class
