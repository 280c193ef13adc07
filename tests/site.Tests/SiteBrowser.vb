Imports System.Collections.Generic
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

' Drives the served site as a browser does: GET, post the form back (__VIEWSTATE,
' __EVENTVALIDATION), follows redirects, keeps the forms cookie.
Public Class SiteBrowser
    Public Shared ReadOnly Root As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8090/")
    Private ReadOnly cookies As New CookieContainer()
    Public Url As String = Root
    Public Html As String = ""
    Public Status As Integer

    ' Opens a path relative to the current page (or the root when it starts with /).
    Public Function Open(path As String) As String
        Return Send(New Uri(New Uri(If(path.StartsWith("/"), Root, Url)), path.TrimStart("/"c)).ToString(), Nothing)
    End Function

    ' Submits the form with the button whose name ends with button; fields are pairs of name suffix and value.
    Public Function Click(button As String, ParamArray fields() As String) As String
        Dim form = FormValues(fields)
        form(FullName(button)) = "x"
        Return Submit(form)
    End Function

    ' Runs __doPostBack for the first control whose id ends with target (LinkButton, GridView command).
    Public Function PostBack(target As String, Optional arg As String = "", Optional fields() As String = Nothing) As String
        Dim m = Regex.Match(Html, "__doPostBack\((?:'|&#39;)([^'&]*" & Regex.Escape(target) & ")(?:'|&#39;),(?:'|&#39;)" & Regex.Escape(arg) & "(?:'|&#39;)")
        If Not m.Success Then Throw New Exception("no postback " & target & " " & arg & " in " & Url)
        Dim form = FormValues(If(fields, New String() {}))
        form("__EVENTTARGET") = m.Groups(1).Value
        form("__EVENTARGUMENT") = arg
        Return Submit(form)
    End Function

    Public Function FullName(suffix As String) As String
        Dim m = Regex.Match(Html, "name=""((?:[^""]*\$)?" & Regex.Escape(suffix) & ")""")
        If Not m.Success Then Throw New Exception("no field " & suffix & " in " & Url)
        Return m.Groups(1).Value
    End Function

    ' The form's current values, with the given name suffixes set.
    Private Function FormValues(sets() As String) As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input[^>]*>")
            Dim type = Attr(m.Value, "type").ToLower(), name = Attr(m.Value, "name")
            If name = "" OrElse type = "submit" OrElse type = "button" OrElse type = "image" Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Not m.Value.Contains("checked") Then Continue For
            form(name) = WebUtility.HtmlDecode(Attr(m.Value, "value"))
        Next
        For Each m As Match In Regex.Matches(Html, "<textarea[^>]*name=""([^""]*)""[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
            form(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        For i = 0 To sets.Length - 1 Step 2 ' fields the page lacks (e.g. a provider's question) are left out
            If Regex.IsMatch(Html, "name=""(?:[^""]*\$)?" & Regex.Escape(sets(i)) & """") Then form(FullName(sets(i))) = sets(i + 1)
        Next
        Return form
    End Function

    Private Function Submit(form As Dictionary(Of String, String)) As String
        Dim action = WebUtility.HtmlDecode(Regex.Match(Html, "<form[^>]*action=""([^""]*)""").Groups(1).Value)
        Dim body As New StringBuilder
        For Each kv In form
            body.Append(If(body.Length > 0, "&", "")).Append(Uri.EscapeDataString(kv.Key)).Append("="c).Append(Uri.EscapeDataString(kv.Value))
        Next
        Return Send(New Uri(New Uri(Url), action).ToString(), body.ToString())
    End Function

    Private Function Send(target As String, body As String) As String
        Dim req = CType(WebRequest.Create(target), HttpWebRequest)
        req.CookieContainer = cookies
        req.Timeout = 120000
        If body IsNot Nothing Then
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            Dim bytes = Encoding.UTF8.GetBytes(body)
            Using s = req.GetRequestStream() : s.Write(bytes, 0, bytes.Length) : End Using
        End If
        Dim resp As HttpWebResponse
        Try
            resp = CType(req.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            resp = CType(ex.Response, HttpWebResponse)
        End Try
        Using r As New StreamReader(resp.GetResponseStream(), Encoding.UTF8)
            Status = resp.StatusCode
            Url = resp.ResponseUri.ToString()
            Html = r.ReadToEnd()
        End Using
        Return Html
    End Function

    Private Shared Function Attr(tag As String, name As String) As String
        Return Regex.Match(tag, "\s" & name & "=""([^""]*)""").Groups(1).Value
    End Function
End Class
