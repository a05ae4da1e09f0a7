
Public Class FinestraTests
    ''' <summary>
    ''' 1.20 x 1.50 m window, Ff 0.2 (Af 0.36 m², Ag 1.44 m²): wood frame Uf 1.4, double glazing
    ''' Ug 1.1, g 0.6, spacer 4.8 m long; one window facing south.
    ''' </summary>
    Private Shared Function Finestra() As ClsFinestra
        Dim vetro As New ClsTrasp With {.NrVetri = 2, .U = 1.1, .Ggln = 0.6}
        Dim f As New ClsFinestra(New ClsClimaOra(45, 9.39)) With {.Descr = "F1", .Lw = 1.2, .Hw = 1.5, .Trasp = vetro}
        f.Telaio.IndMat = 2 : f.Telaio.U = 1.4
        f.GiuntoTrasp.LunghTot = 4.8
        f.Nr(1) = 1
        Return f
    End Function

    <Fact>
    Public Sub Uw_ComeCalcoloAMano()
        ' EN ISO 10077-1: Uw = (Ag Ug + Af Uf + lg ψg) / (Ag + Af), ψg 0.06 (wood, uncoated double glazing).
        Assert.Equal((1.44 * 1.1 + 0.36 * 1.4 + 4.8 * 0.06) / 1.8, Finestra().U, 6)
    End Sub

    <Theory>
    <InlineData(1, 0.012, 0.837, 2.8)>
    <InlineData(2, 0.016, 0.05, 1.1)>
    Public Sub Ug_EN673(idGas As Integer, spess As Double, eps As Double, ug As Double)
        ' 4 mm panes; eps on face 3 (outdoor face of pane 2). Values of EN ISO 10077-1 Table C.2.
        Dim vetro As New ClsTrasp With {.NrVetri = 2}
        vetro.Interc(1).IDgas = idGas : vetro.Interc(1).Spess = spess : vetro(2).epsEst = eps
        Assert.InRange(vetro.U, ug - 0.05, ug + 0.05)
    End Sub

    <Theory>
    <InlineData(2, 0.837, 0, 0.06)>
    <InlineData(2, 0.05, 0, 0.08)>
    <InlineData(7, 0.05, 0, 0.11)>
    <InlineData(6, 0.837, 1, 0.01)>
    Public Sub PsiDistanziatore(indMat As Byte, epsFaccia3 As Double, bMiglio As Byte, psi As Double)
        ' EN ISO 10077-1 Table E.1 by frame material, coating and spacer; the coating on pane 2
        ' (second row) is seen only when every pane is examined.
        Dim f As ClsFinestra = Finestra()
        f.Telaio.IndMat = indMat : f.GiuntoTrasp.BMiglio = bMiglio : f.Trasp(2).epsEst = epsFaccia3
        Assert.Equal(psi, f.GiuntoTrasp.Psi)
    End Sub

    <Fact>
    Public Sub OmbraOraria_Aggetto()
        ' 45° N at the equinox (day 81), hour 13 at longitude 9.39° E is solar noon: sun at 45° due
        ' south. A 0.5 m overhang 0.25 m above a 1.5 m high south window shades 0.5 - 0.25 m of it.
        Dim cli As New ClsClimaOra(45, 9.39)
        Dim sole() As Double = cli.PosSole(81, 13)
        Assert.Equal(45, sole(0) * 180 / Math.PI, 1)
        Assert.Equal(0, sole(1) * 180 / Math.PI, 1)
        Dim ombre As New ClsOmbreOra(cli) With {.Hw = 1.5, .Lw = 1, .Bovh = 1, .Dovh = 0.5, .Lovh = 0.25}
        Assert.Equal(1.25 / 1.5, ombre.FshDir(81, 13, 1, 0, 0), 3)
        ' Facing north, the same hour has the sun behind the wall.
        ombre.Gamma = Math.PI
        Assert.Equal(-1, ombre.FshDir(81, 13, 1, 0, 0))
    End Sub

    <Fact>
    Public Sub Readme_FinestraSalvataERiaperta()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "finestra" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        ' The pane factors Fw come from the shipped DATI\zenvozo.mdb, opened as the program opens it.
        ZenvozoIO.ImpostaDB()
        Dim archivio As String = IO.Path.Combine(dir, "archivio.db")
        ' --- README.finestra.md ---
        Dim fin As New ClsFinestra(New ClsClimaOra(45.46, 9.19)) With {.Descr = "Finestra 120x150", .Lw = 1.2, .Hw = 1.5}
        fin.Telaio.IndMat = 2 : fin.Telaio.U = 1.4
        With fin.Trasp
            .NrVetri = 2 : .Ggln = 0.6
            .Item(2).epsEst = 0.05
            .Interc(1).IDgas = 2 : .Interc(1).Spess = 0.016
        End With
        fin.GiuntoTrasp.LunghTot = 4.8
        fin.Nr(1) = 1
        Dim Uw As Double = fin.U
        Dim Asol(12) As Double
        For mese As Integer = 1 To 12
            Asol(mese) = fin.Asol(1, mese)
        Next
        Dim copia As New ClsFinestra(New ClsClimaOra(45.46, 9.19))
        Using cnn As New SQLiteConnection("Data Source=" & archivio)
            cnn.Open()
            fin.Salva(cnn, ZenvozoIO.Salva.Chiedi)
            copia.Apri(cnn, 1)
        End Using
        ' ---
        ' Ug 1.13 by EN 673, ψ 0.08 (wood frame, low-e double glazing).
        Assert.Equal((1.44 * 1.126 + 0.36 * 1.4 + 4.8 * 0.08) / 1.8, Uw, 2)
        Assert.Equal(0.6 * 0.9 * 0.8 * 1.8, Asol(1), 6)
        Assert.Equal(Uw, copia.U, 6)
    End Sub

    <Fact>
    Public Sub QSalvatoERiaperto()
        ' An explicit Q comes back from the archive, saved through either connection.
        ZenvozoIO.ImpostaDB()
        Dim archivio As String = IO.Path.Combine(IO.Path.GetTempPath(), "finQ" & Guid.NewGuid.ToString("N") & ".db")
        Dim fin As ClsFinestra = Finestra()
        fin.Q = 3
        Using cnn As New SQLiteConnection("Data Source=" & archivio)
            cnn.Open()
            fin.Salva(cnn, 1)
        End Using
        Using cnn As New OleDbConnection(ZenvozoIO.StringaConn(ZenvozoIO.TipoConn.OleDb, archivio))
            cnn.Open()
            fin.Salva(cnn, 2)
            For Each id As Integer In {1, 2}
                Dim copia As New ClsFinestra(New ClsClimaOra(45, 9.39))
                copia.Apri(cnn, id)
                Assert.Equal(3.0, copia.Q)
            Next
        End Using
    End Sub
End Class
