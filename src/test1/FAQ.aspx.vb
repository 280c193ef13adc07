' Code-behind for the FAQ list: selecting a GridView1 row sends the browser to viewFAQ.aspx with
' that row's question.
Imports System.Web.UI.WebControls

Namespace test1
Public Class FAQ
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
    Protected Sub GridView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles GridView1.SelectedIndexChanged
        Dim row As GridViewRow = GridView1.SelectedRow
        Dim question As String = row.Cells(1).Text
        ' The cell text (second cell) is HTML-decoded to plain text, then URL-encoded, because
        ' viewFAQ compares it directly with the question column.
        Response.Redirect("viewFAQ.aspx?question=" + Server.UrlEncode(Server.HtmlDecode(question)))
    End Sub
End Class
End Namespace
