' Stand-in for Jet's OLE DB provider, which does not run under Mono: the called members of
' OleDbConnection, OleDbTransaction, OleDbCommand and OleDbDataReader, handing on to SQLite
' (Microsoft.Data.Sqlite).
Imports Microsoft.Data.Sqlite

Namespace Global.OleDb

    Public Class OleDbConnection
        Public Property ConnectionString As String
        Friend Connection As SqliteConnection

        ''' <summary>
        ''' Unlike OleDbConnection, which throws when Open is called on an open connection, this
        ''' stub opens a second SQLite connection and drops the first without closing it.
        ''' </summary>
        Public Sub Open()
            Connection = New SqliteConnection(SqliteConnectionString(ConnectionString))
            Connection.Open()
        End Sub

        Public Sub Close()
            If Connection IsNot Nothing Then Connection.Close()
        End Sub

        Public Function BeginTransaction() As OleDbTransaction
            ' Calling BeginTransaction before any Open throws NullReferenceException here, where
            ' OleDbConnection throws InvalidOperationException.
            Return New OleDbTransaction(Connection.BeginTransaction())
        End Function

        ' Keeps the Data Source of a Jet connection string, as a Unix path; the password is not used.
        ' A missing file fails to open, as with Jet.
        Friend Shared Function SqliteConnectionString(ByVal JetString As String) As String
            Dim builder As New SqliteConnectionStringBuilder()
            For Each part As String In JetString.Split(";"c)
                If part.Trim().StartsWith("Data Source=", StringComparison.OrdinalIgnoreCase) Then
                    builder.DataSource = part.Substring(part.IndexOf("="c) + 1).Trim().Replace("\", "/")
                End If
            Next
            builder.Mode = SqliteOpenMode.ReadWrite
            builder.Pooling = False
            Return builder.ToString()
        End Function
    End Class

    Public Class OleDbTransaction
        Friend ReadOnly Transaction As SqliteTransaction

        Friend Sub New(ByVal Transaction As SqliteTransaction)
            Me.Transaction = Transaction
        End Sub

        Public Sub Commit()
            Transaction.Commit()
        End Sub

        Public Sub Rollback()
            Transaction.Rollback()
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly Command As SqliteCommand

        Public Sub New(ByVal Sql As String, ByVal Connection As OleDbConnection)
            ' A Nothing connection throws here, while OleDbCommand accepts Nothing and fails only
            ' when the command is executed.
            Command = New SqliteCommand(Sql, Connection.Connection)
        End Sub

        Public Sub New(ByVal Sql As String, ByVal Connection As OleDbConnection, ByVal Transaction As OleDbTransaction)
            Command = New SqliteCommand(Sql, Connection.Connection, Transaction.Transaction)
        End Sub

        Public Function ExecuteScalar() As Object
            Return Command.ExecuteScalar()
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return Command.ExecuteNonQuery()
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Command.ExecuteReader())
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly Reader As SqliteDataReader

        Friend Sub New(ByVal Reader As SqliteDataReader)
            Me.Reader = Reader
        End Sub

        Public Function Read() As Boolean
            Return Reader.Read()
        End Function

        Public Function IsDBNull(ByVal Ordinal As Integer) As Boolean
            Return Reader.IsDBNull(Ordinal)
        End Function

        Public Function GetString(ByVal Ordinal As Integer) As String
            Return Reader.GetString(Ordinal)
        End Function

        Public Function GetInt32(ByVal Ordinal As Integer) As Integer
            Return Reader.GetInt32(Ordinal)
        End Function

        Public Function GetBoolean(ByVal Ordinal As Integer) As Boolean
            Return Reader.GetBoolean(Ordinal)
        End Function

        ' Dates are stored as the text that the programs wrote with Format, in the current culture.
        Public Function GetDateTime(ByVal Ordinal As Integer) As Date
            Return Date.Parse(Reader.GetString(Ordinal))
        End Function
    End Class

End Namespace

Namespace Global.JRO

    ' Stand-in for JRO's JetEngine: compacts the source database into a new target file.
    Public Class JetEngine
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal TargetConnection As String)
            Dim target As New SqliteConnectionStringBuilder(OleDb.OleDbConnection.SqliteConnectionString(TargetConnection))
            Using cn As New SqliteConnection(OleDb.OleDbConnection.SqliteConnectionString(SourceConnection))
                cn.Open()
                Using cmd As New SqliteCommand("VACUUM INTO @target", cn)
                    cmd.Parameters.AddWithValue("@target", target.DataSource)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub
    End Class

End Namespace
