' Keeps one shared Font for each size and bold combination, so forms reuse fonts instead of
' creating new ones. MiddleFont reads the system default size and asks AppFont, which creates a
' font through CreateFont only on the first request for that key. DisposeAllFonts disposes
' everything in the cache and empties it, so fonts handed out earlier must not be used afterwards.
Imports System.Collections.Concurrent
Imports System.Drawing.Text

''' <summary>
''' フォーム全体で共通のフォントを管理するモジュール
''' </summary>
Friend Module AppFonts

    ''' <summary>
    ''' フォントキャッシュ（サイズ×太字 をキーに保持）
    ''' </summary>
    Private ReadOnly _fonts As New ConcurrentDictionary(Of (Single, Boolean), Font)

    ''' <summary>
    ''' 指定したサイズ/太字のフォントを生成する共通処理
    ''' </summary>
    Private Function CreateFont(size As Single, bold As Boolean) As Font
        ' Only the family is taken from the message box font, which is disposed once the new font
        ' exists. Size and style come from the arguments, and the character set argument is the
        ' same in both branches.
        Using baseFont = SystemFonts.MessageBoxFont
            Return If(bold,
                      New Font(baseFont.FontFamily, size, FontStyle.Bold, GraphicsUnit.Point, 128),
                      New Font(baseFont.FontFamily, size, FontStyle.Regular, GraphicsUnit.Point, 128))
        End Using
    End Function

    ''' <summary>
    ''' アプリケーションフォント（キャッシュ付き）
    ''' </summary>
    ''' <param name="size">フォントサイズ</param>
    ''' <param name="bold">太字を指定する場合、True</param>
    ''' <returns>フォント</returns>
    Private Function AppFont(size As Single, Optional bold As Boolean = False) As Font
        ' The key is the (size, bold) tuple, so 9 regular and 9 bold are separate entries. Under
        ' concurrent first requests for one key, the factory may run more than once, and only one
        ' result is stored.
        Return _fonts.GetOrAdd((size, bold), Function(x) CreateFont(x.Item1, x.Item2))
    End Function

    ''' <summary>
    ''' キャッシュされているすべてのフォントを解放する
    ''' </summary>
    Public Sub DisposeAllFonts()
        For Each f In _fonts.Values
            f.Dispose()
        Next
        ' After clearing, a later request builds a fresh font instead of returning a disposed one.
        _fonts.Clear()
    End Sub

    ''' <summary>
    ''' アプリケーション標準フォント
    ''' </summary>
    ''' <param name="bold">太字を指定する場合、True</param>
    ''' <returns>フォント</returns>
    Public Function MiddleFont(Optional bold As Boolean = False) As Font
        ' Only the size of the default font is used, and that size together with the bold flag
        ' forms the cache key.
        Using defaultFont = SystemFonts.DefaultFont
            Return AppFont(defaultFont.Size, bold)
        End Using
    End Function

End Module
