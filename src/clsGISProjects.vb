Imports System.Data.SqlServerCe
Imports FineUI
Imports Kimmo

''' <summary>
''' One row of the GIS_Projects table. Properties named after columns carry that column's value.
''' On/off settings are held as the strings "Y" and "N", not as Booleans. The properties ending in
''' ID and the comma lists are not columns; Read derives the ID properties from the lists.
''' </summary>
Public Class clsGISProjects

    ''' <summary>
    ''' Row key held as a Long. Read sets it from the stored row, and the Delete methods take it
    ''' back as text. Save and SaveOriginal treat -1 as a request for one more than the current
    ''' maximum, so -1 can never be kept as a real key.
    ''' </summary>
    Public Property ID As Long = 0
    ''' <summary>
    ''' ShowGrid shows this column, uses it as the row tooltip and sorts by it. IDByProjectName
    ''' returns every matching ID, joined by ";", when two rows share a name.
    ''' </summary>
    Public Property ProjectName As String = ""
    ''' <summary>
    ''' Held as a name from MapTypes, such as "Roadmap". Read looks the name up in that list to set
    ''' MapTypeID, so a name missing from the list gives MapTypeID -1 rather than an error.
    ''' </summary>
    Public Property MapType As String = ""
    ''' <summary>
    ''' The Disable and Enable properties hold "Y" or "N" as text. No method in this class checks
    ''' that the text is one of those two, so other values pass through Read, Save and SaveOriginal
    ''' as they are.
    ''' </summary>
    Public Property DisableClear As String = ""
    Public Property DisableDefaultUI As String = ""
    Public Property DisableDoubleClickZoom As String = ""
    Public Property DisableKeyboardShortCuts As String = ""
    Public Property Draggable As String = ""
    Public Property EnableMapTypeControl As String = ""
    ''' <summary>
    ''' Position properties hold a name from Positions, such as "TopRight", and every position ID is
    ''' derived from that one shared list. A stored name that is not in the list gives -1.
    ''' </summary>
    Public Property MapTypeControlPosition As String = ""
    Public Property MapTypeControlStyle As String = ""
    Public Property EnableOverviewMapControl As String = ""
    ''' <summary>
    ''' EnableOverviewMapControl and OverviewMapControlOpen are separate columns, and no code links
    ''' one to the other. SetDefaultProperties sets the first to "N" and this one to "Y".
    ''' </summary>
    Public Property OverviewMapControlOpen As String = ""
    Public Property EnablePanControl As String = ""
    Public Property PanControlPosition As String = ""
    Public Property EnableReverseGeocoding As String = ""
    Public Property EnableRotateControl As String = ""
    Public Property RotateControlPosition As String = ""
    Public Property EnableScaleControl As String = ""
    Public Property ScaleControlPosition As String = ""
    ''' <summary>
    ''' ScaleStyles holds only "Default", so that is the only value here that gives
    ''' ScaleControlStypeID 0. Every other name gives -1.
    ''' </summary>
    Public Property ScaleControlStype As String = ""
    Public Property EnableScrollWheelZoom As String = ""
    Public Property EnableStreetViewControl As String = ""
    ''' <summary>
    ''' Its ID comes from the shared Positions list like the other positions. SetDefaultProperties
    ''' gives it no value, so a new object that is given defaults and saved stores it as empty text.
    ''' </summary>
    Public Property StreetViewPosition As String = ""
    Public Property EnableZoomControl As String = ""
    Public Property ZoomControlPosition As String = ""
    Public Property ZoomControlStyle As String = ""
    ''' <summary>
    ''' Indexed against the same Positions list as the other controls, so "LeftTop" gives
    ''' NavigationControlPositionID 8, just as it gives 8 for any other position property.
    ''' </summary>
    Public Property NavigationControlPosition As String = ""
    Public Property NavigationControlStyle As String = ""
    ''' <summary>
    ''' Stored as text with no default from SetDefaultProperties. Save, SaveOriginal and ImportFile
    ''' all write it.
    ''' </summary>
    Public Property IsSensor As String = ""
    Public Property GoogleKey As String = ""
    ''' <summary>
    ''' Zoom is a Byte, so it can only hold 0 to 255. Read assigns Val() of the stored text to it,
    ''' and a stored value outside that range raises an overflow there.
    ''' </summary>
    Public Property Zoom As Byte = 0
    ''' <summary>
    ''' Read and ImportFile fill Latitude and Longitude through Val, so empty or non-numeric text
    ''' becomes 0. A missing coordinate therefore looks the same as a real 0.
    ''' </summary>
    Public Property Latitude As Double = 0
    Public Property Longitude As Double = 0
    ''' <summary>
    ''' Kept as text, so values such as "3" and "3.0" count as different for IDByAPIVersion and
    ''' APIVersionList.
    ''' </summary>
    Public Property APIVersion As String = ""
    ''' <summary>
    ''' Save and SaveOriginal use this flag to choose between INSERT and UPDATE. The constructor
    ''' sets it and Read clears it.
    ''' </summary>
    Public Property IsNew As Boolean = False
    ''' <summary>
    ''' "*" means every column of the table. Save replaces "*" with the actual column list, so the
    ''' object keeps that expanded list for later saves. Every name in the list must also be a
    ''' property of this class, because Save fills each parameter by reading the property of that
    ''' name.
    ''' </summary>
    Public Property FieldsToUpdate As String = "*"
    ''' <summary>
    ''' A comma list of field names that Save treats as dates instead of passing the raw property
    ''' value.
    ''' </summary>
    Public Property DateFields As String = ""
    ''' <summary>
    ''' Read turns a position name into its place in this list, counted from 0. Reordering or
    ''' inserting entries changes every derived position ID. For example, "TopRight" is third here
    ''' and becomes 2.
    ''' </summary>
    Public Property Positions As String = "TopLeft,TopCenter,TopRight,BottomCenter,BottomLeft,BottomRight,LeftBottom,LeftCenter,LeftTop,RightBottom,RightCenter,RightTop"
    ''' <summary>
    ''' MapTypeID is the zero-based place of MapType in this list. For example, "Roadmap" gives 1.
    ''' </summary>
    Public Property MapTypes As String = "Hybrid,Roadmap,Satellite,Terrain,Aerial,AerialHybrid,Physical,MapMakerNormal,MapMakerHybrid,MoonElevation,MoonVisible,MarsElevation,MarsVisible,MarsInfrared,SkyVisible,Satellite3D"
    ''' <summary>
    ''' Like the other name lists, this one is comma-separated with no spaces, and a name's
    ''' zero-based place is its ID. "HorizontalBar", the value SetDefaultProperties sets, is third
    ''' and gives MapTypeControlStyleID 2.
    ''' </summary>
    Public Property MapTypeControlStyles As String = "Default,DropdownMenu,HorizontalBar"
    Public Property ScaleStyles As String = "Default"
    ''' <summary>
    ''' "Default" gives ZoomControlStyleID 0, "Large" gives 1 and "Small" gives 2.
    ''' </summary>
    Public Property ZoomStyles As String = "Default,Large,Small"
    ''' <summary>
    ''' Four entries, so NavigationControlStyleID runs from -1 to 3. "ZoomPan" gives 1 and
    ''' "Android", the last entry, gives 3.
    ''' </summary>
    Public Property NavigationStyles As String = "Default,ZoomPan,Small,Android"
    ''' <summary>
    ''' These ID properties are only filled by Read. They are -1 when the stored name is not in its
    ''' list, and no save method writes them.
    ''' </summary>
    Public Property MapTypeID As Integer = 0
    ''' <summary>
    ''' Like MapTypeID, these are set only near the end of Read, after their source names are
    ''' loaded. Assigning a new position or style name afterwards does not change the matching ID
    ''' until the row is saved and read again.
    ''' </summary>
    Public Property MapTypeControlPositionID As Integer = 0
    Public Property MapTypeControlStyleID As Integer = 0
    Public Property PanControlPositionID As Integer = 0
    Public Property RotateControlPositionID As Integer = 0
    Public Property ScaleControlPositionID As Integer = 0
    Public Property ScaleControlStypeID As Integer = 0
    Public Property StreetViewPositionID As Integer = 0
    Public Property ZoomControlPositionID As Integer = 0
    Public Property ZoomControlStyleID As Integer = 0
    Public Property NavigationControlPositionID As Integer = 0
    Public Property NavigationControlStyleID As Integer = 0

    ''' <summary>
    ''' Read loads it and SetDefaultProperties sets "N", but ImportFile and SaveOriginal never write
    ''' it. Only Save writes it, and only when its column is in FieldsToUpdate.
    ''' </summary>
    Public Property ShowTraffic As String = ""
    ''' <summary>
    ''' Like ShowTraffic, Tilt is written only by Save and only when it is listed in FieldsToUpdate.
    ''' SetDefaultProperties sets it to 0.
    ''' </summary>
    Public Property Tilt As Integer = 0
    ''' <summary>
    ''' Fills the display settings with starting values: zoom 8, API version "3", hybrid map type,
    ''' and mostly "N" flags. ProjectName, ID, the key, latitude, longitude, street view position
    ''' and the navigation settings keep whatever they already held.
    ''' </summary>
    Public Sub SetDefaultProperties()
        DisableDefaultUI = "N"
        DisableDoubleClickZoom = "N"
        Draggable = "Y"
        EnableReverseGeocoding = "N"
        DisableKeyboardShortCuts = "N"
        ' Hybrid is the first name in MapTypes, so a row saved with this default reads back with
        ' MapTypeID 0.
        MapType = "Hybrid"
        EnableMapTypeControl = "N"
        MapTypeControlStyle = "HorizontalBar"
        ' TopRight is third in Positions and reads back as position ID 2. The TopLeft defaults set
        ' below read back as 0.
        MapTypeControlPosition = "TopRight"
        DisableClear = "N"
        EnableOverviewMapControl = "N"
        OverviewMapControlOpen = "Y"
        EnablePanControl = "N"
        PanControlPosition = "TopLeft"
        ' Rotate and scale controls default to "Y" at TopLeft, so after a save and Read their
        ' position IDs are 0.
        EnableRotateControl = "Y"
        RotateControlPosition = "TopLeft"
        EnableScaleControl = "Y"
        ScaleControlPosition = "TopLeft"
        ScaleControlStype = "Default"
        EnableScrollWheelZoom = "Y"
        Zoom = 8
        ' The version is text, so IDByAPIVersion("3") finds rows saved with this default and not
        ' rows holding "3.0".
        APIVersion = "3"
        EnableZoomControl = "N"
        ShowTraffic = "N"
        EnableStreetViewControl = "Y"
        Tilt = 0
        ZoomControlPosition = "TopLeft"
        ' "Default" reads back as ZoomControlStyleID 0.
        ZoomControlStyle = "Default"
    End Sub
    ''' <summary>
    ''' A new object has IsNew set but ID left at 0. Save therefore inserts with ID 0 unless the
    ''' caller first sets ID to -1, which asks for the next free number.
    ''' </summary>
    Public Sub New()
        IsNew = True
    End Sub
    ''' <summary>
    ''' Deletes one row per entry, each in its own query. Val reads only the leading number, so
    ''' "12abc" deletes ID 12, and text with no leading number becomes 0 and targets ID 0.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))
        Dim i As Integer
        Dim strID As String
        ' An empty list runs the loop zero times and deletes nothing. A Records that is Nothing
        ' throws at Records.Count before any delete runs.
        For i = 0 To Records.Count - 1
            ' Each entry is already a String; an entry that is Nothing throws here, and the
            ' entries before it have already been deleted.
            strID = Records(i).ToString
            ' Only the number Val returns is joined into the SQL text, so characters after the
            ' leading number never reach the statement. Each entry runs its own delete, so an
            ' exception part-way leaves the earlier entries already deleted.
            SQLCompact.RunQuery("delete from GIS_Projects where ID = " & Val(strID), True)
        Next
    End Sub
    ''' <summary>
    ''' Same conversion as Delete: Val of non-numeric text is 0.
    ''' </summary>
    Public Shared Sub DeleteByID(StrID As String)
        ' "7" deletes the row with ID 7. As in Delete, the value reaches the SQL only as the
        ' number Val returns.
        SQLCompact.RunQuery("delete from GIS_Projects where ID = " & Val(StrID), True)
    End Sub
    ''' <summary>
    ''' Removes every row imported from the given source file. The value is passed as a parameter,
    ''' so quotes in the file name need no escaping.
    ''' </summary>
    Public Shared Sub DeleteForFile(StrID As String)
        Dim cmd As SqlCeCommand
        ' StrID holds a source file name, not an ID. It is compared exactly with the SourceFile
        ' text ImportFile stored, which is the name as passed there, neither trimmed nor
        ' upper-cased.
        cmd = SQLCompact.OpenCommand("delete from [GIS_Projects] where SourceFile = @SourceFile;")
        cmd.Parameters.Clear()
        cmd.Parameters.AddWithValue("@SourceFile", StrID)
        ' All rows carrying that SourceFile are removed by one statement. A name that no row has
        ' removes nothing and raises no error.
        cmd.ExecuteNonQuery()
        ' The shared connection is closed after each command, so every call opens its own.
        SQLCompact.Connection.Close()
        cmd.Dispose()
    End Sub
    ''' <summary>
    ''' count(ID) skips rows whose ID is null, and an empty table gives 0.
    ''' </summary>
    Public Shared Function Count() As Integer
        Dim Dst As New DataSet
        Dim RecordCount As Integer
        Dst = SQLCompact.OpenDataSet("select count(ID) as Records from [GIS_Projects]")
        ' An aggregate without GROUP BY always returns exactly one row, so Rows(0) exists even
        ' when the table is empty. CInt converts the count to an Integer.
        RecordCount = CInt(Dst.Tables(0).Rows(0).Item("Records"))
        Dst.Dispose()
        Return RecordCount
    End Function
    ''' <summary>
    ''' Any error, including a failed database call, is reported as False. False therefore does not
    ''' prove the row is absent.
    ''' </summary>
    Public Shared Function Exists(sID As String) As Boolean
        Try
            ' Uses the same table, key column and "Long" type tag that Read passes to RecordSeek.
            ' Callers can therefore test an ID here before calling Read, which throws when nothing
            ' matches.
            Return SQLCompact.RecordExists("GIS_Projects", "ID", sID, "Long")
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The row must exist. With no match, Rows(0) throws because the table has no rows, so callers
    ''' should check Exists first. Null columns come back as "" for text properties and 0 for
    ''' numeric ones, because of ToString followed by Val.
    ''' </summary>
    Public Sub Read(sID As String)
        Dim Dst As New DataSet
        Dim Dtr As DataRow
        ' Fetches all columns ("*") of the rows matching sID. Every column named below must exist
        ' in the result; otherwise Item throws and the read stops part-way, with some properties
        ' already changed and IsNew still set.
        Dst = SQLCompact.RecordSeek("GIS_Projects", "ID", sID, "*", "Long")
        Dtr = Dst.Tables(0).Rows(0)
        ' ID is taken from the stored row rather than from sID, and Val converts its text before
        ' it is stored in the Long property.
        ID = Val(Dtr.Item("ID").ToString())
        ProjectName = Dtr.Item("ProjectName").ToString
        ' The names loaded here are needed before the ID derivations at the end of the method,
        ' because each ID is computed from the name just read. Moving the derivations above these
        ' lines would index the values the object held before Read.
        MapType = Dtr.Item("MapType").ToString
        DisableClear = Dtr.Item("DisableClear").ToString
        DisableDefaultUI = Dtr.Item("DisableDefaultUI").ToString
        DisableDoubleClickZoom = Dtr.Item("DisableDoubleClickZoom").ToString
        DisableKeyboardShortCuts = Dtr.Item("DisableKeyboardShortCuts").ToString
        Draggable = Dtr.Item("Draggable").ToString
        EnableMapTypeControl = Dtr.Item("EnableMapTypeControl").ToString
        MapTypeControlPosition = Dtr.Item("MapTypeControlPosition").ToString
        MapTypeControlStyle = Dtr.Item("MapTypeControlStyle").ToString
        EnableOverviewMapControl = Dtr.Item("EnableOverviewMapControl").ToString
        OverviewMapControlOpen = Dtr.Item("OverviewMapControlOpen").ToString
        EnablePanControl = Dtr.Item("EnablePanControl").ToString
        PanControlPosition = Dtr.Item("PanControlPosition").ToString
        EnableReverseGeocoding = Dtr.Item("EnableReverseGeocoding").ToString
        EnableRotateControl = Dtr.Item("EnableRotateControl").ToString
        RotateControlPosition = Dtr.Item("RotateControlPosition").ToString
        EnableScaleControl = Dtr.Item("EnableScaleControl").ToString
        ScaleControlPosition = Dtr.Item("ScaleControlPosition").ToString
        ScaleControlStype = Dtr.Item("ScaleControlStype").ToString
        EnableScrollWheelZoom = Dtr.Item("EnableScrollWheelZoom").ToString
        EnableStreetViewControl = Dtr.Item("EnableStreetViewControl").ToString
        StreetViewPosition = Dtr.Item("StreetViewPosition").ToString
        EnableZoomControl = Dtr.Item("EnableZoomControl").ToString
        ZoomControlPosition = Dtr.Item("ZoomControlPosition").ToString
        ZoomControlStyle = Dtr.Item("ZoomControlStyle").ToString
        NavigationControlPosition = Dtr.Item("NavigationControlPosition").ToString
        NavigationControlStyle = Dtr.Item("NavigationControlStyle").ToString
        IsSensor = Dtr.Item("IsSensor").ToString
        GoogleKey = Dtr.Item("GoogleKey").ToString
        ' Val stops at the first character that is not part of a number, and empty text gives 0.
        Zoom = Val(Dtr.Item("Zoom").ToString())
        ' Val accepts only a period as the decimal point. Stored text "51.5" gives 51.5, and text
        ' that starts with letters gives 0.
        Latitude = Val(Dtr.Item("Latitude").ToString())
        Longitude = Val(Dtr.Item("Longitude").ToString())
        APIVersion = Dtr.Item("APIVersion").ToString
        ' ShowTraffic and Tilt are read here even though only Save writes them. Rows written by
        ' ImportFile or SaveOriginal hold whatever value the table gives those unwritten columns.
        ShowTraffic = Dtr.Item("ShowTraffic").ToString
        ' Tilt is an Integer, so the Double from Val is rounded on assignment. Stored text "12.6"
        ' becomes 13.
        Tilt = Val(Dtr.Item("Tilt").ToString)
        ' MvSearch gives a position where 0 means not found, which is how Save and ShowGrid test
        ' it with "> 0". Subtracting 1 gives a zero-based index, or -1 when the name is missing
        ' from the list. For example, MapType "Satellite" is at position 3 and gives MapTypeID 2.
        MapTypeID = Val(clsDL.MvSearch(MapTypes, MapType, ",")) - 1
        ' All position settings share the Positions list, so one stored name maps to the same
        ' index for every control.
        MapTypeControlPositionID = Val(clsDL.MvSearch(Positions, MapTypeControlPosition, ",")) - 1
        ' Style IDs index their own lists, not Positions. For example, MapTypeControlStyle
        ' "DropdownMenu" gives 1.
        MapTypeControlStyleID = Val(clsDL.MvSearch(MapTypeControlStyles, MapTypeControlStyle, ",")) - 1
        PanControlPositionID = Val(clsDL.MvSearch(Positions, PanControlPosition, ",")) - 1
        RotateControlPositionID = Val(clsDL.MvSearch(Positions, RotateControlPosition, ",")) - 1
        ScaleControlPositionID = Val(clsDL.MvSearch(Positions, ScaleControlPosition, ",")) - 1
        ScaleControlStypeID = Val(clsDL.MvSearch(ScaleStyles, ScaleControlStype, ",")) - 1
        StreetViewPositionID = Val(clsDL.MvSearch(Positions, StreetViewPosition, ",")) - 1
        ZoomControlPositionID = Val(clsDL.MvSearch(Positions, ZoomControlPosition, ",")) - 1
        ZoomControlStyleID = Val(clsDL.MvSearch(ZoomStyles, ZoomControlStyle, ",")) - 1
        NavigationControlPositionID = Val(clsDL.MvSearch(Positions, NavigationControlPosition, ",")) - 1
        ' These lookups use the text exactly as read. ImportFile stores names upper-cased, so a
        ' file value "Hybrid" is stored as "HYBRID" while the lists use mixed case. For imported
        ' rows, the derived IDs therefore depend on how MvSearch compares case.
        NavigationControlStyleID = Val(clsDL.MvSearch(NavigationStyles, NavigationControlStyle, ",")) - 1
        ' Cleared only after every field has loaded, so a failed read leaves the object marked
        ' new.
        IsNew = False
        Dst.Dispose()
    End Sub
    ' Functions
    ' Recordreads
    Public Shared Function IDByID(ID As Long) As String
        ' The lookup helpers below pass ";" as the separator. When several rows match, their
        ' values come back in one string separated by ";".
        IDByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID.ToString(), "ID", ";", "Long")
        Return IDByID
    End Function
    ''' <summary>
    ''' The placeholder "---Select---" is not looked up. The Integer -1 is returned as the text "-1"
    ''' because the function returns a String.
    ''' </summary>
    Public Shared Function IDByProjectName(ProjectName As String) As String
        ' Only the exact text "---Select---" returns -1. Any other value, including empty text, is
        ' passed on to the lookup.
        Select Case ProjectName
            Case "---Select---"
                Return -1
            Case Else
                ' Two rows with the same name give both IDs in one string, such as "3;7". Val of
                ' that text gives only 3.
                IDByProjectName = SQLCompact.RecordReadToMv("GIS_Projects", "ProjectName", ProjectName.ToString(), "ID", ";", "String")
                Return IDByProjectName
        End Select
    End Function
    Public Shared Function IDByMapType(MapType As String) As String
        ' The search text must match the stored form. SetDefaultProperties gives "Hybrid", while
        ' ImportFile stores "HYBRID".
        IDByMapType = SQLCompact.RecordReadToMv("GIS_Projects", "MapType", MapType.ToString(), "ID", ";", "String")
        Return IDByMapType
    End Function
    Public Shared Function IDByDisableClear(DisableClear As String) As String
        ' Flag lookups return every project with that value. Three rows with DisableClear "N" give
        ' three IDs joined by ";".
        IDByDisableClear = SQLCompact.RecordReadToMv("GIS_Projects", "DisableClear", DisableClear.ToString(), "ID", ";", "String")
        Return IDByDisableClear
    End Function
    Public Shared Function IDByDisableDefaultUI(DisableDefaultUI As String) As String
        IDByDisableDefaultUI = SQLCompact.RecordReadToMv("GIS_Projects", "DisableDefaultUI", DisableDefaultUI.ToString(), "ID", ";", "String")
        Return IDByDisableDefaultUI
    End Function
    Public Shared Function IDByDisableDoubleClickZoom(DisableDoubleClickZoom As String) As String
        IDByDisableDoubleClickZoom = SQLCompact.RecordReadToMv("GIS_Projects", "DisableDoubleClickZoom", DisableDoubleClickZoom.ToString(), "ID", ";", "String")
        Return IDByDisableDoubleClickZoom
    End Function
    Public Shared Function IDByDisableKeyboardShortCuts(DisableKeyboardShortCuts As String) As String
        IDByDisableKeyboardShortCuts = SQLCompact.RecordReadToMv("GIS_Projects", "DisableKeyboardShortCuts", DisableKeyboardShortCuts.ToString(), "ID", ";", "String")
        Return IDByDisableKeyboardShortCuts
    End Function
    Public Shared Function IDByDraggable(Draggable As String) As String
        IDByDraggable = SQLCompact.RecordReadToMv("GIS_Projects", "Draggable", Draggable.ToString(), "ID", ";", "String")
        Return IDByDraggable
    End Function
    Public Shared Function IDByEnableMapTypeControl(EnableMapTypeControl As String) As String
        IDByEnableMapTypeControl = SQLCompact.RecordReadToMv("GIS_Projects", "EnableMapTypeControl", EnableMapTypeControl.ToString(), "ID", ";", "String")
        Return IDByEnableMapTypeControl
    End Function
    Public Shared Function IDByMapTypeControlPosition(MapTypeControlPosition As String) As String
        ' Position lookups search the stored name, so "TopRight" finds rows while its derived ID 2
        ' does not.
        IDByMapTypeControlPosition = SQLCompact.RecordReadToMv("GIS_Projects", "MapTypeControlPosition", MapTypeControlPosition.ToString(), "ID", ";", "String")
        Return IDByMapTypeControlPosition
    End Function
    Public Shared Function IDByMapTypeControlStyle(MapTypeControlStyle As String) As String
        IDByMapTypeControlStyle = SQLCompact.RecordReadToMv("GIS_Projects", "MapTypeControlStyle", MapTypeControlStyle.ToString(), "ID", ";", "String")
        Return IDByMapTypeControlStyle
    End Function
    Public Shared Function IDByEnableOverviewMapControl(EnableOverviewMapControl As String) As String
        IDByEnableOverviewMapControl = SQLCompact.RecordReadToMv("GIS_Projects", "EnableOverviewMapControl", EnableOverviewMapControl.ToString(), "ID", ";", "String")
        Return IDByEnableOverviewMapControl
    End Function
    Public Shared Function IDByOverviewMapControlOpen(OverviewMapControlOpen As String) As String
        IDByOverviewMapControlOpen = SQLCompact.RecordReadToMv("GIS_Projects", "OverviewMapControlOpen", OverviewMapControlOpen.ToString(), "ID", ";", "String")
        Return IDByOverviewMapControlOpen
    End Function
    Public Shared Function IDByEnablePanControl(EnablePanControl As String) As String
        IDByEnablePanControl = SQLCompact.RecordReadToMv("GIS_Projects", "EnablePanControl", EnablePanControl.ToString(), "ID", ";", "String")
        Return IDByEnablePanControl
    End Function
    Public Shared Function IDByPanControlPosition(PanControlPosition As String) As String
        IDByPanControlPosition = SQLCompact.RecordReadToMv("GIS_Projects", "PanControlPosition", PanControlPosition.ToString(), "ID", ";", "String")
        Return IDByPanControlPosition
    End Function
    Public Shared Function IDByEnableReverseGeocoding(EnableReverseGeocoding As String) As String
        IDByEnableReverseGeocoding = SQLCompact.RecordReadToMv("GIS_Projects", "EnableReverseGeocoding", EnableReverseGeocoding.ToString(), "ID", ";", "String")
        Return IDByEnableReverseGeocoding
    End Function
    Public Shared Function IDByEnableRotateControl(EnableRotateControl As String) As String
        IDByEnableRotateControl = SQLCompact.RecordReadToMv("GIS_Projects", "EnableRotateControl", EnableRotateControl.ToString(), "ID", ";", "String")
        Return IDByEnableRotateControl
    End Function
    Public Shared Function IDByRotateControlPosition(RotateControlPosition As String) As String
        IDByRotateControlPosition = SQLCompact.RecordReadToMv("GIS_Projects", "RotateControlPosition", RotateControlPosition.ToString(), "ID", ";", "String")
        Return IDByRotateControlPosition
    End Function
    Public Shared Function IDByEnableScaleControl(EnableScaleControl As String) As String
        IDByEnableScaleControl = SQLCompact.RecordReadToMv("GIS_Projects", "EnableScaleControl", EnableScaleControl.ToString(), "ID", ";", "String")
        Return IDByEnableScaleControl
    End Function
    Public Shared Function IDByScaleControlPosition(ScaleControlPosition As String) As String
        IDByScaleControlPosition = SQLCompact.RecordReadToMv("GIS_Projects", "ScaleControlPosition", ScaleControlPosition.ToString(), "ID", ";", "String")
        Return IDByScaleControlPosition
    End Function
    Public Shared Function IDByScaleControlStype(ScaleControlStype As String) As String
        IDByScaleControlStype = SQLCompact.RecordReadToMv("GIS_Projects", "ScaleControlStype", ScaleControlStype.ToString(), "ID", ";", "String")
        Return IDByScaleControlStype
    End Function
    Public Shared Function IDByEnableScrollWheelZoom(EnableScrollWheelZoom As String) As String
        ' Like the other flag lookups, the text passes to RecordReadToMv unchanged. Whether "y"
        ' also matches a stored "Y" depends on how that call compares text.
        IDByEnableScrollWheelZoom = SQLCompact.RecordReadToMv("GIS_Projects", "EnableScrollWheelZoom", EnableScrollWheelZoom.ToString(), "ID", ";", "String")
        Return IDByEnableScrollWheelZoom
    End Function
    Public Shared Function IDByEnableStreetViewControl(EnableStreetViewControl As String) As String
        IDByEnableStreetViewControl = SQLCompact.RecordReadToMv("GIS_Projects", "EnableStreetViewControl", EnableStreetViewControl.ToString(), "ID", ";", "String")
        Return IDByEnableStreetViewControl
    End Function
    Public Shared Function IDByStreetViewPosition(StreetViewPosition As String) As String
        IDByStreetViewPosition = SQLCompact.RecordReadToMv("GIS_Projects", "StreetViewPosition", StreetViewPosition.ToString(), "ID", ";", "String")
        Return IDByStreetViewPosition
    End Function
    Public Shared Function IDByEnableZoomControl(EnableZoomControl As String) As String
        IDByEnableZoomControl = SQLCompact.RecordReadToMv("GIS_Projects", "EnableZoomControl", EnableZoomControl.ToString(), "ID", ";", "String")
        Return IDByEnableZoomControl
    End Function
    Public Shared Function IDByZoomControlPosition(ZoomControlPosition As String) As String
        IDByZoomControlPosition = SQLCompact.RecordReadToMv("GIS_Projects", "ZoomControlPosition", ZoomControlPosition.ToString(), "ID", ";", "String")
        Return IDByZoomControlPosition
    End Function
    Public Shared Function IDByZoomControlStyle(ZoomControlStyle As String) As String
        IDByZoomControlStyle = SQLCompact.RecordReadToMv("GIS_Projects", "ZoomControlStyle", ZoomControlStyle.ToString(), "ID", ";", "String")
        Return IDByZoomControlStyle
    End Function
    Public Shared Function IDByNavigationControlPosition(NavigationControlPosition As String) As String
        IDByNavigationControlPosition = SQLCompact.RecordReadToMv("GIS_Projects", "NavigationControlPosition", NavigationControlPosition.ToString(), "ID", ";", "String")
        Return IDByNavigationControlPosition
    End Function
    Public Shared Function IDByNavigationControlStyle(NavigationControlStyle As String) As String
        IDByNavigationControlStyle = SQLCompact.RecordReadToMv("GIS_Projects", "NavigationControlStyle", NavigationControlStyle.ToString(), "ID", ";", "String")
        Return IDByNavigationControlStyle
    End Function
    Public Shared Function IDByIsSensor(IsSensor As String) As String
        IDByIsSensor = SQLCompact.RecordReadToMv("GIS_Projects", "IsSensor", IsSensor.ToString(), "ID", ";", "String")
        Return IDByIsSensor
    End Function
    Public Shared Function IDByGoogleKey(Key As String) As String
        ' The parameter is called Key, but the column searched is GoogleKey.
        IDByGoogleKey = SQLCompact.RecordReadToMv("GIS_Projects", "GoogleKey", Key.ToString(), "ID", ";", "String")
        Return IDByGoogleKey
    End Function
    ''' <summary>
    ''' The last argument names the column's type ("Long", "Double", "String") and must match the
    ''' column being searched.
    ''' </summary>
    Public Shared Function IDByZoom(Zoom As Long) As String
        ' Zoom is taken as a Long although the property is a Byte, so values above 255 can be
        ' searched for. Read could not load a row holding such a value.
        IDByZoom = SQLCompact.RecordReadToMv("GIS_Projects", "Zoom", Zoom.ToString(), "ID", ";", "Long")
        Return IDByZoom
    End Function
    Public Shared Function IDByLatitude(Latitude As Double) As String
        IDByLatitude = SQLCompact.RecordReadToMv("GIS_Projects", "Latitude", Latitude.ToString(), "ID", ";", "Double")
        Return IDByLatitude
    End Function
    Public Shared Function IDByLongitude(Longitude As Double) As String
        IDByLongitude = SQLCompact.RecordReadToMv("GIS_Projects", "Longitude", Longitude.ToString(), "ID", ";", "Double")
        Return IDByLongitude
    End Function
    Public Shared Function IDByAPIVersion(APIVersion As String) As String
        ' APIVersion is searched as text with the "String" tag. The value SetDefaultProperties
        ' stores is "3".
        IDByAPIVersion = SQLCompact.RecordReadToMv("GIS_Projects", "APIVersion", APIVersion.ToString(), "ID", ";", "String")
        Return IDByAPIVersion
    End Function
    ''' <summary>
    ''' The String overload of IDByID passes the text through unchanged, while the Long overload
    ''' converts it with ToString first.
    ''' </summary>
    Public Shared Function IDByID(ID As String) As String
        IDByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "ID", ";", "Long")
        Return IDByID
    End Function
    Public Shared Function ProjectNameByID(ID As String) As String
        ' Value-by-ID lookups all search the ID column with the "Long" tag and return the named
        ' column. When a single row has that ID, the result is just that row's value, with no
        ' separator.
        ProjectNameByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "ProjectName", ";", "Long")
        Return ProjectNameByID
    End Function
    Public Shared Function MapTypeByID(ID As String) As String
        ' Returns the stored name, not MapTypeID. Only Read derives the index.
        MapTypeByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "MapType", ";", "Long")
        Return MapTypeByID
    End Function
    Public Shared Function DisableClearByID(ID As String) As String
        DisableClearByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "DisableClear", ";", "Long")
        Return DisableClearByID
    End Function
    Public Shared Function DisableDefaultUIByID(ID As String) As String
        DisableDefaultUIByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "DisableDefaultUI", ";", "Long")
        Return DisableDefaultUIByID
    End Function
    Public Shared Function DisableDoubleClickZoomByID(ID As String) As String
        DisableDoubleClickZoomByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "DisableDoubleClickZoom", ";", "Long")
        Return DisableDoubleClickZoomByID
    End Function
    Public Shared Function DisableKeyboardShortCutsByID(ID As String) As String
        DisableKeyboardShortCutsByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "DisableKeyboardShortCuts", ";", "Long")
        Return DisableKeyboardShortCutsByID
    End Function
    Public Shared Function DraggableByID(ID As String) As String
        DraggableByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "Draggable", ";", "Long")
        Return DraggableByID
    End Function
    Public Shared Function EnableMapTypeControlByID(ID As String) As String
        EnableMapTypeControlByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "EnableMapTypeControl", ";", "Long")
        Return EnableMapTypeControlByID
    End Function
    Public Shared Function MapTypeControlPositionByID(ID As String) As String
        ' Position values come back as names such as "TopRight", not as the position IDs that Read
        ' derives.
        MapTypeControlPositionByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "MapTypeControlPosition", ";", "Long")
        Return MapTypeControlPositionByID
    End Function
    Public Shared Function MapTypeControlStyleByID(ID As String) As String
        MapTypeControlStyleByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "MapTypeControlStyle", ";", "Long")
        Return MapTypeControlStyleByID
    End Function
    Public Shared Function EnableOverviewMapControlByID(ID As String) As String
        EnableOverviewMapControlByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "EnableOverviewMapControl", ";", "Long")
        Return EnableOverviewMapControlByID
    End Function
    Public Shared Function OverviewMapControlOpenByID(ID As String) As String
        OverviewMapControlOpenByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "OverviewMapControlOpen", ";", "Long")
        Return OverviewMapControlOpenByID
    End Function
    Public Shared Function EnablePanControlByID(ID As String) As String
        EnablePanControlByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "EnablePanControl", ";", "Long")
        Return EnablePanControlByID
    End Function
    Public Shared Function PanControlPositionByID(ID As String) As String
        PanControlPositionByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "PanControlPosition", ";", "Long")
        Return PanControlPositionByID
    End Function
    Public Shared Function EnableReverseGeocodingByID(ID As String) As String
        EnableReverseGeocodingByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "EnableReverseGeocoding", ";", "Long")
        Return EnableReverseGeocodingByID
    End Function
    Public Shared Function EnableRotateControlByID(ID As String) As String
        EnableRotateControlByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "EnableRotateControl", ";", "Long")
        Return EnableRotateControlByID
    End Function
    Public Shared Function RotateControlPositionByID(ID As String) As String
        RotateControlPositionByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "RotateControlPosition", ";", "Long")
        Return RotateControlPositionByID
    End Function
    Public Shared Function EnableScaleControlByID(ID As String) As String
        EnableScaleControlByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "EnableScaleControl", ";", "Long")
        Return EnableScaleControlByID
    End Function
    Public Shared Function ScaleControlPositionByID(ID As String) As String
        ScaleControlPositionByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "ScaleControlPosition", ";", "Long")
        Return ScaleControlPositionByID
    End Function
    Public Shared Function ScaleControlStypeByID(ID As String) As String
        ScaleControlStypeByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "ScaleControlStype", ";", "Long")
        Return ScaleControlStypeByID
    End Function
    Public Shared Function EnableScrollWheelZoomByID(ID As String) As String
        EnableScrollWheelZoomByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "EnableScrollWheelZoom", ";", "Long")
        Return EnableScrollWheelZoomByID
    End Function
    Public Shared Function EnableStreetViewControlByID(ID As String) As String
        EnableStreetViewControlByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "EnableStreetViewControl", ";", "Long")
        Return EnableStreetViewControlByID
    End Function
    Public Shared Function StreetViewPositionByID(ID As String) As String
        StreetViewPositionByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "StreetViewPosition", ";", "Long")
        Return StreetViewPositionByID
    End Function
    Public Shared Function EnableZoomControlByID(ID As String) As String
        EnableZoomControlByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "EnableZoomControl", ";", "Long")
        Return EnableZoomControlByID
    End Function
    Public Shared Function ZoomControlPositionByID(ID As String) As String
        ZoomControlPositionByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "ZoomControlPosition", ";", "Long")
        Return ZoomControlPositionByID
    End Function
    Public Shared Function ZoomControlStyleByID(ID As String) As String
        ZoomControlStyleByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "ZoomControlStyle", ";", "Long")
        Return ZoomControlStyleByID
    End Function
    Public Shared Function NavigationControlPositionByID(ID As String) As String
        NavigationControlPositionByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "NavigationControlPosition", ";", "Long")
        Return NavigationControlPositionByID
    End Function
    Public Shared Function NavigationControlStyleByID(ID As String) As String
        NavigationControlStyleByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "NavigationControlStyle", ";", "Long")
        Return NavigationControlStyleByID
    End Function
    Public Shared Function IsSensorByID(ID As String) As String
        IsSensorByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "IsSensor", ";", "Long")
        Return IsSensorByID
    End Function
    Public Shared Function GoogleKeyByID(ID As String) As String
        GoogleKeyByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "GoogleKey", ";", "Long")
        Return GoogleKeyByID
    End Function
    Public Shared Function ZoomByID(ID As String) As String
        ' Zoom comes back as text, like every lookup here, so a caller needs Val or a conversion
        ' to use it as a number.
        ZoomByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "Zoom", ";", "Long")
        Return ZoomByID
    End Function
    Public Shared Function LatitudeByID(ID As String) As String
        LatitudeByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "Latitude", ";", "Long")
        Return LatitudeByID
    End Function
    Public Shared Function LongitudeByID(ID As String) As String
        LongitudeByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "Longitude", ";", "Long")
        Return LongitudeByID
    End Function
    Public Shared Function APIVersionByID(ID As String) As String
        APIVersionByID = SQLCompact.RecordReadToMv("GIS_Projects", "ID", ID, "APIVersion", ";", "Long")
        Return APIVersionByID
    End Function
    ' Lists
    Public Shared Function IDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                  Optional FldDelim As String = ";") As List(Of String)
        ' Each list method passes its own column and the format "{0}" to TableDistinctList. It
        ' forwards bAddNone, bIsDate and FldDelim unchanged, with the defaults False, False and
        ' ";".
        Return SQLCompact.TableDistinctList("GIS_Projects", "ID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ProjectNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                           Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "ProjectName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function MapTypeList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                       Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "MapType", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function DisableClearList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                            Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "DisableClear", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function DisableDefaultUIList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "DisableDefaultUI", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function DisableDoubleClickZoomList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                      Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "DisableDoubleClickZoom", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function DisableKeyboardShortCutsList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                        Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "DisableKeyboardShortCuts", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function DraggableList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                         Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "Draggable", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function EnableMapTypeControlList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                    Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "EnableMapTypeControl", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function MapTypeControlPositionList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                      Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "MapTypeControlPosition", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function MapTypeControlStyleList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                   Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "MapTypeControlStyle", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function EnableOverviewMapControlList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                        Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "EnableOverviewMapControl", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function OverviewMapControlOpenList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                      Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "OverviewMapControlOpen", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function EnablePanControlList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "EnablePanControl", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function PanControlPositionList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                  Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "PanControlPosition", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function EnableReverseGeocodingList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                      Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "EnableReverseGeocoding", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function EnableRotateControlList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                   Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "EnableRotateControl", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function RotateControlPositionList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                     Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "RotateControlPosition", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function EnableScaleControlList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                  Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "EnableScaleControl", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ScaleControlPositionList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                    Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "ScaleControlPosition", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ScaleControlStypeList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                 Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "ScaleControlStype", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function EnableScrollWheelZoomList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                     Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "EnableScrollWheelZoom", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function EnableStreetViewControlList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                       Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "EnableStreetViewControl", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function StreetViewPositionList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                  Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "StreetViewPosition", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function EnableZoomControlList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                 Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "EnableZoomControl", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ZoomControlPositionList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                   Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "ZoomControlPosition", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ZoomControlStyleList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "ZoomControlStyle", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function NavigationControlPositionList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                         Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "NavigationControlPosition", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function NavigationControlStyleList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                                      Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "NavigationControlStyle", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function IsSensorList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                        Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "IsSensor", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function GoogleKeyList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                         Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "GoogleKey", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ZoomList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                    Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "Zoom", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function LatitudeList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                        Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "Latitude", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function LongitudeList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                         Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "Longitude", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function APIVersionList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False,
                                          Optional FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("GIS_Projects", "APIVersion", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ''' <summary>
    ''' Imports comma-separated text, one project per line, and gives each line a new ID. Lines are
    ''' split only on CR+LF, so text with bare LF line ends is read as a single line.
    ''' </summary>
    Public Shared Sub ImportFile(SourceFile As String, FileData As String)
        ' SourceFile names the data and is stored in every imported row; FileData is the text
        ' itself. This command object is replaced by the one OpenCommand returns for each line.
        Dim cmd As New SqlCeCommand
        Dim strSQL As String
        Dim RowID As Integer
        Dim newID As Integer
        Dim Row As String
        Dim iLower As Integer
        Dim iUpper As Integer
        Dim Fields() As String
        Dim strProjectName As String
        Dim strMapType As String
        Dim strDisableClear As String
        Dim strDisableDefaultUI As String
        Dim strDisableDoubleClickZoom As String
        Dim strDisableKeyboardShortCuts As String
        Dim strDraggable As String
        Dim strEnableMapTypeControl As String
        Dim strMapTypeControlPosition As String
        Dim strMapTypeControlStyle As String
        Dim strEnableOverviewMapControl As String
        Dim strOverviewMapControlOpen As String
        Dim strEnablePanControl As String
        Dim strPanControlPosition As String
        Dim strEnableReverseGeocoding As String
        Dim strEnableRotateControl As String
        Dim strRotateControlPosition As String
        Dim strEnableScaleControl As String
        Dim strScaleControlPosition As String
        Dim strScaleControlStype As String
        Dim strEnableScrollWheelZoom As String
        Dim strEnableStreetViewControl As String
        Dim strStreetViewPosition As String
        Dim strEnableZoomControl As String
        Dim strZoomControlPosition As String
        Dim strZoomControlStyle As String
        Dim strNavigationControlPosition As String
        Dim strNavigationControlStyle As String
        Dim strIsSensor As String
        Dim strKey As String
        Dim strZoom As String
        Dim strLatitude As String
        Dim strLongitude As String
        Dim strAPIVersion As String
        ' Rows from an earlier import of the same SourceFile are removed first, so importing a
        ' file again replaces its rows instead of adding to them. This runs before any line is
        ' parsed, so a file with no usable lines still removes the old rows. Quotes are doubled to
        ' keep the name inside the literal: it's.csv becomes 'it''s.csv'.
        SQLCompact.RunQuery("delete from [GIS_Projects] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)
        ' Split on a string with no CR+LF returns one element, so the loop still runs once.
        Dim Lines() As String = Split(FileData, vbCrLf)
        ' Split returns a zero-based array, so iLower is 0. Text "a" & vbCrLf & "b" gives two
        ' lines, 0 to 1.
        iLower = LBound(Lines)
        iUpper = UBound(Lines)
        ' Text ending in CR+LF leaves a last element that is empty, and that element is skipped
        ' like any blank line. Empty FileData gives a single empty element, so the delete above
        ' runs and nothing is inserted.
        For RowID = iLower To iUpper
            ' Trim removes white space at both ends, including a lone CR or LF. A line holding
            ' only spaces or a bare LF therefore counts as empty.
            Row = Lines(RowID).Trim()
            ' Lines that are empty after trimming are skipped and use no ID.
            If Len(Row) = 0 Then
                Continue For
            End If
            ' Commas are not quoted or escaped, so a comma inside a value moves every later field
            ' one place to the right. Field order: 0 ProjectName, 1 MapType, 2 to 7 the disable,
            ' draggable and map-type-control flags, 8 and 9 map type control position and style,
            ' 10 to 29 the remaining control settings in the order of the INSERT column list, then
            ' 29 key, 30 zoom, 31 latitude, 32 longitude and 33 API version.
            Fields = Split(Row, ",")
            ' Resizing to 35 entries drops any fields after index 34. Index 34 is not read.
            ReDim Preserve Fields(0 To 34)
            ' Every imported text value is trimmed and upper-cased before it is stored.
            strProjectName = Fields(0).Trim().ToUpper()
            ' Entries that the line did not supply are Nothing after ReDim Preserve. Appending ""
            ' turns each one into empty text so Trim does not throw, and a line "A,B" leaves
            ' fields 2 to 33 empty. Fields(0) needs no such guard because Split of non-empty text
            ' always returns at least one element.
            strMapType = (Fields(1) & "").Trim().ToUpper()
            strDisableClear = (Fields(2) & "").Trim().ToUpper()
            strDisableDefaultUI = (Fields(3) & "").Trim().ToUpper()
            strDisableDoubleClickZoom = (Fields(4) & "").Trim().ToUpper()
            strDisableKeyboardShortCuts = (Fields(5) & "").Trim().ToUpper()
            strDraggable = (Fields(6) & "").Trim().ToUpper()
            strEnableMapTypeControl = (Fields(7) & "").Trim().ToUpper()
            strMapTypeControlPosition = (Fields(8) & "").Trim().ToUpper()
            strMapTypeControlStyle = (Fields(9) & "").Trim().ToUpper()
            strEnableOverviewMapControl = (Fields(10) & "").Trim().ToUpper()
            strOverviewMapControlOpen = (Fields(11) & "").Trim().ToUpper()
            strEnablePanControl = (Fields(12) & "").Trim().ToUpper()
            strPanControlPosition = (Fields(13) & "").Trim().ToUpper()
            strEnableReverseGeocoding = (Fields(14) & "").Trim().ToUpper()
            strEnableRotateControl = (Fields(15) & "").Trim().ToUpper()
            strRotateControlPosition = (Fields(16) & "").Trim().ToUpper()
            strEnableScaleControl = (Fields(17) & "").Trim().ToUpper()
            strScaleControlPosition = (Fields(18) & "").Trim().ToUpper()
            strScaleControlStype = (Fields(19) & "").Trim().ToUpper()
            strEnableScrollWheelZoom = (Fields(20) & "").Trim().ToUpper()
            strEnableStreetViewControl = (Fields(21) & "").Trim().ToUpper()
            strStreetViewPosition = (Fields(22) & "").Trim().ToUpper()
            strEnableZoomControl = (Fields(23) & "").Trim().ToUpper()
            strZoomControlPosition = (Fields(24) & "").Trim().ToUpper()
            strZoomControlStyle = (Fields(25) & "").Trim().ToUpper()
            strNavigationControlPosition = (Fields(26) & "").Trim().ToUpper()
            strNavigationControlStyle = (Fields(27) & "").Trim().ToUpper()
            strIsSensor = (Fields(28) & "").Trim().ToUpper()
            strKey = (Fields(29) & "").Trim().ToUpper()
            ' Zoom, latitude and longitude stay as text here. They are turned into numbers with
            ' Val only when the parameters are added.
            strZoom = (Fields(30) & "").Trim().ToUpper()
            strLatitude = (Fields(31) & "").Trim().ToUpper()
            strLongitude = (Fields(32) & "").Trim().ToUpper()
            strAPIVersion = (Fields(33) & "").Trim().ToUpper()
            ' The maximum is read again before each insert, so the rows of one file get
            ' consecutive IDs after the current highest one.
            newID = Val(SQLCompact.TableMaxValue("GIS_Projects", "ID", "") + 1)
            ' Columns and VALUES entries are paired by position, 36 on each side, while parameters
            ' are bound by name. Adding a column therefore means adding it to both lists and
            ' adding its parameter below.
            strSQL = "INSERT INTO GIS_Projects (ID,ProjectName,MapType,DisableClear,DisableDefaultUI,DisableDoubleClickZoom,DisableKeyboardShortCuts,Draggable,EnableMapTypeControl,MapTypeControlPosition,MapTypeControlStyle,EnableOverviewMapControl,OverviewMapControlOpen,EnablePanControl,PanControlPosition,EnableReverseGeocoding,EnableRotateControl,RotateControlPosition,EnableScaleControl,ScaleControlPosition,ScaleControlStype,EnableScrollWheelZoom,EnableStreetViewControl,StreetViewPosition,EnableZoomControl,ZoomControlPosition,ZoomControlStyle,NavigationControlPosition,NavigationControlStyle,IsSensor,GoogleKey,Zoom,Latitude,Longitude,APIVersion,SourceFile) " &
                                             "VALUES (@ID,@ProjectName,@MapType,@DisableClear,@DisableDefaultUI,@DisableDoubleClickZoom,@DisableKeyboardShortCuts,@Draggable,@EnableMapTypeControl,@MapTypeControlPosition,@MapTypeControlStyle,@EnableOverviewMapControl,@OverviewMapControlOpen,@EnablePanControl,@PanControlPosition,@EnableReverseGeocoding,@EnableRotateControl,@RotateControlPosition,@EnableScaleControl,@ScaleControlPosition,@ScaleControlStype,@EnableScrollWheelZoom,@EnableStreetViewControl,@StreetViewPosition,@EnableZoomControl,@ZoomControlPosition,@ZoomControlStyle,@NavigationControlPosition,@NavigationControlStyle,@IsSensor,@Key,@Zoom,@Latitude,@Longitude,@APIVersion,@SourceFile)"
            cmd = SQLCompact.OpenCommand(strSQL)
            With cmd
                .Parameters.Clear()
                ' newID and SourceFile are the only values that do not come from the line itself.
                .Parameters.AddWithValue("@ID", newID)
                .Parameters.AddWithValue("@ProjectName", strProjectName)
                .Parameters.AddWithValue("@MapType", strMapType)
                .Parameters.AddWithValue("@DisableClear", strDisableClear)
                .Parameters.AddWithValue("@DisableDefaultUI", strDisableDefaultUI)
                .Parameters.AddWithValue("@DisableDoubleClickZoom", strDisableDoubleClickZoom)
                .Parameters.AddWithValue("@DisableKeyboardShortCuts", strDisableKeyboardShortCuts)
                .Parameters.AddWithValue("@Draggable", strDraggable)
                .Parameters.AddWithValue("@EnableMapTypeControl", strEnableMapTypeControl)
                .Parameters.AddWithValue("@MapTypeControlPosition", strMapTypeControlPosition)
                .Parameters.AddWithValue("@MapTypeControlStyle", strMapTypeControlStyle)
                .Parameters.AddWithValue("@EnableOverviewMapControl", strEnableOverviewMapControl)
                .Parameters.AddWithValue("@OverviewMapControlOpen", strOverviewMapControlOpen)
                .Parameters.AddWithValue("@EnablePanControl", strEnablePanControl)
                .Parameters.AddWithValue("@PanControlPosition", strPanControlPosition)
                .Parameters.AddWithValue("@EnableReverseGeocoding", strEnableReverseGeocoding)
                .Parameters.AddWithValue("@EnableRotateControl", strEnableRotateControl)
                .Parameters.AddWithValue("@RotateControlPosition", strRotateControlPosition)
                .Parameters.AddWithValue("@EnableScaleControl", strEnableScaleControl)
                .Parameters.AddWithValue("@ScaleControlPosition", strScaleControlPosition)
                .Parameters.AddWithValue("@ScaleControlStype", strScaleControlStype)
                .Parameters.AddWithValue("@EnableScrollWheelZoom", strEnableScrollWheelZoom)
                .Parameters.AddWithValue("@EnableStreetViewControl", strEnableStreetViewControl)
                .Parameters.AddWithValue("@StreetViewPosition", strStreetViewPosition)
                .Parameters.AddWithValue("@EnableZoomControl", strEnableZoomControl)
                .Parameters.AddWithValue("@ZoomControlPosition", strZoomControlPosition)
                .Parameters.AddWithValue("@ZoomControlStyle", strZoomControlStyle)
                .Parameters.AddWithValue("@NavigationControlPosition", strNavigationControlPosition)
                .Parameters.AddWithValue("@NavigationControlStyle", strNavigationControlStyle)
                .Parameters.AddWithValue("@IsSensor", strIsSensor)
                ' The parameter is named @Key, and its place in the VALUES list puts it into the
                ' GoogleKey column.
                .Parameters.AddWithValue("@Key", strKey)
                ' Val turns non-numeric zoom, latitude or longitude text into 0.
                .Parameters.AddWithValue("@Zoom", Val(strZoom))
                ' Val gives a Double. "51.5" gives 51.5, and a field missing from the line gives
                ' 0.
                .Parameters.AddWithValue("@Latitude", Val(strLatitude))
                .Parameters.AddWithValue("@Longitude", Val(strLongitude))
                .Parameters.AddWithValue("@APIVersion", strAPIVersion)
                ' Stored exactly as passed, without the trimming and upper-casing applied to the
                ' fields. This is the text that the delete at the start and DeleteForFile match.
                .Parameters.AddWithValue("@SourceFile", SourceFile)
                ' Each line is its own statement, with no transaction around the import. A failure
                ' part-way stops the import, and the initial delete and the earlier lines stay in
                ' place.
                .ExecuteNonQuery()
                ' Like the other write methods here, the shared connection is closed as soon as
                ' each statement has run, here once per line.
                SQLCompact.Connection.Close()
            End With
        Next
    End Sub
    ''' <summary>
    ''' Builds the INSERT or UPDATE from FieldsToUpdate, so a caller can write only some columns by
    ''' setting that list. An ID of -1 means take the next number after the current maximum, and the
    ''' row is then always inserted.
    ''' </summary>
    Public Sub Save()
        Dim TableName As String = "GIS_Projects"
        Dim KeyName As String = "ID"
        Dim cmd As New SqlCeCommand
        Dim strSQL As String
        Dim strFields() As String
        Dim FieldID As Integer
        Dim strField As String
        Dim DateField As Integer
        Dim FieldsUpdated As Integer
        Dim strFieldsUpdated As String
        ' Example: with a current maximum of 41, ID becomes 42 and IsNew is forced on. Even an
        ' object loaded by Read is then inserted as a new row.
        If ID = -1 Then
            ID = SQLCompact.TableMaxValue(TableName, KeyName, "") + 1
            IsNew = True
        End If
        ' After this line, the list holds the table's real column names.
        If FieldsToUpdate = "*" Then FieldsToUpdate = SQLCompact.Table_FieldNames(TableName, False, ",")
        strFieldsUpdated = clsDL.MvPrefixBy(FieldsToUpdate, "@", ",")
        ' IsNew alone chooses the statement. An object from Read has it cleared and is updated by
        ' its ID, while one built with New is inserted.
        If IsNew Then
            strSQL = clsDL.BuildInsertCommand(TableName, FieldsToUpdate, ",")
        Else
            ' Parameters are added below only for the names in FieldsToUpdate, so every parameter
            ' the built statement uses must come from that list.
            strSQL = clsDL.BuildUpdateCommand(TableName, FieldsToUpdate, KeyName, ",")
        End If
        cmd = SQLCompact.OpenCommand(strSQL)
        ' Split keeps any spaces around names, so the list must have none. "ID, Zoom" would add
        ' the parameter "@ Zoom" and ask PropertyGet for " Zoom".
        strFields = Split(FieldsToUpdate, ",")
        ' UBound is the last index, so the loop covers every listed field. For example, "ID,Zoom"
        ' gives UBound 1 and two parameters.
        FieldsUpdated = UBound(strFields)
        With cmd
            .Parameters.Clear()
            ' Each listed field gets exactly one parameter, named "@" plus the field name.
            For FieldID = 0 To FieldsUpdated
                strField = strFields(FieldID).ToString()
                ' MvSearch gives the field's place in DateFields, or 0 when the field is not
                ' listed there.
                DateField = clsDL.MvSearch(DateFields, strField, ",")
                ' Only fields named in DateFields get date handling; every other field is sent as
                ' the property value read by name.
                If DateField > 0 Then
                    If Len(strField) = 0 Then
                        .Parameters.AddWithValue("@" & strField, DBNull.Value)
                    Else
                        ' A value that IsDate accepts is converted with CDate, and any other
                        ' value, such as empty text, is stored as NULL. CObj makes the first
                        ' branch an Object, so it and DBNull.Value share one type.
                        .Parameters.AddWithValue("@" & strField,
                                                 If(IsDate(clsDL.PropertyGet(Me, strField)),
                                                     CObj(CDate(clsDL.PropertyGet(Me, strField))), DBNull.Value))
                    End If
                Else
                    .Parameters.AddWithValue("@" & strField, clsDL.PropertyGet(Me, strField))
                End If
            Next
            ' One statement writes the whole row. Nothing is written if it fails, but the
            ' connection is then left open because Close is not reached.
            .ExecuteNonQuery()
            SQLCompact.Connection.Close()
        End With
        cmd.Dispose()
    End Sub
    ''' <summary>
    ''' Writes every column explicitly, in a fixed order, instead of building the statement from
    ''' FieldsToUpdate.
    ''' </summary>
    Public Sub SaveOriginal()
        Dim strSQL As String
        Dim Cmd As New SqlCeCommand
        ' The same -1 rule as Save: take the next ID and insert.
        If ID = -1 Then
            ID = SQLCompact.TableMaxValue("GIS_Projects", "ID", "") + 1
            IsNew = True
        End If
        ' Unlike Save, the column list is fixed, and FieldsToUpdate and DateFields are ignored.
        ' ShowTraffic, Tilt and SourceFile appear in neither statement, so this method never
        ' writes them.
        If IsNew Then
            ' Both statements fill the GoogleKey column from the parameter @Key, so one set of
            ' parameters serves either statement.
            strSQL = "INSERT INTO GIS_Projects (ID,ProjectName,MapType,DisableClear,DisableDefaultUI,DisableDoubleClickZoom,DisableKeyboardShortCuts,Draggable,EnableMapTypeControl,MapTypeControlPosition,MapTypeControlStyle,EnableOverviewMapControl,OverviewMapControlOpen,EnablePanControl,PanControlPosition,EnableReverseGeocoding,EnableRotateControl,RotateControlPosition,EnableScaleControl,ScaleControlPosition,ScaleControlStype,EnableScrollWheelZoom,EnableStreetViewControl,StreetViewPosition,EnableZoomControl,ZoomControlPosition,ZoomControlStyle,NavigationControlPosition,NavigationControlStyle,IsSensor,GoogleKey,Zoom,Latitude,Longitude,APIVersion) " &
                     "VALUES (@ID,@ProjectName,@MapType,@DisableClear,@DisableDefaultUI,@DisableDoubleClickZoom,@DisableKeyboardShortCuts,@Draggable,@EnableMapTypeControl,@MapTypeControlPosition,@MapTypeControlStyle,@EnableOverviewMapControl,@OverviewMapControlOpen,@EnablePanControl,@PanControlPosition,@EnableReverseGeocoding,@EnableRotateControl,@RotateControlPosition,@EnableScaleControl,@ScaleControlPosition,@ScaleControlStype,@EnableScrollWheelZoom,@EnableStreetViewControl,@StreetViewPosition,@EnableZoomControl,@ZoomControlPosition,@ZoomControlStyle,@NavigationControlPosition,@NavigationControlStyle,@IsSensor,@Key,@Zoom,@Latitude,@Longitude,@APIVersion)"
        Else
            ' Every listed column is set from the current properties, so an update overwrites all
            ' of them even when only one property changed.
            strSQL = "UPDATE GIS_Projects SET " &
                     "ID = @ID, " &
                     "ProjectName = @ProjectName, " &
                     "MapType = @MapType, " &
                     "DisableClear = @DisableClear, " &
                     "DisableDefaultUI = @DisableDefaultUI, " &
                     "DisableDoubleClickZoom = @DisableDoubleClickZoom, " &
                     "DisableKeyboardShortCuts = @DisableKeyboardShortCuts, " &
                     "Draggable = @Draggable, " &
                     "EnableMapTypeControl = @EnableMapTypeControl, " &
                     "MapTypeControlPosition = @MapTypeControlPosition, " &
                     "MapTypeControlStyle = @MapTypeControlStyle, " &
                     "EnableOverviewMapControl = @EnableOverviewMapControl, " &
                     "OverviewMapControlOpen = @OverviewMapControlOpen, " &
                     "EnablePanControl = @EnablePanControl, " &
                     "PanControlPosition = @PanControlPosition, " &
                     "EnableReverseGeocoding = @EnableReverseGeocoding, " &
                     "EnableRotateControl = @EnableRotateControl, " &
                     "RotateControlPosition = @RotateControlPosition, " &
                     "EnableScaleControl = @EnableScaleControl, " &
                     "ScaleControlPosition = @ScaleControlPosition, " &
                     "ScaleControlStype = @ScaleControlStype, " &
                     "EnableScrollWheelZoom = @EnableScrollWheelZoom, " &
                     "EnableStreetViewControl = @EnableStreetViewControl, " &
                     "StreetViewPosition = @StreetViewPosition, " &
                     "EnableZoomControl = @EnableZoomControl, " &
                     "ZoomControlPosition = @ZoomControlPosition, " &
                     "ZoomControlStyle = @ZoomControlStyle, " &
                     "NavigationControlPosition = @NavigationControlPosition, " &
                     "NavigationControlStyle = @NavigationControlStyle, " &
                     "IsSensor = @IsSensor, " &
                     "GoogleKey = @Key, " &
                     "Zoom = @Zoom, " &
                     "Latitude = @Latitude, " &
                     "Longitude = @Longitude, " &
                     "APIVersion = @APIVersion " &
                     "WHERE ID = @ID"
        End If
        Cmd = SQLCompact.OpenCommand(strSQL)
        With Cmd
            .Parameters.Clear()
            ' ID appears in both SET and WHERE, so an update never changes the key.
            .Parameters.AddWithValue("@ID", Val(ID))
            ' Text properties go in unchanged; unlike ImportFile, nothing here trims or
            ' upper-cases them.
            .Parameters.AddWithValue("@ProjectName", ProjectName)
            .Parameters.AddWithValue("@MapType", MapType)
            .Parameters.AddWithValue("@DisableClear", DisableClear)
            .Parameters.AddWithValue("@DisableDefaultUI", DisableDefaultUI)
            .Parameters.AddWithValue("@DisableDoubleClickZoom", DisableDoubleClickZoom)
            .Parameters.AddWithValue("@DisableKeyboardShortCuts", DisableKeyboardShortCuts)
            .Parameters.AddWithValue("@Draggable", Draggable)
            .Parameters.AddWithValue("@EnableMapTypeControl", EnableMapTypeControl)
            .Parameters.AddWithValue("@MapTypeControlPosition", MapTypeControlPosition)
            .Parameters.AddWithValue("@MapTypeControlStyle", MapTypeControlStyle)
            .Parameters.AddWithValue("@EnableOverviewMapControl", EnableOverviewMapControl)
            .Parameters.AddWithValue("@OverviewMapControlOpen", OverviewMapControlOpen)
            .Parameters.AddWithValue("@EnablePanControl", EnablePanControl)
            .Parameters.AddWithValue("@PanControlPosition", PanControlPosition)
            .Parameters.AddWithValue("@EnableReverseGeocoding", EnableReverseGeocoding)
            .Parameters.AddWithValue("@EnableRotateControl", EnableRotateControl)
            .Parameters.AddWithValue("@RotateControlPosition", RotateControlPosition)
            .Parameters.AddWithValue("@EnableScaleControl", EnableScaleControl)
            .Parameters.AddWithValue("@ScaleControlPosition", ScaleControlPosition)
            .Parameters.AddWithValue("@ScaleControlStype", ScaleControlStype)
            .Parameters.AddWithValue("@EnableScrollWheelZoom", EnableScrollWheelZoom)
            .Parameters.AddWithValue("@EnableStreetViewControl", EnableStreetViewControl)
            .Parameters.AddWithValue("@StreetViewPosition", StreetViewPosition)
            .Parameters.AddWithValue("@EnableZoomControl", EnableZoomControl)
            .Parameters.AddWithValue("@ZoomControlPosition", ZoomControlPosition)
            .Parameters.AddWithValue("@ZoomControlStyle", ZoomControlStyle)
            .Parameters.AddWithValue("@NavigationControlPosition", NavigationControlPosition)
            .Parameters.AddWithValue("@NavigationControlStyle", NavigationControlStyle)
            .Parameters.AddWithValue("@IsSensor", IsSensor)
            ' The column is named Key while the property is GoogleKey.
            .Parameters.AddWithValue("@Key", GoogleKey)
            ' Val turns these numeric properties into Double before they are passed as parameters.
            .Parameters.AddWithValue("@Zoom", Val(Zoom))
            .Parameters.AddWithValue("@Latitude", Val(Latitude))
            .Parameters.AddWithValue("@Longitude", Val(Longitude))
            .Parameters.AddWithValue("@APIVersion", APIVersion)
            .ExecuteNonQuery()
            SQLCompact.Connection.Close()
        End With
        Cmd.Dispose()
    End Sub
    ''' <summary>
    ''' Sets up the shared clsFineUI.Grid for this table and loads it into grdViews. When both
    ''' SearchField and SearchFor are given, the rows are filtered with a LIKE on that field.
    ''' </summary>
    Public Shared Sub ShowGrid(ByRef grdViews As Grid, SearchField As String, SearchFor As String)
        ' The grid settings are shared, so they are cleared first to drop anything left from a
        ' previous table.
        clsFineUI.Grid.Clear(grdViews, "", "")
        ' The grid is bound to this table with ID as its row key, the same value that Read,
        ' DeleteByID and Delete take.
        clsFineUI.Grid.TableName = "GIS_Projects"
        clsFineUI.Grid.DataKeyNames = "ID"
        ' 21 rows per page. Paging is not done by the database, so every matching row is loaded
        ' and then paged.
        clsFineUI.Grid.PageSize = 21
        clsFineUI.Grid.AllowPaging = True
        clsFineUI.Grid.AllowSorting = True
        clsFineUI.Grid.LoadMask = False
        clsFineUI.Grid.Title = "GIS Projects"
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
        ' The tooltip shows ProjectName, the column the rows are sorted by below. ProjectName is
        ' also the only column added with True in its sixth argument.
        clsFineUI.Grid.ToolTipField = "ProjectName"
        clsFineUI.Grid.IsDatabasePaging = False
        clsFineUI.Grid.ShowGridHeader = True
        clsFineUI.Grid.EnableHeaderMenu = True
        clsFineUI.Grid.EnableColumnHide = True
        ' Only seven columns are added: ID, ProjectName, MapType, Zoom, Latitude, Longitude and
        ' APIVersion. The flags and control settings are not shown, and Zoom is the only
        ' right-aligned column.
        clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "50", TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("ProjectName", "Project Name", "{0}", "", "", True, "90", TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("MapType", "Map Type", "{0}", "", "", False, "90", TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("Zoom", "Zoom", "{0}", "", "", False, "50", TextAlign.Right, False)
        clsFineUI.Grid.AddColumn("Latitude", "Latitude", "{0}", "", "", False, "50", TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("Longitude", "Longitude", "{0}", "", "", False, "50", TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("APIVersion", "API Version", "{0}", "", "", False, "50", TextAlign.Left, False)
        clsFineUI.Grid.AddEditCloneDelete()
        clsFineUI.Grid.AddLikeComment()
        ' Len returns 0 for Nothing, so a missing field or search text simply shows all rows.
        If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
            ' The field name goes into the filter only when it matches one of the table's columns,
            ' because it is placed inside brackets rather than passed as a value.
            If clsDL.MvSearch(SQLCompact.Table_FieldNames("GIS_Projects", False, ","), SearchField, ",") > 0 Then
                ' Single quotes in the search text are doubled so the text stays inside the
                ' literal. For example, O'Brien becomes '%O''Brien%'.
                clsFineUI.Grid.Filter = "[" & SearchField & "] like '%" & SearchFor.Replace("'", "''") & "%'"
            End If
        End If
        ' Filter and OrderBy are set before the select command is built from them.
        clsFineUI.Grid.OrderBy = "ProjectName"
        ' When SearchField is not one of the columns, for example "Foo", no Filter is set above.
        ' The command built here then selects every row, ordered by ProjectName.
        clsFineUI.Grid.BuildSelectCommand()
        ' Set after the select command is built and before Update, the call that loads the rows
        ' into the grid.
        clsFineUI.Grid.UseSQLCompact = True
        clsFineUI.Grid.Update(Nothing)
    End Sub
End Class
