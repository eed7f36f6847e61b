' Stand-in for the Jet OLE DB provider, compiled into the program where it is not built on Windows:
' Mono's System.Data.OleDb is a shell and the Access engine can't be had there. It holds only what
' the project's code calls and hands the work to Mono.Data.Sqlite: the file that Data Source names
' is an SQLite database holding the same tables (schema.sql), and a backslash in its path is a
' folder separator. On Windows the real provider serves.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Public Property ConnectionString As String

        ' A connection to the SQLite file that Data Source names; like Jet, it fails on a missing file.
        Friend Function OpenSqlite() As SqliteConnection
            Dim Jet As New DbConnectionStringBuilder() With {.ConnectionString = ConnectionString}
            Dim Target As New SqliteConnectionStringBuilder() With {
                .DataSource = CStr(Jet("Data Source")).Replace("\", "/"), .FailIfMissing = True}
            Dim Sqlite As New SqliteConnection(Target.ConnectionString)
            Sqlite.Open()
            Return Sqlite
        End Function
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly Values As New List(Of Object)

        ' Jet binds ? parameters by position, so the name is not kept.
        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Values.Add(value)
        End Sub
    End Class

    Public Class OleDbCommand
        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection
    End Class

    Public Class OleDbDataAdapter
        Public Property SelectCommand As OleDbCommand

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand With {.CommandText = selectCommandText, .Connection = selectConnection}
        End Sub

        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Using Sqlite As SqliteConnection = SelectCommand.Connection.OpenSqlite()
                Dim Command As New SqliteCommand(SelectCommand.CommandText, Sqlite)
                For Each Value As Object In SelectCommand.Parameters.Values
                    Command.Parameters.Add(New SqliteParameter() With {.Value = Value})
                Next
                Return New SqliteDataAdapter(Command).Fill(dataTable)
            End Using
        End Function
    End Class

End Namespace
