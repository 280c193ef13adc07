<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/admin/admin.Master" Inherits="test1.CustomerList" %>
<asp:Content ContentPlaceHolderID="MainContent2" runat="server">
    <h2>Customers</h2>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:DefaultConnection %>"
        SelectCommand="SELECT * FROM Customer"></asp:SqlDataSource>
    <asp:GridView ID="GridView1" runat="server" DataSourceID="SqlDataSource1"></asp:GridView>
</asp:Content>
