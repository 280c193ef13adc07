' Issue detail page with a reply form. Page_Load fills the header from HTML-encoded query-string
' values and binds the issue's IssueReply rows to Repeater1. It then reopens the connection to set
' number to one past the highest reply Id. btnReply_Click runs after Page_Load on the postback. It
' inserts a reply tied to the id query value, then reloads the page, or shows the SQL error and
' keeps the message text.
Imports System.Web.Security
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Configuration
Namespace test1
Public Class IssueDetail2
    Inherits System.Web.UI.Page

    Private DBconnection As New SqlConnection(ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
    Private cmd As New SqlCommand
    Dim number As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Every header value is HTML-encoded before display; an absent query key is shown as empty
        ' text.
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

            Repeater1.DataSource = cmd.ExecuteReader
            Repeater1.DataBind()
        Finally
            DBconnection.Close()
        End Try

        ' The first connection use ended in Finally, so it is reopened here for a separate lookup
        ' of the next reply Id.
        cmd.Connection = DBconnection
        DBconnection.Open()
        cmd.CommandText = "Select Max(Id) from IssueReply"
        ' DBNull means no replies exist anywhere yet, so number is 1; otherwise a max of 20 gives
        ' 21 from a repeated scalar call.
        If IsDBNull(cmd.ExecuteScalar()) Then
            number = 1
        Else
            number = cmd.ExecuteScalar() + 1
        End If
        DBconnection.Close()

    End Sub

    Private Sub btnReply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReply.Click
        Dim sSQL As String = String.Empty

        sSQL += "INSERT INTO IssueReply (Id,Message, PersonReply, DateReply,IssueID) "
        ' number is only a fallback: COALESCE picks it when MAX(Id) is NULL, which is the
        ' empty-table case.
        sSQL += "SELECT COALESCE(MAX(Id) + 1, @Id),@Message,@PersonReply, @DateReply,@IssueID FROM IssueReply"

        ' The insert runs only when the page validators pass; otherwise nothing is written and no
        ' message is set.
        If Page.IsValid Then
            Using DBconnection
                Using command = New SqlCommand
                    With command

                        .Connection = DBconnection
                        .CommandType = CommandType.Text
                        .CommandText = sSQL
                        .Parameters.AddWithValue("@Id", number)
                        .Parameters.AddWithValue("@Message", txtMsg.Text)
                        .Parameters.AddWithValue("@PersonReply", User.Identity.Name)
                        .Parameters.AddWithValue("@DateReply", Date.Now)
                        .Parameters.AddWithValue("@IssueID", Request.QueryString("id"))

                    End With

                    Try
                        ' database exceptions always handled with a Try...Catch block
                        DBconnection.Open()
                        command.ExecuteNonQuery()
                        Response.Write("<script language=""javascript"">alert('Reply success!');</script>")
                        txtMsg.Text = ""
                        ' The redirect to Request.RawUrl keeps the original query string, so the
                        ' header and reply list are rebuilt for the same issue.
                        Response.Redirect(Request.RawUrl)

                    Catch objException As SqlException
                        ErrorMessage.Text = objException.Message
                    Finally
                        ' always close database
                        DBconnection.Close()
                    End Try
                End Using
            End Using
        End If
    End Sub
End Class
End Namespace
