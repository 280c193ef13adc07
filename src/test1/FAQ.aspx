<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Master1.Master" Inherits="test1.FAQ" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h2>Frequently asked questions</h2>
    <asp:GridView ID="GridView1" runat="server" DataSourceID="SqlDataSource1" AutoGenerateColumns="false">
        <Columns>
            <asp:CommandField ShowSelectButton="true" SelectText="View" />
            <asp:BoundField DataField="Question" HeaderText="Question" />
        </Columns>
    </asp:GridView>
    <asp:HyperLink ID="HyperLink1" runat="server" NavigateUrl="~/Default.aspx">Home</asp:HyperLink>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:DefaultConnection %>"
        SelectCommand="SELECT Id, Question FROM FAQ"></asp:SqlDataSource>
</asp:Content>
