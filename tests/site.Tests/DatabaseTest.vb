Imports System.Configuration
Imports System.Data.SqlClient
Imports System.IO
Imports NUnit.Framework

' The database paths the pages rest on, through SqlClient and Web.config's DefaultConnection as
' the pages use them (needs ./start-site.sh running).
<TestFixture>
Public Class DatabaseTest
    Private Shared Function Connect() As SqlConnection
        Dim dir = New DirectoryInfo(TestContext.CurrentContext.TestDirectory)
        While Not File.Exists(Path.Combine(dir.FullName, "src", "test1", "Web.config"))
            dir = dir.Parent
        End While
        Dim map As New ExeConfigurationFileMap With {.ExeConfigFilename = Path.Combine(dir.FullName, "src", "test1", "Web.config")}
        Dim config = ConfigurationManager.OpenMappedExeConfiguration(map, ConfigurationUserLevel.None)
        Dim con As New SqlConnection(config.ConnectionStrings.ConnectionStrings("DefaultConnection").ConnectionString)
        con.Open()
        Return con
    End Function

    ' AddIssue's insert: parameter names in another case than the SQL, text, int and datetime values.
    <Test>
    Public Sub InsertWithParametersIsReadBackTyped()
        Dim posted = New DateTime(2024, 5, 6, 7, 8, 9, 500)
        Using con = Connect()
            Try
                Dim cmd As New SqlCommand("INSERT INTO Issue (Id,Subject, Description, Author,Date,status) VALUES (@Id,@Subject,@Description, @Author,@Date,@status)", con)
                cmd.Parameters.AddWithValue("@id", -7)
                cmd.Parameters.AddWithValue("@Subject", "Drucker druckt nicht – 'Fehler'")
                cmd.Parameters.AddWithValue("@Description", New String("x"c, 5000))
                cmd.Parameters.AddWithValue("@Author", "carol")
                cmd.Parameters.AddWithValue("@Date", posted)
                cmd.Parameters.AddWithValue("@Status", "Open")
                Assert.AreEqual(1, cmd.ExecuteNonQuery())

                cmd = New SqlCommand("Select * from Issue Where Status='Open'And Author=@Author", con)
                cmd.Parameters.AddWithValue("@Author", "carol")
                Using r = cmd.ExecuteReader()
                    Assert.IsTrue(r.Read())
                    Assert.AreEqual(-7, r("Id"))
                    Assert.AreEqual("Drucker druckt nicht – 'Fehler'", r("Subject"))
                    Assert.AreEqual(5000, CStr(r("Description")).Length)
                    Assert.AreEqual(0, (CDate(r("Date")) - posted).TotalMilliseconds, 4)
                    Assert.IsFalse(r.Read())
                End Using
            Finally
                Call New SqlCommand("DELETE FROM Issue WHERE Id = -7", con).ExecuteNonQuery()
            End Try
        End Using
    End Sub

    ' The pages take the next Id from Max(Id), which over no rows must be DBNull.
    <Test>
    Public Sub MaxOverNoRowsIsDBNull()
        Using con = Connect()
            Dim cmd As New SqlCommand("Select Max(Id) from IssueReply Where IssueID = @IssueID", con)
            cmd.Parameters.AddWithValue("@IssueID", "-1")
            Assert.IsTrue(IsDBNull(cmd.ExecuteScalar()))
        End Using
    End Sub

    ' A database error must reach the page as SqlException (AddIssue, addFAQ show ex.Message).
    <Test>
    Public Sub DuplicateIdRaisesSqlException()
        Using con = Connect()
            Try
                Dim insert = "INSERT INTO FAQ (Id,Question, Solution, DateUpdate) VALUES (-3,'q','s',NULL)"
                Call New SqlCommand(insert, con).ExecuteNonQuery()
                Dim ex = Assert.Throws(Of SqlException)(Sub() Call New SqlCommand(insert, con).ExecuteNonQuery())
                StringAssert.Contains("UNIQUE", ex.Message)
                Assert.AreEqual(1, New SqlCommand("Select count(*) from FAQ where Id = -3", con).ExecuteScalar())
            Finally
                Call New SqlCommand("DELETE FROM FAQ WHERE Id = -3", con).ExecuteNonQuery()
            End Try
        End Using
    End Sub
End Class
