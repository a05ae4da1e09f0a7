''' <summary>
''' Holds globally shared state: one ClsProgIris instance, a Boolean flag starting False, and an
''' Integer.
''' </summary>
Module modIris
    Public prog As New Iris5.ClsProgIris
    Public bVal As Boolean = False
    Public IDpon As Integer
End Module
