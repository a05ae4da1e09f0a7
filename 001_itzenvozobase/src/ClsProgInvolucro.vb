''' <summary>
''' Public-field container for a project: description, client record, climate, a ClsCondSup built on
''' that same clima, and empty collections of walls, windows and junctions.
''' </summary>
Public Class ClsProgInvolucro
    Public descr As String
    Public anagr As New ClsAnagr
    Public clima As New ClsClima
    Public condInt As New ClsCondSup(clima)
    Public pareti As New System.Collections.ObjectModel.Collection(Of ClsPareteBase)
    Public finestre As New System.Collections.ObjectModel.Collection(Of ClsFinestra)
    Public ponti As New System.Collections.ObjectModel.Collection(Of ClsGiunto)
End Class
