' Holds a shading device's type, its permeability class and its extra resistance deltaR, and
' stores them in a finOsc table keyed by ID over OleDb or SQLite. DeltaR is either an explicit
' value set by the caller or, when none is set, a lookup in a table indexed by TipoTapp and Perm.
' Changing either of those through its property clears the explicit value, so the lookup applies
' again. On SQLite, a missing table is created and an IDfin key column is renamed to ID. Loads
' retry with IDfin as the key column.
Imports System.Data.SQLite
Imports System.Data.OleDb
Imports System.Data

Public Class ClsOscur

    ''' <summary>
    ''' 0 means no explicit value and DeltaR falls back to the table; only values above 0 take
    ''' precedence.
    ''' </summary>
    Private mDeltaR As Double
    Private mTipoTapp As Byte
    ''' <summary>
    ''' Only 1, 2 and 3 give a table value, selecting column Perm - 1.
    ''' </summary>
    Private mPerm As Byte

    ''' <summary>
    ''' Saves DeltaR through the property, so with no explicit value the looked-up value is stored,
    ''' and Apri later reads it back as an explicit value.
    ''' </summary>
    Public Sub Salva(ByVal cnn As OleDbConnection, ByVal ID As Integer)
        With New OleDbCommand("", cnn)
            .CommandText = "INSERT INTO finOsc (ID, tipoTapp, perm, deltaR) VALUES (@ID, @tipoTapp, @perm, @deltaR)"
            With .Parameters
                .AddWithValue("@ID", ID)
                .AddWithValue("@tipoTapp", TipoTapp)
                .AddWithValue("@perm", Perm)
                .AddWithValue("@deltaR", DeltaR)
            End With
            .ExecuteNonQuery()
        End With
    End Sub

    Public Sub Salva(ByVal cnn As SQLiteConnection, ByVal ID As Integer)
        Dim exeCom As SQLiteCommand
        Dim newCom As New SQLiteCommand("", cnn)
        With newCom
            ' ToString follows the current culture, whose decimal separator can be a comma, and
            ' SQL would read that as a value separator, so the text goes through
            ' ZenvozoUtil.VirgPunto first. DeltaR here is the property, so with no override set
            ' the table value is saved.
            .CommandText = String.Format("INSERT INTO finOsc (ID, tipoTapp, perm, deltaR) VALUES ({0},{1},{2},{3})",
                                         ID, TipoTapp, Perm, ZenvozoUtil.VirgPunto(DeltaR.ToString()))
        End With
        exeCom = newCom
        Try
            exeCom.ExecuteNonQuery()
        Catch ex As Exception
            ' A missing table is created and the same command text reruns. Other errors lead to
            ' the IDfin rename and a rerun, and the original error is rethrown if that fails.
            If ex.Message Like "*no such table*" Then
                CreaTab(cnn) : exeCom.ExecuteNonQuery()
            Else
                Try
                    With New SQLiteCommand("ALTER TABLE finOsc RENAME COLUMN IDfin TO ID", cnn)
                        .ExecuteNonQuery()
                    End With
                    exeCom.ExecuteNonQuery()
                Catch
                    Throw ex
                End Try
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Assigns the fields directly, not through the setters, so the loaded deltaR is kept instead
    ''' of being cleared by the TipoTapp and Perm setters. A missing column or DBNull throws.
    ''' </summary>
    Public Sub Apri(ByVal DR As IDataReader)
        mTipoTapp = DR.Item("tipotapp")
        mPerm = DR.Item("perm")
        mDeltaR = DR.Item("deltaR")
    End Sub

    ''' <summary>
    ''' Tries ID as the key column first, then IDfin; a second failure propagates. No matching row
    ''' leaves the object unchanged.
    ''' </summary>
    Public Sub Apri(ByVal cnn As OleDbConnection, ByVal ID As Integer)
        With New OleDbCommand(String.Format("SELECT * FROM finOsc WHERE ID={0}", ID), cnn)
            Dim DR As OleDbDataReader
            Try
                DR = .ExecuteReader()
            Catch
                .CommandText = .CommandText.Replace("ID", "IDfin")
                DR = .ExecuteReader()
            End Try
            If DR.HasRows Then
                DR.Read()
                Apri(DR)
            End If
            DR.Close()
        End With
    End Sub

    ''' <summary>
    ''' If both queries fail, the method returns without error and the object keeps its current
    ''' values.
    ''' </summary>
    Public Sub Apri(ByVal cnn As SQLiteConnection, ByVal ID As Integer)
        With New SQLiteCommand
            Dim DR As SQLiteDataReader, sql As String = String.Format("SELECT * FROM finOsc WHERE ID={0}", ID)
            .Connection = cnn
            .CommandText = sql
            Try
                DR = .ExecuteReader()
            Catch
                Try
                    .CommandText = sql.Replace("ID", "IDfin")
                    DR = .ExecuteReader()
                Catch
                    Exit Sub
                End Try
            End Try

            If DR.HasRows Then
                DR.Read()
                Apri(DR)
            End If
            DR.Close()
        End With
    End Sub

    ''' <summary>
    ''' A missing table is created, so there is nothing to delete. Other errors trigger the IDfin
    ''' rename and one retry, whose failure is ignored.
    ''' </summary>
    Public Sub Elimina(ByVal cnn As SQLiteConnection, ByVal ID As Integer)
        Dim exe As New SQLiteCommand(String.Format("DELETE FROM finOsc WHERE ID={0}", ID), cnn)
        Try
            exe.ExecuteNonQuery()
        Catch ex As Exception
            If ex.Message Like "*no such table*" Then
                CreaTab(cnn)
            Else
                Try
                    With New SQLiteCommand("ALTER TABLE finOsc RENAME COLUMN IDfin TO ID", cnn)
                        .ExecuteNonQuery()
                    End With
                    exe.ExecuteNonQuery()
                Catch
                End Try
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fails if finOsc already exists, so in this class it runs only after a no such table error.
    ''' </summary>
    Public Sub CreaTab(ByVal cnn As SQLiteConnection)
        Dim sql As String = "CREATE TABLE finOsc (
        ID INT DEFAULT 0,
        tipoTapp TINYINT DEFAULT 0,
        perm TINYINT DEFAULT 0,
        deltaR DOUBLE DEFAULT 0)"
        With New SQLiteCommand(sql, cnn)
            .ExecuteNonQuery()
        End With
    End Sub

    Public Function Clone() As ClsOscur
        ' Copies the backing fields, bypassing the setters that would clear mDeltaR, so an
        ' explicit value survives the copy.
        Return New ClsOscur With {.mTipoTapp = Me.mTipoTapp, .mPerm = Me.mPerm, .mDeltaR = Me.mDeltaR}
    End Function

    Public Property Perm As Byte
        Get
            Return mPerm
        End Get
        Set(ByVal Value As Byte)
            ' Assigning the same value returns early so an explicit DeltaR is not lost; a real
            ' change resets it to 0 so the lookup follows the new Perm.
            If mPerm = Value Then Exit Property
            mPerm = Value
            DeltaR = 0S
        End Set
    End Property

    ''' <summary>Con il valore 1 si indica una tapparella esterna flessibile o una persiana;
    ''' con 2 la tapparella esterna rigida o una veneziana; con 3 il cassonetto con la parte
    ''' aerata immediatamente sotto il soffitto; con 4 il cassonetto senza aereazione o con
    ''' aerazione remotizzata nella muratura; la tapparella interna o oscurante interna
    ''' mediante un valore pari a 0. Questi parametri servono al calcolo dell&apos;aereazione
    ''' mediante i valori di <see cref="DeltaR">deltaR</see>.</summary>
    Property TipoTapp As Byte
        Get
            Return mTipoTapp
        End Get
        Set(Value As Byte)
            If mTipoTapp = Value Then Exit Property
            mTipoTapp = Value
            ' Same reset rule as Perm: a new device type discards any explicit DeltaR.
            DeltaR = 0S
        End Set
    End Property

    Property DeltaR As Double
        Get
            ' Example: TipoTapp 2 and Perm 3 with no explicit value give m1(2, 2) = 0.22. TipoTapp
            ' 0 selects the all-zero first row.
            If mDeltaR > 0 Then Return mDeltaR
            Dim m1(,) As Double = {{0, 0, 0}, {0.09, 0.12, 0.15}, {0.12, 0.16, 0.22}, {0.13, 0.19, 0.26}, {0.14, 0.22, 0.3}}
            ' TipoTapp is a Byte, so only the upper bound of 5 rows limits it. TipoTapp above 4,
            ' or Perm of 0 or above 3, gives 0.
            If TipoTapp >= 0 AndAlso TipoTapp < m1.GetLength(0) AndAlso Perm >= 1 AndAlso Perm <= 3 Then
                Return m1(TipoTapp, Perm - 1)
            Else
                Return 0
            End If
        End Get
        Set(Value As Double)
            mDeltaR = Value
        End Set
    End Property

End Class
