' Handles the toolbar buttons and tree clicks on the progress report page's tabs for site visits,
' recommendations, objectives, photographs, executive summary and project history. Site visits,
' recommendations, objectives and photographs share one cycle. A tree node command named "id"
' calls a Read method, which records the id and an "edit" action through clsDL, clears the form
' and fills it from the record object. A Save method builds a record from the form plus the
' portfolio, workstream and project held in SQLCompact parameters, saves it and stores its ID. The
' Save button then refreshes the tree and reads that ID back. Executive summary and project
' history buttons route to their own ES and PI methods.
Imports RKLib.ExportData
Imports Kimmo
Imports SpreadsheetLight
Imports OfficeWebUI
Imports System.Web.UI

Partial Public Class frmProgressReport
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Sets the id and the "edit" action before clearing the form, so even an empty strID leaves
    ''' the action at "edit" with an empty id and a cleared form. A non-empty id loads the record
    ''' and copies each field into its control.
    ''' </summary>
    Private Sub SiteVisitRead(ByVal strID As String)
        clsDL.SetParameter("id", strID)
        clsDL.SetParameter("action", "edit")
        SiteVisitClear()
        If Len(strID) = 0 Then Exit Sub
        Dim objTmp As New clsSiteVisits
        objTmp.Read(strID)
        With objTmp
            txtSiteVisitID.Text = .ID.ToString
            ' IIf evaluates both arms before choosing, and a value that IsDate rejects leaves the
            ' picker with Nothing instead of a date.
            dpkSiteVisitReportingDate.SelectedDate = IIf(IsDate(.ReportingDate), .ReportingDate, Nothing)
            dpkSiteVisitDateVisited.SelectedDate = IIf(IsDate(.DateVisited), .DateVisited, Nothing)
            txtSiteVisitTitle.Text = .Title.ToString
            txtSiteVisitFindings.Text = .Findings.ToString
            txtSiteVisitUndertakenBy.Text = .UndertakenBy.ToString
        End With
    End Sub

    ''' <summary>
    ''' Only a node command named "id" is acted on, with its argument taken as the record ID. Any
    ''' other command name falls through the Select and does nothing.
    ''' </summary>
    Public Sub treeSiteVisits_NodeCommand(sender As Object, e As FineUI.TreeCommandEventArgs) Handles treeSiteVisits.NodeCommand

        Dim strCommand As String = e.CommandName
        Dim strArgument As String = e.CommandArgument

        Select Case strCommand
            Case "id"
                SiteVisitRead(strArgument)
        End Select

    End Sub

    ''' <summary>
    ''' The order matters: save first, rebuild the tree so it lists the saved row, then reload the
    ''' form from the "id" setting that SiteVisitSave wrote. The form then shows the stored values,
    ''' including any ProperCase change.
    ''' </summary>
    Private Sub btSiteVisitSave_Click(sender As Object, e As EventArgs) Handles btSiteVisitSave.Click
        SiteVisitSave()
        SiteVisitRefresh()
        SiteVisitRead(clsDL.ReadSetting("id"))
    End Sub

    ''' <summary>
    ''' Reads the current portfolio, workstream and project names and IDs from SQLCompact parameters
    ''' into page-level fields, so every saved recommendation is tied to whatever context was last
    ''' stored there.
    ''' </summary>
    Private Sub RecommendationSave()
        strPortfolioName = SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = SQLCompact.GetParameter("Workstream")
        strProjectName = SQLCompact.GetParameter("Project")
        strProjectID = SQLCompact.GetParameter("ProjectID")
        strPortfolioID = SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = SQLCompact.GetParameter("WorkstreamID")

        ' The action is lowercased, so "Edit" and "EDIT" also count as edit. Any other action
        ' leaves IsNew at whatever the object sets by default.
        strAction = LCase(clsDL.GetParameter("action"))
        Dim objTmp As New clsRecommendations
        With objTmp
            If strAction = "edit" Then .IsNew = False
            ' Val turns the text box into a number: "-1" after a clear gives -1, "42" gives 42,
            ' and blank or non-numeric text such as "abc" gives 0.
            .ID = Val(txtRecommendationID.Text)
            .PortfolioID = Val(strPortfolioID)
            .PortfolioName = strPortfolioName
            .WorkstreamID = Val(strWorkstreamID)
            .WorkstreamName = strWorkstreamName
            .ProjectID = Val(strProjectID)
            .ProjectName = strProjectName
            ' An empty picker yields Nothing here, because IsDate is false for it.
            .ReportingDate = IIf(IsDate(dpkRecommendationReportingDate.SelectedDate), dpkRecommendationReportingDate.SelectedDate, Nothing)
            .Title = txtRecommendationTitle.Text
            .Recommendation = txtRecommendation.Text
            .RecommendedBy = txtRecommendedBy.Text
            .DateRecommended = IIf(IsDate(dpkDateRecommended.SelectedDate), dpkDateRecommended.SelectedDate, Nothing)
            .Save()
        End With
        ' The ID is written to the clsDL "id" setting after Save, and that is the value
        ' btRecommendSave_Click reads back to redisplay the record.
        clsDL.SaveSetting("id", objTmp.ID)
    End Sub

    ''' <summary>
    ''' Follows the same steps as RecommendationSave but fills a clsSiteVisits object. Title and
    ''' UndertakenBy are passed through clsDL.ProperCase, so the stored text can differ from what
    ''' was typed.
    ''' </summary>
    Private Sub SiteVisitSave()
        strPortfolioName = SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = SQLCompact.GetParameter("Workstream")
        strProjectName = SQLCompact.GetParameter("Project")
        strProjectID = SQLCompact.GetParameter("ProjectID")
        strPortfolioID = SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = SQLCompact.GetParameter("WorkstreamID")

        strAction = LCase(clsDL.GetParameter("action"))
        Dim objTmp As New clsSiteVisits
        With objTmp
            If strAction = "edit" Then .IsNew = False
            .ID = Val(txtSiteVisitID.Text)
            .PortfolioID = Val(strPortfolioID)
            .PortfolioName = strPortfolioName
            .WorkstreamID = Val(strWorkstreamID)
            .WorkstreamName = strWorkstreamName
            .ProjectID = Val(strProjectID)
            .ProjectName = strProjectName
            .ReportingDate = IIf(IsDate(dpkSiteVisitReportingDate.SelectedDate), dpkSiteVisitReportingDate.SelectedDate, Nothing)
            .DateVisited = IIf(IsDate(dpkSiteVisitDateVisited.SelectedDate), dpkSiteVisitDateVisited.SelectedDate, Nothing)
            ' ProperCase is called with "\" as its second argument, and the result rather than the
            ' raw text box value is saved.
            .Title = clsDL.ProperCase(txtSiteVisitTitle.Text, "\")
            .Findings = txtSiteVisitFindings.Text
            .UndertakenBy = clsDL.ProperCase(txtSiteVisitUndertakenBy.Text, "\")
            .Save()
        End With
        clsDL.SaveSetting("id", objTmp.ID)
    End Sub

    Private Sub btSiteVisitDelete_Click(sender As Object, e As EventArgs) Handles btSiteVisitDelete.Click
        ' The only guard is a non-empty ID. After a clear the box holds "-1", which has length 2,
        ' so DeleteByID is still called with "-1". The form is not cleared after the delete, so
        ' the deleted values stay visible.
        If Len(txtSiteVisitID.Text) > 0 Then
            clsSiteVisits.DeleteByID(txtSiteVisitID.Text)
            SiteVisitRefresh()
        End If
    End Sub

    Private Sub btSiteVisitClone_Click(sender As Object, e As EventArgs) Handles btSiteVisitClone.Click
        SiteVisitClone(txtSiteVisitID.Text)
    End Sub

    Private Sub btSiteVisitRefresh_Click(sender As Object, e As EventArgs) Handles btSiteVisitRefresh.Click
        SiteVisitRefresh()
    End Sub

    ''' <summary>
    ''' Resets the ID box to "-1" and the reporting date to today through the Text property. The
    ''' clsDL id and action parameters are not touched, so a later save uses whichever action was
    ''' last recorded.
    ''' </summary>
    Private Sub RecommendationClear()
        txtRecommendationID.Text = "-1"
        dpkRecommendationReportingDate.Text = Today.Date
        txtRecommendationTitle.Text = ""
        txtRecommendation.Text = ""
        txtRecommendedBy.Text = ""
        dpkDateRecommended.Text = ""
    End Sub

    Private Sub RecommendationRead(ByVal strID As String)
        clsDL.SetParameter("id", strID)
        clsDL.SetParameter("action", "edit")
        RecommendationClear()
        If Len(strID) = 0 Then Exit Sub
        Dim objTmp As New clsRecommendations
        objTmp.Read(strID)
        With objTmp
            txtRecommendationID.Text = .ID.ToString
            dpkRecommendationReportingDate.SelectedDate = IIf(IsDate(.ReportingDate), .ReportingDate, Nothing)
            txtRecommendationTitle.Text = .Title.ToString
            txtRecommendation.Text = .Recommendation.ToString
            txtRecommendedBy.Text = .RecommendedBy.ToString
            dpkDateRecommended.SelectedDate = IIf(IsDate(.DateRecommended), .DateRecommended, Nothing)
        End With
    End Sub

    ''' <summary>
    ''' Only clears the form fields. The action recorded by an earlier Read stays in place.
    ''' </summary>
    Private Sub btRecommendNew_Click(sender As Object, e As EventArgs) Handles btRecommendNew.Click
        RecommendationClear()
    End Sub

    Private Sub btRecommendRefresh_Click(sender As Object, e As EventArgs) Handles btRecommendRefresh.Click
        RecommendationRefresh()
    End Sub

    Private Sub btRecommendDelete_Click(sender As Object, e As EventArgs) Handles btRecommendDelete.Click
        If Len(txtRecommendationID.Text) > 0 Then
            clsRecommendations.DeleteByID(txtRecommendationID.Text)
            RecommendationRefresh()
        End If
    End Sub

    Private Sub btRecommendSave_Click(sender As Object, e As EventArgs) Handles btRecommendSave.Click
        RecommendationSave()
        RecommendationRefresh()
        RecommendationRead(clsDL.ReadSetting("id"))
    End Sub

    Public Sub treeRecommendations_NodeCommand(sender As Object, e As FineUI.TreeCommandEventArgs) Handles treeRecommendations.NodeCommand

        Dim strCommand As String = e.CommandName
        Dim strArgument As String = e.CommandArgument

        Select Case strCommand
            Case "id"
                RecommendationRead(strArgument)
        End Select

    End Sub

    Private Sub btRecommendClone_Click(sender As Object, e As EventArgs) Handles btRecommendClone.Click
        RecommendationClone(txtRecommendationID.Text)
    End Sub

    Private Sub ObjectiveClear()
        ' The integer -1 is converted to the string "-1" on assignment, matching the other Clear
        ' methods.
        txtObjectiveID.Text = -1
        ' Unlike the other Clear methods, this one sets the reporting date through SelectedDate
        ' rather than Text.
        dpkObjectiveReportingDate.SelectedDate = Today.Date
        txtObjectiveTitle.Text = ""
        txtObjectiveDescription.Text = ""
        txtObjectiveWBS.Text = ""
        dpkObjectiveDueDate.Text = ""
        txtObjectiveResponsibility.Text = ""
    End Sub

    Private Sub btObjectiveNew_Click(sender As Object, e As EventArgs) Handles btObjectiveNew.Click
        ObjectiveClear()
    End Sub

    Private Sub ObjectiveRead(ByVal strID As String)
        clsDL.SetParameter("id", strID)
        clsDL.SetParameter("action", "edit")
        ObjectiveClear()
        If Len(strID) = 0 Then Exit Sub
        Dim objTmp As New clsObjectives
        objTmp.Read(strID)
        With objTmp
            txtObjectiveID.Text = .ID.ToString
            dpkObjectiveReportingDate.SelectedDate = IIf(IsDate(.ReportingDate), .ReportingDate, Nothing)
            txtObjectiveTitle.Text = .Objective.ToString
            txtObjectiveDescription.Text = .Description.ToString
            txtObjectiveWBS.Text = .WBS.ToString
            dpkObjectiveDueDate.SelectedDate = IIf(IsDate(.DueDate), .DueDate, Nothing)
            txtObjectiveResponsibility.Text = .Responsibility.ToString
        End With
    End Sub


    ''' <summary>
    ''' Same cycle as SiteVisitRead. The reporting date picker here is dkpPhotoReportingDate, a
    ''' different spelling from the other pickers.
    ''' </summary>
    Private Sub PhotoRead(ByVal strID As String)
        clsDL.SetParameter("id", strID)
        clsDL.SetParameter("action", "edit")
        PhotoClear()
        If Len(strID) = 0 Then Exit Sub
        Dim objTmp As New clsPhotographs
        objTmp.Read(strID)
        With objTmp
            txtPhotoID.Text = .ID.ToString
            txtPhotoTitle.Text = .Title.ToString
            dpkPhotoDateTaken.SelectedDate = IIf(IsDate(.DateTaken), .DateTaken, Nothing)
            dkpPhotoReportingDate.SelectedDate = IIf(IsDate(.ReportingDate), .ReportingDate, Nothing)
            txtPhotoLatitude.Text = .Latitude.ToString
            txtPhotoLongitude.Text = .Longitude.ToString
            txtPhotoNotes.Text = .Notes.ToString
            ' Only the exact stored value "Y" ticks the box. "N", an empty value or any other text
            ' leaves it unticked.
            chkPhotoIsCurrent.Checked = IIf(.IsCurrent = "Y", True, False)
        End With
    End Sub

    Private Sub PhotoClear()
        txtPhotoID.Text = "-1"
        dkpPhotoReportingDate.Text = Today.Date
        txtPhotoTitle.Text = ""
        txtPhotoNotes.Text = ""
        dpkPhotoDateTaken.Text = ""
        chkPhotoIsCurrent.Checked = False
        txtPhotoLatitude.Text = ""
        txtPhotoLongitude.Text = ""
        ' The file name and URL boxes are cleared here, but neither PhotoRead nor PhotoSave sets
        ' or reads them.
        filePhotoUFileName.Text = ""
        txtPhotoURL.Text = ""
    End Sub

    Private Sub PhotoSave()
        strPortfolioName = SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = SQLCompact.GetParameter("Workstream")
        strProjectName = SQLCompact.GetParameter("Project")
        strProjectID = SQLCompact.GetParameter("ProjectID")
        strPortfolioID = SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = SQLCompact.GetParameter("WorkstreamID")

        strAction = LCase(clsDL.GetParameter("action"))
        Dim objTmp As New clsPhotographs
        With objTmp
            If strAction = "edit" Then .IsNew = False
            .ID = Val(txtPhotoID.Text)
            .PortfolioID = Val(strPortfolioID)
            .PortfolioName = strPortfolioName
            .WorkstreamID = Val(strWorkstreamID)
            .WorkstreamName = strWorkstreamName
            .ProjectID = Val(strProjectID)
            .ProjectName = strProjectName
            .Title = txtPhotoTitle.Text
            .DateTaken = IIf(IsDate(dpkPhotoDateTaken.SelectedDate), dpkPhotoDateTaken.SelectedDate, Nothing)
            .ReportingDate = IIf(IsDate(dkpPhotoReportingDate.SelectedDate), dkpPhotoReportingDate.SelectedDate, Nothing)
            ' Latitude and longitude are copied as raw text, without Val or any range check.
            .Latitude = txtPhotoLatitude.Text
            .Longitude = txtPhotoLongitude.Text
            .Notes = txtPhotoNotes.Text
            ' The checkbox is stored as "Y" or "N", the same pair PhotoRead tests when loading.
            .IsCurrent = IIf(chkPhotoIsCurrent.Checked, "Y", "N")
            .Save()
        End With
        clsDL.SaveSetting("id", objTmp.ID)
    End Sub

    Private Sub ObjectiveSave()
        strPortfolioName = SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = SQLCompact.GetParameter("Workstream")
        strProjectName = SQLCompact.GetParameter("Project")
        strProjectID = SQLCompact.GetParameter("ProjectID")
        strPortfolioID = SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = SQLCompact.GetParameter("WorkstreamID")

        strAction = LCase(clsDL.GetParameter("action"))
        Dim objTmp As New clsObjectives
        With objTmp
            If strAction = "edit" Then .IsNew = False
            .ID = Val(txtObjectiveID.Text)
            .PortfolioID = Val(strPortfolioID)
            .PortfolioName = strPortfolioName
            .WorkstreamID = Val(strWorkstreamID)
            .WorkstreamName = strWorkstreamName
            .ProjectID = Val(strProjectID)
            .ProjectName = strProjectName
            .ReportingDate = IIf(IsDate(dpkObjectiveReportingDate.SelectedDate), dpkObjectiveReportingDate.SelectedDate, Nothing)
            .Objective = txtObjectiveTitle.Text
            .Description = txtObjectiveDescription.Text
            .WBS = txtObjectiveWBS.Text
            .DueDate = IIf(IsDate(dpkObjectiveDueDate.SelectedDate), dpkObjectiveDueDate.SelectedDate, Nothing)
            .Responsibility = txtObjectiveResponsibility.Text
            .Save()
        End With
        clsDL.SaveSetting("id", objTmp.ID)
    End Sub

    ''' <summary>
    ''' Save, refresh, then read back the stored "id", in the same order as the other Save buttons.
    ''' </summary>
    Private Sub btObjectiveSave_Click(sender As Object, e As EventArgs) Handles btObjectiveSave.Click
        ObjectiveSave()
        ObjectiveRefresh()
        ObjectiveRead(clsDL.ReadSetting("id"))
    End Sub

    Public Sub treeObjectives_NodeCommand(sender As Object, e As FineUI.TreeCommandEventArgs) Handles treeObjectives.NodeCommand
        Dim strCommand As String = e.CommandName
        Dim strArgument As String = e.CommandArgument

        Select Case strCommand
            Case "id"
                ObjectiveRead(strArgument)
        End Select
    End Sub

    Private Sub btObjectiveClone_Click(sender As Object, e As EventArgs) Handles btObjectiveClone.Click
        ObjectiveClone(txtObjectiveID.Text)
    End Sub

    Private Sub btObjectiveDelete_Click(sender As Object, e As EventArgs) Handles btObjectiveDelete.Click
        If Len(txtObjectiveID.Text) > 0 Then
            clsObjectives.DeleteByID(txtObjectiveID.Text)
            ObjectiveRefresh()
        End If
    End Sub

    Private Sub btObjectiveRefresh_Click(sender As Object, e As EventArgs) Handles btObjectiveRefresh.Click
        ObjectiveRefresh()
    End Sub

    Private Sub btPhotoNew_Click(sender As Object, e As EventArgs) Handles btPhotoNew.Click
        PhotoClear()
    End Sub

    Private Sub btPhotoRefresh_Click(sender As Object, e As EventArgs) Handles btPhotoRefresh.Click
        PhotoRefresh()
    End Sub

    Private Sub btPhotoDelete_Click(sender As Object, e As EventArgs) Handles btPhotoDelete.Click
        If Len(txtPhotoID.Text) > 0 Then
            clsPhotographs.DeleteByID(txtPhotoID.Text)
            PhotoRefresh()
        End If
    End Sub

    Private Sub btPhotoClone_Click(sender As Object, e As EventArgs) Handles btPhotoClone.Click
        PhotoClone(txtPhotoID.Text)
    End Sub

    Public Sub treePhotographs_NodeCommand(sender As Object, e As FineUI.TreeCommandEventArgs) Handles treePhotographs.NodeCommand

        Dim strCommand As String = e.CommandName
        Dim strArgument As String = e.CommandArgument

        Select Case strCommand
            Case "id"
                PhotoRead(strArgument)
        End Select
    End Sub

    Private Sub btPhotoSave_Click(sender As Object, e As EventArgs) Handles btPhotoSave.Click
        PhotoSave()
        PhotoRefresh()
        PhotoRead(clsDL.ReadSetting("id"))
    End Sub

    ''' <summary>
    ''' Routes the "id" node command to ESRead, following the same pattern as the other trees.
    ''' </summary>
    Public Sub treeES_NodeCommand(sender As Object, e As FineUI.TreeCommandEventArgs) Handles treeES.NodeCommand

        Dim strCommand As String = e.CommandName
        Dim strArgument As String = e.CommandArgument

        Select Case strCommand
            Case "id"
                ESRead(strArgument)
        End Select
    End Sub

    Private Sub btESNew_Click(sender As Object, e As EventArgs) Handles btESNew.Click
        ESClear()
    End Sub

    ''' <summary>
    ''' Save, refresh, then reread the "id" setting, following the same order used for the other
    ''' record kinds.
    ''' </summary>
    Private Sub btESSave_Click(sender As Object, e As EventArgs) Handles btESSave.Click
        ESSave()
        ESRefresh()
        ESRead(clsDL.ReadSetting("id"))
    End Sub

    Private Sub btESClone_Click(sender As Object, e As EventArgs) Handles btESClone.Click
        ESClone(txtESID.Text)
    End Sub

    Private Sub btESDelete_Click(sender As Object, e As EventArgs) Handles btESDelete.Click
        If Len(txtESID.Text) > 0 Then
            clsExecutiveSummary.DeleteByID(txtESID.Text)
            ESRefresh()
        End If
    End Sub

    Private Sub btESRefresh_Click(sender As Object, e As EventArgs) Handles btESRefresh.Click
        ESRefresh()
    End Sub

    ''' <summary>
    ''' The node argument is stored in the SQLCompact "Projects_History" parameter before PIRead.
    ''' The Clone and Delete buttons on this tab read the current history row from that parameter,
    ''' not from a text box.
    ''' </summary>
    Public Sub treePI_NodeCommand(sender As Object, e As FineUI.TreeCommandEventArgs) Handles treePI.NodeCommand
        Dim strCommand As String = e.CommandName
        Dim strArgument As String = e.CommandArgument

        Select Case strCommand
            Case "id"
                SQLCompact.SetParameter("Projects_History", strArgument)
                PIRead(strArgument)
        End Select
    End Sub

    Private Sub btPINew_Click(sender As Object, e As EventArgs) Handles btPINew.Click
        ' The new history row is keyed to the ProjectID currently held in SQLCompact.
        strProjectID = SQLCompact.GetParameter("ProjectID")
        PINew(strProjectID)
    End Sub

    Private Sub btPIRefresh_Click(sender As Object, e As EventArgs) Handles btPIRefresh.Click
        PIRefresh()
    End Sub

    Private Sub btPiClone_Click(sender As Object, e As EventArgs) Handles btPiClone.Click
        ' Clones whichever history row was last selected in treePI, since that is what sets
        ' "Projects_History".
        Dim strID As String = SQLCompact.GetParameter("Projects_History")
        PIClone(strID)
    End Sub

    Private Sub btPIDelete_Click(sender As Object, e As EventArgs) Handles btPIDelete.Click
        ' Unlike the other Delete buttons, this one has no length check. It passes whatever
        ' "Projects_History" holds straight to DeleteHistoryByID.
        Dim strID As String = SQLCompact.GetParameter("Projects_History")
        clsProjects.DeleteHistoryByID(strID)
        PIRefresh()
    End Sub

    Private Sub btPISave_Click(sender As Object, e As EventArgs) Handles btPISave.Click
        PISave()
        PIRefresh()
        ' Reads back the id from the clsDL "id" setting, the same slot the other Save methods here
        ' write after saving.
        PIRead(clsDL.ReadSetting("id"))
    End Sub
End Class
