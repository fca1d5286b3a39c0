Partial Public Class frmProgressReport
    Inherits System.Web.UI.Page

    '''<summary>
    '''txtJobs control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtJobs As Global.FineUI.TextBox

    '''<summary>
    '''tbChallenges control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbChallenges As Global.FineUI.Tab

    '''<summary>
    '''regChallenges control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents regChallenges As Global.FineUI.Region

    '''<summary>
    '''treeChallenges control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents treeChallenges As Global.FineUI.Tree

    '''<summary>
    '''regChallengesCapture control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents regChallengesCapture As Global.FineUI.Region

    '''<summary>
    '''tblChallenges control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tblChallenges As Global.FineUI.Toolbar

    '''<summary>
    '''frmChallenges control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmChallenges As Global.FineUI.Form

    '''<summary>
    '''txtChallengeID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtChallengeID As Global.FineUI.TextBox

    '''<summary>
    '''dpkChallengeReportingDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dpkChallengeReportingDate As Global.FineUI.DatePicker

    '''<summary>
    '''txtChallengeTitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtChallengeTitle As Global.FineUI.TextBox

    '''<summary>
    '''txtChallengeDescription control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtChallengeDescription As Global.FineUI.TextArea

    '''<summary>
    '''cboChallengeCategory control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboChallengeCategory As Global.FineUI.DropDownList

    '''<summary>
    '''cboChallengeImpactName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboChallengeImpactName As Global.FineUI.DropDownList

    '''<summary>
    '''dpkChallengeDateRaised control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dpkChallengeDateRaised As Global.FineUI.DatePicker

    '''<summary>
    '''dpkChallengeDateDue control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dpkChallengeDateDue As Global.FineUI.DatePicker

    '''<summary>
    '''cboChallengeRaisedByName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboChallengeRaisedByName As Global.FineUI.DropDownList

    '''<summary>
    '''cboChallengeAssignedToName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboChallengeAssignedToName As Global.FineUI.DropDownList

    '''<summary>
    '''txtChallengeRecommendations control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtChallengeRecommendations As Global.FineUI.TextArea

    '''<summary>
    '''cboChallengePriorityName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboChallengePriorityName As Global.FineUI.DropDownList

    '''<summary>
    '''cboChallengeStatusName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboChallengeStatusName As Global.FineUI.DropDownList

    '''<summary>
    '''txtChallengePotentialImpact control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtChallengePotentialImpact As Global.FineUI.TextArea

    '''<summary>
    '''txtChallengeCostImplications control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtChallengeCostImplications As Global.FineUI.TextBox

    '''<summary>
    '''txtChallengeTimeImplications control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtChallengeTimeImplications As Global.FineUI.TextBox

    '''<summary>
    '''txtChallengeTrend control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtChallengeTrend As Global.FineUI.TextBox

    '''<summary>
    '''dpkChallengeDateClosed control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dpkChallengeDateClosed As Global.FineUI.DatePicker

    '''<summary>
    '''chkChallengeKeyChallenge control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkChallengeKeyChallenge As Global.FineUI.CheckBox

    '''<summary>
    '''tbScopeChanges control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbScopeChanges As Global.FineUI.Tab

    '''<summary>
    '''RegionPanel3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RegionPanel3 As Global.FineUI.RegionPanel

    '''<summary>
    '''regScopeChange control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents regScopeChange As Global.FineUI.Region

    '''<summary>
    '''treeScope control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents treeScope As Global.FineUI.Tree

    '''<summary>
    '''regScopeChanges control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents regScopeChanges As Global.FineUI.Region

    '''<summary>
    '''tblScopeChanges control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tblScopeChanges As Global.FineUI.Toolbar

    '''<summary>
    '''frmScope control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmScope As Global.FineUI.Form

    '''<summary>
    '''txtScopeID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtScopeID As Global.FineUI.TextBox

    '''<summary>
    '''dpkScopeReportingDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dpkScopeReportingDate As Global.FineUI.DatePicker

    '''<summary>
    '''txtScopeTitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtScopeTitle As Global.FineUI.TextBox

    '''<summary>
    '''txtScopeDescription control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtScopeDescription As Global.FineUI.TextArea

    '''<summary>
    '''txtReasonsForScope control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtReasonsForScope As Global.FineUI.TextArea

    '''<summary>
    '''cboScopeRequestedByName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboScopeRequestedByName As Global.FineUI.DropDownList

    '''<summary>
    '''dpkScopeDateRequested control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dpkScopeDateRequested As Global.FineUI.DatePicker

    '''<summary>
    '''txtScopeCostImplications control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtScopeCostImplications As Global.FineUI.TextBox

    '''<summary>
    '''txtScopeTimeImplications control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtScopeTimeImplications As Global.FineUI.TextBox

    '''<summary>
    '''txtScopeImplications control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtScopeImplications As Global.FineUI.TextBox

    '''<summary>
    '''cboScopeApprovalName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboScopeApprovalName As Global.FineUI.DropDownList

    '''<summary>
    '''dpkScopeApprovalDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dpkScopeApprovalDate As Global.FineUI.DatePicker

    '''<summary>
    '''chkScopeImplemented control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkScopeImplemented As Global.FineUI.CheckBox

    '''<summary>
    '''tbRisks control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbRisks As Global.FineUI.Tab

    '''<summary>
    '''RegionPanel2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RegionPanel2 As Global.FineUI.RegionPanel

    '''<summary>
    '''regRisks control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents regRisks As Global.FineUI.Region

    '''<summary>
    '''treeRisks control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents treeRisks As Global.FineUI.Tree

    '''<summary>
    '''regRisksCapture control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents regRisksCapture As Global.FineUI.Region

    '''<summary>
    '''tblRisks control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tblRisks As Global.FineUI.Toolbar

    '''<summary>
    '''frmRisks control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmRisks As Global.FineUI.Form

    '''<summary>
    '''txtRiskID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRiskID As Global.FineUI.TextBox

    '''<summary>
    '''dkpRiskReportingDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dkpRiskReportingDate As Global.FineUI.DatePicker

    '''<summary>
    '''txtRiskTitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRiskTitle As Global.FineUI.TextBox

    '''<summary>
    '''txtRiskDescription control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRiskDescription As Global.FineUI.TextArea

    '''<summary>
    '''cboRiskCategory control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboRiskCategory As Global.FineUI.DropDownList

    '''<summary>
    '''cboRiskStatusName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboRiskStatusName As Global.FineUI.DropDownList

    '''<summary>
    '''cboRiskPropability control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboRiskPropability As Global.FineUI.DropDownList

    '''<summary>
    '''cboRiskImpactName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboRiskImpactName As Global.FineUI.DropDownList

    '''<summary>
    '''dpkRiskDateRaised control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dpkRiskDateRaised As Global.FineUI.DatePicker

    '''<summary>
    '''dpkRiskDateDue control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dpkRiskDateDue As Global.FineUI.DatePicker

    '''<summary>
    '''cboRiskRaisedByName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboRiskRaisedByName As Global.FineUI.DropDownList

    '''<summary>
    '''cboRiskAssignedToName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboRiskAssignedToName As Global.FineUI.DropDownList

    '''<summary>
    '''txtRiskMitigation control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRiskMitigation As Global.FineUI.TextArea

    '''<summary>
    '''txtRiskCostImplications control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRiskCostImplications As Global.FineUI.TextBox

    '''<summary>
    '''txtRiskTimeImplications control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRiskTimeImplications As Global.FineUI.TextBox

    '''<summary>
    '''txtRiskTrend control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRiskTrend As Global.FineUI.TextBox

    '''<summary>
    '''dpkRiskDateClosed control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dpkRiskDateClosed As Global.FineUI.DatePicker

    '''<summary>
    '''chkRiskKeyRisk control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkRiskKeyRisk As Global.FineUI.CheckBox

    '''<summary>
    '''tbMeetingsHeld control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbMeetingsHeld As Global.FineUI.Tab

    '''<summary>
    '''rgnMeetingsHeld control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rgnMeetingsHeld As Global.FineUI.RegionPanel

    '''<summary>
    '''Region10 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Region10 As Global.FineUI.Region

    '''<summary>
    '''treeMeetings control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents treeMeetings As Global.FineUI.Tree

    '''<summary>
    '''Region11 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Region11 As Global.FineUI.Region

    '''<summary>
    '''tblMeetings control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tblMeetings As Global.FineUI.Toolbar

    '''<summary>
    '''frmMeetings control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmMeetings As Global.FineUI.Form

    '''<summary>
    '''txtMeetingID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtMeetingID As Global.FineUI.TextBox

    '''<summary>
    '''dpkMeetingReportingDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dpkMeetingReportingDate As Global.FineUI.DatePicker

    '''<summary>
    '''txtMeetingName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtMeetingName As Global.FineUI.TextBox

    '''<summary>
    '''dpkMeetingDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dpkMeetingDate As Global.FineUI.DatePicker

    '''<summary>
    '''txtMeetingLocation control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtMeetingLocation As Global.FineUI.TextBox

    '''<summary>
    '''chkMeetingHeld control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkMeetingHeld As Global.FineUI.CheckBox

    '''<summary>
    '''dpkMeetingPostponedTo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dpkMeetingPostponedTo As Global.FineUI.DatePicker

    '''<summary>
    '''tbSiteVisits control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbSiteVisits As Global.FineUI.Tab

    '''<summary>
    '''rgnSiteVisits control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rgnSiteVisits As Global.FineUI.RegionPanel

    '''<summary>
    '''Region8 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Region8 As Global.FineUI.Region

    '''<summary>
    '''treeSiteVisits control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents treeSiteVisits As Global.FineUI.Tree

    '''<summary>
    '''Region9 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Region9 As Global.FineUI.Region

    '''<summary>
    '''tblSiteVisits control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tblSiteVisits As Global.FineUI.Toolbar

    '''<summary>
    '''frmSiteVisits control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmSiteVisits As Global.FineUI.Form

    '''<summary>
    '''txtSiteVisitID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSiteVisitID As Global.FineUI.TextBox

    '''<summary>
    '''dpkSiteVisitReportingDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dpkSiteVisitReportingDate As Global.FineUI.DatePicker

    '''<summary>
    '''dpkSiteVisitDateVisited control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dpkSiteVisitDateVisited As Global.FineUI.DatePicker

    '''<summary>
    '''txtSiteVisitUndertakenBy control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSiteVisitUndertakenBy As Global.FineUI.TextBox

    '''<summary>
    '''txtSiteVisitTitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSiteVisitTitle As Global.FineUI.TextBox

    '''<summary>
    '''txtSiteVisitFindings control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSiteVisitFindings As Global.FineUI.TextArea

    '''<summary>
    '''tbRecommendations control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbRecommendations As Global.FineUI.Tab


End Class
