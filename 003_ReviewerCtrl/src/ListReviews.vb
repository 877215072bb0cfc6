''' <summary>
''' Lists a product's reviews, newest first: author, vote and text. With LastReview only the
''' newest, the one with the highest ID_REVIEW.
''' </summary>
Public Class ListReviews
    Inherits WebControl

    Public Property ProductID As Integer
    Public Property XMLPath As String = "C:\"
    Public Property LastReview As Boolean

    Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
        Dim view As DataView = ReviewFile.Load(XMLPath, ProductID).REVIEW.DefaultView
        view.Sort = "ID_REVIEW DESC"
        For Each review As DataRowView In view
            writer.Write("<p><b>{0}</b> ({1} of 5)<br />{2}</p>", HttpUtility.HtmlEncode(review("AUTHOR")), review("VOTE"), HttpUtility.HtmlEncode(review("REVIEW")))
            If LastReview Then
                Exit For
            End If
        Next
    End Sub
End Class
