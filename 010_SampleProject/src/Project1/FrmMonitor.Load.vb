' Sets up the monitor form when it loads. The properties combine three stop flags into one and
' work out the start plot number, the scale entry counts and the PinAssign file path.
' FrmMonitor_Load does the setup in order. It disables the main toolbar, sets help, fonts and
' timers, and decides online or offline mode. It then makes sure the shared global arrays exist
' (ArrayInitialize), builds the cell styles and the initial grids, and restores the saved speed
' and signal selections. Last, it starts the timers and a worker thread. The fonts must exist
' before SetCellColorFormat and the button font settings, and the arrays must exist before the
' grids are built.
Imports Project1.Minas6ToolComm.Minas6ToolComm
Imports Project1.Glb0
Imports Project1.GLB15
Imports Project1.GLB41
Imports Project1.GLB42
Imports Project1.GLB43
Imports Project1.uty
Imports Project1.com
Imports Project1.FileComm
Imports Project1.Clb
Imports Microsoft.VisualBasic.VBMath
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports Gantry

Namespace Project1
Partial Class FrmMonitor
    Inherits System.Windows.Forms.Form

#Region "変数定義"
    ' ***** ローカル変数定義 *****

    '再生中にカウントするカウンター

    ' スレッド終了リクエスト

    '停止指示フラグ（参照、変更）

    ' モニタモード

    '過去データ格納用

    '実機接続 or エミュレーター動作の切替えフラグ


#End Region

#Region "プロパティ"

    ''' <summary>
    ''' Combines the three stop flags. Reading gives True when any one of GetDateStopFlg,
    ''' PinSetStopFlg or PlaySetStopFlg is True. Writing sets all three to the same value.
    ''' </summary>
    Private Property StopFlg() As Boolean
        Get
            Dim str As Boolean
            If GetDateStopFlg = True Then
                str = True
            ElseIf PinSetStopFlg = True Then
                str = True
            ElseIf PlaySetStopFlg = True Then
                str = True
            Else
                str = False
            End If

            ' Inside a Get, assigning to the property name sets the value the Get returns.
            StopFlg = str
        End Get
        Set(ByVal value As Boolean)
            GetDateStopFlg = value
            PinSetStopFlg = value
            PlaySetStopFlg = value
        End Set
    End Property

    ''' <summary>
    ''' Start plot number for the current mode. While TcmdStart is checked it is m_RecPage *
    ''' m_MaxPageCount, so page 2 with 500 per page gives 1000. Otherwise, while fSaisei is set, it
    ''' is m_SaiseiCsvPlotNo plus TimePlayGoNo. In every other case it is 0.
    ''' </summary>
    Private ReadOnly Property m_StartPlotNo() As Long
        Get
            If TcmdStart.Checked Then
                m_StartPlotNo = m_RecPage * m_MaxPageCount
            ElseIf fSaisei Then
                m_StartPlotNo = m_SaiseiCsvPlotNo + TimePlayGoNo
            Else
                m_StartPlotNo = 0
            End If

        End Get
    End Property
    ''' <summary>
    ''' 指令Scaleの件数
    ''' </summary>
    Private ReadOnly Property m_MoTorCount() As Integer
        Get
            ' The count is the highest display order plus one, so a highest display order of 4
            ' gives 5 entries. The other count properties follow the same rule with their own
            ' keys.
            Return GLB_GetScaleSelectionMaxDispOrder(m_MoTorKey) + 1
        End Get
    End Property

    ''' <summary>
    ''' ピン電圧Scaleの件数
    ''' </summary>
    Private ReadOnly Property m_PinVoltageCount() As Integer
        Get
            Return GLB_GetScaleSelectionMaxDispOrder(m_PinVoltageKey) + 1
        End Get
    End Property

    ''' <summary>
    ''' その他Scaleの件数
    ''' </summary>
    Private ReadOnly Property m_EtcCount() As Integer
        Get
            Return GLB_GetScaleSelectionMaxDispOrder(m_EtcKey) + 1
        End Get
    End Property

    ''' <summary>
    ''' エンコーダScaleの件数
    ''' </summary>
    Private ReadOnly Property m_EnkodaCount() As Integer
        Get
            Return GLB_GetScaleSelectionMaxDispOrder(m_EnkodaKey) + 1
        End Get
    End Property

    ''' <summary>
    ''' コマンドScaleの件数
    ''' </summary>
    Private ReadOnly Property m_CommandmentCount() As Integer
        Get
            Return GLB_GetScaleSelectionMaxDispOrder(m_CommandmentKey) + 1
        End Get
    End Property
    ''' <summary>
    ''' 指令Scaleの件数
    ''' </summary>
    Private ReadOnly Property m_ExtMoTorCount() As Integer
        Get
            ' Uses the Ext scale lookup with the same key as m_MoTorCount, so the normal count and
            ' the Ext count for one key can differ.
            Return GLB_GetExtScaleSelectionMaxDispOrder(m_MoTorKey) + 1
        End Get
    End Property

    ''' <summary>
    ''' エンコーダScaleの件数
    ''' </summary>
    Private ReadOnly Property m_ExtEnkodaCount() As Integer
        Get
            Return GLB_GetExtScaleSelectionMaxDispOrder(m_EnkodaKey) + 1
        End Get
    End Property

    ''' <summary>
    ''' コマンドScaleの件数
    ''' </summary>
    Private ReadOnly Property m_ExtCommandmentCount() As Integer
        Get
            Return GLB_GetExtScaleSelectionMaxDispOrder(m_CommandmentKey) + 1
        End Get
    End Property

    ''' <summary>
    ''' PinAssignファイル名
    ''' </summary>
    Private ReadOnly Property m_PinFileName() As String
        Get
            ' Worked out again on every read. GLB_GetDefFilePath is asked for the PinAssign
            ' definition file with its flag set to False.
            Dim w_Ret As String
            Dim w_Info_File As DefFilePrm
            w_Info_File = DefFilePrm.PinAssign
            w_Ret = GLB_GetDefFilePath(w_Info_File, False)
            m_PinFileName = w_Ret
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Builds the cell styles the grids use. It reads m_ItemFont and m_ItemFont2, so it must run
    ''' after FrmMonitor_Load has created those fonts; otherwise the styles get no font.
    ''' </summary>
    Private Sub SetCellColorFormat()
        ' カラー設定
        Dim w_BackGroundColor As Color = Color.MistyRose
        Dim w_BackGroundColor2 As Color = Color.OrangeRed
        Dim w_BackGroundColor3 As Color = SystemColors.Window
        Dim w_BackGroundColor4 As Color = SystemColors.Control
        Dim w_ForeColor As Color = Color.Black
        Dim w_ForeColor2 As Color = SystemColors.ControlText
        Dim w_ForeColor3 As Color = SystemColors.WindowText

        'データグリッドビュー設定
        'セル設定

        'デフォルト設定
        m_DefaultCellStyle = New DataGridViewCellStyle()
        m_DefaultCellStyle.Font = m_ItemFont
        ' A selected default cell is drawn in the Window system color with control text, not in
        ' the usual highlight colors.
        m_DefaultCellStyle.SelectionBackColor = w_BackGroundColor3
        m_DefaultCellStyle.SelectionForeColor = w_ForeColor2
        m_DefaultCellStyle.ForeColor = Me.ForeColor
        m_DefaultCellStyle.BackColor = Me.BackColor

        m_DefaultCellStyle2 = New DataGridViewCellStyle()
        m_DefaultCellStyle2.Font = m_ItemFont2
        m_DefaultCellStyle2.SelectionBackColor = w_BackGroundColor3
        m_DefaultCellStyle2.SelectionForeColor = w_ForeColor2
        m_DefaultCellStyle2.ForeColor = Me.ForeColor
        m_DefaultCellStyle2.BackColor = Me.BackColor

        ' Both header styles are centered and wrap their text; they differ only in font
        ' (m_ItemFont or m_ItemFont2).
        m_ColumnHeadersStyle = New DataGridViewCellStyle()
        m_ColumnHeadersStyle.Font = m_ItemFont
        m_ColumnHeadersStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        m_ColumnHeadersStyle.WrapMode = DataGridViewTriState.True
        m_ColumnHeadersStyle.BackColor = w_BackGroundColor4
        m_ColumnHeadersStyle.ForeColor = w_ForeColor3

        m_ColumnHeadersStyle2 = New DataGridViewCellStyle()
        m_ColumnHeadersStyle2.Font = m_ItemFont2
        m_ColumnHeadersStyle2.Alignment = DataGridViewContentAlignment.MiddleCenter
        m_ColumnHeadersStyle2.WrapMode = DataGridViewTriState.True
        m_ColumnHeadersStyle2.BackColor = w_BackGroundColor4
        m_ColumnHeadersStyle2.ForeColor = w_ForeColor3

        '指定背景色
        m_CellStyle_Rose = New DataGridViewCellStyle()
        m_CellStyle_Rose.BackColor = w_BackGroundColor
        m_CellStyle_Rose.ForeColor = w_ForeColor
        m_CellStyle_Rose.SelectionBackColor = w_BackGroundColor
        m_CellStyle_Rose.SelectionForeColor = w_ForeColor

        m_CellStyle_Red = New DataGridViewCellStyle()
        m_CellStyle_Red.BackColor = w_BackGroundColor2
        m_CellStyle_Red.ForeColor = w_ForeColor
        m_CellStyle_Red.SelectionBackColor = w_BackGroundColor2
        m_CellStyle_Red.SelectionForeColor = w_ForeColor

        m_CellStyle_Control = New DataGridViewCellStyle()
        m_CellStyle_Control.BackColor = w_BackGroundColor4
        m_CellStyle_Control.ForeColor = w_ForeColor2
        m_CellStyle_Control.SelectionBackColor = w_BackGroundColor4
        m_CellStyle_Control.SelectionForeColor = w_ForeColor2

        ' 列ヘッダー デフォルトのセルスタイル
        ColumnHeaderDefaultCellStyle = New DataGridViewCellStyle()
        ColumnHeaderDefaultCellStyle.BackColor = SystemColors.Control
        ColumnHeaderDefaultCellStyle.ForeColor = SystemColors.ControlText
        ColumnHeaderDefaultCellStyle.SelectionBackColor = SystemColors.Control
        ColumnHeaderDefaultCellStyle.SelectionForeColor = SystemColors.ControlText
    End Sub

    ''' <summary>
    ''' Load handler. Each step depends on state set by the steps before it, so keep the order when
    ''' making changes.
    ''' </summary>
    Private Sub FrmMonitor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The main window toolbar stays disabled until setup finishes at the end of this handler.
        Panaterm.ToolStrip1.Enabled = False

        ' 位置設定
        StartPosition = FormStartPosition.Manual
        Location = New Point(0, 0)

        Icon = rm.GetObject("IcoPANATERM")

        ' ヘルプファイル設定
        Dim helpfilePath As String
        ' The help path is the language prefix from the resources plus "Monitor.pdf" under the
        ' help folder of the application path. Help is turned on only if that file exists, and the
        ' namespace is cleared otherwise.
        helpfilePath = "help\" & rm.GetString("defFileLanguage").ToString & "Monitor.pdf"
        helpfilePath = UTY_AppFullPath(helpfilePath)
        If File.Exists(helpfilePath) Then
            Me.HelpProvider1.HelpNamespace = helpfilePath
            Me.HelpProvider1.SetShowHelp(Me, True)
        Else
            Me.HelpProvider1.HelpNamespace = ""
            Me.HelpProvider1.SetShowHelp(Me, False)
        End If
        ' 取説設定
        If File.Exists(UTY_AppDataFullPath("ini\def\" & GLB_GetInfoFilePath(Glb0.InfoFile.Monitor, True))) Then
            TcmdInfo.Enabled = True
            MnuMoniHelp.Enabled = True
        Else
            TcmdInfo.Enabled = False
            MnuMoniHelp.Enabled = False
        End If

        picgraph = Picture1.CreateGraphics()

        m_NotDefined = rm.GetString("FrmMonitor_FrmMonitor_NotDefined").ToString

        ' The three fonts are built from the configured monitor font names and sizes, with GDI
        ' character set 128. They must be created before SetCellColorFormat and the button font
        ' settings below.
        m_ItemFont = New Font(AppFonts.MonitorFont(False).Name, AppFonts.MonitorFont(False).Size, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        m_ItemFont2 = New Font(AppFonts.MonitorFont2(False).Name, AppFonts.MonitorFont2(False).Size, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        m_ItemFont3 = New Font(AppFonts.MonitorFont3(False).Name, AppFonts.MonitorFont3(False).Size, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))

        Me.Font = AppFonts.SmallFont(False)
        Me.ToolStrip1.Font = AppFonts.MiddleFont(False)
        Me.TcmdMode.Font = AppFonts.MiddleFont(True)
        Me.lblHedAmp.Font = AppFonts.LargeFont(True)
        Me.TcmbSpeed.Font = AppFonts.LargeFont(False)
        Me.dtpTime.Font = AppFonts.SelectFont(9.75!, False)
        Me.lblTime.Font = AppFonts.SelectFont(9.75!, False)

        ' All timers are stopped during setup; only tmrGetDate and tmrPinSet are turned on again
        ' at the end, and only when CheckOnline allows it.
        tmrGetDate.Enabled = False
        tmrPinSet.Enabled = False
        tmrPlaySet.Enabled = False

        tmrScrCap.Enabled = False
        tmrFrmClose.Enabled = False

        m_ResetFlg = True
        ScrollFlg = False
        RePlayFlg = False
        ListSetFlg = True

        ' Setting StopFlg sets all three stop flags to True for the rest of setup; they are
        ' cleared again after the toolbar is set.
        StopFlg = True
        RT_PIN = LoadF.Monitor

        '無ければ新規生成
        ArrayInitialize()

        ' 自由項目のカスタマイズ値を取得
        CSV_GetMonData(m_UsrFileName)

        m_InOut = ""
        CmdMode.Text = GetCmdModeText()

        ' PTM of 0 means offline mode. Offline, fCmdStop is set and amplifier values are read with
        ' GetAmpValue after GetAmpData.
        If PTM = 0 Then
            fOnline = False
        Else
            fOnline = True
        End If

        If fOnline Then
            fCmdStop = False
        Else
            fCmdStop = True
        End If

        ' With fSafetyDisp the safety display starts in hex mode; without it, TabPage7 is removed
        ' from the tab control.
        If fSafetyDisp = True Then SafetyDispMode = sDispMode.Hex Else tcInpData.TabPages.Remove(TabPage7)

        'Amplifier情報を読込
        ChkMatchFrameType(GLB_KiSyuMei, MatchFrameCtrl.Monitor)

        GetAmpData()
        If Not fOnline Then
            GetAmpValue()
        End If

        ' The control mode comes from the first amplifier entry, and UpdCaption uses it later to
        ' pick the title suffix.
        g_Mode = GLB_Amplifier(0).Value

        fzPressEnable = fPressEnable
        CheckExtMonitor()

        fzDispExtMonitor = fDispExtMonitor

        ' GridStartFlg stays 0 while the grids are built and is set to 1 once the toolbar is
        ' ready.
        GridStartFlg = 0
        ' グリッド Cell色設定
        SetCellColorFormat()

        '　初期Gridデータ作成
        If RT_PIN Then
            ' Both branches call the same grid builders and differ only in the RT_PIN value they
            ' pass, which was set from LoadF.Monitor. GetGridPinData gets True as its second
            ' argument in both branches.
            GetGridDIData(True)    '指令入力信号
            GetGridAIData(True)    'アナログ指令データ
            GetGridAmpPIData(True) '内部位置制御データ
            GetGridAmpDOData(True) '制御ステータス
            GetGridAmpEtcData(True)
            GetGridDOData(True)      '信号出力モニタ
            GetGridLIData(True)      'ＬＥＤ入力データ
            GetGridLOData(True)      'ＬＥＤ出力データ
            GetGridMotorData(True)   'モーター内部データ
            GetGridPinData(True, True) '指令データ
        Else
            GetGridDIData(False)    '指令入力信号
            GetGridAIData(False)    'アナログ指令データ
            GetGridAmpPIData(False) '内部位置制御データ
            GetGridAmpDOData(False) '制御ステータス
            GetGridAmpEtcData(False)
            GetGridDOData(False)      '信号出力モニタ
            GetGridLIData(False)      'ＬＥＤ入力データ
            GetGridLOData(False)      'ＬＥＤ出力データ
            GetGridMotorData(False)   'モーター内部データ
            GetGridPinData(False, True) '指令データ
        End If

        ' STスルー状態
        GetInformationByte(False)

        LoadFlg = True

        'ボタンフォント設定
        CmdReset.Font = m_ItemFont3
        CmdMode.Font = m_ItemFont3
        CmdMultiRotationClear.Font = m_ItemFont3
        CmdWarningClear.Font = m_ItemFont3
        CmdZphaseShift.Font = m_ItemFont3
        CmdHomeOffset.Font = m_ItemFont3

        '再生間隔コンボボックス
        TcmdStart.Checked = False
        ' Fills the speed combo with LoadCmb list 0 and selects the first item as a default; the
        ' saved speed is restored further down.
        TcmbSpeed.Items.Clear()
        LoadCmb(TcmbSpeed, 0)

        TcmbSpeed.SelectedIndex = 0

        'ツールバーの設定
        TcmdStart.CheckOnClick = True
        ' Start and Play toggle when clicked; Rewind, Forward and Stop act as push buttons. Stop
        ' starts disabled.
        TcmdRewsind.CheckOnClick = False
        TcmdPlay.CheckOnClick = True
        TcmdForward.CheckOnClick = False
        TcmdStop.CheckOnClick = False

        TcmdStart.Enabled = True

        TcmdRewsind.Enabled = True
        TcmdPlay.Enabled = True
        TcmdForward.Enabled = True

        TcmdStop.Enabled = False

        ' 字色設定：通常時
        TcmdStart.ForeColor = m_ForeColor_Red
        TcmdRewsind.ForeColor = m_ForeColor_Blue
        TcmdPlay.ForeColor = m_ForeColor_Blue
        TcmdForward.ForeColor = m_ForeColor_Blue
        TcmdStop.ForeColor = m_ForeColor_Window

        GridStartFlg = 1

        UpdCaption(g_Mode)

        ' Resets the scroll flags and the three data counters, then resets the plot counts.
        ' m_ResetFlg is cleared only after that, and ListSetFlg is set again.
        GetGridSelctOut()
        For i As Integer = 0 To m_Scroll.Length - 1
            m_Scroll(i) = False
        Next
        m_Data1Count = 0
        m_Data2Count = 0
        m_Data3Count = 0
        ' プロットカウント再設定
        ClearPaintNo()
        ListSetFlg = True
        m_ResetFlg = False
        '表示文字列の初期化
        SubPicture1_Refresh()

        ' Each of the three set-data arrays is cut to one element, and that element's HorL is set
        ' to -1.
        RedimDummy("m_SetData1", 0, 0, False)
        m_SetData1(0).HorL = -1
        RedimDummy("m_SetData2", 0, 0, False)
        m_SetData2(0).HorL = -1
        RedimDummy("m_SetData3", 0, 0, False)
        m_SetData3(0).HorL = -1

        'Z相処理
        If GLB_PinInfomation.ZphaseShift Then
            CmdZphaseShift.Visible = True
            CmdHomeOffset.Visible = False
        ElseIf GLB_PinInfomation.HomeOffset Then
            CmdZphaseShift.Visible = False
            CmdHomeOffset.Visible = True
        Else
            CmdZphaseShift.Visible = False
            CmdHomeOffset.Visible = False
        End If

        ToolBer_Set(0)

        m_RePlayStartFlg = False
        ' Clears all three stop flags now that the grids and toolbar are ready.
        StopFlg = False

        '再生間隔表示
        Dim w_Tmp As Short
        Dim w_Msg As String

        w_Tmp = 0
        ' The saved speed text is looked up in the combo data. An index of -1 (not found) falls
        ' back to the first item. Whatever w_Msg holds after the call is written back to the saved
        ' selection.
        w_Msg = GLB_MonitorSelection.Speed
        Dim x As Short
        x = GetCmbData2Index(w_Tmp, w_Msg)
        GLB_MonitorSelection.Speed = w_Msg
        Select Case x
            Case -1
                TcmbSpeed.SelectedIndex = 0
            Case Else
                TcmbSpeed.SelectedIndex = x
        End Select

        'GridPin表示
        Dim m As Long
        ' Each saved signal name is put into its row (0 to 2) of dvgPinData only if dvgCPin lists
        ' it. If it is not listed, the cell keeps the value the grid builders gave it. The search
        ' stops at the first match.
        For m = 0 To dvgCPin.Items.Count - 1
            If dvgCPin.Items(m) = GLB_MonitorSelection.ShingoName1 Then
                dvgPinData.Rows(0).Cells(0).Value = GLB_MonitorSelection.ShingoName1
                Exit For
            End If
        Next

        For m = 0 To dvgCPin.Items.Count - 1
            If dvgCPin.Items(m) = GLB_MonitorSelection.ShingoName2 Then
                dvgPinData.Rows(1).Cells(0).Value = GLB_MonitorSelection.ShingoName2
                Exit For
            End If
        Next

        For m = 0 To dvgCPin.Items.Count - 1
            If dvgCPin.Items(m) = GLB_MonitorSelection.ShingoName3 Then
                dvgPinData.Rows(2).Cells(0).Value = GLB_MonitorSelection.ShingoName3
                Exit For
            End If
        Next

        ' The data and pin timers run only when CheckOnline returns True. The play timer stays off
        ' here.
        tmrGetDate.Enabled = CheckOnline()
        tmrPinSet.Enabled = CheckOnline()
        tmrPlaySet.Enabled = False


        ' The end-request flag is cleared before the worker thread starts, so theLongRunningTask
        ' does not see an old request.
        fReq_ThreadEnd = False

        'マルチスレッドインスタンス生成
        Dim new_thread As New System.Threading.Thread(AddressOf theLongRunningTask)

        'カルチャー設定
        new_thread.CurrentCulture = culture
        new_thread.CurrentUICulture = culture

        'マルチスレッド開始
        new_thread.Start()

        'ドラッグアンドドロップを受け付ける
        AllowDrop = True

        'Paintイベントで、ダブルバッファリングを有効にする
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.DoubleBuffer, True)
        UpdateStyles()

        ' Enables the main toolbar again now that setup is done.
        Panaterm.ToolStrip1.Enabled = True


    End Sub

    ''' <summary>
    ''' For each global array that is still Nothing, it creates a one-element array (index 0), sets
    ''' its count to 0 and initializes that element. Arrays that are already loaded are left as they
    ''' are.
    ''' </summary>
    Private Sub ArrayInitialize()
        '参照...（PinAssign）
        If GLB_PinAssign Is Nothing Then
            GLB_PinAssignCount = 0
            ReDim GLB_PinAssign(GLB_PinAssignCount)
            Call GLB_PinAssign(GLB_PinAssignCount).Initialize()
        End If

        '参照...（PhysicalSignal）
        If GLB_PhysicalSignal Is Nothing Then
            GLB_PhysicalSignalCount = 0
            ReDim GLB_PhysicalSignal(GLB_PhysicalSignalCount)
            Call GLB_PhysicalSignal(GLB_PhysicalSignalCount).Initialize()
        End If

        '参照...（LogicalSignal）
        If GLB_LogicalSignal Is Nothing Then
            GLB_LogicalSignalCount = 0
            ReDim GLB_LogicalSignal(GLB_LogicalSignalCount)
            Call GLB_LogicalSignal(GLB_LogicalSignalCount).Initialize()
        End If

        '参照...（GLB_CN8_PinAssign）
        If GLB_CN8_PinAssign Is Nothing Then
            GLB_CN8_PinAssignCount = 0
            ReDim GLB_CN8_PinAssign(GLB_CN8_PinAssignCount)
            Call GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).Initialize()
        End If

        '参照...（ExtSignal）
        If GLB_ExtSignal Is Nothing Then
            GLB_ExtSignalCount = 0
            ReDim GLB_ExtSignal(GLB_ExtSignalCount)
            Call GLB_ExtSignal.Initialize()
        End If

        '設定...（PinDiException）
        If GLB_PinDiException Is Nothing Then
            GLB_PinDiExceptionPinCount = 0
            ReDim GLB_PinDiException(GLB_PinDiExceptionPinCount)
            GLB_PinDiException(GLB_PinDiExceptionPinCount).CommunicationSign = ""
            GLB_PinDiException(GLB_PinDiExceptionPinCount).PinNo = -1
        End If

        '設定...（PinNameSelection）
        If GLB_PinNameSelection Is Nothing Then
            GLB_PinNameSelectionPinCount = 0
            ReDim GLB_PinNameSelection(GLB_PinNameSelectionPinCount)
            GLB_PinNameSelection(GLB_PinNameSelectionPinCount).CommunicationSign = ""
            GLB_PinNameSelection(GLB_PinNameSelectionPinCount).CommunicationName = ""
        End If

        '設定...（PinDiSelection）
        If GLB_PinDiSelection Is Nothing Then
            GLB_PinDiSelectionPinCount = 0
            ' PinDiSelection is a two-dimensional array with three rows (0 to 2) and one column.
            ' Each row starts with CommandNo -1, an empty sign and both values at 0.
            ReDim GLB_PinDiSelection(2, GLB_PinDiSelectionPinCount)
            Dim i As Integer
            For i = 0 To 2
                GLB_PinDiSelection(i, GLB_PinDiSelectionPinCount).CommandNo = -1
                GLB_PinDiSelection(i, GLB_PinDiSelectionPinCount).CommunicationSign = ""
                GLB_PinDiSelection(i, GLB_PinDiSelectionPinCount).ValueA = 0
                GLB_PinDiSelection(i, GLB_PinDiSelectionPinCount).ValueB = 0
            Next
        End If

        '設定...（PinDoSelection）
        If GLB_PinDoSelection Is Nothing Then
            GLB_PinDoSelectionPinCount = 0
            ' Same three-row layout as PinDiSelection, with a single Value field.
            ReDim GLB_PinDoSelection(2, GLB_PinDoSelectionPinCount)
            Dim i As Integer
            For i = 0 To 2
                GLB_PinDoSelection(i, GLB_PinDoSelectionPinCount).CommandNo = -1
                GLB_PinDoSelection(i, GLB_PinDoSelectionPinCount).CommunicationSign = ""
                GLB_PinDoSelection(i, GLB_PinDoSelectionPinCount).Value = 0
            Next
        End If

        '設定...（PinInfomation）
        If GLB_PinInfomation.PositionTitle = "" Then
            GLB_PinInfomationCount = 0
            Call GLB_PinInfomation.Initialize()
        End If

        '参照...（ScaleSelection）
        If GLB_ScaleSelection Is Nothing Then
            GLB_ScaleSelectionCount = 0
            ReDim GLB_ScaleSelection(GLB_ScaleSelectionCount)
            Call GLB_ScaleSelection(GLB_ScaleSelectionCount).Initialize()
        End If

        '設定...（SignalConv）（ピンアサイン状態、表示するモニタ項目を保持）
        If GLB_SignalConv Is Nothing Then
            ' GLB_PinAssign_Press is created together with SignalConv at the same size, but only
            ' when SignalConv is missing.
            GLB_SignalConvCount = 0
            ReDim GLB_SignalConv(GLB_SignalConvCount)
            ReDim GLB_PinAssign_Press(GLB_SignalConvCount)
            Call GLB_SignalConv(GLB_SignalConvCount).Initialize()
            Call GLB_PinAssign_Press(GLB_SignalConvCount).Initialize()
        End If


    End Sub

    ''' <summary>
    ''' Sets the title to the header text plus the control name for the mode. For example,
    ''' ControlMode 2 gives the header followed by ControlName2. Modes outside 0 to 5 get the
    ''' not-defined text.
    ''' </summary>
    Private Sub UpdCaption(ByVal ControlMode As Integer)
        Text = rm.GetString("FrmMonitor_FrmMonitor_HeaderName").ToString
        Select Case ControlMode
            Case 0 : Text &= GLB_PinInfomation.ControlName0
            Case 1 : Text &= GLB_PinInfomation.ControlName1
            Case 2 : Text &= GLB_PinInfomation.ControlName2
            Case 3 : Text &= GLB_PinInfomation.ControlName3
            Case 4 : Text &= GLB_PinInfomation.ControlName4
            Case 5 : Text &= GLB_PinInfomation.ControlName5
            Case Else : Text &= rm.GetString("FrmMonitor_FrmMonitor_NotDefined").ToString
        End Select
    End Sub


End Class
End Namespace
