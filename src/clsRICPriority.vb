' Reads, writes, imports and lists rows of the RIC_Priority table through helper calls from the
' imported Kimmo namespaces; each row holds a numeric ID, a Description and a RAG value. An
' instance carries one row: Read loads it and clears IsNew, so a later Save issues an UPDATE,
' while a new instance, or one whose ID is -1, makes Save issue an INSERT. Shared methods act on
' the table directly: deletes, counts, single-column lookups and distinct lists. ImportFile loads
' a comma-separated file and replaces the rows tagged with the same SourceFile. ShowGrid sets up
' the shared clsFineUI.Grid to page, sort and filter the table.
Imports Kimmo
Imports Kimmo.SQLCompact

Public Class clsRICPriority
    Public Property ID As Long = 0
    Public Property Description As String = ""
    Public Property RAG As String = ""
    ''' <summary>
    ''' True means Save inserts; the constructor sets it and Read clears it.
    ''' </summary>
    Public Property IsNew As Boolean = False

    Public Sub New()
        IsNew = True
    End Sub

    ''' <summary>
    ''' Issues one DELETE per entry, leaving the list itself unchanged; each string passes through
    ''' Val, so "12" and "12abc" both target ID 12, and text with no leading digits becomes 0.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))
        For I = 0 To Records.Count - 1
            Dim Code = Records(I).ToString
            RunQuery("delete from RIC_Priority where ID = " & Val(Code), True)
        Next
    End Sub

    ''' <summary>
    ''' Uses the same Val conversion as Delete, for a single ID.
    ''' </summary>
    Public Shared Sub DeleteByID(StrID As String)
        RunQuery("delete from RIC_Priority where ID = " & Val(StrID), True)
    End Sub

    ''' <summary>
    ''' Removes every row imported from the given file name; single quotes are doubled so a name
    ''' such as it's.csv stays one SQL literal.
    ''' </summary>
    Public Shared Sub DeleteForFile(StrID As String)
        RunQuery("delete from [RIC_Priority] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub

    ''' <summary>
    ''' count(ID) skips rows whose ID is null; the result is read from the only row of the only
    ''' table returned.
    ''' </summary>
    Public Shared Function Count() As Integer
        Dim ds As New DataSet
        ds = OpenDataSet("select count(ID) as Records from [RIC_Priority]")
        Count = CInt(ds.Tables(0).Rows(0)("Records"))
        ds.Dispose()
    End Function

    ''' <summary>
    ''' Any exception raised by the lookup is reported as False rather than passed to the caller.
    ''' </summary>
    Public Shared Function Exists(ByVal sID As String) As Boolean
        Try
            Exists = RecordExists("RIC_Priority", "ID", sID, "Long")
        Catch ex As Exception
            Exists = False
        End Try
    End Function

    ''' <summary>
    ''' Copies the first row RecordSeek returns; when nothing matches, Rows(0) throws, so check
    ''' Exists first if the ID may be absent.
    ''' </summary>
    Public Sub Read(ByVal sID As String)
        Dim ds As New DataSet
        Dim dr As DataRow
        ds = RecordSeek("RIC_Priority", "ID", sID, "*", "Long")
        dr = ds.Tables(0).Rows(0)
        ID = Val(dr("ID").ToString)
        Description = dr("Description").ToString
        RAG = dr("RAG").ToString
        IsNew = False
        ds.Dispose()
    End Sub

    ''' <summary>
    ''' The lookups below differ only in the key column, its type name and the column returned; each
    ''' passes ';' to RecordReadToMv, and this overload takes the ID as a Long.
    ''' </summary>
    Public Shared Function IDByID(ID As Long) As String
        Return RecordReadToMv("RIC_Priority", "ID", ID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByDescription(Description As String) As String
        Return RecordReadToMv("RIC_Priority", "Description", Description.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByRAG(RAG As String) As String
        Return RecordReadToMv("RIC_Priority", "RAG", RAG.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByID(ID As String) As String
        Return RecordReadToMv("RIC_Priority", "ID", ID, "ID", ";", "Long")
    End Function

    Public Shared Function DescriptionByID(ID As String) As String
        Return RecordReadToMv("RIC_Priority", "ID", ID, "Description", ";", "Long")
    End Function

    Public Shared Function RAGByID(ID As String) As String
        Return RecordReadToMv("RIC_Priority", "ID", ID, "RAG", ";", "Long")
    End Function

    ''' <summary>
    ''' bAddNone, bIsDate and FldDelim go straight to TableDistinctList, with values formatted by
    ''' the '{0}' pattern.
    ''' </summary>
    Public Shared Function IDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        Return TableDistinctList("RIC_Priority", "ID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function DescriptionList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        Return TableDistinctList("RIC_Priority", "Description", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function RAGList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        Return TableDistinctList("RIC_Priority", "RAG", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    ''' <summary>
    ''' Rows from an earlier import of the same SourceFile are deleted first, so importing a file
    ''' again replaces its rows instead of adding a second copy.
    ''' </summary>
    Public Shared Sub ImportFile(SourceFile As String, FileData As String)
        Dim ID As Integer
        Dim Cmd As New SqlServerCe.SqlCeCommand
        Dim Sql As String

        RunQuery("delete from [RIC_Priority] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)

        ' Blank or whitespace-only lines are skipped; each other line yields one row.
        Dim Lines = Split(FileData, vbNewLine)
        For line = LBound(Lines) To UBound(Lines)
            Dim LineData As String = Lines(line).Trim

            If Len(LineData) <> 0 Then
                Dim Rec = Split(LineData, ",")
                ' Grows Rec to three slots, so a line with only a description, e.g. "HIGH", still
                ' has a Rec(1), holding Nothing.
                ReDim Preserve Rec(2)

                Dim sDescription As String = Rec(0).Trim.ToUpper
                ' Concatenating with "" turns a missing field into an empty string before Trim;
                ' both values are uppercased, so " high , red " stores HIGH and RED.
                Dim sRAG As String = (Rec(1) & "").Trim.ToUpper

                ' The maximum is read again for every line and already includes the previous
                ' insert: if it starts at 7, three lines get IDs 8, 9 and 10.
                ID = Val(TableMaxValue("RIC_Priority", "ID", "") + 1)
                Sql = "INSERT INTO RIC_Priority (ID,Description,RAG,SourceFile) VALUES (@ID,@Description,@RAG,@SourceFile)"
                Cmd = OpenCommand(Sql)
                With Cmd
                    .Parameters.Clear()
                    .Parameters.AddWithValue("@ID", ID)
                    .Parameters.AddWithValue("@Description", sDescription)
                    .Parameters.AddWithValue("@RAG", sRAG)
                    .Parameters.AddWithValue("@SourceFile", SourceFile)
                    .ExecuteNonQuery()
                    ' The connection is closed after each row, and the next line gets a new
                    ' command from OpenCommand.
                    Connection.Close()
                End With
            End If
        Next
    End Sub

    Public Sub Save()
        Dim sSQL As String
        Dim Cmd As New SqlServerCe.SqlCeCommand

        ' -1 makes Save allocate the current maximum plus one and force an INSERT, whatever IsNew
        ' held.
        If ID = -1 Then
            ID = TableMaxValue("RIC_Priority", "ID", "") + 1
            IsNew = True
        End If
        If IsNew = True Then
            sSQL = "INSERT INTO RIC_Priority (ID,Description,RAG) VALUES (@ID,@Description,@RAG)"
        Else
            ' SET and WHERE both use @ID, so an UPDATE keeps the row's key and rewrites only its
            ' Description and RAG.
            sSQL = "UPDATE RIC_Priority SET ID = @ID, Description = @Description, RAG = @RAG WHERE ID = @ID"
        End If

        Cmd = OpenCommand(sSQL)
        With Cmd
            .Parameters.Clear()
            .Parameters.AddWithValue("@ID", Val(ID))
            .Parameters.AddWithValue("@Description", Description)
            .Parameters.AddWithValue("@RAG", RAG)
            .ExecuteNonQuery()
            Connection.Close()
        End With
        Cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Clear runs first to reset the shared grid state for grdViews; Filter and OrderBy are set
    ''' before BuildSelectCommand so they are in place when it runs, and Update comes last.
    ''' </summary>
    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, SearchField As String, SearchFor As String)
        clsFineUI.Grid.Clear(grdViews, "", "")
        clsFineUI.Grid.TableName = "RIC_Priority"
        clsFineUI.Grid.DataKeyNames = "ID"
        clsFineUI.Grid.PageSize = 21
        clsFineUI.Grid.AllowPaging = True
        clsFineUI.Grid.AllowSorting = True
        clsFineUI.Grid.LoadMask = False
        clsFineUI.Grid.Title = "RIC Priority"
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
        ' RAG values act as image names, e.g. RED maps to ~/images/RED.gif.
        clsFineUI.Grid.AddImageText("RAG", "RAG", "RAG", "~/images/{0}.gif", "{0}", "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddEditCloneDelete()
        clsFineUI.Grid.AddLikeComment()
        clsFineUI.Grid.ForceFitAllTime = True
        ' Filters only when both arguments are non-empty; ] is doubled in the field name and ' in
        ' the term, so field Description with term o'k gives [Description] like '%o''k%'.
        If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
            clsFineUI.Grid.Filter = "[" & Replace(SearchField, "]", "]]") & "] like '%" & Replace(SearchFor, "'", "''") & "%'"
        End If
        clsFineUI.Grid.OrderBy = "Description"
        clsFineUI.Grid.BuildSelectCommand()
        clsFineUI.Grid.UseSQLCompact = True
        clsFineUI.Grid.Update(Nothing)
    End Sub

End Class
