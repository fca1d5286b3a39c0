Imports Xunit

Public Class ExecutiveSummaryTests
    Inherits SiteTests

    Public Sub New(ByVal site As SiteFixture)
        MyBase.New(site)
    End Sub

    <Fact>
    Public Sub Summary_edited_after_its_first_save_is_updated_and_reopened_by_the_portfolio_filter()
        Dim b = Open("frmExecutiveSummary.aspx")
        b.Post(P & "buttNew")
        b.Post(P & "buttSave", P & "txtBDescription", "clinics", P & "cboPortfolioName", "Portfolio 1", P & "txtProblemStatement", "Too few")
        ' The second save comes without buttNew, so it must update the record the first save made.
        ' The filter later finds ID 1 carrying the newer texts.
        b.Post(P & "buttSave", P & "txtProblemStatement", "Too few nurses", P & "txtMajorRisks", "Budget cut")

        b.Get(Site.Url("frmExecutiveSummary.aspx"))
        b.Post(P & "cboGroupFilter", P & "cboGroupFilter", "Portfolio 1")
        Assert.Equal("1", Browser.Field(b.Html, "txtBID"))
        Assert.Equal("Too few nurses", Browser.Field(b.Html, "txtProblemStatement"))
        Assert.Equal("Budget cut", Browser.Field(b.Html, "txtMajorRisks"))
    End Sub

End Class
