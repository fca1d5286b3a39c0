' Maps rows of the Meetings_Held table in a SQL Server Compact database to an object with one
' property per column, and adds shared helpers for lookups, lists, deletes, bulk import and grid
' display. Read loads one row by ID into the properties and clears IsNew. Save or SaveOriginal
' then writes those properties back as an UPDATE, while an object made with New writes an INSERT.
' ImportFile replaces every row tagged with a source file by parsing comma-separated text, and
' ShowGrid configures the shared clsFineUI.Grid to list the table with an optional LIKE filter.
Option Strict Off
Option Explicit On

Imports Kimmo
Imports Kimmo.clsFineUI
Imports FineUI
Imports System.Data.SqlServerCe

Public Class clsMeetingsHeld

    ''' <summary>
    ''' Defaults to 0, and New does not change it, so a fresh object inserts with ID 0 unless the
    ''' caller sets it; only the value -1 makes Save and SaveOriginal allocate the next key as the
    ''' table maximum plus one.
    ''' </summary>
    Property ID As Long = 0
    Property PortfolioID As Long = 0
    Property PortfolioName As String = ""
    Property WorkstreamID As Long = 0
    Property WorkstreamName As String = ""
    Property ProjectID As Long = 0
    Property ProjectName As String = ""
    Property MeetingName As String = ""
    ''' <summary>
    ''' The date properties are nullable; Nothing is written to the database as DBNull, and Read
    ''' maps an empty or non-date column value back to Nothing.
    ''' </summary>
    Property MeetingDate As DateTime? = Nothing
    Property ReportingDate As DateTime? = Nothing
    Property Location As String = ""
    Property MeetingHeld As String = ""
    Property PostponedTo As DateTime? = Nothing

    ''' <summary>
    ''' Chooses between INSERT and UPDATE in Save and SaveOriginal; New sets it True and Read sets
    ''' it False.
    ''' </summary>
    Property IsNew As Boolean = False
    ''' <summary>
    ''' "*" means every column of the table; otherwise it is a comma list of column names, each of
    ''' which must also be a property name because Save fetches values by name. Save replaces "*"
    ''' with the expanded list, so later saves on the same object reuse that list.
    ''' </summary>
    Property FieldsToUpdate As String = "*"
    ''' <summary>
    ''' Comma list that Save searches to decide which fields need date conversion, so a new date
    ''' column must be added here as well as to the properties.
    ''' </summary>
    Property DateFields As String = "MeetingDate,ReportingDate,PostponedTo"


    Sub New()
        IsNew = True
    End Sub

    ''' <summary>
    ''' Each entry goes through CInt before being placed in the SQL, so a non-numeric entry throws
    ''' InvalidCastException and a value above the Integer range throws OverflowException; rows
    ''' deleted before the failing entry stay deleted.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))
        Dim I As Integer
        Dim StrID As String
        For I = 0 To Records.Count - 1
            StrID = Records.Item(I).ToString
            SQLCompact.RunQuery("delete from Meetings_Held where ID = " & CInt(StrID), True)
        Next I
    End Sub

    ''' <summary>
    ''' Same CInt conversion and exceptions as Delete, for a single ID.
    ''' </summary>
    Public Shared Sub DeleteByID(StrID As String)
        SQLCompact.RunQuery("delete from Meetings_Held where ID = " & CInt(StrID), True)
    End Sub

    ''' <summary>
    ''' Single quotes are doubled before the name is embedded, so a name such as a'b.csv matches as
    ''' 'a''b.csv'. This is the same statement ImportFile runs before it re-inserts a file's rows.
    ''' </summary>
    Public Shared Sub DeleteForFile(StrID As String)
        SQLCompact.RunQuery("delete from [Meetings_Held] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub

    ''' <summary>
    ''' count(ID) skips rows whose ID is NULL; the total is read from the Records alias on the
    ''' single result row, and the DataSet is disposed before returning.
    ''' </summary>
    Public Shared Function Count() As Integer
        Dim Rows As Integer
        Dim dsTmp As New DataSet
        dsTmp = SQLCompact.OpenDataSet("select count(ID) as Records from [Meetings_Held]")
        Rows = CInt(dsTmp.Tables(0).Rows(0).Item("Records"))
        dsTmp.Dispose()
        Return Rows
    End Function

    ''' <summary>
    ''' Any exception from RecordExists is reported as False, so a database failure looks the same
    ''' as a missing row to the caller.
    ''' </summary>
    Public Shared Function Exists(sID As String) As Boolean
        Try
            Exists = SQLCompact.RecordExists("Meetings_Held", "ID", sID, "Long")
        Catch ex As Exception
            Exists = False
        End Try
    End Function

    ''' <summary>
    ''' Takes the first row that RecordSeek returns; when nothing matches, Rows(0) throws, so
    ''' callers should check Exists first.
    ''' </summary>
    Public Sub Read(sID As String)
        Dim dsTmp As New DataSet
        dsTmp = SQLCompact.RecordSeek("Meetings_Held", "ID", sID, "*", "Long")
        Dim dr As DataRow = dsTmp.Tables(0).Rows(0)

        '// Populate Properties...
        ID = Val(dr.Item("ID").ToString)
        ' Val parses the leading numeric part of the text, and a NULL column becomes an empty
        ' string and so 0; for example "12abc" gives 12.
        PortfolioID = Val(dr.Item("PortfolioID").ToString)
        PortfolioName = dr.Item("PortfolioName").ToString
        WorkstreamID = Val(dr.Item("WorkstreamID").ToString)
        WorkstreamName = dr.Item("WorkstreamName").ToString
        ProjectID = Val(dr.Item("ProjectID").ToString)
        ProjectName = dr.Item("ProjectName").ToString
        MeetingName = dr.Item("MeetingName").ToString
        ' A NULL date column converts to an empty string and becomes Nothing; any other value is
        ' kept only if IsDate accepts it.
        If dr.Item("MeetingDate").ToString = "" Then
            MeetingDate = Nothing
        Else
            MeetingDate = IIf(IsDate(dr.Item("MeetingDate")), CDate(dr.Item("MeetingDate")), Nothing)
        End If
        If dr.Item("ReportingDate").ToString = "" Then
            ReportingDate = Nothing
        Else
            ReportingDate = IIf(IsDate(dr.Item("ReportingDate")), CDate(dr.Item("ReportingDate")), Nothing)
        End If
        Location = dr.Item("Location").ToString
        MeetingHeld = dr.Item("MeetingHeld").ToString
        If dr.Item("PostponedTo").ToString = "" Then
            PostponedTo = Nothing
        Else
            PostponedTo = IIf(IsDate(dr.Item("PostponedTo")), CDate(dr.Item("PostponedTo")), Nothing)
        End If

        ' Marks the object as loaded so the next Save issues an UPDATE keyed on ID.
        IsNew = False
        dsTmp.Dispose()
    End Sub

    '
    ' Column ID Helper Functions...
    '  ........................................................
    '
    Public Shared Function IDByID(ID As Long) As String
        ' Each IDBy helper returns the IDs of all rows whose named column equals the value, joined
        ' with ";". The last argument names the type of the searched column.
        Return SQLCompact.RecordReadToMv("Meetings_Held", "ID", ID.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByPortfolioID(PortfolioID As Long) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "PortfolioID", PortfolioID.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByPortfolioName(PortfolioName As String) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "PortfolioName", PortfolioName.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByWorkstreamID(WorkstreamID As Long) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "WorkstreamID", WorkstreamID.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByWorkstreamName(WorkstreamName As String) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "WorkstreamName", WorkstreamName.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByProjectID(ProjectID As Long) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "ProjectID", ProjectID.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByProjectName(ProjectName As String) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "ProjectName", ProjectName.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByMeetingName(MeetingName As String) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "MeetingName", MeetingName.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByMeetingDate(MeetingDate As Date) As String
        ' The Date is turned into text with Date.ToString, so the match uses the current culture's
        ' date format.
        Return SQLCompact.RecordReadToMv("Meetings_Held", "MeetingDate", MeetingDate.ToString, "ID", ";", "Date")
    End Function
    Public Shared Function IDByReportingDate(ReportingDate As Date) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "ReportingDate", ReportingDate.ToString, "ID", ";", "Date")
    End Function
    Public Shared Function IDByLocation(Location As String) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "Location", Location.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByMeetingHeld(MeetingHeld As String) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "MeetingHeld", MeetingHeld.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByPostponedTo(PostponedTo As Date) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "PostponedTo", PostponedTo.ToString, "ID", ";", "Date")
    End Function
    ''' <summary>
    ''' String overload that passes the text unchanged, without the Long-to-string step of the
    ''' overload above.
    ''' </summary>
    Public Shared Function IDByID(ID As String) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "ID", ID, "ID", ";", "Long")
    End Function

    '
    ' Column Portfolio ID Helper Functions...
    '  ........................................................
    '
    Public Shared Function PortfolioIDByID(ByVal ID As String) As String
        ' Each ByID helper returns one column from the rows whose ID matches, joined with ";".
        ' "Long" describes the ID key being searched, not the returned column, which is why it
        ' stays "Long" for name and date columns too.
        Return SQLCompact.RecordReadToMv("Meetings_Held", "ID", ID, "PortfolioID", ";", "Long")
    End Function
    Public Shared Function PortfolioNameByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "ID", ID, "PortfolioName", ";", "Long")
    End Function
    Public Shared Function WorkstreamIDByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "ID", ID, "WorkstreamID", ";", "Long")
    End Function
    Public Shared Function WorkstreamNameByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "ID", ID, "WorkstreamName", ";", "Long")
    End Function
    Public Shared Function ProjectIDByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "ID", ID, "ProjectID", ";", "Long")
    End Function
    Public Shared Function ProjectNameByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "ID", ID, "ProjectName", ";", "Long")
    End Function
    Public Shared Function MeetingNameByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "ID", ID, "MeetingName", ";", "Long")
    End Function
    Public Shared Function MeetingDateByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "ID", ID, "MeetingDate", ";", "Long")
    End Function
    Public Shared Function ReportingDateByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "ID", ID, "ReportingDate", ";", "Long")
    End Function
    Public Shared Function LocationByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "ID", ID, "Location", ";", "Long")
    End Function
    Public Shared Function MeetingHeldByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "ID", ID, "MeetingHeld", ";", "Long")
    End Function
    Public Shared Function PostponedToByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Meetings_Held", "ID", ID, "PostponedTo", ";", "Long")
    End Function

    '
    '// Helper Functions that will return Lists...
    '//.......................................................................
    Public Shared Function IDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        ' Each List helper returns the distinct values of one column through TableDistinctList
        ' with the plain "{0}" format. bAddNone, bIsDate and FldDelim are passed through
        ' unchanged.
        Return SQLCompact.TableDistinctList("Meetings_Held", "ID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function PortfolioIDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Meetings_Held", "PortfolioID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function PortfolioNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Meetings_Held", "PortfolioName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function WorkstreamIDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Meetings_Held", "WorkstreamID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function WorkstreamNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Meetings_Held", "WorkstreamName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ProjectIDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Meetings_Held", "ProjectID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ProjectNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Meetings_Held", "ProjectName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function MeetingNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Meetings_Held", "MeetingName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function MeetingDateList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Meetings_Held", "MeetingDate", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ReportingDateList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Meetings_Held", "ReportingDate", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function LocationList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Meetings_Held", "Location", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function MeetingHeldList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Meetings_Held", "MeetingHeld", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function PostponedToList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Meetings_Held", "PostponedTo", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    ''' <summary>
    ''' Treats FileData as comma-separated lines with twelve columns in table order. It removes all
    ''' rows previously imported from SourceFile, then inserts one row per non-blank line, tagging
    ''' each with SourceFile.
    ''' </summary>
    Shared Sub ImportFile(SourceFile As String, FileData As String)
        Dim NewID As Integer
        Dim Cmd As New SqlCeCommand
        Dim SQLCmd As String
        '
        ' This file contains a CSV dump form a spreadsheet
        ' that we will parse, line by line, pulling the entries
        ' we are interested in...
        Dim sSplit() As String
        ' Deleting first makes a repeated import of the same file replace its rows rather than
        ' duplicate them.
        Dim sDeleteSQL As String = "delete from [Meetings_Held] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';"
        SQLCompact.RunQuery(sDeleteSQL, True)
        ' Lines are split only on CR LF, so text that uses bare line feeds arrives as a single
        ' line.
        Dim sLines() As String = Split(FileData, vbCrLf)
        For I As Integer = LBound(sLines) To UBound(sLines)
            Dim tLine As String = sLines(I).Trim
            Dim vPortfolioID As String
            Dim vPortfolioName As String
            Dim vWorkstreamID As String
            Dim vWorkstreamName As String
            Dim vProjectID As String
            Dim vProjectName As String
            Dim vMeetingName As String
            Dim vMeetingDate As String
            Dim vReportingDate As String
            Dim vLocation As String
            Dim vMeetingHeld As String
            Dim vPostponedTo As String
            ' Blank or whitespace-only lines are skipped and use no ID.
            If Len(tLine) = 0 Then Continue For
            ' A plain comma split with no quote handling; a comma inside a quoted value shifts
            ' every following column by one.
            sSplit = Split(tLine, ",")
            ' Fixes the array at 13 elements. Short lines are padded with Nothing, which the & ""
            ' below turns into "", and fields after the thirteenth are dropped. For example,
            ' "1,ALPHA" leaves indexes 2 to 12 empty. Index 0 always exists because Split returns
            ' at least one element.
            ReDim Preserve sSplit(12)
            ' Every imported text value is trimmed and upper-cased before storage.
            vPortfolioID = sSplit(0).Trim.ToUpper
            vPortfolioName = (sSplit(1) & "").Trim.ToUpper
            vWorkstreamID = (sSplit(2) & "").Trim.ToUpper
            vWorkstreamName = (sSplit(3) & "").Trim.ToUpper
            vProjectID = (sSplit(4) & "").Trim.ToUpper
            vProjectName = (sSplit(5) & "").Trim.ToUpper
            vMeetingName = (sSplit(6) & "").Trim.ToUpper
            vMeetingDate = (sSplit(7) & "").Trim.ToUpper
            vReportingDate = (sSplit(8) & "").Trim.ToUpper
            vLocation = (sSplit(9) & "").Trim.ToUpper
            vMeetingHeld = (sSplit(10) & "").Trim.ToUpper
            vPostponedTo = (sSplit(11) & "").Trim.ToUpper
            ' The key is recomputed for every line from the current maximum, so each insert sees
            ' the row added by the previous one.
            NewID = Val(SQLCompact.TableMaxValue("Meetings_Held", "ID", "") + 1)
            SQLCmd = "INSERT INTO Meetings_Held (ID,PortfolioID,PortfolioName,WorkstreamID,WorkstreamName,ProjectID,ProjectName,MeetingName,MeetingDate,ReportingDate,Location,MeetingHeld,PostponedTo,SourceFile) VALUES (@ID,@PortfolioID,@PortfolioName,@WorkstreamID,@WorkstreamName,@ProjectID,@ProjectName,@MeetingName,@MeetingDate,@ReportingDate,@Location,@MeetingHeld,@PostponedTo,@SourceFile)"
            Cmd = SQLCompact.OpenCommand(SQLCmd)
            With Cmd
                .Parameters.Clear()
                .Parameters.AddWithValue("@ID", NewID)
                ' Val turns the ID columns into numbers: "abc" becomes 0 and "7 x" becomes 7.
                .Parameters.AddWithValue("@PortfolioID", Val(vPortfolioID))
                .Parameters.AddWithValue("@PortfolioName", vPortfolioName)
                .Parameters.AddWithValue("@WorkstreamID", Val(vWorkstreamID))
                .Parameters.AddWithValue("@WorkstreamName", vWorkstreamName)
                .Parameters.AddWithValue("@ProjectID", Val(vProjectID))
                .Parameters.AddWithValue("@ProjectName", vProjectName)
                .Parameters.AddWithValue("@MeetingName", vMeetingName)
                ' An empty date, or one IsDate rejects, is stored as DBNull. The If operator
                ' evaluates only the chosen branch, so CDate runs only on text that passed IsDate.
                ' Parsing follows the current culture.
                If Len(vMeetingDate) = 0 Then
                    .Parameters.AddWithValue("@MeetingDate", DBNull.Value)
                Else
                    .Parameters.AddWithValue("@MeetingDate", If(IsDate(vMeetingDate), CObj(CDate(vMeetingDate)), DBNull.Value))
                End If
                If Len(vReportingDate) = 0 Then
                    .Parameters.AddWithValue("@ReportingDate", DBNull.Value)
                Else
                    .Parameters.AddWithValue("@ReportingDate", If(IsDate(vReportingDate), CObj(CDate(vReportingDate)), DBNull.Value))
                End If
                .Parameters.AddWithValue("@Location", vLocation)
                .Parameters.AddWithValue("@MeetingHeld", vMeetingHeld)
                If Len(vPostponedTo) = 0 Then
                    .Parameters.AddWithValue("@PostponedTo", DBNull.Value)
                Else
                    .Parameters.AddWithValue("@PostponedTo", If(IsDate(vPostponedTo), CObj(CDate(vPostponedTo)), DBNull.Value))
                End If
                .Parameters.AddWithValue("@SourceFile", SourceFile)
                .ExecuteNonQuery()
                ' The shared connection is closed after every row's insert.
                SQLCompact.Connection.Close()
            End With
        Next I

    End Sub

    ''' <summary>
    ''' Writes the properties named in FieldsToUpdate through an INSERT or UPDATE built by clsDL.
    ''' Each parameter value is read from the property of the same name, so field order does not
    ''' matter.
    ''' </summary>
    Sub Save()
        Const TableName As String = "Meetings_Held"
        Const KeyField As String = "ID"
        Dim cmd As New SqlCeCommand
        Dim CmdText As String
        Dim Flds As String
        Dim dIndex As Integer
        Dim I As Integer

        ' -1 asks for a new key, computed as the table maximum plus one, and forces an INSERT
        ' regardless of how the object was created.
        If ID = -1 Then
            ID = SQLCompact.TableMaxValue(TableName, KeyField, "") + 1
            IsNew = True
        End If

        ' Expands "*" to the table's own column list and stores it back in FieldsToUpdate.
        If FieldsToUpdate = "*" Then
            FieldsToUpdate = SQLCompact.Table_FieldNames(TableName, False, ",")
        End If

        Flds = clsDL.MvPrefixBy(FieldsToUpdate, "@", ",")

        ' Both commands use the same field list; the UPDATE form uses ID as the key in its WHERE
        ' clause.
        If IsNew = True Then
            CmdText = clsDL.BuildInsertCommand(TableName, FieldsToUpdate, ",")
        Else
            CmdText = clsDL.BuildUpdateCommand(TableName, FieldsToUpdate, KeyField, ",")
        End If
        cmd = SQLCompact.OpenCommand(CmdText)
        '
        '// Purpose is to build an array of the fields in the command...
        '//  so, for example, if user defines their own fields then order is
        '//  not important as we are enumerating them from the user...
        Dim sFields() As String = Split(FieldsToUpdate, ",")
        Dim uBnd As Integer = UBound(sFields)
        Dim FieldName As String
        With cmd
            .Parameters.Clear()
            For I = 0 To uBnd
                FieldName = sFields(I).ToString
                '//
                '// we do a search for the current field name 
                '//   (which our user has said to add to this 
                '//   SQL command) within the date fields that
                '//   this class recognizes and, if found, then
                '//   we change it to the SQLCE Date format...
                dIndex = clsDL.MvSearch(Me.DateFields, FieldName, ",")
                ' A search result above zero is treated as the field being one of the date fields.
                If dIndex > 0 Then
                    If Len(FieldName) = 0 Then
                        .Parameters.AddWithValue("@" & FieldName, DBNull.Value)
                    Else
                        ' A date property that is Nothing fails IsDate and is sent as DBNull;
                        ' otherwise its value goes through CDate.
                        .Parameters.AddWithValue("@" & FieldName, IIf(IsDate(clsDL.PropertyGet(Me, FieldName)), CDate(clsDL.PropertyGet(Me, FieldName)), DBNull.Value))
                    End If
                Else
                    ' Non-date values are passed exactly as the property returns them.
                    .Parameters.AddWithValue("@" & FieldName, clsDL.PropertyGet(Me, FieldName))
                End If
            Next I
            .ExecuteNonQuery()
            SQLCompact.Connection.Close()
        End With
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Fixed-column form of Save covering the thirteen mapped columns in a set order, with no
    ''' SourceFile. It follows the same ID -1 and IsNew rules.
    ''' </summary>
    Sub SaveOriginal()

        Dim cmd As New SqlCeCommand
        Dim CmdText As String

        If ID = -1 Then
            ' Uses the two-argument TableMaxValue overload, unlike Save and ImportFile.
            ID = Val(SQLCompact.TableMaxValue("Meetings_Held", "ID") + 1)
            IsNew = True
        End If

        '// "ID,PortfolioID,PortfolioName,WorkstreamID,WorkstreamName,ProjectID,ProjectName,MeetingName,MeetingDate,ReportingDate,Location,MeetingHeld,PostponedTo"
        If IsNew = True Then
            CmdText = "INSERT INTO Meetings_Held (ID,PortfolioID,PortfolioName,WorkstreamID,WorkstreamName,ProjectID,ProjectName,MeetingName,MeetingDate,ReportingDate,Location,MeetingHeld,PostponedTo) VALUES (@ID,@PortfolioID,@PortfolioName,@WorkstreamID,@WorkstreamName,@ProjectID,@ProjectName,@MeetingName,@MeetingDate,@ReportingDate,@Location,@MeetingHeld,@PostponedTo)"
        Else
            ' The UPDATE also assigns ID from @ID, the same value its WHERE clause matches, so the
            ' key is rewritten unchanged.
            CmdText = "UPDATE Meetings_Held SET ID = @ID, PortfolioID = @PortfolioID, PortfolioName = @PortfolioName, WorkstreamID = @WorkstreamID, WorkstreamName = @WorkstreamName, ProjectID = @ProjectID, ProjectName = @ProjectName, MeetingName = @MeetingName, MeetingDate = @MeetingDate, ReportingDate = @ReportingDate, Location = @Location, MeetingHeld = @MeetingHeld, PostponedTo = @PostponedTo WHERE ID = @ID"
        End If

        cmd = SQLCompact.OpenCommand(CmdText)

        With cmd
            .Parameters.Clear()

            ' Val returns a Double, so the numeric parameters here are passed as Double, not Long.
            .Parameters.AddWithValue("@ID", Val(ID))
            .Parameters.AddWithValue("@PortfolioID", Val(PortfolioID))
            .Parameters.AddWithValue("@PortfolioName", PortfolioName)
            .Parameters.AddWithValue("@WorkstreamID", Val(WorkstreamID))
            .Parameters.AddWithValue("@WorkstreamName", WorkstreamName)
            .Parameters.AddWithValue("@ProjectID", Val(ProjectID))
            .Parameters.AddWithValue("@ProjectName", ProjectName)
            .Parameters.AddWithValue("@MeetingName", MeetingName)
            ' A Nothing date is sent as DBNull; a set value passes IsDate and goes through CDate.
            If MeetingDate Is Nothing Then
                .Parameters.AddWithValue("@MeetingDate", DBNull.Value)
            Else
                .Parameters.AddWithValue("@MeetingDate", IIf(IsDate(MeetingDate), CDate(MeetingDate), DBNull.Value))
            End If
            If ReportingDate Is Nothing Then
                .Parameters.AddWithValue("@ReportingDate", DBNull.Value)
            Else
                .Parameters.AddWithValue("@ReportingDate", IIf(IsDate(ReportingDate), CDate(ReportingDate), DBNull.Value))
            End If
            .Parameters.AddWithValue("@Location", Location)
            .Parameters.AddWithValue("@MeetingHeld", MeetingHeld)
            If PostponedTo Is Nothing Then
                .Parameters.AddWithValue("@PostponedTo", DBNull.Value)
            Else
                .Parameters.AddWithValue("@PostponedTo", IIf(IsDate(PostponedTo), CDate(PostponedTo), DBNull.Value))
            End If

            .ExecuteNonQuery()

        End With
        ' Closes the shared connection after the command runs, then disposes the command.
        SQLCompact.Connection.Close()
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Drives the shared clsFineUI.Grid: Clear resets it, properties and columns are set, then
    ''' Filter and OrderBy, then BuildSelectCommand and Update. It pages 21 rows at a time without
    ''' database paging.
    ''' </summary>
    Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, SearchField As String, SearchFor As String)

        clsFineUI.Grid.Clear(grdViews, "", "")
        clsFineUI.Grid.TableName = "Meetings_Held"
        clsFineUI.Grid.DataKeyNames = "ID"
        clsFineUI.Grid.PageSize = 21
        clsFineUI.Grid.AllowPaging = True
        clsFineUI.Grid.AllowSorting = True
        clsFineUI.Grid.LoadMask = False
        clsFineUI.Grid.Title = "Meetings Held"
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
        clsFineUI.Grid.ToolTipField = "MeetingName"
        clsFineUI.Grid.IsDatabasePaging = False
        clsFineUI.Grid.ShowGridHeader = True
        clsFineUI.Grid.EnableHeaderMenu = True
        clsFineUI.Grid.EnableColumnHide = True

        ' Date columns use the {0:dd/MM/yyyy} format; PortfolioID, PortfolioName, WorkstreamID and
        ' ProjectID are not shown as columns.
        clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("WorkstreamName", "Workstream", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("ProjectName", "Project", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("MeetingName", "Meeting Name", "{0}", "", "", True, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("MeetingDate", "Meeting Date", "{0:dd/MM/yyyy}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("ReportingDate", "Reporting Date", "{0:dd/MM/yyyy}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("Location", "Location", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("MeetingHeld", "Meeting Held", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("PostponedTo", "Postponed To", "{0:dd/MM/yyyy}", "", "", False, "90", FineUI.TextAlign.Left, False)

        clsFineUI.Grid.AddEditCloneDelete()
        clsFineUI.Grid.AddLikeComment()

        ' A filter is added only when both the field and the text are non-empty. The field must
        ' resolve to a real column, so an unknown name gives an unfiltered grid. The text has its
        ' quotes doubled and is wrapped in % for a substring match; for example, field
        ' "meetingname" and text "a'b" give MeetingName like '%a''b%'.
        If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
            Dim ColumnName As String = TableColumnName("Meetings_Held", SearchField)
            If Len(ColumnName) > 0 Then
                clsFineUI.Grid.Filter = "" & ColumnName & " like '%" & Replace(SearchFor, "'", "''") & "%'"
            End If
        End If
        clsFineUI.Grid.OrderBy = "MeetingName"
        ' Filter and OrderBy are both assigned before the select command is built.
        clsFineUI.Grid.BuildSelectCommand()
        clsFineUI.Grid.UseSQLCompact = True
        clsFineUI.Grid.Update(Nothing)

    End Sub

    ''' <summary>
    ''' Compares the trimmed name case-insensitively against each column of the table and returns
    ''' the column's own spelling. For example, " meetingdate " returns "MeetingDate", and a name
    ''' with no match returns "".
    ''' </summary>
    Private Shared Function TableColumnName(TableName As String, FieldName As String) As String
        Dim Wanted As String = FieldName.Trim
        For Each Column As String In Split(SQLCompact.Table_FieldNames(TableName, False, ","), ",")
            If String.Equals(Column.Trim, Wanted, StringComparison.OrdinalIgnoreCase) Then
                Return Column.Trim
            End If
        Next
        Return ""
    End Function
 
End Class
