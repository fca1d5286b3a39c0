Imports System
Imports System.Web
Imports System.Web.UI
Imports FineUI
Imports Kimmo
Imports System.Web.UI.WebControls

Partial Public Class frmProjectStage
    Inherits System.Web.UI.Page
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
    ''' StrID and StrAction are filled from the query string in Page_Load, and several handlers
    ''' overwrite StrID for their own use. A new page object is built for each request, so anything
    ''' that must survive to a later request goes through clsDL.SaveSetting and ReadSetting instead
    ''' of these fields.
    ''' </summary>
    Dim StrID As String
    Dim StrAction As String
    Dim StrSearchFor As String
    ''' <summary>
    ''' These hold client-side JavaScript strings that are handed to clsFineUI.MyConfirmation as the
    ''' actions for the Yes and No answers.
    ''' </summary>
    Dim okScript As String
    Dim cancelScript As String

    ''' <summary>
    ''' The toolbars are rebuilt on every request, before the IsPostBack test, so the WithEvents
    ''' fields point at live controls and their Handles clauses can fire on postback. Only a first
    ''' load reads the action from the query string and dispatches on it.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' These two buttons live on the comment panel and either apply or dismiss the comment
        ' typed in txtAddComment.
        cmdApplyComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdApplyComment", "Add Comment", Icon.Accept, , "Add a comment")
        cmdCancelComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdCancelComment", "Cancel", Icon.Cancel, , "Cancel the comment")

        ' Left toolbar buttons act on the rows selected in grdViews, while the centre toolbar
        ' buttons act on the single record shown in the edit form through txtBID.
        btNew = clsFineUI.ToolBar.AddButton(tblLeft, "buttNew", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record")
        btEdit = clsFineUI.ToolBar.AddButton(tblLeft, "buttEdit", "Edit", Icon.None, "~/images/edit16.gif", "Edit record")
        btClone = clsFineUI.ToolBar.AddButton(tblLeft, "buttClone", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record")
        btDelete = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttDelete", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record")
        btReport = clsFineUI.ToolBar.AddButton(tblLeft, "buttReport", "Report", Icon.None, "~/images/report16.gif", "View all records")
        ' The last argument is the report page URL attached to the Print split button.
        btPrint = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttPrint", "Print", Icon.None, "~/images/print.gif", "Print All Records", "frmReports.aspx?report=projectstage")

        clsFineUI.ToolBar.AddFill(tblLeft)
        btSearch = clsFineUI.ToolBar.AddTriggerBox(tblLeft, "btSearch", "Search", "", TriggerIcon.Search, "Search for records", 180)

        btNew1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttNew1", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record")
        btSave = clsFineUI.ToolBar.AddButton(tblCenter, "buttSave", "Save", Icon.None, "~/images/save16.gif", "Save record")
        btClone1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttClone1", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record")
        btDelete1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttDelete1", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record")
        btLike1 = clsFineUI.ToolBar.AddButton(tblCenter, "btLike1", "", Icon.None, "~/images/like.gif", "I like")
        btComment1 = clsFineUI.ToolBar.AddButton(tblCenter, "btComment1", "", Icon.None, "~/images/commentt16.gif", "Add a comment")

        ' The bottom toolbar holds the import controls used by btUpload_Click.
        clsFineUI.ToolBar.AddFill(tblBottom)
        clsFineUI.ToolBar.AddSeparator(tblBottom)
        clsFineUI.ToolBar.AddText(tblBottom, "txtImport", "Import")
        FileToUpload = clsFineUI.ToolBar.AddFileUpload(tblBottom, "FileToUpload", "Import Project Stage file", 200)
        btUpload = clsFineUI.ToolBar.AddButton(tblBottom, "btUpload", "Upload", Icon.Disk, , "Upload file")

        ' Save is tied to SimpleForm1, so that form's validation runs before the click posts back.
        btSave.ValidateForms = New String() {"SimpleForm1"}


        ' The action is lowercased for the Select below. When clsDL.DeleteUnconfirmed returns True
        ' the action is blanked, and no branch runs apart from the grid refresh.
        StrAction = LCase(WebSite.GetQueryValue("action"))
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")
        regLeft.Title = "Project Stage"

        If Page.IsPostBack Then

        Else

            frmComment.Hidden = True
            ' ID and Action are stored only when present in the URL, so an earlier stored value
            ' stays in place when the URL leaves them out. DeleteRecords, Save and Clone read
            ' these stored values on later requests.
            If Len(StrID) > 0 Then
                clsDL.SaveSetting("ID", StrID)
            End If

            If Len(StrAction) > 0 Then
                clsDL.SaveSetting("Action", StrAction)
            End If

            ' The grid is filled on every first load before the action-specific work runs.
            Report()
            Select Case LCase(StrAction)
                Case "new"
                    regCenter.Title = "Add New Project Stage"
                    ' An ID of -1 in the form marks an unsaved record, because Save passes
                    ' Val("-1") = -1 to the record object.
                    txtBID.Text = "-1"
                Case "edit"
                    regCenter.Title = "Edit Project Stage"
                    Read(StrID)
                Case "report"
                    regCenter.Title = "Project Stage"
                ' dc, dsc and df are the confirmed forms of delete, deleterecords and deletefile.
                ' Each one rewrites the stored Action so that DeleteRecords takes the matching
                ' branch: dc becomes delete, dsc becomes deleterecords and df becomes deletefile.
                Case "dc"
                    clsDL.SaveSetting("Action", "delete")
                    DeleteRecords()
                Case "dsc"
                    clsDL.SaveSetting("Action", "deleterecords")
                    DeleteRecords()
                Case "deletefile"
                    ' Yes reloads this page with action=df and a fresh token. Here StrID carries a
                    ' file name rather than a record ID.
                    okScript = "window.location.href='frmProjectStage.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmProjectStage.aspx?action=report';"
                    cancelScript = ""
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & StrID & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

                Case "df"
                    clsDL.SaveSetting("Action", "deletefile")
                    DeleteRecords()

                Case "deleterecords"
                    okScript = "window.location.href='frmProjectStage.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmProjectStage.aspx?action=report';"
                    cancelScript = ""
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

                Case "delete"
                    okScript = "window.location.href='frmProjectStage.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmProjectStage.aspx?action=report';"
                    cancelScript = ""
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

                Case "exit"
                    ' reporting is cancelled, don't do anything
                Case "search"
                    ' The searchfor value arrives URL-encoded from btSearch_TriggerClick, and the
                    ' grid is filtered on the Description column.
                    StrSearchFor = WebSite.GetQueryValue("searchfor")
                    clsProjectStage.ShowGrid(grdViews, "Description", StrSearchFor)
                Case "clone"
                    ' With no argument, Clone falls back to the ID stored in settings, which the
                    ' block above saved when the URL carried one.
                    Clone()
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Because the stored action becomes "create" and not "edit", Save leaves IsNew at its default.
    ''' Clear(-1) puts "-1" into txtBID.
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
        Report()
    End Sub


    ''' <summary>
    ''' This only asks for confirmation. Yes reloads with action=dc, which rewrites Action to
    ''' "delete" and calls DeleteRecords, and that method deletes the ID stored here.
    ''' </summary>
    Public Sub Delete(ByVal StrID As String)
        clsDL.SaveSetting("action", "delete")
        clsDL.SaveSetting("id", StrID)

        okScript = "window.location.href='frmProjectStage.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmProjectStage.aspx?action=report';"
        cancelScript = ""
        clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

    End Sub

    ''' <summary>
    ''' Report hides the comment panel and shows the grid with no column and no search text.
    ''' </summary>
    Public Sub Report()
        regLeft.Title = "Project Stage"
        regLeft.Title = "Project Stage"
        frmComment.Hidden = True
        clsProjectStage.ShowGrid(grdViews, "", "")
    End Sub

    Private Sub Edit(ByVal StrID As String)
        regCenter.Title = "Edit Project Stage"
        Read(StrID)
    End Sub


    ''' <summary>
    ''' The action and ID come from stored settings, not from the query string, so whichever branch
    ''' of Page_Load saved them last decides what is deleted.
    ''' </summary>
    Public Sub DeleteRecords()
        Dim i As Integer
        Dim tmp As String
        Dim intCount As Integer
        Dim arrString() As String
        Dim StrAction As String = clsDL.ReadSetting("Action")
        Dim StrID As String = clsDL.ReadSetting("ID")
        ' ReDim to -1 gives an empty array, which StrParse then fills from the delimited ID list.
        ReDim arrString(-1)

        Select Case StrAction
            Case "delete"
                clsProjectStage.DeleteByID(StrID)
            Case "deleterecords"
                ' The ID list is split on ";" and indexes 1 through the returned count are read,
                ' so the parsed array is used as one-based.
                intCount = clsDL.StrParse(arrString, StrID, ";")
                For i = 1 To intCount
                    tmp = arrString(i)
                    clsProjectStage.DeleteByID(tmp)
                Next
            Case "deletefile"
                ' In this branch the stored ID holds a file name, and every record tied to that
                ' file is removed.
                clsProjectStage.DeleteForFile(StrID)
        End Select
        ' The grid is reloaded so it no longer shows the deleted rows.
        Report()
    End Sub


    ''' <summary>
    ''' The trimmed text is URL-encoded and sent in a fresh request, which Page_Load handles in its
    ''' "search" branch. For example, "ab c" travels as "ab+c". Text that is empty or only spaces
    ''' shows an error instead.
    ''' </summary>
    Private Sub btSearch_TriggerClick(sender As Object, e As System.EventArgs) Handles btSearch.TriggerClick
        Dim tmp As String

        tmp = Trim(btSearch.Text)
        If Len(tmp) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!")
        Else
            clsFineUI.GotoPage("frmProjectStage.aspx?action=search&searchfor=" & Server.UrlEncode(tmp))
        End If

    End Sub

    Private Sub cmdCancelComment_Click(sender As Object, e As System.EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' A count minus 1 below zero means nothing is selected. Any number of rows is accepted, and
    ''' the IDs are joined into one string and sent in the URL. Page_Load then saves Action and ID
    ''' again from that URL.
    ''' </summary>
    Private Sub btDelete_Click(sender As Object, e As System.EventArgs) Handles btDelete.Click
        Dim mysl As List(Of String) = New List(Of String)
        Dim i As Integer
        Dim StrIDList As String
        mysl = clsFineUI.Grid.SelectedRowID(grdViews)
        i = mysl.Count - 1
        If i < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.")
            Exit Sub
        End If
        StrIDList = clsDL.ListToString(mysl)
        clsDL.SaveSetting("action", "deleterecord")
        clsDL.SaveSetting("id", StrIDList)
        clsFineUI.GotoPage("frmProjectStage.aspx?action=deleterecords&id=" & StrIDList)
    End Sub

    ''' <summary>
    ''' The test i &lt;&gt; 0 turns away both an empty selection and more than one row, so exactly
    ''' one row must be selected.
    ''' </summary>
    Private Sub btEdit_Click(sender As Object, e As System.EventArgs) Handles btEdit.Click
        Dim mysl As List(Of String) = New List(Of String)
        Dim i As Integer

        mysl = clsFineUI.Grid.SelectedRowID(grdViews)
        i = mysl.Count - 1
        If i <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.")
            Exit Sub
        End If

        StrID = mysl(0).ToString
        Edit(StrID)
    End Sub

    ''' <summary>
    ''' The form's ID box supplies the record, so this works only after a record has been loaded or
    ''' created.
    ''' </summary>
    Private Sub btDelete1_Click(sender As Object, e As System.EventArgs) Handles btDelete1.Click
        StrID = txtBID.Text
        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.")
            Exit Sub
        End If

        Delete(StrID)
    End Sub

    Private Sub btSave_Click(sender As Object, e As System.EventArgs) Handles btSave.Click
        Save()
    End Sub

    Private Sub btExit_Click(sender As Object, e As System.EventArgs) Handles btExit.Click
        clsFineUI.GotoPage("frmProjectStage.aspx?action=exit")
    End Sub

    ''' <summary>
    ''' Several rows may be liked at once; their joined IDs are passed with ";" as the separator
    ''' argument.
    ''' </summary>
    Private Sub btLike_Click(sender As Object, e As System.EventArgs) Handles btLike.Click
        Dim mysl As List(Of String) = New List(Of String)
        Dim i As Integer

        mysl = clsFineUI.Grid.SelectedRowID(grdViews)
        i = mysl.Count - 1
        If i < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.")
            Exit Sub
        End If

        StrID = clsDL.ListToString(mysl)
        clsLikes.Likes(StrID, ";", "Project Stage")

    End Sub

    ''' <summary>
    ''' This likes the record shown in the form and passes its description as the record name.
    ''' </summary>
    Private Sub btLike1_Click(sender As Object, e As System.EventArgs) Handles btLike1.Click
        clsLikes.Likes(txtBID.Text, ";", "Project Stage", txtBDescription.Text)
    End Sub

    ''' <summary>
    ''' RecordID and RecordName were stored when the comment panel was opened. CInt needs the stored
    ''' ID to be a whole-number string.
    ''' </summary>
    Private Sub cmdApplyComment_Click(sender As Object, e As System.EventArgs) Handles cmdApplyComment.Click
        Dim iID As String = clsDL.ReadSetting("RecordID")
        Dim RecordName As String = clsDL.ReadSetting("RecordName")

        clsComments.Comments(txtAddComment.Text, "Project_Stage", CInt(iID), RecordName)
        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' Exactly one row is required. The record name is field 2 of the row text returned by GetRow,
    ''' split on clsDL.VM.
    ''' </summary>
    Private Sub btComment_Click(sender As Object, e As System.EventArgs) Handles btComment.Click
        Dim mysl As List(Of String) = New List(Of String)
        Dim i As Integer
        mysl = clsFineUI.Grid.SelectedRowID(grdViews)
        i = mysl.Count - 1
        If i <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.")
            Exit Sub
        End If
        StrID = clsDL.ListToString(mysl)
        clsDL.SaveSetting("RecordID", StrID)
        clsDL.SaveSetting("RecordName", clsDL.MvField(clsFineUI.Grid.GetRow(grdViews, grdViews.SelectedRowIndex, clsDL.VM, True), 2, clsDL.VM))

        frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' The record in the form becomes the comment target, and the panel stays open until a comment
    ''' is applied or cancelled.
    ''' </summary>
    Private Sub btComment1_Click(sender As Object, e As System.EventArgs) Handles btComment1.Click
        StrID = txtBID.Text
        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.")
            Exit Sub
        End If

        clsDL.SaveSetting("RecordID", StrID)
        clsDL.SaveSetting("RecordName", txtBDescription.Text)
        frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' Exactly one selected row is required, for the same reason as in btEdit_Click.
    ''' </summary>
    Private Sub btClone_Click(sender As Object, e As System.EventArgs) Handles btClone.Click
        Dim mysl As List(Of String) = New List(Of String)
        Dim i As Integer

        mysl = clsFineUI.Grid.SelectedRowID(grdViews)
        i = mysl.Count - 1
        If i <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.")
            Exit Sub
        End If

        StrID = mysl(0).ToString
        Clone(StrID)
    End Sub

    ''' <summary>
    ''' The form's ID is passed as it stands. If it is empty, Clone falls back to the stored ID.
    ''' </summary>
    Private Sub btClone1_Click(sender As Object, e As System.EventArgs) Handles btClone1.Click
        Clone(txtBID.Text)
    End Sub

#Region "grid"
    ''' <summary>
    ''' Only the page index is set here; no data is rebound in this handler.
    ''' </summary>
    Protected Sub grdViews_PageIndexChange(ByVal sender As Object, ByVal e As FineUI.GridPageEventArgs) Handles grdViews.PageIndexChange
        grdViews.PageIndex = e.NewPageIndex
    End Sub

    ''' <summary>
    ''' Edit, clone and delete use the grid's row ID. Like and comment instead take fields 1 and 2
    ''' of the row text, split on clsDL.VM, as the record ID and name.
    ''' </summary>
    Protected Sub grdViews_RowCommand(ByVal sender As Object, ByVal e As FineUI.GridCommandEventArgs) Handles grdViews.RowCommand
        Dim StrCommand As String = e.CommandName
        Dim StrID As String
        Dim RowData As String
        Dim RecordID As String
        Dim RecordName As String

        StrID = clsFineUI.Grid.RowID(grdViews, e.RowIndex)

        RowData = clsFineUI.Grid.GetRow(grdViews, e.RowIndex, clsDL.VM)
        RecordID = ""
        RecordName = ""

        Select Case StrCommand.ToLower()
            Case "edit"
                Edit(StrID)
            Case "clone"
                Clone(StrID)
            Case "delete"
                Delete(StrID)
            Case "like"
                RecordID = clsDL.MvField(RowData, 1, clsDL.VM)
                RecordName = clsDL.MvField(RowData, 2, clsDL.VM)
                clsLikes.Likes(RecordID, ";", "Project Stage", RecordName)
            Case "comment"
                RecordID = clsDL.MvField(RowData, 1, clsDL.VM)
                RecordName = clsDL.MvField(RowData, 2, clsDL.VM)
                clsDL.SaveSetting("RecordID", RecordID)
                clsDL.SaveSetting("RecordName", RecordName)
                frmComment.Hidden = False
            Case "dislike"
        End Select

    End Sub

    ''' <summary>
    ''' Double-clicking a row opens it in the edit form, the same as the Edit row command.
    ''' </summary>
    Protected Sub grdViews_RowDoubleClick(ByVal sender As Object, ByVal e As FineUI.GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        Dim StrID As String
        StrID = clsFineUI.Grid.RowID(grdViews, e.RowIndex)
        Edit(StrID)
    End Sub


    Protected Sub grdViews_RowDataBound(ByVal sender As Object, ByVal e As FineUI.GridRowEventArgs) Handles grdViews.RowDataBound
    End Sub

    Protected Sub grdViews_Sort(ByVal sender As Object, ByVal e As FineUI.GridSortEventArgs) Handles grdViews.Sort
    End Sub
#End Region

    ''' <summary>
    ''' The ID defaults to "", which leaves the form with no record. Clear(-1) stores "-1" to mark a
    ''' new record.
    ''' </summary>
    Private Sub Clear(Optional ByVal strID As String = "")
        txtBID.Text = strID
        txtBDescription.Text = ""
    End Sub


    ''' <summary>
    ''' Storing action "edit" makes a later Save update the record rather than add one. An empty ID
    ''' leaves the form cleared and reads nothing.
    ''' </summary>
    Private Sub Read(ByVal strID As String)
        Dim clsRec As clsProjectStage
        clsDL.SaveSetting("id", strID)
        clsDL.SaveSetting("action", "edit")
        Clear()
        If Len(strID) = 0 Then Exit Sub
        clsRec = New clsProjectStage
        clsRec.Read(strID)
        With clsRec
            txtBID.Text = .ID.ToString
            txtBDescription.Text = .Description.ToString
        End With
    End Sub


    ''' <summary>
    ''' Only a stored action of "edit" sets IsNew to False; "create", "clone" or anything else
    ''' leaves IsNew at its default. Val turns text that is not numeric into 0, and turns "-1" into
    ''' -1.
    ''' </summary>
    Private Sub Save()
        StrAction = LCase(clsDL.ReadSetting("action"))

        Dim clsRec As clsProjectStage = New clsProjectStage

        With clsRec
            If StrAction = "edit" Then .IsNew = False
            .ID = Val(txtBID.Text)
            .Description = clsDL.ProperCase(txtBDescription.Text)
            .Save()
        End With

        ' Edit reloads whatever ID the object holds after Save and stores action "edit", so a
        ' second Save updates that record. Report then refreshes the grid.
        Edit(clsRec.ID)
        Report()
    End Sub


    ''' <summary>
    ''' With no file chosen, an alert is shown and the method stops. Otherwise the alert only
    ''' informs the user, and the import carries on in the same request.
    ''' </summary>
    Private Sub btUpload_Click(sender As Object, e As EventArgs) Handles btUpload.Click
        Dim strFile As String = ""
        Dim tmp As String

        If Not FileToUpload.HasFile Then
            clsFineUI.MyAlert("File Error", "The file to import has not been selected. Please select one from the list.")
            Exit Sub
        Else
            strFile = FileToUpload.PostedFile.FileName
            clsFineUI.MyAlert("Import Project Stage File", "You have selected to import a file." & vbNewLine & "Please ensure that this file meets the import requirements." & vbNewLine & vbNewLine & "File Name: " & strFile)
        End If

        ' File_Data supplies the uploaded content. The name passed to ImportFile is the Filename
        ' token taken from the posted file path.
        tmp = Files.File_Data(FileToUpload)
        clsProjectStage.ImportFile(Files.File_Token(strFile, Files.FileTokenType.Filename), tmp)
        Report()


    End Sub

    ''' <summary>
    ''' A non-empty argument replaces the stored ID; the stored ID is then read back, so an empty
    ''' argument reuses the last stored one. The copy gets ID -1, the same new-record marker used by
    ''' the "new" action, before it is saved. The form then opens the ID the object holds after
    ''' Save, and the grid is refreshed.
    ''' </summary>
    Private Sub Clone(Optional ByVal StrID As String = "")
        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then
            clsDL.SaveSetting("id", StrID)
        End If
        StrID = clsDL.ReadSetting("id")

        Dim myclone As New clsProjectStage
        myclone.Read(StrID)
        myclone.ID = -1

        myclone.Save()

        Edit(CStr(myclone.ID))

        Report()
    End Sub
End Class
