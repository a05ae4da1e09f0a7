''' <summary>
''' The report of FrmSelRel for a project whose corners are built as FrmNuovoPonte builds them and
''' calculated by ClsPonte.Calcola.
''' </summary>
Public Class RelazioneTests

    ''' <summary>
    ''' The program's global project (modIris.prog); the module is not public, so it is read by
    ''' reflection.
    ''' </summary>
    Private Shared ReadOnly Property Prog As Iris5.ClsProgIris
        Get
            Return GetType(Iris5.ClsProgIris).Assembly.GetType("Iris5.modIris").GetField("prog").GetValue(Nothing)
        End Get
    End Property

    ''' <summary>
    ''' A convex corner (ClsPonteC type 1: one wall turning the corner) of a plastered brick wall.
    ''' </summary>
    Private Shared Function Angolo(descr As String, lambdaMur As Double) As Iris5.ClsPonte
        Dim par As New Iris5.ClsPareteIris
        par.materiali.Add(New ClsMateriale With {.Descr = "Muratura", .Spess = 0.3, .Lambda = lambdaMur, .Mu = 10})
        par.materiali.Add(New ClsMateriale With {.Descr = "Intonaco", .Spess = 0.02, .Lambda = 0.7, .Mu = 10})
        Dim pon As New Iris5.ClsPonteC(1)
        pon.ParInf = par
        Prog.ponti.Add(pon)
        With pon
            .descr = descr
            .cli.IndMese = Prog.condInt.IndMese80
            .cli.Test = Prog.clima.Te(.cli.IndMese)
            .cli.UrEst = Prog.clima.Urel(.cli.IndMese)
        End With
        Prog.DefCondInt(Prog.ponti.Count)
        pon.CalcSpess()
        pon.Calcola()
        Return pon
    End Function

    <Fact>
    Public Sub RelazioneDeiPontiScelti()
        With Prog
            .descr = "Casa Bianchi"
            .anagr.committente = "Anna Bianchi"
            .clima.ConnCli = New OleDb.OleDbConnection(ZenvozoIO.StringaConn(ZenvozoIO.TipoConn.OleDb,
                IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DATI", "clima.mdb")))
            .clima.ConnCli.Open()
            .clima.Sigla = "TO"
            .condInt.TipoCalcSup = 1
        End With
        Dim p1 As Iris5.ClsPonte = Angolo("Angolo nord", 0.8)
        Dim p2 As Iris5.ClsPonte = Angolo("Angolo sud", 0.4)
        Dim p3 As Iris5.ClsPonte = Angolo("Angolo ovest", 0.25)
        Assert.NotEqual(0.0, p1.PsiEst)

        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "rel_" & Guid.NewGuid.ToString("N") & ".rtf")
        Iris5.FrmSelRel.ScriviRelazione(file, {0, 2})
        Dim rtf As String = IO.File.ReadAllText(file)
        Assert.Contains("Casa Bianchi", rtf)
        Assert.Contains("Anna Bianchi", rtf)
        For Each p As Iris5.ClsPonte In {p1, p3}
            Assert.Contains(p.descr, rtf)
            Assert.Contains(p.PsiInt.ToString("0.000"), rtf)
            Assert.Contains(p.PsiEst.ToString("0.000"), rtf)
        Next
        ' The bridge left out of the choice is not in the report.
        Assert.DoesNotContain("Angolo sud", rtf)
        ' The six drawings of each bridge are embedded as PNG pictures.
        Assert.Equal(12, Text.RegularExpressions.Regex.Matches(rtf, "\\pngblip").Count)
    End Sub

End Class
