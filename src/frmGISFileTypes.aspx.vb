Imports Kimmo

Partial Public Class frmGISFileTypes
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Split button that turns the grid's selected rows into one semicolon-joined id list and sends
    ''' it through the confirmation round trip in Page_Load.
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
    ''' Page fields are rebuilt on every request, so anything that must survive between requests
    ''' (action, id, comment target) is kept with clsDL.SetParameter rather than here.
    ''' </summary>
    Dim StrID As String
    Dim StrAction As String
    Dim StrSearchFor As String

    Private WithEvents btUpload As FineUI.Button

    ''' <summary>
    ''' Client-side scripts handed to MyConfirmation; the Yes script reloads the page with a confirm
    ''' action and a token from clsDL.DeleteToken.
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
    ''' The toolbars are rebuilt on every request, postbacks included, and before the IsPostBack
    ''' exit, because dynamically added FineUI controls must exist again for their Click handlers to
    ''' fire.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        cmdApplyComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdApplyComment", "Add Comment", FineUI.Icon.Add, "", "Add a comment", "", "", FineUI.IconAlign.Right, FineUI.ButtonSize.Default, FineUI.ArrowAlign.Right)
        cmdCancelComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdCancelComment", "Cancel", FineUI.Icon.ApplicationDelete, "", "Cancel the comment", "", "", FineUI.IconAlign.Right, FineUI.ButtonSize.Default, FineUI.ArrowAlign.Right)

        btNew = clsFineUI.ToolBar.AddButton(tblLeft, "buttNew", "New", FineUI.Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", FineUI.IconAlign.Right, FineUI.ButtonSize.Default, FineUI.ArrowAlign.Right)
        btEdit = clsFineUI.ToolBar.AddButton(tblLeft, "buttEdit", "Edit", FineUI.Icon.None, "~/images/edit16.gif", "Edit record", "", "", FineUI.IconAlign.Right, FineUI.ButtonSize.Default, FineUI.ArrowAlign.Right)
        btClone = clsFineUI.ToolBar.AddButton(tblLeft, "buttClone", "Clone", FineUI.Icon.None, "~/images/taborder16.gif", "Clone record", "", "", FineUI.IconAlign.Right, FineUI.ButtonSize.Default, FineUI.ArrowAlign.Right)
        btDelete = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttDelete", "Delete", FineUI.Icon.None, "~/images/deletex16.gif", "Delete record", "", "", FineUI.IconAlign.Right, FineUI.ButtonSize.Default, FineUI.ArrowAlign.Right)
        btReport = clsFineUI.ToolBar.AddButton(tblLeft, "buttReport", "Report", FineUI.Icon.None, "~/images/report16.gif", "View all records", "", "", FineUI.IconAlign.Right, FineUI.ButtonSize.Default, FineUI.ArrowAlign.Right)
        btPrint = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttPrint", "Print", FineUI.Icon.None, "~/images/print.gif", "Print All Records", "frmReports.aspx?report=gisfiletypes", "", FineUI.IconAlign.Right, FineUI.ButtonSize.Default, FineUI.ArrowAlign.Right)

        clsFineUI.ToolBar.AddFill(tblLeft)
        btSearch = clsFineUI.ToolBar.AddTriggerBox(tblLeft, "btSearch", "Search", "", FineUI.TriggerIcon.Search, "Search for records", 300)

        btNew1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttNew1", "New", FineUI.Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", FineUI.IconAlign.Right, FineUI.ButtonSize.Default, FineUI.ArrowAlign.Right)
        btSave = clsFineUI.ToolBar.AddButton(tblCenter, "buttSave", "Save", FineUI.Icon.None, "~/images/save16.gif", "Save record", "", "", FineUI.IconAlign.Right, FineUI.ButtonSize.Default, FineUI.ArrowAlign.Right)
        btClone1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttClone1", "Clone", FineUI.Icon.None, "~/images/taborder16.gif", "Clone record", "", "", FineUI.IconAlign.Right, FineUI.ButtonSize.Default, FineUI.ArrowAlign.Right)
        btDelete1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttDelete1", "Delete", FineUI.Icon.None, "~/images/deletex16.gif", "Delete record", "", "", FineUI.IconAlign.Right, FineUI.ButtonSize.Default, FineUI.ArrowAlign.Right)

        btLike1 = clsFineUI.ToolBar.AddButton(tblCenter, "btLike1", "", FineUI.Icon.None, "~/images/like.gif", "I like", "", "", FineUI.IconAlign.Right, FineUI.ButtonSize.Default, FineUI.ArrowAlign.Right)
        btComment1 = clsFineUI.ToolBar.AddButton(tblCenter, "btComment1", "", FineUI.Icon.None, "~/images/commentt16.gif", "Add a comment", "", "", FineUI.IconAlign.Right, FineUI.ButtonSize.Default, FineUI.ArrowAlign.Right)

        ' Makes FineUI validate SimpleForm1 on the client before the Save postback is sent.
        btSave.ValidateForms = New String() {"SimpleForm1"}

        StrAction = LCase(WebSite.GetQueryValue("action"))
        ' When clsDL.DeleteUnconfirmed reports the action as unconfirmed, the action is blanked,
        ' so the request falls through to the plain report below.
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")
        regLeft.Title = "GIS FileTypes"

        ' Everything after this runs only on the first GET of a URL; button clicks are handled by
        ' their own event handlers.
        If IsPostBack Then Return
        frmComment.Hidden = True
        ' Only non-empty query values overwrite the stored parameters. A confirmation URL such as
        ' action=dc carries no id, so the ID stored by the earlier request stays in place for
        ' DeleteRecords.
        If Len(StrID) > 0 Then clsDL.SetParameter("ID", StrID)
        If Len(StrAction) > 0 Then clsDL.SetParameter("Action", StrAction)

        ' The grid is filled before the action switch, so "search" below replaces this full
        ' listing with a filtered one.
        Report()

        ' Delete requests take two page loads. For example, ?action=delete&id=7 stores ID=7 and
        ' asks for confirmation. Yes loads ?action=dc&token=…, which stores Action=delete and
        ' calls DeleteRecords, and that deletes record 7.
        Select Case LCase(StrAction)
            Case "new"
                regCenter.Title = "Add New GIS FileTypes"
                ' The integer -1 becomes the string "-1" in txtBID, so Save later gets ID -1 from
                ' Val.
                Me.Clear(-1)
            Case "edit"
                regCenter.Title = "Edit GIS FileTypes"
                Me.Edit(StrID)
            Case "report"
                regCenter.Title = "GIS FileTypes"
            Case "dc"
                ' Translates the confirm action back into the action name that DeleteRecords
                ' switches on.
                clsDL.SetParameter("Action", "delete")
                Me.DeleteRecords()
            Case "dsc"
                clsDL.SetParameter("Action", "deleterecords")
                Me.DeleteRecords()
            Case "deletefile"
                'The user wants to delete a file
                okScript = "window.location.href='frmGISFileTypes.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmGISFileTypes.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & System.Web.HttpUtility.HtmlEncode(StrID) & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "df"
                'Here the user has confirmed to delete all the records for the selected file
                clsDL.SetParameter("Action", "deletefile")
                Me.DeleteRecords()
            Case "deleterecords"
                'The user wants to delete the selected records
                okScript = "window.location.href='frmGISFileTypes.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmGISFileTypes.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "delete"
                'The user wants to delete a record
                okScript = "window.location.href='frmGISFileTypes.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmGISFileTypes.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
            Case "exit"
                'Go back to report
            Case "search"
                ' The search text arrives URL-encoded from btSearch_TriggerClick and is matched
                ' against the FileTypeName column.
                StrSearchFor = WebSite.GetQueryValue("searchfor")
                clsGISFileTypes.ShowGrid(grdViews, "FileTypeName", StrSearchFor)
            Case "clone"
                ' Clone is called with no id, so it uses the ID parameter stored a few lines
                ' above.
                Me.Clone()
        End Select

    End Sub

    Private Sub btNew_Click(sender As Object, e As EventArgs) Handles btNew.Click

        ' Storing action "create" keeps Save from setting IsNew to False, because only "edit" does
        ' that.
        clsDL.SetParameter("action", "create")
        clsDL.SetParameter("id", "-1")
        Me.Clear(-1)

    End Sub

    Private Sub btNew1_Click(sender As Object, e As EventArgs) Handles btNew1.Click

        clsDL.SetParameter("action", "create")
        clsDL.SetParameter("id", "-1")
        Me.Clear(-1)

    End Sub

    Private Sub btReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btReport.Click

        Me.Report()

    End Sub

    ''' <summary>
    ''' Stores the id and action so the dc confirmation request can delete this single record. It is
    ''' shared by the form's Delete button and the grid's delete row command.
    ''' </summary>
    Public Sub Delete(StrID As String)
        clsDL.SetParameter("action", "delete")
        clsDL.SetParameter("id", StrID)
        okScript = "window.location.href='frmGISFileTypes.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmGISFileTypes.aspx?action=report';"
        cancelScript = ""
        clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
    End Sub

    ''' <summary>
    ''' Hides the comment panel and reloads the whole grid without a filter. It is called after
    ''' every save, clone, delete and import so the list shows the change.
    ''' </summary>
    Public Sub Report()

        regLeft.Title = "GIS FileTypes"
        regLeft.Title = "GIS FileTypes"
        frmComment.Hidden = True
        clsGISFileTypes.ShowGrid(grdViews)

    End Sub

    ''' <summary>
    ''' Reads the record into the form. Through Read, it also stores action "edit" so the next Save
    ''' updates rather than inserts.
    ''' </summary>
    Private Sub Edit(StrID As String)

        regCenter.Title = "Edit GIS FileTypes"
        Me.Read(StrID)

    End Sub

    ''' <summary>
    ''' Dispatches on the stored Action: a single id, a semicolon list of ids, or every record for
    ''' one file. Any other action deletes nothing but still refreshes the grid.
    ''' </summary>
    Public Sub DeleteRecords()

        Dim i As Integer
        Dim strID As String
        Dim IDCount As Integer

        ' These locals shadow the page fields of the same name; only the values stored with clsDL
        ' are used here.
        Dim StrAction As String
        Dim StrID1 As String

        StrAction = clsDL.GetParameter("Action")
        StrID1 = clsDL.GetParameter("ID")

        Dim arrID(-1) As String

        Select Case StrAction
            Case "delete"
                clsGISFileTypes.DeleteByID(StrID1)
            Case "deleterecords"
                ' The loop reads arrID from index 1 through IDCount, matching how StrParse fills
                ' the array.
                IDCount = clsDL.StrParse(arrID, StrID1, ";")
                For i = 1 To IDCount
                    strID = arrID(i)
                    clsGISFileTypes.DeleteByID(strID)
                Next i
            Case "deletefile"
                clsGISFileTypes.DeleteForFile(StrID1)
        End Select

        Me.Report()

    End Sub

    Private Sub btSearch_TriggerClick(sender As Object, e As EventArgs) Handles btSearch.TriggerClick
        ' Trims the text first, so a box holding only spaces counts as empty and shows the error
        ' instead of searching.
        Dim str As String = Trim(btSearch.Text)
        If Len(str) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!", FineUI.MessageBoxIcon.Error)
            Return
        End If
        ' Navigates rather than filtering in place, so the search runs through Page_Load's
        ' "search" case and the URL can be reloaded.
        clsFineUI.GotoPage("frmGISFileTypes.aspx?action=search&searchfor=" & Server.UrlEncode(str), True)
    End Sub

    Private Sub cmdCancelComment_Click(sender As Object, e As EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True
    End Sub

    Private Sub btDelete_Click(sender As Object, e As EventArgs) Handles btDelete.Click

        Dim C As Integer
        Dim strID As String
        Dim Lst As New List(Of String)

        ' C is the selected count minus one, so C < 0 means no row is selected.
        Lst = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        C = Lst.Count - 1

        If C < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.", FineUI.MessageBoxIcon.Error)
            Return
        End If

        ' The ids are joined for the URL. For example, rows 3 and 5 give an id of "3;5", which
        ' Page_Load stores and DeleteRecords later splits on ";".
        strID = clsDL.ListToString(Lst)

        clsDL.SetParameter("action", "deleterecord")
        clsDL.SetParameter("id", strID)

        ' Page_Load stores this id again and sets Action to "deleterecords", replacing the value
        ' set just above before the confirmation is shown.
        clsFineUI.GotoPage("frmGISFileTypes.aspx?action=deleterecords&id=" & strID, True)

    End Sub

    Private Sub btEdit_Click(sender As Object, e As EventArgs) Handles btEdit.Click

        Dim C As Integer
        Dim Lst As New List(Of String)

        Lst = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        C = Lst.Count - 1
        ' C <> 0 rejects both no selection and several selections. For example, two selected rows
        ' give C = 1, so exactly one row is required.
        If C <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.", FineUI.MessageBoxIcon.Error)
            Return
        End If
        StrID = Lst(0).ToString
        Me.Edit(StrID)

    End Sub

    Private Sub btDelete1_Click(sender As Object, e As EventArgs) Handles btDelete1.Click

        ' Uses the id shown in the detail form rather than the grid selection.
        StrID = txtBID.Text
        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.", FineUI.MessageBoxIcon.Error)
            Return
        End If
        Me.Delete(StrID)

    End Sub

    ' Save the selected record
    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click

        Me.Save()

    End Sub

    ''' <summary>
    ''' Reloads with action=exit, which Page_Load treats as a plain report load.
    ''' </summary>
    Private Sub btExit_Click(sender As Object, e As EventArgs) Handles btExit.Click

        clsFineUI.GotoPage("frmGISFileTypes.aspx?action=exit", True)

    End Sub

    Private Sub btLike_Click(sender As Object, e As EventArgs) Handles btLike.Click

        Dim C As Integer
        Dim Lst As New List(Of String)

        ' Any number of selected rows is accepted here; all of their ids are joined and passed
        ' with ";" as the separator, so one click likes each of them.
        Lst = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        C = Lst.Count - 1
        If C < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", FineUI.MessageBoxIcon.Error)
            Return
        End If
        StrID = clsDL.ListToString(Lst)

        clsLikes.Likes(StrID, ";", "GIS FileTypes")


    End Sub

    Private Sub btLike1_Click(sender As Object, e As EventArgs) Handles btLike1.Click

        ' Likes the record in the detail form and also passes its displayed name.
        clsLikes.Likes(txtBID.Text, ";", "GIS FileTypes", txtBFileTypeName.Text)

    End Sub

    ''' <summary>
    ''' Runs on a postback after one of the comment buttons stored RecordID and RecordName, so the
    ''' target comes from those stored values and not from the current grid selection.
    ''' </summary>
    Private Sub cmdApplyComment_Click(sender As Object, e As EventArgs) Handles cmdApplyComment.Click

        Dim StrID As String
        Dim strName As String

        StrID = clsDL.GetParameter("RecordID")
        strName = clsDL.GetParameter("RecordName")
        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.", FineUI.MessageBoxIcon.Error)
            Return
        End If
        ' CInt throws if the stored RecordID is not numeric text.
        clsComments.Comments(txtAddComment.Text, "GIS_FileTypes", CInt(StrID), strName)

        frmComment.Hidden = True

    End Sub

    Private Sub btComment_Click(sender As Object, e As EventArgs) Handles btComment.Click

        Dim C As Integer
        Dim Lst As New List(Of String)

        Lst = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        C = Lst.Count - 1
        ' Exactly one row must be selected, because the name is taken from
        ' grdViews.SelectedRowIndex, which identifies a single row.
        If C <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.", FineUI.MessageBoxIcon.Error)
            Return
        End If
        StrID = clsDL.ListToString(Lst)

        clsDL.SetParameter("RecordID", StrID)
        ' The record name passed to the comment panel is what MvField returns for position 2 of
        ' the selected row's text, built with clsDL.VM as the separator.
        clsDL.SetParameter("RecordName", clsDL.MvField(clsFineUI.Grid.GetRow(grdViews, grdViews.SelectedRowIndex, clsDL.VM, True), 2, clsDL.VM))
        frmComment.Hidden = False


    End Sub

    Private Sub btComment1_Click(sender As Object, e As EventArgs) Handles btComment1.Click

        ' Takes the target from the detail form. No empty check is made here; the empty case is
        ' caught later in cmdApplyComment_Click.
        StrID = txtBID.Text
        clsDL.SetParameter("RecordID", StrID)
        clsDL.SetParameter("RecordName", txtBFileTypeName.Text)
        frmComment.Hidden = False

    End Sub

    Private Sub btClone_Click(sender As Object, e As EventArgs) Handles btClone.Click

        Dim C As Integer
        Dim Lst As New List(Of String)

        Lst = clsFineUI.Grid.SelectedRowID(grdViews, ";")
        C = Lst.Count - 1
        ' Requires exactly one selected row, as btEdit_Click does.
        If C <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.", FineUI.MessageBoxIcon.Error)
            Return
        End If
        StrID = Lst(0).ToString
        Me.Clone(StrID)

    End Sub

    Private Sub btClone1_Click(sender As Object, e As EventArgs) Handles btClone1.Click

        ' Clones the record shown in the form. With an empty box, Clone falls back to the stored
        ' id parameter.
        Clone(txtBID.Text)

    End Sub

    Protected Sub grdViews_PageIndexChange(sender As Object, e As FineUI.GridPageEventArgs) Handles grdViews.PageIndexChange
        ' Only the page index is updated here; the handler does not reload the grid's data.
        grdViews.PageIndex = e.NewPageIndex
    End Sub

    Protected Sub grdViews_RowCommand(sender As Object, e As FineUI.GridCommandEventArgs) Handles grdViews.RowCommand
        Dim strCommand As String = e.CommandName
        Dim StrID As String
        Dim StrRecordID As String
        Dim StrRecordName As String
        Dim strActualRow As String

        ' Edit, clone and delete use the grid's row id. Like and comment instead read positions 1
        ' and 2 of the row text with MvField.
        StrID = clsFineUI.Grid.RowID(grdViews, e.RowIndex)
        strActualRow = clsFineUI.Grid.GetRow(grdViews, e.RowIndex)
        StrRecordID = ""
        StrRecordName = ""

        Select Case strCommand.ToLower
            Case "edit"
                Me.Edit(StrID)
            Case "clone"
                Me.Clone(StrID)
            Case "delete"
                Me.Delete(StrID)
            Case "like"
                StrRecordID = clsDL.MvField(strActualRow, 1)
                StrRecordName = clsDL.MvField(strActualRow, 2)
                clsLikes.Likes(StrRecordID, ";", "GIS FileTypes", StrRecordName)
            Case "comment"
                StrRecordID = clsDL.MvField(strActualRow, 1)
                StrRecordName = clsDL.MvField(strActualRow, 2)
                clsDL.SetParameter("RecordID", StrRecordID)
                clsDL.SetParameter("RecordName", StrRecordName)
                frmComment.Hidden = False
            Case "dislike"

        End Select

    End Sub

    Protected Sub grdViews_RowDoubleClick(ByVal sender As Object, ByVal e As FineUI.GridRowClickEventArgs) Handles grdViews.RowDoubleClick
        ' Double-clicking a row opens it in the detail form, just like the edit row command.
        Dim StrID As String = clsFineUI.Grid.RowID(grdViews, e.RowIndex)
        Me.Edit(StrID)
    End Sub

    Protected Sub grdViews_RowDataBound(ByVal sender As Object, ByVal e As FineUI.GridRowEventArgs) Handles grdViews.RowDataBound

    End Sub

    Protected Sub grdViews_Sort(sender As Object, e As FineUI.GridSortEventArgs) Handles grdViews.Sort

    End Sub

    ''' <summary>
    ''' Resets the detail form. Passing an id, such as -1 for a new record, pre-fills the id box so
    ''' Save can tell what to write.
    ''' </summary>
    Private Sub Clear(Optional ByVal strID As String = "")

        txtBID.Text = strID
        txtBFileTypeName.Text = ""
    End Sub

    Private Sub Read(ByVal strID As String)

        clsDL.SetParameter("id", strID)
        clsDL.SetParameter("action", "edit")

        ' Clearing first means an empty id leaves a blank form instead of the previous record's
        ' values.
        Me.Clear()
        If Len(strID) = 0 Then Return
        Dim o As New clsGISFileTypes
        o.Read(strID)
        With o
            txtBID.Text = .ID.ToString
            txtBFileTypeName.Text = .FileTypeName.ToString
        End With
    End Sub

    Private Sub Save()

        ' The action is read from the stored parameter, because the field set in Page_Load is not
        ' kept across postbacks.
        StrAction = LCase(clsDL.GetParameter("action"))
        Dim o As New clsGISFileTypes
        With o
            If StrAction = "edit" Then
                .IsNew = False
            End If
            ' Val turns the id text into a number. For example, "-1" from Clear(-1) gives -1 and
            ' an empty box gives 0.
            .ID = Val(txtBID.Text)
            ' The name is saved in the form produced by clsDL.ProperCase, not exactly as typed.
            .FileTypeName = clsDL.ProperCase(txtBFileTypeName.Text)
            .Save()
        End With
        ' Re-reads the saved record by o.ID so the form shows it as stored, and Read switches the
        ' stored action to "edit".
        Me.Edit(o.ID)

        Me.Report()

    End Sub

    Private Sub btUpload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btUpload.Click

        Dim strData As String
        Dim FPath As String = ""

        ''Display an error message and go to no file is selected
        If FileToUpload.HasFile = False Then
            clsFineUI.MyAlert("File Error", "The file to import has not been selected. Please select one from the list.")
            Return
        End If

        FPath = FileToUpload.PostedFile.FileName
        ' The file name is HTML-encoded before it is placed in the alert text.
        clsFineUI.MyAlert("Import Gis Filetypes File", "You have selected to import a file." & vbCrLf & "Please ensure that this file meets the import requirements." & vbCrLf & vbCrLf & "File Name: " & System.Web.HttpUtility.HtmlEncode(FPath))

        strData = Files.File_Data(FileToUpload)

        ' The import is keyed by the name token that Files.File_Token returns for
        ' FileNameWithoutExtension, together with the file's data.
        clsGISFileTypes.ImportFile(Files.File_Token(FPath, Files.FileTokenType.FileNameWithoutExtension), strData)

        Me.Report()

    End Sub

    ''' <summary>
    ''' Reads the chosen record, sets its ID to -1 and saves it as a copy. The form then shows the
    ''' record with whatever ID o holds after Save.
    ''' </summary>
    Private Sub Clone(Optional ByVal StrID As String = "")

        clsDL.SetParameter("action", "clone")
        ' An empty argument keeps the previously stored id, so the Page_Load "clone" case and
        ' btClone1 with an empty box both fall back to it.
        If Len(StrID) > 0 Then clsDL.SetParameter("id", StrID)
        StrID = clsDL.GetParameter("id")
        Dim o As New clsGISFileTypes
        o.Read(StrID)
        ' Setting the ID to -1 before saving is what makes this a copy; otherwise the read
        ' record's own ID would be saved again.
        o.ID = -1
        o.Save()
        Me.Edit(o.ID)

        Me.Report()

    End Sub

End Class
