Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlServerCe
Imports System.Globalization
Imports System.Web

Public Class SQLCompact
    Inherits KimmoBase

    Public Shared UseDataFolder As Boolean
    ''' <summary>
    ''' Set only by OpenConnection, after its check query succeeds; Connection builds every new
    ''' connection from it.
    ''' </summary>
    Private Shared ConnectionString As String = ""
    ''' <summary>
    ''' Used only when there is no HTTP request, so background code shares one connection object.
    ''' </summary>
    Private Shared SharedConnection As SqlCeConnection

    ' Opens the database once to check it; throws when the file is missing or not a database.
    Public Shared Sub OpenConnection(ByVal path As String, ByVal user As String, ByVal password As String, ByVal b1 As Boolean, ByVal b2 As Boolean)
        Dim conn As New SqlCeConnection("Data Source=" & path)
        ' The Finally disposes the test connection even when Open or the query throws. The
        ' exception then propagates before ConnectionString changes, so a failed check keeps the
        ' previous database.
        Try
            conn.Open()
            Dim ds As New DataSet
            Call New SqlCeDataAdapter(New SqlCeCommand("select count(*) from sqlite_master", conn)).Fill(ds)
        Finally
            conn.Dispose()
        End Try
        ConnectionString = "Data Source=" & path
        ' Drops the cached connections so the next Connection call builds one from the new string.
        SharedConnection = Nothing
        If HttpContext.Current IsNot Nothing Then HttpContext.Current.Items.Remove("Kimmo.SQLCompact.Connection")
    End Sub

    ' One connection per request (outside a request, one for the process).
    Public Shared ReadOnly Property Connection As SqlCeConnection
        Get
            Dim ctx = HttpContext.Current
            If ctx Is Nothing Then
                If SharedConnection Is Nothing Then SharedConnection = New SqlCeConnection(ConnectionString)
                Return SharedConnection
            End If
            ' HttpContext.Items lives for one request, so each request gets its own connection and
            ' the next request starts fresh.
            Dim conn = TryCast(ctx.Items("Kimmo.SQLCompact.Connection"), SqlCeConnection)
            If conn Is Nothing Then
                conn = New SqlCeConnection(ConnectionString)
                ctx.Items("Kimmo.SQLCompact.Connection") = conn
            End If
            Return conn
        End Get
    End Property

    Public Shared Function OpenCommand(ByVal sql As String) As SqlCeCommand
        ' Opens lazily; the same connection object is reused, and RunQuery and Fill close it again
        ' after each command.
        If Connection.State <> ConnectionState.Open Then Connection.Open()
        ' Strips surrounding blanks and any trailing semicolons: "select 1;; " becomes "select 1".
        Return New SqlCeCommand(sql.Trim.TrimEnd(";"c), Connection)
    End Function

    Public Shared Function RunQuery(ByVal sql As String, ByVal b As Boolean) As Integer
        Using cmd = OpenCommand(sql)
            ' The count of rows the statement affected is returned after the connection is closed.
            RunQuery = cmd.ExecuteNonQuery()
        End Using
        Connection.Close()
    End Function

    ''' <summary>
    ''' Takes ownership of cmd: the command is disposed and the connection closed even when Fill
    ''' throws, so callers must not reuse the command.
    ''' </summary>
    Private Shared Function Fill(ByVal cmd As SqlCeCommand) As DataSet
        Dim ds As New DataSet
        Try
            Call New SqlCeDataAdapter(cmd).Fill(ds)
        Finally
            cmd.Dispose()
            Connection.Close()
        End Try
        Return ds
    End Function

    Public Shared Function OpenDataSet(ByVal sql As String) As DataSet
        Return Fill(OpenCommand(sql))
    End Function

    Public Shared Function OpenDataTable(ByVal sql As String) As DataTable
        ' A select that matches nothing still yields one empty table, so Tables(0) exists.
        Return OpenDataSet(sql).Tables(0)
    End Function

    ' The key value typed by keyType: numbers for Long/Integer/Double, a date for Date, else text.
    Private Shared Function KeyValue(ByVal value As Object, ByVal keyType As String) As Object
        Dim text = If(value Is Nothing, "", value.ToString)
        Dim d As Double
        Select Case LCase(keyType)
            Case "long", "integer", "double"
                ' Current-culture parsing accepts group separators ("1,200" gives 1200 in an
                ' English culture). Val is the fallback and reads a leading number, so "12abc"
                ' gives 12.
                If Not Double.TryParse(text, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, d) Then d = Val(text)
                If LCase(keyType) = "double" Then Return d
                ' Long and Integer keys drop the fraction: "12.9" gives 12.
                Return CLng(Math.Truncate(d))
            Case "date"
                If IsDate(text) Then Return CDate(text)
                ' An unreadable date is sent as DBNull.
                Return DBNull.Value
            Case Else
                Return text
        End Select
    End Function

    Private Shared Function KeyCommand(ByVal sql As String, ByVal keyValue As Object, ByVal keyType As String) As SqlCeCommand
        Dim cmd = OpenCommand(sql)
        ' Only the key value is a parameter; the table, field and column names are pasted into the
        ' text.
        cmd.Parameters.AddWithValue("@Key", SQLCompact.KeyValue(keyValue, keyType))
        Return cmd
    End Function

    Public Shared Function RecordSeek(ByVal table As String, ByVal keyField As String, ByVal keyValue As Object, ByVal fields As String, ByVal keyType As String) As DataSet
        ' fields goes into the select as is, so it may be "*" or a column list.
        Return Fill(KeyCommand("select " & fields & " from [" & table & "] where [" & keyField & "] = @Key", keyValue, keyType))
    End Function

    Public Shared Function RecordExists(ByVal table As String, ByVal keyField As String, ByVal keyValue As Object, ByVal keyType As String) As Boolean
        Dim ds = Fill(KeyCommand("select count(*) from [" & table & "] where [" & keyField & "] = @Key", keyValue, keyType))
        ' count(*) always returns exactly one row, so Rows(0) exists even when nothing matches.
        Return CLng(ds.Tables(0).Rows(0)(0)) > 0
    End Function

    ' The values of returnField in the matching rows, joined by delim; "" when none match.
    Public Shared Function RecordReadToMv(ByVal table As String, ByVal keyField As String, ByVal keyValue As Object, ByVal returnField As String, ByVal delim As String, ByVal keyType As String) As String
        Dim ds = Fill(KeyCommand("select [" & returnField & "] from [" & table & "] where [" & keyField & "] = @Key", keyValue, keyType))
        Return ColumnText(ds.Tables(0), 0, delim)
    End Function

    Private Shared Function ColumnText(ByVal dt As DataTable, ByVal column As Object, ByVal delim As String) As String
        Dim values As New List(Of String)
        For Each row As DataRow In dt.Rows
            ' A DBNull cell converts to "", so null values become empty items between delimiters.
            values.Add(row(column).ToString)
        Next
        Return String.Join(delim, values)
    End Function

    ' source is a table name (distinct sorted values of field) or a select query (run as is, in its order).
    Public Shared Function TableDistinctList(ByVal source As String, ByVal field As String, Optional ByVal format As String = "{0}", Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal delim As String = ";") As List(Of String)
        Dim sql = source
        ' Anything not starting with "select" is taken as a table name.
        If Not source.TrimStart.StartsWith("select", StringComparison.OrdinalIgnoreCase) Then
            sql = "select distinct [" & field & "] from [" & source & "] order by [" & field & "]"
        End If
        Dim dt = OpenDataTable(sql)
        Dim list As New List(Of String)
        If bAddNone Then list.Add("None")
        ' Reads the column by name when the result has it, otherwise the first column, so a query
        ' with an aliased column still works.
        Dim column = If(dt.Columns.Contains(field), dt.Columns(field).Ordinal, 0)
        For Each row As DataRow In dt.Rows
            ' Nulls are skipped, so they do not show up as blank entries. "None", when asked for,
            ' is always the first entry.
            If IsDBNull(row(column)) Then Continue For
            ' format applies to the raw cell value, e.g. "{0:d}" for a date.
            list.Add(String.Format(format, row(column)))
        Next
        Return list
    End Function

    Public Shared Function TableDistinct(ByVal sql As String, ByVal field As String, ByVal delim As String) As String
        Dim dt = OpenDataTable(sql)
        Return ColumnText(dt, If(dt.Columns.Contains(field), dt.Columns(field).Ordinal, 0), delim)
    End Function

    ' The largest value of field, 0 when the table is empty.
    Public Shared Function TableMaxValue(ByVal table As String, ByVal field As String, Optional ByVal x As String = "") As Long
        Dim dt = OpenDataTable("select max([" & field & "]) from [" & table & "]")
        ' On an empty table max returns DBNull. Its text is "", and Val("") gives 0.
        Return CLng(Val(dt.Rows(0)(0).ToString))
    End Function

    Public Shared Function Table_FieldNames(ByVal table As String, ByVal b As Boolean, ByVal delim As String) As String
        ' "where 1 = 0" returns no rows but still fills the column schema, so the names come
        ' without reading data.
        Dim dt = OpenDataTable("select * from [" & table & "] where 1 = 0")
        Dim names As New List(Of String)
        For Each col As DataColumn In dt.Columns
            names.Add(col.ColumnName)
        Next
        Return String.Join(delim, names)
    End Function

    Public Shared Function Config(ByVal key As String) As Object
        ' The key is matched case-insensitively; every other key gives "".
        If LCase(key) = "defaultpagesize_maintenance" Then Return "21"
        Return ""
    End Function

End Class
