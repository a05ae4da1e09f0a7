''' <summary>
''' Specializes the two-dimensional finite-element base class for a mesh made of seven horizontal
''' bands of node rows, each band with its own width and column offset built from sums of the N
''' entries. Ridim must run first, because it sizes the grids and fills the per-band width table mNl
''' and the running cell and node totals mB0 and mB1 that every other method indexes with.
''' ScriviHsup picks the coefficients ho and hv for the three sides. ScriviMat and ScriviTn then use
''' them to write the matrix band by band and the load vector along the side paths. CalcTempSup
''' reads temp along those same paths to build profiles, integrals and the lowest flagged
''' temperature, and CalcPsi turns the integrals into boundary terms held in ClsFlusso objects.
''' IndToCoord and VtoEF convert between node indices and x, y positions using the same tables plus
''' the thicknesses from CalcSpess.
''' </summary>
Public Class ClsElFinT
    Inherits ClsElFin2D

    ''' <summary>
    ''' Nodes are numbered row by row, band after band. Band 0 holds M(0)+1 rows, so its bottom row
    ''' is included, and each later band adds M(g) rows on top. Example with every N and M equal to
    ''' 1: mNl = 5,4,4,3,2,2,1, mB1 = 12,17,22,26,29,32,34 and mB0 = 5,9,13,16,18,20,21, so mNmat is
    ''' 34 and lambda gets 22 slots.
    ''' </summary>
    Public Overrides Sub Ridim()
        ' Both step arrays are sized one past their total step count, and the step loops in the
        ' methods below start reading at index 1.
        ReDim deltaX(N(0) + N(1) + N(2) + N(3) + N(4))
        ReDim deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6))
        ReDim mNl(6)
        ReDim mB0(6)
        ReDim mB1(6)
        ' Column spans: band 0 covers all five groups, band 2 starts at column 0, bands 1, 3 and 5
        ' start after N(0), and bands 4 and 6 start after N(0)+N(1); IndToCoord adds the same
        ' offsets.
        mNl(0) = N(0) + N(1) + N(2) + N(3) + N(4)
        mNl(1) = N(1) + N(2) + N(3) + N(4)
        mNl(2) = N(0) + N(1) + N(2) + N(3)
        mNl(3) = N(1) + N(2) + N(3)
        mNl(4) = N(2) + N(3)
        mNl(5) = N(1) + N(2)
        mNl(6) = N(2)
        mB0(0) = M(0) * mNl(0)
        ' Band 0 counts its bottom row as well, hence M(0)+1 rows of mNl(0)+1 nodes; later bands
        ' count only the rows above the row they share with the band below.
        mB1(0) = (M(0) + 1) * (mNl(0) + 1)
        For i As Integer = 1 To 6
            mB0(i) = mB0(i - 1) + M(i) * mNl(i)
            mB1(i) = mB1(i - 1) + M(i) * (mNl(i) + 1)
        Next
        ' lambda and mu1 get one entry per cell, indexed 0 to mB0(6).
        ReDim lambda(mB0(6))
        ReDim mu1(mB0(6))

        ' mNmat is the total node count, and ScriviTn sizes tn from it.
        mNmat = mB1(6)


    End Sub

    ''' <summary>
    ''' ho pairs with x-steps and hv with y-steps in ScriviTn and CalcPsi, so this must run before
    ''' both; slot 0 and slot 1 are the two sides and slot 2 is the bottom.
    ''' </summary>
    Protected Overrides Sub ScriviHsup(ByVal Bint() As Integer, ByVal val() As Double, ByVal btipo As Byte)

        ' btipo 1 gives every slot from 0 to 3 the value hp and ignores Bint and val.
        If btipo = 1 Then
            For i As Integer = 0 To 3
                ho(i) = hp
                hv(i) = hp
            Next
        Else

            ' Flag 0 uses he in both directions; otherwise hv gets hiV and ho gets hiOa when this
            ' side's value exceeds val(2), else hiOb, so equal values pick hiOb.
            If Bint(0) = 0 Then
                hv(0) = he
                ho(0) = he

            Else
                hv(0) = hiV
                If val(0) > val(2) Then
                    ho(0) = hiOa
                Else
                    ho(0) = hiOb
                End If
            End If
            ' Side 1 follows the same rule as side 0, also compared against val(2).
            If Bint(1) = 0 Then
                hv(1) = he
                ho(1) = he

            Else
                hv(1) = hiV
                If val(1) > val(2) Then
                    ho(1) = hiOa
                Else
                    ho(1) = hiOb
                End If
            End If
            ' The bottom sets only ho; when flagged it gets hiOb below both sides, hiOa at or
            ' above both, and the mean in between. Example: val = 20, 10, 15 lies between, so
            ' ho(2) = (hiOa + hiOb) / 2.
            If Bint(2) = 0 Then
                ho(2) = he

            ElseIf val(2) < val(0) And val(2) < val(1) Then
                ho(2) = hiOb
            ElseIf val(2) >= val(0) And val(2) >= val(1) Then
                ho(2) = hiOa
            Else
                ho(2) = (hiOa + hiOb) / 2
            End If

        End If


    End Sub

    ''' <summary>
    ''' i tracks the element-row index, j the first cell index of the current row, and k a node
    ''' index taken from the mB1 totals. At each band change the code moves i, j and k to the band's
    ''' last row and calls a Sopra/Int variant with the widths of both bands. It then moves j and k
    ''' to the first row of the next non-empty band, so each call depends on the updates just before
    ''' it.
    ''' </summary>
    Protected Overrides Sub ScriviMat(ByVal bTipo As Byte)

        ' Band 0 is written first: its bottom row, which receives ho(2), then rows 1 to M(0)-1 at
        ' the full width mNl(0).
        ScriviMatSotto(mNl(0), 0, 0, 0, 0, ho(2), 0, 0, bTipo)
        ScriviMatInt(1, M(0) - 1, mNl(0), mNl(0), mNl(0), 0, 0, 0, 0, 0, 0, bTipo)

        ' i is now band 0's last element row, and j is the first cell of that row, one row of
        ' mNl(0) cells back from mB0(0).
        Dim i As Integer = M(0) - 1
        Dim j As Integer = mB0(0) - mNl(0)
        Dim k As Integer
        ' The band resting on band 0 decides the path: band 1 when M(1) > 0, otherwise band 2,
        ' otherwise band 3 directly.
        If M(1) = 0 Then
            If M(2) = 0 Then
                ' k is mB1(0) less one row of mNl(0)+1 nodes and one of mNl(1)+1; with every N and
                ' M equal to 1 that is 12 - 6 - 5 = 1.
                k = mB1(0) - mNl(0) - 1 - (mNl(1) + 1)
                ScriviMatSopraIntSopra(N(0), mNl(3), N(4), 0, i, k, j, ho(0), 0, hv(0), ho(1), hv(1), 0, bTipo)
                i = i + 1
                j = mB0(0)
                ' Since M(1) is 0 here, mB1(1) equals mB1(0), and k lands on the first node of a
                ' row of mNl(3)+1 nodes ending there.
                k = mB1(1) - (mNl(3) + 1)
                ScriviMatInt(1, 1, mNl(3), mNl(3) + N(4), mNl(3), N(0), i, k, j, hv(0), hv(1), bTipo)

            Else
                ' Band 2 rests on band 0, which reaches N(4) steps further right (mNl(0) = mNl(2)
                ' + N(4)); that extra run is passed separately.
                k = mB1(0) - mNl(0) - 1 - (mNl(0) + 1)
                ScriviMatIntSopra(mNl(2), N(4), 0, i, k, j, ho(1), 0, hv(1), 0, bTipo)
                i = i + 1
                j = mB0(0)
                k = mB1(1) - (mNl(2) + 1)
                ScriviMatInt(1, 1, mNl(2), mNl(2) + N(4), mNl(2), 0, i, k, j, 0, hv(1), bTipo)
                ' The remaining rows of band 2 reuse the k from the first row; afterwards i, j and
                ' k move to band 2's last row for the change to band 3.
                ScriviMatInt(2, M(2) - 1, mNl(2), mNl(2), mNl(2), 0, i, k, j, 0, hv(1), bTipo)
                i = i + M(2) - 1
                j = mB0(2) - mNl(2)
                ' k backs off two rows from the end of band 2: its own top row of mNl(2)+1 nodes
                ' and one row of mNl(3)+1.
                k = mB1(2) - (mNl(2) + 1) - (mNl(3) + 1)
                ScriviMatSopraInt(N(0), mNl(3), 0, i, k, j, ho(0), 0, hv(0), hv(1), bTipo)
                i = i + 1
                j = mB0(2)
                k = mB1(2) - (mNl(3) + 1)
                ScriviMatInt(1, 1, mNl(3), mNl(3), mNl(3), N(0), i, k, j, hv(0), hv(1), bTipo)
            End If

        Else

            ' Band 1 rests on band 0 and starts N(0) steps in, so N(0) is passed as the left run
            ' next to the width mNl(1).
            k = mB1(0) - mNl(0) - 1 - (mNl(1) + 1)
            ScriviMatSopraInt(N(0), mNl(1), 0, i, k, j, ho(0), 0, hv(0), 0, bTipo)
            i = i + 1
            j = mB0(0)
            k = mB1(0) - (mNl(1) + 1)
            ScriviMatInt(1, M(1) - 1, mNl(1), mNl(1), mNl(1), N(0), i, k, j, hv(0), 0, bTipo)
            i = i + M(1) - 1
            j = mB0(1) - mNl(1)
            ' k backs off two rows of mNl(1)+1 nodes from the end of band 1.
            k = mB1(1) - 2 * (mNl(1) + 1)
            ' Band 3 over band 1: band 1 reaches N(4) further right, since mNl(1) = mNl(3) + N(4).
            ScriviMatIntSopra(mNl(3), N(4), N(0), i, k, j, ho(1), hv(0), hv(1), 0, bTipo)
            i = i + 1
            j = mB0(1)
            k = mB1(1) - (mNl(3) + 1)
            ScriviMatInt(1, 1, mNl(3), mNl(3) + N(4), mNl(3), N(0), i, k, j, hv(0), hv(1), bTipo)

        End If

        'I= 0-2

        If M(3) > 0 Then
            ' i, j and k come from whichever branch ran above, so band 3's middle rows continue
            ' from its first row.
            ScriviMatInt(2, M(3) - 1, mNl(3), mNl(3), mNl(3), N(0), i, k, j, hv(0), hv(1), bTipo)
            i = i + M(3) - 1
            j = mB0(3) - mNl(3)
            k = mB1(3) - (mNl(3) + 1)
            ' Band 3 is followed by band 6 when bands 4 and 5 are empty, by band 5 when only band
            ' 4 is empty, and by band 4 otherwise; k is pulled back by a different amount in each
            ' case.
            If M(4) + M(5) = 0 Then
                k = k - (N(2) + N(3) + 1)
                ScriviMatSopraIntSopra(N(1), N(2), N(3), N(0), i, k, j, ho(0), hv(0), hv(0), ho(1), hv(1), hv(1), bTipo)
                i = i + 1
                j = mB0(3)
                k = mB1(3) - mNl(6) - 1
                ScriviMatInt(1, 1, mNl(6), mNl(6) + N(3), mNl(6), N(0) + N(1), i, k, j, hv(0), hv(1), bTipo)
            ElseIf M(4) = 0 Then
                k = k - (N(1) + N(2) + N(3) + 1)
                ScriviMatIntSopra(N(1) + N(2), N(3), N(0), i, k, j, ho(1), hv(0), hv(1), hv(1), bTipo)
                i = i + 1
                j = mB0(3)
                k = mB1(3) - mNl(5) - 1
                ScriviMatInt(1, 1, mNl(5), mNl(5) + N(3), mNl(5), N(0), i, k, j, hv(0), hv(1), bTipo)
            Else
                k = k - (mNl(4) + 1)
                ScriviMatSopraInt(N(1), N(2) + N(3), N(0), i, k, j, ho(0), hv(0), hv(0), hv(1), bTipo)
                i = i + 1
                j = mB0(3)
                k = mB1(3) - mNl(4) - 1
                ScriviMatInt(1, 1, mNl(4), mNl(4), mNl(4), N(0) + N(1), i, k, j, hv(0), hv(1), bTipo)
            End If

        End If

        'IV 
        If M(4) > 0 Then
            ' Band 4 hands over to band 6, whose rows are N(3) narrower (mNl(4) = mNl(6) + N(3)).
            ScriviMatInt(2, M(4) - 1, mNl(4), mNl(4), mNl(4), N(0) + N(1), i, k, j, hv(0), hv(1), bTipo)
            i = i + M(4) - 1
            j = mB0(4) - mNl(4)
            k = mB1(4) - (mNl(4) + 1) - (N(2) + N(3) + 1)
            ScriviMatIntSopra(N(2), N(3), N(0) + N(1), i, k, j, ho(1), hv(0), hv(1), hv(1), bTipo)
            i = i + 1
            j = mB0(4)
            k = mB1(4) - mNl(6) - 1
            ScriviMatInt(1, 1, mNl(6), mNl(6) + N(3), mNl(6), N(0) + N(1), i, k, j, hv(0), hv(1), bTipo)
        End If
        'V
        If M(5) > 0 Then
            ' Band 5 also hands over to band 6, which starts N(1) further right than band 5.
            ScriviMatInt(2, M(5) - 1, mNl(5), mNl(5), mNl(5), N(0), i, k, j, hv(0), hv(1), bTipo)
            i = i + M(5) - 1
            j = mB0(5) - mNl(5)
            k = mB1(5) - (mNl(5) + 1) - (N(2) + 1)
            ScriviMatSopraInt(N(1), N(2), N(0), i, k, j, ho(0), hv(0), hv(0), hv(1), bTipo)
            i = i + 1
            j = mB0(5)
            k = mB1(5) - mNl(6) - 1
            ScriviMatInt(1, 1, mNl(6), mNl(6), mNl(6), N(0) + N(1), i, k, j, hv(0), hv(1), bTipo)
        End If
        'VI-VII
        ScriviMatInt(2, M(6) - 1, mNl(6), mNl(6), mNl(6), N(0) + N(1), i, k, j, hv(0), hv(1), bTipo)
        ScriviMatSopra(M(6), mNl(6), N(0) + N(1), i, k, j, 0, hv(0), hv(1), bTipo)


    End Sub

    ''' <summary>
    ''' tn is rebuilt from zero and only boundary nodes are filled. Each node gets coefficient times
    ''' value times half of each adjacent step, so a node between steps a and b gets h*val*(a+b)/2,
    ''' and a corner adds one x half-step and one y half-step. k is the node index, while d and c
    ''' count the y-steps and x-steps already passed.
    ''' </summary>
    Protected Overrides Sub ScriviTn(ByVal val() As Double)

        ReDim tn(mNmat)
        Dim c As Integer
        Dim d As Integer
        Dim k As Integer

        ' d counts the y-steps below side 0's start row; k starts at the first node of band 2's
        ' top row, or of band 0's top row when band 2 is empty.
        d = M(0) + M(2)

        If M(2) > 0 Then
            k = mB1(2) - (mNl(2) + 1)
        Else
            k = mB1(0) - (mNl(0) + 1)
        End If

        ' Example: ho(0) = 10, val(0) = 20 and deltaX(1) = 0.1 give 10*20*0.1/2 = 10 at this end
        ' node, while an inner node between two 0.1 steps gets 20.
        tn(k) = ho(0) * val(0) * deltaX(1) / 2
        For i As Integer = 1 To N(0) - 1
            k = k + 1
            tn(k) = ho(0) * val(0) * (deltaX(i) + deltaX(i + 1)) / 2
        Next
        k = k + 1
        ' At the node where the run turns upward, the last x half-step and the first y half-step
        ' are added together.
        tn(k) = ho(0) * val(0) * deltaX(N(0)) / 2 + hv(0) * val(0) * deltaY(d + 1) / 2
        c = N(0)
        For i As Integer = 1 To M(1)
            ' Moving up one row at the same column adds the node count of the row being left, here
            ' mNl(1)+1.
            k = k + mNl(1) + 1
            tn(k) = hv(0) * val(0) * (deltaY(d + i) + deltaY(d + i + 1)) / 2
        Next
        d = d + M(1)

        For i As Integer = 1 To M(3) - 1
            k = k + mNl(3) + 1
            ' When band 2 is empty, the row below band 3's first row reaches N(4) further right,
            ' so the first step up must also skip those N(4) nodes.
            If i = 1 And M(2) = 0 Then k = k + N(4)
            tn(k) = hv(0) * val(0) * (deltaY(d + i) + deltaY(d + i + 1)) / 2
        Next
        ' With a single row in band 3 the loop above does not run, so the N(4) skip is applied
        ' here instead.
        If M(3) = 1 And M(2) = 0 Then k = k + N(4)
        d = d + M(3)

        ' Band 3's top row gets a node here only when band 5 follows; otherwise, when N(1) > 0,
        ' the corner below takes that row.
        If M(3) > 0 And M(5) > 0 Then
            k = k + mNl(3) + 1
            tn(k) = hv(0) * val(0) * (deltaY(d) + deltaY(d + 1)) / 2
        End If

        ' Entering band 5 skips the N(3) nodes by which band 3's rows are wider, or N(4) when N(3)
        ' is 0 and band 2 is empty.
        For i As Integer = 1 To M(5) - 1
            k = k + mNl(5) + 1
            If i = 1 Then
                If N(3) > 0 Then
                    k = k + N(3)
                ElseIf M(2) = 0 Then
                    k = k + N(4)
                End If
            End If
            tn(k) = hv(0) * val(0) * (deltaY(d + i) + deltaY(d + i + 1)) / 2
        Next
        d = d + M(5)

        ' The run of N(1) x-steps lies one row above the last vertical node, and both of its ends
        ' are corners that mix x and y half-steps; c moves past those columns.
        If N(1) > 0 Then
            If M(5) > 0 Then
                k = k + mNl(5) + 1
            Else
                k = k + mNl(3) + 1
            End If
            tn(k) = val(0) * (hv(0) * deltaY(d) + ho(0) * deltaX(c + 1)) / 2
            For i As Integer = 1 To N(1) - 1
                k = k + 1
                tn(k) = ho(0) * val(0) * (deltaX(c + i) + deltaX(c + i + 1)) / 2
            Next
            c = c + N(1)
            k = k + 1
            tn(k) = val(0) * (ho(0) * deltaX(c) + hv(0) * deltaY(d + 1)) / 2
        End If


        ' The N(4) skip on band 4's first row applies only when bands 2 and 3 are both empty.
        For i As Integer = 1 To M(4)
            k = k + mNl(4) + 1
            If i = 1 And M(3) + M(2) = 0 Then k = k + N(4)
            tn(k) = hv(0) * val(0) * (deltaY(d + i) + deltaY(d + i + 1)) / 2
        Next
        d = d + M(4)

        ' Band 6 rows have N(2)+1 nodes; its first step may also skip N(3), or N(4), nodes when
        ' band 5 is empty.
        For i As Integer = 1 To M(6) - 1
            k = k + N(2) + 1
            If i = 1 And M(5) = 0 Then
                If N(3) = 0 Then
                    If M(2) = 0 Then k = k + N(4)
                Else : k = k + N(3)
                End If
            End If

            tn(k) = hv(0) * val(0) * (deltaY(d + i) + deltaY(d + i + 1)) / 2
        Next
        k = k + N(2) + 1
        ' The topmost node of the side gets only the half-step below it.
        tn(k) = hv(0) * val(0) * (deltaY(d + M(6))) / 2

        ' Side 1 starts at mB1(1)-1, the last node counted through band 1, and walks left N(4)
        ' steps by decreasing k; c marks the column where that run ends.
        c = N(0) + N(1) + N(2) + N(3)
        d = M(0) + M(1)
        k = mB1(1) - 1
        tn(k) = ho(1) * val(1) * deltaX(c + N(4)) / 2
        For i As Integer = N(4) - 1 To 1 Step -1
            k = k - 1
            tn(k) = ho(1) * val(1) * (deltaX(c + i) + deltaX(c + i + 1)) / 2
        Next
        k = k - 1
        ' The end of the leftward run is a corner that also takes half of the first y-step above.
        tn(k) = ho(1) * val(1) * deltaX(c + 1) / 2 + hv(1) * val(1) * deltaY(d + 1) / 2
        For i As Integer = 1 To M(2)
            k = k + mNl(2) + 1
            ' The first step into band 2 skips the N(4) nodes by which the row below is wider:
            ' mNl(2)+1 plus N(4).
            If i = 1 Then k = k + N(4)
            tn(k) = hv(1) * val(1) * (deltaY(d + i) + deltaY(d + i + 1)) / 2
        Next

        d = d + M(2)
        ' If band 4 is empty, band 3's last step up is a corner combining a y half-step with the
        ' x-step at column c.
        If M(3) > 0 Then
            For i As Integer = 1 To M(3) - 1
                k = k + mNl(3) + 1
                If M(2) = 0 And i = 1 Then k = k + N(4)
                tn(k) = hv(1) * val(1) * (deltaY(d + i) + deltaY(d + i + 1)) / 2
            Next
            d = d + M(3)
            If M(4) > 0 Then
                k = k + mNl(3) + 1
                tn(k) = hv(1) * val(1) * (deltaY(d) + deltaY(d + 1)) / 2
            Else
                k = k + mNl(3) + 1
                tn(k) = val(1) * (hv(1) * deltaY(d) + ho(1) * deltaX(c)) / 2
            End If
        End If
        ' Band 4 follows the same N(4) skip rule as side 0; its last node is a corner with the
        ' x-step at column c.
        If M(4) > 0 Then
            For i As Integer = 1 To M(4) - 1
                k = k + mNl(4) + 1
                If i = 1 And M(2) + M(3) = 0 Then k = k + N(4)
                tn(k) = hv(1) * val(1) * (deltaY(d + i) + deltaY(d + i + 1)) / 2
            Next
            d = d + M(4)
            k = k + mNl(4) + 1
            tn(k) = val(1) * (hv(1) * deltaY(d) + ho(1) * deltaX(c)) / 2
        End If

        ' c moves back to the start of the N(3) run, which is walked leftward; its final node is a
        ' corner that also takes half of the next y-step.
        If N(3) > 0 Then
            c = c - N(3)
            For i As Integer = N(3) - 1 To 1 Step -1
                k = k - 1
                tn(k) = ho(1) * val(1) * (deltaX(c + i) + deltaX(c + i + 1)) / 2
            Next
            k = k - 1
            tn(k) = val(1) * (ho(1) * deltaX(c + 1) + hv(1) * deltaY(d + 1)) / 2

        End If

        ' Side 1's rows in bands 5 and 6 use the same first-row skips as side 0.
        For i As Integer = 1 To M(5)
            k = k + mNl(5) + 1
            If i = 1 Then
                If N(3) > 0 Then
                    k = k + N(3)
                ElseIf M(2) = 0 Then
                    k = k + N(4)
                End If
            End If
            tn(k) = val(1) * (hv(1) * deltaY(d + i) + hv(1) * deltaY(d + i + 1)) / 2
        Next
        d = d + M(5)
        For i As Integer = 1 To M(6) - 1
            k = k + N(2) + 1
            If i = 1 And M(5) = 0 Then
                If N(3) > 0 Then
                    k = k + N(3)
                ElseIf M(2) = 0 Then
                    k = k + N(4)
                End If
            End If
            tn(k) = val(1) * (hv(1) * deltaY(d + i) + hv(1) * deltaY(d + i + 1)) / 2
        Next
        k = k + N(2) + 1
        ' The topmost node of side 1 gets only the half-step below it.
        tn(k) = val(1) * (hv(1) * deltaY(d + M(6))) / 2

        ' The bottom row, nodes 0 to mNl(0), is written last, replacing any value placed on those
        ' indices above.
        k = 0
        tn(k) = ho(2) * val(2) * deltaX(1) / 2
        For i As Integer = 1 To N(0) + N(1) + N(2) + N(3) + N(4) - 1
            k = k + 1
            tn(k) = ho(2) * val(2) * (deltaX(i) + deltaX(i + 1)) / 2
        Next
        k = k + 1
        tn(k) = ho(2) * val(2) * deltaX(N(0) + N(1) + N(2) + N(3) + N(4)) / 2

    End Sub

    ''' <summary>
    ''' After the calls to the base overload, the loop reads mSpessY to record in mSpessY1(i) the
    ''' height reached by the first row of each non-empty band from 2 to 6; VtoEF uses these values
    ''' to handle that row on its own.
    ''' </summary>
    Protected Overrides Sub CalcSpess()
        ReDim mSpessX(4)
        ReDim mSpessY(6)
        ReDim mSpessY1(6)

        CalcSpess(0, 0, 4, 0)
        CalcSpess(1, 0, 6, 0)


        ' sp sums M(0) to M(i-1), so deltaY(sp+1) is band i's first y-step. Example: with every M
        ' equal to 1 and i = 2, sp = 2 and the step is deltaY(3). Entries 0 and 1, and those of
        ' empty bands, stay 0.
        Dim sp As Integer = M(0)
        For i As Integer = 2 To 6
            sp = sp + M(i - 1)
            If M(i) > 0 Then
                mSpessY1(i) = mSpessY(i - 1) + deltaY(sp + 1)
            End If
        Next

    End Sub

    ''' <summary>
    ''' The band whose mB1 range holds the index is found first. The local offset is split into row
    ''' and column by that band's node width, the band's column offset and the rows of earlier bands
    ''' are added, and deltaX and deltaY are summed up to that column and row.
    ''' </summary>
    Public Overrides Function IndToCoord(ByVal indice As Integer) As Double()
        Dim i As Integer
        Dim j As Integer
        Dim nCol As Integer
        Dim k As Integer
        Dim dx As Double
        Dim dy As Double

        ' Band 0 includes the bottom row, so the quotient is already the global row.
        If indice < mB1(0) Then
            nCol = mNl(0) + 1
            i = Fix(indice / nCol)
            j = indice - (i * nCol)
        Else
            For g As Integer = 1 To 6
                ' k gathers M(0) to M(g-1), and the +1 below counts band 0's bottom row. Example
                ' with every N and M equal to 1: index 13 lies in band 1 (12 to 16) with width 5,
                ' giving local row 0, column 1 + N(0) = 2 and global row 0 + 1 + 1 = 2.
                k = k + M(g - 1)
                ' An empty band has mB1(g) equal to mB1(g-1), so it never matches.
                If indice >= mB1(g - 1) And indice < mB1(g) Then
                    nCol = mNl(g) + 1
                    i = Fix((indice - mB1(g - 1)) / nCol)
                    j = indice - mB1(g - 1) - (i * nCol)
                    If g = 1 Or g = 3 Or g = 5 Then j = j + N(0)
                    If g = 4 Or g = 6 Then j = j + N(0) + N(1)
                    i = i + k + 1
                End If
            Next
        End If
        ' The sums start at step 1, so column 0 and row 0 lie at coordinate 0.
        dx = 0
        For g As Integer = 1 To j
            dx = dx + deltaX(g)
        Next
        dy = 0
        For g As Integer = 1 To i
            dy = dy + deltaY(g)
        Next

        Return {dx, dy}
    End Function

    ''' <summary>
    ''' The band, or band first row, containing height y is found first. b then gets that part's
    ''' width nLargh, the bases b0 and b1 taken from mB0 and mB1, and for each axis the step index,
    ''' start coordinate and step size returned by XtoJ, before ScriviVett receives it.
    ''' </summary>
    Public Overrides Function VtoEF(ByVal x As Double, ByVal y As Double, ByVal bTipo As Byte) As StrVettToMat
        'CONTIENE LA CONVERSIONE DA COORDINATE GLOBALI A LOCALI, OSSIA DA UNA COPPIA DI VALORI (X,Y) AD UNA COPPIA DI VALORI (i,j)
        Dim a(2) As Double
        Dim b As StrVettToMat
        ReDim b.te(2, 2)

        ' Select Case takes the first matching range and includes both ends, so a y exactly on a
        ' boundary goes to the lower part; a range whose start exceeds its end, as when mSpessY1
        ' of an empty band is 0, never matches.
        Select Case y
            Case 0 To mSpessY(0)
                b.nLargh = mNl(0)
                a = XtoJ(x, 0, mNl(0), 0, deltaX)
                b.j = a(0) : b.x0 = a(1) : b.dx = a(2)
                a = XtoJ(y, 0, M(0), 0, deltaY)
                b.i = a(0) : b.y0 = a(1) : b.dy = a(2)
            Case mSpessY(0) To mSpessY(1)
                b.nLargh = mNl(1)
                b.b0 = mB0(0)
                b.b1 = mB1(0) - mNl(1) - 1
                a = XtoJ(x, mSpessX(0), mNl(1), N(0), deltaX)
                b.j = a(0) : b.x0 = a(1) : b.dx = a(2)
                a = XtoJ(y, mSpessY(0), M(1), M(0), deltaY)
                b.i = a(0) : b.y0 = a(1) : b.dy = a(2)


            ' Band 2's first row gets the width of band 0's row, mNl(2) + N(4), while the rows
            ' above it drop back to mNl(2).
            Case mSpessY(1) To mSpessY1(2)
                b.nLargh = (mNl(2) + N(4))
                b.b0 = mB0(1)
                b.b1 = mB1(1) - mNl(0) - 1
                a = XtoJ(x, 0, mNl(2), 0, deltaX)
                b.j = a(0) : b.x0 = a(1) : b.dx = a(2)
                a = XtoJ(y, mSpessY(1), M(2), M(0) + M(1), deltaY)
                b.i = a(0) : b.y0 = a(1) : b.dy = a(2)

            Case mSpessY1(2) To mSpessY(2)

                b.nLargh = mNl(2)
                b.b0 = mB0(1)
                b.b1 = mB1(1) - mNl(2) - 1
                a = XtoJ(x, 0, mNl(2), 0, deltaX)
                b.j = a(0) : b.x0 = a(1) : b.dx = a(2)
                a = XtoJ(y, mSpessY(1), M(2), M(0) + M(1), deltaY)
                b.i = a(0) : b.y0 = a(1) : b.dy = a(2)
            ' Band 3's first row gains N(4) only when band 2 is empty, matching the stride skips
            ' in ScriviTn.
            Case mSpessY(2) To mSpessY1(3)
                b.nLargh = mNl(3)
                If M(2) = 0 Then b.nLargh = b.nLargh + N(4)
                b.b0 = mB0(2)
                ' b1 steps back from the end of band 2 by the chosen width plus one node.
                b.b1 = mB1(2) - b.nLargh - 1
                a = XtoJ(x, mSpessX(0), mNl(3), N(0), deltaX)
                b.j = a(0) : b.x0 = a(1) : b.dx = a(2)
                a = XtoJ(y, mSpessY(2), M(3), M(0) + M(1) + M(2), deltaY)
                b.i = a(0) : b.y0 = a(1) : b.dy = a(2)

            Case mSpessY1(3) To mSpessY(3)
                b.nLargh = mNl(3)
                b.b0 = mB0(2)
                b.b1 = mB1(2) - mNl(3) - 1
                a = XtoJ(x, mSpessX(0), mNl(3), N(0), deltaX)
                b.j = a(0) : b.x0 = a(1) : b.dx = a(2)
                a = XtoJ(y, mSpessY(2), M(3), M(0) + M(1) + M(2), deltaY)
                b.i = a(0) : b.y0 = a(1) : b.dy = a(2)

            Case mSpessY(3) To mSpessY1(4)
                b.nLargh = mNl(4)
                If M(2) + M(3) = 0 Then b.nLargh = b.nLargh + N(4)
                b.b0 = mB0(3)
                b.b1 = mB1(3) - b.nLargh - 1
                a = XtoJ(x, mSpessX(1), mNl(4), N(0) + N(1), deltaX)
                b.j = a(0) : b.x0 = a(1) : b.dx = a(2)
                a = XtoJ(y, mSpessY(3), M(4), M(0) + M(1) + M(2) + M(3), deltaY)
                b.i = a(0) : b.y0 = a(1) : b.dy = a(2)

            Case mSpessY1(4) To mSpessY(4)
                b.nLargh = mNl(4)
                b.b0 = mB0(3)
                b.b1 = mB1(3) - mNl(4) - 1
                a = XtoJ(x, mSpessX(1), mNl(4), N(0) + N(1), deltaX)
                b.j = a(0) : b.x0 = a(1) : b.dx = a(2)
                a = XtoJ(y, mSpessY(3), M(4), M(0) + M(1) + M(2) + M(3), deltaY)
                b.i = a(0) : b.y0 = a(1) : b.dy = a(2)

            ' Band 5's first row widens by N(3), or by N(4) when N(3) is 0 and band 2 is empty,
            ' matching the skips in ScriviTn and CalcTempSup.
            Case mSpessY(4) To mSpessY1(5)
                b.nLargh = mNl(5)
                If N(3) > 0 Then
                    b.nLargh = b.nLargh + N(3)
                ElseIf M(2) = 0 Then
                    b.nLargh = b.nLargh + N(4)
                End If
                b.b0 = mB0(4)
                b.b1 = mB1(4) - b.nLargh - 1
                a = XtoJ(x, mSpessX(0), mNl(5), N(0), deltaX)
                b.j = a(0) : b.x0 = a(1) : b.dx = a(2)
                a = XtoJ(y, mSpessY(4), M(5), M(0) + M(1) + M(2) + M(3) + M(4), deltaY)
                b.i = a(0) : b.y0 = a(1) : b.dy = a(2)

            Case mSpessY1(5) To mSpessY(5)
                b.nLargh = mNl(5)
                b.b0 = mB0(4)
                b.b1 = mB1(4) - mNl(5) - 1
                a = XtoJ(x, mSpessX(0), mNl(5), N(0), deltaX)
                b.j = a(0) : b.x0 = a(1) : b.dx = a(2)
                a = XtoJ(y, mSpessY(4), M(5), M(0) + M(1) + M(2) + M(3) + M(4), deltaY)
                b.i = a(0) : b.y0 = a(1) : b.dy = a(2)

            ' For band 6's first row the same widening applies only when band 5 is empty, and b1
            ' is pulled back by the same amount.
            Case mSpessY(5) To mSpessY1(6)
                b.nLargh = mNl(6)
                If M(5) = 0 Then
                    If N(3) > 0 Then
                        b.nLargh = b.nLargh + N(3)
                    ElseIf M(2) = 0 Then
                        b.nLargh = b.nLargh + N(4)
                    End If
                End If
                b.b0 = mB0(5)
                b.b1 = mB1(5) - mNl(6) - 1
                If M(5) = 0 Then
                    If N(3) > 0 Then
                        b.b1 = b.b1 - N(3)
                    ElseIf M(2) = 0 Then
                        b.b1 = b.b1 - N(4)
                    End If
                End If
                a = XtoJ(x, mSpessX(1), mNl(6), N(0) + N(1), deltaX)
                b.j = a(0) : b.x0 = a(1) : b.dx = a(2)
                a = XtoJ(y, mSpessY(5), M(6), M(0) + M(1) + M(2) + M(3) + M(4) + M(5), deltaY)
                b.i = a(0) : b.y0 = a(1) : b.dy = a(2)
            ' Any y that matches no range above lands here and is treated as band 6 above its
            ' first row.
            Case Else
                b.nLargh = mNl(6)
                b.b0 = mB0(5)
                b.b1 = mB1(5) - mNl(6) - 1
                a = XtoJ(x, mSpessX(1), mNl(6), N(0) + N(1), deltaX)
                b.j = a(0) : b.x0 = a(1) : b.dx = a(2)
                a = XtoJ(y, mSpessY(5), M(6), M(0) + M(1) + M(2) + M(3) + M(4) + M(5), deltaY)
                b.i = a(0) : b.y0 = a(1) : b.dy = a(2)
        End Select
        ScriviVett(b, bTipo)
        Return b

    End Function

    ''' <summary>
    ''' temp is read along the three side paths, and each profile is stored as value against running
    ''' length in mTempSup(side, n) and mXsup(side, n). Trapezoid integrals go into sSol and lSol
    ''' for x runs and into sPar and lPar for y runs. Those arrays are only added to here, so they
    ''' must come in zeroed. The lowest value on sides flagged 2 in cliBint, and its node index, are
    ''' kept too.
    ''' </summary>
    Protected Overrides Sub CalcTempSup(ByVal cliBint() As Integer, ByRef lPar() As Double, ByRef sPar() As Double, ByRef lSol() As Double, ByRef sSol() As Double)

        Dim f As Integer

        ' f is the largest of the three path lengths in steps; each profile also stores its start
        ' point, which gives f+1 slots.
        f = N(0) + N(1) + M(1) + M(3) + M(4) + M(5) + M(6)
        If f < N(3) + N(4) + M(2) + M(3) + M(4) + M(5) + M(6) Then
            f = N(3) + N(4) + M(2) + M(3) + M(4) + M(5) + M(6)
        End If
        If f < N(0) + N(1) + N(2) + N(3) + N(4) Then
            f = N(0) + N(1) + N(2) + N(3) + N(4)
        End If

        ReDim mTempSup(3, f)
        ReDim mXsup(3, f)
        Dim i, k, j As Integer


        Dim npar As Integer = 0
        Dim ja As Integer = 0
        'Fianco inferiore
        k = M(0) + M(2)
        ' Side 0 starts where ScriviTn starts it, at the first node of band 2's top row, or of
        ' band 0's when band 2 is empty; k holds the y-steps already below.
        If M(2) > 0 Then
            i = mB1(2) - (mNl(2) + 1)
        Else
            i = mB1(0) - (mNl(0) + 1)
        End If

        mTempSup(0, 0) = temp(i)
        mXsup(0, 0) = 0
        ' The start value seeds the minimum only when side 0 itself carries flag 2.
        If cliBint(0) = 2 Then
            mTempSupIntMin = mTempSup(0, 0)
            mIndTempSupMin = i
        End If

        For j = 1 To N(0)
            i = i + 1

            mTempSup(0, j) = temp(i)
            mXsup(0, j) = mXsup(0, j - 1) + deltaX(j)
            If cliBint(0) = 2 AndAlso mTempSupIntMin > mTempSup(0, npar + j) Then
                mTempSupIntMin = mTempSup(0, j)
                mIndTempSupMin = i
            End If
            ' Example: values 10 and 14 over a step of 0.5 add 12*0.5 = 6 to the integral and 0.5
            ' to the length.
            sSol(0) += (mTempSup(0, j - 1) + mTempSup(0, j)) / 2 * deltaX(j)
            lSol(0) += deltaX(j)

        Next
        npar = npar + N(0)

        ja = ja + N(0)
        For j = 1 To M(1)
            i = i + (mNl(1) + 1)
            mTempSup(0, npar + j) = temp(i)
            If cliBint(0) = 2 AndAlso mTempSupIntMin > mTempSup(0, npar + j) Then
                mTempSupIntMin = mTempSup(0, npar + j)
                mIndTempSupMin = i
            End If
            mXsup(0, npar + j) = mXsup(0, npar + j - 1) + deltaY(k + j)
            sPar(0) += (mTempSup(0, npar + j - 1) + mTempSup(0, npar + j)) / 2 * deltaY(k + j)
            lPar(0) += deltaY(k + j)

        Next
        npar += M(1)
        k = k + M(1)

        For j = 1 To M(3)
            i = i + (mNl(3) + 1)
            ' Entering band 3 also skips N(4) nodes when band 2 is empty, the same stride rule
            ' ScriviTn uses.
            If j = 1 AndAlso M(2) = 0 Then i = i + N(4)
            mTempSup(0, npar + j) = temp(i)
            If cliBint(0) = 2 AndAlso mTempSupIntMin > mTempSup(0, npar + j) Then
                mTempSupIntMin = mTempSup(0, npar + j)
                mIndTempSupMin = i
            End If
            mXsup(0, npar + j) = mXsup(0, npar + j - 1) + deltaY(k + j)
            sPar(0) += (mTempSup(0, npar + j - 1) + mTempSup(0, npar + j)) / 2 * deltaY(k + j)
            lPar(0) += deltaY(k + j)

        Next
        npar += M(3)
        k = k + M(3)

        ' Entering band 5 skips N(3) nodes, or N(4) when N(3) is 0 and band 2 is empty.
        For j = 1 To M(5)
            i = i + (mNl(5) + 1)
            If j = 1 Then
                If N(3) > 0 Then
                    i = i + N(3)
                ElseIf M(2) = 0 Then
                    i = i + N(4)
                End If
            End If

            mTempSup(0, npar + j) = temp(i)
            If cliBint(0) = 2 AndAlso mTempSupIntMin > mTempSup(0, npar + j) Then
                mTempSupIntMin = mTempSup(0, npar + j)
                mIndTempSupMin = i
            End If

            mXsup(0, npar + j) = mXsup(0, npar + j - 1) + deltaY(k + j)
            sPar(0) += (mTempSup(0, npar + j - 1) + mTempSup(0, npar + j)) / 2 * deltaY(k + j)
            lPar(0) += deltaY(k + j)
        Next
        npar += M(5)
        k = k + M(5)

        ' ja points into deltaX past the N(0) columns already walked, so this run reads the next
        ' N(1) x-steps.
        For j = 1 To N(1)
            i = i + 1
            mTempSup(0, npar + j) = temp(i)
            mXsup(0, npar + j) = mXsup(0, npar + j - 1) + deltaX(ja + j)
            If cliBint(0) = 2 AndAlso mTempSupIntMin > mTempSup(0, npar + j) Then
                mTempSupIntMin = mTempSup(0, npar + j)
                mIndTempSupMin = i
            End If
            sSol(0) += (mTempSup(0, npar + j - 1) + mTempSup(0, npar + j)) / 2 * deltaX(ja + j)
            lSol(0) += deltaX(ja + j)
        Next

        npar = npar + N(1)
        ja = ja + N(1)
        For j = 1 To M(4)
            i = i + (mNl(4) + 1)
            If j = 1 AndAlso M(3) + M(2) = 0 Then i = i + N(4)
            mTempSup(0, npar + j) = temp(i)

            If cliBint(0) = 2 AndAlso mTempSupIntMin > mTempSup(0, npar + j) Then
                mTempSupIntMin = mTempSup(0, npar + j)
                mIndTempSupMin = i
            End If
            mXsup(0, npar + j) = mXsup(0, npar + j - 1) + deltaY(k + j)
            sPar(0) += (mTempSup(0, npar + j - 1) + mTempSup(0, npar + j)) / 2 * deltaY(k + j)
            lPar(0) += deltaY(k + j)
        Next
        npar = npar + M(4)
        k = k + M(4)

        ' Band 6 rows have N(2)+1 nodes, the same as mNl(6)+1.
        For j = 1 To M(6)
            i = i + N(2) + 1
            If j = 1 AndAlso M(5) = 0 Then
                If N(3) > 0 Then
                    i = i + N(3)
                ElseIf M(2) = 0 Then
                    i = i + N(4)
                End If
            End If
            mTempSup(0, npar + j) = temp(i)

            If cliBint(0) = 2 AndAlso mTempSupIntMin > mTempSup(0, npar + j) Then
                mTempSupIntMin = mTempSup(0, npar + j)
                mIndTempSupMin = i
            End If
            mXsup(0, npar + j) = mXsup(0, npar + j - 1) + deltaY(k + j)
            sPar(0) += (mTempSup(0, npar + j - 1) + mTempSup(0, npar + j)) / 2 * deltaY(k + j)
            lPar(0) += deltaY(k + j)
        Next

        'Fianco sup
        npar = 0
        k = M(0) + M(1)
        ja = N(0) + N(1) + N(2) + N(3) + N(4)

        ' Side 1 walks left from its start, so ja - j + 1 reads the x-steps from the right end
        ' down.
        i = mB1(1) - 1
        mTempSup(1, 0) = temp(i)
        mXsup(1, 0) = 0
        If cliBint(1) = 2 Then
            ' If side 0 carries no flag 2, this call has not set the minimum yet, so side 1's
            ' first value replaces it outright.
            If (cliBint(0) < 2 Or mTempSupIntMin > mTempSup(1, 0)) Then
                mTempSupIntMin = mTempSup(1, 0)
                mIndTempSupMin = i
            End If
        End If

        For j = 1 To N(4)
            i = i - 1
            mTempSup(1, npar + j) = temp(i)
            If cliBint(1) = 2 AndAlso mTempSupIntMin > mTempSup(1, npar + j) Then
                mTempSupIntMin = mTempSup(1, npar + j)
                mIndTempSupMin = i
            End If
            mXsup(1, npar + j) = mXsup(1, npar + j - 1) + deltaX(ja - j + 1)
            sSol(1) += (mTempSup(1, npar + j - 1) + mTempSup(1, npar + j)) / 2 * deltaX(ja - j + 1)
            lSol(1) += deltaX(ja - j + 1)
        Next
        npar += N(4)
        ja = ja - N(4)

        For j = 1 To M(2)
            i = i + mNl(2) + 1
            If j = 1 Then
                ' Band 2's first row is reached by skipping the N(4) nodes that the row below
                ' extends past it.
                i = i + N(4)
            End If
            mTempSup(1, npar + j) = temp(i)

            If cliBint(1) = 2 AndAlso mTempSupIntMin > mTempSup(1, npar + j) Then
                mTempSupIntMin = mTempSup(1, npar + j)
                mIndTempSupMin = i
            End If
            mXsup(1, npar + j) = mXsup(1, npar + j - 1) + deltaY(k + j)
            sPar(1) += (mTempSup(1, npar + j - 1) + mTempSup(1, npar + j)) / 2 * deltaY(k + j)
            lPar(1) += deltaY(k + j)
        Next
        npar += M(2)
        k = k + M(2)

        For j = 1 To M(3)
            i = i + (mNl(3) + 1)
            If j = 1 AndAlso M(2) = 0 Then i = i + N(4)
            mTempSup(1, npar + j) = temp(i)
            If cliBint(1) = 2 AndAlso mTempSupIntMin > mTempSup(1, npar + j) Then
                mTempSupIntMin = mTempSup(1, npar + j)
                mIndTempSupMin = i
            End If
            mXsup(1, npar + j) = mXsup(1, npar + j - 1) + deltaY(k + j)
            sPar(1) += (mTempSup(1, npar + j - 1) + mTempSup(1, npar + j)) / 2 * deltaY(k + j)
            lPar(1) += deltaY(k + j)
        Next
        npar += M(3)
        k = k + M(3)

        For j = 1 To M(4)
            i = i + (mNl(4) + 1)
            If j = 1 AndAlso M(2) + M(3) = 0 Then i = i + N(4)
            mTempSup(1, npar + j) = temp(i)
            If cliBint(1) = 2 AndAlso mTempSupIntMin > mTempSup(1, npar + j) Then
                mTempSupIntMin = mTempSup(1, npar + j)
                mIndTempSupMin = i
            End If
            mXsup(1, npar + j) = mXsup(1, npar + j - 1) + deltaY(k + j)
            sPar(1) += (mTempSup(1, npar + j - 1) + mTempSup(1, npar + j)) / 2 * deltaY(k + j)
            lPar(1) += deltaY(k + j)
        Next
        npar += M(4)
        k = k + M(4)

        ' The leftward run of N(3) steps after the band 4 rows reads deltaX counting down from ja.
        For j = 1 To N(3)
            i = i - 1
            mTempSup(1, npar + j) = temp(i)
            If cliBint(1) = 2 AndAlso mTempSupIntMin > mTempSup(1, npar + j) Then
                mTempSupIntMin = mTempSup(1, npar + j)
                mIndTempSupMin = i
            End If
            mXsup(1, npar + j) = mXsup(1, npar + j - 1) + deltaX(ja + 1 - j)
            sSol(1) += (mTempSup(1, npar + j - 1) + mTempSup(1, npar + j)) / 2 * deltaX(ja + 1 - j)
            lSol(1) += deltaX(ja + 1 - j)
        Next
        npar += N(3)
        ja = ja - N(3)

        For j = 1 To M(5)
            i = i + mNl(5) + 1
            If j = 1 Then
                If N(3) > 0 Then
                    i = i + N(3)
                ElseIf M(2) = 0 Then
                    i = i + N(4)
                End If
            End If
            mTempSup(1, npar + j) = temp(i)
            If cliBint(1) = 2 AndAlso mTempSupIntMin > mTempSup(1, npar + j) Then
                mTempSupIntMin = mTempSup(1, npar + j)
                mIndTempSupMin = i
            End If
            mXsup(1, npar + j) = mXsup(1, npar + j - 1) + deltaY(k + j)
            sPar(1) += (mTempSup(1, npar + j - 1) + mTempSup(1, npar + j)) / 2 * deltaY(k + j)
            lPar(1) += deltaY(k + j)
        Next
        npar += M(5)
        k = k + M(5)

        For j = 1 To M(6)
            i = i + mNl(6) + 1
            If j = 1 AndAlso M(5) = 0 Then
                If N(3) > 0 Then
                    i = i + N(3)
                ElseIf M(2) = 0 Then
                    i = i + N(4)
                End If
            End If

            mTempSup(1, npar + j) = temp(i)
            If cliBint(1) = 2 AndAlso mTempSupIntMin > mTempSup(1, npar + j) Then
                mTempSupIntMin = mTempSup(1, npar + j)
                mIndTempSupMin = i
            End If
            mXsup(1, npar + j) = mXsup(1, npar + j - 1) + deltaY(k + j)
            sPar(1) += (mTempSup(1, npar + j - 1) + mTempSup(1, npar + j)) / 2 * deltaY(k + j)
            lPar(1) += deltaY(k + j)
        Next

        'Pozzetto
        npar = 0
        ' The bottom row is read from node 0 rightward and split into three sums: the first
        ' N(0)+N(1) steps go to sSol(2), the next N(2) to sSol(3) and the last N(3)+N(4) to
        ' sSol(4).
        i = 0
        k = 0
        mTempSup(2, 0) = temp(i)
        mXsup(2, 0) = 0
        If cliBint(2) = 2 Then
            ' The bottom's start value replaces the minimum outright when neither side 0 nor side
            ' 1 carries flag 2.
            If (cliBint(0) < 2 And cliBint(1) < 2) Or mTempSupIntMin > mTempSup(2, 0) Then
                mTempSupIntMin = mTempSup(2, 0)
                mIndTempSupMin = i
            End If
        End If

        For j = 1 To N(0) + N(1)
            i = i + 1
            mTempSup(2, j) = temp(i)

            If cliBint(2) = 2 AndAlso mTempSupIntMin > mTempSup(2, npar + j) Then
                mTempSupIntMin = mTempSup(2, j)
                mIndTempSupMin = i
            End If
            mXsup(2, j) = mXsup(2, j - 1) + deltaX(j)
            sSol(2) += (mTempSup(2, j - 1) + mTempSup(2, j)) / 2 * deltaX(j)
            lSol(2) += deltaX(j)
        Next

        npar += N(0) + N(1)
        k = N(0) + N(1)

        For j = 1 To N(2)
            i = i + 1
            mTempSup(2, npar + j) = temp(i)

            If cliBint(2) = 2 AndAlso mTempSupIntMin > mTempSup(2, npar + j) Then
                mTempSupIntMin = mTempSup(2, npar + j)
                mIndTempSupMin = i
            End If
            mXsup(2, npar + j) = mXsup(2, npar + j - 1) + deltaX(k + j)
            sSol(3) += (mTempSup(2, npar + j - 1) + mTempSup(2, npar + j)) / 2 * deltaX(k + j)
            lSol(3) += deltaX(k + j)
        Next
        npar += N(2)
        k = k + N(2)

        For j = 1 To N(3) + N(4)
            i = i + 1
            mTempSup(2, npar + j) = temp(i)

            If cliBint(2) = 2 AndAlso mTempSupIntMin > mTempSup(2, npar + j) Then
                mTempSupIntMin = mTempSup(2, npar + j)
                mIndTempSupMin = i
            End If
            mXsup(2, npar + j) = mXsup(2, npar + j - 1) + deltaX(k + j)
            sSol(4) += (mTempSup(2, npar + j - 1) + mTempSup(2, npar + j)) / 2 * deltaX(k + j)
            lSol(4) += deltaX(k + j)
        Next
    End Sub
    ''' <summary>
    ''' Each side's term is coefficient times (boundary value times length minus the temperature
    ''' integral), using the sums from CalcTempSup. Which sides carry flag 2 then decides how
    ''' FlInt1, FlInt2, FlEst1 and FlEst2 are built and which of bt0, bt1, bt2 sets mBtr.
    ''' </summary>
    Protected Overrides Sub CalcPsi(ByVal cliTemp() As Double, ByVal cliBint() As Integer, ByVal Upar As Double, ByVal Usol As Double, ByVal Upar2 As Double, ByVal Usol2 As Double, ByVal lPar() As Double, ByVal sPar() As Double, ByVal lSol() As Double, ByVal sSol() As Double)
        Dim phi1(3) As Double
        Dim phi2(3) As Double
        Dim e1 As Double  'Spessore della parete laterale sx
        Dim e2 As Double  'Spessore della parete laterale dx
        Dim finf As Double
        Dim fsup As Double
        Dim bt0 As Double
        Dim bt1 As Double
        Dim bt2 As Double

        ' The bottom is split around its middle run: phi2(2) covers the first part plus half of
        ' the N(2) run, and phi2(3) the last part plus the other half. Example: cliTemp(2) = 20,
        ' lengths 1 and 0.4 with integrals 15 and 6 give (20*1.2 - 18)*ho(2) = 6*ho(2).
        phi2(2) = (cliTemp(2) * (lSol(2) + lSol(3) / 2) - (sSol(2) + sSol(3) / 2)) * ho(2)
        phi2(3) = (cliTemp(2) * (lSol(4) + lSol(3) / 2) - (sSol(4) + sSol(3) / 2)) * ho(2)
        phi1(0) = (cliTemp(0) * lPar(0) - sPar(0)) * hv(0)
        phi2(0) = (cliTemp(0) * lSol(0) - sSol(0)) * ho(0)
        phi1(1) = (cliTemp(1) * lPar(1) - sPar(1)) * hv(1)
        phi2(1) = (cliTemp(1) * lSol(1) - sSol(1)) * ho(1)

        ' e1 is mSpessY(2) when band 2 has rows, else mSpessY(0); e2 likewise uses band 1. Some
        ' cases below add them to a lPar length.
        e1 = mSpessY(0)
        If M(2) > 0 Then e1 = mSpessY(2)
        e2 = mSpessY(0)
        If M(1) > 0 Then e2 = mSpessY(1)

        ' All ratios start at 1, so mBtr ends as 1 when no case matches, for example when all
        ' three sides or none carry flag 2.
        bt0 = 1
        bt1 = 1
        bt2 = 1

        ' Only the bottom is flagged: the difference used is cliTemp(2) minus the lower side
        ' value, and each side's ratio is its own difference over that. Example: cliTemp = 0, 5,
        ' 20 gives finf = 0, bt2 = 15/20 = 0.75 and bt1 = 1.
        If cliBint(0) < 2 And cliBint(1) < 2 And cliBint(2) = 2 Then
            finf = Math.Min(cliTemp(0), cliTemp(1))
            fsup = cliTemp(2)
            bt2 = (cliTemp(2) - cliTemp(1)) / (cliTemp(2) - finf)
            bt1 = (cliTemp(2) - cliTemp(0)) / (cliTemp(2) - finf)
            FlInt1 = New ClsFlusso((fsup - finf), phi2(2), lSol(2) + lSol(3) / 2, Usol2, bt1, 0, 0)
            FlInt2 = New ClsFlusso((fsup - finf), phi2(3), lSol(4) + lSol(3) / 2, Usol, bt2, 0, 0)
            ' Equal side flags keep each side's vertical and horizontal terms together; otherwise
            ' the vertical term of the side flagged 0 moves into the other side's external term.
            If cliBint(0) = cliBint(1) Then
                FlEst1 = New ClsFlusso((fsup - finf), -phi1(0) - phi2(0), lSol(0), Usol2, bt1, 0, 0)
                FlEst2 = New ClsFlusso((fsup - finf), -phi1(1) - phi2(1), lSol(1), Usol, bt2, 0, 0)
            ElseIf cliBint(0) = 0 Then
                FlEst1 = New ClsFlusso((fsup - finf), -phi2(0), lSol(0), Usol2, bt1, 0, 0)
                FlEst2 = New ClsFlusso((fsup - finf), -phi1(0) - phi1(1) - phi2(1), lSol(1), Usol, bt2, 0, 0)
            Else
                FlEst1 = New ClsFlusso((fsup - finf), -phi1(1) - phi1(0) - phi2(0), lSol(0), Usol2, bt1, 0, 0)
                FlEst2 = New ClsFlusso((fsup - finf), -phi2(1), lSol(1), Usol, bt2, 0, 0)
            End If
        End If

        ' Only side 1 is flagged: its ratios compare cliTemp(1) against the lower of cliTemp(0)
        ' and cliTemp(2).
        If cliBint(1) = 2 And cliBint(0) < 2 And cliBint(2) < 2 Then
            finf = Math.Min(cliTemp(0), cliTemp(2))
            fsup = cliTemp(1)
            bt2 = (cliTemp(1) - cliTemp(2)) / (cliTemp(1) - finf)
            bt0 = (cliTemp(1) - cliTemp(0)) / (cliTemp(1) - finf)
            FlInt1 = New ClsFlusso((fsup - finf), phi1(1), lPar(1), Upar, bt0, 0, 0)
            FlInt2 = New ClsFlusso((fsup - finf), phi2(1), lSol(1), Usol, bt2, 0, 0)
            FlEst1 = New ClsFlusso((fsup - finf), -phi1(0), lPar(0) + e1, Upar, bt0, 0, 0)
            FlEst2 = New ClsFlusso((fsup - finf), -phi2(2) - phi2(3) - phi2(0), lSol(3) + lSol(4), Usol, bt2, 0, 0)
        End If

        ' Two sides are flagged: fsup is their mean, finf is the third side's value, and the
        ' ratios stay at 1.
        If cliBint(0) < 2 And cliBint(1) = 2 And cliBint(2) = 2 Then
            fsup = 0.5 * (cliTemp(1) + cliTemp(2))
            finf = cliTemp(0)
            FlInt1 = New ClsFlusso((fsup - finf), phi2(2) + phi2(3), lSol(2) + lSol(3), Usol2, bt2, 0, 0)
            FlInt2 = New ClsFlusso((fsup - finf), phi1(1) + phi2(1), lPar(1) + e2, Upar, bt0, 0, 0)
            FlEst1 = New ClsFlusso((fsup - finf), -phi2(0), lSol(0), Usol2, bt2, 0, 0)
            FlEst2 = New ClsFlusso((fsup - finf), -phi1(0), lPar(0), Upar, bt0, 0, 0)
        End If

        ' Only side 0 is flagged: its ratios compare cliTemp(0) against the lower of cliTemp(1)
        ' and cliTemp(2).
        If cliBint(0) = 2 And cliBint(1) < 2 And cliBint(2) < 2 Then
            finf = Math.Min(cliTemp(1), cliTemp(2))
            fsup = cliTemp(0)
            bt2 = (cliTemp(0) - cliTemp(2)) / (cliTemp(0) - finf)
            bt0 = (cliTemp(0) - cliTemp(1)) / (cliTemp(0) - finf)
            FlInt1 = New ClsFlusso((fsup - finf), phi2(0), lSol(0), Usol2, bt2, 0, 0)
            FlInt2 = New ClsFlusso((fsup - finf), phi1(0), lPar(0), Upar, bt0, 0, 0)
            FlEst1 = New ClsFlusso((fsup - finf), -phi2(2) - phi2(3) - phi2(1), lSol(2) + lSol(3), Usol2, bt2, 0, 0)
            FlEst2 = New ClsFlusso((fsup - finf), -phi1(1), lPar(1) + e2, Upar, bt0, 0, 0)
        End If

        If cliBint(0) = 2 And cliBint(1) < 2 And cliBint(2) = 2 Then
            fsup = 0.5 * (cliTemp(0) + cliTemp(2))
            finf = cliTemp(1)

            FlInt1 = New ClsFlusso((fsup - finf), phi1(0) + phi2(0), lPar(0) + e1, Upar, bt0, 0, 0)
            FlInt2 = New ClsFlusso((fsup - finf), phi2(2) + phi2(3), lSol(3) + lSol(4), Usol, bt2, 0, 0)
            FlEst1 = New ClsFlusso((fsup - finf), -phi1(1), lPar(1), Upar, bt0, 0, 0)
            FlEst2 = New ClsFlusso((fsup - finf), -phi2(1), lSol(1), Usol, bt2, 0, 0)
        End If

        If cliBint(0) = 2 And cliBint(1) = 2 And cliBint(2) < 2 Then
            fsup = 0.5 * (cliTemp(0) + cliTemp(1))
            finf = cliTemp(2)
            FlInt1 = New ClsFlusso((fsup - finf), phi1(0) + phi2(0), lSol(0), Usol2, bt0, 0, 0)
            FlInt2 = New ClsFlusso((fsup - finf), phi1(1) + phi2(1), lSol(1), Usol, bt2, 0, 0)
            FlEst1 = New ClsFlusso((fsup - finf), -phi2(2), lSol(2) + 0.5 * lSol(3), Usol2, bt0, 0, 0)
            FlEst2 = New ClsFlusso((fsup - finf), -phi2(3), lSol(4) + 0.5 * lSol(3), Usol, bt2, 0, 0)

        End If
        ' mBtr takes the first ratio below 1 in the order bt2 then bt1, and otherwise bt0 whatever
        ' its value; in the example above it becomes 0.75.
        If bt2 < 1 Then
            mBtr = bt2
            Exit Sub
        End If
        If bt1 < 1 Then
            mBtr = bt1
            Exit Sub
        End If
        mBtr = bt0
    End Sub
End Class
