Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' A browser for the running site: keeps the session cookie and posts a Web Forms page back with
''' its hidden fields, the way the page's own script does.
''' </summary>
Public Class Site
    Public Const Root As String = "http://127.0.0.1:8080/"
    Public ReadOnly Cookies As New CookieContainer
    Public Html As String = ""
    Public Url As String = ""

    Public Function [Get](ByVal page As String) As String
        Return Send(WebRequest.Create(Root & page))
    End Function

    ''' <summary>
    ''' Posts the last page back: its inputs as they stand, changed by fields (keyed by the end of
    ''' the control's name), with the event target's full name for a link or a list.
    ''' </summary>
    Public Function Post(ByVal fields As IDictionary(Of String, String), Optional ByVal button As String = Nothing, Optional ByVal target As String = Nothing) As String
        Dim form As New NameValueCollection
        For Each m As Match In Regex.Matches(Html, "<input[^>]*>")
            Dim type As String = Attr(m.Value, "type")
            Dim name As String = Attr(m.Value, "name")
            If name Is Nothing OrElse type = "submit" OrElse type = "image" OrElse type = "file" Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Not m.Value.Contains("checked") Then Continue For
            form(WebUtility.HtmlDecode(name)) = WebUtility.HtmlDecode(If(Attr(m.Value, "value"), If(type = "checkbox", "on", "")))
        Next
        For Each m As Match In Regex.Matches(Html, "<select name=""([^""]+)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim sel As Match = Regex.Match(m.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            If sel.Success Then form(WebUtility.HtmlDecode(m.Groups(1).Value)) = WebUtility.HtmlDecode(sel.Groups(1).Value)
        Next
        For Each m As Match In Regex.Matches(Html, "<textarea name=""([^""]+)""[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
            form(WebUtility.HtmlDecode(m.Groups(1).Value)) = WebUtility.HtmlDecode(m.Groups(2).Value).TrimStart(ChrW(13), ChrW(10))
        Next
        If fields IsNot Nothing Then
            For Each kv In fields
                form(Name(kv.Key)) = kv.Value
            Next
        End If
        If button IsNot Nothing Then form(Name(button)) = "x"
        If target IsNot Nothing Then form("__EVENTTARGET") = Name(target)
        Dim body As New StringBuilder
        For Each k As String In form.Keys
            body.Append(Uri.EscapeDataString(k)).Append("="c).Append(Uri.EscapeDataString(If(form(k), ""))).Append("&"c)
        Next
        Dim action As String = WebUtility.HtmlDecode(Regex.Match(Html, "<form [^>]*action=""([^""]*)""").Groups(1).Value)
        Dim req As HttpWebRequest = WebRequest.Create(New Uri(New Uri(Url), action))
        req.Method = "POST"
        req.ContentType = "application/x-www-form-urlencoded"
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(body.ToString())
        req.GetRequestStream().Write(bytes, 0, bytes.Length)
        Return Send(req)
    End Function

    ''' <summary>The full name of the control whose name ends in $suffix on the last page.</summary>
    Public Function Name(ByVal suffix As String) As String
        Dim m As Match = Regex.Match(Html, "name=""([^""]*\$" & Regex.Escape(suffix) & ")""")
        If Not m.Success Then m = Regex.Match(Html, "__doPostBack\(&#39;([^&]*\$" & Regex.Escape(suffix) & ")&#39;")
        Return If(m.Success, m.Groups(1).Value, suffix)
    End Function

    ''' <summary>The text of the element whose id ends in _suffix on the last page.</summary>
    Public Function Text(ByVal suffix As String) As String
        Dim m As Match = Regex.Match(Html, "id=""[^""]*_" & Regex.Escape(suffix) & """[^>]*>([^<]*)<")
        Return WebUtility.HtmlDecode(m.Groups(1).Value)
    End Function

    Public Function Login(ByVal user As String, ByVal pin As String) As String
        [Get]("Default.aspx")
        Return Post(New Dictionary(Of String, String) From {{"UserID", user}, {"password", pin}}, "logon")
    End Function

    Private Function Send(ByVal req As HttpWebRequest) As String
        req.CookieContainer = Cookies
        Try
            Using resp As HttpWebResponse = req.GetResponse(), r As New StreamReader(resp.GetResponseStream())
                Url = resp.ResponseUri.ToString()
                Html = r.ReadToEnd()
            End Using
        Catch ex As WebException When ex.Response IsNot Nothing
            Using r As New StreamReader(ex.Response.GetResponseStream())
                Html = r.ReadToEnd()
            End Using
        End Try
        Return Html
    End Function

    Private Shared Function Attr(ByVal tag As String, ByVal attribute As String) As String
        Dim m As Match = Regex.Match(tag, "\s" & attribute & "=""([^""]*)""")
        Return If(m.Success, m.Groups(1).Value, Nothing)
    End Function
End Class
