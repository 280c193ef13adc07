<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Master1.Master" Inherits="test1.Login" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:Login ID="Login1" runat="server"></asp:Login>
    <asp:HyperLink ID="HyperLink1" runat="server" NavigateUrl="~/Register.aspx">Register</asp:HyperLink>
</asp:Content>
