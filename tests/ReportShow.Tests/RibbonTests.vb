Imports Kimmo
Imports OfficeWebUI
Imports OfficeWebUI.Ribbon
Imports Xunit

Public Class RibbonTests

    ' Parent, button ID and URL of the buttons MasterLoad (main.Master.vb) adds, in its order.
    Private Shared ReadOnly Buttons As String(,) = {
        {"grpWorkStream", "today", "frmToday.aspx"}, {"grpWorkStream", "portfolio", "frmPortfolio.aspx"},
        {"grpWorkStream", "workstream", "frmWorkstream.aspx"}, {"grpWorkStream0", "people", "frmPeople.aspx"},
        {"grpWorkStream0", "projects", "frmProjects.aspx"}, {"grpWorkStream0", "history", "frmProjectsHistory.aspx"},
        {"grpReporting", "progressreport", "frmProgressReport.aspx"}, {"grpReporting", "reports", "frmReports.aspx"},
        {"grptools", "gis", "frmGIS.aspx"}, {"grptools", "filemanager", "frmDocuments.aspx"},
        {"grptools", "settings", "frmSettings.aspx"}, {"grpusers", "usergroups", "frmGroups.aspx?action=report"},
        {"grpusers", "users", "frmUsers.aspx?action=report"}, {"grpusers", "logoff", ""}}

    ' Drives clsOfficeRibbon with MasterLoad's calls.
    Private Shared Function BuildRibbon(ByVal permissions As String) As OfficeRibbon
        Dim ribbon As New OfficeRibbon
        With New clsOfficeRibbon
            .ImagesFolder = "~/images/"
            .ImageSuffix = ".gif"
            .MasterRibbon = ribbon
            .Clear()
            .AddRibbonContext("thereporter", "Report.Show", False, "transparent")
            .Permissions = permissions
            .AddTab("thereporter", "tabthereporter", "Report.Show", "reporter16", True, "", "")
            .AddGroup("tabthereporter", "grpWorkStream", "Portfolio", False, "", True, Nothing, False)
            .AddZone("grpWorkStream", "grpWorkStream0", "", True)
            .AddGroup("tabthereporter", "grpReporting", "Reporting", False, "", True, Nothing, False)
            .AddGroup("tabthereporter", "grptools", "Tools", False, "", True, Nothing, False)
            .AddGroup("tabthereporter", "grpusers", "Users", False, "User Administration", True, Nothing, False)
            For i = 0 To Buttons.GetLength(0) - 1
                .AddButton(Buttons(i, 0), Buttons(i, 1), Buttons(i, 1), If(i = 0, "day" & Today.Day, Buttons(i, 1)), False, "", Buttons(i, 2), clsOfficeRibbon.ButtonSizeEnum.Large, "")
            Next
        End With
        Return ribbon
    End Function

    <Fact>
    Public Sub Ribbon_holds_every_button_with_its_url()
        Dim ribbon = BuildRibbon("")
        For i = 0 To Buttons.GetLength(0) - 1
            Dim button = CType(ribbon.FindControl(Buttons(i, 1)), MediumItem)
            Assert.Equal(Buttons(i, 2), button.NavigateUrl)
            Assert.Equal(Buttons(i, 0), button.Parent.ID)
        Next
        Assert.Equal("~/images/day" & Today.Day & ".gif", CType(ribbon.FindControl("today"), MediumItem).ImageUrl)
    End Sub

    <Fact>
    Public Sub Permissions_remove_the_buttons_a_group_lacks()
        Dim ribbon = BuildRibbon("filemanager" & clsDL.VM & "usergroups")
        Assert.Null(ribbon.FindControl("reports"))
        Assert.Null(ribbon.FindControl("users"))
        For Each kept In {"filemanager", "usergroups", "today", "settings", "logoff"}
            Assert.NotNull(ribbon.FindControl(kept))
        Next
    End Sub

End Class
