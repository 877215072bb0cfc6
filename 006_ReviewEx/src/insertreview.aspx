<%@ Page Language="C#" AutoEventWireup="false" Inherits="ReviewEx.InsertReview" %>
<html>
<head><title>Write a review</title></head>
<body>
    <form runat="server">
        <p>Author: <asp:TextBox id="txtAuthor" runat="server" /></p>
        <p>Review:<br /><asp:TextBox id="txtReview" runat="server" TextMode="MultiLine" /></p>
        <asp:RadioButtonList id="rblVotes" runat="server" RepeatDirection="Horizontal">
            <asp:ListItem>1</asp:ListItem>
            <asp:ListItem>2</asp:ListItem>
            <asp:ListItem>3</asp:ListItem>
            <asp:ListItem>4</asp:ListItem>
            <asp:ListItem>5</asp:ListItem>
        </asp:RadioButtonList>
        <asp:Button id="btnVote" runat="server" Text="Vote" />
    </form>
</body>
</html>
