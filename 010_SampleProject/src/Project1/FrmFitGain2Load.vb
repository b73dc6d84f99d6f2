' Runs a step-by-step wizard form that leads the user from a mode choice, through an optional
' driver reset, to an action choice, and then opens a follow-up form chosen by those answers.
' StepList holds the ordered steps. StepNo indexes the step currently shown in pnlFitGain.
' MakeStepList_ConMod rebuilds everything after the first step whenever the mode selection
' changes. Mode changes are written into bit 0 of GLB_FitGain2StartPara and sent to the amplifier
' while online. A timer repeatedly runs the current step's monitor. ConnectError, ConnectResume
' and ConnectEnd react to the link dropping, returning or ending.
Namespace Project1
Friend Class FrmFitGain2Load
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Panel identifiers. They are stored in StepList, passed to panels as panel_no, and compared
    ''' numerically against GLB_FitGain2StartStepNameCount and the step-name table, so their order
    ''' matters.
    ''' </summary>
    Public Enum FGPanelName
        SelectModePanel = 0
        DriverReset
        SelectActionPanel
    End Enum

    ''' <summary>
    ''' Decides what FormClosing opens. Cancel asks for confirmation first, and Close closes with no
    ''' follow-up form.
    ''' </summary>
    Public Enum FG_Select
        M_Old = 0
        R_File
        M_2DOF
        Cancel
        Close
    End Enum

    ''' <summary>
    ''' States of the reset step. Step1 to Step3 highlight rows 0 to 2 of lblMain and lblMainInfo,
    ''' and None highlights no row.
    ''' </summary>
    Private Enum resetstate
        None = 0
        Step1
        Step2
        Step3
    End Enum

    ''' <summary>
    ''' Stored in FGEndState. Reset is set after SaveCheck succeeds and is what DriveResetMonitor
    ''' waits for. ErrClose and ComClose make the timer close the form.
    ''' </summary>
    Private Enum endstate
        None = 0
        ErrClose '異常終了
        Reset
        Finish
        ComClose '通信切断
    End Enum

    Public Enum mode2dof
        comp = 0
        general
        automaton
    End Enum

    ''' <summary>
    ''' When this is False at closing time, SelectFrm is forced to Cancel, so the user is asked to
    ''' confirm instead of a follow-up form opening.
    ''' </summary>
    Private SelectOk As Boolean
    Private SelectFrm As FG_Select
    ''' <summary>
    ''' Set from PTM at load, cleared by ConnectError and set again by ConnectResume. Every send to
    ''' the amplifier and the driver reset step depend on it.
    ''' </summary>
    Private fOnline As Boolean

    ''' <summary>
    ''' Gives three flow slots (stp_spos to stp_spos + 2), which matches the three-element arrays
    ''' built in InitControl.
    ''' </summary>
    Private Const m_StepMax As Integer = 2 '最大ステップ数 = flowの数 - 1

    Private picArrow() As PictureBox
    Private lblFlow() As Label
    Private lblMain() As Label
    Private lblMainInfo() As Label

    ''' <summary>
    ''' Read only while LoadFlg is False, in place of querying MSDA_ExtStatus, so callers must set
    ''' Curloadmode before the form loads.
    ''' </summary>
    Private m_loadmode As Integer

    Public Property Curloadmode() As Integer
        Get
            Return m_loadmode
        End Get
        Set(ByVal Value As Integer)
            m_loadmode = Value
        End Set
    End Property
#Region "【パネル部品表示用の変数、定数】"

    ''' <summary>
    ''' Collects designer controls into arrays so FGFlowRefresh and DriveResetMonitor can index them
    ''' by slot. It must run before either of them.
    ''' </summary>
    Private Sub InitControl()
        picArrow = New PictureBox() {PicArrow0, PicArrow1, PicArrow2}
        lblFlow = New Label() {lblFlow1, lblFlow2, lblFlow3}
        lblMain = New Label() {lblStep2_Main1, lblStep2_Main2, lblStep2_Main3}
        lblMainInfo = New Label() {lblStep2_Main1_Info, lblStep2_Main2_Info, lblStep2_Main3_Info}
    End Sub
#End Region

#Region "フォームLoad"
    Dim m_ErrBackColor As Color = Color.Yellow         'エラー色(bk)
    Dim m_ErrForeColor As Color = Color.Black           'エラー色(fr)
    Dim m_SelectionBackColor As Color = SystemColors.Highlight  '選択色(bk)
    Dim m_SelectionForeColor As Color = SystemColors.HighlightText  '選択色(fr)
    Dim m_BackColor As Color = SystemColors.Control             'デフォルト色(bk)
    Dim m_ForeColor As Color = SystemColors.ControlText         'デフォルト色(fr)
    Dim m_CellStyle As DataGridViewCellStyle


#End Region

    ''' <summary>
    ''' StepNo is an index into StepList. It starts at -1 so that the first FGPanelRefresh(0) counts
    ''' as a change and installs a panel.
    ''' </summary>
    Private StepList As List(Of FGPanelName) '存在パネル表示用
    Private StepNo As Integer

    Const FG_DriverReset As Integer = 17

#Region " コントロール(SelectModePanel)の定義 "
    Private WithEvents SelectModePanel As UscSel2
    Private WithEvents SelectActionPanel As UscSel2
    ''' <summary>
    ''' Maps a mode-panel selection index to the value of bit 0 of the start parameter: index 0
    ''' gives 1 and index 1 gives 0. pnlMain_SelectChanged uses it forward and
    ''' pnlMain_DetermineChanged uses it in reverse.
    ''' </summary>
    Private m_ParaValues_SelMod() As Integer = {1, 0}
#End Region


    ''' <summary>
    ''' Set by pnlMain_DetermineChanged while it checks radio buttons from code, so the
    ''' SelectChanged callbacks this causes are ignored. The timer also skips monitoring while it is
    ''' set.
    ''' </summary>
    Private StopFlg As Boolean
    ''' <summary>
    ''' Held True while BtnStepNext runs SaveCheck, so DriveResetMonitor does not advance the reset
    ''' state in the meantime.
    ''' </summary>
    Private WaitFlg As Boolean
    ''' <summary>
    ''' False for the whole of Load. MakeStepList_ConMod then uses m_loadmode, and linear-motor
    ''' selection changes are still processed.
    ''' </summary>
    Private LoadFlg As Boolean

    Private DrvRstState As resetstate

    Private FGEndState As endstate

    Public Sub New()
        Call MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' MDI親の登録
        MdiParent = Panaterm
        Panaterm.Show()
    End Sub

    ''' <summary>
    ''' Order matters here. The arrays and the mode panel must exist before FGPanelRefresh(0) shows
    ''' step 0, and only then does MakeStepList append the later steps from the mode panel's
    ''' selection.
    ''' </summary>
    Private Sub FrmFitGain2Load_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim path As String
        Dim pdffilename As String
        Dim stp As FGPanelName


        Me.StartPosition = FormStartPosition.Manual
        Me.Location = New Point(0, 0)


        Me.Icon = CType(rm.GetObject("IcoWELVAREX"), System.Drawing.Icon)

        ' The help file name is a language prefix taken from resources plus FitGain2.pdf. If the
        ' file is missing, F1 help is switched off for the form.
        pdffilename = "help\" + rm.GetString("defFileLanguage") & "FitGain2.pdf"
        path = UTY_AppFullPath(pdffilename)

        'ファイルの存在チェック。
        If IO.File.Exists(path) Then
            Me.HelpProvider1.HelpNamespace = (path)
            Me.HelpProvider1.SetShowHelp(Me, True)
        Else
            Me.HelpProvider1.HelpNamespace = ("")
            Me.HelpProvider1.SetShowHelp(Me, False)
        End If

        LoadFlg = False
        Me.Enabled = True

        ' Any nonzero PTM counts as online.
        fOnline = (PTM <> 0)

        SelectOk = False
        SelectFrm = FG_Select.Cancel

        ' Driveresetの状態をセット
        StepNo = -1

        InitControl()

        InitStepList()

        SetDefine()

        ' This returns False only when StepList is empty. In that case the form is hidden and left
        ' in the Cancel state.
        If FGPanelRefresh(0) = False Then
            Me.Visible = False
            SelectFrm = FG_Select.Cancel
        Else
            stp = FGPanelName.SelectModePanel
            MakeStepList(stp)
            ' Selects option 0 on the mode panel once the steps are built.
            Call SelectModePanel.RadioButton_Checked(0)
        End If

        LoadFlg = True

        ' Monitoring starts only after LoadFlg is True, so MakeStepList_ConMod from then on
        ' queries the amplifier's status directly.
        TimMoniCommand.Enabled = True
        'フォーカス制御
        SelectModePanel.Enabled = False
        Call Me.Activate()
        SelectModePanel.Enabled = True
    End Sub

    ''' <summary>DATA設定（表示文字列設定）</summary>
    Private Sub SetDefine()
        Dim pos As Integer
        Dim item As Integer
        Dim no As Integer

        pos = -1

        Try

            '初期文字の表示
            For item = 0 To GLB_FitGainStartCount - 1
                If GLB_FitGainStart(item).p_no = 1 Then
                    pos = item
                    Exit For
                End If
            Next

            If pos < 0 Then
                tlpStep2_Main.Visible = False
            Else
                lblStep2_Main1_Info.Text = GLB_FitGainStart(pos).Title(no)
                lblStep2_Main2_Info.Text = GLB_FitGainStart(pos).Header(no)
                lblStep2_Main3_Info.Text = GLB_FitGainStart(pos).Message(no)
            End If

            '初期化処理

            DrvRstState = resetstate.None

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets the step label fonts and starts StepList with only the mode step. Here lenum is the
    ''' number of enum names minus 1, which is 2, and 2 is greater than 0, so the mode panel is
    ''' always created and added.
    ''' </summary>
    Private Sub InitStepList()
        Dim panel_no As FGPanelName

        Dim f As Font
        Dim stp1 As FGPanelName
        Dim lenum As Integer

        f = AppFonts.MiddleFont(True)
        lblStep2_Main1.Font = f
        lblStep2_Main2.Font = f
        lblStep2_Main3.Font = f

        StepList = New List(Of FGPanelName)
        stp1 = FGPanelName.SelectModePanel

        lenum = System.Enum.GetNames(GetType(FGPanelName)).Length - 1

        If lenum > CInt(stp1) Then
            InitFGPanel(stp1)
            StepList.Add(stp1)
        End If
    End Sub

    ''' <summary>
    ''' Handles only panel numbers below GLB_FitGain2StartStepNameCount. A newly created panel gets
    ''' its selection synced through pnlMain_DetermineChanged. An existing one is monitored instead,
    ''' and a False result keeps it out of the list. The driver reset step is added only while
    ''' online.
    ''' </summary>
    Private Sub AddStepList(ByVal panel_no As FGPanelName)
        Dim ret As Boolean
        Dim ret2 As Boolean

        If GLB_FitGain2StartStepNameCount > panel_no Then
            ret = True

            'パネル未チェック
            ret2 = InitFGPanel(panel_no)

            If ret2 = True Then
                'パネル初期化されたときは状態変更呼び出し
                pnlMain_DetermineChanged(panel_no, True)
            Else
                '一度も初期化していない場合は監視処理を実行してパネル追加条件をチェック
                If CallMonitor(panel_no, fOnline, True) = False Then
                    ret = False
                End If
            End If

            ' Only the driver reset step has an extra condition: without a connection it is never
            ' added.
            Select Case panel_no
                Case FGPanelName.SelectModePanel
                    '条件チェックなし。
                    Exit Select
                Case FGPanelName.DriverReset
                    If fOnline = False Then
                        ret = False
                    End If
                Case FGPanelName.SelectActionPanel
                    '条件チェックなし。
                    Exit Select
            End Select

            If ret = True Then
                'パネル追加
                StepList.Add(panel_no)
            End If

            MakeStepList(panel_no)
        End If
    End Sub

    ''' <summary>
    ''' Truncates StepList after the last occurrence of panel_no and keeps that entry. For example,
    ''' [Mode, SelectAction] with Mode gives pos 0 and endpos 1, so RemoveRange(1, 1) leaves [Mode].
    ''' If panel_no is absent, the loop exits with pos -1, and if it is the last entry endpos is 0,
    ''' so nothing is removed.
    ''' </summary>
    Private Sub RemoveStepList(ByVal panel_no As FGPanelName)
        Dim pos As Integer
        Dim endpos As Integer

        For pos = StepList.Count - 1 To 0 Step -1
            If StepList(pos) = panel_no Then
                endpos = StepList.Count - 1
                endpos = endpos - pos
                Exit For
            End If
        Next
        If pos >= 0 AndAlso endpos > 0 Then
            StepList.RemoveRange(pos + 1, endpos)
        End If
    End Sub

    ''' <summary> パネルの生成。
    ''' パネルが生成された場合、呼び出し元パネルのMain関数に"True"を設定します
    ''' 既に生成済みのパネルは、生成しません。</summary>
    ''' <param name="panel_no">生成するパネル</param>
    Private Function InitFGPanel(ByRef panel_no As FGPanelName) As Boolean
        Dim ret As Boolean

        ret = False

        Select Case panel_no
            Case FGPanelName.SelectModePanel
                If (Me.SelectModePanel Is Nothing) Then
                    Me.SelectModePanel = New UscSel2(panel_no, fOnline)
                    AddHandler Me.SelectModePanel.SelectChanged, AddressOf pnlMain_SelectChanged
                    ret = True
                End If
            Case FGPanelName.SelectActionPanel
                If (Me.SelectActionPanel Is Nothing) Then
                    Me.SelectActionPanel = New UscSel2(panel_no, fOnline)
                    AddHandler Me.SelectActionPanel.SelectChanged, AddressOf pnlMain_SelectChanged
                    ret = True
                End If
        End Select

        Return ret
    End Function

    ''' <summary>
    ''' Only the mode step drives the list. It rebuilds the following steps from the mode panel's
    ''' current selection and redraws the flow strip. Other panel numbers do nothing.
    ''' </summary>
    Private Sub MakeStepList(ByRef panel_no As FGPanelName)
        Select Case panel_no
            Case FGPanelName.SelectModePanel
                '自動調整(モデルフォロー), 手動調整

                MakeStepList_ConMod(SelectModePanel.SelectNo)
                FGFlowRefresh()

                tlpFlow.Refresh()
                Exit Select
        End Select
    End Sub

    ''' <summary>
    ''' Cuts StepList back to the mode step, then decides what follows it. While online, the driver
    ''' reset step is appended when the start parameter differs from its GLB_PrevUserData copy or
    ''' when the load mode does not suit the selection. Otherwise selection 1 adds nothing, and any
    ''' other selection appends the action panel.
    ''' </summary>
    Private Sub MakeStepList_ConMod(ByRef sel_no As Integer)
        Dim ConModErr As Boolean
        Dim remove_mode_flg As Boolean = False
        Dim stopf As Boolean
        Dim loadmode As Integer
        Dim ext_stat_ret As Boolean

        ConModErr = False

        RemoveStepList(FGPanelName.SelectModePanel)
        With GLB_FitGain2StartPara
            If fOnline = True Then
                ' Negative assortment or number values skip the comparison, leaving ConModErr
                ' False.
                If .assortment >= 0 And .no >= 0 Then
                    If GLB_user_data(.assortment, .no) <> GLB_PrevUserData(GLB_axis_no, .assortment, .no) Then
                        ConModErr = True
                    Else
                        ConModErr = False
                    End If
                End If
            End If

            If fOnline Then
                If LoadFlg = False Then
                    ext_stat_ret = True
                    loadmode = m_loadmode
                Else
                    ' If the status query fails, remove_mode_flg stays False and only ConModErr
                    ' can force the reset step.
                    ext_stat_ret = MSDA_ExtStatus(1, 1, stopf, loadmode)
                End If

                If ext_stat_ret Then
                    ' Selection 1 needs loadmode 0 and every other selection needs loadmode of at
                    ' least 1. For example, online with selection 0 and loadmode 0 sets the flag,
                    ' so the steps become [Mode, DriverReset].
                    Select Case sel_no
                        Case 1 '手動
                            If loadmode <> 0 Then
                                remove_mode_flg = True
                            End If
                        Case Else '自動
                            If loadmode < 1 Then
                                remove_mode_flg = True
                            End If
                    End Select
                End If
            End If

            If fOnline AndAlso (ConModErr Or remove_mode_flg) Then
                AddStepList(FGPanelName.DriverReset)
            Else
                Select Case sel_no
                    Case 1 '手動

                    Case Else '自動
                        AddStepList(FGPanelName.SelectActionPanel)

                        ' A newly appended action panel starts with option 0 selected.
                        Call SelectActionPanel.RadioButton_Checked(0)

                End Select
            End If
        End With
    End Sub

    ''' <summary> パラメータの値が変更されたことをパネルが通知するための関数 </summary>
    ''' <param name="panel_no">変更元パネル</param>
    Private Sub pnlMain_SelectChanged(ByVal panel_no As Integer)
        If GLB_FG2_MoterType = FG2_MoterType.Set_Linear Then
            If StopFlg = True And LoadFlg = True Then
                Exit Sub
            End If
        Else
            If StopFlg = True Then
                Exit Sub
            End If
        End If

        Select Case panel_no
            Case FGPanelName.SelectModePanel

                Dim syncno As Integer


                If m_ParaValues_SelMod.Length > SelectModePanel.SelectNo Then
                    syncno = CInt(GLB_user_data(GLB_FitGain2StartPara.assortment, GLB_FitGain2StartPara.no))

                    syncno = syncno And (Not 1)
                    If GLB_FG2_MoterType = FG2_MoterType.Set_Linear Then
                        ' リニアモータは2DOFのみ
                        syncno = syncno Or 1
                    Else
                        '条件(2):第1速度ループI-P制御
                        syncno = syncno Or m_ParaValues_SelMod(SelectModePanel.SelectNo)
                    End If
                    ParameterChange(GLB_FitGain2StartPara, syncno, True)
                Else
                    ParameterReset(GLB_FitGain2StartPara, True)
                End If
                Exit Select
        End Select

        ' Runs for every accepted change, including when BtnStepBack passes a step index, so the
        ' steps after the mode step are rebuilt from the current selection.
        MakeStepList(panel_no)
    End Sub

    ''' <summary>パラメータの変更</summary>
    ''' <param name="paras">変更したいパラメータ一覧</param>
    Private Sub ParameterChange(ByRef paras As WizardPara, ByRef Value As Integer, ByVal resetf As Boolean)
        Try
            If CInt(GLB_user_data(paras.assortment, paras.no)) <> Value Then
                GLB_user_data(paras.assortment, paras.no) = Value
                Call SendParameter(paras, resetf)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Restores the value saved in GLB_PrevUserData for the current axis and sends it, but only if
    ''' it differs from the current value.
    ''' </summary>
    Private Sub ParameterReset(ByRef paras As WizardPara, ByVal resetf As Boolean)
        Dim prev As Integer
        Dim current As Integer

        Try
            current = CInt(GLB_user_data(paras.assortment, paras.no))
            prev = CInt(GLB_PrevUserData(GLB_axis_no, paras.assortment, paras.no))
            If current <> prev Then
                GLB_user_data(paras.assortment, paras.no) = prev
                Call SendParameter(paras, resetf)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The Static mutex blocks nested calls, for example re-entry through DoEvents while a send is
    ''' running. The parameter number packs assortment into the high byte: assortment 3 and number
    ''' 12 give 3 &lt;&lt; 8 + 12 = 780. The results of sending and receiving are not acted on.
    ''' </summary>
    Private Sub SendParameter(ByRef paras As WizardPara, ByVal resetf As Boolean)
        Static mutex As Boolean = True
        Dim prm_no As Integer

        If fOnline = True AndAlso mutex = True Then

            mutex = False

            prm_no = (paras.assortment << 8) + paras.no

            ' Parameters carrying attribute &H80, &H100 or &H8 are not sent at all.
            If PMT_ChkAtr(prm_no, &H80S) = False And PMT_ChkAtr(prm_no, &H100S) = False AndAlso PMT_ChkAtr(prm_no, &H8S) = False Then '2018 10/16
                ' With resetf set and attribute &H10 present, a parameter whose own resetf flag is
                ' set is sent and read back alone. Otherwise AmpReset sends it together with a
                ' reboot.
                If resetf = True AndAlso PMT_ChkAtr(prm_no, &H10S) = True Then
                    If paras.resetf = True Then
                        If MSDZ_SendOnePara(prm_no) Then
                            If MSDZ_RecvOnePara(prm_no) = True Then

                            Else

                            End If
                        Else

                        End If
                    Else
                        Call AmpReset(paras)
                    End If
                Else
                    If MSDZ_SendOnePara(prm_no) Then
                        If MSDZ_RecvOnePara(prm_no) = True Then

                        Else

                        End If
                    Else

                    End If
                End If

            End If

            mutex = True
        End If

    End Sub

    ''' <summary>
    ''' Has its own Static guard, separate from the one in SendParameter. A failed send-and-reboot
    ''' is reported with a warning box, and the method carries on.
    ''' </summary>
    Private Sub AmpReset(ByRef paras As WizardPara)
        Static mutex As Boolean = True

        If fOnline = True AndAlso mutex = True Then
            mutex = False

            Dim wp As WizardPara() = {paras}

            If MSDA_SendUserParaAndReboot(wp) = False Then
                Dim init As String = rm.GetString("FrmWizard_RebootErrorMsg")
                Dim mes_cap As String = rm.GetString("Welvarex_AmpResetMsgBox_Cap")
                Dim msg As MsgBoxResult = MessageBox.Show(init, mes_cap, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            mutex = True
        End If
    End Sub

    ''' <summary>
    ''' Returns False when offline or when the send-and-reboot fails, with a warning shown in the
    ''' second case. Otherwise it writes EEPROM and treats GLB_OK = 0 as a cancel, which also sets
    ''' SelectFrm to Cancel. The untyped result is used as a Boolean by BtnStepNext.
    ''' </summary>
    Private Function SaveCheck(ByVal stopf As Boolean)
        Dim ret As Object = False

        If fOnline Then
            If stopf Then

                com.ComResume = False
                If Not fOnline Then
                    Return ret
                End If
                If com.ComResume Then
                    If (GLB_CommType = EnumCommType.usewifi) Then
                        MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                    Else
                        MsgBox(rm.GetString("CommunicationResumeError"))
                    End If
                    Return ret
                End If
            End If

            Dim wp As WizardPara() = {GLB_FitGain2StartPara}

            If MSDA_SendUserParaAndReboot(wp) = False Then
                MessageBox.Show(rm.GetString("FrmWizard_RebootErrorMsg"), rm.GetString("Welvarex_AmpResetMsgBox_Cap"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return ret
            End If
            Call WriteEEPROM()

            If GLB_OK = 0 Then 'cancel
                ret = False
                SelectFrm = FG_Select.Cancel
            Else
                ' WIZパラメータ書き込み完了(EEPROM)
                ret = True
            End If
        End If

        Return ret
    End Function

    '2018 10/4
    Private Sub WriteEEPROM()
        Dim frmEep As FrmEEP = New FrmEEP()
        If GLB_ParaSync Then
            frmEep.Exec("/USER/暗黙的に書込", False)
        End If
        frmEep.Dispose()
    End Sub

    ''' <summary> ガイド（Label及びTable）の更新</summary>
    ''' <param name="newStepNo">新しいStep番号。変化ない場合は-1を指定</param>
    Private Function FGPanelRefresh(ByVal newStepNo As Integer) As Boolean
        Dim ret As Boolean

        ret = False

        If newStepNo >= 0 Then
            If StepNo = newStepNo Then
            Else
                StepNo = newStepNo

                ' StepNo stays at the out-of-range value here. The button handlers treat the False
                ' result as the end of the wizard and close the form.
                If StepList.Count <= StepNo Then
                    Return ret
                End If

                FGFlowRefresh()
                Select Case StepList(StepNo)
                    Case FGPanelName.SelectModePanel
                        ChangePanel(SelectModePanel)
                    Case FGPanelName.SelectActionPanel
                        ChangePanel(SelectActionPanel)
                    Case FGPanelName.DriverReset
                        ChangePanel(tlpStep2_Main)
                    Case Else
                        pnlFitGain.Controls.Clear()

                End Select

                '起動
                CallMonitor(StepList(StepNo), fOnline, False)

            End If

            Call Me.Refresh()

            ret = True
        End If

        Return ret
    End Function

    ''' <summary>
    ''' The parameter is late-bound, so Parent and Dock are resolved at run time. This works for
    ''' both a UscSel2 and the designer table.
    ''' </summary>
    Private Sub ChangePanel(ByRef obj As Object)
        pnlFitGain.Controls.Clear()
        obj.Parent = pnlFitGain
        pnlFitGain.Controls.Add(obj)
        obj.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' Shows a window of up to three steps starting one before the current step. For example,
    ''' StepNo 2 with 3 steps gives stp_spos 1 and fills slots 0 and 1, and slot 2 is hidden. The
    ''' counter uses a width-3 right-aligned and a width-3 left-aligned field, giving "  3 / 3  " in
    ''' that case.
    ''' </summary>
    Private Sub FGFlowRefresh()
        Dim stp_pos As Integer
        Dim stp_spos As Integer
        Dim stp_no As Integer
        Dim StepTitle_def As String
        Dim StepEndPos As Integer


        lblStepNo.Text = String.Format("{0,3} / {1,-3}", StepNo + 1, StepList.Count)

        stp_spos = StepNo - 1
        If stp_spos < 0 Then
            stp_spos = 0
        End If
        StepEndPos = StepList.Count - 1

        ' This is false while StepNo is -1 or past the end of the list, so nothing is redrawn
        ' before the first refresh.
        If StepNo >= stp_spos AndAlso StepNo <= StepEndPos Then

            tlpFlow.SuspendLayout()

            If stp_spos <= 0 Then
                PicArrow0.Visible = False
            Else
                PicArrow0.Visible = True
            End If
            StepTitle_def = rm.GetString("FrmFitGain_StepTitle")

            stp_no = 0
            For stp_pos = stp_spos To stp_spos + m_StepMax

                If stp_pos >= StepEndPos + 1 Then
                    picArrow(stp_no).Visible = False
                Else
                    picArrow(stp_no).Visible = True
                End If
                If stp_pos > StepEndPos Then
                    lblFlow(stp_no).Visible = False
                Else
                    lblFlow(stp_no).Text = StepTitle_def + (stp_pos + 1).ToString

                    If StepList(stp_pos) < GLB_FitGain2StartStepNameCount Then
                        lblFlow(stp_no).Text &= vbCrLf & GLB_FitGain2StartStepName(StepList(stp_no)).Title
                    End If

                    lblFlow(stp_no).Visible = True
                    Select Case StepList(stp_pos)
                        Case FGPanelName.SelectActionPanel
                            ' Action-panel entries are tagged "Dash" and all others get an empty
                            ' tag.
                            lblFlow(stp_no).Tag = "Dash"
                        Case Else
                            lblFlow(stp_no).Tag = ""
                    End Select

                    If StepNo = stp_pos Then
                        lblFlow(stp_no).BackColor = m_SelectionBackColor
                        lblFlow(stp_no).ForeColor = m_SelectionForeColor

                        If StepList(stp_pos) < GLB_FitGain2StartStepNameCount Then

                            lblStep.Text = GLB_FitGain2StartStepName(StepList(stp_no)).Info

                        Else
                            lblStep.Text = ""
                        End If

                    Else
                        lblFlow(stp_no).BackColor = m_BackColor
                        lblFlow(stp_no).ForeColor = m_ForeColor

                    End If
                End If
                stp_no = stp_no + 1

            Next stp_pos

            tlpFlow.ResumeLayout()

            If StepNo <= 0 Then
                BtnStepNext.Focus()
                BtnStepBack.Visible = False
            Else
                BtnStepBack.Visible = True
            End If

            ' The reset step hides Back and shows the stop caption, the action step shows the end
            ' caption, and other steps show the normal Next caption.
            Select Case StepList(StepNo)
                Case FGPanelName.DriverReset
                    BtnStepBack.Visible = False
                    BtnStepNext.Text = rm.GetString("FrmFitGain_BtnStepNext_Stop")
                    Exit Select
                Case FGPanelName.SelectActionPanel
                    BtnStepNext.Text = rm.GetString("FrmFitGain_BtnStepNext_End")
                    Exit Select
                Case Else
                    BtnStepNext.Text = rm.GetString("FrmFitGain_BtnStepNext_Text")

            End Select

        End If
    End Sub

    ''' <summary>
    ''' Runs the monitor of the given step and then always resyncs the mode radio button through
    ''' pnlMain_DetermineChanged. It returns False only for a panel number it does not handle.
    ''' </summary>
    Private Function CallMonitor(ByRef panel_no As FGPanelName, ByRef com_state As Boolean, ByRef initf As Boolean) As Boolean
        Dim ret As Boolean

        ret = True
        Select Case panel_no
            Case FGPanelName.SelectModePanel
                Call SelectModePanel.Monitor(com_state)
                Exit Select
            Case FGPanelName.SelectActionPanel
                Call SelectActionPanel.Monitor(com_state)
                Exit Select
            Case FGPanelName.DriverReset
                Call DriveResetMonitor(com_state)
                Exit Select
            Case Else
                ret = False
        End Select

        Call pnlMain_DetermineChanged(panel_no, initf)

        Return ret
    End Function

    ''' <summary>
    ''' Advances at most one state per call, and only while the reset table is visible and WaitFlg
    ''' is clear. None moves at once to Step1. Step1 waits for FGEndState Reset and then moves to
    ''' Step2 online or Step3 offline. Step2 moves to Step3 when the link drops, and Step3 goes back
    ''' to None once the end state is no longer Reset.
    ''' </summary>
    Private Sub DriveResetMonitor(ByRef com_state As Boolean)
        Dim idx As Integer
        Dim backupcolor As resetstate
        backupcolor = Me.DrvRstState

        'フォーム表示中は実行
        If tlpStep2_Main.Visible Then
            If Not Me.WaitFlg Then
                '状態遷移
                Select Case Me.DrvRstState
                    Case resetstate.None
                        Me.DrvRstState = resetstate.Step1
                        Exit Select
                    Case resetstate.Step1
                        If Me.FGEndState = endstate.Reset Then

                            If fOnline = True Then
                                Me.DrvRstState = resetstate.Step2
                            Else
                                Me.DrvRstState = resetstate.Step3
                            End If

                        End If
                        Exit Select
                    Case resetstate.Step2
                        If fOnline = False Then
                            Me.DrvRstState = resetstate.Step3
                        End If
                        Exit Select
                    Case resetstate.Step3
                        If Me.FGEndState <> endstate.Reset Then
                            Me.DrvRstState = resetstate.None
                        End If
                        Exit Select
                End Select

                'フォーカス表示処理
                'もし変わっていたら全解除して再付与。
                If backupcolor <> Me.DrvRstState Then

                    For idx = 0 To lblMain.Length - 1

                        If CInt(Me.DrvRstState) = idx + 1 Then
                            lblMain(idx).BackColor = m_SelectionBackColor
                            lblMain(idx).ForeColor = m_SelectionForeColor
                            lblMainInfo(idx).BackColor = m_SelectionBackColor
                            lblMainInfo(idx).ForeColor = m_SelectionForeColor
                        Else
                            lblMain(idx).BackColor = m_BackColor
                            lblMain(idx).ForeColor = m_ForeColor
                            lblMainInfo(idx).BackColor = m_BackColor
                            lblMainInfo(idx).ForeColor = m_ForeColor
                        End If

                    Next idx

                End If
            End If
        End If
    End Sub

    ''' <summary> パラメータの値が変更されたことをパネルが通知するための関数 </summary>
    ''' <param name="panel_no">変更元パネル</param>
    Private Sub pnlMain_DetermineChanged(ByVal panel_no As Integer, ByVal initf As Boolean)
        If StopFlg Then
        Else
            StopFlg = True

            Select Case panel_no
                Case FGPanelName.SelectModePanel
                    Dim syncno As Integer
                    Dim org_2dof As Integer
                    Dim idx As Integer

                    '開始パネル
                    syncno = CInt(GLB_user_data(GLB_FitGain2StartPara.assortment, GLB_FitGain2StartPara.no))
                    org_2dof = 0

                    ' Scans the table from its end for the entry matching bit 0: bit 1 gives index
                    ' 0 and bit 0 gives index 1. Linear motors always stay on index 0.
                    If GLB_FG2_MoterType <> FG2_MoterType.Set_Linear Then
                        ' リニアモータは2DOFのみ
                        '全ての2DOF切り替え条件をチェック
                        For idx = m_ParaValues_SelMod.Length - 1 To 0 Step -1
                            If (syncno And 1) = m_ParaValues_SelMod(idx) Then
                                org_2dof = idx
                                Exit For
                            End If
                        Next
                    End If

                    Call SelectModePanel.RadioButton_Checked(org_2dof)
                    Exit Select


                Case Else

            End Select

            StopFlg = False
        End If
    End Sub

    ''' <summary>
    ''' Returns the index of the first value equal to the stored parameter, or values.Length when
    ''' none matches, because the loop counter runs past the end.
    ''' </summary>
    Private Function DetermineChange_rb(ByRef paras As WizardPara, ByRef values() As Integer) As Integer
        Dim idx As Integer

        'パラメータを取得してセレクトインデクス値に変換。
        For idx = 0 To values.Length - 1
            If GLB_user_data(paras.assortment, paras.no) = values(idx) Then
                Exit For
            End If

        Next idx

        Return idx
    End Function

    ''' <summary>
    ''' Buttons are disabled throughout. From the mode step the wizard advances to StepNo + 1. From
    ''' the reset or action step it does not advance, and ret2 False closes the form using the
    ''' SelectFrm set by SetNextActiveFrm. With a single mode step, selection 1 makes
    ''' FGPanelRefresh(1) fail against Count 1, so the form closes with M_Old.
    ''' </summary>
    Private Sub BtnStepNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnStepNext.Click
        Dim StepNoBackup As Integer
        Dim FgLoadBackup As FGPanelName 'resetパネルラッチの為
        Dim ret As Boolean
        Dim ret2 As Boolean

        StepNoBackup = StepNo

        ret = True '一個まえのcallmonitorすすんでいいか。
        ret2 = True 'gostepに進んでいいか
        DispChangeButton(False)

        ' Guards against StepNo being past the end, which FGPanelRefresh can leave behind.
        If StepNo < StepList.Count Then
            '前段階の終了を呼び出す
            Select Case StepList(StepNo) 'ステップ登録パネル
                Case FGPanelName.SelectModePanel
                    '次はリセットの時自動でSave
                    SelectOk = True

                Case FGPanelName.DriverReset
                    SelectOk = False
                    ret = False '次は再度モニタしない
                    ret2 = False

                Case FGPanelName.SelectActionPanel
                    SelectOk = True
                    ret = False
                    ret2 = False

            End Select

            '有効なSelectFrmを変更します。
            SetNextActiveFrm()

        End If

        If ret = True Then

            DrvRstState = resetstate.None
            ret2 = FGPanelRefresh(StepNoBackup + 1)

            If ret2 = True Then
                FgLoadBackup = StepList(StepNoBackup)  '戻り先のパネルを保持します。

                '次のStepへ進めます。
                WaitFlg = True
                ' Entering the reset step is what writes the parameter and reboots the amplifier.
                ' Success sets FGEndState to Reset, which DriveResetMonitor waits for in Step1.
                Select Case StepList(StepNo) 'gostep後なので、ここでは「この後表示されるパネル」がはいってる
                    Case FGPanelName.DriverReset
                        ' Nextでsaveするとき
                        ret = SaveCheck(True)

                        If ret Then
                            FGEndState = endstate.Reset
                        Else
                            FGEndState = endstate.None
                        End If
                        SelectOk = False
                End Select

                WaitFlg = False

                If ret = False Then

                    ' On a failed save, the wizard goes back only if the step before the new one
                    ' is still the step that was left.
                    If FgLoadBackup = StepList(StepNo - 1) Then
                        'FgLoadがGoStep後と同じだったら戻る。
                        ret2 = FGPanelRefresh(StepNoBackup)

                    End If

                End If

            End If

        End If

        DispChangeButton(True)

        If ret2 = False Then
            '終了処理。
            Me.Close()

        End If
    End Sub

    ''' <summary>
    ''' Moves to the previous step and jumps over a driver reset step, resetting its state. Step
    ''' index 0 equals the mode panel's enum value, so going back to the first step re-applies the
    ''' mode selection and rebuilds the later steps before the refresh.
    ''' </summary>
    Private Sub BtnStepBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnStepBack.Click
        Dim StepNoBackup As Integer
        Dim ret As Boolean
        Dim ret2 As Boolean

        StepNoBackup = StepNo - 1
        ret = True
        ret2 = True
        DispChangeButton(False)

        If StepNoBackup >= 0 Then
            Select Case StepList(StepNoBackup)
                Case FGPanelName.DriverReset
                    StepNoBackup = StepNoBackup - 1
                    DrvRstState = resetstate.None
            End Select
            SelectFrm = FG_Select.Cancel

        End If

        If ret = True Then
            pnlMain_SelectChanged(StepNoBackup)

            ret2 = FGPanelRefresh(StepNoBackup)
        End If

        DispChangeButton(True)

        If ret2 = False Then
            '終了処理。
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' DoEvents lets the enabled or disabled state repaint before the long steps that follow. It
    ''' also processes any pending input.
    ''' </summary>
    Private Sub DispChangeButton(ByVal state As Boolean)
        pnlFitGain.Enabled = state
        BtnStepBack.Enabled = state
        BtnStepNext.Enabled = state
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>終了時のフォームユニーク番号をセットします</summary>
    Private Sub SetNextActiveFrm()
        Select Case StepList(StepNo)
            Case FGPanelName.SelectModePanel
                If SelectModePanel.SelectNo = 1 Then
                    SelectFrm = FG_Select.M_Old
                End If

            Case FGPanelName.DriverReset
                SelectFrm = FG_Select.Cancel
            Case FGPanelName.SelectActionPanel
                If SelectActionPanel.SelectNo = 0 Then
                    SelectFrm = FG_Select.M_2DOF
                Else
                    SelectFrm = FG_Select.R_File
                End If

        End Select
    End Sub

    ''' <summary>
    ''' If the follow-up form cannot be opened, closing is cancelled and SelectOk is cleared, so the
    ''' next close attempt takes the Cancel confirmation path. Close, and any other value, just lets
    ''' the form close.
    ''' </summary>
    Private Sub FrmFitGain2Load_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        If SelectOk = False Then '終了
            SelectFrm = FG_Select.Cancel
        End If


        Select Case SelectFrm
            Case FG_Select.M_Old
                If Panaterm.MnuHyouji_Click_FitGain_DispChk() Then
                    FrmFitGain.Show()
                    FrmFitGain.Activate()
                Else
                    SelectOk = False
                    e.Cancel = True
                End If

            Case FG_Select.R_File
                If LoadFunction_Sub("") Then
                    FrmFitGain2Result.Show()
                    FrmFitGain2Result.Activate()
                Else
                    SelectOk = False
                    e.Cancel = True
                End If
            Case FG_Select.M_2DOF
                ' When blocked, only a message is shown and the form still closes.
                If Panaterm.IsValidBlockOpeFunc() Then
                    MsgBox(rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_FitGainDisableError"), , rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_FitGain"))
                Else
                    GLB_ExecutionRight = MSDA_ExecutionRight(True)
                    Panaterm.CheckActivateAtCom(FrmMenu.CmdGo(15).Text)

                    If MSD_Selretia_Kidou_Check(True, rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_FitGain"), rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_FitGainExclusionError")) Then
                        FrmFitGain2.Show()
                        FrmFitGain2.Activate()
                    Else
                        SelectOk = False
                        e.Cancel = True
                    End If
                End If
            Case FG_Select.Cancel
                If UTY_Sure(rm.GetString("FrmFitGain_Close_Kakunin"), "よろしいですか？") Then
                Else
                    e.Cancel = True
                    Exit Sub
                End If


            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Stops the monitor timer so no tick runs against a closed form.
    ''' </summary>
    Private Sub FrmFitGain2Load_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If TimMoniCommand.Enabled = True Then
            TimMoniCommand.Enabled = False
        End If
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' Each tick re-enables the timer only on paths that keep the wizard running: while StopFlg is
    ''' set, or after a monitor pass. Closing, a hidden form or an application shutdown leaves it
    ''' off.
    ''' </summary>
    Private Sub TimMoniCommand_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimMoniCommand.Tick
        Dim ComClose As Boolean

        'モニタタイマー処理中にクエリが動作しているときに、
        'タイマーイベント発生が実行され、
        '再入りしてしまう事を抑止するため、
        'タイマーイベント制御をここで行う。

        TimMoniCommand.Enabled = False

        If Me.Visible = True Then
            'アプリケーションが一時停止中にタンクアイコンからの復活処理を
            '受け付けるためにフォームの上にある処理を一旦実行する。
            Call System.Windows.Forms.Application.DoEvents()

            If Panaterm.IsCloseGoing(Me.TimMoniCommand) = False AndAlso ErrorClose = False Then


                If StopFlg Then
                    TimMoniCommand.Enabled = True
                Else
                    If FGEndState = FrmFitGain2Load.endstate.ErrClose Then
                        Me.Close()

                    Else

                        If ComClose = True Then '通信切断
                            FGEndState = FrmFitGain2Load.endstate.ComClose
                            Me.Close()
                        Else

                            ' StepNo can be past the end after a failed refresh, so the monitor
                            ' runs only for a valid step.
                            If StepList.Count > StepNo Then
                                'フォーカス当たっている画面のモニタ実行。

                                CallMonitor(StepList(StepNo), fOnline, False)
                            End If

                            TimMoniCommand.Enabled = True
                        End If

                    End If 'error close
                End If 'stopflg
            End If 'iswelvarexclose
        End If 'visible

    End Sub

    ''' <summary>
    ''' Only while step 1 is in reset Step2 does a lost link keep the wizard open. The wizard goes
    ''' offline, slows the timer to 1000 ms and forces a full redraw of the same step, and the next
    ''' monitor pass moves the reset to Step3. In every other case the form closes through
    ''' ConnectEnd.
    ''' </summary>
    Public Sub ConnectError()
        'ファインチューニングのOperationProcessingEndはResetStepを表示しているときのみ
        If StepNo = 1 AndAlso DrvRstState = resetstate.Step2 Then
            TimMoniCommand.Enabled = False

            BtnStepBack.Enabled = False
            BtnStepNext.Enabled = False
            System.Windows.Forms.Application.DoEvents()

            fOnline = False

            TimMoniCommand.Interval = 1000

            Dim backup As Integer
            backup = StepNo
            StepNo = -1

            FGPanelRefresh(backup)
            BtnStepBack.Enabled = True
            BtnStepNext.Enabled = True
            BtnStepNext.Focus()
            TimMoniCommand.Enabled = True

        Else
            ConnectEnd()
        End If
    End Sub

    ''' <summary>
    ''' Goes back online and rebuilds the steps from the current mode selection, this time querying
    ''' the amplifier because LoadFlg is True. The backuplen variable holds that selection first and
    ''' then the last step index.
    ''' </summary>
    Public Sub ConnectResume()
        Dim backuplen As Integer
        Dim laststate As endstate

        TimMoniCommand.Enabled = False

        BtnStepBack.Enabled = False
        BtnStepNext.Enabled = False
        System.Windows.Forms.Application.DoEvents()
        fOnline = True

        '解除後処理
        With Me

            laststate = .FGEndState
            backuplen = SelectModePanel.SelectNo
            MakeStepList_ConMod(backuplen)
            backuplen = .StepList.Count - 1

            ' Only a link that returned during a reset is handled by last step. Mode only closes
            ' the form, the action step marks Finish, and the reset step restarts at Step1.
            ' Anything else closes the form with Close.
            If laststate = endstate.Reset Then 'Driver Reset
                '指定のパネルを探す
                Select Case StepList(StepList.Count - 1)
                    Case FGPanelName.SelectModePanel
                        'フィッティング終了
                        .FGEndState = endstate.Reset
                        .SelectOk = True
                        .Close()

                    Case FGPanelName.SelectActionPanel
                        '手動調整中(非オートモード)
                        .FGEndState = endstate.Finish
                    Case FGPanelName.DriverReset
                        'オートモード
                        .DrvRstState = resetstate.Step1
                        .FGEndState = endstate.Reset
                        .SelectOk = False

                        Me.DriveResetMonitor(fOnline)

                        Exit Select
                    Case Else
                        '強制終了
                        .SelectFrm = FG_Select.Close
                        .SelectOk = True
                        .Close()
                End Select
            End If

            ' Setting StepNo to -1 forces FGPanelRefresh to redraw the last step even if it was
            ' already shown.
            .StepNo = -1
            .FGPanelRefresh(backuplen)

            BtnStepBack.Enabled = True
            BtnStepNext.Enabled = True
            BtnStepNext.Focus()
            TimMoniCommand.Enabled = True
        End With

    End Sub

    ''' <summary>
    ''' SelectOk True stops FormClosing from asking for confirmation, and Close opens no follow-up
    ''' form.
    ''' </summary>
    Public Sub ConnectEnd()
        SelectFrm = FG_Select.Close
        SelectOk = True
        Me.Close()
    End Sub

End Class
End Namespace
