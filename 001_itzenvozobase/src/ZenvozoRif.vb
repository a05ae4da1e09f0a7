''' <summary>
''' Thermal transmittances [W/m²K] by climatic zone from DM 26/06/2015 (requisiti minimi).
''' Urif: reference building, Appendix A tables 1-3. Ulim: existing buildings under energy
''' renovation, Appendix B table 1-3. First index: 0 = from 1 October 2015, 1 = from 1 January
''' 2019 (public buildings) or 2021 (all). Second index: 0 roofs, 1 walls, 2 floors.
''' </summary>
Public NotInheritable Class ZenvozoRif

    Private Shared mUrif(1, 2) As Double
    Private Shared mUlim(1, 2) As Double

    ' Rows: zones A-B, C, D, E, F. Columns: roof 2015, roof 2021, wall 2015, wall 2021, floor 2015,
    ' floor 2021.
    Private Shared ReadOnly tabRif(,) As Double = {
        {0.38, 0.35, 0.45, 0.43, 0.46, 0.44},
        {0.36, 0.33, 0.38, 0.34, 0.4, 0.38},
        {0.3, 0.26, 0.34, 0.29, 0.32, 0.29},
        {0.25, 0.22, 0.3, 0.26, 0.3, 0.26},
        {0.23, 0.2, 0.28, 0.24, 0.28, 0.24}}
    Private Shared ReadOnly tabLim(,) As Double = {
        {0.34, 0.32, 0.45, 0.4, 0.48, 0.42},
        {0.34, 0.32, 0.4, 0.36, 0.42, 0.38},
        {0.28, 0.26, 0.36, 0.32, 0.36, 0.32},
        {0.26, 0.24, 0.3, 0.28, 0.31, 0.29},
        {0.24, 0.22, 0.28, 0.26, 0.3, 0.28}}

    ''' <summary>
    ''' Row of the tables for zone zc: A and B share the first row.
    ''' </summary>
    Private Shared Function RigaZona(ByVal zc As String) As Integer
        Select Case zc
            Case "C"
                Return 1
            Case "D"
                Return 2
            Case "E"
                Return 3
            Case "F"
                Return 4
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Fills Urif for zone zc. b: structures toward the outside, unheated spaces or the ground
    ''' (0), the only kind the tables give.
    ''' </summary>
    Public Shared Sub DefUrif(ByVal zc As String, ByVal b As Integer)
        Copia(mUrif, tabRif, RigaZona(zc))
    End Sub

    ''' <summary>
    ''' Fills Ulim for zone zc. The values are the national ones for every region and group of
    ''' periods (ZenvozoStringhe.PeriodoLim: Pubblico, Privato, LOMBARDIA differ only in the dates);
    ''' a and b select the group and the period and leave the two columns unchanged.
    ''' </summary>
    Public Shared Sub DefUlim(ByVal zc As String, ByVal regione As String, ByVal a As Integer, ByVal b As Integer)
        Copia(mUlim, tabLim, RigaZona(zc))
    End Sub

    ''' <summary>
    ''' Copies row r of a table, whose columns alternate the two groups (2j, 2j+1), into u(group, j).
    ''' </summary>
    Private Shared Sub Copia(ByVal u(,) As Double, ByVal tab(,) As Double, ByVal r As Integer)
        For i As Integer = 0 To 1
            For j As Integer = 0 To 2
                u(i, j) = tab(r, 2 * j + i)
            Next
        Next
    End Sub

    Public Shared ReadOnly Property Urif(ByVal i As Integer, ByVal j As Integer) As Double
        Get
            Return mUrif(i, j)
        End Get
    End Property

    Public Shared ReadOnly Property Ulim(ByVal i As Integer, ByVal j As Integer) As Double
        Get
            Return mUlim(i, j)
        End Get
    End Property

End Class
