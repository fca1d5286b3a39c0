<%@ Page Language="C#" MasterPageFile="~/main.Master" AutoEventWireup="false" CodeBehind="frmGISItems.aspx.vb" Inherits="ReportShow.frmGISItems" %>
<asp:Content ID="Content1" ContentPlaceHolderID="head" runat="server">
</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <f:PageManager ID="PageManager1" runat="server" />
    <f:Window ID="frmComment" runat="server" Title="Add a Comment" Width="420" Hidden="true">
        <f:Toolbar ID="tblComment" runat="server"></f:Toolbar>
        <f:TextArea ID="txtAddComment" runat="server" Label="Comment" Height="120" />
    </f:Window>
    <f:RegionPanel ID="RegionPanel1" runat="server">
        <f:Region ID="regLeft" runat="server" Title="GIS Items" Position="Left" Width="520">
            <f:Toolbar ID="tblLeft" runat="server"></f:Toolbar>
            <f:Grid ID="grdViews" runat="server"></f:Grid>
        </f:Region>
        <f:Region ID="regCenter" runat="server" Title="GIS Items" Position="Center">
            <f:Toolbar ID="tblCenter" runat="server"></f:Toolbar>
            <f:Form ID="SimpleForm1" runat="server">
                <f:TextBox ID="txtBID" runat="server" Label="ID" />
                <f:TextBox ID="txtBItemName" runat="server" Label="Item Name" Required="true" ShowRedStar="true" />
            </f:Form>
            <f:Toolbar ID="tblBottom" runat="server"></f:Toolbar>
        </f:Region>
    </f:RegionPanel>
</asp:Content>
