' Reads and writes rows of the Projects table in a SQL Server Compact database: distinct-value
' lists per column, two importers for semicolon-delimited text, and parameterised insert and
' update of one project. Both importers treat the first line as a header, find each expected
' column's position in it, and map every later line by those positions. ImportFile turns rows into
' new clsProjects objects, deletes rows that came from the same file name, then saves each object.
' Save and Update bind one parameter per name in FieldsToUpdate, reading the value by property
' name, so FieldsToUpdate and DateFields must be set before either is called.
Imports System.Data.SqlServerCe
Imports Kimmo

Partial Public Class clsProjects

    ''' <summary>
    ''' Each list function hands TableDistinctList the table, one column and the format "{0}",
    ''' passing bAddNone, bIsDate and FldDelim through unchanged. bIsDate defaults to False even for
    ''' date or amount columns, so the caller decides how values are treated.
    ''' </summary>
    Public Shared Function WorkstreamIDList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Projects", "WorkstreamID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ''' <summary>
    ''' This overload covers every portfolio. The overload taking PortfolioName limits the list to
    ''' one portfolio.
    ''' </summary>
    Public Shared Function WorkstreamNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Projects", "WorkstreamName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ReferenceList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Projects", "Reference", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ''' <summary>
    ''' ReportingDate is a date column, but bIsDate still defaults to False. Callers wanting date
    ''' handling must pass True.
    ''' </summary>
    Public Shared Function ReportingDateList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Projects", "ReportingDate", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ProjectNameList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Projects", "ProjectName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ''' <summary>
    ''' Instead of a table name, this overload passes a complete select statement as the first
    ''' argument. Single quotes in PortfolioName are doubled so the name stays one SQL literal; for
    ''' example St John's becomes 'St John''s'.
    ''' </summary>
    Public Shared Function WorkstreamNameList(ByVal PortfolioName As String, Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("select distinct WorkstreamName from Projects where PortfolioName = '" & Replace(PortfolioName, "'", "''") & "' order by WorkstreamName;", "WorkstreamName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function DescriptionList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Projects", "Description", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function WbsList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Projects", "Wbs", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function PredecessorList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Projects", "Predecessor", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ''' <summary>
    ''' PlannedStart and PlannedEnd can be stored as null by Save. What such values look like in the
    ''' returned list is decided inside TableDistinctList.
    ''' </summary>
    Public Shared Function PlannedStartList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Projects", "PlannedStart", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function PlannedEndList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Projects", "PlannedEnd", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ''' <summary>
    ''' Budget values are stored after passing through ProperAmount and Val on import, so this list
    ''' reflects that normalised form.
    ''' </summary>
    Public Shared Function BudgetList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Projects", "Budget", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ExpenditureList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Projects", "Expenditure", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ProjectedExpenditureList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Projects", "ProjectedExpenditure", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function JobsList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Projects", "Jobs", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function PercentageProgressList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Projects", "PercentageProgress", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function PlannedProgressList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Projects", "PlannedProgress", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ProgressStatusList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Projects", "ProgressStatus", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ReasonsForVarianceList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Projects", "ReasonsForVariance", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function ImplicationsOfDelaysList(Optional ByVal bAddNone As Boolean = False, Optional ByVal bIsDate As Boolean = False, Optional ByVal FldDelim As String = ";") As List(Of String)
        Return Kimmo.SQLCompact.TableDistinctList("Projects", "ImplicationsOfDelays", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    ''' <summary>
    ''' Imports a 13-value monthly series (Open, then Jan to Dec) for each project row. It writes
    ''' the series into one of four per-month columns, chosen by strTargetField, and matches rows by
    ''' Reference. Each data line becomes one update statement run at once, so rows handled before a
    ''' failure stay written.
    ''' </summary>
    Public Shared Sub ImportProgress(ByVal strContent As String, ByVal strTargetField As String)
        Dim ItemName As String = ""
        Dim arrData As String()
        Dim strLine As String
        Dim iItm As Integer
        Dim iTotalFlds As Integer
        Dim arrTmp As String()
        Dim iFieldID, iFieldOpen, iFieldJan, iFieldFeb, iFieldMar, iFieldApr, iFieldMay, iFieldJun, iFieldJul, iFieldAug, iFieldSep, iFieldOct, iFieldNov, iFieldDec As Integer
        Dim curId, curOpen, curJan, curFeb, curMar, curApr, curMay, curJun, curJul, curAug, curSep, curOct, curNov, curDec As String
        Dim strFields As String

        ' Lines are split only on CRLF. Text with bare LF line breaks arrives as a single line and
        ' is read as the header alone.
        arrData = Split(strContent, vbCrLf)
        For iItm = LBound(arrData) To UBound(arrData)
            strLine = arrData(iItm).Trim
            ' Blank lines are skipped. A blank first line is therefore never read as a header, the
            ' field count stays 0, and the sub leaves at the first data line.
            If Len(strLine) = 0 Then Continue For

            ' Only the first line is the header. Every position found here is reused for all later
            ' lines.
            If iItm = 0 Then
                ItemName = strLine
                'table contents are located in arrData iItm>0
                iFieldID = clsDL.MvSearch(ItemName, "Id", ";")
                iFieldOpen = clsDL.MvSearch(ItemName, "Open", ";")
                iFieldJan = clsDL.MvSearch(ItemName, "Jan", ";")
                iFieldFeb = clsDL.MvSearch(ItemName, "Feb", ";")
                iFieldMar = clsDL.MvSearch(ItemName, "Mar", ";")
                iFieldApr = clsDL.MvSearch(ItemName, "Apr", ";")
                iFieldMay = clsDL.MvSearch(ItemName, "May", ";")
                iFieldJun = clsDL.MvSearch(ItemName, "Jun", ";")
                iFieldJul = clsDL.MvSearch(ItemName, "Jul", ";")
                iFieldAug = clsDL.MvSearch(ItemName, "Aug", ";")
                iFieldSep = clsDL.MvSearch(ItemName, "Sep", ";")
                iFieldOct = clsDL.MvSearch(ItemName, "Oct", ";")
                iFieldNov = clsDL.MvSearch(ItemName, "Nov", ";")
                iFieldDec = clsDL.MvSearch(ItemName, "Dec", ";")

                ' Counts how many of the 14 expected headings were found, where a position above
                ' zero counts as found. The counter is only added to while the header is read.
                iTotalFlds += IIf(iFieldID > 0, 1, 0)
                iTotalFlds += IIf(iFieldOpen > 0, 1, 0)
                iTotalFlds += IIf(iFieldJan > 0, 1, 0)
                iTotalFlds += IIf(iFieldFeb > 0, 1, 0)
                iTotalFlds += IIf(iFieldMar > 0, 1, 0)
                iTotalFlds += IIf(iFieldApr > 0, 1, 0)
                iTotalFlds += IIf(iFieldMay > 0, 1, 0)
                iTotalFlds += IIf(iFieldJun > 0, 1, 0)
                iTotalFlds += IIf(iFieldJul > 0, 1, 0)
                iTotalFlds += IIf(iFieldAug > 0, 1, 0)
                iTotalFlds += IIf(iFieldSep > 0, 1, 0)
                iTotalFlds += IIf(iFieldOct > 0, 1, 0)
                iTotalFlds += IIf(iFieldNov > 0, 1, 0)
                iTotalFlds += IIf(iFieldDec > 0, 1, 0)
                Continue For
            End If
            ' All 14 headings must be present or nothing is written. For example, a header without
            ' "Dec" gives 13, and the sub exits at the first data line.
            If iTotalFlds < 14 Then Exit Sub
            arrTmp = Split(strLine, ";")
            ' Pads the row to indexes 0 to 14, so a short line yields Nothing for missing columns
            ' instead of an index error. Longer lines are cut to their first 15 fields.
            ReDim Preserve arrTmp(14)
            ' Header positions are 1-based, hence the minus one. Appending "" turns a Nothing slot
            ' into an empty string, and removing % turns "45%" into "45".
            curId = (arrTmp(iFieldID - 1) & "").Trim.Replace("%", "")
            curOpen = (arrTmp(iFieldOpen - 1) & "").Trim.Replace("%", "")
            curJan = (arrTmp(iFieldJan - 1) & "").Trim.Replace("%", "")
            curFeb = (arrTmp(iFieldFeb - 1) & "").Trim.Replace("%", "")
            curMar = (arrTmp(iFieldMar - 1) & "").Trim.Replace("%", "")
            curApr = (arrTmp(iFieldApr - 1) & "").Trim.Replace("%", "")
            curMay = (arrTmp(iFieldMay - 1) & "").Trim.Replace("%", "")
            curJun = (arrTmp(iFieldJun - 1) & "").Trim.Replace("%", "")
            curJul = (arrTmp(iFieldJul - 1) & "").Trim.Replace("%", "")
            curAug = (arrTmp(iFieldAug - 1) & "").Trim.Replace("%", "")
            curSep = (arrTmp(iFieldSep - 1) & "").Trim.Replace("%", "")
            curOct = (arrTmp(iFieldOct - 1) & "").Trim.Replace("%", "")
            curNov = (arrTmp(iFieldNov - 1) & "").Trim.Replace("%", "")
            curDec = (arrTmp(iFieldDec - 1) & "").Trim.Replace("%", "")

            ' Only the 13 figures go through ProperAmount. The Id is used only through Val in the
            ' where clause.
            curOpen = clsDL.ProperAmount(curOpen, False)
            curJan = clsDL.ProperAmount(curJan, False)
            curFeb = clsDL.ProperAmount(curFeb, False)
            curMar = clsDL.ProperAmount(curMar, False)
            curApr = clsDL.ProperAmount(curApr, False)
            curMay = clsDL.ProperAmount(curMay, False)
            curJun = clsDL.ProperAmount(curJun, False)
            curJul = clsDL.ProperAmount(curJul, False)
            curAug = clsDL.ProperAmount(curAug, False)
            curSep = clsDL.ProperAmount(curSep, False)
            curOct = clsDL.ProperAmount(curOct, False)
            curNov = clsDL.ProperAmount(curNov, False)
            curDec = clsDL.ProperAmount(curDec, False)

            ' Joins the figures with clsDL.VM in a fixed order: position 1 is Open and positions 2
            ' to 13 are January to December.
            strFields = clsDL.MvFromItems(clsDL.VM, curOpen, curJan, curFeb, curMar, curApr, curMay, curJun, curJul, curAug, curSep, curOct, curNov, curDec)

            ' Matching ignores case, so "PerMonthActualProgress" and "permonthactualprogress" pick
            ' the same branch. Any other name leaves the row unchanged, but the row is still
            ' parsed.
            Select Case strTargetField.ToLower
                Case "permonthactualprogress"
                    ' Quotes in the joined value are doubled to keep it one literal. Val turns the
                    ' Id into a number, so "12abc" matches Reference 12 and a non-numeric Id
                    ' matches Reference 0.
                    SQLCompact.RunQuery("update projects set PerMonthActualProgress = '" & Replace(strFields, "'", "''") & "' where Reference = " & Val(curId), True)
                Case "permonthactualexpenditure"
                    SQLCompact.RunQuery("update projects set permonthactualexpenditure = '" & Replace(strFields, "'", "''") & "' where Reference = " & Val(curId), True)
                Case "permonthplannedexpenditure"
                    SQLCompact.RunQuery("update projects set permonthplannedexpenditure = '" & Replace(strFields, "'", "''") & "' where Reference = " & Val(curId), True)
                Case "permonthplannedprogress"
                    SQLCompact.RunQuery("update projects set PerMonthPlannedProgress = '" & Replace(strFields, "'", "''") & "' where Reference = " & Val(curId), True)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Builds one new project per data line of FileData and replaces all rows that earlier imports
    ''' stored under the same file name. strFilePath serves only to derive that file name. Every
    ''' line is parsed before the delete runs, so a CDate failure on any row throws before existing
    ''' rows are removed.
    ''' </summary>
    Public Shared Sub ImportFile(ByVal strFilePath As String, ByVal strPortfolio As String, ByVal FileData As String)
        Dim arrData As String()
        Dim strLine As String
        Dim iItm As Integer
        Dim strRecord As String
        Dim strSourceFile As String
        Dim istrId, iProjectName, iSponsor, iWorkstream, iReportingDate, iCategory,
            iPlannedStart, iPlannedEnd, iBudget, iExpenditure, iPercentComplete, iBlack, iWhite,
            iColoured, iIndian, iMale, iFemale, iYouth, iDisabled, iJobs, iWbs As Integer
        Dim arrTmp As String()
        Dim dtPlannedStart As Nullable(Of DateTime)
        Dim dtPlannedEnd As Nullable(Of DateTime)
        Dim CurId, CurWbs, CurProjectName, CurSponsor, CurWorkstream, CurReportingDate, CurCategory,
            CurPlannedStart, CurPlannedEnd, CurBudget, CurExpenditure, CurPercentComplete, CurBlack, CurWhite,
            CurColoured, CurIndian, CurMale, CurFemale, CurYouth, CurDisabled, CurJobs As String
        Dim objProject As clsProjects
        Dim iPortfolio As Integer
        Dim lstProjects As New List(Of clsProjects)
        ' The file name taken from the path becomes SourceFile on every imported project and is
        ' the key for the delete below. Two paths ending in the same file name therefore replace
        ' each other's rows.
        strSourceFile = Files.File_Token(strFilePath, Files.FileTokenType.Filename, "\", False)
        ' Looks up the portfolio's numeric ID from its description. The description itself is also
        ' stored as PortfolioName.
        iPortfolio = clsPortfolio.IDByDescription(strPortfolio)

        arrData = Split(FileData, vbCrLf)
        For iItm = LBound(arrData) To UBound(arrData)
            strLine = arrData(iItm).Trim
            If Len(strLine) = 0 Then Continue For
            ' Header headings are matched by exact text, including "Name", "Project Sponsor",
            ' "Work Stream" and "% Complete". Each position is 1-based like in ImportProgress.
            If iItm = 0 Then
                strRecord = strLine
                istrId = clsDL.MvSearch(strRecord, "Id", ";")
                iWbs = clsDL.MvSearch(strRecord, "Wbs", ";")
                iProjectName = clsDL.MvSearch(strRecord, "Name", ";")
                iSponsor = clsDL.MvSearch(strRecord, "Project Sponsor", ";")
                iWorkstream = clsDL.MvSearch(strRecord, "Work Stream", ";")
                iCategory = clsDL.MvSearch(strRecord, "Category", ";")
                iReportingDate = clsDL.MvSearch(strRecord, "Reporting Date", ";")
                iPlannedStart = clsDL.MvSearch(strRecord, "Planned Start", ";")
                iPlannedEnd = clsDL.MvSearch(strRecord, "Planned End", ";")
                iBudget = clsDL.MvSearch(strRecord, "Budget", ";")
                iExpenditure = clsDL.MvSearch(strRecord, "Expenditure", ";")
                iPercentComplete = clsDL.MvSearch(strRecord, "% Complete", ";")
                iBlack = clsDL.MvSearch(strRecord, "Black", ";")
                iWhite = clsDL.MvSearch(strRecord, "White", ";")
                iColoured = clsDL.MvSearch(strRecord, "Coloured", ";")
                iIndian = clsDL.MvSearch(strRecord, "Indian", ";")
                iMale = clsDL.MvSearch(strRecord, "Male", ";")
                iFemale = clsDL.MvSearch(strRecord, "Female", ";")
                iYouth = clsDL.MvSearch(strRecord, "Youth", ";")
                iDisabled = clsDL.MvSearch(strRecord, "Disabled", ";")
                iJobs = clsDL.MvSearch(strRecord, "Jobs", ";")
            Else
                arrTmp = Split(strLine, ";")
                ' Pads the row to indexes 0 to 21, so lines with fewer fields leave Nothing in the
                ' missing slots, which & "" turns into empty strings.
                ReDim Preserve arrTmp(21)
                CurId = (arrTmp(istrId - 1) & "").Trim
                CurWbs = (arrTmp(iWbs - 1) & "").Trim
                CurProjectName = (arrTmp(iProjectName - 1) & "").Trim
                CurSponsor = (arrTmp(iSponsor - 1) & "").Trim
                CurWorkstream = (arrTmp(iWorkstream - 1) & "").Trim
                CurCategory = (arrTmp(iCategory - 1) & "").Trim
                CurReportingDate = (arrTmp(iReportingDate - 1) & "").Trim
                CurPlannedStart = (arrTmp(iPlannedStart - 1) & "").Trim
                CurPlannedEnd = (arrTmp(iPlannedEnd - 1) & "").Trim
                ' Budget and Expenditure go through ProperAmount before Val reads them. The other
                ' numeric columns are read by Val directly.
                CurBudget = clsDL.ProperAmount((arrTmp(iBudget - 1) & "").Trim, False)
                CurExpenditure = clsDL.ProperAmount((arrTmp(iExpenditure - 1) & "").Trim, False)
                CurPercentComplete = (arrTmp(iPercentComplete - 1) & "").Trim
                CurBlack = (arrTmp(iBlack - 1) & "").Trim
                CurWhite = (arrTmp(iWhite - 1) & "").Trim
                CurColoured = (arrTmp(iColoured - 1) & "").Trim
                CurIndian = (arrTmp(iIndian - 1) & "").Trim
                CurMale = (arrTmp(iMale - 1) & "").Trim
                CurFemale = (arrTmp(iFemale - 1) & "").Trim
                CurYouth = (arrTmp(iYouth - 1) & "").Trim
                CurDisabled = (arrTmp(iDisabled - 1) & "").Trim
                CurJobs = (arrTmp(iJobs - 1) & "").Trim

                'insert record
                objProject = New clsProjects
                With objProject
                    ' IsNew with ID -1 makes Save allocate the next ID and build an insert.
                    .IsNew = True
                    .ID = -1
                    .Reference = Val(CurId)
                    .Wbs = CurWbs
                    .ProjectName = CurProjectName
                    .Sponsor = CurSponsor
                    .WorkstreamName = CurWorkstream
                    ' Only the workstream and category names come from the file; both IDs are
                    ' stored as 0.
                    .WorkstreamID = 0
                    .CategoryName = CurCategory
                    .CategoryID = 0
                    ' A blank reporting date becomes today. A non-blank one goes through CDate,
                    ' which throws on text that the current culture cannot read as a date.
                    If Len(CurReportingDate) = 0 Then
                        .ReportingDate = Today
                    Else
                        .ReportingDate = CDate(CurReportingDate)
                    End If
                    If Len(CurPlannedStart) = 0 Then
                        ' dtPlannedStart is never assigned, so a blank cell leaves PlannedStart
                        ' empty rather than giving it a date.
                        .PlannedStart = dtPlannedStart
                    Else
                        .PlannedStart = CDate(CurPlannedStart)
                    End If
                    If Len(CurPlannedEnd) = 0 Then
                        .PlannedEnd = dtPlannedEnd
                    Else
                        .PlannedEnd = CDate(CurPlannedEnd)
                    End If
                    .Budget = Val(CurBudget)
                    .Expenditure = Val(CurExpenditure)
                    ' Save recomputes BudgetImage, PercentageImage and PercentageExpenditure from
                    ' the same inputs before binding, so these values are replaced at save time.
                    .BudgetImage = .ExpenditureRAG
                    .PercentageProgress = Val(CurPercentComplete)
                    .PlannedProgress = 0
                    .PercentageImage = .PercentageRAG
                    .PercentageExpenditure = clsDL.ExpenditurePercentage(.Budget, .Expenditure, True)
                    .Black = Val(CurBlack)
                    .White = Val(CurWhite)
                    .Coloured = Val(CurColoured)
                    .Indian = Val(CurIndian)
                    .Male = Val(CurMale)
                    .Female = Val(CurFemale)
                    .Youth = Val(CurYouth)
                    .PWD = Val(CurDisabled)
                    .Jobs = Val(CurJobs)
                    .SourceFile = strSourceFile
                    ' Every imported project gets the same fixed defaults: status 1 "Active",
                    ' stage 4 "Execution", active, affecting progress, and not a milestone or on
                    ' the critical path.
                    .StatusID = 1
                    .StatusName = "Active"
                    .StageID = 4
                    .StageName = "Execution"
                    .Other = 0
                    .IsActive = "Y"
                    .AffectProgress = "Y"
                    .IsMilestone = "N"
                    .IsCriticalPath = "N"
                    ' ReportingYear depends on ReportingDate, so it must be set after the date
                    ' branch above.
                    .ReportingYear = Year(.ReportingDate)
                    .PortfolioID = Val(iPortfolio)
                    .PortfolioName = strPortfolio
                    ' Save binds exactly these names, reading each as a property of the same name,
                    ' so every entry must match both a Projects column and a property. ID is
                    ' listed so the allocated ID is inserted.
                    .FieldsToUpdate = "ID,Reference,Wbs,ProjectName,Sponsor,WorkstreamName,WorkstreamID,CategoryName,CategoryID,ReportingDate,PlannedStart,PlannedEnd,Budget,Expenditure,BudgetImage,PercentageProgress,PlannedProgress,PercentageImage,PercentageExpenditure,Black,White,Coloured,Indian,Male,Female,Youth,PWD,Jobs,SourceFile,StatusID,StatusName,StageID,StageName,Other,IsActive,AffectProgress,IsMilestone,IsCriticalPath,ReportingYear,PortfolioID,PortfolioName"
                    ' These three names get date handling in Save. Every other field is bound as
                    ' read.
                    .DateFields = "ReportingDate,PlannedStart,PlannedEnd"
                End With
                lstProjects.Add(objProject)
                objProject = Nothing
            End If
        Next

        'delete all records refering to strSourceFile
        SQLCompact.RunQuery("delete from [Projects] where SourceFile = '" & Replace(strSourceFile, "'", "''") & "';", True)
        ' Projects are saved one at a time because each Save reads the current maximum ID. For
        ' example, a maximum of 40 gives 41, then 42. SaveHistory runs after Save, so the new ID
        ' is already set.
        For Each objProject In lstProjects
            objProject.Save()
            objProject.SaveHistory()
        Next
    End Sub

    ''' <summary>
    ''' Writes this project with one command. The command is an insert when IsNew is set or ID is
    ''' -1, and otherwise an update keyed by ID. Parameters are created only for names in
    ''' FieldsToUpdate, so every parameter the built command needs must come from that list.
    ''' </summary>
    Public Sub Save()
        Dim cmd As SqlCeCommand = Nothing
        Dim idx As Integer
        Dim strSQL As String
        Dim strValues As String
        Dim iPos As Integer
        Dim fldname As String
        Dim arrFields As String()
        Dim iMax As Integer

        If ID = -1 Then
            ' A new ID is the table's current maximum plus one, so two saves running at the same
            ' time could pick the same value.
            ID = SQLCompact.TableMaxValue("Projects", "ID", "") + 1
            IsNew = True
        End If
        ' "*" expands to every column name of Projects, so each column then needs a property of
        ' the same name on this class.
        If FieldsToUpdate = "*" Then FieldsToUpdate = SQLCompact.Table_FieldNames("Projects", False, ",")
        strValues = clsDL.MvPrefixBy(FieldsToUpdate, "@", ",")
        If IsNew Then
            strSQL = clsDL.BuildInsertCommand("Projects", FieldsToUpdate, ",")
        Else
            strSQL = clsDL.BuildUpdateCommand("Projects", FieldsToUpdate, "ID", ",")
        End If

        ' Derived display fields are refreshed from Budget, Expenditure and progress just before
        ' binding, so the stored values match the current figures.
        BudgetImage = ExpenditureRAG()
        PercentageImage = PercentageRAG()
        PercentageExpenditure = clsDL.ExpenditurePercentage(Budget, Expenditure, True)

        Try
        cmd = SQLCompact.OpenCommand(strSQL)
        arrFields = Split(FieldsToUpdate, ",")
        iMax = UBound(arrFields)
        With cmd
            ' Clears the parameter collection so it holds only the parameters added in this loop.
            .Parameters.Clear()
            For idx = 0 To iMax
                fldname = arrFields(idx).ToString
                ' A positive position in DateFields marks the field as a date column. Matching
                ' depends on the exact spelling used in both lists.
                iPos = clsDL.MvSearch(DateFields, fldname, ",")
                If iPos > 0 Then
                    'is a date field
                    If Len(fldname) = 0 Then
                        .Parameters.AddWithValue("@" & fldname, DBNull.Value)
                    Else
                        ' The IsDate test on the property value chooses between a CDate conversion
                        ' and DBNull.Value for the parameter.
                        .Parameters.AddWithValue("@" & fldname, IIf(IsDate(clsDL.PropertyGet(Me, fldname)), CDate(clsDL.PropertyGet(Me, fldname)), DBNull.Value))
                    End If
                Else
                    ' AddWithValue infers the parameter's database type from the runtime value
                    ' that PropertyGet returns.
                    .Parameters.AddWithValue("@" & fldname, clsDL.PropertyGet(Me, fldname))
                End If
            Next
            .ExecuteNonQuery()
        End With
        Finally
            ' The shared connection is closed and the command disposed whether or not the
            ' statement succeeded.
            SQLCompact.Connection.Close()
            If cmd IsNot Nothing Then cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same parameter binding as Save, but always builds an update matched on the sPrimKey
    ''' column. It allocates no ID and does not refresh BudgetImage, PercentageImage or
    ''' PercentageExpenditure, so those are written as they currently stand.
    ''' </summary>
    Public Sub Update(ByVal sPrimKey As String)
        Dim cmd As SqlCeCommand = Nothing
        Dim idx As Integer
        Dim strSQL As String
        Dim strValues As String
        Dim iPos As Integer
        Dim fldname As String
        Dim arrFields As String()
        Dim iMax As Integer

        If FieldsToUpdate = "*" Then FieldsToUpdate = SQLCompact.Table_FieldNames("Projects", False, ",")
        strValues = clsDL.MvPrefixBy(FieldsToUpdate, "@", ",")
        ' sPrimKey only names the column to match on. Its value is bound through the loop below,
        ' like every other field in FieldsToUpdate.
        strSQL = clsDL.BuildUpdateCommand("Projects", FieldsToUpdate, sPrimKey, ",")

        Try
        cmd = SQLCompact.OpenCommand(strSQL)
        arrFields = Split(FieldsToUpdate, ",")
        iMax = UBound(arrFields)
        With cmd
            .Parameters.Clear()
            For idx = 0 To iMax
                fldname = arrFields(idx).ToString
                iPos = clsDL.MvSearch(DateFields, fldname, ",")
                If iPos > 0 Then
                    'is a date field
                    If Len(fldname) = 0 Then
                        .Parameters.AddWithValue("@" & fldname, DBNull.Value)
                    Else
                        ' Date fields follow the same rule as in Save: the IsDate test picks
                        ' between the CDate conversion and DBNull.Value.
                        .Parameters.AddWithValue("@" & fldname, IIf(IsDate(clsDL.PropertyGet(Me, fldname)), CDate(clsDL.PropertyGet(Me, fldname)), DBNull.Value))
                    End If
                Else
                    .Parameters.AddWithValue("@" & fldname, clsDL.PropertyGet(Me, fldname))
                End If
            Next
            .ExecuteNonQuery()
        End With
        Finally
            ' Closes the shared connection and disposes the command even when the update throws.
            SQLCompact.Connection.Close()
            If cmd IsNot Nothing Then cmd.Dispose()
        End Try
    End Sub

End Class
