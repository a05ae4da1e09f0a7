''' <summary>
''' Job details. Every field starts as an empty string, not Nothing.
''' </summary>
Public Class ClsAnagr
    Public committente As String = ""
    Public indirizzo As String = ""
    Public telefono As String = ""
    Public email As String = ""
    Public esecutore As String = ""
    Public commento As String = ""

    Public Sub New()
    End Sub
End Class
