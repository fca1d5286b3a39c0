' Builds four portfolio reports, each by filling an Excel template with rows from the Projects or
' Workstream tables, charting those rows and saving the workbook. Every report follows the same
' order: clear the "ReportDone" parameter, open the template, write the header and one row per
' group from row 4 down, configure and render the chart, optionally add a grand-total row, apply
' data bars, borders and page setup, then save, close, export and record PDFFileName under the
' "file" setting. Report_CostsByWorkstream also writes per-workstream totals back into the
' Workstream table, and Report_ProgressByWorkstream later reads its PercentageExpenditure column,
' so the progress report shows expenditure figures from the last cost report run.
Imports System.Data
Imports System.Drawing
Imports Color = System.Drawing.Color

Imports DocumentFormat.OpenXml.Spreadsheet
Imports System.Math
Imports SpreadsheetLight
Imports Kimmo

Partial Public Class clsProjects

    ''' <summary>
    ''' Sums budget and expenditure per workstream of one portfolio, writes them with an expenditure
    ''' percentage to the sheet and back to the Workstream table, and draws a line chart over the
    ''' data rows.
    ''' </summary>
    Public Shared Sub Report_CostsByWorkstream(strPortfolio As String)
        ' Cleared first and set to "1" only as the last step, so anything reading this parameter
        ' sees completion only after the file and setting are saved; an exception part way leaves
        ' it empty.
        clsDL.SetParameter("ReportDone", "")
        Dim oRow As DataRow
        Dim oTable As DataTable
        Dim nRowIndex As Integer
        Dim i As Integer
        Dim strValues() As String
        Dim oObj As New MyExcel
        Dim strSymbol As String = ""
        Dim strTotalBudget As String
        Dim strTotalExpenditure As String
        Dim strTotalExpenditurePercentage As String
        Dim strTemp As String = ""

        strTotalBudget = ""
        strTotalExpenditure = ""
        strTotalExpenditurePercentage = ""
        oObj.Title = strPortfolio


        oObj.SourceTemplate = "~/Files/project_budget_by_workstream.xlsx"
        ' The file name is built from Title, so Title must be assigned before this line;
        ' File_CleanName is applied to the whole name, including the portfolio text.
        oObj.TargetFile = "~/Files/" & Files.File_CleanName("Portfolio Costs - " & oObj.Title) & ".xlsx"
        oObj.OpenWorkBookFromTemplate()

        ' Quotes in the portfolio name are doubled so the name stays inside the SQL literal. The
        ' grand total comes from this portfolio-wide sum, not from adding up the sheet rows.
        strTotalBudget = SQLCompact.TableDistinct("select sum(budget) as budget from projects where portfolioname = '" & Replace(strPortfolio, "'", "''") & "';", "budget", ";")
        strTotalExpenditure = SQLCompact.TableDistinct("select sum(expenditure) as expenditure from projects where portfolioname = '" & Replace(strPortfolio, "'", "''") & "';", "expenditure", ";")
        ' The total percentage is computed from the raw sums before ProperAmount reformats them on
        ' the next lines.
        strTotalExpenditurePercentage = clsDL.ExpenditurePercentage(strTotalBudget, strTotalExpenditure, True)
        strTotalExpenditurePercentage = clsDL.Percent(strTotalExpenditurePercentage)
        strTotalBudget = clsDL.ProperAmount(strTotalBudget, False)
        strTotalExpenditure = clsDL.ProperAmount(strTotalExpenditure, False)

        With oObj
            .ActivateWorkSheet("BudgetByWorkstream")
            .SetCellValueByReference("A1", "COSTS BY WORKSTREAM")
            ' Row 3 holds the column headings; rows 1–2 belong to the title, so data starts at
            ' StartRow 4.
            .AddRow(3, 1, MyExcel.ValueTypes.Text, True, Color.RoyalBlue, HorizontalAlignmentValues.Left, "Workstream", "Budget", "Expenditure", "% Expenditure")

            .SetCellAlignment("B3", VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
            .SetCellAlignment("C3", VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
            .SetCellAlignment("D3", VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)

            .TotalColumns = 4
            .StartRow = 4
            'Loop through data and insert row in excel.
            .Query = "SELECT WorkstreamName, SUM(Budget) AS Budget, SUM(Expenditure) as Expenditure FROM Projects WHERE (PortfolioName = '" & Replace(strPortfolio, "'", "''") & "') GROUP BY WorkstreamName ORDER BY WorkstreamName"
            ' One row per WorkstreamName, sorted by name; the row order here is the order of rows
            ' and chart points on the sheet.
            oTable = SQLCompact.OpenDataTable(.Query)
            nRowIndex = .StartRow  ' get next row to insert
            For Each oRow In oTable.Rows
                i = 0
                ' The array holds indices 0 to TotalColumns; index 0 is left unused so index n
                ' maps to sheet column n.
                ReDim strValues(.TotalColumns)
                strValues(1) = oRow("workstreamname").ToString.Trim
                strValues(2) = clsDL.ProperAmount(oRow("budget").ToString.Trim, False)
                strValues(3) = clsDL.ProperAmount(oRow("expenditure").ToString.Trim, False)
                ' The percentage is derived from the already formatted amount strings, not from
                ' the raw column values.
                strValues(4) = clsDL.ExpenditurePercentage(strValues(2), strValues(3), True)
                ' Stores the totals and the unconverted percentage on the Workstream row whose
                ' Description equals the workstream name; Val turns each string into a number for
                ' the SQL text. This runs before Percent changes strValues(4), so the table and
                ' the sheet can hold differently converted values.
                SQLCompact.RunQuery("update workstream set TotalBudget = " & Val(strValues(2)) & ", TotalExpenditure = " & Val(strValues(3)) & ", PercentageExpenditure = " & Val(strValues(4)) & " where Description = '" & Replace(strValues(1), "'", "''") & "'", True)
                strValues(4) = clsDL.Percent(strValues(4))
                .SetCellValue(nRowIndex, 1, strValues(1)) ' Description
                .SetCellValue(nRowIndex, 2, strValues(2), MyExcel.ValueTypes.Number, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right) ' Budget
                .SetCellValue(nRowIndex, 3, strValues(3), MyExcel.ValueTypes.Number, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right) ' Expenditure
                .SetCellValue(nRowIndex, 4, strValues(4), MyExcel.ValueTypes.Number, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right) ' Percentage Expenditure
                .SetCellFormat(nRowIndex, 2, "#,##0.00")
                .SetCellFormat(nRowIndex, 3, "#,##0.00")
                .SetCellFormat(nRowIndex, 4, "0%")
                ' After the loop nRowIndex is one past the last data row: with 5 workstreams, rows
                ' 4–8 are filled and nRowIndex ends at 9.
                nRowIndex = nRowIndex + 1
            Next
            oTable.Dispose()

            .SetChartType(MyExcel.ChartTypeEnum.xlLine)
            .SetChartAxisTitles("Workstreams", "Budget & Expenditure")
            .SetChartSize(30, 10)
            .SetChartTitle("Costs By Workstream")
            .SetChartPlacement(3, 6)
            ' The chart range stops at nRowIndex - 1, so it spans the header row and data rows but
            ' never the grand-total row written below; with 5 workstreams that is rows 3–8. With
            ' no workstreams it covers only row 3.
            .SetChartRange(3, nRowIndex - 1, 1, 3)
            .ChartTextAxisRotate = True
            .ChartHasLegend = False
            .SetChartDataSeriesColor(1, nRowIndex - 1, Color.Blue)
            .SetChartDataSeriesColor(2, nRowIndex - 1, Color.Green)
            .ChartRender()

            ' The grand total goes in the first free row, so with no workstreams it lands on row 4
            ' directly under the header.
            .SetCellValue(nRowIndex, 1, "Grand Total")
            .SetCellValue(nRowIndex, 2, strTotalBudget, MyExcel.ValueTypes.Number, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right) ' Budget
            .SetCellValue(nRowIndex, 3, strTotalExpenditure, MyExcel.ValueTypes.Number, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right) ' Expenditure
            .SetCellValue(nRowIndex, 4, strTotalExpenditurePercentage, MyExcel.ValueTypes.Number, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right) ' Percentage Expenditure
            .SetCellFormat(nRowIndex, 2, "#,##0.00")
            .SetCellFormat(nRowIndex, 3, "#,##0.00")
            .SetCellFormat(nRowIndex, 4, "0%")
            .TotalRows = nRowIndex

            .DataBarColor = Color.LightBlue
            ' The data bar runs from row 1 to TotalRows, so the grand-total percentage is part of
            ' the bar's scale.
            .SetProgressDataBar("D1", "D" & .TotalRows)
            .SetCellAutoFit(.TotalColumns, 1)
            ' Here the border's row bound is nRowIndex, the grand-total row, so the total is
            ' framed together with the data rows.
            .SetBorderAroundCells(nRowIndex, .TotalColumns, .StartRow, 1)
            .SetHeaderFooterOrientation(.Title, "Report.Show", SLPaperSizeValues.A4Paper, OrientationValues.Portrait)
            .SetRowHeight(3, 15)
            .Save()
            .CloseWorkBook()
            ' The export runs only after Save and CloseWorkBook, so it works from the finished
            ' file; its output path is then stored under "file".
            .SaveAsImage(True)
            clsDL.SaveSetting("file", .PDFFileName)
        End With
        clsDL.SetParameter("ReportDone", "1")

    End Sub

    ''' <summary>
    ''' Lists stored progress, planned progress and expenditure percentages per workstream of a
    ''' portfolio and charts them; it writes no grand total and reads rather than computes the
    ''' figures.
    ''' </summary>
    Public Shared Sub Report_ProgressByWorkstream(strPortfolio As String)
        clsDL.SetParameter("ReportDone", "")
        Dim oRow As DataRow
        Dim oTable As DataTable
        Dim nRowIndex As Integer
        Dim i As Integer
        Dim strValues() As String
        Dim oObj As New MyExcel
        Dim strSymbol As String = ""
        Dim strTotalBudget As String
        Dim strTotalExpenditure As String
        Dim strTotalExpenditurePercentage As String
        Dim strTemp As String = ""

        strTotalBudget = ""
        strTotalExpenditure = ""
        strTotalExpenditurePercentage = ""
        oObj.Title = strPortfolio


        oObj.SourceTemplate = "~/Files/project_budget_by_workstream.xlsx"
        oObj.TargetFile = "~/Files/" & Files.File_CleanName("Portfolio Progress - " & oObj.Title) & ".xlsx"
        oObj.OpenWorkBookFromTemplate()


        With oObj
            .ActivateWorkSheet("BudgetByWorkstream")
            .SetCellValueByReference("A1", "PROGRESS BY WORKSTREAM")
            .AddRow(3, 1, MyExcel.ValueTypes.Text, True, Color.RoyalBlue, HorizontalAlignmentValues.Left, "Workstream", "% Progress", "% Planned", "% Expenditure")

            .SetCellAlignment("B3", VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
            .SetCellAlignment("C3", VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
            .SetCellAlignment("D3", VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)

            .TotalColumns = 4
            .StartRow = 4
            'Loop through data and insert row in excel.
            .Query = "SELECT Description, PercentageProgress, PlannedProgress, PercentageExpenditure FROM Workstream WHERE (PortfolioName = '" & Replace(strPortfolio, "'", "''") & "') ORDER BY Description"
            ' Reads the Workstream table, whose PercentageExpenditure is written by
            ' Report_CostsByWorkstream, so this column reflects the last cost report run for each
            ' workstream.
            oTable = SQLCompact.OpenDataTable(.Query)
            nRowIndex = .StartRow  ' get next row to insert
            For Each oRow In oTable.Rows
                i = 0
                ReDim strValues(.TotalColumns)
                strValues(1) = oRow("Description").ToString.Trim
                ' Each stored value goes through ProperAmount and then Percent before it is
                ' written as a number with "0%" format.
                strValues(2) = clsDL.Percent(clsDL.ProperAmount(oRow("PercentageProgress").ToString.Trim, False))
                strValues(3) = clsDL.Percent(clsDL.ProperAmount(oRow("PlannedProgress").ToString.Trim, False))
                strValues(4) = clsDL.Percent(clsDL.ProperAmount(oRow("PercentageExpenditure").ToString.Trim, False))


                .SetCellValue(nRowIndex, 1, strValues(1)) ' Description
                .SetCellValue(nRowIndex, 2, strValues(2), MyExcel.ValueTypes.Number, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right) ' Percentage Progress
                .SetCellValue(nRowIndex, 3, strValues(3), MyExcel.ValueTypes.Number, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right) ' Planned Progress
                .SetCellValue(nRowIndex, 4, strValues(4), MyExcel.ValueTypes.Number, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right) ' Percentage Expenditure
                .SetCellFormat(nRowIndex, 2, "0%")
                .SetCellFormat(nRowIndex, 3, "0%")
                .SetCellFormat(nRowIndex, 4, "0%")
                nRowIndex = nRowIndex + 1
            Next
            oTable.Dispose()

            .SetChartType(MyExcel.ChartTypeEnum.xlLine)
            .SetChartAxisTitles("Workstreams", "% Progress, % Planned & % Expenditure")
            .SetChartSize(30, 10)
            .SetChartTitle("Progress By Workstream")
            .SetChartPlacement(3, 6)
            ' Same row bounds as the cost chart: header row 3 through the last data row, e.g. rows
            ' 3–9 for 6 workstreams.
            .SetChartRange(3, nRowIndex - 1, 1, 3)
            .ChartTextAxisRotate = True
            .ChartHasLegend = False
            .SetChartDataSeriesColor(1, nRowIndex - 1, Color.Blue)
            .SetChartDataSeriesColor(2, nRowIndex - 1, Color.Green)
            .SetChartDataSeriesColor(3, nRowIndex - 1, Color.Yellow)
            .ChartRender()


            ' With no total row, TotalRows is one past the last data row, so the data bars below
            ' extend one empty row further.
            .TotalRows = nRowIndex
            .DataBarColor = Color.LightBlue
            .SetProgressDataBar("B1", "B" & .TotalRows)
            .SetProgressDataBar("C1", "C" & .TotalRows)
            .SetProgressDataBar("D1", "D" & .TotalRows)
            .SetCellAutoFit(.TotalColumns, 1)
            ' Unlike the other reports the border stops at nRowIndex - 1, the last data row,
            ' because no grand-total row is written.
            .SetBorderAroundCells(nRowIndex - 1, .TotalColumns, .StartRow, 1)
            .SetHeaderFooterOrientation(.Title, "Report.Show", SLPaperSizeValues.A4Paper, OrientationValues.Portrait)
            .SetRowHeight(3, 15)
            .Save()
            .CloseWorkBook()
            .SaveAsImage(True)
            clsDL.SaveSetting("file", .PDFFileName)
        End With
        clsDL.SetParameter("ReportDone", "1")

    End Sub

    ''' <summary>
    ''' Sums budget per workstream, shows each as an amount and as a share of the portfolio's total
    ''' budget, and draws a pie chart.
    ''' </summary>
    Public Shared Sub Report_ProjectsBudgetByWorkstream(strPortfolio As String)
        clsDL.SetParameter("ReportDone", "")
        Dim oRow As DataRow
        Dim oTable As DataTable
        Dim nRowIndex As Integer
        Dim i As Integer
        Dim strValues() As String
        Dim oObj As New MyExcel
        Dim strSymbol As String = ""
        Dim strTotalBudget As String
        Dim strTemp As String = ""


        strTotalBudget = ""
        oObj.Title = strPortfolio


        oObj.SourceTemplate = "~/Files/project_budget_by_workstream.xlsx"
        oObj.TargetFile = "~/Files/" & Files.File_CleanName("Portfolio Budget By Workstream - " & oObj.Title) & ".xlsx"
        oObj.OpenWorkBookFromTemplate()

        strTotalBudget = SQLCompact.TableDistinct("select sum(budget) as budget from projects where portfolioname = '" & Replace(strPortfolio, "'", "''") & "';", "budget", ";")

        strTotalBudget = clsDL.ProperAmount(strTotalBudget, False)


        With oObj
            .ActivateWorkSheet("BudgetByWorkstream")
            .TotalColumns = 3
            .StartRow = 4
            'Loop through data and insert row in excel.
            .Query = "SELECT WorkstreamName, SUM(Budget) AS Budget FROM Projects WHERE (PortfolioName = '" & Replace(strPortfolio, "'", "''") & "') GROUP BY WorkstreamName ORDER BY Budget DESC"
            ' Sorted by summed budget, largest first, so pie slices and sheet rows run from the
            ' biggest workstream down.
            oTable = SQLCompact.OpenDataTable(.Query)
            nRowIndex = .StartRow  ' get next row to insert
            For Each oRow In oTable.Rows
                i = 0
                ReDim strValues(.TotalColumns)
                strValues(1) = oRow("workstreamname").ToString.Trim
                strValues(2) = clsDL.ProperAmount(oRow("budget").ToString.Trim, False)
                ' Passes the portfolio total where the cost report passes a budget and this
                ' workstream's budget where it passes expenditure, giving the workstream's share
                ' of the portfolio.
                strValues(3) = clsDL.ExpenditurePercentage(strTotalBudget, strValues(2), True)
                strValues(3) = clsDL.Percent(strValues(3))

                .SetCellValue(nRowIndex, 1, strValues(1)) ' Description
                .SetCellValue(nRowIndex, 2, strValues(2), MyExcel.ValueTypes.Number, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right) ' Budget
                .SetCellValue(nRowIndex, 3, strValues(3), MyExcel.ValueTypes.Number, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right) ' Percentage
                .SetCellFormat(nRowIndex, 2, "#,##0.00")
                .SetCellFormat(nRowIndex, 3, "0%")
                nRowIndex = nRowIndex + 1
            Next
            oTable.Dispose()

            .SetChartType(MyExcel.ChartTypeEnum.xlPie)
            .SetChartAxisTitles("Workstreams", "Budget")
            .SetChartSize(30, 10)
            .SetChartTitle("Budget By Workstream")
            .SetChartPlacement(3, 5)
            ' The range again ends at the last data row, so the pie never includes the grand total
            ' as a slice.
            .SetChartRange(3, nRowIndex - 1, 1, 2)
            .ChartTextAxisRotate = True
            .ChartHasLegend = False
            .ChartShowCategoryName = True
            .ChartShowPercentage = True
            .ChartDataLabelPosition = DocumentFormat.OpenXml.Drawing.Charts.DataLabelPositionValues.BestFit
            .ChartRender()

            .SetCellValue(nRowIndex, 1, "Grand Total")
            .SetCellValue(nRowIndex, 2, strTotalBudget, MyExcel.ValueTypes.Number, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right) ' Budget
            ' The total share is written as the literal 1, which the "0%" format shows as 100%,
            ' rather than by adding the rounded row shares.
            .SetCellValue(nRowIndex, 3, 1, MyExcel.ValueTypes.Number, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right) ' Percentage
            .SetCellFormat(nRowIndex, 2, "#,##0.00")
            .SetCellFormat(nRowIndex, 3, "0%")
            .TotalRows = nRowIndex
            .DataBarColor = Color.LightBlue
            .SetProgressDataBar("C1", "C" & .TotalRows)
            .SetCellAutoFit(.TotalColumns, 1)
            .SetBorderAroundCells(nRowIndex, .TotalColumns, .StartRow, 1)
            .SetHeaderFooterOrientation(.Title, "Report.Show", SLPaperSizeValues.A4Paper, OrientationValues.Portrait)
            .SetRowHeight(3, 15)
            .Save()
            .CloseWorkBook()
            .SaveAsImage(True)
            clsDL.SaveSetting("file", .PDFFileName)
        End With
        clsDL.SetParameter("ReportDone", "1")

    End Sub

    ''' <summary>
    ''' Same layout as the budget-by-workstream report but grouped by CategoryName on its own
    ''' template and sheet, with each pie slice colored from the category's stored color.
    ''' </summary>
    Public Shared Sub Report_ProjectsBudgetByCategory(strPortfolio As String)
        clsDL.SetParameter("ReportDone", "")
        Dim oRow As DataRow
        Dim oTable As DataTable
        Dim nRowIndex As Integer
        Dim i As Integer
        Dim strValues() As String
        Dim oObj As New MyExcel
        Dim strSymbol As String = ""
        Dim strTotalBudget As String
        Dim strTemp As String = ""

        strTotalBudget = ""
        oObj.Title = strPortfolio


        oObj.SourceTemplate = "~/Files/project_budget_by_category.xlsx"
        oObj.TargetFile = "~/Files/" & Files.File_CleanName("Portfolio Budget By Category - " & oObj.Title) & ".xlsx"
        oObj.OpenWorkBookFromTemplate()
        strTotalBudget = SQLCompact.TableDistinct("select sum(budget) as budget from projects where portfolioname = '" & Replace(strPortfolio, "'", "''") & "';", "budget", ";")
        strTotalBudget = clsDL.ProperAmount(strTotalBudget, False)

        With oObj
            .ActivateWorkSheet("BudgetByCategory")
            .TotalColumns = 3
            .StartRow = 4
            'Loop through data and insert row in excel.
            .Query = "SELECT CategoryName, SUM(Budget) AS Budget FROM Projects WHERE (PortfolioName = '" & Replace(strPortfolio, "'", "''") & "') GROUP BY CategoryName ORDER BY Budget DESC"
            oTable = SQLCompact.OpenDataTable(.Query)
            nRowIndex = .StartRow  ' get next row to insert
            For Each oRow In oTable.Rows
                i = 0
                ReDim strValues(.TotalColumns)
                strValues(1) = oRow("CategoryName").ToString.Trim
                strValues(2) = clsDL.ProperAmount(oRow("budget").ToString.Trim, False)
                strValues(3) = clsDL.ExpenditurePercentage(strTotalBudget, strValues(2), True)
                strValues(3) = clsDL.Percent(strValues(3))

                .SetCellValue(nRowIndex, 1, strValues(1)) ' Description
                .SetCellValue(nRowIndex, 2, strValues(2), MyExcel.ValueTypes.Number, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right) ' Budget
                .SetCellValue(nRowIndex, 3, strValues(3), MyExcel.ValueTypes.Number, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right) ' Percentage
                .SetCellFormat(nRowIndex, 2, "#,##0.00")
                .SetCellFormat(nRowIndex, 3, "0%")
                nRowIndex = nRowIndex + 1
            Next
            oTable.Dispose()

            .SetChartType(MyExcel.ChartTypeEnum.xlPie)
            .SetChartAxisTitles("Categories", "Budget")
            .SetChartSize(20, 10)
            .SetChartTitle("Budget By Category")
            .SetChartPlacement(3, 5)
            .SetChartRange(3, nRowIndex - 1, 1, 2)
            .ChartTextAxisRotate = True
            .ChartHasLegend = False
            .ChartShowPercentage = True
            .ChartShowCategoryName = True
            .ChartTotalDataSeries = 1
            ' Single data series; the per-point colors set below index into this series 1.
            .ChartDataLabelPosition = DocumentFormat.OpenXml.Drawing.Charts.DataLabelPositionValues.Center

            Dim k As Integer = 0

            ' Walks the written data rows from StartRow, reading each category name back from
            ' column A; k counts data points from 1, so row 4 colors point 1, matching the row
            ' order of the chart range.
            For i = .StartRow To nRowIndex - 1
                k = k + 1
                Dim strDesc As String = oObj.GetCellValue("A" & i.ToString)
                ' Takes field 1 of the ";"-separated value returned for the category description
                ' and uses it as a color name.
                Dim strColor As String = clsDL.MvField(clsProjectCategory.ColorByDescription(strDesc), 1, ";")
                ' Color.FromName gives an unknown color with all-zero components when the name is
                ' not recognized, so an unmatched or empty value does not raise an error here.
                Dim oColor As Color = Color.FromName(strColor)
                .SetChartDataPointColor(1, k, oColor)
            Next

            ' Rendering happens only after every data point has its color, since the colors are
            ' part of the chart configuration.
            .ChartRender()

            .SetCellValue(nRowIndex, 1, "Grand Total")
            .SetCellValue(nRowIndex, 2, strTotalBudget, MyExcel.ValueTypes.Number, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right) ' Budget
            ' As in the workstream budget report, the total share is the literal 1 shown as 100%.
            .SetCellValue(nRowIndex, 3, 1, MyExcel.ValueTypes.Number, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right) ' Percentage
            .SetCellFormat(nRowIndex, 2, "#,##0.00")
            .SetCellFormat(nRowIndex, 3, "0%")
            .TotalRows = nRowIndex
            .DataBarColor = Color.LightBlue
            .SetProgressDataBar("C1", "C" & .TotalRows)
            .SetCellAutoFit(.TotalColumns, 1)
            .SetBorderAroundCells(nRowIndex, .TotalColumns, .StartRow, 1)
            .SetHeaderFooterOrientation(.Title, "Report.Show", SLPaperSizeValues.A4Paper, OrientationValues.Portrait)
            .SetRowHeight(3, 15)
            .Save()
            .CloseWorkBook()
            .SaveAsImage(True)
            clsDL.SaveSetting("file", .PDFFileName)
        End With
        clsDL.SetParameter("ReportDone", "1")

    End Sub

End Class
