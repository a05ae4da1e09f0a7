' Stand-in for Windows' shell execute of Process.Start(String), which hands a file or an address to its
' default program: Mono 6.8's shell execute finds xdg-open but never starts it. Off Windows the post-build
' step (Retarget) points the calls of Process.Start(String) in the built assemblies here.
Namespace Global.ProcessoStandIn

    Public NotInheritable Class Processo

        ' The file or address handed to xdg-open as one argument (quoted as Mono splits the command line).
        Public Shared Function Start(fileName As String) As Process
            Dim psi As New ProcessStartInfo("xdg-open", "'" & fileName.Replace("'", "'\''") & "'") With {.UseShellExecute = False}
            Return Process.Start(psi)
        End Function
    End Class
End Namespace
