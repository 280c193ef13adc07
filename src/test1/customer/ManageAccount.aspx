<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/customer/Site.Master" Inherits="test1.ManageAccount" %>
<asp:Content ContentPlaceHolderID="MainContent2" runat="server">
    <h2>Your profile</h2>
    <p><asp:Literal ID="ErrorMessage" runat="server"></asp:Literal></p>
    <p>First name <asp:TextBox ID="txtFname" runat="server"></asp:TextBox></p>
    <p>Last name <asp:TextBox ID="txtLname" runat="server"></asp:TextBox></p>
    <p>Address <asp:TextBox ID="txtAddress" runat="server"></asp:TextBox></p>
    <p>Phone <asp:TextBox ID="txtPhone" runat="server"></asp:TextBox></p>
    <asp:Button ID="btnSave" runat="server" Text="Save" />
    <asp:Button ID="btnCancel" runat="server" Text="Cancel" CausesValidation="false" />
</asp:Content>
