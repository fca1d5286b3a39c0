<%@ Page Language="C#" MasterPageFile="~/main.Master" AutoEventWireup="false" CodeBehind="frmSettings.aspx.vb" Inherits="ReportShow.frmSettings" %>
<asp:Content ID="Content1" ContentPlaceHolderID="head" runat="server">
</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <f:PageManager ID="PageManager1" runat="server" />
    <f:RegionPanel ID="RegionPanel1" runat="server">
        <f:Region ID="regLeft" runat="server" Title="Settings" Position="Left" Width="220">
            <f:Tree ID="treeProjects" runat="server"></f:Tree>
        </f:Region>
        <f:Region ID="regCenter" runat="server" Title="Settings" Position="Center" EnableIFrame="true" IFrameName="rgnSettings" IFrameUrl="about:blank">
        </f:Region>
    </f:RegionPanel>
</asp:Content>
