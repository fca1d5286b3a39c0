Imports Kimmo

Partial Public Class frmGroups
    Inherits System.Web.UI.Page

#Region ""
    ''' <summary>
    ''' Holds the record id and the action for the current request only. A new page object is built
    ''' for each request, so values that must reach a later request are kept through
    ''' clsDL.SaveSetting instead.
    ''' </summary>
    Private StrID As String
    Private StrAction As String
    Private StrSearchFor As String

    ''' <summary>
    ''' Client-side script strings that the confirmation dialog runs when Yes is chosen (okScript)
    ''' or when it is cancelled (cancelScript).
    ''' </summary>
    Dim okScript As String
    Dim cancelScript As String

    ''' <summary>
    ''' Packed permission keys that the "edit" branch reads back from the saved setting and passes
    ''' to Permissions_Load to rebuild the tree.
    ''' </summary>
    Dim strPermissions As String = ""
#End Region


    ''' <summary>
    ''' Builds the toolbars on every request, postbacks included, and then, only on a first load,
    ''' dispatches on the "action" query value. Deletion takes several round trips. For example,
    ''' Delete with rows 4 and 9 selected goes to action=deleterecords&amp;id=&lt;list&gt;. That
    ''' request saves ID and Action and shows a confirmation. Yes then loads
    ''' action=dsc&amp;token=..., which has no id, so DeleteRecords works from the ID setting saved
    ''' on the earlier request.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'New
        clsFineUI.ToolBar.AddButton(tblLeft, "buttNew", "New", FineUI.Icon.None, "~/images/newsomething16.gif", "Add a new record", "frmGroups.aspx?action=new")
        ' The button objects are assigned before the IsPostBack return. The fields named in the
        ' Handles clauses below are therefore set on postbacks too, and their Click handlers can
        ' run.
        btEdit = clsFineUI.ToolBar.AddButton(tblLeft, "buttEdit", "Edit", FineUI.Icon.None, "~/images/edit16.gif", "Edit record", "")
        btClone = clsFineUI.ToolBar.AddButton(tblLeft, "buttClone", "Clone", FineUI.Icon.None, "~/images/taborder16.gif", "Clone record", "")
        btDelete = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttDelete", "Delete", FineUI.Icon.None, "~/images/deletex16.gif", "Delete record", "")
        clsFineUI.ToolBar.AddButton(tblLeft, "buttReport", "Report", FineUI.Icon.None, "~/images/report16.gif", "View all records", "frmGroups.aspx?action=report")
        btPrint = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttPrint", "Print", FineUI.Icon.None, "~/images/print.gif", "Print All Records", "frmReports.aspx?report=groups")

        clsFineUI.ToolBar.AddFill(tblLeft)
        btSearch = clsFineUI.ToolBar.AddTriggerBox(tblLeft, "btSearch", "Search", "", FineUI.TriggerIcon.Search, "Search for records")

        'Center
        clsFineUI.ToolBar.AddButton(tblCenter, "buttNew1", "New", FineUI.Icon.None, "~/images/newsomething16.gif", "Add a new record", "frmGroups.aspx?action=new")
        btSave = clsFineUI.ToolBar.AddButton(tblCenter, "buttSave", "Save", FineUI.Icon.None, "~/images/save16.gif", "Save record", "")
        btClone1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttClone1", "Clone", FineUI.Icon.None, "~/images/taborder16.gif", "Clone record", "")
        btDelete1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttDelete1", "Delete", FineUI.Icon.None, "~/images/deletex16.gif", "Delete record", "")

        ' Limits the Save button's client-side validation to the SimpleForm1 form.
        btSave.ValidateForms = {"SimpleForm1"}

        StrAction = LCase(WebSite.GetQueryValue("action"))
        ' When DeleteUnconfirmed returns True, the action is blanked. No branch of the Select
        ' below then runs, and the page shows only the grid.
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")

        regLeft.Title = "Groups"
        ' Postbacks stop here. Button and grid events then run against the toolbars built above,
        ' and the settings and grid from the first load are not rebuilt.
        If IsPostBack Then
            Return
        Else
            ' The id and action are saved only when they are present. A confirmed delete URL
            ' carries no id, so the ID saved by the earlier request is left intact.
            If Len(StrID) > 0 Then
                clsDL.SaveSetting("ID", StrID)
            End If

            If Len(StrAction) > 0 Then clsDL.SaveSetting("Action", StrAction)

            clsGroups.ShowGrid(grdViews)

            ' Builds the permission tree with nothing checked. The "edit" branch builds it again
            ' with the keys saved by Read.
            Permissions_Load("")
            Select Case LCase(StrAction)
                Case "new"
                    regCenter.Title = "Add New Groups"
                    ' A -1 id in the hidden field is what Save later reads back as the new
                    ' record's id.
                    txtBID.Text = "-1"
                    ' Clears any permissions left in the setting by a record opened earlier.
                    clsDL.SaveSetting("permissions", "")
                Case "edit"
                    regCenter.Title = "Edit Groups"
                    Read(StrID)
                    ' Read stores the record's permissions in the "permissions" setting just
                    ' before this line reads it back.
                    strPermissions = clsDL.ReadSetting("permissions")
                    Permissions_Load(strPermissions)
                Case "report"
                    regCenter.Title = "Groups"
                ' "dc", "dsc" and "df" are the Yes targets of the three confirmation branches
                ' below. Each one rewrites the saved Action to the name that DeleteRecords
                ' switches on.
                Case "dc" 'Delete confirmed
                    clsDL.SaveSetting("Action", "delete")
                    DeleteRecords()
                Case "dsc" 'Delete selected confirmed
                    clsDL.SaveSetting("Action", "deleterecords")
                    DeleteRecords()
                Case "deletefile"
                    ' The token from clsDL.DeleteToken is carried into the confirmed URL. Cancel
                    ' returns to the report view without deleting anything.
                    okScript = "window.location.href='frmGroups.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmGroups.aspx?action=report';"
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & StrID & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "df" 'Delete file confirmed
                    clsDL.SaveSetting("Action", "deletefile")
                    DeleteRecords()
                Case "deleterecords"
                    okScript = "window.location.href='frmGroups.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmGroups.aspx?action=report';"
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "delete"
                    okScript = "window.location.href='frmGroups.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmGroups.aspx?action=report';"
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "exit"
                Case "search"
                    ' The search text was URL-encoded by btSearch_TriggerClick. It filters the
                    ' grid on the GroupName column.
                    StrSearchFor = WebSite.GetQueryValue("searchfor")
                    clsGroups.ShowGrid(grdViews, "GroupName", StrSearchFor)
                Case "clone"
                    Clone()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Deletes according to the Action and ID settings saved by earlier requests, not the current
    ''' query string. It then always redirects to the report view.
    ''' </summary>
    Private Sub DeleteRecords()
        Dim i As Integer
        Dim StrValue As String
        Dim StrDeleteAction As String = clsDL.ReadSetting("Action")
        Dim StrIDs As String = clsDL.ReadSetting("ID")

        Dim intCount As Integer
        ' Starts as an empty array and is filled by StrParse.
        Dim arrIDs(-1) As String

        Select Case StrDeleteAction
            Case "delete"
                ' For a single delete, the ID setting holds one id.
                clsGroups.DeleteByID(StrIDs)
            Case "deletefile"
                clsGroups.DeleteForFile(StrIDs)
            Case "deleterecords"
                ' StrParse splits the saved ID list on ";" and returns the count. The loop reads
                ' indexes 1 through that count.
                intCount = clsDL.StrParse(arrIDs, StrIDs, ";")
                For i = 1 To intCount
                    StrValue = arrIDs(i)
                    clsGroups.DeleteByID(StrValue)
                Next
        End Select

        clsFineUI.GotoPage("frmGroups.aspx?action=report")
    End Sub

    ''' <summary>
    ''' Trim means input made only of spaces counts as empty and is rejected with a message. Other
    ''' input is URL-encoded into the search URL. With Server.UrlEncode, "main depot" becomes
    ''' "main+depot".
    ''' </summary>
    Private Sub btSearch_TriggerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btSearch.TriggerClick
        Dim StrSearch As String
        StrSearch = Trim(btSearch.Text)

        If Len(StrSearch) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!")
            Return
        End If

        clsFineUI.GotoPage("frmGroups.aspx?action=search&searchfor=" & Server.UrlEncode(StrSearch))
    End Sub

    Private Sub btDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btDelete.Click
        Dim CountRecords As Integer
        Dim CheckedRows As New List(Of String)
        CheckedRows = clsFineUI.Grid.SelectedRowID(grdViews)
        ' CountRecords is one less than the number of selected rows. A value below zero therefore
        ' means no row is selected, while any number of selected rows is allowed.
        CountRecords = CheckedRows.Count - 1

        If CountRecords < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.")
            Return
        End If

        ' The selected row ids are joined into one string and sent as the id. DeleteRecords later
        ' splits that string on ";".
        Dim str As String = clsDL.ListToString(CheckedRows)
        clsFineUI.GotoPage("frmGroups.aspx?action=deleterecords&id=" & str)
    End Sub

    Private Sub btEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btEdit.Click
        Dim CountRecords As Integer
        Dim CheckedRows As New List(Of String)
        CheckedRows = clsFineUI.Grid.SelectedRowID(grdViews)
        ' The check for not zero lets the code continue only when exactly one row is selected. For
        ' example, three selected rows give CountRecords = 2 and show the message.
        CountRecords = CheckedRows.Count - 1

        If CountRecords <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.")
            Return
        Else
            ' With exactly one row selected, Item(0) is that row's id.
            StrID = CheckedRows.Item(0).ToString
            clsFineUI.GotoPage("frmGroups.aspx?action=edit&id=" & StrID)
        End If
    End Sub

    Private Sub btDelete1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btDelete1.Click
        ' Reads the id of the record open in the center panel from the current URL, which was set
        ' by the "edit" action.
        StrID = WebSite.GetQueryValue("ID")

        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.")
            Return
        Else
            clsFineUI.GotoPage("frmGroups.aspx?action=delete&id=" & StrID)
        End If
    End Sub

    Private Sub btSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btSave.Click
        ' Save reads the form fields and redirects. Client-side validation of SimpleForm1 runs
        ' before this postback.
        Save()
    End Sub

    ''' <summary>
    ''' Navigates with action "exit", which the Select in Page_Load handles with an empty branch, so
    ''' only the grid is rebuilt.
    ''' </summary>
    Private Sub btExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btExit.Click
        clsFineUI.GotoPage("frmGroups.aspx?action=exit")
    End Sub

    Private Sub btClone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btClone.Click
        Dim CountRecords As Integer
        Dim CheckedRows As New List(Of String)
        ' Works like btEdit_Click: cloning continues only when exactly one row is selected.
        CheckedRows = clsFineUI.Grid.SelectedRowID(grdViews)
        CountRecords = CheckedRows.Count - 1

        If CountRecords <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.")
            Return
        Else
            StrID = CheckedRows.Item(0).ToString
            clsFineUI.GotoPage("frmGroups.aspx?action=clone&id=" & StrID)
        End If
    End Sub

    Private Sub btClone1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btClone1.Click
        ' Clones the record open in the center panel, using the id in the current URL.
        StrID = WebSite.GetQueryValue("ID")
        clsFineUI.GotoPage("frmGroups.aspx?action=clone&id=" & StrID)
    End Sub

    Protected Sub grdViews_PageIndexChange(sender As Object, e As FineUI.GridPageEventArgs) Handles grdViews.PageIndexChange
        ' Changing the page index is the only handling done here. The grid is bound on the first
        ' load alone, because Page_Load returns early on postbacks.
        grdViews.PageIndex = e.NewPageIndex
    End Sub

    Protected Sub grdViews_RowCommand(sender As Object, e As FineUI.GridCommandEventArgs) Handles grdViews.RowCommand

    End Sub

    Protected Sub grdViews_RowDataBound(sender As Object, e As FineUI.GridRowEventArgs) Handles grdViews.RowDataBound

    End Sub

    Protected Sub grdViews_Sort(sender As Object, e As FineUI.GridSortEventArgs) Handles grdViews.Sort

    End Sub

    ''' <summary>
    ''' Fills the center form from the stored group. An empty id leaves the form unchanged.
    ''' </summary>
    Private Sub Read(strID As String)
        If Len(strID) = 0 Then Exit Sub
        Dim MyGroups As New clsGroups
        Dim StrPerm As String = ""
        MyGroups.Read(strID)

        With MyGroups
            txtBID.Text = .ID.ToString
            txtBGroupName.Text = .GroupName.ToString

            StrPerm = .Permissions.ToString
            ' Saves the permission string so that the "edit" branch in Page_Load can read it back
            ' and rebuild the tree from it.
            clsDL.SaveSetting("permissions", StrPerm)
            clsFineUI.TreeView.SetCheckIDsFromMV(treePermissions, .Permissions.ToString)
        End With
    End Sub

    ''' <summary>
    ''' Saves the form as a group record. The record is marked as not new only when the URL action
    ''' is "edit". Otherwise IsNew keeps the value clsGroups gives it.
    ''' </summary>
    Private Sub Save()
        StrAction = LCase(WebSite.GetQueryValue("action"))
        Dim MyGroups As New clsGroups

        With MyGroups
            If StrAction = "edit" Then
                .IsNew = False
            End If

            ' Val and CLng turn the hidden id text into a number, so the "-1" written by the "new"
            ' action becomes -1.
            .ID = CLng(Val(txtBID.Text))
            ' The group name is stored in the form produced by clsDL.ProperCase, not as typed.
            .GroupName = clsDL.ProperCase(txtBGroupName.Text)
            ' Permissions are taken from the checked nodes of the tree, not from the saved
            ' "permissions" setting.
            .Permissions = clsFineUI.TreeView.GetCheckedKeys(treePermissions)
            .Save()
        End With

        ' Uses MyGroups.ID as it stands after Save() when redirecting, so the page reopens in edit
        ' mode on the saved record.
        clsFineUI.GotoPage("frmGroups.aspx?action=edit&id=" & MyGroups.ID)
    End Sub

    Private Sub btUpload_Click(sender As Object, e As EventArgs) Handles btUpload.Click
        Dim StrData As String
        Dim StrFileName As String = ""

        ' Stops with an alert when no file was chosen.
        If FileToUpload.HasFile = False Then
            clsFineUI.MyAlert("File Error", "The file to import has not been selected. Please select one from the list.")
            Exit Sub
        End If

        ' The chosen file's name is shown in the alert before its contents are read.
        StrFileName = FileToUpload.PostedFile.FileName
        clsFineUI.MyAlert("Import Groups File", "You have selected to import a file." & vbNewLine & "Please ensure that this file meets the import requirements." & vbNewLine & vbNewLine & "File Name: " & StrFileName)
        StrData = Kimmo.Files.File_Data(FileToUpload)

        WebSite.GotoPage("frmGroups.aspx?action=report")
    End Sub

    Public Sub grdViews_RowDoubleClick(sender As Object, e As FineUI.GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        Dim strID As String
        ' Maps the clicked row index to its record id and opens that record for editing.
        strID = clsFineUI.Grid.RowID(grdViews, e.RowIndex)
        clsFineUI.GotoPage("frmGroups.aspx?action=edit&id=" & strID)
    End Sub

    ''' <summary>
    ''' Copies a group by reading it and setting its id to -1, the same id the "new" action uses,
    ''' before saving. It then opens the saved copy in edit mode.
    ''' </summary>
    Private Sub Clone()
        StrID = WebSite.GetQueryValue("id")
        Dim MyGroups As New clsGroups

        MyGroups.Read(StrID)
        MyGroups.ID = -1
        MyGroups.Save()

        clsFineUI.GotoPage("frmGroups.aspx?action=edit&id=" & MyGroups.ID)
    End Sub

    ''' <summary>
    ''' Clears the tree and rebuilds it from a fixed list of nodes. The keys to check are set before
    ''' the nodes are added. Each AddChildItem call names as its parent a key added earlier. The
    ''' third argument is the node's own key, and the second argument for AddItem. These keys are
    ''' what GetCheckedKeys returns to Save.
    ''' </summary>
    Private Sub Permissions_Load(strPermissions As String)
        clsFineUI.TreeView.Clear(treePermissions)
        clsFineUI.TreeView.SetKeysToCheck(strPermissions)

        ' First root: transaction screens, grouped under income and expenditure, surveys and
        ' tools.
        clsFineUI.TreeView.AddItem(treePermissions, "transactionfiles", "Transactions", "keyt", "", True, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "transactionfiles", "grpie", "Income & Expenditure", "transactionfiles", "", True, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpie", "ticketprices", "Ticket Prices", "ticketprices", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpie", "ticketsales", "Ticket Sales", "tickets", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpie", "fuelconsumption", "Fuel Consumption", "fuel", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpie", "fuelreadings", "Fuel Pump Readings", "fuelreadings", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpie", "waybill", "Waybills", "waybill", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpie", "accidents", "Accidents", "accidents", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "transactionfiles", "grpsurveys", "Surveys", "transactionfiles", "", True, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpsurveys", "gpslogs", "GPS Logs", "gpslogs", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpsurveys", "triplengthdistribution", "Trip Length Distribution", "triplengthdistribution", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpsurveys", "latentdemandsurvey", "Latent Demand Survey", "latentdemandsurvey", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpsurveys", "usersurvey", "User Survey", "usersurvey", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "transactionfiles", "grptools", "Tools", "transactionfiles", "", True, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grptools", "filemanager", "File Manager", "filemanager", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grptools", "reports", "Reports", "report16", "", False, True)

        ' Second root: code-file screens, grouped under fleet, infrastructure, timetables and
        ' users.
        clsFineUI.TreeView.AddItem(treePermissions, "codefiles", "Code Files", "keyt", "", True, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "codefiles", "grpfleet", "Fleet", "fleet", "", True, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpfleet", "fleetdecktypes", "Deck Types", "decktype", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpfleet", "fleetmakes", "Makes", "makes", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpfleet", "modeltypes", "Model Types", "fleetmodel", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpfleet", "fleettypes", "Fleet Types", "fleettypes", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpfleet", "fleetowners", "Owners", "owners", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpfleet", "fleet", "Fleet", "fleet", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "codefiles", "grpinfrastructure", "Infrastructure", "infrastructure", "", True, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpinfrastructure", "depots", "Depots", "company", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpinfrastructure", "regions", "Regions", "map", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpinfrastructure", "routes", "Routes", "routes", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpinfrastructure", "schools", "Schools", "schools", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpinfrastructure", "shifts", "Shifts", "shifts", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpinfrastructure", "fuelpumps", "Fuel Pumps", "fuel", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpinfrastructure", "routekilometers", "Route Kilometers", "routekilometers", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpinfrastructure", "kilometersperdepot", "Kilometers Per Depot", "kilometersperdepot", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpinfrastructure", "gpsinstruments", "GPS Instruments", "gpslogs", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpinfrastructure", "surveyors", "Surveyors", "surveyors", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "codefiles", "grptimetables", "Time Tables", "timetables", "", True, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grptimetables", "dayofweek", "Day Of Week", "calendar", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grptimetables", "direction", "Direction", "direction", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grptimetables", "timecodes", "Time Codes", "timesheet16", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grptimetables", "timetabletypes", "Time Table Types", "timetabletype", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grptimetables", "tickettypes", "Ticket Types", "tickettypes", "", False, True)

        clsFineUI.TreeView.AddChildItem(treePermissions, "grptimetables", "timetable", "Time Table", "day31", "", False, True)
        ' Unlike the other group nodes, grpusers passes False for the first flag while still
        ' having child nodes.
        clsFineUI.TreeView.AddChildItem(treePermissions, "codefiles", "grpusers", "Users", "users", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpusers", "usergroups", "Groups", "profile16", "", False, True)
        clsFineUI.TreeView.AddChildItem(treePermissions, "grpusers", "users", "Users", "profile16", "", False, True)
    End Sub

    ''' <summary>
    ''' When a node is checked, the event is passed to clsFineUI.TreeView.CheckChildren.
    ''' </summary>
    Public Sub treePermissions_NodeCheck(sender As Object, e As FineUI.TreeCheckEventArgs) Handles treePermissions.NodeCheck
        clsFineUI.TreeView.CheckChildren(treePermissions, e)
    End Sub

End Class
