''' <summary>
''' Part of the two STAND-IN servers (Attivazione, Aggiornamenti): a small HTTP server on 127.0.0.1
''' that answers every request with the same JSON text until the listener is closed.
''' </summary>
Public Module ServizioJson

    ''' <summary>Starts answering on http://127.0.0.1:porta/ with risposta.</summary>
    Public Function Avvia(porta As Integer, risposta As String) As System.Net.HttpListener
        Dim hl As New System.Net.HttpListener
        hl.Prefixes.Add("http://127.0.0.1:" & porta & "/")
        hl.Start()
        Dim b() As Byte = Text.Encoding.UTF8.GetBytes(risposta)
        Dim rispondi As AsyncCallback = Nothing
        rispondi = Sub(ar As IAsyncResult)
                       Try
                           Dim ctx As System.Net.HttpListenerContext = hl.EndGetContext(ar)
                           ctx.Response.ContentType = "application/json; charset=utf-8"
                           ctx.Response.ContentLength64 = b.Length
                           ctx.Response.OutputStream.Write(b, 0, b.Length)
                           ctx.Response.Close()
                           hl.BeginGetContext(rispondi, Nothing)
                       Catch ex As Exception
                           ' the listener was closed
                       End Try
                   End Sub
        hl.BeginGetContext(rispondi, Nothing)
        Return hl
    End Function
End Module
