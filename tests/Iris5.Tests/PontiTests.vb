''' <summary>
''' Bridges of every category added as FrmNuovoPonte adds them, given their structures as
''' FrmDefPonte gives them, and calculated by ClsPonte.Calcola.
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
    ''' Every thumbnail of each category in FrmNuovoPonte adds its bridge; each gets the structure as
    ''' FrmDefPonte.5 assigns it (horizontal row, then the other row). As "Calcola tutto", a bridge
    ''' that ValidaMat passes is calculated: the flow goes from inside to outside and Psi is finite.
    ''' Bridges whose node cells are still to be drawn are refused by ValidaMat. ValidaMat of A and W
    ''' does not look at those cells (A's junction and added bands, W's rows and side columns), so
    ''' they are drawn here as the user draws them in FrmDefPonte; left empty, A's solver meets a zero
    ''' pivot and W's mesh is shorter than DefDeltaElFin fills. A starts with every side outside, so
    ''' side 1 is made an inside environment as CboBint does.
    ''' </summary>
    <Theory>
    <InlineData("Ca Cb SN", 3)>
    <InlineData("A W", 3)>
    <InlineData("B Bw IF NF SF P S PP R IWa IWb GF T", 0)>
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
                pon.ParInf = Parete()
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
                End If
                pon.CalcSpess()
                If pon.ValidaMat.All(Function(v) v = -1) Then
                    pon.Calcola()
                    n += 1
                    Assert.True(pon.FlussoInt > 0 AndAlso pon.FlussoEst > 0, cat & i)
                    Assert.InRange(pon.FlussoEst / pon.FlussoInt, 0.99, 1.01)
                    Assert.False(Double.IsNaN(pon.PsiInt) OrElse Double.IsInfinity(pon.PsiInt), cat & i)
                End If
            Next
        Next
        Assert.Equal(calcolati, n)
    End Sub

    ''' <summary>
    ''' M5: PROG\validazione.iris opened by modIO.ApriProg as the menu opens it; FrmVal finds case 1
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
    ''' P4: a calculated bridge saved to the user archive (zenvozoU.db) by SalvaArch and reopened by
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
    ''' T7: FrmRis shows every tab of a calculated corner, and the XML of "Esporta XML" (ModXml) holds
    ''' its type and external Psi with a dot separator.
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
        Dim tab As Windows.Forms.TabControl = GetType(Iris5.FrmRis).GetProperty("tabGraf", flags).GetValue(frm)
        For k As Integer = 0 To tab.TabCount - 1
            tab.SelectedIndex = k
        Next
        frm.Close()
        Dim xml As String = IO.Path.GetTempFileName()
        asm.GetType("Iris5.ModXml").GetMethod("ScriviXmlOut", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {pon, xml})
        Dim doc As XElement = XElement.Load(xml)
        Assert.Equal("Ca1", doc.Element("tipo").Value)
        Assert.Equal(pon.PsiEst, Double.Parse(doc.Element("psi").Value, Globalization.CultureInfo.InvariantCulture), 6)
    End Sub

End Class
