<%@ Page Language="C#" MasterPageFile="~/main.Master" AutoEventWireup="false" CodeBehind="frmToday.aspx.vb" Inherits="ReportShow.frmToday" %>
<asp:Content ID="Content1" ContentPlaceHolderID="head" runat="server">
</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <f:PageManager ID="PageManager1" runat="server" />
    <f:RegionPanel ID="RegionPanel1" runat="server">
        <f:Region ID="rgnProjects" runat="server" Title="Projects" Position="Left" Width="260">
            <f:Tree ID="treeProjects" runat="server"></f:Tree>
        </f:Region>
        <f:Region ID="rgnCenter" runat="server" Title="Today" Position="Center">
            <f:TabStrip ID="mainTabStrip" runat="server">
                <f:Tab ID="tabPortfolio" runat="server" Title="Portfolio">
                    <f:Panel ID="pnlProject" runat="server" ShowHeader="false">
                        <f:Panel ID="pnlBudgetBySponsor" runat="server" Title="Budget By Sponsor" Width="306" style="display:inline-block;vertical-align:top">
                            <f:Image ID="BudgetBySponsor" runat="server" />
                            <f:ContentPanel ID="budgetChartC" runat="server" ShowHeader="false">
                                <k:MyChart ID="ChartBuilder" runat="server" />
                            </f:ContentPanel>
                        </f:Panel>
                        <f:Panel ID="pnlBudgetByWorkStream" runat="server" Title="Budget by Workstream" Width="306" style="display:inline-block;vertical-align:top">
                            <f:Image ID="BudgetByWorkStream" runat="server" />
                        </f:Panel>
                        <f:Panel ID="pnlBudgetByCategory" runat="server" Title="Budget By Category" Width="306" style="display:inline-block;vertical-align:top">
                            <f:Image ID="BudgetByCategory" runat="server" />
                        </f:Panel>
                        <f:Panel ID="pnlImplementationProgress" runat="server" Title="Implementation Progress" Width="306" style="display:inline-block;vertical-align:top">
                            <f:Image ID="ImplementationProgress" runat="server" />
                        </f:Panel>
                        <f:Panel ID="pnlCosts" runat="server" Title="Costs" Width="306" style="display:inline-block;vertical-align:top">
                            <f:Image ID="Cost" runat="server" />
                        </f:Panel>
                        <f:Panel ID="pnlProgress" runat="server" Title="Progress" Width="306" style="display:inline-block;vertical-align:top">
                            <f:Image ID="Progress" runat="server" />
                        </f:Panel>
                        <f:Panel ID="pnlJobs" runat="server" Title="Job Opportunities" Width="306" style="display:inline-block;vertical-align:top">
                            <f:Image ID="Jobs" runat="server" />
                        </f:Panel>
                        <f:Panel ID="pnlCostsPerWorkstream" runat="server" Title="Costs By Workstream" Width="306" style="display:inline-block;vertical-align:top">
                            <f:Image ID="imgCostsPerWorkstream" runat="server" />
                        </f:Panel>
                        <f:Panel ID="pnlProgressPerWorkstream" runat="server" Title="Progress By Workstream" Width="306" style="display:inline-block;vertical-align:top">
                            <f:Image ID="imgProgressPerWorkstream" runat="server" />
                        </f:Panel>
                    </f:Panel>
                </f:Tab>
            </f:TabStrip>
        </f:Region>
    </f:RegionPanel>
</asp:Content>
