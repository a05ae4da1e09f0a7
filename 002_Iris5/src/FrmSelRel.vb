''' <summary>
''' Report of the project (a MigraDoc document saved as RTF): the project data, the climate and, for
''' each bridge ticked in the list, its category, boundary conditions, drawings and results as FrmRis
''' shows them. FrmMainIris opens it from "Relazione progetto" (IDpon 0: every bridge ticked) or from
''' the "Relazione" node of a bridge (IDpon: that bridge ticked).
''' </summary>
Public Class FrmSelRel

    ''' <summary>
    ''' Index in prog.ponti of each item of ClbPonti. Only calculated bridges (L2d not 0, as
    ''' FrmMainIris tells them) are listed, since the report shows results.
    ''' </summary>
    Private indPonti As New List(Of Integer)

    Sub New()
        InitializeComponent()
        ColForm(Me, My.Resources.iris, applCol)
    End Sub

    ''' <summary>
    ''' The default instance is shown again for every report, so the list is rebuilt each time.
    ''' </summary>
    Private Sub FrmSelRel_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Exit Sub
        ClbPonti.Items.Clear()
        indPonti.Clear()
        For i As Integer = 0 To prog.ponti.Count - 1
            If prog.ponti(i).L2d <> 0 Then
                indPonti.Add(i)
                ClbPonti.Items.Add((i + 1).ToString & " - " & prog.ponti(i).descr, IDpon = 0 Or IDpon = i + 1)
            End If
        Next
    End Sub

    Private Sub BtnCrea_Click(sender As Object, e As EventArgs) Handles BtnCrea.Click
        Dim scelti As New List(Of Integer)
        For Each i As Integer In ClbPonti.CheckedIndices
            scelti.Add(indPonti(i))
        Next
        Dim sdFile As New SaveFileDialog()
        sdFile.Filter = "Documento RTF (*.rtf)|*.rtf"
        sdFile.FileName = prog.descr
        If sdFile.ShowDialog(Me) = DialogResult.Cancel Then Exit Sub
        Cursor = Cursors.WaitCursor
        ScriviRelazione(sdFile.FileName, scelti)
        Cursor = Cursors.Default
        MessageBox.Show("Relazione salvata")
        Close()
    End Sub

    Private Sub BtnAnnulla_Click(sender As Object, e As EventArgs) Handles BtnAnnulla.Click
        Close()
    End Sub

    ''' <summary>
    ''' Writes the report of prog with the bridges of prog.ponti at the given 0-based indices, in
    ''' that order. The drawings go to PNG files in the temp folder IrisRel, which the RTF embeds.
    ''' </summary>
    Public Shared Sub ScriviRelazione(ByVal nomeFile As String, ByVal indici As IEnumerable(Of Integer))
        Dim doc As New MigraDoc.DocumentObjectModel.Document
        ZenvozoRtfRep.DefinisciStili(doc)
        Dim sec As MigraDoc.DocumentObjectModel.Section = doc.LastSection
        Dim datiProg As New ClsProg With {.Descr = prog.descr, .Anagr = prog.anagr}
        datiProg.DefinisciPieDiPagina(sec)
        sec.AddParagraph("RELAZIONE DI CALCOLO DEI PONTI TERMICI", "Heading1")
        datiProg.ScriviDatiProg(sec)
        ScriviClima(sec)
        Dim cartella As String = IO.Path.Combine(IO.Path.GetTempPath, "IrisRel")
        IO.Directory.CreateDirectory(cartella)
        For Each i As Integer In indici
            ScriviPonte(sec, prog.ponti(i), i + 1, cartella)
        Next
        Dim rtf As New MigraDoc.RtfRendering.RtfDocumentRenderer
        rtf.Render(doc, nomeFile, cartella)
    End Sub

    ''' <summary>
    ''' Outdoor climate as FrmClimaEst shows it and indoor conditions as FrmClimaInt shows them.
    ''' </summary>
    Private Shared Sub ScriviClima(sec As MigraDoc.DocumentObjectModel.Section)
        sec.AddParagraph()
        sec.AddParagraph("DATI CLIMATICI", "Heading2")
        Dim tab As MigraDoc.DocumentObjectModel.Tables.Table = NuovaTab(sec)
        With prog.clima
            Dim cmd As New OleDb.OleDbCommand("SELECT comune FROM comuni WHERE ID = ?", .ConnCli)
            cmd.Parameters.AddWithValue("@ID", .IDcomune)
            ' Before a municipality is chosen (IDcomune 0) the province stands for it.
            Dim comune As Object = cmd.ExecuteScalar
            Riga(tab, "Località", If(comune Is Nothing, .Prov, comune.ToString) & " (" & .Sigla & ")")
            Riga(tab, "Altitudine s.l.m.", .Alt.ToString("0") & " m")
            Riga(tab, "Fonte dei dati climatici", If(.IndNorma = 0, "UNI 10349:1994", "UNI 10349:2016") & ", provincia di riferimento " & .SiglaRif)
            Riga(tab, "Gradi giorno", .GG.ToString("0") & " (" & If(.IndGG = 0, "DPR 412/93", "UNI 10349:2016") & "), zona climatica " & .Zc)
            Riga(tab, "Temperatura esterna di progetto", .Tprog.ToString("0.0") & " °C")
        End With
        With prog.condInt
            Select Case .TipoCalcSup
                Case 0
                    Riga(tab, "Condizioni interne (UNI EN ISO 13788)", "Classe di concentrazione di vapore " & .IndClass & " - " & ZenvozoStringhe.SclassiVap(.IndClass))
                Case 1
                    Riga(tab, "Condizioni interne (UNI EN ISO 13788)", "Temperatura interna e umidità interna relativa costanti (" & .Tint & " °C - " & .PhiI & " %)")
                Case 2
                    Riga(tab, "Condizioni interne (UNI EN ISO 13788)", "Ricambio d'aria: " & .RicAria & " vol/h e produzione di vapore: " & .G & " kg/h")
            End Select
            Riga(tab, "Mese critico per la formazione di muffa (80%)", If(.IndMese80 = 0, "-", Mese(.IndMese80)))
            Riga(tab, "Fattore di temperatura di progetto fRsi,max (80%)", .FrsiMax80.ToString("0.000"))
            Riga(tab, "Mese critico per la condensa superficiale (100%)", If(.IndMese100 = 0, "-", Mese(.IndMese100)))
        End With
        sec.AddParagraph()
        tab = NuovaTab(sec, {"Mese", "Temperatura esterna [°C]", "Umidità rel. esterna [%]", "Temperatura interna [°C]", "Umidità rel. interna [%]"})
        For m As Integer = 1 To 12
            Riga(tab, Mese(m), prog.clima.Te(m).ToString("0.0"), (prog.clima.Urel(m) * 100).ToString("0"),
                  prog.condInt.Ti(m).ToString("0.0"), (prog.condInt.URi(m) * 100).ToString("0"))
        Next
    End Sub

    ''' <summary>
    ''' One bridge on a new page: data and boundary conditions as FrmDefPonte holds them, the
    ''' drawings in the order FrmRis makes them, then its results.
    ''' </summary>
    Private Shared Sub ScriviPonte(sec As MigraDoc.DocumentObjectModel.Section, po As ClsPonte, n As Integer, cartella As String)
        sec.AddPageBreak()
        sec.AddParagraph("PONTE TERMICO " & n & " - " & po.descr, "Heading2")
        Dim tab As MigraDoc.DocumentObjectModel.Tables.Table = NuovaTab(sec)
        Riga(tab, "Descrizione", po.descr)
        Riga(tab, "Categoria", ZenvozoUtil.NomeCatPonti(po.Cat) & " (" & po.Cat & ", tipo " & po.Tipo & ")")

        sec.AddParagraph("Condizioni al contorno", "Heading3")
        tab = NuovaTab(sec)
        With po.cli
            ' As ModXml writes it: 0 no month, 13 the design temperature.
            Select Case .IndMese
                Case 0
                    Riga(tab, "Mese di calcolo", "-")
                Case 13
                    Riga(tab, "Mese di calcolo", "Temperatura di progetto")
                Case Else
                    Riga(tab, "Mese di calcolo", Mese(.IndMese) & If(.IndMese = prog.condInt.IndMese80, " (peggiore)", ""))
            End Select
            Riga(tab, "Condizioni esterne", .Test.ToString("0.0") & " °C - umidità relativa " & (.UrEst * 100).ToString("0.0") & " %")
            ' Codes above 2 are shifted down by 10, as in FrmDefPonte: 0 outdoor, 1 unheated, 2 heated.
            Dim tipi() As String = {"Ambiente esterno", "Ambiente non riscaldato", "Ambiente riscaldato"}
            For i As Integer = 0 To 3
                Dim ind As Integer = .Bint(i)
                If ind > 2 Then ind = ind - 10
                If ind > -1 Then
                    Riga(tab, "Ambiente " & (i + 1), tipi(ind) & ": " & .Temper(i).ToString("0.0") & " °C - umidità relativa " & (.UR(i) * 100).ToString("0.0") & " %" &
                         If(ind = 1, " - btr " & .Btr(i).ToString, ""))
                End If
            Next
        End With
        Riga(tab, "Resistenze superficiali [m²K/W]", "esterna " & po.Rse & ", interna flusso orizzontale " & po.RsiV &
             ", flusso ascendente " & po.RsiOa & ", flusso discendente " & po.RsiOb)

        ' The drawings as FrmRis makes them: the flux and humidity maps are first drawn small to
        ' set their scales, then the temperature map, and each image is taken right after its call.
        Dim grafica As ClsGraf = GraficaPonte(po)
        po.CalcSpess()
        sec.AddParagraph("Superfici interne ed esterne", "Heading3")
        grafica.DisegnaPonteMat(600, 400, 2, Nothing)
        Immagine(sec, grafica, IO.Path.Combine(cartella, "ponte" & n & "_estint.png"), "")
        grafica.DisegnaRis(10, 10, 1, 0, po.FMax, po.FMin)
        grafica.DisegnaRis(10, 10, 2, 0, po.UMax, po.UMin)
        grafica.DisegnaRis(600, 600, 0, 0, po.TMaxScala, po.TMinScala)
        sec.AddParagraph("Mappe", "Heading3")
        Immagine(sec, grafica, IO.Path.Combine(cartella, "ponte" & n & "_temp.png"),
                 "Temperatura, da " & po.TMinScala.ToString("0.0") & " a " & po.TMaxScala.ToString("0.0") & " °C")
        grafica.DisegnaRis(600, 600, 1, 0, po.FMax, po.FMin)
        Immagine(sec, grafica, IO.Path.Combine(cartella, "ponte" & n & "_flusso.png"),
                 "Flusso, da " & po.FMin.ToString("0.0") & " a " & po.FMax.ToString("0.0") & " W/m²")
        grafica.DisegnaRis(600, 600, 2, 0, po.UMax, po.UMin)
        Immagine(sec, grafica, IO.Path.Combine(cartella, "ponte" & n & "_ur.png"),
                 "Umidità relativa, da " & po.UMin.ToString("0.0") & " a " & po.UMax.ToString("0.0") & " %")
        Dim vis(3) As Boolean
        For j As Integer = 0 To 3
            vis(j) = po.cli.Bint(j) > -1
        Next
        sec.AddParagraph("Temperature superficiali", "Heading3")
        grafica.DisegnaPonteMat(300, 300, 3, Nothing)
        Immagine(sec, grafica, IO.Path.Combine(cartella, "ponte" & n & "_bordi.png"), "Superfici da A a B", "6cm")
        grafica.DisegnaTempSup(600, 600, vis, po.TSupMin, po.TSupMax)
        Immagine(sec, grafica, IO.Path.Combine(cartella, "ponte" & n & "_tsup.png"),
                 "Temperature superficiali da A a B, da " & po.TSupMin.ToString("0.0") & " a " & po.TSupMax.ToString("0.0") & " °C")

        ScriviRis(sec, po)
    End Sub

    ''' <summary>
    ''' The results of FrmRis: L2d and UxA, flows and Psi (Um and Rm for SN), and the minimum
    ''' surface temperatures with the condensation and mould checks of ClsPonte.VerifTempSup.
    ''' </summary>
    Private Shared Sub ScriviRis(sec As MigraDoc.DocumentObjectModel.Section, po As ClsPonte)
        sec.AddParagraph("Risultati", "Heading3")
        Dim tab As MigraDoc.DocumentObjectModel.Tables.Table = NuovaTab(sec)
        If po.Cat = "SN" Then
            Riga(tab, "Trasmittanza media", po.Um.ToString("0.00") & " W/m²K")
            Riga(tab, "Resistenza media", po.Rm.ToString("0.00") & " m²K/W")
        Else
            Riga(tab, "Coefficiente di accoppiamento L2d", po.L2d.ToString("0.000") & " W/mK")
        End If
        Riga(tab, "Dispersioni UxA (misure interne)", (po.FlInt1.Area * po.FlInt1.U * po.FlInt1.Btr + po.FlInt2.Area * po.FlInt2.U * po.FlInt2.Btr).ToString("0.000") & " W/mK")
        Riga(tab, "Dispersioni UxA (misure esterne)", (po.FlEst1.Area * po.FlEst1.U * po.FlEst1.Btr + po.FlEst2.Area * po.FlEst2.U * po.FlEst2.Btr).ToString("0.000") & " W/mK")

        Dim st() As String = Strutture(po)
        sec.AddParagraph()
        sec.AddParagraph("Flussi [W]")
        If po.Cat = "SN" Then
            tab = NuovaTab(sec, {"", "totale"})
            Riga(tab, "Interno", po.FlussoInt.ToString("0.000"))
            Riga(tab, "Esterno", po.FlussoEst.ToString("0.000"))
        Else
            tab = NuovaTab(sec, {"", "attraverso struttura " & st(0), "attraverso struttura " & st(1), "totale"})
            Riga(tab, "Interno", po.FlInt1.Flusso.ToString("0.000"), po.FlInt2.Flusso.ToString("0.000"), po.FlussoInt.ToString("0.000"))
            Riga(tab, "Esterno", po.FlEst1.Flusso.ToString("0.000"), po.FlEst2.Flusso.ToString("0.000"), po.FlussoEst.ToString("0.000"))
            sec.AddParagraph()
            sec.AddParagraph("Trasmittanze lineari Ψ [W/mK]")
            tab = NuovaTab(sec, {"", "struttura " & st(0), "struttura " & st(1), "totale"})
            Riga(tab, "Interno", po.FlInt1.Psi.ToString("0.000"), po.FlInt2.Psi.ToString("0.000"), po.PsiInt.ToString("0.000"))
            Riga(tab, "Esterno", po.FlEst1.Psi.ToString("0.000"), po.FlEst2.Psi.ToString("0.000"), po.PsiEst.ToString("0.000"))
        End If

        sec.AddParagraph()
        sec.AddParagraph("Condensa e muffa")
        tab = NuovaTab(sec, {"", "Temperatura superficiale minima [°C]", "Verifica"})
        ' Bcond and Bmuffa are 0 when the minimum internal surface temperature stays above the limit.
        Riga(tab, "Per evitare condensa", po.cli.TemperSupMin100.ToString("0.0"), If(po.Bcond = 0, "soddisfatta", "non soddisfatta"))
        Riga(tab, "Per evitare formazione di muffe", po.cli.TemperSupMin80.ToString("0.0"), If(po.Bmuffa = 0, "soddisfatta", "non soddisfatta"))
        Riga(tab, "Di progetto", po.TempSupIntMin.ToString("0.0"), "")
        ' As FrmRis colours it: the mould row green when Bmuffa is 0 and red otherwise.
        tab.Rows(2).Cells(1).Shading.Color = If(po.Bmuffa = 0, MigraDoc.DocumentObjectModel.Colors.LightGreen, MigraDoc.DocumentObjectModel.Colors.Red)
    End Sub

    ''' <summary>
    ''' The drawing class of the category, as FrmRis picks it.
    ''' </summary>
    Private Shared Function GraficaPonte(po As ClsPonte) As ClsGraf
        Select Case po.Cat
            Case "B", "IF", "NF", "SF" : Return New ClsGrafB(po)
            Case "R" : Return New ClsGrafR(po)
            Case "C" : Return New ClsGrafC(po)
            Case "PP" : Return New ClsGrafPP(po)
            Case "S", "P" : Return New ClsGrafP(po)
            Case "W" : Return New ClsGrafW(po)
            Case "IW" : Return New ClsGrafIW(po)
            Case "SN" : Return New ClsGrafSN(po)
            Case "GF" : Return New ClsGrafGF(po)
            Case "BW1" : Return New ClsGrafBW1(po)
            Case "BW2" : Return New ClsGrafBW2(po)
            Case "T" : Return New ClsGrafT(po)
            Case "A" : Return New ClsGrafA(po)
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' The numbers of the two structures that FrmRis puts in the headers of its flow and Psi
    ''' columns, by the same tests on the Bint codes of the rooms.
    ''' </summary>
    Private Shared Function Strutture(po As ClsPonte) As String()
        Dim b() As Integer = po.cli.Bint
        Select Case po.Cat
            Case "B", "IF", "NF", "SF", "BW1", "BW2", "IW"
                If b(1) = b(2) Or (b(0) = 2 And b(1) < 2 And b(2) < 2) Then Return {"1", "3"}
                If (b(0) < 2 And b(1) = 2 And b(2) < 2) Or (b(0) = 2 And b(1) < 2 And b(2) = 2) Then Return {"1", "2"}
                If (b(0) < 12 And b(1) = 12 And b(2) < 12) Or (b(0) = 12 And b(1) < 12 And b(2) = 12) Then Return {"1", "2"}
                Return {"2", "3"}
            Case "T"
                If (b(0) = 2 And b(1) = 2) Or (b(0) < 2 And b(1) < 2) Then Return {"1", "3"}
                If (b(0) = 2 And b(1) < 2 And b(2) < 2) Or (b(0) < 2 And b(1) = 2 And b(2) = 2) Then Return {"1", "2"}
                Return {"2", "3"}
            Case "A"
                If (b(0) = 2 And b(1) = 2 And b(2) < 2 And b(3) < 2) Or (b(0) < 2 And b(1) < 2 And b(2) = 2 And b(3) = 2) Then Return {"1", "3"}
                If (b(0) = 2 And b(3) = 2 And b(1) < 2 And b(2) < 2) Or (b(0) < 2 And b(3) < 2 And b(1) = 2 And b(2) = 2) Then Return {"2", "4"}
                If (b(0) = 2 And b(1) < 2 And b(2) < 2 And b(3) < 2) Or (b(0) < 2 And b(1) = 2 And b(2) = 2 And b(3) = 2) Then Return {"1", "2"}
                If (b(0) < 2 And b(1) = 2 And b(2) < 2 And b(3) < 2) Or (b(0) = 2 And b(1) < 2 And b(2) = 2 And b(3) = 2) Then Return {"2", "3"}
                If (b(0) < 2 And b(1) < 2 And b(2) = 2 And b(3) < 2) Or (b(0) = 2 And b(1) = 2 And b(2) < 2 And b(3) = 2) Then Return {"3", "4"}
                If (b(0) < 2 And b(1) < 2 And b(2) < 2 And b(3) = 2) Or (b(0) = 2 And b(1) = 2 And b(2) = 2 And b(3) < 2) Then Return {"1", "4"}
        End Select
        Return {"1", "2"}
    End Function

    ''' <summary>
    ''' Saves the last drawing of grafica and adds it (12 cm wide unless told) with its caption below.
    ''' </summary>
    Private Shared Sub Immagine(sec As MigraDoc.DocumentObjectModel.Section, grafica As ClsGraf, file As String, didascalia As String, Optional larg As String = "12cm")
        grafica.img.Save(file, Imaging.ImageFormat.Png)
        Dim img As MigraDoc.DocumentObjectModel.Shapes.Image = sec.AddImage(file)
        img.Width = larg
        img.LockAspectRatio = True
        If didascalia <> "" Then sec.AddParagraph(didascalia)
    End Sub

    ''' <summary>
    ''' A two-column table from ZenvozoRtfRep.Table2 (label, value), filled by Riga.
    ''' </summary>
    Private Shared Function NuovaTab(sec As MigraDoc.DocumentObjectModel.Section) As MigraDoc.DocumentObjectModel.Tables.Table
        sec.Add(ZenvozoRtfRep.Table2.Clone)
        sec.LastTable.Columns(1).Format.Alignment = MigraDoc.DocumentObjectModel.ParagraphAlignment.Left
        Return sec.LastTable
    End Function

    ''' <summary>
    ''' A table of equal columns, 17 cm in all like Table2, with a bold header row; the first
    ''' column is shaded like Table2's.
    ''' </summary>
    Private Shared Function NuovaTab(sec As MigraDoc.DocumentObjectModel.Section, intest() As String) As MigraDoc.DocumentObjectModel.Tables.Table
        Dim tab As MigraDoc.DocumentObjectModel.Tables.Table = sec.AddTable
        tab.Borders.Width = 1
        For i As Integer = 0 To intest.Length - 1
            tab.AddColumn(MigraDoc.DocumentObjectModel.Unit.FromCentimeter(17 / intest.Length)).Format.Alignment = MigraDoc.DocumentObjectModel.ParagraphAlignment.Center
        Next
        tab.Columns(0).Shading.Color = ZenvozoRtfRep.lightGray
        Riga(tab, intest)
        tab.Rows(0).Format.Font.Bold = True
        tab.Rows(0).HeadingFormat = True
        Return tab
    End Function

    Private Shared Sub Riga(tab As MigraDoc.DocumentObjectModel.Tables.Table, ParamArray celle() As String)
        Dim r As MigraDoc.DocumentObjectModel.Tables.Row = tab.AddRow
        For i As Integer = 0 To celle.Length - 1
            r.Cells(i).AddParagraph(celle(i))
        Next
    End Sub

End Class
