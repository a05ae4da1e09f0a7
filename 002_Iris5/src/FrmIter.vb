''' <summary>
''' Mesh refinement passes of the calculated bridge, as ClsPonte.Calcola stores them in risIter:
''' number of elements, total flow (outer + inner), difference of the two flows, L2D and relative
''' change of the total flow from the pass before.
''' </summary>
Public Class FrmIter

    Sub New()
        InitializeComponent()
        ColForm(Me, My.Resources.iris, applCol)
    End Sub

    ''' <summary>
    ''' Runs on loading and each time the form regains focus, so the rows are rebuilt rather than
    ''' added to.
    ''' </summary>
    Private Sub FrmIter_Activated(sender As Object, e As EventArgs) Handles MyBase.Load, MyBase.Activated
        ' IDpon counts from 1; zero or less means no bridge is selected and the grid stays empty.
        If IDpon <= 0 Then Exit Sub
        Dim p As ClsPonte = prog.ponti(IDpon - 1)
        GrdIter.Rows.Clear()
        For i As Integer = 0 To p.risIter.Count - 1
            Dim ris As Double() = p.risIter(i)
            GrdIter.Rows.Add()
            With GrdIter.Rows(i)
                .HeaderCell.Value = (i + 1).ToString
                .Cells(0).Value = ris(0).ToString("0")
                .Cells(1).Value = ris(1).ToString("0.0000")
                .Cells(2).Value = ris(2).ToString("0.000000")
                .Cells(3).Value = ris(3).ToString("0.0000")
                ' The change is a fraction; 0.0123 shows as "1.23".
                .Cells(4).Value = (ris(4) * 100).ToString("0.00")
            End With
        Next
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        Me.Close()
        Me.Dispose()
    End Sub
End Class
