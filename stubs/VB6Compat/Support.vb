' Stand-in for the Support module of the VB6 compatibility library
' (Microsoft.VisualBasic.Compatibility.VB6), which is not to be had here: Format, the twips/pixels
' conversions at the screen's resolution, and the item data of list and combo boxes.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support
        Private ReadOnly m_ItemData As New ConditionalWeakTable(Of Control, Dictionary(Of Integer, Integer))
        Private m_DpiX, m_DpiY As Single

        ''' <summary>
        ''' Only the expression and style are taken here. The library's Format also takes the first
        ''' day of the week and the first week of the year.
        ''' </summary>
        Public Function Format(ByVal expression As Object, Optional ByVal style As String = "") As String
            Return Strings.Format(expression, style)
        End Function

        Private Sub ReadDpi()
            If m_DpiX = 0 Then
                Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                    m_DpiX = g.DpiX
                    m_DpiY = g.DpiY
                End Using
            End If
        End Sub

        Public Function TwipsToPixelsX(ByVal x As Double) As Double
            ReadDpi()
            Return x * m_DpiX / 1440
        End Function

        Public Function TwipsToPixelsY(ByVal y As Double) As Double
            ReadDpi()
            Return y * m_DpiY / 1440
        End Function

        Public Function PixelsToTwipsX(ByVal x As Double) As Double
            ReadDpi()
            Return x * 1440 / m_DpiX
        End Function

        Public Function PixelsToTwipsY(ByVal y As Double) As Double
            ReadDpi()
            Return y * 1440 / m_DpiY
        End Function

        Public Function GetItemData(ByVal list As Control, ByVal index As Integer) As Integer
            Dim data As Integer
            m_ItemData.GetOrCreateValue(list).TryGetValue(index, data)
            Return data
        End Function

        Public Sub SetItemData(ByVal list As Control, ByVal index As Integer, ByVal itemData As Integer)
            m_ItemData.GetOrCreateValue(list)(index) = itemData
        End Sub
    End Module

End Namespace
