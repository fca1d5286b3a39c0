' Reads and writes the Project_Status table in a SQL Server Compact database and shows it in a
' FineUI grid. An instance holds one row's ID and Description. New marks it unsaved, Read loads it
' and marks it saved, and Save then inserts or updates according to IsNew. Shared routines delete,
' count, look up and list values through helpers imported from Kimmo.SQLCompact. ImportFile
' replaces every row tagged with a source file by rows parsed from comma-separated text. New IDs
' are the table's current maximum ID plus one.
Imports FineUI
Imports Kimmo
Imports Kimmo.SQLCompact

Public Class clsProjectStatus

    Const CrLf As String = vbCrLf
    Const Semicolon As String = ";"

    Private _ID As Long = 0
    Private _Description As String = ""
    ''' <summary>
    ''' Save uses this flag to choose between INSERT and UPDATE.
    ''' </summary>
    Private _IsNew As Boolean = False

    Public Property ID As Long
        Get
            Return _ID
        End Get
        Set(value As Long)
            _ID = value
        End Set
    End Property
    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property
    Public Property IsNew As Boolean
        Get
            Return _IsNew
        End Get
        Set(value As Boolean)
            _IsNew = value
        End Set
    End Property

    ''' <summary>
    ''' ID stays 0 here, so Save inserts with ID 0 unless the caller sets ID, or sets it to -1 to
    ''' have one computed.
    ''' </summary>
    Sub New()

        IsNew = True 'it is not saved yet!

    End Sub

    ''' <summary>
    ''' Each entry is an ID string, and Val turns it into a number before it goes into the SQL, so
    ''' "12abc" deletes ID 12 and non-numeric text becomes 0. Each entry runs one delete.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))

        For i As Integer = 0 To Records.Count - 1
            Dim sID As String = Records(i).ToString
            RunQuery("delete from Project_Status where ID = " & Val(sID), True)
        Next

    End Sub
    Public Shared Sub DeleteByID(StrID As String)

        RunQuery("delete from Project_Status where ID = " & Val(StrID), True)

    End Sub
    ''' <summary>
    ''' Doubling single quotes keeps the file name inside the SQL string literal. This removes every
    ''' row imported from that file, the same step ImportFile takes first.
    ''' </summary>
    Public Shared Sub DeleteForFile(StrID As String)

        RunQuery("delete from [Project_Status] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)

    End Sub
    ''' <summary>
    ''' The aggregate query always returns one row, so Rows(0) exists even when the table is empty;
    ''' count(ID) skips rows whose ID is null.
    ''' </summary>
    Public Shared Function Count() As Integer

        Dim ds As New DataSet
        ds = Kimmo.SQLCompact.OpenDataSet("select count(ID) as Records from [Project_Status]")
        Dim nCount As Integer = CInt(ds.Tables(0).Rows(0).Item("Records"))
        ds.Dispose()
        Return nCount

    End Function
    ''' <summary>
    ''' Any exception from the lookup is reported as False rather than raised.
    ''' </summary>
    Public Shared Function Exists(sID As String) As Boolean

        Try
            Exists = RecordExists("Project_Status", "ID", sID, "Long")
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Only the first matching row is used; if none matches, Rows(0) throws. IsNew is cleared so a
    ''' later Save updates this row instead of inserting it.
    ''' </summary>
    Public Sub Read(sID As String)

        Dim ds As New DataSet
        ds = RecordSeek("Project_Status", "ID", sID, "*", "Long")
        With ds.Tables(0).Rows(0)
            Me.ID = Val(.Item("ID").ToString)
            Me.Description = .Item("Description").ToString
            Me.IsNew = False
        End With
        ds.Dispose()

    End Sub
    ''' <summary>
    ''' Returns the ID column of rows whose ID matches, with Semicolon passed as the value
    ''' delimiter; the String overload below does the same.
    ''' </summary>
    Public Shared Function IDByID(ID As Long) As String

        Return RecordReadToMv("Project_Status", "ID", ID.ToString, "ID", Semicolon, "Long")

    End Function
    Public Shared Function IDByDescription(Description As String) As String

        Return RecordReadToMv("Project_Status", "Description", Description.ToString, "ID", Semicolon, "String")

    End Function
    Public Shared Function IDByID(ID As String) As String

        Return RecordReadToMv("Project_Status", "ID", ID, "ID", Semicolon, "Long")

    End Function
    Public Shared Function DescriptionByID(ID As String) As String

        Return RecordReadToMv("Project_Status", "ID", ID, "Description", Semicolon, "Long")

    End Function
    ''' <summary>
    ''' Passes the table, column, a "{0}" format and the options straight to TableDistinctList;
    ''' FldDelim defaults to a semicolon.
    ''' </summary>
    Public Shared Function IDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = Semicolon) As List(Of String)

        Return TableDistinctList("Project_Status", "ID", "{0}", bAddNone, bIsDate, FldDelim)

    End Function
    Public Shared Function DescriptionList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = Semicolon) As List(Of String)

        Return TableDistinctList("Project_Status", "Description", "{0}", bAddNone, bIsDate, FldDelim)

    End Function
    ''' <summary>
    ''' Rows from an earlier import of the same SourceFile are deleted first, so importing a file
    ''' again replaces its rows rather than duplicating them.
    ''' </summary>
    Public Shared Sub ImportFile(SourceFile As String, FileData As String)

        Dim cmd As New SqlServerCe.SqlCeCommand
        Dim sql As String
        Dim sCol() As String
        Dim i1 As Integer
        Dim i As Integer
        Dim l As Integer
        Dim u As Integer
        Dim sData As String
        Dim Lines() As String
        Dim sSecondField As String
        Dim description As String

        'Remove data from the same file
        RunQuery("delete from [Project_Status] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)

        'Sort through what data there is
        Lines = Split(FileData, CrLf)
        ' The bounds come from Split's result, so an empty FileData yields one empty line that the
        ' length check skips.
        l = LBound(Lines)
        u = UBound(Lines)
        For i1 = l To u
            sData = Lines(i1).Trim
            ' Lines that are blank after trimming are skipped.
            If Len(sData) >= 1 Then
                sCol = Split(sData, ",")
                ' Resizing to two elements keeps the first two fields, so index 1 exists even on a
                ' line without a comma. For example, "open" becomes {"open", Nothing}, and the &
                ' "" below turns Nothing into "".
                ReDim Preserve sCol(1)
                sSecondField = (sCol(1) & "").Trim.ToUpper
                ' Only the first comma-separated field is stored, trimmed and uppercased, so "
                ' Open , x" is stored as "OPEN".
                description = sCol(0).Trim.ToUpper
                ' The maximum is queried again for each line, so each insert sees the previous
                ' line's row. If the maximum is 7, the first line gets 8 and the next gets 9.
                i = Val(TableMaxValue("Project_Status", "ID", "") + 1)
                sql = "INSERT INTO Project_Status (ID,Description,SourceFile) VALUES (@ID,@Description,@SourceFile)"
                cmd = OpenCommand(sql)
                With cmd
                    .Parameters.Clear()
                    .Parameters.AddWithValue("@ID", i)
                    .Parameters.AddWithValue("@Description", description)
                    .Parameters.AddWithValue("@SourceFile", SourceFile)
                    .ExecuteNonQuery()
                    ' The shared connection is closed after every single insert.
                    Kimmo.SQLCompact.Connection.Close()
                End With
            End If
        Next

    End Sub
    ''' <summary>
    ''' An ID of -1 forces a freshly computed ID and an insert whatever IsNew says. Any other ID is
    ''' used as it is.
    ''' </summary>
    Public Sub Save()

        Dim cmd As New SqlServerCe.SqlCeCommand
        Dim sql As String

        If Me.ID = -1 Then
            Me.ID = TableMaxValue("Project_Status", "ID", "") + 1
            Me.IsNew = True
        End If
        If Me.IsNew Then
            sql = "INSERT INTO Project_Status (ID,Description) VALUES (@ID,@Description)"
        Else
            ' The row is matched by the same ID it sets, so Save cannot change a row's ID.
            sql = "UPDATE Project_Status SET ID = @ID, Description = @Description WHERE ID = @ID"
        End If
        cmd = OpenCommand(sql)
        With cmd
            .Parameters.Clear()
            .Parameters.AddWithValue("@ID", Val(Me.ID))
            .Parameters.AddWithValue("@Description", Me.Description)
            .ExecuteNonQuery()
        End With
        Kimmo.SQLCompact.Connection.Close()
        cmd.Dispose()

    End Sub

#Region " FineUI Grid "

    ''' <summary>
    ''' Everything is configured on the shared clsFineUI.Grid settings; grdViews itself is only
    ''' passed to Clear. The settings, filter and sort order must be in place before
    ''' BuildSelectCommand builds the query, and Update runs last.
    ''' </summary>
    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, SearchField As String, SearchFor As String)

        clsFineUI.Grid.Clear(grdViews, "", "")

        'Setup Grid
        With grdViews
            clsFineUI.Grid.TableName = "Project_Status"
            clsFineUI.Grid.DataKeyNames = "ID" 'just a single field
            ' Paging happens after loading because IsDatabasePaging is False, 21 rows per page.
            clsFineUI.Grid.PageSize = 21
            clsFineUI.Grid.AllowPaging = True
            clsFineUI.Grid.AllowSorting = True
            clsFineUI.Grid.LoadMask = False
            clsFineUI.Grid.Title = "Project Status"
            clsFineUI.Grid.ShowBorder = False
            clsFineUI.Grid.ShowHeader = False
            clsFineUI.Grid.EnableRowNumber = False
            clsFineUI.Grid.AutoHeight = True
            clsFineUI.Grid.AutoPostBack = False
            clsFineUI.Grid.EnableCheckBoxSelect = True 'make multiselect show checkboxes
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

            'Search Filter
            If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
                ' The field name is bracket-quoted and quotes in the search text are doubled, so a
                ' search for O'P on Description gives [Description] like '%O''P%'.
                clsFineUI.Grid.Filter = QuoteIdentifier(SearchField) & " like '%" & Replace(SearchFor, "'", "''") & "%'"
            End If
            'Sort Column
            clsFineUI.Grid.OrderBy = "Description"

            'Do It
            clsFineUI.Grid.BuildSelectCommand()
            clsFineUI.Grid.UseSQLCompact = True

            'Update Grid
            clsFineUI.Grid.Update(Nothing)
        End With

    End Sub

    ''' <summary>
    ''' Existing outer brackets are removed and their "]]" escapes undone before wrapping, so
    ''' "[Desc]" stays "[Desc]" instead of being wrapped twice, while "a]b" becomes "[a]]b]".
    ''' </summary>
    Private Shared Function QuoteIdentifier(Name As String) As String

        Dim sName As String = Name.Trim
        If sName.Length >= 2 AndAlso sName.StartsWith("[") AndAlso sName.EndsWith("]") Then
            sName = sName.Substring(1, sName.Length - 2).Replace("]]", "]")
        End If
        Return "[" & sName.Replace("]", "]]") & "]"

    End Function

#End Region

End Class
