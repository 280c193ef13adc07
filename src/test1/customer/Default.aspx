<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/customer/Site.Master" Inherits="test1._Default3" %>
<asp:Content ContentPlaceHolderID="MainContent2" runat="server">
    <h2>Customer</h2>
    <ul>
        <li><a href="AddIssue.aspx">Submit an issue</a>, <a href="IssueList.aspx">my open issues</a></li>
        <li><a href="RegisterProduct.aspx">Register a product</a>, <a href="RegisterProductList.aspx">my products</a></li>
        <li><a href="UserDetail.aspx">My details</a>, <a href="ManageAccount.aspx">profile</a></li>
    </ul>
</asp:Content>
