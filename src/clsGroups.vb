' Maps rows of the Groups table in a SQL Server Compact database to this class. Read loads one row
' into the properties and Save writes them back as an insert or an update. Shared helpers delete
' rows, count them, look up single columns by key, list distinct column values, import
' comma-separated text tagged with its source file, and fill a FineUI grid. All database work goes
' through the SQLCompact helper, and each command from OpenCommand is executed and then followed
' by closing SQLCompact.Connection.
Imports System.Data.SqlServerCe
Imports Kimmo
Imports FineUI
Imports System.Web.UI
Imports System
Public Class clsGroups
    Public Property ID As Long = 0
    Public Property GroupName As String = ""
    Public Property Permissions As String = ""

    ''' <summary>
    ''' The constructor sets this to True and Read clears it; Save uses it to choose between INSERT
    ''' and UPDATE.
    ''' </summary>
    Public Property IsNew As Boolean = False

    Public Sub New()
        IsNew = True
    End Sub

    ''' <summary>
    ''' Each entry goes through Val, so "12abc" deletes ID 12 and non-numeric text becomes 0. One
    ''' delete statement runs per entry, and an empty list runs none.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))

        Dim i As Integer
        Dim StrID As String

        For i = 0 To Records.Count - 1
            StrID = Records.Item(i).ToString
            SQLCompact.RunQuery("delete from Groups where ID = " & Val(StrID), True)
        Next

    End Sub

    Public Shared Sub DeleteByID(ByVal StrID As String)

        SQLCompact.RunQuery("delete from Groups where ID = " & Val(StrID), True)

    End Sub

    ''' <summary>
    ''' The argument is matched against SourceFile, not ID, and removes every row that ImportFile
    ''' tagged with that file. Single quotes are doubled so a name like O'Brien.csv matches
    ''' literally.
    ''' </summary>
    Public Shared Sub DeleteForFile(ByVal StrID As String)

        SQLCompact.RunQuery("delete from [Groups] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)

    End Sub

    ''' <summary>
    ''' count(ID) skips rows whose ID is null; the total is read from the single row of the first
    ''' table.
    ''' </summary>
    Public Shared Function Count() As Integer

        Dim ds As New DataSet
        ds = SQLCompact.OpenDataSet("select count(ID) as Records from [Groups]")
        Count = CInt(ds.Tables(0).Rows(0)("Records"))
        ds.Dispose()

    End Function

    Public Shared Function Exists(ByVal sID As String) As Boolean

        ' Any failure during the lookup is reported as False, so a database error looks the same
        ' as a missing ID.
        Try
            Exists = SQLCompact.RecordExists("Groups", "ID", sID, "Long")
        Catch ex As Exception
            Exists = False
        End Try

    End Function

    ''' <summary>
    ''' Only the first returned row is used; if the seek finds nothing, Rows(0) throws before any
    ''' property changes.
    ''' </summary>
    Public Sub Read(ByVal sID As String)
        Dim ds As New DataSet
        Dim dr As DataRow
        ds = SQLCompact.RecordSeek("Groups", "ID", sID, "*", "Long")
        dr = ds.Tables(0).Rows(0)
        ID = Val(dr("ID").ToString)
        GroupName = dr("GroupName").ToString
        Permissions = dr("Permissions").ToString
        ' Clearing IsNew makes a later Save update this row instead of inserting a copy.
        IsNew = False
        ds.Dispose()
    End Sub

    ''' <summary>
    ''' This overload formats the number as text and runs the same lookup as the String overload
    ''' below.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As Long) As String
        IDByID = SQLCompact.RecordReadToMv("Groups", "ID", ID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByGroupName(ByVal GroupName As String) As String
        IDByGroupName = SQLCompact.RecordReadToMv("Groups", "GroupName", GroupName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByPermissions(ByVal Permissions As String) As String
        IDByPermissions = SQLCompact.RecordReadToMv("Groups", "Permissions", Permissions.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByID(ByVal ID As String) As String
        IDByID = SQLCompact.RecordReadToMv("Groups", "ID", ID, "ID", ";", "Long")
    End Function

    Public Shared Function GroupNameByID(ByVal ID As String) As String
        GroupNameByID = SQLCompact.RecordReadToMv("Groups", "ID", ID, "GroupName", ";", "Long")
    End Function

    Public Shared Function PermissionsByID(ByVal ID As String) As String
        PermissionsByID = SQLCompact.RecordReadToMv("Groups", "ID", ID, "Permissions", ";", "Long")
    End Function

    Public Shared Function IDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        IDList = SQLCompact.TableDistinctList("Groups", "ID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function GroupNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        GroupNameList = SQLCompact.TableDistinctList("Groups", "GroupName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function PermissionsList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        PermissionsList = SQLCompact.TableDistinctList("Groups", "Permissions", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    ''' <summary>
    ''' The rows from an earlier import of the same SourceFile are removed first, so importing a
    ''' file again replaces its groups rather than adding duplicates.
    ''' </summary>
    Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)

        Dim cmd As New SqlCeCommand
        Dim sqlQuery As String
        Dim gid As Integer
        Dim idx As Integer
        Dim szLine As String
        Dim l, u As Integer
        Dim fields() As String
        Dim data() As String
        Dim szGroupName As String
        Dim szPermissions As String

        SQLCompact.RunQuery("delete from [Groups] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)

        ' Lines are split on CR+LF only, so text with bare LF line ends is treated as one line.
        data = Split(FileData, vbCrLf)
        l = LBound(data, 1)
        u = UBound(data, 1)

        For idx = l To u

            szLine = data(idx).Trim

            If Len(szLine) <> 0 Then
                fields = Split(szLine, ",")
                ' Resizing to indexes 0..2 makes fields(1) Nothing instead of out of range when a
                ' line has no comma. Fields past the third are discarded. "Admins, read" gives
                ' GroupName "Admins" and Permissions "read", while "Guests" gives Permissions "".
                ReDim Preserve fields(2)
                szGroupName = fields(0).Trim
                szPermissions = If(fields(1), "").Trim

                ' The ID is recomputed for every line because each insert is executed before the
                ' next line is read; with a current maximum of 7, two lines get 8 and 9.
                gid = Val(SQLCompact.TableMaxValue("Groups", "ID", "") + 1)

                sqlQuery = "INSERT INTO Groups (ID,GroupName,Permissions,SourceFile) VALUES (@ID,@GroupName,@Permissions,@SourceFile)"

                cmd = SQLCompact.OpenCommand(sqlQuery)

                With cmd

                    .Parameters.Clear()
                    .Parameters.AddWithValue("@ID", gid)
                    .Parameters.AddWithValue("@GroupName", szGroupName)
                    .Parameters.AddWithValue("@Permissions", szPermissions)
                    .Parameters.AddWithValue("@SourceFile", SourceFile)

                    .ExecuteNonQuery()

                    SQLCompact.Connection.Close()

                End With
                cmd.Dispose()
            End If

        Next

    End Sub

    ''' <summary>
    ''' An ID of -1 asks Save to take the current maximum plus one and force an insert. The default
    ''' ID is 0, so a new object whose ID is never set is inserted with ID 0.
    ''' </summary>
    Public Sub Save()
        Dim cmd As New SqlCeCommand
        Dim sqlQuery As String
        If ID = -1 Then
            ID = SQLCompact.TableMaxValue("Groups", "ID", "") + 1
            IsNew = True
        End If

        If IsNew Then
            sqlQuery = "INSERT INTO Groups (ID,GroupName,Permissions) VALUES (@ID,@GroupName,@Permissions)"
        Else
            ' @ID is used both in SET and in WHERE, so the row keeps its own ID; the key itself
            ' cannot be changed through Save.
            sqlQuery = "UPDATE Groups SET ID = @ID, GroupName = @GroupName, Permissions = @Permissions WHERE ID = @ID"
        End If

        cmd = SQLCompact.OpenCommand(sqlQuery)

        With cmd

            .Parameters.Clear()
            .Parameters.AddWithValue("@ID", Val(ID))
            .Parameters.AddWithValue("@GroupName", GroupName)
            .Parameters.AddWithValue("@Permissions", Permissions)

            .ExecuteNonQuery()
            SQLCompact.Connection.Close()

        End With
        cmd.Dispose()

    End Sub

    ''' <summary>
    ''' All settings go to the shared clsFineUI.Grid, so the order matters: Clear first, then
    ''' properties, columns, filter and sort, then BuildSelectCommand before Update. Paging is done
    ''' in memory, 21 rows per page.
    ''' </summary>
    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, Optional ByVal SearchField As String = "", Optional SearchFor As String = "")

        clsFineUI.Grid.Clear(grdViews, "", "")
        clsFineUI.Grid.TableName = "Groups"
        clsFineUI.Grid.DataKeyNames = "ID"
        clsFineUI.Grid.PageSize = 21
        clsFineUI.Grid.AllowPaging = True
        clsFineUI.Grid.AllowSorting = True
        clsFineUI.Grid.LoadMask = False
        clsFineUI.Grid.Title = "Groups"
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
        clsFineUI.Grid.ToolTipField = "GroupName"
        clsFineUI.Grid.IsDatabasePaging = False
        clsFineUI.Grid.ShowGridHeader = True
        clsFineUI.Grid.EnableHeaderMenu = True
        clsFineUI.Grid.EnableColumnHide = True

        clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "50", TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("GroupName", "Group Name", "{0}", "", "", True, "90", TextAlign.Left, False)

        ' A filter is added only when both strings are non-empty and SearchField is one of the
        ' table's four columns. The name is bracketed and quotes in the text are doubled, so
        ' GroupName with "adm" becomes [GroupName] like '%adm%'.
        If Len(SearchField) > 0 And Len(SearchFor) > 0 And IsColumnName(SearchField) Then
            clsFineUI.Grid.Filter = "[" & SearchField & "] like '%" & Replace(SearchFor, "'", "''") & "%'"
        End If
        clsFineUI.Grid.OrderBy = "GroupName"

        clsFineUI.Grid.BuildSelectCommand()
        clsFineUI.Grid.Update(Nothing)

    End Sub

    ''' <summary>
    ''' The comparison ignores case, so "groupname" is accepted; any other name is rejected, and
    ''' ShowGrid then shows the grid unfiltered.
    ''' </summary>
    Private Shared Function IsColumnName(ByVal FieldName As String) As Boolean
        Dim cols() As String = {"ID", "GroupName", "Permissions", "SourceFile"}
        Return Array.Exists(cols, Function(c) String.Equals(c, FieldName, StringComparison.OrdinalIgnoreCase))
    End Function

End Class
