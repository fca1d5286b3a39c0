<%@ Page Language="C#" MasterPageFile="~/main.Master" AutoEventWireup="false" CodeBehind="frmGIS.aspx.vb" Inherits="ReportShow.frmGIS" %>
<%@ Register TagPrefix="bm" Namespace="BingMaps.BingMaps" Assembly="BingMaps" %>
<asp:Content ID="Content1" ContentPlaceHolderID="head" runat="server">
</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <f:PageManager ID="PageManager1" runat="server" />
    <f:RegionPanel ID="RegionPanel1" runat="server">
        <f:Region ID="rgnToolbox" runat="server" Title="Layers" Position="Left" Width="260">
            <f:Toolbar ID="tblToolbox" runat="server"></f:Toolbar>
            <f:Tree ID="treeMap" runat="server"></f:Tree>
        </f:Region>
        <f:Region ID="rgnMain" runat="server" Title="Maps" Position="Center">
            <f:Toolbar ID="tlbTopMap" runat="server"></f:Toolbar>
            <f:Panel ID="pnlGoogle" runat="server" ShowHeader="false">
                <f:ContentPanel ID="pnlMap" runat="server" ShowHeader="false">
                    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
                        <ContentTemplate>
                            <bm:BingMap ID="BingMap1" runat="server" />
                        </ContentTemplate>
                    </asp:UpdatePanel>
                </f:ContentPanel>
            </f:Panel>
            <f:Toolbar ID="tlbBottomMap" runat="server">
                <f:ToolbarFill ID="ToolbarFill1" runat="server" />
                <f:ToolbarText ID="Toolbartext1" runat="server" Text="Position" />
                <f:ToolbarText ID="ToolbarText2" runat="server" Text="Latitude" />
                <f:TextBox ID="txtLatitude" runat="server" Width="100" />
                <f:ToolbarText ID="ToolbarText3" runat="server" Text="Longitude" />
                <f:TextBox ID="txtLongitute" runat="server" Width="100" />
            </f:Toolbar>
        </f:Region>
    </f:RegionPanel>
</asp:Content>
