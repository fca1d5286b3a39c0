' A grid of columns over one table, printed to an Excel workbook (MyExcel) and shown as PDF.
Imports System.Data
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports HorizontalAlignmentValues = DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues
Imports OrientationValues = DocumentFormat.OpenXml.Spreadsheet.OrientationValues

''' <summary>
''' Set the properties and add the columns, call BuildSelectCommand, then call PrintToExcel, which
''' runs the command last built.
''' </summary>
Public Class MyDashboard

    Public Property TableName As String = ""
    Public Property Filter As String = ""
    Public Property OrderBy As String = ""
    Public Property Title As String = ""

    ' The image field, if any, names a colour ("red", "green") that fills the cell of the text field.
    Private Class Column
        ''' <summary>
        ''' Empty for plain columns; AddImageText and AddTextImage both fill it, in the same way.
        ''' </summary>
        Public ImageField As String
        Public Field As String
        Public Header As String
        Public Format As String
        Public Align As FineUI.TextAlign
    End Class

    ''' <summary>
    ''' The order of the columns is the order of the workbook columns and of the header row.
    ''' </summary>
    Private ReadOnly Columns As New List(Of Column)
    Private SelectCommand As String = ""

    ' The pages call it right after New, when the dashboard is still empty.
    Public Sub Reset()
    End Sub

    Public Sub AddColumn(ByVal field As String, ByVal header As String, ByVal format As String, ByVal align As FineUI.TextAlign)
        Columns.Add(New Column With {.ImageField = "", .Field = field, .Header = header, .Format = format, .Align = align})
    End Sub

    Public Sub AddImageText(ByVal imageField As String, ByVal textField As String, ByVal header As String, ByVal format As String, ByVal align As FineUI.TextAlign)
        Columns.Add(New Column With {.ImageField = imageField, .Field = textField, .Header = header, .Format = format, .Align = align})
    End Sub

    Public Sub AddTextImage(ByVal imageField As String, ByVal textField As String, ByVal header As String, ByVal format As String, ByVal align As FineUI.TextAlign)
        AddImageText(imageField, textField, header, format, align)
    End Sub

    Public Sub BuildSelectCommand()
        Dim fields As New List(Of String)
        For Each c In Columns
            ' Each field is bracketed and listed once, even when several columns use it, and an
            ' image field comes before its text field.
            For Each f In {c.ImageField, c.Field}
                If f <> "" AndAlso Not fields.Contains("[" & f & "]") Then fields.Add("[" & f & "]")
            Next
        Next
        ' Filter and OrderBy are inserted as written after WHERE and ORDER BY.
        SelectCommand = "SELECT " & String.Join(",", fields) & " FROM [" & TableName & "] WHERE " & Filter & " ORDER BY " & OrderBy
    End Sub

    ' Writes ~/Files/<title>.xlsx (title, headers, rows), converts it to PDF and saves the PDF's URL as setting "file".
    Public Sub PrintToExcel()
        ' Only columns added before the last BuildSelectCommand are in the result.
        Dim table = SQLCompact.OpenDataTable(SelectCommand)
        Dim x As New MyExcel
        x.Title = Title
        ' Each run of characters other than letters and digits becomes one "_", and underscores at
        ' the ends are dropped: "Q1 Sales & Costs" → "Q1_Sales_Costs.xlsx".
        x.CreateWorkBook("~/Files/" & Regex.Replace(Title, "[^A-Za-z0-9]+", "_").Trim("_"c) & ".xlsx")
        x.SetCellValue(1, 1, Title, MyExcel.ValueTypes.Heading)
        ' The headers go in row 3, bold on light blue, which leaves row 2 empty under the title.
        x.AddRow(3, 1, MyExcel.ValueTypes.Heading, True, Color.LightBlue, HorizontalAlignmentValues.Left, Columns.Select(Function(c) CObj(c.Header)).ToArray)
        Dim row = 3
        For Each r As DataRow In table.Rows
            row += 1
            For i = 0 To Columns.Count - 1
                Dim c = Columns(i)
                Dim format = c.Format
                ' A .NET composite format such as "{0:#,##0.00}" is reduced to the bare pattern
                ' "#,##0.00" that Excel reads.
                If format.StartsWith("{0") Then format = format.Substring(2).TrimEnd("}"c).TrimStart(":"c)
                ' A pattern with # or 0 stores numbers, one with yy stores dates, and anything
                ' else stores text: "dd/MM/yyyy" → Date, "" → Text.
                Dim type = If(format.Contains("#") OrElse format.Contains("0"), MyExcel.ValueTypes.Number, If(format.Contains("yy"), MyExcel.ValueTypes.Date, MyExcel.ValueTypes.Text))
                ' The FineUI alignment is matched to HorizontalAlignmentValues by name, so
                ' Enum.Parse throws for a name the other enum lacks.
                Dim h = CType([Enum].Parse(GetType(HorizontalAlignmentValues), c.Align.ToString), HorizontalAlignmentValues)
                ' Color.FromName gives an unknown colour for any text that is not a known colour
                ' name. Only names such as "red" fill the cell; other values, and columns with no
                ' image field, are written plainly.
                Dim fill = If(c.ImageField = "", Color.Empty, Color.FromName(r(c.ImageField).ToString))
                If fill.IsKnownColor Then
                    x.AddRow(row, i + 1, type, False, fill, h, r(c.Field))
                Else
                    x.SetCellValue(row, i + 1, r(c.Field), type, Nothing, h)
                End If
                ' The format is set after the value, so it replaces the dd/MM/yyyy default that
                ' PutValue gives to dates.
                If format <> "" Then x.SetCellFormat(row, i + 1, format)
            Next
        Next
        ' Borders run from the header row to the last data row; with no data rows, row stays 3 and
        ' only the headers get them.
        x.SetBorderAroundCells(row, Columns.Count, 3, 1)
        x.SetCellAutoFit(Columns.Count, 3)
        x.SetHeaderFooterOrientation(Title, "Report.Show", SpreadsheetLight.SLPaperSizeValues.A4Paper, OrientationValues.Landscape)
        x.Save()
        x.CloseWorkBook()
        ' Only the PDF is made, and its URL is stored under the setting "file".
        x.SaveAsImage(False)
        clsDL.SaveSetting("file", x.PDFFileName)
    End Sub

End Class
