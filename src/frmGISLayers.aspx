<%@ Page Language="C#" MasterPageFile="~/main.Master" AutoEventWireup="false" CodeBehind="frmGISLayers.aspx.vb" Inherits="ReportShow.frmGISLayers" %>
<asp:Content ID="Content1" ContentPlaceHolderID="head" runat="server">
</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <f:PageManager ID="PageManager1" runat="server" />
    <f:Window ID="frmComment" runat="server" Title="Add a Comment" Width="420" Hidden="true">
        <f:Toolbar ID="tblComment" runat="server"></f:Toolbar>
        <f:TextArea ID="txtAddComment" runat="server" Label="Comment" Height="120" />
    </f:Window>
    <f:RegionPanel ID="RegionPanel1" runat="server">
        <f:Region ID="regLeft" runat="server" Title="GIS Layers" Position="Left" Width="520">
            <f:Toolbar ID="tblLeft" runat="server"></f:Toolbar>
            <f:Grid ID="grdViews" runat="server"></f:Grid>
        </f:Region>
        <f:Region ID="regCenter" runat="server" Title="GIS Layers" Position="Center">
            <f:Toolbar ID="tblCenter" runat="server"></f:Toolbar>
            <f:Form ID="SimpleForm1" runat="server">
                <f:TextBox ID="txtBID" runat="server" Label="ID" />
                <f:TextBox ID="txtBDescription" runat="server" Label="Description" Required="true" ShowRedStar="true" />
                <f:TextBox ID="txtBProjectID" runat="server" Label="Project ID" />
                <f:DropDownList ID="cboProjectName" runat="server" Label="Project Name" />
                <f:TextBox ID="txtBOfTypeID" runat="server" Label="Of Type ID" />
                <f:DropDownList ID="cboOfTypeName" runat="server" Label="Of Type Name" />
                <f:CheckBox ID="chkBubble" runat="server" Label="Bubble" />
                <f:TextBox ID="txtBzIndex" runat="server" Label="Z Index" />
                <f:TextBox ID="txtBSourceFile" runat="server" Label="Source File" />
                <f:FileUpload ID="fileUSourceFile" runat="server" Label="Source File" ButtonText="Browse" />
                <f:TextBox ID="txtBSourceFileTypeID" runat="server" Label="Source File Type ID" />
                <f:DropDownList ID="cboSourceFileTypeName" runat="server" Label="Source File Type Name" />
                <f:TextBox ID="txtBDataLatField" runat="server" Label="Data Lat Field" />
                <f:TextBox ID="txtBDataLngField" runat="server" Label="Data Lng Field" />
                <f:TextBox ID="txtBDataPushpinIDField" runat="server" Label="Data Pushpin ID Field" />
                <f:TextBox ID="txtBDataIconField" runat="server" Label="Data Icon Field" />
                <f:TextBox ID="txtBDataDescField" runat="server" Label="Data Desc Field" />
                <f:CheckBox ID="chkIsVisible" runat="server" Label="Is Visible" />
                <f:CheckBox ID="chkSetToBounds" runat="server" Label="Set To Bounds" />
                <f:DropDownList ID="cboDefaultIcon" runat="server" Label="Default Icon" />
                <f:TextBox ID="txtBIconFile" runat="server" Label="Icon File" />
                <f:TextBox ID="txtBIconFileID" runat="server" Label="Icon File ID" />
                <f:DropDownList ID="cboTitleColour" runat="server" Label="Title Colour" />
            </f:Form>
            <f:Toolbar ID="tblBottom" runat="server"></f:Toolbar>
        </f:Region>
    </f:RegionPanel>
</asp:Content>
