' The report workbook: EPPlus 4.5 writes the xlsx, LibreOffice (soffice) turns it into PDF/PNG.
Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports OfficeOpenXml
Imports OfficeOpenXml.Drawing.Chart
Imports OfficeOpenXml.Style
Imports HorizontalAlignmentValues = DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues
Imports VerticalAlignmentValues = DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues
Imports OrientationValues = DocumentFormat.OpenXml.Spreadsheet.OrientationValues
Imports DataLabelPositionValues = DocumentFormat.OpenXml.Drawing.Charts.DataLabelPositionValues

''' <summary>
''' Calls go in order: CreateWorkBook or OpenWorkBookFromTemplate, then cell and chart calls on the
''' current Sheet, then Save and CloseWorkBook, then SaveAsImage, which converts the saved file.
''' </summary>
Public Class MyExcel

    ''' <summary>
    ''' Several names are synonyms: Number, Numeric, NumberType and Double mean a number; Date,
    ''' BuiltInDate and IsDate mean a date; Text, String and Heading store text, and Heading also
    ''' makes it bold.
    ''' </summary>
    Public Enum ValueTypes
        Text
        [String]
        Number
        Numeric
        NumberType
        [Double]
        [Date]
        BuiltInDate
        IsDate
        Heading
        RightAlignment
        LeftAlignment
    End Enum

    ''' <summary>
    ''' xlPie and PieChart are the same. Column, and any value not matched in ChartRender, gives
    ''' clustered columns.
    ''' </summary>
    Public Enum ChartTypeEnum
        xlLine
        LineMarker
        xlPie
        PieChart
        Column
        BarChart
    End Enum

    Public Property Title As String = ""
    Public Property SourceTemplate As String = ""
    Public Property TargetFile As String = ""
    Public Property OriginalFile As String = ""
    Public Property Query As String = ""
    Public Property StartRow As Integer
    Public Property TotalColumns As Integer
    Public Property TotalRows As Integer
    Public Property PDFFileName As String = ""
    Public Property ImageFileName As String = ""
    Public Property IncludeDataBar As Boolean = True
    Public Property IncludeHeader As Boolean = True
    Public Property DataBarColor As Color = Color.LightBlue

    Public Property ChartHasLegend As Boolean = True
    Public Property ChartRoundedCorners As Boolean
    Public Property ChartShowCategoryName As Boolean
    Public Property ChartShowPercentage As Boolean
    Public Property ChartTextAxisRotate As Boolean
    Public Property ChartTotalDataSeries As Integer
    ''' <summary>
    ''' Converted by name into EPPlus's eLabelPosition, so only positions whose names both enums
    ''' share can be used.
    ''' </summary>
    Public Property ChartDataLabelPosition As DataLabelPositionValues = DataLabelPositionValues.Center

    Private Book As ExcelPackage
    Private Sheet As ExcelWorksheet
    Private ChartType As ChartTypeEnum
    Private ChartTitle As String = ""
    Private AxisX As String = ""
    Private AxisY As String = ""
    ''' <summary>
    ''' The chart's size in cells and its 1-based top-left cell; the defaults give a chart 20 rows
    ''' by 8 columns at A1.
    ''' </summary>
    Private ChartRows As Integer = 20
    Private ChartColumns As Integer = 8
    Private ChartRow As Integer = 1
    Private ChartColumn As Integer = 1
    ''' <summary>
    ''' Holds {r1, r2, c1, c2} from SetChartRange. It is all zero until then, so ChartRender draws
    ''' nothing.
    ''' </summary>
    Private Area(3) As Integer
    ''' <summary>
    ''' Both are keyed by 1-based series and point numbers. ChartRender fills the gaps from its
    ''' palette and clears both after each chart.
    ''' </summary>
    Private SeriesColors As New Dictionary(Of Integer, Color)
    Private PointColors As New Dictionary(Of Integer, Dictionary(Of Integer, Color))
    Private VaryColors As Boolean

    ''' <summary>
    ''' Text dates are parsed with the day before the month.
    ''' </summary>
    Private Shared ReadOnly DayFirst As New CultureInfo("en-GB")
    ''' <summary>
    ''' A lock shared by all instances, so LibreOffice runs one conversion at a time within this
    ''' process.
    ''' </summary>
    Private Shared ReadOnly Converting As New Object

    ' "~/Files/x.xlsx" is under the web root; a rooted path is used as it is.
    Private Shared Function MapFile(ByVal file As String) As String
        If Path.IsPathRooted(file) Then Return file
        Return WebSite.MapPath(file)
    End Function

    Public Sub OpenWorkBookFromTemplate()
        ' TargetFile is overwritten with a copy of the template. Sheet stays unset until
        ' ActivateWorkSheet picks one.
        File.Copy(MapFile(SourceTemplate), MapFile(TargetFile), True)
        Book = New ExcelPackage(New FileInfo(MapFile(TargetFile)))
    End Sub

    Public Sub CreateWorkBook(ByVal file As String)
        TargetFile = file
        Dim target = MapFile(file)
        ' The folder is created if missing and any old file is deleted, so the package starts
        ' empty rather than loading the previous report.
        Directory.CreateDirectory(Path.GetDirectoryName(target))
        IO.File.Delete(target)
        Book = New ExcelPackage(New FileInfo(target))
        Sheet = Book.Workbook.Worksheets.Add("Sheet1")
    End Sub

    Public Sub ActivateWorkSheet(ByVal name As String)
        Sheet = Book.Workbook.Worksheets(name)
        ' A missing sheet is added under that name.
        If Sheet Is Nothing Then Sheet = Book.Workbook.Worksheets.Add(name)
    End Sub

    Public Sub Save()
        Book.Save()
    End Sub

    Public Sub CloseWorkBook()
        ' Book and Sheet are cleared, so a new CreateWorkBook or template open is needed before
        ' more cells are written.
        Book.Dispose()
        Book = Nothing
        Sheet = Nothing
    End Sub

    ' Numbers are invariant text or numbers; dates are day-first text; Left/RightAlignment take a number,
    ' else a date, else text.
    Private Sub PutValue(ByVal cell As ExcelRange, ByVal value As Object, ByVal type As ValueTypes)
        ' Blank text, Nothing or DBNull empties the cell for every type and returns before any
        ' styling, so even a Heading gets no bold.
        Dim text = If(value Is Nothing OrElse IsDBNull(value), "", value.ToString.Trim)
        If text = "" Then
            cell.Value = Nothing
            Return
        End If
        Dim d As Double, day As Date
        ' Strings are parsed in the invariant culture, and NumberStyles.Any allows thousands
        ' separators and currency signs, so "1,234.5" → 1234.5. Other values are tested with
        ' IsNumeric and converted with CDbl.
        Dim isNumber = If(TypeOf value Is String, Double.TryParse(text, NumberStyles.Any, CultureInfo.InvariantCulture, d), IsNumeric(value))
        If isNumber AndAlso Not TypeOf value Is String Then d = CDbl(value)
        ' A date parse is tried for every value, but only the date and alignment types use it.
        Dim isDay = Date.TryParse(text, DayFirst, DateTimeStyles.None, day)
        Select Case type
            Case ValueTypes.Number, ValueTypes.Numeric, ValueTypes.NumberType, ValueTypes.Double
                cell.Value = If(isNumber, CObj(d), text)
            Case ValueTypes.Date, ValueTypes.BuiltInDate, ValueTypes.IsDate
                cell.Value = If(isDay, CObj(day), text)
            Case ValueTypes.RightAlignment, ValueTypes.LeftAlignment
                ' The alignment types try a number first, so "12" is stored as 12, not as a date.
                cell.Value = If(isNumber, CObj(d), If(isDay, CObj(day), text))
                cell.Style.HorizontalAlignment = If(type = ValueTypes.RightAlignment, ExcelHorizontalAlignment.Right, ExcelHorizontalAlignment.Left)
            Case Else
                cell.Value = text
        End Select
        ' A date left in General format would show as a serial number, so it gets dd/MM/yyyy
        ' unless a format was already set.
        If TypeOf cell.Value Is Date AndAlso cell.Style.Numberformat.Format = "General" Then cell.Style.Numberformat.Format = "dd/MM/yyyy"
        If type = ValueTypes.Heading Then cell.Style.Font.Bold = True
    End Sub

    Private Shared Sub Align(ByVal cell As ExcelRange, ByVal v As VerticalAlignmentValues?, ByVal h As HorizontalAlignmentValues?)
        ' Values are converted by enum name, so only names both enums share work. Nothing leaves
        ' that direction unchanged.
        If v.HasValue Then cell.Style.VerticalAlignment = CType([Enum].Parse(GetType(ExcelVerticalAlignment), v.Value.ToString), ExcelVerticalAlignment)
        If h.HasValue Then cell.Style.HorizontalAlignment = CType([Enum].Parse(GetType(ExcelHorizontalAlignment), h.Value.ToString), ExcelHorizontalAlignment)
    End Sub

    Public Sub SetCellValue(ByVal row As Integer, ByVal col As Integer, ByVal value As Object, Optional ByVal type As ValueTypes = ValueTypes.Text, Optional ByVal v As VerticalAlignmentValues? = Nothing, Optional ByVal h As HorizontalAlignmentValues? = Nothing)
        PutValue(Sheet.Cells(row, col), value, type)
        Align(Sheet.Cells(row, col), v, h)
    End Sub

    Public Sub SetCellValueByReference(ByVal ref As String, ByVal value As Object, Optional ByVal type As ValueTypes = ValueTypes.Text, Optional ByVal v As VerticalAlignmentValues? = Nothing, Optional ByVal h As HorizontalAlignmentValues? = Nothing)
        PutValue(Sheet.Cells(ref), value, type)
        Align(Sheet.Cells(ref), v, h)
    End Sub

    ''' <summary>
    ''' Returns the stored value as text, not the formatted text shown; an empty cell gives "".
    ''' </summary>
    Public Function GetCellValue(ByVal ref As String) As String
        Dim value = Sheet.Cells(ref).Value
        Return If(value Is Nothing, "", value.ToString)
    End Function

    ' One row from startCol on; the colour fills the cells, bold sets the font.
    Public Sub AddRow(ByVal row As Integer, ByVal startCol As Integer, ByVal type As ValueTypes, ByVal bold As Boolean, ByVal fill As Color, ByVal h As HorizontalAlignmentValues, ByVal ParamArray values() As Object)
        ' Each value goes into the next column to the right. The solid pattern, the fill colour
        ' and the bold flag are set on every cell, whatever colour is passed.
        For i = 0 To values.Length - 1
            Dim cell = Sheet.Cells(row, startCol + i)
            PutValue(cell, values(i), type)
            cell.Style.Font.Bold = bold
            cell.Style.Fill.PatternType = ExcelFillStyle.Solid
            cell.Style.Fill.BackgroundColor.SetColor(fill)
            Align(cell, Nothing, h)
        Next
    End Sub

    Public Sub AddDate(ByVal row As Integer, ByVal col As Integer, ByVal dayFirstText As String)
        ' Text that is not a day-first date is stored as it is.
        PutValue(Sheet.Cells(row, col), dayFirstText, ValueTypes.Date)
    End Sub

    Public Sub SetCellFormat(ByVal row As Integer, ByVal col As Integer, ByVal format As String)
        Sheet.Cells(row, col).Style.Numberformat.Format = format
    End Sub

    Public Sub SetCellFormat(ByVal ref As String, ByVal format As String)
        Sheet.Cells(ref).Style.Numberformat.Format = format
    End Sub

    Public Sub SetCellWrapping(ByVal row As Integer, ByVal col As Integer, ByVal wrap As Boolean)
        Sheet.Cells(row, col).Style.WrapText = wrap
    End Sub

    Public Sub SetCellWrapping(ByVal ref As String, ByVal wrap As Boolean)
        Sheet.Cells(ref).Style.WrapText = wrap
    End Sub

    Public Sub SetCellShrinkToFit(ByVal row As Integer, ByVal col As Integer, ByVal shrink As Boolean)
        Sheet.Cells(row, col).Style.ShrinkToFit = shrink
    End Sub

    Public Sub SetCellShrinkToFit(ByVal ref As String, ByVal shrink As Boolean)
        Sheet.Cells(ref).Style.ShrinkToFit = shrink
    End Sub

    Public Sub SetCellAlignment(ByVal ref As String, ByVal v As VerticalAlignmentValues, ByVal h As HorizontalAlignmentValues)
        Align(Sheet.Cells(ref), v, h)
    End Sub

    ' Columns 1 to cols, fitted to the cells from startRow down.
    Public Sub SetCellAutoFit(ByVal cols As Integer, ByVal startRow As Integer)
        ' There is nothing to fit when the sheet is empty or has no rows from startRow down.
        If Sheet.Dimension Is Nothing OrElse Sheet.Dimension.End.Row < startRow Then Return
        ' Only rows from startRow down are measured, so a long title above them does not widen the
        ' first column.
        Sheet.Cells(startRow, 1, Sheet.Dimension.End.Row, cols).AutoFitColumns()
    End Sub

    Public Sub SetRowHeight(ByVal row As Integer, ByVal height As Double)
        Sheet.Row(row).Height = height
    End Sub

    Public Sub SetColumnFormat(ByVal col As Integer, ByVal format As String)
        Sheet.Column(col).Style.Numberformat.Format = format
    End Sub

    Public Sub SetColumnFormatAlignment(ByVal col As Integer, ByVal format As String, ByVal h As HorizontalAlignmentValues)
        SetColumnFormat(col, format)
        Sheet.Column(col).Style.HorizontalAlignment = CType([Enum].Parse(GetType(ExcelHorizontalAlignment), h.ToString), ExcelHorizontalAlignment)
    End Sub

    Public Sub SetColumnFormatAlignment(ByVal format As String, ByVal h As HorizontalAlignmentValues, ByVal ParamArray cols() As Integer)
        For Each col In cols
            SetColumnFormatAlignment(col, format, h)
        Next
    End Sub

    ' A thin border on every cell of the block; nothing when the block has no rows.
    Public Sub SetBorderAroundCells(ByVal endRow As Integer, ByVal endCol As Integer, ByVal startRow As Integer, ByVal startCol As Integer)
        If endRow < startRow OrElse endCol < startCol Then Return
        With Sheet.Cells(startRow, startCol, endRow, endCol).Style.Border
            .Top.Style = ExcelBorderStyle.Thin
            .Bottom.Style = ExcelBorderStyle.Thin
            .Left.Style = ExcelBorderStyle.Thin
            .Right.Style = ExcelBorderStyle.Thin
        End With
    End Sub

    ' Header and footer centred ("&" doubled, as Excel reads it as a code); the page one wide.
    Public Sub SetHeaderFooterOrientation(ByVal header As String, ByVal footer As String, ByVal paper As SpreadsheetLight.SLPaperSizeValues, ByVal orientation As OrientationValues)
        Sheet.HeaderFooter.OddHeader.CenteredText = header.Replace("&", "&&")
        Sheet.HeaderFooter.OddFooter.CenteredText = footer.Replace("&", "&&")
        ' The SpreadsheetLight paper number is cast by value to EPPlus's ePaperSize.
        Sheet.PrinterSettings.PaperSize = CType(CInt(paper), ePaperSize)
        Sheet.PrinterSettings.Orientation = If(orientation = OrientationValues.Landscape, eOrientation.Landscape, eOrientation.Portrait)
        ' FitToHeight 0 lets the page count grow downward while every column fits on one page
        ' width.
        Sheet.PrinterSettings.FitToPage = True
        Sheet.PrinterSettings.FitToWidth = 1
        Sheet.PrinterSettings.FitToHeight = 0
    End Sub

    Public Sub SetProgressDataBar(ByVal fromRef As String, ByVal toRef As String)
        ' fromRef and toRef are joined into one range such as "B2:B10".
        Sheet.ConditionalFormatting.AddDatabar(New ExcelAddress(fromRef & ":" & toRef), DataBarColor)
    End Sub

    Public Sub SetChartType(ByVal type As ChartTypeEnum)
        ChartType = type
    End Sub

    Public Sub SetChartTitle(ByVal text As String)
        ChartTitle = text
    End Sub

    Public Sub SetChartAxisTitles(ByVal x As String, ByVal y As String)
        AxisX = x
        AxisY = y
    End Sub

    ' The chart spans this many rows and columns from its placement cell.
    Public Sub SetChartSize(ByVal rows As Integer, ByVal cols As Integer)
        ChartRows = rows
        ChartColumns = cols
    End Sub

    Public Sub SetChartPlacement(ByVal row As Integer, ByVal col As Integer)
        ChartRow = row
        ChartColumn = col
    End Sub

    ' Row r1 holds the series names, column c1 the categories; each column after it is a series.
    Public Sub SetChartRange(ByVal r1 As Integer, ByVal r2 As Integer, ByVal c1 As Integer, ByVal c2 As Integer)
        ' Stored for ChartRender, which reads r1 and c1 as the header row and category column. A
        ' range of 1, 5, 1, 3 gives two series with four points each.
        Area = {r1, r2, c1, c2}
    End Sub

    Public Sub SetChartDataSeriesColor(ByVal series As Integer, ByVal count As Integer, ByVal color As Color)
        ' series is 1-based; a later call for the same series replaces its colour.
        SeriesColors(series) = color
    End Sub

    Public Sub SetChartDataPointColor(ByVal series As Integer, ByVal point As Integer, ByVal color As Color)
        If Not PointColors.ContainsKey(series) Then PointColors(series) = New Dictionary(Of Integer, Color)
        PointColors(series)(point) = color
    End Sub

    Public Sub SetChartDataPointToDifferentColors(ByVal series As Integer, ByVal count As Integer)
        ' Applies to every series of the next chart. Each point takes a palette colour unless
        ' SetChartDataPointColor gave it one.
        VaryColors = True
    End Sub

    ' Draws the chart set up by the SetChart* calls; a range with no data rows draws nothing.
    Public Sub ChartRender()
        Dim r1 = Area(0), r2 = Area(1), c1 = Area(2), c2 = Area(3)
        ' The range needs a header row above at least one data row, and a category column to the
        ' left of at least one series column.
        If r2 <= r1 OrElse c2 <= c1 Then Return
        Dim isPie = ChartType = ChartTypeEnum.xlPie Or ChartType = ChartTypeEnum.PieChart
        Dim isLine = ChartType = ChartTypeEnum.xlLine Or ChartType = ChartTypeEnum.LineMarker
        Dim kind = eChartType.ColumnClustered
        Select Case ChartType
            Case ChartTypeEnum.xlLine : kind = eChartType.Line
            Case ChartTypeEnum.LineMarker : kind = eChartType.LineMarkers
            Case ChartTypeEnum.xlPie, ChartTypeEnum.PieChart : kind = eChartType.Pie
            Case ChartTypeEnum.BarChart : kind = eChartType.BarClustered
        End Select
        ' Names are numbered by the sheet's drawing count, so each new chart gets a new name.
        Dim chart = Sheet.Drawings.AddChart("Chart" & (Sheet.Drawings.Count + 1), kind)
        ' SetPosition and To take 0-based rows and columns, hence the -1. Placement (5, 2) with
        ' size 20×8 spans 0-based rows 4 to 24 and columns 1 to 9.
        chart.SetPosition(ChartRow - 1, 0, ChartColumn - 1, 0)
        chart.To.Row = ChartRow - 1 + ChartRows
        chart.To.Column = ChartColumn - 1 + ChartColumns
        ' A pie uses only the first series column.
        If isPie Then c2 = c1 + 1
        For c = c1 + 1 To c2
            ' The values are rows r1+1 to r2 of column c, and the categories are the same rows of
            ' column c1.
            Dim serie = chart.Series.Add(Sheet.Cells(r1 + 1, c, r2, c), Sheet.Cells(r1 + 1, c1, r2, c1))
            serie.Header = Sheet.Cells(r1, c).Text
            If ChartShowCategoryName Or ChartShowPercentage Then
                ' DataLabel is reached late-bound through Object, so the concrete series type is
                ' not needed here.
                Dim label = CType(serie, Object).DataLabel
                label.ShowCategory = ChartShowCategoryName
                label.ShowPercent = ChartShowPercentage
                label.Position = [Enum].Parse(GetType(eLabelPosition), ChartDataLabelPosition.ToString)
            End If
        Next
        If ChartTitle <> "" Then chart.Title.Text = ChartTitle
        If Not isPie Then
            chart.XAxis.Title.Text = AxisX
            chart.YAxis.Title.Text = AxisY
        End If
        If Not ChartHasLegend Then chart.Legend.Remove()
        chart.RoundedCorners = ChartRoundedCorners
        ' Pies always vary their colours by point.
        chart.VaryColors = VaryColors Or isPie
        ' LibreOffice leaves automatic fills empty in a workbook without a theme, so bars and slices
        ' that were given no colour take one from a palette.
        Dim palette = {Color.SteelBlue, Color.Orange, Color.ForestGreen, Color.Firebrick, Color.MediumPurple, Color.Goldenrod, Color.Teal, Color.SlateGray}
        For s = 1 To chart.Series.Count
            If isPie Or VaryColors Then
                If Not PointColors.ContainsKey(s) Then PointColors(s) = New Dictionary(Of Integer, Color)
                ' Every point of the range gets a colour, and colours already set with
                ' SetChartDataPointColor are kept.
                For p = 1 To r2 - r1
                    If Not PointColors(s).ContainsKey(p) Then PointColors(s)(p) = palette((p - 1) Mod palette.Length)
                Next
            ElseIf Not isLine And Not SeriesColors.ContainsKey(s) Then
                SeriesColors(s) = palette((s - 1) Mod palette.Length)
            End If
        Next
        ColourChart(chart.ChartXml, isLine, isPie)
        ' Colour settings hold for one chart only. Title, axis titles, size, placement and range
        ' carry over to the next ChartRender.
        SeriesColors.Clear()
        PointColors.Clear()
        VaryColors = False
    End Sub

    ' EPPlus 4.5 has no series, point or label-rotation setters, so these go into the chart XML.
    Private Sub ColourChart(ByVal doc As XmlDocument, ByVal isLine As Boolean, ByVal isPie As Boolean)
        Const C = "http://schemas.openxmlformats.org/drawingml/2006/chart"
        Const A = "http://schemas.openxmlformats.org/drawingml/2006/main"
        Dim ns As New XmlNamespaceManager(doc.NameTable)
        ns.AddNamespace("c", C)
        Dim series = doc.SelectNodes("//c:ser", ns)
        ' Builds an element in the chart namespace for prefix "c" and in the drawing namespace
        ' otherwise, with a val attribute when a value is given.
        Dim Element = Function(prefix As String, name As String, value As String) As XmlElement
                          Dim e = doc.CreateElement(prefix, name, If(prefix = "c", C, A))
                          If value IsNot Nothing Then e.SetAttribute("val", value)
                          Return e
                      End Function
        Dim Fill = Function(color As Color) As XmlElement
                       Dim sp = Element("c", "spPr", Nothing)
                       Dim solid = Element("a", "solidFill", Nothing)
                       ' The colour as six hex digits with no alpha: SteelBlue → "4682B4".
                       solid.AppendChild(Element("a", "srgbClr", (color.ToArgb And &HFFFFFF).ToString("X6")))
                       ' A line series is coloured through its outline (a:ln), because a fill does
                       ' not show on a line.
                       If isLine Then
                           sp.AppendChild(Element("a", "ln", Nothing)).AppendChild(solid)
                       Else
                           sp.AppendChild(solid)
                       End If
                       Return sp
                   End Function
        ' The schema fixes the order of child elements, so the node goes before the first listed
        ' sibling that exists, or last if none do.
        Dim Insert = Sub(ser As XmlNode, node As XmlNode, before As String)
                         For Each name In before.Split(","c)
                             Dim at = ser.SelectSingleNode("c:" & name, ns)
                             If at IsNot Nothing Then
                                 ser.InsertBefore(node, at)
                                 Return
                             End If
                         Next
                         ser.AppendChild(node)
                     End Sub
        For Each s In SeriesColors
            If s.Key > series.Count Then Continue For
            ' Any spPr already there is removed, so the series keeps only one.
            Dim old = series(s.Key - 1).SelectSingleNode("c:spPr", ns)
            If old IsNot Nothing Then old.ParentNode.RemoveChild(old)
            Insert(series(s.Key - 1), Fill(s.Value), "marker,explosion,invertIfNegative,pictureOptions,dPt,dLbls,trendline,errBars,cat,val")
        Next
        For Each s In PointColors
            If s.Key > series.Count Then Continue For
            ' Points are added in index order, each before the same later siblings, so the dPt
            ' elements end up ascending.
            For Each p In s.Value.OrderBy(Function(x) x.Key)
                Dim point = doc.CreateElement("c", "dPt", C)
                ' The idx of a dPt is 0-based, so point 1 becomes idx 0.
                point.AppendChild(Element("c", "idx", (p.Key - 1).ToString))
                If isPie Then point.AppendChild(Element("c", "bubble3D", "0"))
                point.AppendChild(Fill(p.Value))
                Insert(series(s.Key - 1), point, "dLbls,trendline,errBars,cat,val")
            Next
        Next
        Dim axis = doc.SelectSingleNode("//c:catAx", ns)
        If ChartTextAxisRotate And axis IsNot Nothing Then
            Dim text = Element("c", "txPr", Nothing)
            Dim body = Element("a", "bodyPr", Nothing)
            ' DrawingML angles are in 60000ths of a degree, so -2700000 turns the category labels
            ' 45 degrees upward.
            body.SetAttribute("rot", "-2700000")
            text.AppendChild(body)
            text.AppendChild(Element("a", "lstStyle", Nothing))
            text.AppendChild(Element("a", "p", Nothing)).AppendChild(Element("a", "pPr", Nothing)).AppendChild(Element("a", "defRPr", Nothing))
            Dim old = axis.SelectSingleNode("c:txPr", ns)
            If old IsNot Nothing Then axis.RemoveChild(old)
            ' txPr goes before the crossing elements, in the order the axis schema requires.
            Insert(axis, text, "crossAx,crosses,crossesAt")
        End If
    End Sub

    ' The saved workbook (or OriginalFile) as PDF, and as PNG when withImage; the names are URLs under the
    ' web root.
    Public Sub SaveAsImage(ByVal withImage As Boolean)
        ' When OriginalFile is set, it is converted instead of the workbook just written.
        Dim source = If(OriginalFile <> "", OriginalFile, TargetFile)
        PDFFileName = Convert(source, "pdf")
        If withImage Then ImageFileName = Convert(source, "png")
    End Sub

    ' Also makes PowerPoint's PNG, so LibreOffice runs one conversion at a time in one profile.
    Friend Shared Function Convert(ByVal source As String, ByVal format As String) As String
        Dim file = MapFile(source)
        Dim output = Path.ChangeExtension(file, format)
        ' The profile folder is named by process id, so each worker process has its own.
        Dim profile = Path.Combine(Path.GetTempPath(), "reportshow-soffice-" & Process.GetCurrentProcess().Id)
        SyncLock Converting
            ' Any old output is deleted first, so finding one afterwards shows that this run made
            ' it.
            IO.File.Delete(output)
            ' UserInstallation takes a file URI, hence Uri.AbsoluteUri. The output is written next
            ' to the source with the same base name.
            Dim info As New ProcessStartInfo("soffice", "-env:UserInstallation=" & New Uri(profile).AbsoluteUri & " --headless --convert-to " & format & " --outdir """ & Path.GetDirectoryName(file) & """ """ & file & """")
            info.UseShellExecute = False
            Using run = Process.Start(info)
                run.WaitForExit()
            End Using
        End SyncLock
        ' Success is judged only by whether the output file exists, not by the exit code.
        If Not IO.File.Exists(output) Then Throw New IOException("LibreOffice made no " & format & " of " & file)
        ' The result is the source's path relative to the web root with the new extension:
        ' "~/Files/a.xlsx" → "Files/a.pdf".
        Return Path.ChangeExtension(source.TrimStart("~"c).TrimStart("/"c), format)
    End Function

End Class
