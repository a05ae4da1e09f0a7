''' <summary>
''' Six colours (Sfondo, Testi, Dett, DettTesti, Sel, SelTesti) are set once in the constructor and
''' exposed through read-only properties. The fields are ReadOnly, so an instance never changes
''' after it is built.
''' </summary>
Public Class ClsSistCol
    Private ReadOnly mColSfondo As System.Drawing.Color
    Private ReadOnly mColTesti As System.Drawing.Color
    Private ReadOnly mColDett As System.Drawing.Color
    Private ReadOnly mColDettTesti As System.Drawing.Color
    Private ReadOnly mColSel As System.Drawing.Color
    Private ReadOnly mColSelTesti As System.Drawing.Color
    ''' <summary>
    ''' The six arguments are stored in the order given. A different colour set needs a new
    ''' instance.
    ''' </summary>
    Sub New(sfondo As System.Drawing.Color, testi As System.Drawing.Color, dett As System.Drawing.Color, dettTesti As Color, sel As Color, selTesti As Color) 'inclusa nella versione 2.2.0
        mColSfondo = sfondo
        mColTesti = testi
        mColDett = dett
        mColDettTesti = dettTesti
        mColSel = sel
        mColSelTesti = selTesti
    End Sub
    ReadOnly Property ColSfondo() As System.Drawing.Color
        Get
            Return mColSfondo
        End Get
    End Property
    ReadOnly Property ColTesti() As Color
        Get
            Return mColTesti
        End Get
    End Property
    ReadOnly Property ColDett() As Color
        Get
            Return mColDett
        End Get
    End Property
    ReadOnly Property ColDettTesti() As Color
        Get
            Return mColDettTesti
        End Get
    End Property
    ReadOnly Property ColSel() As Color
        Get
            Return mColSel
        End Get
    End Property
    ReadOnly Property ColSelTesti() As Color
        Get
            Return mColSelTesti
        End Get
    End Property
End Class
