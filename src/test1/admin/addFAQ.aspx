<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/admin/admin.Master" Inherits="test1.addFAQ" %>
<asp:Content ContentPlaceHolderID="MainContent2" runat="server">
    <h2>Add a FAQ</h2>
    <p><asp:Literal ID="ErrorMessage" runat="server"></asp:Literal></p>
    <p>Question<br />
        <asp:TextBox ID="txtQuestion" runat="server" TextMode="MultiLine"></asp:TextBox>
        <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="txtQuestion" ErrorMessage="The question is required." EnableClientScript="false"></asp:RequiredFieldValidator></p>
    <p>Solution<br />
        <asp:TextBox ID="txtSolution" runat="server" TextMode="MultiLine"></asp:TextBox>
        <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="txtSolution" ErrorMessage="The solution is required." EnableClientScript="false"></asp:RequiredFieldValidator></p>
    <asp:Button ID="btnSave" runat="server" Text="Save" />
    <asp:Button ID="btnCancel" runat="server" Text="Cancel" CausesValidation="false" />
</asp:Content>
