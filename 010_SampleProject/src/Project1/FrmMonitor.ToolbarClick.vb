' Routes clicks from seven toolbar buttons on the monitor form to their actions: start live
' monitoring, rewind or fast-forward through the recorded m_GetData1HighLow records, toggle
' replay, stop, open the information file, or take a screenshot. Two checks run before any action.
' StopFlg drops a click that arrives while an earlier one is still running, and nothing happens
' until LoadFlg is True. Between clicks the work is done by three timers: tmrPinSet and tmrGetDate
' drive live updates and start only when CheckOnline returns True, while tmrPlaySet steps through
' records during replay. Rewind and fast-forward speed are kept in m_ReturnFlg and m_AdvanceFlg,
' which cycle 2, 4, 8, 16 on repeated clicks and divide the timer interval. If an exception
' occurs, the grid lock and the live timers are restored, and the Finally block clears StopFlg.
Imports MotorAutoSetup.FrmMotorAutoSetup
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports Gantry.GantryAPI

Namespace Project1
Partial Friend Class FrmMonitor
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------------------------------------
    ' 区分名称    : メンバー変数
    '-------------------------------------------------------------------------------
    'データグリッドをReadOnlyに変更 2010.03.19

    '-------------------------------------------------------------------------------
    ' Tcmd_Click      : ツールバーのアイコンをクリック時の処理
    ' 引数            : ByVal sender As System.Object      イベント発生元
    '                 : ByVal e As System.EventArgs　イベントオブジェクト
    ' 戻り値          : なし
    '-------------------------------------------------------------------------------
    Private Sub Tcmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                            Handles TcmdStart.Click, TcmdRewsind.Click, TcmdPlay.Click, TcmdForward.Click, TcmdStop.Click, _
                                    TcmdInfo.Click, TcmdScreen.Click
        '2016UPVer.6.0.13.0、モニタ再生中の保存抑止 ↓
        If StopFlg = True Then
            ' Drops the click while StopFlg is still set by an earlier click. This exit is outside
            ' the Try, so it leaves the flag as it is.
            Exit Sub
        End If
        ' Toolbar actions need LoadFlg to be True. This check runs before StopFlg is set, so
        ' exiting here leaves nothing to clear.
        If LoadFlg = False Then
            Exit Sub
        End If
        ' Set here and cleared only in Finally, which also runs for the Exit Sub and Return
        ' statements inside the Try, so every path after this point releases the guard.
        StopFlg = True
        '2016UPVer.6.0.13.0、モニタ再生中の保存抑止 ↑

        Try      'スクリーンショット取得中は全てのアイコンを押せなくした 2017.01.06
            ' sender is Object, so .name is resolved late and matched as a string. Renaming a
            ' button means its case here no longer matches and its click does nothing.
            Select Case sender.name
                Case "TcmdStart"
                    ' All three timers are stopped before TcmdStart_GO runs, so no timer tick runs
                    ' while start is in progress.
                    m_RePlayStartFlg = False
                    tmrPinSet.Enabled = False
                    tmrGetDate.Enabled = False
                    tmrPlaySet.Enabled = False
                    '無償化対応：管理者権限のない人でも使えるようにする↓
                    If TcmdStart_GO() = True Then
                        '無償化対応：管理者権限のない人でも使えるようにする↑
                        ToolBer_Set(1)
                        'データグリッドをReadOnlyに変更 2010.03.19
                        dvgPinData_ReadOnlyF = True
                        ' Locks column 0 of rows 0 to 2, and dvgPinData_ReadOnlyF records the
                        ' locked state so the Catch block can restore it. The grid must have at
                        ' least three rows; otherwise indexing throws and control goes to Catch.
                        dvgPinData.Rows(0).Cells(0).ReadOnly = True
                        dvgPinData.Rows(1).Cells(0).ReadOnly = True
                        dvgPinData.Rows(2).Cells(0).ReadOnly = True
                        'マシンテーブル画面でドライバ異常だとモニタを開始しない。↓
                        tmrPinSet.Enabled = CheckOnline()
                        ' CheckOnline is called once for each timer. The live timers run only
                        ' while it reports True, so monitoring stays off when the check fails.
                        tmrGetDate.Enabled = CheckOnline()
                        'マシンテーブル画面でドライバ異常だとモニタを開始しない。↑
                        '2014.09.18のスクリーンショット取得連続実行時強制終了対応 ADD START
                        tmrPlaySet.Enabled = False
                        '2014.09.18のスクリーンショット取得連続実行時強制終了対応 ADD START


                    Else
                        ' When start fails, the live timers restart unless the mode label shows
                        ' the monitor-stop or output-stop text. The label is compared with the
                        ' localized resource string, so it must match exactly in the current
                        ' language.
                        If TcmdMode.Text = GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_MonitorStop").ToString Then
                            '2013/3/4
                            tmrPinSet.Enabled = False
                            tmrGetDate.Enabled = False
                            '2013/3/4
                        ElseIf TcmdMode.Text = GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPutStop").ToString() Then
                            '2013/3/4
                            tmrPinSet.Enabled = False
                            tmrGetDate.Enabled = False
                            '2013/3/4
                        Else
                            'マシンテーブル画面でドライバ異常だとモニタを開始しない。↓
                            tmrPinSet.Enabled = CheckOnline()
                            ' Any other mode label brings live updates back, still gated on
                            ' CheckOnline.
                            tmrGetDate.Enabled = CheckOnline()
                            'マシンテーブル画面でドライバ異常だとモニタを開始しない。↑
                        End If
                        '2014.09.18のスクリーンショット取得連続実行時強制終了対応 ADD START
                        tmrPlaySet.Enabled = False
                        '2014.09.18のスクリーンショット取得連続実行時強制終了対応 ADD START
                    End If
                ' Rewind. A first click starts a 2x rewind; when replay is already running, a
                ' click steps the rewind speed instead.
                Case "TcmdRewsind"
                    ' TimeNo is the index of the record currently shown. While not rewinding
                    ' (m_ReturnFlg = 0), m_TimeNo is one past it; while rewinding, it is one
                    ' before it. Example: m_TimeNo 10 gives TimeNo 9 when m_ReturnFlg is 0, and 11
                    ' when m_ReturnFlg is 2.
                    Dim TimeNo As Long = m_TimeNo - IIf(m_ReturnFlg = 0, 1, -1)

                    ' On the ePlace.Right side, rewind always starts a fresh timed replay at 2x.
                    If TimePlace = ePlace.Right Then
                        '2014.09.18のスクリーンショット取得連続実行時強制終了対応 ADD START
                        If tmrPlaySet.Enabled Then
                            ' While the replay timer is already running, the click is ignored, so
                            ' a second click cannot restart the rewind on top of a running one.
                            Exit Sub
                        End If
                        '2014.09.18のスクリーンショット取得連続実行時強制終了対応 ADD START
                        If m_GetData1HighLow(TimeNo).Time <> dtpTime.Value Then
                            If fSaisei Then
                                If TcmdPlay_GO(1, "") = True Then
                                    m_ReturnFlg = 0				'巻き戻し中フラグ（0:巻き戻し中じゃない  1～:n 倍速）
                                    m_AdvanceFlg = 0		   '早送りフラグ（0:早送りなし		2~:n 倍速）
                                    ' After a reload, TimeNo is rebased to one past m_TimeNo, and
                                    ' each of the three data counters moves ahead by two.
                                    TimeNo = m_TimeNo + 1
                                    '表示するデータがなくなった場合−－エラー回避 2014.09.30 ADD
                                    m_Data1Count += (1 * 2)
                                    m_Data2Count += (1 * 2)
                                    m_Data3Count += (1 * 2)
                                Else
                                    m_ReturnFlg = 0				'巻き戻し中フラグ（0:巻き戻し中じゃない  1～:n 倍速）
                                    m_AdvanceFlg = 0        '早送りフラグ（0:早送りなし		2~:n 倍速）
                                    'マシンテーブル画面でドライバ異常だとモニタを開始しない。↓
                                    tmrPinSet.Enabled = CheckOnline()
                                    tmrGetDate.Enabled = CheckOnline()
                                    'マシンテーブル画面でドライバ異常だとモニタを開始しない。↑
                                    tmrPlaySet.Enabled = False
                                    ' If the reload fails, the rewind is abandoned and live
                                    ' updates resume, subject to CheckOnline.
                                    Return
                                End If
                            Else
                                Return
                            End If
                        End If

                        ' Index 0 has nothing earlier to rewind to. This check also keeps the
                        ' TimeNo - 1 lookup below within the array.
                        If TimeNo <= 0 Then
                            Return
                        End If
                        ' Play is shown checked with the stop icon, so the next Play click takes
                        ' the pause path.
                        TcmdPlay.Checked = True
                        ChangeTcmdPlay(eTcmdPlayIcon.Teishi)
                        m_ReturnStartFlg = True
                        ' Rewind starts at 2x. The label is built from two resource strings around
                        ' the speed number: prefix, then "2", then suffix.
                        m_ReturnFlg = 2				'巻き戻し中フラグ（0:巻き戻し中じゃない  1～:n 倍速）
                        m_AdvanceFlg = 0				'早送りフラグ（0:早送りなし		1:2 倍速			2:4 倍速）
                        TcmdMode.Text = GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_LogRewsind1").ToString
                        TcmdMode.Text += CStr(m_ReturnFlg)
                        TcmdMode.Text += GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_LogRewsind2").ToString
                        '2017.03.03dotNET話し合った # 5
                        If (0 < 65536) Then
                            ' A cmbSpeed of 0 means no interval has been set yet, so it is seeded
                            ' from the speed setting; "\ 1" turns the setting into a whole number.
                            If cmbSpeed = 0 Then       ' 画面を表示中の場合		ADD 2008/12/25
                                cmbSpeed = GetTcmbSpeed() \ 1
                            End If
                            Dim intSpeed As Integer
                            ' intCnt is the length reported by GetDummyArrayLength minus one, and
                            ' serves as the highest index used for lookups.
                            Dim intCnt As Integer = GetDummyArrayLength("m_GetData1HighLow") - 1
                            If TimeNo <= intCnt Then
                                ' Takes the gap in seconds between the recorded times of the
                                ' previous record and the current one.
                                intSpeed = DateDiff(DateInterval.Second, m_GetData1HighLow(TimeNo - 1).Time, m_GetData1HighLow(TimeNo).Time)
                            Else
                                ' When TimeNo is beyond intCnt, the gap between the last two
                                ' records is used instead. When intCnt is 1 or less, the gap falls
                                ' back to 1 second.
                                If intCnt > 1 Then
                                    intSpeed = DateDiff(DateInterval.Second, m_GetData1HighLow(intCnt - 1).Time, m_GetData1HighLow(intCnt).Time)
                                Else
                                    intSpeed = 1
                                End If
                            End If
                            ' With a speed setting of 1000 or more, the recorded gap becomes the
                            ' interval in milliseconds: 0 s gives 1000 and 3 s gives 3000. Below
                            ' 1000, the setting itself is used as the interval.
                            If (GetTcmbSpeed() \ 1) >= 1000 Then
                                If intSpeed = 0 Then
                                    intSpeed = 1000
                                Else
                                    intSpeed = intSpeed * 1000
                                End If
                            Else
                                intSpeed = (GetTcmbSpeed() \ 1)
                            End If
                            ' A zero interval is raised to 1, because a timer interval has to be
                            ' positive.
                            If intSpeed = 0 Then
                                intSpeed = 1
                            End If
                            ' cmbSpeed now holds the 1x step interval; the rewind factor divides
                            ' it below.
                            cmbSpeed = intSpeed '＋１でキロと合わせる
                            If cmbSpeed Mod 1 > 0 Then
                                intSpeed = intSpeed + 1
                            End If

                            ' Sets m_TimeNo one below TimeNo, which matches the rewinding form of
                            ' the index rule at the top of this case.
                            m_TimeNo = TimeNo - 1
                            ' Dividing by m_ReturnFlg shortens the step for faster rewind. With
                            ' cmbSpeed 3000 and m_ReturnFlg 2, both timers fire every 1500 ms.
                            tmrPlaySet.Interval = cmbSpeed / m_ReturnFlg ' MOD START 2014.09.05
                            tmrGetDate.Interval = cmbSpeed / m_ReturnFlg ' MOD END
                            tmrPlaySet.Enabled = True
                        End If
                    Else
                        ' For other TimePlace values: when Play is unchecked, this click starts a
                        ' rewind; when Play is checked, the click cycles the rewind speed.
                        If TcmdPlay.Checked = False Then       '巻き戻し中
                            ' Same picker check and reload through TcmdPlay_GO(1, "") as on the
                            ' right side.
                            If m_GetData1HighLow(TimeNo).Time <> dtpTime.Value Then
                                If fSaisei Then
                                    If TcmdPlay_GO(1, "") = True Then
                                        m_ReturnFlg = 0				'巻き戻し中フラグ（0:巻き戻し中じゃない  1～:n 倍速）
                                        m_AdvanceFlg = 0		   '早送りフラグ（0:早送りなし		2~:n 倍速）
                                        TimeNo = m_TimeNo + 1
                                        '表示するデータがなくなった場合−－エラー回避 2014.09.30 ADD
                                        m_Data1Count += (1 * 2)
                                        m_Data2Count += (1 * 2)
                                        m_Data3Count += (1 * 2)
                                    Else
                                        m_ReturnFlg = 0				'巻き戻し中フラグ（0:巻き戻し中じゃない  1～:n 倍速）
                                        m_AdvanceFlg = 0        '早送りフラグ（0:早送りなし		2~:n 倍速）
                                        'マシンテーブル画面でドライバ異常だとモニタを開始しない。↓
                                        tmrPinSet.Enabled = CheckOnline()
                                        tmrGetDate.Enabled = CheckOnline()
                                        'マシンテーブル画面でドライバ異常だとモニタを開始しない。↑
                                        tmrPlaySet.Enabled = False
                                        Return
                                    End If
                                Else
                                    Return
                                End If
                            End If
                            ' TimeNo must be above 0, because the gap lookup below can read the
                            ' record before it.
                            If TimeNo > 0 Then
                                TcmdPlay.Checked = True
                                ChangeTcmdPlay(eTcmdPlayIcon.Teishi)
                                m_ReturnStartFlg = True
                                Dim intSpeed As Integer
                                If cmbSpeed = 0 Then       ' 画面を表示中の場合		ADD 2008/12/25
                                    cmbSpeed = GetTcmbSpeed() \ 1
                                End If
                                ' If rewind is already active, the gap is measured forward from
                                ' TimeNo to TimeNo + 1. Otherwise it is measured back from TimeNo
                                ' - 1 to TimeNo.
                                If m_ReturnFlg > 0 Then
                                    intSpeed = CInt(DateDiff(DateInterval.Second, m_GetData1HighLow(TimeNo).Time, m_GetData1HighLow(TimeNo + 1).Time))
                                Else
                                    intSpeed = CInt(DateDiff(DateInterval.Second, m_GetData1HighLow(TimeNo - 1).Time, m_GetData1HighLow(TimeNo).Time))
                                End If

                                ' Same millisecond conversion as above: with the setting at 1000
                                ' or more, a 2 s gap becomes 2000; otherwise the setting is used.
                                If (GetTcmbSpeed() \ 1) >= 1000 Then
                                    If intSpeed = 0 Then
                                        intSpeed = 1000
                                    Else
                                        intSpeed = intSpeed * 1000
                                    End If
                                Else
                                    intSpeed = GetTcmbSpeed() \ 1
                                End If

                                cmbSpeed = intSpeed '＋１でキロと合わせる
                                If cmbSpeed Mod 1 > 0 Then
                                    intSpeed = intSpeed + 1
                                End If

                                ' m_TimeNo is placed one below the shown record and the speed is
                                ' set to 2x. The interval is halved, so a cmbSpeed of 2000 ticks
                                ' every 1000 ms.
                                m_TimeNo = TimeNo - 1
                                m_ReturnFlg = 2				'巻き戻し中フラグ（0:巻き戻し中じゃない  1～:n 倍速）
                                m_AdvanceFlg = 0				'早送りフラグ（0:早送りなし		1:2 倍速			2:4 倍速）
                                ToolBer_Set(3)
                                tmrPlaySet.Interval = cmbSpeed / m_ReturnFlg ' MOD START 2014.09.05
                                tmrGetDate.Interval = cmbSpeed / m_ReturnFlg ' MOD END
                                tmrPlaySet.Enabled = True
                            End If
                        Else
                            ' With replay already running, each click steps the rewind speed
                            ' 0→2→4→8→16 and then back to 2. Any other value resets it to 0.
                            If TimeNo > 0 Then
                                ' The replay timer is paused while the speed and index change, so
                                ' no tick sees values that are only half updated.
                                tmrPlaySet.Enabled = False

                                ' m_TimeNo is rebased and m_ReturnStartFlg set only when switching
                                ' from forward play into rewind. While already rewinding, the
                                ' current position is kept.
                                If m_ReturnFlg = 0 Then
                                    m_TimeNo = TimeNo - 1
                                End If

                                If m_ReturnFlg = 0 Then
                                    m_ReturnStartFlg = True
                                End If

                                Select Case m_ReturnFlg
                                    Case 0 : m_ReturnFlg = 2				'巻き戻し中フラグ（0:巻き戻し中じゃない  1～:n 倍速）
                                    Case 2 : m_ReturnFlg = 4				'巻き戻し中フラグ（0:巻き戻し中じゃない  1～:n 倍速）
                                    Case 4 : m_ReturnFlg = 8				'巻き戻し中フラグ（0:巻き戻し中じゃない  1～:n 倍速）
                                    Case 8 : m_ReturnFlg = 16				'巻き戻し中フラグ（0:巻き戻し中じゃない  1～:n 倍速）
                                    Case 16 : m_ReturnFlg = 2				'巻き戻し中フラグ（0:巻き戻し中じゃない  1～:n 倍速）
                                    Case Else : m_ReturnFlg = 0				'巻き戻し中フラグ（0:巻き戻し中じゃない  1～:n 倍速）
                                End Select
                                m_AdvanceFlg = 0				'早送りフラグ（0:早送りなし		1:2 倍速			2:4 倍速）
                                ' The result of TcmdRewsind_GO decides whether toolbar state 2 is
                                ' applied; the replay timer restarts either way.
                                If TcmdRewsind_GO() = True Then
                                    ToolBer_Set(2)
                                End If
                                tmrPlaySet.Enabled = True
                            End If
                        End If
                    End If
                ' Play toggle. When checked, it starts or resumes replay from the picker position;
                ' when unchecked, it pauses replay.
                Case "TcmdPlay"
                    m_ReturnStartFlg = False
                    ' Same rule as in rewind for finding the index of the shown record from
                    ' m_TimeNo and m_ReturnFlg.
                    Dim TimeNo As Long = m_TimeNo - IIf(m_ReturnFlg = 0, 1, -1)
                    If TcmdPlay.Checked = True Then					'運転中 停止 検討１
                        ' All three timers are stopped first; each branch below then restarts only
                        ' the timers it needs.
                        tmrPlaySet.Enabled = False       '画面中は再生系は停止していない為 2014.09.02 は四時欄
                        tmrPinSet.Enabled = False       '2014.09.02
                        tmrGetDate.Enabled = False

                        ' With the picker enabled, replay continues from it. With the picker
                        ' disabled, the Else branch starts replay through TcmdPlay_GO(0, "").
                        If dtpTime.Enabled = True Then     'リアルタイムに戻す
                            ChangeTcmdPlay(eTcmdPlayIcon.Teishi)

                            ' When the shown record matches the picker, replay continues from
                            ' here. Otherwise the branch further down reloads through
                            ' TcmdPlay_GO(1, "").
                            If m_GetData1HighLow(TimeNo).Time = dtpTime.Value Then
                                ' Left side: TcmdPlay_GO(1, "") loads one frame. On success,
                                ' toolbar state 3 is set and the replay timer runs. On failure,
                                ' the grid is locked and live updates resume.
                                If TimePlace = ePlace.Left Then      '左側なら１コマ再生（一品）
                                    m_ReturnFlg = 0
                                    m_AdvanceFlg = 0
                                    If TcmdPlay_GO(1, "") = True Then
                                        ToolBer_Set(3)
                                        tmrPinSet.Enabled = False
                                        tmrGetDate.Enabled = False
                                        tmrPlaySet.Enabled = True         '連続再生用
                                    Else
                                        dvgPinData_ReadOnlyF = True
                                        dvgPinData.Rows(0).Cells(0).ReadOnly = True
                                        dvgPinData.Rows(1).Cells(0).ReadOnly = True
                                        dvgPinData.Rows(2).Cells(0).ReadOnly = True
                                        'マシンテーブル画面でドライバ異常だとモニタを開始しない。↓
                                        tmrPinSet.Enabled = CheckOnline()
                                        tmrGetDate.Enabled = CheckOnline()
                                        'マシンテーブル画面でドライバ異常だとモニタを開始しない。↑
                                        tmrPlaySet.Enabled = False
                                    End If
                                Else            '右側なら、それなりの倍率で４コマ再生
                                    '-----
                                    '2007/9/14
                                    '----
                                    If cmbSpeed = 0 Then       ' 画面を表示中の場合		ADD 2008/12/25
                                        ' Right side: the timed replay runs at 1x speed. cmbSpeed
                                        ' is seeded from the speed setting if it has not been set.
                                        cmbSpeed = GetTcmbSpeed() \ 1
                                    End If

                                    Dim intSpeed As Integer
                                    Dim intCnt As Integer = GetDummyArrayLength("m_GetData1HighLow") - 1
                                    ' The step is taken from the gap between records TimeNo + 1
                                    ' and TimeNo + 2; both sides of the m_ReturnFlg test compute
                                    ' the same gap. Near the end, the last two records are used
                                    ' instead, or 1 second when intCnt is 1 or less.
                                    If (TimeNo + 2) <= intCnt Then
                                        If m_ReturnFlg > 0 Then
                                            intSpeed = CInt(DateDiff(DateInterval.Second, m_GetData1HighLow(TimeNo + 1).Time, m_GetData1HighLow(TimeNo + 2).Time))
                                        Else
                                            intSpeed = CInt(DateDiff(DateInterval.Second, m_GetData1HighLow(TimeNo + 1).Time, m_GetData1HighLow(TimeNo + 2).Time))
                                        End If
                                    Else
                                        If intCnt > 1 Then
                                            intSpeed = CInt(DateDiff(DateInterval.Second, m_GetData1HighLow(intCnt - 1).Time, m_GetData1HighLow(intCnt).Time))
                                        Else
                                            intSpeed = 1
                                        End If
                                    End If
                                    ' Converts the gap to milliseconds when the setting is 1000 or
                                    ' more: 0 s becomes 1000 and 5 s becomes 5000. Otherwise the
                                    ' setting is used directly.
                                    If (GetTcmbSpeed() \ 1) >= 1000 Then
                                        If intSpeed = 0 Then
                                            intSpeed = 1000
                                        Else
                                            intSpeed = intSpeed * 1000
                                        End If
                                    Else
                                        intSpeed = (GetTcmbSpeed() \ 1)
                                    End If

                                    cmbSpeed = intSpeed '＋１でキロと合わせる
                                    If cmbSpeed Mod 1 > 0 Then
                                        intSpeed = intSpeed + 1
                                    End If
                                    '---------
                                    If m_ReturnFlg > 0 Then
                                        ' m_TimeNo becomes TimeNo + 1 either way. Because
                                        ' m_ReturnFlg is then set to 0, the next click computes
                                        ' TimeNo = m_TimeNo - 1, which is the same record.
                                        m_TimeNo = TimeNo + 1
                                    Else
                                        m_TimeNo = TimeNo + 1
                                    End If
                                    m_ReturnFlg = 0				'巻き戻し中フラグ（0:巻き戻し中じゃない  1～:n 倍速）
                                    m_AdvanceFlg = 0				'早送りフラグ（0:早送りなし		1:2 倍速			2:4 倍速）
                                    ToolBer_Set(3)
                                    '----
                                    'スプリング真　規定値値までタイマーにカウントされない為 2014.09.02 ↓
                                    If cmbSpeed Mod 1 > 0 Then
                                        intSpeed = intSpeed + 1
                                    End If
                                    'スプリング真　規定値値までタイマーにカウントされない為 2014.09.02 ↑
                                    tmrPlaySet.Interval = cmbSpeed
                                    tmrGetDate.Interval = cmbSpeed
                                    '----
                                    tmrPlaySet.Enabled = True         '連続再生用
                                End If
                            Else
                                ' The picker moved away from the shown record, so data is reloaded
                                ' from it. Success starts the replay timer in state 3; failure
                                ' locks the grid and resumes live updates.
                                If TcmdPlay_GO(1, "") = True Then
                                    m_ReturnFlg = 0
                                    m_AdvanceFlg = 0
                                    ToolBer_Set(3)
                                    tmrPinSet.Enabled = False
                                    tmrGetDate.Enabled = False
                                    tmrPlaySet.Enabled = True         '連続再生用
                                Else
                                    m_ReturnFlg = 0
                                    m_AdvanceFlg = 0

                                    dvgPinData_ReadOnlyF = True
                                    dvgPinData.Rows(0).Cells(0).ReadOnly = True
                                    dvgPinData.Rows(1).Cells(0).ReadOnly = True
                                    dvgPinData.Rows(2).Cells(0).ReadOnly = True
                                    'マシンテーブル画面でドライバ異常だとモニタを開始しない。↓
                                    tmrPinSet.Enabled = CheckOnline()
                                    tmrGetDate.Enabled = CheckOnline()
                                    'マシンテーブル画面でドライバ異常だとモニタを開始しない。↑
                                    tmrPlaySet.Enabled = False
                                End If
                            End If
                        Else				'停止中 運転 検討２
                            ' Picker disabled: replay is started with TcmdPlay_GO(0, "") after
                            ' both speed factors are cleared.
                            m_ReturnFlg = 0
                            m_AdvanceFlg = 0
                            If TcmdPlay_GO(0, "") = True Then
                                ' The scrollbar range is set from the lower bound of the record
                                ' array to GetDummyArrayUbound, so each scroll position stands for
                                ' one record index.
                                ScrTime.Minimum = LBound(m_GetData1HighLow)
                                ScrTime.Maximum = GetDummyArrayUbound("m_GetData1HighLow")
                                ChangeTcmdPlay(eTcmdPlayIcon.Teishi)              'チェック時イメージに		ADD 2008/11/17
                                ToolBer_Set(3)

                                dvgPinData_ReadOnlyF = True
                                dvgPinData.Rows(0).Cells(0).ReadOnly = True
                                dvgPinData.Rows(1).Cells(0).ReadOnly = True
                                dvgPinData.Rows(2).Cells(0).ReadOnly = True
                                tmrPinSet.Enabled = False
                                tmrGetDate.Enabled = False
                                tmrPlaySet.Enabled = True         '連続再生用
                            Else
                                ' On failure, the same mode-label rule as a failed start decides
                                ' whether the live timers come back.
                                If TcmdMode.Text = GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_MonitorStop").ToString Then
                                    '2013/3/4
                                    tmrPinSet.Enabled = False
                                    tmrGetDate.Enabled = False
                                    '2013/3/4
                                ElseIf TcmdMode.Text = GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPutStop").ToString() Then
                                    '2013/3/4
                                    tmrPinSet.Enabled = False
                                    tmrGetDate.Enabled = False
                                    '2013/3/4
                                Else
                                    tmrPinSet.Enabled = CheckOnline()
                                    tmrGetDate.Enabled = CheckOnline()
                                End If
                                tmrPlaySet.Enabled = False
                            End If
                            ' m_RePlayStartFlg is set whether or not replay started. The Start
                            ' button and the Catch block clear it.
                            m_RePlayStartFlg = True
                        End If
                    Else				'ログ再生中
                        ' Pause: the replay timer stops, the picker and scrollbar are enabled
                        ' again for choosing a new position, the play icon comes back and the
                        ' label shows LogStop.
                        tmrPlaySet.Enabled = False
                        dtpTime.Enabled = True
                        ScrTime.Enabled = True
                        ChangeTcmdPlay(eTcmdPlayIcon.Play)
                        TcmdMode.Text = GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_LogStop").ToString

                        ' fDelayMon marks a pending redraw of Picture1. The redraw happens once
                        ' here and the flag is then cleared.
                        If fDelayMon = True Then
                            SubPicture1_Paint(Picture1, picgraph)

                            fDelayMon = False
                        End If
                    End If
                ' Fast-forward. The first click starts at 2x; later clicks during replay cycle the
                ' speed.
                Case "TcmdForward"
                    m_ReturnStartFlg = False
                    Dim TimeNo As Long = m_TimeNo - IIf(m_ReturnFlg = 0, 1, -1)
                    ' Unchecked Play means no replay is running, so forward play starts. Checked
                    ' means replay is running, so the click changes speed.
                    If TcmdPlay.Checked = False Then       '早送り中のチェック
                        ' Starting fast-forward needs the picker to be enabled; with it disabled,
                        ' this click does nothing.
                        If dtpTime.Enabled = True Then     'リアルタイムに戻す
                            If m_GetData1HighLow(TimeNo).Time <> dtpTime.Value Then
                                If fSaisei Then
                                    If TcmdPlay_GO(1, "") = True Then
                                        m_ReturnFlg = 0				'巻き戻し中フラグ（0:巻き戻し中じゃない  1～:n 倍速）
                                        m_AdvanceFlg = 0		   '早送りフラグ（0:早送りなし		2~:n 倍速）
                                        ' After a reload, m_ReturnFlg is 0, so TimeNo becomes
                                        ' m_TimeNo - 1. Rewind uses m_TimeNo + 1 in the same
                                        ' situation.
                                        TimeNo = m_TimeNo - IIf(m_ReturnFlg = 0, 1, -1)
                                    Else
                                        m_ReturnFlg = 0				'巻き戻し中フラグ（0:巻き戻し中じゃない  1～:n 倍速）
                                        m_AdvanceFlg = 0        '早送りフラグ（0:早送りなし		2~:n 倍速）
                                        'マシンテーブル画面でドライバ異常だとモニタを開始しない。↓
                                        tmrPinSet.Enabled = CheckOnline()
                                        tmrGetDate.Enabled = CheckOnline()
                                        'マシンテーブル画面でドライバ異常だとモニタを開始しない。↑
                                        tmrPlaySet.Enabled = False
                                        Return
                                    End If
                                Else
                                    Return
                                End If
                            End If
                            ' All timers are stopped before fast-forward is set up, so a live tick
                            ' cannot overwrite the display.
                            tmrPlaySet.Enabled = False
                            tmrPinSet.Enabled = False        'スプリング真　タイマーが動作した場合の動作の為修正
                            tmrGetDate.Enabled = False       'スプリング真　タイマーが動作した場合の動作の為修正

                            ' Left side: one frame is loaded, then the replay is sped up by the
                            ' factor m_AdvanceFlg.
                            If TimePlace = ePlace.Left Then      '左側なら１コマ再生（一品）
                                TcmdPlay.Checked = True
                                ChangeTcmdPlay(eTcmdPlayIcon.Teishi)
                                m_ReturnFlg = 0				'巻き戻し中フラグ（0:巻き戻し中じゃない  1～:n 倍速）
                                m_AdvanceFlg = 2			'早送りフラグ（0:早送りなし  2~:n 倍速）
                                '2016.03.10 作業報告対応_NO.17 ↓
                                If TcmdPlay_GO(1, "") = True Then
                                    '2016.03.10 作業報告対応_NO.17 ↑
                                    ToolBer_Set(3)
                                    tmrPinSet.Enabled = False       'スプリング真　タイマーが動作した場合の動作の為修正
                                    tmrGetDate.Enabled = False       'スプリング真　タイマーが動作した場合の動作の為修正
                                    ' m_AdvanceFlg is set to 2 again after TcmdPlay_GO, so both
                                    ' intervals below are halved with integer division: 1000
                                    ' becomes 500. The divisor applies to whatever interval is
                                    ' already set, so repeating this path keeps shortening it.
                                    m_AdvanceFlg = 2			'早送りフラグ（0:早送りなし  2~:n 倍速）

                                    'FFT、マルチ表示精細度低速化対応 ADD START 2016/06/10
                                    tmrPlaySet.Interval = tmrPlaySet.Interval \ m_AdvanceFlg
                                    'FFT、マルチ表示精細度低速化対応 ADD END 2016/06/10

                                    tmrGetDate.Interval = tmrGetDate.Interval \ m_AdvanceFlg
                                    tmrPlaySet.Enabled = True         '連続再生用
                                Else
                                    ' On load failure, the grid is locked and live updates resume
                                    ' in place of replay.
                                    dvgPinData_ReadOnlyF = True
                                    dvgPinData.Rows(0).Cells(0).ReadOnly = True
                                    dvgPinData.Rows(1).Cells(0).ReadOnly = True
                                    dvgPinData.Rows(2).Cells(0).ReadOnly = True
                                    'マシンテーブル画面でドライバ異常だとモニタを開始しない。↓
                                    tmrPinSet.Enabled = CheckOnline()
                                    tmrGetDate.Enabled = CheckOnline()
                                    'マシンテーブル画面でドライバ異常だとモニタを開始しない。↑
                                    tmrPlaySet.Enabled = False
                                End If
                            Else
                                '右側なら、それなりの倍率で４コマ再生
                                TcmdPlay.Checked = True
                                ' Right side: a timed replay at 2x. Example: a 4 s gap with the
                                ' setting at 1000 or more gives cmbSpeed 4000 and an interval of
                                ' 2000.
                                ChangeTcmdPlay(eTcmdPlayIcon.Teishi)
                                '-----
                                '2007/9/14
                                '----
                                If cmbSpeed = 0 Then       ' 画面を表示中の場合		ADD 2008/12/25
                                    cmbSpeed = GetTcmbSpeed() \ 1
                                End If

                                Dim intSpeed As Integer
                                Dim intCnt As Integer = GetDummyArrayLength("m_GetData1HighLow") - 1
                                ' The gap rule is the same as in Play's right side: records TimeNo
                                ' + 1 and TimeNo + 2, else the last two records, else 1 second.
                                If (TimeNo + 2) <= intCnt Then
                                    If m_ReturnFlg > 0 Then
                                        intSpeed = CInt(DateDiff(DateInterval.Second, m_GetData1HighLow(TimeNo + 1).Time, m_GetData1HighLow(TimeNo + 2).Time))
                                    Else
                                        intSpeed = CInt(DateDiff(DateInterval.Second, m_GetData1HighLow(TimeNo + 1).Time, m_GetData1HighLow(TimeNo + 2).Time))
                                    End If
                                Else
                                    If intCnt > 1 Then
                                        intSpeed = CInt(DateDiff(DateInterval.Second, m_GetData1HighLow(intCnt - 1).Time, m_GetData1HighLow(intCnt).Time))
                                    Else
                                        intSpeed = 1
                                    End If
                                End If

                                If (GetTcmbSpeed() \ 1) >= 1000 Then
                                    If intSpeed = 0 Then
                                        intSpeed = 1000
                                    Else
                                        intSpeed = intSpeed * 1000
                                    End If
                                Else
                                    intSpeed = (GetTcmbSpeed() \ 1)
                                End If

                                cmbSpeed = intSpeed '＋１でキロと合わせる
                                If cmbSpeed Mod 1 > 0 Then
                                    intSpeed = intSpeed + 1
                                End If

                                '---------
                                If m_ReturnFlg > 0 Then
                                    ' m_TimeNo = TimeNo + 1 keeps the shown record under the
                                    ' forward index rule once m_ReturnFlg is 0.
                                    m_TimeNo = TimeNo + 1
                                Else
                                    m_TimeNo = TimeNo + 1
                                End If

                                m_ReturnFlg = 0				'巻き戻し中フラグ（0:巻き戻し中じゃない  1～:n 倍速）
                                m_AdvanceFlg = 2				'早送りフラグ（0:早送りなし		1:2 倍速			2:4 倍速）
                                ToolBer_Set(3)
                                'スプリング真　規定値値までタイマーにカウントされない為 2014.09.02 ↓
                                If cmbSpeed Mod 1 > 0 Then
                                    intSpeed = intSpeed + 1
                                End If
                                'スプリング真　規定値値までタイマーにカウントされない為 2014.09.02 ↑
                                tmrPlaySet.Interval = cmbSpeed \ m_AdvanceFlg
                                ' Integer division by m_AdvanceFlg 2 halves the 1x interval held
                                ' in cmbSpeed.
                                tmrGetDate.Interval = cmbSpeed \ m_AdvanceFlg
                                tmrPlaySet.Enabled = True
                            End If
                        End If
                    Else      '再生中 停止
                        ' Replay is running: the timer is paused while the speed changes.
                        tmrPlaySet.Enabled = False
                        ' Coming out of rewind, the index is switched to its forward form and
                        ' capped at GetDummyArrayUbound. Example: m_TimeNo 5 while rewinding gives
                        ' TimeNo 6 and m_TimeNo 7. When the cap applies, the three data counters
                        ' are set to that same index.
                        If m_ReturnFlg > 0 Then
                            m_TimeNo = TimeNo + 1
                            If m_TimeNo > GetDummyArrayUbound("m_GetData1HighLow") Then
                                m_TimeNo = GetDummyArrayUbound("m_GetData1HighLow")
                                m_Data1Count = m_TimeNo
                                m_Data2Count = m_TimeNo
                                m_Data3Count = m_TimeNo
                            End If
                        End If
                        m_ReturnStartFlg = False
                        ' Each click steps forward speed 0→2→4→8→16 and then back to 2. Any other
                        ' value resets it to 0.
                        Select Case m_AdvanceFlg
                            Case 0 : m_AdvanceFlg = 2
                            Case 2 : m_AdvanceFlg = 4
                            Case 4 : m_AdvanceFlg = 8
                            Case 8 : m_AdvanceFlg = 16
                            Case 16 : m_AdvanceFlg = 2
                            Case Else : m_AdvanceFlg = 0
                        End Select
                        m_ReturnFlg = 0				'巻き戻し中フラグ（0:巻き戻し中じゃない  1～:n 倍速）

                        ' The result of TcmdForward_GO decides whether toolbar state 4 is applied;
                        ' the replay timer restarts either way.
                        If TcmdForward_GO() = True Then
                            ToolBer_Set(4)
                        End If
                        ' The replay timer runs again at the new speed. No interval is assigned in
                        ' this branch, so the interval from the start of fast-forward is kept.
                        tmrPlaySet.Enabled = True
                    End If
                Case "TcmdStop"
                    'データグリッドをReadOnlyに変更 2010.03.19
                    dvgPinData_ReadOnlyF = False

                    ' While the label reads Monitor or OutPut, Stop only pauses live updates. It
                    ' sets fCmdStop, applies toolbar state 6, redraws if a redraw is pending, and
                    ' returns without calling TcmdStop_GO.
                    If TcmdMode.Text = GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_Monitor").ToString Then
                        fCmdStop = True
                        '2013/3/4
                        tmrPinSet.Enabled = False
                        tmrGetDate.Enabled = False
                        ToolBer_Set(6)
                        If fDelayMon = True Then
                            SubPicture1_Paint(Picture1, picgraph)
                            fDelayMon = False
                        End If
                        Return
                        '2013/3/4
                    ElseIf TcmdMode.Text = GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPut").ToString Then
                        fCmdStop = True
                        '2013/3/4
                        tmrPinSet.Enabled = False
                        tmrGetDate.Enabled = False
                        ToolBer_Set(6)
                        If fDelayMon = True Then
                            SubPicture1_Paint(Picture1, picgraph)
                            fDelayMon = False
                        End If
                        Return
                        '2013/3/4
                    ElseIf TcmdMode.Text = GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_MonitorStop").ToString Then
                        ' A label already showing a stopped state clears fCmdStop, so the live
                        ' timers can restart further down.
                        fCmdStop = False
                    ElseIf TcmdMode.Text = GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPutStop").ToString Then
                        fCmdStop = False
                    End If

                    ' The picker's allowed range is widened to fixed bounds before TcmdStop_GO
                    ' runs.
                    dtpTime.MaxDate = New Date(2100, 1, 1, 0, 0, 0)
                    dtpTime.MinDate = New Date(1990, 1, 1, 0, 0, 0)
                    tmrGetDate.Enabled = False
                    tmrPlaySet.Enabled = False
                    ' On success, toolbar state 5 is applied and ChkMatchFrameType is run for
                    ' GLB_KiSyuMei in monitor mode.
                    If TcmdStop_GO() = True Then
                        ToolBer_Set(5)
                        '条件監視設定変更（再設計）
                        ' 2013.11.14
                        ChkMatchFrameType(GLB_KiSyuMei, MatchFrameCtrl.Monitor)
                    End If
                    '
                    If fCmdStop Then
                        '2013/3/4
                        tmrPinSet.Enabled = False
                        tmrGetDate.Enabled = False
                        ToolBer_Set(6)

                        ' Returning here leaves the grid cells locked while fCmdStop holds.
                        Return
                    End If
                    '2013/3/4

                    '2010.02.24 ピンデータをReadOnlyにする機能
                    dvgPinData.Rows(0).Cells(0).ReadOnly = False
                    ' Unlocks the three cells for editing. dvgPinData_ReadOnlyF was cleared at the
                    ' start of this case, so the Catch block would also restore them as editable.
                    dvgPinData.Rows(1).Cells(0).ReadOnly = False
                    dvgPinData.Rows(2).Cells(0).ReadOnly = False

                    'timer停止・再回開処理追加 ↓ 2014.03.20
                    If fCmdStop = True Then
                        tmrPinSet.Enabled = False
                        tmrGetDate.Enabled = False
                        ToolBer_Set(6)
                    Else
                        ' The live timers come back after stop whenever CheckOnline returns True.
                        tmrPinSet.Enabled = CheckOnline()
                        tmrGetDate.Enabled = CheckOnline()
                    End If
                    'timer停止・再開処理追加 ↑ 2014.03.20

                    tmrPlaySet.Enabled = False
                    ' Clears the rewind factor, so the next rewind or play click reads the index
                    ' in its forward form.
                    m_ReturnFlg = 0
                ' Builds the information file name under "ini\def\" from GLB_GetInfoFilePath,
                ' resolves it with UTY_AppDataFullPath, and hands the full path to dsp_pdf.
                Case "TcmdInfo"
                    Dim strFName As String
                    Dim insdir As String = "ini\def\"
                    strFName = insdir + GLB_GetInfoFilePath(InfoFile.Monitor, True)

                    Dim path As String = UTY_AppDataFullPath(strFName)


                    Panaterm.dsp_pdf(path)
                Case "TcmdScreen"
                    ' Only enables tmrScrCap; its tick does the capture. StopFlg is released by
                    ' Finally right after this, before the capture runs.
                    tmrScrCap.Enabled = True
            End Select

        Catch ex As Exception
            'スクリーンショット取得中は全てのアイコンを押せなくした 2017.01.06
            dvgPinData.Rows(0).Cells(0).ReadOnly = dvgPinData_ReadOnlyF
            ' On any exception, the three cells go back to the state kept in dvgPinData_ReadOnlyF,
            ' the live timers restart subject to CheckOnline, replay stops and m_RePlayStartFlg is
            ' cleared. The exception is neither rethrown nor shown.
            dvgPinData.Rows(1).Cells(0).ReadOnly = dvgPinData_ReadOnlyF
            dvgPinData.Rows(2).Cells(0).ReadOnly = dvgPinData_ReadOnlyF
            tmrPinSet.Enabled = CheckOnline()
            tmrGetDate.Enabled = CheckOnline()
            tmrPlaySet.Enabled = False
            m_RePlayStartFlg = False
        Finally
            ' Runs for every exit from the Try, including the Return and Exit Sub inside it, so
            ' the next toolbar click is accepted.
            StopFlg = False       '2016UPVer.6.0.13.0、モニタ再生中の保存抑止
        End Try
    End Sub

End Class
End Namespace
