' Code-behind for a progress-report web page that edits several sections of a project's report,
' such as executive summary, project history, scope changes, challenges, risks, photos, site
' visits, objectives, meetings, recommendations and job opportunities. Page_Load builds a
' New/Save/Clone/Delete/Refresh toolbar for each section's panel, and each Save button is tied to
' one named form that must validate first. On the first request only, it fills the project tree
' for the portfolio held in the stored "Portfolio" parameter. ESSave reads the current portfolio
' and workstream context from SQLCompact parameters and the action from clsDL, copies the
' executive-summary controls into a clsExecutiveSummary, saves it, and writes the resulting ID
' back to clsDL's "id" setting.
Imports Kimmo
Imports FineUI
Imports System.Data.SqlServerCe
Imports SpreadsheetLight
Imports System.Drawing

Partial Class frmProgressReport
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Declared WithEvents so that a method with a Handles clause naming this button receives its
    ''' events; the field stays Nothing until Page_Load assigns it.
    ''' </summary>
    Private WithEvents btSiteVisitRefresh As FineUI.Button

    ''' <summary>
    ''' Objective toolbar buttons, declared WithEvents like the other groups below; each is assigned
    ''' in Page_Load on every request.
    ''' </summary>
    Private WithEvents btObjectiveNew As FineUI.Button
    Private WithEvents btObjectiveSave As FineUI.Button
    Private WithEvents btObjectiveClone As FineUI.Button
    Private WithEvents btObjectiveDelete As FineUI.Button
    Private WithEvents btObjectiveRefresh As FineUI.Button

    ''' <summary>
    ''' Meeting toolbar buttons; Page_Load places them on tblMeetings.
    ''' </summary>
    Private WithEvents btMeetingNew As FineUI.Button
    Private WithEvents btMeetingSave As FineUI.Button
    Private WithEvents btMeetingClone As FineUI.Button
    Private WithEvents btMeetingDelete As FineUI.Button
    Private WithEvents btMeetingRefresh As FineUI.Button

    ''' <summary>
    ''' Recommendation toolbar buttons; Page_Load places them on tblRecommendations.
    ''' </summary>
    Private WithEvents btRecommendNew As FineUI.Button
    Private WithEvents btRecommendSave As FineUI.Button
    Private WithEvents btRecommendClone As FineUI.Button
    Private WithEvents btRecommendDelete As FineUI.Button
    Private WithEvents btRecommendRefresh As FineUI.Button

    ''' <summary>
    ''' Job-opportunity toolbar buttons; Page_Load places them on tblJobs.
    ''' </summary>
    Private WithEvents btJobsNew As FineUI.Button
    Private WithEvents btJobsSave As FineUI.Button
    Private WithEvents btJobsClone As FineUI.Button
    Private WithEvents btJobsDelete As FineUI.Button
    Private WithEvents btJobsRefresh As FineUI.Button

    ''' <summary>
    ''' The toolbars are built before the IsPostBack test, so the buttons exist on postbacks as well
    ''' as on the first request; if they were created only on the first request, a click on a later
    ''' postback would have no button to raise its event.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Each section follows one pattern: five buttons added in the same order (New, Save,
        ' Clone, Delete, Refresh), then the Save button is limited to validating that section's
        ' form.
        btESNew = clsFineUI.ToolBar.AddClickButton(tblES, "New", "~/images/newsomething16.gif", "Add a new executive summary")
        btESSave = clsFineUI.ToolBar.AddClickButton(tblES, "Save", "~/images/save16.gif", "Save executive summary")
        btESClone = clsFineUI.ToolBar.AddClickButton(tblES, "Clone", "~/images/taborder16.gif", "Clone executive summary")
        btESDelete = clsFineUI.ToolBar.AddClickButton(tblES, "Delete", "~/images/deletex16.gif", "Delete executive summary")
        btESRefresh = clsFineUI.ToolBar.AddClickButton(tblES, "Refresh", "~/images/refresh.gif", "Refresh executive summary")
        ' In FineUI, ValidateForms lists the forms that are checked on the client before the
        ' postback, so Save does not post back while frmExecutiveSummary has invalid fields.
        btESSave.ValidateForms = {"frmExecutiveSummary"}

        btPINew = clsFineUI.ToolBar.AddClickButton(tblPI, "New", "~/images/newsomething16.gif", "Add a new project history")
        btPISave = clsFineUI.ToolBar.AddClickButton(tblPI, "Save", "~/images/save16.gif", "Save project history")
        btPiClone = clsFineUI.ToolBar.AddClickButton(tblPI, "Clone", "~/images/taborder16.gif", "Clone project history")
        btPIDelete = clsFineUI.ToolBar.AddClickButton(tblPI, "Delete", "~/images/deletex16.gif", "Delete project history")
        btPIRefresh = clsFineUI.ToolBar.AddClickButton(tblPI, "Refresh", "~/images/refresh.gif", "Refresh project history")
        btPISave.ValidateForms = {"frmProjectInformation"}

        btScopeNew = clsFineUI.ToolBar.AddClickButton(tblScopeChanges, "New", "~/images/newsomething16.gif", "Add a new scope change")
        btScopeSave = clsFineUI.ToolBar.AddClickButton(tblScopeChanges, "Save", "~/images/save16.gif", "Save scope change")
        btScopeClone = clsFineUI.ToolBar.AddClickButton(tblScopeChanges, "Clone", "~/images/taborder16.gif", "Clone scope change record")
        btScopeDelete = clsFineUI.ToolBar.AddClickButton(tblScopeChanges, "Delete", "~/images/deletex16.gif", "Delete scope change record")
        btScopeRefresh = clsFineUI.ToolBar.AddClickButton(tblScopeChanges, "Refresh", "~/images/refresh.gif", "Refresh scope changes")
        btScopeSave.ValidateForms = {"frmScope"}


        btChallengeNew = clsFineUI.ToolBar.AddClickButton(tblChallenges, "New", "~/images/newsomething16.gif", "Add a new challenge")
        btChallengeSave = clsFineUI.ToolBar.AddClickButton(tblChallenges, "Save", "~/images/save16.gif", "Save challenge")
        btChallengeClone = clsFineUI.ToolBar.AddClickButton(tblChallenges, "Clone", "~/images/taborder16.gif", "Clone challenge record")
        btChallengeDelete = clsFineUI.ToolBar.AddClickButton(tblChallenges, "Delete", "~/images/deletex16.gif", "Delete challenge record")
        btChallengeRefresh = clsFineUI.ToolBar.AddClickButton(tblChallenges, "Refresh", "~/images/refresh.gif", "Refresh challenges")
        btChallengeSave.ValidateForms = {"frmChallenges"}

        btRiskNew = clsFineUI.ToolBar.AddClickButton(tblRisks, "New", "~/images/newsomething16.gif", "Add a new risk")
        btRiskSave = clsFineUI.ToolBar.AddClickButton(tblRisks, "Save", "~/images/save16.gif", "Save risk")
        btRiskClone = clsFineUI.ToolBar.AddClickButton(tblRisks, "Clone", "~/images/taborder16.gif", "Clone risk record")
        btRiskDelete = clsFineUI.ToolBar.AddClickButton(tblRisks, "Delete", "~/images/deletex16.gif", "Delete risk record")
        btRiskRefresh = clsFineUI.ToolBar.AddClickButton(tblRisks, "Refresh", "~/images/refresh.gif", "Refresh risks")
        btRiskSave.ValidateForms = {"frmRisks"}

        btPhotoNew = clsFineUI.ToolBar.AddClickButton(tblPhotos, "New", "~/images/newsomething16.gif", "Add a new photo")
        btPhotoSave = clsFineUI.ToolBar.AddClickButton(tblPhotos, "Save", "~/images/save16.gif", "Save photo")
        btPhotoClone = clsFineUI.ToolBar.AddClickButton(tblPhotos, "Clone", "~/images/taborder16.gif", "Clone photo record")
        btPhotoDelete = clsFineUI.ToolBar.AddClickButton(tblPhotos, "Delete", "~/images/deletex16.gif", "Delete photo record")
        btPhotoRefresh = clsFineUI.ToolBar.AddClickButton(tblPhotos, "Refresh", "~/images/refresh.gif", "Refresh photos")
        btPhotoSave.ValidateForms = {"frmPhotos"}

        btSiteVisitNew = clsFineUI.ToolBar.AddClickButton(tblSiteVisits, "New", "~/images/newsomething16.gif", "Add a new site visit")
        btSiteVisitSave = clsFineUI.ToolBar.AddClickButton(tblSiteVisits, "Save", "~/images/save16.gif", "Save site visit")
        btSiteVisitClone = clsFineUI.ToolBar.AddClickButton(tblSiteVisits, "Clone", "~/images/taborder16.gif", "Clone site visit record")
        btSiteVisitDelete = clsFineUI.ToolBar.AddClickButton(tblSiteVisits, "Delete", "~/images/deletex16.gif", "Delete site visit record")
        btSiteVisitRefresh = clsFineUI.ToolBar.AddClickButton(tblSiteVisits, "Refresh", "~/images/refresh.gif", "Refresh site visits")
        btSiteVisitSave.ValidateForms = {"frmSiteVisits"}

        btObjectiveNew = clsFineUI.ToolBar.AddClickButton(tblObjectives, "New", "~/images/newsomething16.gif", "Add a new objective")
        btObjectiveSave = clsFineUI.ToolBar.AddClickButton(tblObjectives, "Save", "~/images/save16.gif", "Save objective")
        btObjectiveClone = clsFineUI.ToolBar.AddClickButton(tblObjectives, "Clone", "~/images/taborder16.gif", "Clone objective")
        btObjectiveDelete = clsFineUI.ToolBar.AddClickButton(tblObjectives, "Delete", "~/images/deletex16.gif", "Delete objective")
        btObjectiveRefresh = clsFineUI.ToolBar.AddClickButton(tblObjectives, "Refresh", "~/images/refresh.gif", "Refresh objectives")
        btObjectiveSave.ValidateForms = {"frmObjectives"}

        btMeetingNew = clsFineUI.ToolBar.AddClickButton(tblMeetings, "New", "~/images/newsomething16.gif", "Add a new meeting")
        btMeetingSave = clsFineUI.ToolBar.AddClickButton(tblMeetings, "Save", "~/images/save16.gif", "Save meeting")
        btMeetingClone = clsFineUI.ToolBar.AddClickButton(tblMeetings, "Clone", "~/images/taborder16.gif", "Clone meeting")
        btMeetingDelete = clsFineUI.ToolBar.AddClickButton(tblMeetings, "Delete", "~/images/deletex16.gif", "Delete meeting")
        btMeetingRefresh = clsFineUI.ToolBar.AddClickButton(tblMeetings, "Refresh", "~/images/refresh.gif", "Refresh meetings held")
        btMeetingSave.ValidateForms = {"frmMeetings"}

        btRecommendNew = clsFineUI.ToolBar.AddClickButton(tblRecommendations, "New", "~/images/newsomething16.gif", "Add a new recommendation")
        btRecommendSave = clsFineUI.ToolBar.AddClickButton(tblRecommendations, "Save", "~/images/save16.gif", "Save recommendation")
        btRecommendClone = clsFineUI.ToolBar.AddClickButton(tblRecommendations, "Clone", "~/images/taborder16.gif", "Clone recommendation")
        btRecommendDelete = clsFineUI.ToolBar.AddClickButton(tblRecommendations, "Delete", "~/images/deletex16.gif", "Delete recommendation")
        btRecommendRefresh = clsFineUI.ToolBar.AddClickButton(tblRecommendations, "Refresh", "~/images/refresh.gif", "Refresh recommendations")
        btRecommendSave.ValidateForms = {"frmRecommendations"}

        btJobsNew = clsFineUI.ToolBar.AddClickButton(tblJobs, "New", "~/images/newsomething16.gif", "Add a new job opportunity")
        btJobsSave = clsFineUI.ToolBar.AddClickButton(tblJobs, "Save", "~/images/save16.gif", "Save job opportunity")
        btJobsClone = clsFineUI.ToolBar.AddClickButton(tblJobs, "Clone", "~/images/taborder16.gif", "Clone job opportunity")
        btJobsDelete = clsFineUI.ToolBar.AddClickButton(tblJobs, "Delete", "~/images/deletex16.gif", "Delete job opportunity")
        btJobsRefresh = clsFineUI.ToolBar.AddClickButton(tblJobs, "Refresh", "~/images/refresh.gif", "Refresh job opportunities")
        btJobsSave.ValidateForms = {"frmJobs"}

        ' Postbacks do nothing more here; the project tree is filled only on the initial request,
        ' so each postback keeps whatever the tree already shows.
        If IsPostBack Then

        Else
            ' The portfolio comes from the stored "Portfolio" parameter. The tree is then loaded
            ' for that value, with the flags passed as they stand.
            Dim strPortfolio As String = SQLCompact.GetParameter("Portfolio")
            clsProjects.TreeLoad(strPortfolio, treeProjects, True, True, "", False, False)
        End If
    End Sub

#Region "Executive Summary"

    ''' <summary>
    ''' Builds an executive-summary record from the ES controls and saves it. The context values are
    ''' written to class-level fields rather than locals, so other methods that read those fields
    ''' see the values from this call.
    ''' </summary>
    Private Sub ESSave()
        strPortfolioName = SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = SQLCompact.GetParameter("Workstream")
        strProjectName = SQLCompact.GetParameter("Project")
        strProjectID = SQLCompact.GetParameter("ProjectID")
        strPortfolioID = SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = SQLCompact.GetParameter("WorkstreamID")
        ' Lower-casing the action makes the "edit" check below ignore case, so "Edit" and "EDIT"
        ' both match.
        strAction = LCase(clsDL.GetParameter("action"))

        Dim Obj As New clsExecutiveSummary
        With Obj
            ' Only the action "edit" marks the object as existing; any other action, including an
            ' empty one, leaves IsNew at whatever clsExecutiveSummary sets by default.
            If strAction = "edit" Then
                .IsNew = False
            End If
            ' Val reads leading digits and returns 0 when there are none: "" gives 0, "17" gives
            ' 17, and "12abc" gives 12.
            .ID = Val(txtESID.Text)
            ' The IDs are stored as strings, so they go through Val the same way; a missing or
            ' non-numeric parameter becomes 0.
            .PortfolioID = Val(strPortfolioID)
            .PortfolioName = strPortfolioName
            .WorkstreamID = Val(strWorkstreamID)
            .WorkstreamName = strWorkstreamName
            ' IIf evaluates both branches and returns Object. When the picker holds no date,
            ' ReportingDate is assigned Nothing instead of the picker's value.
            .ReportingDate = IIf(IsDate(dpESReportingDate.SelectedDate), dpESReportingDate.SelectedDate, Nothing)
            ' The free-text fields are copied exactly as typed, with no trimming or length check
            ' here.
            .ProblemStatement = txtESProblemStatement.Text
            .Description = txtESProjectDescription.Text
            .BudgetDeviations = txtESBudgetDeviations.Text
            .TimelineDeviations = txtESTimelineDeviations.Text
            .MajorChallenges = txtESMajorChallenges.Text
            .MajorRisks = txtESMajorRisks.Text
            .Recommendations = txtESRecommendations.Text
            .Other = txtESOther.Text
            ' Save runs inside the With block, after every property has been set, so it persists
            ' the complete set of values taken from the form.
            .Save()
        End With
        ' Obj.ID is read after Save, so the "id" setting gets whatever ID Save leaves on the
        ' object. Later requests that read the "id" setting then refer to this record.
        clsDL.SaveSetting("id", Obj.ID)

    End Sub

#End Region

End Class
