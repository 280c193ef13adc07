' Lists the signed-in user's products with the owner's name by joining Product to Customer on
' CustomerID and filtering on the customer's username. The reader is bound before the connection
' closes, since binding reads its rows, and this runs on every request.
Imports System.Data.SqlClient
Imports System.Configuration

Namespace test1
Public Class RegisterProductList1
    Inherits System.Web.UI.Page
    Dim DBconnection As New SqlConnection(ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
    Dim cmd As New SqlCommand


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        DBconnection.Open()

        cmd.Connection = DBconnection
        cmd.CommandText = "Select Product.Model,product.SerialNumber,Product.Date, Customer.FirstName,Customer.LastName from Product inner join Customer on Product.CustomerID=Customer.Id Where Customer.username=@username"
        cmd.Parameters.Clear()
        cmd.Parameters.AddWithValue("@username", User.Identity.Name)
        products.DataSource = cmd.ExecuteReader
        products.DataBind()
        DBconnection.Close()

    End Sub

End Class
End Namespace
