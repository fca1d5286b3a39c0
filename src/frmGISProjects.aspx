<%@ Page Language="C#" MasterPageFile="~/main.Master" AutoEventWireup="false" CodeBehind="frmGISProjects.aspx.vb" Inherits="ReportShow.frmGISProjects" %>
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
        <f:Region ID="regLeft" runat="server" Title="GIS Projects" Position="Left" Width="520">
            <f:Toolbar ID="tblLeft" runat="server"></f:Toolbar>
            <f:Grid ID="grdViews" runat="server"></f:Grid>
        </f:Region>
        <f:Region ID="regCenter" runat="server" Title="GIS Projects" Position="Center">
            <f:Toolbar ID="tblCenter" runat="server"></f:Toolbar>
            <f:Form ID="SimpleForm1" runat="server">
                <f:TextBox ID="txtBID" runat="server" Label="ID" />
                <f:TextBox ID="txtBProjectName" runat="server" Label="Project Name" Required="true" ShowRedStar="true" />
                <f:DropDownList ID="cboMapType" runat="server" Label="Map Type" />
                <f:CheckBox ID="chkDisableClear" runat="server" Label="Disable Clear" />
                <f:CheckBox ID="chkDisableDefaultUI" runat="server" Label="Disable Default UI" />
                <f:CheckBox ID="chkDisableDoubleClickZoom" runat="server" Label="Disable Double Click Zoom" />
                <f:CheckBox ID="chkDisableKeyboardShortCuts" runat="server" Label="Disable Keyboard Short Cuts" />
                <f:CheckBox ID="chkDraggable" runat="server" Label="Draggable" />
                <f:CheckBox ID="chkEnableMapTypeControl" runat="server" Label="Enable Map Type Control" />
                <f:DropDownList ID="cboMapTypeControlPosition" runat="server" Label="Map Type Control Position" />
                <f:DropDownList ID="cboMapTypeControlStyle" runat="server" Label="Map Type Control Style" />
                <f:CheckBox ID="chkEnableOverviewMapControl" runat="server" Label="Enable Overview Map Control" />
                <f:CheckBox ID="chkOverviewMapControlOpen" runat="server" Label="Overview Map Control Open" />
                <f:CheckBox ID="chkEnablePanControl" runat="server" Label="Enable Pan Control" />
                <f:DropDownList ID="cboPanControlPosition" runat="server" Label="Pan Control Position" />
                <f:CheckBox ID="chkEnableReverseGeocoding" runat="server" Label="Enable Reverse Geocoding" />
                <f:CheckBox ID="chkEnableRotateControl" runat="server" Label="Enable Rotate Control" />
                <f:DropDownList ID="cboRotateControlPosition" runat="server" Label="Rotate Control Position" />
                <f:CheckBox ID="chkEnableScaleControl" runat="server" Label="Enable Scale Control" />
                <f:DropDownList ID="cboScaleControlPosition" runat="server" Label="Scale Control Position" />
                <f:DropDownList ID="cboScaleControlStype" runat="server" Label="Scale Control Style" />
                <f:CheckBox ID="chkEnableScrollWheelZoom" runat="server" Label="Enable Scroll Wheel Zoom" />
                <f:CheckBox ID="chkEnableStreetViewControl" runat="server" Label="Enable Street View Control" />
                <f:DropDownList ID="cboStreetViewPosition" runat="server" Label="Street View Position" />
                <f:CheckBox ID="chkEnableZoomControl" runat="server" Label="Enable Zoom Control" />
                <f:DropDownList ID="cboZoomControlPosition" runat="server" Label="Zoom Control Position" />
                <f:DropDownList ID="cboZoomControlStyle" runat="server" Label="Zoom Control Style" />
                <f:DropDownList ID="cboNavigationControlPosition" runat="server" Label="Navigation Control Position" />
                <f:DropDownList ID="cboNavigationControlStyle" runat="server" Label="Navigation Control Style" />
                <f:CheckBox ID="chkIsSensor" runat="server" Label="Is Sensor" />
                <f:TextBox ID="txtBKey" runat="server" Label="Key" />
                <f:CheckBox ID="chkShowTraffic" runat="server" Label="Show Traffic" />
                <f:TextBox ID="txtBTilt" runat="server" Label="Tilt" />
                <f:TextBox ID="txtBZoom" runat="server" Label="Zoom" />
                <f:TextBox ID="txtBAPIVersion" runat="server" Label="API Version" />
                <f:TextBox ID="txtBLatitude" runat="server" Label="Latitude" />
                <f:TextBox ID="txtBLongitude" runat="server" Label="Longitude" />
            </f:Form>
            <f:Toolbar ID="tblBottom" runat="server"></f:Toolbar>
        </f:Region>
    </f:RegionPanel>
</asp:Content>
