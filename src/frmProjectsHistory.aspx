<%@ Page Language="C#" MasterPageFile="~/main.Master" AutoEventWireup="false" CodeBehind="frmProjectsHistory.aspx.vb" Inherits="ReportShow.frmProjectsHistory" %>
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
    <f:Window ID="frmImport" runat="server" Title="Import Monthly Values" Width="460" Hidden="true">
        <f:Toolbar ID="tblImport" runat="server"></f:Toolbar>
        <f:Form ID="frmImport1" runat="server">
            <f:DropDownList ID="cboImportItem" runat="server" Label="Item" Required="true" ShowRedStar="true" />
            <f:FileUpload ID="fuFile" runat="server" Label="File" ButtonText="Browse..." />
        </f:Form>
    </f:Window>
    <f:Window ID="wndEasyCapture" runat="server" Title="Easy Capture" Width="460" Hidden="true">
        <f:Toolbar ID="tblEasyCapture" runat="server">
            <f:ToolbarFill ID="tblFillEasyCapture" runat="server" />
        </f:Toolbar>
        <f:Form ID="frmEasyCapture" runat="server">
            <f:TextBox ID="txtProjectID" runat="server" Label="Project ID" Readonly="true" />
            <f:TextBox ID="txtProjectName" runat="server" Label="Project" Readonly="true" />
            <f:TextBox ID="txtReportingDate" runat="server" Label="Reporting Date" Readonly="true" />
            <f:DropDownList ID="cboItem" runat="server" Label="Item" AutoPostBack="true" Required="true" ShowRedStar="true" />
            <f:TextArea ID="txtValues" runat="server" Label="Values" Height="260" />
        </f:Form>
    </f:Window>
    <f:RegionPanel ID="RegionPanel1" runat="server">
        <f:Region ID="rgnLeft" runat="server" Title="Projects" Position="Left" Width="300">
            <f:Tree ID="treeProjects" runat="server"></f:Tree>
        </f:Region>
        <f:Region ID="rgnCenter" runat="server" Title="History" Position="Center">
            <f:Toolbar ID="tblHistory" runat="server"></f:Toolbar>
            <f:Panel ID="pnlProject" runat="server" ShowHeader="false">
                <f:Panel ID="pnlDescription" runat="server" Title="Budget" style="display:inline-block;vertical-align:top">
                    <f:SimpleForm ID="SimpleForm2" runat="server">
                        <f:TextBox ID="txtBudBal" runat="server" Label="Balance" Width="75" />
                        <f:TextBox ID="txtBudJan" runat="server" Label="Jan" Width="75" />
                        <f:TextBox ID="txtBudFeb" runat="server" Label="Feb" Width="75" />
                        <f:TextBox ID="txtBudMar" runat="server" Label="Mar" Width="75" />
                        <f:TextBox ID="txtBudApr" runat="server" Label="Apr" Width="75" />
                        <f:TextBox ID="txtBudMay" runat="server" Label="May" Width="75" />
                        <f:TextBox ID="txtBudJun" runat="server" Label="Jun" Width="75" />
                        <f:TextBox ID="txtBudJul" runat="server" Label="Jul" Width="75" />
                        <f:TextBox ID="txtBudAug" runat="server" Label="Aug" Width="75" />
                        <f:TextBox ID="txtBudSep" runat="server" Label="Sep" Width="75" />
                        <f:TextBox ID="txtBudOct" runat="server" Label="Oct" Width="75" />
                        <f:TextBox ID="txtBudNov" runat="server" Label="Nov" Width="75" />
                        <f:TextBox ID="txtBudDec" runat="server" Label="Dec" Width="75" />
                    </f:SimpleForm>
                </f:Panel>
                <f:Panel ID="Panel5" runat="server" Title="Accumulated Expenditure" style="display:inline-block;vertical-align:top">
                    <f:SimpleForm ID="SimpleForm7" runat="server">
                        <f:TextBox ID="txtAccExpBal" runat="server" Label="Balance" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtAccExpJan" runat="server" Label="Jan" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtAccExpFeb" runat="server" Label="Feb" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtAccExpMar" runat="server" Label="Mar" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtAccExpApr" runat="server" Label="Apr" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtAccExpMay" runat="server" Label="May" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtAccExpJun" runat="server" Label="Jun" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtAccExpJul" runat="server" Label="Jul" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtAccExpAug" runat="server" Label="Aug" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtAccExpSep" runat="server" Label="Sep" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtAccExpOct" runat="server" Label="Oct" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtAccExpNov" runat="server" Label="Nov" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtAccExpDec" runat="server" Label="Dec" ShowLabel="false" Width="75" />
                    </f:SimpleForm>
                </f:Panel>
                <f:Panel ID="Panel6" runat="server" Title="% Expenditure" style="display:inline-block;vertical-align:top">
                    <f:SimpleForm ID="SimpleForm8" runat="server">
                        <f:TextBox ID="txtPercExpBal" runat="server" Label="Balance" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtPercExpJan" runat="server" Label="Jan" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtPercExpFeb" runat="server" Label="Feb" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtPercExpMar" runat="server" Label="Mar" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtPercExpApr" runat="server" Label="Apr" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtPercExpMay" runat="server" Label="May" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtPercExpJun" runat="server" Label="Jun" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtPercExpJul" runat="server" Label="Jul" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtPercExpAug" runat="server" Label="Aug" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtPercExpSep" runat="server" Label="Sep" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtPercExpOct" runat="server" Label="Oct" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtPercExpNov" runat="server" Label="Nov" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtPercExpDec" runat="server" Label="Dec" ShowLabel="false" Width="75" />
                    </f:SimpleForm>
                </f:Panel>
                <f:Panel ID="Panel2" runat="server" Title="Actual Expenditure" style="display:inline-block;vertical-align:top">
                    <f:SimpleForm ID="SimpleForm4" runat="server">
                        <f:TextBox ID="txtActExpBal" runat="server" Label="Balance" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActExpJan" runat="server" Label="Jan" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActExpFeb" runat="server" Label="Feb" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActExpMar" runat="server" Label="Mar" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActExpApr" runat="server" Label="Apr" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActExpMay" runat="server" Label="May" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActExpJun" runat="server" Label="Jun" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActExpJul" runat="server" Label="Jul" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActExpAug" runat="server" Label="Aug" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActExpSep" runat="server" Label="Sep" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActExpOct" runat="server" Label="Oct" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActExpNov" runat="server" Label="Nov" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActExpDec" runat="server" Label="Dec" ShowLabel="false" Width="75" />
                    </f:SimpleForm>
                </f:Panel>
                <f:Panel ID="Panel1" runat="server" Title="Planned Expenditure" style="display:inline-block;vertical-align:top">
                    <f:SimpleForm ID="SimpleForm3" runat="server">
                        <f:TextBox ID="txtProjExpBal" runat="server" Label="Balance" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjExpJan" runat="server" Label="Jan" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjExpFeb" runat="server" Label="Feb" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjExpMar" runat="server" Label="Mar" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjExpApr" runat="server" Label="Apr" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjExpMay" runat="server" Label="May" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjExpJun" runat="server" Label="Jun" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjExpJul" runat="server" Label="Jul" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjExpAug" runat="server" Label="Aug" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjExpSep" runat="server" Label="Sep" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjExpOct" runat="server" Label="Oct" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjExpNov" runat="server" Label="Nov" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjExpDec" runat="server" Label="Dec" ShowLabel="false" Width="75" />
                    </f:SimpleForm>
                </f:Panel>
                <f:Panel ID="Panel4" runat="server" Title="Actual % Progress" style="display:inline-block;vertical-align:top">
                    <f:SimpleForm ID="SimpleForm6" runat="server">
                        <f:TextBox ID="txtActPercBal" runat="server" Label="Balance" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActPercJan" runat="server" Label="Jan" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActPercFeb" runat="server" Label="Feb" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActPercMar" runat="server" Label="Mar" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActPercApr" runat="server" Label="Apr" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActPercMay" runat="server" Label="May" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActPercJun" runat="server" Label="Jun" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActPercJul" runat="server" Label="Jul" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActPercAug" runat="server" Label="Aug" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActPercSep" runat="server" Label="Sep" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActPercOct" runat="server" Label="Oct" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActPercNov" runat="server" Label="Nov" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtActPercDec" runat="server" Label="Dec" ShowLabel="false" Width="75" />
                    </f:SimpleForm>
                </f:Panel>
                <f:Panel ID="Panel3" runat="server" Title="Planned % Progress" style="display:inline-block;vertical-align:top">
                    <f:SimpleForm ID="SimpleForm5" runat="server">
                        <f:TextBox ID="txtProjPercBal" runat="server" Label="Balance" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjPercJan" runat="server" Label="Jan" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjPercFeb" runat="server" Label="Feb" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjPercMar" runat="server" Label="Mar" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjPercApr" runat="server" Label="Apr" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjPercMay" runat="server" Label="May" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjPercJun" runat="server" Label="Jun" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjPercJul" runat="server" Label="Jul" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjPercAug" runat="server" Label="Aug" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjPercSep" runat="server" Label="Sep" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjPercOct" runat="server" Label="Oct" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjPercNov" runat="server" Label="Nov" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtProjPercDec" runat="server" Label="Dec" ShowLabel="false" Width="75" />
                    </f:SimpleForm>
                </f:Panel>
                <f:Panel ID="Panel7" runat="server" Title="Expected % Progress" style="display:inline-block;vertical-align:top">
                    <f:SimpleForm ID="SimpleForm9" runat="server">
                        <f:TextBox ID="txtExpPercBal" runat="server" Label="Balance" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtExpPercJan" runat="server" Label="Jan" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtExpPercFeb" runat="server" Label="Feb" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtExpPercMar" runat="server" Label="Mar" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtExpPercApr" runat="server" Label="Apr" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtExpPercMay" runat="server" Label="May" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtExpPercJun" runat="server" Label="Jun" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtExpPercJul" runat="server" Label="Jul" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtExpPercAug" runat="server" Label="Aug" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtExpPercSep" runat="server" Label="Sep" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtExpPercOct" runat="server" Label="Oct" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtExpPercNov" runat="server" Label="Nov" ShowLabel="false" Width="75" />
                        <f:TextBox ID="txtExpPercDec" runat="server" Label="Dec" ShowLabel="false" Width="75" />
                    </f:SimpleForm>
                </f:Panel>
            </f:Panel>
        </f:Region>
    </f:RegionPanel>
</asp:Content>
