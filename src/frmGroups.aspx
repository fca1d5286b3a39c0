<%@ Page Language="C#" MasterPageFile="~/main.Master" AutoEventWireup="false" CodeBehind="frmGroups.aspx.vb" Inherits="ReportShow.frmGroups" %>
<asp:Content ID="Content1" ContentPlaceHolderID="head" runat="server">
</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <f:PageManager ID="PageManager1" runat="server" />
    <f:RegionPanel ID="RegionPanel1" runat="server">
        <f:Region ID="regLeft" runat="server" Title="Groups" Position="Left" Width="520">
            <f:Toolbar ID="tblLeft" runat="server"></f:Toolbar>
            <f:Grid ID="grdViews" runat="server"></f:Grid>
        </f:Region>
        <f:Region ID="regCenter" runat="server" Title="Groups" Position="Center">
            <f:Toolbar ID="tblCenter" runat="server"></f:Toolbar>
            <f:Form ID="SimpleForm1" runat="server">
                <f:TextBox ID="txtBID" runat="server" Label="ID" />
                <f:TextBox ID="txtBGroupName" runat="server" Label="Group Name" Required="true" ShowRedStar="true" />
                <f:Tree ID="treePermissions" runat="server" Title="Permissions"></f:Tree>
            </f:Form>
        </f:Region>
    </f:RegionPanel>
</asp:Content>
