<%@ Page Language="C#" MasterPageFile="~/main.Master" AutoEventWireup="false" CodeBehind="frmPeople.aspx.vb" Inherits="ReportShow.frmPeople" %>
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
        <f:Region ID="regLeft" runat="server" Title="People" Position="Left" Width="620">
            <f:Toolbar ID="tblLeft" runat="server"></f:Toolbar>
            <f:Grid ID="grdViews" runat="server"></f:Grid>
        </f:Region>
        <f:Region ID="regCenter" runat="server" Title="People" Position="Center">
            <f:Toolbar ID="tblCenter" runat="server"></f:Toolbar>
            <f:Form ID="SimpleForm1" runat="server">
                <f:TextBox ID="txtBID" runat="server" Label="ID" />
                <f:TextBox ID="txtBTitle" runat="server" Label="Title" />
                <f:TextBox ID="txtBFirstName" runat="server" Label="First Name" />
                <f:TextBox ID="txtBLastName" runat="server" Label="Last Name" />
                <f:TextBox ID="txtBRole" runat="server" Label="Role" />
                <f:TextBox ID="txtBInstitution" runat="server" Label="Institution" />
                <f:TextBox ID="txtBEmail" runat="server" Label="Email" />
                <f:TextBox ID="txtBTelephone" runat="server" Label="Telephone" />
                <f:TextBox ID="txtBMobileNo" runat="server" Label="Mobile No" />
                <f:TextBox ID="txtBFaxNo" runat="server" Label="Fax No" />
                <f:Image ID="imgFaceImage" runat="server" Width="96" Height="96" />
                <f:FileUpload ID="fileUFaceFile" runat="server" Label="Face Image" ButtonText="Browse..." />
                <f:TextBox ID="txtBWebsite" runat="server" Label="Website" />
                <f:TextBox ID="txtBRatePerHour" runat="server" Label="Rate per Hour" />
                <f:TextBox ID="txtBOvertimeRatePerHour" runat="server" Label="Overtime Rate per Hour" />
                <f:TextArea ID="txtAQualifications" runat="server" Label="Qualifications" />
                <f:TextArea ID="txtASkills" runat="server" Label="Skills" />
                <f:CheckBox ID="chkSendNotifications" runat="server" Label="Send Notifications" />
                <f:TextBox ID="txtBFullName" runat="server" Label="Full Name" Required="true" ShowRedStar="true" />
            </f:Form>
            <f:Toolbar ID="tblBottom" runat="server"></f:Toolbar>
        </f:Region>
    </f:RegionPanel>
</asp:Content>
