Imports System.Text.RegularExpressions
Imports Xunit

Public Class LookupPageTests
    Inherits SiteTests

    Public Sub New(ByVal site As SiteFixture)
        MyBase.New(site)
    End Sub

    ' The ID and description cells of each grid row.
    Private Shared Function Rows(ByVal html As String) As List(Of String)
        Dim list As New List(Of String)
        ' Singleline lets the lazy .*? cross the line breaks between a row's tr and its cells, so
        ' each match takes the first two cells of one row.
        For Each m As Match In Regex.Matches(html, "<tr ondblclick.*?<td[^>]*>([^<]*)</td><td[^>]*>([^<]*)</td>", RegexOptions.Singleline)
            list.Add(m.Groups(1).Value & " " & m.Groups(2).Value)
        Next
        Return list
    End Function

    <Fact>
    Public Sub Lookup_page_saves_finds_clones_and_deletes_a_record()
        Dim b = Open("frmRICImpact.aspx")
        b.Post("buttNew1")
        ' A txtBID of -1 saves a new record; the grid is expected to show it as ID 1 with the
        ' description capitalised.
        b.Post("buttSave", "txtBID", "-1", "txtBDescription", "severe", "cboRAG", "Red")
        Assert.Equal({"1 Severe"}, Rows(b.Html))
        Assert.Contains("value=""Red"" selected=""selected""", b.Html)

        b.Post("btSearch", "btSearch", "sev")
        Assert.Contains("action=search", b.Address)
        Assert.Equal({"1 Severe"}, Rows(b.Html))

        b.Get(Site.Url("frmRICImpact.aspx"))
        ' grdViews and grdViews_sel select the first row, and its clone is expected to take the
        ' next ID, 2.
        b.Post("buttClone", "grdViews", "1", "grdViews_sel", "0")
        Assert.Equal({"1 Severe", "2 Severe"}, Rows(b.Html))

        b.Post("buttDelete1", "txtBID", "2")
        Assert.Contains("confirm(", b.Html)
        Dim confirm = b.Html

        ' A link without the confirmation's token deletes nothing; the OK link does.
        b.Get(Site.Url("frmRICImpact.aspx?action=dc"))
        Assert.Equal({"1 Severe", "2 Severe"}, Rows(b.Html))
        ' Takes the OK link, token included, from the confirmation page kept in confirm.
        b.Get(Site.Url(Regex.Match(confirm, "frmRICImpact\.aspx\?action=dc&token=\w+").Value))
        Assert.Equal({"1 Severe"}, Rows(b.Html))
    End Sub

    <Fact>
    Public Sub Lookup_page_imports_a_csv_file()
        Dim b = Open("frmDecisionType.aspx")

        ' Each CSV line is description then ID; the expected rows show descriptions trimmed and
        ' upper-cased.
        b.PostFile("btUpload", "FileToUpload", "types.csv", "approve,1" & vbCrLf & " reject ,2" & vbCrLf)

        Assert.Equal({"1 APPROVE", "2 REJECT"}, Rows(b.Html))

        ' The same file again replaces its rows, and a line holding only a description is read as well.
        b.PostFile("btUpload", "FileToUpload", "types.csv", "approve,1" & vbCrLf & " reject ,2" & vbCrLf & "defer" & vbCrLf)
        ' DEFER, with no ID in the file, is expected as ID 3 and listed between the others, so the
        ' order follows the descriptions, not the IDs.
        Assert.Equal({"1 APPROVE", "3 DEFER", "2 REJECT"}, Rows(b.Html))
    End Sub

End Class
