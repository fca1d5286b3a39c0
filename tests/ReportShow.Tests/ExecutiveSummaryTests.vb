Imports System.Text.RegularExpressions
Imports Xunit

Public Class ExecutiveSummaryTests
    Implements IClassFixture(Of SiteFixture)

    Private Const P As String = "ctl00$ContentPlaceHolder1$"
    Private ReadOnly Site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        Me.Site = site
    End Sub

    Private Shared Function Area(ByVal html As String, ByVal id As String) As String
        Return Regex.Match(html, id & "_in""[^>]*>([^<]*)</textarea>").Groups(1).Value
    End Function

    <Fact>
    Public Sub Summary_edited_after_its_first_save_is_updated_and_reopened_by_the_portfolio_filter()
        Dim b As New Browser With {.FollowRedirects = False}
        b.Get(Site.Url("Default.aspx"))
        b.FollowRedirects = True
        b.Get(Site.Url("frmExecutiveSummary.aspx"))
        b.Post(P & "buttNew")
        b.Post(P & "buttSave", P & "txtBDescription", "clinics", P & "cboPortfolioName", "Portfolio 1", P & "txtProblemStatement", "Too few")
        b.Post(P & "buttSave", P & "txtProblemStatement", "Too few nurses", P & "txtMajorRisks", "Budget cut")

        b.Get(Site.Url("frmExecutiveSummary.aspx"))
        b.Post(P & "cboGroupFilter", P & "cboGroupFilter", "Portfolio 1")
        Assert.Equal("1", Regex.Match(b.Html, "txtBID_in""[^>]*?value=""([^""]*)""").Groups(1).Value)
        Assert.Equal("Too few nurses", Area(b.Html, "txtProblemStatement"))
        Assert.Equal("Budget cut", Area(b.Html, "txtMajorRisks"))
    End Sub

End Class
