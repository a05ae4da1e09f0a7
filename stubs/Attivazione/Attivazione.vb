''' <summary>
''' STAND-IN for the activation service (the real one cannot be had). A small HTTP server on
''' 127.0.0.1 that answers every request (member sign-in, company code, release, check of a kept
''' activation) with a refusal: a PocoResponse in JSON with success = false and a message.
''' Start: mono Attivazione.exe [port] (default 8731); the program's UrlAttivazione points here.
''' </summary>
Public Module Attivazione

    Public Const Risposta As String = "{""success"":false,""message"":""Attivazione rifiutata dal servizio di attivazione."",""data"":null}"

    Sub Main(args() As String)
        Dim porta As Integer = 8731
        If args.Length > 0 Then porta = CInt(args(0))
        Avvia(porta)
        Console.WriteLine("Servizio di attivazione (sostituto, rifiuta sempre) su http://127.0.0.1:" & porta & "/")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Starts listening on http://127.0.0.1:porta/ and answers in the background.</summary>
    Public Function Avvia(porta As Integer) As HttpListener
        Dim hl As New HttpListener
        hl.Prefixes.Add("http://127.0.0.1:" & porta & "/")
        hl.Start()
        Dim t As New Threading.Thread(Sub() Servi(hl, Risposta))
        t.IsBackground = True
        t.Start()
        Return hl
    End Function

    Friend Sub Servi(hl As HttpListener, testo As String)
        Do While hl.IsListening
            Try
                Dim ctx As HttpListenerContext = hl.GetContext()
                Dim b() As Byte = Text.Encoding.UTF8.GetBytes(testo)
                ctx.Response.ContentType = "application/json; charset=utf-8"
                ctx.Response.ContentLength64 = b.Length
                ctx.Response.OutputStream.Write(b, 0, b.Length)
                ctx.Response.Close()
            Catch ex As Exception
            End Try
        Loop
    End Sub
End Module
