''' <summary>
''' Maps thicknesses using two extra columns and only extra rows. Horizontally, slot 0 is nodo.mat
''' column N+1, the ParInf materials follow, and the last slot is column N. Vertically, the
''' Madd+Madd1 rows of column 0 are stored in reverse. The setters write a slot back through the
''' same mapping, and VisMenu consults mPonte.Best for the first Madd1 rows.
''' </summary>
Public Class ClsGestFormW
    Inherits ClsGestForm

    Public Overrides Sub CalcDim()
        mDimOrizz = mPonte.ParInf.materiali.Count + 2
        ReDim mSpessOrizz(mDimOrizz)
        mSpessOrizz(0) = mPonte.nodo.mat(0, mPonte.nodo.N + 1).Spess
        For i = 0 To mPonte.ParInf.materiali.Count - 1
            mSpessOrizz(i + 1) = mPonte.ParInf.materiali(i).Spess
        Next
        ' mDimOrizz-1 is the slot after the last ParInf material; with three materials it is slot
        ' 4.
        mSpessOrizz(mDimOrizz - 1) = mPonte.nodo.mat(0, Ponte.nodo.N).Spess
        mDimVert = mPonte.nodo.Madd + mPonte.nodo.Madd1
        ReDim mSpessVert(mDimVert)
        For i = 0 To mPonte.nodo.Madd + mPonte.nodo.Madd1 - 1
            ' Reversed down to row 0: with Madd=2 and Madd1=1, slot 0 reads row 2 and slot 2 reads
            ' row 0.
            mSpessVert(i) = mPonte.nodo.mat(mPonte.nodo.Madd + mPonte.nodo.Madd1 - 1 - i, 0).Spess
        Next
    End Sub

    Protected Overrides Sub SetSpessOrizz(ByVal Index As Integer)
        Select Case Index
            Case 0
                mPonte.nodo.mat(0, mPonte.nodo.N + 1).Spess = mSpessOrizz(Index)
            Case mDimOrizz - 1
                mPonte.nodo.mat(0, mPonte.nodo.N).Spess = mSpessOrizz(Index)
            Case Else
                mPonte.ParInf.materiali(Index - 1).Spess = mSpessOrizz(Index)
        End Select
    End Sub

    Protected Overrides Sub SetSpessVert(ByVal Index As Integer)
        With mPonte.nodo
            .mat(.Madd + .Madd1 - 1 - Index, 0).Spess = mSpessVert(Index)
        End With
    End Sub

    Public Overrides Function VisMenu(ByVal indOrizz As Integer, ByVal indVert As Integer) As Boolean()
        Dim b(1) As Boolean
        b(0) = True
        b(1) = True
        If indVert < mPonte.nodo.Madd1 Then
            Dim i As Integer
            ' The column mapping mirrors CalcDim: indOrizz 0 is column N+1, and every other index
            ' moves back by one.
            If indOrizz = 0 Then i = mPonte.nodo.N + 1 Else i = indOrizz - 1
            ' The row uses the same reversal as SetSpessVert, and b(0) stays true throughout.
            If mPonte.Best(1, mPonte.nodo.Madd + mPonte.nodo.Madd1 - 1 - indVert, i) Then
                b(1) = True
            Else
                b(1) = False
            End If
        End If
        Return b
    End Function

    Public Sub New(ByRef po As ClsPonte)
        MyBase.New(po)
    End Sub
End Class
