Public Class ClsElFinBW2
    Inherits ClsElFin2D

    Public Ntot, MtotSopra, MtotSotto, nVett0, nMat0, dimMsopra, dimMsotto As Integer 'dimM è la dimemsionee di M nella sezione sotto. dimMsotto è la dimensione di M,N nella sezione sotto. Vettori spostamento nelle varie direzioni

    ''' <summary>
    ''' Returns {x, y} of a node given its index in the temperature or flux vector. Nodes are
    ''' numbered band by band from the bottom, and inside a band row by row from left to right,
    ''' starting at the band's left edge.
    ''' </summary>
    Public Overrides Function IndToCoord(indice As Integer) As Double()
        'traduce l'indice del vettore del gradiente, oppure del vettore q nel corrispondente elemento nel piano (x,y). 
        Dim aa(dimM) As Integer
        Dim xx, yy, cont, ii, j2, i1, cont1, aa0 As Integer
        'aa è un vettore di appoggio, N(dimMsotto+1) il numero degli elementi della riga centrale nella parte sotto del condotto

        'Numerazione nella sezione sotto:
        ii = N(dimMsotto + 1)
        ' aa(k) is the running node count up to the end of band k; each row of a band holds its
        ' element width plus one nodes. Example: N(dimMsotto+1) = 4 and M(3) = 3 give aa(0) = 15.
        aa(0) = (ii + 1) * M(3)
        For ss = 1 To dimMsotto - 1
            ' Going down, each lower band widens by one fin on each side. Example: a width of 4
            ' with fins of 1 and 2 becomes 7 elements, i.e. 8 nodes per row.
            ii = ii + (N(dimMsotto + 1 - ss) + N(dimMsotto + 1 + ss))
            aa(ss) = aa(ss - 1) + (ii + 1) * M(3 + ss)
        Next ss
        ' aa(dimMsotto - 1) must exist, so dimMsotto has to be at least 1.
        aa(dimMsotto) = aa(dimMsotto - 1) + M(0) * (Ntot + N(dimN) + 1)
        ' The wall band counts M(1)+1 node rows over the full width N(0)+Ntot+N(dimN). mB1 in
        ' CalcSpess and mNmat in Ridim count it the same way, and the three must agree.
        aa(dimMsotto + 1) = aa(dimMsotto) + (M(1) + 1) * (N(0) + Ntot + N(dimN) + 1)
        aa(dimMsotto + 2) = aa(dimMsotto + 1) + M(2) * (Ntot + N(dimN) + 1)
        'Numerazione nella sezione sopra:
        ii = Ntot
        For ss = 0 To dimMsopra - 1
            ' Going up, each upper band narrows by the two fins it drops, so its rows hold ii+1
            ' nodes.
            ii = ii - (N(2 * dimMsotto + 2 + ss) + N(dimN - 1 - ss))
            aa(dimMsotto + 3 + ss) = aa(dimMsotto + 2 + ss) + (ii + 1) * M(3 + dimMsotto + ss)
        Next ss
        'Ricerca della posizione del punto:
        cont1 = 0 : aa0 = 0
        ' aa0 starts as the column of the first band's left edge past N(0): the sum of the
        ' lower-left fin widths.
        For j2 = 1 To dimMsotto
            aa0 = aa0 + N(j2)
        Next j2
        ' Select Case tests the ranges in order and takes the first match. aa(k) is the first
        ' index of band k+1, so each range ends one index before it. Fix on a non-negative quotient is
        ' integer division: yy is the row inside the band and the remainder is the column.
        Select Case indice
            Case 0 To aa(0) - 1
                'tratto relativo alla prima sezione di alette
                cont = N(dimMsotto + 1) + 1
                yy = CInt(Fix(indice / cont))
                xx = indice - yy * cont + N(0) + aa0
            Case aa(0) To aa(dimMsotto - 1) - 1
                'tratto relativo alle sezioni intermedie della parte sotto del condotto, esclusa la prima sezione di alette
                cont = N(dimMsotto + 1)
                ' cont1 and aa0 change before the range test. When the test hits, they already
                ' hold the row offset and left shift of the matching band. Moving the updates
                ' after the test would give the offsets of the band below.
                For j2 = 1 To dimMsotto - 1
                    cont1 = cont1 + M(2 + j2)
                    cont = cont + (N(dimMsotto + 1 - j2) + N(dimMsotto + 1 + j2))
                    ' Lower bands grow leftwards, so the left edge moves left by the fin width of
                    ' each band passed.
                    aa0 = aa0 - N(dimMsotto + 1 - j2)
                    If indice >= aa((j2 - 1)) And indice < aa(j2) Then
                        i1 = cont + 1
                        yy = CInt(Fix((indice - aa(j2 - 1)) / i1))
                        xx = indice - aa(j2 - 1) - yy * i1 + N(0) + aa0
                        yy = yy + cont1
                        Exit For
                    End If
                Next j2
            Case aa(dimMsotto - 1) To aa(dimMsotto) - 1
                'tratto relativo alla sezione centrale della parte sotto del condotto.
                cont = Ntot + N(dimN) + 1
                yy = CInt(Fix((indice - aa(dimMsotto - 1)) / cont))
                xx = indice - aa(dimMsotto - 1) - yy * cont + N(0)
                yy = yy + MtotSotto
            Case aa(dimMsotto) To aa(dimMsotto + 1) - 1
                'tratto relativo alla parte comune della parte sotto e sopra del condotto.
                cont = N(0) + Ntot + N(dimN) + 1
                yy = CInt(Fix((indice - aa(dimMsotto)) / cont))
                xx = indice - aa(dimMsotto) - yy * cont
                yy = yy + MtotSotto + M(0)
            Case aa(dimMsotto + 1) To aa(dimMsotto + 2) - 1
                'tratto relativo alla pare centrale della sezione sopra del condotto
                cont = Ntot + N(dimN) + 1
                yy = CInt(Fix((indice - aa(dimMsotto + 1)) / cont))
                xx = indice - aa(dimMsotto + 1) - yy * cont + N(0)
                yy = yy + MtotSotto + M(0) + M(1) + 1
            Case Else
                'tratto relativo a sezioni intermedie della sezione sopra del condotto.
                ii = Ntot
                aa0 = 0
                ' Rows lying below the first upper band: all lower fin bands plus the three wall
                ' bands. The +1 applied to yy further down is added on top of this.
                cont = MtotSotto + M(0) + M(1) + M(2)
                For j2 = 0 To dimMsopra - 1
                    ii = ii - (N(2 * dimMsotto + 2 + j2) + N(dimN - 1 - j2))
                    ' Upper bands lose width on the left, so their left edge moves right by each
                    ' dropped fin.
                    aa0 = aa0 + N(2 * dimMsotto + 2 + j2)
                    If indice >= aa(dimMsotto + 2 + j2) And indice < aa(dimMsotto + 3 + j2) Then
                        i1 = ii + 1
                        yy = CInt(Fix((indice - aa(dimMsotto + 2 + j2)) / i1))
                        xx = indice - aa(dimMsotto + 2 + j2) - yy * i1 + N(0) + aa0
                        yy = yy + cont + 1
                        ' deltaY's last index is GetLength(0) - 1, so a row index one past the top
                        ' is pulled back onto the last row. Without this the summing loop at the
                        ' end would read past the end of deltaY.
                        If yy = deltaY.GetLength(0) Then
                            yy = yy - 1
                        End If
                        Exit For
                    End If
                    cont = cont + M(3 + dimMsotto + j2)
                Next j2
        End Select
        Dim ritorno0 As Double = 0 : Dim ritorno1 As Double = 0
        ' Coordinates are sums of cell widths from the origin, and deltaX(0) and deltaY(0) are
        ' never read. Example: deltaX(1..3) = 0.1, 0.2, 0.3 with xx = 2 give x = 0.3.
        For i = 1 To xx
            ritorno0 = ritorno0 + deltaX(i)
        Next i
        For i = 1 To yy
            ritorno1 = ritorno1 + deltaY(i)
        Next i
        Return {ritorno0, ritorno1}
    End Function



    ''' <summary>
    ''' Walks three surface profiles node by node: 1 and 2 along the two fins, 0 along the left
    ''' wall. For each node it stores the temperature in mTempSup(profile, k) and the distance along
    ''' the profile in mXsup. It also adds trapezoid integrals of temperature (sPar, sSol) and
    ''' segment lengths (lPar, lSol) per surface group. These sums are only added to here, never
    ''' reset, so the caller must pass them zeroed.
    ''' </summary>
    Protected Overrides Sub CalcTempSup(cliBint() As Integer, ByRef lPar() As Double, ByRef sPar() As Double, ByRef lSol() As Double, ByRef sSol() As Double)
        Dim c1, c2, cont1, cont2, cont3, cont4, temp1, N2, N3, ss, nn As Integer
        'c1, c2 contatori temporanei    
        'cont1,cont2,cont3 contatori del numero di righe (verso y) nelle sezioni intermedie.
        'cont4 contatore degli elementi lungo y
        'N2 numero di elementi sui bordi della sezione centrale nella parte sotto del condotto
        'N3 numero di elementi sui bordi della sezione centrale nella parte sopra del condotto

        'ricerca del numero di elementi nel lato positivo 
        'della retta centrale della parte sotto del condotto
        c1 = 0
        c2 = 0
        For i = 1 To dimMsotto
            c1 = c1 + M(2 + i)
            c2 = c2 + N(dimMsotto + 1 + i)
        Next
        N2 = c1 + c2 + N(dimN)
        'ricerca del numero di elementi nel lato negativo
        'della retta centrale della parte sopra del condotto
        c1 = 0
        c2 = 0
        For i = 1 To dimMsopra
            c1 = c1 + M(2 + dimMsotto + i)
            c2 = c2 + N(dimN - i)
        Next
        N3 = c1 + c2 + N(dimN)
        ' mTempSup and mXsup share one second dimension for all profiles, so it is sized to the
        ' longest of them.
        If N2 < N3 Then N2 = N3
        'nn numero di elementi lungo il profilo della parete di sinistra
        c2 = 0
        c1 = 0
        For i = 1 To dimMsotto
            c1 = c1 + M(2 + i)
            c2 = c2 + N(i)
        Next
        For i = 1 To dimMsopra
            c1 = c1 + M(2 + dimMsotto + i)
            c2 = c2 + N(2 * dimMsotto + 1 + i)
        Next
        nn = M(0) + M(1) + M(2) + c1 + c2 + 2 * N(0)
        If N2 < nn Then N2 = nn
        ' ReDim drops the contents of any previous call.
        ReDim mTempSup(3, N2), mXsup(3, N2)
        '****************      Calcolo delle temperature lungo il profilo

        'Trattazione dell'alletta superiore:
        cont2 = 0
        'primo estremo ( il nodo si trova sul profilo):  
        temp1 = N(dimMsotto + 1)
        mTempSup(1, 0) = temp(temp1)
        mXsup(1, 0) = 0
        ' The minimum search is seeded by the first profile, in the order 1, 2, 0, whose cliBint
        ' is 2. Later profiles compare against that value. If no entry of cliBint is 2,
        ' mTempSupIntMin and mIndTempSupMin are left as they were.
        If cliBint(1) = 2 Then
            mTempSupIntMin = mTempSup(1, 0)
            mIndTempSupMin = temp1
        End If
        'calcolo del numero di nodi discretizzati lungo y dell'alletta
        cont1 = N(dimMsotto + 1)
        cont4 = 0
        cont3 = N(0)
        For iii = 1 To dimMsotto + 1
            cont3 = cont3 + N(iii)
        Next

        'trattazione delle sezioni intermedie dell' alette
        For ss = 1 To dimMsotto
            'andamenti orizzontali della temperatura (lungo i muri di destra delle alette "ss"-esime)
            For j = 1 To M(2 + ss) - 1
                ' A step of cont1+1 moves one node row up: this band's rows hold cont1 elements,
                ' so cont1+1 nodes.
                temp1 = temp1 + (cont1 + 1)
                mTempSup(1, cont2 + j) = temp(temp1)
                mXsup(1, cont2 + j) = mXsup(1, cont2 + j - 1) + deltaY(cont4 + j)
                If cliBint(1) = 2 Then
                    If mTempSupIntMin > mTempSup(1, cont2 + j) Then
                        mTempSupIntMin = mTempSup(1, cont2 + j)
                        mIndTempSupMin = temp1
                    End If
                End If
                ' Trapezoid rule: the mean of the two end temperatures times the segment length.
                ' Example: 10 and 12 over 0.05 add 0.55 to sPar(5) and 0.05 to lPar(5), so
                ' sPar/lPar is the length-weighted mean temperature.
                sPar(5) = sPar(5) + 0.5 * (mTempSup(1, cont2 + j - 1) + mTempSup(1, cont2 + j)) * deltaY(cont4 + j)
                lPar(5) = lPar(5) + deltaY(cont4 + j)
            Next j
            'questa parte di programma fa in modo da rendere corrette le temperature nei nodi di congiunzione
            'della parte sotto delle alette con la parte comune del condotto e tra alette in caso di paretti
            'di diverso spessore
            temp1 = temp1 + (N(dimMsotto + 1 - ss) + cont1 + 1)
            If ss = dimMsotto And M(0) = 0 Then
                temp1 = temp1 + N(0)
            End If
            mTempSup(1, cont2 + M(2 + ss)) = temp(temp1)
            mXsup(1, cont2 + M(2 + ss)) = mXsup(1, cont2 + M(2 + ss) - 1) + deltaY(cont4 + M(2 + ss))
            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, cont2 + M(2 + ss)) Then
                    mTempSupIntMin = mTempSup(1, cont2 + M(2 + ss))
                    mIndTempSupMin = temp1
                End If
            End If
            sPar(5) = sPar(5) + 0.5 * (mTempSup(1, cont2 + M(2 + ss) - 1) + mTempSup(1, cont2 + M(2 + ss))) * deltaY(cont4 + M(2 + ss))
            lPar(5) = lPar(5) + deltaY(cont4 + M(2 + ss))
            cont2 = cont2 + M(2 + ss)
            'andamenti verticali della temperatura
            cont4 = cont4 + M(2 + ss)
            ' Along the fin top the node index moves by 1 and lengths come from deltaX. cont3
            ' holds the column of the fin's first cell.
            For j = 1 To N(dimMsotto + 1 + ss)
                temp1 = temp1 + 1
                mTempSup(1, cont2 + j) = temp(temp1)
                mXsup(1, cont2 + j) = mXsup(1, cont2 + j - 1) + deltaX(cont3 + j)
                If cliBint(1) = 2 Then
                    If mTempSupIntMin > mTempSup(1, cont2 + j) Then
                        mTempSupIntMin = mTempSup(1, cont2 + j)
                        mIndTempSupMin = temp1
                    End If
                End If
                sSol(5) = sSol(5) + 0.5 * (mTempSup(1, cont2 + j - 1) + mTempSup(1, cont2 + j)) * deltaX(cont3 + j)
                lSol(5) = lSol(5) + deltaX(cont3 + j)
            Next j
            cont2 = cont2 + N(dimMsotto + 1 + ss)
            cont3 = cont3 + N(dimMsotto + 1 + ss)
            ' The next band's rows are wider by both fins of this one.
            cont1 = cont1 + (N(dimMsotto + 1 - ss) + N(dimMsotto + 1 + ss))
        Next
        'ultima colonna verticale
        For j = 1 To N(dimN)
            temp1 = temp1 + 1
            mTempSup(1, cont2 + j) = temp(temp1)
            mXsup(1, cont2 + j) = mXsup(1, cont2 + j - 1) + deltaX(cont3 + j)
            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, cont2 + j) Then
                    mTempSupIntMin = mTempSup(1, cont2 + j)
                    mIndTempSupMin = temp1
                End If
            End If
            sSol(1) = sSol(1) + 0.5 * (mTempSup(1, cont2 + j - 1) + mTempSup(1, cont2 + j)) * deltaX(cont3 + j)
            lSol(1) = lSol(1) + deltaX(cont3 + j)
        Next j

        'trattazione dell'alletta centrale inferiore:
        cont2 = 0 : cont3 = N(0) + Ntot : cont4 = cont4 + M(0) + M(1) + M(2) : cont1 = Ntot 'cont3 contatore relativo ai punti sull'asse orizz 
        'cont1 indica il numero di elementi della riga del condotto nella sezione sopra
        If M(0) > 0 Then
            ' Jump over the wall bands by their node row counts to reach the first node of profile
            ' 2.
            temp1 = temp1 + (M(0) * (Ntot + N(dimN) + 1) + N(0))
        End If
        temp1 = temp1 + (M(1) * (N(0) + Ntot + N(dimN) + 1) + M(2) * (Ntot + N(dimN) + 1))
        'estremo  superiore sinistro:
        mTempSup(2, 0) = temp(temp1)
        mXsup(2, 0) = 0
        ' Profile 2 seeds the minimum only if profile 1 did not.
        If cliBint(2) = 2 Then
            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(2, 0) Then
                    mTempSupIntMin = mTempSup(2, 0)
                    mIndTempSupMin = temp1
                End If
            Else
                mTempSupIntMin = mTempSup(2, 0)
                mIndTempSupMin = temp1
            End If
        End If
        'nodi dell'asse della sezione centrale inferiore:
        For iii = 1 To N(dimN)
            ' Profile 2 runs right to left along this row, so the node index steps down and deltaX
            ' is read backwards from the far end.
            temp1 = temp1 - 1
            mTempSup(2, cont2 + iii) = temp(temp1)
            mXsup(2, cont2 + iii) = mXsup(2, cont2 + iii - 1) + deltaX(cont3 + N(dimN) - iii + 1)
            If cliBint(2) = 2 Then
                If mTempSupIntMin > mTempSup(2, cont2 + iii) Then
                    mTempSupIntMin = mTempSup(2, cont2 + iii)
                    mIndTempSupMin = temp1
                End If
            End If
            sSol(2) = sSol(2) + 0.5 * (mTempSup(2, cont2 + iii - 1) + mTempSup(2, cont2 + iii)) * deltaX(cont3 + N(dimN) - iii + 1)
            lSol(2) = lSol(2) + deltaX(cont3 + N(dimN) - iii + 1)
        Next iii
        cont2 = cont2 + N(dimN)
        '   sezioni intermedie dell'alletta sopra:
        For ss = 1 To dimMsopra
            'andamenti verticali della temperatura
            cont3 = cont3 - N(dimN - ss) 'ogni ss-esima alletta sopra introduce N(dimN-ss) nodi verticali in meno del condotto
            'i nodi della sezione comune del condotto vanno a rovinare la regolarità della numerazione della temperatura per i nodi 
            'verticali della sezione centrale sopra del condotto. I counter cont3 e temp1 risolvono questo problema
            cont1 = cont1 - (N(2 * dimMsotto + 1 + ss) + N(dimN - ss)) 'cont1 rappresenta il contatore verticale dei nodi del condotto 
            'nella sezione centrale sopra del condotto. Ogni ss-esima aletta comune introduce N(2m+1+ss)+N(dimN-ss) nodi del condotto
            For iii = 1 To N(dimN - ss)
                temp1 = temp1 - 1
                mTempSup(2, cont2 + iii) = temp(temp1)
                mXsup(2, cont2 + iii) = mXsup(2, cont2 + iii - 1) + deltaX(cont3 + N(dimN - ss) + 1 - iii)
                If cliBint(2) = 2 Then
                    If mTempSupIntMin > mTempSup(2, cont2 + iii) Then
                        mTempSupIntMin = mTempSup(2, cont2 + iii)
                        mIndTempSupMin = temp1
                    End If
                End If
                sSol(6) = sSol(6) + 0.5 * (mTempSup(2, cont2 + iii - 1) + mTempSup(2, cont2 + iii)) * deltaX(cont3 + N(dimN - ss) + 1 - iii)
                lSol(6) = lSol(6) + deltaX(cont3 + N(dimN - ss) + 1 - iii)
            Next
            cont2 = cont2 + N(dimN - ss)
            'andamenti verticali della temperatura
            temp1 = temp1 + (cont1 + N(dimN - ss) + 1)
            ' The first upper band's junction row also carries the N(dimN) nodes, as VtoEF and
            ' ScriviTn assume.
            If ss = 1 Then
                temp1 = temp1 + N(dimN)
            End If
            mTempSup(2, cont2 + 1) = temp(temp1)
            mXsup(2, cont2 + 1) = mXsup(2, cont2) + deltaY(cont4 + 1)
            If cliBint(2) = 2 Then
                If mTempSupIntMin > mTempSup(2, cont2 + 1) Then
                    mTempSupIntMin = mTempSup(2, cont2 + 1)
                    mIndTempSupMin = temp1
                End If
            End If
            sPar(6) = sPar(6) + 0.5 * (mTempSup(2, cont2) + mTempSup(2, cont2 + 1)) * deltaY(cont4 + 1)
            lPar(6) = lPar(6) + deltaY(cont4 + 1)
            For j = 2 To M(2 + dimMsotto + ss)
                temp1 = temp1 + (cont1 + 1)
                mTempSup(2, cont2 + j) = temp(temp1)
                mXsup(2, cont2 + j) = mXsup(2, cont2 + j - 1) + deltaY(cont4 + j)
                If cliBint(2) = 2 Then
                    If mTempSupIntMin > mTempSup(2, cont2 + j) Then
                        mTempSupIntMin = mTempSup(2, cont2 + j)
                        mIndTempSupMin = temp1
                    End If
                End If
                sPar(6) = sPar(6) + 0.5 * (mTempSup(2, cont2 + j - 1) + mTempSup(2, cont2 + j)) * deltaY(cont4 + j)
                lPar(6) = lPar(6) + deltaY(cont4 + j)
            Next j
            cont2 = cont2 + M(2 + dimMsotto + ss)
            cont4 = cont4 + M(2 + dimMsotto + ss)
        Next ss
        'tratto relativo alla parete di sinistra:
        cont2 = 0 : temp1 = 0
        mTempSup(0, 0) = temp(temp1)
        mXsup(0, 0) = 0
        If cliBint(0) = 2 Then
            If cliBint(1) = 2 Or cliBint(2) = 2 Then
                If mTempSupIntMin > mTempSup(0, 0) Then
                    mTempSupIntMin = mTempSup(0, 0)
                    mIndTempSupMin = temp1
                End If
            Else
                mTempSupIntMin = mTempSup(0, 0)
                mIndTempSupMin = temp1
            End If
        End If
        'nei cicli for che seguono cont2 rappresenta il counter dei nodi del profilo, temp1 l'indice della temperatura,
        'cont4 il counter verticale e cont3 quello orizzontale.
        cont1 = N(dimMsotto + 1)
        cont4 = 0
        cont3 = 0
        For ss = 1 To dimMsotto
            cont3 = cont3 + N(ss)
        Next
        For ss = 1 To dimMsotto
            'andamenti orizzontali
            For j = 1 To M(2 + ss) - 1
                temp1 = temp1 + (cont1 + 1)
                mTempSup(0, cont2 + j) = temp(temp1)
                mXsup(0, cont2 + j) = mXsup(0, cont2 + j - 1) + deltaY(cont4 + j)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, cont2 + j) Then
                        mTempSupIntMin = mTempSup(0, cont2 + j)
                        mIndTempSupMin = temp1
                    End If
                End If
                sPar(4) = sPar(4) + 0.5 * (mTempSup(0, cont2 + j - 1) + mTempSup(0, cont2 + j)) * deltaY(cont4 + j)
                lPar(4) = lPar(4) + deltaY(cont4 + j)
            Next j
            temp1 = temp1 + (N(dimMsotto + 1 - ss) + cont1 + 1)
            If ss = dimMsotto And M(0) = 0 Then
                temp1 = temp1 + N(0)
            End If
            mTempSup(0, cont2 + M(2 + ss)) = temp(temp1)
            mXsup(0, cont2 + M(2 + ss)) = mXsup(0, cont2 + M(2 + ss) - 1) + deltaY(cont4 + M(2 + ss))
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, cont2 + M(2 + ss)) Then
                    mTempSupIntMin = mTempSup(0, cont2 + M(2 + ss))
                    mIndTempSupMin = temp1
                End If
            End If
            sPar(4) = sPar(4) + 0.5 * (mTempSup(0, cont2 + M(2 + ss) - 1) + mTempSup(0, cont2 + M(2 + ss))) * deltaY(cont4 + M(2 + ss))
            lPar(4) = lPar(4) + deltaY(cont4 + M(2 + ss))
            cont2 = cont2 + M(2 + ss)
            cont4 = cont4 + M(2 + ss)
            'andamenti verticali
            For j = 1 To N(dimMsotto + 1 - ss)
                ' Moving left along the junction row, deltaX is taken from the column right of the
                ' node reached.
                temp1 = temp1 - 1
                mTempSup(0, cont2 + j) = temp(temp1)
                mXsup(0, cont2 + j) = mXsup(0, cont2 + j - 1) + deltaX(N(0) + cont3 + 1 - j)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, cont2 + j) Then
                        mTempSupIntMin = mTempSup(0, cont2 + j)
                        mIndTempSupMin = temp1
                    End If
                End If
                sSol(4) = sSol(4) + 0.5 * (mTempSup(0, cont2 + j - 1) + mTempSup(0, cont2 + j)) * deltaX(N(0) + cont3 + 1 - j)
                lSol(4) = lSol(4) + deltaX(N(0) + cont3 + 1 - j)
            Next
            cont2 = cont2 + N(dimMsotto + 1 - ss)
            cont3 = cont3 - N(dimMsotto + 1 - ss)
            cont1 = cont1 + (N(dimMsotto + 1 - ss) + N(dimMsotto + 1 + ss))
        Next
        ' The M(0) rows exist only when M(0) > 0. Otherwise the wall row follows the last lower
        ' band directly.
        If M(0) > 0 Then
            For j = 1 To M(0) - 1
                temp1 = temp1 + (Ntot + N(dimN) + 1)
                mTempSup(0, cont2 + j) = temp(temp1)
                mXsup(0, cont2 + j) = mXsup(0, cont2 + j - 1) + deltaY(cont4 + j)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, cont2 + j) Then
                        mTempSupIntMin = mTempSup(0, cont2 + j)
                        mIndTempSupMin = temp1
                    End If
                End If
                sPar(0) = sPar(0) + 0.5 * (mTempSup(0, cont2 + j - 1) + mTempSup(0, cont2 + j)) * deltaY(cont4 + j)
                lPar(0) = lPar(0) + deltaY(cont4 + j)
            Next j
            ' The last step into the wall band crosses a row that is wider by N(0).
            temp1 = temp1 + (N(0) + Ntot + N(dimN) + 1)
            mTempSup(0, cont2 + M(0)) = temp(temp1)
            mXsup(0, cont2 + M(0)) = mXsup(0, cont2 + M(0) - 1) + deltaY(cont4 + M(0))
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, cont2 + M(0)) Then
                    mTempSupIntMin = mTempSup(0, cont2 + M(0))
                    mIndTempSupMin = temp1
                End If
            End If
            sPar(0) = sPar(0) + 0.5 * (mTempSup(0, cont2 + M(0) - 1) + mTempSup(0, cont2 + M(0))) * deltaY(cont4 + M(0))
            lPar(0) = lPar(0) + deltaY(cont4 + M(0))
            cont2 = cont2 + M(0)
            cont4 = cont4 + M(0)
        End If

        For iii = 1 To N(0)
            temp1 = temp1 - 1
            mTempSup(0, cont2 + iii) = temp(temp1)
            mXsup(0, cont2 + iii) = mXsup(0, cont2 + iii - 1) + deltaX(N(0) - iii + 1)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, cont2 + iii) Then
                    mTempSupIntMin = mTempSup(0, cont2 + iii)
                    mIndTempSupMin = temp1
                End If
            End If
            sSol(0) = sSol(0) + 0.5 * (mTempSup(0, cont2 + iii - 1) + mTempSup(0, cont2 + iii)) * deltaX(N(0) - iii + 1)
            lSol(0) = lSol(0) + deltaX(N(0) - iii + 1)
        Next iii
        cont2 = cont2 + N(0)
        For j = 1 To M(1)
            temp1 = temp1 + (N(0) + Ntot + N(dimN) + 1)
            mTempSup(0, cont2 + j) = temp(temp1)
            mXsup(0, cont2 + j) = mXsup(0, cont2 + j - 1) + deltaY(cont4 + j)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, cont2 + j) Then
                    mTempSupIntMin = mTempSup(0, cont2 + j)
                    mIndTempSupMin = temp1
                End If
            End If
            sPar(1) = sPar(1) + 0.5 * (mTempSup(0, cont2 + j - 1) + mTempSup(0, cont2 + j)) * deltaY(cont4 + j)
            lPar(1) = lPar(1) + deltaY(cont4 + j)
        Next j
        cont2 = cont2 + M(1)
        cont4 = cont4 + M(1)
        For iii = 1 To N(0)
            temp1 = temp1 + 1
            mTempSup(0, cont2 + iii) = temp(temp1)
            mXsup(0, cont2 + iii) = mXsup(0, cont2 + iii - 1) + deltaX(iii)
            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, cont2 + iii) Then
                    mTempSupIntMin = mTempSup(0, cont2 + iii)
                    mIndTempSupMin = temp1
                End If
            End If
            sSol(3) = sSol(3) + 0.5 * (mTempSup(0, cont2 + iii - 1) + mTempSup(0, cont2 + iii)) * deltaX(iii)
            lSol(3) = lSol(3) + deltaX(iii)
        Next iii
        cont2 = cont2 + N(0)
        If M(2) > 0 Then
            For j = 1 To M(2)
                temp1 = temp1 + (Ntot + N(dimN) + 1)
                mTempSup(0, cont2 + j) = temp(temp1)
                mXsup(0, cont2 + j) = mXsup(0, cont2 + j - 1) + deltaY(cont4 + j)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, cont2 + j) Then
                        mTempSupIntMin = mTempSup(0, cont2 + j)
                        mIndTempSupMin = temp1
                    End If
                End If
                sPar(3) = sPar(3) + 0.5 * (mTempSup(0, cont2 + j - 1) + mTempSup(0, cont2 + j)) * deltaY(cont4 + j)
                lPar(3) = lPar(3) + deltaY(cont4 + j)
            Next j
            cont2 = cont2 + M(2)
            cont4 = cont4 + M(2)
        End If
        cont3 = N(0) : cont1 = Ntot
        For ss = 1 To dimMsopra
            cont1 = cont1 - (N(2 * dimMsotto + 1 + ss) + N(dimN - ss))
            For iii = 1 To N(2 * dimMsotto + 1 + ss)
                temp1 = temp1 + 1
                mTempSup(0, cont2 + iii) = temp(temp1)
                mXsup(0, cont2 + iii) = mXsup(0, cont2 + iii - 1) + deltaX(cont3 + iii)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, cont2 + iii) Then
                        mTempSupIntMin = mTempSup(0, cont2 + iii)
                        mIndTempSupMin = temp1
                    End If
                End If
                sSol(7) = sSol(7) + 0.5 * (mTempSup(0, cont2 + iii - 1) + mTempSup(0, cont2 + iii)) * deltaX(cont3 + iii)
                lSol(7) = lSol(7) + deltaX(cont3 + iii)
            Next
            cont2 = cont2 + N(2 * dimMsotto + 1 + ss)
            cont3 = cont3 + N(2 * dimMsotto + 1 + ss)
            For j = 1 To M(2 + dimMsotto + ss)
                temp1 = temp1 + (cont1 + 1)
                ' The first row of each upper band is wider by N(dimN-ss), and by N(dimN) too for
                ' the first band, so the first upward step must skip those nodes as well.
                If j = 1 Then
                    temp1 = temp1 + N(dimN - ss)
                    If ss = 1 Then temp1 = temp1 + N(dimN)
                End If
                mTempSup(0, cont2 + j) = temp(temp1)
                mXsup(0, cont2 + j) = mXsup(0, cont2 + j - 1) + deltaY(cont4 + j)
                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, cont2 + j) Then
                        mTempSupIntMin = mTempSup(0, cont2 + j)
                        mIndTempSupMin = temp1
                    End If
                End If
                sPar(7) = sPar(7) + 0.5 * (mTempSup(0, cont2 + j - 1) + mTempSup(0, cont2 + j)) * deltaY(cont4 + j)
                lPar(7) = lPar(7) + deltaY(cont4 + j)
            Next
            cont2 = cont2 + M(2 + dimMsotto + ss)
            cont4 = cont4 + M(2 + dimMsotto + ss)
        Next
    End Sub

    ''' <summary>
    ''' Turns the surface integrals into heat flows. Each term is h*(Tair*L - integral of T dl),
    ''' i.e. h times the integral of (Tair - Tsurf). Example: h = 7.7, Tair = 20, L = 0.5 and an
    ''' integral of 9.5 give 7.7*(10 - 9.5) = 3.85.
    ''' </summary>
    Protected Overrides Sub CalcPsi(cliTemp() As Double, cliBint() As Integer, Upar As Double, Usol As Double, Upar2 As Double, Usol2 As Double, lPar() As Double, sPar() As Double, lSol() As Double, sSol() As Double)
        Dim FluxU(4) As Double                ' variabi temporanee per il calcolo del flusso
        Dim FluxL(4) As Double
        FluxL(1) = (cliTemp(1) * lPar(5) - sPar(5)) * hv(1) + (cliTemp(1) * lSol(5) - sSol(5)) * ho(1)
        FluxU(1) = (cliTemp(1) * lSol(1) - sSol(1)) * ho(1)
        FluxL(2) = (cliTemp(2) * lPar(6) - sPar(6)) * hv(2) + (cliTemp(2) * lSol(6) - sSol(6)) * ho(2)
        FluxU(2) = (cliTemp(2) * lSol(2) - sSol(2)) * ho(2)
        FluxL(0) = (cliTemp(0) * lSol(4) - sSol(4)) * ho(0) + (cliTemp(0) * lPar(4) - sPar(4)) * hv(0)
        ' The lPar(1) segment is shared by the lower and upper halves of the wall. Half of its
        ' term goes into FluxU(0) and half into FluxU(3), and the lengths passed below use
        ' 0.5*lPar(1) the same way.
        FluxU(0) = (cliTemp(0) * lSol(0) - sSol(0)) * ho(0) + (cliTemp(0) * lPar(0) - sPar(0)) * hv(0) + 0.5 * (cliTemp(0) * lPar(1) - sPar(1)) * hv(0)
        FluxL(3) = (cliTemp(0) * lSol(7) - sSol(7)) * ho(0) + (cliTemp(0) * lPar(7) - sPar(7)) * hv(0)
        FluxU(3) = (cliTemp(0) * lSol(3) - sSol(3)) * ho(0) + (cliTemp(0) * lPar(3) - sPar(3)) * hv(0) + 0.5 * (cliTemp(0) * lPar(1) - sPar(1)) * hv(0)

        Dim tminimo, Tmedio, tgrande, Bpar1, Bpar2, altezza As Double
        'tminimo variabile che individua la minor temperatura tra i bordo verticale della parete centrale e l'asse YCT del condotto
        'Tmedio è la temperatura media tra gli altri due bordi della parete centrale
        'tgrande è la maggiore delle temperature dei bordi trani dell'aletta centrale superiore di sinistra
        'Bpar1 e Bpar2 sono il peso della prima cella relativa ai bordi orizzontali della parete centrale
        'altezza è la differenza tra gli spessori estremi della parete
        Bpar1 = 1.0 : Bpar2 = 1.0
        altezza = mSpessX(2 * dimMsotto + 2 * dimMsopra + 1) - mSpessX(0)
        ' The branches cover the six cases where one or two entries of cliBint are 2. When all or
        ' none are, no branch runs: FlInt1, FlInt2, FlEst1 and FlEst2 keep their earlier values,
        ' and mBtr comes out as 1.
        If cliBint(0) < 2 And cliBint(1) < 2 And cliBint(2) = 2 Then
            'parete centrale di ingresso
            Tmedio = cliTemp(2)
            tminimo = Math.Min(cliTemp(0), cliTemp(1))
            tgrande = Math.Max(cliTemp(0), cliTemp(1))
            ' The side at the lower temperature gets weight 1, the other (Tmedio -
            ' tgrande)/(Tmedio - tminimo). Example: Tmedio 20 with sides at 0 and 5 gives 1 and
            ' 15/20 = 0.75. Equal sides both get 1.
            If cliTemp(0) = tminimo Then
                Bpar1 = 1.0
            Else
                Bpar1 = (Tmedio - tgrande) / (Tmedio - tminimo)
            End If
            If cliTemp(1) = tminimo Then
                Bpar2 = 1.0
            Else
                Bpar2 = (Tmedio - tgrande) / (Tmedio - tminimo)
            End If
            FlInt1 = New ClsFlusso(Tmedio - tminimo, FluxL(2), lPar(6), Upar2, Bpar1, 0, 0) 'flusso sul bordo sinistro
            FlInt2 = New ClsFlusso(Tmedio - tminimo, FluxU(2), lSol(2), Usol, Bpar2, 0, 0) ' flusso sul bordo destro 
            FlEst1 = New ClsFlusso(Tmedio - tminimo, -FluxU(0) - FluxL(0) - FluxU(3) - FluxL(3), lPar(7) + lPar(0) + lPar(1) + lPar(3), Upar2, Bpar1, 0, 0)
            FlEst2 = New ClsFlusso(Tmedio - tminimo, -FluxL(1) - FluxU(1), lSol(1) + altezza, Usol, Bpar2, 0, 0)
        End If
        If cliBint(0) < 2 And cliBint(1) = 2 And cliBint(2) < 2 Then
            'parete centrale superiore
            Tmedio = cliTemp(1)
            tminimo = Math.Min(cliTemp(0), cliTemp(2))
            tgrande = Math.Max(cliTemp(0), cliTemp(2))
            If cliTemp(0) = tminimo Then
                Bpar1 = 1.0
            Else
                Bpar1 = (Tmedio - tgrande) / (Tmedio - tminimo)
            End If
            If cliTemp(2) = tminimo Then
                Bpar2 = 1.0
            Else
                Bpar2 = (Tmedio - tgrande) / (Tmedio - tminimo)
            End If
            FlInt1 = New ClsFlusso(Tmedio - tminimo, FluxL(1), lPar(5), Upar, Bpar1, 0, 0)
            FlInt2 = New ClsFlusso(Tmedio - tminimo, FluxU(1), lSol(1), Usol, Bpar2, 0, 0)
            FlEst1 = New ClsFlusso(Tmedio - tminimo, -FluxU(0) - FluxL(0) - FluxU(3) - FluxL(3), lPar(4) + lPar(0) + lPar(1) + lPar(3), Upar, Bpar1, 0, 0)
            FlEst2 = New ClsFlusso(Tmedio - tminimo, -FluxL(2) - FluxU(2), lSol(2) + altezza, Usol, Bpar2, 0, 0)
        End If
        If cliBint(0) < 2 And cliBint(1) = 2 And cliBint(2) = 2 Then
            'parete centrale intermedia
            Tmedio = (cliTemp(1) + cliTemp(2)) / 2.0
            tminimo = cliTemp(0)
            ' In the two-sided cases Bpar1 and Bpar2 stay at 1.
            FlInt1 = New ClsFlusso(Tmedio - tminimo, FluxL(1) + FluxU(1), lPar(5), Upar, Bpar1, 0, 0)
            FlInt2 = New ClsFlusso(Tmedio - tminimo, FluxL(2) + FluxU(2), lPar(6), Upar2, Bpar2, 0, 0)
            FlEst1 = New ClsFlusso(Tmedio - tminimo, -FluxU(0) - FluxL(0), lPar(4) + lPar(0) + 0.5 * lPar(1), Upar, Bpar1, 0, 0)
            FlEst2 = New ClsFlusso(Tmedio - tminimo, -FluxU(3) - FluxL(3), lPar(7) + lPar(3) + 0.5 * lPar(1), Upar2, Bpar2, 0, 0)
        End If
        If cliBint(0) = 2 And cliBint(1) < 2 And cliBint(2) < 2 Then
            'parete centrale di uscita
            Tmedio = cliTemp(0)
            tminimo = Math.Min(cliTemp(1), cliTemp(2))
            tgrande = Math.Max(cliTemp(1), cliTemp(2))
            If cliTemp(1) = tminimo Then
                Bpar1 = 1.0
            Else
                Bpar1 = (Tmedio - tgrande) / (Tmedio - tminimo)
            End If
            If cliTemp(2) = tminimo Then
                Bpar2 = 1.0
            Else
                Bpar2 = (Tmedio - tgrande) / (Tmedio - tminimo)
            End If
            FlInt1 = New ClsFlusso(Tmedio - tminimo, FluxU(0) + FluxL(0), lPar(4) + lPar(0) + 0.5 * lPar(1), Upar, Bpar1, 0, 0)
            FlInt2 = New ClsFlusso(Tmedio - tminimo, FluxU(3) + FluxL(3), lPar(7) + lPar(3) + 0.5 * lPar(1), Upar2, Bpar2, 0, 0)
            FlEst1 = New ClsFlusso(Tmedio - tminimo, -FluxL(1) - FluxU(1), lPar(5), Upar, Bpar1, 0, 0)
            FlEst2 = New ClsFlusso(Tmedio - tminimo, -FluxL(2) - FluxU(2), lPar(6), Upar2, Bpar2, 0, 0)
        End If
        If cliBint(0) = 2 And cliBint(1) < 2 And cliBint(2) = 2 Then
            'parete centrale intermedia
            Tmedio = (cliTemp(0) + cliTemp(2)) / 2.0
            tminimo = cliTemp(1)
            FlInt1 = New ClsFlusso(Tmedio - tminimo, FluxU(0) + FluxL(0) + FluxU(3) + FluxL(3), lPar(4) + lPar(3) + lPar(1) + lPar(0), Upar, Bpar1, 0, 0)
            FlInt2 = New ClsFlusso(Tmedio - tminimo, FluxL(2) + FluxU(2), lSol(2) + altezza, Usol, Bpar2, 0, 0)
            FlEst1 = New ClsFlusso(Tmedio - tminimo, -FluxL(1), lPar(5), Upar, Bpar1, 0, 0)
            FlEst2 = New ClsFlusso(Tmedio - tminimo, -FluxU(1), lSol(1), Usol, Bpar2, 0, 0)
        End If
        If cliBint(0) = 2 And cliBint(1) = 2 And cliBint(2) < 2 Then
            'parete centrale intermedia
            Tmedio = (cliTemp(0) + cliTemp(1)) / 2.0
            tminimo = cliTemp(2)
            FlInt1 = New ClsFlusso(Tmedio - tminimo, FluxU(0) + FluxL(0) + FluxL(3) + FluxU(3), lPar(7) + lPar(3) + lPar(1) + lPar(0), Upar2, Bpar1, 0, 0)
            FlInt2 = New ClsFlusso(Tmedio - tminimo, FluxL(1) + FluxU(1), lSol(1) + altezza, Usol, Bpar2, 0, 0)
            FlEst1 = New ClsFlusso(Tmedio - tminimo, -FluxL(2), lPar(6), Upar2, Bpar1, 0, 0)
            FlEst2 = New ClsFlusso(Tmedio - tminimo, -FluxU(2), lSol(2), Usol, Bpar2, 0, 0)
        End If
        'chiudo la cavitò senza flusso: richiudo la cavità senza flusso di calore, preferisco la sezione sopra in quanto più numerosa
        If Bpar2 < 1 Then mBtr = Bpar2 Else mBtr = Bpar1
    End Sub

    ''' <summary>
    ''' Per horizontal band: mSpessY is the y of its top. mSpessY1 is the y that splits its plain
    ''' rows from its fin row. mB0 and mB1 are the element and node offsets below it, and mNl is its
    ''' row width in elements. mSpessX holds the x of the fin edges. VtoEF reads all of these.
    ''' </summary>
    Protected Overrides Sub CalcSpess()
        ' cont is a local Integer, so it starts at 0.
        Dim cont, ss As Integer
        ReDim mSpessY(3 + dimMsotto + dimMsopra), mSpessY1(3 + dimMsotto + dimMsopra), mB0(3 + dimMsotto + dimMsopra), mB1(3 + dimMsotto + dimMsopra), mNl(3 + dimMsotto + dimMsopra)
        mSpessY(0) = 0
        mB0(0) = 0 : mB1(0) = 0 : mNl(1) = N(dimMsotto + 1)
        For i = 1 To dimMsotto
            mSpessY(i) = mSpessY(i - 1)
            For j = 1 To M(2 + i)
                mSpessY(i) = mSpessY(i) + deltaY(cont + j)
            Next
            ' In lower bands the fin row is the last element row, one deltaY below the top.
            mSpessY1(i) = mSpessY(i) - deltaY(cont + M(2 + i))
            cont = cont + M(2 + i)
            mB0(i) = mB0(i - 1) + (M(2 + i) * mNl(i))
            ' Nodes per row are the element width plus one.
            mB1(i) = mB1(i - 1) + (M(2 + i) * (mNl(i) + 1))
            mNl(i + 1) = mNl(i) + N(dimMsotto + 1 + i) + N(dimMsotto + 1 - i)

        Next
        'trattazione della parete centrale:
        For ss = 0 To 2
            mSpessY(dimMsotto + 1 + ss) = mSpessY(dimMsotto + ss)
            For j = 1 To M(ss)
                mSpessY(dimMsotto + 1 + ss) = mSpessY(dimMsotto + 1 + ss) + deltaY(cont + j)
            Next j
            mSpessY1(dimMsotto + 1 + ss) = mSpessY(dimMsotto + 1 + ss)
            ' With M(0) = 0 there is no row to step back over; deltaY(cont + 0) would belong to
            ' the band below.
            If ss = 0 Then
                If M(0) > 0 Then
                    mSpessY1(dimMsotto + 1 + ss) = mSpessY(dimMsotto + 1 + ss) - deltaY(cont + M(ss))
                End If
            End If
            ' For the wall's top band, mSpessY1 points one row into the first upper band, because
            ' upper bands have their fin row first.
            If ss = 2 Then
                mSpessY1(dimMsotto + 1 + ss) = mSpessY(dimMsotto + 1 + ss) + deltaY(cont + M(ss) + 1)
            End If
            cont = cont + M(ss)
            If ss = 0 Then
                mB0(dimMsotto + 1) = mB0(dimMsotto) + M(0) * (Ntot + N(dimN))
                mB1(dimMsotto + 1) = mB1(dimMsotto) + M(0) * (Ntot + N(dimN) + 1)
            Else
                If ss = 1 Then
                    mB0(dimMsotto + 2) = mB0(dimMsotto + 1) + M(1) * (N(0) + Ntot + N(dimN))
                    mB1(dimMsotto + 2) = mB1(dimMsotto + 1) + (M(1) + 1) * (N(0) + Ntot + N(dimN) + 1)
                Else
                    mB0(dimMsotto + 3) = mB0(dimMsotto + 2) + M(2) * (Ntot + N(dimN))
                    mB1(dimMsotto + 3) = mB1(dimMsotto + 2) + M(2) * (Ntot + N(dimN) + 1)
                End If
            End If
        Next ss
        mNl(3 + dimMsotto) = Ntot
        For ss = 1 To dimMsopra
            mSpessY(3 + dimMsotto + ss) = mSpessY(3 + dimMsotto + ss - 1)
            For j = 1 To M(2 + dimMsotto + ss)
                mSpessY(3 + dimMsotto + ss) = mSpessY(3 + dimMsotto + ss) + deltaY(cont + j)
            Next
            ' Upper bands: the fin row is the first element row, so the split lies one deltaY
            ' above the band's base.
            mSpessY1(3 + dimMsotto + ss - 1) = mSpessY(3 + dimMsotto + ss - 1) + deltaY(cont + 1)
            cont = cont + M(2 + dimMsotto + ss)
            mNl(3 + dimMsotto + ss) = mNl(3 + dimMsotto + ss - 1) - (N(2 * dimMsotto + 1 + ss) + N(dimN - ss))
            mB0(3 + dimMsotto + ss) = mB0(3 + dimMsotto + ss - 1) + (M(2 + dimMsotto + ss) * (mNl(3 + dimMsotto + ss)))
            mB1(3 + dimMsotto + ss) = mB1(3 + dimMsotto + ss - 1) + (M(2 + dimMsotto + ss) * (mNl(3 + dimMsotto + ss) + 1))
        Next
        ReDim mSpessX(2 * dimMsotto + 2 * dimMsopra + 1 + 1)
        'riempimento di mSpessX (spessori)
        For j = 1 To N(0)
            mSpessX(0) = mSpessX(0) + deltaX(j)
        Next
        cont = N(0)
        mSpessX(1) = mSpessX(0)
        For ss = 1 To 2 * dimMsotto
            For j = 1 To N(ss)
                mSpessX(ss) = mSpessX(ss) + deltaX(cont + j)
            Next
            cont = cont + N(ss)
            mSpessX(ss + 1) = mSpessX(ss)
        Next
        ' The upper fin columns are measured again from the N(0) edge, so the value left here by
        ' the lower loop is overwritten.
        mSpessX(2 * dimMsotto + 1) = mSpessX(0)
        cont = N(0)
        For ss = 1 To 2 * dimMsopra + 1
            For j = 1 To N(2 * dimMsotto + 1 + ss)
                mSpessX(2 * dimMsotto + ss) = mSpessX(2 * dimMsotto + ss) + deltaX(cont + j)
            Next
            cont = cont + N(2 * dimMsotto + 1 + ss)
            mSpessX(2 * dimMsotto + ss + 1) = mSpessX(2 * dimMsotto + ss)
        Next
        For j = 1 To N(dimN)
            mSpessX(2 * dimMsotto + 2 * dimMsopra + 2) = mSpessX(2 * dimMsotto + 2 * dimMsopra + 2) + deltaX(cont + j)
        Next
    End Sub

    ''' <summary>
    ''' Finds the element holding (x, y): y picks the band, then XtoJ gives index, origin and width
    ''' along each axis. The branches are inclusive at both ends and tested in order, so a y on a
    ''' band boundary goes to the lower band.
    ''' </summary>
    Public Overrides Function VtoEF(x As Double, y As Double, bTipo As Byte) As StrVettToMat

        Dim cont0, cont1 As Integer 'contatori temporanei
        Dim xtemp(2) As Double 'variabile temporanea contenente i risultati di XtoJ
        Dim t As Double

        VtoEF.te = New Double(2, 2) {}
        t = y 'this is a temporary variable that helps to find the right entries to convert a spatial coordinate (x,y) of the rectilinear coordinate system into the space of the triangle-like domain. 
        If t >= mSpessY(0) And t <= mSpessY(dimMsotto) Then    'sotto le alette del condotto ( a non-uniform triangle)
            'zero è il numero di elementi lungo M,N della cella centrale sotto.
            cont0 = N(0)
            For j = 1 To dimMsotto
                cont0 = cont0 + N(j)
            Next
            cont1 = 0
            For j = 1 To dimMsotto
                ' The plain rows of lower band j lie in [mSpessY(j-1), mSpessY1(j)). Its last row,
                ' next to the fin, lies in [mSpessY1(j), mSpessY(j)) and is wider by
                ' N(dimMsotto+1-j).
                If y >= mSpessY(j - 1) And y < mSpessY1(j) Then
                    'caso di fasce senza alette
                    VtoEF.nLargh = mNl(j) : VtoEF.b0 = mB0(j - 1) : VtoEF.b1 = mB1(j - 1)
                    xtemp = XtoJ(x, mSpessX(dimMsotto + 1 - j), mNl(j), cont0, deltaX)
                    VtoEF.j = xtemp(0) : VtoEF.x0 = xtemp(1) : VtoEF.dx = xtemp(2)
                    xtemp = XtoJ(y, mSpessY(j - 1), M(2 + j), cont1, deltaY)
                    VtoEF.i = xtemp(0) : VtoEF.y0 = xtemp(1) : VtoEF.dy = xtemp(2)
                    Exit For
                ElseIf y >= mSpessY1(j) And y < mSpessY(j) Then
                    'caso di fasce con alette
                    VtoEF.nLargh = mNl(j) + N(dimMsotto + 1 - j)
                    ' With M(0) = 0 that last row joins the full-width wall row, which adds N(0).
                    If j = dimMsotto And M(0) = 0 Then
                        VtoEF.nLargh += N(0)
                    End If
                    ' The offsets skip the band's M(2+j)-1 plain rows: mNl(j) elements and
                    ' mNl(j)+1 nodes each.
                    VtoEF.b0 = mB0(j - 1) + (mNl(j) * (M(2 + j) - 1))
                    VtoEF.b1 = mB1(j - 1) + ((mNl(j) + 1) * (M(2 + j) - 1))
                    xtemp = XtoJ(x, mSpessX(dimMsotto + 1 - j), mNl(j), cont0, deltaX)
                    VtoEF.j = xtemp(0) : VtoEF.x0 = xtemp(1) : VtoEF.dx = xtemp(2)
                    xtemp = XtoJ(y, mSpessY1(j), M(2 + j), cont1, deltaY)
                    VtoEF.i = xtemp(0) : VtoEF.y0 = xtemp(1) : VtoEF.dy = xtemp(2)
                    Exit For


                End If
                ' Going up, bands narrow on the left, so the start column moves right by the fin
                ' width.
                cont0 = cont0 - N(dimMsotto + 1 - j)
                cont1 = cont1 + M(2 + j)
            Next
        ElseIf t >= mSpessY(dimMsotto) And t <= mSpessY1(dimMsotto + 1) Then 'zona seconda (la sezione centrale)
            VtoEF.nLargh = Ntot + N(dimN) : VtoEF.b0 = mB0(dimMsotto) : VtoEF.b1 = mB1(dimMsotto)
            xtemp = XtoJ(x, mSpessX(0), Ntot + N(dimN), N(0), deltaX)
            VtoEF.j = xtemp(0) : VtoEF.x0 = xtemp(1) : VtoEF.dx = xtemp(2)
            xtemp = XtoJ(y, mSpessY(dimMsotto), M(0), MtotSotto, deltaY)
            VtoEF.i = xtemp(0) : VtoEF.y0 = xtemp(1) : VtoEF.dy = xtemp(2)
        ElseIf t >= mSpessY1(dimMsotto + 1) And t <= mSpessY(dimMsotto + 1) Then 'tratto intermedio
            VtoEF.nLargh = N(0) + Ntot + N(dimN)
            VtoEF.b0 = mB0(dimMsotto) + ((M(0) - 1) * (Ntot + N(dimN)))
            VtoEF.b1 = mB1(dimMsotto) + ((M(0) - 1) * (Ntot + N(dimN) + 1))
            xtemp = XtoJ(x, mSpessX(0), Ntot + N(dimN), N(0), deltaX)
            VtoEF.j = xtemp(0) : VtoEF.x0 = xtemp(1) : VtoEF.dx = xtemp(2)
            xtemp = XtoJ(y, mSpessY1(dimMsotto + 1), M(0), MtotSotto, deltaY)
            VtoEF.i = xtemp(0) : VtoEF.y0 = xtemp(1) : VtoEF.dy = xtemp(2)
        ElseIf t >= mSpessY(dimMsotto + 1) And t <= mSpessY(dimMsotto + 2) Then 'tratto centrale
            VtoEF.nLargh = N(0) + Ntot + N(dimN)
            VtoEF.b0 = mB0(dimMsotto + 1) : VtoEF.b1 = mB1(dimMsotto + 1)
            xtemp = XtoJ(x, 0, N(0) + Ntot + N(dimN), 0, deltaX)
            VtoEF.j = xtemp(0) : VtoEF.x0 = xtemp(1) : VtoEF.dx = xtemp(2)
            xtemp = XtoJ(y, mSpessY(dimMsotto + 1), M(1), MtotSotto + M(0), deltaY)
            VtoEF.i = xtemp(0) : VtoEF.y0 = xtemp(1) : VtoEF.dy = xtemp(2)
        ElseIf t >= mSpessY(dimMsotto + 2) And t <= mSpessY1(dimMsotto + 2) Then 'tratto a dx della parete centrale
            VtoEF.nLargh = Ntot + N(dimN)
            VtoEF.b0 = mB0(dimMsotto + 2) : VtoEF.b1 = mB1(dimMsotto + 2) - (Ntot + N(dimN) + 1)
            xtemp = XtoJ(x, mSpessX(0), Ntot + N(dimN), N(0), deltaX)
            VtoEF.j = xtemp(0) : VtoEF.x0 = xtemp(1) : VtoEF.dx = xtemp(2)
            xtemp = XtoJ(y, mSpessY(dimMsotto + 2), M(2), MtotSotto + M(0) + M(1), deltaY)
            VtoEF.i = xtemp(0) : VtoEF.y0 = xtemp(1) : VtoEF.dy = xtemp(2)
        ElseIf t >= mSpessY1(dimMsotto + 2) And t <= mSpessY(dimMsotto + 3) Then 'tratto intermedio
            VtoEF.nLargh = Ntot + N(dimN)
            VtoEF.b0 = mB0(dimMsotto + 2) : VtoEF.b1 = mB1(dimMsotto + 2) - (Ntot + N(dimN) + 1)
            xtemp = XtoJ(x, mSpessX(0), Ntot + N(dimN), N(0), deltaX)
            VtoEF.j = xtemp(0) : VtoEF.x0 = xtemp(1) : VtoEF.dx = xtemp(2)
            xtemp = XtoJ(y, mSpessY1(dimMsotto + 2), M(2), MtotSotto + M(0) + M(1), deltaY)
            VtoEF.i = xtemp(0) : VtoEF.y0 = xtemp(1) : VtoEF.dy = xtemp(2)
        ElseIf t >= mSpessY(dimMsotto + 3) And t <= mSpessY(dimMsotto + 3 + dimMsopra) Then
            'zona sopra le alette (anch'essa triangular)
            cont0 = N(0)
            cont1 = MtotSotto + M(0) + M(1) + M(2)
            For j = 1 To dimMsopra
                cont0 = cont0 + N(2 * dimMsotto + 1 + j)
                If y >= mSpessY(3 + dimMsotto + j - 1) And y < mSpessY1(3 + dimMsotto + j - 1) Then
                    ' The first row of upper band j is wider by N(dimN-j), and the first band's
                    ' also by N(dimN).
                    VtoEF.nLargh = mNl(3 + dimMsotto + j) + N(dimN - j)
                    If j = 1 Then
                        VtoEF.nLargh += N(dimN)
                    End If
                    VtoEF.b0 = mB0(2 + dimMsotto + j)
                    VtoEF.b1 = mB1(2 + dimMsotto + j) - (mNl(3 + dimMsotto + j) + N(dimN - j) + 1)
                    If j = 1 Then
                        VtoEF.b1 = VtoEF.b1 - N(dimN)
                    End If
                    xtemp = XtoJ(x, mSpessX(2 * dimMsotto + j), mNl(3 + dimMsotto + j), cont0, deltaX)
                    VtoEF.j = xtemp(0) : VtoEF.x0 = xtemp(1) : VtoEF.dx = xtemp(2)
                    xtemp = XtoJ(y, mSpessY(3 + dimMsotto + j - 1), M(2 + dimMsotto + j), cont1, deltaY)
                    VtoEF.i = xtemp(0) : VtoEF.y0 = xtemp(1) : VtoEF.dy = xtemp(2)
                    Exit For
                ElseIf y >= mSpessY1(3 + dimMsotto + j - 1) And y < mSpessY(3 + dimMsotto + j) Then
                    VtoEF.nLargh = mNl(3 + dimMsotto + j)
                    VtoEF.b0 = mB0(2 + dimMsotto + j) : VtoEF.b1 = mB1(2 + dimMsotto + j) - (mNl(3 + dimMsotto + j) + 1)
                    xtemp = XtoJ(x, mSpessX(2 * dimMsotto + j), mNl(3 + dimMsotto + j), cont0, deltaX)
                    VtoEF.j = xtemp(0) : VtoEF.x0 = xtemp(1) : VtoEF.dx = xtemp(2)
                    xtemp = XtoJ(y, mSpessY(3 + dimMsotto + j - 1), M(2 + dimMsotto + j), cont1, deltaY)
                    VtoEF.i = xtemp(0) : VtoEF.y0 = xtemp(1) : VtoEF.dy = xtemp(2)
                    Exit For
                End If
                cont1 = cont1 + M(2 + dimMsotto + j)
            Next
        End If
        ScriviVett(VtoEF, bTipo)
    End Function

    ''' <summary>
    ''' Sizes deltaX and deltaY to the element counts per axis, lambda and mu1 to the element count
    ''' cent, and mNmat to the node count. A row of w elements has w+1 nodes; that is the only
    ''' difference between the cent and mNmat loops. Example: 3 rows of 4 elements add 12 to cent
    ''' and 15 to mNmat. The per-band counts must match IndToCoord, CalcSpess and the ScriviMat
    ''' counters.
    ''' </summary>
    Public Overrides Sub Ridim()
        'dimensionamento dei vettori
        Dim cent, ii As Integer
        ReDim deltaX(N(0) + Ntot + N(dimN)), deltaY(M(0) + M(1) + M(2) + MtotSopra + MtotSotto)
        'calcolo della dimensione dei vettori lambda, mu1,mu2
        '
        'parte sotto
        cent = M(0) * (Ntot + N(dimN))
        cent = cent + M(1) * (N(0) + Ntot + N(dimN))
        cent = cent + M(2) * (Ntot + N(dimN))
        ii = Ntot
        For i = 0 To dimMsotto - 1
            ' Lower bands are counted from the wall outwards; each drops one fin on each side.
            ii = ii - (N(1 + i) + N(2 * dimMsotto + 1 - i))
            cent = cent + M(dimMsotto + 2 - i) * ii
        Next i

        ' parte sopra
        ii = Ntot
        For ss = 0 To dimMsopra - 1
            ii = ii - (N(2 * dimMsotto + 2 + ss) + N(dimN - 1 - ss))
            cent = cent + M(dimMsotto + 3 + ss) * ii
        Next ss

        ' ReDim with upper bound cent gives cent+1 slots, indices 0 to cent.
        ReDim lambda(cent), mu1(cent)
        mNmat = M(0) * (Ntot + N(dimN) + 1)
        mNmat += (M(1) + 1) * (N(0) + Ntot + N(dimN) + 1)
        mNmat += M(2) * (Ntot + N(dimN) + 1)
        ii = Ntot
        For i = 0 To dimMsotto - 1
            ii = ii - (N(1 + i) + N(2 * dimMsotto + 1 - i))
            mNmat += M(dimMsotto + 2 - i) * (ii + 1)
        Next i

        ' parte sopra
        ii = Ntot
        For ss = 0 To dimMsopra - 1
            ii = ii - (N(2 * dimMsotto + 2 + ss) + N(dimN - 1 - ss))
            mNmat += M(dimMsotto + 3 + ss) * (ii + 1)
        Next ss
    End Sub

    ''' <summary>
    ''' btipo = 1 sets all four pairs to hP. Otherwise only indices 0 to 2 are written, and ho(0)
    ''' always equals hv(0).
    ''' </summary>
    Protected Overrides Sub ScriviHsup(Bint() As Integer, val() As Double, btipo As Byte)
        'definizione delle HVi e HOi per le alette e per la parete centrale
        Dim i As Integer
        If btipo = 1 Then
            For i = 0 To 3
                hv(i) = hP
                ho(i) = hP
            Next
        Else

            'parete centrale della sezione sopra:
            If Bint(0) = 0 Then
                hv(0) = he
            Else
                hv(0) = hiV
            End If
            ho(0) = hv(0)
            'alletta centrale inferiore:
            If Bint(1) = 0 Then
                hv(1) = he
                ho(1) = he
            Else
                hv(1) = hiV
                ' This is >= but fin 2 uses >: when val(1) = val(2), fin 1 takes hiOa and fin 2
                ' takes hiOb.
                If val(1) >= val(2) Then
                    ho(1) = hiOa
                Else
                    ho(1) = hiOb
                End If
            End If
            'alletta centrale superiore:
            If Bint(2) = 0 Then
                hv(2) = he
                ho(2) = he
            Else
                hv(2) = hiV
                If val(1) > val(2) Then
                    ho(2) = hiOa
                Else
                    ho(2) = hiOb
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Assembles the matrix band by band, bottom to top, through the ScriviMat helpers. cont1
    ''' counts element rows, nill the element offset and NelC2 the node offset. Every call receives
    ''' the current offsets, so the calls and counter updates must stay in this order.
    ''' </summary>
    Protected Overrides Sub ScriviMat(bTipo As Byte)
        Dim NelV1, NelV2, NelV3, nill As Integer
        Dim cont1, NelC2 As Integer
        'cont1 contatore delle righe verso y

        '***************************************************************
        '
        '       write of the diagonal part of the matrix
        '
        'dove NelV1 è il numero di elementi verticali della prima sezione sotto. I corrispondenti nella seconda sezione sono Ntot+N(dimN)+1
        'NelV2 e NelV3 sono i contatori degli elementi delle finestre verso xneg e verso xpos
        NelV1 = N(dimMsotto + 1)
        NelV2 = N(1) : NelV3 = N(2 * dimMsotto + 1)
        For i = 2 To dimMsotto
            NelV2 = NelV2 + N(i)
            NelV3 = NelV3 + N(2 * dimMsotto + 2 - i)
        Next


        ' The first band's rows have NelV1 elements, with N(0)+NelV2 columns to their left.
        ScriviMatSotto(NelV1, N(0) + NelV2, 0, 0, 0, 0.0, hv(0), hv(1), bTipo)    'scritura della prima diagonale.
        '****   download of the second, third, fourth diagonal


        cont1 = 0
        For j = 1 To dimMsotto - 1
            '1) righe i cui nodi sono interni (contro l'ho(1) dell'aletta di sotto e quella di sopra)
            ScriviMatInt(1, M(2 + j) - 2, NelV1, NelV1, NelV1, N(0) + NelV2, cont1, NelC2, nill, hv(0), hv(1), bTipo)
            '2) riga che confina: con la cella inferiore della sezione sopra (anch'essa verso xneg) e la limite superiore (quella in mezzo alle due)
            '   ad essa possono scorrere sia le alette che le celle verso xneg e quelle verso xpos
            ScriviMatInt(M(2 + j) - 1, M(2 + j) - 1, NelV1, NelV1, NelV1 + N(dimMsotto + 1 - j), N(0) + NelV2, cont1, NelC2, nill, hv(0), hv(1), bTipo)

            'le stringhe che seguono continuano soltanto un contasegni che serve per piazzare in modo corretto gli elementi matrice
            cont1 = cont1 + M(2 + j) 'serve a contare le righe della sezione sotto
            ' nill and NelC2 advance in two steps around the band-edge call: first to the start of
            ' the band's last row, then past that row once the call is done. Per band the net step
            ' is M(2+j)*NelV1 elements and M(2+j)*(NelV1+1) nodes, the same amounts mB0 and mB1
            ' grow by in CalcSpess. Keep both sides equal or every later block gets wrong offsets.
            nill = nill + (M(2 + j) * NelV1 - (NelV1 + N(dimMsotto + 1 - j)))
            ' Node offset, split the same way as nill: the final row is added back below, so the
            ' band contributes M(2+j)*(NelV1+1) nodes in all.
            NelC2 = NelC2 + (M(2 + j) * (NelV1 + 1) - (NelV1 + N(dimMsotto + 1 - j) + 1))
            '3) scrittura delle due righe che confinano sia con l'aletta di sopra sia con l'alletta di sotto ss-esima
            If N(dimMsotto + 1 - j) * N(dimMsotto + 1 + j) <> 0 Then
                ScriviMatSottoIntSotto(N(dimMsotto + 1 - j), NelV1, N(dimMsotto + 1 + j), N(0) + NelV2 - N(dimMsotto + 1 - j), cont1 - 1, NelC2, nill, hv(0), hv(0), hv(0), ho(1), hv(1), hv(1), bTipo)
            Else
                If N(dimMsotto + 1 - j) > 0 Then
                    'caso in cui l'aletta sia sotto
                    ScriviMatSottoInt(N(dimMsotto + 1 - j), NelV1, N(0) + NelV2 - N(dimMsotto + 1 - j), cont1 - 1, NelC2, nill, hv(0), hv(0), hv(0), hv(1), bTipo)
                Else
                    If N(dimMsotto + 1 + j) > 0 Then
                        ' caso in cui lo sia quella di sopra
                        ScriviMatIntSotto(NelV1, N(dimMsotto + 1 + j), N(0) + NelV2, cont1 - 1, NelC2, nill, ho(1), hv(0), hv(1), hv(1), bTipo)
                    Else
                        ScriviMatInt(1, 1, NelV1, NelV1, NelV1, N(0) + NelV2, cont1 - 1, NelC2, nill, hv(0), hv(1), bTipo)
                    End If
                End If
            End If
            nill = nill + (NelV1 + N(dimMsotto + 1 - j))
            NelC2 = NelC2 + (NelV1 + N(dimMsotto + 1 - j) + 1)
            NelV2 = NelV2 - N(dimMsotto + 1 - j)
            NelV3 = NelV3 - N(dimMsotto + 1 + j)
            ' Moving up a band, rows widen by both fins and the outer counts NelV2 and NelV3
            ' shrink by the same amounts.
            NelV1 = NelV1 + N(dimMsotto + 1 - j) + N(dimMsotto + 1 + j)
        Next j
        ScriviMatInt(1, M(dimMsotto + 2) - 2, NelV1, NelV1, NelV1, N(0) + NelV2, cont1, NelC2, nill, hv(0), hv(1), bTipo)
        ' With M(0) = 0 the last lower band joins the wall band directly, so its edge row also
        ' spans N(0).
        If N(0) > 0 And M(0) = 0 Then    'caso in cui si possa scrivere la riga intermedia tra la prima sezione sotto e la seconda con M(0)=0
            ScriviMatInt(M(dimMsotto + 2) - 1, M(dimMsotto + 2) - 1, NelV1, NelV1, NelV1 + N(0) + N(1), N(0) + NelV2, cont1, NelC2, nill, hv(0), hv(1), bTipo)
            cont1 = cont1 + M(dimMsotto + 2)
            nill = nill + (M(dimMsotto + 2) * NelV1 - (N(0) + N(1) + NelV1))
            NelC2 = NelC2 + (M(dimMsotto + 2) * (NelV1 + 1) - (N(0) + N(1) + NelV1 + 1))
            '4) riga di scrittura tra la prima sezione sotto e quella intermedia se nel condotto N(0)>0 e M(0)=0
            ScriviMatSottoIntSotto(N(0) + N(1), NelV1, N(2 * dimMsotto + 1) + N(dimN), 0, cont1 - 1, NelC2, nill, hv(0), hv(0), hv(0), ho(1), hv(1), 0.0, bTipo)
            nill = nill + (N(0) + N(1) + NelV1)
            NelC2 = NelC2 + (N(0) + N(1) + NelV1 + 1)
        Else
            ScriviMatInt(M(dimMsotto + 2) - 1, M(dimMsotto + 2) - 1, NelV1, NelV1, NelV1 + N(1), N(0) + NelV2, cont1, NelC2, nill, hv(0), hv(1), bTipo)
            cont1 = cont1 + M(dimMsotto + 2)
            nill = nill + (M(dimMsotto + 2) * NelV1 - (N(1) + NelV1))
            NelC2 = NelC2 + (M(dimMsotto + 2) * (NelV1 + 1) - (NelV1 + N(1) + 1))
            If N(1) > 0 Then
                '5) riga di scrittura tra sezione sotto e sopra se N(1)>0
                ScriviMatSottoIntSotto(N(1), NelV1, N(2 * dimMsotto + 1) + N(dimN), N(0), cont1 - 1, NelC2, nill, hv(0), ho(0), ho(0), ho(1), hv(1), 0.0, bTipo)
            Else
                '6) riga di scrittura tra sezione sotto e sopra se N(1)=0
                ScriviMatIntSotto(NelV1, N(2 * dimMsotto + 1) + N(dimN), N(0), cont1 - 1, NelC2, nill, ho(1), hv(0), hv(1), 0, bTipo)
            End If
            nill = nill + (N(1) + NelV1)
            NelC2 = NelC2 + (N(1) + NelV1 + 1)
        End If
        '                     *************** costruzione della fascia intermedia *******************
        NelV1 = NelV1 + N(1) + N(2 * dimMsotto + 1)
        If N(0) > 0 And M(0) > 0 Then    '7) 
            'righe che confinano con la prima sezione sotto se M(0)>0
            '7.1) primo tratto della fascia "intermedia": quello prima del nodo Tpc(N(0)+NtotN(dimN), M(0)-1) confinante con la sezione sotto.
            ScriviMatInt(1, M(0) - 2, Ntot + N(dimN), Ntot + N(dimN), Ntot + N(dimN), N(0), cont1, NelC2, nill, hv(0), 0.0, bTipo)
            '7.2)
            ScriviMatInt(M(0) - 1, M(0) - 1, Ntot + N(dimN), Ntot + N(dimN), N(0) + Ntot + N(dimN), N(0), cont1, NelC2, nill, hv(0), 0.0, bTipo)
            cont1 = cont1 + M(0)
            nill = nill + ((M(0) - 1) * (Ntot + N(dimN)) - N(0))
            NelC2 = NelC2 + (M(0) * (Ntot + N(dimN) + 1) - (N(0) + Ntot + N(dimN) + 1))
            ScriviMatSottoInt(N(0), Ntot + N(dimN), 0, cont1 - 1, NelC2, nill, ho(0), hv(0), hv(0), 0.0, bTipo)  '8) riga che confina con la prima sezione sotto essendo N(0)>0
            NelC2 = NelC2 + (N(0) + Ntot + N(dimN) + 1)
            nill = nill + (N(0) + Ntot + N(dimN))
        End If

        '9) righe della parete centrale che va da 1 a M(1)
        ScriviMatInt(1, M(1) - 1, N(0) + Ntot + N(dimN), N(0) + Ntot + N(dimN), N(0) + Ntot + N(dimN), 0, cont1, NelC2, nill, hv(0), 0.0, bTipo)
        cont1 = cont1 + M(1)
        nill = nill + (M(1) - 1) * (N(0) + Ntot + N(dimN))
        NelC2 = NelC2 + (M(1) * (N(0) + Ntot + N(dimN) + 1) - (Ntot + N(dimN) + 1))
        '10) riga che confina con la sezione sopra essendo N(0)>0 e M(2)>0
        If N(0) > 0 And M(2) > 0 Then
            ScriviMatSopraInt(N(0), Ntot + N(dimN), 0, cont1 - 1, NelC2, nill, ho(0), hv(0), hv(0), 0.0, bTipo)
            nill = nill + (N(0) + Ntot + N(dimN))
            NelC2 = NelC2 + (N(0) + Ntot + N(dimN) + 1)

            '11) punti della sezione tra la parete centrale e la prima sezione sopra
            ScriviMatInt(1, M(2) - 1, Ntot + N(dimN), Ntot + N(dimN), Ntot + N(dimN), N(0), cont1, NelC2, nill, hv(0), 0.0, bTipo)
            cont1 = cont1 + M(2)
            nill = nill + (M(2) - 1) * (Ntot + N(dimN))
            NelC2 = NelC2 + (M(2) - 1) * (Ntot + N(dimN) + 1)
        End If

        NelC2 = NelC2 + N(2 * dimMsotto + 2)
        ' The first upper band's row width is Ntot minus the two fins it drops.
        NelV1 = Ntot - N(2 * dimMsotto + 2) - N(dimN - 1)
        NelV2 = N(2 * dimMsotto + 2)
        NelV3 = N(dimN - 1)

        'creazione della prima sezione sopra
        If N(0) > 0 And M(2) = 0 Then
            '13) riga che confina con la prima sezione centrale sopra (quella sita al di sopra dell'aletta centrale superiore)
            ScriviMatSopraIntSopra(N(0) + NelV2, NelV1, NelV3 + N(dimN), 0, cont1 - 1, NelC2, nill, hv(0), hv(0), hv(0), ho(2), hv(2), 0.0, bTipo)
        ElseIf N(2 * dimMsotto + 2) > 0 Then
            ScriviMatSopraIntSopra(NelV2, NelV1, NelV3 + N(dimN), N(0), cont1 - 1, NelC2, nill, hv(0), hv(0), hv(0), ho(2), hv(2), 0.0, bTipo)
        Else
            ScriviMatIntSopra(NelV1, NelV3 + N(dimN), N(0), cont1 - 1, NelC2, nill, ho(2), hv(0), hv(2), 0.0, bTipo)
        End If

        If M(2) = 0 Then
            nill = nill + (N(0) + Ntot + N(dimN))
            NelC2 = NelC2 + (N(0) + Ntot + N(dimN) + 1 + (Ntot - N(2 * dimMsotto + 2) + N(dimN) + 1) - (NelV1 + 1))
        Else
            ' riga che confina con il punto della parete centrale
            nill = nill + (Ntot + N(dimN))
            NelC2 = NelC2 + (Ntot + N(dimN) + 1 + (Ntot - N(2 * dimMsotto + 2) + N(dimN) + 1) - (NelV1 + 1))
        End If
        '19) righe interne al condotto sopra tra l'inizio della parete centrale e il secondo punto della stessa
        ScriviMatInt(1, 1, NelV1, NelV1 + NelV3 + N(dimN), NelV1, N(0) + NelV2, cont1, NelC2, nill, hv(0), hv(2), bTipo)
        ScriviMatInt(2, M(3 + dimMsotto) - 1, NelV1, NelV1, NelV1, N(0) + NelV2, cont1, NelC2, nill, hv(0), hv(2), bTipo)
        ' scrittura delle righe relative alle sezioni sopra successive
        For ss = 2 To dimMsopra
            cont1 = cont1 + M(2 + dimMsotto + (ss - 1))
            nill = nill + (M(2 + dimMsotto + (ss - 1)) - 1) * NelV1
            NelC2 = NelC2 + (M(2 + dimMsotto + (ss - 1)) * (NelV1 + 1) - (NelV1 + 1 - N(2 * dimMsotto + 1 + ss)))
            NelV1 = NelV1 - (N(2 * dimMsotto + 1 + ss) + N(dimN - ss))

            ' Same four-way split as in the lower bands, for fins N(2*dimMsotto+1+ss) and
            ' N(dimN-ss).
            If N(2 * dimMsotto + 1 + ss) * N(dimN - ss) > 0 Then
                ScriviMatSopraIntSopra(N(2 * dimMsotto + 1 + ss), NelV1, N(dimN - ss), N(0) + NelV2, cont1 - 1, NelC2, nill, hv(0), hv(0), hv(0), ho(2), hv(2), hv(2), bTipo)
            Else
                If N(2 * dimMsotto + 1 + ss) > 0 Then
                    ScriviMatSopraInt(N(2 * dimMsotto + 1 + ss), NelV1, N(0) + NelV2, cont1 - 1, NelC2, nill, hv(0), hv(0), hv(0), hv(2), bTipo)
                Else
                    If N(dimN - ss) > 0 Then
                        ScriviMatIntSopra(NelV1, N(dimN - ss), N(0) + NelV2, cont1 - 1, NelC2, nill, ho(2), hv(0), hv(2), hv(2), bTipo)
                    Else    'caso in cui N(2m+1+ss)=0 e N(dimN-ss)=0
                        ScriviMatInt(1, 1, NelV1, NelV1, NelV1, N(0) + NelV2, cont1 - 1, NelC2, nill, hv(0), hv(2), bTipo)
                    End If
                End If
            End If
            NelV2 = NelV2 + N(2 * dimMsotto + 1 + ss)
            NelV3 = NelV3 + N(dimN - ss)
            nill = nill + (NelV1 + N(2 * dimMsotto + 1 + ss) + N(dimN - ss))
            NelC2 = NelC2 + (NelV1 + N(2 * dimMsotto + 1 + ss) + N(dimN - ss) + 1 + N(dimN - ss))
            ScriviMatInt(1, 1, NelV1, NelV1 + N(dimN - ss), NelV1, N(0) + NelV2, cont1, NelC2, nill, hv(0), hv(2), bTipo)
            ScriviMatInt(2, M(2 + dimMsotto + ss) - 1, NelV1, NelV1, NelV1, N(0) + NelV2, cont1, NelC2, nill, hv(0), hv(2), bTipo)
        Next
        ScriviMatSopra(M(2 + dimMsotto + dimMsopra), NelV1, N(0) + NelV2, cont1, NelC2, nill, 0.0, hv(0), hv(2), bTipo)
    End Sub

    ''' <summary>
    ''' Builds the load vector: each surface node gets h*air temperature*half of each adjacent
    ''' segment. Example: hv(1) = 7.7, val(1) = 20 and segments 0.02 and 0.04 give 7.7*20*0.03 =
    ''' 4.62. Corner nodes add half a vertical segment with hv and half a horizontal one with ho.
    ''' Interior nodes stay 0 after the ReDim. Needs mNmat from Ridim and hv, ho from ScriviHsup.
    ''' </summary>
    Protected Overrides Sub ScriviTn(val() As Double)
        Dim cont1, cont2, cont3, cont4 As Integer
        Dim j As Integer
        '2) conto i nodi su M(0) e N(dimN)
        '
        'cont1 contatore relativo ai nodi della trave sotto, è fisso e vale Ntot+N(dimN)+1
        'cont2 contatore relativo all' asse orizzontale della prima sezione sotto
        'cont3 contatore relativo ai punto di passaggio tra la prima sezione sotto e la seconda (per le celle verso xneg>Ntot+N(dimN)+1)
        'cont4 contatore relativo ai punti di passaggio tra la prima sezione sotto e la seconda (per le celle verso xpos=Ntot+N(dimN))
        '
        'cont3=N(0)+N(1)+Ntot+N(dimN)+1
        ReDim tn(mNmat)
        ' cont1 is the node index, cont2 the current row's element width, cont3 the rows passed in
        ' y and cont4 the columns passed in x.
        cont1 = N(dimMsotto + 1) : cont2 = N(dimMsotto + 1) : cont3 = 0 : cont4 = 0 : For j = 0 To dimMsotto + 1 : cont4 = cont4 + N(j) : Next

        ' The profile's end node takes only half of its single segment.
        tn(cont1) = (hv(1) * val(1)) * deltaY(1) / 2.0

        For j = 1 To dimMsotto - 1
            For k00 = 1 To M(2 + j) - 1
                cont1 = cont1 + (cont2 + 1)
                ' Entries are assigned, not added. The wall pass starting further down runs last,
                ' so it decides any node that both passes reach.
                tn(cont1) = (hv(1) * val(1)) * (deltaY(cont3 + k00) + deltaY(cont3 + k00 + 1)) / 2.0
            Next k00
            cont2 = cont2 + (N(dimMsotto + 1 - j) + N(dimMsotto + 1 + j))

            ' caso particolare della casella verso xpos di N(0)+Ntot+N(dimN) elementi:
            If N(dimMsotto + 1 + j) <> 0 Then    'Caso prevedibile
                cont1 = cont1 + (cont2 - N(dimMsotto + 1 + j) + 1)
                tn(cont1) = (hv(1) * val(1)) * (deltaY(cont3 + M(2 + j))) / 2.0 + (ho(1) * val(1)) * deltaX(cont4 + 1) / 2.0
                For k01 = 1 To N(dimMsotto + 1 + j) - 1
                    cont1 = cont1 + 1
                    tn(cont1) = (ho(1) * val(1)) * (deltaX(cont4 + k01) + deltaX(cont4 + k01 + 1)) / 2.0
                Next k01
                cont1 = cont1 + 1
                tn(cont1) = ho(1) * val(1) * deltaX(cont4 + N(dimMsotto + 1 + j)) / 2.0 + (hv(1) * val(1)) * deltaY(cont3 + M(2 + j) + 1) / 2.0
            Else    ' caso improbabile
                cont1 = cont1 + (cont2 + 1)
                tn(cont1) = (hv(1) * val(1)) * (deltaY(cont3 + M(2 + j)) + deltaY(cont3 + M(2 + j) + 1)) / 2.0
            End If
            cont4 = cont4 + N(dimMsotto + 1 + j)
            cont3 = cont3 + M(2 + j)
        Next j
        For k1 = 1 To M(dimMsotto + 2) - 1
            cont1 = cont1 + (cont2 + 1)
            tn(cont1) = (hv(1) * val(1)) * (deltaY(cont3 + k1) + deltaY(cont3 + k1 + 1)) / 2.0
        Next k1
        cont2 = cont2 + N(1) + N(2 * dimMsotto + 1)
        'cont2>Ntot se N(2*dimMsotto+1)+N(dimN)<N(0)
        cont1 = cont1 + (cont2 - N(2 * dimMsotto + 1) + 1) ' => sommo il numero di elementi sulle finestre di sotto per questa colonna:
        If M(0) = 0 Then    '3a) conto i nodi da M(0)=1 a M(0)=-1 e della sezione centrale nella sezione sopra
            cont1 = cont1 + N(0)
        End If
        tn(cont1) = ((hv(1) * val(1)) * deltaY(cont3 + M(dimMsotto + 2)) + ho(1) * val(1) * deltaX(cont4 + 1)) / 2.0
        For k2 = 1 To N(2 * dimMsotto + 1) + N(dimN) - 1
            cont1 = cont1 + 1
            tn(cont1) = (ho(1) * val(1) * (deltaX(cont4 + k2) + deltaX(cont4 + k2 + 1))) / 2.0
        Next k2
        cont1 = cont1 + 1
        tn(cont1) = (ho(1) * val(1) * deltaX(cont4 + N(2 * dimMsotto + 1) + N(dimN))) / 2.0
        cont4 = cont4 + (N(2 * dimMsotto + 1) - N(dimN - 1))
        cont3 = cont3 + M(2 + dimMsotto) + M(0) + M(1) + M(2)

        If M(0) > 0 Then
            cont1 = cont1 + (M(0) - 1) * (Ntot + N(dimN) + 1)
            cont1 = cont1 + (N(0) + Ntot + N(dimN) + 1)
        End If
        cont1 = cont1 + (M(1) * (N(0) + Ntot + N(dimN) + 1))    '4) conto i nodi Tin da M(0) a M(1---> le retta è costante)
        cont1 = cont1 + (M(2) * (Ntot + N(dimN) + 1))    '5) conto il nodo da M(2)=1 ( se M(2) non uguale a 0):
        tn(cont1) = (ho(2) * val(2) * deltaX(N(0) + Ntot + N(dimN))) / 2.0

        ' Profile 2 walks leftwards from its right end, so the node index decreases.
        For j = N(dimN) - 1 To 1 Step -1    'lungo gli elementi orizzontali capaci:
            cont1 = cont1 - 1
            tn(cont1) = (ho(2) * val(2) * (deltaX(N(0) + Ntot + j) + deltaX(N(0) + Ntot + j + 1))) / 2.0
        Next j

        If N(dimN - 1) = 0 Then    ' caso in cui N(dimN-1)=0(è già stato dichiarato maggiore uguale a 0)
            cont1 = cont1 - 1
            tn(cont1) = (ho(2) * val(2) * deltaX(N(0) + Ntot + 1)) / 2.0 + (hv(2) * val(2) * deltaY(cont3 + 1)) / 2.0
        Else
            cont1 = cont1 - 1
            tn(cont1) = (ho(2) * val(2) * (deltaX(N(0) + Ntot) + deltaX(N(0) + Ntot + 1))) / 2.0
            For j = N(dimN - 1) - 1 To 1 Step -1    'lungo gli elementi orizzontali finti
                cont1 = cont1 - 1
                tn(cont1) = (ho(2) * val(2) * (deltaX(cont4 + j) + deltaX(cont4 + j + 1))) / 2.0
            Next j
            cont1 = cont1 - 1
            tn(cont1) = (ho(2) * val(2) * deltaX(cont4 + 1)) / 2.0 + (hv(2) * val(2) * deltaY(cont3 + 1)) / 2.0
        End If
        cont2 = Ntot - (N(2 * dimMsotto + 2) + N(dimN - 1))    '6) conto i nodi sopra M(2)=0 e i punti sopra che "cascano a picco" sulla parete centrale:
        cont1 = cont1 + (cont2 + N(dimN - 1) + N(dimN) + 1)
        tn(cont1) = (hv(2) * val(2) * (deltaY(cont3 + 1) + deltaY(cont3 + 2))) / 2.0
        For k1 = 2 To M(3 + dimMsotto) - 1
            cont1 = cont1 + (cont2 + 1)
            tn(cont1) = (hv(2) * val(2) * (deltaY(cont3 + k1) + deltaY(cont3 + k1 + 1))) / 2.0
        Next k1
        For j = 2 To dimMsopra    'lungo gli schermi centrali
            cont3 = cont3 + M(2 + dimMsotto + j - 1)
            cont4 = cont4 - (N(dimN - j))
            cont1 = cont1 + (cont2 + 1)

            If N(dimN - j) = 0 Then    'caso in cui tutti questi tratti non hanno singole alette orizzontali
                tn(cont1) = (hv(2) * val(2) * (deltaY(cont3) + deltaY(cont3 + 1))) / 2.0
            Else
                tn(cont1) = (hv(2) * val(2) * deltaY(cont3)) / 2.0 + (ho(2) * val(2) * deltaX(cont4 + N(dimN - j))) / 2.0
                For k1 = N(dimN - j) - 1 To 1 Step -1
                    cont1 = cont1 - 1
                    tn(cont1) = (ho(2) * val(2) * (deltaX(cont4 + k1) + deltaX(cont4 + k1 + 1))) / 2.0
                Next k1
                cont1 = cont1 - 1
                tn(cont1) = ((hv(2) * val(2) * deltaY(cont3 + 1)) + ho(2) * val(2) * deltaX(cont4 + 1)) / 2.0
            End If
            cont2 = cont2 - (N(2 * dimMsotto + 1 + j) + N(dimN - j))
            For k1 = 1 To M(2 + dimMsotto + j) - 1
                cont1 = cont1 + (cont2 + 1)
                If k1 = 1 Then
                    cont1 = cont1 + N(dimN - j)
                End If
                tn(cont1) = (hv(2) * val(2) * (deltaY(cont3 + k1) + deltaY(cont3 + k1 + 1))) / 2.0
            Next k1
        Next j

        cont1 = cont1 + (cont2 + 1)
        tn(cont1) = (hv(2) * val(2) * deltaY(cont3 + M(2 + dimMsotto + dimMsopra))) / 2.0

        ' Second pass: the left wall with val(0) and hv(0), ho(0), starting again at node 0.
        cont2 = N(dimMsotto + 1) : cont3 = 0 : cont4 = 0
        For j = 0 To dimMsotto : cont4 = cont4 + N(j) : Next
        '2) conto i nodi su M(0) e N(dimN)

        cont1 = 0
        tn(cont1) = (hv(0) * val(0)) * deltaY(1) / 2.0

        For j = 1 To dimMsotto - 1
            For k00 = 1 To M(2 + j) - 1
                cont1 = cont1 + (cont2 + 1)
                tn(cont1) = (hv(0) * val(0)) * (deltaY(cont3 + k00) + deltaY(cont3 + k00 + 1)) / 2.0
            Next k00
            cont2 = cont2 + (N(dimMsotto + 1 - j) + N(dimMsotto + 1 + j))

            ' caso particolare della casella verso xneg:
            If N(dimMsotto + 1 - j) <> 0 Then    'Caso prevedibile
                cont1 = cont1 + (cont2 - N(dimMsotto + 1 + j) + 1)
                tn(cont1) = (hv(0) * val(0)) * (deltaY(cont3 + M(2 + j)) + deltaX(cont4)) / 2.0
                For k01 = 1 To N(dimMsotto + 1 - j) - 1
                    cont1 = cont1 - 1
                    tn(cont1) = (hv(0) * val(0)) * (deltaX(cont4 - k01) + deltaX(cont4 - k01 + 1)) / 2.0
                Next k01
                cont1 = cont1 - 1
                tn(cont1) = (hv(0) * val(0)) * (deltaX(cont4 - N(dimMsotto + 1 - j) + 1) + deltaY(cont3 + M(2 + j) + 1)) / 2.0
            Else    ' caso improbabile
                cont1 = cont1 + (cont2 - N(dimMsotto + 1 + j) + 1)
                tn(cont1) = hv(0) * val(0) * (deltaY(cont3 + M(2 + j)) + deltaY(cont3 + M(2 + j) + 1)) / 2.0
            End If
            cont4 = cont4 - N(dimMsotto + 1 - j)
            cont3 = cont3 + M(2 + j)
        Next j
        For k1 = 1 To M(2 + dimMsotto) - 1
            cont1 = cont1 + (cont2 + 1)
            tn(cont1) = (hv(0) * val(0)) * (deltaY(cont3 + k1) + deltaY(cont3 + k1 + 1)) / 2.0
        Next k1
        cont2 = cont2 + N(1) + N(2 * dimMsotto + 1)
        'cont2>Ntot se N(2*dimMsotto+1)+N(dimN)<N(0)
        cont1 = cont1 + (cont2 - N(2 * dimMsotto + 1) + 1) ' => sommo il numero di elementi sulle finestre di sotto per questa colonna:
        If M(0) = 0 Then    '3a) conto i nodi da M(0)=1 a M(0)=-1 e della sezione centrale nella sezione sopra
            cont1 = cont1 + N(0)
        End If
        cont3 = cont3 + M(2 + dimMsotto)
        If N(1) > 0 Then    ' se nella sezione sotto la seconda finestra è estesa
            tn(cont1) = hv(0) * val(0) * (deltaY(cont3) + deltaX(cont4)) / 2.0
            For k2 = 1 To N(1) - 1
                cont1 = cont1 - 1
                tn(cont1) = hv(0) * val(0) * (deltaX(cont4 - k2) + deltaX(cont4 - k2 + 1)) / 2.0
            Next
            cont1 = cont1 - 1
            If M(0) = 0 Then
                tn(cont1) = hv(0) * val(0) * (deltaX(N(0)) + deltaX(N(0) + 1)) / 2.0
            Else
                tn(cont1) = hv(0) * val(0) * (deltaY(cont3 + 1) + deltaX(N(0) + 1)) / 2.0
            End If
        Else                             'se nella sezione sotto la seconda finestra non è estesa
            If M(0) = 0 And N(0) > 0 Then
                tn(cont1) = hv(0) * val(0) * ((deltaX(N(0)) + deltaY(cont3))) / 2.0
            Else
                tn(cont1) = hv(0) * val(0) * (deltaY(cont3) + deltaY(cont3 + 1)) / 2.0
            End If
        End If
        '6) conto gli elementi della linea centrale (M(0) punti e N(0) punti)
        If M(0) > 0 Then
            For k3 = 1 To M(0) - 1
                cont1 = cont1 + (Ntot + N(dimN) + 1)
                tn(cont1) = (hv(0) * val(0)) * (deltaY(cont3 + k3) + deltaY(cont3 + k3 + 1)) / 2.0
            Next
            cont1 = cont1 + (N(0) + Ntot + N(dimN) + 1)
            tn(cont1) = hv(0) * val(0) * ((deltaY(cont3 + M(0)) + deltaX(N(0)))) / 2.0
        End If

        ' Along the wall's bottom edge the walk runs leftwards, so the column index counts down.
        For k3 = N(0) - 1 To 1 Step -1
            cont1 = cont1 - 1
            tn(cont1) = (hv(0) * val(0) * (deltaX(k3) + deltaX(k3 + 1))) / 2.0
        Next
        If N(0) > 0 Then
            cont1 = cont1 - 1
            tn(cont1) = hv(0) * val(0) * (deltaX(1) + deltaY(cont3 + M(0) + 1)) / 2.0
        End If
        For k3 = 1 To M(1) - 1
            cont1 = cont1 + (N(0) + Ntot + N(dimN) + 1)
            tn(cont1) = (hv(0) * val(0) * ((deltaY(cont3 + M(0) + k3) + deltaY(cont3 + M(0) + k3 + 1)))) / 2.0
        Next
        cont1 = cont1 + (N(0) + Ntot + N(dimN) + 1)
        If N(0) > 0 Then
            tn(cont1) = hv(0) * val(0) * (deltaY(cont3 + M(0) + M(1)) + deltaX(1)) / 2.0
        Else
            tn(cont1) = hv(0) * val(0) * (deltaY(cont3 + M(0) + M(1)) + deltaY(cont3 + M(0) + M(1) + 1)) / 2.0
        End If
        For k4 = 1 To N(0) - 1
            cont1 = cont1 + 1
            tn(cont1) = (ho(0) * val(0) * (deltaX(k4) + deltaX(k4 + 1))) / 2.0
        Next
        If M(2) > 0 Then
            cont1 = cont1 + 1
            tn(cont1) = (hv(0) * val(0) * ((deltaY(cont3 + M(0) + M(1) + 1) + deltaX(N(0)))) / 2.0)
            For k5 = 1 To M(2) - 1
                cont1 = cont1 + (Ntot + N(dimN) + 1)
                tn(cont1) = (hv(0) * val(0) * ((deltaY(cont3 + M(0) + M(1) + k5) + deltaY(cont3 + M(0) + M(1) + k5 + 1)))) / 2.0
            Next
        End If
        cont4 = N(0) + N(2 * dimMsotto + 2)
        cont3 = cont3 + M(0) + M(1) + M(2)
        If N(0) > 0 Then                        ' caso di nodi garantiti della parete centrale
            If M(2) = 0 Then       ' caso di nodi che confinano con la stessa sezione
                cont1 = cont1 + 1
                If N(2 * dimMsotto + 2) = 0 Then
                    tn(cont1) = hv(0) * val(0) * (deltaX(N(0)) + deltaY(cont3 + 1)) / 2.0
                Else
                    tn(cont1) = hv(0) * val(0) * (deltaX(N(0)) + deltaX(N(0) + 1)) / 2.0
                End If
            Else
                cont1 = cont1 + (Ntot + N(dimN) + 1)
                If N(2 * dimMsotto + 2) = 0 Then
                    tn(cont1) = hv(0) * val(0) * (deltaY(cont3) + deltaY(cont3 + 1)) / 2.0
                Else
                    tn(cont1) = hv(0) * val(0) * (deltaY(cont3) + deltaX(N(0) + 1)) / 2.0
                End If
            End If
            If N(2 * dimMsotto + 2) > 0 Then
                For k1 = 1 To N(2 * dimMsotto + 2) - 1
                    cont1 = cont1 + 1
                    tn(cont1) = hv(0) * val(0) * ((deltaX(N(0) + k1) + deltaX(N(0) + k1 + 1))) / 2.0
                Next k1
                cont1 = cont1 + 1
                tn(cont1) = hv(0) * val(0) * (deltaX(N(0) + N(2 * dimMsotto + 2)) + deltaY(cont3 + 1)) / 2.0
            End If
        End If
        cont2 = Ntot - (N(2 * dimMsotto + 2) + N(dimN - 1))
        cont1 = cont1 + (cont2 + N(dimN - 1) + N(dimN) + 1)

        tn(cont1) = hv(0) * val(0) * (deltaY(cont3 + 1) + deltaY(cont3 + 2)) / 2.0
        For k2 = 2 To M(3 + dimMsotto) - 1
            cont1 = cont1 + (cont2 + 1)
            tn(cont1) = hv(0) * val(0) * (deltaY(cont3 + k2) + deltaY(cont3 + k2 + 1)) / 2.0
        Next k2
        For j = 2 To dimMsopra
            cont3 = cont3 + M(2 + dimMsotto + j - 1)
            cont4 = cont4 + N(2 * dimMsotto + 1 + j)
            cont1 = cont1 + (cont2 + 1)
            If N(2 * dimMsotto + 1 + j) = 0 Then    'caso in cui tutti questi tratti non hanno singole alette orizzontali
                tn(cont1) = hv(0) * val(0) * (deltaY(cont3) + deltaY(cont3 + 1)) / 2.0
            Else
                tn(cont1) = hv(0) * val(0) * (deltaY(cont3) + deltaX(cont4 - N(2 * dimMsotto + 1 + j) + 1)) / 2.0
                For k1 = 1 To N(2 * dimMsotto + 1 + j) - 1
                    cont1 = cont1 + 1
                    tn(cont1) = hv(0) * val(0) * (deltaX(cont4 - N(2 * dimMsotto + 1 + j) + k1) + deltaX(cont4 - N(2 * dimMsotto + 1 + j) + k1 + 1)) / 2.0
                Next k1
                cont1 = cont1 + 1
                tn(cont1) = hv(0) * val(0) * (deltaY(cont3 + 1) + deltaX(cont4)) / 2.0
            End If
            cont2 = cont2 - (N(2 * dimMsotto + 1 + j) + N(dimN - j))
            For k1 = 1 To M(2 + dimMsotto + j) - 1
                cont1 = cont1 + (cont2 + 1)
                If k1 = 1 Then
                    cont1 = cont1 + N(dimN - j)
                End If
                tn(cont1) = hv(0) * val(0) * (deltaY(cont3 + k1) + deltaY(cont3 + k1 + 1)) / 2.0
            Next k1

        Next j

        cont1 = cont1 + (cont2 + 1)
        tn(cont1) = hv(0) * val(0) * deltaY(cont3 + M(2 + dimMsotto + dimMsopra)) / 2.0
    End Sub
End Class
