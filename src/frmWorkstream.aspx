<%@ Page Language="C#" MasterPageFile="~/main.Master" AutoEventWireup="false" CodeBehind="frmWorkstream.aspx.vb" Inherits="ReportShow.frmWorkstream" %>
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
        <f:Region ID="regLeft" runat="server" Title="Workstream" Position="Left" Width="620">
            <f:Toolbar ID="tblLeft" runat="server"></f:Toolbar>
            <f:Grid ID="grdViews" runat="server"></f:Grid>
        </f:Region>
        <f:Region ID="regCenter" runat="server" Title="Workstream" Position="Center">
            <f:Toolbar ID="tblCenter" runat="server"></f:Toolbar>
            <f:Form ID="SimpleForm1" runat="server">
                <f:TextBox ID="txtBID" runat="server" Label="ID" />
                <f:DatePicker ID="dpkReportingDate" runat="server" Label="Reporting Date" />
                <f:DropDownList ID="cboPortfolioName" runat="server" Label="Portfolio" Required="true" ShowRedStar="true" />
                <f:TextBox ID="txtBDescription" runat="server" Label="Description" Required="true" ShowRedStar="true" />
                <f:TextBox ID="txtBStakeholder" runat="server" Label="Stakeholder" />
                <f:TextBox ID="txtBProjectType" runat="server" Label="Project Type" />
                <f:TextBox ID="txtBByPersonID" runat="server" Label="By Person ID" Readonly="true" />
                <f:DropDownList ID="cboByPersonName" runat="server" Label="By Person" />
                <f:TextBox ID="txtBForPersonID" runat="server" Label="For Person ID" Readonly="true" />
                <f:DropDownList ID="cboForPersonName" runat="server" Label="For Person" />
                <f:CheckBox ID="chkTimeSheets" runat="server" Label="Time Sheets" />
                <f:CheckBox ID="chkExpenditure" runat="server" Label="Expenditure" />
                <f:FileUpload ID="fileUTemplate" runat="server" Label="Template" ButtonText="Browse..." />
                <f:FileUpload ID="fileULogo" runat="server" Label="Logo" ButtonText="Browse..." />
                <f:TextBox ID="txtBPortfolioID" runat="server" Label="Portfolio ID" Readonly="true" />
            </f:Form>
            <f:Toolbar ID="tblBottom" runat="server"></f:Toolbar>
        </f:Region>
    </f:RegionPanel>
</asp:Content>
