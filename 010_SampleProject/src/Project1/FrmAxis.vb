' Lets the user choose which of 32 axis addresses (0 to 31) to communicate with. It probes
' addresses with MSDA_cmd.ValidAxis and shows each result on the OptAxis radio-button array
' through DispAxis. The rescan button runs ScanAxis and ScanAxisSub. The OK button confirms the
' checked address with CheckAxis, then calls SetModel, which chains GetSerial and
' GetAlmAndKiSyuMei to load the model, serial and alarm globals. Set232Axis and SetComAxis run the
' same adoption steps without user selection. Each adoption path saves GLB_axis_no and both serial
' numbers first, and puts them back if model reading fails. Load calls COM_Lock(32) and FormClosed
' calls COM_UnLock(32), so those two calls must stay paired.
Option Strict Off
Option Explicit On
Namespace Project1
Friend Class FrmAxis
    Inherits System.Windows.Forms.Form

    '--------------------------------------------------------------------------------
    '   モジュールレベル変数宣言
    '--------------------------------------------------------------------------------
    Dim PVT_CommBroken As Boolean
    ''' <summary>
    ''' Polled by ScanAxisSub after each DoEvents. The cancel button sets it, and Load and the end
    ''' of a full scan clear it.
    ''' </summary>
    Dim SCNCancel As Boolean

    '２００９年３月１１日
    'テスト中止ボタンの挙動。
    Private Sub CmdScanCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdScanCancel.Click
        ' This click is only handled while ScanAxisSub is pumping messages, so the scan stops
        ' before the next address rather than in the middle of a query.
        SCNCancel = True
    End Sub
    '--------------------------------------------------------------------------------
    '   コントロールのインスタンス化（配列変数の設定）
    '--------------------------------------------------------------------------------

    Public OptAxis(31) As System.Windows.Forms.RadioButton
    '--------------------------------------------------------------------------------
    '   フォームノーマルモードの実行
    '--------------------------------------------------------------------------------
    Public Function Exec() As Boolean
        ' Starts at 0 so any close other than a successful OK reports failure. CmdOk_Click sets it
        ' to -1.
        Glb0.GLB_OK = 0
        'UPGRADE_ISSUE: フォーム プロパティ FrmAxis.Enabled はアップグレードされませんでした。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
        Me.Enabled = True
        'UPGRADE_WARNING: Form メソッド FrmAxis.ShowDialog はアップグレードされませんでした。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="C429C3A5-5D47-4CD9-8F51-74A1616405DC"' をクリックしてください。
        Me.ShowDialog()
        'UPGRADE_NOTE: オブジェクト FrmAxis のインスタンスを破棄できません。 詳細については、'ms-help:'//content/ms-vberrorspop.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'をクリックしてください。
        MyBase.Dispose()
    End Function
    ''' <summary>
    ''' Fills AxisStat with a status text per address and returns the address to preselect, or -1.
    ''' The first probe uses address 0. A reply of 1 to 31 marks that single address connected and
    ''' returns it at once. A reply of 0 marks address 0 and continues to poll 1 to 31 one by one. A
    ''' reply of -1 or above 31 returns -1. Example: the probe replies 5, so AxisStat(5) gets the
    ''' Setuzoku text and 5 is returned. The axis timeout applies during the scan and the default is
    ''' restored before each return.
    ''' </summary>
    Private Function ScanAxisSub(ByRef AxisStat() As String) As Short
        Dim k As Short
        Dim n As Short
        Dim Ret As Short
        com.COM_SetTimeOutAxis()
        For n = 0 To 31
            AxisStat(n) = ""
        Next
        ' Default result, kept unless the first probe yields a usable reply.
        ScanAxisSub = -1
        With Project1.Panaterm
            .UpdStat(rm.GetString("JikumeiKenshutu").ToString)
            .UpdPbar(n, 31)
        End With
        ' Address 0 shows the Kenshutuchu text while the first probe runs, and is cleared again
        ' once it answers.
        AxisStat(0) = rm.GetString("Kenshutuchu").ToString
        Call DispAxis(AxisStat, Glb0.GLB_axis_no)

        Dim i As Integer = 0
        ' Passing 0 asks whichever device answers; the reply is the responding address.
        Ret = MSDA_cmd.ValidAxis(i, 0)
        AxisStat(0) = ""
        Call DispAxis(AxisStat, Glb0.GLB_axis_no)
        ' No usable reply, so the scan ends early with -1 and no address is marked.
        If Ret = -1 Or Ret > 31 Then
            Call com.COM_SetTimeOutDefault()
            Exit Function
        ElseIf Ret <> 0 Then
            AxisStat(Ret) = rm.GetString("Setuzoku").ToString
            Call DispAxis(AxisStat, Glb0.GLB_axis_no)
            Call com.COM_SetTimeOutDefault()
            ScanAxisSub = Ret
            Exit Function
        Else
            AxisStat(0) = rm.GetString("Setuzoku").ToString
            ScanAxisSub = 0
        End If
        ' Each remaining address is queried on its own. Only a reply equal to n counts as
        ' connected; -1 or any other value leaves the entry blank.
        For n = 1 To 31
            ' Lets the cancel button click and screen repaints be processed during the scan.
            System.Windows.Forms.Application.DoEvents()
            If SCNCancel Then Exit For
            With Project1.Panaterm
                .UpdStat(rm.GetString("JikumeiKenshutu").ToString)
                .UpdPbar(n, 31)
            End With
            AxisStat(n) = rm.GetString("Kenshutuchu").ToString
            Call DispAxis(AxisStat, Glb0.GLB_axis_no)
            k = MSDA_cmd.ValidAxis(n, 0)
            If k = -1 Then
                AxisStat(n) = ""
            ElseIf k = n Then
                AxisStat(n) = rm.GetString("Setuzoku").ToString
            Else
                AxisStat(n) = ""
            End If
            Call DispAxis(AxisStat, Glb0.GLB_axis_no)
        Next
        Call com.COM_SetTimeOutDefault()
        ' Reached only after the loop, whether it finished or was cancelled. The early returns
        ' above leave the flag as it was.
        SCNCancel = False
    End Function
    ''' <summary>
    ''' Disables OK, Cancel and Rescan so no selection or second scan can start while DoEvents runs.
    ''' Afterwards it keeps the current GLB_axis_no checked if that address was still found, and
    ''' otherwise checks the scan result. Example: GLB_axis_no is 3 and the scan found only 7, so
    ''' AxisStat(3) is empty and button 7 is checked. A result of -1 leaves no button checked.
    ''' </summary>
    Private Function ScanAxis() As Short
        CmdOk.Enabled = False
        CmdCancel.Enabled = False
        CmdReScan.Enabled = False
        Dim Ret As Short
        Ret = ScanAxisSub(GLB_AxisStat)
        If GLB_axis_no <> -1 Then
            If GLB_AxisStat(GLB_axis_no) = "" Then
                Call DispAxis(GLB_AxisStat, Ret)
            Else
                Call DispAxis(GLB_AxisStat, GLB_axis_no)
            End If
        Else
            Call DispAxis(GLB_AxisStat, Ret)
        End If
        CmdOk.Enabled = True
        CmdCancel.Enabled = True
        CmdReScan.Enabled = True
        ' The scan cancel button is only enabled again by CmdReScan_Click.
        CmdScanCancel.Enabled = False
    End Function
    '--------------------------------------------------------------------------------
    '   通信切断チェック
    '--------------------------------------------------------------------------------
    Private Function CheckAxis(ByRef Axis As Short) As Boolean
        ' Confirms the address still answers before it is adopted, using the default timeout
        ' rather than the scan timeout. A probe reply equal to Axis passes directly. A reply of 0
        ' leads to an explicit query of Axis. Any other address, -1 or a value above 31 gives
        ' False. Example: Axis is 4 and the probe replies 2, so the result is False.
        CheckAxis = False
        com.COM_SetTimeOutDefault()
        Dim i As Integer = 0
        Dim Ret As Short
        Dim ReturnVal As Short
        Ret = MSDA_cmd.ValidAxis(i, 0)
        If Ret = -1 Or Ret > 31 Then
            Exit Function
        ElseIf Ret = Axis Then
            CheckAxis = True
        ElseIf Ret = 0 Then
            ReturnVal = MSDA_cmd.ValidAxis(Axis, 0)
            If ReturnVal = Axis Then
                CheckAxis = True
            End If
        End If
    End Function
    '--------------------------------------------------------------------------------
    '   ラジオボタン表示
    '--------------------------------------------------------------------------------
    Private Sub DispAxis(ByRef AxisStat() As String, ByRef Axis As Short)
        Dim i As Short
        ' Rewrites every button as "index:status" and checks only the one equal to Axis, so an
        ' Axis of -1 unchecks all of them. Refresh repaints immediately, because the scan loop
        ' does not return to the message loop between addresses.
        For i = 0 To 31
            OptAxis(i).Text = CStr(i) & ":" & AxisStat(i)
            OptAxis(i).Checked = (i = Axis)
            OptAxis(i).Refresh()
        Next i
    End Sub
    '--------------------------------------------------------------------------------
    '   機種／シリアルNo受信
    '--------------------------------------------------------------------------------
    Private Function SetModel(ByRef Axis As Short, ByRef KeepParaValue As Boolean, ByRef KeepPopValue As Boolean) As Boolean
        ' Returns True only if GetSerial and GetAlmAndKiSyuMei both succeed. The keep flags are
        ' changed only for forms that are loaded; otherwise they keep the caller's values.
        Dim Text As String = ""
        SetModel = False
        If GetSerial(Axis, Text) Then
            ' Parameter values are kept only when the parameter form is not set to receive them
            ' per axis.
            If UTY_IsLoad("FrmPara") Then KeepParaValue = Not GLB_RecvByAxis
            If UTY_IsLoad("FrmPop") Then KeepPopValue = Not GLB_PopRecvByAxis
            If GetAlmAndKiSyuMei(Axis, Text) Then
                SetModel = True
            End If
        End If
    End Function
    '2010年2月22日
    '232通信で既にproductとserialNoがわかってる場合はこっち。
    Private Function SetModel_Com(ByVal Axis As Short, ByRef KeepParaValue As Boolean, ByRef KeepPopValue As Boolean, ByVal AmpProduct As String, ByVal AmpSerialNo As String) As Boolean
        ' Variant for callers that already know the product and amplifier serial number; only the
        ' motor serial is queried. GLB_AmpSerialNo is written before that query, so callers
        ' restore it themselves on failure.
        Dim Text As String = ""
        SetModel_Com = False
        GLB_AmpSerialNo = AmpSerialNo
        If MSDA_cmd.MSDA_RecvMotSerialNo(Axis, Text) Then
            GLB_MotSerialNo = Text
            If UTY_IsLoad("FrmPara") Then KeepParaValue = Not GLB_RecvByAxis
            If UTY_IsLoad("FrmPop") Then KeepPopValue = Not GLB_PopRecvByAxis
            If GetAlmAndKiSyuMei(Axis, AmpProduct) Then
                SetModel_Com = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Queries the product, then the amplifier serial, then the motor serial. Any failed query
    ''' shows the cannot-connect message with %AXIS% replaced and returns False. GLB_AmpSerialNo is
    ''' stored before the motor query, which is why callers restore it when this fails.
    ''' </summary>
    Private Function GetSerial(ByRef Axis As Short, ByRef KiSyuMei As String) As Boolean
        Dim Text As String
        GetSerial = False
        If Not MSDA_cmd.MSDA_RecvAmpProductNo(Axis, KiSyuMei) Then
            'UPGRADE_WARNING: オブジェクト rm.GetString() のデフォルト プロパティを解決するには、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
            MsgBox(rm.GetString("FrmAxis_FrmAxis_SetModel_ID").ToString & Replace(rm.GetString("FrmAxis_FrmAxis_SetModel_CantConne").ToString, "%AXIS%", CStr(Axis)), vbOKOnly, rm.GetString("FrmAxis_FrmAxis_SetModel_Search").ToString)
            Exit Function
        End If
        ' Only on 485 communication must the user confirm the model text shown for the address;
        ' declining returns False without an error message.
        If GLB_CommType = EnumCommType.use485 Then
            'UPGRADE_WARNING: オブジェクト rm.GetString() のデフォルト プロパティを解決するには、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
            Text = Replace(Replace(rm.GetString("FrmAxis_FrmAxis_SetModel_Model").ToString, "%AXIS%", CStr(Axis)), "%MODEL%", UTY_AstToNul(KiSyuMei))
            'UPGRADE_WARNING: オブジェクト rm.GetString() のデフォルト プロパティを解決するには、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
            If Not UTY_Sure(rm.GetString("FrmAxis_FrmAxis_SetModel_ID").ToString & Text, "よろしいですか？") Then Exit Function
        End If
        Dim Text2 As String = ""
        If Not MSDA_cmd.MSDA_RecvAmpSerialNo(Axis, Text2) Then
            'UPGRADE_WARNING: オブジェクト rm.GetString() のデフォルト プロパティを解決するには、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
            MsgBox(rm.GetString("FrmAxis_FrmAxis_SetModel_ID").ToString & Replace(rm.GetString("FrmAxis_FrmAxis_SetModel_CantConne").ToString, "%AXIS%", CStr(Axis)), vbOKOnly, rm.GetString("FrmAxis_FrmAxis_SetModel_Search").ToString)
            Exit Function
        End If
        GLB_AmpSerialNo = Text2
        If Not MSDA_cmd.MSDA_RecvMotSerialNo(Axis, Text2) Then
            'UPGRADE_WARNING: オブジェクト rm.GetString() のデフォルト プロパティを解決するには、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
            MsgBox(rm.GetString("FrmAxis_FrmAxis_SetModel_ID").ToString & Replace(rm.GetString("FrmAxis_FrmAxis_SetModel_CantConne").ToString, "%AXIS%", CStr(Axis)), vbOKOnly, rm.GetString("FrmAxis_FrmAxis_SetModel_Search").ToString)
            Exit Function
        End If
        GLB_MotSerialNo = Text2
        Return True
    End Function
    ''' <summary>
    ''' Marks the address connected and checked, then resolves the model type. When GetTypeDef sets
    ''' VFDFLG, the function returns False and leaves the model, serial and alarm globals untouched.
    ''' </summary>
    Private Function GetAlmAndKiSyuMei(ByRef Axis As Short, ByRef KiSyuMei As String) As Boolean
        Dim NoBase As Short
        GetAlmAndKiSyuMei = False
        GLB_AxisStat(Axis) = rm.GetString("Setuzoku").ToString
        Call DispAxis(GLB_AxisStat, Axis)
        ' NoBase is passed to MSDZ_RecvAlmInfo below: 1 for user levels above 1, otherwise 0.
        If GLB_UserLevel > 1 Then
            NoBase = 1
        Else
            NoBase = 0
        End If
        Void = SKS_Search()
        Dim VFDFLG As Boolean
        Call Project1.FrmType.GetTypeDef(KiSyuMei, VFDFLG)
        If Not VFDFLG Then
            ' Pads with underscores and cuts to exactly 12 characters. Example: "ABC" becomes
            ' "ABC" plus 9 underscores, and longer names are truncated to their first 12
            ' characters.
            GLB_KiSyuMei = Microsoft.VisualBasic.Left(KiSyuMei & "_______________", 12)
            GLB_SerialNo = GLB_AmpSerialNo
            GLB_NickName = GLB_AmpNickName
            ' Only shows a warning when no preset exists for the model; the model is still
            ' adopted.
            If GLB_WarnNoModelOnGetModel Then
                If Not UTY_ExistKisyu(GLB_SeriesMei, GLB_KiSyuMei) Then
                    'UPGRADE_WARNING: オブジェクト rm.GetString() のデフォルト プロパティを解決するには、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                    MsgBox(Replace(rm.GetString("FrmAxis_FrmAxis_SetModel_presetfile").ToString, "%FILE%", GLB_KiSyuMei) & vbNewLine & _
                    Replace(rm.GetString("FrmAxis_FrmAxis_SetModel_BasicFile").ToString, "%SERIES%", GLB_SeriesMei), vbOKOnly, rm.GetString("FrmAxis_FrmAxis_SetModel_Reading").ToString)
                End If
            End If
            ' Error info is reset before the alarm data is read, so no entries from the previous
            ' axis remain.
            GLB_ErrInfo.Initialize()
            MSDZ_cmd.MSDZ_RecvAlmInfo(NoBase)
            Me.Refresh()
            GetAlmAndKiSyuMei = True
        End If
    End Function
    '初期設定ファイル読み込みサブルーチン
    '--------------------------------------------------------------------------------------
    '        機能    :初期設定値を読み込む
    '        返り値  :True/False
    '        機種依存:あり
    '        注意    :   なし
    '--------------------------------------------------------------------------------------
    Private Function LoadDefine() As Boolean
        ' Loads the name model and default parameters for GLB_SeriesMei and GLB_KiSyuMei. The CPU
        ' version tables and the motor model are cloned beforehand and restored after a successful
        ' load, so loading does not change these three globals. On either failure a message is
        ' shown and the snapshots are not put back.
        Dim CpuVerSave() As VerType
        Dim CpuVerExtSave() As VerTypeExt  'POP版追加 03/12/16
        Dim MotModelSave As MotType
        CpuVerSave = GLB_CpuVer.Clone()
        CpuVerExtSave = GLB_CpuVerExt.Clone() 'POP版追加 03/12/16
        MotModelSave = GLB_MotModel.Clone()
        LoadDefine = False
        Call DefFil.FIL_LoadNameModel(GLB_SeriesMei & "\" & GLB_KiSyuMei)
        If Not PMT_LoadDefaultPara(GLB_KiSyuMei, False) Then
            'UPGRADE_WARNING: オブジェクト rm.GetString() のデフォルト プロパティを解決するには、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
            MsgBox(rm.GetString("FrmAxis_FrmAxis_SetModel_Noparameter").ToString & _
                   GLB_SeriesMei & ".", MsgBoxStyle.OkOnly, rm.GetString("FrmAxis_FrmAxis_SetModel_SettingModel").ToString)
            Exit Function
        ElseIf GLB_PopActive Then
            If Not ModPop.POP_LoadDefaultPara(GLB_KiSyuMei, False) Then
                'UPGRADE_WARNING: オブジェクト rm.GetString() のデフォルト プロパティを解決するには、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                MsgBox(rm.GetString("FrmAxis_FrmAxis_SetModel_Nopositioing").ToString & _
                       GLB_SeriesMei & ".", MsgBoxStyle.OkOnly, rm.GetString("FrmAxis_FrmAxis_SetModel_SettingModel").ToString)
                Exit Function
            End If
        End If
        'アンプのVer/パラメータの最大最小をもとにもどす 'POP 03/12/16
        GLB_CpuVer = CpuVerSave.Clone()
        GLB_CpuVerExt = CpuVerExtSave.Clone()
        GLB_MotModel = MotModelSave.Clone()
        LoadDefine = True
    End Function
    Private Sub FrmAxis_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' Redraws from GLB_AxisStat each time the form is activated, so results from earlier scans
        ' or adoptions stay visible.
        Call DispAxis(GLB_AxisStat, GLB_axis_no)
    End Sub

    Private Sub FrmAxis_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'UPGRADE_ISSUE: オブジェクト My.Resources をアップグレードできませんでした。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="09ACF9EF-AEFA-474F-9ECC-C43CB6722204"' をクリックしてください。
        'UPGRADE_WARNING: オブジェクト rm.GetObject() のデフォルト プロパティを解決するには、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
        Me.Icon = rm.GetObject("IcoWELVAREX")
        ' Auto-scroll is turned on only when GLB15.AutoScrolEnable approves this form.
        If GLB15.AutoScrolEnable(Me.Name, Me.GetType) Then Me.AutoScroll = True
        ' Holds the lock for the form's lifetime; FormClosed releases it with the same argument.
        Call com.COM_Lock(32)
        PVT_CommBroken = False
        SCNCancel = False
    End Sub

    Private Sub FrmAxis_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call Project1.Panaterm.UpdCaption()
        Call com.COM_UnLock(32)
    End Sub

    Private Sub CmdReScan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdReScan.Click
        ' Enables the scan cancel button only for this scan; ScanAxis disables it again
        ' afterwards.
        CmdScanCancel.Enabled = True
        ScanAxis()
    End Sub

    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
        ' Adopts the checked address. A failed check clears that address's status and exits. On
        ' failure or exception, Finally redraws the buttons and re-enables the form. KeepCh is set
        ' only on success, so the closing form is not redrawn.
        Dim i As Short
        Dim Axis As Short
        Dim SaveAxis As Short
        Dim KeepCh As Boolean, KeepParaValue As Boolean, KeepPopValue As Boolean
        KeepCh = False
        Try
            Me.Enabled = False
            Axis = 0
            ' If no button is checked, Axis stays 0.
            For i = 0 To 31
                If OptAxis(i).Checked Then Axis = i
            Next i
            If CheckAxis(Axis) = False Then
                'UPGRADE_WARNING: オブジェクト rm.GetString() のデフォルト プロパティを解決するには、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                MsgBox(rm.GetString("FrmAxis_FrmAxis_CmdOk_Click_NotCommunication").ToString, MsgBoxStyle.OkOnly, rm.GetString("Communication").ToString)
                GLB_AxisStat(Axis) = ""
                Exit Sub
            End If

            PVT_CommBroken = True
            SaveAxis = GLB_axis_no
            GLB_axis_no = Axis
            Dim SaveAmpSerialNo As String = GLB_AmpSerialNo
            Dim SaveMotSerialNo As String = GLB_MotSerialNo
            ' Saves the current parameter and positioning state, so PMT_Pop(0) below can restore
            ' it when values are kept.
            Call PMT_Push(0)
            Call ModPop.POP_Push()
            ' On failure the address and both serial numbers go back to their earlier values and
            ' the dialog stays open.
            If SetModel(GLB_axis_no, KeepParaValue, KeepPopValue) = False Then
                GLB_axis_no = SaveAxis
                GLB_AmpSerialNo = SaveAmpSerialNo
                GLB_MotSerialNo = SaveMotSerialNo
                Exit Sub
            End If
            If UTY_IsLoad("FrmMenu") Then Call Project1.FrmMenu.SetEnable()
            If UTY_IsLoad("FrmPara") Then
                ' When the values are kept, the pushed parameters are restored and labelled as
                ' file-sourced; otherwise the parameter form reloads for the new address.
                If Not GLB_RecvByAxis AndAlso KeepParaValue Then
                    Call PMT_Pop(0)
                    'UPGRADE_WARNING: オブジェクト rm.GetString() のデフォルト プロパティを解決するには、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                    Call PMT_SetStat(EnumParaSource.PSfile, rm.GetString("FrmAxis_FrmAxis_CmdOk_Click_changeID").ToString, GLB_UserDataStatFile)
                Else
                    Call Project1.FrmPara.UpdAxis()
                End If
            End If
            ' -1 tells Exec's caller that an address was adopted.
            GLB_OK = -1
            KeepCh = True
            Me.Enabled = True ' a disabled form ignores Close under Mono
            Me.Close()

            Exit Sub
        Catch ex As Exception
            ' Any exception is swallowed; Finally still runs and re-enables the form.
            Exit Sub
        Finally
            If Not KeepCh Then
                Call DispAxis(GLB_AxisStat, Axis)
                Me.Enabled = True
            End If
        End Try
    End Sub

    '--- End of Sub CmdOk_Click ---
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        GLB_OK = 0
        Me.Close()
    End Sub
    '--- End of Sub CmdCancel_Click ---
    Public Function Set232Axis() As Boolean
        ' Adopts whichever address answers a probe with 0, without user selection. An unusable
        ' reply shows a message and closes the form. NotSame sets the keep rule: for a changed
        ' address, values are kept only if GLB_RecvByAxis is off and KeepParaValue is set; for the
        ' same address, KeepParaValue alone decides. On success the form closes; on SetModel
        ' failure it returns False and stays open.
        Dim NewAxis As Short
        Dim SaveAxis As Short
        Dim NotSame As Boolean
        Dim KeepParaValue As Boolean
        Dim KeepPopValue As Boolean
        Set232Axis = False
        Dim i As Integer = 0

        NewAxis = MSDA_cmd.ValidAxis(i, 0) '2014/01/22
        If NewAxis < 0 Or NewAxis > 31 Then
            'UPGRADE_WARNING: オブジェクト rm.GetString() のデフォルト プロパティを解決するには、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
            MsgBox(rm.GetString("FrmAxis_FrmAxis_Set232Axis_NotCommunication").ToString, MsgBoxStyle.OkOnly, rm.GetString("Communication").ToString)
            Me.Close()
            Exit Function
        End If
        ' Compared before GLB_axis_no is overwritten below.
        NotSame = (GLB_axis_no <> NewAxis)
        SaveAxis = GLB_axis_no
        'CR相対位置決めは使わないので従来に戻す 04/12/09
        GLB_axis_no = NewAxis
        Dim SaveAmpSerialNo As String = GLB_AmpSerialNo
        Dim SaveMotSerialNo As String = GLB_MotSerialNo
        Call PMT_Push(0)
        Call ModPop.POP_Push()
        If SetModel(GLB_axis_no, KeepParaValue, KeepPopValue) = False Then
            GLB_axis_no = SaveAxis
            GLB_AmpSerialNo = SaveAmpSerialNo
            GLB_MotSerialNo = SaveMotSerialNo
            Exit Function
        End If
        If UTY_IsLoad("FrmMenu") Then Call Project1.FrmMenu.SetEnable()
        If NotSame Then
            If UTY_IsLoad("FrmPara") Then
                If Not GLB_RecvByAxis AndAlso KeepParaValue Then
                    Call PMT_Pop(0)
                    'UPGRADE_WARNING: オブジェクト rm.GetString() のデフォルト プロパティを解決するには、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                    Call PMT_SetStat(EnumParaSource.PSfile, rm.GetString("FrmAxis_FrmAxis_Set232Axis_ChangeID").ToString, GLB_UserDataStatFile)
                Else
                    Call Project1.FrmPara.UpdAxis()
                End If
            End If
        Else
            If UTY_IsLoad("FrmPara") Then
                If KeepParaValue Then
                    Call PMT_Pop(0)
                    'UPGRADE_WARNING: オブジェクト rm.GetString() のデフォルト プロパティを解決するには、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                    Call PMT_SetStat(EnumParaSource.PSfile, rm.GetString("FrmAxis_FrmAxis_Set232Axis_ChangeID").ToString, GLB_UserDataStatFile)
                Else
                    Call Project1.FrmPara.UpdAxis()
                End If
            End If
        End If
        Set232Axis = True
        Me.Close()
    End Function
    '2010年2月22日
    'QSTなしバージョン。
    Public Function SetComAxis(ByVal Axis As Short, ByVal Product As String, ByVal SerialNo As String) As Boolean
        ' Same flow as Set232Axis, but the address, product and serial number come from the caller
        ' and SetModel_Com replaces SetModel. An out-of-range address shows a message without
        ' closing the form.
        Dim SaveAxis As Short
        Dim NotSame As Boolean
        Dim KeepParaValue As Boolean
        Dim KeepPopValue As Boolean
        SetComAxis = False

        If Axis < 0 Or Axis > 31 Then
            'UPGRADE_WARNING: オブジェクト rm.GetString() のデフォルト プロパティを解決するには、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
            MsgBox(rm.GetString("FrmAxis_FrmAxis_Set232Axis_NotCommunication"), MsgBoxStyle.OkOnly, rm.GetString("Communication"))
            Exit Function
        End If
        NotSame = (GLB_axis_no <> Axis)
        SaveAxis = GLB_axis_no
        'CR相対位置決めは使わないので従来に戻す 04/12/09
        GLB_axis_no = Axis
        Dim SaveAmpSerialNo As String = GLB_AmpSerialNo
        Dim SaveMotSerialNo As String = GLB_MotSerialNo
        Call PMT_Push(0)
        Call ModPop.POP_Push()
        If SetModel_Com(GLB_axis_no, KeepParaValue, KeepPopValue, Product, SerialNo) = False Then
            GLB_axis_no = SaveAxis
            GLB_AmpSerialNo = SaveAmpSerialNo
            GLB_MotSerialNo = SaveMotSerialNo
            Exit Function
        End If
        If UTY_IsLoad("FrmMenu") Then Call Project1.FrmMenu.SetEnable()
        If NotSame Then
            If UTY_IsLoad("FrmPara") Then
                If Not GLB_RecvByAxis AndAlso KeepParaValue Then
                    Call PMT_Pop(0)
                    'UPGRADE_WARNING: オブジェクト rm.GetString() のデフォルト プロパティを解決するには、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                    Call PMT_SetStat(EnumParaSource.PSfile, rm.GetString("FrmAxis_FrmAxis_Set232Axis_ChangeID").ToString, GLB_UserDataStatFile)
                Else
                    Call Project1.FrmPara.UpdAxis()
                End If
            End If
        Else
            If UTY_IsLoad("FrmPara") Then
                If KeepParaValue Then
                    Call PMT_Pop(0)
                    'UPGRADE_WARNING: オブジェクト rm.GetString() のデフォルト プロパティを解決するには、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                    Call PMT_SetStat(EnumParaSource.PSfile, rm.GetString("FrmAxis_FrmAxis_Set232Axis_ChangeID").ToString, GLB_UserDataStatFile)
                Else
                    Call Project1.FrmPara.UpdAxis()
                End If
            End If
        End If
        SetComAxis = True
        Me.Close()
    End Function

    Private Sub ToolTip1_Popup(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        ' Suppresses tooltips for disabled controls. The property is read late-bound through CObj,
        ' and any exception leaves the tooltip shown.
        Try
            If CObj(e.AssociatedWindow).enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
End Namespace
