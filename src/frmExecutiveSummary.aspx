<%@ Page Language="C#" MasterPageFile="~/main.Master" AutoEventWireup="false" CodeBehind="frmExecutiveSummary.aspx.vb" Inherits="ReportShow.frmExecutiveSummary" %>
<asp:Content ID="Content1" ContentPlaceHolderID="head" runat="server">
</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <f:PageManager ID="PageManager1" runat="server" />
    <f:Window ID="frmComment" runat="server" Title="Add a Comment" Width="420" Hidden="true">
        <f:Toolbar ID="tblComment" runat="server">
            <f:ToolbarFill ID="ToolbarFill1" runat="server" />
        </f:Toolbar>
        <f:TextArea ID="txtAddComment" runat="server" Label="Comment" Height="120" />
    </f:Window>
    <f:RegionPanel ID="RegionPanel1" runat="server">
        <f:Region ID="rgnTop" runat="server" Title="Executive Summary" Position="Top">
            <f:Toolbar ID="tblLeft" runat="server"></f:Toolbar>
            <f:Form ID="SimpleForm1" runat="server">
                <f:TextBox ID="txtBID" runat="server" Label="ID" />
                <f:DatePicker ID="dpkReportingDate" runat="server" Label="Reporting Date" />
                <f:DropDownList ID="cboPortfolioName" runat="server" Label="Portfolio" Required="true" ShowRedStar="true" />
                <f:TextBox ID="txtBDescription" runat="server" Label="Workstream" Required="true" ShowRedStar="true" />
                <f:TextBox ID="txtBStakeholder" runat="server" Label="Stakeholder" />
                <f:TextBox ID="txtBProjectType" runat="server" Label="Project Type" />
                <f:TextBox ID="txtBPortfolioID" runat="server" Label="Portfolio ID" Readonly="true" />
            </f:Form>
        </f:Region>
        <f:Region ID="rgnCenter" runat="server" Title="Summary" Position="Center">
            <f:Panel ID="pnlES" runat="server" ShowHeader="false">
                <f:Panel ID="pnlProblemStatement" runat="server" Title="Problem Statement">
                    <f:TextArea ID="txtProblemStatement" runat="server" Width="100%" />
                </f:Panel>
                <f:Panel ID="pnlExecutiveDescription" runat="server" Title="Project Description">
                    <f:TextArea ID="txtProjectDescription" runat="server" Width="100%" />
                </f:Panel>
                <f:Panel ID="pnlBudgetDeviations" runat="server" Title="Budget Deviations">
                    <f:TextArea ID="txtBudgetDeviations" runat="server" Width="100%" />
                </f:Panel>
                <f:Panel ID="pnlTimelineDeviations" runat="server" Title="Timeline Deviations">
                    <f:TextArea ID="txtTimelineDeviations" runat="server" Width="100%" />
                </f:Panel>
                <f:Panel ID="pnlMajorChallenges" runat="server" Title="Major Challenges">
                    <f:TextArea ID="txtMajorChallenges" runat="server" Width="100%" />
                </f:Panel>
                <f:Panel ID="pnlMajorRisks" runat="server" Title="Major Risks">
                    <f:TextArea ID="txtMajorRisks" runat="server" Width="100%" />
                </f:Panel>
                <f:Panel ID="pnlRecommendations" runat="server" Title="Recommendations">
                    <f:TextArea ID="txtRecommendations" runat="server" Width="100%" />
                </f:Panel>
                <f:Panel ID="pnlOther" runat="server" Title="Other">
                    <f:TextArea ID="txtOther" runat="server" Width="100%" />
                </f:Panel>
            </f:Panel>
        </f:Region>
    </f:RegionPanel>
</asp:Content>
