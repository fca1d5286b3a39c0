' Stands in for OfficeWebUI's Manager, OfficeMessageBox, OfficeWorkspace and ApplicationMenuType.
Imports System.Web
Imports System.Web.UI

Public Enum ApplicationMenuType
    ApplicationMenuWindows7
End Enum

' Writes the ribbon's style sheet into the page.
Public Class Manager
    Inherits Control

    Protected Overrides Sub Render(writer As HtmlTextWriter)
        writer.Write("<style type=""text/css"">" &
            ".o-ribbon{font:12px 'Segoe UI',Arial,sans-serif;background:#f3f6fb;border-bottom:1px solid #a9bfd6}" &
            ".o-tabs{padding:3px 4px 0;background:#dfe9f5}" &
            ".o-context{padding:2px 6px;margin-right:6px;font-weight:bold}" &
            ".o-tab{display:inline-block;padding:2px 8px;color:#15428b;text-decoration:none}" &
            ".o-tab img{vertical-align:middle;margin-right:3px}" &
            ".o-selected{background:#f3f6fb;border:1px solid #a9bfd6;border-bottom:none}" &
            ".o-help{float:right;padding:0 6px;font-weight:bold;text-decoration:none}" &
            ".o-body{padding:4px}" &
            ".o-group{display:inline-block;vertical-align:top;padding:0 6px;border-right:1px solid #c5d5e8;text-align:center}" &
            ".o-zone{display:inline-block;vertical-align:top}" &
            ".o-caption{display:block;color:#555;text-decoration:none}" &
            ".o-btn{display:inline-block;width:64px;vertical-align:top;color:#000;text-align:center;text-decoration:none}" &
            ".o-btn img{display:block;width:32px;height:32px;margin:2px auto}" &
            "</style>")
    End Sub
End Class

Public Class OfficeMessageBox
    Inherits Control
End Class

' Holds the page content under the ribbon.
<ParseChildren(False)>
Public Class OfficeWorkspace
    Inherits Control

    Protected Overrides Sub Render(writer As HtmlTextWriter)
        writer.Write("<div class=""o-workspace"">")
        RenderChildren(writer)
        writer.Write("</div>")
    End Sub
End Class

Friend Module Html
    ' A link that posts the page back to the control.
    Function PostBackLink(ByVal ctl As Control, ByVal css As String, ByVal title As String, ByVal inner As String) As String
        Dim script = ctl.Page.ClientScript.GetPostBackEventReference(ctl, "") & ";return false;"
        Return "<a class=""" & css & """ href=""#"" title=""" & HttpUtility.HtmlAttributeEncode(title) & """ onclick=""" & HttpUtility.HtmlAttributeEncode(script) & """>" & inner & "</a>"
    End Function

    Function Image(ByVal ctl As Control, ByVal url As String) As String
        Return "<img src=""" & HttpUtility.HtmlAttributeEncode(ctl.ResolveUrl(url)) & """ alt="""" />"
    End Function
End Module
