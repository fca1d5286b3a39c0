Imports FineUI
Imports Kimmo

Public Class frmRICProbability
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each WithEvents field is assigned in Page_Load, and that assignment is what connects the
    ''' Handles methods below to the control. The toolbar is rebuilt on every request, postbacks
    ''' included, because ASP.NET only raises events for controls that exist again when the postback
    ''' is processed.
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
    ''' Holds the record ID from the query string on a first load. Several click handlers later
    ''' reuse it for the grid selection or the form's ID box.
    ''' </summary>
    Dim StrID As String
    Dim StrAction As String
    Dim StrSearchFor As String
    Private WithEvents FileToUpload As FineUI.FileUpload
    Private WithEvents btUpload As FineUI.Button
    ''' <summary>
    ''' JavaScript that the confirmation dialog runs on Yes: a redirect back to this page with a
    ''' confirmed action and a token from clsDL.DeleteToken.
    ''' </summary>
    Dim okScript As String
    Dim cancelScript As String
    Private WithEvents btLike As FineUI.Button
    Private WithEvents btDislike As FineUI.Button
    Private WithEvents btComment As FineUI.Button
    Private WithEvents btLike1 As FineUI.Button
    Private WithEvents btDislike1 As FineUI.Button
    Private WithEvents btComment1 As FineUI.Button
    Private WithEvents cmdApplyComment As FineUI.Button
    Private WithEvents cmdCancelComment As FineUI.Button

#Region "Event handlers"

    ''' <summary>
    ''' Builds the three toolbars and the comment toolbar, then on a first load dispatches on the
    ''' "action" query value. The delete actions go in two steps: "delete", "deleterecords" and
    ''' "deletefile" only ask for confirmation, and their OK scripts return here as "dc", "dsc" and
    ''' "df", which run DeleteRecords.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        cmdApplyComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdApplyComment", "Add Comment", Icon.Accept, "", "Add a comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        cmdCancelComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdCancelComment", "Cancel", Icon.Cancel, "", "Cancel the comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)

        btNew = clsFineUI.ToolBar.AddButton(tblLeft, "buttNew", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btEdit = clsFineUI.ToolBar.AddButton(tblLeft, "buttEdit", "Edit", Icon.None, "~/images/edit16.gif", "Edit record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btClone = clsFineUI.ToolBar.AddButton(tblLeft, "buttClone", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btDelete = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttDelete", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btReport = clsFineUI.ToolBar.AddButton(tblLeft, "buttReport", "Report", Icon.None, "~/images/report16.gif", "View all records", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btPrint = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttPrint", "Print", Icon.None, "~/images/print.gif", "Print All Records", "frmReports.aspx?report=ricprobability", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        clsFineUI.ToolBar.AddFill(tblLeft)
        btSearch = clsFineUI.ToolBar.AddTriggerBox(tblLeft, "btSearch", "Search", "", TriggerIcon.Search, "Search for records", 180)

        btNew1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttNew1", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btSave = clsFineUI.ToolBar.AddButton(tblCenter, "buttSave", "Save", Icon.None, "~/images/save16.gif", "Save record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btClone1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttClone1", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btDelete1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttDelete1", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btLike1 = clsFineUI.ToolBar.AddButton(tblCenter, "btLike1", "", Icon.None, "~/images/like.gif", "I like", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btComment1 = clsFineUI.ToolBar.AddButton(tblCenter, "btComment1", "", Icon.None, "~/images/commentt16.gif", "Add a comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)

        clsFineUI.ToolBar.AddFill(tblBottom)
        clsFineUI.ToolBar.AddSeparator(tblBottom)
        clsFineUI.ToolBar.AddText(tblBottom, "txtImport", "Import")
        FileToUpload = clsFineUI.ToolBar.AddFileUpload(tblBottom, "FileToUpload", "Import RIC Probability file", 200)
        btUpload = clsFineUI.ToolBar.AddButton(tblBottom, "btUpload", "Upload", Icon.FolderAdd, "", "Upload file", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)

        ' Limits Save's client-side validation to the SimpleForm1 form.
        btSave.ValidateForms = New String() {"SimpleForm1"}

        StrAction = LCase(WebSite.GetQueryValue("action"))
        ' The confirmed actions arrive with a token in the URL. When clsDL.DeleteUnconfirmed
        ' returns True, the action is blanked, so no branch of the Select below runs and the page
        ' only shows the report.
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")

        regLeft.Title = "RIC Probability"

        ' The rest runs only on the first load. On a postback, the query-string action that opened
        ' the page must not repeat, for example a confirmed delete, so only the button and grid
        ' handlers respond.
        If IsPostBack Then Return

        frmComment.Hidden = True

        ' The ID and action are saved so that later requests can read them back. DeleteRecords,
        ' Save and Clone read these settings rather than the query string.
        If Len(StrID) > 0 Then clsDL.SaveSetting("ID", StrID)
        If Len(StrAction) > 0 Then clsDL.SaveSetting("Action", StrAction)
        Report()
        Select Case LCase(StrAction)
            Case "new"
                regCenter.Title = "Add New RIC Probability"
                ' "-1" in the ID box marks a new record. Save turns it into the number -1 with
                ' Val.
                txtBID.Text = "-1"
            Case "edit"
                regCenter.Title = "Edit RIC Probability"
                Read(StrID)
            Case "report"
                regCenter.Title = "RIC Probability"
            ' Rewrites the saved action to the form DeleteRecords expects: a single ID for
            ' "delete", a ';'-joined list for "deleterecords", and a file name for "deletefile".
            Case "dc" ' delete confirmed
                clsDL.SaveSetting("Action", "delete")
                DeleteRecords()
            Case "dsc" ' delete selected
                clsDL.SaveSetting("Action", "deleterecords")
                DeleteRecords()
            Case "deletefile"
                ' In the "deletefile" case, StrID is a file name, not a record ID. It is
                ' HTML-encoded before it is placed in the confirmation text.
                okScript = "window.location.href='" + "frmRICProbability.aspx?action=df&token=" + clsDL.DeleteToken() + "';"
                cancelScript = "window.location.href='" + "frmRICProbability.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & Server.HtmlEncode(StrID) & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "df" ' delete file confirmed
                clsDL.SaveSetting("Action", "deletefile")
                DeleteRecords()
            Case "deleterecords"
                okScript = "window.location.href='" + "frmRICProbability.aspx?action=dsc&token=" + clsDL.DeleteToken() + "';"
                cancelScript = "window.location.href='" + "frmRICProbability.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "delete"
                okScript = "window.location.href='" + "frmRICProbability.aspx?action=dc&token=" + clsDL.DeleteToken() + "';"
                cancelScript = "window.location.href='" + "frmRICProbability.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "exit"
            Case "search"
                StrSearchFor = WebSite.GetQueryValue("searchfor")
                ' Filters the grid on the Description column using the searchfor value that
                ' btSearch_TriggerClick URL-encoded.
                clsRICProbability.ShowGrid(grdViews, "Description", StrSearchFor)
            Case "clone"
                ' Clone is called with no ID here, so it uses the "id" setting saved above from
                ' the query string.
                Clone()
        End Select
    End Sub

    Private Sub btNew_Click(sender As Object, e As EventArgs) Handles btNew.Click
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        ' Passes -1 so that Save sees ID -1. The saved action is "create", so Save does not set
        ' IsNew to False.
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
    ''' Saves the single ID with action "delete", then shows a confirmation whose Yes returns
    ''' through Page_Load as "dc". That path rewrites the action and calls DeleteRecords.
    ''' </summary>
    Public Sub Delete(ByVal StrID As String)
        clsDL.SaveSetting("action", "delete")
        clsDL.SaveSetting("id", StrID)
        okScript = "window.location.href='" + "frmRICProbability.aspx?action=dc&token=" + clsDL.DeleteToken() + "';"
        cancelScript = "window.location.href='" + "frmRICProbability.aspx?action=report';"
        cancelScript = ""
        clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
    End Sub

    ''' <summary>
    ''' Returns the page to list mode: it hides the comment panel and reloads the grid with no
    ''' search column or search text.
    ''' </summary>
    Sub Report()
        regLeft.Title = "RIC Probability"
        regLeft.Title = "RIC Probability"

        frmComment.Hidden = True

        clsRICProbability.ShowGrid(grdViews, "", "")
    End Sub

    Private Sub Edit(ByVal StrID As String)
        regCenter.Title = "Edit RIC Probability"
        Read(StrID)
    End Sub

    ''' <summary>
    ''' Runs the delete chosen by the saved Action, using the saved ID value, then refreshes the
    ''' grid. An action other than the three handled cases deletes nothing and only refreshes.
    ''' </summary>
    Sub DeleteRecords()
        Dim Action As String = clsDL.ReadSetting("Action")
        Dim StrRecords As String = clsDL.ReadSetting("ID")
        Dim StrRecord As String
        Dim I As Integer
        Dim ArrString(-1) As String
        Dim Cnt As Integer

        Select Case Action
            Case "delete"
                clsRICProbability.DeleteByID(StrRecords)
            Case "deleterecords"
                ' The loop reads entries 1 to Cnt, so the parsed array is treated as one-based. A
                ' saved ID such as "12;15" passes each of its entries to DeleteByID in turn.
                Cnt = clsDL.StrParse(ArrString, StrRecords, ";", -1)
                For I = 1 To Cnt
                    StrRecord = ArrString(I)
                    clsRICProbability.DeleteByID(StrRecord)
                Next
            Case "deletefile"
                ' Here the saved ID holds a file name, and every record tied to that file is
                ' removed in one call.
                clsRICProbability.DeleteForFile(StrRecords)
        End Select
        Report()
    End Sub

    Private Sub btSearch_TriggerClick(sender As Object, e As EventArgs) Handles btSearch.TriggerClick
        ' The text is trimmed first, so a box holding only spaces counts as empty.
        Dim SearchFor As String = Trim(btSearch.Text)
        If Len(SearchFor) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!", MessageBoxIcon.Information, "")
            Return
        End If
        ' UrlEncode keeps spaces, "&" and similar characters in the search text from breaking the
        ' query string. Page_Load's "search" case then reads the value back.
        clsFineUI.GotoPage("frmRICProbability.aspx?action=search&searchfor=" & Server.UrlEncode(SearchFor), True)
    End Sub

    Private Sub cmdCancelComment_Click(sender As Object, e As EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True
    End Sub

    Private Sub btDelete_Click(sender As Object, e As EventArgs) Handles btDelete.Click
        Dim StrRecords As String
        Dim list As New List(Of String)
        Dim InxLast As Integer

        ' The selected rows' IDs come back as a list. An empty list means nothing is selected, so
        ' InxLast is -1.
        list = (clsFineUI.Grid.SelectedRowID(grdViews, ";"))
        InxLast = list.Count - 1
        If InxLast < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.", MessageBoxIcon.Information, "")
            Return
        End If
        StrRecords = clsDL.ListToString(list, ";")
        clsDL.SaveSetting("action", "deleterecord")
        clsDL.SaveSetting("id", StrRecords)

        ' The ';'-joined IDs travel in the query string. Page_Load saves them as "ID" and asks for
        ' confirmation, and Yes returns as "dsc", which deletes each one.
        clsFineUI.GotoPage("frmRICProbability.aspx?action=deleterecords&id=" & StrRecords, True)
    End Sub

    Private Sub btEdit_Click(sender As Object, e As EventArgs) Handles btEdit.Click
        Dim list As New List(Of String)
        Dim InxLast As Integer

        list = (clsFineUI.Grid.SelectedRowID(grdViews, ";"))
        InxLast = list.Count - 1
        ' InxLast must be exactly 0, so editing needs exactly one selected row. No selection gives
        ' -1, and two selections give 1; both are rejected.
        If InxLast <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.", MessageBoxIcon.Information, "")
            Return
        End If
        StrID = list.Item(0).ToString
        Edit(StrID)
    End Sub

    Private Sub btDelete1_Click(sender As Object, e As EventArgs) Handles btDelete1.Click
        ' Deletes the record shown in the edit form. An empty ID box means no record is loaded.
        StrID = txtBID.Text
        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.", MessageBoxIcon.Information, "")
            Return
        End If
        Delete(StrID)
    End Sub

#End Region

    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        Save()
    End Sub

    Private Sub btExit_Click(sender As Object, e As EventArgs) Handles btExit.Click
        clsFineUI.GotoPage("frmRICProbability.aspx?action=exit", True)
    End Sub

    Private Sub btLike_Click(sender As Object, e As EventArgs) Handles btLike.Click
        Dim list As New List(Of String)
        Dim InxLast As Integer

        ' Likes may cover several rows, so any selection of one or more is accepted. The IDs are
        ' joined with ';', the same separator passed to clsLikes.Likes.
        list = (clsFineUI.Grid.SelectedRowID(grdViews, ";"))
        InxLast = list.Count - 1
        If InxLast < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", MessageBoxIcon.Information, "")
            Return
        End If
        StrID = clsDL.ListToString(list, ";")
        clsLikes.Likes(StrID, ";", "RIC Probability", "", 0, "")
    End Sub

    Private Sub btLike1_Click(sender As Object, e As EventArgs) Handles btLike1.Click
        ' Uses the form's ID and description instead of the grid selection.
        clsLikes.Likes(txtBID.Text, ";", "RIC Probability", txtBDescription.Text, 0, "")
    End Sub

    ''' <summary>
    ''' RecordID and RecordName were saved when the comment panel was opened: by btComment,
    ''' btComment1, or the grid's "comment" row command. An empty RecordID means none of those ran
    ''' first.
    ''' </summary>
    Private Sub cmdApplyComment_Click(sender As Object, e As EventArgs) Handles cmdApplyComment.Click
        Dim RecordID As String = clsDL.ReadSetting("RecordID")
        Dim RecordName As String = clsDL.ReadSetting("RecordName")

        If Len(RecordID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.", MessageBoxIcon.Information, "")
            Return
        End If
        clsComments.Comments(txtAddComment.Text, "RIC_Probability", RecordID, RecordName, 0, "")

        frmComment.Hidden = True
    End Sub

    Private Sub btComment_Click(sender As Object, e As EventArgs) Handles btComment.Click
        Dim list As New List(Of String)
        Dim InxLast As Integer

        list = (clsFineUI.Grid.SelectedRowID(grdViews, ";"))
        InxLast = list.Count - 1
        ' Commenting needs exactly one selected row, because one RecordID and one RecordName are
        ' saved for cmdApplyComment.
        If InxLast <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", MessageBoxIcon.Information, "")
            Return
        End If
        StrID = clsDL.ListToString(list, ";")
        clsDL.SaveSetting("RecordID", StrID)
        ' The record name is the second field of the selected row, after the row's values are
        ' split on clsDL.VM.
        clsDL.SaveSetting("RecordName", clsDL.MvField(clsFineUI.Grid.GetRow(grdViews, grdViews.SelectedRowIndex, clsDL.VM, True), 2, clsDL.VM))
        frmComment.Hidden = False
    End Sub

    Private Sub btComment1_Click(sender As Object, e As EventArgs) Handles btComment1.Click
        StrID = txtBID.Text
        clsDL.SaveSetting("RecordID", StrID)
        clsDL.SaveSetting("RecordName", txtBDescription.Text)
        frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' Cloning needs exactly one selected row, whose ID is passed to Clone.
    ''' </summary>
    Private Sub btClone_Click(sender As Object, e As EventArgs) Handles btClone.Click
        Dim list As New List(Of String)
        Dim InxLast As Integer

        list = (clsFineUI.Grid.SelectedRowID(grdViews, ";"))
        InxLast = list.Count - 1
        If InxLast <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.", MessageBoxIcon.Information, "")
            Return
        End If
        StrID = list.Item(0).ToString
        Clone(StrID)
    End Sub

    Private Sub btClone1_Click(sender As Object, e As EventArgs) Handles btClone1.Click
        ' Clones the record shown in the edit form. An empty ID box makes Clone fall back to the
        ' saved "id" setting.
        Clone(txtBID.Text)

    End Sub

#Region "Grid Event handlers"

    Protected Sub grdViews_PageIndexChange(sender As Object, e As GridPageEventArgs) Handles grdViews.PageIndexChange
        grdViews.PageIndex = e.NewPageIndex

    End Sub

    Protected Sub grdViews_RowCommand(sender As Object, e As GridCommandEventArgs) Handles grdViews.RowCommand
        Dim CommandName As String = e.CommandName
        Dim StrRecordID As String
        Dim StrDesc As String

        ' Column 0 gives the row's ID for edit, clone and delete. Like and comment instead take
        ' field 1 of the VM-joined row as the record ID and field 2 as the description.
        Dim StrID As String = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        Dim StrRow As String = clsFineUI.Grid.GetRow(grdViews, e.RowIndex, clsDL.VM, True)

        StrRecordID = ""
        StrDesc = ""
        Select Case CommandName.ToLower
            Case "edit"
                Edit(StrID)
            Case "clone"
                Clone(StrID)
            Case "delete"
                Delete(StrID)
            Case "like"
                StrRecordID = clsDL.MvField(StrRow, 1, clsDL.VM)
                StrDesc = clsDL.MvField(StrRow, 2, clsDL.VM)
                clsLikes.Likes(StrRecordID, ";", "RIC Probability", StrDesc, 0, "")
            Case "comment"
                StrRecordID = clsDL.MvField(StrRow, 1, clsDL.VM)
                StrDesc = clsDL.MvField(StrRow, 2, clsDL.VM)
                clsDL.SaveSetting("RecordID", StrRecordID)
                clsDL.SaveSetting("RecordName", StrDesc)
                frmComment.Hidden = False
            Case "dislike"
        End Select
    End Sub

    Protected Sub grdViews_RowDoubleClick(sender As Object, e As GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        Dim StrID As String = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        Edit(StrID)
    End Sub

    Protected Sub grdViews_RowDataBound(sender As Object, e As GridRowEventArgs) Handles grdViews.RowDataBound

    End Sub

    Protected Sub grdViews_Sort(sender As Object, e As GridSortEventArgs) Handles grdViews.Sort
    End Sub

    ''' <summary>
    ''' The RAG list is filled again on each call, and then its selection is cleared. When called
    ''' with no argument, the ID box is left blank.
    ''' </summary>
    Private Sub Clear(Optional ByVal strID As String = "")
        txtBID.Text = strID
        clsFineUI.ComboBox.AddItems(cboRAG, True, "Red", "Orange", "Green", "Blue", "Purple", "Gray")
        txtBDescription.Text = ""
        cboRAG.SelectedValue = ""
    End Sub

    ''' <summary>
    ''' Saving action "edit" here makes the next Save update this record rather than insert one.
    ''' Clear runs first, so an empty ID leaves a blank form instead of stale values.
    ''' </summary>
    Private Sub Read(ByVal strID As String)
        clsDL.SaveSetting("id", strID)
        clsDL.SaveSetting("action", "edit")
        Clear()
        If Len(strID) = 0 Then Return
        Dim RICProbability As New clsRICProbability()
        RICProbability.Read(strID)
        With RICProbability
            txtBID.Text = .ID.ToString()
            txtBDescription.Text = .Description.ToString()
            cboRAG.SelectedValue = .RAG.ToString()

        End With
    End Sub

#End Region

#Region "CRUD methods"
    Private Sub Save()
        ' IsNew is set to False only when the saved action is "edit". For "create", "clone" or no
        ' saved action, it keeps the clsRICProbability default.
        StrAction = LCase(clsDL.ReadSetting("action"))
        Dim RICProbability As New clsRICProbability

        With RICProbability
            If StrAction = "edit" Then .IsNew = False

            ' Val followed by CLng turns the ID box into a number. "-1" becomes -1, and an empty
            ' box becomes 0.
            .ID = CLng(Val(txtBID.Text))
            .Description = clsDL.ProperCase(txtBDescription.Text, "\")
            .RAG = cboRAG.SelectedText
            .Save()
        End With
        ' The record is read back under the ID it holds after Save. Through Read, this also sets
        ' the saved action to "edit", so the next Save updates this record.
        Edit(RICProbability.ID)
        Report()


    End Sub

#End Region

    Private Sub btUpload_Click(sender As Object, e As EventArgs) Handles btUpload.Click
        Dim File As String
        Dim strFileName As String = ""
        If Not FileToUpload.HasFile Then
            clsFineUI.MyAlert("File Error", "The file to import has not been selected. Please select one from the list.", "")
            Return
        End If

        ' PostedFile.FileName is used both in the notice shown to the user and, through
        ' File_Token, as the name passed to ImportFile.
        strFileName = FileToUpload.PostedFile.FileName
        clsFineUI.MyAlert("Import Ric Probability File", "You have selected to import a file." & vbCrLf & _
                          "Please ensure that this file meets the import requirements." & vbCrLf & vbCrLf &
                          "File Name: " & strFileName, "")

        File = Files.File_Data(FileToUpload)
        ' Only the file-name token of the posted name, split on "\", is passed along with the
        ' uploaded data. Deleting by file later ("deletefile") looks records up by a name.
        clsRICProbability.ImportFile(Files.File_Token(strFileName, Files.FileTokenType.FileName, "\", False), File)

        Report()
    End Sub

    Private Sub Clone(Optional ByVal StrID As String = "")
        clsDL.SaveSetting("action", "clone")
        ' An ID passed in replaces the saved "id". When no ID is passed, the ID saved by Page_Load
        ' or an earlier call is used.
        If Len(StrID) > 0 Then clsDL.SaveSetting("id", StrID)
        StrID = clsDL.ReadSetting("id")

        Dim RICProbability As New clsRICProbability()
        RICProbability.Read(StrID)
        ' Setting ID to -1 before Save stores the copy as a separate record instead of overwriting
        ' the source. The object's ID after Save is then opened in edit mode.
        RICProbability.ID = -1
        RICProbability.Save()
        Edit(RICProbability.ID)

        Report()
    End Sub
End Class
