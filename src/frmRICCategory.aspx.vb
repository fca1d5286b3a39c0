Imports FineUI
Imports Kimmo

Partial Public Class frmRICCategory
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Record id taken from the query string on each load. Several button handlers overwrite it,
    ''' and some methods declare a local with the same name that hides it.
    ''' </summary>
    Dim StrID As String
    ''' <summary>
    ''' Lower-cased action from the query string. It picks the branch of the first-load dispatch,
    ''' and Save reuses it for the action it reads back from settings.
    ''' </summary>
    Dim StrAction As String
    Dim StrSearchFor As String
    ''' <summary>
    ''' Client-side navigation scripts passed to the confirmation dialog. The OK script reloads the
    ''' page with a short confirmed-action code and a token from clsDL.DeleteToken.
    ''' </summary>
    Dim okScript As String
    Dim cancelScript As String

    ''' <summary>
    ''' The toolbars are rebuilt on every request, including postbacks, so the button fields exist
    ''' before their Handles events fire. Only a first, non-postback load stores the query values in
    ''' settings and dispatches on the action.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The comment panel's toolbar holds only the apply and cancel buttons for the comment text
        ' box.
        cmdApplyComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdApplyComment", "Add Comment", Icon.Accept, "", "Add a comment", "", "", IconAlign.Bottom, ButtonSize.Small, ArrowAlign.Right)
        cmdCancelComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdCancelComment", "Cancel", Icon.Cancel, "", "Cancel the comment", "", "", IconAlign.Bottom, ButtonSize.Small, ArrowAlign.Right)

        ' The left toolbar's buttons work on the rows selected in grdViews.
        btNew = clsFineUI.ToolBar.AddButton(tblLeft, "buttNew", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", IconAlign.Bottom, ButtonSize.Small, ArrowAlign.Right)
        btEdit = clsFineUI.ToolBar.AddButton(tblLeft, "buttEdit", "Edit", Icon.None, "~/images/edit16.gif", "Edit record", "", "", IconAlign.Bottom, ButtonSize.Small, ArrowAlign.Right)
        btClone = clsFineUI.ToolBar.AddButton(tblLeft, "buttClone", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record", "", "", IconAlign.Bottom, ButtonSize.Small, ArrowAlign.Right)
        btDelete = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttDelete", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record", "", "", IconAlign.Bottom, ButtonSize.Small, ArrowAlign.Right)
        btReport = clsFineUI.ToolBar.AddButton(tblLeft, "buttReport", "Report", Icon.None, "~/images/report16.gif", "View all records", "", "", IconAlign.Bottom, ButtonSize.Small, ArrowAlign.Right)
        ' The Print split button is the only one given a target URL, the report page for this
        ' list.
        btPrint = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttPrint", "Print", Icon.None, "~/images/print.gif", "Print All Records", "frmReports.aspx?report=riccategory", "", IconAlign.Bottom, ButtonSize.Small, ArrowAlign.Right)

        clsFineUI.ToolBar.AddFill(tblLeft)
        ' The search box's trigger does the search through btSearch_TriggerClick.
        btSearch = clsFineUI.ToolBar.AddTriggerBox(tblLeft, "btSearch", "Search", "", TriggerIcon.Search, "Search for records", 180)

        ' The centre toolbar's buttons work on the record loaded in the edit form, whose id is in
        ' txtBID.
        btNew1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttNew1", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", IconAlign.Bottom, ButtonSize.Small, ArrowAlign.Right)
        btSave = clsFineUI.ToolBar.AddButton(tblCenter, "buttSave", "Save", Icon.None, "~/images/save16.gif", "Save record", "", "", IconAlign.Bottom, ButtonSize.Small, ArrowAlign.Right)
        btClone1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttClone1", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record", "", "", IconAlign.Bottom, ButtonSize.Small, ArrowAlign.Right)
        btDelete1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttDelete1", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record", "", "", IconAlign.Bottom, ButtonSize.Small, ArrowAlign.Right)
        btLike1 = clsFineUI.ToolBar.AddButton(tblCenter, "btLike1", "", Icon.None, "~/images/like.gif", "I like", "", "", IconAlign.Bottom, ButtonSize.Small, ArrowAlign.Right)
        btComment1 = clsFineUI.ToolBar.AddButton(tblCenter, "btComment1", "", Icon.None, "~/images/commentt16.gif", "Add a comment", "", "", IconAlign.Bottom, ButtonSize.Small, ArrowAlign.Right)

        clsFineUI.ToolBar.AddFill(tblBottom)
        clsFineUI.ToolBar.AddSeparator(tblBottom)
        clsFineUI.ToolBar.AddText(tblBottom, "txtImport", "Import")
        ' The bottom toolbar holds the import file picker and its Upload button, handled by
        ' btUpload_Click.
        FileToUpload = clsFineUI.ToolBar.AddFileUpload(tblBottom, "FileToUpload", "Import RIC Category file", 200)
        btUpload = clsFineUI.ToolBar.AddButton(tblBottom, "btUpload", "Upload", Icon.PageWhiteGo, "", "Upload file", "", "", IconAlign.Bottom, ButtonSize.Small, ArrowAlign.Right)
        ' SimpleForm1 must pass validation before the Save click reaches btSave_Click.
        btSave.ValidateForms = New String() {"SimpleForm1"}

        StrAction = LCase(WebSite.GetQueryValue("action"))
        ' When clsDL.DeleteUnconfirmed returns True for this action, the action is blanked, so no
        ' branch of the Select below runs.
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")
        regLeft.Title = "RIC Category"

        If (IsPostBack) Then

        Else
            frmComment.Hidden = True
            ' Settings carry the id and action across requests, and DeleteRecords and Clone read
            ' them back instead of the query string. Only non-empty values are written, so a load
            ' without them keeps the earlier id.
            If Len(StrID) > 0 Then clsDL.SaveSetting("ID", StrID)
            If Len(StrAction) > 0 Then clsDL.SaveSetting("Action", StrAction)

            ' The grid is filled before the dispatch, so every branch shows the unfiltered list
            ' unless the search branch refills it.
            Call Report()

            Select Case LCase(StrAction)
                Case "new"
                    regCenter.Title = "Add New RIC Category"
                    ' An id of -1 marks a record not yet saved; Save turns it into ID -1 through
                    ' Val.
                    txtBID.Text = "-1"

                Case "edit"
                    regCenter.Title = "Edit RIC Category"
                    Call Read(StrID)

                Case "report"
                    regCenter.Title = "RIC Category"

                ' Deleting takes two requests. "delete", "deleterecords" and "deletefile" only
                ' show a prompt whose Yes reloads the page with "dc", "dsc" or "df". Those codes
                ' store the matching long name in the Action setting for DeleteRecords. Example:
                ' action=delete&id=7 saves ID 7, then Yes loads action=dc, which sets Action to
                ' "delete" and calls DeleteByID("7").
                Case "dc"
                    clsDL.SaveSetting("Action", "delete")
                    Call DeleteRecords()

                Case "dsc"
                    clsDL.SaveSetting("Action", "deleterecords")
                    Call DeleteRecords()

                ' For this action the id query value is a file name. It is HTML-encoded for the
                ' prompt and later handed to DeleteForFile.
                Case "deletefile"
                    okScript = "window.location.href='frmRICCategory.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmRICCategory.aspx?action=report';"
                    cancelScript = ""
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & Server.HtmlEncode(StrID) & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

                Case "df"
                    clsDL.SaveSetting("Action", "deletefile")
                    Call DeleteRecords()

                Case "deleterecords"
                    okScript = "window.location.href='frmRICCategory.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmRICCategory.aspx?action=report';"
                    cancelScript = ""
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

                Case "delete"
                    okScript = "window.location.href='frmRICCategory.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmRICCategory.aspx?action=report';"
                    cancelScript = ""
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

                Case "exit"

                Case "search"
                    ' The grid is refilled with the rows whose Description matches the search
                    ' term.
                    StrSearchFor = WebSite.GetQueryValue("searchfor")
                    clsRICCategory.ShowGrid(grdViews, "Description", StrSearchFor)

                Case "clone"
                    ' An empty argument makes Clone use the id already stored in settings.
                    Call Clone("")

            End Select
        End If
    End Sub

    '---------------------- Private Button Control Subs 
    Private Sub btNew_Click(sender As Object, e As System.EventArgs) Handles btNew.Click
        ' "create" is not "edit", so Save leaves IsNew at the class's own default and the form
        ' starts with id -1.
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        Clear(-1)
    End Sub
    ''' <summary>
    ''' Same as btNew_Click, for the button on the form toolbar.
    ''' </summary>
    Private Sub btNew1_Click(sender As Object, e As System.EventArgs) Handles btNew1.Click
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        Clear(-1)
    End Sub
    Private Sub btReport_Click(sender As Object, e As System.EventArgs) Handles btReport.Click
        Call Report()
    End Sub

    ''' <summary>
    ''' Stores the id and action, then only asks for confirmation; the record is removed on the
    ''' reload with action=dc.
    ''' </summary>
    Public Sub Delete(StrID As String)
        clsDL.SaveSetting("action", "delete")
        clsDL.SaveSetting("id", StrID)
        okScript = "window.location.href='frmRICCategory.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmRICCategory.aspx?action=report';"
        cancelScript = ""
        clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
    End Sub
    ''' <summary>
    ''' Hides the comment panel and refills the grid with no filter. Handlers call it after each
    ''' change so the list shows the result.
    ''' </summary>
    Public Sub Report()
        regLeft.Title = "RIC Category"
        regLeft.Title = "RIC Category"
        frmComment.Hidden = True

        clsRICCategory.ShowGrid(grdViews, "", "")
    End Sub
    Private Sub Edit(StrID As String)
        regCenter.Title = "Edit RIC Category"
        Read(StrID)
    End Sub
    ''' <summary>
    ''' Deletes according to the stored Action setting. The match is case-sensitive against the
    ''' lower-case names Page_Load stores. The ID setting holds a single id, a ';'-joined list of
    ''' ids, or a file name, depending on the action.
    ''' </summary>
    Public Sub DeleteRecords()
        Dim strData As String
        Dim strAction As String
        Dim StrID As String
        Dim I As Integer
        Dim Count As Integer
        Dim List(-1) As String

        strAction = clsDL.ReadSetting("Action")
        StrID = clsDL.ReadSetting("ID")


        Select Case strAction
            Case "delete"
                Call clsRICCategory.DeleteByID(StrID)

            Case "deleterecords"
                ' StrParse fills List and returns the number of parts, and the loop reads indexes
                ' 1 to Count. Example: "4;9" gives Count 2 and deletes 4, then 9.
                Count = clsDL.StrParse(List, StrID, ";", -1)
                For I = 1 To Count
                    strData = List(I)
                    Call clsRICCategory.DeleteByID(strData)
                Next

            Case "deletefile"
                Call clsRICCategory.DeleteForFile(StrID)

        End Select

        ' The grid is refreshed even when no branch matched.
        Call Report()

    End Sub
    '------------------------ Private Toolbar Control Subs
    Private Sub btSearch_TriggerClick(sender As Object, e As System.EventArgs) Handles btSearch.TriggerClick
        Dim strFilter As String

        ' The text is trimmed, so a box holding only spaces counts as empty.
        strFilter = Trim(btSearch.Text)

        If Len(strFilter) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        ' The search runs through a redirect so the "search" branch of Page_Load filters the grid.
        ' UrlEncode keeps spaces or '&' in the term intact.
        clsFineUI.GotoPage("frmRICCategory.aspx?action=search&searchfor=" & Server.UrlEncode(strFilter), True)
    End Sub

    Private Sub cmdCancelComment_Click(sender As Object, e As System.EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True
    End Sub
    ''' <summary>
    ''' NoRecs is the selected count minus one, so a value below 0 means no row is selected. Any
    ''' number of rows above that is accepted.
    ''' </summary>
    Private Sub btDelete_Click(sender As Object, e As System.EventArgs) Handles btDelete.Click
        Dim strID As String
        Dim NoRecs As Integer
        Dim List As New List(Of String)

        List = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        NoRecs = List.Count - 1

        If NoRecs < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        ' Selected ids are joined with ';', so rows 3 and 8 give "3;8". The string goes in the URL
        ' so Page_Load stores it as the ID setting before the prompt.
        strID = clsDL.ListToString(List, ";")

        clsDL.SaveSetting("action", "deleterecord")
        clsDL.SaveSetting("id", strID)
        clsFineUI.GotoPage("frmRICCategory.aspx?action=deleterecords&id=" & strID, True)

    End Sub
    ''' <summary>
    ''' NoRecs &lt;&gt; 0 requires exactly one selected row; none, or two or more, shows the
    ''' message.
    ''' </summary>
    Private Sub btEdit_Click(sender As Object, e As System.EventArgs) Handles btEdit.Click
        Dim NoRecs As Integer
        Dim List As New List(Of String)

        List = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        NoRecs = List.Count - 1

        ' The same test as btComment and btClone: the count minus one must be 0.
        If NoRecs <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        StrID = List(0).ToString

        Call Edit(StrID)

    End Sub
    Private Sub btDelete1_Click(sender As Object, e As System.EventArgs) Handles btDelete1.Click
        StrID = txtBID.Text
        If Len(StrID) = 0 Then
            Call clsFineUI.MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If
        Call Delete(StrID)
    End Sub
    Private Sub btSave_Click(sender As Object, e As System.EventArgs) Handles btSave.Click
        Call Save()
    End Sub
    Private Sub btExit_Click(sender As Object, e As System.EventArgs) Handles btExit.Click
        Call clsFineUI.GotoPage("frmRICCategory.aspx?action=exit", True)
    End Sub
    ''' <summary>
    ''' All selected rows are liked in one call: their ids are joined with ';' and that separator is
    ''' passed along.
    ''' </summary>
    Private Sub btLike_Click(sender As Object, e As System.EventArgs) Handles btLike.Click
        Dim NoRecs As Integer
        Dim List As New List(Of String)

        List = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        NoRecs = List.Count - 1

        If NoRecs < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        StrID = clsDL.ListToString(List, ";")

        clsLikes.Likes(StrID, ";", "RIC Category", "", 0, "")

    End Sub
    Private Sub btLike1_Click(sender As Object, e As System.EventArgs) Handles btLike1.Click
        ' Likes the record in the edit form, using the description box as its name.
        clsLikes.Likes(txtBID.Text, ";", "RIC Category", txtBDescription.Text, 0, "")
    End Sub
    ''' <summary>
    ''' Depends on the RecordID and RecordName settings that btComment, btComment1 or the grid's
    ''' comment command stored before showing the panel. RecordID must be numeric text for CInt.
    ''' </summary>
    Private Sub cmdApplyComment_Click(sender As Object, e As System.EventArgs) Handles cmdApplyComment.Click
        Dim StrID As String
        Dim strRecordName As String

        StrID = clsDL.ReadSetting("RecordID")
        strRecordName = clsDL.ReadSetting("RecordName")

        If Len(StrID) = 0 Then
            frmComment.Hidden = True
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        clsComments.Comments(txtAddComment.Text, "RIC_Category", CInt(StrID), strRecordName, 0, "")
        frmComment.Hidden = True
    End Sub
    ''' <summary>
    ''' Needs exactly one selected row. The record name is the second field of the row text.
    ''' </summary>
    Private Sub btComment_Click(sender As Object, e As System.EventArgs) Handles btComment.Click
        Dim NoRecs As Integer
        Dim List As New List(Of String)

        List = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        NoRecs = List.Count - 1

        If NoRecs <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        StrID = clsDL.ListToString(List, ";")

        clsDL.SaveSetting("RecordID", StrID)
        ' GetRow joins the row's cells with clsDL.VM, and MvField takes field 2 of that string.
        clsDL.SaveSetting("RecordName", clsDL.MvField(clsFineUI.Grid.GetRow(grdViews, grdViews.SelectedRowIndex, clsDL.VM, True), 2, clsDL.VM))
        frmComment.Hidden = False

    End Sub
    ''' <summary>
    ''' Takes the id and name from the edit form. An empty id is caught later in cmdApplyComment.
    ''' </summary>
    Private Sub btComment1_Click(sender As Object, e As System.EventArgs) Handles btComment1.Click

        StrID = txtBID.Text
        clsDL.SaveSetting("RecordID", StrID)
        clsDL.SaveSetting("RecordName", txtBDescription.Text)
        frmComment.Hidden = False

    End Sub
    ''' <summary>
    ''' Needs exactly one selected row, the same test as Edit.
    ''' </summary>
    Private Sub btClone_Click(sender As Object, e As System.EventArgs) Handles btClone.Click
        Dim NoRecs As Integer
        Dim List As New List(Of String)

        List = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        NoRecs = List.Count - 1

        If NoRecs <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        StrID = List(0).ToString

        Call Clone(StrID)

    End Sub
    Private Sub btClone1_Click(sender As Object, e As System.EventArgs) Handles btClone1.Click
        Call Clone(txtBID.Text)
    End Sub

    '------------------------------------------------------ Grid Subs -----------------------------------------------------------
    Protected Sub grdViews_PageIndexChange(ByVal sender As Object, ByVal e As FineUI.GridPageEventArgs) Handles grdViews.PageIndexChange
        ' Only the page index is set here; this handler does not reload the rows.
        grdViews.PageIndex = e.NewPageIndex
    End Sub
    ''' <summary>
    ''' The id for edit, clone and delete comes from column 0 through RowID. Like and comment take
    ''' fields 1 and 2 of the VM-joined row text instead.
    ''' </summary>
    Protected Sub grdViews_RowCommand(sender As Object, e As GridCommandEventArgs) Handles grdViews.RowCommand
        Dim strCommand As String
        Dim StrID As String
        Dim strRecordID As String
        Dim strRecordName As String
        Dim strRow As String

        strCommand = e.CommandName
        StrID = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        strRow = clsFineUI.Grid.GetRow(grdViews, e.RowIndex, clsDL.VM, True)
        strRecordID = ""
        strRecordName = ""

        Select Case strCommand.ToLower
            Case "edit"
                Call Edit(StrID)

            Case "clone"
                Call Clone(StrID)

            Case "delete"
                Call Delete(StrID)

            Case "like"
                strRecordID = clsDL.MvField(strRow, 1, clsDL.VM)
                strRecordName = clsDL.MvField(strRow, 2, clsDL.VM)
                Call clsLikes.Likes(strRecordID, ";", "RIC Category", strRecordName, 0, "")

            Case "comment"
                strRecordID = clsDL.MvField(strRow, 1, clsDL.VM)
                strRecordName = clsDL.MvField(strRow, 2, clsDL.VM)
                clsDL.SaveSetting("RecordID", strRecordID)
                clsDL.SaveSetting("RecordName", strRecordName)
                frmComment.Hidden = False

            ' A dislike command is accepted but does nothing.
            Case "dislike"

        End Select

    End Sub

    Protected Sub grdViews_RowDoubleClick(ByVal sender As Object, ByVal e As FineUI.GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        Dim StrID As String

        ' A double-click opens the row's record in the form, the same as its edit command.
        StrID = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        Call Edit(StrID)

    End Sub
    Protected Sub grdViews_RowDataBound(ByVal sender As Object, ByVal e As FineUI.GridRowEventArgs) Handles grdViews.RowDataBound

    End Sub
    Protected Sub grdViews_Sort(sender As Object, e As FineUI.GridSortEventArgs) Handles grdViews.Sort
    End Sub

    '--------------------------------- Private Subs ------------------------------------------
    Private Sub Clear(Optional strID As String = "")
        ' The id box gets the given value: -1 for a new record, empty when reading.
        txtBID.Text = strID
        txtBDescription.Text = ""

    End Sub
    ''' <summary>
    ''' Sets the action to "edit" so the next Save updates the record instead of adding one. The
    ''' form is cleared first, so an empty id leaves it blank.
    ''' </summary>
    Private Sub Read(strID As String)
        clsDL.SaveSetting("id", strID)
        clsDL.SaveSetting("action", "edit")

        Call Clear("")

        If Len(strID) = 0 Then Exit Sub

        Dim RICCategory As New clsRICCategory
        RICCategory.Read(strID)

        With RICCategory
            txtBID.Text = .ID.ToString
            txtBDescription.Text = .Description.ToString
        End With

        Exit Sub
    End Sub
    Private Sub Save()

        ' The action is read from settings, not the query, because Save runs on a postback.
        StrAction = LCase(clsDL.ReadSetting("action"))

        Dim RICCategory As New clsRICCategory

        With RICCategory
            ' IsNew is set to False only when the stored action is "edit"; other actions keep the
            ' class default.
            If StrAction = "edit" Then .IsNew = False
            ' Val gives 0 for non-numeric text, and "-1" gives -1.
            .ID = Val(txtBID.Text)
            ' The description is proper-cased before saving, with "\" passed as the second
            ' argument.
            .Description = clsDL.ProperCase(txtBDescription.Text, "\")
            .Save()
        End With

        ' Reloads the record by the ID it has after Save. This also sets the action back to
        ' "edit", so a second Save updates the same record.
        Call Edit(RICCategory.ID)
        Call Report()
    End Sub

    Private Sub btUpload_Click(sender As Object, e As EventArgs) Handles btUpload.Click
        Dim strToken As String
        Dim strContents As String
        Dim strFile As String

        strFile = ""
        ' The import stops with an alert when no file was posted.
        If Not FileToUpload.HasFile Then
            clsFineUI.MyAlert("File Error", "The file to import has not been selected. Please select one from the list.", "")
            Exit Sub
        End If

        strFile = FileToUpload.PostedFile.FileName
        ' The alert does not wait for an answer; the import goes on in the same request.
        clsFineUI.MyAlert("Import Ric Category File", "You have selected to import a file." &
                          vbNewLine & "Please ensure that this file meets the import requirements." &
                          vbNewLine & vbNewLine & "File Name: " & Server.HtmlEncode(strFile), "")
        strContents = Files.File_Data(FileToUpload)
        ' The token is derived from the posted file name with the FileName token type and "\" as
        ' separator, then handed to ImportFile with the file's contents.
        strToken = Files.File_Token(strFile, Files.FileTokenType.FileName, "\", False)
        clsRICCategory.ImportFile(strToken, strContents)
        Call Report()
    End Sub
    ''' <summary>
    ''' Stores the given id, or keeps the one already stored when the argument is empty. It then
    ''' reads that record, sets its ID to -1 (the same marker New uses), and saves it. The saved
    ''' copy is opened for editing.
    ''' </summary>
    Private Sub Clone(Optional StrID As String = "")
        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then clsDL.SaveSetting("id", StrID)

        StrID = clsDL.ReadSetting("id")
        Dim RICCategory As New clsRICCategory
        RICCategory.Read(StrID)

        RICCategory.ID = -1
        RICCategory.Save()

        Call Edit(RICCategory.ID)
        Call Report()


    End Sub


End Class
