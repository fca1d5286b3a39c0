' Maps rows of the Site_Visits table to an object for one site visit, and adds shared helpers that
' delete, count, look up, list, bulk-import and display those rows. An object is filled either by
' New, which leaves it blank with IsNew True, or by Read, which loads one row and sets IsNew
' False. After its properties are set, Save uses IsNew to choose between INSERT and UPDATE, and
' writes only the columns named in FieldsToUpdate, binding those listed in DateFields as dates.
' ImportFile swaps out every row tagged with a source file name for rows parsed from
' comma-separated text. ShowGrid sets the imported FineUI grid settings, its columns and an
' optional filter, then loads the grid.
Imports System.Data.SqlServerCe
Imports Kimmo
Imports Kimmo.clsDL
Imports Kimmo.SQLCompact
Imports FineUI
Imports Kimmo.clsFineUI.Grid


Public Class clsSiteVisits


    ' Private variables  
    Private _ID As Long
    Private _PortfolioID As Long
    Private _PortfolioName As String
    Private _WorkstreamID As Long
    Private _WorkstreamName As String
    Private _ProjectID As Long
    Private _ProjectName As String
    ''' <summary>
    ''' Both dates are nullable, so Nothing stands for "no date". Save and SaveOriginal send Nothing
    ''' to the database as DBNull.
    ''' </summary>
    Private _ReportingDate As Nullable(Of Date)
    Private _DateVisited As Nullable(Of Date)
    Private _Title As String
    Private _Findings As String
    Private _UndertakenBy As String


    ' For update   
    Private _IsNew As Boolean
    ''' <summary>
    ''' Comma-separated list of column names that Save writes, and each name is read back through
    ''' PropertyGet, so it must match a property of this class. The value "*" is replaced with the
    ''' table's full field list the first time Save runs.
    ''' </summary>
    Private _FieldsToUpdate As String
    ''' <summary>
    ''' Comma-separated names of the FieldsToUpdate entries that Save binds as dates instead of
    ''' passing the raw property value.
    ''' </summary>
    Private _DateFields As String


    ' public properties   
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

    Public Property ReportingDate() As Nullable(Of Date)
        Get
            Return _ReportingDate
        End Get
        Set(ByVal Value As Nullable(Of Date))
            _ReportingDate = Value
        End Set
    End Property

    Public Property DateVisited() As Nullable(Of Date)
        Get
            Return _DateVisited
        End Get
        Set(ByVal Value As Nullable(Of Date))
            _DateVisited = Value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal Value As String)
            _Title = Value
        End Set
    End Property

    Public Property Findings() As String
        Get
            Return _Findings
        End Get
        Set(ByVal Value As String)
            _Findings = Value
        End Set
    End Property

    Public Property UndertakenBy() As String
        Get
            Return _UndertakenBy
        End Get
        Set(ByVal Value As String)
            _UndertakenBy = Value
        End Set
    End Property

    ' For update   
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


    ' Create blank object   
    Sub New()

        ' ID starts at 0, not at the -1 sentinel that Save checks, so a blank object is inserted
        ' with ID 0 unless the caller sets ID to -1 (to get the next number) or to a real value
        ' first.
        Me.ID = 0
        Me.PortfolioID = 0
        Me.PortfolioName = ""
        Me.WorkstreamID = 0
        Me.WorkstreamName = ""
        Me.ProjectID = 0
        Me.ProjectName = ""
        Me.ReportingDate = Nothing
        Me.DateVisited = Nothing
        Me.Title = ""
        Me.Findings = ""
        Me.UndertakenBy = ""
        Me.IsNew = False
        ' Starting with "*" means that, by default, Save writes every column in the table.
        Me.FieldsToUpdate = "*"
        Me.DateFields = "ReportingDate,DateVisited"
        ' This overrides the False assigned a few lines above, so a blank object ends with IsNew
        ' True and Save inserts it.
        IsNew = True

    End Sub


    ' Delete the record   
    Public Shared Sub Delete(ByRef Records As List(Of String))

        ' Each entry in Records is one ID, and one DELETE runs per entry. The list itself is not
        ' changed, even though it is passed ByRef.
        Dim sSQL As String
        Dim sID As String

        For i As Integer = 0 To Records.Count - 1
            sID = Records(i).ToString
            ' CInt turns the text into an integer before it is joined into the SQL, so only a
            ' number reaches the statement. Non-numeric text raises an InvalidCastException, and
            ' "12.5" rounds to 12 because of banker's rounding.
            sSQL = "delete from Site_Visits where ID = " & CInt(sID)
            RunQuery(sSQL, True)
        Next i

    End Sub

    ' Delete the record(s)  
    Public Shared Sub DeleteByID(ByVal StrID As String)

        ' Same CInt conversion as in Delete, applied to a single ID.
        Dim sSQL As String = "delete from Site_Visits where ID = " & CInt(StrID)
        RunQuery(sSQL, True)

    End Sub

    ' Delete the record(s)   
    Public Shared Sub DeleteForFile(ByVal StrID As String)
        ' Deletes by the SourceFile tag that ImportFile writes on each row it inserts. ImportFile
        ' calls this first, so importing the same file again replaces its rows instead of
        ' duplicating them.
        Dim myCommand As SqlCeCommand = OpenCommand("delete from [Site_Visits] where SourceFile = @SourceFile")
        With myCommand
            .Parameters.Clear()
            ' A Nothing name becomes "", which removes only rows whose SourceFile is an empty
            ' string.
            .Parameters.AddWithValue("@SourceFile", If(StrID, ""))
            .ExecuteNonQuery()
            Connection.Close()
        End With
        myCommand.Dispose()
    End Sub


    ' Return number of records   
    Public Shared Function Count() As Integer
        Dim ofields As New DataSet
        ' COUNT without GROUP BY always returns exactly one row, so Rows(0) exists even for an
        ' empty table and yields 0. count(ID) skips rows where ID is null.
        ofields = OpenDataSet("select count(ID) as Records from [Site_Visits]")
        Dim iCount As Integer = CInt(ofields.Tables(0).Rows(0).Item("Records"))
        ofields.Dispose()
        Return iCount
    End Function


    ' Test whether the record exist   
    Public Shared Function Exists(ByVal sID As String) As Boolean

        Try
            ' Any exception from the lookup is caught and reported as False, so a failed query
            ' looks the same as a missing record to the caller.
            Return (RecordExists("Site_Visits", "ID", sID, "Long"))
        Catch ex As Exception
            Return (False)
        End Try
    End Function


    ''' <summary>
    ''' Loads the row whose ID is sID into this object. Rows(0) needs at least one row, so the ID
    ''' must already exist (Exists can check this first).
    ''' </summary>
    Public Sub Read(ByVal sID As String)

        Dim ofields As New DataSet
        ofields = RecordSeek("Site_Visits", "ID", sID, "*", "Long")

        Dim orecord As DataRow
        orecord = ofields.Tables(0).Rows(0)
        ' DBNull.ToString gives "", and Val("") is 0, so null numeric columns load as 0.
        ' Val("12.7") gives 12.7, which CLng rounds to 13.
        Me._ID = CLng(Val(orecord.Item("ID").ToString))
        Me._PortfolioID = CLng(Val(orecord.Item("PortfolioID").ToString))
        Me._PortfolioName = orecord.Item("PortfolioName").ToString
        Me._WorkstreamID = CLng(Val(orecord.Item("WorkstreamID").ToString))
        Me._WorkstreamName = orecord.Item("WorkstreamName").ToString
        Me._ProjectID = CLng(Val(orecord.Item("ProjectID").ToString))
        Me._ProjectName = orecord.Item("ProjectName").ToString

        ' A DBNull or empty column gives "" here, and that is stored as Nothing (no date).
        If orecord.Item("ReportingDate").ToString = "" Then
            Me._ReportingDate = Nothing
        Else
            Me._ReportingDate = IIf(IsDate(orecord.Item("ReportingDate")), CDate(orecord.Item("ReportingDate")), Nothing)
        End If

        If orecord.Item("DateVisited").ToString = "" Then
            Me._DateVisited = Nothing
        Else
            Me._DateVisited = IIf(IsDate(orecord.Item("DateVisited")), CDate(orecord.Item("DateVisited")), Nothing)
        End If

        Me._Title = orecord.Item("Title").ToString
        Me._Findings = orecord.Item("Findings").ToString
        Me._UndertakenBy = orecord.Item("UndertakenBy").ToString

        ' Marking the object as existing makes the next Save run an UPDATE.
        Me._IsNew = False
        ofields.Dispose()

    End Sub


    ' Read single record functions   
    Public Shared Function IDByID(ByVal ID As Long) As String
        ' In each IDBy… lookup the last argument names the type of the column being searched, and
        ' ";" is passed as the delimiter for the returned string. For example, IDByPortfolioName
        ' searches PortfolioName as "String".
        Return (RecordReadToMv("Site_Visits", "ID", ID.ToString, "ID", ";", "Long"))
    End Function
    Public Shared Function IDByPortfolioID(ByVal PortfolioID As Long) As String
        Return (RecordReadToMv("Site_Visits", "PortfolioID", PortfolioID.ToString, "ID", ";", "Long"))
    End Function
    Public Shared Function IDByPortfolioName(ByVal PortfolioName As String) As String
        Return (RecordReadToMv("Site_Visits", "PortfolioName", PortfolioName.ToString, "ID", ";", "String"))
    End Function
    Public Shared Function IDByWorkstreamID(ByVal WorkstreamID As Long) As String
        Return (RecordReadToMv("Site_Visits", "WorkstreamID", WorkstreamID.ToString, "ID", ";", "Long"))
    End Function
    Public Shared Function IDByWorkstreamName(ByVal WorkstreamName As String) As String
        Return (RecordReadToMv("Site_Visits", "WorkstreamName", WorkstreamName.ToString, "ID", ";", "String"))
    End Function
    Public Shared Function IDByProjectID(ByVal ProjectID As Long) As String
        Return (RecordReadToMv("Site_Visits", "ProjectID", ProjectID.ToString, "ID", ";", "Long"))
    End Function
    Public Shared Function IDByProjectName(ByVal ProjectName As String) As String
        Return (RecordReadToMv("Site_Visits", "ProjectName", ProjectName.ToString, "ID", ";", "String"))
    End Function
    Public Shared Function IDByReportingDate(ByVal ReportingDate As Date) As String
        ' The date is passed as text made by Date.ToString, so its format follows the current
        ' culture.
        Return (RecordReadToMv("Site_Visits", "ReportingDate", ReportingDate.ToString, "ID", ";", "Date"))
    End Function
    Public Shared Function IDByDateVisited(ByVal DateVisited As Date) As String
        Return (RecordReadToMv("Site_Visits", "DateVisited", DateVisited.ToString, "ID", ";", "Date"))
    End Function
    Public Shared Function IDByTitle(ByVal Title As String) As String
        Return (RecordReadToMv("Site_Visits", "Title", Title.ToString, "ID", ";", "String"))
    End Function
    Public Shared Function IDByFindings(ByVal Findings As String) As String
        Return (RecordReadToMv("Site_Visits", "Findings", Findings.ToString, "ID", ";", "String"))
    End Function
    Public Shared Function IDByUndertakenBy(ByVal UndertakenBy As String) As String
        Return (RecordReadToMv("Site_Visits", "UndertakenBy", UndertakenBy.ToString, "ID", ";", "String"))
    End Function
    ''' <summary>
    ''' String overload of IDByID, which passes the ID text through without converting it.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As String) As String
        Return (RecordReadToMv("Site_Visits", "ID", ID, "ID", ";", "Long"))
    End Function
    ''' <summary>
    ''' Each …ByID reader passes "Long" because the column searched is always ID, even when the
    ''' field returned is text or a date, as in PortfolioNameByID or ReportingDateByID.
    ''' </summary>
    Public Shared Function PortfolioIDByID(ByVal ID As String) As String
        Return (RecordReadToMv("Site_Visits", "ID", ID, "PortfolioID", ";", "Long"))
    End Function
    Public Shared Function PortfolioNameByID(ByVal ID As String) As String
        Return (RecordReadToMv("Site_Visits", "ID", ID, "PortfolioName", ";", "Long"))
    End Function
    Public Shared Function WorkstreamIDByID(ByVal ID As String) As String
        Return (RecordReadToMv("Site_Visits", "ID", ID, "WorkstreamID", ";", "Long"))
    End Function
    Public Shared Function WorkstreamNameByID(ByVal ID As String) As String
        Return (RecordReadToMv("Site_Visits", "ID", ID, "WorkstreamName", ";", "Long"))
    End Function
    Public Shared Function ProjectIDByID(ByVal ID As String) As String
        Return (RecordReadToMv("Site_Visits", "ID", ID, "ProjectID", ";", "Long"))
    End Function
    Public Shared Function ProjectNameByID(ByVal ID As String) As String
        Return (RecordReadToMv("Site_Visits", "ID", ID, "ProjectName", ";", "Long"))
    End Function
    Public Shared Function ReportingDateByID(ByVal ID As String) As String
        Return (RecordReadToMv("Site_Visits", "ID", ID, "ReportingDate", ";", "Long"))
    End Function
    Public Shared Function DateVisitedByID(ByVal ID As String) As String
        Return (RecordReadToMv("Site_Visits", "ID", ID, "DateVisited", ";", "Long"))
    End Function
    Public Shared Function TitleByID(ByVal ID As String) As String
        Return (RecordReadToMv("Site_Visits", "ID", ID, "Title", ";", "Long"))
    End Function
    Public Shared Function FindingsByID(ByVal ID As String) As String
        Return (RecordReadToMv("Site_Visits", "ID", ID, "Findings", ";", "Long"))
    End Function
    Public Shared Function UndertakenByByID(ByVal ID As String) As String
        Return (RecordReadToMv("Site_Visits", "ID", ID, "UndertakenBy", ";", "Long"))
    End Function


    ' Distinct Field List   
    Public Shared Function IDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        ' In each …List function, the column name and "{0}" format are fixed, and bAddNone,
        ' bIsDate and FldDelim are passed straight to TableDistinctList.
        Dim orecords As List(Of String)
        orecords = TableDistinctList("Site_Visits", "ID", "{0}", bAddNone, bIsDate, FldDelim)
        Return (orecords)
    End Function

    Public Shared Function PortfolioIDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Dim orecords As List(Of String)
        orecords = TableDistinctList("Site_Visits", "PortfolioID", "{0}", bAddNone, bIsDate, FldDelim)
        Return (orecords)
    End Function

    Public Shared Function PortfolioNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Dim orecords As List(Of String)
        orecords = TableDistinctList("Site_Visits", "PortfolioName", "{0}", bAddNone, bIsDate, FldDelim)
        Return (orecords)
    End Function

    Public Shared Function WorkstreamIDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Dim orecords As List(Of String)
        orecords = TableDistinctList("Site_Visits", "WorkstreamID", "{0}", bAddNone, bIsDate, FldDelim)
        Return (orecords)
    End Function

    Public Shared Function WorkstreamNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Dim orecords As List(Of String)
        orecords = TableDistinctList("Site_Visits", "WorkstreamName", "{0}", bAddNone, bIsDate, FldDelim)
        Return (orecords)
    End Function

    Public Shared Function ProjectIDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Dim orecords As List(Of String)
        orecords = TableDistinctList("Site_Visits", "ProjectID", "{0}", bAddNone, bIsDate, FldDelim)
        Return (orecords)
    End Function

    Public Shared Function ProjectNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Dim orecords As List(Of String)
        orecords = TableDistinctList("Site_Visits", "ProjectName", "{0}", bAddNone, bIsDate, FldDelim)
        Return (orecords)
    End Function

    Public Shared Function ReportingDateList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Dim orecords As List(Of String)
        orecords = TableDistinctList("Site_Visits", "ReportingDate", "{0}", bAddNone, bIsDate, FldDelim)
        Return (orecords)
    End Function

    Public Shared Function DateVisitedList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Dim orecords As List(Of String)
        orecords = TableDistinctList("Site_Visits", "DateVisited", "{0}", bAddNone, bIsDate, FldDelim)
        Return (orecords)
    End Function

    Public Shared Function TitleList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Dim orecords As List(Of String)
        orecords = TableDistinctList("Site_Visits", "Title", "{0}", bAddNone, bIsDate, FldDelim)
        Return (orecords)
    End Function

    Public Shared Function FindingsList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Dim orecords As List(Of String)
        orecords = TableDistinctList("Site_Visits", "Findings", "{0}", bAddNone, bIsDate, FldDelim)
        Return (orecords)
    End Function

    Public Shared Function UndertakenByList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Dim orecords As List(Of String)
        orecords = TableDistinctList("Site_Visits", "UndertakenBy", "{0}", bAddNone, bIsDate, FldDelim)
        Return (orecords)
    End Function


    ''' <summary>
    ''' Replaces all rows tagged with SourceFile with one new row per non-blank line of FileData.
    ''' Lines must be separated by CR LF, because text split only by LF stays as one line.
    ''' </summary>
    Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)

        ' - Comma separated.
        ' - No blank lines.

        Dim SQL As String
        Dim Lines() As String
        Dim Line As String
        Dim Flds() As String
        Dim i As Integer
        Dim iNo As Integer
        Dim myCommand As New SqlCeCommand

        ' Removing this file's earlier rows first makes a repeated import replace its rows instead
        ' of adding to them.
        DeleteForFile(SourceFile)

        ' Iterate through the lines of the file.
        Lines = Split(FileData, vbCrLf)
        For iNo = LBound(Lines) To UBound(Lines)
            ' Imported data.
            Line = Lines(iNo).Trim
            ' Blank or whitespace-only lines produce no row.
            If Len(Line) = 0 Then
                ' Blank line.
            Else
                ' Break the line into fields.
                Flds = Split(Line, ",")
                ' Resizing to 12 slots fills missing trailing fields with Nothing, and the & ""
                ' below turns Nothing into "". For example, "1,North,2" fills slots 0–2, leaves
                ' the names empty and the dates DBNull. Fields after the twelfth are dropped, and
                ' slot 11 is never read.
                ReDim Preserve Flds(0 To 11)
                ' Slot 0 always exists, because Split of a non-empty line returns at least one
                ' element. All text values are stored upper-cased.
                Dim SQL_PortfolioID As String = Flds(0).Trim().ToUpper()
                Dim SQL_PortfolioName As String = (Flds(1) & "").Trim().ToUpper()
                Dim SQL_WorkstreamID As String = (Flds(2) & "").Trim().ToUpper()
                Dim SQL_WorkstreamName As String = (Flds(3) & "").Trim().ToUpper()
                Dim SQL_ProjectID As String = (Flds(4) & "").Trim().ToUpper()
                Dim SQL_ProjectName As String = (Flds(5) & "").Trim().ToUpper()
                Dim SQL_ReportingDate As String = (Flds(6) & "").Trim().ToUpper()
                Dim SQL_DateVisited As String = (Flds(7) & "").Trim().ToUpper()
                Dim SQL_Title As String = (Flds(8) & "").Trim().ToUpper()
                Dim SQL_Findings As String = (Flds(9) & "").Trim().ToUpper()
                Dim SQL_UndertakenBy As String = (Flds(10) & "").Trim().ToUpper()

                ' The next ID is one more than the current TableMaxValue for ID. It is read again
                ' for each line, after the previous line's insert has run, so the lines get
                ' successive IDs.
                i = CInt(Val(TableMaxValue("Site_Visits", "ID", "") + 1))
                SQL = "INSERT INTO Site_Visits (ID,PortfolioID,PortfolioName,WorkstreamID,WorkstreamName,ProjectID,ProjectName,ReportingDate,DateVisited,Title,Findings,UndertakenBy,SourceFile) " & _
                      "VALUES " & _
                      "(@ID,@PortfolioID,@PortfolioName,@WorkstreamID,@WorkstreamName,@ProjectID,@ProjectName,@ReportingDate,@DateVisited,@Title,@Findings,@UndertakenBy,@SourceFile)"

                myCommand = OpenCommand(SQL)

                With myCommand
                    .Parameters.Clear()
                    .Parameters.AddWithValue("@ID", i)
                    ' Val keeps only the leading number, so "12abc" becomes 12 and empty or
                    ' non-numeric text becomes 0.
                    .Parameters.AddWithValue("@PortfolioID", Val(SQL_PortfolioID))
                    .Parameters.AddWithValue("@PortfolioName", SQL_PortfolioName)
                    .Parameters.AddWithValue("@WorkstreamID", Val(SQL_WorkstreamID))
                    .Parameters.AddWithValue("@WorkstreamName", SQL_WorkstreamName)
                    .Parameters.AddWithValue("@ProjectID", Val(SQL_ProjectID))
                    .Parameters.AddWithValue("@ProjectName", SQL_ProjectName)
                    ' An empty date field becomes DBNull. Otherwise the text is converted with
                    ' CDate only when IsDate accepts it, and an unparseable date is also stored as
                    ' DBNull. The If operator evaluates only the branch it picks.
                    If Len(SQL_ReportingDate) = 0 Then
                        .Parameters.AddWithValue("@ReportingDate", DBNull.Value)
                    Else
                        .Parameters.AddWithValue("@ReportingDate", If(IsDate(SQL_ReportingDate), CObj(CDate(SQL_ReportingDate)), DBNull.Value))
                    End If
                    If Len(SQL_DateVisited) = 0 Then
                        .Parameters.AddWithValue("@DateVisited", DBNull.Value)
                    Else
                        .Parameters.AddWithValue("@DateVisited", If(IsDate(SQL_DateVisited), CObj(CDate(SQL_DateVisited)), DBNull.Value))
                    End If
                    .Parameters.AddWithValue("@Title", SQL_Title)
                    .Parameters.AddWithValue("@Findings", SQL_Findings)
                    .Parameters.AddWithValue("@UndertakenBy", SQL_UndertakenBy)
                    .Parameters.AddWithValue("@SourceFile", SourceFile)
                    .ExecuteNonQuery()
                    ' The connection is closed after each line's insert, and the next line opens a
                    ' new command.
                    Connection.Close()
                End With
            End If
        Next iNo

    End Sub


    ' Save, using the method based on the class property settings 
    Public Sub Save()

        Dim sSQL As String
        Dim myCommand As New SqlCeCommand
        Dim iNo, jNo, kNo As Integer
        Dim sField As String
        Dim sValues As String
        Dim sFld() As String

        Dim sTable As String = "Site_Visits"
        Dim sKeyName As String = "ID"
        ' -1 is the sentinel for "assign the next ID". It forces an INSERT whatever IsNew says.
        ' For example, if TableMaxValue returns 41, the record is saved as 42.
        If Me._ID = -1 Then
            Me._ID = CLng(TableMaxValue(sTable, sKeyName, "") + 1)
            Me._IsNew = True
        End If

        If Me._FieldsToUpdate = "*" Then
            ' "*" is expanded into the real column list and written back, so later Saves on this
            ' object reuse that list.
            Me._FieldsToUpdate = Table_FieldNames(sTable, False, ",")
        End If

        sValues = MvPrefixBy(Me._FieldsToUpdate, "@", ",")

        If Me._IsNew Then
            ' INSERT or UPDATE is chosen only from IsNew. The UPDATE is keyed on ID, so ID must
            ' hold the target row's key.
            sSQL = BuildInsertCommand(sTable, Me._FieldsToUpdate, ",")
        Else
            sSQL = BuildUpdateCommand(sTable, Me._FieldsToUpdate, "ID", ",")
        End If

        myCommand = OpenCommand(sSQL)

        ' Each name in FieldsToUpdate becomes a parameter "@" + name, which has to match the
        ' placeholders that the Build…Command call produced from the same list.
        sFld = Split(Me._FieldsToUpdate, ",")
        jNo = UBound(sFld)

        With myCommand
            .Parameters.Clear()
            For iNo = 0 To jNo
                sField = sFld(iNo).ToString
                ' A positive MvSearch result is taken to mean that the field is listed in
                ' DateFields. With the default DateFields, both ReportingDate and DateVisited take
                ' the date branch.
                kNo = MvSearch(Me._DateFields, sField, ",")
                ' Is the field date type?
                If kNo > 0 Then
                    ' Yes.
                    If Len(sField) = 0 Then
                        .Parameters.AddWithValue("@" & sField, DBNull.Value)
                    Else
                        ' A date property holding Nothing fails IsDate, so DBNull is sent for it.
                        ' Other values are converted with CDate.
                        .Parameters.AddWithValue("@" & sField, IIf(IsDate(PropertyGet(Me, sField)), CDate(PropertyGet(Me, sField)), DBNull.Value))
                    End If
                Else
                    ' No.
                    .Parameters.AddWithValue("@" & sField, PropertyGet(Me, sField))
                End If
            Next iNo
            .ExecuteNonQuery()
            Connection.Close()
        End With
        myCommand.Dispose()

    End Sub


    ' Save, using a simpler method.
    Public Sub SaveOriginal()

        Dim sSQL As String
        Dim myCommand As New SqlCeCommand

        ' Same -1 sentinel rule as in Save: a new ID is taken from TableMaxValue plus one, and the
        ' record is inserted.
        If Me._ID = -1 Then
            Me._ID = CLng(TableMaxValue("Site_Visits", "ID", "") + 1)
            Me._IsNew = True
        End If

        If Me._IsNew Then
            sSQL = "INSERT INTO Site_Visits (ID,PortfolioID,PortfolioName,WorkstreamID,WorkstreamName,ProjectID,ProjectName,ReportingDate,DateVisited,Title,Findings,UndertakenBy) " & _
                   "VALUES " & _
                   "(@ID,@PortfolioID,@PortfolioName,@WorkstreamID,@WorkstreamName,@ProjectID,@ProjectName,@ReportingDate,@DateVisited,@Title,@Findings,@UndertakenBy)"
        Else
            ' ID is both set and used in the WHERE clause from the same @ID value, so the key
            ' itself never changes.
            sSQL = "UPDATE Site_Visits " & _
                   "SET ID = @ID, PortfolioID = @PortfolioID, PortfolioName = @PortfolioName, WorkstreamID = @WorkstreamID, " & _
                   "WorkstreamName = @WorkstreamName, ProjectID = @ProjectID, ProjectName = @ProjectName, " & _
                   "ReportingDate = @ReportingDate, DateVisited = @DateVisited, " & _
                   "Title = @Title, Findings = @Findings, UndertakenBy = @UndertakenBy " & _
                   "WHERE ID = @ID"
        End If

        myCommand = OpenCommand(sSQL)

        With myCommand
            .Parameters.Clear()
            ' Val converts the numeric fields to Double before they are bound.
            .Parameters.AddWithValue("@ID", Val(Me._ID))
            .Parameters.AddWithValue("@PortfolioID", Val(Me._PortfolioID))
            .Parameters.AddWithValue("@PortfolioName", Me._PortfolioName)
            .Parameters.AddWithValue("@WorkstreamID", Val(Me._WorkstreamID))
            .Parameters.AddWithValue("@WorkstreamName", Me._WorkstreamName)
            .Parameters.AddWithValue("@ProjectID", Val(Me._ProjectID))
            .Parameters.AddWithValue("@ProjectName", Me._ProjectName)
            ' Is Nothing on a Nullable date is true when it has no value, and that case is bound
            ' as DBNull.
            If Me._ReportingDate Is Nothing Then
                .Parameters.AddWithValue("@ReportingDate", DBNull.Value)
            Else
                .Parameters.AddWithValue("@ReportingDate", IIf(IsDate(Me._ReportingDate), CDate(Me._ReportingDate), DBNull.Value))
            End If
            If Me._DateVisited Is Nothing Then
                .Parameters.AddWithValue("@DateVisited", DBNull.Value)
            Else
                .Parameters.AddWithValue("@DateVisited", IIf(IsDate(Me._DateVisited), CDate(Me._DateVisited), DBNull.Value))
            End If
            .Parameters.AddWithValue("@Title", Me._Title)
            .Parameters.AddWithValue("@Findings", Me._Findings)
            .Parameters.AddWithValue("@UndertakenBy", Me._UndertakenBy)
            .ExecuteNonQuery()
            Connection.Close()
        End With
        myCommand.Dispose()

    End Sub


    ''' <summary>
    ''' Resets the shared grid settings with Clear, sets the table, layout and behaviour options,
    ''' adds the columns, applies an optional search filter and an order, then builds the select
    ''' command and loads the data with Update.
    ''' </summary>
    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, ByVal SearchField As String, ByVal SearchFor As String)

        Clear(grdViews, "", "")
        ' Basic parameters.

        TableName = "Site_Visits"
        DataKeyNames = "ID"
        ' Each page shows 21 rows, and IsDatabasePaging is False.
        PageSize = 21
        AllowPaging = True
        AllowSorting = True
        LoadMask = False

        ' Layout.

        Kimmo.clsFineUI.Grid.Title = "Site Visits"
        ShowBorder = False
        ShowHeader = False
        EnableRowNumber = False

        ' Behaviour 

        AutoHeight = True
        AutoPostBack = False
        EnableCheckBoxSelect = True
        AutoWidth = True
        EnableAlternateRowColor = True
        EnableCollapse = True
        EnableMouseOverColor = True
        EnableMultiSelect = True

        ' For advanced usage.

        EnableViewState = True
        EnableAjax = True
        ColumnLines = True
        ToolTipField = "Title"
        IsDatabasePaging = False

        ' Newer parameters.

        ShowGridHeader = True
        EnableHeaderMenu = True
        EnableColumnHide = True

        ' Adds fields on the Grid control.

        AddColumn("ID", "ID", "{0}", "", "", False, "90", TextAlign.Left, False)
        AddColumn("PortfolioName", "Portfolio", "{0}", "", "", False, "90", TextAlign.Left, False)
        AddColumn("WorkstreamName", "Workstream", "{0}", "", "", False, "90", TextAlign.Left, False)
        AddColumn("ProjectName", "Project", "{0}", "", "", False, "90", TextAlign.Left, False)
        ' Both date columns are displayed day first, as dd/MM/yyyy.
        AddColumn("ReportingDate", "Reporting Date", "{0:dd/MM/yyyy}", "", "", False, "90", TextAlign.Left, False)
        AddColumn("DateVisited", "Date Visited", "{0:dd/MM/yyyy}", "", "", False, "90", TextAlign.Left, False)
        AddColumn("Title", "Title", "{0}", "", "", False, "90", TextAlign.Left, False)
        AddColumn("UndertakenBy", "Undertaken By", "{0}", "", "", False, "90", TextAlign.Left, False)


        ' Adds control's column.

        AddEditCloneDelete()
        AddLikeComment()

        ' A filter is applied only when both the field and the search text are non-empty.
        ' Otherwise all rows are listed.
        If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
            ' Filtered search.
            Dim sColumn As String = ""
            ' SearchField is matched, ignoring case and surrounding spaces, against the table's
            ' real field names, so only an existing column name is put into the filter. An unknown
            ' name leaves the grid unfiltered.
            For Each sName As String In Split(Table_FieldNames("Site_Visits", False, ","), ",")
                If String.Equals(sName.Trim(), SearchField, StringComparison.OrdinalIgnoreCase) Then
                    sColumn = sName.Trim()
                    Exit For
                End If
            Next
            If Len(sColumn) > 0 Then
                ' Single quotes in the search text are doubled inside the LIKE string. For
                ' example, field "title" with text "O'Brien" gives: Title like '%O''Brien%'.
                Filter = sColumn & " like '%" & Replace(SearchFor, "'", "''") & "%'"
            End If
        End If

        ' Filter and OrderBy are both assigned before BuildSelectCommand and Update run.
        OrderBy = "Title"

        ' Make a command and update with data.

        BuildSelectCommand()

        UseSQLCompact = True
        Update(Nothing)

    End Sub

End Class
