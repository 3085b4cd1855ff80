' Stand-in for the Jet OLE DB provider, which Mono does not have: built only off Windows, with just
' the members that Form1 calls. It hands the SQL to SQLite through Mono.Data.Sqlite, taking the
' database file from Data Source and failing, as Jet does, when that file does not exist or when a
' command runs on a connection that was never opened. On Windows the real provider is used.
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Private ReadOnly connectionString As String
        Friend Sqlite As SqliteConnection

        Public Sub New()
            Me.New("")
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.connectionString = connectionString
        End Sub

        ' Opens the Data Source file, a Windows path, as a SQLite database; a missing file fails.
        Public Sub Open()
            Dim jet As New Common.DbConnectionStringBuilder()
            jet.ConnectionString = connectionString
            Dim builder As New SqliteConnectionStringBuilder()
            builder.DataSource = CStr(jet("Data Source")).Replace("\"c, Path.DirectorySeparatorChar)
            builder.FailIfMissing = True
            Sqlite = New SqliteConnection(builder.ToString())
            Sqlite.Open()
        End Sub

        ' Releases the file; a connection that was never opened has nothing to close.
        Public Sub Close()
            If Sqlite IsNot Nothing Then Sqlite.Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable
        Private ReadOnly sqlite As New SqliteCommand()
        Public Property Connection As OleDbConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal commandText As String, ByVal connection As OleDbConnection)
            Me.CommandText = commandText
            Me.Connection = connection
        End Sub

        Public Property CommandText As String
            Get
                Return sqlite.CommandText
            End Get
            Set(ByVal value As String)
                sqlite.CommandText = value
            End Set
        End Property

        Public Property CommandType As Data.CommandType
            Get
                Return sqlite.CommandType
            End Get
            Set(ByVal value As Data.CommandType)
                sqlite.CommandType = value
            End Set
        End Property

        Public ReadOnly Property Parameters As SqliteParameterCollection
            Get
                Return sqlite.Parameters
            End Get
        End Property

        Public Function ExecuteScalar() As Object
            Return OnOpenConnection(Function(command) command.ExecuteScalar())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return OnOpenConnection(Function(command) command.ExecuteNonQuery())
        End Function

        ' Runs the command, then lets go of its prepared statement, so that Close releases the file
        ' as Jet's does even when the command itself is never disposed.
        Private Function OnOpenConnection(Of T)(ByVal execute As Func(Of SqliteCommand, T)) As T
            If Connection Is Nothing OrElse Connection.Sqlite Is Nothing Then
                Throw New InvalidOperationException("The command needs an open connection; this one was never opened.")
            End If
            sqlite.Connection = Connection.Sqlite
            Try
                Return execute(sqlite)
            Finally
                sqlite.Connection = Nothing
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            sqlite.Dispose()
        End Sub
    End Class
End Namespace
