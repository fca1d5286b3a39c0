' Builds a twelve-month Excel history report for one project with the MyExcel wrapper and stores
' the resulting PDF file name in the "file" setting. The report reads the project, writes a header
' row and one dated row per month, then fills each month from eight per-month strings on the
' project, each split on clsDL.VM. The ReportDone parameter is cleared on entry and set to "1"
' only as the last step, so it stays empty if anything throws. The same partial class also holds
' NodeCommand, which splits a tree node's command name, dash-separated argument and FM-separated
' node ID into portfolio, workstream, project and history values.
Imports System.Data.SqlServerCe
Imports System.Data.OleDb
Imports Kimmo
Imports FineUI
Imports DocumentFormat.OpenXml
Imports SpreadsheetLight
Partial Public Class clsProjects

    Public Shared Sub Report_ProjectsHistory(ByVal strID As String)
        Dim objExcel As MyExcel
        Dim I As Integer
        Dim sFileName As String
        Dim cProject As clsProjects
        Dim J As Integer
        Dim CurrentRow As Integer
        Dim CurrentMonth As Integer
        Dim sBudget As String
        Dim sAccumulatedExpenditure As String
        Dim sPercentageExpenditure As String
        Dim sActualExpenditure As String
        Dim sPlannedExpenditure As String
        Dim sActualProgress As String
        Dim sPlannedProgress As String
        Dim sExpectedProgress As String

        clsDL.SetParameter("ReportDone", "")

        cProject = New clsProjects
        objExcel = New MyExcel
        ' The project must be read first, because the reporting year, the names used in the file
        ' name and title, and all eight per-month strings come from it.
        cProject.Read(strID)

        Dim sReportingYear As String
        sReportingYear = cProject.ReportingYear

        ' The "~/" path is relative to the application root, and only the descriptive part goes
        ' through File_CleanName: workstream "North" and project "Roads" give "~/Files/" plus the
        ' cleaned "Project History - North - Roads" plus ".xlsx".
        sFileName = "~/Files/" & Files.File_CleanName("Project History - " & cProject.WorkstreamName & " - " & cProject.ProjectName) & ".xlsx"
        objExcel.CreateWorkBook(sFileName)
        objExcel.Title = cProject.WorkstreamName & " - " & cProject.ProjectName

        CurrentRow = 0
        CurrentMonth = 0
With objExcel
            ' The 13 and 9 match TotalRows and TotalColumns set below: one header row plus twelve
            ' month rows, across nine columns.
            .SetBorderAroundCells(13, 9, 1, 1)
            ' Column 1 holds dates, columns 2, 3, 5 and 6 hold amounts with two decimals, and
            ' columns 4, 7, 8 and 9 hold percentages; the header and the value row below follow
            ' this order.
            .SetColumnFormatAlignment(1, "mmm-yyyy", Spreadsheet.HorizontalAlignmentValues.Left)
            .SetColumnFormatAlignment("#,##0.00", Spreadsheet.HorizontalAlignmentValues.Right, 2, 3, 5, 6)
            .SetColumnFormatAlignment("0%", Spreadsheet.HorizontalAlignmentValues.Right, 4, 7, 8, 9)
            .AddRow(1, 1, MyExcel.ValueTypes.STRING, False, System.Drawing.Color.Green, Spreadsheet.HorizontalAlignmentValues.Left, "Period", "Total Budget", "Accumulated Expenditure", "% Expenditure", "Actual Expenditure", "Planned Expenditure", "Actual Progress", "Planned Progress", "Expected Progress")

            For CurrentRow = 2 To 13
                ' The middle part of the string is the row's month, padded to two digits: row 2
                ' gives "01/01/" plus the year and row 13 gives "01/12/" plus the year.
                .AddDate(CurrentRow, 1, "01/" & (CurrentRow - 1).ToString.PadLeft(2, "0"c) & "/" & sReportingYear)
            Next

            sBudget = cProject.PerMonthBudget
            sAccumulatedExpenditure = cProject.PerMonthAccumulatedExpenditure
            sPercentageExpenditure = cProject.PerMonthPercentageExpenditure
            sActualExpenditure = cProject.PerMonthActualExpenditure
            sPlannedExpenditure = cProject.PerMonthPlannedExpenditure
            sActualProgress = cProject.PerMonthActualProgress
            sPlannedProgress = cProject.PerMonthPlannedProgress
            sExpectedProgress = cProject.PerMonthExpectedProgress

            Dim MV_Budget() As String = Split(sBudget, clsDL.VM)
            Dim MV_AccumulatedExpenditure() As String = Split(sAccumulatedExpenditure, clsDL.VM)
            Dim MV_PercentageExpenditure() As String = Split(sPercentageExpenditure, clsDL.VM)
            Dim MV_ActualExpenditure() As String = Split(sActualExpenditure, clsDL.VM)
            Dim MV_PlannedExpenditure() As String = Split(sPlannedExpenditure, clsDL.VM)
            Dim MV_ActualProgress() As String = Split(sActualProgress, clsDL.VM)
            Dim MV_PlannedProgress() As String = Split(sPlannedProgress, clsDL.VM)
            Dim MV_ExpectedProgress() As String = Split(sExpectedProgress, clsDL.VM)

            ' The budget array alone sets the row count. Element 0, the balance, is not written;
            ' elements 1 to 12, January to December, go to rows 2 to 13.
            ' Every other array needs at least as many elements or indexing throws. An empty
            ' budget string splits to one element, so no data rows are written. More than 13
            ' elements would write below row 13, outside the data bars and TotalRows.
            J = UBound(MV_Budget) - 1
            I = 0
            CurrentRow = 2
            For I = 1 To J + 1
                ' Values start in column 2, beside the date. Percentages come in as whole numbers
                ' and are divided by 100 to suit the "0%" format, so 45 is stored as 0.45 and
                ' shown as 45%; amounts keep their scale.
                .AddRow(CurrentRow, 2, MyExcel.ValueTypes.DOUBLE, False, System.Drawing.Color.White, Spreadsheet.HorizontalAlignmentValues.Right, Val(clsDL.ProperAmount(MV_Budget(I), False)), Val(clsDL.ProperAmount(MV_AccumulatedExpenditure(I), False)), Val(clsDL.ProperAmount(MV_PercentageExpenditure(I), False) / 100), Val(clsDL.ProperAmount(MV_ActualExpenditure(I), False)), Val(clsDL.ProperAmount(MV_PlannedExpenditure(I), False)), Val(clsDL.ProperAmount(MV_ActualProgress(I), False) / 100), Val(clsDL.ProperAmount(MV_PlannedProgress(I), False) / 100), Val(clsDL.ProperAmount(MV_ExpectedProgress(I), False) / 100))
                CurrentRow = CurrentRow + 1
            Next

            If .IncludeDataBar Then
                .SetProgressDataBar("D2", "D13")
                .SetProgressDataBar("G2", "G13")
                .SetProgressDataBar("H2", "H13")
                .SetProgressDataBar("I2", "I13")
            End If

            If .IncludeHeader Then .SetHeaderFooterOrientation(.Title, "Report.Show", SLPaperSizeValues.A4Paper, Spreadsheet.OrientationValues.Landscape)
            .TotalRows = 13
            .TotalColumns = 9
            ' TotalRows and TotalColumns are assigned just before SetCellAutoFit reads
            ' TotalColumns.
            .SetCellAutoFit(.TotalColumns, 1)
            ' The workbook is saved and closed before SaveAsImage, and PDFFileName is stored in
            ' the "file" setting only after that call.
            .Save()
            .CloseWorkBook()
            .SaveAsImage(True)
            clsDL.SaveSetting("file", .PDFFileName)
        End With

        clsDL.SetParameter("ReportDone", "1")
    End Sub

    ''' <summary>
    ''' Read dereferences Node, so an instance made with the parameterless constructor throws there
    ''' until Node is assigned.
    ''' </summary>
    Public Class NodeCommand
        Property CommandName As String = ""
        Property CommandArguement As String = ""
        Property PortfolioID As String = ""
        Property PortfolioName As String = ""
        Property WorkstreamID As String = ""
        Property WorkstreamName As String = ""
        Property ProjectID As String = ""
        Property ProjectName As String = ""
        Property Node As TreeNode
        Property HistoryID As String = ""
        Property HistoryName As String = ""
        Property Command As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal sNode As TreeNode)
            Node = sNode
        End Sub

        Public Sub Read()
            Dim sArgument As String
            Dim S As String

            S = Node.NodeID
            ' Only the first "-" field of CommandName, lower-cased, selects the case, so
            ' "Project-anything" is handled as "project".
            Command = clsDL.MvField(Node.CommandName, 1, "-").ToLower
            sArgument = Node.CommandArgument
            CommandName = Node.CommandName
            CommandArguement = Node.CommandArgument

            ' Each level keeps the values of the levels above it and clears those below. Argument
            ' fields hold IDs in the order portfolio, workstream, project, history, while NodeID
            ' fields from 2 on hold the matching names; NodeID field 1 is not used. An
            ' unrecognised command leaves every ID and name property as it was.
            Select Case Command
                Case "portfolio"
                    ' At portfolio level the whole argument is the ID and is not split on "-".
                    PortfolioID = Node.CommandArgument
                    PortfolioName = clsDL.MvField(S, 2, clsDL.FM)
                    ProjectID = ""
                    ProjectName = ""
                    WorkstreamID = ""
                    WorkstreamName = ""
                    HistoryID = ""
                    HistoryName = ""
                Case "workstream"
                    ' The argument "3-7" gives portfolio ID 3 and workstream ID 7.
                    PortfolioID = clsDL.MvField(sArgument, 1, "-")
                    PortfolioName = clsDL.MvField(S, 2, clsDL.FM)
                    WorkstreamID = clsDL.MvField(sArgument, 2, "-")
                    WorkstreamName = clsDL.MvField(S, 3, clsDL.FM)
                    ProjectID = ""
                    ProjectName = ""
                    HistoryID = ""
                    HistoryName = ""
                Case "project"
                    PortfolioID = clsDL.MvField(sArgument, 1, "-")
                    PortfolioName = clsDL.MvField(S, 2, clsDL.FM)
                    WorkstreamID = clsDL.MvField(sArgument, 2, "-")
                    WorkstreamName = clsDL.MvField(S, 3, clsDL.FM)
                    ProjectID = clsDL.MvField(sArgument, 3, "-")
                    ProjectName = clsDL.MvField(S, 4, clsDL.FM)
                    HistoryID = ""
                    HistoryName = ""
                Case "history"
                    PortfolioID = clsDL.MvField(sArgument, 1, "-")
                    PortfolioName = clsDL.MvField(S, 2, clsDL.FM)
                    WorkstreamID = clsDL.MvField(sArgument, 2, "-")
                    WorkstreamName = clsDL.MvField(S, 3, clsDL.FM)
                    ProjectID = clsDL.MvField(sArgument, 3, "-")
                    ProjectName = clsDL.MvField(S, 4, clsDL.FM)
                    ' The history values use MvRest, starting at argument field 4 and NodeID field
                    ' 5, where every level above uses MvField.
                    HistoryID = clsDL.MvRest(sArgument, 4, "-")
                    HistoryName = clsDL.MvRest(S, 5, clsDL.FM)
            End Select
        End Sub

    End Class

End Class
