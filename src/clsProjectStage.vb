' Keeps project stage rows (an ID, a description and, for imported rows, the source file) in the
' Project_Stage table of a SQL Server Compact database through the SQLCompact helper. An instance
' holds one row: Read loads it and clears IsNew, and Save then picks INSERT or UPDATE from IsNew
' and ID. Shared members delete, count, look up and list rows without an instance. ImportFile
' replaces all rows from one source file with lines of comma-separated text, and ShowGrid binds
' the table to a FineUI grid with an optional filter.
Imports System.Data.SqlServerCe
Imports System.Data.OleDb
Imports FineUI
Imports Kimmo

Public Class clsProjectStage

    ''' <summary>
    ''' Defaults to 0, not -1, so a new stage saved without setting ID is inserted with ID 0; only
    ''' -1 makes Save allocate the next ID.
    ''' </summary>
    Property ID As Long = 0
    Property Description As String = ""
    ''' <summary>
    ''' True makes Save issue an INSERT; the constructor sets it and Read clears it.
    ''' </summary>
    Property IsNew As Boolean = False

    Public Sub New()
        IsNew = True
    End Sub

    ''' <summary>
    ''' Each entry goes through Val, which reads leading digits and gives 0 when there are none, so
    ''' "12" and "12abc" both delete ID 12 and "abc" targets ID 0. One statement runs per entry, in
    ''' list order; an empty list runs none.
    ''' </summary>
    Public Overloads Shared Sub Delete(ByRef Records As List(Of String))
        Dim i As Integer
        Dim sID As String

        For i = 0 To Records.Count - 1
            sID = Records(i).ToString
            SQLCompact.RunQuery("delete from Project_Stage where ID = " & Val(sID), True)
        Next
    End Sub

    ''' <summary>
    ''' Uses the same Val conversion as Delete, for a single ID.
    ''' </summary>
    Public Overloads Shared Sub DeleteByID(ByVal StrID As String)
        SQLCompact.RunQuery("delete from Project_Stage where ID = " & Val(StrID), True)
    End Sub

    ''' <summary>
    ''' Removes every row tagged with this source file; single quotes are doubled so a name
    ''' containing one stays inside the string literal.
    ''' </summary>
    Public Overloads Shared Sub DeleteForFile(ByVal StrID As String)
        Call SQLCompact.RunQuery("delete from [Project_Stage] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub

    Public Shared Function Count() As Integer
        Dim DS As DataSet

        DS = New DataSet
        DS = SQLCompact.OpenDataSet("select count(ID) as Records from [Project_Stage]")
        ' count(ID) always returns exactly one row, so Rows(0) exists even on an empty table,
        ' where the result is 0.
        Count = CInt(DS.Tables(0).Rows(0).Item("Records"))
        Call DS.Dispose()
    End Function

    Public Shared Function Exists(ByVal sID As String) As Boolean
        Try
            ' Any exception from the lookup, such as an ID that is not numeric, is reported as
            ' False rather than thrown.
            Exists = SQLCompact.RecordExists("Project_Stage", "ID", sID, "Long")
        Catch ex As Exception
            Exists = False
        End Try
    End Function

    ''' <summary>
    ''' A row with this ID must exist; otherwise the seek returns no rows and Rows(0) throws.
    ''' Afterwards IsNew is False, so the next Save updates this row.
    ''' </summary>
    Public Sub Read(ByVal sID As String)
        Dim DS As DataSet
        Dim DR As DataRow

        DS = New DataSet
        DS = SQLCompact.RecordSeek("Project_Stage", "ID", sID, "*", "Long")
        DR = DS.Tables(0).Rows(0)
        ID = Val(DR.Item("ID").ToString)
        Description = DR.Item("Description").ToString
        IsNew = False
        DS.Dispose()
    End Sub

    ''' <summary>
    ''' The Long and String overloads both search the ID column as type "Long" and read the ID
    ''' column back.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As Long) As String
        Return SQLCompact.RecordReadToMv("Project_Stage", "ID", ID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByDescription(ByVal Description As String) As String
        Return SQLCompact.RecordReadToMv("Project_Stage", "Description", Description.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Project_Stage", "ID", ID, "ID", ";", "Long")
    End Function

    Public Shared Function DescriptionByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("Project_Stage", "ID", ID, "Description", ";", "Long")
    End Function

    Public Shared Function IDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Project_Stage", "ID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function DescriptionList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("Project_Stage", "Description", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    ''' <summary>
    ''' Rows from SourceFile are deleted first, so importing the same file twice leaves one copy.
    ''' Each non-blank line then becomes one row whose Description is the first comma field, trimmed
    ''' and upper-cased: " design , x " is stored as "DESIGN".
    ''' </summary>
    Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)
        Dim Command As New SqlCeCommand
        Dim sSQL As String
        Dim ID As Int32
        Dim I As Int32
        Dim S As String
        Dim mvData() As String
        Dim Lines() As String
        Dim First As Int32
        Dim Last As Int32
        Dim Description As String
        Dim sSecondField As String

        ' First, remove any data imported from this source file
        Call SQLCompact.RunQuery("delete from [Project_Stage] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)
        ' Splits on vbNewLine (CR LF), so text whose lines end in a bare LF stays one line.
        Lines = Split(FileData, vbNewLine)

        First = LBound(Lines)
        Last = UBound(Lines)
        For I = First To Last
            S = Lines(I).Trim
            If Len(S) = 0 Then Continue For
            mvData = Split(S, ",")
            ' Resizes to exactly two elements: a line without a comma gains an empty second
            ' element so mvData(1) can be read, and fields after the second are dropped.
            ReDim Preserve mvData(1)
            sSecondField = Trim(mvData(1)).ToUpper
            Description = mvData(0).Trim.ToUpper
            ' The maximum is queried again for every line, and each row is inserted before the
            ' next query, so consecutive lines get consecutive IDs.
            ID = Val(SQLCompact.TableMaxValue("Project_Stage", "ID", "") + 1)
            sSQL = "INSERT INTO Project_Stage (ID,Description,SourceFile) VALUES (@ID,@Description,@SourceFile)"
            Command = SQLCompact.OpenCommand(sSQL)
            With Command
                .Parameters.Clear()
                .Parameters.AddWithValue("@ID", ID)
                .Parameters.AddWithValue("@Description", Description)
                .Parameters.AddWithValue("@SourceFile", SourceFile)
                .ExecuteNonQuery()
                SQLCompact.Connection.Close()
            End With
        Next
    End Sub

    Public Sub Save()
        Dim Command As New SqlCeCommand
        Dim sSQL As String

        ' ID -1 means allocate: the next ID is the maximum plus one, and the row is inserted
        ' whatever IsNew held.
        If ID = -1 Then
            ID = SQLCompact.TableMaxValue("Project_Stage", "ID", "") + 1
            IsNew = True
        End If
        If IsNew Then
            sSQL = "INSERT INTO Project_Stage (ID,Description) VALUES (@ID,@Description)"
        Else
            ' ID is both assigned and matched, so an update changes only Description; Save cannot
            ' renumber an existing row.
            sSQL = "UPDATE Project_Stage SET ID = @ID, Description = @Description WHERE ID = @ID"
        End If
        Command = SQLCompact.OpenCommand(sSQL)
        With Command
            .Parameters.Clear()
            .Parameters.AddWithValue("@ID", Val(ID))
            .Parameters.AddWithValue("@Description", Description)
            .ExecuteNonQuery()
            SQLCompact.Connection.Close()
        End With
        Command.Dispose()
    End Sub

    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, ByVal SearchField As String, ByVal SearchFor As String)
        With New clsFineUI.Grid
            .Clear(grdViews, "", "")
            .TableName = "Project_Stage"
            .DataKeyNames = "ID"
            .PageSize = 21
            .AllowPaging = True
            .AllowSorting = True
            .LoadMask = False
            .Title = "Project Stage"
            .ShowBorder = False
            .ShowHeader = False
            .EnableRowNumber = False
            .AutoHeight = True
            .AutoPostBack = False
            .EnableCheckBoxSelect = True
            .AutoWidth = True
            .EnableAlternateRowColor = True
            .EnableCollapse = True
            .EnableMouseOverColor = True
            .EnableMultiSelect = True
            .EnableViewState = False
            .EnableAjax = True
            .ColumnLines = True
            .ToolTipField = "Description"
            .IsDatabasePaging = False
            .ShowGridHeader = True
            .EnableHeaderMenu = True
            .EnableColumnHide = True

            .AddColumn("ID", "ID", "{0}", , , False, "50")
            .AddColumn("Description", "Description", "{0}", , , True, "90")
            .AddEditCloneDelete()
            .AddLikeComment()
            ' The filter is applied only when both arguments are non-empty. The field name has "]"
            ' doubled inside brackets and the value has quotes doubled: "Description" and "it's"
            ' give [Description] like '%it''s%'.
            If Len(SearchField) > 0 And Len(SearchFor) > 0 Then .Filter = "[" & Replace(SearchField, "]", "]]") & "] like '%" & Replace(SearchFor, "'", "''") & "%'"
            .OrderBy = "Description"
            ' Filter and OrderBy are assigned before BuildSelectCommand is called, and
            ' UseSQLCompact before Update.
            .BuildSelectCommand()
            .UseSQLCompact = True
            .Update(Nothing)
        End With
    End Sub

End Class
