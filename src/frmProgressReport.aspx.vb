' Declares the FineUI server controls of a page that shows a project tree and a tab strip with
' three forms: executive summary text, project information, and job counts. ASP.NET assigns each
' WithEvents field the markup control whose ID matches its name during page initialization, so
' renaming a field without renaming its markup ID leaves it Nothing at run time. WithEvents lets
' event handlers in this class attach to these controls with Handles clauses. The declarations
' hold no logic of their own; values move to and from the page through these references.
Imports System.Web.Script.Serialization
Imports FineUI
Imports System.Web.UI
Imports System.Drawing

Partial Public Class frmProgressReport
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' FineUI pages carry one PageManager, which the library's other controls on the page depend
    ''' on, so this field's markup control has to stay on the page.
    ''' </summary>
    Protected WithEvents PageManager1 As Global.FineUI.PageManager
    Protected WithEvents RegionPanel1 As Global.FineUI.RegionPanel
    Protected WithEvents Region1 As Global.FineUI.Region
    Protected WithEvents tblProgReport As Global.FineUI.Toolbar
    ''' <summary>
    ''' treeProjects is one of two Tree fields on the page; the other, treePI, belongs to the
    ''' project information tab.
    ''' </summary>
    Protected WithEvents treeProjects As Global.FineUI.Tree
    Protected WithEvents mainRegion As Global.FineUI.Region
    ''' <summary>
    ''' The three tabs are each declared with the same sequence of RegionPanel, Region, Toolbar and
    ''' Form fields, so a new tab would follow that shape.
    ''' </summary>
    Protected WithEvents mainTabStrip As Global.FineUI.TabStrip
    Protected WithEvents tbExecutiveSummary As Global.FineUI.Tab
    Protected WithEvents rgnES As Global.FineUI.RegionPanel
    Protected WithEvents rgnES1 As Global.FineUI.Region
    Protected WithEvents Region12 As Global.FineUI.Region
    Protected WithEvents tblES As Global.FineUI.Toolbar
    Protected WithEvents frmExecutiveSummary As Global.FineUI.Form
    Protected WithEvents FormRow24 As Global.FineUI.FormRow
    ''' <summary>
    ''' txtESID is a TextBox, so its value arrives as a string and must be converted before any
    ''' numeric use; an empty box gives an empty string.
    ''' </summary>
    Protected WithEvents txtESID As Global.FineUI.TextBox
    Protected WithEvents dpESReportingDate As Global.FineUI.DatePicker
    Protected WithEvents FormRow1 As Global.FineUI.FormRow
    ''' <summary>
    ''' Each executive summary field from here on is a multi-line TextArea paired with its own
    ''' FormRow.
    ''' </summary>
    Protected WithEvents txtESProblemStatement As Global.FineUI.TextArea
    Protected WithEvents FormRow2 As Global.FineUI.FormRow
    Protected WithEvents txtESProjectDescription As Global.FineUI.TextArea
    Protected WithEvents FormRow3 As Global.FineUI.FormRow
    Protected WithEvents txtESBudgetDeviations As Global.FineUI.TextArea
    Protected WithEvents FormRow4 As Global.FineUI.FormRow
    Protected WithEvents txtESTimelineDeviations As Global.FineUI.TextArea
    Protected WithEvents FormRow5 As Global.FineUI.FormRow
    Protected WithEvents txtESMajorChallenges As Global.FineUI.TextArea
    Protected WithEvents FormRow6 As Global.FineUI.FormRow
    Protected WithEvents txtESMajorRisks As Global.FineUI.TextArea
    Protected WithEvents FormRow22 As Global.FineUI.FormRow
    Protected WithEvents txtESRecommendations As Global.FineUI.TextArea
    Protected WithEvents FormRow23 As Global.FineUI.FormRow
    Protected WithEvents txtESOther As Global.FineUI.TextArea
    Protected WithEvents tbProjectInformation As Global.FineUI.Tab
    Protected WithEvents rgnPI As Global.FineUI.RegionPanel
    Protected WithEvents rgnPI1 As Global.FineUI.Region
    Protected WithEvents treePI As Global.FineUI.Tree
    Protected WithEvents Region14 As Global.FineUI.Region
    Protected WithEvents tblPI As Global.FineUI.Toolbar
    Protected WithEvents frmProjectInformation As Global.FineUI.Form
    Protected WithEvents FormRow7 As Global.FineUI.FormRow
    ''' <summary>
    ''' txtPIID and dpPIReportDate pair an identifier box with a reporting date, the same pattern as
    ''' txtESID with dpESReportingDate and txtJobsID with dkpJobsReportingDate.
    ''' </summary>
    Protected WithEvents txtPIID As Global.FineUI.TextBox
    Protected WithEvents dpPIReportDate As Global.FineUI.DatePicker
    Protected WithEvents FormRow8 As Global.FineUI.FormRow
    Protected WithEvents txtBReference As Global.FineUI.TextBox
    Protected WithEvents txtBWbs As Global.FineUI.TextBox
    Protected WithEvents FormRow9 As Global.FineUI.FormRow
    Protected WithEvents txtBProjectName As Global.FineUI.TextBox
    Protected WithEvents FormRow10 As Global.FineUI.FormRow
    Protected WithEvents txtBDescription As Global.FineUI.TextArea
    Protected WithEvents FormRow11 As Global.FineUI.FormRow
    Protected WithEvents txtBImpact As Global.FineUI.TextArea
    ''' <summary>
    ''' Both lists are DropDownList controls; cboJobsStageName on the jobs tab is a separate
    ''' control, so each list has to be filled and read on its own.
    ''' </summary>
    Protected WithEvents cboCategoryName As Global.FineUI.DropDownList
    Protected WithEvents cboStageName As Global.FineUI.DropDownList
    Protected WithEvents FormRow17 As Global.FineUI.FormRow
    ''' <summary>
    ''' Coordinates are held as text, so reading them as numbers needs a parse that accounts for the
    ''' decimal separator of the current culture.
    ''' </summary>
    Protected WithEvents txtBLongitude As Global.FineUI.TextBox
    Protected WithEvents txtBLatitude As Global.FineUI.TextBox
    Protected WithEvents FormRow12 As Global.FineUI.FormRow
    Protected WithEvents dpkPlannedStart As Global.FineUI.DatePicker
    Protected WithEvents dpkPlannedEnd As Global.FineUI.DatePicker
    ''' <summary>
    ''' The percentage fields are plain TextBoxes, and nothing in these declarations limits them to
    ''' the range 0 to 100.
    ''' </summary>
    Protected WithEvents txtBPercentageProgress As Global.FineUI.TextBox
    Protected WithEvents txtBPlannedProgress As Global.FineUI.TextBox
    Protected WithEvents FormRow13 As Global.FineUI.FormRow
    Protected WithEvents txtProgressStatus As Global.FineUI.TextArea
    Protected WithEvents FormRow25 As Global.FineUI.FormRow
    Protected WithEvents txtBReasonsForVariance As Global.FineUI.TextArea
    Protected WithEvents FormRow26 As Global.FineUI.FormRow
    Protected WithEvents txtBImplicationsOfDelays As Global.FineUI.TextArea
    Protected WithEvents FormRow14 As Global.FineUI.FormRow
    Protected WithEvents txtFundingSources As Global.FineUI.TextBox
    Protected WithEvents FormRow15 As Global.FineUI.FormRow
    ''' <summary>
    ''' Budget, expenditure and shortfall values are also plain text; any arithmetic between them
    ''' depends on each box parsing as a number.
    ''' </summary>
    Protected WithEvents txtBBudget As Global.FineUI.TextBox
    Protected WithEvents txtBExpenditure As Global.FineUI.TextBox
    Protected WithEvents txtBPercentageExpenditure As Global.FineUI.TextBox
    Protected WithEvents txtBExpectedProgress As Global.FineUI.TextBox
    Protected WithEvents FormRow16 As Global.FineUI.FormRow
    Protected WithEvents txtBFundingShortFall As Global.FineUI.TextBox
    Protected WithEvents txtBProjectedExpenditure As Global.FineUI.TextBox
    Protected WithEvents tbJobOpportunities As Global.FineUI.Tab
    Protected WithEvents rgnJobsPanel As Global.FineUI.RegionPanel
    Protected WithEvents rgnJobs As Global.FineUI.Region
    Protected WithEvents Region13 As Global.FineUI.Region
    Protected WithEvents tblJobs As Global.FineUI.Toolbar
    Protected WithEvents frmJobs As Global.FineUI.Form
    ''' <summary>
    ''' The jobs form's counts are all TextBoxes, and nothing here ties one breakdown to another, so
    ''' checks such as whether txtJobsMale and txtJobsFemale add up to a total must parse each box
    ''' first.
    ''' </summary>
    Protected WithEvents txtJobsID As Global.FineUI.TextBox
    Protected WithEvents dkpJobsReportingDate As Global.FineUI.DatePicker
    Protected WithEvents cboJobsStageName As Global.FineUI.DropDownList
    Protected WithEvents txtJobsSkilled As Global.FineUI.TextBox
    Protected WithEvents txtJobsSemiSkilled As Global.FineUI.TextBox
    Protected WithEvents txtJobsUnskilled As Global.FineUI.TextBox
    Protected WithEvents txtJobsBlack As Global.FineUI.TextBox
    Protected WithEvents txtJobsWhite As Global.FineUI.TextBox
    Protected WithEvents FormRow18 As Global.FineUI.FormRow
    Protected WithEvents txtJobsColoured As Global.FineUI.TextBox
    Protected WithEvents txtJobsIndian As Global.FineUI.TextBox
    Protected WithEvents FormRow19 As Global.FineUI.FormRow
    Protected WithEvents txtJobsOther As Global.FineUI.TextBox
    Protected WithEvents txtJobsMale As Global.FineUI.TextBox
    Protected WithEvents FormRow20 As Global.FineUI.FormRow
    Protected WithEvents txtJobsFemale As Global.FineUI.TextBox
    Protected WithEvents txtJobsYouth As Global.FineUI.TextBox
    Protected WithEvents FormRow21 As Global.FineUI.FormRow
    ''' <summary>
    ''' txtJobsPWD is the last control field; the empty Properties region below it adds no members.
    ''' </summary>
    Protected WithEvents txtJobsPWD As Global.FineUI.TextBox

#Region "Properties"

#End Region

End Class
