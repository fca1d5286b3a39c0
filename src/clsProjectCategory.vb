' Maps rows of the Project_Category table to and from a category record (description, colour,
' colour index, alias, template file) held in a SQL Server Compact database through the
' Kimmo.SQLCompact helpers. Instances are filled by Read and written back by Save, with IsNew
' choosing between INSERT and UPDATE. Shared lookup functions each read one column of the rows
' matched by another column. ImportFile rebuilds every row tagged with a given source file from
' comma-separated text, and ShowGrid sets up a FineUI grid over the table. Each write opens a
' command, runs it, then closes the shared SQLCompact.Connection.
Imports Kimmo
Imports Kimmo.SQLCompact
Public Class clsProjectCategory
    Public Property ID As Long = 0
    Public Property Description As String = ""
    Public Property Color As String = ""
    Public Property ColorIndex As Integer = 0
    Public Property TemplateFile As String = ""
    Public Property IsNew As Boolean = False
    Public Property AliasName As String = ""
    Public Property AliasNameColor As String = ""
    Public Property TemplateImage As String = ""

    ''' <summary>
    ''' A new instance counts as unsaved, so Save inserts it under its current ID (0 unless set)
    ''' rather than updating.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        IsNew = True
    End Sub

    ''' <summary>
    ''' Issues one DELETE per entry. Val turns each entry into a number before it is joined into the
    ''' SQL text, so non-numeric text becomes 0 and targets ID 0. The list itself is not changed.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))
        For i As Integer = 0 To Records.Count - 1
            Dim sID As String = Records.Item(i).ToString
            RunQuery("delete from Project_Category where ID = " & Val(sID), True)
        Next
    End Sub

    Public Shared Sub DeleteByID(ByVal StrID As String)
        RunQuery("delete from Project_Category where ID = " & Val(StrID), True)
    End Sub

    ''' <summary>
    ''' Removes every category row whose SourceFile equals StrID. The value is bound as a parameter,
    ''' not spliced into the SQL.
    ''' </summary>
    Public Shared Sub DeleteForFile(ByVal StrID As String)
        Dim cmd As SqlServerCe.SqlCeCommand
        cmd = OpenCommand("delete from [Project_Category] where SourceFile = @SourceFile")
        With cmd
            .Parameters.Clear()
            .Parameters.AddWithValue("@SourceFile", StrID)
            .ExecuteNonQuery()
            SQLCompact.Connection.Close()
        End With
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' count(ID) counts only rows with a non-null ID. The single result row is read as text and
    ''' passed through Val, so an empty value gives 0.
    ''' </summary>
    Public Shared Function Count() As Integer
        Dim ds As New DataSet
        ds = OpenDataSet("select count(ID) as Records from [Project_Category]")
        Dim rcount As Integer = CInt(Val(ds.Tables(0).Rows(0).Item("Records").ToString))
        ds.Dispose()
        Return rcount
    End Function

    ''' <summary>
    ''' Any exception from the lookup is swallowed and reported as False, so a database failure
    ''' looks the same as a missing ID.
    ''' </summary>
    Public Shared Function Exists(ByVal sID As String) As Boolean
        Try
            Return RecordExists("Project_Category", "ID", sID, "Long")
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function DescriptionExists(ByVal sDescription As String) As Boolean
        Try
            Return RecordExists("Project_Category", "Description", sDescription, "text")
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rows(0) needs at least one match, so an unknown ID raises an exception instead of leaving
    ''' the defaults in place. On success IsNew becomes False, so a later Save updates this row.
    ''' </summary>
    Public Sub Read(ByVal sID As String)
        Dim ds As New DataSet
        ds = RecordSeek("Project_Category", "ID", sID, "*", "Long")
        With ds.Tables(0).Rows(0)
            Me.ID = CLng(Val(.Item("ID").ToString))
            Me.Description = .Item("Description").ToString
            Me.Color = .Item("Color").ToString
            Me.ColorIndex = CInt(Val(.Item("ColorIndex").ToString))
            Me.TemplateFile = .Item("TemplateFile").ToString
            Me.AliasName = .Item("AliasName").ToString
            Me.AliasNameColor = .Item("AliasNameColor").ToString
            ' TemplateImage is only assigned when a template file is set. Otherwise it keeps
            ' whatever value the instance already had.
            If Len(Me.TemplateFile) > 0 Then
                Dim x As New MyExcel
                x.OriginalFile = Me.TemplateFile
                x.SaveAsImage(True)
                Me.TemplateImage = x.ImageFileName
                x = Nothing
            End If
            IsNew = False
        End With
        ds.Dispose()
    End Sub

    ''' <summary>
    ''' Looks up the ID column by ID, so the result is the ID as text when the row exists. The
    ''' String overload below does the same for textual input.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As Long) As String
        Return RecordReadToMv("Project_Category", "ID", ID.ToString, "ID", ";", "Long")
    End Function

    ''' <summary>
    ''' Val reads only the leading number of the returned text, so no match gives 0 and text such as
    ''' "3;5" gives 3.
    ''' </summary>
    Public Shared Function ColorIndexByDescription(ByVal sDescription As String) As Integer
        Return CInt(Val(RecordReadToMv("Project_Category", "Description", sDescription, "ColorIndex", ";", "Text")))
    End Function

    Public Shared Function ColorIndexByAlias(ByVal sAlias As String) As Integer
        Return CInt(Val(RecordReadToMv("Project_Category", "AliasName", sAlias, "ColorIndex", ";", "Text")))
    End Function

    Public Shared Function ColorByDescription(ByVal sDescription As String) As String
        Return RecordReadToMv("Project_Category", "Description", sDescription, "Color", ";", "Text")
    End Function

    Public Shared Function ColorByAliasName(ByVal sAliasName As String) As String
        Return RecordReadToMv("Project_Category", "AliasName", sAliasName, "Color", ";", "Text")
    End Function

    Public Shared Function AliasNameColorByAliasName(ByVal sAliasName As String) As String
        Return RecordReadToMv("Project_Category", "AliasName", sAliasName, "AliasNameColor", ";", "Text")
    End Function

    Public Shared Function AliasNameByDescription(ByVal sDescription As String) As String
        Return RecordReadToMv("Project_Category", "Description", sDescription, "AliasName", ";", "Text")
    End Function

    Public Shared Function TemplateFileByDescription(ByVal Description As String) As String
        Return RecordReadToMv("Project_Category", "Description", Description, "TemplateFile", ";", "text")
    End Function

    Public Shared Function IDByDescription(ByVal Description As String) As String
        Return RecordReadToMv("Project_Category", "Description", Description.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByColor(ByVal Color As String) As String
        Return RecordReadToMv("Project_Category", "Color", Color.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByID(ByVal ID As String) As String
        Return RecordReadToMv("Project_Category", "ID", ID, "ID", ";", "Long")
    End Function

    Public Shared Function DescriptionByID(ByVal ID As String) As String
        Return RecordReadToMv("Project_Category", "ID", ID, "Description", ";", "Long")
    End Function

    Public Shared Function ColorByID(ByVal ID As String) As String
        Return RecordReadToMv("Project_Category", "ID", ID, "Color", ";", "Long")
    End Function

    ''' <summary>
    ''' These list functions differ only in the column passed on. The format "{0}" and the bAddNone,
    ''' bIsDate and FldDelim options go straight to TableDistinctList.
    ''' </summary>
    Public Shared Function IDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return TableDistinctList("Project_Category", "ID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function DescriptionList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return TableDistinctList("Project_Category", "Description", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function ColorList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return TableDistinctList("Project_Category", "Color", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    ''' <summary>
    ''' Deleting the rows for SourceFile first means a re-import replaces that file's earlier rows
    ''' instead of adding duplicates.
    ''' </summary>
    Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)
        Dim cmd As SqlServerCe.SqlCeCommand
        cmd = OpenCommand("delete from [Project_Category] where SourceFile = @SourceFile")
        With cmd
            .Parameters.Clear()
            .Parameters.AddWithValue("@SourceFile", SourceFile)
            .ExecuteNonQuery()
            SQLCompact.Connection.Close()
        End With
        cmd.Dispose()
        Dim strFile() As String
        ' Lines are split only on CR+LF, so text that uses bare LF line ends arrives as one long
        ' line. Blank or whitespace-only lines are skipped below.
        strFile = Split(FileData, vbCrLf)
        Dim strSQL As String
        Dim ID As Integer
        Dim i As Integer
        Dim strLine As String
        Dim iLowerBound As Integer
        Dim iUpperBound As Integer
        iLowerBound = LBound(strFile)
        iUpperBound = UBound(strFile)
        For i = iLowerBound To iUpperBound
            strLine = strFile(i).Trim
            If Len(strLine) <> 0 Then
                Dim row() As String = Split(strLine, ",")
                ' Forces indexes 0 to 2 to exist and drops any extra fields. For the line "red"
                ' there is no comma, so row(1) is Nothing, and the & "" turns it into an empty
                ' colour. A description that contains a comma is split at that comma.
                ReDim Preserve row(2)
                Dim Description As String = row(0).Trim.ToUpper
                Dim Colour As String = (row(1) & "").Trim.ToUpper
                ' The next ID is re-read as the table maximum plus one before each insert. Rows
                ' already inserted in this loop are counted, so IDs run on consecutively, for
                ' example 7, 8, 9 after a maximum of 6.
                ID = CInt(Val(TableMaxValue("Project_Category", "ID", "") + 1))
                ' Imported rows set only ID, Description, Color and SourceFile. ColorIndex,
                ' TemplateFile and the alias columns are left to the database defaults.
                strSQL = "INSERT INTO Project_Category " & _
                          "(ID,Description,Color,SourceFile) " & _
                           "VALUES (@ID,@Description,@Color,@SourceFile)"
                cmd = OpenCommand(strSQL)
                With cmd
                    .Parameters.Clear()
                    .Parameters.AddWithValue("@ID", ID)
                    .Parameters.AddWithValue("@Description", Description)
                    .Parameters.AddWithValue("@Color", Colour)
                    .Parameters.AddWithValue("@SourceFile", SourceFile)
                    .ExecuteNonQuery()
                    SQLCompact.Connection.Close()
                End With
                cmd.Dispose()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Changes only TemplateFile on the row. Val(sID) turns non-numeric text into 0, which targets
    ''' ID 0.
    ''' </summary>
    Public Shared Sub SaveTemplate(ByVal sTemplate As String, ByVal sID As String)
        Dim cmd As New SqlServerCe.SqlCeCommand
        Dim StrSQL As String = "UPDATE Project_Category SET TemplateFile = @TemplateFile WHERE ID = @ID"
        cmd = OpenCommand(StrSQL)
        With cmd
            .Parameters.Clear()
            .Parameters.AddWithValue("@ID", Val(sID))
            .Parameters.AddWithValue("@TemplateFile", sTemplate)
            .ExecuteNonQuery()
            SQLCompact.Connection.Close()
        End With
        cmd.Dispose()
    End Sub

    Public Sub Save()
        Dim cmd As New SqlServerCe.SqlCeCommand
        ' An ID of -1 asks Save to allocate the next free ID (maximum plus one) and force an
        ' insert, even for an instance loaded by Read.
        If ID = -1 Then
            ID = TableMaxValue("Project_Category", "ID", "") + 1
            IsNew = True
        End If
        Dim strSQL As String
        If IsNew Then
            strSQL = "INSERT INTO Project_Category " & _
                     "(ID,Description,Color,TemplateFile,ColorIndex,AliasName,AliasNameColor) " & _
                     "VALUES " & _
                     "(@ID,@Description,@Color,@TemplateFile,@ColorIndex,@AliasName,@AliasNameColor)"
        Else
            ' ID appears in both SET and WHERE with the same value, so an update cannot move a row
            ' to another ID.
            strSQL = "UPDATE Project_Category SET " & _
                     "ID = @ID, " & _
                     "Description = @Description, " & _
                     "Color = @Color, " & _
                     "TemplateFile = @TemplateFile, " & _
                     "ColorIndex = @ColorIndex, " & _
                     "AliasName = @AliasName, " & _
                     "AliasNameColor = @AliasNameColor " & _
                     "WHERE ID = @ID"
        End If
        cmd = OpenCommand(strSQL)
        With cmd
            .Parameters.Clear()
            .Parameters.AddWithValue("@ID", Val(ID))
            .Parameters.AddWithValue("@Description", Me.Description)
            .Parameters.AddWithValue("@Color", Color)
            .Parameters.AddWithValue("@TemplateFile", Me.TemplateFile)
            .Parameters.AddWithValue("@ColorIndex", Me.ColorIndex)
            .Parameters.AddWithValue("@AliasName", Me.AliasName)
            .Parameters.AddWithValue("@AliasNameColor", Me.AliasNameColor)
            .ExecuteNonQuery()
            SQLCompact.Connection.Close()
        End With
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Every setting goes to the clsFineUI.Grid object, so Clear runs first to drop what an earlier
    ''' call left there. Columns and Filter must be in place before BuildSelectCommand, and
    ''' UseSQLCompact before Update.
    ''' </summary>
    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, ByVal SearchField As String, ByVal SearchFor As String)
        clsFineUI.Grid.Clear(grdViews, "", "")
        clsFineUI.Grid.TableName = "Project_Category"
        clsFineUI.Grid.DataKeyNames = "ID"
        ' With IsDatabasePaging False, 21 rows per page are paged from the loaded result rather
        ' than by the query.
        clsFineUI.Grid.PageSize = 21
        clsFineUI.Grid.AllowPaging = True
        clsFineUI.Grid.AllowSorting = True
        clsFineUI.Grid.LoadMask = False
        clsFineUI.Grid.Title = "Project Category"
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
        clsFineUI.Grid.AddImageText("Color", "Color", "Colour", "~/images/" & "{0}.gif", "{0}", "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddEditCloneDelete()

        clsFineUI.Grid.AddLikeComment()
        Dim sColumn As String = QuoteColumnName(SearchField)
        ' The filter is added only when both a valid column and a search text are given. Single
        ' quotes are doubled so the text stays inside the LIKE literal, for example O'Neil becomes
        ' '%O''Neil%'.
        If Len(sColumn) > 0 And Len(SearchFor) > 0 Then
            clsFineUI.Grid.Filter = sColumn & " like '%" & SearchFor.Replace("'", "''") & "%'"
        End If
        clsFineUI.Grid.OrderBy = "Description"
        clsFineUI.Grid.BuildSelectCommand()
        clsFineUI.Grid.UseSQLCompact = True
        clsFineUI.Grid.Update(Nothing)
    End Sub

    ''' <summary>
    ''' Accepts only a single identifier of word characters, with optional brackets around it. For
    ''' example " [Description] " gives "[Description]", while "Color; drop" or Nothing gives "",
    ''' which disables the filter.
    ''' </summary>
    Private Shared Function QuoteColumnName(ByVal Name As String) As String
        If Name Is Nothing Then Return ""
        Dim s As String = Name.Trim.TrimStart("["c).TrimEnd("]"c)
        If Not System.Text.RegularExpressions.Regex.IsMatch(s, "^\w+$") Then Return ""
        Return "[" & s & "]"
    End Function

End Class
