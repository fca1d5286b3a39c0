' Keeps the RIC_Category table of a SQL Server Compact database, with one ID and Description per
' row. Read loads a row into an instance and Save writes it back. Shared helpers count, test,
' delete and look up rows through the SQLCompact helper. ImportFile refills the table from
' comma-separated text, first removing the rows tagged with the same source file name. ShowGrid
' sets up the shared clsFineUI.Grid builder to list the table in a FineUI grid. Save picks INSERT
' or UPDATE from ID and IsNew, so Read, or setting those two properties, must come before it.
Imports System.Data
Imports System.Data.SqlServerCe
Imports FineUI
Imports Kimmo

Public Class clsRICCategory

    Public Property ID As Int64
    Public Property Description As String
    ''' <summary>
    ''' IsNew makes Save insert instead of update; Read clears it and the constructor leaves it
    ''' True.
    ''' </summary>
    Public Property IsNew As Boolean

    ''' <summary>
    ''' A new object starts with ID 0 and IsNew True, so Save inserts a row with ID 0 unless ID is
    ''' changed first; setting ID to -1 makes Save take the next free number.
    ''' </summary>
    Sub New()
        ID = 0
        Description = ""
        IsNew = False
        IsNew = True
    End Sub

    ''' <summary>
    ''' Deletes one row per list entry and leaves the list unchanged. Val reads the leading number
    ''' of each entry, so "12abc" deletes ID 12, and a non-numeric entry becomes 0 and targets ID 0.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))

        Dim iLoop As Integer
        Dim strID As String

        For iLoop = 0 To (Records.Count - 1)

            strID = Records(iLoop).ToString

            Call SQLCompact.RunQuery("delete from RIC_Category where ID = " & Val(strID), True)

        Next

    End Sub

    Shared Sub DeleteByID(ByVal StrID As String)
        Call SQLCompact.RunQuery("delete from RIC_Category where ID = " & Val(StrID), True)

    End Sub

    ''' <summary>
    ''' Removes every row whose SourceFile equals the given name exactly; single quotes are doubled
    ''' so the name stays inside the SQL literal.
    ''' </summary>
    Shared Sub DeleteForFile(ByVal StrID As String)
        Call SQLCompact.RunQuery("delete from [RIC_Category] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub

    ''' <summary>
    ''' count(ID) skips rows with a null ID; an empty table yields 0.
    ''' </summary>
    Public Shared Function Count() As Integer

        Dim ds As New DataSet
        Dim iCount As Integer

        ds = SQLCompact.OpenDataSet("select count(ID) as Records from [RIC_Category]")
        iCount = Val(ds.Tables(0).Rows(0)!Records.ToString)
        ds.Dispose()
        Return (iCount)

    End Function

    ''' <summary>
    ''' Any exception from the lookup is reported as False, so a failed query looks the same as a
    ''' missing row.
    ''' </summary>
    Public Shared Function Exists(sID As String) As Boolean

        Try
            Return (SQLCompact.RecordExists("RIC_Category", "ID", sID, "Long"))
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Only the first returned row is used, and Rows(0) of an empty result throws, so call Exists
    ''' first when the ID may be absent. Afterwards IsNew is False, so Save updates.
    ''' </summary>
    Public Sub Read(sID As String)

        Dim ds As New DataSet
        Dim dr As DataRow

        ds = SQLCompact.RecordSeek("RIC_Category", "ID", sID, "*", "Long")
        dr = ds.Tables(0).Rows(0)
        ID = Val(dr!ID.ToString)
        Description = dr!Description.ToString
        IsNew = False
        ds.Dispose()
    End Sub

    ''' <summary>
    ''' The Int64 and String overloads run the same lookup, with ';' and the type name passed on as
    ''' in the other lookups.
    ''' </summary>
    Public Shared Function IDByID(ID As Int64) As String
        Return (SQLCompact.RecordReadToMv("RIC_Category", "ID", ID.ToString, "ID", ";", "Long"))
    End Function

    Public Shared Function IDByDescription(Description As String) As String
        Return (SQLCompact.RecordReadToMv("RIC_Category", "Description", Description.ToString, "ID", ";", "String"))
    End Function

    Public Shared Function IDByID(ID As String) As String
        Return (SQLCompact.RecordReadToMv("RIC_Category", "ID", ID, "ID", ";", "Long"))
    End Function

    Public Shared Function DescriptionByID(ID As String) As String
        Return (SQLCompact.RecordReadToMv("RIC_Category", "ID", ID, "Description", ";", "Long"))
    End Function

    ''' <summary>
    ''' Lists the distinct ID values through TableDistinctList; bAddNone, bIsDate and FldDelim are
    ''' passed through unchanged.
    ''' </summary>
    Public Shared Function IDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        Return (SQLCompact.TableDistinctList("RIC_Category", "ID", "{0}", bAddNone, bIsDate, FldDelim))
    End Function

    Public Shared Function DescriptionList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)
        Return (SQLCompact.TableDistinctList("RIC_Category", "Description", "{0}", bAddNone, bIsDate, FldDelim))
    End Function

    ''' <summary>
    ''' Replaces the rows of one source file with the lines of FileData. Each non-blank line is
    ''' "description[,extra]", split on commas, and the description is trimmed and upper-cased. Each
    ''' row is tagged with SourceFile as passed, which is the value the opening delete and
    ''' DeleteForFile match on.
    ''' </summary>
    Public Shared Sub ImportFile(SourceFile As String, FileData As String)

        Dim ICmd As New SqlCeCommand
        Dim strSQL As String
        Dim iLine As Integer
        Dim strLine As String
        Dim lb As Integer
        Dim ub As Integer
        Dim Data() As String
        Dim Lines() As String

        ' Clearing first makes a repeated import of the same file replace its rows rather than add
        ' to them.
        Call SQLCompact.RunQuery("delete from [RIC_Category] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)

        ' Only CRLF ends a line; text with bare LF endings stays a single line.
        Lines = Split(FileData, vbCrLf)
        lb = LBound(Lines)
        ub = UBound(Lines)

        For iLine = lb To ub

            strLine = Lines(iLine).Trim
            If Len(strLine) = 0 Then
                Continue For
            End If

            Data = Split(strLine, ",")
            ' Pads the array to two elements, so a line without a comma, such as "FIRE", still has
            ' a Data(1). That element is Nothing, which Trim turns into an empty string.
            ReDim Preserve Data(1)
            Dim strSourceFile As String = Trim(Data(1)).ToUpper
            Dim Description As String = Data(0).Trim.ToUpper
            ' The maximum is read again for each line, after the previous insert; with a current
            ' largest ID of 7, the next three lines get 8, 9 and 10.
            Dim ID As Integer = Val(SQLCompact.TableMaxValue("RIC_Category", "ID", "") + 1)

            strSQL = "INSERT INTO RIC_Category (ID,Description,SourceFile) VALUES (@ID,@Description,@SourceFile)"

            ICmd = SQLCompact.OpenCommand(strSQL)
            With ICmd
                .Parameters.Clear()
                .Parameters.AddWithValue("@ID", ID)
                .Parameters.AddWithValue("@Description", Description)
                .Parameters.AddWithValue("@SourceFile", SourceFile)

                .ExecuteNonQuery()
                ' The connection is closed after each row, and OpenCommand is called again for the
                ' next line.
                SQLCompact.Connection.Close()
            End With


        Next

    End Sub

    Public Sub Save()
        Dim cmd As New SqlCeCommand
        Dim sSQL As String

        ' -1 requests a new ID one above the current maximum and forces an insert.
        If Me.ID = -1 Then
            Me.ID = SQLCompact.TableMaxValue("RIC_Category", "ID", "") + 1
            Me.IsNew = True
        End If

        If Me.IsNew = True Then
            sSQL = "INSERT INTO RIC_Category (ID,Description) VALUES (@ID,@Description)"
        Else
            ' ID is both set and matched, so it never changes; only Description is updated.
            sSQL = "UPDATE RIC_Category SET ID = @ID, Description = @Description WHERE ID = @ID"
        End If

        cmd = SQLCompact.OpenCommand(sSQL)
        With cmd
            .Parameters.Clear()
            .Parameters.AddWithValue("@ID", Val(Me.ID))
            .Parameters.AddWithValue("@Description", Me.Description)
            .ExecuteNonQuery()
            SQLCompact.Connection.Close()
        End With
        cmd.Dispose()

    End Sub

    ''' <summary>
    ''' Rebuilds the shared clsFineUI.Grid settings for this table and binds the result to grdViews.
    ''' Clear resets it, then the options and the ID and Description columns are set. The optional
    ''' filter and the Description sort come before BuildSelectCommand and Update.
    ''' </summary>
    Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, SearchField As String, SearchFor As String)

        clsFineUI.Grid.Clear(grdViews, "", "")

        clsFineUI.Grid.TableName = "RIC_Category"
        clsFineUI.Grid.DataKeyNames = "ID"
        ' Paging is done by the grid rather than the query (IsDatabasePaging is False), at 21 rows
        ' per page.
        clsFineUI.Grid.PageSize = 21

        clsFineUI.Grid.AllowPaging = True
        clsFineUI.Grid.AllowSorting = True
        clsFineUI.Grid.LoadMask = False
        clsFineUI.Grid.Title = "RIC Category"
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

        clsFineUI.Grid.ForceFitAllTime = True

        ' The filter applies only when both field and text are given. The field name is bracketed
        ' with ] doubled, and the text has ' doubled, so SearchField "Description" and SearchFor
        ' "it's" give [Description] like '%it''s%'.
        If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
            clsFineUI.Grid.Filter = "[" & Replace(SearchField, "]", "]]") & "] like '%" & Replace(SearchFor, "'", "''") & "%'"
        End If
        clsFineUI.Grid.OrderBy = "Description"

        clsFineUI.Grid.BuildSelectCommand()
        clsFineUI.Grid.UseSQLCompact = True
        clsFineUI.Grid.Update(Nothing)

    End Sub

End Class
