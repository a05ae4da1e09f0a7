' Keeps one finTelai record (material index, sub-type, data-kind code, thickness, an area with
' four companion areas, and a U value) and saves, loads and deletes it through OleDb or SQLite.
' The SQLite paths repair older tables as they go: they create the table, rename IDfin to ID or
' add missing columns, then retry the failed statement. U is either assigned directly or, while
' BcalcU is True, recomputed on its next read by CalcU. CalcU uses fixed lookup values or
' quadratics whose coefficients CalcBeta fits in the constructor. The GetArea and SetUcalc events
' let the owner react when Area is read or when U's source changes.
Imports System.Data.OleDb, System.IO, System.Data.SQLite
Public Class ClsTelaio
    ''' <summary>
    ''' Raised at the start of every Area read; handlers run synchronously, so a handler that
    ''' assigns Area changes the value that read returns.
    ''' </summary>
    Public Event GetArea()
    ''' <summary>
    ''' Raised by the U setter only when the value actually changes, and by every BcalcU assignment.
    ''' </summary>
    Public Event SetUcalc()
    Public Property Descr As String = ""
    Dim mArea As Double
    Dim mAfi As Double
    Dim mAfe As Double
    Dim mAfdi As Double
    Dim mAfde As Double
    Dim mU As Double
    ''' <summary>
    ''' Added into the resistance sum in CalcUmet, scaled by an area ratio; assigned only in the
    ''' constructor.
    ''' </summary>
    Dim mRsi As Double
    Dim mRse As Double

    ''' <summary>
    ''' Row 1 holds the quadratic coefficients for IndMat 4, row 2 those for IndMat 5 and row 3
    ''' those used by CalcUmet, each as constant, linear and squared term; row 0 is never filled.
    ''' </summary>
    Dim be(3, 2) As Double 'valori del coefficiente Beta
    Dim mIndMat As Byte 'indice materiale: 
    '                  1 - vetro semplice
    '                  2 - legno
    '                  3 - alluminio rotto
    '                  4 - pvc camera aria << 15mm
    '                  5 - pvc camera aria >= 15mm
    '                  6 - metallo semplice
    '                  7 - metallo rotto
    'NB: gli indici sono uguali a quelli del modulo di calcolo (3.0)
    Dim mTipoMat As Byte
    Dim mSpess As Double 'spessore della lastra [mm]
    ''' <summary>
    ''' The value 2 sends CalcU to its first branch; any other value uses the IndMat/TipoMat table.
    ''' </summary>
    Dim mTipoDato As Byte

    ''' <summary>
    ''' True means mU is stale and the next U read must call CalcU.
    ''' </summary>
    Dim _bCalcU As Boolean = False

    ''' <summary>
    ''' Writes all fields as one new row through OleDb; it neither creates nor alters the table, so
    ''' every listed column must already exist.
    ''' </summary>
    Public Sub Salva(cnn As OleDbConnection, ID As Integer)
        Dim Cm As OleDbCommand
        Cm = New OleDbCommand("", cnn)
        Cm.CommandText = "INSERT INTO finTelai (ID, descr, mat, spess, AprE, AprI, AsvE, AsvI, Af, Uf, tipoMat, tipoDato)" &
           "VALUES (@ID, @descr, @mat, @spess, @AprE, @AprI, @AsvE, @AsvI, @Af, @Uf, @tipoMat, @tipoDato)"
        ' OleDb binds parameters by position, not by name, so these calls must stay in the same
        ' order as the VALUES list. Reading Area raises GetArea and reading U may run CalcU, so Af
        ' and Uf are saved after those side effects.
        With Cm.Parameters
            .AddWithValue("@ID", ID)
            .AddWithValue("@descr", If(Me.Descr, ""))
            .AddWithValue("@mat", Me.IndMat)
            .AddWithValue("@spess", Me.Spess)
            .AddWithValue("@AprE", Me.Afe)
            .AddWithValue("@AprI", Me.Afi)
            .AddWithValue("@AsvE", Me.Afde)
            .AddWithValue("@AsvI", Me.Afdi)
            .AddWithValue("@Af", Me.Area)
            .AddWithValue("@Uf", Me.U)
            .AddWithValue("@tipoMat", Me.TipoMat)
            .AddWithValue("@tipoDato", Me.TipoDato)
        End With
        Cm.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Inserts a row holding only ID, then fills the columns with separate UPDATEs, so each
    ''' optional column can be added to an older table on failure without losing the others.
    ''' </summary>
    Public Sub Salva(cnn As SQLiteConnection, ID As Integer)
        Dim Cm As New SQLiteCommand(String.Format("INSERT INTO finTelai (ID) VALUES ({0})", ID), cnn)
        Try
            Cm.ExecuteNonQuery()
        Catch ex As Exception
            ' A missing table is created with all columns and the insert is retried. Any other
            ' failure is taken to be the older IDfin column name, which is renamed before the
            ' retry, so a second error here propagates.
            If ex.Message Like "*no such table*" Then
                CreaTab(cnn) : Cm.ExecuteNonQuery()
            Else
                Call New SQLiteCommand("ALTER TABLE finTelai RENAME COLUMN IDfin TO ID", cnn).ExecuteNonQuery()
                Cm.ExecuteNonQuery()
            End If
        End Try
        Try
            Cm.CommandText = String.Format("UPDATE finTelai SET descr='{0}' WHERE ID={1}", Apo2(Me.Descr), ID)
            Cm.ExecuteNonQuery()
        Catch
            Cm.CommandText = "ALTER TABLE finTelai ADD descr TEXT" : Cm.ExecuteNonQuery()
            'e rimetto il vecchio statement per fare subito l'istruzione!!
            Cm.CommandText = String.Format("UPDATE finTelai SET descr='{0}' WHERE ID={1}", Apo2(Me.Descr), ID)
            Cm.ExecuteNonQuery()
        End Try
        ' No fallback here: mat, spess and the area and U columns must exist, and a failure throws
        ' after the row with ID and descr has already been written.
        Cm.CommandText = String.Format("UPDATE finTelai SET mat={0}, spess={1}, AprE={2}, AprI={3}, AsvE={4}, AsvI={5}, Af={6}, Uf={7} WHERE ID={8}",
        Me.IndMat, VirgPunto(Me.Spess.ToString), VirgPunto(Me.Afe.ToString), VirgPunto(Me.Afi.ToString), VirgPunto(Me.Afde.ToString), VirgPunto(Me.Afdi.ToString),
        VirgPunto(Me.Area.ToString), VirgPunto(Me.U.ToString), ID)
        Cm.ExecuteNonQuery()

        Try   'come sopra
            Cm.CommandText = String.Format("UPDATE finTelai SET tipoMat={0} WHERE ID={1}", Me.TipoMat, ID)
            Cm.ExecuteNonQuery()
        Catch
            ' After the column is added, every row is set to 0 before this row gets its own value,
            ' so rows saved earlier read back as 0.
            Cm.CommandText = "ALTER TABLE finTelai ADD tipoMat TINYINT DEFAULT 0" : Cm.ExecuteNonQuery()
            Cm.CommandText = "UPDATE finTelai SET tipoMat=0" : Cm.ExecuteNonQuery()
            Cm.CommandText = String.Format("UPDATE finTelai SET tipoMat={0} WHERE ID={1}", Me.TipoMat, ID)
            Cm.ExecuteNonQuery()
        End Try
        Try
            Cm.CommandText = String.Format("UPDATE finTelai SET tipoDato={0} WHERE ID={1}", Me.TipoDato, ID)
            Cm.ExecuteNonQuery()
        Catch
            Cm.CommandText = "ALTER TABLE finTelai ADD tipoDato TINYINT DEFAULT 0" : Cm.ExecuteNonQuery()
            Cm.CommandText = "UPDATE finTelai SET tipoDato=0" : Cm.ExecuteNonQuery()
            Cm.CommandText = String.Format("UPDATE finTelai SET tipoDato={0} WHERE ID={1}", Me.TipoDato, ID)
            Cm.ExecuteNonQuery()
        End Try

    End Sub

    ''' <summary>
    ''' Copies one row straight into the fields, bypassing the setters: Area does not fill in the
    ''' companion areas, SetUcalc is not raised and BcalcU keeps its current value.
    ''' </summary>
    Public Sub Apri(DR As IDataReader)
        ' descr, tipoMat and tipoDato may be absent in older tables, and a failed read leaves the
        ' field unchanged. A missing mat, spess, Af, AprE, AprI, AsvE, AsvI or Uf column throws.
        Try
            Me.Descr = DR("descr").ToString
        Catch
        End Try
        mIndMat = DR("mat")
        Try
            mTipoMat = DR("tipoMat")
        Catch
        End Try
        Try
            mTipoDato = DR("tipoDato")
        Catch
        End Try

        mSpess = DR("spess")
        mArea = DR("Af")
        mAfe = DR("AprE")
        mAfi = DR("AprI")
        mAfde = DR("AsvE")
        mAfdi = DR("AsvI")
        mU = DR("Uf")
    End Sub
    ''' <summary>
    ''' Loads the row with this ID; if no row matches, the object is left unchanged.
    ''' </summary>
    Public Sub Apri(cnn As OleDbConnection, ID As Integer)
        Dim Sql As String
        Dim Cm As OleDbCommand
        Dim DR As OleDbDataReader
        Sql = String.Format("SELECT * FROM finTelai WHERE ID={0}", ID)
        Cm = New OleDbCommand(Sql, cnn)
        Try
            DR = Cm.ExecuteReader
        Catch
            ' Falls back to a table whose key column is still named IDfin; for ID 5 the
            ' case-sensitive Replace yields "...WHERE IDfin=5".
            Cm.CommandText = Cm.CommandText.Replace("ID", "IDfin")
            DR = Cm.ExecuteReader
        End Try

        If DR.HasRows Then
            DR.Read()
            Me.Apri(DR)
            DR.Close()
        End If
    End Sub
    Public Sub Apri(cnn As SQLiteConnection, ID As Integer)
        Dim Sql As String
        Dim Cm As New SQLiteCommand
        Dim DR As SQLiteDataReader
        Sql = String.Format("SELECT * FROM finTelai WHERE ID={0}", ID)
        Cm.Connection = cnn
        Cm.CommandText = Sql
        Try
            DR = Cm.ExecuteReader
        Catch
            Cm.CommandText = Sql.Replace("ID", "IDfin")
            DR = Cm.ExecuteReader
        End Try

        If DR.HasRows Then
            DR.Read()
            Me.Apri(DR)
            DR.Close()
        End If
    End Sub
    ''' <summary>
    ''' If the table is missing, it is created and nothing is deleted. Any other error tries the
    ''' IDfin-to-ID rename and a second delete, and failures there are swallowed.
    ''' </summary>
    Public Sub Elimina(cnn As SQLiteConnection, ID As Integer)
        Dim Sql As String
        Dim Cm As SQLiteCommand
        Sql = String.Format("DELETE FROM finTelai WHERE ID={0}", ID)
        Cm = New SQLiteCommand(Sql, cnn)
        Try
            Cm.ExecuteNonQuery()
        Catch ex As Exception
            If ex.Message Like "*no such table*" Then
                CreaTab(cnn)
            Else
                Try
                    Call New SQLiteCommand("ALTER TABLE finTelai RENAME COLUMN IDfin TO ID", cnn).ExecuteNonQuery()
                    Cm.ExecuteNonQuery()
                Catch
                End Try
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Creates finTelai with every column Salva writes, so a table made here needs none of the
    ''' ALTER fallbacks; it fails if the table already exists.
    ''' </summary>
    Public Sub CreaTab(cnn As SQLiteConnection)
        Dim ssql As String
        Dim cm As SQLiteCommand
        ssql = "CREATE TABLE finTelai (
        ID INT DEFAULT 0,
        mat INT DEFAULT 0,
        spess DOUBLE DEFAULT 0,
        AprE DOUBLE DEFAULT 0,
        AprI DOUBLE DEFAULT 0,
        AsvE DOUBLE DEFAULT 0,
        AsvI DOUBLE DEFAULT 0,
        Af DOUBLE DEFAULT 0,
        Uf DOUBLE DEFAULT 0,
        descr VARCHAR(255),
        tipoMat TINYINT DEFAULT 0,
        tipoDato TINYINT DEFAULT 0)"
        cm = New SQLiteCommand(ssql, cnn)
        cm.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Copies the stored fields directly, so no events fire and Area does not fill in the
    ''' companions. The clone's constructor rebuilds be, mRsi and mRse, and its BcalcU starts False,
    ''' so a pending recompute is not carried over.
    ''' </summary>
    Public Function Clone() As ClsTelaio
        Clone = New ClsTelaio
        With Clone
            .Descr = Me.Descr
            .mIndMat = Me.mIndMat
            .mTipoMat = Me.mTipoMat
            .mTipoDato = Me.mTipoDato
            .mSpess = Me.mSpess

            .mArea = Me.mArea

            .mAfe = Me.mAfe
            .mAfi = Me.mAfi
            .mAfde = Me.mAfde
            .mAfdi = Me.mAfdi
            .mU = Me.mU
        End With
    End Function
    Public Property TipoMat As Byte
        Get
            Return mTipoMat
        End Get
        Set(value As Byte)
            mTipoMat = value
        End Set
    End Property
    ''' <summary>
    ''' A read while BcalcU is True computes U once through CalcU, caches it and clears the flag. An
    ''' assignment clears the flag and raises SetUcalc only when the value differs, so assigning the
    ''' current value leaves a pending recompute in place.
    ''' </summary>
    Public Property U As Double
        Get
            If _bCalcU Then
                mU = CalcU()
                _bCalcU = False
            End If
            Return mU
        End Get
        Set(value As Double)
            If mU <> value Then
                mU = value
                _bCalcU = False
                RaiseEvent SetUcalc()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Every assignment raises SetUcalc, even when the value is unchanged.
    ''' </summary>
    Property BcalcU As Boolean
        Get
            Return _bCalcU
        End Get
        Set(value As Boolean)
            _bCalcU = value
            RaiseEvent SetUcalc()
        End Set
    End Property
    ''' <summary>
    ''' With TipoDato 2, U is chosen by IndMat alone, with CalcUleg used for 4 and 5 and CalcUmet
    ''' for 6 and 7; otherwise it comes from the IndMat/TipoMat table. For example TipoDato 0,
    ''' IndMat 5, TipoMat 3 gives 1.6. Any combination without a matching Case, such as IndMat 0 or
    ''' TipoMat 0, reaches the final Return 0.
    ''' </summary>
    Public Function CalcU() As Double
        If Me.TipoDato = 2 Then
            'è stato imputato il valore di Uw
            Select Case Me.IndMat
                Case 1 'VETRO SEMPLICE
                    Return 2.8
                Case 2 'LEGNO
                    Return 2.2
                Case 3 'alluminio rotto
                    Return 2
                Case 4, 5 'PVC
                    Return Me.CalcUleg
                Case 6
                    ' The thickness is forced to 0, so Rtot in CalcUmet reduces to be(3,0); the
                    ' zero stays in Spess and is saved later.
                    Me.Spess = 0
                    Return Me.CalcUmet
                Case 7
                    Return Me.CalcUmet
            End Select

        Else
            Select Case IndMat
                Case 1 'VETRO SEMPLICE
                    Return 2.8
                Case 2, 3 'LEGNO, alluminio rotto
                    Select Case TipoMat
                        Case 1
                            Return 2.2
                        Case 2
                            Return 2
                        Case 3
                            Return 1.2
                        Case 4
                            Return 1
                    End Select
                Case 4 'PVC camera aria < 15mm
                    Select Case TipoMat
                        Case 1
                            Return 2.2
                        Case 2
                            Return 2
                        Case 3
                            Return 1.9
                        Case 4
                            Return 1.6
                    End Select

                Case 5 'PVC camera aria >= 15mm
                    Select Case TipoMat
                        Case 1
                            Return 2
                        Case 2
                            Return 1.8
                        Case 3
                            Return 1.6
                        Case 4
                            Return 1.3
                    End Select
                Case 6
                    Return 7
                Case 7
                    Select Case TipoMat
                        Case 1
                            Return 2.8
                        Case 2
                            Return 2.5
                        Case 3
                            Return 2.2
                        Case 4
                            Return 1.6
                        Case 5
                            Return 1.1
                    End Select
            End Select
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Returns 1 / (RsiR + Rtot + RseR), where Rtot is the row-3 quadratic at Spess. For example
    ''' Afi = 2 and Afdi = 1 give RsiR = 0.13 × 2 / 1 = 0.26; a zero Afdi or Afde skips the ratio
    ''' and uses mRsi or mRse unchanged.
    ''' </summary>
    Private Function CalcUmet() As Double
        Dim Rtot As Double
        Dim RsiR As Double, RseR As Double
        Rtot = Me.be(3, 0) + be(3, 1) * Spess + be(3, 2) * Spess * Spess
        If Me.Afdi = 0 Then
            RsiR = mRsi
        Else
            RsiR = mRsi * Me.Afi / Me.Afdi
        End If
        If Me.Afde = 0 Then
            RseR = mRse
        Else
            RseR = Me.mRse * Me.Afe / Me.Afde
        End If

        Return 1 / (RsiR + Rtot + RseR)
    End Function
    ''' <summary>
    ''' Evaluates the row-1 quadratic at Spess for IndMat 4 and the row-2 quadratic otherwise; CalcU
    ''' calls it only for 4 and 5.
    ''' </summary>
    Private Function CalcUleg() As Double
        If IndMat = 4 Then
            Return be(1, 0) + Me.be(1, 1) * Me.Spess + be(1, 2) * Me.Spess * Me.Spess
        Else
            Return be(2, 0) + Me.be(2, 1) * Me.Spess + be(2, 2) * Me.Spess * Me.Spess
        End If

    End Function
    Public Property IndMat As Byte
        Get
            Return mIndMat
        End Get
        Set(value As Byte)
            mIndMat = value
        End Set
    End Property
    Public Property Spess As Double
        Get
            Return mSpess
        End Get
        Set(value As Double)
            mSpess = value
        End Set
    End Property
    ''' <summary>
    ''' Setting Area also copies the value into each of Afe, Afi, Afde and Afdi that is still 0.
    ''' With Afe 0 and Afi 1.2, Area = 1.5 sets Afe to 1.5 and leaves Afi at 1.2, and later Area
    ''' changes leave both alone.
    ''' </summary>
    Public Property Area As Double
        Get
            RaiseEvent GetArea()
            Return mArea
        End Get
        Set(value As Double)
            mArea = value
            If Me.Afe = 0 Then
                Afe = value
            End If
            If Me.Afi = 0 Then
                Afi = value
            End If
            If Me.Afde = 0 Then
                Afde = value
            End If
            If Me.Afdi = 0 Then
                Afdi = value
            End If
        End Set
    End Property

    Public Property Afe As Double
        Get
            Return mAfe
        End Get
        Set(value As Double)
            mAfe = value
        End Set
    End Property
    Public Property Afi As Double
        Get
            Return mAfi
        End Get
        Set(value As Double)
            mAfi = value
        End Set
    End Property
    Public Property Afde As Double
        Get
            Return mAfde
        End Get
        Set(value As Double)
            mAfde = value
        End Set
    End Property
    Public Property Afdi As Double
        Get
            Return mAfdi
        End Get
        Set(value As Double)
            mAfdi = value
        End Set

    End Property
    Public Property TipoDato As Byte
        Get
            Return mTipoDato
        End Get
        Set(value As Byte)
            mTipoDato = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the two values used by CalcUmet and fills be before any U calculation can run.
    ''' </summary>
    Public Sub New()
        mRsi = 0.13 : mRse = 0.04
        CalcBeta()
    End Sub
    ''' <summary>
    ''' Each Z row is 1, x, x² for one sample, and after each Regr call be5(1) to be5(3) are copied
    ''' into be(k,0) to be(k,2). The arrays start at index 1, so index 0 and Z column 0 stay unused.
    ''' </summary>
    Private Sub CalcBeta()
        Dim be5(3) As Double
        Dim NumDati As Integer = 15
        Dim X(NumDati) As Double
        Dim Y(NumDati) As Double
        Dim Y5(NumDati) As Double
        Dim Z(NumDati, 3) As Double
        X(1) = 0.03 : X(2) = 0.04 : X(3) = 0.05 : X(4) = 0.06 : X(5) = 0.07 : X(6) = 0.08 : X(7) = 0.09
        X(8) = 0.1 : X(9) = 0.11 : X(10) = 0.12 : X(11) = 0.13 : X(12) = 0.14 : X(13) = 0.15 : X(14) = 0.16 : X(15) = 0.17
        Y(1) = 2.32 : Y(2) = 2.159 : Y(3) = 2.021 : Y(4) = 1.894 : Y(5) = 1.777 : Y(6) = 1.667 : Y(7) = 1.568
        Y(8) = 1.475 : Y(9) = 1.39 : Y(10) = 1.309 : Y(11) = 1.234 : Y(12) = 1.166 : Y(13) = 1.103 : Y(14) = 1.045 : Y(15) = 1
        Y5(1) = 2.708 : Y5(2) = 2.531 : Y5(3) = 2.375 : Y5(4) = 2.23 : Y5(5) = 2.095 : Y5(6) = 1.97 : Y5(7) = 1.853
        Y5(8) = 1.746 : Y5(9) = 1.646 : Y5(10) = 1.551 : Y5(11) = 1.464 : Y5(12) = 1.384 : Y5(13) = 1.314 : Y5(14) = 1.247 : Y5(15) = 1.2
        For i = 1 To NumDati
            Z(i, 1) = 1
            Z(i, 2) = X(i)
            Z(i, 3) = X(i) * X(i)
        Next
        ' Y5 feeds row 1 (IndMat 4) and Y feeds row 2 (IndMat 5); both fits share the same 15 x
        ' values.
        Regr(Y5, Z, be5)
        For Q = 0 To 2 : Me.be(1, Q) = be5(Q + 1) : Next
        Regr(Y, Z, be5)
        For Q = 0 To 2 : Me.be(2, Q) = be5(Q + 1) : Next
        Dim NumDati2 As Integer = 10
        ' ReDim without Preserve discards the first data set and resizes to 10 samples; be5 is
        ' reused and read again after the next Regr call.
        ReDim X(NumDati2), Y(NumDati2)
        ReDim Z(NumDati2, 3)

        X(1) = 0 : X(2) = 0.004 : X(3) = 0.008 : X(4) = 0.012 : X(5) = 0.016 : X(6) = 0.02 : X(7) = 0.024 : X(8) = 0.028
        X(9) = 0.032 : X(10) = 0.036
        Y(1) = 0 : Y(2) = 0.06 : Y(3) = 0.106 : Y(4) = 0.142 : Y(5) = 0.169 : Y(6) = 0.191 : Y(7) = 0.208 : Y(8) = 0.219
        Y(9) = 0.227 : Y(10) = 0.231
        For i = 1 To NumDati2
            Z(i, 1) = 1
            Z(i, 2) = X(i)
            Z(i, 3) = X(i) * X(i)
        Next
        Regr(Y, Z, be5)
        For i = 0 To 2
            Me.be(3, i) = be5(i + 1)
        Next
    End Sub

End Class
