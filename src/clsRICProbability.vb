' Keeps the RIC_Probability table, whose rows hold a numeric ID, a Description and a RAG value,
' using the same Kimmo helper calls and the same flow as clsRICPriority. An instance holds one
' row: Read fills it and clears IsNew so Save updates, while a new instance or an ID of -1 leads
' Save to insert. Shared members delete, count, look up single columns and return distinct value
' lists. ImportFile replaces the rows that came from one source file with the lines of a
' comma-separated text. ShowGrid points the shared clsFineUI.Grid at this table with paging,
' sorting and an optional LIKE filter.
Imports Kimmo
Imports Kimmo.SQLCompact

Public Class clsRICProbability
    Public Property ID As Long = 0
    Public Property Description As String = ""
    Public Property RAG As String = ""
    ''' <summary>
    ''' Decides between INSERT and UPDATE in Save; set by the constructor, cleared by Read.
    ''' </summary>
    Public Property IsNew As Boolean = False

    Public Sub New()
        IsNew = True
    End Sub

    ''' <summary>
    ''' Deletes entry by entry, one query each; Val keeps only leading digits, so "5x" deletes ID 5
    ''' and "x5" targets ID 0.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))
        For I = 0 To Records.Count - 1
            Dim Code = Records(I).ToString
            RunQuery("delete from RIC_Probability where ID = " & Val(Code), True)
        Next
    End Sub

    ''' <summary>
    ''' Converts StrID with Val exactly as Delete does.
    ''' </summary>
    Public Shared Sub DeleteByID(StrID As String)
        RunQuery("delete from RIC_Probability where ID = " & Val(StrID), True)
    End Sub

    ''' <summary>
    ''' Drops all rows tagged with this SourceFile; quotes in the name are doubled to keep the SQL
    ''' literal intact.
    ''' </summary>
    Public Shared Sub DeleteForFile(StrID As String)
        RunQuery("delete from [RIC_Probability] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub

    ''' <summary>
    ''' Null IDs are not counted by count(ID); the value comes from the single row returned.
    ''' </summary>
    Public Shared Function Count() As Integer
        Dim ds As New DataSet
        ds = OpenDataSet("select count(ID) as Records from [RIC_Probability]")
        Count = CInt(ds.Tables(0).Rows(0)("Records"))
        ds.Dispose()
    End Function

    ''' <summary>
    ''' Exceptions from RecordExists are turned into False instead of propagating.
    ''' </summary>
    Public Shared Function Exists(ByVal sID As String) As Boolean
        Try
            Exists = RecordExists("RIC_Probability", "ID", sID, "Long")
        Catch ex As Exception
            Exists = False
        End Try
    End Function

    ''' <summary>
    ''' Takes the first matching row; an unknown ID leaves no rows, and Rows(0) then throws.
    ''' </summary>
    Public Sub Read(ByVal sID As String)
        Dim ds As New DataSet
        Dim dr As DataRow
        ds = RecordSeek("RIC_Probability", "ID", sID, "*", "Long")
        dr = ds.Tables(0).Rows(0)
        ID = Val(dr("ID").ToString)
        Description = dr("Description").ToString
        RAG = dr("RAG").ToString
        IsNew = False
        ds.Dispose()
    End Sub

    ''' <summary>
    ''' Like the other lookups here, passes ';' to RecordReadToMv along with the column to return
    ''' and the key's type name; this overload accepts a Long ID.
    ''' </summary>
    Public Shared Function IDByID(ID As Long) As String
        Return RecordReadToMv("RIC_Probability", "ID", ID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByDescription(Description As String) As String
        Return RecordReadToMv("RIC_Probability", "Description", Description.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByRAG(RAG As String) As String
        Return RecordReadToMv("RIC_Probability", "RAG", RAG.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByID(ID As String) As String
        Return RecordReadToMv("RIC_Probability", "ID", ID, "ID", ";", "Long")
    End Function

    Public Shared Function DescriptionByID(ID As String) As String
        Return RecordReadToMv("RIC_Probability", "ID", ID, "Description", ";", "Long")
    End Function

    Public Shared Function RAGByID(ID As String) As String
        Return RecordReadToMv("RIC_Probability", "ID", ID, "RAG", ";", "Long")
    End Function

    ''' <summary>
    ''' Options pass unchanged to TableDistinctList, which formats values with '{0}'.
    ''' </summary>
    Public Shared Function IDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        Return TableDistinctList("RIC_Probability", "ID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function DescriptionList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        Return TableDistinctList("RIC_Probability", "Description", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function RAGList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        Return TableDistinctList("RIC_Probability", "RAG", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    ''' <summary>
    ''' Deletes the earlier rows for SourceFile before inserting, so a repeated import does not
    ''' double them.
    ''' </summary>
    Public Shared Sub ImportFile(SourceFile As String, FileData As String)
        Dim ID As Integer
        Dim Cmd As SqlServerCe.SqlCeCommand
        Dim Sql As String

        RunQuery("delete from [RIC_Probability] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)

        Dim Lines = Split(FileData, vbNewLine)
        For line = LBound(Lines) To UBound(Lines)
            Dim LineData As String = Lines(line).Trim

            ' Lines that trim to nothing produce no row.
            If Len(LineData) <> 0 Then
                Dim Rec = Split(LineData, ",")
                ' Resizing to three slots keeps a one-field line such as "LOW" usable: Rec(1)
                ' exists and is Nothing.
                ReDim Preserve Rec(2)

                Dim sDescription As String = Rec(0).Trim.ToUpper
                ' The Trim function returns an empty string for Nothing, so a missing RAG becomes
                ' ""; uppercasing turns " amber" into AMBER.
                Dim sRAG As String = Trim(Rec(1)).ToUpper

                ' Re-read per line, the maximum counts the row just inserted: from a maximum of 3,
                ' two lines get 4 and 5.
                ID = Val(TableMaxValue("RIC_Probability", "ID", "") + 1)
                Sql = "INSERT INTO RIC_Probability (ID,Description,RAG,SourceFile) VALUES (@ID,@Description,@RAG,@SourceFile)"
                Cmd = OpenCommand(Sql)
                With Cmd
                    .Parameters.Clear()
                    .Parameters.AddWithValue("@ID", ID)
                    .Parameters.AddWithValue("@Description", sDescription)
                    .Parameters.AddWithValue("@RAG", sRAG)
                    .Parameters.AddWithValue("@SourceFile", SourceFile)
                    .ExecuteNonQuery()
                    Connection.Close()
                End With
                ' Each row's command is disposed before the next line opens a new one.
                Cmd.Dispose()
            End If
        Next
    End Sub

    Public Sub Save()
        Dim sSQL As String
        Dim Cmd As New SqlServerCe.SqlCeCommand

        ' An ID of -1 allocates maximum plus one and forces an INSERT regardless of IsNew.
        If ID = -1 Then
            ID = TableMaxValue("RIC_Probability", "ID", "") + 1
            IsNew = True
        End If
        If IsNew = True Then
            sSQL = "INSERT INTO RIC_Probability (ID,Description,RAG) VALUES (@ID,@Description,@RAG)"
        Else
            ' Because @ID appears in both SET and WHERE, the key stays the same and only
            ' Description and RAG change.
            sSQL = "UPDATE RIC_Probability SET ID = @ID, Description = @Description, RAG = @RAG WHERE ID = @ID"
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
    ''' Clear has to run before the settings below; Filter and OrderBy must be set ahead of
    ''' BuildSelectCommand, and Update runs last.
    ''' </summary>
    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, SearchField As String, SearchFor As String)
        clsFineUI.Grid.Clear(grdViews, "", "")
        clsFineUI.Grid.TableName = "RIC_Probability"
        clsFineUI.Grid.DataKeyNames = "ID"
        clsFineUI.Grid.PageSize = 21
        clsFineUI.Grid.AllowPaging = True
        clsFineUI.Grid.AllowSorting = True
        clsFineUI.Grid.LoadMask = False
        clsFineUI.Grid.Title = "RIC Probability"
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
        ' Each RAG value names an image, so GREEN shows ~/images/GREEN.gif.
        clsFineUI.Grid.AddImageText("RAG", "RAG", "RAG", "~/images/{0}.gif", "{0}", "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddEditCloneDelete()
        clsFineUI.Grid.AddLikeComment()
        clsFineUI.Grid.ForceFitAllTime = True
        ' Applied only when both inputs are non-empty; escaping ] in the field and ' in the term
        ' turns field RAG with term it's into [RAG] like '%it''s%'.
        If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
            clsFineUI.Grid.Filter = "[" & Replace(SearchField, "]", "]]") & "] like '%" & Replace(SearchFor, "'", "''") & "%'"
        End If
        clsFineUI.Grid.OrderBy = "Description"
        clsFineUI.Grid.BuildSelectCommand()
        clsFineUI.Grid.UseSQLCompact = True
        clsFineUI.Grid.Update(Nothing)
    End Sub

End Class
