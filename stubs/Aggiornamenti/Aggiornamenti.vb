''' <summary>
''' STAND-IN for the update service (the real one cannot be had). A small HTTP server on 127.0.0.1
''' that answers every request with the newest version and its download address given on its
''' command line, as JSON {"versione": ..., "url": ...}.
''' Start: mono Aggiornamenti.exe port version url; the program's UrlAggiornamenti points here.
''' Also compiled into tests/Iris5.Tests, which start it in the test process.
''' </summary>
Public Module Aggiornamenti

    Sub Main(args() As String)
        Avvia(CInt(args(0)), args(1), args(2))
        Console.WriteLine("Servizio aggiornamenti (sostituto) su http://127.0.0.1:" & args(0) & "/ : versione " & args(1))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Starts answering on http://127.0.0.1:porta/ until the listener is closed.</summary>
    Public Function Avvia(porta As Integer, versione As String, url As String) As System.Net.HttpListener
        Return ServizioJson.Avvia(porta, "{""versione"":""" & Json(versione) & """,""url"":""" & Json(url) & """}")
    End Function

    Private Function Json(s As String) As String
        Return s.Replace("\", "\\").Replace("""", "\""")
    End Function
End Module
