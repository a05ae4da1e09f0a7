' A dialog that lets the user pick a category of "ponte" objects, shows that category's images in
' a list view, and appends a new object of the chosen kind to prog.ponti. Category clicks on
' labels or the combo box store a short code in cat, and CaricaPonti fills lvwPonti from the
' matching ImageList. Picking an image maps the code and the item position to a class and
' constructor argument. It then sets the new object's climate fields from prog and calls
' prog.DefCondInt before returning OK. The form is hidden rather than closed, so its state is
' reset whenever it becomes visible.
Imports it.zenvozo.base

Public Class FrmNuovoPonte
    ''' <summary>
    ''' Category code shared by the label and combo handlers, CaricaPonti and the selection handler;
    ''' it keeps its last value between showings.
    ''' </summary>
    Dim cat As String
    ''' <summary>
    ''' One-based position of the picked image within the current category.
    ''' </summary>
    Dim tipo As Integer

    Public Sub New()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent
        ZenvozoForm.ColForm(Me, My.Resources.iris, applCol)

    End Sub
    ''' <summary>
    ''' Each label's Tag must hold a code that CaricaPonti recognises; an unknown code leaves the
    ''' list as it was.
    ''' </summary>
    Private Sub Lbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblS.Click, lblP.Click, lblPP.Click, lblIF.Click, lblR.Click, lblB.Click, lblSF.Click, lblCa.Click, lblCb.Click, lblNF.Click, lblW.Click, lblW1.Click, lblIWa.Click, lblIWb.Click, lblSN.Click, lblGF.Click, lblS1.Click, lblBw.Click, LblT.Click, LblA.Click
        Dim lbl As Label = CType(sender, Label)
        cat = lbl.Tag.ToString
        CaricaPonti()
    End Sub
    Private Sub CaricaPonti()
        Dim img As ImageList
        Dim itm As Integer

        Select Case cat
            Case "B" : img = imlB
            Case "Bw" : img = imlBw
            Case "Ca" : img = imlCa
            Case "Cb" : img = imlCb
            Case "P" : img = imlP
            Case "IF" : img = imlIF
            Case "NF" : img = imlNF
            Case "SF" : img = imlSF
            Case "R" : img = imlR
            Case "PP" : img = imlPP
            Case "S" : img = imlS
            Case "W" : img = imlW
            Case "IWa" : img = imlIWa
            Case "IWb" : img = imlIWb
            Case "SN" : img = imlSN
            Case "T" : img = imlT
            Case "A" : img = imlA
            Case "GF" : img = imlGF
            Case Else : img = Nothing
        End Select
        ' With no matching ImageList the list view is neither cleared nor reloaded.
        If img IsNot Nothing Then
            Me.lvwPonti.Items.Clear()
            Me.lvwPonti.LargeImageList = img
            For Each ima As Object In img.Images
                ' Items have empty text and image index itm counting from 0, so the nth item shows
                ' the nth image of the list.
                Me.lvwPonti.Items.Add("", itm)
                itm += 1
            Next
        End If
    End Sub

    Private Sub LvwPonti_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwPonti.SelectedIndexChanged
        If lvwPonti.SelectedIndices.Count Then
            ' The second item, for example, gives tipo = 2.
            tipo = lvwPonti.SelectedIndices(0) + 1
            Select Case cat
                Case "B"
                    prog.ponti.Add(New ClsPonteB(tipo))
                Case "IF"
                    ' Categories sharing a class add an offset so their types land in separate
                    ' ranges: the second IF item creates ClsPonteB(4), the second SF item
                    ' ClsPonteB(6).
                    prog.ponti.Add(New ClsPonteB(tipo + 2))
                Case "SF"
                    prog.ponti.Add(New ClsPonteB(tipo + 4))
                Case "NF"
                    prog.ponti.Add(New ClsPonteB(tipo + 6))
                Case "Bw"
                    Select Case tipo
                        Case 1
                            prog.ponti.Add(New ClsPonteBW1(1))
                        Case 2
                            prog.ponti.Add(New ClsPonteBW2(1))
                        Case 3

                    End Select
                Case "R"
                    prog.ponti.Add(New ClsPonteR(tipo))
                Case "Ca"
                    prog.ponti.Add(New ClsPonteC(tipo))
                Case "Cb"
                    prog.ponti.Add(New ClsPonteC(tipo + 3))
                Case "PP"
                    prog.ponti.Add(New ClsPontePP(tipo))
                Case "P"
                    prog.ponti.Add(New ClsPonteP(tipo))
                Case "S"
                    prog.ponti.Add(New ClsPonteP(tipo + 2))
                Case "W"
                    prog.ponti.Add(New ClsPonteW(tipo))
                Case "IWa"
                    prog.ponti.Add(New ClsPonteIW(tipo))
                Case "IWb"
                    prog.ponti.Add(New ClsPonteIW(tipo + 2))
                Case "GF"
                    prog.ponti.Add(New ClsPonteGF(tipo))
                Case "A"
                    prog.ponti.Add(New ClsPonteA(tipo))
                Case "T"
                    prog.ponti.Add(New ClsPonteT(tipo))
                Case "SN"
                    prog.ponti.Add(New ClsPonteSN(tipo))
            End Select

            ' Works on the last element, relying on the Add above having appended the new object
            ' at the end.
            With prog.ponti.Item(prog.ponti.Count - 1)
                .descr = "Nuovo ponte " & cat
                ' The month index comes from the internal conditions, then the outdoor temperature
                ' and relative humidity are read from prog.clima at that same index.
                .cli.IndMese = prog.condInt.IndMese80
                .cli.Test = prog.clima.Te(.cli.IndMese)
                .cli.UrEst = prog.clima.Urel(.cli.IndMese)
            End With
            ' The new count is the one-based position of the object just added.
            prog.DefCondInt(prog.ponti.Count)

            ' DialogResult hides the dialog rather than closing it, which keeps the instance for reuse.
            lvwPonti.SelectedItems.Clear()
            DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub BtnAnnulla_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub CboCat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCat.SelectedIndexChanged
        If cboCat.SelectedItem IsNot Nothing Then
            ' Combo entries start with a one- to three-character code followed by a space; for an
            ' entry starting "Bw ", position 1 is 'w' and position 2 is a space, giving "Bw".
            ' Entries shorter than three characters would make Substring throw.
            If cboCat.SelectedItem.ToString.Substring(1, 1) = " " Then
                cat = cboCat.SelectedItem.ToString.Substring(0, 1)
            ElseIf cboCat.SelectedItem.ToString.Substring(2, 1) = " " Then
                cat = cboCat.SelectedItem.ToString.Substring(0, 2)
            Else
                cat = cboCat.SelectedItem.ToString.Substring(0, 3)
            End If
            CaricaPonti()
        End If
    End Sub

    Private Sub FrmNuovoPonte_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Private Sub FrmNuovoPonte_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            ' Setting index -1 fires CboCat_SelectedIndexChanged with no selected item, so it does
            ' nothing there.
            cboCat.SelectedIndex = -1
            Me.lvwPonti.Items.Clear()
        End If
    End Sub
End Class
