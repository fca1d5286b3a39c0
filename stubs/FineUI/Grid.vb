' Stands in for FineUI: the Grid, its columns and its events.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public MustInherit Class GridColumn
    Public Property HeaderText As String
    Public Property Width As Unit
    Public Property TextAlign As TextAlign
    Public Property ExpandUnusedSpace As Boolean

    ' The cell HTML for one bound row.
    Friend MustOverride Function CellHtml(row As DataRow, grid As Grid) As String

    Protected Shared Function Format(fmt As String, ParamArray values As Object()) As String
        If String.IsNullOrEmpty(fmt) Then Return If(values.Length > 0, Convert.ToString(values(0)), "")
        For i = 0 To values.Length - 1
            If IsDBNull(values(i)) Then values(i) = Nothing
        Next
        Return String.Format(fmt, values)
    End Function
End Class

Public Class BoundField
    Inherits GridColumn

    Public Property DataField As String
    Public Property DataFormatString As String
    Public Property HtmlEncode As Boolean = True

    Friend Overrides Function CellHtml(row As DataRow, grid As Grid) As String
        Dim s = Format(DataFormatString, row(DataField))
        Return If(HtmlEncode, HttpUtility.HtmlEncode(s), s)
    End Function
End Class

Public Class LinkButtonField
    Inherits GridColumn

    Public Property CommandName As String
    Public Property Text As String
    Public Property Icon As Icon
    Public Property IconUrl As String
    Public Property ToolTip As String

    ' Drawn when the grid renders (it holds the postback link), so nothing is kept here.
    Friend Overrides Function CellHtml(row As DataRow, grid As Grid) As String
        Return Nothing
    End Function
End Class

Public Class HyperLinkField
    Inherits GridColumn

    Public Property DataTextField As String
    Public Property DataTextFormatString As String
    Public Property DataNavigateUrlFields As String()
    Public Property DataNavigateUrlFormatString As String
    Public Property Target As String

    Friend Overrides Function CellHtml(row As DataRow, grid As Grid) As String
        Dim text = If(String.IsNullOrEmpty(DataTextField), "", Format(DataTextFormatString, row(DataTextField)))
        Dim args As New List(Of Object)
        If DataNavigateUrlFields IsNot Nothing Then
            For Each f In DataNavigateUrlFields
                args.Add(row(f))
            Next
        End If
        Dim link = Format(DataNavigateUrlFormatString, args.ToArray())
        If link.StartsWith("~") Then link = grid.ResolveUrl(link)
        Return "<a href=""" & HttpUtility.HtmlAttributeEncode(link) & """" &
            If(String.IsNullOrEmpty(Target), "", " target=""" & HttpUtility.HtmlAttributeEncode(Target) & """") &
            ">" & HttpUtility.HtmlEncode(text) & "</a>"
    End Function
End Class

Public Class GridColumnCollection
    Inherits Collection(Of GridColumn)
End Class

Public Class GridRow
    Public Property Values As String()
End Class

Public Class GridCommandEventArgs
    Inherits EventArgs
    Public Property CommandName As String
    Public Property RowIndex As Integer
End Class

Public Class GridPageEventArgs
    Inherits EventArgs
    Public Property NewPageIndex As Integer
End Class

Public Class GridRowClickEventArgs
    Inherits EventArgs
    Public Property RowIndex As Integer
End Class

' The pages' RowDataBound and Sort handlers are empty.
Public Class GridRowEventArgs
    Inherits EventArgs
End Class

Public Class GridSortEventArgs
    Inherits EventArgs
End Class

' Shows the rows last bound (kept in control state, so a postback that does not bind again still
' shows them and finds their keys), one page at a time, with check-box selection and command links.
Public Class Grid
    Inherits ControlBase
    Implements IPostBackEventHandler, IPostBackDataHandler

    Public ReadOnly Property Columns As New GridColumnCollection
    Public Property DataSource As DataTable
    Public Property Title As String
    Public Property PageSize As Integer
    Public Property AllowPaging As Boolean
    Public Property AllowSorting As Boolean
    Public Property PageIndex As Integer
    Public Property EnableCheckBoxSelect As Boolean
    ' Set by Kimmo but not drawn: the pages always ask for multi-select and no row numbers.
    Public Property EnableMultiSelect As Boolean
    Public Property EnableRowNumber As Boolean
    Public Property DataKeyNames As String()
    Public Property SelectedRowIndexArray As Integer() = New Integer() {}
    ' The first selected row, -1 when none is.
    Public ReadOnly Property SelectedRowIndex As Integer
        Get
            Return If(SelectedRowIndexArray.Length > 0, SelectedRowIndexArray(0), -1)
        End Get
    End Property

    Public Event RowCommand As EventHandler(Of GridCommandEventArgs)
    Public Event RowDoubleClick As EventHandler(Of GridRowClickEventArgs)
    Public Event PageIndexChange As EventHandler(Of GridPageEventArgs)
    Public Event RowDataBound As EventHandler(Of GridRowEventArgs)
    Public Event Sort As EventHandler(Of GridSortEventArgs)

    ' What was bound: per column {kind, header, width, align, command name, text, icon url, tooltip};
    ' per row its cells and its keys.
    Private cols As New List(Of String())
    Private cells As New List(Of String())
    Private keys As New List(Of Object())

    Protected Overrides Sub OnInit(e As EventArgs)
        MyBase.OnInit(e)
        Page.RegisterRequiresControlState(Me)
    End Sub

    Protected Overrides Function SaveControlState() As Object
        Return New Object() {Title, PageSize, AllowPaging, PageIndex, EnableCheckBoxSelect, DataKeyNames, SelectedRowIndexArray,
            cols.ToArray(), cells.ToArray(), keys.ToArray(), AllowSorting}
    End Function

    Protected Overrides Sub LoadControlState(savedState As Object)
        Dim s = TryCast(savedState, Object())
        If s Is Nothing Then Return
        Title = CStr(s(0)) : PageSize = CInt(s(1)) : AllowPaging = CBool(s(2)) : PageIndex = CInt(s(3))
        EnableCheckBoxSelect = CBool(s(4)) : DataKeyNames = CType(s(5), String()) : SelectedRowIndexArray = CType(s(6), Integer())
        cols = New List(Of String())(CType(s(7), String()()))
        cells = New List(Of String())(CType(s(8), String()()))
        keys = New List(Of Object())(CType(s(9), Object()()))
        AllowSorting = CBool(s(10))
    End Sub

    Public Overrides Sub DataBind()
        OnDataBinding(EventArgs.Empty)
        cols.Clear()
        cells.Clear()
        keys.Clear()
        For Each c In Columns
            Dim kind = If(TypeOf c Is LinkButtonField, "link", "cell")
            Dim lb = TryCast(c, LinkButtonField)
            If lb Is Nothing Then lb = New LinkButtonField()
            cols.Add(New String() {kind, c.HeaderText, If(c.Width.IsEmpty, "", c.Width.ToString()), CInt(c.TextAlign).ToString(),
                lb.CommandName, lb.Text, lb.IconUrl, If(lb.ToolTip, "")})
        Next
        For Each row As DataRow In DataSource.Rows
            Dim rowCells(Columns.Count - 1) As String
            For c = 0 To Columns.Count - 1
                rowCells(c) = Columns(c).CellHtml(row, Me)
            Next
            Dim rowKeys As New List(Of Object)
            For Each k In DataKeyNames
                rowKeys.Add(If(IsDBNull(row(k)), Nothing, row(k)))
            Next
            cells.Add(rowCells)
            keys.Add(rowKeys.ToArray())
            ' Raised with empty arguments, whereas FineUI's GridRowEventArgs gives the handler the
            ' row's data item and its index.
            RaiseEvent RowDataBound(Me, New GridRowEventArgs)
        Next
    End Sub

    ''' <summary>
    ''' Read-only here and always the number of rows last bound, so paging only ever covers those
    ''' rows; FineUI lets a page set RecordCount to the full total when it pages in the database.
    ''' </summary>
    Public ReadOnly Property RecordCount As Integer
        Get
            Return cells.Count
        End Get
    End Property

    ' The values of DataKeyNames for each bound row.
    Public ReadOnly Property DataKeys As List(Of Object())
        Get
            Return keys
        End Get
    End Property

    Public ReadOnly Property Rows As List(Of GridRow)
        Get
            Dim list As New List(Of GridRow)
            For i = 0 To cells.Count - 1
                list.Add(New GridRow With {.Values = Values(i)})
            Next
            Return list
        End Get
    End Property

    Private Function Values(rowIndex As Integer) As String()
        Dim v(cols.Count - 1) As String
        For c = 0 To cols.Count - 1
            v(c) = If(cols(c)(0) = "link", LinkHtml(rowIndex, c), cells(rowIndex)(c))
        Next
        Return v
    End Function

    Private Function LinkHtml(rowIndex As Integer, c As Integer) As String
        Dim col = cols(c)
        Dim js = PostBackJs("cmd$" & rowIndex & "$" & c)
        Dim face = ""
        If Not String.IsNullOrEmpty(col(6)) Then face = "<img class=""f-icon"" alt="""" src=""" & HttpUtility.HtmlAttributeEncode(Url(col(6))) & """>"
        face &= If(String.IsNullOrEmpty(col(5)), If(face = "", HttpUtility.HtmlEncode(If(col(7) = "", "»", col(7))), ""), col(5))
        Return "<a href=""#"" title=""" & HttpUtility.HtmlAttributeEncode(col(7)) & """ onclick=""" & HttpUtility.HtmlAttributeEncode(js) & """>" & face & "</a>"
    End Function

    Private ReadOnly Property PageCount As Integer
        Get
            If Not AllowPaging OrElse PageSize <= 0 Then Return 1
            Return Math.Max(1, (cells.Count + PageSize - 1) \ PageSize)
        End Get
    End Property

    ''' <summary>
    ''' Draws the grid on the server as a plain HTML table with postback links and a numbered pager,
    ''' whereas FineUI's Grid is drawn in the browser by ExtJS.
    ''' </summary>
    Protected Overrides Sub Render(w As HtmlTextWriter)
        Dim cur = Math.Max(0, Math.Min(PageIndex, PageCount - 1))
        Dim first = If(PageCount > 1, cur * PageSize, 0)
        Dim last = If(PageCount > 1, Math.Min(cells.Count, first + PageSize), cells.Count) - 1
        Dim selected As New HashSet(Of Integer)(SelectedRowIndexArray)
        AddCommon(w, "f-grid")
        w.RenderBeginTag("div")
        w.Write("<input type=""hidden"" name=""" & UniqueID & """ value=""1"">")
        If Not String.IsNullOrEmpty(Title) Then w.Write("<div class=""f-header"">" & Title & "</div>")
        w.Write("<table><thead><tr>")
        If EnableCheckBoxSelect Then
            w.Write("<th><input type=""checkbox"" onclick=""fAll(this,'" & UniqueID & "_sel')""></th>")
        End If
        For c = 0 To cols.Count - 1
            Dim header = cols(c)(1)
            If AllowSorting And cols(c)(0) = "cell" Then header = "<a href=""#"" onclick=""" & HttpUtility.HtmlAttributeEncode(PostBackJs("sort$" & c)) & """>" & header & "</a>"
            w.Write("<th" & CellStyle(c) & ">" & header & "</th>")
        Next
        w.Write("</tr></thead><tbody>")
        For r = first To last
            w.Write("<tr ondblclick=""" & HttpUtility.HtmlAttributeEncode(Page.ClientScript.GetPostBackEventReference(Me, "dbl$" & r)) & """>")
            If EnableCheckBoxSelect Then
                w.Write("<td><input type=""checkbox"" name=""" & UniqueID & "_sel"" value=""" & r & """" &
                    If(selected.Contains(r), " checked=""checked""", "") & "></td>")
            End If
            Dim v = Values(r)
            For c = 0 To cols.Count - 1
                w.Write("<td" & CellStyle(c) & ">" & v(c) & "</td>")
            Next
            w.Write("</tr>")
        Next
        w.Write("</tbody></table>")
        If PageCount > 1 Then
            w.Write("<div class=""f-pager"">")
            For p = 0 To PageCount - 1
                If p = cur Then
                    w.Write("<b>" & (p + 1) & "</b>")
                ElseIf p = 0 OrElse p = PageCount - 1 OrElse Math.Abs(p - cur) <= 4 Then
                    w.Write("<a href=""#"" onclick=""" & HttpUtility.HtmlAttributeEncode(PostBackJs("page$" & p)) & """>" & (p + 1) & "</a>")
                ElseIf Math.Abs(p - cur) = 5 Then
                    w.Write(" … ")
                End If
            Next
            w.Write(" &nbsp; " & cells.Count & " records</div>")
        End If
        w.RenderEndTag()
    End Sub

    Private Function CellStyle(c As Integer) As String
        Dim s = If(cols(c)(2) = "", "", "width:" & cols(c)(2) & ";")
        If cols(c)(3) = CInt(TextAlign.Right).ToString() Then s &= "text-align:right;"
        Return If(s = "", "", " style=""" & s & """")
    End Function

    Public Function LoadPostData(postDataKey As String, postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        Dim list As New List(Of Integer)
        Dim posted = postCollection(UniqueID & "_sel")
        If posted IsNot Nothing Then
            For Each part In posted.Split(","c)
                Dim i As Integer
                If Integer.TryParse(part, i) Then list.Add(i)
            Next
        End If
        SelectedRowIndexArray = list.ToArray()
        Return False
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
    End Sub

    Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        Dim a = eventArgument.Split("$"c)
        Select Case a(0)
            Case "page"
                RaiseEvent PageIndexChange(Me, New GridPageEventArgs With {.NewPageIndex = CInt(a(1))})
            Case "sort"
                ' The arguments here carry nothing, whereas FineUI's GridSortEventArgs gives the
                ' sort field and direction, so a handler here cannot tell which header was
                ' clicked.
                RaiseEvent Sort(Me, New GridSortEventArgs)
            Case "dbl"
                RaiseEvent RowDoubleClick(Me, New GridRowClickEventArgs With {.RowIndex = CInt(a(1))})
            Case "cmd"
                Dim col = cols(CInt(a(2)))
                RaiseEvent RowCommand(Me, New GridCommandEventArgs With {.RowIndex = CInt(a(1)), .CommandName = col(4)})
        End Select
    End Sub
End Class
