<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/admin/admin.Master" Inherits="test1.IssueAllList" %>
<asp:Content ContentPlaceHolderID="MainContent2" runat="server">
    <h2>All issues</h2>
    <asp:Repeater ID="issues" runat="server">
        <HeaderTemplate><table><tr><th>Id</th><th>Subject</th><th>Description</th><th>Author</th><th>Date</th><th>Status</th><th></th></tr></HeaderTemplate>
        <ItemTemplate><tr><td><%# Eval("Id") %></td><td><%# Eval("Subject") %></td><td><%# Eval("Description") %></td><td><%# Eval("Author") %></td><td><%# Eval("Date") %></td><td><%# Eval("Status") %></td>
            <td><a href='IssueDetail.aspx?id=<%# Eval("Id") %>&subject=<%# Server.UrlEncode(Convert.ToString(Eval("Subject"))) %>&description=<%# Server.UrlEncode(Convert.ToString(Eval("Description"))) %>&Author=<%# Server.UrlEncode(Convert.ToString(Eval("Author"))) %>&date=<%# Server.UrlEncode(Convert.ToString(Eval("Date"))) %>'>Reply</a> <a href='IssueClose.aspx?id=<%# Eval("Id") %>&subject=<%# Server.UrlEncode(Convert.ToString(Eval("Subject"))) %>&description=<%# Server.UrlEncode(Convert.ToString(Eval("Description"))) %>&Author=<%# Server.UrlEncode(Convert.ToString(Eval("Author"))) %>&date=<%# Server.UrlEncode(Convert.ToString(Eval("Date"))) %>'>Close</a></td></tr></ItemTemplate>
        <FooterTemplate></table></FooterTemplate>
    </asp:Repeater>
</asp:Content>
