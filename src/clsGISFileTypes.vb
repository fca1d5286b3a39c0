' Stores GIS file type names in the GIS_FileTypes table and shows them in a FineUI grid. Instances
' carry one row through Read and Save, or through the fixed-column SaveOriginal. Shared members
' delete rows, count them, look up values, list distinct values and bulk-import lines of text
' tagged with a source file. ImportFile first deletes that file's rows, so repeating an import
' replaces its rows instead of duplicating them. ShowGrid sets the shared clsFineUI.Grid settings,
' so it clears them before it configures the table, the columns and an optional filter.
Imports System.Data.SqlServerCe
Imports System.Data
Imports Kimmo

Public Class clsGISFileTypes

    Property ID() As Int64
    Property FileTypeName() As String
    Property IsNew() As Boolean
    Property FieldsToUpdate As String
    Property DateFields As String

    Public Sub New()

        ' Save allocates a new ID only when ID is -1, so a new object saved with this ID of 0 and
        ' IsNew set to True is inserted with ID 0.
        Me.ID = 0
        Me.FileTypeName = ""
        Me.IsNew = False
        Me.FieldsToUpdate = "*"
        ' With an empty list, Save binds no column as a date.
        Me.DateFields = ""

        Me.IsNew = True

    End Sub

    ''' <summary>
    ''' Each entry goes through CInt, so a non-numeric entry throws and stops the loop after the
    ''' earlier rows are already deleted; the list itself is not changed.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))

        Dim iRecord As Integer, sRecord As String

        For iRecord = 0 To Records.Count - 1
            sRecord = Records(iRecord).ToString
            SQLCompact.RunQuery("delete from GIS_FileTypes where ID = " & CInt(sRecord), True)
        Next

    End Sub

    Public Shared Sub DeleteByID(ByVal StrID As String)
        ' CInt throws on non-numeric text instead of falling back to 0.
        SQLCompact.RunQuery("delete from GIS_FileTypes where ID = " & CInt(StrID), True)
    End Sub
    Public Shared Sub DeleteForFile(ByVal StrID As String)
        ' The value is matched against SourceFile, not ID; single quotes are doubled to keep it a
        ' valid SQL literal, so a'b.csv becomes 'a''b.csv'.
        SQLCompact.RunQuery("delete from [GIS_FileTypes] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub

    Public Shared Function Count() As Integer

        Dim ds As New System.Data.DataSet, rowCount As Integer
        ' count(ID) skips null IDs, and an aggregate with no GROUP BY returns one row even for an
        ' empty table, so Rows(0) is present.
        ds = Kimmo.SQLCompact.OpenDataSet("select count(ID) as Records from [GIS_FileTypes]")
        rowCount = CInt(ds.Tables(0).Rows(0).Item("Records"))
        ds.Dispose()
        Return rowCount

    End Function

    Public Shared Function Exists(ByVal sID As String) As Boolean

        ' Any exception from the lookup is returned as False, so a failure looks the same as a
        ' missing row.
        Try
            Return SQLCompact.RecordExists("GIS_FileTypes", "ID", sID, "Long")
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Takes the first row the seek returns for a numeric ID and clears IsNew, so a later Save
    ''' updates that row.
    ''' </summary>
    Public Sub Read(ByVal sID As String)

        Dim Rows As New DataSet

        Rows = SQLCompact.RecordSeek("GIS_FileTypes", "ID", sID, "*", "Long")

        With Rows.Tables(0).Rows(0)

            Me.ID = Val(.Item("ID").ToString())
            Me.FileTypeName = .Item("FileTypeName").ToString()
            Me.IsNew = False

        End With

        Rows.Dispose()

    End Sub

    ''' <summary>
    ''' Both IDByID overloads, one taking a Long and one a String, match ID with the "Long" type and
    ''' return the ID column through RecordReadToMv with ';' as the delimiter argument.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As Long) As String
        Return SQLCompact.RecordReadToMv("GIS_FileTypes", "ID", ID.ToString(), "ID", ";", "Long")
    End Function
    ''' <summary>
    ''' Matches by name with the "String" type, while the ID lookups use "Long".
    ''' </summary>
    Public Shared Function IDByFileTypeName(ByVal FileTypeName As String) As String
        Return SQLCompact.RecordReadToMv("GIS_FileTypes", "FileTypeName", FileTypeName.ToString(), "ID", ";", "String")
    End Function
    Public Shared Function IDByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_FileTypes", "ID", ID, "ID", ";", "Long")
    End Function
    Public Shared Function FileTypeNameByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_FileTypes", "ID", ID, "FileTypeName", ";", "Long")
    End Function
    ''' <summary>
    ''' Both list functions return distinct column values formatted by "{0}", passing bAddNone,
    ''' bIsDate and FldDelim through unchanged.
    ''' </summary>
    Public Shared Function IDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False,
                                           Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_FileTypes", "ID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function FileTypeNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False,
                                           Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_FileTypes", "FileTypeName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)

        Dim oCommand As New SqlCeCommand

        'clear the records first
        SQLCompact.RunQuery("delete from [GIS_FileTypes] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)

        Dim sSQL As String, iID As Integer

        'then re-import them
        Dim strLine As String, sLines() As String, iLine As Integer
        Dim iLBound As Integer, iUBound As Integer
        ' Lines are split on vbNewLine (CR LF), and blank or whitespace-only lines are skipped
        ' below.
        sLines = Split(FileData, vbNewLine)
        iLBound = LBound(sLines)
        iUBound = UBound(sLines)

        For iLine = iLBound To iUBound

            strLine = sLines(iLine).Trim()

            If Len(strLine) = 0 Then
                Continue For
            End If

            Dim sValues() As String = Split(strLine, ",")
            ' Resizes the array to exactly two elements, padding or truncating it, and only the
            ' text before the first comma is used.
            ReDim Preserve sValues(1)

            'assign these values in the same order as the table was defined
            Dim uFileTypeName As String = sValues(0).Trim().ToUpper()

            ' Each line queries the current maximum, so the rows inserted earlier in this loop are
            ' counted and the IDs run in sequence.
            iID = Val(SQLCompact.TableMaxValue("GIS_FileTypes", "ID", "") + 1)
            sSQL = "INSERT INTO GIS_FileTypes (ID,FileTypeName,SourceFile) VALUES (@ID,@FileTypeName,@SourceFile)"
            oCommand = SQLCompact.OpenCommand(sSQL)

            With oCommand
                .Parameters.Clear()
                .Parameters.AddWithValue("@ID", iID)
                .Parameters.AddWithValue("@FileTypeName", uFileTypeName)
                .Parameters.AddWithValue("@SourceFile", SourceFile)
                .ExecuteNonQuery()

                ' The shared connection is closed after every row, and a fresh command is opened
                ' for the next line.
                SQLCompact.Connection.Close()
            End With

        Next

    End Sub

    Public Sub Save()

        Dim sTableName As String = "GIS_FileTypes"
        Dim sIDFieldName As String = "ID"

        Dim oCommand As New SqlCeCommand
        Dim sCommand As String, vParams As String, iParams As Integer
        Dim sField As String, iField As Integer, sFields() As String

        'set ID for a new record
        If Me.ID = -1 Then
            Me.ID = SQLCompact.TableMaxValue(sTableName, sIDFieldName, "") + 1
            Me.IsNew = True
        End If

        ' "*" expands to all of the table's columns, which include SourceFile as well as ID and
        ' FileTypeName.
        If Me.FieldsToUpdate = "*" Then
            'accomodates piecemeal inserting/updating
            Me.FieldsToUpdate = SQLCompact.Table_FieldNames(sTableName, False, ",")
        End If

        vParams = clsDL.MvPrefixBy(Me.FieldsToUpdate, "@", ",")

        'create the save string
        If Me.IsNew = True Then
            sCommand = clsDL.BuildInsertCommand(sTableName, Me.FieldsToUpdate, ",")

        Else
            sCommand = clsDL.BuildUpdateCommand(sTableName, Me.FieldsToUpdate, "ID", ",")

        End If

        oCommand = SQLCompact.OpenCommand(sCommand)

        sFields = Split(Me.FieldsToUpdate, ",")
        iParams = UBound(sFields)

        With oCommand
            .Parameters.Clear()

            ' The For bound is fixed when the loop starts, so reusing iParams for the date search
            ' below does not shorten or extend the loop.
            For iField = 0 To iParams
                sField = sFields(iField).ToString
                'ADDED TO TEST TO SEE IF A FIELD IS A DATE
                iParams = clsDL.MvSearch(Me.DateFields, sField, ",")

                If iParams > 0 Then

                    'make sure date is nulled if blank

                    If Len(sField) = 0 Then
                        .Parameters.AddWithValue("@" & sField, DBNull.Value)

                    Else
                        .Parameters.AddWithValue("@" & sField,
                                                 If(IsDate(clsDL.PropertyGet(Me, sField)), CObj(CDate(clsDL.PropertyGet(Me, sField))), DBNull.Value))

                    End If

                Else
                    'if it's not a Date, just add it
                    .Parameters.AddWithValue("@" & sField, clsDL.PropertyGet(Me, sField))

                End If

            Next

            .ExecuteNonQuery()
            SQLCompact.Connection.Close()
        End With

        oCommand.Dispose()

    End Sub

    Public Sub SaveOriginal()

        Dim oCommand As New SqlCeCommand
        Dim sCommand As String

        'set ID for a new record
        If Me.ID = -1 Then
            Me.ID = SQLCompact.TableMaxValue("GIS_FileTypes", "ID", "") + 1
            Me.IsNew = True
        End If

        'create the save string
        If Me.IsNew = True Then
            sCommand = "INSERT INTO GIS_FileTypes (ID,FileTypeName) VALUES (@ID,@FileTypeName)"

        Else
            sCommand = "UPDATE GIS_FileTypes SET ID = @ID, FileTypeName = @FileTypeName WHERE ID = @ID"

        End If

        oCommand = SQLCompact.OpenCommand(sCommand)

        With oCommand
            .Parameters.Clear()
            ' Val turns the Int64 ID into a Double for the parameter.
            .Parameters.AddWithValue("@ID", Val(Me.ID))
            .Parameters.AddWithValue("@FileTypeName", Me.FileTypeName)
            .ExecuteNonQuery()

            SQLCompact.Connection.Close()

        End With

        oCommand.Dispose()

    End Sub


    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, Optional ByVal SearchField As String = "", Optional ByVal SearchFor As String = "")

        ' The grid settings are shared, so Clear removes any left over from a previous table
        ' before this one is configured.
        clsFineUI.Grid.Clear(grdViews)
        clsFineUI.Grid.TableName = "GIS_FileTypes"
        clsFineUI.Grid.DataKeyNames = "ID"
        clsFineUI.Grid.PageSize = 21
        clsFineUI.Grid.AllowPaging = True
        clsFineUI.Grid.AllowSorting = True
        clsFineUI.Grid.LoadMask = False

        clsFineUI.Grid.Title = "GIS FileTypes"
        clsFineUI.Grid.ShowBorder = False
        clsFineUI.Grid.ShowHeader = False

        'grid display properties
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
        clsFineUI.Grid.ToolTipField = "FileTypeName"

        'grid behavior properties
        clsFineUI.Grid.IsDatabasePaging = False
        clsFineUI.Grid.ShowGridHeader = True
        clsFineUI.Grid.EnableHeaderMenu = True
        clsFineUI.Grid.EnableColumnHide = True

        'columns
        clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "50")
        clsFineUI.Grid.AddColumn("FileTypeName", "FileTypeName", "{0}", "", "", False, "50")

        clsFineUI.Grid.AddEditCloneDelete()
        clsFineUI.Grid.AddLikeComment()

        ' Filtering needs both arguments to be non-empty, and SearchField must match a real column
        ' name (ignoring case); an unknown field adds no filter.
        If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
            Dim sColumn As String = TableColumnName("GIS_FileTypes", SearchField)
            If Len(sColumn) > 0 Then
                ' For example, SearchField "filetypename" with SearchFor "a'b" gives the filter
                ' FileTypeName like '%a''b%'.
                clsFineUI.Grid.Filter = sColumn & " like '%" & Replace(SearchFor, "'", "''") & "%'"
            End If
        End If
        clsFineUI.Grid.BuildSelectCommand()

        clsFineUI.Grid.UseSQLCompact = True

        clsFineUI.Grid.Update()

    End Sub

    ''' <summary>
    ''' Returns the column name trimmed and spelled as the table defines it, or an empty string when
    ''' no column matches.
    ''' </summary>
    Private Shared Function TableColumnName(ByVal sTableName As String, ByVal sField As String) As String
        For Each sName As String In Split(SQLCompact.Table_FieldNames(sTableName, False, ","), ",")
            If String.Equals(sName.Trim(), sField.Trim(), StringComparison.OrdinalIgnoreCase) Then
                Return sName.Trim()
            End If
        Next
        Return ""
    End Function

End Class
