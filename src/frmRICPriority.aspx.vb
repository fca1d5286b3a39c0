Imports FineUI
Imports Kimmo

''' <summary>
''' Page for listing and maintaining RIC Priority records (ID, description and a RAG colour). A left
''' grid and toolbar list, search, delete, clone and print records, a centre form edits one record,
''' and a bottom toolbar imports a file. State passes between requests both through query-string
''' actions (which drive Page_Load) and through clsDL settings such as "id", "action", "RecordID"
''' and "RecordName".
''' </summary>
Public Class frmRICPriority
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Toolbar controls are created in code on every request, so these WithEvents fields must be
    ''' reassigned in Page_Load before their Handles clauses can fire.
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
    ''' Filled from the query string on each load; several handlers reuse StrID as scratch space for
    ''' the selected record ID.
    ''' </summary>
    Dim StrID As String
    Dim StrAction As String
    Dim StrSearchFor As String
    Private WithEvents FileToUpload As FineUI.FileUpload
    Private WithEvents btUpload As FineUI.Button

    ''' <summary>
    ''' JavaScript passed to the confirmation dialog: okScript redirects to the matching confirmed
    ''' action with a fresh delete token.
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

    ''' <summary>
    ''' Builds every toolbar on each request, then, on the first load only, persists the
    ''' query-string id and action and acts on the action. Delete actions run in two steps: a
    ''' request action ("delete", "deleterecords", "deletefile") shows a confirmation, and its OK
    ''' script loads a confirmed action ("dc", "dsc", "df") that performs the deletion.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' --- Add buttons to the toolbar
        Me.cmdApplyComment = clsFineUI.ToolBar.AddButton(Me.tblComment, "cmdApplyComment", "Add Comment", Icon.BuildingAdd, "", "Add a comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        Me.cmdCancelComment = clsFineUI.ToolBar.AddButton(Me.tblComment, "cmdCancelComment", "Cancel", Icon.Cancel, "", "Cancel the comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)

        ' tblLeft holds the grid-level commands; the fill pushes the search box to the right edge.
        Me.btNew = clsFineUI.ToolBar.AddButton(Me.tblLeft, "buttNew", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        Me.btEdit = clsFineUI.ToolBar.AddButton(Me.tblLeft, "buttEdit", "Edit", Icon.None, "~/images/edit16.gif", "Edit record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        Me.btClone = clsFineUI.ToolBar.AddButton(Me.tblLeft, "buttClone", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        Me.btDelete = clsFineUI.ToolBar.AddSplitButton(Me.tblLeft, "buttDelete", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        Me.btReport = clsFineUI.ToolBar.AddButton(Me.tblLeft, "buttReport", "Report", Icon.None, "~/images/report16.gif", "View all records", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        Me.btPrint = clsFineUI.ToolBar.AddSplitButton(Me.tblLeft, "buttPrint", "Print", Icon.None, "~/images/print.gif", "Print All Records", "frmReports.aspx?report=ricpriority", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        clsFineUI.ToolBar.AddFill(Me.tblLeft)
        Me.btSearch = clsFineUI.ToolBar.AddTriggerBox(Me.tblLeft, "btSearch", "Search", "", FineUI.TriggerIcon.Search, "Search for records", 180)

        ' tblCenter holds the same commands for the record currently shown in the form, which act
        ' on txtBID rather than on grid selection.
        Me.btNew1 = clsFineUI.ToolBar.AddButton(Me.tblCenter, "buttNew1", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        Me.btSave = clsFineUI.ToolBar.AddButton(Me.tblCenter, "buttSave", "Save", Icon.None, "~/images/save16.gif", "Save record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        Me.btClone1 = clsFineUI.ToolBar.AddButton(Me.tblCenter, "buttClone1", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        Me.btDelete1 = clsFineUI.ToolBar.AddButton(Me.tblCenter, "buttDelete1", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)

        Me.btLike1 = clsFineUI.ToolBar.AddButton(Me.tblCenter, "btLike1", "", Icon.None, "~/images/like.gif", "I like", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        Me.btComment1 = clsFineUI.ToolBar.AddButton(Me.tblCenter, "btComment1", "", Icon.None, "~/images/commentt16.gif", "Add a comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)

        ' The fill and separator right-align the import controls on the bottom toolbar.
        clsFineUI.ToolBar.AddFill(Me.tblBottom)
        clsFineUI.ToolBar.AddSeparator(Me.tblBottom)
        clsFineUI.ToolBar.AddText(Me.tblBottom, "txtImport", "Import")
        Me.FileToUpload = clsFineUI.ToolBar.AddFileUpload(Me.tblBottom, "FileToUpload", "Import RIC Priority file", 200)
        Me.btUpload = clsFineUI.ToolBar.AddButton(Me.tblBottom, "btUpload", "Upload", Icon.ArrowRedo, "", "Upload file", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)

        ' --- Validate the record form before saving
        Me.btSave.ValidateForms = New String() {"SimpleForm1"}

        StrAction = LCase(WebSite.GetQueryValue("action"))
        ' When clsDL.DeleteUnconfirmed returns True for this action, the action is blanked, so
        ' none of the Select Case branches below run.
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")

        regLeft.Title = "RIC Priority"
        ' Postbacks are handled by the button and grid event handlers, so only the initial GET
        ' interprets the action.
        If IsPostBack Then
        Else
            frmComment.Hidden = True

            ' Only non-empty values are saved. The "dc", "dsc" and "df" URLs carry no id, so
            ' DeleteRecords reads the ID saved by the earlier confirmation request.
            If Len(StrID) > 0 Then clsDL.SaveSetting("ID", StrID)
            If Len(StrAction) > 0 Then clsDL.SaveSetting("Action", StrAction)

            ' The grid is always filled first; the "search" branch then rebinds it with a filter,
            ' so the filtered view is the one shown.
            Report()
            Select Case LCase(StrAction)
                Case "new"
                    regCenter.Title = "Add New RIC Priority"
                    ' "-1" marks an unsaved record; Save turns it into ID -1 through Val.
                    Me.txtBID.Text = "-1"
                Case "edit"
                    regCenter.Title = "Edit RIC Priority"
                    Read(StrID)
                Case "report"
                    regCenter.Title = "RIC Priority"
                ' Each confirmed action rewrites the saved Action to the mode name that
                ' DeleteRecords switches on: "dc" becomes "delete", "dsc" becomes "deleterecords",
                ' and "df" becomes "deletefile".
                Case "dc"
                    clsDL.SaveSetting("Action", "delete")
                    DeleteRecords()
                Case "dsc"
                    clsDL.SaveSetting("Action", "deleterecords")
                    DeleteRecords()
                Case "deletefile"
                    ' For "deletefile" the id query value is a file name, not a record ID. It is
                    ' HTML-encoded before being placed in the message.
                    okScript = "window.location.href='frmRICPriority.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmRICPriority.aspx?action=report';"
                    cancelScript = ""
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" + System.Web.HttpUtility.HtmlEncode(StrID) + "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "df"
                    clsDL.SaveSetting("Action", "deletefile")
                    DeleteRecords()
                Case "deleterecords"
                    okScript = "window.location.href='frmRICPriority.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmRICPriority.aspx?action=report';"
                    cancelScript = ""
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "delete"
                    okScript = "window.location.href='frmRICPriority.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmRICPriority.aspx?action=report';"
                    cancelScript = ""
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "exit"
                ' Filters the grid on the Description column using the searchfor value that
                ' btSearch_TriggerClick URL-encoded.
                Case "search"
                    StrSearchFor = WebSite.GetQueryValue("searchfor")
                    clsRICPriority.ShowGrid(Me.grdViews, "Description", StrSearchFor)
                Case "clone"
                    Clone()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Clear(-1) converts -1 to the string "-1" for txtBID. The saved action is "create", not
    ''' "edit", so Save leaves IsNew unchanged.
    ''' </summary>
    Private Sub btNew_Click(sender As Object, e As System.EventArgs) Handles btNew.Click
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        Clear(-1)
    End Sub

    Private Sub btNew1_Click(sender As Object, e As System.EventArgs) Handles btNew1.Click
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")

        Clear(-1)
    End Sub

    Private Sub btReport_Click(sender As Object, e As System.EventArgs) Handles btReport.Click
        Me.Report()
    End Sub

    ''' <summary>
    ''' Saves the ID and a "delete" action, then asks for confirmation. Nothing is deleted until the
    ''' OK script loads action=dc.
    ''' </summary>
    Sub Delete(ByVal StrID As String)
        clsDL.SaveSetting("action", "delete")
        clsDL.SaveSetting("id", StrID)

        okScript = "window.location.href='frmRICPriority.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmRICPriority.aspx?action=report';"
        cancelScript = ""
        clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
    End Sub

    ''' <summary>
    ''' Hides the comment panel and rebinds the grid with no filter. Most actions call this at the
    ''' end to refresh the list.
    ''' </summary>
    Sub Report()
        Me.regLeft.Title = "RIC Priority"
        Me.regLeft.Title = "RIC Priority"
        Me.frmComment.Hidden = True
        clsRICPriority.ShowGrid(Me.grdViews, "", "")
    End Sub

    Private Sub Edit(ByVal StrID As String)
        regCenter.Title = "Edit RIC Priority"
        Read(StrID)
    End Sub

    ''' <summary>
    ''' Performs the deletion chosen by the saved Action setting, using the saved ID setting: a
    ''' single ID, a semicolon list, or a file name.
    ''' </summary>
    Sub DeleteRecords()
        Dim x As Integer
        Dim ID As String
        Dim NumberOfRecords As Integer

        ' ArrID starts empty and StrParse fills it. The loop below reads elements 1 through the
        ' returned count.
        Dim ArrID(-1) As String
        Dim StrMode As String = clsDL.ReadSetting("Action")
        Dim StrIDs As String = clsDL.ReadSetting("ID")

        Select Case StrMode
            Case "delete"
                clsRICPriority.DeleteByID(StrIDs)
            Case "deleterecords"
                ' Example: the saved ID "4;9" gives a count of 2, and DeleteByID runs for "4" and
                ' then "9".
                NumberOfRecords = clsDL.StrParse(ArrID, StrIDs, ";", -1)
                For x = 1 To NumberOfRecords
                    ID = ArrID(x)
                    clsRICPriority.DeleteByID(ID)
                Next
            ' The saved ID here holds the file name from the "deletefile" confirmation, and every
            ' record imported from that file is removed.
            Case "deletefile"
                clsRICPriority.DeleteForFile(StrIDs)
        End Select

        Me.Report()
    End Sub

    ''' <summary>
    ''' Rejects a blank or whitespace-only search and otherwise reloads the page as a GET with
    ''' action=search, so Page_Load performs the filtering.
    ''' </summary>
    Private Sub btSearch_TriggerClick(sender As Object, e As System.EventArgs) Handles btSearch.TriggerClick
        Dim StrSearchFor As String

        StrSearchFor = Trim(btSearch.Text)

        If Len(StrSearchFor) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!", MessageBoxIcon.Error, "")
            Exit Sub
        End If

        clsFineUI.GotoPage("frmRICPriority.aspx?action=search&searchfor=" + Server.UrlEncode(StrSearchFor), True)
    End Sub

    Private Sub cmdCancelComment_Click(sender As Object, e As System.EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' Collects the checked grid rows into a semicolon list and redirects to the "deleterecords"
    ''' confirmation. That request's Page_Load then saves the list under ID.
    ''' </summary>
    Private Sub btDelete_Click(sender As Object, e As System.EventArgs) Handles btDelete.Click
        Dim StrIDs As String
        Dim NumberOfRecords As Integer
        Dim MyList As New List(Of String)

        ' Count - 1 is the zero-based last index. No selection gives -1, which this check rejects;
        ' one or more selected rows pass.
        MyList = clsFineUI.Grid.SelectedRowID(Me.grdViews, ";")
        NumberOfRecords = MyList.Count - 1
        If NumberOfRecords < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.", MessageBoxIcon.Error, "")
            Exit Sub
        End If

        StrIDs = clsDL.ListToString(MyList, ";")
        clsDL.SaveSetting("action", "deleterecord")
        clsDL.SaveSetting("id", StrIDs)

        ' Example: selected rows 4 and 9 give the URL action=deleterecords&id=4;9.
        clsFineUI.GotoPage("frmRICPriority.aspx?action=deleterecords&id=" + StrIDs, True)
    End Sub

    ''' <summary>
    ''' Loads the single selected grid row into the edit form.
    ''' </summary>
    Private Sub btEdit_Click(sender As Object, e As System.EventArgs) Handles btEdit.Click
        Dim NumberOfRecords As Integer
        Dim MyList As New List(Of String)

        MyList = clsFineUI.Grid.SelectedRowID(Me.grdViews, ";")
        NumberOfRecords = MyList.Count - 1
        ' This requires exactly one selected row, because NumberOfRecords is 0 only when the count
        ' is 1. Both zero and several selected rows are rejected.
        If NumberOfRecords <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.", MessageBoxIcon.Error, "")
            Exit Sub
        End If

        StrID = MyList(0).ToString
        Edit(StrID)
    End Sub

    ''' <summary>
    ''' Deletes the record shown in the form. An empty txtBID is rejected before the confirmation is
    ''' shown.
    ''' </summary>
    Private Sub btDelete1_Click(sender As Object, e As System.EventArgs) Handles btDelete1.Click
        StrID = Me.txtBID.Text
        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.", MessageBoxIcon.Error, "")
            Exit Sub
        End If
        Delete(StrID)
    End Sub

    Private Sub btSave_Click(sender As Object, e As System.EventArgs) Handles btSave.Click
        Save()
    End Sub

    Private Sub btExit_Click(sender As Object, e As System.EventArgs) Handles btExit.Click
        clsFineUI.GotoPage("frmRICPriority.aspx?action=exit", True)
    End Sub

    ''' <summary>
    ''' Sends every selected row ID to clsLikes as one semicolon-joined string with the ";"
    ''' separator and an empty description.
    ''' </summary>
    Private Sub btLike_Click(sender As Object, e As System.EventArgs) Handles btLike.Click
        Dim NumberOfRecords As Integer
        Dim MyList As New List(Of String)

        MyList = clsFineUI.Grid.SelectedRowID(Me.grdViews, ";")
        NumberOfRecords = MyList.Count - 1
        If NumberOfRecords < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", MessageBoxIcon.Error, "")
            Exit Sub
        End If

        StrID = clsDL.ListToString(MyList, ";")
        clsLikes.Likes(StrID, ";", "RIC Priority", "", 0, "")
    End Sub

    ''' <summary>
    ''' Likes the record shown in the form and passes its description as well.
    ''' </summary>
    Private Sub btLike1_Click(sender As Object, e As System.EventArgs) Handles btLike1.Click
        clsLikes.Likes(Me.txtBID.Text, ";", "RIC Priority", Me.txtBDescription.Text, 0, "")
    End Sub

    ''' <summary>
    ''' Second step of commenting: btComment, btComment1 or the grid's "comment" command must first
    ''' save RecordID and RecordName and show frmComment.
    ''' </summary>
    Private Sub cmdApplyComment_Click(sender As Object, e As System.EventArgs) Handles cmdApplyComment.Click
        Dim StrID As String
        Dim StrName As String

        StrID = clsDL.ReadSetting("RecordID")
        StrName = clsDL.ReadSetting("RecordName")

        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.", MessageBoxIcon.Error, "")
            Exit Sub
        End If

        ' CInt needs a numeric RecordID; the blank check above covers only the empty case.
        clsComments.Comments(Me.txtAddComment.Text, "RIC_Priority", CInt(StrID), StrName, 0, "")

        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' Like btEdit, this requires exactly one selected row. It stores that row's ID and its second
    ''' field as the record name, then opens the comment panel.
    ''' </summary>
    Private Sub btComment_Click(sender As Object, e As System.EventArgs) Handles btComment.Click
        Dim NumberOfRecords As Integer
        Dim MyList As New List(Of String)

        MyList = clsFineUI.Grid.SelectedRowID(Me.grdViews, ";")
        NumberOfRecords = MyList.Count - 1
        If NumberOfRecords <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", MessageBoxIcon.Error, "")
            Exit Sub
        End If

        StrID = clsDL.ListToString(MyList, ";")

        clsDL.SaveSetting("RecordID", StrID)
        ' The selected row is fetched as a VM-delimited string, and field 2 is used as the name,
        ' the same field the grid's "comment" command reads as the description.
        clsDL.SaveSetting("RecordName", clsDL.MvField(clsFineUI.Grid.GetRow(Me.grdViews, Me.grdViews.SelectedRowIndex, clsDL.VM, True), 2, clsDL.VM))
        frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' Unlike btComment, this does not check txtBID; an empty ID is rejected later by
    ''' cmdApplyComment.
    ''' </summary>
    Private Sub btComment1_Click(sender As Object, e As System.EventArgs) Handles btComment1.Click
        StrID = Me.txtBID.Text
        clsDL.SaveSetting("RecordID", StrID)
        clsDL.SaveSetting("RecordName", Me.txtBDescription.Text)
        frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' Clones the single selected row; the check is the same exactly-one rule as btEdit.
    ''' </summary>
    Private Sub btClone_Click(sender As Object, e As System.EventArgs) Handles btClone.Click
        Dim NumberOfRecords As Integer
        Dim MyList As New List(Of String)

        MyList = clsFineUI.Grid.SelectedRowID(Me.grdViews, ";")
        NumberOfRecords = MyList.Count - 1
        If NumberOfRecords <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.", MessageBoxIcon.Error, "")
            Exit Sub
        End If

        StrID = MyList(0).ToString
        Clone(StrID)
    End Sub

    Private Sub btClone1_Click(sender As Object, e As System.EventArgs) Handles btClone1.Click
        Clone(Me.txtBID.Text)
    End Sub

    ''' <summary>
    ''' Only stores the new page index; the grid data is not rebound here.
    ''' </summary>
    Protected Sub grdViews_PageIndexChange(ByVal sender As Object, ByVal e As GridPageEventArgs) Handles grdViews.PageIndexChange
        Me.grdViews.PageIndex = e.NewPageIndex
    End Sub

    ''' <summary>
    ''' Handles per-row command buttons. RowID comes from column 0 and is used for edit, clone and
    ''' delete. The "like" and "comment" commands instead read fields 1 and 2 of the VM-delimited
    ''' row as the record ID and description.
    ''' </summary>
    Protected Sub grdViews_RowCommand(ByVal sender As Object, ByVal e As GridCommandEventArgs) Handles grdViews.RowCommand
        Dim RowID As String
        Dim StrCommand As String = e.CommandName
        Dim StrRecordID As String
        Dim StrDescription As String
        Dim StrRow As String

        RowID = clsFineUI.Grid.RowID(Me.grdViews, e.RowIndex, 0)
        StrRow = clsFineUI.Grid.GetRow(Me.grdViews, e.RowIndex, clsDL.VM, True)
        StrRecordID = ""
        StrDescription = ""
        Select Case StrCommand.ToLower
            Case "edit"
                Edit(RowID)
            Case "clone"
                Clone(RowID)
            Case "delete"
                Delete(RowID)
            Case "like"
                StrRecordID = clsDL.MvField(StrRow, 1, clsDL.VM)
                StrDescription = clsDL.MvField(StrRow, 2, clsDL.VM)
                clsLikes.Likes(StrRecordID, ";", "RIC Priority", StrDescription, 0, "")
            Case "comment"
                StrRecordID = clsDL.MvField(StrRow, 1, clsDL.VM)
                StrDescription = clsDL.MvField(StrRow, 2, clsDL.VM)
                clsDL.SaveSetting("RecordID", StrRecordID)
                clsDL.SaveSetting("RecordName", StrDescription)
                frmComment.Hidden = False
            Case "dislike"
        End Select
    End Sub

    ''' <summary>
    ''' Double-clicking a row has the same effect as its "edit" command.
    ''' </summary>
    Protected Sub grdViews_RowDoubleClick(ByVal sender As Object, ByVal e As GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        Dim RowID As String = clsFineUI.Grid.RowID(Me.grdViews, e.RowIndex, 0)

        Edit(RowID)
    End Sub

    Protected Sub grdViews_RowDataBound(ByVal sender As Object, ByVal e As GridRowEventArgs) Handles grdViews.RowDataBound
    End Sub

    Protected Sub grdViews_Sort(ByVal sender As Object, ByVal e As GridSortEventArgs) Handles grdViews.Sort
    End Sub

    ''' <summary>
    ''' Resets the form. AddItems reloads the six RAG colours on each call, then the empty
    ''' SelectedValue clears the selection. Called with no argument, it leaves txtBID blank.
    ''' </summary>
    Private Sub Clear(Optional ByVal strID As String = "")
        Me.txtBID.Text = strID
        clsFineUI.ComboBox.AddItems(Me.cboRAG, True, "Red", "Orange", "Green", "Blue", "Purple", "Gray")
        Me.txtBDescription.Text = ""

        Me.cboRAG.SelectedValue = ""
    End Sub

    ''' <summary>
    ''' Saves the ID and an "edit" action so that a later Save updates this record, then clears the
    ''' form and fills it from clsRICPriority.Read.
    ''' </summary>
    Private Sub Read(ByVal strID As String)
        clsDL.SaveSetting("id", strID)
        clsDL.SaveSetting("action", "edit")
        Clear()

        ' An empty ID leaves the form cleared but still saves the "edit" action.
        If Len(strID) = 0 Then
            Exit Sub
        End If

        Dim rec As New clsRICPriority
        rec.Read(strID)
        With rec
            Me.txtBID.Text = .ID.ToString
            Me.txtBDescription.Text = .Description.ToString
            Me.cboRAG.SelectedValue = .RAG.ToString
        End With
    End Sub

    ''' <summary>
    ''' Builds a record from the form and saves it, then reloads it in the form and refreshes the
    ''' grid. This assignment overwrites the page-level StrAction field, since Visual Basic names
    ''' are case-insensitive.
    ''' </summary>
    Private Sub Save()
        strAction = LCase(clsDL.ReadSetting("action"))

        Dim rec As New clsRICPriority
        With rec
            ' IsNew is cleared only after Read has stored "edit"; for "create" or "clone" it keeps
            ' the value a new clsRICPriority starts with.
            If strAction = "edit" Then .IsNew = False
            ' Val turns the text into a number, so "-1" gives -1 and text with no leading digits
            ' gives 0.
            .ID = Val(txtBID.Text)
            ' The description is saved with the case changes applied by clsDL.ProperCase, passing
            ' "\" as its second argument.
            .Description = clsDL.ProperCase(txtBDescription.Text, "\")
            .RAG = Me.cboRAG.SelectedText

            .Save()
        End With

        ' Edit re-reads the saved record using rec.ID as it stands after Save, and saves "edit" as
        ' the action for the next Save.
        Edit(rec.ID)
        Report()
    End Sub

    ''' <summary>
    ''' Imports an uploaded file. The alert is shown first, then the file contents and a token from
    ''' the posted file name are passed to clsRICPriority.ImportFile, and the grid is refreshed.
    ''' </summary>
    Private Sub btUpload_Click(sender As Object, e As EventArgs) Handles btUpload.Click
        Dim StrFile As String
        Dim StrContents As String
        Dim StrFileName As String = ""

        If Not FileToUpload.HasFile Then
            clsFineUI.MyAlert("File Error", "The file to import has not been selected. Please select one from the list.", "")
            Exit Sub
        End If

        StrFileName = FileToUpload.PostedFile.FileName
        clsFineUI.MyAlert("Import Ric Priority File", "You have selected to import a file." + vbCrLf + "Please ensure that this file meets the import requirements." + vbCrLf + vbCrLf + "File Name: " + StrFileName, "")

        StrContents = Files.File_Data(Me.FileToUpload)
        ' Files.File_Token is given the name token type and a "\" separator. The result is the
        ' file key passed to ImportFile, the same kind of value that a "deletefile" action later
        ' deletes by.
        StrFile = Files.File_Token(StrFileName, Files.FileTokenType.name, "\", False)
        clsRICPriority.ImportFile(StrFile, StrContents)

        Me.Report()
    End Sub

    ''' <summary>
    ''' With no argument, this clones the record whose ID was saved earlier, which is the "clone"
    ''' query-string case in Page_Load.
    ''' </summary>
    Private Sub Clone(Optional ByVal StrID As String = "")
        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then
            clsDL.SaveSetting("id", StrID)
        End If

        ' The setting is read back in both cases, so a passed ID has the same effect as one saved
        ' by an earlier request.
        StrID = clsDL.ReadSetting("id")

        Dim rec As New clsRICPriority
        rec.Read(StrID)
        With rec
            ' Setting ID to -1 before Save stores the copied fields as another record.
            .ID = -1
            .Save()
        End With

        ' Opens the saved copy in the edit form and saves "edit" as the action, so a later Save
        ' updates the copy rather than the source record.
        Edit(rec.ID)
        Report()
    End Sub
End Class
