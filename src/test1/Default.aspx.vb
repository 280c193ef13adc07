' Sends a user, on first load only, to the area for their role; a user in none of these roles
' stays here.
Namespace test1
Public Class _Default
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' If not an initial page load then just return.
        If Page.IsPostBack Then
            Return
        End If

        ' The roles are checked in order, so a user who is both admin and customer goes to admin.
        If User.IsInRole("admin") Then
            Response.Redirect("admin/default.aspx")

        ElseIf User.IsInRole("technician") Then
            Response.Redirect("technician/default.aspx")

        ElseIf User.IsInRole("customer") Then
            Response.Redirect("customer/default.aspx")
        End If
    End Sub


End Class
End Namespace
