''' <summary>
''' Maps bridge thicknesses to two arrays: the horizontal slots are the columns of nodo.mat row 0
''' and the vertical slots are the ParInf materials. Each setter writes one slot back and calls
''' mPonte.CalcSpess, and VisMenu always enables both options.
''' </summary>
Public Class ClsGestFormP
    Inherits ClsGestForm

    Public Sub New(ByRef po As ClsPonte)
        MyBase.New(po)
        mInitOrizz = 1
    End Sub

    Public Overrides Sub CalcDim()

        ' Uses the actual column count of nodo.mat, so the extra columns are included without
        ' summing N and its additions.
        mDimOrizz = mPonte.nodo.mat.GetLength(1)
        mDimVert = mPonte.ParInf.materiali.Count
        ReDim mSpessOrizz(mDimOrizz)
        For i = 0 To mDimOrizz - 1
            mSpessOrizz(i) = mPonte.nodo.mat(0, i).Spess
        Next
        ' With no ParInf materials, mSpessVert is not reallocated and keeps its previous contents.
        If mDimVert > 0 Then
            ReDim mSpessVert(mDimVert)
            For i = 0 To mDimVert - 1
                mSpessVert(i) = mPonte.ParInf.materiali(i).Spess
            Next
        End If

    End Sub

    Protected Overrides Sub SetSpessOrizz(ByVal Index As Integer)
        mPonte.nodo.mat(0, Index).Spess = mSpessOrizz(Index)
        mPonte.CalcSpess()
    End Sub

    Protected Overrides Sub SetSpessVert(ByVal Index As Integer)
        ' ParInf and ParSup receive the same value.
        mPonte.ParInf.materiali(Index).Spess = mSpessVert(Index)
        mPonte.ParSup.materiali(Index).Spess = mSpessVert(Index)
        mPonte.CalcSpess()
    End Sub

    Public Overrides Function VisMenu(ByVal indOrizz As Integer, ByVal indVert As Integer) As Boolean()
        Dim b(1) As Boolean
        b(0) = True
        b(1) = True
        Return b
    End Function
End Class
