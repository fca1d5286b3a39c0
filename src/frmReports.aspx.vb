' Builds tabular reports for the page from database tables and shows them in ReportViewer1. On the
' first request the report tree is filled, then the query-string value report picks a private
' Report_ method by reflection and the value id is passed to it as an optional filter. Each
' Report_ method loads one table into the shared rptDS field, creates a fresh RdlcGenerator over
' its first table, and sets a header, optional grouping, columns, totals and styling. It then
' passes the mapped .rdlc path to GenerateRdl and calls ShowReport. An empty id lists every row,
' often grouped; a non-empty id keeps only rows whose key column equals it.
Imports FineUI
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Kimmo
Imports Microsoft.Reporting.WebForms
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports Microsoft.VisualBasic.DateAndTime

Partial Public Class frmReports
    Inherits System.Web.UI.Page
    Dim strReport As String = ""
    ''' <summary>
    ''' DataSet most recently loaded by a Report_ method; only Tables(0) is ever handed to the
    ''' generator, so any further tables it holds are ignored.
    ''' </summary>
    Dim rptDS As DataSet
    ''' <summary>
    ''' Generator for the current request, replaced by a new instance in each Report_ method and
    ''' then configured, generated and shown within that same method.
    ''' </summary>
    Dim RdlcGenerator As RdlcRptGen.RdlcGenClass
    ''' <summary>
    ''' Relative .rdlc path under the page's folder; each Report_ method sets it just before MapPath
    ''' turns it into the physical path given to GenerateRdl.
    ''' </summary>
    Dim rptName As String
    ''' <summary>
    ''' Inside each Report_ method the parameter of the same name hides this field, so those methods
    ''' read only the value Page_Load passes in.
    ''' </summary>
    Dim rptID As String
    Dim rptFld As String
    Dim Qry As String
    Dim PivotColumnNames As String = ""
    Dim pTot As Integer
    Dim pCnt As Integer
    Dim pArray As String()
    Dim dCnt As Integer
    Dim dTot As Integer
    Dim dStr As String

    ''' <summary>
    ''' Runs on every request; on the first request it fills the tree and, if the query string names
    ''' a known report, renders that report into the page.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The three content panels start hidden on every request, postbacks included; only a
        ' dispatched report below makes rptContent visible again.
        Me.rptContent.Hidden = True
        Me.chartContent.Hidden = True
        ReportViewer1.ShowPrintButton = True
        Me.grdPanel.Hidden = True
        ' A postback does nothing beyond the hiding above; the tree load and the report dispatch
        ' happen only when the page is first requested.
        If IsPostBack Then
        Else
            ' The portfolio comes from a stored parameter rather than the query string, and it is
            ' the first argument given to TreeLoad for treeReports.
            Dim prjPortfolio As String = SQLCompact.GetParameter("Portfolio")
            clsProjects.TreeLoad(prjPortfolio, treeReports, True, True, "", False, True)
            ' Gives the tree's nodes the link target rptFrame, the frame name that node links are
            ' opened in.
            treeReports.LinkTarget(treeReports.Nodes, "rptFrame")
            ' Looks up a private instance method named Report_ plus the report value, ignoring
            ' case, so report=gisicons finds Report_GISIcons. Only NonPublic instance members are
            ' searched, so public handlers are never reached this way, and Page_Load is excluded
            ' by its name.
            Dim rpt = GetType(frmReports).GetMethod("Report_" & WebSite.GetQueryValue("report"), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
            ' An unknown, empty or missing report name finds nothing, since no method is called
            ' just Report_, so the page then shows only the tree.
            If rpt IsNot Nothing Then
                ' The id value is the single argument; every Report_ method takes one String. If
                ' that method throws, Invoke wraps the error in a TargetInvocationException and
                ' the lines that reveal the report are not reached.
                rpt.Invoke(Me, {WebSite.GetQueryValue("id")})
                Me.rptContent.Hidden = False
                ' With the report rendered inside this page, the centre region is switched off its
                ' iframe and its URL is cleared, so the region shows the page's own content.
                regCenter.EnableIFrame = False
                regCenter.IFrameUrl = ""
            End If

        End If
    End Sub

#Region "Reports"

    ''' <summary>
    ''' Site visits report; a non-empty rptID is a visit title. It sets the flow every Report_
    ''' method repeats: load rows, create the generator, set the header and any grouping, add
    ''' columns, style, generate, show.
    ''' </summary>
    Private Sub Report_SiteVisits(rptID As String)
        ' VB's Len returns 0 for Nothing as well as for an empty string, so a missing id query
        ' value takes the unfiltered branch.
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "TheReporter > Reports > Site Visits"
            ' Unfiltered: every row of Site_Visits, sorted by Title so rows with the same title
            ' sit next to each other for the Title group set below.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Site_Visits] order by Title;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Site Visits Report")
            ' Grouping is declared only in this branch; the filtered branch already restricts
            ' Title to one value, so it sets no group.
            RdlcGenerator.GroupByField = "Title"
            RdlcGenerator.GroupByFieldCaption = "Title"
            RdlcGenerator.GroupByFieldAlign = "Left"
            ' Widths are strings carrying an inch unit, the same form the column widths below use.
            RdlcGenerator.GroupByFieldWidth = "2in"
        Else
            ' Example: id Kid's Corner gives a title ending Site Visits For Kid's Corner; the raw
            ' id is used for titles and header, the escaped form only inside the SQL.
            Me.Title = "TheReporter > Reports > Site Visits For " + rptID
            ' Replace doubles each single quote before the value goes between the quotes of the
            ' literal, so Kid's Corner becomes 'Kid''s Corner', which SQL reads back as the
            ' original text.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Site_Visits] where [Title] = '" & Replace(rptID, "'", "''") & "' order by Title;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Site Visits Report For " + rptID)
        End If
        ' Runs after both branches so the branch-specific page title is the one stored through
        ' clsDL under the key title.
        clsDL.SetParameter("title", Title)
        ' MapPath resolves this relative path against the page's folder; each request for this
        ' report gives GenerateRdl the same physical file path.
        rptName = "Reports\rptSiteVisits.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' Arguments, in order: column name in the loaded table, width, caption, alignment, format
        ' string and a flag; the flag is False for all eight columns of this report, and the
        ' columns appear in the order added.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("PortfolioName", ".9in", "Portfolio", "Left", "g", False)
        RdlcGenerator.AddReportColumns("WorkstreamName", ".9in", "Workstream", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ProjectName", ".9in", "Project", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ReportingDate", ".9in", "Reporting Date", "Left", "g", False)
        RdlcGenerator.AddReportColumns("DateVisited", ".9in", "Date Visited", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Title", ".9in", "Title", "Left", "g", False)
        RdlcGenerator.AddReportColumns("UndertakenBy", ".9in", "Undertaken By", "Left", "g", False)

        ' Styling repeated by each report in this page: font family, header size 12, body size 9,
        ' left-aligned header, printing on first and last pages, and fixed footer text.
        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "TheReporter"
        ' Every header, column and style setting is made before this call; GenerateRdl receives
        ' the physical path and ShowReport then renders into ReportViewer1.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        ' Each report in this page calls ShowReport with the same viewer and the same two False
        ' flags.
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Recommendations report; a non-empty rptID is matched against the Title column, and the flow
    ''' is the same as the site visits report.
    ''' </summary>
    Private Sub Report_Recommendations(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "TheReporter > Reports > Recommendations"
            ' Sorted by Title so each title's rows stay adjacent under the Title group declared
            ' next.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Recommendations] order by Title;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Recommendations Report")
            RdlcGenerator.GroupByField = "Title"
            RdlcGenerator.GroupByFieldCaption = "Title"
            RdlcGenerator.GroupByFieldAlign = "Left"
            RdlcGenerator.GroupByFieldWidth = "2in"
        Else
            Me.Title = "TheReporter > Reports > Recommendations For " + rptID
            ' Filtered on Title with quotes doubled; the ORDER BY is kept though every returned
            ' row has the requested title.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Recommendations] where [Title] = '" & Replace(rptID, "'", "''") & "' order by Title;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Recommendations Report For " + rptID)
        End If
        ' Stores the title through clsDL.SetParameter, the same call the site visits report uses.
        clsDL.SetParameter("title", Title)
        rptName = "Reports\rptRecommendations.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' Eight columns; after Title come RecommendedBy and then DateRecommended, all 0.9 inch
        ' wide and left aligned.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("PortfolioName", ".9in", "Portfolio", "Left", "g", False)
        RdlcGenerator.AddReportColumns("WorkstreamName", ".9in", "Workstream", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ProjectName", ".9in", "Project", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ReportingDate", ".9in", "Reporting Date", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Title", ".9in", "Title", "Left", "g", False)
        RdlcGenerator.AddReportColumns("RecommendedBy", ".9in", "Recommended By", "Left", "g", False)
        RdlcGenerator.AddReportColumns("DateRecommended", ".9in", "Date Recommended", "Left", "g", False)
        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "TheReporter"
        ' Writes to Reports\rptRecommendations.rdlc under the page's folder, a file used only by
        ' this report method.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Meetings held report; rows are keyed, grouped and filtered by MeetingName rather than Title.
    ''' </summary>
    Private Sub Report_MeetingsHeld(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "TheReporter > Reports > Meetings Held"
            ' Sorting by MeetingName keeps each meeting's rows together for the MeetingName group;
            ' the caption is the raw column name.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Meetings_Held] order by MeetingName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Meetings Held Report")
            RdlcGenerator.GroupByField = "MeetingName"
            RdlcGenerator.GroupByFieldCaption = "MeetingName"
            RdlcGenerator.GroupByFieldAlign = "Left"
            RdlcGenerator.GroupByFieldWidth = "2in"
        Else
            Me.Title = "TheReporter > Reports > Meetings Held For " + rptID
            ' Filter compares MeetingName with the escaped id, so id Board's Review becomes
            ' 'Board''s Review' in the SQL.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Meetings_Held] where [MeetingName] = '" & Replace(rptID, "'", "''") & "' order by MeetingName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Meetings Held Report For " + rptID)
        End If
        ' Title is stored through clsDL.SetParameter under the key title once the branch has set
        ' it.
        clsDL.SetParameter("title", Title)
        rptName = "Reports\rptMeetingsHeld.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' Nine columns, including the MeetingHeld flag and PostponedTo; unlike the two reports
        ' above, there is no PortfolioName column.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("WorkstreamName", ".9in", "Workstream", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ProjectName", ".9in", "Project", "Left", "g", False)
        RdlcGenerator.AddReportColumns("MeetingName", ".9in", "Meeting Name", "Left", "g", False)
        RdlcGenerator.AddReportColumns("MeetingDate", ".9in", "Meeting Date", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ReportingDate", ".9in", "Reporting Date", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Location", ".9in", "Location", "Left", "g", False)
        RdlcGenerator.AddReportColumns("MeetingHeld", ".9in", "Meeting Held", "Left", "g", False)
        RdlcGenerator.AddReportColumns("PostponedTo", ".9in", "Postponed To", "Left", "g", False)

        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "TheReporter"
        ' Generates Reports\rptMeetingsHeld.rdlc from the settings above, then shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Objectives report; rows are grouped and filtered by the Objective column and sorted by
    ''' Objective then Description.
    ''' </summary>
    Private Sub Report_Objectives(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "TheReporter > Reports > Objectives"
            ' The second sort key orders rows within each objective group by Description.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Objectives] order by Objective,Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Objectives Report")
            RdlcGenerator.GroupByField = "Objective"
            RdlcGenerator.GroupByFieldCaption = "Objective"
            RdlcGenerator.GroupByFieldAlign = "Left"
            RdlcGenerator.GroupByFieldWidth = "2in"
        Else
            Me.Title = "TheReporter > Reports > Objectives For " + rptID
            ' Filtered branch keeps the two-key sort, so matching rows still come out in
            ' Description order.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Objectives] where [Objective] = '" & Replace(rptID, "'", "''") & "' order by Objective,Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Objectives Report For " + rptID)
        End If
        ' Stores the page title through clsDL, after the branch-specific title is set.
        clsDL.SetParameter("title", Title)
        rptName = "Reports\rptObjectives.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' Seven columns including WBS, DueDate and Responsibility; every one is 0.9 inch wide with
        ' general format.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ProjectName", ".9in", "Project", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ReportingDate", ".9in", "Reporting Date", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Objective", ".9in", "Objective", "Left", "g", False)
        RdlcGenerator.AddReportColumns("WBS", ".9in", "WBS", "Left", "g", False)
        RdlcGenerator.AddReportColumns("DueDate", ".9in", "Due Date", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Responsibility", ".9in", "Responsibility", "Left", "g", False)
        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "TheReporter"
        ' Generates Reports\rptObjectives.rdlc and shows it in the viewer.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Jobs report over the Jobs table, grouped and filtered by ProjectName.
    ''' </summary>
    Private Sub Report_Jobs(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "TheReporter > Reports > Jobs"
            ' Sorted by ProjectName to line rows up with the ProjectName group.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Jobs] order by ProjectName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Jobs Report")
            RdlcGenerator.GroupByField = "ProjectName"
            RdlcGenerator.GroupByFieldCaption = "ProjectName"
            RdlcGenerator.GroupByFieldAlign = "Left"
            RdlcGenerator.GroupByFieldWidth = "2in"
        Else
            Me.Title = "TheReporter > Reports > Jobs For " + rptID
            ' Only rows for the requested project name are loaded; the id's quotes are doubled
            ' first.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Jobs] where [ProjectName] = '" & Replace(rptID, "'", "''") & "' order by ProjectName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Jobs Report For " + rptID)
        End If
        ' Page title saved through clsDL.SetParameter under key title.
        clsDL.SetParameter("title", Title)
        rptName = "Reports\rptJobs.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' Twenty-two half-inch columns: every ID column and each count (skill, population group,
        ' sex, youth, PWD, Jobs) is right aligned, while names and ReportingDate are left aligned.
        RdlcGenerator.AddReportColumns("ID", ".5in", "ID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("PortfolioID", ".5in", "PortfolioID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("PortfolioName", ".5in", "PortfolioName", "Left", "g", False)
        RdlcGenerator.AddReportColumns("WorkstreamID", ".5in", "WorkstreamID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("WorkstreamName", ".5in", "WorkstreamName", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ProjectID", ".5in", "ProjectID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("ProjectName", ".5in", "ProjectName", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ReportingDate", ".5in", "ReportingDate", "Left", "g", False)
        RdlcGenerator.AddReportColumns("StageName", ".5in", "StageName", "Left", "g", False)
        RdlcGenerator.AddReportColumns("StageID", ".5in", "StageID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("SemiSkilled", ".5in", "SemiSkilled", "Right", "g", False)
        RdlcGenerator.AddReportColumns("Unskilled", ".5in", "Unskilled", "Right", "g", False)
        RdlcGenerator.AddReportColumns("Black", ".5in", "Black", "Right", "g", False)
        RdlcGenerator.AddReportColumns("White", ".5in", "White", "Right", "g", False)
        RdlcGenerator.AddReportColumns("Coloured", ".5in", "Coloured", "Right", "g", False)
        RdlcGenerator.AddReportColumns("Indian", ".5in", "Indian", "Right", "g", False)
        RdlcGenerator.AddReportColumns("Other", ".5in", "Other", "Right", "g", False)
        RdlcGenerator.AddReportColumns("Male", ".5in", "Male", "Right", "g", False)
        RdlcGenerator.AddReportColumns("Female", ".5in", "Female", "Right", "g", False)
        RdlcGenerator.AddReportColumns("Youth", ".5in", "Youth", "Right", "g", False)
        RdlcGenerator.AddReportColumns("PWD", ".5in", "PWD", "Right", "g", False)
        RdlcGenerator.AddReportColumns("Jobs", ".5in", "Jobs", "Right", "g", False)

        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "TheReporter"
        ' Builds Reports\rptJobs.rdlc from the 22 columns above and shows it; no totals are
        ' registered for the counts.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' GIS pushpins report; rows are grouped by pText and the filter also matches pText.
    ''' </summary>
    Private Sub Report_GISPushpins(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "TheReporter > Reports > GIS Pushpins"
            ' Sorted by pText then LayerName, so within each pText group rows follow layer order.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [GIS_Pushpins] order by pText,LayerName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("GIS Pushpins Report")
            RdlcGenerator.GroupByField = "pText"
            RdlcGenerator.GroupByFieldCaption = "pText"
            RdlcGenerator.GroupByFieldAlign = "Left"
            RdlcGenerator.GroupByFieldWidth = "2in"
        Else
            Me.Title = "TheReporter > Reports > GIS Pushpins For " + rptID
            ' Filtered to one pText value with the same two-key sort.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [GIS_Pushpins] where [pText] = '" & Replace(rptID, "'", "''") & "' order by pText,LayerName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("GIS Pushpins Report For " + rptID)
        End If
        ' The page title is stored through clsDL.SetParameter.
        clsDL.SetParameter("title", Title)
        rptName = "Reports\rptGISPushpins.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' ID is narrower at 0.6 inch; the other ten columns are 0.9 inch.
        RdlcGenerator.AddReportColumns("ID", ".6in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("pText", ".9in", "Text", "Left", "g", False)
        RdlcGenerator.AddReportColumns("LayerName", ".9in", "Layer", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Lat", ".9in", "Latitude", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Lng", ".9in", "Longitude", "Left", "g", False)
        RdlcGenerator.AddReportColumns("TextOffset", ".9in", "Text Offset", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ToolTip", ".9in", "Tool Tip", "Left", "g", False)
        ' ZoomLevel is the only right-aligned column in this report; Lat and Lng stay left
        ' aligned.
        RdlcGenerator.AddReportColumns("ZoomLevel", ".9in", "Zoom Level", "Right", "g", False)
        RdlcGenerator.AddReportColumns("TypeName", ".9in", "Class", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Title", ".9in", "Title", "Left", "g", False)
        RdlcGenerator.AddReportColumns("LinkURL", ".9in", "Link URL", "Left", "g", False)

        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "TheReporter"
        ' Generates Reports\rptGISPushpins.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' GIS icons report; grouping and the filter use IconName, while rows are sorted by
    ''' IconURLFile.
    ''' </summary>
    Private Sub Report_GISIcons(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "TheReporter > Reports > GIS Icons"
            ' The sort key IconURLFile differs from the group key IconName, so row order follows
            ' the URL file column.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [GIS_Icons] order by IconURLFile;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("GIS Icons Report")
            RdlcGenerator.GroupByField = "IconName"
            RdlcGenerator.GroupByFieldCaption = "IconName"
            RdlcGenerator.GroupByFieldAlign = "Left"
            RdlcGenerator.GroupByFieldWidth = "2in"
        Else
            Me.Title = "TheReporter > Reports > GIS Icons For " + rptID
            ' Filtered on IconName, keeping the IconURLFile sort.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [GIS_Icons] where [IconName] = '" & Replace(rptID, "'", "''") & "' order by IconURLFile;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("GIS Icons Report For " + rptID)
        End If
        ' Page title stored through clsDL.
        clsDL.SetParameter("title", Title)
        rptName = "Reports\rptGISIcons.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' Four columns: ID, name, icon URL and URL file.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("IconName", ".9in", "Name", "Left", "g", False)
        RdlcGenerator.AddReportColumns("IconURL", ".9in", "Icon URL", "Left", "g", False)
        RdlcGenerator.AddReportColumns("IconURLFile", ".9in", "URL File", "Left", "g", False)

        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "TheReporter"
        ' Generates Reports\rptGISIcons.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' GIS items report; both branches key on ItemName, and only two columns are shown.
    ''' </summary>
    Private Sub Report_GISItems(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "TheReporter > Reports > GIS Items"
            ' Sorted by ItemName to match the ItemName grouping.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [GIS_Items] order by ItemName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("GIS Items Report")
            RdlcGenerator.GroupByField = "ItemName"
            RdlcGenerator.GroupByFieldCaption = "ItemName"
            RdlcGenerator.GroupByFieldAlign = "Left"
            RdlcGenerator.GroupByFieldWidth = "2in"
        Else
            Me.Title = "TheReporter > Reports > GIS Items For " + rptID
            ' Filtered to one ItemName with quotes doubled.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [GIS_Items] where [ItemName] = '" & Replace(rptID, "'", "''") & "' order by ItemName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("GIS Items Report For " + rptID)
        End If
        ' Stores the page title through clsDL.SetParameter.
        clsDL.SetParameter("title", Title)
        rptName = "Reports\rptGISItems.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' ID right aligned and ItemName left aligned, both half an inch wide.
        RdlcGenerator.AddReportColumns("ID", ".5in", "ID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("ItemName", ".5in", "ItemName", "Left", "g", False)

        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "TheReporter"
        ' Generates Reports\rptGISItems.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' GIS file types report, keyed on FileTypeName with the same two-column layout as the items
    ''' report.
    ''' </summary>
    Private Sub Report_GISFileTypes(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "TheReporter > Reports > GIS FileTypes"
            ' All rows sorted by FileTypeName, grouped on the same column.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [GIS_FileTypes] order by FileTypeName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("GIS FileTypes Report")
            RdlcGenerator.GroupByField = "FileTypeName"
            RdlcGenerator.GroupByFieldCaption = "FileTypeName"
            RdlcGenerator.GroupByFieldAlign = "Left"
            RdlcGenerator.GroupByFieldWidth = "2in"
        Else
            Me.Title = "TheReporter > Reports > GIS FileTypes For " + rptID
            ' Filtered on FileTypeName; the escaped id is the only value concatenated into the
            ' SQL.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [GIS_FileTypes] where [FileTypeName] = '" & Replace(rptID, "'", "''") & "' order by FileTypeName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("GIS FileTypes Report For " + rptID)
        End If
        ' Page title stored through clsDL.
        clsDL.SetParameter("title", Title)
        rptName = "Reports\rptGISFileTypes.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' ID right aligned, FileTypeName left aligned, half an inch each.
        RdlcGenerator.AddReportColumns("ID", ".5in", "ID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("FileTypeName", ".5in", "FileTypeName", "Left", "g", False)

        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "TheReporter"
        ' Generates Reports\rptGISFileTypes.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' GIS layers report; grouping, sorting and the filter all use Description.
    ''' </summary>
    Private Sub Report_GISLayers(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "TheReporter > Reports > GIS Layers"
            ' Sorted by Description to keep rows of one description together.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [GIS_Layers] order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("GIS Layers Report")
            RdlcGenerator.GroupByField = "Description"
            RdlcGenerator.GroupByFieldCaption = "Description"
            RdlcGenerator.GroupByFieldAlign = "Left"
            RdlcGenerator.GroupByFieldWidth = "2in"
        Else
            Me.Title = "TheReporter > Reports > GIS Layers For " + rptID
            ' Filtered on Description with quotes doubled.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [GIS_Layers] where [Description] = '" & Replace(rptID, "'", "''") & "' order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("GIS Layers Report For " + rptID)
        End If
        ' Stores the page title through clsDL.SetParameter.
        clsDL.SetParameter("title", Title)
        rptName = "Reports\rptGISLayers.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' Seven columns; zIndex is half an inch and right aligned, the rest 0.9 inch and left
        ' aligned.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Description", ".9in", "Description", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ProjectName", ".9in", "Project", "Left", "g", False)
        RdlcGenerator.AddReportColumns("PortfolioName", ".9in", "Portfolio", "Left", "g", False)
        RdlcGenerator.AddReportColumns("OfTypeName", ".9in", "Type", "Left", "g", False)
        RdlcGenerator.AddReportColumns("zIndex", ".5in", "zIndex", "Right", "g", False)
        RdlcGenerator.AddReportColumns("TitleColour", ".9in", "Title Colour", "Left", "g", False)

        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "TheReporter"
        ' Generates Reports\rptGISLayers.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Challenges report; grouped by and filtered on Title, but sorted by ReportDate then
    ''' Description.
    ''' </summary>
    Private Sub Report_Challenges(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "TheReporter > Reports > Challenges"
            ' The sort keys are ReportDate and Description, not the Title group key.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Challenges] order by ReportDate,Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Challenges Report")
            RdlcGenerator.GroupByField = "Title"
            RdlcGenerator.GroupByFieldCaption = "Title"
            RdlcGenerator.GroupByFieldAlign = "Left"
            RdlcGenerator.GroupByFieldWidth = "2in"
        Else
            Me.Title = "TheReporter > Reports > Challenges For " + rptID
            ' Filtered on Title; matching rows keep the ReportDate, Description order.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Challenges] where [Title] = '" & Replace(rptID, "'", "''") & "' order by ReportDate,Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Challenges Report For " + rptID)
        End If
        ' Stores the title with clsDL.SaveSetting; this and the later report methods in this
        ' region use SaveSetting, while the earlier ones use SetParameter.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptChallenges.rdlc"

        RdlcGenerator.FillColor = "AliceBlue"
        ' Nine columns; Title is narrowed to half an inch while the others are 0.9 inch.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ReportDate", ".9in", "Report Date", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ProjectName", ".9in", "Project", "Left", "g", False)
        RdlcGenerator.AddReportColumns("CategoryName", ".9in", "Category", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Title", ".5in", "Title", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ImpactName", ".9in", "Impact", "Left", "g", False)
        RdlcGenerator.AddReportColumns("DateRaised", ".9in", "Date Raised", "Left", "g", False)
        RdlcGenerator.AddReportColumns("TimeImplications", ".9in", "Time Implications", "Left", "g", False)
        RdlcGenerator.AddReportColumns("KeyChallenge", ".9in", "Key Challenge", "Left", "g", False)

        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "TheReporter"
        ' Generates Reports\rptChallenges.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Portfolio report; no grouping is set in either branch, and the filter matches Description.
    ''' </summary>
    Private Sub Report_Portfolio(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > Portfolio"
            ' All portfolios sorted by Description; the title prefix here differs from the reports
            ' above.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Portfolio] order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Portfolio Report")
        Else
            Me.Title = "Report.Show > Reports > Portfolio For " + rptID
            ' Filtered on Description after the id's quotes are doubled.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Portfolio] where [Description] = '" & Replace(rptID, "'", "''") & "' order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Portfolio Report For " + rptID)
        End If
        ' Page title stored through clsDL.SaveSetting under key title.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptPortfolio.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        ' dd/MM/yyyy shows a two-digit day, two-digit month and four-digit year separated by
        ' slashes.
        RdlcGenerator.AddReportColumns("ReportingDate", ".9in", "Reporting Date", "Left", "dd/MM/yyyy", False)
        RdlcGenerator.AddReportColumns("Description", "3in", "Description", "Left", "g", False)
        RdlcGenerator.AddReportColumns("PlannedStart", "1in", "Planned Start", "Left", "dd/MM/yyyy", False)
        RdlcGenerator.AddReportColumns("PlannedEnd", "1in", "Planned End", "Left", "dd/MM/yyyy", False)
        ' Format #,0;(#,0): positive 1234567 shows as 1,234,567 and negative -2500 as (2,500), the
        ' second section replacing the minus sign with parentheses.
        RdlcGenerator.AddReportColumns("Budget", "1in", "Budget", "Right", "#,0;(#,0)", False)
        RdlcGenerator.AddReportColumns("Expenditure", "1in", "Expenditure", "Right", "#,0;(#,0)", False)
        RdlcGenerator.AddReportColumns("PercentageExpenditure", "1in", "% Expenditure", "Right", "g", False)
        RdlcGenerator.AddReportColumns("ExpectedProgress", "1in", "Expected Progress", "Right", "g", False)
        RdlcGenerator.AddReportColumns("PlannedProgress", "1in", "Planned Progress", "Right", "g", False)
        RdlcGenerator.AddReportColumns("ActualProgress", "1in", "Actual Progress", "Right", "g", False)

        ' Budget and Expenditure are each registered once for the report total and once for the
        ' group total, with matching calls in the same order.
        RdlcGenerator.AddReportTotalFields("Budget")
        RdlcGenerator.AddGroupTotalFields("Budget")
        RdlcGenerator.AddReportTotalFields("Expenditure")
        RdlcGenerator.AddGroupTotalFields("Expenditure")
        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        ' Footer text for this group of reports differs from that of the earlier ones.
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptPortfolio.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Presentation report over Projects; the grouping column depends on whether a workstream id is
    ''' given.
    ''' </summary>
    Private Sub Report_Presentation(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > Presentation"
            ' Sort keys WorkstreamName, Wbs, CategoryName, ProjectName keep each workstream's rows
            ' together for the workstream group.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Projects] order by WorkstreamName,Wbs,CategoryName,ProjectName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Presentation Report")
            RdlcGenerator.GroupByField = "WorkstreamName"
            RdlcGenerator.GroupByFieldCaption = "Workstream"
            RdlcGenerator.GroupByFieldAlign = "Left"
            RdlcGenerator.GroupByFieldWidth = "2in"
            ' The workstream column is added only here; with a filter every row shares the chosen
            ' workstream, so it is left out there.
            RdlcGenerator.AddReportColumns("WorkstreamName", "2in", "Workstream", "Left", "g", False)
        Else
            Me.Title = "Report.Show > Reports > Presentation For " + rptID
            ' Filtered on WorkstreamName with quotes doubled, same four-key sort.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Projects] where [WorkstreamName] = '" & Replace(rptID, "'", "''") & "' order by WorkstreamName,Wbs,CategoryName,ProjectName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Presentation Report For " + rptID)
            ' With one workstream chosen the rows are grouped by CategoryName instead, and no
            ' group width is set in this branch.
            RdlcGenerator.GroupByField = "CategoryName"
            RdlcGenerator.GroupByFieldCaption = "Category"
            RdlcGenerator.GroupByFieldAlign = "Left"
        End If
        ' Page title saved with clsDL.SaveSetting.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptPresentation.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' CategoryName is added in both branches, so the filtered report shows it as a column as
        ' well as its group key.
        RdlcGenerator.AddReportColumns("CategoryName", "2in", "Category", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ID", ".5in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Wbs", ".5in", "Wbs", "Left", "g", False)
        ' Date columns use day/month/year format; the text columns Sponsor, ProjectName and
        ' Description get wider widths.
        RdlcGenerator.AddReportColumns("ReportingDate", ".9in", "Date", "Left", "dd/MM/yyyy", False)
        RdlcGenerator.AddReportColumns("Sponsor", "2in", "Sponsor", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ProjectName", "3in", "Project Name", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Description", "3in", "Description", "Left", "g", False)
        RdlcGenerator.AddReportColumns("LayerName", "3in", "LayerName", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Longitude", "1in", "Longitude", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Latitude", "1in", "Latitude", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Impact", ".9in", "Impact", "Left", "g", False)

        RdlcGenerator.AddReportColumns("PlannedStart", ".9in", "Start", "Left", "dd/MM/yyyy", False)
        RdlcGenerator.AddReportColumns("PlannedEnd", ".9in", "Finish", "Left", "dd/MM/yyyy", False)

        ' Budget and Expenditure use #,0;(#,0), so -1500 shows as (1,500).
        RdlcGenerator.AddReportColumns("Budget", "2in", "Budget", "Right", "#,0;(#,0)", False)
        RdlcGenerator.AddReportColumns("Expenditure", "2in", "Expenditure", "Right", "#,0;(#,0)", False)
        RdlcGenerator.AddReportColumns("PercentageProgress", ".9in", "% Progress", "Right", "g", False)

        RdlcGenerator.AddReportColumns("ProgressStatus", "3in", "Progress Status", "Left", "g", False)

        ' The ten count columns from Black to Jobs use the same thousands format, each five inches
        ' wide.
        RdlcGenerator.AddReportColumns("Black", "5in", "Black", "Right", "#,0;(#,0)", False)
        RdlcGenerator.AddReportColumns("White", "5in", "White", "Right", "#,0;(#,0)", False)
        RdlcGenerator.AddReportColumns("Coloured", "5in", "Coloured", "Right", "#,0;(#,0)", False)
        RdlcGenerator.AddReportColumns("Indian", "5in", "Indian", "Right", "#,0;(#,0)", False)
        RdlcGenerator.AddReportColumns("Other", "5in", "Other", "Right", "#,0;(#,0)", False)

        RdlcGenerator.AddReportColumns("Male", "5in", "Male", "Right", "#,0;(#,0)", False)
        RdlcGenerator.AddReportColumns("Female", "5in", "Female", "Right", "#,0;(#,0)", False)
        RdlcGenerator.AddReportColumns("Youth", "5in", "Youth", "Right", "#,0;(#,0)", False)
        RdlcGenerator.AddReportColumns("PWD", "5in", "PWD", "Right", "#,0;(#,0)", False)
        RdlcGenerator.AddReportColumns("Jobs", "5in", "Jobs", "Right", "#,0;(#,0)", False)

        RdlcGenerator.AddReportColumns("KeyChallenges", "3in", "Key Challenges", "Left", "g", False)
        RdlcGenerator.AddReportColumns("UnblockingMeasures", "3in", "Unblocking Measures", "Left", "g", False)

        ' Every total field is registered twice, once for the report total and once for the group
        ' total: Budget, Expenditure and the ten counts.
        RdlcGenerator.AddReportTotalFields("Budget")
        RdlcGenerator.AddGroupTotalFields("Budget")
        RdlcGenerator.AddReportTotalFields("Expenditure")
        RdlcGenerator.AddGroupTotalFields("Expenditure")

        RdlcGenerator.AddReportTotalFields("Black")
        RdlcGenerator.AddGroupTotalFields("Black")
        RdlcGenerator.AddReportTotalFields("White")
        RdlcGenerator.AddGroupTotalFields("White")
        RdlcGenerator.AddReportTotalFields("Coloured")
        RdlcGenerator.AddGroupTotalFields("Coloured")
        RdlcGenerator.AddReportTotalFields("Indian")
        RdlcGenerator.AddGroupTotalFields("Indian")
        RdlcGenerator.AddReportTotalFields("Other")
        RdlcGenerator.AddGroupTotalFields("Other")

        RdlcGenerator.AddReportTotalFields("Male")
        RdlcGenerator.AddGroupTotalFields("Male")
        RdlcGenerator.AddReportTotalFields("Female")
        RdlcGenerator.AddGroupTotalFields("Female")
        RdlcGenerator.AddReportTotalFields("Youth")
        RdlcGenerator.AddGroupTotalFields("Youth")
        RdlcGenerator.AddReportTotalFields("PWD")
        RdlcGenerator.AddGroupTotalFields("PWD")
        RdlcGenerator.AddReportTotalFields("Jobs")
        RdlcGenerator.AddGroupTotalFields("Jobs")

        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptPresentation.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Variance report over Projects; in the unfiltered branch the workstream column carries a True
    ''' flag and no GroupByField is set.
    ''' </summary>
    Private Sub Report_VarianceReport(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > Variance Report"
            ' Sorted by WorkstreamName, Wbs, ProjectName so rows of a workstream are contiguous.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Projects] order by WorkstreamName,Wbs,ProjectName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Variance Report")
            ' The last argument is True for this leading column only; every other column in this
            ' report passes False.
            RdlcGenerator.AddReportColumns("WorkstreamName", "3in", "Workstream", "Left", "g", True)
        Else
            Me.Title = "Report.Show > Reports > Variance Report For " + rptID
            ' Filtered on WorkstreamName, which is why the workstream column is added only in the
            ' other branch.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Projects] where [WorkstreamName] = '" & Replace(rptID, "'", "''") & "' order by WorkstreamName,Wbs,ProjectName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Variance Report For " + rptID)
        End If
        ' Page title stored with clsDL.SaveSetting.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptVarianceReport.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        RdlcGenerator.AddReportColumns("ID", ".5in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ReportingDate", ".9in", "Date", "Left", "dd/MM/yyyy", False)
        RdlcGenerator.AddReportColumns("ProjectName", "3in", "Project Name", "Left", "g", False)
        RdlcGenerator.AddReportColumns("PlannedStart", "1in", "Planned Start", "Left", "dd/MM/yyyy", False)
        RdlcGenerator.AddReportColumns("PlannedEnd", "1in", "Planned End", "Left", "dd/MM/yyyy", False)

        ' Format #,0;(#,0.00): positive 1234567.8 rounds to 1,234,568 while negative -2500 shows
        ' as (2,500.00), because only the negative section has decimals.
        RdlcGenerator.AddReportColumns("Budget", "2in", "Budget", "Right", "#,0;(#,0.00)", False)
        RdlcGenerator.AddReportColumns("Expenditure", "2in", "Expenditure", "Right", "#,0;(#,0.00)", False)
        RdlcGenerator.AddReportColumns("ActualExpenditure", "2in", "Actual Expenditure", "Right", "#,0;(#,0.00)", False)
        RdlcGenerator.AddReportColumns("ProjectedExpenditure", "2in", "Projected Expenditure", "Right", "#,0;(#,0.00)", False)

        RdlcGenerator.AddReportColumns("PercentageProgress", "1in", "% Progress", "Right", "g", False)
        RdlcGenerator.AddReportColumns("PlannedProgress", "1in", "Planned Progress", "Right", "g", False)
        RdlcGenerator.AddReportColumns("ProgressStatus", "3in", "Progress Status", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ReasonsForVariance", "3in", "Reasons For Variance", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ImplicationsOfDelays", "3in", "Implications Of Delays", "Left", "g", False)
        ' Budget, Expenditure, ProjectedExpenditure, ActualExpenditure and Jobs each get both a
        ' report and a group total.
        RdlcGenerator.AddReportTotalFields("Budget")
        RdlcGenerator.AddGroupTotalFields("Budget")
        RdlcGenerator.AddReportTotalFields("Expenditure")
        RdlcGenerator.AddGroupTotalFields("Expenditure")

        RdlcGenerator.AddReportTotalFields("ProjectedExpenditure")
        RdlcGenerator.AddGroupTotalFields("ProjectedExpenditure")

        RdlcGenerator.AddReportTotalFields("ActualExpenditure")
        RdlcGenerator.AddGroupTotalFields("ActualExpenditure")

        RdlcGenerator.AddReportTotalFields("Jobs")
        RdlcGenerator.AddGroupTotalFields("Jobs")

        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptVarianceReport.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Projects report; same structure as the variance report, with Wbs, Reference, Predecessor and
    ''' a Jobs column.
    ''' </summary>
    Private Sub Report_Projects(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > Projects"
            ' All projects sorted by WorkstreamName, Wbs, ProjectName.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Projects] order by WorkstreamName,Wbs,ProjectName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Projects Report")
            ' True flag on the leading workstream column, only in the unfiltered branch.
            RdlcGenerator.AddReportColumns("WorkstreamName", "3in", "Workstream", "Left", "g", True)
        Else
            Me.Title = "Report.Show > Reports > Projects For " + rptID
            ' Filtered on WorkstreamName with quotes doubled.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Projects] where [WorkstreamName] = '" & Replace(rptID, "'", "''") & "' order by WorkstreamName,WBS,ProjectName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Projects Report For " + rptID)
        End If
        ' Page title stored with clsDL.SaveSetting.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptProjects.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        RdlcGenerator.AddReportColumns("ID", ".5in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Wbs", ".9in", "Wbs", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Reference", ".9in", "Reference", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ReportingDate", ".9in", "Date", "Left", "dd/MM/yyyy", False)
        RdlcGenerator.AddReportColumns("ProjectName", "3in", "Project Name", "Left", "g", False)
        RdlcGenerator.AddReportColumns("PlannedStart", "1in", "Planned Start", "Left", "dd/MM/yyyy", False)
        RdlcGenerator.AddReportColumns("PlannedEnd", "1in", "Planned End", "Left", "dd/MM/yyyy", False)

        RdlcGenerator.AddReportColumns("PercentageProgress", "1in", "% Progress", "Right", "g", False)
        RdlcGenerator.AddReportColumns("PlannedProgress", "1in", "Planned Progress", "Right", "g", False)

        RdlcGenerator.AddReportColumns("Predecessor", ".9in", "Predecessor", "Left", "g", False)

        ' Money columns use #,0;(#,0.00); Jobs uses #,0;(#,0) with no decimals in either section.
        RdlcGenerator.AddReportColumns("Budget", "2in", "Budget", "Right", "#,0;(#,0.00)", False)
        RdlcGenerator.AddReportColumns("Expenditure", "2in", "Expenditure", "Right", "#,0;(#,0.00)", False)
        RdlcGenerator.AddReportColumns("ProjectedExpenditure", "2in", "Projected Expenditure", "Right", "#,0;(#,0.00)", False)
        RdlcGenerator.AddReportColumns("ActualExpenditure", "2in", "Actual Expenditure", "Right", "#,0;(#,0.00)", False)

        RdlcGenerator.AddReportColumns("Jobs", ".5in", "Jobs", "Right", "#,0;(#,0)", False)
        ' Report and group totals are registered for Budget, Expenditure, ProjectedExpenditure and
        ' Jobs; ActualExpenditure gets a group total call only.
        RdlcGenerator.AddReportTotalFields("Budget")
        RdlcGenerator.AddGroupTotalFields("Budget")
        RdlcGenerator.AddReportTotalFields("Expenditure")
        RdlcGenerator.AddGroupTotalFields("Expenditure")

        RdlcGenerator.AddReportTotalFields("ProjectedExpenditure")
        RdlcGenerator.AddGroupTotalFields("ProjectedExpenditure")

        RdlcGenerator.AddGroupTotalFields("ActualExpenditure")

        RdlcGenerator.AddReportTotalFields("Jobs")
        RdlcGenerator.AddGroupTotalFields("Jobs")

        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptProjects.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Project category report; no grouping, filter on Description.
    ''' </summary>
    Private Sub Report_ProjectCategory(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > Project Category"
            ' All categories sorted by Description.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Project_Category] order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Project Category Report")
        Else
            Me.Title = "Report.Show > Reports > Project Category For " + rptID
            ' Filtered on Description with quotes doubled.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Project_Category] where [Description] = '" & Replace(rptID, "'", "''") & "' order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Project Category Report For " + rptID)
        End If
        ' Page title stored with clsDL.SaveSetting.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptProjectCategory.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' Four columns, with Description and TemplateFile at three inches.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Description", "3in", "Description", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Color", ".9in", "Color", "Left", "g", False)
        RdlcGenerator.AddReportColumns("TemplateFile", "3in", "TemplateFile", "Left", "g", False)
        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptProjectCategory.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Executive summary report; sorted by ReportingDate first, then WorkstreamName.
    ''' </summary>
    Private Sub Report_ExecutiveSummary(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > Executive Summary"
            ' With no filter, rows come in date order, and workstreams are ordered within each
            ' date.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Executive_Summary] order by ReportingDate,WorkstreamName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Executive Summary Report")
            ' Leading workstream column with the True flag, added only when all workstreams are
            ' listed.
            RdlcGenerator.AddReportColumns("WorkstreamName", "2in", "Workstream", "Left", "g", True)
        Else
            Me.Title = "Report.Show > Reports > Executive Summary For " + rptID
            ' Filtered on WorkstreamName, keeping the date-first sort.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Executive_Summary] where [WorkstreamName] = '" & Replace(rptID, "'", "''") & "' order by ReportingDate,WorkstreamName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Executive Summary Report For " + rptID)
        End If
        ' Page title stored with clsDL.SaveSetting.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptExecutiveSummary.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' Eight narrative columns at three inches each after ID and the day/month/year date.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ReportingDate", ".9in", "Date", "Left", "dd/MM/yyyy", False)
        RdlcGenerator.AddReportColumns("ProblemStatement", "3in", "Problem Statement", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Description", "3in", "Description", "Left", "g", False)
        RdlcGenerator.AddReportColumns("BudgetDeviations", "3in", "Budget Deviations", "Left", "g", False)
        RdlcGenerator.AddReportColumns("TimelineDeviations", "3in", "Timeline Deviations", "Left", "g", False)
        RdlcGenerator.AddReportColumns("MajorChallenges", "3in", "Major Challenges", "Left", "g", False)
        RdlcGenerator.AddReportColumns("MajorRisks", "3in", "Major Risks", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Recommendations", "3in", "Recommendations", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Other", "3in", "Other", "Left", "g", False)

        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptExecutiveSummary.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Workstream report; sorted by Description then Stakeholder and filtered on Description.
    ''' </summary>
    Private Sub Report_Workstream(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > Workstream"
            ' Second sort key orders stakeholders within each description.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Workstream] order by Description,Stakeholder;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Workstream Report")
        Else
            Me.Title = "Report.Show > Reports > Workstream For " + rptID
            ' Filtered on Description with quotes doubled.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Workstream] where [Description] = '" & Replace(rptID, "'", "''") & "' order by Description,Stakeholder;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Workstream Report For " + rptID)
        End If
        ' Page title stored with clsDL.SaveSetting.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptWorkstream.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' ByPersonName and ForPersonName are captioned Compiled By and Compiled For.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Description", "3in", "Description", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Stakeholder", "3in", "Stakeholder", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ProjectType", "2in", "Project Type", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ReportingDate", ".9in", "Reporting Date", "Left", "dd/MM/yyyy", False)
        RdlcGenerator.AddReportColumns("ByPersonName", "2in", "Compiled By", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ForPersonName", "2in", "Compiled For", "Left", "g", False)
        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptWorkstream.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Risk, issue and change status lookup report: ID and Description only.
    ''' </summary>
    Private Sub Report_RICStatus(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > Risk Issue Change Status"
            ' Every status sorted by Description.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [RIC_Status] order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Risk Issue Change Status Report")
        Else
            Me.Title = "Report.Show > Reports > Risk Issue Change Status For " + rptID
            ' Filtered on Description with quotes doubled.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [RIC_Status] where [Description] = '" & Replace(rptID, "'", "''") & "' order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Risk Issue Change Status Report For " + rptID)
        End If
        ' Page title stored with clsDL.SaveSetting.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptRICStatus.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' Two left-aligned columns, ID and a two-inch Description.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Description", "2in", "Description", "Left", "g", False)
        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptRICStatus.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Probability lookup report with the same two-column layout as the status report.
    ''' </summary>
    Private Sub Report_RICProbability(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > Risk Issue Change Probability"
            ' All probabilities sorted by Description.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [RIC_Probability] order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Risk Issue Change Probability Report")
        Else
            Me.Title = "Report.Show > Reports > Risk Issue Change Probability For " + rptID
            ' Filter on Description; the quotes in the id are doubled first.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [RIC_Probability] where [Description] = '" & Replace(rptID, "'", "''") & "' order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Risk Issue Change Probability Report For " + rptID)
        End If
        ' Page title stored with clsDL.SaveSetting.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptRICProbability.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' ID and Description columns, both left aligned.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Description", "2in", "Description", "Left", "g", False)
        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptRICProbability.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Category lookup report for risks, issues and changes.
    ''' </summary>
    Private Sub Report_RICCategory(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > Risk Issue Change Category"
            ' All rows from RIC_Category sorted by Description.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [RIC_Category] order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Risk Issue Change Category Report")
        Else
            Me.Title = "Report.Show > Reports > Risk Issue Change Category For " + rptID
            ' Filtered on Description with quotes doubled.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [RIC_Category] where [Description] = '" & Replace(rptID, "'", "''") & "' order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Risk Issue Change Category Report For " + rptID)
        End If
        ' Page title stored with clsDL.SaveSetting.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptRICCategory.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' Two columns: ID, and Description two inches wide.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Description", "2in", "Description", "Left", "g", False)
        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptRICCategory.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Impact lookup report, same layout as the other lookup reports.
    ''' </summary>
    Private Sub Report_RICImpact(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > Risk Issue Change Impact"
            ' All rows from RIC_Impact sorted by Description.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [RIC_Impact] order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Risk Issue Change Impact Report")
        Else
            Me.Title = "Report.Show > Reports > Risk Issue Change Impact For " + rptID
            ' Filter on Description, quotes doubled.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [RIC_Impact] where [Description] = '" & Replace(rptID, "'", "''") & "' order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Risk Issue Change Impact Report For " + rptID)
        End If
        ' Page title stored with clsDL.SaveSetting.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptRICImpact.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' ID and two-inch Description.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Description", "2in", "Description", "Left", "g", False)
        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptRICImpact.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Priority lookup report for risks, issues and changes.
    ''' </summary>
    Private Sub Report_RICPriority(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > Risk Issue Change Priority"
            ' All priorities sorted by Description.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [RIC_Priority] order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Risk Issue Change Priority Report")
        Else
            Me.Title = "Report.Show > Reports > Risk Issue Change Priority For " + rptID
            ' Filtered on Description with quotes doubled.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [RIC_Priority] where [Description] = '" & Replace(rptID, "'", "''") & "' order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Risk Issue Change Priority Report For " + rptID)
        End If
        ' Page title stored with clsDL.SaveSetting.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptRICPriority.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' ID and Description, both left aligned.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Description", "2in", "Description", "Left", "g", False)
        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptRICPriority.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Document type lookup report; Description here is three inches wide rather than two.
    ''' </summary>
    Private Sub Report_DocumentType(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > Document Type"
            ' All document types sorted by Description.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Document_Type] order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Document Type Report")

        Else
            Me.Title = "Report.Show > Reports > Document Type For " + rptID
            ' Filtered on Description with quotes doubled.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Document_Type] where [Description] = '" & Replace(rptID, "'", "''") & "' order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Document Type Report For " + rptID)
        End If
        ' Page title stored with clsDL.SaveSetting.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptDocumentType.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Description", "3in", "Description", "Left", "g", False)
        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptDocumentType.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Document status lookup report, ID and Description.
    ''' </summary>
    Private Sub Report_DocumentStatus(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > Document Status"
            ' All statuses sorted by Description.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Document_Status] order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Document Status Report")
        Else
            Me.Title = "Report.Show > Reports > Document Status For " + rptID
            ' Filter on Description, quotes doubled.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Document_Status] where [Description] = '" & Replace(rptID, "'", "''") & "' order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Document Status Report For " + rptID)
        End If
        ' Page title stored with clsDL.SaveSetting.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptDocumentStatus.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Description", "2in", "Description", "Left", "g", False)
        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptDocumentStatus.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Decision type lookup report, ID and Description.
    ''' </summary>
    Private Sub Report_DecisionType(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > Decision Type"
            ' All decision types sorted by Description.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Decision_Type] order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Decision Type Report")
        Else
            Me.Title = "Report.Show > Reports > Decision Type For " + rptID
            ' Filtered on Description with quotes doubled.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Decision_Type] where [Description] = '" & Replace(rptID, "'", "''") & "' order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Decision Type Report For " + rptID)
        End If
        ' Page title stored with clsDL.SaveSetting.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptDecisionType.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Description", "2in", "Description", "Left", "g", False)
        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptDecisionType.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Approval status lookup report.
    ''' </summary>
    Private Sub Report_ApprovalStatus(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > Approval Status"
            ' All approval statuses sorted by Description.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Approval_Status] order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Approval Status Report")
        Else
            Me.Title = "Report.Show > Reports > Approval Status For " + rptID
            ' Filter on Description, quotes doubled.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Approval_Status] where [Description] = '" & Replace(rptID, "'", "''") & "' order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Approval Status Report For " + rptID)
        End If
        ' Page title stored with clsDL.SaveSetting.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptApprovalStatus.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' ID is right aligned here, as in the project status and stage reports, unlike the earlier
        ' lookup reports.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("Description", "2in", "Description", "Left", "g", False)
        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptApprovalStatus.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Project status lookup report.
    ''' </summary>
    Private Sub Report_ProjectStatus(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > Project Status"
            ' All project statuses sorted by Description.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Project_Status] order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Project Status Report")
        Else
            Me.Title = "Report.Show > Reports > Project Status For " + rptID
            ' Filtered on Description with quotes doubled.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Project_Status] where [Description] = '" & Replace(rptID, "'", "''") & "' order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Project Status Report For " + rptID)
        End If
        ' Page title stored with clsDL.SaveSetting.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptProjectStatus.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' Right-aligned ID and two-inch Description.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("Description", "2in", "Description", "Left", "g", False)
        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptProjectStatus.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Project stage lookup report.
    ''' </summary>
    Private Sub Report_ProjectStage(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > Project Stage"
            ' All stages sorted by Description.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Project_Stage] order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Project Stage Report")
        Else
            Me.Title = "Report.Show > Reports > Project Stage For " + rptID
            ' Filter on Description, quotes doubled.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Project_Stage] where [Description] = '" & Replace(rptID, "'", "''") & "' order by Description;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Project Stage Report For " + rptID)
        End If
        ' Page title stored with clsDL.SaveSetting.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptProjectStage.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' Right-aligned ID and two-inch Description.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("Description", "2in", "Description", "Left", "g", False)
        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptProjectStage.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' People report; the unfiltered branch leads with Institution, and the filter matches
    ''' Institution.
    ''' </summary>
    Private Sub Report_People(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > People"
            ' All people sorted by Institution, then first and last name.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [People] order by Institution,FirstName,LastName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("People Report")
            ' Institution column with the True flag, added only when every institution is listed.
            RdlcGenerator.AddReportColumns("Institution", "2in", "Institution", "Left", "g", True)
        Else
            Me.Title = "Report.Show > Reports > People For " + rptID
            ' Filtered on Institution; the sort then starts with FirstName and LastName, and
            ' FullName is the last key.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [People] where [Institution] = '" & Replace(rptID, "'", "''") & "' order by FirstName,LastName,Institution,FullName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("People Report For " + rptID)
        End If
        ' Page title stored with clsDL.SaveSetting.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptPeople.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' Eleven contact columns; SendNotifications is captioned Notifications and Website is
        ' captioned Company Website.
        RdlcGenerator.AddReportColumns("ID", ".5in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Title", ".5in", "Title", "Left", "g", False)
        RdlcGenerator.AddReportColumns("FirstName", "2in", "First Name", "Left", "g", False)
        RdlcGenerator.AddReportColumns("LastName", "2in", "Last Name", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Role", "2in", "Role", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Email", "2in", "Email", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Telephone", "1in", "Telephone", "Left", "g", False)
        RdlcGenerator.AddReportColumns("MobileNo", "1in", "Mobile No", "Left", "g", False)
        RdlcGenerator.AddReportColumns("FaxNo", "1in", "Fax No", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Website", "2in", "Company Website", "Left", "g", False)
        RdlcGenerator.AddReportColumns("SendNotifications", ".9in", "Notifications", "Left", "g", False)
        RdlcGenerator.AddReportTotalFields("RatePerHour")
        RdlcGenerator.AddGroupTotalFields("RatePerHour")
        RdlcGenerator.AddReportTotalFields("OvertimeRatePerHour")
        RdlcGenerator.AddGroupTotalFields("OvertimeRatePerHour")
        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptPeople.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Comments report; the Comment text itself is the group key, the sort key and the filter
    ''' column.
    ''' </summary>
    Private Sub Report_Comments(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > Comments"
            ' All comments sorted by Comment so identical texts fall into one group.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Comments] order by Comment;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Comments Report")
            RdlcGenerator.GroupByField = "Comment"
            RdlcGenerator.GroupByFieldCaption = "Comment"
            RdlcGenerator.GroupByFieldAlign = "Left"
            RdlcGenerator.GroupByFieldWidth = "2in"
        Else
            Me.Title = "Report.Show > Reports > Comments For " + rptID
            ' Filtered to comments whose text equals the id, quotes doubled.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Comments] where [Comment] = '" & Replace(rptID, "'", "''") & "' order by Comment;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Comments Report For " + rptID)
        End If
        ' Page title stored with clsDL.SaveSetting.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptComments.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' Nine columns; ID, ParentID, CommentByID and Age are right aligned, and the rest left
        ' aligned.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("ParentFile", ".9in", "ParentFile", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ParentID", ".9in", "ParentID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("ParentName", ".9in", "ParentName", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Comment", ".9in", "Comment", "Left", "g", False)
        RdlcGenerator.AddReportColumns("CommentDate", ".9in", "CommentDate", "Left", "g", False)
        RdlcGenerator.AddReportColumns("CommentByID", ".9in", "CommentByID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("CommentByName", ".9in", "CommentByName", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Age", ".9in", "Age", "Right", "g", False)

        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptComments.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Likes report; grouped, sorted and filtered by ParentName.
    ''' </summary>
    Private Sub Report_Likes(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "Report.Show > Reports > Likes"
            ' Sorted by ParentName to match the ParentName group.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Likes] order by ParentName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Likes Report")
            RdlcGenerator.GroupByField = "ParentName"
            RdlcGenerator.GroupByFieldCaption = "ParentName"
            RdlcGenerator.GroupByFieldAlign = "Left"
            RdlcGenerator.GroupByFieldWidth = "2in"
        Else
            Me.Title = "Report.Show > Reports > Likes For " + rptID
            ' Filtered on ParentName with quotes doubled.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Likes] where [ParentName] = '" & Replace(rptID, "'", "''") & "' order by ParentName;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Likes Report For " + rptID)
        End If
        ' Page title stored with clsDL.SaveSetting.
        clsDL.SaveSetting("title", Title)
        rptName = "Reports\rptLikes.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' Eight columns; the ID columns and Age are right aligned.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("ParentFile", ".9in", "ParentFile", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ParentID", ".9in", "ParentID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("ParentName", ".9in", "ParentName", "Left", "g", False)
        RdlcGenerator.AddReportColumns("LikeDate", ".9in", "LikeDate", "Left", "g", False)
        RdlcGenerator.AddReportColumns("LikeByID", ".9in", "LikeByID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("LikeByName", ".9in", "LikeByName", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Age", ".9in", "Age", "Right", "g", False)

        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "Report.Show"
        ' Generates Reports\rptLikes.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    Public Sub treeReports_NodeCommand(sender As Object, e As TreeCommandEventArgs) Handles treeReports.NodeCommand

    End Sub

#End Region

#Region "TheReporter"

    ''' <summary>
    ''' Photographs report; grouped by and filtered on Title, but sorted by WorkstreamID,
    ''' WorkstreamName, then Title.
    ''' </summary>
    Private Sub Report_Photographs(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "TheReporter > Reports > Photographs"
            ' Row order follows the workstream keys first, and Title only breaks ties within a
            ' workstream.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Photographs] order by WorkstreamID,WorkstreamName,Title;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Photographs Report")
            RdlcGenerator.GroupByField = "Title"
            RdlcGenerator.GroupByFieldCaption = "Title"
            RdlcGenerator.GroupByFieldAlign = "Left"
            RdlcGenerator.GroupByFieldWidth = "2in"
        Else
            Me.Title = "TheReporter > Reports > Photographs For " + rptID
            ' Filtered on Title with quotes doubled, keeping the workstream-first sort.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Photographs] where [Title] = '" & Replace(rptID, "'", "''") & "' order by WorkstreamID,WorkstreamName,Title;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Photographs Report For " + rptID)
        End If
        ' Page title stored through clsDL.SetParameter, like the reports at the top of the file.
        clsDL.SetParameter("title", Title)
        rptName = "Reports\rptPhotographs.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' Four columns: ID, Title, DateTaken and ReportingDate.
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Title", ".9in", "Title", "Left", "g", False)
        RdlcGenerator.AddReportColumns("DateTaken", ".9in", "Date Taken", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ReportingDate", ".9in", "Reporting Date", "Left", "g", False)

        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "TheReporter"
        ' Generates Reports\rptPhotographs.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Scope changes report; grouped, sorted and filtered by Title.
    ''' </summary>
    Private Sub Report_ScopeChanges(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "TheReporter > Reports > Scope Changes"
            ' All scope changes sorted by Title to match the Title group.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Scope_Changes] order by Title;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Scope Changes Report")
            RdlcGenerator.GroupByField = "Title"
            RdlcGenerator.GroupByFieldCaption = "Title"
            RdlcGenerator.GroupByFieldAlign = "Left"
            RdlcGenerator.GroupByFieldWidth = "2in"
        Else
            Me.Title = "TheReporter > Reports > Scope Changes For " + rptID
            ' Filtered on Title with quotes doubled.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Scope_Changes] where [Title] = '" & Replace(rptID, "'", "''") & "' order by Title;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Scope Changes Report For " + rptID)
        End If
        ' Page title stored through clsDL.SetParameter.
        clsDL.SetParameter("title", Title)
        rptName = "Reports\rptScopeChanges.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        ' Twenty-one half-inch columns, with ID fields right aligned and text and date fields left
        ' aligned.
        RdlcGenerator.AddReportColumns("ID", ".5in", "ID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("PortfolioID", ".5in", "PortfolioID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("PortfolioName", ".5in", "PortfolioName", "Left", "g", False)
        RdlcGenerator.AddReportColumns("WorkstreamID", ".5in", "WorkstreamID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("WorkstreamName", ".5in", "WorkstreamName", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ProjectID", ".5in", "ProjectID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("ProjectName", ".5in", "ProjectName", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ReportingDate", ".5in", "ReportingDate", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Title", ".5in", "Title", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Description", ".5in", "Description", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ReasonsForScope", ".5in", "ReasonsForScope", "Left", "g", False)
        RdlcGenerator.AddReportColumns("RequestedByName", ".5in", "RequestedByName", "Left", "g", False)
        RdlcGenerator.AddReportColumns("RequestedByID", ".5in", "RequestedByID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("DateRequested", ".5in", "DateRequested", "Left", "g", False)
        RdlcGenerator.AddReportColumns("CostImplications", ".5in", "CostImplications", "Left", "g", False)
        RdlcGenerator.AddReportColumns("TimeImplications", ".5in", "TimeImplications", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Implications", ".5in", "Implications", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ApprovalStageName", ".5in", "ApprovalStageName", "Left", "g", False)
        RdlcGenerator.AddReportColumns("ApprovalStageID", ".5in", "ApprovalStageID", "Right", "g", False)
        RdlcGenerator.AddReportColumns("ApprovalDate", ".5in", "ApprovalDate", "Left", "g", False)
        RdlcGenerator.AddReportColumns("Implemented", ".5in", "Implemented", "Left", "g", False)

        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "TheReporter"
        ' Generates Reports\rptScopeChanges.rdlc and shows it.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

    ''' <summary>
    ''' Holidays report; grouped and filtered by HolidayName, sorted by HolidayID.
    ''' </summary>
    Private Sub Report_Holidays(rptID As String)
        Dim intLen As Integer = Len(rptID)
        If intLen = 0 Then
            Me.Title = "TheReporter > Reports > Holidays"
            ' Sorted by HolidayID, which the column list below captions as Date.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Holidays] order by HolidayID;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Holidays Report")
            RdlcGenerator.GroupByField = "HolidayName"
            RdlcGenerator.GroupByFieldCaption = "HolidayName"
            RdlcGenerator.GroupByFieldAlign = "Left"
            RdlcGenerator.GroupByFieldWidth = "2in"
        Else
            Me.Title = "TheReporter > Reports > Holidays For " + rptID
            ' Filtered on HolidayName with quotes doubled, keeping the HolidayID order.
            rptDS = SQLCompact.OpenDataSet("SELECT * FROM [Holidays] where [HolidayName] = '" & Replace(rptID, "'", "''") & "' order by HolidayID;")
            RdlcGenerator = New RdlcRptGen.RdlcGenClass(rptDS.Tables(0))
            RdlcGenerator.AddReportHeader("Holidays Report For " + rptID)
        End If
        ' Page title stored through clsDL.SetParameter.
        clsDL.SetParameter("title", Title)
        rptName = "Reports\rptHolidays.rdlc"
        RdlcGenerator.FillColor = "AliceBlue"
        RdlcGenerator.AddReportColumns("ID", ".9in", "ID", "Left", "g", False)
        ' HolidayID is shown under the caption Date and HolidayName under Name.
        RdlcGenerator.AddReportColumns("HolidayID", ".9in", "Date", "Left", "g", False)
        RdlcGenerator.AddReportColumns("HolidayName", ".9in", "Name", "Left", "g", False)

        RdlcGenerator.FontFamily = "Tahoma"
        RdlcGenerator.HeaderFontSize = 12
        RdlcGenerator.FontSize = 9
        RdlcGenerator.HeaderAlignment = "Left"
        RdlcGenerator.PrintOnFirstPage = True
        RdlcGenerator.PrintOnLastPage = True
        RdlcGenerator.ReportFooter = "TheReporter"
        ' Generates Reports\rptHolidays.rdlc and shows it in the viewer.
        RdlcGenerator.GenerateRdl(MapPath(rptName))
        RdlcGenerator.ShowReport(ReportViewer1, False, False)
    End Sub

#End Region

End Class
