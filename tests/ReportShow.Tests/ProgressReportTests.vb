Imports Xunit

Public Class ProgressReportTests
    Inherits SiteTests

    Public Sub New(ByVal site As SiteFixture)
        MyBase.New(site)
    End Sub

    ' A workstream and a project in the schema's portfolio, made once per site.
    Private Sub AddProject()
        Site.Sql("insert or ignore into Workstream (ID, Description, PortfolioID, PortfolioName) values (1, 'Roads', 1, 'Portfolio 1');",
                 "insert or ignore into Projects (ID, Wbs, WorkstreamID, WorkstreamName, PortfolioID, PortfolioName, ProjectName, Budget, Expenditure) values (1, '1.1', 1, 'Roads', 1, 'Portfolio 1', 'Bridge A', 1000, 250);")
    End Sub

    ' Signs in, picks the portfolio to work on (frmPortfolio's row command), opens the page and selects the project.
    Private Function OpenProject() As Browser
        AddProject()
        Dim b = Open("frmPortfolio.aspx")
        b.Post(P & "grdViews", "__EVENTARGUMENT", "cmd$0$8")
        b.Get(Site.Url("frmProgressReport.aspx"))
        b.Post(P & "treeProjects", "__EVENTARGUMENT", "cmd$0_0_0")
        Assert.Contains("Progress Report: Portfolio 1\Roads\Bridge A", b.Html)
        Return b
    End Function

    <Fact>
    Public Sub Executive_summary_is_saved_for_the_workstream_and_read_back()
        Dim b = OpenProject()
        b.Post(P & "tblES_New0")
        b.Post(P & "tblES_Save1", P & "dpESReportingDate", "01/03/2026", P & "txtESProblemStatement", "Floods")

        b = OpenProject()
        Assert.Contains(">01-Mar-2026<", b.Html)
        b.Post(P & "treeES", "__EVENTARGUMENT", "cmd$0_0")
        Assert.Equal("Floods", Browser.Field(b.Html, "txtESProblemStatement"))
        Assert.Equal("01/03/2026", Browser.Field(b.Html, "dpESReportingDate"))

        ' Clone loads the copy, so the next Save changes the copy and not the summary read above.
        Dim original = Browser.Field(b.Html, "txtESID")
        b.Post(P & "tblES_Clone2")
        Assert.NotEqual(original, Browser.Field(b.Html, "txtESID"))
        Assert.Equal("Floods", Browser.Field(b.Html, "txtESProblemStatement"))
    End Sub

    <Fact>
    Public Sub Project_information_new_copies_the_project_and_save_recomputes_the_expenditure_percentage()
        Dim b = OpenProject()
        b.Post(P & "tblPI_New0")
        Assert.Equal("Bridge A", Browser.Field(b.Html, "txtBProjectName"))
        Assert.Equal("250.00", Browser.Field(b.Html, "txtBExpenditure"))

        b.Post(P & "tblPI_Save1", P & "txtBExpenditure", "500", P & "txtBPercentageExpenditure", "99")
        Assert.Equal("50.00", Browser.Field(b.Html, "txtBPercentageExpenditure"))
    End Sub

End Class
