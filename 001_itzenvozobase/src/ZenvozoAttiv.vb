''' <summary>
''' Licence of the program on this machine: the timed version counted from the first start, the
''' activation of individual members and companies through the activation service, and the check
''' for a newer version. The addresses of the two services are the appSettings UrlAttivazione and
''' UrlAggiornamenti of the program's config.
''' </summary>
Public NotInheritable Class ZenvozoAttiv

    ''' <summary>
    ''' Kind of activation kept on this machine: none (timed version), individual member (ANITsoM)
    ''' or company member (ANITsoAz).
    ''' </summary>
    Public Enum TipoAttiv
        Nessuna = 0
        ANITsoM = 1
        ANITsoAz = 2
    End Enum

    ''' <summary>Length of the timed version in days, counted from the first start.</summary>
    Public Const GiorniProva As Integer = 30
    Private Const CodSoftware As String = "IRIS5"

    ''' <summary>Code of this machine, shown on the activation form (it may be negative).</summary>
    Public Shared SN As String = CodiceMacchina()
    ''' <summary>Company activation code typed by the user.</summary>
    Public Shared PW As Integer
    Public Shared bTipoAttiv As Byte = TipoAttiv.Nessuna
    ''' <summary>Days left of the timed version, set by VerifAttiv (0 when it is over).</summary>
    Public Shared giorniRes As Integer

    Private Shared Function CodiceMacchina() As String
        Dim h As Long = 17
        For Each c As Char In Environment.MachineName.ToUpperInvariant
            h = (h * 31 + AscW(c)) And &HFFFFFFFFL
        Next
        If h > Integer.MaxValue Then h -= 4294967296L
        Return h.ToString
    End Function

    Private Shared Function Cartella() As String
        Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Software ZENVOZO", CodSoftware)
    End Function

    Private Shared Function FilePrimoAvvio() As String
        Return IO.Path.Combine(Cartella, "primoAvvio.txt")
    End Function

    Private Shared Function FileAttiv() As String
        Return IO.Path.Combine(Cartella, "attivazione.txt")
    End Function

    ''' <summary>
    ''' Both licence boxes must be ticked; each unticked one turns red (ticking it turns it black
    ''' again, FrmPW.ChkAccetto_CheckedChanged).
    ''' </summary>
    Public Shared Function VerifLicenza(chk1 As CheckBox, chk2 As CheckBox) As Boolean
        If Not chk1.Checked Then chk1.ForeColor = Color.Red
        If Not chk2.Checked Then chk2.ForeColor = Color.Red
        Return chk1.Checked And chk2.Checked
    End Function

    ''' <summary>
    ''' State of the licence: 1 activation confirmed by the activation service, 0 timed version
    ''' running (giorniRes days left), -1 timed version over. bMsg shows the service's answer when
    ''' it does not confirm the activation kept on this machine.
    ''' </summary>
    Public Shared Function VerifAttiv(bMsg As Boolean) As Integer
        Dim d As Date
        bTipoAttiv = TipoAttiv.Nessuna
        If IO.File.Exists(FileAttiv) Then
            Dim righe() As String = IO.File.ReadAllLines(FileAttiv)
            If righe.Length >= 3 Then
                bTipoAttiv = CByte(Val(righe(0)))
                Dim corpo As New PocoData With {.email = righe(1), .user_token = righe(2), .codice_software = CodSoftware, .codice_macchina = SN}
                If Esito(Chiedi("verifica", corpo), bMsg) Then Return 1
            End If
        End If

        ' Timed version: the first start is written once; a date that cannot be read, or that lies
        ' after today, ends the period.
        If Not IO.File.Exists(FilePrimoAvvio) Then
            IO.Directory.CreateDirectory(Cartella)
            IO.File.WriteAllText(FilePrimoAvvio, Today.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture))
        End If
        giorniRes = 0
        If Date.TryParseExact(IO.File.ReadAllText(FilePrimoAvvio).Trim, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then
            If d <= Today Then giorniRes = Math.Max(0, GiorniProva - (Today - d).Days)
        End If
        If giorniRes > 0 Then Return 0
        Return -1
    End Function

    ''' <summary>Individual member sign-in: 1 when the activation service accepts it.</summary>
    Public Shared Function VerifSocio(user As String, pass As String, s As String) As Integer
        Dim corpo As New PocoBody With {.email = user, .password = pass, .codice_software = Software(s), .codice_macchina = SN}
        Dim risp As PocoResponse = Chiedi("socio", corpo)
        If Not Esito(risp, True) Then Return 0
        MemAttiv(TipoAttiv.ANITsoM, user, risp.data)
        Return 1
    End Function

    ''' <summary>Company activation code PW for this machine (SN), checked by the activation service.</summary>
    Public Shared Function MemCod() As Boolean
        Dim corpo As New PocoData With {.codice_attivazione = PW, .codice_software = CodSoftware, .codice_macchina = SN}
        Dim risp As PocoResponse = Chiedi("azienda", corpo)
        If Not Esito(risp, True) Then Return False
        MemAttiv(TipoAttiv.ANITsoAz, "", risp.data)
        Return True
    End Function

    ''' <summary>Releases the member's activation on this machine: "1" released, "0" not.</summary>
    Public Shared Function DisattivaSocio(user As String, pass As String, s As String) As String
        Dim corpo As New PocoBody With {.email = user, .password = pass, .codice_software = Software(s), .codice_macchina = SN}
        If Not Esito(Chiedi("disattiva", corpo), True) Then Return "0"
        If IO.File.Exists(FileAttiv) Then IO.File.Delete(FileAttiv)
        bTipoAttiv = TipoAttiv.Nessuna
        Return "1"
    End Function

    ''' <summary>
    ''' Asks the update service for the newest version: item 0 is that version when it is newer
    ''' than this program ("" otherwise or with no answer), item 1 its download address.
    ''' </summary>
    Public Shared Function VerificaAggiorn() As String()
        Dim ris() As String = {"", ""}
        Try
            Using wc As New System.Net.WebClient
                wc.Encoding = System.Text.Encoding.UTF8
                Dim js As New System.Web.Script.Serialization.JavaScriptSerializer
                Dim d As Dictionary(Of String, String) = js.Deserialize(Of Dictionary(Of String, String))(wc.DownloadString(Indirizzo("UrlAggiornamenti")))
                If New Version(d("versione")) > My.Application.Info.Version Then
                    ris(0) = d("versione")
                    ris(1) = d("url")
                End If
            End Using
        Catch ex As Exception
        End Try
        Return ris
    End Function

    Private Shared Function Software(s As String) As String
        If String.IsNullOrEmpty(s) Then Return CodSoftware
        Return s
    End Function

    Private Shared Function Indirizzo(chiave As String) As String
        Return System.Configuration.ConfigurationManager.AppSettings(chiave)
    End Function

    ''' <summary>Posts the request to the activation service; Nothing when it does not answer.</summary>
    Private Shared Function Chiedi(azione As String, corpo As PocoBody) As PocoResponse
        Dim js As New System.Web.Script.Serialization.JavaScriptSerializer
        Try
            Using wc As New System.Net.WebClient
                wc.Encoding = System.Text.Encoding.UTF8
                wc.Headers(System.Net.HttpRequestHeader.ContentType) = "application/json"
                Return js.Deserialize(Of PocoResponse)(wc.UploadString(Indirizzo("UrlAttivazione") & azione, "POST", js.Serialize(corpo)))
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>True when the service accepted; with bMsg its message (or its silence) is shown.</summary>
    Private Shared Function Esito(risp As PocoResponse, bMsg As Boolean) As Boolean
        If risp Is Nothing Then
            If bMsg Then MessageBox.Show("Il servizio di attivazione non risponde. Verificare la connessione a internet.", "Servizio di attivazione non raggiungibile")
            Return False
        End If
        If bMsg AndAlso risp.message <> "" Then MessageBox.Show(risp.message, "Attivazione")
        Return risp.success
    End Function

    ''' <summary>Keeps the accepted activation on this machine, checked again at every start.</summary>
    Private Shared Sub MemAttiv(tipo As TipoAttiv, user As String, data As PocoData)
        Dim token As String = ""
        If data IsNot Nothing Then token = data.user_token
        IO.Directory.CreateDirectory(Cartella)
        IO.File.WriteAllLines(FileAttiv, {CInt(tipo).ToString, user, token})
        bTipoAttiv = tipo
    End Sub
End Class
