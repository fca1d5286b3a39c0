' Maps rows of the GIS_Icons table (ID, IconName, IconURL) to instances and to shared helpers
' built on SQLCompact. Shared members delete rows, count them, look up single columns or distinct
' lists, and bulk-load a comma-separated text file. Each imported row is tagged with its
' SourceFile, so importing the same file again first clears its earlier rows. For instances, New
' or Read fills the properties and sets IsNew, then Save picks INSERT or UPDATE from IsNew and
' binds each listed field by name through clsDL.PropertyGet. ShowGrid sets up the shared
' clsFineUI.Grid and loads it, with an optional LIKE filter on a column matched
' case-insensitively.
Imports System.Data.SqlServerCe
Imports Kimmo

Public Class clsGISIcons
    ''' <summary>
    ''' Zero until Read or assignment. Save and SaveOriginal treat -1 as a request to allocate a new
    ''' ID, equal to the table's maximum plus one.
    ''' </summary>
    Property ID As Long = 0
    Property IconName As String = ""
    Property IconURL As String = ""

    ''' <summary>
    ''' Chooses between INSERT (True) and UPDATE (False) in Save. New sets it True and Read sets it
    ''' False, so an instance filled by Read updates the row it came from.
    ''' </summary>
    Property IsNew As Boolean = False
    Property FieldsToUpdate As String = "*" ' So that Fields_Save will work after read else manually fill in the fields to save
    Property DateFields As String = "" ' Manually fill in date fields to be formatted as dates

    Public Sub New()
        IsNew = True
    End Sub

    ''' <summary>
    ''' Deletes each listed ID with its own statement. CInt throws on a non-numeric entry, and rows
    ''' deleted before that entry stay deleted. The list is only read.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))
        Dim StrID As String
        For i = 0 To Records.Count - 1
            StrID = Records(i).ToString
            SQLCompact.RunQuery("delete from GIS_Icons where ID = " & CInt(StrID), True)
        Next
    End Sub

    Public Shared Sub DeleteByID(ByVal StrID As String)
        SQLCompact.RunQuery("delete from GIS_Icons where ID = " & CInt(StrID), True)
    End Sub

    ''' <summary>
    ''' Removes every row imported from the named source file. Single quotes are doubled so the name
    ''' fits inside the quoted SQL literal; for example a'b.csv becomes 'a''b.csv'.
    ''' </summary>
    Public Shared Sub DeleteForFile(ByVal StrID As String)
        SQLCompact.RunQuery("delete from [GIS_Icons] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub

    ''' <summary>
    ''' Reads the single row returned by a COUNT query. count(ID) does not count rows whose ID is
    ''' NULL.
    ''' </summary>
    Public Shared Function Count() As Integer

        Dim Ds As New DataSet
        Ds = SQLCompact.OpenDataSet("select count(ID) as Records from [GIS_Icons]")

        Count = CInt(Ds.Tables(0).Rows(0).Item("Records"))
        Ds.Dispose()
    End Function

    ''' <summary>
    ''' Any exception from the lookup, such as one caused by a malformed ID, is reported as False
    ''' instead of being passed on.
    ''' </summary>
    Public Shared Function Exists(ByVal sID As String) As Boolean

        Try
            Exists = SQLCompact.RecordExists("GIS_Icons", "ID", sID, "Long")
        Catch ex As Exception
            Exists = False
        End Try

    End Function

    ''' <summary>
    ''' Fills the properties from the row with the given ID. If the seek returns no row, Rows(0)
    ''' throws before any property is changed.
    ''' </summary>
    Public Sub Read(ByVal sID As String)

        Dim dr As DataRow
        Dim ds As New DataSet

        ds = SQLCompact.RecordSeek("GIS_Icons", "ID", sID, "*", "Long")

        dr = ds.Tables(0).Rows(0)

        ' Val of the ID text returns a Double that is stored in the Long property. Empty text
        ' gives 0.
        ID = Val(dr.Item("ID").ToString & "")
        IconName = dr.Item("IconName").ToString & ""
        IconURL = dr.Item("IconURL").ToString & ""


        ' Marks the instance as existing, so the next Save issues an UPDATE.
        IsNew = False
        ds.Dispose()
    End Sub
    ''' <summary>
    ''' The single-column lookups pass the key column, the key value, the column to return, ";" as
    ''' the delimiter and a type hint to RecordReadToMv. This Long overload only converts the ID to
    ''' text, then does the same lookup as the String overload.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As Long) As String
        IDByID = SQLCompact.RecordReadToMv("GIS_Icons", "ID", ID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IconURLByIconName(ByVal sIconName As String) As String
        IconURLByIconName = SQLCompact.RecordReadToMv("GIS_Icons", "IconName", sIconName, "IconURL", ";", "text")
    End Function

    Public Shared Function IDByIconName(ByVal IconName As String) As String
        IDByIconName = SQLCompact.RecordReadToMv("GIS_Icons", "IconName", IconName.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByIconURL(ByVal IconURL As String) As String
        IDByIconURL = SQLCompact.RecordReadToMv("GIS_Icons", "IconURL", IconURL.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByID(ByVal ID As String) As String
        IDByID = SQLCompact.RecordReadToMv("GIS_Icons", "ID", ID, "ID", ";", "Long")
    End Function
    Public Shared Function IconNameByID(ByVal ID As String) As String
        IconNameByID = SQLCompact.RecordReadToMv("GIS_Icons", "ID", ID, "IconName", ";", "Long")
    End Function

    Public Shared Function IconURLByID(ByVal ID As String) As String
        IconURLByID = SQLCompact.RecordReadToMv("GIS_Icons", "ID", ID, "IconURL", ";", "Long")
    End Function

    ''' <summary>
    ''' Returns the distinct values of one column through TableDistinctList, with "{0}" as the
    ''' format string. The optional flags and the delimiter are passed on unchanged.
    ''' </summary>
    Public Shared Function IDList(Optional ByVal bAddNone As Boolean = False, _
                        Optional ByVal bIsDate As Boolean = False, _
                        Optional ByVal FldDelim As String = ";") As List(Of String)

        IDList = SQLCompact.TableDistinctList("GIS_Icons", "ID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function


    Public Shared Function IconNameList(Optional ByVal bAddNone As Boolean = False, _
                        Optional ByVal bIsDate As Boolean = False, _
                        Optional ByVal FldDelim As String = ";") As List(Of String)

        IconNameList = SQLCompact.TableDistinctList("GIS_Icons", "IconName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function IconURLList(Optional ByVal bAddNone As Boolean = False, _
                        Optional ByVal bIsDate As Boolean = False, _
                        Optional ByVal FldDelim As String = ";") As List(Of String)

        IconURLList = SQLCompact.TableDistinctList("GIS_Icons", "IconURL", "{0}", bAddNone, bIsDate, FldDelim)
    End Function


    ''' <summary>
    ''' Replaces all rows previously imported from SourceFile with one row per non-blank line of
    ''' FileData. Lines are split on vbNewLine (CR+LF), so text that uses bare LF line endings
    ''' arrives as a single line. Each line holds IconName and then IconURL, separated by commas.
    ''' </summary>
    Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)
        Dim cmdText As String
        Dim Cmd As New SqlCeCommand
        SQLCompact.RunQuery("delete from [GIS_Icons] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)
        Dim StrID As Integer

        Dim FileCells() As String
        Dim sCell As String
        Dim mv() As String

        Dim StringLB As Integer
        Dim StringUB As Integer

        Dim IconName As String
        Dim IconURL As String
        Dim LastField As String

        FileCells = Split(FileData, vbNewLine)

        StringLB = LBound(FileCells)
        StringUB = UBound(FileCells)

        Dim iCell As Integer
        For iCell = StringLB To StringUB
            ' Lines that are empty after trimming are skipped, including the empty piece that
            ' follows a final newline.
            sCell = FileCells(iCell).Trim
            If Len(sCell) = 0 Then
                Continue For
            End If

            mv = Split(sCell, ",")
            ' Pads or cuts each line to exactly three fields, and anything past the third field is
            ' dropped. A line with fewer than three fields leaves Nothing in the padded slots, which
            ' are read as empty.
            ReDim Preserve mv(2)

            LastField = (mv(UBound(mv)) & "").Trim.ToUpper
            ' Split of a non-empty line always yields at least one element, so mv(0) is never
            ' Nothing here.
            IconName = mv(0).Trim.ToUpper
            ' mv(1) is Nothing for a one-field line. Appending "" turns it into an empty string
            ' before Trim, which would throw on Nothing. Both values are stored upper-cased.
            IconURL = (mv(1) & "").Trim.ToUpper

            ' Each line takes the current maximum ID plus one, so the inserts must run one after
            ' another. For example, with a maximum of 7, a three-line file gets IDs 8, 9 and 10.
            ' CInt throws if the result exceeds the Integer range.
            StrID = CInt(Val(SQLCompact.TableMaxValue("GIS_Icons", "ID", "") + 1))
            cmdText = "INSERT INTO GIS_Icons (ID,IconName,IconURL,SourceFile) VALUES (@ID,@IconName,@IconURL,@SourceFile)"

            Cmd = SQLCompact.OpenCommand(cmdText)
            ' The Finally block closes the shared connection and disposes the command even when
            ' the insert throws. The exception still ends the import, and lines already inserted
            ' stay in the table.
            Try
            With Cmd
                .Parameters.Clear()
                .Parameters.AddWithValue("@ID", StrID)
                .Parameters.AddWithValue("@IconName", IconName)
                .Parameters.AddWithValue("@IconURL", IconURL)
                ' SourceFile is stored exactly as given, not upper-cased, so a later DeleteForFile
                ' or reimport with the same name matches these rows.
                .Parameters.AddWithValue("@SourceFile", SourceFile)
                .ExecuteNonQuery()
            End With
            Finally
                SQLCompact.Connection.Close()
                Cmd.Dispose()
            End Try
        Next


    End Sub

    ''' <summary>
    ''' Writes the instance with a command built from the comma-separated FieldsToUpdate list. "*"
    ''' is first expanded to all the table's columns and stored back into FieldsToUpdate, so later
    ''' saves reuse the expanded list.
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
        Dim Tname As String = "GIS_Icons"
        Dim idFld As String = "ID"

        Cmd = New SqlCeCommand
        ' -1 asks for a new ID and forces an INSERT; for example, with a maximum of 12 the record
        ' gets ID 13.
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
        ' Each name in the list must match a property of this class, because its value is read by
        ' name through clsDL.PropertyGet. Each parameter is named "@" followed by the field name.
        MvFieldNames = Split(FieldsToUpdate, ",")
        iUpdateField = UBound(MvFieldNames)

        Try
        With Cmd
            .Parameters.Clear()

            For iMvField = 0 To iUpdateField
                sMvField = MvFieldNames(iMvField).ToString
                ' A field listed in DateFields is bound as a date: a value that IsDate accepts is
                ' converted with CDate, and any other value becomes DBNull.
                iIsDate = clsDL.MvSearch(DateFields, sMvField, ",")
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
        End With
        Finally
            SQLCompact.Connection.Close()
            Cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Writes ID, IconName and IconURL with fixed SQL. It leaves SourceFile alone and ignores
    ''' FieldsToUpdate and DateFields, and it uses the same -1 rule and IsNew choice as Save.
    ''' </summary>
    Public Sub SaveOriginal()
        Dim Cmd As New SqlCeCommand
        Dim CmdText As String

        If ID = -1 Then
            ID = SQLCompact.TableMaxValue("GIS_Icons", "ID", "") + 1
            IsNew = True
        End If
        If IsNew = True Then
            CmdText = "INSERT INTO GIS_Icons (ID,IconName,IconURL) VALUES (@ID,@IconName,@IconURL)"
        Else
            CmdText = "UPDATE GIS_Icons SET ID = @ID, IconName = @IconName, IconURL = @IconURL WHERE ID = @ID"
        End If

        Cmd = SQLCompact.OpenCommand(CmdText)
        With Cmd
            .Parameters.Clear()
            ' Val(ID) turns the Long into a Double before binding.
            .Parameters.AddWithValue("@ID", Val(ID))
            .Parameters.AddWithValue("@IconName", IconName)
            .Parameters.AddWithValue("@IconURL", IconURL)

            .ExecuteNonQuery()
            SQLCompact.Connection.Close()
        End With

        Cmd.Dispose()
    End Sub

    ''' <summary>
    ''' All settings go to the shared clsFineUI.Grid object, starting with Clear, which receives
    ''' grdViews. BuildSelectCommand is called only after TableName, Filter and OrderBy are set, and
    ''' Update runs last.
    ''' </summary>
    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid,
                    Optional ByVal SearchField As String = "",
                    Optional ByVal SearchFor As String = "")


        clsFineUI.Grid.Clear(grdViews, "", "")
        clsFineUI.Grid.TableName = "GIS_Icons"
        clsFineUI.Grid.DataKeyNames = "ID"
        clsFineUI.Grid.PageSize = 21
        clsFineUI.Grid.AllowPaging = True
        clsFineUI.Grid.AllowSorting = True
        clsFineUI.Grid.LoadMask = False
        clsFineUI.Grid.Title = "GIS Icons"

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
        clsFineUI.Grid.ToolTipField = "IconName"
        clsFineUI.Grid.IsDatabasePaging = False

        clsFineUI.Grid.ShowGridHeader = True
        clsFineUI.Grid.EnableHeaderMenu = True
        clsFineUI.Grid.EnableColumnHide = True

        clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddImageText("IconURL", "IconName", "Name", "{0}", "", "90", FineUI.TextAlign.Left, True)


        clsFineUI.Grid.AddEditCloneDelete()
        clsFineUI.Grid.AddLikeComment()

        ' The filter is applied only when both the field and the search text are given and the
        ' field names a real column; an unknown field leaves the grid unfiltered. For example,
        ' "iconname" with "pin" gives IconName like '%pin%'.
        If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
            Dim sColumn As String = TableFieldName("GIS_Icons", SearchField)
            If Len(sColumn) > 0 Then
                clsFineUI.Grid.Filter = sColumn & " like '%" & Replace(SearchFor, "'", "''") & "%'"
            End If
        End If

        clsFineUI.Grid.OrderBy = "IconName"

        clsFineUI.Grid.BuildSelectCommand()

        clsFineUI.Grid.UseSQLCompact = True

        clsFineUI.Grid.Update(Nothing)
    End Sub

    ''' <summary>
    ''' Returns the column name as the table spells it, matched case-insensitively after trimming,
    ''' or "" when nothing matches. This way only a real column name, never the raw search field
    ''' text, reaches the filter.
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
