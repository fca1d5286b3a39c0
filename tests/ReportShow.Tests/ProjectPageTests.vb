Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports OfficeOpenXml
Imports Xunit

Public Class ProjectPageTests
    Inherits SiteTests

    Public Sub New(ByVal site As SiteFixture)
        MyBase.New(site)
    End Sub

    <Fact>
    Public Sub Project_save_computes_expenditure_and_RAG_and_reads_back()
        ' insert or ignore keeps this from failing when another test on the same fixture has
        ' already added workstream 1.
        Site.Sql("insert or ignore into Workstream (ID, Description, PortfolioID, PortfolioName) values (1, 'Roads', 1, 'Portfolio 1');")
        Dim b = Open("frmProjects.aspx")
        b.Post(P & "buttNew1")
        ' Expenditure 250 of a budget of 1000 gives 25.00 percent; progress 40 against a plan of
        ' 50 is expected with the red image, and the name "bridge a" comes back as "Bridge A".
        b.Post(P & "buttSave", P & "txtBProjectName", "bridge a", P & "cboPortfolioName", "Portfolio 1", P & "txtBBudget", "1000",
               P & "txtBExpenditure", "250", P & "txtBPercentageProgress", "40", P & "txtBPlannedProgress", "50")
        Assert.Equal("25.00", Browser.Field(b.Html, "txtBPercentageExpenditure"))
        Assert.Matches("Bridge A</td>.*40 <img src=""/images/red.gif"" />.*25 <img src=""/images/green.gif"" />", b.Html)

        ' Reloads the saved record by the ID the form shows; the budget then comes back with a
        ' thousands separator.
        b.Get(Site.Url("frmProjects.aspx?action=edit&id=" & Browser.Field(b.Html, "txtBID")))
        Assert.Equal("Bridge A", Browser.Field(b.Html, "txtBProjectName"))
        Assert.Equal("1,000.00", Browser.Field(b.Html, "txtBBudget"))
    End Sub

    <Fact>
    Public Sub History_save_accumulates_the_month_grid_and_reads_back()
        ' Project 7 has a budget of 1000 and one history entry dated March 2026, which the tree
        ' labels 2026-Mar.
        Site.Sql("insert or ignore into Workstream (ID, Description, PortfolioID, PortfolioName) values (1, 'Roads', 1, 'Portfolio 1');",
            "insert or ignore into Projects (ID, Wbs, WorkstreamID, WorkstreamName, PortfolioID, PortfolioName, ProjectName, Budget, ReportingDate) values (7, '7.1', 1, 'Roads', 1, 'Portfolio 1', 'Dam', 1000, '2026-03-01 00:00:00');",
            "insert or ignore into Projects_History (ID, ProjectID, ProjectName, ReportingDate) values ('202603-7', 7, 'Dam', '2026-03-01 00:00:00');")
        Dim b = Open("frmPortfolio.aspx")
        ' The first portfolio row's command picks the portfolio the history page then works on.
        b.Post(P & "grdViews", "__EVENTARGUMENT", "cmd$0$8")
        b.Get(Site.Url("frmProjectsHistory.aspx"))
        ' Captures the postback argument (cmd$ plus digits and underscores) that the 2026-Mar node
        ' sends.
        Dim node = Regex.Match(b.Html, "(cmd\$[0-9_]+)&#39;\);return false;"">2026-Mar<").Groups(1).Value
        b.Post(P & "treeProjects", "__EVENTARGUMENT", node)
        b.Post(P & "btBudget")
        ' January accumulates balance 100 plus 50, giving 150 and 150 / 1000 = 15.00 percent;
        ' December adds 7 to reach 157 when no other month has a value.
        b.Post(P & "buttSave", P & "txtActExpBal", "100", P & "txtActExpJan", "50", P & "txtActExpDec", "7")
        Assert.Equal("150.00", Browser.Field(b.Html, "txtAccExpJan"))
        Assert.Equal("15.00", Browser.Field(b.Html, "txtPercExpJan"))

        ' Selecting the node again reloads the entry, so the values below come from the saved
        ' record.
        b.Post(P & "treeProjects", "__EVENTARGUMENT", node)
        Assert.Equal("1,000.00", Browser.Field(b.Html, "txtBudDec"))
        Assert.Equal("157.00", Browser.Field(b.Html, "txtAccExpDec"))

        ' Excel writes the workbook before LibreOffice (missing on some hosts) makes its PDF.
        Try
            ' A WebException is swallowed so a failed PDF step still leaves the workbook to check.
            b.Post(P & "btExcel")
        Catch ex As WebException
        End Try
        ' The workbook is named from the workstream and the project.
        Using book As New ExcelPackage(New FileInfo(Path.Combine(Site.Root, "Files", "Project History - Roads - Dam.xlsx")))
            Dim sheet = book.Workbook.Worksheets(1)
            Assert.Equal("50.00", sheet.Cells("E2").Text) ' January's actual expenditure, not the balance
            Assert.Equal("7.00", sheet.Cells("E13").Text) ' December's
        End Using
    End Sub

    <Fact>
    Public Sub Project_save_lists_its_month_under_the_project_in_the_history_tree()
        Site.Sql("insert or ignore into Workstream (ID, Description, PortfolioID, PortfolioName) values (1, 'Roads', 1, 'Portfolio 1');")
        Dim b = Open("frmPortfolio.aspx")
        b.Post(P & "grdViews", "__EVENTARGUMENT", "cmd$0$8")
        b.Get(Site.Url("frmProjects.aspx"))
        b.Post(P & "buttNew1")
        ' The date is day-first, 1 May 2026, which the tree shows as 2026-May.
        b.Post(P & "buttSave", P & "txtBProjectName", "weir c", P & "cboPortfolioName", "Portfolio 1", P & "cboWorkstreamName", "Roads", P & "dpkReportingDate", "01/05/2026")
        b.Post(P & "buttNew1")
        b.Post(P & "buttSave", P & "txtBProjectName", "weir e", P & "cboPortfolioName", "Portfolio 1", P & "cboWorkstreamName", "Roads", P & "dpkReportingDate", "") ' no date: its history entry has none
        b.Get(Site.Url("frmProjectsHistory.aspx"))
        ' The tempered (?!</ul>) token keeps the match inside Weir C's list, so 2026-May must sit
        ' under Weir C and not under a later project.
        Assert.Matches("(?s)>Weir C</a>(?:(?!</ul>).)*>2026-May<", b.Html)
        ' The lazy match takes the first node after Weir E whose link text is empty, its undated
        ' entry.
        b.Post(P & "treeProjects", "__EVENTARGUMENT", Regex.Match(b.Html, "(?s)>Weir E</a>.*?(cmd\$[0-9_]+)&#39;\);return false;""></a>").Groups(1).Value)
        ' Passes as long as the save returns without an error status, which WebClient would raise
        ' as a WebException.
        b.Post(P & "buttSave") ' the undated entry saves without a date
    End Sub

    <Fact>
    Public Sub Project_import_keeps_the_imported_rows_when_a_reimport_of_the_file_fails_on_a_bad_date()
        ' Twenty-one semicolon-separated columns; each data row below has the same count.
        Const Header = "Id;Wbs;Name;Project Sponsor;Work Stream;Category;Reporting Date;Planned Start;Planned End;Budget;Expenditure;% Complete;Black;White;Coloured;Indian;Male;Female;Youth;Disabled;Jobs"
        Dim b = Open("frmProjects.aspx")
        b.Post(P & "btUpload")
        ' A header-only file with no portfolio chosen is expected to be refused with a prompt to
        ' pick one.
        b.PostFile(P & "cmdApplyUpload", P & "fuFile", "dams.csv", Header, P & "cboImportPortfolioName", "---Select---")
        Assert.Contains("Please select one from the list", b.Html)
        ' Imports one row, ID 1 named Old Dam, into Portfolio 1.
        b.PostFile(P & "cmdApplyUpload", P & "fuFile", "dams.csv", Header & vbCrLf & "1;1.1;Old Dam;S;Roads;;01/03/2026;;;100;10;5;0;0;0;0;0;0;0;0;0", P & "cboImportPortfolioName", "Portfolio 1")
        ' Reopens the upload panel before the second file.
        b.Post(P & "btUpload")
        Try
            ' Row 1 would be renamed New Dam, but row 2's date 32/13/2026 is no valid date in
            ' either day or month order; the error response is caught here.
            b.PostFile(P & "cmdApplyUpload", P & "fuFile", "dams.csv", Header & vbCrLf & "1;1.1;New Dam;S;Roads;;01/03/2026;;;100;10;5;0;0;0;0;0;0;0;0;0" & vbCrLf &
                       "2;1.2;Bad Dam;S;Roads;;32/13/2026;;;100;10;5;0;0;0;0;0;0;0;0;0", P & "cboImportPortfolioName", "Portfolio 1")
        Catch ex As WebException
        End Try
        ' Old Dam stays and New Dam is absent, so the failed import changed no row, not even the
        ' valid one.
        b.Get(Site.Url("frmProjects.aspx?action=search&searchfor=dam"))
        Assert.Contains("Old Dam<", b.Html)
        Assert.DoesNotContain("New Dam<", b.Html)
    End Sub

End Class
