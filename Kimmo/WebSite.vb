Imports System.IO
Imports System.Web

''' <summary>
''' Static helpers tied to the current HTTP request: reading the query string, building a script
''' redirect, URL encoding and mapping virtual paths to disk. The folder and file helpers work on
''' virtual paths through MapPath, so they need a request context.
''' </summary>
Public Class WebSite
    Inherits KimmoBase

    Public Shared Function GetQueryValue(ByVal key As String) As String
        ' A key missing from the query string gives "" instead of Nothing.
        Return If(HttpContext.Current.Request.QueryString(key), "")
    End Function

    Public Shared Function GotoPageScript(ByVal url As String) As String
        ' When UseParentPath is set, url gets ParentPath and "/" in front of it.
        If UseParentPath Then url = ParentPath & "/" & url
        ' Single quotes are escaped for the JavaScript string literal: "it's.aspx" becomes
        ' it\'s.aspx.
        Return "window.location.href='" & url.Replace("'", "\'") & "';"
    End Function

    Public Shared Function URLEncode(ByVal s As String) As String
        Return HttpUtility.UrlEncode(s)
    End Function

    Public Shared Function URLDecode(ByVal s As String) As String
        Return HttpUtility.UrlDecode(s)
    End Function

    Public Shared Function MapPath(ByVal path As String) As String
        ' Backslashes become forward slashes first, so "~\img\a.png" maps like "~/img/a.png".
        Return HttpContext.Current.Server.MapPath(path.Replace("\", "/"))
    End Function

    ' A folder relative to the web root; nothing happens when it exists.
    Public Shared Sub Directory_Create(ByVal folder As String)
        Directory.CreateDirectory(MapPath("~/" & folder))
    End Sub

    ' The App_Data folder, ending with a separator.
    Public Shared Function DomainDatabasePath() As String
        Return MapPath("~/App_Data") & Path.DirectorySeparatorChar
    End Function

    Public Shared Sub File_Copy(ByVal source As String, ByVal target As String, ByVal overwrite As Boolean)
        ' Both source and target are virtual paths; overwrite decides whether an existing target
        ' is replaced.
        File.Copy(MapPath(source), MapPath(target), overwrite)
    End Sub

End Class
