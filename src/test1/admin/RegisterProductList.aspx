<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/admin/admin.Master" Inherits="test1.RegisterProductList" %>
<asp:Content ContentPlaceHolderID="MainContent2" runat="server">
    <h2>Registered products</h2>
    <asp:Repeater ID="products" runat="server">
        <HeaderTemplate><table><tr><th>Model</th><th>Serial number</th><th>Date</th><th>First name</th><th>Last name</th></tr></HeaderTemplate>
        <ItemTemplate><tr><td><%# Eval("Model") %></td><td><%# Eval("SerialNumber") %></td><td><%# Eval("Date") %></td><td><%# Eval("FirstName") %></td><td><%# Eval("LastName") %></td></tr></ItemTemplate>
        <FooterTemplate></table></FooterTemplate>
    </asp:Repeater>
</asp:Content>
