<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/admin/admin.Master" Inherits="test1._Default1" %>
<asp:Content ContentPlaceHolderID="MainContent2" runat="server">
    <h2>Administration</h2>
    <ul>
        <li><a href="Issue/IssueList.aspx">Open issues</a> (reply, close)</li>
        <li><a href="Issue/IssueAllList.aspx">All issues</a></li>
        <li><a href="ManageFAQ.aspx">Manage the FAQ</a>, <a href="addFAQ.aspx">add a FAQ</a></li>
        <li><a href="UserList.aspx">Users</a>, <a href="CustomerList.aspx">customers</a>, <a href="RegisterProductList.aspx">registered products</a></li>
    </ul>
</asp:Content>
