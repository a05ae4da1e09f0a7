' Stand-in for the Jet OLE DB provider, which can't be had off Windows (Mono has no System.Data.OleDb):
' the Data Source of the Jet connection string is opened as an SQLite file through System.Data.SQLite;
' the provider and the password parts are ignored.
Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbConnection
        Inherits DbConnection

        Private mStringa As String = ""
        Friend ReadOnly ConnSqlite As New SQLiteConnection

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return mStringa
            End Get
            Set(value As String)
                mStringa = If(value, "")
                Dim sb As New SQLiteConnectionStringBuilder With {.DataSource = DataSource, .FailIfMissing = True}
                ConnSqlite.ConnectionString = sb.ConnectionString
            End Set
        End Property

        ' Jet file path; the code's backslashes become the host's separator.
        Public Overrides ReadOnly Property DataSource As String
            Get
                Dim cs As New DbConnectionStringBuilder
                cs.ConnectionString = mStringa
                Dim ds As Object = Nothing
                If Not cs.TryGetValue("Data Source", ds) Then Return ""
                Return ds.ToString.Replace("\"c, IO.Path.DirectorySeparatorChar)
            End Get
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return ConnSqlite.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return ConnSqlite.State
            End Get
        End Property

        Public Overrides Sub Open()
            ConnSqlite.Open()
        End Sub

        Public Overrides Sub Close()
            ConnSqlite.Close()
        End Sub

        Public Overrides Sub ChangeDatabase(databaseName As String)
            ConnSqlite.ChangeDatabase(databaseName)
        End Sub

        Public Shadows Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return CreateCommand()
        End Function

        ''' <summary>
        ''' This gives the SQLiteTransaction itself, so BeginTransaction returns no OleDbTransaction
        ''' as the real connection does, and casting the result to OleDbTransaction fails.
        ''' </summary>
        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Return ConnSqlite.BeginTransaction(isolationLevel)
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then ConnSqlite.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
