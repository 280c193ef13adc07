<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/customer/Site.Master" Inherits="test1.RegisterProduct1" %>
<asp:Content ContentPlaceHolderID="MainContent2" runat="server">
    <h2>Register a product</h2>
    <p><asp:Literal ID="ErrorMessage" runat="server"></asp:Literal></p>
    <p>Model <asp:TextBox ID="Model" runat="server"></asp:TextBox></p>
    <p>Serial number <asp:TextBox ID="txtSNumber" runat="server"></asp:TextBox></p>
    <asp:Button ID="btnRegister" runat="server" Text="Register" />
    <asp:Button ID="btnCancel" runat="server" Text="Cancel" CausesValidation="false" />
</asp:Content>
