' The programs open pubs.db in the current directory, so each test works in a new folder with a
' fresh pubs.db made from the shipped script; the tests of this class run one after another.
Public Class ListingTests
    Private ReadOnly _pubs As SqliteConnection

    Public Sub New()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Directory.SetCurrentDirectory(folder)
        _pubs = New SqliteConnection("Data Source=" & Path.Combine(folder, "pubs.db"))
        _pubs.Open()
        Call New SqliteCommand(File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "pubs.sql")), _pubs).ExecuteNonQuery()
    End Sub

    Private Function Query(ByVal sql As String) As String
        Using command As New SqliteCommand(sql, _pubs)
            Return Convert.ToString(command.ExecuteScalar())
        End Using
    End Function

    <Fact>
    Public Sub DoPessimisticNamesTheSecondRowFred()
        Call New Listing1().DoPessimistic()
        Assert.Equal("Fred", Query("select name from simple where simpleid = 2"))
        Assert.Equal("2", Query("select count(*) from simple where name <> 'Fred'"))
    End Sub

    <Fact>
    Public Sub DoPessimisticPrintsTheErrorWithoutThrowing()
        Query("drop table simple")
        Dim output As New StringWriter()
        Console.SetOut(output)
        Call New Listing1().DoPessimistic()
        Assert.Contains("no such table: simple", output.ToString())
    End Sub

    <Fact>
    Public Sub UpdateWithTimestampWritesTheFirstRowAndRenewsItsTimestamp()
        Dim ts As String = Query("select hex(ts) from simple_with_ts where simpleid = 1")
        Call New Listing2().UpdateWithTimestamp()
        Assert.Equal("newname|50", Query("select name || '|' || age from simple_with_ts where simpleid = 1"))
        Assert.NotEqual(ts, Query("select hex(ts) from simple_with_ts where simpleid = 1"))
    End Sub
End Class
