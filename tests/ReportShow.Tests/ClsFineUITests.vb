Imports System.IO
Imports System.Web.UI
Imports Kimmo
Imports Xunit

' Kimmo.clsFineUI: the grid set-up and its lookups, and toolbar controls across postbacks.
Public Class ClsFineUITests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test gets its own file name. Dispose
    ''' deletes it, and File.Delete does not throw when a test never created the file.
    ''' </summary>
    Private ReadOnly DbFile As String = Path.Combine(Path.GetTempPath(), "fineui-" & Guid.NewGuid.ToString("N") & ".sdf")

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(DbFile)
    End Sub

    <Fact>
    Public Sub Grid_selects_with_filter_and_order_then_finds_row_keys_cells_and_selection()
        ' The file must exist before OpenConnection, because opening a missing database is an
        ' error (see OpenConnection_throws_on_a_missing_or_bad_database). SQLite treats an empty
        ' file as an empty database.
        File.WriteAllBytes(DbFile, New Byte() {})
        SQLCompact.OpenConnection(DbFile, "", "", False, False)
        SQLCompact.RunQuery("create table Groups (ID integer, GroupName text, Permissions text, RAG text)", True)
        ' The filter below keeps Admins ('rw') and Staff ('r') and drops Guests (''). Ordering by
        ' GroupName DESC then gives row 0 = 7 Staff and row 1 = 3 Admins.
        SQLCompact.RunQuery("insert into Groups values (3, 'Admins', 'rw', 'red'), (7, 'Staff', 'r', 'green'), (9, 'Guests', '', 'gray')", True)
        Dim page As New Page
        Dim grd As New FineUI.Grid With {.ID = "grdViews"}
        page.Controls.Add(grd)

        ' The set-up is held on clsFineUI.Grid rather than on grd. Update(Nothing) later fills grd
        ' all the same, so Clear is what ties the following set-up to this grid.
        clsFineUI.Grid.Clear(grd, "", "")
        clsFineUI.Grid.TableName = "Groups"
        clsFineUI.Grid.DataKeyNames = "ID"
        clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddImageText("RAG", "GroupName", "Group", "~/images/{0}.gif", "{0}", "90")
        clsFineUI.Grid.AddEditCloneDelete()
        clsFineUI.Grid.Filter = "[Permissions] like '%r%'"
        clsFineUI.Grid.OrderBy = "GroupName DESC"
        ' SelectCommand is made from TableName, Filter and OrderBy, as the next assertion spells
        ' out.
        clsFineUI.Grid.BuildSelectCommand()
        clsFineUI.Grid.Update(Nothing)

        Assert.Equal("SELECT * FROM [Groups] WHERE [Permissions] like '%r%' ORDER BY GroupName DESC", clsFineUI.Grid.SelectCommand)
        Assert.Equal(2, grd.RecordCount)
        Assert.Equal("7", clsFineUI.Grid.RowID(grd, 0))
        ' GetRow yields only the text of the image-text column (Staff), not its RAG image name,
        ' followed by the three columns AddEditCloneDelete added.
        Assert.Equal("7" & clsDL.VM & "Staff" & clsDL.VM & "Edit" & clsDL.VM & "Clone" & clsDL.VM & "Delete", clsFineUI.Grid.GetRow(grd, 0, clsDL.VM, True))
        ' Index 1 is Admins under the DESC order, so the selected ID is 3.
        grd.SelectedRowIndexArray = {1}
        Assert.Equal(New List(Of String) From {"3"}, clsFineUI.Grid.SelectedRowID(grd, ";"))
    End Sub

    <Fact>
    Public Sub Toolbar_controls_get_the_same_ids_on_every_request()
        ' Two fresh pages stand for a first request and its postback. An event posted back is only
        ' found if each control gets the same UniqueID both times.
        Dim first = BuildToolbars(), postback = BuildToolbars()
        Assert.Equal(first, postback)
        ' Two toolbars each with a "New" click button still give distinct IDs.
        Assert.Equal(first.Count, first.Distinct.Count)
    End Sub

    <Fact>
    Public Sub A_toolbar_button_click_reaches_its_handler_on_postback()
        Dim page As New Page
        Dim tb As New FineUI.Toolbar With {.ID = "tblCenter"}
        page.Controls.Add(tb)
        Dim bt = clsFineUI.ToolBar.AddButton(tb, "buttSave", "Save", , "~/images/save16.gif", "Save record")
        Dim clicked = False
        AddHandler bt.Click, Sub() clicked = True

        ' ASP.NET finds the postback target by UniqueID in the same way. The click therefore only
        ' arrives if the button is reachable from the page through its toolbar.
        CType(page.FindControl(bt.UniqueID), IPostBackEventHandler).RaisePostBackEvent("")

        Assert.True(clicked)
    End Sub

    <Fact>
    Public Sub A_toolbar_button_with_a_url_navigates_instead_of_posting_back()
        Dim tb As New FineUI.Toolbar With {.ID = "tblLeft"}
        Dim bt = clsFineUI.ToolBar.AddButton(tb, "buttNew", "New", FineUI.Icon.None, "", "Add", "frmGroups.aspx?action=new")
        ' When a URL is given, the button does not post back and instead carries the URL in its
        ' client-side click script.
        Assert.False(bt.EnablePostBack)
        Assert.Contains("frmGroups.aspx?action=new", bt.OnClientClick)
    End Sub

    Private Shared Function BuildToolbars() As List(Of String)
        Dim page As New Page
        Dim risks As New FineUI.Toolbar With {.ID = "tblRisks"}
        Dim scope As New FineUI.Toolbar With {.ID = "tblScope"}
        page.Controls.Add(risks)
        page.Controls.Add(scope)
        clsFineUI.ToolBar.AddButton(risks, "buttEdit", "Edit", , "~/images/edit16.gif", "Edit record")
        ' The scope toolbar below adds a second "New" button, which is what the distinct-ID check
        ' relies on.
        clsFineUI.ToolBar.AddClickButton(risks, "New", "~/images/newsomething16.gif", "Add a new risk")
        clsFineUI.ToolBar.AddFill(risks)
        clsFineUI.ToolBar.AddDropDownList(risks, "cboGroupFilter")
        clsFineUI.ToolBar.AddTriggerBox(risks, "btSearch", "Search", "", FineUI.TriggerIcon.Search, "Search for records", 180)
        clsFineUI.ToolBar.AddClickButton(scope, "New", "~/images/newsomething16.gif", "Add a new scope change")
        Dim ids As New List(Of String)
        For Each c As Control In risks.Items
            ids.Add(c.UniqueID)
        Next
        For Each c As Control In scope.Items
            ids.Add(c.UniqueID)
        Next
        Return ids
    End Function

End Class
