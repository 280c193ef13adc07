' The customer list page; its load handler runs no code.
Namespace test1
Public Class CustomerList
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

End Class
End Namespace
