' Fills, clears, saves and copies the progress-report page's forms: the executive summary, the
' project history, the jobs form and the per-project child records. A tree node command sets the
' Portfolio, Workstream and Project names and their IDs as SQLCompact parameters, then refreshes
' what that node's level needs. PISave later reads those same parameters back to tie a saved
' history row to its portfolio and workstream. ESRead, PIRead and JobsRead each clear their form
' before loading, so any field the record does not fill keeps its cleared default. Every clone
' method except the PI ones follows one sequence: remember the source ID, read it, reset ID to -1,
' save, refresh the list and load the copy.
Imports FineUI
Imports Kimmo
Imports System.Web.UI
Partial Public Class frmProgressReport
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Loads one executive summary by ID into the ES tab. ESClear runs first, so every box starts
    ''' from its default before the record's values overwrite it.
    ''' </summary>
    Private Sub ESRead(strID As String)
        Dim r As New clsExecutiveSummary
        ESClear()
        r.Read(strID)
        With r
            txtESID.Text = .ID.ToString
            ' IIf evaluates both branches, so .ReportingDate is read even when it is not a date. A
            ' non-date value leaves the picker with no selection.
            dpESReportingDate.SelectedDate = IIf(IsDate(.ReportingDate), .ReportingDate, Nothing)
            txtESProblemStatement.Text = .ProblemStatement.ToString
            txtESProjectDescription.Text = .Description.ToString
            txtESBudgetDeviations.Text = .BudgetDeviations.ToString
            txtESTimelineDeviations.Text = .TimelineDeviations.ToString
            txtESMajorChallenges.Text = .MajorChallenges.ToString
            txtESMajorRisks.Text = .MajorRisks.ToString
            txtESRecommendations.Text = .Recommendations.ToString
            txtESOther.Text = .Other.ToString
        End With
    End Sub
    Private Sub ESClear()
        ' -1 is the same ID that btJobsNew_Click and the clone methods use for a record that has
        ' not been saved yet.
        txtESID.Text = -1
        dpESReportingDate.Text = Today.Date
        txtESProblemStatement.Text = ""
        txtESProjectDescription.Text = ""
        txtESBudgetDeviations.Text = ""
        txtESTimelineDeviations.Text = ""
        txtESMajorChallenges.Text = ""
        txtESMajorRisks.Text = ""
        txtESRecommendations.Text = ""
        txtESOther.Text = ""
    End Sub
    ''' <summary>
    ''' Rebinds the stage and category combos from fresh description lists, built with ";" as the
    ''' separator, before resetting their selection. PIRead relies on this so its SelectedValue
    ''' lands in a populated list. Money boxes reset to "0.00" and percentage boxes to "0", so they
    ''' never start blank.
    ''' </summary>
    Private Sub PIClear()
        cboStageName.DataSource = clsProjectStage.DescriptionList(False, False, ";")
        cboStageName.DataBind()
        cboCategoryName.DataSource = clsProjectCategory.DescriptionList(False, False, ";")
        cboCategoryName.DataBind()
        txtPIID.Text = ""
        txtBReference.Text = ""
        txtBWbs.Text = ""
        cboCategoryName.SelectedValue = ""
        txtBProjectName.Text = ""
        txtBDescription.Text = ""
        txtBImpact.Text = ""
        cboStageName.SelectedValue = ""
        txtBLongitude.Text = ""
        txtBLatitude.Text = ""
        dpkPlannedStart.SelectedDate = Nothing
        dpkPlannedEnd.SelectedDate = Nothing
        txtBPercentageProgress.Text = "0"
        txtProgressStatus.Text = ""
        txtFundingSources.Text = ""
        txtBBudget.Text = "0.00"
        txtBExpenditure.Text = "0.00"
        txtBPercentageExpenditure.Text = "0"
        txtBFundingShortFall.Text = "0.00"
        txtBProjectedExpenditure.Text = "0.00"
        txtBPlannedProgress.Text = "0"
        txtBReasonsForVariance.Text = ""
        txtBImplicationsOfDelays.Text = ""
        txtBExpectedProgress.Text = ""
    End Sub
    ''' <summary>
    ''' Handles a command on the project tree. The node ID is a path split by clsDL.FM: field 2 is
    ''' the portfolio name, field 3 the workstream and field 4 the project. For example, fields A, B
    ''' and C give a project node the title "Progress Report: A\B\C".
    ''' </summary>
    Public Sub treeProjects_NodeCommand(sender As Object, e As TreeCommandEventArgs) Handles treeProjects.NodeCommand

        Dim commandName As String = e.CommandName ' get the event(command)
        Dim strID As String = e.NodeID
        Dim strPortfolio = ""
        Dim strProject = ""
        Dim strWorkstream = ""
        Dim strNodeID As String = e.CommandArgument
        ' nodeCommand.Read supplies the names and IDs. The three ID parameters set here are not
        ' overwritten by any case below, and PISave reads them back.
        Dim nodeCommand As New clsProjects.NodeCommand(e.Node)
        nodeCommand.Read()
        SQLCompact.SetParameter("Portfolio", nodeCommand.PortfolioName)
        SQLCompact.SetParameter("Workstream", nodeCommand.WorkstreamName)
        SQLCompact.SetParameter("Project", nodeCommand.ProjectName)
        SQLCompact.SetParameter("ProjectID", nodeCommand.ProjectID)
        SQLCompact.SetParameter("PortfolioID", nodeCommand.PortfolioID)
        SQLCompact.SetParameter("WorkstreamID", nodeCommand.WorkstreamID)

        ' Parameters set from nodeCommand above are defaults. Each case below overwrites only the
        ' levels its node carries. Workstream and Project keep those defaults when a portfolio is
        ' picked.
        Select Case commandName.ToLower
            ' Portfolio level: only the Portfolio name changes. The ES form is cleared rather than
            ' refreshed, and the first tab is shown.
            Case Is = "portfolio"
                strPortfolio = clsDL.MvField(strID, 2, clsDL.FM)
                SQLCompact.SetParameter("Portfolio", strPortfolio)
                mainRegion.Title = "Progress Report: " & strPortfolio
                mainTabStrip.ActiveTabIndex = 0
                ESClear()

            ' Workstream level: adds field 3 and refreshes the executive summary, but none of the
            ' project-level grids.
            Case Is = "workstream"
                strPortfolio = clsDL.MvField(strID, 2, clsDL.FM) ' then get the portfolio
                strWorkstream = clsDL.MvField(strID, 3, clsDL.FM)
                SQLCompact.SetParameter("Portfolio", strPortfolio)
                SQLCompact.SetParameter("Workstream", strWorkstream)
                mainRegion.Title = "Progress Report: " & strPortfolio & "\" & strWorkstream
                mainTabStrip.ActiveTabIndex = 0
                ESRefresh()
            ' Project level: sets all three names first, then runs the ES, PI and child-record
            ' refreshes. Tab 1 is shown so the project details are visible.
            Case Is = "project"
                strPortfolio = clsDL.MvField(strID, 2, clsDL.FM) ' then get the portfolio
                strWorkstream = clsDL.MvField(strID, 3, clsDL.FM)
                strProject = clsDL.MvField(strID, 4, clsDL.FM)
                SQLCompact.SetParameter("Portfolio", strPortfolio)
                SQLCompact.SetParameter("Workstream", strWorkstream)
                SQLCompact.SetParameter("Project", strProject)
                mainRegion.Title = "Progress Report: " & strPortfolio & "\" & strWorkstream & "\" & strProject
                mainTabStrip.ActiveTabIndex = 1 'view project details
                ESRefresh()
                PIRefresh()

                JobsRefresh()
                ChallengesRefresh()
                ScopeRefresh()
                RisksRefresh()
                MeetingsRefresh()
                SiteVisitRefresh()
                RecommendationRefresh()
                PhotoRefresh()
                ObjectiveRefresh()
            ' Any other command keeps only the defaults set from nodeCommand.
            Case Else
        End Select

    End Sub
    ''' <summary>
    ''' Loads a project history row into the project tab, using ReadHistory rather than Read.
    ''' PIClear runs first, so the combos are rebound before their SelectedValue is set.
    ''' </summary>
    Public Sub PIRead(strProject As String)
        PIClear()
        Dim r As New clsProjects
        r.ReadHistory(strProject)
        With r
            txtPIID.Text = .ID.ToString
            txtBReference.Text = .Reference.ToString
            dpPIReportDate.SelectedDate = IIf(IsDate(.ReportingDate), .ReportingDate, Nothing)
            txtBProjectName.Text = .ProjectName.ToString
            txtBWbs.Text = .Wbs.ToString

            dpkPlannedStart.SelectedDate = IIf(IsDate(.PlannedStart), .PlannedStart, Nothing)
            dpkPlannedEnd.SelectedDate = IIf(IsDate(.PlannedEnd), .PlannedEnd, Nothing)


            ' Amounts and both progress percentages all pass through clsDL.MakeMoney with False,
            ' so the percentage boxes get the same formatting as money.
            txtBBudget.Text = clsDL.MakeMoney(.Budget.ToString, False)
            txtBExpenditure.Text = clsDL.MakeMoney(.Expenditure.ToString, False)
            txtBProjectedExpenditure.Text = clsDL.MakeMoney(.ProjectedExpenditure.ToString, False)
            txtBPercentageProgress.Text = clsDL.MakeMoney(.PercentageProgress.ToString, False)
            txtBPlannedProgress.Text = clsDL.MakeMoney(.PlannedProgress.ToString, False)
            cboStageName.SelectedValue = .StageName.ToString

            cboCategoryName.SelectedValue = .CategoryName
            txtBPercentageExpenditure.Text = clsDL.MakeMoney(.PercentageExpenditure.ToString, False)
            txtBDescription.Text = .Description
            txtBImpact.Text = .Impact


            txtBLongitude.Text = .Longitude
            txtBLatitude.Text = .Latitude


            txtProgressStatus.Text = .ProgressStatus
            txtFundingSources.Text = .Sponsor
            txtBFundingShortFall.Text = clsDL.MakeMoney(.ShortFall, False)
            txtBReasonsForVariance.Text = .ReasonsForVariance
            txtBImplicationsOfDelays.Text = .ImplicationsOfDelays
        End With

    End Sub
    ''' <summary>
    ''' Builds a project history record from the tab's fields. The portfolio and workstream names
    ''' and IDs come from the SQLCompact parameters that treeProjects_NodeCommand last set, and are
    ''' copied into the page's shared name and ID fields first.
    ''' </summary>
    Private Sub PISave()
        strPortfolioName = SQLCompact.GetParameter("Portfolio")

        strWorkstreamName = SQLCompact.GetParameter("Workstream")

        strProjectName = SQLCompact.GetParameter("Project")

        strProjectID = SQLCompact.GetParameter("ProjectID")
        strPortfolioID = SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = SQLCompact.GetParameter("WorkstreamID")

        Dim h As New clsProjects
        Dim strResult As String
        With h
            ' Val turns an empty or non-numeric parameter into 0, for example when no node has set
            ' that ID yet.
            .PortfolioID = Val(strPortfolioID)
            .PortfolioName = strPortfolioName
            .WorkstreamID = Val(strWorkstreamID)
            .WorkstreamName = strWorkstreamName
            ' An empty ID box gives 0 here.
            .ID = Val(txtPIID.Text)
            .Reference = txtBReference.Text
            .ReportingDate = IIf(IsDate(dpPIReportDate.SelectedDate), dpPIReportDate.SelectedDate, Nothing)
            .ProjectName = txtBProjectName.Text
            .Wbs = txtBWbs.Text
            .PlannedStart = IIf(IsDate(dpkPlannedStart.SelectedDate), dpkPlannedStart.SelectedDate, Nothing)
            .PlannedEnd = IIf(IsDate(dpkPlannedEnd.SelectedDate), dpkPlannedEnd.SelectedDate, Nothing)
            .Budget = clsDL.ProperAmount(txtBBudget.Text, False)
            .Expenditure = clsDL.ProperAmount(txtBExpenditure.Text, False)
            .ProjectedExpenditure = clsDL.ProperAmount(txtBProjectedExpenditure.Text, False)
            .PercentageProgress = clsDL.ProperAmount(txtBPercentageProgress.Text, False)
            .PlannedProgress = clsDL.ProperAmount(txtBPlannedProgress.Text, False)
            .StageName = cboStageName.SelectedValue
            ' Stage and category IDs are looked up from the selected description text. Val gives 0
            ' if the lookup returns an empty or non-numeric string.
            .StageID = Val(clsProjectStage.IDByDescription(cboStageName.SelectedValue))
            .CategoryName = cboCategoryName.SelectedValue
            .CategoryID = Val(clsProjectCategory.IDByDescription(cboCategoryName.SelectedValue))
            ' The percentage is recomputed from the budget and expenditure just set, so whatever
            ' is in txtBPercentageExpenditure is not saved.
            .PercentageExpenditure = clsDL.ExpenditurePercentage(.Budget, .Expenditure, True)
            .Description = txtBDescription.Text
            .Impact = txtBImpact.Text
            .Longitude = txtBLongitude.Text
            .Latitude = txtBLatitude.Text
            .ProgressStatus = txtProgressStatus.Text
            .Sponsor = txtFundingSources.Text
            .ShortFall = clsDL.ProperAmount(txtBFundingShortFall.Text, False)
            .ReasonsForVariance = txtBReasonsForVariance.Text
            .ImplicationsOfDelays = txtBImplicationsOfDelays.Text
            .FieldsToUpdate = "PortfolioID,PortfolioName,WorkstreamID,WorkstreamName,ProjectID,ID,Reference,ReportingDate,ProjectName,Wbs,PlannedStart,PlannedEnd,Budget,Expenditure,ProjectedExpenditure,PercentageProgress,PlannedProgress,StageName,StageID,CategoryName,CategoryID,PercentageExpenditure,Description,Impact,Longitude,Latitude,ProgressStatus,Sponsor,ShortFall,ReasonsForVariance,ImplicationsOfDelays"
            strResult = .SaveHistory()
            ' The ID string that SaveHistory returns becomes the "id" setting. The clone methods
            ' read that same setting when they are called without an argument.
            clsDL.SaveSetting("id", strResult)

        End With
    End Sub
    ''' <summary>
    ''' With no argument, the source is whatever the "id" setting last held. Passing an ID stores it
    ''' there first, so both paths read the source back through ReadSetting.
    ''' </summary>
    Private Sub JobsClone(Optional StrID As String = "")
        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then
            clsDL.SaveSetting("id", StrID)
        End If
        StrID = clsDL.ReadSetting("id")
        Dim JobsData As New clsJobs
        JobsData.Read(StrID)
        ' Setting ID to -1 before Save is what produces a new row. JobsData.ID holds the new value
        ' afterwards, and the next lines use it.
        JobsData.ID = -1
        JobsData.Save()
        clsDL.SetParameter("id", JobsData.ID)
        ' The list refresh runs before the form load so the copy is already listed when its form
        ' appears.
        JobsRefresh()
        ' The form is loaded from the new copy's ID, the same value as the "id" parameter set two
        ' lines up.
        JobsRead(JobsData.ID.ToString)


    End Sub
    ''' <summary>
    ''' Same sequence as JobsClone, applied to risk records. RiskRead loads the copy.
    ''' </summary>
    Private Sub RisksClone(Optional StrID As String = "")
        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then
            clsDL.SaveSetting("id", StrID)
        End If
        StrID = clsDL.ReadSetting("id")
        Dim RiskData As New clsRisks
        RiskData.Read(StrID)
        RiskData.ID = -1
        RiskData.Save()
        clsDL.SetParameter("id", RiskData.ID)
        RisksRefresh()
        RiskRead(RiskData.ID.ToString)
    End Sub
    ''' <summary>
    ''' Same sequence as JobsClone, applied to objectives.
    ''' </summary>
    Private Sub ObjectiveClone(Optional StrID As String = "")
        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then
            clsDL.SaveSetting("id", StrID)
        End If
        StrID = clsDL.ReadSetting("id")
        Dim ObjectivesData As New clsObjectives
        ObjectivesData.Read(StrID)
        ObjectivesData.ID = -1
        ObjectivesData.Save()
        clsDL.SetParameter("id", ObjectivesData.ID)
        ObjectiveRefresh()
        ObjectiveRead(ObjectivesData.ID.ToString)

    End Sub
    ''' <summary>
    ''' Same sequence as JobsClone, applied to meeting records.
    ''' </summary>
    Private Sub MeetingClone(Optional StrID As String = "")
        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then
            clsDL.SaveSetting("id", StrID)
        End If
        StrID = clsDL.ReadSetting("id")
        Dim MeetingsData As New clsMeetingsHeld
        MeetingsData.Read(StrID)
        MeetingsData.ID = -1
        MeetingsData.Save()
        clsDL.SetParameter("id", MeetingsData.ID)
        MeetingsRefresh()
        MeetingRead(MeetingsData.ID.ToString)
    End Sub
    ''' <summary>
    ''' Same sequence as JobsClone, applied to site visits.
    ''' </summary>
    Private Sub SiteVisitClone(Optional StrID As String = "")
        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then
            clsDL.SaveSetting("id", StrID)
        End If
        StrID = clsDL.ReadSetting("id")
        Dim VisitsData As New clsSiteVisits
        VisitsData.Read(StrID)
        VisitsData.ID = -1
        VisitsData.Save()
        clsDL.SetParameter("id", VisitsData.ID)
        SiteVisitRefresh()
        SiteVisitRead(VisitsData.ID.ToString)
    End Sub
    ''' <summary>
    ''' Same sequence as JobsClone, applied to scope changes.
    ''' </summary>
    Private Sub ScopeClone(Optional StrID As String = "")
        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then
            clsDL.SaveSetting("id", StrID)
        End If
        StrID = clsDL.ReadSetting("id")
        Dim ScopesData As New clsScopeChanges
        ScopesData.Read(StrID)
        ScopesData.ID = -1
        ScopesData.Save()
        clsDL.SetParameter("id", ScopesData.ID)
        ScopeRefresh()
        ScopeRead(ScopesData.ID.ToString)
    End Sub
    ''' <summary>
    ''' Same sequence as JobsClone, applied to photographs.
    ''' </summary>
    Private Sub PhotoClone(Optional StrID As String = "")
        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then
            clsDL.SaveSetting("id", StrID)
        End If
        StrID = clsDL.ReadSetting("id")
        Dim PhotoData As New clsPhotographs
        PhotoData.Read(StrID)
        PhotoData.ID = -1
        PhotoData.Save()
        clsDL.SetParameter("id", PhotoData.ID)
        PhotoRefresh()
        PhotoRead(PhotoData.ID.ToString)
    End Sub
    ''' <summary>
    ''' Same sequence as JobsClone, applied to challenges.
    ''' </summary>
    Private Sub ChallengesClone(Optional StrID As String = "")
        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then
            clsDL.SaveSetting("id", StrID)
        End If
        StrID = clsDL.ReadSetting("id")
        Dim ChallengesData As New clsChallenges
        ChallengesData.Read(StrID)
        ChallengesData.ID = -1
        ChallengesData.Save()
        clsDL.SetParameter("id", ChallengesData.ID)
        ChallengesRefresh()
        ChallengesRead(ChallengesData.ID.ToString)
    End Sub
    ''' <summary>
    ''' Starts a history entry from the base project record. It reads by the given ID with Read, not
    ''' ReadHistory, keeps that ID on the record, dates it today and saves it as history. The string
    ''' SaveHistory returns replaces StrID, so the refresh and the form load both use the new
    ''' history row's ID.
    ''' </summary>
    Private Sub PINew(StrID As String)
        clsDL.SaveSetting("action", "clone")
        ' The source ID is always saved here, because StrID is required rather than optional.
        clsDL.SaveSetting("id", StrID)
        Dim r As New clsProjects
        r.Read(StrID)
        r.ID = Val(StrID)
        r.ReportingDate = Today.Date
        StrID = r.SaveHistory
        clsDL.SetParameter("id", StrID)
        PIRefresh()
        PIRead(StrID)
    End Sub
    ''' <summary>
    ''' Copies an existing history row rather than the base project. The ID that ReadHistory loads
    ''' is not reset, and only the reporting date changes, to today. The ID that SaveHistory returns
    ''' is the one refreshed and loaded.
    ''' </summary>
    Private Sub PIClone(StrID As String)
        clsDL.SaveSetting("action", "clone")
        clsDL.SaveSetting("id", StrID)
        Dim r As New clsProjects
        r.ReadHistory(StrID)
        r.ReportingDate = Today.Date
        StrID = r.SaveHistory
        clsDL.SetParameter("id", StrID)
        PIRefresh()
        PIRead(StrID)
    End Sub
    ''' <summary>
    ''' Same sequence as JobsClone, applied to the executive summary. ESRead then loads the copy,
    ''' clearing the ES form first.
    ''' </summary>
    Private Sub ESClone(Optional StrID As String = "")
        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then
            clsDL.SaveSetting("id", StrID)
        End If
        StrID = clsDL.ReadSetting("id")
        Dim SummaryData As New clsExecutiveSummary
        SummaryData.Read(StrID)
        SummaryData.ID = -1
        SummaryData.Save()
        clsDL.SetParameter("id", SummaryData.ID)
        ESRefresh()
        ESRead(SummaryData.ID.ToString)
    End Sub
    ''' <summary>
    ''' Same sequence as JobsClone, applied to recommendations.
    ''' </summary>
    Private Sub RecommendationClone(Optional StrID As String = "")
        clsDL.SaveSetting("action", "clone")
        If Len(StrID) > 0 Then
            clsDL.SaveSetting("id", StrID)
        End If
        StrID = clsDL.ReadSetting("id")
        Dim recommendationsData As New clsRecommendations
        recommendationsData.Read(StrID)
        recommendationsData.ID = -1
        recommendationsData.Save()
        clsDL.SetParameter("id", recommendationsData.ID)
        RecommendationRefresh()
        RecommendationRead(recommendationsData.ID.ToString)
    End Sub
    ''' <summary>
    ''' Rebinds the stage combo on every clear, with True passed to BindToList. All counts reset to
    ''' "0", so a new entry starts at zero. The ID box is left empty, and btJobsNew_Click then sets
    ''' it to -1.
    ''' </summary>
    Private Sub JobsClear()
        txtJobsID.Text = ""
        dkpJobsReportingDate.Text = Today.Date
        clsFineUI.ComboBox.BindToList(cboJobsStageName, clsProjectStage.DescriptionList(False, False, ";"), True)
        txtJobsSkilled.Text = "0"
        txtJobsSemiSkilled.Text = "0"
        txtJobsUnskilled.Text = "0"
        txtJobsBlack.Text = "0"
        txtJobsWhite.Text = "0"
        txtJobsColoured.Text = "0"
        txtJobsIndian.Text = "0"
        txtJobsOther.Text = "0"
        txtJobsMale.Text = "0"
        txtJobsFemale.Text = "0"
        txtJobsYouth.Text = "0"
        txtJobsPWD.Text = "0"
        txtJobs.Text = "0"
    End Sub
    ''' <summary>
    ''' New jobs entry: the cleared form gets ID -1, the same value the clone methods set before
    ''' saving a record that does not yet exist.
    ''' </summary>
    Private Sub btJobsNew_Click(sender As Object, e As EventArgs) Handles btJobsNew.Click
        JobsClear()
        txtJobsID.Text = "-1"

    End Sub
    ''' <summary>
    ''' Records the ID and an "edit" action as parameters before anything else, even when the ID is
    ''' empty.
    ''' </summary>
    Private Sub JobsRead(strID As String)
        clsDL.SetParameter("id", strID)
        clsDL.SetParameter("action", "edit")

        JobsClear()

        ' An empty ID leaves the freshly cleared form, with an empty ID box rather than -1.
        If Len(strID) = 0 Then Exit Sub

        Dim r As New clsJobs
        r.Read(strID)
        With r
            txtJobsID.Text = .ID.ToString
            dkpJobsReportingDate.SelectedDate = IIf(IsDate(.ReportingDate), .ReportingDate, Nothing)
            ' The stage is matched against the list that JobsClear just bound.
            cboJobsStageName.SelectedValue = .StageName.ToString
            txtJobsSemiSkilled.Text = .SemiSkilled.ToString
            txtJobsUnskilled.Text = .Unskilled.ToString
            txtJobsSkilled.Text = .Skilled.ToString
            txtJobsBlack.Text = .Black.ToString
            txtJobsWhite.Text = .White.ToString
            txtJobsColoured.Text = .Coloured.ToString
            txtJobsIndian.Text = .Indian.ToString
            txtJobsOther.Text = .Other.ToString
            txtJobsMale.Text = .Male.ToString
            txtJobsFemale.Text = .Female.ToString
            txtJobsYouth.Text = .Youth.ToString
            txtJobsPWD.Text = .PWD.ToString
            txtJobs.Text = .Jobs.ToString
        End With

    End Sub


End Class
