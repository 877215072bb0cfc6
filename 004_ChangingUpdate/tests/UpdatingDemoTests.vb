''' <summary>
''' Runs UpdatingDemo on pubs.db through the SqlClient classes over SQLite. instanceMain must rename
''' authors and then wait for Enter. MyUpdateHandler, run after the command builder's RowUpdating
''' handler, must cut the builder's WHERE down to the key and the one changed column.
''' </summary>
Public Class UpdatingDemoTests
    Inherits PubsTest

    Private Function Names() As String
        Return Query("select group_concat(au_lname || ' ' || au_fname, ', ') from authors")
    End Function

    <Fact>
    Public Sub InstanceMainUpdatesTheChangedColumnsAndWaitsForEnter()
        ' One newline on the input lets the wait for Enter return.
        Console.SetIn(New StringReader(Environment.NewLine))
        Console.SetOut(New StringWriter())
        Call New UpdatingDemo().instanceMain()
        Assert.Equal("Bob Ada, Bob JJJ, Rowe Cara", Names())
    End Sub

    <Fact>
    Public Sub HandlerKeepsOnlyTheKeyAndTheChangedColumnsCheck()
        Console.SetOut(New StringWriter())
        Dim adapter As New SqlClient.SqlDataAdapter("select * from authors", "database=pubs")
        Dim builder As New SqlClient.SqlCommandBuilder(adapter)
        AddHandler adapter.RowUpdating, AddressOf UpdatingDemo.MyUpdateHandler
        Dim executed As SqlClient.SqlCommand = Nothing
        ' Added last, so it sees the command as the other two handlers left it.
        AddHandler adapter.RowUpdating, Sub(sender, e) executed = e.Command
        Dim ds As New DataSet()
        adapter.Fill(ds)
        ds.Tables(0).Rows(2)("au_fname") = "Cy"

        Assert.Equal(1, adapter.Update(ds))
        Assert.EndsWith(" WHERE ( (au_id = @p10) AND ((au_fname IS NULL AND @p13 IS NULL) OR (au_fname = @p14)) )", executed.CommandText)
        Dim values As New List(Of String)
        For Each parameter As SqlClient.SqlParameter In executed.Parameters
            values.Add(parameter.ParameterName & "=" & parameter.Value.ToString())
        Next
        ' The nine SET parameters come first; @p13 and @p14 are the original-value pair the
        ' builder gave au_fname.
        Assert.Equal({"@p10=333-44-5555", "@p13=Cara", "@p14=Cara"}, values.Skip(9))
        Assert.Equal("Marsh Ada, Quill Ben, Rowe Cy", Names())
    End Sub
End Class
