Imports Xunit

Public Class GisTests
    Inherits SiteTests

    Public Sub New(ByVal site As SiteFixture)
        MyBase.New(site)
    End Sub

    <Fact>
    Public Sub Layer_hidden_through_the_map_tree_is_saved_and_left_off_the_map()
        ' This test signs in directly and then fills each form itself, instead of using Open.
        Dim b = Site.SignIn()
        ' A map project, the layer type, file type and icon a layer names, one layer with a pin, and the portfolio showing that map.
        b.Get(Site.Url("frmGISProjects.aspx?action=new"))
        ' An ID of -1 marks a new record on every form below.
        b.Post(P & "buttSave", P & "txtBID", "-1", P & "txtBProjectName", "city", P & "txtBZoom", "10", P & "txtBLatitude", "-25.75", P & "txtBLongitude", "28.19")
        ' Each entry is "page:field:value", giving the item, file type and icon names that the
        ' layer's combos select next.
        For Each lookup In {"frmGISItems:txtBItemName:pushpin", "frmGISFileTypes:txtBFileTypeName:none", "frmGISIcons:txtBIconName:school"}
            Dim a = lookup.Split(":"c)
            b.Get(Site.Url(a(0) & ".aspx?action=new"))
            b.Post(P & "buttSave", P & "txtBID", "-1", P & a(1), a(2))
        Next
        b.Get(Site.Url("frmGISLayers.aspx?action=new"))
        ' Lower-case names saved earlier are offered title-cased ("City", "Pushpin", "School"). A
        ' ticked checkbox is posted as its value plus its _cb field.
        b.Post(P & "buttSave", P & "txtBID", "-1", P & "txtBDescription", "clinics", P & "cboProjectName", "City", P & "cboOfTypeName", "Pushpin",
               P & "cboDefaultIcon", "School", P & "chkIsVisible", "1", P & "chkIsVisible_cb", "on")
        b.Get(Site.Url("frmGISPushpins.aspx?action=new"))
        b.Post(P & "buttSave", P & "txtBID", "-1", P & "cboLayerName", "Clinics", P & "txtBTitle", "main clinic", P & "txtBLat", "-25.7", P & "txtBLng", "28.2",
               P & "cboIconName", "School", P & "chkIsVisible", "1", P & "chkIsVisible_cb", "on", P & "chkShowOnTree", "1", P & "chkShowOnTree_cb", "on")
        b.Get(Site.Url("frmPortfolio.aspx?action=edit&id=1"))
        b.Post(P & "buttSave", P & "txtBID", "1", P & "txtBDescription", "Portfolio 1", P & "cboBoxGISProjectName", "City")
        ' Posts a grid command event for the first row of the portfolio grid.
        b.Post(P & "grdViews", "__EVENTARGUMENT", "cmd$0$8")

        b.Get(Site.Url("frmGIS.aspx"))
        ' The map centre and zoom come from the project saved above.
        Assert.Contains("Centre -25.75, 28.19 zoom 10", b.Html)
        Assert.Contains(">Main Clinic</td>", b.Html)
        ' Untick the layer and keep its pin ticked.
        b.Post(P & "treeMap", "__EVENTARGUMENT", "chk$0_0", P & "treeMap", "1", P & "treeMap_chk", "0_0_0")

        ' Node 0_0 (the layer) is now rendered without "checked", so the unticked state was saved.
        Assert.Contains("value=""0_0"" onclick", b.Html)
        ' The pin's own tick was kept, yet it is left off the map because its layer is hidden.
        Assert.DoesNotContain(">Main Clinic</td>", b.Html)
    End Sub

    <Fact>
    Public Sub Items_csv_file_is_imported_through_the_items_page()
        Dim b = Open("frmGISItems.aspx")
        ' The lines hold blanks around " river " and a second column. The page shows the names
        ' trimmed, upper-cased and in file order.
        b.PostFile(P & "btUpload", P & "FileToUpload", "items.csv", "road,x" & vbCrLf & " river ,x" & vbCrLf)
        Assert.Matches(">ROAD<[\s\S]*>RIVER<", b.Html)
    End Sub

    <Fact>
    Public Sub Layer_is_saved_with_its_file_type_and_icon_left_at_none()
        Dim b = Open("frmGISLayers.aspx?action=new")
        ' "None" in both combos must still save a layer.
        b.Post(P & "buttSave", P & "txtBID", "-1", P & "txtBDescription", "rivers", P & "cboSourceFileTypeName", "None", P & "cboDefaultIcon", "None")
        Assert.Contains(">Rivers<", b.Html)
    End Sub

End Class
