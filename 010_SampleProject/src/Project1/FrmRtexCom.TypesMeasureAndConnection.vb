' Runs the cyclic-measurement side of the RTEX window and keeps its menus and toolbar in step with
' the selected tab and the link state. StartMeasure and StopMeasure both go through
' SetRTEXMonitor, which edits bit 12 of parameter (7, mMeasureNo) with ChgParaBitOne: it re-reads
' the value from the device, changes the bit in GLB_user_data, asks for confirmation and writes it
' back. RecvRTEXCycleData reads five cyclic values into CycleData and reports the first failure or
' a matching alarm through DetecComtErr. ConnectError, ConnectResume and ConnectEnd set fOnline
' first, then stop measuring and redo the menu state through ToolbarEnableFunction, which reads
' fOnline.
Option Strict Off
Option Explicit On


Namespace Project1
Partial Friend Class FrmRtexCom
    Inherits System.Windows.Forms.Form

#Region "類"
    ''' <summary>
    ''' Grid for the parameter list that never lets Enter move the current cell. Instead, Enter on
    ''' an editable Value cell commits the typed text and raises CmdUpd.
    ''' </summary>
    Private Class DataGridViewExRTEX
        Inherits DataGridView
        Public Event CmdUpd()
        Private EditBuf As String
        Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

            ' Masking with KeyCode drops the modifier bits, so Shift+Enter and Ctrl+Enter are
            ' caught here too. Returning False leaves the key unhandled, so it goes on to
            ' ProcessDialogKey.
            If (keyData And Keys.KeyCode) = Windows.Forms.Keys.Enter Then
                Return False
            Else
                Return MyBase.ProcessCmdKey(msg, keyData)
            End If
        End Function

        Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

            If (keyData And Keys.KeyCode) = Windows.Forms.Keys.Enter Then
                If Me.RowCount <> 0 Then
                    ' The row count is checked first because an empty grid has no current cell to
                    ' read. The edit is taken only from an editable cell in the Value column, and
                    ' not while StopFlg is set.
                    If Me.CurrentCell.ColumnIndex = CInt(FrmRtexCom.ColItem.Value) AndAlso Me.CurrentCell.ReadOnly = False AndAlso
                    FrmRtexCom.StopFlg = False Then
                        ' Copies the editing control's text into the cell before raising CmdUpd,
                        ' because the cell value is not yet committed while the editor is open.
                        If Me.EditingControl IsNot Nothing Then Me.Rows(CurrentRow.Index).Cells(FrmRtexCom.ColItem.Value).Value = Me.EditingControl.Text
                        RaiseEvent CmdUpd()
                    End If
                End If
                ' Returning False without calling the base skips the grid's own Enter handling,
                ' whether or not CmdUpd was raised.
                Return False
            Else
                Return MyBase.ProcessDialogKey(keyData)
            End If
        End Function

        Protected Overrides Function ProcessDataGridViewKey(ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean
            ' Enter is also refused at this last stage, so the base grid never moves down a row on
            ' Enter.
            If e.KeyCode = Windows.Forms.Keys.Enter Then
                Return False
            Else
                Return MyBase.ProcessDataGridViewKey(e)
            End If
        End Function
    End Class
#End Region

#Region "列挙体"
    '列挙体
    Private Enum LogicOP
        Equal
        NotEQ
        LessThan
        OrLess
        MoreThan
        OrMore

        BitAnd
        BitNand
    End Enum

    Private Enum RetRcvState
        Success
        ErrUser
        ErrSys
    End Enum

    Private Enum BitSet
        bitOFF
        bitON
    End Enum

    ''' <summary>
    ''' Positions in CycleData, lblCycleData and GLB_RtexCyclicItem. RecvRTEXCycleData reads them in
    ''' this order.
    ''' </summary>
    Private Enum CycleDataIs
        Average
        Maximum
        Minimum
        ResDelay
        CmdDelay
    End Enum

    Private Enum CycleRate
        Def
        Rate
        Ext
    End Enum

    Private Enum MeasurModeSeq
        Finish
        PreStart
        StartMes
        Polling
    End Enum

    ''' <summary>
    ''' ErrAve to ErrCmd have the values 0 to 4, matching Average to CmdDelay. ErrAlm follows as 5,
    ''' and NotSet is -1.
    ''' </summary>
    Private Enum ComErrType
        NotSet = -1
        ErrAve
        ErrMax
        ErrMin
        ErrRes
        ErrCmd
        ErrAlm
    End Enum

    ''' <summary>
    ''' Column positions in the parameter grid. Value is the only column where Enter raises CmdUpd.
    ''' </summary>
    Private Enum ColItem
        Index
        Name
        Value
        Enable
        Assort
        No
        Min
        Max
        Attrib
        Kind
        Type
        Bit
        Scale
        DecPl
        oValue
    End Enum
#End Region

    '測定開始スタート
    Private Sub StartMeasure()

        ' Measuring needs the cycle tab; without it, both start and stop do nothing.
        If TabRTEX.TabPages.Contains(tpCycle) = False Then Exit Sub

        ' The mode, menu texts and polling timer change only when ChgParaBitOne returns True. A
        ' failed or declined write leaves the screen as it was, while offline the change still
        ' goes ahead.
        If Me.SetRTEXMonitor(False) = True Then

            Me.MeasureMode = MeasurModeSeq.PreStart
            MnuSokuTei.Enabled = fOnline
            Mesure.Enabled = fOnline

            MnuSokuTei.Text = GLB15.rm.GetString("FrmRtexCom_FrmRtexCom_MnuSokuTei_Text_ReStart")
            Mesure.Text = GLB15.rm.GetString("FrmRtexCom_FrmRtexCom_Mesure_Text_ReStart")

            Off.Enabled = True

            Me.ActivateTimPolling()

        End If


    End Sub

    '測定停止ストップ
    Private Sub StopMeasure()

        If TabRTEX.TabPages.Contains(tpCycle) = False Then Exit Sub

        picCycleMon.Invalidate()

        Me.MeasureMode = MeasurModeSeq.Finish

        ' The mode and timer are reset before the parameter write, and the menu reset below runs
        ' whatever SetRTEXMonitor returns.
        Me.TimPolling.Enabled = False

        Me.SetRTEXMonitor(False)


        MnuSokuTei.Enabled = fOnline
        Mesure.Enabled = fOnline

        MnuSokuTei.Text = GLB15.rm.GetString("FrmRtexCom_FrmRtexCom_MnuSokuTei_Text_Start")
        Mesure.Text = GLB15.rm.GetString("FrmRtexCom_FrmRtexCom_Mesure_Text_Start")

        Off.Enabled = False

    End Sub


    ''' <summary>
    ''' 4096 is bit 12 (&amp;H1000). Option Strict Off converts the Object result to Boolean, and it
    ''' is True when offline even though nothing is sent.
    ''' </summary>
    Private Function SetRTEXMonitor(ByVal Enable As Boolean) As Boolean
        Dim bRet As Boolean

        'RTEX通信中モニタ　bit12
        bRet = ChgParaBitOne(7, mMeasureNo, 4096, Enable)

        Return bRet
    End Function

    'パラメータのバイナリ値の特定ビットを指定の値にする
    '引数： 
    '   Assort　          アサートコード
    '   No                No  
    '   BitSet            変更したいbit番号  ビットが立っている番号を32768を最高値とする 2の累乗で1~32768
    '                     SET_BIT0 ~SET_BIT15
    '   BitON:CheckStatae True=立てる　False=倒す
    '戻り値 : 処理に失敗した場合は False
    Private Function ChgParaBitOne(ByVal Assort As Integer, ByVal No As Integer, ByVal BitSet As Integer, ByVal BitON As Boolean) As Object

        ' Static in an instance method, so one flag per form blocks a nested call, for example one
        ' arriving while a message box is open. It is cleared after End Try.
        Static fExec As Boolean = False
        Dim dwBitVal As Integer '変更前のパラメータ値
        Dim dwSetBit As Integer 'その値と変更するビットをかけた値
        Dim MsdRcvStat As Boolean   'MSDA受信ステータス戻り値
        Dim MsdSendStat As Boolean  'MSDA送信ステータス戻り値
        Dim GpParaFlg As Boolean    'システムパラメータフラグ
        Dim bRet As Boolean

        ChgParaBitOne = False

        '画面ロード前、または関数が処理中の場合は重複実行を許可せず終了
        If LoadFlg = False OrElse fExec = True Then Exit Function


        Try
            'カーソル移動が発生するためロックをかけて２度実行されない様にする

            fExec = True

            'MSDAにて最新情報を受信する
            MsdRcvStat = False
            GpParaFlg = False
            ' Offline, nothing is read or changed, and the function still returns True.
            If fOnline = True Then
                ' Attribute flag 8 selects the system-parameter calls; otherwise the
                ' general-parameter calls are used for the receive, send and re-receive that
                ' follow.
                bRet = PMT_ChkAtr(Assort, No, 8)
                '対象パラメータの最新の値を受信する
                If bRet = True Then
                    'システムパラメータはMSDA_RecvOneSysPara()
                    MsdRcvStat = MSDA_RecvOneSysPara(Assort, No)
                    GpParaFlg = True
                Else
                    MsdRcvStat = MSDA_RecvOneGpPara(Assort, No, False)
                End If

                If MsdRcvStat = False Then
                    'パラメータ受信失敗時 警告を表示して終了

                    MsgBox(GLB15.rm.GetString("bit16UserParaFailed").ToString, MsgBoxStyle.OkOnly, GLB15.rm.GetString("ParameterReception").ToString)

                    Exit Try
                End If

                '値の変更を行う
                dwBitVal = GLB_user_data(Assort, No)
                ' The bit is changed on the value just received from the device. For example,
                ' current value 5 with BitSet 4096 gives 5 Or 4096 = 4101 when turning on, and
                ' turning off gives 4101 And Not 4096 = 5; all other bits are kept.
                If BitON = True Then
                    dwSetBit = dwBitVal Or BitSet '指定のビット位置を１にする
                Else
                    dwSetBit = dwBitVal And Not BitSet '指定のビットをオフする
                End If
                ' The new value is stored before confirmation and sending, and each declined or
                ' failed write below puts dwBitVal back.
                GLB_user_data(Assort, No) = dwSetBit

                Dim msd_write_sts As Boolean     ' MSDA送信
                Dim msg As String

                If GpParaFlg = True Then
                    'システムパラメータ　ここで送受信処理

                    '確認メッセージ表示
                    msd_write_sts = True
                    msg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString
                    If msd_check(msd_write_sts, msg) = True Then
                        'パラメータの送受信
                        MsdSendStat = MSDA_SendOneSysPara(Assort, No)
                        If MsdSendStat = True Then

                            ' After a successful send, the parameter is received again; the result
                            ' of this receive does not affect the return value.
                            MSDA_RecvOneSysPara(Assort, No)
                            If PMT_ChkAtr(Assort, No, 16) = True Then

                            End If
                        Else
                            '元の値に戻す
                            GLB_user_data(Assort, No) = dwBitVal
                            Exit Try
                        End If
                    Else
                        GLB_user_data(Assort, No) = dwBitVal
                        Exit Try
                    End If

                Else
                    '汎用パラメータ　ここで送受信処理

                    '確認メッセージ表示
                    msd_write_sts = True
                    msg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString
                    If msd_check(msd_write_sts, msg) = True Then
                        'パラメータの送受信
                        MsdSendStat = MSDA_SendOneGpPara(Assort, No, False)
                        If MsdSendStat = True Then

                            MSDA_RecvOneGpPara(Assort, No, False)
                            If PMT_ChkAtr(Assort, No, 16) = True Then

                            End If
                        Else
                            '元の値に戻す
                            GLB_user_data(Assort, No) = dwBitVal
                            Exit Try
                        End If
                    Else
                        GLB_user_data(Assort, No) = dwBitVal
                        Exit Try
                    End If

                End If
            End If

            ' Also reached when offline (nothing sent). A receive failure, a declined write, a
            ' failed send or an exception returns False.
            ChgParaBitOne = True

        Catch ex As Exception
            'これが出た場合は何かおかしい

        End Try

        ' Reached on every path that entered the Try, including Exit Try and a caught exception,
        ' so the lock is released on all of them.
        fExec = False

    End Function

    'RTEX受信した受信データの解析
    Private Function RecvRTEXCycleData() As Boolean
        Dim i As Integer
        Dim alm_no As Integer
        Dim alm_sub As Integer

        ' Returns True only when all five cyclic values are read and, with auto-stop on, no listed
        ' alarm is active. Offline, it returns False without touching DetecComtErr.
        RecvRTEXCycleData = False

        If fOnline = False Then Exit Function

        ' Reads in Average, Maximum, Minimum, ResDelay, CmdDelay order. The first failure stores
        ' its ComErrType and later values are not read, so CycleData can then hold a mix of new
        ' and old values.
        If msd_cmd.MSD_GetRTEXComData(CycleData(CycleDataIs.Average), GLB_RtexCyclicItem(CycleDataIs.Average).Target) <> True Then
            '-----エラー処理-----
            Me.DetecComtErr = ComErrType.ErrAve
            Exit Function
        End If
        If msd_cmd.MSD_GetRTEXComData(CycleData(CycleDataIs.Maximum), GLB_RtexCyclicItem(CycleDataIs.Maximum).Target) <> True Then
            '-----エラー処理-----
            Me.DetecComtErr = ComErrType.ErrMax
            Exit Function
        End If
        If msd_cmd.MSD_GetRTEXComData(CycleData(CycleDataIs.Minimum), GLB_RtexCyclicItem(CycleDataIs.Minimum).Target) <> True Then
            '-----エラー処理-----
            Me.DetecComtErr = ComErrType.ErrMin
            Exit Function
        End If
        If msd_cmd.MSD_GetRTEXComData(CycleData(CycleDataIs.ResDelay), GLB_RtexCyclicItem(CycleDataIs.ResDelay).Target) <> True Then
            '-----エラー処理-----
            Me.DetecComtErr = ComErrType.ErrRes
            Exit Function
        End If
        If msd_cmd.MSD_GetRTEXComData(CycleData(CycleDataIs.CmdDelay), GLB_RtexCyclicItem(CycleDataIs.CmdDelay).Target) <> True Then
            '-----エラー処理-----
            Me.DetecComtErr = ComErrType.ErrCmd
            Exit Function
        End If

        'アラーム検出
        '-----アラーム発生確認-----
        If Me.chbCycleAutoStop.Checked = True Then
            ' A failed alarm read is not treated as an error; the cycle data still counts as
            ' received.
            If msd_cmd.MSD_GetNowAlarmData(alm_no, alm_sub) = True Then
                ' Loops from 0 to Glb_RtexErrDefCount inclusive, so that value is used as the last
                ' index. Only an exact main and sub number match sets ErrAlm.
                For i = 0 To Glb_RtexErrDefCount
                    If alm_no = GLB_RtexErrDef(i).MainNo AndAlso _
                      alm_sub = GLB_RtexErrDef(i).SubNo Then
                        Me.DetecComtErr = ComErrType.ErrAlm
                        Exit Function
                    End If
                Next
            End If
        End If


        RecvRTEXCycleData = True

    End Function


#Region "     コントロールイベント関連"
    Private Sub TabRTEX_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabRTEX.SelectedIndexChanged

        If LoadFlg = False Then Exit Sub

        Dim cTyp As String = TabRTEX.SelectedTab.Name
        Me.ToolbarEnableFunction(cTyp)

    End Sub
#End Region
    ''' <summary>
    ''' Sets the menus and toolbar buttons for the named tab, with the toolbar disabled while they
    ''' change. Leaving the cycle tab while MeasureMode is not Finish stops measuring first. Any
    ''' other tab name leaves item states unchanged apart from that stop.
    ''' </summary>
    Private Sub ToolbarEnableFunction(ByRef TabName As String)
        '選択されたタブに従ってメニュー状態をコントロール

        TBar.Enabled = False
        '共通部ツールバー
        If TabName <> "tpCycle" And MeasureMode <> MeasurModeSeq.Finish Then
            '測定タブから他のタブに切り替わろうとしている場合 測定を停止する
            StopMeasure()
        End If

        Select Case TabName
            Case "tpSetting"
                MnuPrmHoZon.Enabled = True                                             'パラメータ保存
                MnuPrmYomiDashi.Enabled = True                                        'パラメータ読出し
                ' Receive, send and EEPROM write need a live link, so they follow fOnline; saving
                ' and loading files work offline.
                MnuPrmZyuShin.Enabled = fOnline                                        'パラメータ受信
                MnuPrmSouShin.Enabled = fOnline                                        'パラメータ送信
                MnuEepromKakiKomi.Enabled = fOnline
                MnuSokuTei.Enabled = False
                MnuSokuTei.Text = GLB15.rm.GetString("FrmRtexCom_FrmRtexCom_MnuSokuTei_Text_Start") '開始
                MnuHenSyuComment.Enabled = True                                       'パラメータコメント編集


                Write.Enabled = True            'パラメータ保存
                Recv.Enabled = fOnline          'パラメータ受信
                Send.Enabled = fOnline          'パラメータ送信
                EEP.Enabled = fOnline
                Mesure.Enabled = False
                Mesure.Text = GLB15.rm.GetString("FrmRtexCom_FrmRtexCom_Mesure_Text_Start") 'start
                Off.Enabled = False

                tbExit.Enabled = True
                ScreenCap.Enabled = True
                dgvSetting.Focus()
            Case "tpCycle"                                '周期測定
                MnuPrmHoZon.Enabled = False
                MnuPrmYomiDashi.Enabled = False
                MnuPrmZyuShin.Enabled = False
                MnuPrmSouShin.Enabled = False
                MnuEepromKakiKomi.Enabled = False
                MnuSokuTei.Enabled = fOnline
                MnuSokuTei.Text = GLB15.rm.GetString("FrmRtexCom_FrmRtexCom_MnuSokuTei_Text_Start") '開始
                MnuHenSyuComment.Enabled = False

                Write.Enabled = False            'パラメータ保存
                Recv.Enabled = False          'パラメータ受信
                Send.Enabled = False          'パラメータ送信
                EEP.Enabled = False
                Mesure.Enabled = fOnline
                Mesure.Text = GLB15.rm.GetString("FrmRtexCom_FrmRtexCom_Mesure_Text_Start") 'start
                Off.Enabled = False

                tbExit.Enabled = True
                ScreenCap.Enabled = True
                ' Labels are reset to zero only when online. The first three use CycleFormat,
                ' while the two delays are shown as plain integers.
                If fOnline = True And TabRTEX.TabPages.Contains(tpCycle) = True Then
                    lblCycleData(CycleDataIs.Average).Text = 0.ToString(CycleFormat)
                    lblCycleData(CycleDataIs.Maximum).Text = 0.ToString(CycleFormat)
                    lblCycleData(CycleDataIs.Minimum).Text = 0.ToString(CycleFormat)
                    lblCycleData(CycleDataIs.ResDelay).Text = 0.ToString()
                    lblCycleData(CycleDataIs.CmdDelay).Text = 0.ToString()
                End If
        End Select
        TBar.Enabled = True

    End Sub

    'オフライン時の再表示処理を差し替る
    Public Sub ConnectError()
        '現在の状態が測定状態であればいったん測定中止にする
        fOnline = False

        ' fOnline is cleared first, so StopMeasure disables the measure items and its
        ' SetRTEXMonitor call takes the offline path that sends nothing.
        StopMeasure()

        '再描画系タイマーを停止する
        TimPolling.Enabled = False                '定周期速度データ更新用
        TimReDraw.Enabled = False                '再描画用
        TimMsg.Enabled = False

        TimShowInit.Enabled = False
        TimShowDataSource.Enabled = False
        TimShowNotSend.Enabled = False
        TimReDisp.Enabled = False

        Dim cTab As TabPage
        cTab = TabRTEX.SelectedTab
        Dim cTyp As String = cTab.Name
        ' Redoes the menu state for the tab still shown; the name goes in ByRef and is written
        ' back to the tab.
        ToolbarEnableFunction(cTyp)
        cTab.Name = cTyp

    End Sub

    'オンライン時の再表示処理を差し替る
    Public Sub ConnectResume()
        ' Set before StopMeasure, so the monitor bit write goes to the device and the measure
        ' items are enabled again.
        fOnline = True
        StopMeasure()

        '再描画系タイマーを停止
        TimPolling.Enabled = False                '定周期速度データ更新用
        TimReDraw.Enabled = False                '再描画用
        TimMsg.Enabled = False

        TimShowInit.Enabled = False
        TimShowDataSource.Enabled = False
        TimShowNotSend.Enabled = False
        TimReDisp.Enabled = False
        TimScrCap.Enabled = False
        SetRTEXCycleData()
        'データソース再表示用タイマー駆動
        ActiVateTimShowDataSource()


        Dim cTab As TabPage
        cTab = TabRTEX.SelectedTab
        Dim cTyp As String = cTab.Name
        ToolbarEnableFunction(cTyp)
        cTab.Name = cTyp

    End Sub

    ''' <summary>
    ''' Leaves the window usable offline: the measure controls and the cycle panel are disabled, and
    ''' the settings-tab menu state is applied without changing the selected tab.
    ''' </summary>
    Public Sub ConnectEnd()

        Dim cTyp As String
        Dim cTab As TabPage
        fOnline = False
        '全てのメニューを不能にして設定が可能なタブに遷移
        '全ての描画系関数を停止、測定関係の中止

        '測定関係のコントロールを使用不能に
        MnuSokuTei.Enabled = False
        Mesure.Enabled = False
        Off.Enabled = False
        pnlCycle.Enabled = False

        '設定一覧表に遷移
        cTab = tpSetting
        cTyp = cTab.Name
        ' Because the name is tpSetting, this also stops a running measurement before setting the
        ' menus.
        ToolbarEnableFunction(cTyp)
        cTab.Name = cTyp

        'データソース再表示用タイマー駆動
        ActiVateTimShowDataSource()

        GLB_RtexComFileName = GLB15.rm.GetString("FrmAxis_FrmAxis_Set232Axis_ChangeID") 'RTEXシリアル名

    End Sub
    ''' <summary>
    ''' Shows msg on the main window's status bar when it is not empty, and switches between the
    ''' wait cursor and the default cursor.
    ''' </summary>
    Private Sub working(ByRef msg As String, ByRef SW As Boolean)
        'Status bar instruction
        If msg <> "" Then Panaterm.UpdStat(msg)

        'Cursor Shape
        If SW = True Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub

End Class
End Namespace
