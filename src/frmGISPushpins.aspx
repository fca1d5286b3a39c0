<%@ Page Language="C#" MasterPageFile="~/main.Master" AutoEventWireup="false" CodeBehind="frmGISPushpins.aspx.vb" Inherits="ReportShow.frmGISPushpins" %>
<asp:Content ID="Content1" ContentPlaceHolderID="head" runat="server">
</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <f:PageManager ID="PageManager1" runat="server" />
    <f:Window ID="frmComment" runat="server" Title="Add a Comment" Width="420" Hidden="true">
        <f:Toolbar ID="tblComment" runat="server"></f:Toolbar>
        <f:TextArea ID="txtAddComment" runat="server" Label="Comment" Height="120" />
    </f:Window>
    <f:RegionPanel ID="RegionPanel1" runat="server">
        <f:Region ID="regLeft" runat="server" Title="GIS Pushpins" Position="Left" Width="520">
            <f:Toolbar ID="tblLeft" runat="server"></f:Toolbar>
            <f:Grid ID="grdViews" runat="server"></f:Grid>
        </f:Region>
        <f:Region ID="regCenter" runat="server" Title="GIS Pushpins" Position="Center">
            <f:Toolbar ID="tblCenter" runat="server"></f:Toolbar>
            <f:Form ID="SimpleForm1" runat="server">
                <f:TextBox ID="txtBID" runat="server" Label="ID" />
                <f:DropDownList ID="cboLayerName" runat="server" Label="Layer Name" />
                <f:TextBox ID="txtBpText" runat="server" Label="Text" />
                <f:TextBox ID="txtBTitle" runat="server" Label="Title" Required="true" ShowRedStar="true" />
                <f:TextBox ID="txtBToolTip" runat="server" Label="Tool Tip" />
                <f:TextBox ID="txtBLayerID" runat="server" Label="Layer ID" />
                <f:TextBox ID="txtBLat" runat="server" Label="Latitude" />
                <f:TextBox ID="txtBLng" runat="server" Label="Longitude" />
                <f:TextBox ID="txtBpWidth" runat="server" Label="Width" />
                <f:TextBox ID="txtBpHeight" runat="server" Label="Height" />
                <f:TextBox ID="txtBIconURL" runat="server" Label="Icon URL" />
                <f:DropDownList ID="cboIconName" runat="server" Label="Icon Name" />
                <f:CheckBox ID="chkDraggable" runat="server" Label="Draggable" />
                <f:CheckBox ID="chkIsVisible" runat="server" Label="Is Visible" />
                <f:TextBox ID="txtBTextOffset" runat="server" Label="Text Offset" />
                <f:TextBox ID="txtBTypeName" runat="server" Label="Type Name" />
                <f:CheckBox ID="chkShowToolTip" runat="server" Label="Show Tool Tip" />
                <f:CheckBox ID="chkShowText" runat="server" Label="Show Text" />
                <f:CheckBox ID="chkMoveTo" runat="server" Label="Move To" />
                <f:CheckBox ID="chkShowInfoBoxOnCLick" runat="server" Label="Show Info Box On C Lick" />
                <f:TextBox ID="txtBZoomLevel" runat="server" Label="Zoom Level" />
                <f:TextBox ID="txtBAnchor" runat="server" Label="Anchor" />
                <f:TextBox ID="txtBImageURL" runat="server" Label="Image URL" />
                <f:FileUpload ID="fileUImageURL" runat="server" Label="Image URL" ButtonText="Browse" />
                <f:TextBox ID="txtBLinkText" runat="server" Label="Link Text" />
                <f:TextBox ID="txtBLinkURL" runat="server" Label="Link URL" />
                <f:CheckBox ID="chkShowOnTree" runat="server" Label="Show On Tree" />
            </f:Form>
            <f:Toolbar ID="tblBottom" runat="server"></f:Toolbar>
        </f:Region>
    </f:RegionPanel>
</asp:Content>
