''' <summary>
''' Licence and update check (ZenvozoAttiv): the licence boxes, the timed version counted from the
''' first start, the activation service's refusal, the update link. The stand-ins of the two
''' services (stubs/) run in this process. The collection runs alone: its message boxes must not
''' meet other tests' windows.
''' </summary>
<Collection("Attiv")>
Public Class AttivTests
    Implements IDisposable

    Private ReadOnly cartella As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Software ZENVOZO", "IRIS5")
    Private ReadOnly copie As New Dictionary(Of String, Byte())
    Private ReadOnly titoli As New List(Of String)

    ' The user's own first-start date and activation are put aside and given back afterwards.
    Public Sub New()
        For Each f As String In {"primoAvvio.txt", "attivazione.txt"}
            Dim p As String = IO.Path.Combine(cartella, f)
            If IO.File.Exists(p) Then copie(p) = IO.File.ReadAllBytes(p) : IO.File.Delete(p)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As String In {"primoAvvio.txt", "attivazione.txt"}
            Dim p As String = IO.Path.Combine(cartella, f)
            If IO.File.Exists(p) Then IO.File.Delete(p)
            If copie.ContainsKey(p) Then IO.File.WriteAllBytes(p, copie(p))
        Next
    End Sub

    Private Sub PrimoAvvio(d As Date)
        IO.Directory.CreateDirectory(cartella)
        IO.File.WriteAllText(IO.Path.Combine(cartella, "primoAvvio.txt"), d.ToString("yyyy-MM-dd"))
    End Sub

    ' The stand-ins listen where this assembly's config (App.config) points the services.
    Private Shared ReadOnly portaAtt As Integer = New Uri(Configuration.ConfigurationManager.AppSettings("UrlAttivazione")).Port
    Private Shared ReadOnly portaAgg As Integer = New Uri(Configuration.ConfigurationManager.AppSettings("UrlAggiornamenti")).Port

    ' Closes the open message boxes, keeping their titles.
    Private Sub ChiudiMessaggi()
        For Each frm As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList
            If frm.GetType.DeclaringType Is GetType(Windows.Forms.MessageBox) Then
                titoli.Add(frm.Text)
                frm.Close()
            End If
        Next
    End Sub

    ' Runs f and closes every message box it shows.
    Private Function ChiudiMsg(Of T)(f As Func(Of T)) As T
        Dim tmr As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler tmr.Tick, AddressOf ChiudiMessaggi
        tmr.Start()
        ChiudiMsg = f()
        tmr.Stop()
    End Function

    <Fact>
    Public Sub LicenzaRifiutataSenzaEntrambeLeCaselle()
        Dim chk1 As New Windows.Forms.CheckBox With {.Checked = True}
        Dim chk2 As New Windows.Forms.CheckBox
        Assert.False(ZenvozoAttiv.VerifLicenza(chk1, chk2))
        Assert.Equal(Drawing.Color.Red, chk2.ForeColor)
        Assert.NotEqual(Drawing.Color.Red, chk1.ForeColor)
        chk2.Checked = True
        Assert.True(ZenvozoAttiv.VerifLicenza(chk1, chk2))
    End Sub

    <Fact>
    Public Sub PrimoAvvioApreIlPeriodoAtempo()
        Assert.Equal(0, ZenvozoAttiv.VerifAttiv(False))
        Assert.Equal(ZenvozoAttiv.GiorniProva, ZenvozoAttiv.giorniRes)
        Assert.Equal(Today.ToString("yyyy-MM-dd"), IO.File.ReadAllText(IO.Path.Combine(cartella, "primoAvvio.txt")))
    End Sub

    ' Days since the first start -> licence state: running, over at the end of the period, over
    ' when the first start lies after today (clock set back).
    <Theory>
    <InlineData(10, 0, 20)>
    <InlineData(30, -1, 0)>
    <InlineData(-5, -1, 0)>
    Public Sub PeriodoAtempo(giorni As Integer, stato As Integer, restano As Integer)
        PrimoAvvio(Today.AddDays(-giorni))
        Assert.Equal(stato, ZenvozoAttiv.VerifAttiv(False))
        Assert.Equal(restano, ZenvozoAttiv.giorniRes)
    End Sub

    ' The start: with the timed version running, the licence check (VerifAttiv -> AvviaSoftware)
    ' brings up FrmPW with the days left; closed without a choice, the main window stays shut.
    <Fact>
    Public Sub AvvioMostraFrmPW()
        PrimoAvvio(Today.AddDays(-10))
        Dim avvia = Reflection.Assembly.Load("Iris5").GetType("Iris5.modCom").GetMethod("AvviaSoftware")
        Dim testo As String = Nothing
        Dim tmr As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler tmr.Tick, Sub()
                                 Dim pw = Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).FirstOrDefault(Function(f) f.Name = "FrmPW")
                                 If pw IsNot Nothing Then testo = pw.Controls.Find("lblTempo", True)(0).Text : pw.Close()
                             End Sub
        tmr.Start()
        avvia.Invoke(Nothing, {ZenvozoAttiv.VerifAttiv(False)})
        tmr.Stop()
        Assert.Equal("Versione a tempo: restano 20 giorni di utilizzo", testo)
        Assert.DoesNotContain(Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form), Function(f) f.Name = "FrmMainIris")
    End Sub

    <Fact>
    Public Sub AttivazioneRifiutataDalServizio()
        Dim hl As Net.HttpListener = Attivazione.Avvia(portaAtt)
        Try
            Assert.Equal(0, ChiudiMsg(Function() ZenvozoAttiv.VerifSocio("socio@esempio.example", "pw", "")))
            ZenvozoAttiv.PW = 12345
            Assert.False(ChiudiMsg(Function() ZenvozoAttiv.MemCod()))
            Assert.Equal(0.0, CDbl(ChiudiMsg(Function() ZenvozoAttiv.DisattivaSocio("socio@esempio.example", "pw", ""))))
            Assert.Equal({"Attivazione", "Attivazione", "Attivazione"}, titoli)
            Assert.False(IO.File.Exists(IO.Path.Combine(cartella, "attivazione.txt")))

            ' An activation kept on this machine counts only when the service confirms it: refused,
            ' the timed version applies and the release is offered.
            PrimoAvvio(Today.AddDays(-40))
            IO.File.WriteAllLines(IO.Path.Combine(cartella, "attivazione.txt"), {"1", "socio@esempio.example", "token"})
            Assert.Equal(-1, ZenvozoAttiv.VerifAttiv(False))
            Assert.Equal(CByte(ZenvozoAttiv.TipoAttiv.ANITsoM), ZenvozoAttiv.bTipoAttiv)
        Finally
            hl.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AggiornamentoDisponibile()
        Dim hl As Net.HttpListener = Aggiornamenti.Avvia(portaAgg, "99.1.0", "http://127.0.0.1/SetupIris.zip")
        Try
            Assert.Equal({"99.1.0", "http://127.0.0.1/SetupIris.zip"}, ZenvozoAttiv.VerificaAggiorn())
        Finally
            hl.Close()
        End Try
    End Sub

    ' No link when the offered version is not newer, nor when the service does not answer.
    <Fact>
    Public Sub NessunAggiornamento()
        Dim hl As Net.HttpListener = Aggiornamenti.Avvia(portaAgg, "0.0", "http://127.0.0.1/SetupIris.zip")
        Assert.Equal({"", ""}, ZenvozoAttiv.VerificaAggiorn())
        hl.Close()
        Assert.Equal({"", ""}, ZenvozoAttiv.VerificaAggiorn())
    End Sub
End Class

<CollectionDefinition("Attiv", DisableParallelization:=True)>
Public Class AttivCollezione
End Class
