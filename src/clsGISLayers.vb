' Stores layer records in the GIS_Layers table of a SQL Server Compact database through the
' SQLCompact helper, and lists them in a FineUI grid. An instance mirrors one row. Read fills its
' properties from the row with a given ID and clears IsNew. Save then writes the columns named in
' FieldsToUpdate back as an insert or an update, depending on IsNew. Shared members work on the
' table directly: deletes by ID or source file, a row count, single-column lookups, distinct-value
' lists per column, and ImportFile, which replaces every row of one source file with rows parsed
' from comma-separated text. ShowGrid fills the shared clsFineUI.Grid settings and adds a search
' filter only when the search column is a real column of the table.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports Kimmo
Imports Kimmo.SQLCompact
Imports System.Data.SqlServerCe

''' <summary>
''' Each property matches a GIS_Layers column of the same name, except IsNew, FieldsToUpdate,
''' DateFields, IconFile and IconFileID. Save looks up column values by name through
''' clsDL.PropertyGet, so renaming a property breaks saving of that column.
''' </summary>
Public Class clsGISLayers
    ''' <summary>
    ''' ID 0 is the default. Save only allocates a fresh key when ID is -1, so a new instance needs
    ''' ID set to -1 or to a real value before saving.
    ''' </summary>
    Public Property ID As Long = 0
    Public Property Description As String = ""
    Public Property ProjectID As Long = 0
    Public Property ProjectName As String = ""
    Public Property OfTypeID As Long = 0
    Public Property OfTypeName As String = ""
    Public Property Bubble As String = ""
    Public Property zIndex As Long = 0
    Public Property SourceFile As String = ""
    Public Property SourceFileTypeID As Long = 0
    Public Property SourceFileTypeName As String = ""
    Public Property DataLatField As String = ""
    Public Property DataLngField As String = ""
    Public Property DataPushpinIDField As String = ""
    Public Property DataIconField As String = ""
    Public Property DataDescField As String = ""
    Public Property DefaultIcon As String = ""
    ''' <summary>
    ''' IsVisible, SetToBounds and TitleColour are held as text here, and ImportFile also writes
    ''' them as trimmed upper-case text.
    ''' </summary>
    Public Property IsVisible As String = ""
    Public Property SetToBounds As String = ""
    Public Property TitleColour As String = ""
    Public Property IsNew As Boolean = False
    ''' <summary>
    ''' "*" means every column of the table. Save replaces it with the table's comma-separated field
    ''' list and keeps that list, so later saves reuse it.
    ''' </summary>
    Public Property FieldsToUpdate As String = "*"
    ''' <summary>
    ''' A comma-separated list of field names. Save stores a field in this list as a date, or as
    ''' DBNull when its property value is not a date.
    ''' </summary>
    Public Property DateFields As String = ""
    Public Property IconFile As String = ""
    Public Property IconFileID As Integer = 0

    ''' <summary>
    ''' Marks the instance as new so a Save without a prior Read builds an INSERT; Read sets IsNew
    ''' back to False.
    ''' </summary>
    Sub New()
        IsNew = True
    End Sub

    ''' <summary>
    ''' Runs one DELETE per entry. An entry CInt cannot convert throws and stops the loop, but rows
    ''' deleted for earlier entries stay deleted. An empty list does nothing, and the list itself is
    ''' not changed.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))

        Dim i As Integer

        For i = 0 To Records.Count - 1
            Dim sID As String = Records(i).ToString
            ' CInt turns the text into a number before it is joined into the SQL, so only an
            ' integer value reaches the WHERE clause.
            Call SQLCompact.RunQuery("delete from GIS_Layers where ID = " & CInt(sID), True)
        Next i
    End Sub

    ''' <summary>
    ''' Same conversion as Delete; a non-numeric StrID throws before any query runs.
    ''' </summary>
    Public Shared Sub DeleteByID(ByVal StrID As String)
        Call SQLCompact.RunQuery("delete from GIS_Layers where ID = " & CInt(StrID), True)
    End Sub

    ''' <summary>
    ''' Single quotes are doubled to fit inside the SQL string literal; for example a value it's
    ''' becomes 'it''s'. ImportFile runs the same statement before reloading a file.
    ''' </summary>
    Public Shared Sub DeleteForFile(ByVal StrID As String)
        Call SQLCompact.RunQuery("delete from [GIS_Layers] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub

    ''' <summary>
    ''' Reads the one aggregate row; Val turns the text back into a number, so text Val cannot read
    ''' as a number yields 0.
    ''' </summary>
    Public Shared Function Count() As Integer
        Dim dsT As New DataSet
        dsT = SQLCompact.OpenDataSet("select count(ID) as Records from [GIS_Layers]")
        ' count(ID) counts only rows whose ID is not null.
        Count = Val(dsT.Tables(0).Rows(0)("Records").ToString)
        dsT.Dispose()
    End Function

    ''' <summary>
    ''' Any exception from the lookup, not just a missing row, is reported as False.
    ''' </summary>
    Shared Function Exists(ByVal sID As String) As Boolean
        Try
            Exists = SQLCompact.RecordExists("GIS_Layers", "ID", sID, "Long")
        Catch ex As Exception
            Exists = False
        End Try
    End Function


    ''' <summary>
    ''' Loads the first row RecordSeek returns for the ID. If there is no row, Rows(0) throws, so
    ''' check Exists first when the ID may be absent. Properties with no assignment below (IconFile,
    ''' IconFileID, DateFields, FieldsToUpdate) keep their current values.
    ''' </summary>
    Public Sub Read(ByVal sID As String)
        Dim dsT As New System.Data.DataSet
        dsT = SQLCompact.RecordSeek("GIS_Layers", "ID", sID, "*", "Long")

        With dsT.Tables(0).Rows(0)

            ' Numeric columns go through ToString and Val: a DBNull becomes an empty string and
            ' then 0, and text such as 12abc gives 12.
            Me.ID = Val(.Item("ID").ToString)
            Me.Description = .Item("Description").ToString
            Me.ProjectID = Val(.Item("ProjectID").ToString)
            Me.ProjectName = .Item("ProjectName").ToString
            Me.OfTypeID = Val(.Item("OfTypeID").ToString)
            Me.OfTypeName = .Item("OfTypeName").ToString
            Me.Bubble = .Item("Bubble").ToString
            Me.zIndex = Val(.Item("zIndex").ToString)
            Me.SourceFileTypeID = Val(.Item("SourceFileTypeID").ToString)
            Me.SourceFileTypeName = .Item("SourceFileTypeName").ToString
            Me.DataLatField = .Item("DataLatField").ToString
            Me.DataLngField = .Item("DataLngField").ToString
            Me.DataPushpinIDField = .Item("DataPushpinIDField").ToString
            Me.DataIconField = .Item("DataIconField").ToString
            Me.DataDescField = .Item("DataDescField").ToString
            Me.IsVisible = .Item("IsVisible").ToString
            Me.SetToBounds = .Item("SetToBounds").ToString
            Me.TitleColour = .Item("TitleColour").ToString
            Me.SourceFile = .Item("SourceFile").ToString
            Me.DefaultIcon = .Item("DefaultIcon").ToString


            ' Cleared so a following Save updates this ID instead of inserting it.
            IsNew = False

        End With

        ' The data set is only needed while the row is copied, so it is disposed right away.
        dsT.Dispose()
    End Sub

    ''' <summary>
    ''' Each IDBy method passes RecordReadToMv the table, the column to match, the value as text,
    ''' the column to return (ID), ";" and a type name. The type name is "Long" or "String" and
    ''' matches the parameter type.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As Long) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByDescription(ByVal Description As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "Description", Description.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByProjectID(ByVal ProjectID As Long) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ProjectID", ProjectID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByProjectName(ByVal ProjectName As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ProjectName", ProjectName.ToString, "ID", ";", "String")
    End Function

    ''' <summary>
    ''' PortfolioID and PortfolioName exist as columns, since ImportFile fills them, but have no
    ''' property on this class, so they can be reached only through these shared lookups.
    ''' </summary>
    Public Shared Function IDByPortfolioID(ByVal PortfolioID As Long) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "PortfolioID", PortfolioID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByPortfolioName(ByVal PortfolioName As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "PortfolioName", PortfolioName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByOfTypeID(ByVal OfTypeID As Long) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "OfTypeID", OfTypeID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByOfTypeName(ByVal OfTypeName As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "OfTypeName", OfTypeName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByBubble(ByVal Bubble As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "Bubble", Bubble.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByzIndex(ByVal zIndex As Long) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "zIndex", zIndex.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDBySourceFileTypeID(ByVal SourceFileTypeID As Long) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "SourceFileTypeID", SourceFileTypeID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDBySourceFileTypeName(ByVal SourceFileTypeName As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "SourceFileTypeName", SourceFileTypeName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByDataLatField(ByVal DataLatField As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "DataLatField", DataLatField.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByDataLngField(ByVal DataLngField As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "DataLngField", DataLngField.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByDataPushpinIDField(ByVal DataPushpinIDField As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "DataPushpinIDField", DataPushpinIDField.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByDataIconField(ByVal DataIconField As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "DataIconField", DataIconField.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByDataDescField(ByVal DataDescField As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "DataDescField", DataDescField.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByIsVisible(ByVal IsVisible As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "IsVisible", IsVisible.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDBySetToBounds(ByVal SetToBounds As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "SetToBounds", SetToBounds.ToString, "ID", ";", "String")
    End Function

    ''' <summary>
    ''' TitleColour is matched with the type hint "Long" here, while the property and ImportFile
    ''' treat it as text.
    ''' </summary>
    Public Shared Function IDByTitleColour(ByVal TitleColour As Long) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "TitleColour", TitleColour.ToString, "ID", ";", "Long")
    End Function

    ''' <summary>
    ''' This overload takes the ID as text and is chosen by argument type; the Long overload above
    ''' converts with ToString first.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID, "ID", ";", "Long")
    End Function

    ''' <summary>
    ''' Each ...ByID method matches the row on its ID, with type hint "Long", and returns the named
    ''' column through RecordReadToMv.
    ''' </summary>
    Public Shared Function DescriptionByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID, "Description", ";", "Long")
    End Function

    Public Shared Function ProjectIDByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID, "ProjectID", ";", "Long")
    End Function

    Public Shared Function ProjectNameByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID, "ProjectName", ";", "Long")
    End Function

    ''' <summary>
    ''' Like IDByPortfolioID, this reads a column that has no matching property on the class.
    ''' </summary>
    Public Shared Function PortfolioIDByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID, "PortfolioID", ";", "Long")
    End Function

    Public Shared Function PortfolioNameByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID, "PortfolioName", ";", "Long")
    End Function

    Public Shared Function OfTypeIDByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID, "OfTypeID", ";", "Long")
    End Function

    Public Shared Function OfTypeNameByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID, "OfTypeName", ";", "Long")
    End Function

    Public Shared Function BubbleByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID, "Bubble", ";", "Long")
    End Function

    Public Shared Function zIndexByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID, "zIndex", ";", "Long")
    End Function

    Public Shared Function SourceFileTypeIDByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID, "SourceFileTypeID", ";", "Long")
    End Function

    Public Shared Function SourceFileTypeNameByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID, "SourceFileTypeName", ";", "Long")
    End Function

    Public Shared Function DataLatFieldByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID, "DataLatField", ";", "Long")
    End Function

    Public Shared Function DataLngFieldByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID, "DataLngField", ";", "Long")
    End Function

    Public Shared Function DataPushpinIDFieldByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID, "DataPushpinIDField", ";", "Long")
    End Function

    Public Shared Function DataIconFieldByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID, "DataIconField", ";", "Long")
    End Function

    Public Shared Function DataDescFieldByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID, "DataDescField", ";", "Long")
    End Function

    Public Shared Function IsVisibleByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID, "IsVisible", ";", "Long")
    End Function

    Public Shared Function SetToBoundsByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID, "SetToBounds", ";", "Long")
    End Function

    ''' <summary>
    ''' Returns the stored TitleColour text for the given ID, with ID matched as "Long".
    ''' </summary>
    Public Shared Function TitleColourByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("GIS_Layers", "ID", ID, "TitleColour", ";", "Long")
    End Function

    ''' <summary>
    ''' Each ...List method forwards its three optional arguments unchanged to TableDistinctList,
    ''' with the column name and the format "{0}".
    ''' </summary>
    Public Shared Function IDList(Optional ByVal bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return SQLCompact.TableDistinctList("GIS_Layers", "ID", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    ''' <summary>
    ''' Same pattern as IDList, over the Description column.
    ''' </summary>
    Public Shared Function DescriptionList(Optional ByVal bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return SQLCompact.TableDistinctList("GIS_Layers", "Description", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function ProjectIDList(Optional ByVal bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return SQLCompact.TableDistinctList("GIS_Layers", "ProjectID", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function ProjectNameList(Optional ByVal bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return SQLCompact.TableDistinctList("GIS_Layers", "ProjectName", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function PortfolioIDList(Optional ByVal bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        ' Lists a column with no property on this class, as filled by ImportFile.
        Return SQLCompact.TableDistinctList("GIS_Layers", "PortfolioID", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function PortfolioNameList(Optional ByVal bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return SQLCompact.TableDistinctList("GIS_Layers", "PortfolioName", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function OfTypeIDList(Optional ByVal bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return SQLCompact.TableDistinctList("GIS_Layers", "OfTypeID", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function OfTypeNameList(Optional ByVal bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return SQLCompact.TableDistinctList("GIS_Layers", "OfTypeName", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function BubbleList(Optional ByVal bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return SQLCompact.TableDistinctList("GIS_Layers", "Bubble", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function zIndexList(Optional ByVal bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return SQLCompact.TableDistinctList("GIS_Layers", "zIndex", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function SourceFileTypeIDList(Optional ByVal bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return SQLCompact.TableDistinctList("GIS_Layers", "SourceFileTypeID", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function SourceFileTypeNameList(Optional ByVal bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return SQLCompact.TableDistinctList("GIS_Layers", "SourceFileTypeName", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function DataLatFieldList(Optional ByVal bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return SQLCompact.TableDistinctList("GIS_Layers", "DataLatField", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function DataLngFieldList(Optional ByVal bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return SQLCompact.TableDistinctList("GIS_Layers", "DataLngField", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function DataPushpinIDFieldList(Optional ByVal bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return SQLCompact.TableDistinctList("GIS_Layers", "DataPushpinIDField", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function DataIconFieldList(Optional ByVal bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return SQLCompact.TableDistinctList("GIS_Layers", "DataIconField", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function DataDescFieldList(Optional ByVal bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return SQLCompact.TableDistinctList("GIS_Layers", "DataDescField", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function IsVisibleList(Optional ByVal bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return SQLCompact.TableDistinctList("GIS_Layers", "IsVisible", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function SetToBoundsList(Optional ByVal bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return SQLCompact.TableDistinctList("GIS_Layers", "SetToBounds", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function TitleColourList(Optional ByVal bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return SQLCompact.TableDistinctList("GIS_Layers", "TitleColour", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    ''' <summary>
    ''' Replaces every row whose SourceFile equals the given name with one row per non-blank line of
    ''' FileData. Lines must hold up to 20 comma-separated values in the order listed below. Each
    ''' line gets its own INSERT, and the old rows are deleted first, so a failure part way through
    ''' leaves only the lines inserted so far.
    ''' </summary>
    Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)

        Dim f As SqlCeCommand = New SqlCeCommand()
        Dim Sql As String
        Dim i As Integer
        Dim sLine As String
        Dim LineData() As String

        'First delete all records for the specified sourcefile
        Call SQLCompact.RunQuery("delete from [GIS_Layers] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)

        ' Splits only on CR+LF; text that uses bare LF line endings stays one line and yields a
        ' single record.
        Dim DataLines() As String = Split(FileData, vbCrLf, -1, vbBinaryCompare)

        ' LBound of a Split result is 0, so every line from first to last is visited.
        For i = LBound(DataLines) To UBound(DataLines)

            ' Trim also strips a stray trailing CR or tab, so a line of whitespace counts as
            ' blank.
            sLine = DataLines(i).Trim

            ' Under Option Strict Off a non-zero length counts as True, so empty lines are
            ' skipped.
            If Len(sLine) Then

                ' A plain comma split with no quoting: a comma inside a value moves every later
                ' value one column to the right.
                LineData = Split(sLine, ",")

                'Standard for all Lat Lng inport files in order below
                'Description,ProjectID,ProjectName,PortfolioID,PortfolioName,
                'OfTypeID,OfTypeName,Bubble,zIndex,SourceFileTypeID,SourceFileTypeName,DataLatField,
                'DataLngField,DataPushpinIDField,DataIconField,DataDescField,
                'IsVisible,SetToBounds,TitleColour,SourceFile

                ReDim Preserve LineData(19)

                'Trim these fields if they exist, otherwise just fill them with empty string
                For j As Integer = 0 To 19
                    ' ReDim Preserve pads the array to 20 entries with Nothing and drops any
                    ' entries past index 19. Nothing is replaced with "" so the Trim calls below
                    ' cannot fail. For example, A,1 keeps two values, and entries 2 to 19 become
                    ' "".
                    If LineData(j) Is Nothing Then LineData(j) = ""
                Next j

                ' The row's SourceFile column is filled from the SourceFile argument at
                ' @SourceFile, not from this column, so every inserted row matches the delete at
                ' the start of the next import of that file.
                Dim SourceFile2 As String = LineData(19).Trim.ToUpper

                ' Every value is trimmed and upper-cased before storing; column 0 goes to
                ' Description.
                Dim Title As String = LineData(0).Trim.ToUpper
                Dim ProjectID As String = LineData(1).Trim.ToUpper
                Dim ProjectName As String = LineData(2).Trim.ToUpper
                Dim PortfolioID As String = LineData(3).Trim.ToUpper
                Dim PortfolioName As String = LineData(4).Trim.ToUpper
                Dim OfTypeID As String = LineData(5).Trim.ToUpper
                Dim OfTypeName As String = LineData(6).Trim.ToUpper
                Dim Bubble As String = LineData(7).Trim.ToUpper
                Dim zIndex As String = LineData(8).Trim.ToUpper
                Dim SourceFileTypeID As String = LineData(9).Trim.ToUpper
                Dim SourceFileTypeName As String = LineData(10).Trim.ToUpper
                Dim DataLatField As String = LineData(11).Trim.ToUpper
                Dim DataLngField As String = LineData(12).Trim.ToUpper
                Dim DataPushpinIDField As String = LineData(13).Trim.ToUpper
                Dim DataIconField As String = LineData(14).Trim.ToUpper
                Dim DataDescField As String = LineData(15).Trim.ToUpper
                Dim IsVisible As String = LineData(16).Trim.ToUpper
                Dim SetToBounds As String = LineData(17).Trim.ToUpper
                Dim TitleColour As String = LineData(18).Trim.ToUpper

                ' The key is re-read for every line, so consecutive lines get consecutive IDs. If
                ' the highest ID is 12, the first line gets 13 and the next gets 14.
                Dim ID As Integer = Val(SQLCompact.TableMaxValue("GIS_Layers", "ID", "") + 1)

                ' Values go in as parameters rather than being joined into the SQL text, so commas
                ' and quotes in the data need no escaping.
                Sql = "INSERT INTO GIS_Layers " &
                                    "(ID,Description,ProjectID,ProjectName,PortfolioID,PortfolioName,OfTypeID,OfTypeName,Bubble,zIndex,SourceFileTypeID,SourceFileTypeName,DataLatField,DataLngField,DataPushpinIDField,DataIconField,DataDescField,IsVisible,SetToBounds,TitleColour,SourceFile) " &
                                    "VALUES " &
                                    "(@ID,@Description,@ProjectID,@ProjectName,@PortfolioID,@PortfolioName,@OfTypeID,@OfTypeName,@Bubble,@zIndex,@SourceFileTypeID,@SourceFileTypeName,@DataLatField,@DataLngField,@DataPushpinIDField,@DataIconField,@DataDescField,@IsVisible,@SetToBounds,@TitleColour,@SourceFile)"

                ' A fresh command is taken for each line; Clear ensures only this line's
                ' parameters are bound.
                f = SQLCompact.OpenCommand(Sql)
                With f
                    .Parameters.Clear()
                    .Parameters.AddWithValue("@ID", ID)
                    .Parameters.AddWithValue("@Description", Title)
                    ' Numeric columns go through Val: empty or non-numeric text becomes 0, and 7X
                    ' becomes 7.
                    .Parameters.AddWithValue("@ProjectID", Val(ProjectID))
                    .Parameters.AddWithValue("@ProjectName", ProjectName)
                    .Parameters.AddWithValue("@PortfolioID", Val(PortfolioID))
                    .Parameters.AddWithValue("@PortfolioName", PortfolioName)
                    .Parameters.AddWithValue("@OfTypeID", Val(OfTypeID))
                    .Parameters.AddWithValue("@OfTypeName", OfTypeName)
                    .Parameters.AddWithValue("@Bubble", Bubble)
                    .Parameters.AddWithValue("@zIndex", Val(zIndex))
                    .Parameters.AddWithValue("@SourceFileTypeID", Val(SourceFileTypeID))
                    .Parameters.AddWithValue("@SourceFileTypeName", SourceFileTypeName)
                    .Parameters.AddWithValue("@DataLatField", DataLatField)
                    .Parameters.AddWithValue("@DataLngField", DataLngField)
                    .Parameters.AddWithValue("@DataPushpinIDField", DataPushpinIDField)
                    .Parameters.AddWithValue("@DataIconField", DataIconField)
                    .Parameters.AddWithValue("@DataDescField", DataDescField)
                    .Parameters.AddWithValue("@IsVisible", IsVisible)
                    .Parameters.AddWithValue("@SetToBounds", SetToBounds)
                    .Parameters.AddWithValue("@TitleColour", TitleColour)
                    ' Uses the SourceFile argument as given, not trimmed or upper-cased like the
                    ' other values.
                    .Parameters.AddWithValue("@SourceFile", SourceFile)

                    .ExecuteNonQuery()
                End With

                ' Closes the shared SQLCompact connection after each row's insert.
                SQLCompact.Connection.Close()
            End If


        Next i

    End Sub

    ''' <summary>
    ''' Writes the properties named in FieldsToUpdate to GIS_Layers. It inserts when IsNew is True
    ''' and otherwise updates the row with the current ID. Set DateFields and FieldsToUpdate before
    ''' calling.
    ''' </summary>
    Public Sub Save()

        Dim TableName As String = "GIS_Layers"
        Dim KeyField As String = "ID"

        Dim f As SqlCeCommand = New SqlCeCommand()
        Dim Sql As String
        Dim i As Integer

        Dim sField As String
        Dim DataValue As Object

        ' ID -1 asks for a new key. With a highest ID of 40, the row is saved as 41 and forced to
        ' an insert.
        If Me.ID = -1 Then
            Me.ID = SQLCompact.TableMaxValue(TableName, KeyField, "") + 1
            IsNew = True
        End If

        ' Expands "*" into the full column list and stores it back, so the parameter loop below
        ' has concrete names.
        If FieldsToUpdate = "*" Then
            FieldsToUpdate = SQLCompact.Table_FieldNames(TableName, False, ",")
        End If

        Dim FieldListPrefixed As String = clsDL.MvPrefixBy(FieldsToUpdate, "@", ",")

        ' Create the SQL Query to either Insert or Update the data

        If Me.IsNew Then
            ' Insert and update statements are built from the same field list, so the parameters
            ' added below cover either form.
            Sql = clsDL.BuildInsertCommand(TableName, FieldsToUpdate, ",")
        Else
            ' The update is keyed on ID, so ID must hold the target row's key; otherwise no row
            ' changes.
            Sql = clsDL.BuildUpdateCommand(TableName, FieldsToUpdate, "ID", ",")
        End If

        f = SQLCompact.OpenCommand(Sql)

        ' Each entry in the list becomes one parameter named "@" plus the field name, which must
        ' match both a column and a property.
        Dim fld() As String = Split(FieldsToUpdate, ",")
        Dim iDateFld As Integer
        Dim s As Integer = UBound(fld)

        With f
            .Parameters.Clear()
            For i = 0 To s

                sField = fld(i).ToString

                ' A result above zero marks the field as listed in DateFields.
                iDateFld = clsDL.MvSearch(DateFields, sField, ",")
                If iDateFld > 0 Then
                    If Len(sField) = 0 Then
                        .Parameters.AddWithValue("@" & sField, DBNull.Value)
                    Else
                        ' The property value is stored as a date when IsDate accepts it;
                        ' otherwise, for example when it is an empty string, DBNull is stored so
                        ' the column gets NULL.
                        .Parameters.AddWithValue("@" & sField, If(IsDate(clsDL.PropertyGet(Me, sField)), CObj(CDate(clsDL.PropertyGet(Me, sField))), DBNull.Value))
                    End If
                Else
                    ' Values of fields not in DateFields are passed exactly as the property holds
                    ' them.
                    .Parameters.AddWithValue("@" & sField, clsDL.PropertyGet(Me, sField))
                End If

            Next i
            .ExecuteNonQuery()
        End With

        ' The shared connection is closed after the single statement runs, as ImportFile does
        ' after each insert.
        SQLCompact.Connection.Close()


        f.Dispose()

    End Sub

    ''' <summary>
    ''' Clears and fills the shared clsFineUI.Grid settings, then builds the select and refreshes
    ''' grdViews. Filter and OrderBy are set before BuildSelectCommand, and that runs before Update,
    ''' which the code keeps in this order.
    ''' </summary>
    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, ByVal SearchField As String, ByVal SearchFor As String)

        ' Clearing first stops settings from an earlier grid on the shared object from carrying
        ' over.
        clsFineUI.Grid.Clear(grdViews, "", "")

        clsFineUI.Grid.TableName = "GIS_Layers"
        clsFineUI.Grid.DataKeyNames = "ID"

        ' Paging happens in memory, since IsDatabasePaging is False below, 21 rows per page.
        clsFineUI.Grid.PageSize = 21

        clsFineUI.Grid.AllowPaging = True
        clsFineUI.Grid.AllowSorting = True
        clsFineUI.Grid.LoadMask = False

        clsFineUI.Grid.Title = "GIS Layers"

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

        'This one enable header menu
        clsFineUI.Grid.ShowGridHeader = True
        clsFineUI.Grid.EnableHeaderMenu = True
        clsFineUI.Grid.EnableColumnHide = True
        ' Columns are ID, Project, Description, Type and an icon column; Description is the one
        ' added with True in the sixth argument.
        clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("ProjectName", "Project", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("Description", "Description", "{0}", "", "", True, "90", FineUI.TextAlign.Left, False)

        clsFineUI.Grid.AddColumn("OfTypeName", "Type", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)

        ' The icon column uses both IconFile and DefaultIcon.
        clsFineUI.Grid.AddImageText("IconFile", "DefaultIcon", "Default Icon", "{0}", "{0}", "90", FineUI.TextAlign.Left, False)

        ' Adds the grid's edit, clone and delete actions, and on the next line the like and
        ' comment actions.
        clsFineUI.Grid.AddEditCloneDelete()

        clsFineUI.Grid.AddLikeComment()

        ' IsLayerField is called only when both search strings are non-empty. SearchFor has its
        ' quotes doubled, so the search it's on Description becomes [Description] like '%it''s%'.
        If Len(SearchField) > 0 And Len(SearchFor) > 0 AndAlso IsLayerField(SearchField) Then
            clsFineUI.Grid.Filter = "[" & SearchField.Trim & "] like '%" & Replace(SearchFor, "'", "''") & "%'"
        End If
        ' Rows are always ordered by Description, whether or not a filter is set.
        clsFineUI.Grid.OrderBy = "Description"

        clsFineUI.Grid.BuildSelectCommand()
        ' UseSQLCompact is set after BuildSelectCommand and before Update.
        clsFineUI.Grid.UseSQLCompact = True
        clsFineUI.Grid.Update(Nothing)
    End Sub

    ''' <summary>
    ''' Compares the trimmed name without case against every trimmed column name of GIS_Layers, so
    ''' description matches Description. Any name not in the table returns False and never reaches
    ''' the bracketed filter.
    ''' </summary>
    Private Shared Function IsLayerField(ByVal FieldName As String) As Boolean
        For Each sName As String In Split(SQLCompact.Table_FieldNames("GIS_Layers", False, ","), ",")
            If String.Equals(sName.Trim, FieldName.Trim, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

End Class
