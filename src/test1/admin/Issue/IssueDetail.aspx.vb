Imports System.Web
Imports System.Web.Security
Imports System.Data.SqlClient
Imports System.Configuration
Namespace test1
Public Class IssueDetail
    Inherits System.Web.UI.Page
    Dim DBconnection As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
    Dim cmd As New SqlCommand()
    Dim number As Integer
    ''' <summary>
    ''' This runs on every request, including the reply postback, so number is ready before
    ''' btnReply_Click uses it.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Header fields come only from the query string and are HTML-encoded for display.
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
            ' Binding must finish before the close below, since closing the connection also closes the
            ' reader.
            Repeater1.DataSource = cmd.ExecuteReader()
            Repeater1.DataBind()
        Finally
            DBconnection.Close()
        End Try

        ' The connection is reopened for the max query and closed again; btnReply_Click reopens
        ' it for the insert.
        cmd.Connection = DBconnection
        DBconnection.Open()
        cmd.CommandText = "Select Max(Id) from IssueReply"
        ' An empty IssueReply gives DBNull and Id 1; a max of 7 gives 8. Ids count across all
        ' issues, not per issue.
        If IsDBNull(cmd.ExecuteScalar()) Then
            number = 1
        Else
            number = cmd.ExecuteScalar() + 1
        End If
        DBconnection.Close()

    End Sub

    Private Sub btnReply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReply.Click
        If Me.Page.IsValid Then
            Dim sqlCom As String = String.Empty
            sqlCom += "INSERT INTO IssueReply (Id,Message, PersonReply, DateReply,IssueID) "
            ' The Id is taken in the insert itself (number only for an empty table), so two
            ' replies at once do not get the same Id.
            sqlCom += "SELECT COALESCE(MAX(Id) + 1, @Id),@Message,@PersonReply, @DateReply,@IssueID FROM IssueReply"
            Using DBconnection
                Using command As New SqlCommand
                    With command
                        .Connection = DBconnection
                        .CommandType = CommandType.Text
                        .CommandText = sqlCom
                        .Parameters.AddWithValue("@Id", number)
                        .Parameters.AddWithValue("@Message", txtMsg.Text)
                        .Parameters.AddWithValue("@PersonReply", User.Identity.Name)
                        .Parameters.AddWithValue("@DateReply", DateTime.Now)
                        ' The reply is tied to the issue named by the id query value.
                        .Parameters.AddWithValue("@IssueID", Request.QueryString("id"))
                    End With
                    Try
                        DBconnection.Open()
                        command.ExecuteNonQuery()
                        Response.Write("<script language=""javascript"">alert('Reply success!');</script>")
                        txtMsg.Text = ""
                        ' Only a saved reply reloads the same URL, which keeps the query-string
                        ' header and lets the repeater list the new reply; a browser refresh then
                        ' does not resend the form. A failure stays on the page with its message.
                        Response.Redirect(Request.RawUrl)

                    Catch ex As SqlException
                        ErrorMessage.Text = ex.Message
                    Finally
                        DBconnection.Close()
                    End Try
                End Using
            End Using
        End If
    End Sub
End Class
End Namespace
