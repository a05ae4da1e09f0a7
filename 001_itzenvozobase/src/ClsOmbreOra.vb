' Computes how much of a window is sunlit when an overhang, two side elements (FinR, FinL) and an
' external obstruction shade it, hour by hour, using the sun position and direct irradiance
' supplied by a ClsClimaOra. FshDir does the geometry for one hour. FshGiorno and FshMedioAnno
' weight that result by direct irradiance over a day or a year. CalcFshMedio fills a 12-month
' table in four variants: all elements together, then each element alone. Every input setter, Apri
' and Clone rebuild that table, and the overhang, side-element and obstruction dimension setters
' also refresh the Ang profile angles. The inputs are stored in the table ombreOra, keyed by tipo,
' ID and nr.
Imports System.Math
Imports System.Data.SQLite
Public Class ClsOmbreOra
    ''' <summary>
    ''' Window height and width, in the same length unit as every other dimension. If their product
    ''' is 0, FshDir returns 1 without any geometry.
    ''' </summary>
    Private mHw As Double
    Private mLw As Double

    'Dati finestra
    Private mDovh As Double
    Private mLovh As Double
    ''' <summary>
    ''' Each side element's depth D is projected through the azimuth difference and its L is
    ''' subtracted, giving a shaded width that is clamped to 0..Lw.
    ''' </summary>
    Private mDfinR As Double
    Private mLfinR As Double
    Private mDfinL As Double
    Private mLfinL As Double

    'Dati ostruzione esterna
    Private mH0 As Double
    Private mHobst As Double
    Private mLobst As Double

    'Presenza elementi
    Private mBovh As Byte
    Private mBfinR As Byte
    Private mBfinL As Byte
    Private mBobst As Byte

    'Angoli orientamento
    '1) Beta  è l'inclinazione della finestra sull'orizzontale
    '2) Gamma è l'azimut della finestra misurato a partire dalla direzione Sud verso Ovest
    Private mBeta As Double = PI / 2
    Private mGamma As Double

    ''' <summary>
    ''' All results depend on it through PosSole, RadDirHora, IrradianzaDir and GiornoDeclMedia.
    ''' </summary>
    Private mClima As ClsClimaOra

    Public ReadOnly Property Clima() As ClsClimaOra
        Get
            Return mClima
        End Get
    End Property

    'Valori di calcolo
    'Dove non si esegue il calcolo mensile si parte da mHw,mLw,Beta,Gamma,nGiorno,nOra
    'Si riportano sul sito Hsun, Wsun e Hovh Hhor WfinR WfinL
    Private mHovh As Double
    Private mWfinR As Double
    Private mWfinL As Double
    Private mHhor As Double
    Private mHsun As Double
    Private mWsun As Double
    ''' <summary>
    ''' Rows 1 to 12 are months and row 0 is never filled. Columns 0 to 3 hold all elements,
    ''' overhang only, side elements only and obstruction only.
    ''' </summary>
    Private mFshMedio(12, 3) As Double
    ''' <summary>
    ''' Profile angles in degrees: 0 obstruction, 1 overhang, 2 FinR, 3 FinL.
    ''' </summary>
    Private mAng(3) As Double
    ''' <summary>
    ''' gg holds the days of the months before im, so gg + GiornoDeclMedia(im) is a day of the year;
    ''' for March it is GiorniMese(1) + GiorniMese(2) plus March's value. Any exception ends the
    ''' loop silently, and later months keep their old values.
    ''' </summary>
    Private Sub CalcFshMedio()
        Dim gg As Integer = 0
        Try
            For im = 1 To 12
                ' Each flag triple enables an element only if that element's own presence field is
                ' also non-zero.
                mFshMedio(im, 0) = FshGiorno(gg + Clima.GiornoDeclMedia(im), 1, 1, 1)
                mFshMedio(im, 1) = FshGiorno(gg + Clima.GiornoDeclMedia(im), 1, 0, 0)
                mFshMedio(im, 2) = FshGiorno(gg + Clima.GiornoDeclMedia(im), 0, 1, 0)
                mFshMedio(im, 3) = FshGiorno(gg + Clima.GiornoDeclMedia(im), 0, 0, 1)

                ' gg is advanced after the four calls, so month im uses only the days of months 1
                ' to im-1.
                gg += ZenvozoUtil.GiorniMese(im)
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Computes the angle that each element subtends from the window's mid-height or mid-width.
    ''' Example: Dovh 0.5, Hw 1 and Lovh 0 give Atan(0.5/0.5) = 45°.
    ''' </summary>
    Private Sub CalcAng(ByVal tipo As Integer)
        Select Case tipo
            Case 0
                ' A zero horizontal distance gives an angle of 0 instead of a division by zero.
                If mLobst = 0 Then
                    mAng(0) = 0
                Else
                    ' The angle is negative when Hobst - H0 lies below the window's mid-height.
                    mAng(0) = Atan((mHobst - mH0 - mHw / 2) / mLobst)
                End If
            Case 1
                If (mHw + mLovh) = 0 Then
                    mAng(1) = 0
                Else
                    mAng(1) = Atan(mDovh / (mHw / 2 + mLovh))
                End If
            Case 2
                If (mLw + mLfinR) = 0 Then
                    mAng(2) = 0
                Else
                    mAng(2) = Atan(mDfinR / (mLw / 2 + mLfinR))
                End If
            Case 3
                If (mLw + mLfinL) = 0 Then
                    mAng(3) = 0
                Else
                    mAng(3) = Atan(mDfinL / (mLw / 2 + mLfinL))
                End If
        End Select
        ' Runs after every case, so all four angles are stored in degrees.
        mAng(tipo) = mAng(tipo) * 180 / PI
    End Sub

    ''' <summary>
    ''' Hsun, Wsun, Hovh, Hhor, WfinR and WfinL read FshDir's scratch fields, so they describe only
    ''' the hour of the most recent FshDir call.
    ''' </summary>
    ReadOnly Property Hsun() As Double
        Get
            Return mHsun
        End Get
    End Property

    ReadOnly Property Wsun() As Double
        Get
            Return mWsun
        End Get
    End Property

    ReadOnly Property Hovh() As Double
        Get
            Return mHovh
        End Get
    End Property

    ReadOnly Property Hhor() As Double
        Get
            Return mHhor
        End Get
    End Property

    ReadOnly Property WfinR() As Double
        Get
            Return mWfinR
        End Get
    End Property

    ReadOnly Property WfinL() As Double
        Get
            Return mWfinL
        End Get
    End Property
    ''' <summary>
    ''' Only stores the climate. The monthly table and Ang stay at 0 until a setter, Apri or Clone
    ''' computes them.
    ''' </summary>
    Sub New(ByRef cli As ClsClimaOra)
        mClima = cli
    End Sub
    ''' <summary>
    ''' Copies the inputs, then computes the copy's monthly table and Ang.
    ''' </summary>
    Function Clone() As ClsOmbreOra
        ' The copy gets the same mClima reference. Its scratch fields start at 0, because only the
        ' inputs are copied.
        Dim ombre As New ClsOmbreOra(mClima)
        With ombre
            .mHw = mHw
            .mLw = mLw
            .mBovh = mBovh
            .mDovh = mDovh
            .mLovh = mLovh
            .mBfinR = mBfinR
            .mDfinR = mDfinR
            .mLfinR = mLfinR
            .mBfinL = mBfinL
            .mDfinL = mDfinL
            .mLfinL = mLfinL
            .mBobst = mBobst
            .mH0 = mH0
            .mHobst = mHobst
            .mLobst = mLobst
            .mBeta = mBeta
            .mGamma = mGamma
        End With
        For t As Integer = 0 To 3 : ombre.CalcAng(t) : Next : ombre.CalcFshMedio()
        Return ombre
    End Function
    'comp in 2.0.12
    Function FshGiorno(ByVal giorno As Integer, ByVal bov As Byte, ByVal bfi As Byte, ByVal bob As Byte) As Double
        ' Returns the irradiance-weighted mean of FshDir over 24 hours. Hours where FshDir returns
        ' -1 are left out of both sums. Example: two hours with FshDir 1 and 0.5 and irradiance
        ' 300 and 100 give (300 + 50)/400 = 0.875.
        Dim FshG As Double
        Dim irrg As Double = 0 'irradianza effettiva giorno
        Dim frad As Double = 0 'frazione diretta effettiva giorno
        ' ix + ior is the hour of the year used to index RadDirHora, so day 32 reads hours 745 to
        ' 768.
        Dim ix As Integer = 24 * (giorno - 1)
        For ior As Integer = 1 To 24
            Dim js As Integer = ix + ior
            ' FshDir runs again with the same arguments on the next line, and each call recomputes
            ' the sun position and overwrites the scratch fields.
            If FshDir(giorno, ior, bov, bfi, bob) >= 0 Then
                frad += FshDir(giorno, ior, bov, bfi, bob) * Clima.IrradianzaDir(Clima.RadDirHora(js), mBeta, mGamma, giorno, ior)
                irrg += Clima.IrradianzaDir(Clima.RadDirHora(js), mBeta, mGamma, giorno, ior)
            End If
        Next
        ' irrg stays 0 when every hour is skipped or has no direct irradiance. The day then counts
        ' as unshaded (1) instead of causing a division by zero.
        If irrg = 0 Then
            FshG = 1
        Else
            FshG = frad / irrg
        End If
        Return FshG
    End Function
    'comp in 2.0.12
    Function FshMedioAnno() As Double

        ' Uses the same weighting as FshGiorno, but over 365 days with every element enabled. n
        ' counts 1 to 8760 in step with the loops, so n = 24·(ig-1) + ior.
        Dim FshMA As Double
        Dim irr As Double = 0 'irradianza effettiva anno
        Dim fr As Double = 0 'frazione diretta effettiva anno
        Dim n As Integer = 0 'ora anno
        For ig As Integer = 1 To 365
            For ior = 1 To 24
                n += 1
                If FshDir(ig, ior, 1, 1, 1) >= 0 Then
                    fr += FshDir(ig, ior, 1, 1, 1) * Clima.IrradianzaDir(Clima.RadDirHora(n), mBeta, mGamma, ig, ior)
                    irr += Clima.IrradianzaDir(Clima.RadDirHora(n), mBeta, mGamma, ig, ior)
                End If
            Next
        Next
        If irr = 0 Then
            FshMA = 1
        Else
            FshMA = fr / irr
        End If
        Return FshMA
    End Function
    'comp in 2.0.12
    Function FshDir(ByVal giorno As Integer, ByVal ora As Integer, ByVal bov As Byte, ByVal bfi As Byte, ByVal bob As Byte) As Double
        ' Returns the sunlit fraction for one hour, -1 when the sun cannot reach the window plane,
        ' or 1 for a zero-area window. The bov, bfi and bob arguments let callers switch off
        ' elements that are present.
        Dim alfa As Double  'elevazione della sup di bov radianti
        Dim gamma1 As Double 'azimut della sup di bov radianti
        Dim Fsh As Double

        If mHw * mLw = 0 Then
            'Il piano della finestra è immaginario
            Fsh = 1
        Else
            Dim snd = mClima.PosSole(giorno, ora)
            alfa = snd(0)
            gamma1 = snd(1)

            ' And binds tighter than Or, so each azimuth test is a pair of bounds. The sun counts
            ' as behind the wall when mGamma - gamma1 lies between 90° and 270° on either side,
            ' and larger differences wrap round to the front. Example: mGamma 0 and gamma1 -2 rad
            ' give a difference of 2, which lies between PI/2 and 1.5·PI, so -1 is returned.
            If alfa <= 0 Or _
               mGamma - gamma1 > PI / 2 And mGamma - gamma1 < 1.5 * PI Or _
               mGamma - gamma1 < -PI / 2 And mGamma - gamma1 > -1.5 * PI Or _
               mBeta - alfa > PI / 2 Or mBeta - alfa < -PI / 2 Then
                'il sole è sotto l'orizzonte o dietro alla parete
                'o il piano della finestra è sotto l'orizzonte
                mHsun = 0
                mWsun = 0
                ' -1 is the value that FshGiorno and FshMedioAnno skip. mHovh, mWfinR, mWfinL and
                ' mHhor keep their previous values on this path.
                Fsh = -1
            Else
                'overhang
                If mBovh = 0 Or bov = 0 Then
                    mHovh = 0
                Else
                    ' Example: Dovh 0.5, alfa 45°, gamma1 equal to mGamma and Lovh 0.2 give
                    ' 0.5·1/1 - 0.2 = 0.3.
                    mHovh = mDovh * Tan(alfa) / Cos(gamma1 - mGamma) - mLovh
                    If mHovh < 0 Then mHovh = 0
                    If mHovh > mHw Then mHovh = mHw
                End If
                'finestra destra
                If mBfinR = 0 Or bfi = 0 Then
                    mWfinR = 0
                Else
                    ' Right and left use the azimuth difference with opposite signs, so which side
                    ' the sun is on decides which of the two tangents is positive.
                    mWfinR = mDfinR * Tan(gamma1 - mGamma) - mLfinR
                    If mWfinR < 0 Then mWfinR = 0
                    If mWfinR > mLw Then mWfinR = mLw
                End If
                'finestra sinistra
                If mBfinL = 0 Or bfi = 0 Then
                    mWfinL = 0
                Else
                    mWfinL = mDfinL * Tan(mGamma - gamma1) - mLfinL
                    If mWfinL < 0 Then mWfinL = 0
                    If mWfinL > mLw Then mWfinL = mLw
                End If

                'ostruzione esterna
                If mBobst = 0 Or bob = 0 Then
                    mHhor = 0
                Else
                    ' This is the height hidden by the obstruction: its height above H0 minus the
                    ' drop Lobst·tan(alfa), clamped to 0..Hw.
                    mHhor = mHobst - mH0 - mLobst * Tan(alfa)
                    If mHhor < 0 Then mHhor = 0
                    If mHhor > mHw Then mHhor = mHw
                End If

                'superficie soleggiata
                mHsun = mHw - mHovh - mHhor
                If mHsun < 0 Then mHsun = 0
                mWsun = mLw - mWfinR - mWfinL
                If mWsun < 0 Then mWsun = 0
                Fsh = mHsun * mWsun / (mHw * mLw)

            End If

        End If
        Return Fsh
    End Function

    ''' <summary>
    ''' Ang is refreshed by the dimension setters, Apri and Clone.
    ''' </summary>
    Default ReadOnly Property Ang(ByVal tipo As Integer) As Double
        Get
            Return mAng(tipo)
        End Get
    End Property
    Property Hw() As Double
        Get
            Return mHw
        End Get
        Set(ByVal Value As Double)
            mHw = Value
            ' Every setter runs CalcFshMedio in full, which means 12 days × 4 variants × 24 hours
            ' of FshDir. Here only the table is rebuilt, and Ang(0) and Ang(1), which use Hw, keep
            ' their values until another setter, Apri or Clone recomputes them.
            CalcFshMedio()
        End Set
    End Property

    Property Lw() As Double
        Get
            Return mLw
        End Get
        Set(ByVal Value As Double)
            mLw = Value
            ' Ang(2) and Ang(3), which use Lw, are not recomputed here.
            CalcFshMedio()
        End Set
    End Property
    Property Dovh() As Double
        Get
            Return mDovh
        End Get
        Set(ByVal Value As Double)
            mDovh = Value
            ' The new value is stored before CalcAng reads it.
            CalcAng(1)
            CalcFshMedio()
        End Set
    End Property 'comp versione 1.0.5
    Property Lovh() As Double
        Get
            Return mLovh
        End Get
        Set(ByVal Value As Double)
            mLovh = Value
            CalcAng(1)
            CalcFshMedio()
        End Set
    End Property 'comp versione 1.0.5
    Property DfinR() As Double
        Get
            Return mDfinR
        End Get
        Set(ByVal Value As Double)
            mDfinR = Value
            CalcAng(2)
            CalcFshMedio()
        End Set
    End Property 'comp versione 1.0.5
    Property LfinR() As Double
        Get
            Return mLfinR
        End Get
        Set(ByVal Value As Double)
            mLfinR = Value
            CalcAng(2)
            CalcFshMedio()
        End Set
    End Property 'comp versione 1.0.5
    Property DfinL() As Double
        Get
            Return mDfinL
        End Get
        Set(ByVal Value As Double)
            mDfinL = Value
            CalcAng(3)
            CalcFshMedio()
        End Set
    End Property 'comp versione 1.0.5
    Property LfinL() As Double
        Get
            Return mLfinL
        End Get
        Set(ByVal Value As Double)
            mLfinL = Value
            CalcAng(3)
            CalcFshMedio()
        End Set
    End Property 'comp versione 1.0.5
    Property H0() As Double
        Get
            Return mH0
        End Get
        Set(ByVal Value As Double)
            mH0 = Value
            CalcAng(0)
            CalcFshMedio()
        End Set
    End Property 'comp versione 1.0.5
    Property Hobst() As Double
        Get
            Return mHobst
        End Get
        Set(ByVal Value As Double)
            mHobst = Value
            CalcAng(0)
            CalcFshMedio()
        End Set
    End Property 'comp versione 1.0.5
    Property Lobst() As Double
        Get
            Return mLobst
        End Get
        Set(ByVal Value As Double)
            mLobst = Value
            CalcAng(0)
            CalcFshMedio()
        End Set
    End Property 'comp versione 1.0.5
    'comp 2.2.2
    Property Beta() As Double
        Get
            Return mBeta
        End Get
        Set(ByVal Value As Double)
            mBeta = Value
            ' No angle uses Beta, so only the table is rebuilt.
            CalcFshMedio()
        End Set
    End Property 'comp versione 1.0.5
    'comp 2.2.2
    Property Gamma() As Double
        Get
            Return mGamma
        End Get
        Set(ByVal Value As Double)
            mGamma = Value
            CalcFshMedio()
        End Set
    End Property 'comp versione 1.0.5
    Property Bovh() As Byte
        Get
            Return mBovh
        End Get
        Set(ByVal Value As Byte)
            mBovh = Value
            ' The presence flags do not enter CalcAng, so only the table is rebuilt.
            CalcFshMedio()
        End Set
    End Property 'comp versione 1.0.5
    Property BfinR() As Byte
        Get
            Return mBfinR
        End Get
        Set(ByVal Value As Byte)
            mBfinR = Value
            CalcFshMedio()
        End Set
    End Property 'comp versione 1.0.5
    Property BfinL() As Byte
        Get
            Return mBfinL
        End Get
        Set(ByVal Value As Byte)
            mBfinL = Value
            CalcFshMedio()
        End Set
    End Property 'comp versione 1.0.5
    Property Bobst() As Byte
        Get
            Return mBobst
        End Get
        Set(ByVal Value As Byte)
            mBobst = Value
            CalcFshMedio()
        End Set
    End Property 'comp versione 1.0.5
    ReadOnly Property FshMedio(ByVal Index As Integer, ByVal tipo As Integer) As Double
        Get
            ' Index 1 to 12 selects the month, while index 0 returns an unfilled row. tipo selects
            ' the variant column filled by CalcFshMedio.
            Return mFshMedio(Index, tipo)
        End Get
    End Property 'tipo==> 0:Tf 1:GK 2:Du 3:Db  comp versione 1.0.5
    ''' <summary>
    ''' Loads the row keyed by tipo, ID and nr into this instance's fields, then recomputes Ang and
    ''' the monthly table, and returns this instance. A failed query or a missing row changes
    ''' nothing.
    ''' </summary>
    Function Apri( _
  ByVal cnn As SQLiteConnection, _
  ByVal tipo As Byte, _
  ByVal ID As Integer, _
  ByVal nr As Integer _
  ) As ClsOmbreOra
        ' Apri fills and returns this same instance, not a new one.
        Dim ombre As ClsOmbreOra = Me
        ' The key values are numeric and are formatted directly into the SQL text.
        Dim cmd As New SQLiteCommand(String.Format("SELECT * FROM ombreOra WHERE tipo={0} AND ID={1} AND nr={2}", tipo, ID, nr), cnn)
        Dim rd As SQLiteDataReader
        Try
            rd = cmd.ExecuteReader
        Catch
            Return ombre
        End Try
        If Not rd.HasRows Then
            Return ombre
        End If
        ' Only the first matching row is read. The conversions below are outside any Try, so these
        ' columns must hold numbers.
        rd.Read()
        mBovh = CByte(rd("Bovh"))
        mDovh = CDbl(rd("Dovh"))
        mLovh = CDbl(rd("Lovh"))
        mBfinR = CByte(rd("BfinR"))
        mDfinR = CDbl(rd("DfinR"))
        mLfinR = CDbl(rd("LfinR"))
        mBfinL = CByte(rd("BfinL"))
        mDfinL = CDbl(rd("DfinL"))
        mLfinL = CDbl(rd("LfinL"))
        mBobst = CByte(rd("Bobst"))
        mH0 = CDbl(rd("H0"))
        mHobst = CDbl(rd("Hobst"))
        mLobst = CDbl(rd("Lobst"))
        mBeta = CDbl(rd("Beta"))
        mGamma = CDbl(rd("Gamma"))
        ' Lw and Hw are read only for tipo 1, which matches both Salva methods. A failed read
        ' keeps the old values, though Lw may already have changed if only Hw fails.
        If tipo = 1 Then
            Try
                mLw = CDbl(rd("Lw"))
                mHw = CDbl(rd("Hw"))
            Catch

            End Try
        End If
        rd.Close()
        ' The recompute runs once, after all inputs are loaded, rather than once per field as it
        ' would through the setters.
        For t As Integer = 0 To 3 : CalcAng(t) : Next : CalcFshMedio()
        Return ombre
    End Function
    ''' <summary>
    ''' Inserts the key and the overhang columns, then updates each remaining group by key, passing
    ''' every Double through VirgPunto. Nothing is deleted first, so an existing key gets another
    ''' row, and the UPDATEs then apply to every row with that key.
    ''' </summary>
    Sub Salva( _
    ByVal cnn As OleDb.OleDbConnection, _
    ByVal tipo As Byte, _
    ByVal ID As Integer, _
    ByVal nr As Integer _
    )
        Dim cmd As New OleDb.OleDbCommand("", cnn)
        cmd.CommandText = String.Format("INSERT INTO ombreOra (tipo,ID,nr,Bovh,Dovh,Lovh) VALUES ({0},{1},{2},{3},{4},{5})", tipo, ID, nr, mBovh, VirgPunto(mDovh.ToString), VirgPunto(mLovh.ToString))
        With cmd
            .ExecuteNonQuery()
            .CommandText = String.Format("UPDATE ombreOra SET BfinR={0}, DfinR={1}, LfinR={2} WHERE tipo={3} AND ID={4} AND nr={5}", mBfinR, VirgPunto(mDfinR.ToString), VirgPunto(mLfinR.ToString), tipo, ID, nr)
            .ExecuteNonQuery()
            .CommandText = String.Format("UPDATE ombreOra SET BfinL={0}, DfinL={1}, LfinL={2} WHERE tipo={3} AND ID={4} AND nr={5}", mBfinL, VirgPunto(mDfinL.ToString), VirgPunto(mLfinL.ToString), tipo, ID, nr)
            .ExecuteNonQuery()
            .CommandText = String.Format("UPDATE ombreOra SET Bobst={0}, H0={1}, Hobst={2}, Lobst={3} WHERE tipo={4} AND ID={5} AND nr={6}", mBobst, VirgPunto(mH0.ToString), VirgPunto(mHobst.ToString), VirgPunto(mLobst.ToString), tipo, ID, nr)
            .ExecuteNonQuery()
            .CommandText = String.Format("UPDATE ombreOra SET Beta={0}, Gamma={1} WHERE tipo={2} AND ID={3} AND nr={4}", VirgPunto(mBeta.ToString), VirgPunto(mGamma.ToString), tipo, ID, nr)
            .ExecuteNonQuery()
            If tipo = 1 Then
                .CommandText = String.Format("UPDATE ombreOra Set Lw={0}, Hw={1} WHERE tipo={2} AND ID={3} AND nr={4}", VirgPunto(mLw.ToString), VirgPunto(mHw.ToString), tipo, ID, nr)
                .ExecuteNonQuery()
            End If
        End With
    End Sub
    ''' <summary>
    ''' Replaces the row for the key: delete, insert, then update each column group.
    ''' </summary>
    Sub Salva( _
ByVal cnn As SQLiteConnection, _
ByVal tipo As Byte, _
ByVal ID As Integer, _
ByVal nr As Integer _
)
        Dim cmd As New SQLiteCommand(String.Format("DELETE FROM ombreOra " & _
                                                   "WHERE tipo={0} And ID = {1} AND nr={2}", _
                                                   tipo, ID, nr), cnn)
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            ' Any failure of the DELETE is taken to mean the table is missing. The DELETE is not
            ' retried, since a newly created table has no rows.
            CreaTabella(cnn)
        End Try
        ' Columns not named here keep their defaults until the UPDATEs below. For any tipo other
        ' than 1, Lw and Hw are never written.
        cmd.CommandText = String.Format("INSERT INTO ombreOra (tipo, ID, nr, Bovh, Dovh, Lovh) VALUES ({0},{1},{2},{3},{4},{5})", tipo, ID, nr, mBovh, VirgPunto(mDovh.ToString), VirgPunto(mLovh.ToString))
        cmd.ExecuteNonQuery()
        cmd.CommandText = String.Format("UPDATE ombreOra SET BfinR={0}, DfinR={1}, LfinR={2} WHERE tipo={3} AND ID={4} AND nr={5}", mBfinR, VirgPunto(mDfinR.ToString), VirgPunto(mLfinR.ToString), tipo, ID, nr)
        cmd.ExecuteNonQuery()
        cmd.CommandText = String.Format("UPDATE ombreOra SET BfinL={0}, DfinL={1}, LfinL={2} WHERE tipo={3} AND ID={4} AND nr={5}", mBfinL, VirgPunto(mDfinL.ToString), VirgPunto(mLfinL.ToString), tipo, ID, nr)
        cmd.ExecuteNonQuery()
        cmd.CommandText = String.Format("UPDATE ombreOra SET Bobst={0}, H0={1}, Hobst={2}, Lobst={3} WHERE tipo={4} AND ID={5} AND nr={6}", mBobst, VirgPunto(mH0.ToString), VirgPunto(mHobst.ToString), VirgPunto(mLobst.ToString), tipo, ID, nr)
        cmd.ExecuteNonQuery()
        cmd.CommandText = String.Format("UPDATE ombreOra SET Beta={0}, Gamma={1} WHERE tipo={2} AND ID={3} AND nr={4}", VirgPunto(mBeta.ToString), VirgPunto(mGamma.ToString), tipo, ID, nr)
        cmd.ExecuteNonQuery()
        If tipo = 1 Then
            cmd.CommandText = String.Format("UPDATE ombreOra SET Lw={0}, Hw={1} WHERE tipo={2} AND ID={3} AND nr={4}", VirgPunto(mLw.ToString), VirgPunto(mHw.ToString), tipo, ID, nr)
            cmd.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Every column defaults to 0, and the table has no key or unique constraint. Uniqueness of
    ''' (tipo, ID, nr) therefore depends on the DELETE in the SQLite Salva.
    ''' </summary>
    Private Sub CreaTabella(ByRef cnn As SQLiteConnection)
        Dim strSQL As String = "CREATE TABLE ombreOra ("
        strSQL &= "`tipo` BYTE DEFAULT 0,"
        strSQL &= "`ID` INTEGER DEFAULT 0,"
        strSQL &= "`nr` TINYINT DEFAULT 0,"
        strSQL &= "`Bovh` TINYINT DEFAULT 0,"
        strSQL &= "`Dovh` DOUBLE DEFAULT 0,"
        strSQL &= "`Lovh` DOUBLE DEFAULT 0,"
        strSQL &= "`BfinR` TINYINT DEFAULT 0,"
        strSQL &= "`DfinR` DOUBLE DEFAULT 0,"
        strSQL &= "`LfinR` DOUBLE DEFAULT 0,"
        strSQL &= "`BfinL` TINYINT DEFAULT 0,"
        strSQL &= "`DfinL` DOUBLE DEFAULT 0,"
        strSQL &= "`LfinL` DOUBLE DEFAULT 0,"
        strSQL &= "`Bobst` TINYINT DEFAULT 0,"
        strSQL &= "`H0` DOUBLE DEFAULT 0,"
        strSQL &= "`Hobst` DOUBLE DEFAULT 0,"
        strSQL &= "`Lobst` DOUBLE DEFAULT 0,"
        strSQL &= "`Beta` DOUBLE DEFAULT 0,"
        strSQL &= "`Gamma` DOUBLE DEFAULT 0,"
        strSQL &= "`Lw` DOUBLE DEFAULT 0,"
        strSQL &= "`Hw` DOUBLE DEFAULT 0)"
        Dim cmd As New SQLiteCommand(strSQL, cnn)
        cmd.ExecuteNonQuery()
    End Sub
End Class
