Imports System.Data.SqlServerCe
Imports Kimmo.SQLCompact

Imports Kimmo.clsDL

''' <summary>
''' Maps one row of the Jobs table in a SQL Server Compact database onto properties, and offers
''' shared helpers to look up, list, count, delete and bulk-import those rows. An instance starts
''' with IsNew True, Read loads a row by ID and clears IsNew, and then Save or SaveOriginal issues
''' an INSERT or an UPDATE depending on IsNew. An ID of -1 tells either save routine to allocate
''' max(ID)+1 and force an insert. The shared lookups pass a table name, a column name and a type
''' tag to the imported helper routines instead of building SQL here. ImportFile deletes every row
''' carrying a given SourceFile and re-inserts one row per comma-separated line, so importing the
''' same file twice replaces its rows rather than duplicating them. Every command is obtained
''' through OpenCommand, and the shared Connection is closed again after each statement.
''' </summary>
Public Class clsJobs
#Region "Property Instances"
	''' <summary>
	''' Row key; 0 until Read or a caller sets it. Set it to -1 before saving to have a new key
	''' allocated as the current table maximum plus one.
	''' </summary>
	Private _ID As Long = 0
	Private _PortfolioID As Long = 0
	Private _PortfolioName As String = ""
	Private _WorkstreamID As Long = 0
	Private _WorkstreamName As String = ""
	Private _ProjectID As Long = 0
	Private _ProjectName As String = ""
	''' <summary>
	''' Nullable so that a missing or unparseable date can travel as Nothing and be written as
	''' DBNull by the save routines.
	''' </summary>
	Private _ReportingDate As Nullable(Of DateTime) = Nothing
	Private _StageName As String = ""
	Private _StageID As Long = 0
	Private _SemiSkilled As Long = 0
	Private _Unskilled As Long = 0
	Private _Skilled As Long = 0
	Private _Black As Long = 0
	Private _White As Long = 0
	Private _Coloured As Long = 0
	Private _Indian As Long = 0
	Private _Other As Long = 0
	Private _Male As Long = 0
	Private _Female As Long = 0
	Private _Youth As Long = 0
	Private _PWD As Long = 0
	Private _Jobs As Long = 0
	''' <summary>
	''' Chooses INSERT (True) or UPDATE (False) in Save and SaveOriginal. The constructor sets it
	''' True and Read sets it False.
	''' </summary>
	Private _IsNew As Boolean = False
    ''' <summary>
    ''' Comma-separated column list that Save writes. "*" is replaced on the first Save by every
    ''' field name of the table, and the replacement stays in place for later saves.
    ''' </summary>
    Private _FieldsToUpdate As String = "*"
    ''' <summary>
    ''' Comma-separated list of the columns in FieldsToUpdate that Save converts to a date or DBNull
    ''' instead of passing through unchanged.
    ''' </summary>
    Private _DateFields As String = "ReportingDate"
#End Region
#Region "Properties"
	Public Property ID() As Long
		Get
			Return _ID
		End Get
		Set(ByVal Value As Long)
			_ID = Value
		End Set
	End Property
	Public Property PortfolioID() As Long
		Get
			Return _PortfolioID
		End Get
		Set(ByVal Value As Long)
			_PortfolioID = Value
		End Set
	End Property
	Public Property PortfolioName() As String
		Get
			Return _PortfolioName
		End Get
		Set(ByVal Value As String)
			_PortfolioName = Value
		End Set
	End Property
	Public Property WorkstreamID() As Long
		Get
			Return _WorkstreamID
		End Get
		Set(ByVal Value As Long)
			_WorkstreamID = Value
		End Set
	End Property
	Public Property WorkstreamName() As String
		Get
			Return _WorkstreamName
		End Get
		Set(ByVal Value As String)
			_WorkstreamName = Value
		End Set
	End Property
	Public Property ProjectID() As Long
		Get
			Return _ProjectID
		End Get
		Set(ByVal Value As Long)
			_ProjectID = Value
		End Set
	End Property
	Public Property ProjectName() As String
		Get
			Return _ProjectName
		End Get
		Set(ByVal Value As String)
			_ProjectName = Value
		End Set
	End Property
	Public Property ReportingDate() As Nullable(Of DateTime)
		Get
			Return _ReportingDate
		End Get
		Set(ByVal Value As Nullable(Of DateTime))
			_ReportingDate = Value
		End Set
	End Property
	Public Property StageName() As String
		Get
			Return _StageName
		End Get
		Set(ByVal Value As String)
			_StageName = Value
		End Set
	End Property
	Public Property StageID() As Long
		Get
			Return _StageID
		End Get
		Set(ByVal Value As Long)
			_StageID = Value
		End Set
	End Property
	Public Property SemiSkilled() As Long
		Get
			Return _SemiSkilled
		End Get
		Set(ByVal Value As Long)
			_SemiSkilled = Value
		End Set
	End Property
	Public Property Unskilled() As Long
		Get
			Return _Unskilled
		End Get
		Set(ByVal Value As Long)
			_Unskilled = Value
		End Set
	End Property
	Public Property Skilled() As Long
		Get
			Return _Skilled
		End Get
		Set(ByVal Value As Long)
			_Skilled = Value
		End Set
	End Property
	Public Property Black() As Long
		Get
			Return _Black
		End Get
		Set(ByVal Value As Long)
			_Black = Value
		End Set
	End Property
	Public Property White() As Long
		Get
			Return _White
		End Get
		Set(ByVal Value As Long)
			_White = Value
		End Set
	End Property
	Public Property Coloured() As Long
		Get
			Return _Coloured
		End Get
		Set(ByVal Value As Long)
			_Coloured = Value
		End Set
	End Property
	Public Property Indian() As Long
		Get
			Return _Indian
		End Get
		Set(ByVal Value As Long)
			_Indian = Value
		End Set
	End Property
	Public Property Other() As Long
		Get
			Return _Other
		End Get
		Set(ByVal Value As Long)
			_Other = Value
		End Set
	End Property
	Public Property Male() As Long
		Get
			Return _Male
		End Get
		Set(ByVal Value As Long)
			_Male = Value
		End Set
	End Property
	Public Property Female() As Long
		Get
			Return _Female
		End Get
		Set(ByVal Value As Long)
			_Female = Value
		End Set
	End Property
	Public Property Youth() As Long
		Get
			Return _Youth
		End Get
		Set(ByVal Value As Long)
			_Youth = Value
		End Set
	End Property
	Public Property PWD() As Long
		Get
			Return _PWD
		End Get
		Set(ByVal Value As Long)
			_PWD = Value
		End Set
	End Property
	Public Property Jobs() As Long
		Get
			Return _Jobs
		End Get
		Set(ByVal Value As Long)
			_Jobs = Value
		End Set
	End Property
	Public Property IsNew() As Boolean
		Get
			Return _IsNew
		End Get
		Set(ByVal Value As Boolean)
			_IsNew = Value
		End Set
	End Property
    Public Property FieldsToUpdate() As String
        Get
            Return _FieldsToUpdate
        End Get
        Set(ByVal Value As String)
            _FieldsToUpdate = Value
        End Set
    End Property
    Public Property DateFields() As String
        Get
            Return _DateFields
        End Get
        Set(ByVal Value As String)
            _DateFields = Value
        End Set
    End Property
#End Region
	''' <summary>
	''' Marks a fresh object as new, so Save inserts it. Its ID stays 0, and that 0 is inserted as
	''' the key unless the caller sets -1 to get max+1.
	''' </summary>
	Public Sub New()
        Me.IsNew = True
	End Sub
	''' <summary>
	''' Deletes each ID in the list with its own statement. CInt throws on a non-numeric entry, and
	''' rows deleted before that entry stay deleted. CInt rounds fractions, so "2.5" deletes ID 2
	''' and "3.5" deletes ID 4.
	''' </summary>
	Public Shared Sub Delete(ByRef Records As List(Of String))
		Dim sSQL As String
        For i As Integer = 0 To Records.Count - 1
            Dim Record As String = Records(i).ToString
            ' The ID is converted with CInt before it is concatenated, so only a number reaches
            ' the SQL text.
            sSQL = "delete from Jobs where ID = " & CInt(Record)
            RunQuery(sSQL, True)
        Next
	End Sub
	''' <summary>
	''' Single-row form of Delete, with the same CInt conversion and the same exception on
	''' non-numeric text.
	''' </summary>
	Public Shared Sub DeleteByID(ByVal StrID As String)
		Dim sSQL As String
		sSQL = "delete from Jobs where ID = " & CInt(StrID)
        RunQuery(sSQL, True)
	End Sub
    ''' <summary>
    ''' Removes every row that ImportFile tagged with this source name. A Nothing name is sent as an
    ''' empty string, so it matches rows stored with an empty SourceFile.
    ''' </summary>
    Public Shared Sub DeleteForFile(ByVal StrID As String)
		Dim sSQL As String
        Dim Cmd As SqlCeCommand
        sSQL = "delete from [Jobs] where SourceFile = @SourceFile"
        Cmd = OpenCommand(sSQL)
        With Cmd
            .Parameters.Clear()
            .Parameters.AddWithValue("@SourceFile", If(StrID, ""))
            .ExecuteNonQuery()
            Connection.Close()
        End With
        Cmd.Dispose()
    End Sub
    ''' <summary>
    ''' count(ID) ignores rows whose ID is null. An aggregate query always returns one row, so
    ''' Rows(0) exists even when the table is empty, and the result is then 0.
    ''' </summary>
    Public Shared Function Count() As Integer
        Dim ds As New DataSet
        Dim iRecords As Integer
        ds = OpenDataSet("select count(ID) as Records from [Jobs]")
        iRecords = CInt(ds.Tables(0).Rows(0)("Records"))
        ds.Dispose()
        Return iRecords
    End Function
	''' <summary>
	''' Any exception from the lookup, including a database failure, is reported as False, so a
	''' caller cannot tell "absent" from "lookup failed".
	''' </summary>
	Public Shared Function Exists(ByVal sID As String) As Boolean
		Try
            Return RecordExists("Jobs", "ID", sID, "Long")
		Catch ex As Exception
            Return False
		End Try
	End Function
	''' <summary>
	''' Loads the row whose ID equals sID into this object. With no matching row, Rows(0) throws,
	''' and the object keeps only the values assigned before the failure.
	''' </summary>
	Public Sub [Read](ByVal sID As String)
		Dim ds As New DataSet
		Dim dr As DataRow
        ds = RecordSeek("Jobs", "ID", sID, "*", "Long")
		dr = ds.Tables(0).Rows(0)
		' Val reads the leading number of the text and gives 0 for empty or DBNull text, so
		' "12abc" becomes 12 and a null column becomes 0.
		Me.ID = Val(dr("ID").ToString)
		Me.PortfolioID = Val(dr("PortfolioID").ToString)
		Me.PortfolioName = dr("PortfolioName").ToString
		Me.WorkstreamID = Val(dr("WorkstreamID").ToString)
		Me.WorkstreamName = dr("WorkstreamName").ToString
		Me.ProjectID = Val(dr("ProjectID").ToString)
		Me.ProjectName = dr("ProjectName").ToString
		' DBNull renders as an empty string, so a null ReportingDate column becomes Nothing here.
		If dr("ReportingDate").ToString = "" Then
            Me.ReportingDate = Nothing
        Else
            Me.ReportingDate = IIf(IsDate(dr("ReportingDate")), CDate(dr("ReportingDate")), Nothing)
        End If
		Me.StageName = dr("StageName").ToString
		Me.StageID = Val(dr("StageID").ToString)
		Me.SemiSkilled = Val(dr("SemiSkilled").ToString)
		Me.Unskilled = Val(dr("Unskilled").ToString)
		Me.Skilled = Val(dr("Skilled").ToString)
		Me.Black = Val(dr("Black").ToString)
		Me.White = Val(dr("White").ToString)
		Me.Coloured = Val(dr("Coloured").ToString)
		Me.Indian = Val(dr("Indian").ToString)
		Me.Other = Val(dr("Other").ToString)
		Me.Male = Val(dr("Male").ToString)
		Me.Female = Val(dr("Female").ToString)
		Me.Youth = Val(dr("Youth").ToString)
		Me.PWD = Val(dr("PWD").ToString)
		Me.Jobs = Val(dr("Jobs").ToString)
		' Clearing IsNew makes the next Save or SaveOriginal update this row instead of inserting
		' a duplicate key.
		Me.IsNew = False
		ds.Dispose()
	End Sub
	''' <summary>
	''' Returns the IDs whose ID column equals the value, joined with ";". The last argument names
	''' the type of the matched column, here Long.
	''' </summary>
	Public Shared Function IDByID(ByVal ID As Long) As String
        Return RecordReadToMv("Jobs", "ID", ID.ToString, "ID", ";", "Long")
	End Function
    Public Shared Function IDByPortfolioID(ByVal PortfolioID As Long) As String
        Return RecordReadToMv("Jobs", "PortfolioID", PortfolioID.ToString, "ID", ";", "Long")
    End Function
    ''' <summary>
    ''' Text lookups pass the type tag "String" so the helper can treat the value as text. The match
    ''' is whatever the helper and database compare, with no trimming or case change here.
    ''' </summary>
    Public Shared Function IDByPortfolioName(ByVal PortfolioName As String) As String
        Return RecordReadToMv("Jobs", "PortfolioName", PortfolioName.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByWorkstreamID(ByVal WorkstreamID As Long) As String
        Return RecordReadToMv("Jobs", "WorkstreamID", WorkstreamID.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByWorkstreamName(ByVal WorkstreamName As String) As String
        Return RecordReadToMv("Jobs", "WorkstreamName", WorkstreamName.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByProjectID(ByVal ProjectID As Long) As String
        Return RecordReadToMv("Jobs", "ProjectID", ProjectID.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByProjectName(ByVal ProjectName As String) As String
        Return RecordReadToMv("Jobs", "ProjectName", ProjectName.ToString, "ID", ";", "String")
    End Function
    ''' <summary>
    ''' ReportingDate.ToString uses the current culture's date format, and "Date" tells the helper
    ''' that the lookup column holds dates.
    ''' </summary>
    Public Shared Function IDByReportingDate(ByVal ReportingDate As DateTime) As String
        Return RecordReadToMv("Jobs", "ReportingDate", ReportingDate.ToString, "ID", ";", "Date")
    End Function
    Public Shared Function IDByStageName(ByVal StageName As String) As String
        Return RecordReadToMv("Jobs", "StageName", StageName.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByStageID(ByVal StageID As Long) As String
        Return RecordReadToMv("Jobs", "StageID", StageID.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDBySemiSkilled(ByVal SemiSkilled As Long) As String
        Return RecordReadToMv("Jobs", "SemiSkilled", SemiSkilled.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByUnskilled(ByVal Unskilled As Long) As String
        Return RecordReadToMv("Jobs", "Unskilled", Unskilled.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByBlack(ByVal Black As Long) As String
        Return RecordReadToMv("Jobs", "Black", Black.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByWhite(ByVal White As Long) As String
        Return RecordReadToMv("Jobs", "White", White.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByColoured(ByVal Coloured As Long) As String
        Return RecordReadToMv("Jobs", "Coloured", Coloured.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByIndian(ByVal Indian As Long) As String
        Return RecordReadToMv("Jobs", "Indian", Indian.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByOther(ByVal Other As Long) As String
        Return RecordReadToMv("Jobs", "Other", Other.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByMale(ByVal Male As Long) As String
        Return RecordReadToMv("Jobs", "Male", Male.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByFemale(ByVal Female As Long) As String
        Return RecordReadToMv("Jobs", "Female", Female.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByYouth(ByVal Youth As Long) As String
        Return RecordReadToMv("Jobs", "Youth", Youth.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByPWD(ByVal PWD As Long) As String
        Return RecordReadToMv("Jobs", "PWD", PWD.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByJobs(ByVal Jobs As Long) As String
        Return RecordReadToMv("Jobs", "Jobs", Jobs.ToString, "ID", ";", "Long")
    End Function
	''' <summary>
	''' String overload of IDByID. The ID text goes to the helper unconverted, while the Long
	''' overload above converts with ToString first.
	''' </summary>
	Public Shared Function IDByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "ID", ";", "Long")
	End Function
	''' <summary>
	''' Each xxxByID function matches on the ID column, so the type tag is "Long" even when the
	''' column returned holds text or a date. The values of all matching rows are joined with ";".
	''' </summary>
	Public Shared Function PortfolioIDByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "PortfolioID", ";", "Long")
	End Function
	Public Shared Function PortfolioNameByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "PortfolioName", ";", "Long")
	End Function
	Public Shared Function WorkstreamIDByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "WorkstreamID", ";", "Long")
	End Function
	Public Shared Function WorkstreamNameByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "WorkstreamName", ";", "Long")
	End Function
	Public Shared Function ProjectIDByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "ProjectID", ";", "Long")
	End Function
	Public Shared Function ProjectNameByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "ProjectName", ";", "Long")
	End Function
	''' <summary>
	''' Returns the stored date as text through the same helper, so the caller gets a string rather
	''' than a DateTime and must parse it.
	''' </summary>
	Public Shared Function ReportingDateByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "ReportingDate", ";", "Long")
	End Function
	Public Shared Function StageNameByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "StageName", ";", "Long")
	End Function
	Public Shared Function StageIDByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "StageID", ";", "Long")
	End Function
	Public Shared Function SemiSkilledByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "SemiSkilled", ";", "Long")
	End Function
	Public Shared Function UnskilledByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "Unskilled", ";", "Long")
	End Function
	Public Shared Function BlackByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "Black", ";", "Long")
	End Function
	Public Shared Function WhiteByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "White", ";", "Long")
	End Function
	Public Shared Function ColouredByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "Coloured", ";", "Long")
	End Function
	Public Shared Function IndianByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "Indian", ";", "Long")
	End Function
	Public Shared Function OtherByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "Other", ";", "Long")
	End Function
	Public Shared Function MaleByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "Male", ";", "Long")
	End Function
	Public Shared Function FemaleByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "Female", ";", "Long")
	End Function
	Public Shared Function YouthByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "Youth", ";", "Long")
	End Function
	Public Shared Function PWDByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "PWD", ";", "Long")
	End Function
	Public Shared Function JobsByID(ByVal ID As String) As String
        Return RecordReadToMv("Jobs", "ID", ID, "Jobs", ";", "Long")
	End Function
	''' <summary>
	''' Distinct values of a column as strings, each formatted through "{0}". bAddNone, bIsDate and
	''' FldDelim are passed unchanged to TableDistinctList, which decides what they do.
	''' </summary>
	Public Shared Function IDList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "ID", "{0}", bAddNone, bIsDate, FldDelim)
	End Function
    Public Shared Function PortfolioIDList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "PortfolioID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function PortfolioNameList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "PortfolioName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function WorkstreamIDList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "WorkstreamID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function WorkstreamNameList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "WorkstreamName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ProjectIDList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "ProjectID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ProjectNameList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "ProjectName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ''' <summary>
    ''' Callers listing dates pass bIsDate themselves, because this wrapper leaves the default False
    ''' just like the numeric and text lists.
    ''' </summary>
    Public Shared Function ReportingDateList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "ReportingDate", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function StageNameList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "StageName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function StageIDList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "StageID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function SemiSkilledList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "SemiSkilled", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function UnskilledList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "Unskilled", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function BlackList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "Black", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function WhiteList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "White", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ColouredList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "Coloured", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function IndianList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "Indian", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function OtherList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "Other", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function MaleList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "Male", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function FemaleList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "Female", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function YouthList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "Youth", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function PWDList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "PWD", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function JobsList(Optional ByVal bAddNone as Boolean =  False, Optional ByVal bIsDate as Boolean =  False, Optional ByVal FldDelim as String =  ";") as List(Of string)
        Return TableDistinctList("Jobs", "Jobs", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ''' <summary>
    ''' Replaces all rows previously imported from SourceFile with the lines in FileData. Each line
    ''' holds comma-separated values in the order PortfolioID, PortfolioName, WorkstreamID,
    ''' WorkstreamName, ProjectID, ProjectName, ReportingDate, StageName, StageID, SemiSkilled,
    ''' Unskilled, Black, White, Coloured, Indian, Other, Male, Female, Youth, PWD, Jobs.
    ''' </summary>
    Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)
        Dim sSQL As String
        Dim lID As Integer
        Dim iValue As Integer
        Dim FromLine As Integer
        Dim ToLine As Integer
        Dim Lines() As String
        Dim LineArray() As String
        Dim LineData As String
        Dim Cmd As New SqlCeCommand
        ' Deleting first makes a re-import idempotent for the same file name. If a later line
        ' fails, the old rows are already gone and only the lines before the failure are present.
        DeleteForFile(SourceFile)
        ' Lines are split on CR+LF only, so a file with bare LF endings arrives as one long line,
        ' and its fields after the first line's 21 columns are ignored.
        Lines = Split(FileData, vbCrLf)
        FromLine = LBound(Lines)
        ToLine = UBound(Lines)
        For iValue = FromLine To ToLine
            LineData = Lines(iValue).Trim
            ' Blank or whitespace-only lines are skipped and consume no ID.
            If Len(LineData) = 0 Then GoTo LineLoop
            ' Plain comma splitting has no quoting, so a comma inside a name shifts every later
            ' value into the wrong column.
            LineArray = Split(LineData, ",")
            ' Padding the array to 22 slots lets short lines be read without an index error.
            ' Missing slots are Nothing, and the appended "" below turns them into empty strings
            ' that Val reads as 0. Index 21 and anything beyond it are never read.
            ReDim Preserve LineArray(21)
            ' Index 0 needs no "" guard because Split of a non-empty line always yields at least
            ' one element. Every text value is stored upper-cased.
            Dim tempPortfolioID As String = LineArray(0).Trim.ToUpper
            Dim tempPortfolioName As String = (LineArray(1) & "").Trim.ToUpper
            Dim tempWorkstreamID As String = (LineArray(2) & "").Trim.ToUpper
            Dim tempWorkstreamName As String = (LineArray(3) & "").Trim.ToUpper
            Dim tempProjectID As String = (LineArray(4) & "").Trim.ToUpper
            Dim tempProjectName As String = (LineArray(5) & "").Trim.ToUpper
            Dim tempReportingDate As String = (LineArray(6) & "").Trim.ToUpper
            Dim tempStageName As String = (LineArray(7) & "").Trim.ToUpper
            Dim tempStageID As String = (LineArray(8) & "").Trim.ToUpper
            Dim tempSemiSkilled As String = (LineArray(9) & "").Trim.ToUpper
            Dim tempUnskilled As String = (LineArray(10) & "").Trim.ToUpper
            Dim tempBlack As String = (LineArray(11) & "").Trim.ToUpper
            Dim tempWhite As String = (LineArray(12) & "").Trim.ToUpper
            Dim tempColoured As String = (LineArray(13) & "").Trim.ToUpper
            Dim tempIndian As String = (LineArray(14) & "").Trim.ToUpper
            Dim tempOther As String = (LineArray(15) & "").Trim.ToUpper
            Dim tempMale As String = (LineArray(16) & "").Trim.ToUpper
            Dim tempFemale As String = (LineArray(17) & "").Trim.ToUpper
            Dim tempYouth As String = (LineArray(18) & "").Trim.ToUpper
            Dim tempPWD As String = (LineArray(19) & "").Trim.ToUpper
            Dim tempJobs As String = (LineArray(20) & "").Trim.ToUpper

            ' The key is re-queried for every line, so each insert must already be visible to the
            ' next query. With a table maximum of 40, the first line gets 41 and the next gets 42.
            lID = Val(TableMaxValue("Jobs", "ID", "") + 1)
            sSQL = "INSERT INTO " &
                        "Jobs " &
                        "(" &
                        "ID,PortfolioID,PortfolioName,WorkstreamID,WorkstreamName,ProjectID,ProjectName,ReportingDate,StageName,StageID,SemiSkilled,Unskilled,Black,White,Coloured,Indian,Other,Male,Female,Youth,PWD,Jobs,SourceFile" &
                        ") VALUES (" &
                        "@ID,@PortfolioID,@PortfolioName,@WorkstreamID,@WorkstreamName,@ProjectID,@ProjectName,@ReportingDate,@StageName,@StageID,@SemiSkilled,@Unskilled,@Black,@White,@Coloured,@Indian,@Other,@Male,@Female,@Youth,@PWD,@Jobs,@SourceFile" &
                        ")"
            Cmd = OpenCommand(sSQL)
            With Cmd
                .Parameters.Clear()
                .Parameters.AddWithValue("@ID", lID)
                .Parameters.AddWithValue("@PortfolioID", Val(tempPortfolioID))
                .Parameters.AddWithValue("@PortfolioName", tempPortfolioName)
                .Parameters.AddWithValue("@WorkstreamID", Val(tempWorkstreamID))
                .Parameters.AddWithValue("@WorkstreamName", tempWorkstreamName)
                .Parameters.AddWithValue("@ProjectID", Val(tempProjectID))
                .Parameters.AddWithValue("@ProjectName", tempProjectName)
                ' An empty date column and text that IsDate rejects both become DBNull. If()
                ' short-circuits, so CDate runs only on text that IsDate accepted, and
                ' "31/02/2020" or "n/a" are stored as null rather than raising an error.
                If Len(tempReportingDate) = 0 Then
                    .Parameters.AddWithValue("@ReportingDate", DBNull.Value)
                Else
                    .Parameters.AddWithValue("@ReportingDate", If(IsDate(tempReportingDate), CObj(CDate(tempReportingDate)), DBNull.Value))
                End If

                .Parameters.AddWithValue("@StageName", tempStageName)
                ' Numeric columns go through Val, so "12 " gives 12, "abc" gives 0 and "1,5"
                ' cannot occur because the comma split it earlier. Val yields a Double, so the
                ' parameter is typed from a Double.
                .Parameters.AddWithValue("@StageID", Val(tempStageID))
                .Parameters.AddWithValue("@SemiSkilled", Val(tempSemiSkilled))
                .Parameters.AddWithValue("@Unskilled", Val(tempUnskilled))
                .Parameters.AddWithValue("@Black", Val(tempBlack))
                .Parameters.AddWithValue("@White", Val(tempWhite))
                .Parameters.AddWithValue("@Coloured", Val(tempColoured))
                .Parameters.AddWithValue("@Indian", Val(tempIndian))
                .Parameters.AddWithValue("@Other", Val(tempOther))
                .Parameters.AddWithValue("@Male", Val(tempMale))
                .Parameters.AddWithValue("@Female", Val(tempFemale))
                .Parameters.AddWithValue("@Youth", Val(tempYouth))
                .Parameters.AddWithValue("@PWD", Val(tempPWD))
                .Parameters.AddWithValue("@Jobs", Val(tempJobs))
                ' The source name is stored on each row so that DeleteForFile can remove exactly
                ' this import's rows on the next run.
                .Parameters.AddWithValue("@SourceFile", If(SourceFile, ""))
                ' The Finally closes the connection and disposes the command even when an insert
                ' throws. The exception still propagates and ends the import at that line.
                Try
                    .ExecuteNonQuery()
                Finally
                    Connection.Close()
                    Cmd.Dispose()
                End Try
            End With
LineLoop:
        Next
    End Sub
#Region "Save"
	''' <summary>
	''' Generic save that builds its INSERT or UPDATE from the column names in FieldsToUpdate, so a
	''' caller can write a subset of columns by setting that list. On an update the key column must
	''' be in the list, because it is bound like every other parameter.
	''' </summary>
	Public Sub Save()
        'Checks to see if auto increment is selected if the value is auto increment the field is populated from the max value from the table
        'If no auto increment value is present field data physical is used to update.
        Dim sTable As String = "Jobs"
        Dim sKey As String = "ID"
        Dim cmd As New SqlCeCommand
        Dim sParameters As String
        Dim sSQL As String
        Dim iField As Integer
        Dim sField As String
        Dim iToField As Integer
        Dim sFields() As String
        Dim iIsDate as Integer

        '@ Check for key field
        If Me.ID = -1 Then
            ' Allocates the next key as max+1. Between this query and the insert another writer
            ' could take the same value, because nothing here locks the table.
            Me.ID = TableMaxValue(sTable, sKey, "") + 1
            Me.IsNew = True
        End If

        '@If no fields are listed then load from fieldlist
        If Me.FieldsToUpdate = "*" Then
            ' The table's own field list is used, so each column name must correspond to something
            ' PropertyGet can read from this object under that name.
            Me.FieldsToUpdate = Table_FieldNames(sTable, False, ",")
        End If

        '@ Create parameter list
        sParameters = MvPrefixBy(Me.FieldsToUpdate, "@", ",")

        '@ Create the SQL Command structure
        If Me.IsNew = True Then
            ' IsNew alone chooses insert or update. A new object with ID 0 is inserted with key 0,
            ' and an object from Read is updated by its ID.
            sSQL = BuildInsertCommand(sTable, Me.FieldsToUpdate, ",")
        Else
            sSQL = BuildUpdateCommand(sTable, Me.FieldsToUpdate, sKey, ",")
        End If
        cmd = OpenCommand(sSQL)

        '@ Populate the parameters for the new record
        sFields = Split(Me.FieldsToUpdate, ",")
        iToField = uBound(sFields)
        With cmd
            .Parameters.Clear()
            For iField = 0 To iToField
                sField = sFields(iField).ToString
                ' A positive result means the field appears in DateFields. Such a field is
                ' converted so that an unset or non-date value is written as DBNull rather than as
                ' Nothing or text.
                iIsDate = MvSearch(Me.DateFields, sField, ",")
                If iIsDate > 0 Then
                    If Len(sField)=0 Then
                        .Parameters.AddWithValue("@" & sField, DBNull.Value)
                    Else
                        ' A ReportingDate of Nothing fails IsDate, so it is stored as DBNull. A
                        ' valid date is passed as a DateTime.
                        .Parameters.AddWithValue("@" & sField, IIf(IsDate(PropertyGet(Me, sField)) = True, CDate(PropertyGet(Me, sField)), DBNull.Value))
                    End If
                Else
                    ' Non-date fields are bound with whatever PropertyGet returns, so the
                    ' parameter's database type is inferred from that value's runtime type.
                    .Parameters.AddWithValue("@" & sField, PropertyGet(Me, sField))
                End If
            Next
            '@ Execute SQL Command
            Try
                .ExecuteNonQuery()
            Finally
                '@ Close database
                Connection.Close()
                cmd.Dispose()
            End Try
        End With
    End Sub
#End Region

	''' <summary>
	''' Fixed-column save covering the same columns as ImportFile except SourceFile. An update
	''' leaves the stored SourceFile untouched, while an insert leaves it to the database default.
	''' </summary>
	Public Sub SaveOriginal()
		Dim sSQL As String
		Dim cmd As New SqlCeCommand
		' Same key rule as Save: -1 allocates max+1 and forces an insert, and any other value is
		' used as given.
		If Me.ID = -1 Then
            Me.ID = TableMaxValue("Jobs", "ID", "") + 1
			Me.IsNew = True
		End If
		If Me.IsNew = True Then
			sSQL = "INSERT INTO " & _
						"Jobs " & _
						"(" & _
						"ID,PortfolioID,PortfolioName,WorkstreamID,WorkstreamName,ProjectID,ProjectName,ReportingDate,StageName,StageID,SemiSkilled,Unskilled,Black,White,Coloured,Indian,Other,Male,Female,Youth,PWD,Jobs" & _
						") VALUES (" & _
						"@ID,@PortfolioID,@PortfolioName,@WorkstreamID,@WorkstreamName,@ProjectID,@ProjectName,@ReportingDate,@StageName,@StageID,@SemiSkilled,@Unskilled,@Black,@White,@Coloured,@Indian,@Other,@Male,@Female,@Youth,@PWD,@Jobs" & _
						")"
		Else
			' ID is both set and used in the WHERE clause with the same parameter, so an update
			' never changes the key. If no row has that ID, nothing is written and no error is
			' raised.
			sSQL = "UPDATE " & _
					"Jobs " & _
					"SET " & _
					"ID = @ID, " & _
					"PortfolioID = @PortfolioID, " & _
					"PortfolioName = @PortfolioName, " & _
					"WorkstreamID = @WorkstreamID, " & _
					"WorkstreamName = @WorkstreamName, " & _
					"ProjectID = @ProjectID, " & _
					"ProjectName = @ProjectName, " & _
					"ReportingDate = @ReportingDate, " & _
					"StageName = @StageName, " & _
					"StageID = @StageID, " & _
					"SemiSkilled = @SemiSkilled, " & _
					"Unskilled = @Unskilled, " & _
					"Black = @Black, " & _
					"White = @White, " & _
					"Coloured = @Coloured, " & _
					"Indian = @Indian, " & _
					"Other = @Other, " & _
					"Male = @Male, " & _
					"Female = @Female, " & _
					"Youth = @Youth, " & _
					"PWD = @PWD, " & _
					"Jobs = @Jobs " & _
					"WHERE ID = @ID"
		End If
		cmd = OpenCommand(sSQL)
		With cmd
			.Parameters.Clear()
			' Val on a Long property converts it through its text form into a Double, so every
			' numeric parameter here is typed as a Double.
			.Parameters.AddWithValue("@ID", Val(Me.ID))
			.Parameters.AddWithValue("@PortfolioID", Val(Me.PortfolioID))
			.Parameters.AddWithValue("@PortfolioName", Me.PortfolioName)
			.Parameters.AddWithValue("@WorkstreamID", Val(Me.WorkstreamID))
			.Parameters.AddWithValue("@WorkstreamName", Me.WorkstreamName)
			.Parameters.AddWithValue("@ProjectID", Val(Me.ProjectID))
			.Parameters.AddWithValue("@ProjectName", Me.ProjectName)
            ' An unset ReportingDate is written as DBNull, matching how Read turns a null column
            ' back into Nothing.
            If Me.ReportingDate Is Nothing Then
                .Parameters.AddWithValue("@ReportingDate", DBNull.Value)
            Else
                .Parameters.AddWithValue("@ReportingDate", IIf(IsDate(Me.ReportingDate) = True, CDate(Me.ReportingDate), DBNull.Value))
            End If
            .Parameters.AddWithValue("@StageName", Me.StageName)
			.Parameters.AddWithValue("@StageID", Val(Me.StageID))
			.Parameters.AddWithValue("@SemiSkilled", Val(Me.SemiSkilled))
			.Parameters.AddWithValue("@Unskilled", Val(Me.Unskilled))
			.Parameters.AddWithValue("@Black", Val(Me.Black))
			.Parameters.AddWithValue("@White", Val(Me.White))
			.Parameters.AddWithValue("@Coloured", Val(Me.Coloured))
			.Parameters.AddWithValue("@Indian", Val(Me.Indian))
			.Parameters.AddWithValue("@Other", Val(Me.Other))
			.Parameters.AddWithValue("@Male", Val(Me.Male))
			.Parameters.AddWithValue("@Female", Val(Me.Female))
			.Parameters.AddWithValue("@Youth", Val(Me.Youth))
			.Parameters.AddWithValue("@PWD", Val(Me.PWD))
			.Parameters.AddWithValue("@Jobs", Val(Me.Jobs))
			' Unlike Save, the close here is not in a Finally, so if the statement throws,
			' Connection.Close and cmd.Dispose are skipped.
			.ExecuteNonQuery()
			Connection.Close()
		End With
		cmd.Dispose()
	End Sub
End Class
