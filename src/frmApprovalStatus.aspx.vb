#Region "Namespace Imports. "
Imports Kimmo
Imports FineUI

#End Region

''' <summary>
''' Each request rebuilds the toolbar buttons in Page_Load, reads an action and id from the query
''' string, and copies them into settings through clsDL.SaveSetting so that later postbacks can read
''' them back with clsDL.ReadSetting. Deletes take two requests: the first shows a confirmation, and
''' the confirmation's OK script reloads the page with a confirmed action code and a token. Edit,
''' Save and Clone all finish by re-reading the record into the form and rebinding the grid.
''' </summary>
Public Class frmApprovalStatus
    Inherits System.Web.UI.Page

#Region "Controls"
    ''' <summary>
    ''' Markup controls; the toolbars declared here get their buttons added in code on every load.
    ''' </summary>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents PageManager1 As Global.FineUI.PageManager
    Protected WithEvents frmComment As Global.FineUI.Window
    Protected WithEvents tblComment As Global.FineUI.Toolbar
    Protected WithEvents txtAddComment As Global.FineUI.TextArea
    Protected WithEvents RegionPanel1 As Global.FineUI.RegionPanel
    Protected WithEvents regLeft As Global.FineUI.Region
    Protected WithEvents tblLeft As Global.FineUI.Toolbar
    Protected WithEvents grdViews As Global.FineUI.Grid
    Protected WithEvents regCenter As Global.FineUI.Region
    Protected WithEvents tblCenter As Global.FineUI.Toolbar
    Protected WithEvents tblBottom As Global.FineUI.Toolbar
    Protected WithEvents SimpleForm1 As Global.FineUI.Form
    Protected WithEvents txtBID As Global.FineUI.TextBox
    Protected WithEvents txtBDescription As Global.FineUI.TextBox

    ''' <summary>
    ''' These are WithEvents fields, so assigning the objects returned by clsFineUI.ToolBar in
    ''' Page_Load is what connects them to the Handles clauses below.
    ''' </summary>
    Private WithEvents btSave As FineUI.Button
    Private WithEvents btEdit As FineUI.Button
    Private WithEvents btDelete As FineUI.SplitButton
    Private WithEvents btDelete1 As FineUI.Button
    Private WithEvents btClone As FineUI.Button
    Private WithEvents btClone1 As FineUI.Button
    Private WithEvents btReport As FineUI.Button
    Private WithEvents btPrint As FineUI.SplitButton
    Private WithEvents btExit As FineUI.Button
    Private WithEvents btSearch As FineUI.TriggerBox
    Private WithEvents btNew As FineUI.Button
    Private WithEvents btNew1 As FineUI.Button
#End Region

#Region "Variables"
    ''' <summary>
    ''' A page instance lasts one request, so these fields start empty on each postback. Values that
    ''' must survive, such as the action and id, are kept through clsDL settings instead.
    ''' </summary>
    Private StrID As String
    Private StrAction As String
    Private StrSearchFor As String
    Private WithEvents FileToUpload As FineUI.FileUpload
    Private WithEvents btUpload As FineUI.Button
    ''' <summary>
    ''' These hold the JavaScript that the confirmation dialogs run on OK and on Cancel. The OK
    ''' script reloads this page with a confirmed action code and a token.
    ''' </summary>
    Private okScript As String
    Private cancelScript As String
    Private WithEvents btLike As FineUI.Button
    Private WithEvents btDislike As FineUI.Button
    Private WithEvents btComment As FineUI.Button
    Private WithEvents btLike1 As FineUI.Button
    Private WithEvents btDislike1 As FineUI.Button
    Private WithEvents btComment1 As FineUI.Button
    Private WithEvents cmdApplyComment As FineUI.Button
    Private WithEvents cmdCancelComment As FineUI.Button
#End Region

#Region "Load"
    ''' <summary>
    ''' Builds the controls on every request, then, on the first GET only, carries out the
    ''' query-string action.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        #Region "Toolbar Buttons"
        ' Dynamic buttons must be recreated before events are raised, or postback clicks on them
        ' would never reach their handlers. This block therefore sits above the IsPostBack return.
        cmdApplyComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdApplyComment", "Add Comment", Icon.Accept, "", "Add a comment", "", "")
        cmdCancelComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdCancelComment", "Cancel", Icon.Cancel, "", "Cancel the comment", "", "")

        btNew = clsFineUI.ToolBar.AddButton(tblLeft, "buttNew", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "")
        btEdit = clsFineUI.ToolBar.AddButton(tblLeft, "buttEdit", "Edit", Icon.None, "~/images/edit16.gif", "Edit record", "", "")
        btClone = clsFineUI.ToolBar.AddButton(tblLeft, "buttClone", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record", "", "")
        btDelete = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttDelete", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record", "", "")
        btReport = clsFineUI.ToolBar.AddButton(tblLeft, "buttReport", "Report", Icon.None, "~/images/report16.gif", "View all records", "", "")
        btPrint = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttPrint", "Print", Icon.None, "~/images/print.gif", "Print All Records", "frmReports.aspx?report=approvalstatus", "")
        clsFineUI.ToolBar.AddFill(tblLeft)
        btSearch = clsFineUI.ToolBar.AddTriggerBox(tblLeft, "btSearch", "Search", "", TriggerIcon.Search, "Search for records", 300)

        btNew1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttNew1", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "")
        btSave = clsFineUI.ToolBar.AddButton(tblCenter, "buttSave", "Save", Icon.None, "~/images/save16.gif", "Save record", "", "")
        btClone1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttClone1", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record", "", "")
        btDelete1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttDelete1", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record", "", "")
        btLike1 = clsFineUI.ToolBar.AddButton(tblCenter, "btLike1", "", Icon.None, "~/images/like.gif", "I like", "", "")
        btComment1 = clsFineUI.ToolBar.AddButton(tblCenter, "btComment1", "", Icon.None, "~/images/commentt16.gif", "Add a comment", "", "")


        clsFineUI.ToolBar.AddFill(tblBottom)
        clsFineUI.ToolBar.AddSeparator(tblBottom)
        clsFineUI.ToolBar.AddText(tblBottom, "txtImport", "Import")
        FileToUpload = clsFineUI.ToolBar.AddFileUpload(tblBottom, "FileToUpload", "Import Approval Status file", 200)
        btUpload = clsFineUI.ToolBar.AddButton(tblBottom, "btUpload", "Upload", Icon.DiskUpload, "", "Upload file", "", "")
        #End Region

        ' FineUI validates SimpleForm1 on the client before btSave posts back.
        btSave.ValidateForms = {"SimpleForm1"}

        StrAction = LCase(WebSite.GetQueryValue("action"))
        ' When clsDL.DeleteUnconfirmed returns True, the action is blanked, so no Select case
        ' below runs and only the grid is shown.
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")

        regLeft.Title = "Approval Status"
        ' Postbacks are handled by the event handlers; everything below acts only on the query
        ' string of a fresh request.
        If IsPostBack Then Return

        frmComment.Hidden = True
        ' The id and action are saved only when present. A confirmation URL such as
        ' "?action=dsc&token=..." carries no id, so the id saved on the previous request is still
        ' there for DeleteRecords to read.
        If Len(StrID) > 0 Then clsDL.SaveSetting("ID", StrID)
        If Len(StrAction) > 0 Then clsDL.SaveSetting("Action", StrAction)

        ' Binds the unfiltered grid first. The "search" case then rebinds it with a filter.
        Report()

        Select Case LCase(StrAction)
            Case "new"
                regCenter.Title = "Add New Approval Status"
                ' "-1" in the id box is the marker Save passes on through Val. The action saved
                ' here is "new", not "edit", so Save leaves IsNew as the class sets it.
                txtBID.Text = "-1"
            Case "edit"
                regCenter.Title = "Edit Approval Status"
                Read(StrID)
            Case "report"
                regCenter.Title = "Approval Status"
            ' The confirmed codes dc, dsc and df map back to the action names that DeleteRecords
            ' switches on, and overwrite the Action setting before it reads it.
            Case "dc" 'Delete Confirmed
                clsDL.SaveSetting("Action", "delete")
                DeleteRecords()
            Case "dsc"
                clsDL.SaveSetting("Action", "deleterecords")
                DeleteRecords()
            Case "deletefile"
                ' This step only asks for confirmation; nothing is deleted until the OK script
                ' reloads the page with action=df.
                okScript = "window.location.href='frmApprovalStatus.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmApprovalStatus.aspx?action=report';"
                cancelScript = ""
                ' StrID comes straight from the query string, so it is HTML-encoded before being
                ' placed in the dialog text.
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & System.Web.HttpUtility.HtmlEncode(StrID) & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "df"
                clsDL.SaveSetting("Action", "deletefile")
                DeleteRecords()
            Case "deleterecords"
                okScript = "window.location.href='frmApprovalStatus.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmApprovalStatus.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "delete"
                okScript = "window.location.href='frmApprovalStatus.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmApprovalStatus.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "exit"
            Case "search"
                ' The search term arrives URL-encoded from btSearch_TriggerClick and filters on
                ' the "Description" column.
                StrSearchFor = WebSite.GetQueryValue("searchfor")
                clsApprovalStatus.ShowGrid(grdViews, "Description", StrSearchFor)
            Case "clone"
                ' Called with no id, so Clone uses the id already held in settings.
                Clone()
        End Select
    End Sub
#End Region

#Region "Button Clicks"
    ''' <summary>
    ''' Marks the form as a new record: the action becomes "create" and the id box gets "-1". The
    ''' integer -1 is converted to the string parameter of Clear.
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
    ''' Stores the id and action, then only shows a confirmation. Its OK script leads to action=dc,
    ''' which reloads the page and runs DeleteRecords against this stored id.
    ''' </summary>
    Public Sub Delete(StrID As String)
        clsDL.SaveSetting("action", "delete")
        clsDL.SaveSetting("id", StrID)
        okScript = "window.location.href='frmApprovalStatus.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmApprovalStatus.aspx?action=report';"
        cancelScript = ""
        clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
    End Sub
    ''' <summary>
    ''' Hides the comment window and rebinds the grid with no filter. Most other actions end here.
    ''' </summary>
    Public Sub Report()
        regLeft.Title = "Approval Status"
        regLeft.Title = "Approval Status"
        frmComment.Hidden = True
        clsApprovalStatus.ShowGrid(grdViews, "", "")
    End Sub
    Private Sub Edit(StrID As String)
        regCenter.Title = "Edit Approval Status"
        Read(StrID)
    End Sub
    ''' <summary>
    ''' Works only from the Action and ID settings, not from the fields; the local StrAction hides
    ''' the class field of the same name. Each action ends with Report, so the grid reflects the
    ''' deletions.
    ''' </summary>
    Public Sub DeleteRecords()
        Dim StrAction As String = clsDL.ReadSetting("Action")
        Dim StrIDs As String = clsDL.ReadSetting("ID")
        Dim strID As String
        Dim intCount As Integer
        Dim itmx As Integer
        Dim itms() As String = {}

        Select Case StrAction
            Case "delete"
                clsApprovalStatus.DeleteByID(StrIDs)
            Case "deleterecords"
                ' The ";"-joined ids are split into itms, and the loop reads positions 1 through
                ' intCount. For example, if StrParse returns 2, DeleteByID runs for itms(1) and
                ' itms(2), and itms(0) is never read.
                intCount = clsDL.StrParse(itms, StrIDs, ";", -1)
                For itmx = 1 To intCount
                    strID = itms(itmx)
                    clsApprovalStatus.DeleteByID(strID)
                Next
            Case "deletefile"
                ' For this action the stored ID value is a file identifier, not a record id.
                clsApprovalStatus.DeleteForFile(StrIDs)
        End Select
        Report()
    End Sub
    Private Sub btSearch_TriggerClick(sender As Object, e As EventArgs) Handles btSearch.TriggerClick
        Dim strText As String
        strText = Trim(btSearch.Text)
        ' Text that is empty or only whitespace stops here. Otherwise the page redirects, so the
        ' search runs through Page_Load's "search" case on a fresh request.
        If Len(strText) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!", MessageBoxIcon.Information, "")
            Return
        End If
        clsFineUI.GotoPage("frmApprovalStatus.aspx?action=search&searchfor=" & Server.UrlEncode(strText), True)
    End Sub
    Private Sub cmdCancelComment_Click(sender As Object, e As EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True
    End Sub
    ''' <summary>
    ''' Collects every selected row id. Count minus one is below zero only when nothing is selected.
    ''' </summary>
    Private Sub btDelete_Click(sender As Object, e As EventArgs) Handles btDelete.Click
        Dim intItems As Integer
        Dim strItems As String
        Dim lstItems As List(Of String) = New List(Of String)

        lstItems = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        intItems = lstItems.Count - 1
        If intItems < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.", MessageBoxIcon.Information, "")
            Return
        End If
        strItems = clsDL.ListToString(lstItems, ";")
        clsDL.SaveSetting("action", "deleterecord")
        clsDL.SaveSetting("id", strItems)
        ' The ";"-joined ids travel in the query string. Page_Load saves them as the ID setting
        ' and asks for confirmation before the dsc reload deletes them.
        clsFineUI.GotoPage("frmApprovalStatus.aspx?action=deleterecords&id=" & strItems, True)
    End Sub
    Private Sub btEdit_Click(sender As Object, e As EventArgs) Handles btEdit.Click
        Dim i As Integer
        Dim lstItems As List(Of String) = New List(Of String)
        lstItems = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        i = lstItems.Count - 1
        ' i is 0 only when exactly one row is selected, so both zero and several selected rows
        ' show the message.
        If i <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.", MessageBoxIcon.Information, "")
            Return
        End If
        StrID = lstItems(0).ToString
        Edit(StrID)
    End Sub
    ''' <summary>
    ''' Deletes the record loaded in the form, identified by the id text box. It still goes through
    ''' the confirmation in Delete.
    ''' </summary>
    Private Sub btDelete1_Click(sender As Object, e As EventArgs) Handles btDelete1.Click
        StrID = txtBID.Text
        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.", MessageBoxIcon.Information, "")
            Return
        End If
        Delete(StrID)
    End Sub
    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        Save()
    End Sub
    Private Sub btExit_Click(sender As Object, e As EventArgs) Handles btExit.Click
        clsFineUI.GotoPage("frmApprovalStatus.aspx?action=exit", True)
    End Sub
    ''' <summary>
    ''' Requires exactly one selected row, so the joined StrID holds a single id.
    ''' </summary>
    Private Sub btLike_Click(sender As Object, e As EventArgs) Handles btLike.Click
        Dim intItems As Integer
        Dim lstItems As List(Of String) = New List(Of String)

        lstItems = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        intItems = lstItems.Count - 1
        If intItems <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", MessageBoxIcon.Information, "")
            Return
        End If
        StrID = clsDL.ListToString(lstItems, ";")
        clsLikes.Likes(StrID, ";", "Approval Status", "", 0, "")
    End Sub
    Private Sub btLike1_Click(sender As Object, e As EventArgs) Handles btLike1.Click
        clsLikes.Likes(txtBID.Text, ";", "Approval Status", txtBDescription.Text, 0, "")
    End Sub
    ''' <summary>
    ''' Reads the record id and name saved by btComment, btComment1 or the grid's comment command
    ''' when the comment window was opened.
    ''' </summary>
    Private Sub cmdApplyComment_Click(sender As Object, e As EventArgs) Handles cmdApplyComment.Click
        Dim StrRecordID As String = clsDL.ReadSetting("RecordID")
        Dim StrRecordName As String = clsDL.ReadSetting("RecordName")
        Dim StrComment As String = txtAddComment.Text

        If Len(StrRecordID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.", MessageBoxIcon.Information, "")
            Return
        End If
        ' CInt requires the stored id to be numeric text, for example "12" or the "-1" placed in
        ' the form by New.
        clsComments.Comments(StrComment, "Approval_Status", CInt(StrRecordID), StrRecordName, 0, "")
        frmComment.Hidden = True
    End Sub
    ''' <summary>
    ''' Exactly one row must be selected, so grdViews.SelectedRowIndex points at the same row whose
    ''' id is stored.
    ''' </summary>
    Private Sub btComment_Click(sender As Object, e As EventArgs) Handles btComment.Click
        Dim intItems As Integer
        Dim lstItems As List(Of String) = New List(Of String)

        lstItems = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        intItems = lstItems.Count - 1
        If intItems <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", MessageBoxIcon.Information, "")
            Return
        End If
        StrID = clsDL.ListToString(lstItems, ";")
        clsDL.SaveSetting("RecordID", StrID)
        ' The row text is split on clsDL.VM, and its second field is stored as the record name
        ' shown with the comment.
        clsDL.SaveSetting("RecordName", clsDL.MvField(clsFineUI.Grid.GetRow(grdViews, grdViews.SelectedRowIndex, clsDL.VM, True), 2, clsDL.VM))
        frmComment.Hidden = False
    End Sub
    ''' <summary>
    ''' Takes the id and name from the edit form instead of the grid.
    ''' </summary>
    Private Sub btComment1_Click(sender As Object, e As EventArgs) Handles btComment1.Click
        StrID = txtBID.Text
        clsDL.SaveSetting("RecordID", StrID)
        clsDL.SaveSetting("RecordName", txtBDescription.Text)
        frmComment.Hidden = False
    End Sub
    ''' <summary>
    ''' Exactly one selected row is required, the same rule as Edit.
    ''' </summary>
    Private Sub btClone_Click(sender As Object, e As EventArgs) Handles btClone.Click
        Dim intItems As Integer
        Dim lstItems As List(Of String) = New List(Of String)

        lstItems = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        intItems = lstItems.Count - 1
        If intItems <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.", MessageBoxIcon.Information, "")
            Return
        End If
        StrID = lstItems(0).ToString
        Clone(StrID)
    End Sub
    Private Sub btClone1_Click(sender As Object, e As EventArgs) Handles btClone1.Click
        Clone(txtBID.Text)
    End Sub
#End Region

#Region "Grid Events"
    ''' <summary>
    ''' Stores the new page index on the grid. Nothing is rebound in this handler.
    ''' </summary>
    Protected Sub grdViews_PageIndexChange(ByVal sender As Object, ByVal e As Global.FineUI.GridPageEventArgs) Handles grdViews.PageIndexChange
        grdViews.PageIndex = e.NewPageIndex
    End Sub
    ''' <summary>
    ''' The id for edit, clone and delete comes from column 0 of the row. The like and comment
    ''' commands instead take fields 1 and 2 of the clsDL.VM-delimited row text as the id and name.
    ''' </summary>
    Protected Sub grdViews_RowCommand(sender As Object, e As GridCommandEventArgs) Handles grdViews.RowCommand
        Dim StrCommand As String = e.CommandName
        Dim strID As String = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        Dim strValue As String = clsFineUI.Grid.GetRow(grdViews, e.RowIndex, clsDL.VM, True)
        Dim StrRecordID As String = ""
        Dim StrRecordName As String = ""
        Select Case StrCommand.ToLower
            Case "edit"
                Edit(strID)
            Case "clone"
                Clone(strID)
            Case "delete"
                Delete(strID)
            Case "like"
                StrRecordID = clsDL.MvField(strValue, 1, clsDL.VM)
                StrRecordName = clsDL.MvField(strValue, 2, clsDL.VM)
                clsLikes.Likes(StrRecordID, ";", "Approval Status", StrRecordName, 0, "")
            Case "comment"
                StrRecordID = clsDL.MvField(strValue, 1, clsDL.VM)
                StrRecordName = clsDL.MvField(strValue, 2, clsDL.VM)
                clsDL.SaveSetting("RecordID", StrRecordID)
                clsDL.SaveSetting("RecordName", StrRecordName)
                frmComment.Hidden = False
            ' The dislike command is accepted but does nothing.
            Case "dislike"

        End Select
    End Sub
    Protected Sub grdViews_RowDoubleClick(ByVal sender As Object, ByVal e As Global.FineUI.GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        Dim StrID As String
        StrID = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        Edit(StrID)
    End Sub
    Protected Sub grdViews_RowDataBound(ByVal sender As Object, ByVal e As Global.FineUI.GridRowEventArgs) Handles grdViews.RowDataBound

    End Sub
    Protected Sub grdViews_Sort(ByVal sender As Object, ByVal e As Global.FineUI.GridSortEventArgs) Handles grdViews.Sort

    End Sub
#End Region

#Region "Data Layer Functions"
    ''' <summary>
    ''' Called with no argument, it leaves the id box empty as well as the description.
    ''' </summary>
    Private Sub Clear(Optional strID As String = "")
        txtBID.Text = strID
        txtBDescription.Text = ""
    End Sub
    ''' <summary>
    ''' Saves the id with action "edit" so that a later Save updates this record. With an empty id
    ''' the form is just cleared.
    ''' </summary>
    Private Sub Read(strID As String)
        clsDL.SaveSetting("id", strID)
        clsDL.SaveSetting("action", "edit")
        Clear()
        If Len(strID) = 0 Then Return
        With New clsApprovalStatus
            .Read(strID)
            txtBID.Text = .ID.ToString
            txtBDescription.Text = .Description.ToString
        End With
    End Sub
    ''' <summary>
    ''' The action comes from settings, not the field. Only "edit" clears IsNew; "create", "new" and
    ''' "clone" leave it as the class sets it.
    ''' </summary>
    Private Sub Save()
        StrAction = LCase(clsDL.ReadSetting("action"))
        With New clsApprovalStatus
            If StrAction = "edit" Then .IsNew = False
            ' Val turns the id text into a number: "12" gives 12, "-1" gives -1, and empty text
            ' gives 0.
            .ID = Val(txtBID.Text)
            .Description = clsDL.ProperCase(txtBDescription.Text, "\")
            .Save()
            ' Reloads the record by .ID as it stands after Save, and switches the saved action to
            ' "edit", so a second Save on the same form takes the edit path.
            Edit(.ID)
        End With
        Report()
    End Sub
    Private Sub btUpload_Click(sender As Object, e As EventArgs) Handles btUpload.Click
        Dim strFilename As String = ""
        Dim strData As String
        ' With no file chosen, only an alert is shown and nothing is imported.
        If FileToUpload.HasFile = False Then
            clsFineUI.MyAlert("File Error", "The file to import has not been selected. Please select one from the list.", "")
            Return
        End If
        strFilename = FileToUpload.PostedFile.FileName
        clsFineUI.MyAlert("Import Approval Status File", "You have selected to import a file." & vbNewLine & _
                    "Please ensure that this file meets the import requirements." & vbNewLine & vbNewLine & _
                    "File Name: " & strFilename, "")
        strData = Files.File_Data(FileToUpload)
        ' File_Token reduces the posted name, split on "\", to the part ImportFile records. The
        ' file's contents are passed alongside it.
        clsApprovalStatus.ImportFile(Files.File_Token(strFilename, Files.FileTokenType.FullFilename, "\", False), strData)
        Report()
    End Sub
    ''' <summary>
    ''' When an id is given it replaces the stored one. Either way the record is read from the
    ''' stored id, so Clone() from Page_Load copies the last record stored.
    ''' </summary>
    Private Sub Clone(Optional StrID As String = "")
        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then
            clsDL.SaveSetting("id", StrID)
        End If
        StrID = clsDL.ReadSetting("id")
        With New clsApprovalStatus
            .Read(StrID)
            ' Setting ID to -1 before saving uses the same new-record marker as the New buttons,
            ' so the copy is saved under that id rather than over the source.
            .ID = -1
            .Save()
            Edit(.ID)
        End With
        Report()
    End Sub
#End Region

End Class
