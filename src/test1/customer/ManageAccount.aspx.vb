Imports System.Web.Security
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Configuration

Namespace test1
Public Class ManageAccount
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each request builds a fresh page and connection. Page_Load opens and closes it, and
    ''' btnSave_Click opens it again and closes it in its Finally.
    ''' </summary>
    Dim DBconnection As New SqlConnection(ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
    Dim cmd As New SqlCommand
    Dim number As Integer

    ''' <summary>
    ''' Runs on every request, postbacks included, so btnSave_Click always has the Id worked out
    ''' during that same request.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        DBconnection.Open()
        cmd.Connection = DBconnection
        cmd.CommandText = "Select Max(Id) from Customer"
        ' Max(Id) over an empty table is NULL, so the first customer gets Id 0. Otherwise the next
        ' Id is the highest plus one, e.g. 41 gives 42.
        If (IsDBNull(cmd.ExecuteScalar)) Then
            number = 0
        Else
            number = cmd.ExecuteScalar + 1
        End If
        DBconnection.Close()

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If (Page.IsValid) Then

            Dim sql As String = String.Empty

            ' A user who already has a Customer row gets it updated; otherwise a row is inserted,
            ' its Id taken in the insert itself (number only for an empty table).
            sql += "UPDATE Customer SET FirstName=@FirstName, LastName=@LastName, Address=@Address, Phone=@Phone WHERE UserName=@UserName; "

            sql += "INSERT INTO Customer (Id,FirstName, LastName, Address,Phone,Email,UserName) "

            sql += "SELECT (SELECT COALESCE(MAX(Id) + 1, @Id) FROM Customer),@FirstName, @LastName,@Address,@Phone,@Email,@UserName "

            sql += "WHERE NOT EXISTS (SELECT * FROM Customer WHERE UserName=@UserName)"

            ' Opens the connection again and disposes it afterwards.
            Using DBconnection
                Using command As New SqlCommand()
                    With command
                        .Connection = DBconnection
                        .CommandType = CommandType.Text
                        .CommandText = sql
                        .Parameters.AddWithValue("@Id", number)
                        .Parameters.AddWithValue("@FirstName", txtFname.Text)
                        .Parameters.AddWithValue("@LastName", txtLname.Text)
                        .Parameters.AddWithValue("@Address", txtAddress.Text)
                        .Parameters.AddWithValue("@Phone", txtPhone.Text)
                        ' The email comes from the Membership record for the signed-in name, not
                        ' from the form.
                        .Parameters.AddWithValue("@Email", userEmail(User.Identity.Name))
                        .Parameters.AddWithValue("@UserName", User.Identity.Name)

                    End With

                    Try
                        DBconnection.Open()
                        command.ExecuteNonQuery()
                        Response.Write("<script language=""javascript"">alert('Update Profile success!');</script>")

                    Catch ex As SqlException

                        ErrorMessage.Text = ex.Message

                    Finally
                        DBconnection.Close()
                    End Try
                End Using
            End Using

        End If

    End Sub
    ''' <summary>
    ''' Looks up the Membership user by name and returns that user's stored email.
    ''' </summary>
    Public Shared Function userEmail(ByVal userName As String) As String
        Return Membership.GetUser(userName).Email
    End Function


End Class
End Namespace
