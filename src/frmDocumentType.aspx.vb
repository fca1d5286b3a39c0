Imports Kimmo
Imports Kimmo.clsDL
Imports Kimmo.sa
Imports Kimmo.fs
Imports Kimmo.DI

''' <summary>
''' Page for listing, editing, cloning, deleting, importing, liking and commenting on Document Type
''' records. Query-string values "action" and "id" are copied into settings on the first request,
''' and the postback handlers later read those settings back with ReadSetting. Every delete goes
''' through a confirmation that redirects back with a token.
''' </summary>
Public Class frmDocumentType

    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These toolbar controls are declared WithEvents so that the Handles clauses below bind to
    ''' them. They are created in Page_Load, not in markup.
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
    ''' These are per-request fields and are not kept between postbacks. Anything a later request
    ''' needs is stored with SaveSetting instead.
    ''' </summary>
    Dim StrID, StrAction, StrSearchFor As String
    Dim okScript, cancelScript As String

    ''' <summary>
    ''' Builds the toolbars on every request. Then, on a first request only, saves the query values,
    ''' loads the grid and acts on the requested action.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The buttons are added before the IsPostBack exit so they exist again on a postback.
        ' Without that, their Click handlers would not run.
        cmdApplyComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdApplyComment", "Add Comment", FineUI.Icon.Accept, "", "Add a comment", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        cmdCancelComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdCancelComment", "Cancel", FineUI.Icon.Cancel, "", "Cancel the comment", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)

        btNew = clsFineUI.ToolBar.AddButton(tblLeft, "buttNew", "New", FineUI.Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btEdit = clsFineUI.ToolBar.AddButton(tblLeft, "buttEdit", "Edit", FineUI.Icon.None, "~/images/edit16.gif", "Edit record", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btClone = clsFineUI.ToolBar.AddButton(tblLeft, "buttClone", "Clone", FineUI.Icon.None, "~/images/taborder16.gif", "Clone record", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btDelete = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttDelete", "Delete", FineUI.Icon.None, "~/images/deletex16.gif", "Delete record", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btReport = clsFineUI.ToolBar.AddButton(tblLeft, "buttReport", "Report", FineUI.Icon.None, "~/images/report16.gif", "View all records", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btPrint = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttPrint", "Print", FineUI.Icon.None, "~/images/print.gif", "Print All Records", "frmReports.aspx?report=documenttype", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        clsFineUI.ToolBar.AddFill(tblLeft)
        btSearch = clsFineUI.ToolBar.AddTriggerBox(tblLeft, "btSearch", "Search", "", FineUI.TriggerIcon.Search, "Search for records", 180)

        btNew1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttNew1", "New", FineUI.Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btSave = clsFineUI.ToolBar.AddButton(tblCenter, "buttSave", "Save", FineUI.Icon.None, "~/images/save16.gif", "Save record", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btClone1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttClone1", "Clone", FineUI.Icon.None, "~/images/taborder16.gif", "Clone record", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btDelete1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttDelete1", "Delete", FineUI.Icon.None, "~/images/deletex16.gif", "Delete record", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btLike1 = clsFineUI.ToolBar.AddButton(tblCenter, "btLike1", "", FineUI.Icon.None, "~/images/like.gif", "I like", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btComment1 = clsFineUI.ToolBar.AddButton(tblCenter, "btComment1", "", FineUI.Icon.None, "~/images/commentt16.gif", "Add a comment", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)

        clsFineUI.ToolBar.AddFill(tblBottom)
        clsFineUI.ToolBar.AddSeparator(tblBottom)
        clsFineUI.ToolBar.AddText(tblBottom, "txtImport", "Import")
        FileToUpload = clsFineUI.ToolBar.AddFileUpload(tblBottom, "FileToUpload", "Import Document Type file", 200)
        btUpload = clsFineUI.ToolBar.AddButton(tblBottom, "btUpload", "Upload", FineUI.Icon.PageExcel, "", "Upload file", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)


        ' Save posts only after the fields in SimpleForm1 pass their client-side validation.
        btSave.ValidateForms = New String() {"SimpleForm1"}

        ' The action is lowercased so it matches the lowercase Case labels below.
        StrAction = LCase(WebSite.GetQueryValue("action"))
        ' When DeleteUnconfirmed returns True, the action is blanked so no Case branch runs. The
        ' confirmed actions dc, dsc and df are sent with a token from DeleteToken.
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")

        regLeft.Title = "Document Type"

        ' Postbacks stop here, and the Handles methods below do the work instead.
        If IsPostBack Then
            Exit Sub
        End If

        frmComment.Hidden = True

        ' Only non-empty values are stored, so earlier settings survive a request that lacks them.
        ' For example, the OK link "?action=dc&token=…" carries no id, so DeleteRecords uses the
        ' ID saved by the earlier "delete" request.
        If Len(StrID) > 0 Then SaveSetting("ID", StrID)
        If Len(StrAction) > 0 Then SaveSetting("Action", StrAction)

        ' The full grid is loaded on every first request, whatever the action, and the Select
        ' below only adjusts the form or filters the grid.
        Report()

        Select Case LCase(StrAction)
            Case "new"
                regCenter.Title = "Add New Document Type"
                ' -1 in the ID box marks a record that does not exist yet. Save reads it back
                ' through Val as -1.
                txtBID.Text = "-1"
            Case "edit"
                regCenter.Title = "Edit Document Type"
                Read(StrID)
            Case "report"
                regCenter.Title = "Document Type"
            ' dc, dsc and df are the confirmed forms of delete, deleterecords and deletefile. Each
            ' one rewrites the saved Action to the name that DeleteRecords dispatches on.
            Case "dc"
                SaveSetting("Action", "delete")
                DeleteRecords()
            Case "dsc"
                SaveSetting("Action", "deleterecords")
                DeleteRecords()
            Case "deletefile"
                ' Here the id is a file name, shown in the message. OK redirects to action=df, and
                ' DeleteRecords then passes the saved ID to DeleteForFile.
                okScript = "window.location.href='frmDocumentType.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmDocumentType.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & StrID & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "df"
                SaveSetting("Action", "deletefile")
                DeleteRecords()
            Case "deleterecords"
                okScript = "window.location.href='frmDocumentType.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmDocumentType.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "delete"
                okScript = "window.location.href='frmDocumentType.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmDocumentType.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "exit"
                Exit Sub
            ' Reached through the redirect in btSearch_TriggerClick. It reloads the grid, filtered
            ' on the Description column by the searchfor value.
            Case "search"
                StrSearchFor = WebSite.GetQueryValue("searchfor")
                clsDocumentType.ShowGrid(grdViews, "Description", StrSearchFor)
            ' No ID is passed here, so Clone falls back to the id saved from the query string
            ' above.
            Case "clone"
                Clone()

        End Select
    End Sub

    ''' <summary>
    ''' Saves action "create" rather than "edit", so Save does not set IsNew to False. Clear(-1)
    ''' puts "-1" in the ID box.
    ''' </summary>
    Private Sub btNew_Click(sender As Object, e As EventArgs) Handles btNew.Click
        SaveSetting("action", "create")
        SaveSetting("id", "-1")
        Clear(-1)
    End Sub

    ''' <summary>
    ''' Does the same as btNew_Click, but for the New button on the form toolbar.
    ''' </summary>
    Private Sub btNew1_Click(sender As Object, e As EventArgs) Handles btNew1.Click
        SaveSetting("action", "create")
        SaveSetting("id", "-1")
        Clear(-1)
    End Sub

    Private Sub btReport_Click(sender As Object, e As EventArgs) Handles btReport.Click
        Report()
    End Sub

    ''' <summary>
    ''' Saves the id and action before asking for confirmation. The OK link goes to action=dc
    ''' without an id, so the ID saved here is the one that gets deleted.
    ''' </summary>
    Public Sub Delete(ByVal StrID As String)
        SaveSetting("action", "delete")
        SaveSetting("id", StrID)

        okScript = "window.location.href='frmDocumentType.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmDocumentType.aspx?action=report';"
        cancelScript = ""
        clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
    End Sub

    ''' <summary>
    ''' Hides the comment panel and shows the whole grid with no filter.
    ''' </summary>
    Public Sub Report()
        regLeft.Title = "Document Type"
        regLeft.Title = "Document Type"
        frmComment.Hidden = True
        clsDocumentType.ShowGrid(grdViews, "", "")
    End Sub

    ''' <summary>
    ''' Sets the form title and loads the record. Read also saves id and action "edit" for a later
    ''' Save.
    ''' </summary>
    Private Sub Edit(StrID As String)
        regCenter.Title = "Edit Document Type"
        Read(StrID)
    End Sub

    ''' <summary>
    ''' Works only from the saved Action and ID, never from the query string. This lets the
    ''' confirmed redirects dc, dsc and df reuse what the unconfirmed request stored.
    ''' </summary>
    Public Sub DeleteRecords()
        Dim I As Integer
        Dim ID As String
        Dim J As Integer
        Dim A() As String
        Dim StrAction, StrID As String

        StrAction = ReadSetting("Action")
        StrID = ReadSetting("ID")

        ' Starts A empty, and StrParse then fills it from the ";"-separated ID list.
        ReDim A(-1)
        Select Case StrAction
            Case "delete"
                clsDocumentType.DeleteByID(StrID)
            Case "deleterecords"
                ' The loop reads entries 1 through J, where J is the count returned by StrParse.
                ' Each ID from the list saved by btDelete_Click is deleted in turn.
                J = StrParse(A, StrID, ";", -1)
                For I = 1 To J
                    ID = A(I)
                    clsDocumentType.DeleteByID(ID)
                Next
            Case "deletefile"
                clsDocumentType.DeleteForFile(StrID)
        End Select
        ' The grid is reloaded so deleted rows disappear.
        Report()
    End Sub

    ''' <summary>
    ''' A search is run by redirecting to action=search rather than filtering here. The filter then
    ''' comes from the query string on a first request.
    ''' </summary>
    Private Sub btSearch_TriggerClick(sender As Object, e As EventArgs) Handles btSearch.TriggerClick
        Dim StrSearchFor As String

        ' Blank or space-only input is caught here and never reaches the grid filter.
        StrSearchFor = Trim(btSearch.Text)
        If Len(StrSearchFor) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!", FineUI.MessageBoxIcon.Information, "")
            Exit Sub
        End If

        ' UrlEncode keeps spaces or "&" in the search text from breaking the query string.
        clsFineUI.GotoPage("frmDocumentType.aspx?action=search&searchfor=" & Server.UrlEncode(StrSearchFor), True)
    End Sub

    Private Sub cmdCancelComment_Click(sender As Object, e As EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' Collects every selected row ID and sends them, joined with ";", as the id of a deleterecords
    ''' request. That request shows the confirmation.
    ''' </summary>
    Private Sub btDelete_Click(sender As Object, e As EventArgs) Handles btDelete.Click
        Dim RowCount As Integer
        Dim A As New List(Of String)

        A = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        ' RowCount is one less than the number of selected rows, so -1 means no row is selected.
        RowCount = A.Count - 1

        If RowCount < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.", FineUI.MessageBoxIcon.Information, "")
            Exit Sub
        End If

        Dim List As String = clsDL.ListToString(A, ";")
        clsDL.SaveSetting("action", "deleterecord")
        clsDL.SaveSetting("id", List)

        ' Page_Load stores this id list as the ID setting. The confirmed dsc request then splits
        ' it in DeleteRecords.
        clsFineUI.GotoPage("frmDocumentType.aspx?action=deleterecords&id=" & List, True)

    End Sub

    ''' <summary>
    ''' Opens the selected grid row in the form.
    ''' </summary>
    Private Sub btEdit_Click(sender As Object, e As EventArgs) Handles btEdit.Click
        Dim RowCount As Integer
        Dim A As New List(Of String)

        A = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        RowCount = A.Count - 1

        ' RowCount must be exactly 0, so only a single selected row passes. Zero or several
        ' selected rows both show the message.
        If RowCount <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.", FineUI.MessageBoxIcon.Information, "")
            Exit Sub
        End If

        StrID = A(0).ToString
        Edit(StrID)
    End Sub

    ''' <summary>
    ''' Deletes the record currently loaded in the form. An empty ID box means nothing is loaded.
    ''' </summary>
    Private Sub btDelete1_Click(sender As Object, e As EventArgs) Handles btDelete1.Click

        StrID = txtBID.Text

        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.", FineUI.MessageBoxIcon.Information, "")
            Exit Sub
        End If

        Delete(StrID)
    End Sub

    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        Save()
    End Sub

    ''' <summary>
    ''' The exit request is a first request, so it loads the grid and then stops at its Case.
    ''' </summary>
    Private Sub btExit_Click(sender As Object, e As EventArgs) Handles btExit.Click
        clsFineUI.GotoPage("frmDocumentType.aspx?action=exit", True)
    End Sub

    ''' <summary>
    ''' Likes all selected rows at once. The IDs are joined with ";", and the same separator is
    ''' passed to Likes, with an empty record name.
    ''' </summary>
    Private Sub btLike_Click(sender As Object, e As EventArgs) Handles btLike.Click
        Dim RowCount As Integer
        Dim A As New List(Of String)

        A = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        RowCount = A.Count - 1

        ' Here RowCount < 0 means no row is selected; any number of selected rows is accepted.
        If RowCount < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", FineUI.MessageBoxIcon.Information, "")
            Exit Sub
        End If

        StrID = clsDL.ListToString(A, ";")
        clsLikes.Likes(StrID, ";", "Document Type", "", 0, "")
    End Sub

    ''' <summary>
    ''' Likes the record in the form, using its description as the record name.
    ''' </summary>
    Private Sub btLike1_Click(sender As Object, e As EventArgs) Handles btLike1.Click
        clsLikes.Likes(txtBID.Text, ";", "Document Type", txtBDescription.Text, 0, "")
    End Sub

    Private WithEvents btUpload As FineUI.Button
    Private WithEvents FileToUpload As FineUI.FileUpload
    ''' <summary>
    ''' Imports an uploaded file, then reloads the grid.
    ''' </summary>
    Private Sub btUpload_Click(sender As Object, e As EventArgs) Handles btUpload.Click
        Dim B As String
        Dim S As String = ""

        If Not FileToUpload.HasFile Then
            clsFineUI.MyAlert("File Error", "The file to import has not been selected. Please select one from the list.", "")
            Exit Sub
        End If

        S = FileToUpload.PostedFile.FileName
        ' The alert does not gate the import. The code goes on to read and import the file in this
        ' same request.
        clsFineUI.MyAlert("Import Document Type File", "You have selected to import a file." & vbNewLine & "Please ensure that this file meets the import requirements." & vbNewLine & vbNewLine & "File Name: " & S, "")

        ' The posted path is reduced to its file name with extension, taking the part after the
        ' last backslash. That name and the file data are then handed to ImportFile.
        B = Files.File_Data(FileToUpload)
        clsDocumentType.ImportFile(Files.File_Token(S, Files.FileTokenType.FilenameWithExt, "\", False), B)
        Report()
    End Sub

    Private WithEvents btLike As FineUI.Button
    Private WithEvents btDislike As FineUI.Button
    Private WithEvents btLike1 As FineUI.Button
    Private WithEvents btComment As FineUI.Button
    Private WithEvents btDislike1 As FineUI.Button
    Private WithEvents btComment1 As FineUI.Button
    Private WithEvents cmdApplyComment As FineUI.Button
    Private WithEvents cmdCancelComment As FineUI.Button
    ''' <summary>
    ''' Saves the typed comment against the RecordID and RecordName saved by btComment, btComment1
    ''' or the grid's "comment" row command.
    ''' </summary>
    Private Sub cmdApplyComment_Click(sender As Object, e As EventArgs) Handles cmdApplyComment.Click
        Dim RecordID As String = ReadSetting("RecordID")
        Dim RecordName As String = ReadSetting("RecordName")

        ' An empty saved RecordID means none of those openers ran, so no comment is saved.
        If Len(RecordID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.", FineUI.MessageBoxIcon.Information, "")
            Exit Sub
        End If
        clsComments.Comments(txtAddComment.Text, "Document_Type", RecordID, RecordName, 0, "")
        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' Opens the comment panel for exactly one selected row. That row's ID and its second field are
    ''' saved for cmdApplyComment to read.
    ''' </summary>
    Private Sub btComment_Click(sender As Object, e As EventArgs) Handles btComment.Click
        Dim RowCount As Integer
        Dim A As New List(Of String)

        A = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        RowCount = A.Count - 1

        ' Requires exactly one selected row, as in btEdit_Click.
        If RowCount <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", FineUI.MessageBoxIcon.Information, "")
            Exit Sub
        End If

        StrID = clsDL.ListToString(A, ";")
        SaveSetting("RecordID", StrID)
        SaveSetting("RecordName", clsDL.MvField(clsFineUI.Grid.GetRow(grdViews, grdViews.SelectedRowIndex, clsDL.VM, True), 2, clsDL.VM))
        frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' Opens the comment panel for the record in the form.
    ''' </summary>
    Private Sub btComment1_Click(sender As Object, e As EventArgs) Handles btComment1.Click
        StrID = txtBID.Text
        clsDL.SaveSetting("RecordID", StrID)
        clsDL.SaveSetting("RecordName", txtBDescription.Text)
        frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' Clones the one selected grid row, following the same single-row rule as btEdit_Click.
    ''' </summary>
    Private Sub btClone_Click(sender As Object, e As EventArgs) Handles btClone.Click
        Dim RowCount As Integer
        Dim A As New List(Of String)

        A = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        RowCount = A.Count - 1

        If RowCount <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.", FineUI.MessageBoxIcon.Information, "")
            Exit Sub
        End If

        StrID = A(0).ToString
        Clone(StrID)
    End Sub

    ''' <summary>
    ''' If the ID box is empty, Clone falls back to the saved id.
    ''' </summary>
    Private Sub btClone1_Click(sender As Object, e As EventArgs) Handles btClone1.Click
        Clone(txtBID.Text)
    End Sub

    ''' <summary>
    ''' Only the page index is set here, and the grid is not reloaded in this handler.
    ''' </summary>
    Protected Sub grdViews_PageIndexChange(ByVal sender As Object, ByVal e As FineUI.GridPageEventArgs) Handles grdViews.PageIndexChange
        grdViews.PageIndex = e.NewPageIndex
    End Sub

    ''' <summary>
    ''' Dispatches the command buttons in grid rows. The RecordID from the row ID column is used for
    ''' edit, clone and delete.
    ''' </summary>
    Protected Sub grdViews_RowCommand(sender As Object, e As FineUI.GridCommandEventArgs) Handles grdViews.RowCommand
        Dim RecordID, Status, RecordName, S As String

        Dim CommandName As String = e.CommandName
        RecordID = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        ' S holds the row's values. For like and comment, the ID and name are taken from fields 1
        ' and 2 of S instead.
        S = clsFineUI.Grid.GetRow(grdViews, e.RowIndex, VM, True)
        RecordName = ""
        Status = ""

        Select Case CommandName.ToLower()
            Case "edit"
                Edit(RecordID)
            Case "clone"
                Clone(RecordID)
            Case "delete"
                Delete(RecordID)
            Case "like"
                RecordID = MvField(S, 1, VM)
                RecordName = MvField(S, 2, VM)
                clsLikes.Likes(RecordID, ";", "Document Type", RecordName, 0, "")
            Case "comment"
                RecordID = MvField(S, 1, VM)
                RecordName = MvField(S, 2, VM)
                SaveSetting("RecordID", RecordID)
                SaveSetting("RecordName", RecordName)
                frmComment.Hidden = False
            ' "dislike" is matched but does nothing.
            Case "dislike"
        End Select
    End Sub

    ''' <summary>
    ''' A double-click opens the row in the form, the same as the Edit button.
    ''' </summary>
    Protected Sub grdViews_RowDoubleClick(sender As Object, e As FineUI.GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        Dim GID As String
        GID = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        Edit(GID)
    End Sub

    Protected Sub grdViews_RowDataBound(sender As Object, e As FineUI.GridRowEventArgs) Handles grdViews.RowDataBound

    End Sub

    Protected Sub grdViews_Sort(sender As Object, e As FineUI.GridSortEventArgs) Handles grdViews.Sort

    End Sub

    ''' <summary>
    ''' Resets the form. With no argument the ID box becomes empty, and btNew passes -1 so it
    ''' becomes "-1".
    ''' </summary>
    Private Sub Clear(Optional strID As String = "")

        txtBID.Text = strID
        txtBDescription.Text = ""

    End Sub

    ''' <summary>
    ''' Saves the id and action "edit" first, so a later Save updates this record. The form is
    ''' cleared before loading, so an empty id leaves a blank form.
    ''' </summary>
    Private Sub Read(strID As String)
        Dim M As clsDocumentType

        SaveSetting("id", strID)
        SaveSetting("action", "edit")

        Clear("")
        If Len(strID) = 0 Then Exit Sub

        M = New clsDocumentType
        M.Read(strID)
        With M
            txtBID.Text = .ID.ToString
            txtBDescription.Text = .Description.ToString
        End With
    End Sub

    ''' <summary>
    ''' The saved action decides whether the record is updated. Only "edit" sets IsNew to False, and
    ''' "create" or "clone" leave IsNew at the clsDocumentType default.
    ''' </summary>
    Private Sub Save()
        StrAction = LCase(ReadSetting("action"))

        Dim M As New clsDocumentType

        With M
            If StrAction = "edit" Then .IsNew = False
            ' Val turns the ID text into a number, so "-1" from New gives -1 and text that is not
            ' numeric gives 0.
            .ID = Val(txtBID.Text)
            .Description = ProperCase(txtBDescription.Text, "\")
            .Save()
        End With

        ' Reloads the saved record through Edit, which also saves action "edit". A second Save on
        ' the same form therefore updates it.
        Edit(M.ID)
        Report()
    End Sub

    ''' <summary>
    ''' Reads the source record, sets its ID to -1 and saves it as a copy. It then opens the copy in
    ''' the form and refreshes the grid.
    ''' </summary>
    Private Sub Clone(Optional ByVal StrID As String = "")
        SaveSetting("action", "clone")
        ' An empty argument keeps the previously saved id. The record is always read from the
        ' setting, not from the parameter.
        If Len(StrID) > 0 Then SaveSetting("id", StrID)

        StrID = ReadSetting("id")

        Dim OLD As New clsDocumentType
        OLD.Read(StrID)
        OLD.ID = -1
        OLD.Save()

        Edit(OLD.ID)
        Report()
    End Sub

End Class
