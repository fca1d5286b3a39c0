<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="frmOfficeViewer.aspx.vb" Inherits="ReportShow.frmOfficeViewer" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Report</title>
</head>
<body>
    <form id="form1" runat="server">
        <f:PageManager ID="PageManager1" runat="server" />
        <f:RegionPanel ID="RegionPanel1" runat="server">
            <f:Region ID="regCenter" runat="server" Position="Center" ShowHeader="false">
                <f:Panel ID="Viewer" runat="server" ShowHeader="false">
                </f:Panel>
            </f:Region>
        </f:RegionPanel>
    </form>
</body>
</html>
