' Hands out fonts in the system message box family, cached per size and bold flag so that repeated
' calls return the same shared Font, which callers should not dispose; DisposeAllFonts releases
' every cached font at once.
Imports System.Collections.Concurrent

Friend Module AppFonts
    Private ReadOnly _fonts As New ConcurrentDictionary(Of (Single, Boolean), Font)

    Private Function CreateFont(size As Single, bold As Boolean) As Font
        ' Only the family is taken from this font, so it is disposed once the new font exists.
        Using baseFont = SystemFonts.MessageBoxFont
            If bold Then
                Return New Font(baseFont.FontFamily, size, FontStyle.Bold, GraphicsUnit.Point, 128)
            Else
                Return New Font(baseFont.FontFamily, size, FontStyle.Regular, GraphicsUnit.Point, 128)
            End If
        End Using
    End Function

    Private Function AppFont(size As Single, Optional bold As Boolean = False) As Font
        Return _fonts.GetOrAdd((size, bold), Function(k) CreateFont(k.Item1, k.Item2))
    End Function

    Public Sub DisposeAllFonts()
        For Each f In _fonts.Values
            f.Dispose()
        Next
        _fonts.Clear()
    End Sub

    Public Function MiddleFont(Optional bold As Boolean = False) As Font
        Using defaultFont = SystemFonts.DefaultFont
            ' One point below the default size, so a 9pt default gives an 8pt font.
            Return AppFont(defaultFont.Size - 1, bold)
        End Using
    End Function

    Public Function TitleFont(Optional bold As Boolean = False) As Font
        Using defaultFont = SystemFonts.DefaultFont
            Return AppFont(defaultFont.Size, bold)
        End Using
    End Function

End Module
