' Stands in for OfficeWebUI.OfficeRibbon: draws its contexts with their tab headers, then the groups of the selected tab.
Imports System.Web.UI
Imports OfficeWebUI.Ribbon

Public Class OfficeRibbon
    Inherits Control
    Implements INamingContainer, IPostBackEventHandler

    Public Property ShowHelpButton As Boolean
    ' ID of the tab whose groups are shown; the first tab when no tab has this ID.
    Public Property SelectedTab As String = ""

    Public Event HelpButtonServerClick As EventHandler

    Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        RaiseEvent HelpButtonServerClick(Me, EventArgs.Empty)
    End Sub

    Friend Function CurrentTab() As RibbonTab
        Dim first As RibbonTab = Nothing
        For Each context As Control In Controls
            For Each tab As RibbonTab In context.Controls
                If tab.ID = SelectedTab Then Return tab
                If first Is Nothing Then first = tab
            Next
        Next
        Return first
    End Function

    Protected Overrides Sub Render(writer As HtmlTextWriter)
        writer.Write("<div class=""o-ribbon"" id=""" & ClientID & """><div class=""o-tabs"">")
        If ShowHelpButton Then writer.Write(PostBackLink(Me, "o-help", "Help", "?"))
        RenderChildren(writer)
        writer.Write("</div><div class=""o-body"">")
        Dim tab = CurrentTab()
        If tab IsNot Nothing Then tab.RenderGroups(writer)
        writer.Write("</div></div>")
    End Sub
End Class
