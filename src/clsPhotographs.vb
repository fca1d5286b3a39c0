' Maps rows of the Photographs table in a SQL Server Compact database onto a plain object, using
' helper routines from the imported Kimmo.SQLCompact module for queries, lookups and the shared
' Connection. Read fills the instance properties from one row, and Save or SaveOriginal write them
' back as an INSERT or UPDATE chosen by IsNew and ID. Shared members delete rows, count them, look
' up single columns, list distinct column values and bulk-import comma-separated text tagged with
' a source file. ShowGrid configures the shared clsFineUI.Grid settings and then loads it. Every
' command path closes the shared Connection once its command has run.
Imports Kimmo
Imports Kimmo.SQLCompact

Public Class clsPhotographs
#Region "Data"
Public Property ID As Long = 0
Public Property PortfolioID As Long = 0
Public Property PortfolioName As String = ""
Public Property WorkstreamID As Long = 0
Public Property WorkstreamName As String = ""
Public Property ProjectID As Long = 0
Public Property ProjectName As String = ""
Public Property Title As String = ""
Public Property DateTaken As DateTime? = Nothing
Public Property ReportingDate As DateTime? = Nothing
Public Property Latitude As String = ""
Public Property Longitude As String = ""
Public Property Notes As String = ""
''' <summary>
''' Kept as text exactly as stored; Read, Save and ImportFile never convert it to a Boolean.
''' </summary>
Public Property IsCurrent As String = ""
''' <summary>
''' Not read or written by Read or SaveOriginal; ImportFile stores its source file name in the
''' SourceFile column instead.
''' </summary>
Public Property FileName As String = ""

''' <summary>
''' Chooses INSERT over UPDATE in Save and SaveOriginal. The constructor sets it True and Read
''' clears it, so an object only updates after it has been loaded.
''' </summary>
Public Property IsNew As Boolean = False
''' <summary>
''' "*" means every column of the table; Save replaces it with the real comma-separated field list
''' on first use, and the replacement stays for later saves.
''' </summary>
Public Property FieldsToUpdate As String = "*"
''' <summary>
''' Comma-separated names that Save treats as dates, sending either a DateTime or DBNull for them
''' instead of the raw property value.
''' </summary>
Public Property DateFields As String = "DateTaken,ReportingDate"

Public Sub New()
	IsNew = True
End Sub

''' <summary>
''' Runs a separate delete for each ID. CInt throws on a non-numeric entry, which stops the loop
''' with earlier rows already deleted.
''' </summary>
Public Shared Sub Delete(ByRef Records As List(Of String))
	Dim I As Integer
	Dim StrID As String

	For I = 0 To Records.Count - 1
		StrID = Records(I).ToString
		RunQuery("delete from Photographs where ID = " & CInt(StrID), True)
	Next
End Sub

Public Shared Sub DeleteByID(ByVal StrID As String)
	RunQuery("delete from Photographs where ID = " & CInt(StrID), True)
End Sub

''' <summary>
''' Removes every row an earlier import tagged with this file name; a Nothing name is sent as an
''' empty string, so only rows tagged "" match.
''' </summary>
Public Shared Sub DeleteForFile(ByVal StrID As String)
	Dim cmd As SqlServerCE.SqlCeCommand = OpenCommand("delete from [Photographs] where SourceFile = @SourceFile")
	cmd.Parameters.AddWithValue("@SourceFile", If(StrID, ""))
	cmd.ExecuteNonQuery()
	Connection.Close()
	cmd.Dispose()
End Sub

''' <summary>
''' Reads the single aggregate row; with an empty table count(ID) returns 0, so the row still
''' exists.
''' </summary>
Public Shared Function Count() As Integer
	Dim ds As New DataSet
	ds = OpenDataSet("select count(ID) as Records from [Photographs]")

	Count = CInt(ds.Tables(0).Rows(0)("Records"))
	ds.Dispose()
End Function

''' <summary>
''' Any error from the lookup, such as a bad ID string, is reported as False instead of being
''' thrown.
''' </summary>
Public Shared Function Exists(ByVal sID As String) As Boolean
	Try
		Exists = RecordExists("Photographs", "ID", sID, "Long")
	Catch ex As Exception
		Exists = False
	End Try
End Function

''' <summary>
''' Expects the ID to exist: with no match, Rows(0) throws. Numeric columns go through Val on their
''' text, so a DBNull column becomes "" and then 0.
''' </summary>
Public Sub Read(ByVal sID As String)
	Dim ds As New DataSet
	Dim r As DataRow

	ds = RecordSeek("Photographs", "ID", sID, "*", "Long")
	r = ds.Tables(0).Rows(0)

	ID = Val(r("ID").ToString)
	PortfolioID = Val(r("PortfolioID").ToString)
	PortfolioName = r("PortfolioName").ToString
	WorkstreamID = Val(r("WorkstreamID").ToString)
	WorkstreamName = r("WorkstreamName").ToString
	ProjectID = Val(r("ProjectID").ToString)
	ProjectName = r("ProjectName").ToString
	Title = r("Title").ToString
	' A DBNull date gives "" here, which maps to Nothing. Text that is not a date also ends up as
	' Nothing.
	If r("DateTaken").ToString = "" Then
		DateTaken = Nothing
	Else
		DateTaken = IIf(IsDate(r("DateTaken")), CDate(r("DateTaken")), Nothing)
	End If
	If r("ReportingDate").ToString = "" Then
		ReportingDate = Nothing
	Else
		ReportingDate = IIf(IsDate(r("ReportingDate")), CDate(r("ReportingDate")), Nothing)
	End If
	Latitude = r("Latitude").ToString
	Longitude = r("Longitude").ToString
	Notes = r("Notes").ToString
	IsCurrent = r("IsCurrent").ToString

	' Marks the object as loaded so the next Save issues an UPDATE keyed on ID.
	IsNew = False
	ds.Dispose()
End Sub

''' <summary>
''' Each lookup passes ";" as the delimiter for the combined result and a type tag ("Long", "String"
''' or "Date") that matches the column being searched.
''' </summary>
Public Shared Function IDByID(ByVal ID As Long) As String
	IDByID = RecordReadToMv("Photographs", "ID", ID.ToString, "ID", ";", "Long")
End Function

Public Shared Function IDByPortfolioID(ByVal PortfolioID As Long) As String
	IDByPortfolioID = RecordReadToMv("Photographs", "PortfolioID", PortfolioID.ToString, "ID", ";", "Long")
End Function

Public Shared Function IDByPortfolioName(ByVal PortfolioName As String) As String
	IDByPortfolioName = RecordReadToMv("Photographs", "PortfolioName", PortfolioName.ToString, "ID", ";", "String")
End Function

Public Shared Function IDByWorkstreamID(ByVal WorkstreamID As Long) As String
	IDByWorkstreamID = RecordReadToMv("Photographs", "WorkstreamID", WorkstreamID.ToString, "ID", ";", "Long")
End Function

Public Shared Function IDByWorkstreamName(ByVal WorkstreamName As String) As String
	IDByWorkstreamName = RecordReadToMv("Photographs", "WorkstreamName", WorkstreamName.ToString, "ID", ";", "String")
End Function

Public Shared Function IDByProjectID(ByVal ProjectID As Long) As String
	IDByProjectID = RecordReadToMv("Photographs", "ProjectID", ProjectID.ToString, "ID", ";", "Long")
End Function

Public Shared Function IDByProjectName(ByVal ProjectName As String) As String
	IDByProjectName = RecordReadToMv("Photographs", "ProjectName", ProjectName.ToString, "ID", ";", "String")
End Function

Public Shared Function IDByTitle(ByVal Title As String) As String
	IDByTitle = RecordReadToMv("Photographs", "Title", Title.ToString, "ID", ";", "String")
End Function

''' <summary>
''' The date is turned into text with DateTime.ToString, so the match depends on the current
''' culture's date format.
''' </summary>
Public Shared Function IDByDateTaken(ByVal DateTaken As DateTime) As String
	IDByDateTaken = RecordReadToMv("Photographs", "DateTaken", DateTaken.ToString, "ID", ";", "Date")
End Function

Public Shared Function IDByReportingDate(ByVal ReportingDate As DateTime) As String
	IDByReportingDate = RecordReadToMv("Photographs", "ReportingDate", ReportingDate.ToString, "ID", ";", "Date")
End Function

Public Shared Function IDByLatitude(ByVal Latitude As String) As String
	IDByLatitude = RecordReadToMv("Photographs", "Latitude", Latitude.ToString, "ID", ";", "String")
End Function

Public Shared Function IDByLongitude(ByVal Longitude As String) As String
	IDByLongitude = RecordReadToMv("Photographs", "Longitude", Longitude.ToString, "ID", ";", "String")
End Function

Public Shared Function IDByNotes(ByVal Notes As String) As String
	IDByNotes = RecordReadToMv("Photographs", "Notes", Notes.ToString, "ID", ";", "String")
End Function

Public Shared Function IDByIsCurrent(ByVal IsCurrent As String) As String
	IDByIsCurrent = RecordReadToMv("Photographs", "IsCurrent", IsCurrent.ToString, "ID", ";", "String")
End Function

''' <summary>
''' Same as the Long overload but takes the key as text, passing it through unchanged.
''' </summary>
Public Shared Function IDByID(ByVal ID As String) As String
	IDByID = RecordReadToMv("Photographs", "ID", ID, "ID", ";", "Long")
End Function

''' <summary>
''' In these lookups the tag "Long" describes the ID key column, not the column being returned, so
''' text and date columns also come back as strings.
''' </summary>
Public Shared Function PortfolioIDByID(ByVal ID As String) As String
	PortfolioIDByID = RecordReadToMv("Photographs", "ID", ID, "PortfolioID", ";", "Long")
End Function

Public Shared Function PortfolioNameByID(ByVal ID As String) As String
	PortfolioNameByID = RecordReadToMv("Photographs", "ID", ID, "PortfolioName", ";", "Long")
End Function

Public Shared Function WorkstreamIDByID(ByVal ID As String) As String
	WorkstreamIDByID = RecordReadToMv("Photographs", "ID", ID, "WorkstreamID", ";", "Long")
End Function

Public Shared Function WorkstreamNameByID(ByVal ID As String) As String
	WorkstreamNameByID = RecordReadToMv("Photographs", "ID", ID, "WorkstreamName", ";", "Long")
End Function

Public Shared Function ProjectIDByID(ByVal ID As String) As String
	ProjectIDByID = RecordReadToMv("Photographs", "ID", ID, "ProjectID", ";", "Long")
End Function

Public Shared Function ProjectNameByID(ByVal ID As String) As String
	ProjectNameByID = RecordReadToMv("Photographs", "ID", ID, "ProjectName", ";", "Long")
End Function

Public Shared Function TitleByID(ByVal ID As String) As String
	TitleByID = RecordReadToMv("Photographs", "ID", ID, "Title", ";", "Long")
End Function

Public Shared Function DateTakenByID(ByVal ID As String) As String
	DateTakenByID = RecordReadToMv("Photographs", "ID", ID, "DateTaken", ";", "Long")
End Function

Public Shared Function ReportingDateByID(ByVal ID As String) As String
	ReportingDateByID = RecordReadToMv("Photographs", "ID", ID, "ReportingDate", ";", "Long")
End Function

Public Shared Function LatitudeByID(ByVal ID As String) As String
	LatitudeByID = RecordReadToMv("Photographs", "ID", ID, "Latitude", ";", "Long")
End Function

Public Shared Function LongitudeByID(ByVal ID As String) As String
	LongitudeByID = RecordReadToMv("Photographs", "ID", ID, "Longitude", ";", "Long")
End Function

Public Shared Function NotesByID(ByVal ID As String) As String
	NotesByID = RecordReadToMv("Photographs", "ID", ID, "Notes", ";", "Long")
End Function

Public Shared Function IsCurrentByID(ByVal ID As String) As String
	IsCurrentByID = RecordReadToMv("Photographs", "ID", ID, "IsCurrent", ";", "Long")
End Function

''' <summary>
''' Each list passes "{0}" as the display format and forwards the caller's bAddNone, bIsDate and
''' delimiter options unchanged.
''' </summary>
Public Shared Function IDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
	IDList = TableDistinctList("Photographs", "ID", "{0}", bAddNone, bIsDate, FldDelim)
End Function

Public Shared Function PortfolioIDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
	PortfolioIDList = TableDistinctList("Photographs", "PortfolioID", "{0}", bAddNone, bIsDate, FldDelim)
End Function

Public Shared Function PortfolioNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
	PortfolioNameList = TableDistinctList("Photographs", "PortfolioName", "{0}", bAddNone, bIsDate, FldDelim)
End Function

Public Shared Function WorkstreamIDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
	WorkstreamIDList = TableDistinctList("Photographs", "WorkstreamID", "{0}", bAddNone, bIsDate, FldDelim)
End Function

Public Shared Function WorkstreamNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
	WorkstreamNameList = TableDistinctList("Photographs", "WorkstreamName", "{0}", bAddNone, bIsDate, FldDelim)
End Function

Public Shared Function ProjectIDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
	ProjectIDList = TableDistinctList("Photographs", "ProjectID", "{0}", bAddNone, bIsDate, FldDelim)
End Function

Public Shared Function ProjectNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
	ProjectNameList = TableDistinctList("Photographs", "ProjectName", "{0}", bAddNone, bIsDate, FldDelim)
End Function

Public Shared Function TitleList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
	TitleList = TableDistinctList("Photographs", "Title", "{0}", bAddNone, bIsDate, FldDelim)
End Function

Public Shared Function DateTakenList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
	DateTakenList = TableDistinctList("Photographs", "DateTaken", "{0}", bAddNone, bIsDate, FldDelim)
End Function

Public Shared Function ReportingDateList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
	ReportingDateList = TableDistinctList("Photographs", "ReportingDate", "{0}", bAddNone, bIsDate, FldDelim)
End Function

Public Shared Function LatitudeList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
	LatitudeList = TableDistinctList("Photographs", "Latitude", "{0}", bAddNone, bIsDate, FldDelim)
End Function

Public Shared Function LongitudeList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
	LongitudeList = TableDistinctList("Photographs", "Longitude", "{0}", bAddNone, bIsDate, FldDelim)
End Function

Public Shared Function NotesList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
	NotesList = TableDistinctList("Photographs", "Notes", "{0}", bAddNone, bIsDate, FldDelim)
End Function

Public Shared Function IsCurrentList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
	IsCurrentList = TableDistinctList("Photographs", "IsCurrent", "{0}", bAddNone, bIsDate, FldDelim)
End Function

''' <summary>
''' Replaces everything tagged with SourceFile: old rows are deleted first, then each non-blank line
''' becomes one new row.
''' </summary>
Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)
	Dim cmd As New SqlServerCE.SqlCeCommand

	DeleteForFile(SourceFile)

	Dim lines As String()
	Dim records As String()
	lines = Split(FileData, vbCrLf)
	Dim sline As String
	Dim strSQL As String
	Dim i, n As Integer

	Dim sPortfolioID, sPortfolioName, sWorkstreamID, sWorkstreamName, sProjectID, sProjectName As String
	Dim sTitle, sDateTaken, sReportingDate, sLatitude, sLongitude, sNotes As String
	Dim sIsCurrent As String

	' Lines are split on CRLF only, so a file with bare LF endings arrives as a single line.
	For i = LBound(lines) To UBound(lines)
		sline = lines(i).Trim
		If Len(sline) = 0 Then
			Continue For
		End If
		records = Split(sline, ",")
		' Pads or cuts the fields to 14 slots; padded slots are Nothing and become "". For example
		' "1,Alpha" gives PortfolioID "1", PortfolioName "Alpha" and empty strings for the rest.
		' Fields after the 13th are dropped.
		ReDim Preserve records(13)
		For n = 0 To 13
			If records(n) Is Nothing Then records(n) = ""
		Next
		' Every field is trimmed and upper-cased before storage, including names, titles and
		' notes.
		sPortfolioID = records(0).Trim.ToUpper
		sPortfolioName = records(1).Trim.ToUpper
		sWorkstreamID = records(2).Trim.ToUpper
		sWorkstreamName = records(3).Trim.ToUpper
		sProjectID = records(4).Trim.ToUpper
		sProjectName = records(5).Trim.ToUpper
		sTitle = records(6).Trim.ToUpper
		sDateTaken = records(7).Trim.ToUpper
		sReportingDate = records(8).Trim.ToUpper
		sLatitude = records(9).Trim.ToUpper
		sLongitude = records(10).Trim.ToUpper
		sNotes = records(11).Trim.ToUpper
		sIsCurrent = records(12).Trim.ToUpper

		' Reads the current maximum ID for each line. Each insert runs before the next line is
		' read, so a table whose maximum is 41 gets IDs 42, 43 and so on from this file.
		n = CInt(Val(TableMaxValue("Photographs", "ID", "") + 1))

		strSQL = "INSERT INTO Photographs (ID,PortfolioID,PortfolioName,WorkstreamID,WorkstreamName,ProjectID,ProjectName,Title,DateTaken,ReportingDate,Latitude,Longitude,Notes,IsCurrent,SourceFile) VALUES (@ID,@PortfolioID,@PortfolioName,@WorkstreamID,@WorkstreamName,@ProjectID,@ProjectName,@Title,@DateTaken,@ReportingDate,@Latitude,@Longitude,@Notes,@IsCurrent,@SourceFile)"

		cmd = OpenCommand(strSQL)
		With cmd
			.Parameters.Clear()
			.Parameters.AddWithValue("@ID", n)
			' Val turns non-numeric ID text into 0 rather than failing the line.
			.Parameters.AddWithValue("@PortfolioID", Val(sPortfolioID))
			.Parameters.AddWithValue("@PortfolioName", sPortfolioName)
			.Parameters.AddWithValue("@WorkstreamID", Val(sWorkstreamID))
			.Parameters.AddWithValue("@WorkstreamName", sWorkstreamName)
			.Parameters.AddWithValue("@ProjectID", Val(sProjectID))
			.Parameters.AddWithValue("@ProjectName", sProjectName)
			.Parameters.AddWithValue("@Title", sTitle)
			' An empty field or text that is not a date is stored as NULL, not as an error.
			If Len(sDateTaken) = 0 Then
				.Parameters.AddWithValue("@DateTaken", DBNull.Value)
			Else
				.Parameters.AddWithValue("@DateTaken", If(IsDate(sDateTaken), CObj(CDate(sDateTaken)), DBNull.Value))
			End If
			If Len(sReportingDate) = 0 Then
				.Parameters.AddWithValue("@ReportingDate", DBNull.Value)
			Else
				.Parameters.AddWithValue("@ReportingDate", If(IsDate(sReportingDate), CObj(CDate(sReportingDate)), DBNull.Value))
			End If
			.Parameters.AddWithValue("@Latitude", sLatitude)
			.Parameters.AddWithValue("@Longitude", sLongitude)
			.Parameters.AddWithValue("@Notes", sNotes)
			.Parameters.AddWithValue("@IsCurrent", sIsCurrent)
			.Parameters.AddWithValue("@SourceFile", If(SourceFile, ""))
			' The connection is closed and the command disposed even when an insert throws. The
			' exception still propagates, so rows inserted from earlier lines remain.
			Try
				.ExecuteNonQuery()
			Finally
				Connection.Close()
				cmd.Dispose()
			End Try
		End With
	Next
End Sub

''' <summary>
''' Builds the SQL from FieldsToUpdate, so each listed column needs a property of the same name for
''' clsDL.PropertyGet to read.
''' </summary>
Public Sub Save()
	Dim TableName As String = "Photographs"
	Dim IDField As String = "ID"
	Dim cmd As New SqlServerCE.SqlCeCommand
	Dim SqlText As String, UseFields As String
	Dim Flds As String(), i, x As Integer, FldName As String

	' An ID of -1 requests a new key one above the current maximum, for example 42 when the
	' highest stored ID is 41, and forces an INSERT.
	If ID = -1 Then
		ID = TableMaxValue(TableName, IDField, "") + 1
		IsNew = True
	End If

	If FieldsToUpdate = "*" Then FieldsToUpdate = Table_FieldNames(TableName, False, ",")

	UseFields = clsDL.MvPrefixBy(FieldsToUpdate, "@", ",")

	If IsNew Then
		SqlText = clsDL.BuildInsertCommand(TableName, FieldsToUpdate, ",")
	Else
		' The UPDATE is keyed on the ID column, so the ID property must hold the key of the row
		' loaded by Read.
		SqlText = clsDL.BuildUpdateCommand(TableName, FieldsToUpdate, "ID", ",")
	End If
	cmd = OpenCommand(SqlText)

	' Split on "," without trimming, so a list such as "Title, Notes" yields " Notes", which no
	' property matches.
	Flds = Split(FieldsToUpdate, ",")

	With cmd
		.Parameters.Clear()
		For i = 0 To UBound(Flds)
			FldName = Flds(i).ToString
			' A result above zero means the field is listed in DateFields, and its value is sent
			' as a DateTime or DBNull.
			x = clsDL.MvSearch(DateFields, FldName, ",")
			If x > 0 Then
				If Len(FldName) = 0 Then
					.Parameters.AddWithValue("@" + FldName, DBNull.Value)
				Else
					.Parameters.AddWithValue("@" + FldName, IIf(IsDate(clsDL.PropertyGet(Me, FldName)), CDate(clsDL.PropertyGet(Me, FldName)), DBNull.Value))
				End If
			Else
				' Non-date values are passed through as the property returns them; the database
				' does any type conversion.
				.Parameters.AddWithValue("@" + FldName, clsDL.PropertyGet(Me, FldName))
			End If
		Next
		.ExecuteNonQuery()

		Connection.Close()
	End With

	cmd.Dispose()
End Sub

''' <summary>
''' Writes a fixed list of 14 columns and never touches SourceFile, so an imported row keeps its
''' file tag after an update.
''' </summary>
Public Sub SaveOriginal()
	Dim cmd As New SqlServerCE.SqlCeCommand

	If ID = -1 Then
		ID = TableMaxValue("Photographs", "ID", "") + 1
		IsNew = True
	End If

	Dim strSQL As String

	If IsNew Then
		strSQL = "INSERT INTO Photographs (ID,PortfolioID,PortfolioName,WorkstreamID,WorkstreamName,ProjectID,ProjectName,Title,DateTaken,ReportingDate,Latitude,Longitude,Notes,IsCurrent) VALUES (@ID,@PortfolioID,@PortfolioName,@WorkstreamID,@WorkstreamName,@ProjectID,@ProjectName,@Title,@DateTaken,@ReportingDate,@Latitude,@Longitude,@Notes,@IsCurrent)"
	Else
		' ID is both set and matched, so the key itself never changes.
		strSQL = "UPDATE Photographs SET ID = @ID, PortfolioID = @PortfolioID, PortfolioName = @PortfolioName, WorkstreamID = @WorkstreamID, WorkstreamName = @WorkstreamName, ProjectID = @ProjectID, ProjectName = @ProjectName, Title = @Title, DateTaken = @DateTaken, ReportingDate = @ReportingDate, Latitude = @Latitude, Longitude = @Longitude, Notes = @Notes, IsCurrent = @IsCurrent WHERE ID = @ID"
	End If

	cmd = OpenCommand(strSQL)
	With cmd
		.Parameters.Clear()
		' Val returns a Double, so numeric IDs are sent as Double parameters here.
		.Parameters.AddWithValue("@ID", Val(ID))
		.Parameters.AddWithValue("@PortfolioID", Val(PortfolioID))
		.Parameters.AddWithValue("@PortfolioName", PortfolioName)
		.Parameters.AddWithValue("@WorkstreamID", Val(WorkstreamID))
		.Parameters.AddWithValue("@WorkstreamName", WorkstreamName)
		.Parameters.AddWithValue("@ProjectID", Val(ProjectID))
		.Parameters.AddWithValue("@ProjectName", ProjectName)
		.Parameters.AddWithValue("@Title", Title)
		' Nothing is stored as NULL; a value is sent as a DateTime.
		If Not DateTaken.HasValue Then
			.Parameters.AddWithValue("@DateTaken", DBNull.Value)
		Else
			.Parameters.AddWithValue("@DateTaken", IIf(IsDate(DateTaken), CType(DateTaken, DateTime), DBNull.Value))
		End If
		If Not ReportingDate.HasValue Then
			.Parameters.AddWithValue("@ReportingDate", DBNull.Value)
		Else
			.Parameters.AddWithValue("@ReportingDate", IIf(IsDate(ReportingDate), CType(ReportingDate, DateTime), DBNull.Value))
		End If
		.Parameters.AddWithValue("@Latitude", Latitude)
		.Parameters.AddWithValue("@Longitude", Longitude)
		.Parameters.AddWithValue("@Notes", Notes)
		.Parameters.AddWithValue("@IsCurrent", IsCurrent)
		.ExecuteNonQuery()

		Connection.Close()
	End With

	cmd.Dispose()
End Sub

''' <summary>
''' Changes settings on the shared clsFineUI.Grid object, so the settings last until the next Clear
''' and the final Update renders into grdViews.
''' </summary>
Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, ByVal SearchField As String, ByVal SearchFor As String)
	clsFineUI.Grid.Clear(grdViews, "", "")
	clsFineUI.Grid.TableName = "Photographs"
	clsFineUI.Grid.DataKeyNames = "ID"
	clsFineUI.Grid.PageSize = 21

	clsFineUI.Grid.AllowPaging = True
	clsFineUI.Grid.AllowSorting = True

	clsFineUI.Grid.LoadMask = False
	clsFineUI.Grid.Title = "Photographs"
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
	clsFineUI.Grid.EnableViewState = True
	clsFineUI.Grid.EnableAjax = True
	clsFineUI.Grid.ColumnLines = True
	clsFineUI.Grid.ToolTipField = "Title"

	clsFineUI.Grid.IsDatabasePaging = False

	clsFineUI.Grid.ShowGridHeader = True
	clsFineUI.Grid.EnableHeaderMenu = True

	clsFineUI.Grid.EnableColumnHide = True


	' The arguments give the field, header text, display format and a fixed width of "90"; of
	' these four columns only Title has True in the sixth position.
	clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
	clsFineUI.Grid.AddColumn("Title", "Title", "{0}", "", "", True, "90", FineUI.TextAlign.Left, False)
	' The dates are shown day-first, for example 05/03/2024, whatever the server culture.
	clsFineUI.Grid.AddColumn("DateTaken", "Date Taken", "{0:dd/MM/yyyy}", "", "", False, "90", FineUI.TextAlign.Left, False)
	clsFineUI.Grid.AddColumn("ReportingDate", "Reporting Date", "{0:dd/MM/yyyy}", "", "", False, "90", FineUI.TextAlign.Left, False)
	clsFineUI.Grid.AddEditCloneDelete()
	clsFineUI.Grid.AddLikeComment()

	' The filter is only added when the search field matches a real column name, compared
	' case-insensitively. The matched name is used, not the caller's text.
	If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
		Dim ColumnName As String = ""
		For Each TableField As String In Split(Table_FieldNames("Photographs", False, ","), ",")
			If String.Equals(TableField.Trim, SearchField.Trim, StringComparison.OrdinalIgnoreCase) Then
				ColumnName = TableField.Trim
				Exit For
			End If
		Next
		If Len(ColumnName) > 0 Then
			' Single quotes in the search text are doubled. For example, "title" and "O'Neil" give
			' the filter Title like '%O''Neil%'.
			clsFineUI.Grid.Filter = ColumnName + " like '%" + SearchFor.Replace("'", "''") & "%'"
		End If
	End If

	' The sort order is applied when the select command is built on the next line, so it must be
	' set before BuildSelectCommand.
	clsFineUI.Grid.OrderBy = "WorkstreamID,WorkstreamName,Title"
	clsFineUI.Grid.BuildSelectCommand()

	' Set after the select command is built and before Update loads the grid.
	clsFineUI.Grid.UseSQLCompact = True
	clsFineUI.Grid.Update(Nothing)
End Sub

#End Region
End Class
