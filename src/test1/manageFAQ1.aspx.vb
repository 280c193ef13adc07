' ASP.NET page class whose load handler is empty, so loading the page runs none of its own code.
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient

Namespace test1
Public Class manageFAQ1
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on each request through Handles Me.Load, but binds no data.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
End Namespace
