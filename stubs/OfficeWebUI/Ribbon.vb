' Stands in for the OfficeWebUI.Ribbon items: context, tab, group, zone and the image button MediumItem.
Imports System.Web
Imports System.Web.UI

Namespace Ribbon

    Public Class RibbonContext
        Inherits Control

        Public Property Text As String = ""
        Public Property Color As String = ""

        Protected Overrides Sub Render(writer As HtmlTextWriter)
            writer.Write("<span class=""o-context"" style=""background-color:" & HttpUtility.HtmlAttributeEncode(Color) & """>" & HttpUtility.HtmlEncode(Text) & "</span>")
            Dim current = CType(NamingContainer, OfficeRibbon).CurrentTab()
            For Each tab As RibbonTab In Controls
                tab.RenderHeader(writer, tab Is current)
            Next
        End Sub
    End Class

    ' Its header posts back and raises Click; the ribbon then shows its groups.
    Public Class RibbonTab
        Inherits Control
        Implements IPostBackEventHandler

        Public Property Text As String = ""
        Public Property ImageUrl As String = ""

        Public Event Click As EventHandler

        Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            CType(NamingContainer, OfficeRibbon).SelectedTab = ID
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

        Friend Sub RenderHeader(ByVal writer As HtmlTextWriter, ByVal selected As Boolean)
            writer.Write(PostBackLink(Me, If(selected, "o-tab o-selected", "o-tab"), Text, Image(Me, ImageUrl) & HttpUtility.HtmlEncode(Text)))
        End Sub

        Friend Sub RenderGroups(ByVal writer As HtmlTextWriter)
            RenderChildren(writer)
        End Sub

        Protected Overrides Sub Render(writer As HtmlTextWriter)
        End Sub
    End Class

    ' Its caption posts back and raises Click.
    Public Class RibbonGroup
        Inherits Control
        Implements IPostBackEventHandler

        Public Property Text As String = ""
        Public Property ToolTip As String = ""

        Public Event Click As EventHandler

        Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub Render(writer As HtmlTextWriter)
            writer.Write("<div class=""o-group"" id=""" & ClientID & """><div>")
            RenderChildren(writer)
            writer.Write("</div>" & PostBackLink(Me, "o-caption", ToolTip, HttpUtility.HtmlEncode(Text)) & "</div>")
        End Sub
    End Class

    Public Class RibbonZone
        Inherits Control

        Protected Overrides Sub Render(writer As HtmlTextWriter)
            writer.Write("<div class=""o-zone"" id=""" & ClientID & """>")
            RenderChildren(writer)
            writer.Write("</div>")
        End Sub
    End Class

    ' A large image button: a link to NavigateUrl, or without one a postback that raises Click.
    Public Class MediumItem
        Inherits Control
        Implements IPostBackEventHandler

        Public Property Text As String = ""
        Public Property ImageUrl As String = ""
        Public Property ToolTip As String = ""
        Public Property NavigateUrl As String = ""
        ' Only ever set True.
        Public Property Enabled As Boolean = True

        Public Event Click As EventHandler

        Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub Render(writer As HtmlTextWriter)
            Dim inner = Image(Me, ImageUrl) & HttpUtility.HtmlEncode(Text)
            If Len(NavigateUrl) > 0 Then
                writer.Write("<a class=""o-btn"" id=""" & ClientID & """ href=""" & HttpUtility.HtmlAttributeEncode(NavigateUrl) & """ title=""" & HttpUtility.HtmlAttributeEncode(ToolTip) & """>" & inner & "</a>")
            Else
                writer.Write(PostBackLink(Me, "o-btn", ToolTip, inner))
            End If
        End Sub
    End Class

End Namespace
