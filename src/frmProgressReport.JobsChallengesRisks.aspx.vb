' Code-behind for the jobs, challenges, risks and scope sections of the progress report page. Save
' routines read the portfolio, workstream and project context from SQLCompact parameters, copy the
' form controls into a clsJobs, clsChallenges or clsRisks object, call Save and store the
' resulting ID under the "id" setting. The save-button handlers then refresh the list and re-read
' that ID, so the form shows the stored record again. Read routines record "id" and "action" =
' "edit" before filling the controls, and these settings later decide whether a save is treated as
' an edit. Clear routines reset the controls and rebind the lookup combo boxes.
Imports FineUI
Imports Kimmo
Partial Class frmProgressReport
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds a jobs record from the page context and the jobs text boxes, then saves it. The
    ''' action is read with clsDL.GetParameter, whereas the challenge and risk saves use
    ''' clsDL.ReadSetting.
    ''' </summary>
    Private Sub JobsSave()
        strPortfolioName = SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = SQLCompact.GetParameter("Workstream")
        strProjectName = SQLCompact.GetParameter("Project")
        strProjectID = SQLCompact.GetParameter("ProjectID")
        strPortfolioID = SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = SQLCompact.GetParameter("WorkstreamID")
        strAction = LCase(clsDL.GetParameter("action"))

        Dim objJobs As New clsJobs
        With objJobs
            ' IsNew is only set here, to False, when the action is "edit"; any other action leaves
            ' the value that clsJobs starts with.
            If strAction = "edit" Then .IsNew = False
            ' Val turns blank or non-numeric text into 0 and stops at the first character that is
            ' not part of a number, so "12a" gives 12 and "" gives 0. The same applies to every
            ' count field below.
            .ID = Val(txtJobsID.Text)
            .PortfolioID = Val(strPortfolioID)
            .PortfolioName = strPortfolioName
            .WorkstreamID = Val(strWorkstreamID)
            .WorkstreamName = strWorkstreamName
            .ProjectID = Val(strProjectID)
            .ProjectName = strProjectName
            ' A missing or invalid date is stored as Nothing rather than raising an error.
            .ReportingDate = IIf(IsDate(dkpJobsReportingDate.SelectedDate), dkpJobsReportingDate.SelectedDate, Nothing)
            .StageName = cboJobsStageName.SelectedText
            ' The stage ID is looked up from the displayed stage description, so the ID and the
            ' name stay consistent. An unmatched description gives whatever Val makes of the
            ' lookup result.
            .StageID = Val(clsProjectStage.IDByDescription(cboJobsStageName.SelectedText))
            .SemiSkilled = Val(txtJobsSemiSkilled.Text)
            .Unskilled = Val(txtJobsUnskilled.Text)
            .Black = Val(txtJobsBlack.Text)
            .White = Val(txtJobsWhite.Text)
            .Skilled = Val(txtJobsSkilled.Text)
            .Coloured = Val(txtJobsColoured.Text)
            .Indian = Val(txtJobsIndian.Text)
            .Other = Val(txtJobsOther.Text)
            .Male = Val(txtJobsMale.Text)
            .Female = Val(txtJobsFemale.Text)
            .Youth = Val(txtJobsYouth.Text)
            .PWD = Val(txtJobsPWD.Text)
            .Jobs = Val(txtJobs.Text)
            .Save()
        End With
        ' The ID is read after Save, so the handler that re-reads the record uses whatever ID the
        ' object holds once it has been saved.
        clsDL.SaveSetting("id", objJobs.ID)
    End Sub

    ''' <summary>
    ''' The order matters here: save first, then refresh the list, then reload the form from the ID
    ''' that JobsSave stored in the "id" setting.
    ''' </summary>
    Private Sub btJobsSave_Click(sender As Object, e As EventArgs) Handles btJobsSave.Click
        JobsSave()
        JobsRefresh()
        JobsRead(clsDL.ReadSetting("id"))
    End Sub

    ''' <summary>
    ''' Empties the risk form and rebinds each combo box to a fresh ";"-separated list, so the
    ''' lookups reflect the current reference data. The reporting date defaults to today and the ID
    ''' is left blank.
    ''' </summary>
    Private Sub RiskClear()
        chkRiskKeyRisk.Checked = False
        dpkRiskDateClosed.Text = ""
        txtRiskTrend.Text = ""
        txtRiskTimeImplications.Text = ""
        txtRiskCostImplications.Text = ""
        clsFineUI.ComboBox.BindToList(cboRiskStatusName, clsRICStatus.DescriptionList(False, False, ";"), True)
        clsFineUI.ComboBox.BindToList(cboRiskPropability, clsRICProbability.DescriptionList(False, False, ";"), True)
        clsFineUI.ComboBox.BindToList(cboRiskAssignedToName, clsPeople.FullNameList(False, False, ";"), True)
        clsFineUI.ComboBox.BindToList(cboRiskRaisedByName, clsPeople.FullNameList(False, False, ";"), True)
        dpkRiskDateDue.Text = ""
        dpkRiskDateRaised.Text = ""
        clsFineUI.ComboBox.BindToList(cboRiskImpactName, clsRICImpact.DescriptionList(False, False, ";"), True)
        clsFineUI.ComboBox.BindToList(cboRiskCategory, clsRICCategory.DescriptionList(False, False, ";"), True)
        txtRiskDescription.Text = ""
        txtRiskTitle.Text = ""
        dkpRiskReportingDate.Text = Date.Today.Date
        txtRiskID.Text = ""
        txtRiskMitigation.Text = ""
    End Sub

    ''' <summary>
    ''' Does the same as RiskClear for the challenge form, plus the potential impact and
    ''' recommendations fields. The "action" setting is not touched here.
    ''' </summary>
    Private Sub ChallengesClear()
        chkChallengeKeyChallenge.Checked = False
        dpkChallengeDateClosed.Text = ""
        txtChallengeTrend.Text = ""
        txtChallengeTimeImplications.Text = ""
        txtChallengeCostImplications.Text = ""
        txtChallengePotentialImpact.Text = ""
        clsFineUI.ComboBox.BindToList(cboChallengeStatusName, clsRICStatus.DescriptionList(False, False, ";"), True)
        clsFineUI.ComboBox.BindToList(cboChallengePriorityName, clsRICPriority.DescriptionList(False, False, ";"), True)
        txtChallengeRecommendations.Text = ""
        clsFineUI.ComboBox.BindToList(cboChallengeAssignedToName, clsPeople.FullNameList(False, False, ";"), True)
        clsFineUI.ComboBox.BindToList(cboChallengeRaisedByName, clsPeople.FullNameList(False, False, ";"), True)
        dpkChallengeDateDue.Text = ""
        dpkChallengeDateRaised.Text = ""
        clsFineUI.ComboBox.BindToList(cboChallengeImpactName, clsRICImpact.DescriptionList(False, False, ";"), True)
        clsFineUI.ComboBox.BindToList(cboChallengeCategory, clsRICCategory.DescriptionList(False, False, ";"), True)
        txtChallengeDescription.Text = ""
        txtChallengeTitle.Text = ""
        dpkChallengeReportingDate.Text = Date.Today.Date
        txtChallengeID.Text = ""
    End Sub

    ''' <summary>
    ''' Loads a challenge into the form. The "id" and "action" = "edit" settings are saved before
    ''' the empty-ID check, so calling this with "" leaves a cleared form while the action is still
    ''' "edit".
    ''' </summary>
    Private Sub ChallengesRead(strID As String)
        clsDL.SaveSetting("id", strID)
        clsDL.SaveSetting("action", "edit")

        ' Clearing first rebinds the combo boxes, so the SelectedValue assignments below pick from
        ' current lists and any field the record lacks keeps its cleared value.
        Call ChallengesClear()
        If Len(strID) = 0 Then Exit Sub

        Dim objChallenges As New clsChallenges
        objChallenges.Read(strID)
        With objChallenges
            txtChallengeID.Text = .ID.ToString
            dpkChallengeReportingDate.SelectedDate = IIf(IsDate(.ReportDate), .ReportDate, Nothing)
            cboChallengeCategory.SelectedValue = .CategoryName.ToString
            txtChallengeTitle.Text = .Title.ToString
            txtChallengeDescription.Text = .Description.ToString
            cboChallengeImpactName.SelectedValue = .ImpactName.ToString
            dpkChallengeDateRaised.SelectedDate = IIf(IsDate(.DateRaised), .DateRaised, Nothing)
            cboChallengeRaisedByName.SelectedValue = .RaisedByName.ToString
            cboChallengeAssignedToName.SelectedValue = .AssignedToName.ToString
            dpkChallengeDateDue.SelectedDate = IIf(IsDate(.DateDue), .DateDue, Nothing)
            txtChallengeRecommendations.Text = .Recommendations.ToString
            cboChallengePriorityName.SelectedValue = .PriorityName.ToString
            cboChallengeStatusName.SelectedValue = .StatusName.ToString
            txtChallengePotentialImpact.Text = .PotentialImpact.ToString
            ' The cost is shown through MakeMoney. ChallengesSave reverses this with ProperAmount,
            ' so the text box round-trips through both helpers.
            txtChallengeCostImplications.Text = clsDL.MakeMoney(.CostImplications.ToString, False)
            txtChallengeTimeImplications.Text = .TimeImplications.ToString
            txtChallengeTrend.Text = .Trend.ToString
            dpkChallengeDateClosed.SelectedDate = IIf(IsDate(.DateClosed), .DateClosed, Nothing)
            ' The flag is stored as "Y"/"N", and any value other than exactly "Y" shows as
            ' unchecked.
            chkChallengeKeyChallenge.Checked = IIf(.KeyChallenge = "Y", True, False)
        End With
    End Sub

    ''' <summary>
    ''' Loads a risk into the form in the same order as ChallengesRead: settings first, then clear,
    ''' then exit on an empty ID.
    ''' </summary>
    Private Sub RiskRead(strID As String)
        clsDL.SaveSetting("id", strID)
        clsDL.SaveSetting("action", "edit")

        Call RiskClear()
        If Len(strID) = 0 Then Exit Sub

        Dim objRisks As New clsRisks
        objRisks.Read(strID)
        With objRisks
            txtRiskID.Text = .ID.ToString
            dkpRiskReportingDate.SelectedDate = IIf(IsDate(.ReportDate), .ReportDate, Nothing)
            cboRiskCategory.SelectedValue = .CategoryName.ToString
            txtRiskTitle.Text = .Title.ToString
            txtRiskDescription.Text = .Description.ToString
            cboRiskImpactName.SelectedValue = .ImpactName.ToString
            dpkRiskDateRaised.SelectedDate = IIf(IsDate(.DateRaised), .DateRaised, Nothing)
            cboRiskRaisedByName.SelectedValue = .RaisedByName.ToString
            cboRiskAssignedToName.SelectedValue = .AssignedToName.ToString
            cboRiskPropability.SelectedValue = .ProbabilityName.ToString
            dpkRiskDateDue.SelectedDate = IIf(IsDate(.DateDue), .DateDue, Nothing)
            txtRiskMitigation.Text = .Mitigation.ToString
            cboRiskStatusName.SelectedValue = .StatusName.ToString
            txtRiskCostImplications.Text = clsDL.MakeMoney(.CostImplications.ToString, False)
            txtRiskTimeImplications.Text = .TimeImplications.ToString
            txtRiskTrend.Text = .Trend.ToString
            dpkRiskDateClosed.SelectedDate = IIf(IsDate(.DateClosed), .DateClosed, Nothing)
            ' Only the exact string "Y" checks the key-risk box.
            chkRiskKeyRisk.Checked = IIf(.KeyRisk = "Y", True, False)
        End With
    End Sub

    ''' <summary>
    ''' Maps the challenge form back onto a clsChallenges record and saves it. Each lookup ID is
    ''' derived from the selected description, and that description is stored alongside it.
    ''' </summary>
    Private Sub ChallengesSave()
        strPortfolioName = SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = SQLCompact.GetParameter("Workstream")
        strProjectName = SQLCompact.GetParameter("Project")
        strProjectID = SQLCompact.GetParameter("ProjectID")
        strPortfolioID = SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = SQLCompact.GetParameter("WorkstreamID")
        ' The action comes from the setting written by ChallengesRead, so a record loaded through
        ' that routine is saved with IsNew = False.
        strAction = LCase(clsDL.ReadSetting("action"))

        Dim objChallenges As New clsChallenges
        With objChallenges
            If strAction = "edit" Then .IsNew = False
            ' Lists the four date properties that are assigned below, as a comma-separated string
            ' for clsChallenges.
            .DateFields = "ReportDate,DateRaised,DateDue,DateClosed"
            ' The New button puts "-1" in this text box, so a new challenge carries ID -1 into
            ' Save.
            .ID = Val(txtChallengeID.Text)
            .ReportDate = IIf(IsDate(dpkChallengeReportingDate.SelectedDate), dpkChallengeReportingDate.SelectedDate, Nothing)
            .PortfolioID = Val(strPortfolioID)
            .PortfolioName = strPortfolioName
            .WorkstreamID = Val(strWorkstreamID)
            .WorkstreamName = strWorkstreamName
            .ProjectID = Val(strProjectID)
            .ProjectName = strProjectName
            .CategoryID = Val(clsRICCategory.IDByDescription(cboChallengeCategory.SelectedValue))
            .CategoryName = cboChallengeCategory.SelectedValue
            ' The title is passed through ProperCase with a "\" argument. RiskSave stores its
            ' title exactly as typed.
            .Title = clsDL.ProperCase(txtChallengeTitle.Text, "\")
            .Description = txtChallengeDescription.Text
            .ImpactID = Val(clsRICImpact.IDByDescription(cboChallengeImpactName.SelectedValue))
            .ImpactName = cboChallengeImpactName.SelectedValue
            ' The RAG value is also derived from the impact description, so the impact ID, name
            ' and RAG all come from the same selection.
            .ImpactRAG = clsRICImpact.RAGByDescription(cboChallengeImpactName.SelectedValue)
            .DateRaised = IIf(IsDate(dpkChallengeDateRaised.SelectedDate), dpkChallengeDateRaised.SelectedDate, Nothing)
            .RaisedByID = Val(clsPeople.IDByFullName(cboChallengeRaisedByName.SelectedValue))
            .RaisedByName = cboChallengeRaisedByName.SelectedValue
            .AssignedToID = Val(clsPeople.IDByFullName(cboChallengeAssignedToName.SelectedValue))
            .AssignedToName = cboChallengeAssignedToName.SelectedValue
            .DateDue = IIf(IsDate(dpkChallengeDateDue.SelectedDate), dpkChallengeDateDue.SelectedDate, Nothing)
            .Recommendations = txtChallengeRecommendations.Text
            .PriorityID = Val(clsRICPriority.IDByDescription(cboChallengePriorityName.SelectedValue))
            .PriorityName = cboChallengePriorityName.SelectedValue
            .StatusID = Val(clsRICStatus.IDByDescription(cboChallengeStatusName.SelectedValue))
            .StatusName = cboChallengeStatusName.SelectedValue
            .PotentialImpact = txtChallengePotentialImpact.Text
            ' ProperAmount converts the money-formatted text back into an amount.
            .CostImplications = clsDL.ProperAmount(txtChallengeCostImplications.Text, False)
            .TimeImplications = txtChallengeTimeImplications.Text
            .Trend = txtChallengeTrend.Text
            .DateClosed = IIf(IsDate(dpkChallengeDateClosed.SelectedDate), dpkChallengeDateClosed.SelectedDate, Nothing)
            ' A closed date survives only when the status is the literal "Closed". For example,
            ' status "Open" with a date picked saves DateClosed as Nothing.
            If cboChallengeStatusName.SelectedValue <> "Closed" Then .DateClosed = Nothing
            .KeyChallenge = IIf(chkChallengeKeyChallenge.Checked, "Y", "N")
            ' Age is always written as 0 on save.
            .Age = 0

            .Save()
        End With
        ' Stored so that btChallengeSave_Click can re-read the record that was just saved.
        clsDL.SaveSetting("id", objChallenges.ID)
    End Sub

    ''' <summary>
    ''' Saves the risk form in the same way as ChallengesSave, with probability and mitigation in
    ''' place of priority, recommendations and potential impact.
    ''' </summary>
    Private Sub RiskSave()
        strPortfolioName = SQLCompact.GetParameter("Portfolio")
        strWorkstreamName = SQLCompact.GetParameter("Workstream")
        strProjectName = SQLCompact.GetParameter("Project")
        strProjectID = SQLCompact.GetParameter("ProjectID")
        strPortfolioID = SQLCompact.GetParameter("PortfolioID")
        strWorkstreamID = SQLCompact.GetParameter("WorkstreamID")
        strAction = LCase(clsDL.ReadSetting("action"))

        Dim objRisks As New clsRisks
        With objRisks
            If strAction = "edit" Then .IsNew = False
            ' Names the four date properties assigned below.
            .DateFields = "ReportDate,DateRaised,DateDue,DateClosed"
            .ID = Val(txtRiskID.Text)
            .ReportDate = IIf(IsDate(dkpRiskReportingDate.SelectedDate), dkpRiskReportingDate.SelectedDate, Nothing)
            .PortfolioID = Val(strPortfolioID)
            .PortfolioName = strPortfolioName
            .WorkstreamID = Val(strWorkstreamID)
            .WorkstreamName = strWorkstreamName
            .ProjectID = Val(strProjectID)
            .ProjectName = strProjectName
            .CategoryID = Val(clsRICCategory.IDByDescription(cboRiskCategory.SelectedValue))
            .CategoryName = cboRiskCategory.SelectedValue
            .Title = txtRiskTitle.Text
            .Description = txtRiskDescription.Text
            .ImpactID = Val(clsRICImpact.IDByDescription(cboRiskImpactName.SelectedValue))
            .ImpactName = cboRiskImpactName.SelectedValue
            .ImpactRAG = clsRICImpact.RAGByDescription(cboRiskImpactName.SelectedValue)
            .DateRaised = IIf(IsDate(dpkRiskDateRaised.SelectedDate), dpkRiskDateRaised.SelectedDate, Nothing)
            .RaisedByID = Val(clsPeople.IDByFullName(cboRiskRaisedByName.SelectedValue))
            .RaisedByName = cboRiskRaisedByName.SelectedValue
            .AssignedToID = Val(clsPeople.IDByFullName(cboRiskAssignedToName.SelectedValue))
            .AssignedToName = cboRiskAssignedToName.SelectedValue
            .DateDue = IIf(IsDate(dpkRiskDateDue.SelectedDate), dpkRiskDateDue.SelectedDate, Nothing)
            .Mitigation = txtRiskMitigation.Text
            ' The probability ID comes from the description in cboRiskPropability, and an
            ' unmatched description gives Val of the lookup result.
            .ProbabilityID = Val(clsRICProbability.IDByDescription(cboRiskPropability.SelectedValue))
            .ProbabilityName = cboRiskPropability.SelectedValue
            .StatusID = Val(clsRICStatus.IDByDescription(cboRiskStatusName.SelectedValue))
            .StatusName = cboRiskStatusName.SelectedValue
            .CostImplications = clsDL.ProperAmount(txtRiskCostImplications.Text, False)
            .TimeImplications = txtRiskTimeImplications.Text
            .Trend = txtRiskTrend.Text
            .DateClosed = IIf(IsDate(dpkRiskDateClosed.SelectedDate), dpkRiskDateClosed.SelectedDate, Nothing)
            ' The same rule as for challenges applies: any status other than "Closed" drops the
            ' closed date.
            If cboRiskStatusName.SelectedValue <> "Closed" Then .DateClosed = Nothing
            .KeyRisk = IIf(chkRiskKeyRisk.Checked, "Y", "N")
            .Age = 0

            .Save()
        End With
        ' Leaves the saved ID in the "id" setting for a subsequent re-read.
        clsDL.SaveSetting("id", objRisks.ID)
    End Sub

    ''' <summary>
    ''' Starts a blank challenge with ID "-1". The "id" and "action" settings are left as they were,
    ''' so a previous "edit" action remains in force for the next save.
    ''' </summary>
    Private Sub btChallengeNew_Click(sender As Object, e As EventArgs) Handles btChallengeNew.Click
        Call ChallengesClear()
        txtChallengeID.Text = "-1"
    End Sub

    ''' <summary>
    ''' Saves, refreshes the challenge list, then reloads the form from the ID stored by
    ''' ChallengesSave. Because ChallengesRead sets the action to "edit", later saves of the same
    ''' record are edits.
    ''' </summary>
    Private Sub btChallengeSave_Click(sender As Object, e As EventArgs) Handles btChallengeSave.Click
        ChallengesSave()
        ChallengesRefresh()
        Call ChallengesRead(clsDL.ReadSetting("id"))
    End Sub

    ''' <summary>
    ''' Resets the scope form, defaulting the reporting date to today and rebinding the requester
    ''' and approval-status lists. No ID or action setting is changed here.
    ''' </summary>
    Private Sub ScopeClear()
        txtScopeID.Text = ""
        dpkScopeReportingDate.Text = Date.Today.Date
        txtScopeTitle.Text = ""
        txtScopeDescription.Text = ""
        txtReasonsForScope.Text = ""
        clsFineUI.ComboBox.BindToList(cboScopeRequestedByName, clsPeople.FullNameList(False, False, ";"), True)
        dpkScopeDateRequested.Text = ""
        txtScopeCostImplications.Text = ""
        txtScopeTimeImplications.Text = ""
        txtScopeImplications.Text = ""
        clsFineUI.ComboBox.BindToList(cboScopeApprovalName, clsApprovalStatus.DescriptionList(False, False, ";"), True)
        dpkScopeApprovalDate.Text = ""
        chkScopeImplemented.Checked = False
    End Sub

End Class
