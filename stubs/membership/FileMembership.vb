' Stand-in for the ASP.NET membership and role services (the site's sign-in service): plain
' providers that keep users and roles in one text file under App_Data, passwords stored as salted
' SHA-256 hashes. Only what the site and its Login/CreateUserWizard controls call is done.
Imports System.Collections.Specialized
Imports System.IO
Imports System.Linq
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web.Hosting

Namespace test1

''' <summary>
''' The users file: a line "roles TAB role,role,..." then one line a user:
''' name TAB email TAB salt TAB hash TAB created TAB role,role,...
''' A missing file is created with the roles, an admin and a technician account.
''' </summary>
Friend Module UserFile
    Friend FilePath As String
    Friend ReadOnly Gate As New Object

    Friend Sub Open(config As NameValueCollection)
        Dim p = If(config("dataFile"), "~/App_Data/users.txt")
        FilePath = If(p.StartsWith("~"), HostingEnvironment.MapPath(p), p)
        SyncLock Gate
            If Not File.Exists(FilePath) Then
                Dim lines As New List(Of String()) From {New String() {"roles", "admin,technician,customer"}}
                lines.Add(NewUser("admin", "admin@example.com", "Admin123", "admin"))
                lines.Add(NewUser("tech", "tech@example.com", "Tech123", "technician"))
                Save(lines)
            End If
        End SyncLock
    End Sub

    Friend Function Load() As List(Of String())
        Return File.ReadAllLines(FilePath).Where(Function(l) l <> "").Select(Function(l) l.Split(ControlChars.Tab)).ToList()
    End Function

    Friend Sub Save(lines As List(Of String()))
        File.WriteAllLines(FilePath, lines.Select(Function(f) String.Join(ControlChars.Tab, f)))
    End Sub

    Friend Function Users(lines As List(Of String())) As IEnumerable(Of String())
        Return lines.Skip(1)
    End Function

    Friend Function Find(lines As List(Of String()), name As String) As String()
        Return Users(lines).FirstOrDefault(Function(u) String.Equals(u(0), name, StringComparison.OrdinalIgnoreCase))
    End Function

    Friend Function RoleList(field As String) As List(Of String)
        Return field.Split(","c).Where(Function(r) r <> "").ToList()
    End Function

    Friend Function NewUser(name As String, email As String, password As String, roles As String) As String()
        Dim salt(15) As Byte
        RandomNumberGenerator.Create().GetBytes(salt)
        Dim s = Convert.ToBase64String(salt)
        Return {name, If(email, ""), s, Hash(s, password), Date.Now.ToString("o"), roles}
    End Function

    Friend Function Hash(salt As String, password As String) As String
        Using sha = SHA256.Create()
            Return Convert.ToBase64String(sha.ComputeHash(Encoding.UTF8.GetBytes(salt & password)))
        End Using
    End Function
End Module

Public Class FileMembershipProvider
    Inherits MembershipProvider

    Public Overrides Sub Initialize(name As String, config As NameValueCollection)
        MyBase.Initialize(name, config)
        UserFile.Open(config)
    End Sub

    Public Overrides Property ApplicationName As String = "/"
    Public Overrides ReadOnly Property EnablePasswordRetrieval As Boolean = False
    Public Overrides ReadOnly Property EnablePasswordReset As Boolean = False
    Public Overrides ReadOnly Property RequiresQuestionAndAnswer As Boolean = False
    Public Overrides ReadOnly Property MaxInvalidPasswordAttempts As Integer = 5
    Public Overrides ReadOnly Property PasswordAttemptWindow As Integer = 10
    Public Overrides ReadOnly Property RequiresUniqueEmail As Boolean = False
    Public Overrides ReadOnly Property PasswordFormat As MembershipPasswordFormat = MembershipPasswordFormat.Hashed
    Public Overrides ReadOnly Property MinRequiredPasswordLength As Integer = 6
    Public Overrides ReadOnly Property MinRequiredNonAlphanumericCharacters As Integer = 0
    Public Overrides ReadOnly Property PasswordStrengthRegularExpression As String = ""

    Private Function ToUser(f As String()) As MembershipUser
        Dim created = Date.Parse(f(4), Nothing, Globalization.DateTimeStyles.RoundtripKind)
        ' Every user comes back approved and not locked out, with the user name as the provider
        ' key, since the file holds no such fields; SqlMembershipProvider returns the stored flags
        ' and a Guid key.
        Return New MembershipUser(Name, f(0), f(0), f(1), "", "", True, False, created, created, created, created, Date.MinValue)
    End Function

    Public Overrides Function CreateUser(username As String, password As String, email As String, passwordQuestion As String, passwordAnswer As String, isApproved As Boolean, providerUserKey As Object, ByRef status As MembershipCreateStatus) As MembershipUser
        If String.IsNullOrEmpty(username) OrElse username.Contains(ControlChars.Tab) Then
            status = MembershipCreateStatus.InvalidUserName
            Return Nothing
        End If
        If password Is Nothing OrElse password.Length < MinRequiredPasswordLength Then
            status = MembershipCreateStatus.InvalidPassword
            Return Nothing
        End If
        SyncLock UserFile.Gate
            Dim lines = UserFile.Load()
            If UserFile.Find(lines, username) IsNot Nothing Then
                status = MembershipCreateStatus.DuplicateUserName
                Return Nothing
            End If
            ' isApproved is ignored here, so a user created as unapproved can still sign in;
            ' SqlMembershipProvider stores the flag, and its ValidateUser refuses unapproved
            ' users.
            Dim f = UserFile.NewUser(username, If(email, "").Replace(ControlChars.Tab, " "), password, "")
            lines.Add(f)
            UserFile.Save(lines)
            status = MembershipCreateStatus.Success
            Return ToUser(f)
        End SyncLock
    End Function

    Public Overrides Function ValidateUser(username As String, password As String) As Boolean
        SyncLock UserFile.Gate
            Dim f = UserFile.Find(UserFile.Load(), username)
            ' Failed attempts are neither counted nor locked out here, whatever
            ' MaxInvalidPasswordAttempts says; SqlMembershipProvider locks the account after that
            ' many failures within the attempt window.
            Return f IsNot Nothing AndAlso password IsNot Nothing AndAlso UserFile.Hash(f(2), password) = f(3)
        End SyncLock
    End Function

    Public Overloads Overrides Function GetUser(username As String, userIsOnline As Boolean) As MembershipUser
        SyncLock UserFile.Gate
            Dim f = UserFile.Find(UserFile.Load(), username)
            Return If(f Is Nothing, Nothing, ToUser(f))
        End SyncLock
    End Function

    Public Overloads Overrides Function GetUser(providerUserKey As Object, userIsOnline As Boolean) As MembershipUser
        ' The key is taken as a user name, matching what ToUser hands out as keys;
        ' SqlMembershipProvider expects a Guid here and rejects any other key type.
        Return GetUser(CStr(providerUserKey), userIsOnline)
    End Function

    Public Overrides Function GetAllUsers(pageIndex As Integer, pageSize As Integer, ByRef totalRecords As Integer) As MembershipUserCollection
        Dim all As New MembershipUserCollection()
        SyncLock UserFile.Gate
            Dim users = UserFile.Users(UserFile.Load()).ToList()
            totalRecords = users.Count
            For Each f In users.Skip(pageIndex * pageSize).Take(pageSize)
                all.Add(ToUser(f))
            Next
        End SyncLock
        Return all
    End Function

    Public Overrides Function GetUserNameByEmail(email As String) As String
        SyncLock UserFile.Gate
            Dim f = UserFile.Users(UserFile.Load()).FirstOrDefault(Function(u) String.Equals(u(1), email, StringComparison.OrdinalIgnoreCase))
            Return If(f Is Nothing, Nothing, f(0))
        End SyncLock
    End Function

    Public Overrides Function GetNumberOfUsersOnline() As Integer
        Throw New NotSupportedException()
    End Function
    ''' <summary>
    ''' This member and the others below that throw NotSupportedException do nothing else in this
    ''' stub, while SqlMembershipProvider carries each of them out against its database.
    ''' </summary>
    Public Overrides Function ChangePassword(username As String, oldPassword As String, newPassword As String) As Boolean
        Throw New NotSupportedException()
    End Function
    Public Overrides Function ChangePasswordQuestionAndAnswer(username As String, password As String, newPasswordQuestion As String, newPasswordAnswer As String) As Boolean
        Throw New NotSupportedException()
    End Function
    Public Overrides Function DeleteUser(username As String, deleteAllRelatedData As Boolean) As Boolean
        Throw New NotSupportedException()
    End Function
    Public Overrides Function FindUsersByEmail(emailToMatch As String, pageIndex As Integer, pageSize As Integer, ByRef totalRecords As Integer) As MembershipUserCollection
        Throw New NotSupportedException()
    End Function
    Public Overrides Function FindUsersByName(usernameToMatch As String, pageIndex As Integer, pageSize As Integer, ByRef totalRecords As Integer) As MembershipUserCollection
        Throw New NotSupportedException()
    End Function
    Public Overrides Function GetPassword(username As String, answer As String) As String
        Throw New NotSupportedException()
    End Function
    Public Overrides Function ResetPassword(username As String, answer As String) As String
        Throw New NotSupportedException()
    End Function
    Public Overrides Function UnlockUser(userName As String) As Boolean
        Throw New NotSupportedException()
    End Function
    Public Overrides Sub UpdateUser(user As MembershipUser)
        Throw New NotSupportedException()
    End Sub
End Class

Public Class FileRoleProvider
    Inherits RoleProvider

    Public Overrides Sub Initialize(name As String, config As NameValueCollection)
        MyBase.Initialize(name, config)
        UserFile.Open(config)
    End Sub

    Public Overrides Property ApplicationName As String = "/"

    Public Overrides Function IsUserInRole(username As String, roleName As String) As Boolean
        Return GetRolesForUser(username).Contains(roleName, StringComparer.OrdinalIgnoreCase)
    End Function

    Public Overrides Function GetRolesForUser(username As String) As String()
        SyncLock UserFile.Gate
            Dim f = UserFile.Find(UserFile.Load(), username)
            Return If(f Is Nothing, New String() {}, UserFile.RoleList(f(5)).ToArray())
        End SyncLock
    End Function

    Public Overrides Sub AddUsersToRoles(usernames As String(), roleNames As String())
        SyncLock UserFile.Gate
            Dim lines = UserFile.Load()
            For Each r In roleNames
                If Not UserFile.RoleList(lines(0)(1)).Contains(r) Then Throw New Configuration.Provider.ProviderException("The role '" & r & "' was not found.")
            Next
            For Each u In usernames
                Dim f = UserFile.Find(lines, u)
                If f Is Nothing Then Throw New Configuration.Provider.ProviderException("The user '" & u & "' was not found.")
                f(5) = String.Join(",", UserFile.RoleList(f(5)).Union(roleNames))
            Next
            UserFile.Save(lines)
        End SyncLock
    End Sub

    Public Overrides Sub RemoveUsersFromRoles(usernames As String(), roleNames As String())
        SyncLock UserFile.Gate
            Dim lines = UserFile.Load()
            For Each u In usernames
                Dim f = UserFile.Find(lines, u)
                If f IsNot Nothing Then f(5) = String.Join(",", UserFile.RoleList(f(5)).Except(roleNames))
            Next
            UserFile.Save(lines)
        End SyncLock
    End Sub

    Public Overrides Function RoleExists(roleName As String) As Boolean
        Return GetAllRoles().Contains(roleName)
    End Function

    Public Overrides Function GetAllRoles() As String()
        SyncLock UserFile.Gate
            Return UserFile.RoleList(UserFile.Load()(0)(1)).ToArray()
        End SyncLock
    End Function

    Public Overrides Function GetUsersInRole(roleName As String) As String()
        SyncLock UserFile.Gate
            Return UserFile.Users(UserFile.Load()).Where(Function(u) UserFile.RoleList(u(5)).Contains(roleName)).Select(Function(u) u(0)).ToArray()
        End SyncLock
    End Function

    ''' <summary>
    ''' The roles stay fixed to the list written when the file is created, so creating or deleting a
    ''' role throws here, where SqlRoleProvider adds or removes it.
    ''' </summary>
    Public Overrides Sub CreateRole(roleName As String)
        Throw New NotSupportedException()
    End Sub
    Public Overrides Function DeleteRole(roleName As String, throwOnPopulatedRole As Boolean) As Boolean
        Throw New NotSupportedException()
    End Function
    Public Overrides Function FindUsersInRole(roleName As String, usernameToMatch As String) As String()
        Throw New NotSupportedException()
    End Function
End Class

End Namespace
