''' <summary>
''' STAND-IN for the activation service (the real one cannot be had). A small HTTP server on
''' 127.0.0.1 that answers every request (member sign-in, company code, release, check of a kept
''' activation) with a refusal: a PocoResponse in JSON with success = false and a message.
''' Start: mono Attivazione.exe [port] (default 8731); the program's UrlAttivazione points here.
''' Also compiled into tests/Iris5.Tests, which start it in the test process.
''' </summary>
Public Module Attivazione

    Private Const Risposta As String = "{""success"":false,""message"":""Attivazione rifiutata dal servizio di attivazione."",""data"":null}"

    Sub Main(args() As String)
        Dim porta As Integer = 8731
        If args.Length > 0 Then porta = CInt(args(0))
        Avvia(porta)
        Console.WriteLine("Servizio di attivazione (sostituto, rifiuta sempre) su http://127.0.0.1:" & porta & "/")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Starts answering on http://127.0.0.1:porta/ until the listener is closed.</summary>
    Public Function Avvia(porta As Integer) As System.Net.HttpListener
        Return ServizioJson.Avvia(porta, Risposta)
    End Function
End Module
