Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Serves a copy of src/ (with a fresh database) through start.sh on a loopback port, and posts
''' Web Forms pages back the way a browser does.</summary>
Public Class SiteFixture
    Implements IDisposable

    Public Shared ReadOnly Repo As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../.."))
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "reportshow-site-" & Process.GetCurrentProcess().Id)
    Public ReadOnly Port As Integer = 8300 + Process.GetCurrentProcess().Id Mod 500

    Public Sub New()
        Copy(Path.Combine(Repo, "src"), Root)
        File.Delete(Path.Combine(Root, "App_Data", "TheReporter.sdf"))
        Run("")
    End Sub

    Private Shared Sub Copy(ByVal source As String, ByVal target As String)
        Directory.CreateDirectory(target)
        For Each f In Directory.GetFiles(source)
            If Not f.EndsWith(".vb") Then File.Copy(f, Path.Combine(target, Path.GetFileName(f)), True)
        Next
        For Each d In Directory.GetDirectories(source)
            If Path.GetFileName(d) <> "obj" Then Copy(d, Path.Combine(target, Path.GetFileName(d)))
        Next
    End Sub

    Private Sub Run(ByVal argument As String)
        Dim info As New ProcessStartInfo("bash", Path.Combine(Repo, "start.sh") & " " & argument) With {.UseShellExecute = False}
        info.EnvironmentVariables("PORT") = Port.ToString
        info.EnvironmentVariables("ROOT") = Root
        info.EnvironmentVariables("NO_BUILD") = "1"
        Process.Start(info).WaitForExit()
    End Sub

    Public Function Url(ByVal page As String) As String
        Return "http://127.0.0.1:" & Port & "/" & page
    End Function

    ''' <summary>A browser signed in through Default.aspx (which opens the database), not yet on a page.</summary>
    Public Function SignIn() As Browser
        Dim browser As New Browser With {.FollowRedirects = False}
        browser.Get(Url("Default.aspx"))
        browser.FollowRedirects = True
        Return browser
    End Function

    ''' <summary>Runs SQL lines against the site's database with the sqlite3 shell.</summary>
    Public Sub Sql(ByVal ParamArray lines() As String)
        Dim info As New ProcessStartInfo("sqlite3", Path.Combine(Root, "App_Data", "TheReporter.sdf")) With {.UseShellExecute = False, .RedirectStandardInput = True}
        Dim run = Process.Start(info)
        For Each line In lines
            run.StandardInput.WriteLine(line)
        Next
        run.StandardInput.Close()
        run.WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Run("stop")
        Directory.Delete(Root, True)
    End Sub

End Class

''' <summary>Tests that drive the site a SiteFixture serves; P prefixes the controls of a content page of main.Master.</summary>
Public MustInherit Class SiteTests
    Implements IClassFixture(Of SiteFixture)

    Protected Const P As String = "ctl00$ContentPlaceHolder1$"
    Protected ReadOnly Site As SiteFixture

    Protected Sub New(ByVal site As SiteFixture)
        Me.Site = site
    End Sub

    ''' <summary>Signs in and opens the page.</summary>
    Protected Function Open(ByVal page As String) As Browser
        Dim browser = Site.SignIn()
        browser.Get(Site.Url(page))
        Return browser
    End Function

End Class

''' <summary>A browser session: keeps the cookies and the page's hidden fields, follows redirects.</summary>
Public Class Browser
    Inherits WebClient

    Private ReadOnly Cookies As New CookieContainer
    Public Html As String = ""
    Public Address As String = ""
    Public FollowRedirects As Boolean = True

    Protected Overrides Function GetWebRequest(ByVal address As Uri) As WebRequest
        Dim request = CType(MyBase.GetWebRequest(address), HttpWebRequest)
        request.CookieContainer = Cookies
        request.AllowAutoRedirect = FollowRedirects
        request.Timeout = 120000
        Return request
    End Function

    Protected Overrides Function GetWebResponse(ByVal request As WebRequest) As WebResponse
        Dim response = MyBase.GetWebResponse(request)
        Address = If(response.Headers("Location"), response.ResponseUri.ToString)
        Return response
    End Function

    Public Function [Get](ByVal url As String) As String
        Html = DownloadString(url)
        Return Html
    End Function

    ''' <summary>The value of the FineUI field with the given ID (a text box or a text area).</summary>
    Public Shared Function Field(ByVal html As String, ByVal id As String) As String
        Return Regex.Match(html, id & "_in""[^>]*?(?:value=""([^""]*)""|>([^<]*)</textarea>)").Groups.Cast(Of Group).Skip(1).First(Function(g) g.Success).Value
    End Function

    ''' <summary>Posts the current page back with its hidden fields, the given fields and the event target.</summary>
    Public Function Post(ByVal target As String, ByVal ParamArray fields() As String) As String
        Dim values = FormFields(target, fields)
        Html = Text.Encoding.UTF8.GetString(UploadValues(Address, values))
        Return Html
    End Function

    ''' <summary>Posts the current page back as multipart form data with its hidden fields, the given fields, the event target and one file.</summary>
    Public Function PostFile(ByVal target As String, ByVal upload As String, ByVal fileName As String, ByVal content As String, ByVal ParamArray values() As String) As String
        Dim boundary = "----" & Guid.NewGuid().ToString("N")
        Dim fields = FormFields(target, values)
        Dim body As New Text.StringBuilder
        For Each key As String In fields
            body.Append("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & key & """" & vbCrLf & vbCrLf & fields(key) & vbCrLf)
        Next
        body.Append("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & upload & """; filename=""" & fileName & """" & vbCrLf &
                    "Content-Type: text/csv" & vbCrLf & vbCrLf & content & vbCrLf & "--" & boundary & "--" & vbCrLf)
        Headers(HttpRequestHeader.ContentType) = "multipart/form-data; boundary=" & boundary
        Html = Text.Encoding.UTF8.GetString(UploadData(Address, Text.Encoding.UTF8.GetBytes(body.ToString)))
        Return Html
    End Function

    ' The page's hidden fields, as the browser posts them back, the given name/value pairs and the event target.
    Private Function FormFields(ByVal target As String, ByVal fields() As String) As Specialized.NameValueCollection
        Dim values As New Specialized.NameValueCollection
        For Each m As Match In Regex.Matches(Html, "<input type=""hidden"" name=""([^""]*)""(?: id=""[^""]*"")? value=""([^""]*)""")
            values(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        For i = 0 To fields.Length - 2 Step 2
            values(fields(i)) = fields(i + 1)
        Next
        values("__EVENTTARGET") = target
        Return values
    End Function

End Class
