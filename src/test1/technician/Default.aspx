<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/technician/Site.Master" Inherits="test1._Default2" %>
<asp:Content ContentPlaceHolderID="MainContent2" runat="server">
    <h2>Technician</h2>
    <ul>
        <li><a href="/admin/Issue/IssueList.aspx">Open issues</a> (reply, close)</li>
        <li><a href="/admin/Issue/IssueAllList.aspx">All issues</a></li>
        <li><a href="/admin/ManageFAQ.aspx">Manage the FAQ</a></li>
        <li><a href="/admin/addFAQ.aspx">Add a FAQ</a></li>
    </ul>
</asp:Content>
