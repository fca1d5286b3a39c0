' Stores and reports risk records kept in the Risks table of a SQL Server Compact database. An
' instance holds one row: Read fills its properties from the table, and Save or SaveOriginal write
' them back as an INSERT when IsNew is True and as an UPDATE otherwise. Shared helpers work on the
' table directly: they delete rows, count them, look up single columns, list distinct values, and
' bulk-load comma-separated text stamped with a SourceFile value. The same helpers also configure
' a FineUI grid and fill a workbook template for one portfolio and workstream. Each write closes
' SQLCompact.Connection once its command has run.
Imports System.Data.OleDb
Imports System.Data
Imports System.Web.UI.WebControls
Imports System.Data.SqlServerCe
Imports System.IO
Imports Kimmo
Imports Kimmo.SQLCompact
Imports Kimmo.Files

Imports System.Web.UI.DataVisualization.Charting

''' <summary>
''' Each instance mirrors one Risks row. Each ...ID and ...Name pair stores both the lookup key and
''' its display text as separate columns, and nothing here keeps the two in step.
''' </summary>
Public Class clsRisks

    ''' <summary>
    ''' Key of the row. Save and SaveOriginal treat -1 as a request for a new key, one above the
    ''' current maximum. Any other value, including the default 0, is written as it stands.
    ''' </summary>
    Public Property ID As Long = 0
    ''' <summary>
    ''' The four nullable dates (ReportDate, DateRaised, DateDue, DateClosed) stay Nothing when Read
    ''' finds an empty column. Both save methods send DBNull for Nothing.
    ''' </summary>
    Public Property ReportDate As Date? = Nothing
    Public Property PortfolioID As Long = 0
    Public Property PortfolioName As String = ""
    Public Property WorkstreamID As Long = 0
    Public Property WorkstreamName As String = ""
    Public Property ProjectID As Long = 0
    Public Property ProjectName As String = ""
    Public Property CategoryID As Long = 0
    Public Property CategoryName As String = ""
    Public Property Title As String = ""
    Public Property Description As String = ""
    Public Property ImpactID As Long = 0
    Public Property ImpactName As String = ""
    ''' <summary>
    ''' ShowGrid uses this value as an image name, ~/images/{value}.gif, shown beside ImpactName.
    ''' </summary>
    Public Property ImpactRAG As String = ""
    Public Property DateRaised As Date? = Nothing
    Public Property RaisedByID As Long = 0
    Public Property RaisedByName As String = ""
    Public Property AssignedToID As Long = 0
    Public Property AssignedToName As String = ""
    Public Property DateDue As Date? = Nothing
    Public Property Mitigation As String = ""
    Public Property ProbabilityID As Long = 0
    Public Property ProbabilityName As String = ""
    Public Property StatusID As Long = 0
    Public Property StatusName As String = ""
    Public Property CostImplications As String = ""
    Public Property TimeImplications As String = ""
    Public Property Trend As String = ""
    Public Property DateClosed As Date? = Nothing
    Public Property KeyRisk As String = ""
    ''' <summary>
    ''' Read parses this with Val, so text that does not start with digits becomes 0.
    ''' </summary>
    Public Property Age As Long = 0
    ''' <summary>
    ''' Picks INSERT over UPDATE in both save methods. The constructor sets it True and Read sets it
    ''' False; the save methods read it but do not reset it.
    ''' </summary>
    Public Property IsNew As Boolean = False
    ''' <summary>
    ''' Comma list of the columns Save writes. On the first Save, "*" is replaced by the table's
    ''' full field list, and that list stays in the property for later saves. Each name is also used
    ''' to read the value of the property with the same name.
    ''' </summary>
    Public Property FieldsToUpdate As String = "*"
    ''' <summary>
    ''' Names in this comma list are sent by Save through the IsDate/CDate branch instead of being
    ''' passed as they are. A column added to the table as a date has to be listed here to get that
    ''' treatment.
    ''' </summary>
    Public Property DateFields As String = "ReportDate,DateRaised,DateDue,DateClosed"

    ''' <summary>
    ''' A new object counts as unsaved, so Save will insert it. ID stays 0 unless the caller sets -1
    ''' to get a generated key.
    ''' </summary>
    Public Sub New()
        IsNew = True
    End Sub

    ''' <summary>
    ''' Runs one delete per entry, each passed through Val. So "12" deletes ID 12, "12;13" deletes
    ''' only ID 12 because Val stops at the first non-numeric character, and "abc" becomes 0. An
    ''' empty list runs no query.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))
        Dim I As Integer

        For I = 0 To Records.Count - 1
            Dim ID As String = Records(I).ToString
            SQLCompact.RunQuery("delete from Risks where ID = " & Val(ID), True)
        Next

    End Sub

    ''' <summary>
    ''' Uses the same Val conversion as Delete: "  7 " deletes ID 7, since Val skips spaces, and ""
    ''' targets ID 0.
    ''' </summary>
    Public Shared Sub DeleteByID(ByVal StrID As String)
        SQLCompact.RunQuery("delete from Risks where ID = " & Val(StrID), True)
    End Sub

    ''' <summary>
    ''' Removes every row that ImportFile stamped with this SourceFile value; StrID holds that file
    ''' value here. Single quotes are doubled for the SQL literal, so a'b.csv becomes 'a''b.csv'.
    ''' </summary>
    Public Shared Sub DeleteForFile(ByVal StrID As String)
        SQLCompact.RunQuery("delete from [Risks] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub

    ''' <summary>
    ''' count(ID) skips rows whose ID is NULL. The result is read back as text and converted with
    ''' Val, then CInt, so an empty table gives 0.
    ''' </summary>
    Public Shared Function Count() As Integer
        Dim ds As New DataSet
        ds = OpenDataSet("select count(ID) as Records from [Risks]")
        Count = CInt(Val(ds.Tables(0).Rows(0).Item("Records").ToString))
        ds.Dispose()
    End Function

    ''' <summary>
    ''' Searches the ID column for sID, passing "Long" as the column type, the same type string
    ''' every ...ByID getter below passes.
    ''' </summary>
    Public Shared Function Exists(ByVal sID As String) As Boolean
        Exists = RecordExists("Risks", "ID", sID, "Long")
    End Function

    ''' <summary>
    ''' Loads one row by ID into the properties and marks the object as existing, so the next Save
    ''' updates instead of inserting. Only the first row of the first table is read. If RecordSeek
    ''' returns no rows, Rows(0) throws before any property changes, so the object keeps its
    ''' previous values.
    ''' </summary>
    Public Sub Read(ByVal sID As String)
        Dim ds As New DataSet
        ds = RecordSeek("Risks", "ID", sID, "*", "Long")
        With ds.Tables(0).Rows(0)
            ' Numeric columns go through ToString and then Val, so DBNull becomes "" and then 0.
            ' An empty key therefore reads back as 0.
            Me.ID = Val(.Item("ID").ToString)
            ' An empty column, which DBNull prints as "", leaves the date Nothing. Any other text
            ' goes through IsDate and CDate.
            Me.ReportDate = If(.Item("ReportDate").ToString = "", Nothing, IIf(IsDate(.Item("ReportDate")), CDate(.Item("ReportDate")), Nothing))
            Me.PortfolioID = Val(.Item("PortfolioID").ToString)
            ' Text columns use ToString, so DBNull becomes an empty string, never Nothing.
            Me.PortfolioName = (.Item("PortfolioName").ToString)
            Me.WorkstreamID = Val(.Item("WorkstreamID").ToString)
            Me.WorkstreamName = (.Item("WorkstreamName").ToString)
            Me.ProjectID = Val(.Item("ProjectID").ToString)
            Me.ProjectName = (.Item("ProjectName").ToString)
            Me.CategoryID = Val(.Item("CategoryID").ToString)
            Me.CategoryName = (.Item("CategoryName").ToString)
            Me.Title = (.Item("Title").ToString)
            Me.Description = (.Item("Description").ToString)
            Me.ImpactID = Val(.Item("ImpactID").ToString)
            Me.ImpactName = (.Item("ImpactName").ToString)
            Me.ImpactRAG = (.Item("ImpactRAG").ToString)
            Me.DateRaised = If(.Item("DateRaised").ToString = "", Nothing, IIf(IsDate(.Item("DateRaised")), CDate(.Item("DateRaised")), Nothing))
            Me.RaisedByID = Val(.Item("RaisedByID").ToString)
            Me.RaisedByName = (.Item("RaisedByName").ToString)
            Me.AssignedToID = Val(.Item("AssignedToID").ToString)
            Me.AssignedToName = (.Item("AssignedToName").ToString)
            Me.DateDue = If(.Item("DateDue").ToString = "", Nothing, IIf(IsDate(.Item("DateDue")), CDate(.Item("DateDue")), Nothing))
            Me.Mitigation = (.Item("Mitigation").ToString)
            Me.ProbabilityID = Val(.Item("ProbabilityID").ToString)
            Me.ProbabilityName = (.Item("ProbabilityName").ToString)
            Me.StatusID = Val(.Item("StatusID").ToString)
            Me.StatusName = (.Item("StatusName").ToString)
            Me.CostImplications = (.Item("CostImplications").ToString)
            Me.TimeImplications = (.Item("TimeImplications").ToString)
            Me.Trend = (.Item("Trend").ToString)
            ' DateClosed uses the same empty-or-IsDate handling as the other three date columns.
            Me.DateClosed = If(.Item("DateClosed").ToString = "", Nothing, IIf(IsDate(.Item("DateClosed")), CDate(.Item("DateClosed")), Nothing))
            Me.KeyRisk = (.Item("KeyRisk").ToString)
            Me.Age = Val(.Item("Age").ToString)
            ' Set last, so it only turns False once every column above has been read without an
            ' exception.
            Me.IsNew = False
        End With
        ds.Dispose()
    End Sub

    ''' <summary>
    ''' The IDBy... lookups each call RecordReadToMv on Risks with the search column, the value as
    ''' text, ID as the column to return, ";" as the separator argument, and the search column's
    ''' type. This Long overload only converts the key to text and otherwise matches the String
    ''' overload further down.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As Long) As String
        IDByID = RecordReadToMv("Risks", "ID", ID.ToString, "ID", ";", "Long")
    End Function

    ''' <summary>
    ''' Date lookups send the value through Date.ToString, which follows the current culture's
    ''' format, and tag it "Date". The same date can therefore produce different text on servers
    ''' with different culture settings.
    ''' </summary>
    Public Shared Function IDByReportDate(ByVal ReportDate As Date) As String
        IDByReportDate = RecordReadToMv("Risks", "ReportDate", ReportDate.ToString, "ID", ";", "Date")
    End Function

    Public Shared Function IDByPortfolioID(ByVal PortfolioID As Long) As String
        IDByPortfolioID = RecordReadToMv("Risks", "PortfolioID", PortfolioID.ToString, "ID", ";", "Long")
    End Function

    ''' <summary>
    ''' String lookups pass the text unchanged and tag it "String". Calling ToString on a Nothing
    ''' argument throws NullReferenceException before any query runs.
    ''' </summary>
    Public Shared Function IDByPortfolioName(ByVal PortfolioName As String) As String
        IDByPortfolioName = RecordReadToMv("Risks", "PortfolioName", PortfolioName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByWorkstreamID(ByVal WorkstreamID As Long) As String
        IDByWorkstreamID = RecordReadToMv("Risks", "WorkstreamID", WorkstreamID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByWorkstreamName(ByVal WorkstreamName As String) As String
        IDByWorkstreamName = RecordReadToMv("Risks", "WorkstreamName", WorkstreamName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByProjectID(ByVal ProjectID As Long) As String
        IDByProjectID = RecordReadToMv("Risks", "ProjectID", ProjectID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByProjectName(ByVal ProjectName As String) As String
        IDByProjectName = RecordReadToMv("Risks", "ProjectName", ProjectName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByCategoryID(ByVal CategoryID As Long) As String
        IDByCategoryID = RecordReadToMv("Risks", "CategoryID", CategoryID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByCategoryName(ByVal CategoryName As String) As String
        IDByCategoryName = RecordReadToMv("Risks", "CategoryName", CategoryName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByTitle(ByVal Title As String) As String
        IDByTitle = RecordReadToMv("Risks", "Title", Title.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByDescription(ByVal Description As String) As String
        IDByDescription = RecordReadToMv("Risks", "Description", Description.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByImpactID(ByVal ImpactID As Long) As String
        IDByImpactID = RecordReadToMv("Risks", "ImpactID", ImpactID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByImpactName(ByVal ImpactName As String) As String
        IDByImpactName = RecordReadToMv("Risks", "ImpactName", ImpactName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByImpactRAG(ByVal ImpactRAG As String) As String
        IDByImpactRAG = RecordReadToMv("Risks", "ImpactRAG", ImpactRAG.ToString, "ID", ";", "String")
    End Function

    ''' <summary>
    ''' Same culture-formatted text as IDByReportDate, applied to the DateRaised column.
    ''' </summary>
    Public Shared Function IDByDateRaised(ByVal DateRaised As Date) As String
        IDByDateRaised = RecordReadToMv("Risks", "DateRaised", DateRaised.ToString, "ID", ";", "Date")
    End Function

    Public Shared Function IDByRaisedByID(ByVal RaisedByID As Long) As String
        IDByRaisedByID = RecordReadToMv("Risks", "RaisedByID", RaisedByID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByRaisedByName(ByVal RaisedByName As String) As String
        IDByRaisedByName = RecordReadToMv("Risks", "RaisedByName", RaisedByName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByAssignedToID(ByVal AssignedToID As Long) As String
        IDByAssignedToID = RecordReadToMv("Risks", "AssignedToID", AssignedToID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByAssignedToName(ByVal AssignedToName As String) As String
        IDByAssignedToName = RecordReadToMv("Risks", "AssignedToName", AssignedToName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByDateDue(ByVal DateDue As Date) As String
        IDByDateDue = RecordReadToMv("Risks", "DateDue", DateDue.ToString, "ID", ";", "Date")
    End Function

    Public Shared Function IDByRecommendations(ByVal Recommendations As String) As String
        IDByRecommendations = RecordReadToMv("Risks", "Recommendations", Recommendations.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByPriorityID(ByVal PriorityID As Long) As String
        IDByPriorityID = RecordReadToMv("Risks", "PriorityID", PriorityID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByPriorityName(ByVal PriorityName As String) As String
        IDByPriorityName = RecordReadToMv("Risks", "PriorityName", PriorityName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByStatusID(ByVal StatusID As Long) As String
        IDByStatusID = RecordReadToMv("Risks", "StatusID", StatusID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByStatusName(ByVal StatusName As String) As String
        IDByStatusName = RecordReadToMv("Risks", "StatusName", StatusName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByPotentialImpact(ByVal PotentialImpact As String) As String
        IDByPotentialImpact = RecordReadToMv("Risks", "PotentialImpact", PotentialImpact.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByCostImplications(ByVal CostImplications As String) As String
        IDByCostImplications = RecordReadToMv("Risks", "CostImplications", CostImplications.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByTimeImplications(ByVal TimeImplications As String) As String
        IDByTimeImplications = RecordReadToMv("Risks", "TimeImplications", TimeImplications.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByTrend(ByVal Trend As String) As String
        IDByTrend = RecordReadToMv("Risks", "Trend", Trend.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByDateClosed(ByVal DateClosed As Date) As String
        IDByDateClosed = RecordReadToMv("Risks", "DateClosed", DateClosed.ToString, "ID", ";", "Date")
    End Function

    Public Shared Function IDByKeyChallenge(ByVal KeyChallenge As String) As String
        IDByKeyChallenge = RecordReadToMv("Risks", "KeyChallenge", KeyChallenge.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByAge(ByVal Age As Long) As String
        IDByAge = RecordReadToMv("Risks", "Age", Age.ToString, "ID", ";", "Long")
    End Function

    ''' <summary>
    ''' Takes the key already as text and tags it "Long", like the Long overload above.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As String) As String
        IDByID = RecordReadToMv("Risks", "ID", ID, "ID", ";", "Long")
    End Function

    ''' <summary>
    ''' The ...ByID getters reverse the lookups above. They search the ID column, which is why every
    ''' one passes "Long" even when the returned column holds text or dates, and they return the
    ''' named column as a String.
    ''' </summary>
    Public Shared Function ReportDateByID(ByVal ID As String) As String
        ReportDateByID = RecordReadToMv("Risks", "ID", ID, "ReportDate", ";", "Long")
    End Function

    Public Shared Function PortfolioIDByID(ByVal ID As String) As String
        PortfolioIDByID = RecordReadToMv("Risks", "ID", ID, "PortfolioID", ";", "Long")
    End Function

    Public Shared Function PortfolioNameByID(ByVal ID As String) As String
        PortfolioNameByID = RecordReadToMv("Risks", "ID", ID, "PortfolioName", ";", "Long")
    End Function

    Public Shared Function WorkstreamIDByID(ByVal ID As String) As String
        WorkstreamIDByID = RecordReadToMv("Risks", "ID", ID, "WorkstreamID", ";", "Long")
    End Function

    Public Shared Function WorkstreamNameByID(ByVal ID As String) As String
        WorkstreamNameByID = RecordReadToMv("Risks", "ID", ID, "WorkstreamName", ";", "Long")
    End Function

    Public Shared Function ProjectIDByID(ByVal ID As String) As String
        ProjectIDByID = RecordReadToMv("Risks", "ID", ID, "ProjectID", ";", "Long")
    End Function

    Public Shared Function ProjectNameByID(ByVal ID As String) As String
        ProjectNameByID = RecordReadToMv("Risks", "ID", ID, "ProjectName", ";", "Long")
    End Function

    Public Shared Function CategoryIDByID(ByVal ID As String) As String
        CategoryIDByID = RecordReadToMv("Risks", "ID", ID, "CategoryID", ";", "Long")
    End Function

    Public Shared Function CategoryNameByID(ByVal ID As String) As String
        CategoryNameByID = RecordReadToMv("Risks", "ID", ID, "CategoryName", ";", "Long")
    End Function

    Public Shared Function TitleByID(ByVal ID As String) As String
        TitleByID = RecordReadToMv("Risks", "ID", ID, "Title", ";", "Long")
    End Function

    Public Shared Function DescriptionByID(ByVal ID As String) As String
        DescriptionByID = RecordReadToMv("Risks", "ID", ID, "Description", ";", "Long")
    End Function

    Public Shared Function ImpactIDByID(ByVal ID As String) As String
        ImpactIDByID = RecordReadToMv("Risks", "ID", ID, "ImpactID", ";", "Long")
    End Function

    Public Shared Function ImpactNameByID(ByVal ID As String) As String
        ImpactNameByID = RecordReadToMv("Risks", "ID", ID, "ImpactName", ";", "Long")
    End Function

    Public Shared Function ImpactRAGByID(ByVal ID As String) As String
        ImpactRAGByID = RecordReadToMv("Risks", "ID", ID, "ImpactRAG", ";", "Long")
    End Function

    ''' <summary>
    ''' Returns the date as text, not as a Date. Callers that need a Date have to parse it, for
    ''' example with IsDate and CDate as Read does.
    ''' </summary>
    Public Shared Function DateRaisedByID(ByVal ID As String) As String
        DateRaisedByID = RecordReadToMv("Risks", "ID", ID, "DateRaised", ";", "Long")
    End Function

    Public Shared Function RaisedByIDByID(ByVal ID As String) As String
        RaisedByIDByID = RecordReadToMv("Risks", "ID", ID, "RaisedByID", ";", "Long")
    End Function

    Public Shared Function RaisedByNameByID(ByVal ID As String) As String
        RaisedByNameByID = RecordReadToMv("Risks", "ID", ID, "RaisedByName", ";", "Long")
    End Function

    Public Shared Function AssignedToIDByID(ByVal ID As String) As String
        AssignedToIDByID = RecordReadToMv("Risks", "ID", ID, "AssignedToID", ";", "Long")
    End Function

    Public Shared Function AssignedToNameByID(ByVal ID As String) As String
        AssignedToNameByID = RecordReadToMv("Risks", "ID", ID, "AssignedToName", ";", "Long")
    End Function

    Public Shared Function DateDueByID(ByVal ID As String) As String
        DateDueByID = RecordReadToMv("Risks", "ID", ID, "DateDue", ";", "Long")
    End Function

    Public Shared Function RecommendationsByID(ByVal ID As String) As String
        RecommendationsByID = RecordReadToMv("Risks", "ID", ID, "Recommendations", ";", "Long")
    End Function

    Public Shared Function PriorityIDByID(ByVal ID As String) As String
        PriorityIDByID = RecordReadToMv("Risks", "ID", ID, "PriorityID", ";", "Long")
    End Function

    Public Shared Function PriorityNameByID(ByVal ID As String) As String
        PriorityNameByID = RecordReadToMv("Risks", "ID", ID, "PriorityName", ";", "Long")
    End Function

    Public Shared Function StatusIDByID(ByVal ID As String) As String
        StatusIDByID = RecordReadToMv("Risks", "ID", ID, "StatusID", ";", "Long")
    End Function

    Public Shared Function StatusNameByID(ByVal ID As String) As String
        StatusNameByID = RecordReadToMv("Risks", "ID", ID, "StatusName", ";", "Long")
    End Function

    Public Shared Function PotentialImpactByID(ByVal ID As String) As String
        PotentialImpactByID = RecordReadToMv("Risks", "ID", ID, "PotentialImpact", ";", "Long")
    End Function

    Public Shared Function CostImplicationsByID(ByVal ID As String) As String
        CostImplicationsByID = RecordReadToMv("Risks", "ID", ID, "CostImplications", ";", "Long")
    End Function

    Public Shared Function TimeImplicationsByID(ByVal ID As String) As String
        TimeImplicationsByID = RecordReadToMv("Risks", "ID", ID, "TimeImplications", ";", "Long")
    End Function

    Public Shared Function TrendByID(ByVal ID As String) As String
        TrendByID = RecordReadToMv("Risks", "ID", ID, "Trend", ";", "Long")
    End Function

    Public Shared Function DateClosedByID(ByVal ID As String) As String
        DateClosedByID = RecordReadToMv("Risks", "ID", ID, "DateClosed", ";", "Long")
    End Function

    Public Shared Function KeyChallengeByID(ByVal ID As String) As String
        KeyChallengeByID = RecordReadToMv("Risks", "ID", ID, "KeyChallenge", ";", "Long")
    End Function

    Public Shared Function AgeByID(ByVal ID As String) As String
        AgeByID = RecordReadToMv("Risks", "ID", ID, "Age", ";", "Long")
    End Function

    ''' <summary>
    ''' The ...List helpers call TableDistinctList for one column with format "{0}", forwarding
    ''' bAddNone, bIsDate and FldDelim unchanged. The defaults are False, False and ";".
    ''' </summary>
    Public Shared Function IDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        IDList = TableDistinctList("Risks", "ID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    ''' <summary>
    ''' The column type is not applied automatically: bIsDate stays False for date columns such as
    ''' this one unless the caller passes True.
    ''' </summary>
    Public Shared Function ReportDateList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        ReportDateList = TableDistinctList("Risks", "ReportDate", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function PortfolioIDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        PortfolioIDList = TableDistinctList("Risks", "PortfolioID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function PortfolioNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        PortfolioNameList = TableDistinctList("Risks", "PortfolioName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function WorkstreamIDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        WorkstreamIDList = TableDistinctList("Risks", "WorkstreamID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function WorkstreamNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        WorkstreamNameList = TableDistinctList("Risks", "WorkstreamName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function ProjectIDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        ProjectIDList = TableDistinctList("Risks", "ProjectID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function ProjectNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        ProjectNameList = TableDistinctList("Risks", "ProjectName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function CategoryIDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        CategoryIDList = TableDistinctList("Risks", "CategoryID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function CategoryNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        CategoryNameList = TableDistinctList("Risks", "CategoryName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function TitleList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        TitleList = TableDistinctList("Risks", "Title", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function DescriptionList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        DescriptionList = TableDistinctList("Risks", "Description", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function ImpactIDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        ImpactIDList = TableDistinctList("Risks", "ImpactID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function ImpactNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        ImpactNameList = TableDistinctList("Risks", "ImpactName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function ImpactRAGList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        ImpactRAGList = TableDistinctList("Risks", "ImpactRAG", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    ''' <summary>
    ''' Like ReportDateList, this date column relies on the caller to pass bIsDate.
    ''' </summary>
    Public Shared Function DateRaisedList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        DateRaisedList = TableDistinctList("Risks", "DateRaised", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function RaisedByIDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        RaisedByIDList = TableDistinctList("Risks", "RaisedByID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function RaisedByNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        RaisedByNameList = TableDistinctList("Risks", "RaisedByName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function AssignedToIDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        AssignedToIDList = TableDistinctList("Risks", "AssignedToID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function AssignedToNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        AssignedToNameList = TableDistinctList("Risks", "AssignedToName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function DateDueList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        DateDueList = TableDistinctList("Risks", "DateDue", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function RecommendationsList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        RecommendationsList = TableDistinctList("Risks", "Recommendations", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function PriorityIDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        PriorityIDList = TableDistinctList("Risks", "PriorityID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function PriorityNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        PriorityNameList = TableDistinctList("Risks", "PriorityName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function StatusIDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        StatusIDList = TableDistinctList("Risks", "StatusID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function StatusNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        StatusNameList = TableDistinctList("Risks", "StatusName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function PotentialImpactList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        PotentialImpactList = TableDistinctList("Risks", "PotentialImpact", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function CostImplicationsList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        CostImplicationsList = TableDistinctList("Risks", "CostImplications", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function TimeImplicationsList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        TimeImplicationsList = TableDistinctList("Risks", "TimeImplications", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function TrendList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        TrendList = TableDistinctList("Risks", "Trend", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    ''' <summary>
    ''' Same caller-supplied bIsDate rule as the other date lists.
    ''' </summary>
    Public Shared Function DateClosedList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        DateClosedList = TableDistinctList("Risks", "DateClosed", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function KeyChallengeList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        KeyChallengeList = TableDistinctList("Risks", "KeyChallenge", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function AgeList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        AgeList = TableDistinctList("Risks", "Age", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    ''' <summary>
    ''' Loads comma-separated text into Risks, one row per non-blank line, and stamps each row with
    ''' SourceFile so DeleteForFile and the clean-up below can find it again. Rows from an earlier
    ''' import of the same SourceFile are deleted first, so importing a file twice replaces its rows
    ''' instead of duplicating them. No transaction is opened here, so if a line fails, the old rows
    ''' are already gone and the earlier lines of this file stay inserted.
    ''' </summary>
    Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)
        Dim sqlCmd As New SqlCeCommand
        Dim sqlString As String
        Dim lngID As Integer

        'Clean up
        RunQuery("delete from [Risks] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)

        ' Splits only on vbNewLine (carriage return plus line feed). Text that uses bare line
        ' feeds stays one long line here.
        Dim aryLines() As String = Split(FileData, vbNewLine)
        Dim I As Integer
        ' LBound is 0 for the array Split returns, so every line from first to last is visited.
        For I = LBound(aryLines) To UBound(aryLines)
            Dim strLine As String = aryLines(I).Trim

            ' Len of a non-empty trimmed line is non-zero and counts as True, so blank and
            ' whitespace-only lines are skipped.
            If Len(strLine) Then
                ' This is a plain comma split with no quote handling. A comma inside a value
                ' shifts every later value one field to the right.
                Dim aryField() As String = Split(strLine, ",")
                ' Resizes to 33 slots (indexes 0 to 32), so short lines can be indexed without
                ' error. Missing slots are Nothing, which & "" turns into "", and values past
                ' index 32 are dropped. For example, "x, 7 ,Alpha" gives ReportDate "X",
                ' PortfolioID "7", PortfolioName "ALPHA" and "" for every later field.
                ReDim Preserve aryField(32)

                ' Field 0 always exists after Split, so it needs no & "" guard. Every value is
                ' trimmed and upper-cased, so imported text is stored in capitals.
                Dim ReportDate As String = aryField(0).Trim.ToUpper
                Dim PortfolioID As String = (aryField(1) & "").Trim.ToUpper
                Dim PortfolioName As String = (aryField(2) & "").Trim.ToUpper
                Dim WorkstreamID As String = (aryField(3) & "").Trim.ToUpper
                Dim WorkstreamName As String = (aryField(4) & "").Trim.ToUpper
                Dim ProjectID As String = (aryField(5) & "").Trim.ToUpper
                Dim ProjectName As String = (aryField(6) & "").Trim.ToUpper
                Dim CategoryID As String = (aryField(7) & "").Trim.ToUpper
                Dim CategoryName As String = (aryField(8) & "").Trim.ToUpper
                Dim Title As String = (aryField(9) & "").Trim.ToUpper
                Dim Description As String = (aryField(10) & "").Trim.ToUpper
                Dim ImpactID As String = (aryField(11) & "").Trim.ToUpper
                Dim ImpactName As String = (aryField(12) & "").Trim.ToUpper
                Dim ImpactRAG As String = (aryField(13) & "").Trim.ToUpper
                Dim DateRaised As String = (aryField(14) & "").Trim.ToUpper
                Dim RaisedByID As String = (aryField(15) & "").Trim.ToUpper
                Dim RaisedByName As String = (aryField(16) & "").Trim.ToUpper
                Dim AssignedToID As String = (aryField(17) & "").Trim.ToUpper
                Dim AssignedToName As String = (aryField(18) & "").Trim.ToUpper
                Dim DateDue As String = (aryField(19) & "").Trim.ToUpper
                ' Field 20 goes into @Recommendations, which the INSERT below writes to the
                ' Mitigation column.
                Dim Recommendations As String = (aryField(20) & "").Trim.ToUpper
                ' Fields 21 and 22 reach the ProbabilityID and ProbabilityName columns through
                ' @PriorityID and @PriorityName.
                Dim PriorityID As String = (aryField(21) & "").Trim.ToUpper
                Dim PriorityName As String = (aryField(22) & "").Trim.ToUpper
                Dim StatusID As String = (aryField(23) & "").Trim.ToUpper
                Dim StatusName As String = (aryField(24) & "").Trim.ToUpper
                Dim PotentialImpact As String = (aryField(25) & "").Trim.ToUpper
                Dim CostImplications As String = (aryField(26) & "").Trim.ToUpper
                Dim TimeImplications As String = (aryField(27) & "").Trim.ToUpper
                Dim Trend As String = (aryField(28) & "").Trim.ToUpper
                Dim DateClosed As String = (aryField(29) & "").Trim.ToUpper
                ' Field 30 reaches the KeyRisk column through @KeyChallenge.
                Dim KeyChallenge As String = (aryField(30) & "").Trim.ToUpper
                Dim Age As String = (aryField(31) & "").Trim.ToUpper

                'Run Insert
                lngID = Val(TableMaxValue("Risks", "ID", "") + 1)
                ' The placeholder in each VALUES slot decides which column a parameter lands in.
                ' Renaming a parameter below means renaming it in this statement as well.
                sqlString = "INSERT INTO Risks (ID,ReportDate,PortfolioID,PortfolioName,WorkstreamID,WorkstreamName,ProjectID,ProjectName,CategoryID,CategoryName,Title,Description,ImpactID,ImpactName,ImpactRAG,DateRaised,RaisedByID,RaisedByName,AssignedToID,AssignedToName,DateDue,Mitigation,ProbabilityID,ProbabilityName,StatusID,StatusName,CostImplications,TimeImplications,Trend,DateClosed,KeyRisk,Age,SourceFile) VALUES (@ID,@ReportDate,@PortfolioID,@PortfolioName,@WorkstreamID,@WorkstreamName,@ProjectID,@ProjectName,@CategoryID,@CategoryName,@Title,@Description,@ImpactID,@ImpactName,@ImpactRAG,@DateRaised,@RaisedByID,@RaisedByName,@AssignedToID,@AssignedToName,@DateDue,@Recommendations,@PriorityID,@PriorityName,@StatusID,@StatusName,@CostImplications,@TimeImplications,@Trend,@DateClosed,@KeyChallenge,@Age,@SourceFile)"
                sqlCmd = OpenCommand(sqlString)
                With sqlCmd
                    ' The command comes back from OpenCommand for every line, and clearing first
                    ' means each row starts with no parameters.
                    .Parameters.Clear()
                    .Parameters.AddWithValue("@ID", lngID)
                    ' Empty text and text that IsDate rejects both go in as DBNull. The
                    ' short-circuit If() calls CDate only after IsDate passes, and CObj gives both
                    ' branches the type Object.
                    If Len(ReportDate) = 0 Then
                        .Parameters.AddWithValue("@ReportDate", DBNull.Value)
                    Else
                        .Parameters.AddWithValue("@ReportDate", If(IsDate(ReportDate), CObj(CDate(ReportDate)), DBNull.Value))
                    End If
                    ' Numeric columns use Val, so blank or non-numeric text is stored as 0, and
                    ' "12A" is stored as 12.
                    .Parameters.AddWithValue("@PortfolioID", Val(PortfolioID))
                    .Parameters.AddWithValue("@PortfolioName", (PortfolioName))
                    .Parameters.AddWithValue("@WorkstreamID", Val(WorkstreamID))
                    .Parameters.AddWithValue("@WorkstreamName", (WorkstreamName))
                    .Parameters.AddWithValue("@ProjectID", Val(ProjectID))
                    .Parameters.AddWithValue("@ProjectName", (ProjectName))
                    .Parameters.AddWithValue("@CategoryID", Val(CategoryID))
                    .Parameters.AddWithValue("@CategoryName", (CategoryName))
                    .Parameters.AddWithValue("@Title", (Title))
                    .Parameters.AddWithValue("@Description", (Description))
                    .Parameters.AddWithValue("@ImpactID", Val(ImpactID))
                    .Parameters.AddWithValue("@ImpactName", (ImpactName))
                    .Parameters.AddWithValue("@ImpactRAG", (ImpactRAG))
                    ' Same empty/IsDate/DBNull rule as ReportDate.
                    If Len(DateRaised) = 0 Then
                        .Parameters.AddWithValue("@DateRaised", DBNull.Value)
                    Else
                        .Parameters.AddWithValue("@DateRaised", If(IsDate(DateRaised), CObj(CDate(DateRaised)), DBNull.Value))
                    End If
                    .Parameters.AddWithValue("@RaisedByID", Val(RaisedByID))
                    .Parameters.AddWithValue("@RaisedByName", (RaisedByName))
                    .Parameters.AddWithValue("@AssignedToID", Val(AssignedToID))
                    .Parameters.AddWithValue("@AssignedToName", (AssignedToName))
                    If Len(DateDue) = 0 Then
                        .Parameters.AddWithValue("@DateDue", DBNull.Value)
                    Else
                        .Parameters.AddWithValue("@DateDue", If(IsDate(DateDue), CObj(CDate(DateDue)), DBNull.Value))
                    End If
                    .Parameters.AddWithValue("@Recommendations", (Recommendations))
                    .Parameters.AddWithValue("@PriorityID", Val(PriorityID))
                    .Parameters.AddWithValue("@PriorityName", (PriorityName))
                    .Parameters.AddWithValue("@StatusID", Val(StatusID))
                    .Parameters.AddWithValue("@StatusName", (StatusName))
                    .Parameters.AddWithValue("@PotentialImpact", (PotentialImpact))
                    .Parameters.AddWithValue("@CostImplications", (CostImplications))
                    .Parameters.AddWithValue("@TimeImplications", (TimeImplications))
                    .Parameters.AddWithValue("@Trend", (Trend))
                    ' Same empty/IsDate/DBNull rule as ReportDate.
                    If Len(DateClosed) = 0 Then
                        .Parameters.AddWithValue("@DateClosed", DBNull.Value)
                    Else
                        .Parameters.AddWithValue("@DateClosed", If(IsDate(DateClosed), CObj(CDate(DateClosed)), DBNull.Value))
                    End If
                    .Parameters.AddWithValue("@KeyChallenge", (KeyChallenge))
                    .Parameters.AddWithValue("@Age", Val(Age))
                    ' SourceFile is stored exactly as given, without the trimming and upper-casing
                    ' applied to the fields, so it matches the raw value used by the clean-up
                    ' delete.
                    .Parameters.AddWithValue("@SourceFile", SourceFile)
                    .ExecuteNonQuery()
                    ' The shared connection is closed after every row, not once at the end of the
                    ' file.
                    SQLCompact.Connection.Close()
                End With

            End If
        Next

    End Sub

    ''' <summary>
    ''' Writes the object using SQL built at run time. FieldsToUpdate names the columns, clsDL
    ''' builds the INSERT or UPDATE text with ID as the key, and each value is read from the
    ''' property of the same name through clsDL.PropertyGet. Setting FieldsToUpdate to a subset lets
    ''' an update write only those columns.
    ''' </summary>
    Public Sub Save()
        Dim sTable As String = "Risks"
        Dim sIDField As String = "ID"
        Dim sqlCmd As New SqlCeCommand
        Dim sqlString As String
        Dim lngTemp As Integer
        Dim strParams As String

        'Get new ID
        If ID = -1 Then
            ID = SQLCompact.TableMaxValue(sTable, sIDField, "") + 1
            IsNew = True
        End If

        'Save
        If FieldsToUpdate = "*" Then FieldsToUpdate = SQLCompact.Table_FieldNames(sTable, False, ",")
        strParams = clsDL.MvPrefixBy(FieldsToUpdate, "@", ",")
        ' Parameters below are named "@" plus each column name, so the text clsDL builds has to
        ' use the same placeholder names.
        If IsNew Then
            sqlString = clsDL.BuildInsertCommand(sTable, FieldsToUpdate, ",")
        Else
            sqlString = clsDL.BuildUpdateCommand(sTable, FieldsToUpdate, sIDField, ",")
        End If
        sqlCmd = OpenCommand(sqlString)
        ' The same comma list drives the parameter loop: one parameter per column, in list order.
        ' For example, "Title,DateDue" adds @Title from Me.Title and sends @DateDue through the
        ' date branch, because DateDue appears in DateFields.
        Dim ary() As String = Split(FieldsToUpdate, ",")
        Dim intUBound As Integer = UBound(ary)
        Dim intDatePos As Integer
        With sqlCmd
            .Parameters.Clear()
            For lngTemp = 0 To intUBound
                Dim strTemp As String = ary(lngTemp).ToString
                ' A position greater than zero means the column name was found in DateFields,
                ' which selects the date handling.
                intDatePos = clsDL.MvSearch(DateFields, strTemp, ",")
                If intDatePos > 0 Then
                    If Len(strTemp) = 0 Then
                        .Parameters.AddWithValue("@" & strTemp, DBNull.Value)
                    Else
                        .Parameters.AddWithValue("@" & strTemp, IIf(IsDate(clsDL.PropertyGet(Me, strTemp)), CDate(clsDL.PropertyGet(Me, strTemp)), DBNull.Value))
                    End If
                Else
                    ' Non-date columns send the property value as returned, with no Val or
                    ' Nothing-to-DBNull conversion.
                    .Parameters.AddWithValue("@" & strTemp, clsDL.PropertyGet(Me, strTemp))
                End If
            Next
            .ExecuteNonQuery()
            SQLCompact.Connection.Close()
        End With
        ' The command is disposed after the connection is closed.
        sqlCmd.Dispose()
    End Sub


    ''' <summary>
    ''' Fixed-SQL counterpart of Save that always writes all 32 properties from ID to Age, and not
    ''' SourceFile. It ignores FieldsToUpdate and DateFields and uses the same -1 key rule.
    ''' </summary>
    Public Sub SaveOriginal()
        Dim sqlCmd As New SqlCeCommand
        Dim sqlString As String

        'Get new ID
        If ID = -1 Then
            ID = SQLCompact.TableMaxValue("Risks", "ID", "") + 1
            IsNew = True
        End If

        'Run Insert
        If IsNew = True Then
            sqlString = "INSERT INTO Risks (ID,ReportDate,PortfolioID,PortfolioName,WorkstreamID,WorkstreamName,ProjectID,ProjectName,CategoryID,CategoryName,Title,Description,ImpactID,ImpactName,ImpactRAG,DateRaised,RaisedByID,RaisedByName,AssignedToID,AssignedToName,DateDue,Mitigation,ProbabilityID,ProbabilityName,StatusID,StatusName,CostImplications,TimeImplications,Trend,DateClosed,KeyRisk,Age) VALUES (@ID,@ReportDate,@PortfolioID,@PortfolioName,@WorkstreamID,@WorkstreamName,@ProjectID,@ProjectName,@CategoryID,@CategoryName,@Title,@Description,@ImpactID,@ImpactName,@ImpactRAG,@DateRaised,@RaisedByID,@RaisedByName,@AssignedToID,@AssignedToName,@DateDue,@Mitigation,@ProbabilityID,@ProbabilityName,@StatusID,@StatusName,@CostImplications,@TimeImplications,@Trend,@DateClosed,@KeyRisk,@Age)"
        Else
            ' The UPDATE also sets ID to @ID, the same value it filters on, so the key itself does
            ' not change.
            sqlString = "UPDATE Risks SET ID = @ID, ReportDate = @ReportDate, PortfolioID = @PortfolioID, PortfolioName = @PortfolioName, WorkstreamID = @WorkstreamID, WorkstreamName = @WorkstreamName, ProjectID = @ProjectID, ProjectName = @ProjectName, CategoryID = @CategoryID, CategoryName = @CategoryName, Title = @Title, Description = @Description, ImpactID = @ImpactID, ImpactName = @ImpactName, ImpactRAG = @ImpactRAG, DateRaised = @DateRaised, RaisedByID = @RaisedByID, RaisedByName = @RaisedByName, AssignedToID = @AssignedToID, AssignedToName = @AssignedToName, DateDue = @DateDue, Mitigation = @Mitigation, ProbabilityID = @ProbabilityID, ProbabilityName = @ProbabilityName, StatusID = @StatusID, StatusName = @StatusName, CostImplications = @CostImplications, TimeImplications = @TimeImplications, Trend = @Trend, DateClosed = @DateClosed, KeyRisk = @KeyRisk, Age = @Age WHERE ID = @ID"
        End If
        sqlCmd = OpenCommand(sqlString)
        With sqlCmd
            .Parameters.Clear()
            .Parameters.AddWithValue("@ID", Val(ID))
            ' A Nothing date is sent as DBNull; a set date is sent through IsDate and CDate.
            If Me.ReportDate Is Nothing Then
                .Parameters.AddWithValue("@ReportDate", DBNull.Value)
            Else
                .Parameters.AddWithValue("@ReportDate", IIf(IsDate(ReportDate), CDate(ReportDate), DBNull.Value))
            End If
            .Parameters.AddWithValue("@PortfolioID", Val(Me.PortfolioID))
            .Parameters.AddWithValue("@PortfolioName", Me.PortfolioName)
            .Parameters.AddWithValue("@WorkstreamID", Val(Me.WorkstreamID))
            .Parameters.AddWithValue("@WorkstreamName", Me.WorkstreamName)
            .Parameters.AddWithValue("@ProjectID", Val(Me.ProjectID))
            .Parameters.AddWithValue("@ProjectName", Me.ProjectName)
            .Parameters.AddWithValue("@CategoryID", Val(Me.CategoryID))
            .Parameters.AddWithValue("@CategoryName", Me.CategoryName)
            .Parameters.AddWithValue("@Title", Me.Title)
            .Parameters.AddWithValue("@Description", Me.Description)
            .Parameters.AddWithValue("@ImpactID", Val(Me.ImpactID))
            .Parameters.AddWithValue("@ImpactName", Me.ImpactName)
            .Parameters.AddWithValue("@ImpactRAG", Me.ImpactRAG)
            If Me.DateRaised Is Nothing Then
                .Parameters.AddWithValue("@DateRaised", DBNull.Value)
            Else
                .Parameters.AddWithValue("@DateRaised", IIf(IsDate(DateRaised), CDate(DateRaised), DBNull.Value))
            End If
            .Parameters.AddWithValue("@RaisedByID", Val(Me.RaisedByID))
            .Parameters.AddWithValue("@RaisedByName", Me.RaisedByName)
            .Parameters.AddWithValue("@AssignedToID", Val(Me.AssignedToID))
            .Parameters.AddWithValue("@AssignedToName", Me.AssignedToName)
            If Me.DateDue Is Nothing Then
                .Parameters.AddWithValue("@DateDue", DBNull.Value)
            Else
                .Parameters.AddWithValue("@DateDue", IIf(IsDate(DateDue), CDate(DateDue), DBNull.Value))
            End If
            .Parameters.AddWithValue("@ProbabilityID", Val(Me.ProbabilityID))
            .Parameters.AddWithValue("@ProbabilityName", Me.ProbabilityName)
            .Parameters.AddWithValue("@StatusID", Val(Me.StatusID))
            .Parameters.AddWithValue("@StatusName", Me.StatusName)
            .Parameters.AddWithValue("@Mitigation", Me.Mitigation)
            .Parameters.AddWithValue("@CostImplications", Me.CostImplications)
            .Parameters.AddWithValue("@TimeImplications", Me.TimeImplications)
            .Parameters.AddWithValue("@Trend", Me.Trend)
            If Me.DateClosed Is Nothing Then
                .Parameters.AddWithValue("@DateClosed", DBNull.Value)
            Else
                .Parameters.AddWithValue("@DateClosed", IIf(IsDate(DateClosed), CDate(DateClosed), DBNull.Value))
            End If
            .Parameters.AddWithValue("@KeyRisk", Me.KeyRisk)
            .Parameters.AddWithValue("@Age", Val(Me.Age))
            .ExecuteNonQuery()
            SQLCompact.Connection.Close()
        End With
        sqlCmd.Dispose()
    End Sub

    ''' <summary>
    ''' Configures the clsFineUI.Grid helper for the Risks table and binds it to grdViews. All
    ''' settings live on that helper, reached by its class name, so the order matters: Clear first,
    ''' then columns and Filter before BuildSelectCommand, and Update last.
    ''' </summary>
    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, SearchField As String, SearchFor As String)
        'Set defaults
        clsFineUI.Grid.Clear(grdViews, "", "")
        clsFineUI.Grid.TableName = "Risks"
        clsFineUI.Grid.DataKeyNames = "ID"
        ' Shows 21 rows per page; IsDatabasePaging is set to False further down.
        clsFineUI.Grid.PageSize = 21
        clsFineUI.Grid.AllowPaging = True
        clsFineUI.Grid.AllowSorting = True
        clsFineUI.Grid.LoadMask = False

        clsFineUI.Grid.Title = "Risks"
        clsFineUI.Grid.ShowBorder = False
        clsFineUI.Grid.ShowHeader = False
        clsFineUI.Grid.EnableRowNumber = False
        clsFineUI.Grid.AutoHeight = True
        clsFineUI.Grid.AutoPostBack = False
        clsFineUI.Grid.EnableCheckBoxSelect = True
        clsFineUI.Grid.AutoWidth = True
        clsFineUI.Grid.EnableAlternateRowColor = True

        clsFineUI.Grid.EnableCollapse = True
        clsFineUI.Grid.EnableMouseOverColor = True
        clsFineUI.Grid.EnableMultiSelect = True
        clsFineUI.Grid.EnableViewState = False
        clsFineUI.Grid.EnableAjax = True
        clsFineUI.Grid.ColumnLines = True
        clsFineUI.Grid.ToolTipField = "Title"
        clsFineUI.Grid.IsDatabasePaging = False
        clsFineUI.Grid.ShowGridHeader = True
        clsFineUI.Grid.EnableHeaderMenu = True
        clsFineUI.Grid.EnableColumnHide = True

        'Add Columns
        clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("ReportDate", "Report Date", "{0:dd/MM/yyyy}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("ProjectName", "Project", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("Title", "Title", "{0}", "", "", True, "50", FineUI.TextAlign.Left, False)
        ' Impact shows an image chosen by ImpactRAG, so a value X loads ~/images/X.gif, with
        ' ImpactName as the text.
        clsFineUI.Grid.AddImageText("ImpactRAG", "ImpactName", "Impact", "~/images/{0}.gif", "{0}", "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("DateRaised", "Date Raised", "{0:dd/MM/yyyy}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddEditCloneDelete()
        clsFineUI.Grid.AddLikeComment()

        'Filter
        If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
            Dim strField As String = ""
            ' SearchField is used only if it matches a real column name, compared trimmed and
            ' case-insensitively, and the table's own spelling goes into the filter. An unknown
            ' name adds no filter in this call.
            For Each strName As String In Split(SQLCompact.Table_FieldNames("Risks", False, ","), ",")
                If String.Equals(strName.Trim, SearchField.Trim, StringComparison.OrdinalIgnoreCase) Then
                    strField = strName.Trim
                    Exit For
                End If
            Next
            If Len(strField) > 0 Then
                ' SearchFor has its quotes doubled and is wrapped in % wildcards. Field "title"
                ' and text can't give Title like '%can''t%'.
                clsFineUI.Grid.Filter = strField & " like '%" & Replace(SearchFor, "'", "''") & "%'"
            End If
        End If

        ' Rows sort by portfolio, then project, then title.
        clsFineUI.Grid.OrderBy = "PortfolioName,ProjectName,Title"
        clsFineUI.Grid.BuildSelectCommand()
        clsFineUI.Grid.UseSQLCompact = True
        ' Runs after BuildSelectCommand, so the grid uses the table, filter and order set above.
        clsFineUI.Grid.Update(Nothing)
    End Sub

    ''' <summary>
    ''' Fills a workbook template with the risks for one portfolio and workstream, saves it, calls
    ''' SaveAsImage, and stores PDFFileName under the "file" setting. ReportDone is cleared at the
    ''' start and set to "1" only at the very end. An exception part-way leaves it empty.
    ''' </summary>
    Public Shared Sub Report_ProjectRisks(ByVal strPortfolio As String, ByVal strWorkStream As String)
        Dim dr As DataRow
        Dim dtb As DataTable

        clsDL.SetParameter("ReportDone", "")

        Dim oXL As MyExcel
        oXL = New MyExcel
        With oXL
            Dim PMName As String = ""
            Dim ReportDate As String = ""

            'Define file names
            .Title = strPortfolio & " - " & strWorkStream
            ' Template and output both sit under ~/Files. For portfolio A and workstream B, the
            ' title is "A - B" and the target is File_CleanName("Project Risks - A - B") plus
            ' .xlsx.
            .SourceTemplate = "~/Files/project_Risks.xlsx"
            .TargetFile = "~/Files/" & File_CleanName("Project Risks - " & .Title) & ".xlsx"
            .OpenWorkBookFromTemplate()

            'Activate worksheet
            .ActivateWorkSheet("Risks")
            ' Eight output columns, A to H. Data starts at row 4, and rows 1 to 3 are not written
            ' here.
            .TotalColumns = 8
            .StartRow = 4
            Dim intX As Integer

            'Open matching records
            dtb = OpenDataTable("select projectname,categoryname,title,description,impactname,impactRAG,dateraised,raisedbyname,assignedtoname,datedue,recommendations,priorityname,costimplications,potentialimpact,timeimplications,trend,dateclosed,keychallenge,age from Risks where workstreamname = '" & Replace(strWorkStream, "'", "''") & "' and portfolioname = '" & Replace(strPortfolio, "'", "''") & "' order by projectname,reportdate;")
            Dim intRow As Integer = .StartRow

            'Process recordset
            For Each dr In dtb.Rows
                intX = 0
                ' Declared with upper bound TotalColumns, giving indexes 0 to 8. Indexes 1 to 8
                ' line up with sheet columns A to H.
                Dim strArray(.TotalColumns) As String

                'Extract values
                strArray(1) = dr!projectname.ToString.Trim
                ' Column B joins title and description as "title : description".
                strArray(2) = dr!title.ToString.Trim & " : " & dr!description.ToString.Trim
                strArray(3) = dr!impactname.ToString.Trim
                ' Dates are reformatted by clsDL.DateToDDMMYYYY, written with the IsDate value
                ' type, and then given the dd/MM/yyyy display format below.
                strArray(4) = clsDL.DateToDDMMYYYY(dr!dateraised.ToString.Trim)
                strArray(5) = dr!raisedbyname.ToString.Trim
                strArray(6) = dr!assignedtoname.ToString.Trim
                strArray(7) = clsDL.DateToDDMMYYYY(dr!datedue.ToString.Trim)
                ' Column H takes the recommendations column of the row.
                strArray(8) = dr!recommendations.ToString.Trim

                'Populate row
                .SetCellValue(intRow, 1, strArray(1))
                .SetCellValue(intRow, 2, strArray(2))
                .SetCellValue(intRow, 3, strArray(3))
                ' The date columns (D and G) are the only cells written with the IsDate value
                ' type.
                .SetCellValue(intRow, 4, strArray(4), MyExcel.ValueTypes.IsDate)
                .SetCellValue(intRow, 5, strArray(5))
                .SetCellValue(intRow, 6, strArray(6))
                .SetCellValue(intRow, 7, strArray(7), MyExcel.ValueTypes.IsDate)
                .SetCellValue(intRow, 8, strArray(8))

                'Apply format
                .SetCellFormat("D" & intRow, "dd/MM/yyyy")
                .SetCellFormat("G" & intRow, "dd/MM/yyyy")
                .SetCellWrapping("A" & intRow, True)
                .SetCellShrinkToFit("A" & intRow, True)
                .SetCellWrapping("B" & intRow, True)
                .SetCellShrinkToFit("B" & intRow, True)
                .SetCellWrapping("E" & intRow, True)
                .SetCellShrinkToFit("E" & intRow, True)
                .SetCellWrapping("F" & intRow, True)
                .SetCellShrinkToFit("F" & intRow, True)
                .SetCellWrapping("H" & intRow, True)
                .SetCellShrinkToFit("H" & intRow, True)

                'Increment row
                intRow = intRow + 1
            Next
            dtb.Dispose()

            'Apply borders
            .SetBorderAroundCells(intRow - 1, .TotalColumns, .StartRow, 1)

            'Complete
            .SetHeaderFooterOrientation(.Title, "Report.Show", SpreadsheetLight.SLPaperSizeValues.A4Paper, DocumentFormat.OpenXml.Spreadsheet.OrientationValues.Landscape)
            ' The workbook is saved and closed before SaveAsImage runs. PDFFileName is read only
            ' after that call.
            .Save()
            .CloseWorkBook()
            .SaveAsImage(True)

            clsDL.SaveSetting("file", .PDFFileName)

            'Close
        End With
        oXL = Nothing

        ' Reached only when every step above finished without an exception.
        clsDL.SetParameter("ReportDone", "1")

    End Sub

End Class
