Option Strict Off
Option Explicit On

Imports System.IO

Namespace Project1
'---------------------------------------------------------------------------
'   INI ファイル（[Section] と Key=Value の行）の読込
'---------------------------------------------------------------------------
Module IniFil

    ''' <summary>
    ''' Section の Key の値を Value に返す。ファイル・セクション・キーが無い時は DefValue。
    ''' 戻り値は Value の文字数。
    ''' </summary>
    Public Function GetInifileString(ByVal Section As String, ByVal Key As String, ByRef Value As String,
                                     ByVal FileName As String, ByVal DefValue As String) As Integer
        ' The default is set first, so a missing file, section or key returns its length.
        Value = DefValue
        If Not File.Exists(FileName) Then Return Len(Value)
        Dim inSection As Boolean = False
        For Each raw As String In File.ReadAllLines(FileName)
            Dim line As String = raw.Trim()
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                ' Section names match trimmed and case-insensitively. Any other header ends the
                ' section, and a repeated matching header starts it again.
                inSection = String.Equals(line.Substring(1, line.Length - 2).Trim(), Section, StringComparison.OrdinalIgnoreCase)
            ElseIf inSection AndAlso Not line.StartsWith(";") Then
                Dim p As Integer = line.IndexOf("="c)
                ' p > 0 rejects an empty key. The first match wins, and the value is everything
                ' after the first "=", so "a=b=c" yields "b=c".
                If p > 0 AndAlso String.Equals(line.Substring(0, p).Trim(), Key, StringComparison.OrdinalIgnoreCase) Then
                    Value = line.Substring(p + 1).Trim()
                    Exit For
                End If
            End If
        Next
        Return Len(Value)
    End Function

    ''' <summary>
    ''' Section の Key の値を整数で返す（10 進、&amp;H／0x の 16 進）。無い・数値でない時は DefValue。
    ''' </summary>
    Public Function GetInifileInt(ByVal Section As String, ByVal Key As String, ByVal FileName As String, ByVal DefValue As Integer) As Integer
        Dim s As String = ""
        GetInifileString(Section, Key, s, FileName, "")
        ' "0x1F" becomes "&H1F", which IsNumeric and Val read as 31.
        If s.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then s = "&H" & s.Substring(2)
        If s = "" OrElse Not IsNumeric(s) Then Return DefValue
        ' CInt rounds a decimal Val result to even, so "12.5" gives 12.
        Return CInt(Val(s))
    End Function

End Module
End Namespace
