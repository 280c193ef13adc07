<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/customer/Site.Master" Inherits="test1.UserDetail" %>
<asp:Content ContentPlaceHolderID="MainContent2" runat="server">
    <h2>My details</h2>
    <asp:Repeater ID="users" runat="server">
        <HeaderTemplate><table><tr><th>First name</th><th>Last name</th><th>Address</th><th>Phone</th><th></th></tr></HeaderTemplate>
        <ItemTemplate><tr>
            <td><asp:Label ID="lblFname" runat="server" Text='<%# Eval("FirstName") %>'></asp:Label><asp:TextBox ID="txtFname" runat="server" Text='<%# Eval("FirstName") %>' Visible="false"></asp:TextBox></td>
            <td><asp:Label ID="lblLname" runat="server" Text='<%# Eval("LastName") %>'></asp:Label><asp:TextBox ID="txtLname" runat="server" Text='<%# Eval("LastName") %>' Visible="false"></asp:TextBox></td>
            <td><asp:Label ID="lblAddress" runat="server" Text='<%# Eval("Address") %>'></asp:Label><asp:TextBox ID="txtAddress" runat="server" Text='<%# Eval("Address") %>' Visible="false"></asp:TextBox></td>
            <td><asp:Label ID="lblPhone" runat="server" Text='<%# Eval("Phone") %>'></asp:Label><asp:TextBox ID="txtPhone" runat="server" Text='<%# Eval("Phone") %>' Visible="false"></asp:TextBox></td>
            <td><asp:LinkButton ID="lnkEdit" runat="server" CommandName="edit" CommandArgument='<%# Eval("Id") %>' Text="Edit"></asp:LinkButton>
                <asp:LinkButton ID="lnkUpdate" runat="server" CommandName="update" CommandArgument='<%# Eval("Id") %>' Text="Update" Visible="false"></asp:LinkButton>
                <asp:LinkButton ID="lnkCancel" runat="server" CommandName="cancel" CommandArgument='<%# Eval("Id") %>' Text="Cancel" Visible="false"></asp:LinkButton></td>
        </tr></ItemTemplate>
        <FooterTemplate></table></FooterTemplate>
    </asp:Repeater>
</asp:Content>
