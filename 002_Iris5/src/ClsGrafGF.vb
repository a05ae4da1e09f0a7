' Draws the cross-section of a ClsPonteGF structure with its terrain strip, and maps between
' screen points and material cells, by overriding the drawing steps of ClsGraf. CalcDim fills nx
' and ny, the pixel positions of the section boundaries, from the physical thicknesses, the
' terrain offsets and the scale. Every drawing, labelling and hit-test method here reads those two
' arrays, so CalcDim has to have run first. DisegnaPonteMat colours each cell of mPonte.nodo.mat.
' EvidMat turns a cell index pair into a rectangle, and PuntoToInd turns a point back into an
' index pair. The values mPonte.cli.Bint(0) and Bint(1) set the colours used for the left side and
' the right side.
Imports it.zenvozo.base

Public Class ClsGrafGF
  Inherits ClsGraf

  ''' <summary>
  ''' Draws label 1 centred over the span nx(1)..nx(2), 30 px above the top edge, and label 2 just
  ''' right of the drawing, between ny(1) and ny(2). The -10 and -20 offsets shift the 20-point text
  ''' back towards those centres.
  ''' </summary>
  Protected Overrides Sub ScriviNumStrutt(ByRef g As Graphics)
    'implementa lo stesso metodo presente in ClsGraf, scrive numeri campate
    Dim p As Brush = Brushes.Black
    Dim f As New Font("Microsoft sans serif", 20, FontStyle.Bold)
    Dim x, y As Single
    For i As Integer = 0 To 1
      p = Brushes.Black
      Select Case i
        Case 0
          x = (nx(1) + nx(2)) / 2 - 10
          y = y0 - hPix - 30
        Case 1
          x = x0 + wPix
          y = (ny(1) + ny(2)) / 2 - 20
      End Select
      g.DrawString((i + 1).ToString, f, p, x, y)
    Next i
    ' Only the font is created here, so only it is disposed; the shared system brushes are not.
    f.Dispose()

  End Sub


  ''' <summary>
  ''' Each side draws two lines. The first is a vertical from the top edge (y0 - hPix) down to a
  ''' boundary row. The second is a horizontal from the foot of that vertical to the right edge (x0
  ''' + wPix).
  ''' </summary>
  Protected Overrides Sub DisegnaEstInt(ByRef g As Graphics)
    'disegna i paramenti verticali esterni e interni
    Dim pen As New Pen(Color.Red, 2)
    Dim penDef As New Pen(Color.Blue, 2)
    Dim x1, y1, x2, y2 As Single

    'colora prima di tutto il segmento di terreno esterno che NON è rappresentato

    Dim pp As Pen
    ' A Bint value of exactly 2 selects the red pen; any other value selects blue. The second side
    ' repeats the same test.
    If mPonte.cli.Bint(0) = 2 Then
      pp = pen
    Else
      pp = penDef
    End If

    With CType(mPonte, ClsPonteGF)
      x1 = nx(1)
      x2 = x1
      y1 = y0 - hPix
      ' The left vertical stops below ny(2) by the whole SolDx thickness in pixels, and the
      ' horizontal that follows runs at that same height.
      y2 = ny(2) + mScala * CType(mPonte.SolDx, ClsPareteBase).Spess
      g.DrawLine(pp, x1, y1, x2, y2)
      x2 = x0 + wPix
      y1 = y2
      g.DrawLine(pp, x1, y1, x2, y2)
    End With

    If mPonte.cli.Bint(1) = 2 Then
      pp = pen
    Else
      pp = penDef
    End If
    x1 = nx(2)
    x2 = x1
    y1 = y0 - hPix
    y2 = ny(2)
    g.DrawLine(pp, x1, y1, x2, y2)

    y1 = y2
    x2 = x0 + wPix
    g.DrawLine(pp, x1, y1, x2, y2)

    'pareti interne
    Dim penInt As New Pen(Color.Orange, 2)
    ' Inner walls are drawn in orange: one horizontal along the top edge from nx(1) to nx(2), and
    ' one vertical on the right edge from ny(2) down to y0.
    x1 = nx(1)
    x2 = nx(2)
    y1 = y0 - hPix
    y2 = y1
    g.DrawLine(penInt, x1, y1, x2, y2)

    x1 = x0 + wPix
    x2 = x1
    y1 = ny(2)
    y2 = y0

    g.DrawLine(penInt, x1, y1, x2, y2)
    ' All three pens are created in this method, so they are released here.
    pen.Dispose()
    penDef.Dispose()
    penInt.Dispose()
  End Sub

  ''' <summary>
  ''' For each side whose Bint is above 0, DisegnaLinee is called twice from the same corner: once
  ''' with a horizontal pixel length and once with a vertical one. The fourth argument is passed
  ''' through unchanged. Example: ny(1)=300, ny(2)=250, ny(3)=200 puts the left corner at y=250.
  ''' </summary>
  Protected Overrides Sub DisegnaLineeFlusso(ByRef g As System.Drawing.Graphics)
    'disegna n. 2 linee per tipo
    Dim x, y As Single
    Dim l As Double
    If mPonte.cli.Bint(0) > 0 Then
      x = nx(1)
      y = ny(1) - ny(2) + ny(3)
      l = nx(1) - x0
      DisegnaLinee(l, x, y, -1, g)
      l = ny(1) - ny(2) + ny(3) - ny(4)
      DisegnaLinee(l, x, y, -2, g)
    End If
    If mPonte.cli.Bint(1) > 0 Then
      x = nx(2)
      y = ny(2)
      l = nx(4) - nx(2)
      DisegnaLinee(l, x, y, 1, g)
      l = ny(2) - ny(4)
      DisegnaLinee(l, x, y, -2, g)
    End If
  End Sub

  ''' <summary>
  ''' Cells are filled row by row from the top down. x1 and x2 are the left and right edges of the
  ''' current cell; y2 is the top of the row and y1 its bottom. After each row y2 takes y1, so the
  ''' rows stack downward. In mat, rows 0..M-1 are SolDx rows, M..M+Madd-1 are foundation rows, and
  ''' the last Madd1 rows are upper rows.
  ''' </summary>
  Public Overrides Sub DisegnaPonteMat(dimX As Integer, dimY As Integer, bCol As Byte, Optional ByRef g As Graphics = Nothing)
    'esegue le stesse operazioni del parente
    MyBase.DisegnaPonteMat(dimX, dimY, bCol, g)
    Dim x1, x2, y1, y2 As Single
    Dim sb As SolidBrush
    'in caso di PRINT, colora lo sfondo del terreno
    If bCol = 1 Then
      x1 = 0
      x2 = x0 + wPix
      y1 = ny(2)
      sb = New SolidBrush(Color.SandyBrown)
      ' FillRectangle takes a width and a height. With x1 = 0, the value x2 serves as the width,
      ' so the fill covers 0..x0+wPix, starting at ny(2) with height hPix.
      g.FillRectangle(sb, x1, y1, x2, hPix)
      sb.Dispose()
    End If

    ' The inner wall strip starts at nx(1) and runs from the top edge down to ny(3), with one cell
    ' per ParInf material.
    x1 = nx(1)
    y2 = y0 - hPix
    y1 = ny(3)

    'Parete Interna
    For i As Integer = 0 To CType(mPonte.ParInf, ClsPareteBase).materiali.Count - 1
      x2 = x1 + CType(mPonte.ParInf, ClsPareteBase).materiali(i).Spess * mScala
      sb = New SolidBrush(CType(mPonte.ParInf, ClsPareteBase).materiali(i).Colore)
      DisegnaMat(g, bCol, sb, x1, x2, y2, y1)
      sb.Dispose()
      x1 = x2
    Next
    y2 = y1

    With mPonte.nodo
      ' Upper rows are drawn in reverse order, so row M+Madd+Madd1-1 comes out on top. The cell
      ' from 0 to nx(0) takes the colour of the outermost column; the external columns follow,
      ' inward, and then the interior columns.
      For j As Integer = .Madd1 - 1 To 0 Step -1
        x1 = 0
        y1 = y2 + .mat(.M + .Madd + j, 0).Spess * mScala
        x2 = nx(0)
        sb = New SolidBrush(CType(.mat(.M + .Madd + j, .N + .Nadd + .Nadd1 - 1), ClsMateriale).Colore)
        DisegnaMat(g, bCol, sb, x1, x2, y2, y1)
        sb.Dispose()
        x1 = x2
        'est-ingr
        For i As Integer = .Nadd1 - 2 To 0 Step -1
          x2 = x1 + .mat(0, .N + .Nadd + i).Spess * mScala
          sb = New SolidBrush(CType(.mat(.M + .Madd + j, .N + .Nadd + i), ClsMateriale).Colore)
          DisegnaMat(g, bCol, sb, x1, x2, y2, y1)
          sb.Dispose()
          x1 = x2
        Next i
        'interni
        For i As Integer = 0 To .N - 1
          x2 = x1 + CType(mPonte.ParInf, ClsPareteBase).materiali(i).Spess * mScala
          sb = New SolidBrush(CType(.mat(.M + .Madd + j, i), ClsMateriale).Colore)
          DisegnaMat(g, bCol, sb, x1, x2, y2, y1)
          sb.Dispose()
          x1 = x2
        Next i
        y2 = y1
      Next

      'SolDx
      For j As Integer = 0 To .M - 1
        x1 = 0
        y1 = y2 + CType(mPonte.SolDx, ClsPareteBase).materiali(j).Spess * mScala
        'Esterni
        x2 = nx(0)
        sb = New SolidBrush(CType(.mat(j, .N + .Nadd + .Nadd1 - 1), ClsMateriale).Colore)
        DisegnaMat(g, bCol, sb, x1, x2, y2, y1)
        sb.Dispose()
        x1 = x2
        For i As Integer = .Nadd1 - 2 To 0 Step -1
          x2 = x1 + .mat(0, .N + .Nadd + i).Spess * mScala
          sb = New SolidBrush(CType(.mat(j, .N + .Nadd + i), ClsMateriale).Colore)
          DisegnaMat(g, bCol, sb, x1, x2, y2, y1)
          sb.Dispose()
          x1 = x2
        Next i
        'INTERNI
        For i As Integer = 0 To .N - 1
          x2 = x1 + CType(mPonte.ParInf, ClsPareteBase).materiali(i).Spess * mScala
          sb = New SolidBrush(.mat(j, i).Colore)
          DisegnaMat(g, bCol, sb, x1, x2, y2, y1)
          sb.Dispose()
          x1 = x2
        Next i
        'Intermedi
        For i As Integer = 0 To .Nadd - 1
          x2 = x1 + .mat(0, .N + i).Spess * mScala
          sb = New SolidBrush(.mat(j, .N + i).Colore)
          DisegnaMat(g, bCol, sb, x1, x2, y2, y1)
          sb.Dispose()
          x1 = x2
        Next i
        'parete SX
        x2 = nx(4)
        sb = New SolidBrush(CType(mPonte.SolDx, ClsPareteBase).materiali(j).Colore)
        DisegnaMat(g, bCol, sb, x1, x2, y2, y1)
        sb.Dispose()

        y2 = y1
      Next j

      'Fondazione
      For j As Integer = 0 To .Madd - 1
        y1 = y2 + .mat(.M + j, 0).Spess * mScala
        'Esterno 
        x1 = nx(0)
        For i As Integer = .Nadd1 - 2 To 0 Step -1
          x2 = x1 + .mat(0, .N + .Nadd + i).Spess * mScala
          sb = New SolidBrush(CType(.mat(.M + j, .N + .Nadd + i), ClsMateriale).Colore)
          DisegnaMat(g, bCol, sb, x1, x2, y2, y1)
          sb.Dispose()
          x1 = x2
        Next i
        'INTERNO
        For i As Integer = 0 To .N - 1
          x2 = x1 + CType(mPonte.ParInf, ClsPareteBase).materiali(i).Spess * mScala
          sb = New SolidBrush(.mat(.M + j, i).Colore)
          DisegnaMat(g, bCol, sb, x1, x2, y2, y1)
          sb.Dispose()
          x1 = x2
        Next i

        'INTERMEDIO
        For i As Integer = 0 To .Nadd - 1
          x2 = x1 + .mat(0, .N + i).Spess * mScala
          sb = New SolidBrush(.mat(.M + j, .N + i).Colore)
          DisegnaMat(g, bCol, sb, x1, x2, y2, y1)
          sb.Dispose()
          x1 = x2
        Next i

        y2 = y1
      Next

    End With


    'AMBIENTAZIONE

    CompletaGraf(bCol, g)

  End Sub

  ''' <summary>
  ''' Outlines one cell on img with a 3-px black rectangle; a negative index draws nothing. Example
  ''' with Nadd1=2, N=3, Nadd=1: indX 0-1 are external, 2-4 interior, 5 intermediate, and 6 is the
  ''' terrain inside the right wall.
  ''' </summary>
  Public Overrides Sub EvidMat(indX As Integer, indY As Integer)
    If indX < 0 Or indY < 0 Then Exit Sub
    Dim gr As Graphics = Graphics.FromImage(img)
    Dim x1, y1, x2, y2 As Single
    Dim p As Pen

    With mPonte.nodo

      'MATeriali-X
      'mdx-1 = centrale; 0= ins. esterno
      Select Case indX
        ' The offset starts at LarghGF - larghEst and adds external widths from the outermost
        ' column inward, so indX 0 is column N+Nadd+Nadd1-1.
        Case 0 To .Nadd1 - 1
          'elemento esterno nel segmento di terra
          Dim dist As Double = LarghGF - CType(mPonte, ClsPonteGF).terreno.larghEst
          For i As Integer = 0 To indX - 1
            dist += .mat(0, .N + .Nadd + .Nadd1 - 1 - i).Spess
          Next

          x1 = x0 + dist * mScala
          x2 = x1 + mPonte.nodo.mat(0, .N + .Nadd + .Nadd1 - 1 - indX).Spess * mScala
        Case .Nadd1 To .Nadd1 + .N - 1
          Dim dist As Double = LarghGF
          'A Sx, il primo interno dipende dagli int-ins-esterni
          For i As Integer = 0 To .Nadd1 - 2
            dist += .mat(0, .N + .Nadd + i).Spess
          Next
          'poi gli interni
          For i As Integer = 0 To indX - .Nadd1 - 1
            dist += CType(mPonte.ParInf, ClsPareteBase).materiali(i).Spess
          Next
          x1 = x0 + dist * mScala
          x2 = x1 + CType(mPonte.ParInf, ClsPareteBase).materiali(indX - .Nadd1).Spess * mScala
        Case .Nadd1 + .N To .Nadd1 + .N + .Nadd - 1
          Dim dist As Double = 0
          For i As Integer = 0 To indX - .Nadd1 - .N - 1
            dist += .mat(0, i + .N).Spess
          Next
          x1 = nx(2) + mScala * dist
          x2 = x1 + .mat(0, indX - .Nadd1).Spess * mScala
        ' The last x index is a strip of width larghInt that ends at the right edge.
        Case .Nadd1 + .N + .Nadd
          Dim dist = CType(mPonte, ClsPonteGF).terreno.larghInt
          'in questo caso il segmento di terra è interno alla parete destra
          x1 = x0 + wPix - dist * mScala
          x2 = x0 + wPix

      End Select


      'MATeriali-Y
      'madd-1=>centrale; 0=> ins ESTERNO
      Select Case indY
        ' The index 0 is the top strip, whose height is ParInf.Lungh.
        Case 0
          y1 = y0 - hPix
          y2 = y1 + mPonte.ParInf.Lungh * mScala
        ' indY 1 maps to row M+Madd+Madd1-1, the same row DisegnaPonteMat draws first. Larger
        ' indices move down through the upper rows.
        Case 1 To .Madd1
          Dim dist As Double = mPonte.ParInf.Lungh
          For i As Integer = 1 To indY - 1
            dist += .mat(.M + .Madd1 + .Madd - i, 0).Spess
          Next
          y1 = y0 - hPix + mScala * dist
          y2 = y1 + mScala * .mat(.M + .Madd1 + .Madd - indY, 0).Spess

        Case .Madd1 + 1 To .M + .Madd1
          Dim dist As Double = mPonte.ParInf.Lungh
          For i As Integer = 1 To .Madd1
            dist += .mat(.M + .Madd1 + .Madd - i, 0).Spess
          Next
          For i As Integer = 0 To indY - .Madd1 - 2
            dist += CType(mPonte.SolDx, ClsPareteBase).materiali(i).Spess
          Next
          y1 = y0 - hPix + mScala * dist
          y2 = y1 + mScala * CType(mPonte.SolDx, ClsPareteBase).materiali(indY - .Madd1 - 1).Spess
        ' The offset is measured upward from y0: LarghGF plus every foundation row from the bottom
        ' up to and including the chosen one, so y1 lands on its top. Example M=2, Madd1=1,
        ' Madd=2, indY=4: row 2; the loop adds rows 3 and 2. Columns 0 and the last are excluded.
        Case .M + .Madd1 + 1 To .M + .Madd1 + .Madd
          If Not (indX = 0 Or indX = .Nadd1 + .N + .Nadd) Then
            Dim dist As Double = LarghGF
            For i As Integer = .M + .Madd - 1 To indY - .Madd1 - 1 Step -1
              dist += .mat(i, 0).Spess
            Next
            y1 = y0 - mScala * dist
            y2 = y1 + mScala * .mat(indY - .Madd1 - 1, 0).Spess
          End If
      End Select

    End With

    p = New Pen(Color.Black, 3)

    gr.DrawRectangle(p, x1, y1, x2 - x1, y2 - y1)
    p.Dispose()
    gr.Dispose()
  End Sub

  ''' <summary>
  ''' Converts the point to physical coordinates and adds larghEst - LarghGF, which undoes the
  ''' offset CalcDim applies. The result is then classified by the SpessX and SpessY bands. A
  ''' coordinate that is negative before the shift leaves its index at -1. Select Case takes the
  ''' first range that matches, so a value lying exactly on a band limit goes to the earlier band.
  ''' </summary>
  Public Overrides Function PuntoToInd(p As System.Drawing.Point) As Integer()
    Dim xF() As Double = CoordGrafToFis(p)
    Dim indX = -1
    Dim indY = -1
    With CType(mPonte, ClsPonteGF)
      With mPonte.nodo
        If xF(0) >= 0 Then
          'estremo DX
          'traslazione PER TERRENO
          xF(0) += CType(mPonte, ClsPonteGF).terreno.larghEst - LarghGF
          Select Case xF(0)
            Case 0 To mPonte.SpessX(0)
              indX = 0
            ' The loop walks cumulative widths until one passes the point. Example: SpessX(1)=1.0,
            ' widths 0.3 and 0.4, xF=1.5 gives distW=1.3, so the index steps once, distW becomes
            ' 1.7, and the walk stops at the second cell.
            Case mPonte.SpessX(0) To mPonte.SpessX(1)
              Dim distW As Double = mPonte.SpessX(0) + .mat(0, .N + .Nadd + .Nadd1 - 2).Spess
              indX = 1
              While xF(0) > distW
                indX += 1
                distW += .mat(0, .N + .Nadd + .Nadd1 - 1 - indX).Spess
              End While
            Case mPonte.SpessX(1) To mPonte.SpessX(2)
              Dim distW As Double = mPonte.SpessX(1) + CType(mPonte.ParInf, ClsPareteBase).materiali(0).Spess
              indX = .Nadd1
              While xF(0) > distW
                indX += 1
                distW += CType(mPonte.ParInf, ClsPareteBase).materiali(indX - .Nadd1).Spess
              End While
            Case mPonte.SpessX(2) To mPonte.SpessX(3)
              Dim distW As Double = mPonte.SpessX(2) + .mat(0, .N).Spess
              indX = .Nadd1 + .N
              While xF(0) > distW
                indX += 1
                distW += .mat(0, indX - .Nadd1).Spess
              End While
            Case Else
              ' Any value outside the four bands is given the last x index.
              indX = .N + .Nadd + .Nadd1
          End Select

        End If
        If xF(1) >= 0 Then
          'y (primi diaframmi!!)
          'traslazione PER TERRENO
          xF(1) += CType(mPonte, ClsPonteGF).terreno.profond - LarghGF
          Select Case xF(1)
            Case 0 To mPonte.SpessY(0)
              ' A point below SpessY(0) gets M+Madd+Madd1+1.
              indY = .M + .Madd + .Madd1 + 1
            Case mPonte.SpessY(0) To mPonte.SpessY(1)
              Dim distW As Double = mPonte.SpessY(0) + .mat(.M + .Madd - 1, 0).Spess
              indY = .M + .Madd + .Madd1
              Dim i As Integer = 1
              While xF(1) > distW
                indY -= 1
                i += 1
                distW += .mat(.M + .Madd - i, 0).Spess
              End While
            Case mPonte.SpessY(1) To mPonte.SpessY(2)
              Dim distW As Double = mPonte.SpessY(1) + CType(mPonte.SolDx, ClsPareteBase).materiali(CType(mPonte.SolDx, ClsPareteBase).materiali.Count - 1).Spess
              indY = .M + .Madd1
              While xF(1) > distW
                indY -= 1
                distW += CType(mPonte.SolDx, ClsPareteBase).materiali(indY - .Madd1 - 1).Spess
              End While

            Case mPonte.SpessY(2) To mPonte.SpessY(3)
              Dim distW As Double = mPonte.SpessY(2) + .mat(.M + .Madd, 0).Spess
              indY = .Madd1
              While xF(1) > distW
                indY -= 1
                ' Leaving at 0 keeps the next read from using row M+Madd+Madd1, which is one past
                ' the last upper row.
                If indY = 0 Then Exit While
                distW += .mat(.M + .Madd + .Madd1 - indY, 0).Spess
              End While
            Case Else
              indY = 0
          End Select
        End If

      End With
    End With

    Return New Integer() {indX, indY}
  End Function

  ''' <summary>
  ''' Row labels sit at x0+wPix-10. Each is centred on its row and raised by the font size.
  ''' </summary>
  Protected Overrides Sub ScriviNumeri(ByRef g As Graphics)

    Dim f As New Font("Microsoft sans serif", 8)

    With mPonte.nodo
      'numeri e sezioni lungo y

      Dim x, y1, y2 As Single
      x = x0 + wPix - 10
      y2 = y0 - hPix
      y1 = y2 + mPonte.ParInf.Lungh * mScala
      'partendo dalla fondazione
      'MADd1 comprende dalla 1a alla centrale

      For i As Integer = 1 To .Madd1
        y2 = y1
        y1 = y2 + .mat(.M + .Madd + .Madd1 - i, 0).Spess * mScala
        g.DrawString(i.ToString, f, Brushes.Black, x, (y2 + y1) / 2 - f.Size)
      Next
      'la centrale ne fa parte
      'ora il resto
      y2 = y1 + CType(mPonte.SolDx, ClsPareteBase).Spess * mScala
      y1 = y2 + .mat(.M, 0).Spess * mScala
      g.DrawString((.M + .Madd1 + 1).ToString, f, Brushes.Black, x, (y2 + y1) / 2 - f.Size)
      For i As Integer = 1 To .Madd - 1
        y2 = y1
        y1 = y2 + .mat(.M + i, 0).Spess * mScala
        g.DrawString((.M + .Madd1 + 1 + i).ToString, f, Brushes.Black, x, (y2 + y1) / 2 - f.Size)
      Next
      'numeri e sezioni lungo x
      'partendo dal terreno
      'lunghezza totale = spess.terr.+ spess.elementi
      Dim lungh As Double = mPonte.ParInf.Lungh
      For i As Integer = 0 To .Madd1 - 1
        lungh += .mat(.M + .Madd + i, 0).Spess
      Next
      y1 = y0 - hPix + lungh * mScala
      x = x0 + wPix - 10
      Dim x2 As Single
      ' SolDx rows are numbered Madd1+1..Madd1+M. x2 holds a y value here, and each label sits 10
      ' px left of the previous one so they stagger.
      For i As Integer = 0 To .M - 1
        'fuori dal terreno
        x2 = y1 + CType(mPonte.SolDx, ClsPareteBase).materiali(i).Spess * mScala
        x = x - 10
        g.DrawString((i + .Madd1 + 1).ToString, f, Brushes.Black, x, (y1 + x2) / 2 - f.Size)
        y1 = x2
      Next

      'leggende sopra i diaframmi
      Dim segnoS, y, x1 As Single
      Dim dist, nd As Double
      'tacche e numeri sopra diaframmi (per ora solo shimmissione)
      y = y0 - 10
      x1 = x0 + LarghGF * mScala
      segnoS = x1
      dist = 0
      For i As Integer = 1 To .Nadd1 - 1
        dist += .mat(0, .N + .Nadd + .Nadd1 - i - 1).Spess
        segnoS = x1 + .mat(0, .N + .Nadd + .Nadd1 - i - 1).Spess * mScala
        g.DrawString(i.ToString, f, Brushes.Black, (x1 + segnoS) / 2 - f.Size / 2, y)
        x1 = segnoS
      Next
      'salto parete interna
      x1 = segnoS + CType(mPonte.ParInf, ClsPareteBase).Spess * mScala
      'elementi intermedi
      For i As Integer = 0 To .Nadd - 1
        segnoS = x1 + .mat(0, .N + i).Spess * mScala
        g.DrawString((.N + .Nadd1 + i).ToString, f, Brushes.Black, (x1 + segnoS) / 2 - f.Size / 2, y)
        x1 = segnoS
      Next

      'numeri numeri sotto aa
      'aumentati


      x1 = x0 + (LarghGF + dist) * mScala
      'incrementato
      y = y0 - 10
      'NON ZERO!!!!

      For j As Integer = 0 To .N - 1
        segnoS = x1 + CType(mPonte.ParInf, ClsPareteBase).materiali(j).Spess * mScala
        y = y - 10
        g.DrawString((j + .Nadd1).ToString, f, Brushes.Black, (x1 + segnoS) / 2 - f.Size / 2, y)
        x1 = segnoS
      Next


    End With
    f.Dispose()
    'Aggiunge numeri ambiente
    ScriviNumAmb(g, 20)
    'numeri campata
    ScriviNumStrutt(g)
  End Sub

  ''' <summary>
  ''' Because x2 equals x1 at this point, the first line runs from x=0 to nx(1). x2 is then reused
  ''' as a vertical length, and the same pattern is drawn for the right corner at nx(2), ny(2).
  ''' </summary>
  Protected Overrides Sub DisegnaBordi(ByRef g As Graphics)
    Dim p As Pen
    Dim ir, ig, ib As Integer
    'lato sx el. bordo
    p = DefColPenna(mPonte.cli.Bint(0), ir, ig, ib)
    Dim x1, x2, y1, y2 As Single
    x1 = nx(1)
    y1 = ny(1) - ny(2) + ny(3)
    x2 = nx(1)
    g.DrawLine(p, x1 - x2, y1, x1, y1)
    'diaframma SX
    x2 = ny(1) - ny(2) + ny(3) - ny(4)
    g.DrawLine(p, x1, y1 - x2, x1, y1)

    'lato DX
    p = DefColPenna(mPonte.cli.Bint(1), ir, ig, ib)
    x1 = nx(2)
    y1 = ny(2)
    x2 = nx(4) - nx(2)
    g.DrawLine(p, x1, y1, x1 + x2, y1)
    x2 = ny(2) - ny(4)
    g.DrawLine(p, x1, y1 - x2, x1, y1)

    'scrive lettere
    ScriviAB(g)
  End Sub

  ''' <summary>
  ''' Each side gets an A near its horizontal border and a B at the top edge, in the brush
  ''' DefColBrush returns for that side's Bint.
  ''' </summary>
  Protected Overrides Sub ScriviAB(ByRef g As Graphics)
    Dim xx, yy As Single
    Dim f As New Font("Microsoft sans serif", 10, FontStyle.Bold)
    Dim p As Brush = Brushes.Black
    Dim ir, ig, ib As Integer
    'lato sx el. bordo
    p = DefColBrush(mPonte.cli.Bint(0), ir, ig, ib)
    xx = 0
    yy = ny(1) - ny(2) + ny(3) - f.Size - 5
    g.DrawString("A", f, p, xx, yy)
    xx = nx(1) - f.Size - 5
    yy = y0 - hPix
    g.DrawString("B", f, p, xx, yy)
    'lato DX
    p = DefColBrush(mPonte.cli.Bint(1), ir, ig, ib)
    xx = x0 + wPix - f.Size - 5
    yy = ny(2) - f.Size - 5
    g.DrawString("A", f, p, xx, yy)
    xx = nx(2)
    yy = y0 - hPix
    g.DrawString("B", f, p, xx, yy)
    f.Dispose()
  End Sub

  ''' <summary>
  ''' Label 1 goes at the top-left and label 2 at the right edge, shifted left by half a scale unit.
  ''' Both sit half a unit below the top; each is blue when its Bint is 0 and red otherwise.
  ''' </summary>
  Protected Overrides Sub ScriviNumAmb(ByRef g As Graphics, AltFont As Integer)
    'ambienta semicielo 
    Dim f As New Font("Microsoft sans serif", AltFont, FontStyle.Bold)
    Dim p As Brush = Brushes.Black
    Dim x, y As Single

    'per numerazione dispari cielo a sinistra
    x = x0
    y = y0 - hPix + mScala * 0.5
    If mPonte.cli.Bint(0) = 0 Then
      p = Brushes.Blue
    Else
      p = Brushes.Red
    End If
    g.DrawString("1", f, p, x, y)

    's.dx sempre semicielo
    x = x0 + wPix - mScala * 0.5
    If mPonte.cli.Bint(1) = 0 Then
      p = Brushes.Blue
    Else
      p = Brushes.Red
    End If

    g.DrawString("2", f, p, x, y)
    f.Dispose()
  End Sub

  ''' <summary>
  ''' In the bDef=1 case, nx(i) = x0 + (SpessX(i) - larghEst + LarghGF) * mScala. Example: x0=10,
  ''' SpessX=2, larghEst=1.5, LarghGF=0.5, mScala=20 gives 30. The y values are subtracted from y0
  ''' because screen y grows downward.
  ''' </summary>
  Protected Overrides Sub CalcDim(bDef As Byte)
    ReDim nx(4), ny(4)
    With CType(mPonte, ClsPonteGF)
      If bDef = 1 Then
        'discrete
        For i As Integer = 0 To 4
          nx(i) = x0 + (mPonte.SpessX(i) - .terreno.larghEst + LarghGF) * mScala
        Next

        For i As Integer = 0 To 4
          ny(i) = y0 - (mPonte.SpessY(i) - .terreno.profond + LarghGF) * mScala
        Next
      Else
        ' In the other case, nx(0..2) come from the default indexer of mPonte and nx(4) is the
        ' right edge. ny(0..3) come from SpessEfY plus one pixel, and ny(4) is the top edge.
        For i As Integer = 0 To 2
          nx(i) = x0 + (mPonte(i) - .terreno.larghEst + LarghGF) * mScala
        Next
        'ultimo separatamente
        nx(4) = x0 + wPix

        For i As Integer = 0 To 3
          ny(i) = y0 - (mPonte.SpessEfY(i) - .terreno.profond + LarghGF) * mScala + 1
        Next
        'ultimo separatamente
        ny(4) = y0 - hPix
      End If
    End With

  End Sub

  ''' <summary>
  ''' Returns True when the pixel lies outside the drawn section, checked band by band from the top.
  ''' This needs ny(4) &lt;= ny(3) &lt;= ny(2) &lt;= ny(1) &lt;= y0, because a Select Case range
  ''' whose lower bound is above its upper bound matches nothing.
  ''' </summary>
  Protected Overrides Function VerBordo(x As Single, y As Single) As Boolean
    Dim res As Boolean = False
    Select Case y
      'con terreno
      Case 0 To ny(4)
        res = True
      Case ny(4) To ny(3)
        If x < nx(1) Or x > nx(2) Then
          res = True
        Else
          res = False
        End If
      Case ny(3) To ny(2)
        If x < x0 Or x > nx(2) Then
          res = True
        Else
          res = False
        End If

      Case ny(2) To ny(1)
        ' When nx(0) lies left of x0, this band's left limit is nx(1) instead of x0.
        If nx(0) < x0 Then
          If x < nx(1) Or x > nx(4) Then
            res = True
          Else
            res = False
          End If
        Else
          If x < x0 Or x > nx(4) Then
            res = True
          Else
            res = False
          End If
        End If

      Case ny(1) To y0
        If x < x0 Or x > nx(4) Then
          res = True
        Else
          res = False
        End If

      Case Else
        res = True
    End Select

    Return res


  End Function

  ''' <summary>
  ''' Only hands po to ClsGraf; the geometry is set later by CalcDim.
  ''' </summary>
  Public Sub New(ByRef po As ClsPonte)
    MyBase.New(po)
  End Sub
End Class
