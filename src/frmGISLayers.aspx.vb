Imports FineUI
Imports Kimmo

''' <summary>
''' Maintains GIS layer records through two panels: a grid of all layers with a search box on the
''' left, and an edit form on the right. Actions arrive as an "action" query value on first load, or
''' as toolbar and grid events on postback. Both paths pass the record ID and current action through
''' clsDL.SetParameter and GetParameter, so later requests and Save can read values stored by
''' earlier ones. Each delete takes two requests: the first shows a confirmation whose OK link
''' carries a clsDL.DeleteToken, and the second runs DeleteRecords. Save, Clone and DeleteRecords
''' all finish by reloading the grid through Report.
''' </summary>
Public Class frmGISLayers
    Inherits System.Web.UI.Page

    Dim StrID As String
    Dim StrAction As String
    Dim StrSearchFor As String

    Dim okScript As String
    Dim cancelScript As String

    ''' <summary>
    ''' The toolbar buttons are created and assigned to their fields on every load, postbacks
    ''' included. Assigning these fields is what attaches the Handles clauses below to the new
    ''' controls, so skipping it on postback would leave the click handlers unwired.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        cmdApplyComment = Kimmo.clsFineUI.ToolBar.AddButton(tblComment, "cmdApplyComment", "Add Comment", Icon.Accept, "", "Add a comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        cmdCancelComment = Kimmo.clsFineUI.ToolBar.AddButton(tblComment, "cmdCancelComment", "Cancel", Icon.Cancel, "", "Cancel the comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)

        ' The left toolbar acts on rows selected in grdViews. The Print split button links to the
        ' report page with report=gislayers.
        btNew = Kimmo.clsFineUI.ToolBar.AddButton(tblLeft, "buttNew", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btEdit = Kimmo.clsFineUI.ToolBar.AddButton(tblLeft, "buttEdit", "Edit", Icon.None, "~/images/edit16.gif", "Edit record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btClone = Kimmo.clsFineUI.ToolBar.AddButton(tblLeft, "buttClone", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btDelete = Kimmo.clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttDelete", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btReport = Kimmo.clsFineUI.ToolBar.AddButton(tblLeft, "buttReport", "Report", Icon.None, "~/images/report16.gif", "View all records", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btPrint = Kimmo.clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttPrint", "Print", Icon.None, "~/images/print.gif", "Print All Records", "frmReports.aspx?report=gislayers", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        Kimmo.clsFineUI.ToolBar.AddFill(tblLeft)
        btSearch = Kimmo.clsFineUI.ToolBar.AddTriggerBox(tblLeft, "btSearch", "Search", "", TriggerIcon.Search, "Search for records", 300)

        ' The center toolbar acts on the record shown in the edit form, identified by txtBID.
        btNew1 = Kimmo.clsFineUI.ToolBar.AddButton(tblCenter, "buttNew1", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btSave = Kimmo.clsFineUI.ToolBar.AddButton(tblCenter, "buttSave", "Save", Icon.None, "~/images/save16.gif", "Save record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btClone1 = Kimmo.clsFineUI.ToolBar.AddButton(tblCenter, "buttClone1", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btDelete1 = Kimmo.clsFineUI.ToolBar.AddButton(tblCenter, "buttDelete1", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btLike1 = Kimmo.clsFineUI.ToolBar.AddButton(tblCenter, "btLike1", "", Icon.None, "~/images/like.gif", "I like", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btComment1 = Kimmo.clsFineUI.ToolBar.AddButton(tblCenter, "btComment1", "", Icon.None, "~/images/commentt16.gif", "Add a comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)

        ' Save posts back only after FineUI has validated the fields of SimpleForm1.
        btSave.ValidateForms = {"SimpleForm1"}

        StrAction = LCase(WebSite.GetQueryValue("action"))
        ' When clsDL.DeleteUnconfirmed returns true for this action, the action is cleared, so
        ' none of the Select cases below run and only the grid is shown.
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")

        regLeft.Title = "GIS Layers"
        ' Postbacks skip this block. Their work is done by the event handlers, which read the
        ' parameters stored here on the first load.
        If IsPostBack Then
        Else
            frmComment.Hidden = True
            ' The ID and action from the query are stored only when present. A later request
            ' without them, such as the token-carrying delete confirmation, still finds the values
            ' stored here.
            If Len(StrID) > 0 Then
                clsDL.SetParameter("ID", StrID)
            End If
            If Len(StrAction) > 0 Then
                clsDL.SetParameter("Action", StrAction)
            End If
            ' The unfiltered grid is loaded before any action is handled. The "search" case then
            ' replaces it with a filtered one.
            Report()
            Select Case LCase(StrAction)
                Case "new"
                    regCenter.Title = "Add New GIS Layers"
                    ' Clear is given -1, so txtBID holds "-1" and Save later reads it back as ID
                    ' -1.
                    Clear(-1)
                Case "edit"
                    regCenter.Title = "Edit GIS Layers"
                    Edit(StrID)
                Case "report"
                    regCenter.Title = "GIS Layers"
                ' "dc", "dsc" and "df" are the targets of the OK links built below. Each one
                ' rewrites the stored Action to the form DeleteRecords expects, then relies on the
                ' ID stored by the earlier confirming request.
                Case "dc"
                    clsDL.SetParameter("Action", "delete")
                    DeleteRecords()
                Case "dsc"
                    clsDL.SetParameter("Action", "deleterecords")
                    DeleteRecords()
                Case "deletefile"
                    ' The OK link carries only the action and token, not the file name; the "df"
                    ' case depends on the ID parameter stored when this request loaded.
                    okScript = "window.location.href='frmGISLayers.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmGISLayers.aspx?action=report';"
                    cancelScript = ""
                    ' Here StrID holds a file name rather than a record ID; DeleteForFile later
                    ' receives it as is.
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & StrID & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "df"
                    clsDL.SetParameter("Action", "deletefile")
                    DeleteRecords()
                Case "deleterecords"
                    ' Reached from btDelete, whose redirect puts the ";"-joined IDs into the
                    ' query, where they were stored as the ID parameter above.
                    okScript = "window.location.href='frmGISLayers.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmGISLayers.aspx?action=report';"
                    cancelScript = ""
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "delete"
                    okScript = "window.location.href='frmGISLayers.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmGISLayers.aspx?action=report';"
                    cancelScript = ""
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "exit"
                ' The search text is URL-encoded by btSearch_TriggerClick and matched against the
                ' Description column only.
                Case "search"
                    StrSearchFor = WebSite.GetQueryValue("searchfor")
                    clsGISLayers.ShowGrid(grdViews, "Description", StrSearchFor)
                ' Clone is called with no argument, so it uses the ID parameter stored from the
                ' query above.
                Case "clone"
                    Clone()
            End Select
        End If
    End Sub


#Region "Buttons"
    ''' <summary>
    ''' Clear(-1) blanks every field; the lines after it then set the defaults for a new layer. The
    ''' same defaults are set in btNew1_Click, so a change to one should be made in both.
    ''' </summary>
    Private Sub btNew_Click(sender As Object, e As EventArgs) Handles btNew.Click
        clsDL.SetParameter("action", "create")
        clsDL.SetParameter("id", "-1")
        Clear(-1)
        chkBubble.Checked = True
        txtBzIndex.Text = 0
        chkIsVisible.Checked = True
        chkSetToBounds.Checked = True
        cboSourceFileTypeName.SelectedValue = "None"
        cboTitleColour.SelectedValue = "Black"
        cboOfTypeName.SelectedValue = "Pushpin"
    End Sub

    Private Sub btNew1_Click(sender As Object, e As EventArgs) Handles btNew1.Click
        clsDL.SetParameter("action", "create")
        clsDL.SetParameter("id", "-1")
        Clear(-1)
        chkBubble.Checked = True
        txtBzIndex.Text = 0
        chkIsVisible.Checked = True
        chkSetToBounds.Checked = True
        cboSourceFileTypeName.SelectedValue = "None"
        cboTitleColour.SelectedValue = "Black"
        cboOfTypeName.SelectedValue = "Pushpin"
    End Sub

    Private Sub btReport_Click(sender As Object, e As EventArgs) Handles btReport.Click
        Report()
    End Sub

    ''' <summary>
    ''' Stores the action and ID, then shows a confirmation. Nothing is deleted until the user
    ''' follows the OK link to action=dc, which runs DeleteRecords in a new request.
    ''' </summary>
    Public Sub Delete(StrID As String)
        clsDL.SetParameter("action", "delete")
        clsDL.SetParameter("id", StrID)
        ' The token from clsDL.DeleteToken travels in the OK link so the confirming request can
        ' pass the clsDL.DeleteUnconfirmed check in Page_Load.
        okScript = "window.location.href='frmGISLayers.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmGISLayers.aspx?action=report';"
        cancelScript = ""
        clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
    End Sub

    ''' <summary>
    ''' Hides the comment panel and rebinds grdViews with no column and no search text, showing
    ''' every layer.
    ''' </summary>
    Public Sub Report()
        regLeft.Title = "GIS Layers"
        regLeft.Title = "GIS Layers"
        frmComment.Hidden = True
        clsGISLayers.ShowGrid(grdViews, "", "")
    End Sub

    ''' <summary>
    ''' The form is filled by Read, which also stores action "edit". That stored action is what
    ''' makes a later Save update the record rather than insert it.
    ''' </summary>
    Private Sub Edit(StrID As String)
        regCenter.Title = "Edit GIS Layers"
        Read(StrID)
    End Sub

    ''' <summary>
    ''' Takes its inputs only from clsDL parameters, never from arguments, so callers must store
    ''' Action and ID first. Page_Load does this in the "dc", "dsc" and "df" cases.
    ''' </summary>
    Public Sub DeleteRecords()
        Dim X As Integer
        Dim StrItem As String
        Dim ItemsArray() As String
        Dim ItemCount As Integer
        Dim StrAction As String = clsDL.GetParameter("Action")
        Dim StrID As String = clsDL.GetParameter("ID")
        ' Starts with an empty array for clsDL.StrParse to fill.
        ReDim ItemsArray(-1)
        Select Case StrAction
            Case "delete"
                clsGISLayers.DeleteByID(StrID)
            Case "deleterecords"
                ' The parsed items are read from index 1 through ItemCount, and each one is
                ' deleted on its own.
                ItemCount = clsDL.StrParse(ItemsArray, StrID, ";", -1)
                For X = 1 To ItemCount
                    StrItem = ItemsArray(X)
                    clsGISLayers.DeleteByID(StrItem)
                Next
            ' For this action the ID parameter holds a file name, and every layer recorded for
            ' that file is removed.
            Case "deletefile"
                clsGISLayers.DeleteForFile(StrID)
        End Select
        ' The grid is reloaded so deleted rows disappear.
        Report()
    End Sub

    ''' <summary>
    ''' Whitespace-only input counts as empty and stops with a message. Otherwise the page is
    ''' reloaded with action=search so the query path in Page_Load performs the filtering.
    ''' </summary>
    Private Sub btSearch_TriggerClick(sender As Object, e As EventArgs) Handles btSearch.TriggerClick
        Dim StrSearch As String = Trim(btSearch.Text)
        If Len(StrSearch) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!", MessageBoxIcon.Information, "")
            Exit Sub
        End If
        clsFineUI.GotoPage("frmGISLayers.aspx?action=search&searchfor=" & Server.UrlEncode(StrSearch), True)
    End Sub

    Private Sub cmdCancelComment_Click(sender As Object, e As EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' Does not delete directly. It redirects to action=deleterecords with the selected IDs joined
    ''' by ";", and Page_Load then asks for confirmation.
    ''' </summary>
    Private Sub btDelete_Click(sender As Object, e As EventArgs) Handles btDelete.Click
        Dim StrIDs As String
        Dim SelectedCount As Integer
        Dim SelectedList As New List(Of String)
        SelectedList = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        ' SelectedCount is one less than the number of selected rows. No selection gives -1, which
        ' is rejected; one row gives 0; three rows give 2.
        SelectedCount = SelectedList.Count - 1
        If SelectedCount < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If
        StrIDs = clsDL.ListToString(SelectedList, ";")
        clsDL.SetParameter("action", "deleterecord")
        clsDL.SetParameter("id", StrIDs)
        clsFineUI.GotoPage("frmGISLayers.aspx?action=deleterecords&id=" & StrIDs, True)
    End Sub

    ''' <summary>
    ''' The check is "&lt;&gt; 0", so exactly one row must be selected. With SelectedCount at -1 (no
    ''' rows) or 1 and above (two or more rows), the message is shown instead.
    ''' </summary>
    Private Sub btEdit_Click(sender As Object, e As EventArgs) Handles btEdit.Click
        Dim SelectedCount As Integer
        Dim SelectedList As New List(Of String)
        SelectedList = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        SelectedCount = SelectedList.Count - 1
        If SelectedCount <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If
        StrID = SelectedList(0).ToString()
        Edit(StrID)
    End Sub

    ''' <summary>
    ''' txtBID is empty only when no record is loaded in the form; after New it holds "-1".
    ''' </summary>
    Private Sub btDelete1_Click(sender As Object, e As EventArgs) Handles btDelete1.Click
        StrID = txtBID.Text
        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If
        Delete(StrID)
    End Sub

    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        Save()
    End Sub

    Private Sub btExit_Click(sender As Object, e As EventArgs) Handles btExit.Click
        clsFineUI.GotoPage("frmGISLayers.aspx?action=exit", True)
    End Sub

    ''' <summary>
    ''' Accepts any number of selected rows. Their IDs are joined with ";" and the same separator is
    ''' passed to clsLikes.Likes, with an empty record name.
    ''' </summary>
    Private Sub btLike_Click(sender As Object, e As EventArgs) Handles btLike.Click
        Dim SelectedCount As Integer
        Dim SelectedList As New List(Of String)
        SelectedList = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        SelectedCount = SelectedList.Count - 1
        If SelectedCount < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If
        StrID = clsDL.ListToString(SelectedList, ";")
        clsLikes.Likes(StrID, ";", "GIS Layers", "", 0, "")
    End Sub

    ''' <summary>
    ''' Likes the record loaded in the form, passing its description as the record name.
    ''' </summary>
    Private Sub btLike1_Click(sender As Object, e As EventArgs) Handles btLike1.Click
        clsLikes.Likes(txtBID.Text, ";", "GIS Layers", txtBDescription.Text, 0, "")
    End Sub

    ''' <summary>
    ''' Reads the record stored by btComment_Click, btComment1_Click or the grid's "comment"
    ''' command. If none of these ran first, RecordID is empty and the message is shown.
    ''' </summary>
    Private Sub cmdApplyComment_Click(sender As Object, e As EventArgs) Handles cmdApplyComment.Click
        Dim RecID As String = clsDL.GetParameter("RecordID")
        Dim RecName As String = clsDL.GetParameter("RecordName")
        If Len(RecID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If
        ' CInt needs RecID to be a single integer. A one-row selection or one form ID gives that;
        ' "-1" from a new, unsaved record also converts.
        clsComments.Comments(txtAddComment.Text, "GIS_Layers", CInt(RecID), RecName, 0, "")
        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' Requires exactly one selected row, as in btEdit_Click. The ID and the row's second field are
    ''' stored for cmdApplyComment_Click to use once the comment panel is shown.
    ''' </summary>
    Private Sub btComment_Click(sender As Object, e As EventArgs) Handles btComment.Click
        Dim SelectedCount As Integer
        Dim SelectedList As New List(Of String)
        SelectedList = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        SelectedCount = SelectedList.Count - 1
        If SelectedCount <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If
        StrID = clsDL.ListToString(SelectedList, ";")
        ' The row comes back as one string with fields split by clsDL.VM; field 2 is used as the
        ' record's name.
        Dim StrRowData As String = clsFineUI.Grid.GetRow(grdViews, grdViews.SelectedRowIndex, clsDL.VM, True)
        clsDL.SetParameter("RecordID", StrID)
        clsDL.SetParameter("RecordName", clsDL.MvField(StrRowData, 2, clsDL.VM))
        frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' Unlike btDelete1_Click, this does not check for an empty txtBID; cmdApplyComment_Click
    ''' performs that check instead.
    ''' </summary>
    Private Sub btComment1_Click(sender As Object, e As EventArgs) Handles btComment1.Click
        StrID = txtBID.Text
        clsDL.SetParameter("RecordID", StrID)
        clsDL.SetParameter("RecordName", txtBDescription.Text)
        frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' Exactly one row must be selected, by the same SelectedCount rule as btEdit_Click.
    ''' </summary>
    Private Sub btClone_Click(sender As Object, e As EventArgs) Handles btClone.Click
        Dim SelectedCount As Integer
        Dim SelectedList As New List(Of String)
        SelectedList = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        SelectedCount = SelectedList.Count - 1
        If SelectedCount <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If
        StrID = SelectedList(0).ToString()
        Clone(StrID)
    End Sub

    Private Sub btClone1_Click(sender As Object, e As EventArgs) Handles btClone1.Click
        Clone(txtBID.Text)
    End Sub
#End Region

#Region "Grid"
    ''' <summary>
    ''' Only the new page index is set on grdViews; this handler does not reload the data.
    ''' </summary>
    Protected Sub grdViews_PageIndexChange(ByVal sender As Object, ByVal e As GridPageEventArgs) Handles grdViews.PageIndexChange
        grdViews.PageIndex = e.NewPageIndex
    End Sub

    ''' <summary>
    ''' Edit, Clone and Delete take the ID from column 0 of the clicked row. Like and Comment
    ''' instead take fields 1 and 2 of the row string split on clsDL.VM, used as the ID and the
    ''' name.
    ''' </summary>
    Protected Sub grdViews_RowCommand(ByVal sender As Object, ByVal e As GridCommandEventArgs) Handles grdViews.RowCommand
        Dim CommandName As String = e.CommandName
        Dim clicked_ID As String = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        Dim StrRowData As String = clsFineUI.Grid.GetRow(grdViews, e.RowIndex, clsDL.VM, True)
        Dim StrPrimaryID, StrPrimaryNameField As String
        StrPrimaryID = ""
        StrPrimaryNameField = ""
        Select Case CommandName.ToLower
            Case "edit"
                Edit(clicked_ID)
            Case "clone"
                Clone(clicked_ID)
            Case "delete"
                Delete(clicked_ID)
            Case "like"
                ' A single ID is passed here, so the ";" separator has nothing to split.
                StrPrimaryID = clsDL.MvField(StrRowData, 1, clsDL.VM)
                StrPrimaryNameField = clsDL.MvField(StrRowData, 2, clsDL.VM)
                clsLikes.Likes(StrPrimaryID, ";", "GIS Layers", StrPrimaryNameField, 0, "")
            Case "comment"
                StrPrimaryID = clsDL.MvField(StrRowData, 1, clsDL.VM)
                StrPrimaryNameField = clsDL.MvField(StrRowData, 2, clsDL.VM)
                clsDL.SetParameter("RecordID", StrPrimaryID)
                clsDL.SetParameter("RecordName", StrPrimaryNameField)
                frmComment.Hidden = False
            Case "dislike"
        End Select

    End Sub

    ''' <summary>
    ''' Double-clicking a row does the same as its "edit" command.
    ''' </summary>
    Protected Sub grdViews_RowDoubleClick(ByVal sender As Object, ByVal e As GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        Dim clicked_ID As String = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        Edit(clicked_ID)
    End Sub

    Protected Sub grdViews_RowDataBound(ByVal sender As Object, ByVal e As GridRowEventArgs) Handles grdViews.RowDataBound
    End Sub

    Protected Sub grdViews_Sort(ByVal sender As Object, ByVal e As GridSortEventArgs) Handles grdViews.Sort

    End Sub
#End Region

#Region "Data"
    ''' <summary>
    ''' Every combo box is rebound before the fields are blanked, so the lists are fresh each time
    ''' the form is cleared. When strID is left out, txtBID becomes empty.
    ''' </summary>
    Private Sub Clear(Optional ByVal strID As String = "")
        txtBID.Text = strID
        clsFineUI.ComboBox.BindToList(cboProjectName, clsGISProjects.ProjectNameList(False, False, ";"), True)
        clsFineUI.ComboBox.BindToList(cboOfTypeName, clsGISItems.ItemNameList(False, False, ";"), True)
        clsFineUI.ComboBox.BindToList(cboSourceFileTypeName, clsGISFileTypes.FileTypeNameList(False, False, ";"), True)
        clsFineUI.ComboBox.BindToList(cboTitleColour, clsDL.Colors(), True)
        clsFineUI.ComboBox.BindToList(cboDefaultIcon, clsGISIcons.IconNameList(False, False, ";"), True)

        txtBDescription.Text = ""
        txtBProjectID.Text = ""
        cboProjectName.SelectedValue = ""
        txtBOfTypeID.Text = ""
        cboOfTypeName.SelectedValue = ""
        chkBubble.Checked = False
        txtBzIndex.Text = ""
        txtBSourceFileTypeID.Text = ""
        cboSourceFileTypeName.SelectedValue = ""
        txtBDataLatField.Text = ""
        txtBDataLngField.Text = ""
        txtBDataPushpinIDField.Text = ""
        txtBDataIconField.Text = ""
        txtBDataDescField.Text = ""
        chkIsVisible.Checked = False
        chkSetToBounds.Checked = False
        txtBIconFile.Text = ""
        txtBIconFileID.Text = ""
        cboTitleColour.SelectedValue = ""
        txtBSourceFile.Text = ""
    End Sub

    Private Sub Read(strID As String)
        clsDL.SetParameter("id", strID)
        clsDL.SetParameter("action", "edit")
        ' Clear runs before the ID check, so an empty ID leaves a blank form while the stored
        ' action is still "edit".
        Clear()
        If Len(strID) = 0 Then
            Exit Sub
        End If
        Dim o As New clsGISLayers
        o.Read(strID)
        With o
            txtBID.Text = .ID.ToString
            txtBDescription.Text = .Description.ToString
            txtBProjectID.Text = .ProjectID.ToString
            cboProjectName.SelectedValue = .ProjectName.ToString
            txtBOfTypeID.Text = .OfTypeID.ToString
            cboOfTypeName.SelectedValue = .OfTypeName.ToString
            ' The layer stores its flags as "Y" or "N". Any other value leaves the box unchecked.
            chkBubble.Checked = (IIf(.Bubble = "Y", True, False))
            txtBzIndex.Text = .zIndex.ToString
            txtBSourceFileTypeID.Text = .SourceFileTypeID.ToString
            cboSourceFileTypeName.SelectedValue = .SourceFileTypeName.ToString
            txtBDataLatField.Text = .DataLatField.ToString
            txtBDataLngField.Text = .DataLngField.ToString
            txtBDataPushpinIDField.Text = .DataPushpinIDField.ToString
            txtBDataIconField.Text = .DataIconField.ToString
            txtBDataDescField.Text = .DataDescField.ToString
            chkIsVisible.Checked = (IIf(.IsVisible = "Y", True, False))
            chkSetToBounds.Checked = (IIf(.SetToBounds = "Y", True, False))
            cboTitleColour.SelectedValue = .TitleColour.ToString
            txtBSourceFile.Text = .SourceFile.ToString
            cboDefaultIcon.SelectedValue = .DefaultIcon.ToString
            txtBIconFile.Text = .IconFile.ToString
            txtBIconFileID.Text = .IconFileID.ToString

        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the whole layer from the form fields, so any field left blank is saved blank.
    ''' </summary>
    Private Sub Save()
        StrAction = LCase(clsDL.GetParameter("action"))
        Dim O As New clsGISLayers
        With O
            ' IsNew is changed only for "edit". After New ("create") or Clone it keeps whatever
            ' value the clsGISLayers constructor gives it.
            If StrAction = "edit" Then
                .IsNew = False
            End If
            ' Val gives 0 for empty or non-numeric text; after New, "-1" gives -1.
            .ID = Val(txtBID.Text)
            .Description = clsDL.ProperCase(txtBDescription.Text, "\")
            ' Each name-based combo stores both the selected name and the ID looked up from it.
            ' Val turns an empty lookup result into 0.
            .ProjectID = Val(clsGISProjects.IDByProjectName(cboProjectName.SelectedValue))
            .ProjectName = cboProjectName.SelectedValue
            .OfTypeID = Val(clsGISItems.IDByItemName(cboOfTypeName.SelectedValue))
            .OfTypeName = cboOfTypeName.SelectedValue
            ' Checkboxes are written back as "Y" or "N", the form Read expects.
            .Bubble = (IIf(chkBubble.Checked = True, "Y", "N"))
            .zIndex = Val(txtBzIndex.Text)
            .SourceFileTypeID = Val(clsGISFileTypes.IDByFileTypeName(cboSourceFileTypeName.SelectedValue))
            .SourceFileTypeName = cboSourceFileTypeName.SelectedValue
            .DataLatField = clsDL.ProperCase(txtBDataLatField.Text, "\")
            .DataLngField = clsDL.ProperCase(txtBDataLngField.Text, "\")
            .DataPushpinIDField = clsDL.ProperCase(txtBDataPushpinIDField.Text, "\")
            .DataIconField = clsDL.ProperCase(txtBDataIconField.Text, "\")
            .DataDescField = clsDL.ProperCase(txtBDataDescField.Text, "\")
            .IsVisible = (IIf(chkIsVisible.Checked = True, "Y", "N"))
            .SetToBounds = (IIf(chkSetToBounds.Checked = True, "Y", "N"))
            .TitleColour = cboTitleColour.SelectedValue
            .SourceFile = txtBSourceFile.Text
            .DefaultIcon = cboDefaultIcon.Text
            .IconFile = clsGISIcons.IconURLByIconName(cboDefaultIcon.SelectedValue)
            .IconFileID = Val(clsGISIcons.IDByIconName(cboDefaultIcon.SelectedValue))
            ''save record
            .Save()
        End With
        ' The saved layer is read back into the form. Edit stores action "edit", so saving again
        ' updates this record.
        Edit(O.ID)
        Report()
    End Sub

    ''' <summary>
    ''' Shows an alert with the chosen file name, then imports the file's contents and reloads the
    ''' grid.
    ''' </summary>
    Private Sub btUpload_Click(sender As Object, e As EventArgs) Handles btUpload.Click
        Dim StrData As String
        Dim StrFile As String = ""
        If FileToUpload.HasFile = False Then
            clsFineUI.MyAlert("File Error", "The file to import has not been selected. Please select one from the list.", "")
            Exit Sub
        End If
        StrFile = FileToUpload.PostedFile.FileName
        clsFineUI.MyAlert("Import Gis Layers File", "You have selected to import a file." & vbNewLine & "Please ensure that this file meets the import requirements." & vbNewLine & vbNewLine & "File Name: " & StrFile, "")
        StrData = Files.File_Data(FileToUpload)
        ' Only the file name part of the posted path, split on "\", is passed along with the data.
        clsGISLayers.ImportFile(Files.File_Token(StrFile, Files.FileTokenType.JustFileName, "\", False), StrData)
        Report()
    End Sub

    ''' <summary>
    ''' With no argument, the ID stored earlier by Page_Load or a handler is used. The record is
    ''' read, given ID -1 and saved as a copy, and the copy is then opened for editing.
    ''' </summary>
    Private Sub Clone(Optional ByVal StrID As String = "")
        clsDL.SetParameter("action", "clone")
        If Len(StrID) > 0 Then
            clsDL.SetParameter("id", StrID)
        End If
        StrID = clsDL.GetParameter("id")
        Dim o As New clsGISLayers
        o.Read(StrID)
        ' Setting ID to -1 is what makes Save write a copy, leaving the source record unchanged.
        o.ID = -1
        o.Save()
        ' Edit loads whatever ID the object holds after Save, and stores action "edit" for later
        ' saves.
        Edit(o.ID)
        Report()
    End Sub
#End Region

End Class
