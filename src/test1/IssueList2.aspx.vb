' Lists only issues whose Status is 'Open'. The connection and command are local to Page_Load, and
' the reader is bound to issues before the connection is closed.
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Configuration


Namespace test1
Public Class IssueList2
    Inherits System.Web.UI.Page


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' create new database connection
        Dim DBconnection As New SqlConnection(ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)

        ' create a new sql command
        Dim cmd As New SqlCommand

        ' open database connection
        DBconnection.Open()

        cmd.Connection = DBconnection
        ' The filter matches the exact text 'Open', the status the add-issue pages store.
        cmd.CommandText = "Select * from Issue Where Status='Open'"



        issues.DataSource = cmd.ExecuteReader
        issues.DataBind()

        DBconnection.Close()

    End Sub

End Class
End Namespace
