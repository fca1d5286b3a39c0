<%@ Page Language="C#" MasterPageFile="~/main.Master" AutoEventWireup="false" CodeBehind="frmUsers.aspx.vb" Inherits="ReportShow.frmUsers" %>
<asp:Content ID="Content1" ContentPlaceHolderID="head" runat="server">
</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <f:PageManager ID="PageManager1" runat="server" />
    <f:RegionPanel ID="RegionPanel1" runat="server">
        <f:Region ID="regLeft" runat="server" Title="Users" Position="Left" Width="520">
            <f:Toolbar ID="tblLeft" runat="server"></f:Toolbar>
            <f:Grid ID="grdViews" runat="server"></f:Grid>
        </f:Region>
        <f:Region ID="regCenter" runat="server" Title="Users" Position="Center">
            <f:Toolbar ID="tblCenter" runat="server"></f:Toolbar>
            <f:Form ID="SimpleForm1" runat="server">
                <f:TextBox ID="txtBID" runat="server" Label="ID" />
                <f:TextBox ID="txtBUserName" runat="server" Label="User Name" Required="true" ShowRedStar="true" />
                <f:TextBox ID="txtBPassword" runat="server" Label="Password" />
                <f:DatePicker ID="dpkPasswordExpiry" runat="server" Label="Password Expiry" />
                <f:TextBox ID="txtBFirstName" runat="server" Label="First Name" />
                <f:TextBox ID="txtBLastName" runat="server" Label="Last Name" />
                <f:TextBox ID="txtBFullName" runat="server" Label="Full Name" />
                <f:TextBox ID="txtBGroupID" runat="server" Label="Group ID" />
                <f:DropDownList ID="cboGroupName" runat="server" Label="Group Name" />
                <f:TextBox ID="txtBTelephone" runat="server" Label="Telephone" />
                <f:TextBox ID="txtBEmailAddress" runat="server" Label="Email Address" />
                <f:CheckBox ID="chkActive" runat="server" Label="Active" />
                <f:TextBox ID="txtBPreviousPasswords" runat="server" Label="Previous Passwords" />
                <f:TextBox ID="txtBRegistrationNo" runat="server" Label="Registration No" />
            </f:Form>
        </f:Region>
    </f:RegionPanel>
</asp:Content>
