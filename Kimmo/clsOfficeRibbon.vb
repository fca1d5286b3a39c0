Imports OfficeWebUI
Imports OfficeWebUI.Ribbon

' Builds the master page ribbon (contexts, tabs, groups, zones, buttons) on the OfficeRibbon control.
Public Class clsOfficeRibbon

    ''' <summary>
    ''' AddButton takes this as its Size.
    ''' </summary>
    Public Enum ButtonSizeEnum
        Large
    End Enum

    ' The ribbon buttons that frmGroups' permission tree grants; buttons it does not list are always shown.
    Private Shared ReadOnly PermissionKeys As String() = {"filemanager", "reports", "usergroups", "users"}

    ''' <summary>
    ''' The three events are raised from the click handlers below, with the sender's ID and Text.
    ''' </summary>
    Public Event TabClick(ByVal TabID As String, ByVal TabText As String)
    Public Event GroupClick(ByVal GroupID As String, ByVal GroupText As String)
    Public Event ButtonClick(ByVal ButtonID As String, ByVal ButtonText As String)

    ''' <summary>
    ''' Images are ImagesFolder &amp; name &amp; ImageSuffix; for example, "~/images/", "save" and
    ''' ".png" give "~/images/save.png".
    ''' </summary>
    Public Property ImagesFolder As String = ""
    Public Property ImageSuffix As String = ""
    Public Property MasterManager As Manager
    Public Property MasterRibbon As OfficeRibbon
    Public Property MasterWorkSpace As OfficeWorkspace
    Public Property ApplicationMenuColor As String = ""
    Public Property ApplicationMenuText As String = ""
    Public Property ApplicationMenuType As ApplicationMenuType
    Public Property ShowToggleButton As Boolean
    Public Property ExtraText As String = ""
    Public Property HelpURL As String = ""
    ' MV list of the permission keys of the user's group; "" shows every button.
    Public Property Permissions As String = ""

    Public Property ShowHelpButton As Boolean
        Get
            ' MasterRibbon must be set before this property is used.
            Return MasterRibbon.ShowHelpButton
        End Get
        Set(value As Boolean)
            MasterRibbon.ShowHelpButton = value
        End Set
    End Property

    ' The application menu, backstage, extra controls and left panel are not drawn; these calls only mark the sections.
    Public Sub OfficeRibbonStart(ByVal RibbonName As String)
    End Sub

    Public Sub ShowLeftPanel(ByVal Show As Boolean)
    End Sub

    Public Sub ApplicationMenuStart()
    End Sub

    Public Sub ApplicationMenuEnd()
    End Sub

    Public Sub BackstagePagesStart()
    End Sub

    Public Sub BackstagePagesEnd()
    End Sub

    Public Sub AddBackStage(ByVal PageID As String, ByVal Text As String, ByVal URL As String)
    End Sub

    Public Sub MenuItemsStart()
    End Sub

    Public Sub MenuItemsEnd()
    End Sub

    Public Sub ExtraControlsAreaStart()
    End Sub

    Public Sub ExtraControlsAreaEnd()
    End Sub

    Public Sub ContextsStart()
    End Sub

    Public Sub Clear()
        ' This removes every context and what is under it, so the ribbon can be rebuilt.
        MasterRibbon.Controls.Clear()
    End Sub

    Public Sub AddRibbonContext(ByVal ContextID As String, ByVal Text As String, ByVal Visible As Boolean, ByVal Color As String)
        ' Contexts sit directly on the ribbon; the tabs below find them by ID.
        MasterRibbon.Controls.Add(New RibbonContext With {.ID = ContextID, .Text = Text, .Color = Color})
    End Sub

    Public Sub AddTab(ByVal ContextID As String, ByVal TabID As String, ByVal Text As String, ByVal Image As String, ByVal b As Boolean, ByVal s1 As String, ByVal s2 As String)
        Dim tab As New RibbonTab With {.ID = TabID, .Text = Text, .ImageUrl = ImagesFolder & Image & ImageSuffix}
        AddHandler tab.Click, AddressOf Tab_Click
        ' FindControl needs the context already added; otherwise it returns Nothing and the Add
        ' call throws. Build in the order context, tab, group, zone, button.
        MasterRibbon.FindControl(ContextID).Controls.Add(tab)
    End Sub

    Public Sub AddGroup(ByVal TabID As String, ByVal GroupID As String, ByVal Text As String, ByVal b1 As Boolean, ByVal ToolTip As String, ByVal b2 As Boolean, ByVal o As Object, ByVal b3 As Boolean)
        Dim group As New RibbonGroup With {.ID = GroupID, .Text = Text, .ToolTip = ToolTip}
        AddHandler group.Click, AddressOf Group_Click
        ' The tab must already be on the ribbon.
        MasterRibbon.FindControl(TabID).Controls.Add(group)
    End Sub

    Public Sub AddZone(ByVal GroupID As String, ByVal ZoneID As String, ByVal s As String, ByVal b As Boolean)
        MasterRibbon.FindControl(GroupID).Controls.Add(New RibbonZone With {.ID = ZoneID})
    End Sub

    ' Adds the button to a group or zone; returns Nothing when Permissions lacks its key.
    Public Function AddButton(ByVal ParentID As String, ByVal ButtonID As String, ByVal Text As String, ByVal Image As String, ByVal b As Boolean, ByVal ToolTip As String, ByVal URL As String, ByVal Size As ButtonSizeEnum, ByVal s As String) As MediumItem
        ' A button is hidden only when Permissions is non-empty, the button's ID in lower case is
        ' one of the PermissionKeys, and Permissions does not list it. For example, with
        ' Permissions listing only "reports", a "users" button returns Nothing while "reports" and
        ' "home" are added.
        If Len(Permissions) > 0 AndAlso Array.IndexOf(PermissionKeys, LCase(ButtonID)) >= 0 AndAlso clsDL.MvSearch(Permissions, ButtonID, clsDL.VM) = 0 Then Return Nothing
        Dim button As New MediumItem With {.ID = ButtonID, .Text = Text, .ImageUrl = ImagesFolder & Image & ImageSuffix, .ToolTip = ToolTip, .NavigateUrl = URL}
        AddHandler button.Click, AddressOf Button_Click
        ' The group or zone must already exist. Callers must allow for a Nothing result.
        MasterRibbon.FindControl(ParentID).Controls.Add(button)
        Return button
    End Function

    Public Sub ShowTab(ByVal TabID As String)
        MasterRibbon.SelectedTab = TabID
    End Sub

    Private Sub Tab_Click(sender As Object, e As EventArgs)
        ' sender is an Object, so ID and Text are resolved at run time from the clicked tab.
        RaiseEvent TabClick(sender.ID, sender.Text)
    End Sub

    Private Sub Group_Click(sender As Object, e As EventArgs)
        RaiseEvent GroupClick(sender.ID, sender.Text)
    End Sub

    Private Sub Button_Click(sender As Object, e As EventArgs)
        RaiseEvent ButtonClick(sender.ID, sender.Text)
    End Sub

End Class
