' Maps rows of the GIS_Items table (ID, ItemName) to instances and to shared SQLCompact helpers
' that delete rows, count them, look up values and build distinct lists. ImportFile reloads a
' comma-separated text file: it first deletes rows tagged with the same SourceFile, then gives
' each line the next free ID. An instance filled by New or Read is written by Save, which picks
' INSERT or UPDATE from IsNew and binds fields by name through clsDL.PropertyGet. ShowGrid sets up
' the shared clsFineUI.Grid with an optional LIKE filter on a column matched case-insensitively,
' and sets no OrderBy.
Imports System.Data.SqlServerCe
Imports Kimmo

Public Class clsGISItems
    ''' <summary>
    ''' Zero until Read or assignment. In Save and SaveOriginal, -1 means a new ID is allocated as
    ''' the maximum plus one.
    ''' </summary>
    Property ID As Long = 0
    Property ItemName As String = ""

    ''' <summary>
    ''' New sets this True and Read sets it False. Save inserts when it is True and updates by ID
    ''' otherwise.
    ''' </summary>
    Property IsNew As Boolean = False
    Property FieldsToUpdate As String = "*" ' So that Fields_Save will work after read else manually fill in the fields to save
    Property DateFields As String = "" ' Manually fill in date fields to be formatted as dates

    Public Sub New()
        IsNew = True
    End Sub

    ''' <summary>
    ''' Issues one delete per listed ID. CInt throws on a non-numeric entry, and rows deleted before
    ''' that entry stay deleted.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))
        Dim StrID As String
        For i = 0 To Records.Count - 1
            StrID = Records(i).ToString
            SQLCompact.RunQuery("delete from GIS_Items where ID = " & CInt(StrID), True)
        Next
    End Sub

    Public Shared Sub DeleteByID(ByVal StrID As String)
        SQLCompact.RunQuery("delete from GIS_Items where ID = " & CInt(StrID), True)
    End Sub

    ''' <summary>
    ''' Removes all rows imported from the named file, with single quotes doubled so the name fits
    ''' the quoted SQL literal.
    ''' </summary>
    Public Shared Sub DeleteForFile(ByVal StrID As String)
        SQLCompact.RunQuery("delete from [GIS_Items] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub

    ''' <summary>
    ''' count(ID) reads the single row of the COUNT query and does not count rows whose ID is NULL.
    ''' </summary>
    Public Shared Function Count() As Integer

        Dim Ds As New DataSet
        Ds = SQLCompact.OpenDataSet("select count(ID) as Records from [GIS_Items]")

        Count = CInt(Ds.Tables(0).Rows(0).Item("Records"))
        Ds.Dispose()
    End Function

    ''' <summary>
    ''' Any exception from the lookup is reported as False.
    ''' </summary>
    Public Shared Function Exists(ByVal sID As String) As Boolean

        Try
            Exists = SQLCompact.RecordExists("GIS_Items", "ID", sID, "Long")
        Catch ex As Exception
            Exists = False
        End Try

    End Function

    ''' <summary>
    ''' Fills ID and ItemName from the matching row. If the seek returns no row, Rows(0) throws
    ''' before any property changes.
    ''' </summary>
    Public Sub Read(ByVal sID As String)

        Dim dr As DataRow
        Dim ds As New DataSet

        ds = SQLCompact.RecordSeek("GIS_Items", "ID", sID, "*", "Long")

        dr = ds.Tables(0).Rows(0)

        ID = Val(dr.Item("ID").ToString & "")
        ItemName = dr.Item("ItemName").ToString & ""


        ' Marks the instance as existing, so the next Save issues an UPDATE.
        IsNew = False
        ds.Dispose()
    End Sub
    ''' <summary>
    ''' The Long overload converts the ID to text and does the same lookup as the String overload
    ''' below.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As Long) As String
        IDByID = SQLCompact.RecordReadToMv("GIS_Items", "ID", ID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByItemName(ByVal ItemName As String) As String
        IDByItemName = SQLCompact.RecordReadToMv("GIS_Items", "ItemName", ItemName.ToString, "ID", ";", "String")
    End Function


    Public Shared Function IDByID(ByVal ID As String) As String
        IDByID = SQLCompact.RecordReadToMv("GIS_Items", "ID", ID, "ID", ";", "Long")
    End Function
    Public Shared Function ItemNameByID(ByVal ID As String) As String
        ItemNameByID = SQLCompact.RecordReadToMv("GIS_Items", "ID", ID, "ItemName", ";", "Long")
    End Function

    ''' <summary>
    ''' Distinct column values through TableDistinctList, with "{0}" as the format string and the
    ''' optional arguments passed on unchanged.
    ''' </summary>
    Public Shared Function IDList(Optional ByVal bAddNone As Boolean = False, _
                        Optional ByVal bIsDate As Boolean = False, _
                        Optional ByVal FldDelim As String = ";") As List(Of String)

        IDList = SQLCompact.TableDistinctList("GIS_Items", "ID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function


    Public Shared Function ItemNameList(Optional ByVal bAddNone As Boolean = False, _
                        Optional ByVal bIsDate As Boolean = False, _
                        Optional ByVal FldDelim As String = ";") As List(Of String)

        ItemNameList = SQLCompact.TableDistinctList("GIS_Items", "ItemName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function


    ''' <summary>
    ''' Replaces the rows earlier imported from SourceFile with one row per non-blank line,
    ''' splitting on vbNewLine (CR+LF). Only the first comma-separated field, trimmed and
    ''' upper-cased, is stored as ItemName.
    ''' </summary>
    Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)
        Dim cmdText As String
        Dim Cmd As New SqlCeCommand
        SQLCompact.RunQuery("delete from [GIS_Items] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)
        Dim StrID As Integer

        Dim FileCells() As String
        Dim sCell As String
        Dim mv() As String

        Dim StringLB As Integer
        Dim StringUB As Integer

        Dim ItemName As String
        Dim LastField As String

        FileCells = Split(FileData, vbNewLine)

        StringLB = LBound(FileCells)
        StringUB = UBound(FileCells)

        Dim iCell As Integer
        For iCell = StringLB To StringUB
            ' Blank lines, including the empty piece after a final newline, are skipped after
            ' trimming.
            sCell = FileCells(iCell).Trim
            If Len(sCell) = 0 Then
                Continue For
            End If

            mv = Split(sCell, ",")
            ' Keeps exactly two fields per line, and later fields are dropped. A line with a
            ' single field leaves Nothing in the second slot, which is read as empty.
            ReDim Preserve mv(1)

            LastField = (mv(UBound(mv)) & "").Trim.ToUpper
            ItemName = mv(0).Trim.ToUpper

            ' Each line takes the current maximum ID plus one, so the inserts depend on running in
            ' order; for example, with a maximum of 3, two lines get IDs 4 and 5.
            StrID = CInt(Val(SQLCompact.TableMaxValue("GIS_Items", "ID", "") + 1))
            cmdText = "INSERT INTO GIS_Items (ID,ItemName,SourceFile) VALUES (@ID,@ItemName,@SourceFile)"

            Cmd = SQLCompact.OpenCommand(cmdText)
            With Cmd
                .Parameters.Clear()
                .Parameters.AddWithValue("@ID", StrID)
                .Parameters.AddWithValue("@ItemName", ItemName)
                ' SourceFile is stored unchanged so DeleteForFile and later reimports match it
                ' exactly.
                .Parameters.AddWithValue("@SourceFile", SourceFile)
                .ExecuteNonQuery()
                SQLCompact.Connection.Close()
            End With
        Next


    End Sub

    ''' <summary>
    ''' Same flow as the icon class: "*" expands to all GIS_Items columns and is stored back, each
    ''' field is bound by property name, and DateFields entries become dates or DBNull.
    ''' </summary>
    Public Sub Save()
        Dim Cmd As SqlCeCommand
        Dim CmdText As String
        Dim iUpdateField As Integer
        Dim MvFields As String
        Dim iMvField As Integer
        Dim sMvField As String
        Dim iIsDate As Integer
        Dim MvFieldNames() As String
        Dim Tname As String = "GIS_Items"
        Dim idFld As String = "ID"

        Cmd = New SqlCeCommand
        ' -1 allocates the maximum ID plus one and forces an INSERT.
        If ID = -1 Then
            ID = SQLCompact.TableMaxValue(Tname, idFld, "") + 1
            IsNew = True
        End If

        If FieldsToUpdate = "*" Then
            FieldsToUpdate = SQLCompact.Table_FieldNames(Tname, False, ",")
        End If

        MvFields = clsDL.MvPrefixBy(FieldsToUpdate, "@", ",")
        If IsNew = True Then
            CmdText = clsDL.BuildInsertCommand(Tname, FieldsToUpdate, ",")
        Else
            CmdText = clsDL.BuildUpdateCommand(Tname, FieldsToUpdate, "ID", ",")
        End If

        Cmd = SQLCompact.OpenCommand(CmdText)
        ' Each listed field must match a property of this class, because PropertyGet reads the
        ' value by that name.
        MvFieldNames = Split(FieldsToUpdate, ",")
        iUpdateField = UBound(MvFieldNames)

        With Cmd
            .Parameters.Clear()

            For iMvField = 0 To iUpdateField
                sMvField = MvFieldNames(iMvField).ToString
                iIsDate = clsDL.MvSearch(DateFields, sMvField, ",")
                ' A field found in DateFields is bound as a date when IsDate accepts its value,
                ' and as DBNull otherwise.
                If iIsDate > 0 Then
                    If Len(sMvField) = 0 Then
                        .Parameters.AddWithValue("@" & sMvField, DBNull.Value)
                    Else
                        .Parameters.AddWithValue("@" & sMvField, If(IsDate(clsDL.PropertyGet(Me, sMvField)), CObj(CDate(clsDL.PropertyGet(Me, sMvField))), DBNull.Value))
                    End If
                Else
                    .Parameters.AddWithValue("@" & sMvField, clsDL.PropertyGet(Me, sMvField))
                End If
            Next

            .ExecuteNonQuery()
            SQLCompact.Connection.Close()
        End With

        Cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Writes ID and ItemName with fixed SQL. It ignores FieldsToUpdate, DateFields and SourceFile,
    ''' and uses the same -1 rule and IsNew choice as Save.
    ''' </summary>
    Public Sub SaveOriginal()
        Dim Cmd As New SqlCeCommand
        Dim CmdText As String

        If ID = -1 Then
            ID = SQLCompact.TableMaxValue("GIS_Items", "ID", "") + 1
            IsNew = True
        End If
        If IsNew = True Then
            CmdText = "INSERT INTO GIS_Items (ID,ItemName) VALUES (@ID,@ItemName)"
        Else
            CmdText = "UPDATE GIS_Items SET ID = @ID, ItemName = @ItemName WHERE ID = @ID"
        End If

        Cmd = SQLCompact.OpenCommand(CmdText)
        With Cmd
            .Parameters.Clear()
            .Parameters.AddWithValue("@ID", Val(ID))
            .Parameters.AddWithValue("@ItemName", ItemName)

            .ExecuteNonQuery()
            SQLCompact.Connection.Close()
        End With

        Cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Both search arguments are required here. Settings go to the shared clsFineUI.Grid after
    ''' Clear, then the select is built and Update loads the grid.
    ''' </summary>
    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid,
                    ByVal SearchField As String,
                    ByVal SearchFor As String)


        clsFineUI.Grid.Clear(grdViews, "", "")
        clsFineUI.Grid.TableName = "GIS_Items"
        clsFineUI.Grid.DataKeyNames = "ID"
        clsFineUI.Grid.PageSize = 21
        clsFineUI.Grid.AllowPaging = True
        clsFineUI.Grid.AllowSorting = True
        clsFineUI.Grid.LoadMask = False
        clsFineUI.Grid.Title = "GIS Items"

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
        clsFineUI.Grid.ToolTipField = "ItemName"
        clsFineUI.Grid.IsDatabasePaging = False

        clsFineUI.Grid.ShowGridHeader = True
        clsFineUI.Grid.EnableHeaderMenu = True
        clsFineUI.Grid.EnableColumnHide = True

        clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("ItemName", "ItemName", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)

        clsFineUI.Grid.AddEditCloneDelete()
        clsFineUI.Grid.AddLikeComment()

        ' The filter is applied only when both arguments are non-empty and the field matches a
        ' column. For example, "itemname" with "road" gives ItemName like '%road%'.
        If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
            Dim sColumn As String = TableFieldName("GIS_Items", SearchField)
            If Len(sColumn) > 0 Then
                clsFineUI.Grid.Filter = sColumn & " like '%" & Replace(SearchFor, "'", "''") & "%'"
            End If
        End If

        clsFineUI.Grid.BuildSelectCommand()

        clsFineUI.Grid.UseSQLCompact = True

        clsFineUI.Grid.Update(Nothing)
    End Sub

    ''' <summary>
    ''' Returns the table's own spelling of a column matched case-insensitively after trimming, or
    ''' "" so that the caller skips the filter.
    ''' </summary>
    Private Shared Function TableFieldName(ByVal Tname As String, ByVal sField As String) As String
        For Each sName As String In Split(SQLCompact.Table_FieldNames(Tname, False, ","), ",")
            If String.Equals(sName.Trim, sField.Trim, StringComparison.OrdinalIgnoreCase) Then
                Return sName.Trim
            End If
        Next
        Return ""
    End Function

End Class
