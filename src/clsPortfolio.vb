' Maps rows of the Portfolio table in a SQL Server Compact database to an object with one property
' per column, and wraps the table's reads, writes, deletes, text imports and grid view. Instance
' data goes in through Read, which fills the properties from the first matching row and clears
' IsNew, and goes back out through Save, which picks INSERT or UPDATE from IsNew and ID. The
' shared members call the SQLCompact helper directly, mostly one column per function, and hold no
' state of their own. ImportFile replaces the rows tagged with a source file, and ShowGrid sets up
' the shared clsFineUI.Grid builder to fill a FineUI grid.
Imports Kimmo
Imports System.Data.SqlServerCe
Imports FineUI

''' <summary>
''' One instance holds one Portfolio row; the shared members act on the whole table and need no
''' instance.
''' </summary>
Public Class clsPortfolio
''' <summary>
''' Row key. It stays 0 on a new instance, so Save inserts with ID 0 unless the caller sets another
''' value or -1 first.
''' </summary>
Private _ID As Long = 0
''' <summary>
''' Nullable so that an empty or unparseable database date can be held as Nothing and written back
''' as DBNull by Save.
''' </summary>
Private _ReportingDate As Date? = Nothing
Private _Description As String = ""
Private _PlannedStart As Date? = Nothing
Private _PlannedEnd As Date? = Nothing
Private _Budget As Double = 0
Private _Expenditure As Double = 0
Private _PercentageExpenditure As Double = 0
Private _ExpectedProgress As Double = 0
Private _ActualProgress As Double = 0
Private _PlannedProgress As Double = 0
Private _BudgetImage As String = ""
Private _ProgressImage As String = ""
''' <summary>
''' Chooses between INSERT and UPDATE in Save. The constructor sets it to True, and Read sets it to
''' False.
''' </summary>
Private _IsNew As Boolean = False
''' <summary>
''' ImportFile never fills the GIS columns; only Save writes them.
''' </summary>
Private _GISProjectID As Integer = 0
Private _GISProjectName As String = ""
Public Property ID() As Long
Get
     ID = Me._ID
End Get
Set(ByVal value As Long)
     Me._ID = value
End Set
End Property
Public Property ReportingDate() As Date?
Get
     ReportingDate = Me._ReportingDate
End Get
Set(ByVal value As Date?)
     Me._ReportingDate = value
End Set
End Property
Public Property Description() As String
Get
     Description = Me._Description
End Get
Set(ByVal value As String)
     Me._Description = value
End Set
End Property
Public Property PlannedStart() As Date?
Get
     PlannedStart = Me._PlannedStart
End Get
Set(ByVal value As Date?)
     Me._PlannedStart = value
End Set
End Property
Public Property PlannedEnd() As Date?
Get
     PlannedEnd = Me._PlannedEnd
End Get
Set(ByVal value As Date?)
     Me._PlannedEnd = value
End Set
End Property
Public Property Budget() As Double
Get
     Budget = Me._Budget
End Get
Set(ByVal value As Double)
     Me._Budget = value
End Set
End Property
Public Property Expenditure() As Double
Get
     Expenditure = Me._Expenditure
End Get
Set(ByVal value As Double)
     Me._Expenditure = value
End Set
End Property
Public Property PercentageExpenditure() As Double
Get
     PercentageExpenditure = Me._PercentageExpenditure
End Get
Set(ByVal value As Double)
     Me._PercentageExpenditure = value
End Set
End Property
Public Property ExpectedProgress() As Double
Get
     ExpectedProgress = Me._ExpectedProgress
End Get
Set(ByVal value As Double)
     Me._ExpectedProgress = value
End Set
End Property
Public Property ActualProgress() As Double
Get
     ActualProgress = Me._ActualProgress
End Get
Set(ByVal value As Double)
     Me._ActualProgress = value
End Set
End Property
Public Property PlannedProgress() As Double
Get
     PlannedProgress = Me._PlannedProgress
End Get
Set(ByVal value As Double)
     Me._PlannedProgress = value
End Set
End Property
Public Property BudgetImage() As String
Get
     BudgetImage = Me._BudgetImage
End Get
Set(ByVal value As String)
     Me._BudgetImage = value
End Set
End Property
Public Property ProgressImage() As String
Get
     ProgressImage = Me._ProgressImage
End Get
Set(ByVal value As String)
     Me._ProgressImage = value
End Set
End Property
Public Property IsNew() As Boolean
Get
     IsNew = Me._IsNew
End Get
Set(ByVal value As Boolean)
     Me._IsNew = value
End Set
End Property
Public Property GISProjectID() As Integer
Get
     GISProjectID = Me._GISProjectID
End Get
Set(ByVal value As Integer)
     Me._GISProjectID = value
End Set
End Property
Public Property GISProjectName() As String
Get
     GISProjectName = Me._GISProjectName
End Get
Set(ByVal value As String)
     Me._GISProjectName = value
End Set
End Property
''' <summary>
''' Marks the object as not yet stored, so the first Save inserts instead of updating.
''' </summary>
Public Sub New()
      Me.IsNew = True
End Sub
''' <summary>
''' Each entry is turned into a number with Val before it is put into the SQL. Text such as "12abc"
''' deletes ID 12, and an empty or non-numeric entry becomes 0. The list is only read, even though
''' it is passed ByRef.
''' </summary>
Public Shared Sub Delete(ByRef Records As List(Of String))
Dim i As Integer
' Runs one delete statement per entry. An empty list runs nothing.
For i = 0 To Records.Count - 1
     Dim StrID As String
     StrID = Records.Item(i).ToString()
     Dim Rslt As Integer
     Rslt = SQLCompact.RunQuery("delete from Portfolio where ID = " & Val(StrID), True)
Next
End Sub
''' <summary>
''' Deletes one row in the same way as Delete. Val turns the string into a number, so "7" and "7.0"
''' both target ID 7.
''' </summary>
Public Shared Sub DeleteByID(ByVal StrID As String)
     Dim Rslt As Integer
     Rslt = SQLCompact.RunQuery("delete from Portfolio where ID = " & Val(StrID), True)
End Sub
''' <summary>
''' Removes every row imported from the named source file. Single quotes are doubled so a name such
''' as "Phase 2's.csv" stays inside the SQL string literal.
''' </summary>
Public Shared Sub DeleteForFile(ByVal StrID As String)
     Dim Rslt As Integer
     Rslt = SQLCompact.RunQuery("delete from [Portfolio] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
End Sub
''' <summary>
''' Counts non-null IDs with an aggregate query, which always returns exactly one row, so reading
''' Rows(0) is valid even when the table is empty (the result is then 0).
''' </summary>
Public Shared Function Count() As Integer
     Dim ds As New DataSet
     Count = 0
     ds = SQLCompact.OpenDataSet("select count(ID) as Records from [Portfolio]")
     Count = CInt(ds.Tables(0).Rows(0).Item("Records"))
     ds.Dispose()
End Function
''' <summary>
''' Any exception from the lookup is swallowed and reported as False, so a database error looks the
''' same as a missing row.
''' </summary>
Public Shared Function Exists(ByVal sID As String) As Boolean
     Try
          Exists = SQLCompact.RecordExists("Portfolio", "ID", sID, "Long")
     Catch ex As Exception
          Exists = False
     End Try
End Function
''' <summary>
''' Loads one row into this instance. It expects at least one row in the first table of the returned
''' DataSet, and reads only the first row if there are several.
''' </summary>
Public Sub Read(ByVal sID As String)
     Dim ds As New DataSet
     ds = SQLCompact.RecordSeek("Portfolio", "ID", sID, "*", "Long")
     ' Each column is read through ToString, so DBNull becomes "" and the checks below can treat
     ' null and empty text the same way.
     With ds.Tables(0).Rows(0)
          Me.ID = Val(.Item("ID").ToString())
          ' A null or empty date stays Nothing. Otherwise the value is kept only if IsDate accepts
          ' it.
          If .Item("ReportingDate").ToString() = "" Then
               Me.ReportingDate = Nothing
          Else
               Me.ReportingDate = IIf(IsDate(.Item("ReportingDate")), CDate(.Item("ReportingDate")), Nothing)
          End If
          Me.Description = .Item("Description").ToString()
          If .Item("PlannedStart").ToString() = "" Then
               Me.PlannedStart = Nothing
          Else
               Me.PlannedStart = IIf(IsDate(.Item("PlannedStart")), CDate(.Item("PlannedStart")), Nothing)
          End If
          If .Item("PlannedEnd").ToString() = "" Then
               Me.PlannedEnd = Nothing
          Else
               Me.PlannedEnd = IIf(IsDate(.Item("PlannedEnd")), CDate(.Item("PlannedEnd")), Nothing)
          End If
          ' Val turns numeric text into a Double and gives 0 for "" or for text that is not a
          ' number. A null Budget is therefore read as 0, not as missing.
          Me.Budget = Val(.Item("Budget").ToString())
          Me.Expenditure = Val(.Item("Expenditure").ToString())
          Me.PercentageExpenditure = Val(.Item("PercentageExpenditure").ToString())
          Me.ExpectedProgress = Val(.Item("ExpectedProgress").ToString())
          Me.ActualProgress = Val(.Item("ActualProgress").ToString())
          Me.PlannedProgress = Val(.Item("PlannedProgress").ToString())
          Me.BudgetImage = .Item("BudgetImage").ToString()
          Me.ProgressImage = .Item("ProgressImage").ToString()
          ' Val returns a Double, which is narrowed to Integer here by implicit conversion.
          Me.GISProjectID = Val(.Item("GISProjectID").ToString())
          Me.GISProjectName = .Item("GISProjectName").ToString()
          ' After a read, Save runs an UPDATE against this ID instead of an INSERT.
          Me.IsNew = False
     End With
     ds.Dispose()
End Sub
''' <summary>
''' Looks up the ID column through the Long key. An overload that takes a String key follows further
''' down.
''' </summary>
Public Shared Function IDByID(ByVal ID As Long) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "ID", ID.ToString(), "ID", ";", "Long")
End Function
''' <summary>
''' The date is turned into text with the current culture's ToString format before it is passed to
''' the lookup.
''' </summary>
Public Shared Function IDByReportingDate(ByVal ReportingDate As Date) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "ReportingDate", ReportingDate.ToString(), "ID", ";", "Date")
End Function
''' <summary>
''' Each of these lookups passes the column name, the value as text, the column to return, ";" as
''' the separator and a type name to RecordReadToMv, which is expected to combine all matching
''' values with that separator.
''' </summary>
Public Shared Function IDByDescription(ByVal Description As String) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "Description", Description.ToString(), "ID", ";", "String")
End Function
''' <summary>
''' Returns the GIS project column, not the ID, for rows whose Description matches.
''' </summary>
Public Shared Function GISProjectIDByDescription(ByVal Description As String) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "Description", Description.ToString(), "GISProjectID", ";", "String")
End Function
Public Shared Function IDByPlannedStart(ByVal PlannedStart As Date) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "PlannedStart", PlannedStart.ToString(), "ID", ";", "Date")
End Function
Public Shared Function IDByPlannedEnd(ByVal PlannedEnd As Date) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "PlannedEnd", PlannedEnd.ToString(), "ID", ";", "Date")
End Function
Public Shared Function IDByBudget(ByVal Budget As Double) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "Budget", Budget.ToString(), "ID", ";", "Double")
End Function
Public Shared Function IDByExpenditure(ByVal Expenditure As Double) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "Expenditure", Expenditure.ToString(), "ID", ";", "Double")
End Function
Public Shared Function IDByPercentageExpenditure(ByVal PercentageExpenditure As Double) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "PercentageExpenditure", PercentageExpenditure.ToString(), "ID", ";", "Double")
End Function
Public Shared Function IDByExpectedProgress(ByVal ExpectedProgress As Double) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "ExpectedProgress", ExpectedProgress.ToString(), "ID", ";", "Double")
End Function
Public Shared Function IDByActualProgress(ByVal ActualProgress As Double) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "ActualProgress", ActualProgress.ToString(), "ID", ";", "Double")
End Function
Public Shared Function IDByPlannedProgress(ByVal PlannedProgress As Double) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "PlannedProgress", PlannedProgress.ToString(), "ID", ";", "Double")
End Function
Public Shared Function IDByBudgetImage(ByVal BudgetImage As String) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "BudgetImage", BudgetImage.ToString(), "ID", ";", "String")
End Function
Public Shared Function IDByProgressImage(ByVal ProgressImage As String) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "ProgressImage", ProgressImage.ToString(), "ID", ";", "String")
End Function
''' <summary>
''' String overload of IDByID. The key is passed through unchanged, while the Long overload above
''' converts it first.
''' </summary>
Public Shared Function IDByID(ByVal ID As String) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "ID", ID, "ID", ";", "Long")
End Function
''' <summary>
''' The opposite lookups: each takes an ID as text and returns one column of the matching row or
''' rows, always with the key type "Long".
''' </summary>
Public Shared Function ReportingDateByID(ByVal ID As String) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "ID", ID, "ReportingDate", ";", "Long")
End Function
Public Shared Function DescriptionByID(ByVal ID As String) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "ID", ID, "Description", ";", "Long")
End Function
Public Shared Function PlannedStartByID(ByVal ID As String) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "ID", ID, "PlannedStart", ";", "Long")
End Function
Public Shared Function PlannedEndByID(ByVal ID As String) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "ID", ID, "PlannedEnd", ";", "Long")
End Function
Public Shared Function BudgetByID(ByVal ID As String) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "ID", ID, "Budget", ";", "Long")
End Function
Public Shared Function ExpenditureByID(ByVal ID As String) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "ID", ID, "Expenditure", ";", "Long")
End Function
Public Shared Function PercentageExpenditureByID(ByVal ID As String) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "ID", ID, "PercentageExpenditure", ";", "Long")
End Function
Public Shared Function ExpectedProgressByID(ByVal ID As String) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "ID", ID, "ExpectedProgress", ";", "Long")
End Function
Public Shared Function ActualProgressByID(ByVal ID As String) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "ID", ID, "ActualProgress", ";", "Long")
End Function
Public Shared Function PlannedProgressByID(ByVal ID As String) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "ID", ID, "PlannedProgress", ";", "Long")
End Function
Public Shared Function BudgetImageByID(ByVal ID As String) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "ID", ID, "BudgetImage", ";", "Long")
End Function
Public Shared Function ProgressImageByID(ByVal ID As String) As String
     Return SQLCompact.RecordReadToMv("Portfolio", "ID", ID, "ProgressImage", ";", "Long")
End Function
''' <summary>
''' Each List function asks TableDistinctList for the distinct values of one column with the "{0}"
''' format. bAddNone, bIsDate and FldDelim are passed through unchanged.
''' </summary>
Public Shared Function IDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
     Return SQLCompact.TableDistinctList("Portfolio", "ID", "{0}", bAddNone, bIsDate, FldDelim)
End Function
Public Shared Function ReportingDateList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
     Return SQLCompact.TableDistinctList("Portfolio", "ReportingDate", "{0}", bAddNone, bIsDate, FldDelim)
End Function
Public Shared Function DescriptionList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
     Return SQLCompact.TableDistinctList("Portfolio", "Description", "{0}", bAddNone, bIsDate, FldDelim)
End Function
Public Shared Function PlannedStartList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
     Return SQLCompact.TableDistinctList("Portfolio", "PlannedStart", "{0}", bAddNone, bIsDate, FldDelim)
End Function
Public Shared Function PlannedEndList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
     Return SQLCompact.TableDistinctList("Portfolio", "PlannedEnd", "{0}", bAddNone, bIsDate, FldDelim)
End Function
Public Shared Function BudgetList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
     Return SQLCompact.TableDistinctList("Portfolio", "Budget", "{0}", bAddNone, bIsDate, FldDelim)
End Function
Public Shared Function ExpenditureList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
     Return SQLCompact.TableDistinctList("Portfolio", "Expenditure", "{0}", bAddNone, bIsDate, FldDelim)
End Function
Public Shared Function PercentageExpenditureList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
     Return SQLCompact.TableDistinctList("Portfolio", "PercentageExpenditure", "{0}", bAddNone, bIsDate, FldDelim)
End Function
Public Shared Function ExpectedProgressList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
     Return SQLCompact.TableDistinctList("Portfolio", "ExpectedProgress", "{0}", bAddNone, bIsDate, FldDelim)
End Function
Public Shared Function ActualProgressList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
     Return SQLCompact.TableDistinctList("Portfolio", "ActualProgress", "{0}", bAddNone, bIsDate, FldDelim)
End Function
Public Shared Function PlannedProgressList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
     Return SQLCompact.TableDistinctList("Portfolio", "PlannedProgress", "{0}", bAddNone, bIsDate, FldDelim)
End Function
Public Shared Function BudgetImageList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
     Return SQLCompact.TableDistinctList("Portfolio", "BudgetImage", "{0}", bAddNone, bIsDate, FldDelim)
End Function
Public Shared Function ProgressImageList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
     Return SQLCompact.TableDistinctList("Portfolio", "ProgressImage", "{0}", bAddNone, bIsDate, FldDelim)
End Function
''' <summary>
''' Replaces every row tagged with SourceFile by the contents of FileData: one row per non-blank
''' line, with comma-separated fields in the order of the INSERT column list. IDs are assigned as
''' max(ID)+1 for each line.
''' </summary>
Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)
     Dim Cmd As New SqlCeCommand
     Dim Qry As String
     Dim nextID As Integer
     Dim Row As String
     Dim r As Integer
     Dim Flds() As String
     Dim lc As Integer
     Dim uc As Integer
     Dim i As Integer
     Dim Value As String
     Dim Rslt As Integer
     Dim CurChar As String
     ' Deleting first means that importing the same file again replaces its rows and does not
     ' duplicate them.
     Rslt = SQLCompact.RunQuery("delete from [Portfolio] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)
     ' Only vbNewLine (CR+LF) separates lines. A file that uses LF only arrives as one line.
     Dim lines() As String = Split(FileData, vbNewLine)
     lc = LBound(lines)
     uc = UBound(lines)
     For r = lc To uc
          Row = lines(r).Trim
          ' Blank or whitespace-only lines are skipped and use no ID.
          If Len(Row) <> 0 Then
               ' Splits on every comma and has no quoting, so a value that contains a comma pushes
               ' the later columns one place along.
               Flds = Split(Row, ",")
               ' Makes room for indexes 0 to 12 no matter how many fields were present. Missing
               ' fields become Nothing, and fields past the 13th are dropped. A line "A,B,C", for
               ' example, keeps three values and pads the rest.
               ReDim Preserve Flds(12)
               Dim FBudgetImage As String
               Dim FPercentageExpenditure As String
               Dim FExpectedProgress As String
               Dim FExpenditure As String
               Dim FPlannedProgress As String
               Dim FActualProgress As String
               Dim FBudget As String
               Dim FDescription As String
               Dim FReportingDate As String
               Dim FPlannedEnd As String
               Dim FPlannedStart As String
               Dim FProgressImage As String
               Dim StrQuery As String
               ' Split of a non-empty row always yields element 0, so this field needs no & ""
               ' guard. The ones below append "" so that padded Nothing entries become "".
               FReportingDate = (Flds(0)).Trim.ToUpper
               ' Every text field is trimmed and upper-cased, so " draft " is stored as "DRAFT".
               FDescription = (Flds(1) & "").Trim.ToUpper
               FPlannedStart = (Flds(2) & "").Trim.ToUpper
               FPlannedEnd = (Flds(3) & "").Trim.ToUpper
               FBudget = (Flds(4) & "").Trim.ToUpper
               FExpenditure = (Flds(5) & "").Trim.ToUpper
               FPercentageExpenditure = (Flds(6) & "").Trim.ToUpper
               FExpectedProgress = (Flds(7) & "").Trim.ToUpper
               FActualProgress = (Flds(8) & "").Trim.ToUpper
               FPlannedProgress = (Flds(9) & "").Trim.ToUpper
               FBudgetImage = (Flds(10) & "").Trim.ToUpper
               FProgressImage = (Flds(11) & "").Trim.ToUpper
               ' Asks for the current max ID before each line, so IDs go up by one per stored
               ' line. If the max is 41, the first imported line gets 42, the next gets 43.
               nextID = Val(SQLCompact.TableMaxValue("Portfolio", "ID", "") + 1)
               StrQuery = "INSERT INTO Portfolio (ID,ReportingDate,Description,PlannedStart,PlannedEnd,Budget,Expenditure,PercentageExpenditure,ExpectedProgress,ActualProgress,PlannedProgress,BudgetImage,ProgressImage,SourceFile) " _
                    & "VALUES " _
                    & "(@ID,@ReportingDate,@Description,@PlannedStart,@PlannedEnd,@Budget,@Expenditure,@PercentageExpenditure,@ExpectedProgress,@ActualProgress,@PlannedProgress,@BudgetImage,@ProgressImage,@SourceFile)"
               ' A new command is opened for each line. Each row's INSERT is built and run on its
               ' own.
               Cmd = SQLCompact.OpenCommand(StrQuery)
               With Cmd
                    ' Clears any parameters on the returned command so the set added below is the
                    ' only one.
                    .Parameters.Clear()
                    .Parameters.AddWithValue("@ID", nextID)
                    ' An empty date or a non-date such as "TBC" is stored as DBNull. Otherwise
                    ' CDate parses the text with the current culture.
                    If Len(FReportingDate) = 0 Then
                         .Parameters.AddWithValue("@ReportingDate", DBNull.Value)
                    Else
                         .Parameters.AddWithValue("@ReportingDate", If(IsDate(FReportingDate), CObj(CDate(FReportingDate)), DBNull.Value))
                    End If
                    .Parameters.AddWithValue("@Description", FDescription)
                    If Len(FPlannedStart) = 0 Then
                         .Parameters.AddWithValue("@PlannedStart", DBNull.Value)
                    Else
                         .Parameters.AddWithValue("@PlannedStart", If(IsDate(FPlannedStart), CObj(CDate(FPlannedStart)), DBNull.Value))
                    End If
                    If Len(FPlannedEnd) = 0 Then
                         .Parameters.AddWithValue("@PlannedEnd", DBNull.Value)
                    Else
                         .Parameters.AddWithValue("@PlannedEnd", If(IsDate(FPlannedEnd), CObj(CDate(FPlannedEnd)), DBNull.Value))
                    End If
                    ' Numeric fields go through Val, so "12.5" gives 12.5 and "" or "N/A" gives 0.
                    .Parameters.AddWithValue("@Budget", Val(FBudget))
                    .Parameters.AddWithValue("@Expenditure", Val(FExpenditure))
                    .Parameters.AddWithValue("@PercentageExpenditure", Val(FPercentageExpenditure))
                    .Parameters.AddWithValue("@ExpectedProgress", Val(FExpectedProgress))
                    .Parameters.AddWithValue("@ActualProgress", Val(FActualProgress))
                    .Parameters.AddWithValue("@PlannedProgress", Val(FPlannedProgress))
                    .Parameters.AddWithValue("@BudgetImage", FBudgetImage)
                    .Parameters.AddWithValue("@ProgressImage", FProgressImage)
                    ' Tags the row with the file name so DeleteForFile and the next import of the
                    ' same file can find it.
                    .Parameters.AddWithValue("@SourceFile", SourceFile)
                    .ExecuteNonQuery()
                    ' The shared connection is closed after each row.
                    SQLCompact.Connection.Close()
               End With
          End If
     Next r
End Sub
''' <summary>
''' Writes this instance to the table. Call Read first to update an existing row, or leave IsNew
''' True (or set ID to -1) to insert one.
''' </summary>
Public Sub Save()
Dim Cmd As New SqlCeCommand
Dim Qry As String
' The value -1 asks for a new key: the ID becomes max(ID)+1 and the row is forced to insert. With
' a max of 41 the row is stored as 42.
If Me.ID = -1 Then Me.ID = SQLCompact.TableMaxValue("Portfolio", "ID", "") + 1 : Me.IsNew = True
' IsNew alone decides the statement. A new object keeps IsNew True until Read runs, so repeated
' Saves on it all run INSERT.
If Me.IsNew Then
Qry = "INSERT INTO Portfolio (ID,ReportingDate,Description,PlannedStart,PlannedEnd,Budget,Expenditure,PercentageExpenditure,ExpectedProgress,ActualProgress,PlannedProgress,BudgetImage,ProgressImage,GISProjectID,GISProjectName) " _
    & "VALUES " _
    & "(@ID,@ReportingDate,@Description,@PlannedStart,@PlannedEnd,@Budget,@Expenditure,@PercentageExpenditure,@ExpectedProgress,@ActualProgress,@PlannedProgress,@BudgetImage,@ProgressImage,@GISProjectID,@GISProjectName)"
Else
' The UPDATE finds the row by @ID and sets ID to the same value, so the key is never changed by
' Save.
Qry = "UPDATE Portfolio SET ID = @ID, ReportingDate = @ReportingDate, Description = @Description, PlannedStart = @PlannedStart, PlannedEnd = @PlannedEnd, Budget = @Budget, Expenditure = @Expenditure, PercentageExpenditure = @PercentageExpenditure, ExpectedProgress = @ExpectedProgress, ActualProgress = @ActualProgress, PlannedProgress = @PlannedProgress, BudgetImage = @BudgetImage, ProgressImage = @ProgressImage, GISProjectID = @GISProjectID, GISProjectName = @GISProjectName " & "WHERE ID = " & "@ID"
End If
Cmd = SQLCompact.OpenCommand(Qry)
With Cmd
.Parameters.Clear()
.Parameters.AddWithValue("@ID", Val(Me.ID))
' A Nothing date is written as DBNull. A value that is present is written as a date.
If Me.ReportingDate Is Nothing Then
.Parameters.AddWithValue("@ReportingDate", DBNull.Value)
Else
.Parameters.AddWithValue("@ReportingDate", IIf(IsDate(Me.ReportingDate), CDate(Me.ReportingDate), DBNull.Value))
End If
.Parameters.AddWithValue("@Description", Me.Description)
If Me.PlannedStart Is Nothing Then
.Parameters.AddWithValue("@PlannedStart", DBNull.Value)
Else
.Parameters.AddWithValue("@PlannedStart", IIf(IsDate(Me.PlannedStart), CDate(Me.PlannedStart), DBNull.Value))
End If
If Me.PlannedEnd Is Nothing Then
.Parameters.AddWithValue("@PlannedEnd", DBNull.Value)
Else
.Parameters.AddWithValue("@PlannedEnd", IIf(IsDate(Me.PlannedEnd), CDate(Me.PlannedEnd), DBNull.Value))
End If
' Val applied to a Double gives the same numeric value back as a Double.
.Parameters.AddWithValue("@Budget", Val(Me.Budget))
.Parameters.AddWithValue("@Expenditure", Val(Me.Expenditure))
.Parameters.AddWithValue("@PercentageExpenditure", Val(Me.PercentageExpenditure))
.Parameters.AddWithValue("@ExpectedProgress", Val(Me.ExpectedProgress))
.Parameters.AddWithValue("@ActualProgress", Val(Me.ActualProgress))
.Parameters.AddWithValue("@PlannedProgress", Val(Me.PlannedProgress))
.Parameters.AddWithValue("@BudgetImage", Me.BudgetImage)
.Parameters.AddWithValue("@ProgressImage", Me.ProgressImage)
.Parameters.AddWithValue("@GISProjectID", Me.GISProjectID)
.Parameters.AddWithValue("@GISProjectName", Me.GISProjectName)
.ExecuteNonQuery()
' The shared connection is closed after the write, as ImportFile does.
SQLCompact.Connection.Close()
End With
Cmd.Dispose()
End Sub
''' <summary>
''' Rebuilds the grid from scratch on every call. It clears the shared clsFineUI.Grid setup, sets
''' the options, adds columns and action buttons, sets the optional filter and order, builds the
''' select command and then updates the grid.
''' </summary>
Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, Optional ByVal SearchField As String = "", Optional ByVal SearchFor As String = "")
' The builder is shared, so clearing it first stops columns or a filter from an earlier grid from
' carrying over.
clsFineUI.Grid.Clear(grdViews, "", "")
clsFineUI.Grid.TableName = "Portfolio"
clsFineUI.Grid.DataKeyNames = "ID"
' Pages hold 21 rows. IsDatabasePaging is False below, so paging is done on the loaded data.
clsFineUI.Grid.PageSize = 21
clsFineUI.Grid.AllowPaging = True
clsFineUI.Grid.AllowSorting = True
clsFineUI.Grid.LoadMask = False
clsFineUI.Grid.Title = "Portfolio"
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
clsFineUI.Grid.ToolTipField = "Description"
clsFineUI.Grid.IsDatabasePaging = False
clsFineUI.Grid.ShowGridHeader = True
clsFineUI.Grid.EnableHeaderMenu = True
clsFineUI.Grid.EnableColumnHide = True
' Columns are bound to ID, Description, PlannedStart, PlannedEnd and ActualProgress. The dates are
' formatted day/month/year whatever the culture, and the header text may differ from the column
' name.
clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "50", TextAlign.Left, False)
clsFineUI.Grid.AddColumn("Description", "Description", "{0}", "", "", True, "90", TextAlign.Left, False)
clsFineUI.Grid.AddColumn("PlannedStart", "Planned Start", "{0:dd/MM/yyyy}", "", "", False, "90", TextAlign.Left, False)
clsFineUI.Grid.AddColumn("PlannedEnd", "Planned End", "{0:dd/MM/yyyy}", "", "", False, "90", TextAlign.Left, False)
clsFineUI.Grid.AddColumn("ActualProgress", "Act. Progress", "{0}", "", "", False, "90", TextAlign.Right, False)

' The edit, clone and delete actions, the "workingon" link button and the like/comment controls
' are added after the data columns, in this order.
clsFineUI.Grid.AddEditCloneDelete()
clsFineUI.Grid.AddLinkButton("workingon", "", "", True, Icon.Accept, "", "", "", Icon.None, "30", TextAlign.Left, False)
clsFineUI.Grid.AddLikeComment()
' A filter is added only when both the field and the search text are non-empty. "]" is doubled
' inside the brackets and "'" inside the literal. For example, field Description and text "Phase
' 2's" give [Description] like '%Phase 2''s%'.
If Len(SearchField) > 0 And Len(SearchFor) > 0 Then clsFineUI.Grid.Filter = "[" & Replace(SearchField, "]", "]]") & "] like '%" & Replace(SearchFor, "'", "''") & "%'"
' Filter and OrderBy are set before BuildSelectCommand is called, so both are already in place
' when that call runs.
clsFineUI.Grid.OrderBy = "Description"
clsFineUI.Grid.BuildSelectCommand()
clsFineUI.Grid.UseSQLCompact = True
' UseSQLCompact is set before Update, which runs last, after the select command has been built.
clsFineUI.Grid.Update(Nothing)
End Sub
End Class
