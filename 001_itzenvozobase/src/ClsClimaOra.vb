''' <summary>
''' Hourly climate year of a site, for the hour-by-hour shading of ClsOmbreOra: the sun's position
''' from the site's latitude and longitude (east positive, degrees; standard meridian 15° E, Italy)
''' and the hourly direct normal irradiance radDir(0..8759) [W/m²] of hours 1 to 8760.
''' Angles are in radians. Azimuths, of the sun and of a surface, are 0 at south and positive
''' toward west, as ClsFinestra sets OmbreOra(h).Gamma (East -π/2, West +π/2).
''' </summary>
Public Class ClsClimaOra
    Private mLat As Double
    Private mLong As Double
    Private mRadDir() As Double

    Public Sub New(ByVal latitudine As Double, ByVal longitudine As Double, Optional ByVal radDir() As Double = Nothing)
        mLat = latitudine
        mLong = longitudine
        mRadDir = radDir
    End Sub

    Public ReadOnly Property Latitudine As Double
        Get
            Return mLat
        End Get
    End Property

    ''' <summary>
    ''' Day of the month whose declination is nearest to the monthly mean (Klein's days).
    ''' </summary>
    Public Function GiornoDeclMedia(ByVal mese As Integer) As Integer
        Dim gg() As Integer = {17, 16, 16, 15, 15, 11, 17, 16, 15, 15, 14, 10}
        Return gg(mese - 1)
    End Function

    ''' <summary>
    ''' Direct normal irradiance [W/m²] of hour ora (1 to 8760) of the year.
    ''' </summary>
    Public Function RadDirHora(ByVal ora As Integer) As Double
        Return mRadDir(ora - 1)
    End Function

    ''' <summary>
    ''' Element 0 the sun's altitude, element 1 its azimuth (0 south, west positive), at the middle
    ''' of hour ora (1 to 24, standard time) of day giorno (1 to 365) of the year.
    ''' </summary>
    Public Function PosSole(ByVal giorno As Integer, ByVal ora As Integer) As Double()
        Dim B As Double = 2 * Math.PI * (giorno - 1) / 365
        ' Declination (Cooper) and equation of time in minutes (Spencer).
        Dim decl As Double = 23.45 * Math.PI / 180 * Math.Sin(2 * Math.PI * (284 + giorno) / 365)
        Dim eqT As Double = 229.2 * (0.000075 + 0.001868 * Math.Cos(B) - 0.032077 * Math.Sin(B) - 0.014615 * Math.Cos(2 * B) - 0.04089 * Math.Sin(2 * B))
        Dim oraSol As Double = ora - 0.5 + (mLong - 15) / 15 + eqT / 60
        Dim w As Double = (oraSol - 12) * 15 * Math.PI / 180
        Dim lat As Double = mLat * Math.PI / 180
        Dim sinAlt As Double = Math.Sin(lat) * Math.Sin(decl) + Math.Cos(lat) * Math.Cos(decl) * Math.Cos(w)
        Dim alt As Double = Math.Asin(sinAlt)
        Dim cosAz As Double = (sinAlt * Math.Sin(lat) - Math.Sin(decl)) / (Math.Cos(alt) * Math.Cos(lat))
        Dim az As Double = Math.Acos(Math.Max(-1, Math.Min(1, cosAz)))
        Return New Double() {alt, If(w < 0, -az, az)}
    End Function

    ''' <summary>
    ''' Direct irradiance [W/m²] on a surface of tilt beta and azimuth gamma from the direct normal
    ''' irradiance radDir: 0 with the sun below the horizon or behind the surface.
    ''' </summary>
    Public Function IrradianzaDir(ByVal radDir As Double, ByVal beta As Double, ByVal gamma As Double, ByVal giorno As Integer, ByVal ora As Integer) As Double
        Dim sole() As Double = PosSole(giorno, ora)
        If sole(0) <= 0 Then Return 0
        Dim cosTeta As Double = Math.Sin(sole(0)) * Math.Cos(beta) + Math.Cos(sole(0)) * Math.Sin(beta) * Math.Cos(sole(1) - gamma)
        Return If(cosTeta > 0, radDir * cosTeta, 0)
    End Function
End Class
