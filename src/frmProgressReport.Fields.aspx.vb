' Part of the progress report page class: an empty constructor, plus string fields for an action,
' portfolio, workstream and project names and IDs, and two scripts, each starting empty.
Imports System.Web
Imports System.Web.UI

Imports FineUI


Partial Public Class frmProgressReport
    Inherits System.Web.UI.Page

    Public Sub New()
    End Sub

    Dim strAction As String = ""

    Dim strPortfolioName As String = ""
    Dim strPortfolioID As String = ""

    Dim strWorkstreamName As String = ""
    Dim strWorkstreamID As String = ""

    Dim strProjectName As String = ""
    Dim strProjectID As String = ""

    Dim okScript As String = ""
    Dim cancelScript As String = ""

End Class
