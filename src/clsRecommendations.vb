' Maps rows of the Recommendations table in a SQL Server Compact database onto an object with one
' property per column, and adds shared helpers for that table. An instance is filled by Read,
' which clears IsNew, and is written back by Save, which inserts when IsNew is True and updates by
' ID otherwise; setting ID to -1 first makes either save method take a new key from the current
' maximum ID plus one. Shared methods delete rows by ID or by source file, count rows, read one
' column by another, list distinct column values, and import comma-separated text. Import first
' replaces any rows loaded earlier from the same source file. ShowGrid sets up and fills a FineUI
' grid over the table, and both writers close the shared Connection after each command.
Imports System.Data
Imports System.Data.SqlServerCe
Imports System.Collections.Generic
Imports Kimmo
Imports Kimmo.SQLCompact

''' <summary>
''' The only constructor sets IsNew, so an instance stays new until Read succeeds on it.
''' </summary>
Public Class clsRecommendations

    ''' <summary>
    ''' Save and SaveOriginal treat only -1 as a request for a fresh key, so a new object that keeps
    ''' the default 0 is inserted with ID 0 unless the caller sets ID.
    ''' </summary>
    Property ID As Long = 0
    Property PortfolioID As Long = 0
    Property PortfolioName As String = ""
    Property WorkstreamID As Long = 0
    Property WorkstreamName As String = ""
    Property ProjectID As Long = 0
    Property ProjectName As String = ""
    ''' <summary>
    ''' Nullable so Read can leave Nothing when the column is empty, and the save methods can then
    ''' send DBNull.
    ''' </summary>
    Property ReportingDate As Date?
    Property Title As String = ""
    Property Recommendation As String = ""
    Property RecommendedBy As String = ""
    Property DateRecommended As Date?

    ''' <summary>
    ''' Chooses between the INSERT and UPDATE statements in both save methods; the constructor sets
    ''' it True and Read sets it False.
    ''' </summary>
    Property IsNew As Boolean = False
    ''' <summary>
    ''' A comma-separated list of column names; "*" stands for every column and is swapped for the
    ''' table's real field list on the first Save. Each name must also be a property name, because
    ''' Save reads values by name through clsDL.PropertyGet.
    ''' </summary>
    Property FieldsToUpdate As String = "*"
    ''' <summary>
    ''' Save looks each field up in this comma list; a field found here is sent as a date or as
    ''' DBNull rather than as its raw property value.
    ''' </summary>
    Property DateFields As String = "ReportingDate,DateRecommended"

    Public Sub New()
        IsNew = True
    End Sub

    ''' <summary>
    ''' Runs one DELETE per entry in list order. An entry that CInt cannot convert throws and stops
    ''' the loop, but rows already deleted stay deleted; an empty list does nothing, and the list
    ''' itself is not changed.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))

        Dim sID As String
        Dim sSQL As String

        ' Delete the selected records
        For i As Integer = 0 To Records.Count - 1
            sID = Records.Item(i).ToString
            ' CInt turns the text into an Integer before it is joined into the SQL, so only a
            ' number reaches the statement; for example "7" gives "where ID = 7", and "2.5" rounds
            ' to 2. Text beyond the Integer range throws an OverflowException, even though ID is a
            ' Long property.
            sSQL = "delete from Recommendations where ID = " & CInt(sID)
            RunQuery(sSQL, True)
        Next

    End Sub

    ''' <summary>
    ''' Single-row form of Delete, with the same CInt conversion and the same exceptions on
    ''' non-numeric or out-of-range text.
    ''' </summary>
    Public Shared Sub DeleteByID(ByVal StrID As String)

        Dim sSQL As String

        sSQL = "delete from Recommendations where ID = " & CInt(StrID)
        RunQuery(sSQL, True)

    End Sub

    ''' <summary>
    ''' Matches the SourceFile column exactly; single quotes are doubled so the value stays one
    ''' literal, so a'b.csv becomes 'a''b.csv'.
    ''' </summary>
    Public Shared Sub DeleteForFile(ByVal StrID As String)

        Dim sSQL As String

        sSQL = "delete from [Recommendations] where SourceFile = '" & Replace(StrID, "'", "''") & "';"
        RunQuery(sSQL, True)

    End Sub

    ''' <summary>
    ''' count(ID) is an aggregate with no GROUP BY, so it always yields one row and Rows(0) exists
    ''' even when the table is empty (the result is then 0).
    ''' </summary>
    Public Shared Function Count() As Integer

        Dim DS As New DataSet
        Dim iCount As Integer
        Dim sSQL As String

        sSQL = "select count(ID) as Records from [Recommendations]"
        DS = OpenDataSet(sSQL)
        iCount = CInt(DS.Tables(0).Rows(0).Item("Records"))
        DS.Dispose()

        Return iCount

    End Function

    ''' <summary>
    ''' Any exception raised during the lookup is turned into False, so a caller cannot tell a
    ''' missing row from a failed query.
    ''' </summary>
    Public Shared Function Exists(ByVal sID As String) As Boolean

        ' Check to see if an Recommendations record exists

        Try
            Exists = RecordExists("Recommendations", "ID", sID, "Long")
        Catch ex As Exception
            Exists = False
        End Try

    End Function

    ''' <summary>
    ''' A matching row must exist: if RecordSeek returns no rows, Rows(0) throws. Calling Exists
    ''' first avoids this.
    ''' </summary>
    Public Sub Read(ByVal sID As String)

        Dim DS As DataSet = New DataSet
        Dim DR As DataRow

        DS = RecordSeek("Recommendations", "ID", sID, "*", "Long")
        DR = DS.Tables(0).Rows(0)

        ' A NULL column gives "" from ToString, and Val("") is 0, so missing numeric values load
        ' as 0; Val also keeps only a leading number, so "12abc" gives 12.
        ID = Val(DR.Item("ID").ToString)
        PortfolioID = Val(DR.Item("PortfolioID").ToString)
        PortfolioName = DR.Item("PortfolioName").ToString
        WorkstreamID = Val(DR.Item("WorkstreamID").ToString)
        WorkstreamName = DR.Item("WorkstreamName").ToString
        ProjectID = Val(DR.Item("ProjectID").ToString)
        ProjectName = DR.Item("ProjectName").ToString
        ' DBNull converts to "", so an empty date column leaves the property as Nothing instead of
        ' reaching CDate.
        If DR.Item("ReportingDate").ToString = "" Then
            ReportingDate = Nothing
        Else
            ReportingDate = IIf(IsDate(DR.Item("ReportingDate")), CDate(DR.Item("ReportingDate")), Nothing)
        End If
        Title = DR.Item("Title").ToString
        Recommendation = DR.Item("Recommendation").ToString
        RecommendedBy = DR.Item("RecommendedBy").ToString
        If DR.Item("DateRecommended").ToString = "" Then
            DateRecommended = Nothing
        Else
            DateRecommended = IIf(IsDate(DR.Item("DateRecommended")), CDate(DR.Item("DateRecommended")), Nothing)
        End If
        ' Marks the loaded record as existing, so a later Save issues an UPDATE keyed by ID.
        IsNew = False

        DS.Dispose()

    End Sub

    ''' <summary>
    ''' Lookups by one column: the first column name is the column searched, "ID" is the column
    ''' returned, ";" is the delimiter handed to RecordReadToMv, and the last argument names the
    ''' type of the search value.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As Long) As String
        Return RecordReadToMv("Recommendations", "ID", ID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByPortfolioID(ByVal PortfolioID As Long) As String
        Return RecordReadToMv("Recommendations", "PortfolioID", PortfolioID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByPortfolioName(ByVal PortfolioName As String) As String
        Return RecordReadToMv("Recommendations", "PortfolioName", PortfolioName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByWorkstreamID(ByVal WorkstreamID As Long) As String
        Return RecordReadToMv("Recommendations", "WorkstreamID", WorkstreamID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByWorkstreamName(ByVal WorkstreamName As String) As String
        Return RecordReadToMv("Recommendations", "WorkstreamName", WorkstreamName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByProjectID(ByVal ProjectID As Long) As String
        Return RecordReadToMv("Recommendations", "ProjectID", ProjectID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByProjectName(ByVal ProjectName As String) As String
        Return RecordReadToMv("Recommendations", "ProjectName", ProjectName.ToString, "ID", ";", "String")
    End Function

    ''' <summary>
    ''' The Date is turned into text with ToString, so the search text follows the current culture's
    ''' date format.
    ''' </summary>
    Public Shared Function IDByReportingDate(ByVal ReportingDate As Date) As String
        Return RecordReadToMv("Recommendations", "ReportingDate", ReportingDate.ToString, "ID", ";", "Date")
    End Function

    Public Shared Function IDByTitle(ByVal Title As String) As String
        Return RecordReadToMv("Recommendations", "Title", Title.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByRecommendation(ByVal Recommendation As String) As String
        Return RecordReadToMv("Recommendations", "Recommendation", Recommendation.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByRecommendedBy(ByVal RecommendedBy As String) As String
        Return RecordReadToMv("Recommendations", "RecommendedBy", RecommendedBy.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByDateRecommended(ByVal DateRecommended As Date) As String
        Return RecordReadToMv("Recommendations", "DateRecommended", DateRecommended.ToString, "ID", ";", "Date")
    End Function

    ''' <summary>
    ''' String overload of IDByID. In the ...ByID family below, the search is always on ID, so the
    ''' type tag stays "Long" even when the returned column is a name or a date.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As String) As String
        Return RecordReadToMv("Recommendations", "ID", ID, "ID", ";", "Long")
    End Function

    Public Shared Function PortfolioIDByID(ByVal ID As String) As String
        Return RecordReadToMv("Recommendations", "ID", ID, "PortfolioID", ";", "Long")
    End Function

    Public Shared Function PortfolioNameByID(ByVal ID As String) As String
        Return RecordReadToMv("Recommendations", "ID", ID, "PortfolioName", ";", "Long")
    End Function

    Public Shared Function WorkstreamIDByID(ByVal ID As String) As String
        Return RecordReadToMv("Recommendations", "ID", ID, "WorkstreamID", ";", "Long")
    End Function

    Public Shared Function WorkstreamNameByID(ByVal ID As String) As String
        Return RecordReadToMv("Recommendations", "ID", ID, "WorkstreamName", ";", "Long")
    End Function

    Public Shared Function ProjectIDByID(ByVal ID As String) As String
        Return RecordReadToMv("Recommendations", "ID", ID, "ProjectID", ";", "Long")
    End Function

    Public Shared Function ProjectNameByID(ByVal ID As String) As String
        Return RecordReadToMv("Recommendations", "ID", ID, "ProjectName", ";", "Long")
    End Function

    ''' <summary>
    ''' Returns the date as text, as the other ...ByID functions do, not as a Date.
    ''' </summary>
    Public Shared Function ReportingDateByID(ByVal ID As String) As String
        Return RecordReadToMv("Recommendations", "ID", ID, "ReportingDate", ";", "Long")
    End Function

    Public Shared Function TitleByID(ByVal ID As String) As String
        Return RecordReadToMv("Recommendations", "ID", ID, "Title", ";", "Long")
    End Function

    Public Shared Function RecommendationByID(ByVal ID As String) As String
        Return RecordReadToMv("Recommendations", "ID", ID, "Recommendation", ";", "Long")
    End Function

    Public Shared Function RecommendedByByID(ByVal ID As String) As String
        Return RecordReadToMv("Recommendations", "ID", ID, "RecommendedBy", ";", "Long")
    End Function

    Public Shared Function DateRecommendedByID(ByVal ID As String) As String
        Return RecordReadToMv("Recommendations", "ID", ID, "DateRecommended", ";", "Long")
    End Function

    ''' <summary>
    ''' Distinct-value lists: each passes its column, the "{0}" format, and the three optional
    ''' arguments through to TableDistinctList unchanged.
    ''' </summary>
    Public Shared Function IDList(Optional ByVal bAddNone As Boolean = False _
                                           , Optional ByVal bIsDate As Boolean = False _
                                           , Optional ByVal FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Recommendations", "ID", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function PortfolioIDList(Optional ByVal bAddNone As Boolean = False _
                                           , Optional ByVal bIsDate As Boolean = False _
                                           , Optional ByVal FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Recommendations", "PortfolioID", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function PortfolioNameList(Optional ByVal bAddNone As Boolean = False _
                                           , Optional ByVal bIsDate As Boolean = False _
                                           , Optional ByVal FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Recommendations", "PortfolioName", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function WorkstreamIDList(Optional ByVal bAddNone As Boolean = False _
                                           , Optional ByVal bIsDate As Boolean = False _
                                           , Optional ByVal FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Recommendations", "WorkstreamID", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function WorkstreamNameList(Optional ByVal bAddNone As Boolean = False _
                                           , Optional ByVal bIsDate As Boolean = False _
                                           , Optional ByVal FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Recommendations", "WorkstreamName", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function ProjectIDList(Optional ByVal bAddNone As Boolean = False _
                                           , Optional ByVal bIsDate As Boolean = False _
                                           , Optional ByVal FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Recommendations", "ProjectID", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function ProjectNameList(Optional ByVal bAddNone As Boolean = False _
                                           , Optional ByVal bIsDate As Boolean = False _
                                           , Optional ByVal FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Recommendations", "ProjectName", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    ''' <summary>
    ''' bIsDate keeps its False default here even though this is a date column; the caller decides
    ''' whether to set it.
    ''' </summary>
    Public Shared Function ReportingDateList(Optional ByVal bAddNone As Boolean = False _
                                           , Optional ByVal bIsDate As Boolean = False _
                                           , Optional ByVal FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Recommendations", "ReportingDate", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function TitleList(Optional ByVal bAddNone As Boolean = False _
                                           , Optional ByVal bIsDate As Boolean = False _
                                           , Optional ByVal FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Recommendations", "Title", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function RecommendationList(Optional ByVal bAddNone As Boolean = False _
                                           , Optional ByVal bIsDate As Boolean = False _
                                           , Optional ByVal FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Recommendations", "Recommendation", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function RecommendedByList(Optional ByVal bAddNone As Boolean = False _
                                           , Optional ByVal bIsDate As Boolean = False _
                                           , Optional ByVal FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Recommendations", "RecommendedBy", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    ''' <summary>
    ''' Same as ReportingDateList: the date flag is left to the caller.
    ''' </summary>
    Public Shared Function DateRecommendedList(Optional ByVal bAddNone As Boolean = False _
                                           , Optional ByVal bIsDate As Boolean = False _
                                           , Optional ByVal FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Recommendations", "DateRecommended", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    ''' <summary>
    ''' The whole text is processed line by line; each non-blank line becomes one new row tagged
    ''' with SourceFile.
    ''' </summary>
    Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)

        Dim cmdImporter As SqlCeCommand = New SqlCeCommand
        Dim FileLine As String
        Dim FileLines() As String
        Dim Flds() As String
        Dim LBnd As Integer
        Dim UBnd As Integer
        Dim LineNo As Integer
        Dim ID As Integer
        Dim SQLText As String
        Dim PortfolioID As String
        Dim PortfolioName As String
        Dim WorkstreamID As String
        Dim WorkstreamName As String
        Dim ProjectID As String
        Dim ProjectName As String
        Dim ReportingDate As String
        Dim Title As String
        Dim Recommendation As String
        Dim RecommendedBy As String
        Dim DateRecommended As String

        ' Delete the records for the file
        SQLText = "delete from [Recommendations] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';"
        ' Clearing the file's earlier rows first means importing the same SourceFile again
        ' replaces its rows instead of adding duplicates.
        RunQuery(SQLText, True)

        ' Lines are split only on CR+LF, so text that uses bare LF line endings stays a single
        ' line and imports as one row.
        FileLines = Split(FileData, Chr(13) & Chr(10))
        LBnd = LBound(FileLines)
        UBnd = UBound(FileLines)

        For LineNo = LBnd To UBnd
            FileLine = FileLines(LineNo).Trim
            ' Lines that are empty or only whitespace after Trim are skipped and use no ID.
            If Len(FileLine) = 0 Then
                ' Nothing to do
            Else
                ' Fields are positional; a comma inside a value moves every later value one column
                ' to the right.
                Flds = Split(FileLine, ",")
                ' Growing the array to indexes 0 to 11 keeps short lines from indexing out of
                ' range: the added elements are Nothing, and the & "" below turns them into "".
                ' Values past index 11 are dropped, and index 11 itself is never read.
                ReDim Preserve Flds(11)
                ' Flds(0) does not need & "" because Split always returns at least one element.
                ' Every text value on the line is uppercased.
                PortfolioID = Flds(0).Trim.ToUpper
                PortfolioName = (Flds(1) & "").Trim.ToUpper
                WorkstreamID = (Flds(2) & "").Trim.ToUpper
                WorkstreamName = (Flds(3) & "").Trim.ToUpper
                ProjectID = (Flds(4) & "").Trim.ToUpper
                ProjectName = (Flds(5) & "").Trim.ToUpper
                ReportingDate = (Flds(6) & "").Trim.ToUpper
                Title = (Flds(7) & "").Trim.ToUpper
                Recommendation = (Flds(8) & "").Trim.ToUpper
                RecommendedBy = (Flds(9) & "").Trim.ToUpper
                DateRecommended = (Flds(10) & "").Trim.ToUpper

                ' A key is taken for each line from the current maximum. Each INSERT runs before
                ' the next line is read, so the keys go up by one per line; for example, with a
                ' maximum of 40, two lines get 41 and 42.
                ID = Val(TableMaxValue("Recommendations", "ID", "") + 1)

                SQLText = "INSERT INTO Recommendations (ID,PortfolioID,PortfolioName,WorkstreamID,WorkstreamName,ProjectID,ProjectName,ReportingDate,Title,Recommendation,RecommendedBy,DateRecommended,SourceFile) VALUES (@ID,@PortfolioID,@PortfolioName,@WorkstreamID,@WorkstreamName,@ProjectID,@ProjectName,@ReportingDate,@Title,@Recommendation,@RecommendedBy,@DateRecommended,@SourceFile)"
                ' A fresh command is opened for each row, and its parameters are cleared before
                ' this row's values are bound.
                cmdImporter = OpenCommand(SQLText)
                With cmdImporter
                    .Parameters.Clear()
                    .Parameters.AddWithValue("@ID", ID)
                    ' Val reads only a leading number, so "12abc" is stored as 12 and a blank ID
                    ' field as 0.
                    .Parameters.AddWithValue("@PortfolioID", Val(PortfolioID))
                    .Parameters.AddWithValue("@PortfolioName", PortfolioName)
                    .Parameters.AddWithValue("@WorkstreamID", Val(WorkstreamID))
                    .Parameters.AddWithValue("@WorkstreamName", WorkstreamName)
                    .Parameters.AddWithValue("@ProjectID", Val(ProjectID))
                    .Parameters.AddWithValue("@ProjectName", ProjectName)
                    ' A blank date becomes NULL. Text that IsDate rejects also becomes NULL,
                    ' because If evaluates only the branch it picks; CObj gives both branches the
                    ' type Object.
                    If Len(ReportingDate) = 0 Then
                        .Parameters.AddWithValue("@ReportingDate", System.DBNull.Value)
                    Else
                        .Parameters.AddWithValue("@ReportingDate", If(IsDate(ReportingDate), CObj(CDate(ReportingDate)), System.DBNull.Value))
                    End If
                    .Parameters.AddWithValue("@Title", Title)
                    .Parameters.AddWithValue("@Recommendation", Recommendation)
                    .Parameters.AddWithValue("@RecommendedBy", RecommendedBy)
                    If Len(DateRecommended) = 0 Then
                        .Parameters.AddWithValue("@DateRecommended", System.DBNull.Value)
                    Else
                        .Parameters.AddWithValue("@DateRecommended", If(IsDate(DateRecommended), CObj(CDate(DateRecommended)), System.DBNull.Value))
                    End If
                    ' SourceFile is stored exactly as passed, not uppercased, so it matches the
                    ' delete at the top of this method on the next import.
                    .Parameters.AddWithValue("@SourceFile", SourceFile)
                    .ExecuteNonQuery()
                    ' The connection is closed after every row, so each INSERT is sent on its own.
                    Connection.Close()
                End With
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds its SQL from FieldsToUpdate, so only the listed columns are written; each parameter
    ''' is named "@" plus a field name, and its value comes from the property of that name.
    ''' </summary>
    Public Sub Save()

        Dim KeyName As String
        Dim TableName As String = "Recommendations"
        Dim cmdRecommendations As SqlCeCommand = New SqlCeCommand
        Dim SQLText As String
        Dim i As Integer
        Dim FieldName As String
        Dim sFields() As String
        Dim FieldCount As Integer
        Dim sParameters As String
        Dim DateOffset As Integer

        ' Save a Recommendations record

        KeyName = "ID"
        ' -1 asks for a new record: the key becomes the table maximum plus one, and IsNew is
        ' forced so an INSERT is built.
        If ID = -1 Then
            ID = TableMaxValue(TableName, KeyName, "") + 1
            IsNew = True
        End If
        ' The expanded list is stored back in FieldsToUpdate, so later saves on the same object
        ' reuse it without asking for the field names again.
        If FieldsToUpdate = "*" Then
            FieldsToUpdate = Table_FieldNames(TableName, False, ",")
        End If

        ' Build the parameters
        sParameters = clsDL.MvPrefixBy(FieldsToUpdate, "@", ",")

        ' Insert or update the record
        If IsNew Then
            SQLText = clsDL.BuildInsertCommand(TableName, FieldsToUpdate, ",")
        Else
            ' The UPDATE is keyed on the "ID" column, so ID must hold the key of the row being
            ' changed.
            SQLText = clsDL.BuildUpdateCommand(TableName, FieldsToUpdate, "ID", ",")
        End If
        cmdRecommendations = OpenCommand(SQLText)
        sFields = Split(FieldsToUpdate, ",")
        ' FieldCount is the upper bound, not the count; for example "ID,Title" gives 1, and the
        ' loop from 0 to 1 covers both fields.
        FieldCount = UBound(sFields)
        With cmdRecommendations
            .Parameters.Clear()
            For i = 0 To FieldCount
                FieldName = sFields(i).ToString()
                ' A result above zero is treated as "found in DateFields", and that field takes
                ' the date branch.
                DateOffset = clsDL.MvSearch(DateFields, FieldName, ",")
                If DateOffset > 0 Then
                    If Len(FieldName) = 0 Then
                        .Parameters.AddWithValue("@" & FieldName, System.DBNull.Value)
                    Else
                        ' A property that is Nothing or not a date fails IsDate and is sent as
                        ' DBNull.
                        .Parameters.AddWithValue("@" & FieldName, IIf(IsDate(clsDL.PropertyGet(Me, FieldName)), CDate(clsDL.PropertyGet(Me, FieldName)), System.DBNull.Value))
                    End If
                Else
                    ' Other fields are sent as their property values, so a name in FieldsToUpdate
                    ' with no matching property fails here.
                    .Parameters.AddWithValue("@" & FieldName, clsDL.PropertyGet(Me, FieldName))
                End If
            Next
            .ExecuteNonQuery()
            Connection.Close()
        End With

        cmdRecommendations.Dispose()

    End Sub

    ''' <summary>
    ''' Writes a fixed list of columns that does not include SourceFile, and follows the same ID =
    ''' -1 and IsNew rules as Save.
    ''' </summary>
    Public Sub SaveOriginal()

        Dim cmdRecommendations As SqlCeCommand = New SqlCeCommand
        Dim SQLText As String

        ' Save a Recommendations record

        If ID = -1 Then
            ID = TableMaxValue("Recommendations", "ID", "") + 1
            IsNew = True
        End If
        If IsNew Then
            SQLText = "INSERT INTO Recommendations (ID,PortfolioID,PortfolioName,WorkstreamID,WorkstreamName,ProjectID,ProjectName,ReportingDate,Title,Recommendation,RecommendedBy,DateRecommended) VALUES (@ID,@PortfolioID,@PortfolioName,@WorkstreamID,@WorkstreamName,@ProjectID,@ProjectName,@ReportingDate,@Title,@Recommendation,@RecommendedBy,@DateRecommended)"
        Else
            ' ID is both set and matched in the WHERE clause, so this update never changes a row's
            ' key.
            SQLText = "UPDATE Recommendations SET ID = @ID, PortfolioID = @PortfolioID, PortfolioName = @PortfolioName, WorkstreamID = @WorkstreamID, WorkstreamName = @WorkstreamName, ProjectID = @ProjectID, ProjectName = @ProjectName, ReportingDate = @ReportingDate, Title = @Title, Recommendation = @Recommendation, RecommendedBy = @RecommendedBy, DateRecommended = @DateRecommended WHERE ID = @ID"
        End If
        cmdRecommendations = OpenCommand(SQLText)
        With cmdRecommendations
            .Parameters.Clear()
            .Parameters.AddWithValue("@ID", Val(ID))
            .Parameters.AddWithValue("@PortfolioID", Val(PortfolioID))
            .Parameters.AddWithValue("@PortfolioName", PortfolioName)
            .Parameters.AddWithValue("@WorkstreamID", Val(WorkstreamID))
            .Parameters.AddWithValue("@WorkstreamName", WorkstreamName)
            .Parameters.AddWithValue("@ProjectID", Val(ProjectID))
            .Parameters.AddWithValue("@ProjectName", ProjectName)
            ' A missing date is sent as DBNull; otherwise the value is sent as a date.
            If ReportingDate Is Nothing Then
                .Parameters.AddWithValue("@ReportingDate", System.DBNull.Value)
            Else
                .Parameters.AddWithValue("@ReportingDate", IIf(IsDate(ReportingDate), CDate(ReportingDate), System.DBNull.Value))
            End If
            .Parameters.AddWithValue("@Title", Title)
            .Parameters.AddWithValue("@Recommendation", Recommendation)
            .Parameters.AddWithValue("@RecommendedBy", RecommendedBy)
            If DateRecommended Is Nothing Then
                .Parameters.AddWithValue("@DateRecommended", System.DBNull.Value)
            Else
                .Parameters.AddWithValue("@DateRecommended", IIf(IsDate(DateRecommended), CDate(DateRecommended), System.DBNull.Value))
            End If
            .ExecuteNonQuery()
            Connection.Close()
        End With

        cmdRecommendations.Dispose()

    End Sub

    ''' <summary>
    ''' Every setting goes to clsFineUI.Grid after Clear has taken grdViews, so the settings, the
    ''' columns and the filter must all be in place before BuildSelectCommand and Update run at the
    ''' end.
    ''' </summary>
    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, ByVal SearchField As String, ByVal SearchFor As String)

        clsFineUI.Grid.Clear(grdViews, "", "")
        clsFineUI.Grid.TableName = "Recommendations"
        clsFineUI.Grid.DataKeyNames = "ID"
        ' 21 rows per page. With IsDatabasePaging False, paging is not pushed down into the SQL
        ' query.
        clsFineUI.Grid.PageSize = 21
        clsFineUI.Grid.AllowPaging = True
        clsFineUI.Grid.AllowSorting = True
        clsFineUI.Grid.LoadMask = False
        clsFineUI.Grid.Title = "Recommendations"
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

        ' The grid key is ID (set through DataKeyNames), and the two date columns are shown in
        ' day/month/year form.
        clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("PortfolioName", "Portfolio", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("WorkstreamName", "Workstream", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("ProjectName", "Project", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("ReportingDate", "Reporting Date", "{0:dd/MM/yyyy}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("Title", "Title", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("RecommendedBy", "Recommended By", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("DateRecommended", "Date Recommended", "{0:dd/MM/yyyy}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddEditCloneDelete()
        clsFineUI.Grid.AddLikeComment()

        ' A filter is added only when both arguments are non-empty and SearchField names a real
        ' column of the table, ignoring case. Otherwise the grid shows every row. The search text
        ' has its quotes doubled; for example SearchField "title" with SearchFor "it's" gives
        ' "Title like '%it''s%'".
        If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
            For Each TableField As String In Split(Table_FieldNames("Recommendations", False, ","), ",")
                If String.Equals(TableField.Trim, SearchField.Trim, StringComparison.OrdinalIgnoreCase) Then
                    clsFineUI.Grid.Filter = TableField.Trim & " like '%" & Replace(SearchFor, "'", "''") & "%'"
                    Exit For
                End If
            Next
        End If
        ' The select command is built only after the filter is set, so the filter is included in
        ' it.
        clsFineUI.Grid.BuildSelectCommand()
        clsFineUI.Grid.UseSQLCompact = True

        clsFineUI.Grid.Update(Nothing)

    End Sub

End Class
