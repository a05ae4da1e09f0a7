' Edits the shared climate record in prog.clima and shows values read back from it. The
' constructor loads provinces over the record's OleDb connection and builds the grid rows.
' Choosing a province fills the town list and the reference-province list. Each user choice is
' written into prog.clima, and ScriviCoord, ScriviDatiStag and ScriviMedieMese then refill labels
' and grids from it. Writing lblGG sets lblZona, whose change fills the Urif and Ulim grids. Every
' activation runs Carica, which reselects the stored values and so fires the same handlers.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports it.zenvozo.base.ZenvozoForm
Imports it.zenvozo.base


Public Class FrmClimaEst
    Public Sub CboComune_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboComune.SelectedIndexChanged
        ' The item's indice holds the ID column read from the comuni table.
        prog.clima.IDcomune = CType(cboComune.SelectedItem, ClsCboItem).indice
        ' ScriviCoord also rewrites txtAlt, which fires TxtAlt_TextChanged and refreshes the
        ' seasonal and monthly values.
        ScriviCoord()

    End Sub

    Private Sub TxtAlt_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtAlt.KeyPress
        ' Letters and any punctuation character are dropped by replacing the key with ChrW(0);
        ' since '.', ',' and '-' count as punctuation, they are dropped too.
        If (Char.IsLetter(e.KeyChar)) Or
            (Char.IsPunctuation(e.KeyChar)) Then
            e.KeyChar = ChrW(0)
            Beep()
        End If
    End Sub
    Private Sub TxtAlt_TextChanged(sender As Object, e As EventArgs) Handles txtAlt.TextChanged


        ' Val reads only the leading numeric part, so "12a" gives 12 and empty text gives 0.
        prog.clima.Alt = Val(ZenvozoUtil.VirgPunto(txtAlt.Text))

        ScriviDatiStag()
        ScriviMedieMese()


    End Sub
    Private Sub LblGG_TextChanged(sender As Object, e As EventArgs) Handles lblGG.TextChanged
        ' Setting lblZona fires LblZona_TextChanged, so a new lblGG value also refills the Urif
        ' and Ulim grids.
        lblZona.Text = prog.clima.Zc

    End Sub
    Private Sub LblZona_TextChanged(sender As Object, e As EventArgs) Handles lblZona.TextChanged
        ' DefUrif and DefUlim run before Urif and Ulim are read; first index 0 goes to column 0,
        ' first index 1 to column 1.
        ZenvozoRif.DefUrif(prog.clima.Zc, 0)
        ZenvozoRif.DefUlim(prog.clima.Zc, prog.clima.Regione, 0, 0)
        ' Rows 0 to 2 are the Coperture, Pareti and Pavimenti rows added in the constructor.
        For ii As Integer = 0 To 2
            grdUrif.Rows(ii).Cells(0).Value = ZenvozoRif.Urif(0, ii).ToString("0.00")
        Next
        For ii As Integer = 0 To 2
            grdUlim.Rows(ii).Cells(0).Value = ZenvozoRif.Ulim(0, ii).ToString("0.00")
        Next
        ZenvozoRif.DefUrif(prog.clima.Zc, 0)
        For ii As Integer = 0 To 2
            grdUrif.Rows(ii).Cells(1).Value = ZenvozoRif.Urif(1, ii).ToString("0.00")
        Next
        For ii As Integer = 0 To 2
            grdUlim.Rows(ii).Cells(1).Value = ZenvozoRif.Ulim(1, ii).ToString("0.00")
        Next
    End Sub
    Public Sub New()
        InitializeComponent()
        ' ExecuteReader needs ConnCli to be open already, because the form never opens it.
        Dim Cmd As New OleDbCommand
        MdiParent = FrmMainIris
        Size = FrmMainIris.MisuraInt
        ColForm(Me, My.Resources.iris, applCol)
        Cmd.Connection = prog.clima.ConnCli
        Cmd.CommandText = "SELECT ID,sigla,prov FROM prov ORDER BY prov"
        Dim Datar As OleDbDataReader = Cmd.ExecuteReader
        If Not Datar.IsClosed Then
            Dim [it] As New ClsCboItem
            While Datar.Read
                [it] = New ClsCboItem
                ' The ID goes in indice and the text is "sigla - prov". Later code takes the first
                ' two characters of the item's string as the sigla.
                [it].indice = Datar("ID")
                [it].testo = Datar("sigla").ToString +
                                " - " +
                                Datar("prov").ToString
                cboProv.Items.Add([it])
            End While
        End If
        Datar.Close()
        ' ScriviMedieMese writes rows 0 to 11, columns 0 to 2, so those cells must exist after
        ' this call.
        MesiGrd(grdCli, 0)
        ' The order of these rows must match the second index of Urif and Ulim read in
        ' LblZona_TextChanged.
        With grdUrif
            .Rows.Add()
            .Rows(0).HeaderCell.Value = "Coperture"
            .Rows.Add()
            .Rows(1).HeaderCell.Value = "Pareti"
            .Rows.Add()
            .Rows(2).HeaderCell.Value = "Pavimenti"
        End With
        With grdUlim
            .Rows.Add()
            .Rows(0).HeaderCell.Value = "Coperture"
            .Rows.Add()
            .Rows(1).HeaderCell.Value = "Pareti"
            .Rows.Add()
            .Rows(2).HeaderCell.Value = "Pavimenti"
        End With

    End Sub
    Private Sub CboProv_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboProv.SelectedIndexChanged
        Dim Cmd As New OleDbCommand("", prog.clima.ConnCli)
        Dim Datar As OleDbDataReader
        Dim [it] As ClsCboItem
        prog.clima.Sigla = cboProv.SelectedItem.ToString.Substring(0, 2)
        ScriviCoord()
        cboComune.Items.Clear()
        Cmd.CommandText = "SELECT ID, sigla, comune FROM comuni " +
                    "WHERE sigla = ? " +
                    "ORDER BY comune"
        ' OleDb matches ? placeholders by position, so the parameter name is not used for
        ' matching.
        Cmd.Parameters.AddWithValue("@sigla", prog.clima.Sigla)
        Datar = Cmd.ExecuteReader
        While Datar.Read
            [it] = New ClsCboItem
            [it].testo = Datar("comune").ToString
            [it].indice = Datar("ID")
            cboComune.Items.Add([it])
        End While
        Datar.Close()

        ' The reference list starts with the chosen province itself, then adds the provinces that
        ' confProv links to it.
        Dim ss As String = ""
        Dim sigleConf As New List(Of String)
        cboProv2.Items.Clear()
        cboProv2.Text = ""
        cboProv2.Items.Add(cboProv.SelectedItem.ToString)
        Cmd.CommandText = "SELECT * FROM confProv WHERE sigla = ? ORDER BY siglaConf"
        ' This query still uses the @sigla parameter attached above.
        Datar = Cmd.ExecuteReader
        While Datar.Read
            ss += "?,"
            sigleConf.Add(Datar("siglaConf").ToString)
        End While
        Datar.Close()
        ' The @sigla parameter is removed so the parameters line up one by one with the IN
        ' placeholders.
        Cmd.Parameters.Clear()
        For Each siglaConf As String In sigleConf
            Cmd.Parameters.AddWithValue("@p" & Cmd.Parameters.Count.ToString, siglaConf)
        Next
        ' With no confProv rows, the chosen province is the only entry.
        If ss.Length > 0 Then
            ss = ss.Substring(0, ss.Length - 1)
            Cmd.CommandText = "SELECT sigla, prov FROM prov WHERE sigla IN ( " + ss + " ) " +
                              "ORDER BY sigla"
            Datar = Cmd.ExecuteReader
            While Datar.Read
                cboProv2.Items.Add(Datar("sigla").ToString + " - " + Datar("prov").ToString)
            End While
            Datar.Close()
        End If
        ' Selecting index 0 fires CboProv2_SelectedIndexChanged, so the chosen province becomes
        ' the reference by default.
        cboProv2.SelectedIndex = 0

    End Sub
    Private Sub FrmProg_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Carica()

    End Sub
    Private Sub Carica()
        Dim ClimaWK As ClsClima = prog.clima
        Dim Alt As Double, SiglaRif As String
        ' Alt and SiglaRif are saved first because the selections below fire handlers that
        ' overwrite SiglaRif and txtAlt. They are put back at the end.
        Alt = ClimaWK.Alt
        SiglaRif = ClimaWK.SiglaRif
        ' Checking a radio fires RbtNorma_CheckedChanged, which writes its Tag back into IndNorma.
        If ClimaWK.IndNorma = 0 Then
            rbtNorma94.Checked = True
        Else
            rbtNorma16.Checked = True
            If ClimaWK.IndGG = 1 Then
                rbtGGnorma.Checked = True
            Else
                rbtGGdpr.Checked = True
            End If
        End If
        ' Selecting the province refills cboComune and cboProv2, so the town and reference loops
        ' must come after this one. With no match the selection stays as it was.
        For Each Prov In cboProv.Items
            If Prov.ToString.Substring(0, 2) = ClimaWK.Sigla Then cboProv.SelectedItem = Prov : Exit For
        Next
        For Each [it] As ClsCboItem In cboComune.Items
            If [it].indice = ClimaWK.IDcomune Then cboComune.SelectedItem = [it] : Exit For
        Next
        For Each Prov In cboProv2.Items
            If Prov.ToString.Substring(0, 2) = SiglaRif Then cboProv2.SelectedItem = Prov : Exit For
        Next
        txtAlt.Text = Alt.ToString
        ClimaWK = Nothing
    End Sub
    Private Sub CboProv2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboProv2.SelectedIndexChanged
        prog.clima.SiglaRif = cboProv2.SelectedItem.ToString.Substring(0, 2)
        ScriviDatiStag()
        ScriviMedieMese()
    End Sub
    Private Sub ScriviDatiStag()
        Dim ClimaWK As ClsClima = prog.clima
        Dim TgenRif As Double
        lblGG.Text = ClimaWK.GG.ToString("0")
        lblTprog.Text = ClimaWK.Tprog.ToString("0.0")
        lblTme.Text = ClimaWK.Tme.ToString("0.0")
        lblTmeR.Text = ClimaWK.TmeRisc.ToString("0.0")
        ' TgenRif is the lowest of Te(1) to Te(12), not month 1 alone. For example, Te(1)=2.1 and
        ' Te(2)=1.5 show 1.5.
        TgenRif = ClimaWK.Te(1)
        For ii As Integer = 2 To 12
            If ClimaWK.Te(ii) < TgenRif Then TgenRif = ClimaWK.Te(ii)
        Next
        lblTgennaio.Text = TgenRif.ToString("0.0")
        ClimaWK = Nothing
    End Sub

    Private Sub ScriviMedieMese()
        With grdCli
            For ii As Integer = 1 To 12
                ' Month ii goes to row ii-1. Urel is scaled by 100, so 0.65 shows as 65.
                .Rows(ii - 1).Cells(0).Value = prog.clima.Te(ii).ToString("0.0")
                .Rows(ii - 1).Cells(1).Value = prog.clima.Press(ii).ToString("0")
                .Rows(ii - 1).Cells(2).Value = (prog.clima.Urel(ii) * 100).ToString("0")
            Next
        End With

    End Sub

    Private Sub ScriviCoord()
        With prog.clima
            lblProv.Text = UCase(.Prov)
            lblLatGr.Text = .LatGr.ToString
            lblLatPr.Text = .LatMin.ToString
            lblLongGr.Text = .LongGr.ToString
            lblLongPr.Text = .LongMin.ToString
            ' Writing txtAlt fires TxtAlt_TextChanged, which parses the value back into Alt and
            ' refreshes the data.
            txtAlt.Text = .Alt.ToString
        End With
    End Sub

    Private Sub RbtNorma_CheckedChanged(sender As Object, e As EventArgs) Handles rbtNorma94.CheckedChanged, rbtNorma16.CheckedChanged
        Dim rb = CType(sender, RadioButton)
        ' CheckedChanged fires on both the button turning off and the one turning on; only the
        ' checked one acts.
        If rb.Checked Then
            prog.clima.IndNorma = CByte(rb.Tag)

            ScriviDatiStag()
            ScriviMedieMese()
            ' When grpGG is hidden, rbtGGdpr is forced on, which fires RbtGG_CheckedChanged and
            ' writes its Tag into IndGG.
            If prog.clima.IndNorma = 1 Then
                grpGG.Visible = True
            Else
                grpGG.Visible = False
                rbtGGdpr.Checked = True
            End If

        End If
    End Sub
    Private Sub RbtGG_CheckedChanged(sender As Object, e As EventArgs) Handles rbtGGdpr.CheckedChanged, rbtGGnorma.CheckedChanged
        Dim rb = CType(sender, RadioButton)
        If rb.Checked Then
            prog.clima.IndGG = CByte(rb.Tag)
            ' TextChanged fires only when the text actually changes; then the zone label and the
            ' Urif/Ulim grids are refreshed.
            lblGG.Text = prog.clima.GG.ToString("0")
        End If
    End Sub

    ''' <summary>
    ''' Form setup is done in New and Carica instead.
    ''' </summary>
    Private Sub FrmClimaEst_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub


    Private Sub lblZona_Click(sender As Object, e As EventArgs) Handles lblZona.Click

    End Sub

    Private Sub grdUrif_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdUrif.CellContentClick

    End Sub

    Private Sub lblTgennaio_Click(sender As Object, e As EventArgs) Handles lblTgennaio.Click

    End Sub

    Private Sub lblTmeR_Click(sender As Object, e As EventArgs) Handles lblTmeR.Click

    End Sub
End Class
