''' <summary>
''' Bridges of every category added as FrmNuovoPonte adds them, given their structures as
''' FrmDefPonte gives them, and calculated by ClsPonte.Calcola; the list of FrmPonti (import from XML,
''' duplicate, move) and the drawing's undo/redo.
''' </summary>
Public Class PontiTests
    Implements IDisposable

    Private Shared ReadOnly Property Prog As Iris5.ClsProgIris
        Get
            Return GetType(Iris5.ClsProgIris).Assembly.GetType("Iris5.modIris").GetField("prog").GetValue(Nothing)
        End Get
    End Property

    Shared Sub New()
        ZenvozoIO.percorsoAppl = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c)
        Prog.clima.Sigla = "TO"
        Prog.condInt.TipoCalcSup = 1
        Prog.condInt.Tint = 20
        Prog.condInt.calcTint()
    End Sub

    ''' <summary>The bridges of a test leave the shared project after it.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Prog.ponti.Clear()
    End Sub

    Private Shared Function Parete() As Iris5.ClsPareteIris
        Dim par As New Iris5.ClsPareteIris
        par.materiali.Add(New ClsMateriale With {.Descr = "Muratura", .Spess = 0.3, .Lambda = 0.5, .Mu = 10})
        par.materiali.Add(New ClsMateriale With {.Descr = "Intonaco", .Spess = 0.02, .Lambda = 0.7, .Mu = 10})
        par.CalcTot()
        Return par
    End Function

    ''' <summary>
    ''' Runs azione answering its file dialog (Mono's) with file as the user types it and confirms, and
    ''' closing its message boxes; gives their texts.
    ''' </summary>
    Private Shared Function Rispondi(file As String, azione As Action) As List(Of String)
        Dim testi As New List(Of String)
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim tmr As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList
                                     If f.GetType.Name = "MessageBoxForm" Then testi.Add(f.GetType.GetField("msgbox_text", flags).GetValue(f)) : f.Close()
                                     If f.GetType.Name <> "DialogForm" Then Continue For
                                     Dim fd As Object = f.GetType.GetField("owner", flags).GetValue(f)
                                     GetType(Windows.Forms.FileDialog).GetField("fileNameComboBox", flags).GetValue(fd).Text = file
                                     GetType(Windows.Forms.FileDialog).GetField("openSaveButton", flags).GetValue(fd).PerformClick()
                                 Next
                             End Sub
        tmr.Start()
        azione()
        tmr.Stop()
        Return testi
    End Function

    ''' <summary>
    ''' Runs azione and, while a dialog of type T that it shows is open, acts on it as the user does.
    ''' </summary>
    Private Shared Sub ConDialogo(Of T As Windows.Forms.Form)(suDialogo As Action(Of T), azione As Action)
        Dim tmr As New Windows.Forms.Timer With {.Interval = 300}
        AddHandler tmr.Tick, Sub()
                                 Dim dlg = Windows.Forms.Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible)
                                 If dlg IsNot Nothing Then suDialogo(dlg)
                             End Sub
        tmr.Start()
        azione()
        tmr.Stop()
    End Sub

    ''' <summary>
    ''' Every thumbnail of each category in FrmNuovoPonte adds its bridge; each gets the structure as
    ''' FrmDefPonte.5 assigns it (horizontal row, then the other row; BW2 shows only the second).
    ''' As BtnCalc, ValidaMat is asked and the cell it points at is given a material until it passes;
    ''' then the bridge is calculated: the flow goes from inside to outside, Psi is finite and each
    ''' node of the mesh lies at a point of its own.
    ''' ValidaMat of A and W does not look at those cells (A's junction and added bands, W's rows and
    ''' side columns), so they are drawn here as the user draws them in FrmDefPonte; left empty, A's
    ''' solver meets a zero pivot and W's mesh is shorter than DefDeltaElFin fills. A starts with
    ''' every side outside, so side 1 is made an inside environment as CboBint does. Likewise the
    ''' user draws BW2's lower wall row (left empty, its elements are counted twice out of the mesh)
    ''' and, for GF, the soil beside the floor's second layer (left empty, a zero pivot), after giving
    ''' the floor area and perimeter as TxtAreaPer does.
    ''' </summary>
    <Theory>
    <InlineData("Ca Cb SN", 7)>
    <InlineData("A W", 3)>
    <InlineData("B Bw IF NF SF T", 12)>
    <InlineData("P S PP R IWa IWb", 15)>
    <InlineData("GF", 3)>
    Public Sub OgniCategoria(categorie As String, calcolati As Integer)
        Dim frm As New Iris5.FrmNuovoPonte
        Dim t As Type = GetType(Iris5.FrmNuovoPonte)
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim lvw As Windows.Forms.ListView = t.GetProperty("lvwPonti", flags).GetValue(frm)
        lvw.Handle.ToInt32()
        Dim n As Integer = 0
        For Each cat As String In categorie.Split(" "c)
            t.GetField("cat", flags).SetValue(frm, cat)
            t.GetMethod("CaricaPonti", flags).Invoke(frm, Nothing)
            Assert.NotEqual(0, lvw.Items.Count)
            For i As Integer = 0 To lvw.Items.Count - 1
                lvw.Items(i).Selected = True
                Dim pon As Iris5.ClsPonte = Prog.ponti(Prog.ponti.Count - 1)
                If pon.Cat <> "BW2" Then pon.ParInf = Parete()
                If {"A", "B", "IF", "NF", "SF", "S", "P"}.Contains(pon.Cat) Then
                    pon.ParSup = Parete()
                    pon.MergePar(pon.ParInf, pon.ParSup)
                End If
                Select Case pon.Cat
                    Case "C" : pon.ParSup = Parete()
                    Case "A", "IW", "T"
                        pon.SolSx = Parete()
                        pon.SolDx = Parete()
                        pon.MergePar(pon.SolSx, pon.SolDx)
                    Case Else : pon.SolDx = Parete()
                End Select
                Dim cls As New ClsMateriale With {.Descr = "Calcestruzzo", .Lambda = 2, .Mu = 100}
                Dim nd As Iris5.ClsNodo = pon.nodo
                If pon.Cat = "A" Then
                    pon.cli.Bint(1) = 2
                    Prog.DefCondInt(Prog.ponti.Count)
                    pon.DefRs(1)
                    For y As Integer = 1 To nd.Madd1 + nd.M + nd.Madd
                        For x As Integer = 1 To nd.Nadd1 + nd.N + nd.Nadd : pon.Mtrl(x, y) = cls : Next
                    Next
                ElseIf pon.Cat = "W" Then
                    For y As Integer = 0 To nd.Madd + nd.Madd1 - 1
                        For x As Integer = If(y < nd.Madd1, 1, 0) To nd.N + If(y < nd.Madd1, 0, 1) : pon.Mtrl(x, y) = cls : Next
                    Next
                ElseIf pon.Cat = "BW2" Then
                    pon.Mtrl(nd.Nadd1, nd.M + nd.Madd1) = cls
                ElseIf pon.Cat = "GF" Then
                    Dim ter As Iris5.ClsTerra = CType(pon, Iris5.ClsPonteGF).terreno
                    ter.Pavimento.Area = 100 : ter.Muri(0).P = 40 : pon.SolDx.Area = 100
                    For x As Integer = 0 To nd.Nadd1 - 1
                        pon.Mtrl(x, nd.Madd1 + nd.M) = New ClsMateriale With {.Descr = "Terreno", .cat = "TRN", .Lambda = 2, .Mu = 50}
                    Next
                End If
                pon.CalcSpess()
                Dim err() As Integer = pon.ValidaMat
                For k As Integer = 1 To 20
                    If err(0) <> -1 OrElse err(1) = -1 Then Exit For
                    pon.Mtrl(err(1), err(2)) = cls
                    pon.CalcSpess()
                    err = pon.ValidaMat
                Next
                If err.All(Function(v) v = -1) Then
                    pon.Calcola()
                    n += 1
                    Assert.True(pon.FlussoInt > 0 AndAlso pon.FlussoEst > 0, cat & i)
                    Assert.InRange(pon.FlussoEst / pon.FlussoInt, 0.99, 1.01)
                    Assert.False(Double.IsNaN(pon.PsiInt) OrElse Double.IsInfinity(pon.PsiInt), cat & i)
                    Dim punti = Enumerable.Range(0, pon.Nmat).Select(Function(k) String.Join(";", pon.IndToCoord(k)))
                    Assert.Equal(pon.Nmat, punti.Distinct.Count)
                End If
            Next
        Next
        Assert.Equal(calcolati, n)
    End Sub

    ''' <summary>
    ''' A gap in the upper wall of a B bridge is highlighted on that wall's own cell (row 0), so
    ''' drawing the highlighted cell fills the gap. In a PP bridge the floor layer added by "Dividi"
    ''' and left empty is pointed at on its own row, and "Elimina" takes it away again. "Elimina"
    ''' on the first of two added rows of B and BW1 takes that row away; on a C corner with two
    ''' junction rows and columns it moves every cell after the deleted column or row, and on the
    ''' only layer of one wall it empties that layer. A split junction row keeps its own thickness.
    ''' </summary>
    <Fact>
    Public Sub ValidaMatIndicaLaLacunaDellaParete()
        Dim pon As New Iris5.ClsPonteB(1) With {.ParInf = Parete()}
        Dim sup As Iris5.ClsPareteIris = Parete()
        sup.materiali(0).Lambda = 0
        pon.ParSup = sup
        pon.MergePar(pon.ParInf, pon.ParSup)
        pon.SolDx = Parete()
        pon.CalcSpess()
        Dim err() As Integer = pon.ValidaMat
        pon.Mtrl(err(1), err(2)) = New ClsMateriale With {.Descr = "Muratura", .Lambda = 0.5, .Mu = 10}
        Assert.Equal(0.5, pon.ParSup.materiali(0).Lambda)

        Dim pp As New Iris5.ClsPontePP(1)
        For k As Integer = 1 To 20
            err = pp.ValidaMat
            If err(1) = -1 Then Exit For
            pp.Mtrl(err(1), err(2)) = New ClsMateriale With {.Descr = "Muratura", .Lambda = 0.5, .Mu = 10}
        Next
        pp.DivStrato(2, 2)
        pp.SolDx.materiali(1).Lambda = 0
        Assert.Equal({-1, 2, 3}, pp.ValidaMat)
        Rispondi("", Sub() pp.ElimStrato(2, 3))
        Assert.Equal(1, pp.SolDx.materiali.Count)
        Assert.Equal({-1, -1, -1}, pp.ValidaMat)

        For Each b As Iris5.ClsPonte In {New Iris5.ClsPonteB(1), New Iris5.ClsPonteBW1(1)}
            Dim r As Integer = b.nodo.Madd1 + b.nodo.M + 1
            b.DivStrato(b.nodo.Nadd1, r)
            b.Mtrl(b.nodo.Nadd1, r + 1) = New ClsMateriale With {.Descr = "Cordolo", .Lambda = 2, .Mu = 100}
            Rispondi("", Sub() b.ElimStrato(b.nodo.Nadd1, r))
            Assert.Equal("Cordolo", b.Mtrl(b.nodo.Nadd1, r).Descr)
        Next

        ' C of type 3: grid row 1 and column 1 are the junction, split here into two each.
        Dim croce = Function()
                        Dim c As New Iris5.ClsPonteC(3)
                        c.DivStrato(0, 1)
                        c.DivStrato(1, 0)
                        c.Mtrl(2, 2) = New ClsMateriale With {.Descr = "Cordolo", .Lambda = 2, .Mu = 100}
                        Return c
                    End Function
        Dim ca As Iris5.ClsPonteC = croce()
        Rispondi("", Sub() ca.ElimStrato(1, 0))
        Assert.Equal("Cordolo", ca.Mtrl(1, 2).Descr)
        ca = croce()
        Rispondi("", Sub() ca.ElimStrato(0, 1))
        Assert.Equal("Cordolo", ca.Mtrl(2, 1).Descr)
        ca = New Iris5.ClsPonteC(3) With {.ParInf = Parete()}
        Rispondi("", Sub() ca.ElimStrato(3, 0))
        Assert.Equal(1, ca.ParSup.materiali.Count)
        ca = New Iris5.ClsPonteC(3) With {.ParSup = Parete()}
        Rispondi("", Sub() ca.ElimStrato(0, 3))
        Assert.Equal(1, ca.ParInf.materiali.Count)
        ca = New Iris5.ClsPonteC(3)
        ca.DivStrato(0, 1)
        Dim gest As New Iris5.ClsGestFormC(ca)
        gest.SpessVert(2) = 0.08
        Assert.Equal(0.05, ca.nodo.mat(1, 0).Spess, 6)
    End Sub

    ''' <summary>
    ''' PROG\validazione.iris opened by modIO.ApriProg as the menu opens it; FrmVal finds case 1
    ''' within the standard's 0.1 K. The solver runs at a fixed mesh (mNfix 40): on this case the
    ''' imposed 20/0 °C corner keeps the total flow from settling, so Calcola refines on.
    ''' </summary>
    <Fact>
    Public Sub ValidazioneCaso1()
        Dim asm As Reflection.Assembly = GetType(Iris5.ClsProgIris).Assembly
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Using cnn As New SQLite.SQLiteConnection("Data Source=" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PROG", "validazione.iris"))
            cnn.Open()
            asm.GetType("Iris5.modIO").GetMethod("ApriProg").Invoke(Nothing, {cnn})
        End Using
        Dim pon As Iris5.ClsPonte = Prog.ponti(0)
        pon.CalcSpess()
        Assert.Equal({-1, -1, -1}, pon.ValidaMat)
        GetType(Iris5.ClsPonte).GetField("mNfix", flags).SetValue(pon, 40)
        GetType(Iris5.ClsPonte).GetMethod("CalcPonte", flags).Invoke(pon, Nothing)
        asm.GetType("Iris5.modIris").GetField("IDpon").SetValue(Nothing, 1)
        Dim frm As New Iris5.FrmVal
        GetType(Iris5.FrmVal).GetMethod("FrmVal_Activated", flags).Invoke(frm, {frm, EventArgs.Empty})
        Assert.InRange(CDbl(GetType(Iris5.FrmVal).GetProperty("lblErr", flags).GetValue(frm).Text), 0, 0.1)
    End Sub

    ''' <summary>
    ''' A calculated bridge saved to the user archive (zenvozoU.db) by SalvaArch and reopened by
    ''' ApriPonte, as FrmApriPonte adds it back, is the same bridge.
    ''' </summary>
    <Fact>
    Public Sub PonteInArchivioRiapertoUguale()
        Dim db As String = IO.Path.Combine(IO.Path.GetTempPath(), "arch_" & Guid.NewGuid.ToString("N") & ".db")
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DATI", "zenvozoU.db"), db)
        Dim connUte As SQLite.SQLiteConnection = ZenvozoIO.connUte
        ZenvozoIO.connUte = New SQLite.SQLiteConnection("Data Source=" & db)
        ZenvozoIO.connUte.Open()
        Prog.ponti.Clear()
        Dim pon As New Iris5.ClsPonteC(1) With {.descr = "Angolo archivio"}
        pon.ParInf = Parete()
        pon.cli.Bint(1) = 2
        pon.cli.Temper(1) = 20
        pon.Rse = 0.05
        Prog.ponti.Add(pon)
        Dim m As Type = GetType(Iris5.ClsProgIris).Assembly.GetType("Iris5.modIO")
        m.GetMethod("SalvaArch").Invoke(Nothing, Nothing)
        Dim id As Object = New SQLite.SQLiteCommand("SELECT ID FROM ponti WHERE descr = 'Angolo archivio'", ZenvozoIO.connUte).ExecuteScalar
        Dim ap As Iris5.ClsPonte = m.GetMethod("ApriPonte").Invoke(Nothing, {CInt(id), ZenvozoIO.connUte})
        ZenvozoIO.connUte.Close()
        ZenvozoIO.connUte = connUte
        Assert.Equal({"C", "1", "Angolo archivio"}, {ap.Cat, ap.Tipo.ToString, ap.descr})
        Assert.Equal(pon.ParInf.materiali.Select(Function(x) x.Descr & x.Spess & "/" & x.Lambda), ap.ParInf.materiali.Select(Function(x) x.Descr & x.Spess & "/" & x.Lambda))
        Assert.Equal(pon.cli.Bint, ap.cli.Bint)
        Assert.Equal(pon.cli.Temper, ap.cli.Temper)
        Assert.Equal(0.05, ap.Rse)
        Assert.Equal(pon.nodo.mat(0, 0).Lambda, ap.nodo.mat(0, 0).Lambda)
    End Sub

    ''' <summary>
    ''' FrmRis shows every tab of a calculated corner, FrmCalcPsi opened from it its flow and L2D, and the zip of "Esporta XML" (ModXml.CreaZip)
    ''' holds the two maps and the XML with its type and external Psi with a dot separator.
    ''' </summary>
    <Fact>
    Public Sub RisultatiEXml()
        Dim asm As Reflection.Assembly = GetType(Iris5.ClsProgIris).Assembly
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Prog.ponti.Clear()
        Dim pon As New Iris5.ClsPonteC(1) With {.descr = "Angolo"}
        pon.ParInf = Parete()
        Prog.ponti.Add(pon)
        pon.cli.IndMese = Prog.condInt.IndMese80
        pon.cli.Test = Prog.clima.Te(pon.cli.IndMese)
        Prog.DefCondInt(1)
        pon.CalcSpess()
        pon.Calcola()
        asm.GetType("Iris5.modIris").GetField("IDpon").SetValue(Nothing, 1)
        Dim frm As New Iris5.FrmRis
        frm.Show()
        GetType(Iris5.FrmRis).GetMethod("FrmRis_Activated", flags).Invoke(frm, {frm, EventArgs.Empty})
        Dim tab As Windows.Forms.TabControl = GetType(Iris5.FrmRis).GetProperty("tabGraf", flags).GetValue(frm)
        For k As Integer = 0 To tab.TabCount - 1
            tab.SelectedIndex = k
        Next
        ' "Dettagli calcolo Psi" as FrmRis shows it: what it holds is read while it is open, then OK.
        Dim letti As New List(Of String)
        ConDialogo(Of Iris5.FrmCalcPsi)(Sub(psi)
                                            For Each lbl As String In {"LblFlusso", "LblL2d"}
                                                letti.Add(GetType(Iris5.FrmCalcPsi).GetProperty(lbl, flags).GetValue(psi).Text)
                                            Next
                                            GetType(Iris5.FrmCalcPsi).GetMethod("BtnOK_Click", flags).Invoke(psi, {psi, EventArgs.Empty})
                                        End Sub,
                                        Sub() GetType(Iris5.FrmRis).GetMethod("BtnCalcPsi_Click", flags).Invoke(frm, {frm, EventArgs.Empty}))
        Assert.Equal({pon.FlussoInt.ToString("0.000"), pon.L2d.ToString("0.000")}, letti)
        Dim zip As String = IO.Path.Combine(IO.Path.GetTempPath(), "ris_" & Guid.NewGuid.ToString("N") & ".zip")
        Dim inizio As Date = Now.AddSeconds(-2)
        Assert.Equal({"Esportazione completata"}, Rispondi(zip, Sub() GetType(Iris5.FrmRis).GetMethod("BtnExp_Click", flags).Invoke(frm, {frm, EventArgs.Empty})))
        frm.Close()
        Dim doc As XElement
        Using z As IO.Compression.ZipArchive = IO.Compression.ZipFile.OpenRead(zip)
            Assert.All({"Iris.xml", "Iris_0.png", "Iris_1.png"}, Sub(n) Assert.True(z.GetEntry(n).LastWriteTime > inizio, n))
            doc = XElement.Load(z.GetEntry("Iris.xml").Open())
        End Using
        Assert.Equal("Ca1", doc.Element("tipo").Value)
        Assert.Equal(pon.PsiEst, Double.Parse(doc.Element("psi").Value, Globalization.CultureInfo.InvariantCulture), 6)
    End Sub


    ''' <summary>
    ''' A file as ImportaXML reads it, one tag a line, for the project's own place (no question asked):
    ''' the bridge type and n walls of masonry 300 mm (λ 0.5) and plaster 20 mm given by its
    ''' resistance 0.025 (λ 0 in the file) with a negative μ.
    ''' </summary>
    Private Shared Function FileXml(tipo As String, n As Integer, Optional posizione As String = "") As String
        Dim strati As String = "<strato>|<descrizione>Muratura</descrizione>|<famiglia>3</famiglia>|<spessore>300</spessore>|<conduttivita>0.5</conduttivita>|" &
            "<massaVol>1200</massaVol>|<capTerm>0.84</capTerm>|<resVapore>10</resVapore>|</strato>|<strato>|<descrizione>Intonaco</descrizione>|<famiglia>5</famiglia>|" &
            "<spessore>20</spessore>|<conduttivita>0</conduttivita>|<resTermica>0.025</resTermica>|<massaVol>1400</massaVol>|<capTerm>1</capTerm>|<resVapore>-10</resVapore>|</strato>|"
        Dim s As String = "<localita>" & Prog.clima.Istat & "</localita>|<altitudine>" & Prog.clima.Alt.ToString(Globalization.CultureInfo.InvariantCulture) &
            "</altitudine>|<tempEst>-5</tempEst>|<tipo>" & tipo & "</tipo>|" & posizione & "<strutture>|"
        For i As Integer = 1 To n
            s &= "<struttura>|<tipo>1</tipo>|<descrizione>Parete</descrizione>|<strati>|" & strati & "</strati>|</struttura>|"
        Next
        Dim f As String = IO.Path.Combine(IO.Path.GetTempPath(), tipo & "_" & Guid.NewGuid.ToString("N") & ".xml")
        IO.File.WriteAllText(f, (s & "</strutture>").Replace("|", vbCrLf))
        Return f
    End Function

    ''' <summary>
    ''' A corner Ca1 from a file is the corner of type 1 with the file's wall turned inside out
    ''' (InvertiEstInt), the plaster's λ from its resistance and μ made positive, and it calculates
    ''' to a finite Psi, named after the file. A "C" at position 2 is the corner of type 6 and takes the
    ''' file's two walls. A file without the import tags (as "Esporta XML" writes it) ends the reading in
    ''' time, and "Importa da XML" says it could not read it and adds no bridge; so it does for a file
    ''' whose structures are missing.
    ''' </summary>
    <Fact>
    Public Sub ImportaXmlAngolo()
        Dim imp As Reflection.MethodInfo = GetType(Iris5.ClsProgIris).Assembly.GetType("Iris5.ModXml").GetMethod("ImportaXML")
        Dim pon As Iris5.ClsPonte = imp.Invoke(Nothing, {FileXml("Ca1", 1)})
        Prog.ponti.Add(pon)
        pon.CalcSpess()
        Assert.Equal({"C", "1", "Intonaco", "10"}, {pon.Cat, pon.Tipo.ToString, pon.ParInf.materiali(0).Descr, pon.ParInf.materiali(0).Mu.ToString})
        Assert.StartsWith("Ca1_", pon.descr)
        Assert.Equal(0.8, pon.ParInf.materiali(0).Lambda, 6)
        Assert.Equal(0.32, pon.ParInf.Spess, 6)
        Assert.Equal({-1, -1, -1}, pon.ValidaMat)
        pon.Calcola()
        Assert.True(pon.FlussoInt > 0)
        Assert.False(Double.IsNaN(pon.PsiInt) OrElse Double.IsInfinity(pon.PsiInt))
        Dim c As Iris5.ClsPonte = imp.Invoke(Nothing, {FileXml("C", 2, "<posizione>2</posizione>|")})
        c.CalcSpess()
        Assert.Equal(6, c.Tipo)
        Assert.Equal({0.32, 0.32}, {Math.Round(c.ParInf.Spess, 6), Math.Round(c.ParSup.Spess, 6)})
        Dim senza As String = IO.Path.Combine(IO.Path.GetTempPath(), "senza_" & Guid.NewGuid.ToString("N") & ".xml")
        IO.File.WriteAllText(senza, "<Iris>" & vbCrLf & vbTab & "<tipo>Ca1</tipo>" & vbCrLf & "</Iris>")
        Dim lettura = Threading.Tasks.Task.Run(Function() imp.Invoke(Nothing, {senza}))
        Assert.True(lettura.Wait(10000))
        Assert.Null(lettura.Result)
        Dim frm As New Iris5.FrmPonti
        Dim clic As Reflection.MethodInfo = GetType(Iris5.FrmPonti).GetMethod("BtnXML_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Assert.Equal({"Impossibile leggere il file XML"}, Rispondi(senza, Sub() clic.Invoke(frm, {frm, EventArgs.Empty})))
        Assert.Equal({"Impossibile leggere il file XML"}, Rispondi(FileXml("Ca1", 0), Sub() clic.Invoke(frm, {frm, EventArgs.Empty})))
        Assert.Equal(1, Prog.ponti.Count)
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Duplica on the first row appends its copy to the list and the tree; Giù then moves the first
    ''' bridge, calculated, to second place and Su the third one back to second: the list, the grid and
    ''' the tree nodes of FrmMainIris (texts and Tags 1..4) follow, and the moved bridge keeps its Psi.
    ''' Elimina on the last row leaves nothing for Su to move, and a copied wall keeps its length.
    ''' </summary>
    <Fact>
    Public Sub DuplicaESposta()
        For Each d As String In {"Uno", "Due", "Tre"}
            Prog.ponti.Add(New Iris5.ClsPonteC(1) With {.descr = d, .ParInf = Parete()})
        Next
        Prog.ponti(0).CalcSpess()
        Prog.ponti(0).Calcola()
        Dim psi As String = Prog.ponti(0).PsiInt.ToString("0.000")
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim t As Type = GetType(Iris5.FrmPonti)
        Dim frm As New Iris5.FrmPonti
        Dim main As Iris5.FrmMainIris = frm.MdiParent
        Dim carica As Reflection.MethodInfo = GetType(Iris5.FrmMainIris).GetMethod("CaricaProg", flags)
        carica.Invoke(main, Nothing)
        t.GetMethod("Aggiorna", flags).Invoke(frm, Nothing)
        Dim grd As Windows.Forms.DataGridView = t.GetProperty("GrdPonti", flags).GetValue(frm)
        Dim clic As Reflection.MethodInfo = t.GetMethod("GrdPonti_CellClick", flags)
        clic.Invoke(frm, {grd, New Windows.Forms.DataGridViewCellEventArgs(7, 0)})
        t.GetMethod("BtnGiu_Click", flags).Invoke(frm, {frm, EventArgs.Empty})
        clic.Invoke(frm, {grd, New Windows.Forms.DataGridViewCellEventArgs(1, 2)})
        t.GetMethod("BtnSu_Click", flags).Invoke(frm, {frm, EventArgs.Empty})
        Dim attesi = {"Due", "Tre", "Uno", "Uno"}
        Dim trv As Windows.Forms.TreeView = GetType(Iris5.FrmMainIris).GetProperty("trvPonti", flags).GetValue(main)
        Dim nodi As Windows.Forms.TreeNodeCollection = trv.Nodes(0).Nodes("ndPonti").Nodes
        Assert.Equal(attesi, Prog.ponti.Select(Function(p) p.descr))
        Assert.Equal(attesi, grd.Rows.Cast(Of Windows.Forms.DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)))
        Assert.Equal({"0.000", "0.000", psi, "0.000"}, grd.Rows.Cast(Of Windows.Forms.DataGridViewRow).Select(Function(r) CStr(r.Cells(2).Value)))
        Assert.Equal(attesi, nodi.Cast(Of Windows.Forms.TreeNode).Select(Function(n) n.Text))
        Assert.Equal({1, 2, 3, 4}, nodi.Cast(Of Windows.Forms.TreeNode).Select(Function(n) CInt(n.Tag)))

        ' Elimina on the last row, answered Sì, then Su: nothing is left selected to move.
        Dim si As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler si.Tick, Sub()
                                For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList
                                    If f.GetType.Name = "MessageBoxForm" Then f.DialogResult = Windows.Forms.DialogResult.Yes
                                Next
                            End Sub
        si.Start()
        clic.Invoke(frm, {grd, New Windows.Forms.DataGridViewCellEventArgs(8, 3)})
        si.Stop()
        t.GetMethod("BtnSu_Click", flags).Invoke(frm, {frm, EventArgs.Empty})
        Assert.Equal({"Due", "Tre", "Uno"}, Prog.ponti.Select(Function(p) p.descr))

        Dim spessa As Iris5.ClsPareteIris = Parete()
        spessa.materiali(0).Spess = 0.45
        spessa.CalcTot()
        Assert.Equal(spessa.Lungh, spessa.Clone.Lungh, 6)
        Prog.ponti.Clear()
        carica.Invoke(main, Nothing)
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Two bridges added one after the other with "Aggiungi nuovo", each by its category and
    ''' first thumbnail in FrmNuovoPonte, are both in the project, and each dialog leaves the main
    ''' window enabled.
    ''' </summary>
    <Fact>
    Public Sub AggiungiNuovoDueVolte()
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim t As Type = GetType(Iris5.FrmNuovoPonte)
        Dim main As New ArchivioTests.FinestraPrincipale
        main.Show()
        Dim frm As New Iris5.FrmPonti
        For i As Integer = 1 To 2
            ConDialogo(Of Iris5.FrmNuovoPonte)(Sub(dlg)
                                                   t.GetMethod("Lbl_Click", flags).Invoke(dlg, {t.GetProperty("lblCa", flags).GetValue(dlg), EventArgs.Empty})
                                                   CType(t.GetProperty("lvwPonti", flags).GetValue(dlg), Windows.Forms.ListView).Items(0).Selected = True
                                               End Sub,
                                               Sub() GetType(Iris5.FrmPonti).GetMethod("BtnAgg_Click", flags).Invoke(frm, {frm, EventArgs.Empty}))
            Assert.True(main.Enabled)
        Next
        Assert.Equal({"Nuovo ponte Ca", "Nuovo ponte Ca"}, Prog.ponti.Select(Function(p) p.descr))
        main.Dispose()
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' A material put in the junction cell with "Inserisci materiale" and taken back by Annulla is
    ''' back after one Ripeti, which then has nothing left to redo.
    ''' </summary>
    <Fact>
    Public Sub RipetiRiportaLaModificaAnnullata()
        ZenvozoIO.ImpostaDB()
        Prog.ponti.Clear()
        Prog.ponti.Add(New Iris5.ClsPonteC(2) With {.ParInf = Parete(), .ParSup = Parete()})
        GetType(Iris5.ClsProgIris).Assembly.GetType("Iris5.modIris").GetField("IDpon").SetValue(Nothing, 1)
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim t As Type = GetType(Iris5.FrmDefPonte)
        Dim frm As New Iris5.FrmDefPonte
        frm.Carica()
        CType(t.GetField("grafica", flags).GetValue(frm), Iris5.ClsGraf).SelMat.Add({0, 0})
        t.GetField("mtrl", flags).SetValue(frm, New ClsMateriale With {.Descr = "Calcestruzzo", .Lambda = 2, .Mu = 100})
        t.GetMethod("MnuIns_Click", flags).Invoke(frm, {frm, EventArgs.Empty})
        t.GetMethod("BtnUndo_Click", flags).Invoke(frm, {frm, EventArgs.Empty})
        Assert.Equal(0, Prog.ponti(0).Mtrl(0, 0).Lambda)
        t.GetMethod("BtnRedo_Click", flags).Invoke(frm, {frm, EventArgs.Empty})
        Assert.Equal(2, Prog.ponti(0).Mtrl(0, 0).Lambda)
        Assert.False(CType(t.GetProperty("BtnRedo", flags).GetValue(frm), Windows.Forms.Button).Enabled)
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' "Da archivio" on the second row of a T bridge, with "Struttura 3" unticked in FrmApriPar,
    ''' gives the structure opened to structure 1 alone.
    ''' </summary>
    <Fact>
    Public Sub StrutturaDaArchivioSoloAQuellaSpuntata()
        ZenvozoIO.ImpostaDB()
        Prog.ponti.Clear()
        Prog.ponti.Add(New Iris5.ClsPonteT(1) With {.ParInf = Parete()})
        GetType(Iris5.ClsProgIris).Assembly.GetType("Iris5.modIris").GetField("IDpon").SetValue(Nothing, 1)
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim t As Type = GetType(Iris5.FrmApriPar)
        Dim frm As New Iris5.FrmDefPonte
        frm.Carica()
        ConDialogo(Of Iris5.FrmApriPar)(Sub(dlg)
                                            dlg.ChkStrutt34.Checked = False
                                            t.GetMethod("GrdPar_CellClick", flags).Invoke(dlg, {dlg, New Windows.Forms.DataGridViewCellEventArgs(0, 0)})
                                            t.GetMethod("BtnApri_Click", flags).Invoke(dlg, {dlg, EventArgs.Empty})
                                        End Sub,
                                        Sub() GetType(Iris5.FrmDefPonte).GetMethod("GrdStrutt_CellClick", flags).Invoke(frm, {frm, New Windows.Forms.DataGridViewCellEventArgs(0, 1)}))
        Assert.StartsWith("Copertura", Prog.ponti(0).SolSx.Descr)
        Assert.Equal("", Prog.ponti(0).SolDx.Descr)
        frm.Dispose()
    End Sub

End Class
