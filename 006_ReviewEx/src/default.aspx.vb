Public Class WebForm1
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents AverageCtrl As ReviewerCtrl.AverageCtrl
    Protected WithEvents ListReviews1 As ReviewerCtrl.ListReviews

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Placed here because we'd aren't setting a ProductID by a URL
        'and in the real app we'd be doing in elsewhere
        AverageCtrl.ProductID = 1
        AverageCtrl.XMLPath = "C:\norlator\vsm\ASP.NET_Component\ReviewerCtrl"
        AverageCtrl.Type = ReviewerCtrl.AverageCtrl.OutputType.FormattedLabel


        ' This ProductID must match the one used in InsertReview, or a newly saved review will not
        ' show here.
        ListReviews1.ProductID = 1
        ListReviews1.XMLPath = "C:\norlator\vsm\ASP.NET_Component\ReviewerCtrl"
        ' Set to True so only the most recent review is listed.
        ListReviews1.LastReview = True
    End Sub


End Class
