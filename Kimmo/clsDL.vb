Imports System.Collections.Generic
Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports System.Web

''' <summary>
''' Shared page helpers: settings kept in the session, delimited multivalue strings, amount and
''' percentage text, a small arithmetic evaluator, text and date formatting, and reflection and
''' SQL-text builders for generic saves. Amounts go through ProperAmount, which reduces any text to
''' an invariant-culture number, so MakeMoney, Percent, the percentage functions and MathResult
''' accept formatted or blank input. MvField, MvRest and MvSearch number items from 1 and return ""
''' or 0 for a position out of range. The KimmoGlobals module below forwards a few of these under
''' the same names.
''' </summary>
Public Class clsDL
    Inherits KimmoBase

    ''' <summary>
    ''' VM is the default separator of MvField and the one MvRemoveNoMoney splits and joins on.
    ''' </summary>
    Public Const VM As String = ChrW(253)
    Public Const FM As String = ChrW(254)

#Region "Settings"
    Public Shared Sub SaveSetting(ByVal key As String, ByVal value As Object)
        SessionWrite("setting:" & key, value)
    End Sub

    Public Shared Function ReadSetting(ByVal key As String) As String
        Return SessionRead("setting:" & key)
    End Function

    Public Shared Sub ClearSetting(ByVal key As String)
        HttpContext.Current.Session.Remove("setting:" & LCase(key))
    End Sub

    ' A random value kept in the session. Delete confirmations carry it in their OK link, and a
    ' page runs a confirmed delete only when the link brings it back.
    Public Shared Function DeleteToken() As String
        ' Created once per session and then reused; the "N" format gives 32 hex digits with no
        ' dashes.
        If ReadSetting("deletetoken") = "" Then SaveSetting("deletetoken", Guid.NewGuid.ToString("N"))
        Return ReadSetting("deletetoken")
    End Function

    ' True for a confirmed-delete action (dc, dsc, df, dfg) whose link lacks the session's delete
    ' token; the page then runs no action.
    Public Shared Function DeleteUnconfirmed(ByVal action As String) As Boolean
        ' The semicolons around the list and the action make only whole codes match, so "d" or
        ' "fg" do not count as delete actions.
        Return InStr(";dc;dsc;df;dfg;", ";" & LCase(action) & ";") > 0 AndAlso WebSite.GetQueryValue("token") <> DeleteToken()
    End Function

    ' The short date pattern becomes the default of every thread, so later requests keep it.
    Public Shared Sub RegionalSettingsUpdateShortDate(ByVal format As String)
        ' The culture is cloned first because the current culture can be read-only, and only the
        ' copy's pattern is changed.
        Dim culture = CType(Thread.CurrentThread.CurrentCulture.Clone, CultureInfo)
        culture.DateTimeFormat.ShortDatePattern = format
        CultureInfo.DefaultThreadCurrentCulture = culture
        Thread.CurrentThread.CurrentCulture = culture
    End Sub
#End Region

#Region "Multivalues"
    Public Shared Function MvField(ByVal s As String, ByVal n As Integer, Optional ByVal delim As String = VM) As String
        Dim parts = Split(If(s, ""), delim)
        ' Positions are 1-based: MvField("a;b;c", 2, ";") gives "b", and 0 or 4 gives "".
        If n < 1 Or n > parts.Length Then Return ""
        Return parts(n - 1)
    End Function

    Public Shared Function MvRest(ByVal s As String, ByVal n As Integer, ByVal delim As String) As String
        Dim parts = Split(If(s, ""), delim)
        If n < 1 Or n > parts.Length Then Return ""
        ' Joins the n-th item and everything after it: MvRest("a;b;c", 2, ";") gives "b;c".
        Return String.Join(delim, parts, n - 1, parts.Length - n + 1)
    End Function

    Public Shared Function MvSearch(ByVal mv As String, ByVal item As String, ByVal delim As String) As Integer
        If String.IsNullOrEmpty(mv) Then Return 0
        Dim parts = Split(mv, delim)
        For i As Integer = 0 To parts.Length - 1
            ' Items are compared trimmed and ignoring case; the result is the 1-based position, or
            ' 0 when no item matches.
            If String.Equals(parts(i).Trim, If(item, "").Trim, StringComparison.OrdinalIgnoreCase) Then Return i + 1
        Next
        Return 0
    End Function

    Public Shared Function MvPrefixBy(ByVal mv As String, ByVal prefix As String, ByVal delim As String) As String
        Dim parts = Split(If(mv, ""), delim)
        For i As Integer = 0 To parts.Length - 1
            ' Items are trimmed before prefixing: " x;y" with "#" gives "#x;#y".
            parts(i) = prefix & parts(i).Trim
        Next
        Return String.Join(delim, parts)
    End Function

    Public Shared Function MvToList(ByVal s As String, ByVal delim As String) As List(Of String)
        ' An empty or null string gives an empty list, not a list with one blank item.
        If String.IsNullOrEmpty(s) Then Return New List(Of String)
        Return New List(Of String)(Split(s, delim))
    End Function

    Public Shared Function MvFromItems(ByVal delim As String, ByVal ParamArray items() As String) As String
        Return String.Join(delim, items)
    End Function

    Public Shared Function MVLastItem(ByVal mv As String, ByVal delim As String) As String
        Dim parts = Split(If(mv, ""), delim)
        Return parts(parts.Length - 1)
    End Function

    ' Keeps only the fields that hold an amount other than 0, joined by VM.
    Public Shared Function MvRemoveNoMoney(ByVal mv As String, ByVal x As String) As String
        Dim kept As New List(Of String)
        For Each part In Split(If(mv, ""), VM)
            ' Blank items and items with no digits also give "0", so they are dropped as well.
            If ProperAmount(part) <> "0" Then kept.Add(part)
        Next
        Return String.Join(VM, kept)
    End Function

    Public Shared Function ListToString(ByVal list As List(Of String), Optional ByVal delim As String = ";") As String
        Return String.Join(delim, list)
    End Function

    ' Fills arr(1) to arr(count) with the parts of s and returns count; arr(0) is unused.
    Public Shared Function StrParse(ByRef arr() As String, ByVal s As String, Optional ByVal delim As String = ";", Optional ByVal n As Integer = -1) As Integer
        Dim parts = If(String.IsNullOrEmpty(s), New String() {}, Split(s, delim))
        Dim count = parts.Length
        ' The array gets count + 1 slots so the parts can use indexes 1 to count; an empty s gives
        ' count 0.
        ReDim arr(count)
        For i As Integer = 1 To count
            arr(i) = parts(i - 1)
        Next
        Return count
    End Function
#End Region

#Region "Numbers and text"
    ' A plain number as text ("R 1,234.50" gives "1234.5"); blank or no number gives "0".
    Public Shared Function ProperAmount(ByVal s As Object, Optional ByVal b As Boolean = False) As String
        Dim text = If(s Is Nothing OrElse IsDBNull(s), "", s.ToString)
        Dim clean As New System.Text.StringBuilder
        For Each c In text
            ' Only digits, "." and "-" survive. Any other character is removed, so a string with
            ' two dots fails to parse and gives "0".
            If Char.IsDigit(c) Or c = "."c Or c = "-"c Then clean.Append(c)
        Next
        Dim d As Double
        If Not Double.TryParse(clean.ToString, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return "0"
        Return d.ToString(CultureInfo.InvariantCulture)
    End Function

    Public Shared Function MakeMoney(ByVal v As Object, Optional ByVal b As Boolean = False) As String
        ' Two decimals are always shown and up to eight more are kept: 1234.5 gives "1,234.50".
        Return Val(ProperAmount(v)).ToString("#,##0.00########", CultureInfo.InvariantCulture)
    End Function

    ' A percentage as a fraction, for "0%" cells: "25" gives "0.25".
    Public Shared Function Percent(ByVal s As Object) As String
        Return (Val(ProperAmount(s)) / 100).ToString(CultureInfo.InvariantCulture)
    End Function

    ' part / total * 100, rounded to 2 decimals; "0" when total is 0.
    Public Shared Function ExpenditurePercentage(ByVal total As Object, ByVal part As Object, ByVal b As Boolean) As String
        Dim t = Val(ProperAmount(total))
        If t = 0 Then Return "0"
        ' total 200 and part 50 give 50 / 200 * 100 = "25".
        Return Math.Round(Val(ProperAmount(part)) / t * 100, 2).ToString(CultureInfo.InvariantCulture)
    End Function

    Public Shared Function PercentageOf(ByVal total As Object, ByVal part As Object, ByVal b As Boolean) As String
        Return ExpenditurePercentage(total, part, b)
    End Function

    Public Shared Function ExpenditureRAG(ByVal budget As Double, ByVal expenditure As Double) As String
        ' Spending under budget is green, over is red, and exactly on budget is orange.
        If expenditure < budget Then Return "green"
        If expenditure > budget Then Return "red"
        Return "orange"
    End Function

    Public Shared Function ProgressRAG(ByVal actual As Double, ByVal planned As Double) As String
        ' The reverse of ExpenditureRAG: behind plan is red, ahead is green.
        If actual < planned Then Return "red"
        If actual > planned Then Return "green"
        Return "orange"
    End Function

    ' Evaluates tokens such as {"(", a, "/", b, ")", "*", "100"}; blank or formatted amounts are
    ' read through ProperAmount, and a division by 0 gives 0.
    Public Shared Function MathResult(ByVal tokens() As String) As String
        Dim pos As Integer = 0
        ' pos walks the tokens from left to right. {"(", "50", "/", "200", ")", "*", "100"} gives
        ' 0.25 * 100 = 25, which MakeMoney shows as "25.00".
        Return MakeMoney(Math.Round(MathSum(tokens, pos), 2))
    End Function

    Private Shared Function MathSum(ByVal tokens() As String, ByRef pos As Integer) As Double
        Dim result = MathProduct(tokens, pos)
        ' Handles + and - after products, so * and / bind tighter, and equal operators run left to
        ' right.
        While pos < tokens.Length AndAlso (tokens(pos) = "+" Or tokens(pos) = "-")
            Dim op = tokens(pos)
            pos += 1
            Dim r = MathProduct(tokens, pos)
            result = If(op = "+", result + r, result - r)
        End While
        Return result
    End Function

    Private Shared Function MathProduct(ByVal tokens() As String, ByRef pos As Integer) As Double
        Dim result = MathValue(tokens, pos)
        While pos < tokens.Length AndAlso (tokens(pos) = "*" Or tokens(pos) = "/")
            Dim op = tokens(pos)
            pos += 1
            Dim r = MathValue(tokens, pos)
            If op = "*" Then
                result *= r
            Else
                ' Dividing by a zero value gives 0 instead of infinity.
                result = If(r = 0, 0, result / r)
            End If
        End While
        Return result
    End Function

    Private Shared Function MathValue(ByVal tokens() As String, ByRef pos As Integer) As Double
        ' Running out of tokens counts as 0, so a trailing operator adds nothing.
        If pos >= tokens.Length Then Return 0
        If tokens(pos) = "(" Then
            pos += 1
            Dim result = MathSum(tokens, pos)
            ' A missing ")" is tolerated; the group simply runs to the end.
            If pos < tokens.Length AndAlso tokens(pos) = ")" Then pos += 1
            Return result
        End If
        pos += 1
        Return Val(ProperAmount(tokens(pos - 1)))
    End Function

    ' Upper-cases the first letter of each word and lower-cases the rest; words end at a blank or sep.
    Public Shared Function ProperCase(ByVal s As String, Optional ByVal sep As String = "\") As String
        Dim chars = If(s, "").ToCharArray
        Dim startWord = True
        For i As Integer = 0 To chars.Length - 1
            chars(i) = If(startWord, Char.ToUpper(chars(i)), Char.ToLower(chars(i)))
            ' Decided from the character just written: "ann\lee smith" gives "Ann\Lee Smith".
            startWord = Char.IsWhiteSpace(chars(i)) OrElse sep.Contains(chars(i))
        Next
        Return New String(chars)
    End Function

    ' A number of exactly len digits becomes "012 345 6789"; anything else is returned trimmed.
    Public Shared Function TelephoneMask(ByVal s As String, ByVal len As Integer) As String
        Dim digits = New String(If(s, "").Where(Function(c) Char.IsDigit(c)).ToArray)
        If digits.Length <> len Then Return If(s, "").Trim
        ' With len 10, "(012) 345-6789" becomes "012 345 6789"; the last group takes every digit
        ' after the sixth.
        Return digits.Substring(0, 3) & " " & digits.Substring(3, 3) & " " & digits.Substring(6)
    End Function

    Public Shared Function DateToDDMMYYYY(ByVal s As String) As String
        If Not IsDate(s) Then Return ""
        Return CDate(s).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
    End Function

    ' mask "R02": right-justify in width 2, filled with "0".
    Public Shared Function StrFormat(ByVal s As String, ByVal mask As String, ByVal x As String) As String
        ' mask(1) is the fill character and the rest is the width: "5" with "R02" gives "05".
        Return If(s, "").PadLeft(CInt(Val(mask.Substring(2))), mask(1))
    End Function

    ' The day number of a date in the current culture's form.
    Public Shared Function DateIconv(ByVal s As String, ByVal b As Boolean) As Integer
        ' 31 December 1967 is day 0, so 1 January 1968 gives 1.
        Return CInt((DateTime.Parse(s, CultureInfo.CurrentCulture).Date - New DateTime(1967, 12, 31)).TotalDays)
    End Function

    Public Shared Function Colors() As List(Of String)
        Return New List(Of String) From {"Black", "White", "Red", "Orange", "Yellow", "Green", "Blue", "Purple", "Brown", "Gray"}
    End Function
#End Region

#Region "Generic save"
    Public Shared Function PropertyGet(ByVal obj As Object, ByVal name As String) As Object
        ' The lookup is a public instance property, trimmed and ignoring case; an unknown name
        ' gives Nothing, not an exception.
        Dim p = obj.GetType.GetProperty(name.Trim, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        If p Is Nothing Then Return Nothing
        Return p.GetValue(obj, Nothing)
    End Function

    Public Shared Function BuildInsertCommand(ByVal table As String, ByVal fields As String, ByVal delim As String) As String
        Dim names = Split(fields, delim)
        Dim columns As New List(Of String)
        Dim values As New List(Of String)
        For Each f In names
            columns.Add("[" & f.Trim & "]")
            values.Add("@" & f.Trim)
        Next
        ' "Name;Age" on table T gives INSERT INTO [T] ([Name],[Age]) VALUES (@Name,@Age); the
        ' caller must add parameters named after the fields.
        Return "INSERT INTO [" & table & "] (" & String.Join(",", columns) & ") VALUES (" & String.Join(",", values) & ")"
    End Function

    Public Shared Function BuildUpdateCommand(ByVal table As String, ByVal fields As String, ByVal key As String, ByVal delim As String) As String
        Dim sets As New List(Of String)
        For Each f In Split(fields, delim)
            sets.Add("[" & f.Trim & "] = @" & f.Trim)
        Next
        ' The key column gets a parameter of its own name, so the caller also adds @key next to
        ' the field parameters.
        Return "UPDATE [" & table & "] SET " & String.Join(", ", sets) & " WHERE [" & key & "] = @" & key
    End Function
#End Region

End Class

' main.Master calls these bare with only Imports Kimmo.
Public Module KimmoGlobals

    Public Sub SaveSetting(ByVal key As String, ByVal value As Object)
        clsDL.SaveSetting(key, value)
    End Sub

    Public Function ReadSetting(ByVal key As String) As String
        Return clsDL.ReadSetting(key)
    End Function

    ''' <summary>
    ''' Unlike clsDL.MvField, delim has no default here and must be passed.
    ''' </summary>
    Public Function MvField(ByVal s As String, ByVal n As Integer, ByVal delim As String) As String
        Return clsDL.MvField(s, n, delim)
    End Function

    Public Sub RegionalSettingsUpdateShortDate(ByVal format As String)
        clsDL.RegionalSettingsUpdateShortDate(format)
    End Sub

End Module
