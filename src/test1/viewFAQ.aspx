<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Master1.Master" Inherits="test1.viewFAQ" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:Repeater ID="Repeater1" runat="server">
        <ItemTemplate>
            <h3><%# Eval("Question") %></h3>
            <p><%# Eval("Solution") %></p>
            <p>Updated: <%# Eval("DateUpdate") %></p>
        </ItemTemplate>
    </asp:Repeater>
    <asp:HyperLink ID="HyperLink1" runat="server" NavigateUrl="~/FAQ.aspx">Back to the FAQ</asp:HyperLink>
</asp:Content>
