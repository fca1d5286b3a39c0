Imports FineUI
Imports Kimmo

Public Class frmRICStatus
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The toolbar controls are created in Page_Load, not declared in markup. Because the fields
    ''' are WithEvents, each assignment there attaches the Handles clauses below to the new control.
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
    ''' These fields are filled fresh on each request, because ASP.NET builds a new page instance
    ''' every time. Values that a later postback needs, such as the current action, ID and the
    ''' record being commented on, go through clsDL.SaveSetting and are read back with
    ''' clsDL.ReadSetting.
    ''' </summary>
    Private StrID, StrAction, StrSearchFor As String

    Private WithEvents btLike As FineUI.Button
    Private WithEvents btDislike As FineUI.Button
    Private WithEvents btComment As FineUI.Button
    Private WithEvents btLike1 As FineUI.Button
    Private WithEvents btDislike1 As FineUI.Button
    Private WithEvents btComment1 As FineUI.Button
    Private WithEvents cmdApplyComment As FineUI.Button
    Private WithEvents cmdCancelComment As FineUI.Button


    ''' <summary>
    ''' The buttons are rebuilt on every request, postbacks included. Dynamically added controls
    ''' must exist again before their click events can be raised. After that, the query-string
    ''' action runs only on the first GET; postbacks are handled by the event handlers.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        cmdApplyComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdApplyComment", "Add Comment", Icon.Accept, "", "Add a comment", , , IconAlign.Left)
        cmdCancelComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdCancelComment", "Cancel", Icon.Cancel, "", "Cancel the comment", , , IconAlign.Left)

        btNew = clsFineUI.ToolBar.AddButton(tblLeft, "buttNew", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record")
        btEdit = clsFineUI.ToolBar.AddButton(tblLeft, "buttEdit", "Edit", Icon.None, "~/images/edit16.gif", "Edit record")
        btClone = clsFineUI.ToolBar.AddButton(tblLeft, "buttClone", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record")
        btDelete = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttDelete", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record")
        btReport = clsFineUI.ToolBar.AddButton(tblLeft, "buttReport", "Report", Icon.None, "~/images/report16.gif", "View all records")
        btPrint = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttPrint", "Print", Icon.None, "~/images/print.gif", "Print All Records", "frmReports.aspx?report=ricstatus")

        clsFineUI.ToolBar.AddFill(tblLeft)
        btSearch = clsFineUI.ToolBar.AddTriggerBox(tblLeft, "btSearch", "Search", "", TriggerIcon.Search, "Search for records", 180)

        btNew1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttNew1", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record")
        btSave = clsFineUI.ToolBar.AddButton(tblCenter, "buttSave", "Save", Icon.None, "~/images/save16.gif", "Save record")
        btClone1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttClone1", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record")
        btDelete1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttDelete1", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record")
        btLike1 = clsFineUI.ToolBar.AddButton(tblCenter, "btLike1", "", Icon.None, "~/images/like.gif", "I like")
        btComment1 = clsFineUI.ToolBar.AddButton(tblCenter, "btComment1", "", Icon.None, "~/images/commentt16.gif", "Add a comment", , , IconAlign.Left)

        clsFineUI.ToolBar.AddFill(tblBottom)
        clsFineUI.ToolBar.AddSeparator(tblBottom)
        clsFineUI.ToolBar.AddText(tblBottom, "txtImport", "Import")
        FileToUpload = clsFineUI.ToolBar.AddFileUpload(tblBottom, "FileToUpload", "Import RIC Status file", 200)
        btUpload = clsFineUI.ToolBar.AddButton(tblBottom, "btUpload", "Upload", Icon.DataEdit, "", "Upload file")

        ' Save's click only goes through when the fields of SimpleForm1 pass their validation.
        btSave.ValidateForms = New String() {"SimpleForm1"}

        ' The action is lowercased, so the Select below matches any casing. If
        ' clsDL.DeleteUnconfirmed returns True, the action is blanked, no case runs, and the page
        ' just shows the full grid.
        StrAction = LCase(WebSite.GetQueryValue("action"))
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")
        regLeft.Title = "RIC Status"

        If IsPostBack Then
        Else
            frmComment.Hidden = True
            ' The ID and action are stored so that DeleteRecords, Clone and later postbacks can
            ' read them back after the query string is gone.
            If Len(StrID) > 0 Then
                clsDL.SaveSetting("ID", StrID)
            End If
            If Len(StrAction) > 0 Then
                clsDL.SaveSetting("Action", StrAction)
            End If

            ' The grid is filled before the action is handled, so every action shows the list. The
            ' "search" case then refills it with a filter.
            Report()

            Select Case LCase(StrAction)
                Case "new"
                    regCenter.Title = "Add New RIC Status"
                    ' "-1" marks a record not yet stored. Save turns it into ID -1 through Val.
                    txtBID.Text = "-1"

                Case "edit"
                    regCenter.Title = "Edit RIC Status"
                    Read(StrID)

                Case "report"
                    regCenter.Title = "RIC Status"

                ' This is the second step of a single delete. Saving "delete" as the action makes
                ' DeleteRecords remove only the one record whose ID was stored from the query
                ' string.
                Case "dc"
                    clsDL.SaveSetting("Action", "delete")
                    DeleteRecords()

                ' This is the second step of a multi-row delete. DeleteRecords reads
                ' "deleterecords" back and deletes each ID in the stored list.
                Case "dsc"
                    clsDL.SaveSetting("Action", "deleterecords")
                    DeleteRecords()

                ' This is the first step of deleting by file. The OK script reloads the page with
                ' action=df and a token from clsDL.DeleteToken, and that case does the deleting.
                ' The file name from the query string is HTML-encoded so it appears in the dialog
                ' as text.
                Case "deletefile"
                    okScript = "window.location.href='frmRICStatus.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmRICStatus.aspx?action=report';"
                    cancelScript = ""
                    clsFineUI.MyConfirmation("Confirm Delete",
                                             "Are you sure that you want to delete all the records for file '" + System.Web.HttpUtility.HtmlEncode(StrID) + "'? If you choose Yes, your actions cannot be undone. Delete?",
                                             okScript, cancelScript)

                ' Saving "deletefile" makes DeleteRecords pass the stored ID to
                ' clsRICStatus.DeleteForFile instead of deleting by record ID.
                Case "df"
                    clsDL.SaveSetting("Action", "deletefile")
                    DeleteRecords()

                Case "deleterecords"
                    ' The confirmation for the selected grid rows leads to action=dsc. The ID list
                    ' itself already came in on this request's query string and was saved above.
                    okScript = "window.location.href='frmRICStatus.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmRICStatus.aspx?action=report';"
                    cancelScript = ""
                    clsFineUI.MyConfirmation("Confirm Delete",
                                             "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?",
                                             okScript, cancelScript)


                Case "delete"
                    ' The single-record confirmation leads to action=dc, which deletes the ID
                    ' saved on this load.
                    okScript = "window.location.href='frmRICStatus.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmRICStatus.aspx?action=report';"
                    cancelScript = ""
                    clsFineUI.MyConfirmation("Confirm Delete",
                                             "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?",
                                             okScript, cancelScript)

                Case "exit"

                Case "search"
                    ' The search text arrives URL-encoded from btSearch_TriggerClick. It is
                    ' matched against the Description column only.
                    StrSearchFor = WebSite.GetQueryValue("searchfor")
                    clsRICStatus.ShowGrid(grdViews, "Description", StrSearchFor)

                Case "clone"
                    ' Clone gets no argument here, so it uses the ID saved from the query string
                    ' above, or one saved on an earlier request.
                    Clone()

            End Select
        End If


    End Sub

    Private Sub btNew_Click(sender As Object, e As System.EventArgs) Handles btNew.Click
        ' The action becomes "create", so a later Save leaves IsNew at its default. CStr(-1) puts
        ' "-1" into the ID box, which Save reads back as ID -1.
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        Clear(CStr(-1))

    End Sub

    Private Sub btNew1_Click(sender As Object, e As System.EventArgs) Handles btNew1.Click
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        Clear(CStr(-1))

    End Sub

    Private Sub btReport_Click(sender As Object, e As System.EventArgs) Handles btReport.Click
        Report()

    End Sub

    ''' <summary>
    ''' These are rebuilt just before each confirmation dialog. They hold the client-side navigation
    ''' that runs for OK and for Cancel.
    ''' </summary>
    Dim okScript, cancelScript As String

    ''' <summary>
    ''' Deleting one record takes two steps: first the action and ID are stored and the dialog is
    ''' shown, then OK reloads with action=dc. Only on that reload does DeleteRecords remove the
    ''' stored ID.
    ''' </summary>
    Public Sub Delete(StrID As String)

        clsDL.SaveSetting("action", "delete")
        clsDL.SaveSetting("id", StrID)


        okScript = "window.location.href='frmRICStatus.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmRICStatus.aspx?action=report';"
        cancelScript = ""
        clsFineUI.MyConfirmation("Confirm Delete",
                                 "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?",
                                 okScript, cancelScript)

    End Sub

    ''' <summary>
    ''' Closes the comment panel and reloads the grid with no filter column and no search text.
    ''' </summary>
    Public Sub Report()
        regLeft.Title = "RIC Status"
        regLeft.Title = "RIC Status"
        frmComment.Hidden = True
        clsRICStatus.ShowGrid(grdViews, "", "")

    End Sub

    Private Sub Edit(StrID As String)
        regCenter.Title = "Edit RIC Status"
        Read(StrID)

    End Sub

    ''' <summary>
    ''' The scope of the deletion comes from the stored "Action", not from a parameter. "delete"
    ''' removes one ID, "deleterecords" removes a list, and "deletefile" removes everything for a
    ''' file. Any other value deletes nothing but still refreshes the grid.
    ''' </summary>
    Public Sub DeleteRecords()
        Dim iJ As Integer
        Dim StrAction As String
        Dim StrID1, StrItem As String
        Dim lngPos As Integer
        Dim arrItem As String()
        StrAction = clsDL.ReadSetting("Action")
        StrID1 = clsDL.ReadSetting("ID")
        ' ReDim with an upper bound of -1 leaves an empty array for StrParse to fill.
        ReDim arrItem(-1)

        Select Case StrAction
            Case "delete"
                clsRICStatus.DeleteByID(StrID1)

            Case "deleterecords"
                ' StrParse splits the stored ID list into arrItem and returns the number of items.
                ' The loop runs from 1 to that count, so arrItem must be filled from index 1
                ' onward. A count of 0 skips the loop.
                lngPos = clsDL.StrParse(arrItem, StrID1)
                For iJ = 1 To lngPos
                    StrItem = arrItem(iJ)
                    clsRICStatus.DeleteByID(StrItem)
                Next iJ

            Case "deletefile"
                clsRICStatus.DeleteForFile(StrID1)

        End Select

        Report()
    End Sub


    Private Sub btSearch_TriggerClick(sender As Object, e As System.EventArgs) Handles btSearch.TriggerClick
        Dim StrSearchFor As String

        ' The text is trimmed first, so a box holding only spaces counts as empty and gets the
        ' message instead of a search.
        StrSearchFor = Trim$(btSearch.Text)
        If Len(StrSearchFor) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!", MessageBoxIcon.Information)
            Exit Sub
        End If

        ' The search runs on a fresh request through Page_Load's "search" case. URL-encoding keeps
        ' characters such as & or spaces from breaking the query string.
        clsFineUI.GotoPage("frmRICStatus.aspx?action=search&searchfor=" & Server.UrlEncode(StrSearchFor), True)
    End Sub

    Private Sub cmdCancelComment_Click(sender As Object, e As System.EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True

    End Sub

    Private Sub btDelete_Click(sender As Object, e As EventArgs) Handles btDelete.Click
        Dim StrIDs As String
        Dim lngCount As Integer
        Dim arrID As New List(Of String)

        ' SelectedRowID returns one ID per selected row. Count - 1 is therefore -1 when nothing is
        ' selected.
        arrID = clsFineUI.Grid.SelectedRowID(grdViews)
        lngCount = arrID.Count - 1
        If lngCount < 0 Then
            clsFineUI.MyMsgBox("Record Error", _
                               "You have to select at least 1 record to delete first. Please select a record.", _
                               MessageBoxIcon.Information)
            Exit Sub
        End If

        StrIDs = clsDL.ListToString(arrID)
        clsDL.SaveSetting("action", "deleterecord")
        clsDL.SaveSetting("id", StrIDs)
        ' The joined IDs travel in the query string. On the next load Page_Load saves them as "ID"
        ' and stores action "deleterecords", and that is what DeleteRecords later reads.
        clsFineUI.GotoPage("frmRICStatus.aspx?action=deleterecords&id=" & StrIDs, True)

    End Sub

    Private Sub btEdit_Click(sender As Object, e As EventArgs) Handles btEdit.Click
        Dim lngCount As Integer
        Dim arrID As New List(Of String)

        arrID = clsFineUI.Grid.SelectedRowID(grdViews)
        lngCount = arrID.Count - 1
        ' Editing needs exactly one selected row. With two rows selected, lngCount is 1, and the
        ' message is shown just as it is for none.
        If lngCount <> 0 Then
            clsFineUI.MyMsgBox("Record Error", _
                               "You have to select at least 1 record to edit first. Please select a record.", _
                               MessageBoxIcon.Information)
            Exit Sub
        End If

        StrID = arrID(0).ToString
        Edit(StrID)

    End Sub

    Private Sub btDelete1_Click(sender As Object, e As System.EventArgs) Handles btDelete1.Click

        ' The ID comes from the edit form rather than the grid. An empty box means no record is
        ' loaded.
        StrID = txtBID.Text
        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", _
                               "You have to select a record first to delete it. Please select a record.", _
                               MessageBoxIcon.Information)
            Exit Sub
        End If
        Delete(StrID)

    End Sub

    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        Save()

    End Sub

    Private Sub btExit_Click(sender As Object, e As EventArgs) Handles btExit.Click
        clsFineUI.GotoPage("frmRICStatus.aspx?action=exit", True)

    End Sub

    Private Sub btLike_Click(sender As Object, e As System.EventArgs) Handles btLike.Click
        Dim lngCount As Integer
        Dim arrID As New List(Of String)

        arrID = clsFineUI.Grid.SelectedRowID(grdViews)
        lngCount = arrID.Count - 1
        If lngCount < 0 Then
            clsFineUI.MyMsgBox("Record Error", _
                               "You have to select at least 1 record to comment on first. Please select a record.", _
                               MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Any number of selected rows is accepted. Their IDs are joined into one string and liked
        ' in a single call.
        StrID = clsDL.ListToString(arrID)
        clsLikes.Likes(StrID, ";", "RIC Status")

    End Sub

    Private Sub btLike1_Click(sender As Object, e As EventArgs) Handles btLike1.Click
        clsLikes.Likes(txtBID.Text, ";", "RIC Status", txtBDescription.Text)

    End Sub

    Private Sub cmdApplyComment_Click(sender As Object, e As System.EventArgs) Handles cmdApplyComment.Click
        Dim strRecordID, strRecordName As String

        ' The ID and name were stored when the comment panel was opened: by btComment, by
        ' btComment1 or by the grid's "comment" command. An empty ID closes the panel without
        ' saving. CInt raises an exception if the stored ID is not numeric.
        strRecordID = clsDL.ReadSetting("RecordID")
        strRecordName = clsDL.ReadSetting("RecordName")
        If Len(strRecordID) = 0 Then
            frmComment.Hidden = True
            Exit Sub
        End If
        clsComments.Comments(txtAddComment.Text, "RIC_Status", CInt(strRecordID), strRecordName)

        frmComment.Hidden = True

    End Sub

    Private Sub btComment_Click(sender As Object, e As EventArgs) Handles btComment.Click
        Dim lngCount As Integer
        Dim arrID As New List(Of String)

        arrID = clsFineUI.Grid.SelectedRowID(grdViews)
        lngCount = arrID.Count - 1
        ' Commenting needs exactly one row, because the record name is taken from the single
        ' selected row.
        If lngCount <> 0 Then
            clsFineUI.MyMsgBox("Record Error", _
                               "You have to select at least 1 record to comment on first. Please select a record.", _
                               MessageBoxIcon.Information)
            Exit Sub
        End If

        StrID = clsDL.ListToString(arrID)
        clsDL.SaveSetting("RecordID", StrID)
        ' GetRow joins the selected row's cells with clsDL.VM as the separator. MvField then picks
        ' field 2, which is used as the record name.
        clsDL.SaveSetting("RecordName", clsDL.MvField(clsFineUI.Grid.GetRow(grdViews, grdViews.SelectedRowIndex, clsDL.VM, True), 2, clsDL.VM))
        frmComment.Hidden = False

    End Sub

    Private Sub btComment1_Click(sender As Object, e As EventArgs) Handles btComment1.Click

        ' No check is made here. If the box is empty, the empty ID is stored, and cmdApplyComment
        ' then just hides the panel.
        StrID = txtBID.Text
        clsDL.SaveSetting("RecordID", StrID)
        clsDL.SaveSetting("RecordName", txtBDescription.Text)
        frmComment.Hidden = False

    End Sub

    Private Sub btClone_Click(sender As Object, e As EventArgs) Handles btClone.Click
        Dim lngCount As Integer
        Dim arrID As New List(Of String)

        arrID = clsFineUI.Grid.SelectedRowID(grdViews)
        lngCount = arrID.Count - 1
        ' Cloning needs exactly one selected row; zero rows or several rows both get the message.
        If lngCount <> 0 Then
            clsFineUI.MyMsgBox("Record Error", _
                               "You have to select at least 1 record to clone first. Please select a record.", _
                               MessageBoxIcon.Information)
            Exit Sub
        End If

        StrID = arrID(0).ToString
        Clone(StrID)
    End Sub

    Private Sub btClone1_Click(sender As Object, e As EventArgs) Handles btClone1.Click
        Clone(txtBID.Text)
    End Sub

#Region "Grid Events"
    Protected Sub grdViews_PageIndexChange(ByVal sender As Object, ByVal e As GridPageEventArgs) Handles grdViews.PageIndexChange
        ' Only the page index changes here; this handler does not reload data.
        grdViews.PageIndex = e.NewPageIndex
    End Sub

    Protected Sub grdViews_RowCommand(sender As Object, e As FineUI.GridCommandEventArgs) Handles grdViews.RowCommand

        Dim StrCommand, StrList As String
        Dim StrID, StrItemID As String
        Dim StrReady, StrItemName As String

        StrCommand = e.CommandName
        ' The row's ID is used for edit, clone and delete. Like and comment instead read fields 1
        ' and 2 of the row's text from GetRow.
        StrID = clsFineUI.Grid.RowID(grdViews, e.RowIndex)

        StrList = clsFineUI.Grid.GetRow(grdViews, e.RowIndex)

        StrItemID = ""
        StrItemName = ""

        Select Case StrCommand.ToLower
            Case "edit"
                Edit(StrID)

            Case "clone"
                Clone(StrID)

            Case "delete"
                Delete(StrID)

            Case "like"
                StrItemID = clsDL.MvField(StrList, 1)
                StrItemName = clsDL.MvField(StrList, 2)
                clsLikes.Likes(StrItemID, ";", "RIC Status", StrItemName)

            Case "comment"
                StrItemID = clsDL.MvField(StrList, 1)
                StrItemName = clsDL.MvField(StrList, 2)
                clsDL.SaveSetting("RecordID", StrItemID)
                clsDL.SaveSetting("RecordName", StrItemName)
                ' Showing the panel only collects the text. cmdApplyComment does the saving, using
                ' the RecordID and RecordName stored just above.
                frmComment.Hidden = False

            Case "dislike"

        End Select

    End Sub

    Protected Sub grdViews_RowDoubleClick(sender As Object, e As GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        Dim StrID As String

        ' Double-clicking a row opens it in the edit form, the same as the "edit" row command.
        StrID = clsFineUI.Grid.RowID(grdViews, e.RowIndex)
        Edit(StrID)

    End Sub

    Protected Sub grdViews_RowDataBound(sender As Object, e As GridRowEventArgs) Handles grdViews.RowDataBound

    End Sub

    Protected Sub grdViews_Sort(sender As Object, e As GridSortEventArgs) Handles grdViews.Sort

    End Sub
#End Region

#Region "Functions for RIC Status"

    ''' <summary>
    ''' The RAG list is reloaded before SelectedValue is cleared, so the combo box is empty but
    ''' filled. The ID defaults to empty; btNew passes "-1" instead.
    ''' </summary>
    Private Sub Clear(Optional strID As String = "")
        txtBID.Text = strID
        clsFineUI.ComboBox.AddItems(cboRAG, True, "Red", "Orange", "Green", "Blue", "Purple", "Gray")
        txtBDescription.Text = ""
        cboRAG.SelectedValue = ""

    End Sub

    Private Sub Read(strID As String)
        ' Storing the ID and action "edit" makes a later Save mark the record as existing (IsNew =
        ' False). The form is cleared first, so an empty ID leaves a blank form.
        clsDL.SaveSetting("id", strID)
        clsDL.SaveSetting("action", "edit")
        Clear()
        If Len(strID) = 0 Then Exit Sub

        Dim objRICStatus As New clsRICStatus

        objRICStatus.Read(strID)

        With objRICStatus
            txtBID.Text = .ID.ToString
            txtBDescription.Text = .Description.ToString
            cboRAG.SelectedValue = .RAG.ToString
        End With

    End Sub

    Private Sub Save()
        ' The action is read from settings, not from the StrAction field, because on a postback
        ' the field may not hold it. Only "edit" sets IsNew = False. "create", "clone" or an empty
        ' action leave the object's default.
        StrAction = LCase(clsDL.ReadSetting("action"))

        Dim objRICStatus As New clsRICStatus

        With objRICStatus
            If StrAction = "edit" Then
                .IsNew = False
            End If

            ' Val reads the leading number: "-1" gives -1, an empty box gives 0, and "12x" gives
            ' 12.
            .ID = CLng(Val(txtBID.Text))
            .Description = clsDL.ProperCase(txtBDescription.Text)
            ' The selected text is stored, while Read restores the combo box through
            ' SelectedValue.
            .RAG = cboRAG.SelectedText

            .Save()

        End With

        ' The ID is read from the object after Save, so the form reloads that saved record. Edit
        ' also resets the action to "edit", so the next Save updates this record.
        Edit(CStr(objRICStatus.ID))
        Report()

    End Sub

    Private WithEvents FileToUpload As FineUI.FileUpload
    Private WithEvents btUpload As FineUI.Button

    Private Sub btUpload_Click(sender As Object, e As EventArgs) Handles btUpload.Click
        Dim StrData As String
        Dim ImportFile As String = ""

        'we select only one file
        If FileToUpload.HasFile = False Then
            clsFineUI.MyAlert("File Error", _
                              "The file to import has not been selected. Please select one from the list.")
            Exit Sub
        End If

        ' The posted file name is shown in the alert and, turned into a token, becomes the file
        ' key given to clsRICStatus.ImportFile. The import then runs in the same request, right
        ' after the alert is queued.
        ImportFile = FileToUpload.PostedFile.FileName
        clsFineUI.MyAlert("Import Ric Status File", _
                          "You have selected to import a file." + vbCrLf + _
                          "Please ensure that this file meets the import requirements." + vbCrLf + vbCrLf + _
                          "File Name: " + ImportFile)

        StrData = Files.File_Data(FileToUpload)
        clsRICStatus.ImportFile(Files.File_Token(ImportFile, Files.FileTokenType.FullNoSlash), StrData)
        Report()

    End Sub

    Private Sub Clone(Optional StrID As String = "")
        clsDL.SaveSetting("action", "clone")
        ' With no argument, the ID saved earlier is used. This is how Page_Load's "clone" case
        ' works, since it passes nothing.
        If Len(StrID) > 0 Then
            clsDL.SaveSetting("id", StrID)
        End If

        StrID = clsDL.ReadSetting("id")

        Dim objRICStatus As New clsRICStatus

        objRICStatus.Read(StrID)

        ' Setting the ID to -1 before Save stores the loaded record as a copy. Edit then opens the
        ' copy through the object's ID after the save, with the action set to "edit".
        objRICStatus.ID = -1
        objRICStatus.Save()

        Edit(CStr(objRICStatus.ID))
        Report()

    End Sub

#End Region

End Class
