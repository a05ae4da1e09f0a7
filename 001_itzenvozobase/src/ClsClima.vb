''' <summary>
''' Monthly climate of the project site. The province (Sigla) and the municipality (IDcomune) give
''' the place, its altitude and its DPR 412/93 degree days; the reference province (SiglaRif) gives
''' the monthly data of UNI 10349 (IndNorma 0 = 1994 edition, 1 = 2016 edition). Temperatures are
''' brought from the reference altitude to Alt with the vertical gradient of the province.
''' Months run from 1 to 12; index 0 reads 0.
''' </summary>
Public Class ClsClima

#Region "variabili"
    Private mConnCli As OleDb.OleDbConnection
    Private mSigla As String = ""
    Private mSiglaRif As String = ""
    Private mProv As String = ""
    Private mRegione As String = ""
    Private mIDcomune As Integer = 0
    Private mIstat As String = ""
    Private mAlt As Double = 0
    Private mIndNorma As Byte = 0
    Private mIndGG As Byte = 0
    Private mLatGr As Double = 0
    Private mLatMin As Double = 0
    Private mLongGr As Double = 0
    Private mLongMin As Double = 0
    ' Degree days from DPR 412/93 of the municipality (or of the province's chief town).
    Private mGG412 As Double = 0
    ' Vertical temperature gradient of the reference province [K/m].
    Private mGradT As Double = 0
    ' Reference data of SiglaRif for the chosen edition of UNI 10349.
    Private mAltRif As Double = 0
    Private mTprogRif As Double = 0
    Private mTeRif(12) As Double
    Private mPressRif(12) As Double
#End Region

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Connection to DATI\clima.mdb, opened on first use.
    ''' </summary>
    Public Property ConnCli As OleDb.OleDbConnection
        Get
            If mConnCli Is Nothing Then
                mConnCli = New OleDb.OleDbConnection With {.ConnectionString = ZenvozoIO.StringaConn(ZenvozoIO.TipoConn.OleDb, ZenvozoIO.percorsoAppl & "\DATI\clima.mdb")}
                mConnCli.Open()
            End If
            Return mConnCli
        End Get
        Set(value As OleDb.OleDbConnection)
            mConnCli = value
        End Set
    End Property

#Region "località"
    ''' <summary>
    ''' Province code. Setting it loads the province (name, region, chief town's altitude,
    ''' coordinates and degree days) and makes it the reference province too.
    ''' </summary>
    Public Property Sigla As String
        Get
            Return mSigla
        End Get
        Set(value As String)
            mSigla = value
            Dim Cmd As New OleDb.OleDbCommand("SELECT * FROM prov WHERE sigla = ?", ConnCli)
            Cmd.Parameters.AddWithValue("@sigla", mSigla)
            Dim DR As OleDb.OleDbDataReader = Cmd.ExecuteReader
            If DR.Read Then
                mProv = DR("prov").ToString
                mRegione = DR("regione").ToString
                LeggiLuogo(DR)
            End If
            DR.Close()
            SiglaRif = mSigla
        End Set
    End Property

    ''' <summary>
    ''' Province whose UNI 10349 data are used (the province itself or one listed in confProv).
    ''' </summary>
    Public Property SiglaRif As String
        Get
            Return mSiglaRif
        End Get
        Set(value As String)
            mSiglaRif = value
            Call CaricaDatiRif()
        End Set
    End Property

    ''' <summary>
    ''' Municipality ID of table comuni. Setting it loads its altitude, coordinates, ISTAT code
    ''' and degree days.
    ''' </summary>
    Public Property IDcomune As Integer
        Get
            Return mIDcomune
        End Get
        Set(value As Integer)
            mIDcomune = value
            Dim Cmd As New OleDb.OleDbCommand("SELECT * FROM comuni WHERE ID = ?", ConnCli)
            Cmd.Parameters.AddWithValue("@ID", mIDcomune)
            Dim DR As OleDb.OleDbDataReader = Cmd.ExecuteReader
            If DR.Read Then
                LeggiLuogo(DR)
            End If
            DR.Close()
        End Set
    End Property

    Public ReadOnly Property Prov As String
        Get
            Return mProv
        End Get
    End Property

    Public ReadOnly Property Regione As String
        Get
            Return mRegione
        End Get
    End Property

    Public Property Istat As String
        Get
            Return mIstat
        End Get
        Set(value As String)
            mIstat = value
        End Set
    End Property

    ''' <summary>
    ''' Altitude of the site [m].
    ''' </summary>
    Public Property Alt As Double
        Get
            Return mAlt
        End Get
        Set(value As Double)
            mAlt = value
        End Set
    End Property

    Public ReadOnly Property LatGr As Double
        Get
            Return mLatGr
        End Get
    End Property

    Public ReadOnly Property LatMin As Double
        Get
            Return mLatMin
        End Get
    End Property

    Public ReadOnly Property LongGr As Double
        Get
            Return mLongGr
        End Get
    End Property

    Public ReadOnly Property LongMin As Double
        Get
            Return mLongMin
        End Get
    End Property
#End Region

#Region "norma"
    ''' <summary>
    ''' 0 = UNI 10349:1994, 1 = UNI 10349:2016.
    ''' </summary>
    Public Property IndNorma As Byte
        Get
            Return mIndNorma
        End Get
        Set(value As Byte)
            mIndNorma = value
            Call CaricaDatiRif()
        End Set
    End Property

    ''' <summary>
    ''' 0 = degree days of DPR 412/93, 1 = degree days computed from the monthly temperatures.
    ''' </summary>
    Public Property IndGG As Byte
        Get
            Return mIndGG
        End Get
        Set(value As Byte)
            mIndGG = value
        End Set
    End Property
#End Region

#Region "risultati"
    ''' <summary>
    ''' Monthly mean outdoor temperature [°C] at the site altitude:
    ''' θe = θe,rif − (Alt − Alt,rif)·gradT.
    ''' </summary>
    Public ReadOnly Property Te(ByVal mese As Integer) As Double
        Get
            If mese < 1 Or mese > 12 Then Return 0
            Return mTeRif(mese) - (mAlt - mAltRif) * mGradT
        End Get
    End Property

    ''' <summary>
    ''' Monthly mean partial pressure of water vapour outdoors [Pa]: that of the reference
    ''' province, but never above saturation at Te(m) (a higher site is colder).
    ''' </summary>
    Public ReadOnly Property Press(ByVal mese As Integer) As Double
        Get
            If mese < 1 Or mese > 12 Then Return 0
            Return Math.Min(mPressRif(mese), ZenvozoUtil.PressSat(Te(mese), 0))
        End Get
    End Property

    ''' <summary>
    ''' Monthly mean outdoor relative humidity (0..1): Press / psat(Te).
    ''' </summary>
    Public ReadOnly Property Urel(ByVal mese As Integer) As Double
        Get
            If mese < 1 Or mese > 12 Then Return 0
            Return Press(mese) / ZenvozoUtil.PressSat(Te(mese), 0)
        End Get
    End Property

    ''' <summary>
    ''' Design outdoor temperature [°C] at the site altitude.
    ''' </summary>
    Public ReadOnly Property Tprog As Double
        Get
            Return mTprogRif - (mAlt - mAltRif) * mGradT
        End Get
    End Property

    ''' <summary>
    ''' Degree days [K·d]: from DPR 412/93, or (IndGG 1) Σ (20 − Te) over the heating days of the
    ''' DPR 412/93 zone.
    ''' </summary>
    Public ReadOnly Property GG As Double
        Get
            If mIndGG = 0 Then Return mGG412
            Dim gg1 As Double = 0
            Dim giorni() As Double = GiorniRisc(ZonaDaGG(mGG412))
            For m As Integer = 1 To 12
                If Te(m) < 20 Then gg1 += giorni(m) * (20 - Te(m))
            Next
            Return gg1
        End Get
    End Property

    ''' <summary>
    ''' Climatic zone A to F from the degree days (DPR 412/93 art. 2).
    ''' </summary>
    Public ReadOnly Property Zc As String
        Get
            Return ZonaDaGG(GG)
        End Get
    End Property

    ''' <summary>
    ''' Heating days in month m within the heating period of the zone (0 outside it).
    ''' </summary>
    Public ReadOnly Property Risc(ByVal mese As Integer) As Double
        Get
            If mese < 1 Or mese > 12 Then Return 0
            Return GiorniRisc(Zc)(mese)
        End Get
    End Property

    ''' <summary>
    ''' Annual mean outdoor temperature [°C].
    ''' </summary>
    Public ReadOnly Property Tme As Double
        Get
            Dim s As Double = 0
            For m As Integer = 1 To 12
                s += Te(m)
            Next
            Return s / 12
        End Get
    End Property

    ''' <summary>
    ''' Mean outdoor temperature over the heating period [°C], weighted by the heating days.
    ''' </summary>
    Public ReadOnly Property TmeRisc As Double
        Get
            Dim s As Double = 0
            Dim gg1 As Double = 0
            Dim giorni() As Double = GiorniRisc(Zc)
            For m As Integer = 1 To 12
                s += giorni(m) * Te(m)
                gg1 += giorni(m)
            Next
            If gg1 = 0 Then Return 0
            Return s / gg1
        End Get
    End Property
#End Region

#Region "routines"
    ''' <summary>Altitude, coordinates, DPR 412 degree days and ISTAT code of a prov or comuni row.</summary>
    Private Sub LeggiLuogo(ByVal DR As IDataReader)
        mAlt = CDbl(DR("alt"))
        mLatGr = CDbl(DR("latGr"))
        mLatMin = CDbl(DR("latMin"))
        mLongGr = CDbl(DR("longGr"))
        mLongMin = CDbl(DR("longMin"))
        mGG412 = CDbl(DR("GG"))
        mIstat = DR("istat").ToString
    End Sub

    Private Sub CaricaDatiRif()
        Dim Cmd As New OleDb.OleDbCommand("SELECT * FROM prov WHERE sigla = ?", ConnCli)
        Cmd.Parameters.AddWithValue("@sigla", mSiglaRif)
        Dim DR As OleDb.OleDbDataReader = Cmd.ExecuteReader
        If DR.Read Then
            mGradT = CDbl(DR("gradT"))
        End If
        DR.Close()
        Cmd.CommandText = "SELECT * FROM datiClima WHERE sigla = ? AND norma = ?"
        Cmd.Parameters.AddWithValue("@norma", CInt(mIndNorma))
        DR = Cmd.ExecuteReader
        If DR.Read Then
            mAltRif = CDbl(DR("altRif"))
            mTprogRif = CDbl(DR("tProg"))
            For m As Integer = 1 To 12
                mTeRif(m) = CDbl(DR("te" & m))
                mPressRif(m) = CDbl(DR("pv" & m))
            Next
        End If
        DR.Close()
    End Sub

    Private Shared Function ZonaDaGG(ByVal gg1 As Double) As String
        If gg1 <= 600 Then
            Return "A"
        ElseIf gg1 <= 900 Then
            Return "B"
        ElseIf gg1 <= 1400 Then
            Return "C"
        ElseIf gg1 <= 2100 Then
            Return "D"
        ElseIf gg1 <= 3000 Then
            Return "E"
        Else
            Return "F"
        End If
    End Function

    ''' <summary>
    ''' Days of each month (1..12) inside the heating period of zone zc
    ''' (ZenvozoStringhe.periodiRiscaldamento).
    ''' </summary>
    Private Shared Function GiorniRisc(ByVal zc As String) As Double()
        Dim giorni(12) As Double
        Dim per As ZenvozoStringhe.PeriodoRiscaldamento = ZenvozoStringhe.periodiRiscaldamento(zc)
        Dim d As Date = per.Ini
        While d <= per.Fin
            giorni(d.Month) += 1
            d = d.AddDays(1)
        End While
        Return giorni
    End Function
#End Region

End Class
