Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Web.UI
Imports System.Web.UI.DataVisualization.Charting

' A chart builder placed on a page: the caller fills it (Clear, settings, points), then Save draws it
' with System.Drawing as a PNG under ~/Charts and SavedTo gives its URL. One control serves many charts.
' (Mono's chart engine has no drawing code, so the columns and pies are drawn here.)
Public Class MyChart
    Inherits Control

    Public Enum PieLabelStyle
        Outside
    End Enum

    Public Enum PieDrawingStyle
        SoftEdge
    End Enum

    ''' <summary>
    ''' X is the category label and Y the value. Color stays empty unless it is set per point; a
    ''' point colour then overrides the series colour for columns and the palette for pie slices.
    ''' </summary>
    Private Class ChartPoint
        Public X As String
        Public Y As Double
        Public Color As Color
    End Class

    ''' <summary>
    ''' Series are matched by name without regard to case. Color stays Color.Empty until it is set,
    ''' and an empty colour is drawn as the palette colour at the series' position.
    ''' </summary>
    Private Class ChartSeries
        Public Name As String
        Public Color As Color
        Public Points As New List(Of ChartPoint)
    End Class

    ''' <summary>
    ''' Indexes wrap with Mod, so the 13th series or point reuses the first colour.
    ''' </summary>
    Private Shared ReadOnly Palette As Color() = {Color.SteelBlue, Color.Orange, Color.SeaGreen, Color.IndianRed, Color.MediumPurple,
        Color.Goldenrod, Color.DarkCyan, Color.Chocolate, Color.OliveDrab, Color.HotPink, Color.SlateGray, Color.DarkKhaki}

    ''' <summary>
    ''' Insertion order decides how columns group, the order of the legend and, for pies, which
    ''' series is drawn.
    ''' </summary>
    Private Series As New List(Of ChartSeries)
    Private FontName As String
    Private FontSize As Single
    ''' <summary>
    ''' The pie's diameter as a percent of the smaller side of the drawing area; it is 0 until
    ''' Pie_Setup sets it.
    ''' </summary>
    Private PieSize As Integer
    ''' <summary>
    ''' The zero-based index of the pie slice that is pushed outwards. It starts at 0, so the first
    ''' slice is offset unless another index is given, and Clear leaves it as it is.
    ''' </summary>
    Private Exploded As Integer

    ' Every chart sets the size, font, legend, type and label format; the settings that only ever
    ' get one value (no border, plain, 3D pies with inside labels, truncated axis labels, a legend
    ' at the bottom right, values shown) are drawn that way and not read.
    Public Property Height As Integer
    Public Property Width As Integer
    Public Property BorderWidth As Integer
    Public Property Enable3D As Boolean
    Public Property Legend_Visible As Boolean
    Public Property Legend_Location As Docking
    Public Property Legend_Alignment As StringAlignment
    Public Property YAxisTitle As String = ""
    Public Property YAxisLabelFormat As String = ""
    Public Property ChartType As SeriesChartType
    Public Property ShowToolTips As Boolean
    Public Property Plain As Boolean
    Public Property PieLabelsInside As Boolean
    Public Property XAxisTruncateLabels As Boolean
    Public ReadOnly Property SavedTo As String = ""

    ''' <summary>
    ''' Only the series and the axis title are reset. Size, font, type, legend, pie size and
    ''' exploded index carry over from the previous chart, so a reused control has to set them
    ''' again.
    ''' </summary>
    Public Sub Clear()
        Series = New List(Of ChartSeries)
        YAxisTitle = ""
    End Sub

    Public Sub SetFont(ByVal name As String, ByVal size As Single)
        FontName = name
        FontSize = size
    End Sub

    ''' <summary>
    ''' The colour goes on the point, not on the series. A blank or unreadable name gives
    ''' Color.Empty, so the slice falls back to the palette by its index.
    ''' </summary>
    Public Sub AddPiePoint(ByVal label As String, ByVal value As Object, ByVal colorName As String, ByVal showValue As Boolean, ByVal seriesName As String)
        AddPoint(seriesName, label, value).Color = ColorOf(colorName)
    End Sub

    ' The pie's size in percent of the drawing area is the fourth argument; the others only say pie.
    Public Sub Pie_Setup(ByVal type As SeriesChartType, ByVal labelStyle As PieLabelStyle, ByVal n1 As Integer, ByVal size As Integer, ByVal drawingStyle As PieDrawingStyle, ByVal b As Boolean)
        ChartType = type
        PieSize = size
    End Sub

    Public Sub Pie_ExplodePoint(ByVal index As Integer, ByVal seriesName As String)
        Exploded = index
    End Sub

    ''' <summary>
    ''' Unlike the longer overload, this one leaves the series colour alone.
    ''' </summary>
    Public Sub Series_AddXY(ByVal seriesName As String, ByVal x As String, ByVal y As Object, ByVal label As String, ByVal showValue As Boolean)
        AddPoint(seriesName, x, y)
    End Sub

    ''' <summary>
    ''' Each call sets the series colour again, so the colour name of the last point added wins. A
    ''' blank name resets the series to Color.Empty, which means the palette.
    ''' </summary>
    Public Sub Series_AddXY(ByVal seriesName As String, ByVal x As String, ByVal y As Object, ByVal label As String, ByVal type As SeriesChartType, ByVal colorName As String, ByVal showValue As Boolean, ByVal marker As MarkerStyle, ByVal b As Boolean)
        AddPoint(seriesName, x, y)
        GetSeries(seriesName).Color = ColorOf(colorName)
    End Sub

    Public Sub Series_Color(ByVal seriesName As String, ByVal color As Color)
        GetSeries(seriesName).Color = color
    End Sub

    ' Series that have no colour of their own get one each from the palette.
    Public Sub Series_Colourize()
        For i = 0 To Series.Count - 1
            ' A series that already has a colour keeps it, and the others still take their colour
            ' by position, so series i gets Palette(i Mod 12) whatever its neighbours hold.
            If Series(i).Color.IsEmpty Then Series(i).Color = Palette(i Mod Palette.Length)
        Next
    End Sub

    ' Every point of the series (of all series when none is named) gets its own palette colour.
    Public Sub Series_DifferentColors(Optional ByVal seriesName As String = "")
        ' Point colours override the series colour in DrawColumns, so the bars of one series then
        ' differ from category to category.
        For Each s In Series
            If seriesName = "" OrElse String.Equals(s.Name, seriesName, StringComparison.OrdinalIgnoreCase) Then
                For i = 0 To s.Points.Count - 1
                    s.Points(i).Color = Palette(i Mod Palette.Length)
                Next
            End If
        Next
    End Sub

    ' Draws the chart to ~/Charts/<cleaned name>.png.
    Public Sub Save(ByVal name As String)
        ' Characters other than letters, digits, blank, "-", "_" and "." become "_", then blanks
        ' become "_" too: "Sales Q1/Q2" → "Sales_Q1_Q2.png".
        Dim file = Files.File_CleanName(name).Replace(" ", "_") & ".png"
        WebSite.Directory_Create("Charts")
        ' The bitmap is exactly Width by Height pixels. The bitmap, the graphics and the font are
        ' all disposed on leaving the block, even if drawing throws.
        Using bmp As New Bitmap(Width, Height), g = Graphics.FromImage(bmp), font As New Font(FontName, FontSize)
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.TextRenderingHint = Text.TextRenderingHint.AntiAlias
            g.Clear(Color.White)
            Dim area As New RectangleF(0, 0, bmp.Width, bmp.Height)
            ' The legend is drawn first so that it can shrink the area; the chart then fills what
            ' is left above it.
            If Legend_Visible AndAlso Series.Count > 0 Then area = DrawLegend(g, font, area)
            ' Every chart type other than Pie is drawn as grouped columns.
            If ChartType = SeriesChartType.Pie Then
                DrawPie(g, font, area)
            Else
                DrawColumns(g, font, area)
            End If
            ' The file is overwritten on each save, so one name always holds the latest chart.
            bmp.Save(WebSite.MapPath("~/Charts/" & file), ImageFormat.Png)
        End Using
        ' The ticks query string changes the URL on every save, so a browser does not keep showing
        ' a cached earlier image of the same file.
        _SavedTo = "~/Charts/" & file & "?" & DateTime.Now.Ticks
    End Sub

    ''' <summary>
    ''' When no series has that name, a new one is appended, so the first point given for a name
    ''' fixes that series' position.
    ''' </summary>
    Private Function GetSeries(ByVal seriesName As String) As ChartSeries
        For Each s In Series
            If String.Equals(s.Name, seriesName, StringComparison.OrdinalIgnoreCase) Then Return s
        Next
        Dim ns As New ChartSeries With {.Name = seriesName}
        Series.Add(ns)
        Return ns
    End Function

    Private Function AddPoint(ByVal seriesName As String, ByVal x As String, ByVal y As Object) As ChartPoint
        Dim s = GetSeries(seriesName)
        ' A null X becomes "", so labels and MeasureString never receive Nothing.
        Dim p As New ChartPoint With {.X = If(x, ""), .Y = ToNumber(y)}
        s.Points.Add(p)
        Return p
    End Function

    ''' <summary>
    ''' Null and DBNull read as 0. Text that Double.TryParse rejects in the current culture goes to
    ''' Val, which reads leading digits with a dot as the decimal mark: "12.5 M" → 12.5, "abc" → 0.
    ''' </summary>
    Private Shared Function ToNumber(ByVal y As Object) As Double
        If y Is Nothing OrElse IsDBNull(y) Then Return 0
        Dim d As Double
        If Double.TryParse(y.ToString, d) Then Return d
        Return Val(y.ToString)
    End Function

    ' A colour name or #rrggbb; anything else leaves the colour to the palette.
    Private Shared Function ColorOf(ByVal colorName As String) As Color
        If String.IsNullOrWhiteSpace(colorName) Then Return Color.Empty
        Try
            Return ColorTranslator.FromHtml(colorName.Trim)
        Catch ex As Exception
            Return Color.Empty
        End Try
    End Function

    ' Point labels keep two decimals, as budgets arrive in millions ("P" formats stay as they are).
    Private Function PointValue(ByVal v As Double) As String
        ' With "P0", 0.25 shows as "25%". Otherwise, in an English culture, 1234.5 shows as
        ' "1,234.5" and 3.00 as "3", because unused decimals are dropped.
        If YAxisLabelFormat.StartsWith("P") Then Return v.ToString(YAxisLabelFormat)
        Return v.ToString("#,##0.##")
    End Function

    ' Series names in rows at the bottom, aligned right; returns what is left for the chart.
    Private Function DrawLegend(ByVal g As Graphics, ByVal font As Font, ByVal area As RectangleF) As RectangleF
        ' A row is one text line plus 4 pixels high. Each entry's width is its name, plus a swatch
        ' as wide as the row is high, plus 6 pixels of spacing.
        Dim h = font.GetHeight(g) + 4
        Dim widths = Series.ConvertAll(Function(s) g.MeasureString(s.Name, font).Width + h + 6)
        Dim rows As New List(Of List(Of Integer)) From {New List(Of Integer)}
        Dim used As Single = 0
        For i = 0 To Series.Count - 1
            ' A new row starts when the entry would pass the width less an 8-pixel margin. A row
            ' is never left empty, so an entry wider than the area gets a row of its own.
            If used + widths(i) > area.Width - 8 AndAlso rows(rows.Count - 1).Count > 0 Then
                rows.Add(New List(Of Integer))
                used = 0
            End If
            rows(rows.Count - 1).Add(i)
            used += widths(i)
        Next
        ' The rows are stacked up from the bottom edge with 2 pixels to spare: two rows 18 high
        ' start at Bottom - 38.
        Dim y = area.Bottom - rows.Count * h - 2
        For Each row In rows
            Dim total As Single = 0
            For Each i In row
                total += widths(i)
            Next
            ' Each row is right-aligned with a 4-pixel margin.
            Dim x = area.Right - total - 4
            For Each i In row
                LegendItem(g, font, Series(i), i, x, y, h)
                x += widths(i)
            Next
            y += h
        Next
        ' The area keeps its top and loses the legend's height plus 4: a 300-high area with two
        ' rows 18 high leaves 260.
        Return New RectangleF(area.Left, area.Top, area.Width, area.Height - rows.Count * h - 4)
    End Function

    Private Sub LegendItem(ByVal g As Graphics, ByVal font As Font, ByVal s As ChartSeries, ByVal i As Integer, ByVal x As Single, ByVal y As Single, ByVal h As Single)
        Using b As New SolidBrush(SeriesColor(s, i))
            ' The swatch is a square h - 4 wide, moved down 2 pixels so it is centred on the text
            ' line.
            g.FillRectangle(b, x, y + 2, h - 4, h - 4)
        End Using
        g.DrawString(s.Name, font, Brushes.Black, x + h, y)
    End Sub

    ''' <summary>
    ''' i is the series' position, so default colours follow the order in which series were added.
    ''' </summary>
    Private Function SeriesColor(ByVal s As ChartSeries, ByVal i As Integer) As Color
        Return If(s.Color.IsEmpty, Palette(i Mod Palette.Length), s.Color)
    End Function

    ' Grouped columns: point n of every series sits in category n, labelled by the first series' X.
    Private Sub DrawColumns(ByVal g As Graphics, ByVal font As Font, ByVal area As RectangleF)
        Dim labels As New List(Of String)
        ' Both bounds start at 0, so the axis always includes zero, even when every value is
        ' positive.
        Dim yMin As Double = 0, yMax As Double = 0
        For Each s In Series
            For i = 0 To s.Points.Count - 1
                ' The label for index i comes from the first series that reaches that index, so a
                ' later, longer series supplies the labels beyond the end of shorter earlier ones.
                If i >= labels.Count Then labels.Add(s.Points(i).X)
                yMin = Math.Min(yMin, s.Points(i).Y)
                yMax = Math.Max(yMax, s.Points(i).Y)
            Next
        Next
        ' Equal bounds, as with no points or all-zero values, are widened to a range of 1 so that
        ' the step and the scale below never divide by zero.
        If yMax = yMin Then yMax = yMin + 1
        ' The step aims at about five gridlines, rounded up to 1, 2, 5 or 10 times a power of ten.
        ' A range of 0 to 870 gives raw 174, mag 100 and ratio 1.74, so the step is 200 and the
        ' axis runs from 0 to 1000.
        Dim raw = (yMax - yMin) / 5
        Dim mag = Math.Pow(10, Math.Floor(Math.Log10(raw)))
        Dim stepSize = If(raw / mag <= 1, 1, If(raw / mag <= 2, 2, If(raw / mag <= 5, 5, 10))) * mag
        Dim axisMin = Math.Floor(yMin / stepSize) * stepSize
        Dim axisMax = Math.Ceiling(yMax / stepSize) * stepSize

        Dim lineH = font.GetHeight(g)
        Dim labelW As Single = 0
        Dim v = axisMin
        ' The half-step slack keeps the top gridline even when floating-point drift builds up from
        ' adding stepSize again and again.
        Do While v <= axisMax + stepSize / 2
            labelW = Math.Max(labelW, g.MeasureString(v.ToString(YAxisLabelFormat), font).Width)
            v += stepSize
        Loop
        ' The left margin holds the rotated Y title (one line plus 6) when there is one, then the
        ' widest tick label, then 4 pixels.
        Dim left = area.Left + If(YAxisTitle = "", 4, lineH + 6) + labelW + 4
        ' Each category gets an equal slot across the plot, which ends 10 pixels short of the
        ' right edge. Max(…, 1) covers the case of no labels.
        Dim slot = (area.Right - 10 - left) / Math.Max(labels.Count, 1)
        Dim rotate = False
        Dim bottomH = lineH + 6
        ' Once any label is wider than its slot, all labels are drawn vertically, and the bottom
        ' band grows to fit them up to 70 pixels plus 8.
        For Each l In labels
            Dim w = g.MeasureString(l, font).Width
            If w > slot Then rotate = True
            If rotate Then bottomH = Math.Max(bottomH, Math.Min(w, 70) + 8)
        Next
        ' The plot leaves one line plus 6 pixels at the top for the value labels above the tallest
        ' bars.
        Dim plot As New RectangleF(left, area.Top + lineH + 6, area.Right - 10 - left, area.Bottom - bottomH - (area.Top + lineH + 6))
        ' A minimum height of 10 keeps the scale positive when the area is very short.
        If plot.Height < 10 Then plot.Height = 10
        ' Maps a value to a pixel row: axisMin lands on plot.Bottom and axisMax on plot.Top.
        Dim yOf = Function(value As Double) CSng(plot.Bottom - (value - axisMin) / (axisMax - axisMin) * plot.Height)

        Dim right As New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center}
        v = axisMin
        Do While v <= axisMax + stepSize / 2
            Dim y = yOf(v)
            g.DrawLine(Pens.Gainsboro, plot.Left, y, plot.Right, y)
            ' Each tick label is right-aligned in a box two lines tall, centred on its gridline.
            g.DrawString(v.ToString(YAxisLabelFormat), font, Brushes.Black, New RectangleF(area.Left, y - lineH, left - 4 - area.Left, lineH * 2), right)
            v += stepSize
        Loop
        If YAxisTitle <> "" Then
            Dim state = g.Save()
            ' The title is drawn at the left edge, turned 90° anticlockwise and centred vertically
            ' on the plot.
            g.TranslateTransform(area.Left + 2, plot.Top + plot.Height / 2)
            g.RotateTransform(-90)
            g.DrawString(YAxisTitle, font, Brushes.Black, New PointF(-g.MeasureString(YAxisTitle, font).Width / 2, 0))
            g.Restore(state)
        End If

        ' The bars of one category share 80% of the slot, leaving 10% on each side: a slot 100
        ' wide with 4 series gives bars 20 wide.
        Dim barW = slot * 0.8F / Math.Max(Series.Count, 1)
        ' yMin starts at 0, so axisMin is never above 0 and this is always the pixel row of value
        ' 0. Bars for positive values rise from it and bars for negative values hang below it.
        Dim zero = yOf(Math.Max(axisMin, 0))
        Dim small As New Font(FontName, Math.Max(FontSize - 1, 6))
        Dim centre As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Far}
        For si = 0 To Series.Count - 1
            Dim s = Series(si)
            For i = 0 To s.Points.Count - 1
                Dim p = s.Points(i)
                ' x is the start of the slot, plus its 10% margin, plus one bar width for each
                ' earlier series.
                Dim x = plot.Left + i * slot + slot * 0.1F + si * barW
                ' top is the upper edge of the bar on either side of zero, and the height is the
                ' absolute distance to the zero line.
                Dim top = Math.Min(yOf(p.Y), zero)
                Using b As New SolidBrush(If(p.Color.IsEmpty, SeriesColor(s, si), p.Color))
                    g.FillRectangle(b, x, top, barW, Math.Abs(yOf(p.Y) - zero))
                End Using
                Dim text = PointValue(p.Y)
                ' A value label is drawn only if it fits within the bar width plus 4. Its box is
                ' widened by one slot on each side so that centring does not clip it.
                If g.MeasureString(text, small).Width <= barW + 4 Then g.DrawString(text, small, Brushes.Black, New RectangleF(x - slot, top - lineH - 1, barW + 2 * slot, lineH), centre)
            Next
        Next
        small.Dispose()
        g.DrawLine(Pens.Gray, plot.Left, plot.Top, plot.Left, plot.Bottom)
        g.DrawLine(Pens.Gray, plot.Left, zero, plot.Right, zero)

        For i = 0 To labels.Count - 1
            Dim l = labels(i)
            If rotate Then
                ' Vertical labels are cut with an ellipsis to the band height, less the 8 pixels
                ' added above.
                l = Fit(g, font, l, bottomH - 8)
                Dim state = g.Save()
                ' The origin moves to the slot's centre just under the plot. After a 90° clockwise
                ' turn the text runs downward, and the y of -lineH centres the line on the slot.
                g.TranslateTransform(plot.Left + i * slot + slot / 2 - lineH / 2, plot.Bottom + 4)
                g.RotateTransform(90)
                g.DrawString(l, font, Brushes.Black, 0, -lineH)
                g.Restore(state)
            Else
                g.DrawString(l, font, Brushes.Black, New RectangleF(plot.Left + i * slot, plot.Bottom + 3, slot, lineH + 2), New StringFormat With {.Alignment = StringAlignment.Center})
            End If
        Next
    End Sub

    ''' <summary>
    ''' Characters are dropped one at a time until the text plus "..." fits. At least one character
    ''' is always kept, so at a very narrow width the result can still be wider than asked.
    ''' </summary>
    Private Shared Function Fit(ByVal g As Graphics, ByVal font As Font, ByVal s As String, ByVal width As Single) As String
        If g.MeasureString(s, font).Width <= width Then Return s
        Do While s.Length > 1 AndAlso g.MeasureString(s & "...", font).Width > width
            s = s.Substring(0, s.Length - 1)
        Loop
        Return s & "..."
    End Function

    ' The first series as a tilted pie with a rim, slices clockwise from the top, labels inside.
    Private Sub DrawPie(ByVal g As Graphics, ByVal font As Font, ByVal area As RectangleF)
        ' With no series the chart stays blank white.
        If Series.Count = 0 Then Return
        Dim points = Series(0).Points
        Dim total As Double = 0
        For Each p In points
            ' Negative values count as 0 in the total and get no sweep, so they neither show nor
            ' shrink the other slices.
            total += Math.Max(p.Y, 0)
        Next
        ' The pie is d wide and 60% as tall so it looks tilted, with a rim 10% of d deep, and the
        ' box centres ellipse and rim together. PieSize 80 in a 400×300 area gives d 240, h 144
        ' and depth 24.
        Dim d = Math.Min(area.Width, area.Height) * PieSize / 100.0F
        Dim h = d * 0.6F
        Dim depth = d * 0.1F
        Dim box As New RectangleF(area.Left + (area.Width - d) / 2, area.Top + (area.Height - h - depth) / 2, d, h)
        ' When nothing is positive, only an empty outline is drawn.
        If total <= 0 Then
            g.DrawEllipse(Pens.Gainsboro, box)
            Return
        End If
        Dim slices As New List(Of RectangleF)
        ' In GDI+, -90 degrees points to 12 o'clock and positive sweeps run clockwise.
        Dim start As Single = -90
        For i = 0 To points.Count - 1
            Dim sweep = CSng(Math.Max(points(i).Y, 0) / total * 360)
            Dim r = box
            ' The exploded slice moves 6% of the width and height along its mid-angle. An index
            ' beyond the last point matches no slice.
            If i = Exploded Then
                Dim a = (start + sweep / 2) * Math.PI / 180
                r.Offset(CSng(Math.Cos(a) * d * 0.06), CSng(Math.Sin(a) * h * 0.06))
            End If
            slices.Add(r)
            start += sweep
        Next
        ' The pie is drawn once for each pixel of depth, from the lowest layer up. The darker
        ' copies underneath form the rim, and layer 0 is the face.
        For layer = CInt(depth) To 0 Step -1
            start = -90
            For i = 0 To points.Count - 1
                Dim sweep = CSng(Math.Max(points(i).Y, 0) / total * 360)
                Dim c = If(points(i).Color.IsEmpty, Palette(i Mod Palette.Length), points(i).Color)
                ' Rim layers keep 70% of each RGB channel, so 200 becomes 140.
                If layer > 0 Then c = Color.FromArgb(c.R * 7 \ 10, c.G * 7 \ 10, c.B * 7 \ 10)
                Dim r = slices(i)
                r.Offset(0, layer)
                If sweep > 0 Then
                    Using b As New SolidBrush(c)
                        g.FillPie(b, r.X, r.Y, r.Width, r.Height, start, sweep)
                    End Using
                    ' White outlines separate the slices on the top face only.
                    If layer = 0 Then g.DrawPie(Pens.White, r.X, r.Y, r.Width, r.Height, start, sweep)
                End If
                start += sweep
            Next
        Next
        start = -90
        Dim centre As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
        For i = 0 To points.Count - 1
            Dim sweep = CSng(Math.Max(points(i).Y, 0) / total * 360)
            Dim a = (start + sweep / 2) * Math.PI / 180
            Dim r = slices(i)
            ' Each label sits 32% of the slice rectangle's width and height out from its centre,
            ' along the mid-angle, which keeps it inside the ellipse.
            Dim pt As New PointF(CSng(r.X + r.Width / 2 + Math.Cos(a) * r.Width * 0.32), CSng(r.Y + r.Height / 2 + Math.Sin(a) * r.Height * 0.32))
            Dim c = If(points(i).Color.IsEmpty, Palette(i Mod Palette.Length), points(i).Color)
            Dim text = points(i).X & vbLf & PointValue(points(i).Y)
            ' Text is white on dark slices (brightness below 0.5) and black otherwise. Slices with
            ' no sweep get no label.
            If sweep > 0 Then g.DrawString(text, font, If(c.GetBrightness < 0.5, Brushes.White, Brushes.Black), pt, centre)
            start += sweep
        Next
    End Sub

End Class
