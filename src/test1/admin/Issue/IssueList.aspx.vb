' Lists only issues whose Status is 'Open', rebuilt on every load. IssueClose sets Status to
' 'Close' and redirects here, so a closed issue is left off.
Imports System.Web
Imports System.Web.Security
Imports System.Data.SqlClient
Imports System.Configuration
Namespace test1
Public Class IssueList
    Inherits System.Web.UI.Page
    Dim DBconnection As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
    Dim cmd As New SqlCommand()

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        DBconnection.Open()
        cmd.Connection = DBconnection
        cmd.CommandText = "Select * from Issue Where Status='Open'"
        issues.DataSource = cmd.ExecuteReader()
        issues.DataBind()
        DBconnection.Close()
    End Sub

End Class
End Namespace
