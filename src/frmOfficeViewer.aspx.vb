' Builds a report on the first load of the page and shows it in an embedded viewer frame.
' Query-string values choose a scope and a report name, and the matching generator in clsProjects,
' clsWorkstream, clsChallenges or this page is called. After it returns, the viewer is pointed at
' whatever path the "file" setting then holds. With no report name, the page shows the file that
' the shared View method saved before it redirected here. The two dashboard methods put values
' into SQLCompact parameters, set up a MyDashboard grid and export it to Excel.
Imports System.Web
Imports Kimmo
Public Class frmOfficeViewer
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Work happens only on the initial request. Postbacks fall through the empty branch and leave
    ''' the page as it is.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strID As String = ""

        If IsPostBack Then
        Else
            Dim strReport As String
            Dim strFile As String
            Dim strParameter As String
            Dim strParameterType As String
            Dim strFilter As String
            Dim strWorkstream As String

            ' The query keys are r for the report name, p for the main parameter (a portfolio name
            ' when passed to the dashboards), pt for the parameter type, s for the scope and w for
            ' the workstream. Only p, pt and w are URL-decoded.
            strReport = Kimmo.WebSite.GetQueryValue("r")
            strParameter = Kimmo.WebSite.URLDecode(Kimmo.WebSite.GetQueryValue("p"))
            strParameterType = Kimmo.WebSite.URLDecode(Kimmo.WebSite.GetQueryValue("pt"))
            strFilter = Kimmo.WebSite.GetQueryValue("s")
            strWorkstream = Kimmo.WebSite.URLDecode(Kimmo.WebSite.GetQueryValue("w"))

            ' An empty report name sends control to the Else branch, which shows a file saved
            ' earlier through View.
            If Len(strReport) > 0 Then
                ' The scope is compared case-sensitively, while the report name is lowercased
                ' first. So "Portfolio" matches no scope, but "Dashboard" still matches
                ' "dashboard". An unmatched scope or report sets no viewer URL.
                Select Case strFilter
                    Case "portfolio"
                        ' The portfolio is stored here for every portfolio-scope report before the
                        ' report is chosen. Workstream-scope branches set no parameter at this
                        ' point.
                        SQLCompact.SetParameter("Portfolio", strParameter)
                        Select Case strReport.ToLower
                            Case "costs"

                            Case "progress"

                            Case "jobopportunities"

                            Case "costsbyworkstream"
                                ' Each generator is called before ReadSetting("file"). Swapping
                                ' the two lines would point the viewer at the path from the
                                ' previous report, or at none.
                                clsProjects.Report_CostsByWorkstream(strParameter)
                                viewer.IFrameUrl = Kimmo.clsDL.ReadSetting("file")
                            Case "progressbyworkstream"
                                clsProjects.Report_ProgressByWorkstream(strParameter)
                                viewer.IFrameUrl = Kimmo.clsDL.ReadSetting("file")
                            Case "budgetbysponsor"
                                clsProjects.Report_ProjectsBudgetBySponsor(strParameter)
                                viewer.IFrameUrl = Kimmo.clsDL.ReadSetting("file")
                            Case "budgetbyworkstream"
                                clsProjects.Report_ProjectsBudgetByWorkstream(strParameter)
                                viewer.IFrameUrl = Kimmo.clsDL.ReadSetting("file")
                            Case "projectsbycategory"
                                clsProjects.Report_ProjectsByCategory(strParameter)
                                viewer.IFrameUrl = Kimmo.clsDL.ReadSetting("file")
                            Case "projectsbyimplementationprogress"
                                clsProjects.Report_ProjectsByImplementationProgress(strParameter)
                                viewer.IFrameUrl = Kimmo.clsDL.ReadSetting("file")
                            Case "budgetbycategory"
                                clsProjects.Report_ProjectsBudgetByCategory(strParameter)
                                viewer.IFrameUrl = Kimmo.clsDL.ReadSetting("file")
                            Case "expenditureanalysis"

                            Case "trendanalysis"

                            ' The dashboard runs on this page rather than in clsProjects. The Fit
                            ' layout lets the frame fill the viewer.
                            Case "dashboard"
                                PortfolioDashboard(strParameter)
                                Viewer.IFrameUrl = Kimmo.clsDL.ReadSetting("file")
                                Viewer.Layout = FineUI.Layout.Fit
                        End Select
                    Case "workstream"
                        Select Case strReport.ToLower
                            Case "budgetbycategory"
                                ' The same report names as in the portfolio scope call
                                ' two-argument overloads here, so results are narrowed to the
                                ' workstream in w.
                                clsProjects.Report_ProjectsBudgetByCategory(strParameter, strWorkstream)
                                viewer.IFrameUrl = Kimmo.clsDL.ReadSetting("file")
                            Case "projectsbycategory"
                                clsProjects.Report_ProjectsByCategory(strParameter, strWorkstream)
                                viewer.IFrameUrl = Kimmo.clsDL.ReadSetting("file")
                            Case "projectsbyimplementationprogress"
                                clsProjects.Report_ProjectsByImplementationProgress(strParameter, strWorkstream)
                                viewer.IFrameUrl = Kimmo.clsDL.ReadSetting("file")
                            Case "summarydashboards"
                                clsProjects.Report_WorkstreamSummaryDashboard(strParameter, strWorkstream)
                                viewer.IFrameUrl = Kimmo.clsDL.ReadSetting("file")
                            Case "dashboard"
                                WorkstreamDashboard(strParameter, strWorkstream)
                                Viewer.IFrameUrl = Kimmo.clsDL.ReadSetting("file")
                                Viewer.Layout = FineUI.Layout.Fit
                            Case "presentations"

                            Case "expenditureanalysis"

                            Case "trendanalysis"

                            Case "executivesummary"
                                ' The executive summary is keyed by a workstream ID looked up from
                                ' the decoded description in w. The p value is not passed.
                                clsWorkstream.Report_ExecutiveSummary(clsWorkstream.IDByDescription(strWorkstream))
                                viewer.IFrameUrl = Kimmo.clsDL.ReadSetting("file")
                            Case "projectinformation"
                                clsProjects.Report_ProjectsInformation(strParameter, strWorkstream)
                                viewer.IFrameUrl = Kimmo.clsDL.ReadSetting("file")
                            Case "variancereport"
                                clsProjects.Report_ProjectsVarianceReport(strParameter, strWorkstream)
                                viewer.IFrameUrl = Kimmo.clsDL.ReadSetting("file")
                            Case "projectvalues"
                                clsProjects.Report_ProjectsValues(strParameter, strWorkstream)
                                viewer.IFrameUrl = Kimmo.clsDL.ReadSetting("file")
                            Case "projectjobs"
                                clsProjects.Report_ProjectsJobsSimple(strParameter, strWorkstream)
                                viewer.IFrameUrl = Kimmo.clsDL.ReadSetting("file")
                            Case "projectchallenges"
                                clsChallenges.Report_ProjectChallenges(strParameter, strWorkstream)
                                viewer.IFrameUrl = Kimmo.clsDL.ReadSetting("file")
                        End Select
                    Case "project"
                        Select Case strReport.ToLower
                            Case "presentation"
                                ' The project scope passes pt, not p.
                                clsProjects.Report_Presentation(strParameterType)
                                viewer.IFrameUrl = Kimmo.clsDL.ReadSetting("file")
                            Case "progresspermonth"

                        End Select
                End Select
            Else
                ' This path is saved by View before it redirects to this page.
                strFile = Kimmo.clsDL.ReadSetting("file")

                ' With no saved path, the user gets an alert and the viewer is left without a URL.
                If Len(strFile) = 0 Then
                    Kimmo.clsFineUI.MyAlert("File Error", "The file to view has not been specified!", "")
                    Exit Sub
                End If

                Viewer.IFrameUrl = strFile
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a project grid filtered to one portfolio and exports it with PrintToExcel. Page_Load
    ''' then shows the path found under the "file" setting.
    ''' </summary>
    Sub PortfolioDashboard(ByVal strPortfolio As String)
        ' These parameters are set before the grid is built and exported, so they are already in
        ' place when BuildSelectCommand and PrintToExcel run.
        SQLCompact.SetParameter("Portfolio", strPortfolio)
        SQLCompact.SetParameter("type", "portfolio")

        Dim d As New MyDashboard
        With d
            .Reset()
            ' The ID column is added with an empty header.
            .AddColumn("ID", "", "{0}", FineUI.TextAlign.Left)
            .TableName = "Projects"
            ' AddImageText takes the image field first and then the text field. AddTextImage below
            ' takes the same two kinds of field with the text after the image name in its
            ' arguments.
            .AddImageText("CategoryImage", "ProjectName", "Project Name", "{0}", FineUI.TextAlign.Left)
            ' The date format is fixed as day first. The number formats round, so for 1234.5,
            ' "#,##0" gives "1,235" and "#,##0.00" gives "1,234.50".
            .AddColumn("PlannedStart", "Planned Start", "{0:dd/MM/yyyy}", FineUI.TextAlign.Left)
            .AddColumn("PlannedEnd", "Planned End", "{0:dd/MM/yyyy}", FineUI.TextAlign.Left)
            .AddColumn("DaysAvailable", "Days Available", "{0:#,##0}", FineUI.TextAlign.Right)
            .AddColumn("BehindAhead", "Behind Ahead", "{0:#,##0}", FineUI.TextAlign.Right)
            .AddColumn("Budget", "Budget", "{0:#,##0.00}", FineUI.TextAlign.Right)
            .AddColumn("Expenditure", "Expenditure", "{0:#,##0.00}", FineUI.TextAlign.Right)
            .AddTextImage("BudgetImage", "PercentageExpenditure", "% Expenditure", "{0:#,##0}", FineUI.TextAlign.Right)
            .AddColumn("ExpectedProgress", "% Expected", "{0:#,##0}", FineUI.TextAlign.Right)
            .AddTextImage("PercentageImage", "PercentageProgress", "% Progress", "{0:#,##0}", FineUI.TextAlign.Right)
            .AddColumn("PlannedProgress", "% Planned", "{0:#,##0}", FineUI.TextAlign.Right)
            ' Single quotes in the name are doubled so the quoted literal stays closed. For
            ' example, O'Neil becomes portfolioname = 'O''Neil'.
            .Filter = "portfolioname = '" & Replace(strPortfolio, "'", "''") & "'"
            .OrderBy = "Wbs,Description"
            ' The select command is built only after TableName, the columns, Filter and OrderBy
            ' are set. The title is set afterwards, before the export.
            .BuildSelectCommand()
            .Title = "Portfolio Dashboard: " & strPortfolio
            .PrintToExcel()
        End With
    End Sub

    ''' <summary>
    ''' Same columns as the portfolio dashboard, but the rows are narrowed to one workstream, sorted
    ''' by workstream first, and the workstream is also stored as a SQLCompact parameter.
    ''' </summary>
    Sub WorkstreamDashboard(ByVal strPortfolio As String, ByVal strWorkstream As String)
        SQLCompact.SetParameter("Portfolio", strPortfolio)
        SQLCompact.SetParameter("type", "workstream")
        SQLCompact.SetParameter("Workstream", strWorkstream)

        Dim d As New MyDashboard
        With d
            .Reset()
            .AddColumn("ID", "", "{0}", FineUI.TextAlign.Left)
            .TableName = "Projects"
            .AddImageText("CategoryImage", "ProjectName", "Project Name", "{0}", FineUI.TextAlign.Left)
            .AddColumn("PlannedStart", "Planned Start", "{0:dd/MM/yyyy}", FineUI.TextAlign.Left)
            .AddColumn("PlannedEnd", "Planned End", "{0:dd/MM/yyyy}", FineUI.TextAlign.Left)
            .AddColumn("DaysAvailable", "Days Available", "{0:#,##0}", FineUI.TextAlign.Right)
            .AddColumn("BehindAhead", "Behind Ahead", "{0:#,##0}", FineUI.TextAlign.Right)
            .AddColumn("Budget", "Budget", "{0:#,##0.00}", FineUI.TextAlign.Right)
            .AddColumn("Expenditure", "Expenditure", "{0:#,##0.00}", FineUI.TextAlign.Right)
            .AddTextImage("BudgetImage", "PercentageExpenditure", "% Expenditure", "{0:#,##0}", FineUI.TextAlign.Right)
            .AddColumn("ExpectedProgress", "% Expected", "{0:#,##0}", FineUI.TextAlign.Right)
            .AddTextImage("PercentageImage", "PercentageProgress", "% Progress", "{0:#,##0}", FineUI.TextAlign.Right)
            .AddColumn("PlannedProgress", "% Planned", "{0:#,##0}", FineUI.TextAlign.Right)
            ' Both names are escaped the same way and combined with "and", so a row must match the
            ' portfolio and the workstream.
            .Filter = "portfolioname = '" & Replace(strPortfolio, "'", "''") & "' and WorkstreamName = '" & Replace(strWorkstream, "'", "''") & "'"
            .OrderBy = "WorkstreamName,Wbs,Description"
            .BuildSelectCommand()
            ' The title joins the two names with a backslash, for example "Workstream Dashboard:
            ' Alpha\Beta".
            .Title = "Workstream Dashboard: " & strPortfolio & "\" & strWorkstream
            .PrintToExcel()
        End With
    End Sub


    ''' <summary>
    ''' Entry point for showing an existing file. It stores the path under "file" and redirects here
    ''' with no query string, so Page_Load takes the branch that reads this setting back.
    ''' </summary>
    Public Shared Sub View(ByVal strFile As String)
        clsDL.SaveSetting("file", strFile)
        WebSite.GotoPage("frmOfficeViewer.aspx")
    End Sub
End Class
