Imports FineUI
Imports System.Data.SqlServerCe
Imports Kimmo
Imports System.Web.UI

Public Class frmExecutiveSummary
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Toolbar controls are created in code by Page_Load on every request; WithEvents lets the
    ''' Handles clauses below attach to whichever instance is assigned on each request.
    ''' </summary>
    Private WithEvents btSave As FineUI.Button
    Private WithEvents btEdit As FineUI.Button
    Private WithEvents btDelete1 As FineUI.Button
    Private WithEvents btClone1 As FineUI.Button
    Private WithEvents btReport As FineUI.Button
    Private WithEvents btPrint As FineUI.SplitButton
    Private WithEvents btExit As FineUI.Button
    Private WithEvents btSearch As FineUI.TriggerBox
    Private WithEvents btNew As FineUI.Button

    ''' <summary>
    ''' Per-request values: StrID and StrAction come from the query string or from stored settings,
    ''' and okScript and cancelScript hold the client script passed to the delete confirmation box.
    ''' </summary>
    Dim StrID, StrAction, StrSearchFor, okScript, cancelScript As String

    Private WithEvents btDislike As FineUI.Button
    Private WithEvents btLike1 As FineUI.Button
    Private WithEvents btDislike1 As FineUI.Button
    Private WithEvents btComment1 As FineUI.Button
    Private WithEvents cmdApplyComment As FineUI.Button
    Private WithEvents cmdCancelComment As FineUI.Button
    Private WithEvents cboGroupFilter As FineUI.DropDownList
    Private WithEvents btPreviousWorkstream As FineUI.Button
    Private WithEvents btNextWorkstream As FineUI.Button
    Private WithEvents btExcel As FineUI.Button

#Region "Page Load"

    ''' <summary>
    ''' Rebuilds every dynamic toolbar control before doing anything else, then, on the first
    ''' request only, routes on the query-string action. Delete goes through two requests: an action
    ''' such as "delete" shows a confirmation whose Yes button reloads the page with "dc", "dsc" or
    ''' "df" plus a token, and that second request performs the deletion.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' These controls are added on postbacks as well as on first load, because ASP.NET raises
        ' click and change events only for dynamically added controls that are recreated on each
        ' request.
        cmdApplyComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdApplyComment", "Add Comment", FineUI.Icon.Accept, "", "Add a comment", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        cmdCancelComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdCancelComment", "Cancel", FineUI.Icon.Cancel, "", "Cancel the comment", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btNew = clsFineUI.ToolBar.AddButton(tblLeft, "buttNew", "New", FineUI.Icon.None, "~/images/newsomething16.gif", "Add a new record", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btSave = clsFineUI.ToolBar.AddButton(tblLeft, "buttSave", "Save", FineUI.Icon.None, "~/images/save16.gif", "Save record", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btEdit = clsFineUI.ToolBar.AddButton(tblLeft, "buttEdit", "Edit", FineUI.Icon.None, "~/images/edit16.gif", "Edit record", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btClone1 = clsFineUI.ToolBar.AddButton(tblLeft, "buttClone", "Clone", FineUI.Icon.None, "~/images/taborder16.gif", "Clone record", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btDelete1 = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttDelete", "Delete", FineUI.Icon.None, "~/images/deletex16.gif", "Delete record", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btReport = clsFineUI.ToolBar.AddButton(tblLeft, "buttReport", "Report", FineUI.Icon.None, "~/images/report16.gif", "View all records", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btPrint = clsFineUI.ToolBar.AddSplitButton(tblLeft, "buttPrint", "Print", FineUI.Icon.None, "~/images/print.gif", "Print All Records", "frmReports.aspx?report=workstream", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btLike1 = clsFineUI.ToolBar.AddButton(tblLeft, "btLike", "", FineUI.Icon.None, "~/images/like.gif", "I like", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btComment1 = clsFineUI.ToolBar.AddButton(tblLeft, "btComment", "", FineUI.Icon.None, "~/images/commentt16.gif", "Add a comment", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btExcel = clsFineUI.ToolBar.AddButton(tblLeft, "btExcel", "Preview", FineUI.Icon.None, "~/images/excel16.gif", "Preview executive summary", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        ' Keeps the preview button clickable while its postback is running instead of having
        ' FineUI disable it.
        btExcel.DisableControlBeforePostBack = False
        clsFineUI.ToolBar.AddFill(tblLeft)
        clsFineUI.ToolBar.AddText(tblLeft, "pName", "Portfolio")

        cboGroupFilter = clsFineUI.ToolBar.AddDropDownList(tblLeft, "cboGroupFilter", "", False, 200, True, True)
        ' Fills the portfolio filter used by the previous/next navigation; picking an entry fires
        ' cboGroupFilter_SelectedIndexChanged.
        clsFineUI.ComboBox.AddList(cboGroupFilter, clsWorkstream.PortfolioNameList(False, False, ";"), True, True)
        btPreviousWorkstream = clsFineUI.ToolBar.AddButton(tblLeft, "btPreviousProject", "", FineUI.Icon.TableRowPrevious, "", "View previous work stream", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        btNextWorkstream = clsFineUI.ToolBar.AddButton(tblLeft, "btNextProject", "", FineUI.Icon.TableRowNext, "", "View next work stream", "", "", FineUI.IconAlign.Left, FineUI.ButtonSize.Small, FineUI.ArrowAlign.Right)
        Dim sCurrentPortfolio As String = SQLCompact.GetParameter("Portfolio")

        ' FineUI validates SimpleForm1 on the client before the Save postback is sent, so
        ' required-field checks run before btSave_Click.
        btSave.ValidateForms = New String() {"SimpleForm1"}

        StrAction = LCase(WebSite.GetQueryValue("action"))
        ' When DeleteUnconfirmed returns True for this action, the action is blanked, so the
        ' Select below runs no case and the page loads with no record.
        If clsDL.DeleteUnconfirmed(StrAction) Then StrAction = ""
        StrID = WebSite.GetQueryValue("id")

        rgnTop.Title = "Executive Summary"

        ' Only the first request clears the stored navigation list, position, count and portfolio;
        ' postbacks keep them so the previous/next buttons can continue from the stored position.
        If Not IsPostBack Then
            clsDL.ClearSetting("Workstreams")
            clsDL.ClearSetting("WorkstreamPos")
            clsDL.ClearSetting("WorkstreamCount")
            clsDL.ClearSetting("Portfolio")
            btPreviousWorkstream.Enabled = False
            btNextWorkstream.Enabled = False
            frmComment.Hidden = True

            ' The ID and action are saved as settings because the confirmed delete request and
            ' DeleteRecords read them back from there, not from the query string.
            If Len(StrID) > 0 Then
                clsDL.SaveSetting("ID", StrID)
            End If

            If Len(StrAction) > 0 Then
                clsDL.SaveSetting("Action", StrAction)
            End If

            Select Case LCase(StrAction)
                Case "new"
                    ' Clear is given -1, so the ID box shows -1 and a following Save passes ID -1
                    ' to clsWorkstream.
                    Clear(-1)
                    rgnTop.Title = "Add a new Executive Summary"
                Case "edit"
                    rgnTop.Title = "Edit Executive Summary"
                    Edit(StrID)
                Case "report"
                    rgnTop.Title = "Executive Summary"
                ' "dc" (single record) and "dsc" (several records) are the confirmed forms of
                ' "delete" and "deleterecords"; each stores the matching action name so
                ' DeleteRecords picks the right branch, using the ID setting saved on the earlier
                ' request.
                Case "dc"
                    clsDL.SaveSetting("Action", "delete")
                    DeleteRecords()
                Case "dsc"
                    clsDL.SaveSetting("Action", "deleterecords")
                    DeleteRecords()
                Case "deletefile"
                    ' The Yes script reloads the page with action "df" and a fresh delete token;
                    ' that request stores "deletefile" and calls DeleteRecords, which deletes by
                    ' file using the stored ID.
                    okScript = "window.location.href='frmExecutiveSummary.aspx?action=df&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmExecutiveSummary.aspx?action=report';"
                    cancelScript = ""
                    ' StrID is HTML-encoded before being placed in the message text.
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete all the records for file '" & Server.HtmlEncode(StrID) & "'? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "df"
                    clsDL.SaveSetting("Action", "deletefile")
                    DeleteRecords()
                Case "deleterecords"
                    ' For several records the stored ID is expected to be a semicolon-separated
                    ' list; DeleteRecords splits it on ";".
                    okScript = "window.location.href='frmExecutiveSummary.aspx?action=dsc&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmExecutiveSummary.aspx?action=report';"
                    cancelScript = ""
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete the selected records? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "delete"
                    okScript = "window.location.href='frmExecutiveSummary.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
                    cancelScript = "window.location.href='frmExecutiveSummary.aspx?action=report';"
                    cancelScript = ""
                    clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)
                Case "exit"
                Case "search"
                Case "clone"
                    Clone()
            End Select
        End If
    End Sub

#End Region

#Region "Toolbar Commands"

    Private Sub btNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btNew.Click
        ' Marks the form as a new record with ID -1; because the action is not "edit", Save leaves
        ' IsNew at the clsWorkstream default.
        clsDL.SaveSetting("action", "create")
        clsDL.SaveSetting("id", "-1")
        Clear("-1")
    End Sub

    Private Sub btReport_Click(sender As Object, e As EventArgs) Handles btReport.Click
        Report()
    End Sub

    ''' <summary>
    ''' Starts the same two-step delete used by the query-string action "delete": the action and ID
    ''' are stored now, and the record is removed only when the user accepts and the page reloads
    ''' with action "dc".
    ''' </summary>
    Public Sub Delete(ByVal StrID As String)

        clsDL.SaveSetting("action", "delete")
        clsDL.SaveSetting("id", StrID)
        okScript = "window.location.href='frmExecutiveSummary.aspx?action=dc&token=" & clsDL.DeleteToken() & "';"
        cancelScript = "window.location.href='frmExecutiveSummary.aspx?action=report';"
        cancelScript = ""
        clsFineUI.MyConfirmation("Confirm Delete", "Are you sure that you want to delete this record? If you choose Yes, your actions cannot be undone. Delete?", okScript, cancelScript)

    End Sub

    Public Sub Report()
    End Sub

#End Region

#Region "Modify Record"

    ''' <summary>
    ''' Reads the record into the form and then builds the title from the loaded portfolio and
    ''' description, for example "Edit Workstream: Finance\Payroll upgrade"; Read must run first or
    ''' the title would use the cleared values.
    ''' </summary>
    Private Sub Edit(ByVal StrID As String)
        rgnTop.Title = "Edit Workstream"
        Read(StrID)
        rgnTop.Title = "Edit Workstream: " & cboPortfolioName.SelectedValue & "\" & Me.txtBDescription.Text
    End Sub

    ''' <summary>
    ''' Runs on the confirmed delete request and takes its input from stored settings only: Action
    ''' selects the branch and ID holds a single record ID, a semicolon list of IDs, or a file name.
    ''' An action not matched here deletes nothing.
    ''' </summary>
    Public Sub DeleteRecords()
        Dim i, iCount As Integer
        Dim sID, sAction, sIDs(), sCurrentPortfolio, sRecordID As String

        sAction = clsDL.ReadSetting("Action")
        sID = clsDL.ReadSetting("ID")

        ReDim sIDs(-1)

        Select Case sAction
            Case "delete"
                clsWorkstream.DeleteByID(sID)
            Case "deleterecords"
                ' StrParse fills sIDs from sID and returns a count; the loop reads entries 1 to
                ' that count. With ID "4;9" and a returned count of 2, records 4 and 9 are deleted
                ' one at a time.
                iCount = clsDL.StrParse(sIDs, sID, ";", -1)
                For i = 1 To iCount
                    sRecordID = sIDs(i)
                    clsWorkstream.DeleteByID(sRecordID)
                Next
            Case "deletefile"
                clsWorkstream.DeleteForFile(sID)
        End Select
        sCurrentPortfolio = SQLCompact.GetParameter("Portfolio")

    End Sub

    Private Sub btSearch_TriggerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSearch.TriggerClick
        Dim StrSearchFor As String
        StrSearchFor = Trim(btSearch.Text)
        ' A blank or whitespace-only search term shows a message and sends no redirect.
        If Len(StrSearchFor) = 0 Then
            clsFineUI.MyMsgBox("Search Error", "Please enter a search string first!", FineUI.MessageBoxIcon.Information, "")
            Exit Sub
        End If
        ' The term is URL-encoded so characters such as & or spaces keep the searchfor value
        ' intact in the query string.
        clsFineUI.GotoPage("frmExecutiveSummary.aspx?action=search&searchfor=" & Server.UrlEncode(StrSearchFor), True)
    End Sub

    Private Sub cmdCancelComment_Click(sender As Object, e As EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True
    End Sub

    Private Sub btDelete1_Click(sender As Object, e As EventArgs) Handles btDelete1.Click
        ' txtBID holds the ID of the record loaded in the form; an empty box means nothing is
        ' loaded, so the delete is refused.
        StrID = txtBID.Text
        If Len(StrID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to delete it. Please select a record.", FineUI.MessageBoxIcon.Information, "")
            Exit Sub
        End If
        Delete(StrID)
    End Sub

    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        Save()
    End Sub

    Private Sub btExit_Click(sender As Object, e As EventArgs) Handles btExit.Click
        clsFineUI.GotoPage("frmExecutiveSummary.aspx?action=exit", True)
    End Sub

    Private Sub btLike1_Click(sender As Object, e As EventArgs) Handles btLike1.Click
        ' The like is recorded under type "Workstream" for the loaded record, using its ID and
        ' description.
        clsLikes.Likes(txtBID.Text, ";", "Workstream", txtBDescription.Text, 0, "")
    End Sub

    Private Sub cmdApplyComment_Click(sender As Object, e As EventArgs) Handles cmdApplyComment.Click
        Dim sID, sName As String
        ' The record ID and name come from settings stored by btComment1_Click on an earlier
        ' postback, not from the current form, so the comment goes to the record that was loaded
        ' when the comment panel was opened.
        sID = clsDL.ReadSetting("RecordID")
        sName = clsDL.ReadSetting("RecordName")
        ' The length check guards the CInt conversion below; an empty setting would fail to
        ' convert to Integer.
        If Len(sID) = 0 Then
            clsFineUI.MyMsgBox("Record Error", "You have to select a record first to comment on it. Please select a record.", FineUI.MessageBoxIcon.Information, "")
            Exit Sub
        End If
        clsComments.Comments(txtAddComment.Text, "Workstream", CInt(sID), sName, 0, "")
        frmComment.Hidden = True
    End Sub

    Private Sub btComment1_Click(sender As Object, e As EventArgs) Handles btComment1.Click
        ' Stores the current record so cmdApplyComment_Click, which runs on a later postback,
        ' knows which record the comment belongs to.
        StrID = txtBID.Text
        clsDL.SaveSetting("RecordID", StrID)
        clsDL.SaveSetting("RecordName", txtBDescription.Text)
        frmComment.Hidden = False
    End Sub

    Private Sub btClone1_Click(sender As Object, e As EventArgs) Handles btClone1.Click
        Clone(txtBID.Text)
    End Sub

    ''' <summary>
    ''' Resets every entry field to blank and the reporting date to today, or to no date when
    ''' bClearDate is True, and rebinds the portfolio list so the drop-down always has its full set
    ''' of choices, including after a Read.
    ''' </summary>
    Private Sub Clear(Optional ByVal strID As String = "", Optional ByVal bClearDate As Boolean = False)
        txtBID.Text = strID
        txtBDescription.Text = ""
        txtBStakeholder.Text = ""
        txtBProjectType.Text = ""

        dpkReportingDate.SelectedDate = Today.Date
        If bClearDate Then
            dpkReportingDate.SelectedDate = Nothing
        End If
        txtBPortfolioID.Text = ""

        txtProblemStatement.Text = ""
        txtProjectDescription.Text = ""
        txtBudgetDeviations.Text = ""
        txtTimelineDeviations.Text = ""
        txtMajorChallenges.Text = ""
        txtMajorRisks.Text = ""
        txtRecommendations.Text = ""
        txtOther.Text = ""

        clsFineUI.ComboBox.BindToList(cboPortfolioName, clsPortfolio.DescriptionList(False, False, ";"), True)
    End Sub

    ''' <summary>
    ''' Saves the ID and action "edit" first, so a later Save treats the form as an update even when
    ''' strID is empty and the form is left blank.
    ''' </summary>
    Private Sub Read(ByVal strID As String)
        clsDL.SaveSetting("id", strID)
        clsDL.SaveSetting("action", "edit")
        Clear("", False)
        If Len(strID) = 0 Then
            Exit Sub
        End If
        Dim cWorkstream As New clsWorkstream

        cWorkstream.Read(strID)
        With cWorkstream
            txtBID.Text = .ID.ToString
            txtBDescription.Text = .Description.ToString
            txtBStakeholder.Text = .Stakeholder.ToString
            txtBProjectType.Text = .ProjectType.ToString
            ' The reporting date is shown only when IsDate accepts it; otherwise the picker is set
            ' to Nothing.
            dpkReportingDate.SelectedDate = IIf(IsDate(.ReportingDate), .ReportingDate, Nothing)

            txtProblemStatement.Text = .ProblemStatement.ToString
            txtProjectDescription.Text = .ProjectDescription.ToString
            txtBudgetDeviations.Text = .BudgetDeviations.ToString
            txtTimelineDeviations.Text = .TimelineDeviations.ToString
            txtMajorChallenges.Text = .MajorChallenges.ToString
            txtMajorRisks.Text = .MajorRisks.ToString
            txtRecommendations.Text = .Recommendations.ToString
            txtOther.Text = .Other.ToString

            ' The portfolio drop-down is matched by value to the stored portfolio name, while the
            ' numeric portfolio ID is kept in txtBPortfolioID.
            cboPortfolioName.SelectedValue = .PortfolioName
            txtBPortfolioID.Text = .PortfolioID

        End With
    End Sub

    ''' <summary>
    ''' Copies the form into a new clsWorkstream and saves it, then reloads the record through Edit
    ''' so the form shows the stored values and the action setting becomes "edit" for the next Save.
    ''' </summary>
    Private Sub Save()
        StrAction = LCase(clsDL.ReadSetting("action"))
        Dim cWorkstream As New clsWorkstream
        With cWorkstream

            ' Only the "edit" action marks the object as existing; "create" and "clone" leave
            ' IsNew at its default.
            If StrAction = "edit" Then .IsNew = False

            ' Val returns 0 for an empty or non-numeric ID box, and -1 for the value written by
            ' btNew_Click.
            .ID = Val(txtBID.Text)
            ' Description and stakeholder go through ProperCase with "\" as an extra argument
            ' before being stored.
            .Description = clsDL.ProperCase(txtBDescription.Text, "\")
            .Stakeholder = clsDL.ProperCase(txtBStakeholder.Text, "\")
            .ProjectType = txtBProjectType.Text
            .ReportingDate = IIf(IsDate(dpkReportingDate.SelectedDate), dpkReportingDate.SelectedDate, Nothing)

            .ProblemStatement = txtProblemStatement.Text
            .ProjectDescription = txtProjectDescription.Text
            .BudgetDeviations = txtBudgetDeviations.Text
            .TimelineDeviations = txtTimelineDeviations.Text
            .MajorChallenges = txtMajorChallenges.Text
            .MajorRisks = txtMajorRisks.Text
            .Recommendations = txtRecommendations.Text
            .Other = txtOther.Text

            ' The portfolio ID is looked up from the selected description; Val turns a missing
            ' match into 0.
            .PortfolioID = Val(clsPortfolio.IDByDescription(cboPortfolioName.SelectedValue))
            .PortfolioName = cboPortfolioName.SelectedValue

            ' Lists the properties to write and marks ReportingDate as a date column; a property
            ' added above must also be added to this list.
            .FieldsToUpdate = "ID,Description,Stakeholder,ProjectType,ReportingDate,ProblemStatement,ProjectDescription,BudgetDeviations,TimelineDeviations,MajorChallenges,MajorRisks,Recommendations,Other,PortfolioID,PortfolioName"
            .DateFields = "ReportingDate"

            .Save()

        End With
        ' Edit is given whatever ID the object holds after Save, and reloads that record into the
        ' form.
        Edit(cWorkstream.ID)
    End Sub

    ''' <summary>
    ''' Copies a stored record under ID -1 and saves it. When no ID is passed, as from the
    ''' query-string action "clone", the ID setting saved earlier is used.
    ''' </summary>
    Private Sub Clone(Optional ByVal StrID As String = "")

        clsDL.SaveSetting("action", "clone")

        If Len(StrID) > 0 Then
            clsDL.SaveSetting("id", StrID)
        End If
        StrID = clsDL.ReadSetting("id")
        Dim cWorkstream As New clsWorkstream
        cWorkstream.Read(StrID)
        With cWorkstream
            .ID = -1
            .Save()
            Edit(.ID)
        End With

    End Sub

#End Region

#Region "Modify List"

    ''' <summary>
    ''' Builds the navigation list for the chosen portfolio: the IDs of its workstreams ordered by
    ''' description are stored as one semicolon string, with position 0 and the last index, and the
    ''' first record is opened.
    ''' </summary>
    Private Sub cboGroupFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboGroupFilter.SelectedIndexChanged
        Dim sText As String = cboGroupFilter.SelectedText
        Dim llProjects As List(Of String)
        Dim sProjects As String

        ' The placeholder entry selects no portfolio, so nothing changes.
        If sText = "---Select---" Then
            Exit Sub
        End If

        SQLCompact.SetParameter("Portfolio", sText)

        ' Choosing the portfolio already stored keeps the current list and position instead of
        ' rebuilding them.
        If clsDL.ReadSetting("Portfolio").ToLower = cboGroupFilter.SelectedValue.ToLower Then
            Exit Sub
        End If

        ' Single quotes in the portfolio name are doubled so the name stays inside the SQL string
        ' literal.
        llProjects = SQLCompact.TableDistinctList("select ID from Workstream where PortfolioName = '" & Replace(sText, "'", "''") & "' order by Description;", "ID", "{0}", False, False, ";")
        sProjects = clsDL.ListToString(llProjects, ";")

        clsDL.SaveSetting("Workstreams", sProjects)
        clsDL.SaveSetting("WorkstreamPos", "0")
        ' WorkstreamCount holds the last index, not the count: three IDs give "2", so positions
        ' run 0 to 2.
        clsDL.SaveSetting("WorkstreamCount", (llProjects.Count - 1).ToString)
        clsDL.SaveSetting("Portfolio", sText)

        btPreviousWorkstream.Enabled = False
        btNextWorkstream.Enabled = True

        Edit(llProjects(0))
    End Sub

    ''' <summary>
    ''' Saves the current form first so edits are kept, then steps back one entry in the stored list
    ''' and opens it.
    ''' </summary>
    Private Sub btPreviousWorkstream_Click(sender As Object, e As EventArgs) Handles btPreviousWorkstream.Click
        Dim iPosition, iCount As Integer
        Dim sProjects As String

        Save()

        sProjects = clsDL.ReadSetting("Workstreams")
        iPosition = Val(clsDL.ReadSetting("WorkstreamPos"))
        iCount = Val(clsDL.ReadSetting("WorkstreamCount"))
        Dim llProjects As List(Of String) = clsDL.MvToList(sProjects, ";")

        iPosition -= 1
        ' Going below 0 holds the position at 0 and disables Previous; with one entry left behind,
        ' for example from position 1 to 0, the button stays enabled.
        If iPosition < 0 Then
            btPreviousWorkstream.Enabled = False
            iPosition = 0
        Else
            btPreviousWorkstream.Enabled = True
        End If
        clsDL.SaveSetting("WorkstreamPos", iPosition.ToString)
        ' After stepping back there is always an entry ahead, so Next is enabled.
        btNextWorkstream.Enabled = True

        Edit(llProjects(iPosition))

    End Sub

    ''' <summary>
    ''' Saves the current form, then steps forward one entry in the stored ID list and opens that
    ''' record.
    ''' </summary>
    Private Sub btNextWorkstream_Click(sender As Object, e As EventArgs) Handles btNextWorkstream.Click
        Dim iPosition, iCount As Integer
        Dim sProjects As String

        Save()

        sProjects = clsDL.ReadSetting("Workstreams")
        iPosition = Val(clsDL.ReadSetting("WorkstreamPos"))
        iCount = Val(clsDL.ReadSetting("WorkstreamCount"))
        Dim llProjects As List(Of String) = clsDL.MvToList(sProjects, ";")

        iPosition += 1
        ' The position stops at the last index: with WorkstreamCount "2", moving from 1 to 2
        ' disables Next, and a further click stays at 2.
        If iPosition >= iCount Then
            btNextWorkstream.Enabled = False
            iPosition = iCount
        Else
            btNextWorkstream.Enabled = True
        End If
        clsDL.SaveSetting("WorkstreamPos", iPosition.ToString)
        btPreviousWorkstream.Enabled = True

        Edit(llProjects(iPosition))
    End Sub

#End Region

    ''' <summary>
    ''' Saves first so the report is built from the current form; after Save, txtBID holds the
    ''' reloaded record's ID, which is passed to the report.
    ''' </summary>
    Private Sub btExcel_Click(sender As Object, e As EventArgs) Handles btExcel.Click
        Save()
        clsWorkstream.Report_ExecutiveSummary(txtBID.Text)
        ' Yes runs the script from GotoPageScript for frmOfficeViewer.aspx to show the generated
        ' file; there is no cancel script.
        clsFineUI.MyConfirmation("Confirm View", "Do you want to preview the generated file?", WebSite.GotoPageScript("frmOfficeViewer.aspx"), "")
    End Sub
End Class
