Imports Kimmo

''' <summary>
''' One row of the Challenges table. Each property mirrors a column, and the ...Name columns are
''' stored alongside their IDs rather than looked up.
''' </summary>
Public Class clsChallenges
	''' <summary>
	''' ID starts at 0, and only -1 is treated specially by Save and SaveOriginal. Any other value,
	''' 0 included, is written as the key exactly as it stands. With a table maximum of 41, an ID of
	''' -1 becomes 42 when saved, while an untouched 0 is inserted as 0.
	''' </summary>
	Private _ID As Long = 0
	''' <summary>
	''' The four date fields are Nullable, so a NULL column survives a round trip. Read maps NULL or
	''' empty text to Nothing, and both save paths write an empty Nullable as DBNull.Value rather
	''' than inventing a date.
	''' </summary>
	Private _ReportDate As Nullable(Of Date) = Nothing
	Private _PortfolioID As Long = 0
	''' <summary>
	''' Text fields start as "" rather than Nothing. SaveOriginal therefore writes empty strings,
	''' not NULLs, for every text column the object has not been given.
	''' </summary>
	Private _PortfolioName As String = ""
	Private _WorkstreamID As Long = 0
	Private _WorkstreamName As String = ""
	Private _ProjectID As Long = 0
	Private _ProjectName As String = ""
	Private _CategoryID As Long = 0
	Private _CategoryName As String = ""
	Private _Title As String = ""
	Private _Description As String = ""
	Private _ImpactID As Long = 0
	Private _ImpactName As String = ""
	''' <summary>
	''' ShowGrid uses this value as part of an image file name beside ImpactName. ImportFile
	''' upper-cases it, so imported values reach that path in capitals.
	''' </summary>
	Private _ImpactRAG As String = ""
	Private _DateRaised As Nullable(Of Date) = Nothing
	Private _RaisedByID As Long = 0
	Private _RaisedByName As String = ""
	Private _AssignedToID As Long = 0
	Private _AssignedToName As String = ""
	Private _DateDue As Nullable(Of Date) = Nothing
	Private _Recommendations As String = ""
	Private _PriorityID As Long = 0
	Private _PriorityName As String = ""
	Private _StatusID As Long = 0
	Private _StatusName As String = ""
	Private _PotentialImpact As String = ""
	Private _CostImplications As String = ""
	Private _TimeImplications As String = ""
	Private _Trend As String = ""
	Private _DateClosed As Nullable(Of Date) = Nothing
	Private _KeyChallenge As String = ""
	''' <summary>
	''' Age is a Long. Read and ImportFile both pass the text through Val, so "12abc" becomes 12 and
	''' empty text becomes 0.
	''' </summary>
	Private _Age As Long = 0
	''' <summary>
	''' Chooses the statement in Save and SaveOriginal: True builds an INSERT, False an UPDATE keyed
	''' on ID. The initialiser gives False, but the constructor sets it to True. Within this class,
	''' only Read sets it back to False.
	''' </summary>
	Private _IsNew As Boolean = False
	''' <summary>
	''' A comma-separated list of the columns Save writes. "*" means every column in the table.
	''' </summary>
	Private _FieldsToUpdate As String = "*"
	''' <summary>
	''' The columns Save passes through the date path. An unset value is stored as NULL.
	''' </summary>
	Private _DateFields As String = "ReportDate,DateRaised,DateDue,DateClosed"

	Public Property ID() As Long
		Get
			Return _ID
		End Get
		Set(ByVal value As Long)
			_ID = value
		End Set
	End Property
	''' <summary>
	''' Assigning Nothing here makes both save paths write NULL for ReportDate. Any Date value is
	''' stored as given.
	''' </summary>
	Public Property ReportDate() As Nullable(Of Date)
		Get
			Return _ReportDate
		End Get
		Set(ByVal value As Nullable(Of Date))
			_ReportDate = value
		End Set
	End Property
	Public Property PortfolioID() As Long
		Get
			Return _PortfolioID
		End Get
		Set(ByVal value As Long)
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
	Public Property WorkstreamID() As Long
		Get
			Return _WorkstreamID
		End Get
		Set(ByVal value As Long)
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
	Public Property ProjectID() As Long
		Get
			Return _ProjectID
		End Get
		Set(ByVal value As Long)
			_ProjectID = value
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
	Public Property CategoryID() As Long
		Get
			Return _CategoryID
		End Get
		Set(ByVal value As Long)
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
	Public Property Title() As String
		Get
			Return _Title
		End Get
		Set(ByVal value As String)
			_Title = value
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
	Public Property ImpactID() As Long
		Get
			Return _ImpactID
		End Get
		Set(ByVal value As Long)
			_ImpactID = value
		End Set
	End Property
	Public Property ImpactName() As String
		Get
			Return _ImpactName
		End Get
		Set(ByVal value As String)
			_ImpactName = value
		End Set
	End Property
	Public Property ImpactRAG() As String
		Get
			Return _ImpactRAG
		End Get
		Set(ByVal value As String)
			_ImpactRAG = value
		End Set
	End Property
	Public Property DateRaised() As Nullable(Of Date)
		Get
			Return _DateRaised
		End Get
		Set(ByVal value As Nullable(Of Date))
			_DateRaised = value
		End Set
	End Property
	Public Property RaisedByID() As Long
		Get
			Return _RaisedByID
		End Get
		Set(ByVal value As Long)
			_RaisedByID = value
		End Set
	End Property
	Public Property RaisedByName() As String
		Get
			Return _RaisedByName
		End Get
		Set(ByVal value As String)
			_RaisedByName = value
		End Set
	End Property
	Public Property AssignedToID() As Long
		Get
			Return _AssignedToID
		End Get
		Set(ByVal value As Long)
			_AssignedToID = value
		End Set
	End Property
	Public Property AssignedToName() As String
		Get
			Return _AssignedToName
		End Get
		Set(ByVal value As String)
			_AssignedToName = value
		End Set
	End Property
	Public Property DateDue() As Nullable(Of Date)
		Get
			Return _DateDue
		End Get
		Set(ByVal value As Nullable(Of Date))
			_DateDue = value
		End Set
	End Property
	Public Property Recommendations() As String
		Get
			Return _Recommendations
		End Get
		Set(ByVal value As String)
			_Recommendations = value
		End Set
	End Property
	Public Property PriorityID() As Long
		Get
			Return _PriorityID
		End Get
		Set(ByVal value As Long)
			_PriorityID = value
		End Set
	End Property
	Public Property PriorityName() As String
		Get
			Return _PriorityName
		End Get
		Set(ByVal value As String)
			_PriorityName = value
		End Set
	End Property
	Public Property StatusID() As Long
		Get
			Return _StatusID
		End Get
		Set(ByVal value As Long)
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
	Public Property PotentialImpact() As String
		Get
			Return _PotentialImpact
		End Get
		Set(ByVal value As String)
			_PotentialImpact = value
		End Set
	End Property
	Public Property CostImplications() As String
		Get
			Return _CostImplications
		End Get
		Set(ByVal value As String)
			_CostImplications = value
		End Set
	End Property
	Public Property TimeImplications() As String
		Get
			Return _TimeImplications
		End Get
		Set(ByVal value As String)
			_TimeImplications = value
		End Set
	End Property
	Public Property Trend() As String
		Get
			Return _Trend
		End Get
		Set(ByVal value As String)
			_Trend = value
		End Set
	End Property
	Public Property DateClosed() As Nullable(Of Date)
		Get
			Return _DateClosed
		End Get
		Set(ByVal value As Nullable(Of Date))
			_DateClosed = value
		End Set
	End Property
	Public Property KeyChallenge() As String
		Get
			Return _KeyChallenge
		End Get
		Set(ByVal value As String)
			_KeyChallenge = value
		End Set
	End Property
	Public Property Age() As Long
		Get
			Return _Age
		End Get
		Set(ByVal value As Long)
			_Age = value
		End Set
	End Property
    ''' <summary>
    ''' A caller can set this to False to update a row built by hand without calling Read, as long
    ''' as ID already holds that row's key.
    ''' </summary>
    Public Property IsNew() As Boolean
        Get
            Return _IsNew
        End Get
        Set(ByVal value As Boolean)
            _IsNew = value
        End Set
    End Property
    Public Property FieldsToUpdate() As String
        Get
            Return _FieldsToUpdate
        End Get
        Set(ByVal value As String)
            _FieldsToUpdate = value
        End Set
    End Property
    ''' <summary>
    ''' Only columns named here take the date branch in Save. A Nullable date column left out of
    ''' this list has its property value passed straight to AddWithValue. The names must be spelt as
    ''' they appear in FieldsToUpdate, because the match is made on these strings.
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
    ''' A new object starts as an insert. ID keeps its default of 0 unless set, or set to -1 for a
    ''' generated key.
    ''' </summary>
    Public Sub New()
        IsNew = True
    End Sub

    ''' <summary>
    ''' Each entry is deleted with its own statement. Val turns an entry with no leading digits into
    ''' 0, so such an entry targets ID 0.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))
        ' sID receives each entry's text in turn. Records itself is never changed, even though it
        ' is passed ByRef.
        Dim sID As String
        Dim idx As Integer
        ' With an empty list, Count - 1 is -1, so the body never runs and nothing is deleted. A
        ' list of "3" and "7" runs two statements, deleting ID 3 and then ID 7.
        For idx = 0 To Records.Count - 1
            sID = CStr(Records(idx))
            ' The number from Val is joined into the SQL text rather than passed as a parameter.
            ' The second RunQuery argument is True here, as it is in every RunQuery call in this
            ' class.
            SQLCompact.RunQuery("delete from Challenges where ID = " & Val(sID), True)
        Next
    End Sub
    Public Shared Sub DeleteByID(ByVal StrID As String)
        ' Val keeps only the leading number, so "12abc" deletes ID 12.
        SQLCompact.RunQuery("delete from Challenges where ID = " & Val(StrID), True)
    End Sub
    ''' <summary>
    ''' StrID carries a source file name here. It is matched against the SourceFile column that
    ''' ImportFile writes, so one call removes every row from one import of that name.
    ''' </summary>
    Public Shared Sub DeleteForFile(ByVal StrID As String)
        ' Apostrophes are doubled so the file name stays inside the quoted SQL literal.
        SQLCompact.RunQuery("delete from [Challenges] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub
    ''' <summary>
    ''' count(ID) skips rows whose ID is NULL. An aggregate without GROUP BY still returns one row
    ''' on an empty table, holding 0, so Rows(0) below is present even when there are no challenges.
    ''' </summary>
    Shared Function Count() As Integer
        Dim objDS As New DataSet()
        objDS = SQLCompact.OpenDataSet("select count(ID) as Records from [Challenges]")
        ' The aggregate is aliased as Records so it can be read by name. CInt narrows it to the
        ' Integer the function returns.
        Count = CInt(objDS.Tables(0).Rows(0)("Records"))
        objDS.Dispose()
    End Function
	Shared Function Exists(ByVal sID As String) As Boolean
		' The key is passed as text together with the "Long" tag, the same tag the ...ByID lookups
		' use when searching the ID column.
		Exists = SQLCompact.RecordExists("Challenges", "ID", sID, "Long")
	End Function
	''' <summary>
	''' The record must exist. Only the first row returned is loaded into the properties.
	''' </summary>
	Sub Read(ByVal sID As String)
		Dim objDS As New DataSet()
		Dim row As DataRow
		' "*" asks for every column, so each row(...) read below finds its column. A column
		' missing from the result would make that indexer throw an ArgumentException.
		objDS = SQLCompact.RecordSeek("Challenges", "ID", sID, "*", "Long")
		' When nothing matches, Rows(0) throws before any property is assigned. The object then
		' keeps its previous values, and IsNew is left as it was.
		row = objDS.Tables(0).Rows(0)
		' Val turns the ID text into a Double, which is then narrowed into the Long property. A
		' NULL ID reads as "" and becomes 0.
		ID = Val(row("ID").ToString)
        ' This one empty Nullable is reused for all four NULL dates below.
        Dim dtNothing As Nullable(Of Date) = Nothing
        ' A NULL column reads back as an empty string through ToString, so this maps NULL to
        ' Nothing.
        If row("ReportDate").ToString = "" Then
            ReportDate = dtNothing
        Else
            ' IIf returns Object, so CType converts the chosen value back to Nullable(Of Date). A
            ' Nothing result becomes an empty Nullable rather than a date.
            ReportDate = CType(IIf(IsDate(row("ReportDate")), CDate(row("ReportDate")), Nothing), Global.System.Nullable(Of System.DateTime))
        End If
		' NULL numeric columns read back as "", and Val("") is 0. A missing PortfolioID therefore
		' loads as 0, the same as a new object's default.
		PortfolioID = Val(row("PortfolioID").ToString)
		' Text columns take the ToString of the value, so NULL becomes "". After Read the object
		' cannot tell a NULL text column from an empty one.
		PortfolioName = row("PortfolioName").ToString
		WorkstreamID = Val(row("WorkstreamID").ToString)
		WorkstreamName = row("WorkstreamName").ToString
		ProjectID = Val(row("ProjectID").ToString)
		ProjectName = row("ProjectName").ToString
		CategoryID = Val(row("CategoryID").ToString)
		CategoryName = row("CategoryName").ToString
		Title = row("Title").ToString
		Description = row("Description").ToString
		ImpactID = Val(row("ImpactID").ToString)
		ImpactName = row("ImpactName").ToString
		ImpactRAG = row("ImpactRAG").ToString
        ' Uses the same NULL-to-Nothing mapping as ReportDate, applied to DateRaised.
        If row("DateRaised").ToString = "" Then
            DateRaised = dtNothing
        Else
            DateRaised = CType(IIf(IsDate(row("DateRaised")), CDate(row("DateRaised")), Nothing), Global.System.Nullable(Of System.DateTime))
        End If
		RaisedByID = Val(row("RaisedByID").ToString)
		RaisedByName = row("RaisedByName").ToString
		AssignedToID = Val(row("AssignedToID").ToString)
		AssignedToName = row("AssignedToName").ToString
        If row("DateDue").ToString = "" Then
            DateDue = dtNothing
        Else
            DateDue = CType(IIf(IsDate(row("DateDue")), CDate(row("DateDue")), Nothing), Global.System.Nullable(Of System.DateTime))
        End If
		Recommendations = row("Recommendations").ToString
		PriorityID = Val(row("PriorityID").ToString)
		PriorityName = row("PriorityName").ToString
		StatusID = Val(row("StatusID").ToString)
		StatusName = row("StatusName").ToString
		PotentialImpact = row("PotentialImpact").ToString
		CostImplications = row("CostImplications").ToString
		TimeImplications = row("TimeImplications").ToString
		Trend = row("Trend").ToString
		' Uses the same mapping again. An open challenge with no DateClosed loads as an empty
		' Nullable.
		If row("DateClosed").ToString = "" Then
			DateClosed = dtNothing
        Else
            DateClosed = CType(IIf(IsDate(row("DateClosed")), CDate(row("DateClosed")), Nothing), Global.System.Nullable(Of System.DateTime))
        End If
		KeyChallenge = row("KeyChallenge").ToString
		' A fractional stored value, such as 12.5 from Val, is rounded rather than truncated when
		' narrowed into the Long property.
		Age = Val(row("Age").ToString)
		' Marks the object as stored, so a following Save issues an update for this ID.
		IsNew = False
		' The DataSet is disposed only on the normal path. An exception above skips this line.
		objDS.Dispose()
	End Sub
	''' <summary>
	''' Matching IDs come back in one string, with ";" passed as the separator.
	''' </summary>
	Shared Function IDByID(ByVal ID As Long) As String
		' ID.ToString gives plain digits, so 42 becomes "42". That text reaches the lookup with
		' the "Long" tag.
		IDByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID.ToString, "ID", ";", "Long")
	End Function
	Shared Function IDByReportDate(ByVal ReportDate As Date) As String
		' Date.ToString formats the date with the current culture. The text handed to the lookup
		' therefore depends on the server's regional settings.
		IDByReportDate = SQLCompact.RecordReadToMv("Challenges", "ReportDate", ReportDate.ToString, "ID", ";", "Date")
	End Function
	Shared Function IDByPortfolioID(ByVal PortfolioID As Long) As String
		' Numeric lookups pass Long.ToString with the "Long" tag. A value of 0 also finds rows
		' imported with an empty or non-numeric field, since ImportFile stores those as 0 through
		' Val.
		IDByPortfolioID = SQLCompact.RecordReadToMv("Challenges", "PortfolioID", PortfolioID.ToString, "ID", ";", "Long")
	End Function
	Shared Function IDByPortfolioName(ByVal PortfolioName As String) As String
		' Text lookups pass the "String" tag. Calling .ToString on a String argument that is
		' Nothing throws a NullReferenceException, so callers must pass "" rather than Nothing.
		IDByPortfolioName = SQLCompact.RecordReadToMv("Challenges", "PortfolioName", PortfolioName.ToString, "ID", ";", "String")
	End Function
	Shared Function IDByWorkstreamID(ByVal WorkstreamID As Long) As String
		IDByWorkstreamID = SQLCompact.RecordReadToMv("Challenges", "WorkstreamID", WorkstreamID.ToString, "ID", ";", "Long")
	End Function
	Shared Function IDByWorkstreamName(ByVal WorkstreamName As String) As String
		IDByWorkstreamName = SQLCompact.RecordReadToMv("Challenges", "WorkstreamName", WorkstreamName.ToString, "ID", ";", "String")
	End Function
	Shared Function IDByProjectID(ByVal ProjectID As Long) As String
		IDByProjectID = SQLCompact.RecordReadToMv("Challenges", "ProjectID", ProjectID.ToString, "ID", ";", "Long")
	End Function
	Shared Function IDByProjectName(ByVal ProjectName As String) As String
		IDByProjectName = SQLCompact.RecordReadToMv("Challenges", "ProjectName", ProjectName.ToString, "ID", ";", "String")
	End Function
	Shared Function IDByCategoryID(ByVal CategoryID As Long) As String
		IDByCategoryID = SQLCompact.RecordReadToMv("Challenges", "CategoryID", CategoryID.ToString, "ID", ";", "Long")
	End Function
	Shared Function IDByCategoryName(ByVal CategoryName As String) As String
		IDByCategoryName = SQLCompact.RecordReadToMv("Challenges", "CategoryName", CategoryName.ToString, "ID", ";", "String")
	End Function
	Shared Function IDByTitle(ByVal Title As String) As String
		' ImportFile stores titles upper-cased. What a mixed-case title search finds therefore
		' depends on how the lookup compares text.
		IDByTitle = SQLCompact.RecordReadToMv("Challenges", "Title", Title.ToString, "ID", ";", "String")
	End Function
	Shared Function IDByDescription(ByVal Description As String) As String
		IDByDescription = SQLCompact.RecordReadToMv("Challenges", "Description", Description.ToString, "ID", ";", "String")
	End Function
	Shared Function IDByImpactID(ByVal ImpactID As Long) As String
		IDByImpactID = SQLCompact.RecordReadToMv("Challenges", "ImpactID", ImpactID.ToString, "ID", ";", "Long")
	End Function
	Shared Function IDByImpactName(ByVal ImpactName As String) As String
		IDByImpactName = SQLCompact.RecordReadToMv("Challenges", "ImpactName", ImpactName.ToString, "ID", ";", "String")
	End Function
	Shared Function IDByImpactRAG(ByVal ImpactRAG As String) As String
		IDByImpactRAG = SQLCompact.RecordReadToMv("Challenges", "ImpactRAG", ImpactRAG.ToString, "ID", ";", "String")
	End Function
	Shared Function IDByDateRaised(ByVal DateRaised As Date) As String
		' Date lookups take a plain Date, so they cannot search for the NULL dates that Read maps
		' to Nothing.
		IDByDateRaised = SQLCompact.RecordReadToMv("Challenges", "DateRaised", DateRaised.ToString, "ID", ";", "Date")
	End Function
	Shared Function IDByRaisedByID(ByVal RaisedByID As Long) As String
		IDByRaisedByID = SQLCompact.RecordReadToMv("Challenges", "RaisedByID", RaisedByID.ToString, "ID", ";", "Long")
	End Function
	Shared Function IDByRaisedByName(ByVal RaisedByName As String) As String
		IDByRaisedByName = SQLCompact.RecordReadToMv("Challenges", "RaisedByName", RaisedByName.ToString, "ID", ";", "String")
	End Function
	Shared Function IDByAssignedToID(ByVal AssignedToID As Long) As String
		IDByAssignedToID = SQLCompact.RecordReadToMv("Challenges", "AssignedToID", AssignedToID.ToString, "ID", ";", "Long")
	End Function
	Shared Function IDByAssignedToName(ByVal AssignedToName As String) As String
		IDByAssignedToName = SQLCompact.RecordReadToMv("Challenges", "AssignedToName", AssignedToName.ToString, "ID", ";", "String")
	End Function
	Shared Function IDByDateDue(ByVal DateDue As Date) As String
		IDByDateDue = SQLCompact.RecordReadToMv("Challenges", "DateDue", DateDue.ToString, "ID", ";", "Date")
	End Function
	Shared Function IDByRecommendations(ByVal Recommendations As String) As String
		IDByRecommendations = SQLCompact.RecordReadToMv("Challenges", "Recommendations", Recommendations.ToString, "ID", ";", "String")
	End Function
	Shared Function IDByPriorityID(ByVal PriorityID As Long) As String
		IDByPriorityID = SQLCompact.RecordReadToMv("Challenges", "PriorityID", PriorityID.ToString, "ID", ";", "Long")
	End Function
	Shared Function IDByPriorityName(ByVal PriorityName As String) As String
		IDByPriorityName = SQLCompact.RecordReadToMv("Challenges", "PriorityName", PriorityName.ToString, "ID", ";", "String")
	End Function
	Shared Function IDByStatusID(ByVal StatusID As Long) As String
		IDByStatusID = SQLCompact.RecordReadToMv("Challenges", "StatusID", StatusID.ToString, "ID", ";", "Long")
	End Function
	Shared Function IDByStatusName(ByVal StatusName As String) As String
		IDByStatusName = SQLCompact.RecordReadToMv("Challenges", "StatusName", StatusName.ToString, "ID", ";", "String")
	End Function
	Shared Function IDByPotentialImpact(ByVal PotentialImpact As String) As String
		IDByPotentialImpact = SQLCompact.RecordReadToMv("Challenges", "PotentialImpact", PotentialImpact.ToString, "ID", ";", "String")
	End Function
	Shared Function IDByCostImplications(ByVal CostImplications As String) As String
		IDByCostImplications = SQLCompact.RecordReadToMv("Challenges", "CostImplications", CostImplications.ToString, "ID", ";", "String")
	End Function
	Shared Function IDByTimeImplications(ByVal TimeImplications As String) As String
		IDByTimeImplications = SQLCompact.RecordReadToMv("Challenges", "TimeImplications", TimeImplications.ToString, "ID", ";", "String")
	End Function
	Shared Function IDByTrend(ByVal Trend As String) As String
		IDByTrend = SQLCompact.RecordReadToMv("Challenges", "Trend", Trend.ToString, "ID", ";", "String")
	End Function
	Shared Function IDByDateClosed(ByVal DateClosed As Date) As String
		IDByDateClosed = SQLCompact.RecordReadToMv("Challenges", "DateClosed", DateClosed.ToString, "ID", ";", "Date")
	End Function
	Shared Function IDByKeyChallenge(ByVal KeyChallenge As String) As String
		IDByKeyChallenge = SQLCompact.RecordReadToMv("Challenges", "KeyChallenge", KeyChallenge.ToString, "ID", ";", "String")
	End Function
	Shared Function IDByAge(ByVal Age As Long) As String
		IDByAge = SQLCompact.RecordReadToMv("Challenges", "Age", Age.ToString, "ID", ";", "Long")
	End Function
	''' <summary>
	''' This overload takes the ID as text. A Long argument binds to the overload above instead.
	''' </summary>
	Shared Function IDByID(ByVal ID As String) As String
		' The text is passed unchanged, so "0042" or " 42" reaches the lookup as typed. The Long
		' overload would send "42".
		IDByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "ID", ";", "Long")
	End Function
	''' <summary>
	''' The "Long" argument here and in the other ...ByID lookups describes the ID key being
	''' searched. It is not the type of the column returned, which is why name and text columns pass
	''' it too.
	''' </summary>
	Shared Function ReportDateByID(ByVal ID As String) As String
		ReportDateByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "ReportDate", ";", "Long")
	End Function
	Shared Function PortfolioIDByID(ByVal ID As String) As String
		' The column value always comes back as a String, whatever its stored type, so callers
		' convert numbers and dates themselves.
		PortfolioIDByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "PortfolioID", ";", "Long")
	End Function
	Shared Function PortfolioNameByID(ByVal ID As String) As String
		PortfolioNameByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "PortfolioName", ";", "Long")
	End Function
	Shared Function WorkstreamIDByID(ByVal ID As String) As String
		WorkstreamIDByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "WorkstreamID", ";", "Long")
	End Function
	Shared Function WorkstreamNameByID(ByVal ID As String) As String
		WorkstreamNameByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "WorkstreamName", ";", "Long")
	End Function
	Shared Function ProjectIDByID(ByVal ID As String) As String
		ProjectIDByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "ProjectID", ";", "Long")
	End Function
	Shared Function ProjectNameByID(ByVal ID As String) As String
		ProjectNameByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "ProjectName", ";", "Long")
	End Function
	Shared Function CategoryIDByID(ByVal ID As String) As String
		CategoryIDByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "CategoryID", ";", "Long")
	End Function
	Shared Function CategoryNameByID(ByVal ID As String) As String
		CategoryNameByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "CategoryName", ";", "Long")
	End Function
	Shared Function TitleByID(ByVal ID As String) As String
		TitleByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "Title", ";", "Long")
	End Function
	Shared Function DescriptionByID(ByVal ID As String) As String
		DescriptionByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "Description", ";", "Long")
	End Function
	Shared Function ImpactIDByID(ByVal ID As String) As String
		ImpactIDByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "ImpactID", ";", "Long")
	End Function
	Shared Function ImpactNameByID(ByVal ID As String) As String
		ImpactNameByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "ImpactName", ";", "Long")
	End Function
	Shared Function ImpactRAGByID(ByVal ID As String) As String
		ImpactRAGByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "ImpactRAG", ";", "Long")
	End Function
	Shared Function DateRaisedByID(ByVal ID As String) As String
		' The date comes back as text. Its format is set by the lookup, not by this class.
		DateRaisedByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "DateRaised", ";", "Long")
	End Function
	Shared Function RaisedByIDByID(ByVal ID As String) As String
		RaisedByIDByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "RaisedByID", ";", "Long")
	End Function
	Shared Function RaisedByNameByID(ByVal ID As String) As String
		RaisedByNameByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "RaisedByName", ";", "Long")
	End Function
	Shared Function AssignedToIDByID(ByVal ID As String) As String
		AssignedToIDByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "AssignedToID", ";", "Long")
	End Function
	Shared Function AssignedToNameByID(ByVal ID As String) As String
		AssignedToNameByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "AssignedToName", ";", "Long")
	End Function
	Shared Function DateDueByID(ByVal ID As String) As String
		DateDueByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "DateDue", ";", "Long")
	End Function
	Shared Function RecommendationsByID(ByVal ID As String) As String
		RecommendationsByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "Recommendations", ";", "Long")
	End Function
	Shared Function PriorityIDByID(ByVal ID As String) As String
		PriorityIDByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "PriorityID", ";", "Long")
	End Function
	Shared Function PriorityNameByID(ByVal ID As String) As String
		PriorityNameByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "PriorityName", ";", "Long")
	End Function
	Shared Function StatusIDByID(ByVal ID As String) As String
		StatusIDByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "StatusID", ";", "Long")
	End Function
	Shared Function StatusNameByID(ByVal ID As String) As String
		StatusNameByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "StatusName", ";", "Long")
	End Function
	Shared Function PotentialImpactByID(ByVal ID As String) As String
		PotentialImpactByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "PotentialImpact", ";", "Long")
	End Function
	Shared Function CostImplicationsByID(ByVal ID As String) As String
		CostImplicationsByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "CostImplications", ";", "Long")
	End Function
	Shared Function TimeImplicationsByID(ByVal ID As String) As String
		TimeImplicationsByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "TimeImplications", ";", "Long")
	End Function
	Shared Function TrendByID(ByVal ID As String) As String
		TrendByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "Trend", ";", "Long")
	End Function
	Shared Function DateClosedByID(ByVal ID As String) As String
		DateClosedByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "DateClosed", ";", "Long")
	End Function
	Shared Function KeyChallengeByID(ByVal ID As String) As String
		KeyChallengeByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "KeyChallenge", ";", "Long")
	End Function
	Shared Function AgeByID(ByVal ID As String) As String
		AgeByID = SQLCompact.RecordReadToMv("Challenges", "ID", ID, "Age", ";", "Long")
	End Function
	Shared Function IDList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		' The "{0}" format and the three options go straight through to TableDistinctList. The
		' wrappers give bAddNone, bIsDate and FldDelim no meaning of their own, and each ...List
		' function below differs only in the column it names.
		IDList = SQLCompact.TableDistinctList("Challenges", "ID", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function ReportDateList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		' bIsDate still defaults to False here, although ReportDate is a date column. The caller
		' decides whether to pass True, and the same holds for the other three date lists.
		ReportDateList = SQLCompact.TableDistinctList("Challenges", "ReportDate", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function PortfolioIDList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		PortfolioIDList = SQLCompact.TableDistinctList("Challenges", "PortfolioID", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function PortfolioNameList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		PortfolioNameList = SQLCompact.TableDistinctList("Challenges", "PortfolioName", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function WorkstreamIDList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		WorkstreamIDList = SQLCompact.TableDistinctList("Challenges", "WorkstreamID", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function WorkstreamNameList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		WorkstreamNameList = SQLCompact.TableDistinctList("Challenges", "WorkstreamName", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function ProjectIDList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		ProjectIDList = SQLCompact.TableDistinctList("Challenges", "ProjectID", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function ProjectNameList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		ProjectNameList = SQLCompact.TableDistinctList("Challenges", "ProjectName", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function CategoryIDList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		CategoryIDList = SQLCompact.TableDistinctList("Challenges", "CategoryID", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function CategoryNameList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		CategoryNameList = SQLCompact.TableDistinctList("Challenges", "CategoryName", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function TitleList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		TitleList = SQLCompact.TableDistinctList("Challenges", "Title", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function DescriptionList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		DescriptionList = SQLCompact.TableDistinctList("Challenges", "Description", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function ImpactIDList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		ImpactIDList = SQLCompact.TableDistinctList("Challenges", "ImpactID", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function ImpactNameList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		ImpactNameList = SQLCompact.TableDistinctList("Challenges", "ImpactName", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function ImpactRAGList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		ImpactRAGList = SQLCompact.TableDistinctList("Challenges", "ImpactRAG", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function DateRaisedList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		DateRaisedList = SQLCompact.TableDistinctList("Challenges", "DateRaised", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function RaisedByIDList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		RaisedByIDList = SQLCompact.TableDistinctList("Challenges", "RaisedByID", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function RaisedByNameList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		RaisedByNameList = SQLCompact.TableDistinctList("Challenges", "RaisedByName", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function AssignedToIDList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		AssignedToIDList = SQLCompact.TableDistinctList("Challenges", "AssignedToID", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function AssignedToNameList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		AssignedToNameList = SQLCompact.TableDistinctList("Challenges", "AssignedToName", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function DateDueList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		DateDueList = SQLCompact.TableDistinctList("Challenges", "DateDue", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function RecommendationsList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		RecommendationsList = SQLCompact.TableDistinctList("Challenges", "Recommendations", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function PriorityIDList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		PriorityIDList = SQLCompact.TableDistinctList("Challenges", "PriorityID", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function PriorityNameList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		PriorityNameList = SQLCompact.TableDistinctList("Challenges", "PriorityName", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function StatusIDList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		StatusIDList = SQLCompact.TableDistinctList("Challenges", "StatusID", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function StatusNameList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		StatusNameList = SQLCompact.TableDistinctList("Challenges", "StatusName", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function PotentialImpactList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		PotentialImpactList = SQLCompact.TableDistinctList("Challenges", "PotentialImpact", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function CostImplicationsList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		CostImplicationsList = SQLCompact.TableDistinctList("Challenges", "CostImplications", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function TimeImplicationsList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		TimeImplicationsList = SQLCompact.TableDistinctList("Challenges", "TimeImplications", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function TrendList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		TrendList = SQLCompact.TableDistinctList("Challenges", "Trend", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function DateClosedList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		DateClosedList = SQLCompact.TableDistinctList("Challenges", "DateClosed", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function KeyChallengeList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		KeyChallengeList = SQLCompact.TableDistinctList("Challenges", "KeyChallenge", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
	Shared Function AgeList( _
  Optional ByVal bAddNone As Boolean = False _
, Optional ByVal bIsDate As Boolean = False _
, Optional ByVal FldDelim As String = ";" _
) As List(Of String)
		AgeList = SQLCompact.TableDistinctList("Challenges", "Age", "{0}", bAddNone, bIsDate, FldDelim)
	End Function

    ''' <summary>
    ''' Each non-blank line of FileData becomes one row. Its fields follow the column order of the
    ''' INSERT below, from ReportDate through Age, and the ID is generated rather than read from the
    ''' file.
    ''' </summary>
    Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)
        Dim strSQL As String
        ' This initial command is replaced by the one OpenCommand returns for each line.
        Dim cmd As New SqlServerCe.SqlCeCommand
        ' lID is an Integer, narrower than the Long ID property. The assignment below throws an
        ' OverflowException once the next key no longer fits in an Integer.
        Dim lID As Integer
        ' strt and ends hold the bounds of lines, and idx walks between them.
        Dim idx, strt, ends As Integer
        Dim str As String
        Dim vals() As String
        Dim strReportDate As String
        Dim strPortfolioID As String
        Dim strPortfolioName As String
        Dim strWorkstreamID As String
        Dim strWorkstreamName As String
        Dim strProjectID As String
        Dim strProjectName As String
        Dim strCategoryID As String
        Dim strCategoryName As String
        Dim strTitle As String
        Dim strDescription As String
        Dim strImpactID As String
        Dim strImpactName As String
        Dim strImpactRAG As String
        Dim strDateRaised As String
        Dim strRaisedByID As String
        Dim strRaisedByName As String
        Dim strAssignedToID As String
        Dim strAssignedToName As String
        Dim strDateDue As String
        Dim strRecommendations As String
        Dim strPriorityID As String
        Dim strPriorityName As String
        Dim strStatusID As String
        Dim strStatusName As String
        Dim strPotentialImpact As String
        Dim strCostImplications As String
        Dim strTimeImplications As String
        Dim strTrend As String
        Dim strDateClosed As String
        Dim strKeyChallenge As String
        Dim strAge As String
        Dim lines() As String
        ' Clears rows tagged with this source file name before the new lines are inserted.
        ' Apostrophes are doubled for the literal.
        SQLCompact.RunQuery("delete from [Challenges] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)
        ' Records must be separated by CR LF. A file using bare LF line breaks arrives here as a
        ' single line.
        lines = Split(FileData, vbCrLf)
        ' Split always returns at least one element, so an empty FileData yields a single blank
        ' line, which is skipped. Because the delete above has already run, importing an empty
        ' file simply removes that file's earlier rows.
        strt = LBound(lines)
        ends = UBound(lines)
        For idx = strt To ends
            ' Trim also strips tabs and spaces, so a line holding only whitespace counts as blank.
            str = lines(idx).Trim
            ' Blank and whitespace-only lines are skipped and produce no row.
            If Len(str) = 0 Then Continue For
            ' A plain comma split with no quote handling. A comma inside a value shifts every
            ' later field one column to the right.
            vals = Split(str, ",")
            ' Fixes the array at 33 slots, so any fields after the 33rd on a line are dropped.
            ' Only slots 0 to 31 are read below.
            ReDim Preserve vals(32)
            ' Every imported field is trimmed and upper-cased, so names, titles and descriptions
            ' are stored in capitals. The report and grid show them that way.
            strReportDate = vals(0).Trim.ToUpper
            ' After ReDim Preserve, the slots past the last real field are Nothing. Appending ""
            ' turns them into "", so Trim and ToUpper do not throw. A line with two fields fills
            ' slots 0 and 1 and leaves 2 to 32 empty. vals(0) always holds the first field, which
            ' is why it needs no guard.
            strPortfolioID = (vals(1) & "").Trim.ToUpper
            strPortfolioName = (vals(2) & "").Trim.ToUpper
            strWorkstreamID = (vals(3) & "").Trim.ToUpper
            strWorkstreamName = (vals(4) & "").Trim.ToUpper
            strProjectID = (vals(5) & "").Trim.ToUpper
            strProjectName = (vals(6) & "").Trim.ToUpper
            strCategoryID = (vals(7) & "").Trim.ToUpper
            strCategoryName = (vals(8) & "").Trim.ToUpper
            strTitle = (vals(9) & "").Trim.ToUpper
            strDescription = (vals(10) & "").Trim.ToUpper
            strImpactID = (vals(11) & "").Trim.ToUpper
            strImpactName = (vals(12) & "").Trim.ToUpper
            strImpactRAG = (vals(13) & "").Trim.ToUpper
            strDateRaised = (vals(14) & "").Trim.ToUpper
            strRaisedByID = (vals(15) & "").Trim.ToUpper
            strRaisedByName = (vals(16) & "").Trim.ToUpper
            strAssignedToID = (vals(17) & "").Trim.ToUpper
            strAssignedToName = (vals(18) & "").Trim.ToUpper
            strDateDue = (vals(19) & "").Trim.ToUpper
            strRecommendations = (vals(20) & "").Trim.ToUpper
            strPriorityID = (vals(21) & "").Trim.ToUpper
            strPriorityName = (vals(22) & "").Trim.ToUpper
            strStatusID = (vals(23) & "").Trim.ToUpper
            strStatusName = (vals(24) & "").Trim.ToUpper
            strPotentialImpact = (vals(25) & "").Trim.ToUpper
            strCostImplications = (vals(26) & "").Trim.ToUpper
            strTimeImplications = (vals(27) & "").Trim.ToUpper
            strTrend = (vals(28) & "").Trim.ToUpper
            strDateClosed = (vals(29) & "").Trim.ToUpper
            strKeyChallenge = (vals(30) & "").Trim.ToUpper
            strAge = (vals(31) & "").Trim.ToUpper

            ' The key is read fresh for every line, after the previous insert has run, so imported
            ' rows get consecutive IDs above the current maximum. If the maximum is 41, three
            ' lines become 42, 43 and 44.
            lID = Val(SQLCompact.TableMaxValue("Challenges", "ID", "") + 1)
            ' The statement lists ID, the 32 data columns and SourceFile. SourceFile is the column
            ' that the delete at the top and DeleteForFile match on, so re-importing under the
            ' same name replaces those rows. SaveOriginal's fixed statement leaves this column
            ' out.
            strSQL = "INSERT INTO Challenges (ID,ReportDate,PortfolioID,PortfolioName,WorkstreamID,WorkstreamName,ProjectID,ProjectName,CategoryID,CategoryName,Title,Description,ImpactID,ImpactName,ImpactRAG,DateRaised,RaisedByID,RaisedByName,AssignedToID,AssignedToName,DateDue,Recommendations,PriorityID,PriorityName,StatusID,StatusName,PotentialImpact,CostImplications,TimeImplications,Trend,DateClosed,KeyChallenge,Age,SourceFile) VALUES (@ID,@ReportDate,@PortfolioID,@PortfolioName,@WorkstreamID,@WorkstreamName,@ProjectID,@ProjectName,@CategoryID,@CategoryName,@Title,@Description,@ImpactID,@ImpactName,@ImpactRAG,@DateRaised,@RaisedByID,@RaisedByName,@AssignedToID,@AssignedToName,@DateDue,@Recommendations,@PriorityID,@PriorityName,@StatusID,@StatusName,@PotentialImpact,@CostImplications,@TimeImplications,@Trend,@DateClosed,@KeyChallenge,@Age,@SourceFile)"
            ' A fresh command is opened for each line. The connection is closed again after every
            ' insert.
            cmd = SQLCompact.OpenCommand(strSQL)
            With cmd
                ' Clears the fresh command so the 34 parameters added below are its only ones.
                .Parameters.Clear()
                ' The generated key is bound as the Integer lID. Any ID in the file is never read.
                .Parameters.AddWithValue("@ID", lID)
                ' An empty date field is stored as NULL rather than passed to IsDate.
                If Len(strReportDate) = 0 Then
                    .Parameters.AddWithValue("@ReportDate", DBNull.Value)
                Else
                    ' If() evaluates only the branch it picks, so CDate runs only when IsDate
                    ' accepts the text. CObj gives both branches the type Object. Text that is not
                    ' a date is stored as NULL instead of failing the insert, and both IsDate and
                    ' CDate read the text with the current culture.
                    .Parameters.AddWithValue("@ReportDate", If(IsDate(strReportDate), CObj(CDate(strReportDate)), DBNull.Value))
                End If
                ' Val reads only leading digits, so an empty or non-numeric ID field is stored as
                ' 0.
                .Parameters.AddWithValue("@PortfolioID", Val(strPortfolioID))
                ' Names go in as the trimmed, upper-cased text from the line. Nothing checks them
                ' against the ID beside them, so a name and its ID can disagree.
                .Parameters.AddWithValue("@PortfolioName", strPortfolioName)
                .Parameters.AddWithValue("@WorkstreamID", Val(strWorkstreamID))
                .Parameters.AddWithValue("@WorkstreamName", strWorkstreamName)
                .Parameters.AddWithValue("@ProjectID", Val(strProjectID))
                .Parameters.AddWithValue("@ProjectName", strProjectName)
                .Parameters.AddWithValue("@CategoryID", Val(strCategoryID))
                .Parameters.AddWithValue("@CategoryName", strCategoryName)
                .Parameters.AddWithValue("@Title", strTitle)
                .Parameters.AddWithValue("@Description", strDescription)
                .Parameters.AddWithValue("@ImpactID", Val(strImpactID))
                .Parameters.AddWithValue("@ImpactName", strImpactName)
                ' ImpactRAG is upper-cased like every other field, and ShowGrid later uses it to
                ' build an image file name.
                .Parameters.AddWithValue("@ImpactRAG", strImpactRAG)
                If Len(strDateRaised) = 0 Then
                    .Parameters.AddWithValue("@DateRaised", DBNull.Value)
                Else
                    .Parameters.AddWithValue("@DateRaised", If(IsDate(strDateRaised), CObj(CDate(strDateRaised)), DBNull.Value))
                End If
                .Parameters.AddWithValue("@RaisedByID", Val(strRaisedByID))
                .Parameters.AddWithValue("@RaisedByName", strRaisedByName)
                .Parameters.AddWithValue("@AssignedToID", Val(strAssignedToID))
                .Parameters.AddWithValue("@AssignedToName", strAssignedToName)
                If Len(strDateDue) = 0 Then
                    .Parameters.AddWithValue("@DateDue", DBNull.Value)
                Else
                    .Parameters.AddWithValue("@DateDue", If(IsDate(strDateDue), CObj(CDate(strDateDue)), DBNull.Value))
                End If
                ' Free-text fields such as Recommendations cannot contain a comma. The split above
                ' would cut them at that comma.
                .Parameters.AddWithValue("@Recommendations", strRecommendations)
                .Parameters.AddWithValue("@PriorityID", Val(strPriorityID))
                .Parameters.AddWithValue("@PriorityName", strPriorityName)
                .Parameters.AddWithValue("@StatusID", Val(strStatusID))
                .Parameters.AddWithValue("@StatusName", strStatusName)
                .Parameters.AddWithValue("@PotentialImpact", strPotentialImpact)
                .Parameters.AddWithValue("@CostImplications", strCostImplications)
                .Parameters.AddWithValue("@TimeImplications", strTimeImplications)
                .Parameters.AddWithValue("@Trend", strTrend)
                If Len(strDateClosed) = 0 Then
                    .Parameters.AddWithValue("@DateClosed", DBNull.Value)
                Else
                    .Parameters.AddWithValue("@DateClosed", If(IsDate(strDateClosed), CObj(CDate(strDateClosed)), DBNull.Value))
                End If
                .Parameters.AddWithValue("@KeyChallenge", strKeyChallenge)
                ' Val returns a Double, so "12" is sent as 12 and an empty Age as 0.
                .Parameters.AddWithValue("@Age", Val(strAge))
                ' SourceFile is passed exactly as given, not trimmed or upper-cased. It therefore
                ' matches the text the delete at the top compared against.
                .Parameters.AddWithValue("@SourceFile", SourceFile)
                ' Each line is inserted on its own. If one insert throws, the loop stops there:
                ' earlier lines stay inserted, and the old rows for this file are already gone.
                .ExecuteNonQuery()
                SQLCompact.Connection.Close()
            End With
        Next
    End Sub

	''' <summary>
	''' Writes this object's row using only the columns in FieldsToUpdate. Each value is fetched by
	''' column name through clsDL.PropertyGet and bound as "@" plus that name. IsNew picks between
	''' the insert and update statements, both built from the same list.
	''' </summary>
	Sub Save()
		Dim strTable As String = "Challenges"
		Dim strIDField As String = "ID"
		Dim strQuery As String
		Dim arrParams As String
		Dim arrFields() As String
		Dim strFieldName As String
		Dim idx As Integer
		Dim idxTo As Integer
		Dim idxDate As Integer
		Dim cmd As New SqlServerCe.SqlCeCommand
		' An ID of -1 asks for a new key one above the current maximum and forces an insert.
		If ID = -1 Then
			' The maximum is read just before the statement is built, so with a maximum of 41 the
			' object takes 42 and is inserted.
			ID = SQLCompact.TableMaxValue(strTable, strIDField, "") + 1
			IsNew = True
		End If
        ' "*" is replaced by the table's real column list and written back to the property. Later
        ' Save calls on this object reuse that list rather than re-reading it.
        If FieldsToUpdate = "*" Then
            ' The field list is requested comma-separated, matching the "," separator used with
            ' FieldsToUpdate throughout the rest of this method.
            FieldsToUpdate = SQLCompact.Table_FieldNames(strTable, False, ",")
        End If
		arrParams = clsDL.MvPrefixBy(FieldsToUpdate, "@", ",")
		If IsNew = True Then
			' The insert and update statements are built from the same list that the parameter
			' loop below walks. Both must stay in step with FieldsToUpdate.
			strQuery = clsDL.BuildInsertCommand(strTable, FieldsToUpdate, ",")
		Else
			' Updates are keyed on ID, so ID must hold the stored key of an existing row.
			strQuery = clsDL.BuildUpdateCommand(strTable, FieldsToUpdate, "ID", ",")
		End If
		' OpenCommand receives the finished statement. Every parameter is added afterwards, by
		' name.
		cmd = SQLCompact.OpenCommand(strQuery)
		' The split must use the same separator that was passed to the statement builders above.
		' Otherwise the parameter names and the statement's columns would not line up.
		arrFields = Split(FieldsToUpdate, ",")
		idxTo = UBound(arrFields)
		With cmd
			.Parameters.Clear()
			' One parameter is added per listed column in list order, so Title becomes @Title and
			' ReportDate becomes @ReportDate.
			For idx = 0 To idxTo
				strFieldName = arrFields(idx).ToString
				' A positive result means the column is listed in DateFields and takes the date
				' path.
				idxDate = clsDL.MvSearch(DateFields, strFieldName, ",")
				If idxDate > 0 Then
					If Len(strFieldName) = 0 Then
						.Parameters.AddWithValue("@" & strFieldName, DBNull.Value)
					Else
						' Date properties are Nullable. An unset one fails IsDate and is written
						' as NULL.
						.Parameters.AddWithValue("@" & strFieldName, IIf(IsDate(clsDL.PropertyGet(Me, strFieldName)), CDate(clsDL.PropertyGet(Me, strFieldName)), DBNull.Value))
					End If
				Else
					' Each column named in FieldsToUpdate must have a property of the same name on
					' this class, because the value is fetched from it by name.
					.Parameters.AddWithValue("@" & strFieldName, clsDL.PropertyGet(Me, strFieldName))
				End If
			Next
            ' IsNew is not changed here. A later Save on the same object takes the same insert or
            ' update branch again.
            .ExecuteNonQuery()
            SQLCompact.Connection.Close()
		End With
		' The command is disposed only when nothing above has thrown.
		cmd.Dispose()
	End Sub
	''' <summary>
	''' Writes all 33 columns with a fixed statement, unlike Save, which writes only the columns
	''' listed in FieldsToUpdate.
	''' </summary>
	Sub SaveOriginal()
		Dim cmd As New SqlServerCe.SqlCeCommand
		Dim strSQL As String
		' Follows the same -1 rule as Save: the key becomes one above the current maximum and the
		' row is inserted.
		If ID = -1 Then
			ID = SQLCompact.TableMaxValue("Challenges", "ID", "") + 1
			IsNew = True
		End If
		If IsNew = True Then
			' The column list here is fixed and omits SourceFile. FieldsToUpdate and DateFields
			' play no part in this method.
			strSQL = "INSERT INTO Challenges (ID,ReportDate,PortfolioID,PortfolioName,WorkstreamID,WorkstreamName,ProjectID,ProjectName,CategoryID,CategoryName,Title,Description,ImpactID,ImpactName,ImpactRAG,DateRaised,RaisedByID,RaisedByName,AssignedToID,AssignedToName,DateDue,Recommendations,PriorityID,PriorityName,StatusID,StatusName,PotentialImpact,CostImplications,TimeImplications,Trend,DateClosed,KeyChallenge,Age) VALUES (@ID,@ReportDate,@PortfolioID,@PortfolioName,@WorkstreamID,@WorkstreamName,@ProjectID,@ProjectName,@CategoryID,@CategoryName,@Title,@Description,@ImpactID,@ImpactName,@ImpactRAG,@DateRaised,@RaisedByID,@RaisedByName,@AssignedToID,@AssignedToName,@DateDue,@Recommendations,@PriorityID,@PriorityName,@StatusID,@StatusName,@PotentialImpact,@CostImplications,@TimeImplications,@Trend,@DateClosed,@KeyChallenge,@Age)"
		Else
			' ID is set to its own value, so the key never changes on update.
			strSQL = "UPDATE Challenges SET ID = @ID, ReportDate = @ReportDate, PortfolioID = @PortfolioID, PortfolioName = @PortfolioName, WorkstreamID = @WorkstreamID, WorkstreamName = @WorkstreamName, ProjectID = @ProjectID, ProjectName = @ProjectName, CategoryID = @CategoryID, CategoryName = @CategoryName, Title = @Title, Description = @Description, ImpactID = @ImpactID, ImpactName = @ImpactName, ImpactRAG = @ImpactRAG, DateRaised = @DateRaised, RaisedByID = @RaisedByID, RaisedByName = @RaisedByName, AssignedToID = @AssignedToID, AssignedToName = @AssignedToName, DateDue = @DateDue, Recommendations = @Recommendations, PriorityID = @PriorityID, PriorityName = @PriorityName, StatusID = @StatusID, StatusName = @StatusName, PotentialImpact = @PotentialImpact, CostImplications = @CostImplications, TimeImplications = @TimeImplications, Trend = @Trend, DateClosed = @DateClosed, KeyChallenge = @KeyChallenge, Age = @Age WHERE ID = @ID"
		End If
		cmd = SQLCompact.OpenCommand(strSQL)
		With cmd
			.Parameters.Clear()
			' Val turns each Long property into a Double, so the numeric parameters here reach the
			' command as Double values.
			.Parameters.AddWithValue("@ID", Val(ID))
			' A Nullable date that holds no value is written as NULL.
			If ReportDate Is Nothing Then
				.Parameters.AddWithValue("@ReportDate", DBNull.Value)
			Else
                ' This branch runs only when ReportDate holds a value, so IsDate is true and CDate
                ' returns that date. IIf hands it back as Object.
                .Parameters.AddWithValue("@ReportDate", IIf(IsDate(ReportDate), CDate(ReportDate), DBNull.Value))
            End If
			.Parameters.AddWithValue("@PortfolioID", Val(PortfolioID))
			' Text properties are passed as they are, so "" is stored as an empty string, not
			' NULL.
			.Parameters.AddWithValue("@PortfolioName", PortfolioName)
			.Parameters.AddWithValue("@WorkstreamID", Val(WorkstreamID))
			.Parameters.AddWithValue("@WorkstreamName", WorkstreamName)
			.Parameters.AddWithValue("@ProjectID", Val(ProjectID))
			.Parameters.AddWithValue("@ProjectName", ProjectName)
			.Parameters.AddWithValue("@CategoryID", Val(CategoryID))
			.Parameters.AddWithValue("@CategoryName", CategoryName)
			.Parameters.AddWithValue("@Title", Title)
			.Parameters.AddWithValue("@Description", Description)
			.Parameters.AddWithValue("@ImpactID", Val(ImpactID))
			.Parameters.AddWithValue("@ImpactName", ImpactName)
			.Parameters.AddWithValue("@ImpactRAG", ImpactRAG)
			If DateRaised Is Nothing Then
				.Parameters.AddWithValue("@DateRaised", DBNull.Value)
			Else
                .Parameters.AddWithValue("@DateRaised", IIf(IsDate(DateRaised), CDate(DateRaised), DBNull.Value))
            End If
			.Parameters.AddWithValue("@RaisedByID", Val(RaisedByID))
			.Parameters.AddWithValue("@RaisedByName", RaisedByName)
			.Parameters.AddWithValue("@AssignedToID", Val(AssignedToID))
			.Parameters.AddWithValue("@AssignedToName", AssignedToName)
			If DateDue Is Nothing Then
				.Parameters.AddWithValue("@DateDue", DBNull.Value)
			Else
                .Parameters.AddWithValue("@DateDue", IIf(IsDate(DateDue), CDate(DateDue), DBNull.Value))
            End If
			.Parameters.AddWithValue("@Recommendations", Recommendations)
			.Parameters.AddWithValue("@PriorityID", Val(PriorityID))
			.Parameters.AddWithValue("@PriorityName", PriorityName)
			.Parameters.AddWithValue("@StatusID", Val(StatusID))
			.Parameters.AddWithValue("@StatusName", StatusName)
			.Parameters.AddWithValue("@PotentialImpact", PotentialImpact)
			.Parameters.AddWithValue("@CostImplications", CostImplications)
			.Parameters.AddWithValue("@TimeImplications", TimeImplications)
			.Parameters.AddWithValue("@Trend", Trend)
			If DateClosed Is Nothing Then
				.Parameters.AddWithValue("@DateClosed", DBNull.Value)
			Else
                .Parameters.AddWithValue("@DateClosed", IIf(IsDate(DateClosed), CDate(DateClosed), DBNull.Value))
            End If
			.Parameters.AddWithValue("@KeyChallenge", KeyChallenge)
			.Parameters.AddWithValue("@Age", Val(Age))
            ' Like Save, this closes SQLCompact.Connection straight after executing.
            .ExecuteNonQuery()
            SQLCompact.Connection.Close()
		End With
		cmd.Dispose()
	End Sub
	''' <summary>
	''' Builds the Challenges grid, optionally filtered on one column. grdViews is passed only to
	''' clsFineUI.Grid.Clear; every other setting goes through the shared clsFineUI.Grid.
	''' </summary>
	Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, ByVal SearchField As String, ByVal SearchFor As String)
		' The grid settings live on shared state in clsFineUI.Grid. They are cleared and fully set
		' again on every call so nothing carries over from another table's grid.
		clsFineUI.Grid.Clear(grdViews)
		clsFineUI.Grid.TableName = "Challenges"
		' Rows are keyed by ID, the same key that Read, Save and the Delete methods use.
		clsFineUI.Grid.DataKeyNames = "ID"
        ' Shows 21 rows per page.
        clsFineUI.Grid.PageSize = 21
		clsFineUI.Grid.AllowPaging = True
		clsFineUI.Grid.AllowSorting = True
		clsFineUI.Grid.LoadMask = False
		clsFineUI.Grid.Title = "Challenges"
		clsFineUI.Grid.ShowBorder = False
		clsFineUI.Grid.ShowHeader = False
		clsFineUI.Grid.EnableRowNumber = False
		clsFineUI.Grid.AutoHeight = True
		clsFineUI.Grid.AutoPostBack = False
		' Check boxes and multi-select together let several rows be chosen at once.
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
		' Paging is done on the loaded rows rather than in the query, so every matching row is
		' fetched.
		clsFineUI.Grid.IsDatabasePaging = False
		clsFineUI.Grid.ShowGridHeader = True
		clsFineUI.Grid.EnableHeaderMenu = True
		clsFineUI.Grid.EnableColumnHide = True
		clsFineUI.Grid.AddColumn("ID", "ID", "{0}", , , , "50")
		' In the .NET format "{0:dd/MM/yyyy}", the "/" stands for the culture's date separator, so
		' the separator shown follows the current culture.
		clsFineUI.Grid.AddColumn("ReportDate", "Report Date", "{0:dd/MM/yyyy}", , , , "90")
		clsFineUI.Grid.AddColumn("ProjectName", "Project", "{0}", , , , "90")
		clsFineUI.Grid.AddColumn("Title", "Title", "{0}", , , True, "50")
		' The ImpactRAG value names the icon file. A value of X shows ~/images/X.gif beside the
		' impact name.
		clsFineUI.Grid.AddImageText("ImpactRAG", "ImpactName", "Impact", "~/images/{0}.gif", "{0}", "90")
		clsFineUI.Grid.AddColumn("DateRaised", "Date Raised", "{0:dd/MM/yyyy}", , , , "90")
		clsFineUI.Grid.AddEditCloneDelete()
		clsFineUI.Grid.AddLikeComment()
		' A filter is applied only when both values are given and SearchField is a real column.
		' The field name goes into the SQL text as it stands.
		If Len(SearchField) > 0 And Len(SearchFor) > 0 AndAlso IsTableField(SearchField) Then
			' A contains-match. Apostrophes are doubled to stay inside the literal, but % and _
			' typed in SearchFor still act as LIKE wildcards.
			clsFineUI.Grid.Filter = SearchField.Trim + " like '%" + Replace(SearchFor, "'", "''") + "%'"
		End If
		' Sorted by portfolio, then project, then title, whatever the filter.
		clsFineUI.Grid.OrderBy = "PortfolioName,ProjectName,Title"
		' Runs after Filter and OrderBy are set so the generated select includes both.
		clsFineUI.Grid.BuildSelectCommand()
		' This is set after the select is built, and Update comes last, once every setting above
		' is in place.
		clsFineUI.Grid.UseSQLCompact = True
		clsFineUI.Grid.Update()
	End Sub

	''' <summary>
	''' Compares trimmed names, ignoring case, against the column list read from the database on
	''' every call.
	''' </summary>
	Private Shared Function IsTableField(ByVal FieldName As String) As Boolean
		' " title " matches Title, because both sides are trimmed and case is ignored. If the
		' column list comes back empty, nothing matches.
		For Each strName As String In Split(SQLCompact.Table_FieldNames("Challenges", False, ","), ",")
			If String.Equals(strName.Trim, FieldName.Trim, StringComparison.OrdinalIgnoreCase) Then Return True
		Next
		' Reached when no column matched, which leaves ShowGrid without a filter.
		Return False
	End Function

    ''' <summary>
    ''' Copies the project challenges template and fills one sheet row per challenge for the given
    ''' portfolio and workstream. It then saves the workbook, produces a PDF and stores that PDF's
    ''' path for the caller.
    ''' </summary>
    Public Shared Sub Report_ProjectChallenges(ByVal strPortfolio As String, ByVal strWorkStream As String)
        ' ReportDone is emptied first and set to "1" only after the PDF path has been stored.
        ' Anything polling it never sees "1" for a half-built report. An exception anywhere leaves
        ' it empty.
        clsDL.SetParameter("ReportDone", "")
        Dim row As System.Data.DataRow
        Dim table As DataTable
        Dim excel As New MyExcel
        Dim WorkBookID As String = ""
        Dim StrData As String = ""
        Dim SQL As String
        Dim lRow, ends As Integer
        Dim Record() As String
        ' Title also feeds the target file name below and the page header set near the end.
        excel.Title = (strPortfolio & " - " & strWorkStream)
        excel.SourceTemplate = "~/Files/project_challenges.xlsx"
        ' The file name comes only from portfolio and workstream. Running the same pair again
        ' writes over the earlier file.
        excel.TargetFile = "~/Files/" & Files.File_CleanName("Project Challenges - " & excel.Title) & ".xlsx"
        ' The workbook is opened from the template before the With block, so the sheet activated
        ' below must already exist in that template.
        excel.OpenWorkBookFromTemplate()
        With excel
            .ActivateWorkSheet("Challenges")
            ' Eight report columns, A to H, filled from Record(1) to Record(8).
            .TotalColumns = 8
            ' Data rows start at row 4, leaving rows 1 to 3 to the template's headings.
            .StartRow = 4
            ' Names must match the stored text exactly. Rows are grouped by project and, within a
            ' project, ordered by report date.
            SQL = "select projectname,categoryname,title,description,impactname,impactRAG,dateraised,raisedbyname,assignedtoname,datedue,recommendations,priorityname,costimplications,potentialimpact,timeimplications,trend,dateclosed,keychallenge,age from challenges where workstreamname = '" & Replace(strWorkStream, "'", "''") & "' and portfolioname = '" & Replace(strPortfolio, "'", "''") & "' order by projectname,reportdate;"
            ' The whole result is loaded at once. With no matching rows, the loop below writes
            ' nothing.
            table = SQLCompact.OpenDataTable(SQL)
            ' lRow holds the next sheet row to write. It starts at StartRow, 4, and rises by one
            ' per record.
            lRow = .StartRow
            For Each row In table.Rows
                ends = 0
                ' Sized 0 to 8. Slot 0 is left empty so Record(n) lines up with sheet column n.
                ReDim Record(.TotalColumns)
                ' Every value is trimmed, and NULL columns give "" through ToString.
                Record(1) = row("projectname").ToString.Trim
                ' Column B combines title and description as "title : description".
                Record(2) = row("title").ToString.Trim & " : " & row("description").ToString.Trim
                Record(3) = row("impactname").ToString.Trim
                ' The date is turned into dd/MM/yyyy text before it is written as a date value in
                ' column D.
                Record(4) = clsDL.DateToDDMMYYYY(row("dateraised").ToString.Trim)
                Record(5) = row("raisedbyname").ToString.Trim
                Record(6) = row("assignedtoname").ToString.Trim
                Record(7) = clsDL.DateToDDMMYYYY(row("datedue").ToString.Trim)
                Record(8) = row("recommendations").ToString.Trim
                .SetCellValue(lRow, 1, Record(1))
                .SetCellValue(lRow, 2, Record(2))
                .SetCellValue(lRow, 3, Record(3))
                ' Only Record(4) and Record(7) are written with the Date type. The other six cells
                ' go in as text.
                .SetCellValue(lRow, 4, Record(4), MyExcel.ValueTypes.Date)
                .SetCellValue(lRow, 5, Record(5))
                .SetCellValue(lRow, 6, Record(6))
                .SetCellValue(lRow, 7, Record(7), MyExcel.ValueTypes.Date)
                .SetCellValue(lRow, 8, Record(8))
                ' Columns D and G hold the two dates, Record(4) and Record(7).
                .SetCellFormat("D" & lRow, "dd/MM/yyyy")
                .SetCellFormat("G" & lRow, "dd/MM/yyyy")
                ' Only the text columns A, B, E, F and H wrap and shrink. Impact and the two dates
                ' keep one line.
                .SetCellWrapping("A" & lRow, True)
                .SetCellShrinkToFit("A" & lRow, True)
                .SetCellWrapping("B" & lRow, True)
                .SetCellShrinkToFit("B" & lRow, True)
                .SetCellWrapping("E" & lRow, True)
                .SetCellShrinkToFit("E" & lRow, True)
                .SetCellWrapping("F" & lRow, True)
                .SetCellShrinkToFit("F" & lRow, True)
                .SetCellWrapping("H" & lRow, True)
                .SetCellShrinkToFit("H" & lRow, True)
                lRow = lRow + 1
            Next
            ' With no rows, lRow is still 4, so lRow - 1 below is 3, one row above StartRow.
            table.Dispose()
            ' The border runs from StartRow to the last row written. Five records fill rows 4 to
            ' 8, leaving lRow at 9.
            .SetBorderAroundCells(lRow - 1, .TotalColumns, .StartRow, 1)
            ' The page header uses the same "portfolio - workstream" title as the workbook. The
            ' paper is set to A4 in landscape, using the SpreadsheetLight and Open XML
            ' enumerations.
            .SetHeaderFooterOrientation(.Title, "Report.Show", SpreadsheetLight.SLPaperSizeValues.A4Paper, DocumentFormat.OpenXml.Spreadsheet.OrientationValues.Landscape)
            ' The workbook is written to TargetFile and closed before SaveAsImage runs.
            .Save()
            .CloseWorkBook()
            ' SaveAsImage runs on a workbook that has already been saved and closed. PDFFileName
            ' is read only after it returns.
            .SaveAsImage(True)
            ' The generated PDF path is stored under the "file" setting before ReportDone is
            ' raised.
            clsDL.SaveSetting("file", .PDFFileName)
        End With
        clsDL.SetParameter("ReportDone", "1")
    End Sub
End Class
