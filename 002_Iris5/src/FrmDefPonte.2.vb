' Part of a form that edits one "ponte" taken from prog.ponti. Choosing a category enables the
' data-source options: standards come from the OleDb connection conn, and companies or user
' entries come from the SQLite connection connUte. Clicking a grid row loads that material from
' the matching database into the shared mtrl object and shows it. Carica loads the selected item,
' resets undo history and zoom, and builds the graphic and form helpers for its category. It adds
' or removes the fifth tab for category "GF".
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Linq

Imports it.zenvozo.base
Imports System.Data.SQLite
Partial Public Class FrmDefPonte
    Inherits System.Windows.Forms.Form

    Private Sub CboCat_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CboCat.SelectedIndexChanged
        Dim ricMatTer As OleDb.OleDbDataReader

        ' A negative index means the combo was cleared, so nothing is reloaded.
        If CboCat.SelectedIndex < 0 Then Exit Sub
        IDmat = 0
        ' Every data option starts disabled. Only the standards found for this category, and the
        ' company/user options found below, are enabled again.
        For Each ofg As Control In GrpDati.Controls
            ofg.Enabled = False
        Next
        CboAziende.Enabled = True

        ' The first three characters of the item text are the category code, so each item needs at
        ' least three characters.
        catMat = CboCat.SelectedItem.ToString.Substring(0, 3)

        Dim cmdMat As New OleDb.OleDbCommand("SELECT DISTINCT norma FROM materiali " &
                                         "WHERE cat=?", conn)
        cmdMat.Parameters.AddWithValue("?", catMat)
        ricMatTer = cmdMat.ExecuteReader

        While ricMatTer.Read
            For Each ofg As Control In GrpDati.Controls
                ' A control is enabled when its Tag equals a standard name, so every control in
                ' GrpDati needs a non-null Tag.
                If ofg.Tag.ToString = ricMatTer("norma").ToString Then ofg.Enabled = True
            Next
        End While
        ricMatTer.Close()

        'CARICO LE AZIENDE NELLA COMBOBOX
        CboAziende.Visible = False
        CboAziende.Items.Clear()
        Dim cmdUte = New SQLiteCommand("", connUte)
        Try
            cmdUte.CommandText = "SELECT DISTINCT azienda FROM materiali WHERE cat=@cat ORDER BY azienda"
            cmdUte.Parameters.AddWithValue("@cat", catMat)
            Dim ricAz = cmdUte.ExecuteReader
            While ricAz.Read
                Dim codAz = ricAz("azienda").ToString
                ' An empty or "UTE" company means user data. Any other name is a real company and
                ' is listed in CboAziende.
                If codAz = "" Or codAz = "UTE" Then
                    RbtDatoUte.Enabled = True
                Else
                    RbtDatoAziende.Enabled = True

                    CboAziende.Items.Add(ricAz("azienda"))

                End If

            End While
            ricAz.Close()
        Catch ex As Exception
            ' If the SQLite query fails, the user option stays available so the form remains
            ' usable.
            RbtDatoUte.Enabled = True

        End Try

        ' A radio button that is now disabled but still checked is unchecked, and provDato is
        ' cleared so the old source is not used.
        For Each ofg As Control In GrpDati.Controls
            If ofg.Enabled = False Then
                If ofg.GetType.Name = "RadioButton" Then
                    Dim rb As RadioButton = ofg
                    If rb.Checked = True Then
                        rb.Checked = False
                        provDato = ""
                    End If
                End If
            End If
        Next
        If provDato = "azienda" Then
            CboAziende.Visible = True
            ' With exactly one company it is selected at once, which raises that combo's
            ' SelectedIndexChanged. With several, the user must pick one.
            If CboAziende.Items.Count = 1 Then
                CboAziende.SelectedIndex = 0
                Exit Sub
            End If
        Else
            ' Any other source reloads the grid from the first record.
            iIni = 0
            CaricaMat(GrdMat, LblNrElem, BtnSucc, catMat, azienda, provDato, iIni, nRec)
        End If
    End Sub


    Private Sub GrdMat_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GrdMat.CellClick
        Dim rigaSel As Integer
        If e.RowIndex >= 0 Then
            rigaSel = e.RowIndex
            ' The material ID is stored in the row header cell, not in a column.
            IDmat = GrdMat.Rows(rigaSel).HeaderCell.Value
            mtrl.ID = IDmat
            'RICERCO MATERIALE NEL DB
            If provDato = "ute" Or provDato = "azienda" Then
                Dim chiave As String
                chiave = ("SELECT * FROM materiali " &
                                      "WHERE cat = @cat AND ID = @id AND nr<=0")
                Dim cmdMatAziende = New SQLiteCommand(chiave, connUte)
                cmdMatAziende.Parameters.AddWithValue("@cat", catMat)
                cmdMatAziende.Parameters.AddWithValue("@id", IDmat)

                Dim ricMatTer As SQLiteDataReader = cmdMatAziende.ExecuteReader()
                ricMatTer.Read()
                mtrl.Apri(ricMatTer)
                ricMatTer.Close()
                ' A zero conductivity stops here, before bUte is set and before the material is
                ' displayed.
                If mtrl.Lambda = 0 Then
                    MsgBox("Selezionare un materiale con conduttività maggiore di zero")
                    Exit Sub
                End If
                mtrl.bUte = 1
            Else

                Dim cmdMatStd As New OleDb.OleDbCommand("SELECT * FROM materiali " &
                                              "WHERE cat = ? AND norma=? AND ID = ?", conn)
                cmdMatStd.Parameters.AddWithValue("?", catMat)
                cmdMatStd.Parameters.AddWithValue("?", provDato)
                cmdMatStd.Parameters.AddWithValue("?", IDmat)


                Dim ricMatTer = cmdMatStd.ExecuteReader()

                ricMatTer.Read()
                mtrl.Apri(ricMatTer)
                ricMatTer.Close()
                mtrl.bUte = 0
            End If
            ' The colour is derived from the material's own category, not from the combo.
            mtrl.Colore = Colore(mtrl.cat)

            ScriviMat(mtrl)
        End If
    End Sub
    Private Sub ScriviMat(ByRef mt As ClsMateriale)
        ' Categories INA and PCM are shown under VAR. The combo is reset first, so an unmatched
        ' code leaves it blank, and if several items match, the last one is kept.
        With mt
            Dim ccc As String = .cat
            Select Case ccc
                Case "INA", "PCM"
                    ccc = "VAR"
            End Select
            CboCatMat.SelectedIndex = -1
            For Each nnn As Object In CboCatMat.Items
                If nnn.ToString.Substring(0, 3) = ccc Then CboCatMat.SelectedItem = nnn
            Next
            TxtDescrMat.Text = .Descr
            ' Three decimals, e.g. 0.035 is shown as "0.035" and 0.04 as "0.040".
            TxtLambda.Text = .Lambda.ToString("0.000")
            TxtMu.Text = .Mu.ToString

        End With
    End Sub
    Public Sub Carica()
        ' IDpon is 1-based. A value past the end exits, while 0 would index -1 and throw.
        If IDpon > prog.ponti.Count Then Exit Sub
        ponte = prog.ponti(IDpon - 1)

        ' Loading a new item discards the version history, so undo and redo are disabled.
        ponti.Clear()
        IDvers = 0
        BtnUndo.Enabled = False
        BtnRedo.Enabled = False

        AssociaPonteGrafForm()
        TxtDescrPonte.Text = ponte.descr
        CaricaCondCont()
        CaricaU()
        ' Zoom returns to level 1, with the picture filling the panel at the top-left.
        Nzoom = 1
        BtnZoomMeno.Enabled = False
        BtnZoomPiu.Enabled = True
        PicGraf.Width = PnlGraf.Width
        PicGraf.Height = PnlGraf.Height
        PicGraf.Top = 0
        PicGraf.Left = 0
        Aggiorna()
        If ponte.Cat = "GF" Then
            ' The fifth tab (TbpTerra) exists only for "GF". It is added when missing and removed
            ' at index 4 for every other category.
            If Me.TabPonte.TabPages.Count < 5 Then

                Dim page As TabPage = Me.TbpTerra
                Me.TabPonte.TabPages.Add(page)
            End If

            CaricaTerra()
        Else
            If Me.TabPonte.TabPages.Count = 5 Then

                Me.TabPonte.TabPages.RemoveAt(4)
            End If
        End If

    End Sub
    Private Sub AssociaPonteGrafForm()
        ' B, IF, NF and SF share the B helpers. An unlisted category leaves grafica and gestFrm
        ' from the previous item.
        Select Case ponte.Cat
            Case "B"
                grafica = New ClsGrafB(ponte)
                gestFrm = New ClsGestFormB(ponte)
            Case "IF"
                grafica = New ClsGrafB(ponte)
                gestFrm = New ClsGestFormB(ponte)
            Case "NF"
                grafica = New ClsGrafB(ponte)
                gestFrm = New ClsGestFormB(ponte)
            Case "SF"
                grafica = New ClsGrafB(ponte)
                gestFrm = New ClsGestFormB(ponte)
            Case "R"
                grafica = New ClsGrafR(ponte)
                gestFrm = New ClsGestFormR(ponte)
            Case "C"
                grafica = New ClsGrafC(ponte)
                gestFrm = New ClsGestFormC(ponte)
            Case "PP"
                grafica = New ClsGrafPP(ponte)
                gestFrm = New ClsGestFormPP(ponte)
            Case "S", "P"
                grafica = New ClsGrafP(ponte)
                gestFrm = New ClsGestFormP(ponte)

            Case "W"
                grafica = New ClsGrafW(ponte)
                gestFrm = New ClsGestFormW(ponte)
            Case "IW"
                grafica = New ClsGrafIW(ponte)
                gestFrm = New ClsGestFormIW(ponte)
            Case "SN"
                grafica = New ClsGrafSN(ponte)
                gestFrm = New ClsGestFormSN(ponte)

            Case "GF"
                grafica = New ClsGrafGF(ponte)
                gestFrm = New ClsGestFormGF(ponte)
            Case "BW1"
                grafica = New ClsGrafBW1(ponte)
                gestFrm = New ClsGestFormBW1(ponte)
            Case "BW2"
                grafica = New ClsGrafBW2(ponte)
                gestFrm = New ClsGestFormBW2(ponte)
            Case "T"
                grafica = New ClsGrafT(ponte)
                gestFrm = New ClsGestFormT(ponte)
            Case "A"
                grafica = New ClsGrafA(ponte)
                gestFrm = New ClsGestFormA(ponte)
        End Select


    End Sub
    Private Sub CaricaTerra()
        ' The cast requires a ClsPonteGF, so this runs only when Cat is "GF".
        Dim terra As ClsTerra = (CType(ponte, ClsPonteGF)).terreno
        ' IDs 1–3 map to combo indices 0–2. Higher IDs leave the current selection unchanged.
        If terra.Terra.ID < 4 Then
            CboTerreno.SelectedIndex = terra.Terra.ID - 1
        End If
        Dim area = terra.Pavimento.Area

        Dim peri As Double
        ' The perimeter shown is taken from the first wall only.
        peri = terra.Muri(0).P

        txtArea.Text = area.ToString
        txtPerimetro.Text = peri.ToString
        AggTerreno()
    End Sub


End Class
