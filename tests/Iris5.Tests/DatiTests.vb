' The tests share the library's static connections (ZenvozoIO.conn, connUte), which some of them
' replace (FinestraTests), so the test classes run one after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The shipped data (DATI\zenvozo.mdb through OleDb, DATI\zenvozoU.db through SQLite) as the library opens
' and reads it from the test output folder, which is percorsoAppl.
Public Class DatiTests

    ''' <summary>
    ''' AllowUserToAddRows is off so that Rows.Count counts only the loaded rows and not the blank
    ''' new row. Each column gets its name as its header text, which Cells("U") below relies on.
    ''' </summary>
    Private Shared Function Griglia(ParamArray nomi As String()) As System.Windows.Forms.DataGridView
        Dim grd As New System.Windows.Forms.DataGridView With {.AllowUserToAddRows = False}
        For Each n As String In nomi
            grd.Columns.Add(n, n)
        Next
        Return grd
    End Function

    <Fact>
    Public Sub ImpostaDB_ApreIlDatabaseNormeEQuelloUtente()
        ZenvozoIO.ImpostaDB()
        Assert.Equal(ConnectionState.Open, ZenvozoIO.conn.State)
        Assert.Equal(ConnectionState.Open, ZenvozoIO.connUte.State)
        Assert.NotNull(ZenvozoIO.dsZenvozo.Tables("legenda"))
    End Sub

    <Fact>
    Public Sub CaricaMat_MaterialiDiNormaPaginatiNellaGriglia()
        ZenvozoIO.ImpostaDB()
        Dim grd = Griglia("c0", "c1", "c2", "c3", "c4", "c5", "c6", "c7", "c8", "c9")
        Dim lbl As New System.Windows.Forms.Label, btn As New System.Windows.Forms.Button
        ' With 0 and 2 as the last two arguments, the grid shows items 1-2 of 4 for category MET,
        ' and the button stays enabled because more items follow.
        ZenvozoForm.CaricaMat(grd, lbl, btn, "MET", "", "10456", 0, 2)
        Assert.Equal(2, grd.Rows.Count)
        Assert.Equal("Acciaio", grd.Rows(1).Cells(1).Value)
        Assert.Equal(7800.0, grd.Rows(1).Cells(3).Value)
        Assert.Equal("Elementi 1-2 di 4", lbl.Text)
        Assert.True(btn.Enabled)
    End Sub

    <Fact>
    Public Sub CaricaMat_MurSolMostranoMassaSuperficialeEResistenza()
        ZenvozoIO.ImpostaDB()
        Dim grd = Griglia("c0", "c1", "c2", "c3", "c4", "c5", "c6", "c7", "c8", "c9")
        Dim lbl As New System.Windows.Forms.Label, btn As New System.Windows.Forms.Button
        ' With 2 and 2, only the third of three items remains, so the label reads 3-3 and the
        ' button is disabled.
        ZenvozoForm.CaricaMat(grd, lbl, btn, "MUR", "", "10351p2", 2, 2)
        Assert.False(grd.Columns(3).Visible)
        Assert.True(grd.Columns(6).Visible)
        Assert.Equal(684.0, grd.Rows(0).Cells(5).Value)
        ' The resistance is stored as text in the current culture's format, so the expected value
        ' is formatted the same way.
        Assert.Equal((0.528).ToString("0.000"), grd.Rows(0).Cells(6).Value)
        Assert.Equal("Elementi 3-3 di 3", lbl.Text)
        Assert.False(btn.Enabled)
    End Sub

    <Fact>
    Public Sub CaricaPareti_PareteVerticaliDelDatabaseNormeConFiltro()
        ZenvozoIO.ImpostaDB()
        Dim grd = Griglia("descr", "spess", "massaSup", "U")
        Dim n = ZenvozoIO.CaricaPareti(1, grd, "mattoni", 1, 10, 0)
        Assert.Equal(2, n)
        Assert.Equal("3", grd.Rows(1).HeaderCell.Value)
        Assert.Equal(0.29, grd.Rows(1).Cells("U").Value)
    End Sub
End Class
