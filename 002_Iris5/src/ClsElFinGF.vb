''' <summary>
''' Nodes are numbered row by row from the bottom, one block after another. Block 0 has M(0)+1
''' rows over columns 0..N(0)+N(1)+N(2). Blocks 1, 2 and 3 have M(1), M(2) and M(3) rows, over
''' columns N(0)..N(0)+N(1)+N(2), 0..N(0)+N(1) and N(0)..N(0)+N(1). Every index formula below
''' rests on this layout.
''' </summary>
Public Class ClsElFinGF
    Inherits ClsElFin2D

    '*****************************************************
    '*****************************************************
    'Classe per la gestione di elementi finiti 
    'per piano terra, con possibilità di interrato e/o parcheggio o significativa sporgenza
    'Si riesce a trattare anche il caso con finestre o porte verso l'esterno sul lato B0 e/o B1
    'Sono ammessi buchi al piano terra
    'Non si trattano i ponti termici su pareti verticali (significativi solo al piano interrato)
    'I condizionamenti estivi sul piano interrato e il piano terra sul tamponamento esterno
    'vengono recepiti dal modello
    'VtoEF è stato riscritto perchè è strano dato che N è andato al posto di M
    'e in più manca la estremità sinistra
    'Riscritto anche ScriviTn in modo globale per tutto l'elemento
    '************************************************************
    'Variabili pubbliche
    Public larghTerr As Double
    Public profTerr As Double
    Public spessSol As Double

    'Parti private
    Private ReadOnly indX0 As Integer = 0   'Non sono riusciti a togliere l'anomalia
    'della partizione 1 (la zona intermedia), per le partizioni 0 e 2
    'senza la presenza delle partizioni 0 e 2 viene tutto giusto.
    'Tale anomalia viene risolta inserendo una colonna di spessore nullo
    'a sinistra e a destra del codominio del file .STR
    'che corrispondono a indX0 = 1 come indice.
    'Poi gli indici j sono incrementati di 1
    'Questo per poter tracciare le linee di flusso senza errori
    Private ReadOnly indY0 As Integer = 0


    '*****************************************************************
    '*****************************************************************
    Public Sub New()
        MyBase.New()

    End Sub

    '**************************************************************
    '**************************************************************
    Protected Overrides Sub CalcTempSup(ByVal cliBint() As Integer, ByRef lPar() As Double, ByRef sPar() As Double,
        ByRef lSol() As Double, ByRef sSol() As Double)

        Dim nMax As Integer 'Numero massimo di punti superficiali
        Dim ind As Integer 'Indice che scorre in ordine decrescente da indPS a 0
        Dim j As Integer
        Dim i As Integer


        'Calcolo della temp sup media int lato 1 dell'elemento B1
        'Supponiamo che le temperature superficiali siano pressochè lineari
        '(esternamente non interessa una maggiore precisione)
        'Si sortisce avere due pareti, una alta e una bassa, poi si aggiunge il solaio
        'con lato di destra pari allo spessore del concio calcolato
        'Definisce la matrice mTempSup
        'Per cominciare sommiamo le temperature, poi sarà fatta la media

        nMax = N(2) + M(2) + M(3)
        If nMax < N(0) + M(1) + M(3) Then
            nMax = N(0) + M(1) + M(3)
        End If
        ReDim mTempSup(3, nMax)
        ReDim mXsup(3, nMax)

        j = 0
        ' Starts at the last node of the topmost block-0 or block-1 row, the right end of the
        ' inner floor. Example: N = (1,2,1), M(0) = 2, M(1) = 1 gives 5*3 + 4*1 - 1 = 18.
        ind = (N(0) + N(1) + N(2) + 1) * (M(0) + 1) + (N(1) + N(2) + 1) * M(1) - 1

        mTempSup(1, 0) = temp(ind)
        mXsup(1, 0) = 0
        mTempSupIntMin = mTempSup(1, 0)
        mIndTempSupMin = ind
        'Disegno la parete più bassa
        'alla fine i = N(2) e ind = (N(0) + N(1) + N(2) + 1) * (M(0) + 1)

        For i = 1 To N(2)
            ind = ind - 1
            mTempSup(1, i) = temp(ind)
            mXsup(1, i) = mXsup(1, i - 1) + deltaX(N(0) + N(1) + N(2) - i + 1)
            If mTempSupIntMin > mTempSup(1, i) Then
                mTempSupIntMin = mTempSup(1, i)
                mIndTempSupMin = ind
            End If
            ' Trapezoidal integral: s gets the mean of the two end temperatures times the
            ' segment length, and l gets the length, so s/l is the mean surface temperature.
            ' Example: 18 and 16 over 0.5 add 8.5 to s and 0.5 to l.
            sSol(1) += 0.5 * (mTempSup(1, i - 1) + mTempSup(1, i)) * deltaX(N(0) + N(1) + N(2) - i + 1)
            lSol(1) += deltaX(N(0) + N(1) + N(2) - i + 1)
        Next

        'Disegno la parete media se M(2) > 0
        'Prima aggiungiamo la riga fra la parte bassa e quella media
        'il numero di punti è N(0) + N(1) + N(2) + 1
        'ind = (N(0) + N(1) + N(2) + 1) * (M(0) + 1) + (N(1) + N(2) + 1)
        'alla fine ind = (N(0) + N(1) + N(2) + 1) * (M(0) + 1) + (N(1) + N(2) + 1) + M(2) * (N(0) + N(1) + 1)
        j = j + N(2)

        If M(2) > 0 Then
            ' Moving to the same column one row up adds (last column of this row) - (first
            ' column of the next row) + 1. Block-0 rows end at N(0)+N(1)+N(2) and block-2 rows
            ' start at 0, so the stride here is the full block-0 width.
            ind = ind + N(0) + N(1) + N(2) + 1
            mTempSup(1, j + 1) = temp(ind)
            mXsup(1, j + 1) = mXsup(1, j) + deltaY(M(0) + 1)
            If mTempSupIntMin > mTempSup(1, j + 1) Then
                mTempSupIntMin = mTempSup(1, j + 1)
                mIndTempSupMin = ind
            End If

            sPar(2) += 0.5 * (mTempSup(1, j) + mTempSup(1, j + 1)) * deltaY(M(0) + 1)
            lPar(2) += deltaY(M(0) + 1)
        End If

        'Ciclo su le strisce intermedie, partendo da 2 perchè altrimenti tocca 1
        'nascondendo la temperatura del primo concio
        For i = 2 To M(2)
            ' Block-2 rows span columns 0..N(0)+N(1), so moving straight up inside block 2
            ' adds N(0)+N(1)+1.
            ind = ind + (N(0) + N(1) + 1)
            mTempSup(1, j + i) = temp(ind)
            mXsup(1, j + i) = mXsup(1, j + i - 1) + deltaY(M(0) + i)
            If mTempSupIntMin > mTempSup(1, j + i) Then
                mTempSupIntMin = mTempSup(1, j + i)
                mIndTempSupMin = ind
            End If

            sPar(2) += 0.5 * (mTempSup(1, j + i - 1) + mTempSup(1, j + i)) * deltaY(M(0) + i)
            lPar(2) += deltaY(M(0) + i)
        Next

        'A questo punto tocca al solaio, cheprevede il nodo di collegamento tra la struttura esterna e Psi
        j = j + M(2)

        For i = 1 To M(3)
            If i = 1 Then
                If M(2) = 0 Then
                    ' Into block 3 the stride depends on the row left behind. A block-0 or
                    ' block-1 row ends at N(0)+N(1)+N(2), which gives N(1)+N(2)+1. A block-2
                    ' row ends at N(0)+N(1), which gives N(1)+1.
                    ind = ind + (N(1) + N(2) + 1)
                Else
                    ind = ind + (N(1) + 1)
                End If
            Else
                ind = ind + (N(1) + 1)
            End If

            mTempSup(1, j + i) = temp(ind)
            mXsup(1, j + i) = mXsup(1, j + i - 1) + deltaY(M(0) + M(1) + M(2) + i)
            If mTempSupIntMin > mTempSup(1, j + i) Then
                mTempSupIntMin = mTempSup(1, j + i)
                mIndTempSupMin = ind
            End If
            sPar(1) += 0.5 * (mTempSup(1, j + i) + mTempSup(1, j + i - 1)) * deltaY(M(0) + M(1) + M(2) + i)
            lPar(1) += deltaY(M(0) + M(1) + M(2) + i)
        Next

        'Calcolo della temp sup media est di Psi parete lato 0
        j = 0
        ' The outer path starts at the leftmost node of the top block-0 row, or of the top
        ' block-2 row when M(2) > 0, and then walks right across the N(0) outer columns.
        ind = (N(0) + N(1) + N(2) + 1) * M(0)
        If M(2) > 0 Then
            ind = ind + N(0) + N(1) + N(2) + 1
            ind = ind + (N(0) + N(1) + 1) * (M(2) - 1)
        End If

        mTempSup(0, 0) = temp(ind)
        mXsup(0, 0) = 0
        For i = 1 To N(0)
            ind = ind + 1
            mTempSup(0, j + i) = temp(ind)
            mXsup(0, j + i) = mXsup(0, j + i - 1) + deltaX(i)
            sSol(0) += 0.5 * (mTempSup(0, j + i) + mTempSup(0, j + i - 1)) * deltaX(i)
            lSol(0) += deltaX(i)
        Next

        'caso in cui M(1)=0 e M(2)=0 il coefficiente ho della terra termina alla
        'partizione di mezzo
        j = j + N(0)
        If M(2) > 0 Then
            ind = ind + (N(1) + 1)
            mTempSup(0, j + 1) = temp(ind)
            mXsup(0, j + 1) = mXsup(0, j) + deltaY(M(0) + M(2) + 1)
            sPar(0) += 0.5 * (mTempSup(0, j) + mTempSup(0, j + 1)) * deltaY(M(0) + M(2) + 1)
            lPar(0) += deltaY(M(0) + M(2) + 1)
        Else
            ' Without block 2 all M(1)+1 steps use N(1)+N(2)+1. Block-0 and block-1 rows both
            ' end at N(0)+N(1)+N(2), and block-1 and block-3 rows both start at N(0). Adding
            ' M(1) to j lets the block-3 loop continue from slot j+2.
            For i = 1 To M(1) + 1
                ind = ind + (N(1) + N(2) + 1)
                mTempSup(0, j + i) = temp(ind)
                mXsup(0, j + i) = mXsup(0, j + i - 1) + deltaY(M(0) + i)
                sPar(0) += 0.5 * (mTempSup(0, j + i) + mTempSup(0, j + i - 1)) * deltaY(M(0) + i)
                lPar(0) += deltaY(M(0) + i)
            Next
            j = j + M(1)
        End If

        ' Starts at 2 because the first block-3 row was already reached by the step above.
        For i = 2 To M(3)
            ind = ind + (N(1) + 1)
            mTempSup(0, j + i) = temp(ind)
            mXsup(0, j + i) = mXsup(0, j + i - 1) + deltaY(M(0) + M(1) + M(2) + i)
            sPar(0) += 0.5 * (mTempSup(0, j + i) + mTempSup(0, j + i - 1)) * deltaY(M(0) + M(1) + M(2) + i)
            lPar(0) += deltaY(M(0) + M(1) + M(2) + i)
        Next
    End Sub

    '*************************************************************
    '*************************************************************
    Protected Overrides Sub CalcPsi(ByVal cliTemp() As Double, ByVal cliBint() As Integer, ByVal Upar As Double,
                                    ByVal Usol As Double, ByVal Upar2 As Double, ByVal Usol2 As Double,
                                    ByVal lPar() As Double, ByVal sPar() As Double,
                                    ByVal lSol() As Double, ByVal sSol() As Double)
        '*****************************************************************
        '*****************************************************************
        'Variabili
        'Flint1, Flint2, FlEst1, FlEst2  sono i flussi trasmissivi secondo B0 e B1
        Dim fliV(2) As Double
        Dim fliOb(2) As Double
        Dim T0 As Double
        Dim J As Integer
        'Calcolo dei coefficienti per i flussi termici trasmissivi
        'FliV(i) i = 1, 2 sono i flussi lungo la verticale -> hv(1), hv(2)
        'FliOb(i) i = 1, 2 sono i flussi lungo l'orizzontale -> ho(1), ho(2)
        fliV(1) = (cliTemp(1) * lPar(1) - sPar(1)) * hiV
        fliOb(1) = (cliTemp(1) * lSol(1) - sSol(1)) * hiOb
        fliV(2) = (cliTemp(1) * lPar(2) - sPar(2)) * hiV


        'Calcolo dei coefficienti di scambio sull'esterno
        'Lungo la verticale  fliV(0)
        'Lungo l'orizzontale fliOb(0)
        fliV(0) = (cliTemp(0) * lPar(0) - sPar(0)) * he
        fliOb(0) = (cliTemp(0) * lSol(0) - sSol(0)) * he


        'Preleviamo la temperatura dell'ambiente interno e quella esterna
        'Calcoliamo lo spessore al piano interrato di tutti i conci
        'piano interrato, piano terra e piano primo 
        'meno M(2) conci centrali
        T0 = 0
        For J = 1 To N(1)
            T0 = T0 + deltaX(N(0) + J)
        Next

        'Modifichiamo gli spessori per il flusso trasmissivo
        'La struttura è stata ottimizzata per il flusso non trasmissivo
        'ma per il calcolo dei flussi trasmissivi va estesa al solaio del piano interrato
        'Per cui tanto lParF__ e sSolF__ sono stati calcolaratii in CalcSpess, eliamo
        'vado a modificare lPar(0) e lPar(3)
        'Non modifichiamo sSol
        If lPar(2) > 0 Then
            ' The outer vertical length is extended by spessSol. Without block 2, the lPar(0)
            ' summed in CalcTempSup is replaced by lPar(1) + spessSol, while the sums in sPar
            ' stay as they were.
            lPar(3) = lPar(2) + spessSol
        Else
            lPar(3) = 0
            lPar(0) = lPar(1) + spessSol
        End If

        ' Outer horizontal length = inner length + width of the N(1) central columns. Example:
        ' lSol(1) = 3.0 with columns 0.2 and 0.1 gives 3.3.
        lSol(0) = lSol(1) + T0

        'Calcolo dei flussi
        'Parte interna
        FlInt1 = New ClsFlusso(cliTemp(1) - cliTemp(0), fliV(1) + fliV(2), lPar(1), Upar, 1.0, lPar(2), Upar2)
        FlInt2 = New ClsFlusso(cliTemp(1) - cliTemp(0), fliOb(1), lSol(1), Usol, 1.0, 0.0, 0.0)

        'Parte esterna
        FlEst1 = New ClsFlusso(cliTemp(1) - cliTemp(0), -fliV(0), lPar(0), Upar, 1.0, lPar(3), Upar2)
        FlEst2 = New ClsFlusso(cliTemp(1) - cliTemp(0), -fliOb(0), lSol(0), Usol, 1.0, 0.0, 0.0)

    End Sub

    '***************************************************************
    '***************************************************************
    Protected Overrides Sub CalcSpess()
        '******************************************************************
        '******************************************************************
        'Calcolo spessori dell'elemento finito
        'mSpessX calcola gli spessori orizzontali
        'mSpessX(0) mSpessX(1) parete di destra e di sinistra 
        'per interni (V e G)
        'mSpessX(2) allargamento per esterni G
        'mSpessY calcola gli spessori verticali secondo l'asse destrO
        'mSpessY(0) e mSpessY(1) per interni, terra e intermedio orizzontale
        'Gli indici successivi danno gli spessori esterni sul solaio intermedio
        'mSpessY(2) per sporto del terreno
        'mSpessY(3) come mSSpess(2) per esterni dall'alto

        ReDim mSpessX(4)
        ReDim mSpessY(4)
        ReDim mSpessY1(4)

        'Spessori orizzontali interni
        'Piano interrato verticale
        CalcSpess(0, 0, 2, 0)
        'Piano terra e piano primo verticali
        CalcSpess(1, 0, 3, 0)

        'Allargamento esterno
        mSpessX(4) = mSpessX(2)
        ' Both mSpessX(3) and mSpessX(4) get the former mSpessX(2). These assignments must
        ' stay in this order.
        mSpessX(3) = mSpessX(2)
        mSpessX(2) = mSpessX(1)
        mSpessX(1) = mSpessX(0)
        mSpessX(0) = 0.0

        'Spessori verticali
        For J As Integer = 4 To 1 Step -1
            mSpessY(J) = mSpessY(J - 1)
            mSpessY1(J) = mSpessY(J)
        Next

        mSpessY(0) = 0.0
        mSpessY1(0) = 0.0

        '******************************************
        mSpessY1(2) = mSpessY(2) + deltaY(M(0) + M(1) + 1)

    End Sub
    '********************************************************************
    '********************************************************************
    Public Overrides Function VtoEF(ByVal x As Double, ByVal y As Double,
                                    ByVal bTipo As Byte) As StrVettToMat
        '******************************************************************
        '******************************************************************
        'DXYV molto simile a VtoT
        'dovendo usare le griglie serve sapere in quale campo si è

        'La temperatuara prodotta, senza interpolazioni è quella del
        'valore della y, senza l'x viene considerata la

        'L'analisi viene fatta sulle orizzontali y
        'Perchè più comodo essendo a strisce
        '********************************
        'Necessita modifiche per piano terra con interrato parziale:
        'l'allargamento viene da N(0)
        'la lunghezza verticale la prende da M(0) -> si deve portare il tutto
        'nel sistema di riferimento del concio da considerare
        'Gli indici nel matrice temp invece sono sempre quelli standard

        Dim vett As StrVettToMat
        Dim xx() As Double
        Dim yy As Double
        ReDim vett.te(2, 2)


        yy = y
        'Calcolo degli spessori verticali, incomincia a cercare dal basso
        If yy >= mSpessY(0) And yy <= mSpessY(1) Then
            vett.nLargh = N(0) + N(1) + N(2)
            xx = XtoJ(x, 0, N(0) + N(1) + N(2), indX0, deltaX)
            vett.j = xx(0) + indX0
            vett.x0 = xx(1)
            vett.dx = xx(2)

            xx = XtoJ(y, mSpessY(0), M(0), indY0, deltaY)
            vett.i = xx(0) + indY0
            vett.y0 = xx(1)
            vett.dy = xx(2)
        ElseIf yy >= mSpessY(1) And yy <= mSpessY1(1) Then
            vett.nLargh = N(1) + N(2)
            ' b0 is the number of cells in the blocks lying below this band.
            vett.b0 = (N(0) + N(1) + N(2)) * (M(0))
            vett.b1 = (N(0) + N(1) + N(2) + 1) * (M(0)) + N(0)

            xx = XtoJ(x, mSpessX(1), N(1), N(0), deltaX)
            vett.j = xx(0)
            vett.x0 = xx(1)
            vett.dx = xx(2)

            xx = XtoJ(y, mSpessY(1), 1, M(0), deltaY)
            vett.i = xx(0)
            vett.y0 = xx(1)
            vett.dy = xx(2)
        ElseIf yy >= mSpessY1(1) And yy <= mSpessY(2) Then
            vett.nLargh = N(1) + N(2)
            vett.b0 = (N(0) + N(1) + N(2)) * (M(0))
            vett.b1 = (N(0) + N(1) + N(2) + 1) * (M(0) + 1) - (N(1) + N(2) + 1)

            xx = XtoJ(x, mSpessX(1), N(1) + N(2), N(0), deltaX)
            vett.j = xx(0)
            vett.x0 = xx(1)
            vett.dx = xx(2)

            xx = XtoJ(y, mSpessY(1), M(1), M(0), deltaY)
            vett.i = xx(0)
            vett.y0 = xx(1)
            vett.dy = xx(2)
        ElseIf yy >= mSpessY(2) And yy <= mSpessY1(2) Then
            ' With block 2 the band spans columns from 0. Without it, it is a single row
            ' starting at mSpessY(2).
            If M(2) > 0 Then
                vett.nLargh = N(0) + N(1) + N(2)
                vett.b0 = (N(0) + N(1) + N(2)) * (M(0)) + (N(1) + N(2)) * M(1)
                vett.b1 = (N(0) + N(1) + N(2) + 1) * (M(0)) + (N(1) + N(2) + 1) * M(1)

                xx = XtoJ(x, mSpessX(0), N(0) + N(1), indX0, deltaX)
                vett.j = xx(0) + indX0
                vett.x0 = xx(1)
                vett.dx = xx(2)

                xx = XtoJ(y, mSpessY(2), M(2), M(0) + M(1), deltaY)
                vett.i = xx(0)
                vett.y0 = xx(1)
                vett.dy = xx(2)
            Else
                vett.nLargh = N(1) + N(2)
                vett.b0 = (N(0) + N(1) + N(2)) * (M(0)) + (N(1) + N(2)) * M(1)
                vett.b1 = (N(0) + N(1) + N(2) + 1) * (M(0) + 1) + (N(1) + N(2) + 1) * (M(1) - 1)

                xx = XtoJ(x, mSpessX(1), N(1), N(0), deltaX)
                vett.j = xx(0)
                vett.x0 = xx(1)
                vett.dx = xx(2)

                xx = XtoJ(y, mSpessY(2), 1, M(0) + M(1), deltaY)
                vett.i = xx(0)
                vett.y0 = xx(1)
                vett.dy = xx(2)
            End If
        ElseIf yy >= mSpessY1(2) And yy <= mSpessY(3) Then
            vett.nLargh = N(0) + N(1)
            vett.b0 = (N(0) + N(1) + N(2)) * (M(0)) + (N(1) + N(2)) * M(1)
            vett.b1 = (N(0) + N(1) + N(2) + 1) * (M(0) + 1) + (N(1) + N(2) + 1) * M(1) - (N(0) + N(1) + 1)

            xx = XtoJ(x, mSpessX(0), N(0) + N(1), indX0, deltaX)
            vett.j = xx(0) + indX0
            vett.x0 = xx(1)
            vett.dx = xx(2)

            xx = XtoJ(y, mSpessY(2), M(2), M(0) + M(1), deltaY)
            vett.i = xx(0)
            vett.y0 = xx(1)
            vett.dy = xx(2)
        Else
            vett.nLargh = N(1)
            vett.b0 = (N(0) + N(1) + N(2)) * (M(0)) + (N(1) + N(2)) * M(1) + (N(0) + N(1)) * M(2)
            vett.b1 = (N(0) + N(1) + N(2) + 1) * (M(0) + 1) + (N(1) + N(2) + 1) * M(1) + (N(0) + N(1) + 1) * M(2) - (N(1) + 1)

            xx = XtoJ(x, mSpessX(1), N(1), N(0), deltaX)
            vett.j = xx(0)
            vett.x0 = xx(1)
            vett.dx = xx(2)

            xx = XtoJ(y, mSpessY(3), M(3), M(0) + M(1) + M(2), deltaY)
            vett.i = xx(0)
            vett.y0 = xx(1)
            vett.dy = xx(2)
        End If

        ScriviVett(vett, bTipo)

        Return vett
    End Function

    '*****************************************************************
    '*****************************************************************
    Public Overrides Function IndToCoord(ByVal indice As Integer) As Double()

        Dim ncF1 As Integer
        Dim ncF2 As Integer
        Dim ncF3 As Integer
        Dim ncSt As Integer
        Dim ncR As Integer
        Dim jper As Integer
        Dim ind As Integer
        Dim x As Double
        Dim xy(1) As Double


        ' Node counts of blocks 0, 1 and 2. Block 3 rows hold N(1)+1 nodes.
        ncF1 = (N(0) + N(1) + N(2) + 1) * (M(0) + 1)   'primo blocco della finestra
        ncF2 = (N(1) + N(2) + 1) * M(1)
        ncF3 = (N(0) + N(1) + 1) * M(2)
        ncSt = N(1) + 1  'blocco della struttura
        ncR = (N(0) + N(1) + N(2) + 1)  'blocco di riferimento

        Select Case indice
            Case 0 To ncF1 - 1
                jper = ncR
                ind = indice \ jper
                x = indice - ind * jper
            ' Within a block, integer division by the row width gives the row, and the
            ' remainder gives the column, shifted by the block's first column and first row.
            ' Example: width 4, N(0) = 1, M(0) = 2, index ncF1 + 5 gives row 4, column 2.
            Case ncF1 To ncF1 + ncF2 - 1
                jper = N(1) + N(2) + 1
                ind = (indice - ncF1) \ jper
                x = indice - ncF1 - ind * jper + N(0)
                ind = ind + (M(0) + 1)
            Case ncF1 + ncF2 To ncF1 + ncF2 + ncF3 - 1
                jper = N(0) + N(1) + 1
                ind = (indice - ncF1 - ncF2) \ jper
                x = indice - ncF1 - ncF2 - ind * jper
                ind = ind + (M(0) + M(1) + 1)
            Case Else
                jper = ncSt
                ind = (indice - ncF1 - ncF2 - ncF3) \ jper
                x = indice - ncF1 - ncF2 - ncF3 - ind * jper + N(0)
                ind = ind + (M(0) + M(1) + M(2) + 1)
        End Select

        ' Row and column are clamped to the last grid line so the deltaY and deltaX sums stay
        ' in range.
        If ind > M(0) + M(1) + M(2) + M(3) Then
            ind = M(0) + M(1) + M(2) + M(3)
        End If
        If x > N(0) + N(1) + N(2) Then
            x = N(0) + N(1) + N(2)
        End If

        xy(0) = 0.0
        ' Coordinates are cumulative sums of cell sizes, read from index 1.
        For J As Integer = 1 To x
            xy(0) = xy(0) + deltaX(J)
        Next

        xy(1) = 0.0
        For J As Integer = 1 To ind
            xy(1) = xy(1) + deltaY(J)
        Next

        Return (xy)

    End Function

    '***********************************************
    '***********************************************
    Public Overrides Sub Ridim()
        Dim nCon As Integer

        ReDim deltaX(N(0) + N(1) + N(2))
        ReDim deltaY(M(0) + M(1) + M(2) + M(3))

        ' nCon counts cells and mNmat counts nodes, block by block. Example: N = (1,2,1), M =
        ' (2,1,0,3) gives cells 8 + 3 + 0 + 6 = 17 and nodes 15 + 4 + 0 + 9 = 28. ReDim to
        ' nCon gives nCon+1 slots.
        nCon = M(0) * (N(0) + N(1) + N(2))
        nCon = nCon + M(1) * (N(1) + N(2))
        nCon = nCon + M(2) * (N(0) + N(1))
        nCon = nCon + M(3) * (N(1))
        ReDim lambda(nCon)
        ReDim mu1(nCon)

        mNmat = (M(0) + 1) * (N(0) + N(1) + N(2) + 1)
        mNmat += M(1) * (N(1) + N(2) + 1)
        mNmat += M(2) * (N(0) + N(1) + 1)
        mNmat += M(3) * (N(1) + 1)
    End Sub

    '****************************************************************
    '****************************************************************
    Protected Overrides Sub ScriviHsup(ByVal Bint() As Integer,
                                       ByVal val() As Double, ByVal btipo As Byte)
        Dim i As Integer

        ' btipo = 1 puts hP on every side, index 3 included. Otherwise index 3 keeps its
        ' earlier value and index 2 is zero, so the ho(2) load in ScriviTn is written only for
        ' btipo = 1.
        If btipo = 1 Then
            For i = 0 To 3
                hv(i) = hP
                ho(i) = hP
            Next
        Else
            'Riferito all'esterno
            hv(0) = he
            ho(0) = he

            'Riferito all'interno, ovvero a B1
            hv(1) = hiV
            ho(1) = hiOb

            'Calcolo il coefficiante di scambio orizzonbtale per condensa
            'Questo non viene trasportato nella struttura della matrice, che
            'serve solo al calcolo classico
            'Qui siamo nel caso generale, da B0 e B1 voso terra
            'La condensa scorre al più lungo sotto terra
            ho(2) = 0
            'Calcolo il coefficiante di scambio verticale
            hv(2) = 0 'Il calore latente non sale
        End If
    End Sub

    Protected Overrides Sub ScriviMat(ByVal bTipo As Byte)
        Dim indMat As Integer
        Dim indi As Integer

        'Primo blocco comune di N(0) + N(1) + N(2) conci
        ScriviMatSotto(N(0) + N(1) + N(2), 0, 0, 0, 0, ho(2), 0.0, 0, bTipo)

        'Blocchi interni M(0) - 1 file
        ScriviMatInt(1, M(0) - 1, N(0) + N(1) + N(2), N(0) + N(1) + N(2), N(0) + N(1) + N(2),
                     0, 0, 0, 0, 0, 0, bTipo)

        If M(2) = 0 Then
            If M(1) = 0 Then
                'Ultimo blocco prima del solaio M(0), caso senza allargamento M(1) e con allargamento M(2)
                indMat = (M(0) - 1) * (N(0) + N(1) + N(2))
                ' Node at column N(0) of row M(0)-1, the row below the top of block 0.
                indi = (M(0) - 1) * (N(0) + N(1) + N(2) + 1) + N(0)
                ScriviMatSopraIntSopra(N(0), N(1), N(2), 0, M(0) - 1, indi, indMat, ho(0), 0.0, hv(0),
                                       ho(1), hv(1), 0.0, bTipo)

                'Solaio, si poteva scrivere ScriviMatInt(1,1,N(1)+N(2),N(1)+N(2),N(1),N(0),M(0),
                'ma essendo un caso limite è stato escluso lo scambio per convenzione
                indMat = indMat + N(0) + N(1) + N(2)
                indi = indi + N(0) + N(1) + N(2) + 1 + N(2)

                ScriviMatInt(1, 1, N(1), N(1) + N(2), N(1), N(0), M(0), indi, indMat, hv(0), hv(1), bTipo)

            Else
                'Caso senza M(2) e con M(1)
                indMat = (M(0) - 1) * (N(0) + N(1) + N(2))
                indi = M(0) * (N(0) + N(1) + N(2) + 1) - (N(1) + N(2) + 1)
                ScriviMatSopraInt(N(0), N(1) + N(2), 0, M(0) - 1, indi, indMat, ho(0), 0.0, hv(0), 0.0, bTipo)

                'Multistrato
                indMat = indMat + N(0) + N(1) + N(2)
                indi = indi + N(0) + N(1) + N(2) + 1
                ScriviMatInt(1, M(1) - 1, N(1) + N(2), N(1) + N(2), N(1) + N(2), N(0), M(0), indi, indMat,
                             hv(0), 0.0, bTipo)

                indMat = indMat + (M(1) - 1) * (N(1) + N(2))
                indi = indi + (M(1) - 1) * (N(1) + N(2) + 1)

                ScriviMatIntSopra(N(1), N(2), N(0), M(0) + M(1) - 1, indi, indMat, ho(1),
                                  hv(0), hv(1), 0.0, bTipo)

                'Solaio
                indMat = indMat + N(1) + N(2)
                indi = indi + N(0) + N(1) + N(2) + 1 + N(2) - N(0)

                ScriviMatInt(1, 1, N(1), N(1) + N(2), N(1), N(0), M(0) + M(1), indi, indMat,
                             hv(0), hv(1), bTipo)

            End If
        Else
            'Caso con M(2)
            indMat = (M(0) - 1) * (N(0) + N(1) + N(2))
            indi = (M(0) - 1) * (N(0) + N(1) + N(2) + 1)
            ScriviMatIntSopra(N(0) + N(1), N(2), 0, M(0) - 1, indi, indMat, ho(1), 0.0, hv(1), 0.0, bTipo)

            'Multistrato, sarebbe irrealistico avere M(1) > 0
            indMat = indMat + N(0) + N(1) + N(2)
            indi = indi + N(0) + N(1) + N(2) + 1 + N(2)

            'Esclude il contributo sotto terra
            ScriviMatInt(1, 1, N(0) + N(1), N(0) + N(1) + N(2), N(0) + N(1), 0, M(0),
                         indi, indMat, 0.0, hv(1), bTipo)

            'Ulteriori sotto terra
            ScriviMatInt(2, M(2) - 1, N(0) + N(1), N(0) + N(1), N(0) + N(1), 0, M(0), indi, indMat,
                         0.0, hv(1), bTipo)

            'Ultimi M(2) conci a meno del solaio
            indMat = indMat + (M(2) - 1) * (N(0) + N(1))
            indi = indi + ((M(2) - 1) * (N(0) + N(1) + 1) + N(0))

            ScriviMatSopraInt(N(0), N(1), 0, M(0) + M(2) - 1, indi, indMat, ho(0), 0.0, hv(0), hv(1),
                              bTipo)

            indMat = indMat + N(0) + N(1)
            indi = indi + N(0) + N(1) + 1

            'Primo solaio interno senza il contributo di B1
            ScriviMatInt(1, 1, N(1), N(1), N(1), N(0), M(0) + M(2), indi, indMat, hv(0), hv(1), bTipo)
        End If

        'Strati interni, che su B1 trasmettono, su B0 riportano il contributo dell'allargamento
        'vedasi M(2) e M(1) >0
        ScriviMatInt(2, M(3) - 1, N(1), N(1), N(1), N(0), M(0) + M(1) + M(2), indi, indMat, hv(0), hv(1), bTipo)

        'Primo allargamento M(3) >= 2
        ScriviMatSopra(M(3), N(1), N(0), M(0) + M(1) + M(2), indi, indMat, 0.0, hv(0), hv(1), bTipo)
    End Sub

    '*****************************************************
    '*****************************************************
    Protected Overrides Sub ScriviTn(ByVal val() As Double)

        Dim btemp As Double 'temp media sotto terra

        ' ReDim clears tn, so nodes off the surfaces keep a zero load.
        ReDim tn(mNmat)
        Dim indRif As Integer


        'Calcolo dei valori di tn con indicizzazione sequenziale
        indRif = (M(0) + 1) * (N(0) + N(1) + N(2) + 1) - 1 + M(1) * (N(1) + N(2) + 1)
        'A questo punto incominciamo a ragionare sulla temperatura media
        'Consideriamo il suolo a temp. del livello piano terra senza variazioni


        'Il giunto della parete intermedia
        tn(indRif) = ho(1) * val(1) * deltaX(N(0) + N(1) + N(2)) / 2.0

        'Le partizioni intermedie


        For i As Integer = N(2) - 1 To 1 Step -1
            indRif = indRif - 1
            tn(indRif) = ho(1) * val(1) * (deltaX(N(0) + N(1) + i) + deltaX(N(0) + N(1) + i + 1)) / 2.0
        Next

        'Il concio che unisce la parete media al solaio
        indRif = indRif - 1
        tn(indRif) = hv(1) * val(1) * deltaY(M(0) + M(1) + 1) / 2.0 + ho(1) * val(1) * deltaX(N(0) + N(1) + 1) / 2.0

        'Il primo concio della parete media
        If M(2) > 0 Then
            indRif = indRif + N(0) + N(1) + N(2) + 1
        Else
            indRif = indRif + N(1) + N(2) + 1
        End If
        tn(indRif) = hv(1) * val(1) * (deltaY(M(0) + M(1) + 1) + deltaY(M(0) + M(1) + 2)) / 2.0

        For i As Integer = 2 To M(2)
            indRif = indRif + N(0) + N(1) + 1
            tn(indRif) = hv(1) * val(1) * (deltaY(M(0) + M(1) + i) + deltaY(M(0) + M(1) + i + 1)) / 2.0
        Next

        'Il concio che unisce la parte media al solaio intermedio
        If M(2) > 0 Then
            indRif = indRif + N(1) + 1
            tn(indRif) = hv(1) * val(1) * (deltaY(M(0) + M(1) + M(2) + 1) + deltaY(M(0) + M(1) + M(2) + 2)) / 2.0
        End If

        'Conci intermedi partizione terra, 
        'Essendo la temperatura al livello del terreno
        'e la zona sotto terra l'unica variabile lo calcoliamo
        'I due casi sono raggruppati 

        For i As Integer = 2 To M(3) - 1
            indRif = indRif + N(1) + 1
            tn(indRif) = hv(1) * val(1) * (deltaY(M(0) + M(1) + M(2) + i) + deltaY(M(0) + M(1) + M(2) + i + 1)) / 2.0
        Next

        'Il primo concio che va a toccare la linea di terra
        indRif = indRif + N(1) + 1
        tn(indRif) = hv(1) * val(1) * deltaY(M(0) + M(1) + M(2) + M(3)) / 2.0

        'le partizioni all'esterno su B0, la temperatura la calcolo
        'Le mie incognite le sposto tutte a destra

        'Le mie partizioni superiori
        indRif = M(0) * (N(0) + N(1) + N(2) + 1)
        If M(2) > 0 Then
            indRif = indRif + N(0) + N(1) + N(2) + 1
            indRif = indRif + (M(2) - 1) * (N(0) + N(1) + 1)
        End If

        'Il primo concio orizzontale verso il nucleo è diverso
        tn(indRif) = ho(0) * val(0) * deltaX(1) / 2.0

        'Le N(0) partizioni orizzontali
        For i As Integer = 1 To N(0) - 1
            indRif = indRif + 1
            tn(indRif) = ho(0) * val(0) * (deltaX(i) + deltaX(i + 1)) / 2.0
        Next

        'Il primo concio verticale intermedio è diverso
        indRif = indRif + 1
        tn(indRif) = ho(0) * val(0) * deltaX(N(0)) / 2.0 + hv(0) * val(0) * deltaY(M(0) + M(2) + 1) / 2.0

        If M(2) > 0 Then
            indRif = indRif + N(1) + 1
        Else
            indRif = indRif + N(1) + N(2) + 1
        End If
        tn(indRif) = hv(0) * val(0) * (deltaY(M(0) + M(2) + 1) + deltaY(M(0) + M(2) + 2)) / 2.0

        For i As Integer = 2 To M(1)
            indRif = indRif + N(1) + N(2) + 1
            tn(indRif) = hv(0) * val(0) * (deltaY(M(0) + i) + deltaY(M(0) + i + 1)) / 2.0
        Next

        If M(1) > 0 Then
            indRif = indRif + N(1) + N(2) + 1
            tn(indRif) = hv(0) * val(0) * (deltaY(M(0) + M(1) + 1) + deltaY(M(0) + M(1) + 2)) / 2.0
        End If

        '*****************************************************************
        'Partizioni interne B0 del pezzetto di parete esterna sottoterra
        For i As Integer = 2 To M(3) - 1
            indRif = indRif + N(1) + 1
            tn(indRif) = hv(0) * val(0) * (deltaY(M(0) + M(1) + M(2) + i) + deltaY(M(0) + M(1) + M(2) + i + 1)) / 2.0
        Next

        indRif = indRif + N(1) + 1
        tn(indRif) = hv(0) * val(0) * deltaY(M(0) + M(1) + M(2) + M(3)) / 2.0

        'Il concio orizzontale su B0
        If ho(2) <> 0 Then
            'La temperatura sia piano terra che solaio è uguale a quella interna
            btemp = it.zenvozo.base.ZenvozoUtil.PressSat(temp(0), 0)
            indRif = 0
            tn(indRif) = ho(2) * btemp * deltaX(1) / 2.0
            For i As Integer = 1 To N(0) + N(1) + N(2) - 1
                indRif = indRif + 1
                tn(indRif) = ho(2) * btemp * (deltaX(i) + deltaX(i + 1)) / 2.0
            Next
            indRif = indRif + 1
            tn(indRif) = ho(2) * btemp * deltaX(N(0) + N(1) + N(2)) / 2.0
        End If

    End Sub
End Class
