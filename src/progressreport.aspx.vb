' Lets users enter and browse progress-report records for the portfolio, workstream and project
' held in shared parameters: scope changes, risks, jobs, challenges, executive summaries,
' photographs and meetings. Each Refresh method reloads the context values from SQLCompact and
' rebuilds a two-level tree, with report dates as parents and record IDs as children. Each Read
' method stores the chosen id and an "edit" action through clsDL and fills the form. Save handlers
' write the form, store the new id in the "id" setting, rebuild the tree, then read that id back.
Imports System.Data
Imports Kimmo
Imports FineUI
Partial Public Class frmProgressReport
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Declared WithEvents so the page can handle events raised by these trees.
    ''' </summary>
    Protected WithEvents treeES As Global.FineUI.Tree
    Protected WithEvents treeJobs As Global.FineUI.Tree

    ''' <summary>
    ''' Rebuilds a clsScopeChanges object from the form and context parameters, then saves it. The
    ''' context names and IDs are re-read here instead of relying on an earlier refresh.
    ''' </summary>
    Private Sub ScopeSave()
        strPortfolioName = SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = SQLCompact.GetParameter("Workstream")
        strProjectName = SQLCompact.GetParameter("Project")
        strProjectID = SQLCompact.GetParameter("ProjectID")
        strPortfolioID = SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = SQLCompact.GetParameter("WorkstreamID")
        strAction = LCase(clsDL.GetParameter("action"))

        Dim x As New clsScopeChanges
        With x
            ' Only the "edit" action marks the record as existing; any other action leaves IsNew
            ' at the class default.
            If strAction = "edit" Then .IsNew = False
            ' Val turns text into a number, stopping at the first character that is not numeric:
            ' "-1" gives -1, "12abc" gives 12, and blank or non-numeric text gives 0.
            .ID = Val(txtScopeID.Text)
            .PortfolioID = Val(strPortfolioID)
            .PortfolioName = strPortfolioName
            .WorkstreamID = Val(strWorkstreamID)
            .WorkstreamName = strWorkstreamName
            .ProjectID = Val(strProjectID)
            .ProjectName = strProjectName
            ' A picker without a valid date is stored as Nothing instead of a date.
            .ReportingDate = IIf(IsDate(dpkScopeReportingDate.SelectedDate), dpkScopeReportingDate.SelectedDate, Nothing)
            .Title = txtScopeTitle.Text
            .Description = txtScopeDescription.Text
            .ReasonsForScope = txtReasonsForScope.Text
            .RequestedByName = cboScopeRequestedByName.SelectedValue
            ' The person's ID is found from the full name shown in the combo; Val returns 0 if the
            ' lookup gives nothing numeric.
            .RequestedByID = Val(clsPeople.IDByFullName(cboScopeRequestedByName.SelectedValue))
            .DateRequested = IIf(IsDate(dpkScopeDateRequested.SelectedDate), dpkScopeDateRequested.SelectedDate, Nothing)
            .CostImplications = txtScopeCostImplications.Text
            .TimeImplications = txtScopeTimeImplications.Text
            .Implications = txtScopeImplications.Text
            .ApprovalStageName = cboScopeApprovalName.SelectedValue
            .ApprovalStageID = Val(clsApprovalStatus.IDByDescription(cboScopeApprovalName.SelectedValue))
            .ApprovalDate = IIf(IsDate(dpkScopeApprovalDate.SelectedDate), dpkScopeApprovalDate.SelectedDate, Nothing)
            ' The checkbox is stored as the text flags "Y" or "N", which ScopeRead turns back into
            ' a checkbox state.
            .Implemented = IIf(chkScopeImplemented.Checked, "Y", "N")
            .Save()
        End With
        ' Keeps the ID after Save so btScopeSave_Click can reload this same record.
        clsDL.SaveSetting("id", x.ID)
    End Sub
    ''' <summary>
    ''' Sets "id" and "action" before checking strID, so an empty ID still leaves the action as
    ''' "edit" and shows a cleared form.
    ''' </summary>
    Private Sub ScopeRead(ByVal strID As String)
        clsDL.SetParameter("id", strID)
        clsDL.SetParameter("action", "edit")

        ScopeClear()
        If Len(strID) = 0 Then Exit Sub
        Dim x As New clsScopeChanges
        ' The record is read by its ID, and each field is copied back into the matching control.
        x.Read(strID)
        With x
            txtScopeID.Text = .ID.ToString
            dpkScopeReportingDate.SelectedDate = IIf(IsDate(.ReportingDate), .ReportingDate, Nothing)
            txtScopeTitle.Text = .Title.ToString
            txtScopeDescription.Text = .Description.ToString
            txtReasonsForScope.Text = .ReasonsForScope.ToString
            cboScopeRequestedByName.SelectedValue = .RequestedByName.ToString
            dpkScopeDateRequested.SelectedDate = IIf(IsDate(.DateRequested), .DateRequested, Nothing)
            txtScopeCostImplications.Text = .CostImplications.ToString
            txtScopeTimeImplications.Text = .TimeImplications.ToString
            txtScopeImplications.Text = .Implications.ToString
            cboScopeApprovalName.SelectedValue = .ApprovalStageName.ToString
            dpkScopeApprovalDate.SelectedDate = IIf(IsDate(.ApprovalDate), .ApprovalDate, Nothing)
            ' Only the exact value "Y" ticks the box; any other value, including "N", clears it.
            chkScopeImplemented.Checked = IIf(.Implemented = "Y", True, False)
        End With

    End Sub
    ''' <summary>
    ''' Clears the scope form and puts -1 in the ID box, which ScopeSave passes to the record's ID
    ''' through Val.
    ''' </summary>
    Private Sub btScopeNew_Click(sender As Object, e As EventArgs) Handles btScopeNew.Click
        ScopeClear()
        txtScopeID.Text = "-1"
    End Sub
    ''' <summary>
    ''' Order matters: the save must store its ID in the "id" setting before ScopeRead fetches it,
    ''' and the tree is rebuilt in between so it includes the saved record.
    ''' </summary>
    Private Sub btScopeSave_Click(sender As Object, e As EventArgs) Handles btScopeSave.Click
        ScopeSave()
        ScopeRefresh()
        ScopeRead(clsDL.ReadSetting("id"))
    End Sub
    ''' <summary>
    ''' Same pattern as the scope New button: the risk form is cleared and the ID box is set to -1.
    ''' </summary>
    Private Sub btRiskNew_Click(sender As Object, e As EventArgs) Handles btRiskNew.Click
        RiskClear()
        txtRiskID.Text = "-1"
    End Sub
    ''' <summary>
    ''' Saves the risk, rebuilds the risk list, then reloads the record whose ID was stored in the
    ''' "id" setting.
    ''' </summary>
    Private Sub btRiskSave_Click(sender As Object, e As EventArgs) Handles btRiskSave.Click
        RiskSave()
        RisksRefresh()
        RiskRead(clsDL.ReadSetting("id"))
    End Sub
    ''' <summary>
    ''' Builds the jobs tree for the current project in two passes over the jobs table.
    ''' </summary>
    Private Sub JobsRefresh()
        strPortfolioName = SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = SQLCompact.GetParameter("Workstream")
        strProjectName = SQLCompact.GetParameter("Project")
        strProjectID = SQLCompact.GetParameter("ProjectID")
        strPortfolioID = SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = SQLCompact.GetParameter("WorkstreamID")

        JobsClear()
        treeJobs.Nodes.Clear()

        ' First pass: one top-level node per distinct reporting date, newest first. CLng(Val(...))
        ' puts only a whole number into the query text, and an empty project ID becomes 0.
        Dim dt As DataTable = SQLCompact.OpenDataTable("select distinct reportingdate from jobs where projectid = " & CLng(Val(strProjectID)) & " order by reportingdate desc;")
        For Each dr As DataRow In dt.Rows
            Dim strText = dr("ReportingDate").ToString
            ' Every row needs a date here, because CDate raises an error on an empty or
            ' unparseable value. The display format is day, short month name and four-digit year.
            strText = Format(CDate(strText), "dd-MMM-yyyy")
            Dim nodx As New TreeNode
            nodx.Text = strText
            nodx.Icon = 883
            nodx.SingleClickExpand = True
            nodx.NodeID = "rp-" & strText
            ' Parent node IDs are "rp-" plus the formatted date, converted to lower case.
            nodx.NodeID = nodx.NodeID.ToLower
            treeJobs.Nodes.Add(nodx)
        Next

        ' Second pass: every job row becomes a child of its date node. Children are added in query
        ' order, so the newest dates come first.
        Dim dtP As DataTable = SQLCompact.OpenDataTable("select id, reportingdate from jobs where projectid = " & CLng(Val(strProjectID)) & " order by reportingdate desc;")
        For Each dr As DataRow In dtP.Rows
            Dim strID = dr("ID").ToString
            Dim strText = dr("ReportingDate").ToString
            strText = Format(CDate(strText), "dd-MMM-yyyy")

            ' Looks up the parent by "rp-" plus the formatted date; TypeName returns "Nothing"
            ' when no node was found, and that row is then skipped.
            Dim nod As FineUI.TreeNode = clsFineUI.TreeView.NodeFind(treeJobs, "rp-" & strText)
            If TypeName(nod) <> "Nothing" Then
                Dim nodx As New TreeNode
                nodx.Text = strID
                nodx.Icon = 883
                nodx.SingleClickExpand = True
                nodx.NodeID = "id-" & strID
                ' Each child posts back when clicked, with CommandName "id" and the row's ID as
                ' CommandArgument, so the server side receives the selected record.
                nodx.AutoPostBack = True
                nodx.EnablePostBack = True
                nodx.CommandArgument = strID
                nodx.CommandName = "id"
                nod.Nodes.Add(nodx)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Builds the challenges tree in the same two passes as JobsRefresh; here the date column is
    ''' reportdate.
    ''' </summary>
    Private Sub ChallengesRefresh()
        strPortfolioName = SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = SQLCompact.GetParameter("Workstream")
        strProjectName = SQLCompact.GetParameter("Project")
        strProjectID = SQLCompact.GetParameter("ProjectID")
        strPortfolioID = SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = SQLCompact.GetParameter("WorkstreamID")

        ChallengesClear()
        treeChallenges.Nodes.Clear()

        Dim dt As DataTable = SQLCompact.OpenDataTable("select distinct reportdate from challenges where projectid = " & CLng(Val(strProjectID)) & " order by reportdate desc;")
        For Each dr As DataRow In dt.Rows
            Dim strText = dr("reportdate").ToString
            strText = Format(CDate(strText), "dd-MMM-yyyy")
            Dim nodx As New TreeNode
            nodx.Text = strText
            nodx.Icon = 883
            nodx.SingleClickExpand = True
            nodx.NodeID = "rp-" & strText
            nodx.NodeID = nodx.NodeID.ToLower
            treeChallenges.Nodes.Add(nodx)
        Next

        ' Within a report date the children are sorted by title and labelled as ID, a colon and
        ' the title.
        Dim dtP As DataTable = SQLCompact.OpenDataTable("select id, title, reportdate from challenges where projectid = " & CLng(Val(strProjectID)) & " order by reportdate desc, title;")
        For Each dr As DataRow In dtP.Rows
            Dim strID = dr("ID").ToString
            Dim strReportDate = dr("ReportDate").ToString
            Dim strTitle = dr("Title").ToString
            strReportDate = Format(CDate(strReportDate), "dd-MMM-yyyy")

            Dim nod As FineUI.TreeNode = clsFineUI.TreeView.NodeFind(treeChallenges, "rp-" & strReportDate)
            If TypeName(nod) <> "Nothing" Then
                Dim nodx As New TreeNode
                nodx.Text = strID & ": " & strTitle
                nodx.Icon = 883
                nodx.SingleClickExpand = True
                nodx.NodeID = "id-" & strID
                nodx.AutoPostBack = True
                nodx.EnablePostBack = True
                nodx.CommandArgument = strID
                nodx.CommandName = "id"
                nod.Nodes.Add(nodx)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds the executive summary tree like JobsRefresh, but filtered by workstream ID rather
    ''' than project ID, so all projects in the workstream share it.
    ''' </summary>
    Private Sub ESRefresh()
        strPortfolioName = SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = SQLCompact.GetParameter("Workstream")
        strProjectName = SQLCompact.GetParameter("Project")
        strProjectID = SQLCompact.GetParameter("ProjectID")
        strPortfolioID = SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = SQLCompact.GetParameter("WorkstreamID")

        ESClear()
        treeES.Nodes.Clear()

        Dim dt As DataTable = SQLCompact.OpenDataTable("select distinct reportingdate from Executive_Summary where workstreamid = " & CLng(Val(strWorkstreamID)) & " order by reportingdate desc;")
        For Each dr As DataRow In dt.Rows
            Dim strText = dr("reportingdate").ToString
            strText = Format(CDate(strText), "dd-MMM-yyyy")
            Dim nodx As New TreeNode
            nodx.Text = strText
            nodx.Icon = 883
            nodx.SingleClickExpand = True
            nodx.NodeID = "rp-" & strText
            nodx.NodeID = nodx.NodeID.ToLower
            treeES.Nodes.Add(nodx)
        Next

        ' Child labels are the bare record IDs.
        Dim dtP As DataTable = SQLCompact.OpenDataTable("select id, reportingdate from Executive_Summary where workstreamid = " & CLng(Val(strWorkstreamID)) & " order by reportingdate desc;")
        For Each dr As DataRow In dtP.Rows
            Dim strID = dr("ID").ToString
            Dim strText = dr("reportingdate").ToString
            strText = Format(CDate(strText), "dd-MMM-yyyy")

            Dim nod As FineUI.TreeNode = clsFineUI.TreeView.NodeFind(treeES, "rp-" & strText)
            If TypeName(nod) <> "Nothing" Then
                Dim nodx As New TreeNode
                nodx.Text = strID
                nodx.Icon = 883
                nodx.SingleClickExpand = True
                nodx.NodeID = "id-" & strID
                nodx.AutoPostBack = True
                nodx.EnablePostBack = True
                nodx.CommandArgument = strID
                nodx.CommandName = "id"
                nod.Nodes.Add(nodx)
            End If
        Next

    End Sub


    ''' <summary>
    ''' Loads a meeting record into the meeting form, following the same steps as ScopeRead: the id
    ''' and "edit" action are stored first, the form is cleared, and an empty ID stops there.
    ''' </summary>
    Private Sub MeetingRead(ByVal strID As String)
        clsDL.SetParameter("id", strID)
        clsDL.SetParameter("action", "edit")

        MeetingClear()
        If Len(strID) = 0 Then Exit Sub
        Dim x As New clsMeetingsHeld
        x.Read(strID)
        With x
            txtMeetingID.Text = .ID.ToString
            txtMeetingName.Text = .MeetingName.ToString
            dpkMeetingDate.SelectedDate = IIf(IsDate(.MeetingDate), .MeetingDate, Nothing)
            dpkMeetingReportingDate.SelectedDate = IIf(IsDate(.ReportingDate), .ReportingDate, Nothing)
            txtMeetingLocation.Text = .Location.ToString
            ' The held checkbox is ticked only when the stored flag is exactly "Y".
            chkMeetingHeld.Checked = IIf(.MeetingHeld = "Y", True, False)
            dpkMeetingPostponedTo.SelectedDate = IIf(IsDate(.PostponedTo), .PostponedTo, Nothing)
        End With

    End Sub
    ''' <summary>
    ''' Builds the photographs tree for the current project, grouping the photos under
    ''' reporting-date nodes.
    ''' </summary>
    Private Sub PhotoRefresh()
        strPortfolioName = SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = SQLCompact.GetParameter("Workstream")
        strProjectName = SQLCompact.GetParameter("Project")
        strProjectID = SQLCompact.GetParameter("ProjectID")
        strPortfolioID = SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = SQLCompact.GetParameter("WorkstreamID")

        PhotoClear()
        treePhotographs.Nodes.Clear()

        Dim dt As DataTable = SQLCompact.OpenDataTable("select distinct reportingdate from photographs where projectid = " & CLng(Val(strProjectID)) & " order by reportingdate desc;")
        For Each dr As DataRow In dt.Rows
            Dim strText = dr("reportingdate").ToString
            strText = Format(CDate(strText), "dd-MMM-yyyy")
            Dim nodx As New TreeNode
            nodx.Text = strText
            nodx.Icon = 883
            nodx.SingleClickExpand = True
            nodx.NodeID = "rp-" & strText
            nodx.NodeID = nodx.NodeID.ToLower
            treePhotographs.Nodes.Add(nodx)
        Next

        ' Children are sorted by date taken, newest first, and then by title. Because datetaken
        ' also goes through CDate, every photo row needs a valid date taken.
        Dim dtP As DataTable = SQLCompact.OpenDataTable("select id, datetaken, title, reportingdate from photographs where projectid = " & CLng(Val(strProjectID)) & " order by reportingdate desc, datetaken desc, title;")
        For Each dr As DataRow In dtP.Rows
            Dim strID = dr("ID").ToString
            Dim strReportingDate = dr("ReportingDate").ToString
            Dim strTitle = dr("title").ToString
            Dim strDateTaken = dr("datetaken").ToString
            strReportingDate = Format(CDate(strReportingDate), "dd-MMM-yyyy")
            strDateTaken = Format(CDate(strDateTaken), "dd-MMM-yyyy")

            Dim nod As FineUI.TreeNode = clsFineUI.TreeView.NodeFind(treePhotographs, "rp-" & strReportingDate)
            If TypeName(nod) <> "Nothing" Then
                Dim nodx As New TreeNode
                ' The label shows the date taken and the title; the ID is carried in NodeID and
                ' CommandArgument.
                nodx.Text = strDateTaken & ": " & strTitle
                nodx.Icon = 883
                nodx.SingleClickExpand = True
                nodx.NodeID = "id-" & strID
                nodx.AutoPostBack = True
                nodx.EnablePostBack = True
                nodx.CommandArgument = strID
                nodx.CommandName = "id"
                nod.Nodes.Add(nodx)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Builds the meetings tree under reporting-date nodes, using the same two-pass pattern as the
    ''' other Refresh methods.
    ''' </summary>
    Private Sub MeetingsRefresh()
        strPortfolioName = SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = SQLCompact.GetParameter("Workstream")
        strProjectName = SQLCompact.GetParameter("Project")
        strProjectID = SQLCompact.GetParameter("ProjectID")
        strPortfolioID = SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = SQLCompact.GetParameter("WorkstreamID")

        MeetingClear()
        treeMeetings.Nodes.Clear()

        Dim dt As DataTable = SQLCompact.OpenDataTable("select distinct reportingdate from meetings_held where projectid = " & CLng(Val(strProjectID)) & " order by reportingdate desc;")
        For Each dr As DataRow In dt.Rows
            Dim strText = dr("reportingdate").ToString
            strText = Format(CDate(strText), "dd-MMM-yyyy")
            Dim nodx As New TreeNode
            nodx.Text = strText
            nodx.Icon = 883
            nodx.SingleClickExpand = True
            nodx.NodeID = "rp-" & strText
            nodx.NodeID = nodx.NodeID.ToLower
            treeMeetings.Nodes.Add(nodx)
        Next

        ' Within a reporting date, meetings are ordered by meeting date, newest first, then by
        ' name. Each child is labelled with its formatted meeting date and name.
        Dim dtP As DataTable = SQLCompact.OpenDataTable("select id, meetingdate, meetingname, reportingdate from meetings_held where projectid = " & CLng(Val(strProjectID)) & " order by reportingdate desc, meetingdate desc, meetingname;")
        For Each dr As DataRow In dtP.Rows
            Dim strID = dr("ID").ToString
            Dim strReportingDate = dr("ReportingDate").ToString
            Dim strMeetingName = dr("meetingname").ToString
            Dim strMeetingDate = dr("meetingdate").ToString
            strReportingDate = Format(CDate(strReportingDate), "dd-MMM-yyyy")
            strMeetingDate = Format(CDate(strMeetingDate), "dd-MMM-yyyy")

            Dim nod As FineUI.TreeNode = clsFineUI.TreeView.NodeFind(treeMeetings, "rp-" & strReportingDate)
            If TypeName(nod) <> "Nothing" Then
                Dim nodx As New TreeNode
                nodx.Text = strMeetingDate & ": " & strMeetingName
                nodx.Icon = 883
                nodx.SingleClickExpand = True
                nodx.NodeID = "id-" & strID
                nodx.AutoPostBack = True
                nodx.EnablePostBack = True
                nodx.CommandArgument = strID
                nodx.CommandName = "id"
                nod.Nodes.Add(nodx)
            End If
        Next

    End Sub

End Class
