' Maps rows of the Objectives table to instance properties and back, and adds shared helpers that
' delete, count, look up and list rows and fill a FineUI grid. A caller loads a row with Read,
' which sets IsNew to False, changes properties, and calls Save; Save inserts when IsNew is True
' and updates by ID otherwise. A new instance starts with IsNew set to True by the constructor.
' ImportFile replaces every row tagged with a given SourceFile, inserting one row for each
' comma-separated line of text. Date columns are held as nullable Dates, and the write paths send
' DBNull for a blank or missing date.
Imports Kimmo

Public Class clsObjectives

    ''' <summary>
    ''' Key of the row. Save and SaveOriginal treat -1 as a request for a new key and set it to the
    ''' table's current maximum ID plus one.
    ''' </summary>
    Public Property ID() As Long = 0
    Public Property PortfolioID() As Long = 0
    Public Property PortfolioName() As String = ""
    Public Property WorkstreamID() As Long = 0
    Public Property WorkstreamName() As String = ""
    Public Property ProjectID() As Long = 0
    Public Property ProjectName() As String = ""
    ''' <summary>
    ''' Nullable so that a NULL column can be held as Nothing. SaveOriginal writes Nothing back as
    ''' DBNull.
    ''' </summary>
    Public Property ReportingDate() As Date? = Nothing
    Public Property Objective() As String = ""
    Public Property Description() As String = ""
    Public Property WBS() As String = ""
    Public Property DueDate() As Date? = Nothing
    Public Property Responsibility() As String = ""

    ''' <summary>
    ''' Chooses between an INSERT (True) and an UPDATE keyed on ID (False) in Save and SaveOriginal.
    ''' The constructor sets it True, Read sets it False, and both save methods set it True when ID
    ''' is -1.
    ''' </summary>
    Public Property IsNew() As Boolean = False
    ''' <summary>
    ''' Comma-separated column names that Save writes. Save replaces "*" with every field name that
    ''' SQLCompact.Table_FieldNames returns for the table, so after the first Save this property
    ''' holds that expanded list instead of "*".
    ''' </summary>
    Public Property FieldsToUpdate() As String = "*"

    '- Declare fields which store a Date
    Public Property DateFields() As String = "ReportingDate,DueDate"

    ''' <summary>
    ''' Marks a fresh instance for insertion, so Save builds an INSERT unless Read later loads an
    ''' existing row into it.
    ''' </summary>
    Public Sub New()
        IsNew = True
    End Sub

    '- This code deletes a Record with a given key
    Public Shared Sub Delete(ByRef Records As List(Of String))
        Dim sID As String
        Dim i As Integer

        '    Delete a record for each selected "check box"
        For i = 0 To Records.Count - 1
            ' Each entry is converted with CInt before it is joined into the statement. A
            ' non-numeric entry throws and ends the loop, and rows deleted for earlier entries
            ' stay deleted.
            sID = Records(i).ToString
            SQLCompact.RunQuery("delete from Objectives where ID = " & CInt(sID), True)
        Next i
    End Sub

    '- This code deletes a Record with a given ID
    Public Shared Sub DeleteByID(StrID As String)
        ' The text goes through CInt before it is concatenated, so "12" deletes row 12 and a
        ' non-numeric value throws before any query runs.
        SQLCompact.RunQuery("delete from Objectives where ID = " & CInt(StrID), True)
    End Sub

    '- This code deletes a Record for a given SourceFile
    Public Shared Sub DeleteForFile(StrID As String)

        ' Single quotes in the file name are doubled so it fits inside the SQL literal; for
        ' example, Q1's plan.csv is sent as 'Q1''s plan.csv'.
        SQLCompact.RunQuery("delete from [Objectives] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)

    End Sub

    ''' <summary>
    ''' Reads the single row that the count(ID) query returns and turns its text into a number with
    ''' Val, so an empty table gives 0.
    ''' </summary>
    Public Shared Function Count() As Integer
        Dim oTable As New DataSet

        oTable = SQLCompact.OpenDataSet("select count(ID) as Records from [Objectives]")
        Count = Val(oTable.Tables(0).Rows(0)("Records").ToString)
        oTable.Dispose()

    End Function

    ''' <summary>
    ''' Any exception raised during the lookup is reported as False rather than passed on, so a
    ''' False result can mean the lookup failed as well as that no row has this ID.
    ''' </summary>
    Public Shared Function Exists(ByVal sID As String) As Boolean
        Try
            '- Check to see if we already exist
            Exists = SQLCompact.RecordExists("Objectives", "ID", sID, "Long")

        Catch ex As Exception
            Exists = False
        End Try
    End Function

    ''' <summary>
    ''' Loads the row with the given ID into this instance and marks it as existing, so a later Save
    ''' updates that row. If the returned table has no rows, Rows(0) throws.
    ''' </summary>
    Public Sub Read(ByVal sID As String)
        Dim oTable As New DataSet

        '- Read record from database, by ID
        oTable = SQLCompact.RecordSeek("Objectives", "ID", sID, "*", "Long")

        '- Populate this instance with the values from the DB
        Dim myRow As DataRow
        myRow = oTable.Tables(0).Rows(0)

        '- Populate this instance with the values from the mappings set above
        Me.ID = Val(myRow("ID").ToString)

        ' Val reads the leading number from the text, so a NULL column, which ToString turns into
        ' empty text, becomes 0 rather than raising an error.
        Me.PortfolioID = Val(myRow("PortfolioID").ToString)

        Me.PortfolioName = myRow("PortfolioName").ToString

        Me.WorkstreamID = Val(myRow("WorkstreamID").ToString)

        Me.WorkstreamName = myRow("WorkstreamName").ToString

        Me.ProjectID = Val(myRow("ProjectID").ToString)

        Me.ProjectName = myRow("ProjectName").ToString

        ' A NULL date column turns into empty text, and that case is stored as Nothing.
        If (myRow("ReportingDate").ToString = "") Then
            Me.ReportingDate = Nothing
        Else
            Me.ReportingDate = IIf(IsDate(myRow("ReportingDate")), CDate(myRow("ReportingDate")), Nothing)
        End If

        Me.Objective = myRow("Objective").ToString

        Me.Description = myRow("Description").ToString

        Me.WBS = myRow("WBS").ToString

        If (myRow("DueDate").ToString = "") Then
            Me.DueDate = Nothing
        Else
            Me.DueDate = IIf(IsDate(myRow("DueDate")), CDate(myRow("DueDate")), Nothing)
        End If

        Me.Responsibility = myRow("Responsibility").ToString

        ' Set only after every column has been copied, so a failure on any column leaves IsNew as
        ' it was before the call.
        Me.IsNew = False

        oTable.Dispose()

    End Sub

    ''' <summary>
    ''' Each IDBy function asks SQLCompact.RecordReadToMv for the ID column of the rows whose named
    ''' column matches the value. It passes ";" as the separator and the matched column's type as
    ''' the last argument.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As Long) As String
        IDByID = SQLCompact.RecordReadToMv("Objectives", "ID", ID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByPortfolioID(ByVal PortfolioID As Long) As String
        IDByPortfolioID = SQLCompact.RecordReadToMv("Objectives", "PortfolioID", PortfolioID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByPortfolioName(ByVal PortfolioName As String) As String
        ' The name is passed exactly as given, without trimming or upper-casing, while ImportFile
        ' stores every text column trimmed and in capitals.
        IDByPortfolioName = SQLCompact.RecordReadToMv("Objectives", "PortfolioName", PortfolioName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByWorkstreamID(ByVal WorkstreamID As Long) As String
        IDByWorkstreamID = SQLCompact.RecordReadToMv("Objectives", "WorkstreamID", WorkstreamID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByWorkstreamName(ByVal WorkstreamName As String) As String
        IDByWorkstreamName = SQLCompact.RecordReadToMv("Objectives", "WorkstreamName", WorkstreamName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByProjectID(ByVal ProjectID As Long) As String
        IDByProjectID = SQLCompact.RecordReadToMv("Objectives", "ProjectID", ProjectID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByProjectName(ByVal ProjectName As String) As String
        IDByProjectName = SQLCompact.RecordReadToMv("Objectives", "ProjectName", ProjectName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByReportingDate(ByVal ReportingDate As Date) As String
        ' Date.ToString formats with the current culture, so the text handed over for matching
        ' depends on the machine's regional settings.
        IDByReportingDate = SQLCompact.RecordReadToMv("Objectives", "ReportingDate", ReportingDate.ToString, "ID", ";", "Date")
    End Function

    Public Shared Function IDByObjective(ByVal Objective As String) As String
        IDByObjective = SQLCompact.RecordReadToMv("Objectives", "Objective", Objective.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByDescription(ByVal Description As String) As String
        IDByDescription = SQLCompact.RecordReadToMv("Objectives", "Description", Description.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByWBS(ByVal WBS As String) As String
        IDByWBS = SQLCompact.RecordReadToMv("Objectives", "WBS", WBS.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByDueDate(ByVal DueDate As Date) As String
        IDByDueDate = SQLCompact.RecordReadToMv("Objectives", "DueDate", DueDate.ToString, "ID", ";", "Date")
    End Function

    Public Shared Function IDByResponsibility(ByVal Responsibility As String) As String
        IDByResponsibility = SQLCompact.RecordReadToMv("Objectives", "Responsibility", Responsibility.ToString, "ID", ";", "String")
    End Function

    ''' <summary>
    ''' Overload of the Long version for callers that hold the key as text. The string is passed
    ''' through without any numeric conversion.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As String) As String
        IDByID = SQLCompact.RecordReadToMv("Objectives", "ID", ID, "ID", ";", "Long")
    End Function

    ''' <summary>
    ''' The ByID functions work the other way round: they match on ID and return the named column.
    ''' "Long" therefore describes the matched ID column, not the returned one, which is why
    ''' PortfolioNameByID also passes "Long".
    ''' </summary>
    Public Shared Function PortfolioIDByID(ByVal ID As String) As String
        PortfolioIDByID = SQLCompact.RecordReadToMv("Objectives", "ID", ID, "PortfolioID", ";", "Long")
    End Function

    Public Shared Function PortfolioNameByID(ByVal ID As String) As String
        PortfolioNameByID = SQLCompact.RecordReadToMv("Objectives", "ID", ID, "PortfolioName", ";", "Long")
    End Function

    Public Shared Function WorkstreamIDByID(ByVal ID As String) As String
        WorkstreamIDByID = SQLCompact.RecordReadToMv("Objectives", "ID", ID, "WorkstreamID", ";", "Long")
    End Function

    Public Shared Function WorkstreamNameByID(ByVal ID As String) As String
        WorkstreamNameByID = SQLCompact.RecordReadToMv("Objectives", "ID", ID, "WorkstreamName", ";", "Long")
    End Function

    Public Shared Function ProjectIDByID(ByVal ID As String) As String
        ProjectIDByID = SQLCompact.RecordReadToMv("Objectives", "ID", ID, "ProjectID", ";", "Long")
    End Function

    Public Shared Function ProjectNameByID(ByVal ID As String) As String
        ProjectNameByID = SQLCompact.RecordReadToMv("Objectives", "ID", ID, "ProjectName", ";", "Long")
    End Function

    Public Shared Function ReportingDateByID(ByVal ID As String) As String
        ReportingDateByID = SQLCompact.RecordReadToMv("Objectives", "ID", ID, "ReportingDate", ";", "Long")
    End Function

    Public Shared Function ObjectiveByID(ByVal ID As String) As String
        ObjectiveByID = SQLCompact.RecordReadToMv("Objectives", "ID", ID, "Objective", ";", "Long")
    End Function

    Public Shared Function DescriptionByID(ByVal ID As String) As String
        DescriptionByID = SQLCompact.RecordReadToMv("Objectives", "ID", ID, "Description", ";", "Long")
    End Function

    Public Shared Function WBSByID(ByVal ID As String) As String
        WBSByID = SQLCompact.RecordReadToMv("Objectives", "ID", ID, "WBS", ";", "Long")
    End Function

    Public Shared Function DueDateByID(ByVal ID As String) As String
        DueDateByID = SQLCompact.RecordReadToMv("Objectives", "ID", ID, "DueDate", ";", "Long")
    End Function

    Public Shared Function ResponsibilityByID(ByVal ID As String) As String
        ResponsibilityByID = SQLCompact.RecordReadToMv("Objectives", "ID", ID, "Responsibility", ";", "Long")
    End Function

    ''' <summary>
    ''' Each List function returns the distinct values of one column through
    ''' SQLCompact.TableDistinctList. It passes "{0}" as the format and forwards bAddNone, bIsDate
    ''' and FldDelim unchanged.
    ''' </summary>
    Public Shared Function IDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)

        IDList = SQLCompact.TableDistinctList("Objectives", "ID", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function PortfolioIDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)

        PortfolioIDList = SQLCompact.TableDistinctList("Objectives", "PortfolioID", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function PortfolioNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)

        PortfolioNameList = SQLCompact.TableDistinctList("Objectives", "PortfolioName", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function WorkstreamIDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)

        WorkstreamIDList = SQLCompact.TableDistinctList("Objectives", "WorkstreamID", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function WorkstreamNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)

        WorkstreamNameList = SQLCompact.TableDistinctList("Objectives", "WorkstreamName", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function ProjectIDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)

        ProjectIDList = SQLCompact.TableDistinctList("Objectives", "ProjectID", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function ProjectNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)

        ProjectNameList = SQLCompact.TableDistinctList("Objectives", "ProjectName", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    ''' <summary>
    ''' bIsDate is forwarded as the caller gives it and defaults to False here, just as for the text
    ''' columns, so this function itself never turns it on.
    ''' </summary>
    Public Shared Function ReportingDateList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)

        ReportingDateList = SQLCompact.TableDistinctList("Objectives", "ReportingDate", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function ObjectiveList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)

        ObjectiveList = SQLCompact.TableDistinctList("Objectives", "Objective", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function DescriptionList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)

        DescriptionList = SQLCompact.TableDistinctList("Objectives", "Description", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function WBSList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)

        WBSList = SQLCompact.TableDistinctList("Objectives", "WBS", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function DueDateList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)

        DueDateList = SQLCompact.TableDistinctList("Objectives", "DueDate", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    Public Shared Function ResponsibilityList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)

        ResponsibilityList = SQLCompact.TableDistinctList("Objectives", "Responsibility", "{0}", bAddNone, bIsDate, FldDelim)

    End Function

    ''' <summary>
    ''' Replaces all rows tagged with SourceFile by the rows in FileData. Each line is one row, with
    ''' its fields in column order from PortfolioID to Responsibility. Deleting the tagged rows
    ''' first means importing the same file again replaces its rows instead of adding duplicates.
    ''' </summary>
    Public Shared Sub ImportFile(ByVal SourceFile As String, ByVal FileData As String)
        Dim oCmd As New SqlServerCe.SqlCeCommand
        Dim sQuery As String
        Dim sID As Integer
        Dim i As Integer
        Dim sLine As String

        '- Clean up any dirty records
        SQLCompact.RunQuery("delete from [Objectives] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)

        '- Walk through each line of filedata, extracting the fields
        Dim FileLines() As String = Split(FileData, vbCrLf)
        Dim lLBound As Integer
        Dim lUBound As Integer

        lLBound = LBound(FileLines)
        lUBound = UBound(FileLines)

        '- Walk through each line of the input file
        For i = lLBound To lUBound
            sLine = FileLines(i).Trim
            '- Skip blank lines
            If Len(sLine) = 0 Then Continue For

            '- Clear the holding array
            Dim RowArray() As String = Split(sLine, ",")
            ReDim Preserve RowArray(12)

            '- Retrieve the field's value
            Dim PortfolioID As String = RowArray(0).Trim.ToUpper
            ' Element 0 always exists because Split of a non-blank line returns at least one
            ' element. Later elements may be Nothing after the ReDim, so they need & "" before
            ' Trim. Every value is trimmed and upper-cased, so text columns are stored in capitals
            ' whatever case the file uses.
            Dim PortfolioName As String = (RowArray(1) & "").Trim.ToUpper
            Dim WorkstreamID As String = (RowArray(2) & "").Trim.ToUpper
            Dim WorkstreamName As String = (RowArray(3) & "").Trim.ToUpper
            Dim ProjectID As String = (RowArray(4) & "").Trim.ToUpper
            Dim ProjectName As String = (RowArray(5) & "").Trim.ToUpper
            Dim ReportingDate As String = (RowArray(6) & "").Trim.ToUpper
            Dim Objective As String = (RowArray(7) & "").Trim.ToUpper
            Dim Description As String = (RowArray(8) & "").Trim.ToUpper
            Dim WBS As String = (RowArray(9) & "").Trim.ToUpper
            Dim DueDate As String = (RowArray(10) & "").Trim.ToUpper
            Dim Responsibility As String = (RowArray(11) & "").Trim.ToUpper


            '- Get the next ID
            sID = Val(SQLCompact.TableMaxValue("Objectives", "ID", "") + 1)

            '- And insert the record onto the database
            sQuery = "INSERT INTO Objectives " &
                          "(ID,PortfolioID,PortfolioName,WorkstreamID,WorkstreamName,ProjectID,ProjectName,ReportingDate,Objective,Description,WBS,DueDate,Responsibility,SourceFile) " &
                      "VALUES " &
                          "(@ID,@PortfolioID,@PortfolioName,@WorkstreamID,@WorkstreamName,@ProjectID,@ProjectName,@ReportingDate,@Objective,@Description,@WBS,@DueDate,@Responsibility,@SourceFile)"
            ' Each line takes the table's maximum ID plus one, read just before that line's own
            ' insert. For example, with a maximum of 40, a three-line file gets IDs 41, 42 and 43.
            oCmd = SQLCompact.OpenCommand(sQuery)
            With oCmd
                .Parameters.Clear()
                .Parameters.AddWithValue("@ID", sID)
                ' Val keeps only the leading numeric part of the text, so "12A" is stored as 12,
                ' and empty or non-numeric text is stored as 0.
                .Parameters.AddWithValue("@PortfolioID", Val(PortfolioID))
                .Parameters.AddWithValue("@PortfolioName", PortfolioName)
                .Parameters.AddWithValue("@WorkstreamID", Val(WorkstreamID))
                .Parameters.AddWithValue("@WorkstreamName", WorkstreamName)
                .Parameters.AddWithValue("@ProjectID", Val(ProjectID))
                .Parameters.AddWithValue("@ProjectName", ProjectName)
                ' Blank date text becomes NULL. Otherwise the If operator short-circuits, so CDate
                ' runs only on text that IsDate accepts under the current culture, and text that
                ' IsDate rejects is stored as NULL instead of raising an error.
                If (Len(ReportingDate) = 0) Then
                    .Parameters.AddWithValue("@ReportingDate", DBNull.Value)
                Else
                    .Parameters.AddWithValue("@ReportingDate", If(IsDate(ReportingDate), CObj(CDate(ReportingDate)), DBNull.Value))
                End If
                .Parameters.AddWithValue("@Objective", Objective)
                .Parameters.AddWithValue("@Description", Description)
                .Parameters.AddWithValue("@WBS", WBS)
                If (Len(DueDate) = 0) Then
                    .Parameters.AddWithValue("@DueDate", DBNull.Value)
                Else
                    .Parameters.AddWithValue("@DueDate", If(IsDate(DueDate), CObj(CDate(DueDate)), DBNull.Value))
                End If
                .Parameters.AddWithValue("@Responsibility", Responsibility)
                ' SourceFile is stored exactly as passed, not upper-cased. The delete at the start
                ' of the next import of the same name matches that exact text and finds these rows
                ' again.
                .Parameters.AddWithValue("@SourceFile", SourceFile)

                '- Execute the Command
                .ExecuteNonQuery()

                '- And Close to Commit changes
                SQLCompact.Connection.Close()
            End With
            ' The connection has already been closed after this row's insert, before the next line
            ' reads the maximum ID for its own row.
            oCmd.Dispose()

        Next

    End Sub

    ''' <summary>
    ''' Writes the columns named in FieldsToUpdate, as an INSERT when IsNew is True or as an UPDATE
    ''' keyed on ID otherwise. The SQL is built by clsDL from the same field list. Each value is
    ''' fetched by name from this instance through clsDL.PropertyGet.
    ''' </summary>
    Public Sub Save()
        Dim i As Integer
        Dim sFieldName As String
        Dim lDateField As Integer
        Dim sQuery As String

        Dim sTable As String = "Objectives"
        Dim sIDField As String = "ID"

        '- Update a row from this instance into the Table
        Dim oCmd As New SqlServerCe.SqlCeCommand

        '- If we add the Record, for the auto-increment key field
        If (Me.ID = -1) Then
            ' An ID of -1 asks for a new key: the table's current maximum plus one, for example 57
            ' when the highest ID is 56. It also forces an insert.
            Me.ID = SQLCompact.TableMaxValue(sTable, sIDField, "") + 1
            Me.IsNew = True
        End If

        '- Handle no FieldsToUpdate passed
        If (Me.FieldsToUpdate = "*") Then Me.FieldsToUpdate = SQLCompact.Table_FieldNames(sTable, False, ",")

        '- Set the insert with SQL parameters
        Dim sParmList As String = clsDL.MvPrefixBy(Me.FieldsToUpdate, "@", ",")

        '- Build the Command, INSERT or UPDATE
        If (Me.IsNew) Then
            ' The INSERT and UPDATE builders both receive the comma-separated list that the
            ' parameter loop below splits, so both statements and the "@" plus field-name
            ' parameters come from one list.
            sQuery = clsDL.BuildInsertCommand(sTable, Me.FieldsToUpdate, ",")
        Else
            sQuery = clsDL.BuildUpdateCommand(sTable, Me.FieldsToUpdate, "ID", ",")
        End If
        oCmd = SQLCompact.OpenCommand(sQuery)
        '- Map our properties to the SQL parameters
        Dim myFields() As String = Split(Me.FieldsToUpdate, ",")
        With oCmd
            '- Clear the array for the new command
            .Parameters.Clear()

            '- Iterate through the fields we have been given
            For i = 0 To UBound(myFields)
                sFieldName = myFields(i).ToString

                '- Check if the current field is a date field?
                lDateField = clsDL.MvSearch(Me.DateFields, sFieldName, ",")

                ' A field counts as a date when clsDL.MvSearch returns a position above 0 for it
                ' in DateFields. Date fields are passed as a Date or DBNull, and all other fields
                ' pass the property value unchanged.
                If (lDateField > 0) Then    '- TRUE - Double quotes date fields
                    '- Check for a date
                    If Len(sFieldName) = 0 Then
                        .Parameters.AddWithValue("@" & sFieldName, DBNull.Value)
                    Else
                        .Parameters.AddWithValue("@" & sFieldName, IIf(IsDate(clsDL.PropertyGet(Me, sFieldName)), CDate(clsDL.PropertyGet(Me, sFieldName)), DBNull.Value))
                    End If
                Else                        '- FALSE - Double quotes not date fields
                    .Parameters.AddWithValue("@" & sFieldName, clsDL.PropertyGet(Me, sFieldName))
                End If
            Next

            ' The Finally block closes SQLCompact.Connection and disposes the command even when
            ' the statement throws. The exception still reaches the caller.
            Try
                '- Now we are ready to execute the command
                .ExecuteNonQuery()
            Finally
                '- And Close to Commit changes
                SQLCompact.Connection.Close()

                '- Clean up
                oCmd.Dispose()
            End Try
        End With

    End Sub

    Public Sub SaveOriginal()
        Dim oCmd As New SqlServerCe.SqlCeCommand

        '- If we add the Record, for the auto-increment key field
        If (Me.ID = -1) Then
            Me.ID = SQLCompact.TableMaxValue("Objectives", "ID", "") + 1
            Me.IsNew = True
        End If

        '- We then either add or update the record
        Dim sQuery As String

        '- Add the Record, based on the passed IsNew property
        If (Me.IsNew) Then
            sQuery = "INSERT INTO Objectives " &
                          "(ID,PortfolioID,PortfolioName,WorkstreamID,WorkstreamName,ProjectID,ProjectName,ReportingDate,Objective,Description,WBS,DueDate,Responsibility) " &
                      "VALUES " &
                          "(@ID,@PortfolioID,@PortfolioName,@WorkstreamID,@WorkstreamName,@ProjectID,@ProjectName,@ReportingDate,@Objective,@Description,@WBS,@DueDate,@Responsibility)"

        Else
            sQuery = "UPDATE Objectives SET " &
                     "ID = @ID, PortfolioID = @PortfolioID, PortfolioName = @PortfolioName, WorkstreamID = @WorkstreamID, WorkstreamName = @WorkstreamName, ProjectID = @ProjectID, ProjectName = @ProjectName, ReportingDate = @ReportingDate, Objective = @Objective, Description = @Description, WBS = @WBS, DueDate = @DueDate, Responsibility = @Responsibility " &
                     "WHERE ID = @ID"
        End If

        oCmd = SQLCompact.OpenCommand(sQuery)
        With oCmd
            .Parameters.Clear()
            ' Val returns a Double, so the ID and the three other key parameters reach the command
            ' as Doubles rather than Longs.
            .Parameters.AddWithValue("@ID", Val(Me.ID))
            .Parameters.AddWithValue("@PortfolioID", Val(Me.PortfolioID))
            .Parameters.AddWithValue("@PortfolioName", Me.PortfolioName)
            .Parameters.AddWithValue("@WorkstreamID", Val(Me.WorkstreamID))
            .Parameters.AddWithValue("@WorkstreamName", Me.WorkstreamName)
            .Parameters.AddWithValue("@ProjectID", Val(Me.ProjectID))
            .Parameters.AddWithValue("@ProjectName", Me.ProjectName)
            ' Nothing becomes DBNull. Any other value of the nullable Date passes IsDate and is
            ' written as that date.
            If (Me.ReportingDate Is Nothing) Then
                .Parameters.AddWithValue("@ReportingDate", DBNull.Value)
            Else
                .Parameters.AddWithValue("@ReportingDate", IIf(IsDate(Me.ReportingDate), CDate(Me.ReportingDate), DBNull.Value))
            End If
            .Parameters.AddWithValue("@Objective", Me.Objective)
            .Parameters.AddWithValue("@Description", Me.Description)
            .Parameters.AddWithValue("@WBS", Me.WBS)
            If (Me.DueDate Is Nothing) Then
                .Parameters.AddWithValue("@DueDate", DBNull.Value)
            Else
                .Parameters.AddWithValue("@DueDate", IIf(IsDate(Me.DueDate), CDate(Me.DueDate), DBNull.Value))
            End If
            .Parameters.AddWithValue("@Responsibility", Me.Responsibility)

            '- Now we are ready to execute the command
            .ExecuteNonQuery()

            '- And Close to Commit changes
            SQLCompact.Connection.Close()
        End With

        '- Clean up
        oCmd.Dispose()
    End Sub
    ''' <summary>
    ''' Sets up the grid for the Objectives table through the settings on clsFineUI.Grid, in this
    ''' order: clear first, then the options and columns, then the optional filter and the ordering.
    ''' BuildSelectCommand and Update come last, after everything they read has been set.
    ''' </summary>
    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, ByVal SearchField As String, ByVal SearchFor As String)

        '- Initialise the Grid
        clsFineUI.Grid.Clear(grdViews, "", "")

        '- Setup the Grid for this table
        clsFineUI.Grid.TableName = "Objectives"
        ' ID is the grid's data key, the same value that Delete and DeleteByID take to remove
        ' rows.
        clsFineUI.Grid.DataKeyNames = "ID"

        '- Change the page size
        clsFineUI.Grid.PageSize = 21

        '- Define the Grid Columns required for this specific DB Table
        clsFineUI.Grid.AllowPaging = True
        ' Paging and sorting are on, and there are 21 rows per page as set above.
        clsFineUI.Grid.AllowSorting = True
        clsFineUI.Grid.LoadMask = False
        clsFineUI.Grid.Title = "Objectives"
        clsFineUI.Grid.ShowBorder = False
        clsFineUI.Grid.ShowHeader = False
        clsFineUI.Grid.EnableRowNumber = False
        clsFineUI.Grid.AutoHeight = True
        clsFineUI.Grid.AutoPostBack = False
        clsFineUI.Grid.EnableCheckBoxSelect = True
        clsFineUI.Grid.AutoWidth = True
        clsFineUI.Grid.EnableAlternateRowColor = True
        clsFineUI.Grid.EnableCollapse = True
        clsFineUI.Grid.EnableMouseOverColor = True
        clsFineUI.Grid.EnableMultiSelect = True
        clsFineUI.Grid.EnableViewState = True
        clsFineUI.Grid.EnableAjax = True
        clsFineUI.Grid.ColumnLines = True
        clsFineUI.Grid.ToolTipField = "Objective"
        ' With database paging off, the grid pages through the whole result itself rather than
        ' asking the database for one page at a time.
        clsFineUI.Grid.IsDatabasePaging = False
        clsFineUI.Grid.ShowGridHeader = True
        clsFineUI.Grid.EnableHeaderMenu = True
        clsFineUI.Grid.EnableColumnHide = True

        ' Seven of the table's columns are shown, each 90 wide and left-aligned. The two date
        ' columns use the day-first format string dd/MM/yyyy.
        clsFineUI.Grid.AddColumn("ID", "ID", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("ProjectName", "Project", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("ReportingDate", "Reporting Date", "{0:dd/MM/yyyy}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("Objective", "Objective", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("WBS", "WBS", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("DueDate", "Due Date", "{0:dd/MM/yyyy}", "", "", False, "90", FineUI.TextAlign.Left, False)
        clsFineUI.Grid.AddColumn("Responsibility", "Responsibility", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)

        '- Define the default search text boxes
        clsFineUI.Grid.AddEditCloneDelete()

        '- Add a likely comment on the table
        clsFineUI.Grid.AddLikeComment()

        '- Optionally change the default filter/search
        If (Len(SearchField) > 0 And Len(SearchFor) > 0) Then
            ' SearchField is used only if it matches one of the table's field names, ignoring case
            ' and surrounding spaces, and the table's own spelling is then used. An unknown name
            ' leaves the filter unchanged.
            Dim sColumn As String = Array.Find(Split(SQLCompact.Table_FieldNames("Objectives", False, ","), ","),
                                               Function(f As String) String.Equals(f.Trim, SearchField.Trim, StringComparison.OrdinalIgnoreCase))
            If (sColumn IsNot Nothing) Then
                ' Quotes in SearchFor are doubled and the text is wrapped in % so it matches
                ' anywhere in the column. For example, SearchField "wbs" with SearchFor "1.2"
                ' gives WBS like '%1.2%'.
                clsFineUI.Grid.Filter = sColumn.Trim & " like '%" & Replace(SearchFor, "'", "''") & "%'"
            End If
        End If

        '- Set the grid to be sorted by something useful to a user
        clsFineUI.Grid.OrderBy = "Objective,Description"

        '- Build a default Select Command, which we can then amend with Filter and OrderBy
        clsFineUI.Grid.BuildSelectCommand()

        '- Setup the data source
        clsFineUI.Grid.UseSQLCompact = True

        '- And add the table's Data to the Grid
        clsFineUI.Grid.Update(Nothing)
    End Sub

End Class
