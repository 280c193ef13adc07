<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/admin/admin.Master" Inherits="test1.UserList" %>
<asp:Content ContentPlaceHolderID="MainContent2" runat="server">
    <h2>Users</h2>
    <asp:GridView ID="gridUsers" runat="server" DataKeyNames="UserName" AutoGenerateSelectButton="true"></asp:GridView>
    <asp:DetailsView ID="detailsUser" runat="server"></asp:DetailsView>
</asp:Content>
