' Master page code-behind; its Page_Load is empty.
Namespace test1
Partial Public Class Master1
    Inherits System.Web.UI.MasterPage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
End Namespace
