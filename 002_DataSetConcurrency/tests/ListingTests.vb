''' <summary>
''' Runs Listing1 and Listing2 on the fresh pubs.db that PubsTest builds, then checks the tables
''' through Query. DoPessimistic must name row 2 Fred, and with its table dropped it must print the
''' error instead of throwing. UpdateWithTimestamp must write row 1 and change its ts.
''' </summary>
Public Class ListingTests
    Inherits PubsTest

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
        ' Hex makes the ts value comparable as text.
        Dim ts As String = Query("select hex(ts) from simple_with_ts where simpleid = 1")
        Call New Listing2().UpdateWithTimestamp()
        Assert.Equal("newname|50", Query("select name || '|' || age from simple_with_ts where simpleid = 1"))
        Assert.NotEqual(ts, Query("select hex(ts) from simple_with_ts where simpleid = 1"))
    End Sub
End Class
