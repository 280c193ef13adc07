' Staff page that adds a question and solution to the FAQ table. Page_Load reads Max(Id) into
' number as a fallback Id. btnSave_Click then inserts one row with the current time. Cancel only
' clears the two text boxes.
Imports System.Data.SqlClient
Imports System.Configuration

Namespace test1
''' <summary>
''' Staff page for adding an FAQ entry. Page_Load runs on every request, including the Save
''' postback; the insert itself takes the next Id from the table.
''' </summary>
Public Class addFAQ
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared by Page_Load and btnSave_Click. Page_Load opens and closes it, and the click handler
    ''' later opens it again.
    ''' </summary>
    Dim DBconnection As New SqlConnection(ConfigurationManager.ConnectionStrings("DefaultConnection").ConnectionString)
    Dim cmd As New SqlCommand
    ''' <summary>
    ''' Fallback Id: 0 for an empty table, otherwise Max(Id)+1. The insert reaches it only through
    ''' COALESCE.
    ''' </summary>
    Dim number As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        DBconnection.Open()
        cmd.Connection = DBconnection
        cmd.CommandText = "Select Max(Id) from FAQ"

        ' MAX over an empty table yields NULL, which ExecuteScalar returns as DBNull, so the first
        ' Id is 0.
        If (IsDBNull(cmd.ExecuteScalar)) Then
            number = 0
        Else
            ' Example: existing Ids 1 to 7 give Max 7, so number becomes 8. The Object result is
            ' converted to Integer implicitly.
            number = cmd.ExecuteScalar + 1
        End If
        DBconnection.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        txtQuestion.Text = ""
        txtSolution.Text = ""
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If Page.IsValid Then
            Dim mySQL As String = String.Empty
            mySQL &= "INSERT INTO FAQ (Id,Question, Solution, DateUpdate) "
            ' The SELECT holds only an aggregate, so it yields exactly one row even on an empty
            ' table. COALESCE then falls back to @Id. Example: Ids 3 and 9 give 10, while no rows
            ' give number, which is 0.
            mySQL &= "SELECT COALESCE(MAX(Id) + 1, @Id),@Question,@Solution, @DateUpdate FROM FAQ"
            ' Disposing this Using block also disposes the page-level connection, reopened below.
            Using DBconnection
                Using command As New SqlCommand
                    With command
                        .Connection = DBconnection
                        .CommandType = CommandType.Text
                        .CommandText = mySQL
                        .Parameters.AddWithValue("@Id", number)
                        .Parameters.AddWithValue("@Question", txtQuestion.Text)
                        .Parameters.AddWithValue("@Solution", txtSolution.Text)
                        .Parameters.AddWithValue("@DateUpdate", DateTime.Now)
                    End With
                    Try
                        DBconnection.Open()
                        command.ExecuteNonQuery()
                        ' Written during the click event, so the script is output ahead of the
                        ' rendered page and the alert shows when the page loads.
                        Response.Write("<script language=""javascript"">alert('FAQ add success!');</script>")
                        txtQuestion.Text = ""
                        txtSolution.Text = ""
                    Catch ex As SqlException
                        ' On a database error the text boxes keep their input so the user can save
                        ' again.
                        ErrorMessage.Text = ex.Message
                    Finally
                        DBconnection.Close()
                    End Try
                End Using
            End Using
        End If
    End Sub
End Class
End Namespace
