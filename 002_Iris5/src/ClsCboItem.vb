''' <summary>
''' Item of a ComboBox: the shown text with a record index and up to two values (for a soil
''' valore = lambda and valore2 = mu; for an unheated space valore = btr).
''' </summary>
Public Class ClsCboItem
    Public indice As Integer
    Public testo As String = ""
    Public valore As Double
    Public valore2 As Double

    Public Sub New()
    End Sub

    Public Sub New(testo As String, valore As Double, valore2 As Double)
        Me.testo = testo
        Me.valore = valore
        Me.valore2 = valore2
    End Sub

    ''' <summary>
    ''' The ComboBox shows this text, and FrmClimaEst reads the province code from it.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return testo
    End Function
End Class
