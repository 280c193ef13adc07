' Lists every issue, whatever its status. Each load reads the whole Issue table into the issues
' control.
Imports System.Web
Imports System.Web.Security
Imports System.Data.SqlClient
Imports System.Configuration
Namespace test1
Public Class IssueAllList
    Inherits System.Web.UI.Page
    Dim DBconnection As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
    Dim cmd As New SqlCommand()

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        DBconnection.Open()
        cmd.Connection = DBconnection
        cmd.CommandText = "Select * from Issue"
        ' DataBind reads the whole reader before the connection is closed below.
        issues.DataSource = cmd.ExecuteReader()
        issues.DataBind()
        DBconnection.Close()
    End Sub

End Class
End Namespace
