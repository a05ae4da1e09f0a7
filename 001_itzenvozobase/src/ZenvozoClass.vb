' Holds shared physical constants and WinForms helpers for the materials forms. CaricaMat fills a
' paged DataGridView with material records, reading from the SQLite connection ZenvozoIO.connUte
' for user or company data and from the OleDb connection ZenvozoIO.conn for standard data, and
' ScriviRiga writes each record into a row. Both connections must already be open before these
' helpers run. ColForm applies a ClsSistCol colour scheme to a form by walking its controls
' recursively. Smaller helpers fill a category combo, check numeric cell input, add month rows to
' a grid and line a label up with a grid column.
Imports System.Data.SQLite
''' <summary>
''' The values are Shared fields rather than Const, so any code can reassign them at run time and
''' every later reader sees the new value.
''' </summary>
Public NotInheritable Class ZenvozoCostanti
    Public Shared CalToJ As Double = 4184 'J/cal [J/kcal]
    Public Shared sigma As Double = 0.0000000567 'W/m2K4
    Public Shared deltaAria As Double = 1.87 * 10 ^ -10 '[Pa/K]
    Public Shared zeroAss As Double = -273.15 'Zero assoluto in °C
    Public Shared rhoW As Double = 1000 'kg/m3
    Public Shared cw As Double = 4.184 'kJ/kgK
    ''' <summary>
    ''' Same number as cw, expressed in J instead of kJ (4.184 kJ = 4184 J).
    ''' </summary>
    Public Shared cl As Double = 4184 'J/kgK
    Public Shared cv As Double = 2050 'J/kgK
    Public Shared hwv As Double = 2544 'J/kgK a 20°C
    Public Shared hwe As Double = 2466000 'J/kg a 0°C
    Public Shared calSpecAcqua As Double = 1.16 'Wh/kL°C
    Public Shared rhoAria As Double = 1.204 'kg/m3 a 20°C
    Public Shared calSpecAriaJ As Double = 1006 'J/kgK
    Public Shared calSpecAriaKwh As Double = 0.27778 'Wh/kgK
    Public Shared capAriaJ As Double = 1200 'J/m3K
    Public Shared capAriaWh As Double = 0.34 'Wh/m3K
    Public Shared c0A As Double = 343 'm/s a 20°C
    Public Shared g As Double = 9.81 'accelerazione di gravità m/s2
    Public Shared aBtr() As Double = {1, _
                                      0.9, _
                                      0.7, _
                                      0.4, _
                                      0.5, _
                                      0.6, _
                                      0.8, _
                                      0.5, _
                                      0.8, _
                                      0, _
                                      1, _
                                      0.45, _
                                      0.8}
    ''' <summary>
    ''' 86400 is 24 × 3600, the number of seconds in a day.
    ''' </summary>
    Public Shared PeriodoH24 As Long = 86400     '#3#

    ''' <summary>
    ''' Two negative and two positive members mirror each other around Zero, so a caller can test
    ''' either the sign or the magnitude.
    ''' </summary>
    Enum Salva
        NoTutti = -2
        No = -1
        Zero = 0
        Sì = +1
        SìTutti = +2
    End Enum
End Class

Public NotInheritable Class ZenvozoForm
    Public Shared Sub InitCboCat(ByRef cbo As ComboBox)
        ' Each item is built as "cat - descr", so a caller reading the category back has to split
        ' on " - ".
        Dim ab As New OleDb.OleDbCommand("SELECT * FROM catMat ORDER BY cat", ZenvozoIO.conn)
        Dim DR As OleDb.OleDbDataReader = ab.ExecuteReader

        Do While DR.Read
            cbo.Items.Add(DR("cat").ToString & " - " & DR("descr").ToString)
        Loop

        DR.Close()
    End Sub
    Public Shared Sub CaricaMat(ByRef grd As DataGridView, ByRef lbl As Label, ByRef btn As Button, cat As String, azienda As String, provDato As String, iIni As Integer, nRec As Integer)
        ' An empty source only clears the grid; the label and the button keep their previous
        ' state.
        If provDato = "" Then
            grd.Rows.Clear()
            Exit Sub
        End If

        With grd
            ' colCat is shown only when no category filter is set. The Try ignores grids that have
            ' no column by that name.
            Try : .Columns("colCat").Visible = cat = "" : Catch : End Try

            ' For the MUR and SOL categories, columns 5 and 6 (mass per area and resistance)
            ' replace columns 3 and 4 (rho and lambda).
            Dim bStrat As Boolean = cat = "MUR" Or cat = "SOL"

            .Columns(3).Visible = Not bStrat
            .Columns(4).Visible = Not bStrat
            .Columns(5).Visible = bStrat
            .Columns(6).Visible = bStrat

            .Rows.Clear()
        End With
        '
        Dim i As Integer
        If provDato = "ute" Or provDato = "azienda" Then
            Dim sQuery As String
            Dim d As New SQLiteCommand("", ZenvozoIO.connUte)
            ' Both parameters are bound up front; each query text below uses only the ones it
            ' names.
            d.Parameters.AddWithValue("@cat", cat)
            d.Parameters.AddWithValue("@azienda", azienda)
            If cat = "" Then
                If azienda = "" Then
                    sQuery = "SELECT * FROM materiali WHERE nr=0 ORDER BY cat,ID"
                ElseIf azienda = "UTE" Then
                    sQuery = "SELECT * FROM materiali WHERE (azienda=@azienda OR azienda IS NULL) AND nr<=0 ORDER BY cat,ID"
                Else
                    sQuery = "SELECT * FROM materiali WHERE azienda=@azienda AND nr<=0 ORDER BY cat,ID"
                End If
            Else

                If provDato = "azienda" And azienda = "" Then
                    sQuery = "SELECT * FROM materiali WHERE cat=@cat AND nr<=0 ORDER BY ID"
                ElseIf provDato = "ute" Or azienda = "UTE" Then
                    sQuery = "SELECT * FROM materiali WHERE cat=@cat AND nr<=0 AND (azienda=@azienda OR azienda='UTE' OR azienda IS NULL) ORDER BY cat,ID"
                Else
                    sQuery = "SELECT * FROM materiali WHERE cat=@cat AND nr<=0 AND azienda=@azienda ORDER BY ID"
                End If
            End If
            d.CommandText = sQuery
            Dim DR As SQLiteDataReader
            Try
                DR = d.ExecuteReader
            Catch ex As Exception
                ' A database without the materiali table just leaves the grid empty, with no
                ' message.
                If ex.Message Like "*no such table*" Then
                    Exit Sub
                ElseIf ex.Message Like "*azienda*" Then
                    d.CommandText = "ALTER TABLE materiali ADD azienda VARCHAR(255)"
                    d.ExecuteNonQuery()
                    d.CommandText = "UPDATE materiali SET azienda='UTE'"
                    d.ExecuteNonQuery()
                End If
                If ex.Message Like "*nr*" Then
                    d.CommandText = "ALTER TABLE materiali ADD nr INT DEFAULT 0"
                    d.ExecuteNonQuery()
                    d.CommandText = "UPDATE materiali SET nr=0"
                    d.ExecuteNonQuery()
                End If
                d.CommandText = sQuery
                DR = d.ExecuteReader
            End Try
            '
            If DR.IsClosed = False Then
                With grd
                    .Rows.Clear()
                    i = 0
                    Do While DR.Read
                        ' i counts every record read, but only records iIni+1 to iIni+nRec become
                        ' rows. Example: iIni=20, nRec=10 and 35 records gives rows for records
                        ' 21–30, with i ending at 35.
                        i += 1 : If i <= iIni Or i > iIni + nRec Then Continue Do

                        .Rows.Add()
                        ' The flag 1 makes ScriviRiga compute mass and resistance from spess, rho
                        ' and lambda instead of reading stored columns.
                        ScriviRiga(.Rows(.RowCount - 1), DR, 1)
                    Loop
                    .CurrentCell = Nothing
                End With
                DR.Close()
            End If
            '
        Else

            Dim c As New OleDb.OleDbCommand("SELECT * FROM materiali WHERE cat=? AND norma=? ORDER BY ID", ZenvozoIO.conn)
            c.Parameters.AddWithValue("@cat", cat)
            c.Parameters.AddWithValue("@norma", provDato)
            Dim DR As OleDb.OleDbDataReader
            Try
                DR = c.ExecuteReader
            Catch ex As Exception
                MessageBox.Show(ex.Message)
                Exit Sub
            End Try

            If DR.IsClosed() = False Then
                With grd
                    .Rows.Clear()
                    i = 0
                    Do While DR.Read
                        i += 1 : If i <= iIni Or i > iIni + nRec Then Continue Do

                        .Rows.Add()
                        ScriviRiga(.Rows(.RowCount - 1), DR, 0)
                    Loop
                    .CurrentCell = Nothing
                End With
                DR.Close()
            End If
        End If
        ' The button is enabled only when records exist beyond the current page. In the example
        ' above, 35 > 30, so it is enabled and the label reads "Elementi 21-30 di 35". An empty
        ' result with iIni=0 gives "Elementi 1-0 di 0".
        btn.Enabled = i > (iIni + nRec)
        lbl.Text = String.Format("Elementi {0}-{1} di {2}", iIni + 1, Math.Min(i, iIni + nRec), i)
    End Sub
    ''' <summary>
    ''' The grid must have at least nine columns (ten for user rows). A NULL in any numeric field
    ''' makes CDbl throw.
    ''' </summary>
    Private Shared Sub ScriviRiga(ByRef riga As DataGridViewRow, DR As IDataReader, bUte As Byte)
        riga.HeaderCell.Value = DR("ID").ToString
        riga.Cells(0).Value = DR("cat").ToString
        riga.Cells(1).Value = DR("descr").ToString
        riga.Cells(2).Value = CDbl(DR("spess"))
        riga.Cells(3).Value = CDbl(DR("rho"))
        riga.Cells(4).Value = CDbl(DR("lambda")).ToString("0.0##")
        riga.Cells(7).Value = CDbl(DR("C")).ToString("0.###")
        riga.Cells(8).Value = CDbl(DR("mu"))
        If bUte = 1 Then
            ' rho is rounded to one decimal before the multiplication. Example: spess 0.2 and rho
            ' 1800 gives 360.
            riga.Cells(5).Value = (CDbl(DR("spess")) * CDbl(CDbl(DR("rho")).ToString("0.#")))
            ' This is a Double division, so a lambda of 0 yields Infinity instead of throwing.
            ' Example: 0.2 / 0.8 shows "0.25".
            riga.Cells(6).Value = (CDbl(DR("spess")) / CDbl(DR("lambda"))).ToString("0.###")
            ' Where column 9 is a check box (FrmArchMat's "Elimina") rigDin is not written, so
            ' no row comes in ticked for deletion.
            If Not TypeOf riga.Cells(9) Is DataGridViewCheckBoxCell Then riga.Cells(9).Value = CDbl(DR("rigDin"))
        Else
            riga.Cells(5).Value = CDbl(DR("massaSup"))
            riga.Cells(6).Value = CDbl(DR("res")).ToString("0.000")
        End If
    End Sub
    Public Shared Sub ColForm(ByRef frm As Form, icona As Icon, frmCol As ClsSistCol)
        frm.BackColor = frmCol.ColSfondo
        frm.Icon = icona
        ColControlli(frm.Controls, frmCol)
    End Sub

    ''' <summary>
    ''' The child form opens maximised with no control box, so it can only be closed through the
    ''' form's own controls.
    ''' </summary>
    Public Shared Sub InitFormFiglio(ByRef frm As Form)
        frm.AutoScroll = True
        frm.ControlBox = False
        frm.WindowState = FormWindowState.Maximized
        frm.StartPosition = FormStartPosition.CenterScreen
    End Sub

    Private Shared Sub ColControlli(ByRef controlli As Control.ControlCollection, frmCol As ClsSistCol)
        With frmCol
            ' Only the listed control types are recoloured. Unlisted types keep their colours, and
            ' their children are not visited.
            For Each ctrl As Control In controlli
                ' CheckBox and RadioButton derive from ButtonBase, not Button, so they fall
                ' through to their own branch further down.
                If TypeOf ctrl Is Button Then
                    If ctrl.Name.ToLower Like "btninfo*" Then
                        CType(ctrl, Button).BackColor = Color.Transparent
                    Else
                        CType(ctrl, Button).BackColor = .ColDett
                    End If
                    CType(ctrl, Button).ForeColor = .ColDettTesti

                ElseIf TypeOf ctrl Is DataGridView Then
                    ' This inner With hides frmCol's members, so the scheme is named explicitly
                    ' inside it.
                    With CType(ctrl, DataGridView)
                        .EnableHeadersVisualStyles = False
                        .BackgroundColor = frmCol.ColSfondo
                        .ColumnHeadersDefaultCellStyle.BackColor = frmCol.ColDett
                        .RowHeadersDefaultCellStyle.BackColor = frmCol.ColDett
                        .ColumnHeadersDefaultCellStyle.ForeColor = frmCol.ColDettTesti
                        .RowHeadersDefaultCellStyle.ForeColor = frmCol.ColDettTesti

                        With CType(ctrl, DataGridView)
                            .DefaultCellStyle.BackColor = SystemColors.Window
                            .DefaultCellStyle.ForeColor = SystemColors.ControlText
                        End With

                        .DefaultCellStyle.SelectionBackColor = frmCol.ColSel
                        .DefaultCellStyle.SelectionForeColor = frmCol.ColSelTesti

                        .RowHeadersDefaultCellStyle.SelectionBackColor = frmCol.ColSel
                        .RowHeadersDefaultCellStyle.SelectionForeColor = frmCol.ColSelTesti

                        ' In an editable grid, each column that accepts input gets a light yellow
                        ' background to mark it as editable.
                        If Not .ReadOnly Then
                            For Each col In .Columns.OfType(Of DataGridViewColumn).Where(Function(x) x.ReadOnly = False)
                                col.DefaultCellStyle.BackColor = Color.LightYellow
                            Next
                        End If
                    End With

                ElseIf TypeOf ctrl Is Label Then

                    ' Labels with a FixedSingle border match neither branch and keep their
                    ' colours.
                    If CType(ctrl, Label).BorderStyle = BorderStyle.None Then
                        CType(ctrl, Label).BackColor = Color.Transparent
                        CType(ctrl, Label).ForeColor = frmCol.ColTesti

                    ElseIf CType(ctrl, Label).BorderStyle = BorderStyle.Fixed3D Then

                        CType(ctrl, Label).BackColor = .ColDett
                        CType(ctrl, Label).ForeColor = .ColDettTesti
                        '
                    End If
                    '
                ElseIf TypeOf ctrl Is RadioButton OrElse TypeOf ctrl Is CheckBox Then
                    ctrl.BackColor = .ColSfondo
                    ctrl.ForeColor = .ColTesti
                ElseIf TypeOf ctrl Is GroupBox OrElse _
                    TypeOf ctrl Is Panel OrElse _
                    TypeOf ctrl Is TabControl OrElse _
                    TypeOf ctrl Is TabPage OrElse _
                    TypeOf ctrl Is TableLayoutPanel OrElse _
                    TypeOf ctrl Is SplitContainer OrElse _
                    TypeOf ctrl Is SplitterPanel Then
                    ctrl.BackColor = .ColSfondo
                    ctrl.ForeColor = .ColTesti
                    ' Recursion reaches nested containers, such as a SplitContainer's
                    ' SplitterPanels or a TabControl's TabPages.
                    If ctrl.Controls.OfType(Of Control).Any Then ColControlli(ctrl.Controls, frmCol)

                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' ByRef lets the corrected text or the clamped limit flow back into the caller's argument.
    ''' </summary>
    Public Shared Sub ValCella(ByRef cella As Object,
                               Optional bInt As Byte = 0,
                               Optional max As Double = -1,
                               Optional min As Double = 0)
        If cella Is Nothing Then cella = "0"
        Dim sValore As String = cella.ToString
        Dim sTemp As String = ""
        For Each c As Char In sValore
            ' With bInt=1 only digits survive, so "-5" becomes "5" and "1,5" becomes "15".
            ' Otherwise only a lowercase "e" or letters are dropped, for example "12a3" becomes
            ' "123".
            If bInt = 1 Then
                If Char.IsDigit(c) Then
                    sTemp &= c
                End If
            Else
                If Char.IsDigit(c) Or c = "." Or c = "," Or c = "-" Or c = "E" Then
                    sTemp &= c
                End If
            End If
        Next
        ' The message appears only when characters were removed. Text with nothing left becomes
        ' "0".
        If Not sTemp.Equals(sValore) Then
            MessageBox.Show("Inserire un valore numerico")
            If sTemp = "" Then sTemp = "0"
            cella = sTemp
        End If
        ' With the defaults max=-1 and min=0, min is not below max, so no range check is made. Val
        ' reads only the leading numeric part of the text.
        If min < max Then
            If Val(ZenvozoUtil.VirgPunto(cella.ToString)) < min Then
                MessageBox.Show("Il numero deve essere ≥ " & min.ToString)
                cella = min
            End If
            If Val(ZenvozoUtil.VirgPunto(cella.ToString)) > max Then
                MessageBox.Show("Il numero deve essere ≤ " & max.ToString)
                cella = max
            End If
        End If
    End Sub

    Public Shared Sub MesiGrd(ByRef grd As DataGridView, bTot As Byte)
        With grd
            ' The grid must start empty, because headers are written to row indexes 0–11 and 12.
            .Rows.Add(12)
            For i As Integer = 1 To 12
                .Rows(i - 1).HeaderCell.Value = ZenvozoUtil.Mese(i)
            Next
            If bTot = 1 Then
                .Rows.Add()
                .Rows(12).HeaderCell.Value = "ANNUALE"
                .Rows(12).DefaultCellStyle.BackColor = Color.LightGray
            End If
            .CurrentCell = Nothing
        End With
    End Sub

    ''' <summary>
    ''' This is an instance method, unlike the rest of the class, so it needs an object to call it
    ''' on.
    ''' </summary>
    Public Sub PosLblGrd(lbl As Label, grd As DataGridView, n As Integer)
        With grd
            ' The label is placed at the left edge of column n, measured in the grid's parent
            ' coordinates, so the label and the grid must share a parent. Example: Left 10, row
            ' headers 40, visible columns 0 and 1 of 60 and 80, n=2 and a scroll offset of 30
            ' gives 10+40+140−30 = 160.
            Dim p As Integer = .Left + .RowHeadersWidth
            For i As Integer = 0 To n - 1
                If .Columns(i).Visible Then p += .Columns(i).Width
            Next
            p -= grd.HorizontalScrollingOffset
            lbl.Left = p
        End With
        lbl.BackColor = grd.ColumnHeadersDefaultCellStyle.BackColor
    End Sub
End Class
'#3# 386 6 mila in windows 32 bit, 5184000 (pari a 60 righe x 24 ore x 3600 secondi) in windows 64bit
