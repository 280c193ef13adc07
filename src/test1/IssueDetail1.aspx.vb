' Shows one issue and lets the user reply to it. Header fields come from HTML-encoded query-string
' values, and Repeater1 lists the IssueReply rows for that id. Page_Load then computes number, the
' next reply Id, on every request, the reply postback included, so it is ready when btnReply_Click
' runs. A saved reply reloads the same URL so the new reply is listed.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Namespace test1
Public Class IssueDetail1
    Inherits System.Web.UI.Page
    Dim DBconnection As New SqlConnection(ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
    Dim cmd As New SqlCommand
    Dim number As Integer
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The id is read once and used both for the encoded label and, in raw form, as the
        ' @IssueID parameter for the reply query.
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
        ' The same command object is reused; setting a new CommandText leaves the earlier @IssueID
        ' parameter attached, which this max query does not reference.
        cmd.Connection = DBconnection
        DBconnection.Open()
        cmd.CommandText = "Select Max(Id) from IssueReply"
        ' An empty IssueReply gives DBNull and number 1; a max of 12 gives 13. The count spans
        ' every issue's replies.
        If IsDBNull(cmd.ExecuteScalar()) Then
            number = 1

        Else
            number = cmd.ExecuteScalar + 1
        End If
        DBconnection.Close()
    End Sub

    Private Sub btnReply_Click(sender As Object, e As System.EventArgs) Handles btnReply.Click
        If Page.IsValid Then
            Dim sqlQuery As String = String.Empty
            sqlQuery += "INSERT INTO IssueReply (Id,Message, PersonReply, DateReply,IssueID) "
            ' Inside the insert, MAX(Id) is NULL only when IssueReply has no rows, and only then
            ' is @Id used; otherwise the Id is the table's max plus one.
            sqlQuery += "SELECT COALESCE(MAX(Id) + 1, @Id),@Message,@PersonReply, @DateReply,@IssueID FROM IssueReply"

            Using DBconnection
                Using command As New SqlCommand()
                    With command
                        .Connection = DBconnection
                        .CommandType = System.Data.CommandType.Text
                        .CommandText = sqlQuery
                        .Parameters.AddWithValue("@Id", number)
                        .Parameters.AddWithValue("@Message", txtMsg.Text)
                        .Parameters.AddWithValue("@PersonReply", User.Identity.Name)
                        .Parameters.AddWithValue("@DateReply", DateTime.Now)
                        .Parameters.AddWithValue("@IssueID", Request.QueryString("id"))


                    End With

                    Try
                        DBconnection.Open()
                        command.ExecuteNonQuery()
                        Response.Write("<script language=""javascript"">alert('Reply success!');</script>")
                        ''Reply submited
                        txtMsg.Text = ""
                        ' Reloading the same raw URL keeps the query-string header and re-runs
                        ' Page_Load, so Repeater1 shows the new reply. The redirect ends the
                        ' response, and Finally still closes the connection.
                        Response.Redirect(Request.RawUrl)
                    Catch ex As SqlException
                        ErrorMessage.Text = ex.Message
                    Finally
                        '' always close db connection

                        DBconnection.Close()
                    End Try

                End Using
            End Using
        End If
    End Sub
End Class
End Namespace
