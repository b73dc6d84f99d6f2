' Runs a step-by-step setup wizard as an MDI child form. Each step is a panel user control that
' edits a few entries of the global user parameter table GLB_user_data, and when online each
' change is sent to the drive. StepList holds the ordered panel ids. AddStepList and MakeStepList
' rebuild its tail whenever a branching choice changes, and MaketmpStepList and
' MakeStepList_ResetOrNot park steps in tmpStepList while a reset-flagged parameter differs from
' its previous value. WizardPanelRefresh shows the panel at StepNo, and a timer polls the
' amplifier and re-runs that panel's monitor. StopFlg mutes change events while the form writes
' controls itself, and closing goes through SaveCheck, which writes to the drive or to a parameter
' file.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Threading
Imports DataGridViewNumericUpDownElements

Namespace Project1
''' <summary>
''' Panel controls are created lazily and cached in the WithEvents fields below, so going back to a
''' step reuses the same instance together with its control state.
''' </summary>
Friend Class FrmWizard

    ''' <summary>
    ''' Set at load from com.PTM being nonzero and flipped only by ConnectError and ConnectResume.
    ''' It gates the sends in SendParameter and AmpReset, whether the encoder step or the reset step
    ''' is listed, and the save target chosen in SaveCheck.
    ''' </summary>
    Private fOnline As Boolean

#Region " SetupWizard内共通定数、変数の定義 "

    ''' <summary>
    ''' Values 0 to 16 double as indices into GLB_WizardSetting and as the integer panel_no the
    ''' panels raise in their events, so the numeric Case branches in the handlers refer to these
    ''' members. DriverReset and WizardFinishPanel follow implicitly as 17 and 18.
    ''' </summary>
    Public Enum WizardPanelName
        SelectParameterPanel = 0
        ControlModePanel = 1
        RotateDirectionPanel = 2
        EncoderTypePanel = 3
        PulseCommandInputPanel = 4
        PulseCommandModePanel = 5
        ElectricGearRatioPanel = 6
        VelocityCommandSelectionPanel = 7
        VelocityAnalogCommandPanel = 8
        VelocityInternalCommandPanel = 9
        TorqueVelocityLimitPanel = 10
        TorqueAnalogCommandPanel = 11
        TorqueAnalogLimitPanel = 12
        ScaleTypePanel = 13
        ScaleDirectionPanel = 14
        ScaleDividingRatioPanel = 15
        ElectricGearRatio2Panel = 16
        DriverReset 'Drv Reset
        WizardFinishPanel '(WizardFinishPanel)
    End Enum

    ''' <summary>
    ''' Records how the wizard is ending. FormClosing asks for confirmation only in None and Reset,
    ''' the timer closes on ErrClose and ComClose, and FormClosed opens a follow-up screen only for
    ''' Finish.
    ''' </summary>
    Private Enum endstate
        None = 0
        ErrClose
        Reset
        Finish
        ComClose
    End Enum

    ''' <summary>
    ''' Progress of the three-line reset display. DriveResetMonitor compares the state with i + 1,
    ''' so Step1 to Step3 highlight lblMain index 0 to 2, and None highlights nothing.
    ''' </summary>
    Private Enum resetstate
        None = 0
        Step1
        Step2
        Step3
    End Enum


#End Region

#Region " SetupWizard内共通定数、配列の定義 "

    ''' <summary>
    ''' Highest index into picArrow and lblFlow, so the flow strip shows m_StepMax + 1 = 4 boxes.
    ''' </summary>
    Private Const m_StepMax As Integer = 3
    Private picArrow() As PictureBox
    Private lblFlow() As Label

    ''' <summary>
    ''' Filled in InitControl as parallel arrays. DriveResetMonitor indexes lblMain and lblMainInfo
    ''' together to colour one reset line.
    ''' </summary>
    Private lblMain() As Label
    Private lblMainInfo() As Label

    'エラー背景色の定義
    Private m_ErrBackColor As Color = Color.Yellow
    ''' <summary>
    ''' The error colours mark ratio, rpm and scale labels whose value falls outside its accepted
    ''' range.
    ''' </summary>
    Private m_ErrForeColor As Color = Color.Black
    '選択背景色
    Private m_SelectionBackColor As Color = System.Drawing.SystemColors.Highlight
    '選択前景色
    Private m_SelectionForeColor As Color = System.Drawing.SystemColors.HighlightText
    '非選択背景色
    Private m_BackColor As Color = System.Drawing.SystemColors.Control
    '非選択前景色
    Private m_ForeColor As Color = System.Drawing.SystemColors.ControlText

    ''' <summary>
    ''' Shared by every numeric grid cell built in UscVelIntCom_dgvSetting_Initialize. Its selection
    ''' colours equal its normal colours, so a selected cell keeps the window background.
    ''' </summary>
    Private m_CellStyle As DataGridViewCellStyle

#End Region

#Region " SetupWizard表示ステップ管理の定義 "
    ''' <summary>
    ''' Ordered panel ids of the current flow, indexed by StepNo. RemoveStepList cuts it after a
    ''' changed panel and AddStepList appends the new branch, so entries before the changed panel
    ''' are kept.
    ''' </summary>
    Private StepList As List(Of WizardPanelName)
    ''' <summary>
    ''' Holds steps cut from the end of StepList while a reset-flagged parameter differs from
    ''' GLB_PrevUserData. MakeStepList_ResetOrNot appends them back once that change is undone, and
    ''' an empty array means nothing is parked.
    ''' </summary>
    Private tmpStepList() As WizardPanelName
    ''' <summary>
    ''' Starts at -1 so the first WizardPanelRefresh(0) sees a change. ConnectError and
    ''' ConnectResume set it back to -1 so that refreshing the same index redraws the panel.
    ''' </summary>
    Private StepNo As Integer = -1
#End Region

#Region " 各パネル "

    ''' <summary>
    ''' Each field stays Nothing until InitWizardPanel creates it for its step. The classes UscSel4,
    ''' UscSel2Mon, UscSel3Mon and UscAnaCom serve several steps each, told apart by the panel
    ''' number given to their constructor.
    ''' </summary>
    Private WithEvents SelectParameter As UscSelPara
    Private WithEvents ControlMode As UscSel4
    Private WithEvents RotateDirection As UscSel2Mon
    Private WithEvents EncoderType As UscEncTyp
    Private WithEvents PulseCommandInput As UscSel2Mon
    Private WithEvents PulseCommandMode As UscSel3Mon
    Private WithEvents ElectricGearRatio As UscEleGear
    Private WithEvents VelocityCommandSelection As UscSel4
    Private WithEvents VelocityAnalogCommand As UscAnaCom
    Private WithEvents VelocityInternalCommand As UscVelIntCom
    Private WithEvents TorqueVelocityLimit As UscTorVelLim
    Private WithEvents TorqueAnalogCommand As UscAnaCom
    Private WithEvents TorqueAnalogLimit As UscAnaCom
    Private WithEvents ScaleType As UscSel3Mon
    Private WithEvents ScaleDirection As UscScaDir
    Private WithEvents ScaleDividingRatio As UscScaDivRat
    Private WithEvents ElectricGearRatio2 As UscEleGear2
    Private WithEvents WizardFinish As UscWizFin

#End Region

#Region " 各パネルのラジオボタンに対応するパラメータの定義と格納配列 "

    ''' <summary>
    ''' Each array maps a radio or check index on a panel to the parameter value written for it, and
    ''' DetermineChange_rb does the reverse lookup. For example ControlMode option 3 writes 6, and a
    ''' stored 6 selects option 3.
    ''' </summary>
    Private m_ParaValues_ConMod() As Integer =
        {0, 1, 2, 6}
    ''' <summary>
    ''' The mapping is reversed here: option 0 writes 1 and option 1 writes 0.
    ''' </summary>
    Private m_ParaValues_RotDir() As Integer =
        {1, 0}
    Private m_ParaValues_PulComIn() As Integer =
        {0, 1}
    ''' <summary>
    ''' Radio index 2 writes 0. A stored value not in {1, 3, 0} makes DetermineChange_rb return 3,
    ''' one past the last index.
    ''' </summary>
    Private m_ParaValues_PulComMod_rb() As Integer =
        {1, 3, 0}
    Private m_ParaValues_PulComMod_cb() As Integer =
        {0, 1}
    ''' <summary>
    ''' Entry 2 is also what UscVelIntCom_DetermineChanged compares against to turn internal speed 4
    ''' into an analog row.
    ''' </summary>
    Friend m_ParaValues_VelComSel() As Integer =
        {0, 1, 2, 3}
    ''' <summary>
    ''' Option 1 writes 2 and option 2 writes 1. MakeStepList_TorVelLim branches on the option
    ''' index, not on the written value.
    ''' </summary>
    Private m_ParaValues_TorVelLim() As Integer =
        {0, 2, 1}
    ''' <summary>
    ''' Indices 0 and 1 are values for use_para(0) and indices 2 and 3 are values for use_para(2).
    ''' pnlMain_CheckedChanged picks the parameter by chk_no &lt; 2, and UscAnaCom_DetermineChanged
    ''' tests index 1 for the sign box and index 3 for the reverse box.
    ''' </summary>
    Private m_ParaValues_AnaCom_cb() As Integer =
        {0, 1, 0, 1}
    Private m_ParaValues_ScaTyp_rb() As Integer =
        {1, 2, 0}
    Private m_ParaValues_ScaTyp_cb() As Integer =
        {0, 1}
    Private m_ParaValues_ScaDir_rb() As Integer =
        {0, 1}
    Private Const m_ParaValue_ScaDir_cb As Integer = 0

#End Region

#Region " コンボボックス、NumericUpDownに関する制御用フラグ "
    ''' <summary>
    ''' Raised while the form itself writes panel controls or reads a parameter set. Every change
    ''' handler and pnlMain_DetermineChanged return at once while it is set, so programmatic value
    ''' changes are not written back, and the timer only re-arms itself.
    ''' </summary>
    Private StopFlg As Boolean
    ''' <summary>
    ''' True while the Next handler runs SaveCheck, so DriveResetMonitor leaves the reset highlight
    ''' unchanged during the save dialogs.
    ''' </summary>
    Private WaitFlg As Boolean
#End Region

#Region " 最初に設定されたパラメータ "
    ''' <summary>
    ''' Every use_para entry of every wizard setting that has a nonnegative category and number.
    ''' SaveCheck passes the whole list to MSDA_SendUserParaAndReboot when saving to the drive.
    ''' </summary>
    Private PVT_InitParameters As List(Of WizardPara)
#End Region

#Region " ドライバリセット制御 "
    ''' <summary>
    ''' Advanced by DriveResetMonitor, reset to None when the Next handler moves to a new step, and
    ''' set to None by SetDefine.
    ''' </summary>
    Private DrvRstState As resetstate

    ''' <summary>
    ''' Left at its default None until the Next handler reaches the reset or finish step, or the
    ''' timer, load or ConnectResume set it.
    ''' </summary>
    Private WizardEndState As endstate
#End Region

    ''' <summary>
    ''' Attaches the form to the parent MDI form and shows that parent before Load runs.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        MdiParent = Panaterm
        Panaterm.Show()
    End Sub

#Region "Form Events"

    ''' <summary>
    ''' フォームロード
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FrmWizard_Load(ByVal sender As Object,
                               ByVal e As System.EventArgs) Handles MyBase.Load

        ' The parent toolbar stays disabled for the whole load, which may already read parameters
        ' through InitStepList, and is enabled again at the end.
        Panaterm.ToolStrip1.Enabled = False

        ' Cleared so that the timer tick does not act on an earlier error close.
        ErrorClose = False

        Me.StartPosition = FormStartPosition.Manual
        Location = New Point(0, 0)

        Me.Icon = rm.GetObject("IcoPANATERM")

        Dim HelpFile As String
        ' The path is the help folder plus the language prefix from the resources plus
        ' SetupWizard.pdf, resolved against the application path. F1 help is enabled only if that
        ' file exists.
        HelpFile = "help\" + rm.GetString("defFileLanguage").ToString + "SetupWizard.pdf"
        HelpFile = UTY_AppFullPath(HelpFile)
        If System.IO.File.Exists(HelpFile) Then
            Me.HelpProvider1.HelpNamespace = HelpFile
            Me.HelpProvider1.SetShowHelp(Me, True)
        Else
            Me.HelpProvider1.HelpNamespace = ""
            Me.HelpProvider1.SetShowHelp(Me, False)
        End If

        If AutoScrolEnable(Me.Name, Me.GetType) Then
            Me.AutoScroll = True
        End If
        ' Online mode is fixed here and changes later only through ConnectError and ConnectResume.
        If com.PTM = 0 Then
            fOnline = False
        Else
            fOnline = True
        End If

        '定義と配列初期化
        SetDefine()
        ' Cleared at start. FormClosed sets it again only when it opens a follow-up screen.
        GLB_FromWizardFlg = False

        BtnStepNext.Focus()

        ' Order matters: the label arrays and cell style must exist before InitStepList creates
        ' the first panel, which may already read parameters and refresh the flow strip.
        InitControl()

        InitParameter()

        InitStepList()

        ' With an empty StepList, WizardPanelRefresh sets StepNo to 0 and returns False. The form
        ' is then hidden and marked ErrClose, so FormClosed reports the definition file error.
        If Not WizardPanelRefresh(0) Then
            Me.Visible = False
            WizardEndState = endstate.ErrClose
        End If

        'アンプ状態取得タイマ開始
        TimMonitorCommand.Enabled = True

        ' Re-enabled only after the first panel is shown and the timer has started.
        Panaterm.ToolStrip1.Enabled = True

    End Sub

#End Region

    ''' <summary>
    ''' Gathers the designer controls into arrays for indexed access and builds the shared grid cell
    ''' style from the system window colour and the normal foreground colour.
    ''' </summary>
    Private Sub InitControl()

        picArrow = {PicArrow1, PicArrow2, PicArrow3, PicArrow4}
        lblFlow = {lblFlow1, lblFlow2, lblFlow3, lblFlow4}
        lblMain = {Me.lblMain1, Me.lblMain2, Me.lblMain3}
        lblMainInfo = {Me.lblMain1Info, Me.lblMain2Info, Me.lblMain3Info}
        m_CellStyle = New DataGridViewCellStyle
        m_CellStyle.BackColor = System.Drawing.SystemColors.Window
        m_CellStyle.ForeColor = m_ForeColor
        m_CellStyle.SelectionBackColor = System.Drawing.SystemColors.Window
        m_CellStyle.SelectionForeColor = m_ForeColor

    End Sub

    ''' <summary>定義処理</summary>
    ''' <remarks></remarks>
    Private Sub SetDefine()

        ' Finds the string table entry whose p_no equals DriverReset and copies its first three
        ' selection names into the reset captions. With no such entry the reset table is hidden,
        ' and DriveResetMonitor then does nothing because it tests tlpMain.Visible. Exceptions are
        ' swallowed.
        Dim n As Integer
        Dim wizardNo As Integer = -1
        Try

            'ドライバリセットの表示文字列を検索
            For n = 0 To GLB_WizardStringCount - 1
                If GLB_WizardString(n).p_no = WizardPanelName.DriverReset Then
                    wizardNo = n
                    Exit For
                End If
            Next

            If wizardNo < 0 Then
                tlpMain.Visible = False
            Else
                lblMain1Info.Text = GLB_WizardString(wizardNo).sel_name(0)
                lblMain2Info.Text = GLB_WizardString(wizardNo).sel_name(1)
                lblMain3Info.Text = GLB_WizardString(wizardNo).sel_name(2)
            End If

            DrvRstState = resetstate.None

        Catch ex As Exception
        End Try

    End Sub

#Region "Parameter Settings"

    ''' <summary>
    ''' Builds the save list. Entries with a negative category or number are removed, iterating
    ''' backwards so the indices still to visit stay valid. Duplicate entries across settings are
    ''' kept.
    ''' </summary>
    Private Sub InitParameter()

        PVT_InitParameters = New List(Of WizardPara)

        Dim i As Integer

        'Wizard で使用されるパラメータを初期パラメータリストに抽出する
        For i = 0 To GLB_WizardSettingCount - 1
            If GLB_WizardSetting(i).use_para.Length > 0 Then
                PVT_InitParameters.AddRange(GLB_WizardSetting(i).use_para)
            End If
        Next

        'パラメータNo. < 0 を初期パラメータリストから削除する
        For i = PVT_InitParameters.Count - 1 To 0 Step -1
            If PVT_InitParameters(i).assortment < 0 Or _
                PVT_InitParameters(i).no < 0 Then
                PVT_InitParameters.RemoveAt(i)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Reads a parameter set according to the choice on the parameter source panel. When that panel
    ''' does not exist yet, the default file is read. On success the flow is rebuilt from the
    ''' control mode step and the caption is refreshed.
    ''' </summary>
    Private Function SetParameter() As Boolean

        Dim fOK As Boolean
        StopFlg = True

        Dim SelectNo As UscSelPara.SelectType
        If SelectParameter Is Nothing Then
            SelectNo = UscSelPara.SelectType.ReadDefault
        Else
            SelectNo = SelectParameter.SelectNo
        End If

        Cursor.Current = Cursors.WaitCursor

        ' A SelectNo matching none of the four cases leaves fOK False, so nothing is rebuilt and
        ' False is returned.
        Select Case SelectNo
            Case UscSelPara.SelectType.ReadDriver
                fOK = ReadDriver()
            Case UscSelPara.SelectType.ReadInitial
                fOK = ReadInitial()
            Case UscSelPara.SelectType.ReadFile
                fOK = ReadFile(fOnline)
            Case UscSelPara.SelectType.ReadDefault
                fOK = ReadDefault(fOnline)
        End Select

        Cursor.Current = Cursors.Default

        StopFlg = False

        ' MakeStepList for SelectParameterPanel removes every step after that panel and appends
        ' the control mode step, which in turn appends its own branch.
        If fOK Then
            'SelectParameterPanel以降の表示情報を初期化
            Dim PanelNo As WizardPanelName = WizardPanelName.SelectParameterPanel
            MakeStepList(PanelNo)
            UpdCaption(GLB_UserDataStat)
        End If

        Return fOK

    End Function

    ''' <summary>
    ''' 初期パラメータをドライバから取得し、ドライバに設定する
    ''' </summary>
    ''' <returns>成功時true</returns>
    ''' <remarks></remarks>
    Private Function ReadInitial() As Boolean

        ' Checks communication, presets the parallel buffer to -1, receives the initial values for
        ' categories 0 to 15, copies them into GLB_user_data, sends them back, reboots, and
        ' rereads through ReadDriver. The first failing stage ends the function with False;
        ' GLB_UserDataStat changes only on full success.
        Dim fRet As Boolean = False

        Dim CategoryNo, ParaNo As Integer
        Dim InitRetCode As Short
        Dim SendComplete As Short

        '通信状態確認
        Dim fOK As Boolean = False
        Dim ErrMSG As String = "通信エラー"
        If msd_cmd.MSD_check(fOK, ErrMSG) = False Then
            MsgBox(rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_CommunicationFailed").ToString, , rm.GetString("ParameterReception").ToString)
            Exit Function
        End If

        '並列データバッファの初期化
        For CategoryNo = 0 To 15
            ' Both bounds are inclusive, so this covers 16 categories of 257 entries each, all
            ' preset to -1.
            For ParaNo = 0 To 256
                GLB_UserDataParallel(CategoryNo, ParaNo) = -1
            Next
        Next

        '初期パラメータを受信する
        Dim Category_Start As Short = 0
        Dim Category_End As Short = 15
        If MSDA_cmd.MSDA_RecvUserDefPara(Category_Start, Category_End) = True Then

            For CategoryNo = 0 To 15
                For ParaNo = 0 To 256
                    GLB_user_data(CategoryNo, ParaNo) = GLB_UserDataParallel(CategoryNo, ParaNo)
                Next
            Next

            '初期パラメータを送信する
            Category_Start = 0
            Category_End = 15
            If MSDA_cmd.MSDA_SendUserPara(Category_Start, Category_End) = True Then

                'FLASHに書込する
                InitRetCode = 0
                SendComplete = 0
                ' Both codes are preset to 0 and passed by reference; their results are not
                ' examined before ReadDriver runs.
                msdZ_cmd.MSDZ_Reboot(SendComplete, InitRetCode)

                'パラメータの変更をドライバから読込む
                If ReadDriver() Then
                    'UserDataStatを変更する
                    GLB_UserDataStat = rm.GetString("ModPop_ModPop_POP_SetStat_FromInit").ToString
                    fRet = True
                End If

            End If

        End If

        Return fRet

    End Function

    ''' <summary>
    ''' パラメータをドライバから取得する
    ''' </summary>
    ''' <returns>成功時true</returns>
    ''' <remarks></remarks>
    Private Function ReadDriver() As Boolean

        ' Loads the master data, then receives the amplifier parameters, then sets the user-use
        ' display and marks the source as the driver. The first failing call returns False and
        ' skips the later steps.
        Dim fRet As Boolean = False

        If Not CSV_GetMasterData(True, False, 0, True, True) Then
            Return fRet
        End If

        '■ 7.  アンプのパラメータ取得
        If Not msd_cmd.MSD_RecvPara(True) Then
            Return fRet
        End If

        'ユーザー使用パラメータの表示を設定する
        PMT_SetUserUse(True)

        '□ 8.  ユーザーパラメータの表示を初期化する
        PMT_SetStat(EnumParaSource.psdriver, "", "")

        fRet = True

        Return fRet

    End Function

    ''' <summary>
    ''' パラメータをdefaultファイルから取得する
    ''' </summary>
    ''' <param name="fOnline"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ReadDefault(ByRef fOnline As Boolean) As Boolean

        ' Snapshots the CPU versions and motor model, clears them, and then loads master data:
        ' online after receiving the drive parameters, offline from the default file. Offline,
        ' with no communication type configured, the master and version checks are skipped. The
        ' snapshot is restored when online or when loading fails, so only a successful offline
        ' load keeps what CSV_GetMasterData set.
        Dim fRet As Boolean = False

        Try

            '変数宣言
            Dim fMaster, flg1, flg2 As Boolean
            ' The arrays and the motor model are cloned so that the restore puts back the values
            ' from before the clearing below.
            Dim old_CpuVer() As VerType = DirectCast(GLB_CpuVer.Clone(), VerType())
            Dim old_CpuVerExt() As VerTypeExt = DirectCast(GLB_CpuVerExt.Clone(), VerTypeExt())
            Dim old_MotModel As MotType = GLB_MotModel.Clone
            Dim i As Integer

            '現在の情報を初期化
            For i = 0 To 2
                GLB_CpuVer(i).Initialize()
            Next
            For i = 0 To GLB_CpuVerExtCount
                GLB_CpuVerExt(i).Initialize()
            Next
            GLB_MotModel.Initialize()

            ' Online, a failed receive restores the snapshot and returns False before any master
            ' data is loaded.
            If fOnline Then
                ' ★ドライバからダウンロードする

                '■ 7.  アンプのパラメータ取得
                If Not msd_cmd.MSD_RecvPara(False) Then
                    '取得前のGLB_CpuVerに戻す
                    GLB_CpuVer = old_CpuVer.Clone
                    GLB_CpuVerExt = old_CpuVerExt.Clone
                    GLB_MotModel = old_MotModel.Clone
                    Exit Function
                End If

                fMaster = False

                '■ 8.  アンプの仕様情報を取得する
                flg2 = True

            Else
                ' ★defaultファイルから

                fMaster = True

                If GLB_CommType = EnumCommType.notuse Then
                    '（オフラインの場合はMasterやVerの確認はしないこととする）
                    flg2 = False
                Else
                    flg2 = True
                End If

            End If

            ' fMaster is True only offline, so the first and fourth arguments follow the source
            ' and flg2 controls the remaining check.
            flg1 = CSV_GetMasterData(fMaster, True, 0, fMaster, flg2)

            If fOnline OrElse Not flg1 Then
                '取得前のGLB_CpuVerに戻す
                GLB_CpuVer = old_CpuVer.Clone
                GLB_CpuVerExt = old_CpuVerExt.Clone
                GLB_MotModel = old_MotModel.Clone
            End If

            If Not flg1 Then
                '   ------------------------------------パラメーターマスタファイル読込終了
                MsgBox(rm.GetString("pmt_pmt_PMT_LoadDefaultPara_Nofile").ToString, , rm.GetString("ReadError").ToString)
                Exit Function
            End If


            'ユーザー使用パラメータの表示を設定する
            PMT_SetUserUse(fOnline)

            '□ 8.  ユーザーパラメータの表示を初期化する
            PMT_SetStat(EnumParaSource.PSdefault, "", "")

            fRet = True

        Catch ex As Exception
        End Try

        Return fRet

    End Function

    ''' <summary>
    ''' パラメータをファイルから取得する
    ''' </summary>
    ''' <param name="fOnline"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Private Function ReadFile(ByRef fOnline As Boolean) As Boolean

        ' Asks for a .prm file first; an empty name restores the snapshot and returns False before
        ' anything is cleared. Then, like ReadDefault, it clears the versions and either receives
        ' the drive parameters or loads the master file.
        Dim fRet As Boolean = False

        Try

            '変数宣言
            Dim DrvFileName As String
            Dim LoadParaStatus As Boolean
            Dim old_CpuVer() As VerType = DirectCast(GLB_CpuVer.Clone(), VerType())
            Dim old_CpuVerExt() As VerTypeExt = DirectCast(GLB_CpuVerExt.Clone(), VerTypeExt())
            Dim old_MotModel As MotType = GLB_MotModel.Clone
            Dim i As Integer

            'パラメータファイル選択
            With New FrmPrmSel
                ' The file chooser form is created, used once and disposed inside the With block.
                DrvFileName = .Exec("prm", "prm", "パラメータファイル", PrmSelDefault.MyDocu)
                .Dispose()
            End With
            If DrvFileName = "" Then
                '取得前のGLB_CpuVerに戻す
                GLB_CpuVer = old_CpuVer.Clone
                GLB_CpuVerExt = old_CpuVerExt.Clone
                GLB_MotModel = old_MotModel.Clone
                Exit Function
            End If

            '現在の情報を初期化
            For i = 0 To 2
                GLB_CpuVer(i).Initialize()
            Next
            For i = 0 To GLB_CpuVerExtCount
                GLB_CpuVerExt(i).Initialize()
            Next
            GLB_MotModel.Initialize()

            If fOnline Then
                ' ★ドライバからダウンロードする

                '▼7.  アンプのパラメータ収集
                LoadParaStatus = msd_cmd.MSD_RecvPara(False)

            Else
                ''' ★ファイルからダウンロードする

                '◇ 6.  パラメーターマスタファイル読込 ------------------
                LoadParaStatus = CSV_GetMasterData(True, False, 0, True, False)

            End If

            ' A failed read skips the file load; the versions and motor model are then restored below.
            If LoadParaStatus Then LoadParaStatus = PMT_Load_Para(DrvFileName, GLB_Model, True, False)

            ' The snapshot is restored when online or when any load failed, so only an offline
            ' success keeps the versions read from the master file.
            If fOnline OrElse Not LoadParaStatus Then
                '取得前のGLB_CpuVerに戻す
                GLB_CpuVer = old_CpuVer.Clone
                GLB_CpuVerExt = old_CpuVerExt.Clone
                GLB_MotModel = old_MotModel.Clone
            End If

            ' The chosen file name is passed to PMT_SetStat so the caption can show where the data
            ' came from.
            If LoadParaStatus Then
                'ファイルから
                PMT_SetUserUse(fOnline)

                '□ 8.  ユーザーパラメータの初期化
                PMT_SetStat(EnumParaSource.PSfile, "", DrvFileName)

                fRet = True
            End If

            '   ------------------------------------パラメータマソース入力終了

        Catch ex As Exception
        End Try

        Return fRet

    End Function

    ''' <summary>
    ''' Writes Value into GLB_user_data and sends it only when it differs from the stored value,
    ''' compared as Integer, so re-selecting the current option causes no traffic. Exceptions are
    ''' swallowed.
    ''' </summary>
    Private Sub ParameterChange(ByRef paras As WizardPara,
                                ByRef Value As Integer,
                                ByVal resetf As Boolean)

        Try

            If CInt(GLB_user_data(paras.assortment, paras.no)) <> Value Then
                GLB_user_data(paras.assortment, paras.no) = Value
                SendParameter(paras, resetf)
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Restores the entry to its GLB_PrevUserData value for the current axis and sends it if it
    ''' changed. Used when the selected index has no entry in the panel's value map.
    ''' </summary>
    Private Sub ParameterReset(ByRef paras As WizardPara,
                               ByVal resetf As Boolean)

        Try

            Dim CurrentValue As Integer = CInt(GLB_user_data(paras.assortment, paras.no))
            Dim PrevValue As Integer = GLB_PrevUserData(GLB_axis_no, paras.assortment, paras.no)

            If CurrentValue <> PrevValue Then
                GLB_user_data(paras.assortment, paras.no) = PrevValue
                SendParameter(paras, resetf)
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The Static doneFlg lives across calls and blocks re-entry while a send is in progress; a
    ''' nested call returns without sending anything. Offline, the new value stays only in
    ''' GLB_user_data.
    ''' </summary>
    Private Sub SendParameter(ByRef paras As WizardPara, ByVal resetf As Boolean)

        Static doneFlg As Boolean = True

        Dim adr As Integer

        ' ************************** 送信処理してはいけない状態 ? **********************
        If fOnline Then          ' ************ オンラインの場合 **************
            If doneFlg Then

                doneFlg = False

                ' The address puts the category in the high byte: category 3, number 12 gives 3 *
                ' 256 + 12 = 780.
                adr = (paras.assortment << 8) + paras.no

                ' Parameters with the reserve, invalid or read-only attribute are not sent at all.
                If Not PMT_ChkAtr(adr, eAtr.ID_ReserveP01) And      '前回値未読込反映型パラメータ
                Not PMT_ChkAtr(adr, eAtr.ID_INVALID) AndAlso        'その他制御不能パラメータ
                Not PMT_ChkAtr(adr, eAtr.readonly_id) Then          '監視専用パラメータ

                    ' When a reset-aware send is asked for and the parameter has the display
                    ' attribute, a parameter with its own resetf set is sent alone and read back.
                    ' Any other parameter goes through AmpReset, which sends it and reboots.
                    If resetf AndAlso PMT_ChkAtr(adr, eAtr.ID_UserDataDisp) Then
                        If paras.resetf Then
                            'ドライバリセットアイテムの場合にはリセット変更をしない
                            If msdZ_cmd.MSDZ_SendOnePara(adr) = True Then   '◇ 11.  アンプのパラメータ送信
                                msdZ_cmd.MSDZ_RecvOnePara(adr) '□ 12.  受信バッファにデータ更新 
                            End If
                        Else
                            AmpReset(paras)
                        End If
                    Else
                        If msdZ_cmd.MSDZ_SendOnePara(adr) = True Then   '◇ 11.  アンプのパラメータ送信
                            msdZ_cmd.MSDZ_RecvOnePara(adr) '□ 12.  受信バッファにデータ更新 
                        End If
                    End If
                End If


                doneFlg = True

            End If

        End If

    End Sub

    ''' <summary>
    ''' アンプのリセット処理
    ''' </summary>
    ''' <param name="paras">パラメータ</param>
    ''' <remarks></remarks>
    Private Sub AmpReset(ByRef paras As WizardPara)

        ' Uses the same kind of Static guard as SendParameter. It sends this single parameter and
        ' reboots the amplifier, and shows a warning box if that call reports failure.
        Static doneFlg As Boolean = True

        '' ************************** 送信処理してはいけない状態 ? **********************
        If fOnline Then          ' ************ オンラインの場合 **************
            If doneFlg Then

                doneFlg = False

                If Not MSDA_cmd.MSDA_SendUserParaAndReboot(New WizardPara() {paras}) Then

                    MessageBox.Show(rm.GetString("FrmWizard_RebootErrorMsg"),
                                    rm.GetString("Panaterm_AmpResetMsgBox_Cap"),
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                End If

                doneFlg = True

            End If

        End If

    End Sub

    Private Function SaveParameterFile() As Boolean

        Dim SaveFinished As Boolean = False

        Try

            '■ 1.  ユーザー定義パラメーターの出力
            Dim FileName As String
            Dim ErrMsg As String
            Dim i As Integer

            GLB_Comment(0, 0) = Me.Text
            For i = 1 To 19
                GLB_Comment(0, i) = ""
            Next

            'ファイル名を選択する
            com.ComResume = False
            FileName = FIL_SelectFile("prm", "write", F_FILTER_PRM) '◇ １．ファイル選択・初期化 

            If FileName = "" Then
                Exit Function
            End If

            'データ収集中にドライバCOMポート変更が行われたら、保存を中止する
            If com.ComResume Then
                If GLB_CommType = EnumCommType.usewifi Then
                    MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(rm.GetString("CommunicationResumeError"))
                End If
                Exit Function
            End If


            '■ 2.  ファイルにパラメータ書込みを行う
            com.ComResume = False
            ' A True result from FIL_SaveYame is taken as a failed write and ends the save with
            ' False.
            If FIL_SaveYame(FileName) Then
                Exit Function
            End If

            'データ収集中にドライバCOMポート変更が行われたら、保存を中止する
            If com.ComResume Then
                If GLB_CommType = EnumCommType.usewifi Then
                    MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(rm.GetString("CommunicationResumeError"))
                End If
                Exit Function
            End If


            '■ 3.  完了表示
            ErrMsg = rm.GetString("DEFFIL_DEFFIL_FIL_PutDef_FileWrite").ToString
            working(ErrMsg, True)

            ' Right(FileName, 4) of "setup.prm5" is "prm5", so only that extension triggers the
            ' data file write.
            Dim Right4 As String = Microsoft.VisualBasic.Right(FileName, 4)
            ' For a resource encoding other than UTF-16, the UI culture is switched to en-US for
            ' the data write and then restored to culture; the Catch restores it as well.
            If rm.GetString("EncordName").ToString <> "UTF-16" Then
                Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-US", False)
                If Right4 = "prm5" Then
                    Void = FIL_SaveDataFile(FileName, "Data", True, 0)
                End If
                Thread.CurrentThread.CurrentUICulture = culture
            Else
                If Right4 = "prm5" Then
                    Void = FIL_SaveDataFile(FileName, "Data", False, 0)
                End If
            End If

            ' 表示を初期化する
            ErrMsg = rm.GetString("FileWritingCompleted").ToString
            working(ErrMsg, False)

            SaveFinished = True

        Catch ex As Exception
            Thread.CurrentThread.CurrentUICulture = culture
            MsgBox(ex.ToString)
        End Try

        Return SaveFinished

    End Function

    Private Sub WriteEEPROM()

        ' The EEPROM form runs the implicit write only when GLB_ParaSync is set, and it is
        ' disposed in either case.
        With New FrmEEP()
            If GLB_ParaSync Then
                .Exec("/USER/暗黙的に書込", False)
            End If
            .Dispose()
        End With

    End Sub

#End Region

    Private Sub InitStepList()

        ' Creates the parameter source panel and preselects reading the initial values (online) or
        ' the default file (offline). That panel then becomes step 0, or, if its setting says it
        ' is hidden, parameters are read at once so the flow starts at control mode.
        Dim PanelNo As WizardPanelName
        Dim gothic_font As Font = AppFonts.MiddleFont(True)

        lblMain1.Font = gothic_font
        lblMain2.Font = gothic_font
        lblMain3.Font = gothic_font
        StepList = New List(Of WizardPanelName)
        tmpStepList = {}

        PanelNo = WizardPanelName.SelectParameterPanel
        'GLB_WizardSetting の登録数の範囲内の場合
        If GLB_WizardSettingCount > PanelNo Then
            '最初のパネルを初期化
            If InitWizardPanel(PanelNo) Then
                If fOnline Then
                    'オンラインの場合は、起動時にドライバから初期パラメータを取得してみる
                    SelectParameter.RadioButton_Checked(UscSelPara.SelectType.ReadInitial)
                Else
                    SelectParameter.RadioButton_Checked(UscSelPara.SelectType.ReadDefault)
                End If
            End If
            '最初のパネルの表示が必要な場合
            If GLB_WizardSetting(PanelNo).disp Then
                StepList.Add(PanelNo)
            Else
                SetParameter()
            End If
        End If

    End Sub

    Private Sub AddStepList(ByVal panel_no As WizardPanelName)

        ' Appends a panel to the flow after creating or refreshing it. A new panel gets
        ' DetermineChanged with initf True to set its ranges and values, while an existing one is
        ' refreshed by CallMonitor. MakeStepList then recurses for branching panels, so adding
        ' ControlModePanel also appends the rest of its branch.
        Dim disp As Boolean
        'GLB_WizardSetting の登録数の範囲内の場合
        If GLB_WizardSettingCount > panel_no Then
            'パネルの表示に必要な情報を取得・設定
            disp = GLB_WizardSetting(panel_no).disp
            'パネルを初期化
            If InitWizardPanel(panel_no) Then
                'パネルの初期化中に描画が走っているため、ここで初期化完了状態を通知する必要あり
                pnlMain_DetermineChanged(panel_no, True)
            Else
                'パネルがすでに初期化済みの場合
                If Not CallMonitor(panel_no, fOnline, True) Then
                    disp = False
                End If
            End If
            'パネル固有処理
            Select Case panel_no
                ' The encoder step is hidden online and the reset step hidden offline. The finish
                ' panel is reset to the Finish option each time it is added.
                Case WizardPanelName.EncoderTypePanel
                    'オンラインの場合は、エンコーダタイプは非表示
                    If fOnline Then
                        disp = False
                    End If
                Case WizardPanelName.DriverReset
                    'オフラインの場合は、ドライバリセットアイテムは非表示
                    If Not fOnline Then
                        disp = False
                    End If
                Case WizardPanelName.WizardFinishPanel
                    WizardFinish.RadioButton_Checked(UscWizFin.SelectType.Finish)
            End Select
            'パネルの表示が必要な場合
            If disp Then
                StepList.Add(panel_no)
            End If
            'StepListを再作成
            Call MakeStepList(panel_no)
        End If

    End Sub

    Private Function InitWizardPanel(ByRef panel_no As WizardPanelName) As Boolean

        ' Creates the panel only if it does not exist yet and returns True just in that case, so
        ' event handlers are attached once. Gear and scale panels first ensure the encoder panel
        ' exists, and gear 2 also the scale panel, because their constructors read
        ' EncoderResolution and ScaleRatio.
        Dim bRet As Boolean = False

        Select Case panel_no
            Case WizardPanelName.SelectParameterPanel
                If SelectParameter Is Nothing Then
                    SelectParameter = New UscSelPara(panel_no, fOnline)
                    bRet = True
                End If
            Case WizardPanelName.ControlModePanel
                If ControlMode Is Nothing Then
                    ControlMode = New UscSel4(panel_no, fOnline)
                    AddHandler ControlMode.SelectChanged, AddressOf pnlMain_SelectChanged
                    bRet = True
                End If
            Case WizardPanelName.RotateDirectionPanel
                If RotateDirection Is Nothing Then
                    RotateDirection = New UscSel2Mon(panel_no, fOnline)
                    AddHandler RotateDirection.SelectChanged, AddressOf pnlMain_SelectChanged
                    bRet = True
                End If
            Case WizardPanelName.EncoderTypePanel
                If EncoderType Is Nothing Then
                    EncoderType = New UscEncTyp(panel_no, fOnline)
                    bRet = True
                End If
            Case WizardPanelName.PulseCommandInputPanel
                If PulseCommandInput Is Nothing Then
                    PulseCommandInput = New UscSel2Mon(panel_no, fOnline)
                    AddHandler PulseCommandInput.SelectChanged, AddressOf pnlMain_SelectChanged
                    bRet = True
                End If
            Case WizardPanelName.PulseCommandModePanel
                If PulseCommandMode Is Nothing Then
                    PulseCommandMode = New UscSel3Mon(panel_no, fOnline)
                    AddHandler PulseCommandMode.CheckedChanged, AddressOf pnlMain_CheckedChanged
                    AddHandler PulseCommandMode.SelectChanged, AddressOf pnlMain_SelectChanged
                    bRet = True
                End If
            Case WizardPanelName.ElectricGearRatioPanel
                Call InitWizardPanel(WizardPanelName.EncoderTypePanel)
                If ElectricGearRatio Is Nothing Then
                    ElectricGearRatio = New UscEleGear(panel_no, fOnline, EncoderType.EncoderResolution)
                    AddHandler ElectricGearRatio.SelectChanged, AddressOf pnlMain_SelectChanged
                    AddHandler ElectricGearRatio.ValueChanged, AddressOf pnlMain_ValueChanged
                    AddHandler ElectricGearRatio.RatioChanged, AddressOf pnlMain_RatioChanged
                    AddHandler ElectricGearRatio.RpmChanged, AddressOf pnlMain_RpmChanged
                    bRet = True
                End If
            Case WizardPanelName.VelocityCommandSelectionPanel
                If VelocityCommandSelection Is Nothing Then
                    VelocityCommandSelection = New UscSel4(panel_no, fOnline)
                    AddHandler VelocityCommandSelection.SelectChanged, AddressOf pnlMain_SelectChanged
                    bRet = True
                End If
            Case WizardPanelName.VelocityAnalogCommandPanel
                If VelocityAnalogCommand Is Nothing Then
                    VelocityAnalogCommand = New UscAnaCom(panel_no, fOnline)
                    AddHandler VelocityAnalogCommand.CheckedChanged, AddressOf pnlMain_CheckedChanged
                    AddHandler VelocityAnalogCommand.ValueChanged, AddressOf pnlMain_ValueChanged
                    bRet = True
                End If
            Case WizardPanelName.VelocityInternalCommandPanel
                If VelocityInternalCommand Is Nothing Then
                    VelocityInternalCommand = New UscVelIntCom(panel_no, fOnline)
                    AddHandler VelocityInternalCommand.ValueChanged, AddressOf uscVelIntCom_ValueChanged
                    bRet = True
                End If
            Case WizardPanelName.TorqueVelocityLimitPanel
                If TorqueVelocityLimit Is Nothing Then
                    TorqueVelocityLimit = New UscTorVelLim(panel_no, fOnline)
                    AddHandler TorqueVelocityLimit.SelectChanged, AddressOf pnlMain_SelectChanged
                    AddHandler TorqueVelocityLimit.ValueChanged, AddressOf pnlMain_ValueChanged
                    bRet = True
                End If
            Case WizardPanelName.TorqueAnalogCommandPanel
                If TorqueAnalogCommand Is Nothing Then
                    TorqueAnalogCommand = New UscAnaCom(panel_no, fOnline)
                    AddHandler TorqueAnalogCommand.CheckedChanged, AddressOf pnlMain_CheckedChanged
                    AddHandler TorqueAnalogCommand.ValueChanged, AddressOf pnlMain_ValueChanged
                    bRet = True
                End If
            Case WizardPanelName.TorqueAnalogLimitPanel
                If TorqueAnalogLimit Is Nothing Then
                    TorqueAnalogLimit = New UscAnaCom(panel_no, fOnline)
                    AddHandler TorqueAnalogLimit.CheckedChanged, AddressOf pnlMain_CheckedChanged
                    AddHandler TorqueAnalogLimit.ValueChanged, AddressOf pnlMain_ValueChanged
                    bRet = True
                End If
            Case WizardPanelName.ScaleTypePanel
                If ScaleType Is Nothing Then
                    ScaleType = New UscSel3Mon(panel_no, fOnline)
                    AddHandler ScaleType.SelectChanged, AddressOf pnlMain_SelectChanged
                    AddHandler ScaleType.CheckedChanged, AddressOf pnlMain_CheckedChanged
                    bRet = True
                End If
            Case WizardPanelName.ScaleDirectionPanel
                If ScaleDirection Is Nothing Then
                    ScaleDirection = New UscScaDir(panel_no, fOnline)
                    AddHandler ScaleDirection.SelectChanged, AddressOf pnlMain_SelectChanged
                    bRet = True
                End If
            Case WizardPanelName.ScaleDividingRatioPanel
                Call InitWizardPanel(WizardPanelName.EncoderTypePanel)
                If ScaleDividingRatio Is Nothing Then
                    ScaleDividingRatio = New UscScaDivRat(panel_no, fOnline, EncoderType.EncoderResolution)
                    AddHandler ScaleDividingRatio.SelectChanged, AddressOf pnlMain_SelectChanged
                    AddHandler ScaleDividingRatio.ValueChanged, AddressOf pnlMain_ValueChanged
                    AddHandler ScaleDividingRatio.LabelChanged, AddressOf uscScaDivRat_LabelChanged
                    bRet = True
                End If
            Case WizardPanelName.ElectricGearRatio2Panel
                Call InitWizardPanel(WizardPanelName.EncoderTypePanel)
                Call InitWizardPanel(WizardPanelName.ScaleDividingRatioPanel)
                If ElectricGearRatio2 Is Nothing Then
                    ElectricGearRatio2 = New UscEleGear2(panel_no, fOnline, EncoderType.EncoderResolution, ScaleDividingRatio.ScaleRatio)
                    AddHandler ElectricGearRatio2.ValueChanged, AddressOf pnlMain_ValueChanged
                    AddHandler ElectricGearRatio2.RatioChanged, AddressOf pnlMain_RatioChanged
                    AddHandler ElectricGearRatio2.RpmChanged, AddressOf pnlMain_RpmChanged
                    bRet = True
                End If
            Case WizardPanelName.WizardFinishPanel
                If WizardFinish Is Nothing Then
                    WizardFinish = New UscWizFin(panel_no, fOnline)
                    bRet = True
                End If
        End Select

        Return bRet

    End Function

    Private Sub RemoveStepList(ByVal panel_no As WizardPanelName)

        ' Truncates StepList after the last occurrence of panel_no. For [0,1,2,3] and panel 1, i =
        ' 1 and Cnt = 3 - 1 = 2, so indices 2 and 3 are removed. When the panel is absent the loop
        ' ends with i = -1 and nothing is removed.
        Dim i As Integer
        Dim Cnt As Integer = StepList.Count - 1

        For i = StepList.Count - 1 To 0 Step -1
            If StepList(i) = panel_no Then
                Cnt -= i
                Exit For
            End If
        Next
        If i >= 0 AndAlso Cnt > 0 Then
            StepList.RemoveRange(i + 1, Cnt)
        End If

    End Sub

    ''' <summary>
    ''' Only the four branching panels rebuild the flow. Every other id returns before the flow
    ''' strip is redrawn.
    ''' </summary>
    Private Sub MakeStepList(ByRef panel_no As WizardPanelName)

        Select Case panel_no
            Case WizardPanelName.SelectParameterPanel
                MakeStepList_SelPara()
            Case WizardPanelName.ControlModePanel
                MakeStepList_ConMod(ControlMode.SelectNo)
            Case WizardPanelName.VelocityCommandSelectionPanel
                MakeStepList_VelComSel(VelocityCommandSelection.SelectNo)
            Case WizardPanelName.TorqueVelocityLimitPanel
                MakeStepList_TorVelLim(TorqueVelocityLimit.SelectNo)
            Case Else
                Exit Sub
        End Select
        WizardFlowRefresh()
        tlpFlow.Refresh()

    End Sub

    Private Sub MakeStepList_SelPara()

        'パラメータ読込制御パネルのアイテムをフローから削除
        '制御モード選択パネルに固定
        RemoveStepList(WizardPanelName.SelectParameterPanel)
        AddStepList(WizardPanelName.ControlModePanel)

    End Sub

    ''' <summary>
    ''' Online, choosing a mode index that differs from the amplifier's current mode in
    ''' GLB_Amplifier(0) ends the flow with the reset step. Otherwise modes 0 and 3 append their
    ''' fixed panel chain, and modes 1 and 2 append a selection panel whose own MakeStepList adds
    ''' the rest.
    ''' </summary>
    Private Sub MakeStepList_ConMod(ByRef sel_no As Integer)

        '制御モードパネルのアイテムをフローから削除し、再形成する
        RemoveStepList(WizardPanelName.ControlModePanel)
        If fOnline AndAlso sel_no <> GLB_Amplifier(0).Value Then
            'アンプとGUIの制御モードが異なる場合
            AddStepList(WizardPanelName.DriverReset)
            Exit Sub
        End If
        AddStepList(WizardPanelName.RotateDirectionPanel)
        AddStepList(WizardPanelName.EncoderTypePanel)
        Select Case sel_no
            Case 0
                AddStepList(WizardPanelName.PulseCommandInputPanel)
                AddStepList(WizardPanelName.PulseCommandModePanel)
                AddStepList(WizardPanelName.ElectricGearRatioPanel)
                AddStepList(WizardPanelName.WizardFinishPanel)
                ' Modes 0 and 3 end with the finish step here, so the reset check runs at once;
                ' modes 1 and 2 reach it through their sub-branch.
                MaketmpStepList()
            Case 1
                AddStepList(WizardPanelName.VelocityCommandSelectionPanel)
            Case 2
                AddStepList(WizardPanelName.TorqueVelocityLimitPanel)
            Case 3
                AddStepList(WizardPanelName.ScaleTypePanel)
                AddStepList(WizardPanelName.ScaleDirectionPanel)
                AddStepList(WizardPanelName.ScaleDividingRatioPanel)
                AddStepList(WizardPanelName.PulseCommandInputPanel)
                AddStepList(WizardPanelName.PulseCommandModePanel)
                AddStepList(WizardPanelName.ElectricGearRatio2Panel)
                AddStepList(WizardPanelName.WizardFinishPanel)
                MaketmpStepList()

        End Select

    End Sub

    ''' <summary>
    ''' Selection 2 lists internal speeds before the analog command step. Any other value returns
    ''' right after truncation, with no finish step appended.
    ''' </summary>
    Private Sub MakeStepList_VelComSel(ByRef sel_no As Integer)

        'VelocityCommandSelectionPanel で選択されたモードのアイテムをフローから削除し、再形成する
        RemoveStepList(WizardPanelName.VelocityCommandSelectionPanel)
        Select Case sel_no
            Case 0
                AddStepList(WizardPanelName.VelocityAnalogCommandPanel)
            Case 1
                AddStepList(WizardPanelName.VelocityInternalCommandPanel)
            Case 2
                AddStepList(WizardPanelName.VelocityInternalCommandPanel)
                AddStepList(WizardPanelName.VelocityAnalogCommandPanel)
            Case 3
                AddStepList(WizardPanelName.VelocityInternalCommandPanel)
            Case Else
                Exit Sub
        End Select
        AddStepList(WizardPanelName.WizardFinishPanel)
        MaketmpStepList()

    End Sub

    ''' <summary>
    ''' The shared analog command panel gets Sel2Flg False for selections 0 and 1 and True for 2,
    ''' which also adds the analog limit step.
    ''' </summary>
    Private Sub MakeStepList_TorVelLim(ByRef sel_no As Integer)

        'TorqueVelocityLimitPanel で選択されたモードのアイテムをフローから削除し、再形成する
        RemoveStepList(WizardPanelName.TorqueVelocityLimitPanel)

        Select Case sel_no
            Case 0,
                 1
                AddStepList(WizardPanelName.TorqueAnalogCommandPanel)
                TorqueAnalogCommand.Sel2Flg = False
            Case 2
                AddStepList(WizardPanelName.TorqueAnalogCommandPanel)
                TorqueAnalogCommand.Sel2Flg = True
                AddStepList(WizardPanelName.TorqueAnalogLimitPanel)
            Case Else
                Exit Sub
        End Select
        AddStepList(WizardPanelName.WizardFinishPanel)
        MaketmpStepList()

    End Sub

    ''' <summary>
    ''' Online, scans every step except control mode for parameters differing from GLB_PrevUserData.
    ''' Any difference swaps the final finish step for reset plus finish. The first differing
    ''' parameter flagged resetf also parks the steps after its panel in tmpStepList. With last = 4
    ''' and that change on the step at i = 2, paraIndex_Last = 3 and removeCount = 4 - 2 = 2.
    ''' </summary>
    Private Sub MaketmpStepList()

        '' 制御モード変更により不要となったアイテムを保持し、
        '' 初期表示に存在するアイテムに戻り時に再選択する
        Dim i, j, last As Integer
        Dim paraIndex_Last As Integer = -1
        Dim removeCount As Integer = 0
        Dim reset As Boolean = False

        'オンラインの場合、GLB_PrevUserData(GLB_axis_no, ?, ?)を基準に
        '制御モードによって不要なアイテムを検出する
        last = StepList.Count - 1
        For i = 0 To last
            If StepList(i) = WizardPanelName.ControlModePanel Then
                '制御モードは必ず表示し、再選択できなければならない
            Else
                For j = 0 To GLB_WizardSetting(StepList(i)).use_para.Length - 1
                    Dim para As WizardPara = GLB_WizardSetting(StepList(i)).use_para(j)
                    'ドライバリセットが必要なアイテムを検索
                    If fOnline AndAlso
                        para.assortment >= 0 And para.no >= 0 AndAlso
                            GLB_user_data(para.assortment, para.no) <> GLB_PrevUserData(GLB_axis_no, para.assortment, para.no) Then
                        reset = True
                        If para.resetf Then
                            paraIndex_Last = i + 1
                            removeCount = last - i
                            Exit For
                        End If
                    End If
                Next
                If paraIndex_Last > 0 Then
                    Exit For
                End If
            End If
        Next

        'ドライバリセット状態を更新
        If reset Then
            ' The finish step is removed first so that the reset step and a new finish step land
            ' in that order at the end.
            StepList.RemoveAt(StepList.Count - 1)
            AddStepList(WizardPanelName.DriverReset)
            AddStepList(WizardPanelName.WizardFinishPanel)
        End If

        '不要なアイテムがある場合
        If paraIndex_Last > 0 AndAlso removeCount > 0 Then
            ' CopyTo copies removeCount entries starting at paraIndex_Last into the new array
            ' before RemoveRange drops the same range from StepList.
            tmpStepList = New WizardPanelName(removeCount - 1) {}
            StepList.CopyTo(paraIndex_Last, tmpStepList, 0, removeCount)
            StepList.RemoveRange(paraIndex_Last, removeCount)
        Else
            tmpStepList = {}
        End If

        'リセットが必要になった場合
        If i <= last Then
            AddStepList(WizardPanelName.DriverReset)
        End If

    End Sub

    ''' <summary>
    ''' Runs after each edit on a panel. Without a reset-flagged parameter, a value change makes
    ''' sure the reset step sits before the finish step, inside tmpStepList if steps are parked or
    ''' in StepList otherwise. With one, a change parks the steps after this panel and appends the
    ''' reset step, and a later state without such a change brings the parked steps back.
    ''' </summary>
    Private Sub MakeStepList_ResetOrNot(ByVal panel_no As WizardPanelName)

        Dim i As Integer
        Dim val_chg As Boolean = False
        Dim reset As Boolean = False
        Dim reset_exec_must As Boolean = False
        Dim paraIndex_Last As Integer = -1
        Dim reviveCount As Integer = 0

        '制御モードパネルの場合、
        'MakeStepList_ConMod が呼ばれるため実行しない
        If panel_no = WizardPanelName.ControlModePanel Then
            Exit Sub
        End If

        'ドライバリセットが必要となるかを検出する
        For i = 0 To GLB_WizardSetting(panel_no).use_para.Length - 1
            Dim para As WizardPara = GLB_WizardSetting(panel_no).use_para(i)
            '変更があったか
            If fOnline AndAlso
                    para.assortment >= 0 And para.no >= 0 AndAlso
                    GLB_user_data(para.assortment, para.no) <> GLB_PrevUserData(GLB_axis_no, para.assortment, para.no) Then
                val_chg = True
            End If
            'ドライバリセットが必要かを検出
            If para.resetf Then
                reset = True
                If val_chg Then
                    reset_exec_must = True
                    Exit For
                End If
            End If
        Next

        If Not reset Then
            If tmpStepList.Length > 0 Then
                'ドライバリセットは行われない場合で、パラメータが前回値と異なる
                If val_chg Then
                    'ドライバリセットアイテムが存在しない場合
                    '(templist にはドライバリセットアイテムが存在するため)
                    reviveCount = tmpStepList.Length
                    ' Looks at the entry before the final finish step. If it is not the reset
                    ' step, the array grows by one and its last two slots become reset and finish,
                    ' overwriting the old final entry.
                    If tmpStepList(reviveCount - 2) <> WizardPanelName.DriverReset Then
                        ReDim Preserve tmpStepList(reviveCount)
                        'ドライバリセットアイテムをtmpStepList に追加
                        tmpStepList(reviveCount - 1) = WizardPanelName.DriverReset
                        tmpStepList(reviveCount) = WizardPanelName.WizardFinishPanel
                    End If
                End If
            Else
                'ドライバリセットは行われない場合
                If val_chg AndAlso
                    StepList(StepList.Count - 2) <> WizardPanelName.DriverReset Then
                    'ドライバリセットアイテムが存在しない場合
                    StepList.RemoveAt(StepList.Count - 1)
                    ' Reset goes in before a new finish step, after the old finish step has been
                    ' removed just above.
                    AddStepList(WizardPanelName.DriverReset)
                    AddStepList(WizardPanelName.WizardFinishPanel)

                    WizardFlowRefresh()
                    tlpFlow.Refresh()
                End If

            End If
            Exit Sub
        End If


        '' ドライバリセットが行われる場合

        'ドライバリセットが必要なアイテムの検索
        reviveCount = StepList.Count - 1
        ' Searching from the end finds the panel's last position. With Count 6 and the panel at 2,
        ' paraIndex_Last = 3 and reviveCount = 5 - 2 = 3, the number of steps after it.
        For i = reviveCount To 0 Step -1
            If StepList(i) = panel_no Then
                paraIndex_Last = i + 1
                reviveCount -= i
                Exit For
            End If
        Next

        If reset_exec_must Then
            '変更があるアイテムの再検索
            If tmpStepList.Length > 0 Then
                ' Steps are already parked, so nothing more is moved and the flow strip is not
                ' redrawn.
                Exit Sub
            Else
                '不要なアイテムをtmpStepList に追加
                If paraIndex_Last > 0 AndAlso reviveCount > 0 Then
                    tmpStepList = New WizardPanelName(reviveCount - 1) {}
                    StepList.CopyTo(paraIndex_Last, tmpStepList, 0, reviveCount)
                    StepList.RemoveRange(paraIndex_Last, reviveCount)
                Else
                    tmpStepList = {}
                End If
                '仮リストにドライバリセットアイテムを追加
                AddStepList(WizardPanelName.DriverReset)
            End If
        Else
            '不要となったアイテムをtmpStepList から戻す
            If tmpStepList.Length > 0 Then
                'リセットが必要な状態で既にtmpStepList が存在している場合
                If paraIndex_Last > 0 AndAlso reviveCount > 0 Then
                    ' The steps now after the panel are dropped before the parked ones are
                    ' appended in their original order.
                    StepList.RemoveRange(paraIndex_Last, reviveCount)
                End If
                StepList.AddRange(tmpStepList)
                tmpStepList = {}
            End If
        End If

        WizardFlowRefresh()
        tlpFlow.Refresh()

    End Sub

#Region "Monitor:Wizard内のパネル情報を更新します"

    ''' <summary>
    ''' Only once the flow has more than one step, the caption becomes the resource template with
    ''' %FILE% replaced by strFrom, followed by the control mode text when one is available.
    ''' </summary>
    Public Sub UpdCaption(ByRef strFrom As String)

        If StepList.Count > 1 Then
            Dim ControlMode As String = Replace(rm.GetString("FrmWizard_UpdCaption_Param"), "%FILE%", strFrom)
            Dim SelCtrlMode As String = GetControlModeString(GLB_Amplifier(0).Value)
            If SelCtrlMode <> "" Then
                SelCtrlMode = "  " + rm.GetString("FrmWizard_UpdCaption_ContorlMode") + SelCtrlMode
            End If
            Me.Text = ControlMode + SelCtrlMode
        End If

    End Sub

    ''' <summary>
    ''' Maps mode 0 to 3 to the caption of the matching radio button on the control mode panel. It
    ''' returns an empty string offline, for other values, or when reading the panel throws, because
    ''' the exception is swallowed.
    ''' </summary>
    Private Function GetControlModeString(ByRef ModeNo As Integer) As String

        Dim GetControlMode As String = ""

        If fOnline Then
            Try
                Select Case ModeNo
                    Case 0
                        GetControlMode = ControlMode.RadioButton1.Text
                    Case 1
                        GetControlMode = ControlMode.RadioButton2.Text
                    Case 2
                        GetControlMode = ControlMode.RadioButton3.Text
                    Case 3
                        GetControlMode = ControlMode.RadioButton4.Text
                End Select
            Catch ex As Exception
            End Try
        End If

        Return GetControlMode

    End Function

    ''' <summary>
    ''' Draws four flow boxes starting one step before the current one and highlights the current
    ''' step. With StepNo 3 in a seven-step list, flowNo starts at 2, the boxes read steps 3 to 6
    ''' and the second box is highlighted.
    ''' </summary>
    Private Sub WizardFlowRefresh()

        'ヘッダ表示
        lblStepNo.Text = String.Format("{0,3} / {1,-3}", StepNo + 1, StepList.Count)
        'フロー表示
        Dim flowNo As Integer = StepNo - 1 : If flowNo < 0 Then flowNo = 0
        Dim StepListLast As Integer = StepList.Count - 1
        ' Nothing is drawn or retitled when StepNo lies past the end of StepList.
        If StepNo >= flowNo AndAlso StepNo <= StepListLast Then
            tlpFlow.SuspendLayout()

            If flowNo <= 0 Then
                PicArrow0.Visible = False
            Else
                PicArrow0.Visible = True
            End If

            Dim StepTitle As String = rm.GetString("FrmFitGain_StepTitle")
            For i As Integer = 0 To m_StepMax
                ' The arrow after a box is hidden from the last step on, and boxes past the end
                ' are hidden.
                If flowNo >= StepListLast Then
                    picArrow(i).Visible = False
                Else
                    picArrow(i).Visible = True
                End If
                If flowNo > StepListLast Then
                    lblFlow(i).Visible = False
                Else
                    lblFlow(i).Text = StepTitle & (flowNo + 1).ToString
                    ' Titles and messages exist only for ids below GLB_WizardSettingCount; higher
                    ' ids show just the step number.
                    If CInt(StepList(flowNo)) < GLB_WizardSettingCount Then
                        lblFlow(i).Text &= ControlChars.NewLine & GLB_WizardSetting(StepList(flowNo)).title
                    End If
                    lblFlow(i).Visible = True
                    Select Case StepList(flowNo)
                        Case WizardPanelName.WizardFinishPanel
                            ' The "Dash" tag makes lblFlow_Paint draw the finish step's border
                            ' dashed.
                            lblFlow(i).Tag = "Dash"
                        Case Else
                            lblFlow(i).Tag = ""
                    End Select
                    If StepNo = flowNo Then
                        lblFlow(i).BackColor = m_SelectionBackColor
                        lblFlow(i).ForeColor = m_SelectionForeColor
                        If CInt(StepList(flowNo)) < GLB_WizardSettingCount Then
                            lblStepInfo.Text = GLB_WizardSetting(StepList(flowNo)).message
                        Else
                            lblStepInfo.Text = ""
                        End If
                    Else
                        lblFlow(i).BackColor = m_BackColor
                        lblFlow(i).ForeColor = m_ForeColor
                    End If
                End If
                flowNo += 1
            Next
            tlpFlow.ResumeLayout()

            'ボタン表示
            If StepNo <= 0 Then
                BtnStepNext.Focus()
                BtnStepBack.Visible = False
            Else
                BtnStepBack.Visible = True
            End If
            ' On the reset step, Back is hidden and Next shows the stop text; on the finish step,
            ' Next shows the end text.
            Select Case StepList(StepNo)
                Case WizardPanelName.DriverReset
                    BtnStepBack.Visible = False
                    BtnStepNext.Text = rm.GetString("FrmFitGain_BtnStepNext_Stop")
                Case WizardPanelName.WizardFinishPanel
                    BtnStepNext.Text = rm.GetString("FrmFitGain_BtnStepNext_End")
                Case Else
                    BtnStepNext.Text = rm.GetString("FrmFitGain_BtnStepNext_Text")
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Returns False for a negative target, and also for a target past the end after StepNo has
    ''' been set to it. Callers close the form on False. Asking for the current step only repaints
    ''' and returns True.
    ''' </summary>
    Private Function WizardPanelRefresh(ByVal newStepNo As Integer) As Boolean

        Dim bRet As Boolean = False

        If newStepNo >= 0 Then
            If StepNo <> newStepNo Then
                StepNo = newStepNo
                If StepList.Count <= StepNo Then
                    Exit Function
                End If
                'ヘッダ・フロー表示
                WizardFlowRefresh()
                '表示するパネルを切り替える
                Select Case StepList(StepNo)
                    Case WizardPanelName.SelectParameterPanel
                        Call ChangePanel(SelectParameter)
                    Case WizardPanelName.ControlModePanel
                        Call ChangePanel(ControlMode)
                    Case WizardPanelName.RotateDirectionPanel
                        Call ChangePanel(RotateDirection)
                    Case WizardPanelName.EncoderTypePanel
                        Call ChangePanel(EncoderType)
                    Case WizardPanelName.PulseCommandInputPanel
                        Call ChangePanel(PulseCommandInput)
                    Case WizardPanelName.PulseCommandModePanel
                        Call ChangePanel(PulseCommandMode)
                    Case WizardPanelName.ElectricGearRatioPanel
                        Call ChangePanel(ElectricGearRatio)
                    Case WizardPanelName.VelocityCommandSelectionPanel
                        Call ChangePanel(VelocityCommandSelection)
                    Case WizardPanelName.VelocityAnalogCommandPanel
                        Call ChangePanel(VelocityAnalogCommand)
                    Case WizardPanelName.VelocityInternalCommandPanel
                        Call ChangePanel(VelocityInternalCommand)
                    Case WizardPanelName.TorqueVelocityLimitPanel
                        Call ChangePanel(TorqueVelocityLimit)
                    Case WizardPanelName.TorqueAnalogCommandPanel
                        Call ChangePanel(TorqueAnalogCommand)
                    Case WizardPanelName.TorqueAnalogLimitPanel
                        Call ChangePanel(TorqueAnalogLimit)
                    Case WizardPanelName.ScaleTypePanel
                        Call ChangePanel(ScaleType)
                    Case WizardPanelName.ScaleDirectionPanel
                        Call ChangePanel(ScaleDirection)
                    Case WizardPanelName.ScaleDividingRatioPanel
                        Call ChangePanel(ScaleDividingRatio)
                    Case WizardPanelName.ElectricGearRatio2Panel
                        Call ChangePanel(ElectricGearRatio2)
                    Case WizardPanelName.DriverReset
                        Call ChangePanel(tlpMain)
                    Case WizardPanelName.WizardFinishPanel
                        Call ChangePanel(WizardFinish)
                    Case Else
                        ' Ids with no panel leave the content area empty.
                        pnlMain.Controls.Clear()
                End Select
                'フロー上のカレントパネルを初期化
                CallMonitor(StepList(StepNo), fOnline, False)
            End If
            Me.Refresh()
            bRet = True
        End If

        Return bRet

    End Function

    ''' <summary>
    ''' Late-bound on Object: replaces the content area's child with the given control and docks it
    ''' to fill the area.
    ''' </summary>
    Private Sub ChangePanel(ByRef obj As Object)
        pnlMain.Controls.Clear()
        obj.Parent = Me.pnlMain
        pnlMain.Controls.Add(obj)
        obj.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' パネルのモニタ処理を呼び出す
    ''' </summary>
    ''' <param name="panel_no"></param>
    ''' <param name="com_state"></param>
    ''' <param name="initf"></param>
    ''' <remarks></remarks>

    Private Function CallMonitor(ByRef panel_no As WizardPanelName,
                                 ByRef com_state As Boolean,
                                 ByRef initf As Boolean) As Boolean

        ' Calls the panel's Monitor with the online flag; the gear and scale panels also get the
        ' encoder resolution and scale ratio. It then re-syncs the panel's controls from
        ' GLB_user_data through pnlMain_DetermineChanged. Returns False only for an id with no
        ' panel, and the panel must already exist.
        Dim CallMonitorReturn As Boolean = True

        Select Case panel_no
            Case WizardPanelName.SelectParameterPanel
                SelectParameter.Monitor(com_state)
            Case WizardPanelName.ControlModePanel
                ControlMode.Monitor(com_state)
            Case WizardPanelName.RotateDirectionPanel
                RotateDirection.Monitor(com_state)
            Case WizardPanelName.EncoderTypePanel
                EncoderType.Monitor(com_state)
            Case WizardPanelName.PulseCommandInputPanel
                PulseCommandInput.Monitor(com_state)
            Case WizardPanelName.PulseCommandModePanel
                PulseCommandMode.Monitor(com_state)
            Case WizardPanelName.ElectricGearRatioPanel
                ElectricGearRatio.Monitor(com_state, EncoderType.EncoderResolution)
            Case WizardPanelName.VelocityCommandSelectionPanel
                VelocityCommandSelection.Monitor(com_state)
            Case WizardPanelName.VelocityAnalogCommandPanel
                VelocityAnalogCommand.Monitor(com_state)
            Case WizardPanelName.VelocityInternalCommandPanel
                VelocityInternalCommand.Monitor(com_state)
            Case WizardPanelName.TorqueVelocityLimitPanel
                TorqueVelocityLimit.Monitor(com_state)
            Case WizardPanelName.TorqueAnalogCommandPanel
                TorqueAnalogCommand.Monitor(com_state)
            Case WizardPanelName.TorqueAnalogLimitPanel
                TorqueAnalogLimit.Monitor(com_state)
            Case WizardPanelName.ScaleTypePanel
                ScaleType.Monitor(com_state)
            Case WizardPanelName.ScaleDirectionPanel
                ScaleDirection.Monitor(com_state)
            Case WizardPanelName.ScaleDividingRatioPanel
                ScaleDividingRatio.Monitor(com_state, EncoderType.EncoderResolution)
            Case WizardPanelName.ElectricGearRatio2Panel
                ElectricGearRatio2.Monitor(com_state, EncoderType.EncoderResolution, ScaleDividingRatio.ScaleRatio)
            Case WizardPanelName.DriverReset
                DriveResetMonitor(com_state)
            Case WizardPanelName.WizardFinishPanel
                WizardFinish.Monitor(com_state)
            Case Else
                CallMonitorReturn = False
        End Select

        pnlMain_DetermineChanged(panel_no, initf)

        Return CallMonitorReturn

    End Function

    Private Sub DriveResetMonitor(ByRef com_state As Boolean)

        ' Moves the reset display one state per call while the reset table is shown and no save is
        ' running. None goes to Step1. Step1 goes to Step2 online or Step3 offline, but only once
        ' WizardEndState is Reset. Step2 goes to Step3 after going offline, and Step3 goes back to
        ' None when the end state leaves Reset. Labels are recoloured only when the state changed.
        Dim i As Integer
        Dim preResetState As resetstate = DrvRstState

        If tlpMain.Visible Then
            If WaitFlg = False Then
                Select Case DrvRstState
                    Case resetstate.None
                        DrvRstState = resetstate.Step1
                    Case resetstate.Step1
                        If WizardEndState = endstate.Reset Then
                            If fOnline Then
                                DrvRstState = resetstate.Step2
                            Else
                                DrvRstState = resetstate.Step3
                            End If
                        End If
                    Case resetstate.Step2
                        If Not fOnline Then
                            DrvRstState = resetstate.Step3
                        End If
                    Case resetstate.Step3
                        If WizardEndState <> endstate.Reset Then
                            DrvRstState = resetstate.None
                        End If
                End Select
                If preResetState <> DrvRstState Then
                    For i = 0 To lblMain.Length - 1
                        ' The enum is compared with an integer: Step1 is 1, so label index 0 is
                        ' highlighted in Step1 and no label in None.
                        If DrvRstState = i + 1 Then
                            lblMain(i).BackColor = m_SelectionBackColor
                            lblMain(i).ForeColor = m_SelectionForeColor
                            lblMainInfo(i).BackColor = m_SelectionBackColor
                            lblMainInfo(i).ForeColor = m_SelectionForeColor
                        Else
                            lblMain(i).BackColor = m_BackColor
                            lblMain(i).ForeColor = m_ForeColor
                            lblMainInfo(i).BackColor = m_BackColor
                            lblMainInfo(i).ForeColor = m_ForeColor
                        End If
                    Next
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Posts a non-empty msg to the parent's status text and shows the wait cursor when SW is True,
    ''' the default cursor otherwise.
    ''' </summary>
    Private Sub working(ByRef msg As String, ByRef SW As Boolean)

        If msg <> "" Then
            Panaterm.UpdStat(msg)
        End If

        If SW Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If

    End Sub

#End Region

#Region "Step Control"

    ''' <summary>
    ''' Shrinks the rectangle by the pen width so the right and bottom edges are drawn inside the
    ''' label; a "Dash" tag gives a dashed border.
    ''' </summary>
    Private Sub lblFlow_Paint(sender As Object, e As PaintEventArgs) Handles lblFlow1.Paint, lblFlow2.Paint, lblFlow3.Paint, lblFlow4.Paint

        Dim g As Graphics = e.Graphics
        Dim p As New Pen(m_ForeColor)
        Dim r As Rectangle
        r = sender.ClientRectangle
        r.Width -= p.Width
        r.Height -= p.Width

        If sender.Tag = "Dash" Then
            p.DashStyle = Drawing2D.DashStyle.Dash
        End If
        g.DrawRectangle(p, r)
        p.Dispose()

    End Sub

    ''' <summary>
    ''' Going back onto the parameter source step asks for confirmation first. A reset step is
    ''' skipped over to the step before it. A negative target makes WizardPanelRefresh return False,
    ''' which closes the form.
    ''' </summary>
    Private Sub BtnStepBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnStepBack.Click

        Dim PreviewsStep As Integer = StepNo - 1
        Dim fSure As Boolean = True
        Dim fOK As Boolean = True
        ' Buttons and the panel stay disabled until the move is done, which keeps a second click
        ' from starting another move.
        DispChangeButton(False)

        If PreviewsStep >= 0 Then
            Select Case StepList(PreviewsStep)
                Case WizardPanelName.SelectParameterPanel
                    Dim msg As String = rm.GetString("FrmWizard_BtnStepBack_SelPara_Msg")
                    Dim ttl As String = "よろしいですか？"
                    fSure = UTY_Sure(msg, ttl)
                Case WizardPanelName.DriverReset
                    PreviewsStep -= 1
            End Select
        End If

        If fSure Then
            fOK = WizardPanelRefresh(PreviewsStep)
        End If

        DispChangeButton(True)
        If Not fOK Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' On the parameter source step, Next first reads parameters and stays put if that fails. On
    ''' the reset step, Next does not advance and closes the form instead. After moving onto the
    ''' reset or finish step the save is offered; declining or failing sets the end state to None
    ''' and, if the step before is still the old one, returns to it.
    ''' </summary>
    Private Sub BtnStepNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnStepNext.Click

        Dim CurrentStep As Integer = StepNo
        Dim NextStep As WizardPanelName
        Dim fOK, ret As Boolean
        ret = True
        fOK = True
        DispChangeButton(False)

        If StepNo < StepList.Count Then
            Select Case StepList(StepNo)
                Case WizardPanelName.SelectParameterPanel
                    ret = SetParameter()
                    fOK = True
                Case WizardPanelName.DriverReset
                    ret = False
                    fOK = False
            End Select
        End If
        If ret Then
            ' The reset display starts again from None on each move.
            DrvRstState = resetstate.None
            fOK = WizardPanelRefresh(CurrentStep + 1)
            If fOK Then
                ' Records the panel that was current before the move, so that after the save the
                ' code can tell whether the entry before the new step is still that panel.
                NextStep = StepList(CurrentStep)
                ' Holds the reset display still while the save dialogs are open.
                WaitFlg = True
                Select Case StepList(StepNo)
                    Case WizardPanelName.DriverReset
                        'ret=true:保存成功
                        'ret=false:保存失敗あるいは中断
                        ret = CBool(SaveCheck(True))
                        If ret Then
                            WizardEndState = endstate.Reset
                        Else
                            WizardEndState = endstate.None
                        End If
                    Case WizardPanelName.WizardFinishPanel
                        ret = CBool(SaveCheck(True))
                        If ret Then
                            WizardEndState = endstate.Finish
                        Else
                            WizardEndState = endstate.None
                        End If

                End Select
                WaitFlg = False
                If Not ret AndAlso NextStep = StepList(StepNo - 1) Then
                    fOK = WizardPanelRefresh(CurrentStep)
                End If
            End If

        End If

        DispChangeButton(True)
        If Not fOK Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' DoEvents lets the new enabled state repaint before a long operation and also lets other
    ''' queued messages run.
    ''' </summary>
    Private Sub DispChangeButton(ByVal state As Boolean)

        pnlMain.Enabled = state
        BtnStepBack.Enabled = state
        BtnStepNext.Enabled = state
        System.Windows.Forms.Application.DoEvents()

    End Sub


#End Region

#Region "Monitor:TIMER"

    ''' <summary>
    ''' The tick disables the timer on entry and re-arms it only at the end of a normal pass or
    ''' while StopFlg is set, so a tick cannot start while one is running. A close, a pending close
    ''' or an amplifier stop leaves it off.
    ''' </summary>
    Private Sub TimMonitorCommand_Tick(sender As Object, e As EventArgs) Handles TimMonitorCommand.Tick

        TimMonitorCommand.Enabled = False

        Dim checkAmp As Boolean

        If Me.Visible Then
            'ドライバ状態更新 *****************************************

            System.Windows.Forms.Application.DoEvents()

            'ドライバリセットなど長時間を要する処理が、通信タイムアウトやユーザー割り込みにより通信からの割り込みを許可する必要あり
            'すなわち、Timer イベントの再入を許可しないとならない
            If Panaterm.IsCloseGoing(TimMonitorCommand) OrElse ErrorClose Then
                '処理無し
            Else

                ' While a parameter read holds StopFlg, the tick only re-arms.
                If StopFlg Then
                    TimMonitorCommand.Enabled = True
                    Exit Sub
                End If

                If WizardEndState = endstate.ErrClose Then
                    Me.Close()
                    Exit Sub
                End If


                If fOnline Then
                    ' Online, GetAmpValue returns True when an error dialog asked to stop; the
                    ' wizard then closes as ComClose, which FormClosing lets through without the
                    ' save prompt.
                    checkAmp = GetAmpValue(True)
                End If

                If checkAmp Then
                    WizardEndState = endstate.ComClose
                    Me.Close()
                    Exit Sub
                End If

                UpdCaption(GLB_UserDataStat)
                ' The current panel is refreshed only while StepNo is inside the list.
                If StepList.Count > StepNo Then
                    CallMonitor(StepList(StepNo), fOnline, False)
                End If

                TimMonitorCommand.Enabled = True

            End If

        End If

    End Sub

#End Region

#Region "Action:ユーザー操作に対してパラメータ設定、初期化を行います（その他）"

    ''' <summary>
    ''' Handles radio changes on any panel. The selected index is mapped through the panel's value
    ''' array and written with ParameterChange, or the parameter is restored with ParameterReset
    ''' when the index is past the array. The flow is then rebuilt for branching panels and the need
    ''' for a reset checked again.
    ''' </summary>
    Private Sub pnlMain_SelectChanged(ByVal panel_no As Integer)

        If StopFlg Then
            Exit Sub
        End If

        Dim index As Integer
        Select Case panel_no
            Case 1
                If m_ParaValues_ConMod.Length > ControlMode.SelectNo Then
                    ParameterChange(GLB_WizardSetting(panel_no).use_para(0), m_ParaValues_ConMod(ControlMode.SelectNo), True)
                Else
                    ParameterReset(GLB_WizardSetting(panel_no).use_para(0), True)
                End If
            Case 2
                If m_ParaValues_RotDir.Length > RotateDirection.SelectNo Then
                    ParameterChange(GLB_WizardSetting(panel_no).use_para(0), m_ParaValues_RotDir(RotateDirection.SelectNo), True)
                Else
                    ParameterReset(GLB_WizardSetting(panel_no).use_para(0), True)
                End If
            Case 4
                If m_ParaValues_PulComIn.Length > PulseCommandInput.SelectNo Then
                    ParameterChange(GLB_WizardSetting(panel_no).use_para(0), m_ParaValues_PulComIn(PulseCommandInput.SelectNo), True)
                Else
                    ParameterReset(GLB_WizardSetting(panel_no).use_para(0), True)
                End If
            ' Pulse command mode radios drive use_para(1); its check box drives use_para(0) in
            ' pnlMain_CheckedChanged.
            Case 5
                If m_ParaValues_PulComMod_rb.Length > PulseCommandMode.SelectNo Then
                    ParameterChange(GLB_WizardSetting(panel_no).use_para(1), m_ParaValues_PulComMod_rb(PulseCommandMode.SelectNo), True)
                Else
                    ParameterReset(GLB_WizardSetting(panel_no).use_para(1), True)
                End If
            ' Gear ratio option 0 writes the numeric box value into use_para(1), and the other
            ' option writes 0.
            Case 6
                If ElectricGearRatio.SelectNo = 0 Then
                    index = CInt(ElectricGearRatio.nud1Value.Value)
                Else
                    index = 0
                End If
                ParameterChange(GLB_WizardSetting(panel_no).use_para(1), index, True)
            Case 7
                If m_ParaValues_VelComSel.Length > VelocityCommandSelection.SelectNo Then
                    ParameterChange(GLB_WizardSetting(panel_no).use_para(0), m_ParaValues_VelComSel(VelocityCommandSelection.SelectNo), True)
                Else
                    ParameterReset(GLB_WizardSetting(panel_no).use_para(0), True)
                End If
            Case 10
                If m_ParaValues_TorVelLim.Length > TorqueVelocityLimit.SelectNo Then
                    ParameterChange(GLB_WizardSetting(panel_no).use_para(0), m_ParaValues_TorVelLim(TorqueVelocityLimit.SelectNo), True)
                Else
                    ParameterReset(GLB_WizardSetting(panel_no).use_para(0), True)
                End If
            Case 13
                If m_ParaValues_ScaTyp_rb.Length > ScaleType.SelectNo Then
                    ParameterChange(GLB_WizardSetting(panel_no).use_para(0), m_ParaValues_ScaTyp_rb(ScaleType.SelectNo), True)
                Else
                    ParameterReset(GLB_WizardSetting(panel_no).use_para(0), True)
                End If
            Case 14
                If m_ParaValues_ScaDir_rb.Length > ScaleDirection.SelectNo Then
                    ParameterChange(GLB_WizardSetting(panel_no).use_para(0), m_ParaValues_ScaDir_rb(ScaleDirection.SelectNo), True)
                Else
                    ParameterReset(GLB_WizardSetting(panel_no).use_para(0), True)
                End If
            ' Scale dividing option 0 writes 0 into use_para(0), and the other option writes the
            ' numerator value.
            Case 15
                If ScaleDividingRatio.SelectNo = 0 Then
                    index = 0
                Else
                    index = CInt(ScaleDividingRatio.nud2Numerator.Value)
                End If
                ParameterChange(GLB_WizardSetting(panel_no).use_para(0), index, True)
        End Select

        Call MakeStepList(panel_no)
        Call MakeStepList_ResetOrNot(panel_no)

    End Sub

    ''' <summary>
    ''' Negative check indices are ignored. For the analog panels 8, 11 and 12, indices 0 and 1 set
    ''' use_para(0) and indices 2 and 3 set use_para(2), using the value at that index in
    ''' m_ParaValues_AnaCom_cb. Only the reset check follows; the flow is not rebuilt.
    ''' </summary>
    Private Sub pnlMain_CheckedChanged(ByVal panel_no As Integer, ByVal chk_no As Integer)

        If chk_no < 0 Then
            Exit Sub
        ElseIf StopFlg Then
            Exit Sub
        End If

        Select Case panel_no
            Case 5
                If m_ParaValues_PulComMod_cb.Length > chk_no Then
                    ParameterChange(GLB_WizardSetting(panel_no).use_para(0), m_ParaValues_PulComMod_cb(chk_no), True)
                Else
                    ParameterReset(GLB_WizardSetting(panel_no).use_para(0), True)
                End If
            Case 8, 11, 12
                If m_ParaValues_AnaCom_cb.Length > chk_no Then
                    If chk_no < 2 Then
                        ParameterChange(GLB_WizardSetting(panel_no).use_para(0), m_ParaValues_AnaCom_cb(chk_no), True)
                    Else
                        ParameterChange(GLB_WizardSetting(panel_no).use_para(2), m_ParaValues_AnaCom_cb(chk_no), True)
                    End If
                Else
                    If chk_no < 2 Then
                        ParameterReset(GLB_WizardSetting(panel_no).use_para(0), True)
                    Else
                        ParameterReset(GLB_WizardSetting(panel_no).use_para(2), True)
                    End If
                End If
            Case 13
                If m_ParaValues_ScaTyp_cb.Length > chk_no Then
                    ParameterChange(GLB_WizardSetting(panel_no).use_para(1), m_ParaValues_ScaTyp_cb(chk_no), True)
                Else
                    ParameterReset(GLB_WizardSetting(panel_no).use_para(1), True)
                End If
        End Select

        Call MakeStepList_ResetOrNot(panel_no)

    End Sub

    ''' <summary>
    ''' Finds which use_para a numeric box feeds by its control name; an unknown name leaves index
    ''' at -1 and nothing is written. Analog panels store the value divided by the increment and
    ''' floored, so 12.5 with increment 0.1 stores 125.
    ''' </summary>
    Private Sub pnlMain_ValueChanged(ByVal nud As NumericUpDown, ByVal panel_no As Integer)

        Dim value As Integer
        Dim index As Integer = -1

        If StopFlg Then
            Exit Sub
        End If

        Select Case panel_no
            ' On both gear panels nud1Value feeds use_para(1), nud2Numerator use_para(2) and
            ' nud2Denominator use_para(3).
            Case 6, 16
                Select Case nud.Name
                    Case "nud1Value"
                        index = 1
                    Case "nud2Numerator"
                        index = 2
                    Case "nud2Denominator"
                        index = 3
                End Select
                value = CInt(nud.Value)
            Case 8, 11, 12
                If nud.Name = "nud2_3" Then
                    index = 1
                End If
                value = CInt(Math.Floor(nud.Value / nud.Increment))
            Case 10
                ' StopFlg is raised while the twin box is set, so its own ValueChanged returns
                ' early. nud1LimVal and nud2LimPosVal both feed use_para(1) and are kept equal.
                StopFlg = True
                Select Case nud.Name
                    Case "nud1LimVal"
                        index = 1
                        TorqueVelocityLimit.nud2LimPosVal.Value = nud.Value
                    Case "nud2LimPosVal"
                        index = 1
                        TorqueVelocityLimit.nud1LimVal.Value = nud.Value
                    Case "nud2LimNegVal"
                        index = 2
                End Select
                StopFlg = False
                value = CInt(nud.Value)
            Case 15
                ' nud1Value and nud2Denominator both feed use_para(1) and mirror each other;
                ' nud2Numerator feeds use_para(0).
                StopFlg = True
                Select Case nud.Name
                    Case "nud1Value"
                        index = 1
                        ScaleDividingRatio.nud2Denominator.Value = nud.Value
                    Case "nud2Numerator"
                        index = 0
                    Case "nud2Denominator"
                        index = 1
                        ScaleDividingRatio.nud1Value.Value = nud.Value
                End Select
                StopFlg = False
                value = CInt(nud.Value)
        End Select

        If index >= 0 Then
            Try
                ParameterChange(GLB_WizardSetting(panel_no).use_para(index), value, True)
                Call MakeStepList_ResetOrNot(panel_no)

            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Grid rows carry their own category and number, so the value goes straight into GLB_user_data
    ''' and is sent without ParameterChange's equality check or a step list update.
    ''' </summary>
    Private Sub uscVelIntCom_ValueChanged(ByVal val As Integer, ByVal assortment As Integer, ByVal no As Integer)

        Dim wz_paras As WizardPara

        If StopFlg Then
            Exit Sub
        End If

        Try
            wz_paras.assortment = assortment
            wz_paras.no = no
            GLB_user_data(assortment, no) = val
            Call SendParameter(wz_paras, True)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Nonpositive ratios show the "none" text. Values above 1000 or below 0.001 show the value,
    ''' the bound and a warning in error colours; anything else shows up to four decimals. A ratio
    ''' of 0.0005 therefore shows "0.0005 &lt; 0.001" plus the warning. The tooltip repeats the
    ''' label text.
    ''' </summary>
    Private Sub pnlMain_RatioChanged(ByVal lbl As Label, ByVal panel_no As Integer, ByVal ratio As Decimal)

        Dim fOver As Boolean = False

        Try

            If ratio <= 0 Then
                lbl.Text = rm.GetString("FrmWizard_UscEleGear_lblCalcRatioVal_None")
            ElseIf ratio > 1000 Then
                lbl.Text = ratio.ToString("0.####") + " > 1000" + _
                                              rm.GetString("FrmWizard_UscEleGear_lblCalcRatioVal_Over")
                fOver = True
            ElseIf ratio < 0.001 Then
                lbl.Text = ratio.ToString("0.####") + " < 0.001" + _
                                            rm.GetString("FrmWizard_UscEleGear_lblCalcRatioVal_Less")
                fOver = True
            Else
                lbl.Text = ratio.ToString("0.####")
            End If

        Catch ex As Exception

            lbl.Text = rm.GetString("FrmWizard_UscEleGear_lblCalcRatioVal_None")

        End Try

        ToolTip1.SetToolTip(lbl, lbl.Text)

        If fOver Then
            lbl.BackColor = m_ErrBackColor
            lbl.ForeColor = m_ErrForeColor
        Else
            lbl.BackColor = m_BackColor
            lbl.ForeColor = m_ForeColor
        End If

    End Sub

    ''' <summary>
    ''' The limit comes from GetOverSpeed on the panel's use_para(4). A stored limit of 6000 gives
    ''' 5000, so 5200 rpm shows "5200 &gt; 5000" plus the warning in error colours.
    ''' </summary>
    Private Sub pnlMain_RpmChanged(ByVal lbl As Label, ByVal panel_no As Integer, ByVal rpm As Decimal)

        Dim fOver As Boolean = False

        Try

            If rpm <= 0 Then
                lbl.Text = rm.GetString("FrmWizard_UscEleGear_lblCalcRatioVal_None")
            Else
                Dim maxRpm As Decimal = GetOverSpeed(GLB_WizardSetting(panel_no).use_para(4))
                If rpm > maxRpm Then
                    lbl.Text = rpm.ToString("0") + " > " + maxRpm.ToString("0") + rm.GetString("FrmWizard_UscEleGear_lblCalcRpmVal_Over")
                    fOver = True
                Else
                    lbl.Text = rpm.ToString("0")
                End If
            End If

        Catch ex As Exception

            lbl.Text = rm.GetString("FrmWizard_UscEleGear_lblCalcRatioVal_None")

        End Try

        ToolTip1.SetToolTip(lbl, lbl.Text)

        If fOver Then
            lbl.BackColor = m_ErrBackColor
            lbl.ForeColor = m_ErrForeColor
        Else
            lbl.BackColor = m_BackColor
            lbl.ForeColor = m_ForeColor
        End If

    End Sub

    ''' <summary>
    ''' Same display rule as the gear ratio label, with the accepted range 0.025 to 160, so 200
    ''' shows "200 &gt; 160" plus the scale warning.
    ''' </summary>
    Private Sub uscScaDivRat_LabelChanged(ByVal obj As Label, ByVal panel_no As Integer, ByVal val As Decimal)

        Dim fOver As Boolean = False

        If val <= 0 Then
            obj.Text = rm.GetString("FrmWizard_UscEleGear_lblCalcRatioVal_None")
        ElseIf val > 160 Then
            obj.Text = val.ToString("0.####") + " > 160" + _
                                          rm.GetString("FrmWizard_UscScaDivRat_lblCalcRatioVal_Over")
            fOver = True
        ElseIf val < 0.025 Then
            obj.Text = val.ToString("0.####") + " < 0.025" + _
                                        rm.GetString("FrmWizard_UscScaDivRat_lblCalcRatioVal_Less")
            fOver = True
        Else
            obj.Text = val.ToString("0.####")
        End If

        ToolTip1.SetToolTip(obj, obj.Text)

        If fOver Then
            obj.BackColor = m_ErrBackColor
            obj.ForeColor = m_ErrForeColor
        Else
            obj.BackColor = m_BackColor
            obj.ForeColor = m_ForeColor
        End If

    End Sub

#End Region

#Region "Action:GLB_user_dataの変更を反映します"

    ''' <summary>
    ''' Pushes GLB_user_data into the panel's controls. StopFlg blocks re-entry here and stops the
    ''' change handlers from writing values back while controls are set. With initf True, the ranges
    ''' and formats are set as well.
    ''' </summary>
    Private Sub pnlMain_DetermineChanged(ByVal panel_no As Integer, ByVal initf As Boolean)

        If StopFlg Then
            Exit Sub
        End If
        StopFlg = True

        Dim index As Integer

        Select Case panel_no
            Case 1
                index = DetermineChange_rb(GLB_WizardSetting(panel_no).use_para(0), m_ParaValues_ConMod)
                ' Online, a control mode value missing from the value array falls back to the
                ' amplifier's current mode index.
                If fOnline AndAlso index >= m_ParaValues_ConMod.Length Then
                    index = GLB_Amplifier(0).Value
                End If
                ControlMode.RadioButton_Checked(index)
            Case 2
                index = DetermineChange_rb(GLB_WizardSetting(panel_no).use_para(0), m_ParaValues_RotDir)
                RotateDirection.RadioButton_Checked(index)
            Case 4
                index = DetermineChange_rb(GLB_WizardSetting(panel_no).use_para(0), m_ParaValues_PulComIn)
                PulseCommandInput.RadioButton_Checked(index)
            Case 5
                ' The check box is checked when the stored value differs from entry 0 of the check
                ' value array, so any nonzero value checks it.
                PulseCommandMode.CheckBox4.Checked = DetermineChange_cb(GLB_WizardSetting(panel_no).use_para(0), m_ParaValues_PulComMod_cb(0))
                index = DetermineChange_rb(GLB_WizardSetting(panel_no).use_para(1), m_ParaValues_PulComMod_rb)
                PulseCommandMode.RadioButton_Checked(index)
            Case 6
                UscEleGear_DetermineChanged(ElectricGearRatio, panel_no, initf)
            Case 7
                index = DetermineChange_rb(GLB_WizardSetting(panel_no).use_para(0), m_ParaValues_VelComSel)
                VelocityCommandSelection.RadioButton_Checked(index)
            Case 8
                If initf Then
                    VelocityAnalogCommand.InitValues(GetOverSpeed(GLB_WizardSetting(panel_no).use_para(3)))
                End If
                UscAnaCom_DetermineChanged(VelocityAnalogCommand, panel_no, initf)
            Case 9
                UscVelIntCom_DetermineChanged(VelocityInternalCommand, panel_no, initf)
            Case 10
                UscTorVelLim_DetermineChanged(TorqueVelocityLimit, panel_no, initf)
                index = DetermineChange_rb(GLB_WizardSetting(panel_no).use_para(0), m_ParaValues_TorVelLim)
                TorqueVelocityLimit.RadioButton_Checked(index)
            Case 11
                If initf Then
                    TorqueAnalogCommand.InitValues(GetTorqueLimit(GLB_WizardSetting(panel_no).use_para(3)))
                End If
                UscAnaCom_DetermineChanged(TorqueAnalogCommand, panel_no, initf)
            Case 12
                If initf Then
                    TorqueAnalogLimit.InitValues(GetOverSpeed(GLB_WizardSetting(panel_no).use_para(3)))
                End If
                UscAnaCom_DetermineChanged(TorqueAnalogLimit, panel_no, initf)
            Case 13
                ScaleType.CheckBox4.Checked = DetermineChange_cb(GLB_WizardSetting(panel_no).use_para(1), m_ParaValues_ScaTyp_cb(0))
                index = DetermineChange_rb(GLB_WizardSetting(panel_no).use_para(0), m_ParaValues_ScaTyp_rb)
                ScaleType.RadioButton_Checked(index)
            Case 14
                ' ScaleType becomes True for any nonzero use_para(1).
                ScaleDirection.ScaleType = DetermineChange_cb(GLB_WizardSetting(panel_no).use_para(1), 0)
                index = DetermineChange_rb(GLB_WizardSetting(panel_no).use_para(0), m_ParaValues_ScaDir_rb)
                ScaleDirection.RadioButton_Checked(index)
            Case 15
                UscScaDivRat_DetermineChanged(ScaleDividingRatio, panel_no, initf)
            Case 16
                UscEleGear2_DetermineChanged(ElectricGearRatio2, panel_no, initf)
        End Select

        StopFlg = False

    End Sub

    ''' <summary>
    ''' Returns the first index whose value equals the stored parameter, or values.Length when none
    ''' match. With {1, 3, 0}, a stored 3 gives 1 and a stored 2 gives 3.
    ''' </summary>
    Private Function DetermineChange_rb(ByRef paras As WizardPara, ByRef values() As Integer) As Integer

        Dim index As Integer
        For index = 0 To values.Length - 1
            If GLB_user_data(paras.assortment, paras.no) = values(index) Then
                Exit For
            End If
        Next

        Return index

    End Function

    ''' <summary>
    ''' Returns True when the stored value differs from value, and False when they are equal.
    ''' </summary>
    Private Function DetermineChange_cb(ByRef paras As WizardPara, ByRef value As Integer) As Boolean

        Dim change As Boolean
        If GLB_user_data(paras.assortment, paras.no) = value Then
            change = False
        Else
            change = True
        End If

        Return change

    End Function

    ''' <summary>
    ''' On first load, sets the numeric ranges from the parameter menu, with the value and pulse
    ''' boxes floored at 1. The pulse box maximum is 500000 when use_para(0) is 0 and 4000000
    ''' otherwise; when that maximum changes, the box is also set to it. A stored use_para(1) of 0
    ''' checks RadioButton2 if enabled, otherwise RadioButton1 is checked if enabled.
    ''' </summary>
    Private Sub UscEleGear_DetermineChanged(ByRef usc As UscEleGear, ByRef panel_no As Integer, ByRef initf As Boolean)

        Const pulseRangeL As Decimal = CDec(500000)
        Const pulseRangeH As Decimal = CDec(4000000)
        Dim maxPulseValue As Decimal = 0
        With GLB_WizardSetting(panel_no)

            usc.LoadFlg = False
            If initf Then
                usc.nud1Value.Minimum = CDec(1)
                usc.nud1Value.Maximum = CDec(GLB_ParaMenu(.use_para(1).assortment, .use_para(1).no).max_data)
                usc.nud2Numerator.Minimum = CDec(GLB_ParaMenu(.use_para(2).assortment, .use_para(2).no).min_data)
                usc.nud2Numerator.Maximum = CDec(GLB_ParaMenu(.use_para(2).assortment, .use_para(2).no).max_data)
                usc.nud2Denominator.Minimum = CDec(GLB_ParaMenu(.use_para(3).assortment, .use_para(3).no).min_data)
                usc.nud2Denominator.Maximum = CDec(GLB_ParaMenu(.use_para(3).assortment, .use_para(3).no).max_data)
                usc.nudCalcPpsVal.Minimum = CDec(1)
            End If

            If GLB_user_data(.use_para(0).assortment, .use_para(0).no) = 0 Then
                If usc.nudCalcPpsVal.Maximum <> pulseRangeL Then
                    usc.nudCalcPpsVal.Maximum = pulseRangeL
                    maxPulseValue = pulseRangeL
                End If
            Else
                If usc.nudCalcPpsVal.Maximum <> pulseRangeH Then
                    usc.nudCalcPpsVal.Maximum = pulseRangeH
                    maxPulseValue = pulseRangeH
                End If
            End If
            usc.LoadFlg = True
            If maxPulseValue > 0 Then
                usc.nudCalcPpsVal.Value = maxPulseValue
            End If

            ' nud1Value is written only for positive values, since its minimum is 1.
            If GLB_user_data(.use_para(1).assortment, .use_para(1).no) > 0 Then
                usc.nud1Value.Value = CDec(GLB_user_data(.use_para(1).assortment, .use_para(1).no))
            End If
            usc.nud2Numerator.Value = CDec(GLB_user_data(.use_para(2).assortment, .use_para(2).no))
            usc.nud2Denominator.Value = CDec(GLB_user_data(.use_para(3).assortment, .use_para(3).no))

            If GLB_user_data(.use_para(1).assortment, .use_para(1).no) = 0 AndAlso usc.RadioButton2.Enabled Then
                usc.RadioButton2.Checked = True
            Else
                If usc.RadioButton1.Enabled Then
                    usc.RadioButton1.Checked = True
                End If
            End If

        End With

    End Sub

    ''' <summary>
    ''' On first load, the box format and range come from use_para(1) scaled by the increment,
    ''' use_para(0) is forced to entry 0 of the analog value array and sent if it changed, and the
    ''' sign box is unchecked and hidden. The box shows the stored count times the increment, so 125
    ''' with 0.1 shows 12.5; pnlMain_ValueChanged reverses this.
    ''' </summary>
    Private Sub UscAnaCom_DetermineChanged(ByRef usc As UscAnaCom, ByRef panel_no As Integer, ByRef initf As Boolean)
        Dim IncVal As Decimal
        With GLB_WizardSetting(panel_no)

            usc.LoadFlg = False
            If initf Then
                GetNumericUpDownFormat(GLB_ParaMenu(.use_para(1).assortment, .use_para(1).no),
                                       usc.nud2_3.DecimalPlaces, usc.nud2_3.Increment)
                IncVal = usc.nud2_3.Increment
                usc.nud2_3.Minimum = GLB_ParaMenu(.use_para(1).assortment, .use_para(1).no).min_data * IncVal
                usc.nud2_3.Maximum = GLB_ParaMenu(.use_para(1).assortment, .use_para(1).no).max_data * IncVal
                usc.cbxSign.Checked = False
                ParameterChange(GLB_WizardSetting(panel_no).use_para(0), m_ParaValues_AnaCom_cb(0), True)
                usc.cbxSign.Visible = False
            Else
                IncVal = usc.nud2_3.Increment
            End If

            ' Skipped while the sign box is hidden, as it is after the first load.
            If usc.cbxSign.Visible Then
                If GLB_user_data(.use_para(0).assortment, .use_para(0).no) = m_ParaValues_AnaCom_cb(1) Then
                    usc.cbxSign.Checked = True
                Else
                    usc.cbxSign.Checked = False
                End If
            End If

            If GLB_user_data(.use_para(2).assortment, .use_para(2).no) = m_ParaValues_AnaCom_cb(3) Then
                usc.cbxReverse.Checked = True
            Else
                usc.cbxReverse.Checked = False
            End If

            usc.LoadFlg = True
            usc.nud2_3.Value = CDec(GLB_user_data(.use_para(1).assortment, .use_para(1).no) * IncVal)

        End With

    End Sub

    ''' <summary>
    ''' use_para(0) is the velocity command selection and use_para(1) to (8) the internal speeds 1
    ''' to 8: speeds 1 to 4 fill dgvSetting1 and 5 to 8 dgvSetting2. Speed 4 is given by the analog
    ''' input while the selection is the third VelComSel entry. Rows are set up on first load; the
    ''' values shown are the stored counts times the row's increment (column 7).
    ''' </summary>
    Private Sub UscVelIntCom_DetermineChanged(ByRef usc As UscVelIntCom, ByRef panel_no As Integer, ByRef initf As Boolean)
        Dim dgvr As System.Windows.Forms.DataGridViewRow
        Dim kind As String

        With GLB_WizardSetting(panel_no)
            usc.LoadFlg = False
            usc.VelComType = GLB_user_data(.use_para(0).assortment, .use_para(0).no)
            For i As Integer = 0 To 7
                If i < 4 Then
                    dgvr = usc.dgvSetting1.Rows(i)
                Else
                    dgvr = usc.dgvSetting2.Rows(i - 4)
                End If
                kind = ""
                If i = 3 AndAlso usc.VelComType = m_ParaValues_VelComSel(2) Then kind = "Analog"
                ' A row is rebuilt on first load or when its cell type no longer fits: an analog
                ' row needs a text cell and every other row a numeric cell. Moving the velocity
                ' selection to or from entry 2 therefore rebuilds only the fourth row of the first
                ' grid.
                If initf OrElse (kind = "") <> (TypeOf dgvr.Cells(3) Is DataGridViewNumericUpDownCell) Then
                    UscVelIntCom_dgvSetting_Initialize(dgvr, kind, GLB_ParaMenu(.use_para(i + 1).assortment, .use_para(i + 1).no))
                End If
                If kind = "" Then
                    dgvr.Cells(3).Value = CDec(GLB_user_data(.use_para(i + 1).assortment, .use_para(i + 1).no) * CDec(dgvr.Cells(7).Value))
                End If
            Next
            usc.LoadFlg = True
        End With

    End Sub

    ''' <summary>
    ''' Fills one grid row from a parameter menu entry: column 2 gets the caption, 3 the value cell,
    ''' 4 the unit, 5 and 6 the category and number, and 7 the increment that
    ''' UscVelIntCom_DetermineChanged multiplies stored counts by. Analog rows get a read-only text
    ''' cell in column 3.
    ''' </summary>
    Private Sub UscVelIntCom_dgvSetting_Initialize(ByRef dgvr As System.Windows.Forms.DataGridViewRow, ByRef kind As String, ByRef ParaMenu As Para)

        Dim DecimalPlaces As Integer
        Dim Increment As Decimal
        GetNumericUpDownFormat(ParaMenu, DecimalPlaces, Increment)

        ' 「アナログ入力で指令」の設定はNumericUpDownは使わない
        If kind = "Analog" Then
            Dim dc As New DataGridViewTextBoxCell
            dc.Value = rm.GetString("FrmWizard_AfterSet_Text")
            dgvr.Cells(2).Value = rm.GetString("FrmWizard_UscVelIntCom_AnaCom")
            dgvr.Cells(3) = dc
            If dgvr.Cells.Count > dgvr.DataGridView.ColumnCount Then dgvr.Cells.RemoveAt(4) ' Mono inserts the cell rather than replacing it
            dgvr.Cells(3).ReadOnly = True

        Else
            Dim dc As New DataGridViewNumericUpDownCell

            dc.Style = m_CellStyle

            dc.DecimalPlaces = DecimalPlaces
            dc.Increment = Increment
            dc.Minimum = ParaMenu.min_data
            dc.Maximum = ParaMenu.max_data
            dgvr.Cells(2).Value = ParaMenu.Name
            dgvr.Cells(3).ReadOnly = False
            dgvr.Cells(3) = dc
            If dgvr.Cells.Count > dgvr.DataGridView.ColumnCount Then dgvr.Cells.RemoveAt(4) ' Mono inserts the cell rather than replacing it

        End If

        dgvr.Cells(4).Value = ParaMenu.Unit
        dgvr.Cells(5).Value = ParaMenu.assortment
        dgvr.Cells(6).Value = ParaMenu.no
        dgvr.Cells(7).Value = Increment

    End Sub

    ''' <summary>
    ''' Both limit boxes share use_para(1)'s format and range, and use_para(2) sets the negative
    ''' box. All three show the stored count times the increment. Without initf, the increments are
    ''' read back from the boxes as set on first load.
    ''' </summary>
    Private Sub UscTorVelLim_DetermineChanged(ByRef usc As UscTorVelLim, ByRef panel_no As Integer, ByRef initf As Boolean)

        Dim IncVal2As, IncVal2Da As Decimal
        Dim nud2Lim_minv, nud2Lim_maxv As Decimal

        With GLB_WizardSetting(panel_no)

            usc.LoadFlg = False
            If initf Then
                Dim DecimalPlaces As Integer
                GetNumericUpDownFormat(GLB_ParaMenu(.use_para(1).assortment, .use_para(1).no), _
                                            DecimalPlaces, IncVal2As)
                usc.nud1LimVal.DecimalPlaces = DecimalPlaces
                usc.nud1LimVal.Increment = IncVal2As
                usc.nud2LimPosVal.DecimalPlaces = DecimalPlaces
                usc.nud2LimPosVal.Increment = IncVal2As
                nud2Lim_minv = GLB_ParaMenu(.use_para(1).assortment, .use_para(1).no).min_data * IncVal2As
                nud2Lim_maxv = GLB_ParaMenu(.use_para(1).assortment, .use_para(1).no).max_data * IncVal2As
                usc.nud1LimVal.Minimum = nud2Lim_minv
                usc.nud1LimVal.Maximum = nud2Lim_maxv
                usc.nud2LimPosVal.Minimum = nud2Lim_minv
                usc.nud2LimPosVal.Maximum = nud2Lim_maxv

                GetNumericUpDownFormat(GLB_ParaMenu(.use_para(2).assortment, .use_para(2).no), _
                                            usc.nud2LimNegVal.DecimalPlaces, usc.nud2LimNegVal.Increment)


                IncVal2Da = usc.nud2LimNegVal.Increment
                usc.nud2LimNegVal.Minimum = GLB_ParaMenu(.use_para(2).assortment, .use_para(2).no).min_data * IncVal2Da
                usc.nud2LimNegVal.Maximum = GLB_ParaMenu(.use_para(2).assortment, .use_para(2).no).max_data * IncVal2Da

            Else
                IncVal2As = usc.nud2LimPosVal.Increment
                IncVal2Da = usc.nud2LimNegVal.Increment
            End If

            usc.LoadFlg = True
            usc.nud1LimVal.Value = CDec(GLB_user_data(.use_para(1).assortment, .use_para(1).no) * IncVal2As)
            usc.nud2LimPosVal.Value = CDec(GLB_user_data(.use_para(1).assortment, .use_para(1).no) * IncVal2As)
            usc.nud2LimNegVal.Value = CDec(GLB_user_data(.use_para(2).assortment, .use_para(2).no) * IncVal2Da)

        End With

    End Sub

    ''' <summary>
    ''' nud1Value and nud2Denominator both show use_para(1). The numerator shows use_para(0) only
    ''' when it is positive, since its minimum is 1. A stored 0 checks RadioButton1 if enabled,
    ''' otherwise RadioButton2 is checked if enabled.
    ''' </summary>
    Private Sub UscScaDivRat_DetermineChanged(ByRef usc As UscScaDivRat, ByRef panel_no As Integer, ByRef initf As Boolean)

        With GLB_WizardSetting(panel_no)

            If initf Then
                usc.LoadFlg = False
                usc.nud1Value.Minimum = CDec(GLB_ParaMenu(.use_para(1).assortment, .use_para(1).no).min_data)
                usc.nud1Value.Maximum = CDec(GLB_ParaMenu(.use_para(1).assortment, .use_para(1).no).max_data)
                usc.nud2Numerator.Minimum = 1
                usc.nud2Numerator.Maximum = CDec(GLB_ParaMenu(.use_para(0).assortment, .use_para(0).no).max_data)
                usc.nud2Denominator.Minimum = CDec(GLB_ParaMenu(.use_para(1).assortment, .use_para(1).no).min_data)
                usc.nud2Denominator.Maximum = CDec(GLB_ParaMenu(.use_para(1).assortment, .use_para(1).no).max_data)
                usc.LoadFlg = True
            End If

            usc.nud1Value.Value = CDec(GLB_user_data(.use_para(1).assortment, .use_para(1).no))
            If GLB_user_data(.use_para(0).assortment, .use_para(0).no) > 0 Then
                usc.nud2Numerator.Value = CDec(GLB_user_data(.use_para(0).assortment, .use_para(0).no))
            End If
            usc.nud2Denominator.Value = CDec(GLB_user_data(.use_para(1).assortment, .use_para(1).no))

            If GLB_user_data(.use_para(0).assortment, .use_para(0).no) = 0 AndAlso usc.RadioButton1.Enabled Then
                usc.RadioButton1.Checked = True
            Else
                If usc.RadioButton2.Enabled Then
                    usc.RadioButton2.Checked = True
                End If
            End If

        End With

    End Sub

    ''' <summary>
    ''' Uses the same pulse range rule as the first gear panel. The stored numerator and denominator
    ''' are shown only when use_para(1) is 0 and the numerator is at least 1. Otherwise use_para(1)
    ''' is set to 0 directly in GLB_user_data and the boxes show 1 and 10000.
    ''' </summary>
    Private Sub UscEleGear2_DetermineChanged(ByRef usc As UscEleGear2, ByRef panel_no As Integer, ByRef initf As Boolean)

        Const pulseRangeL As Decimal = CDec(500000)
        Const pulseRangeH As Decimal = CDec(4000000)
        Dim maxPulseValue As Decimal = CDec(0)
        With GLB_WizardSetting(panel_no)

            usc.LoadFlg = False
            If initf Then
                usc.nud2Numerator.Minimum = CDec(1)
                usc.nud2Numerator.Maximum = CDec(GLB_ParaMenu(.use_para(2).assortment, .use_para(2).no).max_data)
                usc.nud2Denominator.Minimum = CDec(GLB_ParaMenu(.use_para(3).assortment, .use_para(3).no).min_data)
                usc.nud2Denominator.Maximum = CDec(GLB_ParaMenu(.use_para(3).assortment, .use_para(3).no).max_data)
                usc.nudCalcPpsVal.Minimum = CDec(1)
            End If

            If GLB_user_data(.use_para(0).assortment, .use_para(0).no) = 0 Then
                If usc.nudCalcPpsVal.Maximum <> pulseRangeL Then
                    usc.nudCalcPpsVal.Maximum = pulseRangeL
                    maxPulseValue = pulseRangeL
                End If
            Else
                If usc.nudCalcPpsVal.Maximum <> pulseRangeH Then
                    usc.nudCalcPpsVal.Maximum = pulseRangeH
                    maxPulseValue = pulseRangeH
                End If
            End If
            usc.LoadFlg = True
            If maxPulseValue > 0 Then
                usc.nudCalcPpsVal.Value = maxPulseValue
            End If

            If GLB_user_data(.use_para(1).assortment, .use_para(1).no) = 0 AndAlso _
                GLB_user_data(.use_para(2).assortment, .use_para(2).no) >= 1 Then
                usc.nud2Numerator.Value = CDec(GLB_user_data(.use_para(2).assortment, .use_para(2).no))
                usc.nud2Denominator.Value = CDec(GLB_user_data(.use_para(3).assortment, .use_para(3).no))
            Else
                GLB_user_data(.use_para(1).assortment, .use_para(1).no) = 0
                usc.nud2Numerator.Value = CDec(1)
                usc.nud2Denominator.Value = CDec(10000)
            End If

        End With

    End Sub

#End Region

#Region "Action:共通処理（コントロールに対する処理等）"

    ''' <summary>
    ''' A non-numeric DecimalPlaces falls back to 0 and a non-numeric IncreaseValue to 1.
    ''' </summary>
    Private Sub GetNumericUpDownFormat(ByRef ParaMenu As Para,
                                       ByRef DecimalPlaces As Integer,
                                       ByRef Increment As Decimal)

        If IsNumeric(ParaMenu.DecimalPlaces) Then
            DecimalPlaces = CInt(ParaMenu.DecimalPlaces)
        Else
            DecimalPlaces = 0
        End If

        If IsNumeric(ParaMenu.IncreaseValue) Then
            Increment = CDec(ParaMenu.IncreaseValue)
        Else
            Increment = CDec(1)
        End If

    End Sub

    ''' <summary>
    ''' A stored 0 falls back to entry (16, 13). The result is five sixths of the value, so 6000
    ''' gives 5000.
    ''' </summary>
    Private Function GetOverSpeed(ByRef paras As WizardPara) As Decimal
        Dim overSpeed As Decimal
        Dim returnSpeed As Decimal
        '回転速度制限
        overSpeed = CDec(GLB_user_data(paras.assortment, paras.no))
        If overSpeed = CDec(0) Then
            overSpeed = CDec(GLB_user_data(16, 13))
        End If
        '回転速度制限(Pr6.13) to 最高速度(Pr60)
        overSpeed = overSpeed * 5 / 6

        returnSpeed = overSpeed

        Return returnSpeed

    End Function

    ''' <summary>
    ''' Caps the stored value at entry (16, 14): a stored 350 with a cap of 300 returns 300.
    ''' </summary>
    Private Function GetTorqueLimit(ByRef paras As WizardPara) As Decimal
        Dim TorqueLimit As Decimal
        Dim returnLimit As Decimal
        Dim tqLimValueLimit As Integer
        '外部指令入力制限
        TorqueLimit = CDec(GLB_user_data(paras.assortment, paras.no))
        tqLimValueLimit = CInt(GLB_user_data(16, 14)) '瞬時最大トルク
        If TorqueLimit > CDec(tqLimValueLimit) Then
            TorqueLimit = CDec(tqLimValueLimit)
        End If

        returnLimit = TorqueLimit

        Return returnLimit

    End Function


#End Region

#Region "保存"

    ''' <summary>
    ''' パラメータの書き込みを確認し、書き込む場合はドライバ/ファイルに応じ対処します
    ''' </summary>
    ''' <param name="stopf"></param>
    ''' <remarks></remarks>
    Private Function SaveCheck(ByVal stopf As Boolean)

        ' Online, with stopf set, it asks for confirmation and returns False if the user declines,
        ' communication dropped during the prompt, or a resume was flagged. It then sends
        ' PVT_InitParameters with a reboot and writes EEPROM, and GLB_OK decides the result.
        ' Offline, with stopf set, it confirms and then saves to a file. The result is a Boolean
        ' held in an Object.
        Dim saveret As Object = False

        If fOnline Then
            If stopf Then
                com.ComResume = False
                If Not UTY_Sure(rm.GetString("FrmWizard_Save_Msg_Amp"), rm.GetString("FrmWizard_Save_Cap")) OrElse Not fOnline Then
                    Return saveret
                End If
                If com.ComResume Then
                    If GLB_CommType = EnumCommType.usewifi Then
                        MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                    Else
                        MsgBox(rm.GetString("CommunicationResumeError"))
                    End If
                    Return saveret
                End If
            End If

            MSDA_cmd.MSDA_SendUserParaAndReboot(PVT_InitParameters.ToArray)
            WriteEEPROM()

            If GLB_OK = 0 Then
                saveret = False
            Else
                saveret = True
            End If

        Else
            If stopf Then
                If Not UTY_Sure(rm.GetString("FrmWizard_Save_Msg_File"), rm.GetString("FrmWizard_Save_Cap")) Then
                    Return saveret
                ElseIf fOnline Then
                    Return saveret
                End If
            End If

            saveret = SaveParameterFile()
        End If

        Return saveret

    End Function

    ''' <summary>
    ''' Only the None and Reset end states ask for confirmation. On confirming in None, the data is
    ''' saved without a second prompt unless the current step is the parameter source step.
    ''' Cancelling keeps the form open and pulls StepNo back to the last step if it lay past the
    ''' end.
    ''' </summary>
    Private Sub FrmWizard_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        Dim msg As String

        If WizardEndState = endstate.None OrElse WizardEndState = endstate.Reset Then

            msg = rm.GetString("FrmWizard_End_Msg")

            If UTY_Sure(msg, rm.GetString("FrmWizard_End_Cap")) Then
                If WizardEndState = endstate.None AndAlso (StepList.Count <= StepNo OrElse StepList(StepNo) <> WizardPanelName.SelectParameterPanel) Then
                    SaveCheck(False)
                End If
            Else
                e.Cancel = True
                If StepList.Count <= StepNo Then
                    StepNo = StepList.Count - 1
                End If
            End If
        End If

    End Sub

#End Region

    ''' <summary>
    ''' An ErrClose ending reports the definition file path. A Finish ending opens the screen chosen
    ''' on the finish panel through the parent's menu handler and sets GLB_FromWizardFlg; every
    ''' other outcome clears that flag.
    ''' </summary>
    Private Sub FrmWizard_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        UTY_Log("FrmWizardUnload-S", 1)
        If TimMonitorCommand.Enabled = True Then
            TimMonitorCommand.Enabled = False
        End If
        Me.Visible = False
        If WizardEndState = endstate.ErrClose Then
            GLB_FromWizardFlg = False
            MsgBox(Replace(rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_DefFileError").ToString, _
                           "%FILE%", GLB_GetDefFilePath(DefFilePrm.SetupWizard, True)), _
                           , rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_Wizard").ToString)
        Else
            Select Case WizardEndState
                Case endstate.Finish
                    Select Case WizardFinish.SelectNo
                        Case UscWizFin.SelectType.FitGain
                            GLB_FromWizardFlg = True
                            Panaterm.MnuHyouji_Click(Panaterm.ToolStripButton12, Nothing)
                        Case UscWizFin.SelectType.AutoTuning
                            GLB_FromWizardFlg = True
                            Panaterm.MnuHyouji_Click(Panaterm.ToolStripButton5, Nothing)
                        Case UscWizFin.SelectType.Parameter
                            GLB_FromWizardFlg = True
                            Panaterm.MnuHyouji_Click(Panaterm.ToolStripButton1, Nothing)
                        Case Else
                            GLB_FromWizardFlg = False
                    End Select
                Case Else
                    GLB_FromWizardFlg = False
            End Select
        End If

        UTY_Log("FrmWizardUnload-E", 1)
    End Sub

    ''' <summary>
    ''' Suppresses tooltips over disabled controls. AssociatedWindow is read late-bound and any
    ''' failure is ignored.
    ''' </summary>
    Private Sub ToolTip1_Popup(sender As Object, e As PopupEventArgs) Handles ToolTip1.Popup

        Try
            If CObj(e.AssociatedWindow).Enabled = False Then
                e.Cancel = True
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Polls the amplifier monitor. On success it sets the timer to 100 ms and, when ErrDisp is
    ''' set, shows the dialog for the first error definition whose masked value matches: a value of
    ''' 0x0C masked with 0x04 equals an err_val of 0x04. The dialog may set amp_stop, which is
    ''' returned; a failed poll returns False.
    ''' </summary>
    Private Function GetAmpValue(ByVal ErrDisp As Boolean) As Boolean

        Dim amp_stop As Boolean = False

        Dim data() As Short = {0, 0, 0}

        Dim index As Integer

        Try

            If MSDA_cmd.MSDA_Monitor(data, True) Then

                TimMonitorCommand.Interval = 100

                If ErrDisp AndAlso GLB_WizardErrorCount > 0 Then

                    For index = 0 To GLB_WizardErrorCount - 1
                        If (GLB_Amplifier(GLB_WizardError(index).mon_no).Value And _
                                GLB_WizardError(index).err_bit) = GLB_WizardError(index).err_val Then

                            With New FrmWizardErr()
                                .Exec(GLB_WizardError(index), amp_stop)
                                .Dispose()
                            End With

                            Exit For

                        End If

                    Next


                End If

            End If
        Catch ex As Exception
        End Try

        Return amp_stop

    End Function

    ''' <summary>
    ''' Switches to offline, slows the timer to 1 s, rebuilds the control mode branch while the end
    ''' state is None, and refreshes the steps through control mode (all steps in other end states).
    ''' StepNoCpy moves up by one when the encoder step sits at or before it. StepNo = -1 forces the
    ''' final refresh to redraw.
    ''' </summary>
    Public Sub ConnectError()

        TimMonitorCommand.Enabled = False
        BtnStepBack.Enabled = False
        BtnStepNext.Enabled = False
        System.Windows.Forms.Application.DoEvents()

        fOnline = False
        UpdCaption(GLB_UserDataStat)
        TimMonitorCommand.Interval = 1000

        Dim i As Integer
        Dim StepNoCpy As Integer = StepNo
        Dim fFlag As Boolean
        For i = 0 To StepList.Count - 1
            If WizardEndState = endstate.None AndAlso StepList(i) = WizardPanelName.ControlModePanel Then
                MakeStepList_ConMod(ControlMode.SelectNo)
                Exit For
            End If
        Next

        fFlag = True
        For i = 0 To StepList.Count - 1
            If fFlag Then
                CallMonitor(StepList(i), fOnline, False)
                If WizardEndState = endstate.None AndAlso StepList(i) = WizardPanelName.ControlModePanel Then
                    fFlag = False
                End If
            End If
            If StepList(i) = WizardPanelName.EncoderTypePanel Then
                If StepNoCpy >= i Then
                    StepNoCpy += 1
                End If
            End If
        Next

        StepNo = -1
        WizardPanelRefresh(StepNoCpy)

        BtnStepBack.Enabled = True
        BtnStepNext.Enabled = True
        BtnStepNext.Focus()
        TimMonitorCommand.Enabled = True

    End Sub

    ''' <summary>
    ''' Back online. A reset in progress becomes Finish if the list goes past the current step;
    ''' otherwise the step moves back one unless the step before is control mode, and the state
    ''' becomes None. Away from the parameter source step, parameters are reread from the drive, and
    ''' from None the view moves to the step after parameter source.
    ''' </summary>
    Public Sub ConnectResume()

        TimMonitorCommand.Enabled = False
        BtnStepBack.Enabled = False
        BtnStepNext.Enabled = False
        System.Windows.Forms.Application.DoEvents()

        fOnline = True

        Dim i As Integer
        Dim preWizardEndState As endstate = WizardEndState
        Dim StepNoCpy As Integer = StepNo

        If preWizardEndState = endstate.Reset Then
            If StepList.Count > StepNo + 1 Then
                WizardEndState = endstate.Finish
            Else
                If StepList(StepNoCpy - 1) <> WizardPanelName.ControlModePanel Then
                    StepNoCpy -= 1
                End If
                WizardEndState = endstate.None
            End If
        End If

        GetAmpValue(False)

        If StepList(StepNoCpy) = WizardPanelName.SelectParameterPanel Then
            SelectParameter.Monitor(fOnline)
        Else
            ' Selecting read-driver makes SetParameter read the amplifier, which also rebuilds the
            ' flow from control mode.
            SelectParameter.RadioButton_Checked(UscSelPara.SelectType.ReadDriver)
            SetParameter()

            If preWizardEndState = endstate.None Then
                For i = 0 To StepList.Count - 1
                    If StepList(i) = WizardPanelName.SelectParameterPanel Then
                        StepNoCpy = i + 1
                    End If
                Next
            End If
        End If

        If preWizardEndState = endstate.Reset AndAlso StepList(StepNoCpy) = WizardPanelName.DriverReset Then
            WizardEndState = endstate.Reset
        End If

        StepNo = -1
        WizardPanelRefresh(StepNoCpy)

        BtnStepBack.Enabled = True
        BtnStepNext.Enabled = True
        BtnStepNext.Focus()
        TimMonitorCommand.Enabled = True

    End Sub

    ''' <summary>
    ''' Pauses the timer and records the axis change text as the parameter source. If a reset was
    ''' under way, the Next handler runs as if clicked; otherwise the timer restarts.
    ''' </summary>
    Public Sub ConnectEnd()

        '通信タイミング一時停止
        TimMonitorCommand.Enabled = False

        ' 軸選択メニュー内の各軸名称を変更する
        PMT_SetStat(EnumParaSource.PSfile, rm.GetString("FrmAxis_FrmAxis_Set232Axis_ChangeID").ToString, GLB_UserDataStatFile)

        If WizardEndState = endstate.Reset Then
            BtnStepNext_Click(BtnStepNext, Nothing)
        Else
            TimMonitorCommand.Enabled = True
        End If

    End Sub


End Class    '-SetupWizard
End Namespace
