' Inherited by clsDL, SQLCompact, WebSite, Files and clsFineUI, so that names used bare through several of them resolve to one member.
Imports System.IO
Imports System.Web

Public Class KimmoBase

    Public Shared UseParentPath As Boolean
    Public Shared ParentPath As String = ""

    ' Settings and parameters live in the user's session as text, each under its own prefix;
    ' keys ignore case and an unset key reads as "".
    Friend Shared Function SessionRead(ByVal key As String) As String
        Dim v = HttpContext.Current.Session(LCase(key))
        If v Is Nothing Then Return ""
        Return v.ToString
    End Function

    Friend Shared Sub SessionWrite(ByVal key As String, ByVal value As Object)
        HttpContext.Current.Session(LCase(key)) = If(value Is Nothing, "", value.ToString)
    End Sub

    Public Shared Function GetParameter(ByVal key As String) As String
        Return SessionRead("parameter:" & key)
    End Function

    Public Shared Sub SetParameter(ByVal key As String, ByVal value As Object)
        SessionWrite("parameter:" & key, value)
    End Sub

    Public Shared Sub GotoPage(ByVal url As String, Optional ByVal b As Boolean = False)
        If UseParentPath Then url = ParentPath & "/" & url
        HttpContext.Current.Response.Redirect(url, False)
    End Sub

    Public Shared Function File_Data(ByVal upload As FineUI.FileUpload) As String
        Using reader As New StreamReader(upload.PostedFile.InputStream)
            Return reader.ReadToEnd
        End Using
    End Function

End Class
