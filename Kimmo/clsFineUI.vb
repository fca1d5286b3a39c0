Imports System.Data
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI

' The pages' FineUI helpers: dialogs, grids, toolbars, drop-down lists and trees.
' GotoPage, File_Data, UseParentPath and ParentPath come from KimmoBase.
Public Class clsFineUI
    Inherits KimmoBase

    ''' <summary>
    ''' The title and message are stripped of HTML and joined by a blank line, then shown in a
    ''' browser alert when the page loads. Any script runs after the user closes the alert.
    ''' </summary>
    Public Shared Sub MyMsgBox(ByVal title As String, ByVal message As String, Optional ByVal msgIcon As FineUI.MessageBoxIcon = Nothing, Optional ByVal script As String = "")
        RunScript("alert(" & JsText(title, message) & ");" & script)
    End Sub

    ''' <summary>
    ''' Emits the same script as MyMsgBox.
    ''' </summary>
    Public Shared Sub MyAlert(ByVal title As String, ByVal message As String, Optional ByVal script As String = "")
        RunScript("alert(" & JsText(title, message) & ");" & script)
    End Sub

    Public Shared Sub MyConfirmation(ByVal title As String, ByVal message As String, ByVal okScript As String, ByVal cancelScript As String)
        ' confirm() returns true only for OK, so exactly one of the two scripts runs. For title
        ' "Delete" and message "Sure?", the script is if (confirm("Delete\n\nSure?")) {okScript}
        ' else {cancelScript}.
        RunScript("if (confirm(" & JsText(title, message) & ")) {" & okScript & "} else {" & cancelScript & "}")
    End Sub

    ' Without action: one print item per value (frmReports.aspx?report=name&id=value);
    ' with action: page.aspx?key=action&id=value.
    Public Shared Sub AddSplitButtonMenus(ByVal button As FineUI.SplitButton, ByVal items As List(Of String), ByVal name As String, Optional ByVal action As String = "", Optional ByVal key As String = "action", Optional ByVal x As String = "")
        ' Item IDs are the button ID plus the position (btn_0, btn_1, …), so the same list in the
        ' same order gives the same IDs on every request. Only the id value is URL-encoded. For
        ' name "frmOrders", action "edit" and item "A 1", the item goes to
        ' frmOrders.aspx?action=edit&id=A+1.
        For i As Integer = 0 To items.Count - 1
            Dim url As String
            If action = "" Then
                url = "frmReports.aspx?report=" & name & "&id=" & HttpUtility.UrlEncode(items(i))
            Else
                url = name & ".aspx?" & key & "=" & action & "&id=" & HttpUtility.UrlEncode(items(i))
            End If
            Dim item As New FineUI.MenuButton
            item.ID = button.ID & "_" & i
            item.Text = items(i)
            ' The click navigates in the browser; with postback off, the server gets no event for
            ' the item.
            item.OnClientClick = WebSite.GotoPageScript(url)
            item.EnablePostBack = False
            button.Menu.Items.Add(item)
        Next
    End Sub

    Private Shared Sub RunScript(ByVal script As String)
        ' The script text is also the registration key, so an identical script registered twice in
        ' one request runs once. True wraps it in script tags. The current handler must be a Page,
        ' or the cast or call fails.
        CType(HttpContext.Current.Handler, Page).ClientScript.RegisterStartupScript(GetType(clsFineUI), script, script, True)
    End Sub

    Private Shared Function JsText(ByVal title As String, ByVal message As String) As String
        ' The second argument makes the result a quoted JavaScript literal with quotes and line
        ' feeds escaped, so message text cannot break out of the surrounding alert or confirm
        ' call.
        Return HttpUtility.JavaScriptStringEncode(StripHtml(title) & vbLf & vbLf & StripHtml(message), True)
    End Function

    Friend Shared Function StripHtml(ByVal s As String) As String
        ' Nothing becomes "". Each <br>, <br/> or <br /> in any case becomes a line feed before
        ' the other tags are removed, so line breaks survive.
        s = Regex.Replace(If(s, ""), "<br\s*/?>", vbLf, RegexOptions.IgnoreCase)
        ' Entities are decoded after tags are removed. For example, "a<br/>b &amp; <b>c</b>" gives
        ' "a", a line feed, then "b & c", and "&lt;b&gt;" comes out as literal "<b>" text.
        Return HttpUtility.HtmlDecode(Regex.Replace(s, "<[^>]*>", ""))
    End Function

    Private Shared Function AppUrl(ByVal url As String) As String
        ' Only "~/" paths are resolved, and only inside a hosted application. For example,
        ' "~/images/ok.gif" in application "/shop" becomes "/shop/images/ok.gif"; any other url is
        ' returned unchanged.
        If url.StartsWith("~/") AndAlso HttpRuntime.AppDomainAppVirtualPath IsNot Nothing Then Return VirtualPathUtility.ToAbsolute(url)
        Return url
    End Function

    ' One grid set-up at a time: Clear names the grid and resets what Update reads, the callers set the
    ' properties and columns, then Update binds the rows. The state is per thread, so requests
    ' running at the same time do not mix their set-ups.
    Public Class Grid
        ''' <summary>
        ''' These fields are public so callers set them between Clear and Update. BuildSelectCommand
        ''' reads TableName, Filter and OrderBy. Update reads SelectCommand, Title, PageSize,
        ''' DataKeyNames and the paging, sorting, selection and row-number flags.
        ''' </summary>
        <ThreadStatic> Public Shared TableName, DataKeyNames, Title, ToolTipField, Filter, OrderBy, SelectCommand As String
        <ThreadStatic> Public Shared PageSize As Integer
        <ThreadStatic> Public Shared AllowPaging, AllowSorting, LoadMask, ShowBorder, ShowHeader, EnableRowNumber, AutoHeight, AutoPostBack,
            EnableCheckBoxSelect, AutoWidth, EnableAlternateRowColor, EnableCollapse, EnableMouseOverColor, EnableMultiSelect,
            EnableViewState, EnableAjax, ColumnLines, IsDatabasePaging, ShowGridHeader, EnableHeaderMenu, EnableColumnHide,
            UseSQLCompact, ForceFitAllTime As Boolean
        ''' <summary>
        ''' The grid that Update configures and binds. Clear sets it.
        ''' </summary>
        <ThreadStatic> Private Shared Target As FineUI.Grid
        ''' <summary>
        ''' Columns are kept in the order the Add methods run, and Update puts them on the grid in
        ''' that order.
        ''' </summary>
        <ThreadStatic> Private Shared Columns As List(Of FineUI.GridColumn)
        ' Image-and-text cells: {column, image field, text field, image format, text format, "1" when the image comes first}.
        <ThreadStatic> Private Shared ImageTexts As List(Of String())

        Public Shared Sub Clear(ByVal grid As FineUI.Grid, Optional ByVal s1 As String = "", Optional ByVal s2 As String = "")
            ' Clear must run first on each thread: until it does, Columns and ImageTexts are
            ' Nothing and every Add method throws. Only the fields reset here start fresh; the
            ' other flags and ToolTipField keep values from the previous set-up on this thread.
            Target = grid
            Columns = New List(Of FineUI.GridColumn)
            ImageTexts = New List(Of String())
            TableName = "" : DataKeyNames = "" : Title = "" : Filter = "" : OrderBy = "" : SelectCommand = ""
            PageSize = 0
            AllowPaging = False : AllowSorting = False : EnableRowNumber = False : EnableCheckBoxSelect = False : EnableMultiSelect = False
        End Sub

        Public Shared Sub AddColumn(ByVal field As String, ByVal header As String, ByVal format As String, Optional ByVal s4 As String = "", Optional ByVal s5 As String = "",
                                    Optional ByVal expand As Boolean = False, Optional ByVal width As String = "", Optional ByVal align As FineUI.TextAlign = FineUI.TextAlign.Left, Optional ByVal b9 As Boolean = False)
            ' The format is applied to the field value, so "{0:d}" shows a date column as a short
            ' date. With expand set, the column takes the grid's unused width.
            Dim col As New FineUI.BoundField
            col.DataField = field
            col.DataFormatString = format
            col.ExpandUnusedSpace = expand
            AddToGrid(col, header, width, align)
        End Sub

        Public Shared Sub AddImageText(ByVal imageField As String, ByVal textField As String, ByVal header As String, ByVal imageFormat As String, ByVal textFormat As String,
                                       ByVal width As String, Optional ByVal align As FineUI.TextAlign = FineUI.TextAlign.Left, Optional ByVal b As Boolean = False)
            ' The image is placed before the text in the cell.
            AddPicture(imageField, textField, header, imageFormat, textFormat, width, align, True)
        End Sub

        Public Shared Sub AddTextImage(ByVal imageField As String, ByVal textField As String, ByVal header As String, ByVal imageFormat As String, ByVal textFormat As String,
                                       ByVal width As String, ByVal align As FineUI.TextAlign, ByVal b As Boolean)
            ' The text is placed before the image in the cell.
            AddPicture(imageField, textField, header, imageFormat, textFormat, width, align, False)
        End Sub

        Public Shared Sub AddLinkButton(ByVal command As String, ByVal text As String, ByVal toolTip As String, ByVal b4 As Boolean, ByVal icon As FineUI.Icon, ByVal iconUrl As String,
                                        ByVal s7 As String, ByVal s8 As String, ByVal icon2 As FineUI.Icon, ByVal width As String, ByVal align As FineUI.TextAlign, ByVal b As Boolean)
            ' The column has no header. A click raises the grid's row command with this
            ' CommandName.
            Dim col As New FineUI.LinkButtonField
            col.CommandName = command
            col.Text = text
            col.ToolTip = toolTip
            col.Icon = icon
            col.IconUrl = iconUrl
            AddToGrid(col, "", width, align)
        End Sub

        Public Shared Sub AddEmail(ByVal field As String, ByVal header As String, ByVal width As String, ByVal align As FineUI.TextAlign, ByVal b As Boolean)
            AddHyperLink(field, header, "", field, "mailto:{0}", "_self", width, "", "{0}", align, b)
        End Sub

        Public Shared Sub AddHyperLink(ByVal textField As String, ByVal header As String, ByVal s3 As String, ByVal urlFields As String, ByVal urlFormat As String, ByVal target As String,
                                       ByVal width As String, ByVal s8 As String, ByVal textFormat As String, ByVal align As FineUI.TextAlign, ByVal b As Boolean)
            ' urlFields is a comma list whose values fill the format's placeholders in order. For
            ' example, "ID,Type" with "frmEdit.aspx?id={0}&t={1}" gives frmEdit.aspx?id=7&t=X for
            ' a row with ID 7 and Type X.
            Dim col As New FineUI.HyperLinkField
            col.DataTextField = textField
            col.DataTextFormatString = textFormat
            col.DataNavigateUrlFields = Split(urlFields, ",")
            col.DataNavigateUrlFormatString = urlFormat
            col.Target = target
            AddToGrid(col, header, width, align)
        End Sub

        ' The row actions; callers add them after the data columns, so they sit to their right.
        Public Shared Sub AddEditCloneDelete()
            ' The lower-case command names are what the grid's row-command handling receives. The
            ' columns appear in the order edit, clone, delete.
            AddCommand("edit", "Edit")
            AddCommand("clone", "Clone")
            AddCommand("delete", "Delete")
        End Sub

        Public Shared Sub AddLikeComment()
            AddCommand("like", "Like")
            AddCommand("comment", "Comment")
        End Sub

        Public Shared Sub BuildSelectCommand()
            ' For TableName "Users", Filter "Active=1" and OrderBy "Name", the result is SELECT *
            ' FROM [Users] WHERE Active=1 ORDER BY Name. Empty parts are left out. Clear empties
            ' SelectCommand, so this or a direct assignment must come before Update.
            SelectCommand = "SELECT * FROM [" & TableName & "]"
            If Len(Filter) > 0 Then SelectCommand &= " WHERE " & Filter
            If Len(OrderBy) > 0 Then SelectCommand &= " ORDER BY " & OrderBy
        End Sub

        ' All matching rows are bound; the grid pages them in memory.
        Public Shared Sub Update(Optional ByVal x As Object = Nothing)
            Dim table As DataTable = SQLCompact.OpenDataTable(SelectCommand)
            ' Each image-text spec adds a string column named as in AddPicture and fills it row by
            ' row. The table must not already have a column with that name.
            For Each spec In ImageTexts
                table.Columns.Add(spec(0), GetType(String))
                For Each row As DataRow In table.Rows
                    ' The image format is applied to the image field's value. For example,
                    ' "~/images/{0}.gif" with value "ok" gives "~/images/ok.gif", which AppUrl
                    ' makes absolute before it is attribute-encoded into the src.
                    Dim image = "<img src=""" & HttpUtility.HtmlAttributeEncode(AppUrl(String.Format(spec(3), row(spec(1))))) & """ />"
                    Dim text = HttpUtility.HtmlEncode(String.Format(spec(4), row(spec(2))))
                    ' The text is HTML-encoded while the img tag is not; the column renders
                    ' unencoded, so only the tag becomes markup. A flag of "1" puts the image
                    ' first, with one space between the parts.
                    row(spec(0)) = If(spec(5) = "1", image & " " & text, text & " " & image)
                Next
            Next
            With Target
                .Title = Title
                .PageSize = PageSize
                .AllowPaging = AllowPaging
                .AllowSorting = AllowSorting
                .EnableCheckBoxSelect = EnableCheckBoxSelect
                .EnableMultiSelect = EnableMultiSelect
                .EnableRowNumber = EnableRowNumber
                ' The names are split on commas. "ID,Code" gives each row two keys, which
                ' SelectedRowID joins and RowID picks by index.
                .DataKeyNames = Split(DataKeyNames, ",")
                ' The grid's columns are emptied before the set-up's columns are added, so calling
                ' Update again does not duplicate them.
                .Columns.Clear()
                For Each col In Columns
                    .Columns.Add(col)
                Next
                .DataSource = table
                .DataBind()
            End With
        End Sub

        ' The key values of the checked rows (several keys of one row joined by delim).
        Public Shared Function SelectedRowID(ByVal grid As FineUI.Grid, Optional ByVal delim As String = ";") As List(Of String)
            Dim ids As New List(Of String)
            ' The IDs follow the order of the selection array. A row with keys 5 and "A" gives
            ' "5;A". A DBNull key becomes "".
            For Each i In grid.SelectedRowIndexArray
                ids.Add(String.Join(delim, Array.ConvertAll(grid.DataKeys(i), Function(v) Convert.ToString(v))))
            Next
            Return ids
        End Function

        Public Shared Function RowID(ByVal grid As FineUI.Grid, ByVal rowIndex As Integer, Optional ByVal keyIndex As Integer = 0) As String
            ' keyIndex picks among the DataKeyNames given at set-up; 0 is the first name.
            Return Convert.ToString(grid.DataKeys(rowIndex)(keyIndex))
        End Function

        ' The row's cell texts in column order; stripHtml leaves only the text of image cells.
        Public Shared Function GetRow(ByVal grid As FineUI.Grid, ByVal rowIndex As Integer, Optional ByVal delim As String = clsDL.VM, Optional ByVal stripHtml As Boolean = False) As String
            ' The cells come back as the grid stores them, so an image-text cell includes its img
            ' markup.
            Dim values = grid.Rows(rowIndex).Values
            ' With stripHtml set, a cell like "<img src=… /> Alice" becomes "Alice" once the tag
            ' is removed and the result is trimmed.
            If stripHtml Then values = Array.ConvertAll(values, Function(v) clsFineUI.StripHtml(v).Trim)
            Return String.Join(delim, values)
        End Function

        Private Shared Sub AddPicture(ByVal imageField As String, ByVal textField As String, ByVal header As String, ByVal imageFormat As String, ByVal textFormat As String,
                                      ByVal width As String, ByVal align As FineUI.TextAlign, ByVal imageFirst As Boolean)
            ' Names run ImageText_0, ImageText_1, … within one set-up, and they match the table
            ' columns Update adds under the same names.
            Dim name = "ImageText_" & ImageTexts.Count
            ImageTexts.Add({name, imageField, textField, imageFormat, textFormat, If(imageFirst, "1", "0")})
            Dim col As New FineUI.BoundField
            col.DataField = name
            ' Turned off so the img tag that Update writes renders as an image; Update has already
            ' encoded the text part.
            col.HtmlEncode = False
            AddToGrid(col, header, width, align)
        End Sub

        ''' <summary>
        ''' Command columns share one look: no header, default width, left alignment, and a tooltip
        ''' equal to the text.
        ''' </summary>
        Private Shared Sub AddCommand(ByVal command As String, ByVal text As String)
            Dim col As New FineUI.LinkButtonField
            col.CommandName = command
            col.Text = text
            col.ToolTip = text
            AddToGrid(col, "", "", FineUI.TextAlign.Left)
        End Sub

        Private Shared Sub AddToGrid(ByVal col As FineUI.GridColumn, ByVal header As String, ByVal width As String, ByVal align As FineUI.TextAlign)
            col.HeaderText = header
            ' Val reads the leading number, so "120px" gives 120 pixels, while "" or "auto" give 0
            ' and leave the default width. A fractional value is rounded by CInt.
            If Val(width) > 0 Then col.Width = WebControls.Unit.Pixel(CInt(Val(width)))
            col.TextAlign = align
            Columns.Add(col)
        End Sub
    End Class

    ' Pages build their toolbars on every request, postbacks included, so each control must get
    ' the same ID every time for its events to reach the page.
    Public Class ToolBar
        Public Shared Function AddButton(ByVal tb As FineUI.Toolbar, ByVal id As String, Optional ByVal text As String = "", Optional ByVal icon As FineUI.Icon = FineUI.Icon.None,
                                         Optional ByVal iconUrl As String = "", Optional ByVal toolTip As String = "", Optional ByVal url As String = "", Optional ByVal s8 As String = "",
                                         Optional ByVal align As FineUI.IconAlign = FineUI.IconAlign.Left, Optional ByVal size As FineUI.ButtonSize = FineUI.ButtonSize.Small,
                                         Optional ByVal arrow As FineUI.ArrowAlign = FineUI.ArrowAlign.Right) As FineUI.Button
            ' The button is returned so the caller can attach click handlers.
            Dim bt As New FineUI.Button
            SetButton(bt, id, text, icon, iconUrl, toolTip, url, align, size)
            tb.Items.Add(bt)
            Return bt
        End Function

        Public Shared Function AddSplitButton(ByVal tb As FineUI.Toolbar, ByVal id As String, ByVal text As String, Optional ByVal icon As FineUI.Icon = FineUI.Icon.None,
                                              Optional ByVal iconUrl As String = "", Optional ByVal toolTip As String = "", Optional ByVal url As String = "", Optional ByVal s8 As String = "",
                                              Optional ByVal align As FineUI.IconAlign = FineUI.IconAlign.Left, Optional ByVal size As FineUI.ButtonSize = FineUI.ButtonSize.Small,
                                              Optional ByVal arrow As FineUI.ArrowAlign = FineUI.ArrowAlign.Right) As FineUI.SplitButton
            ' Menu items are added afterwards through AddButtonMenuButton or
            ' clsFineUI.AddSplitButtonMenus.
            Dim bt As New FineUI.SplitButton
            SetButton(bt, id, text, icon, iconUrl, toolTip, url, align, size)
            bt.ArrowAlign = arrow
            tb.Items.Add(bt)
            Return bt
        End Function

        Public Shared Function AddButtonMenuButton(ByVal split As FineUI.SplitButton, ByVal id As String, ByVal text As String, ByVal postBack As Boolean, ByVal icon As FineUI.Icon,
                                                   ByVal iconUrl As String, ByVal toolTip As String, ByVal url As String) As FineUI.MenuButton
            Dim mb As New FineUI.MenuButton
            mb.ID = id
            mb.Text = text
            mb.Icon = icon
            mb.IconUrl = iconUrl
            mb.ToolTip = toolTip
            ' When postBack is False, a click on the item does nothing on the server.
            mb.EnablePostBack = postBack
            split.Menu.Items.Add(mb)
            Return mb
        End Function

        ' No ID is given: toolbar ID + text + position, the same on every request.
        Public Shared Function AddClickButton(ByVal tb As FineUI.Toolbar, ByVal text As String, ByVal iconUrl As String, ByVal toolTip As String) As FineUI.Button
            ' \W removes every character that is not a letter, digit or underscore. For toolbar
            ' "tbMain", text "Save as..." and 3 existing items, the ID is "tbMain_Saveas3". It
            ' stays stable only if items are added in the same order each time.
            Dim id = tb.ID & "_" & Regex.Replace(text, "\W", "") & tb.Items.Count
            Return AddButton(tb, id, text, FineUI.Icon.None, iconUrl, toolTip)
        End Function

        Public Shared Function AddDropDownList(ByVal tb As FineUI.Toolbar, ByVal id As String, Optional ByVal label As String = "", Optional ByVal b4 As Boolean = False,
                                               Optional ByVal width As Integer = 0, Optional ByVal autoPostBack As Boolean = True, Optional ByVal b7 As Boolean = True) As FineUI.DropDownList
            Dim ddl As New FineUI.DropDownList
            ddl.ID = id
            ddl.Label = label
            ' A width of 0 leaves the default width. With autoPostBack, a change of selection
            ' posts back.
            If width > 0 Then ddl.Width = WebControls.Unit.Pixel(width)
            ddl.AutoPostBack = autoPostBack
            tb.Items.Add(ddl)
            Return ddl
        End Function

        Public Shared Function AddFileUpload(ByVal tb As FineUI.Toolbar, ByVal id As String, ByVal emptyText As String, Optional ByVal width As Integer = 0) As FineUI.FileUpload
            Dim fu As New FineUI.FileUpload
            fu.ID = id
            ' The text appears inside the empty box, and the label is hidden.
            fu.EmptyText = emptyText
            fu.ShowLabel = False
            If width > 0 Then fu.Width = WebControls.Unit.Pixel(width)
            tb.Items.Add(fu)
            Return fu
        End Function

        Public Shared Function AddTriggerBox(ByVal tb As FineUI.Toolbar, ByVal id As String, ByVal label As String, Optional ByVal text As String = "",
                                             Optional ByVal trigger As FineUI.TriggerIcon = FineUI.TriggerIcon.Search, Optional ByVal toolTip As String = "",
                                             Optional ByVal width As Integer = 0) As FineUI.TriggerBox
            Dim box As New FineUI.TriggerBox
            box.ID = id
            ' The label appears only as placeholder text in the empty box.
            box.EmptyText = label
            box.Text = text
            box.TriggerIcon = trigger
            box.ToolTip = toolTip
            If width > 0 Then box.Width = WebControls.Unit.Pixel(width)
            tb.Items.Add(box)
            Return box
        End Function

        Public Shared Sub AddText(ByVal tb As FineUI.Toolbar, ByVal id As String, ByVal text As String)
            Dim t As New FineUI.ToolbarText
            t.ID = id
            t.Text = text
            tb.Items.Add(t)
        End Sub

        Public Shared Sub AddFill(ByVal tb As FineUI.Toolbar)
            ' The following items move to the right end of the toolbar.
            tb.Items.Add(New FineUI.ToolbarFill)
        End Sub

        Public Shared Sub AddSeparator(ByVal tb As FineUI.Toolbar)
            tb.Items.Add(New FineUI.ToolbarSeparator)
        End Sub

        ' A url makes the button go there in the browser instead of posting back.
        Private Shared Sub SetButton(ByVal bt As FineUI.Button, ByVal id As String, ByVal text As String, ByVal icon As FineUI.Icon, ByVal iconUrl As String,
                                     ByVal toolTip As String, ByVal url As String, ByVal align As FineUI.IconAlign, ByVal size As FineUI.ButtonSize)
            bt.ID = id
            bt.Text = text
            bt.Icon = icon
            bt.IconUrl = iconUrl
            bt.ToolTip = toolTip
            bt.IconAlign = align
            bt.Size = size
            ' With no url, the button keeps its default postback behaviour.
            If Len(url) > 0 Then
                bt.OnClientClick = WebSite.GotoPageScript(url)
                bt.EnablePostBack = False
            End If
        End Sub
    End Class

    Public Class ComboBox
        ' Items have text = value, in the given order; addNone puts "None" first.
        Public Shared Sub BindToList(ByVal ddl As FineUI.DropDownList, ByVal list As List(Of String), ByVal addNone As Boolean)
            ' Clearing first means a rebind replaces the items. Duplicates in the list give
            ' duplicate items, and an empty list with addNone leaves just "None".
            ddl.Items.Clear()
            If addNone Then ddl.Items.Add(New FineUI.ListItem("None", "None"))
            For Each s In list
                ddl.Items.Add(New FineUI.ListItem(s, s))
            Next
        End Sub

        Public Shared Sub BindToMV(ByVal ddl As FineUI.DropDownList, ByVal mv As String, ByVal delim As String, ByVal addNone As Boolean)
            ' Split on "" gives one empty string, so an empty mv binds a single empty item. For
            ' example, "a|b|c" with "|" gives a, b and c.
            BindToList(ddl, New List(Of String)(Split(mv, delim)), addNone)
        End Sub

        Public Shared Sub AddList(ByVal ddl As FineUI.DropDownList, ByVal list As List(Of String), Optional ByVal b3 As Boolean = False, Optional ByVal b4 As Boolean = False)
            ddl.Items.Clear()
            ' The placeholder always comes first and its value equals its text, so SelectedValue
            ' is "---Select---" until the user chooses.
            ddl.Items.Add(New FineUI.ListItem("---Select---", "---Select---"))
            For Each s In list
                ddl.Items.Add(New FineUI.ListItem(s, s))
            Next
        End Sub

        Public Shared Sub AddItems(ByVal ddl As FineUI.DropDownList, ByVal clearFirst As Boolean, ByVal ParamArray items() As String)
            ' With clearFirst False, the items are appended after the existing ones.
            If clearFirst Then ddl.Items.Clear()
            For Each s In items
                ddl.Items.Add(New FineUI.ListItem(s, s))
            Next
        End Sub
    End Class

    ' Node IDs of checked nodes travel as one string joined by clsDL.VM (as clsOfficeRibbon reads them).
    Public Class TreeView
        ''' <summary>
        ''' The field is per thread and stays set for later trees built on the same thread until
        ''' SetKeysToCheck changes it.
        ''' </summary>
        <ThreadStatic> Private Shared KeysToCheck As String

        ' A top-level link node.
        Public Shared Sub AddItem(ByVal tree As FineUI.Tree, ByVal text As String, ByVal icon As String, ByVal url As String, ByVal target As String)
            ' The node has no ID and no checkbox. The target names the frame its link opens in.
            Dim node = NewNode("", text, icon, url, False, False)
            node.Target = target
            tree.Nodes.Add(node)
        End Sub

        Public Shared Sub AddItem(ByVal tree As FineUI.Tree, ByVal nodeID As String, ByVal text As String, ByVal icon As String, ByVal url As String, ByVal expanded As Boolean, ByVal checkBox As Boolean)
            tree.Nodes.Add(NewNode(nodeID, text, icon, url, expanded, checkBox))
        End Sub

        Public Shared Sub AddChildItem(ByVal tree As FineUI.Tree, ByVal parentID As String, ByVal nodeID As String, ByVal text As String, ByVal icon As String, ByVal url As String,
                                       ByVal expanded As Boolean, ByVal checkBox As Boolean)
            ' The parent is looked up by ID across the whole tree, so it must be added first; when
            ' no node matches, NodeFind returns Nothing and the Add call throws.
            NodeFind(tree, parentID).Nodes.Add(NewNode(nodeID, text, icon, url, expanded, checkBox))
        End Sub

        Public Shared Sub Clear(ByVal tree As FineUI.Tree)
            tree.Nodes.Clear()
        End Sub

        ' Set before the nodes are added: those whose ID is in mv are added checked.
        Public Shared Sub SetKeysToCheck(ByVal mv As String)
            KeysToCheck = mv
        End Sub

        Public Shared Sub SetCheckIDsFromMV(ByVal tree As FineUI.Tree, ByVal mv As String)
            For Each node In AllNodes(tree.Nodes)
                ' Every node is set, including nodes without a checkbox. An ID counts as listed
                ' when MvSearch returns more than zero.
                node.Checked = clsDL.MvSearch(mv, node.NodeID, clsDL.VM) > 0
            Next
        End Sub

        Public Shared Function GetCheckedKeys(ByVal tree As FineUI.Tree) As String
            Dim keys As New List(Of String)
            ' Keys come out in depth-first order, parents before children. If no node is checked,
            ' the result is "".
            For Each node In AllNodes(tree.Nodes)
                If node.Checked Then keys.Add(node.NodeID)
            Next
            Return String.Join(clsDL.VM, keys)
        End Function

        Public Shared Sub CheckChildren(ByVal tree As FineUI.Tree, ByVal e As FineUI.TreeCheckEventArgs)
            ' Only the descendants are changed; the clicked node already carries the new state.
            ' This belongs in the tree's check event, which checkbox nodes raise because they post
            ' back.
            For Each node In AllNodes(e.Node.Nodes)
                node.Checked = e.Checked
            Next
        End Sub

        ' Searches the whole tree, ignoring case; Nothing when no node has the ID.
        Public Shared Function NodeFind(ByVal tree As FineUI.Tree, ByVal nodeID As String) As FineUI.TreeNode
            For Each node In AllNodes(tree.Nodes)
                ' The search is depth-first, so with duplicate IDs the first one in that order is
                ' returned.
                If String.Equals(node.NodeID, nodeID, StringComparison.OrdinalIgnoreCase) Then Return node
            Next
            Return Nothing
        End Function

        Private Shared Function NewNode(ByVal nodeID As String, ByVal text As String, ByVal icon As String, ByVal url As String, ByVal expanded As Boolean, ByVal checkBox As Boolean) As FineUI.TreeNode
            Dim node As New FineUI.TreeNode
            ' An empty nodeID leaves the node's own default ID.
            If Len(nodeID) > 0 Then node.NodeID = nodeID
            node.Text = text
            ' The icon is a bare name, so "folder" becomes "~/images/folder.gif".
            node.IconUrl = "~/images/" & icon & ".gif"
            node.NavigateUrl = url
            node.Expanded = expanded
            node.EnableCheckBox = checkBox
            ' Checkbox nodes post back when checked, so CheckChildren can run on the server.
            node.AutoPostBack = checkBox
            node.Checked = checkBox AndAlso clsDL.MvSearch(KeysToCheck, nodeID, clsDL.VM) > 0
            Return node
        End Function

        Friend Shared Iterator Function AllNodes(ByVal nodes As FineUI.TreeNodeCollection) As IEnumerable(Of FineUI.TreeNode)
            ' Nodes are yielded lazily in pre-order: a tree A(B, C), D gives A, B, C, D. Changing
            ' a collection while looping over this changes what is yielded.
            For i As Integer = 0 To nodes.Count - 1
                Yield nodes(i)
                For Each child In AllNodes(nodes(i).Nodes)
                    Yield child
                Next
            Next
        End Function
    End Class

End Class
