Imports System.Web.UI
Imports FineUI
Imports Kimmo

Partial Public Class frmDocumentStatus
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' StrAction holds the lowercased "action" query value, or "" after clsDL.DeleteUnconfirmed
    ''' returns True. StrID starts as the "id" query value, and click handlers overwrite it on
    ''' postbacks. StrSearchFor is set only by the "search" action.
    ''' </summary>
    Private StrID, StrAction, StrSearchFor As String
    Private WithEvents btNew As FineUI.Button
    Private WithEvents btNew1 As FineUI.Button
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
    Private WithEvents FileToUpload As FineUI.FileUpload
    Private WithEvents btUpload As FineUI.Button
    ''' <summary>
    ''' JavaScript passed to clsFineUI.MyConfirmation. okScript reloads this page with a confirming
    ''' action ("dc", "dsc" or "df") plus a token from clsDL.DeleteToken().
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
    ''' All toolbar controls are created on every request, including postbacks, before the
    ''' IsPostBack exit. Dynamically added controls must exist again on each postback for their
    ''' WithEvents Click handlers to fire.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        cmdApplyComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdApplyComment", "Add Comment", FineUI.Icon.Accept, , "Add a comment")
        cmdCancelComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdCancelComment", "Cancel", 283, , "Cancel the comment")

        btNew = clsFineUI.ToolBar.AddButton(tblLeft, "buttNew", "New", , "~/images/newsomething16.gif", "Add a new record")
        btEdit = clsFineUI.ToolBar.AddButton(tblLeft, "buttEdit", "Edit", , "~/images/edit16.gif", "Edit record")
        btClone = clsFineUI.ToolBar.AddButton(tblLeft, "buttClone", "Clone", , "~/images/taborder16.gif", "Clone record")
        btDelete = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttDelete", "Delete", , "~/images/deletex16.gif", "Delete record")
        btReport = clsFineUI.ToolBar.AddButton(tblLeft, "buttReport", "Report", , "~/images/report16.gif", "View all records")
        btPrint = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttPrint", "Print", , "~/images/print.gif", "Print All Records", "frmReports.aspx?report=documentstatus")
        clsFineUI.ToolBar.AddFill(tblLeft)
        btSearch = clsFineUI.ToolBar.AddTriggerBox(tblLeft, "btSearch", "Search", , 1, "Search for records")

        btNew1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttNew1", "New", , "~/images/newsomething16.gif", "Add a new record")
        btSave = clsFineUI.ToolBar.AddButton(tblCenter, "buttSave", "Save", , "~/images/save16.gif", "Save record")
        btClone1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttClone1", "Clone", , "~/images/taborder16.gif", "Clone record")
        btDelete1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttDelete1", "Delete", , "~/images/deletex16.gif", "Delete record")
        btLike1 = clsFineUI.ToolBar.AddButton(tblCenter, "btLike1", , , "~/images/like.gif", "I like")
        btComment1 = clsFineUI.ToolBar.AddButton(tblCenter, "btComment1", , , "~/images/commentt16.gif", "Add a comment")

        clsFineUI.ToolBar.AddFill(tblBottom)
        clsFineUI.ToolBar.AddSeparator(tblBottom)
        clsFineUI.ToolBar.AddText(tblBottom, "txtImport", "Import")
        FileToUpload = clsFineUI.ToolBar.AddFileUpload(tblBottom, "FileToUpload", "Import Document Status file")
        btUpload = clsFineUI.ToolBar.AddButton(tblBottom, "btUpload", "Upload", 884, , "Upload file")

        ' FineUI validates SimpleForm1 on the client before the Save postback is sent.
        btSave.ValidateForms = New String() {"SimpleForm1"}

        StrAction = LCase(WebSite.GetQueryValue("action"))
        ' When clsDL.DeleteUnconfirmed returns True for this action, the action is dropped.
        ' Nothing in the Select below then runs and only the grid is shown.
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")
        regLeft.Title = "Document Status"

        ' Everything below runs only on the first GET of the page. Postbacks are handled by the
        ' event handlers further down.
        If IsPostBack Then Exit Sub

        frmComment.Hidden = True

        ' The id and action are stored as settings so later requests can read them back. The
        ' confirming "dc"/"dsc"/"df" URLs carry no id, so the stored ID is what DeleteRecords
        ' uses.
        If Len(StrID) > 0 Then
            clsDL.SaveSetting("ID", StrID)
        End If

        If Len(StrAction) > 0 Then
            clsDL.SaveSetting("Action", StrAction)
        End If

        ' The grid is loaded before dispatching, so every action, including an unmatched or
        ' dropped one, still shows the full list.
        Report()

        ' Deletes take two requests. For example, action=delete&id=5 saves ID=5 and shows a
        ' confirmation. Its OK button loads action=dc&token=..., which stores Action="delete" and
        ' calls DeleteRecords to delete record 5. "deleterecords" pairs with "dsc", and
        ' "deletefile" pairs with "df".
        Select Case LCase(StrAction)
            Case "new"
                regCenter.Title = "Add New Document Status"
                ' "-1" in the ID box marks a record not yet stored. Save passes it through Val as
                ' -1.
                txtBID.Text = "-1"
            Case "edit"
                regCenter.Title = "Edit Document Status"
                Read(StrID)
            Case "report"
                regCenter.Title = "Document Status"
            Case "dc"
                clsDL.SaveSetting("Action", "delete")
                DeleteRecords()
            Case "dsc"
                clsDL.SaveSetting("Action", "deleterecords")
                DeleteRecords()
            Case "deletefile"
                ' StrID is HTML-encoded in the message below because it comes straight from the
                ' query string.
                okScript = "window.location.href='frmDocumentStatus.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmDocumentStatus.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & Server.HtmlEncode(StrID) &
                    "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "df"
                clsDL.SaveSetting("Action", "deletefile")
                DeleteRecords()
            Case "deleterecords"
                okScript = "window.location.href='frmDocumentStatus.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmDocumentStatus.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "delete"
                okScript = "window.location.href='frmDocumentStatus.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmDocumentStatus.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "exit"
                Exit Select
            Case "search"
                StrSearchFor = WebSite.GetQueryValue("searchfor")
                ' Filters the grid on the Description column, which replaces the unfiltered grid
                ' loaded by Report above.
                clsDocumentStatus.ShowGrid(grdViews, "Description", StrSearchFor)
            Case "clone"
                Clone()
        End Select
    End Sub

    ''' <summary>
    ''' Stores action "create", so Save does not set IsNew to False and the record keeps the
    ''' clsDocumentStatus default. The form is cleared with ID "-1".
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
    ''' The postback version of the "delete" query action. It records the action and id, then asks
    ''' for confirmation, whose OK leads to the "dc" branch of Page_Load.
    ''' </summary>
    Sub Delete(ByVal StrID As String)
        clsDL.SaveSetting("action", "delete")
        clsDL.SaveSetting("id", StrID)

        okScript = "window.location.href='frmDocumentStatus.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmDocumentStatus.aspx?action=report';"
        cancelScript = ""
        clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
    End Sub

    ''' <summary>
    ''' Hides the comment panel and reloads the grid with no filter column and no search text.
    ''' </summary>
    Public Sub Report()
        regLeft.Title = "Document Status"
        regLeft.Title = "Document Status"
        frmComment.Hidden = True
        clsDocumentStatus.ShowGrid(Me.grdViews, "", "")
    End Sub

    Private Sub Edit(StrID As String)
        regCenter.Title = "Edit Document Status"
        Read(StrID)
    End Sub

    ''' <summary>
    ''' Performs the delete chosen in Page_Load, driven by the stored Action and ID settings rather
    ''' than parameters.
    ''' </summary>
    Sub DeleteRecords()
        Dim strDeleteAction, StrID As String
        Dim intCnt, intRecords As Integer
        Dim aryIDs(-1) As String

        strDeleteAction = clsDL.ReadSetting("Action")
        StrID = clsDL.ReadSetting("ID")

        Select Case strDeleteAction
            Case "delete"
                clsDocumentStatus.DeleteByID(StrID)
            Case "deleterecords"
                ' clsDL.StrParse splits the ";"-joined IDs into aryIDs and returns the count, and
                ' the loop reads indexes 1 to that count. For example, "3;7" gives 2, with
                ' aryIDs(1)="3" and aryIDs(2)="7".
                intRecords = clsDL.StrParse(aryIDs, StrID, ";")
                For intCnt = 1 To intRecords
                    StrID = aryIDs(intCnt)
                    clsDocumentStatus.DeleteByID(StrID)
                Next
            Case "deletefile"
                ' For "deletefile" the stored ID holds the file key passed in the query rather
                ' than a record ID.
                clsDocumentStatus.DeleteForFile(StrID)
        End Select

        Report()
    End Sub

    ''' <summary>
    ''' Searching redirects to action=search, so the filtered grid is built in Page_Load. The text
    ''' is trimmed, and blank input is rejected before navigation.
    ''' </summary>
    Private Sub btSearch_TriggerClick(sender As Object, e As EventArgs) Handles btSearch.TriggerClick
        Dim strSearchText As String

        strSearchText = Trim(btSearch.Text)

        If Len(strSearchText) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!")
            Exit Sub
        End If

        clsFineUI.GotoPage("frmDocumentStatus.aspx?action=search&searchfor=" & Server.UrlEncode(strSearchText))
    End Sub

    Private Sub cmdCancelComment_Click(sender As Object, e As EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' Joins all selected row IDs with ";" and sends them in the URL. Page_Load then saves them as
    ''' the ID setting and shows the multi-record confirmation.
    ''' </summary>
    Private Sub btDelete_Click(sender As Object, e As EventArgs) Handles btDelete.Click
        Dim StrIDs As String
        Dim IntCnt As Integer
        Dim StrList As New List(Of String)

        StrList = clsFineUI.Grid.SelectedRowID(grdViews, ";")

        ' IntCnt is the selection count minus one, so -1 means no rows are selected.
        IntCnt = StrList.Count - 1
        If IntCnt < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.")
            Exit Sub
        Else
            StrIDs = clsDL.ListToString(StrList, ";")
            clsDL.SaveSetting("action", "deleterecord")
            clsDL.SaveSetting("id", StrIDs)
            clsFineUI.GotoPage("frmDocumentStatus.aspx?action=deleterecords&id=" & StrIDs)
        End If
    End Sub

    Private Sub btEdit_Click(sender As Object, e As EventArgs) Handles btEdit.Click
        Dim IntCnt As Integer
        Dim StrList As New List(Of String)

        StrList = clsFineUI.Grid.SelectedRowID(grdViews, ";")

        IntCnt = StrList.Count - 1
        ' Requires exactly one selected row. With two selected, IntCnt is 1 and the message is
        ' shown, as it is with none selected.
        If Not IntCnt = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.")
        Else
            StrID = StrList(0).ToString()
            Edit(StrID)
        End If
    End Sub

    Private Sub btDelete1_Click(sender As Object, e As EventArgs) Handles btDelete1.Click
        ' The form's ID box identifies the record. An empty box means no record has been loaded.
        StrID = txtBID.Text
        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.")
        Else
            Delete(StrID)
        End If
    End Sub

    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        Save()
    End Sub

    Private Sub btExit_Click(sender As Object, e As EventArgs) Handles btExit.Click
        clsFineUI.GotoPage("frmDocumentStatus.aspx?action=exit")
    End Sub

    ''' <summary>
    ''' Unlike edit, clone and comment, likes accept any number of selected rows. They are passed to
    ''' clsLikes.Likes as one ";"-joined string along with that separator.
    ''' </summary>
    Private Sub btLike_Click(sender As Object, e As EventArgs) Handles btLike.Click
        Dim IntCnt As Integer
        Dim StrList As New List(Of String)

        StrList = clsFineUI.Grid.SelectedRowID(grdViews, ";")

        IntCnt = StrList.Count - 1
        If IntCnt < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.")
            Exit Sub
        End If

        StrID = clsDL.ListToString(StrList, ";")
        clsLikes.Likes(StrID, ";", "Document Status")
    End Sub

    Private Sub btLike1_Click(sender As Object, e As EventArgs) Handles btLike1.Click
        ' Uses the record open in the form. The description is passed as the record name, which
        ' the grid version of this button does not pass.
        clsLikes.Likes(txtBID.Text, ";", "Document Status", txtBDescription.Text)
    End Sub

    Private Sub cmdApplyComment_Click(sender As Object, e As EventArgs) Handles cmdApplyComment.Click
        Dim strRecordID As String
        Dim strName As String

        ' RecordID and RecordName are stored by btComment, btComment1 or the grid "comment"
        ' command when the panel is opened. CInt needs RecordID to be numeric text.
        strRecordID = clsDL.ReadSetting("RecordID")
        If Len(strRecordID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.")
            Exit Sub
        End If
        strName = clsDL.ReadSetting("RecordName")
        clsComments.Comments(txtAddComment.Text, "Document_Status", CInt(strRecordID), strName)
        frmComment.Hidden = True
    End Sub

    Private Sub btComment_Click(sender As Object, e As EventArgs) Handles btComment.Click
        Dim IntCnt As Integer
        Dim StrList As New List(Of String)

        StrList = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        IntCnt = StrList.Count - 1
        ' Commenting needs exactly one selected row, because the name is taken from
        ' grdViews.SelectedRowIndex.
        If Not IntCnt = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.")
            Exit Sub
        End If

        StrID = clsDL.ListToString(StrList, ";")
        clsDL.SaveSetting("RecordID", StrID)
        ' The record name is the second field of the selected row's values, joined with clsDL.VM.
        clsDL.SaveSetting("RecordName", clsDL.MvField(clsFineUI.Grid.GetRow(grdViews, grdViews.SelectedRowIndex, clsDL.VM, True), 2, clsDL.VM))
        frmComment.Hidden = False
    End Sub

    Private Sub btComment1_Click(sender As Object, e As EventArgs) Handles btComment1.Click
        ' Takes the ID and description from the form fields rather than the grid. The ID is "-1"
        ' for a record not yet saved.
        StrID = txtBID.Text
        clsDL.SaveSetting("RecordID", StrID)
        clsDL.SaveSetting("RecordName", txtBDescription.Text)
        frmComment.Hidden = False
    End Sub

    Private Sub btClone_Click(sender As Object, e As EventArgs) Handles btClone.Click
        Dim IntCnt As Integer
        Dim StrList As New List(Of String)

        ' As with Edit, exactly one row must be selected before cloning.
        StrList = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        IntCnt = StrList.Count - 1
        If Not IntCnt = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.")
            Exit Sub
        End If

        StrID = StrList(0).ToString()
        Clone(StrID)
    End Sub

    Private Sub btClone1_Click(sender As Object, e As EventArgs) Handles btClone1.Click
        Clone(txtBID.Text)
    End Sub

    Protected Sub grdViews_PageIndexChange(ByVal sender As Object, ByVal e As FineUI.GridPageEventArgs) Handles grdViews.PageIndexChange
        ' Only the page index is updated here, and no data is rebound in this handler.
        grdViews.PageIndex = e.NewPageIndex
    End Sub

    Protected Sub grdViews_RowCommand(ByVal sender As Object, ByVal e As GridCommandEventArgs) Handles grdViews.RowCommand
        Dim strCommand, strRecordID, strLikeID, strRecordName, strRow As String

        strCommand = e.CommandName
        ' The row ID is used for edit, clone and delete. Like and comment instead take fields 1
        ' and 2 of the row's values as the record ID and name.
        strRecordID = clsFineUI.Grid.RowID(grdViews, e.RowIndex)
        strRow = clsFineUI.Grid.GetRow(grdViews, e.RowIndex, clsDL.VM, True)
        strLikeID = ""
        strRecordName = ""

        Select Case strCommand.ToLower
            Case "edit"
                Edit(strRecordID)
            Case "clone"
                Clone(strRecordID)
            Case "delete"
                Delete(strRecordID)
            Case "like"
                strLikeID = clsDL.MvField(strRow, 1, clsDL.VM)
                strRecordName = clsDL.MvField(strRow, 2, clsDL.VM)
                clsLikes.Likes(strLikeID, ";", "Document Status", strRecordName)
            Case "comment"
                strLikeID = clsDL.MvField(strRow, 1, clsDL.VM)
                strRecordName = clsDL.MvField(strRow, 2, clsDL.VM)
                clsDL.SaveSetting("RecordID", strLikeID)
                clsDL.SaveSetting("RecordName", strRecordName)
                frmComment.Hidden = False
            ' "dislike" is matched but does nothing.
            Case "dislike"
        End Select
    End Sub

    Protected Sub grdViews_RowDoubleClick(ByVal sender As Object, e As GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        Dim StrID As String

        StrID = clsFineUI.Grid.RowID(grdViews, e.RowIndex)
        Edit(StrID)
    End Sub

    Protected Sub grdViews_RowDataBound(ByVal sender As Object, ByVal e As GridRowEventArgs) Handles grdViews.RowDataBound
    End Sub

    Protected Sub grdViews_Sort(ByVal sender As Object, ByVal e As FineUI.GridSortEventArgs) Handles grdViews.Sort
    End Sub

    ''' <summary>
    ''' With no argument the ID box becomes empty, which is how Read clears it. btNew passes -1,
    ''' which shows "-1".
    ''' </summary>
    Private Sub Clear(Optional ByVal strRecID As String = "")
        txtBID.Text = strRecID
        txtBDescription.Text = ""
    End Sub

    Private Sub Read(ByVal strRecID As String)
        Dim DS As clsDocumentStatus

        ' Storing action "edit" makes the next Save update this record instead of inserting one.
        clsDL.SaveSetting("id", strRecID)
        clsDL.SaveSetting("action", "edit")
        Clear()

        ' An empty ID leaves the form cleared without reading any record.
        If Len(strRecID) = 0 Then Exit Sub

        DS = New clsDocumentStatus
        DS.Read(strRecID)
        With DS
            txtBID.Text = .ID.ToString()
            txtBDescription.Text = .Description.ToString()
        End With
    End Sub

    Private Sub Save()
        Dim DS As clsDocumentStatus

        ' The action comes from the stored setting, not the query. Read, Clone and btNew keep it
        ' up to date across postbacks.
        StrAction = LCase(clsDL.ReadSetting("action"))

        'Save the data
        DS = New clsDocumentStatus
        With DS
            ' Only an "edit" action marks the object as existing. Any other action, such as
            ' "create", keeps the clsDocumentStatus default for IsNew.
            If StrAction = "edit" Then
                .IsNew = False
            End If

            ' Val turns the ID text into a number. For example, "-1" becomes -1 and an empty box
            ' becomes 0.
            .ID = Val(txtBID.Text())
            .Description = clsDL.ProperCase(txtBDescription.Text())
            .Save()
        End With

        ' Reopens the record by the ID DS holds after Save. This also sets the stored action to
        ' "edit" so further saves update it, then refreshes the grid.
        Edit(DS.ID)
        Report()
    End Sub

    Private Sub btUpload_Click(sender As Object, e As EventArgs) Handles btUpload.Click
        Dim strData, strFileName As String
        strFileName = ""

        ' Without a selected file the import stops before reading any data.
        If Not FileToUpload.HasFile Then
            clsFineUI.MyAlert("File Error", "The file to import has not been selected. Please select one from the list.")
            Exit Sub
        End If

        strFileName = FileToUpload.PostedFile.FileName
        ' The alert is queued before the import runs. The client-supplied file name is
        ' HTML-encoded for display.
        clsFineUI.MyAlert("Import Document Status File", "You have selected to import a file." & vbCrLf & "Please ensure that this file meets the import requirements." & vbCrLf & vbCrLf & "File Name: " & Server.HtmlEncode(strFileName))

        strData = Files.File_Data(FileToUpload)
        ' The rows are imported under a key made from the file name by Files.File_Token.
        clsDocumentStatus.ImportFile(Files.File_Token(strFileName), strData)
        Report()
    End Sub

    ''' <summary>
    ''' Called with no argument by the "clone" query action, in which case the id stored by
    ''' Page_Load is used. An explicit ID overwrites the stored one first.
    ''' </summary>
    Private Sub Clone(Optional StrID As String = "")
        Dim DS As clsDocumentStatus

        clsDL.SaveSetting("action", "clone")

        If Len(StrID) > 0 Then
            clsDL.SaveSetting("id", StrID)
        End If

        StrID = clsDL.ReadSetting("id")
        DS = New clsDocumentStatus
        DS.Read(StrID)
        ' Setting ID to -1, the same value New uses for an unsaved record, makes Save store a copy
        ' with the same Description. Edit then opens whatever ID DS holds after saving.
        DS.ID = -1
        DS.Save()

        Edit(DS.ID)
        Report()
    End Sub

End Class
