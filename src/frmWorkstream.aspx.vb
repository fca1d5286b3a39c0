Imports Kimmo
Imports System.Web.UI

Partial Class frmWorkstream
    Inherits Page
    ''' <summary>
    ''' Toolbar buttons declared WithEvents so their Handles clauses fire. Page_Load creates them
    ''' again on every request, postbacks included, because dynamically added controls must exist
    ''' before their events can be raised.
    ''' </summary>
    Private WithEvents btSave As FineUI.Button
    Private WithEvents btEdit As FineUI.Button
    Private WithEvents btDelete As FineUI.SplitButton
    Private WithEvents btDelete1 As FineUI.Button
    Private WithEvents btClone As FineUI.Button
    Private WithEvents btClone1 As FineUI.Button
    Private WithEvents btReport As FineUI.Button
    Private WithEvents btExit As FineUI.Button
    Private WithEvents btSearch As FineUI.TriggerBox
    Private WithEvents btNew As FineUI.Button
    Private WithEvents btNew1 As FineUI.Button
    ''' <summary>
    ''' Record ID taken from the "id" query value. Several handlers later overwrite it with a grid
    ''' selection or the text in txtBID.
    ''' </summary>
    Dim StrID As String
    ''' <summary>
    ''' Lower-cased "action" query value. Page_Load dispatches on it, and Save reads its own copy
    ''' back from the stored settings.
    ''' </summary>
    Dim StrAction As String
    Dim StrSearchFor As String
    Private WithEvents FileToUpload As FineUI.FileUpload
    Private WithEvents btUpload As FineUI.Button
    ''' <summary>
    ''' OK and Cancel navigation scripts handed to clsFineUI.MyConfirmation when a delete is
    ''' confirmed.
    ''' </summary>
    Dim okScript, cancelScript As String
    Private WithEvents btLike As FineUI.Button
    Private WithEvents btDislike As FineUI.Button
    Private WithEvents btComment As FineUI.Button
    Private WithEvents btLike1 As FineUI.Button
    Private WithEvents btDislike1 As FineUI.Button
    Private WithEvents btComment1 As FineUI.Button
    Private WithEvents cmdApplyComment As FineUI.Button
    Private WithEvents cmdCancelComment As FineUI.Button
    Private WithEvents cboGroupFilter As FineUI.DropDownList
    ''' <summary>
    ''' Previous and Next step through the ID list that cboGroupFilter_SelectedIndexChanged stores
    ''' in the "Workstreams" setting. Both start disabled on a first load.
    ''' </summary>
    Private WithEvents btPreviousWorkstream As FineUI.Button
    Private WithEvents btNextWorkstream As FineUI.Button

    ''' <summary>
    ''' Builds the comment panel, left and center toolbars and the portfolio filter before anything
    ''' else, so postback events can bind to them. On a first load it resets the navigation settings
    ''' and fills the grid. It then dispatches on the "action" query value, including the three-step
    ''' delete flow: "delete", "deleterecords" or "deletefile" ask for confirmation, and "dc", "dsc"
    ''' or "df" carry out the delete.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        cmdApplyComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdApplyComment", "Add Comment", FineUI.Icon.Accept, "", "Add a comment")
        cmdCancelComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdCancelComment", "Cancel", FineUI.Icon.Cancel, "", "Cancel the comment")

        btNew = clsFineUI.ToolBar.AddButton(tblLeft, "buttNew", "New", , "~/images/newsomething16.gif", "Add a new record")
        btEdit = clsFineUI.ToolBar.AddButton(tblLeft, "buttEdit", "Edit", , "~/images/edit16.gif", "Edit record")
        btClone = clsFineUI.ToolBar.AddButton(tblLeft, "buttClone", "Clone", , "~/images/taborder16.gif", "Clone record")
        btDelete = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttDelete", "Delete", , "~/images/deletex16.gif", "Delete record")
        btReport = clsFineUI.ToolBar.AddButton(tblLeft, "buttReport", "Report", , "~/images/report16.gif", "View all records")
        clsFineUI.ToolBar.AddFill(tblLeft)
        clsFineUI.ToolBar.AddText(tblLeft, "pName", "Portfolio")
        cboGroupFilter = clsFineUI.ToolBar.AddDropDownList(tblLeft, "cboGroupFilter", "", False, 200, True, True)
        ' Fills the filter from the portfolio names in Workstream data. The stored "Portfolio"
        ' parameter read next is used to preselect it.
        clsFineUI.ComboBox.AddList(cboGroupFilter, clsWorkstream.PortfolioNameList(False, False, ";"), True, True)
        Dim StrValue = SQLCompact.GetParameter("Portfolio")

        btNew1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttNew1", "New", , "~/images/newsomething16.gif", "Add a new record")
        btSave = clsFineUI.ToolBar.AddButton(tblCenter, "buttSave", "Save", , "~/images/save16.gif", "Save record")
        btClone1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttClone1", "Clone", , "~/images/taborder16.gif", "Clone record")
        btDelete1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttDelete1", "Delete", , "~/images/deletex16.gif", "Delete record")

        btLike1 = clsFineUI.ToolBar.AddButton(tblCenter, "btLike1", "", , "~/images/like.gif", "I like")
        btComment1 = clsFineUI.ToolBar.AddButton(tblCenter, "btComment1", "", , "~/images/commentt16.gif", "Add a comment")
        clsFineUI.ToolBar.AddFill(tblCenter)
        btPreviousWorkstream = clsFineUI.ToolBar.AddButton(tblCenter, "btPreviousProject", "", FineUI.Icon.PreviousGreen, "", "View previous work stream")
        btNextWorkstream = clsFineUI.ToolBar.AddButton(tblCenter, "btNextProject", "", FineUI.Icon.NextGreen, "", "View next work stream")

        ' Save only validates SimpleForm1, so invalid entries there block the save postback.
        btSave.ValidateForms = New String() {"SimpleForm1"}
        StrAction = LCase(WebSite.GetQueryValue("action"))
        ' When clsDL.DeleteUnconfirmed returns True the action is blanked, so none of the Select
        ' Case branches below run for this request.
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")

        regLeft.Title = "Workstream"
        ' Postbacks do nothing here. The clicked control's handler does the work after this load
        ' has rebuilt the toolbars.
        If IsPostBack Then
        Else
            ' Clears the Previous/Next list and its position, so a fresh page load never resumes
            ' stepping through an older portfolio list.
            clsDL.ClearSetting("Workstreams")
            clsDL.ClearSetting("WorkstreamPos")
            clsDL.ClearSetting("WorkstreamCount")
            clsDL.ClearSetting("Portfolio")
            btPreviousWorkstream.Enabled = False
            btNextWorkstream.Enabled = False
            frmComment.Hidden = True

            If Len(StrID) > 0 Then clsDL.SaveSetting("ID", StrID)
            If Len(StrAction) > 0 Then clsDL.SaveSetting("Action", StrAction)
            ' A remembered portfolio filters the grid to that portfolio. Without one, Report lists
            ' every record.
            If Len(StrValue) > 0 Then
                cboGroupFilter.SelectedValue = StrValue

                clsWorkstream.ShowGrid(grdViews, "PortfolioName", StrValue)
            Else
                Report()
            End If

            ' StrAction is already lower-case, so each Case label must be lower-case to match.
            Select Case LCase(StrAction)
                Case "new"
                    ' The integer -1 becomes the text "-1" in txtBID. Save later turns it back
                    ' into ID -1 with Val.
                    Clear(-1, False)
                    regCenter.Title = "Add a new Workstream"

                Case "edit"
                    regCenter.Title = "Edit Workstream"
                    Edit(StrID)

                Case "report"
                    regCenter.Title = "Workstream"

                ' Second step of a single delete, reached from the confirmation's OK script. The
                ' stored Action tells DeleteRecords which branch to run, and the stored ID (from
                ' Delete or the query) names the record.
                Case "dc"
                    clsDL.SaveSetting("Action", "delete")
                    DeleteRecords()

                ' Confirmed multi-record delete. The stored ID holds the ";"-joined IDs that
                ' btDelete_Click saved.
                Case "dsc"
                    clsDL.SaveSetting("Action", "deleterecords")
                    DeleteRecords()

                Case "deletefile"
                    ' The OK script reloads the page with action=df and a fresh token from
                    ' clsDL.DeleteToken. The delete itself only happens on that second request.
                    okScript = "window.location.href='frmWorkstream.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmWorkstream.aspx?action=report';"
                    cancelScript = ""
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & System.Web.HttpUtility.HtmlEncode(StrID) & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                ' Confirmed file delete. DeleteRecords passes the stored ID to DeleteForFile as
                ' the file key.
                Case "df"
                    clsDL.SaveSetting("Action", "deletefile")
                    DeleteRecords()
                Case "deleterecords"
                    okScript = "window.location.href='frmWorkstream.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmWorkstream.aspx?action=report';"
                    cancelScript = ""
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "delete"
                    okScript = "window.location.href='frmWorkstream.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmWorkstream.aspx?action=report';"
                    cancelScript = ""

                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

                Case "exit"

                Case "search"
                    ' The search term arrives URL-encoded from btSearch_TriggerClick and filters
                    ' the grid on the Description column.
                    StrSearchFor = WebSite.GetQueryValue("searchfor")

                    clsWorkstream.ShowGrid(grdViews, "Description", StrSearchFor)

                Case "clone"
                    ' With an empty argument, Clone falls back to the "id" setting saved from the
                    ' query string earlier in this load.
                    Clone("")
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Marks the next Save as a create with ID -1 and blanks the form. IsNew is left unchanged
    ''' because the action is not "edit".
    ''' </summary>
    Private Sub btNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btNew.Click
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        Clear(-1)
    End Sub

    Private Sub btNew1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btNew1.Click
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        Clear(-1)
    End Sub

    Private Sub btReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btReport.Click
        Report()
    End Sub

    ''' <summary>
    ''' Stores the action and ID, then only asks for confirmation. The delete runs when OK navigates
    ''' to action=dc, which reads these settings back in DeleteRecords.
    ''' </summary>
    Public Sub Delete(ByVal StrID As String)
        clsDL.SaveSetting("action", "delete")
        clsDL.SaveSetting("id", StrID)
        okScript = "window.location.href='frmWorkstream.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmWorkstream.aspx?action=report';"
        cancelScript = ""
        clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
    End Sub

    ''' <summary>
    ''' Hides the comment panel and shows every record with no column filter.
    ''' </summary>
    Public Sub Report()
        regLeft.Title = "Workstream"
        frmComment.Hidden = True
        clsWorkstream.ShowGrid(grdViews, "", "")
    End Sub

    ''' <summary>
    ''' Callers all come here to open a record. Read also stores "edit" as the action, so a later
    ''' Save updates instead of inserting.
    ''' </summary>
    Private Sub Edit(ByVal StrID As String)
        regCenter.Title = "Edit Workstream"
        Read(StrID)

    End Sub
    ''' <summary>
    ''' Does the delete chosen by the stored "Action" setting, using the stored "ID" setting as a
    ''' single ID, a ";"-list of IDs or a file key. Any other action value deletes nothing.
    ''' Afterwards the grid is redrawn for the remembered portfolio.
    ''' </summary>
    Public Sub DeleteRecords()
        Dim i As Integer
        Dim c As Integer
        Dim ID As String
        ' These local variables shadow the page fields of the same name. Only the stored settings
        ' count here, not the query values read in Page_Load.
        Dim StrAction As String = clsDL.ReadSetting("Action")
        Dim StrID As String = clsDL.ReadSetting("ID")
        Dim Ary(-1) As String

        Select Case StrAction
            Case "delete"
                clsWorkstream.DeleteByID(StrID)
            Case "deleterecords"
                ' Splits the ";"-joined IDs into Ary. The loop below reads entries 1 through the
                ' count that StrParse returns.
                c = clsDL.StrParse(Ary, StrID, ";", -1)

                For i = 1 To c
                    ID = Ary(i)

                    clsWorkstream.DeleteByID(ID)
                Next
            Case "deletefile"
                clsWorkstream.DeleteForFile(StrID)
        End Select
        Dim StrValue = SQLCompact.GetParameter("Portfolio")
        clsWorkstream.ShowGrid(grdViews, "PortfolioName", StrValue)
    End Sub
    ''' <summary>
    ''' Rejects a blank or all-space term with a message. Otherwise it redirects, so the search runs
    ''' as a fresh page load through the "search" action.
    ''' </summary>
    Private Sub btSearch_TriggerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSearch.TriggerClick
        Dim StrSearchFor = Trim(btSearch.Text)

        If Len(StrSearchFor) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!")
            Return
        End If

        clsFineUI.GotoPage("frmWorkstream.aspx?action=search&searchfor=" & Server.UrlEncode(StrSearchFor), True)
    End Sub

    Private Sub cmdCancelComment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True

    End Sub

    ''' <summary>
    ''' Collects every selected row ID and joins them with ";". It then redirects to
    ''' action=deleterecords so the user confirms before the delete. With no selection it shows a
    ''' message and stops.
    ''' </summary>
    Private Sub btDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDelete.Click
        Dim lastIndex As Integer
        Dim strAllID As String
        Dim l As New List(Of String)
        l = clsFineUI.Grid.SelectedRowID(grdViews, ";")

        lastIndex = l.Count - 1

        If lastIndex < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.")
            Return
        Else
            strAllID = clsDL.ListToString(l, ";")

            clsDL.SaveSetting("action", "deleterecord")
            clsDL.SaveSetting("id", strAllID)
            clsFineUI.GotoPage("frmWorkstream.aspx?action=deleterecords&id=" & strAllID, True)
        End If
    End Sub

    ''' <summary>
    ''' Proceeds only when exactly one row is selected (lastIndex 0). No selection gives -1 and two
    ''' rows give 1, and both show the message.
    ''' </summary>
    Private Sub btEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btEdit.Click
        Dim lastIndex As Integer
        Dim l As New List(Of String)
        l = clsFineUI.Grid.SelectedRowID(grdViews, ";")

        lastIndex = l.Count - 1

        If lastIndex <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.")
            Return
        Else
            StrID = l.Item(0).ToString
            Edit(StrID)
        End If
    End Sub

    ''' <summary>
    ''' Deletes the record open in the center form, identified by txtBID. A blank ID is refused
    ''' before any confirmation appears.
    ''' </summary>
    Private Sub btDelete1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDelete1.Click
        StrID = txtBID.Text

        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.")
            Return
        Else
            Delete(StrID)
        End If
    End Sub
    Private Sub btSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSave.Click
        Save()
    End Sub

    Private Sub btExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btExit.Click
        clsFineUI.GotoPage("frmWorkstream.aspx?action=exit", True)
    End Sub

    ''' <summary>
    ''' Accepts one or more selected rows and passes their ";"-joined IDs to clsLikes.Likes with no
    ''' description.
    ''' </summary>
    Private Sub btLike_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btLike.Click
        Dim lastIndex As Integer
        Dim l As New List(Of String)
        l = clsFineUI.Grid.SelectedRowID(grdViews, ";")

        lastIndex = l.Count - 1
        If lastIndex < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.")
            Return
        Else
            StrID = clsDL.ListToString(l, ";")
            clsLikes.Likes(StrID, ";", "Workstream", "", 0, "")
        End If
    End Sub

    ''' <summary>
    ''' Likes the record open in the form, passing its ID and description.
    ''' </summary>
    Private Sub btLike1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btLike1.Click
        clsLikes.Likes(txtBID.Text, ";", "Workstream", txtBDescription.Text, 0, "")
    End Sub

    ''' <summary>
    ''' Posts the comment text for the record stored by the comment buttons in "RecordID" and
    ''' "RecordName", then hides the panel. CInt needs the stored ID to be numeric.
    ''' </summary>
    Private Sub cmdApplyComment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdApplyComment.Click
        Dim ID As String = clsDL.ReadSetting("RecordID")
        Dim Description As String = clsDL.ReadSetting("RecordName")
        If Len(ID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.")
            Return
        End If
        clsComments.Comments(txtAddComment.Text, "Workstream", CInt(ID), Description, 0, "")
        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' Needs exactly one selected row. It stores the row's ID, and field 3 of the selected grid row
    ''' as its name, so cmdApplyComment knows the target once the panel is shown.
    ''' </summary>
    Private Sub btComment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btComment.Click
        Dim lastIndex As Integer
        Dim l As New List(Of String)
        l = clsFineUI.Grid.SelectedRowID(grdViews, ";")

        lastIndex = l.Count - 1
        If lastIndex <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.")
            Return
        Else
            StrID = clsDL.ListToString(l, ";")
            clsDL.SaveSetting("RecordID", StrID)
            clsDL.SaveSetting("RecordName", clsDL.MvField(clsFineUI.Grid.GetRow(grdViews, grdViews.SelectedRowIndex, clsDL.VM, True), 3, clsDL.VM))
            frmComment.Hidden = False
        End If
    End Sub

    ''' <summary>
    ''' Targets the record open in the form, with no check on the ID. cmdApplyComment is the one
    ''' that refuses an empty stored ID.
    ''' </summary>
    Private Sub btComment1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btComment1.Click
        StrID = txtBID.Text
        clsDL.SaveSetting("RecordID", StrID)
        clsDL.SaveSetting("RecordName", txtBDescription.Text)
        frmComment.Hidden = False
    End Sub
    ''' <summary>
    ''' Same single-row rule as btEdit_Click: only exactly one selected row is cloned.
    ''' </summary>
    Private Sub btClone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btClone.Click
        Dim lastIndex As Integer
        Dim l As New List(Of String)
        l = clsFineUI.Grid.SelectedRowID(grdViews, ";")

        lastIndex = l.Count - 1
        If lastIndex <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.")
            Return
        Else
            StrID = l.Item(0).ToString
            Clone(StrID)
        End If
    End Sub

    Private Sub btClone1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btClone1.Click
        Clone(txtBID.Text)
    End Sub
    ''' <summary>
    ''' Only records the new page index.
    ''' </summary>
    Protected Sub grdViews_PageIndexChange(ByVal sender As Object, ByVal e As FineUI.GridPageEventArgs) Handles grdViews.PageIndexChange
        grdViews.PageIndex = e.NewPageIndex
    End Sub

    ''' <summary>
    ''' The grid row's ID (column 0) drives edit, clone and delete. Like and comment instead take
    ''' fields 1 and 3 of the whole row text split on clsDL.VM. "dislike" is matched but does
    ''' nothing.
    ''' </summary>
    Protected Sub grdViews_RowCommand(ByVal sender As Object, ByVal e As FineUI.GridCommandEventArgs) Handles grdViews.RowCommand
        Dim command As String = e.CommandName
        Dim ID, like_id, like_name, Line As String
        ID = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        Line = clsFineUI.Grid.GetRow(grdViews, e.RowIndex, clsDL.VM, True)

        like_id = ""
        like_name = ""

        Select Case command.ToLower
            Case "edit"
                Edit(ID)

            Case "clone"
                Clone(ID)

            Case "delete"
                Delete(ID)

            Case "like"
                like_id = clsDL.MvField(Line, 1, clsDL.VM)
                like_name = clsDL.MvField(Line, 3, clsDL.VM)
                clsLikes.Likes(like_id, ";", "Workstream", like_name, 0, "")

            Case "comment"
                like_id = clsDL.MvField(Line, 1, clsDL.VM)
                like_name = clsDL.MvField(Line, 3, clsDL.VM)
                clsDL.SaveSetting("RecordID", like_id)
                clsDL.SaveSetting("RecordName", like_name)
                frmComment.Hidden = False

            Case "dislike"
        End Select
    End Sub

    Protected Sub grdViews_RowDoubleClick(ByVal sender As Object, ByVal e As FineUI.GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        Dim ID As String
        ID = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        Edit(ID)
    End Sub

    Protected Sub grdViews_RowDataBound(ByVal sender As Object, ByVal e As FineUI.GridRowEventArgs) Handles grdViews.RowDataBound
    End Sub

    Protected Sub grdViews_Sort(ByVal sender As Object, ByVal e As FineUI.GridSortEventArgs) Handles grdViews.Sort
    End Sub
    ''' <summary>
    ''' Rebinds the three combo boxes from current portfolio and people lists and blanks every
    ''' field. txtBID gets strID and the date gets today. bClearDate True leaves the date empty
    ''' instead.
    ''' </summary>
    Private Sub Clear(Optional ByVal strID As String = "", Optional ByVal bClearDate As Boolean = False)
        clsFineUI.ComboBox.BindToList(cboPortfolioName, clsPortfolio.DescriptionList(False, False, ";"), True)
        clsFineUI.ComboBox.BindToList(cboByPersonName, clsPeople.FullNameList(False, False, ";"), True)
        clsFineUI.ComboBox.BindToList(cboForPersonName, clsPeople.FullNameList(False, False, ";"), True)

        Me.txtBID.Text = strID
        txtBDescription.Text = ""
        txtBStakeholder.Text = ""
        txtBProjectType.Text = ""
        Me.dpkReportingDate.SelectedDate = Today.Date
        If bClearDate = True Then Me.dpkReportingDate.SelectedDate = Nothing

        txtBByPersonID.Text = ""
        cboByPersonName.SelectedValue = ""
        txtBForPersonID.Text = ""
        cboForPersonName.SelectedValue = ""
        chkTimeSheets.Checked = False
        chkExpenditure.Checked = False

        Me.txtBPortfolioID.Text = ""
    End Sub

    ''' <summary>
    ''' Stores the ID and "edit" action first, so a Save after viewing updates this record. Clear
    ''' runs before loading so the form never keeps values from a previous record. An empty ID stops
    ''' with a blank form.
    ''' </summary>
    Private Sub Read(ByVal strID As String)
        clsDL.SaveSetting("id", strID)
        clsDL.SaveSetting("action", "edit")
        Clear("", False)

        If Len(strID) = 0 Then Return

        Dim c As New clsWorkstream
        c.Read(strID)

        With c
            Me.txtBID.Text = .ID.ToString
            txtBDescription.Text = .Description.ToString
            txtBStakeholder.Text = .Stakeholder.ToString
            txtBProjectType.Text = .ProjectType.ToString
            ' A missing or non-date ReportingDate leaves the picker empty instead of failing.
            Me.dpkReportingDate.SelectedDate = IIf(IsDate(.ReportingDate), .ReportingDate, Nothing)

            txtBByPersonID.Text = .ByPersonID.ToString
            cboByPersonName.SelectedValue = .ByPersonName.ToString
            txtBForPersonID.Text = .ForPersonID.ToString
            cboForPersonName.SelectedValue = .ForPersonName.ToString
            ' The checkboxes store "Y" and "N". Any value other than "Y" leaves a box unchecked.
            chkTimeSheets.Checked = IIf(.TimeSheets = "Y", True, False)
            chkExpenditure.Checked = IIf(.Expenditure = "Y", True, False)
            cboPortfolioName.SelectedValue = .PortfolioName
            Me.txtBPortfolioID.Text = CStr(.PortfolioID)
        End With
    End Sub
    ''' <summary>
    ''' Builds a clsWorkstream from the form. It is only marked as existing when the stored action
    ''' is "edit", so after New or Clone the save runs as a new record. The record is then reopened
    ''' with the ID c holds after saving, and the grid is redrawn for the selected portfolio.
    ''' </summary>
    Private Sub Save()
        StrAction = LCase(clsDL.ReadSetting("action"))
        Dim c As New clsWorkstream
        With c
            If StrAction = "edit" Then .IsNew = False
            ' Val gives 0 for a blank ID and -1 for the "-1" that Clear sets on New.
            .ID = Val(Me.txtBID.Text)
            .Description = clsDL.ProperCase(Me.txtBDescription.Text, "\")
            .Stakeholder = clsDL.ProperCase(Me.txtBStakeholder.Text, "\")
            .ProjectType = Me.txtBProjectType.Text
            .ReportingDate = IIf(IsDate(Me.dpkReportingDate.SelectedDate), Me.dpkReportingDate.SelectedDate, Nothing)

            ' Person and portfolio IDs are looked up from the chosen display names. A name with no
            ' match becomes 0 through Val.
            .ByPersonID = Val(clsPeople.IDByFullName(Me.cboByPersonName.SelectedValue))
            .ByPersonName = Me.cboByPersonName.SelectedValue
            .ForPersonID = Val(clsPeople.IDByFullName(Me.cboForPersonName.SelectedValue))
            .ForPersonName = Me.cboForPersonName.SelectedValue
            .TimeSheets = IIf(Me.chkTimeSheets.Checked = True, "Y", "N")
            .Expenditure = IIf(Me.chkExpenditure.Checked = True, "Y", "N")

            .PortfolioID = Val(clsPortfolio.IDByDescription(Me.cboPortfolioName.SelectedValue))
            .PortfolioName = Me.cboPortfolioName.SelectedValue
            ' The field list limits what Save writes. ReportingDate is flagged as the only date
            ' column.
            .FieldsToUpdate = "ID,Description,Stakeholder,ProjectType,ReportingDate,ByPersonID,ByPersonName,ForPersonID,ForPersonName,TimeSheets,Expenditure,PortfolioID,PortfolioName"
            .DateFields = "ReportingDate"
            .Save()

        End With

        Edit(CStr(c.ID))
        clsWorkstream.ShowGrid(grdViews, "PortfolioName", cboPortfolioName.SelectedValue)
    End Sub
    ''' <summary>
    ''' Stops with an alert if no file was picked. Otherwise it shows the file name, reads the
    ''' upload's contents and imports them under the file name without its extension. The grid is
    ''' then redrawn as a full report.
    ''' </summary>
    Private Sub btUpload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btUpload.Click
        Dim FileName As String = ""
        Dim file = FileToUpload
        Dim SupportingTextFromFile As String

        If Not file.HasFile Then
            clsFineUI.MyAlert("File Error", "The file to import has not been selected. Please select one from the list.", "")
            Return
        Else
            FileName = file.PostedFile.FileName
            ' The alert is only queued for the browser, so the import below runs in the same
            ' request without waiting for the user.
            clsFineUI.MyAlert("Import Workstream File", "You have selected to import a file." & vbCrLf & "Please ensure that this file meets the import requirements." & vbCrLf & vbCrLf & "File Name: " & FileName, "")
        End If
        SupportingTextFromFile = Files.File_Data(FileToUpload)


        clsWorkstream.ImportFile(Files.File_Token(FileName, Files.FileTokenType.FilenameWithNoExt, "\", False), SupportingTextFromFile)
        Report()
    End Sub

    ''' <summary>
    ''' Stores "clone" as the action and uses the passed ID, or else the stored "id" setting. It
    ''' loads that record, sets its ID to -1 and saves it as a copy. The copy is then opened for
    ''' editing, and the grid is filtered to its portfolio.
    ''' </summary>
    Private Sub Clone(Optional ByVal StrID As String = "")
        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then clsDL.SaveSetting("id", StrID)

        StrID = clsDL.ReadSetting("id")

        Dim c As New clsWorkstream
        c.Read(StrID)
        c.ID = -1
        c.Save()

        Edit(CStr(c.ID))
        clsWorkstream.ShowGrid(grdViews, "PortfolioName", c.PortfolioName)
    End Sub


    ''' <summary>
    ''' Filters the grid to the chosen portfolio and remembers it as the "Portfolio" parameter for
    ''' later loads. The "---Select---" entry does nothing.
    ''' </summary>
    Private Sub cboGroupFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboGroupFilter.SelectedIndexChanged
        Dim StrValue = cboGroupFilter.SelectedValue

        If StrValue = "---Select---" Then Return
        SQLCompact.SetParameter("Portfolio", StrValue)

        clsWorkstream.ShowGrid(grdViews, "PortfolioName", StrValue)

        ' Reselecting the same portfolio (case-insensitive) keeps the current Previous/Next list
        ' and position.
        If clsDL.ReadSetting("Portfolio").ToLower() = cboGroupFilter.SelectedValue.ToLower() Then Return

        ' Loads the portfolio's IDs ordered by Description, with single quotes doubled inside the
        ' literal. Five IDs give a stored WorkstreamCount of 4, which is the last valid index.
        Dim l As List(Of String) = SQLCompact.TableDistinctList("select ID from Workstream where PortfolioName = '" & Replace(StrValue, "'", "''") & "' order by Description;", "ID", "{0}", False, False, ";")
        Dim StrAllId As String = clsDL.ListToString(l, ";")

        clsDL.SaveSetting("Workstreams", StrAllId)
        clsDL.SaveSetting("WorkstreamPos", "0")
        clsDL.SaveSetting("WorkstreamCount", CStr(l.Count - 1))

        clsDL.SaveSetting("Portfolio", StrValue)

        btPreviousWorkstream.Enabled = False
        btNextWorkstream.Enabled = True
        Edit(l.Item(0))
    End Sub

    ''' <summary>
    ''' Saves the open record, then moves one step back in the stored list. From position 0 the new
    ''' position -1 is clamped to 0 and Previous is disabled. From position 2 it moves to 1 and
    ''' Previous stays enabled.
    ''' </summary>
    Private Sub btPreviousWorkstream_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btPreviousWorkstream.Click
        Save()

        Dim StrAllID As String = clsDL.ReadSetting("Workstreams")
        Dim Pos As Integer = Val(clsDL.ReadSetting("WorkstreamPos"))
        Dim TotalCount As Integer = Val(clsDL.ReadSetting("WorkstreamCount"))
        Dim l As List(Of String) = clsDL.MvToList(StrAllID, ";")
        Pos = Pos - 1

        If Pos < 0 Then
            btPreviousWorkstream.Enabled = False
            Pos = 0
        Else
            btPreviousWorkstream.Enabled = True
        End If

        clsDL.SaveSetting("WorkstreamPos", Pos.ToString)
        btNextWorkstream.Enabled = True
        Edit(l.Item(Pos))
    End Sub

    ''' <summary>
    ''' Saves the open record, then moves one step forward. WorkstreamCount holds the last index:
    ''' with 3 IDs it is 2, so from position 1 the step reaches 2, Next is disabled and the third ID
    ''' opens.
    ''' </summary>
    Private Sub btNextWorkstream_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btNextWorkstream.Click
        Save()

        Dim StrAllID As String = clsDL.ReadSetting("Workstreams")
        Dim Pos As Integer = Val(clsDL.ReadSetting("WorkstreamPos"))
        Dim TotalCount As Integer = Val(clsDL.ReadSetting("WorkstreamCount"))
        Dim l As List(Of String) = clsDL.MvToList(StrAllID, ";")

        Pos = Pos + 1

        If Pos >= TotalCount Then
            btNextWorkstream.Enabled = False
            Pos = TotalCount
        Else
            btNextWorkstream.Enabled = True
        End If

        clsDL.SaveSetting("WorkstreamPos", Pos.ToString)
        btPreviousWorkstream.Enabled = True
        Edit(l.Item(Pos))
    End Sub
End Class
