Imports System.IO

Public Class Files
    Inherits KimmoBase

    Public Enum FileTokenType
        FileName
        JustFileName
        name
        FilenameWithExt
        FileNameWithoutExtension
        FileName_Without_Extension
        File_Name_No_Ext
        FilenameWithNoExt
        ttStripExtensionAndPath
        FullFilename
        FullNoSlash
    End Enum

    ' A part of a path whose folders are split by sep.
    Public Shared Function File_Token(ByVal path As String, Optional ByVal tokenType As FileTokenType = FileTokenType.FileName, Optional ByVal sep As String = "\", Optional ByVal b As Boolean = False) As String
        ' A null path is treated as empty, so Split gives one empty part and every token type
        ' returns "" instead of failing.
        path = If(path, "")
        Dim parts = Split(path, sep)
        ' The piece after the last separator is the name, so a path ending in sep gives an empty
        ' name: "a\b\" → "".
        Dim name = parts(parts.Length - 1)
        Select Case tokenType
            Case FileTokenType.FullFilename
                Return path
            Case FileTokenType.FullNoSlash
                ' Trim strips every character of sep from both ends, so "\a\b\" becomes "a\b".
                Return path.Trim(sep.ToCharArray)
            Case FileTokenType.FileNameWithoutExtension, FileTokenType.FileName_Without_Extension, FileTokenType.File_Name_No_Ext,
                 FileTokenType.FilenameWithNoExt, FileTokenType.ttStripExtensionAndPath
                Dim dot = name.LastIndexOf("."c)
                ' Requiring dot > 0 keeps a name that starts with its only dot whole: ".config"
                ' stays ".config", while "a.b.txt" becomes "a.b".
                Return If(dot > 0, name.Substring(0, dot), name)
            Case Else
                Return name
        End Select
    End Function

    ' Letters, digits, blanks, "-", "_" and "." are kept; any other character becomes "_".
    Public Shared Function File_CleanName(ByVal s As String) As String
        Dim chars = If(s, "").ToCharArray
        For i As Integer = 0 To chars.Length - 1
            ' Char.IsLetterOrDigit accepts letters of any script, so accented and non-Latin names
            ' pass through unchanged.
            If Not (Char.IsLetterOrDigit(chars(i)) Or chars(i) = " "c Or chars(i) = "-"c Or chars(i) = "_"c Or chars(i) = "."c) Then chars(i) = "_"c
        Next
        Return New String(chars)
    End Function

End Class
