' Registers a product under the signed-in customer. On every request, postbacks included,
' Page_Load opens the connection and works out the next product Id. It then looks up the
' customer's Id through the same command and closes the connection. btnRegister_Click uses those
' two values in an insert that takes its Id from the table whenever rows exist. Cancel only
' empties the two entry boxes.
Imports System.Data.SqlClient
Imports System.Configuration

Namespace test1
Public Class RegisterProduct
    Inherits System.Web.UI.Page

    Dim DBconnection As New SqlConnection(ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
    Dim cmd As New SqlCommand
    ''' <summary>
    ''' Both are set in Page_Load and read by btnRegister_Click later in the same request.
    ''' </summary>
    Dim number, cId As Integer
    Dim userName As String = User.Identity.Name

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        DBconnection.Open()
        cmd.Connection = DBconnection
        cmd.CommandText = "Select Max(Id) from Product"

        ' An empty table gives DBNull, so the first Id is 0; with Max(Id) = 7 the query runs again
        ' and number becomes 8.
        If (IsDBNull(cmd.ExecuteScalar)) Then
            number = 0
        Else
            number = cmd.ExecuteScalar + 1
        End If
        ' Called before Close because GetCustomerID runs on this still-open connection and reuses
        ' cmd, replacing its text.
        GetCustomerID()
        DBconnection.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        txtSNumber.Text = ""
        Model.Text = ""
    End Sub

    Function GetCustomerID()
        cmd.Connection = DBconnection
        cmd.CommandText = "Select id from Customer where username=@username"
        cmd.Parameters.AddWithValue("@username", userName)
        ' With no matching Customer row ExecuteScalar returns Nothing, which converts to 0 for the
        ' Integer field.
        cId = cmd.ExecuteScalar
        Return cId
    End Function

    Private Sub btnRegister_Click(sender As Object, e As EventArgs) Handles btnRegister.Click
        If Page.IsValid Then
            Dim mySQL As String = String.Empty
            mySQL &= "INSERT INTO Product (Id, SerialNumber, Model,Date,CustomerID) "
            ' MAX(Id) + 1 is computed inside the insert, so @Id (number) is used only when Product
            ' has no rows and then gives 0.
            mySQL &= "SELECT COALESCE(MAX(Id) + 1, @Id),@SerialNumber, @Model,@Date,@CustomerID FROM Product"
            ' Disposing this Using block also disposes the page-level connection, reopened below.
            Using DBconnection
                Using command As New SqlCommand
                    With command
                        .Connection = DBconnection
                        .CommandType = CommandType.Text
                        .CommandText = mySQL
                        .Parameters.AddWithValue("@id", number)
                        .Parameters.AddWithValue("@SerialNumber", txtSNumber.Text)
                        .Parameters.AddWithValue("@Model", Model.Text)
                        .Parameters.AddWithValue("@Date", DateTime.Now)
                        .Parameters.AddWithValue("@CustomerID", cId)
                    End With
                    Try
                        DBconnection.Open()
                        command.ExecuteNonQuery()
                        Response.Write("<script language=""javascript"">alert('register product success!');</script>")
                        txtSNumber.Text = ""
                        Model.Text = ""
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
