''' <summary>
''' Mirrors bridge thicknesses into arrays that have extra blocks on both sides of the core along
''' each axis. CalcDim writes, horizontally, the Nadd1 reversed extra columns, the N ParInf
''' materials and the Nadd trailing columns. Vertically it writes the Madd1 reversed extra rows, the
''' M SolDx materials and the Madd trailing rows. The setters apply the inverse mapping and call
''' mPonte.CalcSpess, and VisMenu turns options off over the core block and partly over the trailing
''' corner.
''' </summary>
Public Class ClsGestFormR
    Inherits ClsGestForm

    Public Sub New(ByRef po As ClsPonte)
        MyBase.New(po)
    End Sub

    Public Overrides Sub CalcDim()

        With mPonte.nodo

            mDimOrizz = .N + .Nadd + .Nadd1
            ReDim mSpessOrizz(mDimOrizz)
            For i = 0 To .Nadd1 - 1
                ' Reversed: with N=3, Nadd=1 and Nadd1=2, slots 0 and 1 read columns 5 and 4.
                mSpessOrizz(i) = .mat(0, .N + .Nadd + .Nadd1 - 1 - i).Spess
            Next
            For i = 0 To .N - 1
                mSpessOrizz(i + .Nadd1) = mPonte.ParInf.materiali(i).Spess
            Next
            For i = 0 To .Nadd - 1
                mSpessOrizz(i + .Nadd1 + .N) = Ponte.nodo.mat(0, .N + i).Spess
            Next

            mDimVert = .M + .Madd + .Madd1
            ReDim mSpessVert(mDimVert)
            For i = 0 To .Madd1 - 1
                ' The same reversal applies to rows: with M=2, Madd=1 and Madd1=2, slots 0 and 1
                ' read rows 4 and 3.
                mSpessVert(i) = mPonte.nodo.mat(.M + .Madd + .Madd1 - 1 - i, 0).Spess
            Next
            For i = 0 To .M - 1
                mSpessVert(i + .Madd1) = mPonte.SolDx.materiali(i).Spess
            Next
            For i = 0 To .Madd - 1
                mSpessVert(i + .Madd1 + .M) = mPonte.nodo.mat(.M + i, 0).Spess
            Next

        End With

    End Sub

    Protected Overrides Sub SetSpessOrizz(ByVal Index As Integer)
        With mPonte.nodo
            Select Case Index
                Case 0 To .Nadd1 - 1
                    .mat(0, .N + .Nadd + .Nadd1 - 1 - Index).Spess = mSpessOrizz(Index)
                Case .Nadd1 + .N To .Nadd1 + .N + .Nadd - 1
                    .mat(0, Index - .Nadd1).Spess = mSpessOrizz(Index)
                ' The core N slots fall through to here, and so does any index outside the two
                ' explicit ranges.
                Case Else
                    mPonte.ParInf.materiali(Index - .Nadd1).Spess = mSpessOrizz(Index)
            End Select
        End With
        mPonte.CalcSpess()
    End Sub

    Protected Overrides Sub SetSpessVert(ByVal Index As Integer)
        With mPonte.nodo
            Select Case Index
                Case 0 To .Madd1 - 1
                    mPonte.nodo.mat(.M + .Madd + .Madd1 - 1 - Index, 0).Spess = mSpessVert(Index)
                ' For the trailing rows, subtracting Madd1 yields M+k; in the example above, index
                ' 4 gives row 2.
                Case .Madd1 + .M To .Madd1 + .M + .Madd - 1
                    mPonte.nodo.mat(Index - .Madd1, 0).Spess = mSpessVert(Index)
                Case Else
                    mPonte.SolDx.materiali(Index - .Madd1).Spess = mSpessVert(Index)
            End Select
        End With
        mPonte.CalcSpess()
    End Sub

    Public Overrides Function VisMenu(ByVal indOrizz As Integer, ByVal indVert As Integer) As Boolean()
        Dim b(1) As Boolean
        b(0) = True
        b(1) = True
        With mPonte.nodo
            ' The core block is zero-based: with Nadd1=2, N=3, Madd1=2 and M=2, it covers indOrizz
            ' 2 to 4 and indVert 2 to 3.
            If ((indOrizz >= .Nadd1 And indOrizz < (.Nadd1 + .N)) And (indVert >= .Madd1 And indVert < (.Madd1 + .M))) Then
                b(0) = False
                b(1) = False
            End If
            ' In the trailing corner, where both axes fall in their Nadd and Madd blocks, only
            ' b(1) stays on.
            If ((indOrizz >= .Nadd1 + .N And indOrizz < (.Nadd1 + .N + .Nadd)) And (indVert >= .Madd1 + .M And indVert < (.Madd1 + .M + .Madd))) Then
                b(0) = False
            End If
        End With
        Return b
    End Function
End Class
