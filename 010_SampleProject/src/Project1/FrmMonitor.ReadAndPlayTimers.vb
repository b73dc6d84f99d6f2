' Drives the monitor form from three timers and one helper. tmrGetDate polls the amplifier,
' recovers after communication failures and refreshes the grids and time picker. tmrPinSet
' advances the sample counters once per tick, keeps only the newest stored sample when a page
' fills and, while TcmdStart is checked, builds the per-page .mon5 file names and calls
' SaveDataFileModel. tmrPlaySet steps through stored samples forwards, or backwards when
' m_ReturnFlg is positive, retimes both timers from the recorded time gaps, and loads each sample
' through GetAmpValue2 before refreshing the same grids. The handlers share
' m_Data1Count..m_Data3Count, m_TimeNo and the cached mode values, and each one guards itself
' against re-entry with its own StopFlg.
Imports System.IO

Namespace Project1
Partial Friend Class FrmMonitor
    Inherits System.Windows.Forms.Form


    '---------------------------------------------------------------------------
    '   機能説明
    '       モニタ表示（タイマー制御による取り込み終了判断）
    '   戻り値
    '       なし
    '   機能
    '       １．タイマー制御によるモニタ情報の取り込み終了を判断する。
    '       ２．タイマー取り込み終了2003.11.27
    '   備考
    '---------------------------------------------------------------------------
    Private Sub tmrGetDate_Tick(sender As Object, e As EventArgs) Handles tmrGetDate.Tick
        ' A hidden form turns its own timer off, so polling stays stopped until something else
        ' enables it again. The return comes before the busy flag is touched.
        If Me.Visible = False Then tmrGetDate.Enabled = False : Exit Sub

        ' DoEvents lets queued UI messages run, and other ticks can run with them. For that reason
        ' the re-entry checks come after this call.
        System.Windows.Forms.Application.DoEvents() 'Add2004.09.06 以前と動作が異なる

        '<< タイマー終了中 >>
        If My.Forms.Panaterm.IsCloseGoing(tmrGetDate) = True Then Exit Sub

        '<< フォーム終了中？ >>
        If ErrorClose = True Then Exit Sub

        ' GetDateStopFlg is the re-entry guard, so a tick that arrives while an earlier one is
        ' still working returns at once. Nothing runs until LoadFlg is set.
        If GetDateStopFlg Then Exit Sub
        If Not LoadFlg Then Exit Sub    '2013.02.19

        ' The flag is raised before any work starts. Every exit below resets it to False; if one
        ' did not, every later tick would return at the check above and polling would stop.
        GetDateStopFlg = True

        '<< 通信ロック？ >>
        If com.COM_IsLock Then
            '<< 通信中断を通知 >>
            ComErrFlg = True

            '<< 取り込み終了>>
            GetDateStopFlg = False
            ' While the link is locked the tick is dropped and marked as a communication error, so
            ' the next successful read goes through the ComErrFlg recovery branch.
            Exit Sub
        End If

        '<< 最終に操作するカラム番号をselectに指定する >>
        GetGridActivateGet()

        ' fzPressEnable becomes True only when the recovery branch sees fPressEnable change, and
        ' that forces the full grid rebuild below.
        Dim fzPressEnable As Boolean = False

        '---------------------------------------------------------------------------
        '   アンプパラメータ読込み完了
        '   機能
        '       アンプ情報の呼出し後、Grid等に表示する
        '   備考
        '---------------------------------------------------------------------------
        If Not GetAmpValue() Then

            ' A failed read with com.PTM = 0 shows the failure status, slows polling to 10000 ms,
            ' sets ComErrFlg, releases the guard and resets GLB_ExecutionRight. With any other PTM
            ' value a failed read falls through, and the display refreshes from the values already
            ' held.
            If com.PTM = 0 Then
                My.Forms.Panaterm.UpdStatFix(GLB15.rm.GetString("CommunicationFailed")) 'GRID 2013 ADD 
                tmrGetDate.Interval = 10000
                ComErrFlg = True
                GetDateStopFlg = False
                GLB_ExecutionRight = 0
                Exit Sub
            End If
        Else
            '<< 前回のアンプデータ取り込み > 通信エラー >>
            If ComErrFlg Then
                fzPressEnable = fPressEnable '現在値格納
                If CheckPressEnable() = False Then GetDateStopFlg = False : Exit Sub
                GetAmpData()
                fzPressEnable = (fzPressEnable <> fPressEnable) '現在値と書き込み可否現在値の比較
                My.Forms.Panaterm.UpdStat("")
                ' Returns the interval to the speed from GetTcmbSpeed, which undoes the 10000 ms
                ' back-off.
                tmrGetDate.Interval = GetTcmbSpeed()
                '<< 通信エラー解除 >>
                ComErrFlg = False
            End If
        End If

        ' Visibility is checked again because the read and DoEvents can let the form be hidden in
        ' the meantime. Here the guard must also be released.
        If Me.Visible = False Then tmrGetDate.Enabled = False : GetDateStopFlg = False : Exit Sub

        ' Runs before the comparison below, which reads fDispExtMonitor.
        CheckExtMonitor()

        ' ｼｽﾃﾑ時間の更新
        m_System_DateTimet = Format(Now(), "yyyy/MM/dd HH:mm:ss")

        ' The grids are fully rebuilt only when the mode in GLB_Amplifier(0) changes, the
        ' extended-monitor display is toggled, or press-enable changes; otherwise the Object and
        ' DataSet routines run. The new values are cached, so later ticks skip the rebuild until
        ' something changes again.
        If (FrmMonitor.g_Mode <> GLB_Amplifier(0).Value) Or (fzDispExtMonitor <> fDispExtMonitor) Or fzPressEnable = True Then
            FrmMonitor.g_Mode = GLB_Amplifier(0).Value
            fzDispExtMonitor = fDispExtMonitor

            UpdCaption(FrmMonitor.g_Mode)

            '<< Grid 単位系 ：PIN形式表示　>>
            If RT_PIN = True Then
                ' RT_PIN picks the argument passed to every builder. GetGridPinData always gets
                ' False as its second argument.
                GetGridDIData(True)
                GetGridAIData(True)
                GetGridAmpPIData(True)
                GetGridAmpDOData(True)
                GetGridAmpEtcData(True)
                GetGridDOData(True)
                GetGridLIData(True)
                GetGridLOData(True)
                GetGridMotorData(True)
                GetGridPinData(True, False)

                '<< Grid 単位系 ：ObjectTag形式表示　>>

            Else
                GetGridDIData(False)
                GetGridAIData(False)
                GetGridAmpPIData(False)
                GetGridAmpDOData(False)
                GetGridAmpEtcData(False)
                GetGridDOData(False)
                GetGridLIData(False)
                GetGridLOData(False)
                GetGridMotorData(False)
                GetGridPinData(False, False)
            End If
        Else
            ' No layout change, so the Object and DataSet routines run for the same grid groups.
            Call GetGridAmpPIDataObject()
            Call GetGridAmpDODataObject()
            Call GetGridAmpEtcDataObject()
            Call GetGridMotorDataObject()
            Call GetGridAmpAIDataObject()
            Call GetGridDIDataSet()
            Call GetGridAmpPIDataSet()
            Call GetGridAmpDODataSet()
            Call GetGridAmpEtcDataSet()
            Call GetGridDODataSet()
            Call GetGridLIDataSet()
            Call GetGridLODataSet()
            Call GetGridMotorDataSet()
            Call GetGridAmpAIDataSet()
        End If


        '<< Grid 単位系 ：Bit形式表示　>>
        GetInformationByte(False)

        ' The live path passes False to GetInformationByte; playback passes True.
        GetGridSelctOut()

        ' Shows the poll time, which was formatted to whole seconds above.
        dtpTime.Value = m_System_DateTimet

        ' The guard is released only after all grid work has finished.
        GetDateStopFlg = False
    End Sub

    '---------------------------------------------------------------------------
    '   機能説明
    '       モニタ表示（タイマー制御によるピンタイムのセットの終了判断）
    '   戻り値
    '       なし
    '   機能
    '       １．タイマー制御によるモニタ情報の数値変更（ピンタイムのセットの終了）
    '   備考
    '---------------------------------------------------------------------------
    Private Sub tmrPinSet_Tick(sender As Object, e As EventArgs) Handles tmrPinSet.Tick


        ' The same visibility, closing and error-close gates as tmrGetDate.
        If Me.Visible = False Then tmrPinSet.Enabled = False : Exit Sub

        System.Windows.Forms.Application.DoEvents() 'Add2004.09.06 以前と動作が異なる

        '<< タイマー終了中 >>
        If My.Forms.Panaterm.IsCloseGoing(tmrPinSet) = True Then Exit Sub

        '<< フォーム終了中？ >>
        If ErrorClose = True Then Exit Sub

        '<< タイマー終了中 >>
        If CheckPaintKanryou() = False Then Exit Sub

        ' Besides the re-entry guard and LoadFlg, no sample is counted while ComErrFlg is set, so
        ' the counters stand still while the link is down.
        If PinSetStopFlg Then Exit Sub
        If Not LoadFlg Then Exit Sub    '2013.02.19
        If ComErrFlg Then Exit Sub

        ' Every exit below clears PinSetStopFlg again.
        PinSetStopFlg = True

        ' m_RecPageFLG records that a page rolled over on this tick. It later decides whether new
        ' log files are created.
        Dim m_RecPageFLG As Boolean
        'PINデ&タを作成する
        m_RecPageFLG = False
        ' A page is full when m_Data1Count reaches m_MaxPageCount. The element at index
        ' m_MaxPageCount of each history array is kept, the arrays are reset through RedimDummy,
        ' and the kept element goes to index 0, so the next page starts from the last sample.
        ' Example: with m_MaxPageCount 100, element 100 moves to index 0, the counts return to 0
        ' and m_RecPage rises by 1.
        If m_Data1Count >= m_MaxPageCount Then
            'Add 2014/12/03 Bug:18482 Start

            m_RecPageFLG = True
            m_ResetFlg = False


            ' The copies must be taken before RedimDummy resets the arrays.
            Dim m_Data1HighLowTemp As GridHighLow = m_GetData1HighLow(m_MaxPageCount)
            Dim m_Data2HighLowTemp As GridHighLow = m_GetData2HighLow(m_MaxPageCount)
            Dim m_Data3HighLowTemp As GridHighLow = m_GetData3HighLow(m_MaxPageCount)
            ' m_HighLow has 57 rows (0 to 56) per sample column, so it is copied one row at a
            ' time.
            Dim m_HighLowTemp(56) As INAmplifier
            Dim m_GetAbsoluteEncoderTemp As Short

            For I As Short = 0 To 56
                m_HighLowTemp(I) = m_HighLow(I, m_MaxPageCount)
            Next I

            m_GetAbsoluteEncoderTemp = m_GetAbsoluteEncoder(m_MaxPageCount)

            RedimDummy("m_GetData1HighLow", 0, 0, False)
            m_GetData1HighLow(0) = m_Data1HighLowTemp
            RedimDummy("m_GetData2HighLow", 0, 0, False)
            m_GetData2HighLow(0) = m_Data2HighLowTemp
            RedimDummy("m_GetData3HighLow", 0, 0, False)
            m_GetData3HighLow(0) = (m_Data3HighLowTemp)
            ' The row bound 56 matches the 57-row copy loops.
            RedimDummy("m_HighLow", 56, 0, False)
            For I As Short = 0 To 56
                m_HighLow(I, 0) = m_HighLowTemp(I)
            Next I
            RedimDummy("m_GetAbsoluteEncoder", 0, 0, False)
            m_GetAbsoluteEncoder(0) = m_GetAbsoluteEncoderTemp

            ' The _ForPut arrays are carried over only while recording (TcmdStart checked).
            If TcmdStart.Checked = True Then
                Dim m_Data1HighLow_ForPutTemp As GridHighLow = m_GetData1HighLow_ForPut(m_MaxPageCount)
                Dim m_Data2HighLow_ForPutTemp As GridHighLow = m_GetData2HighLow_ForPut(m_MaxPageCount)
                Dim m_Data3HighLow_ForPutTemp As GridHighLow = m_GetData3HighLow_ForPut(m_MaxPageCount)

                RedimDummy("m_GetData1HighLow_ForPut", 0, 0, False)
                m_GetData1HighLow_ForPut(0) = m_Data1HighLow_ForPutTemp
                RedimDummy("m_GetData2HighLow_ForPut", 0, 0, False)
                m_GetData2HighLow_ForPut(0) = m_Data2HighLow_ForPutTemp
                RedimDummy("m_GetData3HighLow_ForPut", 0, 0, False)
                m_GetData3HighLow_ForPut(0) = (m_Data3HighLow_ForPutTemp)
            End If
            ' All three counters are reset together so they stay in step.
            m_Data1Count = 0
            m_Data2Count = 0
            m_Data3Count = 0
            ClearPaintNo()
            Call SubPicture1_Refresh()
            PinSetStopFlg = False
            ' m_RecPage counts finished pages and feeds PageCount below.
            m_RecPage += 1
        End If
        'Add 2014/12/03 Bug:18482 End

        If Me.TcmdStart.Checked Then
            '   LOGデータ出力  ※データを取り込む度に書き出し
            Dim s() As String = Split(file_name, ".")
            Dim st As Long
            Dim PageCount As Integer
            PageCount = CInt(m_RecPage + GetDummyArrayLength("m_GetData1HighLow_ForPut") \ m_MaxPageCount)
            If ((GetDummyArrayLength("m_GetData1HighLow_ForPut") Mod m_MaxPageCount) > 0) Then
                PageCount += 1
            End If
            If PageCount > 1 Then
                ' ReDim Preserve grows the name array and keeps the names already built.
                If m_LogFileName.Length < PageCount Then
                    ReDim Preserve m_LogFileName(0 To PageCount - 1)
                End If
                '------------------------------------------------
                '   不要なファイルのアクセス権を外し        2020.04.13
                '------------------------------------------------
                Dim LoopCount As Integer

                ' LoopCount = s.Length - 2 joins every dot-separated part of file_name except the
                ' last, which drops the final extension. Example: "run.a.csv" becomes "run.a".
                LoopCount = s.Length - 2

                For I As Integer = m_PageCount To PageCount
                    m_LogFileName(I - 1) = ""

                    For st = 0 To LoopCount
                        If st > 0 Then
                            m_LogFileName(I - 1) = m_LogFileName(I - 1) & "."
                        End If
                        m_LogFileName(I - 1) = m_LogFileName(I - 1) & s(st)
                    Next

                    ' Page 1 is named base.mon5; later pages add a 3-digit suffix, so page 2 is
                    ' base-002.mon5.
                    If I = 1 Then
                        m_LogFileName(I - 1) = m_LogFileName(I - 1) & ".mon5"
                    Else
                        m_LogFileName(I - 1) = m_LogFileName(I - 1) & "-" & I.ToString.PadLeft(3, "0"c) & ".mon5"
                    End If
                Next I
                ' Only when a page rolled over on this tick does m_PageCount advance and an empty
                ' file get created for each page from it to PageCount. File.Create replaces any
                ' existing content. m_NewOrAdd is 0 after files are created and 1 otherwise.
                If m_RecPageFLG = True Then
                    m_PageCount += 1
                    For I As Integer = m_PageCount To PageCount
                        Try
                            File.Create(m_LogFileName(I - 1)).Close()
                        Catch ex As Exception
                            ' The timer is stopped before the message box so no ticks fire under
                            ' it. If UTY_ErrBox returns nonzero, the code releases the guard,
                            ' clears m_EndLogWrite and runs the Stop button handler. If it returns
                            ' zero, the loop goes on with the timer still off.
                            Me.tmrPinSet.Enabled = False
                            If UTY_ErrBox(GLB15.rm.GetString("FrmMonitor_FrmMonitor_SaveDataFileModel_Write").ToString) <> 0 Then
                                PinSetStopFlg = False
                                m_EndLogWrite = False
                                Call Tcmd_Click(Me.TcmdStop, New System.EventArgs())
                                Exit Sub
                            End If
                        End Try
                    Next
                    m_NewOrAdd = 0
                Else
                    m_NewOrAdd = 1
                End If
                ' Writes the page range m_PageCount to PageCount.
                SaveDataFileModel("Data", m_PageCount, PageCount, True)
            Else
                ' The single-page branch builds the same names in the same way.
                If m_LogFileName.Length < PageCount Then
                    ReDim Preserve m_LogFileName(0 To PageCount - 1)
                End If
                '------------------------------------------------
                '   不要なファイルのアクセス権を外し        2020.04.13
                '------------------------------------------------
                Dim LoopCount As Integer

                LoopCount = s.Length - 2

                For I As Integer = m_PageCount To PageCount
                    m_LogFileName(I - 1) = ""
                    For st = 0 To LoopCount
                        If st > 0 Then
                            m_LogFileName(I - 1) = m_LogFileName(I - 1) & "."
                        End If
                        m_LogFileName(I - 1) = m_LogFileName(I - 1) & s(st)
                    Next
                    If I = 1 Then
                        m_LogFileName(I - 1) = m_LogFileName(I - 1) & ".mon5"
                    Else
                        m_LogFileName(I - 1) = m_LogFileName(I - 1) & "-" & I.ToString.PadLeft(3, "0"c) & ".mon5"
                    End If
                Next I

                ' In this branch SaveDataFileModel always starts at file index 1.
                Dim SaveFileIndex As Integer = 1
                ' A count of 0 means the first sample of a page, so the files are created now. A
                ' nonzero count only sets m_NewOrAdd to 1.
                If m_Data1Count = 0 Then
                    m_NewOrAdd = 0
                    If m_Data1Count \ m_PageCount >= 9999 Then
                        '<< 上書き>>1999データでm_PageCount = 1,2回目m_PageCount = 2
                        m_PageCount += 1
                        m_NewOrAdd = 1
                        PageCount += 1
                    End If
                    '------------------------------------------------
                    '   不要なファイルのアクセス権を外し        2020.04.13
                    '------------------------------------------------
                    LoopCount = s.Length - 2

                    Dim yy As StreamWriterEx
                    For I As Integer = m_PageCount To PageCount
                        If m_NewOrAdd = 1 Then
                            ReDim Preserve m_LogFileName(0 To I - 1)
                            m_LogFileName(I - 1) = ""
                            For st = 0 To LoopCount
                                If st > 0 Then
                                    m_LogFileName(I - 1) = m_LogFileName(I - 1) & "."
                                End If
                                m_LogFileName(I - 1) = m_LogFileName(I - 1) & s(st)
                            Next
                            If I = 1 Then
                                m_LogFileName(I - 1) = m_LogFileName(I - 1) & ".mon5"
                            Else
                                m_LogFileName(I - 1) = m_LogFileName(I - 1) & "-" & I.ToString.PadLeft(3, "0"c) & ".mon5"
                            End If
                        End If

                        Try
                            File.Create(m_LogFileName(I - 1)).Close()
                        Catch ex As Exception
                            Me.tmrPinSet.Enabled = False
                            If UTY_ErrBox(GLB15.rm.GetString("FrmMonitor_FrmMonitor_SaveDataFileModel_Write").ToString) <> 0 Then
                                PinSetStopFlg = False
                                m_EndLogWrite = False
                                Call Tcmd_Click(Me.TcmdStop, New System.EventArgs())
                                Exit Sub
                            End If
                        End Try

                        ' m_NewOrAdd is set to 0 while FIL_OpenCsv and FIL_CloseCsv run for slot
                        ' I-1, then put back to 1, so those routines see 0.
                        If m_NewOrAdd = 1 Then
                            '最終フォルダーの時だけ添付データを設定
                            m_NewOrAdd = 0
                            yy = FIL_OpenCsv(I - 1, m_DateCount)
                            FIL_CloseCsv(yy, m_DateCount)
                            m_NewOrAdd = 1
                        End If
                    Next I
                    ' Takes back the extra page added when m_NewOrAdd was set to 1.
                    If m_NewOrAdd = 1 Then
                        PageCount -= 1
                    End If
                Else
                    m_NewOrAdd = 1
                End If
                SaveDataFileModel("Data", SaveFileIndex, PageCount, True)
            End If
        End If

        m_ResetFlg = False
        ' Each tick adds one sample to all three counters, which stay equal, then repaints and
        ' releases the guard.
        m_Data1Count += 1
        m_Data2Count += 1
        m_Data3Count += 1
        Call SubPicture1_Refresh()
        PinSetStopFlg = False

    End Sub


    '---------------------------------------------------------------------------
    '   機能説明
    '       モニタ表示（タイマー制御によるプレイボタン→ピンタイムのセットの終了判断）
    '   戻り値
    '       なし
    '   機能
    '       １．タイマー制御によるモニタ情報の数値変更（ピンタイムのセットの終了）
    '   備考
    '---------------------------------------------------------------------------
    Private Sub tmrPlaySet_Tick(sender As Object, e As EventArgs) Handles tmrPlaySet.Tick
        ' The same visibility and closing gates as the other timers.
        If Me.Visible = False Then tmrPlaySet.Enabled = False : Exit Sub
        System.Windows.Forms.Application.DoEvents() 'Add2004.09.06 以前と動作が異なる

        '<< タイマー終了中 >>
        If My.Forms.Panaterm.IsCloseGoing(tmrPlaySet) = True Then Exit Sub

        ' A positive m_ReturnFlg plays backwards (m_TimeNo is decremented below). ToolBer_Set(3)
        ' is called when m_TimeNo is at the second-to-last stored index.
        If m_ReturnFlg > 0 And m_TimeNo = GetDummyArrayLength("m_GetData1HighLow") - 2 Then
            Call ToolBer_Set(3)
        End If

        ' The paint, re-entry and LoadFlg gates apply only to forward play. Reverse play skips
        ' them.
        If m_ReturnFlg = 0 Then
            If CheckPaintKanryou() = False Then Exit Sub
            If PlaySetStopFlg Then Exit Sub
            If Not LoadFlg Then Exit Sub    '2013.02.19
        End If

        ' Reverse play always proceeds. And binds tighter than OrElse, so forward play proceeds
        ' when the last index equals both m_Data1Count+TimePlayGoNo and m_TimeNo, or when it is at
        ' least m_Data1Count and greater than m_TimeNo. Example: last index 9, count 5, m_TimeNo 3
        ' proceeds.
        If m_ReturnFlg <> 0 OrElse (GetDummyArrayLength("m_GetData1HighLow") - 1 = m_Data1Count + TimePlayGoNo And GetDummyArrayLength("m_GetData1HighLow") - 1 = m_TimeNo _
                    OrElse Not (GetDummyArrayLength("m_GetData1HighLow") - 1 < m_Data1Count Or GetDummyArrayLength("m_GetData1HighLow") - 1 <= m_TimeNo)) Then
            Dim scmbSpeed As Integer
            PlaySetStopFlg = True
            ' A cmbSpeed of 0 is seeded from GetTcmbSpeed; the \ 1 keeps only the whole part.
            If cmbSpeed = 0 Then
                cmbSpeed = GetTcmbSpeed() \ 1
            End If
            '<< フォーム終了中？ >>
            If Me.Visible = False Then tmrPlaySet.Enabled = False : PlaySetStopFlg = False : Exit Sub
            If m_ReturnFlg > 0 Then

                ' Reverse play has reached TimePlayGoNo. Playback stops and the controls are
                ' reset, with rewind disabled and TimePlace set to Left. The previous cmbSpeed is
                ' kept.
                If m_TimeNo = TimePlayGoNo Then
                    scmbSpeed = cmbSpeed
                    Me.tmrPlaySet.Enabled = False
                    Me.dtpTime.Enabled = True
                    ChangeTcmdPlay(eTcmdPlayIcon.Play)
                    Me.TcmdPlay.Checked = False
                    Me.TcmdRewsind.Enabled = False
                    TimePlace = ePlace.Left
                    Me.TcmdMode.Text = GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_LogStop").ToString
                Else
                    ' The interval comes from the seconds between the previous and current
                    ' samples. If GetTcmbSpeed is at least 1000, the recorded gap in ms is used,
                    ' and a zero gap becomes 1000. Below 1000, the combo speed is used directly.
                    ' Example: a 2 s gap gives 2000.
                    scmbSpeed = CInt(DateDiff(DateInterval.Second, m_GetData1HighLow(m_TimeNo - 1).Time, m_GetData1HighLow(m_TimeNo).Time))

                    If GetTcmbSpeed() \ 1 >= 1000 Then
                        If scmbSpeed = 0 Then
                            scmbSpeed = 1000
                        Else
                            scmbSpeed = scmbSpeed * 1000
                        End If
                    Else
                        scmbSpeed = GetTcmbSpeed() \ 1
                    End If

                    Me.TcmdRewsind.Enabled = True

                    ' Play and Forward are enabled only when m_TimeNo lies strictly after 0 and no
                    ' later than the second-to-last index.
                    If 0 < m_TimeNo And m_TimeNo <= GetDummyArrayLength("m_GetData1HighLow") - 2 Then
                        Me.TcmdPlay.Enabled = True
                        Me.TcmdForward.Enabled = True
                        TimePlace = ePlace.Center
                    End If
                End If
            Else
                ' Forward play has reached the last index: it stops, disables Play and Forward,
                ' and sets TimePlace to Right.
                If GetDummyArrayLength("m_GetData1HighLow") - 1 = m_TimeNo Then
                    scmbSpeed = cmbSpeed
                    Me.tmrPlaySet.Enabled = False
                    Me.dtpTime.Enabled = True
                    ChangeTcmdPlay(eTcmdPlayIcon.Play)
                    Me.TcmdPlay.Checked = False
                    Me.TcmdPlay.Enabled = False
                    Me.TcmdForward.Enabled = False
                    TimePlace = ePlace.Right
                    Me.TcmdMode.Text = GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_LogStop").ToString
                Else
                    ' Uses the same timing rule as reverse play, applied to the gap to the next
                    ' sample.
                    scmbSpeed = CInt(DateDiff(DateInterval.Second, m_GetData1HighLow(m_TimeNo).Time, m_GetData1HighLow(m_TimeNo + 1).Time))

                    If GetTcmbSpeed() \ 1 >= 1000 Then
                        If scmbSpeed = 0 Then
                            scmbSpeed = 1000
                        Else
                            scmbSpeed = scmbSpeed * 1000
                        End If
                    Else
                        scmbSpeed = GetTcmbSpeed() \ 1
                    End If

                    ' At or before the first sample there is nothing to rewind, so Rewind and Play
                    ' are disabled.
                    If m_TimeNo <= 0 Then
                        Me.TcmdRewsind.Enabled = False
                        Me.TcmdPlay.Enabled = False
                    Else
                        Me.TcmdRewsind.Enabled = True
                        Me.TcmdPlay.Enabled = True
                    End If
                    Me.TcmdForward.Enabled = True
                    TimePlace = ePlace.Center
                End If
            End If
            ' Timer.Interval rejects values below 1, so a 0 is raised to 1.
            If scmbSpeed = 0 Then
                scmbSpeed = 1
            End If
            cmbSpeed = scmbSpeed

            If cmbSpeed Mod 1 > 0 Then scmbSpeed = scmbSpeed + 1
            ' m_ReturnFlg or m_AdvanceFlg divides the step as a speed multiplier, and both timers
            ' get the same interval. Example: 2000 with m_AdvanceFlg 4 gives 500 ms.
            If m_ReturnFlg > 0 Then
                Me.tmrPlaySet.Interval = CInt(cmbSpeed / m_ReturnFlg)
                Me.tmrGetDate.Interval = CInt(cmbSpeed / m_ReturnFlg)
            ElseIf m_AdvanceFlg > 0 Then
                Me.tmrPlaySet.Interval = CInt(cmbSpeed / m_AdvanceFlg)
                Me.tmrGetDate.Interval = CInt(cmbSpeed / m_AdvanceFlg)
            Else
                Me.tmrPlaySet.Interval = cmbSpeed
                Me.tmrGetDate.Interval = cmbSpeed
            End If

            ' Loads the stored sample at m_TimeNo into GLB_Amplifier so the grids show recorded
            ' values rather than live ones.
            GetAmpValue2(m_TimeNo)  'Add FFT 2010/12/01
            CheckExtMonitor()
            ' The same rebuild decision as tmrGetDate, without the press-enable test.
            If (FrmMonitor.g_Mode <> GLB_Amplifier(0).Value) Or (fzDispExtMonitor <> fDispExtMonitor) Then
                FrmMonitor.g_Mode = GLB_Amplifier(0).Value
                fzDispExtMonitor = fDispExtMonitor
                UpdCaption(FrmMonitor.g_Mode)

                '<< Grid 単位系 ：PIN形式表示　>>
                If RT_PIN = True Then
                    GetGridDIData(True)
                    GetGridAIData(True)
                    GetGridAmpPIData(True)
                    GetGridAmpDOData(True)
                    GetGridAmpEtcData(True)
                    GetGridDOData(True)
                    GetGridLIData(True)
                    GetGridLOData(True)
                    GetGridMotorData(True)
                    GetGridPinData(True, False)
                Else
                    GetGridDIData(False)
                    GetGridAIData(False)
                    GetGridAmpPIData(False)
                    GetGridAmpDOData(False)
                    GetGridAmpEtcData(False)
                    GetGridDOData(False)
                    GetGridLIData(False)
                    GetGridLOData(False)
                    GetGridMotorData(False)
                    GetGridPinData(False, False)
                End If
            Else
                Call GetGridAmpPIDataObject()
                Call GetGridAmpDODataObject()
                Call GetGridAmpEtcDataObject()
                Call GetGridMotorDataObject()
                Call GetGridAmpAIDataObject()
                Call GetGridDIDataSet()
                Call GetGridAmpPIDataSet()
                Call GetGridAmpDODataSet()
                Call GetGridAmpEtcDataSet()
                Call GetGridDODataSet()
                Call GetGridLIDataSet()
                Call GetGridLODataSet()
                Call GetGridMotorDataSet()
                Call GetGridAmpAIDataSet()
            End If
            GetInformationByte(True)

            GetGridSelctOut()
            ' The first three rows of the pin grid take GLB_Amplifier 23 to 25 directly.
            dvgPinData.Rows(0).Cells(1).Value = GLB_Amplifier(23).Value
            dvgPinData.Rows(1).Cells(1).Value = GLB_Amplifier(24).Value
            dvgPinData.Rows(2).Cells(1).Value = GLB_Amplifier(25).Value

            ' Reverse play decrements the counters only while m_Data1Count is at least 2. Both
            ' branches decrement, and m_ReturnStartFlg is cleared the first time. Forward play
            ' increments.
            If m_ReturnFlg > 0 Then
                RePlayFlg = True
                If m_Data1Count - 1 > 0 Then
                    If m_ReturnStartFlg = True Then
                        m_ReturnStartFlg = False
                        m_Data1Count -= 1
                        m_Data2Count -= 1
                        m_Data3Count -= 1
                    Else
                        m_Data1Count -= 1
                        m_Data2Count -= 1
                        m_Data3Count -= 1
                    End If
                End If
            Else
                RePlayFlg = True
                m_Data1Count += 1
                m_Data2Count += 1
                m_Data3Count += 1
            End If
            ' The PaintNo arrays are indexed modulo 100, so the slots wrap. Example: count 137
            ' marks slot 37 with -1 before the repaint.
            PaintNo1(m_Data1Count Mod 100) = -1
            PaintNo2(m_Data2Count Mod 100) = -1
            PaintNo3(m_Data3Count Mod 100) = -1
            Call SubPicture1_Refresh()

            ' In reverse, the time of the sample just played is kept and m_TimeNo steps back,
            ' never below 0. dtpTime shows the kept time, cut to whole seconds.
            If m_ReturnFlg > 0 Then
                Dim OldDate As Date
                Dim j As Long

                OldDate = CDate(m_GetData1HighLow(m_TimeNo).Time)
                If m_TimeNo > 0 Then
                    m_TimeNo -= 1
                End If
                For j = m_TimeNo To GetDummyArrayLength("m_GetData1HighLow") - 1
                    If m_GetData1HighLow(j).Time = OldDate Then
                        If m_TimeNo - j <= 1 Then
                            Exit For
                        End If
                        m_GroupFlg01 = True  '2005/03/02
                        m_GroupFlg02 = True  '2005/03/02
                        m_GroupFlg03 = True  '2005/03/02
                        Exit For
                    End If
                Next
                m_System_DateTimet = CDate(Format(OldDate, "yyyy/MM/dd HH:mm:ss"))
                dtpTime.Value = m_System_DateTimet
            Else
                ' In forward play, the shown time is taken before m_TimeNo advances, so it belongs
                ' to the sample just played.
                Dim DateTemp As Date
                DateTemp = CDate(m_GetData1HighLow(m_TimeNo).Time)
                m_System_DateTimet = CDate(Format(DateTemp, "yyyy/MM/dd HH:mm:ss"))
            End If

            Dim cmbSpeedTMP As Integer
            cmbSpeedTMP = cmbSpeed \ 1
            If cmbSpeed Mod 1 > 0 Then cmbSpeedTMP = cmbSpeedTMP + 1

            '<< 送り>>
            If m_ReturnFlg <= 0 Then
                m_GroupFlg01 = False  '2005/03/02
                m_GroupFlg02 = False  '2005/03/02
                m_GroupFlg03 = False  '2005/03/02
                m_TimeNo += 1
            End If

            ' With Stop enabled at the left end and TimePlayGoNo 0, the time shown is that of the
            ' sample now at m_TimeNo.
            If TcmdStop.Enabled And TimePlace = ePlace.Left And TimePlayGoNo = 0 Then
                m_System_DateTimet = CDate(m_GetData1HighLow(m_TimeNo).Time)
            End If
            dtpTime.Value = m_System_DateTimet
            ' ScrTime is enabled along with dtpTime, which the stop branches turn back on.
            If Me.dtpTime.Enabled = True Then
                Me.ScrTime.Enabled = True
            End If
            PlaySetStopFlg = False
        End If
    End Sub

    ''' <summary>
    ''' Copies column TimeNo of the stored history into the live globals that the grids read. TimeNo
    ''' must be a valid column, and the caller passes m_TimeNo.
    ''' </summary>
    Public Sub GetAmpValue2(ByVal TimeNo As Long)
        Dim i As Integer, j As Integer


        ' Rows 0 to 55 each set No, Value and Message; every Case branch does the same copy. Row
        ' 56 of m_HighLow is not copied here.
        For i = 0 To 55
            With GLB_Amplifier(i)
                .No = i
                Select Case i
                    Case 0
                        .Value = m_HighLow(i, TimeNo).Value
                        .Message = m_HighLow(i, TimeNo).Message
                    Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22
                        .Value = m_HighLow(i, TimeNo).Value
                        .Message = m_HighLow(i, TimeNo).Message
                    Case 23 To 25
                        .Value = m_HighLow(i, TimeNo).Value
                        .Message = m_HighLow(i, TimeNo).Message
                    Case 26 To 32
                        .Value = m_HighLow(i, TimeNo).Value
                        .Message = m_HighLow(i, TimeNo).Message
                    Case 33
                        .Value = m_HighLow(i, TimeNo).Value
                        .Message = m_HighLow(i, TimeNo).Message
                    Case 34 To 55
                        .Value = m_HighLow(i, TimeNo).Value
                        .Message = m_HighLow(i, TimeNo).Message
                End Select
            End With
        Next

        ' The encoder value and the extension input/output come from the same TimeNo column, taken
        ' from rows 0 and 1 of m_ExtHighLow.
        AbsoluteEncoder = m_GetAbsoluteEncoder(TimeNo)

        GLB_AmplifierExt.Input = CInt(m_ExtHighLow(0, TimeNo).Value)
        GLB_AmplifierExt.Output = CInt(m_ExtHighLow(1, TimeNo).Value)
        ' The 17 extended-monitor values are loaded and converted only while that display is on.
        If fDispExtMonitor Then
            ' 拡張モニタ：１７個の値をセット
            For j = 0 To 16
                GLB_ConvExtAmplifier(j) = CInt(m_ExtMonHighLow(j, TimeNo).Value)
            Next
            ConvLogToDefFormat()
        End If

    End Sub


End Class
End Namespace
