' Shows the projects table in a FineUI grid page and builds four Excel reports of projects for one
' portfolio and workstream. ShowGrid configures the shared clsFineUI.Grid settings, adds columns
' and an optional LIKE filter guarded by IsColumnName, then builds the select command and loads
' the grid from SQL Compact. Each report sub clears the "ReportDone" parameter and opens a copy of
' a template under ~/Files. It writes one row per project starting at row 4, then adds formats,
' data bars and a border. It saves and closes the workbook, calls SaveAsImage, and stores the PDF
' name under the "file" setting. "ReportDone" is set to "1" only after all of these steps return
' without throwing.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.IO
Imports System.Data.OleDb
Imports System.Drawing
Imports FineUI
Imports Kimmo
Imports SpreadsheetLight
Imports DocumentFormat.OpenXml.Spreadsheet

Partial Public Class clsProjects


    ' Properties
    '------------------------------------------------------------------------------
    ' [PercentageImage] text(50) 
    ' [BudgetImage] text(50) 
    ' [ID] counter 
    ' [EmailAddress] text(50) 
    ' [Wbs] text(50) 
    ' [WorkstreamID] long 
    ' [WorkstreamName] text(50) 
    ' [ProjectName] text(50) 
    ' [Description] memo 
    ' [Sponsor] text(50) 
    ' [PlannedStart] datetime 
    ' [PlannedEnd] datetime 
    ' [PercentageProgress] double 
    ' [ProgressStatus] memo 
    ' [EstimatedFinalAmount] double 
    ' [Impact] memo 
    ' [Budget] double 
    ' [Expenditure] double 
    ' [Projected] double 
    ' [Shortfall] double 
    ' [Jobs] long 
    ' [Black] long 
    ' [White] long 
    ' [Coloured] long 
    ' [Indian] long 
    ' [Male] long 
    ' [Female] long 
    ' [Youth] long 
    ' [PWD] long 
    ' [ForexExpenditure] double 
    ' [PortfolioID] long 
    ' [PortfolioName] text(50) 
    ' [ProjectedExpenditure] double 
    ' [PercentageExpenditure] double 
    ' [PlannedProgress] double 
    ' [ReasonsForVariance] memo 
    ' [ImplicationsOfDelays] memo 
    ' [ForexProjected] double 
    ' [CategoryName] text(50) 
    ' [CategoryImage] text(50) 
    ' [Other] long 
    ' [GisID] text(50) 
    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, SearchField As String, SearchFor As String)

        ' Every setting below is written to shared members of clsFineUI.Grid, so the grid is
        ' cleared first and all properties, columns, filter and order are assigned before
        ' BuildSelectCommand and Update run at the end.
        clsFineUI.Grid.Clear(grdViews, "", "")
        clsFineUI.Grid.TableName = "Projects"
        clsFineUI.Grid.DataKeyNames = "ID"
        ' With IsDatabasePaging False, pages of 21 rows are cut from the loaded result rather than
        ' by the query.
        clsFineUI.Grid.PageSize = 21
        clsFineUI.Grid.AllowPaging = True
        clsFineUI.Grid.AllowSorting = True
        clsFineUI.Grid.LoadMask = False
        clsFineUI.Grid.Title = "Projects"
        clsFineUI.Grid.ShowBorder = False
        clsFineUI.Grid.ShowHeader = False
        clsFineUI.Grid.EnableRowNumber = False
        clsFineUI.Grid.AutoHeight = True
        clsFineUI.Grid.AutoPostBack = False
        clsFineUI.Grid.EnableCheckBoxSelect = True
        clsFineUI.Grid.AutoWidth = True
        clsFineUI.Grid.EnableAlternateRowColor = True
        clsFineUI.Grid.EnableCollapse = True
        clsFineUI.Grid.EnableMouseOverColor = True
        clsFineUI.Grid.EnableMultiSelect = True
        clsFineUI.Grid.EnableViewState = False
        clsFineUI.Grid.EnableAjax = True
        clsFineUI.Grid.ColumnLines = True
        clsFineUI.Grid.ToolTipField = "ProjectName"
        clsFineUI.Grid.IsDatabasePaging = False
        clsFineUI.Grid.ShowGridHeader = True
        clsFineUI.Grid.EnableHeaderMenu = True
        clsFineUI.Grid.EnableColumnHide = True

        clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "50", TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("Wbs", "Wbs", "{0}", "", "", False, "50", TextAlign.Left, False)
        ' The CategoryImage value fills the {0} of the image path, so a row whose CategoryImage is
        ' "green" shows ~/images/green.gif beside its ProjectName text.
        clsFineUI.Grid.AddImageText("CategoryImage", "ProjectName", "Project Name", "~/images/{0}.gif", "{0}", "90", TextAlign.Left, True)
        clsFineUI.Grid.AddColumn("PlannedStart", "Planned Start", "{0:dd/MM/yyyy}", "", "", False, "90", TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("PlannedEnd", "Planned End", "{0:dd/MM/yyyy}", "", "", False, "90", TextAlign.Left, False)
        ' PercentageImage picks the icon while PercentageProgress is shown as a whole number with
        ' a thousands separator, so 42.6 displays as 43; the expenditure column works the same way
        ' with BudgetImage.
        clsFineUI.Grid.AddTextImage("PercentageImage", "PercentageProgress", "% Progress", "~/images/{0}.gif", "{0:#,##0}", "90", TextAlign.Right, False)
        clsFineUI.Grid.AddTextImage("BudgetImage", "PercentageExpenditure", "% Expenditure", "~/images/{0}.gif", "{0:#,##0}", "90", TextAlign.Right, False)

        clsFineUI.Grid.AddEditCloneDelete()
        clsFineUI.Grid.AddLikeComment()
        ' A filter is added only when both arguments are non-empty (Len of Nothing is 0) and the
        ' field name passes IsColumnName; single quotes in the search text are doubled, so
        ' SearchField "ProjectName" with SearchFor "O'Neil" gives ProjectName like '%O''Neil%'.
        If Len(SearchField) > 0 AndAlso Len(SearchFor) > 0 AndAlso IsColumnName(SearchField) Then
            clsFineUI.Grid.Filter = SearchField & " like '%" & Replace(SearchFor, "'", "''") & "%'"
        End If
        ' Rows are sorted by workstream, then Wbs, then description whatever filter is applied.
        clsFineUI.Grid.OrderBy = "WorkstreamName,Wbs,Description"
        clsFineUI.Grid.BuildSelectCommand()
        clsFineUI.Grid.UseSQLCompact = True
        clsFineUI.Grid.Update(Nothing)

    End Sub

    ''' <summary>
    ''' Accepts a name only if every character is a letter, digit or underscore, so spaces, dots,
    ''' brackets, quotes and operators are refused; Char.IsLetterOrDigit also accepts non-ASCII
    ''' letters. An empty string returns True because the loop never runs, which is why the caller
    ''' checks Len first.
    ''' </summary>
    Private Shared Function IsColumnName(strName As String) As Boolean
        For Each c As Char In strName
            If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes project name, description, impact, planned dates, progress fraction and status for
    ''' each project of the given portfolio and workstream into the ProjectInformation sheet, sorted
    ''' by category then Wbs.
    ''' </summary>
    Public Shared Sub Report_ProjectsInformation(strPortfolio As String, strWorkStream As String)
        ' Cleared before any work so that a failure part-way leaves the parameter without the "1"
        ' set at the end.
        clsDL.SetParameter("ReportDone", "")
        Dim x As MyExcel
        x = New MyExcel
        Dim strProcessed As String = ""
        Dim strDontSend As String = ""

        ' The title feeds both the output file name and the page header passed to
        ' SetHeaderFooterOrientation; portfolio "P1" and workstream "W2" give the title "P1 - W2"
        ' and a file name built from "Project Information - P1 - W2".
        x.Title = strPortfolio & " - " & strWorkStream
        x.SourceTemplate = "~/Files/project_information.xlsx"
        x.TargetFile = "~/Files/" & Files.File_CleanName("Project Information - " & x.Title) & ".xlsx"
        x.OpenWorkBookFromTemplate()

        Dim row As DataRow, dt As DataTable
        With x
            .ActivateWorkSheet("ProjectInformation")
            ' Single quotes in both filter values are doubled before they are placed inside the
            ' quoted SQL literals.
            dt = SQLCompact.OpenDataTable("select projectname,description,plannedstart,plannedend,percentageprogress,progressstatus,percentageimage,impact,categoryname,categoryimage from projects where workstreamname = '" & Replace(strWorkStream, "'", "''") & "' and portfolioname = '" & Replace(strPortfolio, "'", "''") & "' order by categoryname,wbs;")
            ' Data starts at row 4, leaving rows 1 to 3 to the template.
            Dim intColumn As Integer, intRow As Integer = 4, dblPercentage As Double
            For Each row In dt.Rows
                intColumn = 0
                dblPercentage = 0
                Dim strProjectName = row("projectname").ToString.Trim
                Dim strDescription = row("description").ToString.Trim
                Dim strPlannedStart = clsDL.DateToDDMMYYYY(row("plannedstart").ToString.Trim)
                Dim strPlannedEnd = clsDL.DateToDDMMYYYY(row("plannedend").ToString.Trim)
                Dim strProgressStatus = row("progressstatus").ToString.Trim
                Dim strPercentageProgress = row("percentageprogress").ToString.Trim
                Dim strPercentageImage = row("percentageimage").ToString.Trim
                ' Val reads the leading number of the text, so "75" becomes 0.75, which the "0%"
                ' format on column F shows as 75%; empty, non-numeric, zero or negative progress
                ' stays 0.
                If Val(strPercentageProgress) > 0 Then
                    dblPercentage = Val(strPercentageProgress) / 100
                End If
                Dim strImpact = row("impact").ToString.Trim
                Dim strCategoryName = row("categoryname").ToString.Trim
                Dim strCategoryImage = row("categoryimage").ToString.Trim
                Select Case strCategoryImage.ToLower
                    Case "green"
                    Case "orange"
                    Case "gray"
                    Case "blue"
                End Select

                .SetCellValue(intRow, 1, strProjectName)
                .SetCellValue(intRow, 2, strDescription)
                .SetCellValue(intRow, 3, strImpact)
                .SetCellValue(intRow, 4, strPlannedStart)
                .SetCellValue(intRow, 5, strPlannedEnd)
                .SetCellValue(intRow, 6, CStr(dblPercentage), MyExcel.ValueTypes.RightAlignment, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                .SetCellValue(intRow, 7, strProgressStatus)
                ' Column letters D, E and F are the same cells as columns 4, 5 and 6 written
                ' above.
                .SetCellFormat("D" & intRow.ToString, "dd/mm/yyyy")
                .SetCellFormat("E" & intRow.ToString, "dd/mm/yyyy")
                .SetCellFormat("F" & intRow.ToString, "0%")

                ' Only the free-text columns 1, 2, 3 and 7 are wrapped and shrunk; the date and
                ' percentage cells keep one line.
                .SetCellWrapping(intRow, 1, True)
                .SetCellWrapping(intRow, 2, True)
                .SetCellWrapping(intRow, 3, True)
                .SetCellWrapping(intRow, 7, True)
                .SetCellShrinkToFit(intRow, 1, True)
                .SetCellShrinkToFit(intRow, 2, True)
                .SetCellShrinkToFit(intRow, 3, True)
                .SetCellShrinkToFit(intRow, 7, True)

                intRow += 1
            Next
            dt.Dispose()
            .DataBarColor = System.Drawing.Color.LightBlue
            ' intRow is one past the last written row after the loop, so three projects fill rows
            ' 4 to 6 and the bar range is F4:F7; with no projects it is F4:F4.
            .SetProgressDataBar("F4", "F" & intRow.ToString)

            ' Passed the last written row, the column count 7, start row 4 and column 1; with no
            ' projects the last row value is 3.
            .SetBorderAroundCells(intRow - 1, 7, 4, 1)
            .SetHeaderFooterOrientation(.Title, "Report.Show", SLPaperSizeValues.A4Paper, OrientationValues.Landscape)

            ' The workbook is saved and closed before SaveAsImage runs, and the PDFFileName it
            ' leaves on the object is what is stored under the "file" setting.
            .Save()
            .CloseWorkBook()

            .SaveAsImage(True)
            clsDL.SaveSetting("file", .PDFFileName)

        End With
        clsDL.SetParameter("ReportDone", "1")

    End Sub
    ''' <summary>
    ''' Same flow as the information report, but fills the ProjectValues sheet with sponsor, budget,
    ''' expenditure, shortfall and expenditure percentage over six columns.
    ''' </summary>
    Public Shared Sub Report_ProjectsValues(strPortfolio As String, strWorkStream As String)
        clsDL.SetParameter("ReportDone", "")
        Dim x As MyExcel
        x = New MyExcel
        Dim strProcessed As String = ""
        Dim strDontSend As String = ""

        x.Title = strPortfolio & " - " & strWorkStream
        x.SourceTemplate = "~/Files/project_values.xlsx"
        x.TargetFile = "~/Files/" & Files.File_CleanName("Project Values - " & x.Title) & ".xlsx"
        x.OpenWorkBookFromTemplate()

        Dim row As DataRow, dt As DataTable, dblPercentage As Double
        With x
            .ActivateWorkSheet("ProjectValues")
            ' Sorted by category then Wbs, and quotes in both filter values are doubled as in the
            ' other reports.
            dt = SQLCompact.OpenDataTable("select projectname,budget,expenditure,budgetimage,sponsor,percentageexpenditure,categoryname,categoryimage,shortfall from projects where workstreamname = '" & Replace(strWorkStream, "'", "''") & "' and portfolioname = '" & Replace(strPortfolio, "'", "''") & "' order by categoryname,wbs;")
            Dim intColumn As Integer, intRow As Integer = 4
            For Each row In dt.Rows
                intColumn = 0
                dblPercentage = 0
                Dim strProjectName = row("projectname").ToString.Trim
                Dim strBudget = row("budget").ToString.Trim
                Dim strExpenditure = row("expenditure").ToString.Trim
                Dim strBudgetImage = row("budgetimage").ToString.Trim
                Dim strSponsor = row("sponsor").ToString.Trim
                Dim strPercentageExpenditure = row("percentageexpenditure").ToString.Trim
                Dim strShortFall = row("shortfall").ToString.Trim
                ' An expenditure percentage of 40 becomes 0.4 and displays as 40% under the "0%"
                ' format set on column F; anything Val reads as zero or less stays 0.
                If Val(strPercentageExpenditure) > 0 Then
                    dblPercentage = Val(strPercentageExpenditure) / 100
                End If
                Dim strCategoryName = row("categoryname").ToString.Trim
                Dim strCategoryImage = row("categoryimage").ToString.Trim
                Select Case strCategoryImage.ToLower
                    Case "green"
                    Case "orange"
                    Case "gray"
                    Case "blue"
                    Case "red"
                End Select

                .SetCellValue(intRow, 1, strProjectName)
                .SetCellValue(intRow, 2, strSponsor)
                ' Amounts pass through clsDL.ProperAmount with False and are right-aligned;
                ' columns C to E are then given the "#,##0.00" number format.
                .SetCellValue(intRow, 3, clsDL.ProperAmount(strBudget, False), MyExcel.ValueTypes.RightAlignment, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                .SetCellValue(intRow, 4, clsDL.ProperAmount(strExpenditure, False), MyExcel.ValueTypes.RightAlignment, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                .SetCellValue(intRow, 5, clsDL.ProperAmount(strShortFall, False), MyExcel.ValueTypes.RightAlignment, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                .SetCellValue(intRow, 6, CStr(dblPercentage), MyExcel.ValueTypes.RightAlignment, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                .SetCellFormat("C" & intRow.ToString, "#,##0.00")
                .SetCellFormat("D" & intRow.ToString, "#,##0.00")
                .SetCellFormat("E" & intRow.ToString, "#,##0.00")
                .SetCellFormat("F" & intRow.ToString, "0%")
                ' Only the name and sponsor columns wrap and shrink; the numeric columns stay on
                ' one line.
                .SetCellWrapping(intRow, 1, True)
                .SetCellWrapping(intRow, 2, True)
                .SetCellShrinkToFit(intRow, 1, True)
                .SetCellShrinkToFit(intRow, 2, True)

                intRow += 1
            Next
            dt.Dispose()
            .DataBarColor = System.Drawing.Color.LightBlue
            ' The bar runs from F4 to one row past the last project, as in the information report.
            .SetProgressDataBar("F4", "F" & intRow.ToString)

            ' The border spans six columns here, matching the six values written per row.
            .SetBorderAroundCells(intRow - 1, 6, 4, 1)
            .SetHeaderFooterOrientation(.Title, "Report.Show", SLPaperSizeValues.A4Paper, OrientationValues.Landscape)

            .Save()
            .CloseWorkBook()

            .SaveAsImage(True)
            clsDL.SaveSetting("file", .PDFFileName)

        End With
        clsDL.SetParameter("ReportDone", "1")
    End Sub

    ''' <summary>
    ''' Writes per-project job counts into the Jobs sheet: name in column 1, then black, white,
    ''' coloured, indian, other, male, female, youth, pwd and total jobs in columns 2 to 11.
    ''' </summary>
    Public Shared Sub Report_ProjectsJobsSimple(strPortfolio As String, strWorkStream As String)
        clsDL.SetParameter("ReportDone", "")
        Dim x As MyExcel
        x = New MyExcel
        Dim strProcessed As String = ""
        Dim strDontSend As String = ""

        x.Title = strPortfolio & " - " & strWorkStream
        x.SourceTemplate = "~/Files/project_jobs_simple.xlsx"
        x.TargetFile = "~/Files/" & Files.File_CleanName("Project Jobs Simple - " & x.Title) & ".xlsx"
        x.OpenWorkBookFromTemplate()

        Dim row As DataRow, dt As DataTable
        With x
            .ActivateWorkSheet("Jobs")

            dt = SQLCompact.OpenDataTable("select projectname,black,white,coloured,jobs,indian,other,male,female,youth,pwd,categoryname,categoryimage from projects where workstreamname = '" & Replace(strWorkStream, "'", "''") & "' and portfolioname = '" & Replace(strPortfolio, "'", "''") & "' order by categoryname,wbs;")
            Dim intColumn As Integer, intRow As Integer = 4
            For Each row In dt.Rows
                intColumn = 0
                ' Indexes 1 to 11 match sheet columns 1 to 11 and index 0 is not used; jobs is
                ' stored last at index 11 even though the query selects it earlier.
                Dim arr(11) As String
                arr(1) = row("projectname").ToString.Trim
                ' Val turns an empty or null column into 0, so missing counts are written as "0"
                ' rather than left blank; the Double result is stored as text in the String array.
                arr(2) = Val(row("black").ToString.Trim)
                arr(3) = Val(row("white").ToString.Trim)
                arr(4) = Val(row("coloured").ToString.Trim)
                arr(5) = Val(row("indian").ToString.Trim)
                arr(6) = Val(row("other").ToString.Trim)
                arr(7) = Val(row("male").ToString.Trim)
                arr(8) = Val(row("female").ToString.Trim)
                arr(9) = Val(row("youth").ToString.Trim)
                arr(10) = Val(row("pwd").ToString.Trim)
                arr(11) = Val(row("jobs").ToString.Trim)

                Dim strCategoryImage = row("categoryimage").ToString.Trim
                Select Case strCategoryImage.ToLower
                    Case "green"
                    Case "orange"
                    Case "gray"
                    Case "blue"
                    Case "red"
                End Select

                .SetCellValue(intRow, 1, arr(1))
                ' Every count column is right-aligned and formatted "#,##0", so 1250 shows as
                ' 1,250.
                For intColumn = 2 To 11
                    .SetCellValue(intRow, intColumn, arr(intColumn), MyExcel.ValueTypes.RightAlignment, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                    .SetCellFormat(intRow, intColumn, "#,##0")
                Next
                ' Here the cell is addressed by letter and row, the same cell as column 1 of
                ' intRow.
                .SetCellWrapping("A" & intRow, True)
                .SetCellShrinkToFit("A" & intRow, True)

                intRow += 1
            Next
            dt.Dispose()
            ' This report has no data bar, only the border over eleven columns from row 4 to the
            ' last written row.
            .SetBorderAroundCells(intRow - 1, 11, 4, 1)
            .SetHeaderFooterOrientation(.Title, "Report.Show", SLPaperSizeValues.A4Paper, OrientationValues.Landscape)

            .Save()
            .CloseWorkBook()

            .SaveAsImage(True)
            clsDL.SaveSetting("file", .PDFFileName)

        End With
        clsDL.SetParameter("ReportDone", "1")
    End Sub

    ''' <summary>
    ''' Writes each project's planned dates, projected expenditure, actual and planned progress,
    ''' status, variance reasons and delay implications into the VarianceReport sheet, ordered by
    ''' Wbs only.
    ''' </summary>
    Public Shared Sub Report_ProjectsVarianceReport(strPortfolio As String, strWorkStream As String)

        clsDL.SetParameter("ReportDone", "")
        Dim x As MyExcel
        x = New MyExcel
        Dim strProcessed As String = ""
        Dim strDontSend As String = ""

        x.Title = strPortfolio & " - " & strWorkStream
        x.SourceTemplate = "~/Files/project_variance_report.xlsx"
        x.TargetFile = "~/Files/" & Files.File_CleanName("Project Variance Report - " & x.Title) & ".xlsx"
        x.OpenWorkBookFromTemplate()

        Dim row As DataRow, dt As DataTable
        With x
            .ActivateWorkSheet("VarianceReport")

            ' TotalColumns sizes the per-row array and the border width, and StartRow is both the
            ' first data row and the border's top row.
            .TotalColumns = 9
            .StartRow = 4
            dt = SQLCompact.OpenDataTable("select projectname,plannedstart,plannedend,projectedexpenditure,percentageprogress,plannedprogress,progressstatus,reasonsforvariance,implicationsofdelays,budgetimage,percentageimage from projects where workstreamname = '" & Replace(strWorkStream, "'", "''") & "' and portfolioname = '" & Replace(strPortfolio, "'", "''") & "' order by wbs;")
            Dim intColumn As Integer, intRow As Integer = .StartRow
            For Each row In dt.Rows
                intColumn = 0
                ' Sized from TotalColumns, giving indexes 0 to 9, of which 1 to 9 map to sheet
                ' columns.
                Dim arr(.TotalColumns) As String
                arr(1) = row("projectname").ToString.Trim
                arr(2) = clsDL.DateToDDMMYYYY(row("plannedstart").ToString.Trim)
                arr(3) = clsDL.DateToDDMMYYYY(row("plannedend").ToString.Trim)
                arr(4) = clsDL.ProperAmount(row("projectedexpenditure").ToString.Trim, False)
                ' Both progress values go through clsDL.Percent and are written as text, then
                ' columns 5 and 6 get the "0%" format.
                arr(5) = clsDL.Percent(row("percentageprogress").ToString.Trim).ToString
                arr(6) = clsDL.Percent(row("plannedprogress").ToString.Trim).ToString
                arr(7) = row("progressstatus").ToString.Trim
                arr(8) = row("reasonsforvariance").ToString.Trim
                arr(9) = row("implicationsofdelays").ToString.Trim

                .SetCellValue(intRow, 1, arr(1))
                ' The dates are written left-aligned and given the "dd/MM/yyyy" format below.
                .SetCellValue(intRow, 2, arr(2), MyExcel.ValueTypes.LeftAlignment)
                .SetCellValue(intRow, 3, arr(3), MyExcel.ValueTypes.LeftAlignment)
                .SetCellValue(intRow, 4, arr(4), MyExcel.ValueTypes.RightAlignment, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                .SetCellValue(intRow, 5, arr(5), MyExcel.ValueTypes.RightAlignment, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                .SetCellValue(intRow, 6, arr(6), MyExcel.ValueTypes.RightAlignment, VerticalAlignmentValues.Top, HorizontalAlignmentValues.Right)
                .SetCellValue(intRow, 7, arr(7))
                .SetCellValue(intRow, 8, arr(8))
                .SetCellValue(intRow, 9, arr(9))

                ' This overload takes row and column numbers rather than a cell address.
                .SetCellFormat(intRow, 2, "dd/MM/yyyy")
                .SetCellFormat(intRow, 3, "dd/MM/yyyy")
                .SetCellFormat(intRow, 4, "#,##0.00")
                .SetCellFormat(intRow, 5, "0%")
                .SetCellFormat(intRow, 6, "0%")
                .SetCellWrapping(intRow, 1, True)
                .SetCellShrinkToFit(intRow, 1, True)
                .SetCellShrinkToFit(intRow, 4, True)
                .SetCellWrapping(intRow, 7, True)
                .SetCellShrinkToFit(intRow, 7, True)
                .SetCellWrapping(intRow, 8, True)
                .SetCellShrinkToFit(intRow, 8, True)
                .SetCellWrapping(intRow, 9, True)
                .SetCellShrinkToFit(intRow, 9, True)

                intRow += 1
            Next
            dt.Dispose()
            ' TotalRows is one past the last written row, as intRow is after the loop.
            .TotalRows = intRow

            .DataBarColor = System.Drawing.Color.LightBlue
            ' Both bars cover rows 1 to TotalRows of columns E and F, so the three rows above
            ' StartRow fall inside the range.
            .SetProgressDataBar("E1", "E" & .TotalRows)
            .SetProgressDataBar("F1", "F" & .TotalRows)
            ' The border spans TotalColumns columns from StartRow to the last written row.
            .SetBorderAroundCells(intRow - 1, .TotalColumns, .StartRow, 1)
            .SetHeaderFooterOrientation(.Title, "Report.Show", SLPaperSizeValues.A4Paper, OrientationValues.Landscape)
            .Save()
            .CloseWorkBook()

            ' As in the other reports, SaveAsImage is called only after the workbook is saved and
            ' closed, and its PDF name is then stored.
            .SaveAsImage(True)
            clsDL.SaveSetting("file", .PDFFileName)

        End With
        clsDL.SetParameter("ReportDone", "1")
    End Sub


End Class
