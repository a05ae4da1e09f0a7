''' <summary>
''' Saturation pressure and the EN ISO 13788 monthly check of ClsCondSup, on the Milano climate of
''' DATI\clima.mdb.sql (UNI 10349:1994, zone E) put straight into a ClsClima.
''' </summary>
Public Class CondSupTests

    Private Shared Function ClimaMilano() As ClsClima
        Dim cli As New ClsClima
        Dim Campo = Sub(nome As String, valore As Object)
                        GetType(ClsClima).GetField(nome, System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance).SetValue(cli, valore)
                    End Sub
        Campo("mTeRif", New Double() {0, 1.7, 4.2, 9.2, 14.0, 17.9, 22.5, 25.1, 24.1, 20.4, 14.0, 7.9, 3.1})
        Campo("mPressRif", New Double() {0, 590, 660, 840, 1120, 1430, 1850, 2100, 2040, 1720, 1280, 920, 670})
        Campo("mGG412", 2404.0)
        Campo("mAltRif", 122.0)
        Campo("mAlt", 122.0)
        Campo("mGradT", 1 / 178)
        Return cli
    End Function

    <Fact>
    Public Sub PressSatNotaEInversa()
        Assert.Equal(2337.0, ZenvozoUtil.PressSat(20, 0), 0)
        Assert.Equal(610.5, ZenvozoUtil.PressSat(0, 0), 6)
        For Each t As Double In {-10.0, -0.5, 12.6, 20.0}
            Assert.Equal(t, ZenvozoUtil.InvPressSat(ZenvozoUtil.PressSat(t, 0)), 6)
        Next
    End Sub

    <Fact>
    Public Sub ClasseIgrometrica3()
        Dim cs As New ClsCondSup(ClimaMilano())
        cs.IndClass = 3
        cs.Tint = 20
        cs.TipoCalcSup = 0
        ' Heated months (zone E) take Tint; May takes 18 °C, July its own Te.
        Assert.Equal(20.0, cs.Ti(1))
        Assert.Equal(18.0, cs.Ti(5))
        Assert.Equal(25.1, cs.Ti(7))
        ' January: 590 + 100 + 710 × (20 − 1.7)/20 = 1339.65 Pa over psat(20 °C).
        Assert.Equal(0.5732, cs.URi(1), 4)
        Assert.Equal(1, cs.IndMese80)
        Assert.Equal(0.7118, cs.FrsiMax80, 4)
    End Sub

    <Fact>
    Public Sub Classe2AlloZeroEsterno()
        ' EN ISO 13788 class 2 at 0 °C or below: 4 g/m³ of excess, 540 Pa.
        Dim cli As ClsClima = ClimaMilano()
        GetType(ClsClima).GetField("mTeRif", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance).SetValue(cli, New Double() {0, -2, 4.2, 9.2, 14.0, 17.9, 22.5, 25.1, 24.1, 20.4, 14.0, 7.9, 3.1})
        Dim cs As New ClsCondSup(cli)
        cs.IndClass = 2
        Assert.Equal(cli.Press(1) + 540.0, cs.Press(1), 6)
    End Sub

    <Fact>
    Public Sub TintEUmiditaCostanti()
        Dim cs As New ClsCondSup(ClimaMilano())
        cs.Tint = 20
        cs.PhiI = 65
        cs.TipoCalcSup = 1
        Assert.Equal(20.0, cs.Ti(7))
        Assert.Equal(0.65, cs.URi(4), 6)
        Assert.Equal(1, cs.IndMese80)
        Assert.Equal(0.8191, cs.FrsiMax80, 4)
        Assert.Equal(0.65, cs.URInv.Value, 6)
    End Sub

    <Fact>
    Public Sub TintCambiataConTintCostante()
        ' With the method already on constant Tint, a new Tint reaches every month and the pressures.
        Dim cs As New ClsCondSup(ClimaMilano())
        cs.TipoCalcSup = 1
        cs.Tint = 22
        Assert.Equal(22.0, cs.Ti(7))
        Assert.Equal(0.65 * ZenvozoUtil.PressSat(22, 0), cs.Press(1), 6)
    End Sub

    <Fact>
    Public Sub RicambioEProduzione()
        ' 0.25 kg/h into 300 m³ at 0.5 vol/h: about 220 Pa of excess; October, with the highest
        ' outdoor pressure of the heating season, becomes the critical month.
        Dim cs As New ClsCondSup(ClimaMilano())
        cs.Tint = 20
        cs.G = 0.25
        cs.RicAria = 0.5
        cs.Vol = 300
        cs.TipoCalcSup = 2
        Assert.Equal(0.346, cs.URi(1), 3)
        Assert.Equal(10, cs.IndMese80)
        Assert.Equal(0.4208, cs.FrsiMax80, 4)
    End Sub

End Class
