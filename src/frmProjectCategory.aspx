<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="frmProjectCategory.aspx.vb" Inherits="ReportShow.frmProjectCategory" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Project Category</title>
</head>
<body>
    <form id="form1" runat="server">
        <f:PageManager ID="PageManager1" runat="server" />
        <f:Window ID="frmComment" runat="server" Title="Add a Comment" Width="420" Hidden="true">
            <f:Toolbar ID="tblComment" runat="server">
                <f:ToolbarFill ID="ToolbarFill1" runat="server" />
            </f:Toolbar>
            <f:TextArea ID="txtAddComment" runat="server" Label="Comment" Height="120" />
        </f:Window>
        <f:RegionPanel ID="RegionPanel1" runat="server">
            <f:Region ID="regLeft" runat="server" Title="Project Category" Position="Left" Width="520">
                <f:Toolbar ID="tblLeft" runat="server"></f:Toolbar>
                <f:Grid ID="grdViews" runat="server"></f:Grid>
            </f:Region>
            <f:Region ID="regCenter" runat="server" Title="Project Category" Position="Center">
                <f:Toolbar ID="tblCenter" runat="server"></f:Toolbar>
                <f:Form ID="SimpleForm1" runat="server">
                    <f:TextBox ID="txtBID" runat="server" Label="ID" />
                    <f:TextBox ID="txtBDescription" runat="server" Label="Description" Required="true" ShowRedStar="true" />
                    <f:TextBox ID="txtBAliasName" runat="server" Label="Alias Name" />
                    <f:DropDownList ID="cboColor" runat="server" Label="Colour" />
                    <f:TextBox ID="txtColorIndex" runat="server" Label="Colour Index" />
                    <f:TextBox ID="txtBTemplateFile" runat="server" Label="Template File" />
                    <f:DropDownList ID="cboAliasColor" runat="server" Label="Alias Colour" />
                    <f:FileUpload ID="fileUTemplateFile" runat="server" Label="Template" ButtonText="Browse..." AutoPostBack="true" />
                    <f:Panel ID="Viewer" runat="server" Title="Template Preview" Height="300" EnableIFrame="true"></f:Panel>
                </f:Form>
                <f:Toolbar ID="tblBottom" runat="server"></f:Toolbar>
            </f:Region>
        </f:RegionPanel>
    </form>
</body>
</html>
