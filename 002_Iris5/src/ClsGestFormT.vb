''' <summary>
''' Mirrors bridge thicknesses into editable arrays and back. Horizontally it lays out the Nadd1
''' reversed extra columns of nodo.mat row 0, the N ParInf materials and the Nadd trailing columns.
''' Vertically it lays out the Madd extra rows in reverse, followed by the SolDx materials. The
''' setters invert this mapping and call mPonte.CalcSpess, copying vertical core edits to both side
''' walls, and VisMenu starts with both flags off and switches them on by row and column band.
''' </summary>
Public Class ClsGestFormT
    Inherits ClsGestForm

    Public Sub New(ByRef po As ClsPonte)
        MyBase.New(po)
        mInitVert = 1
        mInitOrizz = 1
    End Sub

    Public Overrides Sub CalcDim()

        With mPonte.nodo

            mDimOrizz = .N + .Nadd1 + .Nadd
            ReDim mSpessOrizz(mDimOrizz)
            For i = 0 To .Nadd1 - 1
                ' With N=3, Nadd=1 and Nadd1=2, slots 0 and 1 read columns 5 and 4.
                mSpessOrizz(i) = mPonte.nodo.mat(0, .N + .Nadd + .Nadd1 - 1 - i).Spess
            Next
            For i = .Nadd1 To .Nadd1 + .N - 1
                mSpessOrizz(i) = mPonte.ParInf.materiali(i - .Nadd1).Spess
            Next
            ' The loop runs over the slot index itself, so the column is found by subtracting
            ' Nadd1: in the same example, slot 5 gives column 3, which is N.
            For i = .Nadd1 + .N To .Nadd1 + .N + .Nadd - 1
                mSpessOrizz(i) = mPonte.nodo.mat(0, i - .Nadd1).Spess
            Next

            mDimVert = .M + .Madd
            ReDim mSpessVert(mDimVert)
            For i = 0 To .Madd - 1
                ' Reversed: with M=3 and Madd=2, slot 0 reads row 4 and slot 1 reads row 3, and
                ' the SolDx materials then start at slot 2.
                mSpessVert(i) = .mat(.M + .Madd - 1 - i, 0).Spess
            Next
            For i = 0 To .M - 1
                mSpessVert(i + .Madd) = mPonte.SolDx.materiali(i).Spess
            Next

        End With

    End Sub

    Protected Overrides Sub SetSpessOrizz(ByVal Index As Integer)
        With mPonte.nodo
            Select Case Index
                Case 0 To .Nadd1 - 1
                    mPonte.nodo.mat(0, .N + .Nadd + .Nadd1 - 1 - Index).Spess = mSpessOrizz(Index)
                Case .Nadd1 To .Nadd1 + .N - 1
                    mPonte.ParInf.materiali(Index - .Nadd1).Spess = mSpessOrizz(Index)
                Case .Nadd1 + .N To .Nadd1 + .N + .Nadd - 1
                    mPonte.nodo.mat(0, Index - .Nadd1).Spess = mSpessOrizz(Index)
            End Select
        End With
        mPonte.CalcSpess()
    End Sub

    Protected Overrides Sub SetSpessVert(ByVal Index As Integer)
        If Index < mPonte.nodo.Madd Then
            mPonte.nodo.mat(mPonte.nodo.M + mPonte.nodo.Madd - 1 - Index, 0).Spess = mSpessVert(Index)
        Else
            mPonte.SolDx.materiali(Index - mPonte.nodo.Madd).Spess = mSpessVert(Index)
            ' SolSx receives the same value as SolDx.
            mPonte.SolSx.materiali(Index - mPonte.nodo.Madd).Spess = mSpessVert(Index)
        End If
        mPonte.CalcSpess()
    End Sub

    Public Overrides Function VisMenu(ByVal indOrizz As Integer, ByVal indVert As Integer) As Boolean()
        Dim b(1) As Boolean
        b(0) = False
        b(1) = False
        With mPonte.nodo
            Select Case indVert
                Case 0
                    b(0) = True
                    ' On row 0, b(1) requires more than one core column.
                    If .N > 1 Then b(1) = True
                Case 1 To .Madd
                    b(0) = True
                    b(1) = True
                Case .Madd + 1 To .Madd + .M
                    ' In the core rows, columns 1 to Nadd1 and Nadd1+N+1 to Nadd1+N+Nadd get both
                    ' options, and any other unlisted column keeps both flags false.
                    Select Case indOrizz
                        ' indOrizz 0 and N+Nadd+Nadd1+1 share this rule, and b(1) needs M>1.
                        Case 0, .N + .Nadd + .Nadd1 + 1
                            b(0) = True
                            If .M > 1 Then b(1) = True
                        Case 1 To .Nadd1
                            b(0) = True
                            b(1) = True
                        Case .Nadd1 + .N + 1 To .Nadd1 + .N + .Nadd
                            b(0) = True
                            b(1) = True
                    End Select
            End Select
        End With
        Return b
    End Function
End Class
