''' <summary>
''' Base of the building-envelope elements that can be imported from another archive database
''' (ClsFinestra): LoadGrdImp lists the archive's elements in the import grid, Importa opens the
''' ticked rows. An element kind without its own import lists and imports nothing.
''' </summary>
Public Class ClsInvolucro
    Public Property Descr As String

    Public Sub New()
    End Sub

    Public Overridable Sub LoadGrdImp(ByRef cmd As IDbCommand, ByRef grdImp As DataGridView)
        grdImp.Rows.Clear()
    End Sub

    Public Overridable Function Importa(ByRef cmd As IDbCommand, ByRef grdImp As DataGridView, ByRef prgImporta As ProgressBar, Optional ByVal clima As ClsClimaOra = Nothing, Optional ByVal bMisInt As Byte = 0) As IEnumerable(Of ClsInvolucro)
        Return New List(Of ClsInvolucro)
    End Function
End Class
