Imports System.Data.SqlServerCe
Imports Kimmo.SQLCompact
Imports Kimmo.clsFineUI

''' <summary>
''' Keeps user records in the Users table of a SQL Server Compact database and moves them between
''' that table, instance properties, comma-separated import text and a FineUI grid. Read and
''' ReadByUserName fill the properties from one row, pull the group's permissions and clear IsNew;
''' Save then chooses INSERT or UPDATE from IsNew and ID, so a record should be read before it is
''' saved as an update. Verify builds on ReadByUserName. The shared members work per column through
''' the module helpers RecordReadToMv and TableDistinctList. ImportFile replaces every row tagged
''' with one source file by rows parsed from its text.
''' </summary>
Public Class clsUsers
    Public Property ID As Long = 0
    Public Property UserName As String = ""
    Public Property Password As String = ""
    Public Property PasswordExpiry As Nullable(Of Date)
    Public Property FirstName As String = ""
    Public Property LastName As String = ""
    Public Property FullName As String = ""
    Public Property GroupID As Long = 0
    Public Property GroupName As String = ""
    Public Property Telephone As String = ""
    Public Property EmailAddress As String = ""
    Public Property Active As String = ""
    Public Property PreviousPasswords As String = ""
    Public Property RegistrationNo As String = ""
    ''' <summary>
    ''' True from the constructor until Read or ReadByUserName loads a row; Save inserts while it is
    ''' True and updates once it is False.
    ''' </summary>
    Public Property IsNew As Boolean = False
    Public Property Permissions As String = ""
    Public Property DateFields As String = "PasswordExpiry"

    Public Sub New()
        IsNew = True
    End Sub

    ''' <summary>
    ''' Deletes one row per list entry, one statement each; the list itself is not changed. Val
    ''' turns each entry into a number, so "12" deletes ID 12 and a non-numeric entry becomes 0.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))
        Dim i As Integer
        Dim Rcd As String = ""

        For i = 0 To Records.Count - 1 Step 1
            Rcd = Records(i).ToString
            RunQuery("delete from Users where ID = " & Val(Rcd), True)

        Next
    End Sub

    Public Shared Sub DeleteByID(StrID As String)
        RunQuery("delete from Users where ID = " & Val(StrID), True)
    End Sub

    ''' <summary>
    ''' Removes the rows that ImportFile tagged with this source file name; single quotes are
    ''' doubled so a name such as O'Neil stays inside the SQL literal.
    ''' </summary>
    Public Shared Sub DeleteForFile(StrID As String)
        RunQuery("delete from [Users] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub

    ''' <summary>
    ''' Matches on the GroupName text column, not GroupID, so rows whose stored group name differs
    ''' from the current name are left alone.
    ''' </summary>
    Public Shared Sub DeleteForGroup(StrID As String)
        RunQuery("delete from [Users] where [GroupName] = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub

    ''' <summary>
    ''' Reads the single row of the aggregate query; count(ID) counts only rows with a non-null ID.
    ''' </summary>
    Public Shared Function Count() As Integer
        Dim rs As New DataSet
        Dim Records As Integer

        rs = OpenDataSet("select count(ID) as Records from [Users]")
        Records = CInt(rs.Tables(0).Rows(0).Item("Records"))
        rs.Dispose()
        Return Records
    End Function

    ''' <summary>
    ''' Any exception from the lookup is reported as False, so a lookup error and a missing ID look
    ''' the same to the caller.
    ''' </summary>
    Public Shared Function Exists(sID As String) As Boolean
        Try
            Return RecordExists("Users", "ID", sID, "Long")
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Looks the row up by the UserName column and copies it into this instance; the first row
    ''' returned is used.
    ''' </summary>
    Public Sub ReadByUserName(sID As String)

        Dim rsData As New DataSet

        rsData = RecordSeek("Users", "UserName", sID, "*", "String")
        ' When the seek returns Nothing the properties keep their previous values and IsNew is not
        ' touched, which is what Verify relies on to detect an unknown user.
        If TypeName(rsData) = "Nothing" Then
            Exit Sub
        End If
        With rsData.Tables(0).Rows(0)

            Me.ID = Val(.Item("ID").ToString)
            Me.UserName = .Item("UserName").ToString
            Me.Password = .Item("Password").ToString
            ' A DBNull column gives an empty string from ToString, so a missing expiry date ends
            ' up as Nothing rather than a date.
            If .Item("PasswordExpiry").ToString = "" Then
                Me.PasswordExpiry = Nothing
            Else
                Me.PasswordExpiry = IIf(IsDate(.Item("PasswordExpiry")), CDate(.Item("PasswordExpiry")), Nothing)
            End If
            Me.FirstName = .Item("FirstName").ToString
            Me.LastName = .Item("LastName").ToString
            Me.FullName = .Item("FullName").ToString
            Me.GroupID = Val(.Item("GroupID").ToString)
            Me.GroupName = .Item("GroupName").ToString
            Me.Telephone = .Item("Telephone").ToString
            Me.EmailAddress = .Item("EmailAddress").ToString
            Me.Active = .Item("Active").ToString
            Me.PreviousPasswords = .Item("PreviousPasswords").ToString
            Me.RegistrationNo = .Item("RegistrationNo").ToString
            ' Permissions are not stored on the user row; they are fetched from the group by
            ' GroupID after GroupID has been set two lines above.
            Me.Permissions = clsGroups.PermissionsByID(Me.GroupID.ToString)
        End With
        ' Marks the instance as loaded so that a later Save issues an UPDATE on this ID.
        Me.IsNew = False
        rsData.Dispose()
    End Sub

    ''' <summary>
    ''' Returns True only when the user exists, the stored password equals sPassword exactly, and
    ''' Active is not "N". Expects a freshly constructed instance, since an unknown user is detected
    ''' through the IsNew flag the constructor sets.
    ''' </summary>
    Public Function Verify(sUserName As String, sPassword As String) As Boolean

        Dim lngErrors As Integer = 0
        Dim lngAttempts As Integer = 0
        Dim lngLockHours As Integer = 0

        ' Loads the properties that the checks below compare against; a user that is not found
        ' leaves them at their defaults.
        ReadByUserName(sUserName)

        ' Still True only when ReadByUserName found no row.
        If Me.IsNew Then
            lngErrors += 1
        End If
        If Not Me.Password = sPassword Then
            lngErrors += 1
        End If
        ' Only the exact value "N" blocks the login; "Y", an empty string or any other value
        ' passes this check.
        If Me.Active = "N" Then
            lngErrors += 1
        End If
        ' Each failed check adds one; for example a found user with the right password but Active
        ' "N" gives 1, so the result is False.
        Return IIf(lngErrors = 0, True, False)
    End Function

    ''' <summary>
    ''' Same field mapping as ReadByUserName but keyed on ID, and it also returns early when the
    ''' result has no tables or no rows, leaving the instance unchanged and IsNew as it was.
    ''' </summary>
    Public Sub Read(sID As String)

        Dim rsData As New DataSet

        rsData = RecordSeek("Users", "ID", sID, "*", "Long")
        If rsData Is Nothing OrElse rsData.Tables.Count = 0 OrElse rsData.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        With rsData.Tables(0).Rows(0)
            Me.ID = Val(.Item("ID").ToString)
            Me.UserName = .Item("UserName").ToString
            Me.Password = .Item("Password").ToString
            If .Item("PasswordExpiry").ToString = "" Then
                Me.PasswordExpiry = Nothing
            Else
                Me.PasswordExpiry = IIf(IsDate(.Item("PasswordExpiry")), CDate(.Item("PasswordExpiry")), Nothing)
            End If
            Me.FirstName = .Item("FirstName").ToString
            Me.LastName = .Item("LastName").ToString
            Me.FullName = .Item("FullName").ToString
            Me.GroupID = Val(.Item("GroupID").ToString)
            Me.GroupName = .Item("GroupName").ToString
            Me.Telephone = .Item("Telephone").ToString
            Me.EmailAddress = .Item("EmailAddress").ToString
            Me.Active = .Item("Active").ToString
            Me.PreviousPasswords = .Item("PreviousPasswords").ToString
            Me.RegistrationNo = .Item("RegistrationNo").ToString
            Me.Permissions = clsGroups.PermissionsByID(Me.GroupID.ToString)
        End With
        Me.IsNew = False
        rsData.Dispose()
    End Sub

    ''' <summary>
    ''' The IDBy functions ask RecordReadToMv for the ID column of the Users rows where the named
    ''' column equals the value, passing ";" and a type name ("Long", "String" or "Date") that
    ''' matches the column being searched.
    ''' </summary>
    Public Shared Function IDByID(ID As Long) As String

        Return RecordReadToMv("Users", "ID", ID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByUserName(UserName As String) As String

        Return RecordReadToMv("Users", "UserName", UserName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByPassword(Password As String) As String

        Return RecordReadToMv("Users", "Password", Password.ToString, "ID", ";", "String")
    End Function

    ''' <summary>
    ''' The date is passed as text through Date.ToString, so its form follows the current culture's
    ''' date format.
    ''' </summary>
    Public Shared Function IDByPasswordExpiry(PasswordExpiry As Date) As String

        Return RecordReadToMv("Users", "PasswordExpiry", PasswordExpiry.ToString, "ID", ";", "Date")
    End Function

    Public Shared Function IDByFirstName(FirstName As String) As String

        Return RecordReadToMv("Users", "FirstName", FirstName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByLastName(LastName As String) As String

        Return RecordReadToMv("Users", "LastName", LastName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByFullName(FullName As String) As String

        Return RecordReadToMv("Users", "FullName", FullName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByGroupID(GroupID As Long) As String

        Return RecordReadToMv("Users", "GroupID", GroupID.ToString, "ID", ";", "Long")
    End Function

    Public Shared Function IDByGroupName(GroupName As String) As String

        Return RecordReadToMv("Users", "GroupName", GroupName.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByTelephone(Telephone As String) As String

        Return RecordReadToMv("Users", "Telephone", Telephone.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByEmailAddress(EmailAddress As String) As String

        Return RecordReadToMv("Users", "EmailAddress", EmailAddress.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByActive(Active As String) As String

        Return RecordReadToMv("Users", "Active", Active.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByPreviousPasswords(PreviousPasswords As String) As String

        Return RecordReadToMv("Users", "PreviousPasswords", PreviousPasswords.ToString, "ID", ";", "String")
    End Function

    Public Shared Function IDByRegistrationNo(RegistrationNo As String) As String

        Return RecordReadToMv("Users", "RegistrationNo", RegistrationNo.ToString, "ID", ";", "String")
    End Function

    ''' <summary>
    ''' String overload of IDByID; the Long overload above converts its argument and reaches the
    ''' same lookup.
    ''' </summary>
    Public Shared Function IDByID(ID As String) As String

        Return RecordReadToMv("Users", "ID", ID, "ID", ";", "Long")
    End Function

    ''' <summary>
    ''' The ByID getters read a single column for the given ID and return it as text, including
    ''' PasswordExpiryByID and GroupIDByID, which are stored as non-text columns.
    ''' </summary>
    Public Shared Function UserNameByID(ID As String) As String

        Return RecordReadToMv("Users", "ID", ID, "UserName", ";", "Long")
    End Function

    Public Shared Function PasswordByID(ID As String) As String

        Return RecordReadToMv("Users", "ID", ID, "Password", ";", "Long")
    End Function

    Public Shared Function PasswordExpiryByID(ID As String) As String

        Return RecordReadToMv("Users", "ID", ID, "PasswordExpiry", ";", "Long")
    End Function

    Public Shared Function FirstNameByID(ID As String) As String

        Return RecordReadToMv("Users", "ID", ID, "FirstName", ";", "Long")
    End Function

    Public Shared Function LastNameByID(ID As String) As String

        Return RecordReadToMv("Users", "ID", ID, "LastName", ";", "Long")
    End Function

    Public Shared Function FullNameByID(ID As String) As String

        Return RecordReadToMv("Users", "ID", ID, "FullName", ";", "Long")
    End Function

    Public Shared Function GroupIDByID(ID As String) As String

        Return RecordReadToMv("Users", "ID", ID, "GroupID", ";", "Long")
    End Function

    Public Shared Function GroupNameByID(ID As String) As String

        Return RecordReadToMv("Users", "ID", ID, "GroupName", ";", "Long")
    End Function

    Public Shared Function TelephoneByID(ID As String) As String

        Return RecordReadToMv("Users", "ID", ID, "Telephone", ";", "Long")
    End Function

    Public Shared Function EmailAddressByID(ID As String) As String

        Return RecordReadToMv("Users", "ID", ID, "EmailAddress", ";", "Long")
    End Function

    Public Shared Function ActiveByID(ID As String) As String

        Return RecordReadToMv("Users", "ID", ID, "Active", ";", "Long")
    End Function

    Public Shared Function PreviousPasswordsByID(ID As String) As String

        Return RecordReadToMv("Users", "ID", ID, "PreviousPasswords", ";", "Long")
    End Function

    Public Shared Function RegistrationNoByID(ID As String) As String

        Return RecordReadToMv("Users", "ID", ID, "RegistrationNo", ";", "Long")
    End Function

    ''' <summary>
    ''' The List functions hand the column name, a "{0}" format and the caller's options straight to
    ''' TableDistinctList, which builds the distinct-value list.
    ''' </summary>
    Public Shared Function IDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Users", "ID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function UserNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Users", "UserName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function PasswordList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Users", "Password", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function PasswordExpiryList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Users", "PasswordExpiry", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function FirstNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Users", "FirstName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function LastNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Users", "LastName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function FullNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Users", "FullName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function GroupIDList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Users", "GroupID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function GroupNameList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Users", "GroupName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function TelephoneList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Users", "Telephone", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function EmailAddressList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Users", "EmailAddress", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function ActiveList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Users", "Active", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function PreviousPasswordsList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Users", "PreviousPasswords", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    Public Shared Function RegistrationNoList(Optional bAddNone As Boolean = False, Optional bIsDate As Boolean = False, Optional FldDelim As String = ";") As List(Of String)

        Return TableDistinctList("Users", "RegistrationNo", "{0}", bAddNone, bIsDate, FldDelim)
    End Function

    ''' <summary>
    ''' Each non-blank line of FileData becomes one new Users row, with fields in the same order as
    ''' the INSERT column list and SourceFile stored on every row.
    ''' </summary>
    Public Shared Sub ImportFile(SourceFile As String, FileData As String)

        Dim lngLoop As Integer
        Dim strQuery As String
        Dim cmd As New SqlCeCommand
        Dim strRecord As String
        Dim lngID As Integer
        Dim lngLo As Integer
        Dim lngHi As Integer
        Dim strData As String
        Dim strControls() As String

        ' Earlier rows from the same source file are deleted first, so importing a file again
        ' replaces its rows instead of adding duplicates.
        RunQuery("delete from [Users] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)
        ' Lines are split on vbNewLine, so text with bare line feeds arrives as one long record.
        Dim arrRecords() As String = Split(FileData, vbNewLine)
        lngLo = LBound(arrRecords)
        lngHi = UBound(arrRecords)
        For lngLoop = lngLo To lngHi

            strRecord = arrRecords(lngLoop).Trim
            ' Lines that are empty after trimming are skipped and produce no row.
            If Not Len(strRecord) = 0 Then
                Dim arrFields() As String = Split(strRecord, ",")
                ' Padding the array to 14 elements lets short lines be read without an index
                ' error: "bob,pw" leaves elements 2 to 13 as Nothing, which the & "" below turns
                ' into empty strings. Element 13 is never read.
                ReDim Preserve arrFields(13)
                Dim UserName As String = arrFields(0).Trim
                ' Concatenating with "" turns a padded Nothing element into an empty string before
                ' Trim is called.
                Dim Password As String = (arrFields(1) & "").Trim
                Dim PasswordExpiry As String = (arrFields(2) & "").Trim
                Dim FirstName As String = (arrFields(3) & "").Trim
                Dim LastName As String = (arrFields(4) & "").Trim
                Dim FullName As String = (arrFields(5) & "").Trim
                Dim GroupID As String = (arrFields(6) & "").Trim
                Dim GroupName As String = (arrFields(7) & "").Trim
                Dim Telephone As String = (arrFields(8) & "").Trim
                Dim EmailAddress As String = (arrFields(9) & "").Trim
                Dim Active As String = (arrFields(10) & "").Trim
                Dim PreviousPasswords As String = (arrFields(11) & "").Trim
                Dim RegistrationNo As String = (arrFields(12) & "").Trim
                ' The next ID is fetched from the table for every line, after the previous line's
                ' insert has run, so with a current maximum of 7 the first two lines get 8 and 9.
                lngID = Val(TableMaxValue("Users", "ID", "") + 1)

                strQuery = "INSERT INTO Users " &
                "(ID,UserName,Password,PasswordExpiry,FirstName,LastName,FullName,GroupID,GroupName,Telephone,EmailAddress,Active,PreviousPasswords" &
                ",RegistrationNo,SourceFile) VALUES (@ID,@UserName,@Password,@PasswordExpiry,@FirstName,@LastName,@FullName,@GroupID,@GroupName,@Telephone,@EmailAddress,@Active,@PreviousPasswords" &
                ",@RegistrationNo,@SourceFile)"

                cmd = OpenCommand(strQuery)

                With cmd
                    .Parameters.Clear()
                    .Parameters.AddWithValue("@ID", lngID)
                    .Parameters.AddWithValue("@UserName", UserName)
                    .Parameters.AddWithValue("@Password", Password)
                    ' An empty expiry is stored as DBNull; a value that IsDate accepts is stored
                    ' as a Date, and any other text also becomes DBNull.
                    If Len(PasswordExpiry) = 0 Then
                        .Parameters.AddWithValue("@PasswordExpiry", DBNull.Value)
                    Else
                        .Parameters.AddWithValue("@PasswordExpiry", If(IsDate(PasswordExpiry), CObj(CDate(PasswordExpiry)), DBNull.Value))
                    End If
                    .Parameters.AddWithValue("@FirstName", FirstName)
                    .Parameters.AddWithValue("@LastName", LastName)
                    .Parameters.AddWithValue("@FullName", FullName)
                    ' Val reads leading digits only, so "12" gives 12, "12abc" gives 12 and ""
                    ' gives 0.
                    .Parameters.AddWithValue("@GroupID", Val(GroupID))
                    .Parameters.AddWithValue("@GroupName", GroupName)
                    .Parameters.AddWithValue("@Telephone", Telephone)
                    .Parameters.AddWithValue("@EmailAddress", EmailAddress)
                    .Parameters.AddWithValue("@Active", Active)
                    .Parameters.AddWithValue("@PreviousPasswords", PreviousPasswords)
                    .Parameters.AddWithValue("@RegistrationNo", RegistrationNo)
                    .Parameters.AddWithValue("@SourceFile", SourceFile)
                    .ExecuteNonQuery()
                    ' The connection is closed after every inserted line, so each iteration opens
                    ' its own command through OpenCommand.
                    Connection.Close()
                End With
                cmd.Dispose()

            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes every property except Permissions and DateFields; SourceFile is not set, so a row
    ''' inserted here has no source file and is not touched by ImportFile or DeleteForFile.
    ''' </summary>
    Public Sub Save()

        Dim strQuery As String
        Dim cmd As New SqlCeCommand
        Dim strData As String
        Dim strControls() As String

        ' ID -1 forces an insert under a new ID one above the current maximum, even on an instance
        ' that was read from the table.
        If Me.ID = -1 Then
            Me.ID = TableMaxValue("Users", "ID", "") + 1
            Me.IsNew = True
        End If
        ' A new instance whose ID was left at 0 is inserted with ID 0, because only -1 triggers
        ' the new-ID step above.
        If Me.IsNew Then
            strQuery = "INSERT INTO Users " &
            "(ID,UserName,Password,PasswordExpiry,FirstName,LastName,FullName,GroupID,GroupName,Telephone,EmailAddress,Active,PreviousPasswords" &
            ",RegistrationNo) VALUES (@ID,@UserName,@Password,@PasswordExpiry,@FirstName,@LastName,@FullName,@GroupID,@GroupName,@Telephone,@EmailAddress,@Active,@PreviousPasswords" &
            ",@RegistrationNo)"
        Else
            ' ID appears both in SET and in WHERE with the same parameter, so an update can never
            ' change a row's ID.
            strQuery = "UPDATE Users SET ID = @ID, UserName = @UserName, Password = @Password, PasswordExpiry = @PasswordExpiry, FirstName = @FirstName, LastName = @LastName, FullName = @FullName, GroupID = @GroupID, GroupName = @GroupName, Telephone = @Telephone, EmailAddress = @EmailAddress, Active = @Active, PreviousPasswords = @PreviousPasswords, RegistrationNo = @RegistrationNo WHERE ID = @ID"
        End If
        cmd = OpenCommand(strQuery)

        With cmd
            .Parameters.Clear()


            ' Val turns the Long ID into a Double, so the parameter is passed as a Double.
            .Parameters.AddWithValue("@ID", Val(Me.ID))
            .Parameters.AddWithValue("@UserName", Me.UserName)
            .Parameters.AddWithValue("@Password", Me.Password)
            ' A Nothing expiry is written as DBNull; otherwise the stored date is written.
            If Me.PasswordExpiry Is Nothing Then
                .Parameters.AddWithValue("@PasswordExpiry", DBNull.Value)
            Else
                .Parameters.AddWithValue("@PasswordExpiry", IIf(IsDate(Me.PasswordExpiry), CDate(Me.PasswordExpiry), DBNull.Value))
            End If
            .Parameters.AddWithValue("@FirstName", Me.FirstName)
            .Parameters.AddWithValue("@LastName", Me.LastName)
            .Parameters.AddWithValue("@FullName", Me.FullName)
            .Parameters.AddWithValue("@GroupID", Val(Me.GroupID))
            .Parameters.AddWithValue("@GroupName", Me.GroupName)
            .Parameters.AddWithValue("@Telephone", Me.Telephone)
            .Parameters.AddWithValue("@EmailAddress", Me.EmailAddress)
            .Parameters.AddWithValue("@Active", Me.Active)
            .Parameters.AddWithValue("@PreviousPasswords", Me.PreviousPasswords)
            .Parameters.AddWithValue("@RegistrationNo", Me.RegistrationNo)
            .ExecuteNonQuery()
            Connection.Close()
        End With

        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Rebuilds the user grid from scratch: clears it, sets its layout and columns, adds an
    ''' optional filter, orders the rows and binds the data.
    ''' </summary>
    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, SearchField As String, SearchFor As String)

        ' Columns and settings from an earlier call are cleared before the new Grid object adds
        ' its own.
        Grid.Clear(grdViews, "", "")
        With New Grid
            .TableName = "Users"
            .DataKeyNames = "ID"
            .PageSize = 21
            .AllowPaging = True
            .AllowSorting = True
            .LoadMask = False
            .Title = "Users"
            .ShowBorder = False
            .ShowHeader = False
            .EnableRowNumber = False

            .AutoHeight = True
            .AutoPostBack = False
            .EnableCheckBoxSelect = True
            .AutoWidth = True
            .EnableAlternateRowColor = True
            .EnableCollapse = True
            .EnableMouseOverColor = True
            .EnableMultiSelect = True
            .EnableViewState = False
            .EnableAjax = True
            .ColumnLines = True
            .ToolTipField = "FullName"
            ' Paging happens on the loaded rows rather than in the query, 21 rows per page.
            .IsDatabasePaging = False
            .ShowGridHeader = True
            .EnableHeaderMenu = True
            .EnableColumnHide = True

            .AddColumn("ID", "ID", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
            .AddColumn("UserName", "User Name", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
            .AddColumn("FullName", "Full Name", "{0}", "", "", True, "90", FineUI.TextAlign.Left, False)
            .AddColumn("GroupName", "Group Name", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)

            .AddColumn("Telephone", "Telephone", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
            .AddHyperLink("EmailAddress", "Email Address", "", "EmailAddress", "mailto:{0}", "_self", "100", "", "{0}", FineUI.TextAlign.Left, False)
            .AddColumn("Active", "Active", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
            ' The expiry column is shown as day/month/year; an empty expiry shows as a blank cell.
            .AddColumn("PasswordExpiry", "Expiry", "{0:dd/MM/yyyy}", "", "", False, "90", FineUI.TextAlign.Left, False)

            ' A filter is applied only when both the field name and the search text are non-empty;
            ' otherwise every user row is listed.
            If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
                ' The field name must be letters, digits or underscores only, so "FullName" is
                ' accepted while "Full Name" is rejected, and a rejected name means no filter at
                ' all.
                If System.Text.RegularExpressions.Regex.IsMatch(SearchField, "^\w+$") Then
                    ' Builds a contains match with quotes doubled: SearchField "LastName" and
                    ' SearchFor "O'Brien" give LastName like '%O''Brien%'.
                    .Filter = SearchField & " like '%" & Replace(SearchFor, "'", "''") & "%'"
                End If
            End If
            .OrderBy = "GroupName,LastName"

            ' The select command is built only after the filter and ordering are set, then
            ' Update(Nothing) loads the rows into the grid.
            .BuildSelectCommand()
            .Update(Nothing)

        End With
    End Sub


End Class
