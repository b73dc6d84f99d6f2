' Holds the monitor form's state and drawing resources, plus its construction and disposal. The
' Boolean flags, counters and arrays are set up with their starting values when the form is
' created, and the other parts of the class read and change them. The fonts, brushes, colors and
' pens are built once for the chart drawing. Option Compare Text makes string comparisons in this
' file ignore case.
Option Compare Text

Imports Project1.AppConst
Imports Project1.FrmWelvarex
Imports Project1.CommonModule
Imports Project1.FlashROM
Imports System.Drawing.Drawing2D
Imports System.Runtime.CompilerServices

Namespace Project1
Partial Friend Class FrmMonitor
    Inherits Form

    ''' <summary>
    ''' VB upper bounds are inclusive, so each of these three arrays holds 100 entries, indexed 0 to
    ''' 99.
    ''' </summary>
    Private PaintNo1(99) As Integer
    Private PaintNo2(99) As Integer
    Private PaintNo3(99) As Integer

    Private fPlay As Boolean = False                        '自動動作中フラグ
    Private ComErrFlg As Boolean = False                    'dvgPinDataに値を表示するときに無効となるフラグ
    Private fKiroku As Boolean = False
    Private fSaisei As Boolean = False
    Private fDelayMon As Boolean = False

    Private TimePlace As ePlace = ePlace.Left               '経過時間の表示
    Private TimePlayGoNo As Long = 0                        '経過時間の時間
    Private TcmdPlayIcon As eTcmdPlayIcon = eTcmdPlayIcon.Play


    Private AbsoluteEncoder As Short = 1                    '絶対値エンコーダー(1:なし)
    Private fReq_ThreadEnd As Boolean = False

    ''' <summary>
    ''' A value of -1 marks that no offline reading has happened yet.
    ''' </summary>
    Private m_GetInNo As Integer = -1 'オフライン入力読込みCounter
    Private m_GetOutNo As Integer = -1 'オフライン入力読込みCounter

    Private LoadFlg As Boolean = False

    ''' <summary>
    ''' This array holds 21 flags, indexed 0 to 20.
    ''' </summary>
    Private m_Scroll(20) As Boolean  'スクロールフラグ
    Private m_EndLogWrite As Boolean = True 'ログ書き込みを完了したか確認

    ''' <summary>
    ''' This array holds three entries, indexed 0 to 2.
    ''' </summary>
    Public g_GetPin(2) As Long

    'オシロスコープ設定
    Private m_ScaleFont As Font = AppFonts.SelectFont(12, False) 'スケールのフォント
    Private m_DataFont As Font = AppFonts.SelectFont(5, False)   'データのフォント
    Private m_PaintFont As Font = AppFonts.SelectFont(1, False)
    Private m_PointColor As Brush = Brushes.Brown
    Private m_PaintColor As Brush = Brushes.Red
    Private m_ScaleLineColor As Color = Color.Black
    Private m_DataLineColor As Color = Color.Brown
    Private m_BackColor As Color = Color.White
    ''' <summary>
    ''' Field initializers run in declaration order, so the color fields above must come first.
    ''' Changing a color field later does not update an existing pen.
    ''' </summary>
    Private m_ChartAxis_Scale As New Pen(m_ScaleLineColor, 0.5) '目盛色
    Private m_ChartAxis_Data As New Pen(m_DataLineColor, 2)   'データ色
    Private dvgPinData_ReadOnlyF As Boolean = False
    Private m_ForeColor_Blue As Color = Color.Blue
    Private m_ForeColor_Red As Color = Color.OrangeRed
    Private m_ForeColor_Window As Color = SystemColors.Window

    Private RT_PIN As Boolean = False               'リアルタイム入力動作中フラグ 
    Private m_MaxSetNo As Long = 55

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
        ' Reading My.Forms.Welvarex creates the main window's default instance if needed; this form
        ' becomes its MDI child and the main window is shown on construction.
        MdiParent = My.Forms.Panaterm
        My.Forms.Panaterm.Show()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' The components container can be Nothing when the designer created none, so it is checked
        ' before disposal.
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base Dispose runs whether Disposing is True or False.
        MyBase.Dispose(Disposing)
    End Sub

End Class
End Namespace
