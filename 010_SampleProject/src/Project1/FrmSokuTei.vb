' Runs a driver-side data capture from a modal dialog and collects the returned samples into
' RD.RBuf. Exec loads the last settings from RD into the inputs, sets up the servo-on button and
' the auto checkbox, and may overwrite some driver parameters while the dialog is open, putting
' them back after ShowDialog returns. The execute button shows caution dialogs, takes the
' communication lock and sends one request through send_buf. TimDatPol_Tick then fetches one page
' per tick into RD.RBuf until GLB_Points values have arrived, and stores the settings back into
' RD. TimHstMnt_Tick keeps checking the step-error state and closes the form when it is flagged.
' Exec returns ReturnCode, which is "cancel", "failure" or "success".
Option Strict Off
Option Explicit On
Namespace Project1
Friend Partial Class FrmSokuTei
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set only by FormClosed. TimDatPol_Tick checks it right after its blocking driver call, so a
    ''' poll that finishes after the form closed releases the lock and stops.
    ''' </summary>
    Dim fClose As Boolean
    ''' <summary>
    ''' Guards Load so its setup runs once. Exec calls Load directly before ShowDialog, and the real
    ''' Load event then returns at once.
    ''' </summary>
    Private FrmSokuTeiActive As Boolean
    ''' <summary>
    ''' Becomes True only in Exec, when GainFlg is set and tuning information entry 5 is "1". It
    ''' chooses between the manual servo-on button mode and the plain mode in almost every handler.
    ''' </summary>
    Dim AutoSrvOn As Boolean = False
    ''' <summary>
    ''' Opened from ini\sokutei.adj in Load and handed to Adj.ADJ_Ctrl each time one of the four
    ''' inputs loses focus.
    ''' </summary>
    Dim adj_Renamed As Adj.s_adj


    ''' <summary>
    ''' Page index written to send_buf(0) on each data poll. CmdZiKkou resets it to 0, and
    ''' TimDatPol_Tick advances it only after a page has been stored.
    ''' </summary>
    Dim PageCnt As Short
    ''' <summary>
    ''' Value that Exec returns. CmdZiKkou and Exec reset it to "cancel", FFTMeasure sets "failure"
    ''' just before the request, and a complete data set sets "success".
    ''' </summary>
    Dim ReturnCode As String
    ''' <summary>
    ''' Raised when COM_Err(4) is seen on any page during polling. After the last page it makes the
    ''' operator see the re-measure message.
    ''' </summary>
    Dim TrcSat As Boolean
    ''' <summary>
    ''' Each holds the text of its input as it was on Enter. Pressing Esc in that input restores it.
    ''' </summary>
    Dim TxtOffBuf, TxtAmpBuf, TxtTrqBuf, TxtSmpBuf As String
    Dim ChkFceBuf As Short
    ''' <summary>
    ''' Next write index into RD.RBuf, held as Object. It is also copied into the progress bar after
    ''' each page.
    ''' </summary>
    Dim DataPtr As Object
    ''' <summary>
    ''' Copied from Exec's f_GetOnly. When True, CmdZiKkou skips FFTMeasure and goes straight to
    ''' polling, and the servo controls are laid out for reading only.
    ''' </summary>
    Dim GetOnly As Boolean = False
    ''' <summary>
    ''' Set True at the start of polling. The first page-0 reply is then dropped once, and page 0 is
    ''' asked for again.
    ''' </summary>
    Dim Pastflg As Boolean
    ''' <summary>
    ''' Original driver values of the parameters overwritten by AboidInvalidityPara, indexed like
    ''' GLB_FftTuningAboidParameter. NeedAboidData sizes it.
    ''' </summary>
    Dim AboidData() As Double
    Dim Flag_2DOF As Boolean = False
    Dim Flag_TrqN As Boolean = False
    ''' <summary>
    ''' Number of leading entries of GLB_FftTuningAboidParameter already overwritten. It bounds the
    ''' restore loop in TurnBackInvalidityPara.
    ''' </summary>
    Dim AboidSaved As Integer = 0

    ''' <summary>
    ''' Every Lbl1 slot first gets a fresh Label, and then slots 0, 1 and 4 to 9 are replaced by the
    ''' designer labels. Slots 2 and 3 therefore hold labels that are not on the form, so no index
    ''' from 0 to 9 is Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        For i As Integer = 0 To Lbl1.Length - 1
            Lbl1(i) = New System.Windows.Forms.Label()
        Next
        Lbl1(0) = _Lbl1_0
        Lbl1(1) = _Lbl1_1
        Lbl1(4) = _Lbl1_4
        Lbl1(5) = _Lbl1_5
        Lbl1(6) = _Lbl1_6
        Lbl1(7) = _Lbl1_7
        Lbl1(8) = _Lbl1_8
        Lbl1(9) = _Lbl1_9
        Me.Font = AppFonts.MiddleFont(False)
    End Sub

    ''' <summary>
    ''' True when bit 0 of user parameter (6,47) is set. It reads the local copy, so it relies on
    ''' CheckEnabled(6,47) having just refreshed that value from the driver.
    ''' </summary>
    Private ReadOnly Property ControlCheck_2DOF() As Boolean
        Get
            If (Glb0.GLB_user_data(6, 47) And &H1) = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property
    ''' <summary>
    ''' Delegates to SysParaRead. That call refreshes the local copy of the parameter and reports
    ''' whether it is writable over an open port.
    ''' </summary>
    Private ReadOnly Property CheckEnabled(Assort As Integer, No As Integer) As Boolean
        Get
            Return SysParaRead(Assort, No)
        End Get
    End Property

#Region "一括自動"
    ''' <summary>
    ''' Maps to bit &amp;H400 of user data (18,5). The setter keeps every other bit of the word. For
    ''' example, a current word of &amp;H0001 set to True writes &amp;H0401, and set to False it
    ''' writes &amp;H0001 again. SysParaCng then performs the write.
    ''' </summary>
    Private Property AutoServoOnParameter() As Boolean
        Get
            Return (GLB_user_data(18, 5) And &H400) <> 0
        End Get
        Set(value As Boolean)
            Const IX = 18
            Const IY = 5
            Dim c As Integer
            Dim V As Integer = GLB0.GLB_user_data(IX, IY)

            If value Then
                c = V Or &H400
            Else
                c = V And &HFFFFFBFF
            End If

            SysParaCng(IX, IY, c)
        End Set
    End Property
    ''' <summary>
    ''' Inverted bit: True means bit &amp;H40 of user data (18,31) is clear. So setting True clears
    ''' the bit (&amp;H0047 becomes &amp;H0007) and setting False sets it.
    ''' </summary>
    Private Property ServoOnDivideParameter() As Boolean
        Get
            Return (GLB_user_data(18, 31) And &H40) = 0
        End Get
        Set(value As Boolean)
            Const IX = 18
            Const IY = 31
            Dim c As Integer
            Dim V As Integer = GLB0.GLB_user_data(IX, IY)

            If value Then
                c = V And &HFFFFFFBF
            Else
                c = V Or &H40
            End If

            SysParaCng(IX, IY, c)
        End Set
    End Property

    ''' <summary>
    ''' Writes one parameter word to the driver. It builds a one-entry Para with the menu limits and
    ''' packs the position as IX*256+IY, so (18,5) gives 4613. It does nothing when attribute
    ''' &amp;H80 or &amp;H100 is set or when the port is closed. Attribute &amp;H8 chooses system
    ''' rather than user parameter calls for the read and the write.
    ''' </summary>
    Private Sub SysParaCng(ByRef IX As Integer, ByRef IY As Integer, ByRef V As Integer)
        Dim pci As Integer
        Dim old As Integer

        Dim Para(0) As GLB0.Para
        Para(0).Assortment = CStr(IX)
        Para(0).No = CStr(IY)
        Para(0).Min_Data = GLB0.GLB_ParaMenu(IX, IY).min_data
        Para(0).Max_Data = GLB0.GLB_ParaMenu(IX, IY).max_data
        pci = IX * 256 + IY
        If Not (PMT_ChkAtr(pci, &H80S) Or PMT_ChkAtr(pci, &H100S)) Then
            If GLB_Port Then
                Dim result As Boolean
                If PMT_ChkAtr(pci, &H8S) Then
                    result = MSDA_RecvSystemPara(Para, True)
                Else
                    result = MSDA_RecvUserPara(Para, True)
                End If

                ' Captured after the fresh read, so the rollback value is the driver's current
                ' value and not an older local copy.
                old = GLB0.GLB_user_data(IX, IY)
                If result Then
                    ' An unchanged value is not sent. This also ends the loop when
                    ' ChkAuto_CheckStateChanged reverts the checkbox.
                    If GLB0.GLB_user_data(IX, IY) = V Then
                        Exit Sub
                    End If
                    If GLB_Port = False Then
                        Exit Sub
                    End If
                    GLB0.GLB_user_data(IX, IY) = V

                    If PMT_ChkAtr(pci, &H8S) Then
                        If MSDZ_SendOneSysPara(pci) Then
                            MSDA_RecvSystemPara(Para, True)
                        Else
                            ' A failed send puts the local copy back, so GLB_user_data keeps
                            ' matching the driver. Callers detect the failure by reading the
                            ' property again.
                            GLB0.GLB_user_data(IX, IY) = old
                        End If
                    Else
                        If MSDZ_SendOnePara(pci) Then
                            MSDA_RecvUserPara(Para, True)
                        Else
                            GLB0.GLB_user_data(IX, IY) = old
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Whether (18,5) can be written. Exec uses it to decide if the auto checkbox may follow the
    ''' stored bit.
    ''' </summary>
    Private ReadOnly Property AutoServoOnEnabled() As Boolean
        Get
            Const IX = 18
            Const IY = 5
            Return SysParaRead(IX, IY)
        End Get
    End Property
    ''' <summary>
    ''' Whether (18,31) can be written. In auto mode it decides if the checkbox may follow the
    ''' stored divide bit.
    ''' </summary>
    Private ReadOnly Property ServoOnDivideEnabled() As Boolean
        Get
            Const IX = 18
            Const IY = 31
            Return SysParaRead(IX, IY)
        End Get
    End Property
    ''' <summary>
    ''' Refreshes the local copy of one parameter from the driver, with the read result ignored, and
    ''' then reports writability. It returns True only when the port is open and neither attribute
    ''' &amp;H80 nor &amp;H100 is set. When the port is closed it reads nothing and returns False.
    ''' </summary>
    Private Function SysParaRead(ByRef IX As Integer, ByRef IY As Integer) As Boolean
        Dim ret As Boolean = False
        Dim pci As Integer = IX * 256 + IY

        Dim Para(0) As GLB0.Para
        Para(0).Assortment = CStr(IX)
        Para(0).No = CStr(IY)
        Para(0).Min_Data = GLB0.GLB_ParaMenu(IX, IY).min_data
        Para(0).Max_Data = GLB0.GLB_ParaMenu(IX, IY).max_data

        If GLB_Port Then
            If PMT_ChkAtr(pci, &H8S) Then
                MSDA_RecvSystemPara(Para, True)
            Else
                MSDA_RecvUserPara(Para, True)
            End If

            If Not (PMT_ChkAtr(pci, &H80S) Or PMT_ChkAtr(pci, &H100S)) Then
                ret = True
            End If
        End If

        Return ret
    End Function

#End Region

    ''' <summary>
    ''' ChkAuto.Tag holds the Boolean that Exec chose on opening. In plain mode this writes that
    ''' value back to the auto servo-on bit, undoing the write CmdZiKkou makes from ChkAuto.Checked.
    ''' If Exec never set the Tag to a Boolean, nothing is written.
    ''' </summary>
    Private Sub FrmSokuTei_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If ChkAuto.Tag.GetType.Name = "Boolean" Then
            If AutoSrvOn = False Then
                AutoServoOnParameter = CBool(ChkAuto.Tag)
            End If
        End If

        fClose = True
    End Sub
    ''' <summary>
    ''' Sets up the form once per instance, whether called by Exec or by the Load event. The help
    ''' file name is "help\" followed by the resource language prefix and "FftTuning.pdf". If that
    ''' file is missing, F1 help is switched off for the form.
    ''' </summary>
    Private Sub FrmSokuTei_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If FrmSokuTeiActive Then Exit Sub

        Me.Icon = rm.GetObject("IcoWELVAREX")

        Dim HelpFilePath As String

        Dim filepath As String = "help\" + rm.GetString("defFileLanguage").ToString + "FftTuning.pdf"
        HelpFilePath = UTY_AppFullPath(filepath)
        If System.IO.File.Exists(HelpFilePath) Then
            Me.HelpProvider1.HelpNamespace = HelpFilePath
            Me.HelpProvider1.SetShowHelp(Me, True)
        Else
            Me.HelpProvider1.HelpNamespace = ""
            Me.HelpProvider1.SetShowHelp(Me, False)
        End If


        'スクロール可
        If GLB15.AutoScrolEnable(Me.Name, Me.GetType) Then
            Me.AutoScroll = True
        End If

        fClose = False
        ' The adjustment settings must be open before any input raises Leave, which calls ADJ_Ctrl
        ' with them.
        adj_Renamed.Initialize()
        Void = Adj.ADJ_Open(adj_Renamed, "ini\sokutei.adj")
        ' Leaves 10 of headroom above GLB_Points, so a last page that pushes DataPtr slightly past
        ' GLB_Points can still be assigned to Value without exceeding Maximum.
        PbrTenSou.Maximum = GLB_Points + 10

        ' Set before the immediate step-error check that follows. If that check closes the form, a
        ' repeated Load still exits early.
        FrmSokuTeiActive = True

        'コントロールの値を読み込む
        TimHstMnt_Tick(TimHstMnt, New System.EventArgs())
    End Sub
    ''' <summary>
    ''' Entry point: prepares the controls, shows the form modally and returns ReturnCode. GainFlg
    ''' is only read. It may return "cancel" before showing anything when the step-error check fails
    ''' or when Load already closed the form.
    ''' </summary>
    Public Function Exec(ByRef GainFlg As Boolean, ByVal f_GetOnly As Boolean) As String

        ' The monitor timer is stopped during setup and restarted by the handlers that finish an
        ' action.
        TimHstMnt.Enabled = False

        ' The check applies only when bit m_Bit of user data (m_Assort, m_No) is set. A Code with
        ' both &H80 and &H1 set, for example &H81, shows the message and cancels. A zero return
        ' from MSDA_StepErrGet cancels without a message. Any other Code carries on.
        If GLB_user_data(m_Assort, m_No) And m_Bit Then
            Dim Code As Short = 0
            Dim result As Boolean
            result = (MSDA_StepErrGet(Code) <> 0)

            If result AndAlso ((Code And &H80S) <> 0) AndAlso ((Code And &H1S) <> 0) Then
                '上位エラー通知応答時には処理を行わない
                MsgBox(rm.GetString("FrmSokuTei_FrmSokuTei_SokuTeiMae_Message").ToString, , rm.GetString("MeasurementError").ToString)
                ReturnCode = "cancel"
                Return ReturnCode
            ElseIf result = False Then
                ReturnCode = "cancel"
                Return ReturnCode
            End If
        End If

        ' On the first call Load is run here so the controls exist before they are filled. Tuning
        ' information entries 3 and 4 replace the captions of labels 0 and 1 when not empty, and
        ' entry 5 equal to "1" switches on auto servo mode. All of this requires at least 6
        ' entries.
        If FrmSokuTeiActive = False Then
            FrmSokuTei_Load(Nothing, Nothing)
            If GainFlg AndAlso GLB_FftTuningInformationCount >= 6 Then
                If GLB_FftTuningInformation(3).value <> "" Then
                    _Lbl1_0.Text = GLB_FftTuningInformation(3).value
                End If
                If GLB_FftTuningInformation(4).value <> "" Then
                    _Lbl1_1.Text = GLB_FftTuningInformation(4).value
                End If
                If GLB_FftTuningInformation(5).value = "1" Then
                    AutoSrvOn = True
                End If
            End If
        End If

        ' The step-error check at the end of Load may already have closed and disposed the form.
        If Me.IsDisposed Then
            ReturnCode = "cancel"
            Return ReturnCode
        End If

        FrmLog.log("Status", 1)
        ' Mode 0 shows the amplitude input and its labels. Any other mode shows the torque input
        ' and forces the offset to 0 with the box disabled.
        TxtAmp.Text = RD.Amp
        TxtTrq.Text = RD.Trq
        TxtOff.Text = RD.Off
        TxtSmp.Text = RD.Smp
        If RD.Mode = 0 Then
            TxtAmp.Visible = True
            Lbl1(0).Visible = True
            Lbl1(1).Visible = True
            TxtTrq.Visible = False
            Lbl1(8).Visible = False
            TxtOff.Enabled = True
            TxtSmp.Enabled = True
        Else
            TxtTrq.Visible = True
            Lbl1(8).Visible = True
            TxtAmp.Visible = False
            Lbl1(0).Visible = False
            Lbl1(1).Visible = False
            TxtOff.Text = CStr(0)
            TxtOff.Enabled = False
            TxtSmp.Enabled = True
        End If

        ' Remembers whether the offset is allowed in this mode. ServoOnCyuu ANDs its enable state
        ' with this value, so a later enable never turns the offset box back on in a torque mode.
        TxtOff.Tag = TxtOff.Enabled

        If RD.FceEnabled Then
            ChkFce.Visible = True
            ChkFce.CheckState = RD.Fce
            Lbl1(7).Visible = True
        Else
            ChkFce.Visible = False
            Lbl1(7).Visible = False
        End If

        ' Rpmchk runs after the inputs are filled, so the execute button starts in the state
        ' matching the loaded values.
        Panaterm.CheckActivateAtCom(FrmMenu.CmdGo(6).Text)
        Rpmchk()

        'バックアップ経由呼び出しなら
        GetOnly = f_GetOnly

        'オートの処理
        Dim sw As Boolean
        ' In auto mode the servo button and its hint are shown. When the divide bit can be
        ' written, sw follows it; otherwise sw is True and the checkbox is locked. In GetOnly mode
        ' the checkbox is locked in every case.
        If AutoSrvOn Then
            _LblMsg_0.Visible = True
            CmdOn.Visible = True

            If GetOnly Then
                If ServoOnDivideEnabled Then
                    sw = ServoOnDivideParameter
                Else
                    sw = True
                End If
                Lbl1(9).Enabled = False
                ChkAuto.Enabled = False
            Else
                If ServoOnDivideEnabled Then
                    sw = ServoOnDivideParameter
                Else
                    sw = True
                    Lbl1(9).Enabled = False
                    ChkAuto.Enabled = False
                End If
            End If
        Else
            'サーボドライバ型名判定によって一括がらみコントロールを隠す
            _LblMsg_0.Visible = False
            CmdOn.Visible = False

            ' In plain mode the checkbox shows the stored auto servo-on bit when that bit can be
            ' written; otherwise it is False and locked.
            If AutoServoOnEnabled Then
                sw = AutoServoOnParameter
            Else
                sw = False
                Lbl1(9).Enabled = False
                ChkAuto.Enabled = False
            End If
        End If

        ' Setting Checked can raise ChkAuto_CheckStateChanged, which only acts in auto mode. The
        ' Tag is stored last and is what FormClosed writes back.
        ChkAuto.Checked = sw
        AutoServoOnCyuu(sw)
        ChkAuto.Tag = sw

        ' Stays "cancel" unless FFTMeasure reaches its request or a full data set arrives while
        ' the dialog is open.
        ReturnCode = "cancel"

        '2.有効判断処理
        Dim NeedAb As Boolean = NeedAboidData()
        ' NeedAboidData talks to the driver, and the form is checked again so a disposed form is
        ' never shown.
        If Me.IsDisposed Then
            Return ReturnCode
        End If

        ' The overrides stay in force only while the modal dialog is open. If AboidInvalidityPara
        ' stops partway, the dialog is still shown, and AboidSaved makes sure the entries already
        ' overwritten are restored afterwards.
        If NeedAb = True Then
            If Not AboidInvalidityPara() Then              '無効時を行い
                If Me.IsDisposed Then
                    Return ReturnCode
                End If
            End If

            '3.表示
            Me.ShowDialog()

            TurnBackInvalidityPara()

        Else
            Me.ShowDialog()
        End If


        Return ReturnCode
    End Function


    ''' <summary>
    ''' Returns True when at least one kind of override applies, and then sizes AboidData to the
    ''' parameter list. Torque applies when (6,7) can be written and RD.Mode is 1. 2DOF applies when
    ''' (6,47) can be written and its bit 0 is set. An empty list returns False before any driver
    ''' read. Both flags keep their value across Exec calls on the same instance.
    ''' </summary>
    Private Function NeedAboidData() As Boolean
        Dim ret As Boolean = False


        If GLB_FftTuningAboidParameterCount - 1 < 0 Then
            Return False
        End If

        'トルク制御チェック
        If CheckEnabled(6, 7) Then
            If RD.Mode = 1 Then
                Flag_TrqN = True
            End If
        End If

        '2dofチェック
        If CheckEnabled(6, 47) Then
            If ControlCheck_2DOF Then
                Flag_2DOF = True
            End If
        End If


        If Flag_2DOF = True Or Flag_TrqN = True Then
            ReDim AboidData(GLB_FftTuningAboidParameterCount - 1)
            ret = True
        End If


        Return ret
    End Function

    ''' <summary>
    ''' For each listed parameter whose Kind matches an active flag (bit 1 for 2DOF, bit 2 for
    ''' torque), it reads the driver value, saves it, writes the entry's Value, sends it and reads
    ''' it back. Comparisons bind tighter than And, so an entry with Kind 3 is taken when either
    ''' flag is set. The first failed call returns False and leaves the rest untouched.
    ''' </summary>
    Private Function AboidInvalidityPara() As Boolean
        Dim ret As Boolean = False
        Dim i As Integer
        AboidSaved = 0

        For i = 0 To GLB_FftTuningAboidParameterCount - 1
            With GLB_FftTuningAboidParameter(i)

                If (.Kind And 1S) = 1S And Flag_2DOF = True OrElse (.Kind And 2S) = 2S And Flag_TrqN = True Then
                    If MSDA_RecvOnePara(.Assort, .No) = False Then
                        Return False
                    End If

                    AboidData(i) = GLB0.GLB_user_data(.Assort, .No)
                    ' The count is raised before the local value is replaced, so an entry whose
                    ' send then fails is still restored later.
                    AboidSaved = i + 1
                    GLB0.GLB_user_data(.Assort, .No) = .Value
                    If MSDA_SendOnePara(.Assort, .No) = False Then
                        Return False
                    End If

                    If MSDA_RecvOnePara(.Assort, .No) = False Then
                        Return False
                    End If
                End If
            End With
        Next i
        ret = True
        Return ret
    End Function
    ''' <summary>
    ''' Walks only the first AboidSaved entries and applies the same Kind filter, so it restores
    ''' exactly the entries the override touched. It writes back the saved value, sends it and reads
    ''' it back, and stops at the first failure.
    ''' </summary>
    Private Function TurnBackInvalidityPara() As Boolean
        Dim ret As Boolean = False
        Dim i As Integer


        For i = 0 To AboidSaved - 1
            With GLB_FftTuningAboidParameter(i)
                If (.Kind And 1S) = 1S And Flag_2DOF = True OrElse (.Kind And 2S) = 2S And Flag_TrqN = True Then
                    GLB0.GLB_user_data(.Assort, .No) = AboidData(i)
                    If MSDA_SendOnePara(.Assort, .No) = False Then
                        Return False
                    End If

                    If MSDA_RecvOnePara(.Assort, .No) = False Then
                        Return False
                    End If
                End If
            End With
        Next i
        ret = True
        Return ret
    End Function
    Private Sub FrmSokuTei_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        TxtAmp_Focus()
    End Sub
    ''' <summary>
    ''' Esc anywhere on the form switches the servo off through the same toggle as the button
    ''' whenever the button's Tag shows it is on.
    ''' </summary>
    Private Sub FrmSokuTei_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Dim key As String = e.KeyChar.ToString

        If key = ChrW(27) Then
            If CBool(CmdOn.Tag) Then
                CmdOn_Click(CmdOn, Nothing)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Focuses whichever level input is visible for the current mode: amplitude in mode 0, torque
    ''' otherwise.
    ''' </summary>
    Private Sub TxtAmp_Focus()
        If RD.Mode = 0 Then
            TxtAmp.Focus()
        Else
            TxtTrq.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Turns the servo off first if it is on, then saves the current inputs into RD and closes.
    ''' CShort raises an exception for text that is not a number within Short range, and in that
    ''' case the form stays open.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        If CBool(CmdOn.Tag) Then
            CmdOn_Click(CmdOn, Nothing)
        End If

        RD.Amp = CShort(TxtAmp.Text)
        RD.Trq = CShort(TxtTrq.Text)
        RD.Off = CShort(TxtOff.Text)
        RD.Smp = CShort(TxtSmp.Text)
        RD.BuI = 0
        RD.KisyuCode = 0
        RD.Fce = CShort(ChkFce.CheckState)
        Me.Close()
    End Sub
    Private Sub MakeSokuTei()
        FrmLog.log(rm.GetString("FrmSokuTei_FrmSokuTei_MakeSokuTei_Send").ToString, 1)
    End Sub
    ''' <summary>
    ''' SW True marks a run in progress. It locks COM channel 1, disables execute and the condition
    ''' frame, and enables stop. Cancel follows only when the servo button is disabled, because
    ''' otherwise ServoOnCyuu owns it. Focus returns to the level input when the run ends.
    ''' </summary>
    Private Sub SokuTeiCyuu(ByRef SW As Boolean)
        If SW Then
            Call COM_Lock(CShort(1))
            LblResult.Text = rm.GetString("StartMeasure").ToString
        Else
            Call COM_UnLock(CShort(1))
            LblResult.Text = rm.GetString("CMPMeasure").ToString
        End If


        CmdZiKkou.Enabled = Not SW

        CmdCyuuShi.Enabled = SW
        FramZyouKen.Enabled = Not SW
        If CmdOn.Enabled = False Then
            CmdCancel.Enabled = Not SW
        End If

        If SW = False Then
            TxtAmp_Focus()
        End If


    End Sub
    ''' <summary>
    ''' Used after a completed capture while the servo is still on. Only execute is disabled, so the
    ''' operator has to switch the servo off to leave.
    ''' </summary>
    Private Sub ServoOffMati()
        CmdZiKkou.Enabled = False

    End Sub
    ''' <summary>
    ''' Sends the stop command only while the progress bar is 0, which means no page has arrived yet
    ''' after a successful request. Either way it releases the lock, ends the running state,
    ''' restarts the monitor and stops both poll timers.
    ''' </summary>
    Private Sub CmdCyuuShi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCyuuShi.Click

        If PbrTenSou.Value = 0 Then
            Void = SokuTeiCyuShi()
        End If

        Dim SW As Boolean

        'コマンド受信停止
        SW = False
        Void = MSDA_Lock(SW)

        FrmLog.log(rm.GetString("FrmSokuTei_FrmSokuTei_CmdCyuuShi_Click_Exit").ToString, 1)

        SW = False
        SokuTeiCyuu(SW)
        TimHstMnt.Enabled = True
        TimRcvPol.Enabled = False
        TimDatPol.Enabled = False
        MsgBox(rm.GetString("interruptMeasure").ToString, , rm.GetString("FrequencyMeasure").ToString)
        LblResult.Text = rm.GetString("interruptMeasure").ToString
    End Sub
    Private Sub CmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        If HelpProvider1.HelpNamespace <> vbNullString Then
            System.Windows.Forms.Help.ShowHelp(Me, HelpProvider1.HelpNamespace, HelpNavigator.TableOfContents)
        Else
            MsgBox(rm.GetString("HelpOpenErrorForNone").ToString)
        End If

    End Sub
    ''' <summary>
    ''' In GetOnly mode all inputs and execute are enabled whatever SW is, but the force and auto
    ''' checkboxes stay disabled. Otherwise every input follows SW. When the servo button is usable,
    ''' cancel and the auto checkbox take the opposite state, so the operator cannot leave with the
    ''' servo on.
    ''' </summary>
    Private Sub ServoOnCyuu(ByRef SW As Boolean)
        Dim Ena As Boolean
        Ena = True
        LblResult.Text = ""

        If GetOnly = True Then
            CmdCancel.Enabled = True
            ChkAuto.Enabled = False

            CmdZiKkou.Enabled = True

            Lbl1(5).Enabled = True
            TxtAmp.Enabled = True
            TxtTrq.Enabled = True
            Lbl1(0).Enabled = True
            Lbl1(8).Enabled = True

            Lbl1(6).Enabled = True
            TxtOff.Enabled = Ena And CBool(TxtOff.Tag)

            Lbl1(1).Enabled = True
            Lbl1(4).Enabled = True
            TxtSmp.Enabled = True

            Lbl1(7).Enabled = False
            ChkFce.Enabled = False

        Else
            CmdZiKkou.Enabled = SW

            Lbl1(5).Enabled = SW
            TxtAmp.Enabled = SW
            TxtTrq.Enabled = SW
            Lbl1(0).Enabled = SW
            Lbl1(8).Enabled = SW

            Lbl1(6).Enabled = SW
            TxtOff.Enabled = SW And CBool(TxtOff.Tag)

            Lbl1(1).Enabled = SW
            Lbl1(4).Enabled = SW
            TxtSmp.Enabled = SW

            Lbl1(7).Enabled = SW
            ChkFce.Enabled = SW

            If CmdOn.Enabled Then
                CmdCancel.Enabled = Not SW
                ChkAuto.Enabled = Not SW
            End If
        End If

        If SW Then
            TxtAmp_Focus()
        End If

    End Sub
    ''' <summary>
    ''' Flips the Tag and caption first, then tries to reach that state in the driver, but only in
    ''' auto mode. If the final SW differs from the Tag, a recursive call flips them back. ReTrig
    ''' makes that nested call return right after updating the caption. For example, switching on
    ''' and then cancelling the caution dialog leaves SW False against a True Tag, so the recursion
    ''' restores the ON caption.
    ''' </summary>
    Private Sub CmdOn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdOn.Click
        Dim ErrFlg As Boolean
        Static ReTrig As Boolean = False
        Dim CloseSW As Boolean = False

        TimHstMnt.Enabled = False

        CmdOn.Tag = Not CBool(CmdOn.Tag)

        Dim SW As Boolean = CBool(CmdOn.Tag)
        If SW Then
            CmdOn.Text = rm.GetString("FrmSpsr_FrmSpsr_SrvOff")
            CmdOn.BackColor = Color.Red
            CmdOn.ForeColor = Color.Black
        Else
            CmdOn.Text = rm.GetString("FrmSpsr_FrmSpsr_SrvOn")
            CmdOn.BackColor = System.Drawing.SystemColors.Control
            CmdOn.ForeColor = System.Drawing.SystemColors.ControlText
        End If

        If ReTrig Then
            Return
        End If

        If AutoSrvOn Then

            ReTrig = True

            ' A failed communication check forces the off state no matter which way the operator
            ' toggled.
            If Not MSD_check(False, "通信エラー") Then
                SW = False              '戻り値でStateを書き換え
            Else
                If Not MSDA_Lock(True) Then
                    ' A failed lock inverts the requested state, so the Tag check below undoes the
                    ' toggle.
                    SW = Not SW
                Else
                    If SW Then
                        If COM_IsLock() Then
                            MsgBox(rm.GetString("FrmSokuTei_FrmSokuTei_CmdZiKkou_Click_Comm").ToString, , rm.GetString("FrequencyMeasure").ToString)
                            SW = False
                        Else
                            ComResume = False
                            Dim Frmcaution As New FrmCaution()
                            Dim dummy As Short
                            dummy = 6
                            SW = Frmcaution.Exec(dummy)
                            Frmcaution.Dispose()
                            If ComResume = True Then
                                If GLB_CommType = EnumCommType.usewifi Then
                                    MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                                Else
                                    MsgBox(rm.GetString("CommunicationResumeError"))
                                End If
                                SW = False
                            End If
                            If SW = False Then
                                TxtAmp_Focus()
                            Else
                                ' A rejected servo-on leaves SW False. When the step-error bit is
                                ' enabled, the form closes as well.
                                If SokuTeiYouKyu(s_mode.SRV_ON, ErrFlg) Then
                                    ServoOnCyuu(True)
                                Else
                                    SW = False

                                    If GLB_user_data(m_Assort, m_No) And m_Bit Then
                                        Me.Close()
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' When switching off during a run, the run is ended and the data polls are
                        ' stopped. If execute is disabled, which happens after a completed
                        ' capture, the form closes.
                        SokuTeiYouKyu(s_mode.SRV_OFF, ErrFlg)
                        If CmdCyuuShi.Enabled Then
                            SokuTeiCyuu(False)
                            TimRcvPol.Enabled = False
                            TimDatPol.Enabled = False
                        End If
                        If CmdZiKkou.Enabled = False Then
                            CloseSW = True
                        Else
                            ServoOnCyuu(False)
                        End If
                    End If
                    ' The lock taken above is released on every path that acquired it.
                    Void = MSDA_Lock(False)
                End If
            End If

            If CBool(CmdOn.Tag) <> SW Then
                CmdOn_Click(CmdOn, Nothing)
            End If

            ReTrig = False
        End If

        If CloseSW = True Then
            Me.Close()
        End If

        TimHstMnt.Enabled = True
    End Sub
    ''' <summary>
    ''' Runs the pre-checks and then starts polling. A blocked operation, a failed communication
    ''' check or a COM lock already held each abort with the monitor restarted. In plain mode the
    ''' checkbox is written to the auto servo-on bit here, and FormClosed later writes back the
    ''' opening value.
    ''' </summary>
    Private Sub CmdZiKkou_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdZiKkou.Click
        TimHstMnt.Enabled = False
        ReturnCode = "cancel"


        If Panaterm.IsValidBlockOpeFunc Then
            MsgBox(rm.GetString("Welvarex_Welvarex_FunctionExecuteError"))
            TimHstMnt.Enabled = True
            Exit Sub
        End If

        FrmLog.log("Start", 1)

        If MSD_check(True, rm.GetString("FrequencyMeasure").ToString) = False Then
            TimHstMnt.Enabled = True
            Exit Sub
        End If

        If COM_IsLock() Then
            MsgBox(rm.GetString("FrmSokuTei_FrmSokuTei_CmdZiKkou_Click_Comm").ToString, , rm.GetString("FrequencyMeasure").ToString)
            TxtAmp_Focus()
            TimHstMnt.Enabled = True
            Return
        End If

        If ChkAuto.Visible AndAlso AutoSrvOn = False Then
            AutoServoOnParameter = ChkAuto.Checked
        End If

        'バックアップ経由呼び出しだと計測をしない
        If GetOnly = False Then
            '実行する
            If FFTMeasure() = False Then
                ' When FFTMeasure fails and the step-error flags are both set, the form closes.
                ' The message is shown only if ReturnCode is still "cancel", meaning the failure
                ' happened before the request was sent.
                If GLB_user_data(m_Assort, m_No) And m_Bit Then
                    Dim Code As Short = 0
                    If MSDA_StepErrGet(Code) <> 0 AndAlso ((Code And &H80S) <> 0) AndAlso ((Code And &H1S) <> 0) Then
                        If ReturnCode = "cancel" Then
                            '上位エラー通知応答なら
                            MsgBox(rm.GetString("FrmSokuTei_FrmSokuTei_SokuTeiMae_Message").ToString, , rm.GetString("MeasurementError").ToString)

                            Me.Close()
                        Else
                            '計測をしていないのだから エラーを表示しない
                            Me.Close()
                        End If
                        Exit Sub
                    End If

                End If

                TimHstMnt.Enabled = True
                Exit Sub
            End If
        End If

        ' Resets the page counter and write index, and runs the first poll at once instead of
        ' waiting for the timer interval.
        TrcSat = False
        PageCnt = 0
        DataPtr = 0
        Pastflg = True
        TimDatPol_Tick(TimDatPol, New System.EventArgs())


    End Sub
    ''' <summary>
    ''' Two caution dialogs run first, with arguments 5 and then 0. Declining either, or a
    ''' communication resume during either, aborts with focus returned. It then enters the running
    ''' state, checks communication, takes the lock and sends the request. On success the lock stays
    ''' held; TimDatPol_Tick or the stop button releases it.
    ''' </summary>
    Private Function FFTMeasure() As Boolean
        FFTMeasure = False

        ComResume = False
        Dim FrmCau As New FrmCaution()

        Dim sw As Boolean
        sw = FrmCau.Exec(5)
        FrmCau.Dispose()
        If sw = False Then
            TxtAmp_Focus()
            Exit Function
        End If
        If ComResume = True Then
            If GLB_CommType = EnumCommType.usewifi Then
                MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
            Else
                MsgBox(rm.GetString("CommunicationResumeError"))
            End If
            TxtAmp_Focus()
            Exit Function
        End If

        ComResume = False
        FrmCau = New FrmCaution()
        sw = FrmCau.Exec(0)
        FrmCau.Dispose()
        If sw = False Then
            TxtAmp_Focus()
            Exit Function
        End If
        If ComResume = True Then
            If GLB_CommType = EnumCommType.usewifi Then
                MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
            Else
                MsgBox(rm.GetString("CommunicationResumeError"))
            End If
            TxtAmp_Focus()
            Exit Function
        End If

        FrmLog.log(rm.GetString("FrmSokuTei_FrmSokuTei_CmdZiKkou_Click_Start").ToString, 1)
        SokuTeiCyuu(True)

        'ここで排他をして
        Dim ErrByt As Short

        ' Failures before the request end the running state and toggle the servo button when it is
        ' usable.
        If Not MSD_check(False, "通信エラー") Then
            FrmLog.log(rm.GetString("FrmSokuTei_FrmSokuTei_CmdZiKkou_Click_AMP").ToString, 1)
            SokuTeiCyuu(False)
            If CmdOn.Enabled Then
                CmdOn_Click(CmdOn, Nothing)
            End If
            Exit Function
        End If

        '計測は排他を行う
        If Not MSDA_Lock(True) Then
            FrmLog.log(rm.GetString("FrmSokuTei_FrmSokuTei_CmdZiKkou_Click_Exe").ToString, 1)
            SokuTeiCyuu(False)
            If CmdOn.Enabled Then
                CmdOn_Click(CmdOn, Nothing)
            End If
            Exit Function
        End If

        ' Set before the request, so any failure from here on returns "failure" instead of
        ' "cancel".
        ReturnCode = "failure"
        FrmLog.log(rm.GetString("FrmSokuTei_FrmSokuTei_CmdZiKkou_Click_Request").ToString, 1)

        If SokuTeiYouKyu(s_mode.NONE, ErrByt) = False Then

            SokuTeiCyuu(False)
            If CmdOn.Enabled Then
                ' When ErrByt has bit &H2 set, the servo toggle is skipped.
                If Not (ErrByt And &H2S) Then
                    CmdOn_Click(CmdOn, Nothing)
                End If
            End If

            '排他を解除する
            Void = MSDA_Lock(False)
            Exit Function
        Else
            FFTMeasure = True
        End If

    End Function
    ''' <summary>
    ''' Packs the sample value, a zero, the offset and the driver point count into send_buf as byte
    ''' pairs, with the third UTY_StoB argument stored at the lower index. It then sends them to the
    ''' same ParaNo 10 and index (4,7) as the request, but with different trailing arguments. The
    ''' access result is not checked, and the function always returns True.
    ''' </summary>
    Private Function SokuTeiCyuShi() As Boolean
        Dim Para, ParaNo, ParaIX, ParaIY As Short
        Para = GLB_axis_no
        ParaNo = 10
        ParaIX = 4
        ParaIY = 7
        Dim sv As Byte
        Void = UTY_StoB(Val(TxtSmp.Text), sv, send_buf(0))
        Void = UTY_StoB(0, send_buf(2), send_buf(1))
        Void = UTY_StoB(Val(TxtOff.Text), send_buf(4), send_buf(3))
        Void = UTY_StoB(Val(CStr(GLB_PointsOfDriver)), send_buf(6), send_buf(5))


        Call COM_DriverAccess(Para, ParaNo, ParaIX, ParaIY, CShort(8), CShort(0), CShort(0), CShort(56))

        SokuTeiCyuShi = True
    End Function
    ''' <summary>
    ''' Builds and sends one request. send_buf(0) combines a command code with the byte of the
    ''' sample value: &amp;H40 for servo on, &amp;H50 for servo off, and otherwise a code chosen by
    ''' RD.Mode and whether the force box is visible and checked. For example, mode 2 without force
    ''' and a byte of 3 gives &amp;H23. It returns True only when the driver accepts the request
    ''' with no error.
    ''' </summary>
    Private Function SokuTeiYouKyu(ByVal ServoOnMode As s_mode, ByRef ErrByt As Short) As Boolean
        SokuTeiYouKyu = False

        Dim Para, ParaNo, ParaIX, ParaIY, errCode As Short
        Para = GLB_axis_no
        ParaNo = 10
        ParaIX = 4
        ParaIY = 7
        Dim SvH As Byte
        Dim Sv As Byte
        Void = UTY_StoB(Val(TxtSmp.Text), SvH, Sv)
        If ServoOnMode = s_mode.SRV_ON Then
            send_buf(0) = CByte(&H40S Or Sv)
        ElseIf ServoOnMode = s_mode.SRV_OFF Then
            send_buf(0) = CByte(&H50S Or Sv)
        Else
            If ChkFce.Visible And ChkFce.CheckState = System.Windows.Forms.CheckState.Checked Then
                Select Case RD.Mode
                    Case 1
                        send_buf(0) = CByte(&H60S Or Sv)
                    Case 2
                        send_buf(0) = CByte(&H70S Or Sv)
                    Case 3
                        send_buf(0) = CByte(&H70S Or Sv)
                    Case Else
                        send_buf(0) = CByte(&H50S Or Sv)
                End Select
            Else
                Select Case RD.Mode
                    Case 1
                        send_buf(0) = CByte(&H10S Or Sv)
                    Case 2
                        send_buf(0) = CByte(&H20S Or Sv)
                    Case 3
                        send_buf(0) = CByte(&H70S Or Sv)
                    Case Else
                        send_buf(0) = CByte(&H0S Or Sv)
                End Select
            End If
        End If

        ' Servo commands send a zero level. Torque modes (1 to 3) scale the torque by 20, so a
        ' torque of 50 is sent as 1000. Mode 0 sends the amplitude as typed.
        If ServoOnMode <> s_mode.NONE Then
            Void = UTY_StoB(0, send_buf(2), send_buf(1))
        Else
            If RD.Mode = 1 OrElse RD.Mode = 2 OrElse RD.Mode = 3 Then
                'トルク制御時
                Void = UTY_StoB(Val(TxtTrq.Text) * 20, send_buf(2), send_buf(1))
            Else
                Void = UTY_StoB(Val(TxtAmp.Text), send_buf(2), send_buf(1))
            End If
        End If
        ' The offset gets the same ×20 scaling in torque modes. Exec forces the offset to 0 in
        ' those modes.
        If RD.Mode = 1 OrElse RD.Mode = 2 OrElse RD.Mode = 3 Then
            'トルク制御時
            Void = UTY_StoB(Val(TxtOff.Text) * 20, send_buf(4), send_buf(3))
        Else
            Void = UTY_StoB(Val(TxtOff.Text), send_buf(4), send_buf(3))
        End If
        Void = UTY_StoB(Val(CStr(GLB_PointsOfDriver)), send_buf(6), send_buf(5))

        ' A zero return from the access call only logs and returns False with ErrByt 0.
        If COM_DriverAccess(Para, ParaNo, ParaIX, ParaIY, CShort(8), CShort(-1), CShort(0), CShort(0)) = 0 Then
            FrmLog.log(rm.GetString("FrmSokuTei_FrmSokuTei_SokuTeiYouKyu_Cancel").ToString(), 1)
            ErrByt = 0
        Else
            errCode = COM_Err(CByte(&HFF))

            FrmLog.log(rm.GetString("FrmSokuTei_FrmSokuTei_SokuTeiYouKyu_ErrorCode").ToString & CStr(errCode), 1)

            If errCode Then
                FrmLog.log((rm.GetString("FrmSokuTei_FrmSokuTei_SokuTeiYouKyu_Stop").ToString), 1)

                ErrByt = COM_GetErr(CByte(&H0))
                ' COM_Err(4) selects the alarm message: a servo-on text, or an auto or manual text
                ' for a measurement request. Servo-off requests stay silent. Any other error goes
                ' to the driver error dialog.
                If COM_Err(CByte(4)) Then
                    If ServoOnMode <> s_mode.SRV_OFF Then
                        If ServoOnMode = s_mode.SRV_ON Then
                            MsgBox(rm.GetString("FrmSokuTei_FrmSokuTei_SokuTeiYouKyu_ServoAlarm_SrvOn").ToString, , rm.GetString("MeasurementError").ToString)
                        Else
                            If ChkAuto.Checked Then
                                MsgBox(rm.GetString("FrmSokuTei_FrmSokuTei_SokuTeiYouKyu_ServoAlarm_Auto").ToString, , rm.GetString("MeasurementError").ToString)
                            Else
                                MsgBox(rm.GetString("FrmSokuTei_FrmSokuTei_SokuTeiYouKyu_ServoAlarm").ToString, , rm.GetString("MeasurementError").ToString)
                            End If
                        End If
                    End If
                Else
                    FrmDrvErr.DspErr(rm.GetString("FrequencyMeasure").ToString, 2)
                End If

            Else
                '正常にパラが立ったとき
                ErrByt = 0
                ' Clearing the progress bar tells the stop button that no data has arrived yet.
                PbrTenSou.Value = 0
                SokuTeiYouKyu = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Fetches one page per tick. Both timers are stopped during the blocking call, and only this
    ''' handler re-enables TimDatPol. A zero result or COM_Err(1) retries the same page on the next
    ''' tick. An error other than &amp;H85 ends the run, toggles the servo button and releases the
    ''' lock. Otherwise the page is appended and the page counter advances.
    ''' </summary>
    Private Sub TimDatPol_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimDatPol.Tick
        Dim SW As Boolean
        Dim i, Len, Para, ParaNo, ParaIX, ParaIY, errCode As Short

        TimDatPol.Enabled = False
        TimHstMnt.Enabled = False


        FrmLog.log(rm.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_Start").ToString, 1)


        FrmLog.log(rm.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_request").ToString, 1)

        Para = GLB_axis_no
        ParaNo = 10
        ParaIX = 5
        Len = 1
        ParaIY = 130

        send_buf(0) = CByte(PageCnt)

        If PageCnt = 0 Then
            LblResult.Text = rm.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_KUROInmeasur").ToString
        Else
            LblResult.Text = rm.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_KUROIntrans").ToString
        End If
        LblResult.Refresh()

        errCode = COM_DriverAccess(Para, ParaNo, ParaIX, Len, ParaIY, CShort(-1), CShort(0), CShort(0))
        ' The form closed while the call was blocked, so the run ends and the lock is released.
        ' Nothing is stored.
        If fClose Then
            SW = False
            SokuTeiCyuu(SW)
            SW = False
            Void = MSDA_Lock(SW)
            Exit Sub
        End If
        If PageCnt = 0 Then
            LblResult.Text = rm.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_SIROInmeasur").ToString
        Else
            LblResult.Text = rm.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_SIROIntrans").ToString
        End If
        LblResult.Refresh()

        If errCode = 0 Then
            TimDatPol.Enabled = True
            Exit Sub
        End If

        errCode = COM_Err(CByte(&HFF))
        FrmLog.log(rm.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_ErrorCode").ToString & CStr(errCode), 1)


        If COM_ErrExcept(CByte(&H85S)) Then
            'エラーが発生した場合の処理
            If COM_Err(CByte(&H2S)) Then
                MsgBox(rm.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_Alarm").ToString, , rm.GetString("MeasurementError").ToString)
            Else
                FrmDrvErr.DspErr(rm.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_Receipt").ToString, 2)
            End If

            FrmLog.log((rm.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_response").ToString & CStr(errCode)), 1)
            SW = False
            SokuTeiCyuu(SW)
            If CmdOn.Enabled Then
                CmdOn_Click(CmdOn, Nothing)
            End If

            '排他を解除する
            SW = False
            Void = MSDA_Lock(SW)

            If GLB_user_data(m_Assort, m_No) And m_Bit Then
                Dim Code As Short = 0

                If MSDA_StepErrGet(Code) <> 0 AndAlso ((Code And &H80S) <> 0) AndAlso ((Code And &H1S) <> 0) Then
                    '異常終了は表示しない
                    Me.Close()
                    Exit Sub
                End If
            End If
            Exit Sub
        End If

        If COM_Err(CByte(&H1S)) Then
            FrmLog.log((rm.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_ReTrans").ToString), 1)

            TimDatPol.Enabled = True
            Exit Sub
        End If

        ' The first page-0 reply after starting is dropped once, and page 0 is requested again.
        If Pastflg Then
            If PageCnt = 0 Then
                Pastflg = False
                TimDatPol.Enabled = True
                Exit Sub
            End If
        End If

        'トルク制限中は無視
        If RD.Mode <> 1 OrElse GLB_FftTuningInformationCount < 10 OrElse GLB_FftTuningInformation(9).Value <> "1" Then
            If COM_Err(CByte(4)) Then
                FrmLog.log((rm.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_Bit").ToString), 1)
                TrcSat = True
            End If
        End If


        FrmLog.log((rm.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_succeede").ToString), 1)


        FrmLog.log(rm.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_Byte").ToString & CStr(Len) & rm.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_block").ToString & CStr(rcv_buf(0)), 1)

        'データをcsv化せず格納する
        'カウントを進めて格納場所決定
        For i = 0 To CShort((Len - 2) / 2) - 1S
            RD.RBuf(DataPtr) = UTY_BtoS(rcv_buf((i * 2) + 2), rcv_buf((i * 2) + 1))
            DataPtr = DataPtr + 1
        Next i
        PbrTenSou.Value = CInt(DataPtr)

        FrmLog.log((rm.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_Ptr").ToString & DataPtr & "PageCnt:" & PageCnt), 1)


        ' Once DataPtr reaches GLB_Points, the lock is released, the inputs are saved into RD and
        ' ReturnCode becomes "success". With the servo still on the form stays open with execute
        ' disabled; otherwise it closes.
        If DataPtr >= GLB_Points Then
            SW = False
            Void = MSDA_Lock(SW)

            FrmLog.log(Replace(rm.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_DataCount").ToString, "%POINT%", CStr(GLB_Points)), 1)
            If TrcSat Then
                MsgBox(rm.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_ReMeasure").ToString, , rm.GetString("MeasurementError").ToString)
            End If
            SW = False
            SokuTeiCyuu(SW)

            RD.Pnt = GLB_PointsOfDriver

            RD.Amp = CShort(TxtAmp.Text)
            RD.Trq = CShort(TxtTrq.Text)
            RD.Off = CShort(TxtOff.Text)
            RD.Smp = CShort(TxtSmp.Text)
            RD.BuI = 0
            RD.KisyuCode = 0
            RD.Fce = CShort(ChkFce.CheckState)

            ReturnCode = "success"
            If CBool(CmdOn.Tag) Then
                ServoOffMati()
                PbrTenSou.Value = 0
                TimHstMnt.Enabled = True
            Else
                Me.Close()
            End If

        Else
            PageCnt = PageCnt + 1S
            TimDatPol.Enabled = True
        End If


    End Sub
    ''' <summary>
    ''' Enables execute only for valid levels. In mode 0 both amplitude+offset &lt; 5000 and
    ''' offset−amplitude &gt; −5000 must hold, so amplitude 3000 with offset 1500 passes, while
    ''' offset 2500 gives 5500 and fails. In other modes the torque must be from 0 to 100. Text that
    ''' is not an integer disables execute.
    ''' </summary>
    Private Sub Rpmchk()
        Dim ena As Boolean
        Dim int_val As Integer
        Dim int_off As Integer
        If RD.Mode = 0 Then
            If Integer.TryParse(TxtAmp.Text, int_val) = False _
                 Or Integer.TryParse(TxtOff.Text, int_off) = False Then
                ena = False
            Else
                ena = ((int_val + int_off < 5000) And (int_off - int_val > -5000))
            End If
        Else
            If Integer.TryParse(TxtTrq.Text, int_val) = False Then
                ena = False
            Else
                ena = ((int_val <= 100) And (int_val >= 0))
            End If

        End If
        CmdZiKkou.Enabled = ena
    End Sub
    ''' <summary>
    ''' Selects all the text so typing replaces it, and keeps the value for Esc to restore.
    ''' </summary>
    Private Sub TxtAmp_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtAmp.Enter

        With CType(eventSender, System.Windows.Forms.TextBox)
            .Select(0, .Text.Length)
            .Select()
        End With
        TxtAmpBuf = TxtAmp.Text

    End Sub
    ''' <summary>
    ''' Enter moves focus to the offset input, and Esc restores the text saved on Enter.
    ''' </summary>
    Private Sub TxtAmp_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtAmp.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If KeyAscii = 13 Then
            TxtOff.Focus()
        ElseIf KeyAscii = 27 Then
            TxtAmp.Text = TxtAmpBuf
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Hands the amplitude box to ADJ_Ctrl with the settings opened in Load.
    ''' </summary>
    Private Sub TxtAmp_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtAmp.Leave
        Adj.ADJ_Ctrl(adj_Renamed, TxtAmp)
    End Sub
    Private Sub TxtOff_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtOff.Enter
        With CType(eventSender, System.Windows.Forms.TextBox)
            .Select(0, .Text.Length)
            .Select()
        End With

        TxtOffBuf = TxtOff.Text

    End Sub
    ''' <summary>
    ''' Enter moves focus to the sample input, and Esc restores the saved offset text.
    ''' </summary>
    Private Sub TxtOff_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtOff.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If KeyAscii = 13 Then
            TxtSmp.Focus()
        ElseIf KeyAscii = 27 Then
            TxtOff.Text = TxtOffBuf
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub TxtOff_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtOff.Leave
        Adj.ADJ_Ctrl(adj_Renamed, TxtOff)
    End Sub
    ''' <summary>
    ''' The sample input is a NumericUpDown, so the cast is to that type and not to TextBox.
    ''' </summary>
    Private Sub TxtSmp_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSmp.Enter
        With CType(eventSender, System.Windows.Forms.NumericUpDown)
            .Select(0, .Text.Length)
            .Select()
        End With
        TxtSmpBuf = TxtSmp.Text
    End Sub
    ''' <summary>
    ''' Enter moves to the force checkbox when it is enabled, otherwise to execute when that is
    ''' enabled.
    ''' </summary>
    Private Sub TxtSmp_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtSmp.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If KeyAscii = 13 Then
            If ChkFce.Enabled Then
                ChkFce.Focus()
            ElseIf CmdZiKkou.Enabled Then
                CmdZiKkou.Focus()
            End If
        ElseIf KeyAscii = 27 Then
            TxtSmp.Text = TxtSmpBuf
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub TxtSmp_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSmp.Leave
        Adj.ADJ_Ctrl(adj_Renamed, TxtSmp)
    End Sub
    Private Sub TxtTrq_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtTrq.Enter

        With CType(eventSender, System.Windows.Forms.TextBox)
            .Select(0, .Text.Length)
            .Select()
        End With
        TxtTrqBuf = TxtTrq.Text

    End Sub
    ''' <summary>
    ''' Enter moves to the offset input, and Esc restores the saved torque text.
    ''' </summary>
    Private Sub TxtTrq_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtTrq.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If KeyAscii = 13 Then
            TxtOff.Focus()
        ElseIf KeyAscii = 27 Then
            TxtTrq.Text = TxtTrqBuf
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub TxtTrq_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtTrq.Leave
        Adj.ADJ_Ctrl(adj_Renamed, TxtTrq)
    End Sub

    ''' <summary>
    ''' Every change to the amplitude re-runs the execute check.
    ''' </summary>
    Private Sub TxtAmp_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtAmp.TextChanged
        Rpmchk()
    End Sub
    Private Sub TxtTrk_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtTrq.TextChanged
        Rpmchk()
    End Sub
    Private Sub TxtOff_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtOff.TextChanged
        Rpmchk()
    End Sub
    ''' <summary>
    ''' The sample input raises ValueChanged rather than TextChanged.
    ''' </summary>
    Private Sub TxtSmp_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtSmp.ValueChanged
        Rpmchk()
    End Sub

    ''' <summary>
    ''' In plain mode the servo button is always disabled and the inputs are left as they are. In
    ''' auto mode with GetOnly the button and hint are hidden or disabled. Otherwise they show only
    ''' when automatic servo-on is off. In auto mode ServoOnCyuu then applies SW to the inputs.
    ''' </summary>
    Private Sub AutoServoOnCyuu(ByRef SW As Boolean)
        If AutoSrvOn = False Then
            CmdOn.Enabled = False
        Else
            If GetOnly Then
                CmdOn.Enabled = False
                _LblMsg_0.Visible = False
            Else
                CmdOn.Enabled = Not SW
                _LblMsg_0.Visible = Not SW
            End If
            ServoOnCyuu(SW)
        End If
    End Sub
    ''' <summary>
    ''' Writes the checkbox to the divide bit and reads it back. If the driver kept the old value,
    ''' the checkbox reverts. The event this raises writes a value equal to the stored one, which
    ''' SysParaCng skips, so the second pass calls AutoServoOnCyuu with the stored state and stops
    ''' there.
    ''' </summary>
    Private Sub ChkAuto_CheckStateChanged(sender As Object, e As EventArgs) Handles ChkAuto.CheckStateChanged
        Dim sw As Boolean
        If AutoSrvOn = False Then
            Exit Sub
        End If
        Dim ChkBox As System.Windows.Forms.CheckBox = TryCast(sender, System.Windows.Forms.CheckBox)
        If ChkBox Is Nothing = True Then
            Exit Sub
        End If

        sw = ChkBox.Checked
        ServoOnDivideParameter = sw
        If ServoOnDivideParameter = sw Then
            AutoServoOnCyuu(sw)
        Else
            ChkBox.Checked = Not sw
        End If

    End Sub
    ''' <summary>
    ''' Keeps the check state for Esc to restore.
    ''' </summary>
    Private Sub ChkFce_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkFce.Enter
        ChkFceBuf = CShort(ChkFce.CheckState)
    End Sub
    ''' <summary>
    ''' Enter moves to execute when it is enabled, and Esc restores the state saved on Enter.
    ''' </summary>
    Private Sub ChkFce_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ChkFce.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If KeyAscii = 13 Then
            If CmdZiKkou.Enabled Then
                CmdZiKkou.Focus()
            End If
        ElseIf KeyAscii = 27 Then
            ChkFce.CheckState = ChkFceBuf
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub ChkFce_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkFce.CheckStateChanged
        Rpmchk()
    End Sub

    ''' <summary>
    ''' Suppresses tooltips over disabled controls. A window that is not a Control fails the cast,
    ''' and the exception is swallowed so the tip still shows.
    ''' </summary>
    Private Sub ToolTip1_Popup(sender As Object, e As PopupEventArgs) Handles ToolTip1.Popup

        Try
            If CType(e.AssociatedWindow, System.Windows.Forms.Control).Enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Ends the running state and stops both poll timers, then takes the cancel path, which turns
    ''' the servo off, saves the inputs and closes.
    ''' </summary>
    Public Sub ConnectError()
        Dim SW As Boolean
        'ここで排他解除を行う
        SW = False
        SokuTeiCyuu(SW)
        TimRcvPol.Enabled = False
        TimDatPol.Enabled = False
        CmdCancel_Click(CmdCancel, Nothing)
    End Sub

    ''' <summary>
    ''' User data (7,99) and its bit 1 decide whether the step-error check runs in Exec, in the
    ''' monitor timer, in CmdOn_Click and in the failure paths of measuring and polling.
    ''' </summary>
    Private m_Assort As Integer = 7
    Private m_No As Integer = 99
    Private m_Bit As Integer = 1
    Public Lbl1(9) As System.Windows.Forms.Label
    ''' <summary>
    ''' Applies the same step-error rule as Exec while the form is open, closing the form instead of
    ''' returning "cancel". The timer is re-enabled only when the check passes or is not required.
    ''' </summary>
    Private Sub TimHstMnt_Tick(sender As Object, e As EventArgs) Handles TimHstMnt.Tick
        TimHstMnt.Enabled = False

        Dim Result As Boolean
        If GLB_user_data(m_Assort, m_No) And m_Bit Then

            Dim Code As Short = 0

            Result = (MSDA_StepErrGet(Code) <> 0)
            If Result AndAlso ((Code And &H80S) <> 0) AndAlso ((Code And &H1S) <> 0) Then
                '上位エラー通知応答時には処理を行わない
                MsgBox(rm.GetString("FrmSokuTei_FrmSokuTei_SokuTeiMae_Message").ToString, , rm.GetString("MeasurementError").ToString)
                Me.Close()
                Exit Sub
            ElseIf Result = False Then
                Me.Close()
                Exit Sub
            End If

        End If

        TimHstMnt.Enabled = True
    End Sub
    ''' <summary>
    ''' Picks the command code that SokuTeiYouKyu puts in send_buf(0). NONE means a measurement
    ''' request, whose code depends on RD.Mode.
    ''' </summary>
    Private Enum s_mode
        NONE = 0
        SRV_ON = 1
        SRV_OFF = 2
    End Enum




End Class
End Namespace
