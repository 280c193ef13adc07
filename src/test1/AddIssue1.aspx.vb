' Lets a signed-in user file a new issue. Every request first reads the current highest Issue Id
' into number. A valid submit then inserts one Issue row with status Open, the typed subject and
' description, the user's name and the current time. The single connection field is opened and
' closed in Page_Load, then reopened by the submit handler, which disposes it through Using.
' Cancel only empties the two text boxes.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Namespace test1
Public Class AddIssue1
    Inherits System.Web.UI.Page
    Dim DBconnection As New SqlConnection(ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
    Dim cmd As New SqlCommand
    Dim number As Integer
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        DBconnection.Open()
        cmd.Connection = DBconnection
        cmd.CommandText = "Select Max(Id) from Issue"
        ' Max(Id) over an empty table is DBNull, so number becomes 1; otherwise the scalar is
        ' fetched a second time and incremented, so a max of 41 gives 42.
        If IsDBNull(cmd.ExecuteScalar()) Then
            number = 1

        Else
            number = cmd.ExecuteScalar + 1
        End If
        DBconnection.Close()
    End Sub

    Private Sub btnSubmit_Click(sender As Object, e As System.EventArgs) Handles btnSubmit.Click
        If Page.IsValid Then
            Dim sqlQuery As String = String.Empty
            sqlQuery += "INSERT INTO Issue (Id,Subject, Description, Author,Date,status) "
            ' The Id is worked out inside the insert. The aggregate SELECT yields one row even
            ' when Issue is empty: then MAX(Id) is NULL and COALESCE falls back to @Id, which is
            ' number. When rows exist, number is ignored and the row gets the current max plus
            ' one.
            sqlQuery += "SELECT COALESCE(MAX(Id) + 1, @Id),@Subject,@Description, @Author,@Date,@status FROM Issue"

            Using DBconnection
                Using command As New SqlCommand()
                    With command
                        .Connection = DBconnection
                        .CommandType = System.Data.CommandType.Text
                        .CommandText = sqlQuery
                        .Parameters.AddWithValue("@id", number)
                        .Parameters.AddWithValue("@Subject", txtSubject.Text)
                        .Parameters.AddWithValue("@Description", txtDesc.Text)
                        .Parameters.AddWithValue("@Author", User.Identity.Name)
                        .Parameters.AddWithValue("@Date", DateTime.Now)
                        .Parameters.AddWithValue("@Status", "Open")
                    End With

                    Try
                        DBconnection.Open()
                        command.ExecuteNonQuery()
                        Response.Write("<script language=""javascript"">alert('The issue has been submited....');</script>")
                        ''Issue submited
                        txtSubject.Text = ""
                        txtDesc.Text = ""
                    Catch ex As SqlException
                        ' The typed subject and description stay in their boxes, so the user can
                        ' submit again after reading the message.
                        ErrorMessage.Text = ex.Message
                    Finally
                        '' always close db connection

                        DBconnection.Close()
                    End Try

                End Using
            End Using
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        txtSubject.Text = ""
        txtDesc.Text = ""

    End Sub

End Class
End Namespace
