''' <summary>
''' Small shared helpers: text for SQL, month names, input filters, vapour pressure and a least
''' squares fit.
''' </summary>
Public NotInheritable Class ZenvozoUtil

    ''' <summary>
    ''' Replaces the decimal comma with a point, so a number written with the Italian culture can go
    ''' into SQL text and into Val().
    ''' </summary>
    Public Shared Function VirgPunto(ByVal s As String) As String
        If s Is Nothing Then Return ""
        Return s.Replace(",", ".")
    End Function

    ''' <summary>
    ''' Doubles every apostrophe, so the text can sit inside '...' in SQL. Nothing gives "".
    ''' </summary>
    Public Shared Function Apo2(ByVal s As String) As String
        If s Is Nothing Then Return ""
        Return s.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Italian month name, 1 = Gennaio to 12 = Dicembre; any other index gives "".
    ''' </summary>
    Public Shared Function Mese(ByVal i As Integer) As String
        Dim mMesi() As String = {"Gennaio", "Febbraio", "Marzo", "Aprile", "Maggio", "Giugno",
                                 "Luglio", "Agosto", "Settembre", "Ottobre", "Novembre", "Dicembre"}
        If i < 1 Or i > 12 Then Return ""
        Return mMesi(i - 1)
    End Function

    ''' <summary>
    ''' Days of month 1 to 12 in a year of 365 days.
    ''' </summary>
    Public Shared Function GiorniMese(ByVal mese As Integer) As Integer
        Select Case mese
            Case 2
                Return 28
            Case 4, 6, 9, 11
                Return 30
            Case Else
                Return 31
        End Select
    End Function

    ''' <summary>
    ''' Hour of the year of the last hour of day d (24 × day of the year), plus the hour of d.
    ''' 1 January at 00:00 gives 24.
    ''' </summary>
    Public Shared Function DataToOra(ByVal d As Date) As Integer
        Dim gg As Integer = 0
        For m As Integer = 1 To d.Month - 1
            gg += GiorniMese(m)
        Next
        gg += d.Day
        Return 24 * gg + d.Hour
    End Function

    ''' <summary>
    ''' Label of a thermal-bridge category code, as in the list of the new-bridge window.
    ''' </summary>
    Public Shared Function NomeCatPonti(ByVal cat As String) As String
        Select Case cat
            Case "A"
                Return "Nodi a croce"
            Case "B"
                Return "Balconi"
            Case "BW1", "BW2", "Bw"
                Return "Balconi con serramento"
            Case "C"
                Return "Angoli"
            Case "Ca"
                Return "Angoli convessi"
            Case "Cb"
                Return "Angoli concavi"
            Case "GF"
                Return "Controterra"
            Case "IF"
                Return "Solai interpiano"
            Case "IW"
                Return "Parete interna"
            Case "IWa"
                Return "Parete interna/solaio"
            Case "IWb"
                Return "Parete interna/parete esterna"
            Case "NF"
                Return "Solai sotto ambiente non riscaldato"
            Case "P"
                Return "Pilastri"
            Case "PP"
                Return "Piano pilotis"
            Case "R"
                Return "Coperture"
            Case "S"
                Return "Cambiamento di spessore o materiale"
            Case "SF"
                Return "Solai su ambiente non riscaldato"
            Case "SN"
                Return "Elementi non omogenei"
            Case "T"
                Return "Terrazze"
            Case "W"
                Return "Serramenti"
            Case Else
                Return cat
        End Select
    End Function

    ''' <summary>
    ''' KeyPress filter for real numbers: digits, comma, point, minus and control keys pass; any
    ''' other key gives ChrW(0).
    ''' </summary>
    Public Shared Function Reali(ByVal c As Char) As Char
        If Char.IsDigit(c) Or Char.IsControl(c) Or c = ","c Or c = "."c Or c = "-"c Then
            Return c
        End If
        Beep()
        Return ChrW(0)
    End Function

    ''' <summary>
    ''' KeyPress filter for integers: digits and control keys pass; any other key gives ChrW(0).
    ''' </summary>
    Public Shared Function Interi(ByVal c As Char) As Char
        If Char.IsDigit(c) Or Char.IsControl(c) Then
            Return c
        End If
        Beep()
        Return ChrW(0)
    End Function

    ''' <summary>
    ''' Length of the vector (x, y).
    ''' </summary>
    Public Shared Function Modulo(ByVal x As Double, ByVal y As Double) As Double
        Return Math.Sqrt(x * x + y * y)
    End Function

    Public Shared Function ValoreMassimo(ByVal v() As Double) As Double
        Dim vMax As Double = v(0)
        For i As Integer = 1 To UBound(v)
            If v(i) > vMax Then vMax = v(i)
        Next
        Return vMax
    End Function

    Public Shared Function ValoreMinimo(ByVal v() As Double) As Double
        Dim vMin As Double = v(0)
        For i As Integer = 1 To UBound(v)
            If v(i) < vMin Then vMin = v(i)
        Next
        Return vMin
    End Function

    ''' <summary>
    ''' Saturation vapour pressure [Pa] at T [°C], EN ISO 13788: over water above 0 °C, over ice at
    ''' 0 °C and below. b = 0 is that form; any other b uses the formula over water at every
    ''' temperature.
    ''' </summary>
    Public Shared Function PressSat(ByVal T As Double, ByVal b As Integer) As Double
        If T > 0 Or b <> 0 Then
            Return 610.5 * Math.Exp(17.269 * T / (237.3 + T))
        Else
            Return 610.5 * Math.Exp(21.875 * T / (265.5 + T))
        End If
    End Function

    ''' <summary>
    ''' Temperature [°C] at which p [Pa] is the saturation pressure (inverse of PressSat with b = 0).
    ''' </summary>
    Public Shared Function InvPressSat(ByVal p As Double) As Double
        Dim x As Double = Math.Log(p / 610.5)
        If p >= 610.5 Then
            Return 237.3 * x / (17.269 - x)
        Else
            Return 265.5 * x / (21.875 - x)
        End If
    End Function

    ''' <summary>
    ''' Multiple linear least squares Y ≈ Z·be with 1-based arrays: rows 1..UBound(Y), columns
    ''' 1..UBound(Z, 2); row and column 0 are left out. The normal equations are solved by Gauss
    ''' elimination with partial pivoting; be is returned with indexes 1..k.
    ''' </summary>
    Public Shared Sub Regr(ByVal Y() As Double, ByVal Z(,) As Double, ByRef be() As Double)
        Dim n As Integer = UBound(Y)
        Dim k As Integer = UBound(Z, 2)
        Dim A(k, k + 1) As Double
        For i As Integer = 1 To k
            For j As Integer = 1 To k
                For r As Integer = 1 To n
                    A(i, j) += Z(r, i) * Z(r, j)
                Next
            Next
            For r As Integer = 1 To n
                A(i, k + 1) += Z(r, i) * Y(r)
            Next
        Next
        For c As Integer = 1 To k
            Dim piv As Integer = c
            For r As Integer = c + 1 To k
                If Math.Abs(A(r, c)) > Math.Abs(A(piv, c)) Then piv = r
            Next
            If piv <> c Then
                For j As Integer = 1 To k + 1
                    Dim t As Double = A(c, j)
                    A(c, j) = A(piv, j)
                    A(piv, j) = t
                Next
            End If
            For r As Integer = c + 1 To k
                Dim f As Double = A(r, c) / A(c, c)
                For j As Integer = c To k + 1
                    A(r, j) -= f * A(c, j)
                Next
            Next
        Next
        ReDim be(k)
        For i As Integer = k To 1 Step -1
            Dim s As Double = A(i, k + 1)
            For j As Integer = i + 1 To k
                s -= A(i, j) * be(j)
            Next
            be(i) = s / A(i, i)
        Next
    End Sub

End Class
