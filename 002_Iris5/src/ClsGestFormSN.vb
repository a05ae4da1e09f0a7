''' <summary>
''' Maps a plain grid: the horizontal array holds the first N columns of nodo.mat row 0 and the
''' vertical array holds the ParInf materials. Each setter writes one slot back and calls
''' mPonte.CalcSpess.
''' </summary>
Public Class ClsGestFormSN
    Inherits ClsGestForm

    Public Sub New(ByRef po As ClsPonte)
        MyBase.New(po)
    End Sub

    Public Overrides Sub CalcDim()

        mDimOrizz = mPonte.nodo.N
        mDimVert = mPonte.ParInf.materiali.Count
        ' Both arrays are rebuilt only when both counts are positive; otherwise they keep their
        ' earlier contents.
        If mDimVert > 0 And mDimOrizz > 0 Then
            ReDim mSpessVert(mDimVert)
            For i = 0 To mDimVert - 1
                mSpessVert(i) = mPonte.ParInf.materiali(i).Spess
            Next
            ReDim mSpessOrizz(mDimOrizz)
            For i = 0 To mDimOrizz - 1
                mSpessOrizz(i) = mPonte.nodo.mat(0, i).Spess
            Next
        End If

    End Sub

    Protected Overrides Sub SetSpessOrizz(ByVal Index As Integer)
        mPonte.nodo.mat(0, Index).Spess = mSpessOrizz(Index)
        mPonte.CalcSpess()
    End Sub

    Protected Overrides Sub SetSpessVert(ByVal Index As Integer)
        mPonte.ParInf.materiali(Index).Spess = mSpessVert(Index)
        mPonte.CalcSpess()
    End Sub

    Public Overrides Function VisMenu(ByVal indOrizz As Integer, ByVal indVert As Integer) As Boolean()
        Dim b(1) As Boolean
        ' Options appear only in the first column or on row M-1.
        If indOrizz = 0 Or indVert = mPonte.nodo.M - 1 Then
            b(0) = True
            b(1) = True
        Else
            b(0) = False
            b(1) = False
        End If
        Return b
    End Function
End Class
