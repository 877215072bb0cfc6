' Reviews are written to and read from a new temporary folder for each test.
Public Class ReviewTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own empty folder.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        Directory.CreateDirectory(_folder)
    End Sub

    ' Saves a review as the site's insert page does, with a new Vote each time.
    Private Sub Insert(ByVal productID As Integer, ByVal author As String, ByVal review As String, ByVal vote As Integer)
        Dim v As New ReviewerCtrl.Vote
        v.ProductID = productID
        v.XMLPath = _folder
        ' Writes to _folder\<productID>.xml, the file that Saved and the controls read.
        v.InsertReview(author, review, vote)
    End Sub

    Private Function Saved() As DataTable
        Dim ds As New ReviewerCtrl.dsReviews
        ' Reads the file directly, not through ReviewFile, so a missing file throws.
        ds.ReadXml(Path.Combine(_folder, "1.xml"))
        Return ds.REVIEW
    End Function

    ''' <summary>
    ''' RenderControl writes the control's own tag around its contents, so the tests look for parts
    ''' with Contains.
    ''' </summary>
    Private Shared Function Html(ByVal control As System.Web.UI.Control) As String
        Dim text As New StringWriter
        control.RenderControl(New System.Web.UI.HtmlTextWriter(text))
        Return text.ToString()
    End Function

    <Fact>
    Public Sub InsertReviewAppendsNumberedReviewsToTheProductsFile()
        ' Product 0 writes no file at all.
        Insert(0, "Nobody", "Not saved", 1)
        Assert.Empty(Directory.GetFiles(_folder))
        Insert(1, "Ann", "Solid", 4)
        Insert(1, "Bob", "Fine", 2)
        Dim rows As DataRowCollection = Saved().Rows
        Assert.Equal(2, rows.Count)
        ' IDs run from 1 in insert order, and VOTE comes back as a Short.
        Assert.Equal(New Object() {1, "Ann", "Solid", 4S}, rows(0).ItemArray)
        Assert.Equal(New Object() {2, "Bob", "Fine", 2S}, rows(1).ItemArray)
    End Sub

    <Fact>
    Public Sub InsertReviewReportsAFileItCannotRead()
        File.WriteAllText(Path.Combine(_folder, "1.xml"), "not xml")
        ' A file that is not XML makes InsertReview throw.
        Assert.ThrowsAny(Of Exception)(Sub() Insert(1, "Ann", "Solid", 4))
    End Sub

    <Fact>
    Public Sub TheIdAfterTenIsEleven()
        For i As Integer = 1 To 11
            Insert(1, "A" & i, "R", 3)
        Next
        ' The eleventh insert must get 11, one past the numeric maximum 10.
        Assert.Equal(11, Saved().Select("AUTHOR = 'A11'")(0)("ID_REVIEW"))
    End Sub

    <Fact>
    Public Sub AverageCtrlShowsTheAverageVote()
        Dim average As New ReviewerCtrl.AverageCtrl
        average.ProductID = 1
        average.XMLPath = _folder
        average.Type = ReviewerCtrl.AverageCtrl.OutputType.FormattedLabel
        ' There is no file yet, so ReviewFile returns an empty table.
        Assert.Contains("No reviews yet", Html(average))
        Insert(1, "Ann", "Solid", 4)
        Insert(1, "Bob", "Fine", 1)
        ' (4 + 1) / 2 = 2.5, formatted as 0.0.
        Assert.Contains("<b>2.5</b> of 5 (2 reviews)", Html(average))
    End Sub

    <Fact>
    Public Sub ListReviewsShowsAllOrOnlyTheNewest()
        Insert(1, "Ann", "Solid & sound", 4)
        Insert(1, "Bob", "Fine", 2)
        Dim list As New ReviewerCtrl.ListReviews
        list.ProductID = 1
        list.XMLPath = _folder
        Dim all As String = Html(list)
        Assert.Contains("<b>Bob</b> (2 of 5)<br />Fine", all)
        ' The & in Ann's text comes out encoded as &amp;.
        Assert.Contains("<b>Ann</b> (4 of 5)<br />Solid &amp; sound", all)
        list.LastReview = True
        ' Bob has the highest ID_REVIEW, 2, so he alone shows.
        Dim newest As String = Html(list)
        Assert.Contains("Bob", newest)
        Assert.DoesNotContain("Ann", newest)
    End Sub
End Class
