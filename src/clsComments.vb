' Stores and retrieves rows of the Comments table in a SQL Server Compact database through the
' SQLCompact helper, with one instance holding one row. Read fills an instance by ID and marks it
' as existing, so a later Save issues an UPDATE; a new instance, or one whose ID is -1, is
' INSERTed under the next ID after the current maximum. Shared members add comments, delete, count
' and look up single columns by key. ImportFile replaces every row tagged with a given SourceFile
' with rows parsed from comma-separated text, and ShowGrid configures the shared clsFineUI.Grid to
' list the table with an optional LIKE filter.
Imports System.Data.SqlServerCe
Imports Kimmo
Imports FineUI

Public Class clsComments
    ''' <summary>
    ''' An ID of -1 tells Save to allocate the next free ID before inserting; Read replaces whatever
    ''' value is here with the stored one.
    ''' </summary>
    Public Property ID As Int64 = 0
    Public Property ParentFile As String = ""
    Public Property ParentID As Int64 = 0
    Public Property ParentName As String = ""
    Public Property Comment As String = ""
    Public Property CommentDate As Date?
    Public Property CommentByID As Int64 = 0
    Public Property CommentByName As String = ""
    Public Property Age As Int64 = 0
    ''' <summary>
    ''' Chooses between INSERT and UPDATE in Save; True after construction, False after Read.
    ''' </summary>
    Public Property IsNew As Boolean = False

    Public Sub New()
        Me.IsNew = True
    End Sub

    ''' <summary>
    ''' Creates and stores a new comment in one call; the user ID and name default to 0 and an empty
    ''' string when not given.
    ''' </summary>
    Public Shared Sub Comments(ByVal sComment As String, ByVal sParentFile As String, ByVal iParentID As Integer, ByVal sParentName As String, Optional ByVal iUserID As Integer = 0, Optional ByVal sUserName As String = "")
        Dim clsC As New clsComments
        clsC.IsNew = True
        ' -1 makes Save take the current maximum ID plus one, so callers never choose the key.
        clsC.ID = -1
        clsC.ParentFile = sParentFile
        clsC.ParentID = iParentID
        clsC.ParentName = sParentName
        clsC.Comment = sComment
        ' Stamped with the local time at the moment of the call.
        clsC.CommentDate = Now
        clsC.CommentByID = iUserID
        clsC.CommentByName = sUserName
        clsC.Age = 0
        clsC.Save()
    End Sub

    ''' <summary>
    ''' Runs one DELETE per entry; Val reads the leading number of each string, so "12" and "12 "
    ''' both delete ID 12, while a non-numeric entry becomes 0.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))
        Dim i As Int32
        Dim StrID As String
        For i = 0 To Records.Count - 1
            StrID = Records(i).ToString()
            ' Val returns a number, so only digits reach the SQL text.
            SQLCompact.RunQuery("delete from Comments where ID = " & Val(StrID), True)
        Next i
    End Sub

    Public Shared Sub DeleteByID(ByVal StrID As String)
        SQLCompact.RunQuery("delete from Comments where ID = " & Val(StrID), True)
    End Sub

    Public Shared Sub DeleteForFile(ByVal StrID As String)
        ' Matches on SourceFile, the column ImportFile fills, not on ID; single quotes are doubled
        ' so a name like O'Brien stays inside the string literal.
        SQLCompact.RunQuery("delete from [Comments] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub

    ''' <summary>
    ''' COUNT(ID) counts only rows whose ID is not null; cRecs stays 0 if the result set has no row.
    ''' </summary>
    Public Shared Function Count() As Integer
        Dim ds As New DataSet
        Dim cRecs As Integer
        ds = SQLCompact.OpenDataSet("select count(ID) as Records from [Comments]")
        If ds.Tables(0).Rows.Count > 0 Then
            cRecs = CInt(ds.Tables(0).Rows(0)("Records"))
        End If
        ds.Dispose()
        Return cRecs
    End Function

    Public Shared Function Exists(ByVal sID As String) As Boolean
        Return SQLCompact.RecordExists("Comments", "ID", sID, "Long")
    End Function

    ''' <summary>
    ''' Loads one row by ID; it relies on the seek returning at least one row, since it reads
    ''' Rows(0) without checking, so use Exists first when the ID may be missing.
    ''' </summary>
    Public Sub Read(ByVal sID As String)
        Dim ds As New DataSet
        ds = SQLCompact.RecordSeek("Comments", "ID", sID, "*", "Long")

        Dim dr As DataRow

        dr = ds.Tables(0).Rows(0)
        ' Val turns the stored number text back into a number, and an empty value becomes 0.
        Me.ID = Val(dr("ID").ToString)
        Me.ParentFile = dr("ParentFile").ToString
        Me.ParentID = Val(dr("ParentID").ToString)
        Me.ParentName = dr("ParentName").ToString
        Me.Comment = dr("Comment").ToString
        ' A null or empty CommentDate, or text that is not a date, leaves CommentDate as Nothing,
        ' which Save later writes back as DBNull.
        If dr("CommentDate").ToString = "" Then
            Me.CommentDate = Nothing
        Else
            Me.CommentDate = IIf(IsDate(dr("CommentDate")), CDate(dr("CommentDate")), Nothing)
        End If
        Me.CommentByID = Val(dr("CommentByID").ToString)
        Me.CommentByName = dr("CommentByName").ToString
        Me.Age = Val(dr("Age").ToString)

        ' Marks the instance as an existing row, so Save issues an UPDATE for it.
        Me.IsNew = False

        ds.Dispose()
    End Sub

#Region "Get ID by field"
    ''' <summary>
    ''' Each function in this region finds the IDs of rows whose named column equals the value,
    ''' passing ";" as the delimiter and the type name of the searched column.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As Int64) As String
        Return SQLCompact.RecordReadToMv("Comments", "ID", ID.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByParentFile(ByVal ParentFile As String) As String
        Return SQLCompact.RecordReadToMv("Comments", "ParentFile", ParentFile.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByParentID(ByVal ParentID As Int64) As String
        Return SQLCompact.RecordReadToMv("Comments", "ParentID", ParentID.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByParentName(ByVal ParentName As String) As String
        Return SQLCompact.RecordReadToMv("Comments", "ParentName", ParentName.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByComment(ByVal Comment As String) As String
        Return SQLCompact.RecordReadToMv("Comments", "Comment", Comment.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByCommentDate(ByVal CommentDate As Date) As String
        Return SQLCompact.RecordReadToMv("Comments", "CommentDate", CommentDate.ToString, "ID", ";", "Date")
    End Function
    Public Shared Function IDByCommentByID(ByVal CommentByID As Int64) As String
        Return SQLCompact.RecordReadToMv("Comments", "CommentByID", CommentByID.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByCommentByName(ByVal CommentByName As String) As String
        Return SQLCompact.RecordReadToMv("Comments", "CommentByName", CommentByName.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByAge(ByVal Age As Int64) As String
        Return SQLCompact.RecordReadToMv("Comments", "Age", Age.ToString, "ID", ";", "Long")
    End Function
#End Region

#Region "Get field string return by ID"
    ''' <summary>
    ''' This overload takes the ID as text; the functions in this region all search the ID column,
    ''' so each passes "Long" and differs only in the column it returns.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Comments", "ID", ID, "ID", ";", "Long")
    End Function
    Public Shared Function ParentFileByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Comments", "ID", ID, "ParentFile", ";", "Long")
    End Function
    Public Shared Function ParentIDByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Comments", "ID", ID, "ParentID", ";", "Long")
    End Function
    Public Shared Function ParentNameByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Comments", "ID", ID, "ParentName", ";", "Long")
    End Function
    Public Shared Function CommentDateByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Comments", "ID", ID, "CommentDate", ";", "Long")
    End Function
    Public Shared Function CommentByIDByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Comments", "ID", ID, "CommentByID", ";", "Long")
    End Function
    Public Shared Function CommentByNameByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Comments", "ID", ID, "CommentByName", ";", "Long")
    End Function
    Public Shared Function AgeByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Comments", "ID", ID, "Age", ";", "Long")
    End Function
#End Region

    ''' <summary>
    ''' Each list function returns the distinct values of one column formatted with "{0}"; bAddNone,
    ''' bIsDate and FldDelim are passed through to TableDistinctList unchanged.
    ''' </summary>
    Public Shared Function IDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Comments", "ID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ParentFileList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Comments", "ParentFile", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ParentIDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Comments", "ParentID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ParentNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Comments", "ParentName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function CommentList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Comments", "Comment", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function CommentDateList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Comments", "CommentDate", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function CommentByIDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Comments", "CommentByID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function CommentByNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Comments", "CommentByName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function AgeList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Comments", "Age", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    ''' <summary>
    ''' Replaces all rows previously imported under SourceFile: those are deleted first, then each
    ''' non-empty CRLF-separated line of FileData is inserted as a new row tagged with SourceFile.
    ''' </summary>
    Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)
        Dim cmdCe As New SqlCeCommand()

        ' Removing the old rows before inserting makes a repeated import of the same file replace
        ' its rows rather than add copies.
        SQLCompact.RunQuery("delete from [Comments] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)

        Dim SQL As String
        Dim NewID As Integer, i As Integer
        Dim rowstr As String
        Dim imin As Integer, imax As Integer
        Dim celldata() As String
        Dim arrRows() As String
        arrRows = Split(FileData, vbCrLf)
        imin = LBound(arrRows, 1)
        imax = UBound(arrRows, 1)
        For i = imin To imax
            rowstr = arrRows(i).Trim()
            ' Blank or whitespace-only lines are skipped.
            If Len(rowstr) = 0 Then Continue For
            ' Each comma starts a new field, so a value that itself contains a comma spills into
            ' the following field.
            celldata = Split(rowstr, ",")
            ' Pads or cuts the array to nine elements; missing trailing fields become Nothing, and
            ' the & "" below turns them into empty strings.
            ReDim Preserve celldata(8)
            Dim c0, c1, c2, c3, c4, c5, c6, c7, c8 As String
            c0 = celldata(0).Trim()
            ' Fields map in order: first to ParentFile, then ParentID, ParentName, Comment,
            ' CommentDate, CommentByID, CommentByName and Age. For "notes.txt,5,Intro,Hello" this
            ' gives ParentFile "notes.txt", ParentID 5, ParentName "Intro", Comment "Hello", a
            ' null date and zeros for the rest.
            c1 = celldata(0).Trim()
            c2 = (celldata(1) & "").Trim()
            c3 = (celldata(2) & "").Trim()
            c4 = (celldata(3) & "").Trim()
            c5 = (celldata(4) & "").Trim()
            c6 = (celldata(5) & "").Trim()
            c7 = (celldata(6) & "").Trim()
            c8 = (celldata(7) & "").Trim()
            ' The ID is taken as the table maximum plus one for every line, after the previous
            ' line's insert, so IDs of imported rows follow one after another; any ID in the text
            ' is not used.
            NewID = Val(SQLCompact.TableMaxValue("Comments", "ID", "") + 1)
            SQL = "INSERT INTO Comments (ID,ParentFile,ParentID,ParentName,Comment,CommentDate,CommentByID,CommentByName,Age,SourceFile) VALUES (@ID,@ParentFile,@ParentID,@ParentName,@Comment,@CommentDate,@CommentByID,@CommentByName,@Age,@SourceFile)"
            cmdCe = SQLCompact.OpenCommand(SQL)
            With cmdCe
                .Parameters.Clear()
                .Parameters.AddWithValue("@ID", NewID)
                .Parameters.AddWithValue("@ParentFile", c1)
                .Parameters.AddWithValue("@ParentID", Val(c2))
                .Parameters.AddWithValue("@ParentName", c3)
                .Parameters.AddWithValue("@Comment", c4)
                ' An empty date field, or one IsDate rejects, is stored as DBNull rather than
                ' failing the insert.
                If Len(c5) = 0 Then
                    .Parameters.AddWithValue("@CommentDate", System.DBNull.Value)
                Else
                    .Parameters.AddWithValue("@CommentDate", If(IsDate(c5), CObj(CDate(c5)), System.DBNull.Value))
                End If
                ' Val gives 0 for empty or non-numeric text, so numeric columns never receive
                ' text.
                .Parameters.AddWithValue("@CommentByID", Val(c6))
                .Parameters.AddWithValue("@CommentByName", c7)
                .Parameters.AddWithValue("@Age", Val(c8))
                .Parameters.AddWithValue("@SourceFile", SourceFile)
                .ExecuteNonQuery()
                ' The connection is closed after every row.
                SQLCompact.Connection.Close()
            End With
        Next
    End Sub

    ''' <summary>
    ''' Writes the instance to the table: INSERT when IsNew, otherwise UPDATE of the row with the
    ''' same ID.
    ''' </summary>
    Public Sub Save()
        Dim cmdCe As New SqlCeCommand()

        ' Example: with a highest stored ID of 41, a comment created with ID -1 is saved as 42;
        ' IsNew is forced True because that ID cannot exist yet.
        If Me.ID = -1 Then
            Me.ID = SQLCompact.TableMaxValue("Comments", "ID", "") + 1
            Me.IsNew = True
        End If

        Dim SQL As String
        If Me.IsNew Then
            SQL = "INSERT INTO Comments (ID,ParentFile,ParentID,ParentName,Comment,CommentDate,CommentByID,CommentByName,Age) VALUES (@ID,@ParentFile,@ParentID,@ParentName,@Comment,@CommentDate,@CommentByID,@CommentByName,@Age)"
        Else
            ' The WHERE clause uses the same @ID as the SET, so the ID itself never changes on
            ' update.
            SQL = "UPDATE Comments SET ID = @ID, ParentFile = @ParentFile, ParentID = @ParentID, ParentName = @ParentName, Comment = @Comment, CommentDate = @CommentDate, CommentByID = @CommentByID, CommentByName = @CommentByName, Age = @Age WHERE ID = @ID"
        End If
        cmdCe = SQLCompact.OpenCommand(SQL)
        With cmdCe
            .Parameters.Clear()
            ' Val turns each Int64 into a Double parameter value.
            .Parameters.AddWithValue("@ID", Val(Me.ID))
            .Parameters.AddWithValue("@ParentFile", Me.ParentFile)
            .Parameters.AddWithValue("@ParentID", Val(Me.ParentID))
            .Parameters.AddWithValue("@ParentName", Me.ParentName)
            .Parameters.AddWithValue("@Comment", Me.Comment)
            ' IsDate is False for a CommentDate of Nothing, so an unset date is written as DBNull.
            .Parameters.AddWithValue("@CommentDate", IIf(IsDate(Me.CommentDate), Me.CommentDate, System.DBNull.Value))
            .Parameters.AddWithValue("@CommentByID", Val(Me.CommentByID))
            .Parameters.AddWithValue("@CommentByName", Me.CommentByName)
            .Parameters.AddWithValue("@Age", Val(Me.Age))
            .ExecuteNonQuery()
            ' The connection is closed after the statement and the command disposed below.
            SQLCompact.Connection.Close()
        End With
        cmdCe.Dispose()
    End Sub

    ''' <summary>
    ''' Fills grdViews through the shared clsFineUI.Grid settings: they are cleared first so nothing
    ''' from an earlier grid carries over, then set, columns added, the filter applied, and only
    ''' then is the select command built and the grid updated.
    ''' </summary>
    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, ByVal SearchField As String, ByVal SearchFor As String)
        clsFineUI.Grid.Clear(grdViews, "", "")

        clsFineUI.Grid.TableName = "Comments"
        clsFineUI.Grid.DataKeyNames = "ID"
        ' Shows 21 rows per page.
        clsFineUI.Grid.PageSize = 21
        clsFineUI.Grid.AllowPaging = True
        clsFineUI.Grid.AllowSorting = True
        clsFineUI.Grid.LoadMask = False
        clsFineUI.Grid.Title = "Comments"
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
        clsFineUI.Grid.ToolTipField = "Comment"
        clsFineUI.Grid.IsDatabasePaging = False
        clsFineUI.Grid.ShowGridHeader = True
        clsFineUI.Grid.EnableHeaderMenu = True
        clsFineUI.Grid.EnableColumnHide = True

        ' The last AddColumn argument list gives field, header, format, width and alignment;
        ' numbers align right and text left.
        clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("ParentFile", "ParentFile", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("ParentID", "ParentID", "{0}", "", "", False, "90", FineUI.TextAlign.Right, False)
        clsFineUI.Grid.AddColumn("ParentName", "ParentName", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("Comment", "Comment", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        ' Dates show as day/month/year, for example 05/03/2024.
        clsFineUI.Grid.AddColumn("CommentDate", "CommentDate", "{0:dd/MM/yyyy}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("CommentByID", "CommentByID", "{0}", "", "", False, "90", FineUI.TextAlign.Right, False)
        clsFineUI.Grid.AddColumn("CommentByName", "CommentByName", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("Age", "Age", "{0}", "", "", False, "90", FineUI.TextAlign.Right, False)
        ' Adds the edit, clone and delete actions after the data columns.
        clsFineUI.Grid.AddEditCloneDelete()

        ' Filtering applies only when both the field and the text are non-empty; otherwise every
        ' row is listed.
        If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
            ' SearchField goes into the filter text as written, so it is checked against the known
            ' column names first; an unknown field leaves the grid unfiltered.
            If IsCommentsColumn(SearchField) Then
                ' Quotes in the search text are doubled, so searching O'Neil gives ParentName like
                ' '%O''Neil%' as a substring match.
                clsFineUI.Grid.Filter = SearchField & " like '%" & Replace(SearchFor, "'", "''") & "%'"
            End If
        End If

        clsFineUI.Grid.BuildSelectCommand()
        clsFineUI.Grid.Update(Nothing)
    End Sub

    ''' <summary>
    ''' Case is ignored, so "comment" and "COMMENT" both pass; the caller's spelling is what ends up
    ''' in the filter.
    ''' </summary>
    Private Shared Function IsCommentsColumn(ByVal sField As String) As Boolean
        For Each sCol As String In New String() {"ID", "ParentFile", "ParentID", "ParentName", "Comment", "CommentDate", "CommentByID", "CommentByName", "Age"}
            If String.Equals(sCol, sField, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function
End Class
