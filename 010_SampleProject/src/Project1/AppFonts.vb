' Keeps one shared Font per point size and bold flag, all built on the system message-box font
' family, so repeated requests for the same size and weight return the same instance. Each public
' accessor picks a size, either fixed or read from a system font, and passes it to AppFont, which
' creates a font only the first time a key is requested. Returned fonts are shared, so disposing
' one affects every holder; DisposeAllFonts releases all of them and empties the cache, and later
' requests then build fresh fonts.
Imports System.Collections.Concurrent
Imports System.Globalization
Imports System.Threading

Namespace Project1
    Module AppFonts

        ''' <summary>
        ''' Keys compare the Single size exactly, so 8.5 and 8.5000001 produce separate cached
        ''' fonts.
        ''' </summary>
        Private ReadOnly _fonts As New ConcurrentDictionary(Of (Single, Boolean), Font)

        Private Function CreateFont(size As Single, bold As Boolean) As Font
            ' The Using disposes the system font once its family has been read into the new font.
            Using baseF As Font = SystemFonts.MessageBoxFont

                If bold Then
                    Return New Font(baseF.FontFamily, size, FontStyle.Bold, GraphicsUnit.Point, 128)
                Else
                    Return New Font(baseF.FontFamily, size, FontStyle.Regular, GraphicsUnit.Point, 128)
                End If
            End Using
        End Function

        ''' <summary>
        ''' The size of a font that SystemFonts made for this call; the font itself is released.
        ''' </summary>
        Private Function SystemFontSize(f As Font) As Single
            Using f
                Return f.Size
            End Using
        End Function

        Private Function AppFont(size As Single, Optional bold As Boolean = False) As Font
            ' If two threads request a new key together, the factory can run twice, but only one
            ' font is stored and returned to both.
            Return _fonts.GetOrAdd(
                           (size, bold),
                           Function(key) CreateFont(key.Item1, key.Item2)
                       )
        End Function
        ''' <summary>
        ''' Fonts already handed out are disposed too, so callers must stop using them after this
        ''' call.
        ''' </summary>
        Public Sub DisposeAllFonts()
            ' 모든 Font 해제
            For Each f In _fonts.Values
                f.Dispose()
            Next

            ' Dictionary 비우기
            _fonts.Clear()
        End Sub
        Public Function MiddleFont(Optional bold As Boolean = False) As Font
            ' If the default font is 9 pt, this returns the same cached instance as SmallFont and
            ' MonitorFont3.
            Dim sz = SystemFontSize(SystemFonts.DefaultFont)
            Return AppFont(sz, bold)
        End Function
        Public Function MenuFont(Optional bold As Boolean = False) As Font
            Dim sz = SystemFontSize(SystemFonts.MenuFont)
            Return AppFont(sz, bold)
        End Function
        Public Function ChartFont(Optional bold As Boolean = False) As Font
            ' ChartFont, MonitorFont and MonitorFont2 all use 8.5 pt, so they share one instance
            ' per weight.
            Dim sz = 8.5F
            Return AppFont(sz, bold)
        End Function
        Public Function LargeFont(Optional bold As Boolean = False) As Font
            Dim sz = 12.0F
            Return AppFont(sz, bold)
        End Function
        Public Function SmallFont(Optional bold As Boolean = False) As Font
            Dim sz = 9.0F
            Return AppFont(sz, bold)
        End Function
        Public Function MaximumFont(Optional bold As Boolean = False) As Font
            Dim sz = 14.25F
            Return AppFont(sz, bold)
        End Function
        Public Function MinimumFont(Optional bold As Boolean = False) As Font
            Dim sz = 6.0F
            Return AppFont(sz, bold)
        End Function
        Public Function SelectFont(size As Single, Optional bold As Boolean = False) As Font
            Return AppFont(size, bold)
        End Function
        Public Function MonitorFont(Optional bold As Boolean = False) As Font
            Dim sz = 8.5F
            Return AppFont(sz, bold)
        End Function
        Public Function MonitorFont2(Optional bold As Boolean = False) As Font
            Dim sz = 8.5F
            Return AppFont(sz, bold)
        End Function
        Public Function MonitorFont3(Optional bold As Boolean = False) As Font
            Dim sz = 9.0F
            Return AppFont(sz, bold)
        End Function
        Public Function OffSet(tCulture As CultureInfo) As Single
            Dim defaultFontSize As Single = SystemFontSize(SystemFonts.DefaultFont)
            Dim menuFontSize As Single = defaultFontSize
            ' The size is read while tCulture is current, and the difference is returned, e.g. 9
            ' minus 9 gives 0.
            Thread.CurrentThread.CurrentCulture = tCulture
            Dim toffSet As Single = SystemFontSize(SystemFonts.DefaultFont)
            ' The culture is set to GLB15.culture afterwards, not to whatever culture was current
            ' before the call.
            Thread.CurrentThread.CurrentCulture = GLB15.culture

            Return toffSet - defaultFontSize
        End Function
    End Module
End Namespace
