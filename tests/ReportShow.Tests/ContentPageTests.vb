Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Each test drives the running site through a Browser, posting form fields by name (P plus the
''' control ID).
''' </summary>
Public Class ContentPageTests
    Inherits SiteTests

    Public Sub New(ByVal site As SiteFixture)
        MyBase.New(site)
    End Sub

    ' The text of the grid cells, row by row.
    Private Shared Function Rows(ByVal html As String) As List(Of String)
        ' Only rows with a double-click handler count. A cell is kept only if it holds plain text,
        ' so cells containing markup such as images drop out; for example a row gives
        ' "2|Health|…".
        Return Regex.Matches(html, "<tr ondblclick.*?</tr>", RegexOptions.Singleline).Cast(Of Match).
            Select(Function(m) String.Join("|", Regex.Matches(m.Value, "<td[^>]*>([^<]+)</td>").Cast(Of Match).Select(Function(c) c.Groups(1).Value))).ToList
    End Function

    <Fact>
    Public Sub Portfolio_save_computes_percentage_and_RAG_and_reopens_from_the_grid()
        Dim b = Open("frmPortfolio.aspx")
        b.Post(P & "buttNew1")
        b.Post(P & "buttSave", P & "txtBDescription", "Health", P & "txtBBudget", "1000", P & "txtBExpenditure", "1200",
               P & "txtBActualProgress", "60", P & "txtBPlannedProgress", "50")

        b.Get(Site.Url("frmPortfolio.aspx"))
        Assert.StartsWith("2|Health|", Rows(b.Html)(0))
        ' "dbl$0" is the grid's double-click event argument for row 0, which opens that record in
        ' the form.
        b.Post(P & "grdViews", "__EVENTARGUMENT", "dbl$0")
        ' 1200 spent of a 1000 budget gives 1200 / 1000 × 100 = 120.00, and overspending gives
        ' red. Actual progress 60 above planned 50 gives green.
        Assert.Equal("120.00", Browser.Field(b.Html, "txtBPercentageExpenditure"))
        Assert.Equal("red", Browser.Field(b.Html, "txtBBudgetImage"))
        Assert.Equal("green", Browser.Field(b.Html, "txtBProgressImage"))
    End Sub

    <Fact>
    Public Sub Workstream_saved_without_people_is_opened_by_the_portfolio_filter()
        Dim b = Open("frmWorkstream.aspx")
        b.Post(P & "buttNew1")
        ' The description is saved as "school roofs" and comes back as "School Roofs" in the grid.
        b.Post(P & "buttSave", P & "txtBDescription", "school roofs", P & "cboPortfolioName", "Portfolio 1")

        b.Get(Site.Url("frmWorkstream.aspx"))
        ' Posting the filter combo as both event target and value selects that portfolio.
        b.Post(P & "cboGroupFilter", P & "cboGroupFilter", "Portfolio 1")
        Assert.Equal({"1|Portfolio 1|School Roofs"}, Rows(b.Html))
        Assert.Equal("School Roofs", Browser.Field(b.Html, "txtBDescription"))
        ' The portfolio ID is filled in from the portfolio name chosen in the combo.
        Assert.Equal("1", Browser.Field(b.Html, "txtBPortfolioID"))
    End Sub

    <Fact>
    Public Sub People_are_filtered_and_deleted_by_institution()
        Dim b = Open("frmPeople.aspx")
        ' Each entry is "name,institution". Names come back title-cased, as in "Ben Jones".
        For Each person In {"anna smith,Cape Health", "ben jones,Town"}
            b.Post(P & "buttNew1")
            b.Post(P & "buttSave", P & "txtBFullName", person.Split(","c)(0), P & "txtBInstitution", person.Split(","c)(1))
        Next

        b.Get(Site.Url("frmPeople.aspx"))
        b.Post(P & "cboGroupFilter", P & "cboGroupFilter", "Town")
        Assert.Equal({"2|Ben Jones"}, Rows(b.Html))

        ' The Delete menu's item for an institution, then its confirmation.
        b.Get(Site.Url(WebUtility.HtmlDecode(Regex.Match(b.Html, "(frmPeople.aspx\?action=[^&]*&amp;id=Town)").Groups(1).Value)))
        ' Following the institution's delete link does not delete yet; it shows a confirmation.
        Assert.Contains("confirm(", b.Html)
        ' The confirmed delete is a link with action=dfg and a token. Only after it is followed
        ' are Town's people gone.
        b.Get(Site.Url(Regex.Match(b.Html, "frmPeople\.aspx\?action=dfg&token=\w+").Value))
        Assert.Equal({"1|Anna Smith"}, Rows(b.Html))
    End Sub

End Class
