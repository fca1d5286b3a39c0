' Keeps the Document_Status lookup table, one ID and one Description per row, in a SQL Server
' Compact database through the SQLCompact helper. An instance holds one row: Read loads it and
' marks it as existing, and Save inserts or updates it. Shared methods delete, count, look up and
' list rows directly. ImportFile rebuilds the rows tagged with one SourceFile from comma-separated
' lines, taking each ID from the table's maximum. ShowGrid configures the shared clsFineUI.Grid to
' page, filter and sort this table.
Imports Kimmo
Imports System.Data
Public Class clsDocumentStatus
    Public Property ID() As Long = 0
    Public Property Description() As String = ""

    ''' <summary>
    ''' Set to True by New and to False by Read; Save reads it to choose INSERT or UPDATE.
    ''' </summary>
    Public Property IsNew As Boolean = False

    Public Sub New()
        IsNew = True
    End Sub
    ''' <summary>
    ''' Runs one DELETE per entry. Val keeps only the leading number, so "5" and "5x" both delete ID
    ''' 5, and "x" deletes ID 0.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))
        Dim i As Integer
        Dim StrID As String
        For i = 0 To Records.Count - 1
            StrID = Records.Item(i).ToString
            SQLCompact.RunQuery("delete from Document_Status where ID = " & Val(StrID), True)
        Next
    End Sub
    ''' <summary>
    ''' Val turns the text into a number before it is concatenated, so only digits reach the SQL.
    ''' </summary>
    Public Shared Sub DeleteByID(ByVal StrID As String)
        Dim StrSql As String
        StrSql = "delete from Document_Status where ID = " & Val(StrID)
        SQLCompact.RunQuery(StrSql, True)
    End Sub
    ''' <summary>
    ''' Removes the rows whose SourceFile equals the given name; quotes are doubled so a name such
    ''' as it's.csv stays one literal.
    ''' </summary>
    Public Shared Sub DeleteForFile(ByVal StrID As String)
        SQLCompact.RunQuery("delete from [Document_Status] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub
    ''' <summary>
    ''' An aggregate count always returns one row, so reading Rows(0) is valid even when the table
    ''' is empty.
    ''' </summary>
    Public Shared Function Count() As Integer
        Dim Ds As New DataSet
        Dim Records As Integer
        Ds = SQLCompact.OpenDataSet("select count(ID) as Records from [Document_Status]")
        Records = CInt(Ds.Tables(0).Rows(0).Item("Records"))
        Ds.Dispose()
        Return Records
    End Function
    ''' <summary>
    ''' No Try block here, so any exception from RecordExists reaches the caller rather than
    ''' becoming False.
    ''' </summary>
    Public Shared Function Exists(ByVal sID As String) As Boolean
        Return SQLCompact.RecordExists("Document_Status", "ID", sID, "Long")
    End Function
    ''' <summary>
    ''' Loads the first matching row into this instance; Rows(0) needs at least one row to exist.
    ''' Clearing IsNew means a later Save updates this row.
    ''' </summary>
    Public Sub Read(ByVal sID As String)
        Dim Ds As New DataSet
        Ds = SQLCompact.RecordSeek("Document_Status", "ID", sID, "*", "Long")
        Dim Row As DataRow
        Row = Ds.Tables(0).Rows(0)
        ID = Val(Row.Item("ID").ToString)
        Description = Row.Item("Description").ToString
        IsNew = False
        Ds.Dispose()
    End Sub
    ''' <summary>
    ''' Overloads for a Long or a text ID; both return the ID column of the rows matching that ID,
    ''' with ";" passed to RecordReadToMv as the delimiter.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As Long) As String
        Return SQLCompact.RecordReadToMv("Document_Status", "ID", ID.ToString, "ID", ";", "Long")
    End Function
    ''' <summary>
    ''' Looks the row up by Description, compared as "String", and returns its ID column.
    ''' </summary>
    Public Shared Function IDByDescription(ByVal Description As String) As String
        Return SQLCompact.RecordReadToMv("Document_Status", "Description", Description.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Document_Status", "ID", ID, "ID", ";", "Long")
    End Function
    Public Shared Function DescriptionByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Document_Status", "ID", ID, "Description", ";", "Long")
    End Function
    ''' <summary>
    ''' Returns the distinct ID values through TableDistinctList; the optional flags and delimiter
    ''' are passed on unchanged, as in DescriptionList.
    ''' </summary>
    Public Shared Function IDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Document_Status", "ID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function DescriptionList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Document_Status", "Description", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ''' <summary>
    ''' Clears the rows previously imported from SourceFile, then inserts one row per non-blank CR
    ''' LF line of FileData, so repeating an import replaces its rows.
    ''' </summary>
    Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)
        Dim CmAdd As New Data.SqlServerCe.SqlCeCommand
        Dim ActComd As String
        Dim z As Integer
        Dim u As Integer
        Dim Flds() As String
        Dim sVal As String
        Dim sRow As String
        SQLCompact.RunQuery("delete from [Document_Status] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)
        Dim sRows() As String
        Dim iLBound As Integer
        Dim iUBound As Integer
        sRows = Split(FileData, vbCrLf)
        iLBound = LBound(sRows)
        iUBound = UBound(sRows)
        ' Each line is trimmed first, so lines holding only spaces count as blank and are skipped.
        For u = iLBound To iUBound
            sRow = sRows(u).Trim
            If Len(sRow) = 0 Then
                Continue For
            End If
            Flds = Split(sRow, ",")
            ' Pads or cuts the fields to exactly two. For "open" alone, Flds(1) is Nothing, and
            ' Trim below returns an empty string for it.
            ReDim Preserve Flds(1)
            Dim strDescription As String
            Dim strSecondField As String
            strSecondField = Trim(Flds(1)).ToUpper
            ' Descriptions are trimmed and uppercased: " open , 3" is stored as OPEN.
            strDescription = Flds(0).Trim.ToUpper
            ' Re-reads the maximum ID for every line, so with a maximum of 2 the next two lines
            ' get 3 and 4.
            z = Val(SQLCompact.TableMaxValue("Document_Status", "ID", "") + 1)
            ActComd = "INSERT INTO Document_Status (ID,Description,SourceFile) VALUES (@ID,@Description,@SourceFile)"
            CmAdd = SQLCompact.OpenCommand(ActComd)
            With CmAdd
                .Parameters.Clear()
                .Parameters.AddWithValue("@ID", z)
                .Parameters.AddWithValue("@Description", strDescription)
                .Parameters.AddWithValue("@SourceFile", SourceFile)
                .ExecuteNonQuery()
                ' Closes the shared connection after each insert; the command is then disposed
                ' before the next line.
                SQLCompact.Connection.Close()
            End With
            CmAdd.Dispose()
        Next
    End Sub
    Public Sub Save()
        Dim CmAdd As New Data.SqlServerCe.SqlCeCommand
        Dim ActComd As String
        If ID.Equals(-1) Then
            ID = SQLCompact.TableMaxValue("Document_Status", "ID", "") + 1
            IsNew = True
        End If
        If IsNew Then
            ActComd = "INSERT INTO Document_Status (ID,Description) VALUES (@ID,@Description)"
        Else
            ActComd = "UPDATE Document_Status SET ID = @ID, Description = @Description WHERE ID = @ID"
        End If
        CmAdd = SQLCompact.OpenCommand(ActComd)
        With CmAdd
            .Parameters.Clear()
            .Parameters.AddWithValue("@ID", Val(ID))
            .Parameters.AddWithValue("@Description", Description)
            .ExecuteNonQuery()
            SQLCompact.Connection.Close()
        End With
        CmAdd.Dispose()
    End Sub
    ''' <summary>
    ''' Configures the shared clsFineUI.Grid, not grdViews, which is passed only to Clear; the grid
    ''' is cleared before any property is set.
    ''' </summary>
    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, ByVal SearchField As String, ByVal SearchFor As String)
        clsFineUI.Grid.Clear(grdViews, "", "")
        clsFineUI.Grid.TableName = "Document_Status"
        clsFineUI.Grid.DataKeyNames = "ID"
        clsFineUI.Grid.PageSize = 21

        clsFineUI.Grid.AllowPaging = True
        clsFineUI.Grid.AllowSorting = True
        clsFineUI.Grid.LoadMask = False
        clsFineUI.Grid.Title = "Document Status"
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

        clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("Description", "Description", "{0}", "", "", True, "90", FineUI.TextAlign.Left, False)

        clsFineUI.Grid.AddEditCloneDelete()
        clsFineUI.Grid.AddLikeComment()
        ' Filters only when both arguments are non-empty. The column name is bracketed with ]
        ' doubled and the text quoted with ' doubled: Description and a]b give [Description] like
        ' '%a]b%'.
        If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
            clsFineUI.Grid.Filter = "[" & Replace(SearchField, "]", "]]") & "] like '%" & Replace(SearchFor, "'", "''") & "%'"
        End If
        ' Rows are always ordered by Description, and these values are set before
        ' BuildSelectCommand and Update run.
        clsFineUI.Grid.OrderBy = "Description"
        clsFineUI.Grid.BuildSelectCommand()
        clsFineUI.Grid.UseSQLCompact = True
        clsFineUI.Grid.Update(Nothing)
    End Sub
End Class
