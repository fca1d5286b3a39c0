<%@ Page Language="C#" MasterPageFile="~/main.Master" AutoEventWireup="false" CodeBehind="frmProjects.aspx.vb" Inherits="ReportShow.frmProjects" %>
<asp:Content ID="Content1" ContentPlaceHolderID="head" runat="server">
</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <f:PageManager ID="PageManager1" runat="server" />
    <f:Window ID="frmComment" runat="server" Title="Add a Comment" Width="420" Hidden="true">
        <f:Toolbar ID="tblComment" runat="server"></f:Toolbar>
        <f:TextArea ID="txtAddComment" runat="server" Label="Comment" Height="120" />
    </f:Window>
    <f:Window ID="frmImport" runat="server" Title="Import Projects" Width="460" Hidden="true">
        <f:Toolbar ID="tblImport" runat="server"></f:Toolbar>
        <f:Form ID="frmImport1" runat="server">
            <f:DropDownList ID="cboImportPortfolioName" runat="server" Label="Portfolio" Required="true" ShowRedStar="true" />
            <f:FileUpload ID="fuFile" runat="server" Label="File" ButtonText="Browse..." />
        </f:Form>
    </f:Window>
    <f:RegionPanel ID="RegionPanel1" runat="server">
        <f:Region ID="regLeft" runat="server" Title="Projects" Position="Left" Width="620">
            <f:Toolbar ID="tblLeft" runat="server"></f:Toolbar>
            <f:Grid ID="grdViews" runat="server"></f:Grid>
        </f:Region>
        <f:Region ID="regCenter" runat="server" Title="Projects" Position="Center">
            <f:Toolbar ID="tblCenter" runat="server"></f:Toolbar>
            <f:Form ID="SimpleForm1" runat="server">
                <f:TextBox ID="txtBID" runat="server" Label="ID" Readonly="true" />
                <f:TextBox ID="txtBWbs" runat="server" Label="WBS" />
                <f:TextBox ID="txtBWorkstreamID" runat="server" Label="Workstream ID" Readonly="true" />
                <f:TextBox ID="txtBStatusID" runat="server" Label="Status ID" Readonly="true" />
                <f:TextBox ID="txtBStageID" runat="server" Label="Stage ID" Readonly="true" />
                <f:TextBox ID="txtBPortfolioID" runat="server" Label="Portfolio ID" Readonly="true" />
                <f:TextBox ID="txtBCategoryID" runat="server" Label="Category ID" Readonly="true" />
                <f:TextBox ID="txtBReference" runat="server" Label="Reference" />
                <f:DatePicker ID="dpkReportingDate" runat="server" Label="Reporting Date" />
                <f:DropDownList ID="cboPortfolioName" runat="server" Label="Portfolio" />
                <f:DropDownList ID="cboWorkstreamName" runat="server" Label="Workstream" />
                <f:DropDownList ID="cboCategoryName" runat="server" Label="Category" />
                <f:TextArea ID="txtBProjectName" runat="server" Label="Project Name" Required="true" ShowRedStar="true" />
                <f:DropDownList ID="cboStatusName" runat="server" Label="Status" />
                <f:DropDownList ID="cboStageName" runat="server" Label="Stage" />
                <f:DatePicker ID="dpkPlannedStart" runat="server" Label="Planned Start" />
                <f:DatePicker ID="dpkPlannedEnd" runat="server" Label="Planned End" />
                <f:TextBox ID="txtBPercentageProgress" runat="server" Label="% Progress" />
                <f:TextBox ID="txtBPlannedProgress" runat="server" Label="Planned Progress" />
                <f:TextBox ID="txtBPredecessor" runat="server" Label="Predecessor" />
                <f:TextBox ID="txtBSuccessor" runat="server" Label="Successor" />
                <f:TextBox ID="txtBBudget" runat="server" Label="Budget" />
                <f:TextBox ID="txtBExpenditure" runat="server" Label="Expenditure" />
                <f:TextBox ID="txtBPercentageExpenditure" runat="server" Label="% Expenditure" />
                <f:TextBox ID="txtBJobs" runat="server" Label="Jobs" />
                <f:TextBox ID="txtBActualExpenditure" runat="server" Label="Actual Expenditure" />
                <f:TextBox ID="txtBProjectedExpenditure" runat="server" Label="Projected Expenditure" />
                <f:CheckBox ID="chkIsActive" runat="server" Label="Active" />
                <f:CheckBox ID="chkAffectProgress" runat="server" Label="Affects Progress" />
                <f:CheckBox ID="chkIsMilestone" runat="server" Label="Milestone" />
                <f:CheckBox ID="chkIsCriticalPath" runat="server" Label="Critical Path" />
            </f:Form>
        </f:Region>
    </f:RegionPanel>
</asp:Content>
