' Registers customers, raises issues and adds FAQs over HTTP, then checks each role's pages
' through SiteBrowser, which keeps its own cookies, current Url and Html. Each SiteBrowser is one
' session, so a test can hold a customer and a technician or admin side by side and watch one's
' action appear on the other's page. Names, subjects, serials and models come from Unique, so text
' searches find only this test's rows in a shared database. Row, Follow and Command read the last
' page fetched, so the right page must be opened before they are called.
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Threading
Imports NUnit.Framework

' Jobs W1-W18 of the issue site, driven over HTTP against the served site (start-site.sh).
<TestFixture>
Public Class PagesTest
    ''' <summary>
    ''' Password for every customer the tests register; the admin and tech accounts are only signed
    ''' into, never created.
    ''' </summary>
    Const Pwd As String = "Pass#word1"
    Const AdminUser As String = "admin", AdminPwd As String = "Admin123"
    Const TechUser As String = "tech", TechPwd As String = "Tech123"

    ''' <summary>
    ''' Adds the first 8 hex digits of a new GUID, e.g. "c" gives a 9-character name that needs no
    ''' URL or HTML escaping.
    ''' </summary>
    Private Shared Function Unique(prefix As String) As String
        Return prefix & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>
    ''' A new SiteBrowser starts with an empty cookie container, so every call gives a separate
    ''' session; callers check Url to see where the login sent it.
    ''' </summary>
    Private Shared Function SignIn(user As String, password As String) As SiteBrowser
        Dim b As New SiteBrowser()
        b.Open("/Login.aspx")
        b.Click("LoginButton", "UserName", user, "Password", password)
        Return b
    End Function

    ' Registers a customer (left on ManageAccount), saving the profile unless told not to.
    Private Shared Function NewCustomer(ByRef name As String, Optional profile As Boolean = True) As SiteBrowser
        Dim b As New SiteBrowser()
        ' Written back through ByRef so the caller learns the generated user name.
        name = Unique("c")
        b.Open("/Register.aspx")
        ' The wizard fields are matched by name suffix; Question and Answer are skipped when the
        ' page has no such fields.
        b.Click("StepNextButtonButton", "UserName", name, "Password", Pwd, "ConfirmPassword", Pwd,
                "Email", name & "@example.com", "Question", "q", "Answer", "a")
        b.Click("ContinueButtonButton")
        ' First name "F"+name and last name "L"+name are what later tests search rows by.
        If profile Then b.Click("btnSave", "txtFname", "F" & name, "txtLname", "L" & name, "txtAddress", "1 Road", "txtPhone", "555")
        Return b
    End Function

    Private Shared Function NewIssue(b As SiteBrowser) As String
        ' The description "d " plus the subject lets a test find the issue body separately from
        ' its title.
        Dim subject = Unique("s")
        b.Open("/customer/AddIssue.aspx")
        b.Click("btnSubmit", "txtSubject", subject, "txtDesc", "d " & subject)
        Return subject
    End Function

    Private Shared Function AddFaq(b As SiteBrowser, question As String, solution As String) As String
        b.Open("/admin/addFAQ.aspx")
        ' Returns the page after saving so callers can check the success or validation message.
        Return b.Click("btnSave", "txtQuestion", question, "txtSolution", solution)
    End Function

    ' The table row holding text.
    Private Shared Function Row(b As SiteBrowser, text As String) As String
        ' ((?!</tr>).)* cannot cross a row end, so the match runs from a <tr to the first </tr>
        ' after text, within one row; Singleline lets it span line breaks. Fails with the page URL
        ' when absent.
        Dim m = Regex.Match(b.Html, "<tr((?!</tr>).)*" & Regex.Escape(text) & "((?!</tr>).)*</tr>", RegexOptions.Singleline)
        Assert.IsTrue(m.Success, text & " not listed in " & b.Url)
        Return m.Value
    End Function

    ' Follows the link to page in the row holding text.
    Private Shared Function Follow(b As SiteBrowser, text As String, page As String) As String
        ' Takes the first href in the row starting with page, decodes entities such as &amp; in
        ' the query, and opens it relative to the current page.
        Return b.Open(WebUtility.HtmlDecode(Regex.Match(Row(b, text), "href='(" & page & "[^']*)'").Groups(1).Value))
    End Function

    ' Runs the grid command (Select, Edit, ...) of the row holding text.
    Private Shared Function Command(b As SiteBrowser, grid As String, text As String, cmd As String, ParamArray fields() As String) As String
        ' Picks the grid argument such as "Select$2" from the row; its number is the row index
        ' that PostBack matches in the grid's __doPostBack call.
        Return b.PostBack(grid, Regex.Match(Row(b, text), cmd & "\$\d+").Value, fields)
    End Function

    <Test> Public Sub W01_EachRoleLandsInItsArea()
        ' Lowercased so the casing of the landing URL does not matter.
        StringAssert.Contains("/admin/default.aspx", SignIn(AdminUser, AdminPwd).Url.ToLower())
        StringAssert.Contains("/technician/default.aspx", SignIn(TechUser, TechPwd).Url.ToLower())
        Dim name As String = Nothing
        NewCustomer(name, False)
        StringAssert.Contains("/customer/default.aspx", SignIn(name, Pwd).Url.ToLower())
    End Sub

    <Test> Public Sub W02_SignInReturnsToTheAskedPage()
        Dim name As String = Nothing
        NewCustomer(name, False)
        Dim b As New SiteBrowser()
        ' An anonymous request is sent to the login page; a wrong password stays there, the right
        ' one must return to the page first asked for.
        b.Open("/customer/AddIssue.aspx")
        StringAssert.Contains("Login.aspx", b.Url)
        StringAssert.Contains("not successful", b.Click("LoginButton", "UserName", name, "Password", "wrong#pass1"))
        b.Click("LoginButton", "UserName", name, "Password", Pwd)
        StringAssert.EndsWith("/customer/AddIssue.aspx", b.Url)
    End Sub

    <Test> Public Sub W03_RegisterLeadsToManageAccount()
        Dim name As String = Nothing
        Dim b = NewCustomer(name, False)
        StringAssert.EndsWith("/customer/ManageAccount.aspx", b.Url)
        ' The profile form is shown even though nothing is saved yet.
        StringAssert.Contains("txtFname", b.Html)
        StringAssert.Contains("/customer/default.aspx", SignIn(name, Pwd).Url.ToLower())
    End Sub

    <Test> Public Sub W04_SaveProfile()
        Dim name As String = Nothing
        Dim b = NewCustomer(name)
        StringAssert.Contains("Update Profile success", b.Html)
        ' saving again updates the same profile
        StringAssert.Contains("Update Profile success", b.Click("btnSave", "txtFname", "G" & name))
        ' Resolved relative to the /customer/ page the browser is on.
        b.Open("UserDetail.aspx")
        StringAssert.Contains("1 Road", Row(b, "G" & name))
        ' The old first name is gone, so the second save replaced the profile rather than adding
        ' another.
        StringAssert.DoesNotContain("F" & name, b.Html)
    End Sub

    <Test> Public Sub W05_EditOwnDetails()
        Dim name As String = Nothing
        NewCustomer(name)
        ' signed in with the name in other letter case, as SQL Server compares it
        Dim b = SignIn(name.ToUpper(), Pwd)
        b.Open("UserDetail.aspx")
        ' Edit renders the details as textboxes whose posted names contain "$txtFname"; Cancel
        ' must render them read-only again.
        StringAssert.Contains("$txtFname", b.PostBack("lnkEdit"))
        StringAssert.DoesNotContain("$txtFname", b.PostBack("lnkCancel"))
        b.PostBack("lnkEdit")
        ' The empty argument is needed to pass fields, which are name suffix and value pairs.
        StringAssert.Contains("User Information update success", b.PostBack("lnkUpdate", "", {"txtFname", "G" & name}))
        StringAssert.DoesNotContain("$txtFname", b.Html)
        StringAssert.Contains("G" & name, Row(b, "L" & name))
    End Sub

    <Test> Public Sub W06_SubmitIssue()
        Dim name As String = Nothing
        Dim b = NewCustomer(name)
        Dim subject = NewIssue(b)
        StringAssert.Contains("The issue has been submited", b.Html)
        b.Open("IssueList.aspx")
        StringAssert.Contains(name, Row(b, subject))
    End Sub

    <Test> Public Sub W07_OwnOpenIssuesShowReplies()
        Dim name As String = Nothing, other As String = Nothing
        Dim b = NewCustomer(name)
        ' A second customer's issue that must stay out of the first customer's list.
        Dim subject = NewIssue(b), foreign = NewIssue(NewCustomer(other))
        ' A separate browser for the technician, while b stays signed in as the customer.
        Dim s = SignIn(TechUser, TechPwd)
        s.Open("/admin/Issue/IssueList.aspx")
        Follow(s, subject, "IssueDetail")
        s.Click("btnReply", "txtMsg", "reply to " & subject)
        b.Open("/customer/IssueList.aspx")
        StringAssert.DoesNotContain(foreign, b.Html)
        Follow(b, subject, "IssueView")
        StringAssert.Contains("d " & subject, b.Html)
        StringAssert.Contains("reply to " & subject, b.Html)
    End Sub

    <Test> Public Sub W08_StaffReplyToOpenIssue()
        Dim name As String = Nothing
        Dim subject = NewIssue(NewCustomer(name))
        Dim s = SignIn(TechUser, TechPwd)
        s.Open("/admin/Issue/IssueList.aspx")
        Follow(s, subject, "IssueDetail")
        s.Click("btnReply", "txtMsg", "fixed " & subject)
        ' After a reply the technician stays on the detail page of that issue.
        StringAssert.Contains("IssueDetail.aspx?id=", s.Url)
        StringAssert.Contains("fixed " & subject, s.Html)
        StringAssert.Contains(TechUser, s.Html)
    End Sub

    <Test> Public Sub W09_AllIssues()
        Dim name As String = Nothing
        Dim subject = NewIssue(NewCustomer(name))
        Dim s = SignIn(AdminUser, AdminPwd)
        s.Open("/admin/Issue/IssueAllList.aspx")
        ' The status cell of a new issue reads Open.
        StringAssert.Contains("Open", Row(s, subject))
    End Sub

    <Test> Public Sub W10_CloseIssue()
        Dim name As String = Nothing
        Dim b = NewCustomer(name)
        Dim subject = NewIssue(b)
        Dim s = SignIn(TechUser, TechPwd)
        s.Open("/admin/Issue/IssueList.aspx")
        Follow(s, subject, "IssueClose")
        s.Click("btnClose")
        StringAssert.EndsWith("/admin/Issue/IssueList.aspx", s.Url)
        ' A closed issue leaves the open list, shows Close in the full list, and leaves the
        ' customer's list too.
        StringAssert.DoesNotContain(subject, s.Html)
        s.Open("IssueAllList.aspx")
        StringAssert.Contains("Close", Row(s, subject))
        StringAssert.DoesNotContain(subject, b.Open("/customer/IssueList.aspx"))
    End Sub

    <Test> Public Sub W11_FaqListToOne()
        Dim question = Unique("q"), solution = Unique("a")
        AddFaq(SignIn(AdminUser, AdminPwd), question, solution)
        Dim b As New SiteBrowser()
        b.Open("/FAQ.aspx")
        ' Anonymous browser; the Select postback must lead to viewFAQ with the question in the
        ' query.
        Command(b, "GridView1", question, "Select")
        ' Unique strings need no URL encoding, so the raw question can be compared with the Url.
        StringAssert.Contains("viewFAQ.aspx?question=" & question, b.Url)
        StringAssert.Contains(solution, b.Html)
    End Sub

    <Test> Public Sub W12_AddFaqNeedsQuestion()
        Dim s = SignIn(TechUser, TechPwd), solution = Unique("a")
        ' An empty question is refused, and the solution must not appear in the managed list
        ' afterwards.
        StringAssert.Contains("The question is required.", AddFaq(s, "", solution))
        ' Relative to the admin folder, where AddFaq left the browser.
        StringAssert.DoesNotContain(solution, s.Open("ManageFAQ.aspx"))
        Dim question = Unique("q")
        StringAssert.Contains("FAQ add success", AddFaq(s, question, solution))
        s.Open("ManageFAQ.aspx")
        StringAssert.Contains(solution, Row(s, question))
    End Sub

    <Test> Public Sub W13_EditFaqSetsDate()
        Dim s = SignIn(AdminUser, AdminPwd), question = Unique("q")
        AddFaq(s, question, "old")
        ' Waits over a second so the time set by the edit cannot equal the creation time.
        Thread.Sleep(1100)
        s.Open("ManageFAQ.aspx")
        Dim before = Row(s, question)
        Command(s, "GridView1", question, "Edit")
        ' Finds the edit textbox holding "old" whichever of name and value comes first; only one
        ' group matches, so joining both gives its name.
        Dim box = Regex.Match(s.Html, "name=""([^""]*)""[^>]*value=""old""|value=""old""[^>]*name=""([^""]*)""")
        ' The Update link posts back with an empty argument and HTML-encoded quotes (&#39;); its
        ' target is captured.
        Dim update = Regex.Match(Row(s, question), "__doPostBack\(&#39;([^&]*)&#39;,&#39;&#39;\)").Groups(1).Value
        s.PostBack(update, "", {box.Groups(1).Value & box.Groups(2).Value, "new"})
        Dim after = Row(s, question)
        StringAssert.Contains("new", after)
        ' Were only the solution changed, swapping old for new in the earlier row would equal the
        ' new row; a difference shows another cell, such as the date, changed too.
        Assert.AreNotEqual(Regex.Replace(before, "old", "new"), after)
    End Sub

    <Test> Public Sub W14_RegisterProduct()
        Dim name As String = Nothing, serial = Unique("n")
        Dim b = NewCustomer(name)
        b.Open("RegisterProduct.aspx")
        ' The product is registered under model M1 and the unique serial, which the list row must
        ' show.
        StringAssert.Contains("register product success", b.Click("btnRegister", "Model", "M1", "txtSNumber", serial))
        b.Open("RegisterProductList.aspx")
        StringAssert.Contains("M1", Row(b, serial))
    End Sub

    <Test> Public Sub W15_OwnProducts()
        Dim name As String = Nothing, other As String = Nothing
        Dim b = NewCustomer(name), o = NewCustomer(other)
        ' Unique models so the absence check concerns only the other customer's product.
        Dim mine = Unique("m"), theirs = Unique("m")
        b.Open("RegisterProduct.aspx") : b.Click("btnRegister", "Model", mine, "txtSNumber", Unique("n"))
        o.Open("RegisterProduct.aspx") : o.Click("btnRegister", "Model", theirs, "txtSNumber", Unique("n"))
        b.Open("RegisterProductList.aspx")
        ' The row shows the owner's first name, saved by NewCustomer.
        StringAssert.Contains("F" & name, Row(b, mine))
        ' The other customer's product must not be listed for this one.
        StringAssert.DoesNotContain(theirs, b.Html)
    End Sub

    <Test> Public Sub W16_AllProducts()
        Dim name As String = Nothing, model = Unique("m")
        Dim b = NewCustomer(name)
        b.Open("RegisterProduct.aspx") : b.Click("btnRegister", "Model", model, "txtSNumber", Unique("n"))
        Dim s = SignIn(AdminUser, AdminPwd)
        s.Open("/admin/RegisterProductList.aspx")
        ' The admin list shows every owner's product with the owner's last name.
        StringAssert.Contains("L" & name, Row(s, model))
    End Sub

    <Test> Public Sub W17_UserListDetails()
        Dim name As String = Nothing
        NewCustomer(name, False)
        Dim s = SignIn(AdminUser, AdminPwd)
        s.Open("/admin/UserList.aspx")
        ' Select fills the user details view; the check is limited to the detailsUser table so the
        ' grid's own cells cannot satisfy it.
        Command(s, "gridUsers", name, "Select")
        StringAssert.Contains(name & "@example.com", Regex.Match(s.Html, "<table[^>]*detailsUser.*?</table>", RegexOptions.Singleline).Value)
    End Sub

    <Test> Public Sub W18_CustomerList()
        Dim name As String = Nothing
        NewCustomer(name)
        Dim s = SignIn(AdminUser, AdminPwd)
        s.Open("/admin/CustomerList.aspx")
        ' The customer row, found by first name, must carry the registered e-mail.
        StringAssert.Contains(name & "@example.com", Row(s, "F" & name))
    End Sub
End Class
