Imports Xunit

Public Class ReportsPageTests
    Inherits SiteTests

    Public Sub New(ByVal site As SiteFixture)
        MyBase.New(site)
    End Sub

    <Fact>
    Public Sub Report_tree_lists_the_portfolio_report_links()
        ' Signed in without opening a page.
        Dim b = Site.SignIn()
        ' A portfolio report (here one with no content) stores the portfolio that the Reports page shows.
        b.Get(Site.Url("frmOfficeViewer.aspx?r=costs&p=Portfolio%201&s=portfolio"))
        b.Get(Site.Url("frmReports.aspx"))
        Assert.Contains("name=""rptFrame""", b.Html)
        ' The link carries the stored portfolio form-encoded as "Portfolio+1" with empty w and pt;
        ' &amp; is the page's encoded ampersand, and the target is the frame checked above.
        Assert.Contains("href=""frmOfficeViewer.aspx?r=budgetbysponsor&amp;p=Portfolio+1&amp;s=portfolio&amp;w=&amp;pt="" target=""rptFrame""", b.Html)
        Assert.Contains("href=""frmOfficeViewer.aspx?r=dashboard&amp;p=Portfolio+1&amp;s=portfolio&amp;w=&amp;pt="" target=""rptFrame""", b.Html)
    End Sub

    <Fact>
    Public Sub Print_shows_the_table_rows_and_an_id_only_its_own()
        Dim b = Open("frmPeople.aspx")
        ' Each entry is first name and institution split on the colon; the first name also serves
        ' as the full name.
        For Each person In {"Ann:City Council", "Bob:Water Board"}
            b.Post(P & "buttNew1")
            b.Post(P & "buttSave", P & "txtBID", "-1", P & "txtBFirstName", person.Split(":"c)(0), P & "txtBFullName", person.Split(":"c)(0), P & "txtBInstitution", person.Split(":"c)(1))
        Next
        b.Get(Site.Url("frmReports.aspx?report=people"))
        Assert.Contains("People Report", b.Html)
        ' Bob, saved second, is expected in the row after his institution, with ID 2, an empty
        ' cell and his first name.
        Assert.Contains("<td>Water Board</td><td>2</td><td></td><td>Bob</td>", b.Html)
        ' The id filters by institution; "+" encodes the space in "City Council".
        b.Get(Site.Url("frmReports.aspx?report=people&id=City+Council"))
        Assert.Contains("People Report For City Council", b.Html)
        Assert.Contains("<td>Ann</td>", b.Html)
        Assert.DoesNotContain("<td>Bob</td>", b.Html)
    End Sub

End Class
