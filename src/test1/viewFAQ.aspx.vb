' Shows the FAQ rows whose question exactly equals the question query value, binding them to
' Repeater1.
Imports System.Data.SqlClient
Imports System.Configuration

Namespace test1
Public Class viewFAQ
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Question As String = Request.QueryString("question")
        Dim DBconnection As New SqlConnection(ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
        Dim cmd As New SqlCommand
        DBconnection.Open()
        Try
            cmd.Connection = DBconnection
            cmd.CommandText = "Select * from FAQ where question=@question"
            ' A missing query value becomes an empty string, so the parameter always has a value.
            cmd.Parameters.AddWithValue("@question", If(Question, String.Empty))
            Repeater1.DataSource = cmd.ExecuteReader
            Repeater1.DataBind()
        Finally
            ' Runs after DataBind has consumed the reader, and also when the query or binding
            ' throws.
            DBconnection.Close()
        End Try

    End Sub
End Class
End Namespace
