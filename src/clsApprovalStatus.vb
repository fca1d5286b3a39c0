''' <summary>
''' Wraps one row of the Approval_Status table in a SQL Server Compact database: Read loads a row
''' into the ID and Description properties and Save writes them back. Shared members delete rows,
''' count them, look up values, import rows from comma-separated text and fill a FineUI grid. Save
''' picks INSERT or UPDATE from IsNew, which the constructor sets True and Read sets False. So a
''' freshly built object inserts, while one loaded with Read updates its row. ImportFile tags each
''' row it writes with a SourceFile value, and DeleteForFile removes rows by that value, so
''' importing the same source again replaces its earlier rows.
''' </summary>
Public Class clsApprovalStatus

    Private _ID As Long = 0
    Private _Description As String = ""


    Property ID As Long
        Get
            Return _ID
        End Get
        Set(value As Long)
            _ID = value
        End Set
    End Property

    Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

    ''' <summary>
    ''' Decides whether Save runs INSERT (True) or UPDATE (False).
    ''' </summary>
    Property IsNew As Boolean = False

    Sub New()
        IsNew = True
    End Sub

    Shared Sub Delete(ByRef Records As List(Of String))

        Dim i As Integer
        Dim UID As String


        ' Runs one DELETE per entry, so an empty list runs nothing.
        For i = 0 To Records.Count - 1

            UID = Records.Item(i).ToString

            ' Val keeps only the leading number and gives 0 for non-numeric text. For example,
            ' "12abc" runs "delete from Approval_Status where ID = 12".
            Kimmo.SQLCompact.RunQuery("delete from Approval_Status where ID = " & Val(UID), True)

        Next i

    End Sub

    Shared Sub DeleteByID(StrID As String)
        Kimmo.SQLCompact.RunQuery("delete from Approval_Status where ID = " & Val(StrID), True)
    End Sub

    Shared Sub DeleteForFile(StrID As String)

        ' This will delete the list of items if the SourceFile matches
        ' Saves me writing a loop into delete to delete 1 item.  I already have the delete function

        Kimmo.SQLCompact.RunQuery("delete from [Approval_Status] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)

    End Sub

    Public Shared Function Count() As Integer

        Dim ds As New DataSet
        Dim iCount As Integer

        ds = Kimmo.SQLCompact.OpenDataSet("select count(ID) as Records from [Approval_Status]")
        ' An aggregate count always returns one row, so Rows(0) exists and holds 0 for an empty
        ' table. count(ID) does not count rows whose ID is null.
        iCount = CInt(ds.Tables(0).Rows(0)("Records"))
        ds.Dispose()
        Return iCount

    End Function

    Public Shared Function Exists(ByVal sID As String) As Boolean

        Return Kimmo.SQLCompact.RecordExists("Approval_Status", "ID", sID, "Long")

    End Function


    Public Sub Read(ByVal sID As String)

        Dim ds As New DataSet
        Dim dr As DataRow

        ds = Kimmo.SQLCompact.RecordSeek("Approval_Status", "ID", sID, "*", "Long")
        ' Needs a matching row; with none, Rows(0) throws, so Exists can be called first.
        dr = ds.Tables(0).Rows(0)
        ID = Val(dr("ID").ToString)
        Description = dr("Description").ToString
        IsNew = False

        ds.Dispose()

    End Sub
    ''' <summary>
    ''' The Long overload only turns the number into text and makes the same lookup as the String
    ''' overload below.
    ''' </summary>
    Shared Function IDByID(ByVal ID As Long) As String
        Return Kimmo.SQLCompact.RecordReadToMv("Approval_Status", "ID", ID.ToString, "ID", ";", "Long")
    End Function

    Shared Function IDByDescription(ByVal Description As String) As String
        Return Kimmo.SQLCompact.RecordReadToMv("Approval_Status", "Description", Description.ToString, "ID", ";", "String")
    End Function

    Shared Function IDByID(ByVal ID As String) As String
        Return Kimmo.SQLCompact.RecordReadToMv("Approval_Status", "ID", ID, "ID", ";", "Long")
    End Function
    Shared Function DescriptionByID(ByVal ID As String) As String
        Return Kimmo.SQLCompact.RecordReadToMv("Approval_Status", "ID", ID, "Description", ";", "Long")
    End Function

    Shared Function IDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Approval_Status", "ID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Shared Function DescriptionList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Approval_Status", "Description", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)

        Dim cmd As New SqlServerCe.SqlCeCommand
        Dim i As Integer
        Dim TestLine As String
        Dim aLines() As String
        Dim aTestLine() As String
        Dim sDescription As String
        Dim sSecondField As String
        Dim sSQL As String
        Dim lID As Integer

        ' Clears rows from an earlier import of the same SourceFile, so re-importing replaces
        ' rather than duplicates.
        Kimmo.SQLCompact.RunQuery("delete from [Approval_Status] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)

        ' Read
        aLines = Split(FileData, vbCrLf)
        ' Lines are split on CR+LF only. Blank or whitespace-only lines are skipped by the Len
        ' test.
        For i = LBound(aLines) To UBound(aLines)
            TestLine = aLines(i).Trim
            If Len(TestLine) Then
                aTestLine = Split(TestLine, ",")
                ' Resizes the array to exactly two elements, so aTestLine(1) always exists. A line
                ' with no comma, such as "pending", gives ("pending", Nothing), and Trim turns
                ' Nothing into "". Fields past the second are dropped.
                ReDim Preserve aTestLine(1)
                sSecondField = Trim(aTestLine(1)).ToUpper
                ' The first field becomes the description, trimmed and upper-cased; " approved ,
                ' x" stores "APPROVED".
                sDescription = aTestLine(0).Trim.ToUpper
                ' The maximum ID is re-read for every line, so each insert sees the one before it.
                ' If the table's highest ID is 7, the next two lines get 8 and 9.
                lID = Val(Kimmo.SQLCompact.TableMaxValue("Approval_Status", "ID", "") + 1)
                sSQL = "INSERT INTO Approval_Status (ID,Description,SourceFile) VALUES (@ID,@Description,@SourceFile)"
                cmd = Kimmo.SQLCompact.OpenCommand(sSQL)
                With cmd
                    .Parameters.Clear()
                    .Parameters.AddWithValue("@ID", lID)
                    .Parameters.AddWithValue("@Description", sDescription)
                    .Parameters.AddWithValue("@SourceFile", SourceFile)
                    .ExecuteNonQuery()
                    ' Closes the shared connection after every insert.
                    Kimmo.SQLCompact.Connection.Close()
                End With
            End If
        Next i

    End Sub

    Sub Save()

        Dim sSQL As String
        Dim cmd As New SqlServerCe.SqlCeCommand

        ' An ID of -1 asks for a new record: it takes the current maximum ID plus 1 and forces an
        ' INSERT.
        If ID = -1 Then
            ID = Kimmo.SQLCompact.TableMaxValue("Approval_Status", "ID", "") + 1
            IsNew = True
        End If

        If IsNew Then
            sSQL = "INSERT INTO Approval_Status (ID,Description) VALUES (@ID,@Description)"
        Else
            ' The WHERE clause matches on the same @ID it sets, so Save cannot change a row's ID.
            ' An ID with no row updates nothing.
            sSQL = "UPDATE Approval_Status SET ID = @ID, Description = @Description WHERE ID = @ID"
        End If

        cmd = Kimmo.SQLCompact.OpenCommand(sSQL)
        With cmd
            .Parameters.Clear()
            .Parameters.AddWithValue("@ID", Val(ID))
            .Parameters.AddWithValue("@Description", Description)
            .ExecuteNonQuery()
            Kimmo.SQLCompact.Connection.Close()
        End With

        cmd.Dispose()

    End Sub

    Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, ByVal SearchField As String, ByVal SearchFor As String)

        Kimmo.clsFineUI.Grid.Clear(grdViews, "", "")

        Kimmo.clsFineUI.Grid.TableName = "Approval_Status"
        Kimmo.clsFineUI.Grid.DataKeyNames = "ID"
        Kimmo.clsFineUI.Grid.PageSize = 21
        Kimmo.clsFineUI.Grid.AllowPaging = True
        Kimmo.clsFineUI.Grid.AllowSorting = True
        Kimmo.clsFineUI.Grid.LoadMask = False
        Kimmo.clsFineUI.Grid.Title = "Approval Status"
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

        Kimmo.clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        Kimmo.clsFineUI.Grid.AddColumn("Description", "Description", "{0}", "", "", True, "90", FineUI.TextAlign.Left, False)

        Kimmo.clsFineUI.Grid.AddEditCloneDelete()
        Kimmo.clsFineUI.Grid.AddLikeComment()

        ' The filter is applied only when both the field and the search text are non-empty;
        ' otherwise all rows are listed.
        If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
            ' With SearchField "Description" and SearchFor "it's", the filter is [Description]
            ' like '%it''s%'.
            Kimmo.clsFineUI.Grid.Filter = QuoteIdentifier(SearchField) & " like '%" & Replace(SearchFor, "'", "''") & "%'"
        End If

        Kimmo.clsFineUI.Grid.OrderBy = "Description"

        Kimmo.clsFineUI.Grid.BuildSelectCommand()
        Kimmo.clsFineUI.Grid.UseSQLCompact = True
        Kimmo.clsFineUI.Grid.Update(Nothing)

    End Sub

    ''' <summary>
    ''' Brackets a column name for SQL. One enclosing pair is stripped first, and its escaped "]]"
    ''' is undone. Any "]" is then doubled and the result re-wrapped, so "Desc" and "[Desc]" both
    ''' give "[Desc]", and "a]b" gives "[a]]b]".
    ''' </summary>
    Private Shared Function QuoteIdentifier(ByVal Name As String) As String
        Dim sName As String = Name.Trim
        If sName.StartsWith("[") AndAlso sName.EndsWith("]") AndAlso sName.Length >= 2 Then
            sName = sName.Substring(1, sName.Length - 2).Replace("]]", "]")
        End If
        Return "[" & sName.Replace("]", "]]") & "]"
    End Function
End Class
