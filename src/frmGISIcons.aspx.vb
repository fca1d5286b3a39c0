' Drives a two-pane maintenance page for GIS icon records: a grid of records on the left, and an
' edit form with its own toolbar in the centre. Toolbars are rebuilt on every request. The first,
' non-postback load turns the query-string action into a branch that shows, edits, clones,
' searches or deletes. Deletions take two round trips: a confirmation dialog whose OK script
' reloads the page with a confirm action and a clsDL.DeleteToken() value, and that request does
' the delete. Values that must outlive a request, such as the id, action and comment target, are
' kept with clsDL.SetParameter and read back with clsDL.GetParameter.
Imports Kimmo
Imports Kimmo.clsFineUI
Imports System.Collections.Generic

Public Class frmGISIcons
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Buttons whose names end in 1, plus btSave, go on the centre toolbar and act on the record in
    ''' the form fields. The left-toolbar buttons act on the rows selected in grdViews.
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
    ''' Current record id. Page_Load fills it from the query string, and handlers overwrite it
    ''' before they use it.
    ''' </summary>
    Private StrID As String
    Private StrAction As String
    Private StrSearchFor As String
    Private WithEvents FileToUpload As FineUI.FileUpload
    Private WithEvents btUpload As FineUI.Button
    ''' <summary>
    ''' Client scripts for the delete confirmation dialog. The OK script navigates to a confirm
    ''' action carrying a fresh delete token.
    ''' </summary>
    Private okScript, cancelScript As String
    Private WithEvents btLike As FineUI.Button
    Private WithEvents btDislike As FineUI.Button
    Private WithEvents btComment As FineUI.Button
    Private WithEvents btLike1 As FineUI.Button
    Private WithEvents btDislike1 As FineUI.Button
    Private WithEvents btComment1 As FineUI.Button
    Private WithEvents cmdApplyComment As FineUI.Button
    Private WithEvents cmdCancelComment As FineUI.Button

    ''' <summary>
    ''' Controls are added before the postback check, so the dynamic buttons exist again on each
    ''' postback and their Click handlers can fire.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ''Add a toolbar button 
        cmdApplyComment = ToolBar.AddButton(tblComment, "cmdApplyComment", "Add Comment", FineUI.Icon.Accept, "", "Add a comment", "", "")
        cmdCancelComment = ToolBar.AddButton(tblComment, "cmdCancelComment", "Cancel", FineUI.Icon.Cancel, "", "Cancel the comment", "", "")

        btNew = ToolBar.AddButton(tblLeft, "buttNew", "New", FineUI.Icon.None, "~/images/newsomething16.gif", "Add a new record")
        btEdit = ToolBar.AddButton(tblLeft, "buttEdit", "Edit", FineUI.Icon.None, "~/images/edit16.gif", "Edit record")
        btClone = ToolBar.AddButton(tblLeft, "buttClone", "Clone", FineUI.Icon.None, "~/images/taborder16.gif", "Clone record")
        btDelete = ToolBar.AddSplitButton(tblLeft, "buttDelete", "Delete", FineUI.Icon.None, "~/images/deletex16.gif", "Delete record")
        btReport = ToolBar.AddButton(tblLeft, "buttReport", "Report", FineUI.Icon.None, "~/images/report16.gif", "View all records")
        btPrint = ToolBar.AddSplitButton(tblLeft, "buttPrint", "Print", FineUI.Icon.None, "~/images/print.gif", "Print All Records", "frmReports.aspx?report=gisicons")
        ToolBar.AddFill(tblLeft)
        btSearch = ToolBar.AddTriggerBox(tblLeft, "btSearch", "Search", "", FineUI.TriggerIcon.Search, "Search for records", 300)

        btNew1 = ToolBar.AddButton(tblCenter, "buttNew1", "New", FineUI.Icon.None, "~/images/newsomething16.gif", "Add a new record")
        btSave = ToolBar.AddButton(tblCenter, "buttSave", "Save", FineUI.Icon.None, "~/images/save16.gif", "Save record")
        btClone1 = ToolBar.AddButton(tblCenter, "buttClone1", "Clone", FineUI.Icon.None, "~/images/taborder16.gif", "Clone record")
        btDelete1 = ToolBar.AddButton(tblCenter, "buttDelete1", "Delete", FineUI.Icon.None, "~/images/deletex16.gif", "Delete record")
        btLike1 = ToolBar.AddButton(tblCenter, "btLike1", "", FineUI.Icon.None, "~/images/like.gif", "I like")
        btComment1 = ToolBar.AddButton(tblCenter, "btComment1", "", FineUI.Icon.None, "~/images/commentt16.gif", "Add a comment")

        ToolBar.AddFill(tblBottom)
        ToolBar.AddSeparator(tblBottom)
        ToolBar.AddText(tblBottom, "txtImport", "Import")
        FileToUpload = ToolBar.AddFileUpload(tblBottom, "FileToUpload", "Import GIS Icons file", 200)
        btUpload = ToolBar.AddButton(tblBottom, "btUpload", "Upload", FineUI.Icon.PageExcel, "", "Upload file")

        ' Makes the Save button validate SimpleForm1 before posting, so Save runs only on a form
        ' that passes its validators.
        btSave.ValidateForms = {"SimpleForm1"}

        StrAction = LCase(WebSite.GetQueryValue("action"))
        ' When DeleteUnconfirmed returns True the action is blanked, so no branch below runs and
        ' the page only shows the report.
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")
        regLeft.Title = "GIS Icons"
        ' On postbacks the event handlers do the work, so the query-string dispatch below runs
        ' only on the first load of each URL.
        If Page.IsPostBack = True Then
            Exit Sub
        End If

        frmComment.Hidden = True

        ' The id and action are stored only when present, so a confirm URL that carries just a
        ' token, such as action=dc, still finds the id stored by the request that asked for
        ' confirmation.
        If Len(StrID) > 0 Then
            clsDL.SetParameter("ID", StrID)
        End If
        If Len(StrAction) > 0 Then
            clsDL.SetParameter("Action", StrAction)
        End If

        ' The grid is filled before the dispatch so every action shows the record list; the search
        ' branch then refills it with the filtered rows.
        Report()

        Select Case LCase(StrAction)
            Case "new"
                regCenter.Title = "Add New GIS Icons"
                Clear(CStr(-1))
            Case "edit"
                regCenter.Title = "Edit GIS Icons"
                Edit(StrID)
            Case "report"
                regCenter.Title = "GIS Icons"
            ' Second half of a single delete: maps dc back to delete for DeleteRecords, which
            ' takes the record id from the stored parameter.
            Case "dc"
                clsDL.SetParameter("Action", "delete")
                DeleteRecords()
            Case "dsc"
                clsDL.SetParameter("Action", "deleterecords")
                DeleteRecords()
            ' Here the id in the query string is a file name, shown in the prompt; the df request
            ' later deletes every record for that stored file name.
            Case "deletefile"
                okScript = "window.location.href='frmGISIcons.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmGISIcons.aspx?action=report';"
                cancelScript = ""
                MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & StrID & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "df"
                clsDL.SetParameter("Action", "deletefile")
                DeleteRecords()
            Case "deleterecords"
                okScript = "window.location.href='frmGISIcons.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmGISIcons.aspx?action=report';"
                cancelScript = ""
                MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "delete"
                okScript = "window.location.href='frmGISIcons.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmGISIcons.aspx?action=report';"
                cancelScript = ""
                MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "exit"
                'do nothing
            Case "search"
                ' Filters the grid on the IconName column using the text that
                ' btSearch_TriggerClick URL-encoded into searchfor.
                StrSearchFor = WebSite.GetQueryValue("searchfor")
                clsGISIcons.ShowGrid(grdViews, "IconName", StrSearchFor)
            Case "clone"
                ' Called without an id, so Clone copies the record whose id was stored from the
                ' query string above.
                Clone()
        End Select
    End Sub

    Private Sub btNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btNew.Click
        clsDL.SetParameter("action", "create")
        clsDL.SetParameter("id", "-1")
        Clear(CStr(-1))
    End Sub

    Private Sub btNew1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btNew1.Click
        clsDL.SetParameter("action", "create")
        clsDL.SetParameter("id", "-1")
        Clear(CStr(-1))
    End Sub

    Private Sub btReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btReport.Click
        Report()
    End Sub

    ''' <summary>
    ''' Stores delete and the id, then only asks for confirmation; the record is removed when the OK
    ''' script reloads the page with action=dc.
    ''' </summary>
    Public Sub Delete(ByVal StrID As String)
        clsDL.SetParameter("action", "delete")
        clsDL.SetParameter("id", StrID)
        okScript = "window.location.href='frmGISIcons.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmGISIcons.aspx?action=report';"
        cancelScript = ""
        MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
    End Sub

    Public Sub Report()
        regLeft.Title = "GIS Icons"
        regLeft.Title = "GIS Icons"
        frmComment.Hidden = True
        clsGISIcons.ShowGrid(grdViews)
    End Sub

    Private Sub Edit(ByVal StrID As String)
        regCenter.Title = "Edit GIS Icons"
        Read(StrID)
    End Sub

    ''' <summary>
    ''' Runs the confirmed delete chosen by the stored Action parameter: one id, a ';'-separated id
    ''' list, or every record for a file name. Any other action deletes nothing and just refreshes
    ''' the grid.
    ''' </summary>
    Public Sub DeleteRecords()
        Dim i, intN As Integer
        Dim ID, StrAction, strRecordID, tmpField As String
        Dim ss() As String
        StrAction = clsDL.GetParameter("Action")
        strRecordID = clsDL.GetParameter("ID")
        ReDim ss(-1)

        Select Case StrAction
            Case "delete"
                clsGISIcons.DeleteByID(strRecordID)
            Case "deleterecords"
                ' The loop reads ss(1) to ss(intN), so it relies on StrParse returning the piece
                ' count with pieces from index 1; for "4;9" that means DeleteByID("4") then
                ' DeleteByID("9").
                intN = clsDL.StrParse(ss, strRecordID, ";")
                For i = 1 To intN
                    ID = ss(i)
                    clsGISIcons.DeleteByID(ID)
                Next
            Case "deletefile"
                clsGISIcons.DeleteForFile(strRecordID)
        End Select
        Report()
    End Sub

    ''' <summary>
    ''' Search goes through a redirect, not a direct grid refresh, so the search lands in the query
    ''' string and Page_Load's search branch does the filtering.
    ''' </summary>
    Private Sub btSearch_TriggerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSearch.TriggerClick
        Dim StrSearch As String
        StrSearch = Trim(btSearch.Text)
        If Len(StrSearch) = 0 Then
            MyMsgBox("Search Error", "Please enter a search string first!")
            Exit Sub
        End If
        GotoPage("frmGISIcons.aspx?action=search&searchfor=" & Server.UrlEncode(StrSearch), True)
    End Sub

    Private Sub cmdCancelComment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' The selected ids are joined and sent in the query string, so the next load stores them as
    ''' the ID parameter, shows the confirmation, and the dsc request deletes them one by one.
    ''' </summary>
    Private Sub btDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDelete.Click
        Dim intN As Integer
        Dim StrList As String
        Dim MyList As New System.Collections.Generic.List(Of String)
        MyList = Grid.SelectedRowID(grdViews)
        ' intN is the count minus one: no selection gives -1 and is rejected, one row gives 0, two
        ' rows give 1.
        intN = MyList.Count - 1
        If intN < 0 Then
            MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.")
            Exit Sub
        End If
        StrList = clsDL.ListToString(MyList)
        clsDL.SetParameter("action", "deleterecord")
        clsDL.SetParameter("id", StrList)
        GotoPage("frmGISIcons.aspx?action=deleterecords&id=" & StrList, True)
    End Sub

    Private Sub btEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btEdit.Click
        Dim intN As Integer
        Dim MyList As New List(Of String)
        MyList = Grid.SelectedRowID(grdViews)
        intN = MyList.Count - 1
        ' Only intN = 0 passes, meaning exactly one selected row; both zero and several selected
        ' rows get the message.
        If intN <> 0 Then
            MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.")
            Exit Sub
        End If
        StrID = MyList(0).ToString
        Edit(StrID)
    End Sub

    Private Sub btDelete1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btDelete1.Click
        ' The id comes from the form's ID box, so Delete works on the record loaded in the centre
        ' pane, not on the grid selection.
        StrID = txtBID.Text

        If Len(StrID) = 0 Then
            MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.")
            Exit Sub
        End If
        Delete(StrID)
    End Sub

    Private Sub btSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSave.Click
        Try
            ' A chosen image file is saved under GIS/Icons, and the value Save returns replaces
            ' the icon URL. Any exception is swallowed, so the record is still saved with the URL
            ' already in the box.
            If fileUIconURLFile.HasFile Then
                txtBIconURL.Text = fileUIconURLFile.Save("GIS/Icons")
            End If
        Catch ex As Exception

        End Try
        Save()
    End Sub

    Private Sub btExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btExit.Click
        GotoPage("frmGISIcons.aspx?action=exit", True)
    End Sub

    Private Sub btLike_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btLike.Click
        Dim intN As Integer
        Dim MyList As New List(Of String)
        MyList = Grid.SelectedRowID(grdViews)
        intN = MyList.Count - 1
        ' Rejects an empty selection. One or more selected rows are passed on as the joined ID list.
        If intN < 0 Then
            MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.")
            Exit Sub
        End If

        StrID = clsDL.ListToString(MyList)
        ' The joined selection is passed with ';' as its separator, so one call likes several
        ' records. No name is sent, unlike the single-record paths.
        clsLikes.Likes(StrID, ";", "GIS Icons", "", 0)
    End Sub

    Private Sub btLike1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btLike1.Click
        ' Likes the record loaded in the form, with its icon name; the ID box is not checked
        ' first.
        clsLikes.Likes(txtBID.Text, ";", "GIS Icons", txtBIconName.Text, 0)
    End Sub

    ''' <summary>
    ''' Comments on the record stored as RecordID and RecordName by btComment, btComment1 or the
    ''' grid's comment command. With nothing stored, the comment is refused.
    ''' </summary>
    Private Sub cmdApplyComment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdApplyComment.Click
        Dim RecordID, RecordName As String
        RecordID = clsDL.GetParameter("RecordID")
        RecordName = clsDL.GetParameter("RecordName")
        If Len(RecordID) = 0 Then
            MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.")
            Exit Sub
        End If
        ' CInt needs RecordID to be numeric; only emptiness is checked above.
        clsComments.Comments(txtAddComment.Text, "GIS_Icons", CInt(RecordID), RecordName, 0)
        frmComment.Hidden = True
    End Sub

    Private Sub btComment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btComment.Click
        Dim intN As Integer
        Dim MyList As New List(Of String)
        MyList = Grid.SelectedRowID(grdViews)
        intN = MyList.Count - 1
        ' Exactly one row must be selected.
        If intN <> 0 Then
            MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.")
            Exit Sub
        End If

        StrID = clsDL.ListToString(MyList)
        clsDL.SetParameter("RecordID", StrID)
        ' Takes the record name from field 2 of the VM-delimited row at SelectedRowIndex, the same
        ' layout the grid row commands read.
        clsDL.SetParameter("RecordName", clsDL.MvField(Grid.GetRow(grdViews, grdViews.SelectedRowIndex, clsDL.VM, True), 2, clsDL.VM))
        frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' Marks the form's record as the comment target and opens the comment panel; the check for an
    ''' empty id happens only when the comment is applied.
    ''' </summary>
    Private Sub btComment1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btComment1.Click
        StrID = txtBID.Text
        clsDL.SetParameter("RecordID", StrID)
        clsDL.SetParameter("RecordName", txtBIconName.Text)
        frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' Clone needs exactly one selected row (intN = 0), the same rule as Edit.
    ''' </summary>
    Private Sub btClone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btClone.Click
        Dim intN As Integer
        Dim MyList As New List(Of String)
        MyList = Grid.SelectedRowID(grdViews)
        intN = MyList.Count - 1
        If intN <> 0 Then
            MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.")
            Exit Sub
        End If

        StrID = MyList(0).ToString()
        Clone(StrID)
    End Sub

    Private Sub btClone1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btClone1.Click
        Clone(txtBID.Text)
    End Sub

    ''' <summary>
    ''' Only sets the new page index; the grid is not refilled here.
    ''' </summary>
    Protected Sub grdViews_PageIndexChange(ByVal sender As Object, ByVal e As FineUI.GridPageEventArgs) Handles grdViews.PageIndexChange
        grdViews.PageIndex = e.NewPageIndex
    End Sub

    ''' <summary>
    ''' Handles per-row command buttons. Edit, clone and delete use the grid row id, while like and
    ''' comment take the record id and name from fields 1 and 2 of the row data.
    ''' </summary>
    Protected Sub grdViews_RowCommand(ByVal sender As Object, ByVal e As FineUI.GridCommandEventArgs) Handles grdViews.RowCommand
        Dim strCommand, strRowID, RecordID, StrName, strLike, strData As String
        strCommand = e.CommandName
        strRowID = Grid.RowID(grdViews, e.RowIndex)
        strData = Grid.GetRow(grdViews, e.RowIndex, clsDL.VM, True)
        RecordID = ""
        StrName = ""

        Select Case strCommand.ToLower
            Case "edit"
                Edit(strRowID)
            Case "clone"
                Clone(strRowID)
            Case "delete"
                Delete(strRowID)
            Case "like"
                RecordID = clsDL.MvField(strData, 1, clsDL.VM)
                StrName = clsDL.MvField(strData, 2, clsDL.VM)
                clsLikes.Likes(RecordID, ";", "GIS Icons", StrName, 0)
            Case "comment"
                RecordID = clsDL.MvField(strData, 1, clsDL.VM)
                StrName = clsDL.MvField(strData, 2, clsDL.VM)
                clsDL.SetParameter("RecordID", RecordID)
                clsDL.SetParameter("RecordName", StrName)
                frmComment.Hidden = False
            Case "dislike"

        End Select
    End Sub

    ''' <summary>
    ''' A double-click opens the row in the edit form, the same as the row's edit command.
    ''' </summary>
    Protected Sub grdViews_RowDoubleClick(ByVal sender As Object, ByVal e As FineUI.GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        Dim strRowID As String
        strRowID = Grid.RowID(grdViews, e.RowIndex)
        Edit(strRowID)
    End Sub

    Protected Sub grdViews_RowDataBound(ByVal sender As Object, ByVal e As FineUI.GridRowEventArgs) Handles grdViews.RowDataBound

    End Sub

    Protected Sub grdViews_Sort(ByVal sender As Object, ByVal e As FineUI.GridSortEventArgs) Handles grdViews.Sort

    End Sub

    ''' <summary>
    ''' Resets the form. New passes "-1" so the ID box holds -1 until Save assigns a real id.
    ''' </summary>
    Private Sub Clear(Optional ByVal strRecordID As String = "")
        txtBID.Text = strRecordID
        txtBIconName.Text = ""
        txtBIconURL.Text = ""
    End Sub

    ''' <summary>
    ''' Stores edit as the action before loading, so a later Save updates this record rather than
    ''' creating one. An empty id leaves the form cleared.
    ''' </summary>
    Private Sub Read(ByVal strRecordID As String)
        clsDL.SetParameter("id", strRecordID)
        clsDL.SetParameter("action", "edit")
        Clear()
        If Len(strRecordID) = 0 Then
            Exit Sub
        End If
        Dim MyGISIcons As New clsGISIcons
        MyGISIcons.Read(strRecordID)
        With MyGISIcons
            txtBID.Text = .ID.ToString
            txtBIconName.Text = .IconName.ToString
            txtBIconURL.Text = .IconURL.ToString
        End With
    End Sub

    ''' <summary>
    ''' The stored action decides insert or update: only edit sets IsNew to False, and any other
    ''' action, for example create after New or clone, leaves the class default.
    ''' </summary>
    Private Sub Save()
        StrAction = LCase(clsDL.GetParameter("action"))
        Dim MyGISIcons As New clsGISIcons
        With MyGISIcons
            If StrAction = "edit" Then
                .IsNew = False
            End If
            ' Val turns the ID box into a number: "-1" after Clear gives -1, an empty box gives 0,
            ' and "12" gives 12.
            .ID = CLng(Val(txtBID.Text))
            .IconName = clsDL.ProperCase(txtBIconName.Text)
            .IconURL = txtBIconURL.Text
            .Save()
        End With
        ' Reloading through Edit resets the stored action to edit and shows what was saved, and
        ' Report refreshes the grid with the change.
        Edit(MyGISIcons.ID)
        Report()
    End Sub

    ''' <summary>
    ''' Imports a whole file of icon records. The data is read from the upload control, and the
    ''' file-name token is passed along as well, so the deletefile action can later remove that
    ''' file's records.
    ''' </summary>
    Private Sub btUpload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btUpload.Click
        Dim FileName As String
        Dim Data As String
        ''get the file name selected
        FileName = ""
        If FileToUpload.HasFile = False Then
            MyAlert("File Error", "The file to import has not been selected. Please select one from the list.", "")
            Exit Sub
        End If
        FileName = FileToUpload.PostedFile.FileName()
        MyAlert("Import Gis Icons File", "You have selected to import a file." & vbCrLf & "Please ensure that this file meets the import requirements." & vbCrLf & vbCrLf & "File Name: " & FileName, "")
        ''get the data of the file to import
        Data = Files.File_Data(FileToUpload)

        ' ImportFile gets the token taken from the posted file name plus the file contents, and
        ' the grid is refreshed afterwards.
        clsGISIcons.ImportFile(Files.File_Token(FileName, Files.FileTokenType.FileName), Data)
        Report()
    End Sub

    ''' <summary>
    ''' Copies a record. An id passed in replaces the stored id parameter; with none, the stored id
    ''' is used, as in Page_Load's clone branch.
    ''' </summary>
    Private Sub Clone(Optional ByVal StrID As String = "")
        clsDL.SetParameter("action", "clone")
        If Len(StrID) > 0 Then
            clsDL.SetParameter("id", StrID)
        End If
        StrID = clsDL.GetParameter("id")
        Dim MyGISIcons = New clsGISIcons
        MyGISIcons.Read(StrID)
        ' Setting ID to -1 before Save writes the read fields as a separate record; Edit then
        ' loads whatever ID the object holds after Save.
        MyGISIcons.ID = -1
        MyGISIcons.Save()
        Edit(MyGISIcons.ID)
        Report()
    End Sub
End Class
