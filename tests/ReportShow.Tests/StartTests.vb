Imports System.IO
Imports Xunit

Public Class StartTests
    Inherits SiteTests

    Public Sub New(ByVal site As SiteFixture)
        MyBase.New(site)
    End Sub

    <Fact>
    Public Sub Default_opens_the_database_and_goes_to_today()
        ' With redirects off, Address holds the Location of Default.aspx's redirect, not the page
        ' it leads to.
        Dim browser As New Browser With {.FollowRedirects = False}
        browser.Get(Site.Url("Default.aspx"))
        Assert.EndsWith("frmToday.aspx", browser.Address)
        ' Opening also makes the GIS Layers folder under the site root.
        Assert.True(Directory.Exists(Path.Combine(Site.Root, "GIS", "Layers")))
    End Sub

End Class
