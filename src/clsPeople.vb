' Maps rows of the People table in a SQL Server Compact database to a record object and offers
' shared helpers that read, list, delete, import and display those rows. An instance is filled by
' Read, changed through its properties and written back by Save, which chooses INSERT or UPDATE
' from IsNew and the ID = -1 sentinel. The shared lookup, list and delete methods pass table and
' column names to the SQLCompact helpers and work on the table directly, never on an instance.
' ImportFile replaces all rows tagged with one source file by parsing comma-separated lines.
' ShowGrid configures the shared FineUI Grid helper to page, sort and filter the same table.
Imports System
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Data
Imports Kimmo.SQLCompact
Imports Kimmo.ReportExtensions
Imports Kimmo.clsFineUI
Imports System.Data.SqlServerCe

Imports Microsoft.Reporting.WebForms
Public Class clsPeople

#Region "Class Fields Properties"
    ''' <summary>
    ''' Row key. It stays 0 until set, Read fills it from the ID column, and Save treats -1 as a
    ''' request for the next free value.
    ''' </summary>
    Private _ID As Long = 0
    Public Property ID() As Long
        Get
            Return _ID
        End Get
        Set(ByVal value As Long)
            _ID = value
        End Set
    End Property
    ''' <summary>
    ''' Text fields default to "" rather than Nothing, so a fresh instance saves empty strings, not
    ''' nulls.
    ''' </summary>
    Private _Title As String = ""
    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            _Title = value
        End Set
    End Property
    Private _FirstName As String = ""
    Public Property FirstName() As String
        Get
            Return _FirstName
        End Get
        Set(ByVal value As String)
            _FirstName = value
        End Set
    End Property
    Private _LastName As String = ""
    Public Property LastName() As String
        Get
            Return _LastName
        End Get
        Set(ByVal value As String)
            _LastName = value
        End Set
    End Property
    Private _Role As String = ""
    Public Property Role() As String
        Get
            Return _Role
        End Get
        Set(ByVal value As String)
            _Role = value
        End Set
    End Property
    Private _Institution As String = ""
    Public Property Institution() As String
        Get
            Return _Institution
        End Get
        Set(ByVal value As String)
            _Institution = value
        End Set
    End Property
    Private _Email As String = ""
    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal value As String)
            _Email = value
        End Set
    End Property
    Private _Telephone As String = ""
    Public Property Telephone() As String
        Get
            Return _Telephone
        End Get
        Set(ByVal value As String)
            _Telephone = value
        End Set
    End Property
    Private _MobileNo As String = ""
    Public Property MobileNo() As String
        Get
            Return _MobileNo
        End Get
        Set(ByVal value As String)
            _MobileNo = value
        End Set
    End Property
    Private _FaxNo As String = ""
    Public Property FaxNo() As String
        Get
            Return _FaxNo
        End Get
        Set(ByVal value As String)
            _FaxNo = value
        End Set
    End Property
    Private _FaceImage As String = ""
    Public Property FaceImage() As String
        Get
            Return _FaceImage
        End Get
        Set(ByVal value As String)
            _FaceImage = value
        End Set
    End Property
    Private _Website As String = ""
    Public Property Website() As String
        Get
            Return _Website
        End Get
        Set(ByVal value As String)
            _Website = value
        End Set
    End Property
    ''' <summary>
    ''' Hourly rates are held as Double. Read and ImportFile convert the stored text with Val, so
    ''' text that does not parse as a number becomes 0.
    ''' </summary>
    Private _RatePerHour As Double = 0
    Public Property RatePerHour() As Double
        Get
            Return _RatePerHour
        End Get
        Set(ByVal value As Double)
            _RatePerHour = value
        End Set
    End Property
    Private _OvertimeRatePerHour As Double = 0
    Public Property OvertimeRatePerHour() As Double
        Get
            Return _OvertimeRatePerHour
        End Get
        Set(ByVal value As Double)
            _OvertimeRatePerHour = value
        End Set
    End Property
    Private _Qualifications As String = ""
    Public Property Qualifications() As String
        Get
            Return _Qualifications
        End Get
        Set(ByVal value As String)
            _Qualifications = value
        End Set
    End Property
    Private _Skills As String = ""
    Public Property Skills() As String
        Get
            Return _Skills
        End Get
        Set(ByVal value As String)
            _Skills = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to "N" for a new instance. Read overwrites it with whatever text the column holds,
    ''' and nothing in this class checks the value.
    ''' </summary>
    Private _SendNotifications As String = "N"
    Public Property SendNotifications() As String
        Get
            Return _SendNotifications
        End Get
        Set(ByVal value As String)
            _SendNotifications = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as its own column. Nothing in this class builds it from Title, FirstName or LastName,
    ''' so it changes only when it is assigned or read.
    ''' </summary>
    Private _FullName As String = ""
    Public Property FullName() As String
        Get
            Return _FullName
        End Get
        Set(ByVal value As String)
            _FullName = value
        End Set
    End Property

    ''' <summary>
    ''' Decides between INSERT and UPDATE in Save. The constructor sets it True, and Read and a
    ''' successful Save set it False.
    ''' </summary>
    Private _IsNew As Boolean = False
    Public Property IsNew() As Boolean
        Get
            Return _IsNew
        End Get
        Set(ByVal value As Boolean)
            _IsNew = value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' A new instance starts as new, so Save on it inserts using whatever ID holds, which is 0
    ''' unless the caller changes it.
    ''' </summary>
    Public Sub New()
        IsNew = True
    End Sub
#Region "Class Shared Functions"
    ''' <summary>
    ''' Runs one delete per entry. Each string goes through Val, so "17" deletes ID 17, "17abc" also
    ''' deletes 17, and text with no leading number becomes 0. An empty list runs no query because
    ''' the loop bound is -1.
    ''' </summary>
    Public Shared Sub Delete(ByRef Records As List(Of String))
        Dim I As Integer
        Dim sID As String
        For I = 0 To Records.Count - 1
            sID = Records(I).ToString
            SQLCompact.RunQuery("delete from People where ID = " & Val(sID), True)
        Next
    End Sub
    ''' <summary>
    ''' Val reduces StrID to its leading number, or 0, so the concatenated SQL only ever carries a
    ''' number.
    ''' </summary>
    Public Shared Sub DeleteByID(ByVal StrID As String)
        SQLCompact.RunQuery("delete from People where ID = " & Val(StrID), True)
    End Sub
    ''' <summary>
    ''' Removes every row tagged with this SourceFile. Doubling single quotes keeps a name such as
    ''' O'Neil.csv inside the string literal. ImportFile runs the same statement before it reloads a
    ''' file.
    ''' </summary>
    Public Shared Sub DeleteForFile(ByVal StrID As String)
        SQLCompact.RunQuery("delete from [People] where SourceFile = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub
    ''' <summary>
    ''' Deletes by the Institution column, so a group here is the set of people whose Institution
    ''' text matches StrID exactly.
    ''' </summary>
    Public Shared Sub DeleteForGroup(ByVal StrID As String)
        SQLCompact.RunQuery("delete from [People] where [Institution] = '" & Replace(StrID, "'", "''") & "';", True)
    End Sub
    ''' <summary>
    ''' Reads the single aggregate row. count(ID) skips null IDs, and Val followed by CInt turns the
    ''' count's text into an Integer.
    ''' </summary>
    Public Shared Function Count() As Integer
        Dim ds As New DataSet
        ds = SQLCompact.OpenDataSet("select count(ID) as Records from [People]")
        Dim Records As Integer = CInt(Val(ds.Tables(0).Rows(0).Item("Records").ToString))
        ds.Dispose()
        Return Records
    End Function
    ''' <summary>
    ''' Any exception raised by RecordExists is reported as False, so a failed lookup and a missing
    ''' row look the same to the caller.
    ''' </summary>
    Public Shared Function Exists(ByVal sID As String) As Boolean
        Try
            Return SQLCompact.RecordExists("People", "ID", sID, "Long")
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Loads the first row returned for sID into this instance and marks it as existing, so a later
    ''' Save updates rather than inserts. If the first table has no rows, Rows(0) throws before any
    ''' property is assigned.
    ''' </summary>
    Public Sub Read(ByVal sID As String)
        Dim reader As New DataSet
        ' Asks for all columns ("*"), and "Long" labels ID as the type of the matched column.
        reader = SQLCompact.RecordSeek("People", "ID", sID, "*", "Long")
        With reader.Tables(0).Rows(0)
            ' Numeric columns are read as text and passed through Val, so an empty or null value
            ' becomes 0 instead of failing.
            Me.ID = Val(.Item("ID").ToString)
            Me.Title = .Item("Title").ToString
            Me.FirstName = .Item("FirstName").ToString
            Me.LastName = .Item("LastName").ToString
            Me.Role = .Item("Role").ToString
            Me.Institution = .Item("Institution").ToString
            Me.Email = .Item("Email").ToString
            Me.Telephone = .Item("Telephone").ToString
            Me.MobileNo = .Item("MobileNo").ToString
            Me.FaxNo = .Item("FaxNo").ToString
            Me.FaceImage = .Item("FaceImage").ToString
            Me.Website = .Item("Website").ToString
            Me.RatePerHour = Val(.Item("RatePerHour").ToString)
            Me.OvertimeRatePerHour = Val(.Item("OvertimeRatePerHour").ToString)
            Me.Qualifications = .Item("Qualifications").ToString
            Me.Skills = .Item("Skills").ToString
            Me.SendNotifications = .Item("SendNotifications").ToString
            Me.FullName = .Item("FullName").ToString
            Me.IsNew = False
        End With
        reader.Dispose()
    End Sub
    ''' <summary>
    ''' Each lookup below calls RecordReadToMv with the table, the column to match, the value, the
    ''' column to return, ";" and a type label. The label always follows the matched column. This
    ''' Long overload converts ID to text, while the String overload further down takes the text as
    ''' given.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As Long) As String
        Return SQLCompact.RecordReadToMv("People", "ID", ID.ToString, "ID", ";", "Long")
    End Function
    Public Shared Function IDByTitle(ByVal Title As String) As String
        Return SQLCompact.RecordReadToMv("People", "Title", Title.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByFirstName(ByVal FirstName As String) As String
        Return SQLCompact.RecordReadToMv("People", "FirstName", FirstName.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByLastName(ByVal LastName As String) As String
        Return SQLCompact.RecordReadToMv("People", "LastName", LastName.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByRole(ByVal Role As String) As String
        Return SQLCompact.RecordReadToMv("People", "Role", Role.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByInstitution(ByVal Institution As String) As String
        Return SQLCompact.RecordReadToMv("People", "Institution", Institution.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByEmail(ByVal Email As String) As String
        Return SQLCompact.RecordReadToMv("People", "Email", Email.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByTelephone(ByVal Telephone As String) As String
        Return SQLCompact.RecordReadToMv("People", "Telephone", Telephone.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByMobileNo(ByVal MobileNo As String) As String
        Return SQLCompact.RecordReadToMv("People", "MobileNo", MobileNo.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByFaxNo(ByVal FaxNo As String) As String
        Return SQLCompact.RecordReadToMv("People", "FaxNo", FaxNo.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByFaceImage(ByVal FaceImage As String) As String
        Return SQLCompact.RecordReadToMv("People", "FaceImage", FaceImage.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDByWebsite(ByVal sWebsite As String) As String
        Return SQLCompact.RecordReadToMv("People", "Website", sWebsite.ToString, "ID", ";", "String")
    End Function
    ''' <summary>
    ''' Double.ToString follows the current culture, so the text passed for matching is formatted by
    ''' that culture. For example, 12.5 may arrive as "12,5".
    ''' </summary>
    Public Shared Function IDByRatePerHour(ByVal RatePerHour As Double) As String
        Return SQLCompact.RecordReadToMv("People", "RatePerHour", RatePerHour.ToString, "ID", ";", "Double")
    End Function
    Public Shared Function IDByOvertimeRatePerHour(ByVal OvertimeRatePerHour As Double) As String
        Return SQLCompact.RecordReadToMv("People", "OvertimeRatePerHour", OvertimeRatePerHour.ToString, "ID", ";", "Double")
    End Function
    Public Shared Function IDByQualifications(ByVal Qualifications As String) As String
        Return SQLCompact.RecordReadToMv("People", "Qualifications", Qualifications.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDBySkills(ByVal Skills As String) As String
        Return SQLCompact.RecordReadToMv("People", "Skills", Skills.ToString, "ID", ";", "String")
    End Function
    Public Shared Function IDBySendNotifications(ByVal SendNotifications As String) As String
        Return SQLCompact.RecordReadToMv("People", "SendNotifications", SendNotifications.ToString, "ID", ";", "String")
    End Function
    ''' <summary>
    ''' Unlike the other lookups, this one catches every exception and returns "". That also covers
    ''' a Nothing argument, whose ToString call would throw.
    ''' </summary>
    Public Shared Function IDByFullName(ByVal FullName As String) As String
        Try
            Return SQLCompact.RecordReadToMv("People", "FullName", FullName.ToString, "ID", ";", "String")
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Takes ID as text. Callers passing a String reach this overload, and callers passing a Long
    ''' reach the one above.
    ''' </summary>
    Public Shared Function IDByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("People", "ID", ID, "ID", ";", "Long")
    End Function
    ''' <summary>
    ''' The readers from here on match on ID, so each passes "Long" whatever type the returned
    ''' column has.
    ''' </summary>
    Public Shared Function TitleByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("People", "ID", ID, "Title", ";", "Long")
    End Function
    Public Shared Function FirstNameByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("People", "ID", ID, "FirstName", ";", "Long")
    End Function
    Public Shared Function LastNameByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("People", "ID", ID, "LastName", ";", "Long")
    End Function
    Public Shared Function RoleByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("People", "ID", ID, "Role", ";", "Long")
    End Function
    Public Shared Function InstitutionByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("People", "ID", ID, "Institution", ";", "Long")
    End Function
    Public Shared Function EmailByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("People", "ID", ID, "Email", ";", "Long")
    End Function
    Public Shared Function TelephoneByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("People", "ID", ID, "Telephone", ";", "Long")
    End Function
    Public Shared Function MobileNoByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("People", "ID", ID, "MobileNo", ";", "Long")
    End Function
    Public Shared Function FaxNoByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("People", "ID", ID, "FaxNo", ";", "Long")
    End Function
    Public Shared Function FaceImageByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("People", "ID", ID, "FaceImage", ";", "Long")
    End Function
    Public Shared Function WebsiteByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("People", "ID", ID, "Website", ";", "Long")
    End Function
    ''' <summary>
    ''' Returns the rate through the same text-returning helper. "Long" describes the ID being
    ''' matched, not the Double being read.
    ''' </summary>
    Public Shared Function RatePerHourByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("People", "ID", ID, "RatePerHour", ";", "Long")
    End Function
    Public Shared Function OvertimeRatePerHourByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("People", "ID", ID, "OvertimeRatePerHour", ";", "Long")
    End Function
    Public Shared Function QualificationsByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("People", "ID", ID, "Qualifications", ";", "Long")
    End Function
    Public Shared Function SkillsByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("People", "ID", ID, "Skills", ";", "Long")
    End Function
    Public Shared Function SendNotificationsByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("People", "ID", ID, "SendNotifications", ";", "Long")
    End Function
    Public Shared Function FullNameByID(ByVal ID As String) As String
        Return SQLCompact.RecordReadToMv("People", "ID", ID, "FullName", ";", "Long")
    End Function

    ''' <summary>
    ''' Each List function wraps TableDistinctList for one People column with the fixed format
    ''' "{0}". bAddNone, bIsDate and FldDelim pass straight through and default to False, False and
    ''' ";".
    ''' </summary>
    Public Shared Function IDList(Optional ByVal bAddNone As Boolean = False,
                               Optional ByVal bIsDate As Boolean = False,
                               Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("People", "ID", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function TitleList(Optional ByVal bAddNone As Boolean = False,
                               Optional ByVal bIsDate As Boolean = False,
                               Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("People", "Title", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function FirstNameList(Optional ByVal bAddNone As Boolean = False,
                               Optional ByVal bIsDate As Boolean = False,
                               Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("People", "FirstName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function LastNameList(Optional ByVal bAddNone As Boolean = False,
                               Optional ByVal bIsDate As Boolean = False,
                               Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("People", "LastName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function RoleList(Optional ByVal bAddNone As Boolean = False,
                               Optional ByVal bIsDate As Boolean = False,
                               Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("People", "Role", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function InstitutionList(Optional ByVal bAddNone As Boolean = False,
                               Optional ByVal bIsDate As Boolean = False,
                               Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("People", "Institution", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function EmailList(Optional ByVal bAddNone As Boolean = False,
                               Optional ByVal bIsDate As Boolean = False,
                               Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("People", "Email", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function TelephoneList(Optional ByVal bAddNone As Boolean = False,
                               Optional ByVal bIsDate As Boolean = False,
                               Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("People", "Telephone", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function MobileNoList(Optional ByVal bAddNone As Boolean = False,
                               Optional ByVal bIsDate As Boolean = False,
                               Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("People", "MobileNo", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function FaxNoList(Optional ByVal bAddNone As Boolean = False,
                               Optional ByVal bIsDate As Boolean = False,
                               Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("People", "FaxNo", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function FaceImageList(Optional ByVal bAddNone As Boolean = False,
                               Optional ByVal bIsDate As Boolean = False,
                               Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("People", "FaceImage", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function WebsiteList(Optional ByVal bAddNone As Boolean = False,
                               Optional ByVal bIsDate As Boolean = False,
                               Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("People", "Website", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function RatePerHourList(Optional ByVal bAddNone As Boolean = False,
                               Optional ByVal bIsDate As Boolean = False,
                               Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("People", "RatePerHour", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function OvertimeRatePerHourList(Optional ByVal bAddNone As Boolean = False,
                               Optional ByVal bIsDate As Boolean = False,
                               Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("People", "OvertimeRatePerHour", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function QualificationsList(Optional ByVal bAddNone As Boolean = False,
                               Optional ByVal bIsDate As Boolean = False,
                               Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("People", "Qualifications", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function SkillsList(Optional ByVal bAddNone As Boolean = False,
                               Optional ByVal bIsDate As Boolean = False,
                               Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("People", "Skills", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function SendNotificationsList(Optional ByVal bAddNone As Boolean = False,
                               Optional ByVal bIsDate As Boolean = False,
                               Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("People", "SendNotifications", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    Public Shared Function FullNameList(Optional ByVal bAddNone As Boolean = False,
                               Optional ByVal bIsDate As Boolean = False,
                               Optional ByVal FldDelim As String = ";") As List(Of String)
        Return SQLCompact.TableDistinctList("People", "FullName", "{0}", bAddNone, bIsDate, FldDelim)
    End Function
    ''' <summary>
    ''' Rebuilds all People rows that came from SourceFile. Existing rows with that tag are deleted
    ''' first, so importing the same file twice leaves one copy. Each non-blank line becomes one
    ''' inserted row tagged with SourceFile.
    ''' </summary>
    Public Shared Sub ImportFile(ByVal SourceFile As String,
                                  ByVal FileData As String)

        Dim Cmd As New SqlCeCommand
        Dim Query As String
        ' Only CR+LF pairs split records, so a file that uses bare LF arrives as a single line.
        Dim Lines() As String = Split(FileData, vbCrLf)
        Dim str As String
        Dim I As Integer
        Dim NewID As Integer
        ' The delete runs before any insert. An exception part-way through therefore leaves the
        ' file's old rows gone and only the lines read so far inserted.
        RunQuery("delete from [People] where SourceFile = '" & Replace(SourceFile, "'", "''") & "';", True)
        Dim arr() As String
        For I = LBound(Lines) To UBound(Lines)
            str = Lines(I).Trim
            ' Len returns an Integer that is used as a condition. A blank or whitespace-only line
            ' gives 0 and is skipped, and any other length counts as True.
            If Len(str) Then
                ' A plain comma split with no quote handling, so a value containing a comma shifts
                ' every later field one place.
                arr = Split(str, ",")
                ' Pads or cuts the array to 18 slots (0 to 17) so short lines never index past the
                ' end. Added slots are Nothing, and Nothing & "" gives "". For "Mr,Ann", arr(0) is
                ' "Mr", arr(1) is "Ann" and arr(2) to arr(17) become empty fields. Fields beyond
                ' the eighteenth are dropped.
                ReDim Preserve arr(17)
                ' *Title *FirstName *LastName *Role *Institution *Email *Telephone *MobileNo *FaxNo *FaceImage *Website *RatePerHour *OvertimeRatePerHour *Qualifications *Skills *SendNotifications *FullName 
                Dim Title As String = arr(0).Trim.ToUpper
                ' Every field is trimmed and upper-cased, including Email, Website and FaceImage,
                ' so imported text is stored in capitals.
                Dim FirstName As String = (arr(1) & "").Trim.ToUpper
                Dim LastName As String = (arr(2) & "").Trim.ToUpper
                Dim Role As String = (arr(3) & "").Trim.ToUpper
                Dim Institution As String = (arr(4) & "").Trim.ToUpper
                Dim Email As String = (arr(5) & "").Trim.ToUpper
                Dim Telephone As String = (arr(6) & "").Trim.ToUpper
                Dim MobileNo As String = (arr(7) & "").Trim.ToUpper
                Dim FaxNo As String = (arr(8) & "").Trim.ToUpper
                Dim FaceImage As String = (arr(9) & "").Trim.ToUpper
                Dim Website As String = (arr(10) & "").Trim.ToUpper
                ' Kept as text here and converted with Val when bound. "12.50" gives 12.5 and
                ' "n/a" gives 0, and Val always reads '.' as the decimal point.
                Dim RatePerHour As String = (arr(11) & "").Trim.ToUpper
                Dim OvertimeRatePerHour As String = (arr(12) & "").Trim.ToUpper
                Dim Qualifications As String = (arr(13) & "").Trim.ToUpper
                Dim Skills As String = (arr(14) & "").Trim.ToUpper
                Dim SendNotifications As String = (arr(15) & "").Trim.ToUpper
                Dim FullName As String = (arr(16) & "").Trim.ToUpper
                ' Recomputed for every line, so each insert sees the row added just before it.
                ' With a current maximum of 41, the first line gets 42 and the next gets 43.
                NewID = Val(TableMaxValue("People", "ID", "") + 1)
                Query = "INSERT INTO People (ID,Title,FirstName,LastName,Role,Institution,Email,Telephone,MobileNo,FaxNo,FaceImage,Website,RatePerHour,OvertimeRatePerHour,Qualifications,Skills,SendNotifications,FullName,SourceFile) VALUES (@ID,@Title,@FirstName,@LastName,@Role,@Institution,@Email,@Telephone,@MobileNo,@FaxNo,@FaceImage,@Website,@RatePerHour,@OvertimeRatePerHour,@Qualifications,@Skills,@SendNotifications,@FullName,@SourceFile)"
                ' OpenCommand, TableMaxValue, RunQuery and Connection are called unqualified
                ' through the SQLCompact import. Parameters.Clear leaves the command carrying only
                ' this row's values.
                Cmd = OpenCommand(Query)
                With Cmd
                    .Parameters.Clear()
                    .Parameters.AddWithValue("@ID", NewID)
                    .Parameters.AddWithValue("@Title", Title)
                    .Parameters.AddWithValue("@FirstName", FirstName)
                    .Parameters.AddWithValue("@LastName", LastName)
                    .Parameters.AddWithValue("@Role", Role)
                    .Parameters.AddWithValue("@Institution", Institution)
                    .Parameters.AddWithValue("@Email", Email)
                    .Parameters.AddWithValue("@Telephone", Telephone)
                    .Parameters.AddWithValue("@MobileNo", MobileNo)
                    .Parameters.AddWithValue("@FaxNo", FaxNo)
                    .Parameters.AddWithValue("@FaceImage", FaceImage)
                    .Parameters.AddWithValue("@Website", Website)
                    .Parameters.AddWithValue("@RatePerHour", Val(RatePerHour))
                    .Parameters.AddWithValue("@OvertimeRatePerHour", Val(OvertimeRatePerHour))
                    .Parameters.AddWithValue("@Qualifications", Qualifications)
                    .Parameters.AddWithValue("@Skills", Skills)
                    .Parameters.AddWithValue("@SendNotifications", SendNotifications)
                    .Parameters.AddWithValue("@FullName", FullName)
                    ' SourceFile is the only column set here that Save never writes, so rows later
                    ' edited through Save keep their tag and DeleteForFile still finds them.
                    .Parameters.AddWithValue("@SourceFile", SourceFile)
                    .ExecuteNonQuery()
                    ' The shared Connection is closed after each row rather than once at the end
                    ' of the loop.
                    Connection.Close()
                End With
            End If
        Next I
    End Sub

    ''' <summary>
    ''' Writes this instance to People. ID = -1 asks for the next free ID and forces an insert;
    ''' otherwise IsNew picks INSERT or UPDATE. SourceFile is not written, so an update keeps an
    ''' imported row's tag and an insert does not supply one.
    ''' </summary>
    Public Sub Save()
        Dim Cmd As New SqlCeCommand
        Dim Query As String
        If Me.ID = -1 Then
            ' For example, with a current maximum ID of 41 the record becomes 42 and is inserted.
            Me.ID = TableMaxValue("People", "ID", "") + 1
            Me.IsNew = True
        End If
        If Me.IsNew Then
            Query = "INSERT INTO People (ID,Title,FirstName,LastName,Role,Institution,Email,Telephone,MobileNo,FaxNo,FaceImage,Website,RatePerHour,OvertimeRatePerHour,Qualifications,Skills,SendNotifications,FullName) VALUES (@ID,@Title,@FirstName,@LastName,@Role,@Institution,@Email,@Telephone,@MobileNo,@FaxNo,@FaceImage,@Website,@RatePerHour,@OvertimeRatePerHour,@Qualifications,@Skills,@SendNotifications,@FullName)"
        Else
            ' @ID appears in both SET and WHERE, so an update never changes the key. If no row has
            ' this ID, the statement changes nothing and raises no error.
            Query = "UPDATE People SET ID = @ID, Title = @Title, FirstName = @FirstName, LastName = @LastName, Role = @Role, Institution = @Institution, Email = @Email, Telephone = @Telephone, MobileNo = @MobileNo, FaxNo = @FaxNo, FaceImage = @FaceImage, Website = @Website, RatePerHour = @RatePerHour, OvertimeRatePerHour = @OvertimeRatePerHour, Qualifications = @Qualifications, Skills = @Skills, SendNotifications = @SendNotifications, FullName = @FullName WHERE ID = @ID"
        End If

        Cmd = OpenCommand(Query)
        With Cmd
            .Parameters.Clear()
            ' Val turns the Long into a Double before binding, as it does for the two rate
            ' properties.
            .Parameters.AddWithValue("@ID", Val(Me.ID))
            .Parameters.AddWithValue("@Title", Me.Title)
            .Parameters.AddWithValue("@FirstName", Me.FirstName)
            .Parameters.AddWithValue("@LastName", Me.LastName)
            .Parameters.AddWithValue("@Role", Me.Role)
            .Parameters.AddWithValue("@Institution", Me.Institution)
            .Parameters.AddWithValue("@Email", Me.Email)
            .Parameters.AddWithValue("@Telephone", Me.Telephone)
            .Parameters.AddWithValue("@MobileNo", Me.MobileNo)
            .Parameters.AddWithValue("@FaxNo", Me.FaxNo)
            .Parameters.AddWithValue("@FaceImage", Me.FaceImage)
            .Parameters.AddWithValue("@Website", Me.Website)
            .Parameters.AddWithValue("@RatePerHour", Val(Me.RatePerHour))
            .Parameters.AddWithValue("@OvertimeRatePerHour", Val(Me.OvertimeRatePerHour))
            .Parameters.AddWithValue("@Qualifications", Me.Qualifications)
            .Parameters.AddWithValue("@Skills", Me.Skills)
            .Parameters.AddWithValue("@SendNotifications", Me.SendNotifications)
            .Parameters.AddWithValue("@FullName", Me.FullName)
            .ExecuteNonQuery()
            ' Set only after ExecuteNonQuery returns. If that call throws, IsNew keeps its prior
            ' value, so a retry repeats the same statement.
            Me.IsNew = False
            Connection.Close()
        End With
        Cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Fills grdViews with the People table through the shared Grid helper. Clear comes first, then
    ''' the settings and columns, and finally BuildSelectCommand and Update load the data. The grid
    ''' shows 21 rows a page without database paging, uses check-box multi-select and shows the full
    ''' name as a tooltip.
    ''' </summary>
    Public Shared Sub ShowGrid(ByRef grdViews As FineUI.Grid, ByVal SearchField As String, ByVal SearchFor As String)
        Grid.Clear(grdViews, "", "")
        Grid.TableName = "People"
        Grid.DataKeyNames = "ID"
        Grid.PageSize = 21
        Grid.AllowPaging = True
        Grid.AllowSorting = True
        Grid.LoadMask = False
        Grid.Title = "People"
        Grid.ShowBorder = False
        Grid.ShowHeader = False
        Grid.EnableRowNumber = False
        Grid.AutoHeight = True
        Grid.AutoPostBack = False
        Grid.EnableCheckBoxSelect = True
        Grid.AutoWidth = True
        Grid.EnableAlternateRowColor = True
        Grid.EnableCollapse = True
        Grid.EnableMouseOverColor = True
        Grid.EnableMultiSelect = True
        Grid.EnableViewState = False
        Grid.EnableAjax = True
        Grid.ColumnLines = True
        Grid.ToolTipField = "FullName"

        Grid.IsDatabasePaging = False
        Grid.ShowGridHeader = True
        Grid.EnableHeaderMenu = True
        Grid.EnableColumnHide = True

        ' Only five data columns are added, ID, Title, FullName, Role and Email. The other People
        ' fields stay out of the grid, and the two helper-built column sets follow them.
        Grid.AddColumn("ID", "ID", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        Grid.AddColumn("Title", "Title", "{0}", "", "", False, "50", FineUI.TextAlign.Left, False)
        Grid.AddColumn("FullName", "Full Name", "{0}", "", "", True, "90", FineUI.TextAlign.Left, False)
        Grid.AddColumn("Role", "Role", "{0}", "", "", False, "90", FineUI.TextAlign.Left, False)
        Grid.AddEmail("Email", "Email", "90", FineUI.TextAlign.Left, False)
        Grid.AddEditCloneDelete()
        Grid.AddLikeComment()
        ' The filter applies only when both strings are non-empty. The column name is
        ' bracket-quoted and quotes in the term are doubled, so SearchField "Email" with SearchFor
        ' "o'b" gives [Email] like '%o''b%'. A % or _ typed in SearchFor still acts as a LIKE
        ' wildcard.
        If Len(SearchField) > 0 And Len(SearchFor) > 0 Then
            Grid.Filter = QuoteColumnName(SearchField) & " like '%" & Replace(SearchFor, "'", "''") & "%'"
        End If
        ' Sorts by FullName, and Institution breaks ties between equal names.
        Grid.OrderBy = "FullName,Institution"
        Grid.BuildSelectCommand()
        Grid.UseSQLCompact = True
        Grid.Update(Nothing)
    End Sub

    ''' <summary>
    ''' Wraps a column name in brackets for the filter, first removing one existing pair and
    ''' doubling any inner ]. "Role" and "[Role]" both give [Role], and "a]b" gives [a]]b]. A lone
    ''' "[" is not stripped because the check needs two characters, so it becomes [[].
    ''' </summary>
    Private Shared Function QuoteColumnName(ByVal ColumnName As String) As String
        Dim s As String = ColumnName.Trim
        If s.Length >= 2 AndAlso s.StartsWith("[") AndAlso s.EndsWith("]") Then
            s = s.Substring(1, s.Length - 2)
        End If
        Return "[" & s.Replace("]", "]]") & "]"
    End Function
#End Region
End Class
