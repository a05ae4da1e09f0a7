''' <summary>
''' Indoor conditions of the project (prog.condInt, UNI EN ISO 13788): the method, its data, the
''' monthly indoor temperature and humidity and the critical months. FrmMainIris opens the list of
''' bridges only once IndMese100 is not 0, so the conditions are computed whenever the form is shown.
''' </summary>
Public Class FrmClimaInt

    ''' <summary>
    ''' True while the controls are filled from prog.condInt, so their handlers write nothing back.
    ''' </summary>
    Private bCarica As Boolean

    Public Sub New()
        InitializeComponent()
        MdiParent = FrmMainIris
        Size = FrmMainIris.MisuraInt
        InitFormFiglio(Me)
        ColForm(Me, My.Resources.iris, applCol)
        For i As Integer = 1 To 5
            cboClasse.Items.Add(i.ToString & " - " & ZenvozoStringhe.SclassiVap(i))
        Next
        MesiGrd(grdCond, 0)
    End Sub

    ''' <summary>
    ''' prog is replaced by Nuovo and Apri, and the outdoor climate may have changed, so the controls
    ''' are reloaded and the conditions recomputed each time the form comes back.
    ''' </summary>
    Private Sub FrmClimaInt_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Carica()
        Calcola()
    End Sub

    Private Sub Carica()
        bCarica = True
        With prog.condInt
            Select Case .TipoCalcSup
                Case 1
                    rbtCost.Checked = True
                Case 2
                    rbtRicAria.Checked = True
                Case Else
                    rbtClasse.Checked = True
            End Select
            ' Classes run 1 to 5; any other value leaves the list unselected.
            If .IndClass >= 1 And .IndClass <= 5 Then
                cboClasse.SelectedIndex = .IndClass - 1
            Else
                cboClasse.SelectedIndex = -1
            End If
            txtTint.Text = .Tint.ToString
            txtPhiI.Text = .PhiI.ToString
            txtRicAria.Text = .RicAria.ToString
            txtG.Text = .G.ToString
            txtVol.Text = .Vol.ToString
        End With
        bCarica = False
        AbilitaDati()
    End Sub

    ''' <summary>
    ''' 0 humidity class, 1 constant indoor temperature and humidity, 2 air change and vapour
    ''' production, as ClsCondSup.TipoCalcSup.
    ''' </summary>
    Private Function TipoSel() As Byte
        If rbtCost.Checked Then Return 1
        If rbtRicAria.Checked Then Return 2
        Return 0
    End Function

    ''' <summary>
    ''' Each setter of ClsCondSup recomputes with its own method, so the method is set last: it
    ''' refreshes the monthly Ti and then the pressures, URi and critical months.
    ''' </summary>
    Private Sub Calcola()
        prog.condInt.TipoCalcSup = TipoSel()
        ScriviRis()
    End Sub

    Private Sub ScriviRis()
        With prog.condInt
            For ii As Integer = 1 To 12
                grdCond.Rows(ii - 1).Cells(0).Value = .Ti(ii).ToString("0.0")
                ' URi is a fraction; 0.65 shows as "65".
                grdCond.Rows(ii - 1).Cells(1).Value = (.URi(ii) * 100).ToString("0")
            Next
            ' Month 0 means no heated month from October to April was found critical.
            If .IndMese80 = 0 Then
                lblMese80.Text = "-"
            Else
                lblMese80.Text = ZenvozoUtil.Mese(.IndMese80)
            End If
            lblFrsi.Text = .FrsiMax80.ToString("0.000")
            If .IndMese100 = 0 Then
                lblMese100.Text = "-"
            Else
                lblMese100.Text = ZenvozoUtil.Mese(.IndMese100)
            End If
        End With
    End Sub

    ''' <summary>
    ''' The indoor temperature is used by every method (for the heated months by methods 0 and 2);
    ''' the other data only by their own method.
    ''' </summary>
    Private Sub AbilitaDati()
        Dim tipo As Byte = TipoSel()
        cboClasse.Enabled = (tipo = 0)
        txtPhiI.Enabled = (tipo = 1)
        txtRicAria.Enabled = (tipo = 2)
        txtG.Enabled = (tipo = 2)
        txtVol.Enabled = (tipo = 2)
    End Sub

    Private Sub RbtMetodo_CheckedChanged(sender As Object, e As EventArgs) Handles rbtClasse.CheckedChanged,
        rbtCost.CheckedChanged, rbtRicAria.CheckedChanged
        If Not CType(sender, RadioButton).Checked Then Exit Sub
        If bCarica Then Exit Sub
        AbilitaDati()
        Calcola()
    End Sub

    Private Sub CboClasse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboClasse.SelectedIndexChanged
        If bCarica Or cboClasse.SelectedIndex < 0 Then Exit Sub
        prog.condInt.IndClass = cboClasse.SelectedIndex + 1
        Calcola()
    End Sub

    Private Sub TxtDati_TextChanged(sender As Object, e As EventArgs) Handles txtTint.TextChanged,
        txtPhiI.TextChanged, txtRicAria.TextChanged, txtG.TextChanged, txtVol.TextChanged
        If bCarica Then Exit Sub
        ' Val stops at the first non-numeric character and gives 0 for empty text.
        With prog.condInt
            .Tint = Val(ZenvozoUtil.VirgPunto(txtTint.Text))
            .PhiI = Val(ZenvozoUtil.VirgPunto(txtPhiI.Text))
            .RicAria = Val(ZenvozoUtil.VirgPunto(txtRicAria.Text))
            .G = Val(ZenvozoUtil.VirgPunto(txtG.Text))
            .Vol = Val(ZenvozoUtil.VirgPunto(txtVol.Text))
        End With
        Calcola()
    End Sub

    Private Sub TxtDati_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTint.KeyPress,
        txtPhiI.KeyPress, txtRicAria.KeyPress, txtG.KeyPress, txtVol.KeyPress
        e.KeyChar = ZenvozoUtil.Reali(e.KeyChar)
    End Sub
End Class
