Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Web
Imports System.Web.SessionState
Imports Kimmo
Imports ReportShow
Imports Xunit

' SQLCompact keeps one database per process, so test classes must not run at the same time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Rules of the Kimmo data and utility layer, and the saves of two cls classes against the shipped schema.
Public Class KimmoDataTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own database file; Dispose deletes it.
    ''' </summary>
    Private ReadOnly DbFile As String = Path.Combine(Path.GetTempPath(), "kimmo-" & Guid.NewGuid.ToString("N") & ".sdf")

    ''' <summary>
    ''' Each test gets a fresh HttpContext.Current with an empty in-process session, so session
    ''' state from one test is gone in the next.
    ''' </summary>
    Public Sub New()
        Dim ctx As New HttpContext(New HttpRequest("", "http://localhost/", ""), New HttpResponse(New StringWriter))
        ' The arguments are session ID "s", a 20-minute timeout, a new session, cookie mode,
        ' in-process storage and not read-only.
        SessionStateUtility.AddHttpSessionStateToContext(ctx, New HttpSessionStateContainer("s", New SessionStateItemCollection,
            New HttpStaticObjectsCollection, 20, True, HttpCookieMode.UseCookies, SessionStateMode.InProc, False))
        HttpContext.Current = ctx
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Clearing the context keeps later tests from seeing this test's request and session.
        HttpContext.Current = Nothing
        File.Delete(DbFile)
    End Sub

    ' A fresh database from src/App_Data/TheReporter.sql (SQLite treats an empty file as an empty database).
    Private Sub OpenFreshDatabase()
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        ' The loop walks up from the test binary folder to the repository root. If the script
        ' exists nowhere above, GetDirectoryName of the root returns null and Path.Combine throws.
        While Not File.Exists(Path.Combine(dir, "src", "App_Data", "TheReporter.sql"))
            ' BaseDirectory ends with a separator. Without the trim, GetDirectoryName would return
            ' the same folder and the loop would never move up.
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        End While
        File.WriteAllBytes(DbFile, New Byte() {})
        SQLCompact.OpenConnection(DbFile, "demo_user", "", False, False)
        ' The whole schema script runs as a single query.
        SQLCompact.RunQuery(File.ReadAllText(Path.Combine(dir, "src", "App_Data", "TheReporter.sql")), True)
    End Sub

    <Fact>
    Public Sub Multivalue_fields_count_from_one_with_their_edge_cases()
        ' The record has three fields, counted from 1: "12", "Roads" and "x".
        Dim rec = "12" & clsDL.VM & "Roads" & clsDL.VM & "x"
        Assert.Equal("Roads", clsDL.MvField(rec, 2))
        Assert.Equal("", clsDL.MvField(rec, 4))
        Assert.Equal("", clsDL.MvField(Nothing, 1))
        ' The fields are h, 7, 3, 2024 and 05. Starting at field 3 and rejoining with "-" gives
        ' "3-2024-05".
        Assert.Equal("3-2024-05", clsDL.MvRest("h-7-3-2024-05", 3, "-"))
        ' The search ignores case and the blank after the comma, so " PlannedStart" matches at
        ' position 2. A name that is not found gives 0.
        Assert.Equal(2, clsDL.MvSearch("ReportingDate, PlannedStart", "plannedstart", ","))
        Assert.Equal(0, clsDL.MvSearch("ReportingDate", "ID", ","))
        Assert.Equal("@A,@B", clsDL.MvPrefixBy("A,B", "@", ","))
        ' Dropping the empty item and "n/a" leaves 10 and 25, so the last item is 25.
        Assert.Equal("25", clsDL.MVLastItem(clsDL.MvRemoveNoMoney("10" & clsDL.VM & "25" & clsDL.VM & "" & clsDL.VM & "n/a", ""), clsDL.VM))
    End Sub

    <Fact>
    Public Sub StrParse_fills_from_index_one_and_counts()
        ' The array starts empty. StrParse resizes it, fills it from index 1 with index 0 left
        ' unused, and returns the count, which is 0 for empty text.
        Dim a(-1) As String
        Assert.Equal(3, clsDL.StrParse(a, "12;15;20"))
        Assert.Equal("12", a(1))
        Assert.Equal("20", a(3))
        Assert.Equal(0, clsDL.StrParse(a, ""))
    End Sub

    <Fact>
    Public Sub Amounts_and_percentages()
        ' The currency prefix, the grouping comma and the trailing zero are removed. Empty text
        ' becomes "0".
        Assert.Equal("1234.5", clsDL.ProperAmount("R 1,234.50"))
        Assert.Equal("0", clsDL.ProperAmount(""))
        ' With False the amount gets grouping and two decimals. Called without that argument, the
        ' text keeps all seven decimals, as for coordinates.
        Assert.Equal("1,234.50", clsDL.MakeMoney("1234.5", False))
        Assert.Equal("0.00", clsDL.MakeMoney(Nothing, False))
        Assert.Equal("-25.7479123", clsDL.MakeMoney("-25.7479123"))
        Assert.Equal("1234.5", clsDL.ProperAmount(clsDL.MakeMoney("1234.5", False), False))
        ' 5 of 20 is 5 / 20 × 100 = 25. An empty first value gives "0" instead of a division
        ' error.
        Assert.Equal("25", clsDL.ExpenditurePercentage("20", "5", True))
        Assert.Equal("0", clsDL.ExpenditurePercentage("", "5", True))
        Assert.Equal("0.25", clsDL.Percent("25"))
        ' The tokens are evaluated in order with brackets: 150 + 25 = 175.00, and (150 / 1000) ×
        ' 100 = 15.00 with "1,000.00" accepted. An empty divisor yields 0.00.
        Assert.Equal("175.00", clsDL.MathResult(New String() {"150.00", "+", "25"}))
        Assert.Equal("15.00", clsDL.MathResult(New String() {"(", "150", "/", "1,000.00", ")", "*", "100"}))
        Assert.Equal("0.00", clsDL.MathResult(New String() {"(", "150", "/", "", ")", "*", "100"}))
    End Sub

    <Fact>
    Public Sub RAG_thresholds()
        ' Going by the portfolio page, the arguments are budget then spending. Below 100 is green,
        ' above is red, and exactly 100 is orange. For progress, actual 40 below planned 50 is red
        ' and 60 above it is green.
        Assert.Equal("green", clsDL.ExpenditureRAG(100, 80))
        Assert.Equal("red", clsDL.ExpenditureRAG(100, 120))
        Assert.Equal("orange", clsDL.ExpenditureRAG(100, 100))
        Assert.Equal("red", clsDL.ProgressRAG(40, 50))
        Assert.Equal("green", clsDL.ProgressRAG(60, 50))
    End Sub

    <Fact>
    Public Sub Generic_insert_and_update_come_from_the_class_properties()
        ' Column names are bracketed and parameters take the field names. The update also sets the
        ' key column and matches on it in WHERE.
        Assert.Equal("INSERT INTO [Jobs] ([ID],[Jobs]) VALUES (@ID,@Jobs)", clsDL.BuildInsertCommand("Jobs", "ID,Jobs", ","))
        Assert.Equal("UPDATE [Jobs] SET [ID] = @ID, [Jobs] = @Jobs WHERE [ID] = @ID", clsDL.BuildUpdateCommand("Jobs", "ID,Jobs", "ID", ","))
        Dim j As New clsJobs With {.Jobs = 7}
        ' The property name is matched regardless of case, and Jobs comes back as a Long. The
        ' ReportingDate that was never set does not read as a date.
        Assert.Equal(7L, clsDL.PropertyGet(j, "JOBS"))
        Assert.False(IsDate(clsDL.PropertyGet(j, "ReportingDate")))
    End Sub

    <Fact>
    Public Sub Settings_ignore_case_and_are_kept_apart_from_parameters()
        ' An unknown setting reads as "" rather than failing.
        Assert.Equal("", clsDL.ReadSetting("Portfolio"))
        ' A numeric value is read back as text, and the key's case is ignored.
        clsDL.SaveSetting("ID", 12)
        Assert.Equal("12", clsDL.ReadSetting("id"))
        ' Parameters are a separate store, so the same name stays empty as a setting.
        SQLCompact.SetParameter("Portfolio", "North")
        Assert.Equal("", clsDL.ReadSetting("Portfolio"))
        Assert.Equal("North", clsDL.GetParameter("portfolio"))
        clsDL.ClearSetting("id")
        Assert.Equal("", clsDL.ReadSetting("ID"))
    End Sub

    <Fact>
    Public Sub Short_date_setting_persists_for_other_threads()
        ' RegionalSettingsUpdateShortDate changes the process-wide default culture. Both values
        ' are saved here and restored in Finally so other tests are not affected.
        Dim before = CultureInfo.DefaultThreadCurrentCulture
        Dim current = Thread.CurrentThread.CurrentCulture
        Try
            clsDL.RegionalSettingsUpdateShortDate("dd/MM/yyyy")
            Dim month As Integer
            ' A new thread takes DefaultThreadCurrentCulture. Under dd/MM, "05/11/2024" is 5
            ' November, giving month 11, where M/d would give May.
            Dim t As New Thread(Sub() month = CDate("05/11/2024").Month)
            t.Start()
            t.Join()
            Assert.Equal(11, month)
        Finally
            CultureInfo.DefaultThreadCurrentCulture = before
            Thread.CurrentThread.CurrentCulture = current
        End Try
    End Sub

    <Fact>
    Public Sub OpenConnection_throws_on_a_missing_or_bad_database()
        ' The first attempt is on a missing file. The second uses a non-empty file that is not a
        ' database, unlike the empty file OpenFreshDatabase relies on.
        Assert.ThrowsAny(Of Exception)(Sub() SQLCompact.OpenConnection(DbFile, "demo_user", "", False, False))
        File.WriteAllText(DbFile, "not a database, just some text long enough to fill a header block ............")
        Assert.ThrowsAny(Of Exception)(Sub() SQLCompact.OpenConnection(DbFile, "demo_user", "", False, False))
    End Sub

    <Fact>
    Public Sub Record_lookups_on_an_empty_and_a_filled_table()
        OpenFreshDatabase()
        ' On an empty table the maximum is 0, the record does not exist and the read gives "".
        Assert.Equal(0L, SQLCompact.TableMaxValue("Decision_Type", "ID", ""))
        Assert.False(SQLCompact.RecordExists("Decision_Type", "ID", "1", "Long"))
        Assert.Equal("", SQLCompact.RecordReadToMv("Decision_Type", "ID", "1", "Description", ";", "Long"))
        ' One insert ends with a semicolon and the other does not; RunQuery accepts both.
        SQLCompact.RunQuery("insert into Decision_Type (ID, Description) values (3, 'Approve');", True)
        SQLCompact.RunQuery("insert into Decision_Type (ID, Description) values (7, 'Approve')", True)
        Assert.Equal(7L, SQLCompact.TableMaxValue("Decision_Type", "ID", ""))
        Assert.True(SQLCompact.RecordExists("Decision_Type", "ID", "7", "Long"))
        ' This looks up by the text column ("String" key type) and returns the ID of every
        ' matching row, joined by ";".
        Assert.Equal("3;7", SQLCompact.RecordReadToMv("Decision_Type", "Description", "Approve", "ID", ";", "String"))
        ' The two rows share one description, so the distinct list holds a single item.
        Assert.Equal(New String() {"Approve"}, SQLCompact.TableDistinctList("Decision_Type", "Description").ToArray)
    End Sub

    <Fact>
    Public Sub Lookup_class_saves_reads_and_deletes()
        OpenFreshDatabase()
        ' ID -1 marks a new record. Save replaces it with the stored ID, which Read then uses.
        Dim d As New clsDecisionType With {.ID = -1, .Description = "Escalate"}
        d.Save()
        Dim r As New clsDecisionType
        r.Read(d.ID.ToString)
        Assert.Equal("Escalate", r.Description)
        clsDecisionType.DeleteByID(d.ID.ToString)
        Assert.False(clsDecisionType.Exists(d.ID.ToString))
    End Sub

    <Fact>
    Public Sub Generic_save_class_saves_reads_and_deletes()
        OpenFreshDatabase()
        ' The first Save inserts. Setting IsNew False makes the second Save an update, which is
        ' why a Count of 0 after deleting that one ID shows only a single row was stored.
        Dim j As New clsJobs With {.ID = -1, .ProjectName = "Bridge", .Jobs = 40, .ReportingDate = New DateTime(2024, 3, 5)}
        j.Save()
        j.Jobs = 45
        j.IsNew = False
        j.Save()
        Dim r As New clsJobs
        r.Read(j.ID.ToString)
        Assert.Equal("Bridge", r.ProjectName)
        Assert.Equal(45L, r.Jobs)
        ' ReportingDate is nullable and comes back with the same date.
        Assert.Equal(New DateTime(2024, 3, 5), r.ReportingDate.Value)
        clsJobs.DeleteByID(j.ID.ToString)
        Assert.Equal(0, clsJobs.Count())
    End Sub

End Class
