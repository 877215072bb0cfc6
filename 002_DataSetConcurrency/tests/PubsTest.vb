' The programs open pubs.db in the current directory, so each test works in a new folder with a
' fresh pubs.db made from its part's shipped script; the tests of a class run one after another.
Public MustInherit Class PubsTest
    Private ReadOnly _pubs As SqliteConnection

    Protected Sub New()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Directory.SetCurrentDirectory(folder)
        _pubs = New SqliteConnection("Data Source=" & Path.Combine(folder, "pubs.db"))
        _pubs.Open()
        Call New SqliteCommand(File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "pubs.sql")), _pubs).ExecuteNonQuery()
    End Sub

    Protected Function Query(ByVal sql As String) As String
        Using command As New SqliteCommand(sql, _pubs)
            Return Convert.ToString(command.ExecuteScalar())
        End Using
    End Function
End Class
