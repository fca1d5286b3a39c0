' Shows a GIS map page: every request rebuilds the top toolbar, and only the first request
' resolves a project and draws the map. That project comes from the "Portfolio" parameter; an
' empty value gives default project properties. MapSetup centres and configures BingMap1 from the
' project, and LoadGISProjects then builds treeMap and the map layers from the GIS_Layers and
' gis_pushpins tables. BingMap1 and treeMap are the shared state. MapSetup must run before
' LoadGISProjects, since the latter starts by calling BingMap1.Reset. Ticking a layer node writes
' its IsVisible flag and reloads the page, so the tree and map are rebuilt from the database.
Imports BingMaps.BingMaps
Imports Kimmo

Public Class frmGIS
    Inherits System.Web.UI.Page
    Private WithEvents cmdProject As FineUI.SplitButton
    Private WithEvents cmdProjectNew As FineUI.MenuButton
    Private WithEvents cmdZoomIn As FineUI.Button
    Private WithEvents cmdZoomOut As FineUI.Button


    Private strLat As String
    Private strLon As String
    Private WithEvents cmdMapType As FineUI.SplitButton
    Private WithEvents cmdMapTypeHybrid As FineUI.MenuButton
    Private WithEvents cmdMapTypeRoadmap As FineUI.MenuButton
    Private WithEvents cmdMapTypeSatellite As FineUI.MenuButton
    Private WithEvents cmdMapTypeTerrain As FineUI.MenuButton
    Private WithEvents cmdMapFileTypes As FineUI.Button
    Private WithEvents cmdMapItems As FineUI.Button
    Private WithEvents cmdMapLayers As FineUI.Button
    Private WithEvents cmdPushpins As FineUI.Button
    Private WithEvents cmdIcons As FineUI.Button
    ''' <summary>
    ''' The toolbar buttons are created in code, so they are added on every request, postbacks
    ''' included, before the IsPostBack test; otherwise the WithEvents handlers for cmdProject and
    ''' cmdProjectNew would have no control to raise their Click events on a postback.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.cmdProject = Kimmo.clsFineUI.ToolBar.AddSplitButton(Me.tlbTopMap, "cmdProject", "Projects", FineUI.Icon.DatabaseEdit, "", "Maintain projects")
        Me.cmdIcons = Kimmo.clsFineUI.ToolBar.AddButton(Me.tlbTopMap, "cmdIcons", "Icons", FineUI.Icon.TagBlue, "", "", "frmGISIcons.aspx")
        Me.cmdProjectNew = Kimmo.clsFineUI.ToolBar.AddButtonMenuButton(Me.cmdProject, "cmdProjectNew", "New", True, FineUI.Icon.Add, "", "", "")
        Me.cmdMapLayers = Kimmo.clsFineUI.ToolBar.AddButton(Me.tlbTopMap, "cmdMapLayers", "Layers", FineUI.Icon.TagBlue, "", "", "frmGISLayers.aspx")
        Me.cmdPushpins = Kimmo.clsFineUI.ToolBar.AddButton(Me.tlbTopMap, "cmdPushpins", "Pushpins", FineUI.Icon.TagBlue, "", "", "frmGISPushpins.aspx")
        Kimmo.clsFineUI.ToolBar.AddFill(Me.tlbTopMap)
        Me.cmdMapFileTypes = Kimmo.clsFineUI.ToolBar.AddButton(Me.tlbTopMap, "cmdMapFileTypes", "File Types", FineUI.Icon.Shape, "", "", "frmGISFileTypes.aspx")
        Me.cmdMapItems = Kimmo.clsFineUI.ToolBar.AddButton(Me.tlbTopMap, "cmdMapItems", "Items", FineUI.Icon.Shape, "", "", "frmGISItems.aspx")
        ' On a postback nothing beyond the toolbar is done here; the map and tree are set up only
        ' on the first request.
        If IsPostBack Then
        Else
            Kimmo.WebSite.Directory_Create("GIS")
            Kimmo.WebSite.Directory_Create("Charts")
            Dim strPortfolio As String = Kimmo.SQLCompact.GetParameter("Portfolio")
            Dim strGIS As String = "0"
            Dim clsGISP As New clsGISProjects
            ' With no portfolio, strGIS stays "0", so the root node becomes "map-0" and the layer
            ' query looks for ProjectID = 0.
            If Len(strPortfolio) = 0 Then
                clsGISP.SetDefaultProperties()
                BingMap1.ShowCurrentPosition = True
            Else
                strGIS = clsPortfolio.GISProjectIDByDescription(strPortfolio)
                ' If the portfolio maps to an ID with no GIS_Projects row, the method leaves
                ' before MapSetup and LoadGISProjects, so the map is not configured and the tree
                ' is not filled.
                If Not Kimmo.SQLCompact.RecordExists("GIS_Projects", "ID", strGIS, "long") Then Exit Sub
                ' The resolved project and portfolio are stored as settings for later requests.
                Kimmo.clsDL.SaveSetting("gisproject", strGIS)
                Kimmo.clsDL.SaveSetting("gisportfolio", strPortfolio)
                clsGISP.Read(strGIS)

            End If
            MapSetup(BingMap1, clsGISP)
            LoadGISProjects(strGIS, strPortfolio)
        End If
    End Sub
    ''' <summary>
    ''' Builds one root node for the project, one checkable child per layer, and under each pushpin
    ''' layer one node per pin flagged ShowOnTree. In parallel it builds BingMap.Layer and PushPin
    ''' objects, handing only visible layers and visible pins to the map.
    ''' </summary>
    Private Sub LoadGISProjects(ByVal strGIS As String, ByVal strPortfolio As String)
        Dim cNode As FineUI.TreeNode
        Dim cPNode As FineUI.TreeNode
        BingMap1.Reset()
        treeMap.Nodes.Clear()
        cNode = New FineUI.TreeNode
        ' NodeID carries the "map-", "lyr" or "pn" prefix, and CommandName and CommandArgument
        ' carry the kind and the bare ID that treeMap_NodeCheck reads back.
        cNode.NodeID = "map-" & strGIS
        cNode.EnableCheckBox = False
        cNode.Expanded = True
        cNode.Text = strPortfolio
        cNode.EnablePostBack = True
        cNode.AutoPostBack = True
        cNode.CommandName = "map"
        cNode.CommandArgument = strGIS
        treeMap.Nodes.Add(cNode)
        Dim dt As DataTable, dr As DataRow
        Dim strLID As String, strLDescription As String, strLIconFile As String
        Dim strLOfTypeName As String, strSetToBounds As String, strLIsVisible As String
        ' Val reduces strGIS to a number before it is joined into the SQL text; for example
        ' "12abc" becomes 12 and an empty string becomes 0.
        dt = Kimmo.SQLCompact.OpenDataTable("select ID,Description,DefaultIcon,IsVisible,IconFile,OfTypeName,SetToBounds from GIS_Layers where ProjectID = " & Val(strGIS))

        For Each dr In dt.Rows
            strLID = dr.Item("ID").ToString
            strLDescription = dr.Item("Description").ToString
            strLIconFile = dr.Item("IconFile").ToString
            strLIsVisible = dr.Item("IsVisible").ToString
            strLOfTypeName = dr.Item("OfTypeName").ToString
            strSetToBounds = dr.Item("SetToBounds").ToString
            cPNode = New FineUI.TreeNode
            cPNode.NodeID = "lyr" & strLID
            cPNode.Text = strLDescription
            ' Only the exact text "Y" counts as true here and in every other flag test below; "y",
            ' "N" or an empty value all give False.
            cPNode.Checked = IIf(strLIsVisible = "Y", True, False)
            cPNode.EnableCheckBox = True
            cPNode.EnablePostBack = True
            cPNode.AutoPostBack = True
            cPNode.CommandName = "lyr"
            cPNode.CommandArgument = strLID
            If Len(strLIconFile) > 0 Then
                cPNode.IconUrl = strLIconFile
            Else
                cPNode.Icon = FineUI.Icon.Shape
            End If
            cNode.Nodes.Add(cPNode)
            Dim bmLayer As BingMap.Layer
            bmLayer = New BingMap.Layer
            bmLayer.ID = "lyr" & strLID
            bmLayer.Description = strLDescription
            bmLayer.SetToBounds = IIf(strSetToBounds = "Y", True, False)
            bmLayer.Visible = IIf(strLIsVisible = "Y", True, False)
            ' Only "pushpin" layers get map objects and child nodes; "polyline", "polygon" and any
            ' other type still appear in the tree as a layer node but add nothing to the map.
            Select Case strLOfTypeName.ToLower
                Case "pushpin"
                    bmLayer.OfType = BingMap.LayerType.Pushpin
                    ' A hidden layer is not passed to BingMap1, although its pins are still read
                    ' and added to bmLayer below.
                    If strLIsVisible = "Y" Then BingMap1.AddLayer(bmLayer)
                    Dim dtPin As DataTable
                    dtPin = Kimmo.SQLCompact.OpenDataTable("select * from gis_pushpins where layerid = " & Val(strLID))

                    For Each drPin As DataRow In dtPin.Rows
                        Dim strPinID As String, strPText As String, strLat As String, strLng As String
                        Dim strIconURL As String, strDraggable As String, strVisible As String
                        Dim strShowToolTip As String, strShowOnTree As String
                        Dim strToolTip As String, strTitle As String
                        Dim strShowText As String
                        Dim cPinNode As FineUI.TreeNode
                        strPinID = drPin.Item("ID").ToString
                        strPText = drPin.Item("pText").ToString
                        strLat = drPin.Item("Lat").ToString
                        strLng = drPin.Item("Lng").ToString
                        strIconURL = drPin.Item("IconURL").ToString
                        strDraggable = drPin.Item("Draggable").ToString
                        strVisible = drPin.Item("IsVisible").ToString
                        strShowOnTree = drPin.Item("ShowOnTree").ToString
                        strShowToolTip = drPin.Item("ShowToolTip").ToString
                        strToolTip = drPin.Item("ToolTip").ToString
                        strTitle = drPin.Item("Title").ToString
                        strShowText = drPin.Item("ShowText").ToString
                        ' The tree node is optional, but the map pin is built for every row
                        ' whatever ShowOnTree says.
                        If strShowOnTree = "Y" Then
                            cPinNode = New FineUI.TreeNode
                            cPinNode.NodeID = "pn" & strPinID
                            cPinNode.Text = strPText
                            cPinNode.Checked = IIf(strVisible = "Y", True, False)
                            cPinNode.EnableCheckBox = True
                            cPinNode.EnablePostBack = True
                            cPinNode.AutoPostBack = True
                            cPinNode.CommandName = "pn"
                            cPinNode.CommandArgument = strPinID
                            ' Tree icon order: the pin's own IconURL, then the layer's IconFile,
                            ' then the stock Shape icon.
                            If Len(strIconURL) > 0 Then
                                cPinNode.IconUrl = strIconURL
                            ElseIf Len(strLIconFile) > 0 Then
                                cPinNode.IconUrl = strLIconFile
                            Else
                                cPinNode.Icon = FineUI.Icon.Shape
                            End If
                            cPNode.Nodes.Add(cPinNode)
                        End If
                        Dim bp As BingMap.PushPin
                        bp = New BingMap.PushPin
                        bp.ID = "pn" & strPinID
                        ' The map pin uses the same pin-then-layer fallback but has no stock
                        ' default, so with both empty IconURL stays empty.
                        If Len(strLIconFile) > 0 And Len(strIconURL) = 0 Then
                            strIconURL = strLIconFile
                        End If
                        ' Every "~/" is removed, so "~/images/pin.png" becomes "images/pin.png".
                        bp.IconURL = strIconURL.Replace("~/", "")
                        bp.Draggable = IIf(strDraggable = "Y", True, False)
                        ' Val always reads a dot as the decimal separator, so "60.17" gives 60.17,
                        ' and a blank or non-numeric value gives 0.
                        bp.Lat = Val(strLat)
                        bp.Lng = Val(strLng)
                        bp.Visible = IIf(strVisible = "Y", True, False)
                        bp.ShowText = IIf(strShowText = "Y", True, False)
                        bp.ToolTip = strToolTip
                        bp.Text = strPText
                        bp.Title = strTitle
                        ' The ToolTip property is always filled, but SetToolTip is called only
                        ' when ShowToolTip is "Y".
                        If strShowToolTip = "Y" Then
                            bp.SetToolTip(strToolTip)
                        End If
                        ' Pins whose IsVisible is not "Y" are built but never attached to the
                        ' layer.
                        If strVisible = "Y" Then bmLayer.AddPushpin(bp)
                    Next drPin
                Case "polyline"

                Case "polygon"

            End Select

        Next dr
    End Sub

    ''' <summary>
    ''' Centres the map on the project's Latitude and Longitude at its Zoom, with each value passed
    ''' through Val. It starts in Hybrid and registers Road, AerialHD, Terrain and Hybrid as
    ''' selectable types. UseGoogle and UseNewLine are set through the BingMap type name rather than
    ''' through the instance.
    ''' </summary>
    Private Sub MapSetup(ByVal bMap As BingMap, ByVal clsGISP As clsGISProjects)
        With BingMap1
            BingMap.UseGoogle = True
            .Lat = Val(clsGISP.Latitude)
            .Lng = Val(clsGISP.Longitude)
            .Zoom = Val(clsGISP.Zoom)
            .BingMapKey = "YOUR_BING_MAPS_KEY"
            BingMap.UseNewLine = True
            .MapType = BingMap.MapTypeEnum.Hybrid
            .AddMapType(BingMap.MapTypeEnum.Road)
            .AddMapType(BingMap.MapTypeEnum.AerialHD)
            .AddMapType(BingMap.MapTypeEnum.Terrain)
            .AddMapType(BingMap.MapTypeEnum.Hybrid)
        End With
    End Sub
    ''' <summary>
    ''' Copies the project's settings onto an Artem GoogleMap: each "Y"/other flag becomes a
    ''' Boolean, and coordinates and zoom go through Val. The key is replaced only when the
    ''' project's GoogleKey is non-empty; the rest are assigned as stored.
    ''' </summary>
    Private Sub InitialMapSetup(ByRef kMap As Global.Artem.Google.UI.GoogleMap, ByVal clsGISP As clsGISProjects)
        kMap.DisableClear = IIf(clsGISP.DisableClear = "Y", True, False)
        kMap.DisableDefaultUI = IIf(clsGISP.DisableDefaultUI = "Y", True, False)
        kMap.DisableDoubleClickZoom = IIf(clsGISP.DisableDoubleClickZoom = "Y", True, False)
        kMap.DisableKeyboardShortcuts = IIf(clsGISP.DisableKeyboardShortCuts = "Y", True, False)
        kMap.Draggable = IIf(clsGISP.Draggable = "Y", True, False)
        kMap.EnableMapTypeControl = IIf(clsGISP.EnableMapTypeControl = "Y", True, False)
        kMap.EnableOverviewMapControl = IIf(clsGISP.EnableOverviewMapControl = "Y", True, False)
        kMap.OverviewMapControlOptions.Opened = IIf(clsGISP.OverviewMapControlOpen = "Y", True, False)
        kMap.EnablePanControl = IIf(clsGISP.EnablePanControl = "Y", True, False)
        kMap.EnableReverseGeocoding = IIf(clsGISP.EnableReverseGeocoding = "Y", True, False)
        kMap.EnableRotateControl = IIf(clsGISP.EnableRotateControl = "Y", True, False)
        kMap.EnableScaleControl = IIf(clsGISP.EnableScaleControl = "Y", True, False)
        kMap.EnableScrollWheelZoom = IIf(clsGISP.EnableScrollWheelZoom = "Y", True, False)
        kMap.EnableStreetViewControl = IIf(clsGISP.EnableStreetViewControl = "Y", True, False)
        kMap.EnableZoomControl = IIf(clsGISP.EnableZoomControl = "Y", True, False)
        kMap.IsSensor = IIf(clsGISP.IsSensor = "Y", True, False)
        If Len(clsGISP.GoogleKey) > 0 Then kMap.Key = clsGISP.GoogleKey.ToString
        kMap.Latitude = Val(clsGISP.Latitude.ToString)
        kMap.Longitude = Val(clsGISP.Longitude.ToString)
        kMap.ShowTraffic = IIf(clsGISP.ShowTraffic = "Y", True, False)
        kMap.Zoom = Val(clsGISP.Zoom)
        kMap.ApiVersion = clsGISP.APIVersion
        kMap.MapType = clsGISP.MapTypeID
        kMap.ZoomControlOptions.Style = clsGISP.ZoomControlStyleID
        kMap.MapTypeControlOptions.Position = clsGISP.MapTypeControlPositionID
        kMap.MapTypeControlOptions.ViewStyle = clsGISP.MapTypeControlStyleID
    End Sub
    Private Sub cmdProjectNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProjectNew.Click
        Kimmo.WebSite.GotoPage("frmGISProjects.aspx?action=new")
    End Sub

    Private Sub cmdProject_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProject.Click
        Kimmo.WebSite.GotoPage("frmGISProjects.aspx")
    End Sub
    ''' <summary>
    ''' Adds one to the saved "zoom" setting; a missing or non-numeric value reads as 0, so the
    ''' first click stores 1, and no upper limit is applied.
    ''' </summary>
    Private Sub cmdZoomIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdZoomIn.Click
        Dim intZoom As Integer
        intZoom = Val(Kimmo.clsDL.ReadSetting("zoom"))
        intZoom = intZoom + 1
        Kimmo.clsDL.SaveSetting("zoom", intZoom)

    End Sub

    ''' <summary>
    ''' Subtracts one from the saved "zoom" setting with no lower limit, so starting from an unset
    ''' value it stores -1.
    ''' </summary>
    Private Sub cmdZoomOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdZoomOut.Click
        Dim intZoom As Integer
        intZoom = Val(Kimmo.clsDL.ReadSetting("zoom"))
        intZoom = intZoom - 1
        Kimmo.clsDL.SaveSetting("zoom", intZoom)
    End Sub

    ''' <summary>
    ''' Only layer nodes are acted on; "map" and "pn" nodes fall through. A layer's IsVisible flag
    ''' is written from the new check state, and the page then opens itself again, so Page_Load runs
    ''' as a first request and rebuilds everything.
    ''' </summary>
    Private Sub treeMap_NodeCheck(ByVal sender As Object, ByVal e As FineUI.TreeCheckEventArgs) Handles treeMap.NodeCheck
        Dim strCheckEnabled As Boolean = True, strType As String, strID As String, varChecked As Boolean
        With e.Node
            strType = .CommandName()
            strID = .CommandArgument()
            varChecked = .Checked()
        End With
        Select Case strType
            Case "map"
            Case "lyr"
                If varChecked = False Then
                    Kimmo.SQLCompact.RunQuery("update [gis_layers] set IsVisible = 'N' where ID = " & Val(strID), True)
                ElseIf varChecked = strCheckEnabled Then
                    Kimmo.SQLCompact.RunQuery("update [gis_layers] set IsVisible = 'Y' where ID = " & Val(strID), True)
                End If
                Kimmo.WebSite.GotoPage("frmGIS.aspx")
            Case "pn"

        End Select

    End Sub

    ''' <summary>
    ''' Tree nodes post back with a CommandName and CommandArgument, but no command is acted on
    ''' here.
    ''' </summary>
    Private Sub treeMap_NodeCommand(ByVal sender As Object, ByVal e As FineUI.TreeCommandEventArgs) Handles treeMap.NodeCommand

    End Sub
End Class
