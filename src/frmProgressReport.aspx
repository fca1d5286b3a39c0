<%@ Page Language="C#" MasterPageFile="~/main.Master" AutoEventWireup="false" CodeBehind="frmProgressReport.aspx.vb" Inherits="ReportShow.frmProgressReport" %>
<asp:Content ID="Content1" ContentPlaceHolderID="head" runat="server">
</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <f:PageManager ID="PageManager1" runat="server" />
    <f:RegionPanel ID="RegionPanel1" runat="server">
        <f:Region ID="Region1" runat="server" Title="Projects" Position="Left" Width="260">
            <f:Toolbar ID="tblProgReport" runat="server"></f:Toolbar>
            <f:Tree ID="treeProjects" runat="server" ShowHeader="false"></f:Tree>
        </f:Region>
        <f:Region ID="mainRegion" runat="server" Title="Progress Report" Position="Center">
            <f:TabStrip ID="mainTabStrip" runat="server">
                <f:Tab ID="tbExecutiveSummary" runat="server" Title="Executive Summary">
                    <f:RegionPanel ID="rgnES" runat="server">
                        <f:Region ID="rgnES1" runat="server" Title="Executive Summary" Position="Left" Width="220">
                            <f:Tree ID="treeES" runat="server" ShowHeader="false"></f:Tree>
                        </f:Region>
                        <f:Region ID="Region12" runat="server" Title="Executive Summary" Position="Center">
                            <f:Toolbar ID="tblES" runat="server"></f:Toolbar>
                            <f:Form ID="frmExecutiveSummary" runat="server">
                                <f:FormRow ID="FormRow24" runat="server">
                                    <f:TextBox ID="txtESID" runat="server" Label="ID" Readonly="true" />
                                    <f:DatePicker ID="dpESReportingDate" runat="server" Label="Reporting Date" Required="true" ShowRedStar="true" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow1" runat="server">
                                    <f:TextArea ID="txtESProblemStatement" runat="server" Label="Problem Statement" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow2" runat="server">
                                    <f:TextArea ID="txtESProjectDescription" runat="server" Label="Project Description" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow3" runat="server">
                                    <f:TextArea ID="txtESBudgetDeviations" runat="server" Label="Budget Deviations" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow4" runat="server">
                                    <f:TextArea ID="txtESTimelineDeviations" runat="server" Label="Timeline Deviations" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow5" runat="server">
                                    <f:TextArea ID="txtESMajorChallenges" runat="server" Label="Major Challenges" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow6" runat="server">
                                    <f:TextArea ID="txtESMajorRisks" runat="server" Label="Major Risks" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow22" runat="server">
                                    <f:TextArea ID="txtESRecommendations" runat="server" Label="Recommendations" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow23" runat="server">
                                    <f:TextArea ID="txtESOther" runat="server" Label="Other" />
                                </f:FormRow>
                            </f:Form>
                        </f:Region>
                    </f:RegionPanel>
                </f:Tab>
                <f:Tab ID="tbProjectInformation" runat="server" Title="Project Information">
                    <f:RegionPanel ID="rgnPI" runat="server">
                        <f:Region ID="rgnPI1" runat="server" Title="Project Information" Position="Left" Width="220">
                            <f:Tree ID="treePI" runat="server" ShowHeader="false"></f:Tree>
                        </f:Region>
                        <f:Region ID="Region14" runat="server" Title="Project Information" Position="Center">
                            <f:Toolbar ID="tblPI" runat="server"></f:Toolbar>
                            <f:Form ID="frmProjectInformation" runat="server">
                                <f:FormRow ID="FormRow7" runat="server">
                                    <f:TextBox ID="txtPIID" runat="server" Label="ID" Readonly="true" />
                                    <f:DatePicker ID="dpPIReportDate" runat="server" Label="Reporting Date" Required="true" ShowRedStar="true" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow8" runat="server">
                                    <f:TextBox ID="txtBReference" runat="server" Label="Reference" />
                                    <f:TextBox ID="txtBWbs" runat="server" Label="WBS" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow9" runat="server">
                                    <f:TextBox ID="txtBProjectName" runat="server" Label="Project Name" Required="true" ShowRedStar="true" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow10" runat="server">
                                    <f:TextArea ID="txtBDescription" runat="server" Label="Description" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow11" runat="server">
                                    <f:TextArea ID="txtBImpact" runat="server" Label="Impact" />
                                    <f:DropDownList ID="cboCategoryName" runat="server" Label="Category" />
                                    <f:DropDownList ID="cboStageName" runat="server" Label="Stage" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow17" runat="server">
                                    <f:TextBox ID="txtBLongitude" runat="server" Label="Longitude" />
                                    <f:TextBox ID="txtBLatitude" runat="server" Label="Latitude" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow12" runat="server">
                                    <f:DatePicker ID="dpkPlannedStart" runat="server" Label="Planned Start" />
                                    <f:DatePicker ID="dpkPlannedEnd" runat="server" Label="Planned End" />
                                    <f:TextBox ID="txtBPercentageProgress" runat="server" Label="% Progress" />
                                    <f:TextBox ID="txtBPlannedProgress" runat="server" Label="% Planned Progress" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow13" runat="server">
                                    <f:TextArea ID="txtProgressStatus" runat="server" Label="Progress Status" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow25" runat="server">
                                    <f:TextArea ID="txtBReasonsForVariance" runat="server" Label="Reasons For Variance" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow26" runat="server">
                                    <f:TextArea ID="txtBImplicationsOfDelays" runat="server" Label="Implications Of Delays" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow14" runat="server">
                                    <f:TextBox ID="txtFundingSources" runat="server" Label="Funding Sources" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow15" runat="server">
                                    <f:TextBox ID="txtBBudget" runat="server" Label="Budget" />
                                    <f:TextBox ID="txtBExpenditure" runat="server" Label="Expenditure" />
                                    <f:TextBox ID="txtBPercentageExpenditure" runat="server" Label="% Expenditure" Readonly="true" />
                                    <f:TextBox ID="txtBExpectedProgress" runat="server" Label="Expected Progress" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow16" runat="server">
                                    <f:TextBox ID="txtBFundingShortFall" runat="server" Label="Funding Shortfall" />
                                    <f:TextBox ID="txtBProjectedExpenditure" runat="server" Label="Projected Expenditure" />
                                </f:FormRow>
                            </f:Form>
                        </f:Region>
                    </f:RegionPanel>
                </f:Tab>
                <f:Tab ID="tbJobOpportunities" runat="server" Title="Jobs">
                    <f:RegionPanel ID="rgnJobsPanel" runat="server">
                        <f:Region ID="rgnJobs" runat="server" Title="Jobs" Position="Left" Width="220">
                            <f:Tree ID="treeJobs" runat="server" ShowHeader="false"></f:Tree>
                        </f:Region>
                        <f:Region ID="Region13" runat="server" Title="Jobs" Position="Center">
                            <f:Toolbar ID="tblJobs" runat="server"></f:Toolbar>
                            <f:Form ID="frmJobs" runat="server">
                                <f:TextBox ID="txtJobsID" runat="server" Label="ID" Readonly="true" />
                                <f:DatePicker ID="dkpJobsReportingDate" runat="server" Label="Reporting Date" Required="true" ShowRedStar="true" />
                                <f:DropDownList ID="cboJobsStageName" runat="server" Label="Stage" />
                                <f:TextBox ID="txtJobsSkilled" runat="server" Label="Skilled" />
                                <f:TextBox ID="txtJobsSemiSkilled" runat="server" Label="Semi-skilled" />
                                <f:TextBox ID="txtJobsUnskilled" runat="server" Label="Unskilled" />
                                <f:TextBox ID="txtJobsBlack" runat="server" Label="Black" />
                                <f:TextBox ID="txtJobsWhite" runat="server" Label="White" />
                                <f:FormRow ID="FormRow18" runat="server">
                                    <f:TextBox ID="txtJobsColoured" runat="server" Label="Coloured" />
                                    <f:TextBox ID="txtJobsIndian" runat="server" Label="Indian" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow19" runat="server">
                                    <f:TextBox ID="txtJobsOther" runat="server" Label="Other" />
                                    <f:TextBox ID="txtJobsMale" runat="server" Label="Male" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow20" runat="server">
                                    <f:TextBox ID="txtJobsFemale" runat="server" Label="Female" />
                                    <f:TextBox ID="txtJobsYouth" runat="server" Label="Youth" />
                                </f:FormRow>
                                <f:FormRow ID="FormRow21" runat="server">
                                    <f:TextBox ID="txtJobsPWD" runat="server" Label="PWD" />
                                    <f:TextBox ID="txtJobs" runat="server" Label="Total Jobs" />
                                </f:FormRow>
                            </f:Form>
                        </f:Region>
                    </f:RegionPanel>
                </f:Tab>
                <f:Tab ID="tbChallenges" runat="server" Title="Challenges" Layout="Region">
                    <f:Region ID="regChallenges" runat="server" Title="Challenges" Position="Left" Width="220">
                        <f:Tree ID="treeChallenges" runat="server" ShowHeader="false"></f:Tree>
                    </f:Region>
                    <f:Region ID="regChallengesCapture" runat="server" Title="Challenges" Position="Center">
                        <f:Toolbar ID="tblChallenges" runat="server"></f:Toolbar>
                        <f:Form ID="frmChallenges" runat="server">
                            <f:TextBox ID="txtChallengeID" runat="server" Label="ID" Readonly="true" />
                            <f:DatePicker ID="dpkChallengeReportingDate" runat="server" Label="Reporting Date" Required="true" ShowRedStar="true" />
                            <f:TextBox ID="txtChallengeTitle" runat="server" Label="Title" Required="true" ShowRedStar="true" />
                            <f:TextArea ID="txtChallengeDescription" runat="server" Label="Description" />
                            <f:DropDownList ID="cboChallengeCategory" runat="server" Label="Category" />
                            <f:DropDownList ID="cboChallengeImpactName" runat="server" Label="Impact" />
                            <f:DatePicker ID="dpkChallengeDateRaised" runat="server" Label="Date Raised" />
                            <f:DatePicker ID="dpkChallengeDateDue" runat="server" Label="Date Due" />
                            <f:DropDownList ID="cboChallengeRaisedByName" runat="server" Label="Raised By" />
                            <f:DropDownList ID="cboChallengeAssignedToName" runat="server" Label="Assigned To" />
                            <f:TextArea ID="txtChallengeRecommendations" runat="server" Label="Recommendations" />
                            <f:DropDownList ID="cboChallengePriorityName" runat="server" Label="Priority" />
                            <f:DropDownList ID="cboChallengeStatusName" runat="server" Label="Status" />
                            <f:TextArea ID="txtChallengePotentialImpact" runat="server" Label="Potential Impact" />
                            <f:TextBox ID="txtChallengeCostImplications" runat="server" Label="Cost Implications" />
                            <f:TextBox ID="txtChallengeTimeImplications" runat="server" Label="Time Implications" />
                            <f:TextBox ID="txtChallengeTrend" runat="server" Label="Trend" />
                            <f:DatePicker ID="dpkChallengeDateClosed" runat="server" Label="Date Closed" />
                            <f:CheckBox ID="chkChallengeKeyChallenge" runat="server" Text="Key Challenge" />
                        </f:Form>
                    </f:Region>
                </f:Tab>
                <f:Tab ID="tbScopeChanges" runat="server" Title="Scope Changes">
                    <f:RegionPanel ID="RegionPanel3" runat="server">
                        <f:Region ID="regScopeChange" runat="server" Title="Scope Changes" Position="Left" Width="220">
                            <f:Tree ID="treeScope" runat="server" ShowHeader="false"></f:Tree>
                        </f:Region>
                        <f:Region ID="regScopeChanges" runat="server" Title="Scope Changes" Position="Center">
                            <f:Toolbar ID="tblScopeChanges" runat="server"></f:Toolbar>
                            <f:Form ID="frmScope" runat="server">
                                <f:TextBox ID="txtScopeID" runat="server" Label="ID" Readonly="true" />
                                <f:DatePicker ID="dpkScopeReportingDate" runat="server" Label="Reporting Date" Required="true" ShowRedStar="true" />
                                <f:TextBox ID="txtScopeTitle" runat="server" Label="Title" Required="true" ShowRedStar="true" />
                                <f:TextArea ID="txtScopeDescription" runat="server" Label="Description" />
                                <f:TextArea ID="txtReasonsForScope" runat="server" Label="Reasons For Scope Change" />
                                <f:DropDownList ID="cboScopeRequestedByName" runat="server" Label="Requested By" />
                                <f:DatePicker ID="dpkScopeDateRequested" runat="server" Label="Date Requested" />
                                <f:TextBox ID="txtScopeCostImplications" runat="server" Label="Cost Implications" />
                                <f:TextBox ID="txtScopeTimeImplications" runat="server" Label="Time Implications" />
                                <f:TextBox ID="txtScopeImplications" runat="server" Label="Other Implications" />
                                <f:DropDownList ID="cboScopeApprovalName" runat="server" Label="Approval Status" />
                                <f:DatePicker ID="dpkScopeApprovalDate" runat="server" Label="Approval Date" />
                                <f:CheckBox ID="chkScopeImplemented" runat="server" Text="Implemented" />
                            </f:Form>
                        </f:Region>
                    </f:RegionPanel>
                </f:Tab>
                <f:Tab ID="tbRisks" runat="server" Title="Risks">
                    <f:RegionPanel ID="RegionPanel2" runat="server">
                        <f:Region ID="regRisks" runat="server" Title="Risks" Position="Left" Width="220">
                            <f:Tree ID="treeRisks" runat="server" ShowHeader="false"></f:Tree>
                        </f:Region>
                        <f:Region ID="regRisksCapture" runat="server" Title="Risks" Position="Center">
                            <f:Toolbar ID="tblRisks" runat="server"></f:Toolbar>
                            <f:Form ID="frmRisks" runat="server">
                                <f:TextBox ID="txtRiskID" runat="server" Label="ID" Readonly="true" />
                                <f:DatePicker ID="dkpRiskReportingDate" runat="server" Label="Reporting Date" Required="true" ShowRedStar="true" />
                                <f:TextBox ID="txtRiskTitle" runat="server" Label="Title" Required="true" ShowRedStar="true" />
                                <f:TextArea ID="txtRiskDescription" runat="server" Label="Description" />
                                <f:DropDownList ID="cboRiskCategory" runat="server" Label="Category" />
                                <f:DropDownList ID="cboRiskStatusName" runat="server" Label="Status" />
                                <f:DropDownList ID="cboRiskPropability" runat="server" Label="Probability" />
                                <f:DropDownList ID="cboRiskImpactName" runat="server" Label="Impact" />
                                <f:DatePicker ID="dpkRiskDateRaised" runat="server" Label="Date Raised" />
                                <f:DatePicker ID="dpkRiskDateDue" runat="server" Label="Date Due" />
                                <f:DropDownList ID="cboRiskRaisedByName" runat="server" Label="Raised By" />
                                <f:DropDownList ID="cboRiskAssignedToName" runat="server" Label="Assigned To" />
                                <f:TextArea ID="txtRiskMitigation" runat="server" Label="Mitigation" />
                                <f:TextBox ID="txtRiskCostImplications" runat="server" Label="Cost Implications" />
                                <f:TextBox ID="txtRiskTimeImplications" runat="server" Label="Time Implications" />
                                <f:TextBox ID="txtRiskTrend" runat="server" Label="Trend" />
                                <f:DatePicker ID="dpkRiskDateClosed" runat="server" Label="Date Closed" />
                                <f:CheckBox ID="chkRiskKeyRisk" runat="server" Text="Key Risk" />
                            </f:Form>
                        </f:Region>
                    </f:RegionPanel>
                </f:Tab>
                <f:Tab ID="tbMeetingsHeld" runat="server" Title="Meetings">
                    <f:RegionPanel ID="rgnMeetingsHeld" runat="server">
                        <f:Region ID="Region10" runat="server" Title="Meetings" Position="Left" Width="220">
                            <f:Tree ID="treeMeetings" runat="server" ShowHeader="false"></f:Tree>
                        </f:Region>
                        <f:Region ID="Region11" runat="server" Title="Meetings" Position="Center">
                            <f:Toolbar ID="tblMeetings" runat="server"></f:Toolbar>
                            <f:Form ID="frmMeetings" runat="server">
                                <f:TextBox ID="txtMeetingID" runat="server" Label="ID" Readonly="true" />
                                <f:DatePicker ID="dpkMeetingReportingDate" runat="server" Label="Reporting Date" Required="true" ShowRedStar="true" />
                                <f:TextBox ID="txtMeetingName" runat="server" Label="Meeting" Required="true" ShowRedStar="true" />
                                <f:DatePicker ID="dpkMeetingDate" runat="server" Label="Meeting Date" Required="true" ShowRedStar="true" />
                                <f:TextBox ID="txtMeetingLocation" runat="server" Label="Location" />
                                <f:CheckBox ID="chkMeetingHeld" runat="server" Text="Meeting Held" />
                                <f:DatePicker ID="dpkMeetingPostponedTo" runat="server" Label="Postponed To" />
                            </f:Form>
                        </f:Region>
                    </f:RegionPanel>
                </f:Tab>
                <f:Tab ID="tbSiteVisits" runat="server" Title="Site Visits">
                    <f:RegionPanel ID="rgnSiteVisits" runat="server">
                        <f:Region ID="Region8" runat="server" Title="Site Visits" Position="Left" Width="220">
                            <f:Tree ID="treeSiteVisits" runat="server" ShowHeader="false"></f:Tree>
                        </f:Region>
                        <f:Region ID="Region9" runat="server" Title="Site Visits" Position="Center">
                            <f:Toolbar ID="tblSiteVisits" runat="server"></f:Toolbar>
                            <f:Form ID="frmSiteVisits" runat="server">
                                <f:TextBox ID="txtSiteVisitID" runat="server" Label="ID" Readonly="true" />
                                <f:DatePicker ID="dpkSiteVisitReportingDate" runat="server" Label="Reporting Date" Required="true" ShowRedStar="true" />
                                <f:DatePicker ID="dpkSiteVisitDateVisited" runat="server" Label="Date Visited" Required="true" ShowRedStar="true" />
                                <f:TextBox ID="txtSiteVisitUndertakenBy" runat="server" Label="Undertaken By" />
                                <f:TextBox ID="txtSiteVisitTitle" runat="server" Label="Title" Required="true" ShowRedStar="true" />
                                <f:TextArea ID="txtSiteVisitFindings" runat="server" Label="Findings" />
                            </f:Form>
                        </f:Region>
                    </f:RegionPanel>
                </f:Tab>
                <f:Tab ID="tbRecommendations" runat="server" Title="Recommendations">
                    <f:RegionPanel ID="rgnRecommendations" runat="server">
                        <f:Region ID="Region6" runat="server" Title="Recommendations" Position="Left" Width="220">
                            <f:Tree ID="treeRecommendations" runat="server" ShowHeader="false"></f:Tree>
                        </f:Region>
                        <f:Region ID="Region7" runat="server" Title="Recommendations" Position="Center">
                            <f:Toolbar ID="tblRecommendations" runat="server"></f:Toolbar>
                            <f:Form ID="frmRecommendations" runat="server">
                                <f:TextBox ID="txtRecommendationID" runat="server" Label="ID" Readonly="true" />
                                <f:DatePicker ID="dpkRecommendationReportingDate" runat="server" Label="Reporting Date" Required="true" ShowRedStar="true" />
                                <f:TextBox ID="txtRecommendationTitle" runat="server" Label="Title" Required="true" ShowRedStar="true" />
                                <f:TextArea ID="txtRecommendation" runat="server" Label="Recommendation" />
                                <f:TextBox ID="txtRecommendedBy" runat="server" Label="Recommended By" />
                                <f:DatePicker ID="dpkDateRecommended" runat="server" Label="Date Recommended" Required="true" ShowRedStar="true" />
                            </f:Form>
                        </f:Region>
                    </f:RegionPanel>
                </f:Tab>
                <f:Tab ID="tbPhotos" runat="server" Title="Photos">
                    <f:RegionPanel ID="rgnPhotos" runat="server">
                        <f:Region ID="Region2" runat="server" Title="Photos" Position="Left" Width="220">
                            <f:Tree ID="treePhotographs" runat="server" ShowHeader="false"></f:Tree>
                        </f:Region>
                        <f:Region ID="Region3" runat="server" Title="Photos" Position="Center">
                            <f:Toolbar ID="tblPhotos" runat="server"></f:Toolbar>
                            <f:Form ID="frmPhotos" runat="server">
                                <f:TextBox ID="txtPhotoID" runat="server" Label="ID" Readonly="true" />
                                <f:DatePicker ID="dkpPhotoReportingDate" runat="server" Label="Reporting Date" Required="true" ShowRedStar="true" />
                                <f:TextBox ID="txtPhotoTitle" runat="server" Label="Title" Required="true" ShowRedStar="true" />
                                <f:TextArea ID="txtPhotoNotes" runat="server" Label="Notes" />
                                <f:DatePicker ID="dpkPhotoDateTaken" runat="server" Label="Date Taken" Required="true" ShowRedStar="true" />
                                <f:CheckBox ID="chkPhotoIsCurrent" runat="server" Text="Current Photo" />
                                <f:TextBox ID="txtPhotoLatitude" runat="server" Label="Latitude" />
                                <f:TextBox ID="txtPhotoLongitude" runat="server" Label="Longitude" />
                                <f:FileUpload ID="filePhotoUFileName" runat="server" Label="Photo" ButtonText="Browse" />
                                <f:TextBox ID="txtPhotoURL" runat="server" Label="Photo URL" />
                            </f:Form>
                        </f:Region>
                    </f:RegionPanel>
                </f:Tab>
                <f:Tab ID="tbObjectives" runat="server" Title="Objectives">
                    <f:RegionPanel ID="rgnObjectives" runat="server">
                        <f:Region ID="Region4" runat="server" Title="Objectives" Position="Left" Width="220">
                            <f:Tree ID="treeObjectives" runat="server" ShowHeader="false"></f:Tree>
                        </f:Region>
                        <f:Region ID="Region5" runat="server" Title="Objectives" Position="Center">
                            <f:Toolbar ID="tblObjectives" runat="server"></f:Toolbar>
                            <f:Form ID="frmObjectives" runat="server">
                                <f:TextBox ID="txtObjectiveID" runat="server" Label="ID" Readonly="true" />
                                <f:DatePicker ID="dpkObjectiveReportingDate" runat="server" Label="Reporting Date" Required="true" ShowRedStar="true" />
                                <f:TextBox ID="txtObjectiveTitle" runat="server" Label="Objective" Required="true" ShowRedStar="true" />
                                <f:TextArea ID="txtObjectiveDescription" runat="server" Label="Description" />
                                <f:TextBox ID="txtObjectiveWBS" runat="server" Label="WBS" />
                                <f:DatePicker ID="dpkObjectiveDueDate" runat="server" Label="Due Date" Required="true" ShowRedStar="true" />
                                <f:TextBox ID="txtObjectiveResponsibility" runat="server" Label="Responsibility" />
                            </f:Form>
                        </f:Region>
                    </f:RegionPanel>
                </f:Tab>
            </f:TabStrip>
        </f:Region>
    </f:RegionPanel>
</asp:Content>
