Imports System.Drawing.Imaging
Imports System.Runtime.CompilerServices
Imports System.Globalization
Imports System.IO

Namespace Project1
Module GLB15
    ''' <summary>
    ''' GetDeviceCaps reads one capability of a device context; GetScreen calls it twice on the
    ''' desktop DC to compare the desktop width with the drawing-area width.
    ''' </summary>
    Private Declare Function GetDeviceCaps Lib "gdi32.dll" (ByVal hdc As IntPtr, ByVal nIndex As Integer) As Integer
    ''' <summary>
    ''' The ratio DESKTOPHORZRES / HORZRES gives the scale between the physical desktop width and
    ''' the width this process sees. It is above 1 when the process is DPI-virtualized: 3840 / 2560
    ''' = 1.5, for example.
    ''' </summary>
    Private Const HORZRES As Integer = 8      '  描画エリアの水平解像度(ピクセル単位)            HORZRES
    Private Const DESKTOPHORZRES As Integer = 118 'デスクトップの幅(ピクセル単位)('DESKTOPHORZRES
    Public ErrorClose As Boolean = False    '異常終了検知フラグ

    ''' <summary>
    ''' Captures a rectangle of the screen and either puts it on the clipboard or saves it through
    ''' Panaterm's save dialog. When Panaterm is maximized, the rectangle is the whole window.
    ''' Otherwise it is an area of FormSize placed at FromX, FromY inside Panaterm's client region.
    ''' Returns True when the copy or save step ends, or when the dialog is cancelled. Returns False
    ''' after an error has been shown. FormSize, FromY and FromX are ByRef but only read.
    ''' </summary>
    Public Function GetScreen(ByRef FormSize As Size, ByRef FromY As Integer, ByRef FromX As Integer, ByVal WindowState As System.Windows.Forms.FormWindowState) As Boolean
        Dim PanaSize As Size
        Dim Result As Boolean
        Dim top As Integer
        Dim Left As Integer
        Dim OffsetY As Integer = 0
        Dim OffsetX As Integer = 0
        Dim con As Integer = 10
        Dim bmp As Bitmap
        Dim scrollflg As Integer = 0
        ' Static, so the filter index last chosen in the save dialog (1 BMP, 2 PNG) is kept across
        ' calls; it starts at 1.
        Static pngflg As Integer = 1 ' BMP or PNG
        Result = False
        If WindowState = FormWindowState.Maximized Then
            PanaSize = Panaterm.Size
            Left = Panaterm.Location.X
            top = Panaterm.Location.Y
        Else
            ' top skips the caption, menu and toolbar plus a margin of con (10). A negative FromY
            ' is not added to top; it is kept in OffsetY and later taken off the height.
            If FromY < 0 Then
                top = Panaterm.Location.Y + SystemInformation.CaptionHeight + Panaterm.MainMenu1.Size.Height + Panaterm.ToolStrip1.Height + con
                OffsetY = FromY
            Else
                top = Panaterm.Location.Y + FromY + SystemInformation.CaptionHeight + Panaterm.MainMenu1.Size.Height + Panaterm.ToolStrip1.Height + con
            End If
            If FromX < 0 Then
                Left = Panaterm.Location.X + con
                OffsetX = FromX
            Else
                Left = Panaterm.Location.X + FromX + con
            End If
            ' This is the space left between the area's bottom edge and Panaterm's bottom edge,
            ' and it is negative when the area overflows. Example: Y 100, Height 600, top 250,
            ' FormSize.Height 500 gives 100 + 600 - 250 - 500 = -50.
            PanaSize.Height = Panaterm.Location.Y + Panaterm.Height - top - FormSize.Height
            PanaSize.Width = Panaterm.Location.X + Panaterm.Width - Left - FormSize.Width
            ' Bit 1 marks vertical overflow and bit 2 horizontal overflow, giving cases 0 to 3
            ' below.
            If PanaSize.Height < 0 Then scrollflg = scrollflg + 1
            If PanaSize.Width < 0 Then scrollflg = scrollflg + 2
            Select Case scrollflg
                Case 0 '正常
                    PanaSize.Height = FormSize.Height
                    PanaSize.Width = FormSize.Width
                Case 1 '縦スクロール
                    ' Clips to the visible height less 5. With the -50 above this is 500 - 50 - 5
                    ' = 445.
                    PanaSize.Height = FormSize.Height + PanaSize.Height - 5
                    PanaSize.Width = FormSize.Width
                Case 2 '横スクロール
                    PanaSize.Height = FormSize.Height
                    PanaSize.Width = FormSize.Width + PanaSize.Width - 5
                Case 3 '縦横スクロール
                    ' When both directions overflow, each dimension also loses the thickness of
                    ' the other direction's scrollbar.
                    PanaSize.Height = FormSize.Height + PanaSize.Height - 5 _
                                      - SystemInformation.HorizontalScrollBarHeight
                    PanaSize.Width = FormSize.Width + PanaSize.Width - 5 _
                                     - SystemInformation.VerticalScrollBarWidth
            End Select
            ' OffsetY and OffsetX are zero or negative, so a negative FromY or FromX shrinks the
            ' captured size by that amount.
            PanaSize.Height = PanaSize.Height + OffsetY
            PanaSize.Width = PanaSize.Width + OffsetX
        End If

        ' ==================================================
        ' モニター10th(8K)対応

        Dim windowScale As Single
        windowScale = 1.0
        '使用中のモニターの解像度情報を取得する
        Using screenGraphics As Graphics = Graphics.FromHwnd(IntPtr.Zero)
            Dim desktop As IntPtr = screenGraphics.GetHdc
            ' The ratio is rounded to two decimals and stays 1.0 when the two widths match.
            windowScale = CSng(Math.Round(GetDeviceCaps(desktop, DESKTOPHORZRES) / GetDeviceCaps(desktop, HORZRES), 2))
            screenGraphics.ReleaseHdc(desktop)
        End Using

        ' Position and size are scaled into physical pixels before CopyFromScreen. At scale 1.5,
        ' Left 200 becomes 300.
        Left = CInt(Left * windowScale)
        top = CInt(top * windowScale)
        PanaSize.Height = CInt(PanaSize.Height * windowScale)
        PanaSize.Width = CInt(PanaSize.Width * windowScale)

        ' ==================================================

        bmp = New Bitmap(PanaSize.Width, PanaSize.Height, PixelFormat.Format32bppArgb)

        Dim ss As String
        ' The result is compared with the text "True"; any other value leads to the save dialog.
        ss = Glb0.GLB_CreateToClipBoard()
        Try
            Using g As Graphics = Graphics.FromImage(bmp)
                ' Copies PanaSize pixels starting at screen point (Left, top) into the bitmap's
                ' origin.
                g.CopyFromScreen(Left, top, 0, 0, PanaSize)

            End Using
            If ss = "True" Then
                ' The True argument keeps the image on the clipboard after the program exits; bmp
                ' itself is still disposed in Finally.
                Clipboard.SetDataObject(bmp, True)
            Else
                Dim Saveas As String
                ' The start folder is the one last stored under the "BMP" key, with My Pictures
                ' passed as the second argument.
                Saveas = Fil.FIL_GetDirForFilter("BMP", Environment.GetFolderPath(Environment.SpecialFolder.MyPictures))
                Panaterm.ComDlgSave.Filter = "BMP (*.bmp)|*.bmp|PNG (*.png)|*.png"
                Panaterm.ComDlgSave.InitialDirectory = Saveas
                ' The default name is the current time as a 14-digit yyyyMMddHHmmss stamp.
                Panaterm.ComDlgSave.FileName = DateTime.Now.ToString("yyyyMMddHHmmss")
                Panaterm.ComDlgSave.AddExtension = True
                Panaterm.ComDlgSave.FilterIndex = pngflg
                Panaterm.ComDlgSave.OverwritePrompt = True
                If Panaterm.ComDlgSave.ShowDialog() = DialogResult.OK Then
                    Dim Fil_Ext As String = Path.GetExtension(Panaterm.ComDlgSave.FileName).ToLower()
                    Select Case Panaterm.ComDlgSave.FilterIndex
                        Case 1
                            ' If the typed extension does not match the chosen filter, the
                            ' filter's extension is appended, so "shot.png" saved as BMP becomes
                            ' "shot.png.bmp".
                            If Fil_Ext <> ".bmp" Then
                                bmp.Save(Panaterm.ComDlgSave.FileName + ".bmp", ImageFormat.Bmp)
                            Else
                                bmp.Save(Panaterm.ComDlgSave.FileName, ImageFormat.Bmp)
                            End If
                            pngflg = 1                      'BMP
                        Case Else
                            If Fil_Ext <> ".png" Then
                                bmp.Save(Panaterm.ComDlgSave.FileName + ".png", ImageFormat.Png)
                            Else
                                bmp.Save(Panaterm.ComDlgSave.FileName, ImageFormat.Png)
                            End If
                            pngflg = 2                      'PNG
                    End Select
                    ' Stores the folder actually used so the next call starts there.
                    Saveas = Path.GetDirectoryName(Panaterm.ComDlgSave.FileName)
                    Fil.FIL_SetDirForFilter("BMP", Saveas)
                End If
            End If
            ' This is also reached when the dialog is cancelled, so True does not mean a file was
            ' written.
            Result = True
        Catch ex As Exception
            ' Any capture, clipboard or save error is shown here and the function returns False.
            MsgBox(ex.ToString)
        Finally
            If bmp IsNot Nothing Then
                bmp.Dispose()
            End If
        End Try

        Return Result
    End Function

    Public culture As CultureInfo
    Public JPNCulture As CultureInfo
    Public rm As Resources.ResourceManager
    ''' <summary>
    ''' Reports whether a form's design-time client size exceeds the primary screen's working area,
    ''' which excludes the taskbar. The resource name is PanaType's namespace, a dot and ClassName,
    ''' loaded from PanaType's assembly. Example: 1920x1100 against a 1920x1040 working area gives
    ''' True. Both parameters are ByRef but only read.
    ''' </summary>
    Public Function AutoScrolEnable(ByRef ClassName As String, ByRef PanaType As Type) As Boolean
        Dim result As Boolean
        Dim ResouceName As String
        Dim ResouceManager As Resources.ResourceManager

        Dim Screen_Width As Integer = Screen.PrimaryScreen.WorkingArea.Width
        Dim Screen_Heidht As Integer = Screen.PrimaryScreen.WorkingArea.Height

        ResouceName = PanaType.Namespace & "." & ClassName
        ResouceManager = New Resources.ResourceManager(ResouceName, PanaType.Assembly)

        Dim ClientSz As Size
        Try
            ' "$this.ClientSize" is the key under which the Windows Forms designer stores a form's
            ' own ClientSize in its resources.
            ClientSz = DirectCast(ResouceManager.GetObject("$this.ClientSize"), Size)

            If ClientSz.Width > Screen_Width Or ClientSz.Height > Screen_Heidht Then
                result = True
            Else
                result = False
            End If
        Catch ex As Exception
            result = True
        End Try

        Return result
    End Function

    Public PVT_SumPulse_back As Integer = 0
    Public StartDate As DateTime
    Public DecimalSeparator As String = "."    ' 修正追加

End Module
End Namespace
