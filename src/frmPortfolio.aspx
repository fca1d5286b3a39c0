<%@ Page Language="C#" MasterPageFile="~/main.Master" AutoEventWireup="false" CodeBehind="frmPortfolio.aspx.vb" Inherits="ReportShow.frmPortfolio" %>
<asp:Content ID="Content1" ContentPlaceHolderID="head" runat="server">
</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <f:PageManager ID="PageManager1" runat="server" />
    <f:Window ID="frmComment" runat="server" Title="Add a Comment" Width="420" Hidden="true">
        <f:Toolbar ID="tblComment" runat="server">
        </f:Toolbar>
        <f:TextArea ID="txtAddComment" runat="server" Label="Comment" Height="120" />
    </f:Window>
    <f:RegionPanel ID="RegionPanel1" runat="server">
        <f:Region ID="regLeft" runat="server" Title="Portfolio" Position="Left" Width="620">
            <f:Toolbar ID="tblLeft" runat="server"></f:Toolbar>
            <f:Grid ID="grdViews" runat="server"></f:Grid>
        </f:Region>
        <f:Region ID="regCenter" runat="server" Title="Portfolio" Position="Center">
            <f:Toolbar ID="tblCenter" runat="server"></f:Toolbar>
            <f:Form ID="SimpleForm1" runat="server">
                <f:TextBox ID="txtBID" runat="server" Label="ID" />
                <f:DatePicker ID="dpkReportingDate" runat="server" Label="Reporting Date" />
                <f:TextBox ID="txtBDescription" runat="server" Label="Description" Required="true" ShowRedStar="true" />
                <f:DatePicker ID="dpkPlannedStart" runat="server" Label="Planned Start" />
                <f:DatePicker ID="dpkPlannedEnd" runat="server" Label="Planned End" />
                <f:TextBox ID="txtBBudget" runat="server" Label="Budget" />
                <f:TextBox ID="txtBExpenditure" runat="server" Label="Expenditure" />
                <f:TextBox ID="txtBPercentageExpenditure" runat="server" Label="% Expenditure" Readonly="true" />
                <f:TextBox ID="txtBExpectedProgress" runat="server" Label="Expected Progress" />
                <f:TextBox ID="txtBActualProgress" runat="server" Label="Actual Progress" />
                <f:TextBox ID="txtBPlannedProgress" runat="server" Label="Planned Progress" />
                <f:DropDownList ID="cboBoxGISProjectName" runat="server" Label="GIS Project" />
                <f:TextBox ID="txtGISProjectName" runat="server" Label="GIS Project ID" Readonly="true" />
                <f:TextBox ID="txtBBudgetImage" runat="server" Label="Budget Image" Readonly="true" />
                <f:TextBox ID="txtBProgressImage" runat="server" Label="Progress Image" Readonly="true" />
            </f:Form>
            <f:Toolbar ID="tblBottom" runat="server"></f:Toolbar>
        </f:Region>
    </f:RegionPanel>
</asp:Content>
