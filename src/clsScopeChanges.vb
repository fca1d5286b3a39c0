' Maps rows of the Scope_Changes table to and from this object, and loads them into a FineUI grid,
' with database work going through SQLCompact and the generic helpers in clsDL. An instance is
' filled by Read, which also clears IsNew. Save or SaveOriginal write it back, inserting when
' IsNew is true and updating by ID otherwise. Shared members work on the table directly: deletes,
' a row count, single-column lookups keyed by a column value or by ID, and distinct-value lists. A
' comma-separated bulk import tags each row with its source file, and ShowGrid configures the
' shared clsFineUI.Grid settings before loading the grid.
Imports FineUI
Imports Kimmo
Public Class clsScopeChanges


    ''' <summary>
    ''' ID is the key column used by every WHERE clause here. Save and SaveOriginal treat -1 as a
    ''' request for a new ID (table maximum plus one), while the default 0 is written as it stands.
    ''' </summary>
    Property ID As Int64 = 0
    Property PortfolioID As Int64 = 0
    Property PortfolioName As String = ""
    Property WorkstreamID As Int64 = 0
    Property WorkstreamName As String = ""
    Property ProjectID As Int64 = 0
    Property ProjectName As String = ""
    ''' <summary>
    ''' Nullable dates let Read, Save and SaveOriginal carry a missing database value as Nothing
    ''' rather than a placeholder date; DateRequested and ApprovalDate below follow the same rule.
    ''' </summary>
    Property ReportingDate As Date? = Nothing
    Property Title As String = ""
    Property Description As String = ""
    Property ReasonsForScope As String = ""
    Property RequestedByName As String = ""
    Property RequestedByID As Int64 = 0
    Property DateRequested As Date? = Nothing
    Property CostImplications As String = ""
    Property TimeImplications As String = ""
    Property Implications As String = ""
    Property ApprovalStageName As String = ""
    Property ApprovalStageID As Int64 = 0
    Property ApprovalDate As Date? = Nothing
    Property Implemented As String = ""

    'Tabular required
    Property IsNew As Boolean = False
    ''' <summary>
    ''' Comma-separated column names that Save writes. On the first Save, '*' is replaced by the
    ''' table's full field list, and that replacement stays in the property for later saves. Each
    ''' name must match a property, because Save reads values by name.
    ''' </summary>
    Property FieldsToUpdate As String = "*"
    ''' <summary>
    ''' Columns that Save binds as a Date or DBNull; a column not in this list is bound with its raw
    ''' property value.
    ''' </summary>
    Property DateFields As String = "ReportingDate,DateRequested,ApprovalDate"

    ''' <summary>
    ''' A new object starts as an insert candidate; Read switches it to update mode.
    ''' </summary>
    Public Sub New()
        IsNew = True
    End Sub

    ''' <summary>
    ''' Each entry is converted with CInt, so a non-numeric entry throws and rows deleted earlier in
    ''' the loop stay deleted; an empty list deletes nothing.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))
        Dim sSql As String
        Dim sItem As String
        For i As Integer = 0 To Records.Count - 1
            sItem = Records(i).ToString
            ' One delete statement runs per entry rather than a single statement for the whole
            ' list.
            sSql = "delete from Scope_Changes where ID = " & CInt(sItem)
            SQLCompact.RunQuery(sSql, True)
        Next
    End Sub
    ''' <summary>
    ''' CInt rounds a fractional string and throws on a non-numeric one, so the delete runs only for
    ''' text that converts; e.g. '12.6' becomes 13 and deletes ID 13.
    ''' </summary>
    Public Shared Sub DeleteByID(ByVal StrID As String)
        Dim sSql As String
        sSql = "delete from Scope_Changes where ID = " & CInt(StrID)
        SQLCompact.RunQuery(sSql, True)
    End Sub
    ''' <summary>
    ''' Matches SourceFile exactly as passed, with single quotes doubled and no trimming or case
    ''' change; ImportFile stores names trimmed and upper-cased, so the name must be passed in that
    ''' form to match those rows.
    ''' </summary>
    Public Shared Sub DeleteForFile(ByVal StrID As String)
        Dim sSql As String
        sSql = "delete from [Scope_Changes] where SourceFile = '" & Replace(StrID, "'", "''") & "';"
        SQLCompact.RunQuery(sSql, True)
    End Sub
    Public Shared Function Count() As Integer
        Dim myData As New DataSet
        ' count(ID) returns a single row whose Records column holds the total; rows with a null ID
        ' are not counted.
        myData = SQLCompact.OpenDataSet("select count(ID) as Records from [Scope_Changes]")
        Count = CInt(myData.Tables(0).Rows(0).Item("Records"))
        myData.Dispose()
    End Function
    ''' <summary>
    ''' Any exception from the lookup is caught and reported as False, so a database failure and a
    ''' missing ID give the same answer.
    ''' </summary>
    Public Shared Function Exists(ByVal sID As String) As Boolean
        Try
            Exists = SQLCompact.RecordExists("Scope_Changes", "ID", sID, "Long")
        Catch ex As Exception
            Exists = False
        End Try
    End Function
    ''' <summary>
    ''' Loads the first row that SQLCompact.RecordSeek returns for the ID. With no matching row,
    ''' Rows(0) throws before any property is assigned.
    ''' </summary>
    Sub Read(ByVal sID As String)
        Dim myData As New DataSet
        myData = SQLCompact.RecordSeek("Scope_Changes", "ID", sID, "*", "Long")
        With myData.Tables(0).Rows(0)
            ' Val turns a column's text into a number and gives 0 for an empty or null column,
            ' since DBNull.ToString is empty; e.g. '42' becomes 42.
            ID = Val(.Item("ID").ToString)
            PortfolioID = Val(.Item("PortfolioID").ToString)
            PortfolioName = .Item("PortfolioName").ToString
            WorkstreamID = Val(.Item("WorkstreamID").ToString)
            WorkstreamName = .Item("WorkstreamName").ToString
            ProjectID = Val(.Item("ProjectID").ToString)
            ProjectName = .Item("ProjectName").ToString
            ' A null or empty column yields Nothing; a non-empty value goes through the IsDate
            ' test before it is stored as a date.
            ReportingDate = If(.Item("ReportingDate").ToString = "", Nothing, IIf(IsDate(.Item("ReportingDate")), CDate(.Item("ReportingDate")), Nothing))
            Title = .Item("Title").ToString
            Description = .Item("Description").ToString
            ReasonsForScope = .Item("ReasonsForScope").ToString
            RequestedByName = .Item("RequestedByName").ToString
            RequestedByID = Val(.Item("RequestedByID").ToString)
            DateRequested = If(.Item("DateRequested").ToString = "", Nothing, IIf(IsDate(.Item("DateRequested")), CDate(.Item("DateRequested")), Nothing))
            CostImplications = .Item("CostImplications").ToString
            TimeImplications = .Item("TimeImplications").ToString
            Implications = .Item("Implications").ToString
            ApprovalStageName = .Item("ApprovalStageName").ToString
            ApprovalStageID = Val(.Item("ApprovalStageID").ToString)
            ApprovalDate = If(.Item("ApprovalDate").ToString = "", Nothing, IIf(IsDate(.Item("ApprovalDate")), CDate(.Item("ApprovalDate")), Nothing))
            Implemented = .Item("Implemented").ToString
            ' Marks the object as loaded so the next Save or SaveOriginal issues an UPDATE rather
            ' than an INSERT.
            IsNew = False
        End With
        myData.Dispose()
    End Sub
    ''' <summary>
    ''' Looks up the IDs of rows whose ID equals the argument. ';' is passed as the delimiter for
    ''' the multi-value string that SQLCompact.RecordReadToMv returns, and 'Long' gives the key
    ''' type.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As Int64) As String
        IDByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID.ToString, "ID", ";", "Long")
    End Function
    ''' <summary>
    ''' Each IDBy function from here on follows one pattern: the named column is the key, the last
    ''' argument ('Long', 'String' or 'Date') gives its type, and ';' is passed as the delimiter of
    ''' the returned ID string.
    ''' </summary>
    Public Shared Function IDByPortfolioID(ByVal PortfolioID As Int64) As String
        IDByPortfolioID = SQLCompact.RecordReadToMv("Scope_Changes", "PortfolioID", PortfolioID.ToString, "ID", ";", "Long")
    End Function
    ''' <summary>
    ''' ToString on a String returns it unchanged, but a Nothing argument throws here before the
    ''' lookup runs.
    ''' </summary>
    Public Shared Function IDByPortfolioName(ByVal PortfolioName As String) As String
        IDByPortfolioName = SQLCompact.RecordReadToMv("Scope_Changes", "PortfolioName", PortfolioName.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByWorkstreamID(ByVal WorkstreamID As Int64) As String
        IDByWorkstreamID = SQLCompact.RecordReadToMv("Scope_Changes", "WorkstreamID", WorkstreamID.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByWorkstreamName(ByVal WorkstreamName As String) As String
        IDByWorkstreamName = SQLCompact.RecordReadToMv("Scope_Changes", "WorkstreamName", WorkstreamName.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByProjectID(ByVal ProjectID As Int64) As String
        IDByProjectID = SQLCompact.RecordReadToMv("Scope_Changes", "ProjectID", ProjectID.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByProjectName(ByVal ProjectName As String) As String
        IDByProjectName = SQLCompact.RecordReadToMv("Scope_Changes", "ProjectName", ProjectName.ToString, "ID", ";", "String")
    End Function
    ''' <summary>
    ''' Date.ToString uses the current culture's format, so the key text depends on the server's
    ''' regional settings.
    ''' </summary>
    Public Shared Function IDByReportingDate(ByVal ReportingDate As Date) As String
        IDByReportingDate = SQLCompact.RecordReadToMv("Scope_Changes", "ReportingDate", ReportingDate.ToString, "ID", ";", "Date")
    End Function
    Public Shared Function IDByTitle(ByVal Title As String) As String
        IDByTitle = SQLCompact.RecordReadToMv("Scope_Changes", "Title", Title.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByDescription(ByVal Description As String) As String
        IDByDescription = SQLCompact.RecordReadToMv("Scope_Changes", "Description", Description.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByReasonsForScope(ByVal ReasonsForScope As String) As String
        IDByReasonsForScope = SQLCompact.RecordReadToMv("Scope_Changes", "ReasonsForScope", ReasonsForScope.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByRequestedByName(ByVal RequestedByName As String) As String
        IDByRequestedByName = SQLCompact.RecordReadToMv("Scope_Changes", "RequestedByName", RequestedByName.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByRequestedByID(ByVal RequestedByID As Int64) As String
        IDByRequestedByID = SQLCompact.RecordReadToMv("Scope_Changes", "RequestedByID", RequestedByID.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByDateRequested(ByVal DateRequested As Date) As String
        IDByDateRequested = SQLCompact.RecordReadToMv("Scope_Changes", "DateRequested", DateRequested.ToString, "ID", ";", "Date")
    End Function
    Public Shared Function IDByCostImplications(ByVal CostImplications As String) As String
        IDByCostImplications = SQLCompact.RecordReadToMv("Scope_Changes", "CostImplications", CostImplications.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByTimeImplications(ByVal TimeImplications As String) As String
        IDByTimeImplications = SQLCompact.RecordReadToMv("Scope_Changes", "TimeImplications", TimeImplications.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByImplications(ByVal Implications As String) As String
        IDByImplications = SQLCompact.RecordReadToMv("Scope_Changes", "Implications", Implications.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByApprovalStageName(ByVal ApprovalStageName As String) As String
        IDByApprovalStageName = SQLCompact.RecordReadToMv("Scope_Changes", "ApprovalStageName", ApprovalStageName.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByApprovalStageID(ByVal ApprovalStageID As Int64) As String
        IDByApprovalStageID = SQLCompact.RecordReadToMv("Scope_Changes", "ApprovalStageID", ApprovalStageID.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByApprovalDate(ByVal ApprovalDate As Date) As String
        IDByApprovalDate = SQLCompact.RecordReadToMv("Scope_Changes", "ApprovalDate", ApprovalDate.ToString, "ID", ";", "Date")
    End Function
    Public Shared Function IDByImplemented(ByVal Implemented As String) As String
        IDByImplemented = SQLCompact.RecordReadToMv("Scope_Changes", "Implemented", Implemented.ToString, "ID", ";", "String")
    End Function
    ''' <summary>
    ''' String overload of IDByID. The text goes to the lookup without any conversion or check here.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As String) As String
        IDByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "ID", ";", "Long")
    End Function
    ''' <summary>
    ''' Each ...ByID function from here on reads one column for the row with the given ID. The key
    ''' type is always 'Long' because the key is ID, whatever the type of the column being read.
    ''' </summary>
    Public Shared Function PortfolioIDByID(ByVal ID As String) As String
        PortfolioIDByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "PortfolioID", ";", "Long")
    End Function
    Public Shared Function PortfolioNameByID(ByVal ID As String) As String
        PortfolioNameByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "PortfolioName", ";", "Long")
    End Function
    Public Shared Function WorkstreamIDByID(ByVal ID As String) As String
        WorkstreamIDByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "WorkstreamID", ";", "Long")
    End Function
    Public Shared Function WorkstreamNameByID(ByVal ID As String) As String
        WorkstreamNameByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "WorkstreamName", ";", "Long")
    End Function
    Public Shared Function ProjectIDByID(ByVal ID As String) As String
        ProjectIDByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "ProjectID", ";", "Long")
    End Function
    Public Shared Function ProjectNameByID(ByVal ID As String) As String
        ProjectNameByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "ProjectName", ";", "Long")
    End Function
    ''' <summary>
    ''' The date comes back as a string, not as a Date.
    ''' </summary>
    Public Shared Function ReportingDateByID(ByVal ID As String) As String
        ReportingDateByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "ReportingDate", ";", "Long")
    End Function
    Public Shared Function TitleByID(ByVal ID As String) As String
        TitleByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "Title", ";", "Long")
    End Function
    Public Shared Function DescriptionByID(ByVal ID As String) As String
        DescriptionByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "Description", ";", "Long")
    End Function
    Public Shared Function ReasonsForScopeByID(ByVal ID As String) As String
        ReasonsForScopeByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "ReasonsForScope", ";", "Long")
    End Function
    Public Shared Function RequestedByNameByID(ByVal ID As String) As String
        RequestedByNameByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "RequestedByName", ";", "Long")
    End Function
    Public Shared Function RequestedByIDByID(ByVal ID As String) As String
        RequestedByIDByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "RequestedByID", ";", "Long")
    End Function
    Public Shared Function DateRequestedByID(ByVal ID As String) As String
        DateRequestedByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "DateRequested", ";", "Long")
    End Function
    Public Shared Function CostImplicationsByID(ByVal ID As String) As String
        CostImplicationsByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "CostImplications", ";", "Long")
    End Function
    Public Shared Function TimeImplicationsByID(ByVal ID As String) As String
        TimeImplicationsByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "TimeImplications", ";", "Long")
    End Function
    Public Shared Function ImplicationsByID(ByVal ID As String) As String
        ImplicationsByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "Implications", ";", "Long")
    End Function
    Public Shared Function ApprovalStageNameByID(ByVal ID As String) As String
        ApprovalStageNameByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "ApprovalStageName", ";", "Long")
    End Function
    Public Shared Function ApprovalStageIDByID(ByVal ID As String) As String
        ApprovalStageIDByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "ApprovalStageID", ";", "Long")
    End Function
    Public Shared Function ApprovalDateByID(ByVal ID As String) As String
        ApprovalDateByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "ApprovalDate", ";", "Long")
    End Function
    Public Shared Function ImplementedByID(ByVal ID As String) As String
        ImplementedByID = SQLCompact.RecordReadToMv("Scope_Changes", "ID", ID, "Implemented", ";", "Long")
    End Function

    ''' <summary>
    ''' Each ...List function from here on passes its column name, the '{0}' format and the caller's
    ''' bAddNone, bIsDate and FldDelim straight to SQLCompact.TableDistinctList, with no logic of
    ''' its own.
    ''' </summary>
    Public Shared Function IDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        IDList = SQLCompact.TableDistinctList("Scope_Changes", "ID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function PortfolioIDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        PortfolioIDList = SQLCompact.TableDistinctList("Scope_Changes", "PortfolioID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function PortfolioNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        PortfolioNameList = SQLCompact.TableDistinctList("Scope_Changes", "PortfolioName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function WorkstreamIDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        WorkstreamIDList = SQLCompact.TableDistinctList("Scope_Changes", "WorkstreamID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function WorkstreamNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        WorkstreamNameList = SQLCompact.TableDistinctList("Scope_Changes", "WorkstreamName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ProjectIDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        ProjectIDList = SQLCompact.TableDistinctList("Scope_Changes", "ProjectID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ProjectNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        ProjectNameList = SQLCompact.TableDistinctList("Scope_Changes", "ProjectName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ''' <summary>
    ''' None of the List functions sets bIsDate itself, so for date columns like this one the caller
    ''' decides whether it is True.
    ''' </summary>
    Public Shared Function ReportingDateList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        ReportingDateList = SQLCompact.TableDistinctList("Scope_Changes", "ReportingDate", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function TitleList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        TitleList = SQLCompact.TableDistinctList("Scope_Changes", "Title", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function DescriptionList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        DescriptionList = SQLCompact.TableDistinctList("Scope_Changes", "Description", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ReasonsForScopeList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        ReasonsForScopeList = SQLCompact.TableDistinctList("Scope_Changes", "ReasonsForScope", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function RequestedByNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        RequestedByNameList = SQLCompact.TableDistinctList("Scope_Changes", "RequestedByName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function RequestedByIDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        RequestedByIDList = SQLCompact.TableDistinctList("Scope_Changes", "RequestedByID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function DateRequestedList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        DateRequestedList = SQLCompact.TableDistinctList("Scope_Changes", "DateRequested", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function CostImplicationsList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        CostImplicationsList = SQLCompact.TableDistinctList("Scope_Changes", "CostImplications", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function TimeImplicationsList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        TimeImplicationsList = SQLCompact.TableDistinctList("Scope_Changes", "TimeImplications", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ImplicationsList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        ImplicationsList = SQLCompact.TableDistinctList("Scope_Changes", "Implications", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ApprovalStageNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        ApprovalStageNameList = SQLCompact.TableDistinctList("Scope_Changes", "ApprovalStageName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ApprovalStageIDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        ApprovalStageIDList = SQLCompact.TableDistinctList("Scope_Changes", "ApprovalStageID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ApprovalDateList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        ApprovalDateList = SQLCompact.TableDistinctList("Scope_Changes", "ApprovalDate", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ImplementedList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        ImplementedList = SQLCompact.TableDistinctList("Scope_Changes", "Implemented", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    ''' <summary>
    ''' Replaces every row previously imported from SourceFile with the rows in FileData. Each line
    ''' is one record of comma-separated columns in the order of the INSERT list below, starting at
    ''' PortfolioID; ID and SourceFile are filled in here.
    ''' </summary>
    Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)
        Dim cmd As New SqlServerCe.SqlCeCommand
        Dim sSQL As String
        Dim NewID As Integer
        Dim Fst As Integer
        Dim Row As String
        Dim L1 As Integer
        Dim L2 As Integer
        Dim Arr() As String

        ' Deleting first lets the same file be imported again without duplicates. The key is
        ' trimmed, upper-cased and has its quotes doubled, which matches the form stored in
        ' SourceFile below.
        SQLCompact.RunQuery("delete from [Scope_Changes] where SourceFile = '" & Replace(Trim(SourceFile).ToUpper, "'", "''") & "';", True)

        ' vbNewLine is CR LF, so lines must end with CR LF; text separated by LF alone arrives as
        ' one row.
        Dim MyArr As String() = Split(FileData, vbNewLine)

        L1 = LBound(MyArr) : L2 = UBound(MyArr)

        For Fst = L1 To L2
            Row = MyArr(Fst).Trim
            ' Blank and whitespace-only lines are skipped.
            If Len(Row) = 0 Then Continue For

            ' A plain split on commas, with no handling of quoted values.
            Arr = Split(Row, ",")
            ' Padding to index 20 lets short rows be read without index errors. For example,
            ' '7,ALPHA' gives Arr(0) = '7', Arr(1) = 'ALPHA' and Nothing in Arr(2) to Arr(20); the
            ' & "" below turns each Nothing into an empty string.
            ReDim Preserve Arr(20)

            Dim FileSource = Trim(SourceFile).ToUpper
            ' Arr(0) needs no & "" guard, because splitting a non-empty row always yields a first
            ' element.
            Dim PortfolioID = Arr(0).Trim.ToUpper
            ' Every value is trimmed and upper-cased before storage, so text columns hold capitals
            ' whatever case the file uses.
            Dim PortfolioName = (Arr(1) & "").Trim.ToUpper
            Dim WorkstreamID = (Arr(2) & "").Trim.ToUpper
            Dim WorkstreamName = (Arr(3) & "").Trim.ToUpper
            Dim ProjectID = (Arr(4) & "").Trim.ToUpper
            Dim ProjectName = (Arr(5) & "").Trim.ToUpper
            Dim ReportingDate = (Arr(6) & "").Trim.ToUpper
            Dim Title = (Arr(7) & "").Trim.ToUpper
            Dim Description = (Arr(8) & "").Trim.ToUpper
            Dim ReasonsForScope = (Arr(9) & "").Trim.ToUpper
            Dim RequestedByName = (Arr(10) & "").Trim.ToUpper
            Dim RequestedByID = (Arr(11) & "").Trim.ToUpper
            Dim DateRequested = (Arr(12) & "").Trim.ToUpper
            Dim CostImplications = (Arr(13) & "").Trim.ToUpper
            Dim TimeImplications = (Arr(14) & "").Trim.ToUpper
            Dim Implications = (Arr(15) & "").Trim.ToUpper
            Dim ApprovalStageName = (Arr(16) & "").Trim.ToUpper
            Dim ApprovalStageID = (Arr(17) & "").Trim.ToUpper
            Dim ApprovalDate = (Arr(18) & "").Trim.ToUpper
            Dim Implemented = (Arr(19) & "").Trim.ToUpper

            ' The maximum is read again for every row, so each row gets the ID after the one just
            ' inserted; e.g. with a maximum of 41, three rows get 42, 43 and 44.
            NewID = CInt(Val(SQLCompact.TableMaxValue("Scope_Changes", "ID", "") + 1))

            sSQL = "INSERT INTO Scope_Changes (ID,PortfolioID,PortfolioName,WorkstreamID,WorkstreamName,ProjectID,ProjectName,ReportingDate,Title,Description,ReasonsForScope,RequestedByName,RequestedByID,DateRequested,CostImplications,TimeImplications,Implications,ApprovalStageName,ApprovalStageID,ApprovalDate,Implemented,SourceFile) VALUES (@ID,@PortfolioID,@PortfolioName,@WorkstreamID,@WorkstreamName,@ProjectID,@ProjectName,@ReportingDate,@Title,@Description,@ReasonsForScope,@RequestedByName,@RequestedByID,@DateRequested,@CostImplications,@TimeImplications,@Implications,@ApprovalStageName,@ApprovalStageID,@ApprovalDate,@Implemented,@SourceFile)"

            ' A fresh command is made for each row. The Finally block closes the connection and
            ' disposes the command even when the insert throws; the exception then ends the
            ' import, and earlier rows stay stored.
            cmd = SQLCompact.OpenCommand(sSQL)
            Try

            With cmd
                .Parameters.Clear()
                .Parameters.AddWithValue("@ID", NewID)
                ' Val yields a Double, so '007' becomes 7, while '' or 'N/A' becomes 0.
                .Parameters.AddWithValue("@PortfolioID", Val(PortfolioID))
                .Parameters.AddWithValue("@PortfolioName", PortfolioName)
                .Parameters.AddWithValue("@WorkstreamID", Val(WorkstreamID))
                .Parameters.AddWithValue("@WorkstreamName", WorkstreamName)
                .Parameters.AddWithValue("@ProjectID", Val(ProjectID))
                .Parameters.AddWithValue("@ProjectName", ProjectName)
                ' An empty date column and one that IsDate rejects both store NULL. The If
                ' operator evaluates only the chosen branch, so CDate runs only on text that
                ' passed IsDate.
                If Len(ReportingDate) = 0 Then
                    .Parameters.AddWithValue("@ReportingDate", DBNull.Value)
                Else
                    .Parameters.AddWithValue("@ReportingDate", If(IsDate(ReportingDate), CObj(CDate(ReportingDate)), DBNull.Value))
                End If
                .Parameters.AddWithValue("@Title", Title)
                .Parameters.AddWithValue("@Description", Description)
                .Parameters.AddWithValue("@ReasonsForScope", ReasonsForScope)
                .Parameters.AddWithValue("@RequestedByName", RequestedByName)
                .Parameters.AddWithValue("@RequestedByID", Val(RequestedByID))
                If Len(DateRequested) = 0 Then
                    .Parameters.AddWithValue("@DateRequested", DBNull.Value)
                Else
                    .Parameters.AddWithValue("@DateRequested", If(IsDate(DateRequested), CObj(CDate(DateRequested)), DBNull.Value))
                End If
                .Parameters.AddWithValue("@CostImplications", CostImplications)
                .Parameters.AddWithValue("@TimeImplications", TimeImplications)
                .Parameters.AddWithValue("@Implications", Implications)
                .Parameters.AddWithValue("@ApprovalStageName", ApprovalStageName)
                .Parameters.AddWithValue("@ApprovalStageID", Val(ApprovalStageID))
                If Len(ApprovalDate) = 0 Then
                    .Parameters.AddWithValue("@ApprovalDate", DBNull.Value)
                Else
                    .Parameters.AddWithValue("@ApprovalDate", If(IsDate(ApprovalDate), CObj(CDate(ApprovalDate)), DBNull.Value))
                End If
                .Parameters.AddWithValue("@Implemented", Implemented)
                ' Tags the row with its source so the next import of the same file removes it
                ' first.
                .Parameters.AddWithValue("@SourceFile", FileSource)
                .ExecuteNonQuery()
            End With
            Finally
                SQLCompact.Connection.Close()
                cmd.Dispose()
            End Try
        Next

    End Sub
    ''' <summary>
    ''' Writes the object using a field list chosen at run time. FieldsToUpdate drives both the SQL
    ''' text that clsDL builds and the parameters bound here, so one list keeps names and
    ''' placeholders aligned.
    ''' </summary>
    Sub Save()
        Dim TableName As String = "Scope_Changes"
        Dim IDField As String = "ID"
        Dim cmd As New SqlServerCe.SqlCeCommand
        Dim Sql As String
        Dim Fld As String
        Dim Idx As Integer
        Dim Pm As String
        Dim I1 As Integer
        Dim I2 As Integer
        Dim MyArr() As String

        ' Only -1 requests a new ID, taken as the table maximum plus one. It also forces an
        ' INSERT, even for an object that was read.
        If ID = -1 Then
            ID = SQLCompact.TableMaxValue(TableName, IDField, "") + 1
            IsNew = True
        End If

        ' The expanded list is kept in FieldsToUpdate, so a later Save uses it without asking for
        ' the field names again.
        If FieldsToUpdate = "*" Then FieldsToUpdate = SQLCompact.Table_FieldNames(TableName, False, ",")

        Pm = clsDL.MvPrefixBy(FieldsToUpdate, "@", ",")

        ' IsNew picks INSERT or UPDATE. For an update, ID is passed as the key field, so the ID
        ' property must hold the row's current key.
        If IsNew Then
            Sql = clsDL.BuildInsertCommand(TableName, FieldsToUpdate, ",")
        Else
            Sql = clsDL.BuildUpdateCommand(TableName, FieldsToUpdate, IDField, ",")
        End If

        cmd = SQLCompact.OpenCommand(Sql)
        Try

        ' The list is split on the same comma delimiter used to build the SQL, keeping each
        ' parameter in step with its placeholder.
        MyArr = Split(FieldsToUpdate, ",")
        I2 = UBound(MyArr)

        With cmd
            .Parameters.Clear()
            For I1 = 0 To I2
                Fld = MyArr(I1).ToString()
                ' A positive index from clsDL.MvSearch means the field is listed in DateFields;
                ' e.g. 'ApprovalDate' matches and 'Title' does not.
                Idx = clsDL.MvSearch(DateFields, Fld, ",")
                If Idx > 0 Then
                    If Len(Fld) = 0 Then
                        .Parameters.AddWithValue("@" & Fld, DBNull.Value)
                    Else
                        ' Date fields are bound as a Date when the property value passes IsDate,
                        ' and as DBNull otherwise.
                        .Parameters.AddWithValue("@" & Fld, (IIf(IsDate(clsDL.PropertyGet(Me, Fld)), CDate(clsDL.PropertyGet(Me, Fld)), DBNull.Value)))
                    End If
                Else
                    ' Other fields bind the value that clsDL.PropertyGet returns for the field
                    ' name on this object.
                    .Parameters.AddWithValue("@" & Fld, clsDL.PropertyGet(Me, Fld))
                End If
            Next
            .ExecuteNonQuery()
            ' IsNew is cleared only after the command succeeds, so after a failed insert the next
            ' Save tries an insert again.
            IsNew = False
        End With
        Finally
            ' Runs whether or not the command throws, so the connection is closed either way.
            SQLCompact.Connection.Close()
            cmd.Dispose()
        End Try
    End Sub
    Sub SaveOriginal()
        Dim cmd As New SqlServerCe.SqlCeCommand
        Dim Sql As String

        If ID = -1 Then
            ID = SQLCompact.TableMaxValue("Scope_Changes", "ID", "") + 1
            IsNew = True
        End If

        If IsNew Then
            Sql = "INSERT INTO Scope_Changes (ID,PortfolioID,PortfolioName,WorkstreamID,WorkstreamName,ProjectID,ProjectName,ReportingDate,Title,Description,ReasonsForScope,RequestedByName,RequestedByID,DateRequested,CostImplications,TimeImplications,Implications,ApprovalStageName,ApprovalStageID,ApprovalDate,Implemented) VALUES (@ID,@PortfolioID,@PortfolioName,@WorkstreamID,@WorkstreamName,@ProjectID,@ProjectName,@ReportingDate,@Title,@Description,@ReasonsForScope,@RequestedByName,@RequestedByID,@DateRequested,@CostImplications,@TimeImplications,@Implications,@ApprovalStageName,@ApprovalStageID,@ApprovalDate,@Implemented)"
        Else
            Sql = "UPDATE Scope_Changes SET ID = @ID, PortfolioID = @PortfolioID, PortfolioName = @PortfolioName, WorkstreamID = @WorkstreamID, WorkstreamName = @WorkstreamName, ProjectID = @ProjectID, ProjectName = @ProjectName, ReportingDate = @ReportingDate, Title = @Title, Description = @Description, ReasonsForScope = @ReasonsForScope, RequestedByName = @RequestedByName, RequestedByID = @RequestedByID, DateRequested = @DateRequested, CostImplications = @CostImplications, TimeImplications = @TimeImplications, Implications = @Implications, ApprovalStageName = @ApprovalStageName, ApprovalStageID = @ApprovalStageID, ApprovalDate = @ApprovalDate, Implemented = @Implemented WHERE ID = @ID"
        End If

        cmd = SQLCompact.OpenCommand(Sql)

        With cmd
            .Parameters.Clear()
            ' Val turns the Int64 properties into Double before binding.
            .Parameters.AddWithValue("@ID", Val(ID))
            .Parameters.AddWithValue("@PortfolioID", Val(PortfolioID))
            .Parameters.AddWithValue("@PortfolioName", PortfolioName)
            .Parameters.AddWithValue("@WorkstreamID", Val(WorkstreamID))
            .Parameters.AddWithValue("@WorkstreamName", WorkstreamName)
            .Parameters.AddWithValue("@ProjectID", Val(ProjectID))
            .Parameters.AddWithValue("@ProjectName", ProjectName)
            ' For a nullable date, Is Nothing is true when it holds no value, and then NULL is
            ' bound.
            If ReportingDate Is Nothing Then
                .Parameters.AddWithValue("@ReportingDate", DBNull.Value)
            Else
                .Parameters.AddWithValue("@ReportingDate", IIf(IsDate(ReportingDate), CDate(ReportingDate), DBNull.Value))
            End If
            .Parameters.AddWithValue("@Title", Title)
            .Parameters.AddWithValue("@Description", Description)
            .Parameters.AddWithValue("@ReasonsForScope", ReasonsForScope)
            .Parameters.AddWithValue("@RequestedByName", RequestedByName)
            .Parameters.AddWithValue("@RequestedByID", Val(RequestedByID))
            If DateRequested Is Nothing Then
                .Parameters.AddWithValue("@DateRequested", DBNull.Value)
            Else
                .Parameters.AddWithValue("@DateRequested", IIf(IsDate(DateRequested), CDate(DateRequested), DBNull.Value))
            End If
            .Parameters.AddWithValue("@CostImplications", CostImplications)
            .Parameters.AddWithValue("@TimeImplications", TimeImplications)
            .Parameters.AddWithValue("@Implications", Implications)
            .Parameters.AddWithValue("@ApprovalStageName", ApprovalStageName)
            .Parameters.AddWithValue("@ApprovalStageID", Val(ApprovalStageID))
            If ApprovalDate Is Nothing Then
                .Parameters.AddWithValue("@ApprovalDate", DBNull.Value)
            Else
                .Parameters.AddWithValue("@ApprovalDate", IIf(IsDate(ApprovalDate), CDate(ApprovalDate), DBNull.Value))
            End If
            .Parameters.AddWithValue("@Implemented", Implemented)
            .ExecuteNonQuery()
            SQLCompact.Connection.Close()
        End With

        cmd.Dispose()
    End Sub
    ''' <summary>
    ''' Fills grdViews with Scope_Changes rows through the shared clsFineUI.Grid settings. Because
    ''' those settings are shared, Clear runs first and every setting is assigned again on each call
    ''' before loading.
    ''' </summary>
    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid,
                                   ByVal SearchField As String,
                                   ByVal SearchFor As String
                               )
        clsFineUI.Grid.Clear(grdViews, "", "")

        clsFineUI.Grid.TableName = "Scope_Changes"
        clsFineUI.Grid.DataKeyNames = "ID"
        ' 21 rows per page. Paging is not done by the database, since IsDatabasePaging is set to
        ' False below.
        clsFineUI.Grid.PageSize = 21
        clsFineUI.Grid.AllowPaging = True
        clsFineUI.Grid.AllowSorting = True
        clsFineUI.Grid.LoadMask = False
        clsFineUI.Grid.Title = "Scope Changes"
        clsFineUI.Grid.ShowBorder = False
        clsFineUI.Grid.ShowHeader = False
        clsFineUI.Grid.EnableRowNumber = False
        clsFineUI.Grid.AutoHeight = True
        clsFineUI.Grid.AutoPostBack = False
        ' Checkbox and multi-row selection let several rows be picked at once, for example as the
        ' ID list for Delete.
        clsFineUI.Grid.EnableCheckBoxSelect = True
        clsFineUI.Grid.AutoWidth = True
        clsFineUI.Grid.EnableAlternateRowColor = True
        clsFineUI.Grid.EnableCollapse = True
        clsFineUI.Grid.EnableMouseOverColor = True
        clsFineUI.Grid.EnableMultiSelect = True
        clsFineUI.Grid.EnableViewState = True
        clsFineUI.Grid.EnableAjax = True
        clsFineUI.Grid.ColumnLines = True
        ' Each row's tooltip shows its Title.
        clsFineUI.Grid.ToolTipField = "Title"
        clsFineUI.Grid.IsDatabasePaging = False
        clsFineUI.Grid.ShowGridHeader = True
        clsFineUI.Grid.EnableHeaderMenu = True
        clsFineUI.Grid.EnableColumnHide = True

        ' Each column uses its database name as both field and header. Numeric ID columns are
        ' right-aligned, and date columns use the dd/MM/yyyy format string.
        clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "50", FineUI.TextAlign.Right, False)
        clsFineUI.Grid.AddColumn("PortfolioID", "PortfolioID", "{0}", "", "", False, "50", FineUI.TextAlign.Right, False)
        clsFineUI.Grid.AddColumn("PortfolioName", "PortfolioName", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("WorkstreamID", "WorkstreamID", "{0}", "", "", False, "50", FineUI.TextAlign.Right, False)
        clsFineUI.Grid.AddColumn("WorkstreamName", "WorkstreamName", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("ProjectID", "ProjectID", "{0}", "", "", False, "50", FineUI.TextAlign.Right, False)
        clsFineUI.Grid.AddColumn("ProjectName", "ProjectName", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("ReportingDate", "ReportingDate", "{0:dd/MM/yyyy}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("Title", "Title", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("Description", "Description", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("ReasonsForScope", "ReasonsForScope", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("RequestedByName", "RequestedByName", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("RequestedByID", "RequestedByID", "{0}", "", "", False, "50", FineUI.TextAlign.Right, False)
        clsFineUI.Grid.AddColumn("DateRequested", "DateRequested", "{0:dd/MM/yyyy}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("CostImplications", "CostImplications", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("TimeImplications", "TimeImplications", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("Implications", "Implications", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("ApprovalStageName", "ApprovalStageName", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("ApprovalStageID", "ApprovalStageID", "{0}", "", "", False, "50", FineUI.TextAlign.Right, False)
        clsFineUI.Grid.AddColumn("ApprovalDate", "ApprovalDate", "{0:dd/MM/yyyy}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("Implemented", "Implemented", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)

        clsFineUI.Grid.AddEditCloneDelete()
        clsFineUI.Grid.AddLikeComment()

        ' Both search values must be non-empty. And evaluates both sides, and Len of Nothing is 0,
        ' so a missing value just skips the filter.
        If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
            Dim sColumn As String = ""
            ' The requested field is matched case-insensitively against the real table columns,
            ' and only a match is used, so an unknown name leaves the grid unfiltered; e.g.
            ' 'title' resolves to the column Title.
            For Each sName As String In Split(SQLCompact.Table_FieldNames("Scope_Changes", False, ","), ",")
                If String.Equals(sName.Trim, SearchField.Trim, StringComparison.OrdinalIgnoreCase) Then
                    sColumn = sName.Trim
                    Exit For
                End If
            Next
            If Len(sColumn) > 0 Then
                ' Single quotes are doubled inside the LIKE pattern; e.g. searching Title for it's
                ' gives Title like '%it''s%'.
                clsFineUI.Grid.Filter = sColumn & " like '%" & Replace(SearchFor, "'", "''") & "%'"
            End If
        End If

        ' Called after TableName and Filter are assigned above. UseSQLCompact and then
        ' Update(Nothing) run the load.
        clsFineUI.Grid.BuildSelectCommand()
        clsFineUI.Grid.UseSQLCompact = True
        clsFineUI.Grid.Update(Nothing)

    End Sub

End Class
