' Holds the data for a gas-filled gap layer: a gas number, a thickness and an R value. It stores
' this data in a finInterc table, keyed by ID plus nr, over either OleDb or SQLite. Lambda, Rho,
' Mu, C and Descr use IDgas as a 1-based index into a fixed table of gas constants, so IDgas must
' be set, directly or through Apri, before they are read. On SQLite, Salva and Elimina handle a
' missing table by creating it. They handle other errors by renaming an IDfin column to ID. Both
' Apri versions retry the query with IDfin as the key column.
Imports System.Data
Imports System.Data.SQLite
Imports System.Data.OleDb

Public Class ClsIntercGas

    ''' <summary>
    ''' Descr returns this text only while IDgas is 0; for any other gas it builds the description
    ''' from the gas table.
    ''' </summary>
    Private mDescr As String
    ''' <summary>
    ''' Thickness and R are kept and saved as given; nothing in this class computes them from the
    ''' gas constants.
    ''' </summary>
    Private mSpess As Double
    Private mR As Double

    ''' <summary>
    ''' 1-based position in gasArray: 1 aria, 2 argon, 3 SF6, 4 kripton. The default 0 has no table
    ''' entry.
    ''' </summary>
    Private mIDgas As Integer

    ''' <summary>
    ''' One row of fixed gas constants; the fields are read-only, so entries cannot change once
    ''' gasArray is built.
    ''' </summary>
    Private Structure Gas
        Public ReadOnly Lambda As Double
        Public ReadOnly Rho As Double
        Public ReadOnly Mu As Double
        Public ReadOnly C As Double
        Public ReadOnly enGas As String
        Public Sub New(lambda As Double, rho As Double, mu As Double, c As Double, enGas As String)
            Me.Lambda = lambda
            Me.Rho = rho
            Me.Mu = mu
            Me.C = c
            Me.enGas = enGas
        End Sub
    End Structure

    ''' <summary>
    ''' Order matters: IDgas selects entry IDgas - 1, so IDgas 3 gives SF6 with Lambda 0.01275. Any
    ''' IDgas outside 1..4 makes Lambda, Rho, Mu and C throw IndexOutOfRangeException.
    ''' </summary>
    ReadOnly gasArray() As Gas = New Gas() {
        New Gas(0.02496, 1.232, 1.761E-05, 1008, "aria"),
        New Gas(0.01684, 1.699, 2.164E-05, 519, "argon"),
        New Gas(0.01275, 6.36, 1.459E-05, 614, "SF6"),
        New Gas(0.009, 3.56, 2.4E-05, 245, "kripton")
    }

    ''' <summary>
    ''' Inserts one row with no recovery; a missing table or a different column name surfaces as the
    ''' OleDb exception.
    ''' </summary>
    Public Sub Salva(ByVal cnn As OleDbConnection, ByVal ID As Integer, ByVal nr As Integer)
        With New OleDbCommand("", cnn)
            .CommandText = "INSERT INTO finInterc (ID, nr, IDgas, spess, R) VALUES (@ID, @nr, @IDgas, @spess, @R)"
            With .Parameters
                .AddWithValue("@ID", ID)
                .AddWithValue("@nr", nr)
                .AddWithValue("@IDgas", IDgas)
                .AddWithValue("@spess", Spess)
                .AddWithValue("@R", R)
            End With
            .ExecuteNonQuery()
        End With
    End Sub

    Public Sub Salva(ByVal cnn As SQLiteConnection, ByVal ID As Integer, ByVal nr As Integer)
        With New SQLiteCommand("", cnn)
            .CommandText = "INSERT INTO finInterc (ID, nr, IDgas, spess, R) VALUES (@ID, @nr, @IDgas, @spess, @R)"
            With .Parameters
                .AddWithValue("@ID", ID)
                .AddWithValue("@nr", nr)
                .AddWithValue("@IDgas", IDgas)
                .AddWithValue("@spess", Spess)
                .AddWithValue("@R", R)
            End With
            Try
                .ExecuteNonQuery()
            Catch ex As Exception
                ' The table is created with the current layout and the same parameterised command
                ' runs again; a second failure propagates.
                If ex.Message Like "*no such table*" Then
                    CreaTab(cnn) : .ExecuteNonQuery()
                Else
                    ' Any error other than a missing table is taken as the old column name IDfin.
                    ' The column is renamed to ID and the insert is run once more; if that fails
                    ' too, the first error is raised.
                    Try
                        With New SQLiteCommand("ALTER TABLE finInterc RENAME COLUMN IDfin TO ID", cnn)
                            .ExecuteNonQuery()
                        End With
                        .ExecuteNonQuery()
                    Catch
                        Throw ex
                    End Try
                End If
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Reads the current row of a reader the caller has already positioned. Any error, such as a
    ''' missing column or a DBNull conversion, is swallowed. Fields assigned before the failure keep
    ''' their new values and the rest keep their old ones.
    ''' </summary>
    Public Sub Apri(ByVal DR As IDataReader)
        Try
            mIDgas = DR.Item("IDgas")
            mSpess = DR.Item("spess")
            mR = DR.Item("R")
        Catch
        End Try
    End Sub

    Public Sub Apri(ByVal cnn As OleDbConnection, ByVal ID As Integer, ByVal nr As Integer)
        ' ID and nr are formatted straight into the SQL text. If the query fails, it is retried
        ' with IDfin as the key column, and a second failure propagates. With no matching row the
        ' object is left unchanged.
        With New OleDbCommand(String.Format("SELECT * FROM finInterc WHERE ID={0} AND nr={1}", ID, nr), cnn)
            Dim DR As OleDbDataReader
            Try
                DR = .ExecuteReader()
            Catch ex As Exception
                .CommandText = .CommandText.Replace("ID", "IDfin")
                DR = .ExecuteReader()
            End Try
            If DR.HasRows Then
                DR.Read()
                Apri(DR)
                DR.Close()
            End If
        End With
    End Sub

    Public Sub Apri(ByVal cnn As SQLiteConnection, ByVal ID As Integer, ByVal nr As Integer)
        With New SQLiteCommand
            Dim DR As SQLiteDataReader, sql As String = String.Format("SELECT * FROM finInterc WHERE ID={0} AND nr={1}", ID, nr)
            .Connection = cnn
            .CommandText = sql
            Try
                DR = .ExecuteReader()
            Catch
                .CommandText = sql.Replace("ID", "IDfin")
                DR = .ExecuteReader()
            End Try

            If DR.HasRows Then
                DR.Read()
                Apri(DR)
                DR.Close()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Deletes every nr row of the given ID. A missing table is created, so there is nothing to
    ''' delete. Any other error triggers the IDfin rename and one retry, and a failure of that retry
    ''' is ignored.
    ''' </summary>
    Public Sub Elimina(ByVal cnn As SQLiteConnection, ByVal ID As Integer)
        Dim exe As New SQLiteCommand(String.Format("DELETE FROM finInterc WHERE ID={0}", ID), cnn)
        Try
            exe.ExecuteNonQuery()
        Catch ex As Exception
            If ex.Message Like "*no such table*" Then
                CreaTab(cnn)
            Else
                Try
                    With New SQLiteCommand("ALTER TABLE finInterc RENAME COLUMN IDfin TO ID", cnn)
                        .ExecuteNonQuery()
                    End With
                    exe.ExecuteNonQuery()
                Catch
                End Try
            End If
        End Try
    End Sub

    ''' <summary>
    ''' CREATE TABLE fails if the table already exists, so in this class it is reached only from the
    ''' no such table branches.
    ''' </summary>
    Public Sub CreaTab(ByVal cnn As SQLiteConnection)
        Dim sql As String = "CREATE TABLE finInterc (
        ID INTEGER DEFAULT 0,
        nr INTEGER DEFAULT 0,
        IDgas INTEGER DEFAULT 0,
        Spess DOUBLE DEFAULT 0,
        R DOUBLE DEFAULT 0)"
        With New SQLiteCommand(sql, cnn)
            .ExecuteNonQuery()
        End With
    End Sub

    ''' <summary>
    ''' Same layout for OleDb; Salva over OleDb never creates the table itself, so this must run
    ''' first on a new database.
    ''' </summary>
    Public Sub CreaTab(ByVal cnn As OleDbConnection)
        Dim sql As String = "CREATE TABLE finInterc (
        ID INTEGER DEFAULT 0,
        nr INTEGER DEFAULT 0,
        IDgas INTEGER DEFAULT 0,
        Spess DOUBLE DEFAULT 0,
        R DOUBLE DEFAULT 0)"
        With New OleDbCommand(sql, cnn)
            .ExecuteNonQuery()
        End With
    End Sub

    ''' <summary>
    ''' Copies IDgas, Spess and R only; mDescr is not carried over, so a clone with IDgas 0 returns
    ''' Nothing from Descr.
    ''' </summary>
    Public Function Clone() As ClsIntercGas
        Return New ClsIntercGas With {.IDgas = Me.IDgas, .Spess = Me.Spess, .R = Me.R}
    End Function

    Public Property IDgas() As Integer
        Get
            Return mIDgas
        End Get
        Set(ByVal value As Integer)
            mIDgas = value
        End Set
    End Property

    Public ReadOnly Property Lambda As Double
        Get
            Return gasArray(IDgas - 1).Lambda
        End Get
    End Property

    Public ReadOnly Property Rho As Double
        Get
            Return gasArray(IDgas - 1).Rho
        End Get
    End Property

    Public ReadOnly Property Mu As Double
        Get
            Return gasArray(IDgas - 1).Mu
        End Get
    End Property

    Public ReadOnly Property C As Double
        Get
            ' Reading C also stores the gas description in mDescr through the Descr setter.
            Descr = String.Format("Intercapedine con {0}", gasArray(IDgas - 1).enGas)
            Return gasArray(IDgas - 1).C
        End Get
    End Property

    Public Property Descr As String
        Get
            ' With IDgas 0 the stored text is returned; otherwise it is rebuilt, so IDgas 2 gives
            ' "Intercapedine con argon".
            If IDgas = 0 Then
                Return mDescr
            End If
            Return String.Format("Intercapedine con {0}", gasArray(IDgas - 1).enGas)
        End Get
        Set(value As String)
            mDescr = value
        End Set
    End Property

    Public Property R As Double
        Get
            Return mR
        End Get
        Set(ByVal value As Double)
            mR = value
        End Set
    End Property

    Public Property Spess As Double
        Get
            Return mSpess
        End Get
        Set(ByVal value As Double)
            mSpess = value
        End Set
    End Property

End Class
