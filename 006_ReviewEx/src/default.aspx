<%@ Page Language="C#" AutoEventWireup="false" Inherits="ReviewEx.WebForm1" %>
<%@ Register TagPrefix="rc" Namespace="ReviewerCtrl" Assembly="ReviewerCtrl" %>
<html>
<head><title>Reviews</title></head>
<body>
    <form runat="server">
        <p><rc:AverageCtrl id="AverageCtrl" runat="server" /></p>
        <rc:ListReviews id="ListReviews1" runat="server" />
        <p><a href="insertreview.aspx">Write a review</a></p>
    </form>
</body>
</html>
