Imports Kimmo
Imports BingMaps
Imports System.IO
Imports FineUI

''' <summary>
''' Maintains Decision Type records. Each request rebuilds the toolbars, and a grid lists the
''' records through clsDecisionType.ShowGrid, next to a form holding an ID and a description; the
''' page also handles likes, comments and file import. State passes between requests in two ways:
''' query values ("action", "id", "searchfor", "token") and settings written with clsDL.SaveSetting
''' and read back with clsDL.ReadSetting. Deleting takes two requests. A delete action shows a
''' confirmation whose OK script comes back with a short code (dc, dsc or df) and a token. Page_Load
''' then stores the matching full action, and DeleteRecords reads that action to choose how to
''' delete. Save, Clone and comment handlers depend on settings stored by earlier handlers, so the
''' order in which these run matters.
''' </summary>
Public Class frmDecisionType
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These controls are created in Page_Load; WithEvents lets the Handles clauses below attach to
    ''' whatever object is later assigned to each field.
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
    ''' Filled from the query string on every load and overwritten by several handlers before they
    ''' call Edit, Delete or Clone.
    ''' </summary>
    Private StrID As String
    Private StrAction As String
    Private StrSearchFor As String

    Private WithEvents FileToUpload As FineUI.FileUpload
    Private WithEvents btUpload As FineUI.Button

    ''' <summary>
    ''' JavaScript passed to clsFineUI.MyConfirmation; the OK script sends the browser back to this
    ''' page with a confirmed action code and a fresh delete token.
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

#Region "Events"

#Region "Tool Bar"

    ''' <summary>
    ''' Builds the dynamic controls on every request, postbacks included, because ASP.NET raises
    ''' events only for controls that exist again when the postback is processed.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        cmdApplyComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdApplyComment", "Add Comment", Icon.Accept, , "Add a comment")
        cmdCancelComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdCancelComment", "Cancel", Icon.Decline, , "Cancel the comment")

        btNew = clsFineUI.ToolBar.AddButton(tblLeft, "buttNew", "New", , "~/images/newsomething16.gif", "Add a new record")
        btEdit = clsFineUI.ToolBar.AddButton(tblLeft, "buttEdit", "Edit", , "~/images/edit16.gif", "Edit record")
        btClone = clsFineUI.ToolBar.AddButton(tblLeft, "buttClone", "Clone", , "~/images/taborder16.gif", "Clone record")
        btDelete = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttDelete", "Delete", , "~/images/deletex16.gif", "Delete record")
        btReport = clsFineUI.ToolBar.AddButton(tblLeft, "buttReport", "Report", , "~/images/report16.gif", "View all records")
        btPrint = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttPrint", "Print", , "~/images/print.gif", "Print All Records", "frmReports.aspx?report=decisiontype")

        clsFineUI.ToolBar.AddFill(tblLeft)

        btSearch = clsFineUI.ToolBar.AddTriggerBox(tblLeft, "btSearch", "Search", "", TriggerIcon.Search, "Search for records", 180)

        btNew1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttNew1", "New", , "~/images/newsomething16.gif", "Add a new record")
        btSave = clsFineUI.ToolBar.AddButton(tblCenter, "buttSave", "Save", , "~/images/save16.gif", "Save record")
        btClone1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttClone1", "Clone", , "~/images/taborder16.gif", "Clone record")
        btDelete1 = clsFineUI.ToolBar.AddButton(tblCenter, "buttDelete1", "Delete", , "~/images/deletex16.gif", "Delete record")
        btLike1 = clsFineUI.ToolBar.AddButton(tblCenter, "btLike1", "", , "~/images/like.gif", "I like")
        btComment1 = clsFineUI.ToolBar.AddButton(tblCenter, "btComment1", "", , "~/images/commentt16.gif", "Add a comment")

        clsFineUI.ToolBar.AddFill(tblBottom)
        clsFineUI.ToolBar.AddSeparator(tblBottom)
        clsFineUI.ToolBar.AddText(tblBottom, "txtImport", "Import")
        FileToUpload = clsFineUI.ToolBar.AddFileUpload(tblBottom, "FileToUpload", "Import Decision Type file", 200)
        btUpload = clsFineUI.ToolBar.AddButton(tblBottom, "btUpload", "Upload", Icon.PageUpload, "", "Upload file")

        ' Makes the Save button validate SimpleForm1 before it posts back.
        btSave.ValidateForms = {"SimpleForm1"}

        StrAction = LCase(WebSite.GetQueryValue("action"))
        ' When clsDL.DeleteUnconfirmed returns True the action is dropped, so the request falls
        ' through as a plain load showing only the grid.
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")

        regLeft.Title = "Decision Type"

        ' Postbacks stop here, so the query-driven dispatch below runs only when the page is first
        ' requested.
        If IsPostBack Then
            Exit Sub
        End If

        frmComment.Hidden = True

        ' Storing ID and Action lets later postbacks and DeleteRecords recover them after the
        ' query string is gone.
        If Len(StrID) > 0 Then
            clsDL.SaveSetting("ID", StrID)
        End If

        If Len(StrAction) > 0 Then
            clsDL.SaveSetting("Action", StrAction)
        End If

        ' Shows the unfiltered grid first; the search case below redraws it with a filter.
        Report()

        Select Case LCase(StrAction)
            Case "new"
                Me.regCenter.Title = "Add New Decision Type"
                ' -1 in the ID box marks a record that has not been saved yet.
                txtBID.Text = "-1"
            Case "edit"
                regCenter.Title = "Edit Decision Type"
                Read(StrID)
            Case "report"
                regCenter.Title = "Decision Type"
            ' Confirmed single delete: storing "delete" makes DeleteRecords delete the one ID
            ' still held in settings from the request that asked for confirmation.
            Case "dc"
                clsDL.SaveSetting("Action", "delete")
                DeleteRecords()
            ' Confirmed multi-delete: the ID setting holds the semicolon list saved when the
            ' deleterecords URL was loaded.
            Case "dsc"
                clsDL.SaveSetting("Action", "deleterecords")
                DeleteRecords()
            ' Here the id query value is a file name, not a record ID, and it is shown in the
            ' prompt.
            Case "deletefile"

                okScript = "window.location.href='frmDecisionType.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmDecisionType.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & StrID & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

            ' Confirmed file delete; DeleteRecords passes the saved ID setting to
            ' clsDecisionType.DeleteForFile.
            Case "df"

                clsDL.SaveSetting("Action", "deletefile")
                DeleteRecords()
            Case "deleterecords"

                okScript = "window.location.href='frmDecisionType.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmDecisionType.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

            Case "delete"

                okScript = "window.location.href='frmDecisionType.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                cancelScript = "window.location.href='frmDecisionType.aspx?action=report';"
                cancelScript = ""
                clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

            Case "exit"

            Case "search"

                ' The search text arrives URL-encoded from btSearch_TriggerClick and filters on
                ' the Description column.
                StrSearchFor = WebSite.GetQueryValue("searchfor")
                clsDecisionType.ShowGrid(grdViews, "Description", StrSearchFor)
            Case "clone"
                ' Called without an ID, so Clone copies whatever record ID is already in settings.
                Clone()
        End Select


    End Sub

    ''' <summary>
    ''' Saves action "create", so Save leaves IsNew untouched, and puts -1 into the ID box through
    ''' Clear.
    ''' </summary>
    Private Sub btNew_Click(sender As Object, e As EventArgs) Handles btNew.Click
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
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
    ''' Only asks for confirmation; nothing is deleted until the browser returns with action=dc and
    ''' Page_Load calls DeleteRecords.
    ''' </summary>
    Public Sub Delete(StrID As String)

        clsDL.SaveSetting("action", "delete")
        clsDL.SaveSetting("id", StrID)

        okScript = "window.location.href='frmDecisionType.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmDecisionType.aspx?action=report';"
        cancelScript = ""
        clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

    End Sub
    ''' <summary>
    ''' Hides the comment panel and redraws the grid with no column or search filter.
    ''' </summary>
    Public Sub Report()
        Me.regLeft.Title = "Decision Type"
        Me.regLeft.Title = "Decision Type"
        frmComment.Hidden = True

        clsDecisionType.ShowGrid(grdViews, "", "")
    End Sub
    Private Sub Edit(StrID As String)
        Me.regCenter.Title = "Edit Decision Type"
        Read(StrID)
    End Sub
    ''' <summary>
    ''' Reads the action and IDs stored by Page_Load and deletes by them; the local StrAction and
    ''' StrID hide the page fields of the same names.
    ''' </summary>
    Public Sub DeleteRecords()

        Dim StrAction As String
        Dim StrID As String
        Dim StrIDs As String

        Dim i As Integer
        Dim strParts As String()
        Dim intCount As Integer

        StrAction = clsDL.ReadSetting("Action")
        StrIDs = clsDL.ReadSetting("ID")

        ' Starts with an empty array for clsDL.StrParse to fill.
        ReDim strParts(-1)

        Select Case StrAction

            Case "delete"

                clsDecisionType.DeleteByID(StrIDs)
            Case "deleterecords"

                ' The loop reads indexes 1 through the returned count, so for "4;7" a count of 2
                ' yields strParts(1) = "4" and strParts(2) = "7".
                intCount = clsDL.StrParse(strParts, StrIDs, ";", -1)

                For i = 1 To intCount
                    StrID = strParts(i)
                    clsDecisionType.DeleteByID(StrID)
                Next
            Case "deletefile"

                clsDecisionType.DeleteForFile(StrIDs)

        End Select
        ' Redraws the grid so deleted rows disappear.
        Report()

    End Sub
    ''' <summary>
    ''' Moves the search into a fresh request, where Page_Load's "search" case draws the filtered
    ''' grid; an empty or blank-only entry stops with a message.
    ''' </summary>
    Private Sub btSearch_TriggerClick(sender As Object, e As EventArgs) Handles btSearch.TriggerClick
        Dim StrSearchFor As String

        StrSearchFor = Trim(btSearch.Text)

        If Len(StrSearchFor) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!")
            Exit Sub
        End If

        ' UrlEncode keeps characters such as & or spaces in the search text from breaking the
        ' query string.
        clsFineUI.GotoPage("frmDecisionType.aspx?action=search&searchfor=" & Server.UrlEncode(StrSearchFor), True)
    End Sub


    Private Sub cmdCancelComment_Click(sender As Object, e As EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True

    End Sub

    ''' <summary>
    ''' Collects the selected grid rows and redirects to the deleterecords confirmation with their
    ''' IDs joined by semicolons.
    ''' </summary>
    Private Sub btDelete_Click(sender As Object, e As EventArgs) Handles btDelete.Click

        Dim StrList As String

        Dim alSelectedIDs As New List(Of String)
        Dim intRecords As Integer

        alSelectedIDs = clsFineUI.Grid.SelectedRowID(Me.grdViews, ";")

        ' One less than the row count, so -1 means nothing is selected and any value of 0 or more
        ' is accepted.
        intRecords = alSelectedIDs.Count - 1

        If intRecords < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to delete first. Please select a record.")
            Exit Sub
        End If

        StrList = clsDL.ListToString(alSelectedIDs, ";")

        clsDL.SaveSetting("action", "deleterecord")
        clsDL.SaveSetting("id", StrList)

        ' Page_Load stores this id list as the ID setting and the action as "deleterecords",
        ' replacing the "deleterecord" saved just above.
        clsFineUI.GotoPage("frmDecisionType.aspx?action=deleterecords&id=" & StrList, True)
    End Sub

    ''' <summary>
    ''' Opens the single selected row in the form.
    ''' </summary>
    Private Sub btEdit_Click(sender As Object, e As EventArgs) Handles btEdit.Click
        Dim alSelectedIDs As New List(Of String)
        Dim intRecords As Integer

        alSelectedIDs = clsFineUI.Grid.SelectedRowID(Me.grdViews, ";")

        intRecords = alSelectedIDs.Count - 1

        ' Requires exactly one row: none gives -1 and two gives 1, and both are rejected.
        If intRecords <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to edit first. Please select a record.")
            Exit Sub
        End If

        StrID = alSelectedIDs(0).ToString

        Edit(StrID)
    End Sub


    ''' <summary>
    ''' Deletes the record shown in the form, identified by the ID box.
    ''' </summary>
    Private Sub btDelete1_Click(sender As Object, e As EventArgs) Handles btDelete1.Click

        StrID = Me.txtBID.Text

        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.")
            Exit Sub
        End If

        Delete(StrID)
    End Sub

    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        Save()
    End Sub

    Private Sub btExit_Click(sender As Object, e As EventArgs) Handles btExit.Click

        clsFineUI.GotoPage("frmDecisionType.aspx?action=exit", True)
    End Sub

    ''' <summary>
    ''' Allows several rows; their IDs are joined by ";" and the same separator is passed to
    ''' clsLikes.Likes so it can split them.
    ''' </summary>
    Private Sub btLike_Click(sender As Object, e As EventArgs) Handles btLike.Click

        Dim alSelectedIDs As New List(Of String)
        Dim intRecords As Integer

        alSelectedIDs = clsFineUI.Grid.SelectedRowID(Me.grdViews, ";")

        intRecords = alSelectedIDs.Count - 1

        If intRecords < 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.")
            Exit Sub
        End If

        StrID = clsDL.ListToString(alSelectedIDs, ";")

        clsLikes.Likes(StrID, ";", "Decision Type", "", 0, "")
    End Sub

    ''' <summary>
    ''' Likes the record in the form, passing its description as the record name.
    ''' </summary>
    Private Sub btLike1_Click(sender As Object, e As EventArgs) Handles btLike1.Click

        clsLikes.Likes(Me.txtBID.Text, ";", "Decision Type", Me.txtBDescription.Text, 0, "")
    End Sub

    ''' <summary>
    ''' Uses the record ID and name stored by btComment, btComment1 or the grid's comment command;
    ''' CInt fails if no numeric ID was stored.
    ''' </summary>
    Private Sub cmdApplyComment_Click(sender As Object, e As EventArgs) Handles cmdApplyComment.Click

        Dim StrRecordID As String
        Dim StrRecordName As String

        StrRecordID = clsDL.ReadSetting("RecordID")
        StrRecordName = clsDL.ReadSetting("RecordName")

        clsComments.Comments(Me.txtAddComment.Text, "Decision_Type", CInt(StrRecordID), StrRecordName, 0, "")
        Me.frmComment.Hidden = True

    End Sub

    ''' <summary>
    ''' Stores the single selected record's ID and name for cmdApplyComment, then shows the comment
    ''' panel.
    ''' </summary>
    Private Sub btComment_Click(sender As Object, e As EventArgs) Handles btComment.Click

        Dim alSelectedIDs As New List(Of String)
        Dim intRecords As Integer

        alSelectedIDs = clsFineUI.Grid.SelectedRowID(Me.grdViews, ";")

        intRecords = alSelectedIDs.Count - 1

        If intRecords <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to comment on first. Please select a record.")
            Exit Sub
        End If

        StrID = clsDL.ListToString(alSelectedIDs, ";")

        clsDL.SaveSetting("RecordID", StrID)
        ' Takes field 2 of the selected row's values, joined with clsDL.VM, as the record name.
        clsDL.SaveSetting("RecordName", clsDL.MvField(clsFineUI.Grid.GetRow(Me.grdViews, Me.grdViews.SelectedRowIndex, clsDL.VM, True), 2, clsDL.VM))
        Me.frmComment.Hidden = False

    End Sub
    ''' <summary>
    ''' Same as btComment_Click but takes the ID and name from the form; an empty ID box is
    ''' rejected.
    ''' </summary>
    Private Sub btComment1_Click(sender As Object, e As EventArgs) Handles btComment1.Click

        StrID = Me.txtBID.Text

        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.")
            Exit Sub
        End If

        clsDL.SaveSetting("RecordID", StrID)
        clsDL.SaveSetting("RecordName", Me.txtBDescription.Text)
        Me.frmComment.Hidden = False

    End Sub
    ''' <summary>
    ''' Clones only when exactly one row is selected, using the same count check as btEdit_Click.
    ''' </summary>
    Private Sub btClone_Click(sender As Object, e As EventArgs) Handles btClone.Click

        Dim alSelectedIDs As New List(Of String)
        Dim intRecords As Integer

        alSelectedIDs = clsFineUI.Grid.SelectedRowID(Me.grdViews, ";")

        intRecords = alSelectedIDs.Count - 1

        If intRecords <> 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select at least 1 record to clone first. Please select a record.")
            Exit Sub
        End If

        StrID = alSelectedIDs(0).ToString
        Clone(StrID)
    End Sub

    ''' <summary>
    ''' Clones the record shown in the form; an empty ID box makes Clone fall back to the saved id
    ''' setting.
    ''' </summary>
    Private Sub btClone1_Click(sender As Object, e As EventArgs) Handles btClone1.Click
        Clone(txtBID.Text)
    End Sub

#End Region

#Region "Grid"

    Protected Sub grdViews_PageIndexChange(sender As Object, e As GridPageEventArgs) Handles grdViews.PageIndexChange

        ' Only moves the page index; no code here rebinds the grid.
        grdViews.PageIndex = e.NewPageIndex

    End Sub
    ''' <summary>
    ''' Dispatches the grid's row buttons; StrRowID comes from column 0, and StrRow holds the row's
    ''' values joined with clsDL.VM.
    ''' </summary>
    Protected Sub grdViews_RowCommand(ByVal sender As Object, ByVal e As GridCommandEventArgs) Handles grdViews.RowCommand

        Dim StrCommand As String = e.CommandName
        Dim StrRowID As String
        Dim StrRecordID As String
        Dim StrRecordName As String

        Dim StrRow As String

        StrRowID = clsFineUI.Grid.RowID(grdViews, e.RowIndex, 0)
        StrRow = clsFineUI.Grid.GetRow(Me.grdViews, e.RowIndex, clsDL.VM, True)

        StrRecordName = ""
        StrRecordID = ""

        Select Case StrCommand.ToLower

            Case "edit"
                Edit(StrRowID)

            Case "clone"
                Clone(StrRowID)
            Case "delete"
                Delete(StrRowID)

            Case "like"

                ' For likes and comments, field 1 of the row is used as the record ID and field 2
                ' as its name.
                StrRecordID = clsDL.MvField(StrRow, 1, clsDL.VM)
                StrRecordName = clsDL.MvField(StrRow, 2, clsDL.VM)
                clsLikes.Likes(StrRecordID, ";", "Decision Type", StrRecordName, 0, "")

            Case "comment"

                StrRecordID = clsDL.MvField(StrRow, 1, clsDL.VM)
                StrRecordName = clsDL.MvField(StrRow, 2, clsDL.VM)

                clsDL.SaveSetting("RecordID", StrRecordID)
                clsDL.SaveSetting("RecordName", StrRecordName)
                Me.frmComment.Hidden = False

            ' No action is taken for this command.
            Case "dislike"


        End Select

    End Sub
    Protected Sub grdViews_RowDoubleClick(sender As Object, e As GridRowClickEventArgs) Handles grdViews.RowDoubleClick

        Dim StrID As String

        StrID = clsFineUI.Grid.RowID(Me.grdViews, e.RowIndex, 0)

        Edit(StrID)

    End Sub
    Protected Sub grdViews_RowDataBound(sender As Object, e As GridRowEventArgs) Handles grdViews.RowDataBound

    End Sub
    Protected Sub grdViews_Sort(sender As Object, e As GridSortEventArgs) Handles grdViews.Sort


    End Sub

#End Region

#End Region

#Region "Methods"

    ''' <summary>
    ''' The default empty string leaves the ID box blank; the New buttons pass -1 instead.
    ''' </summary>
    Private Sub Clear(Optional strID As String = "")

        txtBID.Text = strID
        txtBDescription.Text = ""

    End Sub

    ''' <summary>
    ''' Stores the ID and the action "edit" first, so a later Save updates this record instead of
    ''' creating one; an empty ID leaves the form cleared.
    ''' </summary>
    Private Sub Read(strID As String)

        clsDL.SaveSetting("id", strID)
        clsDL.SaveSetting("action", "edit")

        Clear()

        If Len(strID) = 0 Then
            Exit Sub
        End If

        Dim obj As New clsDecisionType
        obj.Read(strID)
        With obj

            txtBID.Text = .ID.ToString
            txtBDescription.Text = .Description.ToString

        End With

    End Sub
    ''' <summary>
    ''' Builds a clsDecisionType from the form and saves it. IsNew is set to False only when the
    ''' stored action is "edit".
    ''' </summary>
    Private Sub Save()

        StrAction = LCase(clsDL.ReadSetting("action"))
        Dim obj As New clsDecisionType
        With obj

            If StrAction = "edit" Then
                .IsNew = False
            End If

            ' Val reads the leading number, so "-1" gives -1 and non-numeric text gives 0.
            .ID = Val(txtBID.Text)
            .Description = clsDL.ProperCase(txtBDescription.Text, "\")

            .Save()

        End With

        ' Reloads the saved record, which also stores action "edit", so pressing Save again
        ' updates the same record.
        Edit(obj.ID)

        Report()
    End Sub
    ''' <summary>
    ''' Imports an uploaded file: it checks that one was chosen, shows its name, reads its content
    ''' and passes it to clsDecisionType.ImportFile.
    ''' </summary>
    Private Sub btUpload_Click(sender As Object, e As EventArgs) Handles btUpload.Click
        Dim strFileName As String
        Dim strText As String = ""

        If FileToUpload.HasFile = False Then
            clsFineUI.MyAlert("File Error", "The file to import has not been selected. Please select one from the list.", "")
            Exit Sub
        End If

        strFileName = FileToUpload.PostedFile.FileName
        clsFineUI.MyAlert("Import Decision Type File", "You have selected to import a file." & vbNewLine &
                                   "Please ensure that this file meets the import requirements." & vbNewLine & vbNewLine & "File Name: " & strFileName, "")

        strText = clsFineUI.File_Data(FileToUpload)
        ' The key passed to ImportFile is a token taken from the posted file name with "\" as
        ' separator.
        clsDecisionType.ImportFile(Files.File_Token(strFileName, , "\", False), strText)
        Report()
    End Sub

    ''' <summary>
    ''' Reads the source record, sets its ID to -1 (the marker the New buttons use) and saves it.
    ''' The saved copy is then opened for editing.
    ''' </summary>
    Private Sub Clone(Optional StrID As String = "")

        clsDL.SaveSetting("action", "clone")

        ' A given ID replaces the stored one; with no ID the clone uses the record last stored in
        ' settings.
        If Len(StrID) > 0 Then
            clsDL.SaveSetting("id", StrID)
        End If

        StrID = clsDL.ReadSetting("id")
        Dim obj As New clsDecisionType
        obj.Read(StrID)

        obj.ID = -1
        obj.Save()

        ' Edit also stores action "edit" and the clone's ID, so later saves go to the copy.
        Edit(obj.ID)

        Report()
    End Sub
#End Region

End Class
