' Rebuilds the record trees on the progress report page and routes tree clicks and toolbar buttons
' to read, clone, delete and save routines. Each refresh routine copies the portfolio, workstream
' and project names and IDs from stored parameters into page-level fields. It then clears its form
' and tree and queries one table by project ID. Most trees get a folder per distinct reporting
' date, with each record hung under its folder. Record nodes post back with CommandName "id" and
' the record ID, which the NodeCommand handlers pass to a read routine.
Imports System.Data.SqlServerCe
Imports System.Web.Configuration
Imports OfficeWebUI
Imports Kimmo
Imports System.Web.Script.Serialization

Partial Public Class frmProgressReport
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds treeRecommendations in two passes: first one folder per distinct reporting date, then
    ''' one child per recommendation. The folders must exist before the second pass, because each
    ''' child is attached by looking up its parent folder's key. Each child's text is its
    ''' recommended date and title.
    ''' </summary>
    Private Sub RecommendationRefresh()

        Dim sqlTree As String
        Dim dt As DataTable
        Dim i As Integer

        Dim nodeMeeting As FineUI.TreeNode
        Dim nodeScope As FineUI.TreeNode
        Dim nodeDeliverables As FineUI.TreeNode
        Dim nodeRM As FineUI.TreeNode
        Dim nodeChild As FineUI.TreeNode
        Dim nodeMeetingChild As FineUI.TreeNode
        Dim nodeDesiredOutcomes As FineUI.TreeNode
        Dim nodeMKT As FineUI.TreeNode
        Dim nodeInvestment As FineUI.TreeNode,
        nodeLegal As FineUI.TreeNode,
        nodeComms As FineUI.TreeNode

        Dim nodeSV As FineUI.TreeNode
        Dim value As String, strID As String, strReportDate As String
        Dim strTitle As String, strTitleAdmin As String
        Dim strProjectName_Tree As String,
            strPortfolioName_Tree As String,
            strWorkstreamName_Tree As String,
            strProjectID_Tree As String,
            strPortfolioID_Tree As String,
            strWorkstreamID_Tree As String,
        strRowDateRecommended As String,
        strProgress As String

        ' These are page-level fields, so every routine on the page sees the same project context
        ' after this call; of the IDs, only the project ID is used below.
        strPortfolioName = Kimmo.SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = Kimmo.SQLCompact.GetParameter("Workstream")
        strProjectName = Kimmo.SQLCompact.GetParameter("Project")

        strProjectID = Kimmo.SQLCompact.GetParameter("ProjectID")
        strPortfolioID = Kimmo.SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = Kimmo.SQLCompact.GetParameter("WorkstreamID")

        ' The form is reset before the tree is emptied, so no record stays on screen that the
        ' rebuilt tree might not contain.
        RecommendationClear()

        treeRecommendations.Nodes.Clear()

        'add reporting date node
        Dim dtRD As DataTable
        ' Val reads only the leading numeric part of the stored ID and gives 0 for an empty or
        ' non-numeric value, and CLng rounds it, so only a whole number enters the SQL text; for
        ' example "12abc" gives projectid = 12 and "12.7" gives 13.
        dtRD = Kimmo.SQLCompact.OpenDataTable("select distinct reportingdate from recommendations where projectid = " & CLng(Val(strProjectID)) &
                                              " order by reportingdate desc;")

        Dim nodeRP As FineUI.TreeNode
        Dim rowRD As DataRow
        Dim strRD As String, strRowRD As String, strRowTitle As String
        Dim nodeID As FineUI.TreeNode
        ' One root folder per distinct reporting date, added newest first because of the order by.
        For Each rowRD In dtRD.Rows

            strRD = rowRD("reportingdate").ToString
            ' The date goes through ToString and CDate, so the round trip follows the current
            ' culture; a null reporting date would read back as an empty string that CDate cannot
            ' convert, so every row needs one.
            strRD = Format(CDate(strRD), "dd-MMM-yyyy")

            nodeRP = New FineUI.TreeNode
            nodeRP.Text = strRD
            nodeRP.Icon = FineUI.Icon.Folder
            nodeRP.SingleClickExpand = True
            ' The folder key is "rp-" plus the formatted date. If distinct stored values format to
            ' the same day, two folders get the same key.
            nodeRP.NodeID = "rp-" & strRD
            nodeRP.NodeID = nodeRP.NodeID.ToLower
            treeRecommendations.Nodes.Add(nodeRP)

        Next rowRD

        'add the ID
        Dim dt2 As DataTable = Kimmo.SQLCompact.OpenDataTable("select id, daterecommended, title, reportingdate from recommendations " &
                                                              "where projectid = " & CLng(Val(strProjectID)) &
                                                              " order by reportingdate desc, daterecommended desc, title;")

        Dim strRowID As String,
            strRowDiscipline As String,
            strRowDeliverables As String

        Dim rowID As DataRow
        ' Rows come sorted by reporting date, then recommended date descending, then title, and
        ' are appended in that order, so the newest recommendation sits first in its folder.
        For Each rowID In dt2.Rows

            strRowID = rowID("ID").ToString
            strRowRD = rowID("ReportingDate").ToString
            strRowTitle = rowID("title").ToString
            strRowDateRecommended = rowID("daterecommended").ToString

            ' The reporting date is formatted exactly as in the folder loop, so the lookup key is
            ' built from the same text as the folder key.
            strRowRD = Format(CDate(strRowRD), "dd-MMM-yyyy")
            ' A null recommended date reads back as an empty string and is left empty in the text.
            If Len(strRowDateRecommended) > 0 Then strRowDateRecommended = Format(CDate(strRowDateRecommended), "dd-MMM-yyyy")

            ' NodeFind gets the tree and the same "rp-" key that was used to name the folders.
            nodeRP = Kimmo.clsFineUI.TreeView.NodeFind(treeRecommendations, "rp-" & strRowRD)

            ' TypeName returns "Nothing" for a null reference, so this is a null check; a record
            ' whose folder is not found is left out of the tree without any error.
            If TypeName(nodeRP) <> "Nothing" Then
                nodeID = New FineUI.TreeNode
                ' The label is the formatted recommended date, a colon, then the title; a record
                ' with no recommended date shows a label that starts with ": ".
                nodeID.Text = strRowDateRecommended & ": " & strRowTitle
                nodeID.Icon = FineUI.Icon.Folder
                nodeID.SingleClickExpand = True
                ' The "id-" prefix keeps record keys apart from the "rp-" folder keys in the same
                ' tree.
                nodeID.NodeID = "id-" & strRowID
                ' With both postback flags set, a click on the record raises a NodeCommand on the
                ' server rather than only expanding the node.
                nodeID.AutoPostBack = True
                nodeID.EnablePostBack = True
                ' The NodeCommand handlers in this file act only on CommandName "id" and pass
                ' CommandArgument, the record ID, to their read routine.
                nodeID.CommandArgument = strRowID
                nodeID.CommandName = "id"
                nodeRP.Nodes.Add(nodeID)

            End If

        Next rowID
    End Sub
    ''' <summary>
    ''' Builds treeObjectives the same way from the objectives table: folders by reporting date,
    ''' with each child labelled by its due date and objective text.
    ''' </summary>
    Private Sub ObjectiveRefresh()

        Dim sqlTree As String
        Dim dt As DataTable
        Dim i As Integer

        Dim nodeMeeting As FineUI.TreeNode
        Dim nodeScope As FineUI.TreeNode
        Dim nodeDeliverables As FineUI.TreeNode
        Dim nodeRM As FineUI.TreeNode
        Dim nodeChild As FineUI.TreeNode
        Dim nodeMeetingChild As FineUI.TreeNode
        Dim nodeDesiredOutcomes As FineUI.TreeNode
        Dim nodeMKT As FineUI.TreeNode
        Dim nodeInvestment As FineUI.TreeNode,
        nodeLegal As FineUI.TreeNode,
        nodeComms As FineUI.TreeNode

        Dim nodeSV As FineUI.TreeNode
        Dim value As String, strID As String, strReportDate As String
        Dim strTitle As String, strTitleAdmin As String
        Dim strProjectName_Tree As String,
            strPortfolioName_Tree As String,
            strWorkstreamName_Tree As String,
            strProjectID_Tree As String,
            strPortfolioID_Tree As String,
            strWorkstreamID_Tree As String,
        strRowDateRecommended As String,
        strProgress As String

        strPortfolioName = Kimmo.SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = Kimmo.SQLCompact.GetParameter("Workstream")
        strProjectName = Kimmo.SQLCompact.GetParameter("Project")

        strProjectID = Kimmo.SQLCompact.GetParameter("ProjectID")
        strPortfolioID = Kimmo.SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = Kimmo.SQLCompact.GetParameter("WorkstreamID")

        ' Clears the objective form before the tree, as the recommendation refresh does.
        ObjectiveClear()

        treeObjectives.Nodes.Clear()

        'add reporting date node
        Dim dtRD As DataTable
        dtRD = Kimmo.SQLCompact.OpenDataTable("select distinct reportingdate from objectives where projectid = " & CLng(Val(strProjectID)) &
                                              " order by reportingdate desc;")

        Dim nodeRP As FineUI.TreeNode
        Dim rowRD As DataRow
        Dim strRD As String, strRowRD As String, strRowTitle As String
        Dim nodeID As FineUI.TreeNode
        ' One folder per distinct objective reporting date, newest first.
        For Each rowRD In dtRD.Rows

            strRD = rowRD("reportingdate").ToString
            strRD = Format(CDate(strRD), "dd-MMM-yyyy")

            nodeRP = New FineUI.TreeNode
            nodeRP.Text = strRD
            nodeRP.Icon = FineUI.Icon.Folder
            nodeRP.SingleClickExpand = True
            ' Same "rp-" key scheme as the recommendation folders, so the child loop below can
            ' find its parent.
            nodeRP.NodeID = "rp-" & strRD
            nodeRP.NodeID = nodeRP.NodeID.ToLower
            treeObjectives.Nodes.Add(nodeRP)

        Next rowRD

        'add the ID
        Dim dt2 As DataTable = Kimmo.SQLCompact.OpenDataTable("select id, duedate, objective, reportingdate from objectives " &
                                                              "where projectid = " & CLng(Val(strProjectID)) &
                                                              " order by reportingdate desc, duedate desc, objective;")

        Dim strRowID As String,
            strRowDiscipline As String,
            strRowDeliverables As String

        Dim rowID As DataRow
        ' Children arrive by reporting date descending, then due date descending, then objective
        ' text.
        For Each rowID In dt2.Rows

            strRowID = rowID("ID").ToString
            strRowRD = rowID("ReportingDate").ToString
            strRowTitle = rowID("objective").ToString
            ' The due date is held in the variable named for the recommended date, and it becomes
            ' the first part of the node text.
            strRowDateRecommended = rowID("duedate").ToString

            strRowRD = Format(CDate(strRowRD), "dd-MMM-yyyy")
            ' Unlike the recommendation tree, the due date is converted without an empty check, so
            ' each objective row needs a due date for the rebuild to finish.
            strRowDateRecommended = Format(CDate(strRowDateRecommended), "dd-MMM-yyyy")

            nodeRP = Kimmo.clsFineUI.TreeView.NodeFind(treeObjectives, "rp-" & strRowRD)

            ' An objective with no matching folder is skipped.
            If TypeName(nodeRP) <> "Nothing" Then
                nodeID = New FineUI.TreeNode
                nodeID.Text = strRowDateRecommended & ": " & strRowTitle
                nodeID.Icon = FineUI.Icon.Folder
                nodeID.SingleClickExpand = True
                ' Node keys and command values follow the recommendation tree, so the shared "id"
                ' handling works the same way.
                nodeID.NodeID = "id-" & strRowID
                nodeID.AutoPostBack = True
                nodeID.EnablePostBack = True
                nodeID.CommandArgument = strRowID
                nodeID.CommandName = "id"
                nodeRP.Nodes.Add(nodeID)

            End If

        Next rowID

    End Sub
    ''' <summary>
    ''' Builds treeSiteVisits from the site_visits table with the same two-level layout; each child
    ''' is labelled with the date visited and the title.
    ''' </summary>
    Private Sub SiteVisitRefresh()

        Dim sqlTree As String
        Dim dt As DataTable
        Dim i As Integer

        Dim nodeMeeting As FineUI.TreeNode
        Dim nodeScope As FineUI.TreeNode
        Dim nodeDeliverables As FineUI.TreeNode
        Dim nodeRM As FineUI.TreeNode
        Dim nodeChild As FineUI.TreeNode
        Dim nodeMeetingChild As FineUI.TreeNode
        Dim nodeDesiredOutcomes As FineUI.TreeNode
        Dim nodeMKT As FineUI.TreeNode
        Dim nodeInvestment As FineUI.TreeNode,
        nodeLegal As FineUI.TreeNode,
        nodeComms As FineUI.TreeNode

        Dim nodeSV As FineUI.TreeNode
        Dim value As String, strID As String, strReportDate As String
        Dim strTitle As String, strTitleAdmin As String
        Dim strProjectName_Tree As String,
            strPortfolioName_Tree As String,
            strWorkstreamName_Tree As String,
            strProjectID_Tree As String,
            strPortfolioID_Tree As String,
            strWorkstreamID_Tree As String,
        strRowDateRecommended As String,
        strProgress As String

        strPortfolioName = Kimmo.SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = Kimmo.SQLCompact.GetParameter("Workstream")
        strProjectName = Kimmo.SQLCompact.GetParameter("Project")

        strProjectID = Kimmo.SQLCompact.GetParameter("ProjectID")
        strPortfolioID = Kimmo.SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = Kimmo.SQLCompact.GetParameter("WorkstreamID")

        ' Resets the site visit form to a blank new record before the tree is rebuilt.
        SiteVisitClear()

        treeSiteVisits.Nodes.Clear()

        'add reporting date node
        Dim dtRD As DataTable
        dtRD = Kimmo.SQLCompact.OpenDataTable("select distinct reportingdate from site_visits where projectid = " & CLng(Val(strProjectID)) &
                                              " order by reportingdate desc;")

        Dim nodeRP As FineUI.TreeNode
        Dim rowRD As DataRow
        Dim strRD As String, strRowRD As String, strRowTitle As String
        Dim nodeID As FineUI.TreeNode
        ' One folder per distinct site visit reporting date, newest first.
        For Each rowRD In dtRD.Rows

            strRD = rowRD("reportingdate").ToString
            strRD = Format(CDate(strRD), "dd-MMM-yyyy")

            nodeRP = New FineUI.TreeNode
            nodeRP.Text = strRD
            nodeRP.Icon = FineUI.Icon.Folder
            nodeRP.SingleClickExpand = True
            nodeRP.NodeID = "rp-" & strRD
            nodeRP.NodeID = nodeRP.NodeID.ToLower
            treeSiteVisits.Nodes.Add(nodeRP)

        Next rowRD

        'add the ID
        Dim dt2 As DataTable = Kimmo.SQLCompact.OpenDataTable("select id, datevisited, title, reportingdate from site_visits " &
                                                              "where projectid = " & CLng(Val(strProjectID)) &
                                                              " order by reportingdate desc, datevisited desc, title;")

        Dim strRowID As String,
            strRowDiscipline As String,
            strRowDeliverables As String

        Dim rowID As DataRow
        ' Children arrive by reporting date descending, then date visited descending, then title.
        For Each rowID In dt2.Rows

            strRowID = rowID("ID").ToString
            strRowRD = rowID("ReportingDate").ToString
            strRowTitle = rowID("title").ToString
            strRowDateRecommended = rowID("datevisited").ToString

            strRowRD = Format(CDate(strRowRD), "dd-MMM-yyyy")
            ' The date visited is converted without an empty check, so each visit row needs one.
            strRowDateRecommended = Format(CDate(strRowDateRecommended), "dd-MMM-yyyy")

            nodeRP = Kimmo.clsFineUI.TreeView.NodeFind(treeSiteVisits, "rp-" & strRowRD)

            ' Visits whose reporting-date folder is not found are left out.
            If TypeName(nodeRP) <> "Nothing" Then
                nodeID = New FineUI.TreeNode
                nodeID.Text = strRowDateRecommended & ": " & strRowTitle
                nodeID.Icon = FineUI.Icon.Folder
                nodeID.SingleClickExpand = True
                nodeID.NodeID = "id-" & strRowID
                nodeID.AutoPostBack = True
                nodeID.EnablePostBack = True
                nodeID.CommandArgument = strRowID
                nodeID.CommandName = "id"
                nodeRP.Nodes.Add(nodeID)


            End If

        Next rowID
    End Sub


    ''' <summary>
    ''' Builds treePI as a flat list from Projects_History: one root node per history row for the
    ''' project, newest reporting date first, with only that date as its text.
    ''' </summary>
    Private Sub PIRefresh()

        Dim sqlTree As String
        Dim dt As DataTable
        Dim i As Integer

        Dim nodeMeeting As FineUI.TreeNode
        Dim nodeScope As FineUI.TreeNode
        Dim nodeDeliverables As FineUI.TreeNode
        Dim nodeRM As FineUI.TreeNode
        Dim nodeChild As FineUI.TreeNode
        Dim nodeMeetingChild As FineUI.TreeNode
        Dim nodeDesiredOutcomes As FineUI.TreeNode
        Dim nodeMKT As FineUI.TreeNode
        Dim nodeInvestment As FineUI.TreeNode,
        nodeLegal As FineUI.TreeNode,
        nodeComms As FineUI.TreeNode

        Dim nodeSV As FineUI.TreeNode
        Dim value As String, strID As String, strReportDate As String
        Dim strTitle As String, strTitleAdmin As String
        Dim strProjectName_Tree As String,
            strPortfolioName_Tree As String,
            strWorkstreamName_Tree As String,
            strProjectID_Tree As String,
            strPortfolioID_Tree As String,
            strWorkstreamID_Tree As String,
        strDateRecommended As String,
        strProgress As String

        strPortfolioName = Kimmo.SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = Kimmo.SQLCompact.GetParameter("Workstream")
        strProjectName = Kimmo.SQLCompact.GetParameter("Project")

        strProjectID = Kimmo.SQLCompact.GetParameter("ProjectID")
        strPortfolioID = Kimmo.SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = Kimmo.SQLCompact.GetParameter("WorkstreamID")

        ' PIClear runs before the tree is emptied, matching the other refresh routines.
        PIClear()

        treePI.Nodes.Clear()

        'add the child
        Dim dt2 As DataTable = Kimmo.SQLCompact.OpenDataTable("select id, reportingdate from Projects_History " &
                                                              "where projectid = " & CLng(Val(strProjectID)) &
                                                              " order by reportingdate desc;")

        Dim strRowID As String,
            strRowReportingDate As String,
            strRowDeliverables As String

        Dim nodeID As FineUI.TreeNode
        Dim rowID As DataRow
        ' There is no folder level and no NodeID here, so rows that share a reporting date appear
        ' as separate nodes with the same text. Only the CommandArgument tells them apart.
        For Each rowID In dt2.Rows

            strRowReportingDate = rowID("reportingdate").ToString
            strRowID = rowID("id").ToString

            ' A null reporting date in a history row would stop the loop at CDate, because there
            ' is no empty check.
            strRowReportingDate = Format(CDate(strRowReportingDate), "dd-MMM-yyyy")

            nodeID = New FineUI.TreeNode
            nodeID.Text = strRowReportingDate
            nodeID.Icon = FineUI.Icon.Folder
            nodeID.AutoPostBack = True
            nodeID.EnablePostBack = True
            ' The history row ID is the value handed back on click through the "id" command.
            nodeID.CommandArgument = strRowID
            nodeID.CommandName = "id"
            treePI.Nodes.Add(nodeID)

        Next rowID

    End Sub
    ''' <summary>
    ''' Builds treeRisks with date folders from the Risks table. This table's date column is
    ''' reportdate, not reportingdate, and each child is labelled with its ID and title rather than
    ''' a date.
    ''' </summary>
    Private Sub RisksRefresh()

        Dim sqlTree As String
        Dim dt As DataTable
        Dim i As Integer

        Dim nodeMeeting As FineUI.TreeNode
        Dim nodeScope As FineUI.TreeNode
        Dim nodeDeliverables As FineUI.TreeNode
        Dim nodeRM As FineUI.TreeNode
        Dim nodeChild As FineUI.TreeNode
        Dim nodeMeetingChild As FineUI.TreeNode
        Dim nodeDesiredOutcomes As FineUI.TreeNode
        Dim nodeMKT As FineUI.TreeNode
        Dim nodeInvestment As FineUI.TreeNode,
        nodeLegal As FineUI.TreeNode,
        nodeComms As FineUI.TreeNode

        Dim nodeSV As FineUI.TreeNode
        Dim value As String, strID As String, strReportDate As String
        Dim strTitle As String, strTitleAdmin As String
        Dim strProjectName_Tree As String,
            strPortfolioName_Tree As String,
            strWorkstreamName_Tree As String,
            strProjectID_Tree As String,
            strPortfolioID_Tree As String,
            strWorkstreamID_Tree As String,
        strDateRecommended As String,
        strProgress As String

        strPortfolioName = Kimmo.SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = Kimmo.SQLCompact.GetParameter("Workstream")
        strProjectName = Kimmo.SQLCompact.GetParameter("Project")

        strProjectID = Kimmo.SQLCompact.GetParameter("ProjectID")
        strPortfolioID = Kimmo.SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = Kimmo.SQLCompact.GetParameter("WorkstreamID")

        RiskClear()

        treeRisks.Nodes.Clear()

        'add reporting date node
        Dim dtRD As DataTable
        ' Distinct reportdate values give one folder each, newest first.
        dtRD = Kimmo.SQLCompact.OpenDataTable("select distinct reportdate from Risks where projectid = " & CLng(Val(strProjectID)) &
                                              " order by reportdate desc;")

        Dim nodeRP As FineUI.TreeNode
        Dim rowRD As DataRow
        Dim strRD As String

        Dim strRowRD As String
        Dim strRowTitle As String

        For Each rowRD In dtRD.Rows

            strRD = rowRD("reportdate").ToString
            strRD = Format(CDate(strRD), "dd-MMM-yyyy")

            nodeRP = New FineUI.TreeNode
            nodeRP.Text = strRD
            nodeRP.Icon = FineUI.Icon.Folder
            nodeRP.SingleClickExpand = True
            ' Same "rp-" key scheme, so children can be matched by their formatted reportdate.
            nodeRP.NodeID = "rp-" & strRD
            nodeRP.NodeID = nodeRP.NodeID.ToLower
            treeRisks.Nodes.Add(nodeRP)

        Next

        'add the child
        Dim dt2 As DataTable = Kimmo.SQLCompact.OpenDataTable("select id, title, reportdate from risks " &
                                                              "where projectid = " & CLng(Val(strProjectID)) &
                                                              " order by reportdate desc, title;")

        Dim strRowID As String,
            strRowDiscipline As String,
            strRowDeliverables As String

        Dim nodeID As FineUI.TreeNode
        Dim rowID As DataRow
        ' Risks arrive sorted by reportdate descending, then title.
        For Each rowID In dt2.Rows

            strRowID = rowID("ID").ToString
            strRowRD = rowID("ReportDate").ToString
            strRowTitle = rowID("Title").ToString

            strRowRD = Format(CDate(strRowRD), "dd-MMM-yyyy")

            nodeRP = Kimmo.clsFineUI.TreeView.NodeFind(treeRisks, "rp-" & strRowRD)

            If TypeName(nodeRP) <> "Nothing" Then
                nodeID = New FineUI.TreeNode
                ' The label starts with the numeric ID; for example, ID 42 titled Flooding shows
                ' as "42: Flooding".
                nodeID.Text = strRowID & ": " & strRowTitle
                nodeID.Icon = FineUI.Icon.Folder
                nodeID.SingleClickExpand = True
                nodeID.NodeID = "id-" & strRowID
                nodeID.AutoPostBack = True
                nodeID.EnablePostBack = True
                nodeID.CommandArgument = strRowID
                nodeID.CommandName = "id"
                nodeRP.Nodes.Add(nodeID)

            End If
        Next rowID
    End Sub
    ''' <summary>
    ''' Builds treeScope from scope_changes with the same folder-and-child layout as the risks tree;
    ''' children are labelled with their ID and title.
    ''' </summary>
    Private Sub ScopeRefresh()

        Dim sqlTree As String
        Dim dt As DataTable
        Dim i As Integer

        Dim nodeMeeting As FineUI.TreeNode
        Dim nodeScope As FineUI.TreeNode
        Dim nodeDeliverables As FineUI.TreeNode
        Dim nodeRM As FineUI.TreeNode
        Dim nodeChild As FineUI.TreeNode
        Dim nodeMeetingChild As FineUI.TreeNode
        Dim nodeDesiredOutcomes As FineUI.TreeNode
        Dim nodeMKT As FineUI.TreeNode
        Dim nodeInvestment As FineUI.TreeNode,
        nodeLegal As FineUI.TreeNode,
        nodeComms As FineUI.TreeNode

        Dim nodeSV As FineUI.TreeNode
        Dim value As String, strID As String, strReportDate As String
        Dim strTitle As String, strTitleAdmin As String
        Dim strProjectName_Tree As String,
            strPortfolioName_Tree As String,
            strWorkstreamName_Tree As String,
            strProjectID_Tree As String,
            strPortfolioID_Tree As String,
            strWorkstreamID_Tree As String,
        strDateRecommended As String,
        strProgress As String

        strPortfolioName = Kimmo.SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = Kimmo.SQLCompact.GetParameter("Workstream")
        strProjectName = Kimmo.SQLCompact.GetParameter("Project")

        strProjectID = Kimmo.SQLCompact.GetParameter("ProjectID")
        strPortfolioID = Kimmo.SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = Kimmo.SQLCompact.GetParameter("WorkstreamID")

        ScopeClear()

        treeScope.Nodes.Clear()

        'add reporting date node
        Dim dtRD As DataTable
        ' One folder per distinct scope-change reporting date, newest first.
        dtRD = Kimmo.SQLCompact.OpenDataTable("select distinct reportingdate from scope_changes where projectid = " & CLng(Val(strProjectID)) &
                                              " order by reportingdate desc;")

        Dim nodeRP As FineUI.TreeNode
        Dim rowRD As DataRow
        Dim strRD As String

        Dim strRowRD As String
        Dim strRowTitle As String

        For Each rowRD In dtRD.Rows

            strRD = rowRD("reportingdate").ToString
            strRD = Format(CDate(strRD), "dd-MMM-yyyy")

            nodeRP = New FineUI.TreeNode
            nodeRP.Text = strRD
            nodeRP.Icon = FineUI.Icon.Folder
            nodeRP.SingleClickExpand = True
            nodeRP.NodeID = "rp-" & strRD
            nodeRP.NodeID = nodeRP.NodeID.ToLower
            treeScope.Nodes.Add(nodeRP)

        Next rowRD

        'add the child
        Dim dt2 As DataTable = Kimmo.SQLCompact.OpenDataTable("select id, title, reportingdate from scope_changes " &
                                                              "where projectid = " & CLng(Val(strProjectID)) &
                                                              " order by reportingdate desc, title;")

        Dim strRowID As String,
            strRowDiscipline As String,
            strRowDeliverables As String

        Dim nodeID As FineUI.TreeNode
        Dim rowID As DataRow
        ' Scope changes arrive by reporting date descending, then title.
        For Each rowID In dt2.Rows

            strRowID = rowID("ID").ToString
            strRowRD = rowID("ReportingDate").ToString
            strRowTitle = rowID("Title").ToString

            strRowRD = Format(CDate(strRowRD), "dd-MMM-yyyy")

            'nodeRP found
            nodeRP = Kimmo.clsFineUI.TreeView.NodeFind(treeScope, "rp-" & strRowRD)

            ' A scope change with no matching folder is not shown.
            If TypeName(nodeRP) <> "Nothing" Then
                nodeID = New FineUI.TreeNode
                nodeID.Text = strRowID & ": " & strRowTitle
                nodeID.Icon = FineUI.Icon.Folder
                nodeID.SingleClickExpand = True
                nodeID.NodeID = "id-" & strRowID
                nodeID.AutoPostBack = True
                nodeID.EnablePostBack = True
                nodeID.CommandArgument = strRowID
                nodeID.CommandName = "id"
                nodeRP.Nodes.Add(nodeID)

            End If

        Next rowID

    End Sub
    ''' <summary>
    ''' Rebuilds the jobs tree on demand.
    ''' </summary>
    Private Sub btJobsRefresh_Click(sender As Object, e As EventArgs) Handles btJobsRefresh.Click
        JobsRefresh()
    End Sub
    ''' <summary>
    ''' Only the "id" command is handled; any other CommandName on a jobs node is ignored.
    ''' </summary>
    Public Sub treeJobs_NodeCommand(ByVal sender As Object, ByVal e As FineUI.TreeCommandEventArgs) Handles treeJobs.NodeCommand
        Dim strCommand As String, strParameter As String
        strCommand = e.CommandName
        strParameter = e.CommandArgument

        Select Case strCommand

            Case "id"
                JobsRead(strParameter)

        End Select
    End Sub
    ''' <summary>
    ''' The ID box text is passed as it stands, with no length check, so after a form clear the
    ''' clone routine receives "-1".
    ''' </summary>
    Private Sub btJobsClone_Click(sender As Object, e As EventArgs) Handles btJobsClone.Click
        JobsClone(txtJobsID.Text)
    End Sub
    ''' <summary>
    ''' Stores the pending action and record ID as settings, so they outlive the page reload, then
    ''' asks for confirmation. The Yes script reloads the page with action=dc and the screen code in
    ''' the query string.
    ''' </summary>
    Public Sub Delete(strScreen As String, StrID As String)
        Kimmo.clsDL.SaveSetting("action", "delete")
        Kimmo.clsDL.SaveSetting("id", StrID)
        okScript = "window.location.href='frmProgressReport.aspx?action=dc&s=" & strScreen & "';"
        cancelScript = "window.location.href='frmProgressReport.aspx?s=" & strScreen & "';"
        ' The cancel script is replaced with an empty string, so only the Yes choice carries a
        ' navigation.
        cancelScript = ""
        Kimmo.clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
    End Sub
    ''' <summary>
    ''' Deletes the job shown in the form, then rebuilds the jobs tree so the removed node
    ''' disappears.
    ''' </summary>
    Private Sub btJobsDelete_Click(sender As Object, e As EventArgs) Handles btJobsDelete.Click
        ' The length check only blocks an empty box; after a clear the box holds "-1", which
        ' passes, so DeleteByID receives "-1".
        If Len(Me.txtJobsID.Text) > 0 Then
            clsJobs.DeleteByID(Me.txtJobsID.Text)
            JobsRefresh()
        End If

    End Sub
    Private Sub btChallengeClone_Click(sender As Object, e As EventArgs) Handles btChallengeClone.Click
        ChallengesClone(txtChallengeID.Text)
    End Sub
    ''' <summary>
    ''' Same guard as the job delete; the challenges tree is rebuilt afterwards.
    ''' </summary>
    Private Sub btChallengeDelete_Click(sender As Object, e As EventArgs) Handles btChallengeDelete.Click
        If Len(Me.txtChallengeID.Text) > 0 Then
            clsChallenges.DeleteByID(Me.txtChallengeID.Text)
            ChallengesRefresh()
        End If
    End Sub
    ''' <summary>
    ''' Loads the clicked challenge into the form through the "id" command.
    ''' </summary>
    Public Sub treeChallenges_NodeCommand(ByVal sender As Object, ByVal e As FineUI.TreeCommandEventArgs) Handles treeChallenges.NodeCommand
        Dim strCommand As String, strParameter As String
        strCommand = e.CommandName
        strParameter = e.CommandArgument

        Select Case strCommand
            Case "id"
                ChallengesRead(strParameter)
        End Select
    End Sub

    Private Sub btChallengeRefresh_Click(sender As Object, e As EventArgs) Handles btChallengeRefresh.Click
        ChallengesRefresh()
    End Sub
    Private Sub btScopeRefresh_Click(sender As Object, e As EventArgs) Handles btScopeRefresh.Click
        ScopeRefresh()
    End Sub
    ''' <summary>
    ''' Deletes the scope change in the form when its ID box is not empty, then rebuilds the scope
    ''' tree with folders and children.
    ''' </summary>
    Private Sub btScopeDelete_Click(sender As Object, e As EventArgs) Handles btScopeDelete.Click
        If Len(Me.txtScopeID.Text) > 0 Then
            clsScopeChanges.DeleteByID(Me.txtScopeID.Text)
            ScopeRefresh()
        End If
    End Sub
    ''' <summary>
    ''' ScopeRead receives the ID placed in CommandArgument by ScopeRefresh.
    ''' </summary>
    Public Sub treeScope_NodeCommand(ByVal sender As Object, ByVal e As FineUI.TreeCommandEventArgs) Handles treeScope.NodeCommand
        Dim strCommand As String, strParameter As String
        strCommand = e.CommandName
        strParameter = e.CommandArgument

        Select Case strCommand
            Case "id"
                ScopeRead(strParameter)
        End Select
    End Sub

    Private Sub btScopeClone_Click(sender As Object, e As EventArgs) Handles btScopeClone.Click
        ScopeClone(txtScopeID.Text)
    End Sub


    ''' <summary>
    ''' The risk ID box text goes to the clone routine unchecked.
    ''' </summary>
    Private Sub btRiskClone_Click(sender As Object, e As EventArgs) Handles btRiskClone.Click
        RisksClone(txtRiskID.Text)
    End Sub
    ''' <summary>
    ''' RiskRead receives the risk ID set as CommandArgument in RisksRefresh.
    ''' </summary>
    Public Sub treeRisks_NodeCommand(ByVal sender As Object, ByVal e As FineUI.TreeCommandEventArgs) Handles treeRisks.NodeCommand
        Dim strCommand As String, strParameter As String
        strCommand = e.CommandName
        strParameter = e.CommandArgument

        Select Case strCommand
            Case "id"
                RiskRead(strParameter)
        End Select
    End Sub

    ''' <summary>
    ''' Deletes the risk in the form, then rebuilds the risk tree.
    ''' </summary>
    Private Sub btRiskDelete_Click(sender As Object, e As EventArgs) Handles btRiskDelete.Click
        If Len(Me.txtRiskID.Text) > 0 Then
            clsRisks.DeleteByID(Me.txtRiskID.Text)
            RisksRefresh()
        End If
    End Sub
    Private Sub btRiskRefresh_Click(sender As Object, e As EventArgs) Handles btRiskRefresh.Click
        RisksRefresh()
    End Sub

    ''' <summary>
    ''' Loads the clicked meeting into the form through the "id" command.
    ''' </summary>
    Public Sub treeMeetings_NodeCommand(ByVal sender As Object, ByVal e As FineUI.TreeCommandEventArgs) Handles treeMeetings.NodeCommand
        Dim strCommand As String, strParameter As String
        strCommand = e.CommandName
        strParameter = e.CommandArgument

        Select Case strCommand
            Case "id"
                MeetingRead(strParameter)
        End Select
    End Sub

    ''' <summary>
    ''' Resets the meeting form to a new record: ID "-1", reporting date today, and all other fields
    ''' blank or unchecked.
    ''' </summary>
    Protected Sub MeetingClear()
        'clear all objects in the page
        Me.txtMeetingID.Text = "-1"
        ' Today.Date is assigned to the Text property, so it is converted to a string in the
        ' current culture's format. SiteVisitClear sets SelectedDate instead.
        Me.dpkMeetingReportingDate.Text = Today.Date
        Me.txtMeetingName.Text = ""
        Me.dpkMeetingDate.Text = ""
        Me.txtMeetingLocation.Text = ""
        Me.chkMeetingHeld.Checked = False
        Me.dpkMeetingPostponedTo.Text = ""

    End Sub
    Private Sub btMeetingNew_Click(sender As Object, e As EventArgs) Handles btMeetingNew.Click
        MeetingClear()
    End Sub
    ''' <summary>
    ''' Builds a clsMeetingsHeld from the form and the stored project context, saves it, and stores
    ''' its ID under the "id" setting for the caller to reopen.
    ''' </summary>
    Private Sub MeetingSave()

        Dim meeting As clsMeetingsHeld
        strPortfolioName = Kimmo.SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = Kimmo.SQLCompact.GetParameter("Workstream")
        strProjectName = Kimmo.SQLCompact.GetParameter("Project")

        strProjectID = Kimmo.SQLCompact.GetParameter("ProjectID")
        strPortfolioID = Kimmo.SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = Kimmo.SQLCompact.GetParameter("WorkstreamID")

        ' The action parameter is lowercased, so "Edit" and "EDIT" both match; only "edit" turns
        ' IsNew off, and any other value keeps the object's default.
        strAction = Microsoft.VisualBasic.LCase(Kimmo.clsDL.GetParameter("action"))

        meeting = New clsMeetingsHeld

        With meeting
            If strAction = "edit" Then
                .IsNew = False
            End If
            ' Val turns the "-1" left by MeetingClear into -1 and an empty box into 0.
            .ID = Microsoft.VisualBasic.Val(Me.txtMeetingID.Text)
            .PortfolioID = Microsoft.VisualBasic.Val(strPortfolioID)
            .PortfolioName = strPortfolioName
            .WorkstreamID = Microsoft.VisualBasic.Val(strWorkstreamID)
            .WorkstreamName = strWorkstreamName
            .ProjectID = Microsoft.VisualBasic.Val(strProjectID)
            .ProjectName = strProjectName
            .MeetingName = Me.txtMeetingName.Text
            ' IIf evaluates both branches and gives Nothing when the picker holds no valid date;
            ' the same pattern is used for the reporting date and the postponed date.
            .MeetingDate = IIf(IsDate(Me.dpkMeetingDate.SelectedDate), Me.dpkMeetingDate.SelectedDate, Nothing)
            .ReportingDate = IIf(IsDate(Me.dpkMeetingReportingDate.SelectedDate), Me.dpkMeetingReportingDate.SelectedDate, Nothing)
            .Location = Kimmo.clsDL.ProperCase(Me.txtMeetingLocation.Text, "\")
            ' The held check box is stored as "Y" or "N".
            .MeetingHeld = IIf(chkMeetingHeld.Checked, "Y", "N")
            .PostponedTo = IIf(IsDate(dpkMeetingPostponedTo.SelectedDate), dpkMeetingPostponedTo.SelectedDate, Nothing)
            .Save()
        End With

        ' The ID is read after Save and stored so the click handler can reopen the record that was
        ' just written.
        Kimmo.clsDL.SaveSetting("id", meeting.ID)

    End Sub
    ''' <summary>
    ''' Saves, rebuilds the meetings tree, then reads the saved record back through the stored "id"
    ''' setting. Reading last puts the record back into the form after the tree rebuild.
    ''' </summary>
    Private Sub btMeetingSave_Click(sender As Object, e As EventArgs) Handles btMeetingSave.Click
        MeetingSave()
        MeetingsRefresh()
        MeetingRead(Kimmo.clsDL.ReadSetting("id"))
    End Sub
    ''' <summary>
    ''' The meeting ID box text goes to the clone routine as it stands.
    ''' </summary>
    Private Sub btMeetingClone_Click(sender As Object, e As EventArgs) Handles btMeetingClone.Click
        MeetingClone(txtMeetingID.Text)
    End Sub
    Private Sub btMeetingRefresh_Click(sender As Object, e As EventArgs) Handles btMeetingRefresh.Click
        MeetingsRefresh()
    End Sub
    ''' <summary>
    ''' Deletes the meeting in the form when the ID box is not empty, then rebuilds the meetings
    ''' tree.
    ''' </summary>
    Private Sub btMeetingDelete_Click(sender As Object, e As EventArgs) Handles btMeetingDelete.Click
        If Len(Me.txtMeetingID.Text) > 0 Then
            clsMeetingsHeld.DeleteByID(Me.txtMeetingID.Text)
            MeetingsRefresh()
        End If
    End Sub

    ''' <summary>
    ''' Resets the site visit form to a new record: ID "-1", both the reporting date and the visit
    ''' date set to today, and the text fields blank.
    ''' </summary>
    Private Sub SiteVisitClear()
        'clear all objects in the page
        Me.txtSiteVisitID.Text = "-1"
        Me.dpkSiteVisitReportingDate.SelectedDate = Today.Date
        Me.dpkSiteVisitDateVisited.SelectedDate = Today.Date

        Me.txtSiteVisitTitle.Text = ""
        Me.txtSiteVisitFindings.Text = ""
        Me.txtSiteVisitUndertakenBy.Text = ""

    End Sub
    Private Sub btSiteVisitNew_Click(sender As Object, e As EventArgs) Handles btSiteVisitNew.Click
        SiteVisitClear()
    End Sub

End Class
