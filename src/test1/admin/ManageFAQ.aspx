<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/admin/admin.Master" Inherits="test1.manageFAQ" %>
<asp:Content ContentPlaceHolderID="MainContent2" runat="server">
    <h2>Manage FAQ</h2>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:DefaultConnection %>"
        SelectCommand="SELECT Id, Question, Solution, DateUpdate FROM FAQ"
        UpdateCommand="UPDATE FAQ SET Question = @Question, Solution = @Solution, DateUpdate = @DateUpdate WHERE Id = @Id"
        DeleteCommand="DELETE FROM FAQ WHERE Id = @Id">
        <UpdateParameters>
            <asp:Parameter Name="Question" Type="String" />
            <asp:Parameter Name="Solution" Type="String" />
            <asp:Parameter Name="DateUpdate" Type="DateTime" />
            <asp:Parameter Name="Id" Type="Int32" />
        </UpdateParameters>
        <DeleteParameters>
            <asp:Parameter Name="Id" Type="Int32" />
        </DeleteParameters>
    </asp:SqlDataSource>
    <asp:GridView ID="GridView1" runat="server" DataSourceID="SqlDataSource1" DataKeyNames="Id" AutoGenerateColumns="false">
        <Columns>
            <asp:CommandField ShowEditButton="true" ShowDeleteButton="true" />
            <asp:BoundField DataField="Id" HeaderText="Id" ReadOnly="true" />
            <asp:BoundField DataField="Question" HeaderText="Question" />
            <asp:BoundField DataField="Solution" HeaderText="Solution" />
            <asp:BoundField DataField="DateUpdate" HeaderText="Updated" ReadOnly="true" />
        </Columns>
    </asp:GridView>
</asp:Content>
