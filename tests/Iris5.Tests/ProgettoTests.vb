''' <summary>
''' The project menu (Nuovo, Apri, Salva, Esci) and the project tree's forms (FrmProg, FrmClimaEst,
''' FrmClimaInt) on the program's global project, with the shipped DATI\clima.mdb and PROG\prog.iris.
''' </summary>
Public Class ProgettoTests

    ''' <summary>
    ''' Programma is the assembly that holds ClsProgIris. Every reflective lookup below searches it,
    ''' so module types are found by their full names, such as Iris5.modIris.
    ''' </summary>
    Private Shared ReadOnly Programma As Reflection.Assembly = GetType(Iris5.ClsProgIris).Assembly
    ''' <summary>
    ''' Tutti covers public and non-public members, both instance and static, so Membro can reach a
    ''' form's private controls and event handlers.
    ''' </summary>
    Private Const Tutti As Reflection.BindingFlags = Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or
        Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static

    ''' <summary>
    ''' modIris.prog, modIO.sFile: the modules are not public, so they are reached by reflection.
    ''' </summary>
    Private Shared Property Prog As Iris5.ClsProgIris
        Get
            ' Module fields are shared, so the field is read with a Nothing target. The setter
            ' writes it the same way, and that is how each test puts a fresh global project in
            ' place.
            Return Programma.GetType("Iris5.modIris").GetField("prog").GetValue(Nothing)
        End Get
        Set(value As Iris5.ClsProgIris)
            Programma.GetType("Iris5.modIris").GetField("prog").SetValue(Nothing, value)
        End Set
    End Property

    ''' <summary>
    ''' SFile is modIO's shared sFile, reached by reflection like Prog. The tests set it to choose
    ''' where Salva writes, and read it to see what Apri or Nuovo left there.
    ''' </summary>
    Private Shared Property SFile As String
        Get
            Return Programma.GetType("Iris5.modIO").GetField("sFile").GetValue(Nothing)
        End Get
        Set(value As String)
            Programma.GetType("Iris5.modIO").GetField("sFile").SetValue(Nothing, value)
        End Set
    End Property

    ''' <summary>
    ''' The method is looked up by name alone and invoked with a Nothing target, so modIO needs
    ''' exactly one public method of that name.
    ''' </summary>
    Private Shared Function ModIO(metodo As String, ParamArray args As Object()) As Object
        Return Programma.GetType("Iris5.modIO").GetMethod(metodo).Invoke(Nothing, args)
    End Function

    ''' <summary>
    ''' A control or a private member of a form, as its own handlers use it.
    ''' </summary>
    Private Shared Function Membro(frm As Object, nome As String, ParamArray args As Object()) As Object
        ' A property is tried first. In VB a control declared WithEvents is a property, so a name
        ' like txtDescr is found here and args are ignored. Only when no property matches is the
        ' name taken as a method and invoked with args.
        Dim t As Type = frm.GetType
        Dim p = t.GetProperty(nome, Tutti)
        If p IsNot Nothing Then Return p.GetValue(frm)
        Return t.GetMethod(nome, Tutti).Invoke(frm, args)
    End Function

    Private Shared Sub Scegli(cbo As Windows.Forms.ComboBox, inizio As String)
        ' The first item whose text starts with inizio is selected. If nothing matches, First
        ' throws and the test fails here. A change of SelectedItem raises the combo's change
        ' events, which drive the form's own handlers.
        cbo.SelectedItem = cbo.Items.Cast(Of Object).First(Function(i) i.ToString.StartsWith(inizio))
    End Sub

    Private Shared Function NuovoProg() As Iris5.ClsProgIris
        ' ImpostaDB runs before the project is built. The new project is also returned, so a
        ' caller can set one of its fields in the same statement.
        ZenvozoIO.ImpostaDB()
        Prog = New Iris5.ClsProgIris
        Return Prog
    End Function

    <Fact>
    Public Sub NuovoLasciaFileEProgetto()
        ' The description and file name are filled in first, so the test shows that Nuovo clears
        ' them rather than finding them already empty.
        NuovoProg().descr = "Vecchio"
        SFile = "/tmp/vecchio.iris"
        Dim frm As New Iris5.FrmMainIris
        ' The handler is called directly, with the form as sender, and the form is never shown.
        Membro(frm, "MnuItemNuovo_Click", frm, EventArgs.Empty)
        Assert.Equal("", Prog.descr)
        Assert.Equal("", Prog.clima.Sigla)
        Assert.Equal("", SFile)
        Assert.Equal("IRIS 5 - Nuovo progetto", frm.Text)
    End Sub

    <Fact>
    Public Sub DatiDelProgettoDaFrmProg()
        NuovoProg()
        Dim frm As New Iris5.FrmProg
        ' Carica runs before any box is edited. The assertions read Prog with no save step, so
        ' each edit must reach the project through the form's own handlers.
        Membro(frm, "Carica")
        CType(Membro(frm, "txtDescr"), Windows.Forms.TextBox).Text = "Casa Rossi"
        CType(Membro(frm, "txtCommittente"), Windows.Forms.TextBox).Text = "Mario Rossi"
        CType(Membro(frm, "txtEmail"), Windows.Forms.TextBox).Text = "m@rossi.it"
        Assert.Equal("Casa Rossi", Prog.descr)
        Assert.Equal("Mario Rossi", Prog.anagr.committente)
        Assert.Equal("m@rossi.it", Prog.anagr.email)
    End Sub

    <Fact>
    Public Sub ClimaEsternoDelComuneScelto()
        NuovoProg()
        Dim frm As New Iris5.FrmClimaEst
        ' The province is chosen before the comune is picked from cboComune, in the order a user
        ' would choose them.
        Scegli(Membro(frm, "cboProv"), "MI")
        Scegli(Membro(frm, "cboComune"), "Abbiategrasso")
        Scegli(Membro(frm, "cboProv2"), "PV")
        CType(Membro(frm, "rbtNorma16"), Windows.Forms.RadioButton).Checked = True
        CType(Membro(frm, "txtAlt"), Windows.Forms.TextBox).Text = "150"
        With Prog.clima
            Assert.Equal("MI", .Sigla)
            Assert.Equal("PV", .SiglaRif)
            Assert.Equal("015002", .Istat)
            Assert.Equal(150.0, .Alt)
            Assert.Equal(CByte(1), .IndNorma)
            ' Pavia's 2016 January (1.6 °C at 77 m) brought up to 150 m; Abbiategrasso's 2499 GG: zone E.
            Assert.Equal(1.6 - (150 - 77) / 178, .Te(1), 6)
            Assert.Equal("E", .Zc)
        End With
        Dim grdCli As Windows.Forms.DataGridView = Membro(frm, "grdCli")
        ' Row 0, cell 0 holds January with one decimal. Both sides are formatted in the current
        ' culture, so the decimal separator matches.
        Assert.Equal(Prog.clima.Te(1).ToString("0.0"), grdCli.Rows(0).Cells(0).Value)
        Assert.Equal("2499", CType(Membro(frm, "lblGG"), Windows.Forms.Label).Text)
        Assert.Equal("E", CType(Membro(frm, "lblZona"), Windows.Forms.Label).Text)
        ' DM 26/06/2015, zone E walls: reference 0.30 / 0.26, limit for existing buildings 0.30 / 0.28.
        Dim grdUrif As Windows.Forms.DataGridView = Membro(frm, "grdUrif"), grdUlim As Windows.Forms.DataGridView = Membro(frm, "grdUlim")
        ' Row 1 of each grid is compared with strings formatted in the current culture, so the
        ' check holds whatever decimal separator is in use.
        Assert.Equal({0.3.ToString("0.00"), 0.26.ToString("0.00")}, {grdUrif.Rows(1).Cells(0).Value, grdUrif.Rows(1).Cells(1).Value})
        Assert.Equal({0.3.ToString("0.00"), 0.28.ToString("0.00")}, {grdUlim.Rows(1).Cells(0).Value, grdUlim.Rows(1).Cells(1).Value})
    End Sub

    <Fact>
    Public Sub ClimaInternoARicambioDAria()
        ' Sigla is set before the form is built. The expected outside pressure below is Milano's.
        NuovoProg().clima.Sigla = "MI"
        Dim frm As New Iris5.FrmClimaInt
        Membro(frm, "Carica")
        CType(Membro(frm, "rbtRicAria"), Windows.Forms.RadioButton).Checked = True
        CType(Membro(frm, "txtVol"), Windows.Forms.TextBox).Text = "100"
        With Prog.condInt
            Assert.Equal(CByte(2), .TipoCalcSup)
            ' January, Milano at 122 m: 590 Pa outside plus 462 × (283 + 1.7/2) K × 0.25 kg/h / 30 m³/h.
            Dim p As Double = 590 + 462 * (283 + 1.7 / 2) * 0.25 / 30
            Assert.Equal(p / ZenvozoUtil.PressSat(20, 0), .URi(1), 3)
            ' October, mild and humid outside, gets the highest factor.
            Assert.Equal(10, .IndMese100)
            Dim grd As Windows.Forms.DataGridView = Membro(frm, "grdCond")
            ' The grid shows URi as a whole percentage.
            Assert.Equal((.URi(1) * 100).ToString("0"), grd.Rows(0).Cells(1).Value)
            Assert.Equal("Ottobre", CType(Membro(frm, "lblMese100"), Windows.Forms.Label).Text)
        End With
    End Sub

    <Fact>
    Public Sub SalvaEApriRestituisconoIlProgetto()
        With NuovoProg()
            .descr = "Casa d'Angelo"
            .anagr.committente = "Anna"
            .anagr.commento = "Piano terra"
            .clima.Sigla = "MI"
            .clima.IDcomune = 11
            .clima.SiglaRif = "PV"
            .clima.Alt = 150
            .condInt.IndClass = 4
            .condInt.Tint = 21
            .condInt.TipoCalcSup = 0
            Dim par As New Iris5.ClsPareteIris
            par.materiali.Add(New ClsMateriale With {.Descr = "Muratura", .Spess = 0.3, .Lambda = 0.8, .Mu = 10})
            Dim pon As New Iris5.ClsPonteC(1) With {.descr = "Angolo nord", .ParInf = par}
            .ponti.Add(pon)
        End With
        ' "Salva il ponte termico" on a project without a file writes the whole project.
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "prog_" & Guid.NewGuid.ToString("N") & ".iris")
        ' Salva writes to the path held in sFile, so setting it first sends this save to the
        ' temporary file.
        SFile = file
        ' Its closing "Salvataggio effettuato" is answered as the user answers it.
        Dim ok As New Windows.Forms.Timer With {.Interval = 300}
        AddHandler ok.Tick, Sub()
                               For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList
                                   If f.GetType.Name = "MessageBoxForm" Then f.Close()
                               Next
                           End Sub
        ok.Start()
        ModIO("Salva", 1)
        ok.Stop()

        ' From the command line: a bare path, or one in quotes as the shell passes it.
        For Each arg As String In {file, """" & file & """"}
            ' A fresh project before each Apri makes every assertion reflect what was read, not
            ' what was left over.
            Prog = New Iris5.ClsProgIris
            ModIO("Apri", arg)
            Assert.Equal(file, SFile)
            With Prog
                Assert.Equal("Casa d'Angelo", .descr)
                Assert.Equal("Anna", .anagr.committente)
                Assert.Equal("Piano terra", .anagr.commento)
                Assert.Equal({"MI", "PV"}, {.clima.Sigla, .clima.SiglaRif})
                Assert.Equal(11, .clima.IDcomune)
                Assert.Equal(150.0, .clima.Alt)
                Assert.Equal(CByte(0), .condInt.TipoCalcSup)
                Assert.Equal(CByte(4), .condInt.IndClass)
                Assert.Equal(21.0, .condInt.Ti(1))
                Assert.Equal(1, .ponti.Count)
                Assert.Equal("Angolo nord", .ponti(0).descr)
                ' The bridge was built as ClsPonteC, and after reopening it must report category
                ' C.
                Assert.Equal("C", .ponti(0).Cat)
                Assert.Equal(0.8, .ponti(0).ParInf.materiali(0).Lambda)
            End With
        Next

        ' A floor on the ground saved twice, its soil changed between the saves, is reopened with
        ' the soil of the second save.
        Dim gf As New Iris5.ClsPonteGF(1) With {.descr = "Pavimento", .ParInf = Prog.ponti(0).ParInf}
        Prog.ponti.Add(gf)
        ok.Start()
        ' Between the two saves only the soil's Lambda changes. Reading back 2.5 rather than 1.5
        ' shows that the second save's soil is the one Apri finds.
        For Each lambda As Double In {1.5, 2.5}
            gf.terreno.Terra.Lambda = lambda
            ModIO("Salva", 2)
        Next
        ok.Stop()
        Prog = New Iris5.ClsProgIris
        ModIO("Apri", file)
        Assert.Equal(2.5, CType(Prog.ponti(1), Iris5.ClsPonteGF).terreno.Terra.Lambda)

        ' The soil saved on its own (ClsTerra.Salva, IDterr 0) twice into a file reopens as last
        ' saved; into an older terra table without IDterr its save fails aloud.
        Using cnn As New SQLite.SQLiteConnection("Data Source=" & IO.Path.GetTempFileName())
            cnn.Open()
            ok.Start()
            For Each lambda As Double In {1.5, 2.5}
                gf.terreno.Terra.Lambda = lambda
                gf.terreno.Salva(cnn, 7)
            Next
            Dim ter As New Iris5.ClsTerra(0)
            ' The soil is reopened from the same connection under the same 7 it was saved with.
            ter.Apri(cnn, 7, 0)
            Assert.Equal(2.5, ter.Terra.Lambda)
            ' The terra table is swapped for one with no IDterr column. Saving into it must throw,
            ' not quietly succeed.
            Call New SQLite.SQLiteCommand("DROP TABLE terra; CREATE TABLE terra (ID INTEGER, tipo INTEGER, tipoPar INTEGER, descr TEXT)", cnn).ExecuteNonQuery()
            Assert.ThrowsAny(Of Exception)(Sub() gf.terreno.Salva(cnn, 7))
            ok.Stop()
        End Using
    End Sub

    <Fact>
    Public Sub ManualeDelSoftwareApreIlPdf()
        ' In place of a viewer, an xdg-open first in PATH writes down what it is handed.
        Dim cartella As String = IO.Path.Combine(IO.Path.GetTempPath(), "xdg_" & Guid.NewGuid.ToString("N"))
        Dim passato As String = IO.Path.Combine(cartella, "passato")
        IO.Directory.CreateDirectory(cartella)
        ' The script writes its argument to $0.tmp and then renames that file to passato. The file
        ' therefore appears complete, and the polling loop never reads half a path.
        IO.File.WriteAllText(IO.Path.Combine(cartella, "xdg-open"), "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > ""$0.tmp"" && mv ""$0.tmp"" """ & passato & """" & vbLf)
        ' WaitForExit makes sure the script is executable before PATH points at it.
        Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("chmod", "+x " & cartella & "/xdg-open") With {.UseShellExecute = False}).WaitForExit()
        Dim path As String = Environment.GetEnvironmentVariable("PATH")
        ' The folder is prepended, so this xdg-open is found before any other.
        Environment.SetEnvironmentVariable("PATH", cartella & ":" & path)
        Dim aperto As String
        Try
            Dim frm As New Iris5.FrmMainIris
            Membro(frm, "GuidaMenuItem_Click", frm, EventArgs.Empty)
            ' The loop waits up to 50 × 100 ms = 5 s for the launched script to write its file.
            For i As Integer = 1 To 50
                If IO.File.Exists(passato) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            aperto = IO.File.ReadAllText(passato)
        Finally
            ' PATH is restored and the folder removed even when the wait or the read fails.
            Environment.SetEnvironmentVariable("PATH", path)
            IO.Directory.Delete(cartella, True)
        End Try
        ' The expected path is MANUALE/ManualeIRIS5.pdf beside the program's assembly, and the
        ' next line checks that the file exists.
        Assert.Equal(IO.Path.Combine(IO.Path.GetDirectoryName(Programma.Location), "MANUALE", "ManualeIRIS5.pdf"), aperto)
        Assert.True(IO.File.Exists(aperto))
    End Sub

    <Fact>
    Public Sub EsciChiudeIDatabase()
        NuovoProg()
        Dim frm As New Iris5.FrmMainIris
        ' Cancel starts False, and with no bridges the handler must leave it so.
        Dim chiusura As New Windows.Forms.FormClosingEventArgs(Windows.Forms.CloseReason.UserClosing, False)
        ' No bridge: nothing to ask, the window closes.
        Membro(frm, "FrmMainIris_FormClosing", frm, chiusura)
        Assert.False(chiusura.Cancel)
        ' FormClosed is raised by hand after FormClosing, as a real close would raise it, and both
        ' database connections must end up closed.
        Membro(frm, "FrmMain_FormClosed", frm, New Windows.Forms.FormClosedEventArgs(Windows.Forms.CloseReason.UserClosing))
        Assert.Equal(ConnectionState.Closed, ZenvozoIO.conn.State)
        Assert.Equal(ConnectionState.Closed, ZenvozoIO.connUte.State)
    End Sub

End Class
