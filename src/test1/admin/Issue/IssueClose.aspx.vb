' Shows one issue and its replies, and lets the user close it. Page_Load fills the header fields
' from the query string and binds the replies for that id. btnClose_Click sets the issue's Status
' to 'Close' and redirects to IssueList, which shows only open issues, so the closed issue then
' leaves that list. Both handlers share one connection and one command, and each opens and closes
' the connection within its own call.
Imports System.Data.SqlClient
Imports System.Configuration
Namespace test1
Public Class IssueClose
    Inherits System.Web.UI.Page
    Dim DBconnection As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
    Dim cmd As New SqlCommand()
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' These fields come from the query string, not the database, so they show whatever the
        ' link carried.
        lblId.Text = Server.HtmlEncode(Request.QueryString("id"))
        txtSubject.Text = Server.HtmlEncode(Request.QueryString("subject"))
        txtDes.Text = Server.HtmlEncode(Request.QueryString("description"))
        txtAuthor.Text = Server.HtmlEncode(Request.QueryString("Author"))
        txtDate.Text = Server.HtmlEncode(Request.QueryString("date"))

        DBconnection.Open()
        Try
            cmd.Connection = DBconnection
            cmd.CommandText = "Select * from IssueReply Where IssueID = @IssueID"
            cmd.Parameters.AddWithValue("@IssueID", Request.QueryString("id"))
            Repeater2.DataSource = cmd.ExecuteReader()
            Repeater2.DataBind()
        Finally
            DBconnection.Close()
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        DBconnection.Open()
        cmd.Connection = DBconnection
        cmd.CommandText = "Update Issue Set Status = 'Close' where id = @Id"
        cmd.Parameters.AddWithValue("@Id", Request.QueryString("id"))
        cmd.ExecuteReader()
        DBconnection.Close()

        Response.Redirect("~/admin/Issue/IssueList.aspx")

    End Sub


End Class
End Namespace
