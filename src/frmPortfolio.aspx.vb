Imports Kimmo
Imports FineUI

Partial Public Class frmPortfolio
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Holds the record id. On a first visit it comes from the "id" query value. Later handlers
    ''' overwrite it with the selected grid id(s) or the id shown in the edit form.
    ''' </summary>
    Private StrID As String
    ''' <summary>
    ''' Holds the lower-cased "action" query value, cleared when clsDL.DeleteUnconfirmed returns
    ''' True for it. Save does not use this query value; it overwrites the field with the stored
    ''' "action" setting.
    ''' </summary>
    Private StrAction As String
    ''' <summary>
    ''' Set only for the "search" action, from the "searchfor" query value, and used to filter the
    ''' grid on Description.
    ''' </summary>
    Private StrSearchFor As String

    ''' <summary>
    ''' The toolbar controls are built at runtime in Page_Load. WithEvents lets the Handles clauses
    ''' below attach to whatever instance is assigned to each field.
    ''' </summary>
    Private WithEvents btSave As Button
    Private WithEvents btEdit As Button
    Private WithEvents btDelete As SplitButton
    Private WithEvents btDelete1 As Button
    Private WithEvents btClone As Button
    Private WithEvents btClone1 As Button
    Private WithEvents btReport As Button
    Private WithEvents btExit As Button
    Private WithEvents btSearch As TriggerBox
    Private WithEvents btNew As Button
    Private WithEvents btNew1 As Button
    Private WithEvents FileToUpload As FileUpload
    Private WithEvents btUpload As Button
    ''' <summary>
    ''' Client-side scripts passed to clsFineUI.MyConfirmation, one for the Yes choice and one for
    ''' the cancel choice.
    ''' </summary>
    Private okScript, cancelScript As String
    Private WithEvents btLike As Button
    Private WithEvents btDislike As Button
    Private WithEvents btComment As Button
    Private WithEvents btLike1 As Button
    Private WithEvents btDislike1 As Button
    Private WithEvents btComment1 As Button
    Private WithEvents cmdApplyComment As Button
    Private WithEvents cmdCancelComment As Button

    ''' <summary>
    ''' Runs on every request, postbacks included. It rebuilds the toolbars each time so the buttons
    ''' exist again when a postback raises their Click events. Query-driven work happens only on the
    ''' first, non-postback visit.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' These two buttons go on the comment panel's toolbar; they apply or close the comment
        ' typed in txtAddComment.
        Me.cmdApplyComment = clsFineUI.ToolBar.AddButton(Me.tblComment, "cmdApplyComment", "Add Comment", Icon.Accept, , "Add a comment")
        Me.cmdCancelComment = clsFineUI.ToolBar.AddButton(Me.tblComment, "cmdCancelComment", "Cancel", Icon.Delete, , "Cancel the comment")
        ' Left-region buttons act on the rows selected in grdViews.
        Me.btNew = clsFineUI.ToolBar.AddButton(Me.tblLeft, "buttNew", "New", 0, "~/images/newsomething16.gif", "Add a new record")
        Me.btEdit = clsFineUI.ToolBar.AddButton(Me.tblLeft, "buttEdit", "Edit", 0, "~/images/edit16.gif", "Edit record")
        Me.btClone = clsFineUI.ToolBar.AddButton(Me.tblLeft, "buttClone", "Clone", 0, "~/images/taborder16.gif", "Clone record")
        Me.btDelete = clsFineUI.ToolBar.AddSplitButton(Me.tblLeft, "buttDelete", "Delete", 0, "~/images/deletex16.gif", "Delete record")
        Me.btReport = clsFineUI.ToolBar.AddButton(Me.tblLeft, "buttReport", "Report", 0, "~/images/report16.gif", "View all records")
        clsFineUI.ToolBar.AddFill(Me.tblLeft)
        ' A search box with a trigger icon, 300 wide; its TriggerClick is handled by
        ' btSearch_TriggerClick.
        Me.btSearch = clsFineUI.ToolBar.AddTriggerBox(Me.tblLeft, "btSearch", "Search", , TriggerIcon.Search, "Search for records", 300)
        ' Center-region buttons act on the single record loaded into the edit form, identified by
        ' txtBID.
        Me.btNew1 = clsFineUI.ToolBar.AddButton(Me.tblCenter, "buttNew1", "New", 0, "~/images/newsomething16.gif", "Add a new record")
        Me.btSave = clsFineUI.ToolBar.AddButton(Me.tblCenter, "buttSave", "Save", 0, "~/images/save16.gif", "Save record")
        Me.btClone1 = clsFineUI.ToolBar.AddButton(Me.tblCenter, "buttClone1", "Clone", 0, "~/images/taborder16.gif", "Clone record")
        Me.btDelete1 = clsFineUI.ToolBar.AddButton(Me.tblCenter, "buttDelete1", "Delete", 0, "~/images/deletex16.gif", "Delete record")
        Me.btLike1 = clsFineUI.ToolBar.AddButton(Me.tblCenter, "btLike1", "", 0, "~/images/like.gif", "I like")
        Me.btComment1 = clsFineUI.ToolBar.AddButton(Me.tblCenter, "btComment1", "", 0, "~/images/commentt16.gif", "Add a comment")


        ' Makes FineUI validate SimpleForm1 before btSave's Click reaches the server.
        btSave.ValidateForms = New String() {SimpleForm1.ID}

        Me.StrAction = LCase(WebSite.GetQueryValue("action"))
        ' When DeleteUnconfirmed returns True the action is blanked, so the Select Case below
        ' matches no branch and only the grid is shown.
        If clsDL.DeleteUnconfirmed(Me.StrAction) Then Me.StrAction = ""
        Me.StrID = WebSite.GetQueryValue("id")
        Me.regLeft.Title = "Portfolio"


        ' Only non-empty id and action values are saved, so settings kept from an earlier request
        ' survive a request that lacks them. DeleteRecords, Save and Clone later read these stored
        ' values instead of the query.
        If IsPostBack = False Then
            Me.frmComment.Hidden = True
            If Len(Me.StrID) > 0 Then
                clsDL.SaveSetting("ID", Me.StrID)
            End If
            If Len(Me.StrAction) > 0 Then
                clsDL.SaveSetting("Action", Me.StrAction)
            End If
            ' The grid is filled before the Select so every action shows the list. The "search"
            ' branch then rebinds it with a filter.
            Report()
            Select Case Me.StrAction
                Case "new"
                    regCenter.Title = "Add New Portfolio"
                    ' -1 in the id box marks a record that is not yet stored; Save converts it
                    ' with Val.
                    Me.txtBID.Text = -1
                    Return
                Case "edit"
                    regCenter.Title = "Edit Portfolio"
                    Edit(Me.StrID)
                Case "report"
                    regCenter.Title = "Portfolio"
                ' "dc", "dsc" and "df" are the pages the confirmation's Yes script opens. Each
                ' rewrites the stored Action to the value DeleteRecords switches on, then deletes
                ' using the stored ID.
                Case "dc" 'delete combined
                    clsDL.SaveSetting("Action", "delete")
                    DeleteRecords()
                Case "dsc" 'delete combined and selected
                    clsDL.SaveSetting("Action", "deleterecords")
                    DeleteRecords()
                ' These three actions only ask for confirmation; Yes opens the matching second
                ' step with a fresh DeleteToken. Example: action=delete shows the prompt, Yes
                ' loads action=dc&token=..., that branch stores Action "delete", and DeleteRecords
                ' calls DeleteByID on the stored ID.
                Case "deletefile"
                    okScript = "window.location.href='frmPortfolio.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmPortfolio.aspx?action=report';"
                    cancelScript = ""
                    ' The id comes from the query string, so it is HTML-encoded before going into
                    ' the message text.
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & Server.HtmlEncode(Me.StrID) & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "df" 'delete file
                    clsDL.SaveSetting("Action", "deletefile")
                    DeleteRecords()
                Case "deleterecords"
                    okScript = "window.location.href='frmPortfolio.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmPortfolio.aspx?action=report';"
                    cancelScript = ""
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "delete"
                    okScript = "window.location.href='frmPortfolio.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmPortfolio.aspx?action=report';"
                    cancelScript = ""
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "exit"
                    Return
                ' Replaces the unfiltered grid bound by Report() above with rows whose Description
                ' matches the search text.
                Case "search"
                    StrSearchFor = WebSite.GetQueryValue("searchfor")
                    clsPortfolio.ShowGrid(Me.grdViews, "Description", StrSearchFor)
                Case "clone"
                    Clone()
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Stores action "create" and id -1, then clears the form with -1 in the id box. Because
    ''' "create" is not "edit", Save leaves IsNew at whatever clsPortfolio sets by default.
    ''' </summary>
    Private Sub btNew_Click(sender As Object, e As EventArgs) Handles btNew.Click
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        Clear(-1)
    End Sub
    Private Sub btNew1_Click(sender As Object, e As EventArgs) Handles btNew1.Click
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        Clear(-1)
    End Sub
    Private Sub btReport_Click(sender As Object, e As EventArgs) Handles btReport.Click
        Report()
    End Sub
    ''' <summary>
    ''' Stores the id before asking. The follow-up "dc" request carries only a token, so
    ''' DeleteRecords must find the record through the stored setting.
    ''' </summary>
    Public Sub Delete(ByVal StrID As String)
        clsDL.SaveSetting("action", "delete")
        clsDL.SaveSetting("id", StrID)
        okScript = "window.location.href='frmPortfolio.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmPortfolio.aspx?action=report';"
        cancelScript = ""
        clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
    End Sub
    ''' <summary>
    ''' Hides the comment panel and rebinds the grid with no filter; many handlers call it last to
    ''' refresh the list.
    ''' </summary>
    Public Sub Report()
        Me.regLeft.Title = "Portfolio"
        Me.regLeft.Title = "Portfolio"
        Me.frmComment.Hidden = True
        clsPortfolio.ShowGrid(Me.grdViews)
    End Sub
    ''' <summary>
    ''' Read also stores the id and action "edit", so a later Save treats the form as an update.
    ''' </summary>
    Private Sub Edit(ByVal StrID As String)
        Me.regCenter.Title = "Edit Portfolio"
        Read(StrID)
    End Sub
    ''' <summary>
    ''' Works only from stored settings, not from the query, so it runs correctly after the
    ''' confirmation redirect. An Action value that matches no case deletes nothing but still
    ''' refreshes the grid.
    ''' </summary>
    Public Sub DeleteRecords()
        Dim x As Integer
        Dim StrXID As String
        Dim Parsed As String()
        Dim Count As Integer
        Dim DeleteAction As String = clsDL.ReadSetting("Action")
        Dim ID As String = clsDL.ReadSetting("ID")
        ' Parsed starts empty. StrParse fills it, and the loop reads entries 1 through the count
        ' StrParse returns.
        ReDim Parsed(-1)

        Select Case DeleteAction
            Case "delete"
                clsPortfolio.DeleteByID(ID)
            Case "deleterecords"
                ' For "deleterecords" the stored ID is the joined list of selected ids built by
                ' clsDL.ListToString in btDelete_Click.
                Count = clsDL.StrParse(Parsed, ID)
                For x = 1 To Count
                    StrXID = Parsed(x)
                    clsPortfolio.DeleteByID(StrXID)
                Next
            Case "deletefile"
                clsPortfolio.DeleteForFile(ID)
        End Select
        Report()
    End Sub
    ''' <summary>
    ''' The search goes through a redirect, so the term travels in the query and Page_Load applies
    ''' it. UrlEncode keeps characters such as "&amp;" from splitting the query; for example
    ''' "a&amp;b" is sent as "a%26b".
    ''' </summary>
    Private Sub btSearch_TriggerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btSearch.TriggerClick
        Dim StrSearchFor As String = Trim(Me.btSearch.Text)

        If Len(StrSearchFor) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!")
            Return
        End If
        clsFineUI.GotoPage("frmPortfolio.aspx?action=search&searchfor=" & Server.UrlEncode(StrSearchFor), True)
    End Sub
    Private Sub cmdCancelComment_Click(sender As Object, e As EventArgs) Handles cmdCancelComment.Click
        Me.frmComment.Hidden = True
    End Sub
    ''' <summary>
    ''' count is one less than the number of selected rows, so a negative value means nothing is
    ''' selected. The joined ids go into the query, where Page_Load stores them as ID and shows the
    ''' "deleterecords" confirmation.
    ''' </summary>
    Private Sub btDelete_Click(sender As Object, e As EventArgs) Handles btDelete.Click
        Dim SelectedIDs As List(Of String) = New List(Of String)
        Dim count As Integer
        Dim StrDel As String
        SelectedIDs = clsFineUI.Grid.SelectedRowID(Me.grdViews, ";")
        count = SelectedIDs.Count - 1
        If count < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.")
            Return
        End If
        StrDel = clsDL.ListToString(SelectedIDs)
        clsDL.SaveSetting("action", "deleterecord")
        clsDL.SaveSetting("id", StrDel)
        clsFineUI.GotoPage("frmPortfolio.aspx?action=deleterecords&id=" & StrDel, True)
    End Sub
    ''' <summary>
    ''' count is Count - 1, so the test passes only when exactly one row is selected. Two selected
    ''' rows give count 1 and show the message.
    ''' </summary>
    Private Sub btEdit_Click(sender As Object, e As EventArgs) Handles btEdit.Click
        Dim SelectedIDs As List(Of String) = New List(Of String)
        Dim count As Integer
        SelectedIDs = clsFineUI.Grid.SelectedRowID(Me.grdViews, ";")
        count = SelectedIDs.Count - 1
        If count <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.")
            Return
        End If
        ' With exactly one row selected, index 0 is that row's id.
        StrID = SelectedIDs(0).ToString
        Edit(StrID)
    End Sub

    ''' <summary>
    ''' Acts on the record in the edit form; an empty id box means no record is loaded.
    ''' </summary>
    Private Sub btDelete1_Click(sender As Object, e As EventArgs) Handles btDelete1.Click
        StrID = Me.txtBID.Text
        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.")
            Return
        End If

        Delete(StrID)
    End Sub
    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        Save()
    End Sub
    Private Sub btExit_Click(sender As Object, e As EventArgs) Handles btExit.Click
        clsFineUI.GotoPage("frmPortfolio.aspx?action=exit", True)
    End Sub

    ''' <summary>
    ''' All selected ids are joined into one string and passed with ";" as the separator, so one
    ''' call can like several rows.
    ''' </summary>
    Private Sub btLike_Click(sender As Object, e As EventArgs) Handles btLike.Click
        Dim SelectedIDs As List(Of String) = New List(Of String)
        Dim count As Integer
        SelectedIDs = clsFineUI.Grid.SelectedRowID(Me.grdViews, ";")
        count = SelectedIDs.Count - 1
        If count < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.")
            Return
        End If
        Me.StrID = clsDL.ListToString(SelectedIDs)
        clsLikes.Likes(Me.StrID, ";", "Portfolio")
    End Sub
    ''' <summary>
    ''' Likes the record in the edit form, passing its description as the record name.
    ''' </summary>
    Private Sub btLike1_Click(sender As Object, e As EventArgs) Handles btLike1.Click
        clsLikes.Likes(Me.txtBID.Text, ";", "Portfolio", Me.txtBDescription.Text)
    End Sub

    ''' <summary>
    ''' Uses the RecordID and RecordName stored when the comment panel was opened, not the current
    ''' grid selection. CInt raises an exception if the stored RecordID is not numeric.
    ''' </summary>
    Private Sub cmdApplyComment_Click(sender As Object, e As EventArgs) Handles cmdApplyComment.Click
        Dim strRecordID As String = clsDL.ReadSetting("RecordID")
        Dim strRecordName As String = clsDL.ReadSetting("RecordName")
        clsComments.Comments(Me.txtAddComment.Text, "Portfolio", CInt(strRecordID), strRecordName)
        Me.frmComment.Hidden = True
    End Sub
    ''' <summary>
    ''' Accepts exactly one selected row, as in btEdit_Click. The record name is taken from the same
    ''' row before the comment panel is shown.
    ''' </summary>
    Private Sub btComment_Click(sender As Object, e As EventArgs) Handles btComment.Click
        Dim SelectedIDs As List(Of String) = New List(Of String)
        Dim count As Integer
        SelectedIDs = clsFineUI.Grid.SelectedRowID(Me.grdViews, ";")
        count = SelectedIDs.Count - 1
        If count <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.")
            Return
        End If
        Me.StrID = clsDL.ListToString(SelectedIDs)
        clsDL.SaveSetting("RecordID", StrID)
        ' GetRow joins the row's cells with clsDL.VM, and MvField picks field 2 of that string as
        ' the record name.
        clsDL.SaveSetting("RecordName", clsDL.MvField(clsFineUI.Grid.GetRow(Me.grdViews, Me.grdViews.SelectedRowIndex, clsDL.VM, True), 2, clsDL.VM))
        Me.frmComment.Hidden = False
    End Sub
    ''' <summary>
    ''' Same as btComment_Click, but the id and name come from the edit form instead of the grid.
    ''' </summary>
    Private Sub btComment1_Click(sender As Object, e As EventArgs) Handles btComment1.Click
        Me.StrID = Me.txtBID.Text
        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.")
            Return
        End If
        clsDL.SaveSetting("RecordID", StrID)
        clsDL.SaveSetting("RecordName", Me.txtBDescription.Text)
        Me.frmComment.Hidden = False
    End Sub
    ''' <summary>
    ''' Like btEdit_Click, this clones only when exactly one row is selected.
    ''' </summary>
    Private Sub btClone_Click(sender As Object, e As EventArgs) Handles btClone.Click
        Dim SelectedIDs As List(Of String) = New List(Of String)
        Dim count As Integer
        SelectedIDs = clsFineUI.Grid.SelectedRowID(Me.grdViews, ";")
        count = SelectedIDs.Count - 1
        If count <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.")
            Return
        End If
        StrID = SelectedIDs(0).ToString
        Clone(StrID)
    End Sub
    ''' <summary>
    ''' Passes the form's id. If the box is empty, Clone falls back to the stored "id" setting.
    ''' </summary>
    Private Sub btClone1_Click(sender As Object, e As EventArgs) Handles btClone1.Click
        Clone(Me.txtBID.Text)
    End Sub
    ''' <summary>
    ''' Only stores the new page index; this handler does not rebind the grid.
    ''' </summary>
    Protected Sub grdViews_PageIndexChange(ByVal sender As Object, ByVal e As GridPageEventArgs) Handles grdViews.PageIndexChange
        Me.grdViews.PageIndex = e.NewPageIndex
    End Sub

    ''' <summary>
    ''' StrID comes from column 0 through RowID. Row is the whole row joined with clsDL.VM; its
    ''' fields 1 and 2 serve as record id and name for the working-on, like and comment commands.
    ''' </summary>
    Protected Sub grdViews_RowCommand(ByVal sender As Object, ByVal e As GridCommandEventArgs) Handles grdViews.RowCommand
        Dim StrCommand As String = e.CommandName
        Dim StrID As String = clsFineUI.Grid.RowID(Me.grdViews, e.RowIndex, 0)
        Dim Row As String
        Dim StrRecordID, StrRecordName As String
        Row = clsFineUI.Grid.GetRow(Me.grdViews, e.RowIndex, clsDL.VM, True)

        StrRecordID = ""
        StrRecordName = ""

        Select Case StrCommand.ToLower
            Case "workingon"
                StrRecordID = clsDL.MvField(Row, 1, clsDL.VM)
                StrRecordName = clsDL.MvField(Row, 2, clsDL.VM)
                ' Stores the chosen portfolio's name as the "Portfolio" parameter through
                ' SQLCompact.SetParameter.
                SQLCompact.SetParameter("Portfolio", StrRecordName)
            Case "edit"
                Edit(StrID)
            Case "clone"
                Clone(StrID)
            Case "delete"
                Delete(StrID)
            Case "like"
                StrRecordID = clsDL.MvField(Row, 1, clsDL.VM)
                StrRecordName = clsDL.MvField(Row, 2, clsDL.VM)
                clsLikes.Likes(StrRecordID, ";", "Portfolio", StrRecordName)
            ' Stores the row's id and name for cmdApplyComment_Click, then shows the comment
            ' panel.
            Case "comment"
                StrRecordID = clsDL.MvField(Row, 1, clsDL.VM)
                StrRecordName = clsDL.MvField(Row, 2, clsDL.VM)
                clsDL.SaveSetting("RecordID", StrRecordID)
                clsDL.SaveSetting("RecordName", StrRecordName)
                Me.frmComment.Hidden = False
            Case "dislike"
        End Select
    End Sub
    ''' <summary>
    ''' A double-click opens the row's record for editing, the same as the "edit" row command.
    ''' </summary>
    Protected Sub grdViews_RowDoubleClick(sender As Object, e As GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        Dim StrID As String = clsFineUI.Grid.RowID(Me.grdViews, e.RowIndex, 0)
        Edit(StrID)
    End Sub
    Protected Sub grdViews_RowDataBound(sender As Object, e As GridRowEventArgs) Handles grdViews.RowDataBound

    End Sub
    Protected Sub grdViews_Sort(ByVal sender As Object, ByVal e As GridSortEventArgs) Handles grdViews.Sort

    End Sub

    ''' <summary>
    ''' Resets every field. The three dates become today, and the GIS project combo is cleared and
    ''' refilled from clsGISProjects.ProjectNameList. With the default argument the id box is left
    ''' empty; btNew passes -1 instead.
    ''' </summary>
    Private Sub Clear(Optional ByVal strID As String = "")
        Me.txtBID.Text = strID
        Me.dpkReportingDate.SelectedDate = Today.Date
        Me.txtBDescription.Text = ""
        Me.dpkPlannedStart.SelectedDate = Today.Date
        Me.dpkPlannedEnd.SelectedDate = Today.Date
        Me.txtBBudget.Text = ""
        Me.txtBExpenditure.Text = ""
        Me.txtBPercentageExpenditure.Text = ""
        Me.txtBExpectedProgress.Text = ""
        Me.txtBActualProgress.Text = ""
        Me.txtBPlannedProgress.Text = ""
        Me.txtBBudgetImage.Text = ""
        Me.txtBProgressImage.Text = ""
        Me.cboBoxGISProjectName.SelectedValue = ""
        clsFineUI.ComboBox.BindToList(Me.cboBoxGISProjectName, clsGISProjects.ProjectNameList(False, False), True)
        Me.txtGISProjectName.Text = ""

    End Sub
    ''' <summary>
    ''' Stores id and action "edit" and clears the form before checking the id, so an empty id
    ''' leaves a blank form with action "edit" stored.
    ''' </summary>
    Private Sub Read(ByVal strID As String)
        clsDL.SaveSetting("id", strID)
        clsDL.SaveSetting("action", "edit")
        Clear()
        If Len(strID) = 0 Then
            Return
        End If
        Dim objPortfolio As New clsPortfolio
        objPortfolio.Read(strID)

        Me.txtBID.Text = objPortfolio.ID.ToString()
        ' A picker gets the stored value only when IsDate accepts it; otherwise it gets Nothing.
        Me.dpkReportingDate.SelectedDate = IIf(IsDate(objPortfolio.ReportingDate), objPortfolio.ReportingDate, Nothing)
        Me.txtBDescription.Text = objPortfolio.Description.ToString()
        Me.dpkPlannedStart.SelectedDate = IIf(IsDate(objPortfolio.PlannedStart), objPortfolio.PlannedStart, Nothing)
        Me.dpkPlannedEnd.SelectedDate = IIf(IsDate(objPortfolio.PlannedEnd), objPortfolio.PlannedEnd, Nothing)
        ' Numeric values are formatted for display through clsDL.MakeMoney with False as its
        ' second argument.
        Me.txtBBudget.Text = clsDL.MakeMoney(objPortfolio.Budget.ToString(), False)
        Me.txtBExpenditure.Text = clsDL.MakeMoney(objPortfolio.Expenditure.ToString(), False)
        Me.txtBPercentageExpenditure.Text = clsDL.MakeMoney(objPortfolio.PercentageExpenditure.ToString(), False)
        Me.txtBExpectedProgress.Text = clsDL.MakeMoney(objPortfolio.ExpectedProgress.ToString(), False)
        Me.txtBActualProgress.Text = clsDL.MakeMoney(objPortfolio.ActualProgress.ToString(), False)
        Me.txtBPlannedProgress.Text = clsDL.MakeMoney(objPortfolio.PlannedProgress.ToString(), False)
        Me.txtBBudgetImage.Text = objPortfolio.BudgetImage.ToString()
        Me.txtBProgressImage.Text = objPortfolio.ProgressImage.ToString()
        Me.cboBoxGISProjectName.SelectedValue = objPortfolio.GISProjectName.ToString()
        Me.txtGISProjectName.Text = objPortfolio.GISProjectID.ToString()
    End Sub
    ''' <summary>
    ''' Reads the stored "action" setting, so Save acts on whatever action the last New, Read or
    ''' Clone stored. IsNew is set to False only for "edit".
    ''' </summary>
    Private Sub Save()
        Me.StrAction = LCase(clsDL.ReadSetting("action"))

        Dim objPortfolio As New clsPortfolio
        With objPortfolio
            If Me.StrAction = "edit" Then
                .IsNew = False
            End If
            ' Val reads leading digits and stops at the first character it cannot parse: "-1"
            ' gives -1, "" gives 0, "12abc" gives 12.
            .ID = Val(Me.txtBID.Text)
            .ReportingDate = IIf(IsDate(Me.dpkReportingDate.SelectedDate), Me.dpkReportingDate.SelectedDate, Nothing)
            .Description = Me.txtBDescription.Text
            .PlannedStart = IIf(IsDate(Me.dpkPlannedStart.SelectedDate), Me.dpkPlannedStart.SelectedDate, Nothing)
            .PlannedEnd = IIf(IsDate(Me.dpkPlannedEnd.SelectedDate), Me.dpkPlannedEnd.SelectedDate, Nothing)
            .Budget = Val(clsDL.ProperAmount(Me.txtBBudget.Text, False))
            .Expenditure = Val(clsDL.ProperAmount(Me.txtBExpenditure.Text, False))
            ' The percentage is computed from the budget and expenditure text boxes. The value
            ' typed into txtBPercentageExpenditure is never saved.
            .PercentageExpenditure = Val(clsDL.PercentageOf(Me.txtBBudget.Text, Me.txtBExpenditure.Text, True))
            .ExpectedProgress = Val(clsDL.ProperAmount(Me.txtBExpectedProgress.Text, False))
            .ActualProgress = Val(clsDL.ProperAmount(Me.txtBActualProgress.Text, False))
            .PlannedProgress = Val(clsDL.ProperAmount(Me.txtBPlannedProgress.Text, False))
            ' Both RAG images are derived from the amounts assigned just above, so these lines
            ' must stay after those assignments.
            .BudgetImage = clsDL.ExpenditureRAG(.Budget, .Expenditure)
            .ProgressImage = clsDL.ProgressRAG(.ActualProgress, .PlannedProgress)
            .GISProjectName = Me.cboBoxGISProjectName.SelectedValue
            ' The GIS project id is looked up by the selected name; Val gives 0 when the lookup
            ' text has no leading number.
            .GISProjectID = Val(clsGISProjects.IDByProjectName(Me.cboBoxGISProjectName.SelectedValue))
            .Save()


        End With
        ' Reloads the form from the record using the object's ID after Save. Read stores action
        ' "edit", so the next Save updates this record.
        Edit(objPortfolio.ID)
        Report()

    End Sub
    ''' <summary>
    ''' An alert naming the HTML-encoded file is shown before the import runs. The posted name is
    ''' reduced through Files.File_Token with "\" as the separator before ImportFile receives it
    ''' along with the file data.
    ''' </summary>
    Private Sub btUpload_Click(sender As Object, e As EventArgs) Handles btUpload.Click
        Dim strFileData As String
        Dim StrFile As String = ""
        If FileToUpload.HasFile = False Then
            clsFineUI.MyAlert("File Error", "The file to import has not been selected. Please select one from the list.")
            Return
        End If
        StrFile = FileToUpload.PostedFile.FileName
        clsFineUI.MyAlert("Import Portfolio File", "You have selected to import a file." & vbNewLine & "Please ensure that this file meets the import requirements." & vbNewLine & vbNewLine & "File Name: " & Server.HtmlEncode(StrFile))
        strFileData = clsFineUI.File_Data(FileToUpload)
        clsPortfolio.ImportFile(Files.File_Token(StrFile, Files.FileTokenType.FileName, "\", False), strFileData)
        Report()
    End Sub
    ''' <summary>
    ''' Stores action "clone" and, when an id is given, that id. It then reads the id back from
    ''' settings, so an empty argument clones the last stored record.
    ''' </summary>
    Private Sub Clone(Optional ByVal StrID As String = "")
        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then
            clsDL.SaveSetting("id", StrID)
        End If
        StrID = clsDL.ReadSetting("id")
        Dim objPortfolio As New clsPortfolio
        objPortfolio.Read(StrID)
        ' -1 is the same new-record marker New uses. The copy is saved and then opened for editing
        ' under the ID it holds after Save.
        objPortfolio.ID = -1
        objPortfolio.Save()
        Edit(objPortfolio.ID)
        Report()
    End Sub
End Class
