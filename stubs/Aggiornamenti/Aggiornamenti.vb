''' <summary>
''' STAND-IN for the update service (the real one cannot be had). A small HTTP server on 127.0.0.1
''' that answers every request with the newest version and its download address given on its
''' command line, as JSON {"versione": ..., "url": ...}.
''' Start: mono Aggiornamenti.exe port version url; the program's UrlAggiornamenti points here.
''' Also compiled into tests/Iris5.Tests, which start it in the test process.
''' </summary>
Public Module Aggiornamenti

    Private risposta As String

    Sub Main(args() As String)
        Avvia(CInt(args(0)), args(1), args(2))
        Console.WriteLine("Servizio aggiornamenti (sostituto) su http://127.0.0.1:" & args(0) & "/ : versione " & args(1))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Starts answering on http://127.0.0.1:porta/ until the listener is closed.</summary>
    Public Function Avvia(porta As Integer, versione As String, url As String) As System.Net.HttpListener
        risposta = "{""versione"":""" & Json(versione) & """,""url"":""" & Json(url) & """}"
        Dim hl As New System.Net.HttpListener
        hl.Prefixes.Add("http://127.0.0.1:" & porta & "/")
        hl.Start()
        hl.BeginGetContext(AddressOf Rispondi, hl)
        Return hl
    End Function

    Private Sub Rispondi(ar As IAsyncResult)
        Dim hl As System.Net.HttpListener = ar.AsyncState
        Try
            Dim ctx As System.Net.HttpListenerContext = hl.EndGetContext(ar)
            Dim b() As Byte = Text.Encoding.UTF8.GetBytes(risposta)
            ctx.Response.ContentType = "application/json; charset=utf-8"
            ctx.Response.ContentLength64 = b.Length
            ctx.Response.OutputStream.Write(b, 0, b.Length)
            ctx.Response.Close()
            hl.BeginGetContext(AddressOf Rispondi, hl)
        Catch ex As Exception
            ' the listener was closed
        End Try
    End Sub

    Private Function Json(s As String) As String
        Return s.Replace("\", "\\").Replace("""", "\""")
    End Function
End Module
