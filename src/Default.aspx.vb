' Startup page that prepares site folders, reads the parent-path flag on the first request, opens
' the local compact database with fixed credentials, stores those credentials and a connected flag
' as settings, sets the short-date format, and then redirects. Everything except the flag handling
' runs on every load, postbacks included, and the redirect comes last, after the connection and
' settings are in place.
Imports Kimmo

Public Class [Default]
    Inherits System.Web.UI.Page

    Protected WithEvents PageManager1 As Global.FineUI.PageManager

    Dim bUseParentPath As String = ""

    Dim CurrentUser As clsUsers

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        WebSite.Directory_Create("Files")
        WebSite.Directory_Create("Reports")
        WebSite.Directory_Create("Fonts")
        WebSite.Directory_Create("Charts")
        WebSite.Directory_Create("GIS")
        WebSite.Directory_Create("GIS\Layers")
        WebSite.Directory_Create("GIS\Icons")

        If Not IsPostBack Then
            bUseParentPath = WebSite.GetQueryValue("usepath")
            ' Only a case-insensitive "true" turns the parent path on; a missing or any other
            ' value turns it off. This runs only on the first request, not on a postback.
            If LCase(bUseParentPath) = "true" Then
                clsDL.UseParentPath = True
                clsFineUI.UseParentPath = True
            Else
                clsDL.UseParentPath = False
                clsFineUI.UseParentPath = False
            End If
            ' Both classes receive the same path, so their path settings stay in step.
            clsDL.ParentPath = "/thereporter"
            clsFineUI.ParentPath = "/thereporter"
        End If

        ' The file name is appended directly, with no separator added here.
        Dim strDB_LocalFile = Kimmo.WebSite.DomainDatabasePath() & "TheReporter.sdf"
        Dim UserName As String = "demo_user"
        Dim Password As String = "YOUR_PASSWORD"

        Kimmo.SQLCompact.UseDataFolder = True
        Kimmo.SQLCompact.OpenConnection(strDB_LocalFile, UserName, Password, False, False)

        Kimmo.clsDL.SaveSetting("username", UserName)
        Kimmo.clsDL.SaveSetting("password", Password)
        Kimmo.clsDL.SaveSetting("blnConnected", "1")

        ' The pattern puts the day before the month, as two digits each, with a four-digit year.
        Kimmo.clsDL.RegionalSettingsUpdateShortDate("dd/MM/yyyy")

        Kimmo.WebSite.GotoPage("frmToday.aspx")

    End Sub

End Class
