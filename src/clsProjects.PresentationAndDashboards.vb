' Builds report workbooks for projects from Excel templates through Kimmo.MyExcel: a one-project
' presentation sheet, a per-workstream budget dashboard, and two portfolio breakdowns that count
' projects by category or by category alias. Each routine follows the same sequence: clear the
' ReportDone parameter, open a copy of a template, activate a named worksheet, write cells and
' formats, and in most cases configure and render a chart. It then saves, closes and exports with
' SaveAsImage, stores the produced file name under the "file" setting, and sets ReportDone to "1".
' Data comes either from a clsProjects record read by ID or from SQL run through SQLCompact, with
' single quotes doubled in every embedded value. Within one MyExcel instance the chart settings
' apply to the next ChartRender call, so they must all be set before it.
Imports System.Text
Imports Kimmo
Imports HorizontalAlignmentValues = DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues
Imports VerticalAlignmentValues = DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues
Imports OrientationValues = DocumentFormat.OpenXml.Spreadsheet.OrientationValues

Partial Public Class clsProjects

    ''' <summary>
    ''' Fills the "Presentation" sheet of the category's template with one project's figures and a
    ''' monthly progress line chart, then exports it with SaveAsImage.
    ''' </summary>
    Public Shared Sub Report_Presentation(ByVal strID As String)
        ' ReportDone stays empty until the last line sets it to "1", so the early exit for a
        ' missing template, or any exception, leaves it blank.
        clsDL.SetParameter("ReportDone", "")

        Dim myX As New Kimmo.MyExcel
        Dim p As clsProjects
        Dim strCat As String
        Dim strTemplate As String
        Dim strColor As String
        Dim strStartDate As String, strFinishDate As String
        Dim dStartDate As Date, dFinishDate As Date

        p = New clsProjects
        p.Read(strID)

        strCat = p.CategoryName
        strTemplate = clsProjectCategory.TemplateFileByDescription(strCat)
        ' Only the first ";"-separated field of the category's colour string is kept; it becomes
        ' the chart series colour later on.
        strColor = clsDL.MvField(clsProjectCategory.ColorByDescription(strCat), 1, ";")

        ' Without a template file there is nothing to fill, so the user is alerted and no workbook
        ' is created.
        If Len(strTemplate) = 0 Then
            clsFineUI.MyAlert("Presentation Category Error", "The presentation file for this category does not exist. Go to the Data Files section, Project Category, select the category applicable and link that category to a presentation slide for the named category.", "")
            Exit Sub
        End If

        myX.Title = "Presentation - " & p.PortfolioName & " " & p.WorkstreamName & " " & p.ProjectName
        myX.SourceTemplate = strTemplate
        myX.TargetFile = "~/Files/" & Kimmo.Files.File_CleanName(myX.Title) & ".xlsx"

        myX.OpenWorkBookFromTemplate()
        myX.ActivateWorkSheet("Presentation")

        ' Column 1 is A, as the cell writes show, so columns 10 and 11 are J and K. These hold the
        ' month dates and the monthly progress values that the chart plots.
        myX.SetColumnFormat(10, "MMM-yyyy")
        myX.SetColumnFormat(11, "##")

        ' The sponsor is appended in parentheses only when present, e.g. "Bridge ( Roads )";
        ' otherwise A1 holds just the project name.
        If Len(p.Sponsor) > 0 Then
            myX.SetCellValueByReference("A1", p.ProjectName & " ( " & p.Sponsor & " )", MyExcel.ValueTypes.Heading, VerticalAlignmentValues.Center, HorizontalAlignmentValues.Center)
        Else
            myX.SetCellValueByReference("A1", p.ProjectName, MyExcel.ValueTypes.Heading, VerticalAlignmentValues.Center, HorizontalAlignmentValues.Center)
        End If

        ' The budget is formatted by MakeMoney and prefixed with "R ".
        myX.SetCellValueByReference("G1", "R " & clsDL.MakeMoney(p.Budget, False), MyExcel.ValueTypes.Heading, VerticalAlignmentValues.Center, HorizontalAlignmentValues.Center)
        myX.SetCellValueByReference("A4", p.Description, MyExcel.ValueTypes.Heading, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Left)
        myX.SetCellWrapping("A4", True)
        myX.SetCellValueByReference("B4", p.Impact)
        myX.SetCellWrapping("B4", True)

        ' Each date goes through ToString and then CDate. A side whose string is empty is skipped,
        ' so C4 can hold two, one or no lines.
        strStartDate = p.PlannedStart.ToString
        strFinishDate = p.PlannedEnd.ToString

        Dim s As New StringBuilder

        If Len(strStartDate) > 0 Then
            dStartDate = CDate(strStartDate)
            s.AppendLine("Start: " & Format(dStartDate, "MMM yyyy"))
        End If

        If Len(strFinishDate) > 0 Then
            dFinishDate = CDate(strFinishDate)
            s.AppendLine("Finish: " & Format(dFinishDate, "MMM yyyy"))
        End If

        myX.SetCellValueByReference("C4", s.ToString, MyExcel.ValueTypes.Heading, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Center)
        ' Status, completed progress and expenditure percentage go on separate lines of D4, joined
        ' by vbCrLf.
        myX.SetCellValueByReference("D4", p.ProgressStatus & vbCrLf & "Completed Progress: " & p.PercentageProgress & "%" & vbCrLf & "Percentage Expenditure: " & p.PercentageExpenditure & "%")
        myX.SetCellWrapping("D4", True)

        s = New StringBuilder

        ' Ten labelled count lines, one per field, are stacked into E4 by AppendLine.
        s.AppendLine("Black: " & p.Black)
        s.AppendLine("White: " & p.White)
        s.AppendLine("Coloured: " & p.Coloured)
        s.AppendLine("Indian: " & p.Indian)
        s.AppendLine("Other: " & p.Other)
        s.AppendLine("Male: " & p.Male)
        s.AppendLine("Female: " & p.Female)
        s.AppendLine("Youth: " & p.Youth)
        s.AppendLine("PWD: " & p.PWD)
        s.AppendLine("Jobs: " & p.Jobs)
        myX.SetCellValueByReference("E4", s.ToString)

        myX.SetCellValueByReference("F4", p.KeyChallenges)
        myX.SetCellWrapping("F4", True)
        myX.SetCellValueByReference("G4", p.UnblockingMeasures)
        myX.SetCellWrapping("G4", True)

        ' Shrink-to-fit is turned off and wrapping on for C4 to E4, so multi-line text keeps its
        ' size and wraps inside the cell.
        myX.SetCellShrinkToFit("C4", False)
        myX.SetCellShrinkToFit("D4", False)
        myX.SetCellShrinkToFit("E4", False)

        myX.SetCellWrapping("C4", True)
        myX.SetCellWrapping("D4", True)
        myX.SetCellWrapping("E4", True)

        ' C23 is blanked; the chart is later anchored at row 23, column 3.
        myX.SetCellValueByReference("C23", "")

        Dim strYear As String = p.ReportingYear.ToString

        ' J4 to J15 receive the first day of each month of the reporting year as "01/MM/yyyy"
        ' strings, written as built-in dates and shown through the MMM-yyyy format of column J.
        myX.SetCellValueByReference("J4", "01/01/" & strYear, MyExcel.ValueTypes.BuiltInDate)
        myX.SetCellValueByReference("J5", "01/02/" & strYear, MyExcel.ValueTypes.BuiltInDate)
        myX.SetCellValueByReference("J6", "01/03/" & strYear, MyExcel.ValueTypes.BuiltInDate)
        myX.SetCellValueByReference("J7", "01/04/" & strYear, MyExcel.ValueTypes.BuiltInDate)
        myX.SetCellValueByReference("J8", "01/05/" & strYear, MyExcel.ValueTypes.BuiltInDate)
        myX.SetCellValueByReference("J9", "01/06/" & strYear, MyExcel.ValueTypes.BuiltInDate)
        myX.SetCellValueByReference("J10", "01/07/" & strYear, MyExcel.ValueTypes.BuiltInDate)
        myX.SetCellValueByReference("J11", "01/08/" & strYear, MyExcel.ValueTypes.BuiltInDate)
        myX.SetCellValueByReference("J12", "01/09/" & strYear, MyExcel.ValueTypes.BuiltInDate)
        myX.SetCellValueByReference("J13", "01/10/" & strYear, MyExcel.ValueTypes.BuiltInDate)
        myX.SetCellValueByReference("J14", "01/11/" & strYear, MyExcel.ValueTypes.BuiltInDate)
        myX.SetCellValueByReference("J15", "01/12/" & strYear, MyExcel.ValueTypes.BuiltInDate)

        Dim strPerMonth As String = p.PerMonthActualProgress.ToString
        Dim strVals() As String

        ' For example, three stored values "10", "20" and "35" give a three-element array.
        strVals = Split(strPerMonth, clsDL.VM)
        ' Resizing to indices 0 to 11 pads short lists and drops any values after the twelfth, so
        ' the twelve K writes below never index out of range.
        ReDim Preserve strVals(11)

        ' Val reads the leading number of each entry; padded or non-numeric entries yield 0. In
        ' the example above, K4 to K6 get 10, 20 and 35 and K7 to K15 get 0.
        myX.SetCellValueByReference("K4", Val(strVals(0)), MyExcel.ValueTypes.Numeric)
        myX.SetCellValueByReference("K5", Val(strVals(1)), MyExcel.ValueTypes.Numeric)
        myX.SetCellValueByReference("K6", Val(strVals(2)), MyExcel.ValueTypes.Numeric)
        myX.SetCellValueByReference("K7", Val(strVals(3)), MyExcel.ValueTypes.Numeric)
        myX.SetCellValueByReference("K8", Val(strVals(4)), MyExcel.ValueTypes.Numeric)
        myX.SetCellValueByReference("K9", Val(strVals(5)), MyExcel.ValueTypes.Numeric)
        myX.SetCellValueByReference("K10", Val(strVals(6)), MyExcel.ValueTypes.Numeric)
        myX.SetCellValueByReference("K11", Val(strVals(7)), MyExcel.ValueTypes.Numeric)
        myX.SetCellValueByReference("K12", Val(strVals(8)), MyExcel.ValueTypes.Numeric)
        myX.SetCellValueByReference("K13", Val(strVals(9)), MyExcel.ValueTypes.Numeric)
        myX.SetCellValueByReference("K14", Val(strVals(10)), MyExcel.ValueTypes.Numeric)
        myX.SetCellValueByReference("K15", Val(strVals(11)), MyExcel.ValueTypes.Numeric)

        ' The following calls configure a single-series line chart with markers, no legend and
        ' rotated axis text before ChartRender draws it.
        myX.SetChartType(MyExcel.ChartTypeEnum.LineMarker)
        myX.SetChartAxisTitles("Month", "% Progress")
        myX.SetChartSize(16, 3)

        myX.SetChartPlacement(23, 3)
        ' The range spans rows 3 to 16 of columns J and K, which covers the twelve month rows
        ' J4:K15.
        myX.SetChartRange(3, 16, 10, 11)

        myX.ChartTextAxisRotate = True
        myX.ChartHasLegend = False
        myX.ChartShowPercentage = False
        myX.ChartShowCategoryName = False
        myX.ChartTotalDataSeries = 1

        myX.ChartDataLabelPosition = DocumentFormat.OpenXml.Drawing.Charts.DataLabelPositionValues.Center
        myX.ChartRoundedCorners = False

        ' Drawing.Color.FromName returns a colour with all ARGB components zero when the name is
        ' not a known colour.
        myX.SetChartDataSeriesColor(1, 12, Drawing.Color.FromName(strColor))

        myX.ChartRender()

        ' The workbook is saved and closed before export. The "file" setting gets the image name
        ' before ReportDone is set, so the file name is stored by the time the flag reads "1".
        myX.Save()
        myX.CloseWorkBook()
        myX.SaveAsImage(True)
        clsDL.SaveSetting("file", myX.ImageFileName)
        clsDL.SetParameter("ReportDone", "1")
    End Sub

    ''' <summary>
    ''' Writes one worksheet per project category for the given portfolio and workstream, listing
    ''' each project's name, sponsor, budget and expenditure with column totals, all in one saved
    ''' workbook.
    ''' </summary>
    Public Shared Sub Report_WorkstreamSummaryDashboard(ByVal strPortfolio As String, ByVal strWorkstream As String)
        clsDL.SetParameter("ReportDone", "")

        Dim myX As New Kimmo.MyExcel
        Dim dt As DataTable, dr As DataRow
        Dim l As List(Of String)
        Dim strCategory As String

        ' Every category description returned here must match a worksheet name in the template,
        ' because each one is activated by name below.
        l = clsProjectCategory.DescriptionList(False, False, ";")

        myX.Title = strPortfolio & " - " & strWorkstream
        myX.SourceTemplate = "~/Files/WorkstreamSummaryDashboard.xlsx"
        myX.TargetFile = "~/Files/" & Kimmo.Files.File_CleanName("Workstream Summary Dashboard - " & myX.Title) & ".xlsx"

        myX.OpenWorkBookFromTemplate()

        For Each strCategory In l
            ' Single quotes in all three filter values are doubled so they embed as SQL string
            ' literals. Rows follow wbs order.
            myX.Query = "select projectname,sponsor,budget,expenditure from projects where portfolioname = '" & Replace(strPortfolio, "'", "''") & "' and workstreamname = '" & Replace(strWorkstream, "'", "''") & "' and categoryname = '" & Replace(strCategory, "'", "''") & "' order by wbs;"
            dt = SQLCompact.OpenDataTable(myX.Query)

            myX.ActivateWorkSheet(strCategory)
            ' Data starts at row 3; row 2 receives the totals once the loop ends.
            myX.StartRow = 3
            myX.TotalColumns = 4
            Dim p As Integer = myX.StartRow
            Dim strBudget As String = ""
            Dim strExpenditure As String = ""
            Dim tBudget As Double = 0
            Dim tExpenditure As Double = 0

            For Each dr In dt.Rows
                strBudget = clsDL.ProperAmount(dr("budget").ToString, False)
                strExpenditure = clsDL.ProperAmount(dr("expenditure").ToString, False)

                myX.SetCellValue(p, 1, dr("projectname").ToString)
                myX.SetCellValue(p, 2, dr("sponsor").ToString)

                myX.SetCellValue(p, 3, strBudget, MyExcel.ValueTypes.Numeric, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                myX.SetCellValue(p, 4, strExpenditure, MyExcel.ValueTypes.Numeric, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)

                ' The totals add Val of the same formatted strings written to the cells, so they
                ' match the displayed figures. For example, budgets 1000 and 2500.5 fill rows 3
                ' and 4 and total 3500.5.
                tBudget += Val(strBudget)
                tExpenditure += Val(strExpenditure)

                myX.SetCellFormat(p, 3, "#,##0.00")
                myX.SetCellFormat(p, 4, "#,##0.00")
                p += 1
            Next

            ' The totals are written only after every row has been added, into row 2 above the
            ' data.
            myX.SetCellValue(2, 3, clsDL.ProperAmount(tBudget.ToString, False), MyExcel.ValueTypes.Numeric, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
            myX.SetCellValue(2, 4, clsDL.ProperAmount(tExpenditure.ToString, False), MyExcel.ValueTypes.Numeric, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)

            myX.SetCellFormat(2, 3, "#,##0.00")
            myX.SetCellFormat(2, 4, "#,##0.00")

            ' p is one past the last data row; in the example it ends at 5, so the border covers
            ' rows 3 to 4. For a category with no projects, p stays 3, the totals are 0 and the
            ' border call gets a last row of 2.
            myX.TotalRows = p

            myX.SetCellAutoFit(myX.TotalColumns, 1)
            myX.SetBorderAroundCells(p - 1, myX.TotalColumns, myX.StartRow, 1)
            myX.SetHeaderFooterOrientation(myX.Title & " - " & strCategory, "Report.Show", SpreadsheetLight.SLPaperSizeValues.A4Paper, OrientationValues.Landscape)

        Next
        ' A single save after the loop persists every category sheet, since all of them share one
        ' MyExcel instance.
        myX.Save()
        myX.CloseWorkBook()
        myX.SaveAsImage(True)
        ' This report stores PDFFileName under "file", whereas the presentation stores
        ' ImageFileName.
        clsDL.SaveSetting("file", myX.PDFFileName)
        myX = Nothing

        clsDL.SetParameter("ReportDone", "1")
    End Sub

    ''' <summary>
    ''' Counts a portfolio's projects per category, shows each category's share with a column chart
    ''' coloured by category, and adds a Grand Total row and a data bar.
    ''' </summary>
    Public Shared Sub Report_ProjectsByCategory(ByVal strPortfolio As String)
        clsDL.SetParameter("ReportDone", "")

        Dim myX As New Kimmo.MyExcel
        Dim dt As DataTable, dr As DataRow
        Dim strTotalProjects As String = ""

        myX.Title = strPortfolio
        myX.SourceTemplate = "~/Files/projects_by_category.xlsx"
        myX.TargetFile = "~/Files/" & Kimmo.Files.File_CleanName("Portfolio Projects By Category - " & myX.Title) & ".xlsx"

        myX.OpenWorkBookFromTemplate()
        myX.Query = "SELECT COUNT(ID) AS Projects FROM Projects WHERE (PortfolioName = '" & Replace(strPortfolio, "'", "''") & "');"
        ' The portfolio's total project count is read once. It is the denominator for every row's
        ' share and the value of the Grand Total row.
        strTotalProjects = SQLCompact.TableDistinct(myX.Query, "Projects", ";")

        With myX
            .ActivateWorkSheet("ProjectsByCategory")

            .TotalColumns = 3
            .StartRow = 4

            .Query = "SELECT CategoryName, COUNT(ID) AS Projects FROM Projects WHERE (PortfolioName = '" & Replace(strPortfolio, "'", "''") & "') GROUP BY CategoryName ORDER BY CategoryName"
            dt = SQLCompact.OpenDataTable(.Query)

            Dim p As Integer = .StartRow

            For Each dr In dt.Rows
                ' The array runs from 0 to TotalColumns; index 0 is unused so that cf(1) to cf(3)
                ' line up with columns 1 to 3.
                Dim cf(.TotalColumns) As String

                cf(1) = dr("CategoryName").ToString.Trim
                cf(2) = dr("Projects").ToString.Trim
                ' The share comes from ExpenditurePercentage applied to the category count and the
                ' total, then normalised by Percent. The cell's "0%" format handles the display.
                cf(3) = clsDL.ExpenditurePercentage(strTotalProjects, cf(2), True)
                cf(3) = clsDL.Percent(cf(3))

                .SetCellValue(p, 1, cf(1))
                .SetCellValue(p, 2, cf(2), MyExcel.ValueTypes.Numeric, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                .SetCellValue(p, 3, cf(3), MyExcel.ValueTypes.Numeric, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                .SetCellFormat(p, 2, "#,##0")
                .SetCellFormat(p, 3, "0%")

                p += 1
            Next

            dt.Dispose()

            .SetChartType(MyExcel.ChartTypeEnum.Column)
            .SetChartAxisTitles("Category", "Total Projects")
            .SetChartSize(25, 10)
            .SetChartTitle("Projects By Category")
            .SetChartPlacement(3, 5)

            ' The range starts at row 3 and ends at the last category row in columns A and B,
            ' leaving out the Grand Total row written later. With three categories in rows 4 to 6,
            ' p is 7 and the range is rows 3 to 6.
            .SetChartRange(3, p - 1, 1, 2)

            .ChartTextAxisRotate = True
            .ChartHasLegend = False
            .ChartShowPercentage = True
            .ChartShowCategoryName = True
            .ChartTotalDataSeries = 1
            .ChartDataLabelPosition = DocumentFormat.OpenXml.Drawing.Charts.DataLabelPositionValues.Center

            Dim j As Integer = 0

            ' j numbers the chart's data points from 1 in row order. Each category's name is read
            ' back from column A to look up its colour, so point j gets the colour of row StartRow
            ' + j - 1.
            For i As Integer = .StartRow To p - 1
                Dim strCategoryName As String
                Dim strColor As String
                Dim clrCategory As Drawing.Color

                j = j + 1
                strCategoryName = .GetCellValue("A" & i.ToString)
                strColor = clsDL.MvField(clsProjectCategory.ColorByDescription(strCategoryName), 1, ";")
                clrCategory = Drawing.Color.FromName(strColor)
                .SetChartDataPointColor(1, j, clrCategory)
            Next

            .ChartRender()
            ' The Grand Total row at p is written after ChartRender and outside the chart range.
            ' Its share of 1 displays as 100% under the "0%" format.
            .SetCellValue(p, 1, "Grand Total")
            .SetCellValue(p, 2, strTotalProjects, MyExcel.ValueTypes.Numeric, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
            .SetCellValue(p, 3, CStr(1), MyExcel.ValueTypes.Numeric, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
            .SetCellFormat(p, 2, "#,##0")
            .SetCellFormat(p, 3, "0%")

            .TotalRows = p
            .DataBarColor = Drawing.Color.LightBlue
            ' The data bar covers column C from row 1 through the Grand Total row.
            .SetProgressDataBar("C1", "C" & .TotalRows)

            .SetCellAutoFit(.TotalColumns, 1)
            ' Unlike the workstream dashboard, which stops at p - 1, this border reaches row p and
            ' so includes the Grand Total row.
            .SetBorderAroundCells(p, .TotalColumns, .StartRow, 1)
            .SetHeaderFooterOrientation(.Title, "Report.Show", SpreadsheetLight.SLPaperSizeValues.A4Paper, OrientationValues.Portrait)
            .SetRowHeight(3, 15)

            .Save()
            .CloseWorkBook()
            .SaveAsImage(True)
            clsDL.SaveSetting("file", .PDFFileName)
        End With

        myX = Nothing

        clsDL.SetParameter("ReportDone", "1")
    End Sub

    ''' <summary>
    ''' Works like Report_ProjectsByCategory, but groups the portfolio's projects by category alias
    ''' name, writes them to the "ProjectsByImplementation" sheet, and colours the chart by alias.
    ''' </summary>
    Public Shared Sub Report_ProjectsByImplementationProgress(ByVal strPortfolio As String)
        clsDL.SetParameter("ReportDone", "")

        Dim myX As New Kimmo.MyExcel
        Dim dt As DataTable, dr As DataRow
        Dim strTotalProjects As String = ""

        myX.Title = strPortfolio
        myX.SourceTemplate = "~/Files/projects_by_implementation_progress.xlsx"
        myX.TargetFile = "~/Files/" & Kimmo.Files.File_CleanName("Portfolio Projects By Implementation Progress - " & myX.Title) & ".xlsx"

        myX.OpenWorkBookFromTemplate()
        myX.Query = "SELECT COUNT(ID) AS Projects FROM Projects WHERE (PortfolioName = '" & Replace(strPortfolio, "'", "''") & "');"
        strTotalProjects = SQLCompact.TableDistinct(myX.Query, "Projects", ";")

        With myX
            .ActivateWorkSheet("ProjectsByImplementation")

            .TotalColumns = 3
            .StartRow = 4

            ' Grouping by CategoryAliasName means that several categories sharing an alias appear
            ' as one row with their counts combined.
            .Query = "SELECT CategoryAliasName, COUNT(ID) AS Projects FROM Projects WHERE (PortfolioName = '" & Replace(strPortfolio, "'", "''") & "') GROUP BY CategoryAliasName ORDER BY CategoryAliasName"
            dt = SQLCompact.OpenDataTable(.Query)

            Dim p As Integer = .StartRow

            For Each dr In dt.Rows
                Dim cf(.TotalColumns) As String

                cf(1) = dr("CategoryAliasName").ToString.Trim
                cf(2) = dr("Projects").ToString.Trim
                cf(3) = clsDL.ExpenditurePercentage(strTotalProjects, cf(2), True)
                cf(3) = clsDL.Percent(cf(3))

                .SetCellValue(p, 1, cf(1))
                .SetCellValue(p, 2, cf(2), MyExcel.ValueTypes.Numeric, VerticalAlignmentValues.Center, HorizontalAlignmentValues.Right)
                .SetCellValue(p, 3, cf(3), MyExcel.ValueTypes.Numeric, VerticalAlignmentValues.Center, HorizontalAlignmentValues.Right)
                .SetCellFormat(p, 2, "#,##0")
                .SetCellFormat(p, 3, "0%")

                p += 1
            Next

            dt.Dispose()

            .SetChartType(MyExcel.ChartTypeEnum.Column)
            .SetChartAxisTitles("Implementation Progress", "Total Projects")
            .SetChartSize(25, 10)
            .SetChartTitle("Projects By Implementation Progress")
            .SetChartPlacement(3, 5)

            .SetChartRange(3, p - 1, 1, 2)

            .ChartTextAxisRotate = True
            .ChartHasLegend = False
            .ChartShowPercentage = True
            .ChartShowCategoryName = True
            .ChartTotalDataSeries = 1
            .ChartDataLabelPosition = DocumentFormat.OpenXml.Drawing.Charts.DataLabelPositionValues.Center

            Dim j As Integer = 0

            For i As Integer = .StartRow To p - 1
                Dim strCategoryName As String
                Dim strColor As String
                Dim clrCategory As Drawing.Color

                j = j + 1
                strCategoryName = .GetCellValue("A" & i.ToString)
                ' Column A holds alias names here, so the colour is looked up with
                ' ColorByAliasName rather than by description.
                strColor = clsDL.MvField(clsProjectCategory.ColorByAliasName(strCategoryName), 1, ";")
                clrCategory = Drawing.Color.FromName(strColor)
                .SetChartDataPointColor(1, j, clrCategory)
            Next

            .ChartRender()
            .SetCellValue(p, 1, "Grand Total")
            ' The Grand Total row again sits one below the last alias row and outside the chart
            ' range, with 1 shown as 100%.
            .SetCellValue(p, 2, strTotalProjects, MyExcel.ValueTypes.Numeric, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
            .SetCellValue(p, 3, CStr(1), MyExcel.ValueTypes.Numeric, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
            .SetCellFormat(p, 2, "#,##0")
            .SetCellFormat(p, 3, "0%")

            .TotalRows = p
            .DataBarColor = Drawing.Color.LightBlue
            .SetProgressDataBar("C1", "C" & .TotalRows)

            .SetCellAutoFit(.TotalColumns, 1)
            .SetBorderAroundCells(p, .TotalColumns, .StartRow, 1)
            .SetHeaderFooterOrientation(.Title, "Report.Show", SpreadsheetLight.SLPaperSizeValues.A4Paper, OrientationValues.Portrait)
            .SetRowHeight(3, 15)

            .Save()
            .CloseWorkBook()
            .SaveAsImage(True)
            clsDL.SaveSetting("file", .PDFFileName)
        End With

        myX = Nothing

        clsDL.SetParameter("ReportDone", "1")
    End Sub

End Class
