' Shows GIS item records in a grid, edits one record in a side form, and handles create, clone,
' delete, like, comment and file import. Page_Load builds the toolbars on every request so their
' handlers can fire. Only on the first request does it read the action and id from the query
' string and pick a mode. Deletion takes two requests: a confirmation dialog's Yes script reloads
' the page with a short action code and a token, and that second request runs DeleteRecords.
' Values needed across requests (action, id, the record being commented on) go through
' clsDL.SetParameter and come back through clsDL.GetParameter, and most actions end by calling
' Report to redraw the grid.
Imports FineUI
Imports Kimmo
Imports Kimmo.clsFineUI
Imports Kimmo.clsFineUI.ToolBar
Imports Kimmo.WebSite
Imports System.Web.UI

Public Class frmGISItems
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Record id from the query string; several click handlers overwrite it with the id they act on
    ''' before calling Edit, Delete or Clone.
    ''' </summary>
    Dim StrID As String
    ''' <summary>
    ''' Lower-cased query action, emptied when clsDL.DeleteUnconfirmed returns True for it; Save
    ''' later reuses it to hold the stored action.
    ''' </summary>
    Dim StrAction As String
    ''' <summary>
    ''' Search text, set only when the action is search.
    ''' </summary>
    Dim StrSearchFor As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Controls are created on every request, postbacks included and before the IsPostBack
        ' exit, so the WithEvents handlers below are attached when a postback event is raised.
        cmdApplyComment = AddButton(tblComment, "cmdApplyComment", "Add Comment", Icon.Accept, "", "Add a comment")
        cmdCancelComment = AddButton(tblComment, "cmdCancelComment", "Cancel", Icon.Cross, "", "Cancel the comment")

        btNew = AddButton(tblLeft, "buttNew", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record")
        btEdit = AddButton(tblLeft, "buttEdit", "Edit", Icon.None, "~/images/edit16.gif", "Edit record")
        btClone = AddButton(tblLeft, "buttClone", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record")
        btDelete = AddSplitButton(tblLeft, "buttDelete", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record")
        btReport = AddButton(tblLeft, "buttReport", "Report", Icon.None, "~/images/report16.gif", "View all records")
        btPrint = AddSplitButton(tblLeft, "buttPrint", "Print", Icon.None, "~/images/print.gif", "Print All Records", "frmReports.aspx?report=gisitems")
        AddFill(tblLeft)
        btSearch = AddTriggerBox(tblLeft, "btSearch", "Search", "", TriggerIcon.Search, "Search for records", 300)

        btNew1 = AddButton(tblCenter, "buttNew1", "New", Icon.None, "~/images/newsomething16.gif", "Add a new record")
        btSave = AddButton(tblCenter, "buttSave", "Save", Icon.None, "~/images/save16.gif", "Save record")
        btClone1 = AddButton(tblCenter, "buttClone1", "Clone", Icon.None, "~/images/taborder16.gif", "Clone record")
        btDelete1 = AddButton(tblCenter, "buttDelete1", "Delete", Icon.None, "~/images/deletex16.gif", "Delete record")
        btLike1 = AddButton(tblCenter, "btLike1", "", Icon.None, "~/images/like.gif", "I like")
        btComment1 = AddButton(tblCenter, "btComment1", "", Icon.None, "~/images/commentt16.gif", "Add a comment")

        AddFill(tblBottom)
        AddSeparator(tblBottom)
        AddText(tblBottom, "txtImport", "Import")
        FileToUpload = AddFileUpload(tblBottom, "FileToUpload", "Import GIS Items file", 200)
        btUpload = AddButton(tblBottom, "btUpload", "Upload", Icon.PageWhitePut, "", "Upload file")

        ' Save posts only when SimpleForm1 passes FineUI validation, so field rules on the edit
        ' form stop btSave_Click from running.
        btSave.ValidateForms = {"SimpleForm1"}

        StrAction = LCase(GetQueryValue("action"))
        ' When the action is dropped here, the page still draws the grid but no mode case below
        ' matches.
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = GetQueryValue("id")

        regLeft.Title = "GIS Items"
        ' The rest runs only on the first request; on postbacks only the clicked control's handler
        ' runs.
        If (IsPostBack) Then Exit Sub

        frmComment.Hidden = True
        ' Query values are stored so that handlers on later postbacks, which skip this block, can
        ' read them through clsDL.GetParameter.
        If (Len(StrID) > 0) Then clsDL.SetParameter("ID", StrID)
        If (Len(StrAction) > 0) Then clsDL.SetParameter("Action", StrAction)
        ' The grid is drawn before the mode is chosen, so most cases only fill the side form or
        ' show a dialog over it.
        Report()
        Select Case LCase(StrAction)
            Case "new"
                regCenter.Title = "Add New GIS Items"
                ' Puts -1 in the id box, the same id Clone assigns before saving a copy; Save
                ' turns the text into ID -1.
                Clear("-1")
            Case "edit"
                regCenter.Title = "Edit GIS Items"
                Edit(StrID)
            Case "report"
                regCenter.Title = "GIS Items"
            ' dc, dsc and df are the second step of the three confirmations below; each rewrites
            ' the stored Action to the value DeleteRecords switches on and uses the ID stored
            ' above.
            Case "dc"
                clsDL.SetParameter("Action", "delete")
                DeleteRecords()
            Case "dsc"
                clsDL.SetParameter("Action", "deleterecords")
                DeleteRecords()
            ' Here the id query value is a file name rather than a record id; it is HTML-encoded
            ' before going into the prompt.
            Case "deletefile"
                ' The Yes URL carries only the action code and a fresh delete token, not the id,
                ' so the delete relies on the id stored by this request.
                okScript = "window.location.href='frmGISItems.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmGISItems.aspx?action=report';"
                cancelScript = ""
                MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & Server.HtmlEncode(StrID) & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "df"
                clsDL.SetParameter("Action", "deletefile")
                DeleteRecords()
            ' The id is expected to be a semicolon-separated list, as built by btDelete_Click.
            Case "deleterecords"
                okScript = "window.location.href='frmGISItems.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmGISItems.aspx?action=report';"
                cancelScript = ""
                MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "delete"
                okScript = "window.location.href='frmGISItems.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmGISItems.aspx?action=report';"
                cancelScript = ""
                MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "exit"
            Case "search"
                StrSearchFor = GetQueryValue("searchfor")
                ' Replaces the unfiltered grid drawn by Report with one filtered on the ItemName
                ' column.
                clsGISItems.ShowGrid(grdViews, "ItemName", StrSearchFor)
            Case "clone"
                ' With no argument, Clone copies the record whose id was stored from the query
                ' string.
                Clone()
        End Select
    End Sub

#Region "Toolbar Controls"

    ''' <summary>
    ''' These controls are assigned in Page_Load rather than declared in markup; WithEvents lets the
    ''' Handles clauses bind to whatever instance is assigned there.
    ''' </summary>
    Private WithEvents btSave As Global.FineUI.Button
    Private WithEvents btEdit As Global.FineUI.Button
    Private WithEvents btDelete As Global.FineUI.SplitButton
    Private WithEvents btDelete1 As Global.FineUI.Button
    Private WithEvents btClone As Global.FineUI.Button
    Private WithEvents btClone1 As Global.FineUI.Button
    Private WithEvents btReport As Global.FineUI.Button
    Private WithEvents btPrint As Global.FineUI.SplitButton
    Private WithEvents btExit As Global.FineUI.Button
    Private WithEvents btSearch As Global.FineUI.TriggerBox
    Private WithEvents btNew As Global.FineUI.Button
    Private WithEvents btNew1 As Global.FineUI.Button

#End Region

#Region "Create Toolbar Events"

    ''' <summary>
    ''' Both New buttons store action create and id -1, so a following Save does not take the edit
    ''' path and sends ID -1.
    ''' </summary>
    Private Sub btNew_Click(sender As Object, e As EventArgs) Handles btNew.Click
        clsDL.SetParameter("action", "create")
        clsDL.SetParameter("id", "-1")
        Clear("-1")
    End Sub

    Private Sub btNew1_Click(sender As Object, e As EventArgs) Handles btNew1.Click
        clsDL.SetParameter("action", "create")
        clsDL.SetParameter("id", "-1")
        Clear("-1")
    End Sub

    Private Sub btReport_Click(sender As Object, e As EventArgs) Handles btReport.Click
        Report()
    End Sub

    ''' <summary>
    ''' Single-record delete from the form or a grid row. It stores the id and shows the same prompt
    ''' as action=delete, and Yes reloads with action=dc, which deletes that stored id.
    ''' </summary>
    Sub Delete(ByVal StrID As String)
        clsDL.SetParameter("action", "delete")
        clsDL.SetParameter("id", StrID)
        okScript = "window.location.href='frmGISItems.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmGISItems.aspx?action=report';"
        cancelScript = ""
        MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
    End Sub

    ''' <summary>
    ''' Hides the comment panel and redraws the grid unfiltered; called after each change so the
    ''' grid shows the saved data.
    ''' </summary>
    Sub Report()
        regLeft.Title = "GIS Items"
        regLeft.Title = "GIS Items"
        frmComment.Hidden = True
        clsGISItems.ShowGrid(grdViews, "", "")
    End Sub
    ''' <summary>
    ''' Read also stores action edit, so a Save after Edit clears IsNew.
    ''' </summary>
    Private Sub Edit(ByVal StrID As String)
        regCenter.Title = "Edit GIS Items"
        Read(StrID)
    End Sub

    ''' <summary>
    ''' Runs the delete chosen by the stored Action: one id, a semicolon list of ids, or every
    ''' record for a file name. Any other action deletes nothing and only redraws the grid.
    ''' </summary>
    Sub DeleteRecords()
        Dim i As Integer
        Dim strRecord As String
        Dim rCount As Integer
        Dim arrRecord As String()

        Dim action As String = clsDL.GetParameter("Action")
        Dim StrID As String = clsDL.GetParameter("ID")
        ' arrRecord starts empty; clsDL.StrParse fills it and returns the item count.
        ReDim arrRecord(-1)

        Select Case action
            Case "delete"
                clsGISItems.DeleteByID(StrID)
            Case "deleterecords"
                rCount = clsDL.StrParse(arrRecord, StrID, ";", -1)
                ' The loop runs from index 1, so it relies on StrParse storing items from 1; for
                ' example, "4;9" gives rCount 2 and deletes 4, then 9.
                For i = 1 To rCount
                    strRecord = arrRecord(i)
                    clsGISItems.DeleteByID(strRecord)
                Next
            Case "deletefile"
                clsGISItems.DeleteForFile(StrID)
        End Select
        Report()
    End Sub

#End Region

#Region "Toolbar Functions"

    ''' <summary>
    ''' Empty or all-space text is rejected. Otherwise the page reloads with action=search, so
    ''' Page_Load builds the filtered grid on a first request.
    ''' </summary>
    Private Sub btSearch_TriggerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btSearch.TriggerClick
        Dim StrSearchFor As String
        StrSearchFor = Trim(btSearch.Text)
        If (Len(StrSearchFor) = 0) Then
            MyMsgBox("Search Error", "Please enter a search string first!")
            Exit Sub
        End If
        GotoPage("frmGISItems.aspx?action=search&searchfor=" & Server.UrlEncode(StrSearchFor), True)
    End Sub

    Private Sub cmdCancelComment_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' Joins every selected row id with semicolons and reloads with action=deleterecords to show
    ''' the confirmation; for example, rows 4 and 9 give id=4;9.
    ''' </summary>
    Private Sub btDelete_Click(sender As Object, e As EventArgs) Handles btDelete.Click
        Dim StrIDs As String
        Dim selCnt As Integer
        Dim sIDs As List(Of String)
        sIDs = New List(Of String)
        sIDs = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        ' selCnt is the count minus one, so -1 means no row is selected.
        selCnt = sIDs.Count - 1
        If (selCnt < 0) Then
            MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.")
            Exit Sub
        End If
        StrIDs = clsDL.ListToString(sIDs, ";")
        clsDL.SetParameter("action", "deleterecord")
        clsDL.SetParameter("id", StrIDs)
        GotoPage("frmGISItems.aspx?action=deleterecords&id=" & StrIDs, True)
    End Sub

    ''' <summary>
    ''' selCnt &lt;&gt; 0 rejects both an empty selection and more than one row, so exactly one
    ''' selected row is loaded.
    ''' </summary>
    Private Sub btEdit_Click(sender As Object, e As EventArgs) Handles btEdit.Click
        Dim selCnt As Integer
        Dim sIDs As List(Of String)

        sIDs = New List(Of String)
        sIDs = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        selCnt = sIDs.Count - 1
        If (selCnt <> 0) Then
            MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.")
            Exit Sub
        End If
        StrID = sIDs.Item(0).ToString()
        Edit(StrID)
    End Sub

    ''' <summary>
    ''' Deletes the record shown in the form; an empty id box, as left by Clear(), is rejected.
    ''' </summary>
    Private Sub btDelete1_Click(sender As Object, e As EventArgs) Handles btDelete1.Click
        StrID = txtBID.Text
        If (Len(StrID) = 0) Then
            MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.")
            Exit Sub
        End If
        Delete(StrID)
    End Sub

    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        Save()
    End Sub

    Private Sub btExit_Click(sender As Object, e As EventArgs) Handles btExit.Click
        GotoPage("frmGISItems.aspx?action=exit", True)
    End Sub
    ''' <summary>
    ''' Likes every selected row in one call, passing the semicolon-joined ids with ";" as their
    ''' separator.
    ''' </summary>
    Private Sub btLike_Click(sender As Object, e As EventArgs) Handles btLike.Click
        Dim selCnt As Integer
        Dim sIDs As List(Of String)

        sIDs = New List(Of String)
        sIDs = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        selCnt = sIDs.Count - 1
        ' Only an empty selection is rejected here.
        If (selCnt < 0) Then
            MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.")
            Exit Sub
        End If
        StrID = clsDL.ListToString(sIDs, ";")
        clsLikes.Likes(StrID, ";", "GIS Items", "", 0, "")
    End Sub

    ''' <summary>
    ''' Passes the form's id box and item name straight to clsLikes.Likes.
    ''' </summary>
    Private Sub btLike1_Click(sender As Object, e As EventArgs) Handles btLike1.Click
        clsLikes.Likes(txtBID.Text, ";", "GIS Items", txtBItemName.Text, 0, "")
    End Sub

    ''' <summary>
    ''' Comments on the record chosen earlier by btComment_Click, btComment1_Click or the grid's
    ''' comment command, all of which store RecordID and RecordName. CInt throws if the stored id is
    ''' not numeric.
    ''' </summary>
    Private Sub cmdApplyComment_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdApplyComment.Click
        Dim StrID As String
        Dim StrName As String
        StrID = clsDL.GetParameter("RecordID")
        StrName = clsDL.GetParameter("RecordName")
        If (Len(StrID) = 0) Then
            MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.")
            Exit Sub
        End If
        clsComments.Comments(txtAddComment.Text, "GIS_Items", CInt(StrID), StrName, 0, "")
        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' Needs exactly one selected row. Its id becomes RecordID and the second field of its row text
    ''' becomes RecordName, then the panel opens for cmdApplyComment.
    ''' </summary>
    Private Sub btComment_Click(sender As Object, e As EventArgs) Handles btComment.Click
        Dim selCnt As Integer
        Dim sIDs As List(Of String)

        sIDs = New List(Of String)
        sIDs = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        selCnt = sIDs.Count - 1
        If (selCnt <> 0) Then
            MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.")
            Exit Sub
        End If
        StrID = clsDL.ListToString(sIDs, ";")
        clsDL.SetParameter("RecordID", StrID)
        clsDL.SetParameter("RecordName", clsDL.MvField(clsFineUI.Grid.GetRow(grdViews, grdViews.SelectedRowIndex, clsDL.VM, True), 2, clsDL.VM))
        frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' Opens the panel even when the id box is empty; cmdApplyComment then rejects the empty
    ''' RecordID.
    ''' </summary>
    Private Sub btComment1_Click(sender As Object, e As EventArgs) Handles btComment1.Click
        StrID = txtBID.Text
        clsDL.SetParameter("RecordID", StrID)
        clsDL.SetParameter("RecordName", txtBItemName.Text)
        frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' Needs exactly one selected row, then copies that record through Clone.
    ''' </summary>
    Private Sub btClone_Click(sender As Object, e As EventArgs) Handles btClone.Click
        Dim selCnt As Integer
        Dim sIDs As List(Of String)

        sIDs = New List(Of String)
        sIDs = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        selCnt = sIDs.Count - 1
        If (selCnt <> 0) Then
            MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.")
            Exit Sub
        End If
        StrID = sIDs.Item(0).ToString()
        Clone(StrID)
    End Sub

    Private Sub btClone1_Click(sender As Object, e As EventArgs) Handles btClone1.Click
        Clone(txtBID.Text)
    End Sub


#End Region

#Region "Grid Events"

    Protected Sub grdViews_PageIndexChange(ByVal sender As Object, ByVal e As GridPageEventArgs) Handles grdViews.PageIndexChange
        grdViews.PageIndex = e.NewPageIndex
    End Sub


    ''' <summary>
    ''' Edit, clone and delete use the grid's row id at position 0. Like and comment take the id and
    ''' name from fields 1 and 2 of the row text, so both depend on the grid's column layout.
    ''' Dislike does nothing.
    ''' </summary>
    Protected Sub grdViews_RowCommand(ByVal sender As Object, ByVal e As GridCommandEventArgs) Handles grdViews.RowCommand
        Dim strCommand As String = e.CommandName
        Dim strID As String
        Dim strItemID As String
        Dim strItemName As String
        Dim strRowInfo As String

        strID = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        strRowInfo = clsFineUI.Grid.GetRow(grdViews, e.RowIndex, clsDL.VM, True)
        strItemID = ""
        strItemName = ""
        Select Case strCommand.ToLower()
            Case "edit"
                Edit(strID)
            Case "clone"
                Clone(strID)
            Case "delete"
                Delete(strID)
            Case "like"
                strItemID = clsDL.MvField(strRowInfo, 1, clsDL.VM)
                strItemName = clsDL.MvField(strRowInfo, 2, clsDL.VM)
                clsLikes.Likes(strItemID, ";", "GIS Items", strItemName, 0, "")
            Case "comment"
                strItemID = clsDL.MvField(strRowInfo, 1, clsDL.VM)
                strItemName = clsDL.MvField(strRowInfo, 2, clsDL.VM)
                clsDL.SetParameter("RecordID", strItemID)
                clsDL.SetParameter("RecordName", strItemName)
                frmComment.Hidden = False
            Case "dislike"

        End Select
    End Sub

    ''' <summary>
    ''' Double-clicking a row loads that record into the edit form.
    ''' </summary>
    Protected Sub grdViews_RowDoubleClick(ByVal sender As Object, ByVal e As GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        Dim strID As String = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        Edit(strID)
    End Sub

    Protected Sub grdViews_RowDataBound(ByVal sender As Object, ByVal e As GridRowEventArgs) Handles grdViews.RowDataBound

    End Sub

    Protected Sub grdViews_Sort(ByVal sender As Object, ByVal e As GridSortEventArgs) Handles grdViews.Sort

    End Sub

#End Region

#Region "GIS Items Functions"

    ''' <summary>
    ''' With no argument, the id box becomes empty, which Read relies on before loading and which
    ''' btDelete1_Click treats as no record.
    ''' </summary>
    Private Sub Clear(Optional ByVal strID As String = "")
        txtBID.Text = strID
        txtBItemName.Text = ""
    End Sub

    ''' <summary>
    ''' Stores the id and action edit before loading, so Save stays on the edit path even if nothing
    ''' is read. An empty id stops after the form is cleared.
    ''' </summary>
    Private Sub Read(ByVal strID As String)
        clsDL.SetParameter("id", strID)
        clsDL.SetParameter("action", "edit")
        Clear()
        If (Len(strID) = 0) Then Exit Sub
        Dim GISItems As New clsGISItems
        GISItems.Read(strID)
        With GISItems
            txtBID.Text = .ID.ToString()
            txtBItemName.Text = .ItemName.ToString()
        End With
    End Sub

    ''' <summary>
    ''' Only the stored action decides whether the record is new: edit clears IsNew, while create,
    ''' clone or any other value leaves the clsGISItems default.
    ''' </summary>
    Private Sub Save()
        StrAction = LCase(clsDL.GetParameter("action"))
        Dim GISItems As New clsGISItems()
        With GISItems
            If (StrAction = "edit") Then
                .IsNew = False
            End If

            ' Val turns non-numeric text into 0 instead of raising an error; "-1" gives -1.
            .ID = CLng(Val(txtBID.Text))
            .ItemName = clsDL.ProperCase(txtBItemName.Text, "\")
            .Save()
        End With
        ' Reloads the record by the ID it holds after Save, which also stores action edit, so a
        ' second Save updates the same record.
        Edit(CStr(GISItems.ID))
        Report()
    End Sub

    Private WithEvents FileToUpload As Global.FineUI.FileUpload
    Private WithEvents btUpload As Global.FineUI.Button
    ''' <summary>
    ''' The delete paths fill these fields before passing them to MyConfirmation.
    ''' </summary>
    Private okScript As String
    Private cancelScript As String
    Private WithEvents btLike As Global.FineUI.Button
    Private WithEvents btDislike As Global.FineUI.Button
    Private WithEvents btComment As Global.FineUI.Button
    Private WithEvents btLike1 As Global.FineUI.Button
    Private WithEvents btDislike1 As Global.FineUI.Button
    Private WithEvents btComment1 As Global.FineUI.Button
    Private WithEvents cmdApplyComment As Global.FineUI.Button
    Private WithEvents cmdCancelComment As Global.FineUI.Button

#End Region

#Region "GIS Items File Upload"

    ''' <summary>
    ''' Requires a selected file and shows an alert with its name. It then reads the posted content
    ''' and imports it under the file name that Files.File_Token returns without its extension,
    ''' splitting on "\".
    ''' </summary>
    Private Sub btUpload_Click(sender As Object, e As EventArgs) Handles btUpload.Click
        Dim file_name As String = ""
        Dim str_File As String
        If Not FileToUpload.HasFile Then
            MyAlert("File Error", "The file to import has not been selected. Please select one from the list.", "")
            Exit Sub
        End If

        file_name = FileToUpload.PostedFile.FileName
        MyAlert("Import Gis Items File", "You have selected to import a file." & vbCrLf & "Please ensure that this file meets the import requirements." & vbCrLf & vbCrLf & "File Name: " & file_name, "")
        str_File = Files.File_Data(FileToUpload)
        clsGISItems.ImportFile(Files.File_Token(file_name, Files.FileTokenType.File_Name_No_Ext, "\", False), str_File)
        Report()
    End Sub

    ''' <summary>
    ''' An empty argument keeps the stored id, which is how the Page_Load clone case copies the
    ''' record from the query string.
    ''' </summary>
    Private Sub Clone(Optional ByVal StrID As String = "")
        clsDL.SetParameter("action", "clone")
        If (Len(StrID) > 0) Then
            clsDL.SetParameter("id", StrID)
        End If
        StrID = clsDL.GetParameter("id")
        Dim GISItems As New clsGISItems
        GISItems.Read(StrID)
        ' The copy is saved with ID -1. Edit then loads it by the ID it holds after Save and
        ' leaves action edit stored.
        GISItems.ID = -1
        GISItems.Save()
        Edit(CStr(GISItems.ID))
        Report()

    End Sub

#End Region

End Class
