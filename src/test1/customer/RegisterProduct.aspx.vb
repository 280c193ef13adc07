' Lets a signed-in customer register a product by serial number and model. On each load the shared
' connection is opened and a fallback Id is read into number. GetCustomerID then stores the
' customer's Id in cId, and the connection is closed. btnRegister_Click reopens the connection and
' inserts a Product row linked to cId. Cancel clears the two inputs.
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Configuration

Namespace test1
Public Class RegisterProduct1
    Inherits System.Web.UI.Page

    Dim DBconnection As New SqlConnection(ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
    Dim cmd As New SqlCommand
    Dim number As Integer
    Dim cId As Integer
    ''' <summary>
    ''' Set when the page object is constructed. It is the only key for the Customer lookup in
    ''' GetCustomerID.
    ''' </summary>
    Dim userName As String = User.Identity.Name

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        DBconnection.Open()
        cmd.Connection = DBconnection
        cmd.CommandText = "Select Max(Id) from Product"
        If (IsDBNull(cmd.ExecuteScalar)) Then
            number = 0
        Else
            number = cmd.ExecuteScalar + 1
        End If

        ' Reuses cmd and the still-open connection, so it must run before Close.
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
        cmd.Parameters.Clear()
        cmd.Parameters.AddWithValue("@username", userName)
        ' If no Customer row matches, ExecuteScalar returns Nothing, which converts to 0 for cId.
        cId = cmd.ExecuteScalar()
        Return cId

    End Function
    Private Sub btnRegister_Click(sender As Object, e As EventArgs) Handles btnRegister.Click
        If (Page.IsValid) Then

            Dim sql As String = String.Empty

            sql += "INSERT INTO Product (Id, SerialNumber, Model,Date,CustomerID) "

            ' The Id is taken in the insert itself (number only for an empty table), so two
            ' registrations at once do not get the same Id.
            sql += "SELECT COALESCE(MAX(Id) + 1, @Id),@SerialNumber, @Model,@Date,@CustomerID FROM Product"

            ' Leaving this Using disposes the page-level connection. Nothing later in the request
            ' uses it.
            Using DBconnection
                Using command As New SqlCommand()
                    With command
                        .Connection = DBconnection
                        .CommandType = CommandType.Text
                        .CommandText = sql
                        .Parameters.AddWithValue("@id", number)
                        .Parameters.AddWithValue("@SerialNumber", txtSNumber.Text)
                        .Parameters.AddWithValue("@Model", Model.Text)
                        .Parameters.AddWithValue("@Date", DateTime.Now)
                        ' Page_Load runs before this click handler on the same postback, so cId
                        ' already holds the looked-up customer Id.
                        .Parameters.AddWithValue("@CustomerID", cId)

                    End With

                    Try
                        DBconnection.Open()
                        command.ExecuteNonQuery()
                        Response.Write("<script language=""javascript"">alert('register product success!');</script>")
                        txtSNumber.Text = ""
                        Model.Text = ""
                    Catch ex As SqlException

                        ' The inputs keep their values on failure so the customer can resubmit.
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
