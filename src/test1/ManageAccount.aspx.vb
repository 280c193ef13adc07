Imports System.Web.Security
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Configuration

Namespace test1
Public Class ManageAccount
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each request builds a fresh page and connection. Page_Load opens it, and the Finally in
    ''' btnSave_Click closes it.
    ''' </summary>
    Dim DBconnection As New SqlConnection(ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
    Dim cmd As New SqlCommand
    Dim number As Integer

    ''' <summary>
    ''' Runs on every request, postbacks included, so btnSave_Click always uses the Id worked out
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

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If (Page.IsValid) Then

            Dim CommandText As [String] = [String].Empty

            CommandText += "INSERT INTO Customer (Id,FirstName, LastName, Address,Phone,Email,UserName) "

            CommandText += "VALUES (@Id,@FirstName, @LastName,@Address,@Phone,@Email,@UserName)"

            ' Disposes the connection that Page_Load opened. Load always fires before the button's
            ' click event, so it is open here.
            Using DBconnection
                Using cmd As New SqlCommand()
                    With cmd
                        .Connection = DBconnection
                        .CommandType = CommandType.Text
                        .CommandText = CommandText
                        .Parameters.AddWithValue("@Id", number)
                        .Parameters.AddWithValue("@FirstName", txtFname.Text)
                        .Parameters.AddWithValue("@LastName", txtLname.Text)
                        .Parameters.AddWithValue("@Address", txtAddress.Text)
                        .Parameters.AddWithValue("@Phone", txtPhone.Text)
                        ' The email comes from the Membership record for the signed-in name, not
                        ' from the form.
                        .Parameters.AddWithValue("@Email", userEmail(User.Identity.Name.ToString()))
                        .Parameters.AddWithValue("@UserName", User.Identity.Name)

                    End With

                    Try
                        cmd.ExecuteNonQuery()
                        Response.Write("<script language=""javascript"">alert('Update Profile success!');</script>")

                    Catch ex As SqlException

                        ErrorMessage.Text = ex.Message.ToString()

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
    Public Shared Function userEmail(ByVal sUt As String) As [String]
        Dim usercurrent As MembershipUser = System.Web.Security.Membership.GetUser(sUt)
        Return usercurrent.Email.ToString()
    End Function


End Class
End Namespace
