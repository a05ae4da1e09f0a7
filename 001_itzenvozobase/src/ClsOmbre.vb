''' <summary>
''' Monthly shading of a window for each orientation (0 horizontal, 1 S, 2 SE, 3 E, 4 NE, 5 N,
''' 6 NO, 7 O, 8 SO), as in UNI/TS 11300-1: F_sh,ob = F_hor F_ov F_fin from the angles Ang(k,
''' orient) [°] of the horizon obstruction (k 0, from the horizontal), the overhang (k 1, from the
''' window plane) and the side fins on both sides (k 2, from the window plane), measured from the
''' window's centre. The factors are worked out by the geometry on the month's mean day at the
''' site's latitude, under a clear sky (ASHRAE model: direct normal A e^(-B/sin h), diffuse
''' horizontal C times it, isotropic): the direct part counts while the sun reaches the window's
''' centre, the diffuse part by the share of sky each obstacle leaves.
''' FshGl folds in the solar screen: F_sh,ob [(1 - f_with) + f_with Fshut], with f_with the share
''' of the day's sunlit hours with more than 300 W/m² on the window.
''' </summary>
Public Class ClsOmbre
    Private mClima As ClsClima
    Private mClimaOra As ClsClimaOra
    Private mTipo As Byte
    Private mAng(2, 8), mL(2, 8), mH(2, 8) As Double
    Private mFshGl(8, 12), mFshGlRif(8, 12) As Double

    Public Sub New(ByRef cli As ClsClima, ByVal tipo As Byte)
        mClima = cli : mTipo = tipo
    End Sub
    Public Sub New(ByRef cli As ClsClimaOra, ByVal tipo As Byte)
        mClimaOra = cli : mTipo = tipo
    End Sub
    Public ReadOnly Property Clima As ClsClima
        Get
            Return mClima
        End Get
    End Property
    Public Function Clone() As ClsOmbre
        Dim o As ClsOmbre = MemberwiseClone()
        o.mAng = mAng.Clone : o.mL = mL.Clone : o.mH = mH.Clone
        o.mFshGl = mFshGl.Clone : o.mFshGlRif = mFshGlRif.Clone
        Return o
    End Function
    ''' <summary>k 0 horizon, 1 overhang, 2 fins [°].</summary>
    Public Property Ang(ByVal k As Integer, ByVal orient As Integer) As Double
        Get
            Return mAng(k, orient)
        End Get
        Set(value As Double)
            mAng(k, orient) = value
        End Set
    End Property
    ''' <summary>Distance of obstacle k from the window.</summary>
    Public Property L(ByVal k As Integer, ByVal orient As Integer) As Double
        Get
            Return mL(k, orient)
        End Get
        Set(value As Double)
            mL(k, orient) = value
        End Set
    End Property
    ''' <summary>Height (depth) of obstacle k over the window's centre.</summary>
    Public Property H(ByVal k As Integer, ByVal orient As Integer) As Double
        Get
            Return mH(k, orient)
        End Get
        Set(value As Double)
            mH(k, orient) = value
        End Set
    End Property

    Public Sub CalcFshGl(ByVal fshut As Double, ByVal orient As Integer, ByVal mese As Integer)
        Dim fWith As Double
        Dim f As Double = Fob(orient, mese, fWith)
        mFshGl(orient, mese) = f * ((1 - fWith) + fWith * fshut)
    End Sub
    Public Sub CalcFshGlRif(ByVal fshutRif As Double, ByVal orient As Integer, ByVal mese As Integer)
        Dim fWith As Double
        Dim f As Double = Fob(orient, mese, fWith)
        mFshGlRif(orient, mese) = f * ((1 - fWith) + fWith * fshutRif)
    End Sub
    Public ReadOnly Property FshGl(ByVal orient As Integer, ByVal mese As Integer) As Double
        Get
            Return mFshGl(orient, mese)
        End Get
    End Property
    Public ReadOnly Property FshGlRif(ByVal orient As Integer, ByVal mese As Integer) As Double
        Get
            Return mFshGlRif(orient, mese)
        End Get
    End Property

    ''' <summary>F_hor F_ov F_fin of orientation orient in month mese; fWith as in the class summary.</summary>
    Private Function Fob(ByVal orient As Integer, ByVal mese As Integer, ByRef fWith As Double) As Double
        Dim A() As Double = {1230, 1215, 1186, 1136, 1104, 1088, 1085, 1107, 1151, 1192, 1221, 1233}
        Dim B() As Double = {0.142, 0.144, 0.156, 0.18, 0.196, 0.205, 0.207, 0.201, 0.177, 0.16, 0.149, 0.142}
        Dim C() As Double = {0.058, 0.06, 0.071, 0.097, 0.121, 0.134, 0.136, 0.122, 0.092, 0.073, 0.063, 0.057}
        Dim cli As ClsClimaOra = If(mClimaOra, New ClsClimaOra(mClima.LatGr + mClima.LatMin / 60, mClima.LongGr + mClima.LongMin / 60))
        Dim giorno As Integer = New Date(2001, mese, cli.GiornoDeclMedia(mese)).DayOfYear
        ' Tilt and azimuth as ClsFinestra gives them to its hourly shading.
        Dim beta As Double = If(orient = 0, 0, PI / 2)
        Dim gamma As Double = -(orient - 1) * PI / 4
        If gamma < -PI Then gamma = (9 - orient) * PI / 4
        Dim aH As Double = mAng(0, orient) * PI / 180, aO As Double = mAng(1, orient) * PI / 180, aF As Double = mAng(2, orient) * PI / 180
        ' Share of the sky (diffuse) left by each obstacle; a horizontal window has the horizon only.
        Dim cieloH As Double = If(orient = 0, Cos(aH) ^ 2, 1 - Sin(aH))
        Dim cieloO As Double = If(orient = 0, 1, Cos(aO))
        Dim cieloF As Double = If(orient = 0, 1, Cos(aF))
        Dim tot, sH, sO, sF As Double, nOre, nUso As Integer
        For ora As Integer = 1 To 24
            Dim sole() As Double = cli.PosSole(giorno, ora)
            If sole(0) <= 0 Then Continue For
            Dim Ib As Double = A(mese - 1) * Exp(-B(mese - 1) / Sin(sole(0)))
            Dim dirS As Double = cli.IrradianzaDir(Ib, beta, gamma, giorno, ora)
            Dim difS As Double = C(mese - 1) * Ib * (1 + Cos(beta)) / 2
            tot += dirS + difS
            nOre += 1
            If dirS + difS > 300 Then nUso += 1
            Dim dg As Double = sole(1) - gamma
            If dg > PI Then dg -= 2 * PI
            If dg < -PI Then dg += 2 * PI
            ' Profile angle of the sun on the window's normal plane.
            Dim tanProf As Double = Tan(sole(0)) / Cos(dg)
            Dim bH As Boolean = If(orient = 0, sole(0) < aH, tanProf < Tan(aH))
            Dim bO As Boolean = orient > 0 AndAlso tanProf * Tan(aO) > 1
            Dim bF As Boolean = orient > 0 AndAlso Abs(Tan(dg)) * Tan(aF) > 1
            sH += difS * cieloH + If(bH, 0, dirS)
            sO += difS * cieloO + If(bO, 0, dirS)
            sF += difS * cieloF + If(bF, 0, dirS)
        Next
        fWith = If(nOre = 0, 0, nUso / nOre)
        If tot = 0 Then Return 1
        Return (sH / tot) * (sO / tot) * (sF / tot)
    End Function

    Private Const sqlIns As String = "INSERT INTO finOrient (ID, orient, nr, angOstrEst, angAggOrizz, angAggVert, L0, H0, L1, H1, L2, H2) VALUES (?, ?, 0, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
    Private Sub Parametri(ByVal cmd As IDbCommand, ByVal ID As Integer, ByVal orient As Integer)
        cmd.Parameters.Clear()
        AggiungiPar(cmd, ID, orient, mAng(0, orient), mAng(1, orient), mAng(2, orient), mL(0, orient), mH(0, orient), mL(1, orient), mH(1, orient), mL(2, orient), mH(2, orient))
    End Sub
    ''' <summary>Inserts the finOrient row of one orientation (nr 0; the window then sets nr).</summary>
    Public Sub Salva(ByVal cnn As OleDbConnection, ByVal ID As Integer, ByVal orient As Integer)
        Dim cmd As New OleDbCommand(sqlIns, cnn)
        Parametri(cmd, ID, orient)
        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>Replaces the finOrient rows of all nine orientations (nr 0; the window then sets nr).</summary>
    Public Sub Salva(ByVal cnn As SQLiteConnection, ByVal ID As Integer)
        Dim cmd As New SQLiteCommand("DELETE FROM finOrient WHERE ID=@id", cnn)
        cmd.Parameters.AddWithValue("@id", ID)
        Try
            cmd.ExecuteNonQuery()
        Catch
            Call New SQLiteCommand("ALTER TABLE finOrient RENAME COLUMN IDfin TO ID", cnn).ExecuteNonQuery()
            cmd.ExecuteNonQuery()
        End Try
        cmd.CommandText = sqlIns
        For orient As Integer = 0 To 8
            Parametri(cmd, ID, orient) : cmd.ExecuteNonQuery()
        Next
    End Sub
End Class
