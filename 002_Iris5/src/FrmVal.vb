' Compares temperatures computed by the current bridge model with fixed tabulated values and shows
' both in a grid, one case at a time. The model is taken from prog.ponti, and its descr picks case
' 1 or case 2. For each point, VtoEF(D, S, 0) gives a VEF that TempXY(D, S, VEF) turns into a
' temperature. The largest absolute gap is tracked, its cell is painted yellow and the gap goes to
' lblErr. The constructor must fill both tables and add the grid rows before Load, because Carica1
' and Carica2 read both.
Imports it.zenvozo.base

Public Class FrmVal

    ''' <summary>
    ''' Reassigned on every Load or Activated, so it always follows the current IDpon.
    ''' </summary>
    Dim ponte As ClsPonte
    ''' <summary>
    ''' Declared bounds give indices 0 to 7 and 0 to 4, but only rows 1 to 7 and columns 1 to 4 are
    ''' filled and read, so each index maps straight to the loop counters u and q.
    ''' </summary>
    Dim Tan1(7, 4) As Double    'Vettore soluzioni analitiche caso 1
    ''' <summary>
    ''' Slot 0 is unused; slots 1 to 9 pair in order with the nine points Carica2 evaluates.
    ''' </summary>
    Dim Tan2(9) As Double       'Vettore soluzioni analitiche caso 2

    ''' <summary>
    ''' This runs on Load (Mono raises no Activated for a dialog) and every time the form regains
    ''' focus, so the grid is recomputed each time. Both panels are hidden first so that only the
    ''' current case shows.
    ''' </summary>
    Private Sub FrmVal_Activated(sender As Object, e As EventArgs) Handles Me.Load, Me.Activated
        ' IDpon is 1-based while prog.ponti is indexed from 0.
        ponte = prog.ponti(IDpon - 1)
        pnlCaso1.Visible = False
        pnlCaso2.Visible = False
        ' Only an exact "Caso 2" selects the second layout; any other descr falls to case 1.
        If ponte.descr = "Caso 2" Then
            pnlCaso2.Visible = True
            Carica2()
        Else
            pnlCaso1.Visible = True
            Carica1()
        End If
    End Sub

    ''' <summary>
    ''' Nine fixed points fill a 4x3 grid; cells (0,1), (2,2) and (3,1) are never written. D takes
    ''' one of three values: 0, the summed thickness of nodo.mat(0,0) and nodo.mat(0,1), or
    ''' DimPonte(1).
    ''' </summary>
    Private Sub Carica2()
        Dim VEF As StrVettToMat
        VEF = New StrVettToMat
        Dim D, S As Double
        ' The test uses strict greater-than, so on equal gaps the earlier point keeps the
        ' highlight.
        Dim Err As Double = 0
        Dim i, j As Integer

        S = ponte.ParInf.Spess : D = 0.0 ' 1 - Linea di appoggio muratura
        VEF = ponte.VtoEF(D, S, 0)
        If Math.Abs(ponte.TempXY(D, S, VEF) - Tan2(1)) > Err Then _
            Err = Math.Abs(ponte.TempXY(D, S, VEF) - Tan2(1)) : i = 1 : j = 1
        grdValCaso2.Rows(0).Cells(0).Value = ponte.TempXY(D, S, VEF).ToString("0.00") & " (" & Tan2(1).ToString("0.0") & ")"

        D = ponte.DimPonte(1) : VEF = ponte.VtoEF(D, S, 0) ' 3 - Linea di appoggio telaio
        If Math.Abs(ponte.TempXY(D, S, VEF) - Tan2(2)) > Err Then _
            Err = Math.Abs(ponte.TempXY(D, S, VEF) - Tan2(2)) : i = 1 : j = 3
        grdValCaso2.Rows(0).Cells(2).Value = ponte.TempXY(D, S, VEF).ToString("0.00") & " (" & Tan2(2).ToString("0.0") & ")"

        ' S drops by one layer thickness per grid row, starting from the full ParInf.Spess.
        S = S - ponte.ParInf.materiali(0).Spess
        D = 0.0 ' 4 - Linea intermedia su asolato
        VEF = ponte.VtoEF(D, S, 0)
        If Math.Abs(ponte.TempXY(D, S, VEF) - Tan2(3)) > Err Then _
            Err = Math.Abs(ponte.TempXY(D, S, VEF) - Tan2(3)) : i = 2 : j = 1
        grdValCaso2.Rows(1).Cells(0).Value = ponte.TempXY(D, S, VEF).ToString("0.00") & " (" & Tan2(3).ToString("0.0") & ")"

        D = ponte.nodo.mat(0, 0).Spess + ponte.nodo.mat(0, 1).Spess ' 5 - Gola di camera
        VEF = ponte.VtoEF(D, S, 0)
        If Math.Abs(ponte.TempXY(D, S, VEF) - Tan2(4)) > Err Then _
            Err = Math.Abs(ponte.TempXY(D, S, VEF) - Tan2(4)) : i = 2 : j = 2
        grdValCaso2.Rows(1).Cells(1).Value = ponte.TempXY(D, S, VEF).ToString("0.00") & " (" & Tan2(4).ToString("0.0") & ")"

        D = ponte.DimPonte(1) : VEF = ponte.VtoEF(D, S, 0) ' 7 - Spalla lintello
        If Math.Abs(ponte.TempXY(D, S, VEF) - Tan2(5)) > Err Then _
            Err = Math.Abs(ponte.TempXY(D, S, VEF) - Tan2(5)) : i = 2 : j = 3
        grdValCaso2.Rows(1).Cells(2).Value = ponte.TempXY(D, S, VEF).ToString("0.00") & " (" & Tan2(5).ToString("0.0") & ")"

        S = S - ponte.ParInf.materiali(1).Spess
        D = 0.0 ' 9 - Davanzale
        VEF = ponte.VtoEF(D, S, 0)
        If Math.Abs(ponte.TempXY(D, S, VEF) - Tan2(6)) > Err Then _
            Err = Math.Abs(ponte.TempXY(D, S, VEF) - Tan2(6)) : i = 3 : j = 1
        grdValCaso2.Rows(2).Cells(0).Value = ponte.TempXY(D, S, VEF).ToString("0.00") & " (" & Tan2(6).ToString("0.0") & ")"

        D = ponte.nodo.mat(0, 0).Spess + ponte.nodo.mat(0, 1).Spess ' 10 - Spigolo davanzale-gola
        VEF = ponte.VtoEF(D, S, 0)
        If Math.Abs(ponte.TempXY(D, S, VEF) - Tan2(7)) > Err Then _
            Err = Math.Abs(ponte.TempXY(D, S, VEF) - Tan2(7)) : i = 3 : j = 2
        grdValCaso2.Rows(2).Cells(1).Value = ponte.TempXY(D, S, VEF).ToString("0.00") & " (" & Tan2(7).ToString("0.0") & ")"

        ' The last row is evaluated at S = 0 whatever the layer thicknesses are.
        S = 0.0 : D = 0.0 ' 13 - Angolo interno gola-spalla davanzale
        VEF = ponte.VtoEF(D, S, 0)
        If Math.Abs(ponte.TempXY(D, S, VEF) - Tan2(8)) > Err Then _
            Err = Math.Abs(ponte.TempXY(D, S, VEF) - Tan2(8)) : i = 4 : j = 1
        grdValCaso2.Rows(3).Cells(0).Value = ponte.TempXY(D, S, VEF).ToString("0.00") & " (" & Tan2(8).ToString("0.0") & ")"

        D = ponte.DimPonte(1) : VEF = ponte.VtoEF(D, S, 0) ' 17 - Spigolo soffitto
        If Math.Abs(ponte.TempXY(D, S, VEF) - Tan2(9)) > Err Then _
            Err = Math.Abs(ponte.TempXY(D, S, VEF) - Tan2(9)) : i = 4 : j = 3
        grdValCaso2.Rows(3).Cells(2).Value = ponte.TempXY(D, S, VEF).ToString("0.00") & " (" & Tan2(9).ToString("0.0") & ")"

        ' i and j are stored 1-based, so 1 is taken off to address the grid.
        grdValCaso2.Rows(i - 1).Cells(j - 1).Style.BackColor = Color.Yellow

        lblErr.Text = Err.ToString("0.00")
        ' Only case 2 writes the external flux, with three decimals.
        lblFlusso.Text = ponte.FlussoEst.ToString("0.000")

    End Sub

    ''' <summary>
    ''' Samples a 7x4 lattice of points. S is u/8 of DimPonte(0), skipping both ends, and D is q/4
    ''' of DimPonte(1), up to its full value. For example, DimPonte(0) = 0.8 and DimPonte(1) = 0.4
    ''' give S = 0.1 to 0.7 and D = 0.1, 0.2, 0.3, 0.4.
    ''' </summary>
    Private Sub Carica1()
        Dim VEF As StrVettToMat
        VEF = New StrVettToMat
        Dim D, S As Double
        Dim Err As Double = 0
        Dim i, j As Integer
        For u As Integer = 1 To 7
            S = u * ponte.DimPonte(0) / 8
            For q As Integer = 1 To 4
                D = q * ponte.DimPonte(1) / 4
                VEF = ponte.VtoEF(D, S, 0)
                If Math.Abs(ponte.TempXY(D, S, VEF) - Tan1(u, q)) > Err Then _
                    Err = Math.Abs(ponte.TempXY(D, S, VEF) - Tan1(u, q)) : i = u : j = q
                ' Each cell reads as computed value (reference value), for example "9.65 (9.7)".
                grdValCaso1.Rows(u - 1).Cells(q - 1).Value = ponte.TempXY(D, S, VEF).ToString("0.00") & " (" & Tan1(u, q).ToString("0.0") & ")"
            Next
        Next
        ' The highlight is never cleared, so a cell painted on an earlier activation stays yellow.
        grdValCaso1.Rows(i - 1).Cells(j - 1).Style.BackColor = Color.Yellow
        lblErr.Text = Err.ToString("0.00")
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ColForm(Me, My.Resources.iris, modCom.applCol)
        ' Row counts match the highest indices written: seven rows for u = 1 to 7 and four for
        ' case 2's Rows(0) to Rows(3).
        grdValCaso1.Rows.Add(7)
        grdValCaso2.Rows.Add(4)

        'Riempio vettore con temperature analitiche Caso 2
        Tan2(1) = 7.1    '1 - Linea di appoggio muratura 
        Tan2(2) = 0.8    '3 - Linea di appoggio telaio 
        Tan2(3) = 7.9    '4 - Linea intermedia su asolato 
        Tan2(4) = 6.3    '5 - Gola di camera 
        Tan2(5) = 0.8    '7 - Spalla lintello 
        Tan2(6) = 16.4   '9 - Davanzale 
        Tan2(7) = 16.3   '10 - Spigolo davanzale-gola 
        Tan2(8) = 16.8   '13 - Angolo interno spalla davanzale 
        Tan2(9) = 18.3   '17 - Spigolo soffitto 

        'Riempio vettore con soluzioni analitiche Caso 1
        Tan1(1, 1) = 9.7 : Tan1(1, 2) = 13.4 : Tan1(1, 3) = 14.7 : Tan1(1, 4) = 15.1
        Tan1(2, 1) = 5.3 : Tan1(2, 2) = 8.6 : Tan1(2, 3) = 10.3 : Tan1(2, 4) = 10.8
        Tan1(3, 1) = 3.2 : Tan1(3, 2) = 5.6 : Tan1(3, 3) = 7.0 : Tan1(3, 4) = 7.5
        Tan1(4, 1) = 2.0 : Tan1(4, 2) = 3.6 : Tan1(4, 3) = 4.7 : Tan1(4, 4) = 5.0
        Tan1(5, 1) = 1.3 : Tan1(5, 2) = 2.3 : Tan1(5, 3) = 3.0 : Tan1(5, 4) = 3.2
        Tan1(6, 1) = 0.7 : Tan1(6, 2) = 1.4 : Tan1(6, 3) = 1.8 : Tan1(6, 4) = 1.9
        Tan1(7, 1) = 0.3 : Tan1(7, 2) = 0.6 : Tan1(7, 3) = 0.8 : Tan1(7, 4) = 0.9

    End Sub

    Private Sub BtnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        ' Dispose follows Close, so the form cannot be shown again after OK.
        Me.Close()
        Me.Dispose()
    End Sub
End Class
