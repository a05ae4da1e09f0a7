' Models a thermal bridge as a grid of materials. Rows are the wall's layers, whose thicknesses
' are kept in mParInf.materiali, and columns are horizontal segments, whose widths are kept in the
' Spess of the row-0 cells. The editing methods split, delete and replace cells while keeping both
' size sources in step with nodo.M and nodo.N. CalcDelta, Ridim, DefDeltaElFin and DefLambda turn
' the grid into finite-element counts, sizes and per-element conductivities. CalcR derives two
' resistances from the same grid, one from columns in parallel and one from layers in series, and
' compares them.
Imports it.zenvozo.base

Public Class ClsPonteSN
  Inherits ClsPonte

#Region "Metodi di scrittura"
  ''' <summary>
  ''' Results of CalcR; they are only meaningful after CalcR has run.
  ''' </summary>
  Private mR1T As Double
  Private mR2T As Double
  Private mRT As Double
  Private mErrR As Double
  Private mRappR As Double
#End Region 'Metodi di scrittura

#Region "Metodi overridable - Public"
  Public Overrides Function Best(ByVal bStrutt As Byte, ByVal bDir As Integer, ByVal index As Integer) As Boolean
    ' This bridge type never reports a best result.
    Best = False
  End Function
  Public Overrides Sub DefRs(ByVal Index As Integer)
    ' Index 0 sets the wall's outer surface resistance and index 1 its inner one, picking
    ' elFin.RsiV or elFin.Rse by the matching cli.Bint flag; CalcU then refreshes the wall's
    ' transmittance.
    Select Case Index
      Case 0
        If cli.Bint(0) Then
          mParInf.Rse = elFin.RsiV
        Else
          mParInf.Rse = elFin.Rse
        End If
      Case 1
        If cli.Bint(1) Then
          mParInf.Rsi = elFin.RsiV
        Else
          mParInf.Rsi = elFin.Rse
        End If
    End Select
    mParInf.CalcU()
  End Sub
  Public Overrides Property ParInf() As Iris5.ClsPareteIris
    Get
      Return MyBase.ParInf
    End Get
    Set(ByVal Value As Iris5.ClsPareteIris)
      MyBase.ParInf = Value
      ' Every cell whose Lambda is 0 is filled from the new wall's layer on the same row. In row 0
      ' the cell keeps its own Spess, because that value is the column width, not a thickness.
      Dim i, j As Integer
      For i = 0 To mParInf.materiali.Count - 1
        For j = 0 To nodo.N - 1
          If nodo.mat(i, j).Lambda = 0 Then
            If i = 0 Then
              Dim st As Double
              st = nodo.mat(0, j).Spess
              nodo.mat(0, j) = mParInf.materiali.Item(i).Clone
              nodo.mat(0, j).Spess = st
            Else
              nodo.mat(i, j) = mParInf.materiali.Item(i).Clone
            End If
          End If
        Next
      Next
    End Set
  End Property
  Public Overrides Sub CalcSpess()
    mParInf.CalcTot()
    ' mSpessNodo is the total width of all columns, for example 0.6 for the constructor's three
    ' 0.2 columns.
    mSpessNodo = nodo.mat(0, 0).Spess
    Dim j As Integer
    For j = 1 To nodo.N - 1
      mSpessNodo += nodo.mat(0, j).Spess
    Next
  End Sub
  Public Overrides Function DimPonte() As Double()
    mParInf.CalcMassaSup()
    Dim Spess, Massa As Double
    Spess = mParInf.Spess
    Try
      Massa = mSpessNodo
    Catch
    End Try
    Return New Double() {Spess, Massa}
  End Function
  ''' <summary>
  ''' An indOrizz of 0 splits layer indVert into two halves. For example, a 0.3 layer becomes two
  ''' layers of 0.15, and the grid rows below it shift down by one. Any other indOrizz halves that
  ''' column's width and inserts a copy of it to its right. Both shifts run from the far end
  ''' backwards so that no cell is overwritten before it has been copied.
  ''' </summary>
  Public Overrides Sub DivStrato(ByVal indOrizz As Integer, ByVal indVert As Integer)
    If indOrizz = 0 Then
      Dim mt As ClsMateriale
      mt = mParInf.materiali.Item(indVert).Clone
      mt.Spess = 0.5 * mt.Spess
      mParInf.materiali.Item(indVert).Spess = mt.Spess
      mParInf.materiali.Insert(indVert + 1, mt)
      nodo.M = mParInf.materiali.Count
      Dim i, j As Integer
      For i = mParInf.materiali.Count - 1 To indVert + 1 Step -1
        For j = 0 To nodo.N - 1
          ' The new row indVert+1 ends up as a copy of row indVert, so both halves keep the same
          ' materials in every column.
          nodo.mat(i, j) = nodo.mat(i - 1, j).Clone
        Next
      Next
    Else
      Dim mt As ClsMateriale
      mt = nodo.mat(0, indOrizz).Clone
      mt.Spess = 0.5 * mt.Spess
      nodo.mat(0, indOrizz).Spess = mt.Spess
      nodo.N += 1
      Dim i, j As Integer
      For j = nodo.N - 1 To indOrizz + 1 Step -1
        For i = 0 To mParInf.materiali.Count - 1
          nodo.mat(i, j) = nodo.mat(i, j - 1).Clone
        Next
      Next
    End If
  End Sub
  Public Overrides Sub ElimStrato(ByVal indOrizz As Integer, ByVal indVert As Integer)
    ' Any answer other than No goes ahead with the deletion. As in DivStrato, an indOrizz of 0
    ' addresses a whole layer.
    If MessageBox.Show("Eliminare " & Mtrl(indOrizz, indVert).Descr & "?", "Elimina", MessageBoxButtons.YesNo) <> DialogResult.No Then
      Dim i, j As Integer
      If indOrizz = 0 Then
        If nodo.M = 1 Then
          ' The last remaining layer is cleared instead of removed, so the grid always keeps at
          ' least one row.
          mParInf.materiali(0).Lambda = 0
          mParInf.materiali(0).cat = ""
        Else
          mParInf.materiali.RemoveAt(indVert)
          Dim mat As Double
          For i = indVert + 1 To nodo.M - 1
            For j = 0 To nodo.N - 1
              ' When a row moves into row 0, the existing column widths are kept and only the
              ' materials are taken from the row below.
              If i = 1 Then
                mat = nodo.mat(i - 1, j).Spess
                nodo.mat(i - 1, j) = nodo.mat(i, j).Clone
                nodo.mat(i - 1, j).Spess = mat
              Else
                nodo.mat(i - 1, j) = nodo.mat(i, j).Clone
              End If
            Next
          Next
          nodo.M = mParInf.materiali.Count
        End If
      Else
        For j = indOrizz + 1 To nodo.N - 1
          For i = 0 To nodo.M - 1
            nodo.mat(i, j - 1) = nodo.mat(i, j).Clone
          Next
        Next
        nodo.N -= 1
      End If
    End If
  End Sub
  ''' <summary>
  ''' Numbers elements from 1. It walks the layers from the last to the first, repeats each one for
  ''' its nY element rows, and within a row goes through the columns left to right, nX elements per
  ''' column. It stores the column's conductivity and the reciprocal of Mu.
  ''' </summary>
  Protected Overrides Sub DefLambda()
    Dim r As Integer
    Dim c As Integer
    Dim indEl As Integer
    For r = mParInf.materiali.Count - 1 To 0 Step -1
      Dim inds As Integer
      inds = c
      c += mParInf.materiali.Item(r).nY
      For j As Integer = inds + 1 To c
        Dim ind As Integer
        ind = 0
        For i As Integer = 0 To nodo.N - 1
          Dim inds1 As Integer
          inds1 = ind
          ind += nodo.mat(0, i).nX
          For k As Integer = inds1 + 1 To ind
            indEl += 1
            elFin.lambda(indEl) = nodo.mat(r, i).Lambda
            elFin.mu1(indEl) = 1 / nodo.mat(r, i).Mu
          Next
        Next
      Next
    Next
  End Sub

  ''' <summary>
  ''' Uses the same numbering as DefLambda: deltaX runs over the columns left to right, and deltaY
  ''' over the layers from the last to the first, both starting at 1.
  ''' </summary>
  Protected Overrides Sub DefDeltaElFin()
    Dim inds, inde As Integer
    For i As Integer = 0 To nodo.N - 1
      inds = inde + 1
      inde += nodo.mat(0, i).nX
      For j As Integer = inds To inde
        elFin.deltaX(j) = nodo.mat(0, i).deltaX
      Next
    Next
    inde = 0
    For r As Integer = mParInf.materiali.Count - 1 To 0 Step -1
      inds = inde + 1
      inde += mParInf.materiali.Item(r).nY
      For j As Integer = inds To inde
        elFin.deltaY(j) = mParInf.materiali.Item(r).deltaY
      Next
    Next
  End Sub

  Protected Overrides Function GetMat(ByVal indX As Integer, ByVal indY As Integer) As ClsMateriale
    Dim mt As New ClsMateriale
    ' A layer index outside the list, or a cell access that throws, returns a fresh default
    ' material instead of a grid cell.
    If indY < 0 Or indY >= mParInf.materiali.Count Then
      Return mt
    Else
      Try
        mt = nodo.mat(indY, indX).Clone
      Catch ex As Exception

      End Try
      Return mt
    End If
  End Function
  ''' <summary>
  ''' Slot 0 is 0 when both temperatures are equal and 1 when there are no layers. Slots 1 and 2
  ''' give the column and layer of the first cell that has positive width and thickness but no
  ''' Lambda. If all three slots stay -1, the input is valid.
  ''' </summary>
  Public Overrides Function ValidaMat() As Integer()
    Dim bMtrOk(2) As Integer
    bMtrOk(0) = -1
    bMtrOk(1) = -1
    bMtrOk(2) = -1
    If cli.Temper(0) = cli.Temper(1) Then
      bMtrOk(0) = 0
      Return bMtrOk
    End If
    If mParInf.materiali.Count = 0 Then
      bMtrOk(0) = 1
      Return bMtrOk
    Else
      Dim I As Integer = 0
      For Each mt As ClsMateriale In mParInf.materiali
        If mt.Spess > 0 Then
          For j As Integer = 0 To nodo.N - 1
            If nodo.mat(0, j).Spess > 0 AndAlso nodo.mat(I, j).Lambda = 0 Then
              bMtrOk(1) = j
              bMtrOk(2) = I
              Return bMtrOk
            End If
          Next
        ElseIf mt.Lambda = 0 Then
          ' A zero-thickness layer with no Lambda is given Lambda 1 in place, so it passes later
          ' checks.
          mt.Lambda = 1
        End If
        I += 1
      Next
    End If
    Return bMtrOk
  End Function

#End Region 'Metodi overridable - Public

#Region "Metodi overridable - Protetti"
  Protected Overrides Sub CalcDelta()
    For k As Integer = 0 To mParInf.materiali.Count - 1
      mParInf.materiali.Item(k).nX = 0
      mParInf.materiali.Item(k).nY = 0
    Next
    For i As Integer = 0 To nodo.mat.GetLength(0) - 1
      For j As Integer = 0 To nodo.mat.GetLength(1) - 2
        nodo.mat(i, j).nX = 0
        nodo.mat(i, j).nY = 0
      Next j
    Next i
    Dim nx, ny As Integer
    For j As Integer = 0 To nodo.N - 1
      If nodo.mat(0, j).Spess > 0 Then
        ' Both directions are divided by the same total wall thickness, which keeps element sizes
        ' roughly uniform. For example, if mNfix were 20, a 0.2 column in a 0.3 wall gives 13.33,
        ' which converts to 13 elements of about 0.0154 each. A minimum of 1 stops thin parts from
        ' vanishing.
        nx = mNfix * nodo.mat(0, j).Spess / mParInf.Spess
        If nx < 1 Then
          nx = 1
        End If
        nodo.mat(0, j).nX = nx
        nodo.mat(0, j).deltaX = nodo.mat(0, j).Spess / nx
      Else
        nodo.mat(0, j).nX = 0
      End If
    Next j
    For i As Integer = 0 To mParInf.materiali.Count - 1
      If mParInf.materiali.Item(i).Spess > 0 Then
        ny = mNfix * mParInf.materiali.Item(i).Spess / mParInf.Spess
        If ny < 1 Then
          ny = 1
        End If
        mParInf.materiali.Item(i).nY = ny
        mParInf.materiali.Item(i).deltaY = mParInf.materiali.Item(i).Spess / ny
      Else
        mParInf.materiali.Item(i).nY = 0
      End If
    Next i
  End Sub
  Protected Overrides Sub Ridim()
    ' Element counts come from the nX and nY values set by CalcDelta, so CalcDelta must run first.
    ReDim elFin.N(1), elFin.M(1)
    elFin.N(0) = mParInf.materiali.Item(0).nX
    For i As Integer = 0 To nodo.N - 1
      elFin.N(0) += nodo.mat(0, i).nX
    Next
    elFin.M(0) = 0
    For i As Integer = 0 To mParInf.materiali.Count - 1
      elFin.M(0) += mParInf.materiali.Item(i).nY
    Next i
    elFin.Ridim()
  End Sub

  Protected Overrides Sub SetMat(ByVal indX As Integer, ByVal indY As Integer, ByRef mtr As ClsMateriale)
    If indX >= 0 And indY >= 0 Then
      Dim sp As Double
      ' The cell keeps its own Spess, so a column width in row 0 is not replaced by the material's
      ' thickness.
      sp = nodo.mat(indY, indX).Spess
      nodo.mat(indY, indX) = mtr.Clone
      nodo.mat(indY, indX).Spess = sp
    End If
  End Sub
#End Region 'Metodi overridable - Protetti

#Region "Costruttori"
  Public Sub New(ByVal ti As Integer)
    MyBase.New("SN", ti)
    ' The default geometry is one layer 0.3 thick across three columns of 0.2 each.
    elFin = New ClsElFinSN
    nodo.M = 1
    nodo.N = 3
    Dim j As Integer
    For j = 0 To 2
      nodo.mat(0, j).Spess = 0.2
    Next
    Dim m As New ClsMateriale
    m.Spess = 0.3
    mParInf.materiali.Add(m)
    mSolDx.Spess = 1
  End Sub
#End Region 'Costruttori

#Region "Metodi"
  Public Sub CalcR()
    ' CalcSpess must run first, because both resistances divide by mSpessNodo.
    CalcSpess()
    CalcR1T()
    CalcR2T()
    mRT = 0.5 * (mR1T + mR2T)
    If mR2T = 0 Then
      mRappR = 1
      mErrR = 0
    Else
      mRappR = mR1T / mR2T
      ' The gap is measured against the mean. For example, R1T 1.2 and R2T 1.0 give RT 1.1, a
      ' ratio of 1.2 and an error of about 9.09 percent.
      mErrR = 100 * (mR1T - mR2T) / (2 * mRT)
    End If
  End Sub
#End Region 'Metodi

#Region "Proprieta'"
  Public ReadOnly Property RappR() As Double
    Get
      Return mRappR
    End Get
  End Property
  Public ReadOnly Property ErrR() As Double
    Get
      Return mErrR
    End Get
  End Property
  Public ReadOnly Property R1T() As Double
    Get
      Return mR1T
    End Get
  End Property
  Public ReadOnly Property R2T() As Double
    Get
      Return mR2T
    End Get
  End Property
  Public ReadOnly Property RT() As Double
    Get
      Return mRT
    End Get
  End Property
#End Region 'Proprieta'

#Region "Metodi Privati"
  ''' <summary>
  ''' Each column is a series path through every layer plus both surface resistances. The columns
  ''' are then combined in parallel, weighted by width. For example, widths 0.2 and 0.2 with path
  ''' resistances 1 and 2 give 0.4 / (0.2 + 0.1) ≈ 1.333.
  ''' </summary>
  Private Sub CalcR1T()
    Dim i, j As Integer
    Dim rs As Double
    mR1T = 0
    For j = 0 To nodo.N - 1
      rs = elFin.Rse + elFin.RsiV
      For i = 0 To nodo.M - 1
        If nodo.mat(i, j).Lambda > 0 Then
          rs += mParInf.materiali.Item(i).Spess / nodo.mat(i, j).Lambda
        End If
      Next
      mR1T += nodo.mat(0, j).Spess / rs
    Next
    If mR1T = 0 Then
      mR1T = 0
    Else
      mR1T = mSpessNodo / mR1T
    End If
  End Sub
  ''' <summary>
  ''' Each layer is given a width-weighted mean conductivity, and the layers are then added in
  ''' series with the surface resistances. For example, a 0.3 layer across two 0.2 columns with
  ''' Lambda 1 and 0.5 gives ls = 1.0, which adds 0.4, the same as 0.3 / 0.75.
  ''' </summary>
  Private Sub CalcR2T()
    Dim i, j As Integer
    Dim ls As Double
    mR2T = elFin.Rse + elFin.RsiV
    For i = 0 To nodo.M - 1
      ls = 0
      For j = 0 To nodo.N - 1
        If mParInf.materiali.Item(i).Spess > 0 Then
          ls += nodo.mat(0, j).Spess * nodo.mat(i, j).Lambda / mParInf.materiali.Item(i).Spess
        End If
      Next
      If ls > 0 Then mR2T += mSpessNodo / ls
    Next
  End Sub
#End Region 'Metodi Privati

End Class
