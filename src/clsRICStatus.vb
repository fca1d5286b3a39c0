''' <summary>
''' Maps rows of the RIC_Status table (ID, Description, RAG, plus SourceFile on import) to objects,
''' and runs every shown query through Kimmo.SQLCompact. An instance is filled by Read and written
''' by Save, where the IsNew flag picks INSERT or UPDATE. Shared members delete rows, count them,
''' look up single columns, list distinct column values and bulk-import comma-separated text tagged
''' with its source file. ShowGrid sets options on the static Kimmo.clsFineUI.Grid, adds columns and
''' a filter, and only then builds and runs the select.
''' </summary>
Public Class clsRICStatus

    Private _ID As Long = 0
    Public Property ID As Long
        Get
            Return _ID
        End Get
        Set(ByVal value As Long)
            _ID = value
        End Set
    End Property

    Private _Description As String = ""
    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Private _RAG As String = ""
    Public Property RAG As String
        Get
            Return _RAG
        End Get
        Set(ByVal value As String)
            _RAG = value
        End Set
    End Property

    ''' <summary>
    ''' Set True by the constructor and False by Read; Save inserts when it is True and updates
    ''' otherwise.
    ''' </summary>
    Private _IsNew As Boolean = False
    Public Property IsNew As Boolean
        Get
            Return _IsNew
        End Get
        Set(ByVal value As Boolean)
            _IsNew = value
        End Set
    End Property

    ''' <summary>
    ''' A fresh object has ID 0, so Save inserts ID 0 unless ID is assigned first or set to -1,
    ''' which asks Save for the next free ID.
    ''' </summary>
    Public Sub New()
        Me.IsNew = True
    End Sub

    ''' <summary>
    ''' Each string is run through Val before being put in the SQL, so "12abc" deletes ID 12 and a
    ''' non-numeric entry becomes 0; one delete query runs per entry and the list itself is not
    ''' changed.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))
        Dim i As Integer
        Dim StrID As String

        For i = 0 To Records.Count - 1
            StrID = Records(i).ToString
            Kimmo.SQLCompact.RunQuery("delete from RIC_Status where ID = " & Val(StrID), True)
        Next
    End Sub

    Public Shared Sub DeleteByID(ByVal StrID As String)
        Kimmo.SQLCompact.RunQuery("delete from RIC_Status where ID = " & Val(StrID), True)
    End Sub

    ''' <summary>
    ''' Removes every row imported from the given source file; quotes are doubled so a name like
    ''' a'b.csv matches as 'a''b.csv'.
    ''' </summary>
    Public Shared Sub DeleteForFile(ByVal StrID As String)
        Kimmo.SQLCompact.RunQuery("delete from [RIC_Status] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub

    ''' <summary>
    ''' The single-row result holds the count in the Records column.
    ''' </summary>
    Public Shared Function Count() As Integer
        Dim ds As New DataSet
        ds = Kimmo.SQLCompact.OpenDataSet("select count(ID) as Records from [RIC_Status]")
        Count = CInt(ds.Tables(0).Rows(0).Item("Records"))

        ds.Dispose()
    End Function

    ''' <summary>
    ''' Any exception during the lookup is reported as False, so a database error looks the same as
    ''' a missing ID.
    ''' </summary>
    Public Shared Function Exists(ByVal sID As String) As Boolean
        Try
            Exists = Kimmo.SQLCompact.RecordExists("RIC_Status", "ID", sID, "Long")
        Catch ex As Exception
            Exists = False
        End Try
    End Function

    ''' <summary>
    ''' Requires a matching row: the first result row is read, and Rows(0) throws if none exists;
    ''' clearing IsNew makes the next Save an UPDATE.
    ''' </summary>
    Public Sub Read(ByVal sID As String)
        Dim ds As New DataSet
        ds = Kimmo.SQLCompact.RecordSeek("RIC_Status", "ID", sID, "*", "Long")

        With ds.Tables(0).Rows(0)
            Me.ID = Val(.Item("ID").ToString)
            Me.Description = .Item("Description").ToString
            Me.RAG = .Item("RAG").ToString

            Me.IsNew = False
        End With

        ds.Dispose()
    End Sub

    ''' <summary>
    ''' Each lookup passes the search column, its value, the column to return, ";" as delimiter and
    ''' the search column's type ("Long" or "String") to RecordReadToMv; this overload and the
    ''' String one below share the name.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As Long) As String
        Return Kimmo.SQLCompact.RecordReadToMv("RIC_Status", "ID", ID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByDescription(ByVal Description As String) As String
        Return Kimmo.SQLCompact.RecordReadToMv("RIC_Status", "Description", Description.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByRAG(ByVal RAG As String) As String
        Return Kimmo.SQLCompact.RecordReadToMv("RIC_Status", "RAG", RAG.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByID(ByVal ID As String) As String
        Return Kimmo.SQLCompact.RecordReadToMv("RIC_Status", "ID", ID, "ID", ";", "Long")
    End Function

    Public Shared Function DescriptionByID(ByVal ID As String) As String
        Return Kimmo.SQLCompact.RecordReadToMv("RIC_Status", "ID", ID, "Description", ";", "Long")
    End Function

    Public Shared Function RAGByID(ByVal ID As String) As String
        Return Kimmo.SQLCompact.RecordReadToMv("RIC_Status", "ID", ID, "RAG", ";", "Long")
    End Function

    ''' <summary>
    ''' Distinct values of one column, each formatted with "{0}"; the optional flags and delimiter
    ''' go straight to TableDistinctList, as in the two lists below.
    ''' </summary>
    Public Shared Function IDList(Optional ByVal bAddNone As Boolean = False, _
                                   Optional ByVal bIsDate As Boolean = False, _
                                   Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("RIC_Status", _
                                                  "ID", _
                                                  "{0}", _
                                                  bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function DescriptionList(Optional ByVal bAddNone As Boolean = False, _
                                   Optional ByVal bIsDate As Boolean = False, _
                                   Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("RIC_Status", _
                                                  "Description", _
                                                  "{0}", _
                                                  bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function RAGList(Optional ByVal bAddNone As Boolean = False, _
                                   Optional ByVal bIsDate As Boolean = False, _
                                   Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("RIC_Status", _
                                                  "RAG", _
                                                  "{0}", _
                                                  bAddNone, bIsDate, FldDelim)
    End Function

    ''' <summary>
    ''' Each non-blank CRLF-separated line is read as Description,RAG,third column; values are
    ''' trimmed and upper-cased before insertion with the given SourceFile.
    ''' </summary>
    Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)
        Dim cmd As Data.SqlServerCe.SqlCeCommand
        Dim StrSQL As String
        Dim ID As Integer

        ' Clears rows from an earlier import of the same file first, so re-importing replaces
        ' rather than duplicates them.
        Kimmo.SQLCompact.RunQuery("delete from [RIC_Status] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)

        Dim iRow As Integer
        Dim aColumn() As String
        Dim aRows() As String
        Dim LBR As Integer, UBR As Integer
        Dim Row As String
        Dim Rag, Description, Status As String

        aRows = Split(FileData, vbCrLf)
        LBR = LBound(aRows)
        UBR = UBound(aRows)

        For iRow = LBR To UBR
            Row = aRows(iRow).Trim

            If Len(Row) <> 0 Then
                aColumn = Split(Row, ",")
                ' Pads or cuts every line to exactly three fields; for the line "x" the missing
                ' fields are Nothing, which the & "" below turns into empty strings, and a fourth
                ' field or beyond is dropped.
                ReDim Preserve aColumn(2)

                Status = (aColumn(2) & "").Trim.ToUpper
                Description = aColumn(0).Trim.ToUpper
                Rag = (aColumn(1) & "").Trim.ToUpper

                ' The next ID is read again for every line so each insert sees the one before;
                ' with a current maximum of 7, two lines get IDs 8 and 9.
                ID = Val(Kimmo.SQLCompact.TableMaxValue("RIC_Status", "ID", "") + 1)

                StrSQL = "INSERT INTO RIC_Status (ID,Description,RAG,SourceFile) VALUES (@ID,@Description,@RAG,@SourceFile)"
                cmd = Kimmo.SQLCompact.OpenCommand(StrSQL)
                With cmd
                    .Parameters.Clear()
                    .Parameters.AddWithValue("@ID", ID)
                    .Parameters.AddWithValue("@Description", Description)
                    .Parameters.AddWithValue("@RAG", Rag)
                    .Parameters.AddWithValue("@SourceFile", SourceFile)
                    .ExecuteNonQuery()
                    ' The shared connection is closed after each row's insert.
                    Kimmo.SQLCompact.Connection.Close()
                End With
                cmd.Dispose()
            End If
        Next
    End Sub

    Public Sub Save()
        Dim cmd As New Data.SqlServerCe.SqlCeCommand
        Dim StrSQL As String

        ' An ID of -1 means "allocate the next ID", and forces an insert whatever IsNew says.
        If Me.ID = -1 Then
            Me.ID = Kimmo.SQLCompact.TableMaxValue("RIC_Status", "ID", "") + 1
            Me.IsNew = True
        End If

        If Me.IsNew Then
            StrSQL = "INSERT INTO RIC_Status (ID,Description,RAG) VALUES (@ID,@Description,@RAG)"
        Else
            ' The WHERE clause matches on the same @ID being set, so an update cannot change a
            ' row's ID.
            StrSQL = "UPDATE RIC_Status SET ID = @ID, Description = @Description, RAG = @RAG WHERE ID = @ID"
        End If

        cmd = Kimmo.SQLCompact.OpenCommand(StrSQL)
        Try
            With cmd
                .Parameters.Clear()
                .Parameters.AddWithValue("@ID", Val(ID))
                .Parameters.AddWithValue("@Description", Description)
                .Parameters.AddWithValue("@RAG", RAG)
                .ExecuteNonQuery()
            End With
        Finally
            Kimmo.SQLCompact.Connection.Close()
            cmd.Dispose()
        End Try
    End Sub

    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, _
                               ByVal SearchField As String, ByVal SearchFor As String)
        ' Resets the static grid first, since every setting below is kept on that shared object
        ' until Update.
        Kimmo.clsFineUI.Grid.Clear(grdViews)

        Kimmo.clsFineUI.Grid.TableName = "RIC_Status"
        Kimmo.clsFineUI.Grid.DataKeyNames = "ID"
        ' Page size comes from the DefaultPageSize_Maintenance configuration entry.
        Kimmo.clsFineUI.Grid.PageSize = Kimmo.SQLCompact.Config("DefaultPageSize_Maintenance").ToString

        Kimmo.clsFineUI.Grid.AllowPaging = True
        Kimmo.clsFineUI.Grid.AllowSorting = True
        Kimmo.clsFineUI.Grid.LoadMask = False
        Kimmo.clsFineUI.Grid.Title = "RIC Status"
        Kimmo.clsFineUI.Grid.ShowBorder = False
        Kimmo.clsFineUI.Grid.ShowHeader = False
        Kimmo.clsFineUI.Grid.EnableRowNumber = False
        Kimmo.clsFineUI.Grid.AutoHeight = True
        Kimmo.clsFineUI.Grid.AutoPostBack = False
        Kimmo.clsFineUI.Grid.EnableCheckBoxSelect = True
        Kimmo.clsFineUI.Grid.AutoWidth = True
        Kimmo.clsFineUI.Grid.EnableAlternateRowColor = True
        Kimmo.clsFineUI.Grid.EnableCollapse = True
        Kimmo.clsFineUI.Grid.EnableMouseOverColor = True
        Kimmo.clsFineUI.Grid.EnableMultiSelect = True
        Kimmo.clsFineUI.Grid.EnableViewState = False
        Kimmo.clsFineUI.Grid.EnableAjax = True

        Kimmo.clsFineUI.Grid.ColumnLines = True
        Kimmo.clsFineUI.Grid.ToolTipField = "Description"
        Kimmo.clsFineUI.Grid.IsDatabasePaging = False
        Kimmo.clsFineUI.Grid.ShowGridHeader = True
        Kimmo.clsFineUI.Grid.EnableHeaderMenu = True
        Kimmo.clsFineUI.Grid.EnableColumnHide = True

        Kimmo.clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "50")

        Kimmo.clsFineUI.Grid.AddColumn("Description", "Description", "{0}", "", "", True, "90")
        ' The RAG value picks an image file: RAG "GREEN" shows ~/images/GREEN.gif.
        Kimmo.clsFineUI.Grid.AddImageText("RAG", "RAG", "RAG", _
                                       "~/images/{0}.gif", "{0}", "90")

        Kimmo.clsFineUI.Grid.AddEditCloneDelete()
        Kimmo.clsFineUI.Grid.AddLikeComment()

        Kimmo.clsFineUI.Grid.ForceFitAllTime = True

        ' SEARCH CRITERIA
        If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
            ' Applied only when both field and text are non-empty; the column is bracketed and
            ' quotes in the text doubled, so Description and it's give [Description] like
            ' '%it''s%'.
            Kimmo.clsFineUI.Grid.Filter = QuoteColumnName(SearchField) & " like '%" & Replace(SearchFor, "'", "''") & "%'"
        End If

        Kimmo.clsFineUI.Grid.OrderBy = "Description"

        ' Must follow all settings, columns, filter and order above, because the select is built
        ' from them before Update runs it.
        Kimmo.clsFineUI.Grid.BuildSelectCommand()
        Kimmo.clsFineUI.Grid.UseSQLCompact = True
        Kimmo.clsFineUI.Grid.Update()
    End Sub

    ''' <summary>
    ''' Strips one outer bracket pair, doubles any ] left inside and re-wraps: "[RAG]" stays
    ''' "[RAG]", "a]b" becomes "[a]]b]".
    ''' </summary>
    Private Shared Function QuoteColumnName(ByVal ColumnName As String) As String
        Dim Name As String = ColumnName.Trim
        If Name.StartsWith("[") And Name.EndsWith("]") And Name.Length >= 2 Then
            Name = Name.Substring(1, Name.Length - 2)
        End If
        Return "[" & Name.Replace("]", "]]") & "]"
    End Function
End Class
