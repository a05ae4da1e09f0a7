' Stand-in for the Jet OLE DB provider, which can't be had off Windows (Mono has no System.Data.OleDb):
' the command runs on System.Data.SQLite. Jet binds parameters by position, whether the text marks
' them with "?" or with "@name", so each marker is numbered in order and bound by that position.
Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbCommand
        Inherits DbCommand

        Private mConn As OleDbConnection
        Private mTrans As DbTransaction
        Private ReadOnly mParam As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String)
            CommandText = cmdText
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection)
            CommandText = cmdText
            mConn = connection
        End Sub

        Public Overrides Property CommandText As String = ""
        ''' <summary>
        ''' CommandTimeout and CommandType are stored but never read by ComandoSqlite, so no timeout
        ''' applies and the text always runs as plain SQL, while the real class applies both.
        ''' </summary>
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean = True
        Public Overrides Property UpdatedRowSource As UpdateRowSource = UpdateRowSource.Both

        Public Shadows Property Connection As OleDbConnection
            Get
                Return mConn
            End Get
            Set(value As OleDbConnection)
                mConn = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return mConn
            End Get
            Set(value As DbConnection)
                mConn = CType(value, OleDbConnection)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return mParam
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return mParam
            End Get
        End Property

        ''' <summary>
        ''' The transaction set here is stored but never handed to the SQLite command, and nothing
        ''' checks it against the connection's pending transaction as the real class does.
        ''' </summary>
        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return mTrans
            End Get
            Set(value As DbTransaction)
                mTrans = value
            End Set
        End Property

        Public Shadows Function CreateParameter() As OleDbParameter
            Return New OleDbParameter
        End Function

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return CreateParameter()
        End Function

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Shadows Function ExecuteReader(behavior As CommandBehavior) As OleDbDataReader
            Return New OleDbDataReader(ComandoSqlite.ExecuteReader(behavior))
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return ExecuteReader(behavior)
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Using c = ComandoSqlite()
                Return c.ExecuteNonQuery
            End Using
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using c = ComandoSqlite()
                Return c.ExecuteScalar
            End Using
        End Function

        ''' <summary>
        ''' Prepare does nothing here, whereas the real OleDbCommand has the provider prepare the
        ''' statement.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        ''' <summary>
        ''' Cancel does nothing here, whereas the real class asks the provider to stop a running
        ''' command.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        ' The SQLite command for the current text and parameters: the markers outside quoted text and
        ' [names] become @p1, @p2, ... in order (a name seen before keeps its number).
        Private Function ComandoSqlite() As SQLiteCommand
            If mConn Is Nothing Then Throw New InvalidOperationException("ExecuteReader: proprietà Connection non inizializzata.")
            Dim sql As String = CommandText
            Dim sb As New StringBuilder
            Dim nomi As New List(Of String)
            Dim i As Integer = 0
            While i < sql.Length
                Dim ch As Char = sql(i)
                If ch = "'"c Or ch = """"c Or ch = "["c Then
                    Dim fine As Char = If(ch = "["c, "]"c, ch)
                    Dim j As Integer = sql.IndexOf(fine, i + 1)
                    If j < 0 Then j = sql.Length - 1
                    sb.Append(sql, i, j - i + 1)
                    i = j + 1
                ElseIf ch = "?"c Then
                    nomi.Add("?" & nomi.Count)
                    sb.Append("@p" & nomi.Count)
                    i += 1
                ElseIf ch = "@"c AndAlso i + 1 < sql.Length AndAlso (Char.IsLetter(sql(i + 1)) Or sql(i + 1) = "_"c) Then
                    Dim j As Integer = i + 1
                    While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) Or sql(j) = "_"c)
                        j += 1
                    End While
                    Dim nome As String = sql.Substring(i, j - i).ToLowerInvariant
                    Dim k As Integer = nomi.IndexOf(nome)
                    If k < 0 Then
                        nomi.Add(nome)
                        k = nomi.Count - 1
                    End If
                    sb.Append("@p" & (k + 1))
                    i = j
                Else
                    sb.Append(ch)
                    i += 1
                End If
            End While
            Dim c As New SQLiteCommand(sb.ToString, mConn.ConnSqlite)
            For k As Integer = 0 To Math.Min(nomi.Count, mParam.Count) - 1
                Dim v As Object = mParam(k).Value
                c.Parameters.AddWithValue("@p" & (k + 1), If(v, DBNull.Value))
            Next
            Return c
        End Function
    End Class

End Namespace
