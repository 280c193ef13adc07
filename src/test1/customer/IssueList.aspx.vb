' Shows signed-in users only their own open issues. The query keeps rows with Status 'Open' whose
' Author equals User.Identity.Name, the same value the add-issue pages store as Author. The reader
' is bound to issues before the connection closes.
Imports System.Web
Imports System.Web.UI
Imports System.Configuration
Imports System.Data.SqlClient

Namespace test1
Public Class IssueList1
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim DBconnection As New SqlConnection(ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
        Dim cmd As New SqlCommand
        DBconnection.Open()
        cmd.Connection = DBconnection
        cmd.CommandText = "Select * from Issue Where Status='Open'And Author=@Author"
        cmd.Parameters.AddWithValue("@Author", User.Identity.Name)

        issues.DataSource = cmd.ExecuteReader
        issues.DataBind()
        DBconnection.Close()

    End Sub

End Class
End Namespace
