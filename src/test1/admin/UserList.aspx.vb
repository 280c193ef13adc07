' Lists every membership user in gridUsers on each page load, and shows the user picked in the
' grid in detailsUser.
Imports System.Web.Security
Namespace test1
Public Class UserList
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs on postbacks too, so the list is reloaded from the membership store on every
        ' request.
        gridUsers.DataSource = Membership.GetAllUsers()
        gridUsers.DataBind()
    End Sub

    Protected Sub gridUsers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles gridUsers.SelectedIndexChanged
        Dim selectedUserList As List(Of MembershipUser) = New List(Of MembershipUser)()
        ' The grid's selected key is used as the user name, and the single user is wrapped in a
        ' list because the details view binds to a collection.
        selectedUserList.Add(Membership.GetUser(gridUsers.SelectedValue.ToString()))
        detailsUser.DataSource = selectedUserList
        detailsUser.DataBind()
    End Sub
End Class
End Namespace
