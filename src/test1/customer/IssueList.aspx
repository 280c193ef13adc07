<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/customer/Site.Master" Inherits="test1.IssueList1" %>
<asp:Content ContentPlaceHolderID="MainContent2" runat="server">
    <h2>My open issues</h2>
    <asp:Repeater ID="issues" runat="server">
        <HeaderTemplate><table><tr><th>Id</th><th>Subject</th><th>Description</th><th>Author</th><th>Date</th><th>Status</th><th></th></tr></HeaderTemplate>
        <ItemTemplate><tr><td><%# Eval("Id") %></td><td><%# Eval("Subject") %></td><td><%# Eval("Description") %></td><td><%# Eval("Author") %></td><td><%# Eval("Date") %></td><td><%# Eval("Status") %></td>
            <td><a href='IssueView.aspx?id=<%# Eval("Id") %>&subject=<%# Server.UrlEncode(Convert.ToString(Eval("Subject"))) %>&description=<%# Server.UrlEncode(Convert.ToString(Eval("Description"))) %>&Author=<%# Server.UrlEncode(Convert.ToString(Eval("Author"))) %>&date=<%# Server.UrlEncode(Convert.ToString(Eval("Date"))) %>'>View</a></td></tr></ItemTemplate>
        <FooterTemplate></table></FooterTemplate>
    </asp:Repeater>
</asp:Content>
