' Maps one Executive_Summary row onto properties and writes it back through the SQLCompact
' helpers. Read fills the object from the first row that a seek on ID returns. Save inserts or
' updates depending on IsNew, and an ID of -1, set by the constructor, means no ID has been
' allocated yet. FieldsToUpdate names the columns Save binds, and DateFields names which of those
' get date handling. DeleteByID removes a row without using an instance.
Imports System.Data.SqlServerCe
Imports System.Data
Imports System.ComponentModel
Imports Kimmo

Public Class clsExecutiveSummary

    ''' <summary>
    ''' Val reads only the leading number of StrID, so "12abc" deletes row 12, and text with no
    ''' leading digits deletes the row with ID 0.
    ''' </summary>
    Public Shared Sub DeleteByID(ByVal StrID As String)
        SQLCompact.RunQuery("delete from Executive_Summary where ID = " & Val(StrID), True)
    End Sub

    Public Property ID() As Int64
    Public Property ReportingDate() As Nullable(Of Date)
    Public Property WorkstreamID() As Integer
    Public Property WorkstreamName() As String
    Public Property ProblemStatement() As String
    Public Property Description() As String
    Public Property BudgetDeviations() As String
    Public Property TimelineDeviations() As String
    Public Property MajorChallenges() As String
    Public Property MajorRisks() As String
    Public Property Recommendations() As String
    Public Property Other() As String
    Public Property DateFields() As String
    Public Property ReportKey() As String
    Public Property FieldsToUpdate() As String
    Public Property IsNew() As Boolean
    Public Property Exists() As Boolean

    Public Property PortfolioID() As Integer
    Public Property PortfolioName() As String

    Public Sub New()
        ' An ID of -1 tells Save to allocate a new ID and insert; any other value is written as
        ' given.
        Me.ID = -1
        Me.ReportingDate = Nothing
        Me.WorkstreamID = 0
        Me.WorkstreamName = ""
        Me.ProblemStatement = ""
        Me.Description = ""
        Me.BudgetDeviations = ""
        Me.TimelineDeviations = ""
        Me.MajorChallenges = ""
        Me.MajorRisks = ""
        Me.Recommendations = ""
        Me.Other = ""
        ' Save treats each comma-separated name in this list as a date column and binds DBNull
        ' when its value is not a date.
        Me.DateFields = "ReportingDate"
        Me.ReportKey = ""
        ' Save replaces "*" with the full list of the table's columns on the first save.
        Me.FieldsToUpdate = "*"
        Me.IsNew = False
        Me.Exists = False

        Me.PortfolioID = 0
        Me.PortfolioName = ""

        Me.IsNew = False
    End Sub

    ''' <summary>
    ''' Expects the seek to return at least one row and reads only the first one, leaving Exists
    ''' untouched; empty ReportingDate text becomes Nothing.
    ''' </summary>
    Public Sub Read(ByVal sID As String)

        Dim Rows As New DataSet

        Rows = SQLCompact.RecordSeek("Executive_Summary", "ID", sID, "*", "Long")

        With Rows.Tables(0).Rows(0)

            Me.ID = Val(.Item("ID").ToString)

            Me.ReportingDate = If(.Item("ReportingDate").ToString = "", Nothing, IIf(IsDate(.Item("ReportingDate")),
                CDate(.Item("ReportingDate")), Nothing))

            Me.WorkstreamID = Val(.Item("WorkstreamID").ToString)
            Me.WorkstreamName = .Item("WorkstreamName").ToString
            Me.ProblemStatement = .Item("ProblemStatement").ToString
            Me.Description = .Item("Description").ToString
            Me.BudgetDeviations = .Item("BudgetDeviations").ToString
            Me.TimelineDeviations = .Item("TimelineDeviations").ToString
            Me.MajorChallenges = .Item("MajorChallenges").ToString
            Me.MajorRisks = .Item("MajorRisks").ToString
            Me.Recommendations = .Item("Recommendations").ToString
            Me.Other = .Item("Other").ToString

            Me.PortfolioID = Val(.Item("PortfolioID").ToString)
            Me.PortfolioName = .Item("PortfolioName").ToString

            Me.IsNew = False

        End With

        Rows.Dispose()

    End Sub

    Public Sub Save()

        Dim sTableName As String = "Executive_Summary"
        Dim sIDFieldName As String = "ID"

        Dim oCommand As New SqlCeCommand
        Dim sCommand As String, vParams As String, iParams As Integer
        Dim sField As String, iField As Integer, sFields() As String

        'set ID for a new record
        If Me.ID = -1 Then
            ' The next ID is the table maximum plus one, so a maximum of 41 gives 42; setting
            ' IsNew forces an INSERT even if IsNew was False.
            Me.ID = SQLCompact.TableMaxValue(sTableName, sIDFieldName, "") + 1
            Me.IsNew = True
        End If

        If Me.FieldsToUpdate = "*" Then
            'accomodates piecemeal inserting/updating
            Me.FieldsToUpdate = SQLCompact.Table_FieldNames(sTableName, False, ",")
        End If

        vParams = clsDL.MvPrefixBy(Me.FieldsToUpdate, "@", ",")

        'create the save string
        If Me.IsNew = True Then
            sCommand = clsDL.BuildInsertCommand(sTableName, Me.FieldsToUpdate, ",")

        Else
            sCommand = clsDL.BuildUpdateCommand(sTableName, Me.FieldsToUpdate, "ID", ",")

        End If

        oCommand = SQLCompact.OpenCommand(sCommand)

        sFields = Split(Me.FieldsToUpdate, ",")
        iParams = UBound(sFields)

        With oCommand
            .Parameters.Clear()

            ' The For bound is fixed when the loop starts, so reusing iParams for the search
            ' result below does not change how many fields are bound.
            For iField = 0 To iParams
                sField = sFields(iField).ToString
                'ADDED TO TEST TO SEE IF A FIELD IS A DATE
                iParams = clsDL.MvSearch(Me.DateFields, sField, ",")

                If iParams > 0 Then

                    'make sure date is nulled if blank

                    If Len(sField) = 0 Then
                        .Parameters.AddWithValue("@" & sField, DBNull.Value)

                    Else
                        .Parameters.AddWithValue("@" & sField,
                                                 IIf(IsDate(clsDL.PropertyGet(Me, sField)), CDate(clsDL.PropertyGet(Me, sField)), DBNull.Value))

                    End If

                Else
                    'if it's not a Date, just add it
                    .Parameters.AddWithValue("@" & sField, clsDL.PropertyGet(Me, sField))

                End If

            Next

            Try
                .ExecuteNonQuery()
                ' IsNew is cleared only after a successful write, so if an insert throws, the next
                ' Save tries the insert again with the same ID.
                Me.IsNew = False
            Finally
                ' Finally closes the shared connection and disposes the command even when the
                ' write throws.
                SQLCompact.Connection.Close()
                oCommand.Dispose()
            End Try
        End With

    End Sub

End Class
