' A presentation made from a template: the Open XML SDK replaces the tokens, LibreOffice (soffice) makes the PNG.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports DocumentFormat.OpenXml.Packaging
Imports A = DocumentFormat.OpenXml.Drawing
Imports C = DocumentFormat.OpenXml.Drawing.Charts
Imports P = DocumentFormat.OpenXml.Presentation

Public Class PowerPoint

    Public Property FileName As String = ""

    Private ReadOnly Fields As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Sub AddField(ByVal token As String, ByVal value As String)
        Fields(token) = If(value, "")
    End Sub

    ' One pass over the text with the longest tokens tried first, so "malex" does not eat "femalex".
    Private Function Replace(ByVal text As String) As String
        Dim tokens = Fields.Keys.OrderByDescending(Function(k) k.Length).Select(Function(k) Regex.Escape(k))
        Return Regex.Replace(text, String.Join("|", tokens), Function(m) Fields(m.Value), RegexOptions.IgnoreCase)
    End Function

    ' Tokens in the slide text; a paragraph whose runs split a token is joined into its first run.
    Public Sub Process()
        Using doc = PresentationDocument.Open(FileName, True)
            For Each slide In doc.PresentationPart.SlideParts
                For Each para In slide.Slide.Descendants(Of A.Paragraph)()
                    Dim texts = para.Descendants(Of A.Text)().ToList()
                    If texts.Count = 0 Then Continue For
                    Dim whole = String.Concat(texts.Select(Function(t) t.Text))
                    Dim done = Replace(whole)
                    If done = whole Then Continue For
                    texts(0).Text = done
                    For i = 1 To texts.Count - 1
                        texts(i).Text = ""
                    Next
                Next
                slide.Slide.Save()
            Next
        End Using
    End Sub

    ' Tokens in the cached data and titles of the chart whose frame is called name; numbers keep only their value.
    Public Sub ProcessChart(ByVal name As String)
        Using doc = PresentationDocument.Open(FileName, True)
            For Each slide In doc.PresentationPart.SlideParts
                For Each frame In slide.Slide.Descendants(Of P.GraphicFrame)()
                    Dim chartRef = frame.Descendants(Of C.ChartReference)().FirstOrDefault()
                    If chartRef Is Nothing OrElse Not String.Equals(frame.NonVisualGraphicFrameProperties.NonVisualDrawingProperties.Name, name, StringComparison.OrdinalIgnoreCase) Then Continue For
                    Dim chart = CType(slide.GetPartById(chartRef.Id), ChartPart)
                    For Each v In chart.ChartSpace.Descendants(Of C.NumericValue)()
                        v.Text = Replace(v.Text)
                        If v.Ancestors(Of C.NumberingCache)().Any() Then v.Text = Val(v.Text).ToString(CultureInfo.InvariantCulture)
                    Next
                    For Each t In chart.ChartSpace.Descendants(Of A.Text)()
                        t.Text = Replace(t.Text)
                    Next
                    chart.ChartSpace.Save()
                Next
            Next
        End Using
    End Sub

    ' The first slide as <same name>.png beside the .pptx.
    Public Sub SaveAsImage(ByVal withImage As Boolean)
        MyExcel.Convert(FileName, "png")
    End Sub

End Class
