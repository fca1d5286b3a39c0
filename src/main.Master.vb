' Builds an Office-style ribbon on every page that uses this master, and turns ribbon and button
' clicks into page navigation or changes to stored settings. MasterLoad runs during OnInit and
' builds the ribbon through clsOfficeRibbon. It links the ribbon to the page's Manager1,
' OfficeRibbon1 and Workspace1 controls and keeps the buttons it creates in WithEvents fields, so
' the Click handlers below can fire. State moves between requests through SaveSetting and
' ReadSetting under keys such as "ActiveTab", "helpfile", "permissions" and "blnConnected". The
' sign-in handler writes these keys and the two log-off handlers clear them.
Imports System.Web.UI.WebControls
Imports Kimmo
Imports OfficeWebUI


Public Class Main
    Inherits System.Web.UI.MasterPage

    ''' <summary>
    ''' Public and WithEvents, so each new instance made in MasterLoad is bound to the
    ''' ORH_ButtonClick, ORH_GroupClick and ORH_TabClick handlers.
    ''' </summary>
    Public WithEvents ORH As clsOfficeRibbon
    Private strProjectID As String = ""
    Private WithEvents txtUserName As TextBox
    Private WithEvents txtPassWord As TextBox
    Private WithEvents nButton As OfficeWebUI.Ribbon.MediumItem

    Private WithEvents nLogOff As Ribbon.MediumItem
    Private WithEvents nLogOff1 As Ribbon.MediumItem

    Private WithEvents cmdToday As Ribbon.MediumItem
    Private CurrentUser As clsUsers

    Private WithEvents cmdPortfolio As Ribbon.MediumItem
    Private WithEvents cmdPeople As Ribbon.MediumItem
    Private WithEvents cmdWorkstream As Ribbon.MediumItem
    Private WithEvents cmdProjects As Ribbon.MediumItem
    Private WithEvents cmdDashboard As Ribbon.MediumItem
    Private WithEvents cmdProgressReport As Ribbon.MediumItem
    Private WithEvents cmdHistory As Ribbon.MediumItem
    Private WithEvents cmdPresentation As Ribbon.MediumItem

    Protected Sub SearchMethod(ByVal sender As Object, ByVal e As EventArgs)

    End Sub
    ''' <summary>
    ''' MasterLoad runs here on every request, postbacks included, so the ribbon is rebuilt and the
    ''' WithEvents fields are set again before the Load stage and before postback events are raised.
    ''' </summary>
    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)

        MasterLoad()

    End Sub
    Public Sub ButtonClick()
    End Sub
    Public Sub GroupClick(ByVal grpName As String)


    End Sub
    ''' <summary>
    ''' The Start and End calls below come in nested pairs (application menu, backstage pages, menu
    ''' items, extra controls area), and items go between the matching pair. Keep this order when
    ''' adding entries.
    ''' </summary>
    Public Sub MasterLoad()
        Dim lstRibbonWeb As New List(Of String) 'names list of controls in Office ribbons


        ' Each call makes a new ribbon object, and assigning it to the WithEvents field moves the
        ' event handlers onto that new instance.
        ORH = New Kimmo.clsOfficeRibbon

        With ORH
            .OfficeRibbonStart("OfficeRibbon1")
            .ImagesFolder = "~/images/"
            .ImageSuffix = ".gif"
            .MasterManager = Manager1       'Link to manager where to add client scripts
            .MasterRibbon = OfficeRibbon1   'Link to ribbon control
            .MasterWorkSpace = Workspace1   'Link to workspace control
            .Clear()
            .ShowHelpButton = True
            .ApplicationMenuColor = "lightblue"
            .ApplicationMenuText = "TheReporter"
            .ApplicationMenuType = OfficeWebUI.ApplicationMenuType.ApplicationMenuWindows7
            .ShowToggleButton = True
            .ExtraText = "Developed by Sam Carter - sam.carter@mail.example"
            .HelpURL = ""
            ' Stored under "helpfile" so the help button handler can read it back on a later
            ' request.
            SaveSetting("helpfile", .HelpURL)
            .ShowLeftPanel(False)

            .ApplicationMenuStart()
            .BackstagePagesStart()
            .AddBackStage("Reports", "Reports", "")
            .AddBackStage("Statistics", "General", "")
            .BackstagePagesEnd()
            .MenuItemsStart()
            .MenuItemsEnd()


            .ApplicationMenuEnd()
            .ExtraControlsAreaStart()

            .ExtraControlsAreaEnd()
            .ContextsStart()
            .AddRibbonContext("thereporter", "Report.Show", False, "transparent")

            ' Set from the stored "permissions" value before any tab, group or button is added.
            ' Both log-off handlers reset that value to an empty string.
            .Permissions = ReadSetting("permissions")

            .AddTab("thereporter", "tabthereporter", "Report.Show", "reporter16", True, "", "")

            ' Groups and zones are named by id strings. The first argument of each AddButton call
            ' must match the id of an existing group or zone, such as "grpWorkStream" or the zone
            ' "grpWorkStream0" added below.
            .AddGroup("tabthereporter", "grpWorkStream", "Portfolio", False, "", True, Nothing, False)

            ' The image name changes with the day of the month: on the 7th it is "day7". The
            ' tooltip adds field 1 of Today.ToString(), split on a space, to its text.
            cmdToday = .AddButton("grpWorkStream", "today", "Today", "day" & Today.Day, False, "Portfolio Dashboard today, " & MvField(Today.ToString(), 1, " "), "frmToday.aspx", clsOfficeRibbon.ButtonSizeEnum.Large, "")
            cmdPortfolio = .AddButton("grpWorkStream", "portfolio", "Portfolio", "portfolio", False, "Portfolio", "frmPortfolio.aspx", clsOfficeRibbon.ButtonSizeEnum.Large, "")
            cmdWorkstream = .AddButton("grpWorkStream", "workstream", "Workstream", "workstream", False, "Workstream", "frmWorkstream.aspx", clsOfficeRibbon.ButtonSizeEnum.Large, "")

            .AddZone("grpWorkStream", "grpWorkStream0", "", True)

            cmdPeople = .AddButton("grpWorkStream0", "people", "People", "people32", False, "People working for the work streams", "frmPeople.aspx", clsOfficeRibbon.ButtonSizeEnum.Large, "")
            cmdProjects = .AddButton("grpWorkStream0", "projects", "Projects", "project", False, "Projects belonging to work streams", "frmProjects.aspx", clsOfficeRibbon.ButtonSizeEnum.Large, "")
            cmdHistory = .AddButton("grpWorkStream0", "history", "History", "history", False, "Historical trends for projects", "frmProjectsHistory.aspx", clsOfficeRibbon.ButtonSizeEnum.Large, "")

            .AddGroup("tabthereporter", "grpReporting", "Reporting", False, "", True, Nothing, False)


            cmdProgressReport = .AddButton("grpReporting", "progressreport", "Progress Report", "progress", False, "Progress Report", "frmProgressReport.aspx", clsOfficeRibbon.ButtonSizeEnum.Large, "")
            cmdDashboard = .AddButton("grpReporting", "reports", "Reports", "report16", False, "Reports", "frmReports.aspx", clsOfficeRibbon.ButtonSizeEnum.Large, "")

            .AddGroup("tabthereporter", "grptools", "Tools", False, "", True, Nothing, False)


            .AddButton("grptools", "gis", "Maps", "map", False, "Global Information System Maps", "frmGIS.aspx", clsOfficeRibbon.ButtonSizeEnum.Large, "")
            .AddButton("grptools", "filemanager", "Documents", "filemanager", False, "Documents Manager", "frmDocuments.aspx", clsOfficeRibbon.ButtonSizeEnum.Large, "")
            .AddButton("grptools", "settings", "Settings", "settings", False, "Settings", "frmSettings.aspx", clsOfficeRibbon.ButtonSizeEnum.Large, "")


            .AddGroup("tabthereporter", "grpusers", "Users", False, "User Administration", True, Nothing, False)


            .AddButton("grpusers", "usergroups", "Groups", "group16", False, "Define the groups of users for permission purposes", "frmGroups.aspx?action=report", clsOfficeRibbon.ButtonSizeEnum.Large, "")
            .AddButton("grpusers", "users", "Users", "profile16", False, "Capture and update the users who will use the application", "frmUsers.aspx?action=report", clsOfficeRibbon.ButtonSizeEnum.Large, "")
            ' Unlike the other buttons, Log Off has an empty URL argument, and its work is done in
            ' nLogOff_Click.
            nLogOff = .AddButton("grpusers", "logoff", "Log Off", "keyt", False, "Log Off", "", clsOfficeRibbon.ButtonSizeEnum.Large, "")
            nLogOff.Enabled = True

            ' Reopens the tab saved by ORH_TabClick on an earlier request, such as
            ' "tabthereporter". When nothing has been saved, the tab is left as AddTab set it.
            If Len(ReadSetting("ActiveTab").ToString) > 0 Then
                .ShowTab(ReadSetting("ActiveTab"))
            End If




        End With


    End Sub
    Private Sub ORH_ButtonClick(ByVal ButtonID As String, ByVal ButtonText As String) Handles ORH.ButtonClick


    End Sub

    Private Sub ORH_GroupClick(ByVal GroupID As String, ByVal GroupText As String) Handles ORH.GroupClick


    End Sub

    Private Sub ORH_TabClick(ByVal TabID As String, ByVal TabText As String) Handles ORH.TabClick


        ' Saves the clicked tab id so the next MasterLoad can show the same tab again.
        SaveSetting("ActiveTab", TabID)

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Private Sub OfficeRibbon1_HelpButtonServerClick(sender As Object, e As System.EventArgs) Handles OfficeRibbon1.HelpButtonServerClick

        ' Uses the URL that MasterLoad stored under "helpfile", not the ribbon's HelpURL property
        ' directly.
        Call WebSite.GotoPage(ReadSetting("helpfile"))

    End Sub

    ''' <summary>
    ''' Both fields must be non-empty. An empty one shows an alert and leaves the handler before any
    ''' connection is tried.
    ''' </summary>
    Private Sub nButton_Click(sender As System.Object, e As System.EventArgs) Handles nButton.Click
        Dim strusername As String, strPassword As String, strDataBasePath As String
        strusername = txtUserName.Text
        strPassword = txtPassWord.Text

        If Len(strusername) = 0 Then
            Call clsFineUI.MyAlert("User Name Error" _
                          , "The user name has not been specified!", "")
            Exit Sub
        End If

        If Len(strPassword) = 0 Then
            Call clsFineUI.MyAlert("Password Error" _
                          , "The password has not been specified!", "")
            Exit Sub
        End If
        ' The file name is joined straight onto the folder path with no separator, so
        ' DomainDatabasePath must return a path that already ends with one.
        strDataBasePath = WebSite.DomainDatabasePath() & "TheReporter.sdf"


        ' Set before OpenConnection so the connection is opened with this option in effect.
        SQLCompact.UseDataFolder = True
        SQLCompact.OpenConnection(strDataBasePath, strusername, strPassword, False, False)

        ' These settings are written only after OpenConnection returns; if it throws, none of them
        ' is saved and the user stays signed out. The password is not kept once it has been used.
        SaveSetting("username", strusername)
        SaveSetting("password", "")
        SaveSetting("blnConnected", "1")

        ' Short dates then show day, month and four-digit year: the 5th day of the 3rd month shows
        ' as 05/03 followed by the year.
        RegionalSettingsUpdateShortDate("dd/MM/yyyy")

        WebSite.GotoPage("frmPeople.aspx")
    End Sub

    ''' <summary>
    ''' Clears every session key that sign-in and the ribbon depend on, then returns to
    ''' Default.aspx. blnValidUser and blnConnected are written here as the number 0, while sign-in
    ''' writes blnConnected as the string "1".
    ''' </summary>
    Private Sub nLogOff_Click(sender As System.Object, e As System.EventArgs) Handles nLogOff.Click


        SaveSetting("Host", "")
        SaveSetting("Database", "")
        SaveSetting("blnValidUser", 0)
        SaveSetting("blnConnected", 0)
        SaveSetting("permissions", "")
        SaveSetting("CurrentUser", "")


        WebSite.GotoPage("Default.aspx")

    End Sub

    ''' <summary>
    ''' Clears the same keys as nLogOff_Click in a different order. Keep both handlers in step when
    ''' a key is added.
    ''' </summary>
    Private Sub nLogOff1_Click(sender As System.Object, e As System.EventArgs) Handles nLogOff1.Click
        SaveSetting("CurrentUser", "")

        SaveSetting("Host", "")
        SaveSetting("Database", "")
        SaveSetting("blnValidUser", 0)
        SaveSetting("blnConnected", 0)
        SaveSetting("permissions", "")

        WebSite.GotoPage("Default.aspx")

    End Sub

    ''' <summary>
    ''' Each navigation handler below opens the page given as the URL for its button in MasterLoad.
    ''' </summary>
    Private Sub cmdToday_Click(sender As System.Object, e As System.EventArgs) Handles cmdToday.Click
        WebSite.GotoPage("frmToday.aspx")

    End Sub

    Private Sub cmdPortfolio_Click(sender As System.Object, e As System.EventArgs) Handles cmdPortfolio.Click
        WebSite.GotoPage("frmPortfolio.aspx")

    End Sub


    Private Sub cmdWorkstream_Click(sender As System.Object, e As System.EventArgs) Handles cmdWorkstream.Click
        WebSite.GotoPage("frmWorkstream.aspx")

    End Sub

    Private Sub cmdPeople_Click(sender As System.Object, e As System.EventArgs) Handles cmdPeople.Click
        WebSite.GotoPage("frmPeople.aspx")

    End Sub

    Private Sub cmdProjects_Click(sender As System.Object, e As System.EventArgs) Handles cmdProjects.Click
        WebSite.GotoPage("frmProjects.aspx")

    End Sub

    ''' <summary>
    ''' cmdDashboard is the button labelled "Reports", so it opens frmReports.aspx.
    ''' </summary>
    Private Sub cmdDashboard_Click(sender As System.Object, e As System.EventArgs) Handles cmdDashboard.Click
        WebSite.GotoPage("frmReports.aspx")

    End Sub

    Private Sub cmdProgressReport_Click(sender As System.Object, e As System.EventArgs) Handles cmdProgressReport.Click
        WebSite.GotoPage("frmProgressReport.aspx")

    End Sub

    Private Sub cmdHistory_Click(sender As System.Object, e As System.EventArgs) Handles cmdHistory.Click
        WebSite.GotoPage("frmProjectsHistory.aspx")

    End Sub

    Private Sub cmdPresentation_Click(sender As System.Object, e As System.EventArgs) Handles cmdPresentation.Click
        WebSite.GotoPage("frmProjectsPresentation.aspx")

    End Sub


End Class
