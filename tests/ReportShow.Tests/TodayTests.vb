Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

Public Class TodayTests
    Inherits SiteTests

    Public Sub New(ByVal site As SiteFixture)
        MyBase.New(site)
    End Sub

    <Fact>
    Public Sub Today_page_draws_its_nine_charts_for_the_portfolio()
        ' Two seconds earlier than now, so a chart written as the test starts still counts despite
        ' coarse file timestamps.
        Dim started = DateTime.UtcNow.AddSeconds(-2)
        Dim b As New Browser
        b.Get(Site.Url("Default.aspx"))
        Assert.Contains("frmToday.aspx", b.Address)
        ' Captures each chart's file name, up to the query string.
        Dim images = Regex.Matches(b.Html, "src=""/Charts/([^""?]+)\?")
        Assert.Equal(9, images.Count)
        For Each m As Match In images
            Assert.StartsWith("Portfolio_1_-_", m.Groups(1).Value)
            Dim file = Path.Combine(Site.Root, "Charts", m.Groups(1).Value)
            ' Each chart must exist and have been written during this test, not left from an
            ' earlier one.
            Assert.True(IO.File.Exists(file) AndAlso IO.File.GetLastWriteTimeUtc(file) >= started, file)
        Next
    End Sub

End Class
