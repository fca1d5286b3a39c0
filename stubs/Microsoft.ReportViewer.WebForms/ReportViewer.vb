' Stand-in for Microsoft.Reporting.WebForms.ReportViewer: renders the report it was given as a plain HTML table
' (the header, a row of column captions, one row per record with the listed fields); no grouping, totals or paging.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace Microsoft.Reporting.WebForms

    Public Class ReportViewer
        Inherits WebControl

        Public Property ShowPrintButton As Boolean
        ' Set by the report generator: the header, the records and each column's field and caption.
        Public Header As String
        Public Table As DataTable
        Public Columns As List(Of String())

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

        Protected Overrides Sub RenderContents(ByVal w As HtmlTextWriter)
            If Table Is Nothing Then Return
            w.RenderBeginTag(HtmlTextWriterTag.H3)
            w.WriteEncodedText(Header)
            w.RenderEndTag()
            w.AddAttribute(HtmlTextWriterAttribute.Border, "1")
            w.RenderBeginTag(HtmlTextWriterTag.Table)
            w.RenderBeginTag(HtmlTextWriterTag.Tr)
            For Each c In Columns
                Cell(w, HtmlTextWriterTag.Th, c(1))
            Next
            w.RenderEndTag()
            For Each r As DataRow In Table.Rows
                w.RenderBeginTag(HtmlTextWriterTag.Tr)
                For Each c In Columns
                    Cell(w, HtmlTextWriterTag.Td, r(c(0)).ToString())
                Next
                w.RenderEndTag()
            Next
            w.RenderEndTag()
        End Sub

        Private Shared Sub Cell(ByVal w As HtmlTextWriter, ByVal tag As HtmlTextWriterTag, ByVal text As String)
            w.RenderBeginTag(tag)
            w.WriteEncodedText(text)
            w.RenderEndTag()
        End Sub
    End Class

End Namespace
