' Maps rows of the SQL Server Compact Likes table to instances of this class, and offers shared
' helpers to insert, update, delete, look up, list and import them and to show them in a FineUI
' grid. For a single record, call Read to load it by ID, change its properties, then call Save.
' Save inserts when IsNew is set or ID is -1, and updates otherwise. Likes and ImportFile create
' many rows at once, and each new row gets the current maximum ID plus one. ShowGrid configures
' the shared grid builder, then builds and runs its select.
Imports FineUI
Imports Kimmo.clsDL
Imports Kimmo.clsExtensions
Imports Kimmo.SQLCompact
Imports System.Data
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Xml.Serialization


''' <summary>Class to hold report likes</summary>
Public Class clsLikes
	''' <summary>ID</summary>
	Public Property ID As Long = 0
	''' <summary>Parent File</summary>
	Public Property ParentFile As String = ""
	''' <summary>Parent Record id</summary>
	Public Property ParentID As Long = 0
	''' <summary>Parent Record Desc</summary>
	Public Property ParentName As String = ""
	''' <summary>Date of Like</summary>
	Public Property LikeDate As Date?
	''' <summary>id of Liker</summary>
	Public Property LikeByID As Long = 0
	''' <summary>Name of Liker</summary>
	Public Property LikeByName As String = 0
	''' <summary>Age</summary>
	Public Property Age As Long = 0
	''' <summary>Is this a new record</summary>
	Public Property IsNew As Boolean = False

	''' <summary>
	''' A new instance is flagged IsNew so that Save inserts it; Read clears the flag once a stored
	''' row is loaded.
	''' </summary>
	Public Sub New()
		IsNew = True
	End Sub 'New

	''' <summary>delete many records given a list of ids</summary>
	Public Shared Sub Delete(ByRef Records As List(Of String))
		' Each entry is deleted with its own statement. Val keeps only an entry's leading number,
		' so "12abc" deletes ID 12 and a non-numeric entry matches ID 0.
		For i As Integer = 0 To Records.Count - 1
			Dim StrID As String = Records(i).ToString
			RunQuery("delete from Likes where ID = " & Val(StrID), True)
		Next
	End Sub 'Delete

	''' <summary>update list of like records</summary>
	''' <param name="mList">list of ids; non numerics or spaces are ok</param>
	Public Shared Sub Likes(mList As String, Delim As String, sParentFile As String, Optional sParentName As String = "", Optional iUserID As Integer = 0, Optional sUserName As String = "")
		Dim iAge As Integer = 0
		Dim sUserAge As Integer = 0
		Dim sOldName As String = ""
		Dim sID As String = ""
		Dim i As Integer = 0
		Dim j As Integer = 0
		Dim sItem As String = ""
		Dim iNum As Integer = 0
		Dim iDelCount As Integer = 0
		Dim iPointer As Integer = 0
		Dim iTerms As Integer = 0
		Dim sArray(-1) As String
		' StrParse splits mList on Delim and returns the number of items. The loop reads elements
		' 1 through that count, so element 0 of the array is never read.
		iTerms = StrParse(sArray, mList, Delim, -1)
		' Each item becomes a separate row for the same parent file, parent name and user, stamped
		' with the current time. A repeated item inserts another row.
		For iNum = 1 To iTerms
			Dim cRec As New clsLikes
			sItem = sArray(iNum)
			cRec.IsNew = True
			' ID -1 makes Save give the record the next number and insert it.
			cRec.ID = -1
			cRec.ParentFile = sParentFile
			' The item becomes the parent record id through Val, so " 15" gives 15 and an item
			' such as "x7" gives 0.
			cRec.ParentID = Val(sItem)
			cRec.ParentName = sParentName
			cRec.LikeDate = Now
			cRec.LikeByID = iUserID
			cRec.LikeByName = sUserName
			cRec.Age = 0
			cRec.Save()
		Next
	End Sub 'Likes

	''' <summary>Delete ID</summary>
	Public Shared Sub DeleteByID(StrID As String)
		' Val reduces StrID to its leading number, so " 42 " deletes ID 42.
		RunQuery("delete from Likes where ID = " & Val(StrID), True)
	End Sub 'DeleteByID

	''' <summary>Delete ParentFile</summary>
	Public Shared Sub DeleteForFile(StrID As String)
		' Deletes by SourceFile, the column that ImportFile fills. Single quotes are doubled so
		' that a value such as a'b stays inside the SQL string literal.
		RunQuery("delete from [Likes] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
	End Sub 'DeleteForFile

	''' <summary>count records</summary>
	Public Shared Function Count() As Integer
		' The count comes back as one row with a Records column, and Val converts its text. An
		' empty table counts 0.
		Dim s As New DataSet
		Dim StrSql As String = "select count(ID) as Records from [Likes]"
		s = OpenDataSet(StrSql)
		Count = Val(s.Tables(0).Rows(0)("Records").ToString)
		s.Dispose()
	End Function 'Count

	''' <summary>check if ID exists</summary>
	Public Shared Function Exists(ByVal sID As String) As Boolean
		Try
			' Any exception from the lookup is reported as False, so a failed query and a missing
			' ID look the same to the caller.
			Exists = RecordExists("Likes", "ID", sID, "Long")
		Catch ex As Exception
			Exists = False
		End Try
	End Function 'Exists

	''' <summary>read table by id</summary>
	Public Sub Read(ByVal sID As String)
		Dim s As New DataSet
		' The ID must exist, which can be checked with Exists, because Rows(0) of an empty result
		' raises an exception instead of leaving the defaults.
		s = RecordSeek("Likes", "ID", sID, "*", "Long")
		Dim row As DataRow
		row = s.Tables(0).Rows(0)
		Me.ID = Val(row("ID").ToString)
		Me.ParentFile = row("ParentFile").ToString
		Me.ParentID = Val(row("ParentID").ToString)
		Me.ParentName = row("ParentName").ToString
		' A null or empty LikeDate leaves the property Nothing, and a stored value that is not a
		' date also ends as Nothing.
		If row("LikeDate").ToString = "" Then
			Me.LikeDate = Nothing
		Else
			Me.LikeDate = IIf(IsDate(row("LikeDate")), CDate(row("LikeDate")), Nothing)
		End If
		Me.LikeByID = Val(row("LikeByID").ToString)
		Me.LikeByName = row("LikeByName").ToString
		Me.Age = Val(row("Age").ToString)
		' Clearing IsNew makes a later Save update this row instead of inserting a copy.
		Me.IsNew = False
		s.Dispose()
	End Sub 'Read

	''' <summary>Multivalue values of ID given criteria value(s)</summary>
	Public Shared Function IDByID(ByVal ID As Long) As String
		' Each lookup passes the search column, the value as text, the column to return, a
		' semicolon delimiter and the value type. The caller gets back a delimited string, not a
		' number.
		IDByID = RecordReadToMv("Likes", "ID", ID.ToString, "ID", ";", "Long")
	End Function 'IDByID

	''' <summary>Multivalue values of ID given criteria value(s)</summary>
	Public Shared Function IDByParentFile(ByVal ParentFile As String) As String
		IDByParentFile = RecordReadToMv("Likes", "ParentFile", ParentFile.ToString, "ID", ";", "String")
	End Function 'IDByParentFile

	''' <summary>Multivalue values of ID given criteria value(s)</summary>
	Public Shared Function IDByParentID(ByVal ParentID As Long) As String
		IDByParentID = RecordReadToMv("Likes", "ParentID", ParentID.ToString, "ID", ";", "Long")
	End Function 'IDByParentID

	''' <summary>Multivalue values of ID given criteria value(s)</summary>
	Public Shared Function IDByParentName(ByVal ParentName As String) As String
		IDByParentName = RecordReadToMv("Likes", "ParentName", ParentName.ToString, "ID", ";", "String")
	End Function 'IDByParentName

	''' <summary>Multivalue values of ID given criteria value(s)</summary>
	Public Shared Function IDByLikeDate(ByVal LikeDate As Date) As String
		IDByLikeDate = RecordReadToMv("Likes", "LikeDate", LikeDate.ToString, "ID", ";", "Date")
	End Function 'IDByLikeDate

	''' <summary>Multivalue values of ID given criteria value(s)</summary>
	Public Shared Function IDByLikeByID(ByVal LikeByID As Long) As String
		IDByLikeByID = RecordReadToMv("Likes", "LikeByID", LikeByID.ToString, "ID", ";", "Long")
	End Function 'IDByLikeByID

	''' <summary>Multivalue values of ID given criteria value(s)</summary>
	Public Shared Function IDByLikeByName(ByVal LikeByName As String) As String
		IDByLikeByName = RecordReadToMv("Likes", "LikeByName", LikeByName.ToString, "ID", ";", "String")
	End Function 'IDByLikeByName

	''' <summary>Multivalue values of ID given criteria value(s)</summary>
	Public Shared Function IDByAge(ByVal Age As Long) As String
		IDByAge = RecordReadToMv("Likes", "Age", Age.ToString, "ID", ";", "Long")
	End Function 'IDByAge

	''' <summary>Return ID given criteria</summary>
	Public Shared Function IDByID(ByVal ID As String) As String
		' This String overload passes the value through as given, while the Long overload formats
		' it with ToString first.
		IDByID = RecordReadToMv("Likes", "ID", ID, "ID", ";", "Long")
	End Function 'IDByID(as string)

	''' <summary>Return ParentFile given criteria</summary>
	Public Shared Function ParentFileByID(ByVal ID As String) As String
		' These by-ID readers each return one named column for the given ID in the same
		' semicolon-delimited form.
		ParentFileByID = RecordReadToMv("Likes", "ID", ID, "ParentFile", ";", "Long")
	End Function 'ParentFileByID

	''' <summary>Return ParentID given criteria</summary>
	Public Shared Function ParentIDByID(ByVal ID As String) As String
		ParentIDByID = RecordReadToMv("Likes", "ID", ID, "ParentID", ";", "Long")
	End Function 'ParentIDByID

	''' <summary>Return ParentName given criteria</summary>
	Public Shared Function ParentNameByID(ByVal ID As String) As String
		ParentNameByID = RecordReadToMv("Likes", "ID", ID, "ParentName", ";", "Long")
	End Function 'ParentNameByID

	''' <summary>Return LikeDate given criteria</summary>
	Public Shared Function LikeDateByID(ByVal ID As String) As String
		LikeDateByID = RecordReadToMv("Likes", "ID", ID, "LikeDate", ";", "Long")
	End Function 'LikeDateByID

	''' <summary>Return LikeByID given criteria</summary>
	Public Shared Function LikeByIDByID(ByVal ID As String) As String
		LikeByIDByID = RecordReadToMv("Likes", "ID", ID, "LikeByID", ";", "Long")
	End Function 'LikeByIDByID

	''' <summary>Return LikeByName given criteria</summary>
	Public Shared Function LikeByNameByID(ByVal ID As String) As String
		LikeByNameByID = RecordReadToMv("Likes", "ID", ID, "LikeByName", ";", "Long")
	End Function 'LikeByNameByID

	''' <summary>Return Age given criteria</summary>
	Public Shared Function AgeByID(ByVal ID As String) As String
		AgeByID = RecordReadToMv("Likes", "ID", ID, "Age", ";", "Long")
	End Function 'AgeByID

	''' <summary>selection list for ID</summary>
	Public Shared Function IDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
		' Each list helper asks for the distinct values of one column with the plain "{0}" format,
		' and passes the none entry, date flag and delimiter through unchanged.
		IDList = TableDistinctList("Likes", "ID", "{0}", bAddNone, bIsDate, FldDelim)
	End Function 'IDList

	''' <summary>selection list for ParentFile</summary>
	Public Shared Function ParentFileList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
		ParentFileList = TableDistinctList("Likes", "ParentFile", "{0}", bAddNone, bIsDate, FldDelim)
	End Function 'ParentFileList

	''' <summary>selection list for ParentID</summary>
	Public Shared Function ParentIDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
		ParentIDList = TableDistinctList("Likes", "ParentID", "{0}", bAddNone, bIsDate, FldDelim)
	End Function 'ParentIDList

	''' <summary>selection list for ParentName</summary>
	Public Shared Function ParentNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
		ParentNameList = TableDistinctList("Likes", "ParentName", "{0}", bAddNone, bIsDate, FldDelim)
	End Function 'ParentNameList

	''' <summary>selection list for LikeDate</summary>
	Public Shared Function LikeDateList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
		LikeDateList = TableDistinctList("Likes", "LikeDate", "{0}", bAddNone, bIsDate, FldDelim)
	End Function 'LikeDateList

	''' <summary>selection list for LikeByID</summary>
	Public Shared Function LikeByIDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
		LikeByIDList = TableDistinctList("Likes", "LikeByID", "{0}", bAddNone, bIsDate, FldDelim)
	End Function 'LikeByIDList

	''' <summary>selection list for LikeByName</summary>
	Public Shared Function LikeByNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
		LikeByNameList = TableDistinctList("Likes", "LikeByName", "{0}", bAddNone, bIsDate, FldDelim)
	End Function 'LikeByNameList

	''' <summary>selection list for Age</summary>
	Public Shared Function AgeList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
		AgeList = TableDistinctList("Likes", "Age", "{0}", bAddNone, bIsDate, FldDelim)
	End Function 'AgeList

	''' <summary>
	''' Replaces every row tagged with SourceFile by the comma-separated lines of FileData, one row
	''' per non-blank line. Fields come in the order ID, ParentFile, ParentID, ParentName, LikeDate,
	''' LikeByID, LikeByName, Age.
	''' </summary>
	Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)
		Dim vComm As New SqlServerCe.SqlCeCommand
		Dim StrSql As String
		Dim sNewId As Integer
		Dim i As Integer
		Dim sLine As String
		Dim iLow As Integer
		Dim iHigh As Integer
		Dim sArray() As String
		' Deleting the file's earlier rows first makes a repeated import of the same file replace
		' its rows instead of adding to them.
		RunQuery("delete from [Likes] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True) ''avoid duplicates
		' Lines are split on vbNewLine (CR LF), so text with bare LF endings arrives as one line.
		Dim FileLines() As String = Split(FileData, vbNewLine)
		iLow = LBound(FileLines)
		iHigh = UBound(FileLines)
		For i = iLow To iHigh
			sLine = FileLines(i).Trim
			If Len(sLine) = 0 Then Continue For ''Next i
			sArray = Split(sLine, ",")
			' ReDim Preserve sizes the fields to exactly eight, so extra fields on a line are
			' dropped. A short line such as "5,Report" leaves the missing fields Nothing, and
			' appending "" turns them into empty strings before Trim.
			ReDim Preserve sArray(7)
			Dim ID As String = sArray(0).Trim
			Dim ParentFile As String = (sArray(1) & "").Trim
			Dim ParentID As String = (sArray(2) & "").Trim
			Dim ParentName As String = (sArray(3) & "").Trim
			Dim LikeDate As String = (sArray(4) & "").Trim
			Dim LikeByID As String = (sArray(5) & "").Trim
			Dim LikeByName As String = (sArray(6) & "").Trim
			Dim Age As String = (sArray(7) & "").Trim
			' The stored ID is the table's current maximum plus one, read again for every line.
			' With a maximum of 40, three lines get 41, 42 and 43.
			sNewId = Val(TableMaxValue("Likes", "ID", "") + 1)  ''need to insert new sequence no
			StrSql = "INSERT INTO Likes (ID,ParentFile,ParentID,ParentName,LikeDate,LikeByID,LikeByName,Age,SourceFile) VALUES (@ID,@ParentFile,@ParentID,@ParentName,@LikeDate,@LikeByID,@LikeByName,@Age,@SourceFile)"
			vComm = OpenCommand(StrSql)
			Try
			With vComm
				.Parameters.Clear()
				.Parameters.AddWithValue("@ID", sNewId)
				.Parameters.AddWithValue("@ParentFile", ParentFile)
				' Numeric fields go through Val, so a blank or non-numeric field is stored as 0.
				.Parameters.AddWithValue("@ParentID", Val(ParentID))
				.Parameters.AddWithValue("@ParentName", ParentName)
				' A blank LikeDate, or one that is not a date, is stored as NULL. CObj lets the
				' date and DBNull.Value share the Object type inside If.
				If Len(LikeDate) = 0 Then
					.Parameters.AddWithValue("@LikeDate", DBNull.Value)
				Else
					.Parameters.AddWithValue("@LikeDate", If(IsDate(LikeDate), CObj(CDate(LikeDate)), DBNull.Value))
				End If
				.Parameters.AddWithValue("@LikeByID", Val(LikeByID))
				.Parameters.AddWithValue("@LikeByName", LikeByName)
				.Parameters.AddWithValue("@Age", Val(Age))
				' SourceFile tags the row so that DeleteForFile and the next import of the same
				' file can find it.
				.Parameters.AddWithValue("@SourceFile", SourceFile)
				.ExecuteNonQuery()
			End With
			Finally
				' The connection is closed and the command disposed for each line even when the
				' insert throws. There is no Catch, so the exception still ends the import after
				' this cleanup.
				Connection.Close()
				vComm.Dispose()
			End Try
		Next
	End Sub 'ImportFile

	''' <summary>save current values to database</summary>
	Public Sub Save()
		Dim cmd As New SqlServerCe.SqlCeCommand
		Dim StrSql As String
		' ID -1 marks a record that still needs a number. It takes the current maximum plus one
		' and is forced to insert, so with a maximum of 17 the record becomes 18.
		If Me.ID = -1 Then
			Me.ID = TableMaxValue("Likes", "ID", "") + 1
			Me.IsNew = True
		End If
		' Otherwise IsNew chooses between insert and update. The update matches on the ID the
		' record already holds, so saving a record loaded by Read rewrites that same row.
		If Me.IsNew Then
			StrSql = "INSERT INTO Likes (ID,ParentFile,ParentID,ParentName,LikeDate,LikeByID,LikeByName,Age) VALUES (@ID,@ParentFile,@ParentID,@ParentName,@LikeDate,@LikeByID,@LikeByName,@Age)"
		Else
			StrSql = "UPDATE Likes SET ID = @ID, ParentFile = @ParentFile, ParentID = @ParentID, ParentName = @ParentName, LikeDate = @LikeDate, LikeByID = @LikeByID, LikeByName = @LikeByName, Age = @Age WHERE ID = @ID"
		End If
		cmd = OpenCommand(StrSql)
		With cmd
			.Parameters.Clear()
			.Parameters.AddWithValue("@ID", Val(Me.ID))
			.Parameters.AddWithValue("@ParentFile", Me.ParentFile)
			.Parameters.AddWithValue("@ParentID", Val(Me.ParentID))
			.Parameters.AddWithValue("@ParentName", Me.ParentName)
			' IsDate of an unset LikeDate is False, so a record with no date is stored with NULL.
			.Parameters.AddWithValue("@LikeDate", IIf(IsDate(Me.LikeDate), Me.LikeDate, DBNull.Value))
			.Parameters.AddWithValue("@LikeByID", Val(Me.LikeByID))
			.Parameters.AddWithValue("@LikeByName", Me.LikeByName)
			.Parameters.AddWithValue("@Age", Val(Me.Age))
			.ExecuteNonQuery()
			Connection.Close()
		End With
		cmd.Dispose()
	End Sub 'Save

	''' <summary>
	''' Rebuilds the shared grid definition for the Likes table on every call. It shows 21 rows per
	''' page with paging not done by the database, and selection by checkbox with multiple rows
	''' allowed.
	''' </summary>
	Public Shared Sub ShowGrid(ByRef grdViews As Grid, SearchField As String, SearchFor As String)
		Kimmo.clsFineUI.Grid.Clear(grdViews, "", "")
		Kimmo.clsFineUI.Grid.TableName = "Likes"
		Kimmo.clsFineUI.Grid.DataKeyNames = "ID"
		Kimmo.clsFineUI.Grid.PageSize = 21
		Kimmo.clsFineUI.Grid.AllowPaging = True
		Kimmo.clsFineUI.Grid.AllowSorting = True
		Kimmo.clsFineUI.Grid.LoadMask = False
		Kimmo.clsFineUI.Grid.Title = "Likes"
		Kimmo.clsFineUI.Grid.ShowBorder = False
		Kimmo.clsFineUI.Grid.ShowHeader = False
		Kimmo.clsFineUI.Grid.EnableRowNumber = False
		Kimmo.clsFineUI.Grid.AutoHeight = True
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
		Kimmo.clsFineUI.Grid.ToolTipField = "ParentName"
		Kimmo.clsFineUI.Grid.IsDatabasePaging = False
		Kimmo.clsFineUI.Grid.ShowGridHeader = True
		Kimmo.clsFineUI.Grid.EnableHeaderMenu = True
		Kimmo.clsFineUI.Grid.EnableColumnHide = True
		' There is one column per stored field, with numeric fields aligned right.
		Kimmo.clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
		Kimmo.clsFineUI.Grid.AddColumn("ParentFile", "ParentFile", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
		Kimmo.clsFineUI.Grid.AddColumn("ParentID", "ParentID", "{0}", "", "", False, "90", FineUI.TextAlign.Right, False)
		Kimmo.clsFineUI.Grid.AddColumn("ParentName", "ParentName", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
		' LikeDate is shown as day/month/year, while the other columns use plain "{0}".
		Kimmo.clsFineUI.Grid.AddColumn("LikeDate", "LikeDate", "{0:dd/MM/yyyy}", "", "", False, "90", FineUI.TextAlign.Left, False)
		Kimmo.clsFineUI.Grid.AddColumn("LikeByID", "LikeByID", "{0}", "", "", False, "90", FineUI.TextAlign.Right, False)
		Kimmo.clsFineUI.Grid.AddColumn("LikeByName", "LikeByName", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
		Kimmo.clsFineUI.Grid.AddColumn("Age", "Age", "{0}", "", "", False, "90", FineUI.TextAlign.Right, False)
		Kimmo.clsFineUI.Grid.AddEditCloneDelete()
		' SearchField is mapped to one of the eight known column names first, so caller text never
		' forms the column part of the filter.
		Dim sColumn As String = GridColumnName(SearchField)
		' A filter is added only when both the column and the search text are non-empty.
		' SearchField "parentname" with SearchFor "it's" gives ParentName like '%it''s%'.
		If Len(sColumn) > 0 And Len(SearchFor) > 0 Then
			Kimmo.clsFineUI.Grid.Filter = sColumn & " like '%" & Replace(SearchFor, "'", "''") & "%'"
		End If
		' The filter is set before the select command is built and the grid updated, which are the
		' last two steps.
		Kimmo.clsFineUI.Grid.BuildSelectCommand()
		Kimmo.clsFineUI.Grid.Update(Nothing)
	End Sub ''ShowGrid

	''' <summary>column name of the Likes grid matching the given field, or empty</summary>
	Private Shared Function GridColumnName(ByVal SearchField As String) As String
		If SearchField Is Nothing Then Return ""
		' Matching ignores case and surrounding spaces and returns the column's own spelling, so "
		' likedate " gives "LikeDate". An unknown or Nothing field gives an empty string.
		For Each sCol As String In New String() {"ID", "ParentFile", "ParentID", "ParentName", "LikeDate", "LikeByID", "LikeByName", "Age"}
			If String.Equals(sCol, SearchField.Trim, StringComparison.OrdinalIgnoreCase) Then Return sCol
		Next
		Return ""
	End Function 'GridColumnName

End Class ' clsLikes
