Imports Mono.Data.Sqlite

''' <summary>
''' A small data root of the test's own: the main database with two companies, Acme with two
''' pay periods and Beta with none, and tpDataPath.txt in the test's folder pointing at it.
''' </summary>
Public Class DataRoot
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "paychex-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Root)
        Run(Path.Combine(Root, "tpMain.mdb"), "INSERT INTO tblCompany VALUES (1, 'Acme'), (2, 'Beta')")
        File.WriteAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "tpDataPath.txt"),
                           {Root, Path.Combine(Root, "tpMain.mdb")})
    End Sub

    Public Function Period(ByVal Name As String) As String
        Return Path.Combine(Root, "Acme", Name)
    End Function

    ''' <summary>Creates Acme's pay period with its dates and the given SQL run on its database.</summary>
    Public Sub AddPeriod(ByVal Name As String, ByVal Sql As String)
        Directory.CreateDirectory(Period(Name))
        Run(Path.Combine(Period(Name), "tpData.mdb"),
            "INSERT INTO tblSystem VALUES ('2026-11-16', '" & Name & "'); " & Sql)
    End Sub

    Private Shared Sub Run(ByVal DatabaseFile As String, ByVal Sql As String)
        Using Connection As New SqliteConnection("Data Source=" & DatabaseFile)
            Connection.Open()
            Dim Command As New SqliteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")) & Sql, Connection)
            Command.ExecuteNonQuery()
        End Using
    End Sub
End Class
