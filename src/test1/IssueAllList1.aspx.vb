' Lists every Issue row, whatever its status, by binding a data reader straight to the issues
' control. Binding happens before the close, since closing the connection also closes the reader.
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Configuration


Namespace test1
Public Class IssueAllList1
    Inherits System.Web.UI.Page

    Private DBconnection As New SqlConnection(ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
    Private cmd As New SqlCommand


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        DBconnection.Open()

        cmd.Connection = DBconnection
        cmd.CommandText = "Select * from Issue"


        issues.DataSource = cmd.ExecuteReader
        issues.DataBind()

        DBconnection.Close()

    End Sub
End Class
End Namespace
