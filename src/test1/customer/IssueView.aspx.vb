' Customer-side read-only view of one issue. The header shows HTML-encoded query-string values,
' and the IssueReply rows with a matching IssueID are bound to Repeater1. The connection is opened
' once and closed in Finally.
Imports System
Imports System.Data.SqlClient
Imports System.Configuration
Namespace test1
Public Class IssueView
    Inherits System.Web.UI.Page
    Dim DBconnection As New SqlConnection(ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
    Dim cmd As New SqlCommand
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The id is read once: its encoded form is displayed, and the raw value is passed to the
        ' reply query as @IssueID.
        Dim issueId As String = Request.QueryString("id")
        lblId.Text = Server.HtmlEncode(issueId)
        txtSubject.Text = Server.HtmlEncode(Request.QueryString("subject"))
        txtDes.Text = Server.HtmlEncode(Request.QueryString("description"))
        txtAuthor.Text = Server.HtmlEncode(Request.QueryString("Author"))
        txtDate.Text = Server.HtmlEncode(Request.QueryString("date"))
        DBconnection.Open()
        Try
            cmd.Connection = DBconnection
            cmd.CommandText = "Select * from IssueReply Where IssueID = @IssueID"
            cmd.Parameters.AddWithValue("@IssueID", issueId)
            Repeater1.DataSource = cmd.ExecuteReader
            Repeater1.DataBind()
        Finally
            DBconnection.Close()
        End Try
    End Sub

End Class
End Namespace
