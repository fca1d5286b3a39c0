Imports Kimmo
Imports Kimmo.clsFineUI
Imports FineUI

Public Class frmProjectStatus
    Inherits System.Web.UI.Page

#Region "Declarations"
    ''' <summary>
    ''' Holds the "id" query value on every request. Handlers then overwrite it with a grid or
    ''' text-box ID. For the deleterecords action it carries several IDs joined by ";".
    ''' </summary>
    Dim StrID As String
    ''' <summary>
    ''' Lowercased from the "action" query value in Page_Load. Save later reassigns it from the
    ''' saved "action" setting, because a postback's query string may not reflect the current mode.
    ''' </summary>
    Dim StrAction As String
    ''' <summary>
    ''' Set only in the "search" case of Page_Load, from the "searchfor" query value.
    ''' </summary>
    Dim StrSearchFor As String

    ''' <summary>
    ''' Assigning a WithEvents field attaches its Handles methods. Page_Load therefore fills these
    ''' on every request, before its postback exit, so the click handlers can fire.
    ''' </summary>
    Private WithEvents btSave As Button
    Private WithEvents btEdit As Button
    Private WithEvents btDelete As SplitButton
    Private WithEvents btDelete1 As Button
    Private WithEvents btClone As Button
    Private WithEvents btClone1 As Button
    Private WithEvents btReport As Button
    Private WithEvents btPrint As SplitButton
    Private WithEvents btExit As Button
    Private WithEvents btSearch As TriggerBox
    Private WithEvents btNew As Button
    Private WithEvents btNew1 As Button
    Private WithEvents FileToUpload As FileUpload
    Private WithEvents btUpload As Button
    ''' <summary>
    ''' Client scripts passed to MyConfirmation. okScript navigates back to this page with the
    ''' confirming action and a token from clsDL.DeleteToken.
    ''' </summary>
    Private okScript As String
    Private cancelScript As String
    Private WithEvents btLike As Button
    Private WithEvents btDislike As Button
    Private WithEvents btComment As Button
    Private WithEvents btLike1 As Button
    Private WithEvents btDislike1 As Button
    Private WithEvents btComment1 As Button
    Private WithEvents cmdApplyComment As Button
    Private WithEvents cmdCancelComment As Button
#End Region

    ''' <summary>
    ''' Toolbar controls are built in code, so they are recreated on every request. This happens
    ''' ahead of the IsPostBack exit, so postback events for them can be raised.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        '' Add the buttons
        cmdApplyComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdApplyComment", "Add Comment", Icon.Add, "", "Add a comment")
        cmdCancelComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdCancelComment", "Cancel", Icon.Delete, "", "Cancel the comment")

        btNew = clsFineUI.ToolBar.AddButton(tblLeft, "buttNew", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record")
        btEdit = clsFineUI.ToolBar.AddButton(tblLeft, "buttEdit", "Edit", Icon.None, "~/images/edit16.gif", "Edit record")
        btClone = clsFineUI.ToolBar.AddButton(tblLeft, "buttClone", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record")
        btDelete = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttDelete", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record")
        btReport = clsFineUI.ToolBar.AddButton(tblLeft, "buttReport", "Report", Icon.None, "~/images/report16.gif", "View all records")
        btPrint = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttPrint", "Print", Icon.None, "~/images/print.gif", "Print All Records", "frmReports.aspx?report=projectstatus")
        clsFineUI.ToolBar.AddFill(tblLeft)
        btSearch = clsFineUI.ToolBar.AddTriggerBox(tblLeft, "btSearch", "Search", "", TriggerIcon.Search, "Search for records", 180)

        btNew1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttNew1", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record")
        btSave = clsFineUI.ToolBar.AddButton(tblCenter, "buttSave", "Save", Icon.None, "~/images/save16.gif", "Save record")
        btClone1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttClone1", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record")
        btDelete1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttDelete1", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record")
        btLike1 = clsFineUI.ToolBar.AddButton(tblCenter, "btLike1", "", Icon.None, "~/images/like.gif", "I like")
        btComment1 = clsFineUI.ToolBar.AddButton(tblCenter, "btComment1", "", Icon.None, "~/images/commentt16.gif", "Add a comment")

        clsFineUI.ToolBar.AddFill(tblBottom)
        clsFineUI.ToolBar.AddSeparator(tblBottom)
        clsFineUI.ToolBar.AddText(tblBottom, "txtImport", "Import")
        FileToUpload = clsFineUI.ToolBar.AddFileUpload(tblBottom, "FileToUpload", "Import Project Status file", 200)
        btUpload = clsFineUI.ToolBar.AddButton(tblBottom, "btUpload", "Upload", Icon.TableComponent, "", "Upload file")

        '' Button Validations
        btSave.ValidateForms = {"SimpleForm1"}

        ' When clsDL.DeleteUnconfirmed returns True for the action, the action is blanked. The
        ' Select below then matches nothing and only the default report shows.
        StrAction = LCase(WebSite.GetQueryValue("action"))
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")
        regLeft.Title = "Project Status"

        ' Postbacks stop here and the button handlers run next. The query-driven work below runs
        ' only on a first request to the page.
        If Me.IsPostBack Then Exit Sub

        frmComment.Hidden = True

        ' Query values are persisted only when present, so a bare URL keeps the ID and action
        ' saved earlier. DeleteRecords and Clone read these settings rather than the query.
        If Len(StrID) > 0 Then clsDL.SaveSetting("ID", StrID)
        If Len(StrAction) > 0 Then clsDL.SaveSetting("Action", StrAction)

        '' Default - Report
        Report()

        '' Actions
        Select Case LCase(StrAction)
            ' Save turns this "-1" into an ID of -1 through CLng(Val(...)).
            Case "new"
                regCenter.Title = "Add New Project Status"
                txtBID.Text = "-1"
            Case "edit"
                regCenter.Title = "Edit Project Status"
                Read(StrID)
            Case "report"
                regCenter.Title = "Project Status"
            ' dc, dsc and df are the confirmed forms of delete, deleterecords and deletefile. Each
            ' rewrites the saved Action to the value DeleteRecords switches on, then runs it.
            ' Example: "delete" shows a dialog whose Yes opens action=dc&token=...; that request
            ' saves Action "delete", and DeleteRecords deletes the saved ID.
            Case "dc"
                clsDL.SaveSetting("Action", "delete")
                DeleteRecords()
            Case "dsc"
                clsDL.SaveSetting("Action", "deleterecords")
                DeleteRecords()
            ' Asks before deleting everything imported for the file named by the id value. That
            ' value is HTML-encoded in the message, and Yes leads to the df action.
            Case "deletefile"
                okScript = "window.location.href='frmProjectStatus.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmProjectStatus.aspx?action=report';"
                cancelScript = ""
                MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & Server.HtmlEncode(StrID) & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "df"
                clsDL.SaveSetting("Action", "deletefile")
                DeleteRecords()
            Case "deleterecords"
                okScript = "window.location.href='frmProjectStatus.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmProjectStatus.aspx?action=report';"
                cancelScript = ""
                MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "delete"
                okScript = "window.location.href='frmProjectStatus.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmProjectStatus.aspx?action=report';"
                cancelScript = ""
                MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "exit"
                Exit Select
            ' Replaces the unfiltered grid from Report() with one filtered on Description by the
            ' search text.
            Case "search"
                StrSearchFor = WebSite.GetQueryValue("searchfor")
                clsProjectStatus.ShowGrid(grdViews, "Description", StrSearchFor)
            ' Called with no argument, so Clone works on the last saved ID.
            Case "clone"
                Clone()
        End Select
    End Sub

    ''' <summary>
    ''' Saves action "create" and id -1, then empties the form with -1 in the ID box. Save clears
    ''' IsNew only for the "edit" action, so the next save leaves IsNew as clsProjectStatus sets it.
    ''' </summary>
    Private Sub btNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btNew.Click
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        Clear(CStr(-1))
    End Sub

    ''' <summary>
    ''' Same as btNew_Click, for the center toolbar.
    ''' </summary>
    Private Sub btNew1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btNew1.Click
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        Clear(CStr(-1))
    End Sub

    Private Sub btReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btReport.Click
        Report()
    End Sub

    ''' <summary>
    ''' Nothing is deleted here. The action and ID are saved and a confirmation is shown; deletion
    ''' happens on the later dc request.
    ''' </summary>
    Sub Delete(ByVal StrID As String)
        clsDL.SaveSetting("action", "delete")
        clsDL.SaveSetting("id", StrID)
        okScript = "window.location.href='frmProjectStatus.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmProjectStatus.aspx?action=report';"
        cancelScript = ""
        MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
    End Sub

    ''' <summary>
    ''' Hides the comment panel and shows the whole unfiltered grid.
    ''' </summary>
    Sub Report()
        regLeft.Title = "Project Status"
        regLeft.Title = "Project Status"
        frmComment.Hidden = True
        clsProjectStatus.ShowGrid(grdViews, "", "")
    End Sub

    ''' <summary>
    ''' Read also saves this ID and the action "edit", so a following Save updates the record.
    ''' </summary>
    Private Sub Edit(ByVal StrID As String)
        regCenter.Title = "Edit Project Status"
        Read(StrID)
    End Sub

    ''' <summary>
    ''' Works only from the saved Action and ID settings, never from the page fields; these locals
    ''' shadow them. The Select is case-sensitive, and each caller first saves a lowercase action.
    ''' </summary>
    Sub DeleteRecords()
        Dim StrAction As String
        Dim StrID As String
        Dim TotalRecords As Integer
        Dim FoundString As String
        Dim FoundArray() As String
        Dim i As Integer

        StrAction = clsDL.ReadSetting("Action")
        StrID = clsDL.ReadSetting("ID")
        ' Starts with an empty array, which StrParse fills with the pieces of the ID setting.
        ReDim FoundArray(-1)

        Select Case StrAction
            Case "delete"
                clsProjectStatus.DeleteByID(StrID)
            Case "deleterecords"
                ' StrParse splits the ID setting on ";". Its return value bounds the loop over
                ' indexes 1 up to that count, and each piece is deleted in turn.
                TotalRecords = clsDL.StrParse(FoundArray, StrID, ";", -1)
                For i = 1 To TotalRecords
                    FoundString = FoundArray(i)
                    clsProjectStatus.DeleteByID(FoundString)
                Next i
            Case "deletefile"
                clsProjectStatus.DeleteForFile(StrID)
        End Select
        ' The grid is rebuilt after any case, including an unmatched action.
        Report()
    End Sub

    ''' <summary>
    ''' The text is trimmed, and an empty string only shows a message. Otherwise the page reloads
    ''' with the URL-encoded text, so the search runs in Page_Load's "search" case on a fresh
    ''' request.
    ''' </summary>
    Private Sub btSearch_TriggerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSearch.TriggerClick
        Dim strText As String = Trim(btSearch.Text)
        If Len(strText) = 0 Then
            MyMsgBox("Search Error", "Please enter a search string first!")
            Exit Sub
        End If
        GotoPage("frmProjectStatus.aspx?action=search&searchfor=" & Server.UrlEncode(strText), True)
    End Sub

    Private Sub cmdCancelComment_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' With no rows selected it only shows a message. Selected IDs are joined with ";" and sent in
    ''' the query; for example, rows 4 and 9 give id=4;9, which Page_Load saves before asking for
    ''' confirmation.
    ''' </summary>
    Private Sub btDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDelete.Click
        Dim IDList As New List(Of String)
        Dim IDString As String
        Dim LastIndex As Integer

        IDList = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        LastIndex = IDList.Count - 1
        If LastIndex < 0 Then
            MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.")
            Exit Sub
        End If
        IDString = clsDL.ListToString(IDList, ";")
        clsDL.SaveSetting("action", "deleterecord")
        clsDL.SaveSetting("id", IDString)
        GotoPage("frmProjectStatus.aspx?action=deleterecords&id=" & IDString, True)
    End Sub

    ''' <summary>
    ''' Proceeds only when exactly one row is selected (LastIndex = 0). Zero or several rows show
    ''' the message instead.
    ''' </summary>
    Private Sub btEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btEdit.Click
        Dim IDs As New List(Of String)
        Dim LastIndex As Integer

        IDs = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        LastIndex = IDs.Count - 1
        If LastIndex <> 0 Then
            MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.")
            Exit Sub
        End If
        StrID = IDs(0).ToString
        Edit(StrID)
    End Sub

    Private Sub btDelete1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDelete1.Click
        StrID = txtBID.Text
        If Len(StrID) = 0 Then
            MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.")
            Exit Sub
        End If
        Delete(StrID)
    End Sub

    Private Sub btSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSave.Click
        Save()
    End Sub

    Private Sub btExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btExit.Click
        GotoPage("frmProjectStatus.aspx?action=exit", True)
    End Sub

    ''' <summary>
    ''' Requires exactly one selected row, so the joined string is that single ID. The record name
    ''' is passed empty.
    ''' </summary>
    Private Sub btLike_Click(sender As Object, e As EventArgs) Handles btLike.Click
        Dim IDs As New List(Of String)
        Dim LastIndex As Integer

        IDs = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        LastIndex = IDs.Count - 1
        If LastIndex <> 0 Then
            MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.")
            Exit Sub
        End If
        StrID = clsDL.ListToString(IDs, ";")
        clsLikes.Likes(StrID, ";", "Project Status", "")
    End Sub

    ''' <summary>
    ''' Uses the ID and description shown in the edit form.
    ''' </summary>
    Private Sub btLike1_Click(sender As Object, e As EventArgs) Handles btLike1.Click
        clsLikes.Likes(txtBID.Text, ";", "Project Status", txtBDescription.Text)
    End Sub

    ''' <summary>
    ''' Takes the record from the RecordID and RecordName settings saved by btComment_Click,
    ''' btComment1_Click or the grid's "comment" command, not from the form. CInt needs RecordID to
    ''' be numeric.
    ''' </summary>
    Private Sub cmdApplyComment_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdApplyComment.Click
        Dim StrID As String
        Dim StrName As String
        StrID = clsDL.ReadSetting("RecordID")
        StrName = clsDL.ReadSetting("RecordName")
        If Len(StrID) = 0 Then
            MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.")
            Exit Sub
        End If
        Call clsComments.Comments(txtAddComment.Text, "Project_Status", CInt(StrID), StrName)
        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' Requires exactly one selected row. The record name is the second field of that row's
    ''' VM-delimited string from GetRow, and the comment panel is then shown.
    ''' </summary>
    Private Sub btComment_Click(sender As Object, e As EventArgs) Handles btComment.Click
        Dim IDs As New List(Of String)
        Dim LastIndex As Integer

        IDs = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        LastIndex = IDs.Count - 1
        If LastIndex <> 0 Then
            MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.")
            Exit Sub
        End If
        StrID = clsDL.ListToString(IDs, ";")
        clsDL.SaveSetting("RecordID", StrID)
        clsDL.SaveSetting("RecordName", clsDL.MvField(clsFineUI.Grid.GetRow(grdViews, grdViews.SelectedRowIndex, clsDL.VM, True), 2, clsDL.VM))
        frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' No empty check here. An empty RecordID is rejected later by cmdApplyComment_Click.
    ''' </summary>
    Private Sub btComment1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btComment1.Click
        StrID = txtBID.Text
        clsDL.SaveSetting("RecordID", StrID)
        clsDL.SaveSetting("RecordName", txtBDescription.Text)
        frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' Requires exactly one selected row, as btEdit_Click does.
    ''' </summary>
    Private Sub btClone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btClone.Click
        Dim IDs As New List(Of String)
        Dim LastIndex As Integer

        IDs = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        LastIndex = IDs.Count - 1
        If LastIndex <> 0 Then
            MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.")
            Exit Sub
        End If
        StrID = IDs(0).ToString
        Clone(StrID)
    End Sub

    ''' <summary>
    ''' An empty ID box leaves the saved ID in place, so Clone works on that instead.
    ''' </summary>
    Private Sub btClone1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btClone1.Click
        Clone(txtBID.Text)
    End Sub

    ''' <summary>
    ''' Only the page index is set here; the grid is not re-filled in this handler.
    ''' </summary>
    Protected Sub grdViews_PageIndexChange(ByVal sender As Object, ByVal e As GridPageEventArgs) Handles grdViews.PageIndexChange
        grdViews.PageIndex = e.NewPageIndex
    End Sub

    ''' <summary>
    ''' The record ID comes from column 0 through RowID. For like and comment, ID and name are
    ''' fields 1 and 2 of the VM-delimited row string. "dislike" matches but does nothing.
    ''' </summary>
    Protected Sub grdViews_RowCommand(ByVal sender As Object, ByVal e As GridCommandEventArgs) Handles grdViews.RowCommand
        Dim commandName As String = e.CommandName
        Dim StrID As String
        Dim StrRow As String
        Dim StrRecordID As String
        Dim StrRecordName As String
        StrID = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        StrRow = clsFineUI.Grid.GetRow(grdViews, e.RowIndex, clsDL.VM, True)
        StrRecordID = ""
        StrRecordName = ""
        Select Case commandName.ToLower()
            Case "edit"
                Edit(StrID)
            Case "clone"
                Clone(StrID)
            Case "delete"
                Delete(StrID)
            Case "like"
                StrRecordID = clsDL.MvField(StrRow, 1, clsDL.VM)
                StrRecordName = clsDL.MvField(StrRow, 2, clsDL.VM)
                clsLikes.Likes(StrRecordID, ";", "Project Status", StrRecordName)
            Case "comment"
                StrRecordID = clsDL.MvField(StrRow, 1, clsDL.VM)
                StrRecordName = clsDL.MvField(StrRow, 2, clsDL.VM)
                clsDL.SaveSetting("RecordID", StrRecordID)
                clsDL.SaveSetting("RecordName", StrRecordName)
                frmComment.Hidden = False
            Case "dislike"
        End Select
    End Sub
    ''' <summary>
    ''' A double-click opens the row's record in the edit form.
    ''' </summary>
    Protected Sub grdViews_RowDoubleClick(ByVal sender As Object, ByVal e As GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        Dim StrID As String
        StrID = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        Edit(StrID)
    End Sub
    Protected Sub grdViews_RowDataBound(ByVal sender As Object, ByVal e As GridRowEventArgs) Handles grdViews.RowDataBound
    End Sub

    Protected Sub grdViews_Sort(ByVal sender As Object, ByVal e As GridSortEventArgs) Handles grdViews.Sort
    End Sub

#Region "Read|Clear|Save"

    ''' <summary>
    ''' Empties the description and puts the given ID in the ID box. With the default, the box is
    ''' left empty.
    ''' </summary>
    Private Sub Clear(Optional ByVal strID As String = "")
        txtBID.Text = strID
        txtBDescription.Text = ""
    End Sub

    ''' <summary>
    ''' Saves the ID and the "edit" action before loading. The form is cleared first, so an empty ID
    ''' leaves a blank form and reads nothing. DO_Proj and DL_Proj refer to the same object.
    ''' </summary>
    Private Sub Read(ByVal strID As String)
        clsDL.SaveSetting("id", strID)
        clsDL.SaveSetting("action", "edit")
        Clear()
        If Len(strID) = 0 Then Exit Sub

        '' Start reading
        Dim DO_Proj As clsProjectStatus
        DO_Proj = New clsProjectStatus
        DO_Proj.Read(strID)

        Dim DL_Proj As clsProjectStatus
        DL_Proj = DO_Proj
        With DL_Proj
            txtBID.Text = .ID.ToString
            txtBDescription.Text = .Description.ToString
        End With

        DL_Proj = Nothing
    End Sub

    ''' <summary>
    ''' The mode comes from the saved "action" setting. Val makes "12" into 12, "-1" into -1, and
    ''' non-numeric text into 0. The description goes through clsDL.ProperCase with "\" before
    ''' saving.
    ''' </summary>
    Private Sub Save()
        Dim DO_Proj As clsProjectStatus
        Dim DL_Proj As clsProjectStatus
        StrAction = LCase(clsDL.ReadSetting("action"))
        DO_Proj = New clsProjectStatus
        DL_Proj = DO_Proj
        With DL_Proj
            If StrAction = "edit" Then .IsNew = False
            .ID = CLng(Val(txtBID.Text))
            .Description = clsDL.ProperCase(txtBDescription.Text, "\")
            .Save()
        End With
        DL_Proj = Nothing

        ' Reloads the record by DO_Proj.ID as it stands after Save, and Edit sets the action to
        ' "edit". The grid is then refreshed.
        Call Edit(CStr(DO_Proj.ID))
        Call Report()
    End Sub

    ''' <summary>
    ''' With no file selected it only shows an alert. Otherwise it reports the HTML-encoded client
    ''' file name, reads the upload through Files.File_Data, imports it, and refreshes the grid.
    ''' </summary>
    Private Sub btUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUpload.Click
        Dim FileData As String
        Dim FileName As String = ""

        If Not (FileToUpload.HasFile) Then
            MyAlert("File Error", "The file to import has not been selected. Please select one from the list.")
            Exit Sub
        End If

        FileName = FileToUpload.PostedFile.FileName

        MyAlert("Import Project Status File", "You have selected to import a file." & vbCrLf &
                                              "Please ensure that this file meets the import requirements." & vbCrLf & vbCrLf &
                                              "File Name: " & Server.HtmlEncode(FileName))
        FileData = Files.File_Data(FileToUpload)
        clsProjectStatus.ImportFile(Files.File_Token(FileName, Files.FileTokenType.FileName_Without_Extension, "\", False), FileData) 'Sets the import name to be the same name as the file name
        Report()
    End Sub

    ''' <summary>
    ''' Saves action "clone" and stores a given ID as the saved id. The ID is then read back from
    ''' the setting, so with no argument the last saved ID is loaded.
    ''' </summary>
    Private Sub Clone(Optional ByVal StrID As String = "")
        Dim DO_Proj As clsProjectStatus
        Dim DL_Proj As clsProjectStatus

        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then clsDL.SaveSetting("id", StrID)
        StrID = clsDL.ReadSetting("id")

        DO_Proj = New clsProjectStatus
        DO_Proj.Read(StrID)
        DL_Proj = DO_Proj
        With DL_Proj
            ' The loaded record gets ID -1 before Save, the same ID that New places in the form.
            .ID = -1
            .Save()
        End With
        DL_Proj = Nothing

        ' Opens the saved copy for editing by its ID after Save, then refreshes the grid.
        Call Edit(CStr(DO_Proj.ID))
        Call Report()
    End Sub
#End Region
End Class
