Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Kimmo
Imports OfficeOpenXml
Imports Xunit

' MyExcel: the reports open a copy of their template and write dates as day-first text ("01/02/2021" is 1 February).
Public Class MyExcelTests

    <Fact>
    Public Sub TemplateCopyTakesDatesDayFirst()
        ' A fresh folder per run, named from a GUID, which the Finally block removes.
        Dim dir = Path.Combine(Path.GetTempPath(), "myexcel-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Dim culture = Thread.CurrentThread.CurrentCulture
        ' Under en-US, "01/02/2021" read month-first would be 2 January; the February result below
        ' shows MyExcel reads it day-first regardless of the thread culture, which is restored in
        ' Finally.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Try
            ' A template with a titled Challenges sheet, so the report can be checked for the
            ' copied content as well as the new cell.
            Using template As New ExcelPackage(New FileInfo(Path.Combine(dir, "template.xlsx")))
                template.Workbook.Worksheets.Add("Challenges").Cells("A1").Value = "Project Challenges"
                template.Save()
            End Using
            Dim excel As New MyExcel With {.SourceTemplate = Path.Combine(dir, "template.xlsx"), .TargetFile = Path.Combine(dir, "report.xlsx")}
            excel.OpenWorkBookFromTemplate()
            excel.ActivateWorkSheet("Challenges")
            ' Cell (4, 4) is D4, read back below as a date.
            excel.SetCellValue(4, 4, "01/02/2021", MyExcel.ValueTypes.Date)
            excel.Save()
            excel.CloseWorkBook()

            Using report As New ExcelPackage(New FileInfo(Path.Combine(dir, "report.xlsx")))
                Dim sheet = report.Workbook.Worksheets("Challenges")
                Assert.Equal("Project Challenges", sheet.Cells("A1").Text)
                Assert.Equal(New Date(2021, 2, 1), sheet.Cells("D4").GetValue(Of Date))
            End Using
        Finally
            Thread.CurrentThread.CurrentCulture = culture
            Directory.Delete(dir, True)
        End Try
    End Sub

End Class
