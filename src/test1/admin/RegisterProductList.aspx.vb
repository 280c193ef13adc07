' Admin page that lists every product with its owner's first and last name on each load. Products
' with no matching customer are left out by the inner join.
Imports System.Data.SqlClient
Imports System.Configuration

Namespace test1
Public Class RegisterProductList
    Inherits System.Web.UI.Page
    Dim DBconnection As New SqlConnection(ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
    Dim cmd As New SqlCommand

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        DBconnection.Open()
        cmd.Connection = DBconnection
        cmd.CommandText = "Select Product.Model,product.SerialNumber,Product.Date, Customer.FirstName,Customer.LastName from Product inner join Customer on Product.CustomerID=Customer.Id"
        ' DataBind reads the whole reader, so the connection must stay open until after this call.
        products.DataSource = cmd.ExecuteReader
        products.DataBind()
        DBconnection.Close()
    End Sub
End Class
End Namespace
