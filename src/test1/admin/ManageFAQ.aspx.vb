' Admin page whose grid edits are saved through SqlDataSource1, with each row save stamped with
' the time by the update handler.
Namespace test1
Public Class manageFAQ
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
    Private Sub GridView1_RowUpdating(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewUpdateEventArgs) Handles GridView1.RowUpdating
        ' Sets the server's current time, as culture-formatted text, just before the data source
        ' runs the update.
        SqlDataSource1.UpdateParameters("DateUpdate").DefaultValue = CStr(Date.Now)

    End Sub
End Class
End Namespace
