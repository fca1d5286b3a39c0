' Builds Excel reports from the Projects table and saves monthly project snapshots into
' Projects_History. Each report follows the same order. It clears the "ReportDone" parameter,
' opens a template, and runs one query for the grand total and another for per-group values. It
' then writes one row per group from row 4, charts those rows, and adds a grand total row. Finally
' it saves, closes, calls SaveAsImage, records PDFFileName under the "file" setting and sets
' "ReportDone" to "1". SaveHistory briefly replaces Me.ID with a month-plus-ID key so the history
' row gets that key, then puts the project ID back.
Imports System.Drawing
Imports DocumentFormat.OpenXml.Drawing.Charts
Imports Kimmo
Imports DocumentFormat.OpenXml.Spreadsheet
Imports System.Web.HttpContext
Imports SpreadsheetLight
Imports System.Data.SqlClient
Imports System.Data.SqlClient.SqlError
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.IO
Imports System.Data.SqlServerCe

Imports RdlcGenClass
Imports Microsoft.Reporting.WebForms
Imports BingMaps.Bing


Partial Public Class clsProjects


    ''' <summary>
    ''' Counts the projects of one portfolio and workstream per CategoryAliasName and writes each
    ''' count with its share of the total. Each pie slice is coloured by its alias.
    ''' </summary>
    Public Shared Sub Report_ProjectsByImplementationProgress(strPortfolio As String, strWorkStream As String)
        ' Cleared first so that "1" at the end marks this run as finished; nothing here catches
        ' exceptions, so a failing step leaves the parameter empty.
        clsDL.SetParameter("ReportDone", "")

        Dim objRow As DataRow
        Dim objTable As System.Data.DataTable
        Dim rpt As New MyExcel
        Dim strWhere As String = ""
        Dim strTotalProjects As String
        Dim strCriteria As String = ""

        strTotalProjects = ""
        rpt.Title = strPortfolio & " - " & strWorkStream
        rpt.SourceTemplate = "~/Files/projects_by_implementation_progress.xlsx"
        ' The target path depends only on the report kind and the cleaned title, so repeated runs
        ' for the same portfolio and workstream name the same file.
        rpt.TargetFile = "~/Files/" & Files.File_CleanName("Portfolio Projects By Implementation Progress - " & rpt.Title) & ".xlsx"
        ' The workbook must be open before the sheet is activated and any cell is written.
        rpt.OpenWorkBookFromTemplate()

        With rpt
            ' Single quotes are doubled so that names containing apostrophes stay inside the SQL
            ' string literals; the same escaping is used in every query below.
            .Query = "SELECT COUNT(ID) AS Projects FROM Projects WHERE (PortfolioName = '" & Replace(strPortfolio, "'", "''") & "' and WorkstreamName = '" & Replace(strWorkStream, "'", "''") & "');"
            ' The grand total comes from its own query, not from adding up the grouped rows.
            strTotalProjects = SQLCompact.TableDistinct(rpt.Query, "Projects", ";")

            With rpt
                .ActivateWorkSheet("ProjectsByImplementation")
                .TotalColumns = 3
                ' Data starts at row 4, below the template's rows 1 to 3; row 3 gets a fixed
                ' height at the end and is the first row handed to the chart range.
                .StartRow = 4
                .Query = "SELECT CategoryAliasName, COUNT(ID) AS Projects FROM Projects WHERE (PortfolioName = '" & Replace(strPortfolio, "'", "''") & "' and WorkstreamName = '" & Replace(strWorkStream, "'", "''") & "') GROUP BY CategoryAliasName ORDER BY CategoryAliasName"
                objTable = SQLCompact.OpenDataTable(.Query)
                Dim intR As Integer = .StartRow
                For Each objRow In objTable.Rows
                    Dim intC As Integer = 0
                    Dim strData() As String
                    ' ReDim to TotalColumns (3) gives indexes 0 to 3; index 0 is left unused so
                    ' each index matches its sheet column.
                    ReDim strData(.TotalColumns)
                    strData(1) = objRow("CategoryAliasName").ToString.Trim()
                    strData(2) = objRow("Projects").ToString.Trim()
                    ' Column 3 is formatted "0%" and the grand total row stores 1 for the whole,
                    ' so the share is shown as a fraction; 5 projects out of a total of 20 display
                    ' as 25% when the value is 0.25.
                    strData(3) = clsDL.ExpenditurePercentage(strTotalProjects, strData(2), True)
                    strData(3) = clsDL.Percent(strData(3))
                    .SetCellValue(intR, 1, strData(1))
                    .SetCellValue(intR, 2, strData(2), MyExcel.ValueTypes.NumberType, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                    .SetCellValue(intR, 3, strData(3), MyExcel.ValueTypes.NumberType, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                    .SetCellFormat(intR, 2, "#,##0")
                    .SetCellFormat(intR, 3, "0%")
                    intR += 1
                Next


                ' The table is no longer needed; the colour loop below reads the labels back from
                ' the sheet instead.
                objTable.Dispose()
                .SetChartType(MyExcel.ChartTypeEnum.PieChart)
                .SetChartAxisTitles("Implementation Progress", "Total Projects")
                .SetChartSize(25, 10)
                .SetChartTitle("Projects By Implementation Progress - " & strWorkStream)
                .SetChartPlacement(3, 5)
                ' The range runs from row 3 to the last data row intR - 1 over columns 1 to 2, so
                ' the grand total row written later stays out of the chart.
                .SetChartRange(3, intR - 1, 1, 2)
                .ChartTextAxisRotate = True
                .ChartHasLegend = False
                .ChartShowPercentage = True
                .ChartShowCategoryName = True
                .ChartTotalDataSeries = 1
                .ChartDataLabelPosition = DataLabelPositionValues.Center

                ' intCount is the 1-based index of the data point, so point n belongs to sheet row
                ' StartRow + n - 1; this holds only while the chart range follows sheet row order.
                Dim intCount As Integer = 0
                For i As Integer = .StartRow To intR - 1
                    intCount += 1
                    ' The label is read back from column A, exactly as it was written above.
                    Dim strCell As String = .GetCellValue("A" & i.ToString)

                    ' The colour lookup result is split on ";" and only its first field is used.
                    Dim strHexColor As String = clsDL.MvField(clsProjectCategory.ColorByAliasName(strCell), 1, ";")
                    ' Color.FromName resolves only predefined colour names; any other text yields
                    ' a colour whose ARGB components are all 0.
                    Dim c As System.Drawing.Color = System.Drawing.Color.FromName(strHexColor)
                    .SetChartDataPointColor(1, intCount, c)
                Next
                ' Rendering comes after every chart setting and point colour, because values set
                ' after this call are not part of the rendered chart.
                .ChartRender()

                ' The grand total row goes in the row right after the last data row. With no
                ' groups it lands on row 4.
                .SetCellValue(intR, 1, "Grand Total")
                .SetCellValue(intR, 2, strTotalProjects, MyExcel.ValueTypes.NumberType, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                ' Writing 1 shows as 100% under the "0%" format, whatever the rows above add up
                ' to.
                .SetCellValue(intR, 3, 1, MyExcel.ValueTypes.NumberType, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                .SetCellFormat(intR, 2, "#,##0")
                .SetCellFormat(intR, 3, "0%")
                ' TotalRows includes the grand total row, so the data bar from C1 also covers the
                ' 100% cell.
                .TotalRows = intR
                .DataBarColor = System.Drawing.Color.LightBlue
                .SetProgressDataBar("C1", "C" & .TotalRows)
                .SetCellAutoFit(.TotalColumns, 1)
                .SetBorderAroundCells(intR, .TotalColumns, .StartRow, 1)
                .SetHeaderFooterOrientation(rpt.Title, "Report.Show", SLPaperSizeValues.A4Paper, DocumentFormat.OpenXml.Spreadsheet.OrientationValues.Portrait)

                .SetRowHeight(3, 15)

                ' The workbook is saved and closed before SaveAsImage runs.
                .Save()
                .CloseWorkBook()
                .SaveAsImage(True)

                ' The output name is stored before "ReportDone" becomes "1", so anything waiting
                ' on that flag can already read the file setting.
                clsDL.SaveSetting("file", .PDFFileName)
            End With
        End With

        clsDL.SetParameter("ReportDone", "1")

    End Sub

    ''' <summary>
    ''' Works the same way as the implementation-progress report, but groups by CategoryName and
    ''' looks up slice colours by category description.
    ''' </summary>
    Public Shared Sub Report_ProjectsByCategory(strPortfolio As String, strWorkStream As String)
        clsDL.SetParameter("ReportDone", "")

        Dim objRow As DataRow
        Dim objTable As System.Data.DataTable
        Dim rpt As New MyExcel
        Dim strWhere As String = ""
        Dim strTotalProjects As String
        Dim strCriteria As String = ""

        strTotalProjects = ""
        rpt.Title = strPortfolio & " - " & strWorkStream
        rpt.SourceTemplate = "~/Files/projects_by_category.xlsx"
        rpt.TargetFile = "~/Files/" & Files.File_CleanName("Portfolio Projects By Category - " & rpt.Title) & ".xlsx"
        rpt.OpenWorkBookFromTemplate()

        With rpt
            ' The column name is written in lower case here; SQL Server Compact compares
            ' identifiers without regard to case.
            .Query = "SELECT COUNT(ID) AS Projects FROM Projects WHERE (PortfolioName = '" & Replace(strPortfolio, "'", "''") & "' and workstreamname = '" & Replace(strWorkStream, "'", "''") & "');"
            strTotalProjects = SQLCompact.TableDistinct(rpt.Query, "Projects", ";")

            With rpt
                .ActivateWorkSheet("ProjectsByCategory")
                .TotalColumns = 3
                .StartRow = 4
                ' Rows are sorted by name, so the slice order follows the alphabetical order of
                ' the sheet rows.
                .Query = "SELECT CategoryName, COUNT(ID) AS Projects FROM Projects WHERE (PortfolioName = '" & Replace(strPortfolio, "'", "''") & "' and workstreamname = '" & Replace(strWorkStream, "'", "''") & "') GROUP BY CategoryName ORDER BY CategoryName"
                objTable = SQLCompact.OpenDataTable(.Query)
                Dim intR As Integer = .StartRow
                For Each objRow In objTable.Rows
                    Dim intC As Integer = 0
                    Dim strData() As String
                    ReDim strData(.TotalColumns)
                    strData(1) = objRow("CategoryName").ToString.Trim()
                    strData(2) = objRow("Projects").ToString.Trim()
                    strData(3) = clsDL.ExpenditurePercentage(strTotalProjects, strData(2), True)
                    strData(3) = clsDL.Percent(strData(3))
                    .SetCellValue(intR, 1, strData(1))
                    .SetCellValue(intR, 2, strData(2), MyExcel.ValueTypes.NumberType, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                    .SetCellValue(intR, 3, strData(3), MyExcel.ValueTypes.NumberType, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                    .SetCellFormat(intR, 2, "#,##0")
                    .SetCellFormat(intR, 3, "0%")
                    intR += 1
                Next


                objTable.Dispose()
                .SetChartType(MyExcel.ChartTypeEnum.PieChart)
                .SetChartAxisTitles("Category", "Total Projects")
                .SetChartSize(25, 10)
                .SetChartTitle("Projects By Category - " & strWorkStream)
                .SetChartPlacement(3, 5)
                .SetChartRange(3, intR - 1, 1, 2)
                .ChartTextAxisRotate = True
                .ChartHasLegend = False
                .ChartShowPercentage = True
                .ChartShowCategoryName = True
                .ChartTotalDataSeries = 1
                .ChartDataLabelPosition = DataLabelPositionValues.Center

                Dim intCount As Integer = 0
                For i As Integer = .StartRow To intR - 1
                    intCount += 1
                    Dim strCell As String = .GetCellValue("A" & i.ToString)

                    ' Column A holds CategoryName here, so the colour is looked up by description
                    ' rather than by alias.
                    Dim strHexColor As String = clsDL.MvField(clsProjectCategory.ColorByDescription(strCell), 1, ";")
                    Dim c As System.Drawing.Color = System.Drawing.Color.FromName(strHexColor)
                    .SetChartDataPointColor(1, intCount, c)
                Next
                .ChartRender()

                .SetCellValue(intR, 1, "Grand Total")
                .SetCellValue(intR, 2, strTotalProjects, MyExcel.ValueTypes.NumberType, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                .SetCellValue(intR, 3, 1, MyExcel.ValueTypes.NumberType, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                .SetCellFormat(intR, 2, "#,##0")
                .SetCellFormat(intR, 3, "0%")
                .TotalRows = intR
                .DataBarColor = System.Drawing.Color.LightBlue
                .SetProgressDataBar("C1", "C" & .TotalRows)
                .SetCellAutoFit(.TotalColumns, 1)
                .SetBorderAroundCells(intR, .TotalColumns, .StartRow, 1)
                .SetHeaderFooterOrientation(rpt.Title, "Report.Show", SLPaperSizeValues.A4Paper, DocumentFormat.OpenXml.Spreadsheet.OrientationValues.Portrait)

                .SetRowHeight(3, 15)

                .Save()
                .CloseWorkBook()
                ' The same close-then-image order applies as in the other reports.
                .SaveAsImage(True)

                clsDL.SaveSetting("file", .PDFFileName)
            End With
        End With

        clsDL.SetParameter("ReportDone", "1")
    End Sub

    ''' <summary>
    ''' Sums Budget per CategoryName for one portfolio and workstream and shows each sum with its
    ''' share of the total budget. Amounts use two decimals.
    ''' </summary>
    Public Shared Sub Report_ProjectsBudgetByCategory(strPortfolio As String, strWorkStreamName As String)
        clsDL.SetParameter("ReportDone", "")

        Dim objRow As DataRow
        Dim objTable As System.Data.DataTable
        Dim rpt As New MyExcel
        Dim strWhere As String = ""
        Dim strTotalBudgetAmount As String
        Dim strCriteria As String = ""

        strTotalBudgetAmount = ""
        rpt.Title = strPortfolio & " - " & strWorkStreamName
        rpt.SourceTemplate = "~/Files/project_budget_by_category.xlsx"
        rpt.TargetFile = "~/Files/" & Files.File_CleanName("Portfolio Budget By Category - " & rpt.Title) & ".xlsx"
        rpt.OpenWorkBookFromTemplate()

        ' SUM over the same filter as the grouped query, so in every case the group sums add up to
        ' this total.
        strTotalBudgetAmount = SQLCompact.TableDistinct("select sum(budget) as budget from projects where portfolioname = '" & Replace(strPortfolio, "'", "''") & "' and workstreamname = '" & Replace(strWorkStreamName, "'", "''") & "';", "budget", ";")
        ' The total and each row amount pass through the same ProperAmount call, so the share
        ' compares values in the same form.
        strTotalBudgetAmount = clsDL.ProperAmount(strTotalBudgetAmount, False)

        With rpt
            .ActivateWorkSheet("BudgetByCategory")
            .TotalColumns = 3
            .StartRow = 4
            ' The ORDER BY uses the Budget alias, so the largest category comes first; the colour
            ' loop reads the sheet in that same order, so point indexes still match.
            .Query = "SELECT CategoryName, SUM(Budget) AS Budget FROM Projects WHERE (PortfolioName = '" & Replace(strPortfolio, "'", "''") & "' and workstreamname = '" & Replace(strWorkStreamName, "'", "''") & "') GROUP BY CategoryName ORDER BY Budget DESC"

            objTable = SQLCompact.OpenDataTable(.Query)
            Dim intR As Integer = .StartRow
            For Each objRow In objTable.Rows
                Dim intC As Integer = 0
                Dim strData() As String
                ReDim strData(.TotalColumns)
                strData(1) = objRow("CategoryName").ToString.Trim()
                ' The column is named "budget" in lower case, and DataRow lookup falls back to a
                ' case-insensitive match of "Budget".
                strData(2) = clsDL.ProperAmount(objRow("budget").ToString.Trim(), False)
                strData(3) = clsDL.ExpenditurePercentage(strTotalBudgetAmount, strData(2), True)
                strData(3) = clsDL.Percent(strData(3))
                .SetCellValue(intR, 1, strData(1))
                .SetCellValue(intR, 2, strData(2), MyExcel.ValueTypes.NumberType, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                .SetCellValue(intR, 3, strData(3), MyExcel.ValueTypes.NumberType, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                ' The amount format has two decimals, while the count reports use a whole-number
                ' format.
                .SetCellFormat(intR, 2, "#,##0.00")
                .SetCellFormat(intR, 3, "0%")
                intR += 1
            Next

            objTable.Dispose()
            .SetChartType(MyExcel.ChartTypeEnum.PieChart)
            .SetChartAxisTitles("Categories", "Budget")
            .SetChartSize(20, 10)
            .SetChartTitle("Budget By Category - " & strWorkStreamName)
            .SetChartPlacement(3, 5)
            .SetChartRange(3, intR - 1, 1, 2)
            .ChartTextAxisRotate = True
            .ChartHasLegend = False
            .ChartShowPercentage = True
            .ChartShowCategoryName = True
            .ChartTotalDataSeries = 1
            .ChartDataLabelPosition = DataLabelPositionValues.Center

            Dim intCount As Integer = 0
            For i As Integer = .StartRow To intR - 1
                intCount += 1
                Dim strCell As String = .GetCellValue("A" & i.ToString)
                ' Colours come from the category description, as in the category count report.
                Dim strHexColor As String = clsDL.MvField(clsProjectCategory.ColorByDescription(strCell), 1, ";")

                Dim c As System.Drawing.Color = System.Drawing.Color.FromName(strHexColor)
                .SetChartDataPointColor(1, intCount, c)
            Next
            .ChartRender()

            .SetCellValue(intR, 1, "Grand Total")
            .SetCellValue(intR, 2, strTotalBudgetAmount, MyExcel.ValueTypes.NumberType, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
            .SetCellValue(intR, 3, 1, MyExcel.ValueTypes.NumberType, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
            .SetCellFormat(intR, 2, "#,##0.00")
            .SetCellFormat(intR, 3, "0%")
            .TotalRows = intR
            .DataBarColor = System.Drawing.Color.LightBlue
            ' The bar covers column C from row 1 to the grand total row.
            .SetProgressDataBar("C1", "C" & .TotalRows)
            .SetCellAutoFit(.TotalColumns, 1)
            .SetBorderAroundCells(intR, .TotalColumns, .StartRow, 1)
            .SetHeaderFooterOrientation(rpt.Title, "Report.Show", SLPaperSizeValues.A4Paper, DocumentFormat.OpenXml.Spreadsheet.OrientationValues.Portrait)

            .SetRowHeight(3, 15)

            .Save()
            .CloseWorkBook()
            .SaveAsImage(True)

            clsDL.SaveSetting("file", .PDFFileName)
        End With

        clsDL.SetParameter("ReportDone", "1")

    End Sub

    ''' <summary>
    ''' Sums Budget per Sponsor across the whole portfolio, with no workstream filter, and draws a
    ''' bar chart instead of a pie.
    ''' </summary>
    Public Shared Sub Report_ProjectsBudgetBySponsor(strPortfolio As String)
        clsDL.SetParameter("ReportDone", "")

        Dim objRow As DataRow
        Dim objTable As System.Data.DataTable
        Dim rpt As New MyExcel
        Dim strWhere As String = ""
        Dim strTotalBudgetAmount As String
        Dim strCriteria As String = ""

        strTotalBudgetAmount = ""
        rpt.Title = strPortfolio
        rpt.SourceTemplate = "~/Files/project_budget_by_sponsor.xlsx"
        rpt.TargetFile = "~/Files/" & Files.File_CleanName("Portfolio Budget By Sponsor - " & rpt.Title) & ".xlsx"
        rpt.OpenWorkBookFromTemplate()

        ' The len(Sponsor) > 0 filter is applied to both this total and the grouped query, so
        ' projects without a sponsor count in neither and the shares add up to the whole. LEN of
        ' NULL is NULL, so NULL sponsors are excluded as well.
        strTotalBudgetAmount = SQLCompact.TableDistinct("select sum(budget) as budget from projects where (portfolioname = '" & Replace(strPortfolio, "'", "''") & "' and len(Sponsor) > 0);", "budget", ";")
        strTotalBudgetAmount = clsDL.ProperAmount(strTotalBudgetAmount, False)

        With rpt
            .ActivateWorkSheet("BudgetBySponsor")
            .TotalColumns = 3
            .StartRow = 4
            ' Sorted by budget, largest first, so the bars run from the biggest sponsor down.
            .Query = "SELECT Sponsor, SUM(Budget) AS Budget FROM Projects WHERE (PortfolioName = '" & Replace(strPortfolio, "'", "''") & "' and len(Sponsor) > 0) GROUP BY Sponsor ORDER BY Budget DESC"

            objTable = SQLCompact.OpenDataTable(.Query)
            Dim intR As Integer = .StartRow
            For Each objRow In objTable.Rows
                Dim intC As Integer = 0
                Dim strData() As String
                ReDim strData(.TotalColumns)
                strData(1) = objRow("sponsor").ToString.Trim()
                strData(2) = clsDL.ProperAmount(objRow("budget").ToString.Trim(), False)
                strData(3) = clsDL.ExpenditurePercentage(strTotalBudgetAmount, strData(2), True)
                strData(3) = clsDL.Percent(strData(3))
                .SetCellValue(intR, 1, strData(1))
                .SetCellValue(intR, 2, strData(2), MyExcel.ValueTypes.NumberType, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                .SetCellValue(intR, 3, strData(3), MyExcel.ValueTypes.NumberType, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                .SetCellFormat(intR, 2, "#,##0.00")
                .SetCellFormat(intR, 3, "0%")
                intR += 1
            Next

            objTable.Dispose()
            .SetChartType(MyExcel.ChartTypeEnum.BarChart)
            .SetChartAxisTitles("Sponsors", "Budget")
            .SetChartSize(25, 10)
            .SetChartTitle("Budget By Sponsor")
            .SetChartPlacement(3, 5)
            .SetChartRange(3, intR - 1, 1, 2)
            .ChartTextAxisRotate = True
            .ChartHasLegend = False
            ' Sponsors have no colour lookup here; the points get their colours from
            ' SetChartDataPointToDifferentColors instead.
            .SetChartDataPointToDifferentColors(1, intR - 1)
            .ChartRender()

            ' The grand total row follows the same layout as in the other reports.
            .SetCellValue(intR, 1, "Grand Total")
            .SetCellValue(intR, 2, strTotalBudgetAmount, MyExcel.ValueTypes.NumberType, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
            .SetCellValue(intR, 3, 1, MyExcel.ValueTypes.NumberType, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
            .SetCellFormat(intR, 2, "#,##0.00")
            .SetCellFormat(intR, 3, "0%")
            .TotalRows = intR
            .DataBarColor = System.Drawing.Color.LightBlue
            .SetProgressDataBar("C1", "C" & .TotalRows)
            .SetCellAutoFit(.TotalColumns, 1)
            .SetBorderAroundCells(intR, .TotalColumns, .StartRow, 1)
            .SetHeaderFooterOrientation(rpt.Title, "Report.Show", SLPaperSizeValues.A4Paper, DocumentFormat.OpenXml.Spreadsheet.OrientationValues.Portrait)

            .SetRowHeight(3, 15)

            .Save()
            .CloseWorkBook()
            .SaveAsImage(True)

            clsDL.SaveSetting("file", .PDFFileName)

        End With

        clsDL.SetParameter("ReportDone", "1")

    End Sub

    ''' <summary>
    ''' Writes the object's current field values as one Projects_History row per project per
    ''' reporting month. A second save in the same month updates that row, and a save in a new month
    ''' inserts one.
    ''' </summary>
    Public Overloads Function SaveHistory() As String

        Dim C As New SqlCeCommand
        Dim strSql As String
        Dim intPos As Integer
        Dim strPrefix As String
        Dim I As Integer
        Dim strField As String
        Dim intUBound As Integer
        Dim aryFields() As String
        Dim strID As String

        ' The key joins the reporting month and the project ID: a ReportingDate in month MM of
        ' year YYYY with ID 42 gives "YYYYMM-42".
        strID = Strings.Format(Me.ReportingDate, "yyyyMM") & "-" & Me.ID '*Format ID to be yyyyMM-ID
        ' Checking whether the key exists decides between insert and update below.
        IsNew = Not SQLCompact.RecordExists("Projects_History", "ID", strID, "text")
        ' The project ID is kept in ProjectID, and ID holds the history key, so the field loop
        ' binds the composite key to @ID. ID is restored only after the command succeeds; when the
        ' command throws, the object keeps the composite ID.
        Me.ProjectID = Me.ID
        Me.ID = strID


        '*Assign table fields
        If Me.FieldsToUpdate = "*" Then
            ' "*" is replaced on the object itself with every column name of Projects_History, so
            ' later calls see the expanded list.
            FieldsToUpdate = SQLCompact.Table_FieldNames("Projects_History", False, ",")
        End If
        ' MvSearch returns 0 when the name is absent, so ProjectID is appended once and repeated
        ' calls do not duplicate it.
        If clsDL.MvSearch(FieldsToUpdate, "ProjectID", ",") = 0 Then FieldsToUpdate &= ",ProjectID" '*The entry carries its project's ID
        strPrefix = clsDL.MvPrefixBy(Me.FieldsToUpdate, "@", ",")

        If Me.IsNew Then

            ' The insert and update text are built from the same list that is split for parameters
            ' below, so every placeholder gets a matching parameter.
            strSql = clsDL.BuildInsertCommand("Projects_History", FieldsToUpdate, ",")

        Else

            ' The update is keyed on ID, which at this point holds the composite history key.
            strSql = clsDL.BuildUpdateCommand("Projects_History", FieldsToUpdate, "ID", ",")

        End If

        C = SQLCompact.OpenCommand(strSql)

        ' Each parameter is named "@" plus the field name, in list order.
        aryFields = Split(FieldsToUpdate, ",")
        intUBound = UBound(aryFields)

        With C
            .Parameters.Clear()
            For I = 0 To intUBound
                strField = aryFields(I).ToString
                ' Only fields listed in DateFields get date handling; MvSearch gives 0 for fields
                ' that are not listed.
                intPos = clsDL.MvSearch(Me.DateFields, strField, ",")
                If intPos > 0 Then
                    ' A value IsDate rejects, such as an empty string, is stored as NULL instead
                    ' of failing in CDate.
                    If Not IsDate(clsDL.PropertyGet(Me, strField)) Then
                        .Parameters.AddWithValue("@" & strField, DBNull.Value)
                    Else
                        .Parameters.AddWithValue("@" & strField, CDate(clsDL.PropertyGet(Me, strField)))
                    End If
                Else
                    ' All other fields pass the property value unchanged, and AddWithValue infers
                    ' the parameter type from it.
                    .Parameters.AddWithValue("@" & strField, clsDL.PropertyGet(Me, strField))
                End If
            Next

            Try
                ' Finally closes the shared connection and disposes the command whether or not
                ' execution succeeds; any exception still propagates to the caller.
                .ExecuteNonQuery()
            Finally
                SQLCompact.Connection.Close()
                C.Dispose()
            End Try
        End With

        ' The project ID is put back so the object can go on being used as the project itself.
        Me.ID = Me.ProjectID
        ' The caller receives the composite history key, not the project ID.
        Return strID '*Return ID composite ID yyyyMM-ID
    End Function


End Class
