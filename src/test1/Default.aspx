<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Master1.Master" Inherits="test1._Default" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h2>Issue tracking</h2>
    <p><a href="Login.aspx">Sign in</a>, <a href="Register.aspx">register as a customer</a> or read the <a href="FAQ.aspx">FAQ</a>.</p>
</asp:Content>
