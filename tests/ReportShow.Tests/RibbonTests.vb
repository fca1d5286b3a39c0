Imports Xunit

' The ribbon that main.Master builds on every page.
Public Class RibbonTests
    Inherits SiteTests

    Public Sub New(ByVal site As SiteFixture)
        MyBase.New(site)
    End Sub

    <Fact>
    Public Sub Ribbon_buttons_open_their_pages_and_log_off_returns_to_default()
        ' With redirects off, Address keeps each response's Location header.
        Dim browser As New Browser With {.FollowRedirects = False}
        ' Default.aspx signs the browser in through its cookies.
        browser.Get(Site.Url("Default.aspx"))
        browser.Get(Site.Url("frmSettings.aspx"))
        For Each page In {"frmToday.aspx", "frmPortfolio.aspx", "frmWorkstream.aspx", "frmPeople.aspx", "frmProjects.aspx",
                          "frmProjectsHistory.aspx", "frmProgressReport.aspx", "frmReports.aspx", "frmGIS.aspx",
                          "frmDocuments.aspx", "frmSettings.aspx", "frmGroups.aspx?action=report", "frmUsers.aspx?action=report"}
            Assert.Contains("href=""" & page & """", browser.Html)
        Next
        ' The date image is named for today's day of the month, e.g. day7.gif on the seventh.
        Assert.Contains("day" & Today.Day & ".gif", browser.Html)
        ' The logoff postback's Location must end in /Default.aspx.
        browser.Post("ctl00$OfficeRibbon1$logoff")
        Assert.EndsWith("/Default.aspx", browser.Address)
    End Sub

End Class
