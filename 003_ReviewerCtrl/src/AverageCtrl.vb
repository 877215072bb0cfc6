''' <summary>
''' Shows the average vote of a product's reviews, as a formatted label.
''' </summary>
Public Class AverageCtrl
    Inherits WebControl

    Public Enum OutputType
        FormattedLabel
    End Enum

    Public Property ProductID As Integer
    Public Property XMLPath As String = "C:\"
    Public Property Type As OutputType

    ''' <summary>
    ''' Sums VOTE over every row and divides with VB's /, which gives a Double, so votes 4 and 1
    ''' show as 2.5 rather than 2.
    ''' </summary>
    Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
        Dim reviews As dsReviews.REVIEWDataTable = ReviewFile.Load(XMLPath, ProductID).REVIEW
        ' An empty table returns here, so the division never sees a zero count.
        If reviews.Rows.Count = 0 Then
            writer.Write("No reviews yet")
            Return
        End If
        Dim total As Integer
        For Each review As dsReviews.REVIEWRow In reviews.Rows
            total += review.VOTE
        Next
        writer.Write("Average rating: <b>{0:0.0}</b> of 5 ({1} reviews)", total / reviews.Rows.Count, reviews.Rows.Count)
    End Sub
End Class
