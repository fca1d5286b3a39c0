Imports Kimmo

''' <summary>
''' Page for GIS project records. The left region holds a grid of all records, and the center form
''' edits one record. State between requests is kept with clsDL.SaveSetting and clsDL.ReadSetting
''' under the keys "action", "id", "RecordID" and "RecordName". The delete handling in Page_Load
''' reads these settings back after each redirect.
''' </summary>
Public Class frmGISProjects
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Toolbar controls wired through WithEvents, so their Handles clauses fire once Page_Load has
    ''' assigned them. Left-toolbar buttons act on the rows selected in grdViews. The "1"-suffixed
    ''' center buttons act on the record shown in the form, identified by txtBID.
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
    ''' Filled from the query string on every request. StrSearchFor is only read for the "search"
    ''' action.
    ''' </summary>
    Private StrID As String
    Private StrAction As String
    Private StrSearchFor As String

    Private WithEvents FileToUpload As FineUI.FileUpload
    Private WithEvents btUpload As FineUI.Button

    ''' <summary>
    ''' Only Delete writes these fields. Page_Load declares locals with the same names, which shadow
    ''' them inside that method.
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
    Private WithEvents cmdDefault As FineUI.Button

    ''' <summary>
    ''' Rebuilds both toolbars on every request, postbacks included, and before the IsPostBack exit.
    ''' Dynamic FineUI controls must exist again on postback for their Click handlers to be raised.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim okScript As String
        Dim cancelScript As String

        cmdApplyComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdApplyComment", "Add Comment", FineUI.Icon.Accept, "", "Add a comment")
        cmdCancelComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdCancelComment", "Cancel", FineUI.Icon.Cancel, "", "Cancel the comment")

        btNew = clsFineUI.ToolBar.AddButton(tblLeft, "buttNew", "New", , "~/images/NewSomething16.gif", "Add a new record")
        btEdit = clsFineUI.ToolBar.AddButton(tblLeft, "buttEdit", "Edit", , "~/images/Edit16.gif", "Edit record")
        btClone = clsFineUI.ToolBar.AddButton(tblLeft, "buttClone", "Clone", , "~/images/TabOrder16.gif", "Clone record")
        btDelete = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttDelete", "Delete", , "~/images/deletex16.gif", "Delete record")
        btReport = clsFineUI.ToolBar.AddButton(tblLeft, "buttReport", "Report", , "~/images/report16.gif", "View all records")
        btPrint = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttPrint", "Print", , "~/images/print.gif", "Print All Records", "frmReports.aspx?report=gisprojects")
        clsFineUI.ToolBar.AddFill(tblLeft)
        btSearch = clsFineUI.ToolBar.AddTriggerBox(tblLeft, "btSearch", "Search", , FineUI.TriggerIcon.Search, "Search for records")

        btNew1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttNew1", "New", , "~/images/NewSomething16.gif", "Add a new record")
        btSave = clsFineUI.ToolBar.AddButton(tblCenter, "buttSave", "Save", , "~/images/save16.gif", "Save record")
        btClone1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttClone1", "Clone", , "~/images/TabOrder16.gif", "Clone record")
        btDelete1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttDelete1", "Delete", , "~/images/deletex16.gif", "Delete record")
        cmdDefault = clsFineUI.ToolBar.AddButton(tblCenter, "cmdDefault", "Default", FineUI.Icon.BulletPurple, "", "Set default project properties")
        btLike1 = clsFineUI.ToolBar.AddButton(tblCenter, "btLike1", "", , "~/images/like.gif", "I like")
        btComment1 = clsFineUI.ToolBar.AddButton(tblCenter, "btComment1", "", , "~/images/commentt16.gif", "Add a comment")

        ' FineUI checks the validators in SimpleForm1 before posting back for Save or Default, so
        ' an invalid form never reaches Save().
        btSave.ValidateForms = New String() {"SimpleForm1"}
        cmdDefault.ValidateForms = New String() {"SimpleForm1"}

        ' When clsDL.DeleteUnconfirmed returns True for this action, the action is blanked. No
        ' branch of the Select below then runs, and the page only shows the grid loaded by Report.
        StrAction = LCase(WebSite.GetQueryValue("action"))
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")

        regLeft.Title = "GIS Projects"

        ' Postbacks stop here. The button handlers then work from the stored settings rather than
        ' the query string.
        If IsPostBack Then Exit Sub

        frmComment.Hidden = True

        ' The id and action are stored only when present in the URL. A request without them keeps
        ' the previous values, which DeleteRecords, Save and Clone read later.
        If Len(StrID) > 0 Then
            clsDL.SaveSetting("ID", StrID)
        End If

        If Len(StrAction) > 0 Then
            clsDL.SaveSetting("Action", StrAction)
        End If

        ' The unfiltered grid is bound first on every initial request. The "search" branch rebinds
        ' it with a filter afterwards.
        Report()

        ' Deletes take two requests. Worked case: action=delete&id=7 stores ID 7 and shows a
        ' confirmation. Yes loads action=dc&token=..., which carries no id, so Action becomes
        ' "delete" and DeleteRecords deletes the stored ID 7. The pairs are delete→dc,
        ' deleterecords→dsc and deletefile→df.
        Select Case LCase(StrAction)
            Case "new"
                regCenter.Title = "Add New GIS Projects"
                ' -1 in txtBID marks a record that has not been saved yet. Save passes it to the
                ' object through Val.
                Clear("-1")

            Case "edit"
                regCenter.Title = "Edit GIS Projects"
                Edit(StrID)

            Case "report"
                regCenter.Title = "GIS Projects"

            ' Confirmed single-record delete. It rewrites Action to the exact value DeleteRecords
            ' switches on.
            Case "dc"
                clsDL.SaveSetting("Action", "delete")
                DeleteRecords()

            ' Confirmed multi-record delete. The stored ID holds the ";"-joined list from
            ' btDelete.
            Case "dsc"
                clsDL.SaveSetting("Action", "deleterecords")
                DeleteRecords()

            Case "deletefile"
                okScript = "window.location.href='frmGISProjects.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmGISProjects.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & StrID & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

            ' Confirmed delete of all records for a file. The stored ID is passed to DeleteForFile
            ' as the file identifier.
            Case "df"
                clsDL.SaveSetting("Action", "deletefile")
                DeleteRecords()

            Case "deleterecords"
                okScript = "window.location.href='frmGISProjects.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmGISProjects.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

            Case "delete"
                okScript = "window.location.href='frmGISProjects.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmGISProjects.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

            ' Shows only the grid that Report already bound.
            Case "exit"

            ' Rebinds the grid filtered on the ProjectName column with the text that btSearch put
            ' in the URL.
            Case "search"
                StrSearchFor = WebSite.GetQueryValue("searchfor")
                clsGISProjects.ShowGrid(grdViews, "ProjectName", StrSearchFor)

            ' Called with no argument, so Clone falls back to the "id" setting stored above from
            ' the query string.
            Case "clone"
                Clone()

        End Select
    End Sub

    ''' <summary>
    ''' Stores action "create" and id -1. Save sets IsNew to False only when the stored action is
    ''' "edit", so a later Save leaves IsNew untouched for this record.
    ''' </summary>
    Private Sub btNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btNew.Click
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        Clear(CStr(-1))
    End Sub

    ''' <summary>
    ''' Same steps as btNew, for the button on the center toolbar.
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
    ''' Stores the single ID, then asks for confirmation. Yes redirects to action=dc, which resets
    ''' Action to "delete" and deletes the ID stored here.
    ''' </summary>
    Public Sub Delete(ByVal StrID As String)
        clsDL.SaveSetting("action", "delete")
        clsDL.SaveSetting("id", StrID)
        okScript = "window.location.href='frmGISProjects.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmGISProjects.aspx?action=report';"
        cancelScript = ""
        clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
    End Sub

    ''' <summary>
    ''' Hides the comment panel and rebinds the grid with no filter. Every change (save, clone,
    ''' delete, import) ends here so the grid shows current data.
    ''' </summary>
    Public Sub Report()
        regLeft.Title = "GIS Projects"

        'Adjust grid
        regLeft.Title = "GIS Projects"
        frmComment.Hidden = True
        clsGISProjects.ShowGrid(grdViews, "", "")
    End Sub

    ''' <summary>
    ''' Read also stores id and action "edit", so a Save after this updates the record instead of
    ''' treating it as new.
    ''' </summary>
    Private Sub Edit(ByVal StrID As String)
        regCenter.Title = "Edit GIS Projects"
        Read(StrID)
    End Sub

    ''' <summary>
    ''' The Select compares the stored Action case-sensitively against "delete", "deleterecords" and
    ''' "deletefile". Any other value deletes nothing but still refreshes the grid.
    ''' </summary>
    Public Sub DeleteRecords()
        Dim Action As String
        Dim ID As String
        Dim i As Integer
        Dim n As Integer
        Dim IDs As String()

        Action = clsDL.ReadSetting("Action")
        ID = clsDL.ReadSetting("ID")

        ' Starts with an empty array for StrParse to fill. The loop reads IDs(1) through IDs(n),
        ' and when n is 0 it does not run.
        ReDim IDs(-1)

        Select Case Action
            Case "delete"
                clsGISProjects.DeleteByID(ID)
            Case "deleterecords"
                n = clsDL.StrParse(IDs, ID, ";")
                For i = 1 To n
                    clsGISProjects.DeleteByID(IDs(i))
                Next
            Case "deletefile"
                clsGISProjects.DeleteForFile(ID)

        End Select

        Report()
    End Sub

    ''' <summary>
    ''' Blank or all-space input shows a message and stays on the page. Otherwise the page redirects
    ''' so the "search" case runs on a fresh GET. For example, "Lake Park" becomes
    ''' searchfor=Lake+Park through Server.UrlEncode.
    ''' </summary>
    Private Sub btSearch_TriggerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSearch.TriggerClick
        Dim X As String

        X = Trim(btSearch.Text)
        If Len(X) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!", FineUI.MessageBoxIcon.Information, "")
            Exit Sub
        End If
        clsFineUI.GotoPage("frmGISProjects.aspx?action=search&searchfor=" & Server.UrlEncode(X), True)
    End Sub

    ''' <summary>
    ''' Hides the panel without saving. The stored RecordID and RecordName are left as they were.
    ''' </summary>
    Private Sub cmdCancelComment_Click(sender As Object, e As EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' iCount is the selection count minus one, so a negative value means no row is selected. With
    ''' rows 4 and 9 selected, the redirect is action=deleterecords&amp;id=4;9. Page_Load then
    ''' stores that id and action and shows the confirmation, whose Yes leads to "dsc".
    ''' </summary>
    Private Sub btDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDelete.Click
        Dim StrIDs As String
        Dim iCount As Integer
        Dim sl As New List(Of String)

        sl = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        iCount = sl.Count - 1

        If iCount < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.")
            Exit Sub
        End If

        StrIDs = clsDL.ListToString(sl, ";")
        clsDL.SaveSetting("action", "deleterecord")
        clsDL.SaveSetting("id", StrIDs)
        clsFineUI.GotoPage("frmGISProjects.aspx?action=deleterecords&id=" & StrIDs, True)
    End Sub

    ''' <summary>
    ''' iCount &lt;&gt; 0 accepts exactly one selected row. Selecting none, or two or more, both
    ''' show the message.
    ''' </summary>
    Private Sub btEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btEdit.Click
        Dim sl As New List(Of String)
        Dim iCount As Integer

        sl = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        iCount = sl.Count - 1

        If iCount <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.")
            Exit Sub
        End If

        StrID = sl.Item(0).ToString

        Edit(StrID)

    End Sub

    ''' <summary>
    ''' An empty txtBID means no record is loaded in the form, so there is nothing to delete.
    ''' </summary>
    Private Sub btDelete1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDelete1.Click
        StrID = txtBID.Text
        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.", FineUI.MessageBoxIcon.Information, "")
            Exit Sub
        End If
        Delete(StrID)
    End Sub

    Private Sub btSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSave.Click
        Save()
    End Sub

    Private Sub btExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btExit.Click
        clsFineUI.GotoPage("frmGISProjects.aspx?action=exit", True)
    End Sub

    ''' <summary>
    ''' Every selected ID is joined with ";" and passed to clsLikes.Likes with that separator, under
    ''' the "GIS Projects" key.
    ''' </summary>
    Private Sub btLike_Click(sender As Object, e As EventArgs) Handles btLike.Click
        Dim sl As New List(Of String)
        Dim iCount As Integer

        sl = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        iCount = sl.Count - 1

        If iCount < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.")
            Exit Sub
        End If

        StrID = clsDL.ListToString(sl, ";")
        clsLikes.Likes(StrID, ";", "GIS Projects")
    End Sub

    ''' <summary>
    ''' Likes the record in the form, passing its ID and project name. The ID is not checked here
    ''' for being empty.
    ''' </summary>
    Private Sub btLike1_Click(sender As Object, e As EventArgs) Handles btLike1.Click
        clsLikes.Likes(txtBID.Text, ";", "GIS Projects", txtBProjectName.Text, 0, "")
    End Sub

    ''' <summary>
    ''' Reads the RecordID and RecordName stored by btComment, btComment1 or the grid's "comment"
    ''' command. CInt throws if RecordID is not a whole number. Comments use the key "GIS_Projects",
    ''' while likes use "GIS Projects".
    ''' </summary>
    Private Sub cmdApplyComment_Click(sender As Object, e As EventArgs) Handles cmdApplyComment.Click
        Dim RecordID As String
        Dim RecordName As String

        RecordID = clsDL.ReadSetting("RecordID")
        RecordName = clsDL.ReadSetting("RecordName")
        If Len(RecordID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.")
            Exit Sub
        End If
        clsComments.Comments(txtAddComment.Text _
            , "GIS_Projects" _
            , CInt(RecordID) _
            , RecordName _
            , 0 _
            , "")

        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' Exactly one selected row is required, so RecordID never holds a ";" list.
    ''' </summary>
    Private Sub btComment_Click(sender As Object, e As EventArgs) Handles btComment.Click
        Dim sl As New List(Of String)
        Dim iCount As Integer

        sl = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        iCount = sl.Count - 1

        If iCount <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.")
            Exit Sub
        End If

        StrID = clsDL.ListToString(sl, ";")
        clsDL.SaveSetting("RecordID", StrID)
        ' GetRow returns the row's values joined by clsDL.VM. Field 2 is the same field the grid's
        ' "comment" command uses as the record name.
        clsDL.SaveSetting("RecordName", clsDL.MvField(clsFineUI.Grid.GetRow(grdViews, grdViews.SelectedRowIndex, clsDL.VM, True), 2, clsDL.VM))
        frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' Uses the form's record without checking it. An empty ID is caught later by cmdApplyComment.
    ''' </summary>
    Private Sub btComment1_Click(sender As Object, e As EventArgs) Handles btComment1.Click
        StrID = txtBID.Text
        clsDL.SaveSetting("RecordID", StrID)
        clsDL.SaveSetting("RecordName", txtBProjectName.Text)
        frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' Cloning from the grid needs exactly one selected row, by the same iCount &lt;&gt; 0 test as
    ''' btEdit.
    ''' </summary>
    Private Sub btClone_Click(sender As Object, e As EventArgs) Handles btClone.Click
        Dim sl As New List(Of String)
        Dim iCount As Integer

        sl = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        iCount = sl.Count - 1

        If iCount <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.")
            Exit Sub
        End If

        StrID = sl.Item(0).ToString

        Clone(StrID)

    End Sub

    ''' <summary>
    ''' If txtBID is empty, Clone falls back to the stored "id" setting.
    ''' </summary>
    Private Sub btClone1_Click(sender As Object, e As EventArgs) Handles btClone1.Click
        Clone(txtBID.Text)
    End Sub

    ''' <summary>
    ''' Storing the page number FineUI reports makes the grid show that page.
    ''' </summary>
    Protected Sub grdViews_PageIndexChange(sender As Object, e As FineUI.GridPageEventArgs) Handles grdViews.PageIndexChange
        grdViews.PageIndex = e.NewPageIndex
    End Sub

    ''' <summary>
    ''' RecordID comes from the grid's row ID. Rec holds the row's values joined by clsDL.VM, and
    ''' the like and comment commands take field 1 as the ID and field 2 as the name.
    ''' </summary>
    Protected Sub grdViews_RowCommand(sender As Object, e As FineUI.GridCommandEventArgs) Handles grdViews.RowCommand
        Dim sCmd As String = e.CommandName

        Dim RecordID As String
        Dim ItemName As String

        Dim Rec As String
        Dim ItemID As String

        RecordID = clsFineUI.Grid.RowID(grdViews, e.RowIndex)
        Rec = clsFineUI.Grid.GetRow(grdViews, e.RowIndex, clsDL.VM, True)

        ItemID = ""
        ItemName = ""

        Select Case sCmd.ToLower()
            Case "edit"
                Edit(RecordID)

            Case "clone"
                Clone(RecordID)

            Case "delete"
                Delete(RecordID)

            Case "like"
                ItemID = clsDL.MvField(Rec, 1)
                ItemName = clsDL.MvField(Rec, 2)
                clsLikes.Likes(ItemID, ";", "GIS Projects", ItemName)

            ' Stores the target record and opens the comment panel. cmdApplyComment saves the
            ' comment later.
            Case "comment"
                ItemID = clsDL.MvField(Rec, 1)
                ItemName = clsDL.MvField(Rec, 2)

                clsDL.SaveSetting("RecordID", ItemID)
                clsDL.SaveSetting("RecordName", ItemName)
                frmComment.Hidden = False

            Case "dislike"

        End Select
    End Sub

    ''' <summary>
    ''' A double-click opens the row in the form, just as the "edit" command does.
    ''' </summary>
    Protected Sub grdViews_RowDoubleClick(ByVal sender As Object, ByVal e As FineUI.GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        Dim RecordID As String

        RecordID = clsFineUI.Grid.RowID(grdViews, e.RowIndex)

        Edit(RecordID)
    End Sub

    Protected Sub grdViews_RowDataBound(ByVal sender As Object, ByVal e As FineUI.GridRowEventArgs) Handles grdViews.RowDataBound
    End Sub

    Protected Sub grdViews_Sort(ByVal sender As Object, ByVal e As FineUI.GridSortEventArgs) Handles grdViews.Sort
    End Sub

    ''' <summary>
    ''' Reloads the combo lists first so the empty selections below apply to fresh items. Every
    ''' field is reset except Tilt, which is set to "0". Read calls this with no argument, which
    ''' leaves txtBID blank until the record fills it.
    ''' </summary>
    Private Sub Clear(Optional ByVal strID As String = "")
        LoadComboBoxes()

        txtBID.Text = strID
        txtBProjectName.Text = ""
        cboMapType.SelectedValue = ""
        chkDisableClear.Checked = False
        chkDisableDefaultUI.Checked = False
        chkDisableDoubleClickZoom.Checked = False
        chkDisableKeyboardShortCuts.Checked = False
        chkDraggable.Checked = False
        chkEnableMapTypeControl.Checked = False
        cboMapTypeControlPosition.SelectedValue = ""
        cboMapTypeControlStyle.SelectedValue = ""
        chkEnableOverviewMapControl.Checked = False
        chkOverviewMapControlOpen.Checked = False
        chkEnablePanControl.Checked = False
        cboPanControlPosition.SelectedValue = ""
        chkEnableReverseGeocoding.Checked = False
        chkEnableRotateControl.Checked = False
        cboRotateControlPosition.SelectedValue = ""
        chkEnableScaleControl.Checked = False
        cboScaleControlPosition.SelectedValue = ""
        cboScaleControlStype.SelectedValue = ""
        chkEnableScrollWheelZoom.Checked = False
        chkEnableStreetViewControl.Checked = False
        cboStreetViewPosition.SelectedValue = ""
        chkEnableZoomControl.Checked = False
        cboZoomControlPosition.SelectedValue = ""
        cboZoomControlStyle.SelectedValue = ""
        cboNavigationControlPosition.SelectedValue = ""
        cboNavigationControlStyle.SelectedValue = ""
        chkIsSensor.Checked = False
        txtBKey.Text = ""
        txtBZoom.Text = ""
        txtBLatitude.Text = ""
        txtBLongitude.Text = ""
        txtBAPIVersion.Text = ""
        chkShowTraffic.Checked = False
        txtBTilt.Text = "0"

    End Sub

    ''' <summary>
    ''' Each list is a comma-separated string from a clsGISProjects instance. One Positions string
    ''' feeds all seven position combos, so their choices always match.
    ''' </summary>
    Private Sub LoadComboBoxes()
        Dim objGISProject As New clsGISProjects
        Dim Positions As String

        Positions = objGISProject.Positions

        clsFineUI.ComboBox.BindToMV(cboMapType, objGISProject.MapTypes, ",", True)

        clsFineUI.ComboBox.BindToMV(cboMapTypeControlPosition, Positions, ",", True)
        clsFineUI.ComboBox.BindToMV(cboMapTypeControlStyle, objGISProject.MapTypeControlStyles, ",", True)
        clsFineUI.ComboBox.BindToMV(cboPanControlPosition, Positions, ",", True)
        clsFineUI.ComboBox.BindToMV(cboRotateControlPosition, Positions, ",", True)
        clsFineUI.ComboBox.BindToMV(cboScaleControlPosition, Positions, ",", True)
        clsFineUI.ComboBox.BindToMV(cboScaleControlStype, objGISProject.ScaleStyles, ",", True)
        clsFineUI.ComboBox.BindToMV(cboStreetViewPosition, Positions, ",", True)
        clsFineUI.ComboBox.BindToMV(cboZoomControlPosition, Positions, ",", True)
        clsFineUI.ComboBox.BindToMV(cboZoomControlStyle, objGISProject.ZoomStyles, ",", True)

        clsFineUI.ComboBox.BindToMV(cboNavigationControlPosition, Positions, ",", True)
        clsFineUI.ComboBox.BindToMV(cboNavigationControlStyle, objGISProject.NavigationStyles, ",", True)

        objGISProject = Nothing
    End Sub

    ''' <summary>
    ''' Stores id and action "edit" before loading, even when strID is empty, in which case the form
    ''' is left cleared. Flags stored as "Y" tick their checkboxes, and any other value leaves them
    ''' unticked, which mirrors Save.
    ''' </summary>
    Private Sub Read(ByVal strID As String)
        Dim objGISProject As clsGISProjects

        clsDL.SaveSetting("id", strID)
        clsDL.SaveSetting("action", "edit")

        Clear()

        If Len(strID) = 0 Then Exit Sub

        objGISProject = New clsGISProjects
        objGISProject.Read(strID)

        With objGISProject
            txtBID.Text = .ID.ToString
            txtBProjectName.Text = .ProjectName.ToString
            cboMapType.SelectedValue = .MapType.ToString
            chkDisableClear.Checked = IIf(.DisableClear = "Y", True, False)
            chkDisableDefaultUI.Checked = IIf(.DisableDefaultUI = "Y", True, False)
            chkDisableDoubleClickZoom.Checked = IIf(.DisableDoubleClickZoom = "Y", True, False)
            chkDisableKeyboardShortCuts.Checked = IIf(.DisableKeyboardShortCuts = "Y", True, False)
            chkDraggable.Checked = IIf(.Draggable = "Y", True, False)
            chkEnableMapTypeControl.Checked = IIf(.EnableMapTypeControl = "Y", True, False)
            cboMapTypeControlPosition.SelectedValue = .MapTypeControlPosition.ToString
            cboMapTypeControlStyle.SelectedValue = .MapTypeControlStyle.ToString
            chkEnableOverviewMapControl.Checked = IIf(.EnableOverviewMapControl = "Y", True, False)
            chkOverviewMapControlOpen.Checked = IIf(.OverviewMapControlOpen = "Y", True, False)
            chkEnablePanControl.Checked = IIf(.EnablePanControl = "Y", True, False)
            cboPanControlPosition.SelectedValue = .PanControlPosition.ToString
            chkEnableReverseGeocoding.Checked = IIf(.EnableReverseGeocoding = "Y", True, False)
            chkEnableRotateControl.Checked = IIf(.EnableRotateControl = "Y", True, False)
            cboRotateControlPosition.SelectedValue = .RotateControlPosition.ToString
            chkEnableScaleControl.Checked = IIf(.EnableScaleControl = "Y", True, False)
            cboScaleControlPosition.SelectedValue = .ScaleControlPosition.ToString
            cboScaleControlStype.SelectedValue = .ScaleControlStype.ToString
            chkEnableScrollWheelZoom.Checked = IIf(.EnableScrollWheelZoom = "Y", True, False)
            chkEnableStreetViewControl.Checked = IIf(.EnableStreetViewControl = "Y", True, False)
            cboStreetViewPosition.SelectedValue = .StreetViewPosition.ToString
            chkEnableZoomControl.Checked = IIf(.EnableZoomControl = "Y", True, False)
            cboZoomControlPosition.SelectedValue = .ZoomControlPosition.ToString
            cboZoomControlStyle.SelectedValue = .ZoomControlStyle.ToString
            cboNavigationControlPosition.SelectedValue = .NavigationControlPosition.ToString
            cboNavigationControlStyle.SelectedValue = .NavigationControlStyle.ToString
            chkIsSensor.Checked = IIf(.IsSensor = "Y", True, False)
            txtBKey.Text = .GoogleKey.ToString
            txtBZoom.Text = .Zoom.ToString
            txtBLatitude.Text = clsDL.MakeMoney(.Latitude.ToString, False)
            txtBLongitude.Text = clsDL.MakeMoney(.Longitude.ToString, False)
            txtBAPIVersion.Text = .APIVersion.ToString
            chkShowTraffic.Checked = IIf(.ShowTraffic = "Y", True, False)
            txtBTilt.Text = .Tilt.ToString

        End With
    End Sub

    ''' <summary>
    ''' Copies every form field into a new clsGISProjects object. Checkboxes become "Y" or "N", and
    ''' numbers go through Val, so blank or non-numeric text gives 0 (for example, Val("12abc") is
    ''' 12). Afterwards the form is reloaded from the object's ID and the grid is refreshed.
    ''' </summary>
    Private Sub Save()
        StrAction = LCase(clsDL.ReadSetting("action"))
        Dim objGISProject As New clsGISProjects

        With objGISProject
            ' Only the stored action "edit" marks the object as existing. "create" and "clone"
            ' leave IsNew as the object sets it.
            If StrAction = "edit" Then
                .IsNew = False
            End If

            ' For a record started with New, txtBID holds "-1", so Val gives -1.
            .ID = Val(txtBID.Text)
            .ProjectName = clsDL.ProperCase(txtBProjectName.Text, "\")
            .MapType = cboMapType.SelectedValue
            .DisableClear = IIf(chkDisableClear.Checked, "Y", "N")
            .DisableDefaultUI = IIf(chkDisableDefaultUI.Checked, "Y", "N")
            .DisableDoubleClickZoom = IIf(chkDisableDoubleClickZoom.Checked, "Y", "N")
            .DisableKeyboardShortCuts = IIf(chkDisableKeyboardShortCuts.Checked, "Y", "N")
            .Draggable = IIf(chkDraggable.Checked, "Y", "N")
            .EnableMapTypeControl = IIf(chkEnableMapTypeControl.Checked, "Y", "N")
            .MapTypeControlPosition = cboMapTypeControlPosition.SelectedValue
            .MapTypeControlStyle = cboMapTypeControlStyle.SelectedValue
            .EnableOverviewMapControl = IIf(chkEnableOverviewMapControl.Checked, "Y", "N")
            .OverviewMapControlOpen = IIf(chkOverviewMapControlOpen.Checked, "Y", "N")
            .EnablePanControl = IIf(chkEnablePanControl.Checked, "Y", "N")
            .PanControlPosition = cboPanControlPosition.SelectedValue
            .EnableReverseGeocoding = IIf(chkEnableReverseGeocoding.Checked, "Y", "N")
            .EnableRotateControl = IIf(chkEnableRotateControl.Checked, "Y", "N")
            .RotateControlPosition = cboRotateControlPosition.SelectedValue
            .EnableScaleControl = IIf(chkEnableScaleControl.Checked, "Y", "N")
            .ScaleControlPosition = cboScaleControlPosition.SelectedValue
            .ScaleControlStype = cboScaleControlStype.SelectedValue
            .EnableScrollWheelZoom = IIf(chkEnableScrollWheelZoom.Checked, "Y", "N")
            .EnableStreetViewControl = IIf(chkEnableStreetViewControl.Checked, "Y", "N")
            .StreetViewPosition = cboStreetViewPosition.SelectedValue
            .EnableZoomControl = IIf(chkEnableZoomControl.Checked, "Y", "N")
            .ZoomControlPosition = cboZoomControlPosition.SelectedValue
            .ZoomControlStyle = cboZoomControlStyle.SelectedValue
            .NavigationControlPosition = cboNavigationControlPosition.SelectedValue
            .NavigationControlStyle = cboNavigationControlStyle.SelectedValue
            .IsSensor = IIf(chkIsSensor.Checked, "Y", "N")
            ' The key goes through the same ProperCase call as the project name.
            .GoogleKey = clsDL.ProperCase(txtBKey.Text, "\")
            .Zoom = Val(clsDL.ProperAmount(txtBZoom.Text, False))
            .Latitude = Val(clsDL.ProperAmount(txtBLatitude.Text, False))
            .Longitude = Val(clsDL.ProperAmount(txtBLongitude.Text, False))
            .APIVersion = Val(txtBAPIVersion.Text)
            .ShowTraffic = IIf(chkShowTraffic.Checked, "Y", "N")
            .Tilt = Val(txtBTilt.Text)

            .Save()
        End With

        Edit(objGISProject.ID)
        Report()
    End Sub

    ''' <summary>
    ''' Stops with an alert if no file was posted. Otherwise the posted content is read and imported
    ''' under the FileName token taken from the client path split on "\", and the grid is refreshed.
    ''' </summary>
    Private Sub btUpload_Click(sender As Object, e As EventArgs) Handles btUpload.Click
        Dim StrData As String
        Dim StrFileName As String

        StrFileName = ""
        If FileToUpload.HasFile = False Then
            clsFineUI.MyAlert("File Error", "The file to import has not been selected. Please select one from the list.", "")
            Exit Sub
        End If
        StrFileName = FileToUpload.PostedFile.FileName

        clsFineUI.MyAlert("Import Gis Projects File", "You have selected to import a file." & vbCrLf &
            "Please ensure that this file meets the import requirements." & vbCrLf & vbCrLf &
            "File Name: " & StrFileName, "")

        StrData = Files.File_Data(FileToUpload)

        clsGISProjects.ImportFile(Files.File_Token(StrFileName, Files.FileTokenType.FileName, "\", False), StrData)
        Report()
    End Sub

    ''' <summary>
    ''' Uses the given ID, or the stored "id" setting when none is given. The copy gets ID -1, the
    ''' value New also uses for an unsaved record, before Save. Edit then opens the copy and,
    ''' through Read, replaces the stored action "clone" with "edit".
    ''' </summary>
    Private Sub Clone(Optional ByVal StrID As String = "")
        Dim objGISProject As clsGISProjects
        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then clsDL.SaveSetting("id", StrID)

        StrID = clsDL.ReadSetting("id")

        objGISProject = New clsGISProjects
        objGISProject.Read(StrID)

        objGISProject.ID = -1
        objGISProject.Save()
        Edit(objGISProject.ID)
        Report()

    End Sub

    ''' <summary>
    ''' The form is saved first, and Save's call to Edit reloads txtBID. The Read below therefore
    ''' sees the stored record with the user's latest edits. SetDefaultProperties is applied to that
    ''' record, which is saved again and reloaded into the form.
    ''' </summary>
    Private Sub cmdDefault_Click(sender As Object, e As EventArgs) Handles cmdDefault.Click
        Dim objGISProject As clsGISProjects

        Save()

        objGISProject = New clsGISProjects
        objGISProject.Read(txtBID.Text)
        objGISProject.SetDefaultProperties()
        objGISProject.Save()
        objGISProject = Nothing

        Edit(txtBID.Text)

    End Sub

End Class
