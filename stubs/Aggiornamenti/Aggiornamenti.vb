''' <summary>
''' STAND-IN for the update service (the real one cannot be had). A small HTTP server on 127.0.0.1
''' that answers every request with the newest version and its download address given on its
''' command line, as JSON {"versione": ..., "url": ...}.
''' Start: mono Aggiornamenti.exe port version url; the program's UrlAggiornamenti points here.
''' </summary>
Public Module Aggiornamenti

    Sub Main(args() As String)
        Avvia(CInt(args(0)), args(1), args(2))
        Console.WriteLine("Servizio aggiornamenti (sostituto) su http://127.0.0.1:" & args(0) & "/ : versione " & args(1))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Starts listening on http://127.0.0.1:porta/ and answers in the background.</summary>
    Public Function Avvia(porta As Integer, versione As String, url As String) As HttpListener
        Dim testo As String = "{""versione"":""" & Json(versione) & """,""url"":""" & Json(url) & """}"
        Dim hl As New HttpListener
        hl.Prefixes.Add("http://127.0.0.1:" & porta & "/")
        hl.Start()
        Dim t As New Threading.Thread(
            Sub()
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
            End Sub)
        t.IsBackground = True
        t.Start()
        Return hl
    End Function

    Private Function Json(s As String) As String
        Return s.Replace("\", "\\").Replace("""", "\""")
    End Function
End Module
