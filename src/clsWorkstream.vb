' Keeps one Workstream row in memory and wraps the SQL Server Compact calls that read, write,
' delete, count, list and import rows of that table. Read fills the properties from a single row
' and clears IsNew. Save later writes them back as an INSERT when IsNew is set or an UPDATE
' otherwise, taking its columns from FieldsToUpdate and its date handling from DateFields. The
' shared members work on the table directly: deletes by ID or source file, one-column lookups,
' distinct-value lists, a text import that replaces every row of one source file, and a FineUI
' grid. Report_ExecutiveSummary builds an object through Read, fills an Excel template from it,
' and marks completion through the ReportDone parameter.
Imports Kimmo

''' <summary>
''' Save fetches each value by column name through Kimmo.clsDL.PropertyGet, so the property names
''' here line up with the Workstream column names they are saved to.
''' </summary>
Public Class clsWorkstream

  ''' <summary>
  ''' Starts at 0, and the constructor leaves it there. Save only allocates a new key when ID is -1,
  ''' so an object saved with ID 0 is written with key 0.
  ''' </summary>
  Private _ID As Long = 0
  Property ID() As Long
    Get
      Return _ID
    End Get
    Set(ByVal value As Long)
      _ID = value
    End Set
  End Property
  Private _Description As String = ""
  Property Description() As String
    Get
      Return _Description
    End Get
    Set(ByVal value As String)
      _Description = value
    End Set
  End Property
  Private _Stakeholder As String = ""
  Property Stakeholder() As String
    Get
      Return _Stakeholder
    End Get
    Set(ByVal value As String)
      _Stakeholder = value
    End Set
  End Property
  Private _ProjectType As String = ""
  Property ProjectType() As String
    Get
      Return _ProjectType
    End Get
    Set(ByVal value As String)
      _ProjectType = value
    End Set
  End Property
  ''' <summary>
  ''' Nullable so an empty or unparseable database date can be held as Nothing; Read stores Nothing
  ''' in both of those cases.
  ''' </summary>
  Private _ReportingDate As Date? = Nothing
  Property ReportingDate() As Date?
    Get
      Return _ReportingDate
    End Get
    Set(ByVal value As Date?)
      _ReportingDate = value
    End Set
  End Property
  Private _ByPersonID As Long = 0
  Property ByPersonID() As Long
    Get
      Return _ByPersonID
    End Get
    Set(ByVal value As Long)
      _ByPersonID = value
    End Set
  End Property
  Private _ByPersonName As String = ""
  Property ByPersonName() As String
    Get
      Return _ByPersonName
    End Get
    Set(ByVal value As String)
      _ByPersonName = value
    End Set
  End Property
  Private _ForPersonID As Long = 0
  Property ForPersonID() As Long
    Get
      Return _ForPersonID
    End Get
    Set(ByVal value As Long)
      _ForPersonID = value
    End Set
  End Property
  Private _ForPersonName As String = ""
  Property ForPersonName() As String
    Get
      Return _ForPersonName
    End Get
    Set(ByVal value As String)
      _ForPersonName = value
    End Set
  End Property
  ''' <summary>
  ''' Held as text, as Read copies the column's ToString and ImportFile stores the trimmed,
  ''' upper-cased field without converting it.
  ''' </summary>
  Private _TimeSheets As String = ""
  Property TimeSheets() As String
    Get
      Return _TimeSheets
    End Get
    Set(ByVal value As String)
      _TimeSheets = value
    End Set
  End Property
  Private _Expenditure As String = ""
  Property Expenditure() As String
    Get
      Return _Expenditure
    End Get
    Set(ByVal value As String)
      _Expenditure = value
    End Set
  End Property
  ''' <summary>
  ''' Filled by Read, but ImportFile does not supply this column, so imported rows carry whatever
  ''' default the table gives it.
  ''' </summary>
  Private _PortfolioName As String = ""
  Property PortfolioName() As String
    Get
      Return _PortfolioName
    End Get
    Set(ByVal value As String)
      _PortfolioName = value
    End Set
  End Property
  ''' <summary>
  ''' Read assigns a Double from Val here, which is narrowed to Integer on assignment, so a stored
  ''' "7.6" would become 8.
  ''' </summary>
  Private _PortfolioID As Integer = 0
  Property PortfolioID() As Integer
    Get
      Return _PortfolioID
    End Get
    Set(ByVal value As Integer)
      _PortfolioID = value
    End Set
  End Property
  ''' <summary>
  ''' "*" means every column: Save replaces it with the comma-separated list from
  ''' Kimmo.SQLCompact.Table_FieldNames, so after the first Save this object holds the explicit
  ''' list. A caller may set a comma-separated subset instead; names are split on "," without
  ''' trimming.
  ''' </summary>
  Private _FieldsToUpdate As String = "*"
  Property FieldsToUpdate() As String
    Get
      Return _FieldsToUpdate
    End Get
    Set(ByVal value As String)
      _FieldsToUpdate = value
    End Set
  End Property
  ''' <summary>
  ''' This and the next seven text fields are the narrative sections that Report_ExecutiveSummary
  ''' writes into column A of the report sheet.
  ''' </summary>
  Private _ProblemStatement As String = ""
  Property ProblemStatement() As String
    Get
      Return _ProblemStatement
    End Get
    Set(ByVal value As String)
      _ProblemStatement = value
    End Set
  End Property
  Private _ProjectDescription As String = ""
  Property ProjectDescription() As String
    Get
      Return _ProjectDescription
    End Get
    Set(ByVal value As String)
      _ProjectDescription = value
    End Set
  End Property
  Private _BudgetDeviations As String = ""
  Property BudgetDeviations() As String
    Get
      Return _BudgetDeviations
    End Get
    Set(ByVal value As String)
      _BudgetDeviations = value
    End Set
  End Property
  Private _TimelineDeviations As String = ""
  Property TimelineDeviations() As String
    Get
      Return _TimelineDeviations
    End Get
    Set(ByVal value As String)
      _TimelineDeviations = value
    End Set
  End Property
  Private _MajorChallenges As String = ""
  Property MajorChallenges() As String
    Get
      Return _MajorChallenges
    End Get
    Set(ByVal value As String)
      _MajorChallenges = value
    End Set
  End Property
  Private _MajorRisks As String = ""
  Property MajorRisks() As String
    Get
      Return _MajorRisks
    End Get
    Set(ByVal value As String)
      _MajorRisks = value
    End Set
  End Property
  Private _Recommendations As String = ""
  Property Recommendations() As String
    Get
      Return _Recommendations
    End Get
    Set(ByVal value As String)
      _Recommendations = value
    End Set
  End Property
  Private _Other As String = ""
  Property Other() As String
    Get
      Return _Other
    End Get
    Set(ByVal value As String)
      _Other = value
    End Set
  End Property
  ''' <summary>
  ''' Save chooses INSERT when this is True and UPDATE when it is False, and does not change it
  ''' after writing. The constructor sets it, Read clears it, and Save sets it again when it
  ''' allocates a new ID.
  ''' </summary>
  Private _IsNew As Boolean = False
  Property IsNew() As Boolean
    Get
      Return _IsNew
    End Get
    Set(ByVal value As Boolean)
      _IsNew = value
    End Set
  End Property
  ''' <summary>
  ''' Comma-separated list of field names that Save treats as dates. A positive result from
  ''' Kimmo.clsDL.MvSearch on this list sends the field through IsDate and CDate or writes DBNull.
  ''' </summary>
  Private _DateFields As String = "ReportingDate"
  Property DateFields() As String
    Get
      Return _DateFields
    End Get
    Set(ByVal value As String)
      _DateFields = value
    End Set
  End Property

  ''' <summary>
  ''' A fresh object is marked new, so Save issues an INSERT unless Read has run first.
  ''' </summary>
  Public Sub New()
    Me.IsNew = True
  End Sub
  ''' <summary>
  ''' Each entry goes through Val before it reaches the SQL text, so only a number is ever
  ''' concatenated: "12abc" deletes ID 12, and "abc" becomes 0 and deletes ID 0. The list itself is
  ''' not changed.
  ''' </summary>
  Public Shared Sub Delete(ByRef Records As List(Of String))
    Dim ri As Integer
    Dim RID As String
    For ri = 0 To Records.Count - 1
      RID = Records(ri).ToString
      Kimmo.SQLCompact.RunQuery("delete from Workstream where ID = " & Val(RID), True)
    Next
  End Sub
  ''' <summary>
  ''' Same Val conversion as Delete, so non-numeric input targets ID 0.
  ''' </summary>
  Public Shared Sub DeleteByID(ByVal StrID As String)
    Kimmo.SQLCompact.RunQuery("delete from Workstream where ID = " & Val(StrID), True)
  End Sub
  ''' <summary>
  ''' Removes every row imported from one source file. Single quotes are doubled so that a name like
  ''' a'b.csv becomes the literal 'a''b.csv'.
  ''' </summary>
  Public Shared Sub DeleteForFile(ByVal StrID As String)
    Kimmo.SQLCompact.RunQuery("delete from [Workstream] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
  End Sub

  ''' <summary>
  ''' count(ID) skips rows whose ID is null. The result comes from the single aggregate row, so an
  ''' empty table yields 0.
  ''' </summary>
  Public Shared Function Count() As Integer
    Dim DTS As New DataSet
    DTS = Kimmo.SQLCompact.OpenDataSet("select count(ID) as Records from [Workstream]")
    Count = CInt(DTS.Tables(0).Rows(0).Item("Records"))
    DTS.Dispose()

  End Function
  ''' <summary>
  ''' Any exception from the lookup is reported as False, so a failed connection or missing table
  ''' looks the same as an absent record.
  ''' </summary>
  Public Shared Function Exists(ByVal sID As String) As Boolean
    Try
      Exists = Kimmo.SQLCompact.RecordExists("Workstream", "ID", sID, "Long")
    Catch ex As Exception
      Exists = False
    End Try

  End Function

  ''' <summary>
  ''' ReportDone is cleared first and set to "1" only after every step has finished, so an exception
  ''' anywhere leaves it empty.
  ''' </summary>
  Public Shared Sub Report_ExecutiveSummary(ByVal strID As String)
    Kimmo.clsDL.SetParameter("ReportDone", "")
    Dim oWorkstream As New clsWorkstream
    Dim Excel As New Kimmo.MyExcel
    Dim FN As String = ""

    ' Read indexes row 0 of the lookup result, so an unknown ID raises before any workbook is
    ' created.
    oWorkstream.Read(strID)
    Excel.SourceTemplate = "~/Files/executive_summary.xlsx"
    ' The output name is "Portfolio - Description" passed through File_CleanName, e.g. "Alpha -
    ' Phase 1.xlsx". The same workstream therefore reuses the same target file on every run.
    Excel.TargetFile = "~/Files/" & Kimmo.Files.File_CleanName(oWorkstream.PortfolioName & " - " & oWorkstream.Description) & ".xlsx"
    Excel.OpenWorkBookFromTemplate()
    Excel.Title = oWorkstream.PortfolioName & " - " & oWorkstream.Description
    With Excel
      ' The cell addresses below assume the layout of the ExecutiveSummary sheet in
      ' executive_summary.xlsx; moving a block in the template means changing its address here.
      .ActivateWorkSheet("ExecutiveSummary")

      ' Eight sections go into A3, A8, A14 and so on up to A44, five rows apart at first and six
      ' rows apart after that.
      .SetCellValueByReference("A3", oWorkstream.ProblemStatement)
      .SetCellValueByReference("A8", oWorkstream.ProjectDescription)
      .SetCellValueByReference("A14", oWorkstream.BudgetDeviations)
      .SetCellValueByReference("A20", oWorkstream.TimelineDeviations)
      .SetCellValueByReference("A26", oWorkstream.MajorChallenges)
      .SetCellValueByReference("A32", oWorkstream.MajorRisks)
      .SetCellValueByReference("A38", oWorkstream.Recommendations)
      .SetCellValueByReference("A44", oWorkstream.Other)
      ' Wrapping and shrink-to-fit are both set on the same eight cells, so long text stays inside
      ' the template's fixed area.
      .SetCellWrapping("A3", True)
      .SetCellWrapping("A8", True)
      .SetCellWrapping("A14", True)
      .SetCellWrapping("A20", True)
      .SetCellWrapping("A26", True)
      .SetCellWrapping("A32", True)
      .SetCellWrapping("A38", True)
      .SetCellWrapping("A44", True)
      .SetCellShrinkToFit("A3", True)
      .SetCellShrinkToFit("A8", True)
      .SetCellShrinkToFit("A14", True)
      .SetCellShrinkToFit("A20", True)
      .SetCellShrinkToFit("A26", True)
      .SetCellShrinkToFit("A32", True)
      .SetCellShrinkToFit("A38", True)
      .SetCellShrinkToFit("A44", True)

      ' The header and footer take the workbook title set above. The page is fixed to A4 landscape
      ' through the SpreadsheetLight and OpenXml enumerations.
      .SetHeaderFooterOrientation(.Title, "Report.Show", SpreadsheetLight.SLPaperSizeValues.A4Paper, DocumentFormat.OpenXml.Spreadsheet.OrientationValues.Landscape)

      ' The workbook is saved and closed before SaveAsImage runs. PDFFileName is read only after
      ' that call and then stored as the "file" setting.
      .Save()
      .CloseWorkBook()
      .SaveAsImage(True)
      Kimmo.clsDL.SaveSetting("file", .PDFFileName)
    End With
    Kimmo.clsDL.SetParameter("ReportDone", "1")
  End Sub

  ''' <summary>
  ''' Loads every column ("*") of the row whose Long ID matches sID. Each column named below must be
  ''' present in the result, or Item raises.
  ''' </summary>
  Public Sub Read(ByVal sID As String)
    Dim DTS As New DataSet
    DTS = Kimmo.SQLCompact.RecordSeek("Workstream", "ID", sID, "*", "Long")
    With DTS.Tables(0).Rows(0)
      ' A null ID gives "" from ToString, and Val turns it into 0.
      Me.ID = Val(.Item("ID").ToString)
      Me.Description = .Item("Description").ToString
      Me.Stakeholder = .Item("Stakeholder").ToString
      Me.ProjectType = .Item("ProjectType").ToString
      ' A null column gives "" from ToString, so both null and empty dates become Nothing.
      If .Item("ReportingDate").ToString = "" Then
        Me.ReportingDate = Nothing
      Else
        Me.ReportingDate = IIf(IsDate(.Item("ReportingDate")), CDate(.Item("ReportingDate")), Nothing)
      End If
      ' Val maps missing or non-numeric person IDs to 0 instead of raising.
      Me.ByPersonID = Val(.Item("ByPersonID").ToString)
      Me.ByPersonName = .Item("ByPersonName").ToString
      Me.ForPersonID = Val(.Item("ForPersonID").ToString)
      Me.ForPersonName = .Item("ForPersonName").ToString
      Me.TimeSheets = .Item("TimeSheets").ToString
      Me.Expenditure = .Item("Expenditure").ToString
      Me.PortfolioID = Val(.Item("PortfolioID").ToString)
      Me.PortfolioName = .Item("PortfolioName").ToString
      Me.ProblemStatement = .Item("ProblemStatement").ToString
      Me.ProjectDescription = .Item("ProjectDescription").ToString
      Me.BudgetDeviations = .Item("BudgetDeviations").ToString
      Me.TimelineDeviations = .Item("TimelineDeviations").ToString
      Me.MajorChallenges = .Item("MajorChallenges").ToString
      Me.MajorRisks = .Item("MajorRisks").ToString
      Me.Recommendations = .Item("Recommendations").ToString
      Me.Other = .Item("Other").ToString
      ' Marks the object as loaded, so a following Save issues an UPDATE keyed on ID.
      Me.IsNew = False
    End With
    DTS.Dispose()

  End Sub
  ''' <summary>
  ''' This and the next ten lookups return the ID column of rows matching one field, through
  ''' RecordReadToMv with ";" as its separator argument. The last argument tells it how to type the
  ''' search value.
  ''' </summary>
  Public Shared Function IDByID(ByVal ID As Long) As String
    IDByID = Kimmo.SQLCompact.RecordReadToMv("Workstream", "ID", ID.ToString, "ID", ";", "Long")
  End Function
  Public Shared Function IDByDescription(ByVal Description As String) As String
    IDByDescription = Kimmo.SQLCompact.RecordReadToMv("Workstream", "Description", Description.ToString, "ID", ";", "String")
  End Function
  Public Shared Function IDByStakeholder(ByVal Stakeholder As String) As String
    IDByStakeholder = Kimmo.SQLCompact.RecordReadToMv("Workstream", "Stakeholder", Stakeholder.ToString, "ID", ";", "String")
  End Function
  Public Shared Function IDByProjectType(ByVal ProjectType As String) As String
    IDByProjectType = Kimmo.SQLCompact.RecordReadToMv("Workstream", "ProjectType", ProjectType.ToString, "ID", ";", "String")
  End Function
  ''' <summary>
  ''' The date is passed as ReportingDate.ToString, so its text follows the current culture's date
  ''' format.
  ''' </summary>
  Public Shared Function IDByReportingDate(ByVal ReportingDate As Date) As String
    IDByReportingDate = Kimmo.SQLCompact.RecordReadToMv("Workstream", "ReportingDate", ReportingDate.ToString, "ID", ";", "Date")
  End Function
  Public Shared Function IDByByPersonID(ByVal ByPersonID As Long) As String
    IDByByPersonID = Kimmo.SQLCompact.RecordReadToMv("Workstream", "ByPersonID", ByPersonID.ToString, "ID", ";", "Long")
  End Function
  Public Shared Function IDByByPersonName(ByVal ByPersonName As String) As String
    IDByByPersonName = Kimmo.SQLCompact.RecordReadToMv("Workstream", "ByPersonName", ByPersonName.ToString, "ID", ";", "String")
  End Function
  Public Shared Function IDByForPersonID(ByVal ForPersonID As Long) As String
    IDByForPersonID = Kimmo.SQLCompact.RecordReadToMv("Workstream", "ForPersonID", ForPersonID.ToString, "ID", ";", "Long")
  End Function
  Public Shared Function IDByForPersonName(ByVal ForPersonName As String) As String
    IDByForPersonName = Kimmo.SQLCompact.RecordReadToMv("Workstream", "ForPersonName", ForPersonName.ToString, "ID", ";", "String")
  End Function
  Public Shared Function IDByTimeSheets(ByVal TimeSheets As String) As String
    IDByTimeSheets = Kimmo.SQLCompact.RecordReadToMv("Workstream", "TimeSheets", TimeSheets.ToString, "ID", ";", "String")
  End Function
  Public Shared Function IDByExpenditure(ByVal Expenditure As String) As String
    IDByExpenditure = Kimmo.SQLCompact.RecordReadToMv("Workstream", "Expenditure", Expenditure.ToString, "ID", ";", "String")
  End Function
  ''' <summary>
  ''' String overload of IDByID: the text goes through unchanged instead of through Long.ToString,
  ''' still typed as "Long".
  ''' </summary>
  Public Shared Function IDByID(ByVal ID As String) As String
    IDByID = Kimmo.SQLCompact.RecordReadToMv("Workstream", "ID", ID, "ID", ";", "Long")
  End Function
  ''' <summary>
  ''' This and the following lookups go the other way: they key on ID and return one named column of
  ''' the matching row as a string.
  ''' </summary>
  Public Shared Function DescriptionByID(ByVal ID As String) As String
    DescriptionByID = Kimmo.SQLCompact.RecordReadToMv("Workstream", "ID", ID, "Description", ";", "Long")
  End Function
  Public Shared Function StakeholderByID(ByVal ID As String) As String
    StakeholderByID = Kimmo.SQLCompact.RecordReadToMv("Workstream", "ID", ID, "Stakeholder", ";", "Long")
  End Function
  Public Shared Function ProjectTypeByID(ByVal ID As String) As String
    ProjectTypeByID = Kimmo.SQLCompact.RecordReadToMv("Workstream", "ID", ID, "ProjectType", ";", "Long")
  End Function
  Public Shared Function ReportingDateByID(ByVal ID As String) As String
    ReportingDateByID = Kimmo.SQLCompact.RecordReadToMv("Workstream", "ID", ID, "ReportingDate", ";", "Long")
  End Function
  Public Shared Function ByPersonIDByID(ByVal ID As String) As String
    ByPersonIDByID = Kimmo.SQLCompact.RecordReadToMv("Workstream", "ID", ID, "ByPersonID", ";", "Long")
  End Function
  Public Shared Function ByPersonNameByID(ByVal ID As String) As String
    ByPersonNameByID = Kimmo.SQLCompact.RecordReadToMv("Workstream", "ID", ID, "ByPersonName", ";", "Long")
  End Function
  Public Shared Function ForPersonIDByID(ByVal ID As String) As String
    ForPersonIDByID = Kimmo.SQLCompact.RecordReadToMv("Workstream", "ID", ID, "ForPersonID", ";", "Long")
  End Function
  Public Shared Function ForPersonNameByID(ByVal ID As String) As String
    ForPersonNameByID = Kimmo.SQLCompact.RecordReadToMv("Workstream", "ID", ID, "ForPersonName", ";", "Long")
  End Function
  Public Shared Function TimeSheetsByID(ByVal ID As String) As String
    TimeSheetsByID = Kimmo.SQLCompact.RecordReadToMv("Workstream", "ID", ID, "TimeSheets", ";", "Long")
  End Function
  Public Shared Function ExpenditureByID(ByVal ID As String) As String
    ExpenditureByID = Kimmo.SQLCompact.RecordReadToMv("Workstream", "ID", ID, "Expenditure", ";", "Long")
  End Function
  ''' <summary>
  ''' The list helpers pass a table and column to TableDistinctList with the "{0}" format. bAddNone,
  ''' bIsDate and FldDelim are handed through unchanged.
  ''' </summary>
  Public Shared Function IDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
    IDList = Kimmo.SQLCompact.TableDistinctList("Workstream", "ID", "{0}", bAddNone, bIsDate, FldDelim)
  End Function
  ''' <summary>
  ''' Passes a full SELECT statement where the other lists pass a table name, with single quotes in
  ''' PortfolioName doubled.
  ''' </summary>
  Public Shared Function IdOfPortfolioNameList(ByVal PortfolioName As String, Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
    IdOfPortfolioNameList = Kimmo.SQLCompact.TableDistinctList("select ID from Workstream where PortfolioName = '" & Replace(PortfolioName, "'", "''") & "';", "ID", "{0}", bAddNone, bIsDate, FldDelim)
  End Function
  Public Shared Function PortfolioNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
    PortfolioNameList = Kimmo.SQLCompact.TableDistinctList("Workstream", "PortfolioName", "{0}", bAddNone, bIsDate, FldDelim)
  End Function
  Public Shared Function DescriptionList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
    DescriptionList = Kimmo.SQLCompact.TableDistinctList("Workstream", "Description", "{0}", bAddNone, bIsDate, FldDelim)
  End Function
  ''' <summary>
  ''' Same SELECT form as IdOfPortfolioNameList, with an ORDER BY added so descriptions come back in
  ''' alphabetical order.
  ''' </summary>
  Public Shared Function DescriptionListOfPortfolio(ByVal strPortfolio As String, Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
    DescriptionListOfPortfolio = Kimmo.SQLCompact.TableDistinctList("select Description from Workstream where PortfolioName = '" & Replace(strPortfolio, "'", "''") & "' order by Description;", "Description", "{0}", bAddNone, bIsDate, FldDelim)
  End Function
  Public Shared Function StakeholderList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
    StakeholderList = Kimmo.SQLCompact.TableDistinctList("Workstream", "Stakeholder", "{0}", bAddNone, bIsDate, FldDelim)
  End Function
  Public Shared Function ProjectTypeList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
    ProjectTypeList = Kimmo.SQLCompact.TableDistinctList("Workstream", "ProjectType", "{0}", bAddNone, bIsDate, FldDelim)
  End Function
  Public Shared Function ReportingDateList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
    ReportingDateList = Kimmo.SQLCompact.TableDistinctList("Workstream", "ReportingDate", "{0}", bAddNone, bIsDate, FldDelim)
  End Function
  Public Shared Function ByPersonIDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
    ByPersonIDList = Kimmo.SQLCompact.TableDistinctList("Workstream", "ByPersonID", "{0}", bAddNone, bIsDate, FldDelim)
  End Function
  Public Shared Function ByPersonNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
    ByPersonNameList = Kimmo.SQLCompact.TableDistinctList("Workstream", "ByPersonName", "{0}", bAddNone, bIsDate, FldDelim)
  End Function
  Public Shared Function ForPersonIDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
    ForPersonIDList = Kimmo.SQLCompact.TableDistinctList("Workstream", "ForPersonID", "{0}", bAddNone, bIsDate, FldDelim)
  End Function
  Public Shared Function ForPersonNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
    ForPersonNameList = Kimmo.SQLCompact.TableDistinctList("Workstream", "ForPersonName", "{0}", bAddNone, bIsDate, FldDelim)
  End Function
  Public Shared Function ForPortfollioNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
    ForPortfollioNameList = Kimmo.SQLCompact.TableDistinctList("Workstream", "ForPersonName", "{0}", bAddNone, bIsDate, FldDelim)
  End Function
  Public Shared Function TimeSheetsList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
    TimeSheetsList = Kimmo.SQLCompact.TableDistinctList("Workstream", "TimeSheets", "{0}", bAddNone, bIsDate, FldDelim)
  End Function
  Public Shared Function ExpenditureList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
    ExpenditureList = Kimmo.SQLCompact.TableDistinctList("Workstream", "Expenditure", "{0}", bAddNone, bIsDate, FldDelim)
  End Function
  ''' <summary>
  ''' Reimporting a file first deletes every row tagged with that SourceFile, so its rows are
  ''' replaced rather than duplicated. Rows from other files are kept.
  ''' </summary>
  Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)
    Dim oCMD As New SqlServerCe.SqlCeCommand
    Dim SQL As String
    Dim ID As Integer
    ' Lines are split on CR+LF pairs only, so a file using bare LF endings arrives as one long
    ' line.
    Dim Lines() As String = Split(FileData, vbCrLf)
    Dim Line As String
    Dim LineData() As String
    Dim LineNo As Integer
    Dim LineMax As Integer
    Dim Description As String
    Dim Stakeholder As String
    Dim ProjectType As String
    Dim ReportingDate As String
    Dim ByPersonID As String
    Dim ByPersonName As String
    Dim ForPersonID As String
    Dim ForPersonName As String
    Dim TimeSheets As String
    Dim Expenditure As String
    Kimmo.SQLCompact.RunQuery("delete from [Workstream] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)

    LineNo = LBound(Lines)
    LineMax = UBound(Lines)
    For LineNo = LineNo To LineMax
      Line = Lines(LineNo).Trim
      ' Len of a non-empty string is non-zero and so counts as True. Blank and whitespace-only
      ' lines are skipped after Trim.
      If Len(Line) Then
        ' A plain comma split with no quote handling, so a comma inside a value shifts every later
        ' field.
        LineData = Split(Line, ",")
        ' Resizes to exactly 11 slots (0 to 10). Missing fields become Nothing, and anything past
        ' the eleventh field is dropped. For "A,B", slots 2 to 10 are Nothing, and the & "" below
        ' turns each one into "" before Trim, so ProjectType ends up "".
        ReDim Preserve LineData(10)
        ' Slot 0 needs no & "" guard because a non-empty line always yields at least one field.
        ' Every text field is stored upper-cased.
        Description = LineData(0).Trim.ToUpper
        Stakeholder = (LineData(1) & "").Trim.ToUpper
        ProjectType = (LineData(2) & "").Trim.ToUpper
        ReportingDate = (LineData(3) & "").Trim.ToUpper
        ByPersonID = (LineData(4) & "").Trim.ToUpper
        ByPersonName = (LineData(5) & "").Trim.ToUpper
        ForPersonID = (LineData(6) & "").Trim.ToUpper
        ForPersonName = (LineData(7) & "").Trim.ToUpper
        TimeSheets = (LineData(8) & "").Trim.ToUpper
        Expenditure = (LineData(9) & "").Trim.ToUpper

        ' The current maximum ID is read again before every insert, so each row follows the one
        ' just written: a table whose maximum is 41 gets 42, then 43.
        ID = Val(Kimmo.SQLCompact.TableMaxValue("Workstream", "ID", "") + 1)

        SQL = "INSERT INTO Workstream (ID,Description,Stakeholder,ProjectType,ReportingDate,ByPersonID,ByPersonName,ForPersonID,ForPersonName,TimeSheets,Expenditure,SourceFile) VALUES (@ID,@Description,@Stakeholder,@ProjectType,@ReportingDate,@ByPersonID,@ByPersonName,@ForPersonID,@ForPersonName,@TimeSheets,@Expenditure,@SourceFile)"
        oCMD = Kimmo.SQLCompact.OpenCommand(SQL)
        With oCMD
          .Parameters.Clear()
          .Parameters.AddWithValue("@ID", ID)
          .Parameters.AddWithValue("@Description", Description)
          .Parameters.AddWithValue("@Stakeholder", Stakeholder)
          .Parameters.AddWithValue("@ProjectType", ProjectType)
          ' An empty date and an unparseable date are both stored as DBNull. Text that IsDate
          ' accepts is converted by CDate under the current culture.
          If Len(ReportingDate) = 0 Then
            .Parameters.AddWithValue("@ReportingDate", DBNull.Value)
          Else
            .Parameters.AddWithValue("@ReportingDate", If(IsDate(ReportingDate), CObj(CDate(ReportingDate)), DBNull.Value))
          End If
          ' Val turns non-numeric person IDs into 0.
          .Parameters.AddWithValue("@ByPersonID", Val(ByPersonID))
          .Parameters.AddWithValue("@ByPersonName", ByPersonName)
          .Parameters.AddWithValue("@ForPersonID", Val(ForPersonID))
          .Parameters.AddWithValue("@ForPersonName", ForPersonName)
          .Parameters.AddWithValue("@TimeSheets", TimeSheets)
          .Parameters.AddWithValue("@Expenditure", Expenditure)
          .Parameters.AddWithValue("@SourceFile", SourceFile)

          ' The insert runs once for each line, on a fresh command from OpenCommand, and the
          ' shared connection is closed after every row.
          .ExecuteNonQuery()
          Kimmo.SQLCompact.Connection.Close()
        End With
      End If
    Next

  End Sub
  Public Sub Save()

    Dim Table As String = "Workstream"
    Dim PrimaryKey As String = "ID"
    Dim sql As String
    Dim oCMD As New SqlServerCe.SqlCeCommand
    Dim iMV As Integer
    Dim FieldName As String
    Dim LastField As Integer
    Dim FieldNo As Integer
    Dim FieldNames() As String
    ' -1 asks for a new key: the table maximum plus one, with IsNew forced so an INSERT is built.
    ' For example, a maximum of 9 gives ID 10.
    If Me.ID = -1 Then
      Me.ID = Kimmo.SQLCompact.TableMaxValue(Table, PrimaryKey, "") + 1
      Me.IsNew = True
    End If
    If Me.FieldsToUpdate = "*" Then
      Me.FieldsToUpdate = Kimmo.SQLCompact.Table_FieldNames(Table, False, ",")
    End If
    Dim ParameterFields As String = Kimmo.clsDL.MvPrefixBy(Me.FieldsToUpdate, "@", ",")
    ' Both builders receive the same comma-separated field list. The UPDATE form also takes
    ' PrimaryKey, which identifies the row to change.
    If Me.IsNew Then
      sql = Kimmo.clsDL.BuildInsertCommand(Table, Me.FieldsToUpdate, ",")
    Else
      sql = Kimmo.clsDL.BuildUpdateCommand(Table, Me.FieldsToUpdate, PrimaryKey, ",")
    End If
    oCMD = Kimmo.SQLCompact.OpenCommand(sql)

    ' Each listed field becomes a parameter named "@" plus the field name. The same name must also
    ' be a property for PropertyGet to read.
    FieldNames = Split(Me.FieldsToUpdate, ",")
    LastField = UBound(FieldNames)
    With oCMD
      .Parameters.Clear()
      For FieldNo = 0 To LastField
        FieldName = FieldNames(FieldNo).ToString
        iMV = Kimmo.clsDL.MvSearch(Me.DateFields, FieldName, ",")
        If iMV > 0 Then
          If Len(FieldName) = 0 Then
            .Parameters.AddWithValue("@" & FieldName, DBNull.Value)
          Else
            .Parameters.AddWithValue("@" & FieldName, IIf(IsDate(Kimmo.clsDL.PropertyGet(Me, FieldName)), CDate(Kimmo.clsDL.PropertyGet(Me, FieldName)), DBNull.Value))
          End If
        Else
          ' Fields outside DateFields are bound to the raw property value, which AddWithValue
          ' types from the .NET value.
          .Parameters.AddWithValue("@" & FieldName, Kimmo.clsDL.PropertyGet(Me, FieldName))
        End If
      Next
      .ExecuteNonQuery()
      ' The shared connection is closed after the single statement, and then the command is
      ' disposed.
      Kimmo.SQLCompact.Connection.Close()
    End With
    oCMD.Dispose()

  End Sub
  ''' <summary>
  ''' Configures the shared Kimmo.clsFineUI.Grid for the Workstream table and rebinds grdViews.
  ''' Clear runs first so settings from an earlier grid are dropped before these are applied.
  ''' </summary>
  Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, ByVal SearchField As String, ByVal SearchFor As String)


    Kimmo.clsFineUI.Grid.Clear(grdViews)
    Kimmo.clsFineUI.Grid.TableName = "Workstream"
    Kimmo.clsFineUI.Grid.DataKeyNames = "ID"
    ' 21 rows per page, paged in memory because IsDatabasePaging is False below.
    Kimmo.clsFineUI.Grid.PageSize = 21
    Kimmo.clsFineUI.Grid.AllowPaging = True
    Kimmo.clsFineUI.Grid.AllowSorting = True
    Kimmo.clsFineUI.Grid.LoadMask = False
    Kimmo.clsFineUI.Grid.Title = "Workstream"
    Kimmo.clsFineUI.Grid.ShowBorder = False
    Kimmo.clsFineUI.Grid.ShowHeader = False
    'this is the box heading that the grid control can provide
    Kimmo.clsFineUI.Grid.EnableRowNumber = False
    Kimmo.clsFineUI.Grid.AutoHeight = True
    'adjust so there are no scroll bars
    Kimmo.clsFineUI.Grid.AutoPostBack = False
    Kimmo.clsFineUI.Grid.EnableCheckBoxSelect = True
    Kimmo.clsFineUI.Grid.AutoWidth = True
    Kimmo.clsFineUI.Grid.EnableAlternateRowColor = True
    Kimmo.clsFineUI.Grid.EnableCollapse = True
    Kimmo.clsFineUI.Grid.EnableMouseOverColor = True
    Kimmo.clsFineUI.Grid.EnableMultiSelect = True
    Kimmo.clsFineUI.Grid.EnableViewState = False
    Kimmo.clsFineUI.Grid.EnableAjax = True
    Kimmo.clsFineUI.Grid.ColumnLines = True
    Kimmo.clsFineUI.Grid.ToolTipField = "Description"
    Kimmo.clsFineUI.Grid.IsDatabasePaging = False
    Kimmo.clsFineUI.Grid.ShowGridHeader = True
    Kimmo.clsFineUI.Grid.EnableHeaderMenu = True
    Kimmo.clsFineUI.Grid.EnableColumnHide = True
    ' Only four columns are shown. The grid is keyed on ID through DataKeyNames, which is what the
    ' row edit, clone and delete actions work from.
    Kimmo.clsFineUI.Grid.AddColumn("ID", "ID", "{0}", , "", False, "50")
    Kimmo.clsFineUI.Grid.AddColumn("PortfolioName", "Portfolio", "{0}", , "", False, "100")

    Kimmo.clsFineUI.Grid.AddColumn("Description", "Description", "{0}", , "", True, "90")
    Kimmo.clsFineUI.Grid.AddColumn("Stakeholder", "Stakeholder", "{0}", , "", False, "100")

    Kimmo.clsFineUI.Grid.AddEditCloneDelete()
    Kimmo.clsFineUI.Grid.AddLikeComment()
    ' The filter applies only when both arguments are non-empty. VB's Len returns 0 for Nothing,
    ' so null arguments also skip it.
    If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
      Dim FilterField As String = ""
      ' SearchField is matched case-insensitively against the real column names, and only the
      ' matched column's own spelling goes into the SQL. For example, "stakeholder" becomes
      ' Stakeholder, and an unknown name leaves the grid unfiltered.
      For Each FieldName As String In Split(Kimmo.SQLCompact.Table_FieldNames("Workstream", False, ","), ",")
        If String.Equals(FieldName.Trim, SearchField.Trim, StringComparison.OrdinalIgnoreCase) Then
          FilterField = FieldName.Trim
          Exit For
        End If
      Next
      If Len(FilterField) > 0 Then
        ' The search text is wrapped for a substring match with its quotes doubled, so "ab" gives
        ' Stakeholder like '%ab%'. A % or _ typed by the user still acts as a LIKE wildcard.
        Kimmo.clsFineUI.Grid.Filter = FilterField & " like '%" & Replace(SearchFor, "'", "''") & "%'"
      End If
    End If
    Kimmo.clsFineUI.Grid.OrderBy = "Stakeholder,Description"
    ' Filter and OrderBy are assigned before BuildSelectCommand runs, and Update is called only
    ' after the SQL Compact source has been chosen.
    Kimmo.clsFineUI.Grid.BuildSelectCommand()
    Kimmo.clsFineUI.Grid.UseSQLCompact = True
    Kimmo.clsFineUI.Grid.Update()

  End Sub

End Class
