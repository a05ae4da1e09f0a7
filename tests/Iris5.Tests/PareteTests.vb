''' <summary>
''' Checks ClsPareteTermica's totals, its layer flip and its drawing, and the save-and-reopen round
''' trips of ClsMateriale, ClsPareteTermica, ClsSupEsterna and ClsGiunto. Parete gives each test a
''' fresh three-layer wall, so a test that changes it cannot affect another. Connessione opens an
''' in-memory SQLite database that lives only while its Using block holds the connection.
''' ConnessioneOleDb opens an empty temporary file through ZenvozoIO's OleDb connection string. Each
''' persistence test saves, reads back into a new object and compares field by field.
''' </summary>
Public Class PareteTests

    ' Intonaco 0.25 m (λ 0.5, ρ 1800), cella vuota 0.01 m, isolante 0.10 m (λ 0.04, ρ 30).
    Private Shared Function Parete() As ClsPareteTermica
        Dim par As New ClsPareteTermica With {.Rsi = 0.13, .Rse = 0.04}
        par.materiali.Add(New ClsMateriale With {.cat = "MUR", .Spess = 0.25, .Lambda = 0.5, .Rho = 1800})
        ' This layer has only a thickness, with no category, λ or ρ. CalcTot counts its 0.01 m in
        ' Spess but, as the first test shows, adds no resistance or mass for it.
        par.materiali.Add(New ClsMateriale With {.Spess = 0.01})
        par.materiali.Add(New ClsMateriale With {.cat = "ISO", .Spess = 0.1, .Lambda = 0.04, .Rho = 30})
        Return par
    End Function

    Private Shared Function Connessione() As SQLite.SQLiteConnection
        ' Each call gives a new, empty database that disappears when the connection is disposed,
        ' so tables created by one test never reach another.
        Dim cnn As New SQLite.SQLiteConnection("Data Source=:memory:")
        cnn.Open()
        Return cnn
    End Function

    ' Archivio Jet vuoto: la stand-in OleDb lo apre come file SQLite.
    Private Shared Function ConnessioneOleDb() As OleDb.OleDbConnection
        ' The GUID in the name keeps each test's file apart, and the file is written with zero
        ' bytes before it is opened through StringaConn.
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "supEst_" & Guid.NewGuid.ToString("N") & ".mdb")
        IO.File.WriteAllBytes(file, {})
        Dim cnn As New OleDb.OleDbConnection(ZenvozoIO.StringaConn(ZenvozoIO.TipoConn.OleDb, file))
        cnn.Open()
        Return cnn
    End Function

    <Fact>
    Public Sub CalcTot_DaUSpessoreEMassaDegliStrati()
        Dim par = Parete()
        par.CalcTot()
        ' 1/(0.13 + 0.25/0.5 + 0.10/0.04 + 0.04) = 1/3.17; la cella vuota non dà resistenza.
        Assert.Equal(1 / 3.17, par.U, 9)
        ' 0.25 + 0.01 + 0.10 = 0.36 m, so the empty layer adds thickness; the mass is 450 + 3 =
        ' 453 kg/m² because that layer's ρ is 0.
        Assert.Equal(0.36, par.Spess, 9)
        Assert.Equal(0.25 * 1800 + 0.1 * 30, par.MassaSup, 9)
    End Sub

    <Fact>
    Public Sub InvertiEstInt_CapovolgeStratiEResistenzeSuperficiali()
        Dim par = Parete()
        ' The layer order is reversed and Rsi and Rse swap, so the inside resistance of 0.13
        ' becomes Rse.
        par.InvertiEstInt()
        Assert.Equal({"ISO", "", "MUR"}, par.materiali.Select(Function(m) m.cat).ToArray())
        Assert.Equal(0.04, par.Rsi)
        Assert.Equal(0.13, par.Rse)
    End Sub

    <Fact>
    Public Sub Grafico_StratoDalBassoNellaCornice()
        ' One layer fills the frame alike stacked from the bottom (-1) or from the top (0).
        Dim par As New ClsPareteTermica, f1 = IO.Path.GetTempFileName(), f2 = IO.Path.GetTempFileName()
        par.materiali.Add(New ClsMateriale With {.cat = "MUR", .Spess = 0.3})
        ZenvozoGraf.Grafico(Nothing, par, 20, 30, 25, 10, 0, f1, 300, 200, -1)
        ZenvozoGraf.Grafico(Nothing, par, 20, 30, 25, 10, 0, f2, 300, 200, 0)
        ' The two image files are compared byte for byte, so any difference in the drawing fails
        ' the test.
        Assert.Equal(IO.File.ReadAllBytes(f2), IO.File.ReadAllBytes(f1))
    End Sub

    <Fact>
    Public Sub Grafico_NumeriNellOrientamentoDisegnato()
        ' Numbered layers of a wall stored side by side, drawn top-down by the override, as those of a wall stored top-down.
        Dim par = Parete(), f1 = IO.Path.GetTempFileName(), f2 = IO.Path.GetTempFileName()
        par.Orient = 1
        ' The wall is first stored as Orient 1 but drawn with 0 as the last argument, then stored
        ' as Orient 0 with that argument left out; equal files show that the argument overrides
        ' the stored orientation.
        ZenvozoGraf.Grafico(Nothing, par, 20, 30, 25, 10, 1, f1, 300, 200, 0)
        par.Orient = 0
        ZenvozoGraf.Grafico(Nothing, par, 20, 30, 25, 10, 1, f2, 300, 200)
        Assert.Equal(IO.File.ReadAllBytes(f2), IO.File.ReadAllBytes(f1))
    End Sub

    <Fact>
    Public Sub Materiale_SalvatoInArchivioERiapertoUguale()
        Using cnn = Connessione()
            ZenvozoIO.CreaTabMateriali(cnn)
            Dim mat As New ClsMateriale With {.cat = "ISO", .Descr = "Lana d'oca", .Spess = 0.08, .Lambda = 0.035, .Rho = 40, .C = 1030, .Mu = 1.5}
            mat.Salva(cnn, "materiali")
            ' Un secondo salvataggio aggiorna la stessa riga.
            mat.Lambda = 0.037
            mat.Salva(cnn, "materiali")
            Dim cmd As New SQLite.SQLiteCommand("SELECT * FROM materiali", cnn)
            Dim letto As New ClsMateriale
            Using dr = cmd.ExecuteReader()
                Assert.True(dr.Read())
                letto.Apri(dr)
                Assert.False(dr.Read())
            End Using
            ' Only one row comes back, with ID 1 and the λ of the second save, so the update did
            ' not add a row.
            Assert.Equal({1, 0.08, 0.037, 40, 1030, 1.5}, {letto.ID, letto.Spess, letto.Lambda, letto.Rho, letto.C, letto.Mu})
            Assert.Equal({"ISO", "Lana d'oca"}, {letto.cat, letto.Descr})
        End Using
    End Sub

    <Fact>
    Public Sub Materiale_TabellaStandard_LambdaERhoDaResistenzaEMassa()
        Using cnn = Connessione()
            ' The row leaves λ and ρ at 0 and gives massaSup 270 and res 0.6; Apri derives λ =
            ' 0.3/0.6 = 0.5 and ρ = 270/0.3 = 900.
            Call New SQLite.SQLiteCommand("CREATE TABLE materiali (ID INT, cat TEXT, descr TEXT, spess DOUBLE, rho DOUBLE, lambda DOUBLE, C DOUBLE, mu DOUBLE, massaSup DOUBLE, res DOUBLE);" &
                "INSERT INTO materiali VALUES (7, 'MUR', 'Blocco', 0.3, 0, 0, 840, 10, 270, 0.6)", cnn).ExecuteNonQuery()
            Dim mat As New ClsMateriale
            Using dr = New SQLite.SQLiteCommand("SELECT * FROM materiali", cnn).ExecuteReader()
                dr.Read()
                mat.Apri(dr)
            End Using
            Assert.Equal(0.5, mat.Lambda, 9)
            Assert.Equal(900, mat.Rho, 9)
        End Using
    End Sub

    <Fact>
    Public Sub Pannello_SalvatoSenzaTabelleERiaperto()
        Using cnn = Connessione()
            Dim par = Parete()
            par.Descr = "Pannello"
            par.Area = 0.4
            par.CalcTot()
            ' Neither table exists beforehand, so Salva must create both; the same 5 and 0 are
            ' passed to Apri, and 5 to Elimina, to reach the saved rows.
            par.Salva(cnn, "pannelli", "pannelliMat", 5, 0)
            Dim letto As New ClsPareteTermica
            letto.Apri(cnn, "pannelli", "pannelliMat", 5, 0, "")
            Assert.Equal({"MUR", "", "ISO"}, letto.materiali.Select(Function(m) m.cat).ToArray())
            Assert.Equal(par.U, letto.U, 9)
            Assert.Equal({0.4, 0.36}, {letto.Area, letto.Spess})
            ' Deleting the panel also removes its layer rows from pannelliMat, which leaves the
            ' count at 0.
            letto.Elimina(cnn, "pannelli", "ID", 5)
            Assert.Equal(0L, CLng(New SQLite.SQLiteCommand("SELECT COUNT(*) FROM pannelliMat", cnn).ExecuteScalar()))
        End Using
    End Sub

    <Fact>
    Public Sub SupEst_InserimentoInTabellaSenzaEpsAggiungeLaRiga()
        Using cnn = ConnessioneOleDb()
            ' The table has no eps or codice column, yet 0.85 comes back, so saving stores Eps
            ' even in a table made without it.
            Call New OleDb.OleDbCommand("CREATE TABLE pannelli (ID INT, IDpar INT, indCol TINYINT, alpha DOUBLE, bIrr TINYINT, A INT, R INT, G INT, B INT, azienda TEXT, nome TEXT, codice TEXT)", cnn).ExecuteNonQuery()
            Call New ClsSupEsterna With {.Eps = 0.85}.Salva(cnn, "pannelli", 5, 0, 0)
            Dim letto As New ClsSupEsterna
            letto.Apri(cnn, "pannelli", 5, 0)
            Assert.Equal(0.85, letto.Eps)
        End Using
    End Sub

    <Fact>
    Public Sub SupEst_OleDbColonnaCodiceAggiuntaTieneINomiDelleAltreRighe()
        Using cnn = ConnessioneOleDb()
            ' The table has no codice column. Row 1 is written directly, then a different row 2 is
            ' saved, and row 1 must keep its own azienda and nome.
            Call New OleDb.OleDbCommand("CREATE TABLE pannelli (ID INT, IDpar INT, indCol TINYINT, alpha DOUBLE, bIrr TINYINT, eps DOUBLE, A INT, R INT, G INT, B INT, azienda TEXT, nome TEXT);" &
                "INSERT INTO pannelli (ID, IDpar, azienda, nome) VALUES (1, 0, 'Ditta', 'Intonaco')", cnn).ExecuteNonQuery()
            Call New ClsSupEsterna With {.nome = "Pittura"}.Salva(cnn, "pannelli", 2, 0, 0)
            Dim letto As New ClsSupEsterna
            letto.Apri(cnn, "pannelli", 1, 0)
            Assert.Equal({"Ditta", "Intonaco"}, {letto.azienda, letto.nome})
        End Using
    End Sub

    <Fact>
    Public Sub SupEst_ColonnaCodiceAggiuntaTieneINomiDelleAltreRighe()
        Using cnn = Connessione()
            Call New SQLite.SQLiteCommand("CREATE TABLE pannelli (ID INT, IDpar INT, indCol TINYINT, alpha DOUBLE, bIrr TINYINT, eps DOUBLE, A INT, R INT, G INT, B INT, azienda TEXT, nome TEXT);" &
                "INSERT INTO pannelli (ID, IDpar, azienda, nome) VALUES (1, 0, 'Ditta', 'Intonaco')", cnn).ExecuteNonQuery()
            Call New ClsSupEsterna With {.nome = "Pittura"}.Salva(cnn, "pannelli", 2, 0, 0)
            Dim letto As New ClsSupEsterna
            letto.Apri(cnn, "pannelli", 1, 0)
            Assert.Equal({"Ditta", "Intonaco"}, {letto.azienda, letto.nome})
        End Using
    End Sub

    <Fact>
    Public Sub Giunto_SalvatoSenzaTabellaERiaperto()
        Using cnn = Connessione()
            Dim g As New ClsGiunto With {.Psi = 0.06, .LunghTot = 4.8, .BMiglio = 1}
            g.Salva(cnn, 3, 2, "finGiunti")
            Dim letto As New ClsGiunto
            ' finGiunti did not exist before Salva. Opening with 1 instead of the saved 2 finds
            ' nothing and leaves Psi at 0; only 3 and 2 return the saved Psi, length and BMiglio.
            letto.Apri(cnn, 3, 1, "finGiunti")
            Assert.Equal(0.0, letto.Psi)
            letto.Apri(cnn, 3, 2, "finGiunti")
            Assert.Equal({0.06, 4.8, 1}, {letto.Psi, letto.LunghTot, letto.BMiglio})
        End Using
    End Sub
End Class
