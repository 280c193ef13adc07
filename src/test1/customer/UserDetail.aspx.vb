' Shows the signed-in user's Customer row in a repeater and lets it be edited in place.
' BindRepeater fills the repeater only on the first request, and view state keeps the items after
' that. The item command handler swaps labels and text boxes for edit and cancel. For update it
' writes the text box values back, matched on both the row Id and the username, and then rebinds.
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web.UI.WebControls


Namespace test1
Public Class UserDetail
    Inherits System.Web.UI.Page

    Dim DBconnection As New SqlConnection(ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
    Dim cmd As New SqlCommand

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not Page.IsPostBack Then

            BindRepeater()

        End If

    End Sub

    Protected Sub BindRepeater()

        ' Opens only when closed, because the update path calls this while its own connection is
        ' still open.
        If DBconnection.State = ConnectionState.Closed Then
            DBconnection.Open()
        End If


        cmd.Connection = DBconnection
        cmd.CommandText = "Select * from customer Where username=@username"
        ' Clear drops any parameters left on the shared command so @username is added only once.
        cmd.Parameters.Clear()
        cmd.Parameters.AddWithValue("@username", User.Identity.Name)
        users.DataSource = cmd.ExecuteReader
        users.DataBind()
        DBconnection.Close()
    End Sub


    Private Sub users_ItemCommand(source As Object, e As RepeaterCommandEventArgs) Handles users.ItemCommand

        ' Edit and cancel only flip Visible on controls inside the clicked item, keeping two
        ' exclusive sets: labels with the Edit link, or text boxes with the Update and Cancel
        ' links.
        If e.CommandName = "edit" Then
            CType(e.Item.FindControl("lblFname"), Label).Visible = False
            CType(e.Item.FindControl("lblLname"), Label).Visible = False
            CType(e.Item.FindControl("lblAddress"), Label).Visible = False
            CType(e.Item.FindControl("lblPhone"), Label).Visible = False
            CType(e.Item.FindControl("txtFname"), TextBox).Visible = True
            CType(e.Item.FindControl("txtLname"), TextBox).Visible = True
            CType(e.Item.FindControl("txtAddress"), TextBox).Visible = True
            CType(e.Item.FindControl("txtPhone"), TextBox).Visible = True
            CType(e.Item.FindControl("lnkEdit"), LinkButton).Visible = False
            CType(e.Item.FindControl("lnkUpdate"), LinkButton).Visible = True
            CType(e.Item.FindControl("lnkCancel"), LinkButton).Visible = True
        End If

        If e.CommandName = "cancel" Then

            CType(e.Item.FindControl("lblFname"), Label).Visible = True
            CType(e.Item.FindControl("lblLname"), Label).Visible = True
            CType(e.Item.FindControl("lblAddress"), Label).Visible = True
            CType(e.Item.FindControl("lblPhone"), Label).Visible = True
            CType(e.Item.FindControl("txtFname"), TextBox).Visible = False
            CType(e.Item.FindControl("txtLname"), TextBox).Visible = False
            CType(e.Item.FindControl("txtAddress"), TextBox).Visible = False
            CType(e.Item.FindControl("txtPhone"), TextBox).Visible = False
            CType(e.Item.FindControl("lnkEdit"), LinkButton).Visible = True
            CType(e.Item.FindControl("lnkUpdate"), LinkButton).Visible = False
            CType(e.Item.FindControl("lnkCancel"), LinkButton).Visible = False
        End If

        If e.CommandName = "update" Then

            Dim Fname As String = CType(e.Item.FindControl("txtFname"), TextBox).Text
            Dim Lname As String = CType(e.Item.FindControl("txtLname"), TextBox).Text
            Dim Address As String = CType(e.Item.FindControl("txtAddress"), TextBox).Text
            Dim Phone As String = CType(e.Item.FindControl("txtPhone"), TextBox).Text
            ' The username condition limits the update to the signed-in user's row whatever Id the
            ' CommandArgument carries; matching nothing updates zero rows without raising an
            ' error.
            Dim sql As String = "Update customer set FirstName= @Fname, LastName=@Lname,Address=@Address,Phone=@Phone where Id=@id and username=@username"
            ' Opened before the Using block, which closes and disposes the connection when it
            ' ends.
            DBconnection.Open()

            Using DBconnection

                Dim update As New SqlCommand(sql, DBconnection)
                update.Parameters.AddWithValue("@Fname", Fname)
                update.Parameters.AddWithValue("@Lname", Lname)
                update.Parameters.AddWithValue("@Address", Address)
                update.Parameters.AddWithValue("@Phone", Phone)

                update.Parameters.AddWithValue("@Id", e.CommandArgument)
                update.Parameters.AddWithValue("@username", User.Identity.Name)



                Try
                    update.ExecuteNonQuery()
                    Response.Write("<script language=""javascript"">alert('User Information update success!');</script>")
                    ' Rebinding reads the saved values back and recreates the items, which returns
                    ' the row to its label view.
                    BindRepeater()

                Catch Ex As SqlException

                    ' The message is JavaScript-string-encoded so quotes in it cannot break the
                    ' alert script.
                    Response.Write("<script language=""javascript"">alert('" & HttpUtility.JavaScriptStringEncode(Ex.Message) & "');</script>")

                Finally

                    DBconnection.Close()

                End Try

            End Using

        End If


    End Sub

End Class
End Namespace
