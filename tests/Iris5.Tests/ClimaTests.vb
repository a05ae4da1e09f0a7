''' <summary>
''' ClsClima loaded from the climate database, made from DATI\clima.mdb.sql, through its OleDb
''' connection.
''' </summary>
Public Class ClimaTests

    Private Shared Function ApriClima(ByRef idSestriere As Integer) As ClsClima
        Dim dir As New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not IO.File.Exists(IO.Path.Combine(dir.FullName, "002_Iris5", "src", "DATI", "clima.mdb.sql"))
            dir = dir.Parent
        End While
        Dim sql As String = IO.File.ReadAllText(IO.Path.Combine(dir.FullName, "002_Iris5", "src", "DATI", "clima.mdb.sql"))
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "clima_" & Guid.NewGuid.ToString("N") & ".mdb")
        Using cnn As New System.Data.SQLite.SQLiteConnection("Data Source=" & file)
            cnn.Open()
            Using cmd As New System.Data.SQLite.SQLiteCommand(sql, cnn)
                cmd.ExecuteNonQuery()
                cmd.CommandText = "SELECT ID FROM comuni WHERE comune = 'Sestriere'"
                idSestriere = CInt(cmd.ExecuteScalar)
            End Using
        End Using
        Dim cli As New ClsClima
        cli.ConnCli = New OleDb.OleDbConnection(ZenvozoIO.StringaConn(ZenvozoIO.TipoConn.OleDb, file))
        cli.ConnCli.Open()
        Return cli
    End Function

    <Fact>
    Public Sub ComuneInQuotaDiTorino()
        Dim idSestriere As Integer
        Dim cli As ClsClima = ApriClima(idSestriere)
        cli.Sigla = "TO"
        Assert.Equal("Torino", cli.Prov)
        Assert.Equal("TO", cli.SiglaRif)
        Assert.Equal("E", cli.Zc)
        Assert.Equal(0.4, cli.Te(1), 6)
        ' 1796 m above Torino: 1796/178 = 10.09 K colder, and January vapour is capped at
        ' saturation; the DPR 412/93 degree days (5165) give zone F, heated all year.
        cli.IDcomune = idSestriere
        Assert.Equal(2035.0, cli.Alt)
        Assert.Equal(0.4 - 1796 / 178, cli.Te(1), 6)
        Assert.Equal(-8 - 1796 / 178, cli.Tprog, 6)
        Assert.Equal(1.0, cli.Urel(1), 6)
        Assert.Equal("F", cli.Zc)
        Assert.Equal(31.0, cli.Risc(7))
        ' Degree days from the standard: Σ days × (20 − Te) over the whole year (every month is
        ' below 20 °C up there).
        cli.IndGG = 1
        Assert.Equal(6497.1, cli.GG, 1)
        cli.ConnCli.Close()
    End Sub

End Class
