' Read-only view of an issue. Header fields come from HTML-encoded query-string values, and the
' IssueReply rows whose IssueID equals the id query value are bound to Repeater1. There is no
' reply form or Id lookup, and the connection and command live only inside Page_Load.
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Configuration

Namespace test1
Public Class IssueView1
    Inherits System.Web.UI.Page


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        lblId.Text = Server.HtmlEncode(Request.QueryString("id"))
        txtSubject.Text = Server.HtmlEncode(Request.QueryString("subject"))
        txtDes.Text = Server.HtmlEncode(Request.QueryString("description"))
        txtAuthor.Text = Server.HtmlEncode(Request.QueryString("Author"))
        txtDate.Text = Server.HtmlEncode(Request.QueryString("date"))

        ' create new database connection
        Dim DBconnection As New SqlConnection(ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)

        ' create a new sql command
        Dim cmd As New SqlCommand

        ' open database connection
        DBconnection.Open()
        Try
            cmd.Connection = DBconnection
            cmd.CommandText = "Select * from IssueReply Where IssueID = @IssueID"
            cmd.Parameters.AddWithValue("@IssueID", Request.QueryString("id"))

            Repeater1.DataSource = cmd.ExecuteReader
            Repeater1.DataBind()
        Finally
            ' Finally closes the connection even if the query or bind throws. Closing also ends
            ' the reader, so binding has to happen before it.
            DBconnection.Close()
        End Try
    End Sub

End Class
End Namespace
