Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Configuration

Namespace test1
Public Class IssueView1
    Inherits System.Web.UI.Page


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        lblId.Text = Request.QueryString("id")
        txtSubject.Text = Request.QueryString("subject")
        txtDes.Text = Request.QueryString("description")
        txtAuthor.Text = Request.QueryString("Author")
        txtDate.Text = Request.QueryString("date")

        ' create new database connection
        Dim DBconnection As New SqlConnection(ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)

        ' create a new sql command
        Dim cmd As New SqlCommand

        ' open database connection
        DBconnection.Open()

        cmd.Connection = DBconnection
        cmd.CommandText = "Select * from IssueReply Where IssueID = @IssueID"
        cmd.Parameters.AddWithValue("@IssueID", lblId.Text)

        Repeater1.DataSource = cmd.ExecuteReader
        Repeater1.DataBind()

        DBconnection.Close()
    End Sub

End Class
End Namespace
