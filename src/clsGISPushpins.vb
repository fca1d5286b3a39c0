' Maps one row of the GIS_Pushpins table in a SQL Server Compact database to an object with one
' property per column, plus four icon and image properties that Read loads from the same result.
' Read fills an instance from the row with a given ID, and Save or SaveOriginal writes it back.
' IsNew decides between INSERT and UPDATE: the constructor sets it, Read clears it, and an ID of
' -1 makes either save take the next free ID. Shared helpers delete rows, count them, look up IDs
' by a column value, fetch one column by ID, list distinct column values, bulk-import
' comma-separated lines tagged with their source file, and set up a FineUI grid over the table.
' Every database call goes through SQLCompact, and the command methods close its connection after
' each execute.
Imports System.Data
Imports System.Data.SqlServerCe
Imports Kimmo

Public Class clsGISPushpins

    ''' <summary>
    ''' Key of the row. Both save methods treat only -1 as a request for a new key, so a fresh
    ''' object that is saved without setting ID is inserted with ID 0.
    ''' </summary>
    Public Property ID As Int64 = 0
    Public Property pText As String = ""
    Public Property LayerID As Int64 = 0
    Public Property LayerName As String = ""
    Public Property Lat As Double = 0
    Public Property Lng As Double = 0
    Public Property pWidth As Int64 = 0
    Public Property pHeight As Int64 = 0
    ''' <summary>
    ''' The flag-like columns from here on are kept as text, not Boolean: Read copies them as
    ''' stored, and ImportFile stores them trimmed and upper-cased.
    ''' </summary>
    Public Property Draggable As String = ""
    Public Property IsVisible As String = ""
    Public Property TextOffset As String = ""
    Public Property ShowToolTip As String = ""
    Public Property ShowText As String = ""
    Public Property ToolTip As String = ""
    Public Property MoveTo As String = ""
    Public Property ZoomLevel As Int64 = 0
    Public Property Anchor As String = ""
    Public Property TypeName As String = ""
    Public Property Title As String = ""
    Public Property LinkText As String = ""
    Public Property LinkURL As String = ""
    Public Property ShowInfoBoxOnCLick As String = ""
    Public Property ShowOnTree As String = ""

    ''' <summary>
    ''' Chooses INSERT (True) or UPDATE (False) in Save and SaveOriginal. The constructor sets it,
    ''' Read clears it, and an ID of -1 sets it again at save time.
    ''' </summary>
    Public Property IsNew As Boolean = False

    ''' <summary>
    ''' Comma list of column names that Save writes. "*" stands for every column of the table, and
    ''' Save replaces it with the expanded list the first time it runs. Each name is also used to
    ''' read the property of the same name from this object.
    ''' </summary>
    Public Property FieldsToUpdate As String = "*"
    ''' <summary>
    ''' Comma list of names from FieldsToUpdate that Save binds as dates. A listed value that does
    ''' not parse as a date is written as NULL.
    ''' </summary>
    Public Property DateFields As String = ""

    ' not part of the table 
    Public Property IconURL As String = ""
    ''' <summary>
    ''' IconURL above and the three properties here are never written by ImportFile or SaveOriginal,
    ''' but Read takes all four from the row that RecordSeek returns, so that result must carry
    ''' these columns.
    ''' </summary>
    Public Property IconName As String = ""
    Public Property IconID As Int64 = 0
    Public Property ImageURL As String = ""

    ' ----------------------------------------------------------------------
    Public Sub New()
        ' A new object starts as an insert, so its first Save adds a row instead of updating one.
        IsNew = True
    End Sub
    ' ----------------------------------------------------------------------
    Shared Sub Delete(ByRef Records As List(Of String))
        Dim i As Integer
        Dim StrID As String
        ' Deletes one row per list entry, each in its own statement. CInt turns the entry into a
        ' whole number before it is joined into the SQL, so "7" gives "where ID = 7". A
        ' non-numeric entry throws there and ends the loop, and rows deleted by earlier entries
        ' stay deleted.
        For i = 0 To Records.Count - 1
            StrID = Records.Item(i).ToString
            SQLCompact.RunQuery("delete from GIS_Pushpins where ID = " & CInt(StrID), True)
        Next
    End Sub
    ' ----------------------------------------------------------------------
    Shared Sub DeleteByID(ByVal StrID As String)
        ' Same single-row delete as one pass of Delete's loop. CInt throws on text that is not a
        ' number.
        SQLCompact.RunQuery("delete from GIS_Pushpins where ID = " & CInt(StrID), True)
    End Sub
    ' ----------------------------------------------------------------------
    Shared Sub DeleteForFile(ByVal StrID As String)
        ' Despite the parameter name, this takes a source file name and removes every row that
        ' ImportFile tagged with it. Single quotes are doubled so that the name stays inside the
        ' literal: O'Neil.csv becomes 'O''Neil.csv'.
        SQLCompact.RunQuery("delete from [GIS_Pushpins] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub
    ' ----------------------------------------------------------------------
    Shared Function Count() As Integer
        ' count(ID) returns exactly one row even when the table is empty, so Rows(0) always exists
        ' and an empty table gives 0.
        Dim DS As New DataSet
        DS = SQLCompact.OpenDataSet("select count(ID) as Records from [GIS_Pushpins]")
        Count = CInt(DS.Tables(0).Rows(0).Item("Records"))
        DS.Dispose()
    End Function
    ' ----------------------------------------------------------------------
    Shared Function Exists(sID As String) As Boolean
        ' Any exception raised by the lookup is turned into False, so a caller cannot tell a
        ' failed lookup from a missing row.
        Try
            Exists = SQLCompact.RecordExists("GIS_Pushpins", "ID", sID, "Long")
        Catch ex As Exception
            Return False
        End Try
    End Function
    ' ----------------------------------------------------------------------
    Sub Read(sID As String)
        Dim DS As New DataSet
        Dim DR As DataRow
        ' The key is looked up as a Long and all columns are fetched. If no row matches,
        ' Rows.Item(0) below throws before any property is assigned, so the object keeps its old
        ' values and its old IsNew.
        DS = SQLCompact.RecordSeek("GIS_Pushpins", "ID", sID, "*", "Long")
        ' only fetching one record; therefore just get the zero record in the table
        DR = DS.Tables(0).Rows.Item(0)

        ' Val reads the leading number of the text, and ToString turns a NULL column into "", so
        ' NULL numeric columns load as 0 and NULL text columns load as "". For example,
        ' Val("-33.87") gives -33.87 for Lat.
        ID = Val(DR.Item("ID").ToString)
        pText = DR.Item("pText").ToString
        LayerID = Val(DR.Item("LayerID").ToString)
        LayerName = DR.Item("LayerName").ToString
        Lat = Val(DR.Item("Lat").ToString)
        Lng = Val(DR.Item("Lng").ToString)
        pWidth = Val(DR.Item("pWidth").ToString)
        pHeight = Val(DR.Item("pHeight").ToString)
        Draggable = DR.Item("Draggable").ToString
        IsVisible = DR.Item("IsVisible").ToString
        TextOffset = DR.Item("TextOffset").ToString
        ShowToolTip = DR.Item("ShowToolTip").ToString
        ShowText = DR.Item("ShowText").ToString
        ToolTip = DR.Item("ToolTip").ToString
        MoveTo = DR.Item("MoveTo").ToString
        ZoomLevel = Val(DR.Item("ZoomLevel").ToString)
        Anchor = DR.Item("Anchor").ToString
        TypeName = DR.Item("TypeName").ToString
        Title = DR.Item("Title").ToString
        LinkText = DR.Item("LinkText").ToString
        LinkURL = DR.Item("LinkURL").ToString
        ShowInfoBoxOnCLick = DR.Item("ShowInfoBoxOnCLick").ToString
        ShowOnTree = DR.Item("ShowOnTree").ToString

        ' These columns are read from the same row as the table columns. See the note on the icon
        ' properties above.
        IconURL = DR.Item("IconURL").ToString
        IconName = DR.Item("IconName").ToString
        IconID = Val(DR.Item("IconID").ToString)
        ImageURL = DR.Item("ImageURL").ToString

        ' Clearing IsNew makes the next Save an UPDATE keyed on the ID just loaded.
        IsNew = False
        ' The values have already been copied into properties, so the DataSet is no longer needed.
        DS.Dispose()
    End Sub
    ' ----------------------------------------------------------------------
    Shared Function IDByID(ID As Int64) As String
        ' Each IDBy function passes the table, the column to match, the value as text, the column
        ' to return (ID), ";" as the separator for several matches, and the type of the matched
        ' column. This overload takes an Int64. Passing a String selects the second IDByID further
        ' down.
        IDByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID.ToString, "ID", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDBypText(pText As String) As String
        ' Text columns are matched with type "String". A Nothing argument throws at .ToString
        ' before any query runs.
        IDBypText = SQLCompact.RecordReadToMv("GIS_Pushpins", "pText", pText.ToString, "ID", ";", "String")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDByLayerID(LayerID As Int64) As String
        IDByLayerID = SQLCompact.RecordReadToMv("GIS_Pushpins", "LayerID", LayerID.ToString, "ID", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDByLayerName(LayerName As String) As String
        IDByLayerName = SQLCompact.RecordReadToMv("GIS_Pushpins", "LayerName", LayerName.ToString, "ID", ";", "String")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDByLat(Lat As Double) As String
        ' The Double is handed over as its ToString text and matched as a Double, so only a stored
        ' value equal to that number matches. A latitude that differs in the last digits finds
        ' nothing.
        IDByLat = SQLCompact.RecordReadToMv("GIS_Pushpins", "Lat", Lat.ToString, "ID", ";", "Double")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDByLng(Lng As Double) As String
        IDByLng = SQLCompact.RecordReadToMv("GIS_Pushpins", "Lng", Lng.ToString, "ID", ";", "Double")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDBypWidth(pWidth As Int64) As String
        ' Width, height, zoom level and layer ID are matched as "Long", like ID.
        IDBypWidth = SQLCompact.RecordReadToMv("GIS_Pushpins", "pWidth", pWidth.ToString, "ID", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDBypHeight(pHeight As Int64) As String
        IDBypHeight = SQLCompact.RecordReadToMv("GIS_Pushpins", "pHeight", pHeight.ToString, "ID", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDByDraggable(Draggable As String) As String
        ' The flag-like columns are matched as text, so the value must be written the way it was
        ' stored, for example upper-cased if the row came from ImportFile.
        IDByDraggable = SQLCompact.RecordReadToMv("GIS_Pushpins", "Draggable", Draggable.ToString, "ID", ";", "String")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDByIsVisible(IsVisible As String) As String
        IDByIsVisible = SQLCompact.RecordReadToMv("GIS_Pushpins", "IsVisible", IsVisible.ToString, "ID", ";", "String")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDByTextOffset(TextOffset As String) As String
        IDByTextOffset = SQLCompact.RecordReadToMv("GIS_Pushpins", "TextOffset", TextOffset.ToString, "ID", ";", "String")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDByShowToolTip(ShowToolTip As String) As String
        IDByShowToolTip = SQLCompact.RecordReadToMv("GIS_Pushpins", "ShowToolTip", ShowToolTip.ToString, "ID", ";", "String")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDByShowText(ShowText As String) As String
        IDByShowText = SQLCompact.RecordReadToMv("GIS_Pushpins", "ShowText", ShowText.ToString, "ID", ";", "String")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDByToolTip(ToolTip As String) As String
        IDByToolTip = SQLCompact.RecordReadToMv("GIS_Pushpins", "ToolTip", ToolTip.ToString, "ID", ";", "String")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDByMoveTo(MoveTo As String) As String
        IDByMoveTo = SQLCompact.RecordReadToMv("GIS_Pushpins", "MoveTo", MoveTo.ToString, "ID", ";", "String")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDByZoomLevel(ZoomLevel As Int64) As String
        IDByZoomLevel = SQLCompact.RecordReadToMv("GIS_Pushpins", "ZoomLevel", ZoomLevel.ToString, "ID", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDByAnchor(Anchor As String) As String
        IDByAnchor = SQLCompact.RecordReadToMv("GIS_Pushpins", "Anchor", Anchor.ToString, "ID", ";", "String")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDByTypeName(TypeName As String) As String
        IDByTypeName = SQLCompact.RecordReadToMv("GIS_Pushpins", "TypeName", TypeName.ToString, "ID", ";", "String")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDByTitle(Title As String) As String
        IDByTitle = SQLCompact.RecordReadToMv("GIS_Pushpins", "Title", Title.ToString, "ID", ";", "String")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDByLinkText(LinkText As String) As String
        IDByLinkText = SQLCompact.RecordReadToMv("GIS_Pushpins", "LinkText", LinkText.ToString, "ID", ";", "String")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDByLinkURL(LinkURL As String) As String
        IDByLinkURL = SQLCompact.RecordReadToMv("GIS_Pushpins", "LinkURL", LinkURL.ToString, "ID", ";", "String")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDByShowInfoBoxOnCLick(ShowInfoBoxOnCLick As String) As String
        IDByShowInfoBoxOnCLick = SQLCompact.RecordReadToMv("GIS_Pushpins", "ShowInfoBoxOnCLick", ShowInfoBoxOnCLick.ToString, "ID", ";", "String")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDByShowOnTree(ShowOnTree As String) As String
        IDByShowOnTree = SQLCompact.RecordReadToMv("GIS_Pushpins", "ShowOnTree", ShowOnTree.ToString, "ID", ";", "String")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDByID(ID As String) As String
        ' String overload of IDByID. The text goes to the lookup unchanged, where the Int64
        ' overload converts its number with ToString first.
        IDByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "ID", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function pTextByID(ID As String) As String
        ' Each ByID function reads a single named column from the row or rows whose ID matches.
        ' The "Long" argument describes the ID key in every one of them, not the returned column,
        ' which is why text columns such as pText also pass "Long". The result is always a string,
        ' so callers convert numbers themselves.
        pTextByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "pText", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function LayerIDByID(ID As String) As String
        LayerIDByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "LayerID", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function LayerNameByID(ID As String) As String
        LayerNameByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "LayerName", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function LatByID(ID As String) As String
        ' Lat and Lng come back as text, not Double. Convert them before doing arithmetic.
        LatByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "Lat", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function LngByID(ID As String) As String
        LngByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "Lng", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function pWidthByID(ID As String) As String
        pWidthByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "pWidth", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function pHeightByID(ID As String) As String
        pHeightByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "pHeight", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function DraggableByID(ID As String) As String
        DraggableByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "Draggable", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IsVisibleByID(ID As String) As String
        IsVisibleByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "IsVisible", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function TextOffsetByID(ID As String) As String
        TextOffsetByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "TextOffset", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function ShowToolTipByID(ID As String) As String
        ShowToolTipByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "ShowToolTip", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function ShowTextByID(ID As String) As String
        ShowTextByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "ShowText", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function ToolTipByID(ID As String) As String
        ToolTipByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "ToolTip", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function MoveToByID(ID As String) As String
        MoveToByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "MoveTo", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function ZoomLevelByID(ID As String) As String
        ' ZoomLevel also comes back as text.
        ZoomLevelByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "ZoomLevel", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function AnchorByID(ID As String) As String
        AnchorByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "Anchor", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function TypeNameByID(ID As String) As String
        TypeNameByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "TypeName", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function TitleByID(ID As String) As String
        TitleByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "Title", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function LinkTextByID(ID As String) As String
        LinkTextByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "LinkText", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function LinkURLByID(ID As String) As String
        LinkURLByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "LinkURL", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function ShowInfoBoxOnCLickByID(ID As String) As String
        ShowInfoBoxOnCLickByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "ShowInfoBoxOnCLick", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function ShowOnTreeByID(ID As String) As String
        ShowOnTreeByID = SQLCompact.RecordReadToMv("GIS_Pushpins", "ID", ID, "ShowOnTree", ";", "Long")
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IDList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        ' Each List function asks for the distinct values of one column, formatted with "{0}". The
        ' three optional arguments are passed on unchanged. The defaults are: no extra "none"
        ' entry, not a date column, and ";" as the separator.
        IDList = SQLCompact.TableDistinctList("GIS_Pushpins", "ID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function pTextList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        pTextList = SQLCompact.TableDistinctList("GIS_Pushpins", "pText", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function LayerIDList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        LayerIDList = SQLCompact.TableDistinctList("GIS_Pushpins", "LayerID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function LayerNameList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        LayerNameList = SQLCompact.TableDistinctList("GIS_Pushpins", "LayerName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function LatList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        ' Lat and Lng values are listed through the same "{0}" format as text columns. No rounding
        ' is applied here.
        LatList = SQLCompact.TableDistinctList("GIS_Pushpins", "Lat", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function LngList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        LngList = SQLCompact.TableDistinctList("GIS_Pushpins", "Lng", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function pWidthList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        pWidthList = SQLCompact.TableDistinctList("GIS_Pushpins", "pWidth", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function pHeightList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        pHeightList = SQLCompact.TableDistinctList("GIS_Pushpins", "pHeight", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function DraggableList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        ' The flag columns list whatever distinct text is stored, so upper- and lower-case
        ' spellings written by different paths can appear as separate entries.
        DraggableList = SQLCompact.TableDistinctList("GIS_Pushpins", "Draggable", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function IsVisibleList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        IsVisibleList = SQLCompact.TableDistinctList("GIS_Pushpins", "IsVisible", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function TextOffsetList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        TextOffsetList = SQLCompact.TableDistinctList("GIS_Pushpins", "TextOffset", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function ShowToolTipList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        ShowToolTipList = SQLCompact.TableDistinctList("GIS_Pushpins", "ShowToolTip", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function ShowTextList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        ShowTextList = SQLCompact.TableDistinctList("GIS_Pushpins", "ShowText", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function ToolTipList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        ToolTipList = SQLCompact.TableDistinctList("GIS_Pushpins", "ToolTip", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function MoveToList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        MoveToList = SQLCompact.TableDistinctList("GIS_Pushpins", "MoveTo", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function ZoomLevelList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        ' ZoomLevel values are listed through the same formatting as the others.
        ZoomLevelList = SQLCompact.TableDistinctList("GIS_Pushpins", "ZoomLevel", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function AnchorList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        AnchorList = SQLCompact.TableDistinctList("GIS_Pushpins", "Anchor", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function TypeNameList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        TypeNameList = SQLCompact.TableDistinctList("GIS_Pushpins", "TypeName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function TitleList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        TitleList = SQLCompact.TableDistinctList("GIS_Pushpins", "Title", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function LinkTextList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        LinkTextList = SQLCompact.TableDistinctList("GIS_Pushpins", "LinkText", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function LinkURLList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        LinkURLList = SQLCompact.TableDistinctList("GIS_Pushpins", "LinkURL", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function ShowInfoBoxOnCLickList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        ShowInfoBoxOnCLickList = SQLCompact.TableDistinctList("GIS_Pushpins", "ShowInfoBoxOnCLick", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Function ShowOnTreeList(Optional ByVal bAddNone As Boolean = False _
                           , Optional bIsDate As Boolean = False _
                           , Optional FldDelim As String = ";" _
                           ) As List(Of String)
        ' Last of the distinct-value helpers. Each follows the same pattern with only the column
        ' name changed.
        ShowOnTreeList = SQLCompact.TableDistinctList("GIS_Pushpins", "ShowOnTree", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ' ----------------------------------------------------------------------
    Shared Sub ImportFile(SourceFile As String, FileData As String)
        ' Replaces every row imported earlier from SourceFile with one row per non-blank CR+LF
        ' line of FileData. Each line holds comma-separated fields in column order, from pText up
        ' to ShowOnTree.
        Dim InsCmd As String
        Dim I As Integer
        Dim sData As String
        Dim StartLine As Integer
        Dim EndLine As Integer
        Dim Values() As String
        Dim strID As Integer

        Dim cmd As New SqlCeCommand
        ' The old rows for this file are deleted before any line is parsed. Importing the same
        ' file again therefore replaces its rows rather than duplicating them. If a line fails
        ' later, the old rows are already gone and only the lines before the failure have been
        ' inserted.
        SQLCompact.RunQuery("delete from [GIS_Pushpins] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)

        Dim Results() As String

        Dim pText As String
        Dim LayerID As String
        Dim LayerName As String
        Dim Lat As String
        Dim Lng As String
        Dim pWidth As String
        Dim pHeight As String
        Dim Draggable As String
        Dim IsVisible As String
        Dim TextOffset As String
        Dim ShowToolTip As String
        Dim ShowText As String
        Dim ToolTip As String
        Dim MoveTo As String
        Dim ZoomLevel As String
        Dim Anchor As String
        Dim TypeName As String
        Dim Title As String
        Dim LinkText As String
        Dim LinkURL As String
        Dim ShowInfoBoxOnCLick As String
        Dim ShowOnTree As String

        ' Lines are split on CR+LF only. A file with bare LF line endings arrives as a single
        ' line, and its LF characters stay inside the fields.
        Results = Split(FileData, vbCrLf)
        StartLine = LBound(Results)
        EndLine = UBound(Results)
        For I = StartLine To EndLine
            sData = Results(I).Trim
            ' Blank or whitespace-only lines fall into the empty branch and are skipped.
            If Len(sData) = 0 Then
            Else
                ' This is a plain comma split with no quoting, so a comma inside a title or URL
                ' moves every later field one slot to the right.
                Values = Split(sData, ",")
                ' ReDim Preserve fixes the array at 23 slots, so any fields after the 23rd are
                ' dropped. The slots it adds hold Nothing, which is read as an empty field.
                ReDim Preserve Values(22)
                ' Split always yields at least one element, so Values(0) is never Nothing. Later
                ' slots can be Nothing after the ReDim, which is why they are joined with ""
                ' first. Every field is trimmed and upper-cased, so " Sydney " is stored as
                ' "SYDNEY", link URLs included.
                pText = Values(0).Trim.ToUpper
                ' Slots 1 to 21 are read in table-column order. Slot 22 exists after the ReDim but
                ' is never read.
                LayerID = (Values(1) & "").Trim.ToUpper
                LayerName = (Values(2) & "").Trim.ToUpper
                Lat = (Values(3) & "").Trim.ToUpper
                Lng = (Values(4) & "").Trim.ToUpper
                pWidth = (Values(5) & "").Trim.ToUpper
                pHeight = (Values(6) & "").Trim.ToUpper
                Draggable = (Values(7) & "").Trim.ToUpper
                IsVisible = (Values(8) & "").Trim.ToUpper
                TextOffset = (Values(9) & "").Trim.ToUpper
                ShowToolTip = (Values(10) & "").Trim.ToUpper
                ShowText = (Values(11) & "").Trim.ToUpper
                ToolTip = (Values(12) & "").Trim.ToUpper
                MoveTo = (Values(13) & "").Trim.ToUpper
                ZoomLevel = (Values(14) & "").Trim.ToUpper
                Anchor = (Values(15) & "").Trim.ToUpper
                TypeName = (Values(16) & "").Trim.ToUpper
                Title = (Values(17) & "").Trim.ToUpper
                LinkText = (Values(18) & "").Trim.ToUpper
                LinkURL = (Values(19) & "").Trim.ToUpper
                ShowInfoBoxOnCLick = (Values(20) & "").Trim.ToUpper
                ShowOnTree = (Values(21) & "").Trim.ToUpper
                ' The next ID is one above the table's current maximum, read again for every line.
                ' With a maximum of 41, the first line gets 42 and the next line gets 43, because
                ' each insert runs before the next maximum is read. strID is an Integer, so the
                ' value must fit in 32 bits.
                strID = Val(SQLCompact.TableMaxValue("GIS_Pushpins", "ID", "") + 1)
                InsCmd = _
                    "INSERT INTO GIS_Pushpins " _
                    & "(ID,pText,LayerID,LayerName,Lat,Lng,pWidth,pHeight,Draggable" _
                            & ",IsVisible,TextOffset,ShowToolTip,ShowText,ToolTip,MoveTo,ZoomLevel" _
                            & ",Anchor,TypeName,Title,LinkText,LinkURL,ShowInfoBoxOnCLick,ShowOnTree,SourceFile) " _
                & "VALUES " _
                    & "(@ID,@pText,@LayerID,@LayerName,@Lat,@Lng,@pWidth,@pHeight,@Draggable" _
                            & ",@IsVisible,@TextOffset,@ShowToolTip,@ShowText,@ToolTip,@MoveTo,@ZoomLevel" _
                            & ",@Anchor,@TypeName,@Title,@LinkText,@LinkURL,@ShowInfoBoxOnCLick,@ShowOnTree,@SourceFile)"
                ' A new command is opened for each line. It reuses the INSERT text and binds
                ' SourceFile as well, so later deletes can find these rows.
                cmd = SQLCompact.OpenCommand(InsCmd)
                With cmd
                    .Parameters.Clear()
                    .Parameters.AddWithValue("@ID", strID)
                    .Parameters.AddWithValue("@pText", pText)
                    ' Numeric columns go through Val, so an empty field is stored as 0, not NULL.
                    ' "12abc" is stored as 12, and text that is not a number is stored as 0.
                    .Parameters.AddWithValue("@LayerID", Val(LayerID))
                    .Parameters.AddWithValue("@LayerName", LayerName)
                    .Parameters.AddWithValue("@Lat", Val(Lat))
                    .Parameters.AddWithValue("@Lng", Val(Lng))
                    .Parameters.AddWithValue("@pWidth", Val(pWidth))
                    .Parameters.AddWithValue("@pHeight", Val(pHeight))
                    .Parameters.AddWithValue("@Draggable", Draggable)
                    .Parameters.AddWithValue("@IsVisible", IsVisible)
                    .Parameters.AddWithValue("@TextOffset", TextOffset)
                    .Parameters.AddWithValue("@ShowToolTip", ShowToolTip)
                    .Parameters.AddWithValue("@ShowText", ShowText)
                    .Parameters.AddWithValue("@ToolTip", ToolTip)
                    .Parameters.AddWithValue("@MoveTo", MoveTo)
                    .Parameters.AddWithValue("@ZoomLevel", Val(ZoomLevel))
                    .Parameters.AddWithValue("@Anchor", Anchor)
                    .Parameters.AddWithValue("@TypeName", TypeName)
                    .Parameters.AddWithValue("@Title", Title)
                    .Parameters.AddWithValue("@LinkText", LinkText)
                    .Parameters.AddWithValue("@LinkURL", LinkURL)
                    .Parameters.AddWithValue("@ShowInfoBoxOnCLick", ShowInfoBoxOnCLick)
                    .Parameters.AddWithValue("@ShowOnTree", ShowOnTree)
                    ' SourceFile is stored exactly as passed, without upper-casing, so
                    ' DeleteForFile must later be given the same string.
                    .Parameters.AddWithValue("@SourceFile", SourceFile)
                    .ExecuteNonQuery()
                    ' The connection is closed after every row, and no transaction wraps the loop,
                    ' so each inserted row stays even if a later line throws.
                    SQLCompact.Connection.Close()
                End With
            End If
        Next
    End Sub
    ' ----------------------------------------------------------------------
    Sub Save()
        Dim strTable As String
        Dim strKey As String
        Dim updCmd As String
        Dim cmd As New SqlCeCommand
        Dim iDate As Integer
        Dim FldName As String
        Dim I As Integer
        Dim FldParam As String
        Dim Fields() As String

        ' Table and key names are fixed here and passed to the generic builders below.
        strTable = "GIS_Pushpins" : strKey = "ID"

        ' -1 asks for a new key: with a maximum ID of 41 the row is inserted as 42, whatever IsNew
        ' was before.
        If ID = -1 Then
            ID = SQLCompact.TableMaxValue(strTable, strKey, "") + 1
            IsNew = True
        End If
        ' The expansion overwrites FieldsToUpdate, so later calls on the same object reuse the
        ' expanded list rather than asking the table again.
        If FieldsToUpdate = "*" Then
            FieldsToUpdate = SQLCompact.Table_FieldNames(strTable, False, ",")
        End If
        FldParam = clsDL.MvPrefixBy(FieldsToUpdate, "@", ",")
        ' INSERT and UPDATE are both built from the same field list. The update also receives "ID"
        ' as its key column.
        If IsNew Then
            updCmd = clsDL.BuildInsertCommand(strTable, FieldsToUpdate, ",")
        Else
            updCmd = clsDL.BuildUpdateCommand(strTable, FieldsToUpdate, "ID", ",")
        End If
        cmd = SQLCompact.OpenCommand(updCmd)
        ' Names are used exactly as written and are not trimmed, so "pText, Title" would produce a
        ' field named " Title". The list should have no spaces after its commas.
        Fields = Split(FieldsToUpdate, ",")
        With cmd
            .Parameters.Clear()
            For I = 0 To UBound(Fields)
                FldName = Fields(I).ToString
                ' A positive result means the field name appears in DateFields, and that field is
                ' then bound as a date or as NULL.
                iDate = clsDL.MvSearch(DateFields, FldName, ",")
                If iDate > 0 Then
                    ' Date
                    If Len(FldName) = 0 Then
                        .Parameters.AddWithValue("@" & FldName, DBNull.Value)
                    Else
                        ' CObj is needed because If() must give both branches one type, and Date
                        ' and DBNull share only Object. A value that IsDate rejects, such as
                        ' "soon", is written as NULL.
                        .Parameters.AddWithValue("@" & FldName, If(IsDate(clsDL.PropertyGet(Me, FldName)), CObj(CDate(clsDL.PropertyGet(Me, FldName))), DBNull.Value))
                    End If
                Else
                    ' Every other field is bound with the value and type of the property that has
                    ' the same name.
                    .Parameters.AddWithValue("@" & FldName, clsDL.PropertyGet(Me, FldName))
                End If
            Next
            .ExecuteNonQuery()
            ' The connection is closed after the single execute, and the command is disposed right
            ' after.
            SQLCompact.Connection.Close()
        End With
        cmd.Dispose()
    End Sub
    ' ----------------------------------------------------------------------
    Sub SaveOriginal()
        Dim updCmd As String
        Dim cmd As New SqlCeCommand
        ' Same rule as in Save: -1 allocates max(ID)+1 and forces an insert.
        If ID = -1 Then
            ID = SQLCompact.TableMaxValue("GIS_Pushpins", "ID", "") + 1
            IsNew = True
        End If
        ' Writes the fixed set of table columns in one statement. SourceFile and the icon columns
        ' are left out, so they keep their old values on update and are not set on insert.
        If IsNew Then
            updCmd = "INSERT INTO GIS_Pushpins " _
                & "(ID,pText,LayerID,LayerName,Lat,Lng,pWidth,pHeight,Draggable" _
                        & ",IsVisible,TextOffset,ShowToolTip,ShowText,ToolTip,MoveTo,ZoomLevel" _
                        & ",Anchor,TypeName,Title,LinkText,LinkURL,ShowInfoBoxOnCLick,ShowOnTree) " _
            & "VALUES " _
                & "(@ID,@pText,@LayerID,@LayerName,@Lat,@Lng,@pWidth,@pHeight,@Draggable" _
                & ",@IsVisible,@TextOffset,@ShowToolTip,@ShowText,@ToolTip,@MoveTo,@ZoomLevel" _
                & ",@Anchor,@TypeName,@Title,@LinkText,@LinkURL,@ShowInfoBoxOnCLick,@ShowOnTree)"
        Else
            ' The UPDATE sets ID from @ID and also matches on @ID, so it rewrites every listed
            ' column of that row but can never change the key itself.
            updCmd = "UPDATE GIS_Pushpins SET " _
                & "ID = @ID, pText = @pText, LayerID = @LayerID, LayerName = @LayerName, Lat = @Lat, Lng = @Lng" _
                        & ", pWidth = @pWidth, pHeight = @pHeight, Draggable = @Draggable, IsVisible = @IsVisible" _
                        & ", TextOffset = @TextOffset, ShowToolTip = @ShowToolTip, ShowText = @ShowText" _
                        & ", ToolTip = @ToolTip, MoveTo = @MoveTo, ZoomLevel = @ZoomLevel, Anchor = @Anchor" _
                        & ", TypeName = @TypeName, Title = @Title, LinkText = @LinkText, LinkURL = @LinkURL" _
                        & ", ShowInfoBoxOnCLick = @ShowInfoBoxOnCLick, ShowOnTree = @ShowOnTree" _
                & " WHERE ID = @ID"
        End If
        cmd = SQLCompact.OpenCommand(updCmd)
        With cmd
            .Parameters.Clear()
            ' The numeric properties go through Val, which hands the parameter a Double. The text
            ' properties are bound as they are.
            .Parameters.AddWithValue("@ID", Val(ID))
            .Parameters.AddWithValue("@pText", pText)
            .Parameters.AddWithValue("@LayerID", Val(LayerID))
            .Parameters.AddWithValue("@LayerName", LayerName)
            .Parameters.AddWithValue("@Lat", Val(Lat))
            .Parameters.AddWithValue("@Lng", Val(Lng))
            .Parameters.AddWithValue("@pWidth", Val(pWidth))
            .Parameters.AddWithValue("@pHeight", Val(pHeight))
            .Parameters.AddWithValue("@Draggable", Draggable)
            .Parameters.AddWithValue("@IsVisible", IsVisible)
            .Parameters.AddWithValue("@TextOffset", TextOffset)
            .Parameters.AddWithValue("@ShowToolTip", ShowToolTip)
            .Parameters.AddWithValue("@ShowText", ShowText)
            .Parameters.AddWithValue("@ToolTip", ToolTip)
            .Parameters.AddWithValue("@MoveTo", MoveTo)
            .Parameters.AddWithValue("@ZoomLevel", Val(ZoomLevel))
            .Parameters.AddWithValue("@Anchor", Anchor)
            .Parameters.AddWithValue("@TypeName", TypeName)
            .Parameters.AddWithValue("@Title", Title)
            .Parameters.AddWithValue("@LinkText", LinkText)
            .Parameters.AddWithValue("@LinkURL", LinkURL)
            .Parameters.AddWithValue("@ShowInfoBoxOnCLick", ShowInfoBoxOnCLick)
            .Parameters.AddWithValue("@ShowOnTree", ShowOnTree)
            .ExecuteNonQuery()
            ' The connection is closed after each save, as in Save.
            SQLCompact.Connection.Close()
        End With
        cmd.Dispose()
    End Sub
    ' ----------------------------------------------------------------------
    Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, Optional SearchField As String = "", Optional SearchFor As String = "")
        ' The shared grid settings are cleared first, so nothing left over from a grid built for
        ' another table carries into this one.
        clsFineUI.Grid.Clear(grdViews, "", "")
        clsFineUI.Grid.TableName = "GIS_Pushpins"
        clsFineUI.Grid.DataKeyNames = "ID"
        ' Pages hold 21 rows. IsDatabasePaging is False below, so paging is not pushed into the
        ' database query.
        clsFineUI.Grid.PageSize = 21
        clsFineUI.Grid.AllowPaging = True
        clsFineUI.Grid.AllowSorting = True
        clsFineUI.Grid.LoadMask = False
        clsFineUI.Grid.Title = "GIS Pushpins"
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
        ' Hovering a row shows its pText as a tooltip.
        clsFineUI.Grid.ToolTipField = "pText"
        clsFineUI.Grid.IsDatabasePaging = False
        clsFineUI.Grid.ShowGridHeader = True
        clsFineUI.Grid.EnableHeaderMenu = True
        clsFineUI.Grid.EnableColumnHide = True
        ' ADD FIELDS
        clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("LayerName", "Layer", "{0}", "", "", False, "150", FineUI.TextAlign.Left, False)
        ' Combines IconURL and pText into a single column titled "Text". This is why Read also
        ' loads IconURL.
        clsFineUI.Grid.AddImageText("IconURL", "pText", "Text", "{0}", "{0}", "90", FineUI.TextAlign.Left, True)


        clsFineUI.Grid.AddColumn("Lat", "Latitude", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("Lng", "Longitude", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)

        ' Adds the edit, clone and delete row actions, then the like and comment actions.
        clsFineUI.Grid.AddEditCloneDelete()
        clsFineUI.Grid.AddLikeComment()
        ' A filter is added only when both a field and a search text are given. Brackets in the
        ' field name and quotes in the text are doubled, so Title and O'Hare give [Title] like
        ' '%O''Hare%'. A % or _ typed in SearchFor still acts as a LIKE wildcard.
        If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
            clsFineUI.Grid.Filter = "[" & Replace(SearchField, "]", "]]") & "] like '%" & Replace(SearchFor, "'", "''") & "%'"
        End If
        ' Rows are sorted by pText, then by layer name.
        clsFineUI.Grid.OrderBy = "pText,LayerName"

        ' The select is built only after the table, filter and ordering have been set, so it
        ' reflects all three.
        clsFineUI.Grid.BuildSelectCommand()

        ' UseSQLCompact is set just before the grid is filled with Update(Nothing).
        clsFineUI.Grid.UseSQLCompact = True
        clsFineUI.Grid.Update(Nothing)
    End Sub
End Class
