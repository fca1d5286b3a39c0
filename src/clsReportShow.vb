' Declares the public class clsReportShow, which defines no members.
Imports System.Data.SqlServerCe
Imports FineUI

Public Class clsReportShow

End Class
