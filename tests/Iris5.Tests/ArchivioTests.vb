''' <summary>
''' The Archivio menu: Archivio materiali (FrmArchMat), Importa da database esterni (FrmImporta) and
''' Modifica percorso database (AvviaSoftware), run through the forms' own handlers on a user
''' database copied from the template into a folder of the test.
''' </summary>
Public Class ArchivioTests

    Private Const Priv As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

    Private Shared Function Cartella() As String
        Dim c As String = IO.Path.Combine(IO.Path.GetTempPath(), "ArchivioTests_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(c)
        Return c
    End Function

    ' The user database of a new folder as ApriConnUte opens it: the template copied there.
    Private Shared Sub DbUtenteIn(cartella As String)
        ZenvozoIO.ImpostaDB()
        ZenvozoIO.percorsoDb = cartella
        ZenvozoIO.ApriConnUte()
    End Sub

    ' Back to the user's own database; the test folder goes.
    Private Shared Sub Ripristina(cartella As String)
        ZenvozoIO.connUte.Close()
        SQLite.SQLiteConnection.ClearAllPools()
        ZenvozoIO.ImpostaDB()
        IO.Directory.Delete(cartella, True)
    End Sub

    ' A handler or a private method of the form, as the user's action calls it.
    Private Shared Sub Esegui(frm As Object, metodo As String, ParamArray arg As Object())
        frm.GetType().GetMethod(metodo, Priv).Invoke(frm, arg)
    End Sub

    Private Shared Function Ctl(Of T As Windows.Forms.Control)(frm As Windows.Forms.Form, nome As String) As T
        Return CType(frm.Controls.Find(nome, True)(0), T)
    End Function

    ' Text typed into a box: the text, then the KeyUp its handler reads it on.
    Private Shared Sub Scrivi(frm As Windows.Forms.Form, nome As String, testo As String)
        Dim txt = Ctl(Of Windows.Forms.TextBox)(frm, nome)
        txt.Text = testo
        Esegui(frm, nome & "_KeyUp", txt, New Windows.Forms.KeyEventArgs(Windows.Forms.Keys.D0))
    End Sub

    <Fact>
    Public Sub ArchMat_MuraturaSalvataERiapertaConMassaEResistenza()
        Dim dir = Cartella()
        Try
            DbUtenteIn(dir)
            ' A material with a dynamic stiffness, as another program of the suite writes it.
            Call New SQLite.SQLiteCommand("INSERT INTO materiali (ID, cat, descr, spess, rho, lambda, c, mu, azienda, rigDin) " &
                "VALUES (1, 'MUR', 'Anticalpestio', 0.01, 40, 0.04, 1400, 5, 'UTE', 12)", ZenvozoIO.connUte).ExecuteNonQuery()
            Using frm As New FrmArchMat
                Esegui(frm, "FrmArch_Load", frm, EventArgs.Empty)
                Ctl(Of Windows.Forms.ComboBox)(frm, "CboCat").SelectedIndex = 8 ' MUR - Murature
                Dim az = Ctl(Of Windows.Forms.ComboBox)(frm, "CboAziende")
                az.SelectedIndex = az.Items.Count - 1 ' Materiali utente
                Ctl(Of Windows.Forms.TextBox)(frm, "TxtDescr").Text = "Blocco"
                Scrivi(frm, "TxtSpess", "0,3")
                Scrivi(frm, "TxtMassaSup", "240")
                Scrivi(frm, "TxtR", "1,5")
                Scrivi(frm, "TxtMu", "10")
                Scrivi(frm, "TxtCJ", "840")
                Esegui(frm, "BtnSalva_Click", frm, EventArgs.Empty)
                ' The boxes are emptied: the next Salva adds a new material and leaves "Blocco" as it is.
                Ctl(Of Windows.Forms.TextBox)(frm, "TxtDescr").Text = "Blocco bis"
                Esegui(frm, "BtnSalva_Click", frm, EventArgs.Empty)
                Dim grd = Ctl(Of Windows.Forms.DataGridView)(frm, "GrdMat")
                Assert.Equal("Elementi 1-3 di 3", Ctl(Of Windows.Forms.Label)(frm, "LblNrElem").Text)
                ' rigDin does not tick the Elimina box.
                Assert.False(CBool(If(grd.Rows(0).Cells(9).Value, False)))
                Esegui(frm, "GrdMat_CellClick", grd, New Windows.Forms.DataGridViewCellEventArgs(1, 1))
                Assert.Equal("Blocco", Ctl(Of Windows.Forms.TextBox)(frm, "TxtDescr").Text)
                Assert.Equal((240.0).ToString("0.0"), Ctl(Of Windows.Forms.TextBox)(frm, "TxtMassaSup").Text)
                Assert.Equal((1.5).ToString("0.00"), Ctl(Of Windows.Forms.TextBox)(frm, "TxtR").Text)
            End Using
            ' Kept as density and conductivity: 240 kg/m² over 0.3 m, 0.3 m over 1.5 m²K/W.
            Using dr = New SQLite.SQLiteCommand("SELECT rho, lambda FROM materiali WHERE descr='Blocco'", ZenvozoIO.connUte).ExecuteReader()
                dr.Read()
                Assert.Equal(800, CDbl(dr(0)), 9)
                Assert.Equal(0.2, CDbl(dr(1)), 9)
            End Using
        Finally
            Ripristina(dir)
        End Try
    End Sub

    <Fact>
    Public Sub Importa_MaterialeMultiploDaDatabaseAzienda()
        Dim dir = Cartella()
        Try
            DbUtenteIn(dir)
            ' A company database as FrmImporta reads it: one row per part, the first with nr below 1.
            Dim mdb As String = IO.Path.Combine(dir, "azienda.mdb")
            Using cnn As New SQLite.SQLiteConnection("Data Source=" & mdb)
                cnn.Open()
                Call New SQLite.SQLiteCommand("CREATE TABLE materiali (ID INT, nr INT, cat TEXT, descr TEXT, spess DOUBLE, rho DOUBLE, lambda DOUBLE, c DOUBLE, mu DOUBLE, azienda TEXT);" &
                    "INSERT INTO materiali VALUES (4, 0, 'ISO', 'Lana di roccia', 0.1, 100, 0.035, 1030, 1, 'Ditta')," &
                    "(7, 0, 'MUR', 'Blocco: laterizio', 0.3, 800, 0.25, 840, 10, 'Ditta'), (7, 1, 'MUR', 'Blocco: EPS', 0.05, 20, 0.034, 1450, 60, 'Ditta')," &
                    "(9, 0, 'INT', 'Intonaco', 0.02, 1400, 0.7, 1000, 10, 'Ditta')", cnn).ExecuteNonQuery()
            End Using
            Using frm As New FrmImporta
                ' The file opened as BtnDB_Click opens it, without its file dialog.
                Dim cnnImp As Object = frm.GetType().GetField("connImpMdb", Priv).GetValue(frm)
                cnnImp.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & mdb
                cnnImp.Open()
                Esegui(frm, "CaricaMatAzienda")
                Dim grd = Ctl(Of Windows.Forms.DataGridView)(frm, "grdImp")
                Assert.Equal(3, grd.Rows.Count)
                ' The plaster unticked; the rest imported as BtnImporta_Click does.
                Esegui(frm, "GrdPar_CellClick", grd, New Windows.Forms.DataGridViewCellEventArgs(0, 2))
                Esegui(frm, "ImportaMat", CByte(2))
                cnnImp.Close()
            End Using
            Dim righe As New List(Of String)
            Using dr = New SQLite.SQLiteCommand("SELECT ID, nr, descr, azienda FROM materiali ORDER BY ID, nr", ZenvozoIO.connUte).ExecuteReader()
                While dr.Read
                    righe.Add(String.Join("|", dr(0), dr(1), dr(2), dr(3)))
                End While
            End Using
            Assert.Equal({"1|0|Lana di roccia|Ditta", "2|-1|Blocco: laterizio|Ditta", "2|1|Blocco: EPS|Ditta"}, righe)
            ' The company is a source of the archive, with one line for each material.
            Using arch As New FrmArchMat
                Esegui(arch, "FrmArch_Load", arch, EventArgs.Empty)
                Dim az = Ctl(Of Windows.Forms.ComboBox)(arch, "CboAziende")
                Assert.Equal("Ditta", az.Items(1).ToString)
                az.SelectedIndex = 1
                Assert.Equal("Elementi 1-2 di 2", Ctl(Of Windows.Forms.Label)(arch, "LblNrElem").Text)
            End Using
        Finally
            Ripristina(dir)
        End Try
    End Sub

    ' The main window open without its start, which reads the command line (here the test host's).
    Friend Class FinestraPrincipale
        Inherits FrmMainIris
        Protected Overrides Sub OnLoad(e As EventArgs)
        End Sub
    End Class

    <Fact>
    Public Sub ModificaPercorso_RiapreERicordaIlDatabaseDellaNuovaCartella()
        ZenvozoIO.ImpostaDB()
        Dim fileTxt As String = IO.Path.Combine(ZenvozoIO.percorsoUte, "percorsoDb.txt")
        Dim prima As Byte() = IO.File.ReadAllBytes(fileTxt)
        Dim dir = Cartella()
        Dim main As New FinestraPrincipale
        Try
            main.Show()
            Assert.True(Windows.Forms.Application.OpenForms.OfType(Of FrmMainIris).Any)
            ' As the menu item: the chosen folder, then AvviaSoftware with the main window open (its
            ' licence argument is not read then).
            ZenvozoIO.old_percorsoDb = ZenvozoIO.percorsoDb
            ZenvozoIO.percorsoDb = dir
            GetType(FrmMainIris).Assembly.GetType("Iris5.modCom").GetMethod("AvviaSoftware").Invoke(Nothing, {1})
            Assert.Equal(IO.Path.Combine(dir, "zenvozoU.db"), ZenvozoIO.connUte.FileName)
            ' The next start opens it again from percorsoDb.txt.
            ZenvozoIO.connUte.Close()
            ZenvozoIO.ImpostaDB()
            Assert.Equal(dir, ZenvozoIO.percorsoDb)
            Assert.Equal(IO.Path.Combine(dir, "zenvozoU.db"), ZenvozoIO.connUte.FileName)
        Finally
            main.Dispose()
            IO.File.WriteAllBytes(fileTxt, prima)
            Ripristina(dir)
        End Try
    End Sub
End Class
