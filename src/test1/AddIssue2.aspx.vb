' Page for adding an issue. Page_Load runs on every request, the submit postback included, so
' number always holds the next Id before btnSubmit_Click reads it. The handler writes a single
' Issue row marked Open, authored by the current user and dated now, then clears the form. A SQL
' error is shown in ErrorMessage instead. Page_Load opens and closes the shared connection; the
' submit handler reopens it and disposes it at the end of its Using block.
Imports System.Web.Security
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Configuration

Namespace test1
Public Class AddIssue2
    Inherits System.Web.UI.Page
    Private DBconnection As New SqlConnection(ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
    Private cmd As New SqlCommand
    Dim number As Integer


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        DBconnection.Open()
        cmd.Connection = DBconnection
        cmd.CommandText = "Select Max(Id) from Issue"
        If IsDBNull(cmd.ExecuteScalar()) Then
            number = 1
        Else
            ' The second ExecuteScalar repeats the max query; its value plus one becomes number,
            ' for example 9 when the highest Id is 8.
            number = cmd.ExecuteScalar() + 1
        End If
        DBconnection.Close()
    End Sub
    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click

        ' The SQL text is built before the validity check, but it is only executed when validation
        ' passes.
        Dim sSQL As String = String.Empty

        sSQL += "INSERT INTO Issue (Id,Subject, Description, Author,Date,status) "
        ' COALESCE uses @Id only when MAX(Id) is NULL, which happens when Issue has no rows.
        ' Otherwise the new Id is the table's max plus one at the moment of insert, whatever
        ' number holds.
        sSQL += "SELECT COALESCE(MAX(Id) + 1, @Id),@Subject,@Description, @Author,@Date,@status FROM Issue"

        If Page.IsValid Then
            Using DBconnection
                Using command = New SqlCommand
                    With command

                        .Connection = DBconnection
                        .CommandType = CommandType.Text
                        .CommandText = sSQL

                        .Parameters.AddWithValue("@id", number)
                        .Parameters.AddWithValue("@Subject", txtSubject.Text)
                        .Parameters.AddWithValue("@Description", txtDesc.Text)
                        .Parameters.AddWithValue("@Author", User.Identity.Name)
                        .Parameters.AddWithValue("@Date", Date.Now)
                        .Parameters.AddWithValue("@Status", "Open")

                    End With

                    Try
                        ' database exceptions always handled with a Try...Catch block
                        DBconnection.Open()
                        ' On success the alert script is written into the response and both text
                        ' boxes are emptied; nothing is redirected.
                        command.ExecuteNonQuery()
                        Response.Write("<script language=""javascript"">alert('The issue has been submited....');</script>")
                        txtSubject.Text = ""
                        txtDesc.Text = ""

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


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        txtSubject.Text = ""
        txtDesc.Text = ""
    End Sub
End Class
End Namespace
