' Stand-in for Microsoft.Reporting.WebForms.ReportViewer: renders an empty div, there is no report renderer.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace Microsoft.Reporting.WebForms

    Public Class ReportViewer
        Inherits WebControl

        Public Property ShowPrintButton As Boolean

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub
    End Class

End Namespace
