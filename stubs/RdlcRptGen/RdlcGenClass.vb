' Stand-in for RdlcRptGen.RdlcGenClass (builds an .rdlc for ReportViewer): keeps the records, the header and each
' column's field and caption, and hands them to the viewer; the style settings are kept, no .rdlc is written.
Imports System.Data
Imports Microsoft.Reporting.WebForms

Namespace RdlcRptGen

    Public Class RdlcGenClass

        Public Property GroupByField As String
        Public Property GroupByFieldCaption As String
        Public Property GroupByFieldAlign As String
        Public Property GroupByFieldWidth As String
        Public Property FillColor As String
        Public Property FontFamily As String
        Public Property FontSize As Integer
        Public Property HeaderFontSize As Integer
        Public Property HeaderAlignment As String
        Public Property PrintOnFirstPage As Boolean
        Public Property PrintOnLastPage As Boolean
        Public Property ReportFooter As String

        Private ReadOnly Table As DataTable
        Private Header As String
        Private ReadOnly Columns As New List(Of String())

        Public Sub New(ByVal table As DataTable)
            Me.Table = table
        End Sub

        Public Sub AddReportHeader(ByVal text As String)
            Header = text
        End Sub

        Public Sub AddReportColumns(ByVal field As String, ByVal width As String, ByVal caption As String, ByVal align As String, ByVal format As String, ByVal flag As Boolean)
            Columns.Add({field, caption})
        End Sub

        Public Sub AddReportTotalFields(ByVal field As String)
        End Sub

        Public Sub AddGroupTotalFields(ByVal field As String)
        End Sub

        Public Sub GenerateRdl(ByVal path As String)
        End Sub

        Public Sub ShowReport(ByVal viewer As ReportViewer, ByVal a As Boolean, ByVal b As Boolean)
            viewer.Header = Header
            viewer.Table = Table
            viewer.Columns = Columns
        End Sub
    End Class

End Namespace
