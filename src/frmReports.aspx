<%@ Page Language="C#" MasterPageFile="~/main.Master" AutoEventWireup="false" CodeBehind="frmReports.aspx.vb" Inherits="ReportShow.frmReports" %>
<asp:Content ID="Content1" ContentPlaceHolderID="head" runat="server">
</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <f:PageManager ID="PageManager1" runat="server" />
    <f:RegionPanel ID="RegionPanel1" runat="server">
        <f:Region ID="regLeft" runat="server" Title="Reports" Position="Left" Width="300">
            <f:Tree ID="treeReports" runat="server"></f:Tree>
        </f:Region>
        <f:Region ID="regCenter" runat="server" Title="Report" Position="Center" EnableIFrame="true" IFrameName="rptFrame" IFrameUrl="about:blank">
            <f:ContentPanel ID="rptContent" runat="server" ShowHeader="false">
                <rsweb:ReportViewer ID="ReportViewer1" runat="server" />
            </f:ContentPanel>
            <f:ContentPanel ID="chartContent" runat="server" ShowHeader="false">
                <asp:UpdatePanel ID="UpdatePanel1" runat="server">
                    <ContentTemplate>
                        <k:MyChart ID="MyChart1" runat="server" />
                    </ContentTemplate>
                </asp:UpdatePanel>
            </f:ContentPanel>
            <f:ContentPanel ID="grdPanel" runat="server" ShowHeader="false">
                <f:Grid ID="grdViews" runat="server"></f:Grid>
            </f:ContentPanel>
        </f:Region>
    </f:RegionPanel>
</asp:Content>
