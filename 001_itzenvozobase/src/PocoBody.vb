''' <summary>
''' Plain data holders with no behaviour. PocoData extends the credential and code fields with
''' activation and licence details, and PocoResponse pairs a result flag and message with one
''' PocoData.
''' </summary>
Public Class PocoBody
    Public Property email As String
    Public Property password As String
    Public Property codice_software As String
    Public Property codice_macchina As String
End Class

Public Class PocoData
    Inherits PocoBody

    Public Property codice_attivazione As Integer
    Public Property codice_licenza As Integer
    Public Property user_token As String
    Public Property data_attivazione As String
    Public Property data_scadenza As String
    Public Property postazioni_attivabili As Integer
End Class

Public Class PocoResponse

    ''' <summary>
    ''' A response built without setting these reads as unsuccessful with an empty message.
    ''' </summary>
    Public Property success As Boolean = False
    Public Property message As String = ""
    Public Property data As PocoData
End Class
