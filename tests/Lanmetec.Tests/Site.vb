Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' The test site (scripts/site.sh with SITE_TEST=1) over HTTP, signed in through the test-only sign-in module as the
''' user this client names. Keeps cookies (session), follows redirects, and posts a page back as a browser would.
''' </summary>
Public Class Site
    ''' <summary>
    ''' Relative paths given to Get are appended to this value, so it must end with "/"; the
    ''' LANMETEC_SITE environment variable overrides the local default.
    ''' </summary>
    Public Shared ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("LANMETEC_SITE"), "http://127.0.0.1:8080/Lanmetec/")
    ''' <summary>
    ''' The same container is attached to every request in Send, so the session cookie from the
    ''' first response is sent on every later request of this instance.
    ''' </summary>
    Public ReadOnly Cookies As New CookieContainer
    ''' <summary>
    ''' When not Nothing, it is sent as the X-Test-User header on every request, and the test site
    ''' signs in as that user.
    ''' </summary>
    Public User As String
    ''' <summary>
    ''' Html, Bytes, Url and Status describe the last response and are overwritten by each Send;
    ''' Post reads Html and Url, so it must follow a Get or an earlier Post.
    ''' </summary>
    Public Html As String
    Public Bytes As Byte()
    Public Url As String
    Public Status As Integer

    Public Sub New(Optional ByVal userId As String = "1")
        User = userId
    End Sub

    Public Function [Get](ByVal path As String) As String
        ' An argument starting with "http" is used as it stands; anything else is appended to
        ' BaseUrl, so "MyAlert.aspx" becomes BaseUrl & "MyAlert.aspx".
        Return Send("GET", If(path.StartsWith("http"), path, BaseUrl & path), Nothing)
    End Function

    ''' <summary>Posts the current page's form with its inputs, these fields set, and the button or event target named;
    ''' with files (input name -> local file, sent under fileName where given), as multipart/form-data.</summary>
    Public Function Post(ByVal fields As IDictionary(Of String, String), Optional ByVal eventTarget As String = "",
                         Optional ByVal files As IDictionary(Of String, String) = Nothing, Optional ByVal fileName As String = Nothing) As String
        ' Gathers the values a browser would submit from the last page's markup; the event target
        ' and the caller's fields are applied on top afterwards.
        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input[^>]*>", RegexOptions.IgnoreCase)
            Dim name = Attr(m.Value, "name"), type = Attr(m.Value, "type").ToLower()
            ' Buttons are left out because a browser sends only the one clicked, which callers
            ' pass in fields. File inputs go through files instead. A tag with no type gives ""
            ' from Attr, so it is kept as a text input.
            If name = "" OrElse type = "submit" OrElse type = "image" OrElse type = "button" OrElse type = "file" Then Continue For
            ' A checkbox or radio counts as checked when its lower-cased tag contains "checked"
            ' anywhere.
            If (type = "checkbox" OrElse type = "radio") AndAlso Not m.Value.ToLower().Contains("checked") Then Continue For
            ' Assigning by key means a later input with the same name replaces an earlier one, so
            ' of several checked radios in a group the last one wins.
            form(name) = WebUtility.HtmlDecode(Attr(m.Value, "value"))
        Next
        For Each m As Match In Regex.Matches(Html, "<select[^>]*name=""([^""]+)""[^>]*>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            ' The two alternatives handle "selected" before or after the value attribute. Only one
            ' of groups 1 and 2 captures and the other stays empty, so joining them gives the
            ' chosen value.
            Dim sel = Regex.Match(m.Groups(2).Value, "<option[^>]*selected[^>]*value=""([^""]*)""|<option[^>]*value=""([^""]*)""[^>]*selected", RegexOptions.IgnoreCase)
            ' With nothing selected, the first option with a value is used, as a browser would.
            ' The empty group () makes Groups(2) exist and be empty, so the next line joins the
            ' same way.
            If Not sel.Success Then sel = Regex.Match(m.Groups(2).Value, "<option[^>]*value=""([^""]*)""()", RegexOptions.IgnoreCase)
            ' A select with no option carrying a value attribute is left out of the form.
            If sel.Success Then form(m.Groups(1).Value) = WebUtility.HtmlDecode(sel.Groups(1).Value & sel.Groups(2).Value)
        Next
        ' This runs after the scrape, so it replaces a hidden __EVENTTARGET field; the caller's
        ' fields come after it and can still override it.
        form("__EVENTTARGET") = eventTarget
        For Each f In fields
            form(f.Key) = f.Value
        Next
        ' Only the first form tag is read. When there is none or it has no action, the empty value
        ' resolves to the current Url.
        Dim action = Regex.Match(Html, "<form[^>]*action=""([^""]*)""", RegexOptions.IgnoreCase).Groups(1).Value
        ' Entities such as &amp; are decoded before the action is resolved against Url, the
        ' address after redirects. From ".../Alert/WatchDocument.aspx?Type=D" an action of
        ' "./WatchDocument.aspx?Type=D" stays inside Alert/.
        Dim target = New Uri(New Uri(Url), WebUtility.HtmlDecode(action)).ToString()
        ' Passing files switches the body to multipart, and the url-encoded body is then Nothing.
        If files IsNot Nothing Then Return Send("POST", target, Nothing, Multipart(form, files, fileName))
        Dim body = String.Join("&", form.Select(Function(kv) WebUtility.UrlEncode(kv.Key) & "=" & WebUtility.UrlEncode(kv.Value)))
        Return Send("POST", target, body)
    End Function

    ''' <summary>
    ''' Writes every form field as a part, then every file as a part with its raw contents, then the
    ''' closing delimiter.
    ''' </summary>
    Private Shared Function Multipart(ByVal form As Dictionary(Of String, String), ByVal files As IDictionary(Of String, String), ByVal fileName As String) As Byte()
        Dim ms As New IO.MemoryStream, w = Sub(t As String) ms.Write(Text.Encoding.UTF8.GetBytes(t), 0, Text.Encoding.UTF8.GetByteCount(t))
        For Each kv In form
            ' Field values are written as they are, without encoding, inside parts delimited by
            ' Boundary.
            w("--" & Boundary & vbCrLf & "Content-Disposition: form-data; name=""" & kv.Key & """" & vbCrLf & vbCrLf & kv.Value & vbCrLf)
        Next
        For Each f In files
            ' When fileName is given it names every file sent; otherwise the local file name is
            ' used. The content type comes from the file's extension.
            w("--" & Boundary & vbCrLf & "Content-Disposition: form-data; name=""" & f.Key & """; filename=""" & If(fileName, IO.Path.GetFileName(f.Value)) & """" & vbCrLf &
              "Content-Type: " & Web.MimeMapping.GetMimeMapping(f.Value) & vbCrLf & vbCrLf)
            Dim data = IO.File.ReadAllBytes(f.Value)
            ms.Write(data, 0, data.Length)
            w(vbCrLf)
        Next
        ' The closing delimiter is the boundary with a trailing "--".
        w("--" & Boundary & "--" & vbCrLf)
        Return ms.ToArray()
    End Function

    Private Shared Function Attr(ByVal tag As String, ByVal name As String) As String
        ' The attribute must be preceded by whitespace and double-quoted, so "name" does not match
        ' inside "data-name". A missing attribute gives "" because a failed match's group value is
        ' empty.
        Return Regex.Match(tag, "\s" & name & "=""([^""]*)""", RegexOptions.IgnoreCase).Groups(1).Value
    End Function

    ''' <summary>
    ''' The same value goes into the Content-Type header and into each part delimiter, so the server
    ''' can split the body.
    ''' </summary>
    Private Const Boundary As String = "----LanmetecTestBoundary"

    Private Function Send(ByVal method As String, ByVal address As String, ByVal body As String, Optional ByVal multipartBody As Byte() = Nothing) As String
        Dim req = CType(WebRequest.Create(address), HttpWebRequest)
        req.Method = method
        req.CookieContainer = Cookies
        ' 300000 ms is five minutes.
        req.Timeout = 300000
        If User IsNot Nothing Then req.Headers("X-Test-User") = User
        ' When both are given, body wins; Post passes Nothing as body whenever it sends multipart.
        If body IsNot Nothing Then
            req.ContentType = "application/x-www-form-urlencoded"
            Dim bytes = Text.Encoding.UTF8.GetBytes(body)
            req.GetRequestStream().Write(bytes, 0, bytes.Length)
        ElseIf multipartBody IsNot Nothing Then
            req.ContentType = "multipart/form-data; boundary=" & Boundary
            req.GetRequestStream().Write(multipartBody, 0, multipartBody.Length)
        End If
        Dim resp As HttpWebResponse
        Try
            resp = CType(req.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            resp = CType(ex.Response, HttpWebResponse)
        End Try
        Status = CInt(resp.StatusCode)
        ' HttpWebRequest follows redirects by default, so this is the final address, which Post
        ' resolves form actions against.
        Url = resp.ResponseUri.ToString()
        Using ms As New IO.MemoryStream
            resp.GetResponseStream().CopyTo(ms)
            Bytes = ms.ToArray()
        End Using
        ' The body is always decoded as UTF-8 whatever charset the response declares; Bytes keeps
        ' the raw content.
        Html = Text.Encoding.UTF8.GetString(Bytes)
        resp.Close()
        Return Html
    End Function
End Class
