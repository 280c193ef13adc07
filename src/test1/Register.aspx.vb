' Sign-up page built on CreateUserWizard1. When an account is created, the new user is added to
' the customer role. The wizard's Continue button then leads to customer/ManageAccount.aspx.
Imports System.Web.Security

Namespace test1
Public Class Register
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    'Continue button is clicked - redirect to ManageAccount
    Private Sub CreateUserWizard1_ContinueButtonClick(sender As Object, e As EventArgs) Handles CreateUserWizard1.ContinueButtonClick
        Response.Redirect("customer/ManageAccount.aspx")
    End Sub

    Protected Sub CreateUserWizard1_CreatedUser(ByVal sender As Object, ByVal e As EventArgs) Handles CreateUserWizard1.CreatedUser
        ' Runs on CreatedUser, so the role is granted before Continue can be clicked.
        Roles.AddUserToRole(CreateUserWizard1.UserName, "customer")
    End Sub
End Class
End Namespace
