<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="Default.aspx.vb" Inherits="ReportShow.Default" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>TheReporter</title></head>
<body>
    <form id="form1" runat="server">
        <f:PageManager ID="PageManager1" runat="server" />
    </form>
</body>
</html>
