' Sets up the main window. The constructor runs the designer setup first, then copies the
' separately declared menu items into index-addressed arrays, so each menu group shares one Click
' handler. It also applies the small application font to the three status labels. HyoujiWait is
' the one switch that locks or unlocks the menu form's buttons, the main menu strip and the
' toolbar together while the wait message is shown. When this window loses focus, the deactivation
' is passed on to at most one loaded child form.
Namespace Project1
''' <summary>
''' PANATERM Main Window(MainMenu,Welcome,Info,ToolBar,StatusBar表示)
''' </summary>
''' <remarks></remarks>
Partial Friend Class Panaterm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These fields are declared WithEvents, so any method with a Handles clause on them stays
    ''' bound to whatever control the field currently holds, even after it is reassigned.
    ''' </summary>
    Friend WithEvents ComRetry As System.Windows.Forms.Timer
    Friend WithEvents ToolStripButton9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PicComWaiting As System.Windows.Forms.PictureBox
    Public WithEvents ComDlgPreview As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents ToolStripButton11 As System.Windows.Forms.ToolStripButton
    Public WithEvents MnuToClipBoard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_18 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton12 As System.Windows.Forms.ToolStripButton
    Public WithEvents _MnuHyouji_7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuSeTtei_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_19 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_22 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_20 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_21 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuSeTtei_6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_23 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_24 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem16 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem17 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_25 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem18 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_26 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem19 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_27 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_28 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem20 As System.Windows.Forms.ToolStripMenuItem

    Dim exechkf As Boolean = False                       'EXEチェック
    Dim PVT_WelcomeF As Boolean = False          'ハウツー表示状態格納域
    Dim PVT_InfoF As Boolean = False                       'モータ設定確認値状態格納
    ''' <summary>
    ''' This path is relative. When it is passed to .NET file APIs, it resolves against the
    ''' process's current directory, which is not necessarily the executable's folder.
    ''' </summary>
    Dim strIniName As String = "INI\PANATERM.INI" 'PATH設定ファイル

#Region "メニュー表示変数(メニュー追加や削除がある場合、配列の長さ変更のこと）"
    ' メニュー用表示変数
    ' 一般用メニュー配列
    Public MnuHyouji(28) As ToolStripMenuItem

    '設定メニュー配列
    Public MnuSeTtei(7 - 1) As ToolStripMenuItem

    'ウィンドウメニュー配列 2008/04/04
    Dim MnuWin(3 - 1) As ToolStripMenuItem

    'ツールメニュー配列 2010/09/07
    Dim MnuTool(10 - 1) As ToolStripMenuItem

    ' 表示言語メニュー配列 2010/08/10
    Dim MnuCulture(4 - 1) As ToolStripMenuItem
#End Region
    ''' <summary>
    ''' This is the backing field for HyoujiWait. Write it only through the property, because the
    ''' setter is what enables and disables the menus; a direct write would leave the controls out
    ''' of step with the flag.
    ''' </summary>
    Private pHyoujiWait As Boolean = False  '「処理中です。お待ち下さい。」表示中フラグ

    ''' <summary>
    ''' InitializeComponent must run first, since it creates every designer item and label that the
    ''' lines below read.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' VB array bounds are upper indices, so MnuHyouji(28) has 29 slots, 0 to 28. Slots 8 and
        ' 17 get no designer item here.
        MnuHyouji(0) = _MnuHyouji_0
        MnuHyouji(1) = _MnuHyouji_1
        MnuHyouji(2) = _MnuHyouji_2
        MnuHyouji(3) = _MnuHyouji_3
        MnuHyouji(4) = _MnuHyouji_4
        MnuHyouji(5) = _MnuHyouji_5
        MnuHyouji(6) = _MnuHyouji_6
        MnuHyouji(7) = _MnuHyouji_7
        MnuHyouji(9) = _MnuHyouji_9
        MnuHyouji(10) = _MnuHyouji_10
        MnuHyouji(11) = _MnuHyouji_11
        MnuHyouji(12) = _MnuHyouji_12
        MnuHyouji(13) = _MnuHyouji_13
        MnuHyouji(14) = _MnuHyouji_14
        MnuHyouji(15) = _MnuHyouji_15
        MnuHyouji(16) = _MnuHyouji_16
        MnuHyouji(18) = _MnuHyouji_18
        MnuHyouji(19) = _MnuHyouji_19
        MnuHyouji(20) = _MnuHyouji_20
        MnuHyouji(21) = _MnuHyouji_21
        MnuHyouji(22) = _MnuHyouji_22
        MnuHyouji(23) = _MnuHyouji_23
        MnuHyouji(24) = _MnuHyouji_24
        MnuHyouji(25) = _MnuHyouji_25
        MnuHyouji(26) = _MnuHyouji_26
        MnuHyouji(27) = _MnuHyouji_27
        MnuHyouji(28) = _MnuHyouji_28
        ' Unassigned slots (8 and 17) receive a new, detached menu item with no Click handler, so
        ' code indexing the array never meets Nothing. Every assigned item is routed to the shared
        ' MnuHyouji_Click.
        For i As Integer = 0 To MnuHyouji.Length - 1
            If MnuHyouji(i) Is Nothing Then
                MnuHyouji(i) = New ToolStripMenuItem()
            Else
                AddHandler MnuHyouji(i).Click, AddressOf MnuHyouji_Click
            End If
        Next

        ' MnuSeTtei(7 - 1) has 7 slots, 0 to 6, and all of them are filled here. Unlike the
        ' MnuHyouji loop, the loop below has no Nothing check, so growing the array without
        ' assigning the new slot would throw a NullReferenceException at AddHandler.
        MnuSeTtei(0) = _MnuSeTtei_0
        MnuSeTtei(1) = _MnuSeTtei_1
        MnuSeTtei(2) = _MnuSeTtei_2
        MnuSeTtei(3) = _MnuSeTtei_3
        MnuSeTtei(4) = _MnuSeTtei_4
        MnuSeTtei(5) = _MnuSeTtei_5
        MnuSeTtei(6) = _MnuSeTtei_6
        For i As Integer = 0 To MnuSeTtei.Length - 1
            AddHandler MnuSeTtei(i).Click, AddressOf MnuSeTtei_Click
        Next

        ' The window, tool and language menus follow the same pattern with arrays of length 3, 10
        ' and 4. Each slot must be filled before its loop attaches the shared handler, for the
        ' same reason as MnuSeTtei.
        MnuWin(0) = _MnuWin_0
        MnuWin(1) = _MnuWin_1
        MnuWin(2) = _MnuWin_2
        For i As Integer = 0 To MnuWin.Length - 1
            AddHandler MnuWin(i).Click, AddressOf MnuWin_Click
        Next

        MnuTool(0) = MnuTool_0
        MnuTool(1) = MnuTool_1
        MnuTool(2) = MnuTool_2
        MnuTool(3) = MnuTool_3
        MnuTool(4) = MnuTool_4
        MnuTool(5) = MnuTool_5
        MnuTool(6) = MnuTool_6
        MnuTool(7) = MnuTool_7
        MnuTool(8) = MnuTool_8
        MnuTool(9) = MnuTool_9
        For i As Integer = 0 To MnuTool.Length - 1
            AddHandler MnuTool(i).Click, AddressOf MnuTool_Click
        Next

        MnuCulture(0) = _MnuCulture_0
        MnuCulture(1) = _MnuCulture_1
        MnuCulture(2) = _MnuCulture_2
        MnuCulture(3) = _MnuCulture_3
        For i As Integer = 0 To MnuCulture.Length - 1
            AddHandler MnuCulture(i).Click, AddressOf MnuCulture_Click
        Next

        ' This runs after InitializeComponent, so the AppFonts small font replaces whatever font
        ' the designer gave these three labels.
        LblStat.Font = AppFonts.SmallFont(False)
        lblMesText.Font = AppFonts.SmallFont(False)
        lblComStatus.Font = AppFonts.SmallFont(False)
    End Sub

    ''' <summary>
    ''' Setting True disables five controls: the menu form's CmdModel, CmdSetuZoku and CmdGo(9),
    ''' plus MainMenu1 and ToolStrip1. Setting False enables all five again. The setter never
    ''' compares against the old value, so a False assignment re-enables those controls even if
    ''' other code had disabled them for its own reasons.
    ''' </summary>
    Private Property HyoujiWait() As Boolean
        Get
            Return pHyoujiWait
        End Get
        Set(ByVal Value As Boolean)
            pHyoujiWait = Value

            If pHyoujiWait Then
                'メニューのフォーム使用不可
                FrmMenu.CmdModel.Enabled = False
                FrmMenu.CmdSetuZoku.Enabled = False
                FrmMenu.CmdGo(9).Enabled = False
                'メニューストリップ使用不可
                MainMenu1.Enabled = False
                ToolStrip1.Enabled = False
            Else
                'メニューのフォーム使用可能
                FrmMenu.CmdModel.Enabled = True
                FrmMenu.CmdSetuZoku.Enabled = True
                FrmMenu.CmdGo(9).Enabled = True
                'メニューストリップ使用可能
                MainMenu1.Enabled = True
                ToolStrip1.Enabled = True
            End If
        End Set
    End Property

    '===============================================================================
    '   機能　　：FOCUS取得解除時処理
    '===============================================================================
    Private Sub Panaterm_Deactivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        ' Only the first loaded form in this order is told. If FrmSelretia is open, FrmSelretiaSetting and
        ' FrmFitGain2 are not notified even when they are also open.
        If UTY_IsLoad("FrmSelretia") Then
            ' Each branch identifies a form by a string literal, so renaming one of these forms
            ' means changing its literal here as well.
            m_FrmSelretia.DeactivateSub()
        ElseIf UTY_IsLoad("FrmSelretiaSetting") Then
            FrmSelretiaSetting.DeactivateSub()
        ElseIf UTY_IsLoad("FrmFitGain2") Then
            FrmFitGain2.DeactivateSub()
        End If
    End Sub

#Region "PANATERM表示状態の確認用の変数"
    Private PVT_DispMonOprErrF As Boolean = False
#End Region
End Class
End Namespace
