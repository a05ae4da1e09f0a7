''' <summary>
''' Mirrors a bridge's layer thicknesses into two editable arrays and writes edits back. CalcDim
''' fills mSpessOrizz in three blocks: the Nadd1 extra columns of nodo.mat row 0 in reverse order,
''' then the N ParInf materials, then the Nadd columns after N. It fills mSpessVert with the SolDx
''' materials followed by the Madd extra rows of column 0. SetSpessOrizz and SetSpessVert invert the
''' same index mapping and then call mPonte.CalcSpess, while VisMenu decides which grid cells get
''' both options.
''' </summary>
Public Class ClsGestFormIW
    Inherits ClsGestForm

    Public Sub New(ByRef po As ClsPonte)
        MyBase.New(po)
        mInitOrizz = 1
    End Sub

    Public Overrides Sub CalcDim()

        mDimOrizz = mPonte.nodo.N + mPonte.nodo.Nadd + mPonte.nodo.Nadd1
        ReDim mSpessOrizz(mDimOrizz)
        ' Reversed so that slot 0 is the outermost column: with N=3, Nadd=1 and Nadd1=2, slot 0
        ' reads column 5 and slot 1 reads column 4.
        For i = 0 To mPonte.nodo.Nadd1 - 1
            mSpessOrizz(i) = Ponte.nodo.mat(0, Ponte.nodo.N + mPonte.nodo.Nadd + mPonte.nodo.Nadd1 - 1 - i).Spess
        Next
        For i = 0 To mPonte.nodo.N - 1
            mSpessOrizz(i + mPonte.nodo.Nadd1) = mPonte.ParInf.materiali(i).Spess
        Next
        For i = 0 To mPonte.nodo.Nadd - 1
            mSpessOrizz(i + mPonte.nodo.Nadd1 + mPonte.nodo.N) = Ponte.nodo.mat(0, Ponte.nodo.N + i).Spess
        Next

        mDimVert = mPonte.nodo.M + mPonte.nodo.Madd
        ReDim mSpessVert(mDimVert)
        For i = 0 To mPonte.SolDx.materiali.Count - 1
            mSpessVert(i) = mPonte.SolDx.materiali(i).Spess
        Next
        ' Offset by M rather than by SolDx.Count, so the two blocks only join when SolDx holds M
        ' materials.
        For i = 0 To mPonte.nodo.Madd - 1
            mSpessVert(i + mPonte.nodo.M) = mPonte.nodo.mat(i + mPonte.nodo.M, 0).Spess
        Next

    End Sub

    Protected Overrides Sub SetSpessOrizz(ByVal Index As Integer)
        Select Case Index
            Case 0 To mPonte.nodo.Nadd1 - 1
                mPonte.nodo.mat(0, mPonte.nodo.N + mPonte.nodo.Nadd + mPonte.nodo.Nadd1 - 1 - Index).Spess = mSpessOrizz(Index)
            Case mPonte.nodo.Nadd1 To mPonte.nodo.Nadd1 + mPonte.nodo.N - 1
                mPonte.ParInf.materiali(Index - mPonte.nodo.Nadd1).Spess = mSpessOrizz(Index)
            ' The remaining indices form the Nadd block, and subtracting Nadd1 gives column N+k;
            ' in the example above, index 5 maps to column 3.
            Case Else
                mPonte.nodo.mat(0, Index - mPonte.nodo.Nadd1).Spess = mSpessOrizz(Index)
        End Select
        mPonte.CalcSpess()
    End Sub

    Protected Overrides Sub SetSpessVert(ByVal Index As Integer)
        If Index < mPonte.nodo.M Then
            ' Both side walls take the same value, so they stay equal.
            mPonte.SolDx.materiali(Index).Spess = mSpessVert(Index)
            mPonte.SolSx.materiali(Index).Spess = mSpessVert(Index)
        Else
            mPonte.nodo.mat(Index, 0).Spess = mSpessVert(Index)
        End If
        mPonte.CalcSpess()
    End Sub

    Public Overrides Function VisMenu(ByVal indOrizz As Integer, ByVal indVert As Integer) As Boolean()
        Dim b(1) As Boolean
        ' Both flags are true outside the core block; with Nadd1=2, N=3 and M=4, only indOrizz 3
        ' to 5 on rows 0 to 3 return false.
        If indOrizz <= mPonte.nodo.Nadd1 Or indOrizz > mPonte.nodo.Nadd1 + mPonte.nodo.N Or indVert >= mPonte.nodo.M Then
            b(0) = True
            b(1) = True
        Else
            b(0) = False
            b(1) = False
        End If
        Return b
    End Function

End Class
