Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports FineUI
Imports Kimmo.SQLCompact
Imports Kimmo.clsDL
Imports RdlcGenClass
Imports System.Drawing

Partial Public Class frmToday
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Doubles single quotes so a name can sit inside a quoted SQL string literal: "St. John's"
    ''' becomes "St. John''s". Nothing becomes "". Only values that go inside quotes pass through
    ''' here; column names do not.
    ''' </summary>
    Private Shared Function SqlText(ByVal strValue As String) As String
        ' Each quote is doubled independently, so "a''b" comes back as "a''''b". Callers must pass
        ' the raw name, not one that has already been escaped.
        Return If(strValue, "").Replace("'", "''")
    End Function

    ''' <summary>
    ''' On the first request this handler fills the project tree, decides which portfolio to show
    ''' and draws the nine portfolio-level charts. Every chart method below shares ChartBuilder, so
    ''' these calls run one after another and never overlap.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The day of the month is appended without padding, so the 7th gives "day7.gif" and the
        ' 21st "day21.gif". This runs on every request because it comes before the postback check.
        tabPortfolio.IconUrl = "~/images/day" & Today.Day & ".gif"
        Dim dt As DataTable, dr As DataRow
        Dim MyProject As String
        Dim MyPortfolio As String
        ' Charts are built only on the first request. After that, tree clicks redraw them through
        ' treeProjects_NodeCommand.
        If IsPostBack Then Exit Sub

        ' A non-empty stored value skips the listing of all portfolios and loads only this one
        ' into the tree. Nothing here checks that a portfolio of that name still has rows.
        MyPortfolio = GetParameter("Portfolio")
        ' With no stored portfolio, every portfolio is added to the tree one by one.
        If Len(MyPortfolio) = 0 Then
            ' Clearing first leaves the tree holding only what the TreeLoad calls in the loop add.
            treeProjects.Nodes.Clear()
            MyProject = ""
            ' An empty result leaves the tree empty and MyPortfolio unset, and the Rows.Count
            ' check below then stores nothing.
            dt = Kimmo.SQLCompact.OpenDataTable("select Description from portfolio order by description;")
            For Each dr In dt.Rows
                MyProject = dr("Description").ToString
                ' Each portfolio gets its own TreeLoad call with the fourth argument False. The
                ' single-portfolio branch below passes True there, and the remaining arguments are
                ' the same in both branches.
                clsProjects.TreeLoad(MyProject, treeProjects, True, False, "", False, False)
            Next
            ' Rows are ordered by description, so this stores the alphabetically first portfolio
            ' as the Portfolio parameter.
            If dt.Rows.Count > 0 Then
                dr = dt.Rows(0)
                MyPortfolio = dr("Description").ToString
                ' Once stored, the value makes a later first request take the Else branch and load
                ' only this portfolio.
                Kimmo.SQLCompact.SetParameter("Portfolio", MyPortfolio)
            End If
        Else
            clsProjects.TreeLoad(MyPortfolio, treeProjects, True, True, "", False, False)
        End If
        ' When the portfolio table is empty and no parameter was stored, MyPortfolio is still ""
        ' here. The tab title then shows nothing, and every chart query below filters on
        ' portfolioname = ''.
        tabPortfolio.Title = MyPortfolio
        Me.Title = "Report.Show > Today > " & MyPortfolio

        ' Each panel title is set just before its chart is drawn. The titles hold fixed text, and
        ' the chart methods change only the image URL of the control they are given.
        pnlBudgetBySponsor.Title = "Budget By Sponsor"
        ' The budget and cost chart methods default bIsMillion to True, so on first load those
        ' charts are in millions. Chart_Jobs defaults it to False.
        Chart_BudgetBy(MyPortfolio, "sponsor", "Sponsor", BudgetBySponsor)

        pnlBudgetByWorkStream.Title = "Budget by Workstream"
        ' Grouping on workstreamname gives one bar per workstream, largest budget first. Projects
        ' with an empty workstream name drop out through the len() filter.
        Chart_BudgetBy(MyPortfolio, "workstreamname", "Workstream", BudgetByWorkStream)

        pnlBudgetByCategory.Title = "Budget By Category"
        ' Passing "categoryname" selects the ColorByDescription branch in Pie_BudgetBy, so each
        ' category slice takes its colour from clsProjectCategory.
        Pie_BudgetBy(MyPortfolio, "categoryname", "Category", BudgetByCategory)

        pnlImplementationProgress.Title = "Implementation Progress"
        ' "categoryaliasname" selects AliasNameColorByAliasName instead. The title
        ' "Implementation" makes the saved file "<portfolio> - Budget By Implementation".
        Pie_BudgetBy(MyPortfolio, "categoryaliasname", "Implementation", ImplementationProgress)

        pnlCosts.Title = "Costs"
        ' Costs, Jobs and Progress each run an aggregate without GROUP BY, so each draws from
        ' exactly one result row.
        Chart_Costs(MyPortfolio, Cost)
        pnlJobs.Title = "Job Opportunities"
        Chart_Jobs(MyPortfolio, Jobs)
        pnlProgress.Title = "Progress"
        Chart_Progress(MyPortfolio, Progress)

        pnlCostsPerWorkstream.Title = "Costs By Workstream"
        ' At portfolio level these two panels break costs and progress down by workstream. Tree
        ' clicks on a workstream node swap them for per-project charts.
        Chart_CostsByWorkstream(MyPortfolio, imgCostsPerWorkstream)
        pnlProgressPerWorkstream.Title = "Progress By Workstream"
        Chart_ProgressByWorkstream(MyPortfolio, imgProgressPerWorkstream)
    End Sub

    ''' <summary>
    ''' Pie of total budget per distinct value of strField for one portfolio. The overloads below do
    ''' the same for one workstream or one project.
    ''' </summary>
    Protected Sub Pie_BudgetBy(ByVal strPortfolio As String, ByVal strField As String, ByVal strTitle As String, ByVal imgControl As FineUI.Image, Optional ByVal bIsMillion As Boolean = True)
        Dim dt As DataTable, dr As DataRow
        Dim MyValue As String = ""
        ' MyCost is a String, so the scaled Double below is turned back into text before it
        ' reaches AddPiePoint.
        Dim MyCost As String = ""
        Dim MyColor As String = ""

        ' strField goes into the SQL unescaped, both in brackets and inside len(), so callers pass
        ' only fixed column names. len() > 0 drops rows where the field is empty or NULL, because
        ' a NULL length never compares greater than 0. Rows come largest budget first.
        dt = Kimmo.SQLCompact.OpenDataTable("select [" & strField & "], sum(budget) as budget from projects where len(" & strField & ") > 0 and portfolioname = '" & SqlText(strPortfolio) & "' group by [" & strField & "] order by budget desc;")

        ' ChartBuilder is one control shared by every chart on the page. Each chart therefore
        ' starts with Clear, and SavedTo must be read after Save and before the next chart is
        ' built.
        With ChartBuilder
            .Clear()
            ' These settings are applied after Clear, so Clear cannot undo them.
            .SetFont("Tahoma", 8)
            .Legend_Visible = False
            .YAxisTitle = "Budget"
            ' The axis title and the division by a million below both test bIsMillion, so the
            ' label and the values always agree.
            If bIsMillion = True Then .YAxisTitle = "Budget (000,000)"
            .Height = 300
            .Width = 300
            .Enable3D = True
            For Each dr In dt.Rows
                ' The select list names the column [strField], so the result column carries that
                ' name and this lookup finds it. Its text becomes the slice label.
                MyValue = dr(strField).ToString
                ' With bIsMillion False, the string from ProperAmount goes to the chart unchanged.
                ' With True it is first parsed by Val and scaled.
                MyCost = ProperAmount(dr("budget").ToString, False)
                ' Budgets are scaled to millions to match the axis title: 2,500,000 becomes 2.5.
                ' The result is stored back into a string.
                If bIsMillion = True Then MyCost = Val(MyCost) / 1000000
                Select Case strField
                    Case "categoryname"
                        ' Category and implementation slices take their colours from
                        ' clsProjectCategory. Any other field gives DarkBlue to every slice.
                        MyColor = clsProjectCategory.ColorByDescription(MyValue).Trim
                    Case "categoryaliasname"
                        MyColor = clsProjectCategory.AliasNameColorByAliasName(MyValue).Trim
                    Case Else
                        MyColor = "DarkBlue"
                End Select
                ' Only the first ';'-separated part of the colour value is passed to the chart.
                MyColor = MvField(MyColor, 1, ";")
                ' "Default" is also the series that Pie_ExplodePoint names below, so the two names
                ' must change together.
                .AddPiePoint(MyValue, MyCost, MyColor, True, "Default")
            Next

            ' Pie_Setup runs only after every point has been added, and before the first point is
            ' exploded.
            .Pie_Setup(DataVisualization.Charting.SeriesChartType.Pie, Kimmo.MyChart.PieLabelStyle.Outside, -1, 70, Kimmo.MyChart.PieDrawingStyle.SoftEdge, False)
            ' Rows are sorted by budget descending, so point 0, the slice pulled out of the pie,
            ' is always the largest one.
            .Pie_ExplodePoint(0, "Default")
            .PieLabelsInside = True
            .ShowToolTips = True
            ' N0 prints axis labels with group separators and no decimals, so a scale in millions
            ' shows whole-number ticks.
            .YAxisLabelFormat = "N0"
            .Visible = True
            .Plain = True
            ' The file name carries the portfolio and the chart title, so each chart on the page
            ' is saved under its own name.
            .Save(strPortfolio & " - Budget By " & strTitle)
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' Draws the same pie as the portfolio overload, with an extra workstream filter. The
    ''' workstream name also enters the saved file name, so this image is not saved under the
    ''' portfolio-level pie's name.
    ''' </summary>
    Protected Sub Pie_BudgetBy(ByVal strPortfolio As String, ByVal strWorkstream As String, ByVal strField As String, ByVal strTitle As String, ByVal imgControl As FineUI.Image, Optional ByVal bIsMillion As Boolean = True)
        Dim dt As DataTable, dr As DataRow
        Dim MyValue As String = ""
        Dim MyCost As String = ""
        Dim MyColor As String = ""

        ' For example, portfolio "North" with workstream "Roads" sums only rows that carry both
        ' names. The parentheses join plain ANDs, so they do not change which rows match.
        dt = Kimmo.SQLCompact.OpenDataTable("select [" & strField & "], sum(budget) as budget from projects where len(" & strField & ") > 0 and (portfolioname = '" & SqlText(strPortfolio) & "' and workstreamname = '" & SqlText(strWorkstream) & "') group by [" & strField & "] order by budget desc;")

        With ChartBuilder
            .Clear()
            .SetFont("Tahoma", 8)
            .Legend_Visible = False
            .YAxisTitle = "Budget"
            If bIsMillion = True Then .YAxisTitle = "Budget (000,000)"
            .Height = 300
            .Width = 300
            .Enable3D = True
            For Each dr In dt.Rows
                MyValue = dr(strField).ToString
                MyCost = ProperAmount(dr("budget").ToString, False)
                If bIsMillion = True Then MyCost = Val(MyCost) / 1000000
                Select Case strField
                    Case "categoryname"
                        MyColor = clsProjectCategory.ColorByDescription(MyValue).Trim
                    Case "categoryaliasname"
                        MyColor = clsProjectCategory.AliasNameColorByAliasName(MyValue).Trim
                    Case Else
                        MyColor = "DarkBlue"
                End Select
                MyColor = MvField(MyColor, 1, ";")
                .AddPiePoint(MyValue, MyCost, MyColor, True, "Default")
            Next

            .Pie_Setup(DataVisualization.Charting.SeriesChartType.Pie, Kimmo.MyChart.PieLabelStyle.Outside, -1, 70, Kimmo.MyChart.PieDrawingStyle.SoftEdge, False)
            .Pie_ExplodePoint(0, "Default")
            .PieLabelsInside = True
            .ShowToolTips = True
            .YAxisLabelFormat = "N0"
            .Visible = True
            .Plain = True
            ' With those names the file is saved as "North - Roads - Budget By Category".
            .Save(strPortfolio & " - " & strWorkstream & " - Budget By " & strTitle)
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' Adds a project filter as well. At this level the grouping splits one project's rows by
    ''' strField, so a project whose rows share one category yields a one-slice pie.
    ''' </summary>
    Protected Sub Pie_BudgetBy(ByVal strPortfolio As String, ByVal strWorkstream As String, ByVal strProject As String, ByVal strField As String, ByVal strTitle As String, ByVal imgControl As FineUI.Image, Optional ByVal bIsMillion As Boolean = True)
        Dim dt As DataTable, dr As DataRow
        Dim MyValue As String = ""
        Dim MyCost As String = ""
        Dim MyColor As String = ""

        dt = Kimmo.SQLCompact.OpenDataTable("select [" & strField & "], sum(budget) as budget from projects where len(" & strField & ") > 0 and (portfolioname = '" & SqlText(strPortfolio) & "' and workstreamname = '" & SqlText(strWorkstream) & "' and projectname = '" & SqlText(strProject) & "') group by [" & strField & "] order by budget desc;")

        With ChartBuilder
            .Clear()
            .SetFont("Tahoma", 8)
            .Legend_Visible = False
            .YAxisTitle = "Budget"
            If bIsMillion = True Then .YAxisTitle = "Budget (000,000)"
            .Height = 300
            .Width = 300
            .Enable3D = True
            For Each dr In dt.Rows
                MyValue = dr(strField).ToString
                MyCost = ProperAmount(dr("budget").ToString, False)
                If bIsMillion = True Then MyCost = Val(MyCost) / 1000000
                Select Case strField
                    Case "categoryname"
                        MyColor = clsProjectCategory.ColorByDescription(MyValue).Trim
                    Case "categoryaliasname"
                        MyColor = clsProjectCategory.AliasNameColorByAliasName(MyValue).Trim
                    Case Else
                        MyColor = "DarkBlue"
                End Select
                MyColor = MvField(MyColor, 1, ";")
                .AddPiePoint(MyValue, MyCost, MyColor, True, "Default")
            Next

            .Pie_Setup(DataVisualization.Charting.SeriesChartType.Pie, Kimmo.MyChart.PieLabelStyle.Outside, -1, 70, Kimmo.MyChart.PieDrawingStyle.SoftEdge, False)
            .Pie_ExplodePoint(0, "Default")
            .PieLabelsInside = True
            .ShowToolTips = True
            .YAxisLabelFormat = "N0"
            .Visible = True
            .Plain = True
            ' For example, project "Bridge" in "North" and "Roads" is saved as "North - Roads -
            ' Bridge - Budget By Implementation".
            .Save(strPortfolio & " - " & strWorkstream & " - " & strProject & " - Budget By " & strTitle)
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' Two bars, total budget and total expenditure, for the whole portfolio.
    ''' </summary>
    Protected Sub Chart_Costs(ByVal strPortfolio As String, ByVal imgControl As FineUI.Image, Optional ByVal bIsMillion As Boolean = True)
        Dim dt As DataTable, dr As DataRow
        Dim MyCostBudget As String = ""
        Dim MyCostExpenditure As String = ""

        ' An aggregate without GROUP BY always returns exactly one row, so the loop runs once.
        ' When no projects match, both sums are NULL, and with bIsMillion they chart as 0.
        dt = Kimmo.SQLCompact.OpenDataTable("select sum(budget) as budget, sum(expenditure) as expenditure from projects where portfolioname = '" & SqlText(strPortfolio) & "';")

        With ChartBuilder
            .Clear()
            .SetFont("Tahoma", 8)
            .YAxisTitle = "Costs"
            If bIsMillion = True Then .YAxisTitle = "Costs (000,000)"
            .Height = 300
            .Width = 300
            .BorderWidth = 0
            For Each dr In dt.Rows
                ' Budget is read raw and parsed only by Val, while expenditure passes through
                ' ProperAmount first. With bIsMillion False, the budget bar therefore gets the
                ' sum's plain ToString text.
                MyCostBudget = dr("budget").ToString
                MyCostExpenditure = ProperAmount(dr("expenditure").ToString, False)
                ' For example, a summed budget of 12,300,000 becomes 12.3 and an expenditure of
                ' 4,000,000 becomes 4, and both are stored back as strings.
                If bIsMillion = True Then MyCostBudget = Val(MyCostBudget) / 1000000
                If bIsMillion = True Then MyCostExpenditure = Val(MyCostExpenditure) / 1000000
                ' Both bars are points of the one series "Costs", told apart by the X labels
                ' Budget and Expenditure. Series_DifferentColors is applied to that series after
                ' the loop.
                .Series_AddXY("Costs", "Budget", MyCostBudget, "*", DataVisualization.Charting.SeriesChartType.Column, "Green", True, DataVisualization.Charting.MarkerStyle.None, False)
                .Series_AddXY("Costs", "Expenditure", MyCostExpenditure, "*", DataVisualization.Charting.SeriesChartType.Column, "Orange", True, DataVisualization.Charting.MarkerStyle.None, False)

            Next
            ' ChartType is set for the whole chart once the points exist.
            .ChartType = DataVisualization.Charting.SeriesChartType.Column
            .ShowToolTips = True
            .Series_DifferentColors("Costs")
            .YAxisLabelFormat = "N0"
            .Legend_Visible = False
            .XAxisTruncateLabels = True
            .Visible = True
            .Plain = True
            .Save(strPortfolio & " - Costs")
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' Adds a workstream filter, so the totals cover only projects with both names. The file name
    ''' gains the workstream.
    ''' </summary>
    Protected Sub Chart_Costs(ByVal strPortfolio As String, ByVal strWorkstream As String, ByVal imgControl As FineUI.Image, Optional ByVal bIsMillion As Boolean = True)
        Dim dt As DataTable, dr As DataRow
        Dim MyCostBudget As String = ""
        Dim MyCostExpenditure As String = ""

        ' When no row has both names, both sums are NULL, and under the default bIsMillion the
        ' bars show 0.
        dt = Kimmo.SQLCompact.OpenDataTable("select sum(budget) as budget, sum(expenditure) as expenditure from projects where portfolioname = '" & SqlText(strPortfolio) & "' and workstreamname = '" & SqlText(strWorkstream) & "';")

        With ChartBuilder
            .Clear()
            .SetFont("Tahoma", 8)
            .YAxisTitle = "Costs"
            If bIsMillion = True Then .YAxisTitle = "Costs (000,000)"
            .Height = 300
            .Width = 300
            .BorderWidth = 0
            For Each dr In dt.Rows
                MyCostBudget = dr("budget").ToString
                MyCostExpenditure = ProperAmount(dr("expenditure").ToString, False)
                If bIsMillion = True Then MyCostBudget = Val(MyCostBudget) / 1000000
                If bIsMillion = True Then MyCostExpenditure = Val(MyCostExpenditure) / 1000000
                .Series_AddXY("Costs", "Budget", MyCostBudget, "*", DataVisualization.Charting.SeriesChartType.Column, "Green", True, DataVisualization.Charting.MarkerStyle.None, False)
                .Series_AddXY("Costs", "Expenditure", MyCostExpenditure, "*", DataVisualization.Charting.SeriesChartType.Column, "Orange", True, DataVisualization.Charting.MarkerStyle.None, False)

            Next
            .ChartType = DataVisualization.Charting.SeriesChartType.Column
            .Series_DifferentColors("Costs")
            .ShowToolTips = True
            .YAxisLabelFormat = "N0"
            .Legend_Visible = False
            .XAxisTruncateLabels = True
            .Visible = True
            .Plain = True
            .Save(strPortfolio & " - " & strWorkstream & " - Costs")
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' Adds a project filter, so the sums cover the rows sharing all three names, normally a single
    ''' project.
    ''' </summary>
    Protected Sub Chart_Costs(ByVal strPortfolio As String, ByVal strWorkstream As String, ByVal strProject As String, ByVal imgControl As FineUI.Image, Optional ByVal bIsMillion As Boolean = True)
        Dim dt As DataTable, dr As DataRow
        Dim MyCostBudget As String = ""
        Dim MyCostExpenditure As String = ""

        dt = Kimmo.SQLCompact.OpenDataTable("select sum(budget) as budget, sum(expenditure) as expenditure from projects where portfolioname = '" & SqlText(strPortfolio) & "' and workstreamname = '" & SqlText(strWorkstream) & "' and projectname = '" & SqlText(strProject) & "';")

        With ChartBuilder
            .Clear()
            .SetFont("Tahoma", 8)
            .YAxisTitle = "Costs"
            If bIsMillion = True Then .YAxisTitle = "Costs (000,000)"
            .Height = 300
            .Width = 300
            .BorderWidth = 0
            For Each dr In dt.Rows
                MyCostBudget = dr("budget").ToString
                MyCostExpenditure = ProperAmount(dr("expenditure").ToString, False)
                If bIsMillion = True Then MyCostBudget = Val(MyCostBudget) / 1000000
                If bIsMillion = True Then MyCostExpenditure = Val(MyCostExpenditure) / 1000000
                .Series_AddXY("Costs", "Budget", MyCostBudget, "*", DataVisualization.Charting.SeriesChartType.Column, "Green", True, DataVisualization.Charting.MarkerStyle.None, False)
                .Series_AddXY("Costs", "Expenditure", MyCostExpenditure, "*", DataVisualization.Charting.SeriesChartType.Column, "Orange", True, DataVisualization.Charting.MarkerStyle.None, False)

            Next
            .ChartType = DataVisualization.Charting.SeriesChartType.Column
            .Series_DifferentColors("Costs")
            .ShowToolTips = True
            .YAxisLabelFormat = "N0"
            .Legend_Visible = False
            .XAxisTruncateLabels = True
            .Visible = True
            .Plain = True
            .Save(strPortfolio & " - " & strWorkstream & " - " & strProject & " - Costs")
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' Monthly budget and accumulated expenditure for one project, up to the month of its reporting
    ''' date.
    ''' </summary>
    Protected Sub Chart_CostsPerMonth(ByVal strPortfolio As String, ByVal strWorkstream As String, ByVal strProject As String, ByVal imgControl As FineUI.Image, Optional ByVal bIsMillion As Boolean = True)
        Dim dt As DataTable, dr As DataRow
        Dim MyValue As String = ""
        Dim MyReportingDate As String = ""
        Dim MyPerMonthBudget As String = ""
        Dim MyPerMonthAccumulatedExpenditure As String = ""
        ' Split replaces these arrays from scratch for each row, so one row's monthly values never
        ' carry into the next.
        Dim yValuesBudgetAll() As String, yValuesExpenditureAll() As String
        ' dtDate_I and dtDate2 hold DateIconv results as Integers, so the month filter below is a
        ' numeric comparison.
        Dim dtDate1 As String, dtDate_I As Integer, dtDate2 As Integer

        ' PerMonthBudget and PerMonthAccumulatedExpenditure each hold values split on VM, one per
        ' month. Every matching row adds its own months to the same two series.
        dt = Kimmo.SQLCompact.OpenDataTable("select ReportingDate,PerMonthBudget,PerMonthAccumulatedExpenditure from projects where portfolioname = '" & SqlText(strPortfolio) & "' and workstreamname = '" & SqlText(strWorkstream) & "' and projectname = '" & SqlText(strProject) & "';")

        With ChartBuilder
            .Clear()
            .SetFont("Tahoma", 8)
            .YAxisTitle = "Costs"
            If bIsMillion = True Then .YAxisTitle = "Costs (000,000)"
            .Height = 300
            .Width = 300
            .BorderWidth = 0
            For Each dr In dt.Rows
                MyReportingDate = dr("ReportingDate").ToString
                MyPerMonthBudget = dr("PerMonthBudget").ToString
                MyPerMonthAccumulatedExpenditure = dr("PerMonthAccumulatedExpenditure").ToString
                ' Takes field 1 of the reporting date split on a space, so a time of day added by
                ' ToString does not reach Year or DateIconv.
                MyReportingDate = Kimmo.clsDL.MvField(MyReportingDate, 1, " ").Trim
                ' An empty column still splits into one element. ReDim Preserve below then pads
                ' indexes 1 to 12 with Nothing.
                yValuesBudgetAll = Split(MyPerMonthBudget, VM)
                yValuesExpenditureAll = Split(MyPerMonthAccumulatedExpenditure, VM)

                ' Resizing to upper bound 12 gives indexes 0 to 12, so months 1 to 12 can be read
                ' even when fewer values were stored. Values beyond the thirteenth element are
                ' dropped. Element 0, the first split value, is never charted.
                ReDim Preserve yValuesBudgetAll(12)
                ReDim Preserve yValuesExpenditureAll(12)

                ' The year comes from the reporting date alone. Every month label and every
                ' first-of-month date in the loop uses this year.
                MyValue = Year(MyReportingDate)
                For I As Integer = 1 To 12
                    ' For example, I = 3 gives "01/03/" followed by the year taken from the
                    ' reporting date.
                    dtDate1 = "01/" & Kimmo.clsDL.StrFormat(I.ToString, "R02", "") & "/" & MyValue
                    dtDate_I = DateIconv(dtDate1, False)
                    ' dtDate2 depends only on MyReportingDate, so every pass of the month loop
                    ' compares against the same value.
                    dtDate2 = DateIconv(MyReportingDate, False)
                    ' A month is added only when its first day is on or before the reporting date,
                    ' so a reporting date in June charts January to June of that year. dtDate1 is
                    ' built day first, as "01/MM/yyyy", and both dates go through DateIconv before
                    ' the comparison.
                    If dtDate_I <= dtDate2 Then
                        ' Values are converted only for months that pass the date filter. Later
                        ' months stay as split strings and are never charted.
                        yValuesBudgetAll(I) = ProperAmount(yValuesBudgetAll(I), False)
                        yValuesExpenditureAll(I) = ProperAmount(yValuesExpenditureAll(I), False)
                        ' For example, if ProperAmount leaves "1500000", Val gives 1500000 and the
                        ' point becomes 1.5. The Double is stored back into the String array.
                        If bIsMillion = True Then yValuesBudgetAll(I) = Val(yValuesBudgetAll(I)) / 1000000
                        If bIsMillion = True Then yValuesExpenditureAll(I) = Val(yValuesExpenditureAll(I)) / 1000000
                        ' Both series get the same label for a month, such as "Mar-" plus the
                        ' year, so each month shows a budget and an expenditure column. MonthName
                        ' follows the current culture. Several matching rows each add their own
                        ' points, which repeats labels.
                        .Series_AddXY("Budget", Left(MonthName(I), 3) & "-" & MyValue, yValuesBudgetAll(I), "*", True)
                        .Series_AddXY("Expenditure", Left(MonthName(I), 3) & "-" & MyValue, yValuesExpenditureAll(I), "*", True)
                    End If
                Next
            Next
            ' Colours are set by series name after the loop, so "Budget" and "Expenditure" here
            ' must match the names used in Series_AddXY.
            .ChartType = DataVisualization.Charting.SeriesChartType.RangeColumn
            .Series_Color("Budget", System.Drawing.Color.Blue)
            .Series_Color("Expenditure", System.Drawing.Color.Aqua)
            .ShowToolTips = True
            .YAxisLabelFormat = "N0"
            .Legend_Visible = False
            .XAxisTruncateLabels = True
            .Visible = True
            .Plain = True
            .Save(strPortfolio & " - " & strWorkstream & " - " & strProject & " - Costs Per Month")
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' Monthly actual, planned and expected progress and percentage spent for one project, up to
    ''' the month of its reporting date.
    ''' </summary>
    Protected Sub Chart_ProgressPerMonth(ByVal strPortfolio As String, ByVal strWorkstream As String, ByVal strProject As String, ByVal imgControl As FineUI.Image)
        Dim dt As DataTable, dr As DataRow
        Dim MyValue As String = ""
        Dim MyReportingDate As String = ""
        Dim myPerMonthPercentageExpenditure As String = ""
        Dim myPerMonthPlannedProgress As String = ""
        Dim myPerMonthActualProgress As String = ""
        Dim myPerMonthExpectedProgress As String = ""
        ' There is one array per PerMonth column, and each is replaced by Split for every row.
        Dim yValuesPercentageExpenditureAll() As String, yValuesPlannedProgressAll() As String, yValuesActualProgressAll() As String, yValuesExpectedProgressAll() As String
        Dim dtDate1 As String, dtDate_I As Integer, dtDate2 As Integer
        Dim strMonth As String

        ' Each PerMonth column holds values split on VM, one per month. Every matching row adds
        ' its months to the same four series.
        dt = Kimmo.SQLCompact.OpenDataTable("select ReportingDate,PerMonthPercentageExpenditure,PerMonthPlannedProgress,PerMonthActualProgress,PerMonthExpectedProgress from projects where portfolioname = '" & SqlText(strPortfolio) & "' and workstreamname = '" & SqlText(strWorkstream) & "' and projectname = '" & SqlText(strProject) & "';")

        With ChartBuilder
            .Clear()
            .SetFont("Tahoma", 8)
            .Height = 300
            .Width = 300
            .BorderWidth = 0
            ' Unlike the other charts, this one shows its legend, docked at the bottom and aligned
            ' far. The legend is how the four series are told apart.
            .Legend_Location = DataVisualization.Charting.Docking.Bottom
            .Legend_Alignment = StringAlignment.Far
            For Each dr In dt.Rows
                MyReportingDate = dr("ReportingDate").ToString
                myPerMonthPercentageExpenditure = dr("PerMonthPercentageExpenditure").ToString
                myPerMonthPlannedProgress = dr("PerMonthPlannedProgress").ToString
                myPerMonthActualProgress = dr("PerMonthActualProgress").ToString
                myPerMonthExpectedProgress = dr("PerMonthExpectedProgress").ToString
                MyReportingDate = Kimmo.clsDL.MvField(MyReportingDate, 1, " ").Trim
                yValuesPercentageExpenditureAll = Split(myPerMonthPercentageExpenditure, VM)
                yValuesPlannedProgressAll = Split(myPerMonthPlannedProgress, VM)
                yValuesActualProgressAll = Split(myPerMonthActualProgress, VM)
                yValuesExpectedProgressAll = Split(myPerMonthExpectedProgress, VM)

                ReDim Preserve yValuesPercentageExpenditureAll(12)
                ReDim Preserve yValuesPlannedProgressAll(12)
                ReDim Preserve yValuesActualProgressAll(12)
                ReDim Preserve yValuesExpectedProgressAll(12)

                ' As in Chart_CostsPerMonth, every label and first-of-month date uses the year of
                ' the reporting date.
                MyValue = Year(MyReportingDate)
                For I As Integer = 1 To 12
                    ' strMonth is built once per month and shared by all four series, so their
                    ' columns line up under one label.
                    strMonth = Left(MonthName(I), 3) & "-" & MyValue
                    dtDate1 = "01/" & Kimmo.clsDL.StrFormat(I.ToString, "R02", "") & "/" & MyValue
                    dtDate_I = DateIconv(dtDate1, False)
                    dtDate2 = DateIconv(MyReportingDate, False)
                    ' Values are divided by 100 because the axis uses the P0 format, which
                    ' multiplies by 100 again: a stored 45 becomes 0.45 and is labelled "45 %".
                    ' This conversion runs for all twelve months, before the date filter below.
                    yValuesActualProgressAll(I) = Val(yValuesActualProgressAll(I)) / 100
                    yValuesPlannedProgressAll(I) = Val(yValuesPlannedProgressAll(I)) / 100
                    yValuesExpectedProgressAll(I) = Val(yValuesExpectedProgressAll(I)) / 100
                    yValuesPercentageExpenditureAll(I) = Val(yValuesPercentageExpenditureAll(I)) / 100
                    ' Only months whose first day is on or before the reporting date are charted.
                    ' The divided values for later months are dropped.
                    If dtDate_I <= dtDate2 Then
                        .Series_AddXY("% Progress", strMonth, yValuesActualProgressAll(I), "*", True)
                        .Series_AddXY("% Planned", strMonth, yValuesPlannedProgressAll(I), "*", True)
                        .Series_AddXY("% Expected", strMonth, yValuesExpectedProgressAll(I), "*", True)
                        .Series_AddXY("% Expenditure", strMonth, yValuesPercentageExpenditureAll(I), "*", True)
                    End If
                Next
            Next
            .ChartType = DataVisualization.Charting.SeriesChartType.RangeColumn
            ' The series names here must match those passed to Series_AddXY above, or the colour
            ' is not applied to the charted points.
            .Series_Color("% Progress", System.Drawing.Color.Blue)
            .Series_Color("% Planned", System.Drawing.Color.Aqua)
            .Series_Color("% Expected", System.Drawing.Color.Coral)
            .Series_Color("% Expenditure", System.Drawing.Color.Orange)
            .ShowToolTips = True
            .YAxisLabelFormat = "P0"
            .Legend_Visible = True
            .XAxisTruncateLabels = True
            .Visible = True
            .Plain = True
            .Save(strPortfolio & " - " & strWorkstream & " - " & strProject & " - Progress Per Month")
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' Average actual and planned progress over the portfolio's projects, shown as two bars.
    ''' </summary>
    Protected Sub Chart_Progress(ByVal strPortfolio As String, ByVal imgControl As FineUI.Image, Optional ByVal bIsMillion As Boolean = True)
        Dim dt As DataTable, dr As DataRow
        Dim MyProgressActual As String = ""
        Dim MyProgressPlanned As String = ""
        Dim sql As String

        ' AVG gives every project the same weight, whatever its budget.
        sql = "SELECT AVG(PercentageProgress) AS percentageprogress, AVG(PlannedProgress) AS plannedprogress FROM Projects where portfolioname = '" & SqlText(strPortfolio) & "';"
        ' Without GROUP BY the query returns one row even when no project matches, so the loop
        ' below runs once.
        dt = Kimmo.SQLCompact.OpenDataTable(sql)

        With ChartBuilder
            .Clear()
            .SetFont("Tahoma", 8)
            .YAxisTitle = "% Progress"
            .Height = 300
            .Width = 300
            .BorderWidth = 0
            For Each dr In dt.Rows
                ' Math.Round rounds halves to even by default, so 42.5 shows as 42 and 43.5 as 44.
                ' With no matching projects AVG yields NULL, ToString gives "" and Val turns it
                ' into 0.
                MyProgressActual = Math.Round(Val(dr("percentageprogress").ToString))
                MyProgressPlanned = Math.Round(Val(dr("plannedprogress").ToString))

                ' Both bars are points in the series "Progress", labelled Actual and Planned, and
                ' are coloured per point after the loop.
                .Series_AddXY("Progress", "Actual", MyProgressActual, "*", DataVisualization.Charting.SeriesChartType.Column, "Green", True, DataVisualization.Charting.MarkerStyle.None, False)
                .Series_AddXY("Progress", "Planned", MyProgressPlanned, "*", DataVisualization.Charting.SeriesChartType.Column, "Orange", True, DataVisualization.Charting.MarkerStyle.None, False)
            Next
            .ChartType = DataVisualization.Charting.SeriesChartType.Column
            .Series_DifferentColors("Progress")
            .ShowToolTips = True
            ' The averages were already rounded to whole numbers, and N0 shows them as they are.
            .YAxisLabelFormat = "N0"
            .Legend_Visible = False
            .XAxisTruncateLabels = True
            .Visible = True
            .Plain = True
            .Save(strPortfolio & " - Progress")
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' Two series, Actual and Planned, each get one point per workstream under the same label, so
    ''' each workstream shows a pair of bars. Series_Colourize runs after all points exist.
    ''' </summary>
    Protected Sub Chart_ProgressByWorkstream(ByVal strPortfolio As String, ByVal imgControl As FineUI.Image)
        Dim dt As DataTable, dr As DataRow
        Dim MyProgressActual As String = ""
        Dim MyProgressPlanned As String = ""
        Dim MyWorkstream As String = ""
        Dim MySQL As String

        ' Each workstream bar is the plain average of its projects. There is no length filter, so
        ' projects with an empty workstream name form a group of their own.
        MySQL = "SELECT workstreamname, AVG(PercentageProgress) AS percentageprogress, AVG(PlannedProgress) AS plannedprogress FROM Projects where portfolioname = '" & SqlText(strPortfolio) & "' group by workstreamname order by workstreamname;"
        dt = Kimmo.SQLCompact.OpenDataTable(MySQL)

        With ChartBuilder
            .Clear()
            .SetFont("Tahoma", 8)
            .YAxisTitle = "% Progress"
            .Height = 300
            .Width = 300
            .BorderWidth = 0
            For Each dr In dt.Rows
                ' A NULL workstream name also forms its own group and gets the label "", because
                ' DBNull.ToString returns "".
                MyWorkstream = dr("workstreamname").ToString
                ' For example, two projects at 40 and 45 average 42.5, which rounds to 42 under
                ' half-to-even.
                MyProgressActual = Math.Round(Val(dr("percentageprogress").ToString))
                MyProgressPlanned = Math.Round(Val(dr("plannedprogress").ToString))
                .Series_AddXY("Actual", MyWorkstream, MyProgressActual, "*", DataVisualization.Charting.SeriesChartType.Column, "Green", True, DataVisualization.Charting.MarkerStyle.None, False)
                .Series_AddXY("Planned", MyWorkstream, MyProgressPlanned, "*", DataVisualization.Charting.SeriesChartType.Column, "Orange", True, DataVisualization.Charting.MarkerStyle.None, False)
            Next
            .ChartType = DataVisualization.Charting.SeriesChartType.Column
            .Series_Colourize()
            .ShowToolTips = True
            .YAxisLabelFormat = "N0"
            .Legend_Visible = False
            .XAxisTruncateLabels = True
            .Visible = True
            .Plain = True
            .Save(strPortfolio & " - Progress By Workstream")
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' Draws the same pairs of bars as Chart_ProgressByWorkstream, but with one pair per project
    ''' row of a single workstream.
    ''' </summary>
    Protected Sub Chart_ProgressByProject(ByVal strPortfolio As String, ByVal strWorkstream As String, ByVal imgControl As FineUI.Image)
        Dim dt As DataTable, dr As DataRow
        Dim MyProgressActual As String = ""
        Dim MyProgressPlanned As String = ""
        Dim MyProject As String = ""
        Dim MySQL As String

        ' Each project row is charted as stored, in wbs order. Column lookup ignores case, so
        ' "percentageprogress" finds PercentageProgress.
        MySQL = "SELECT projectname, PercentageProgress, PlannedProgress FROM Projects where portfolioname = '" & SqlText(strPortfolio) & "' and workstreamname = '" & SqlText(strWorkstream) & "' order by wbs;"
        dt = Kimmo.SQLCompact.OpenDataTable(MySQL)

        With ChartBuilder
            .Clear()
            .SetFont("Tahoma", 8)
            .YAxisTitle = "% Progress"
            .Height = 300
            .Width = 300
            .BorderWidth = 0
            For Each dr In dt.Rows
                MyProject = dr("projectname").ToString
                ' Each value is one project's own figure, rounded. A NULL becomes 0 through Val.
                MyProgressActual = Math.Round(Val(dr("percentageprogress").ToString))
                MyProgressPlanned = Math.Round(Val(dr("plannedprogress").ToString))
                .Series_AddXY("Actual", MyProject, MyProgressActual, "*", DataVisualization.Charting.SeriesChartType.Column, "Green", True, DataVisualization.Charting.MarkerStyle.None, False)
                .Series_AddXY("Planned", MyProject, MyProgressPlanned, "*", DataVisualization.Charting.SeriesChartType.Column, "Orange", True, DataVisualization.Charting.MarkerStyle.None, False)
            Next
            .ChartType = DataVisualization.Charting.SeriesChartType.Column
            .Series_Colourize()
            .ShowToolTips = True
            .YAxisLabelFormat = "N0"
            .Legend_Visible = False
            .XAxisTruncateLabels = True
            .Visible = True
            .Plain = True
            .Save(strPortfolio & " - " & strWorkstream & " - Progress By Project")
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' Averages only projects with both the portfolio and the workstream name, and the file name
    ''' gains the workstream. It otherwise matches the portfolio overload.
    ''' </summary>
    Protected Sub Chart_Progress(ByVal strPortfolio As String, ByVal strWorkstream As String, ByVal imgControl As FineUI.Image, Optional ByVal bIsMillion As Boolean = True)
        Dim dt As DataTable, dr As DataRow
        Dim MyProgressActual As String = ""
        Dim MyProgressPlanned As String = ""
        Dim sql As String

        sql = "SELECT AVG(PercentageProgress) AS percentageprogress, AVG(PlannedProgress) AS plannedprogress FROM Projects where portfolioname = '" & SqlText(strPortfolio) & "' and workstreamname = '" & SqlText(strWorkstream) & "';"
        dt = Kimmo.SQLCompact.OpenDataTable(sql)

        With ChartBuilder
            .Clear()
            .SetFont("Tahoma", 8)
            .YAxisTitle = "% Progress"
            .Height = 300
            .Width = 300
            .BorderWidth = 0
            For Each dr In dt.Rows
                MyProgressActual = Math.Round(Val(dr("percentageprogress").ToString))
                MyProgressPlanned = Math.Round(Val(dr("plannedprogress").ToString))
                .Series_AddXY("Progress", "Actual", MyProgressActual, "*", DataVisualization.Charting.SeriesChartType.Column, "Green", True, DataVisualization.Charting.MarkerStyle.None, False)
                .Series_AddXY("Progress", "Planned", MyProgressPlanned, "*", DataVisualization.Charting.SeriesChartType.Column, "Orange", True, DataVisualization.Charting.MarkerStyle.None, False)
            Next
            .ChartType = DataVisualization.Charting.SeriesChartType.Column
            .Series_DifferentColors("Progress")
            .ShowToolTips = True
            .YAxisLabelFormat = "N0"
            .Legend_Visible = False
            .XAxisTruncateLabels = True
            .Visible = True
            .Plain = True
            .Save(strPortfolio & " - " & strWorkstream & " - Progress")
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' Averages the rows that match all three names. With a single matching row, the bars show that
    ''' project's rounded figures.
    ''' </summary>
    Protected Sub Chart_Progress(ByVal strPortfolio As String, ByVal strWorkstream As String, ByVal strProject As String, ByVal imgControl As FineUI.Image, Optional ByVal bIsMillion As Boolean = True)
        Dim dt As DataTable, dr As DataRow
        Dim MyProgressActual As String = ""
        Dim MyProgressPlanned As String = ""
        Dim sql As String

        sql = "SELECT AVG(PercentageProgress) AS percentageprogress, AVG(PlannedProgress) AS plannedprogress FROM Projects where portfolioname = '" & SqlText(strPortfolio) & "' and workstreamname = '" & SqlText(strWorkstream) & "' and projectname = '" & SqlText(strProject) & "';"
        dt = Kimmo.SQLCompact.OpenDataTable(sql)

        With ChartBuilder
            .Clear()
            .SetFont("Tahoma", 8)
            .YAxisTitle = "% Progress"
            .Height = 300
            .Width = 300
            .BorderWidth = 0
            For Each dr In dt.Rows
                MyProgressActual = Math.Round(Val(dr("percentageprogress").ToString))
                MyProgressPlanned = Math.Round(Val(dr("plannedprogress").ToString))
                .Series_AddXY("Progress", "Actual", MyProgressActual, "*", DataVisualization.Charting.SeriesChartType.Column, "Green", True, DataVisualization.Charting.MarkerStyle.None, False)
                .Series_AddXY("Progress", "Planned", MyProgressPlanned, "*", DataVisualization.Charting.SeriesChartType.Column, "Orange", True, DataVisualization.Charting.MarkerStyle.None, False)
            Next
            .ChartType = DataVisualization.Charting.SeriesChartType.Column
            .Series_DifferentColors("Progress")
            .ShowToolTips = True
            .YAxisLabelFormat = "N0"
            .Legend_Visible = False
            .XAxisTruncateLabels = True
            .Visible = True
            .Plain = True
            .Save(strPortfolio & " - " & strWorkstream & " - " & strProject & " - Progress")
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' Sums of the job and demographic columns across the portfolio, one bar per column.
    ''' </summary>
    Protected Sub Chart_Jobs(ByVal strPortfolio As String, ByVal imgControl As FineUI.Image, Optional ByVal bIsMillion As Boolean = False)
        Dim dt As DataTable, dr As DataRow
        Dim MyField As String = ""
        Dim MyFields() As String
        Dim MyValue As String = ""
        Dim sql As String
        Dim fld, mx As Integer
        fld = 0
        mx = 0
        Dim flds As String

        ' This order sets the order of the bars. Every name here must have a matching alias in the
        ' SELECT below, or the lookup in the loop fails.
        flds = "jobs,black,white,coloured,indian,other,male,female,youth,pwd"
        ' The aggregate always returns one row. When no project matches, each SUM is NULL and its
        ' bar becomes 0 through Val.
        sql = "SELECT SUM(Jobs) AS jobs, SUM(Black) AS black, SUM(White) AS white, SUM(Coloured) AS coloured, SUM(Indian) AS indian, SUM(Other) AS other, SUM(Male) AS male, SUM(Female) AS female, SUM(Youth) AS youth, SUM(PWD) AS pwd FROM Projects where portfolioname = '" & SqlText(strPortfolio) & "';"
        dt = Kimmo.SQLCompact.OpenDataTable(sql)

        With ChartBuilder
            .Clear()
            .SetFont("Tahoma", 8)
            .YAxisTitle = "Jobs"
            .Height = 300
            .Width = 300
            .BorderWidth = 0
            ' Splitting the ten names gives indexes 0 to 9, so mx is 9 and the inner loop adds ten
            ' bars in flds order.
            MyFields = Split(flds, ",")
            mx = UBound(MyFields)
            For Each dr In dt.Rows
                For fld = 0 To mx
                    MyField = MyFields(fld)
                    MyField = ProperCase(MyField, "\")
                    ' The field name is both the X-axis label and the column key. DataRow lookup
                    ' by name falls back to ignoring case, so the recased name still finds the
                    ' lowercase alias from the SELECT.
                    MyValue = Val(dr(MyField).ToString)
                    ' Every bar goes into the one series "Jobs" with "DarkBlue" passed in. The
                    ' colour calls after the loop act on that series once it is full.
                    .Series_AddXY("Jobs", MyField, MyValue, "*", DataVisualization.Charting.SeriesChartType.Column, "DarkBlue", True, DataVisualization.Charting.MarkerStyle.None, False)
                Next
            Next
            .ChartType = DataVisualization.Charting.SeriesChartType.Column
            .Series_DifferentColors()
            .ShowToolTips = True
            .YAxisLabelFormat = "N0"
            .Legend_Visible = False
            .Series_DifferentColors("Jobs")
            .XAxisTruncateLabels = True
            .Visible = True
            .Plain = True
            .Save(strPortfolio & " - Jobs")
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' Draws the same ten bars, summed only over projects with both names. The file name gains the
    ''' workstream.
    ''' </summary>
    Protected Sub Chart_Jobs(ByVal strPortfolio As String, ByVal strWorkstream As String, ByVal imgControl As FineUI.Image, Optional ByVal bIsMillion As Boolean = False)
        Dim dt As DataTable, dr As DataRow
        Dim MyField As String = ""
        Dim MyFields() As String
        Dim MyValue As String = ""
        Dim sql As String
        Dim fld, mx As Integer
        fld = 0
        mx = 0
        Dim flds As String

        flds = "jobs,black,white,coloured,indian,other,male,female,youth,pwd"
        sql = "SELECT SUM(Jobs) AS jobs, SUM(Black) AS black, SUM(White) AS white, SUM(Coloured) AS coloured, SUM(Indian) AS indian, SUM(Other) AS other, SUM(Male) AS male, SUM(Female) AS female, SUM(Youth) AS youth, SUM(PWD) AS pwd FROM Projects where portfolioname = '" & SqlText(strPortfolio) & "' and workstreamname = '" & SqlText(strWorkstream) & "';"
        dt = Kimmo.SQLCompact.OpenDataTable(sql)

        With ChartBuilder
            .Clear()
            .SetFont("Tahoma", 8)
            .YAxisTitle = "Jobs"
            .Height = 300
            .Width = 300
            .BorderWidth = 0
            MyFields = Split(flds, ",")
            mx = UBound(MyFields)
            For Each dr In dt.Rows
                For fld = 0 To mx
                    MyField = MyFields(fld)
                    MyField = ProperCase(MyField, "\")
                    MyValue = Val(dr(MyField).ToString)
                    .Series_AddXY("Jobs", MyField, MyValue, "*", DataVisualization.Charting.SeriesChartType.Column, "DarkBlue", True, DataVisualization.Charting.MarkerStyle.None, False)
                Next
            Next
            .ChartType = DataVisualization.Charting.SeriesChartType.Column
            .Series_DifferentColors()
            .ShowToolTips = True
            .YAxisLabelFormat = "N0"
            .Legend_Visible = False
            .Series_DifferentColors("Jobs")
            .XAxisTruncateLabels = True
            .Visible = True
            .Plain = True
            .Save(strPortfolio & " - " & strWorkstream & " - Jobs")
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' Draws the same ten bars, summed over the rows that match all three names.
    ''' </summary>
    Protected Sub Chart_Jobs(ByVal strPortfolio As String, ByVal strWorkstream As String, ByVal strProject As String, ByVal imgControl As FineUI.Image, Optional ByVal bIsMillion As Boolean = False)
        Dim dt As DataTable, dr As DataRow
        Dim MyField As String = ""
        Dim MyFields() As String
        Dim MyValue As String = ""
        Dim sql As String
        Dim fld, mx As Integer
        fld = 0
        mx = 0
        Dim flds As String

        flds = "jobs,black,white,coloured,indian,other,male,female,youth,pwd"
        sql = "SELECT SUM(Jobs) AS jobs, SUM(Black) AS black, SUM(White) AS white, SUM(Coloured) AS coloured, SUM(Indian) AS indian, SUM(Other) AS other, SUM(Male) AS male, SUM(Female) AS female, SUM(Youth) AS youth, SUM(PWD) AS pwd FROM Projects where portfolioname = '" & SqlText(strPortfolio) & "' and workstreamname = '" & SqlText(strWorkstream) & "' and projectname = '" & SqlText(strProject) & "';"
        dt = Kimmo.SQLCompact.OpenDataTable(sql)

        With ChartBuilder
            .Clear()
            .SetFont("Tahoma", 8)
            .YAxisTitle = "Jobs"
            .Height = 300
            .Width = 300
            .BorderWidth = 0
            MyFields = Split(flds, ",")
            mx = UBound(MyFields)
            For Each dr In dt.Rows
                For fld = 0 To mx
                    MyField = MyFields(fld)
                    MyField = ProperCase(MyField, "\")
                    MyValue = Val(dr(MyField).ToString)
                    .Series_AddXY("Jobs", MyField, MyValue, "*", DataVisualization.Charting.SeriesChartType.Column, "DarkBlue", True, DataVisualization.Charting.MarkerStyle.None, False)
                Next
            Next
            .ChartType = DataVisualization.Charting.SeriesChartType.Column
            .Series_DifferentColors()
            .ShowToolTips = True
            .YAxisLabelFormat = "N0"
            .Legend_Visible = False
            .Series_DifferentColors("Jobs")
            .XAxisTruncateLabels = True
            .Visible = True
            .Plain = True
            .Save(strPortfolio & " - " & strWorkstream & " - " & strProject & " - Jobs")
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' Column chart of total budget per distinct value of strField for one portfolio. strField is
    ''' placed into the SQL unescaped, so it must be a fixed column name.
    ''' </summary>
    Protected Sub Chart_BudgetBy(ByVal strPortfolio As String, ByVal strField As String, ByVal strTitle As String, ByVal imgControl As FineUI.Image, Optional ByVal bIsMillion As Boolean = True)
        Dim dt As DataTable, dr As DataRow
        Dim MyValue As String = ""
        Dim MyCost As String = ""
        Dim strSQL As String

        ' As in Pie_BudgetBy, len() > 0 leaves out rows whose strField is empty or NULL, and
        ' budget desc puts the largest group first.
        strSQL = "select [" & strField & "], sum(budget) as budget from projects where len(" & strField & ") > 0 and portfolioname = '" & SqlText(strPortfolio) & "' group by [" & strField & "] order by budget desc;"
        dt = Kimmo.SQLCompact.OpenDataTable(strSQL)

        With ChartBuilder
            .Clear()
            .SetFont("Tahoma", 8)
            .YAxisTitle = "Budget"
            If bIsMillion = True Then .YAxisTitle = "Budget (000,000)"
            .Height = 300
            .Width = 300
            .BorderWidth = 0
            For Each dr In dt.Rows
                ' The select names the column [strField], so this lookup finds it, and its value
                ' becomes the bar label.
                MyValue = dr(strField).ToString
                MyCost = ProperAmount(dr("budget").ToString, False)
                If bIsMillion = True Then MyCost = Val(MyCost) / 1000000
                ' Bars keep the query order, largest budget first.
                .Series_AddXY("Budget", MyValue, MyCost, "*", True)
            Next
            .ChartType = DataVisualization.Charting.SeriesChartType.Column
            .ShowToolTips = True
            .YAxisLabelFormat = "N0"
            .Legend_Visible = False
            ' Series_DifferentColors is applied to "Budget" once all bars exist.
            .Series_DifferentColors("Budget")
            .XAxisTruncateLabels = True
            .Visible = True
            .Plain = True
            .Save(strPortfolio & " - Budget By " & strTitle)
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' With strField "projectname", as the workstream branch of treeProjects_NodeCommand passes,
    ''' each bar is one project of the workstream.
    ''' </summary>
    Protected Sub Chart_BudgetBy(ByVal strPortfolio As String, ByVal strWorkstream As String, ByVal strField As String, ByVal strTitle As String, ByVal imgControl As FineUI.Image, Optional ByVal bIsMillion As Boolean = True)
        Dim dt As DataTable, dr As DataRow
        Dim MyValue As String = ""
        Dim MyCost As String = ""
        Dim strSQL As String

        ' For example, portfolio "North" and workstream "Roads" keep only rows with both names
        ' before grouping.
        strSQL = "select [" & strField & "], sum(budget) as budget from projects where len(" & strField & ") > 0 and (portfolioname = '" & SqlText(strPortfolio) & "' and workstreamname = '" & SqlText(strWorkstream) & "') group by [" & strField & "] order by budget desc;"
        dt = Kimmo.SQLCompact.OpenDataTable(strSQL)

        With ChartBuilder
            .Clear()
            .SetFont("Tahoma", 8)
            .YAxisTitle = "Budget"
            If bIsMillion = True Then .YAxisTitle = "Budget (000,000)"
            .Height = 300
            .Width = 300
            .BorderWidth = 0
            For Each dr In dt.Rows
                MyValue = dr(strField).ToString
                MyCost = ProperAmount(dr("budget").ToString, False)
                If bIsMillion = True Then MyCost = Val(MyCost) / 1000000
                .Series_AddXY("Budget", MyValue, MyCost, "*", True)
            Next
            .ChartType = DataVisualization.Charting.SeriesChartType.Column
            .ShowToolTips = True
            .YAxisLabelFormat = "N0"
            .Legend_Visible = False
            .Series_DifferentColors("Budget")
            .XAxisTruncateLabels = True
            .Visible = True
            .Plain = True
            .Save(strPortfolio & " - " & strWorkstream & " - Budget By " & strTitle)
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' Budget and expenditure side by side for each workstream, largest budget first.
    ''' </summary>
    Protected Sub Chart_CostsByWorkstream(ByVal strPortfolio As String, ByVal imgControl As FineUI.Image, Optional ByVal bIsMillion As Boolean = True)
        Dim dt As DataTable, dr As DataRow
        Dim MyValue As String = ""
        Dim MyCostBudget As String = ""
        Dim MyCostExpenditure As String = ""
        Dim strSQL As String

        ' Projects with an empty workstream name are left out here. These bars can therefore sum
        ' to less than the portfolio totals in the Costs chart.
        strSQL = "select workstreamname, sum(budget) as budget, sum(expenditure) as expenditure from projects where len(workstreamname) > 0 and (portfolioname = '" & SqlText(strPortfolio) & "') group by [workstreamname] order by budget desc;"
        dt = Kimmo.SQLCompact.OpenDataTable(strSQL)

        With ChartBuilder
            .Clear()
            .SetFont("Tahoma", 8)
            .YAxisTitle = "Costs"
            If bIsMillion = True Then .YAxisTitle = "Costs (000,000)"
            .Height = 300
            .Width = 300
            .BorderWidth = 0
            For Each dr In dt.Rows
                ' Each group key is a non-empty workstream name, so no bar here has an empty
                ' label.
                MyValue = dr("workstreamname").ToString
                MyCostBudget = ProperAmount(dr("budget").ToString, False)
                MyCostExpenditure = ProperAmount(dr("expenditure").ToString, False)
                If bIsMillion = True Then MyCostBudget = Val(MyCostBudget) / 1000000
                If bIsMillion = True Then MyCostExpenditure = Val(MyCostExpenditure) / 1000000
                ' The Budget and Expenditure series share each workstream label, so the pairs
                ' stand side by side in budget order. Series_Colourize colours them after the
                ' loop.
                .Series_AddXY("Budget", MyValue, MyCostBudget, "*", True)
                .Series_AddXY("Expenditure", MyValue, MyCostExpenditure, "*", True)
            Next
            .ChartType = DataVisualization.Charting.SeriesChartType.Column
            .ShowToolTips = True
            .YAxisLabelFormat = "N0"
            .Series_Colourize()
            .Legend_Visible = False
            .XAxisTruncateLabels = True
            .Visible = True
            .Plain = True
            .Save(strPortfolio & " - Costs By Workstream")
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' Used for workstream nodes, where the per-workstream costs panel shows one budget and
    ''' expenditure pair per project.
    ''' </summary>
    Protected Sub Chart_CostsByProject(ByVal strPortfolio As String, ByVal strworkstream As String, ByVal imgControl As FineUI.Image, Optional ByVal bIsMillion As Boolean = True)
        Dim dt As DataTable, dr As DataRow
        Dim MyValue As String = ""
        Dim MyCostBudget As String = ""
        Dim MyCostExpenditure As String = ""
        Dim strSQL As String
        ' Nothing is grouped. Each project row gives its own Budget and Expenditure pair, in wbs
        ' order, so two rows with the same project name show as two bars with the same label.
        strSQL = "select projectname, budget, expenditure from projects where workstreamname = '" & SqlText(strworkstream) & "' and (portfolioname = '" & SqlText(strPortfolio) & "') order by wbs;"
        dt = Kimmo.SQLCompact.OpenDataTable(strSQL)

        With ChartBuilder
            .Clear()
            .SetFont("Tahoma", 8)
            .YAxisTitle = "Costs"
            If bIsMillion = True Then .YAxisTitle = "Costs (000,000)"
            .Height = 300
            .Width = 300
            .BorderWidth = 0
            For Each dr In dt.Rows
                ' projectname has no length filter here, so a row with an empty name gives a pair
                ' with an empty label.
                MyValue = dr("projectname").ToString
                MyCostBudget = ProperAmount(dr("budget").ToString, False)
                MyCostExpenditure = ProperAmount(dr("expenditure").ToString, False)
                If bIsMillion = True Then MyCostBudget = Val(MyCostBudget) / 1000000
                If bIsMillion = True Then MyCostExpenditure = Val(MyCostExpenditure) / 1000000
                .Series_AddXY("Budget", MyValue, MyCostBudget, "*", True)
                .Series_AddXY("Expenditure", MyValue, MyCostExpenditure, "*", True)
            Next
            .ChartType = DataVisualization.Charting.SeriesChartType.Column
            .ShowToolTips = True
            .YAxisLabelFormat = "N0"
            .Series_Colourize()
            .Legend_Visible = False
            .XAxisTruncateLabels = True
            .Visible = True
            .Plain = True
            .Save(strPortfolio & " - " & strworkstream & " - Costs By Project")
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' Groups one project's rows by strField. Called with "sponsor", it gives one bar per sponsor
    ''' found on rows with that project name.
    ''' </summary>
    Protected Sub Chart_BudgetBy(ByVal strPortfolio As String, ByVal strWorkstream As String, ByVal strProject As String, ByVal strField As String, ByVal strTitle As String, ByVal imgControl As FineUI.Image, Optional ByVal bIsMillion As Boolean = True)
        Dim dt As DataTable, dr As DataRow
        Dim MyValue As String = ""
        Dim MyCost As String = ""
        Dim strSQL As String

        strSQL = "select [" & strField & "], sum(budget) as budget from projects where len(" & strField & ") > 0 and (portfolioname = '" & SqlText(strPortfolio) & "' and workstreamname = '" & SqlText(strWorkstream) & "' and projectname = '" & SqlText(strProject) & "') group by [" & strField & "] order by budget desc;"
        dt = Kimmo.SQLCompact.OpenDataTable(strSQL)

        With ChartBuilder
            .Clear()
            .SetFont("Tahoma", 8)
            .YAxisTitle = "Budget"
            If bIsMillion = True Then .YAxisTitle = "Budget (000,000)"
            .Height = 300
            .Width = 300
            .BorderWidth = 0
            For Each dr In dt.Rows
                MyValue = dr(strField).ToString
                MyCost = ProperAmount(dr("budget").ToString, False)
                If bIsMillion = True Then MyCost = Val(MyCost) / 1000000
                .Series_AddXY("Budget", MyValue, MyCost, "*", True)
            Next
            .ChartType = DataVisualization.Charting.SeriesChartType.Column
            .ShowToolTips = True
            .YAxisLabelFormat = "N0"
            .Legend_Visible = False
            .Series_DifferentColors("Budget")
            .XAxisTruncateLabels = True
            .Visible = True
            .Plain = True
            .Save(strPortfolio & " - " & strWorkstream & " - " & strProject & " - Budget By " & strTitle)
        End With

        imgControl.ImageUrl = ""
        imgControl.ImageUrl = ChartBuilder.SavedTo
    End Sub

    ''' <summary>
    ''' Blanks every chart image and the titles of the two per-workstream panels. It runs before
    ''' each tree command redraws the charts.
    ''' </summary>
    Public Sub ClearImages()
        ' Only two panel titles are blanked. The other panels keep their last title, and the
        ' branches of treeProjects_NodeCommand set every title whose text differs between levels.
        BudgetBySponsor.ImageUrl = ""
        BudgetByWorkStream.ImageUrl = ""
        BudgetByCategory.ImageUrl = ""
        ImplementationProgress.ImageUrl = ""
        Cost.ImageUrl = ""
        Jobs.ImageUrl = ""
        Progress.ImageUrl = ""
        pnlCostsPerWorkstream.Title = ""
        imgCostsPerWorkstream.ImageUrl = ""
        imgProgressPerWorkstream.ImageUrl = ""
        pnlProgressPerWorkstream.Title = ""
    End Sub

    ''' <summary>
    ''' Handles clicks on portfolio, workstream and project nodes. Lowercasing makes the match
    ''' ignore case. Any other command name only clears the images.
    ''' </summary>
    Public Sub treeProjects_NodeCommand(sender As Object, e As TreeCommandEventArgs) Handles treeProjects.NodeCommand
        Dim MyCommandName, MyNodeID, MyTitle As String, MyWorkstream As String, MyProject As String
        MyWorkstream = ""
        MyProject = ""
        MyCommandName = e.CommandName
        MyNodeID = e.NodeID
        ' MyTitle starts as the node text. The workstream and project branches overwrite it with
        ' field 2 of the node ID, so from then on it holds the portfolio name, not the text shown.
        MyTitle = e.Node.Text
        ' Every image is blanked first, so a panel that this level does not redraw never keeps a
        ' chart from the previous node. At project level the two per-workstream panels get no
        ' chart, which is why ClearImages also blanks their titles.
        ClearImages()

        Select Case MyCommandName.ToLower
            Case "portfolio"
                ' For a portfolio node the node text itself is the portfolio name used in every
                ' query.
                tabPortfolio.Title = MyTitle
                ' Uses the same title pattern Page_Load sets, here built from the clicked node.
                Me.Title = "Report.Show > Today > " & MyTitle
                ' Page_Load reads the Portfolio parameter on a first request, so the value stored
                ' here decides which portfolio a later fresh load shows.
                SetParameter("Portfolio", MyTitle)
                tabPortfolio.Title = MyTitle
                ' This branch draws the same nine charts with the same titles as Page_Load, using
                ' the node text as the portfolio.
                pnlBudgetBySponsor.Title = "Budget By Sponsor"
                Chart_BudgetBy(MyTitle, "sponsor", "Sponsor", BudgetBySponsor)
                pnlBudgetByWorkStream.Title = "Budget by Workstream"
                Chart_BudgetBy(MyTitle, "workstreamname", "Workstream", BudgetByWorkStream)
                pnlBudgetByCategory.Title = "Budget By Category"
                Pie_BudgetBy(MyTitle, "categoryname", "Category", BudgetByCategory)
                pnlImplementationProgress.Title = "Implementation Progress"
                Pie_BudgetBy(MyTitle, "categoryaliasname", "Implementation", ImplementationProgress)
                pnlCosts.Title = "Costs"
                Chart_Costs(MyTitle, Cost)
                pnlJobs.Title = "Job Opportunities"
                Chart_Jobs(MyTitle, Jobs)
                pnlProgress.Title = "Progress"
                Chart_Progress(MyTitle, Progress)
                pnlCostsPerWorkstream.Title = "Costs By Workstream"
                Chart_CostsByWorkstream(MyTitle, imgCostsPerWorkstream)
                pnlProgressPerWorkstream.Title = "Progress By Workstream"
                Chart_ProgressByWorkstream(MyTitle, imgProgressPerWorkstream)
            Case "workstream"
                ' For workstream and project nodes the names come from the node ID split on FM,
                ' not from the node text. Field 2 is the portfolio, field 3 the workstream and,
                ' for projects, field 4 the project.
                MyTitle = MvField(MyNodeID, 2, FM)
                ' Field 1 of the node ID is read in neither this branch nor the project branch.
                MyWorkstream = MvField(MyNodeID, 3, FM)
                tabPortfolio.Title = MyTitle & " > " & MyWorkstream
                Me.Title = "Report.Show > Today > " & MyTitle & " > " & MyWorkstream

                ' Within this page only the Portfolio parameter is read back, in Page_Load.
                SetParameter("Portfolio", MyTitle)
                SetParameter("Workstream", MyWorkstream)
                ' pnlBudgetBySponsor keeps the title it already had, since this branch does not
                ' set it.
                Chart_BudgetBy(MyTitle, MyWorkstream, "sponsor", "Sponsor", BudgetBySponsor)

                ' At workstream level this panel shows budget per project in the workstream
                ' instead of per workstream.
                pnlBudgetByWorkStream.Title = "Budget by Project"
                Chart_BudgetBy(MyTitle, MyWorkstream, "projectname", "Project", BudgetByWorkStream)
                ' The category and implementation pies narrow to the workstream through the
                ' overloads that take strWorkstream.
                Pie_BudgetBy(MyTitle, MyWorkstream, "categoryname", "Category", BudgetByCategory)
                Pie_BudgetBy(MyTitle, MyWorkstream, "categoryaliasname", "Implementation", ImplementationProgress)

                pnlCosts.Title = "Costs"
                ' The Costs panel is retitled "Costs" because a project click may have left it as
                ' "Progress Per Month".
                Chart_Costs(MyTitle, MyWorkstream, Cost)
                ' Progress here averages only the workstream's projects.
                Chart_Progress(MyTitle, MyWorkstream, Progress)
                Chart_Jobs(MyTitle, MyWorkstream, Jobs)

                pnlCostsPerWorkstream.Title = "Costs By Project"
                ' The per-workstream panels now show per-project charts for this workstream, under
                ' retitled panels.
                Chart_CostsByProject(MyTitle, MyWorkstream, imgCostsPerWorkstream)
                pnlProgressPerWorkstream.Title = "Progress By Project"
                Chart_ProgressByProject(MyTitle, MyWorkstream, imgProgressPerWorkstream)
            Case "project"
                ' Uses the same field positions as the workstream branch, with field 4 added for
                ' the project.
                MyTitle = MvField(MyNodeID, 2, FM)
                MyWorkstream = MvField(MyNodeID, 3, FM)
                MyProject = MvField(MyNodeID, 4, FM)
                tabPortfolio.Title = MyTitle & " > " & MyWorkstream & " > " & MyProject
                Me.Title = "Report.Show > Today > " & MyTitle & " > " & MyWorkstream & " > " & MyProject

                ' Only Portfolio and Workstream are stored as parameters; the project name is not.
                SetParameter("Portfolio", MyTitle)
                SetParameter("Workstream", MyWorkstream)
                ' Sponsor bars here cover only the rows of this one project.
                Chart_BudgetBy(MyTitle, MyWorkstream, MyProject, "sponsor", "Sponsor", BudgetBySponsor)
                ' change costs graph
                pnlBudgetByWorkStream.Title = "Costs Per Month"
                ' Costs per month goes into the BudgetByWorkStream image, so at project level that
                ' panel shows monthly budget and expenditure.
                Chart_CostsPerMonth(MyTitle, MyWorkstream, MyProject, BudgetByWorkStream)

                ' Both pies narrow to the project through the overloads that take all three names.
                Pie_BudgetBy(MyTitle, MyWorkstream, MyProject, "categoryname", "Category", BudgetByCategory)
                Pie_BudgetBy(MyTitle, MyWorkstream, MyProject, "categoryaliasname", "Implementation", ImplementationProgress)

                ' At project level two panels show different charts: the workstream budget image
                ' holds costs per month and the Costs image holds progress per month. Their titles
                ' are changed to match.
                pnlCosts.Title = "Progress Per Month"
                Chart_ProgressPerMonth(MyTitle, MyWorkstream, MyProject, Cost)
                ' Progress averages the rows that match the project's three names.
                Chart_Progress(MyTitle, MyWorkstream, MyProject, Progress)
                ' Jobs sums the same rows, so its bars are the project's own totals when one row
                ' matches.
                Chart_Jobs(MyTitle, MyWorkstream, MyProject, Jobs)
        End Select
    End Sub
End Class
