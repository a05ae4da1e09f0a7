' Models a two-dimensional thermal bridge: four walls (lower, upper, right, left) meet at a node,
' and a finite-element grid object, elFin, solves the heat flow through them. Subclasses supply
' the geometry, materials, grid sizing and surface resistances through the MustOverride members.
' Calcola drives the solve by calling CalcPonte repeatedly (CalcDelta, Ridim, DefDeltaElFin,
' DefLambda, elFin.Calcola, VerifTempSup), refining the grid until the total flux settles. Most
' result properties read straight from elFin, so they carry solved values only after Calcola.
' MergePar aligns the layer boundaries of two walls, and Clone rebuilds the matching subclass from
' the category code.
Imports it.zenvozo.base

Public MustInherit Class ClsPonte
    'Classe base astratta (non può essere istanziata)

    Public TMaxScala As Double 'Temperatura massima visualizzata in funzione del colore
    Public TMinScala As Double 'Temperatura minima visualizzata in funzione del colore
    Public FMax As Double 'Flusso massimo visualizzato in funzione del colore
    Public FMin As Double 'Flusso minimo visualizzato in funzione del colore
    Public UMax As Double 'Trasmittanza termica massima
    Public UMin As Double 'Trasmittanza termica minima
    Public TSupMax As Double 'Temperatura superficiale massima
    Public TSupMin As Double 'Temperatura superficiale minima
    Public defTMax As Double 'Impostazione dei valori massimi
    Public defTmin As Double 'Impostazione dei valori minimi
    Public defFmax As Double 'Impostazione dei valori massimi

    ''' <summary>
    ''' Integer type code, passed unchanged to the subclass constructor in Clone.
    ''' </summary>
    Protected mTipo As Integer
    Protected mCat As String 'Categoria "SN"= solaio controterra o contro intradosso nodo
    Public descr As String
    Protected mParInf As New ClsPareteIris
    Protected mParSup As New ClsPareteIris
    Protected mSolDx As New ClsPareteIris
    Protected mSolSx As New ClsPareteIris
    Public nodo As New ClsNodo
    Public cli As New ClsClimaPonte
    ''' <summary>
    ''' Grid solver that every result property reads from. Except for PsiInt, PsiEst and L2d, which
    ''' catch exceptions, those properties fail while it is unset.
    ''' </summary>
    Protected elFin As ClsElFin2D
    ''' <summary>
    ''' Integer that CalcDelta spreads over each wall's full thickness. Calcola resets it to 7 and
    ''' multiplies it by the square root of two on every pass.
    ''' </summary>
    Protected mNfix As Integer 'Precisione di calcolo che aumenta con il numero di elementi
    'dei quali la ponte è costituita per rappresentare i diversi
    'fenomeni descritti: combinazione di conduzione nei materiali, geometria 
    'e strati d'aria riflettenti o a differente velocità.
    Public risIter As New ObjectModel.Collection(Of Double())
    ''' <summary>
    ''' Starts at 1. VerifTempSup sets it to 0 and back to 1 when the minimum internal surface
    ''' temperature reaches the condensation threshold. mBmuffa works the same way with the mould
    ''' threshold.
    ''' </summary>
    Protected mBcond As Byte = 1
    Protected mBmuffa As Byte = 1
    Protected mSpessNodo As Double
    Protected mSpessX() As Double
    Protected mSpessY() As Double
    Protected mSpessParInf As Double
    Protected mSpessParSup As Double
    Protected mSpessSolDx As Double
    Protected mSpessSolSx As Double
    ''' <summary>
    ''' Fallback values returned by the PsiInt and PsiEst getters; they are written only through the
    ''' setters.
    ''' </summary>
    Protected mPsiInt, mPsiEst As Double
    ''' <summary>
    ''' Assigned only in CalcPonte, and only for category "SN", as L2d divided by the node
    ''' thickness.
    ''' </summary>
    Protected mUm As Double 'Trasmittanza lineica ('INFERIORE')
    Protected mRm As Double 'Resistenza lineica
    Protected MustOverride Sub Ridim()
    Protected MustOverride Sub DefLambda()
    Public MustOverride Function DimPonte() As Double()
    Public MustOverride Sub DivStrato(ByVal indOrizz As Integer, ByVal indVert As Integer)
    Public MustOverride Sub ElimStrato(ByVal indOrizz As Integer, ByVal indVert As Integer)
    Public MustOverride Function Best(ByVal bStrutt As Byte, ByVal bDir As Integer, ByVal index As Integer) As Boolean
    Protected MustOverride Sub DefDeltaElFin()
    Public MustOverride Sub CalcSpess()
    Protected MustOverride Function GetMat(ByVal indX As Integer, ByVal indY As Integer) As it.zenvozo.base.ClsMateriale
    Protected MustOverride Sub SetMat(ByVal indX As Integer, ByVal indY As Integer, ByRef mtr As it.zenvozo.base.ClsMateriale)
    Public MustOverride Sub DefRs(ByVal Index As Integer)
    ''' <summary>
    ''' Collects every cumulative layer boundary of both walls into one sorted list, sp, then has
    ''' DividiPar cut each wall at those positions so both walls share the same layer boundaries.
    ''' Example: p1 layers 0.1 and 0.2, p2 layers 0.15 and 0.15. Then sp = {0, 0.1, 0.15, 0.3}, and
    ''' each wall ends with layers 0.1, 0.05 and 0.15.
    ''' </summary>
    Public Sub MergePar(ByRef p1 As ClsPareteIris, ByRef p2 As ClsPareteIris)
        'Questa routine unisce le due pareti, utile ad esempio,
        'per le movimentazioni

        Dim ap, bp As Double 'Spessori cumulativi delle parete 1 e 2
        Dim i1, i2 As Integer 'indici degli strati
        p1.CalcTot()
        p2.CalcTot()

        ' Sized with one slot per layer of both walls plus the zero start, which covers the case
        ' where no boundaries coincide; it is trimmed to the used length afterwards.
        Dim sp(p1.materiali.Count + p2.materiali.Count) As Double 'Spessori che riscontriamo
        'nell'osservazione della parete
        sp(0) = 0.0#

        ap = p1.materiali(0).Spess
        bp = p2.materiali(0).Spess
        Dim i As Integer = 0
        'Definisco le linee caratteristiche a partire dalle quali dividerò i materiali,
        'con l'obiettivo di ottenere pareti fra loro congruenti
        Do Until ap > p1.Spess And bp > p2.Spess
            i += 1

            ' A boundary shared by both walls is stored once, and both walls move on to their next
            ' layer.
            If ap = bp Then
                'Spessore coincidente
                sp(i) = ap
                i1 += 1

                If i1 < p1.materiali.Count Then
                    ap += p1.materiali(i1).Spess
                Else
                    ap += 1.0#
                End If
                i2 += 1

                If i2 < p2.materiali.Count Then
                    bp += p2.materiali(i2).Spess
                Else
                    bp += 1.0#
                End If
            Else
                If ap < bp Then
                    'Spessore minore per parete 1
                    sp(i) = ap
                    i1 += 1
                    If i1 < p1.materiali.Count Then
                        ap += p1.materiali(i1).Spess
                    Else
                        ap += 1.0#
                    End If
                Else
                    'Spessore minore per parete 2
                    sp(i) = bp
                    i2 += 1
                    If i2 < p2.materiali.Count Then
                        bp += p2.materiali(i2).Spess
                    Else
                        bp += 1.0#
                    End If

                End If
            End If
        Loop
        ReDim Preserve sp(i)

        DividiPar(sp, p1)
        DividiPar(sp, p2)
    End Sub
    ''' <summary>
    ''' Walks the layers of p, with ap as the start and ag as the end of the current layer. For each
    ''' sp boundary lying inside that layer beyond the 1e-8 tolerance, it keeps the part up to the
    ''' boundary in the layer and inserts a clone holding the rest right after it. Example: layers
    ''' 0.15 and 0.15 with sp {0, 0.1, 0.15, 0.3} give 0.1, 0.05 and 0.15.
    ''' </summary>
    Private Sub DividiPar(ByRef sp() As Double, ByRef p As ClsPareteIris)
        Dim i1 As Integer = 0
        Dim i2 As Integer = 1
        Dim ag As Double = p.materiali(0).Spess
        Dim ap As Double = 0.0
        Dim delta As Double = 0.00000001

        While ag <= p.Spess
            ' Consumes every boundary lying before the current layer's end. Each split leaves ag
            ' unchanged, because the inserted remainder ends where the original layer ended.
            Do Until ag <= sp(i2) + delta
                If sp(i2) > ap + delta Then
                    Dim nm As ClsMateriale = p.materiali(i1).Clone
                    nm.Spess = ag - sp(i2)
                    p.materiali(i1).Spess = sp(i2) - ap
                    ap += p.materiali(i1).Spess
                    i1 += 1
                    p.materiali.Insert(i1, nm)
                End If
                i2 += 1
            Loop
            ' Skips the boundary that coincides with this layer's end before moving on to the next
            ' layer.
            i2 += 1
            ap = ag
            i1 += 1
            If i1 = p.materiali.Count Then Exit While
            ag += p.materiali(i1).Spess
        End While
        ' After splitting, each layer covers exactly one sp interval, so i1 equals the index of
        ' the last boundary this wall reaches. Any further intervals, which come from the thicker
        ' wall, are filled with new default materials so both walls reach the same total
        ' thickness.
        While i1 < sp.GetLength(0) - 1
            If sp(i1 + 1) - sp(i1) > 0.0 Then
                Dim nm As New ClsMateriale
                nm.Spess = sp(i1 + 1) - sp(i1)
                p.materiali.Add(nm)
            End If
            i1 += 1
        End While
    End Sub

    ''' <summary>
    ''' Sums only layers with a positive Lambda; a layer whose Lambda is zero or negative is left
    ''' out whatever its thickness.
    ''' </summary>
    Protected Function SpessMat(ByRef par As ClsPareteIris) As Double
        'Indica lo spessore effettivo di materiale all'interno della parete senza conteggiare
        'residui d'aria inferiori a 1 cm
        Dim s As Double = 0.0#
        For Each m As ClsMateriale In par.materiali
            If m.Lambda > 0.0# Then s += m.Spess
        Next

        Return s
    End Function

    ''' <summary>
    ''' Default property: indexing the bridge itself, as p(i), returns elFin's default indexed
    ''' value. It is the x counterpart of SpessEfY, which reads elFin.SpessY.
    ''' </summary>
    Default Public ReadOnly Property SpessEfX(ByVal Index As Integer) As Double
        Get
            Return elFin(Index)
        End Get
    End Property
    Public ReadOnly Property SpessEfY(ByVal Index As Integer) As Double
        Get
            Return elFin.SpessY(Index)
        End Get
    End Property
    Public ReadOnly Property SpessX(ByVal Index As Integer) As Double
        Get
            Return mSpessX(Index)
        End Get
    End Property
    Public ReadOnly Property SpessY(ByVal Index As Integer) As Double
        Get
            Return mSpessY(Index)
        End Get
    End Property

    Public ReadOnly Property FlussoInt() As Double
        Get
            Return elFin.FlInt1.Flusso + elFin.FlInt2.Flusso
        End Get
    End Property

    Public ReadOnly Property FlussoEst() As Double
        Get
            Return elFin.FlEst1.Flusso + elFin.FlEst2.Flusso
        End Get
    End Property

    ''' <summary>
    ''' Returns the solved sum of the two internal parts. If that sum is exactly zero, or reading
    ''' elFin throws, it returns the value last assigned through the setter instead.
    ''' </summary>
    Public Property PsiInt() As Double
        Get
            Try
                If elFin.FlInt1.Psi + elFin.FlInt2.Psi = 0.0 Then
                    Return mPsiInt
                Else
                    Return elFin.FlInt1.Psi + elFin.FlInt2.Psi
                End If
            Catch ex As Exception
                Return mPsiInt
            End Try
        End Get
        Set(value As Double)
            mPsiInt = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike PsiInt, a solved sum of zero is returned as is; the stored value is used only when
    ''' reading elFin throws.
    ''' </summary>
    Public Property PsiEst() As Double
        Get
            Try
                Return elFin.FlEst1.Psi + elFin.FlEst2.Psi
            Catch ex As Exception
                Return mPsiEst
            End Try
        End Get
        Set(value As Double)
            mPsiEst = value
        End Set
    End Property

    Public ReadOnly Property L2d() As Double
        'Lunghezza del perimetro interno
        Get
            Try
                Return elFin.FlInt1.L2d + elFin.FlInt2.L2d
            Catch ex As Exception
                Return 0.0#
            End Try
        End Get
    End Property
    Public ReadOnly Property FlInt1() As ClsFlusso
        Get
            Return elFin.FlInt1
        End Get
    End Property

    Public ReadOnly Property FlInt2() As ClsFlusso
        Get
            Return elFin.FlInt2
        End Get
    End Property

    Public ReadOnly Property FlEst1() As ClsFlusso
        Get
            Return elFin.FlEst1
        End Get
    End Property

    Public ReadOnly Property FlEst2() As ClsFlusso
        Get
            Return elFin.FlEst2
        End Get
    End Property

    Public ReadOnly Property Nmat() As Integer
        Get
            Return elFin.Nmat
        End Get
    End Property
    ''' <summary>
    ''' Besides storing the value in elFin, every surface-resistance setter calls DefRs for all four
    ''' sides, 0 to 3, so subclasses can redistribute the resistances. elFin must already exist.
    ''' </summary>
    Public Property Rse() As Double
        Get
            Return elFin.Rse
        End Get
        Set(ByVal Value As Double)
            elFin.Rse = Value
            Dim i As Integer
            For i = 0 To 3
                DefRs(i)
            Next
        End Set
    End Property
    Public Property RsiV() As Double
        Get
            Return elFin.RsiV
        End Get
        Set(ByVal Value As Double)
            elFin.RsiV = Value
            Dim i As Integer
            For i = 0 To 3
                DefRs(i)
            Next
        End Set
    End Property
    Public Property RsiOa() As Double
        Get
            Return elFin.RsiOa
        End Get
        Set(ByVal Value As Double)
            elFin.RsiOa = Value
            Dim i As Integer
            For i = 0 To 3
                DefRs(i)
            Next
        End Set
    End Property
    Public Property RsiOb() As Double
        Get
            Return elFin.RsiOb
        End Get
        Set(ByVal Value As Double)
            elFin.RsiOb = Value
            Dim i As Integer
            For i = 0 To 3
                DefRs(i)
            Next
        End Set
    End Property

    Public ReadOnly Property Btr() As Double
        Get
            Return elFin.Btr
        End Get
    End Property

    Public ReadOnly Property Um() As Double
        Get
            Return mUm
        End Get
    End Property

    Public ReadOnly Property Rm() As Double
        Get
            Return mRm
        End Get
    End Property

    ''' <summary>
    ''' The meaning of the two indices is set by each subclass's GetMat and SetMat.
    ''' </summary>
    Public Property Mtrl(ByVal indX As Integer, ByVal indY As Integer) As ClsMateriale
        Get
            Return GetMat(indX, indY)
        End Get
        Set(ByVal value As ClsMateriale)
            SetMat(indX, indY, value)
        End Set
    End Property

    Public ReadOnly Property SpessNodo() As Double
        Get
            Return mSpessNodo
        End Get
    End Property

    Public ReadOnly Property SpessSolDx() As Double
        Get
            Return mSpessSolDx
        End Get
    End Property

    Public ReadOnly Property SpessSolSx() As Double
        Get
            Return mSpessSolSx
        End Get
    End Property

    Public ReadOnly Property SpessParInf() As Double
        Get
            Return mSpessParInf
        End Get
    End Property

    Public ReadOnly Property SpessParSup() As Double
        Get
            Return mSpessParSup
        End Get
    End Property

    ''' <summary>
    ''' Picks the concrete class from mCat; several codes share one class ("B", "IF", "SF" and "NF"
    ''' give ClsPonteB; "S" and "P" give ClsPonteP). The four walls are assigned through their
    ''' property setters, so their node-count and orientation side effects run as well.
    ''' </summary>
    Public Function Clone() As ClsPonte
        'Clona la ponte attribuendo gli oggetti corrispondenti alle
        'variabili dichiarate come appartenenti a ClsPonte
        'Per eseguire il clone della ponte opero sul tipo
        Dim p As ClsPonte
        Select Case mCat
            Case "B", "IF", "SF", "NF"
                p = New ClsPonteB(mTipo)
            Case "R"
                p = New ClsPonteR(mTipo)
            Case "C"
                p = New ClsPonteC(mTipo)
            Case "PP"
                p = New ClsPontePP(mTipo)
            Case "S", "P"
                p = New ClsPonteP(mTipo)
            Case "W"
                p = New ClsPonteW(mTipo)
            Case "IW"
                p = New ClsPonteIW(mTipo)
            Case "SN"
                p = New ClsPonteSN(mTipo)
            Case "BW1"
                p = New ClsPonteBW1(mTipo)
            Case "BW2"
                p = New ClsPonteBW2(mTipo)
            Case "GF"
                p = New ClsPonteGF(mTipo)
            Case "T"
                p = New ClsPonteT(mTipo)
            Case "A"
                p = New ClsPonteA(mTipo)
            Case Else
                p = Nothing
        End Select
        p.descr = descr
        If Not p Is Nothing Then
            p.ParInf = mParInf.Clone
            p.ParSup = mParSup.Clone
            p.SolDx = mSolDx.Clone
            p.SolSx = mSolSx.Clone
            ' Assigned after the walls, so the node counts the ParInf and SolDx setters just wrote
            ' are replaced by a copy of the source node.
            p.nodo = nodo.Clone
            p.cli = cli.Clone
            ' Runs after cli is copied, so the clone's surface resistances are derived from its
            ' own climate and walls.
            For i As Integer = 0 To 3
                p.DefRs(i)
            Next
            p.Bcond = mBcond
            p.Bmuffa = mBmuffa
            ' The ground data exists only on ClsPonteGF, so it is copied separately, through casts
            ' on both objects.
            If p.Cat = "GF" Then
                CType(p, ClsPonteGF).terreno = CType(Me, ClsPonteGF).terreno.Clone
            End If
        End If

        Return p
    End Function

    ''' <summary>
    ''' The setter keeps the node grid in step with the wall's layer count: for categories "P", "S"
    ''' and "SN" the count goes to nodo.M, for every other category to nodo.N.
    ''' </summary>
    Public Overridable Property ParInf() As ClsPareteIris
        Get
            Return mParInf
        End Get
        Set(ByVal Value As ClsPareteIris)
            mParInf = Value
            If (mCat = "P" Or mCat = "S" Or mCat = "SN") Then
                nodo.M = mParInf.materiali.Count
            Else
                nodo.N = mParInf.materiali.Count
            End If
        End Set
    End Property

    Public Property SolDx() As ClsPareteIris
        'Parete orientata con estremità verso il nodo
        Get
            Return mSolDx
        End Get
        Set(ByVal Value As ClsPareteIris)
            ' The assigned wall is forced to Orient 0. nodo.M follows its layer count except for
            ' categories "P", "S", "SN" and "W".
            mSolDx = Value
            mSolDx.Orient = 0
            If Not (mCat = "P" Or mCat = "S" Or mCat = "SN" Or mCat = "W") Then
                nodo.M = mSolDx.materiali.Count
            End If
        End Set
    End Property

    Public Overridable Property ParSup() As ClsPareteIris
        Get
            Return mParSup
        End Get
        Set(ByVal Value As ClsPareteIris)
            mParSup = Value
        End Set
    End Property

    Public Property SolSx() As ClsPareteIris
        'Parete orientata con estremità verso il nodo
        Get
            Return mSolSx
        End Get
        Set(ByVal Value As ClsPareteIris)
            mSolSx = Value
            mSolSx.Orient = 0
        End Set
    End Property

    Public Property Bcond() As Byte
        Get
            Return mBcond
        End Get
        Set(ByVal Value As Byte)
            mBcond = Value
        End Set
    End Property

    Public Property Bmuffa() As Byte
        Get
            Return mBmuffa
        End Get
        Set(ByVal Value As Byte)
            mBmuffa = Value
        End Set
    End Property

    ''' <summary>
    ''' Takes the highest of the four per-side maxima. The start value of −1000 is replaced by the
    ''' first larger value; TempSupMin mirrors this, starting from +1000.
    ''' </summary>
    Public Function TempSupMax() As Double
        Dim vtsm(3) As Double
        Dim tsm As Double = -1000.0
        For i As Integer = 0 To 3
            vtsm(i) = ZenvozoUtil.ValoreMassimo(elFin.TempSup(i))
            If tsm < vtsm(i) Then tsm = vtsm(i)
        Next
        Return tsm
    End Function

    Public Function TempSupMin() As Double
        Dim vtsm(3) As Double
        Dim tsm As Double = 1000.0
        For i As Integer = 0 To 3
            vtsm(i) = ZenvozoUtil.ValoreMinimo(elFin.TempSup(i))
            If tsm > vtsm(i) Then tsm = vtsm(i)
        Next
        Return tsm
    End Function

    Public ReadOnly Property TempSupIntMin As Double
        'Temperatura superficiale minima
        Get
            Return elFin.TempSupIntMin
        End Get
    End Property

    Public Overloads ReadOnly Property TempSup(ByVal Index As Integer) As Double()
        Get
            Return elFin.TempSup(Index)
        End Get
    End Property
    ''' <summary>
    ''' Starts from 0, so the result is never negative even if every side's maximum is.
    ''' </summary>
    Public Function XsupMax() As Double
        Dim vxsm(3) As Double
        Dim xsm As Double = 0.0
        For i As Integer = 0 To 3
            vxsm(i) = ZenvozoUtil.ValoreMassimo(elFin.Xsup(i))
            If xsm < vxsm(i) Then xsm = vxsm(i)
        Next
        Return xsm
    End Function
    Public Overloads ReadOnly Property Xsup(ByVal indTipo As Integer) As Double()
        Get
            Return elFin.Xsup(indTipo)
        End Get
    End Property
    Public ReadOnly Property Cat() As String
        Get
            Return mCat
        End Get
    End Property

    Public ReadOnly Property Tipo() As Integer
        Get
            Return mTipo
        End Get
    End Property

    Public ReadOnly Property IndTempSupMin() As Integer
        Get
            Return elFin.IndTempSupMin
        End Get
    End Property

    ''' <summary>
    ''' Only the climate is checked. The result is {0, −1, −1} when the climate fails, otherwise all
    ''' −1. Two conditions must both hold. First, for the first side whose Bint is 2 or 12, some
    ''' side must have a different Temper. Second, some side must have a Bint above −1 that is
    ''' neither 2 nor 12. Example: Bint {2, 1, −1, −1} with Temper {20, 0, …} passes both.
    ''' </summary>
    Public Overridable Function ValidaMat() As Integer()
        'Verifica se la ponte appare risolvibile.
        'Resituisce un vettore di due elementi. Il primo identifica il tipo di
        'errore:
        ' 0: Clima non valido
        ' 1: Materiale non ammissibile
        ' 2: Errori di congruenza geometrica
        ' 3: Errori in comunicazioni varie (cresta tettoia, intonaco di copertura,
        '    terreno ombreggiato, strati d'aria confinanti ecc.)
        'Il secondo è un parametro informativo per identificare, ad esempio, il 
        'materiale di spessore minimo
        'Nella ponte possono comparire solo due ambienti e, quindi, possono esistere
        'solo clima con T' diverse

        Dim vError(2) As Integer
        vError(0) = -1
        vError(1) = -1
        vError(2) = -1
        Dim b1 As Boolean = False

        ' The Do acts as a block to leave: every Exit Do stops the search after the first side
        ' with code 2 or 12, whether or not a differing temperature was found.
        Do While True
            For i As Integer = 0 To 3
                If cli.Bint(i) = 2 Or cli.Bint(i) = 12 Then
                    For j As Integer = 0 To 3
                        If cli.Temper(j) <> cli.Temper(i) Then
                            b1 = True
                            Exit Do
                        End If
                    Next
                    Exit Do
                End If
            Next
            Exit Do
        Loop
        Dim b2 As Boolean = False
        For i As Integer = 0 To 3
            If cli.Bint(i) > -1 And cli.Bint(i) <> 2 And cli.Bint(i) <> 12 Then
                b2 = True
                Exit For
            End If
        Next
        If (b1 = False Or b2 = False) Then
            vError(0) = 0
            Return vError
        End If

        Return vError
    End Function

    Public Function IndToCoord(ByVal indice As Integer) As Double()
        Return elFin.IndToCoord(indice)
    End Function

    ''' <summary>
    ''' First clears nX and nY on every wall layer and node cell. It then sizes only ParInf along x
    ''' and SolDx along y; ParSup and SolSx keep zero counts here.
    ''' </summary>
    Protected Overridable Sub CalcDelta()
        'Definisce gli indici degli elementi di calcolo costituenti le pareti
        'Un indice n indica che il materiale è Nmat ripetuto n volte da adc
        Dim n As Integer

        For i As Integer = 0 To mParInf.materiali.Count - 1
            mParInf.materiali(i).nX = 0
            mParInf.materiali(i).nY = 0
        Next
        For i As Integer = 0 To mParSup.materiali.Count - 1
            mParSup.materiali(i).nX = 0
            mParSup.materiali(i).nY = 0
        Next
        For i As Integer = 0 To mSolDx.materiali.Count - 1
            mSolDx.materiali(i).nX = 0
            mSolDx.materiali(i).nY = 0
        Next
        For i As Integer = 0 To mSolSx.materiali.Count - 1
            mSolSx.materiali(i).nX = 0
            mSolSx.materiali(i).nY = 0
        Next
        For i As Integer = 0 To nodo.mat.GetLength(0) - 1
            For j As Integer = 0 To nodo.mat.GetLength(1) - 1
                nodo.mat(i, j).nX = 0
                nodo.mat(i, j).nY = 0
            Next
        Next
        For i As Integer = 0 To mParInf.materiali.Count - 1
            If mParInf.materiali(i).Spess > 0 Then
                ' The Double result is rounded into the Integer n. Example: mNfix 7 on a 0.3 thick
                ' wall gives 0.467, rounded to 0 and raised to 1, for a 0.02 layer (deltaX 0.02);
                ' the same wall gives 4.67, rounded to 5, for a 0.2 layer (deltaX 0.04).
                n = mNfix * mParInf.materiali(i).Spess / mParInf.Spess
                If n < 1 Then n = 1
                mParInf.materiali(i).nX = n
                mParInf.materiali(i).deltaX = mParInf.materiali(i).Spess / n
            End If
        Next
        If mParInf.materiali.Count > 0 Then mParInf.materiali(0).nY = mNfix

        For i As Integer = 0 To mSolDx.materiali.Count - 1
            If mSolDx.materiali(i).Spess > 0 Then
                n = (mNfix * mSolDx.materiali(i).Spess / mSolDx.Spess)
                If n < 1 Then n = 1
                mSolDx.materiali(i).nY = n
                mSolDx.materiali(i).deltaY = mSolDx.materiali(i).Spess / n
            End If
        Next
        If mSolDx.materiali.Count > 0 Then mSolDx.materiali(0).nX = mNfix
    End Sub

    ''' <summary>
    ''' Refines the grid until the total flux changes by at most 1 % between passes, the external
    ''' and internal fluxes differ by at most 1e-4, and elFin holds at least 500 elements. Because
    ''' fl0 starts at 0, the first delta is 1, so a second pass always runs after a successful first
    ''' one.
    ''' </summary>
    Public Sub Calcola()
        Dim i As Integer = 1
        FrmMainIris.lblIter.Visible = True
        FrmMainIris.lblIter.Text = "Iterazione 1"
        mNfix = 7
        Dim fl0 As Double = 0.0#
        ' A result code of 1 from the first pass ends the calculation with no rows recorded in
        ' risIter.
        If CalcPonte() = 1 Then FrmMainIris.lblIter.Visible = False : Exit Sub
        Dim fl As Double = FlussoEst + FlussoInt
        Dim ef As Double = Math.Abs(FlussoEst - FlussoInt)
        Dim delta As Double = Math.Abs((fl - fl0) / fl)
        risIter.Clear()
        Dim risultato As Double() = {elFin.Nmat, fl, ef, L2d, delta}
        risIter.Add(risultato)
        Dim res As Byte
        Do While (delta > 0.01 Or ef > 0.0001 Or (elFin.Nmat < 500))
            i = i + 1
            FrmMainIris.lblIter.Text = "Iterazione " & i
            ' mNfix is an Integer, so the product is rounded: 7 gives 10, then 14, then 20, then
            ' 28.
            mNfix = Math.Sqrt(2.0#) * mNfix
            fl0 = fl
            res = CalcPonte()
            fl = FlussoEst + FlussoInt
            ef = Math.Abs(FlussoEst - FlussoInt)
            delta = Math.Abs((fl - fl0) / fl)
            risultato = {elFin.Nmat, fl, ef, L2d, delta}
            risIter.Add(risultato)
            ' A failed pass has its row removed, and the previous grid is rebuilt: dividing by the
            ' square root of two rounds back exactly, for example 20 to 14. CalcPonte then runs
            ' once more so elFin holds that grid's results, and the loop stops.
            If res = 1 Then
                risIter.Remove(risultato)
                i = i - 1
                FrmMainIris.lblIter.Text = "Ripristino iterazione " & i
                mNfix = mNfix / Math.Sqrt(2.0#)
                fl0 = fl
                CalcPonte()
                Exit Do
            End If
        Loop
        FrmMainIris.lblIter.Visible = False
    End Sub

    ''' <summary>
    ''' The order of steps matters: CalcDelta's element counts are what the subclass steps Ridim,
    ''' DefDeltaElFin and DefLambda build on before elFin solves. The result code comes from
    ''' elFin.Calcola, and Calcola treats 1 as failure.
    ''' </summary>
    Private Function CalcPonte() As Byte
        CalcDelta()

        Ridim()

        DefDeltaElFin()
        DefLambda()

        ' The walls' own U values are given to the solver as starting transmittances.
        Dim Upi, Upa, Usd, Usx As Double 'Trasmittanze iniziali per il calcolo delle convezioni
        Upi = mParInf.U
        Upa = mParSup.U
        Usd = mSolDx.U
        Usx = mSolSx.U

        ' For ground-floor bridges, the upper and right values are replaced with the ground
        ' model's first-wall and floor Ub.
        If mCat = "GF" Then
            'Vedi documento "Calcolo Temperature Solaio a terra.doc"
            Upa = CType(Me, ClsPonteGF).terreno.Muri(0).Ub
            Usd = CType(Me, ClsPonteGF).terreno.Pavimento.Ub
        End If

        Dim res As Byte
        res = elFin.Calcola(cli.Bint, cli.Temper, cli.Press, Upi, Upa, Usd, Usx)

        VerifTempSup()
        ' Example: L2d 0.6 with a node thickness of 0.3 gives Um = 2 and Rm = 0.5. A node
        ' thickness of zero leaves both unchanged.
        If mCat = "SN" And mSpessNodo > 0 Then
            mUm = L2d / mSpessNodo
            If mUm > 0 Then mRm = 1 / mUm
        End If
        Return res
    End Function
    ''' <summary>
    ''' The StrVettToMat returned here is the cell description that TempXY and FluXY take.
    ''' </summary>
    Public Function VtoEF(ByVal x As Double, ByVal y As Double, ByVal bTipo As Byte) As StrVettToMat
        Return elFin.VtoEF(x, y, bTipo)
    End Function
    ''' <summary>
    ''' The single minimum internal surface temperature is compared, for each side with code 2 or
    ''' 12, against the thresholds that cli.CalcTsiMin computes for that side. Either flag becomes 1
    ''' if any such side fails.
    ''' </summary>
    Protected Sub VerifTempSup()
        'Verifica se esistono nodi insufficienti in corrispondenza
        'della superficie interna
        mBcond = 0 'Condensazione superficiale
        mBmuffa = 0 'Formazione di muffa
        For k As Integer = 0 To 3
            If cli.Bint(k) = 2 Or cli.Bint(k) = 12 Then
                'Ciclo solo sulle tsi più basse tra le pareti che
                'delimitano ambienti a diversa temperatura
                cli.CalcTsiMin(k)
                If elFin.TempSupIntMin <= cli.TemperSupMin100 Then
                    mBcond = 1
                End If
                If elFin.TempSupIntMin <= cli.TemperSupMin80 Then
                    mBmuffa = 1
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Bilinear interpolation inside one cell, whose corner temperatures are te(0,0) at (x0, y0),
    ''' te(0,1) at x0+dx, te(1,0) at y0+dy and te(1,1) at both. It returns 0 for a cell of zero
    ''' size. Example: corners 10, 20, 30, 40 with dx = dy = 1 give 10 + 5 + 10 + 0 = 25 at the
    ''' centre.
    ''' </summary>
    Public Function TempXY(ByVal x As Double, ByVal y As Double, ByVal vToM As StrVettToMat) _
    As Double
        Dim temp As Double
        If vToM.dx * vToM.dy = 0.0# Then
            temp = 0.0#
        Else
            temp = vToM.te(0, 0)
            temp += (x - vToM.x0) * (vToM.te(0, 1) - vToM.te(0, 0)) / vToM.dx
            temp += (y - vToM.y0) * (vToM.te(1, 0) - vToM.te(0, 0)) / vToM.dy
            temp += (x - vToM.x0) * (y - vToM.y0) * _
                (vToM.te(1, 1) - vToM.te(0, 1) - vToM.te(1, 0) + vToM.te(0, 0)) / _
                (vToM.dx * vToM.dy)
        End If
        Return temp
    End Function

    ''' <summary>
    ''' Negative gradient of TempXY's interpolation, multiplied by the cell conductivity la.
    ''' Example: for the same cell with la = 1, the centre gives flu(0) = −10 and flu(1) = −20, and
    ''' zero size gives both 0.
    ''' </summary>
    Public Function FluXY(ByVal x As Double, ByVal y As Double, ByVal vToM As StrVettToMat) _
    As Double()
        'flu(0)  flusso secondo x
        'flu(1)  flusso secondo y
        Dim flu(1) As Double
        If vToM.dx * vToM.dy = 0.0# Then
            flu(0) = 0.0#
            flu(1) = 0.0#
        Else
            flu(0) = -vToM.la * _
                ((vToM.te(0, 1) - vToM.te(0, 0)) / vToM.dx + _
                (y - vToM.y0) * (vToM.te(1, 1) - vToM.te(0, 1) - vToM.te(1, 0) + vToM.te(0, 0)) / _
                (vToM.dx * vToM.dy))
            flu(1) = -vToM.la * _
                ((vToM.te(1, 0) - vToM.te(0, 0)) / vToM.dy + _
                (x - vToM.x0) * (vToM.te(1, 1) - vToM.te(0, 1) - vToM.te(1, 0) + vToM.te(0, 0)) / _
                (vToM.dx * vToM.dy))
        End If

        Return flu
    End Function

    ''' <summary>
    ''' The category and type stored here later select the subclass in Clone and the
    ''' category-specific branches in the wall setters and CalcPonte.
    ''' </summary>
    Public Sub New(ByVal ca As String, ByVal ti As Integer)
        mCat = ca
        mTipo = ti
    End Sub
End Class
