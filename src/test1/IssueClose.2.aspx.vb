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

        lblId.Text = Request.QueryString("id")
        txtSubject.Text = Request.QueryString("subject")
        txtDes.Text = Request.QueryString("description")
        txtAuthor.Text = Request.QueryString("Author")
        txtDate.Text = Request.QueryString("date")

        DBconnection.Open()

        cmd.Connection = DBconnection
        cmd.CommandText = "Select * from IssueReply Where IssueID = @IssueID"
        cmd.Parameters.AddWithValue("@IssueID", lblId.Text)

        Repeater2.DataSource = cmd.ExecuteReader
        Repeater2.DataBind()

        DBconnection.Close()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        DBconnection.Open()

        cmd.Connection = DBconnection
        cmd.CommandText = "Update Issue Set Status = 'Close' where id= @Id"
        cmd.Parameters.AddWithValue("@Id", lblId.Text)

        cmd.ExecuteReader()

        Response.Redirect("~/admin/Issue/IssueList.aspx")
    End Sub

End Class
End Namespace
