Imports FineUI
Imports Kimmo

Public Partial Class frmProjectCategory
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Toolbar controls are created in code on every request by Page_Load. WithEvents lets the
    ''' Handles clauses below bind their click events once each one is assigned.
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
    ''' <summary>
    ''' Holds the record ID taken from the query string "id" in Page_Load. Several click handlers
    ''' overwrite it with the selected grid row or the form's ID box.
    ''' </summary>
    Dim StrID As String
    ''' <summary>
    ''' Lower-cased query-string action, which picks the branch Page_Load runs on first load. Save
    ''' reuses it to hold the "action" setting instead.
    ''' </summary>
    Dim StrAction As String
    Dim StrSearchFor As String
    Private WithEvents FileToUpload As FineUI.FileUpload
    Private WithEvents btUpload As FineUI.Button
    ''' <summary>
    ''' JavaScript run when the user confirms a delete. It navigates back to this page with a short
    ''' delete action code and a token from clsDL.DeleteToken.
    ''' </summary>
    Dim okScript As String
    Dim cancelScript As String
    Private WithEvents btLike As FineUI.Button
    Private WithEvents btDislike As FineUI.Button
    Private WithEvents btComment As FineUI.Button
    Private WithEvents btLike1 As FineUI.Button
    Private WithEvents btDislike1 As FineUI.Button
    Private WithEvents btComment1 As FineUI.Button
    Private WithEvents cmdApplyComment As FineUI.Button
    Private WithEvents cmdCancelComment As FineUI.Button

    ''' <summary>
    ''' Builds all toolbars first, then reads the query string. Dynamically added FineUI buttons
    ''' must exist again on each postback, otherwise their click events would not reach the
    ''' handlers.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' These two buttons sit in the comment panel, frmComment, which stays hidden until a
        ' comment is started from the grid or the edit toolbar.
        cmdApplyComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdApplyComment", "Add Comment", Icon.Accept, "", "Add a comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        cmdCancelComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdCancelComment", "Cancel", Icon.Cancel, "", "Cancel the comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)

        ' Toolbar over the grid. Its New, Edit, Clone, Delete and Report buttons act on selected
        ' grid rows.
        btNew = clsFineUI.ToolBar.AddButton(tblLeft, "buttNew", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btEdit = clsFineUI.ToolBar.AddButton(tblLeft, "buttEdit", "Edit", Icon.None, "~/images/edit16.gif", "Edit record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btClone = clsFineUI.ToolBar.AddButton(tblLeft, "buttClone", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btDelete = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttDelete", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btReport = clsFineUI.ToolBar.AddButton(tblLeft, "buttReport", "Report", Icon.None, "~/images/report16.gif", "View all records", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        ' The Print split button carries a URL that opens the project category report page.
        btPrint = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttPrint", "Print", Icon.None, "~/images/print.gif", "Print All Records", "frmReports.aspx?report=projectcategory", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        clsFineUI.ToolBar.AddFill(tblLeft)
        btSearch = clsFineUI.ToolBar.AddTriggerBox(tblLeft, "btSearch", "Search", "", TriggerIcon.Search, "Search for records", 180)

        ' Toolbar over the edit form. Its buttons act on the record in txtBID rather than on a
        ' grid selection.
        btNew1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttNew1", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btSave = clsFineUI.ToolBar.AddButton(tblCenter, "buttSave", "Save", Icon.None, "~/images/save16.gif", "Save record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btClone1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttClone1", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btDelete1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttDelete1", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btLike1 = clsFineUI.ToolBar.AddButton(tblCenter, "btLike1", "", Icon.None, "~/images/like.gif", "I like", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btComment1 = clsFineUI.ToolBar.AddButton(tblCenter, "btComment1", "", Icon.None, "~/images/commentt16.gif", "Add a comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)

        ' Bottom toolbar for importing a project category file through FileToUpload and btUpload.
        clsFineUI.ToolBar.AddFill(tblBottom)
        clsFineUI.ToolBar.AddSeparator(tblBottom)
        clsFineUI.ToolBar.AddText(tblBottom, "txtImport", "Import")
        FileToUpload = clsFineUI.ToolBar.AddFileUpload(tblBottom, "FileToUpload", "Import Project Category file", 200)
        btUpload = clsFineUI.ToolBar.AddButton(tblBottom, "btUpload", "Upload", Icon.PageLightning, "", "Upload file", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)

        ' FineUI validates the controls of SimpleForm1 on the client before the Save postback is
        ' sent.
        btSave.ValidateForms = New String() {"SimpleForm1"}

        ' When clsDL.DeleteUnconfirmed returns True for this action, the action is blanked. Then
        ' no branch of the Select below runs, and only the grid from Report() is shown.
        StrAction = LCase(WebSite.GetQueryValue("action"))
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")
        regLeft.Title = "Project Category"

        ' Postbacks do nothing here beyond rebuilding toolbars. Their work is done in the event
        ' handlers.
        If IsPostBack Then
        Else

            frmComment.Hidden = True
            ' ID and Action go into clsDL settings so later requests can read them back.
            ' DeleteRecords relies on this when the query string no longer has them.
            If (Len(StrID) > 0) Then
                clsDL.SaveSetting("ID", StrID)
            End If
            If Len(StrAction) > 0 Then
                clsDL.SaveSetting("Action", StrAction)
            End If


            ' The full grid is loaded first. The "search" branch then replaces it with filtered
            ' rows.
            Report()
            Select Case LCase(StrAction)
                Case "new"
                    regCenter.Title = "Add New Project Category"
                    ' "-1" in the ID box marks a record not yet saved. Save converts it with Val
                    ' to the ID -1.
                    txtBID.Text = "-1"
                Case "edit"
                    regCenter.Title = "Edit Project Category"
                    Edit(StrID)
                Case "report"
                    regCenter.Title = "Project Category"
                ' "dc", "dsc" and "df" are the targets of the confirmation scripts for "delete",
                ' "deleterecords" and "deletefile". The request that shows the confirmation has
                ' already saved the ID. For example, action=delete&id=7 stores ID 7, and the later
                ' action=dc request sets Action to "delete" so DeleteRecords removes 7.
                Case "dc"
                    clsDL.SaveSetting("Action", "delete")
                    DeleteRecords()
                Case "dsc"
                    clsDL.SaveSetting("Action", "deleterecords")
                    DeleteRecords()
                Case "deletefile"
                    ' Asks before deleting every record imported from the file named in the id
                    ' query value. The value is HTML-encoded before it goes into the message.
                    okScript = "window.location.href='frmProjectCategory.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmProjectCategory.aspx?action=report';"     'Not used!
                    ' With an empty cancel script, choosing No just closes the confirmation and
                    ' leaves the page as it is.
                    cancelScript = ""       ' Do not run any script!
                    clsFineUI.MyConfirmation("Confirm Delete", String.Concat("Are you sure that you want to delete all the records for file '", System.Web.HttpUtility.HtmlEncode(StrID), "'? If you choose Yes, your actions cannot be undone. Delete?"), okScript, cancelScript)
                Case "df"
                    clsDL.SaveSetting("Action", "deletefile")
                    DeleteRecords()
                Case "deleterecords"
                    okScript = "window.location.href='frmProjectCategory.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmProjectCategory.aspx?action=report';"     'Not used!
                    cancelScript = ""       ' Do not run any script!
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "delete"
                    okScript = "window.location.href='frmProjectCategory.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmProjectCategory.aspx?action=report';"     'Not used!
                    cancelScript = ""       ' Do not run any script!
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "exit"
                Case "search"
                    '-------------------------------------
                    '--- Show the grid but only for the search Results
                    '-------------------------------------
                    StrSearchFor = WebSite.GetQueryValue("searchfor")
                    ' Filters the grid on the Description column with the URL-decoded text that
                    ' btSearch_TriggerClick put in the query string.
                    clsProjectCategory.ShowGrid(grdViews, "Description", StrSearchFor)
                Case "clone"
                    ' Called with no ID, so Clone falls back to the "id" setting saved above from
                    ' the query string.
                    Clone()
            End Select
        End If
    End Sub

    Private Sub btNew_Click(sender As Object, e As EventArgs) Handles btNew.Click
        ' Action "create" means Save leaves IsNew at its default instead of forcing an update.
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        ' The integer -1 is converted to the string "-1" for the optional parameter, so the form
        ' shows a new, unsaved record.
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
    ''' Stores the ID, then shows a confirmation. Choosing Yes reloads the page with action=dc,
    ''' which deletes the stored ID through DeleteRecords.
    ''' </summary>
    Sub Delete(ByVal StrID As String)
        clsDL.SaveSetting("action", "delete")
        clsDL.SaveSetting("id", StrID)
        okScript = "window.location.href='frmProjectCategory.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmProjectCategory.aspx?action=report';"     'Not used!
        cancelScript = ""       ' Do not run any script!
        clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
    End Sub
    Sub Report()
        regLeft.Title = "Project Category"
        ' Hides the comment panel as well, so any comment in progress is dropped when the grid
        ' reloads.
        regLeft.Title = "Project Category"

        frmComment.Hidden = True
        clsProjectCategory.ShowGrid(grdViews, "", "")
    End Sub
    Private Sub Edit(StrID As String)
        regCenter.Title = "Edit Project Category"
        Read(StrID)
    End Sub

    ''' <summary>
    ''' Reads both Action and ID from the clsDL settings, not from the query string. The
    ''' confirm-step request saves them before it navigates here.
    ''' </summary>
    Sub DeleteRecords()
        '
        '--- Three options for delets:
        '1. delete a record.  Must be an ID
        '2. Delete:  Project_Category;X;Y;Z; where X, Y or Z are ID;s for items to remove
        '
        Dim j As Integer
        Dim IDX As String
        Dim total As Integer
        Dim strParts() As String
        Dim deleteAction As String
        Dim deleteID As String
        deleteAction = clsDL.ReadSetting("Action")
        deleteID = clsDL.ReadSetting("ID")
        '--- Check for multiples
        ReDim strParts(-1)

        Select Case deleteAction
            Case "delete"
                clsProjectCategory.DeleteByID(deleteID)

            Case "deleterecords"
                ' The loop reads parts 1 through total. For example, ID "5;9" gives total 2, and
                ' records 5 and 9 are deleted one at a time.
                total = clsDL.StrParse(strParts, deleteID, ";", -1)
                For j = 1 To total
                    IDX = strParts(j)
                    clsProjectCategory.DeleteByID(IDX)      'Delete each of the records remaining
                Next j
            Case "deletefile"
                ' Here the stored ID is a file name. Every record imported from that file is
                ' removed.
                clsProjectCategory.DeleteForFile(deleteID)
            Case Else
        End Select
        ' Any other action deletes nothing, but the grid is still refreshed.
        Report()
    End Sub
    Private Sub btSearch_TriggerClick(sender As Object, e As EventArgs) Handles btSearch.TriggerClick
        ' This local variable hides the class field of the same name. The search text reaches
        ' Page_Load only through the URL.
        Dim StrSearchFor As String = Trim(btSearch.Text)
        If Len(StrSearchFor) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!", MessageBoxIcon.Information, "")
            Return
        End If
        ' The text is URL-encoded so characters such as & or spaces survive in the searchfor query
        ' value.
        clsFineUI.GotoPage("frmProjectCategory.aspx?action=search&searchfor=" & Server.UrlEncode(StrSearchFor), True)
    End Sub

    Private Sub cmdCancelComment_Click(sender As Object, e As EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True
    End Sub

    Private Sub btDelete_Click(sender As Object, e As EventArgs) Handles btDelete.Click
        Dim lastIndex As Integer
        Dim lstIDs As List(Of String) = New List(Of String)
        ' More than one row may be selected. Only an empty selection is refused, giving lastIndex
        ' -1.
        lstIDs = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        lastIndex = lstIDs.Count - 1
        If lastIndex < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.", MessageBoxIcon.Information, "")
            Return
        End If
        ' The IDs are joined with ";", such as "5;9", and sent as the id query value. Page_Load
        ' then stores them and asks for confirmation before the dsc step.
        Dim strIDs As String = clsDL.ListToString(lstIDs, ";")
        clsDL.SaveSetting("action", "deleterecord")
        clsDL.SaveSetting("id", strIDs)
        clsFineUI.GotoPage("frmProjectCategory.aspx?action=deleterecords&id=" & strIDs, True)
    End Sub

    Private Sub btEdit_Click(sender As Object, e As EventArgs) Handles btEdit.Click
        Dim lastIndex As Integer
        Dim lstIDs As List(Of String) = New List(Of String)
        lstIDs = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        lastIndex = lstIDs.Count - 1
        ' Passes only when exactly one row is selected. With two rows, lastIndex is 1 and the
        ' message is shown.
        If lastIndex <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.", MessageBoxIcon.Information, "")
            Return
        End If
        StrID = lstIDs.Item(0).ToString
        Edit(StrID)
    End Sub

    Private Sub btDelete1_Click(sender As Object, e As EventArgs) Handles btDelete1.Click
        ' Reads the ID of the record loaded in the edit form. An empty box means no record is
        ' loaded.
        StrID = txtBID.Text      ' The selected record when the user clicked the Delete button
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
        clsFineUI.GotoPage("frmProjectCategory.aspx?action=exit", True)
    End Sub

    ''' <summary>
    ''' Likes the single selected grid row. The selection check is the same exactly-one test as
    ''' Edit.
    ''' </summary>
    Private Sub btLike_Click(sender As Object, e As EventArgs) Handles btLike.Click
        Dim lastIndex As Integer
        Dim lstIDs As List(Of String) = New List(Of String)
        lstIDs = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        lastIndex = lstIDs.Count - 1
        If lastIndex <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", MessageBoxIcon.Information, "")
            Return
        End If
        StrID = clsDL.ListToString(lstIDs, ";")
        clsLikes.Likes(StrID, ";", "Project Category", "", 0, "")
    End Sub

    Private Sub btLike1_Click(sender As Object, e As EventArgs) Handles btLike1.Click
        ' Likes the record in the edit form, passing its description as the record name.
        clsLikes.Likes(txtBID.Text, ";", "Project Category", txtBDescription.Text, 0, "")
    End Sub


    ''' <summary>
    ''' RecordID and RecordName are set by btComment_Click, btComment1_Click or the grid's "comment"
    ''' row command before the panel is shown.
    ''' </summary>
    Private Sub cmdApplyComment_Click(sender As Object, e As EventArgs) Handles cmdApplyComment.Click

        Dim RecordID As String
        Dim RecordName As String
        '
        '--- Get the text for the Comment and save it to the database.
        '
        RecordID = clsDL.ReadSetting("RecordID")
        RecordName = clsDL.ReadSetting("RecordName")
        ' The empty check also keeps CInt from being given an empty string. Any non-numeric ID
        ' would still fail in CInt.
        If Len(RecordID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.", MessageBoxIcon.Information, "")
            Return
        End If
        clsComments.Comments(txtAddComment.Text, "Project_Category", CInt(RecordID), RecordName, 0, "")
        frmComment.Hidden = True
    End Sub

    Private Sub btComment_Click(sender As Object, e As EventArgs) Handles btComment.Click
        Dim lastIndex As Integer
        Dim lstIDs As List(Of String) = New List(Of String)
        lstIDs = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        lastIndex = lstIDs.Count - 1
        If lastIndex <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", MessageBoxIcon.Information, "")
            Return
        End If
        StrID = clsDL.ListToString(lstIDs, ";")
        clsDL.SaveSetting("RecordID", StrID)
        ' The record name is field 2 of the selected row's values, joined with clsDL.VM. The same
        ' field is used by the grid's row commands.
        Dim strRow As String = clsFineUI.Grid.GetRow(grdViews, grdViews.SelectedRowIndex, clsDL.VM, True)
        clsDL.SaveSetting("RecordName", clsDL.MvField(strRow, 2, clsDL.VM))
        frmComment.Hidden = False
    End Sub

    Private Sub btComment1_Click(sender As Object, e As EventArgs) Handles btComment1.Click
        ' Comments on the record in the edit form. An empty ID here is caught later in
        ' cmdApplyComment_Click.
        StrID = txtBID.Text
        clsDL.SaveSetting("RecordID", StrID)
        clsDL.SaveSetting("RecordName", txtBDescription.Text)
        frmComment.Hidden = False
    End Sub

    Private Sub btClone_Click(sender As Object, e As EventArgs) Handles btClone.Click
        Dim lastIndex As Integer
        Dim lstIDs As List(Of String) = New List(Of String)
        lstIDs = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        lastIndex = lstIDs.Count - 1
        If lastIndex <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.", MessageBoxIcon.Information, "")
            Return
        End If
        ' Clones the single selected row. Clone stores this ID in the "id" setting before reading
        ' it back.
        StrID = lstIDs.Item(0).ToString
        Clone(StrID)
    End Sub

    Private Sub btClone1_Click(sender As Object, e As EventArgs) Handles btClone1.Click
        Clone(txtBID.Text)
    End Sub

    Protected Sub grdViews_PageIndexChange(sender As Object, e As GridPageEventArgs) Handles grdViews.PageIndexChange
        ' Only the page index is updated here. No grid data is reloaded in this handler.
        grdViews.PageIndex = e.NewPageIndex
    End Sub

    Protected Sub grdViews_RowCommand(sender As Object, e As GridCommandEventArgs) Handles grdViews.RowCommand
        '---------------------------------
        '--- Check the right mouse click funtions for commenting and like/dislike ...
        '---------------------------------
        Dim commandName As String = e.CommandName
        ' The ID for edit, clone and delete comes from column 0 of the clicked row. Like and
        ' comment take fields 1 and 2 from the VM-joined row text instead.
        Dim StrID As String = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        Dim RecID As String
        Dim RecName As String
        Dim strRow As String = clsFineUI.Grid.GetRow(grdViews, e.RowIndex, clsDL.VM, True)
        RecID = ""
        RecName = ""

        Select Case commandName.ToLower()
            Case "edit"
                Edit(StrID)
            Case "clone"
                Clone(StrID)
            Case "delete"
                Delete(StrID)
            Case "like"
                RecID = clsDL.MvField(strRow, 1, clsDL.VM)
                RecName = clsDL.MvField(strRow, 2, clsDL.VM)
                clsLikes.Likes(RecID, ";", "Project Category", RecName, 0, "")
            Case "comment"
                RecID = clsDL.MvField(strRow, 1, clsDL.VM)
                RecName = clsDL.MvField(strRow, 2, clsDL.VM)
                ' Keeps the row's ID and name in settings for cmdApplyComment_Click, then opens
                ' the comment panel.
                clsDL.SaveSetting("RecordID", RecID)
                clsDL.SaveSetting("RecordName", RecName)
                frmComment.Hidden = False
            Case "dislike"
        End Select
    End Sub

    Protected Sub grdViews_RowDoubleClick(sender As Object, e As GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        'edit the current row.
        Dim rowID As String = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        Edit(rowID)
    End Sub

    Protected Sub grdViews_RowDataBound(sender As Object, e As GridRowEventArgs) Handles grdViews.RowDataBound
        'The data is being bound to the datatable
        'Use this to format columns, etc ...
    End Sub

    Protected Sub grdViews_Sort(sender As Object, e As GridSortEventArgs) Handles grdViews.Sort
    End Sub


    ''' <summary>
    ''' Refills both colour combo boxes with the same six colours and empties every field. With no
    ''' argument the ID box is left empty, so Read can fill it in afterwards.
    ''' </summary>
    Private Sub Clear(Optional ByVal newID As String = "")

        txtBID.Text = newID
        clsFineUI.ComboBox.AddItems(cboColor, True, New String() {"Red", "Orange", "Green", "Gray", "Blue", "Purple"})
        clsFineUI.ComboBox.AddItems(cboAliasColor, True, New String() {"Red", "Orange", "Green", "Gray", "Blue", "Purple"})
        txtBDescription.Text = ""
        cboColor.SelectedValue = ""
        txtBTemplateFile.Text = ""
        fileUTemplateFile.Text = ""
        txtBAliasName.Text = ""
        fileUTemplateFile.Text = ""
        txtColorIndex.Text = ""
        cboAliasColor.SelectedValue = ""
    End Sub
    '
    '--- ADD OR UPDATE
    '
    Private Sub Read(ByVal recordID As String)
        Dim objCategory As clsProjectCategory
        ' Marks the session as editing this ID, so the next Save updates the record instead of
        ' inserting it.
        clsDL.SaveSetting("id", recordID)
        clsDL.SaveSetting("action", "edit")
        Clear()
        ' An empty ID leaves a cleared form with no record loaded.
        If (Len(recordID) = 0) Then Return

        objCategory = New clsProjectCategory
        objCategory.Read(recordID)
        With objCategory
            txtBID.Text = .ID.ToString
            txtBDescription.Text = .Description.ToString
            cboColor.SelectedValue = .Color.ToString
            txtBTemplateFile.Text = .TemplateFile.ToString
            txtColorIndex.Text = .ColorIndex.ToString
            txtBAliasName.Text = .AliasName.ToString
            cboAliasColor.SelectedValue = .AliasNameColor
            ' The template preview is shown only when the record has an image path. Otherwise the
            ' viewer keeps what it had.
            If Len(.TemplateImage) > 0 Then
                Viewer.IFrameUrl = .TemplateImage
                Viewer.Layout = Layout.Fit

            End If
        End With
    End Sub
    '
    '--- ADD OR UPDATE
    '
    Private Sub Save()
        Dim objCategory As clsProjectCategory
        ' Save reads the "action" setting, not the query string. Read sets it to "edit", while New
        ' and Clone set "create" and "clone".
        StrAction = LCase(clsDL.ReadSetting("action"))

        objCategory = New clsProjectCategory()
        With objCategory
            If StrAction = "edit" Then
                ' IsNew is changed only for updates. New and cloned records keep the
                ' clsProjectCategory default.
                .IsNew = False          'UPDATE record
            End If
            ' Val turns "-1" into -1, and it turns empty or non-numeric text into 0.
            .ID = Val(txtBID.Text)

            ' The description goes through clsDL.ProperCase with a backslash argument before it is
            ' stored.
            .Description = clsDL.ProperCase(txtBDescription.Text, "\")
            .Color = cboColor.SelectedText
            .TemplateFile = txtBTemplateFile.Text
            .ColorIndex = Val(txtColorIndex.Text)
            .AliasName = txtBAliasName.Text
            .AliasNameColor = cboAliasColor.SelectedText
            .Save()
        End With

        ' Reloads the saved record, which also sets the action back to "edit", and then refreshes
        ' the grid.
        Edit(CStr(objCategory.ID))
        Report()
    End Sub
    '------------------
    Private Sub btUpload_Click(sender As Object, e As EventArgs) Handles btUpload.Click
        Dim strData As String
        Dim strFileName As String = ""
        'Get and check the file exists!
        If Not FileToUpload.HasFile Then
            clsFineUI.MyAlert("File Error", "The file to import has not been selected. Please select one from the list.", "")
            Return
        Else
            strFileName = FileToUpload.PostedFile.FileName
        End If
        ' The file name is HTML-encoded before it is shown in the alert.
        clsFineUI.MyAlert("Import Project Category File", "You have selected to import a file." & vbCrLf & "Please ensure that this file meets the import requirements." & vbCrLf & vbCrLf & "File Name: " & System.Web.HttpUtility.HtmlEncode(strFileName), "")
        'Saves the file
        strData = Files.File_Data(FileToUpload)

        ' The import is tagged with the file-name token of the posted path, split on backslash.
        ' The "deletefile" action later matches records by that name.
        clsProjectCategory.ImportFile(Files.File_Token(strFileName, Files.FileTokenType.FileName, "\", False), strData)
        Report()
    End Sub
    Private Sub Clone(Optional ByVal StrID As String = "")
        Dim objCategory As clsProjectCategory
        ' Stores "clone" as the action. Edit below then switches it back to "edit" for the new
        ' copy.
        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then     'its not a New Record Being Added
            clsDL.SaveSetting("id", StrID)          'id of the record that is being cloned
        End If
        ' When no ID was passed, the ID is taken from the setting saved by an earlier request.
        StrID = clsDL.ReadSetting("id")     'id of the record to clone

        'Get the details of StrID and change it to a new ID and save it.
        objCategory = New clsProjectCategory
        objCategory.Read(StrID)
        ' Setting ID to -1 makes Save write a new record with the copied field values. The source
        ' record is left unchanged.
        objCategory.ID = -1
        objCategory.Save()        ' Save it

        ' Opens whichever ID the object holds after Save, then reloads the grid.
        Edit(objCategory.ID)
        Report()        'Show the grid
    End Sub
    Public Sub fileUTemplateFile_FileSelected(sender As Object, e As EventArgs) Handles fileUTemplateFile.FileSelected
        ' Stores the uploaded template under "Files" and records its path against the current ID.
        ' It then renders the workbook as an image and loads that into the viewer.
        txtBTemplateFile.Text = fileUTemplateFile.Save("Files")
        clsProjectCategory.SaveTemplate(txtBTemplateFile.Text, txtBID.Text)
        Dim xls As New MyExcel
        xls.OriginalFile = txtBTemplateFile.Text
        xls.SaveAsImage(True)
        Viewer.IFrameUrl = xls.ImageFileName
        xls = Nothing
    End Sub

End Class
