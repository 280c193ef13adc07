<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/customer/Site.Master" Inherits="test1.AddIssue" %>
<asp:Content ContentPlaceHolderID="MainContent2" runat="server">
    <h2>Submit an issue</h2>
    <p><asp:Literal ID="ErrorMessage" runat="server"></asp:Literal></p>
    <p>Subject <asp:TextBox ID="txtSubject" runat="server"></asp:TextBox></p>
    <p>Description<br /><asp:TextBox ID="txtDesc" runat="server" TextMode="MultiLine"></asp:TextBox></p>
    <asp:Button ID="btnSubmit" runat="server" Text="Submit" />
    <asp:Button ID="btnCancel" runat="server" Text="Cancel" CausesValidation="false" />
</asp:Content>
