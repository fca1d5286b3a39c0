Imports FineUI
Imports Kimmo

Partial Public Class frmGISPushpins
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Lists, edits, clones, deletes, likes, comments on and imports GIS pushpin records through
    ''' FineUI toolbars, a grid and a detail form. Page_Load rebuilds the toolbar buttons on every
    ''' request. On first load only, it stores the query's action and id through clsDL.SetParameter,
    ''' fills the grid and dispatches on the action. Deleting takes two requests: a "delete",
    ''' "deleterecords" or "deletefile" action shows a confirmation whose OK script reloads the page
    ''' as "dc", "dsc" or "df" with a token, and those actions call DeleteRecords, which reads
    ''' Action and ID back from clsDL. Handlers share state through the clsDL parameters action, id,
    ''' RecordID and RecordName: Read stores "edit", Clone stores "clone", the New buttons store
    ''' "create", and Save reads action to decide IsNew.
    ''' </summary>
    Dim StrID As String
    Private StrAction As String
    Private StrSearchFor As String
    ''' <summary>
    ''' Handles clauses wire these WithEvents fields; the ones assigned in Page_Load are created
    ''' before the IsPostBack check so their click events can still be raised on postbacks.
    ''' </summary>
    Private WithEvents btSave As FineUI.Button
    Private WithEvents btEdit As FineUI.Button
    Private WithEvents btDelete As SplitButton
    Private WithEvents btDelete1 As FineUI.Button
    Private WithEvents btClone As FineUI.Button
    Private WithEvents btClone1 As FineUI.Button
    Private WithEvents btReport As FineUI.Button
    Private WithEvents btPrint As SplitButton
    Private WithEvents btExit As FineUI.Button
    Private WithEvents btSearch As TriggerBox
    Private WithEvents btNew As FineUI.Button
    Private WithEvents btNew1 As FineUI.Button
    Private WithEvents FileToUpload As FineUI.FileUpload
    Private WithEvents btUpload As FineUI.Button
    ''' <summary>
    ''' Client script run when the user confirms a delete; it reloads this page with the confirmed
    ''' action code and a token from clsDL.DeleteToken.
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

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Buttons of the comment panel; frmComment starts hidden and is shown by the comment
        ' buttons and the grid's "comment" row command.
        Me.cmdApplyComment = clsFineUI.ToolBar.AddButton(Me.tblComment, "cmdApplyComment", "Add Comment", FineUI.Icon.Accept, "", "Add a comment", "", "", FineUI.IconAlign.Left)
        Me.cmdCancelComment = clsFineUI.ToolBar.AddButton(Me.tblComment, "cmdCancelComment", "Cancel", FineUI.Icon.Cancel, "", "Cancel the comment", "", "", FineUI.IconAlign.Left)

        Me.btNew = clsFineUI.ToolBar.AddButton(Me.tblLeft, "buttNew", "New", FineUI.Icon.None, "~/images/newsomething16.gif", "Add a new record")
        Me.btEdit = clsFineUI.ToolBar.AddButton(Me.tblLeft, "buttEdit", "Edit", FineUI.Icon.None, "~/images/edit16.gif", "Edit record")
        Me.btClone = clsFineUI.ToolBar.AddButton(Me.tblLeft, "buttClone", "Clone", FineUI.Icon.None, "~/images/taborder16.gif", "Clone record")
        Me.btDelete = clsFineUI.ToolBar.AddSplitButton(Me.tblLeft, "buttDelete", "Delete", FineUI.Icon.None, "~/images/deletex16.gif", "Delete record")

        Me.btReport = clsFineUI.ToolBar.AddButton(Me.tblLeft, "buttReport", "Report", FineUI.Icon.None, "~/images/report16.gif", "View all records")
        Me.btPrint = clsFineUI.ToolBar.AddSplitButton(Me.tblLeft, "buttPrint", "Print", FineUI.Icon.None, "~/images/print.gif", "Print All Records", "frmReports.aspx?report=gispushpins")
        clsFineUI.ToolBar.AddFill(Me.tblLeft)
        Me.btSearch = clsFineUI.ToolBar.AddTriggerBox(Me.tblLeft, "btSearch", "Search", "", FineUI.TriggerIcon.Search, "Search for records", 300)
        Me.btNew1 = clsFineUI.ToolBar.AddButton(Me.tblCenter, "buttNew1", "New", FineUI.Icon.None, "~/images/newsomething16.gif", "Add a new record")
        Me.btSave = clsFineUI.ToolBar.AddButton(Me.tblCenter, "buttSave", "Save", FineUI.Icon.None, "~/images/save16.gif", "Save record")
        Me.btClone1 = clsFineUI.ToolBar.AddButton(Me.tblCenter, "buttClone1", "Clone", FineUI.Icon.None, "~/images/taborder16.gif", "Clone record")
        Me.btDelete1 = clsFineUI.ToolBar.AddButton(Me.tblCenter, "buttDelete1", "Delete", FineUI.Icon.None, "~/images/deletex16.gif", "Delete record")

        Me.btLike1 = clsFineUI.ToolBar.AddButton(Me.tblCenter, "btLike1", "", FineUI.Icon.None, "~/images/like.gif", "I like")
        Me.btComment1 = clsFineUI.ToolBar.AddButton(Me.tblCenter, "btComment1", "", FineUI.Icon.None, "~/images/commentt16.gif", "Add a comment")

        ' Makes a Save click validate SimpleForm1 before the postback reaches btSave_Click.
        btSave.ValidateForms = New String() {"SimpleForm1"}

        ' The action is lowercased here so the Select below matches regardless of case. If
        ' clsDL.DeleteUnconfirmed returns True for it, the action is blanked, and the page then
        ' only shows the grid.
        StrAction = LCase(WebSite.GetQueryValue("action"))
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")
        Me.regLeft.Title = "GIS Pushpins"
        ' Everything below runs only on the first load; postbacks go to the event handlers, which
        ' rely on the parameters stored below.
        If IsPostBack Then Exit Sub
        Me.frmComment.Hidden = True

        ' Only non-empty query values are stored. DeleteRecords and Clone later read them back
        ' with clsDL.GetParameter instead of reading the query.
        If Len(StrID) > 0 Then clsDL.SetParameter("ID", StrID)
        If Len(StrAction) > 0 Then clsDL.SetParameter("Action", StrAction)
        ' The unfiltered grid is bound before the dispatch, so every action shows it; the "search"
        ' case then rebinds it with a filter.
        Report()
        Select Case LCase(StrAction)
            Case "new"
                Me.regCenter.Title = "Add New GIS Pushpins"
                Clear(-1)
            Case "edit"
                Me.regCenter.Title = "Edit GIS Pushpins"
                Edit(StrID)
            Case "report"
                Me.regCenter.Title = "GIS Pushpins"
            ' "dc", "dsc" and "df" are the confirmed forms reached from the OK scripts below. Each
            ' rewrites the stored Action to the word DeleteRecords switches on. The OK URL carries
            ' no id, so DeleteRecords uses the ID stored via SetParameter when the confirming
            ' request was loaded.
            Case "dc"
                clsDL.SetParameter("Action", "delete")
                DeleteRecords()
            Case "dsc"
                clsDL.SetParameter("Action", "deleterecords")
                DeleteRecords()
            Case "deletefile"
                ' StrID comes straight from the query string, so it is HTML-encoded before being
                ' placed in the dialog text.
                okScript = "window.location.href='frmGISPushpins.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmGISPushpins.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & Server.HtmlEncode(StrID) & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

            Case "df"
                clsDL.SetParameter("Action", "deletefile")
                DeleteRecords()
            Case "deleterecords"
                ' Example: ?action=deleterecords&id=3;7 stores ID "3;7" and shows this dialog; OK
                ' loads ?action=dsc&token=..., which stores Action "deleterecords", and
                ' DeleteRecords then deletes 3 and 7.
                okScript = "window.location.href='frmGISPushpins.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmGISPushpins.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "delete"
                okScript = "window.location.href='frmGISPushpins.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmGISPushpins.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "exit"
            Case "search"
                ' The search text arrives URL-encoded from btSearch_TriggerClick; ShowGrid filters
                ' the grid on its "pText" column.
                StrSearchFor = WebSite.GetQueryValue("searchfor")
                clsGISPushpins.ShowGrid(Me.grdViews, "pText", StrSearchFor)
            Case "clone"
                ' No ID is passed, so Clone uses the id stored from the query above.
                Clone()
        End Select
    End Sub

    ''' <summary>
    ''' Storing action "create" means Save leaves IsNew unchanged. Clear(-1) puts "-1" in the ID
    ''' box, and Save turns it back into -1 with Val. The values below are the defaults for a new
    ''' pushpin, such as a 25 by 39 size and zoom level 11.
    ''' </summary>
    Private Sub btNew_Click(sender As Object, e As System.EventArgs) Handles btNew.Click 'add click
        clsDL.SetParameter("action", "create")
        clsDL.SetParameter("id", "-1")
        Clear(-1)
        Me.txtBpWidth.Text = "25"
        Me.txtBpHeight.Text = "39"
        Me.chkIsVisible.Checked = True
        Me.txtBTextOffset.Text = "0,10"
        Me.chkMoveTo.Checked = False
        Me.txtBZoomLevel.Text = "11"
        Me.txtBAnchor.Text = "10,10"
        Me.chkShowInfoBoxOnCLick.Checked = True
    End Sub

    ''' <summary>
    ''' Same as btNew_Click, for the detail toolbar; the defaults must be kept in step with it.
    ''' </summary>
    Private Sub btNew1_Click(sender As Object, e As System.EventArgs) Handles btNew1.Click
        clsDL.SetParameter("action", "create")
        clsDL.SetParameter("id", "-1")
        Clear(-1)
        Me.txtBpWidth.Text = "25"
        Me.txtBpHeight.Text = "39"
        Me.chkIsVisible.Checked = True
        Me.txtBTextOffset.Text = "0,10"
        Me.chkMoveTo.Checked = False
        Me.txtBZoomLevel.Text = "11"
        Me.txtBAnchor.Text = "10,10"
        Me.chkShowInfoBoxOnCLick.Checked = True
    End Sub

    Private Sub btReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btReport.Click
        Report()
    End Sub

    ''' <summary>
    ''' Stores the record's id with action "delete", then asks for confirmation. The OK script loads
    ''' action "dc", which deletes the stored ID.
    ''' </summary>
    Public Sub Delete(ByVal StrID As String)
        clsDL.SetParameter("action", "delete")
        clsDL.SetParameter("id", StrID)
        okScript = "window.location.href='frmGISPushpins.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmGISPushpins.aspx?action=report';"
        cancelScript = ""
        clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
    End Sub

    ''' <summary>
    ''' Hides the comment panel and rebinds the full, unfiltered grid. Most handlers that change
    ''' data call it last.
    ''' </summary>
    Public Sub Report()
        Me.regLeft.Title = "GIS Pushpins"
        Me.regLeft.Title = "GIS Pushpins"
        Me.frmComment.Hidden = True
        clsGISPushpins.ShowGrid(Me.grdViews)
    End Sub

    ''' <summary>
    ''' Sets the title and loads the record into the detail form; Read also stores action "edit" for
    ''' the next Save.
    ''' </summary>
    Private Sub Edit(ByVal StrID As String)
        Me.regCenter.Title = "Edit GIS Pushpins"
        Read(StrID)
    End Sub

    ''' <summary>
    ''' Acts on the Action and ID stored by Page_Load rather than on the page fields; the local
    ''' StrAction and StrID shadow those fields. "delete" removes one ID, "deleterecords" removes
    ''' each ID in a list, and "deletefile" removes all records of one source file. Any other action
    ''' deletes nothing, and the grid is redrawn either way.
    ''' </summary>
    Public Sub DeleteRecords()
        Dim intCount As Integer
        Dim StrTempID As String
        Dim intQty As Integer

        Dim StrAction As String = clsDL.GetParameter("Action")
        Dim StrID As String = clsDL.GetParameter("ID")
        ' Starts as an empty array for StrParse to fill from the stored ID list.
        Dim StrArray(-1) As String
        Select Case StrAction
            Case "delete"
                clsGISPushpins.DeleteByID(StrID)
            Case "deleterecords"
                ' The loop reads indexes 1 through the returned count, so StrParse is expected to
                ' fill the array from index 1; a count of 0 skips the loop.
                intQty = clsDL.StrParse(StrArray, StrID)
                For intCount = 1 To intQty
                    StrTempID = StrArray(intCount)
                    clsGISPushpins.DeleteByID(StrTempID)
                Next
            Case "deletefile"
                clsGISPushpins.DeleteForFile(StrID)
        End Select
        Report()
    End Sub

    ''' <summary>
    ''' An empty or blank search box only shows a message. Otherwise the page reloads with
    ''' action=search, so the filtering happens in Page_Load's first-load path.
    ''' </summary>
    Private Sub btSearch_TriggerClick(sender As Object, e As EventArgs) Handles btSearch.TriggerClick
        Dim StrSearchFor As String

        StrSearchFor = Trim(Me.btSearch.Text)
        If Len(StrSearchFor) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!")
        Else
            clsFineUI.GotoPage("frmGISPushpins.aspx?action=search&searchfor=" & Server.UrlEncode(StrSearchFor), True)
        End If
    End Sub

    Private Sub cmdCancelComment_Click(sender As Object, e As EventArgs) Handles cmdCancelComment.Click
        Me.frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' SelectedRowID returns one entry per selected row, so Count - 1 is below 0 only when nothing
    ''' is selected. Any number of rows may be deleted. The parameters set here are replaced when
    ''' the target page loads and stores the query's own action and id.
    ''' </summary>
    Private Sub btDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDelete.Click
        Dim SelectedRow As List(Of String) = New List(Of String)
        Dim StrIDList As String
        Dim intSelections As Integer

        SelectedRow = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        intSelections = SelectedRow.Count - 1
        'check if a selection was made; get and delete selection if so
        If intSelections < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.")
            Exit Sub  'no selection, exit the procedure 
        End If
        StrIDList = clsDL.ListToString(SelectedRow)
        clsDL.SetParameter("action", "deleterecord")
        clsDL.SetParameter("id", StrIDList)
        clsFineUI.GotoPage("frmGISPushpins.aspx?action=deleterecords&id=" & StrIDList, True)
    End Sub

    ''' <summary>
    ''' intSelections must be exactly 0, meaning one selected row; selecting two rows gives 1 and
    ''' shows the message.
    ''' </summary>
    Private Sub btEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btEdit.Click
        Dim SelectedRow As List(Of String) = New List(Of String)
        Dim intSelections As Integer
        SelectedRow = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        intSelections = SelectedRow.Count - 1
        If intSelections <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.")
            Exit Sub  'no selection, exit the procedure 
        End If
        StrID = SelectedRow(0).ToString
        Edit(StrID)
    End Sub

    ''' <summary>
    ''' Deletes the record currently loaded in the detail form, identified by its ID box; an empty
    ''' box means no record is loaded.
    ''' </summary>
    Private Sub btDelete1_Click(sender As Object, e As EventArgs) Handles btDelete1.Click
        StrID = Me.txtBID.Text
        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.")
            Exit Sub  'no selection, exit the procedure 
        End If
        Delete(StrID)
    End Sub

    ''' <summary>
    ''' The pushpin text is always taken from the title. A blank tooltip falls back to that same
    ''' text before saving.
    ''' </summary>
    Private Sub btSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSave.Click
        Me.txtBpText.Text = Me.txtBTitle.Text
        If Me.txtBToolTip.Text = "" Then
            Me.txtBToolTip.Text = Me.txtBpText.Text
        End If
        Save()
    End Sub

    ''' <summary>
    ''' Reloads with action "exit", which the dispatch ignores, so only the grid is shown.
    ''' </summary>
    Private Sub btExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btExit.Click
        clsFineUI.GotoPage("frmGISPushpins.aspx?action=exit", True)
    End Sub

    ''' <summary>
    ''' Accepts one or more rows. Their IDs are joined into one string, and ";" is passed to
    ''' clsLikes.Likes as the separator.
    ''' </summary>
    Private Sub btLike_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btLike.Click
        Dim SelectedRow As List(Of String) = New List(Of String)
        Dim intSelections As Integer

        SelectedRow = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        intSelections = SelectedRow.Count - 1

        If intSelections < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.")
            Exit Sub
        End If

        StrID = clsDL.ListToString(SelectedRow)
        clsLikes.Likes(StrID, ";", "GIS Pushpins")
    End Sub

    ''' <summary>
    ''' Likes the record in the detail form, passing its text as the record name.
    ''' </summary>
    Private Sub btLike1_Click(sender As Object, e As EventArgs) Handles btLike1.Click
        clsLikes.Likes(txtBID.Text, ";", "GIS Pushpins", txtBpText.Text)
    End Sub

    ''' <summary>
    ''' Uses the RecordID and RecordName stored by btComment_Click, btComment1_Click or the grid's
    ''' "comment" command. If no ID is stored, the panel stays open after the message.
    ''' </summary>
    Private Sub cmdApplyComment_Click(sender As Object, e As EventArgs) Handles cmdApplyComment.Click
        Dim strRecordID As String = clsDL.GetParameter("RecordID")
        Dim strRecordName As String = clsDL.GetParameter("RecordName")
        If Len(strRecordID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.")
            Exit Sub
        End If
        clsComments.Comments(Me.txtAddComment.Text, "GIS_Pushpins", strRecordID, strRecordName)
        Me.frmComment.Hidden = True

    End Sub

    ''' <summary>
    ''' Needs exactly one selected row. The record name is field 2 of that row when split on
    ''' clsDL.VM, the same field the grid's "comment" command uses.
    ''' </summary>
    Private Sub btComment_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btComment.Click
        Dim SelectedRow As List(Of String) = New List(Of String)
        Dim intSelections As Integer

        SelectedRow = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        intSelections = SelectedRow.Count - 1

        If intSelections <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.")
            Exit Sub  'no selection, exit the procedure 
        End If

        StrID = clsDL.ListToString(SelectedRow)
        clsDL.SetParameter("RecordID", StrID)
        clsDL.SetParameter("RecordName", clsDL.MvField(clsFineUI.Grid.GetRow(grdViews, grdViews.SelectedRowIndex, clsDL.VM, True), 2, clsDL.VM))
        Me.frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' Takes the ID and name from the detail form without checking them; cmdApplyComment_Click
    ''' rejects an empty ID.
    ''' </summary>
    Private Sub btComment1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btComment1.Click
        StrID = txtBID.Text
        clsDL.SetParameter("RecordID", StrID)
        clsDL.SetParameter("RecordName", txtBpText.Text)
        Me.frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' Needs exactly one selected row, like Edit; the copy is saved at once and opened for editing.
    ''' </summary>
    Private Sub btClone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btClone.Click
        Dim SelectedRow As List(Of String) = New List(Of String)
        Dim intSelections As Integer

        SelectedRow = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        intSelections = SelectedRow.Count - 1

        If intSelections <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.")
            Exit Sub  'no selection, exit the procedure 
        End If

        StrID = SelectedRow(0).ToString
        Clone(StrID)
    End Sub

    ''' <summary>
    ''' Clones the record shown in the detail form. If its ID box is empty, Clone falls back to the
    ''' stored id.
    ''' </summary>
    Private Sub btClone1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btClone1.Click
        Clone(txtBID.Text)
    End Sub

    ''''''''''''''''''''''gridview procedures'''''''''''''''''''''''''
    Protected Sub grdViews_PageIndexChange(ByVal sender As Object, ByVal e As FineUI.GridPageEventArgs) Handles grdViews.PageIndexChange
        ' Only records the new page index; rebinding is left to the grid's own paging.
        Me.grdViews.PageIndex = e.NewPageIndex
    End Sub 'grdViews_PageIndexChange

    ''' <summary>
    ''' strID is column 0 of the clicked row. The like and comment commands instead split the row on
    ''' clsDL.VM and take field 1 as the ID and field 2 as the name. "dislike" is matched but does
    ''' nothing.
    ''' </summary>
    Protected Sub grdViews_RowCommand(ByVal sender As Object, ByVal e As FineUI.GridCommandEventArgs) Handles grdViews.RowCommand
        Dim strRow As String
        Dim strCMD As String = e.CommandName
        Dim strID As String
        Dim strRecordID As String
        Dim strRecordName As String
        'show selected row data
        strID = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        strRow = clsFineUI.Grid.GetRow(grdViews, e.RowIndex)
        strRecordID = ""
        strRecordName = ""

        Select Case strCMD.ToLower
            Case "edit"
                Edit(strID)
            Case "clone"
                Clone(strID)
            Case "delete"
                Delete(strID)
            Case "like"
                strRecordID = clsDL.MvField(strRow, 1, clsDL.VM)
                strRecordName = clsDL.MvField(strRow, 2, clsDL.VM)
                clsLikes.Likes(strRecordID, ";", "GIS Pushpins", strRecordName)
            Case "comment"
                strRecordID = clsDL.MvField(strRow, 1, clsDL.VM)
                strRecordName = clsDL.MvField(strRow, 2, clsDL.VM)
                clsDL.SetParameter("RecordID", strRecordID)
                clsDL.SetParameter("RecordName", strRecordName)
                Me.frmComment.Hidden = False
            Case "dislike"
        End Select
    End Sub
    ''' <summary>
    ''' Double-clicking a row opens it for editing, the same as the "edit" row command.
    ''' </summary>
    Protected Sub grdViews_RowDoubleClick(ByVal sender As Object, ByVal e As FineUI.GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        Dim strID As String = Kimmo.clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        edit(strID)
    End Sub
    Protected Sub grdViews_RowDataBound(ByVal sender As Object, ByVal e As FineUI.GridRowEventArgs) Handles grdViews.RowDataBound
    End Sub
    Protected Sub grdViews_Sort(ByVal sender As Object, ByVal e As FineUI.GridSortEventArgs) Handles grdViews.Sort
    End Sub
    'grid procedures

    Private Sub Clear(Optional strID As String = "")
        ' Resets the detail form, filling the ID box with strID. The layer and icon combo boxes
        ' are rebound before their selections are cleared, so new layers or icons show up.
        Me.txtBID.Text = strID
        clsFineUI.ComboBox.BindToList(Me.cboLayerName, clsGISLayers.DescriptionList, True)
        clsFineUI.ComboBox.BindToList(Me.cboIconName, clsGISIcons.IconNameList, True)
        Me.txtBpText.Text = ""
        Me.txtBLayerID.Text = ""
        Me.cboLayerName.SelectedValue = ""
        Me.txtBLat.Text = ""
        Me.txtBLng.Text = ""
        Me.txtBpWidth.Text = ""
        Me.txtBpHeight.Text = ""
        Me.chkDraggable.Checked = False
        Me.chkIsVisible.Checked = False
        Me.txtBTextOffset.Text = ""
        Me.chkShowToolTip.Checked = False
        Me.chkShowText.Checked = False
        Me.txtBToolTip.Text = ""
        Me.chkMoveTo.Checked = False
        Me.txtBZoomLevel.Text = ""
        Me.txtBAnchor.Text = ""
        Me.txtBTypeName.Text = ""
        Me.txtBTitle.Text = ""
        Me.txtBLinkText.Text = ""
        Me.txtBLinkURL.Text = ""
        Me.chkShowInfoBoxOnCLick.Checked = False
        Me.chkShowOnTree.Checked = False
        Me.cboIconName.SelectedValue = ""
        Me.txtBImageURL.Text = ""
    End Sub

    ''' <summary>
    ''' The id and action "edit" are stored before anything else, so a later Save updates rather
    ''' than inserts. Clear runs first, so an empty ID leaves a blank form.
    ''' </summary>
    Private Sub Read(ByVal strID As String)
        clsDL.SetParameter("id", strID)
        clsDL.SetParameter("action", "edit")
        Clear()
        If Len(strID) = 0 Then Exit Sub
        Dim objGISPushpin As New clsGISPushpins
        objGISPushpin.Read(strID)
        With objGISPushpin
            Me.txtBID.Text = .ID.ToString
            Me.txtBpText.Text = .pText.ToString
            Me.txtBLayerID.Text = .LayerID.ToString
            Me.cboLayerName.SelectedValue = .LayerName.ToString
            Me.txtBLat.Text = .Lat.ToString
            Me.txtBLng.Text = .Lng.ToString
            Me.txtBpWidth.Text = .pWidth.ToString
            Me.txtBpHeight.Text = .pHeight.ToString
            ' Flags are stored as "Y"/"N"; only "Y" checks a box, so any other value leaves it
            ' unchecked.
            Me.chkDraggable.Checked = IIf(.Draggable = "Y", True, False)
            Me.chkIsVisible.Checked = IIf(.IsVisible = "Y", True, False)
            Me.txtBTextOffset.Text = .TextOffset.ToString
            Me.chkShowToolTip.Checked = IIf(.ShowToolTip = "Y", True, False)
            Me.chkShowText.Checked = IIf(.ShowText = "Y", True, False)
            Me.txtBToolTip.Text = .ToolTip.ToString
            Me.chkMoveTo.Checked = IIf(.MoveTo = "Y", True, False)
            Me.txtBZoomLevel.Text = .ZoomLevel.ToString
            Me.txtBAnchor.Text = .Anchor.ToString
            Me.txtBTypeName.Text = .TypeName.ToString
            Me.txtBTitle.Text = .Title.ToString
            Me.txtBLinkText.Text = .LinkText.ToString
            Me.txtBLinkURL.Text = .LinkURL.ToString
            Me.chkShowInfoBoxOnCLick.Checked = IIf(.ShowInfoBoxOnCLick = "Y", True, False)
            Me.chkShowOnTree.Checked = IIf(.ShowOnTree = "Y", True, False)
            Me.cboIconName.SelectedValue = .IconName.ToString
            Me.txtBImageURL.Text = .ImageURL.ToString
        End With
    End Sub

    ''' <summary>
    ''' IsNew is set to False only when the stored action is "edit"; for "create", "clone" or
    ''' anything else, it keeps the object's default.
    ''' </summary>
    Private Sub Save()
        StrAction = LCase(clsDL.GetParameter("action"))
        Dim objGISPushpin As New clsGISPushpins
        With objGISPushpin
            If StrAction = "edit" Then
                .IsNew = False
            End If
            ' Val yields 0 for non-numeric text, so a blank ID box saves ID 0, and "-1" from the
            ' New buttons gives -1.
            .ID = Val(Me.txtBID.Text)
            .pText = clsDL.ProperCase(Me.txtBpText.Text)
            ' LayerID and IconID are looked up from the selected combo text rather than entered; a
            ' name with no match passes through Val and becomes 0.
            .LayerID = Val(clsGISLayers.IDByDescription(Me.cboLayerName.SelectedValue))
            .LayerName = Me.cboLayerName.SelectedValue
            ' Numeric boxes go through ProperAmount and then Val, which reads only the leading
            ' numeric part, for example "12abc" becomes 12.
            .Lat = Val(clsDL.ProperAmount(Me.txtBLat.Text))
            .Lng = Val(clsDL.ProperAmount(Me.txtBLng.Text))
            .pWidth = Val(clsDL.ProperAmount(Me.txtBpWidth.Text))
            .pHeight = Val(clsDL.ProperAmount(Me.txtBpHeight.Text))
            .Draggable = IIf(Me.chkDraggable.Checked, "Y", "N")
            .IsVisible = IIf(Me.chkIsVisible.Checked, "Y", "N")
            .TextOffset = clsDL.ProperCase(Me.txtBTextOffset.Text)
            .ShowToolTip = IIf(Me.chkShowToolTip.Checked, "Y", "N")
            .ShowText = IIf(Me.chkShowText.Checked, "Y", "N")
            .ToolTip = clsDL.ProperCase(Me.txtBToolTip.Text)
            .MoveTo = IIf(Me.chkMoveTo.Checked, "Y", "N")
            .ZoomLevel = Val(clsDL.ProperAmount(Me.txtBZoomLevel.Text))
            .Anchor = clsDL.ProperCase(Me.txtBAnchor.Text)
            .TypeName = clsDL.ProperCase(Me.txtBTypeName.Text)
            .Title = clsDL.ProperCase(Me.txtBTitle.Text)
            .LinkText = clsDL.ProperCase(Me.txtBLinkText.Text)
            .LinkURL = Me.txtBLinkURL.Text
            .ShowInfoBoxOnCLick = IIf(Me.chkShowInfoBoxOnCLick.Checked, "Y", "N")
            .ShowOnTree = IIf(Me.chkShowOnTree.Checked, "Y", "N")
            .IconName = Me.cboIconName.SelectedValue
            .IconURL = clsGISIcons.IconURLByIconName(Me.cboIconName.SelectedValue)
            .IconID = Val(clsGISIcons.IDByIconName(Me.cboIconName.SelectedValue))
            .ImageURL = Me.txtBImageURL.Text
            .Save()
        End With
        ' Reloads the record by the ID the object holds after Save, which stores action "edit"
        ' again; the grid is then refreshed.
        Edit(objGISPushpin.ID)
        Report()
    End Sub
    ''' <summary>
    ''' A file must be chosen first. Its name, stripped of path and extension, becomes the source
    ''' name passed to ImportFile with the file's data. The "deletefile" action later removes
    ''' records by that same name.
    ''' </summary>
    Private Sub btUpload_Click(sender As Object, e As EventArgs) Handles btUpload.Click
        Dim FilePath As String = ""
        Dim StrSourceFile As String
        Dim StrFileData As String

        If Not FileToUpload.HasFile Then
            clsFineUI.MyAlert("File Error", "The file to import has not been selected. Please select one from the list.")
            Exit Sub
        End If
        FilePath = FileToUpload.PostedFile.FileName
        clsFineUI.MyAlert("Import Gis Pushpins File", "You have selected to import a file." & vbCrLf & "Please ensure that this file meets the import requirements." & vbCrLf & vbCrLf & "File Name: " & FilePath)
        StrFileData = Kimmo.Files.File_Data(FileToUpload)
        StrSourceFile = Kimmo.Files.File_Token(FilePath, Kimmo.Files.FileTokenType.ttStripExtensionAndPath)
        clsGISPushpins.ImportFile(StrSourceFile, StrFileData)
        Report()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Stores action "clone". Without an argument, it uses the id already stored. The record is
    ''' read, its ID set to -1 (the value the New buttons use), saved as a copy, then opened in the
    ''' form by the ID held after Save, and the grid is redrawn.
    ''' </summary>
    Private Sub Clone(Optional ByVal StrID As String = "")
        clsDL.SetParameter("action", "clone")
        If Len(StrID) > 0 Then clsDL.SetParameter("id", StrID)
        StrID = clsDL.GetParameter("id")
        Dim objGISPushpin As New clsGISPushpins
        objGISPushpin.Read(StrID)
        objGISPushpin.ID = -1
        objGISPushpin.Save()
        Edit(objGISPushpin.ID)
        Report()
    End Sub
End Class
