' Stands in for FineUI: the containers, which lay out their nested controls under their titles.
Imports System.Collections.Generic
Imports System.Web.UI

''' <summary>
''' Each container differs from ContainerBase only in the CSS class it writes and, for a few, in how
''' it draws its header or each item. The Region class names pair with the flex order rules in the
''' shared style block, so Top, Left, Center, Right and Bottom appear in that order whatever their
''' order in the markup. TabStrip draws a clickable bar and one page div per Tab child, and keeps
''' the chosen index in a hidden input that fTab updates and LoadPostData reads back.
''' </summary>
Public Class RegionPanel
    Inherits ContainerBase

    Protected Overrides ReadOnly Property CssName As String
        Get
            Return "f-regionpanel"
        End Get
    End Property
End Class

' A column (Left, Right, Center) or band (Top, Bottom) of a RegionPanel.
Public Class Region
    Inherits ContainerBase

    Public Property Position As String = "Center"

    Protected Overrides ReadOnly Property CssName As String
        Get
            Return "f-region f-region-" & LCase(Position)
        End Get
    End Property
End Class

Public Class Panel
    Inherits ContainerBase

    Protected Overrides ReadOnly Property CssName As String
        Get
            Return "f-panel"
        End Get
    End Property
End Class

Public Class ContentPanel
    Inherits Panel
End Class

' Each nested control on a row of its own: label then field.
Public Class Form
    Inherits ContainerBase

    Protected Overrides ReadOnly Property CssName As String
        Get
            Return "f-form"
        End Get
    End Property

    Protected Overrides Sub RenderItem(w As HtmlTextWriter, c As Control)
        If Not TypeOf c Is ControlBase Then
            c.RenderControl(w)
            Return
        End If
        w.AddAttribute("class", "f-row")
        w.RenderBeginTag("div")
        c.RenderControl(w)
        w.RenderEndTag()
    End Sub
End Class

Public Class SimpleForm
    Inherits Form

    Protected Overrides ReadOnly Property CssName As String
        Get
            Return "f-simpleform f-form"
        End Get
    End Property
End Class

' Its fields side by side.
Public Class FormRow
    Inherits ContainerBase

    Protected Overrides ReadOnly Property CssName As String
        Get
            Return "f-formrow"
        End Get
    End Property
End Class

Public Class Toolbar
    Inherits ContainerBase

    Protected Overrides ReadOnly Property CssName As String
        Get
            Return "f-toolbar"
        End Get
    End Property

    Protected Overrides Sub RenderHeader(w As HtmlTextWriter)
    End Sub
End Class

' The drop-down list of a SplitButton.
Public Class Menu
    Inherits ContainerBase

    Protected Overrides ReadOnly Property CssName As String
        Get
            Return "f-menu"
        End Get
    End Property
End Class

' A box over the page, shown while Hidden is False; its close mark hides it in the browser.
Public Class Window
    Inherits ContainerBase

    Protected Overrides ReadOnly Property CssName As String
        Get
            Return "f-window"
        End Get
    End Property

    Protected Overrides Sub RenderHeader(w As HtmlTextWriter)
        w.AddAttribute("class", "f-header")
        w.RenderBeginTag("div")
        w.AddAttribute("class", "f-close")
        w.AddAttribute("onclick", "document.getElementById('" & ClientID & "').style.display='none';")
        w.RenderBeginTag("span")
        w.Write("&#10005;")
        w.RenderEndTag()
        w.Write(Title)
        w.RenderEndTag()
    End Sub
End Class

' A page of a TabStrip; its title is shown on the strip.
Public Class Tab
    Inherits ContainerBase

    Public Property IconUrl As String
        Get
            Return VS("IconUrl", "")
        End Get
        Set(value As String)
            ViewState("IconUrl") = value
        End Set
    End Property

    Protected Overrides ReadOnly Property CssName As String
        Get
            Return "f-tab"
        End Get
    End Property

    Protected Overrides Sub RenderHeader(w As HtmlTextWriter)
    End Sub
End Class

' Shows its Tabs one at a time; the tab the user picked is posted back.
Public Class TabStrip
    Inherits ContainerBase
    Implements IPostBackDataHandler

    Public Property ActiveTabIndex As Integer
        Get
            Return VS("ActiveTabIndex", 0)
        End Get
        Set(value As Integer)
            ViewState("ActiveTabIndex") = value
        End Set
    End Property

    Protected Overrides ReadOnly Property CssName As String
        Get
            Return "f-tabstrip"
        End Get
    End Property

    Protected Overrides Sub Render(w As HtmlTextWriter)
        Dim tabs As New List(Of Tab)
        For Each c As Control In Controls
            If TypeOf c Is Tab Then tabs.Add(CType(c, Tab))
        Next
        AddCommon(w, CssName)
        w.RenderBeginTag("div")
        w.AddAttribute("type", "hidden")
        w.AddAttribute("name", UniqueID)
        w.AddAttribute("id", ClientID & "_at")
        w.AddAttribute("value", ActiveTabIndex.ToString())
        w.RenderBeginTag("input")
        w.RenderEndTag()
        w.AddAttribute("class", "f-tabbar")
        w.RenderBeginTag("div")
        For i = 0 To tabs.Count - 1
            If i = ActiveTabIndex Then w.AddAttribute("class", "f-on")
            w.AddAttribute("onclick", "fTab('" & ClientID & "'," & i & ")")
            w.RenderBeginTag("span")
            RenderIcon(w, tabs(i).IconUrl)
            w.Write(tabs(i).Title)
            w.RenderEndTag()
        Next
        w.RenderEndTag()
        For i = 0 To tabs.Count - 1
            w.AddAttribute("class", "f-tabpage")
            If i <> ActiveTabIndex Then w.AddAttribute("style", "display:none")
            w.RenderBeginTag("div")
            tabs(i).RenderControl(w)
            w.RenderEndTag()
        Next
        w.RenderEndTag()
    End Sub

    Public Function LoadPostData(postDataKey As String, postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        Dim i As Integer
        If Integer.TryParse(postCollection(UniqueID), i) Then ActiveTabIndex = i
        Return False
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
    End Sub
End Class
