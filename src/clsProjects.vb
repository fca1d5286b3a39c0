' Holds one project record as a bag of private fields, each exposed through a read/write property
' with no validation, conversion or side effects, so values come out exactly as they were put in.
' Text, whole-number, floating-point and nullable-date values sit side by side, and the per-month
' figures are kept as single strings rather than collections. The constructor flags every instance
' built through it as new. A shared helper builds a FineUI tree node whose link opens
' frmOfficeViewer.aspx with report, portfolio, source, workstream and project values packed into
' the query string.
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Web

Imports Kimmo
Imports FineUI
Imports Artem.Google.Net
Imports Artem.Google.UI
Imports RdlcGenClass


Partial Public Class clsProjects


#Region " Private Variables"

    ''' <summary>
    ''' Backing fields start with "" for text and 0 for numbers, so an unassigned property never
    ''' returns Nothing. The exceptions are the nullable dates and _ID.
    ''' </summary>
    Private _Predecessor As String = ""
    Private _ProjectedExpenditure As Double = 0
    Private _ActualExpenditure As Double = 0
    Private _PlannedProgress As Double = 0
    Private _ReasonsForVariance As String = ""
    Private _ImplicationsOfDelays As String = ""
    Private _PercentageImage As String = ""
    Private _BudgetImage As String = ""
    Private _Successor As String = ""
    ''' <summary>
    ''' _ID is a string whose default is the text "-1". A caller testing that default must compare
    ''' strings, because a numeric comparison would need a conversion first.
    ''' </summary>
    Private _ID As String = "-1"
    Private _ProjectID As String = ""
    Private _Wbs As String = ""
    Private _WorkstreamID As Int64 = 0
    Private _WorkstreamName As String = ""
    Private _Reference As Int64 = 0
    ''' <summary>
    ''' Date? allows Nothing to mean "no date given". Reading .Value on an unset date throws an
    ''' InvalidOperationException, so check HasValue first.
    ''' </summary>
    Private _ReportingDate As Date?
    Private _CategoryID As Int32 = 0
    Private _CategoryName As String = ""
    Private _ProjectName As String = ""
    Private _Description As String = ""
    Private _StatusID As Int32 = 0
    Private _StatusName As String = ""
    Private _StageID As Int32 = 0
    Private _StageName As String = ""
    Private _Impact As String = ""
    ''' <summary>
    ''' PlannedStart and PlannedEnd are nullable on their own, so either one can be set without the
    ''' other. Nothing here checks that the start falls before the end.
    ''' </summary>
    Private _PlannedStart As Date?
    Private _PlannedEnd As Date?
    Private _Sponsor As String = ""
    Private _Budget As Double = 0
    Private _Expenditure As Double = 0
    ''' <summary>
    ''' The count fields from _Black through _PWD are Int32 and default to 0. No code here ties them
    ''' together, for example by making the group counts add up to a total.
    ''' </summary>
    Private _Black As Int32 = 0
    Private _White As Int32 = 0
    Private _Coloured As Int32 = 0
    Private _Indian As Int32 = 0
    Private _Other As Int32 = 0
    Private _Male As Int32 = 0
    Private _Female As Int32 = 0
    Private _Youth As Int32 = 0
    Private _PWD As Int32 = 0
    ''' <summary>
    ''' _Jobs is Int64 while the related counts above are Int32, so moving values between them can
    ''' overflow in one direction only.
    ''' </summary>
    Private _Jobs As Int64 = 0
    ''' <summary>
    ''' Percentages are plain Doubles with no clamping. A value outside 0 to 100 is stored as given.
    ''' </summary>
    Private _PercentageProgress As Double = 0
    Private _ProgressStatus As String = ""
    Private _KeyChallenges As String = ""
    Private _UnblockingMeasures As String = ""
    Private _Longitude As String = ""
    Private _Latitude As String = ""
    Private _LayerID As Int64 = 0
    Private _LayerName As String = ""
    Private _MapFile As String = ""
    Private _ProgressPerMonthFile As String = ""
    Private _PrevPicture As String = ""
    Private _CurrPicture As String = ""
    ''' <summary>
    ''' These four flags are stored as strings rather than Boolean, so the class performs no
    ''' conversion. Any caller testing them must agree on the exact text used.
    ''' </summary>
    Private _IsCriticalPath As String = ""
    Private _IsMilestone As String = ""
    Private _AffectProgress As String = ""
    Private _IsActive As String = ""
    Private _PercentageExpenditure As Double = 0
    ''' <summary>
    ''' _FieldsToUpdate defaults to "*". It is only stored and returned here, and nothing in this
    ''' class reads or interprets it.
    ''' </summary>
    Private _FieldsToUpdate As String = "*"
    ''' <summary>
    ''' The default list names the three nullable Date? members (ReportingDate, PlannedStart,
    ''' PlannedEnd) as one comma-separated string with no spaces. Keep this text in step with those
    ''' members if a date field is added or renamed.
    ''' </summary>
    Private _DateFields As String = "ReportingDate,PlannedStart,PlannedEnd"
    ''' <summary>
    ''' The field itself starts as False, but the parameterless constructor immediately sets it to
    ''' True. An instance made through New therefore reports IsNew = True until someone clears it.
    ''' </summary>
    Private _IsNew As Boolean = False
    Private _ReportingYear As Int32 = 0

    ''' <summary>
    ''' Each per-month series is a single string, not an array. Splitting and parsing it into
    ''' monthly values is left to whoever sets or reads it.
    ''' </summary>
    Private _PerMonthBudget As String = ""
    Private _PerMonthPlannedExpenditure As String = ""
    Private _PerMonthActualExpenditure As String = ""
    Private _PerMonthAccumulatedExpenditure As String = ""
    Private _PerMonthPercentageExpenditure As String = ""
    Private _PerMonthPlannedProgress As String = ""
    Private _PerMonthActualProgress As String = ""
    Private _PerMonthExpectedProgress As String = ""

    Private _PortfolioID As Int32 = 0
    Private _PortfolioName As String = ""
    Private _SourceFile As String = ""
    Private _CategoryImage As String = ""
    Private _CategoryAliasName As String = ""
    ''' <summary>
    ''' _ShortFall is initialised by converting the string "0.00" with CDbl each time an object is
    ''' built, unlike the other Double fields, which use the literal 0.
    ''' </summary>
    Private _ShortFall As Double = CDbl("0.00")
    ''' <summary>
    ''' _DaysAvailable and _BehindAhead are signed Int32, so negative values can be stored. Nothing
    ''' in this class computes them from the planned dates.
    ''' </summary>
    Private _DaysAvailable As Int32 = 0
    Private _BehindAhead As Int32 = 0
    Private _ExpectedProgress As Double = 0


#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Every property in this region is a direct pass-through: Get returns the backing field and
    ''' Set assigns it unchanged. Validation or derived values must be added in the accessor or
    ''' enforced by callers.
    ''' </summary>
    Public Property Predecessor() As String
        Get
            Return _Predecessor
        End Get
        Set(ByVal value As String)
            _Predecessor = value
        End Set
    End Property

    ''' <summary>
    ''' Projected, actual and plain expenditure live in separate fields. Setting one never updates
    ''' another or PercentageExpenditure.
    ''' </summary>
    Public Property ProjectedExpenditure() As Double
        Get
            Return _ProjectedExpenditure
        End Get
        Set(ByVal value As Double)
            _ProjectedExpenditure = value
        End Set
    End Property

    Public Property ActualExpenditure() As Double
        Get
            Return _ActualExpenditure
        End Get
        Set(ByVal value As Double)
            _ActualExpenditure = value
        End Set
    End Property

    Public Property PlannedProgress() As Double
        Get
            Return _PlannedProgress
        End Get
        Set(ByVal value As Double)
            _PlannedProgress = value
        End Set
    End Property

    Public Property ReasonsForVariance() As String
        Get
            Return _ReasonsForVariance
        End Get
        Set(ByVal value As String)
            _ReasonsForVariance = value
        End Set
    End Property

    Public Property ImplicationsOfDelays() As String
        Get
            Return _ImplicationsOfDelays
        End Get
        Set(ByVal value As String)
            _ImplicationsOfDelays = value
        End Set
    End Property

    Public Property PercentageImage() As String
        Get
            Return _PercentageImage
        End Get
        Set(ByVal value As String)
            _PercentageImage = value
        End Set
    End Property

    Public Property BudgetImage() As String
        Get
            Return _BudgetImage
        End Get
        Set(ByVal value As String)
            _BudgetImage = value
        End Set
    End Property

    Public Property Successor() As String
        Get
            Return _Successor
        End Get
        Set(ByVal value As String)
            _Successor = value
        End Set
    End Property

    ''' <summary>
    ''' Set accepts any string, including Nothing. The "" default of the other text fields gives no
    ''' such protection here once a caller assigns a value.
    ''' </summary>
    Public Property ID() As String
        Get
            Return _ID
        End Get
        Set(ByVal value As String)
            _ID = value
        End Set
    End Property

    Public Property ProjectID() As String
        Get
            Return _ProjectID
        End Get
        Set(ByVal value As String)
            _ProjectID = value
        End Set
    End Property

    Public Property Wbs() As String
        Get
            Return _Wbs
        End Get
        Set(ByVal value As String)
            _Wbs = value
        End Set
    End Property

    Public Property WorkstreamID() As Int64
        Get
            Return _WorkstreamID
        End Get
        Set(ByVal value As Int64)
            _WorkstreamID = value
        End Set
    End Property

    Public Property WorkstreamName() As String
        Get
            Return _WorkstreamName
        End Get
        Set(ByVal value As String)
            _WorkstreamName = value
        End Set
    End Property

    Public Property Reference() As Int64
        Get
            Return _Reference
        End Get
        Set(ByVal value As Int64)
            _Reference = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning Nothing clears the date. Assigning a Date converts implicitly to Date? and marks
    ''' it as having a value.
    ''' </summary>
    Public Property ReportingDate() As Date?
        Get
            Return _ReportingDate
        End Get
        Set(ByVal value As Date?)
            _ReportingDate = value
        End Set
    End Property

    Public Property CategoryID() As Int32
        Get
            Return _CategoryID
        End Get
        Set(ByVal value As Int32)
            _CategoryID = value
        End Set
    End Property

    Public Property CategoryName() As String
        Get
            Return _CategoryName
        End Get
        Set(ByVal value As String)
            _CategoryName = value
        End Set
    End Property

    Public Property ProjectName() As String
        Get
            Return _ProjectName
        End Get
        Set(ByVal value As String)
            _ProjectName = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Public Property StatusID() As Int32
        Get
            Return _StatusID
        End Get
        Set(ByVal value As Int32)
            _StatusID = value
        End Set
    End Property

    Public Property StatusName() As String
        Get
            Return _StatusName
        End Get
        Set(ByVal value As String)
            _StatusName = value
        End Set
    End Property

    Public Property StageID() As Int32
        Get
            Return _StageID
        End Get
        Set(ByVal value As Int32)
            _StageID = value
        End Set
    End Property

    Public Property StageName() As String
        Get
            Return _StageName
        End Get
        Set(ByVal value As String)
            _StageName = value
        End Set
    End Property

    Public Property Impact() As String
        Get
            Return _Impact
        End Get
        Set(ByVal value As String)
            _Impact = value
        End Set
    End Property

    Public Property PlannedStart() As Date?
        Get
            Return _PlannedStart
        End Get
        Set(ByVal value As Date?)
            _PlannedStart = value
        End Set
    End Property

    Public Property PlannedEnd() As Date?
        Get
            Return _PlannedEnd
        End Get
        Set(ByVal value As Date?)
            _PlannedEnd = value
        End Set
    End Property

    Public Property Sponsor() As String
        Get
            Return _Sponsor
        End Get
        Set(ByVal value As String)
            _Sponsor = value
        End Set
    End Property

    ''' <summary>
    ''' Budget and Expenditure are independent Doubles. No ratio between them is computed here, so
    ''' PercentageExpenditure must be set explicitly to match.
    ''' </summary>
    Public Property Budget() As Double
        Get
            Return _Budget
        End Get
        Set(ByVal value As Double)
            _Budget = value
        End Set
    End Property

    Public Property Expenditure() As Double
        Get
            Return _Expenditure
        End Get
        Set(ByVal value As Double)
            _Expenditure = value
        End Set
    End Property

    Public Property Black() As Int32
        Get
            Return _Black
        End Get
        Set(ByVal value As Int32)
            _Black = value
        End Set
    End Property

    Public Property White() As Int32
        Get
            Return _White
        End Get
        Set(ByVal value As Int32)
            _White = value
        End Set
    End Property

    Public Property Coloured() As Int32
        Get
            Return _Coloured
        End Get
        Set(ByVal value As Int32)
            _Coloured = value
        End Set
    End Property

    Public Property Indian() As Int32
        Get
            Return _Indian
        End Get
        Set(ByVal value As Int32)
            _Indian = value
        End Set
    End Property

    Public Property Other() As Int32
        Get
            Return _Other
        End Get
        Set(ByVal value As Int32)
            _Other = value
        End Set
    End Property

    Public Property Male() As Int32
        Get
            Return _Male
        End Get
        Set(ByVal value As Int32)
            _Male = value
        End Set
    End Property

    Public Property Female() As Int32
        Get
            Return _Female
        End Get
        Set(ByVal value As Int32)
            _Female = value
        End Set
    End Property

    Public Property Youth() As Int32
        Get
            Return _Youth
        End Get
        Set(ByVal value As Int32)
            _Youth = value
        End Set
    End Property

    Public Property PWD() As Int32
        Get
            Return _PWD
        End Get
        Set(ByVal value As Int32)
            _PWD = value
        End Set
    End Property

    Public Property Jobs() As Int64
        Get
            Return _Jobs
        End Get
        Set(ByVal value As Int64)
            _Jobs = value
        End Set
    End Property

    ''' <summary>
    ''' Stored exactly as given. For example, setting 105.5 returns 105.5, because no range check
    ''' limits it to 100.
    ''' </summary>
    Public Property PercentageProgress() As Double
        Get
            Return _PercentageProgress
        End Get
        Set(ByVal value As Double)
            _PercentageProgress = value
        End Set
    End Property

    Public Property ProgressStatus() As String
        Get
            Return _ProgressStatus
        End Get
        Set(ByVal value As String)
            _ProgressStatus = value
        End Set
    End Property

    Public Property KeyChallenges() As String
        Get
            Return _KeyChallenges
        End Get
        Set(ByVal value As String)
            _KeyChallenges = value
        End Set
    End Property

    Public Property UnblockingMeasures() As String
        Get
            Return _UnblockingMeasures
        End Get
        Set(ByVal value As String)
            _UnblockingMeasures = value
        End Set
    End Property

    Public Property Longitude() As String
        Get
            Return _Longitude
        End Get
        Set(ByVal value As String)
            _Longitude = value
        End Set
    End Property

    Public Property Latitude() As String
        Get
            Return _Latitude
        End Get
        Set(ByVal value As String)
            _Latitude = value
        End Set
    End Property

    Public Property LayerID() As Int64
        Get
            Return _LayerID
        End Get
        Set(ByVal value As Int64)
            _LayerID = value
        End Set
    End Property

    Public Property LayerName() As String
        Get
            Return _LayerName
        End Get
        Set(ByVal value As String)
            _LayerName = value
        End Set
    End Property

    Public Property MapFile() As String
        Get
            Return _MapFile
        End Get
        Set(ByVal value As String)
            _MapFile = value
        End Set
    End Property

    Public Property ProgressPerMonthFile() As String
        Get
            Return _ProgressPerMonthFile
        End Get
        Set(ByVal value As String)
            _ProgressPerMonthFile = value
        End Set
    End Property

    Public Property PrevPicture() As String
        Get
            Return _PrevPicture
        End Get
        Set(ByVal value As String)
            _PrevPicture = value
        End Set
    End Property

    Public Property CurrPicture() As String
        Get
            Return _CurrPicture
        End Get
        Set(ByVal value As String)
            _CurrPicture = value
        End Set
    End Property

    Public Property IsCriticalPath() As String
        Get
            Return _IsCriticalPath
        End Get
        Set(ByVal value As String)
            _IsCriticalPath = value
        End Set
    End Property

    Public Property IsMilestone() As String
        Get
            Return _IsMilestone
        End Get
        Set(ByVal value As String)
            _IsMilestone = value
        End Set
    End Property

    Public Property AffectProgress() As String
        Get
            Return _AffectProgress
        End Get
        Set(ByVal value As String)
            _AffectProgress = value
        End Set
    End Property

    Public Property IsActive() As String
        Get
            Return _IsActive
        End Get
        Set(ByVal value As String)
            _IsActive = value
        End Set
    End Property

    Public Property PercentageExpenditure() As Double
        Get
            Return _PercentageExpenditure
        End Get
        Set(ByVal value As Double)
            _PercentageExpenditure = value
        End Set
    End Property

    ''' <summary>
    ''' Read and written as opaque text, "*" unless changed. Any meaning given to "*" or to a field
    ''' list belongs to the code that consumes it.
    ''' </summary>
    Public Property FieldsToUpdate() As String
        Get
            Return _FieldsToUpdate
        End Get
        Set(ByVal value As String)
            _FieldsToUpdate = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing this string replaces the whole list. To add one name, append it with a comma
    ''' rather than assigning the new name alone.
    ''' </summary>
    Public Property DateFields() As String
        Get
            Return _DateFields
        End Get
        Set(ByVal value As String)
            _DateFields = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor sets this to True. Callers that load an existing record into a fresh
    ''' instance must set it back to False themselves.
    ''' </summary>
    Public Property IsNew() As Boolean
        Get
            Return _IsNew
        End Get
        Set(ByVal value As Boolean)
            _IsNew = value
        End Set
    End Property

    Public Property ReportingYear() As Int32
        Get
            Return _ReportingYear
        End Get
        Set(ByVal value As Int32)
            _ReportingYear = value
        End Set
    End Property

    ''' <summary>
    ''' The PerMonth properties carry raw strings. Their format is whatever the setter supplied,
    ''' since nothing here parses or checks it.
    ''' </summary>
    Public Property PerMonthBudget() As String
        Get
            Return _PerMonthBudget
        End Get
        Set(ByVal value As String)
            _PerMonthBudget = value
        End Set
    End Property

    Public Property PerMonthPlannedExpenditure() As String
        Get
            Return _PerMonthPlannedExpenditure
        End Get
        Set(ByVal value As String)
            _PerMonthPlannedExpenditure = value
        End Set
    End Property

    Public Property PerMonthActualExpenditure() As String
        Get
            Return _PerMonthActualExpenditure
        End Get
        Set(ByVal value As String)
            _PerMonthActualExpenditure = value
        End Set
    End Property

    Public Property PerMonthAccumulatedExpenditure() As String
        Get
            Return _PerMonthAccumulatedExpenditure
        End Get
        Set(ByVal value As String)
            _PerMonthAccumulatedExpenditure = value
        End Set
    End Property

    Public Property PerMonthPercentageExpenditure() As String
        Get
            Return _PerMonthPercentageExpenditure
        End Get
        Set(ByVal value As String)
            _PerMonthPercentageExpenditure = value
        End Set
    End Property

    Public Property PerMonthPlannedProgress() As String
        Get
            Return _PerMonthPlannedProgress
        End Get
        Set(ByVal value As String)
            _PerMonthPlannedProgress = value
        End Set
    End Property

    Public Property PerMonthActualProgress() As String
        Get
            Return _PerMonthActualProgress
        End Get
        Set(ByVal value As String)
            _PerMonthActualProgress = value
        End Set
    End Property

    Public Property PerMonthExpectedProgress() As String
        Get
            Return _PerMonthExpectedProgress
        End Get
        Set(ByVal value As String)
            _PerMonthExpectedProgress = value
        End Set
    End Property

    Public Property PortfolioID() As Int32
        Get
            Return _PortfolioID
        End Get
        Set(ByVal value As Int32)
            _PortfolioID = value
        End Set
    End Property

    Public Property PortfolioName() As String
        Get
            Return _PortfolioName
        End Get
        Set(ByVal value As String)
            _PortfolioName = value
        End Set
    End Property

    Public Property SourceFile() As String
        Get
            Return _SourceFile
        End Get
        Set(ByVal value As String)
            _SourceFile = value
        End Set
    End Property

    Public Property CategoryImage() As String
        Get
            Return _CategoryImage
        End Get
        Set(ByVal value As String)
            _CategoryImage = value
        End Set
    End Property

    Public Property CategoryAliasName() As String
        Get
            Return _CategoryAliasName
        End Get
        Set(ByVal value As String)
            _CategoryAliasName = value
        End Set
    End Property

    ''' <summary>
    ''' ShortFall is a free Double. It is not derived from Budget, Expenditure or any other member
    ''' in this class.
    ''' </summary>
    Public Property ShortFall() As Double
        Get
            Return _ShortFall
        End Get
        Set(ByVal value As Double)
            _ShortFall = value
        End Set
    End Property

    Public Property DaysAvailable() As Int32
        Get
            Return _DaysAvailable
        End Get
        Set(ByVal value As Int32)
            _DaysAvailable = value
        End Set
    End Property

    Public Property BehindAhead() As Int32
        Get
            Return _BehindAhead
        End Get
        Set(ByVal value As Int32)
            _BehindAhead = value
        End Set
    End Property

    Public Property ExpectedProgress() As Double
        Get
            Return _ExpectedProgress
        End Get
        Set(ByVal value As Double)
            _ExpectedProgress = value
        End Set
    End Property
#End Region

#Region "Constructors"

    ''' <summary>
    ''' The parameterless constructor only marks the instance as new. Every other member keeps its
    ''' field initialiser value, so ID reads "-1" and the dates read Nothing.
    ''' </summary>
    Public Sub New()
        Me.IsNew = True
    End Sub

#End Region


    ''' <summary>
    ''' Shared, so it needs no clsProjects instance. It creates a child node under pNode and returns
    ''' that child, letting the caller attach further nodes or adjust it. pNode must not be Nothing,
    ''' or the Nodes.Add call raises a NullReferenceException after the new node is already built.
    ''' </summary>
    Private Shared Function AddReportNode(ByVal pNode As TreeNode, ByVal rptName As String, ByVal Source As String, ByVal Portfolio As String, ByVal WorkStream As String, ByVal Project As String, ByVal Description As String) As TreeNode
        Dim rptNode As New TreeNode()

        ' The new node shows the FineUI report icon and is enabled for postback. Both postback
        ' flags are set to True along with Enabled.
        rptNode.Icon = Icon.Report
        rptNode.AutoPostBack = True
        rptNode.EnablePostBack = True
        rptNode.Enabled = True
        ' Description supplies only the visible caption. It does not appear in the link, so two
        ' nodes with the same caption can still point at different reports.
        rptNode.Text = Description
        ' Builds the viewer link. For rptName "R1", Portfolio "P", Source "S", WorkStream "W" and
        ' Project "X" it yields frmOfficeViewer.aspx?r=R1&p=...&s=S&w=...&pt=..., where the p, w
        ' and pt slots hold each value after WebSite.URLEncode. rptName and Source are
        ' concatenated as given, so callers must pass text already fit for a query string.
        rptNode.NavigateUrl = "frmOfficeViewer.aspx?r=" & rptName & "&p=" & WebSite.URLEncode(Portfolio) & "&s=" & Source & "&w=" & WebSite.URLEncode(WorkStream) & "&pt=" & WebSite.URLEncode(Project) & ""
        ' The node is attached to pNode before it is returned, so the caller does not need to add
        ' it again. Adding the returned node a second time would place it twice.
        pNode.Nodes.Add(rptNode)

        Return rptNode
    End Function
End Class
