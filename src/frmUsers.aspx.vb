Imports Kimmo
Imports FineUI
Imports System.IO
Partial Class frmUsers
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Toolbar buttons are created in code inside Page_Load rather than declared in markup, so they
    ''' are WithEvents fields; the Handles clauses below only fire for a field once Page_Load has
    ''' assigned it a button.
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

    ''' <summary>
    ''' Depending on the action, StrID holds a single user ID, a ';'-separated list of IDs, a group
    ''' name or a file name, all taken from the "id" query value.
    ''' </summary>
    Private StrID As String
    Private StrAction As String
    Private StrSearchFor As String

    ''' <summary>
    ''' JavaScript redirects handed to the confirmation dialog: okScript runs on Yes and
    ''' cancelScript on No.
    ''' </summary>
    Private okScript As String
    Private cancelScript As String

    ''' <summary>
    ''' Builds both toolbars on every request, postbacks included, so that the click handlers can
    ''' attach. On a first load it then dispatches on the "action" query value. Each delete runs in
    ''' two requests. A warning action (delete, deleterecords, deletefile, deleteforgroup) shows a
    ''' confirmation. Its Yes button redirects to a short code (dc, dsc, df, dfg) with a token. That
    ''' short code stores the matching long action name and calls DeleteRecords.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' TOOLBAR ON LEFT
        clsFineUI.Toolbar.AddButton(tblLeft, "buttNew", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record", "frmUsers.aspx?action=new", "")
        btEdit = clsFineUI.Toolbar.AddButton(tblLeft, "buttEdit", "Edit", Icon.None, "~/images/edit16.gif", "Edit record", "", "")
        btClone = clsFineUI.Toolbar.AddButton(tblLeft, "buttClone", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record", "", "")
        btDelete = clsFineUI.Toolbar.AddSplitButton(tblLeft, "buttDelete", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record", "", "")
        clsFineUI.Toolbar.AddButton(tblLeft, "buttReport", "Report", Icon.None, "~/images/report16.gif", "View all records", "frmUsers.aspx?action=report", "")
        btPrint = clsFineUI.Toolbar.AddSplitButton(tblLeft, "buttPrint", "Print", Icon.None, "~/images/print.gif", "Print All Records", "frmReports.aspx?report=users", "")

        clsFineUI.Toolbar.AddFill(tblLeft)

        Dim lst1 As List(Of String)
        ' The distinct GroupName values of the Users table feed three places: the group filter
        ' drop-down, the Print menu and the delete-for-group menu.
        lst1 = SQLCompact.TableDistinctList("Users", "GroupName")
        cboGroupFilter = clsFineUI.Toolbar.AddDropDownList(tblLeft, "cboGroupFilter")
        clsFineUI.ComboBox.AddList(cboGroupFilter, lst1)

        clsFineUI.AddSplitButtonMenus(btPrint, lst1, "users")

        ' Add split button menus
        clsFineUI.AddSplitButtonMenus(btDelete, lst1, "frmUsers", "deleteforgroup")

        ' TOOLBAR ON TOP
        clsFineUI.Toolbar.AddButton(tblCenter, "buttNew1", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record", "frmUsers.aspx?action=new", "")
        btSave = clsFineUI.Toolbar.AddButton(tblCenter, "buttSave", "Save", Icon.None, "~/images/save16.gif", "Save record", "", "")
        btClone1 = clsFineUI.Toolbar.AddButton(tblCenter, "buttClone1", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record", "", "")
        btDelete1 = clsFineUI.Toolbar.AddButton(tblCenter, "buttDelete1", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record", "", "")


        ' Save validates SimpleForm1 before it posts back, so Save() is not reached while that
        ' form fails validation.
        btSave.ValidateForms = New String(0) {"SimpleForm1"}

        ' The value is lower-cased so the Select Case labels below match whatever case the URL
        ' uses.
        StrAction = LCase(WebSite.GetQueryValue("action"))
        ' When DeleteUnconfirmed returns True for this action, the action is blanked, so no case
        ' below runs and only the grid is shown.
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")

        regLeft.Title = "Users"

        ' Postbacks skip the action dispatch; the button and grid handlers deal with them instead.
        If IsPostBack Then

        Else
            ' Settings are written only when the query value is present, so a later request
            ' without an id still sees the earlier one. For example, action=delete&id=42 saves
            ' ID=42. Its Yes button goes to action=dc&token=..., which has no id, so DeleteRecords
            ' still reads ID=42.
            If Len(StrID) > 0 Then clsDL.SaveSetting("ID", StrID)
            If Len(StrAction) > 0 Then clsDL.SaveSetting("Action", StrAction)

            ' Show the grid
            clsUsers.ShowGrid(grdViews, "", "")

            Select Case LCase(StrAction)
                Case "new"
                    regCenter.Title = "Add New Users"

                    ' A new record starts with ID -1; Save reads it back through Val.
                    txtBID.Text = "-1"

                    cboGroupName.DataSource = clsGroups.GroupNameList
                    cboGroupName.DataBind()

                    ' New users get today's date as the default password expiry.
                    dpkPasswordExpiry.Text = Now.ToShortDateString()
                Case "edit"
                    cboGroupName.DataSource = clsGroups.GroupNameList
                    cboGroupName.DataBind()

                    regCenter.Title = "Edit Users"
                    ' Read runs after the DataBind so that setting cboGroupName.SelectedValue can
                    ' match one of the bound group names.
                    Read(StrID)
                Case "report"
                    regCenter.Title = "Users"
                Case "dc"  ' used for DeleteConfirm or OK click
                    clsDL.SaveSetting("Action", "delete")
                    DeleteRecords()
                Case "dsc" ' used for DeleteSelectedConfirm or OK click
                    clsDL.SaveSetting("Action", "deleterecords")
                    DeleteRecords()
                Case "deletefile" ' used for warning
                    ' The token from DeleteToken travels only with the Yes redirect; the No
                    ' redirect goes straight back to the report.
                    okScript = "window.location.href='frmUsers.aspx?action=df&token=" & clsDL.DeleteToken() & "';" ' this value is used for Yes
                    cancelScript = "window.location.href='frmUsers.aspx?action=report';" ' used for No
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & StrID & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "df" ' used for delete confirm action or OK click
                    clsDL.SaveSetting("Action", "deletefile")
                    DeleteRecords()
                Case "deleterecords" ' used for warning to delete a few of the records
                    okScript = "window.location.href='frmUsers.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';" ' this value is used for Yes
                    cancelScript = "window.location.href='frmUsers.aspx?action=report';" ' used for No
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "delete" ' used for checking if an ID is selected
                    okScript = "window.location.href='frmUsers.aspx?action=dc&token=" & clsDL.DeleteToken() & "';" ' this value is used for Yes
                    cancelScript = "window.location.href='frmUsers.aspx?action=report';" ' used for No
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "exit"

                Case "search"
                    ' A search narrows the grid to rows whose FullName matches the text, replacing
                    ' the unfiltered grid drawn just before the Select.
                    StrSearchFor = WebSite.GetQueryValue("searchfor")

                    clsUsers.ShowGrid(grdViews, "FullName", StrSearchFor)
                Case "clone"
                    Clone()
                Case "deleteforgroup" ' used for warning
                    okScript = "window.location.href='frmUsers.aspx?action=dfg&token=" & clsDL.DeleteToken() & "';" ' this value is used for Yes
                    cancelScript = "window.location.href='frmUsers.aspx?action=report';" ' used for No
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for Group '" & StrID & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "dfg" ' used for delete confirm action or OK click
                    clsDL.SaveSetting("Action", "deleteforgroup")
                    DeleteRecords()

            End Select

        End If
    End Sub

    ''' <summary>
    ''' Takes the action and IDs from the stored settings rather than the query string, because the
    ''' confirming request (dc, dsc, df, dfg) carries no id. It redirects to the report afterwards
    ''' whatever the action, and deletes nothing when the action matches no case.
    ''' </summary>
    Private Sub DeleteRecords()
        ' an id is passed here in the form of 2345;2743;5432
        ' we use the split method

        Dim j, n As Integer
        Dim Result As String
        Dim ListArray() As String

        Dim StrAction, StrIDs As String

        StrAction = clsDL.ReadSetting("Action")
        StrIDs = clsDL.ReadSetting("ID")

        ' The array starts empty so that StrParse can fill it. The loop below reads indexes 1 to
        ' n, so for "2345;2743" n is 2 and ListArray(1) and ListArray(2) are deleted.
        ReDim ListArray(-1)

        Select Case StrAction
            Case "deleteforgroup"
                clsUsers.DeleteForGroup(StrIDs)
            Case "delete"
                clsUsers.DeleteByID(StrIDs)
            Case "deleterecords"
                n = clsDL.StrParse(ListArray, StrIDs, ";")
                For j = 1 To n
                    Result = ListArray(j)
                    clsUsers.DeleteByID(Result)
                Next j
            Case "deletefile"
                clsUsers.DeleteForFile(StrIDs)
        End Select

        ' View the report
        clsFineUI.GotoPage("frmUsers.aspx?action=report")
    End Sub

    ''' <summary>
    ''' The text is trimmed first, so a search made only of spaces gets the message. UrlEncode keeps
    ''' spaces and '&amp;' in the search text from breaking the query string.
    ''' </summary>
    Private Sub btSearch_TriggerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btSearch.TriggerClick
        Dim strValue As String
        strValue = Trim(btSearch.Text)
        If Len(strValue) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!", MessageBoxIcon.Information, "")
            Exit Sub
        End If
        clsFineUI.GotoPage("frmUsers.aspx?action=search" & "&searchfor=" & Server.UrlEncode(strValue), True)
    End Sub

    ''' <summary>
    ''' Gathers the IDs of the selected grid rows and sends them, joined into one value, to the
    ''' deleterecords warning. For example, rows 12 and 15 give id=12;15.
    ''' </summary>
    Private Sub btDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDelete.Click

        Dim StrIDs As String
        Dim lst1 As New List(Of String)

        Dim x As Integer
        lst1 = clsFineUI.Grid.SelectedRowID(grdViews)

        ' x is negative only when no row is selected; any number of rows from one upward goes on.
        x = lst1.Count - 1
        If x < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.", MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' now transfer
        ' string are separated by ';'
        StrIDs = clsDL.ListToString(lst1)

        clsFineUI.GotoPage("frmUsers.aspx?action=deleterecords" & "&id=" & StrIDs)
    End Sub

    ''' <summary>
    ''' Opens the single selected grid row in edit mode.
    ''' </summary>
    Private Sub btEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btEdit.Click
        Dim result As Integer

        Dim lst1 As New List(Of String)

        lst1 = clsFineUI.Grid.SelectedRowID(grdViews)

        ' result is 0 only when exactly one row is selected, so both no selection and several
        ' selected rows show the message.
        result = lst1.Count - 1


        If result <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.", MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' Only 1 was selected, so its found at position 0 only
        ' we check for the first only
        StrID = lst1.Item(0).ToString
        clsFineUI.GotoPage("frmUsers.aspx?action=edit" & "&id=" & StrID)

    End Sub

    Private Sub btDelete1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDelete1.Click
        ' The top-toolbar delete works on the record open in the edit URL, not on the grid
        ' selection, so it needs an id in the current query string.
        StrID = WebSite.GetQueryValue("ID")
        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.", MessageBoxIcon.Information, "")
            Exit Sub
        End If

        clsFineUI.GotoPage("frmUsers.aspx?action=delete" & "&id=" & StrID, True)
    End Sub
    Private Sub btSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSave.Click
        Save()
    End Sub

    Private Sub btExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btExit.Click
        clsFineUI.GotoPage("frmUsers.aspx?action=exit", True)
    End Sub

    Private Sub btClone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btClone.Click
        Dim result As Integer
        Dim lst1 As New List(Of String)
        lst1 = clsFineUI.Grid.SelectedRowID(grdViews)

        result = lst1.Count - 1

        If result <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.", MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' Only 1 was selected, so its found at position 0 only
        ' we check for the first only
        StrID = lst1.Item(0).ToString
        clsFineUI.GotoPage("frmUsers.aspx?action=clone" & "&id=" & StrID)
    End Sub

    ''' <summary>
    ''' Clones the record whose id is in the current page URL, without checking the grid selection.
    ''' </summary>
    Private Sub btClone1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btClone1.Click
        StrID = WebSite.GetQueryValue("ID")

        clsFineUI.GotoPage("frmUsers.aspx?action=clone" & "&id=" & StrID, True)
    End Sub

    ''' <summary>
    ''' Setting PageIndex from the event is what moves the grid to the requested page.
    ''' </summary>
    Protected Sub grdViews_PageIndexChange(sender As Object, e As FineUI.GridPageEventArgs) Handles grdViews.PageIndexChange
        ' for the Grid pagination to work

        grdViews.PageIndex = e.NewPageIndex
    End Sub

    Protected Sub grdViews_RowCommand(sender As Object, e As FineUI.GridCommandEventArgs) Handles grdViews.RowCommand

    End Sub

    ''' <summary>
    ''' Column 0 of the double-clicked row supplies the ID that opens the record for editing.
    ''' </summary>
    Protected Sub grdViews_RowDoubleClick(sender As Object, e As FineUI.GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        Dim StrID As String

        StrID = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        clsFineUI.GotoPage("frmUsers.aspx?action=edit&ID=" & StrID)
    End Sub

    Private WithEvents cboList As DropDownList
    Private WithEvents cboGroupFilter As DropDownList

    Protected Sub cboGroupFilter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboGroupFilter.SelectedIndexChanged
        Dim GroupName As String
        GroupName = cboGroupFilter.SelectedText

        ' The "---Select---" placeholder is ignored; any other group opens the Users report
        ' filtered to that group.
        If GroupName = "---Select---" Then Exit Sub

        clsFineUI.GotoPage("frmReports.aspx?report=Users&id=" & GroupName, True)
    End Sub

    Protected Sub grdViews_RowDataBound(sender As Object, e As FineUI.GridRowEventArgs) Handles grdViews.RowDataBound

    End Sub

    ''' <summary>
    ''' Sort requests are accepted and ignored, so the grid keeps its original order.
    ''' </summary>
    Protected Sub grdViews_Sort(sender As Object, e As FineUI.GridSortEventArgs) Handles grdViews.Sort
        Exit Sub
    End Sub

    ''' <summary>
    ''' Loads one user by ID into a clsUsers object and copies each field into the form controls. An
    ''' empty ID leaves the form as it is.
    ''' </summary>
    Private Sub Read(ByVal sID As String)
        If Len(sID) = 0 Then Exit Sub

        Dim oClass As New clsUsers

        oClass.Read(sID)

        With oClass
            txtBID.Text = .ID.ToString
            txtBUserName.Text = .UserName.ToString
            txtBPassword.Text = .Password.ToString
            ' IIf evaluates both branches, but only the date or Nothing is assigned, so a stored
            ' value that is not a date clears the picker.
            dpkPasswordExpiry.SelectedDate = IIf(IsDate(.PasswordExpiry), .PasswordExpiry, Nothing)
            txtBFirstName.Text = .FirstName.ToString
            txtBLastName.Text = .LastName.ToString
            txtBFullName.Text = .FullName.ToString
            txtBGroupID.Text = .GroupID.ToString
            cboGroupName.SelectedValue = .GroupName.ToString
            txtBTelephone.Text = .Telephone.ToString
            txtBEmailAddress.Text = .EmailAddress.ToString
            ' Active is stored as the text "Y" or "N" and shown as a checkbox.
            chkActive.Checked = IIf(.Active = "Y", True, False)
            txtBPreviousPasswords.Text = .PreviousPasswords.ToString
            txtBRegistrationNo.Text = .RegistrationNo.ToString

        End With
    End Sub

    ''' <summary>
    ''' Builds a clsUsers from the form, saves it, then reopens the saved record in edit mode so the
    ''' page shows the stored values.
    ''' </summary>
    Private Sub Save()
        StrAction = LCase(WebSite.GetQueryValue("action"))
        Dim oClass As New clsUsers, strT As String

        With oClass
            ' this is inserted because the ID (Autonumber) is being deleted when 5 records are deleted
            ' so new is now treated as edit
            If StrAction = "edit" Then .IsNew = False
            .ID = Val(txtBID.Text)
            ' User names are always stored in lower case, whatever was typed.
            .UserName = txtBUserName.Text.ToLower
            .Password = txtBPassword.Text
            .PasswordExpiry = IIf(IsDate(dpkPasswordExpiry.SelectedDate), dpkPasswordExpiry.SelectedDate, Nothing)
            .FirstName = clsDL.ProperCase(txtBFirstName.Text, "\")
            .LastName = clsDL.ProperCase(txtBLastName.Text, "\")
            ' FullName is rebuilt from the proper-cased first and last names, so anything typed in
            ' txtBFullName is not saved.
            .FullName = .FirstName + " " + .LastName
            ' GroupID comes from looking up the chosen group's name; Val turns a non-numeric
            ' lookup result into 0.
            .GroupID = Val(clsGroups.IDByGroupName(cboGroupName.SelectedText))
            .GroupName = cboGroupName.SelectedText
            ' The telephone text goes through TelephoneMask with 10 before it is stored.
            .Telephone = clsDL.TelephoneMask(txtBTelephone.Text, 10)
            .EmailAddress = txtBEmailAddress.Text
            .Active = IIf(chkActive.Checked = True, "Y", "N")
            .PreviousPasswords = txtBPreviousPasswords.Text
            .RegistrationNo = txtBRegistrationNo.Text
            .Save()
        End With

        ' The redirect uses oClass.ID as it stands after Save, so for a record saved with ID -1
        ' the page opens whatever ID Save left on the object.
        clsFineUI.GotoPage("frmUsers.aspx?action=edit" & "&id=" & oClass.ID, True)
    End Sub

    Private WithEvents FileToUpload As FileUpload
    Private WithEvents btUpload As Button
    ''' <summary>
    ''' Imports users from an uploaded file into the group chosen in cboList. It stops with an alert
    ''' when no group or no file has been given. Otherwise it reads the file contents, passes them
    ''' to ImportFile and returns to the report.
    ''' </summary>
    Private Sub btUpload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btUpload.Click
        Dim strFileName, strContents, strGroupName As String
        strFileName = ""
        strGroupName = cboList.SelectedText
        If Len(strGroupName) = 0 Then
            clsFineUI.MyAlert("GroupName Error", "The GroupName has not been specified. Please select one from the list.", "")
            Exit Sub
        End If

        If FileToUpload.HasFile = False Then
            clsFineUI.MyAlert("File Error", "The file to import has not been selected. Please select one from the list.", "")
            Exit Sub
        End If

        strFileName = FileToUpload.PostedFile.FileName

        clsFineUI.MyAlert("Import Users File", "You have selected to import a file." & vbCrLf & _
        "Please ensure that this file meets the import requirements." & vbCrLf & vbCrLf & _
        "File Name: " & strFileName, "")

        strContents = Files.File_Data(FileToUpload)

        clsUsers.ImportFile(strGroupName, strContents)

        WebSite.GotoPage("frmUsers.aspx?action=report")
    End Sub

    ''' <summary>
    ''' Copies an existing user: it reads the record named by the id query value, resets its ID and
    ''' saves the copy, then opens the copy in edit mode.
    ''' </summary>
    Private Sub Clone()
        StrID = WebSite.GetQueryValue("id")

        Dim oClass As New clsUsers

        oClass.Read(StrID)

        ' The ID is reset to -1, the same value the new-record form puts in txtBID, before the
        ' copy is saved.
        oClass.ID = -1

        oClass.Save()

        clsFineUI.GotoPage("frmUsers.aspx?action=edit&id=" & oClass.ID, True)
    End Sub

End Class
