Option Strict Off
Option Explicit On

Imports Kimmo
Imports System
Imports System.Data
Imports System.Data.SqlServerCe
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports OfficeWebUI
Imports System.Drawing

Imports FineUI

Partial Public Class clsProjects

#Region "Tree Population"
    Public Shared Sub TreeLoad(ByVal strPortfolio As String, ByVal treeProjects As FineUI.Tree, Optional ByVal bIncludeProjects As Boolean = True, Optional ByVal bClear As Boolean = True, Optional ByVal strType As String = "", Optional ByVal bIncludeHistory As Boolean = False, Optional ByVal bIncludeReports As Boolean = False)
        ' With bClear False the new portfolio is appended after the existing nodes, so calling
        ' this for several portfolios builds one combined tree.
        If bClear = True Then
            treeProjects.Nodes.Clear()
        End If

        Dim strPortfolioID As String
        ' These variables are declared outside the loops and hold the last values read. Each loop
        ' overwrites them before use.
        Dim strWorkstreamID As String = ""
        Dim strProjectID As String = ""
        Dim tablePortfolio As DataTable
        Dim tableWorkstream As DataTable
        Dim tableProjects As DataTable
        Dim rowPortfolio As DataRow
        Dim rowWorkstream As DataRow
        Dim rowProjects As DataRow

        Dim treeNodePortfolio As FineUI.TreeNode
        Dim treeNodeWorkstream As FineUI.TreeNode
        Dim treeNodeProject As FineUI.TreeNode

        Dim strPortfolioName As String
        Dim strWorkstreamName As String = ""
        Dim strProjectName As String = ""
        Dim strIconImage As String = ""

        ' Only portfolios whose Description equals strPortfolio exactly are loaded, so an unknown
        ' name yields an empty tree. Doubling single quotes keeps a name with an apostrophe inside
        ' the SQL string literal.
        tablePortfolio = SQLCompact.OpenDataTable("select ID, Description from portfolio where Description = '" & Replace(strPortfolio, "'", "''") & "' order by Description;")

        For Each rowPortfolio In tablePortfolio.Rows
            strPortfolioID = rowPortfolio("id").ToString
            strPortfolioName = rowPortfolio("Description").ToString
            treeNodePortfolio = New FineUI.TreeNode
            ' NodeIDs are built from names, not IDs, with a leading p, w, t or h to mark the level
            ' and clsDL.FM between the parts. A node is only unique while names are unique within
            ' their parent. For example, two workstreams of the same name in one portfolio would
            ' share a NodeID.
            treeNodePortfolio.NodeID = "p" & clsDL.FM & strPortfolioName
            treeNodePortfolio.IconUrl = "~/images/portfolio.gif"
            ' Only portfolio nodes open expanded. Workstream, project and history nodes start
            ' collapsed.
            treeNodePortfolio.Expanded = True
            treeNodePortfolio.SingleClickExpand = True
            treeNodePortfolio.AutoPostBack = True
            treeNodePortfolio.EnablePostBack = True
            treeNodePortfolio.Enabled = True
            ' An empty strType keeps the plain command name. Any other value is used as a prefix,
            ' so "edit" gives "edit-portfolio", which lets several pages share this tree without
            ' sharing handlers.
            If Len(strType) = 0 Then
                treeNodePortfolio.CommandName = "portfolio"
            Else
                treeNodePortfolio.CommandName = strType & "-portfolio"
            End If
            treeNodePortfolio.Text = strPortfolioName
            treeNodePortfolio.CommandArgument = strPortfolioID
            treeProjects.Nodes.Add(treeNodePortfolio)


            If bIncludeReports = True Then
                ' Portfolio-level reports pass empty workstream and project arguments. The report
                ' key in the second argument is what a handler matches on, while the last argument
                ' is only display text.
                AddReportNode(treeNodePortfolio, "budgetbysponsor", "portfolio", strPortfolioName, "", "", "Budget By Sponsor")
                AddReportNode(treeNodePortfolio, "budgetbyworkstream", "portfolio", strPortfolioName, "", "", "Budget By Workstream")
                AddReportNode(treeNodePortfolio, "budgetbycategory", "portfolio", strPortfolioName, "", "", "Budget By Category")
                AddReportNode(treeNodePortfolio, "projectsbycategory", "portfolio", strPortfolioName, "", "", "Projects By Category")
                AddReportNode(treeNodePortfolio, "projectsbyimplementationprogress", "portfolio", strPortfolioName, "", "", "Projects By Implementation Progress")
                AddReportNode(treeNodePortfolio, "costs", "portfolio", strPortfolioName, "", "", "Costs")
                AddReportNode(treeNodePortfolio, "progress", "portfolio", strPortfolioName, "", "", "Progress")
                AddReportNode(treeNodePortfolio, "jobopportunities", "portfolio", strPortfolioName, "", "", "Job Opportunities")
                AddReportNode(treeNodePortfolio, "costsbyworkstream", "portfolio", strPortfolioName, "", "", "Costs by Workstream")
                AddReportNode(treeNodePortfolio, "progressbyworkstream", "portfolio", strPortfolioName, "", "", "Progress by Workstream")
                AddReportNode(treeNodePortfolio, "dashboard", "portfolio", strPortfolioName, "", "", "Dashboard")
                AddReportNode(treeNodePortfolio, "expenditureanalysis", "portfolio", strPortfolioName, "", "", "Expenditure Analysis")
                AddReportNode(treeNodePortfolio, "trendanalysis", "portfolio", strPortfolioName, "", "", "Trend Analysis")
            End If

            ' strPortfolioID comes straight from the ID column read above and is placed in the SQL
            ' unquoted, as a number.
            tableWorkstream = SQLCompact.OpenDataTable("select ID, Description from workstream where PortfolioID = " & strPortfolioID & " order by Description;")
            For Each rowWorkstream In tableWorkstream.Rows
                strWorkstreamID = rowWorkstream("ID").ToString
                strWorkstreamName = rowWorkstream("Description").ToString
                treeNodeWorkstream = New FineUI.TreeNode
                treeNodeWorkstream.NodeID = "w" & clsDL.FM & strPortfolioName & clsDL.FM & strWorkstreamName
                treeNodeWorkstream.IconUrl = "~/images/workstream.gif"
                treeNodeWorkstream.Expanded = False
                treeNodeWorkstream.SingleClickExpand = True
                treeNodeWorkstream.AutoPostBack = True
                treeNodeWorkstream.EnablePostBack = True
                treeNodeWorkstream.Enabled = True
                If Len(strType) = 0 Then
                    treeNodeWorkstream.CommandName = "workstream"
                Else
                    treeNodeWorkstream.CommandName = strType & "-workstream"
                End If
                treeNodeWorkstream.Text = strWorkstreamName
                ' CommandArgument carries the database IDs joined by "-", outermost first:
                ' portfolio 3, workstream 7, project 42 and history 105 give "3-7-42-105" on a
                ' history node. Handlers split on "-" and rely on this order.
                treeNodeWorkstream.CommandArgument = strPortfolioID & "-" & strWorkstreamID
                treeNodePortfolio.Nodes.Add(treeNodeWorkstream)

                If bIncludeReports Then
                    AddReportNode(treeNodeWorkstream, "budgetbycategory", "workstream", strPortfolioName, strWorkstreamName, "", "Budget By Category")
                    AddReportNode(treeNodeWorkstream, "projectsbycategory", "workstream", strPortfolioName, strWorkstreamName, "", "Projects By Category")
                    AddReportNode(treeNodeWorkstream, "projectsbyimplementationprogress", "workstream", strPortfolioName, strWorkstreamName, "", "Projects By Implementation Progress")
                    AddReportNode(treeNodeWorkstream, "summarydashboards", "workstream", strPortfolioName, strWorkstreamName, "", "Summary Dashboards")
                    AddReportNode(treeNodeWorkstream, "presentations", "workstream", strPortfolioName, strWorkstreamName, "", "Presentations")
                    AddReportNode(treeNodeWorkstream, "dashboard", "workstream", strPortfolioName, strWorkstreamName, "", "Dashboard")
                    AddReportNode(treeNodeWorkstream, "expenditureanalysis", "workstream", strPortfolioName, strWorkstreamName, "", "Expenditure Analysis")
                    AddReportNode(treeNodeWorkstream, "trendanalysis", "workstream", strPortfolioName, strWorkstreamName, "", "Trend Analysis")

                    Dim _nodeP As FineUI.TreeNode
                    ' The Progress Report node is kept so that its sub-reports below hang under it
                    ' instead of under the workstream.
                    _nodeP = AddReportNode(treeNodeWorkstream, "progressreport", "workstream", strPortfolioName, strWorkstreamName, "", "Progress Report")

                    AddReportNode(_nodeP, "executivesummary", "workstream", strPortfolioName, strWorkstreamName, "", "Executive Summary")
                    AddReportNode(_nodeP, "projectinformation", "workstream", strPortfolioName, strWorkstreamName, "", "Project Information")
                    AddReportNode(_nodeP, "variancereport", "workstream", strPortfolioName, strWorkstreamName, "", "Variance Report")
                    AddReportNode(_nodeP, "projectvalues", "workstream", strPortfolioName, strWorkstreamName, "", "Project Values")
                    AddReportNode(_nodeP, "projectjobs", "workstream", strPortfolioName, strWorkstreamName, "", "Job Opportunities")
                    AddReportNode(_nodeP, "projectchallenges", "workstream", strPortfolioName, strWorkstreamName, "", "Project Challenges")
                End If
                If bIncludeProjects Then
                    ' Projects are matched on both workstream and portfolio IDs and listed in WBS
                    ' order, so the tree follows the work breakdown rather than the alphabet.
                    tableProjects = SQLCompact.OpenDataTable("select ID, ProjectName, CategoryImage from projects where workstreamid = " & strWorkstreamID & " and PortfolioID = " & strPortfolioID & " order by wbs;")
                    For Each rowProjects In tableProjects.Rows
                        strProjectID = rowProjects("ID").ToString
                        strProjectName = rowProjects("ProjectName").ToString
                        strIconImage = rowProjects("CategoryImage").ToString
                        treeNodeProject = New FineUI.TreeNode
                        treeNodeProject.NodeID = "t" & clsDL.FM & strPortfolioName & clsDL.FM & strWorkstreamName & clsDL.FM & strProjectName

                        ' An empty CategoryImage falls back to the generic icon. Otherwise the
                        ' value names a file, so "roads" gives "~/images/roads.gif", and a file
                        ' must exist in ~/images for each value used.
                        If Len(strIconImage) = 0 Then
                            treeNodeProject.IconUrl = "~/images/project.gif"
                        Else
                            treeNodeProject.IconUrl = "~/images/" & strIconImage & ".gif"
                        End If

                        treeNodeProject.Expanded = False
                        treeNodeProject.SingleClickExpand = True
                        treeNodeProject.AutoPostBack = True
                        treeNodeProject.EnablePostBack = True
                        treeNodeProject.Enabled = True
                        If Len(strType) = 0 Then
                            treeNodeProject.CommandName = "project"
                        Else
                            treeNodeProject.CommandName = strType & "-project"
                        End If
                        treeNodeProject.Text = strProjectName
                        treeNodeProject.CommandArgument = strPortfolioID & "-" & strWorkstreamID & "-" & strProjectID
                        treeNodeWorkstream.Nodes.Add(treeNodeProject)

                        If bIncludeReports Then
                            ' At project level the sixth argument carries the project ID rather
                            ' than a name. Portfolio and workstream reports leave it empty.
                            AddReportNode(treeNodeProject, "presentation", "project", strPortfolioName, strWorkstreamName, strProjectID, "Presentation")
                        End If

                        If bIncludeHistory Then

                            Dim tableHistory As DataTable
                            Dim rowHistory As Object
                            Dim treeNodeHistory As FineUI.TreeNode
                            Dim strProjectReportDate As String
                            Dim strProjectReportID As String

                            ' Newest reports come first because of the descending sort on
                            ' ReportingDate.
                            tableHistory = SQLCompact.OpenDataTable("select ID, ReportingDate from [Projects_History] where ProjectID = " & strProjectID & " order by ReportingDate desc;")
                            For Each rowHistory In tableHistory.Rows
                                strProjectReportID = rowHistory("ID").ToString
                                strProjectReportDate = rowHistory("ReportingDate").ToString
                                ' The month name in "yyyy-MMM" follows the current culture, so a
                                ' March report shows as the year followed by "Mar" under English
                                ' settings. Two reports in the same month give the same Text and
                                ' the same NodeID. A ReportingDate that is not a date, such as
                                ' NULL, keeps its text.
                                If IsDate(strProjectReportDate) Then strProjectReportDate = Format(CDate(strProjectReportDate), "yyyy-MMM")

                                treeNodeHistory = New FineUI.TreeNode
                                treeNodeHistory.NodeID = "h" & clsDL.FM & strPortfolioName & clsDL.FM & strWorkstreamName & clsDL.FM & strProjectName & clsDL.FM & strProjectReportDate
                                treeNodeHistory.IconUrl = "~/images/docs.gif"
                                ' History nodes are leaves, so unlike the other levels they do not
                                ' set SingleClickExpand.
                                treeNodeHistory.Expanded = False
                                treeNodeHistory.AutoPostBack = True
                                treeNodeHistory.EnablePostBack = True
                                treeNodeHistory.Enabled = True
                                If Len(strType) = 0 Then
                                    treeNodeHistory.CommandName = "history"
                                Else
                                    treeNodeHistory.CommandName = strType & "-history"
                                End If
                                treeNodeHistory.Text = strProjectReportDate
                                treeNodeHistory.CommandArgument = strPortfolioID & "-" & strWorkstreamID & "-" & strProjectID & "-" & strProjectReportID
                                treeNodeProject.Nodes.Add(treeNodeHistory)
                            Next
                        End If
                    Next

                End If
            Next
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Returns the RAG colour for "Percentage": red, orange, green or gray
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PercentageRAG() As String
        Dim planned As Double
        Dim actual As Double

        planned = PlannedProgress
        actual = PercentageProgress

        ' Both values are Doubles, so a NaN on either side makes all three comparisons false and
        ' only then is "gray" returned. Behind plan is red and ahead is green: planned 50 with
        ' actual 40 gives red, actual 60 gives green, and an exact 50 gives orange.
        If actual < planned Then
            Return "red"
        ElseIf actual > planned Then
            Return "green"
        ElseIf actual = planned Then
            Return "orange"
        Else
            Return "gray"
        End If
    End Function

    ''' <summary>
    ''' Returns the RAG colour for "Expenditure": red, orange, green or gray
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExpenditureRAG() As String
        Dim dblBudget As Double
        Dim dblExpenditure As Double
        dblBudget = Me.Budget
        dblExpenditure = Me.Expenditure
        ' The colours run the opposite way to PercentageRAG, because spending less than budget is
        ' the good case: budget 100 with expenditure 80 gives green and 120 gives red. An exact
        ' match gives orange, and gray is reached only when a NaN makes every comparison false.
        If dblExpenditure < dblBudget Then
            Return "green"
        ElseIf dblExpenditure > dblBudget Then
            Return "red"
        ElseIf dblExpenditure = dblBudget Then
            Return "orange"
        Else
            Return "gray"
        End If
    End Function

    ''' <summary>
    ''' Delete a list of records
    ''' </summary>
    ''' <param name="Records">A Generic List of IDs to delete</param>
    ''' <remarks></remarks>
    Public Shared Sub Delete(ByRef Records As System.Collections.Generic.List(Of String))
        Dim intCount As Integer
        Dim intI As Integer
        Dim strID As String

        ' An empty list gives 0 To -1, so the loop body never runs and nothing is deleted. The
        ' list is passed ByRef but is only read here.
        intCount = Records.Count - 1
        For intI = 0 To intCount
            strID = Records(intI).ToString
            ' Val reads only the leading digits of the ID, so "12x" targets ID 12 and text with no
            ' leading digits targets ID 0. Each ID is deleted in its own call, so a failure part
            ' way through leaves the earlier rows already deleted.
            SQLCompact.RunQuery("delete from Projects where ID = " & Val(strID), True)
        Next
    End Sub
    ''' <summary>
    ''' Delete a single record seeking by ID
    ''' </summary>
    ''' <param name="StrID">The record ID to seek and delete</param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteByID(ByVal StrID As String)
        ' As in Delete, Val turns text with no leading digits into 0, and "12x" targets ID 12.
        SQLCompact.RunQuery("delete from Projects where ID = " & Val(StrID), True)
    End Sub
    ''' <summary>
    ''' Delete a project history record
    ''' </summary>
    ''' <param name="StrID">The record ID to seek and delete</param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteHistoryByID(ByVal StrID As String)
        ' History IDs are matched as quoted text rather than through Val, in the same way
        ' ReadHistory seeks them with the "text" type. Doubling single quotes keeps an ID
        ' containing an apostrophe inside the string literal.
        SQLCompact.RunQuery("delete from Projects_History where ID = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub
    ''' <summary>
    ''' Delete all records for a source file
    ''' </summary>
    ''' <param name="StrID">The source file whose records are deleted</param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteForFile(ByVal StrID As String)
        ' Every project row imported from the given source file is removed, with the name matched
        ' exactly.
        SQLCompact.RunQuery("delete from [Projects] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub
    ''' <summary>
    ''' Delete all records for a group
    ''' </summary>
    ''' <param name="StrID">The workstream name whose records are deleted</param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteForGroup(ByVal StrID As String)
        ' Rows are matched on the stored WorkstreamName text rather than on WorkstreamID, so a
        ' renamed workstream whose rows still hold the old name is not matched.
        SQLCompact.RunQuery("delete from [Projects] where [WorkstreamName] = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub

    ''' <summary>
    ''' Count the number of records 
    ''' </summary>
    ''' <returns>An integer value of record count</returns>
    ''' <remarks></remarks>
    Public Shared Function Count() As Integer
        ' The DataSet created by New is replaced by the one from OpenDataSet, and only that
        ' returned set is disposed.
        Dim dsSeek As New System.Data.DataSet
        Dim Result As Integer
        dsSeek = SQLCompact.OpenDataSet("select count(ID) as Records from [Projects]")
        ' count(ID) returns one row even for an empty table, so Rows(0) is always present and an
        ' empty table gives 0.
        Result = CInt(dsSeek.Tables(0).Rows(0)("Records"))
        dsSeek.Dispose()
        Return Result
    End Function
    ''' <summary>
    ''' Check if  a record exists
    ''' </summary>
    ''' <param name="sID">The record ID to check</param>
    ''' <returns>A Boolean value indicating the result of the test</returns>
    ''' <remarks></remarks>
    Public Shared Function Exists(ByVal sID As String) As Boolean
        Try
            Return SQLCompact.RecordExists("Projects", "ID", sID, "Long")
        Catch ex As System.Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Retrieve a single record
    ''' </summary>
    ''' <param name="sID">The ID of the record to retrieve</param>
    ''' <remarks>The record has to be selected before data can be modified</remarks>
    Public Sub Read(ByVal sID As String)
        Dim dsSeek As New System.Data.DataSet
        dsSeek = SQLCompact.RecordSeek("Projects", "ID", sID, "*", "Long")
        ' If the seek returns no row, Rows(0) throws, and no field of this object has been changed
        ' at that point. IsNew is cleared only after ReadRow has finished.
        ReadRow(dsSeek.Tables(0).Rows(0))
        IsNew = False
        dsSeek.Dispose()
    End Sub
    ''' <summary>
    ''' Populate class data using a datarow
    ''' </summary>
    ''' <param name="row">A DataRow object (from an open recordset) to populate this class object from</param>
    ''' <remarks></remarks>
    Private Sub ReadRow(ByRef row As DataRow)
        ' Numeric fields go through Val on their text form, so a DBNull or non-numeric value
        ' becomes 0 rather than raising an error.
        ID = Val(row("ID").ToString)
        WorkstreamID = Val(row("WorkstreamID").ToString)
        WorkstreamName = row("WorkstreamName").ToString
        Reference = Val(row("Reference").ToString)
        ' A DBNull date converts to "" through ToString, which is why the empty-string test comes
        ' before any date check.
        If row("ReportingDate").ToString = "" Then
            ReportingDate = Nothing
        Else
            ReportingDate = IIf(IsDate(row("ReportingDate")), CDate(row("ReportingDate")), Nothing)
        End If

        ProjectName = row("ProjectName").ToString
        Description = row("Description").ToString
        Wbs = row("Wbs").ToString
        Predecessor = row("Predecessor").ToString
        Successor = row("Successor").ToString
        If row("PlannedStart").ToString = "" Then
            PlannedStart = Nothing
        Else
            PlannedStart = IIf(IsDate(row("PlannedStart")), CDate(row("PlannedStart")), Nothing)
        End If
        If row("PlannedEnd").ToString = "" Then
            PlannedEnd = Nothing
        Else
            PlannedEnd = IIf(IsDate(row("PlannedEnd")), CDate(row("PlannedEnd")), Nothing)
        End If
        Budget = Val(row("Budget").ToString)
        Expenditure = Val(row("Expenditure").ToString)
        ProjectedExpenditure = Val(row("ProjectedExpenditure").ToString)
        ActualExpenditure = Val(row("ActualExpenditure").ToString)
        Jobs = Val(row("Jobs").ToString)
        PercentageProgress = Val(row("PercentageProgress").ToString)
        PlannedProgress = Val(row("PlannedProgress").ToString)
        ProgressStatus = row("ProgressStatus").ToString
        ReasonsForVariance = row("ReasonsForVariance").ToString
        ImplicationsOfDelays = row("ImplicationsOfDelays").ToString
        IsCriticalPath = row("IsCriticalPath").ToString
        IsMilestone = row("IsMilestone").ToString
        AffectProgress = row("AffectProgress").ToString
        IsActive = row("IsActive").ToString
        PercentageExpenditure = Val(row("PercentageExpenditure").ToString)
        Impact = row("Impact").ToString
        Sponsor = row("Sponsor").ToString
        Black = Val(row("Black").ToString)
        ShortFall = Val(row("ShortFall").ToString)
        White = Val(row("White").ToString)
        Coloured = Val(row("Coloured").ToString)
        Indian = Val(row("Indian").ToString)
        Other = Val(row("Other").ToString)
        Male = Val(row("Male").ToString)
        Female = Val(row("Female").ToString)
        Youth = Val(row("Youth").ToString)
        PWD = Val(row("PWD").ToString)
        KeyChallenges = row("KeyChallenges").ToString
        UnblockingMeasures = row("UnblockingMeasures").ToString
        Longitude = row("Longitude").ToString
        Latitude = row("Latitude").ToString
        LayerID = Val(row("LayerID").ToString)
        LayerName = row("LayerName").ToString
        MapFile = row("MapFile").ToString
        ProgressPerMonthFile = row("ProgressPerMonthFile").ToString
        PrevPicture = row("PrevPicture").ToString
        CurrPicture = row("CurrPicture").ToString
        StatusID = Val(row("StatusID").ToString)
        StatusName = row("StatusName").ToString
        StageID = Val(row("StageID").ToString)
        StageName = row("StageName").ToString
        PercentageImage = row("PercentageImage").ToString
        BudgetImage = row("BudgetImage").ToString
        CategoryID = Val(row("CategoryID").ToString)
        CategoryName = row("CategoryName").ToString
        ReportingYear = Val(row("ReportingYear").ToString)
        PerMonthBudget = row("PerMonthBudget").ToString
        PerMonthPlannedExpenditure = row("PerMonthPlannedExpenditure").ToString
        PerMonthActualExpenditure = row("PerMonthActualExpenditure").ToString
        PerMonthAccumulatedExpenditure = row("PerMonthAccumulatedExpenditure").ToString
        PerMonthPercentageExpenditure = row("PerMonthPercentageExpenditure").ToString
        PerMonthPlannedProgress = row("PerMonthPlannedProgress").ToString
        PerMonthActualProgress = row("PerMonthActualProgress").ToString
        PerMonthExpectedProgress = row("PerMonthExpectedProgress").ToString
        PortfolioID = Val(row("PortfolioID").ToString)
        PortfolioName = row("PortfolioName").ToString
        SourceFile = row("SourceFile").ToString
        CategoryImage = row("CategoryImage").ToString
        CategoryAliasName = row("CategoryAliasName").ToString
        DaysAvailable = Val(row("DaysAvailable").ToString)
        BehindAhead = Val(row("BehindAhead").ToString)
        ExpectedProgress = Val(row("ExpectedProgress").ToString)

    End Sub

    ''' <summary>
    ''' Retrieve a history record
    ''' </summary>
    ''' <param name="sID">The ID of the record to retrieve</param>
    ''' <remarks>The record has to be selected before data can be modified</remarks>
    Public Sub ReadHistory(ByVal sID As String)
        Dim dsSeek As New System.Data.DataSet
        ' Projects_History rows are read into the same fields as a project row through ReadRow, so
        ' both tables must carry every column ReadRow reads.
        dsSeek = SQLCompact.RecordSeek("Projects_History", "ID", sID, "*", "text")
        ReadRow(dsSeek.Tables(0).Rows(0))
        ProjectID = dsSeek.Tables(0).Rows(0).Item("ID").ToString
        ID = Val(dsSeek.Tables(0).Rows(0).Item("ProjectID").ToString)
        IsNew = False
        dsSeek.Dispose()

    End Sub


#Region "FieldList"

    ''' <summary>
    ''' Return a semi colon delimited  string of  ID for a specified ID
    ''' </summary>
    ''' <param name="ID">The ID</param>
    ''' <returns>A semi colon delimited string of  ID </returns>
    ''' <remarks>This member is Shared and can be used without an instance of the class</remarks>
    Public Shared Function IDByID(ByVal ID As Long) As String
        ' The last argument names the type of the match column. Every lookup by ID passes "Long",
        ' whatever type the returned field has. Results are joined with ";", so several matching
        ' rows come back as one delimited string.
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID.ToString, "ID", ";", "Long")
    End Function

    ''' <summary>
    ''' Lookups by ID pass "Long" as the match type, so strID is expected to hold a whole number.
    ''' </summary>
    Public Shared Function CategoryNameByID(ByVal strID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", strID, "CategoryName", ";", "Long")
    End Function


    ''' <summary>
    ''' Return a semi colon delimited string of  ID  for a specified Workstream ID
    ''' </summary>
    ''' <param name="WorkstreamID">The ID</param>
    ''' <returns>A semi colon delimited string of  ID </returns>
    ''' <remarks>This member is Shared and can be used without an instance of the class</remarks>
    Public Shared Function IDByWorkstreamID(ByVal WorkstreamID As Long) As String
        Return SQLCompact.RecordReadToMv("Projects", "WorkstreamID", WorkstreamID.ToString, "ID", ";", "Long")
    End Function

    ''' <summary>
    ''' Return a semi colon delimited string of  ID  for a specified Workstream name
    ''' </summary>
    ''' <param name="WorkstreamName">The ID</param>
    ''' <returns>A semi colon delimited string of  ID </returns>
    ''' <remarks>This member is Shared and can be used without an instance of the class</remarks>
    Public Shared Function IDByWorkstreamName(ByVal WorkstreamName As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "WorkstreamName", WorkstreamName.ToString, "ID", ";", "String")
    End Function

    ''' <summary>
    ''' Return a semi colon delimited string of  ID  for a specified Reference Number
    ''' </summary>
    ''' <param name="Reference">The ID</param>
    ''' <returns>A semi colon delimited string of  ID </returns>
    ''' <remarks>This member is Shared and can be used without an instance of the class</remarks>
    Public Shared Function IDByReference(ByVal Reference As Long) As String
        Return SQLCompact.RecordReadToMv("Projects", "Reference", Reference.ToString, "ID", ";", "Long")
    End Function

    ''' <summary>
    ''' Return a semi colon delimited string of  ID  for a specified Report Date
    ''' </summary>
    ''' <param name="ReportingDate">The ID</param>
    ''' <returns>A semi colon delimited string of  ID </returns>
    ''' <remarks>This member is Shared and can be used without an instance of the class</remarks>
    Public Shared Function IDByReportingDate(ByVal ReportingDate As DateTime) As String
        ' DateTime.ToString uses the current culture, so the text handed on for matching depends
        ' on the server's date settings.
        Return SQLCompact.RecordReadToMv("Projects", "ReportingDate", ReportingDate.ToString, "ID", ";", "Date")
    End Function

    ''' <summary>
    ''' Return a semi colon delimited string of  ID  for a specified ProjectName
    ''' </summary>
    ''' <param name="ProjectName">The ID</param>
    ''' <returns>A semi colon delimited string of  ID </returns>
    ''' <remarks>This member is Shared and can be used without an instance of the class</remarks>
    Public Shared Function IDByProjectName(ByVal ProjectName As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ProjectName", ProjectName.ToString, "ID", ";", "String")
    End Function

    ''' <summary>
    ''' Return a semi colon delimited string of  ID  for a specified Description
    ''' </summary>
    ''' <param name="Description">The ID</param>
    ''' <returns>A semi colon delimited string of  ID </returns>
    ''' <remarks>This member is Shared and can be used without an instance of the class</remarks>
    Public Shared Function IDByDescription(ByVal Description As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "Description", Description.ToString, "ID", ";", "String")
    End Function

    ''' <summary>
    ''' Return a semi colon delimited string of  ID  for a specified WBS Number
    ''' </summary>
    ''' <param name="Wbs">The ID</param>
    ''' <returns>A semi colon delimited string of  ID </returns>
    ''' <remarks>This member is Shared and can be used without an instance of the class</remarks>
    Public Shared Function IDByWbs(ByVal Wbs As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "Wbs", Wbs.ToString, "ID", ";", "String")
    End Function

    ''' <summary>
    ''' Return a semi colon delimited string of  ID  for a specified Predecessor
    ''' </summary>
    ''' <param name="Predecessor">The ID</param>
    ''' <returns>A semi colon delimited string of  ID </returns>
    ''' <remarks>This member is Shared and can be used without an instance of the class</remarks>
    Public Shared Function IDByPredecessor(ByVal Predecessor As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "Predecessor", Predecessor.ToString, "ID", ";", "String")
    End Function

    ''' <summary>
    ''' Return a semi colon delimited string of  ID  for a specified Planned Start Date
    ''' </summary>
    ''' <param name="PlannedStart">The ID</param>
    ''' <returns>A semi colon delimited string of  ID </returns>
    ''' <remarks>This member is Shared and can be used without an instance of the class</remarks>
    Public Shared Function IDByPlannedStart(ByVal PlannedStart As DateTime) As String
        Return SQLCompact.RecordReadToMv("Projects", "PlannedStart", PlannedStart.ToString, "ID", ";", "Date")
    End Function

    ''' <summary>
    ''' Return a semi colon delimited string of  ID  for a specified Planned End Date
    ''' </summary>
    ''' <param name="PlannedEnd">The ID</param>
    ''' <returns>A semi colon delimited string of  ID </returns>
    ''' <remarks>This member is Shared and can be used without an instance of the class</remarks>
    Public Shared Function IDByPlannedEnd(ByVal PlannedEnd As DateTime) As String
        Return SQLCompact.RecordReadToMv("Projects", "PlannedEnd", PlannedEnd.ToString, "ID", ";", "Date")
    End Function

    ''' <summary>
    ''' Return a semi colon delimited string of  ID  for a specified Budget
    ''' </summary>
    ''' <param name="Budget">The ID</param>
    ''' <returns>A semi colon delimited string of  ID </returns>
    ''' <remarks>This member is Shared and can be used without an instance of the class</remarks>
    Public Shared Function IDByBudget(ByVal Budget As Double) As String
        ' Double.ToString also follows the current culture, so a decimal budget may be written
        ' with a comma instead of a point.
        Return SQLCompact.RecordReadToMv("Projects", "Budget", Budget.ToString, "ID", ";", "Double")
    End Function

    ''' <summary>
    ''' Return a semi colon delimited string of  ID  for a specified Expenditure
    ''' </summary>
    ''' <param name="Expenditure">The ID</param>
    ''' <returns>A semi colon delimited string of  ID </returns>
    ''' <remarks>This member is Shared and can be used without an instance of the class</remarks>
    Public Shared Function IDByExpenditure(ByVal Expenditure As Double) As String
        Return SQLCompact.RecordReadToMv("Projects", "Expenditure", Expenditure.ToString, "ID", ";", "Double")
    End Function

    ''' <summary>
    ''' Return a semi colon delimited string of  ID  for a specified Projected Expenditure
    ''' </summary>
    ''' <param name="ProjectedExpenditure">The ID</param>
    ''' <returns>A semi colon delimited string of  ID </returns>
    ''' <remarks>This member is Shared and can be used without an instance of the class</remarks>
    Public Shared Function IDByProjectedExpenditure(ByVal ProjectedExpenditure As Double) As String
        Return SQLCompact.RecordReadToMv("Projects", "ProjectedExpenditure", ProjectedExpenditure.ToString, "ID", ";", "Double")
    End Function

    ''' <summary>
    ''' Return a semi colon delimited string of  ID  for a specified Jobs
    ''' </summary>
    ''' <param name="Jobs">The ID</param>
    ''' <returns>A semi colon delimited string of  ID </returns>
    ''' <remarks>This member is Shared and can be used without an instance of the class</remarks>
    Public Shared Function IDByJobs(ByVal Jobs As Long) As String
        Return SQLCompact.RecordReadToMv("Projects", "Jobs", Jobs.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function ProjectsOfPortfolioWorkstream(ByVal strPortfolio As String, ByVal strWorkstream As String) As System.Collections.Generic.List(Of String)
        Dim strSQL As String

        ' Projects are matched by portfolio and workstream names, not IDs, and are returned in WBS
        ' order. Both names have their single quotes doubled before being placed in the SQL.
        strSQL = "select projectname from projects where workstreamname = '" & Replace(strWorkstream, "'", "''") & "' and portfolioname = '" & Replace(strPortfolio, "'", "''") & "' order by wbs;"
        ' The first argument here is a full query, where IDList passes a table name. The fourth
        ' argument fills the same position that IDList fills from bAddNone.
        Return SQLCompact.TableDistinctList(strSQL, "projectname", "{0}", True, False, ";")

    End Function

    ''' <summary>
    ''' Return a semi colon delimited string of  ID  for a specified Percentage Progress
    ''' </summary>
    ''' <param name="PercentageProgress">The ID</param>
    ''' <returns>A semi colon delimited string of  ID </returns>
    ''' <remarks>This member is Shared and can be used without an instance of the class</remarks>
    Public Shared Function IDByPercentageProgress(ByVal PercentageProgress As Double) As String
        Return SQLCompact.RecordReadToMv("Projects", "PercentageProgress", PercentageProgress.ToString, "ID", ";", "Double")
    End Function

    ''' <summary>
    ''' Return a semi colon delimited string of  ID  for a specified Planned Progress
    ''' </summary>
    ''' <param name="PlannedProgress">The ID</param>
    ''' <returns>A semi colon delimited string of  ID </returns>
    ''' <remarks>This member is Shared and can be used without an instance of the class</remarks>
    Public Shared Function IDByPlannedProgress(ByVal PlannedProgress As Double) As String
        Return SQLCompact.RecordReadToMv("Projects", "PlannedProgress", PlannedProgress.ToString, "ID", ";", "Double")
    End Function

    ''' <summary>
    ''' Return a semi colon delimited string of  ID  for a specified Progress Status
    ''' </summary>
    ''' <param name="ProgressStatus">The ID</param>
    ''' <returns>A semi colon delimited string of  ID </returns>
    ''' <remarks>This member is Shared and can be used without an instance of the class</remarks>
    Public Shared Function IDByProgressStatus(ByVal ProgressStatus As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ProgressStatus", ProgressStatus.ToString, "ID", ";", "String")
    End Function

    ''' <summary>
    ''' Return a semi colon delimited string of  ID  for a specified Reasons For Variance
    ''' </summary>
    ''' <param name="ReasonsForVariance">The ID</param>
    ''' <returns>A semi colon delimited string of  ID </returns>
    ''' <remarks>This member is Shared and can be used without an instance of the class</remarks>
    Public Shared Function IDByReasonsForVariance(ByVal ReasonsForVariance As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ReasonsForVariance", ReasonsForVariance.ToString, "ID", ";", "String")
    End Function

    ''' <summary>
    ''' Return a semi colon delimited string of  ID  for a specified Implications Of Delays
    ''' </summary>
    ''' <param name="ImplicationsOfDelays">The ID</param>
    ''' <returns>A semi colon delimited string of  ID </returns>
    ''' <remarks>This member is Shared and can be used without an instance of the class</remarks>
    Public Shared Function IDByImplicationsOfDelays(ByVal ImplicationsOfDelays As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ImplicationsOfDelays", ImplicationsOfDelays.ToString, "ID", ";", "String")
    End Function

    ''' <summary>
    ''' This overload takes the ID as text and passes it unchanged, while the Long overload above
    ''' converts it with ToString first.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID, "ID", ";", "Long")
    End Function
    Public Shared Function WorkstreamIDByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID, "WorkstreamID", ";", "Long")
    End Function
    Public Shared Function WorkstreamNameByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID, "WorkstreamName", ";", "Long")
    End Function
    Public Shared Function ReferenceByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID, "Reference", ";", "Long")
    End Function
    Public Shared Function ReportingDateByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID, "ReportingDate", ";", "Long")
    End Function
    Public Shared Function ProjectNameByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID, "ProjectName", ";", "Long")
    End Function
    Public Shared Function DescriptionByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID, "Description", ";", "Long")
    End Function
    Public Shared Function WbsByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID, "Wbs", ";", "Long")
    End Function
    Public Shared Function PredecessorByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID, "Predecessor", ";", "Long")
    End Function
    Public Shared Function PlannedStartByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID, "PlannedStart", ";", "Long")
    End Function
    Public Shared Function PlannedEndByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID, "PlannedEnd", ";", "Long")
    End Function
    Public Shared Function BudgetByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID, "Budget", ";", "Long")
    End Function
    Public Shared Function ExpenditureByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID, "Expenditure", ";", "Long")
    End Function
    Public Shared Function ProjectedExpenditureByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID, "ProjectedExpenditure", ";", "Long")
    End Function
    Public Shared Function JobsByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID, "Jobs", ";", "Long")
    End Function
    Public Shared Function PercentageProgressByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID, "PercentageProgress", ";", "Long")
    End Function
    Public Shared Function PlannedProgressByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID, "PlannedProgress", ";", "Long")
    End Function
    Public Shared Function ProgressStatusByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID, "ProgressStatus", ";", "Long")
    End Function
    Public Shared Function ReasonsForVarianceByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID, "ReasonsForVariance", ";", "Long")
    End Function
    Public Shared Function ImplicationsOfDelaysByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Projects", "ID", ID, "ImplicationsOfDelays", ";", "Long")
    End Function

    ''' <summary>
    ''' Get a list of ID values
    ''' </summary>
    ''' <param name="bAddNone">If True a list item "NONE" will be added at the topp of the list with a value of ""</param>
    ''' <returns>Returns a Generic list of strings populated with the ID dataa</returns>
    ''' <remarks></remarks>
    Public Shared Function IDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As System.Collections.Generic.List(Of String)
        ' The list comes from the distinct ID values of the Projects table, formatted with "{0}".
        Return SQLCompact.TableDistinctList("Projects", "ID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

#End Region

End Class
