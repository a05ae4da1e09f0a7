' Edits a thermal bridge: layer thicknesses in two grids, materials placed by clicking cells of a
' rendered drawing, and outdoor and indoor climate for each environment tab. Each edit that
' changes the bridge first calls AddPonte to push a clone onto a bounded undo history, then
' changes the shared ponte or gestFrm state and redraws through AggPonte or Aggiorna. The current
' selection lives in grafica.SelMat and in indOrizz/indVert, which the drawing, EvidGrd and the
' context menu all read. The calculation runs only after ValidaMat reports no error; the form then
' hides and opens the bridge's first result node in the main tree.
Imports it.zenvozo.base
Imports System.Data.SQLite
Imports System.Collections.ObjectModel

Partial Public Class FrmDefPonte
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Undo history of bridge snapshots; IDvers is the current position in it, and AddPonte drops
    ''' any entries past that position before appending.
    ''' </summary>
    Private ponti As New Collection(Of Iris5.ClsPonte)
    ''' <summary>
    ''' Cap on the number of snapshots kept in ponti; once it is exceeded, the oldest snapshot is
    ''' discarded.
    ''' </summary>
    Private IDversMax As Integer = 5
    Private azienda As String = ""
    ''' <summary>
    ''' Page size passed to CaricaMat when the material list is reloaded.
    ''' </summary>
    Private nRec As Integer = 50

    ''' <summary>
    ''' Material being edited in the material panel; MnuIns writes it into the selected cells and
    ''' MnuCopia loads it from one cell.
    ''' </summary>
    Private mtrl As New ClsMateriale
    ''' <summary>
    ''' Display zoom factor of PicGraf relative to PnlGraf, kept between 1 and 10 by the zoom
    ''' buttons.
    ''' </summary>
    Private Nzoom As Integer = 1
    ''' <summary>
    ''' Render factor: the drawing is produced at this multiple of the panel size, so click
    ''' coordinates are scaled by Nzoom0/Nzoom to reach image pixels.
    ''' </summary>
    Private Nzoom0 As Integer = 2


    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.MdiParent = FrmMainIris
        Call ColForm(Me, My.Resources.iris, applCol)
        Me.BtnInfo.BackColor = Color.White
        Me.BtnInfoMat.BackColor = Color.White
        Me.btnC.BackColor = Color.White
        Me.BtnBtr0.BackColor = Color.White
        Me.BtnBtr1.BackColor = Color.White
        Me.BtnBtr2.BackColor = Color.White
        Me.BtnBtr3.BackColor = Color.White

        Me.WindowState = FormWindowState.Maximized
        Me.Size = FrmMainIris.MisuraInt()

        ' The image is rendered at twice the panel size, independent of the current display zoom.
        Wimg = PnlGraf.Width * Nzoom0
        Himg = PnlGraf.Height * Nzoom0

        With GrdRT
            .Rows.Add(5)
            .Rows(0).HeaderCell.Value = "Limite superiore resistenza"
            .Rows(1).HeaderCell.Value = "Limite inferiore resistenza"
            .Rows(2).HeaderCell.Value = "Resistenza totale"
            .Rows(3).HeaderCell.Value = "Rapporto tra resistenze"
            .Rows(4).HeaderCell.Value = "Errore resistenza"
        End With

        With GrdU
            .Rows.Add(4)
            For i As Integer = 0 To 3
                .Rows(i).HeaderCell.Value = "Struttura " & (i + 1).ToString
            Next

        End With

        With GrdStrutt
            .Rows.Add(2)
            .Rows(0).HeaderCell.Value = "Seleziona struttura 1"
            .Rows(1).HeaderCell.Value = "Seleziona struttura 2"
            For i As Integer = 0 To 1
                .Rows(i).Cells(0).Value = "Da archivio"
                .Rows(i).Cells(1).Value = "Crea struttura"
            Next

        End With

        Dim dtr As OleDb.OleDbDataReader
        Dim cmm As New OleDb.OleDbCommand("", ZenvozoIO.conn)
        CboTerreno.Items.Clear()
        cmm.CommandText = "SELECT * from terreno order by cat"
        dtr = cmm.ExecuteReader
        Do While dtr.Read
            ' Each ground item carries its description together with its conductivity and
            ' resistance columns.
            Dim el As New ClsCboItem(dtr("desc").ToString, dtr("cond"), dtr("res"))
            CboTerreno.Items.Add(el)
        Loop
        dtr.Close()


        cmm.CommandText = "SELECT * from ambConf order by ID"
        dtr = cmm.ExecuteReader
        Do While dtr.Read
            ' The same item instance is added to all four environment combos, so they list
            ' identical choices in database order.
            Dim el As New ClsCboItem(dtr("descr").ToString, dtr("btr"), 0)
            CboBtr0.Items.Add(el)
            CboBtr1.Items.Add(el)
            CboBtr2.Items.Add(el)
            CboBtr3.Items.Add(el)
        Loop
        dtr.Close()
    End Sub

    Private Sub FrmParete_Activated(sender As Object, e As System.EventArgs) Handles MyBase.Activated
        FrmMainIris.pnlLeft.Enabled = True
        ' Checks the user database for materials of category CPT on every activation, so the CPT
        ' entry appears only while at least one such material exists.
        Dim cmdCpt As New SQLiteCommand("SELECT * from materiali WHERE cat='CPT'ORDER BY ID", ZenvozoIO.connUte)
        Try
            Dim dtr As SQLiteDataReader = cmdCpt.ExecuteReader
            If dtr.HasRows Then
                ' The CPT entry is always kept at index 1 and is inserted into or removed from
                ' both category lists together, keeping their indices aligned. Any exception here,
                ' including an index error on a list with fewer than two items, is swallowed, and
                ' Carica still runs.
                If CboCat.Items(1).ToString <> "CPT - Correzione ponti termici" Then
                    CboCat.Items.Insert(1, "CPT - Correzione ponti termici")
                    CboCatMat.Items.Insert(1, "CPT - Correzione ponti termici")
                End If
            Else
                If CboCat.Items(1).ToString = "CPT - Correzione ponti termici" Then
                    CboCat.Items.RemoveAt(1)
                    CboCatMat.Items.RemoveAt(1)
                End If
            End If
            dtr.Close()
        Catch ex As Exception

        End Try
        Call Carica()
    End Sub

    Private Sub BtnArch_Click(sender As System.Object, e As System.EventArgs)
        FrmArchMat.Owner = Me
        FrmArchMat.ShowDialog()
    End Sub

    Private Sub RbtDato_CheckedChanged(sender As Object, e As System.EventArgs) Handles RbtDatoUte.CheckedChanged, RbtDato6946.CheckedChanged, RbtDato11552.CheckedChanged, RbtDato10351.CheckedChanged, RbtDato10456.CheckedChanged, RbtDato10355.CheckedChanged, RbtDatoAziende.CheckedChanged, RbtDato10351n.CheckedChanged, RbtDatoLett.CheckedChanged
        Dim rbtCorr As RadioButton = CType(sender, RadioButton)
        ' The event also fires for the button being unchecked, so only the newly checked button
        ' acts.
        If rbtCorr.Checked Then
            provDato = rbtCorr.Tag.ToString
            azienda = ""
            ' Materials from a company source wait for a company to be chosen; a single available
            ' company is selected automatically.
            If provDato = "azienda" Then
                CboAziende.Visible = True
                CboAziende.SelectedIndex = -1
                If CboAziende.Items.Count = 1 Then CboAziende.SelectedIndex = 0
            Else
                CboAziende.Visible = False
                ' Restarts paging at the first record before the material list is reloaded from
                ' the newly chosen source.
                iIni = 0
                CaricaMat(GrdMat, LblNrElem, BtnSucc, catMat, azienda, provDato, iIni, nRec)
            End If
        End If
    End Sub

    Private Sub GrdSpessOrizz_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GrdSpessOrizz.CellEndEdit
        ' The snapshot is taken before the thickness changes, so undo returns to the previous
        ' value.
        Call AddPonte()
        ValCella(GrdSpessOrizz.Rows(0).Cells(e.ColumnIndex).Value, 0, -1, 0)
        gestFrm.SpessOrizz(e.ColumnIndex) = Val(VirgPunto(GrdSpessOrizz.Rows(0).Cells(e.ColumnIndex).Value.ToString))
        Call AggPonte()
        ' For category C bridges of type 1 or 4, the matching thickness from ParSup's layers is
        ' copied back into the other grid so that both grids show the same layer. The bounds check
        ' uses ParInf's layer count.
        If ponte.Cat = "C" And (ponte.Tipo = 1 Or ponte.Tipo = 4) Then
            If e.ColumnIndex < CType(ponte.ParInf, ClsPareteBase).materiali.Count Then
                GrdSpessVert.Rows(e.ColumnIndex).Cells(0).Value = CType(ponte.ParSup, ClsPareteBase).materiali(e.ColumnIndex).Spess.ToString
            End If
        End If

    End Sub
    Private Sub GrdSpessVert_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GrdSpessVert.CellEndEdit
        Call AddPonte()
        ValCella(GrdSpessVert.Rows(e.RowIndex).Cells(0).Value, 0, -1, 0)
        gestFrm.SpessVert(e.RowIndex) = Val(VirgPunto(GrdSpessVert.Rows(e.RowIndex).Cells(0).Value.ToString))
        Call AggPonte()
        ' Same mirroring as in the horizontal grid, with the row index used as the layer index.
        If ponte.Cat = "C" And (ponte.Tipo = 1 Or ponte.Tipo = 4) Then
            If e.RowIndex < CType(ponte.ParInf, ClsPareteBase).materiali.Count Then
                GrdSpessOrizz.Rows(0).Cells(e.RowIndex).Value = CType(ponte.ParSup, ClsPareteBase).materiali(e.RowIndex).Spess.ToString
            End If
        End If

    End Sub

    ''' <summary>
    ''' Highlights the grid cells for indOrizz/indVert. Grid positions are offset by
    ''' gestFrm.initOrizz/initVert; for example, with initOrizz 2 and four columns, indOrizz 3
    ''' selects column 1, while indOrizz 6 selects nothing. Each grid has its own Try, so a failure
    ''' in one still lets the other update.
    ''' </summary>
    Private Sub EvidGrd()
        Try
            With GrdSpessOrizz
                For i As Integer = 1 To .ColumnCount
                    .Rows(0).Cells(i - 1).Selected = False
                Next
                If indOrizz >= gestFrm.initOrizz And indOrizz < (.ColumnCount + gestFrm.initOrizz) Then
                    .Rows(0).Cells(indOrizz - gestFrm.initOrizz).Selected = True
                End If
            End With
        Catch ex As Exception

        End Try
        Try
            With GrdSpessVert
                For i As Integer = 1 To .RowCount
                    .Rows(i - 1).Cells(0).Selected = False
                Next
                If indVert >= gestFrm.initVert And indVert < (.RowCount + gestFrm.initVert) Then
                    .Rows(indVert - gestFrm.initVert).Cells(0).Selected = True
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub PicGraf_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PicGraf.MouseClick
        TipMat.SetToolTip(PicGraf, "")
        ' Converts a click on the zoomed picture to pixels of the rendered image. With Nzoom0 2
        ' and Nzoom 1, a click at (100,50) becomes (200,100); at Nzoom 4 it becomes (50,25).
        Dim pt As Point = New Point(Nzoom0 * e.X / Nzoom, Nzoom0 * e.Y / Nzoom)
        ' Gives the horizontal and vertical cell indices; (-1,-1) means the point hit no cell, and
        ' such a point is never added to the selection.
        Dim vMat As Integer() = grafica.PuntoToInd(pt)

        If e.Button = MouseButtons.Left Then
            ' Ctrl+left click adds the cell to the selection without removing it if already
            ' present; a plain left click replaces the selection.
            If My.Computer.Keyboard.CtrlKeyDown Then
                Dim presente As Boolean = False
                For Each g As Integer() In grafica.SelMat
                    If g(0) = vMat(0) And g(1) = vMat(1) Then
                        presente = True
                        Exit For
                    End If
                Next
                If Not presente Then
                    If Not (vMat(0) = -1 And vMat(1) = -1) Then grafica.SelMat.Add(vMat)
                End If
            Else
                grafica.SelMat.Clear()
                If Not (vMat(0) = -1 And vMat(1) = -1) Then grafica.SelMat.Add(vMat)
            End If
        Else
            ' A right click on an already selected cell keeps the whole selection, so the context
            ' menu acts on all of it; otherwise the clicked cell becomes the only selection.
            Dim presente As Boolean = False
            For Each g As Integer() In grafica.SelMat
                If g(0) = vMat(0) And g(1) = vMat(1) Then
                    presente = True
                    Exit For
                End If
            Next
            If Not presente Then
                grafica.SelMat.Clear()
                If Not (vMat(0) = -1 And vMat(1) = -1) Then grafica.SelMat.Add(vMat)
            End If
        End If
        ' indOrizz/indVert are set only for a single selection, and they come from the clicked
        ' cell, not from the stored entry.
        If grafica.SelMat.Count = 1 Then
            indOrizz = vMat(0)
            indVert = vMat(1)
            Call EvidGrd()
        Else
            indOrizz = -1
            indVert = -1
        End If
        ' Redraws from scratch, then overlays the highlight of each selected cell before the image
        ' is shown.
        Call grafica.DisegnaPonteMat(Wimg, Himg, 1, Nothing)
        For Each g As Integer() In grafica.SelMat
            grafica.EvidMat(g(0), g(1))
        Next
        PicGraf.Image = grafica.img

        If e.Button = MouseButtons.Right Then
            If grafica.SelMat.Count = 1 Then
                ' A cell with -1 on one axis only can still be selected, but it shows no menu.
                If indOrizz < 0 Or indVert < 0 Then Exit Sub
                MnuCopia.Visible = True
                ' VisMenu decides whether split and delete apply to this cell. Colour is offered
                ' only when the material has a nonzero conductivity.
                Dim visML() As Boolean = gestFrm.VisMenu(indOrizz, indVert)
                MnuDiv.Visible = visML(0)
                MnuElim.Visible = visML(1)
                If ponte.Mtrl(indOrizz, indVert).Lambda = 0 Then MnuCol.Visible = False Else MnuCol.Visible = True
            Else
                MnuCopia.Visible = False
                MnuDiv.Visible = False
                MnuElim.Visible = False
                MnuIns.Visible = True
                MnuCol.Visible = True
                For Each g As Integer() In grafica.SelMat
                    If ponte.Mtrl(g(0), g(1)).Lambda = 0 Then
                        MnuCol.Visible = False
                        Exit For
                    End If
                Next
            End If
            CtmMat.Show(PicGraf, e.X, e.Y)
        End If

    End Sub


    Private Sub MnuIns_Click(sender As System.Object, e As System.EventArgs) Handles MnuIns.Click
        ' A material with zero conductivity is rejected before any snapshot is taken, so the undo
        ' history is left unchanged.
        If mtrl.Lambda = 0 Then
            MessageBox.Show("Inserire la conduttività")
            TxtLambda.Focus()
            Exit Sub
        End If
        ' A material described exactly as "Terreno" is forced into the TRN category with that
        ' category's colour.
        If mtrl.Descr = "Terreno" Then
            mtrl.cat = "TRN"
            mtrl.Colore = Colore("TRN")
        End If

        Call AddPonte()
        For Each g As Integer() In grafica.SelMat
            ' The same mtrl object is assigned to every selected cell.
            ponte.Mtrl(g(0), g(1)) = mtrl
        Next
        Call AggPonte()
    End Sub


    Private Sub MnuCopia_Click(sender As System.Object, e As System.EventArgs) Handles MnuCopia.Click
        ' Clones the cell's material into the editing buffer and shows it in the material fields.
        mtrl = ponte.Mtrl(indOrizz, indVert).Clone
        Call ScriviMat(mtrl)
    End Sub

    Private Sub FrmDefPonte_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        PicGraf.Width = PnlGraf.Width
        PicGraf.Height = PnlGraf.Height
        PicGraf.Top = 0
        PicGraf.Left = 0
        ' Any resize resets the zoom to 1 and recomputes the render size from the new panel size.
        Nzoom = 1
        Wimg = PnlGraf.Width * Nzoom0
        Himg = PnlGraf.Height * Nzoom0
        BtnZoomMeno.Enabled = False
        BtnZoomPiu.Enabled = True
        ' Resize can fire from the constructor's window-state and size changes, before any drawing
        ' exists, so the redraw is skipped then.
        If Not grafica Is Nothing Then
            Call AggPonte()
        End If
    End Sub

    Private Sub Txt_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TxtLambda.KeyPress, TxtMu.KeyPress, TxtURest.KeyPress, TxtTest.KeyPress
        e.KeyChar = Reali(e.KeyChar)
    End Sub

    Private Sub TxtLambda_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TxtLambda.KeyUp
        ' Val reads a period as the decimal separator and returns 0 for text with no leading
        ' number, so an empty box leaves Lambda at 0, which MnuIns refuses.
        mtrl.Lambda = Val(VirgPunto(TxtLambda.Text))
    End Sub

    Private Sub TxtDescr_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TxtDescrMat.KeyUp
        mtrl.Descr = TxtDescrMat.Text
    End Sub

    Private Sub CboCatMat_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CboCatMat.SelectedIndexChanged
        If CboCatMat.SelectedIndex >= 0 Then
            ' The category code is the first three characters of the item text, for example "CPT"
            ' from "CPT - Correzione ponti termici".
            mtrl.cat = CboCatMat.SelectedItem.ToString.Substring(0, 3)
            If mtrl.cat = "CPT" Then
                LblIsokorb.ForeColor = Color.Red
                LblIsokorb.Visible = True
            Else
                LblIsokorb.Visible = False
            End If
        End If
    End Sub

    Private Sub TxtMu_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TxtMu.KeyUp
        mtrl.Mu = Val(VirgPunto(TxtMu.Text))
    End Sub

    Private Sub TxtTest_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TxtTest.KeyUp
        ponte.cli.Test = Val(VirgPunto(TxtTest.Text))
        prog.DefCondInt(IDpon)
    End Sub

    Private Sub TxtURest_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TxtURest.KeyUp
        ' The box shows a percentage while the climate stores a fraction: 65 becomes 0.65.
        ponte.cli.UrEst = Val(VirgPunto(TxtURest.Text)) / 100
        ' Recomputes the indoor conditions after every change to the outdoor values.
        prog.DefCondInt(IDpon)
    End Sub

    Private Sub CboMese_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CboMese.SelectedIndexChanged
        If CboMese.SelectedIndex >= 0 Then
            With ponte.cli
                ' Combo positions 0–11 map to months 1–12. Position 12 gives 13, which uses the
                ' project temperature and the humidity of month 1 instead of a monthly value.
                .IndMese = CboMese.SelectedIndex + 1
                If .IndMese = 13 Then
                    .Test = prog.clima.tProg
                    .UrEst = prog.clima.Urel(1)
                Else
                    .Test = prog.clima.Te(.IndMese)
                    .UrEst = prog.clima.Urel(.IndMese)
                End If
                prog.DefCondInt(IDpon)
                Call ScriviTemper()
            End With
        End If

    End Sub

    ''' <summary>
    ''' Writes the outdoor values and then, for each of the four environment tabs, that
    ''' environment's type, temperature and humidity.
    ''' </summary>
    Private Sub ScriviTemper()
        Dim ind As Integer
        Dim temp As Double
        Dim Ur As Double
        Dim oCtr As Control
        Dim btr As Double
        With ponte.cli
            TxtTest.Text = .Test.ToString("0.0")
            TxtURest.Text = (.UrEst * 100).ToString("0.0")

            For i As Integer = 0 To 3
                ind = ponte.cli.Bint(i)
                ' Boundary codes above 2 are shifted down by 10, so 11 becomes 1 and 12 becomes 2.
                ' Any negative result skips the tab.
                If ind > 2 Then ind = ind - 10
                If ind > -1 Then
                    temp = .Temper(i)
                    Ur = .Ur(i)
                    btr = .Btr(i)
                    For Each oCtr In Me.TabAmb.TabPages(i).Controls
                        ' The combo lists the types in reverse order: type 0 is at index 2 and
                        ' type 2 at index 0.
                        If oCtr.Name Like "CboBint*" Then CType(oCtr, ComboBox).SelectedIndex = 2 - ind
                        ' The Btr panel is written only for type 1.
                        If ind = 1 Then
                            If oCtr.Name Like "PnlBtr*" Then
                                Call ScriviBtr(CType(oCtr, Panel), .BambNrisc(i), btr)
                            End If
                            .Btr(i) = btr
                        End If
                        ' The values read before the loop are restored after each control is set,
                        ' so the stored values survive whatever changes the controls trigger.
                        .Temper(i) = temp
                        .Ur(i) = Ur
                        If oCtr.Name Like "TxtT*" Then oCtr.Text = .Temper(i).ToString("0.0")
                        If oCtr.Name Like "TxtUr*" Then oCtr.Text = (.Ur(i) * 100).ToString("0.0")
                    Next
                End If
            Next
        End With

    End Sub

    Private Sub ScriviBtr(ByRef pnl As Panel, Bamb As Integer, btr As Double)
        For Each oCtr As Control In pnl.Controls
            ' BambNrisc is 1-based while the combo index is 0-based.
            If oCtr.Name Like "CboBtr*" Then CType(oCtr, ComboBox).SelectedIndex = Bamb - 1
            If oCtr.Name Like "TxtBtr*" Then oCtr.Text = btr.ToString
        Next
    End Sub

    Private Sub TxtDescrPonte_TextChanged(sender As Object, e As System.EventArgs) Handles TxtDescrPonte.TextChanged
        ponte.descr = TxtDescrPonte.Text
        ' Keeps the tree node label in sync as the description is typed.
        FrmMainIris.AggiornaNodo(ponte, IDpon)
    End Sub

    Private Sub BtnCalc_Click(sender As System.Object, e As System.EventArgs) Handles BtnCalc.Click
        Dim err() As Integer = ponte.ValidaMat
        ' ValidaMat returns -1 in all three slots when the bridge is valid. Otherwise slot 0 holds
        ' the error kind and slots 1–2 hold the offending indices.
        If err(0) = -1 And err(1) = -1 And err(2) = -1 Then
            Cursor = Cursors.WaitCursor
            FrmMainIris.prbCalc.Visible = True
            ponte.Calcola()
            FrmMainIris.prbCalc.Visible = False
            Cursor = Cursors.Default

            Me.Hide()
            FrmMainIris.AggiornaNodo(ponte, Iris5.IDpon)
            Try
                ' Opens the first child of this bridge's node, which is the third branch under the
                ' root at position IDpon-1, by simulating a left click; the exception is swallowed
                ' if the tree lacks that node.
                Dim evArg As New TreeNodeMouseClickEventArgs(FrmMainIris.trvPonti.Nodes(0).Nodes(2).Nodes(IDpon - 1).Nodes(0),
                                                             MouseButtons.Left, 1, 0, 0)
                FrmMainIris.TrvPonti_NodeMouseClick(Nothing, evArg)
            Catch ex As Exception

            End Try
        Else
            ' Kind 3 reports a zero thickness in column err(1). Any other kind, including -1 with
            ' nonzero indices, reports a missing conductivity at (err(1), err(2)).
            Select Case err(0)
                Case 0
                    MessageBox.Show("Inserire almeno una zona riscaldata e una non riscaldata/esterna, con temperature differenti")
                    TabPonte.SelectedIndex = 3
                Case 1
                    MessageBox.Show("Inserire la parete")
                Case 2
                    MessageBox.Show("Inserire il SolDx")
                Case 3
                    MessageBox.Show("Lo spessore non può essere nullo")
                    indOrizz = err(1)
                    Call EvidGrd()
                    TabPonte.SelectedIndex = 2
                Case Else
                    MessageBox.Show("Inserire tutti i valori di conduttività")
                    indOrizz = err(1)
                    indVert = err(2)
                    grafica.EvidMat(indOrizz, indVert)
                    PicGraf.Image = grafica.img
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Pushes a clone of the current bridge onto the undo history and discards any redo entries.
    ''' For example, with five snapshots and IDvers 1 after undoing, indices 4 down to 1 are
    ''' removed, the clone is appended and IDvers becomes 2. At the cap, appending to five entries
    ''' makes IDvers 6; it then drops back to 5 and the oldest entry is removed.
    ''' </summary>
    Private Sub AddPonte()
        Dim newP As ClsPonte = ponte.Clone
        Dim n As Integer = Me.ponti.Count - 1
        For i = n To IDvers Step -1
            Me.ponti.RemoveAt(i)
        Next
        Me.ponti.Add(newP)
        IDvers += 1
        If IDvers > IDversMax Then
            IDvers -= 1
            Me.ponti.RemoveAt(0)
        End If
        ' Redo is disabled because the entries after the current position have just been
        ' discarded.
        Me.BtnRedo.Enabled = False
        Me.BtnUndo.Enabled = True
    End Sub


    Private Sub MnuDiv_Click(sender As System.Object, e As System.EventArgs) Handles MnuDiv.Click
        Call AddPonte()
        ponte.DivStrato(indOrizz, indVert)
        ' Splitting or deleting a layer changes the grid dimensions, so CalcDim runs before the
        ' form refreshes.
        gestFrm.CalcDim()
        Call Aggiorna()
    End Sub
    Private Sub MnuElim_Click(sender As System.Object, e As System.EventArgs) Handles MnuElim.Click
        If indVert < 0 Or indOrizz < 0 Then Exit Sub
        Call AddPonte()
        ponte.ElimStrato(indOrizz, indVert)
        gestFrm.CalcDim()
        Call Aggiorna()
    End Sub

    Private Sub BtnZoomPiu_Click(sender As System.Object, e As System.EventArgs) Handles BtnZoomPiu.Click
        Nzoom += 1
        PicGraf.Width = Nzoom * PnlGraf.Width
        PicGraf.Height = Nzoom * PnlGraf.Height
        Dim nuovaP As New Point
        ' Scrolls so the panel stays centred: with a 400-pixel panel at zoom 3 the picture is 1200
        ' wide and scrolls to 400.
        nuovaP.X = (PicGraf.Width - PnlGraf.Width) / 2
        nuovaP.Y = (PicGraf.Height - PnlGraf.Height) / 2
        PnlGraf.AutoScrollPosition = nuovaP
        ' Zoom in stops at 10.
        If Nzoom = 10 Then BtnZoomPiu.Enabled = False
        BtnZoomMeno.Enabled = True

    End Sub

    Private Sub BtnZoomMeno_Click(sender As System.Object, e As System.EventArgs) Handles BtnZoomMeno.Click
        Nzoom -= 1
        PicGraf.Width = Nzoom * PnlGraf.Width
        PicGraf.Height = Nzoom * PnlGraf.Height
        Dim nuovaP As New Point
        nuovaP.X = (PicGraf.Width - PnlGraf.Width) / 2
        nuovaP.Y = (PicGraf.Height - PnlGraf.Height) / 2
        PnlGraf.AutoScrollPosition = nuovaP
        ' Zoom out stops at 1, the size at which the picture fills the panel.
        If Nzoom = 1 Then BtnZoomMeno.Enabled = False
        BtnZoomPiu.Enabled = True
    End Sub

    Private Sub GrdMat_Resize(sender As Object, e As System.EventArgs) Handles GrdMat.Resize
        ' Column 0 takes the grid width left after 340 pixels, with a minimum of 100; a 400-pixel
        ' grid gives 60, which is raised to 100.
        GrdMat.Columns(0).Width = GrdMat.Width - 340
        If GrdMat.Columns(0).Width < 100 Then GrdMat.Columns(0).Width = 100
    End Sub

End Class
