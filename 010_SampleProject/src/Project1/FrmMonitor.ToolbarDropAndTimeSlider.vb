' Drives the monitor form's toolbar, its drag-and-drop loading of a recorded file, its time picker
' and scroll bar, and the packing of extended amplifier values. ToolBer_Set switches the buttons,
' labels and flags (fSaisei, fKiroku) between states chosen by a pattern number, and the drop
' handler calls it with pattern 3 after TcmdPlay_GO loads a file. dtpTime and ScrTime are kept
' pointing at the same record of m_GetData1HighLow, and the field p_dtpTime holds the last synced
' time so each handler can tell the direction of a change. The PaintNo ring buffers, the combo
' lookups over GLB_MonitorCmb and the two conversion functions are helpers shared with the rest of
' the form.
Option Strict Off
Option Explicit On

Imports Minas6ToolComm.clsLog
Imports Minas6ToolComm.Minas6ToolComm

Namespace Project1
Partial Friend Class FrmMonitor
    Inherits System.Windows.Forms.Form

#Region "イベント処理"
    ''' <summary>
    ''' Patterns 0 and 5 clear fSaisei and fKiroku and enable commands according to CheckOnline, 1
    ''' sets fKiroku and disables everything but stop, and 3 sets fSaisei and enables the forward
    ''' and stop buttons. Patterns 2, 4 and 6 only rewrite labels and leave every flag and Enabled
    ''' state as it was. Any other value changes nothing.
    ''' </summary>
    Private Sub ToolBer_Set(ByVal p_Pattern As Integer)
        Select Case p_Pattern
            Case 0
                fSaisei = False
                fKiroku = False
                CmdMode.Enabled = CheckOnline()                                           '基本
                CmdMode.Text = GetCmdModeText()
                TcmdMode.Text = GetTcmdModeText()
                If fSafetyDisp Then
                    btnChgBin.Enabled = CheckOnline()
                    btnChgHex.Enabled = CheckOnline()
                End If
                CmdMultiRotationClear.Enabled = CheckOnline()
                CmdWarningClear.Enabled = CheckOnline()
                CmdZphaseShift.Enabled = CheckOnline()
                CmdHomeOffset.Enabled = CheckOnline()
                'ボタン
                TcmbSpeed.Enabled = CheckOnline()
                ' LoadCmb only appends, so the list is cleared first to keep repeated calls from
                ' duplicating entries. Selecting index 0 requires LoadCmb to have added at least
                ' one enabled entry.
                TcmbSpeed.Items.Clear()                                   '遅延時間
                LoadCmb(TcmbSpeed, 0)
                TcmbSpeed.SelectedIndex = 0

                ' Any GLB_MonitorCmdMode other than 0 disables both start and play, whether or not
                ' the form is online.
                If Glb0.GLB_MonitorCmdMode = 0 Then
                    TcmdStart.Enabled = CheckOnline()
                    TcmdPlay.Enabled = True
                Else
                    TcmdStart.Enabled = False
                    TcmdPlay.Enabled = False
                End If
                TcmdRewsind.Enabled = False
                TcmdForward.Enabled = False
                If fOnline Then
                    TcmdStop.Enabled = True
                Else
                    TcmdStop.Enabled = False
                End If
                'ボタン色
                TcmdStart.ForeColor = m_ForeColor_Red
                TcmdRewsind.ForeColor = m_ForeColor_Window
                TcmdPlay.ForeColor = m_ForeColor_Blue
                TcmdForward.ForeColor = m_ForeColor_Window
                If fOnline Then
                    TcmdStop.ForeColor = m_ForeColor_Blue
                Else
                    TcmdStop.ForeColor = m_ForeColor_Window
                End If
                'ボタン表示
                If fCmdStop Then
                    TcmdStop.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_Start").ToString '表示データ
                Else
                    TcmdStop.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_Stop").ToString  '表示停止
                End If
                TcmdStart.Checked = False
                TcmdPlay.Checked = False
                ChangeTcmdPlay(eTcmdPlayIcon.Play) '再生表示
                '記録時刻
                dtpTime.Enabled = False
                '時刻表示
                If CheckOnline() = False Then
                    lblTime.Visible = True
                    lblTime.Left = dtpTime.Left + 2
                    lblTime.Top = dtpTime.Top + 2
                Else
                    lblTime.Visible = False
                End If
                'アンプ表示
                If CheckOnline() Then
                    lblHedAmp.Text = Glb0.GLB_KiSyuMei & " " & Glb0.GLB_SerialNo
                Else
                    lblHedAmp.Text = rm.GetString("FrmMonitor_FrmMonitor_Amp").ToString
                End If
            Case 1
                fSaisei = False
                fKiroku = True
                CmdMode.Enabled = False
                ' Unlike the other patterns, the bin/hex buttons are switched on unconditionally
                ' here rather than following CheckOnline.
                TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_LogWrite").ToString 'FrmMonitor_FrmMonitor_ToolBer_LogWrite()
                If fSafetyDisp Then
                    btnChgBin.Enabled = True
                    btnChgHex.Enabled = True
                End If
                CmdMultiRotationClear.Enabled = False
                CmdWarningClear.Enabled = False
                CmdZphaseShift.Enabled = False
                CmdHomeOffset.Enabled = False
                TcmbSpeed.Enabled = False
                TcmdStart.Enabled = False
                TcmdRewsind.Enabled = False
                TcmdPlay.Enabled = False
                TcmdForward.Enabled = False
                TcmdStop.Enabled = True
                '' ''ボタン色
                TcmdStart.ForeColor = m_ForeColor_Window
                TcmdRewsind.ForeColor = m_ForeColor_Window
                TcmdPlay.ForeColor = m_ForeColor_Window
                TcmdForward.ForeColor = m_ForeColor_Window
                TcmdStop.ForeColor = m_ForeColor_Blue
                TcmdPlay.Checked = False
                TcmdStop.ForeColor = m_ForeColor_Blue
                TcmdStop.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_Stop").ToString 'FrmMonitor_FrmMonitor_ToolBer_Stop()
                '記録時刻
                dtpTime.Enabled = False
            Case 2
                TcmdStart.Checked = False
                ' The current m_ReturnFlg is placed between two resource strings. For example,
                ' m_ReturnFlg = 2 gives the first text, then "2", then the second text.
                TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_LogRewsind1").ToString 'FrmMonitor_FrmMonitor_ToolBer_LogRewsind1
                TcmdMode.Text &= m_ReturnFlg
                TcmdMode.Text &= rm.GetString("FrmMonitor_FrmMonitor_ToolBer_LogRewsind2").ToString 'FrmMonitor_FrmMonitor_ToolBer_LogRewsind2()
            Case 3
                fSaisei = True
                fKiroku = False
                CmdMode.Enabled = False
                ' m_ReturnFlg takes priority over m_AdvanceFlg when the label is chosen. The plain
                ' text is used only when both are 0 or less.
                If m_ReturnFlg > 0 Then
                    TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_LogRewsind1").ToString 'FrmMonitor_FrmMonitor_ToolBer_LogRewsind1
                    TcmdMode.Text &= m_ReturnFlg
                    TcmdMode.Text &= rm.GetString("FrmMonitor_FrmMonitor_ToolBer_LogRewsind2").ToString 'FrmMonitor_FrmMonitor_ToolBer_LogRewsind2()
                ElseIf m_AdvanceFlg > 0 Then
                    TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_LogForward1").ToString 'FrmMonitor_FrmMonitor_ToolBer_LogForward1
                    TcmdMode.Text &= m_AdvanceFlg
                    TcmdMode.Text &= rm.GetString("FrmMonitor_FrmMonitor_ToolBer_LogForward2").ToString 'FrmMonitor_FrmMonitor_ToolBer_LogForward2()
                Else
                    TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_LogPlay").ToString 'FrmMonitor_FrmMonitor_ToolBer_LogPlay()
                End If
                If fSafetyDisp Then
                    btnChgBin.Enabled = False
                    btnChgHex.Enabled = False
                End If
                CmdMultiRotationClear.Enabled = False
                CmdWarningClear.Enabled = False
                CmdZphaseShift.Enabled = False
                CmdHomeOffset.Enabled = False
                TcmbSpeed.Enabled = False
                TcmdStart.Enabled = False
                TcmdForward.Enabled = True
                TcmdStop.Enabled = True

                ' TimePlace is set by dtpTime_ValueChanged. At the left end the rewind and play
                ' buttons stay off, and at the centre or the right end both are enabled.
                If TimePlace = ePlace.Left Then
                    TcmdPlay.Enabled = False
                    TcmdRewsind.Enabled = False
                Else
                    TcmdRewsind.Enabled = True
                    TcmdPlay.Enabled = True
                End If

                TcmdStart.ForeColor = m_ForeColor_Window
                TcmdRewsind.ForeColor = m_ForeColor_Blue
                TcmdPlay.ForeColor = m_ForeColor_Blue
                TcmdForward.ForeColor = m_ForeColor_Blue
                TcmdStop.ForeColor = m_ForeColor_Blue

                TcmdStart.Checked = False
                TcmdStop.ForeColor = m_ForeColor_Blue
                TcmdStop.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_Stop").ToString   'FrmMonitor_FrmMonitor_ToolBer_Stop
                dtpTime.Enabled = False

                If CheckOnline() = False Then
                    lblTime.Visible = False
                End If

                '---------------------------------------
                CheckExtMonitor()
                ' The same RT_PIN value is passed to every grid reload, so all of them take the
                ' same branch. Pattern 3 reloads only the DI, DO and pin grids.
                If RT_PIN Then
                    GetGridDIData(True)
                    GetGridDOData(True)
                    GetGridPinData(True, False)
                Else
                    GetGridDIData(False)
                    GetGridDOData(False)
                    GetGridPinData(False, False)
                End If

                '---------------------------------------
            Case 4
                TcmdStart.Checked = False
                TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_LogForward1").ToString 'FrmMonitor_FrmMonitor_ToolBer_LogForward1
                TcmdMode.Text &= m_AdvanceFlg
                TcmdMode.Text &= rm.GetString("FrmMonitor_FrmMonitor_ToolBer_LogForward2").ToString 'FrmMonitor_FrmMonitor_ToolBer_LogForward2()
            Case 5
                fSaisei = False
                fKiroku = False
                CmdMode.Enabled = CheckOnline()
                CmdMode.Text = GetCmdModeText()
                TcmdMode.Text = GetTcmdModeText()
                If fSafetyDisp Then
                    btnChgBin.Enabled = CheckOnline()
                    btnChgHex.Enabled = CheckOnline()
                End If
                CmdMultiRotationClear.Enabled = CheckOnline()
                CmdWarningClear.Enabled = CheckOnline()
                CmdZphaseShift.Enabled = CheckOnline()
                CmdHomeOffset.Enabled = CheckOnline()
                TcmbSpeed.Enabled = CheckOnline()
                'ボタン色
                If Glb0.GLB_MonitorCmdMode = 0 Then
                    TcmdStart.Enabled = CheckOnline()
                    TcmdPlay.Enabled = True
                Else
                    TcmdStart.Enabled = False
                    TcmdPlay.Enabled = False
                End If
                TcmdRewsind.Enabled = False
                TcmdForward.Enabled = False

                If fOnline Then
                    TcmdStop.Enabled = True
                Else
                    TcmdStop.Enabled = False
                End If
                '' ''ボタン色
                TcmdStart.ForeColor = m_ForeColor_Red
                TcmdRewsind.ForeColor = m_ForeColor_Window
                TcmdPlay.ForeColor = m_ForeColor_Blue
                TcmdForward.ForeColor = m_ForeColor_Window
                TcmdStop.ForeColor = m_ForeColor_Blue
                TcmdStop.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_Stop").ToString 'FrmMonitor_FrmMonitor_ToolBer_Stop()
                TcmdStart.Checked = False
                TcmdPlay.Checked = False
                ChangeTcmdPlay(eTcmdPlayIcon.Play) '再生表示
                '記録時刻
                dtpTime.Enabled = False
                '時刻表示
                If CheckOnline() = False Then
                    lblTime.Visible = True
                End If
                GetAmpValue()
                ' The value of amplifier 0 is read right after GetAmpValue. In the RT_PIN branch
                ' it is written back just before GetGridAmpEtcData, so that call sees the value
                ' captured here.
                g_Mode = Glb0.GLB_Amplifier(0).Value
                UpdCaption(g_Mode)


                '---------------------------------------
                CheckExtMonitor()
                If RT_PIN Then
                    GetGridDIData(True)
                    GetGridAIData(True)
                    GetGridAmpPIData(True)
                    GetGridAmpDOData(True)
                    Glb0.GLB_Amplifier(0).Value = g_Mode
                    GetGridAmpEtcData(True)
                    GetGridDOData(True)
                    GetGridMotorData(True)
                    GetGridPinData(True, False)
                    GetGridLIData(True)
                    GetGridLOData(True)
                Else
                    GetGridDIData(False)
                    GetGridAIData(False)
                    GetGridAmpPIData(False)
                    GetGridAmpDOData(False)
                    GetGridAmpEtcData(False)
                    GetGridDOData(False)
                    GetGridMotorData(False)
                    GetGridPinData(False, False)
                    GetGridLIData(False)
                    GetGridLOData(False)
                End If
                '---------------------------------------
                '領域登録
                GetInformationByte(False)
                'アンプ表示
                If CheckOnline() Then
                    lblHedAmp.Text = Glb0.GLB_KiSyuMei & " " & Glb0.GLB_SerialNo
                Else
                    lblHedAmp.Text = rm.GetString("FrmMonitor_FrmMonitor_Amp").ToString 'lblHedAmp
                End If
                'サンプリング周期の設定
                If cmbSpeed = 0 Then
                    cmbSpeed = GetTcmbSpeed() \ 1
                End If
                tmrPlaySet.Interval = cmbSpeed
                tmrGetDate.Interval = cmbSpeed
            Case 6
                CmdMode.Text = GetCmdModeText()
                TcmdMode.Text = GetTcmdModeText()
                TcmdStop.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_Start").ToString
        End Select
    End Sub

#End Region

#Region "パラメータWrite用ドラッグアンドドロップ"
    ''' <summary>
    ''' A drop is offered only when StopFlg is clear, play is not checked, the command mode is not
    ''' Output, and the data is exactly one file. Every other case shows no drop effect.
    ''' </summary>
    Private Sub FrmMonitor_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        '停止中かチェック
        If StopFlg Then
            e.Effect = DragDropEffects.None
            Exit Sub
        End If

        '再生中かチェック
        If TcmdPlay.Checked Then
            e.Effect = DragDropEffects.None
            Exit Sub
        End If

        If Glb0.GLB_MonitorCmdMode = Glb0.MonitorCmdMode.Output Then
            e.Effect = DragDropEffects.None
            Exit Sub
        End If

        'ファイルがドラッグされている場合コピーを許可
        If Not e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.None
            Exit Sub
        End If

        ' With Option Strict Off, GetData returns an Object and Length is resolved late on the
        ' string array of file paths.
        If e.Data.GetData(DataFormats.FileDrop).Length = 1 Then
            e.Effect = DragDropEffects.All
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub FrmMonitor_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Dim DropFileName As String
        Dim F_NAME As String = ""

        ' StopFlg stays set while the drop is being handled, so DragEnter rejects another drop. It
        ' is cleared on the early exit and at the end.
        StopFlg = True
        Me.Activate()
        DropFileName = ""

        '選択されたファイル・フォルダの配列を取得する
        DropFileName = CType(e.Data.GetData(DataFormats.FileDrop, False), String())(0)
        F_NAME = DropFileName

        ' The extension test is case-sensitive. A name ending in ".MON5" is rejected with the
        ' read-error message.
        If Microsoft.VisualBasic.Right(DropFileName, 5) <> ".mon5" Then
            MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different").ToString, vbOKOnly, rm.GetString("ReadError").ToString)
            StopFlg = False
            Exit Sub
        End If

        'ファイルを配列に格納する
        m_ReturnStartFlg = False

        If m_ReturnFlg = 0 Then
            Dim m_TimeNo1 = m_TimeNo - 1
        Else
            Dim m_TimeNo1 = m_TimeNo + 1
        End If

        ' Play is checked and all three timers are stopped before the file is loaded, so no timer
        ' tick runs against the arrays while TcmdPlay_GO refills them. Both step counters are
        ' zeroed, so pattern 3 shows the plain play label.
        TcmdPlay.Checked = True
        tmrPlaySet.Enabled = False
        tmrPinSet.Enabled = False

        tmrGetDate.Enabled = False
        m_ReturnFlg = 0
        m_AdvanceFlg = 0

        ' On success, the scroll bar range is set to the bounds of the loaded record array, the
        ' first three pin rows become read-only, and only tmrPlaySet is left running.
        If TcmdPlay_GO(0, F_NAME) Then
            ScrTime.Minimum = LBound(m_GetData1HighLow)
            ScrTime.Maximum = GetDummyArrayUbound("m_GetData1HighLow")
            ChangeTcmdPlay(eTcmdPlayIcon.Teishi)                    '再生表示
            ToolBer_Set(3)
            dvgPinData_ReadOnlyF = True
            dvgPinData.Rows(0).Cells(0).ReadOnly = True
            dvgPinData.Rows(1).Cells(0).ReadOnly = True
            dvgPinData.Rows(2).Cells(0).ReadOnly = True
            tmrPinSet.Enabled = False
            tmrGetDate.Enabled = False
            tmrPlaySet.Enabled = True
        Else
            ' On failure, the label shows whether monitoring or output had been stopped. In those
            ' two cases the acquisition timers stay off, and otherwise they restart only when
            ' online.
            If TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_MonitorStop").ToString Then
                tmrPinSet.Enabled = False
                tmrGetDate.Enabled = False
            ElseIf TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPutStop").ToString Then
                tmrPinSet.Enabled = False
                tmrGetDate.Enabled = False
            Else
                tmrPinSet.Enabled = CheckOnline()
                tmrGetDate.Enabled = CheckOnline()
            End If
            tmrPlaySet.Enabled = False
        End If

        m_RePlayStartFlg = True
        StopFlg = False

    End Sub

#End Region


#Region "ペイント処理"
    ''' <summary>
    ''' Filling the slots with -1 makes CheckPaintNo fail for every non-negative count until
    ''' SetPaintNo records it again. The refresh timer is stopped first.
    ''' </summary>
    Private Sub ClearPaintNo()
        Dim I As Short

        tmrRefresh.Enabled = False

        For I = LBound(PaintNo1) To UBound(PaintNo1)
            PaintNo1(I) = -1
        Next

    End Sub

    ''' <summary>
    ''' Each buffer has 100 slots indexed by count Mod 100. For example, m_Data1Count = 250 uses
    ''' slot 50, and the check passes only if SetPaintNo stored 250 there, not 150. All three counts
    ''' must pass.
    ''' </summary>
    Private Function CheckPaintNo() As Boolean
        CheckPaintNo = True
        If PaintNo1(m_Data1Count Mod 100) <> m_Data1Count Then Return False
        If PaintNo2(m_Data2Count Mod 100) <> m_Data2Count Then Return False
        If PaintNo3(m_Data3Count Mod 100) <> m_Data3Count Then Return False
        If fSaisei Then
            ' When fSaisei is set, the check also fails while stop is enabled at either end of the
            ' time range, while a rewind count is pending, or while play is unchecked.
            If TcmdStop.Enabled AndAlso ((TimePlace = ePlace.Left) Or (TimePlace = ePlace.Right)) Then Return False
            If m_ReturnFlg > 0 Then Return False
            If Not TcmdPlay.Checked Then Return False
        End If
        ' Offline with fSaisei clear always fails, whatever the ring buffers hold.
        If CheckOnline() = False And Not fSaisei Then Return False
    End Function

    Private Sub SetPaintNo()
        PaintNo1(m_Data1Count Mod 100) = m_Data1Count
        PaintNo2(m_Data2Count Mod 100) = m_Data2Count
        PaintNo3(m_Data3Count Mod 100) = m_Data3Count
    End Sub

    ''' <summary>
    ''' Returns True only when each of the three counts is at or below the upper index of its record
    ''' array.
    ''' </summary>
    Private Function CheckPaintKanryou() As Boolean
        CheckPaintKanryou = True
        If GetDummyArrayUbound("m_GetData1HighLow") < m_Data1Count Then Return False
        If GetDummyArrayUbound("m_GetData2HighLow") < m_Data2Count Then Return False
        If GetDummyArrayUbound("m_GetData3HighLow") < m_Data3Count Then Return False
    End Function

    Private Function CheckOnline() As Boolean
        CheckOnline = False
        If fOnline Then CheckOnline = True
    End Function


#End Region

#Region "パラメータWrite用ドラッグアンドドロップ"

#End Region

#Region "時刻GRID処理"
    Private Sub dtpTime_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpTime.EnabledChanged
        ' Disabling the picker also disables the scroll bar. Enabling it again does not re-enable
        ' the bar.
        If dtpTime.Enabled = False Then
            ScrTime.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The local p_dtpTime shadows the field, so Me.p_dtpTime is the last synced time and is
    ''' compared with the new one to tell the direction. When the bar is disabled, only an exact
    ''' time match moves the bar.
    ''' </summary>
    Private Sub dtpTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpTime.ValueChanged
        If ScrTime.Enabled Then
            Dim ScrTimeValue As Integer
            Dim p_dtpTime As DateTime
            Dim l_Data1_Start As Integer
            Dim l_Data1_End As Integer
            Dim i As Short

            p_dtpTime = Me.dtpTime.Value
            ScrTimeValue = ScrTime.Value

            '開始時刻より小さい/終了時刻より大きい場合は丸め込む
            If dtpTime.Value > m_GetData1HighLow(GetDummyArrayUbound("m_GetData1HighLow")).Time Then
                p_dtpTime = m_GetData1HighLow(GetDummyArrayUbound("m_GetData1HighLow")).Time
            ElseIf dtpTime.Value < m_GetData1HighLow(LBound(m_GetData1HighLow)).Time Then
                p_dtpTime = m_GetData1HighLow(LBound(m_GetData1HighLow)).Time
            End If

            '変更された時間を案分する
            l_Data1_Start = Array.FindIndex(m_GetData1HighLow, AddressOf New scrtimeLambda(p_dtpTime).V)
            l_Data1_End = Array.FindLastIndex(m_GetData1HighLow, AddressOf New scrtimeLambda2(p_dtpTime).V)
            Select Case True
                ' The forward scan moves past every record earlier than the target. For example,
                ' with times 10:00, 10:01 and 10:02 at indexes 3 to 5, a current value of 3 and a
                ' target of 10:01:30, the value becomes 4 and then 5, and stops at the first
                ' record not earlier.
                Case p_dtpTime > Me.p_dtpTime
                    If ScrTime.Value < ScrTime.Maximum Then
                        For i = ScrTime.Value To ScrTime.Maximum - 1
                            If GetDummyArrayUbound("m_GetData1HighLow") < i Then
                                Exit For
                            End If
                            If p_dtpTime > m_GetData1HighLow(i).Time Then
                                ScrTimeValue = i + 1
                            End If
                        Next
                    End If
                ' The backward scan assigns i - 1 for each record later than the target, so the
                ' lowest such record decides the value. For example, from 5 with 10:02 at index 5
                ' and 10:01 at index 4, a target of 10:01:30 gives 4.
                Case p_dtpTime < Me.p_dtpTime
                    If ScrTime.Value > ScrTime.Minimum Then
                        For i = ScrTime.Value To ScrTime.Minimum + 1 Step -1
                            If p_dtpTime < m_GetData1HighLow(i).Time Then
                                ScrTimeValue = i - 1
                            End If
                        Next
                    End If
                Case p_dtpTime = Me.p_dtpTime
                    ' When the same time covers several records, the bar snaps to the first of
                    ' them only if that run starts at the bar's minimum, or to the last only if it
                    ' ends at the maximum. Otherwise the bar stays where it was.
                    If l_Data1_Start <> l_Data1_End Then         'データ1で行っている（同時刻のデータがある場合）
                        If l_Data1_Start = ScrTime.Minimum Then
                            ScrTimeValue = l_Data1_Start                     '開始データを採用
                        ElseIf l_Data1_End = ScrTime.Maximum Then
                            ScrTimeValue = l_Data1_End                       '終了データを採用
                        End If
                    End If
            End Select

            If ScrTime.Maximum < ScrTimeValue Then
                ScrTime.Maximum = ScrTimeValue
            End If

            ScrTime.Value = ScrTimeValue
            ' The handler is called directly because assigning an unchanged Value raises no event.
            ' It resyncs Me.p_dtpTime and the picker to the chosen record's exact time.
            ScrTime_ValueChanged(ScrTime, New EventArgs())
        Else
            Dim i As Integer
            For i = 0 To GetDummyArrayLength("m_GetData1HighLow") - 1
                If m_GetData1HighLow(i).Time = dtpTime.Value Then
                    If ScrTime.Maximum < i Then
                        ScrTime.Maximum = i
                    End If
                    ScrTime.Value = i
                    Exit For
                End If
            Next i
            ' The field is updated here only in the branch where the bar is disabled. The other
            ' branch updates it through ScrTime_ValueChanged.
            p_dtpTime = Me.dtpTime.Value
        End If

        ' TimePlace set here is read by ToolBer_Set pattern 3 and by CheckPaintNo. At the maximum,
        ' forward and play are off. At the minimum, rewind is off.
        If fSaisei Then
            If ScrTime.Value >= ScrTime.Maximum Then
                TcmdForward.Enabled = False
                TcmdRewsind.Enabled = True
                TimePlace = ePlace.Right
            ElseIf ScrTime.Value <= ScrTime.Minimum Then
                TcmdForward.Enabled = True
                TcmdRewsind.Enabled = False
                TimePlace = ePlace.Left
            Else
                TcmdForward.Enabled = True
                TcmdRewsind.Enabled = True
                TimePlace = ePlace.Center
            End If

            If ScrTime.Value >= ScrTime.Maximum Then
                TcmdPlay.Enabled = False
            Else
                TcmdPlay.Enabled = True
            End If
        Else
            TcmdForward.Enabled = False
            TcmdRewsind.Enabled = False
        End If
    End Sub

    Private Sub ScrTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScrTime.ValueChanged
        If ScrTime.Enabled Then
            ' The field is assigned before the picker. The ValueChanged that this assignment
            ' raises then sees equal times and takes the equal-time branch instead of scanning
            ' again.
            p_dtpTime = m_GetData1HighLow(ScrTime.Value).Time
            dtpTime.Value = m_GetData1HighLow(ScrTime.Value).Time
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The icon is copied from TcmdPlayDummy1 or TcmdPlayDummy2. Any value other than Play shows
    ''' the Teishi text and image.
    ''' </summary>
    Private Sub ChangeTcmdPlay(ByVal dsp As eTcmdPlayIcon)
        If dsp = eTcmdPlayIcon.Play Then
            TcmdPlay.Text = rm.GetString("FrmMonitor_FrmMonitor_Play").ToString
            TcmdPlay.Image = TcmdPlayDummy1.Image
        Else
            TcmdPlay.Text = rm.GetString("FrmMonitor_FrmMonitor_Teishi").ToString
            TcmdPlay.Image = TcmdPlayDummy2.Image
        End If
    End Sub

    ''' <summary>
    ''' Scans row Typ of GLB_MonitorCmb until the first empty Cmnt or index 100. Entries disabled in
    ''' GLB_MonitorCmbEnable, which is indexed by position only, are skipped, so combo positions can
    ''' fall behind table indexes.
    ''' </summary>
    Private Sub LoadCmb(ByRef Cmb As Object, ByRef Typ As Short)
        Dim I As Short

        For I = 0 To 100
            If GLB_MonitorCmb(Typ, I).Cmnt = "" Then
                Exit For
            End If
            If GLB_MonitorCmbEnable(I) Then
                Cmb.Items.Add(GLB_MonitorCmb(Typ, I).Cmnt)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the table index of the first entry whose Cmnt matches, not its position in the
    ''' combo, or -1 if none matches.
    ''' </summary>
    Private Function GetCmbValue2Index(ByRef Typ As Short, ByRef Value As String) As Short

        Dim I As Short

        GetCmbValue2Index = -1
        For I = 0 To 100
            If GLB_MonitorCmb(Typ, I).Cmnt = Value Then
                GetCmbValue2Index = I
                Exit For
            End If
        Next I

    End Function
    ''' <summary>
    ''' Converts a table index into a combo position by subtracting the disabled entries up to and
    ''' including the match. For example, if entry 0 is disabled and Name matches at 1, the result
    ''' is 0. Unlike LoadCmb, the scan does not stop at an empty Cmnt.
    ''' </summary>
    Private Function GetCmbData2Index(ByRef Typ As Short, ByRef Value As String) As Short

        Dim I As Short
        Dim nGLBcnt As Short = 0

        GetCmbData2Index = -1
        For I = 0 To 100
            If GLB_MonitorCmbEnable(I) = False Then
                nGLBcnt += 1
            End If
            If GLB_MonitorCmb(Typ, I).Name = Value Then
                GetCmbData2Index = I - nGLBcnt
                If GetCmbData2Index < -1 Then
                    GetCmbData2Index = -1
                    Exit For
                End If
                Exit For
            End If
        Next I

    End Function
    ''' <summary>
    ''' Reads the table directly by index, with no bounds or enabled check, so the index must be a
    ''' table index, not a combo position.
    ''' </summary>
    Private Function GetCmbIndex2Value(ByRef Typ As Short, ByRef Index As Short) As String

        GetCmbIndex2Value = GLB_MonitorCmb(Typ, Index).Cmnt

    End Function
    ''' <summary>
    ''' Returns the matching entry's Name, converted implicitly to Short under Option Strict Off, or
    ''' -1 when no Cmnt matches.
    ''' </summary>
    Private Function GetCmbValue2Data(ByRef Typ As Short, ByRef Value As String) As Short

        Dim I As Short

        GetCmbValue2Data = -1
        For I = 0 To 100
            If GLB_MonitorCmb(Typ, I).Cmnt = Value Then
                GetCmbValue2Data = GLB_MonitorCmb(Typ, I).Name
                Exit For
            End If
        Next I

    End Function

    ''' <summary>
    ''' Blank text gives 1. Otherwise the selected text's Name value is returned, which is -1 if the
    ''' text matches no entry.
    ''' </summary>
    Private Function GetTcmbSpeed() As Short

        GetTcmbSpeed = 1

        If Trim(TcmbSpeed.Text) <> "" Then
            GetTcmbSpeed = GetCmbValue2Data(0, TcmbSpeed.Text)
        End If
    End Function


    ''' <summary>
    ''' Packs the GLB_ExtAmplifier values, each capped at 4 bytes, end to end into 32-bit words of
    ''' GLB_ConvExtAmplifier, with earlier fields in the lower bytes. Current stops the loop after
    ''' 68 bytes, which is 17 words. Any exception is swallowed and gives False.
    ''' </summary>
    Private Function ConvDefToLogFormat() As Boolean
        Dim retc As Boolean = False
        Dim SizeOfBuff As Integer
        Dim BuffRemain As Integer
        Dim Temp As Integer
        Dim TempData As Long
        Dim i As Integer
        Dim Current As Integer
        Dim ConvPoint As Integer
        Try
            ConvPoint = 0

            For i = 0 To 67
                If Current >= 68 Then
                    Exit For
                End If

                If ConvPoint > 17 Then
                    Exit For
                End If

                With GLB_ExtAmplifier(i)
                    SizeOfBuff = .Size
                    If SizeOfBuff > 4 Then
                        SizeOfBuff = 4
                    End If
                    ' BuffRemain counts the bytes already pending in TempData. The new value is
                    ' masked to its size and shifted above them. For example, sizes 3 and 3 give 6
                    ' pending bytes: the low 4 become a word, and the high 2 stay pending with
                    ' BuffRemain = 2.
                    If BuffRemain <> 0 Then
                        ' 余りサイズ有り
                        TempData = TempData + ((.Value And (2 ^ (8 * SizeOfBuff) - 1)) << (8 * BuffRemain))    ' データ取得
                        BuffRemain = BuffRemain + SizeOfBuff            ' サイズ更新

                        If BuffRemain >= 4 Then
                            Temp = BuffRemain - 4
                            If (Temp > 0) Then
                                GLB_ConvExtAmplifier(ConvPoint) = CInt(TempData And &HFFFFFFFFL)
                                TempData = (TempData >> 32) And (2 ^ (8 * Temp) - 1)
                                BuffRemain = Temp
                            Else
                                GLB_ConvExtAmplifier(ConvPoint) = CInt(TempData)
                                BuffRemain = 0
                                TempData = 0

                            End If
                            ConvPoint = ConvPoint + 1
                        End If
                    Else
                        ' With nothing pending, a 4-byte value becomes a word directly, and a
                        ' shorter value starts a new pending group.
                        If SizeOfBuff = 4 Then
                            GLB_ConvExtAmplifier(ConvPoint) = .Value
                            ConvPoint = ConvPoint + 1
                        Else
                            TempData = .Value
                            BuffRemain = SizeOfBuff
                        End If
                    End If
                    Current = Current + SizeOfBuff
                End With
            Next

            ' Words not filled by the loop are zeroed up to index 16, so no stale data from an
            ' earlier call remains.
            If ConvPoint < 17 Then
                For i = ConvPoint To 16
                    GLB_ConvExtAmplifier(i) = 0
                Next
            End If

            retc = True

        Catch ex As Exception
        End Try

        Return retc

    End Function

    ''' <summary>
    ''' Reverses ConvDefToLogFormat. It spreads the 17 words into a 68-byte buffer, then reads
    ''' fields back at the same running offsets, again capping sizes at 4, so both directions share
    ''' one layout. Any exception gives False.
    ''' </summary>
    Private Function ConvLogToDefFormat() As Boolean
        Dim retc As Boolean = False
        Try
            Dim SizeOfBuff As Integer
            Dim Current As Integer = 0
            Dim OverAddress As Integer
            Dim OneByteBuf(67) As Byte  ' 1 byte buffer
            Dim OneByteBufMax As Integer
            Dim i As Integer
            OneByteBufMax = OneByteBuf.Length

            For i = 0 To 16
                ' UTY_LtoB receives the four byte slots in the same order that UTY_BtoL reads them
                ' below, so each field reads back the byte positions it was written to.
                Void = UTY_LtoB(GLB_ConvExtAmplifier(i), OneByteBuf(i * 4 + 3), OneByteBuf(i * 4 + 2), OneByteBuf(i * 4 + 1), OneByteBuf(i * 4))
            Next

            For i = 0 To 67
                If Current >= 68 Then
                    Exit For
                End If

                With GLB_ExtAmplifier(i)

                    SizeOfBuff = .Size
                    If SizeOfBuff > 4 Then
                        SizeOfBuff = 4
                    End If

                    ' A field that would run past the 68-byte buffer ends the unpacking, and it
                    ' and all later fields keep their previous values.
                    OverAddress = Current + SizeOfBuff
                    If OverAddress > OneByteBufMax Then
                        Exit For
                    End If

                    ' A size of 0 matches no case, so that field keeps its value and the offset
                    ' does not move.
                    Select Case SizeOfBuff
                        Case 1
                            .Value = UTY_BtoL(0, 0, 0, OneByteBuf(Current))
                        Case 2
                            .Value = UTY_BtoL(0, 0, OneByteBuf(Current + 1), OneByteBuf(Current))
                        Case 3
                            .Value = UTY_BtoL(0, OneByteBuf(Current + 2), OneByteBuf(Current + 1), OneByteBuf(Current))
                        Case 4
                            .Value = UTY_BtoL(OneByteBuf(Current + 3), OneByteBuf(Current + 2), OneByteBuf(Current + 1), OneByteBuf(Current))
                    End Select
                End With

                Current = Current + SizeOfBuff
            Next

            retc = True
        Catch ex As Exception
        End Try

        Return retc

    End Function

End Class
End Namespace
