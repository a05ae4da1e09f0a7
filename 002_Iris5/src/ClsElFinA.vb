' Builds and post-processes a grid of rectangular cells laid out in thirteen horizontal bands.
' M(0..12) gives the number of cell rows in each band, and each band's width is a sum of the
' column groups N(0..12). Ridim must run before every other override, because it sizes deltaX and
' deltaY and builds mNl, mB0 and mB1, which every routine here uses to turn a band, row and column
' into a node index. CalcSpess turns cell sizes into band edge coordinates, and ScriviHsup picks
' the side coefficients ho and hv. ScriviMat and ScriviTn then fill the matrix and the tn vector
' over one shared node numbering. CalcTempSup reads temp along the four sides, IndToCoord and
' VtoEF map between node indices and positions, and CalcPsi turns the side sums into ClsFlusso
' objects.
Imports System.Math

''' <summary>
''' Hard-codes one band layout: each override spells out which column groups N(k) belong to each
''' band and how bands of different width join. The same sums are written out again in Ridim,
''' ScriviMat, ScriviTn, CalcTempSup, IndToCoord and VtoEF, so changing the groups of one band means
''' changing all of them together.
''' </summary>
Public Class ClsElFinA
    Inherits ClsElFin2D

    ''' <summary>
    ''' Sets nothing up; the band tables exist only after Ridim has run.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Sizes the cell-size arrays and builds the band tables. mNl(i) is the number of cells across
    ''' a row of band i. mB0(i) is the running count of cells through band i. mB1(i) is the running
    ''' count of nodes, since each row has mNl(i)+1 nodes. Example: N(2)=N(3)=N(4)=1 and M(0)=2 give
    ''' mNl(0)=3, mB0(0)=6 and mB1(0)=8.
    ''' </summary>
    Public Overrides Sub Ridim()
        ' deltaX is read from index 1, so its upper bound equals the number of column cells it
        ' holds. Groups 7, 8, 11 and 12 add no entries here, and the upper bands read the same
        ' deltaX through offsets such as N(7)+N(8)+N(2).
        ReDim deltaX(N(0) + N(1) + N(2) + N(3) + N(4) + N(5) + N(6) + N(9) + N(10))
        ' deltaY has one entry per cell row over all thirteen bands, also read from index 1.
        ReDim deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + M(7) + M(8) + M(9) + M(10) + M(11) + M(12))

        ' Each table has one slot per band, indices 0 to 12.
        ReDim mNl(12)
        ReDim mB0(12)
        ReDim mB1(12)

        ' Each entry lists the column groups present across that band. Closely matching sums
        ' reappear as nLargh in IndToCoord and as row strides in ScriviTn and CalcTempSup, so any
        ' change here must be carried to them.
        mNl(0) = N(2) + N(3) + N(4)
        mNl(1) = N(2) + N(3) + N(4) + N(5) + N(10)
        mNl(2) = N(1) + N(2) + N(3) + N(4) + N(9)

        mNl(3) = N(1) + N(2) + N(3) + N(4) + N(5) + N(9) + N(10)
        mNl(4) = N(0) + N(1) + N(2) + N(3) + N(4) + N(5) + N(9)
        mNl(5) = N(1) + N(9) + N(2) + N(3) + N(4) + N(5) + N(10) + N(6)
        mNl(6) = N(0) + N(1) + N(2) + N(3) + N(4) + N(5) + N(6) + N(9) + N(10)
        mNl(7) = N(7) + N(8) + N(9) + N(3) + N(10) + N(11)
        ' Band 7 includes N(4) only when group 11 exists. With N(11)=0 and N(4)=2, band 7's rows
        ' are two cells narrower than they would otherwise be.
        If N(11) > 0 Then mNl(7) += N(4)
        mNl(8) = N(8) + N(9) + N(3) + N(4) + N(10) + N(11) + N(12)
        mNl(9) = N(8) + N(9) + N(2) + N(3) + N(4) + N(10) + N(11)
        mNl(10) = N(9) + N(3) + N(10) + N(4) + N(11)
        mNl(11) = N(8) + N(2) + N(9) + N(3) + N(10)
        mNl(12) = N(9) + N(3) + N(10)

        ' Band 0 seeds both running totals. Every row counts one node more than it has cells.
        mB0(0) = M(0) * mNl(0)
        mB1(0) = M(0) * (mNl(0) + 1)
        ' Each later band adds its rows times its width. Continuing the example, M(1)=2 and
        ' mNl(1)=5 give mB0(1)=6+10=16 and mB1(1)=8+12=20; an empty band adds nothing and repeats
        ' the previous totals.
        For i = 1 To 12
            mB0(i) = mB0(i - 1) + M(i) * mNl(i)
            mB1(i) = mB1(i - 1) + M(i) * (mNl(i) + 1)
            ' Band 6 gets one extra row of mNl(6)+1 nodes, so there is one more node row than cell
            ' row in total. IndToCoord adds 1 to the row of any band above 6 for this reason, and
            ' ScriviTn, CalcTempSup and VtoEF reach that extra row's first node as
            ' mB1(6)-mNl(6)-1.
            If i = 6 Then mB1(i) += mNl(i) + 1
        Next
        ' lambda and mu1 get one slot per cell, up to the cell total mB0(12).
        ReDim lambda(mB0(12))
        ReDim mu1(mB0(12))

        ' mNmat, the node total, is the upper bound ScriviTn gives tn.
        mNmat = mB1(12)

    End Sub
    ''' <summary>
    ''' Turns cell sizes into coordinates. mSpessX holds x values per column group, and mSpessY
    ''' holds the y at which each band ends. mSpessY1 bounds, for each band, the single row that
    ''' meets its neighbour. VtoEF picks a band by testing y against these two arrays in order.
    ''' </summary>
    Protected Overrides Sub CalcSpess()

        Dim a As Integer
        Dim h As Integer

        ' All three arrays are re-created on every call, so no value survives from an earlier one.
        ReDim mSpessX(12)
        ReDim mSpessY(12)
        ReDim mSpessY1(12)

        ' PASSO 1 : calcolo la larghezza x delle canne

        CalcSpess(0, 0, 2, 0)
        ' Groups 7 to 9 are measured from zero like groups 0 to 2. a is the column count of groups
        ' 7, 8, 9 and 2, which is the column offset passed for group 3.
        CalcSpess(0, 7, 9, 0)
        a = N(7) + N(8) + N(9) + N(2)

        ' Group 3 comes after both group 2 and group 9. It is preset to the larger of their x
        ' values before the call that handles it with offset a.
        mSpessX(3) = Math.Max(mSpessX(2), mSpessX(9))
        CalcSpess(0, 3, 3, a)
        a += N(3)
        ' Groups 4 and 10 both start from group 3's value and share offset a. The offset then
        ' advances once, by N(4)+N(10), for the groups that follow them.
        mSpessX(4) = mSpessX(3)
        CalcSpess(0, 4, 4, a)
        mSpessX(10) = mSpessX(3)
        CalcSpess(0, 10, 10, a)
        a += N(4) + N(10)

        ' Groups 5 and 11 are each preset to the larger of groups 4 and 10. With mSpessX(4)=0.3
        ' and mSpessX(10)=0.35, both start from 0.35.
        mSpessX(5) = Math.Max(mSpessX(4), mSpessX(10))
        CalcSpess(0, 5, 6, a)
        mSpessX(11) = Math.Max(mSpessX(4), mSpessX(10))
        CalcSpess(0, 11, 12, a)

        ' PASSO 2: larghezze y delle righe

        CalcSpess(1, 0, 12, 0)

        ' h counts the cell rows already passed, so deltaY(h+1) is a band's first row and
        ' deltaY(h+M(i)) its last.
        h = 0
        For i = 0 To 5
            If M(i) > 0 Then
                ' For bands 0 to 5, mSpessY1(i) is reduced by the height of the band's last row.
                ' VtoEF treats the stretch from mSpessY1(i) to mSpessY(i) as that row. Empty bands
                ' are skipped, and h does not move for them.
                mSpessY1(i) -= deltaY(h + M(i))
                h += M(i)
            End If
        Next
        ' For bands 7 to 12, h first adds the previous band's rows, so h+1 is band i's first row.
        ' Band 6 is added at i=7, because the first loop stops at band 5.
        For i = 7 To 12
            h += M(i - 1)
            ' The end of the previous band plus the height of this band's first row. For example,
            ' mSpessY(6)=1.0 and deltaY(h+1)=0.05 give mSpessY1(7)=1.05.
            If M(i) > 0 Then mSpessY1(i) = mSpessY(i - 1) + deltaY(h + 1)
        Next

    End Sub
    ''' <summary>
    ''' Picks the coefficients for sides 0 to 3. hv(i) is the weight ScriviTn and CalcPsi apply to
    ''' lengths taken from deltaY, and ho(i) the weight for lengths taken from deltaX. Both are also
    ''' passed to the ScriviMat helpers. bTipo=1 sets every side to hP and ignores Bint and val.
    ''' Otherwise Bint(i)=0 gives he on both coefficients, and any other Bint gives hiV for hv and
    ''' hiOa or hiOb for ho.
    ''' </summary>
    Protected Overrides Sub ScriviHsup(ByVal Bint() As Integer, ByVal val() As Double, ByVal btipo As Byte)

        Dim i As Integer

        If btipo = 1 Then
            For i = 0 To 3
                ho(i) = hP
                hv(i) = hP
            Next
            Exit Sub
        End If

        For i = 0 To 3
            ' A side whose Bint is 0 uses he on both coefficients, whatever val holds.
            If Bint(i) = 0 Then
                hv(i) = he
                ho(i) = he
            Else
                hv(i) = hiV
                If i < 2 Then
                    ' Sides pair up as 0 with 3 and 1 with 2 through val(3-i). Sides 0 and 1 take
                    ' hiOb only when their val is strictly lower than their partner's. Sides 2 and
                    ' 3 take hiOa only when strictly higher. On a tie such as val(0)=val(3)=20,
                    ' side 0 gets hiOa and side 3 gets hiOb.
                    If val(i) < val(3 - i) Then
                        ho(i) = hiOb
                    Else
                        ho(i) = hiOa
                    End If
                Else
                    If val(i) > val(3 - i) Then
                        ho(i) = hiOa
                    Else
                        ho(i) = hiOb
                    End If
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Drives the matrix assembly one row at a time from band 0 to band 12, delegating each row to
    ''' a ScriviMat helper. Each helper receives cell counts, the band's column offset, the row
    ''' counter h, the node and cell offsets Bpas2 and Bpas, side coefficients and bTipo. Rows
    ''' inside a band have equal widths around them. The row where two bands meet is written by a
    ''' helper given the extra cells on one or both sides, so each band needs inner rows, a last row
    ''' and a joining row.
    ''' </summary>
    Protected Overrides Sub ScriviMat(ByVal bTipo As Byte)


        Dim h As Integer
        Dim Bpas As Integer
        Dim Bpas2 As Integer
        Dim lar As Integer
        Dim lar2 As Integer

        ' h is the row counter shared by every helper call. Each block below advances it by the
        ' rows it has written, so the next block starts on the right row.
        h = 0

        ' First row of band 0, width mNl(0), with column offset N(0)+N(1)+N(9). This is the value
        ' IndToCoord keeps in nOffs(0). Both offsets are 0.
        ScriviMatSotto(mNl(0), N(0) + N(1) + N(9), 0, 0, 0, 0, hv(0), hv(1), bTipo)

        ' ScriviMatInt takes the first and last row to write, then the row width and the widths of
        ' the rows before and after. Rows 1 to M(0)-2 are inner rows, so M(0) below 3 gives an
        ' empty range and writes none.
        ScriviMatInt(1, M(0) - 2, mNl(0), mNl(0), mNl(0), _
                            N(0) + N(1) + N(9), 0, 0, 0, _
                            hv(0), hv(1), bTipo)

        '' Inizio lavoro con la prima zona

        If M(1) = 0 Then
            ' lar is the width of the row after band 0. With band 1 empty it adds groups 1 and 9,
            ' and also group 0 when bands 2, 3 and 5 are empty too. With band 1 present it stays
            ' mNl(0).
            If M(2) + M(3) > 0 Then
                lar = mNl(0) + N(1) + N(9)
            ElseIf M(5) = 0 Then
                lar = mNl(0) + N(0) + N(1) + N(9)
            Else
                lar = mNl(0) + N(1) + N(9)
            End If
        Else
            lar = mNl(0)
        End If

        ' Band 0's last row is written separately because lar, not mNl(0), is the width of the row
        ' after it.
        ScriviMatInt(M(0) - 1, M(0) - 1, mNl(0), mNl(0), lar, N(0) + N(1) + N(9), 0, 0, 0, _
                            hv(0), hv(1), bTipo)

        ' h is set to band 0's last row, M(0)-1, before the joining row is written.
        h = M(0) - 1

        ' Bpas steps back lar cells from the end of band 0, and Bpas2 steps back lar+1 nodes, the
        ' extra 1 being the row's additional node. With mB0(0)=6, mB1(0)=8 and lar=3, this gives
        ' Bpas=3 and Bpas2=4.
        Bpas = mB0(0) - lar
        Bpas2 = mB1(0) - lar - 1

        ' With bands 1 to 3 empty, band 0 meets bands 4, 5 or 6 directly, and the helper depends
        ' on where extra cells appear. The arguments before h read as the extra cells on the first
        ' side, the shared width, the extra cells on the other side, then the column offset; a
        ' helper without a side drops that count.
        If M(1) + M(2) + M(3) = 0 Then

            If M(4) + M(5) = 0 Then
                ScriviMatSottoIntSotto(N(0) + N(1) + N(9), mNl(0), N(10) + N(5) + N(6), _
                                        0, h, Bpas2, Bpas, ho(0), 0, hv(0), ho(1), _
                                        hv(1), 0, bTipo)
            ElseIf M(4) > 0 Then
                If N(5) = 0 Then
                    ScriviMatSottoInt(N(0) + N(1) + N(9), mNl(0), 0, h, Bpas2, Bpas, ho(0), 0, _
                                            hv(0), hv(1), bTipo)
                Else
                    ScriviMatSottoIntSotto(N(0) + N(1) + N(9), mNl(0), N(10) + N(5), 0, h, Bpas2, _
                                    Bpas, ho(0), 0, hv(0), ho(1), hv(1), hv(1), bTipo)
                End If
            ElseIf N(1) + N(9) = 0 Then
                ScriviMatIntSotto(mNl(0), N(10) + N(5) + N(6), N(0), h, _
                                    Bpas2, Bpas, ho(1), hv(0), hv(1), 0, bTipo)
            Else
                ScriviMatSottoIntSotto(N(1) + N(9), mNl(0), N(10) + N(5) + N(6), N(0), h, _
                                        Bpas2, Bpas, ho(0), hv(0), hv(0), ho(1), hv(1), 0, bTipo)
            End If
            ' Each branch above writes exactly one joining row.
            h += 1
        End If

        ' Band 1 is the only band among bands 1 to 3. The joining row adds N(10)+N(5); band 1's
        ' inner and last rows follow; then the row that meets bands 4, 5 or 6.
        If M(1) > 0 And (M(2) + M(3)) = 0 Then

            '' gestione del sotto-intadiacente

            ScriviMatIntSotto(mNl(0), N(10) + N(5), N(0) + N(1) + N(9), h, Bpas2, Bpas, _
                                        ho(1), hv(0), hv(1), hv(1), bTipo)
            '' primo intadiacente
            h += 1

            ' Band 1's rows are addressed from the end of band 0.
            Bpas = mB0(0)
            Bpas2 = mB1(0)

            ScriviMatInt(1, M(1) - 2, mNl(1), mNl(1), mNl(1), N(0) + N(1) + N(9), h, Bpas2, Bpas, _
                                hv(0), hv(1), bTipo)
            ' The row after band 1 includes group 0 only when band 4 is empty. Both cases include
            ' groups 1 and 9.
            If M(4) > 0 Then
                lar = N(1) + N(9) + mNl(1)
            Else
                lar = N(0) + N(1) + N(9) + mNl(1)
            End If

            ScriviMatInt(M(1) - 1, M(1) - 1, mNl(1), mNl(1), lar, N(0) + N(1) + N(9), h, Bpas2, Bpas, _
                                hv(0), hv(1), bTipo)
            ' h moves to band 1's last row before its joining row.
            h += M(1) - 1
            Bpas = mB0(1) - lar
            Bpas2 = mB1(1) - lar - 1
            If M(4) + M(5) = 0 Then
                ScriviMatSottoIntSotto(N(0) + N(1) + N(9), mNl(1), N(6), 0, h, Bpas2, Bpas, ho(0), _
                               0, hv(0), ho(1), hv(1), 0, bTipo)
            ElseIf M(4) > 0 Then
                ScriviMatSottoInt(N(0) + N(1) + N(9), mNl(1), 0, h, Bpas2, Bpas, ho(0), _
                               0, hv(0), hv(1), bTipo)
            Else
                If N(1) + N(9) = 0 Then
                    ScriviMatIntSotto(mNl(1), N(6), N(0), h, Bpas2, Bpas, ho(1), hv(0), hv(1), 0, bTipo)
                Else
                    ScriviMatSottoIntSotto(N(1) + N(9), mNl(1), N(6), N(0), h, Bpas2, _
                                    Bpas, ho(0), hv(0), hv(0), ho(1), hv(1), 0, bTipo)
                End If
            End If
            h = h + 1

        End If

        ' Band 2 is the only band among bands 1 to 3. The joining row adds N(1)+N(9) beside band
        ' 0's width. Band 2's rows then use column offset N(0), because groups 1 and 9 now lie
        ' inside the band.
        If M(2) > 0 And (M(1) + M(3)) = 0 Then
            ScriviMatSottoInt(N(1) + N(9), mNl(0), N(0), h, Bpas2, Bpas, ho(0), hv(0), hv(0), hv(1), bTipo)
            h += 1
            Bpas = mB0(0)
            Bpas2 = mB1(0)
            ScriviMatInt(1, M(2) - 2, mNl(2), mNl(2), mNl(2), N(0), h, Bpas2, Bpas, _
                                hv(0), hv(1), bTipo)
            lar = mNl(2)
            ' Group 0 belongs to the row after band 2 only when band 5 is empty.
            If M(5) = 0 Then lar += N(0)

            ScriviMatInt(M(2) - 1, M(2) - 1, mNl(2), mNl(2), lar, N(0), h, Bpas2, Bpas, _
                                hv(0), hv(1), bTipo)
            h += M(2) - 1
            Bpas = mB0(2) - lar
            Bpas2 = mB1(2) - lar - 1
            If M(4) + M(5) = 0 Then
                ScriviMatSottoIntSotto(N(0), mNl(2), N(10) + N(5) + N(6), 0, h, Bpas2, Bpas, ho(0), _
                                       0, hv(0), ho(1), hv(1), 0, bTipo)
            ElseIf M(4) > 0 Then
                ' With band 4 above, groups 5 and 10 decide between a one-sided and a two-sided
                ' join.
                If N(5) + N(10) = 0 Then
                    ScriviMatSottoInt(N(0), mNl(2), 0, h, Bpas2, Bpas, ho(0), _
                                       0, hv(0), hv(1), bTipo)
                Else
                    ScriviMatSottoIntSotto(N(0), mNl(2), N(10) + N(5), 0, h, Bpas2, Bpas, ho(0), _
                                       0, hv(0), ho(1), hv(1), _
                                hv(1), bTipo)
                End If
            Else
                ScriviMatIntSotto(mNl(2), N(10) + N(5) + N(6), N(0), h, Bpas2, Bpas, ho(1), hv(0), hv(1), 0, bTipo)
            End If

            h = h + 1

        End If

        ' Band 3 is the only band among bands 1 to 3. Its joining row adds groups 1 and 9 on one
        ' side and N(10)+N(5) on the other at once.
        If M(3) > 0 And (M(1) + M(2)) = 0 Then
            ScriviMatSottoIntSotto(N(1) + N(9), mNl(0), N(10) + N(5), N(0), _
                            h, Bpas2, Bpas, ho(0), hv(0), hv(0), ho(1), hv(1), hv(1), bTipo)

            h += 1
            Bpas = mB0(0)
            Bpas2 = mB1(0)

            ScriviMatInt(1, M(3) - 2, mNl(3), mNl(3), mNl(3), N(0), h, Bpas2, Bpas, _
                                hv(0), hv(1), bTipo)
            ' Band 1 is empty and band 3 is not, so lar still holds mNl(0)+N(1)+N(9) from the
            ' band-0 step. Adding N(10)+N(5) makes it equal to mNl(3) before group 0 is
            ' considered.
            lar += N(10) + N(5)
            If M(5) = 0 Then lar += N(0)
            ScriviMatInt(M(3) - 1, M(3) - 1, mNl(3), mNl(3), lar, N(0), h, Bpas2, Bpas, _
                                hv(0), hv(1), bTipo)
            h += M(3) - 1
            Bpas = mB0(3) - lar
            Bpas2 = mB1(3) - lar - 1

            If M(4) + M(5) = 0 Then
                ScriviMatSottoIntSotto(N(0), mNl(3), N(6), 0, h, Bpas2, Bpas, ho(0), _
                               0, hv(0), ho(1), hv(1), 0, bTipo)
            ElseIf M(4) > 0 Then
                ScriviMatSottoInt(N(0), mNl(3), 0, h, Bpas2, Bpas, ho(0), _
                               0, hv(0), hv(1), bTipo)
            Else
                ScriviMatIntSotto(mNl(3), N(6), N(0), h, Bpas2, Bpas, ho(1), hv(0), hv(1), _
                                    0, bTipo)
            End If

            h = h + 1

        End If

        ' Bands 1 and 3 present, band 2 empty. Band 0 meets band 1 with N(10)+N(5) extra, band 1
        ' meets band 3 with groups 1 and 9 extra, and band 3 then meets bands 4, 5 or 6.
        If M(1) > 0 And M(2) = 0 And M(3) > 0 Then
            ScriviMatIntSotto(mNl(0), N(10) + N(5), N(0) + N(1) + N(9), h, Bpas2, Bpas, ho(1), _
                            hv(0), hv(1), hv(1), bTipo)
            h += 1

            Bpas = mB0(0)
            Bpas2 = mB1(0)

            ScriviMatInt(1, M(1) - 2, mNl(1), mNl(1), mNl(1), N(0) + N(1) + N(9), _
                                h, Bpas2, Bpas, hv(0), hv(1), bTipo)

            ' The row after band 1's last row here is band 3's first, which adds groups 1 and 9.
            lar = N(1) + N(9) + mNl(1)

            ScriviMatInt(M(1) - 1, M(1) - 1, mNl(1), mNl(1), lar, N(0) + N(1) + N(9), h, Bpas2, Bpas, _
                                hv(0), hv(1), bTipo)
            h += M(1) - 1
            Bpas = mB0(1) - lar
            Bpas2 = mB1(1) - lar - 1

            ' The joining row between bands 1 and 3 has width mNl(1) and adds N(1)+N(9), with
            ' offset N(0).
            ScriviMatSottoInt(N(1) + N(9), mNl(1), N(0), h, Bpas2, Bpas, ho(0), hv(0), hv(0), hv(1), bTipo)
            h += 1
            Bpas = mB0(1)
            Bpas2 = mB1(1)

            ScriviMatInt(1, M(3) - 2, mNl(3), mNl(3), mNl(3), N(0), h, Bpas2, Bpas, _
                                hv(0), hv(1), bTipo)

            lar = mNl(3)
            If M(5) = 0 Then lar += N(0)
            ScriviMatInt(M(3) - 1, M(3) - 1, mNl(3), mNl(3), lar, N(0), h, Bpas2, Bpas, _
                                hv(0), hv(1), bTipo)
            h += M(3) - 1
            Bpas = mB0(3) - lar
            Bpas2 = mB1(3) - lar - 1

            If M(4) + M(5) = 0 Then
                ScriviMatSottoIntSotto(N(0), mNl(3), N(6), 0, h, Bpas2, Bpas, ho(0), _
                               0, hv(0), ho(1), hv(1), 0, bTipo)
            ElseIf M(4) > 0 Then
                ScriviMatSottoInt(N(0), mNl(3), 0, h, Bpas2, Bpas, ho(0), _
                               0, hv(0), hv(1), bTipo)
            Else
                ScriviMatIntSotto(mNl(3), N(6), N(0), h, Bpas2, Bpas, ho(1), hv(0), hv(1), _
                                  0, bTipo)
            End If

            h = h + 1

        End If


        ' Bands 2 and 3 present, band 1 empty. Band 0 meets band 2 with groups 1 and 9 extra, band
        ' 2 meets band 3 with N(10)+N(5) extra, and band 3 meets bands 4, 5 or 6.
        If M(1) = 0 And M(2) > 0 And M(3) > 0 Then
            ScriviMatSottoInt(N(1) + N(9), mNl(0), N(0), h, Bpas2, Bpas, ho(0), _
                            hv(0), hv(0), hv(1), bTipo)
            h += 1

            Bpas = mB0(0)
            Bpas2 = mB1(0)

            ' All of band 2's rows from 1 to M(2)-1, its last row included, go through one
            ' ScriviMatInt call. The row after them is written by the joining call below.
            ScriviMatInt(1, M(2) - 1, mNl(2), mNl(2), mNl(2), N(0), h, Bpas2, Bpas, _
                                hv(0), hv(1), bTipo)

            h += M(2) - 1

            ' lar still holds mNl(0)+N(1)+N(9) from the band-0 step, which equals mNl(2). The
            ' offsets therefore land on band 2's last row.
            Bpas = mB0(2) - lar
            Bpas2 = mB1(2) - lar - 1

            ScriviMatIntSotto(mNl(2), N(10) + N(5), N(0), h, Bpas2, Bpas, ho(1), hv(0), hv(1), hv(1), bTipo)

            h += 1

            Bpas = mB0(2)
            Bpas2 = mB1(2)

            ScriviMatInt(1, M(3) - 2, mNl(3), mNl(3), mNl(3), N(0), h, Bpas2, Bpas, _
                                hv(0), hv(1), bTipo)

            lar = mNl(3)
            If M(5) = 0 Then lar += N(0)
            ScriviMatInt(M(3) - 1, M(3) - 1, mNl(3), mNl(3), lar, N(0), h, Bpas2, Bpas, _
                                hv(0), hv(1), bTipo)
            h += M(3) - 1
            Bpas = mB0(3) - lar
            Bpas2 = mB1(3) - lar - 1

            If M(4) + M(5) = 0 Then
                ScriviMatSottoIntSotto(N(0), mNl(3), N(6), 0, h, Bpas2, Bpas, ho(0), _
                               0, hv(0), ho(1), hv(1), 0, bTipo)
            ElseIf M(4) > 0 Then
                ScriviMatSottoInt(N(0), mNl(3), 0, h, Bpas2, Bpas, ho(0), _
                               0, hv(0), hv(1), bTipo)
            Else
                ScriviMatIntSotto(mNl(3), N(6), N(0), h, Bpas2, Bpas, ho(1), hv(0), _
                                  hv(1), 0, bTipo)
            End If

            h = h + 1

        End If

        ' Bands 4 and up start from the end of band 3. Empty bands add nothing to mB0 and mB1, so
        ' when bands 1 to 3 are empty these are band 0's totals.
        Bpas = mB0(3)
        Bpas2 = mB1(3)

        ' Band 4 has column offset 0 and passes 0 where the lower bands pass hv(0). Its rows 1 to
        ' M(4)-1 are inner rows.
        If M(4) > 0 Then
            ScriviMatInt(1, M(4) - 1, mNl(4), mNl(4), mNl(4), 0, _
                               h, Bpas2, Bpas, 0, hv(1), bTipo)

            lar = mNl(4)
            h += M(4) - 1
            Bpas = mB0(4) - lar
            Bpas2 = mB1(4) - lar - 1
            ' Band 4 meets the next band with N(10)+N(6) extra cells and offset 0.
            ScriviMatIntSotto(mNl(4), N(10) + N(6), 0, h, Bpas2, Bpas, ho(1), 0, hv(1), 0, bTipo)
            h += 1

            Bpas = mB0(4)
            Bpas2 = mB1(4)

        End If
        ' Band 5 passes 0 where the lower bands pass hv(1). Its last row's neighbour is one
        ' group-0 block wider.
        If M(5) > 0 Then
            ScriviMatInt(1, M(5) - 2, mNl(5), mNl(5), mNl(5), N(0), h, Bpas2, Bpas, _
                               hv(0), 0, bTipo)
            ' lar adds group 0, so the offsets below step back over a row that includes it.
            lar = mNl(5) + N(0)
            ScriviMatInt(M(5) - 1, M(5) - 1, mNl(5), mNl(5), lar, N(0), h, Bpas2, Bpas, _
                               hv(0), 0, bTipo)
            h += M(5) - 1

            Bpas = mB0(5) - lar
            Bpas2 = mB1(5) - lar - 1

            ' The joining row after band 5 adds N(0) beside mNl(5), with offset 0.
            ScriviMatSottoInt(N(0), mNl(5), 0, h, Bpas2, Bpas, ho(0), 0, hv(0), 0, bTipo)
            h += 1
            Bpas = mB0(5)
            Bpas2 = mB1(5)

        End If

        ' Band 6 has column offset 0 and passes 0 for both side coefficients. Rows 1 to M(6)-1 are
        ' written here.
        ScriviMatInt(1, M(6) - 1, mNl(6), mNl(6), mNl(6), 0, h, Bpas2, Bpas, 0, 0, bTipo)
        h += M(6) - 1

        ' Bpas and Bpas2 now point at band 6's last row of cells and its matching node row.
        Bpas = mB0(6) - mNl(6)
        Bpas2 = mB1(6) - mNl(6) - 1

        ' lar2 is the width of the last row written. Before each upper joining row, Bpas2 is
        ' stepped back by lar2+1 nodes.
        lar2 = mNl(6)

        ' Band 7: Bpas2 is pulled back one more row of lar2+1 nodes. Then comes the joining row
        ' with N(12) extra, then band 7's first row, which is given lar2 as the width before it,
        ' then its remaining rows.
        If M(7) > 0 Then
            Bpas2 -= lar2 + 1
            ScriviMatIntSopra(mNl(7), N(12), 0, h, Bpas2, Bpas, ho(2), 0, hv(2), 0, bTipo)
            h += 1

            Bpas = mB0(6)
            ' Band 7's rows are addressed from the end of band 6. Bpas2 drops back one band-7 node
            ' row from there.
            Bpas2 = mB1(6) - mNl(7) - 1
            ScriviMatInt(1, 1, mNl(7), lar2, mNl(7), _
                                0, h, Bpas2, Bpas, 0, hv(2), bTipo)
            ScriviMatInt(2, M(7) - 1, mNl(7), mNl(7), mNl(7), _
                                            0, h, Bpas2, Bpas, 0, hv(2), bTipo)
            h += M(7) - 1
            Bpas = mB0(7) - mNl(7)
            Bpas2 = mB1(7) - mNl(7) - 1
        End If
        ' Band 8 follows the same steps with N(7) extra and column offset N(7). Its rows are
        ' addressed from the end of band 6 too.
        If M(8) > 0 Then
            lar2 = mNl(8)
            Bpas2 = Bpas2 - (lar2 + 1)
            ScriviMatSopraInt(N(7), mNl(8), 0, h, Bpas2, Bpas, ho(3), 0, hv(3), 0, bTipo)
            h += 1

            Bpas = mB0(6)
            Bpas2 = mB1(6) - mNl(8) - 1
            ScriviMatInt(1, M(8) - 1, mNl(8), mNl(8), mNl(8), N(7), h, Bpas2, Bpas, hv(3), 0, bTipo)
            h += M(8) - 1
            Bpas = mB0(8) - mNl(8)
            Bpas2 = mB1(8) - mNl(8) - 1
        End If

        ' Bands 9 to 11 are empty, so band 12 meets the band below it directly. The width of the
        ' row before it, lar2, includes N(4) and N(11), and N(12) as well when band 7 is empty.
        If M(9) + M(10) + M(11) = 0 Then
            If M(7) > 0 Then
                lar2 = mNl(12) + N(4) + N(11)
            Else
                lar2 = mNl(12) + N(4) + N(11) + N(12)
            End If

            Bpas2 -= lar2 + 1
            ' With bands 7 and 8 empty, the joining row gains cells on both sides. With band 7
            ' only, N(11)+N(4) decides whether the second side exists. With band 8 only, the row
            ' uses offset N(7).
            If M(7) + M(8) = 0 Then

                ScriviMatSopraIntSopra(N(7) + N(8) + N(2), mNl(12), N(4) + N(11) + N(12), 0, h, _
                                       Bpas2, Bpas, ho(3), 0, hv(3), ho(2), hv(2), 0, bTipo)
                Bpas = mB0(6)
                Bpas2 = mB1(6)

            ElseIf M(7) > 0 Then
                If N(11) + N(4) = 0 Then

                    ScriviMatSopraInt(N(7) + N(8) + N(2), mNl(12), 0, h, Bpas2, Bpas, ho(3), _
                                                                0, hv(3), hv(2), bTipo)
                Else
                    ScriviMatSopraIntSopra(N(7) + N(8) + N(2), mNl(12), N(4) + N(11), 0, h, Bpas2, Bpas, ho(3), _
                                                              0, hv(3), ho(2), hv(2), hv(2), bTipo)
                End If
                Bpas = mB0(7)
                Bpas2 = mB1(7)

            Else
                If N(8) + N(2) = 0 Then

                    ScriviMatIntSopra(mNl(12), N(4) + N(11) + N(12), N(7), h, Bpas2, Bpas, ho(2), hv(3), hv(2), _
                                      0, bTipo)
                Else
                    ScriviMatSopraIntSopra(N(8) + N(2), mNl(12), N(4) + N(11) + N(12), N(7), h, Bpas2, Bpas, ho(3), _
                                                hv(3), hv(3), ho(2), hv(2), 0, bTipo)
                End If
                Bpas = mB0(8)
                Bpas2 = mB1(8)

            End If
            h += 1
        End If

        ' Band 9 is the only band among bands 9 to 11. Its joining row depends on bands 7 and 8,
        ' as for band 12 above. Band 9's rows follow, and then a second joining row leads into
        ' band 12.
        If M(9) > 0 And (M(10) + M(11)) = 0 Then
            lar2 = mNl(9)
            If M(7) = 0 Then lar2 += N(12)
            Bpas2 -= lar2 + 1
            If M(7) + M(8) = 0 Then
                ScriviMatSopraIntSopra(N(7), mNl(9), N(12), 0, h, Bpas2, Bpas, ho(3), _
                                0, hv(3), ho(2), hv(2), 0, bTipo)
            ElseIf M(7) > 0 Then
                ScriviMatSopraInt(N(7), mNl(9), 0, h, Bpas2, Bpas, ho(3), _
                                0, hv(3), hv(2), bTipo)
            Else
                ScriviMatIntSopra(mNl(9), N(12), N(7), h, Bpas2, Bpas, ho(2), hv(3), hv(2), _
                                    0, bTipo)
            End If

            h += 1

            Bpas = mB0(8)
            Bpas2 = mB1(8) - mNl(9) - 1

            ScriviMatInt(1, 1, mNl(9), lar2, mNl(9), N(7), h, Bpas2, Bpas, hv(3), hv(2), bTipo)
            ScriviMatInt(2, M(9) - 1, mNl(9), mNl(9), mNl(9), N(7), h, Bpas2, Bpas, hv(3), hv(2), bTipo)

            lar2 = mNl(12) + N(4) + N(11)
            h += M(9) - 1
            Bpas = mB0(9) - mNl(9)
            ' Bpas2 combines two step-backs: one band-9 node row, and one row of lar2+1 nodes for
            ' the join into band 12.
            Bpas2 = mB1(9) - mNl(9) - 1 - lar2 - 1
            ScriviMatSopraIntSopra(N(8) + N(2), mNl(12), N(11) + N(4), N(7), h, Bpas2, Bpas, ho(3), _
                          hv(3), hv(3), ho(2), hv(2), hv(2), bTipo)
            h += 1

            Bpas = mB0(9)
            Bpas2 = mB1(9)
        End If
        ' Band 10 is the only band among bands 9 to 11. Band 10 has column offset N(7)+N(8)+N(2),
        ' so its joining rows carry that offset instead of N(7).
        If M(10) > 0 And (M(9) + M(11)) = 0 Then
            lar2 = mNl(10)
            If M(7) = 0 Then lar2 += N(12)
            Bpas2 -= lar2 + 1
            If M(7) + M(8) = 0 Then
                ScriviMatSopraIntSopra(N(7) + N(8) + N(2), mNl(10), N(12), 0, h, Bpas2, Bpas, ho(3), _
                       0, hv(3), ho(2), hv(2), 0, bTipo)
            ElseIf M(7) > 0 Then
                ScriviMatSopraInt(N(7) + N(8) + N(2), mNl(10), 0, h, Bpas2, Bpas, ho(3), _
                          0, hv(3), hv(2), bTipo)
            Else
                ScriviMatIntSopra(mNl(10), N(12), N(7) + N(8) + N(2), h, Bpas2, Bpas, ho(2), hv(3), hv(2), _
                                    0, bTipo)
            End If

            Bpas = mB0(8)
            Bpas2 = mB1(8)
            h += 1

            ' Before band 10's first row, Bpas2 drops back one band-10 node row from the end of
            ' band 8.
            Bpas2 -= mNl(10) + 1
            ScriviMatInt(1, 1, mNl(10), lar2, mNl(10), N(7) + N(8) + N(2), _
                      h, Bpas2, Bpas, hv(3), hv(2), bTipo)
            ScriviMatInt(2, M(10) - 1, mNl(10), mNl(10), mNl(10), N(7) + N(8) + N(2), _
                      h, Bpas2, Bpas, hv(3), hv(2), bTipo)
            h += M(10) - 1
            Bpas = mB0(10) - mNl(10)
            Bpas2 = mB1(10) - mNl(10) - 1

            lar2 = mNl(12) + N(4) + N(11)
            Bpas2 -= lar2 + 1
            ScriviMatIntSopra(mNl(12), N(11) + N(4), N(7) + N(8) + N(2), h, Bpas2, Bpas, ho(2), hv(3), hv(2), hv(2), bTipo)

            h += 1

            Bpas = mB0(10)
            Bpas2 = mB1(10)
        End If
        ' Bands 9 and 10 present, band 11 empty. Rows go band 9, then a join adding N(8)+N(2),
        ' then band 10, then a join into band 12 with N(11)+N(4).
        If M(9) * M(10) > 0 And M(11) = 0 Then

            lar2 = mNl(9)
            If M(7) = 0 Then lar2 += N(12)
            Bpas2 -= lar2 + 1
            If M(7) + M(8) = 0 Then
                ScriviMatSopraIntSopra(N(7), mNl(9), N(12), 0, h, Bpas2, Bpas, ho(3), _
                                0, hv(3), ho(2), hv(2), 0, bTipo)
            ElseIf M(7) > 0 Then
                ScriviMatSopraInt(N(7), mNl(9), 0, h, Bpas2, Bpas, ho(3), _
                                0, hv(3), hv(2), bTipo)
            Else
                ScriviMatIntSopra(mNl(9), N(12), N(7), h, Bpas2, Bpas, ho(2), hv(3), hv(2), _
                                    0, bTipo)
            End If

            h += 1
            Bpas = mB0(8)
            Bpas2 = mB1(8) - (mNl(9) + 1)

            ScriviMatInt(1, 1, mNl(9), lar2, mNl(9), N(7), h, Bpas2, Bpas, hv(3), hv(2), bTipo)
            ScriviMatInt(2, M(9) - 1, mNl(9), mNl(9), mNl(9), N(7), h, Bpas2, Bpas, hv(3), hv(2), bTipo)

            h += M(9) - 1
            Bpas = mB0(9) - mNl(9)
            Bpas2 = mB1(9) - mNl(9) - 1
            lar2 = mNl(10)
            Bpas2 -= lar2 + 1
            ScriviMatSopraInt(N(8) + N(2), mNl(10), N(7), h, Bpas2, Bpas, ho(3), hv(3), hv(3), hv(2), bTipo)
            h += 1

            Bpas = mB0(9)
            Bpas2 = mB1(9) - (lar2 + 1)
            ScriviMatInt(1, M(10) - 1, mNl(10), mNl(10), mNl(10), N(7) + N(8) + N(2), _
                      h, Bpas2, Bpas, hv(3), hv(2), bTipo)
            h += M(10) - 1
            Bpas = mB0(10) - mNl(10)
            Bpas2 = mB1(10) - mNl(10) - 1

            lar2 = mNl(12) + N(4) + N(11)
            Bpas2 -= lar2 + 1
            ScriviMatIntSopra(mNl(12), N(11) + N(4), N(7) + N(8) + N(2), h, Bpas2, Bpas, ho(2), hv(3), hv(2), hv(2), bTipo)
            h += 1

            Bpas = mB0(10)
            Bpas2 = mB1(10)
        End If

        ' Band 11 is the only band among bands 9 to 11. With band 7 empty, its neighbour width
        ' also carries N(4) and N(12).
        If M(11) > 0 And (M(10) + M(9)) = 0 Then
            lar2 = mNl(11)
            If M(7) = 0 Then lar2 += N(4) + N(12)
            Bpas2 -= lar2 + 1
            If M(7) + M(8) = 0 Then

                ScriviMatSopraIntSopra(N(7), mNl(11), N(11) + N(4) + N(12), 0, h, Bpas2, Bpas, ho(3), _
                               0, hv(3), ho(2), hv(2), 0, bTipo)
            ElseIf M(7) > 0 Then

                ScriviMatSopraInt(N(7), mNl(11), 0, h, Bpas2, Bpas, ho(3), _
                               0, hv(3), hv(2), bTipo)
            Else

                ScriviMatIntSopra(mNl(11), N(11) + N(4) + N(12), N(7), h, Bpas2, Bpas, ho(2), hv(3), hv(2), _
                                  0, bTipo)
            End If

            h += 1

            Bpas = mB0(8)
            Bpas2 = mB1(8) - (mNl(11) + 1)

            ScriviMatInt(1, 1, mNl(11), lar2, mNl(11), N(7), h, Bpas2, Bpas, hv(3), hv(2), bTipo)
            ScriviMatInt(2, M(11) - 1, mNl(11), mNl(11), mNl(11), N(7), h, Bpas2, Bpas, hv(3), hv(2), bTipo)

            h += M(11) - 1
            Bpas = mB0(11) - mNl(11)
            Bpas2 = mB1(11) - mNl(11) - 1

            lar2 = mNl(12)
            Bpas2 -= lar2 + 1
            ScriviMatSopraInt(N(8) + N(2), mNl(12), N(7), h, Bpas2, Bpas, ho(3), hv(3), hv(3), hv(2), bTipo)
            h += 1

            Bpas = mB0(11)
            Bpas2 = mB1(11)
        End If
        ' Bands 9 and 11 present, band 10 empty. Band 9 meets band 11 with N(11)+N(4) extra, and
        ' band 11 meets band 12 with N(8)+N(2) extra.
        If M(9) * M(11) > 0 And M(10) = 0 Then

            lar2 = mNl(9)
            If M(7) = 0 Then lar2 += N(12)
            Bpas2 -= lar2 + 1
            If M(7) + M(8) = 0 Then
                ScriviMatSopraIntSopra(N(7), mNl(9), N(12), 0, h, Bpas2, Bpas, ho(3), _
                               0, hv(3), ho(2), hv(2), 0, bTipo)
            ElseIf M(7) > 0 Then
                ScriviMatSopraInt(N(7), mNl(9), 0, h, Bpas2, Bpas, ho(3), _
                                0, hv(3), hv(2), bTipo)
            Else
                ScriviMatIntSopra(mNl(9), N(12), N(7), h, Bpas2, Bpas, ho(2), hv(3), hv(2), 0, bTipo)
            End If

            h += 1
            Bpas = mB0(8)
            Bpas2 = mB1(8) - (mNl(9) + 1)

            ScriviMatInt(1, 1, mNl(9), lar2, mNl(9), N(7), h, Bpas2, Bpas, hv(3), hv(2), bTipo)
            ScriviMatInt(2, M(9) - 1, mNl(9), mNl(9), mNl(9), N(7), h, Bpas2, Bpas, hv(3), hv(2), bTipo)

            h += M(9) - 1
            Bpas = mB0(9) - mNl(9)
            Bpas2 = mB1(9) - mNl(9) - 1
            lar2 = mNl(11) + N(4) + N(11)
            Bpas2 -= lar2 + 1
            ScriviMatIntSopra(mNl(11), N(11) + N(4), N(7), h, Bpas2, Bpas, ho(2), _
                                hv(3), hv(2), hv(2), bTipo)
            h += 1

            Bpas = mB0(9)
            Bpas2 = mB1(9) - (mNl(11) + 1)
            ScriviMatInt(1, 1, mNl(11), lar2, mNl(11), N(7), h, Bpas2, Bpas, hv(3), hv(2), bTipo)
            ScriviMatInt(2, M(11) - 1, mNl(11), mNl(11), mNl(11), N(7), h, Bpas2, Bpas, hv(3), hv(2), bTipo)

            h += M(11) - 1
            Bpas = mB0(11) - mNl(11)
            Bpas2 = mB1(11) - mNl(11) - 1

            lar2 = mNl(12)
            Bpas2 -= lar2 + 1
            ScriviMatSopraInt(N(8) + N(2), mNl(12), N(7), h, Bpas2, Bpas, ho(3), hv(3), hv(3), hv(2), bTipo)
            h += 1

            Bpas = mB0(11)
            Bpas2 = mB1(11)
        End If

        '' fine dello scarico dei valori sulla riga intermedia
        '' Inizio scarico dei valori della barra

        Bpas2 -= mNl(12) + 1

        ' Band 12's first row is given lar2, left by whichever block ran last, as the width before
        ' it. Rows 2 to M(12)-1 are inner rows. ScriviMatSopra is then called with M(12) for the
        ' final row, using offset N(7)+N(8)+N(2).
        ScriviMatInt(1, 1, mNl(12), lar2, mNl(12), N(7) + N(8) + N(2), h, Bpas2, Bpas, _
                        hv(3), hv(2), bTipo)
        ScriviMatInt(2, M(12) - 1, mNl(12), mNl(12), mNl(12), N(7) + N(8) + N(2), h, Bpas2, _
                        Bpas, hv(3), hv(2), bTipo)

        ScriviMatSopra(M(12), mNl(12), N(7) + N(8) + N(2), h, Bpas2, Bpas, 0, hv(3), hv(2), bTipo)

    End Sub
    ''' <summary>
    ''' Fills tn, one entry per node, from te(0) to te(3). Each boundary node gets te(side) times
    ''' the side coefficient times half the length of every boundary cell edge touching it: hv with
    ''' deltaY and ho with deltaX. A node where the side turns gets both terms. Sides 0 and 3 run
    ''' along row starts and sides 1 and 2 along row ends, each climbing rows and stepping across
    ''' columns where a band widens or narrows.
    ''' </summary>
    Protected Overrides Sub ScriviTn(ByVal te() As Double)

        Dim h As Integer
        Dim k As Integer
        Dim Bpas As Integer

        ' ReDim zeroes tn, so only the boundary nodes visited below get a value.
        ReDim tn(mNmat)

        h = 0

        ' Node 0 touches only row 1, so it takes half of deltaY(1).
        tn(h) = hv(0) * te(0) * deltaY(1) / 2

        For i = 1 To M(0) - 1

            ' Adding mNl(0)+1 moves to the same position one node row on. Example: te(0)=20,
            ' hv(0)=10, deltaY(i)=0.1 and deltaY(i+1)=0.2 give tn(h)=20*10*0.15=30.
            h = h + N(2) + N(3) + N(4) + 1

            tn(h) = te(0) * hv(0) * (deltaY(i) + deltaY(i + 1)) / 2

        Next

        ' Bpas counts the cell rows passed, so deltaY(Bpas+i) is row i of the current band.
        Bpas = M(0)

        If M(1) > 0 Then

            h = h + N(2) + N(3) + N(4) + 1
            tn(h) = te(0) * hv(0) * (deltaY(Bpas) + deltaY(Bpas + 1)) / 2
            For i = 1 To M(1) - 1
                ' Band 1's rows add N(5)+N(10) to the stride.
                h = h + N(2) + N(3) + N(4) + N(5) + N(10) + 1
                tn(h) = te(0) * hv(0) * (deltaY(Bpas + i) + deltaY(Bpas + i + 1)) / 2
            Next
            Bpas += M(1)
        End If

        ' k is the deltaX index where side 0's horizontal stretch over groups 0, 1 and 9 ends.
        k = N(0) + N(1) + N(9)

        ' With group 1 present, side 0 turns at band 1's end. h jumps N(1)+N(9) further into the
        ' next row, that node gets a turning value, and then the group 1 and 9 cells are walked
        ' back with ho(0).
        If N(1) > 0 Then

            h = h + N(1) + N(9) + N(2) + N(3) + N(4) + 1
            If M(1) > 0 Then h = h + N(5) + N(10)
            ' At the turning node, half of the last row below and half of the last column cell
            ' crossed are both weighted.
            tn(h) = te(0) * (hv(0) * deltaY(Bpas) + ho(0) * deltaX(k)) / 2

            k = N(0)

            For i = N(1) + N(9) - 1 To 1 Step -1
                h -= 1
                tn(h) = te(0) * (ho(0) * deltaX(k + i) + ho(0) * deltaX(k + i + 1)) / 2
            Next

            h -= 1
            ' The row-start node of the wider row ends the horizontal stretch and begins the next
            ' vertical one, so it takes both terms.
            tn(h) = te(0) * (hv(0) * deltaY(Bpas + 1) + ho(0) * deltaX(k + 1)) / 2

            For i = 1 To M(2) - 1
                h = h + N(1) + N(9) + N(2) + N(3) + N(4) + 1
                tn(h) = te(0) * hv(0) * (deltaY(Bpas + i) + deltaY(Bpas + i + 1)) / 2
            Next

            ' When bands 2 and 3 both exist, the node where they meet is an ordinary vertical
            ' node. It is written here because each loop covers only one band's inner nodes.
            If M(2) > 0 And M(3) > 0 Then
                h = h + N(1) + N(9) + N(2) + N(3) + N(4) + 1
                tn(h) = te(0) * hv(0) * (deltaY(Bpas + M(2)) + deltaY(Bpas + M(2) + 1)) / 2
            End If

            Bpas = Bpas + M(2)

            For i = 1 To M(3) - 1
                h = h + N(1) + N(9) + N(2) + N(3) + N(4) + N(5) + N(10) + 1
                tn(h) = te(0) * hv(0) * (deltaY(Bpas + i) + deltaY(Bpas + i + 1)) / 2
            Next

            Bpas = Bpas + M(3)

        End If

        ' Band 5 along side 0: the first row uses band 3's stride, and the later rows also cross
        ' N(6).
        If M(5) > 0 Then
            h = h + N(1) + N(9) + N(2) + N(3) + N(4) + N(5) + N(10) + 1
            tn(h) = te(0) * hv(0) * (deltaY(Bpas) + deltaY(Bpas + 1)) / 2

            For i = 1 To M(5) - 1
                h = h + N(1) + N(9) + N(2) + N(3) + N(4) + N(5) + N(10) + N(6) + 1
                tn(h) = te(0) * hv(0) * (deltaY(Bpas + i) + deltaY(Bpas + i + 1)) / 2
            Next

            Bpas += M(5)

        End If

        ' The final jump depends on band 5 and lands on the node where side 0 turns to run along
        ' group 0.
        If M(5) = 0 Then
            h += N(0) + N(1) + N(9) + N(2) + N(3) + N(4) + N(5) + 1
        Else
            h += N(0) + N(1) + N(9) + N(2) + N(3) + N(4) + N(5) + N(10) + N(6) + 1
        End If

        ' That node is a turning node, weighted by the last row and by deltaX(k).
        tn(h) = te(0) * (hv(0) * deltaY(Bpas) + ho(0) * deltaX(k)) / 2

        ' Without group 1, group 9 was not crossed earlier, so its cells are walked here before
        ' group 0.
        If N(1) = 0 Then
            k = N(0)
            For i = N(9) - 1 To 0 Step -1
                h = h - 1
                tn(h) = te(0) * (ho(0) * deltaX(k + i) + ho(0) * deltaX(k + i + 1)) / 2
            Next
        End If

        k = 0

        ' Group 0's inner nodes are walked back toward column 0.
        For i = N(0) - 1 To 1 Step -1
            h -= 1
            tn(h) = te(0) * (ho(0) * deltaX(k + i) + ho(0) * deltaX(k + i + 1)) / 2
        Next

        h -= 1

        ' The last side-0 node sits at column 0 and touches only deltaX(1).
        tn(h) = te(0) * (ho(0) * deltaX(1)) / 2

        '' da qui inizio la ineversa

        h = N(2) + N(3) + N(4)
        ' Side 1 starts at the last node of row 0, index N(2)+N(3)+N(4), and climbs with the same
        ' strides.
        Bpas = 0

        tn(h) = hv(1) * te(1) * deltaY(1) / 2

        For i = 1 To M(0) - 1

            h = h + N(2) + N(3) + N(4) + 1

            tn(h) = te(1) * hv(1) * (deltaY(i) + deltaY(i + 1)) / 2

        Next

        Bpas = M(0)

        ' Band 2 rows are climbed before band 1's along side 1, with a stride that includes groups
        ' 1 and 9.
        If M(2) > 0 Then

            For i = 0 To M(2) - 1
                h = h + N(1) + N(9) + N(2) + N(3) + N(4) + 1
                tn(h) = te(1) * hv(1) * (deltaY(Bpas + i) + deltaY(Bpas + i + 1)) / 2
            Next
            Bpas += M(2)

        End If

        k = N(0) + N(1) + N(9) + N(2) + N(3) + N(4)

        ' With group 5 present, the row end steps out by N(5)+N(10). A turning node, the inner
        ' horizontal nodes and a second turning node are written while walking forward.
        If N(5) > 0 Then

            h = h + N(2) + N(3) + N(4) + 1
            ' N(1)+N(9) is added as well when band 2 exists, or when band 1 is empty and band 3
            ' exists, because the row entered then includes groups 1 and 9.
            If M(2) > 0 Or (M(1) = 0 And M(3) > 0) Then h = h + N(1) + N(9)
            tn(h) = te(1) * (hv(1) * deltaY(Bpas) + ho(1) * deltaX(k + 1)) / 2

            For i = 1 To N(5) + N(10) - 1
                h += 1
                tn(h) = te(1) * (ho(1) * deltaX(k + i) + ho(1) * deltaX(k + i + 1)) / 2
            Next

            h += 1

            tn(h) = te(1) * (hv(1) * deltaY(Bpas + 1) + ho(1) * deltaX(k + N(5) + N(10))) / 2

            k += N(5) + N(10)

            For i = 1 To M(1) - 1
                h = h + N(2) + N(3) + N(4) + N(5) + N(10) + 1
                tn(h) = te(1) * hv(1) * (deltaY(Bpas + i) + deltaY(Bpas + i + 1)) / 2
            Next

            ' The node where bands 1 and 3 meet is written separately, as with bands 2 and 3 on
            ' side 0.
            If M(1) > 0 And M(3) > 0 Then
                h = h + N(1) + N(9) + N(2) + N(3) + N(4) + N(5) + N(10) + 1
                tn(h) = te(1) * hv(1) * (deltaY(Bpas + M(1)) + deltaY(Bpas + M(1) + 1)) / 2
            End If

            Bpas = Bpas + M(1)

            For i = 1 To M(3) - 1
                h = h + N(1) + N(9) + N(2) + N(3) + N(4) + N(5) + N(10) + 1
                tn(h) = te(1) * hv(1) * (deltaY(Bpas + i) + deltaY(Bpas + i + 1)) / 2
            Next

            Bpas += M(3)

        End If

        ' Band 4 rows span groups 0 to 5, so the stride is the full lower width plus one.
        If M(4) > 0 Then
            For i = 0 To M(4) - 1
                h = h + N(0) + N(1) + N(9) + N(2) + N(3) + N(4) + N(5) + 1
                tn(h) = te(1) * hv(1) * (deltaY(Bpas + i) + deltaY(Bpas + i + 1)) / 2
            Next
            Bpas += M(4)

        End If
        ' The jump to side 1's last turn depends on band 5, matching side 0's final step.
        If M(5) = 0 Then
            h = h + N(0) + N(1) + N(9) + N(2) + N(3) + N(4) + N(5) + 1
        Else
            h = h + N(1) + N(9) + N(2) + N(3) + N(4) + N(5) + N(10) + 1
        End If

        tn(h) = te(1) * (hv(1) * deltaY(Bpas) + ho(1) * deltaX(k + 1)) / 2

        ' Without group 5, group 10 was not crossed earlier, so it is walked here before group 6.
        If N(5) = 0 Then

            For i = 1 To N(10)
                h += 1
                tn(h) = te(1) * (ho(1) * deltaX(k + i) + ho(1) * deltaX(k + i + 1)) / 2
            Next
            k += N(10)

        End If

        For i = 1 To N(6) - 1
            h += 1
            tn(h) = te(1) * (ho(1) * deltaX(k + i) + ho(1) * deltaX(k + i + 1)) / 2
        Next
        h += 1
        ' The last side-1 node touches only the final cell of group 6.
        tn(h) = te(1) * ho(1) * deltaX(k + N(6)) / 2

        '' da qui inizio la ineversa

        k = N(7) + N(8) + N(9) + N(2) + N(3) + N(4) + N(10) + N(11)
        ' k marks the end of the columns before group 12. Side 2 starts at the last node of band
        ' 6's extra row, or of band 8 when band 8 exists, and walks backward. Bpas counts rows
        ' through band 6, plus band 8 if present.
        Bpas = M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6)
        h = mB1(6) - 1
        If M(8) > 0 Then
            Bpas += M(8)
            h = mB1(8) - 1
        End If
        ' The first side-2 node touches only the last cell of group 12.
        tn(h) = te(2) * ho(2) * (deltaX(k + N(12))) / 2

        For i = N(12) - 1 To 1 Step -1
            h -= 1
            tn(h) = te(2) * ho(2) * (deltaX(k + i) + deltaX(k + i + 1)) / 2
        Next
        ' With no group 11 and a nonzero group 4, group 4 continues the horizontal stretch, so its
        ' cells are walked here.
        If N(11) = 0 And N(4) > 0 Then
            k -= N(4)
            For i = N(4) To 1 Step -1
                h -= 1
                tn(h) = te(2) * ho(2) * (deltaX(k + i) + deltaX(k + i + 1)) / 2
            Next
        End If

        h = h - 1
        ' The turning node is weighted by the first deltaX cell of the stretch and the first row
        ' above Bpas.
        tn(h) = te(2) * (ho(2) * deltaX(k + 1) + hv(2) * deltaY(Bpas + 1)) / 2

        ' The first step into band 7 also crosses group 12, and later steps use band 7's own
        ' stride.
        If (M(7) > 0) Then
            h = h + N(7) + N(8) + N(9) + N(2) + N(3) + N(4) + N(10) + N(11) + N(12) + 1
            tn(h) = te(2) * (hv(2) * deltaY(Bpas + 1) + hv(2) * deltaY(Bpas + 2)) / 2
            For i = 2 To M(7)
                h = h + N(7) + N(8) + N(9) + N(2) + N(3) + N(4) + N(10) + N(11) + 1
                tn(h) = te(2) * (hv(2) * deltaY(Bpas + i) + hv(2) * deltaY(Bpas + i + 1)) / 2
            Next
            Bpas += M(7)
        End If
        If M(9) > 0 Then
            If M(7) = 0 Then
                h = h + N(8) + N(9) + N(2) + N(3) + N(10) + N(4) + N(11) + N(12) + 1
            Else
                h = h + N(8) + N(9) + N(2) + N(3) + N(10) + N(4) + N(11) + 1
            End If

            tn(h) = te(2) * (hv(2) * deltaY(Bpas + 1) + hv(2) * deltaY(Bpas + 2)) / 2
            For i = 2 To M(9) - 1
                h = h + N(8) + N(9) + N(2) + N(3) + N(10) + N(4) + N(11) + 1
                tn(h) = te(2) * (hv(2) * deltaY(Bpas + i) + hv(2) * deltaY(Bpas + i + 1)) / 2
            Next
            ' The node where bands 9 and 10 meet is written separately.
            If M(10) > 0 Then
                h = h + N(8) + N(9) + N(2) + N(3) + N(10) + N(4) + N(11) + 1
                tn(h) = te(2) * (hv(2) * deltaY(Bpas + M(9)) + hv(2) * deltaY(Bpas + M(9) + 1)) / 2
            End If

            Bpas += M(9)
        End If
        If M(10) > 0 Then
            For i = 1 To M(10) - 1
                h += N(9) + N(3) + N(10) + N(4) + N(11) + 1
                ' The first step into band 10 also crosses group 12 when bands 7 and 9 are both
                ' empty.
                If i = 1 And M(9) + M(7) = 0 Then
                    h += N(12)
                End If
                tn(h) = te(2) * (hv(2) * deltaY(Bpas + i) + hv(2) * deltaY(Bpas + i + 1)) / 2
            Next

            Bpas += M(10)
        End If
        ' Above band 9 or 10, the row end steps back by N(11)+N(4). A turning node is written, the
        ' stretch is walked back, and the closing node is another turn.
        If M(10) + M(9) > 0 Then
            If M(10) > 0 Then
                h = h + N(9) + N(3) + N(10) + N(4) + N(11) + 1
            Else
                h = h + N(8) + N(2) + N(9) + N(3) + N(10) + N(4) + N(11) + 1
            End If

            tn(h) = te(2) * (hv(2) * deltaY(Bpas) + ho(2) * deltaX(k)) / 2

            k = k - (N(11) + N(4))

            For i = N(11) + N(4) - 1 To 1 Step -1
                h -= 1
                tn(h) = te(2) * (ho(2) * deltaX(k + i) + ho(2) * deltaX(k + i + 1)) / 2
            Next

            h -= 1
            tn(h) = te(2) * (ho(2) * deltaX(k + 1) + hv(2) * deltaY(Bpas + 1)) / 2

        End If
        If M(11) > 0 Then
            For i = 1 To M(11)
                h += mNl(11) + 1
                ' The first band-11 step adds N(12) when bands 7 and 9 are absent, or N(11)+N(4)
                ' when band 9 exists.
                If i = 1 Then
                    If M(9) = 0 Then
                        If M(7) = 0 Then
                            h += N(12)
                        End If
                    Else
                        h += N(11) + N(4)
                    End If
                End If
                tn(h) = te(2) * (hv(2) * deltaY(Bpas + i) + hv(2) * deltaY(Bpas + i + 1)) / 2
            Next

            Bpas += M(11)

        End If

        ' Band 12 rows use stride N(9)+N(3)+N(10)+1. Its first step may also cross N(4) together
        ' with N(12) or N(11).
        For i = 1 To M(12) - 1
            h = h + N(9) + N(3) + N(10) + 1
            If i = 1 And M(11) = 0 And (M(7) = 0 Or M(10) > 0) Then
                If N(11) = 0 Then
                    h = h + N(4) + N(12)
                Else
                    h = h + N(4) + N(11)
                End If

            End If
            tn(h) = te(2) * (hv(2) * deltaY(Bpas + i) + hv(2) * deltaY(Bpas + i + 1)) / 2
        Next
        h = h + N(9) + N(3) + N(10) + 1
        ' The topmost side-2 node takes only half of band 12's last row.
        tn(h) = te(2) * (hv(2) * deltaY(Bpas + M(12))) / 2

        '' adesso inizia la trasmissione dalla r.18 fino alla 20

        k = 0

        ' Side 3 starts at column 0 of band 6's extra node row, or of band 7's last node row when
        ' band 7 exists, and walks forward along group 7.
        Bpas = M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + M(7)

        h = mB1(6) - mNl(6) - 1
        If M(7) > 0 Then
            h = mB1(7) - mNl(7) - 1
        End If

        ' That first node touches only deltaX(1).
        tn(h) = te(3) * ho(3) * (deltaX(k + 1)) / 2

        For i = 1 To N(7) - 1
            h += 1
            tn(h) = te(3) * ho(3) * (deltaX(k + i) + deltaX(k + i + 1)) / 2
        Next
        k += N(7)

        ' Without group 8, group 2 continues the stretch along group 7.
        If N(8) = 0 And N(2) > 0 Then

            For i = 0 To N(2) - 1
                h += 1
                tn(h) = te(3) * ho(3) * (deltaX(k + i) + deltaX(k + i + 1)) / 2
            Next
            k += N(2)

        End If

        h += 1
        ' The turning node at the end of the stretch takes both a horizontal and a vertical
        ' half-length.
        tn(h) = te(3) * (ho(3) * deltaX(k) + hv(3) * deltaY(Bpas + 1)) / 2

        ' Band 8 rows are climbed with a stride covering every group of that band.
        If M(8) > 0 Then
            For i = 1 To M(8)
                h = h + N(8) + N(9) + N(2) + N(3) + N(4) + N(10) + N(11) + N(12) + 1
                tn(h) = te(3) * (hv(3) * deltaY(Bpas + i) + hv(3) * deltaY(Bpas + i + 1)) / 2
            Next
            Bpas += M(8)
        End If
        If M(9) > 0 Then
            If M(7) = 0 Then
                h = h + N(8) + N(9) + N(2) + N(3) + N(10) + N(4) + N(11) + N(12) + 1
            Else
                h = h + N(8) + N(9) + N(2) + N(3) + N(10) + N(4) + N(11) + 1
            End If
            tn(h) = te(3) * (hv(3) * deltaY(Bpas + 1) + hv(3) * deltaY(Bpas + 2)) / 2
            For i = 2 To M(9) - 1
                h = h + N(8) + N(9) + N(2) + N(3) + N(10) + N(4) + N(11) + 1
                tn(h) = te(3) * (hv(3) * deltaY(Bpas + i) + hv(3) * deltaY(Bpas + i + 1)) / 2
            Next
            If M(11) > 0 Then
                h = h + N(8) + N(9) + N(2) + N(3) + N(10) + N(4) + N(11) + 1
                tn(h) = te(3) * (hv(3) * deltaY(Bpas + M(9)) + hv(3) * deltaY(Bpas + M(9) + 1)) / 2
            End If

            Bpas += M(9)

        End If
        If M(11) > 0 Then
            For i = 1 To M(11) - 1
                h += mNl(11) + 1
                If i = 1 Then
                    If M(9) = 0 Then
                        If M(7) = 0 Then
                            h += N(12)
                        End If
                    Else
                        h += N(11) + N(4)
                    End If
                End If
                tn(h) = te(3) * (hv(3) * deltaY(Bpas + i) + hv(3) * deltaY(Bpas + i + 1)) / 2
            Next

            Bpas += M(11)

        End If

        ' At band 9 or 11 the row start steps in by N(8)+N(2). Those cells are walked forward,
        ' with turning nodes at both ends.
        If M(9) + M(11) > 0 Then
            If M(11) > 0 Then
                h = h + N(8) + N(2) + N(9) + N(3) + N(10) + 1
            Else
                h = h + N(8) + N(2) + N(9) + N(3) + N(10) + N(4) + N(11) + 1
            End If
            tn(h) = te(3) * (hv(3) * deltaY(Bpas) + ho(3) * deltaX(k + 1)) / 2

            For i = 1 To N(8) + N(2) - 1
                h += 1
                tn(h) = te(3) * (ho(3) * deltaX(k + i) + ho(3) * deltaX(k + i + 1)) / 2
            Next

            k += N(8) + N(2)
            h += 1

            tn(h) = te(3) * (ho(3) * deltaX(k) + hv(3) * deltaY(Bpas + 1)) / 2

        End If
        ' Band 10 along side 3. Its first step also crosses group 12 when bands 7 and 9 are empty.
        If M(10) > 0 Then
            If M(9) + M(7) = 0 Then
                h = h + N(9) + N(3) + N(10) + N(4) + N(11) + N(12) + 1
            Else
                h = h + N(9) + N(3) + N(10) + N(4) + N(11) + 1
            End If

            tn(h) = te(3) * (hv(3) * deltaY(Bpas + 1) + hv(3) * deltaY(Bpas + 2)) / 2

            For i = 2 To M(10) + 1
                h = h + N(9) + N(3) + N(10) + N(4) + N(11) + 1

                tn(h) = te(3) * (hv(3) * deltaY(Bpas + i) + hv(3) * deltaY(Bpas + i + 1)) / 2
            Next

            Bpas += M(10)
        Else
            ' With band 10 empty, a single node enters band 12, and its jump depends on which of
            ' bands 11, 9 or 7 came before.
            If M(11) > 0 Then
                h = h + N(9) + N(3) + N(10) + 1
            ElseIf M(9) > 0 Then
                h = h + N(9) + N(3) + N(10) + N(4) + N(11) + 1
            ElseIf M(7) > 0 Then
                h = h + N(9) + N(3) + N(10) + N(4) + N(11) + 1
            Else
                h = h + N(9) + N(3) + N(10) + N(4) + N(11) + N(12) + 1
            End If

            tn(h) = te(3) * (hv(3) * deltaY(Bpas + 1) + hv(3) * deltaY(Bpas + 2)) / 2
        End If

        For i = 2 To M(12) - 1
            h = h + N(9) + N(3) + N(10) + 1
            tn(h) = te(3) * (hv(3) * deltaY(Bpas + i) + hv(3) * deltaY(Bpas + i + 1)) / 2
        Next

        h += N(9) + N(3) + N(10) + 1
        ' The topmost side-3 node takes only half of band 12's last row.
        tn(h) = te(3) * (hv(3) * deltaY(Bpas + M(12))) / 2

    End Sub
    ''' <summary>
    ''' Reads temp along the four sides in the same node order ScriviTn uses. mTempSup(k, ·) stores
    ''' the value at each boundary node of side k and mXsup(k, ·) the distance walked so far.
    ''' Trapezoid integrals and lengths are added to sPar and lPar for steps along deltaY, and to
    ''' sSol and lSol for steps along deltaX. Those arrays are added to and never cleared here, so
    ''' the caller must pass them zeroed. Sides with cliBint(k)=2 join a search for the lowest
    ''' value, kept in mTempSupIntMin with its node in mIndTempSupMin.
    ''' </summary>
    Protected Overrides Sub CalcTempSup(ByVal cliBint() As Integer, _
            ByRef lPar() As Double, ByRef sPar() As Double, _
            ByRef lSol() As Double, ByRef sSol() As Double)

        Dim UT As Integer
        Dim i As Integer
        Dim j As Integer

        ' UT is the largest step count over the four sides. Each sum is one side's rows plus the
        ' column cells it crosses, for example bands 0 to 3 and 5 with groups 0, 1 and 9 for side
        ' 0. It sets the second dimension of both arrays.
        UT = M(0) + M(1) + M(2) + M(3) + M(5) + N(0) + N(1) + N(9)
        If UT < M(0) + M(1) + M(2) + M(3) + M(4) + N(5) + N(6) + N(10) Then _
                    UT = M(0) + M(1) + M(2) + M(3) + M(4) + N(5) + N(6) + N(10)
        If UT < M(7) + M(9) + M(10) + M(11) + M(12) + N(4) + N(11) + N(12) Then
            UT = M(7) + M(9) + M(10) + M(11) + M(12) + N(4) + N(11) + N(12)
        End If
        If UT < M(8) + M(9) + M(10) + M(11) + M(12) + N(2) + N(7) + N(8) Then
            UT = M(8) + M(9) + M(10) + M(11) + M(12) + N(2) + N(7) + N(8)
        End If

        ReDim mTempSup(3, UT)
        ReDim mXsup(3, UT)
        ' The search starts from 100. A side-0 start node with cliBint(0)=2 is recorded without
        ' comparison, but any other node is recorded only if it is below 100 or below an earlier
        ' pick.
        mTempSupIntMin = 100
        Dim h As Integer
        Dim Bpas As Integer
        Dim Bpas2 As Integer
        h = 0
        Bpas = 0
        Bpas2 = 0

        ' primo tempo superiore 

        h = 0
        mTempSup(0, 0) = temp(h)
        mXsup(0, 0) = 0

        If cliBint(0) = 2 Then
            mTempSupIntMin = mTempSup(0, 0)
            mIndTempSupMin = h
        End If

        ' Side 0 climbs band 0 with the band's node stride.
        For i = 1 To M(0)

            h += N(2) + N(3) + N(4) + 1
            ' At band 0's last row with band 1 empty, h also jumps across groups 1 and 9, or 0 and
            ' 9, so it lands on the next row at the point where the side continues.
            If i = M(0) And M(1) = 0 Then
                If M(2) + M(3) + M(5) > 0 Then
                    h += N(1) + N(9)
                Else
                    h += N(0) + N(9)
                End If

            End If

            mTempSup(0, i) = temp(h)
            ' mXsup adds each row height, so mXsup(0, i) is the distance from the side's first
            ' node.
            mXsup(0, i) = mXsup(0, i - 1) + deltaY(i)

            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, i) Then
                    mTempSupIntMin = mTempSup(0, i)
                    mIndTempSupMin = h
                End If
            End If

            ' Trapezoid rule: values 20 and 30 over deltaY 0.1 add 0.5*50*0.1=2.5 to sPar(0) and
            ' 0.1 to lPar(0).
            sPar(0) += 0.5 * (mTempSup(0, i - 1) + mTempSup(0, i)) * deltaY(i)
            lPar(0) += deltaY(i)
        Next

        ' Bpas is the position along the side in mTempSup, and Bpas2 the number of cell rows
        ' passed, used to index deltaY.
        Bpas = M(0)
        Bpas2 = M(0)

        ' secondo tempo superiore 

        For i = 1 To M(1)

            h += N(2) + N(3) + N(4) + N(10) + N(5) + 1

            ' At band 1's last row, h jumps across groups 1 and 9 when band 3 follows, or 0 and 9
            ' when it does not.
            If i = M(1) Then
                If M(3) > 0 Then
                    h += N(1) + N(9)
                Else
                    h += N(0) + N(9)
                End If

            End If

            mTempSup(0, Bpas + i) = temp(h)
            mXsup(0, Bpas + i) = mXsup(0, Bpas + i - 1) + deltaY(Bpas2 + i)

            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, Bpas + i) Then
                    mTempSupIntMin = mTempSup(0, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sPar(0) += 0.5 * (mTempSup(0, Bpas - 1 + i) + mTempSup(0, Bpas + i)) * deltaY(Bpas2 + i)
            lPar(0) += deltaY(Bpas2 + i)
        Next

        Bpas += M(1)
        Bpas2 += M(1)

        ' j is the deltaX index at the far end of the horizontal stretch, and the walk goes down
        ' from it.
        j = N(0) + N(1) + N(9)

        ' terzo tempo superiore 

        If N(1) > 0 Then
            For i = 1 To N(1) + N(9)

                h = h - 1
                mTempSup(0, Bpas + i) = temp(h)
                ' Stepping back from node h+1 to h crosses cell deltaX(j+1-i).
                mXsup(0, Bpas + i) = mXsup(0, Bpas + i - 1) + deltaX(j + 1 - i)

                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, Bpas + i) Then
                        mTempSupIntMin = mTempSup(0, Bpas + i)
                        mIndTempSupMin = h
                    End If
                End If

                ' Horizontal steps go to sSol and lSol rather than sPar and lPar.
                sSol(0) += 0.5 * (mTempSup(0, Bpas - 1 + i) + mTempSup(0, Bpas + i)) * deltaX(j + 1 - i)
                lSol(0) += deltaX(j + 1 - i)
            Next

            Bpas += N(1) + N(9)
            j -= N(1) + N(9)
        End If


        ' quarto tempo superiore 

        For i = 1 To M(2)

            h += N(1) + N(9) + N(2) + N(3) + N(4) + 1

            ' At band 2's last row, group 0 is also crossed when bands 3 and 5 are both empty.
            If i = M(2) And M(3) + M(5) = 0 Then h += N(0)

            mTempSup(0, Bpas + i) = temp(h)
            mXsup(0, Bpas + i) = mXsup(0, Bpas + i - 1) + deltaY(Bpas2 + i)

            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, Bpas + i) Then
                    mTempSupIntMin = mTempSup(0, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sPar(0) += 0.5 * (mTempSup(0, Bpas - 1 + i) + mTempSup(0, Bpas + i)) * deltaY(Bpas2 + i)
            lPar(0) += deltaY(Bpas2 + i)

        Next
        Bpas += M(2)
        Bpas2 += M(2)

        ' quinto tempo superiore 

        For i = 1 To M(3)

            h += N(1) + N(9) + N(2) + N(3) + N(4) + N(5) + N(10) + 1

            If i = M(3) And M(5) = 0 Then h += N(0)

            mTempSup(0, Bpas + i) = temp(h)
            mXsup(0, Bpas + i) = mXsup(0, Bpas + i - 1) + deltaY(Bpas2 + i)

            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, Bpas + i) Then
                    mTempSupIntMin = mTempSup(0, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sPar(0) += 0.5 * (mTempSup(0, Bpas - 1 + i) + mTempSup(0, Bpas + i)) * deltaY(Bpas2 + i)
            lPar(0) += deltaY(Bpas2 + i)

        Next
        Bpas += M(3)
        Bpas2 += M(3)

        ' sesto tempo superiore (1 linea )

        For i = 1 To M(5)

            h += N(1) + N(9) + N(2) + N(3) + N(4) + N(5) + N(10) + N(6) + 1

            ' At band 5's last row, h also crosses group 0, where side 0 turns.
            If i = M(5) Then h += N(0)

            mTempSup(0, Bpas + i) = temp(h)
            mXsup(0, Bpas + i) = mXsup(0, Bpas + i - 1) + deltaY(Bpas2 + i)

            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, Bpas + i) Then
                    mTempSupIntMin = mTempSup(0, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sPar(0) += 0.5 * (mTempSup(0, Bpas - 1 + i) + mTempSup(0, Bpas + i)) * deltaY(Bpas2 + i)
            lPar(0) += deltaY(Bpas2 + i)

        Next
        Bpas += M(5)
        Bpas2 += M(5)

        ' Without group 1, group 9 is walked after band 5 instead of after band 1.
        If N(1) = 0 Then
            For i = 1 To N(9)

                h = h - 1
                mTempSup(0, Bpas + i) = temp(h)
                mXsup(0, Bpas + i) = mXsup(0, Bpas + i - 1) + deltaX(j + 1 - i)

                If cliBint(0) = 2 Then
                    If mTempSupIntMin > mTempSup(0, Bpas + i) Then
                        mTempSupIntMin = mTempSup(0, Bpas + i)
                        mIndTempSupMin = h
                    End If
                End If

                sSol(0) += 0.5 * (mTempSup(0, Bpas - 1 + i) + mTempSup(0, Bpas + i)) * deltaX(j + 1 - i)
                lSol(0) += deltaX(j + 1 - i)
            Next

            Bpas += N(9)
            j -= N(9)

        End If


        ' settimo tempo superiore 

        For i = 1 To N(0)

            ' Group 0 is walked back last, ending at column 0.
            h = h - 1
            mTempSup(0, Bpas + i) = temp(h)
            mXsup(0, Bpas + i) = mXsup(0, Bpas + i - 1) + deltaX(j + 1 - i)

            If cliBint(0) = 2 Then
                If mTempSupIntMin > mTempSup(0, Bpas + i) Then
                    mTempSupIntMin = mTempSup(0, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sSol(0) += 0.5 * (mTempSup(0, Bpas - 1 + i) + mTempSup(0, Bpas + i)) * deltaX(j + 1 - i)
            lSol(0) += deltaX(j + 1 - i)
        Next

        ' primo tempo inferiore 

        h = 0
        Bpas = 0
        Bpas2 = 0
        ' Side 1 starts at the last node of row 0. j indexes deltaX from the end of groups 0 to 4
        ' and goes up from there.
        j = N(0) + N(1) + N(9) + N(2) + N(3) + N(4)
        h = N(2) + N(3) + N(4)
        mTempSup(1, 0) = temp(h)
        mXsup(1, 0) = 0

        If cliBint(1) = 2 Then
            If mTempSupIntMin > mTempSup(1, 0) Then
                mTempSupIntMin = mTempSup(1, 0)
                mIndTempSupMin = h
            End If
        End If

        For i = 1 To M(0)

            h += N(2) + N(3) + N(4) + 1

            If i = M(0) And M(1) = 0 Then
                If M(2) + M(3) + M(5) > 0 Then
                    h += N(1) + N(9)
                Else
                    h += N(0) + N(9)
                End If

            End If

            mTempSup(1, i) = temp(h)
            mXsup(1, i) = mXsup(1, i - 1) + deltaY(i)

            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, i) Then
                    mTempSupIntMin = mTempSup(1, i)
                    mIndTempSupMin = h
                End If
            End If

            sPar(1) += 0.5 * (mTempSup(1, i - 1) + mTempSup(1, i)) * deltaY(i)
            lPar(1) += deltaY(i)
        Next
        Bpas += M(0)
        Bpas2 += M(0)

        ' secondo tempo inferiore (1 linea)

        For i = 1 To M(2)

            ' Side 1 takes bands in the order 0, 2, 1, 3, 4. When group 5 exists, the stretch over
            ' groups 5 and 10 comes between bands 2 and 1.
            h += N(1) + N(9) + N(2) + N(3) + N(4) + 1

            If i = M(2) And M(3) + M(5) = 0 Then
                h += N(0)
            End If

            mTempSup(1, Bpas + i) = temp(h)
            mXsup(1, Bpas + i) = mXsup(1, Bpas + i - 1) + deltaY(Bpas2 + i)

            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, Bpas + i) Then
                    mTempSupIntMin = mTempSup(1, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sPar(1) += 0.5 * (mTempSup(1, Bpas - 1 + i) + mTempSup(1, Bpas + i)) * deltaY(Bpas2 + i)
            lPar(1) += deltaY(Bpas2 + i)

        Next

        Bpas += M(2)
        Bpas2 += M(2)

        ' With group 5 present, groups 5 and 10 are walked forward together.
        If N(5) > 0 Then

            ' terzo tempo inferiore 

            For i = 1 To N(5) + N(10)

                h += 1
                mTempSup(1, Bpas + i) = temp(h)
                mXsup(1, Bpas + i) = mXsup(1, Bpas + i - 1) + deltaX(j + i)

                If cliBint(1) = 2 Then
                    If mTempSupIntMin > mTempSup(1, Bpas + i) Then
                        mTempSupIntMin = mTempSup(1, Bpas + i)
                        mIndTempSupMin = h
                    End If
                End If

                sSol(1) += 0.5 * (mTempSup(1, Bpas - 1 + i) + mTempSup(1, Bpas + i)) * deltaX(j + i)
                lSol(1) += deltaX(j + i)
            Next
            Bpas += N(5) + N(10)
            j += N(5) + N(10)
        End If

        ' quarto tempo inferiore 

        For i = 1 To M(1)

            h += N(2) + N(3) + N(4) + N(5) + N(10) + 1

            ' At band 1's last row, h also crosses groups 1 and 9 when band 3 or 5 follows, or
            ' group 0 otherwise.
            If i = M(1) Then
                If M(3) + M(5) > 0 Then
                    h += N(1) + N(9)
                Else
                    h = h + N(0)
                End If
            End If

            mTempSup(1, Bpas + i) = temp(h)
            mXsup(1, Bpas + i) = mXsup(1, Bpas + i - 1) + deltaY(Bpas2 + i)

            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, Bpas + i) Then
                    mTempSupIntMin = mTempSup(1, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sPar(1) += 0.5 * (mTempSup(1, Bpas - 1 + i) + mTempSup(1, Bpas + i)) * deltaY(Bpas2 + i)
            lPar(1) += deltaY(Bpas2 + i)

        Next
        Bpas += M(1)
        Bpas2 += M(1)

        ' quinto tempo inferiore 

        For i = 1 To M(3)

            h += N(1) + N(9) + N(2) + N(3) + N(4) + N(5) + N(10) + 1

            If i = M(3) And M(5) = 0 Then h = h + N(0)

            mTempSup(1, Bpas + i) = temp(h)
            mXsup(1, Bpas + i) = mXsup(1, Bpas + i - 1) + deltaY(Bpas2 + i)

            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, Bpas + i) Then
                    mTempSupIntMin = mTempSup(1, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sPar(1) += 0.5 * (mTempSup(1, Bpas - 1 + i) + mTempSup(1, Bpas + i)) * deltaY(Bpas2 + i)
            lPar(1) += deltaY(Bpas2 + i)

        Next
        Bpas += M(3)
        Bpas2 += M(3)

        ' sesto tempo inferiore 

        For i = 1 To M(4)
            ' The band 4 stride includes N(5)+N(10) only when group 5 exists.
            If N(5) = 0 Then
                h += N(0) + N(1) + N(9) + N(2) + N(3) + N(4) + 1
            Else
                h = h + N(0) + N(1) + N(9) + N(2) + N(3) + N(4) + N(5) + N(10) + 1
            End If

            mTempSup(1, Bpas + i) = temp(h)
            mXsup(1, Bpas + i) = mXsup(1, Bpas + i - 1) + deltaY(Bpas2 + i)

            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, Bpas + i) Then
                    mTempSupIntMin = mTempSup(1, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sPar(1) += 0.5 * (mTempSup(1, Bpas - 1 + i) + mTempSup(1, Bpas + i)) * deltaY(Bpas2 + i)
            lPar(1) += deltaY(Bpas2 + i)

        Next
        Bpas += M(4)
        Bpas2 += M(4)

        ' Without group 5, group 10 is walked after band 4.
        If N(5) = 0 Then

            For i = 1 To N(10)

                h += 1
                mTempSup(1, Bpas + i) = temp(h)
                mXsup(1, Bpas + i) = mXsup(1, Bpas + i - 1) + deltaX(j + i)

                If cliBint(1) = 2 Then
                    If mTempSupIntMin > mTempSup(1, Bpas + i) Then
                        mTempSupIntMin = mTempSup(1, Bpas + i)
                        mIndTempSupMin = h
                    End If
                End If

                sSol(1) += 0.5 * (mTempSup(1, Bpas - 1 + i) + mTempSup(1, Bpas + i)) * deltaX(j + i)
                lSol(1) += deltaX(j + i)

            Next
            Bpas += N(10)
            j += N(10)

        End If

        ' settimo tempo inferiore 

        For i = 1 To N(6)

            h += 1
            mTempSup(1, Bpas + i) = temp(h)
            mXsup(1, Bpas + i) = mXsup(1, Bpas + i - 1) + deltaX(j + i)

            If cliBint(1) = 2 Then
                If mTempSupIntMin > mTempSup(1, Bpas + i) Then
                    mTempSupIntMin = mTempSup(1, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sSol(1) += 0.5 * (mTempSup(1, Bpas - 1 + i) + mTempSup(1, Bpas + i)) * deltaX(j + i)
            lSol(1) += deltaX(j + i)
        Next

        ' primo tempo inf della barra 


        Bpas = 0
        ' Bpas2 adds bands 5, 6 and 8 to the rows counted so far before the upper sides are
        ' walked.
        Bpas2 += M(5) + M(6) + M(8)
        j = N(7) + N(8) + N(9) + N(2) + N(3) + N(10) + N(4) + N(11) + N(12)

        ' Side 2 starts at the last node of band 6's extra row. When band 8 exists, it moves on
        ' M(8) times by the band-8 stride written out below.
        h = mB1(6) - 1

        If M(8) > 0 Then
            h += M(8) * (N(8) + N(9) + N(2) + N(3) + N(4) + N(10) + N(11) + N(12) + 1)
        End If


        mTempSup(2, 0) = temp(h)
        mXsup(2, 0) = 0

        If cliBint(2) = 2 Then
            If mTempSupIntMin > mTempSup(2, 0) Then
                mTempSupIntMin = mTempSup(2, 0)
                mIndTempSupMin = h
            End If
        End If

        ' Group 12 is walked back from the far end.
        For i = 1 To N(12)

            h = h - 1
            mTempSup(2, Bpas + i) = temp(h)
            mXsup(2, Bpas + i) = mXsup(2, Bpas + i - 1) + deltaX(j + 1 - i)

            If cliBint(2) = 2 Then
                If mTempSupIntMin > mTempSup(2, Bpas + i) Then
                    mTempSupIntMin = mTempSup(2, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sSol(2) += 0.5 * (mTempSup(2, Bpas - 1 + i) + mTempSup(2, Bpas + i)) * deltaX(j + 1 - i)
            lSol(2) += deltaX(j + 1 - i)
        Next

        Bpas += N(12)
        j -= N(12)

        ' Without group 11, group 4 follows group 12 in the same stretch.
        If N(11) = 0 Then

            For i = 1 To N(4)

                h = h - 1
                mTempSup(2, Bpas + i) = temp(h)
                mXsup(2, Bpas + i) = mXsup(2, Bpas + i - 1) + deltaX(j + 1 - i)

                If cliBint(2) = 2 Then
                    If mTempSupIntMin > mTempSup(2, Bpas + i) Then
                        mTempSupIntMin = mTempSup(2, Bpas + i)
                        mIndTempSupMin = h
                    End If
                End If

                sSol(2) += 0.5 * (mTempSup(2, Bpas - 1 + i) + mTempSup(2, Bpas + i)) * deltaX(j + 1 - i)
                lSol(2) += deltaX(j + 1 - i)
            Next
            Bpas += N(4)
            j -= N(4)
        End If

        '' tempo superiore 7

        For i = 1 To M(7)

            h += N(7) + N(8) + N(9) + N(2) + N(3) + N(4) + N(10) + N(11) + 1

            ' The first band-7 step also crosses group 12.
            If i = 1 Then h += N(12)

            mTempSup(2, Bpas + i) = temp(h)
            mXsup(2, Bpas + i) = mXsup(2, Bpas + i - 1) + deltaY(Bpas2 + i)

            If cliBint(2) = 2 Then
                If mTempSupIntMin > mTempSup(2, Bpas + i) Then
                    mTempSupIntMin = mTempSup(2, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sPar(2) += 0.5 * (mTempSup(2, Bpas - 1 + i) + mTempSup(2, Bpas + i)) * deltaY(Bpas2 + i)
            lPar(2) += deltaY(Bpas2 + i)

        Next

        Bpas += M(7)
        Bpas2 += M(7)

        '' tempo superiore 8

        For i = 1 To M(9)

            ' The first band-9 step crosses group 12 when band 7 is empty.
            h += N(8) + N(9) + N(2) + N(3) + N(4) + N(10) + N(11) + 1
            If i = 1 And M(7) = 0 Then h += N(12)

            mTempSup(2, Bpas + i) = temp(h)
            mXsup(2, Bpas + i) = mXsup(2, Bpas + i - 1) + deltaY(Bpas2 + i)

            If cliBint(2) = 2 Then
                If mTempSupIntMin > mTempSup(2, Bpas + i) Then
                    mTempSupIntMin = mTempSup(2, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sPar(2) += 0.5 * (mTempSup(2, Bpas - 1 + i) + mTempSup(2, Bpas + i)) * deltaY(Bpas2 + i)
            lPar(2) += deltaY(Bpas2 + i)

        Next
        Bpas += M(9)
        Bpas2 += M(9)

        '' tempo superiore 9

        For i = 1 To M(10)

            ' The band 10 stride omits groups 8 and 2. Its first step adds group 12 when bands 7
            ' and 9 are empty.
            h += N(9) + N(3) + N(4) + N(10) + N(11) + 1
            If i = 1 And M(9) + M(7) = 0 Then h += N(12)

            mTempSup(2, Bpas + i) = temp(h)
            mXsup(2, Bpas + i) = mXsup(2, Bpas + i - 1) + deltaY(Bpas2 + i)

            If cliBint(2) = 2 Then
                If mTempSupIntMin > mTempSup(2, Bpas + i) Then
                    mTempSupIntMin = mTempSup(2, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sPar(2) += 0.5 * (mTempSup(2, Bpas - 1 + i) + mTempSup(2, Bpas + i)) * deltaY(Bpas2 + i)
            lPar(2) += deltaY(Bpas2 + i)

        Next
        Bpas += M(10)
        Bpas2 += M(10)

        '' tempo superiore 10

        If N(11) > 0 Then
            ' With group 11 present, groups 4 and 11 are walked back together after band 10.
            For i = 1 To N(4) + N(11)

                h = h - 1
                mTempSup(2, Bpas + i) = temp(h)
                mXsup(2, Bpas + i) = mXsup(2, Bpas + i - 1) + deltaX(j + 1 - i)

                If cliBint(2) = 2 Then
                    If mTempSupIntMin > mTempSup(2, Bpas + i) Then
                        mTempSupIntMin = mTempSup(2, Bpas + i)
                        mIndTempSupMin = h
                    End If
                End If

                sSol(2) += 0.5 * (mTempSup(2, Bpas - 1 + i) + mTempSup(2, Bpas + i)) * deltaX(j + 1 - i)
                lSol(2) += deltaX(j + 1 - i)

            Next
            Bpas += N(4) + N(11)
            j -= N(4) + N(11)
        End If

        '' tempo superiore 11


        For i = 1 To M(11)

            h += N(8) + N(2) + N(9) + N(3) + N(10) + 1

            ' The first band-11 step adds N(12) when bands 9 and 7 are empty, or N(11)+N(4) when
            ' band 9 exists.
            If i = 1 Then
                If M(9) = 0 Then
                    If M(7) = 0 Then h += N(12)
                Else
                    h += N(11) + N(4)
                End If
            End If

            mTempSup(2, Bpas + i) = temp(h)
            mXsup(2, Bpas + i) = mXsup(2, Bpas + i - 1) + deltaY(Bpas2 + i)

            If cliBint(2) = 2 Then
                If mTempSupIntMin > mTempSup(2, Bpas + i) Then
                    mTempSupIntMin = mTempSup(2, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sPar(2) += 0.5 * (mTempSup(2, Bpas - 1 + i) + mTempSup(2, Bpas + i)) * deltaY(Bpas2 + i)
            lPar(2) += deltaY(Bpas2 + i)

        Next
        Bpas += M(11)
        Bpas2 += M(11)

        '' tempo superiore 12

        For i = 1 To M(12)

            h = h + N(9) + N(3) + N(10) + 1
            ' The first band-12 step, with band 11 empty, adds N(11)+N(4) when group 11 exists, or
            ' N(12)+N(4) when band 7 is also empty.
            If i = 1 And M(11) = 0 Then
                If N(11) > 0 Then
                    h += N(11) + N(4)
                Else
                    If M(7) = 0 Then h += N(12) + N(4)
                End If
            End If
            mTempSup(2, Bpas + i) = temp(h)
            mXsup(2, Bpas + i) = mXsup(2, Bpas + i - 1) + deltaY(Bpas2 + i)

            If cliBint(2) = 2 Then
                If mTempSupIntMin > mTempSup(2, Bpas + i) Then
                    mTempSupIntMin = mTempSup(2, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sPar(2) += 0.5 * (mTempSup(2, Bpas - 1 + i) + mTempSup(2, Bpas + i)) * deltaY(Bpas2 + i)
            lPar(2) += deltaY(Bpas2 + i)

        Next

        '' ultima riga inferiore

        Bpas = 0
        ' Side 3 reads deltaY from the rows after band 7 and deltaX from index 1 upward.
        Bpas2 = M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + M(7)
        j = 0
        ' The start node is column 0 of band 6's extra row. With band 7, it moves on M(7) strides
        ' plus N(12).
        h = mB1(6) - (mNl(6) + 1)

        If M(7) > 0 Then
            h = h + M(7) * (N(7) + N(8) + N(9) + N(2) + N(3) + N(4) + N(10) + N(11) + 1) + N(12)
        End If

        mTempSup(3, 0) = temp(h)
        mXsup(3, 0) = 0

        If cliBint(3) = 2 Then
            If mTempSupIntMin > mTempSup(3, 0) Then
                mTempSupIntMin = mTempSup(3, 0)
                mIndTempSupMin = h
            End If
        End If

        ' Group 7 is walked forward from column 0.
        For i = 1 To N(7)

            h += 1
            mTempSup(3, Bpas + i) = temp(h)
            mXsup(3, Bpas + i) = mXsup(3, Bpas + i - 1) + deltaX(j + i)

            If cliBint(3) = 2 Then
                If mTempSupIntMin > mTempSup(3, Bpas + i) Then
                    mTempSupIntMin = mTempSup(3, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sSol(3) += 0.5 * (mTempSup(3, Bpas - 1 + i) + mTempSup(3, Bpas + i)) * deltaX(j + i)
            lSol(3) += deltaX(j + i)
        Next

        Bpas += N(7)
        j += N(7)

        ' Without group 8, group 2 follows group 7 in the same stretch.
        If N(8) = 0 Then

            For i = 1 To N(2)

                h += 1
                mTempSup(3, Bpas + i) = temp(h)
                mXsup(3, Bpas + i) = mXsup(3, Bpas + i - 1) + deltaX(j + i)

                If cliBint(3) = 2 Then
                    If mTempSupIntMin > mTempSup(3, Bpas + i) Then
                        mTempSupIntMin = mTempSup(3, Bpas + i)
                        mIndTempSupMin = h
                    End If
                End If

                sSol(3) += 0.5 * (mTempSup(3, Bpas - 1 + i) + mTempSup(3, Bpas + i)) * deltaX(j + i)
                lSol(3) += deltaX(j + i)
            Next
            Bpas += N(2)
            j += N(2)

        End If

        '' tempo superiore 14 

        For i = 1 To M(8)

            ' Band 8 rows are stepped with mNl(8)+1.
            h += mNl(8) + 1
            mTempSup(3, Bpas + i) = temp(h)
            mXsup(3, Bpas + i) = mXsup(3, Bpas + i - 1) + deltaY(Bpas2 + i)

            If cliBint(3) = 2 Then
                If mTempSupIntMin > mTempSup(3, Bpas + i) Then
                    mTempSupIntMin = mTempSup(3, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sPar(3) += 0.5 * (mTempSup(3, Bpas - 1 + i) + mTempSup(3, Bpas + i)) * deltaY(Bpas2 + i)
            lPar(3) += deltaY(Bpas2 + i)
        Next

        Bpas += M(8)
        Bpas2 += M(8)

        '' tempo superiore 15

        For i = 1 To M(9)

            ' The first band-9 step adds group 12 when band 7 is empty.
            h = h + N(8) + N(9) + N(2) + N(3) + N(4) + N(10) + N(11) + 1
            If i = 1 And M(7) = 0 Then h += N(12)
            mTempSup(3, Bpas + i) = temp(h)
            mXsup(3, Bpas + i) = mXsup(3, Bpas + i - 1) + deltaY(Bpas2 + i)

            If cliBint(3) = 2 Then
                If mTempSupIntMin > mTempSup(3, Bpas + i) Then
                    mTempSupIntMin = mTempSup(3, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sPar(3) += 0.5 * (mTempSup(3, Bpas - 1 + i) + mTempSup(3, Bpas + i)) * deltaY(Bpas2 + i)
            lPar(3) += deltaY(Bpas2 + i)

        Next

        Bpas += M(9)
        Bpas2 += M(9)

        '' tempo superiore 16

        For i = 1 To M(11)

            ' The first band-11 step adds N(12) when bands 9 and 7 are absent, or N(4)+N(11) when
            ' band 9 exists.
            h += N(8) + N(2) + N(9) + N(3) + N(10) + 1
            If i = 1 Then
                If M(9) = 0 Then
                    If M(7) = 0 Then h += N(12)
                Else
                    h += N(4) + N(11)
                End If
            End If
            mTempSup(3, Bpas + i) = temp(h)
            mXsup(3, Bpas + i) = mXsup(3, Bpas + i - 1) + deltaY(Bpas2 + i)

            If cliBint(3) = 2 Then
                If mTempSupIntMin > mTempSup(3, Bpas + i) Then
                    mTempSupIntMin = mTempSup(3, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sPar(3) += 0.5 * (mTempSup(3, Bpas - 1 + i) + mTempSup(3, Bpas + i)) * deltaY(Bpas2 + i)
            lPar(3) += deltaY(Bpas2 + i)

        Next

        Bpas += M(11)
        Bpas2 += M(11)

        '' tempo superiore 17

        If N(8) > 0 Then

            ' With group 8 present, groups 8 and 2 are walked forward together after band 11.
            For i = 1 To N(8) + N(2)

                h += 1
                mTempSup(3, Bpas + i) = temp(h)
                mXsup(3, Bpas + i) = mXsup(3, Bpas + i - 1) + deltaX(j + i)

                If cliBint(3) = 2 Then
                    If mTempSupIntMin > mTempSup(3, Bpas + i) Then
                        mTempSupIntMin = mTempSup(3, Bpas + i)
                        mIndTempSupMin = h
                    End If
                End If

                sSol(3) += 0.5 * (mTempSup(3, Bpas - 1 + i) + mTempSup(3, Bpas + i)) * deltaX(j + i)
                lSol(3) += deltaX(j + i)

            Next

            Bpas += N(8) + N(2)
            j += N(8) + N(2)

        End If

        '' tempo superiore 18

        For i = 1 To M(10)

            ' The first band-10 step adds group 12 when bands 9 and 7 are both empty.
            h += N(9) + N(3) + N(10) + N(4) + N(11) + 1
            If i = 1 And M(9) + M(7) = 0 Then h += N(12)

            mTempSup(3, Bpas + i) = temp(h)
            mXsup(3, Bpas + i) = mXsup(3, Bpas + i - 1) + deltaY(Bpas2 + i)

            If cliBint(3) = 2 Then
                If mTempSupIntMin > mTempSup(3, Bpas + i) Then
                    mTempSupIntMin = mTempSup(3, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sPar(3) += 0.5 * (mTempSup(3, Bpas - 1 + i) + mTempSup(3, Bpas + i)) * deltaY(Bpas2 + i)
            lPar(3) += deltaY(Bpas2 + i)

        Next

        Bpas += M(10)
        Bpas2 += M(10)


        '' tempo superiore 19

        For i = 1 To M(12)

            ' The first band-12 step follows the same rules as on side 2.
            h = h + N(9) + N(3) + N(10) + 1
            If i = 1 And M(11) = 0 Then
                If N(11) > 0 Then
                    h += N(11) + N(4)
                Else
                    If M(7) = 0 Then h += N(12) + N(4)
                End If
            End If
            mTempSup(3, Bpas + i) = temp(h)
            mXsup(3, Bpas + i) = mXsup(3, Bpas + i - 1) + deltaY(Bpas2 + i)

            If cliBint(3) = 2 Then
                If mTempSupIntMin > mTempSup(3, Bpas + i) Then
                    mTempSupIntMin = mTempSup(3, Bpas + i)
                    mIndTempSupMin = h
                End If
            End If

            sPar(3) += 0.5 * (mTempSup(3, Bpas - 1 + i) + mTempSup(3, Bpas + i)) * deltaY(Bpas2 + i)
            lPar(3) += deltaY(Bpas2 + i)

        Next

    End Sub
    ''' <summary>
    ''' Turns a node index into two cumulative lengths. The first element returned sums deltaX up to
    ''' the node's column, and the second sums deltaY up to its row. The band is found from the mB1
    ''' ranges. The row and column come from dividing the offset within the band by that band's
    ''' nodes per row, nLargh+1.
    ''' </summary>
    Public Overrides Function IndToCoord(ByVal indice As Integer) As Double()
        Dim nLargh() As Integer
        Dim nOffs() As Integer
        Dim lar As Integer
        Dim k1 As Integer
        Dim k2 As Integer
        Dim i1 As Integer

        ReDim nLargh(12)
        ReDim nOffs(12)

        ' nLargh gives the cells per row of each band. nLargh(7) holds N(2) and N(4) in every case
        ' and nLargh(8) holds N(2), which differs from mNl(7) and mNl(8) in Ridim.
        nLargh(0) = N(2) + N(3) + N(4)
        nLargh(1) = N(2) + N(3) + N(4) + N(10) + N(5)
        nLargh(2) = N(1) + N(9) + N(2) + N(3) + N(4)
        nLargh(3) = N(1) + N(9) + N(2) + N(3) + N(4) + N(10) + N(5)
        nLargh(4) = N(0) + N(1) + N(9) + N(2) + N(3) + N(4) + N(10) + N(5)
        nLargh(5) = N(1) + N(9) + N(2) + N(3) + N(4) + N(10) + N(5) + N(6)
        nLargh(6) = N(0) + N(1) + N(9) + N(2) + N(3) + N(4) + N(10) + N(5) + N(6)
        nLargh(7) = N(7) + N(8) + N(9) + N(2) + N(3) + N(4) + N(10) + N(11)
        nLargh(8) = N(8) + N(9) + N(2) + N(3) + N(4) + N(10) + N(11) + N(12)
        nLargh(9) = N(8) + N(9) + N(2) + N(3) + N(4) + N(10) + N(11)
        nLargh(10) = N(9) + N(3) + N(4) + N(10) + N(11)
        nLargh(11) = N(8) + N(9) + N(2) + N(3) + N(10)
        nLargh(12) = N(9) + N(3) + N(10)

        ' nOffs is each band's first column. Bands 4, 6 and 7 keep 0 from ReDim, matching the
        ' offset 0 their rows use in ScriviMat.
        nOffs(0) = N(0) + N(1) + N(9)
        nOffs(1) = N(0) + N(1) + N(9)
        nOffs(2) = N(0)
        nOffs(3) = N(0)
        nOffs(5) = N(0)
        nOffs(8) = N(7)
        nOffs(9) = N(7)
        nOffs(10) = N(7) + N(8) + N(2)
        nOffs(11) = N(7)
        nOffs(12) = N(7) + N(8) + N(2)

        ' Indices from mB1(0) up are searched band by band. An index at or beyond mB1(12) matches
        ' no band, leaves k1 and k2 at 0, and returns {0, 0}.
        If indice >= mB1(0) Then
            For i1 = 1 To 12
                If indice >= mB1(i1 - 1) And indice < mB1(i1) Then
                    lar = nLargh(i1) + 1
                    ' Example: indice=13, mB1(0)=8 and nLargh(1)=4 give lar=5, so k1=1 and
                    ' k2=0+nOffs(1).
                    k1 = (indice - mB1(i1 - 1)) \ lar

                    k2 = indice - mB1(i1 - 1) - k1 * lar + nOffs(i1)

                    ' The row becomes global by adding the rows of every earlier band.
                    For i2 = 0 To i1 - 1
                        k1 += M(i2)
                    Next
                    ' Above band 6, its extra node row counts as one more row.
                    If i1 > 6 Then
                        k1 += 1
                    End If
                    Exit For
                End If
            Next i1
        Else
            ' Band 0 starts at index 0, so the offset within the band is the index itself.
            lar = nLargh(0) + 1
            k1 = indice \ lar
            k2 = indice - k1 * lar + nOffs(0)
        End If

        Dim yP As Double
        Dim xP As Double

        yP = 0
        ' Both sums start at index 1, so column 0 or row 0 gives 0.
        For i2 = 1 To k2
            yP += deltaX(i2)
        Next
        xP = 0
        For i2 = 1 To k1
            xP += deltaY(i2)
        Next

        Return New Double() {yP, xP}

    End Function
    ''' <summary>
    ''' Finds the cell that holds the point (x, y). y selects a band, or the single row at a band's
    ''' edge, by testing the mSpessY and mSpessY1 intervals in order. For that band the method sets
    ''' nLargh and the cell and node offsets b0 and b1, and XtoJ resolves x and y into an index, a
    ''' start and a size. The structure is passed to ScriviVett with bTipo and then returned.
    ''' </summary>
    Public Overrides Function VtoEF(ByVal x As Double, ByVal y As Double, ByVal bTipo As Byte) As StrVettToMat

        Dim Vett As StrVettToMat
        Dim val() As Double

        ReDim val(2)
        ' val holds three results from each XtoJ call, and te is a 3 by 3 block, indices 0 to 2.
        ReDim Vett.te(2, 2)

        Dim nlargh As Integer

        ' Intervals share their endpoints and are tested in order, so a y exactly on an edge goes
        ' to the first, lower match. A y matching no interval leaves every field except te
        ' unassigned by this method, and ScriviVett is still called.
        If y >= 0 And y <= mSpessY1(0) Then

            ' Band 0 starts at cell 0 and node 0, so b0 and b1 are not assigned. x is looked up
            ' from mSpessX(9) with offset N(0)+N(1)+N(9).
            nlargh = N(2) + N(3) + N(4)

            Vett.nLargh = nlargh
            val = XtoJ(x, mSpessX(9), nlargh, N(0) + N(1) + N(9), deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            ' XtoJ is given the band's start, its row count and the index of the row before it,
            ' here 0.
            val = XtoJ(y, 0, M(0), 0, deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)

        ElseIf y >= mSpessY1(0) And y <= mSpessY(0) Then
            nlargh = N(2) + N(3) + N(4)
            ' In band 0's last row, nLargh widens when band 1 is empty, while XtoJ still resolves
            ' x over band 0's own width.
            If M(1) = 0 Then
                If N(1) > 0 Then
                    Vett.nLargh = N(1) + N(9) + nlargh
                ElseIf M(5) = 0 Then
                    Vett.nLargh = N(0) + N(9) + nlargh
                Else
                    Vett.nLargh = nlargh
                End If
            Else
                Vett.nLargh = nlargh
            End If
            ' b0 and b1 point at band 0's last row: mB0(0) less one row of cells, and mB1(0) less
            ' one row of nodes.
            Vett.b0 = mB0(0) - (N(2) + N(3) + N(4))
            Vett.b1 = mB1(0) - (N(2) + N(3) + N(4) + 1)

            val = XtoJ(x, mSpessX(9), nlargh, N(0) + N(1) + N(9), deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            val = XtoJ(y, mSpessY1(0), M(0), M(0) - 1, deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)
        ElseIf y >= mSpessY(0) And y <= mSpessY1(1) Then
            nlargh = N(2) + N(3) + N(4) + N(10) + N(5)
            Vett.nLargh = nlargh
            Vett.b0 = mB0(0)
            Vett.b1 = mB1(0)

            val = XtoJ(x, mSpessX(9), nlargh, N(0) + N(1) + N(9), deltaX)

            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            ' y is resolved over band 1's M(1) rows, after the M(0) rows of band 0.
            val = XtoJ(y, mSpessY(0), M(1), M(0), deltaY)

            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)

        ElseIf y >= mSpessY1(1) And y <= mSpessY(1) Then
            nlargh = N(2) + N(3) + N(4) + N(10) + N(5)
            If N(1) > 0 Then
                Vett.nLargh = N(1) + N(9) + nlargh
            ElseIf M(5) = 0 Then
                Vett.nLargh = N(0) + nlargh
            Else
                Vett.nLargh = nlargh
            End If
            Vett.b0 = mB0(1) - (N(2) + N(3) + N(4) + N(10) + N(5))
            Vett.b1 = mB1(1) - (N(2) + N(3) + N(4) + N(10) + N(5) + 1)

            val = XtoJ(x, mSpessX(9), nlargh, N(0) + N(1) + N(9), deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            val = XtoJ(y, mSpessY1(1), M(1), M(0) + M(1) - 1, deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)


        ElseIf y >= mSpessY(1) And y <= mSpessY1(2) Then
            nlargh = N(1) + N(9) + N(2) + N(3) + N(4)
            Vett.nLargh = nlargh
            Vett.b0 = mB0(1)
            Vett.b1 = mB1(1)

            val = XtoJ(x, mSpessX(0), nlargh, N(0), deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            val = XtoJ(y, mSpessY(1), M(2), M(0) + M(1), deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)
        ElseIf y >= mSpessY1(2) And y <= mSpessY(2) Then
            nlargh = N(1) + N(9) + N(2) + N(3) + N(4)
            ' Band 2's last row includes group 0 when bands 3 and 5 are empty.
            If M(3) + M(5) = 0 Then
                nlargh += N(0)
            End If
            Vett.nLargh = nlargh
            Vett.b0 = mB0(2) - (N(1) + N(9) + N(2) + N(3) + N(4))
            Vett.b1 = mB1(2) - (N(1) + N(9) + N(2) + N(3) + N(4) + 1)

            val = XtoJ(x, mSpessX(0), nlargh, N(0), deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            val = XtoJ(y, mSpessY1(2), M(2), M(0) + M(1), deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)
        ElseIf y >= mSpessY(2) And y <= mSpessY1(3) Then
            nlargh = N(1) + N(9) + N(2) + N(3) + N(4) + N(10) + N(5)
            Vett.nLargh = nlargh
            Vett.b0 = mB0(2)
            Vett.b1 = mB1(2)

            val = XtoJ(x, mSpessX(0), nlargh, N(0), deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            val = XtoJ(y, mSpessY(2), M(3), M(0) + M(1) + M(2), deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)


        ElseIf y >= mSpessY1(3) And y <= mSpessY(3) Then
            nlargh = N(1) + N(9) + N(2) + N(3) + N(4) + N(10) + N(5)
            If M(5) = 0 Then
                nlargh += N(0)
            End If
            Vett.nLargh = nlargh
            Vett.b0 = mB0(3) - (N(1) + N(9) + N(2) + N(3) + N(4) + N(10) + N(5))
            Vett.b1 = mB1(3) - (N(1) + N(9) + N(2) + N(3) + N(4) + N(10) + N(5) + 1)

            val = XtoJ(x, mSpessX(0), nlargh, N(0), deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            val = XtoJ(y, mSpessY1(3), M(3), M(0) + M(1) + M(2), deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)
        ElseIf y >= mSpessY(3) And y <= mSpessY(4) Then
            ' In band 4, groups 5 and 10 count toward the width only when group 5 exists. x is
            ' resolved from 0.
            If N(5) > 0 Then
                nlargh = N(0) + N(1) + N(9) + N(2) + N(3) + N(4) + N(10) + N(5)
            Else
                nlargh = N(0) + N(1) + N(9) + N(2) + N(3) + N(4)
            End If

            Vett.nLargh = nlargh
            Vett.b0 = mB0(3)
            Vett.b1 = mB1(3)

            val = XtoJ(x, 0, nlargh, 0, deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            val = XtoJ(y, mSpessY(3), M(4), M(0) + M(1) + M(2) + M(3), deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)

        ElseIf y >= mSpessY(4) And y <= mSpessY1(5) Then
            nlargh = N(1) + N(9) + N(2) + N(3) + N(4) + N(10) + N(5) + N(6)
            Vett.nLargh = nlargh
            Vett.b0 = mB0(4)
            Vett.b1 = mB1(4)

            val = XtoJ(x, mSpessX(0), nlargh, N(0), deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            val = XtoJ(y, mSpessY(4), M(5), M(0) + M(1) + M(2) + M(3) + M(4), deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)
        ElseIf y >= mSpessY1(5) And y <= mSpessY(5) Then
            ' Band 5's last row uses the width of band 6, mNl(6), while the offsets step back one
            ' band-5 row.
            nlargh = mNl(6)
            Vett.nLargh = nlargh
            Vett.b0 = mB0(5) - mNl(5)
            Vett.b1 = mB1(5) - mNl(5) - 1

            val = XtoJ(x, mSpessX(0), nlargh, N(0), deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            val = XtoJ(y, mSpessY1(5), M(5), M(0) + M(1) + M(2) + M(3) + M(4), deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)
        ElseIf y >= mSpessY(5) And y <= mSpessY(6) Then
            nlargh = N(0) + N(1) + N(9) + N(2) + N(3) + N(4) + N(10) + N(5) + N(6)
            Vett.nLargh = nlargh
            Vett.b0 = mB0(5)
            Vett.b1 = mB1(5)

            val = XtoJ(x, 0, nlargh, 0, deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            val = XtoJ(y, mSpessY(5), M(6), M(0) + M(1) + M(2) + M(3) + M(4) + M(5), deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)
        ElseIf y >= mSpessY(6) And y <= mSpessY1(7) Then
            nlargh = N(7) + N(8) + N(9) + N(2) + N(3) + N(4) + N(10) + N(11) + N(12)

            Vett.nLargh = nlargh
            Vett.b0 = mB0(6)
            ' For band 7's first row, b1 steps back over band 6's extra node row, mNl(6)+1.
            Vett.b1 = mB1(6) - mNl(6) - 1

            val = XtoJ(x, 0, nlargh, 0, deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            ' Only one row is passed to XtoJ: the row at band 7's start.
            val = XtoJ(y, mSpessY(6), 1, M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6), deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)

        ElseIf y >= mSpessY1(7) And y <= mSpessY(7) Then
            nlargh = N(7) + N(8) + N(9) + N(2) + N(3) + N(4) + N(10) + N(11)

            Vett.nLargh = nlargh
            Vett.b0 = mB0(6)
            Vett.b1 = mB1(6) - nlargh - 1

            val = XtoJ(x, 0, nlargh, 0, deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            val = XtoJ(y, mSpessY(6), M(7), M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6), deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)

        ElseIf y >= mSpessY(7) And y <= mSpessY(8) Then
            nlargh = N(8) + N(9) + N(2) + N(3) + N(4) + N(10) + N(11) + N(12)

            Vett.nLargh = nlargh
            Vett.b0 = mB0(7)
            Vett.b1 = mB1(7) - nlargh - 1

            val = XtoJ(x, mSpessX(7), nlargh, N(7), deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            val = XtoJ(y, mSpessY(7), M(8), M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + M(7), deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)

        ElseIf y >= mSpessY(8) And y <= mSpessY1(9) Then
            nlargh = mNl(9)
            ' The row at band 9's start widens by N(12) when band 7 is empty. b1 steps back one
            ' band-9 row when band 7 exists, otherwise one band-8 row.
            If M(7) = 0 Then nlargh += N(12)
            Vett.nLargh = nlargh
            Vett.b0 = mB0(8)
            Vett.b1 = mB1(8)
            If M(7) > 0 Then
                Vett.b1 -= mNl(9) + 1
            Else
                Vett.b1 -= mNl(8) + 1
            End If

            val = XtoJ(x, mSpessX(7), mNl(9), N(7), deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            val = XtoJ(y, mSpessY(8), 1, M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + M(7) + M(8), deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)


        ElseIf y >= mSpessY1(9) And y <= mSpessY(9) Then
            nlargh = N(8) + N(9) + N(2) + N(3) + N(4) + N(10) + N(11)
            Vett.nLargh = nlargh
            Vett.b0 = mB0(8) - nlargh
            Vett.b1 = mB1(8) - nlargh - 1

            val = XtoJ(x, mSpessX(7), nlargh, N(7), deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            val = XtoJ(y, mSpessY(8), M(9), M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + M(7) + M(8), deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)

        ElseIf y >= mSpessY(9) And y <= mSpessY1(10) Then
            nlargh = mNl(10)
            ' The row at band 10's start adds N(12) when bands 9 and 7 are empty.
            If M(9) + M(7) = 0 Then nlargh += N(12)
            Vett.nLargh = nlargh
            Vett.b0 = mB0(9) - nlargh
            Vett.b1 = mB1(9) - (nlargh + 1)

            val = XtoJ(x, mSpessX(2), nlargh, N(7) + N(8) + N(2), deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            val = XtoJ(y, mSpessY(9), M(10), M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + M(7) + M(8) + M(9), deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)

        ElseIf y >= mSpessY1(10) And y <= mSpessY(10) Then
            nlargh = mNl(10)
            Vett.nLargh = nlargh
            Vett.b0 = mB0(9)
            Vett.b1 = mB1(9) - nlargh - 1

            val = XtoJ(x, mSpessX(2), nlargh, N(7) + N(8) + N(2), deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            val = XtoJ(y, mSpessY(9), M(10), M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + M(7) + M(8) + M(9), deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)
        ElseIf y >= mSpessY(10) And y <= mSpessY1(11) Then
            nlargh = mNl(11)
            ' The row at band 11's start adds N(4)+N(11) after band 9, or N(4)+N(12) when bands 9
            ' and 7 are both absent.
            If M(9) > 0 Then
                nlargh += N(4) + N(11)
            ElseIf M(7) = 0 Then
                nlargh += N(4) + N(12)
            End If
            Vett.nLargh = nlargh
            Vett.b0 = mB0(10) - nlargh
            Vett.b1 = mB1(10) - nlargh - 1

            val = XtoJ(x, mSpessX(7), nlargh, N(7), deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            val = XtoJ(y, mSpessY(10), 1, M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + M(7) + M(8) + M(9) + M(10), deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)

        ElseIf y >= mSpessY1(11) And y <= mSpessY(11) Then
            nlargh = N(8) + N(2) + N(9) + N(3) + N(10)
            Vett.nLargh = nlargh
            Vett.b0 = mB0(10)
            Vett.b1 = mB1(10) - nlargh - 1

            val = XtoJ(x, mSpessX(7), nlargh, N(7), deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            val = XtoJ(y, mSpessY(10), M(11), M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + M(7) + M(8) + M(9) + M(10), deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)


        ElseIf y >= mSpessY(11) And y <= mSpessY1(12) Then
            nlargh = N(9) + N(3) + N(10)

            ' With band 11 empty, the row at band 12's start adds N(11)+N(4) when group 11 exists,
            ' or N(12)+N(4) when band 7 is also empty.
            If M(11) = 0 Then
                If N(11) > 0 Then
                    nlargh += N(11) + N(4)
                ElseIf M(7) = 0 Then
                    nlargh += N(12) + N(4)
                End If
            End If
            Vett.nLargh = nlargh
            Vett.b0 = mB0(11)
            Vett.b1 = mB1(11) - nlargh - 1

            val = XtoJ(x, mSpessX(2), nlargh, N(7) + N(8) + N(2), deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            val = XtoJ(y, mSpessY(11), M(12), M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + M(7) + M(8) + M(9) + M(10) + M(11), deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)
        ElseIf y >= mSpessY1(12) And y <= mSpessY(12) Then
            nlargh = N(9) + N(3) + N(10)
            Vett.nLargh = nlargh
            Vett.b0 = mB0(11)
            Vett.b1 = mB1(11) - (N(9) + N(3) + N(10) + 1)

            val = XtoJ(x, mSpessX(2), nlargh, N(7) + N(8) + N(2), deltaX)
            Vett.j = val(0)
            Vett.x0 = val(1)
            Vett.dx = val(2)

            val = XtoJ(y, mSpessY(11), M(12), M(0) + M(1) + M(2) + M(3) + M(4) + M(5) + M(6) + M(7) + M(8) + M(9) + M(10) + M(11), deltaY)
            Vett.i = val(0)
            Vett.y0 = val(1)
            Vett.dy = val(2)
        End If

        ' ScriviVett receives the filled structure before it is returned to the caller.
        ScriviVett(Vett, bTipo)
        Return Vett

    End Function
    ''' <summary>
    ''' Turns the side sums from CalcTempSup into four ClsFlusso objects, FlInt1, FlInt2, FlEst1 and
    ''' FlEst2, chosen by which sides have cliBint equal to 2. Sides at 2 give tsup, either alone or
    ''' as a mean, and the rest give tinf. The patterns are mutually exclusive, so at most one block
    ''' runs. mBtr ends as the smaller of beta and beta2.
    ''' </summary>
    Protected Overrides Sub CalcPsi(ByVal cliTemp() As Double, ByVal cliBint() As Integer, _
                                     ByVal Upar As Double, ByVal Usol As Double, _
                                     ByVal Upar2 As Double, ByVal Usol2 As Double, _
                                     ByVal lPar() As Double, ByVal sPar() As Double, _
                                     ByVal lSol() As Double, ByVal sSol() As Double)

        Dim i As Integer
        Dim qPar(3) As Double
        Dim qSol(3) As Double
        Dim qParM As Double
        Dim qSolM As Double
        Dim qParM2 As Double
        Dim qSolM2 As Double
        Dim tinf As Double
        Dim tsup As Double
        Dim beta As Double
        Dim beta2 As Double
        Dim L1 As Double
        Dim L2 As Double

        ' qPar and qSol are filled for all four sides before any case is chosen.
        For i = 0 To 3
            ' coefficient*(cliTemp*l - s) is the coefficient times l times the gap between cliTemp
            ' and the side's average sampled value. For cliTemp 50, lPar 2, sPar 80 and hv 10,
            ' qPar is (100-80)*10=200.
            qPar(i) = (cliTemp(i) * lPar(i) - sPar(i)) * hv(i)
            qSol(i) = (cliTemp(i) * lSol(i) - sSol(i)) * ho(i)
        Next

        ' qParM is the summed width of groups 2, 3 and 4, counted after groups 0, 1 and 9. qSolM
        ' is the width of groups 9, 3 and 10 after groups 7, 8 and 2. These lengths are added to
        ' side lengths passed to ClsFlusso.
        For i = 1 To N(2) + N(3) + N(4)
            qParM += deltaX(N(0) + N(1) + N(9) + i)
        Next
        For i = 1 To N(9) + N(3) + N(10)
            qSolM += deltaX(N(7) + N(8) + N(2) + i)
        Next
        '' da qui
        For i = 1 To M(5) + M(6) + M(8)
            ' qParM2 sums M(5)+M(6)+M(8) row heights starting after bands 0 to 4. qSolM2 sums
            ' M(4)+M(6)+M(7) starting after bands 0 to 3 and 5.
            qParM2 += deltaY(M(0) + M(1) + M(2) + M(3) + M(4) + i)
        Next
        For i = 1 To M(4) + M(6) + M(7)
            qSolM2 += deltaY(M(0) + M(1) + M(2) + M(3) + M(5) + i)
        Next


        '' A questo punto devo aggiungere i due flussi sul sotto-intadiacente
        '' devono avere la stessa temperatura

        ' questo è un po' pasticciato ma correrà meno rischi d'errore

        beta = 1
        ' beta and beta2 stay 1 unless a case changes them. With no side at 2, all four, sides 0
        ' and 2 only, sides 1 and 3 only, or any cliBint above 2, no block runs. The flux fields
        ' then keep their earlier objects and mBtr becomes 1.
        beta2 = 1

        ' Only side 3 at 2. tinf is the lowest cliTemp of the other sides. Example: cliTemp 20,
        ' 10, 15, 60 give tinf=10, beta=(60-15)/50=0.9 and beta2=(60-20)/50=0.8, so mBtr=0.8.
        If cliBint(0) < 2 And cliBint(1) < 2 And _
                cliBint(2) < 2 And cliBint(3) = 2 Then

            tinf = Min(cliTemp(0), cliTemp(1))
            tinf = Min(tinf, cliTemp(2))
            tsup = cliTemp(3)

            ' If tsup equals tinf, this Double division by zero gives an infinite or NaN beta
            ' instead of raising an exception.
            beta = (tsup - cliTemp(2)) / (tsup - tinf)
            beta2 = (tsup - cliTemp(0)) / (tsup - tinf)

            ' The internal objects take side 3's own flows. FlEst2 gets -(qPar(2)+qSol(2)+qSol(1))
            ' and FlEst1 gets -(qPar(0)+qSol(0)+qPar(1)), so side 1 is split by direction between
            ' them.
            FlInt2 = New ClsFlusso(tsup - tinf, qPar(3), lPar(3), Upar2, beta, 0, 0)
            FlInt1 = New ClsFlusso(tsup - tinf, qSol(3), lSol(3), Usol2, beta2, 0, 0)
            FlEst2 = New ClsFlusso(tsup - tinf, -qPar(2) - qSol(2) - qSol(1), lPar(3) + qSolM2, Upar2, beta, 0, 0)
            FlEst1 = New ClsFlusso(tsup - tinf, -qPar(0) - qSol(0) - qPar(1), lSol(3) + qSolM, Usol2, beta2, 0, 0)

        End If
        '' fine prima regione 

        If cliBint(0) < 2 And cliBint(1) < 2 And _
                cliBint(2) = 2 And cliBint(3) < 2 Then

            ' Only side 2 at 2. This mirrors the side-3 case, with side 0's horizontal flow and
            ' side 1's vertical flow moved into the external objects.
            tinf = Min(cliTemp(0), cliTemp(1))
            tinf = Min(tinf, cliTemp(3))
            tsup = cliTemp(2)

            beta = (tsup - cliTemp(3)) / (tsup - tinf)
            beta2 = (tsup - cliTemp(1)) / (tsup - tinf)

            FlInt2 = New ClsFlusso(tsup - tinf, qPar(2), lPar(2), Upar2, beta, 0, 0)
            FlInt1 = New ClsFlusso(tsup - tinf, qSol(2), lSol(2), Usol, beta2, 0, 0)
            FlEst2 = New ClsFlusso(tsup - tinf, -qPar(3) - qSol(3) - qSol(0), lPar(2) + qParM2, Upar2, beta, 0, 0)
            FlEst1 = New ClsFlusso(tsup - tinf, -qPar(1) - qSol(1) - qPar(0), lSol(2) + qSolM, Usol, beta2, 0, 0)

        End If
        '' fine seconda regione 

        If cliBint(0) < 2 And cliBint(1) < 2 And _
                    cliBint(2) = 2 And cliBint(3) = 2 Then

            ' Sides 2 and 3 at 2. tsup is their mean and tinf the lower of cliTemp(0) and
            ' cliTemp(1).
            tinf = Min(cliTemp(0), cliTemp(1))
            tsup = (cliTemp(2) + cliTemp(3)) / 2
            beta = (tsup - cliTemp(0)) / (tsup - tinf)
            beta2 = (tsup - cliTemp(1)) / (tsup - tinf)

            FlInt1 = New ClsFlusso(tsup - tinf, qSol(3) + qPar(3), lSol(3), Usol2, beta, 0, 0)
            FlInt2 = New ClsFlusso(tsup - tinf, qSol(2) + qPar(2), lSol(2), Usol, beta2, 0, 0)
            L1 = -qPar(0) - qSol(0)
            L2 = -qPar(1) - qSol(1)

            ' When qPar(0) and qPar(1) differ in sign, the negative one is moved from its own line
            ' into the other. With qPar(0)=5, qPar(1)=-3 and no qSol, L1 goes from -5 to -2 and L2
            ' from 3 to 0.
            If qPar(0) * qPar(1) < 0 Then
                If qPar(0) > 0 Then
                    L1 -= qPar(1)
                    L2 += qPar(1)
                End If
                If qPar(1) > 0 Then
                    L1 += qPar(0)
                    L2 -= qPar(0)
                End If
            End If

            ' Each external length adds half of qParM to that side's horizontal length.
            FlEst1 = New ClsFlusso(tsup - tinf, L1, lSol(0) + qParM / 2, Usol2, beta, 0, 0)
            FlEst2 = New ClsFlusso(tsup - tinf, L2, lSol(1) + qParM / 2, Usol, beta2, 0, 0)

        End If
        '' fine terza regione

        If cliBint(0) < 2 And cliBint(1) = 2 And _
                    cliBint(2) < 2 And cliBint(3) < 2 Then
            ' Only side 1 at 2. tinf is the lowest of cliTemp(0), cliTemp(2) and cliTemp(3).
            tinf = Min(cliTemp(2), cliTemp(3))
            tinf = Min(tinf, cliTemp(0))
            tsup = cliTemp(1)

            beta = (tsup - cliTemp(0)) / (tsup - tinf)
            beta2 = (tsup - cliTemp(2)) / (tsup - tinf)

            FlInt1 = New ClsFlusso(tsup - tinf, qPar(1), lPar(1), Upar, beta, 0, 0)
            FlInt2 = New ClsFlusso(tsup - tinf, qSol(1), lSol(1), Usol, beta2, 0, 0)
            FlEst1 = New ClsFlusso(tsup - tinf, -qPar(0) - qSol(0) - qSol(3), lPar(1) + qParM2, Upar, beta, 0, 0)
            FlEst2 = New ClsFlusso(tsup - tinf, -qPar(2) - qSol(2) - qPar(3), lSol(1) + qParM, Usol, beta2, 0, 0)

        End If
        '' fine quarta regione

        If cliBint(0) < 2 And cliBint(1) = 2 And _
                    cliBint(2) = 2 And cliBint(3) < 2 Then
            ' Sides 1 and 2 at 2. tsup is their mean, and the qSol values of sides 0 and 3 are
            ' balanced as in the sides 2 and 3 case.
            tinf = Min(cliTemp(0), cliTemp(3))
            tsup = (cliTemp(2) + cliTemp(1)) / 2
            beta = (tsup - cliTemp(0)) / (tsup - tinf)
            beta2 = (tsup - cliTemp(3)) / (tsup - tinf)

            FlInt1 = New ClsFlusso(tsup - tinf, qPar(1) + qSol(1), lPar(1), Upar, beta, 0, 0)
            FlInt2 = New ClsFlusso(tsup - tinf, qPar(2) + qSol(2), lPar(2), Upar2, beta2, 0, 0)
            L1 = -qPar(0) - qSol(0)
            L2 = -qPar(3) - qSol(3)

            If qSol(0) * qSol(3) < 0 Then
                If qSol(0) > 0 Then
                    L1 -= qSol(3)
                    L2 += qSol(3)
                End If
                If qSol(3) > 0 Then
                    L1 += qSol(0)
                    L2 -= qSol(0)
                End If
            End If

            FlEst1 = New ClsFlusso(tsup - tinf, L1, lPar(0) + qSolM2 / 2, Upar, beta, 0, 0)
            FlEst2 = New ClsFlusso(tsup - tinf, L2, lPar(3) + qSolM2 / 2, Upar2, beta2, 0, 0)

        End If
        '' fine quinta regione

        If cliBint(0) < 2 And cliBint(1) = 2 And _
                cliBint(2) = 2 And cliBint(3) = 2 Then
            ' Sides 1, 2 and 3 at 2. tsup is their mean, tinf is cliTemp(0), both betas are 1, and
            ' the external objects carry only side 0's negated flows.
            tsup = (cliTemp(1) + cliTemp(2) + cliTemp(3)) / 3
            tinf = cliTemp(0)
            beta = 1
            beta2 = 1
            FlInt2 = New ClsFlusso(tsup - tinf, qPar(1) + qSol(1) + qSol(2), lPar(1) + qParM2, Upar, beta, 0, 0)
            FlInt1 = New ClsFlusso(tsup - tinf, qPar(3) + qSol(3) + qPar(2), lSol(3) + qSolM, Usol2, beta2, 0, 0)
            FlEst2 = New ClsFlusso(tsup - tinf, -qPar(0), lPar(0), Upar, beta, 0, 0)
            FlEst1 = New ClsFlusso(tsup - tinf, -qSol(0), lSol(0), Usol2, beta2, 0, 0)
        End If
        '' fine sesta regione

        If cliBint(0) = 2 And cliBint(1) < 2 And _
                    cliBint(2) < 2 And cliBint(3) < 2 Then

            ' Only side 0 at 2. tinf is the lowest of cliTemp(1), cliTemp(2) and cliTemp(3).
            tinf = Min(cliTemp(2), cliTemp(3))
            tinf = Min(tinf, cliTemp(1))
            tsup = cliTemp(0)

            beta = (tsup - cliTemp(1)) / (tsup - tinf)
            beta2 = (tsup - cliTemp(3)) / (tsup - tinf)

            FlInt2 = New ClsFlusso(tsup - tinf, qPar(0), lPar(0), Upar, beta, 0, 0)
            FlInt1 = New ClsFlusso(tsup - tinf, qSol(0), lSol(0), Usol2, beta2, 0, 0)
            FlEst2 = New ClsFlusso(tsup - tinf, -qPar(1) - qSol(1) - qSol(2), lPar(0) + qSolM2, Upar, beta, 0, 0)
            FlEst1 = New ClsFlusso(tsup - tinf, -qPar(3) - qSol(3) - qPar(2), lSol(0) + qParM, Usol2, beta2, 0, 0)

        End If
        '' fine settima regione

        If cliBint(0) = 2 And cliBint(1) < 2 And _
                    cliBint(2) < 2 And cliBint(3) = 2 Then

            ' Sides 0 and 3 at 2, with the qSol values of sides 1 and 2 balanced between L1 and
            ' L2.
            tinf = Min(cliTemp(1), cliTemp(2))
            tsup = (cliTemp(0) + cliTemp(3)) / 2
            beta = (tsup - cliTemp(1)) / (tsup - tinf)
            beta2 = (tsup - cliTemp(2)) / (tsup - tinf)

            FlInt1 = New ClsFlusso(tsup - tinf, qPar(0) + qSol(0), lPar(0), Upar, beta, 0, 0)
            FlInt2 = New ClsFlusso(tsup - tinf, qPar(3) + qSol(3), lPar(3), Upar2, beta2, 0, 0)
            L1 = -qPar(1) - qSol(1)
            L2 = -qPar(2) - qSol(2)

            If qSol(1) * qSol(2) < 0 Then
                If qSol(1) > 0 Then
                    L1 -= qSol(2)
                    L2 += qSol(2)
                End If
                If qSol(2) > 0 Then
                    L1 += qSol(1)
                    L2 -= qSol(1)
                End If
            End If

            FlEst1 = New ClsFlusso(tsup - tinf, L1, lPar(1) + qParM2 / 2, Upar, beta, 0, 0)
            FlEst2 = New ClsFlusso(tsup - tinf, L2, lPar(2) + qParM2 / 2, Upar2, beta2, 0, 0)

        End If
        '' fine ottava regione

        If cliBint(0) = 2 And cliBint(1) < 2 And _
                    cliBint(2) = 2 And cliBint(3) = 2 Then

            ' Sides 0, 2 and 3 at 2. The external objects carry only side 1's negated flows.
            tsup = (cliTemp(0) + cliTemp(2) + cliTemp(3)) / 3
            tinf = cliTemp(1)
            beta = 1
            beta2 = 1

            FlInt1 = New ClsFlusso(tsup - tinf, qPar(0) + qSol(0) + qSol(3), lPar(1) + qParM2, Upar, beta, 0, 0)
            FlInt2 = New ClsFlusso(tsup - tinf, qPar(2) + qSol(2) + qPar(3), lSol(1) + qParM, Usol, beta2, 0, 0)
            FlEst1 = New ClsFlusso(tsup - tinf, -qPar(1), lPar(1), Upar, beta, 0, 0)
            FlEst2 = New ClsFlusso(tsup - tinf, -qSol(1), lSol(1), Usol, beta2, 0, 0)

        End If
        '' fine nona regione

        If cliBint(0) = 2 And cliBint(1) = 2 And _
                    cliBint(2) < 2 And cliBint(3) < 2 Then
            ' Sides 0 and 1 at 2, with the qPar values of sides 3 and 2 balanced and half of qSolM
            ' added to each external length.
            tinf = Min(cliTemp(2), cliTemp(3))
            tsup = (cliTemp(0) + cliTemp(1)) / 2
            beta = (tsup - cliTemp(3)) / (tsup - tinf)
            beta2 = (tsup - cliTemp(2)) / (tsup - tinf)

            FlInt1 = New ClsFlusso(tsup - tinf, qPar(0) + qSol(0), lSol(0), Usol2, beta, 0, 0)
            FlInt2 = New ClsFlusso(tsup - tinf, qPar(1) + qSol(1), lSol(1), Usol, beta2, 0, 0)
            L1 = -qPar(3) - qSol(3)
            L2 = -qPar(2) - qSol(2)

            If qPar(3) * qPar(2) < 0 Then
                If qPar(3) > 0 Then
                    L1 -= qPar(2)
                    L2 += qPar(2)
                End If
                If qPar(2) > 0 Then
                    L1 += qPar(3)
                    L2 -= qPar(3)
                End If
            End If

            FlEst1 = New ClsFlusso(tsup - tinf, L1, lSol(3) + qSolM / 2, Usol2, beta, 0, 0)
            FlEst2 = New ClsFlusso(tsup - tinf, L2, lSol(2) + qSolM / 2, Usol, beta2, 0, 0)

        End If
        '' fine decima regione

        If cliBint(0) = 2 And cliBint(1) = 2 And _
                    cliBint(2) < 2 And cliBint(3) = 2 Then

            ' Sides 0, 1 and 3 at 2. The external objects carry only side 2's negated flows.
            tsup = (cliTemp(0) + cliTemp(1) + cliTemp(3)) / 3
            tinf = cliTemp(2)
            beta = 1
            beta2 = 1

            FlInt2 = New ClsFlusso(tsup - tinf, qPar(3) + qSol(3) + qSol(0), lPar(2) + qParM2, Upar2, beta, 0, 0)
            FlInt1 = New ClsFlusso(tsup - tinf, qPar(1) + qSol(1) + qPar(0), lSol(2) + qSolM, Usol, beta2, 0, 0)
            FlEst2 = New ClsFlusso(tsup - tinf, -qPar(2), lPar(2), Upar2, beta, 0, 0)
            FlEst1 = New ClsFlusso(tsup - tinf, -qSol(2), lSol(2), Usol, beta2, 0, 0)

        End If
        '' fine undicesima regione

        If cliBint(0) = 2 And cliBint(1) = 2 And _
                    cliBint(2) = 2 And cliBint(3) < 2 Then

            ' Sides 0, 1 and 2 at 2. The external objects carry only side 3's negated flows.
            tsup = (cliTemp(0) + cliTemp(1) + cliTemp(2)) / 3
            tinf = cliTemp(3)
            beta = 1
            beta2 = 1

            FlInt2 = New ClsFlusso(tsup - tinf, qPar(2) + qSol(2) + qSol(1), lPar(3) + qSolM2, Upar2, beta, 0, 0)
            FlInt1 = New ClsFlusso(tsup - tinf, qPar(0) + qSol(0) + qPar(1), lSol(3) + qSolM, Usol2, beta2, 0, 0)
            FlEst2 = New ClsFlusso(tsup - tinf, -qPar(3), lPar(3), Upar2, beta, 0, 0)
            FlEst1 = New ClsFlusso(tsup - tinf, -qSol(3), lSol(3), Usol2, beta2, 0, 0)


        End If
        '' fine dodicesima regione

        mBtr = Math.Min(beta, beta2)

    End Sub

End Class
