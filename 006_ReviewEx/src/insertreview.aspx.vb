Public Class InsertReview
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents btnVote As System.Web.UI.WebControls.Button
    Protected WithEvents txtReview As System.Web.UI.WebControls.TextBox
    Protected WithEvents rblVotes As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents txtAuthor As System.Web.UI.WebControls.TextBox

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
    End Sub

    Private Sub btnVote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVote.Click
        ' A new Vote is created on every click, so ProductID and XMLPath must both be set before
        ' InsertReview is called.
        Dim vote As New ReviewerCtrl.Vote

        'So the dll knows which data file to use we specify the
        'ProductID
        'Remember that each product has it's own set of reviews
        'So this allows you to pick which set of reviews to work with
        'In a real world application this might be set dynamically in the
        'html or on a previous form that allows the user to pick which product
        'reviews they'd like to see.
        vote.ProductID = 1

        'When the component is initialized thisPath is set equal to the 
        'Current Directory.  That works really well for end users of the
        'component, but it kills designer mode support in this application
        'So we set the path explicitly
        vote.XMLPath = "C:\norlator\vsm\ASP.NET_Component\ReviewerCtrl"

        ' A rating must be selected first, because SelectedItem is Nothing when none is. Its Value
        ' must also be numeric text for CInt to convert.
        vote.InsertReview(txtAuthor.Text, txtReview.Text, CInt(rblVotes.SelectedItem.Value))

        ' Redirecting after the save means refreshing the main page does not post the review a
        ' second time. Response.Redirect ends this response, so nothing placed after it runs.
        Response.Redirect("default.aspx")
    End Sub

End Class
