' Stand-in for the Jet OLE DB provider, which can't be had off Windows (Mono has no System.Data.OleDb):
' the reader hands every call on to the System.Data.SQLite reader it wraps.
Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbDataReader
        Inherits DbDataReader

        Private ReadOnly mDr As SQLiteDataReader

        Friend Sub New(dr As SQLiteDataReader)
            mDr = dr
        End Sub

        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return mDr(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return mDr(name)
            End Get
        End Property

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return mDr.Depth
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return mDr.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return mDr.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return mDr.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return mDr.RecordsAffected
            End Get
        End Property

        Public Overrides Sub Close()
            mDr.Close()
        End Sub

        Public Overrides Function Read() As Boolean
            Return mDr.Read
        End Function

        Public Overrides Function NextResult() As Boolean
            Return mDr.NextResult
        End Function

        Public Overrides Function GetSchemaTable() As DataTable
            Return mDr.GetSchemaTable
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function

        Public Overrides Function GetOrdinal(name As String) As Integer
            Return mDr.GetOrdinal(name)
        End Function

        Public Overrides Function GetName(ordinal As Integer) As String
            Return mDr.GetName(ordinal)
        End Function

        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            Return mDr.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Return mDr.GetFieldType(ordinal)
        End Function

        Public Overrides Function GetValue(ordinal As Integer) As Object
            Return mDr.GetValue(ordinal)
        End Function

        Public Overrides Function GetValues(values() As Object) As Integer
            Return mDr.GetValues(values)
        End Function

        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return mDr.IsDBNull(ordinal)
        End Function

        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return mDr.GetBoolean(ordinal)
        End Function

        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return mDr.GetByte(ordinal)
        End Function

        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
            Return mDr.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return mDr.GetChar(ordinal)
        End Function

        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
            Return mDr.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetDateTime(ordinal As Integer) As Date
            Return mDr.GetDateTime(ordinal)
        End Function

        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return mDr.GetDecimal(ordinal)
        End Function

        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return mDr.GetDouble(ordinal)
        End Function

        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return mDr.GetFloat(ordinal)
        End Function

        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Return mDr.GetGuid(ordinal)
        End Function

        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return mDr.GetInt16(ordinal)
        End Function

        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return mDr.GetInt32(ordinal)
        End Function

        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return mDr.GetInt64(ordinal)
        End Function

        Public Overrides Function GetString(ordinal As Integer) As String
            Return mDr.GetString(ordinal)
        End Function
    End Class

End Namespace
