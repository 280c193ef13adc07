<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/admin/admin.Master" Inherits="test1.IssueDetail" %>
<asp:Content ContentPlaceHolderID="MainContent2" runat="server">
    <h2>Issue <asp:Label ID="lblId" runat="server"></asp:Label></h2>
    <p><asp:Label ID="txt1" runat="server" Text="Subject: "></asp:Label><asp:Label ID="txtSubject" runat="server"></asp:Label><br />
        <asp:Label ID="Label1" runat="server" Text="Author: "></asp:Label><asp:Label ID="txtAuthor" runat="server"></asp:Label><br />
        <asp:Label ID="Label2" runat="server" Text="Description: "></asp:Label><asp:Label ID="txtDes" runat="server"></asp:Label><br />
        <asp:Label ID="Label3" runat="server" Text="Date: "></asp:Label><asp:Label ID="txtDate" runat="server"></asp:Label></p>
    <h3>Replies</h3>
    <asp:Repeater ID="Repeater1" runat="server">
        <ItemTemplate><p><%# Eval("Message") %><br /><i><%# Eval("PersonReply") %>, <%# Eval("DateReply") %></i></p></ItemTemplate>
    </asp:Repeater>
    <p><asp:Literal ID="ErrorMessage" runat="server"></asp:Literal></p>
    <p>Reply<br /><asp:TextBox ID="txtMsg" runat="server" TextMode="MultiLine"></asp:TextBox></p>
    <asp:Button ID="btnReply" runat="server" Text="Reply" />
</asp:Content>
