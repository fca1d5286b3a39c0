Imports FineUI
Imports Kimmo

Partial Public Class frmRICImpact
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holds the record id read from the query string on each request; click handlers also
    ''' overwrite it with the id of the selected or displayed record.
    ''' </summary>
    Private StrID As String
    Private StrAction As String
    Private StrSearchFor As String
    Private okScript As String
    Private cancelScript As String


#Region "Page.."

    ''' <summary>
    ''' Toolbar controls are created on every request, postbacks included, before the IsPostBack
    ''' exit below, so their Click handlers can still be wired up when a postback arrives.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'Set button properties
        cmdApplyComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdApplyComment", "Add Comment", Icon.Accept, "", "Add a comment", "", "", IconAlign.Top, ButtonSize.Small, ArrowAlign.Right)
        cmdCancelComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdCancelComment", "Cancel", Icon.Cancel, "", "Cancel the comment", "", "", IconAlign.Top, ButtonSize.Small, ArrowAlign.Right)
        ' The grid-side toolbar (tblLeft) acts on selected grid rows, while the tblCenter buttons
        ' further down act on the record shown in the edit form through txtBID.
        btNew = clsFineUI.ToolBar.AddButton(tblLeft, "buttNew", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", IconAlign.Top, ButtonSize.Small, ArrowAlign.Right)
        btEdit = clsFineUI.ToolBar.AddButton(tblLeft, "buttEdit", "Edit", Icon.None, "~/images/edit16.gif", "Edit record", "", "", IconAlign.Top, ButtonSize.Small, ArrowAlign.Right)
        btClone = clsFineUI.ToolBar.AddButton(tblLeft, "buttClone", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record", "", "", IconAlign.Top, ButtonSize.Small, ArrowAlign.Right)
        btDelete = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttDelete", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record", "", "", IconAlign.Top, ButtonSize.Small, ArrowAlign.Right)
        btReport = clsFineUI.ToolBar.AddButton(tblLeft, "buttReport", "Report", Icon.None, "~/images/report16.gif", "View all records", "", "", IconAlign.Top, ButtonSize.Small, ArrowAlign.Right)
        btPrint = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttPrint", "Print", Icon.None, "~/images/print.gif", "Print All Records", "frmReports.aspx?report=ricimpact", "", IconAlign.Top, ButtonSize.Small, ArrowAlign.Right)
        ' The fill pushes the search trigger box to the far end of the toolbar, away from the
        ' action buttons.
        clsFineUI.ToolBar.AddFill(tblLeft)
        btSearch = clsFineUI.ToolBar.AddTriggerBox(tblLeft, "btSearch", "Search", "", TriggerIcon.Search, "Search for records", 180)

        btNew1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttNew1", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", IconAlign.Top, ButtonSize.Small, ArrowAlign.Right)
        btSave = clsFineUI.ToolBar.AddButton(tblCenter, "buttSave", "Save", Icon.None, "~/images/save16.gif", "Save record", "", "", IconAlign.Top, ButtonSize.Small, ArrowAlign.Right)
        btClone1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttClone1", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record", "", "", IconAlign.Top, ButtonSize.Small, ArrowAlign.Right)
        btDelete1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttDelete1", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record", "", "", IconAlign.Top, ButtonSize.Small, ArrowAlign.Right)
        btLike1 = clsFineUI.ToolBar.AddButton(tblCenter, "btLike1", "", Icon.None, "~/images/like.gif", "I like", "", "", IconAlign.Top, ButtonSize.Small, ArrowAlign.Right)
        btComment1 = clsFineUI.ToolBar.AddButton(tblCenter, "btComment1", "", Icon.None, "~/images/commentt16.gif", "Add a comment", "", "", IconAlign.Top, ButtonSize.Small, ArrowAlign.Right)

        ' The bottom toolbar holds the import controls, which btUpload_Click reads on postback.
        clsFineUI.ToolBar.AddFill(tblBottom)
        clsFineUI.ToolBar.AddSeparator(tblBottom)
        clsFineUI.ToolBar.AddText(tblBottom, "txtImport", "Import")
        FileToUpload = clsFineUI.ToolBar.AddFileUpload(tblBottom, "FileToUpload", "Import RIC Impact file", 200)
        btUpload = clsFineUI.ToolBar.AddButton(tblBottom, "btUpload", "Upload", Icon.FolderAdd, "", "Upload file", "", "", IconAlign.Top, ButtonSize.Small, ArrowAlign.Right)


        ' Save validates SimpleForm1 before posting back, so Save() only runs when that form's
        ' field rules pass.
        Me.btSave.ValidateForms = New String() {"SimpleForm1"}


        'Get id, action from Query String
        StrAction = LCase(WebSite.GetQueryValue("action"))
        ' When clsDL.DeleteUnconfirmed returns True for the requested action, the action is
        ' blanked, and the Select Case below then matches nothing for it.
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")

        'Set page title
        Me.regLeft.Title = "RIC Impact"

        ' On postbacks only the toolbars and the title are rebuilt; the grid and form keep their
        ' posted state, and the query-string action is not replayed.
        If Me.IsPostBack Then
            Exit Sub
        End If

        Me.frmComment.Hidden = True


        'Save the id, action from Query String to session servar
        If Len(StrID) > 0 Then clsDL.SaveSetting("ID", StrID)
        If Len(StrAction) > 0 Then clsDL.SaveSetting("Action", StrAction)

        'View records
        Report()

        ' Each delete runs in two steps. A "delete", "deleterecords" or "deletefile" request only
        ' shows a confirmation, and its OK script navigates to "dc", "dsc" or "df", which store
        ' the matching action name and call DeleteRecords.
        Select Case LCase(StrAction)
            Case "new"
                Me.regCenter.Title = "Add New RIC Impact"

                ' A txtBID of "-1" marks the form as holding a record that is not yet saved.
                Me.txtBID.Text = "-1"

            Case "edit"
                Me.regCenter.Title = "Edit RIC Impact"

                Read(StrID)

            Case "report"
                Me.regCenter.Title = "RIC Impact"

            Case "dc"
                ' DeleteRecords chooses its branch from the Action setting, so it must be written
                ' before the call; the ID setting was stored from the query string or by Delete().
                clsDL.SaveSetting("Action", "delete")
                DeleteRecords()

            Case "dsc"
                clsDL.SaveSetting("Action", "deleterecords")
                DeleteRecords()

            Case "deletefile"

                ' The OK script carries the value of clsDL.DeleteToken in the follow-up URL, so
                ' the confirmed request is told apart from the first one.
                okScript = "window.location.href='frmRICImpact.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmRICImpact.aspx?action=report';"

                cancelScript = ""
                ' The file name comes from the query string, so it is HTML-encoded before being
                ' placed in the confirmation text.
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & System.Web.HttpUtility.HtmlEncode(StrID) & "'?" & _
                                          " If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

            Case "df"
                clsDL.SaveSetting("Action", "deletefile")
                DeleteRecords()

            Case "deleterecords"
                okScript = "window.location.href='frmRICImpact.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmRICImpact.aspx?action=report';"

                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records?" & _
                                          " If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)


            Case "delete"
                okScript = "window.location.href='frmRICImpact.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmRICImpact.aspx?action=report';"

                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record?" & _
                                          " If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "exit"
                Exit Sub

            ' The search text is URL-encoded by btSearch_TriggerClick and is matched against the
            ' Description column only.
            Case "search"
                StrSearchFor = WebSite.GetQueryValue("searchfor")
                clsRICImpact.ShowGrid(grdViews, "Description", StrSearchFor)

            Case "clone"
                ' Clone is called with no id here, so it falls back to the id setting that was
                ' saved from the query string above.
                Clone()

        End Select

    End Sub


    Private Sub btNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btNew.Click
        ' The action "create" is not "edit", so Save() will not set IsNew to False for this
        ' record.
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        Clear(CStr(-1))
    End Sub

    Private Sub btNew1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btNew1.Click
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        Clear(CStr(-1))
    End Sub

    Private Sub btReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btReport.Click
        Report()
    End Sub


    ''' <summary>
    ''' Stores the action and id in settings before asking for confirmation, because the OK script
    ''' reloads the page with action=dc, and DeleteRecords reads both values back from settings
    ''' rather than from that URL.
    ''' </summary>
    Public Sub Delete(ByVal StrID As String)

        clsDL.SaveSetting("action", "delete")
        clsDL.SaveSetting("id", StrID)
        okScript = "window.location.href='frmRICImpact.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmRICImpact.aspx?action=report';"

        cancelScript = ""
        clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record?" & _
                                  " If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

    End Sub

    ''' <summary>
    ''' Hides any open comment panel and rebinds the grid with an empty column and search text.
    ''' </summary>
    Public Sub Report()

        Me.regLeft.Title = "RIC Impact"

        Me.regLeft.Title = "RIC Impact"
        Me.frmComment.Hidden = True
        clsRICImpact.ShowGrid(Me.grdViews, "", "")
    End Sub


    Private Sub Edit(ByVal StrID As String)
        Me.regCenter.Title = "Edit RIC Impact"
        Read(StrID)
    End Sub

#End Region


#Region "Report Commands.."

    ''' <summary>
    ''' Performs the deletion chosen earlier: the Action setting selects a single id, a
    ''' ';'-separated id list, or a whole imported file, and the ID setting supplies the key. The
    ''' grid is then refreshed.
    ''' </summary>
    Public Sub DeleteRecords()
        Dim StrDeleteAction As String
        Dim StrID As String
        Dim Count As Integer
        Dim IDs() As String

        StrDeleteAction = clsDL.ReadSetting("Action")
        StrID = clsDL.ReadSetting("ID")
        ReDim IDs(-1)

        Select Case StrDeleteAction
            Case "delete"
                clsRICImpact.DeleteByID(StrID)

            Case "deleterecords"
                ' The loop reads IDs(1) through IDs(Count), so it depends on StrParse filling the
                ' array from index 1. For the setting "5;9", Count is 2 and records 5 and 9 are
                ' deleted.
                Count = clsDL.StrParse(IDs, StrID, ";", -1)
                For iCount As Integer = 1 To Count
                    StrID = IDs(iCount)
                    clsRICImpact.DeleteByID(StrID)
                Next

            Case "deletefile"
                ' Here the ID setting holds an imported file name, not a record id, and every
                ' record from that file is removed.
                clsRICImpact.DeleteForFile(StrID)

        End Select

        Report()

    End Sub

    ''' <summary>
    ''' An empty or all-space entry stops with a message. Otherwise the page is reloaded with
    ''' action=search, so the search goes through the Page_Load branch.
    ''' </summary>
    Private Sub btSearch_TriggerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSearch.TriggerClick
        Dim s As String
        s = Trim(btSearch.Text)

        If Len(s) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        clsFineUI.GotoPage("frmRICImpact.aspx?action=search&searchfor=" & Server.UrlEncode(s), True)

    End Sub

    Private Sub cmdCancelComment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelComment.Click
        Me.frmComment.Hidden = True
    End Sub

    Private Sub btDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelete.Click
        Dim LstStrID As New List(Of String)
        ' SelectedRowID returns the ids of the checked grid rows; iCount is the row count minus
        ' one, so a value below zero means no row is selected.
        LstStrID = clsFineUI.Grid.SelectedRowID(Me.grdViews, ";")
        Dim iCount As Integer = (LstStrID.Count - 1)
        If iCount < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        ' For the selected rows 3 and 7, StrIDs becomes "3;7", which is the form DeleteRecords
        ' splits on ';'.
        Dim StrIDs As String = clsDL.ListToString(LstStrID, ";")

        clsDL.SaveSetting("action", "deleterecord")
        clsDL.SaveSetting("id", StrIDs)

        ' The id list travels in the query string, and Page_Load copies it into the ID setting
        ' before it shows the confirmation.
        clsFineUI.GotoPage("frmRICImpact.aspx?action=deleterecords&id=" & StrIDs, True)

    End Sub

    Private Sub btEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btEdit.Click
        Dim LstStrID As New List(Of String)
        LstStrID = clsFineUI.Grid.SelectedRowID(Me.grdViews, ";")
        Dim iCount As Integer = (LstStrID.Count - 1)
        ' Count minus one must equal zero, so this proceeds only when exactly one row is selected.
        If iCount <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If
        StrID = LstStrID(0).ToString()
        Edit(StrID)
    End Sub

    Private Sub btDelete1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelete1.Click
        ' Uses the id of the record shown in the edit form. An empty txtBID means no record has
        ' been loaded or created.
        StrID = Me.txtBID.Text
        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        Delete(StrID)
    End Sub

    Private Sub btSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSave.Click
        Save()
    End Sub

    Private Sub btExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btExit.Click
        clsFineUI.GotoPage("frmRICImpact.aspx?action=exit", True)
    End Sub

    ''' <summary>
    ''' Any number of selected rows can be liked at once; their ids are passed to clsLikes as one
    ''' ';'-joined string.
    ''' </summary>
    Private Sub btLike_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btLike.Click
        Dim LstRecID As New List(Of String)
        LstRecID = clsFineUI.Grid.SelectedRowID(Me.grdViews, ";")
        Dim iCount As Integer = (LstRecID.Count - 1)
        If iCount < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If
        StrID = clsDL.ListToString(LstRecID, ";")
        clsLikes.Likes(StrID, ";", "RIC Impact", "", 0, "")
    End Sub

    Private Sub btLike1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btLike1.Click

        ' Likes the record in the edit form, passing its description as the name.
        clsLikes.Likes(Me.txtBID.Text, ";", "RIC Impact", Me.txtBDescription.Text, 0, "")
    End Sub

    ''' <summary>
    ''' RecordID and RecordName were saved by whichever comment button or grid command opened the
    ''' panel. RecordID must convert with CInt, so it has to hold a single numeric id.
    ''' </summary>
    Private Sub cmdApplyComment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApplyComment.Click
        Dim id As String
        Dim Name As String
        id = clsDL.ReadSetting("RecordID")
        Name = clsDL.ReadSetting("RecordName")
        clsComments.Comments(Me.txtAddComment.Text, "RIC_Impact", CInt(id), Name, 0, "")
        Me.frmComment.Hidden = True
    End Sub

    Private Sub btComment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btComment.Click
        Dim LstStrID As New List(Of String)
        LstStrID = clsFineUI.Grid.SelectedRowID(Me.grdViews, ";")
        Dim iCount As Integer = (LstStrID.Count - 1)
        ' Exactly one row must be selected, because a ';'-joined list of several ids could not be
        ' converted by CInt in cmdApplyComment_Click.
        If iCount <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If
        StrID = clsDL.ListToString(LstStrID, ";")
        clsDL.SaveSetting("RecordID", StrID)
        ' The selected row is joined into one string with clsDL.VM between cells, and field 2 of
        ' that string is stored as the record name.
        Dim RowData As String = clsFineUI.Grid.GetRow(Me.grdViews, Me.grdViews.SelectedRowIndex, clsDL.VM, True)
        clsDL.SaveSetting("RecordName", clsDL.MvField(RowData, 2, clsDL.VM))
        Me.frmComment.Hidden = False
    End Sub

    Private Sub btComment1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btComment1.Click
        StrID = Me.txtBID.Text
        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If
        clsDL.SaveSetting("RecordID", StrID)
        clsDL.SaveSetting("RecordName", Me.txtBDescription.Text)
        Me.frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' Cloning needs exactly one selected row, the same check as btEdit_Click.
    ''' </summary>
    Private Sub btClone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClone.Click
        Dim LstStrID As New List(Of String)
        LstStrID = clsFineUI.Grid.SelectedRowID(Me.grdViews, ";")
        Dim iCount As Integer = (LstStrID.Count - 1)
        If iCount <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If
        StrID = LstStrID(0).ToString()
        Clone(StrID)
    End Sub

    Private Sub btClone1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClone1.Click
        ' The record shown in the form is cloned. If txtBID is empty, Clone falls back to the id
        ' setting.
        Clone(Me.txtBID.Text)
    End Sub

    ''' <summary>
    ''' Only the page index is changed here; the grid is not rebound in this handler.
    ''' </summary>
    Protected Sub grdViews_PageIndexChange(ByVal sender As Object, ByVal e As FineUI.GridPageEventArgs) Handles grdViews.PageIndexChange
        grdViews.PageIndex = e.NewPageIndex
    End Sub


    Protected Sub grdViews_RowCommand(ByVal sender As Object, ByVal e As FineUI.GridCommandEventArgs) Handles grdViews.RowCommand
        Dim cmdName As String
        Dim StrID As String
        Dim RowData As String

        cmdName = e.CommandName
        ' The row id comes from column 0 of the clicked row, while "like" and "comment" take their
        ' id and name from fields 1 and 2 of the VM-joined row data.
        StrID = clsFineUI.Grid.RowID(Me.grdViews, e.RowIndex, 0)

        RowData = clsFineUI.Grid.GetRow(Me.grdViews, e.RowIndex, clsDL.VM, True)

        Dim RecID As String = ""
        Dim RecName As String = ""

        Select Case cmdName.ToLower
            Case "edit"
                Edit(StrID)

            Case "clone"
                Clone(StrID)

            Case "delete"
                Delete(StrID)

            Case "like"
                RecID = clsDL.MvField(RowData, 1, clsDL.VM)
                RecName = clsDL.MvField(RowData, 2, clsDL.VM)
                clsLikes.Likes(RecID, ";", "RIC Impact", RecName, 0, "")

            Case "comment"
                RecID = clsDL.MvField(RowData, 1, clsDL.VM)
                RecName = clsDL.MvField(RowData, 2, clsDL.VM)
                clsDL.SaveSetting("RecordID", RecID)
                clsDL.SaveSetting("RecordName", RecName)
                Me.frmComment.Hidden = False

            ' A "dislike" command is accepted and has no effect.
            Case "dislike"

        End Select

    End Sub

    ''' <summary>
    ''' Double-clicking a row opens it in the edit form, the same as the row's "edit" command.
    ''' </summary>
    Protected Sub grdViews_RowDoubleClick(ByVal sender As Object, ByVal e As FineUI.GridRowClickEventArgs) Handles grdViews.RowDoubleClick

        Dim StrID As String

        StrID = clsFineUI.Grid.RowID(Me.grdViews, e.RowIndex, 0)
        Edit(StrID)

    End Sub

    Protected Sub grdViews_RowDataBound(ByVal sender As Object, ByVal e As FineUI.GridRowEventArgs) Handles grdViews.RowDataBound


    End Sub

    Protected Sub grdViews_Sort(ByVal sender As Object, ByVal e As FineUI.GridSortEventArgs) Handles grdViews.Sort

    End Sub

#End Region

#Region "CRUD.."

    ''' <summary>
    ''' Resets the edit form, fills the RAG combo with its six colour values, and sets txtBID to the
    ''' given id. With no argument, txtBID is left empty.
    ''' </summary>
    Private Sub Clear(Optional ByVal strID As String = "")
        txtBID.Text = strID
        clsFineUI.ComboBox.AddItems(cboRAG, True, "Red", "Orange", "Green", "Blue", "Purple", "Gray")

        txtBDescription.Text = ""
        cboRAG.SelectedValue = ""

    End Sub

    ''' <summary>
    ''' Loads one record into the form. It first saves its id and the action "edit" in settings, so
    ''' a later Save() updates this record rather than inserting a new one.
    ''' </summary>
    Private Sub Read(ByVal strID As String)

        clsDL.SaveSetting("id", strID)
        clsDL.SaveSetting("action", "edit")

        ' The form is cleared first, so an empty id leaves a blank form with the RAG list still
        ' filled.
        Clear()
        If Len(strID) = 0 Then
            Exit Sub
        End If

        Dim obj As clsRICImpact = New clsRICImpact()


        obj.Read(strID)

        With obj

            txtBID.Text = .ID.ToString
            txtBDescription.Text = .Description.ToString
            cboRAG.SelectedValue = .RAG.ToString

        End With
    End Sub

    ''' <summary>
    ''' Builds a clsRICImpact from the form and saves it. The stored action decides between update
    ''' and insert: only "edit" sets IsNew to False.
    ''' </summary>
    Private Sub Save()
        Dim Obj As clsRICImpact

        StrAction = LCase(clsDL.ReadSetting("action"))
        Obj = New clsRICImpact

        With Obj
            If StrAction = "edit" Then .IsNew = False

            ' Val gives 0 for non-numeric text, so "-1" becomes -1 and "12abc" becomes 12.
            .ID = CLng(Val(txtBID.Text))

            ' The description is passed through clsDL.ProperCase, with "\" as the second argument,
            ' before it is stored.
            .Description = clsDL.ProperCase(txtBDescription.Text, "\")

            ' The RAG value is stored from the combo's selected text, while Read sets it back
            ' through SelectedValue.
            .RAG = cboRAG.SelectedText
            .Save()

        End With

        ' Reloads the record from Obj.ID as it stands after Save, which also sets the action
        ' setting back to "edit", and then refreshes the grid.
        Edit(CStr(Obj.ID))
        Report()

    End Sub

    ''' <summary>
    ''' Imports an uploaded file. Nothing is read when no file is chosen. The data is passed to
    ''' clsRICImpact.ImportFile under a file-name token of the posted path, the same key the
    ''' "deletefile" action later deletes by.
    ''' </summary>
    Private Sub btUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUpload.Click

        Dim FileData As String
        Dim FileName As String = ""

        If FileToUpload.HasFile = False Then
            clsFineUI.MyAlert("File Error", "The file to import has not been selected. Please select one from the list.", "")
            Exit Sub
        End If

        FileName = FileToUpload.PostedFile.FileName
        clsFineUI.MyAlert("Import Ric Impact File", "You have selected to import a file." & vbCrLf & _
                          "Please ensure that this file meets the import requirements." & vbCrLf & vbCrLf & _
                          "File Name: " & FileName, "")

        FileData = Files.File_Data(FileToUpload)

        ' File_Token is called with the FileName token type and "\" as separator, to take the name
        ' part of the posted path.
        clsRICImpact.ImportFile(Files.File_Token(FileName, Files.FileTokenType.FileName, "\", False), FileData)

        Report()
    End Sub

    ''' <summary>
    ''' Copies an existing record. The given id (or the saved id setting when none is given) is
    ''' read, its ID is set to -1, and it is saved, so Save() stores it under a new ID; the copy is
    ''' then opened for editing.
    ''' </summary>
    Private Sub Clone(Optional ByVal StrID As String = "")
        Dim objRICImpact As clsRICImpact

        ' The action is set to "clone" before Save(), so obj.Save runs while the stored action is
        ' not "edit".
        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then
            clsDL.SaveSetting("id", StrID)
        End If

        StrID = clsDL.ReadSetting("id")

        objRICImpact = New clsRICImpact()
        objRICImpact.Read(StrID)
        ' Setting ID to -1 is what makes the save a copy rather than an overwrite of the record
        ' that was read.
        objRICImpact.ID = -1
        objRICImpact.Save()

        ' Edit reads the copy back using its ID after saving and switches the action setting to
        ' "edit", so later saves of the form update the copy.
        Edit(CStr(objRICImpact.ID))
        Report()
    End Sub

#End Region

End Class
