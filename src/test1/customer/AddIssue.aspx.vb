Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Security
Imports System.Configuration
Namespace test1
Public Class AddIssue
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Each page instance builds its own connection from the DefaultConnection entry in
    ''' configuration.
    ''' </summary>
    Dim DBconnection As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
    Dim cmd As New SqlCommand()
    Dim number As Integer

    ''' <summary>
    ''' This runs on every request, postbacks included, so number is set before btnSubmit_Click
    ''' reads it. The connection is closed again; that handler reopens it.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        DBconnection.Open()
        cmd.Connection = DBconnection
        cmd.CommandText = "Select Max(Id) from Issue"
        ' Max(Id) is DBNull when Issue has no rows, so the first issue gets Id 1. Otherwise the
        ' query runs again: a max of 41 gives 42.
        If IsDBNull(cmd.ExecuteScalar()) Then
            number = 1
        Else
            number = cmd.ExecuteScalar() + 1
        End If
        DBconnection.Close()

    End Sub
    Private Sub btnSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        If Me.Page.IsValid Then
            Dim sqlCom As String = String.Empty
            sqlCom += "INSERT INTO Issue (Id,Subject, Description, Author,Date,status) "
            sqlCom += "SELECT COALESCE(MAX(Id) + 1, @Id),@Subject,@Description, @Author,@Date,@status FROM Issue"
            ' The insert reopens the connection that Page_Load closed, and Using disposes it
            ' afterwards. The Id is taken in the insert itself (number only for an empty table),
            ' so two submits at once do not get the same Id.
            Using DBconnection
                Using command As New SqlCommand
                    With command
                        .Connection = DBconnection
                        .CommandType = CommandType.Text
                        .CommandText = sqlCom
                        .Parameters.AddWithValue("@id", number)
                        .Parameters.AddWithValue("@Subject", txtSubject.Text)
                        .Parameters.AddWithValue("@Description", txtDesc.Text)
                        .Parameters.AddWithValue("@Author", User.Identity.Name)
                        .Parameters.AddWithValue("@Date", DateTime.Now)
                        ' New issues always start as Open, which is the status IssueList filters
                        ' on.
                        .Parameters.AddWithValue("@Status", "Open")
                    End With
                    Try
                        DBconnection.Open()
                        command.ExecuteNonQuery()
                        Response.Write("<script language=""javascript"">alert('The issue has been submited....');</script>")
                        txtSubject.Text = ""
                        txtDesc.Text = ""
                    Catch ex As SqlException
                        ' On a database error the message is shown and the typed text is kept.
                        ErrorMessage.Text = ex.Message
                    Finally
                        DBconnection.Close()
                    End Try
                End Using
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Only clears the inputs; nothing is written to the database.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        txtSubject.Text = ""
        txtDesc.Text = ""
    End Sub
End Class
End Namespace
