Imports Xunit

Public Class ReportsPageTests
    Inherits SiteTests

    Public Sub New(ByVal site As SiteFixture)
        MyBase.New(site)
    End Sub

    <Fact>
    Public Sub Report_tree_lists_the_portfolio_report_links()
        Dim b = Site.SignIn()
        ' A portfolio report (here one with no content) stores the portfolio that the Reports page shows.
        b.Get(Site.Url("frmOfficeViewer.aspx?r=costs&p=Portfolio%201&s=portfolio"))
        b.Get(Site.Url("frmReports.aspx"))
        Assert.Contains("name=""rptFrame""", b.Html)
        Assert.Contains("href=""frmOfficeViewer.aspx?r=budgetbysponsor&amp;p=Portfolio+1&amp;s=portfolio&amp;w=&amp;pt="" target=""rptFrame""", b.Html)
        Assert.Contains("href=""frmOfficeViewer.aspx?r=dashboard&amp;p=Portfolio+1&amp;s=portfolio&amp;w=&amp;pt="" target=""rptFrame""", b.Html)
    End Sub

End Class
