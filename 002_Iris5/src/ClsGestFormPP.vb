''' <summary>
''' Converts a bridge's thicknesses into editable horizontal and vertical arrays and back.
''' Horizontally, the N ParInf materials come first, then the Nadd extra columns of nodo.mat row 0.
''' Vertically, the Madd1 extra rows come first in reverse order, then the SolDx materials, then the
''' Madd rows below M. The setters reverse CalcDim's index mapping and always finish with
''' mPonte.CalcSpess, while VisMenu decides which options each cell offers.
''' </summary>
Public Class ClsGestFormPP
    Inherits ClsGestForm

    Public Sub New(ByRef po As ClsPonte)
        MyBase.New(po)
        mInitVert = 1
    End Sub

    Public Overrides Sub CalcDim()

        mDimOrizz = mPonte.ParInf.materiali.Count + mPonte.nodo.Nadd
        ReDim mSpessOrizz(mDimOrizz)
        For i = 0 To mPonte.ParInf.materiali.Count - 1
            mSpessOrizz(i) = mPonte.ParInf.materiali(i).Spess
        Next
        For i = 0 To mPonte.nodo.Nadd - 1
            ' Offset by N rather than by ParInf.Count, so the blocks only join when ParInf has N
            ' materials; in this block the slot index equals the mat column.
            mSpessOrizz(i + mPonte.nodo.N) = Ponte.nodo.mat(0, Ponte.nodo.N + i).Spess
        Next

        mDimVert = mPonte.SolDx.materiali.Count + mPonte.nodo.Madd + mPonte.nodo.Madd1
        ReDim mSpessVert(mDimVert)
        For i = 0 To mPonte.nodo.Madd1 - 1
            ' Slot 0 holds the bottom row: with M=2, Madd=2 and Madd1=1 it reads row 4.
            mSpessVert(i) = mPonte.nodo.mat(mPonte.nodo.M + mPonte.nodo.Madd + mPonte.nodo.Madd1 - 1 - i, 0).Spess
        Next
        For i = 0 To mPonte.SolDx.materiali.Count - 1
            mSpessVert(i + mPonte.nodo.Madd1) = mPonte.SolDx.materiali(i).Spess
        Next
        For i = 0 To mPonte.nodo.Madd - 1
            mSpessVert(i + mPonte.nodo.Madd1 + mPonte.nodo.M) = mPonte.nodo.mat(i + mPonte.nodo.M, 0).Spess
        Next

    End Sub

    Protected Overrides Sub SetSpessOrizz(ByVal Index As Integer)
        Select Case Index
            Case 0 To mPonte.nodo.N - 1
                mPonte.ParInf.materiali(Index).Spess = mSpessOrizz(Index)
            Case mPonte.nodo.N To mPonte.nodo.N + mPonte.nodo.Nadd - 1
                ' No offset is needed because slot and column indices coincide here; an index
                ' outside both ranges changes nothing but still triggers CalcSpess.
                mPonte.nodo.mat(0, Index).Spess = mSpessOrizz(Index)
        End Select
        mPonte.CalcSpess()
    End Sub

    Protected Overrides Sub SetSpessVert(ByVal Index As Integer)
        Select Case Index
            Case 0 To mPonte.nodo.Madd1 - 1
                mPonte.nodo.mat(mPonte.nodo.M + mPonte.nodo.Madd + mPonte.nodo.Madd1 - 1 - Index, 0).Spess = mSpessVert(Index)
            Case mPonte.nodo.Madd1 To mPonte.nodo.Madd1 + mPonte.nodo.M - 1
                ' In the example above, indices 1 and 2 map to SolDx materials 0 and 1.
                mPonte.SolDx.materiali(Index - mPonte.nodo.Madd1).Spess = mSpessVert(Index)
            Case mPonte.nodo.Madd1 + mPonte.nodo.M To mPonte.nodo.Madd1 + mPonte.nodo.M + mPonte.nodo.Madd - 1
                ' Subtracting Madd1 turns indices 3 and 4 into rows M and M+1.
                mPonte.nodo.mat(Index - mPonte.nodo.Madd1, 0).Spess = mSpessVert(Index)
        End Select
        mPonte.CalcSpess()
    End Sub

    Public Overrides Function VisMenu(ByVal indOrizz As Integer, ByVal indVert As Integer) As Boolean()
        Dim b(1) As Boolean
        Select Case indVert
            ' Rows 0 through Madd1 enable both options whatever the column.
            Case 0 To mPonte.nodo.Madd1
                b(0) = True
                b(1) = True
            ' In the core rows, only columns from N onward get the options.
            Case mPonte.nodo.Madd1 + 1 To mPonte.nodo.Madd1 + mPonte.nodo.M
                If indOrizz < mPonte.nodo.N Then
                    b(0) = False
                    b(1) = False
                Else
                    b(0) = True
                    b(1) = True
                End If
            Case Else
                ' For the remaining rows, columns before N get both options and later columns get
                ' only b(1).
                If indOrizz < mPonte.nodo.N Then
                    b(0) = True
                    b(1) = True
                Else
                    b(0) = False
                    b(1) = True
                End If
        End Select
        Return b
    End Function
End Class
