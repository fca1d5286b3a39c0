Imports FineUI
Imports Kimmo

Public Class frmPeople
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Page_Load creates these toolbar controls in code on every request, before its IsPostBack
    ''' exit, so the Handles clauses below are attached whenever a click posts back to this page.
    ''' </summary>
    Private WithEvents btSave As FineUI.Button
    Private WithEvents btEdit As FineUI.Button
    ''' <summary>
    ''' btDelete and btPrint are split buttons; their drop-down menus get one entry per institution,
    ''' built from the same distinct list that fills the group filter.
    ''' </summary>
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
    ''' StrID and StrAction start from the query string. Several handlers reassign StrID, and
    ''' DeleteRecords and grdViews_RowCommand declare locals of the same names that hide these
    ''' fields.
    ''' </summary>
    Dim StrID As String
    Dim StrAction As String
    Dim StrSearchFor As String
    Private WithEvents cboList As FineUI.DropDownList
    Private WithEvents cboGroupFilter As FineUI.DropDownList

    Private WithEvents FileToUpload As FineUI.FileUpload
    Private WithEvents btUpload As FineUI.Button

    ''' <summary>
    ''' okScript and cancelScript hold client-side redirect scripts for the confirmation dialog.
    ''' okScript carries a fresh delete token, so a confirmed delete arrives as a new GET request.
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

    ''' <summary>
    ''' Builds all the toolbars on each request, then reads action and id from the query string.
    ''' Only the first, non-postback load persists them as settings and dispatches on the action.
    ''' Later postbacks rely on those saved settings.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim LIST As List(Of String)

        cmdApplyComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdApplyComment", "Add Comment", Icon.Accept, "", "Add a comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        cmdCancelComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdCancelComment", "Cancel", Icon.Cancel, "", "Cancel the comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)

        'On the left pane toolbar
        btNew = clsFineUI.ToolBar.AddButton(tblLeft, "buttNew", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btEdit = clsFineUI.ToolBar.AddButton(tblLeft, "buttEdit", "Edit", Icon.None, "~/images/edit16.gif", "Edit record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btClone = clsFineUI.ToolBar.AddButton(tblLeft, "buttClone", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btDelete = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttDelete", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btReport = clsFineUI.ToolBar.AddButton(tblLeft, "buttReport", "Report", Icon.None, "~/images/report16.gif", "View all records", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btPrint = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttPrint", "Print", Icon.None, "~/images/print.gif", "Print All Records", "frmReports.aspx?report=people", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)

        clsFineUI.ToolBar.AddFill(tblLeft)
        ' LIST holds the distinct Institution values of the People table, split on ";". This one
        ' query feeds the filter drop-down, both split-button menus and the import institution
        ' list.
        LIST = SQLCompact.TableDistinctList("People", "Institution", "{0}", False, False, ";")
        cboGroupFilter = clsFineUI.ToolBar.AddDropDownList(tblLeft, "cboGroupFilter", "", False, 200, True, True)
        clsFineUI.ComboBox.AddList(cboGroupFilter, LIST, True, True)
        clsFineUI.AddSplitButtonMenus(btPrint, LIST, "people")
        ' The delete menu entries target this page with action deleteforgroup. The case of that
        ' name below treats the id query value as the institution name.
        clsFineUI.AddSplitButtonMenus(btDelete, LIST, "frmPeople", "deleteforgroup", "action", "")


        'On the centre pane toolbar
        btNew1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttNew1", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btSave = clsFineUI.ToolBar.AddButton(tblCenter, "buttSave", "Save", Icon.None, "~/images/save16.gif", "Save record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btClone1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttClone1", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btDelete1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttDelete1", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btLike1 = clsFineUI.ToolBar.AddButton(tblCenter, "btLike1", "", Icon.None, "~/images/like.gif", "I like", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btComment1 = clsFineUI.ToolBar.AddButton(tblCenter, "btComment1", "", Icon.None, "~/images/commentt16.gif", "Add a comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)

        clsFineUI.ToolBar.AddFill(tblBottom)
        clsFineUI.ToolBar.AddSeparator(tblBottom)
        clsFineUI.ToolBar.AddText(tblBottom, "txtImport", "Import")
        cboList = clsFineUI.ToolBar.AddDropDownList(tblBottom, "cboList", "Institution", False, 150, False, True)
        clsFineUI.ComboBox.BindToList(cboList, LIST, True)
        FileToUpload = clsFineUI.ToolBar.AddFileUpload(tblBottom, "FileToUpload", "Import People file", 200)
        btUpload = clsFineUI.ToolBar.AddButton(tblBottom, "btUpload", "Upload", Icon.FolderAdd, "", "Upload file", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)


        ' Save first validates SimpleForm1 on the client, so an invalid form never posts back to
        ' btSave_Click.
        btSave.ValidateForms = {"SimpleForm1"}

        ' The action is lowercased so the cases below match regardless of URL casing. If
        ' DeleteUnconfirmed blanks it, no case matches and only the report is shown.
        StrAction = LCase(WebSite.GetQueryValue("action"))
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")
        regLeft.Title = "People"
        ' Everything above runs on postbacks as well, because the dynamically added controls must
        ' exist for their events to fire. Everything below runs only on the first GET.
        If IsPostBack() Then Exit Sub
        frmComment.Hidden = True 'First hide the comment form.

        ' The id and action are persisted so that later postbacks, Clone and DeleteRecords can
        ' read them back through ReadSetting. Empty values leave earlier settings untouched.
        If Len(StrID) > 0 Then clsDL.SaveSetting("ID", StrID)
        If Len(StrAction) > 0 Then clsDL.SaveSetting("Action", StrAction)
        Call Report() 'first show the report

        ' Deletes use two requests. The cases delete, deleterecords, deletefile and deleteforgroup
        ' only show a confirmation, whose OK redirects with dc, dsc, df or dfg. Those cases
        ' rewrite Action to the long name that DeleteRecords switches on, then run it. For
        ' example, action=delete&id=7 saves ID 7; on OK, dc saves Action "delete" and
        ' DeleteByID("7") runs.
        Select Case LCase(StrAction)
            Case "new"
                regCenter.Title = "Add New People"
                ' "-1" in txtBID marks an unsaved record. Save passes it through Val, so the new
                ' record's ID is -1.
                txtBID.Text = "-1"
            Case "edit"
                regCenter.Title = "Edit People"
                Read(StrID)
            Case "report"
                regCenter.Title = "People"

            ' The dc request carries no id, so the saved ID still holds the value stored when the
            ' confirmation was requested. Action is set here to replace the "dc" saved above.
            Case "dc"
                clsDL.SaveSetting("Action", "delete")
                DeleteRecords()

            Case "dsc"
                clsDL.SaveSetting("Action", "deleterecords")
                DeleteRecords()

            Case "deletefile"
                okScript = "window.location.href='frmPeople.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmPeople.aspx?action=report';"
                cancelScript = ""
                ' StrID comes straight from the query string, so it is HTML-encoded before it is
                ' placed in the dialog text.
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & Server.HtmlEncode(StrID) & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

            Case "df"
                clsDL.SaveSetting("Action", "deletefile")
                DeleteRecords()

            Case "deleterecords"
                okScript = "window.location.href='frmPeople.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmPeople.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

            Case "delete"
                okScript = "window.location.href='frmPeople.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmPeople.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

            Case "exit"
                Exit Sub

            ' Report above already filled the grid with no filter. This call replaces that content
            ' with rows whose FullName matches the searchfor value.
            Case "search"
                StrSearchFor = WebSite.GetQueryValue("searchfor")
                clsPeople.ShowGrid(grdViews, "FullName", StrSearchFor)

            ' With no argument, Clone reads back the id saved at the top of this block from the
            ' query string.
            Case "clone"
                Call Clone()

            Case "deleteforgroup"
                okScript = "window.location.href='frmPeople.aspx?action=dfg&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmPeople.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for Institution '" & Server.HtmlEncode(StrID) & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

            Case "dfg"
                clsDL.SaveSetting("Action", "deleteforgroup")
                DeleteRecords()


        End Select
    End Sub

    ''' <summary>
    ''' Saves action "create" and id -1, then clears the form with -1 in the ID box. Save only sets
    ''' IsNew to False for action "edit", so this path leaves IsNew at its default.
    ''' </summary>
    Private Sub btNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btNew.Click
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        Clear(-1)
    End Sub

    Private Sub btNew1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btNew1.Click
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        Clear(-1)
    End Sub

    Private Sub btReport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btReport.Click
        Report()
    End Sub

    ''' <summary>
    ''' Nothing is removed here. This saves action "delete" and the id, then asks for confirmation;
    ''' the record is deleted on the later dc request. Both btDelete1 and the grid's delete command
    ''' use this.
    ''' </summary>
    Public Sub Delete(ByVal StrID As String)
        clsDL.SaveSetting("action", "delete")
        clsDL.SaveSetting("id", StrID)

        okScript = "window.location.href='frmPeople.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmPeople.aspx?action=report';"
        cancelScript = ""
        clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
    End Sub

    ''' <summary>
    ''' Resets the left pane, hides the comment form and refills the grid with no filter. Most other
    ''' actions end by calling this.
    ''' </summary>
    Public Sub Report()
        regLeft.Title = "People"
        regLeft.Title = "People"
        frmComment.Hidden = True 'First hide the comment form.
        clsPeople.ShowGrid(grdViews, "", "")

    End Sub

    Private Sub Edit(ByVal StrID As String)
        regCenter.Title = "Edit People"
        Read(StrID)
    End Sub

    ''' <summary>
    ''' Reads Action and ID from settings rather than the query, because the confirming request
    ''' carries only the short action and a token.
    ''' </summary>
    Sub DeleteRecords()
        Dim I As Integer
        Dim StrAction As String
        Dim StrID As String
        Dim StrItem As String
        Dim intListCount As Integer
        ' ARR starts empty and StrParse fills it. The loop then reads indexes 1 through the
        ' returned count. For the id "4;9;12", it expects a count of 3, with ARR(1) to ARR(3)
        ' holding 4, 9 and 12.
        Dim ARR(-1) As String

        StrAction = clsDL.ReadSetting("Action")
        StrID = clsDL.ReadSetting("ID")

        Select Case StrAction
            Case "deleteforgroup"
                clsPeople.DeleteForGroup(StrID)

            Case "delete"
                clsPeople.DeleteByID(StrID)

            Case "deleterecords"
                intListCount = clsDL.StrParse(ARR, StrID, ";", -1)
                For I = 1 To intListCount
                    StrItem = ARR(I)
                    clsPeople.DeleteByID(StrItem)
                Next

            Case "deletefile"
                clsPeople.DeleteForFile(StrID)


        End Select

        ' The grid is refreshed after any branch, including when the saved action matches none of
        ' them.
        Call Report()
    End Sub

    ''' <summary>
    ''' Instead of filtering in place, this redirects, so the search goes through Page_Load's search
    ''' case. Text that is blank or only spaces stops with a message, and the rest is URL-encoded.
    ''' </summary>
    Private Sub btSearch_TriggerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btSearch.TriggerClick
        Dim strSearchFor As String

        strSearchFor = Trim(btSearch.Text)
        If Len(strSearchFor) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        clsFineUI.GotoPage("frmPeople.aspx?action=search&searchfor=" & Server.UrlEncode(strSearchFor), True)
    End Sub

    Private Sub cmdCancelComment_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' ITEMS is the count minus one, so a negative value means no rows are selected. The ids are
    ''' joined with ";"; rows 3 and 8 give "3;8". The page then navigates with action=deleterecords.
    ''' The next load saves the query's action and id over the settings stored here, and
    ''' DeleteRecords later splits the same string.
    ''' </summary>
    Private Sub btDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDelete.Click
        Dim LIST As New List(Of String)
        Dim toDelete As String
        Dim ITEMS As Integer

        LIST = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        ITEMS = LIST.Count - 1
        If ITEMS < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If
        toDelete = clsDL.ListToString(LIST, ";")
        clsDL.SaveSetting("action", "deleterecord")
        clsDL.SaveSetting("id", toDelete)
        clsFineUI.GotoPage("frmPeople.aspx?action=deleterecords&id=" & toDelete, True)
    End Sub

    ''' <summary>
    ''' ITEMS &lt;&gt; 0 requires exactly one selected row, so both zero and several selections show
    ''' the message.
    ''' </summary>
    Private Sub btEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btEdit.Click
        Dim LIST As New List(Of String)
        Dim ITEMS As Integer

        LIST = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        ITEMS = LIST.Count - 1
        If ITEMS <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        StrID = LIST(0).ToString
        Edit(StrID)
    End Sub

    ''' <summary>
    ''' Uses the ID in the detail form. An unsaved form holds "-1", which passes the empty check.
    ''' </summary>
    Private Sub btDelete1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDelete1.Click
        StrID = txtBID.Text
        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        Delete(StrID)
    End Sub

    Private Sub btSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSave.Click
        Save()
    End Sub

    ''' <summary>
    ''' Page_Load handles action=exit by showing the report and then stopping.
    ''' </summary>
    Private Sub btExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btExit.Click
        clsFineUI.GotoPage("frmPeople.aspx?action=exit", True)
    End Sub

    ''' <summary>
    ''' All selected ids are joined with ";", and ";" is passed as the separator, so one call covers
    ''' several records. No record name is passed.
    ''' </summary>
    Private Sub btLike_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btLike.Click
        Dim LIST As New List(Of String)
        Dim ITEMS As Integer

        LIST = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        ITEMS = LIST.Count - 1
        If ITEMS < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        StrID = clsDL.ListToString(LIST, ";")
        clsLikes.Likes(StrID, ";", "People", "", 0, "")
    End Sub

    ''' <summary>
    ''' Likes the record open in the detail pane, passing its full name.
    ''' </summary>
    Private Sub btLike1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btLike1.Click
        clsLikes.Likes(txtBID.Text, ";", "People", txtBFullName.Text, 0, "")
    End Sub

    ''' <summary>
    ''' RecordID and RecordName are read from settings saved when the comment form was opened, by
    ''' btComment, btComment1 or the grid's comment command. CInt needs a numeric RecordID.
    ''' </summary>
    Private Sub cmdApplyComment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdApplyComment.Click
        Dim RecordID As String
        Dim RecordName As String

        RecordID = clsDL.ReadSetting("RecordID")
        RecordName = clsDL.ReadSetting("RecordName")
        If Len(RecordID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        clsComments.Comments(txtAddComment.Text, "People", CInt(RecordID), RecordName, 0, "")

        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' Exactly one row must be selected. Its id and name are saved as settings for cmdApplyComment
    ''' to read on its later postback, and the comment form is then shown.
    ''' </summary>
    Private Sub btComment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btComment.Click
        Dim LIST As New List(Of String)
        Dim ITEMS As Integer

        LIST = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        ITEMS = LIST.Count - 1
        If ITEMS <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        StrID = clsDL.ListToString(LIST, ";")
        clsDL.SaveSetting("RecordID", StrID)
        ' The name is field 3 of the row's values joined with clsDL.VM, the same field the grid's
        ' like and comment commands use.
        clsDL.SaveSetting("RecordName", clsDL.MvField(clsFineUI.Grid.GetRow(grdViews, grdViews.SelectedRowIndex, clsDL.VM, True), 3, clsDL.VM))
        frmComment.Hidden = False
    End Sub

    Private Sub btComment1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btComment1.Click
        StrID = txtBID.Text
        clsDL.SaveSetting("RecordID", StrID)
        clsDL.SaveSetting("RecordName", txtBFullName.Text)
        frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' Exactly one row must be selected. Clone then saves a copy of it and opens the copy for
    ''' editing.
    ''' </summary>
    Private Sub btClone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btClone.Click
        Dim LIST As New List(Of String)
        Dim ITEMS As Integer

        LIST = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        ITEMS = LIST.Count - 1
        If ITEMS <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        StrID = LIST(0).ToString
        Clone(StrID)
    End Sub

    Private Sub btClone1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btClone1.Click
        Clone(txtBID.Text)
    End Sub

    ''' <summary>
    ''' Only the page index is set here; this handler does not rebind the grid.
    ''' </summary>
    Protected Sub grdViews_PageIndexChange(ByVal sender As Object, ByVal e As FineUI.GridPageEventArgs) Handles grdViews.PageIndexChange
        grdViews.PageIndex = e.NewPageIndex
    End Sub

    ''' <summary>
    ''' For edit, clone and delete, the id comes from column 0 through RowID. For like and comment,
    ''' the id and name are fields 1 and 3 of the row's values joined with clsDL.VM.
    ''' </summary>
    Protected Sub grdViews_RowCommand(ByVal sender As Object, ByVal e As FineUI.GridCommandEventArgs) Handles grdViews.RowCommand
        Dim CmdName As String = e.CommandName
        Dim StrID As String
        Dim StrItemID As String
        Dim strItemName As String
        Dim STR As String

        StrID = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        STR = clsFineUI.Grid.GetRow(grdViews, e.RowIndex, clsDL.VM, True)

        StrItemID = ""
        strItemName = ""

        Select Case CmdName.ToLower
            Case "edit"
                Edit(StrID)
            Case "clone"
                Clone(StrID)
            Case "delete"
                Delete(StrID)
            Case "like"
                StrItemID = clsDL.MvField(STR, 1, clsDL.VM)
                strItemName = clsDL.MvField(STR, 3, clsDL.VM)
                clsLikes.Likes(StrItemID, ";", "People", strItemName, 0, "")
            Case "comment"
                StrItemID = clsDL.MvField(STR, 1, clsDL.VM)
                strItemName = clsDL.MvField(STR, 3, clsDL.VM)
                clsDL.SaveSetting("RecordID", StrItemID)
                clsDL.SaveSetting("RecordName", strItemName)
                frmComment.Hidden = False
            Case "dislike"
        End Select

    End Sub

    ''' <summary>
    ''' A double-click on a row opens it in the edit pane, the same as the Edit button with one row
    ''' selected.
    ''' </summary>
    Protected Sub grdViews_RowDoubleClick(ByVal sender As Object, ByVal e As FineUI.GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        Dim StrID As String

        StrID = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        Edit(StrID)
    End Sub

    ''' <summary>
    ''' Filters the grid to rows whose Institution equals the selected text.
    ''' </summary>
    Protected Sub cboGroupFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboGroupFilter.SelectedIndexChanged
        Dim strGroup As String = cboGroupFilter.SelectedText()

        clsPeople.ShowGrid(grdViews, "Institution", strGroup)
    End Sub

    Protected Sub grdViews_RowDataBound(ByVal sender As Object, ByVal e As FineUI.GridRowEventArgs) Handles grdViews.RowDataBound

    End Sub

    Protected Sub grdViews_Sort(ByVal sender As Object, ByVal e As FineUI.GridSortEventArgs) Handles grdViews.Sort

    End Sub


    ''' <summary>
    ''' Resets every detail field. The ID box gets the argument, which defaults to empty, so the
    ''' Clear() call in Read leaves it blank until a record is loaded.
    ''' </summary>
    Private Sub Clear(Optional ByVal strID As String = "")
        txtBID.Text = strID
        txtBTitle.Text = ""
        txtBFirstName.Text = ""
        txtBLastName.Text = ""
        txtBRole.Text = ""
        txtBInstitution.Text = ""
        txtBEmail.Text = ""
        txtBTelephone.Text = ""
        txtBMobileNo.Text = ""
        txtBFaxNo.Text = ""
        imgFaceImage.ImageUrl = ""
        txtBWebsite.Text = ""
        txtBRatePerHour.Text = ""
        txtBOvertimeRatePerHour.Text = ""
        txtAQualifications.Text = ""
        txtASkills.Text = ""
        chkSendNotifications.Checked = False
        txtBFullName.Text = ""
    End Sub

    ''' <summary>
    ''' Saves the id and action "edit", so a later Save updates this record instead of inserting
    ''' one. The form is cleared first, so with an empty strID it stays blank.
    ''' </summary>
    Private Sub Read(ByVal strID As String)
        clsDL.SaveSetting("id", strID)
        clsDL.SaveSetting("action", "edit")
        Call Clear()

        If Len(strID) = 0 Then Exit Sub

        Dim C As New clsPeople

        C.Read(strID)

        With C
            txtBID.Text = .ID.ToString
            txtBTitle.Text = .Title.ToString
            txtBFirstName.Text = .FirstName.ToString
            txtBLastName.Text = .LastName.ToString
            txtBRole.Text = .Role.ToString
            txtBInstitution.Text = .Institution.ToString
            txtBEmail.Text = .Email.ToString
            txtBTelephone.Text = .Telephone.ToString
            txtBMobileNo.Text = .MobileNo.ToString
            txtBFaxNo.Text = .FaxNo.ToString
            ' ResolveUrl turns an app-relative path such as "~/images/x.jpg" into one the browser
            ' can use.
            imgFaceImage.ImageUrl = Me.ResolveUrl(.FaceImage.ToString)
            txtBWebsite.Text = .Website.ToString
            ' Both rates are formatted for display. Save turns them back into numbers through
            ' ProperAmount and Val.
            txtBRatePerHour.Text = clsDL.MakeMoney(.RatePerHour.ToString, False)
            txtBOvertimeRatePerHour.Text = clsDL.MakeMoney(.OvertimeRatePerHour.ToString, False)
            txtAQualifications.Text = .Qualifications.ToString
            txtASkills.Text = .Skills.ToString
            ' SendNotifications is stored as "Y" or "N". Any other value shows as unchecked.
            chkSendNotifications.Checked = IIf(.SendNotifications = "Y", True, False)
            txtBFullName.Text = .FullName.ToString
        End With
    End Sub

    ''' <summary>
    ''' Insert versus update depends on the saved action. Only "edit" sets IsNew to False, while
    ''' "create", "clone" or an empty action leave clsPeople's default. After saving, the record is
    ''' reopened by P.ID and the grid is refreshed.
    ''' </summary>
    Private Sub Save()
        StrAction = LCase(clsDL.ReadSetting("action"))
        Dim P As New clsPeople

        With P
            If StrAction = "edit" Then
                .IsNew = False
            End If

            ' Val gives 0 for non-numeric text: "" becomes 0, and "-1" stays -1.
            .ID = Val(txtBID.Text)
            .Title = clsDL.ProperCase(txtBTitle.Text, "\")
            .FirstName = clsDL.ProperCase(txtBFirstName.Text, "\")
            .LastName = clsDL.ProperCase(txtBLastName.Text, "\")
            .Role = clsDL.ProperCase(txtBRole.Text, "\")
            .Institution = txtBInstitution.Text
            .Email = txtBEmail.Text
            ' Telephone, mobile and fax numbers each go through TelephoneMask with the same length
            ' of 10.
            .Telephone = clsDL.TelephoneMask(txtBTelephone.Text, 10)
            .MobileNo = clsDL.TelephoneMask(txtBMobileNo.Text, 10)
            .FaxNo = clsDL.TelephoneMask(txtBFaxNo.Text, 10)
            .FaceImage = imgFaceImage.ImageUrl
            .Website = txtBWebsite.Text
            .RatePerHour = Val(clsDL.ProperAmount(txtBRatePerHour.Text, False))
            .OvertimeRatePerHour = Val(clsDL.ProperAmount(txtBOvertimeRatePerHour.Text, False))
            .Qualifications = txtAQualifications.Text
            .Skills = txtASkills.Text
            .SendNotifications = IIf(chkSendNotifications.Checked, "Y", "N")
            .FullName = clsDL.ProperCase(txtBFullName.Text, "\")

            .Save()

        End With

        Edit(P.ID)
        Report()
    End Sub

    ''' <summary>
    ''' Both an institution from cboList and a chosen file are required. The file name is shown in
    ''' an alert before the import runs. The file contents are then passed as text with the
    ''' institution to ImportFile, and the grid is refreshed.
    ''' </summary>
    Private Sub btUpload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btUpload.Click
        Dim FILE_DATA As String
        Dim FILE_NAME As String = ""
        Dim institution As String = cboList.SelectedText

        If Len(institution) = 0 Then
            clsFineUI.MyAlert("Institution Error", "The Institution has not been specified. Please select one from the list.", "")
            Exit Sub
        End If

        If FileToUpload.HasFile = False Then
            clsFineUI.MyAlert("File Error", "The file to import has not been selected. Please select one from the list.", "")
            Exit Sub
        End If

        FILE_NAME = FileToUpload.PostedFile.FileName
        clsFineUI.MyAlert("Import People File", "You have selected to import a file." & vbCrLf & "Please ensure that this file meets the import requirements." & vbCrLf & vbCrLf & "File Name: " & Server.HtmlEncode(FILE_NAME), "")

        FILE_DATA = Files.File_Data(FileToUpload)
        clsPeople.ImportFile(institution, FILE_DATA)
        Report()
    End Sub

    ''' <summary>
    ''' Saves action "clone", plus the id when one is given, then reads the id back from settings. A
    ''' call with no argument therefore uses the last saved id.
    ''' </summary>
    Private Sub Clone(Optional ByVal StrID As String = "")
        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then clsDL.SaveSetting("id", StrID)

        StrID = clsDL.ReadSetting("id")

        Dim C As New clsPeople

        ' The loaded record gets ID -1 before saving, so clsPeople.Save receives it like a new
        ' record. Edit then opens C.ID, and Read saves action "edit", so the next form Save
        ' updates the copy.
        C.Read(StrID)
        C.ID = -1
        C.Save()

        Edit(C.ID)
        Report()
    End Sub
End Class
