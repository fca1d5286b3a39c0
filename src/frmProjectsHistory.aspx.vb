' Shows and edits the per-month history figures of a project chosen in a
' portfolio/workstream/project/history tree. Clicking a tree node stores its names and IDs with
' SetParameter. A history node also calls Read, which splits each of the project's eight per-month
' strings into thirteen text boxes: a balance, then January to December. Save packs the boxes back
' in the same order after AccumulateExpenditure has recomputed the derived rows, then writes the
' project and a history entry. Side windows handle comments, likes, easy capture of one series as
' one value per line, and file import. State passes between postbacks through
' GetParameter/SetParameter and ReadSetting/SaveSetting. For example, the "action" setting that
' Read stores as "edit" makes Save mark the project as not new.
Imports Kimmo
Imports Kimmo.clsDL
Imports Kimmo.SQLCompact
Imports FineUI
Imports Kimmo.clsFineUI
Imports Kimmo.WebSite
Imports Kimmo.DatesAndTime
Imports Kimmo.Files

Public Class frmProjectsHistory
    Inherits System.Web.UI.Page

    Private StrID As String
    ''' <summary>
    ''' Set from the lowercased "action" setting at the start of Save. Only the value "edit" changes
    ''' what Save does.
    ''' </summary>
    Private StrAction As String
    Private StrSearchFor As String

    ''' <summary>
    ''' Runs on every request. The tree and the popup visibility are set up on the first load only.
    ''' The toolbar buttons are rebuilt on every request, because the Handles clauses below can only
    ''' fire for buttons that exist when the postback is processed, and assigning them to these
    ''' fields is what connects those handlers.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim strPortfolio As String = ""

        Const strDefaultFilter As String = ""

        If Not IsPostBack Then
            ' Reads the portfolio stored under "Portfolio", which treeProjects_NodeCommand also
            ' sets. After an import redirects back to this page, the tree is therefore rebuilt for
            ' the portfolio last selected.
            strPortfolio = GetParameter("Portfolio")
            clsProjects.TreeLoad(strPortfolio, treeProjects, True, True, strDefaultFilter, True, False)

            ' These four settings are cleared only on a first load. None of them is read elsewhere
            ' on this page.
            ClearSetting("Projects")
            ClearSetting("ProjectPos")
            ClearSetting("ProjectCount")
            ClearSetting("Workstream")

            ' All three popups start hidden. From then on their visibility is set only by the
            ' button handlers below.
            frmComment.Hidden = True
            wndEasyCapture.Hidden = True
            frmImport.Hidden = True
        End If

        clsFineUI.ToolBar.AddFill(tblImport)
        cmdApplyUpload = clsFineUI.ToolBar.AddButton(tblImport, "cmdApplyUpload", "Upload", Icon.Accept, "", "Upload File", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        cmdCancelUpload = clsFineUI.ToolBar.AddButton(tblImport, "cmdCancelUpload", "Cancel", Icon.Cancel, "", "Cancel upload", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        cmdApplyComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdApplyComment", "Add Comment", Icon.Accept, "", "Add a comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        cmdCancelComment = clsFineUI.ToolBar.AddButton(tblComment, "cmdCancelComment", "Cancel", Icon.Cancel, "", "Cancel the comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btSaveEasyCapture = clsFineUI.ToolBar.AddButton(tblEasyCapture, "btSaveEasyCapture", "Apply", Icon.Accept, "", "Apply values", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        ' Makes the Apply button validate frmEasyCapture on the client before it posts back, so an
        ' invalid capture form never reaches btSaveEasyCapture_Click.
        btSaveEasyCapture.ValidateForms = New String() {"frmEasyCapture"}
        btCancelEasyCapture = clsFineUI.ToolBar.AddButton(tblEasyCapture, "btCancelEasyCapture", "Cancel", Icon.Cancel, "", "Cancel easy capture", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)

        ' The label lists thirteen lines (Balance, then Jan to Dec), one beside each line of
        ' txtValues. cboItem_SelectedIndexChanged fills and btSaveEasyCapture_Click reads one
        ' value per line, in that order.
        txtValues.Label = MvFromItems("<br>", New String() {"Balance", "Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"})

        btBudget = clsFineUI.ToolBar.AddButton(tblHistory, "btBudget", "Budget", Icon.None, "~/images/moneyt.gif", "Get budget from project details", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btExpenditure = clsFineUI.ToolBar.AddButton(tblHistory, "btExpenditure", "Expenditure", Icon.None, "~/images/expenditure.gif", "Get expenditure from invoices captured", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btSave = clsFineUI.ToolBar.AddButton(tblHistory, "buttSave", "Save", Icon.None, "~/images/save16.gif", "Save history record", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btRestore = clsFineUI.ToolBar.AddButton(tblHistory, "btRestore", "Restore", Icon.None, "~/images/restore.gif", "Restore history record to project", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btEasyCapture = clsFineUI.ToolBar.AddButton(tblHistory, "btEasyCapture", "Easy Capture", Icon.ApplicationFormAdd, "", "Easy Capture Item Values", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btExcel = clsFineUI.ToolBar.AddButton(tblHistory, "btExcel", "Excel", Icon.None, "~/images/excel16.gif", "Export history grid to excel", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        ' Leaves the Excel button enabled while its postback runs, instead of the button's usual
        ' disabling during postback.
        btExcel.DisableControlBeforePostBack = False
        btUpload = clsFineUI.ToolBar.AddButton(tblHistory, "btUpload", "Upload", Icon.FolderUp, "", "Upload file", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btLike = clsFineUI.ToolBar.AddButton(tblHistory, "btLike", "", Icon.None, "~/images/like.gif", "I like", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)
        btComment = clsFineUI.ToolBar.AddButton(tblHistory, "btComment", "", Icon.None, "~/images/commentt16.gif", "Add a comment", "", "", IconAlign.Left, ButtonSize.Small, ArrowAlign.Right)

    End Sub

    Private Sub cmdCancelComment_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelComment.Click
        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' Records a like against the current history ID under "Projects_History", named by the project
    ''' alone. The comment path below names records as project\history instead.
    ''' </summary>
    Private Sub btLike_Click(sender As Object, e As EventArgs) Handles btLike.Click
        Dim strRecordName As String = GetParameter("Project")
        Dim strRecordID As String = GetParameter("HistoryID")
        clsLikes.Likes(strRecordID, ";", "Projects_History", strRecordName, 0, "")
    End Sub

    ''' <summary>
    ''' Needs btComment_Click to have run first, because the record ID and name come from the
    ''' settings it saved rather than from the current parameters. Val stops at the first
    ''' non-numeric character, so an ID of "12x" becomes 12 and an empty ID becomes 0.
    ''' </summary>
    Private Sub cmdApplyComment_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdApplyComment.Click
        Dim strRecordID As String = ReadSetting("RecordID")
        Dim strRecordName As String = ReadSetting("RecordName")
        clsComments.Comments(txtAddComment.Text, "Projects_History", CInt(Val(strRecordID)), strRecordName, 0, "")
        frmComment.Hidden = True
    End Sub

    ''' <summary>
    ''' Stores the history ID and a combined name in settings, then shows the comment form. For
    ''' project "Road" and history "Q1" the name is "Road\Q1". cmdApplyComment_Click reads both
    ''' settings back when the comment is applied.
    ''' </summary>
    Private Sub btComment_Click(sender As Object, e As EventArgs) Handles btComment.Click
        Dim strProject As String
        Dim strRecordID As String = GetParameter("HistoryID")
        Dim strRecordName As String = GetParameter("HistoryName")
        strProject = GetParameter("Project")
        SaveSetting("RecordID", strRecordID)
        SaveSetting("RecordName", strProject & "\" & strRecordName)
        frmComment.Hidden = False
    End Sub

    ''' <summary>
    ''' Joins the budget boxes in the order balance, Jan to Dec, with VM between them. MvBudgetSplit
    ''' maps the items back to the boxes by position, so the two orders must stay identical, or
    ''' months would shift on the next save.
    ''' </summary>
    Private Function MvBudget() As String
        MvBudget = MvFromItems(VM, New String() {txtBudBal.Text, txtBudJan.Text, txtBudFeb.Text, txtBudMar.Text, txtBudApr.Text, _
            txtBudMay.Text, txtBudJun.Text, txtBudJul.Text, txtBudAug.Text, txtBudSep.Text, txtBudOct.Text, txtBudNov.Text, txtBudDec.Text})

    End Function

    ''' <summary>
    ''' Reverses MvBudget. ReDim Preserve to index 12 always leaves exactly thirteen slots. A short
    ''' string such as "100" VM "50" fills only Items(0) and Items(1) and leaves Items(2) to
    ''' Items(12) as Nothing. Items beyond the thirteenth are cut off. An empty string splits to one
    ''' empty item.
    ''' </summary>
    Private Sub MvBudgetSplit(ByVal strValue As String)
        Dim Items As String() = {}

        Items = Split(strValue, VM)
        ReDim Preserve Items(12)
        txtBudBal.Text = MakeMoney(Items(0), False)
        txtBudJan.Text = MakeMoney(Items(1), False)
        txtBudFeb.Text = MakeMoney(Items(2), False)
        txtBudMar.Text = MakeMoney(Items(3), False)
        txtBudApr.Text = MakeMoney(Items(4), False)
        txtBudMay.Text = MakeMoney(Items(5), False)
        txtBudJun.Text = MakeMoney(Items(6), False)
        txtBudJul.Text = MakeMoney(Items(7), False)
        txtBudAug.Text = MakeMoney(Items(8), False)
        txtBudSep.Text = MakeMoney(Items(9), False)
        txtBudOct.Text = MakeMoney(Items(10), False)
        txtBudNov.Text = MakeMoney(Items(11), False)
        txtBudDec.Text = MakeMoney(Items(12), False)

    End Sub

    ''' <summary>
    ''' Same positional packing as MvBudget, for the planned-expenditure boxes.
    ''' </summary>
    Private Function MvPlannedExpenditure() As String
        MvPlannedExpenditure = MvFromItems(VM, New String() {txtProjExpBal.Text, txtProjExpJan.Text, txtProjExpFeb.Text, txtProjExpMar.Text, _
        txtProjExpApr.Text, txtProjExpMay.Text, txtProjExpJun.Text, txtProjExpJul.Text, txtProjExpAug.Text, _
        txtProjExpSep.Text, txtProjExpOct.Text, txtProjExpNov.Text, txtProjExpDec.Text})

    End Function

    ''' <summary>
    ''' Same thirteen-slot split as MvBudgetSplit. Items(0) is the balance and Items(1) to Items(12)
    ''' are January to December.
    ''' </summary>
    Private Sub MvPlannedExpenditureSplit(ByVal strValue As String)
        Dim Items As String() = {}

        Items = Split(strValue, VM)
        ReDim Preserve Items(12)
        txtProjExpBal.Text = MakeMoney(Items(0), False)
        txtProjExpJan.Text = MakeMoney(Items(1), False)
        txtProjExpFeb.Text = MakeMoney(Items(2), False)
        txtProjExpMar.Text = MakeMoney(Items(3), False)
        txtProjExpApr.Text = MakeMoney(Items(4), False)
        txtProjExpMay.Text = MakeMoney(Items(5), False)
        txtProjExpJun.Text = MakeMoney(Items(6), False)
        txtProjExpJul.Text = MakeMoney(Items(7), False)
        txtProjExpAug.Text = MakeMoney(Items(8), False)
        txtProjExpSep.Text = MakeMoney(Items(9), False)
        txtProjExpOct.Text = MakeMoney(Items(10), False)
        txtProjExpNov.Text = MakeMoney(Items(11), False)
        txtProjExpDec.Text = MakeMoney(Items(12), False)

    End Sub

    ''' <summary>
    ''' Packs the actual-expenditure boxes. AccumulateExpenditure derives the accumulated and
    ''' percentage rows from these values.
    ''' </summary>
    Private Function MvActualExpenditure() As String
        MvActualExpenditure = MvFromItems(VM, New String() {txtActExpBal.Text, txtActExpJan.Text, txtActExpFeb.Text, txtActExpMar.Text, txtActExpApr.Text, _
            txtActExpMay.Text, txtActExpJun.Text, txtActExpJul.Text, txtActExpAug.Text, txtActExpSep.Text, txtActExpOct.Text, txtActExpNov.Text, _
            txtActExpDec.Text})

    End Function

    ''' <summary>
    ''' Loads the actual-expenditure boxes by position, with the same padding and truncation to
    ''' thirteen items as the other split routines.
    ''' </summary>
    Private Sub MvActualExpenditureSplit(ByVal strValue As String)
        Dim Items As String() = {}

        Items = Split(strValue, VM)
        ReDim Preserve Items(12)
        txtActExpBal.Text = MakeMoney(Items(0), False)
        txtActExpJan.Text = MakeMoney(Items(1), False)
        txtActExpFeb.Text = MakeMoney(Items(2), False)
        txtActExpMar.Text = MakeMoney(Items(3), False)
        txtActExpApr.Text = MakeMoney(Items(4), False)
        txtActExpMay.Text = MakeMoney(Items(5), False)
        txtActExpJun.Text = MakeMoney(Items(6), False)
        txtActExpJul.Text = MakeMoney(Items(7), False)
        txtActExpAug.Text = MakeMoney(Items(8), False)
        txtActExpSep.Text = MakeMoney(Items(9), False)
        txtActExpOct.Text = MakeMoney(Items(10), False)
        txtActExpNov.Text = MakeMoney(Items(11), False)
        txtActExpDec.Text = MakeMoney(Items(12), False)

    End Sub

    ''' <summary>
    ''' Packs the accumulated-expenditure boxes. Save calls AccumulateExpenditure first, so the
    ''' values packed here are recomputed from actual expenditure and are never the ones typed.
    ''' </summary>
    Private Function MvAccumulatedExpenditure() As String
        MvAccumulatedExpenditure = MvFromItems(VM, New String() {txtAccExpBal.Text, txtAccExpJan.Text, txtAccExpFeb.Text, txtAccExpMar.Text, _
            txtAccExpApr.Text, txtAccExpMay.Text, txtAccExpJun.Text, txtAccExpJul.Text, txtAccExpAug.Text, txtAccExpSep.Text, txtAccExpOct.Text, _
            txtAccExpNov.Text, txtAccExpDec.Text})

    End Function

    ''' <summary>
    ''' Loads the stored accumulated values. Any edits to these boxes are overwritten by
    ''' AccumulateExpenditure on the next Save.
    ''' </summary>
    Private Sub MvAccumulatedExpenditureSplit(ByVal strValue As String)
        Dim Items As String() = {}

        Items = Split(strValue, VM)
        ReDim Preserve Items(12)
        txtAccExpBal.Text = MakeMoney(Items(0), False)
        txtAccExpJan.Text = MakeMoney(Items(1), False)
        txtAccExpFeb.Text = MakeMoney(Items(2), False)
        txtAccExpMar.Text = MakeMoney(Items(3), False)
        txtAccExpApr.Text = MakeMoney(Items(4), False)
        txtAccExpMay.Text = MakeMoney(Items(5), False)
        txtAccExpJun.Text = MakeMoney(Items(6), False)
        txtAccExpJul.Text = MakeMoney(Items(7), False)
        txtAccExpAug.Text = MakeMoney(Items(8), False)
        txtAccExpSep.Text = MakeMoney(Items(9), False)
        txtAccExpOct.Text = MakeMoney(Items(10), False)
        txtAccExpNov.Text = MakeMoney(Items(11), False)
        txtAccExpDec.Text = MakeMoney(Items(12), False)

    End Sub

    ''' <summary>
    ''' Packs the percentage-expenditure boxes, which AccumulateExpenditure recomputes from
    ''' accumulated expenditure and budget before Save calls this.
    ''' </summary>
    Private Function MvPercentageExpenditure() As String
        MvPercentageExpenditure = MvFromItems(VM, New String() {txtPercExpBal.Text, txtPercExpJan.Text, txtPercExpFeb.Text, txtPercExpMar.Text, _
            txtPercExpApr.Text, txtPercExpMay.Text, txtPercExpJun.Text, txtPercExpJul.Text, txtPercExpAug.Text, txtPercExpSep.Text, _
            txtPercExpOct.Text, txtPercExpNov.Text, txtPercExpDec.Text})

    End Function

    ''' <summary>
    ''' Percentages pass through the same MakeMoney call as the amounts, so they are shown in the
    ''' same number format.
    ''' </summary>
    Private Sub MvPercentageExpenditureSplit(ByVal strValue As String)
        Dim Items As String() = {}

        Items = Split(strValue, VM)
        ReDim Preserve Items(12)
        txtPercExpBal.Text = MakeMoney(Items(0), False)
        txtPercExpJan.Text = MakeMoney(Items(1), False)
        txtPercExpFeb.Text = MakeMoney(Items(2), False)
        txtPercExpMar.Text = MakeMoney(Items(3), False)
        txtPercExpApr.Text = MakeMoney(Items(4), False)
        txtPercExpMay.Text = MakeMoney(Items(5), False)
        txtPercExpJun.Text = MakeMoney(Items(6), False)
        txtPercExpJul.Text = MakeMoney(Items(7), False)
        txtPercExpAug.Text = MakeMoney(Items(8), False)
        txtPercExpSep.Text = MakeMoney(Items(9), False)
        txtPercExpOct.Text = MakeMoney(Items(10), False)
        txtPercExpNov.Text = MakeMoney(Items(11), False)
        txtPercExpDec.Text = MakeMoney(Items(12), False)

    End Sub

    ''' <summary>
    ''' Packs the planned-progress boxes. Save also takes this string's last remaining item for
    ''' PlannedProgress.
    ''' </summary>
    Private Function MvPlannedProgress() As String
        MvPlannedProgress = MvFromItems(VM, New String() {txtProjPercBal.Text, txtProjPercJan.Text, txtProjPercFeb.Text, txtProjPercMar.Text, _
        txtProjPercApr.Text, txtProjPercMay.Text, txtProjPercJun.Text, txtProjPercJul.Text, txtProjPercAug.Text, txtProjPercSep.Text, _
        txtProjPercOct.Text, txtProjPercNov.Text, txtProjPercDec.Text})

    End Function

    ''' <summary>
    ''' Packs the expected-progress boxes in the same balance-then-months order.
    ''' </summary>
    Private Function MvExpectedProgress() As String
        MvExpectedProgress = MvFromItems(VM, New String() {txtExpPercBal.Text, txtExpPercJan.Text, txtExpPercFeb.Text, txtExpPercMar.Text,
            txtExpPercApr.Text, txtExpPercMay.Text, txtExpPercJun.Text, txtExpPercJul.Text, txtExpPercAug.Text, txtExpPercSep.Text,
            txtExpPercOct.Text, txtExpPercNov.Text, txtExpPercDec.Text})

    End Function

    ''' <summary>
    ''' Loads planned progress by position into the thirteen boxes, padded or truncated to thirteen
    ''' items.
    ''' </summary>
    Private Sub MvPlannedProgressSplit(ByVal strValue As String)
        Dim Items As String() = {}

        Items = Split(strValue, VM)
        ReDim Preserve Items(12)
        txtProjPercBal.Text = MakeMoney(Items(0), False)
        txtProjPercJan.Text = MakeMoney(Items(1), False)
        txtProjPercFeb.Text = MakeMoney(Items(2), False)
        txtProjPercMar.Text = MakeMoney(Items(3), False)
        txtProjPercApr.Text = MakeMoney(Items(4), False)
        txtProjPercMay.Text = MakeMoney(Items(5), False)
        txtProjPercJun.Text = MakeMoney(Items(6), False)
        txtProjPercJul.Text = MakeMoney(Items(7), False)
        txtProjPercAug.Text = MakeMoney(Items(8), False)
        txtProjPercSep.Text = MakeMoney(Items(9), False)
        txtProjPercOct.Text = MakeMoney(Items(10), False)
        txtProjPercNov.Text = MakeMoney(Items(11), False)
        txtProjPercDec.Text = MakeMoney(Items(12), False)

    End Sub

    ''' <summary>
    ''' Loads expected progress by position, in the same way as the other split routines.
    ''' </summary>
    Private Sub MvExpectedProgressSplit(ByVal StrValue As String)
        Dim Items As String() = {}

        Items = Split(StrValue, VM)
        ReDim Preserve Items(12)
        txtExpPercBal.Text = MakeMoney(Items(0), False)
        txtExpPercJan.Text = MakeMoney(Items(1), False)
        txtExpPercFeb.Text = MakeMoney(Items(2), False)
        txtExpPercMar.Text = MakeMoney(Items(3), False)
        txtExpPercApr.Text = MakeMoney(Items(4), False)
        txtExpPercMay.Text = MakeMoney(Items(5), False)
        txtExpPercJun.Text = MakeMoney(Items(6), False)
        txtExpPercJul.Text = MakeMoney(Items(7), False)
        txtExpPercAug.Text = MakeMoney(Items(8), False)
        txtExpPercSep.Text = MakeMoney(Items(9), False)
        txtExpPercOct.Text = MakeMoney(Items(10), False)
        txtExpPercNov.Text = MakeMoney(Items(11), False)
        txtExpPercDec.Text = MakeMoney(Items(12), False)

    End Sub

    ''' <summary>
    ''' Packs the actual-progress boxes. Save takes this string's last remaining item for
    ''' PercentageProgress.
    ''' </summary>
    Private Function MvActualProgress() As String
        MvActualProgress = MvFromItems(VM, New String() {txtActPercBal.Text, txtActPercJan.Text, txtActPercFeb.Text, txtActPercMar.Text, _
            txtActPercApr.Text, txtActPercMay.Text, txtActPercJun.Text, txtActPercJul.Text, txtActPercAug.Text, txtActPercSep.Text, _
            txtActPercOct.Text, txtActPercNov.Text, txtActPercDec.Text})

    End Function

    ''' <summary>
    ''' Loads actual progress by position into the thirteen boxes.
    ''' </summary>
    Private Sub MvActualProgressSplit(ByVal strValue As String)
        Dim Items As String() = {}

        Items = Split(strValue, VM)
        ReDim Preserve Items(12)
        txtActPercBal.Text = MakeMoney(Items(0), False)
        txtActPercJan.Text = MakeMoney(Items(1), False)
        txtActPercFeb.Text = MakeMoney(Items(2), False)
        txtActPercMar.Text = MakeMoney(Items(3), False)
        txtActPercApr.Text = MakeMoney(Items(4), False)
        txtActPercMay.Text = MakeMoney(Items(5), False)
        txtActPercJun.Text = MakeMoney(Items(6), False)
        txtActPercJul.Text = MakeMoney(Items(7), False)
        txtActPercAug.Text = MakeMoney(Items(8), False)
        txtActPercSep.Text = MakeMoney(Items(9), False)
        txtActPercOct.Text = MakeMoney(Items(10), False)
        txtActPercNov.Text = MakeMoney(Items(11), False)
        txtActPercDec.Text = MakeMoney(Items(12), False)

    End Sub

    ''' <summary>
    ''' Resets all 104 boxes (eight series of thirteen) to "0" and blanks the reporting date. Read
    ''' calls this first, so a series that is missing from the record, or a record that is never
    ''' read, shows zeros rather than values from an earlier selection.
    ''' </summary>
    Private Sub Clear()
        '--do budget
        txtBudBal.Text = "0"
        txtBudJan.Text = "0"
        txtBudFeb.Text = "0"
        txtBudMar.Text = "0"
        txtBudApr.Text = "0"
        txtBudMay.Text = "0"
        txtBudJun.Text = "0"
        txtBudJul.Text = "0"
        txtBudAug.Text = "0"
        txtBudSep.Text = "0"
        txtBudOct.Text = "0"
        txtBudNov.Text = "0"
        txtBudDec.Text = "0"

        '--planned expenditure
        txtProjExpBal.Text = "0"
        txtProjExpJan.Text = "0"
        txtProjExpFeb.Text = "0"
        txtProjExpMar.Text = "0"
        txtProjExpApr.Text = "0"
        txtProjExpMay.Text = "0"
        txtProjExpJun.Text = "0"
        txtProjExpJul.Text = "0"
        txtProjExpAug.Text = "0"
        txtProjExpSep.Text = "0"
        txtProjExpOct.Text = "0"
        txtProjExpNov.Text = "0"
        txtProjExpDec.Text = "0"

        '--actual expenditure
        txtActExpBal.Text = "0"
        txtActExpJan.Text = "0"
        txtActExpFeb.Text = "0"
        txtActExpMar.Text = "0"
        txtActExpApr.Text = "0"
        txtActExpMay.Text = "0"
        txtActExpJun.Text = "0"
        txtActExpJul.Text = "0"
        txtActExpAug.Text = "0"
        txtActExpSep.Text = "0"
        txtActExpOct.Text = "0"
        txtActExpNov.Text = "0"
        txtActExpDec.Text = "0"

        '--accumulated expenditure
        txtAccExpBal.Text = "0"
        txtAccExpJan.Text = "0"
        txtAccExpFeb.Text = "0"
        txtAccExpMar.Text = "0"
        txtAccExpApr.Text = "0"
        txtAccExpMay.Text = "0"
        txtAccExpJun.Text = "0"
        txtAccExpJul.Text = "0"
        txtAccExpAug.Text = "0"
        txtAccExpSep.Text = "0"
        txtAccExpOct.Text = "0"
        txtAccExpNov.Text = "0"
        txtAccExpDec.Text = "0"

        '--percentage expenditure
        txtPercExpBal.Text = "0"
        txtPercExpJan.Text = "0"
        txtPercExpFeb.Text = "0"
        txtPercExpMar.Text = "0"
        txtPercExpApr.Text = "0"
        txtPercExpMay.Text = "0"
        txtPercExpJun.Text = "0"
        txtPercExpJul.Text = "0"
        txtPercExpAug.Text = "0"
        txtPercExpSep.Text = "0"
        txtPercExpOct.Text = "0"
        txtPercExpNov.Text = "0"
        txtPercExpDec.Text = "0"

        '--planned progress
        txtProjPercBal.Text = "0"
        txtProjPercJan.Text = "0"
        txtProjPercFeb.Text = "0"
        txtProjPercMar.Text = "0"
        txtProjPercApr.Text = "0"
        txtProjPercMay.Text = "0"
        txtProjPercJun.Text = "0"
        txtProjPercJul.Text = "0"
        txtProjPercAug.Text = "0"
        txtProjPercSep.Text = "0"
        txtProjPercOct.Text = "0"
        txtProjPercNov.Text = "0"
        txtProjPercDec.Text = "0"

        '--actual progress
        txtActPercBal.Text = "0"
        txtActPercJan.Text = "0"
        txtActPercFeb.Text = "0"
        txtActPercMar.Text = "0"
        txtActPercApr.Text = "0"
        txtActPercMay.Text = "0"
        txtActPercJun.Text = "0"
        txtActPercJul.Text = "0"
        txtActPercAug.Text = "0"
        txtActPercSep.Text = "0"
        txtActPercOct.Text = "0"
        txtActPercNov.Text = "0"
        txtActPercDec.Text = "0"

        '--expected progress
        txtExpPercBal.Text = "0"
        txtExpPercJan.Text = "0"
        txtExpPercFeb.Text = "0"
        txtExpPercMar.Text = "0"
        txtExpPercApr.Text = "0"
        txtExpPercMay.Text = "0"
        txtExpPercJun.Text = "0"
        txtExpPercJul.Text = "0"
        txtExpPercAug.Text = "0"
        txtExpPercSep.Text = "0"
        txtExpPercOct.Text = "0"
        txtExpPercNov.Text = "0"
        txtExpPercDec.Text = "0"

        ' With the reporting date blank, a Save that runs before any Read stores no date (see the
        ' note in Save).
        SetParameter("ReportingDate", "")

    End Sub

    ''' <summary>
    ''' Every caller passes the project ID, so the project record is read, not the history row.
    ''' Settings "id" and "action" are written before the empty check, which means even an empty ID
    ''' leaves the page in "edit" mode for a later Save.
    ''' </summary>
    Private Sub Read(ByVal strRecordID As String)

        SaveSetting("id", strRecordID)
        SaveSetting("action", "edit")

        Clear()
        ' With no ID the boxes stay at the zeros set by Clear.
        If Len(strRecordID) = 0 Then
            Exit Sub
        End If

        Dim project As New clsProjects

        project.Read(strRecordID)
        With project
            ' The date goes in as text. Save and btEasyCapture_Click parse it back with
            ' IsDate/CDate.
            SetParameter("ReportingDate", .ReportingDate.ToString)
            MvBudgetSplit(.PerMonthBudget.ToString)
            MvPlannedExpenditureSplit(.PerMonthPlannedExpenditure.ToString)
            MvActualExpenditureSplit(.PerMonthActualExpenditure.ToString)
            MvAccumulatedExpenditureSplit(.PerMonthAccumulatedExpenditure.ToString)
            MvPercentageExpenditureSplit(.PerMonthPercentageExpenditure.ToString)
            MvPlannedProgressSplit(.PerMonthPlannedProgress.ToString)
            MvActualProgressSplit(.PerMonthActualProgress.ToString)
            MvExpectedProgressSplit(.PerMonthExpectedProgress.ToString)
        End With

    End Sub

    ''' <summary>
    ''' Order matters. AccumulateExpenditure runs first so the accumulated and percentage boxes
    ''' match the current actuals and budget before they are packed. The project is then saved, a
    ''' history entry is written from the same object, and the record can be read back. Every caller
    ''' on this page leaves bRead True.
    ''' </summary>
    Private Sub Save(Optional bRead As Boolean = True)

        Dim project As clsProjects
        Dim strHistoryID As String

        StrAction = LCase(ReadSetting("action"))
        strHistoryID = GetParameter("HistoryID")
        project = New clsProjects

        AccumulateExpenditure()

        With project
            ' When the action is anything other than "edit", IsNew keeps whatever value
            ' clsProjects starts with.
            If StrAction = "edit" Then
                .IsNew = False
            End If
            .ID = GetParameter("ProjectID")
            ' A ReportingDate that is not a date, such as the empty text that Clear leaves, is
            ' saved as no date.
            .ReportingDate = If(IsDate(GetParameter("ReportingDate")), CObj(CDate(GetParameter("ReportingDate"))), Nothing)
            ' ReportingYear is the four-digit year of ReportingDate converted with Val.
            .ReportingYear = Val(Format(.ReportingDate, "yyyy"))
            .PerMonthBudget = MvBudget()
            .PerMonthPlannedExpenditure = MvPlannedExpenditure()
            .PerMonthActualExpenditure = MvActualExpenditure()
            .PerMonthAccumulatedExpenditure = MvAccumulatedExpenditure()
            .PerMonthPercentageExpenditure = MvPercentageExpenditure()
            .PerMonthPlannedProgress = MvPlannedProgress()
            .PerMonthActualProgress = MvActualProgress()
            .PerMonthExpectedProgress = MvExpectedProgress()
            ' PercentageProgress and PlannedProgress take the last item left after MvRemoveNoMoney
            ' filters the series. Val turns an empty or non-numeric item into 0.
            .PercentageProgress = Val(MVLastItem(MvRemoveNoMoney(.PerMonthActualProgress, ""), VM))
            .PlannedProgress = Val(MVLastItem(MvRemoveNoMoney(.PerMonthPlannedProgress, ""), VM))
            ' The December boxes give the totals. Accumulated December is the balance plus all
            ' twelve actual months: a balance of 100 with 10 spent each month gives 220.
            .Budget = ProperAmount(txtBudDec.Text, False)
            .Expenditure = ProperAmount(txtAccExpDec.Text, False)

            .FieldsToUpdate = "ID,ReportingDate,ReportingYear,PerMonthBudget,PerMonthPlannedExpenditure,PerMonthActualExpenditure,PerMonthAccumulatedExpenditure,PerMonthPercentageExpenditure,PerMonthPlannedProgress,PerMonthActualProgress,PerMonthExpectedProgress,PercentageProgress,PlannedProgress,Budget,Expenditure,BudgetImage,PercentageImage,PercentageExpenditure"
            .DateFields = "ReportingDate"
            ' Save runs before SaveHistory on the same object, so the history entry gets exactly
            ' the values set above.
            .Save()
            .SaveHistory()
        End With

        project = Nothing

        ' Reading back replaces the typed text with the stored values formatted by MakeMoney.
        If bRead Then
            Read(GetParameter("ProjectID"))
        End If

    End Sub

    ''' <summary>
    ''' Copies the one budget figure from the project into all thirteen budget boxes. Nothing is
    ''' stored until Save runs.
    ''' </summary>
    Private Sub btBudget_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btBudget.Click
        Dim strBudget As String
        Dim ProjID As String

        ProjID = GetParameter("ProjectID")
        strBudget = clsProjects.BudgetByID(ProjID)
        txtBudBal.Text = MakeMoney(strBudget, False)
        txtBudJan.Text = MakeMoney(strBudget, False)
        txtBudFeb.Text = MakeMoney(strBudget, False)
        txtBudMar.Text = MakeMoney(strBudget, False)
        txtBudApr.Text = MakeMoney(strBudget, False)
        txtBudMay.Text = MakeMoney(strBudget, False)
        txtBudJun.Text = MakeMoney(strBudget, False)
        txtBudJul.Text = MakeMoney(strBudget, False)
        txtBudAug.Text = MakeMoney(strBudget, False)
        txtBudSep.Text = MakeMoney(strBudget, False)
        txtBudOct.Text = MakeMoney(strBudget, False)
        txtBudNov.Text = MakeMoney(strBudget, False)
        txtBudDec.Text = MakeMoney(strBudget, False)

    End Sub

    ''' <summary>
    ''' Builds running totals. Each month adds that month's actual spend to the previous month's
    ''' accumulated box, so these lines must run top to bottom. Actual balance 100, Jan 20, Feb 30
    ''' gives accumulated 100, 120, 150. Each percentage is accumulated divided by that month's
    ''' budget, times 100: accumulated 150 against a budget of 600 gives 25.
    ''' </summary>
    Private Sub AccumulateExpenditure()
        '----Accumulative Expenditure--------------
        txtAccExpBal.Text = txtActExpBal.Text
        txtAccExpJan.Text = MathResult(New String() {txtAccExpBal.Text, "+", txtActExpJan.Text})
        txtAccExpFeb.Text = MathResult(New String() {txtAccExpJan.Text, "+", txtActExpFeb.Text})
        txtAccExpMar.Text = MathResult(New String() {txtAccExpFeb.Text, "+", txtActExpMar.Text})
        txtAccExpApr.Text = MathResult(New String() {txtAccExpMar.Text, "+", txtActExpApr.Text})
        txtAccExpMay.Text = MathResult(New String() {txtAccExpApr.Text, "+", txtActExpMay.Text})
        txtAccExpJun.Text = MathResult(New String() {txtAccExpMay.Text, "+", txtActExpJun.Text})
        txtAccExpJul.Text = MathResult(New String() {txtAccExpJun.Text, "+", txtActExpJul.Text})
        txtAccExpAug.Text = MathResult(New String() {txtAccExpJul.Text, "+", txtActExpAug.Text})
        txtAccExpSep.Text = MathResult(New String() {txtAccExpAug.Text, "+", txtActExpSep.Text})
        txtAccExpOct.Text = MathResult(New String() {txtAccExpSep.Text, "+", txtActExpOct.Text})
        txtAccExpNov.Text = MathResult(New String() {txtAccExpOct.Text, "+", txtActExpNov.Text})
        txtAccExpDec.Text = MathResult(New String() {txtAccExpNov.Text, "+", txtActExpDec.Text})

        '----percentage expenditure-----------------
        txtPercExpBal.Text = MathResult(New String() {"(", txtAccExpBal.Text, "/", txtBudBal.Text, ")", "*", "100"})
        txtPercExpJan.Text = MathResult(New String() {"(", txtAccExpJan.Text, "/", txtBudJan.Text, ")", "*", "100"})
        txtPercExpFeb.Text = MathResult(New String() {"(", txtAccExpFeb.Text, "/", txtBudFeb.Text, ")", "*", "100"})
        txtPercExpMar.Text = MathResult(New String() {"(", txtAccExpMar.Text, "/", txtBudMar.Text, ")", "*", "100"})
        txtPercExpApr.Text = MathResult(New String() {"(", txtAccExpApr.Text, "/", txtBudApr.Text, ")", "*", "100"})
        txtPercExpMay.Text = MathResult(New String() {"(", txtAccExpMay.Text, "/", txtBudMay.Text, ")", "*", "100"})
        txtPercExpJun.Text = MathResult(New String() {"(", txtAccExpJun.Text, "/", txtBudJun.Text, ")", "*", "100"})
        txtPercExpJul.Text = MathResult(New String() {"(", txtAccExpJul.Text, "/", txtBudJul.Text, ")", "*", "100"})
        txtPercExpAug.Text = MathResult(New String() {"(", txtAccExpAug.Text, "/", txtBudAug.Text, ")", "*", "100"})
        txtPercExpSep.Text = MathResult(New String() {"(", txtAccExpSep.Text, "/", txtBudSep.Text, ")", "*", "100"})
        txtPercExpOct.Text = MathResult(New String() {"(", txtAccExpOct.Text, "/", txtBudOct.Text, ")", "*", "100"})
        txtPercExpNov.Text = MathResult(New String() {"(", txtAccExpNov.Text, "/", txtBudNov.Text, ")", "*", "100"})
        txtPercExpDec.Text = MathResult(New String() {"(", txtAccExpDec.Text, "/", txtBudDec.Text, ")", "*", "100"})

    End Sub

    ''' <summary>
    ''' Saves the current boxes first, because the combo handler reads the chosen series straight
    ''' from the Projects table rather than from the screen. The window then opens with the project
    ''' ID, name and a date reformatted as dd/MM/yyyy.
    ''' </summary>
    Private Sub btEasyCapture_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btEasyCapture.Click
        Save()

        txtProjectID.Text = GetParameter("ProjectID")
        txtProjectName.Text = GetParameter("Project")
        txtReportingDate.Text = Format(If(IsDate(GetParameter("ReportingDate")), CObj(CDate(GetParameter("ReportingDate"))), Nothing), "dd/MM/yyyy")
        txtValues.Text = ""
        ' The handler runs on every click, so the list is cleared first. Without this, each
        ' opening would append another copy of the seven choices.
        cboItem.Items.Clear()
        clsFineUI.ComboBox.AddItems(cboItem, True, New String() {"---Select---", "Budget", "Actual Expenditure", "Planned Expenditure", "Actual Progress", _
                "Planned Progress", "Expected Progress"})
        wndEasyCapture.Hidden = False

    End Sub

    ''' <summary>
    ''' Closing the window reloads the project, which btSaveEasyCapture_Click may have just changed.
    ''' It then recomputes and saves, so the accumulated and percentage rows and the December totals
    ''' catch up with any captured series. Save repeats the accumulation and reads the record again.
    ''' </summary>
    Private Sub btCancelEasyCapture_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btCancelEasyCapture.Click
        wndEasyCapture.Hidden = True
        Read(GetParameter("ProjectID"))
        AccumulateExpenditure()
        Save()

    End Sub

    ''' <summary>
    ''' Loads the chosen column of the Projects row whose ID is in txtProjectID. VM becomes a line
    ''' break, so each item sits on its own line beside the labels set in Page_Load. "---Select---"
    ''' matches no case and leaves txtValues unchanged.
    ''' </summary>
    Public Sub cboItem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboItem.SelectedIndexChanged
        Dim strValues As String = ""
        Dim strItem As String = cboItem.SelectedValue

        Select Case strItem
            Case "Budget"
                strValues = RecordReadToMv("Projects", "ID", txtProjectID.Text, "PerMonthBudget", ";", "integer")
                txtValues.Text = strValues.Replace(VM, vbCrLf)
            Case "Actual Expenditure"
                strValues = RecordReadToMv("Projects", "ID", txtProjectID.Text, "PerMonthActualExpenditure", ";", "integer")
                txtValues.Text = strValues.Replace(VM, vbCrLf)
            Case "Planned Expenditure"
                strValues = RecordReadToMv("Projects", "ID", txtProjectID.Text, "PerMonthPlannedExpenditure", ";", "integer")
                txtValues.Text = strValues.Replace(VM, vbCrLf)
            Case "Actual Progress"
                strValues = RecordReadToMv("Projects", "ID", txtProjectID.Text, "PerMonthActualProgress", ";", "integer")
                txtValues.Text = strValues.Replace(VM, vbCrLf)
            Case "Planned Progress"
                strValues = RecordReadToMv("Projects", "ID", txtProjectID.Text, "PerMonthPlannedProgress", ";", "integer")
                txtValues.Text = strValues.Replace(VM, vbCrLf)
            Case "Expected Progress"
                strValues = RecordReadToMv("Projects", "ID", txtProjectID.Text, "PerMonthExpectedProgress", ";", "integer")
                txtValues.Text = strValues.Replace(VM, vbCrLf)
        End Select

    End Sub

    Private Function IncludeMonths(strValues As String) As String

        Try
            Dim Items As String() = {}
            Dim n As Integer
            Dim intCount As Integer

            Items = Split(strValues, VM)
            ReDim Preserve Items(12)
            intCount = UBound(Items)
            For n = 0 To intCount
                Items(n) = MonthName(n + 1) & "~" & Items(n)
            Next
            IncludeMonths = Join(Items, VM)

        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Writes only ID, date, year and the one chosen series, taken from txtValues with each line
    ''' break turned back into VM. Line n therefore becomes item n: three lines store three items,
    ''' and the split routines pad them to thirteen on the next Read. Accumulated rows and totals
    ''' are not recomputed here.
    ''' </summary>
    Private Sub btSaveEasyCapture_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btSaveEasyCapture.Click
        Dim project As clsProjects
        Dim strFields As String = ""

        SaveSetting("action", "edit")
        SaveSetting("id", txtProjectID.Text)
        project = New clsProjects

        With project
            .IsNew = False
            ' The ID comes from the window's text box, not from the "ProjectID" parameter, though
            ' btEasyCapture_Click filled the box from that parameter.
            .ID = Val(txtProjectID.Text)
            .ReportingDate = If(IsDate(txtReportingDate.Text), CObj(CDate(txtReportingDate.Text)), Nothing)
            .ReportingYear = Val(Format(.ReportingDate, "yyyy"))
            strFields = "ID,ReportingDate,ReportingYear,"
            Select Case cboItem.SelectedValue
                Case "Budget"
                    strFields = strFields & "PerMonthBudget"
                    .PerMonthBudget = txtValues.Text.Replace(vbCrLf, VM)
                Case "Actual Expenditure"
                    strFields = strFields & "PerMonthActualExpenditure"
                    .PerMonthActualExpenditure = txtValues.Text.Replace(vbCrLf, VM)
                Case "Planned Expenditure"
                    strFields = strFields & "PerMonthPlannedExpenditure"
                    .PerMonthPlannedExpenditure = txtValues.Text.Replace(vbCrLf, VM)
                Case "Actual Progress"
                    strFields = strFields & "PerMonthActualProgress"
                    .PerMonthActualProgress = txtValues.Text.Replace(vbCrLf, VM)
                Case "Planned Progress"
                    strFields = strFields & "PerMonthPlannedProgress"
                    .PerMonthPlannedProgress = txtValues.Text.Replace(vbCrLf, VM)
                Case "Expected Progress"
                    strFields = strFields & "PerMonthExpectedProgress"
                    .PerMonthExpectedProgress = txtValues.Text.Replace(vbCrLf, VM)
            End Select
            .FieldsToUpdate = strFields
            .DateFields = "ReportingDate"
            .Save()
            .SaveHistory()
        End With

        project = Nothing

    End Sub

    ''' <summary>
    ''' Builds the history report for the selected project. A confirmation then lets the user go to
    ''' frmOfficeViewer.aspx to preview the resulting file.
    ''' </summary>
    Private Sub btExcel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btExcel.Click
        Dim strProjID As String = GetParameter("ProjectID")

        clsProjects.Report_ProjectsHistory(strProjID)
        MyConfirmation("Preview Project History", "Would you like to preview the resulting file?", GotoPageScript("frmOfficeViewer.aspx"), "")

    End Sub

    ''' <summary>
    ''' Each node click first clears the boxes and disables every history button. Only a "history"
    ''' node turns the buttons back on and loads figures. Portfolio, workstream and project nodes
    ''' just set the title, so the boxes show zeros and no history action can run without a history
    ''' selected.
    ''' </summary>
    Private Sub treeProjects_NodeCommand(sender As Object, e As TreeCommandEventArgs) Handles treeProjects.NodeCommand
        Dim nodeCommand As New clsProjects.NodeCommand(e.Node)

        nodeCommand.Read()
        Clear()

        btBudget.Enabled = False
        btExpenditure.Enabled = False
        btSave.Enabled = False
        btRestore.Enabled = False
        btEasyCapture.Enabled = False
        btExcel.Enabled = False
        btLike.Enabled = False
        btComment.Enabled = False
        btUpload.Enabled = False

        ' These parameters are stored for every node level. They are read later by Save, Read, the
        ' like and comment handlers, the export and the restore.
        SetParameter("Portfolio", nodeCommand.PortfolioName)
        SetParameter("Workstream", nodeCommand.WorkstreamName)
        SetParameter("Project", nodeCommand.ProjectName)
        SetParameter("ProjectID", nodeCommand.ProjectID)
        SetParameter("PortfolioID", nodeCommand.PortfolioID)
        SetParameter("WorkstreamID", nodeCommand.WorkstreamID)

        Select Case nodeCommand.Command
            Case "portfolio"
                rgnCenter.Title = "History: " & nodeCommand.PortfolioName
            Case "workstream"
                rgnCenter.Title = "History: " & nodeCommand.PortfolioName & "\" & nodeCommand.WorkstreamName
            Case "project"
                rgnCenter.Title = "History: " & nodeCommand.PortfolioName & "\" & nodeCommand.WorkstreamName & "\" & nodeCommand.ProjectName
            Case "history"
                btBudget.Enabled = True
                btExpenditure.Enabled = True
                btSave.Enabled = True
                btRestore.Enabled = True
                btEasyCapture.Enabled = True
                btExcel.Enabled = True
                btLike.Enabled = True
                btComment.Enabled = True
                btUpload.Enabled = True
                rgnCenter.Title = "History: " & nodeCommand.PortfolioName & "\" & nodeCommand.WorkstreamName & "\" & nodeCommand.ProjectName & "\" & nodeCommand.HistoryName
                ' HistoryID and HistoryName are set only here. Like, comment and restore depend on
                ' them.
                SetParameter("HistoryID", nodeCommand.HistoryID)
                SetParameter("HistoryName", nodeCommand.HistoryName)
                ' Loads the project's current record by ProjectID. The history row named in the
                ' title is not read here; btRestore_Click is the only place that reads it.
                Read(nodeCommand.ProjectID)
        End Select

    End Sub

    ''' <summary>
    ''' Loads the selected history snapshot, points both ID and ProjectID at the project, and saves,
    ''' which writes the snapshot's figures over the project record. No Read follows, so the boxes
    ''' keep showing the previous values until a node is clicked again.
    ''' </summary>
    Private Sub btRestore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btRestore.Click
        Dim project As clsProjects
        Dim HistID As String
        Dim strProjID As String

        strProjID = GetParameter("ProjectID")
        HistID = GetParameter("HistoryID")

        If Len(StrID) > 0 Then
            SaveSetting("id", HistID)
        End If
        ' Records "restore" as the action. A later Save compares the action only with "edit".
        SaveSetting("action", "restore")

        project = New clsProjects
        project.ReadHistory(HistID)
        project.ProjectID = Val(strProjID)
        project.ID = Val(strProjID)

        project.FieldsToUpdate = "ID,ProjectID,ReportingDate,ReportingYear,PerMonthBudget,PerMonthPlannedExpenditure,PerMonthActualExpenditure,PerMonthAccumulatedExpenditure,PerMonthPercentageExpenditure,PerMonthPlannedProgress,PerMonthActualProgress,PerMonthExpectedProgress,PercentageProgress,PlannedProgress,Budget,Expenditure,BudgetImage,PercentageImage,PercentageExpenditure"
        project.DateFields = "ReportingDate"
        project.Save()

    End Sub

    Private Sub btSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btSave.Click
        Save(True)
    End Sub

    Private Sub btUpload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btUpload.Click

        ' Offers the four series that cmdApplyUpload_Click can import. Budget and expected
        ' progress are not among them.
        clsFineUI.ComboBox.AddItems(cboImportItem, True, New String() {"Actual Expenditure", "Planned Expenditure", "Actual Progress", "Planned Progress"})
        frmImport.Hidden = False

    End Sub

    Private Sub cmdCancelUpload_Click(sender As Object, e As EventArgs) Handles cmdCancelUpload.Click
        frmImport.Hidden = True
    End Sub

    ''' <summary>
    ''' Both the item and the file must be chosen; otherwise an alert is shown and nothing is
    ''' imported. The file content from File_Data goes to clsProjects.ImportProgress with the
    ''' lowercase column name of the chosen series. The item is matched after ToLower, so a
    ''' difference in case between list text and case labels does not matter.
    ''' </summary>
    Private Sub cmdApplyUpload_Click(sender As Object, e As EventArgs) Handles cmdApplyUpload.Click
        Dim ImportFileName As String = ""
        Dim strItem As String
        Dim StrValue As String

        strItem = cboImportItem.SelectedValue
        If Len(strItem) = 0 Then
            MyAlert("Item Error", "The Item to import the history for should be specified. Please select one from the list.", "")
            Exit Sub
        End If

        If Not fuFile.HasFile Then
            MyAlert("File Error", "The file to import has not been selected. Please select one from the list.", "")
            Exit Sub
        End If
        ImportFileName = fuFile.PostedFile.FileName

        StrValue = File_Data(fuFile)
        Select Case strItem.ToLower
            Case "actual expenditure"
                clsProjects.ImportProgress(StrValue, "permonthactualexpenditure")
            Case "planned expenditure"
                clsProjects.ImportProgress(StrValue, "permonthplannedexpenditure")
            Case "actual progress"
                clsProjects.ImportProgress(StrValue, "permonthactualprogress")
            Case "planned progress"
                clsProjects.ImportProgress(StrValue, "permonthplannedprogress")
        End Select


        ' The redirect reloads the page as a first load: the tree is rebuilt, the listed settings
        ' are cleared and every popup is hidden again.
        frmImport.Hidden = True
        GotoPage("frmProjectsHistory.aspx?")

    End Sub

End Class
