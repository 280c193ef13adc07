' Shows one issue's header fields, taken from HTML-encoded query-string values, with its replies
' from IssueReply, and lets the user mark the issue closed. Page_Load also runs on the close
' postback, before btnClose_Click. So the shared cmd already holds an @IssueID parameter when the
' handler adds @Id, and the connection has to be reopened there.
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Configuration

Namespace test1
Public Class IssueClose1
    Inherits System.Web.UI.Page

    Private DBconnection As New SqlConnection(ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
    Private cmd As New SqlCommand

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        lblId.Text = Server.HtmlEncode(Request.QueryString("id"))
        txtSubject.Text = Server.HtmlEncode(Request.QueryString("subject"))
        txtDes.Text = Server.HtmlEncode(Request.QueryString("description"))
        txtAuthor.Text = Server.HtmlEncode(Request.QueryString("Author"))
        txtDate.Text = Server.HtmlEncode(Request.QueryString("date"))

        DBconnection.Open()
        Try
            cmd.Connection = DBconnection
            cmd.CommandText = "Select * from IssueReply Where IssueID = @IssueID"
            ' The raw, unencoded id value is passed as the parameter; only the displayed copies
            ' are HTML-encoded.
            cmd.Parameters.AddWithValue("@IssueID", Request.QueryString("id"))

            Repeater2.DataSource = cmd.ExecuteReader
            Repeater2.DataBind()
        Finally
            DBconnection.Close()
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        DBconnection.Open()

        cmd.Connection = DBconnection
        ' Only the row whose id equals the id query value is changed, and the user is then sent to
        ' the admin issue list.
        cmd.CommandText = "Update Issue Set Status = 'Close' where id= @Id"
        cmd.Parameters.AddWithValue("@Id", Request.QueryString("id"))

        cmd.ExecuteReader()
        DBconnection.Close()

        Response.Redirect("~/admin/Issue/IssueList.aspx")
    End Sub

End Class
End Namespace
