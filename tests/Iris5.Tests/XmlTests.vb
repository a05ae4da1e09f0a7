''' <summary>
''' T4: FrmPonti's "Importa da XML" (ModXml.ImportaXML), Duplica and the Su/Giù buttons.
''' </summary>
Public Class XmlTests
    Implements IDisposable

    Private Shared ReadOnly Property Prog As Iris5.ClsProgIris
        Get
            Return GetType(Iris5.ClsProgIris).Assembly.GetType("Iris5.modIris").GetField("prog").GetValue(Nothing)
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Prog.ponti.Clear()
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
    ''' to a finite Psi. A "C" at position 2 is the corner of type 6 and takes the file's two walls.
    ''' </summary>
    <Fact>
    Public Sub ImportaXmlAngolo()
        Dim imp As Reflection.MethodInfo = GetType(Iris5.ClsProgIris).Assembly.GetType("Iris5.ModXml").GetMethod("ImportaXML")
        Dim pon As Iris5.ClsPonte = imp.Invoke(Nothing, {FileXml("Ca1", 1)})
        Prog.ponti.Add(pon)
        pon.CalcSpess()
        Assert.Equal({"C", "1", "Intonaco", "10"}, {pon.Cat, pon.Tipo.ToString, pon.ParInf.materiali(0).Descr, pon.ParInf.materiali(0).Mu.ToString})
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
    End Sub

    ''' <summary>
    ''' Duplica on the first row appends its copy to the list and the tree; Giù then moves the first
    ''' bridge to second place and Su the third one back to second: the list, the grid and the tree
    ''' nodes of FrmMainIris (texts and Tags 1..4) follow.
    ''' </summary>
    <Fact>
    Public Sub DuplicaESposta()
        For Each d As String In {"Uno", "Due", "Tre"}
            Prog.ponti.Add(New Iris5.ClsPonteC(1) With {.descr = d})
        Next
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
        Assert.Equal(attesi, nodi.Cast(Of Windows.Forms.TreeNode).Select(Function(n) n.Text))
        Assert.Equal({1, 2, 3, 4}, nodi.Cast(Of Windows.Forms.TreeNode).Select(Function(n) CInt(n.Tag)))
        Prog.ponti.Clear()
        carica.Invoke(main, Nothing)
        frm.Dispose()
    End Sub
End Class
