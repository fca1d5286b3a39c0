Imports FineUI
Imports Kimmo

Partial Public Class frmProjects
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below attach to whatever button object
    ''' Page_Load assigns. Each postback assigns a new object, and the handlers still fire.
    ''' </summary>
    Private WithEvents btSave, btEdit As FineUI.Button
    Private WithEvents btDelete As FineUI.SplitButton
    Private WithEvents btDelete1, btClone, btClone1, btReport, btExit As FineUI.Button
    Private WithEvents btSearch As FineUI.TriggerBox
    Private WithEvents btNew, btNew1 As FineUI.Button

    ''' <summary>
    ''' StrID and StrAction hold the "id" and "action" query values read in Page_Load. Several
    ''' handlers overwrite StrID with a grid selection or the form's ID box before they use it.
    ''' </summary>
    Dim StrID, StrAction, strSearchFor As String

    Private WithEvents cboList, cboGroupFilter As FineUI.DropDownList
    Private WithEvents FileToUpload As FineUI.FileUpload
    Private WithEvents btUpload As FineUI.Button

    ''' <summary>
    ''' These are the JavaScript snippets passed to the delete confirmation dialogs. okScript sends
    ''' the browser to a short action code that carries a delete token.
    ''' </summary>
    Dim okScript, cancelScript As String

    Private WithEvents btLike, btDislike, btComment, btLike1, btDislike1, btComment1 As FineUI.Button

    Private WithEvents cmdApplyComment, cmdCancelComment As FineUI.Button
    Private WithEvents btPreviousProject As FineUI.Button
    Private WithEvents btNextProject As FineUI.Button
    Private WithEvents cmdApplyUpload, cmdCancelUpload As FineUI.Button

    ''' <summary>
    ''' Page_Load builds all toolbars on every request, postbacks included, and then acts on the
    ''' query string only on the first request. The toolbars must be rebuilt before the IsPostBack
    ''' exit, because ASP.NET only raises events for dynamically created controls that exist again
    ''' on the postback.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strWorkstream As String
        Dim strPortfolio As String

        Dim arData As List(Of String)

        'Comments toolbar
        cmdApplyComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdApplyComment", "Add Comment", Icon.Accept, "", "Add a comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        ' The comment panel's Apply and Cancel buttons are created here so their click events can
        ' be routed to cmdApplyComment_Click and cmdCancelComment_Click.
        cmdCancelComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdCancelComment", "Cancel", Icon.Cancel, "", "Cancel the comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)

        ' The fill goes in before the upload buttons, which pushes them to the far side of the
        ' import toolbar.
        clsFineUI.ToolBar.AddFill(Me.tblImport)
        'Upload toolbar
        cmdApplyUpload = clsFineUI.ToolBar.AddButton(tblImport, "cmdApplyUpload", "Upload", Icon.Accept, "", "Upload File", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        cmdCancelUpload = clsFineUI.ToolBar.AddButton(tblImport, "cmdCancelUpload", "Cancel", Icon.Cancel, "", "Cancel upload", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)


        'Central region left hand toolbar
        btNew = clsFineUI.ToolBar.AddButton(tblLeft, "buttNew", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btEdit = clsFineUI.ToolBar.AddButton(tblLeft, "buttEdit", "Edit", Icon.None, "~/images/edit16.gif", "Edit record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btClone = clsFineUI.ToolBar.AddButton(tblLeft, "buttClone", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        ' Delete is created as a split button, unlike the other toolbar buttons. Its click is
        ' handled by btDelete_Click, which works on every selected grid row.
        btDelete = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttDelete", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btReport = clsFineUI.ToolBar.AddButton(tblLeft, "buttReport", "Report", Icon.None, "~/images/report16.gif", "View all records", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btUpload = clsFineUI.ToolBar.AddButton(tblLeft, "btUpload", "Upload", Icon.FolderAdd, "", "Upload file", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        ' The fill after the Upload button pushes the Work Stream label and filter to the opposite
        ' side of the left toolbar.
        clsFineUI.ToolBar.AddFill(tblLeft)

        ' The Portfolio and Workstream parameters come from SQLCompact storage.
        ' cboGroupFilter_SelectedIndexChanged and Save write Workstream, so a chosen filter is
        ' restored on later visits.
        strPortfolio = SQLCompact.GetParameter("Portfolio")
        strWorkstream = SQLCompact.GetParameter("Workstream")

        'Populate group header dropdown list
        If Len(strPortfolio) > 0 Then arData = clsProjects.WorkstreamNameList(strPortfolio, False, False, ";") Else arData = SQLCompact.TableDistinctList("Projects", "WorkstreamName", "{0}", False, False, ";")
        clsFineUI.ToolBar.AddText(tblLeft, "wName", "Work Stream")
        cboGroupFilter = clsFineUI.ToolBar.AddDropDownList(tblLeft, "cboGroupFilter", "", False, 200, True, True)
        clsFineUI.ComboBox.AddList(cboGroupFilter, arData, True, True)

        'Centre region top hand toolbar
        btNew1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttNew1", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btSave = clsFineUI.ToolBar.AddButton(tblCenter, "buttSave", "Save", Icon.None, "~/images/save16.gif", "Save record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btClone1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttClone1", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btDelete1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttDelete1", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btLike1 = clsFineUI.ToolBar.AddButton(tblCenter, "btLike1", "", Icon.None, "~/images/like.gif", "I like", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btComment1 = clsFineUI.ToolBar.AddButton(tblCenter, "btComment1", "", Icon.None, "~/images/commentt16.gif", "Add a comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        clsFineUI.ToolBar.AddFill(tblCenter)
        btPreviousProject = clsFineUI.ToolBar.AddButton(tblCenter, "btPreviousProject", "", Icon.PreviousGreen, "", "View previous project", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btNextProject = clsFineUI.ToolBar.AddButton(tblCenter, "btNextProject", "", Icon.NextGreen, "", "View next project", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)

        ' Save validates SimpleForm1 on the client before it posts back, so btSave_Click only runs
        ' when that form passes its field rules.
        btSave.ValidateForms = {"SimpleForm1"}

        StrAction = WebSite.GetQueryValue("action")
        ' When DeleteUnconfirmed returns true for this action, the action is blanked. None of the
        ' Select Case branches below then run for it.
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")


        regLeft.Title = "Projects"

        ' Everything below runs only on the first load. On a postback the toolbar handlers do the
        ' work, and rebinding the grid here would discard their changes.
        If IsPostBack Then
            Exit Sub

        End If

        frmComment.Hidden = True

        frmImport.Hidden = True

        ' ID and Action are saved only when the query supplies them. The confirmation URLs (dc,
        ' dsc, df, dfg) carry no id, so the ID saved by the earlier request stays in place for
        ' DeleteRecords to read.
        If Len(StrID) > 0 Then clsDL.SaveSetting("ID", StrID)
        If Len(StrAction) > 0 Then clsDL.SaveSetting("Action", StrAction)

        ' The grid's starting filter is chosen by priority. A saved workstream comes first, then a
        ' saved portfolio, and with neither the full list is shown.
        If Len(strWorkstream) > 0 Then
            cboGroupFilter.SelectedValue = strWorkstream
            clsProjects.ShowGrid(grdViews, "WorkstreamName", strWorkstream)
        Else
            If Len(strPortfolio) > 0 Then
                clsProjects.ShowGrid(grdViews, "PortfolioName", strPortfolio)
            Else
                Report()
            End If

        End If

        ' The action is matched case-insensitively. Destructive actions take two requests: first a
        ' confirmation dialog, then a token-bearing short code. "delete" confirms into "dc",
        ' "deleterecords" into "dsc", "deletefile" into "df" and "deleteforgroup" into "dfg".
        Select Case LCase(StrAction)
            Case "new"
                ' Passing -1 puts "-1" in the ID box, which marks the form as a new record. Save
                ' keeps it as "-1" through Val.
                Clear(-1)
                regCenter.Title = "Add New Projects"
            Case "edit"
                Edit(StrID)
            Case "report"
                regCenter.Title = "Projects"
            Case "dc"
                ' The short code is translated back into the action name that DeleteRecords
                ' switches on. The name is stored as a setting because DeleteRecords reads the
                ' action from settings, not from the query.
                clsDL.SaveSetting("Action", "delete")
                DeleteRecords()
            Case "dsc"
                clsDL.SaveSetting("Action", "deleterecords")
                DeleteRecords()
            Case "deletefile"
                okScript = "window.location.href='frmProjects.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmProjects.aspx?action=report';"
                cancelScript = ""
                ' The file name or workstream shown in the message comes from the query id. It is
                ' HTML-encoded before it is placed into the dialog markup.
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & System.Web.HttpUtility.HtmlEncode(StrID) & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "df"
                clsDL.SaveSetting("Action", "deletefile")
                DeleteRecords()
            Case "deleterecords"
                okScript = "window.location.href='frmProjects.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmProjects.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "delete"
                okScript = "window.location.href='frmProjects.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmProjects.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "exit"
            Case "search"
                ' The search term arrives URL-encoded from btSearch_TriggerClick and filters the
                ' grid on the ProjectName column.
                strSearchFor = WebSite.GetQueryValue("searchfor")
                clsProjects.ShowGrid(grdViews, "ProjectName", strSearchFor)
            Case "clone"
                Clone()
            Case "deleteforgroup"
                okScript = "window.location.href='frmProjects.aspx?action=dfg&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmProjects.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for Workstream '" & System.Web.HttpUtility.HtmlEncode(StrID) & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

            Case "dfg"
                clsDL.SaveSetting("Action", "deleteforgroup")
                DeleteRecords()

        End Select

    End Sub


    ''' <summary>
    ''' Both New buttons store action "create" and id "-1", then blank the form. Because the action
    ''' is not "edit", Save does not mark the record as existing.
    ''' </summary>
    Private Sub btNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btNew.Click
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        Clear(-1)
    End Sub

    Private Sub btNew1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btNew1.Click
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        Clear(-1)
    End Sub

    Private Sub btReport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btReport.Click
        Report()
    End Sub


    ''' <summary>
    ''' This is the single-record delete used by the form's Delete button and by the grid's delete
    ''' row command. It stores the id and opens the same confirmation as the "delete" query action,
    ''' so confirming goes through "dc" and then DeleteRecords.
    ''' </summary>
    Sub Delete(ByVal StrID As String)
        clsDL.SaveSetting("action", "delete")
        clsDL.SaveSetting("id", StrID)
        okScript = "window.location.href='frmProjects.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmProjects.aspx?action=report';"
        cancelScript = ""
        clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

    End Sub

    ''' <summary>
    ''' Report shows the unfiltered grid. It also hides the comment panel so a half-written comment
    ''' does not stay open over the full list.
    ''' </summary>
    Sub Report()
        regLeft.Title = "Projects"
        frmComment.Hidden = True
        clsProjects.ShowGrid(grdViews, "", "")

    End Sub

    ''' <summary>
    ''' Edit loads the record into the form through Read and retitles the centre region. Read stores
    ''' action "edit", so a later Save updates this record instead of inserting one.
    ''' </summary>
    Private Sub Edit(ByVal StrID As String)
        Read(StrID)
        regCenter.Title = "Edit Project"

    End Sub

    ''' <summary>
    ''' DeleteRecords carries out a confirmed delete. It takes both the kind of delete and its
    ''' target from settings that the earlier confirmation request saved, then refreshes the grid
    ''' with the full report.
    ''' </summary>
    Sub DeleteRecords()
        Dim I As Integer
        Dim StrID As String
        Dim Count As Integer
        Dim arID() As String
        Dim strAction As String

        strAction = clsDL.ReadSetting("Action")
        StrID = clsDL.ReadSetting("ID")

        ' The array starts out empty, with an upper bound of -1, so StrParse begins from nothing.
        ReDim arID(-1)
        Select Case strAction
            Case "deleteforgroup"
                clsProjects.DeleteForGroup(StrID)
            Case "delete"
                clsProjects.DeleteByID(StrID)
            Case "deleterecords"
                ' The ";" separated ID list is split into arID. The loop reads indices 1 through
                ' Count. For example, "12;15" gives Count 2, and DeleteByID runs for "12" and then
                ' "15".
                Count = clsDL.StrParse(arID, StrID, ";", -1)
                For I = 1 To Count
                    Dim Record As String
                    Record = arID(I)
                    clsProjects.DeleteByID(Record)
                Next
            Case "deletefile"
                clsProjects.DeleteForFile(StrID)
        End Select

        Report()
    End Sub

    ''' <summary>
    ''' The trimmed search text is checked first. An empty search shows a message and stays on the
    ''' page. Any other search redirects to the "search" action with the text URL-encoded.
    ''' </summary>
    Private Sub btSearch_TriggerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btSearch.TriggerClick
        Dim Searchfor As String

        Searchfor = Trim(btSearch.Text)
        If Len(Searchfor) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        clsFineUI.GotoPage("frmProjects.aspx?action=search&searchfor=" & Server.UrlEncode(Searchfor), True)
    End Sub

    Private Sub cmdCancelComment_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' Any number of selected rows can be deleted. Their IDs are joined with ";" and the browser is
    ''' sent to the "deleterecords" action, which saves that list as ID and asks for confirmation.
    ''' </summary>
    Private Sub btDelete_Click(sender As Object, e As EventArgs) Handles btDelete.Click
        Dim i As Integer

        Dim strRecordID As String

        Dim arID As New List(Of String)
        arID = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        ' i is the last index of the selection, so -1 means nothing is selected.
        i = arID.Count - 1
        If i < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        strRecordID = clsDL.ListToString(arID, ";")

        clsDL.SaveSetting("action", "deleterecord")
        clsDL.SaveSetting("id", strRecordID)
        clsFineUI.GotoPage("frmProjects.aspx?action=deleterecords&id=" & strRecordID, True)
    End Sub

    ''' <summary>
    ''' Edit needs exactly one selected row. i is the last index, so i = 0 means a single row, and
    ''' both an empty selection and a multiple selection are rejected.
    ''' </summary>
    Private Sub btEdit_Click(sender As Object, e As EventArgs) Handles btEdit.Click
        Dim i As Integer

        Dim arID As New List(Of String)
        arID = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        i = arID.Count - 1
        If i <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        StrID = arID(0).ToString()
        Edit(StrID)
    End Sub

    ''' <summary>
    ''' The form's Delete works on the record currently loaded in the form, taken from its ID box.
    ''' An empty box means no record has been read or created.
    ''' </summary>
    Private Sub btDelete1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDelete1.Click
        StrID = txtBID.Text
        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If
        Delete(StrID)
    End Sub

    ''' <summary>
    ''' This is the only caller of Save that uses the default bRead = True, so the saved record is
    ''' reloaded into the form afterwards.
    ''' </summary>
    Private Sub btSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btSave.Click
        Save()
    End Sub


    Private Sub btExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btExit.Click
        clsFineUI.GotoPage("frmProjects.aspx?action=exit", True)
    End Sub

    ''' <summary>
    ''' A like from the left toolbar applies to every selected row. The IDs are joined with ";" and
    ''' passed along with that separator, and no record name is supplied.
    ''' </summary>
    Private Sub btLike_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btLike.Click
        Dim i As Integer
        Dim arID As New List(Of String)

        arID = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        i = arID.Count - 1
        If i < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        StrID = clsDL.ListToString(arID, ";")

        clsLikes.Likes(StrID, ";", "Projects", "", 0, "")
    End Sub

    Private Sub btLike1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btLike1.Click

        ' The form's like button uses the loaded record's ID and name instead of the grid
        ' selection.
        clsLikes.Likes(txtBID.Text, ";", "Projects", txtBProjectName.Text, 0, "")

    End Sub

    ''' <summary>
    ''' The target record comes from the RecordID and RecordName settings, not from the grid. Those
    ''' settings are written by btComment_Click, btComment1_Click or the grid's "comment" row
    ''' command.
    ''' </summary>
    Private Sub cmdApplyComment_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdApplyComment.Click
        Dim strRecordID, strRecordName As String

        strRecordID = clsDL.ReadSetting("RecordID")
        strRecordName = clsDL.ReadSetting("RecordName")

        If Len(strRecordID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        ' RecordID is converted with CInt, so the stored value must be a single integer ID, not a
        ' ";" list.
        clsComments.Comments(txtAddComment.Text, "Projects", CInt(strRecordID), strRecordName, 0, "")

        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' A comment needs exactly one selected row. The record name is taken from field 3 of that row,
    ''' read as a VM-delimited string.
    ''' </summary>
    Private Sub btComment_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btComment.Click
        Dim i As Integer
        Dim arID As New List(Of String)
        arID = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        i = arID.Count - 1
        If i <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        StrID = clsDL.ListToString(arID, ";")

        clsDL.SaveSetting("RecordID", StrID)
        ' GetRow returns the row's cells joined by clsDL.VM, and MvField picks out the third
        ' value.
        clsDL.SaveSetting("RecordName", clsDL.MvField(clsFineUI.Grid.GetRow(grdViews, grdViews.SelectedRowIndex, clsDL.VM, True), 3, clsDL.VM))

        frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' The form's comment button stores the loaded record's ID and name, then opens the comment
    ''' panel. cmdApplyComment_Click later reads them back.
    ''' </summary>
    Private Sub btComment1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btComment1.Click
        StrID = txtBID.Text

        clsDL.SaveSetting("RecordID", StrID)
        clsDL.SaveSetting("RecordName", txtBProjectName.Text)

        frmComment.Hidden = False
    End Sub


    ''' <summary>
    ''' Cloning from the grid needs exactly one selected row. Its ID is passed on to Clone.
    ''' </summary>
    Private Sub btClone_Click(sender As Object, e As EventArgs) Handles btClone.Click
        Dim i As Integer
        Dim arID As New List(Of String)
        arID = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        i = arID.Count - 1
        If i <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        StrID = arID(0).ToString()

        Clone(StrID)
    End Sub

    Private Sub btClone1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btClone1.Click

        Clone(txtBID.Text)
    End Sub


    ''' <summary>
    ''' Only the page index changes here. The grid's data is not rebound in this handler.
    ''' </summary>
    Protected Sub grdViews_PageIndexChange(ByVal sender As Object, ByVal e As FineUI.GridPageEventArgs) Handles grdViews.PageIndexChange
        grdViews.PageIndex = e.NewPageIndex
    End Sub

    ''' <summary>
    ''' Row commands identify the record by field 1 of the row and its name by field 3, reading the
    ''' VM-delimited string that GetRow returns. The command name is matched case-insensitively.
    ''' </summary>
    Protected Sub grdViews_RowCommand(ByVal sender As Object, ByVal e As FineUI.GridCommandEventArgs) Handles grdViews.RowCommand
        Dim strAction As String
        Dim StrID, strRecord, strName As String


        strAction = e.CommandName
        strRecord = clsFineUI.Grid.GetRow(grdViews, e.RowIndex, clsDL.VM, True)
        StrID = clsDL.MvField(strRecord, 1, clsDL.VM)
        strName = clsDL.MvField(strRecord, 3, clsDL.VM)

        Select Case strAction.ToLower
            Case "edit"
                Edit(StrID)
            Case "clone"
                Clone(StrID)
            Case "delete"
                Delete(StrID)
            Case "like"
                clsLikes.Likes(StrID, ";", "Projects", strName, 0, "")
            Case "comment"
                ' The ID and name are stored for cmdApplyComment_Click, which runs on a later
                ' postback once the panel is submitted.
                clsDL.SaveSetting("RecordID", StrID)
                clsDL.SaveSetting("RecordName", strName)

                frmComment.Hidden = False
            Case "dislike"


        End Select

    End Sub

    Protected Sub grdViews_RowDoubleClick(ByVal sender As Object, ByVal e As FineUI.GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        Dim StrID As String

        ' The double-clicked row's ID is read from column 0 and the record is opened for editing.
        StrID = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        Edit(StrID)

    End Sub

    ''' <summary>
    ''' Choosing a workstream filters the grid and saves the choice as the Workstream parameter.
    ''' When the workstream differs from the one last stored, it also builds the ordered list of
    ''' that workstream's project IDs that the previous and next buttons step through, then opens
    ''' the first one.
    ''' </summary>
    Protected Sub cboGroupFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboGroupFilter.SelectedIndexChanged
        Dim strProjects As String
        Dim arProjects As List(Of String)

        Dim strWorkstreamName As String
        Dim strOldWorkstreamName As String

        strWorkstreamName = cboGroupFilter.SelectedText
        ' The placeholder entry is ignored, so picking it leaves the grid and the navigation list
        ' unchanged.
        If strWorkstreamName = "---Select---" Then Exit Sub
        SQLCompact.SetParameter("Workstream", strWorkstreamName)
        clsProjects.ShowGrid(grdViews, "WorkstreamName", strWorkstreamName)

        strOldWorkstreamName = clsDL.ReadSetting("Workstream")

        ' Choosing the same workstream again, compared without regard to case, keeps the existing
        ' navigation list and position.
        If strOldWorkstreamName.ToLower = cboGroupFilter.SelectedValue.ToLower Then Exit Sub

        'Build the table containing all the projects positions.
        arProjects = SQLCompact.TableDistinctList("select ID from Projects where WorkstreamName = '" & Replace(strWorkstreamName, "'", "''") & "' order by wbs;", "ID", "{0}", False, False, ";")

        strProjects = clsDL.ListToString(arProjects, ";")
        clsDL.SaveSetting("Projects", strProjects)
        clsDL.SaveSetting("ProjectPos", "0")
        ' ProjectCount stores the last index, not the number of projects. For example, 3 projects
        ' store "2", so positions run from 0 to 2.
        clsDL.SaveSetting("ProjectCount", CStr(arProjects.Count - 1))

        'Save the current workstream
        clsDL.SaveSetting("Workstream", strWorkstreamName)

        ' The list starts at position 0, so Previous is disabled and Next is enabled.
        btPreviousProject.Enabled = False
        btNextProject.Enabled = True

        Edit(arProjects(0))

    End Sub

    Protected Sub grdViews_RowDataBound(ByVal sender As Object, ByVal e As FineUI.GridRowEventArgs) Handles grdViews.RowDataBound

    End Sub


    Protected Sub grdViews_Sort(ByVal sender As Object, ByVal e As FineUI.GridSortEventArgs) Handles grdViews.Sort


    End Sub

    ''' <summary>
    ''' Clear rebinds every lookup list and blanks all fields. The three planned and reporting dates
    ''' are set to today. With no argument the ID box is emptied, and with -1 it reads "-1" for a
    ''' new record.
    ''' </summary>
    Private Sub Clear(Optional ByVal strID As String = "")
        clsFineUI.ComboBox.BindToList(cboPortfolioName, clsPortfolio.DescriptionList(False, False, ";"), True)
        txtBPortfolioID.Text = ""

        cboWorkstreamName.DataSource = clsWorkstream.DescriptionList(False, False, ";")
        cboWorkstreamName.DataBind()


        cboStatusName.DataSource = clsProjectStatus.DescriptionList(False, False, ";")
        cboStatusName.DataBind()


        cboStageName.DataSource = clsProjectStage.DescriptionList(False, False, ";")
        cboStageName.DataBind()

        cboCategoryName.DataSource = clsProjectCategory.DescriptionList(False, False, ";")
        cboCategoryName.DataBind()

        txtBID.Text = strID

        txtBStageID.Text = ""
        txtBStatusID.Text = ""
        cboStageName.SelectedValue = ""
        cboStatusName.SelectedValue = ""

        txtBWorkstreamID.Text = ""
        cboWorkstreamName.SelectedValue = ""

        txtBReference.Text = ""
        dpkReportingDate.SelectedDate = Today.Date

        txtBProjectName.Text = ""

        txtBWbs.Text = ""
        txtBPredecessor.Text = ""
        txtBSuccessor.Text = ""

        dpkPlannedStart.SelectedDate = Today.Date
        dpkPlannedEnd.SelectedDate = Today.Date

        txtBBudget.Text = ""
        txtBExpenditure.Text = ""
        txtBProjectedExpenditure.Text = ""
        txtBActualExpenditure.Text = ""
        txtBJobs.Text = ""
        txtBPercentageProgress.Text = ""
        txtBPlannedProgress.Text = ""
        txtBCategoryID.Text = ""
        txtBPercentageExpenditure.Text = ""
        chkIsActive.Checked = False
        chkIsCriticalPath.Checked = False
        chkIsMilestone.Checked = False
        chkAffectProgress.Checked = False
    End Sub

    ''' <summary>
    ''' Read stores id and action "edit" first and then clears the form. An empty ID therefore
    ''' leaves a blank form, but the saved action still marks the next Save as an update.
    ''' </summary>
    Private Sub Read(ByVal strID As String)
        Dim cProjects As clsProjects

        clsDL.SaveSetting("id", strID)
        clsDL.SaveSetting("action", "edit")

        Clear()

        If Len(strID) = 0 Then Exit Sub

        cProjects = New clsProjects
        cProjects.Read(strID)

        With cProjects
            txtBID.Text = .ID.ToString()
            txtBWorkstreamID.Text = .WorkstreamID.ToString()
            cboWorkstreamName.SelectedValue = .WorkstreamName.ToString()

            txtBReference.Text = .Reference.ToString()

            ' A date that is not valid leaves the picker with no selected date.
            dpkReportingDate.SelectedDate = IIf(IsDate(.ReportingDate), .ReportingDate, Nothing)

            txtBProjectName.Text = .ProjectName.ToString()

            txtBWbs.Text = .Wbs.ToString()
            txtBPredecessor.Text = .Predecessor.ToString()
            txtBSuccessor.Text = .Successor.ToString()


            dpkPlannedStart.SelectedDate = IIf(IsDate(.PlannedStart), .PlannedStart, Nothing)

            dpkPlannedEnd.SelectedDate = IIf(IsDate(.PlannedEnd), .PlannedEnd, Nothing)

            ' Money and percentage values are formatted through MakeMoney for display. Save later
            ' turns them back into numbers with ProperAmount and Val.
            txtBBudget.Text = clsDL.MakeMoney(.Budget.ToString, False)
            txtBExpenditure.Text = clsDL.MakeMoney(.Expenditure.ToString, False)
            txtBProjectedExpenditure.Text = clsDL.MakeMoney(.ProjectedExpenditure.ToString, False)
            txtBActualExpenditure.Text = clsDL.MakeMoney(.ActualExpenditure.ToString, False)
            txtBJobs.Text = .Jobs.ToString()
            txtBPercentageProgress.Text = clsDL.MakeMoney(.PercentageProgress.ToString, False)
            txtBPlannedProgress.Text = clsDL.MakeMoney(.PlannedProgress.ToString, False)

            txtBStatusID.Text = .StatusID.ToString()
            cboStatusName.SelectedValue = .StatusName.ToString

            txtBStageID.Text = .StageID.ToString()
            cboStageName.SelectedValue = .StageName.ToString

            txtBPercentageExpenditure.Text = clsDL.MakeMoney(.PercentageExpenditure.ToString, False)

            ' Flags are stored as "Y" or "N". Any value other than "Y" leaves the box unchecked.
            chkIsActive.Checked = IIf(.IsActive = "Y", True, False)
            chkIsCriticalPath.Checked = IIf(.IsCriticalPath = "Y", True, False)
            chkIsMilestone.Checked = IIf(.IsMilestone = "Y", True, False)
            chkAffectProgress.Checked = IIf(.AffectProgress = "Y", True, False)


            ' PortfolioID goes through Val, so a missing or non-numeric value shows as "0".
            txtBPortfolioID.Text = CStr(Val(.PortfolioID.ToString()))


            cboPortfolioName.SelectedValue = .PortfolioName.ToString

            cboCategoryName.SelectedValue = .CategoryName
            txtBCategoryID.Text = CStr(.CategoryID)
        End With
    End Sub

    ''' <summary>
    ''' Save builds a clsProjects object from the form and writes it, then writes its history. It
    ''' then reloads the form, unless bRead is False, and refreshes the grid for the record's
    ''' workstream. The previous and next handlers pass False because they load another record
    ''' straight afterwards.
    ''' </summary>
    Private Sub Save(Optional ByVal bRead As Boolean = True)
        Dim cProjects As clsProjects


        StrAction = LCase(clsDL.ReadSetting("action"))

        cProjects = New clsProjects

        With cProjects

            ' Only the "edit" action marks the record as existing. Any other action, such as
            ' "create" or "clone", leaves IsNew at its default.
            If StrAction = "edit" Then .IsNew = False

            ' Val turns an empty ID box into "0", and the "-1" used for a new record stays "-1".
            .ID = CStr(Val(txtBID.Text))
            ' Lookup IDs are resolved from the selected descriptions. Val turns a description that
            ' is not found into 0.
            .WorkstreamID = Val(clsWorkstream.IDByDescription(cboWorkstreamName.SelectedText))
            .WorkstreamName = cboWorkstreamName.SelectedText
            .Reference = Val(clsDL.ProperAmount(txtBReference.Text, False))
            .ReportingDate = IIf(IsDate(dpkReportingDate.SelectedDate), dpkReportingDate.SelectedDate, Nothing)

            ' Text fields are passed through ProperCase with "\" as its second argument.
            .ProjectName = clsDL.ProperCase(txtBProjectName.Text, "\")

            .Wbs = clsDL.ProperCase(txtBWbs.Text, "\")
            .Predecessor = clsDL.ProperCase(txtBPredecessor.Text, "\")
            .Successor = clsDL.ProperCase(txtBSuccessor.Text, "\")
            .PlannedStart = IIf(IsDate(dpkPlannedStart.SelectedDate), dpkPlannedStart.SelectedDate, Nothing)
            .PlannedEnd = IIf(IsDate(dpkPlannedEnd.SelectedDate), dpkPlannedEnd.SelectedDate, Nothing)

            .Budget = Val(clsDL.ProperAmount(txtBBudget.Text, False))
            .Expenditure = Val(clsDL.ProperAmount(txtBExpenditure.Text, False))
            .ProjectedExpenditure = Val(clsDL.ProperAmount(txtBProjectedExpenditure.Text, False))
            .ActualExpenditure = Val(clsDL.ProperAmount(txtBActualExpenditure.Text, False))
            .Jobs = Val(clsDL.ProperAmount(txtBJobs.Text, False))
            .PercentageProgress = Val(clsDL.ProperAmount(txtBPercentageProgress.Text, False))
            .PlannedProgress = Val(clsDL.ProperAmount(txtBPlannedProgress.Text, False))

            'Compute the associate RAG status
            .PercentageImage = .PercentageRAG()
            .BudgetImage = .ExpenditureRAG()

            .StatusID = Val(clsProjectStatus.IDByDescription(cboStatusName.SelectedValue))
            .StatusName = cboStatusName.SelectedValue


            .StageID = Val(clsProjectStage.IDByDescription(cboStageName.SelectedValue))
            .StageName = cboStageName.SelectedValue

            .PercentageExpenditure = Val(clsDL.ProperAmount(txtBPercentageExpenditure.Text, False))

            .IsActive = IIf(chkIsActive.Checked, "Y", "N")
            .IsCriticalPath = IIf(chkIsCriticalPath.Checked, "Y", "N")
            .IsMilestone = IIf(chkIsMilestone.Checked, "Y", "N")

            .AffectProgress = IIf(chkAffectProgress.Checked, "Y", "N")

            .PortfolioID = Val(clsPortfolio.IDByDescription(cboPortfolioName.SelectedValue))
            .PortfolioName = cboPortfolioName.SelectedValue


            .CategoryName = cboCategoryName.SelectedValue
            .CategoryID = Val(clsProjectCategory.IDByDescription(cboCategoryName.SelectedValue))

            .CategoryImage = clsProjectCategory.ColorByDescription(cboCategoryName.SelectedValue)
            .CategoryAliasName = clsProjectCategory.AliasNameByDescription(cboCategoryName.SelectedValue)

            ' FieldsToUpdate names the columns written by Save, and DateFields names which of them
            ' are dates.
            .FieldsToUpdate = "ID,WorkstreamID,WorkstreamName,Reference,ReportingDate,ProjectName,Wbs,Predecessor,Successor,PlannedStart,PlannedEnd,Budget,Expenditure,ProjectedExpenditure,ActualExpenditure,Jobs,PercentageProgress,PlannedProgress,PercentageImage,BudgetImage,StatusID,StageID,StatusName,StageName,PercentageExpenditure,IsActive,IsCriticalPath,IsMilestone,AffectProgress,PortfolioID,PortfolioName,CategoryName,CategoryID,CategoryImage,CategoryAliasName"

            .DateFields = "ReportingDate,PlannedStart,PlannedEnd"

            .Save()
            .SaveHistory()
        End With

        ' After the form is reloaded, the Workstream parameter is moved to the saved record's
        ' workstream. The next page load then starts with the same filter.
        If bRead = True Then Edit(cProjects.ID)

        SQLCompact.SetParameter("Workstream", cProjects.WorkstreamName)
        clsProjects.ShowGrid(grdViews, "WorkstreamName", cProjects.WorkstreamName)
    End Sub

    ''' <summary>
    ''' The portfolio list is filled each time the import panel opens. cmdApplyUpload_Click reads
    ''' the selection from it.
    ''' </summary>
    Private Sub btUpload_Click(sender As Object, e As EventArgs) Handles btUpload.Click
        clsFineUI.ComboBox.AddList(cboImportPortfolioName, clsPortfolio.DescriptionList(False, False, ";"), True, True)
        frmImport.Hidden = False


    End Sub

    ''' <summary>
    ''' Clone saves a copy of a record and opens the copy for editing. With no argument it uses the
    ''' ID already stored in settings, which is how the "clone" query action works.
    ''' </summary>
    Private Sub Clone(Optional ByVal StrID As String = "")
        Dim cProjects As clsProjects

        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then clsDL.SaveSetting("id", StrID)

        ' Reading the ID back from settings covers both cases: the ID just passed in, or the one
        ' saved by an earlier request.
        StrID = clsDL.ReadSetting("id")
        cProjects = New clsProjects
        cProjects.Read(StrID)
        With cProjects
            ' ID is set to -1 and ProjectID is copied from it, so ProjectID is -1 as well. Every
            ' field is written because FieldsToUpdate is "*".
            .ID = -1

            'Compute the associate RAG status
            .PercentageImage = .PercentageRAG()
            .BudgetImage = .ExpenditureRAG()

            .ProjectID = .ID
            .FieldsToUpdate = "*"

            .DateFields = "ReportingDate,PlannedStart,PlannedEnd"

            .Save()
        End With

        ' The form is reloaded with whatever ID the object holds after Save.
        Edit(cProjects.ID)

        ' The grid is refreshed for the last chosen workstream, or shows the full report when none
        ' is stored.
        StrID = clsDL.ReadSetting("Workstream")

        If Len(StrID) = 0 Then
            Report()
        Else
            clsProjects.ShowGrid(grdViews, "WorkstreamName", StrID)
        End If

    End Sub

    ''' <summary>
    ''' Next saves the current record without reloading it and advances the stored position. The
    ''' position is clamped at ProjectCount, the last index. For example, with ProjectCount 2,
    ''' position 1 moves to 2 and disables Next, and another click stays at 2.
    ''' </summary>
    Private Sub btNextProject_Click(sender As Object, e As EventArgs) Handles btNextProject.Click
        Dim count, pos As Integer
        Dim strProject As String
        Dim arProjects As List(Of String)

        ' Nothing happens until a workstream has been chosen, because that is what fills the
        ' Projects setting.
        If Len(clsDL.ReadSetting("Projects")) = 0 Then Exit Sub

        Save(False)

        strProject = clsDL.ReadSetting("Projects")
        pos = Val(clsDL.ReadSetting("ProjectPos"))
        count = Val(clsDL.ReadSetting("ProjectCount"))

        arProjects = clsDL.MvToList(strProject, ";")
        pos += 1
        If pos >= count Then
            btNextProject.Enabled = False
            pos = count
        Else
            btNextProject.Enabled = True
        End If

        clsDL.SaveSetting("ProjectPos", pos.ToString)
        btPreviousProject.Enabled = True

        Edit(arProjects(pos))
    End Sub

    ''' <summary>
    ''' Previous mirrors Next. It saves the current record, moves the position down and clamps it at
    ''' 0. For example, from 0 the position stays 0 and Previous is disabled, while Next is always
    ''' re-enabled.
    ''' </summary>
    Private Sub btPreviousProject_Click(sender As Object, e As EventArgs) Handles btPreviousProject.Click
        Dim count, pos As Integer
        Dim strProject As String
        Dim arProjects As List(Of String)

        If Len(clsDL.ReadSetting("Projects")) = 0 Then Exit Sub

        Save(False)


        strProject = clsDL.ReadSetting("Projects")
        pos = Val(clsDL.ReadSetting("ProjectPos"))
        count = Val(clsDL.ReadSetting("ProjectCount"))

        arProjects = clsDL.MvToList(strProject, ";")

        pos -= 1
        If pos < 0 Then
            btPreviousProject.Enabled = False
            pos = 0
        Else
            btPreviousProject.Enabled = True
        End If

        clsDL.SaveSetting("ProjectPos", pos.ToString)
        btNextProject.Enabled = True

        Edit(arProjects(pos))
    End Sub

    Private Sub cmdCancelUpload_Click(sender As Object, e As EventArgs) Handles cmdCancelUpload.Click
        frmImport.Hidden = True
    End Sub

    ''' <summary>
    ''' Import needs a selected portfolio and a file. The original file name, the portfolio and the
    ''' value returned by File_Data for the upload are passed to ImportFile, and the closing alert
    ''' sends the browser back to this page.
    ''' </summary>
    Private Sub cmdApplyUpload_Click(sender As Object, e As EventArgs) Handles cmdApplyUpload.Click
        Dim strFile, strFileToSave, strPortfolio As String

        strFile = ""
        strPortfolio = cboImportPortfolioName.SelectedValue
        ' An empty selection and the "---Select---" placeholder both count as no choice.
        If Len(strPortfolio) = 0 Or strPortfolio = "---Select---" Then
            clsFineUI.MyAlert("Workstream Name Error", "The Workstream Name has not been specified. Please select one from the list.", "")
            Exit Sub
        End If
        If fuFile.HasFile = False Then
            clsFineUI.MyAlert("File Error", "The file to import has not been selected. Please select one from the list.", "")
            Exit Sub
        End If

        strFile = fuFile.PostedFile.FileName
        strFileToSave = Files.File_Data(fuFile)

        clsProjects.ImportFile(strFile, strPortfolio, strFileToSave)

        frmImport.Hidden = True

        clsFineUI.MyAlert("Import Projects File", "The project file '" & strFile & " has been imported!", WebSite.GotoPageScript("frmProjects.aspx"))

    End Sub


    ''' <summary>
    ''' PresentProject copies the record's category template to ~/Files under a cleaned "Workstream-
    ''' ProjectName" name. It fills the placeholder fields, processes the Progress chart and saves
    ''' the result as an image. It then stores the .png path in the "file" setting and offers to
    ''' open frmOfficeViewer.
    ''' </summary>
    Private Sub PresentProject(ByVal strID As String)
        Dim objPowerPoint As PowerPoint

        Dim strOutput As String

        Dim cProject As clsProjects
        Dim strTemplate As String
        Dim strProject As String

        cProject = New clsProjects
        cProject.Read(strID)

        ' The portfolio, workstream and project name must all be present.
        If Len(cProject.PortfolioName) = 0 Or Len(cProject.WorkstreamName) = 0 Or Len(cProject.ProjectName) = 0 Then
            clsFineUI.MyAlert("Portfolio / Workstream / Project Error", "Please select the portfolio and workstream and project to process report for first!", WebSite.GotoPageScript("frmProjects.aspx"))
            Exit Sub
        End If

        strTemplate = clsProjectCategory.TemplateFileByDescription(cProject.CategoryName)

        ' Each category must be linked to a template file. Without one, there is nothing to copy.
        If Len(strTemplate) = 0 Then
            clsFineUI.MyAlert("Presentation Category Error", "The presentation file for this category does not exist. Go to the Data Files section, Project Category, select the category applicable and link that category to a presentation slide for the named category.", "")
            Exit Sub
        End If

        ' The name is built from the workstream and project. For example, "Roads" and "Bridge A"
        ' give "~/Files/" & File_CleanName("Roads- Bridge A") & ".pptx". The copy overwrites any
        ' earlier file with the same name.
        strProject = "~/Files/" & Files.File_CleanName(cProject.WorkstreamName & "- " & cProject.ProjectName) & ".pptx"
        strOutput = strProject
        WebSite.File_Copy(strTemplate, strProject, True)

        ' The virtual path is kept in strOutput for the viewer setting, while the PowerPoint
        ' object is given the mapped physical path.
        strProject = WebSite.MapPath(strProject)

        objPowerPoint = New PowerPoint
        objPowerPoint.FileName = strProject

        objPowerPoint.AddField("projectnamex", cProject.ProjectName.ToString)
        objPowerPoint.AddField("unblockingmeasuresx", cProject.UnblockingMeasures.ToString)
        objPowerPoint.AddField("sponsorx", cProject.Sponsor.ToString)
        objPowerPoint.AddField("budgetx", clsDL.MakeMoney(cProject.Budget.ToString, False))
        objPowerPoint.AddField("descriptionx", cProject.Description.ToString)
        objPowerPoint.AddField("impactx", cProject.Impact.ToString)
        ' Planned dates are shown as month and year only.
        objPowerPoint.AddField("plannedstartx", Format(cProject.PlannedStart, "MMM-yyyy"))
        objPowerPoint.AddField("plannedendx", Format(cProject.PlannedEnd, "MMM-yyyy"))
        objPowerPoint.AddField("progressstatusx", cProject.ProgressStatus.ToString)
        objPowerPoint.AddField("percentageprogressx", cProject.PercentageProgress.ToString & "% complete.")

        ' The demographic fields are written with their label in front, for example "Male = "
        ' followed by the count.
        objPowerPoint.AddField("blackx", "Black = " & cProject.Black.ToString)
        objPowerPoint.AddField("whitex", "White = " & cProject.White.ToString)
        objPowerPoint.AddField("colouredx", "Coloured = " & cProject.Coloured.ToString)
        objPowerPoint.AddField("indianx", "Indian = " & cProject.Indian.ToString)
        objPowerPoint.AddField("otherx", "Other = " & cProject.Other.ToString)

        objPowerPoint.AddField("malex", "Male = " & cProject.Male.ToString)
        objPowerPoint.AddField("femalex", "Female = " & cProject.Female.ToString)
        objPowerPoint.AddField("youthx", "Youth = " & cProject.Youth.ToString)
        objPowerPoint.AddField("pwdx", "PWD = " & cProject.PWD.ToString)
        objPowerPoint.AddField("jobsx", cProject.Jobs.ToString)



        objPowerPoint.AddField("keychallengesx", cProject.KeyChallenges.ToString)

        ' The fields are processed before the Progress chart, and both happen before the deck is
        ' saved as an image.
        objPowerPoint.Process()
        objPowerPoint.ProcessChart("Progress")


        objPowerPoint.SaveAsImage(True)

        cProject = Nothing


        ' The viewer is pointed at the output's virtual path with ".pptx" replaced by ".png".
        clsDL.SaveSetting("file", strOutput.Replace(".pptx", ".png"))

        clsFineUI.MyConfirmation("Preview Presentation", "Would you like to preview the resulting file?", WebSite.GotoPageScript("frmOfficeViewer.aspx"), "")
    End Sub


End Class
