Imports System.Collections.ObjectModel
Imports System.Data.SQLite
Imports System.Math
Imports it.zenvozo.base

''' <summary>
''' Classe che modella una parete di delimitazione (muro o pavimento) in contatto con la terra
''' </summary>
Public Class ClsTerra
    Public descr As String

    ''' <summary>
    ''' Indica se l'elemento è su vespaio (=1) o controterra (=0)
    ''' </summary>
    Protected mBvesp As Byte

    ''' <summary>
    ''' Elemento pavimento
    ''' </summary>
    ''' <remarks>
    ''' Proprietà che identifica e memorizza il pavimento tra gli elementi che delimitano il locale
    ''' </remarks>
    Public Pavimento As New ClsElemTerra

    ''' <summary>
    ''' Elementi parete
    ''' </summary>
    ''' <remarks>
    ''' Memorizza gli elementi parete che delimitano il locale 
    ''' </remarks>
    Public Muri As New Collection(Of ClsElemTerra)

    ''' <summary>
    ''' Elemento pavimento sospeso (solo se l'elemento è su vespaio)
    ''' </summary>
    ''' <remarks>
    ''' Membro che memorizza l'elemento di pavimento sospeso sopra il vespaio
    ''' </remarks>
    Public PavSosp As New ClsElemTerra

    ''' <summary>
    ''' Materiale che costituisce l'elemento
    ''' </summary>
    Protected mTerra As New ClsMateriale

    ''' <summary>
    ''' Perimetro esterno del terreno 
    ''' </summary>
    ''' <remarks>
    ''' Proprietà che memorizza il perimetro della terra
    ''' </remarks>
    Protected mP As Double

    ''' <summary>
    ''' Profondità media dei muri pesata sui rispettivi perimetri
    ''' </summary>
    Protected mZ As Double

    ''' <summary>
    ''' Proprietà che modella l'altezza dei muri controterra
    ''' </summary>
    ''' <remarks>
    ''' Altezza dei muri controterra calcolata in base a H = SUM(Hi*Pi) / P con Hi = altezza parziale i-esima e Pi = lunghezza parziale i-esima
    ''' </remarks>
    Protected mH As Double

    ''' <summary>
    ''' Proprietà che identifica la tipologia di terreno
    ''' </summary>
    ''' <remarks>
    ''' I valori ammissibili sono:
    ''' <list type="bullet">
    ''' <item>1 = terreno con lambda 1,5</item>
    ''' <item>2 = terreno con lambda 2</item>
    ''' <item>3 = terreno con lambda 3,5</item>
    ''' </list>
    ''' </remarks>
    Protected mTipoTerr As Byte

    Private mBg As Double

    ''' <summary>
    ''' Dimensione caratteristica del pavimento (2 * area / perimetro)
    ''' </summary>
    Protected mB As Double

    ''' <summary>
    ''' Ground conductance without thermal bridges, set by CalcLs.
    ''' </summary>
    Protected mLs As Double

    ''' <summary>
    ''' Sum of Chi times element area, set by CalcLs.
    ''' </summary>
    Private mC As Double

    Protected mHV As Double

    Protected mVvent As Double

    Protected mEps As Double

    Protected mTipoScherm As Byte

    Protected mFw As Double

    ''' <summary>
    ''' Collezione di elementi di giunto
    ''' </summary>
    ''' <remarks>
    ''' Proprietà che gestisce i ponti termici in corrispondenza dell'attacco del terreno con le pareti verticali e con eventuali pareti controterra di altri locali.
    ''' </remarks>
    Public ponti As New Collection(Of ClsGiunto)

    ''' <summary>
    ''' Membro che memorizza il coefficiente di scambio globale, comprensivo dei ponti termici
    ''' </summary>
    Public mHg As Double

    ''' <summary>
    ''' Set only by CalcLsRif and CalcLsClass; CalcLs does not refresh them.
    ''' </summary>
    Private mHgRif As Double
    Private mHgClass As Double

    Public larghInt As Double
    Public larghEst As Double
    Public profond As Double

    Public Function Clone() As ClsTerra
        Dim cloned As New Iris5.ClsTerra(mBvesp)
        With cloned
            .descr = descr
            .Pavimento = Pavimento.Clone
            ' The constructor always adds one empty wall. Clearing it keeps the clone's wall list
            ' identical to the source's.
            .Muri.Clear()
            For Each m As it.zenvozo.base.ClsElemTerra In Muri
                .Muri.Add(m.Clone)
            Next
            .PavSosp = PavSosp.Clone
            .TipoTerr = mTipoTerr
            .TipoScherm = mTipoScherm
            ' Set after TipoScherm, whose setter overwrites Fw with the tabulated value for the
            ' screen type. This assignment restores the source's actual Fw.
            .Fw = mFw
            .Eps = mEps
            .Vvent = mVvent
            ' Assigned after TipoTerr, so the source's own Lambda replaces the tabulated value
            ' that the TipoTerr setter has just written. A custom lambda therefore survives
            ' cloning.
            .Terra = mTerra.Clone
            For Each g As it.zenvozo.base.ClsGiunto In ponti
                .ponti.Add(g.Clone)
            Next
            ' The setters above already called CalcLs, but the bridges were added after them. This
            ' last call is the one whose Hg includes ponti.
            .CalcLs()
        End With
        Return cloned
    End Function

    ''' <summary>
    ''' Membro che memorizza il materiale che costituisce l'elemento
    ''' </summary>
    Public Overridable Property Terra() As it.zenvozo.base.ClsMateriale
        Get
            Return mTerra
        End Get
        Set(ByVal Value As it.zenvozo.base.ClsMateriale)
            mTerra = Value
        End Set
    End Property

    ''' <summary>
    ''' Proprietà per modellare la velocità del vento in m/s
    ''' </summary>
    ''' <remarks>
    ''' Proprietà per modellare il vento nell'intercapedine del vespaio, serve per il calcolo della capacità di ventilazione e quindi del coefficiente di scambio globale
    ''' </remarks>
    Public Property Vvent() As Double
        Get
            Return mVvent
        End Get
        Set(ByVal Value As Double)
            mVvent = Value
            CalcLs()
        End Set
    End Property

    ''' <summary>
    ''' Proprietà che modella la tipologia di terreno
    ''' </summary>
    Public Property TipoTerr() As Byte
        Get
            Return mTipoTerr
        End Get
        Set(ByVal Value As Byte)
            ' Values outside 1–3 leave Lambda unchanged. CalcLs then runs with whatever Lambda is
            ' set.
            mTipoTerr = Value
            Select Case mTipoTerr
                Case 1
                    mTerra.Lambda = 1.5
                Case 2
                    mTerra.Lambda = 2
                Case 3
                    mTerra.Lambda = 3.5
            End Select
            CalcLs()
        End Set
    End Property

    ''' <summary>
    ''' Proprietà che identifica la tipologia di schermo al contorno del vespaio
    ''' </summary>
    Public Property TipoScherm() As Byte
        Get
            Return mTipoScherm
        End Get
        Set(ByVal Value As Byte)
            ' Only 0, 1 and 2 set Fw; other values keep the previous Fw. Unlike the Fw setter,
            ' this one does not recompute Hv and Ls.
            mTipoScherm = Value
            Select Case mTipoScherm
                Case 0
                    mFw = 0.02
                Case 1
                    mFw = 0.05
                Case 2
                    mFw = 0.1
            End Select

        End Set
    End Property

    ''' <summary>
    ''' Valore della capacità specifica di ventilazione dell'intercapedine
    ''' </summary>
    Public ReadOnly Property Hv() As Double
        Get
            Return mHV
        End Get
    End Property

    ''' <summary>
    ''' Perimetro esterno dell'elemento, somma dei perimetri dei muri
    ''' </summary>
    ''' <remarks>
    ''' Proprietà di sola lettura del perimetro dell'elemento in contatto con la terra
    ''' </remarks>
    Public ReadOnly Property P() As Double
        Get
            Return mP
        End Get
    End Property

    ''' <summary>
    ''' Proprietà che calcola la profondità (al netto della quota di giacitura del pavimento, cioè della quota minima dell'elemento di terra).
    ''' La profondità viene calcolata come media pesata sulle lunghezze dei singoli elementi che costituiscono il giro perimetrale.
    ''' </summary>
    Public ReadOnly Property Z() As Double
        Get
            Return mZ
        End Get
    End Property

    ''' <summary>
    ''' Proprietà per la emissività del sottobalcone o della soletta su vespaio
    ''' </summary>
    Public Property Eps() As Double
        Get
            Return mEps
        End Get
        Set(ByVal Value As Double)
            mEps = Value
            CalcLs()
        End Set
    End Property

    ''' <summary>
    ''' Proprietà per il fattore di schermatura dal vento
    ''' </summary>
    ''' <remarks>
    ''' Proprietà che caratterizza la tipologia di schermo al contorno del vespaio
    ''' </remarks>
    Public Property Fw() As Double
        Get
            Return mFw
        End Get
        Set(ByVal Value As Double)
            mFw = Value
            CalcLs()
        End Set
    End Property

    Public Sub CalcHV()
        ' Hv = 725*V*P*eps*Fw. For example, V 2 m/s, P 40 m, eps 0.003 and Fw 0.05 give 8.7 W/K. P
        ' is the value left by the last CalcLs.
        mHV = 725 * mVvent * mP * mEps * mFw
    End Sub

    ''' <summary>
    ''' Param. che indica se è un vespaio (=1) o controterra (=0)
    ''' </summary>
    ''' <remarks>
    ''' Proprietà che identifica il tipo di elemento; se la proprietà è valorizzata ad 1 il pavimento è su vespaio.
    ''' Quando la proprietà riporta un valore 0 l'elemento è da considerarsi controterra al piano interrato (ad esempio cantina).
    '''</remarks>
    Public Property Bvesp() As Byte
        Get
            Return mBvesp
        End Get
        Set(ByVal Value As Byte)
            ' Changing the type does not recompute Ls; call CalcLs afterwards.
            mBvesp = Value
        End Set
    End Property

    Public ReadOnly Property Ls() As Double
        Get
            Return mLs
        End Get
    End Property

    Public ReadOnly Property C() As Double
        Get
            Return mC
        End Get
    End Property

    Public Property Bg() As Double
        Get
            Return mBg
        End Get
        Set(ByVal Value As Double)
            mBg = Value
        End Set
    End Property

    Public Overridable Sub CalcLs()
        With Pavimento
            If .U = 0 Then
                ' A floor with no U gets 1/0.21 ≈ 4.76 W/m²K, and this value is written back to
                ' Pavimento. This keeps the equivalent thickness below from dividing by zero. With
                ' this default, Lambda/U is 0.21*Lambda, e.g. 0.42 m for lambda 2.
                .U = 1 / 0.21
            End If
        End With
        Dim Sl1, ul As Double
        'Calcolo del perimetro esterno
        mP = 0
        For i As Integer = 0 To Muri.Count - 1
            mP += Muri(i).P
        Next
        'calcolo larghezza caratteristica
        If mP = 0 Then
            mB = 0
        Else
            ' B = 2*Area/P. For example, 100 m² over 40 m gives 5 m. With no perimeter, B stays 0.
            mB = 2 * Pavimento.Area / mP
        End If
        'Calcolo della profondità e dell'altezza interrata dei muri
        Dim somma As Double = 0
        mZ = 0
        mH = 0
        For i As Integer = 0 To Muri.Count - 1
            ' Thickness, depth and above-ground height are each weighted by the wall's perimeter.
            ' For example, 0.3 m on 30 m and 0.5 m on 10 m give (9+5)/40 = 0.35 m.
            somma = somma + Muri(i).Spess * Muri(i).P
            mZ += Muri(i).Z * Muri(i).P
            mH += Muri(i).H * Muri(i).P
        Next


        'aggiorna il pavimento e calcola il valore delle conduttanze unitarie
        If mP > 0 Then
            somma = somma / mP
            mZ = mZ / mP
            mH = mH / mP
        End If
        ' Equivalent floor thickness is the mean wall thickness plus soil lambda over floor U. For
        ' example, 0.35 + 2/4.76 = 0.77 m.
        Pavimento.D = somma + mTerra.Lambda / Pavimento.U

        ' D + Z/2 is the denominator of both formulas below. When it is zero, Ub is set to 0
        ' instead of dividing by zero.
        If Pavimento.D + 0.5 * mZ = 0 Then
            Pavimento.Ub = 0
        ElseIf Pavimento.D + 0.5 * mZ < mB Then
            ' Thin-floor case, where D + Z/2 < B. For example, lambda 2, B 5, D 0.42, Z 0 give
            ' 4*ln(π*5/0.42 + 1)/(π*5 + 0.42) ≈ 0.90 W/m²K.
            Pavimento.Ub = 2 * mTerra.Lambda * Math.Log(PI * mB / (Pavimento.D + 0.5 * mZ) + 1) / (PI * B + Pavimento.D + 0.5 * mZ)
        Else
            ' Thick-floor case, where D + Z/2 >= B. Here 0.457*B is added to the equivalent
            ' thickness.
            Pavimento.Ub = mTerra.Lambda / (0.457 * mB + Pavimento.D + 0.5 * mZ)

        End If

        'Aggiorna muri perimetrali e calcola le conduttanze unitarie
        For i As Integer = 0 To Muri.Count - 1
            ' Wall area counts both the buried depth Z and the height H above it.
            Muri(i).Area = Muri(i).P * (Muri(i).Z + Muri(i).H)
            ' A U of 0 gives D = 0 instead of a division by zero. Such a wall then gets Ub = 0
            ' just below.
            If Muri(i).U = 0 Then Muri(i).D = 0 Else Muri(i).D = mTerra.Lambda / Muri(i).U

            ' A wall without depth or U has no ground term. This branch also keeps Z/D and the
            ' division by Z finite.
            If Muri(i).Z = 0 Or Muri(i).U = 0 Then
                Muri(i).Ub = 0

            ElseIf Muri(i).D >= Pavimento.D Then

                ' The correction term uses the smaller of the floor and wall equivalent
                ' thicknesses. In VB, 1 / 2 is floating-point division, so it equals 0.5.
                Muri(i).Ub = 2 * mTerra.Lambda * (1 + 1 / 2 * Pavimento.D / (Pavimento.D + Muri(i).Z)) * System.Math.Log(Muri(i).Z / Muri(i).D + 1) / (PI * Muri(i).Z)

            Else

                Muri(i).Ub = 2 * mTerra.Lambda * (1 + 1 / 2 * Muri(i).D / (Muri(i).D + Muri(i).Z)) * System.Math.Log(Muri(i).Z / Muri(i).D + 1) / (PI * Muri(i).Z)

            End If

        Next
        If mBvesp = 1 Then
            'Lunghezza caraterristica del vespaio
            CalcHV()
            sl1 = PavSosp.Area * PavSosp.U
            ' The ground path is the floor slab on the soil plus the ventilation term Hv. The
            ' walls are added in the loop below.
            ul = Pavimento.Area * Pavimento.Ub + mHV
            mC = Pavimento.Area * PavSosp.Chi
            For i As Integer = 0 To Muri.Count - 1
                ' The buried part of each wall (Z*P) uses the ground value Ub. The part above it
                ' (H*P) uses the wall's own U.
                ul += Muri(i).Z * Muri(i).P * Muri(i).Ub + Muri(i).H * Muri(i).P * Muri(i).U
                mC += Muri(i).H * Muri(i).P * Muri(i).Chi
            Next
            If sl1 + ul > 0 Then
                ' The suspended floor and the ground path act in series, so their conductances
                ' combine as product over sum. For example, sl1 = 50 and ul = 30 W/K give 50*30/80
                ' = 18.75 W/K.
                mLs = sl1 * ul / (sl1 + ul)
            Else
                mLs = 0
            End If
        Else
            'controterra
            mLs = Pavimento.Area * Pavimento.Ub
            mC = Pavimento.Area * Pavimento.Chi
            For i As Integer = 0 To Muri.Count - 1
                mLs += Muri(i).Z * Muri(i).P * Muri(i).Ub
                mC += Muri(i).Z * Muri(i).P * Muri(i).Chi
            Next

        End If
        ' Hg is refreshed at the end, so every setter that calls CalcLs also updates Hg.
        CalcHg()

    End Sub

    ''' <summary>
    ''' Computes the reference value for bAnno. It reuses Ub, P and Z as left by the last CalcLs, so
    ''' CalcLs must run first. Thermal bridges are not included. Urif column 2 applies to the floor
    ''' and column 1 to the walls.
    ''' </summary>
    Public Sub CalcLsRif(ByVal bAnno As Byte)

        Dim sl1 As Double
        Dim ul As Double

        If mBvesp = 1 Then
            CalcHV()
            sl1 = PavSosp.Area * ZenvozoRif.Urif(bAnno, 2)
            ul = Pavimento.Area * Pavimento.Ub + mHV

            For i As Integer = 0 To Muri.Count - 1
                ul += Muri(i).Z * Muri(i).P * Muri(i).Ub + Muri(i).H * Muri(i).P * Muri(i).U
            Next
            If sl1 + ul > 0 Then
                mHgRif = sl1 * ul / (sl1 + ul)
            Else
                mHgRif = 0
            End If

        Else
            ' On ground, Urif is applied directly to the floor area and to the buried wall area
            ' Z*P, without the Ub formulas.
            mHgRif = Pavimento.Area * ZenvozoRif.Urif(bAnno, 2) + Z() * mP * ZenvozoRif.Urif(bAnno, 1)
        End If

    End Sub

    ''' <summary>
    ''' Same as CalcLsRif, with the reference index fixed at 1. The result goes to HgClass.
    ''' </summary>
    Public Sub CalcLsClass()

        Dim sl1 As Double
        Dim ul As Double

        If mBvesp = 1 Then
            CalcHV()
            sl1 = PavSosp.Area * ZenvozoRif.Urif(1, 2)
            ul = Pavimento.Area * Pavimento.Ub + mHV

            For i As Integer = 0 To Muri.Count - 1
                ul += Muri(i).Z * Muri(i).P * Muri(i).Ub + Muri(i).H * Muri(i).P * Muri(i).U
            Next
            If sl1 + ul > 0 Then
                mHgClass = sl1 * ul / (sl1 + ul)
            Else
                mHgClass = 0
            End If
        Else
            mHgClass = Pavimento.Area * ZenvozoRif.Urif(1, 2) + Z() * mP * ZenvozoRif.Urif(1, 1)
        End If

    End Sub

    Public Sub CalcHg()
        ' Hg is Ls plus length times psi for each joint. For example, Ls 18.75 W/K with 10 m at
        ' 0.2 W/mK gives 20.75 W/K.
        mHg = mLs
        For Each g As it.zenvozo.base.ClsGiunto In ponti
            mHg += g.LunghTot * g.Psi
        Next
    End Sub

    Public ReadOnly Property Hg() As Double
        Get
            Return mHg
        End Get
    End Property

    Public ReadOnly Property HgRif() As Double
        Get
            Return mHgRif
        End Get
    End Property

    Public ReadOnly Property HgClass() As Double
        Get
            Return mHgClass
        End Get
    End Property

    Public ReadOnly Property B() As Double
        Get
            Return mB
        End Get
    End Property

    ''' <summary>
    ''' Trasmittanza dell'elemento: del pavimento sospeso se su vespaio, altrimenti del muro (orient &gt; 0) o del pavimento
    ''' </summary>
    Default Public ReadOnly Property U(ByVal orient As Integer) As Double
        Get
            If mBvesp = 1 Then
                ' On a crawl space, Ls spread over the suspended floor area gives an equivalent U.
                ' With no area, the result is 0.
                If PavSosp.Area = 0 Then
                    Return 0
                Else
                    Return mLs / PavSosp.Area
                End If
            ElseIf orient > 0 Then
                ' Only the first wall is returned, whatever the orientation. The constructor and
                ' every Apri leave at least one wall in Muri.
                Return Muri(0).Ub
            Else
                Return Pavimento.Ub
            End If
        End Get
    End Property

    Public Sub New(ByVal bVsp As Byte)
        mBvesp = bVsp
        mTerra.cat = "TRN"
        mTerra.Descr = "Terreno"
        ' Set directly, not through TipoTerr. Lambda is 2 while TipoTerr reads 1 until TipoTerr is
        ' assigned through the property.
        mTerra.Lambda = 2
        mTerra.Mu = 50
        mTerra.Colore = ZenvozoGraf.Colore("TRN")


        mLs = 0
        If mBvesp = 1 Then
            ' The Bg default depends only on the type given here. Later changes to Bvesp do not
            ' update it, and no calculation in this class reads it.
            mBg = 0.8
        Else
            mBg = 0.45
        End If
        mTipoTerr = 1
        Muri.Add(New ClsElemTerra)
    End Sub
    ''' <summary>
    ''' Apre da database SQLite un record della tabella terra che definisce un oggetto di tipo terra 
    ''' </summary>
    ''' <remarks>Questo metodo carica dal database SQLite i record della tabella terra che può avere due tipi di dati.
    ''' Il metodo prima tenta l'apertura con la struttura attuale del database (tabelle terra e terraElem).
    ''' Se la query genera un errore allora applica l'algoritmo della vecchia struttura
    ''' </remarks>
    Public Overridable Sub Apri(ByRef cnn As SQLiteConnection, ByVal ID As Integer, ByVal IDterr As Integer)
        Dim cmd As New SQLiteCommand("", cnn)
        ' The first query expects the layout with IDterr. If it fails, the older layout is read
        ' instead, where tipo selects the rows and every element is a row of terra.
        cmd.CommandText = "SELECT * FROM terra WHERE ID=" & ID & " AND IDterr=" & IDterr
        Dim ler As Byte = 0
        Dim m_dr As SQLiteDataReader
        Try
            m_dr = cmd.ExecuteReader()
        Catch ex As Exception
            ler = 1
            cmd.CommandText = "SELECT * FROM terra WHERE ID=" & ID & " AND tipo =" & IDterr & " ORDER BY tipoPar"
            Try
                m_dr = cmd.ExecuteReader()
            Catch
                ' If neither layout can be read, the object is left unchanged: walls are not
                ' cleared and nothing is recomputed.
                Exit Sub
            End Try
        End Try

        Muri.Clear()
        If ler = 0 Then
            ' Only the first matching terra row is used. When bVesp is not 1, the crawl-space
            ' fields are not read and keep their current values.
            If m_dr.HasRows Then
                m_dr.Read()      'read record
                descr = m_dr.Item("descr").ToString
                mBvesp = m_dr.Item("bVesp")
                mTipoTerr = m_dr.Item("tipoTerr")
                mTerra.Lambda = m_dr.Item("lambda")
                If mBvesp = 1 Then
                    mTipoScherm = m_dr.Item("tipoScherm")
                    mFw = m_dr.Item("Fw")
                    mVvent = m_dr.Item("V")
                    mEps = m_dr.Item("eps")
                End If
                m_dr.Close()
                If IDterr > 0 Then
                    cmd.CommandText = "SELECT * FROM terraElem WHERE ID=" & ID & " AND IDterr=" & IDterr & " ORDER BY tipoPar"
                Else
                    cmd.CommandText = "SELECT * FROM terraElem WHERE ID=" & ID & " ORDER BY tipoPar"
                End If

                m_dr = cmd.ExecuteReader()
                While m_dr.Read
                    Dim elem As New ClsElemTerra
                    ' tipoPar -1 is the suspended floor and 0 the floor. Any other value is a
                    ' wall, appended in tipoPar order, matching the numbers Salva writes.
                    Select Case m_dr.Item("tipoPar")
                        Case -1
                            elem = PavSosp
                        Case 0
                            elem = Pavimento
                        Case Else
                            Muri.Add(elem)
                    End Select
                    elem.Apri(cnn, ID, IDterr, m_dr.Item("tipoPar"))
                End While
            End If
        Else
            Dim DimX As Double
            Dim Z As Double
            ' Any error stops reading. Data read so far is kept, and CalcLs still runs.
            Try
                While m_dr.Read
                    Dim elem As New ClsElemTerra
                    ' Old numbering: 1 floor, 2 wall, 3 suspended floor. Rows with other values
                    ' fill a throwaway element but can still set the fields below.
                    Select Case m_dr.Item("tipoPar")
                        Case 1
                            elem = Pavimento
                        Case 2
                            Muri.Add(elem)
                        Case 3
                            elem = PavSosp
                    End Select
                    elem.Descr = m_dr.Item("descr").ToString
                    elem.Spess = m_dr.Item("spess")
                    elem.Chi = m_dr.Item("chi")
                    elem.U = m_dr.Item("U")
                    elem.Area = m_dr.Item("area")
                    Try
                        elem.P = m_dr.Item("P")
                        elem.Z = m_dr.Item("Z")
                        elem.H = m_dr.Item("H")
                    Catch
                        ' Rows written before P, Z and H existed hold a single length in lungh.
                        ' The floor's lungh becomes the first wall's P, the suspended floor's
                        ' becomes its H, and a wall's becomes its Z.
                        Select Case m_dr.Item("tipoPar")
                            Case 1
                                Z = m_dr.Item("lungh")
                            Case 2
                                elem.Z = m_dr.Item("lungh")
                            Case 3
                                DimX = m_dr.Item("lungh")
                        End Select
                    End Try
                    Try
                        elem.Alpha = m_dr.Item("Alpha")
                    Catch ex As Exception
                        ' Used when the Alpha column is missing; 0.6 matches the terraElem
                        ' default.
                        elem.Alpha = 0.6
                    End Try

                    If m_dr.Item("tipoPar") = 1 Then
                        mTipoTerr = m_dr.Item("tipoTerr")
                        mTerra.Lambda = m_dr.Item("lambda")
                    End If
                    If m_dr.Item("tipoPar") = 3 Then
                        ' In the old layout, the suspended-floor row carries the screen type in
                        ' tipoTerr and Fw in lambda.
                        mTipoScherm = m_dr.Item("tipoTerr")
                        mFw = m_dr.Item("lambda")
                        mVvent = m_dr.Item("V")
                        mEps = m_dr.Item("eps")
                    End If

                    Try
                        mBvesp = m_dr.Item("bVesp")
                    Catch ex As Exception
                        mBvesp = m_dr.Item("tipo")
                    End Try

                End While
                m_dr.Close()
                ' Applied after the loop because the floor row is read before any wall exists.
                ' With no wall row, Muri(0) raises, the Catch ends the load, and the empty wall
                ' added below is used instead.
                If Z > 0 Then
                    Muri(0).P = Z
                End If
                If DimX > 0 Then
                    Muri(0).H = DimX
                End If
            Catch ex As Exception

            End Try
        End If
        If Muri.Count = 0 Then Muri.Add(New ClsElemTerra)
        CalcLs()
    End Sub
    Public Overridable Sub Apri(ByRef DR As System.Data.OleDb.OleDbDataReader, ByRef cnn As System.Data.OleDb.OleDbConnection, ByVal ID As Integer, ByVal IDterr As Integer)

        ' DR must already be on the terra row. Muri is not cleared here, so walls are appended to
        ' those already present.
        descr = DR.Item("descr").ToString
        mBvesp = DR.Item("bVesp")
        mTipoTerr = DR.Item("tipoTerr")
        mTerra.Lambda = DR.Item("lambda")
        If mBvesp = 1 Then
            mTipoScherm = DR.Item("tipoScherm")
            mFw = DR.Item("Fw")
            mVvent = DR.Item("V")
            mEps = DR.Item("eps")
        End If
        'apre e carica gli elementi che costituiscono la parete
        Dim comm As New System.Data.OleDb.OleDbCommand("", cnn)
        If IDterr > 0 Then
            comm.CommandText = "SELECT * FROM terraElem WHERE ID=" & ID & " AND IDterr=" & IDterr & " ORDER BY tipoPar"
        Else
            comm.CommandText = "SELECT * FROM terraElem WHERE ID=" & ID & " ORDER BY tipoPar"
        End If

        Dim m_dr As System.Data.OleDb.OleDbDataReader = comm.ExecuteReader()
        While m_dr.Read
            Dim elem As New ClsElemTerra
            Select Case m_dr.Item("tipoPar")
                Case -1
                    elem = PavSosp
                Case 0
                    elem = Pavimento
                Case Else
                    Muri.Add(elem)
            End Select
            elem.Apri(cnn, ID, IDterr, m_dr.Item("tipoPar"))
        End While
        m_dr.Close()
        If Muri.Count = 0 Then Muri.Add(New ClsElemTerra)

        CalcLs()
        comm.Dispose()
    End Sub
    Public Overridable Sub Apri(ByRef cnn As System.Data.OleDb.OleDbConnection, ByVal ID As Integer, ByVal IDterr As Integer)
        Dim cmd As New System.Data.OleDb.OleDbCommand("", cnn)
        ' Same logic as the SQLite overload.
        cmd.CommandText = "SELECT * FROM terra WHERE ID=" & ID & " AND IDterr=" & IDterr
        Dim ler As Byte = 0
        Dim m_dr As System.Data.OleDb.OleDbDataReader
        Try
            m_dr = cmd.ExecuteReader()
        Catch ex As Exception
            ler = 1
            cmd.CommandText = "SELECT * FROM terra WHERE ID=" & ID & " AND tipo =" & IDterr & " ORDER BY tipoPar"
            Try
                m_dr = cmd.ExecuteReader()
            Catch
                Exit Sub
            End Try
        End Try
        Muri.Clear()
        If ler = 0 Then
            If m_dr.HasRows Then
                m_dr.Read()      'read record
                descr = m_dr.Item("descr").ToString
                mBvesp = m_dr.Item("bVesp")
                mTipoTerr = m_dr.Item("tipoTerr")
                mTerra.Lambda = m_dr.Item("lambda")
                If mBvesp = 1 Then
                    mTipoScherm = m_dr.Item("tipoScherm")
                    mFw = m_dr.Item("Fw")
                    mVvent = m_dr.Item("V")
                    mEps = m_dr.Item("eps")
                End If
                m_dr.Close()
                If IDterr > 0 Then
                    cmd.CommandText = "SELECT * FROM terraElem WHERE ID=" & ID & " AND IDterr=" & IDterr & " ORDER BY tipoPar"
                Else
                    cmd.CommandText = "SELECT * FROM terraElem WHERE ID=" & ID & " ORDER BY tipoPar"
                End If
                'apre e carica gli elementi che costituiscono la parete
                m_dr = cmd.ExecuteReader()
                While m_dr.Read
                    Dim elem As New ClsElemTerra
                    Select Case m_dr.Item("tipoPar")
                        Case -1
                            elem = PavSosp
                        Case 0
                            elem = Pavimento
                        Case Else
                            Muri.Add(elem)
                    End Select
                    elem.Apri(cnn, ID, IDterr, m_dr.Item("tipoPar"))
                End While
            End If
        Else
            Dim Z As Double
            Dim DimX As Double

            Try
                While m_dr.Read
                    Dim elem As New ClsElemTerra
                    Select Case m_dr.Item("tipoPar")
                        Case 1
                            elem = Pavimento
                        Case 2
                            Muri.Add(elem)
                        Case 3
                            elem = PavSosp
                    End Select
                    elem.Descr = m_dr.Item("descr").ToString
                    elem.Spess = m_dr.Item("spess")
                    elem.Chi = m_dr.Item("chi")
                    elem.U = m_dr.Item("U")
                    elem.Area = m_dr.Item("area")
                    Try
                        elem.P = m_dr.Item("P")
                        elem.Z = m_dr.Item("Z")
                        elem.H = m_dr.Item("H")
                    Catch
                        Select Case m_dr.Item("tipoPar")
                            Case 1
                                Z = m_dr.Item("lungh")
                            Case 2
                                elem.Z = m_dr.Item("lungh")
                            Case 3
                                DimX = m_dr.Item("lungh")
                        End Select
                    End Try
                    Try
                        elem.Alpha = m_dr.Item("Alpha")
                    Catch ex As Exception
                        elem.Alpha = 0.6
                    End Try
                    If m_dr.Item("tipoPar") = 1 Then
                        mTipoTerr = m_dr.Item("tipoTerr")
                        mTerra.Lambda = m_dr.Item("lambda")
                    End If
                    If m_dr.Item("tipoPar") = 3 Then
                        mTipoScherm = m_dr.Item("tipoTerr")
                        mFw = m_dr.Item("lambda")
                        mVvent = m_dr.Item("V")
                        mEps = m_dr.Item("eps")
                    End If
                    Try
                        mBvesp = m_dr.Item("bVesp")
                    Catch ex As Exception
                        mBvesp = m_dr.Item("tipo")
                    End Try
                End While
                m_dr.Close()
                If Z > 0 Then
                    Muri(0).P = Z
                End If
                If DimX > 0 Then
                    Muri(0).H = DimX
                End If
            Catch ex As Exception

            End Try
        End If
        If Muri.Count = 0 Then Muri.Add(New ClsElemTerra)
        CalcLs()
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Salva un record del tipo terra in database SQLITE
    ''' </summary>
    ''' <remarks>Aggiunge alla tabella terra un record che definisce un oggetto di tipo terra. 
    ''' Inoltre crea i record appropriati anche per gli elementi che lo costituiscono.</remarks>
    Public Sub Salva(ByRef cnn As SQLiteConnection, ByVal ID As Integer, Optional ByVal IDterr As Integer = 0)
        Dim cmd As New SQLiteCommand(cnn)
        ' With IDterr 0, the old record is matched by bVesp instead of IDterr.
        If IDterr = 0 Then
            cmd.CommandText = "DELETE FROM terra WHERE ID=" & ID & " AND bVesp=" & mBvesp
        Else
            cmd.CommandText = "DELETE FROM terra WHERE ID=" & ID & " AND IDterr =" & IDterr
        End If
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            ' A failing DELETE is taken to mean a missing table, so both tables are created.
            CreaTabella(cnn)
        End Try

        Try
            ' Numbers go through ToString, which follows the current culture, and then VirgPunto.
            ' Only descr is a parameter, and null is saved as empty text. A failed insert raises
            ' its error, so nothing more is saved against a missing record.
            cmd.CommandText = "INSERT INTO terra (ID,IDterr,bVesp,descr,tipoTerr,lambda) VALUES (" & ID & "," & IDterr & "," & mBvesp & ",@descr," & mTipoTerr & "," & ZenvozoUtil.VirgPunto(mTerra.Lambda.ToString) & ")"
            cmd.Parameters.AddWithValue("@descr", If(descr, ""))
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        End Try
        cmd.Parameters.Clear()
        If mBvesp = 1 Then
            Try
                cmd.CommandText = "UPDATE terra Set V=" & ZenvozoUtil.VirgPunto(mVvent.ToString) & ", eps=" & ZenvozoUtil.VirgPunto(mEps.ToString) & " WHERE ID=" & ID & " And IDterr=" & IDterr
                cmd.ExecuteNonQuery()
            Catch ex As Exception

            End Try

            Try
                cmd.CommandText = "UPDATE terra SET tipoScherm=" & mTipoScherm & ", Fw=" & ZenvozoUtil.VirgPunto(mFw.ToString) & " WHERE  ID=" & ID & " AND IDterr=" & IDterr
                cmd.ExecuteNonQuery()
            Catch
                ' For tables that lack tipoScherm and Fw, the columns are added and every row is
                ' set to 0. The update is then retried.
                cmd.CommandText = "ALTER TABLE terra ADD tipoScherm TINYINT DEFAULT 0"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "ALTER TABLE terra ADD Fw DOUBLE DEFAULT 0"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "UPDATE terra SET tipoScherm=0, Fw=0"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "UPDATE terra SET tipoScherm=" & mTipoScherm & ", Fw=" & ZenvozoUtil.VirgPunto(mFw.ToString) & " WHERE  ID=" & ID & " AND IDterr=" & IDterr
                cmd.ExecuteNonQuery()
            End Try
        End If
        ' The floor is saved as tipoPar 0 and the walls as 1..n in list order. The suspended floor
        ' is saved as -1, only on a crawl space. Apri reads these same numbers.
        Pavimento.Salva(cnn, ID, IDterr, 0)
        For i As Integer = 1 To Muri.Count
            Muri(i - 1).Salva(cnn, ID, IDterr, i)
        Next
        If mBvesp = 1 Then PavSosp.Salva(cnn, ID, IDterr, -1)
    End Sub
    ''' <summary>
    ''' Salva un record del tipo terra in database ACCESS
    ''' </summary>
    ''' <remarks>Aggiunge alla tabella terra un record che definisce un oggetto di tipo terra. 
    ''' Inoltre crea i record appropriati anche per gli elementi che lo costituiscono.</remarks>
    Public Sub Salva(ByRef cnn As System.Data.OleDb.OleDbConnection, ByVal ID As Integer, Optional ByVal IDterr As Integer = 0)
        Dim cmd As New System.Data.OleDb.OleDbCommand("", cnn)
        If IDterr = 0 Then
            cmd.CommandText = "DELETE FROM terra WHERE ID=" & ID & " AND bVesp=" & mBvesp
        Else
            cmd.CommandText = "DELETE FROM terra WHERE ID=" & ID & " AND IDterr =" & IDterr
        End If
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            CreaTabella(cnn)
        End Try
        Try
            ' OleDb binds ? placeholders by position, so the parameter name is not matched.
            cmd.CommandText = "INSERT INTO terra (ID,IDterr,bVesp,descr,tipoTerr,lambda) VALUES (" & ID & "," & IDterr & "," & mBvesp & ",?," & mTipoTerr & "," & ZenvozoUtil.VirgPunto(mTerra.Lambda.ToString) & ")"
            cmd.Parameters.AddWithValue("@descr", If(descr, ""))
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        End Try
        cmd.Parameters.Clear()
        If mBvesp = 1 Then
            cmd.CommandText = "UPDATE terra Set V=" & ZenvozoUtil.VirgPunto(mVvent.ToString) & ", eps=" & ZenvozoUtil.VirgPunto(mEps.ToString) & " WHERE ID=" & ID & " And IDterr=" & IDterr
            cmd.ExecuteNonQuery()
            Try
                cmd.CommandText = "UPDATE terra SET tipoScherm=" & mTipoScherm & ", Fw=" & ZenvozoUtil.VirgPunto(mFw.ToString) & " WHERE  ID=" & ID & " AND IDterr=" & IDterr
                cmd.ExecuteNonQuery()
            Catch
                cmd.CommandText = "ALTER TABLE terra ADD tipoScherm TINYINT DEFAULT 0"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "ALTER TABLE terra ADD Fw DOUBLE DEFAULT 0"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "UPDATE terra SET tipoScherm=0, Fw=0"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "UPDATE terra SET tipoScherm=" & mTipoScherm & ", Fw=" & ZenvozoUtil.VirgPunto(mFw.ToString) & " WHERE  ID=" & ID & " AND IDterr=" & IDterr
                cmd.ExecuteNonQuery()
            End Try

        End If
        Pavimento.Salva(cnn, ID, IDterr, 0)
        For i As Integer = 1 To Muri.Count
            Muri(i - 1).Salva(cnn, ID, IDterr, i)
        Next
        If mBvesp = 1 Then PavSosp.Salva(cnn, ID, IDterr, -1)

    End Sub

    Protected Sub CreaTabella(ByRef cnn As SQLiteConnection)
        Dim str As String = "CREATE TABLE terra (
        ID INTEGER DEFAULT 0,
        IDterr INTEGER DEFAULT 0,
        bVesp TINYINT DEFAULT 0,
        descr TEXT,
        tipoTerr	TINYINT DEFAULT 0,
        lambda DOUBLE DEFAULT 0,
        V DOUBLE DEFAULT 0,
        eps DOUBLE DEFAULT 0,
        tipoScherm TINYINT Default 0,
        Fw DOUBLE Default 0)"
        Dim cmd As New SQLiteCommand(str, cnn)
        ' Each CREATE is tried on its own, so terraElem is still created when terra already
        ' exists.
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        str = "CREATE TABLE terraElem (
        ID Integer Default 0,
        IDterr Integer Default 0,
        tipoPar Integer Default 0,
        descr TEXT,
        spess Double Default 0,
        chi Double Default 0,
        U Double Default 0,
        area Double Default 0,
        P Double Default 0,
        Z Double Default 0,
        H Double Default 0,
        Alpha Double Default 0.6)"
        cmd.CommandText = str
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub
    Protected Sub CreaTabella(ByRef cnn As System.Data.OleDb.OleDbConnection)
        Dim str As String = "CREATE TABLE terra (
        ID INTEGER DEFAULT 0,
        IDterr INTEGER DEFAULT 0,
        Bvesp TINYINT DEFAULT 0,
        descr TEXT,
        TipoTerr    TINYINT DEFAULT 0,
        lambda DOUBLE DEFAULT 0,
        V Double Default 0,
        Eps DOUBLE DEFAULT 0,
        TipoScherm TINYINT Default 0,
        Fw DOUBLE Default 0)"
        Dim cmd As New System.Data.OleDb.OleDbCommand(str, cnn)
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        str = "CREATE TABLE terraElem (
        ID Integer Default 0,
        IDterr Integer Default 0,
        tipoPar Integer Default 0,
        descr Text,
        spess Double Default 0,
        chi Double Default 0,
        U Double Default 0,
        area Double Default 0,
        P Double Default 0,
        Z Double Default 0,
        H Double Default 0,
        Alpha Double Default 0.6)"
        cmd.CommandText = str
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub
End Class
