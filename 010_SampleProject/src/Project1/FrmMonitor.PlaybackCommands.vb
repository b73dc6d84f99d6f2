' Implements the monitor form's toolbar actions for recording and playback. Starting a recording
' picks a .mon5 file, removes old numbered pages of it and seeds the first sample. Playing loads a
' file or seeks to a time inside it. Rewind and forward only change the timer speed, and stopping
' either closes log pages or ends playback. Start and play uncheck their button when the user
' cancels. All share form state: file_name, the three channel arrays m_GetData1HighLow to
' m_GetData3HighLow, their replay copies m_SetData1 to m_SetData3, the m_Data1Count to
' m_Data3Count cursors and the page fields. ComResume and fOnline are rechecked after each dialog
' because the link can drop while it is open.
Option Explicit On
Imports System.Timers
Imports System.Threading
Imports System.Text
Imports Microsoft.VisualBasic.FileIO
Imports My

Namespace Project1
Partial Friend Class FrmMonitor
    Inherits System.Windows.Forms.Form


    'pin履歴を加える20130107



    Private Function TcmdStart_GO() As Boolean

        ' Starts as False so every early Exit Function reports that recording did not start.
        TcmdStart_GO = False

        ' Any exception below is swallowed and returns False, and state already reset before the
        ' failure stays reset.
        Try
            'タイミングによってなる事があるらしい
            ComResume = False


            Dim strFileName As String
            strFileName = "mon"
            ' ComResume was cleared just above, so if it is set again while the dialog is open,
            ' the check below catches it.
            file_name = FIL_SelectFile(strFileName, "write", F_FILTER_MON)
            ' An empty name ends the start and unchecks the Start button so the toolbar does not
            ' show recording.
            If file_name = "" Then
                TcmdStart.Checked = False
                Exit Function
            End If

            'もしオンラインでないならば、ファイルを選択している間に通信が切れたということ。
            If ComResume Or fOnline = False Then
                ' The message depends only on whether the link type is Wi-Fi. The recovery is the
                ' same either way.
                If GLB_CommType = EnumCommType.usewifi Then
                    MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(rm.GetString("CommunicationResumeError"))
                End If
                TcmdStart.Checked = False
                Exit Function
            End If

            ' Cleared again so that the next check sees only changes made while FIL_SaveYame runs.
            ComResume = False

            ' A True result from FIL_SaveYame aborts the start in the same way as a cancelled
            ' dialog.
            If FIL_SaveYame(file_name) Then
                TcmdStart.Checked = False

                Exit Function

            End If

            'もしオンラインでないならば、ファイル保存をしている間に通信が切れたということ。
            If ComResume Or fOnline = False Then
                If GLB_CommType = EnumCommType.usewifi Then
                    MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(rm.GetString("CommunicationResumeError"))
                End If
                TcmdStart.Checked = False

                Exit Function
            End If

            '----------------------------------------------------------------------------------------------
            ' The folder is taken with GetDirectoryName, so a path with "/" separators works too.
            Dim fLogDirectory As String() = System.IO.Directory.GetFiles(System.IO.Path.GetDirectoryName(file_name))


            '全ファイル
            Dim DirFNamew As String

            '一番目のカッコ
            Dim Fleftcnt As Integer
            '一番目のカッコ
            Dim fOname As Integer


            'fXけんさく2
            Dim FiletFb As Boolean = False

            Dim fi As Integer

            ' Scans the chosen folder for numbered page files of the same log, named like
            ' base-NNN.mon5, and deletes them so that a new recording starts with no pages left
            ' over from an older one.
            For fi = 0 To fLogDirectory.Length - 1
                Fleftcnt = fLogDirectory(fi).ToUpper.IndexOf(".MON5")

                If Fleftcnt = -1 Then

                Else
                    fOname = fLogDirectory(fi).Length
                    ' For "log-002.mon5", Right(..., 9) is "-002.mon5". Its first character must
                    ' be "-" and the next three must be numeric. The ".MON5" test above matches
                    ' anywhere in the path, but this test uses the literal end of the name.
                    If Strings.Left(Strings.Right(fLogDirectory(fi), 9), 1) = "-" And _
                    IsNumeric(Strings.Left(Strings.Right(fLogDirectory(fi), 8), 3)) Then


                        '選択したファイル名
                        DirFNamew = file_name

                        Dim KugiriFleftcntw As Integer
                        KugiriFleftcntw = DirFNamew.ToUpper.IndexOf(".MON5")
                        ' IndexOf gives -1 when the extension is missing, so this test also passes
                        ' for such a name.
                        If Not KugiriFleftcntw = 0 Then
                            Dim KugiriFonamew As Integer
                            KugiriFonamew = DirFNamew.Length
                            If Strings.Left(Strings.Right(DirFNamew, 9), 1) = "-" And _
                            IsNumeric(Strings.Left(Strings.Right(DirFNamew, 8), 3)) Then
                                ' The length arithmetic reduces to Left(file_name, index - 4). For
                                ' "C:\d\log-002.mon5" (index 12) this keeps "C:\d\log" and adds
                                ' ".mon5", so choosing any page file resolves to the base file.
                                file_name = Strings.Left(file_name, KugiriFonamew - (KugiriFonamew - KugiriFleftcntw + 3 + 1)) + ".mon5"
                                KugiriFleftcntw = file_name.ToUpper.IndexOf(".MON5")
                            End If
                            ' The left side drops "-NNN.mon5" from the folder entry, and the right
                            ' side is the base path without ".mon5". If they are equal, the entry
                            ' is a page of the chosen log.
                            If Strings.Left(fLogDirectory(fi), fOname - (fOname - Fleftcnt + 3 + 1)) = Strings.Left(file_name, KugiriFleftcntw) Then

                                'ファイルが存在する。その状態で上書きをたらsecはい

                                'ファイル選択は一回だけあればかまわん。
                                If FiletFb = False And My.Computer.FileSystem.FileExists(file_name) = False Then

                                    'はい処理をすすめる

                                    ComResume = False


                                    ' The overwrite prompt appears at most once per start, and
                                    ' only when the base file does not exist yet. Because it comes
                                    ' at the first match, Cancel stops before any page is deleted.
                                    If MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_SaveYame_OverWrite").ToString, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                                        TcmdStart.Checked = False
                                        Exit Function
                                    End If


                                    'もしオンラインでないならば、ファイルを選択している間に通信が切れたということ。
                                    If ComResume Or fOnline = False Then
                                        ' Same link check as after the dialog. The Start button is
                                        ' unchecked only if it is still checked.
                                        If GLB_CommType = EnumCommType.usewifi Then
                                            MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                                        Else
                                            MsgBox(rm.GetString("CommunicationResumeError"))
                                        End If
                                        If TcmdStart.Checked = True Then

                                            TcmdStart.Checked = False
                                        End If
                                        Exit Function
                                    End If

                                    ' Marks the prompt as done so that later matching pages are
                                    ' deleted without asking again.
                                    FiletFb = True 'True:処理したFalse:処理していない
                                End If

                                ' Errors from deleting a page are ignored, and that page stays on
                                ' disk.
                                Try

                                    Dim fiN As String
                                    fiN = fLogDirectory(fi)
                                    If System.IO.File.Exists(fiN) Then
                                        'ファイルが存在する場合
                                        System.IO.File.Delete(fiN)
                                    End If
                                Catch ex As Exception
                                End Try

                            End If
                        End If

                    Else

                    End If
                End If

            Next


            ' Page bookkeeping restarts: one file-name slot, page 1, and no completed pages.
            ReDim m_LogFileName(0)

            m_PageCount = 1
            m_SetCount = 0

            '20130822 取込み時にゼロクリアされない
            m_RecPage = 0

            m_Data1Count = 0
            m_Data2Count = 0
            m_Data3Count = 0

            '波形クリア
            ClearPaintNo()

            '開始時間
            m_System_DateTimet = Format(Now, "yyyy/MM/dd HH:mm:ss")

            ' Sample cursors, the waveform and the pin colours are reset before the first sample
            ' is seeded.
            PinReSet()

            ListSetFlg = True
            m_ResetFlg = False
            '初期波形背景作成
            SubPicture1_Refresh()


            ' After GetAmpValue, entries 23 to 25 of GLB_Amplifier are shown in column 1 of the
            ' three pin rows. They are also stored as the first sample of m_HighLow rows 23 to 25.
            GetAmpValue()
            dvgPinData.Rows(0).Cells(1).Value = Glb0.GLB_Amplifier(23).Value
            dvgPinData.Rows(1).Cells(1).Value = Glb0.GLB_Amplifier(24).Value
            dvgPinData.Rows(2).Cells(1).Value = Glb0.GLB_Amplifier(25).Value
            m_HighLow(23, 0).Value = CLng(dvgPinData.Rows(0).Cells(1).Value)
            m_HighLow(24, 0).Value = CLng(dvgPinData.Rows(1).Cells(1).Value)
            m_HighLow(25, 0).Value = CLng(dvgPinData.Rows(2).Cells(1).Value)

            '-------------------
            Dim pinCount As Integer
            ' For each of the three pin rows, the column-0 text becomes a pin number that is kept
            ' in g_GetPin. That pin's current level becomes HorL of the first sample of the
            ' matching channel.
            For pinCount = 0 To 2
                Dim CheckBitNo As Long = 0

                Dim HexString As String = CStr(dvgPinData.Rows(pinCount).Cells(0).Value)
                CheckBitNo = GetHighLowPinNo(HexString)

                'pin履歴を加える20130107
                g_GetPin(pinCount) = CheckBitNo

                Dim LowBinary As String = ""
                Dim LowHexValue As Long = 0
                ' Pin numbers 1 to 8 read register 26, 9 to 16 read register 27, and so on up to
                ' 32. A multiple of 8 stays in the lower register. For example, pin 8 reads
                ' register 26 and pin 9 reads register 27. Pin numbers above 56 read as low.
                Select Case CheckBitNo \ 8
                    Case 0
                        LowHexValue = GLB_Amplifier(26).Value
                    Case 1
                        If CheckBitNo Mod 8 > 0 Then
                            LowHexValue = GLB_Amplifier(27).Value
                        Else
                            LowHexValue = GLB_Amplifier(26).Value
                        End If
                    Case 2
                        If CheckBitNo Mod 8 > 0 Then
                            LowHexValue = GLB_Amplifier(28).Value
                        Else
                            LowHexValue = GLB_Amplifier(27).Value
                        End If
                    Case 3
                        If CheckBitNo Mod 8 > 0 Then
                            LowHexValue = GLB_Amplifier(29).Value
                        Else
                            LowHexValue = GLB_Amplifier(28).Value
                        End If
                    Case 4
                        If CheckBitNo Mod 8 > 0 Then
                            LowHexValue = GLB_Amplifier(30).Value
                        Else
                            LowHexValue = GLB_Amplifier(29).Value
                        End If
                    Case 5
                        If CheckBitNo Mod 8 > 0 Then
                            LowHexValue = GLB_Amplifier(31).Value
                        Else
                            LowHexValue = GLB_Amplifier(30).Value
                        End If
                    Case 6
                        If CheckBitNo Mod 8 > 0 Then
                            LowHexValue = GLB_Amplifier(32).Value
                        Else
                            LowHexValue = GLB_Amplifier(31).Value
                        End If
                    Case 7
                        If CheckBitNo Mod 8 > 0 Then
                            LowHexValue = 0
                        Else
                            LowHexValue = GLB_Amplifier(32).Value
                        End If
                    Case Else
                        LowHexValue = 0
                End Select

                If CheckBitNo = 0 Then
                    LowBinary = "0"
                Else
                    ' The bit index is (pin Mod 8) - 1, and a multiple of 8 maps to bit 7. For
                    ' example, pin 10 reads bit 1 of register 27 and pin 16 reads bit 7 of
                    ' register 27. Pin 0 always reads "0".
                    LowBinary = CStr(IIf((LowHexValue And (1 << IIf((CheckBitNo Mod 8) = 0, 7, (CheckBitNo Mod 8) - 1))) = 0, "0", "1"))
                End If

                Dim HighBinary As Long = 0
                ' The "0" or "1" text is turned into a numeric 0 or 1 for HorL.
                If LowBinary = "1" Then HighBinary = 1
                Select Case pinCount
                    Case 0
                        m_GetData1HighLow(0).HorL = HighBinary
                    Case 1
                        m_GetData2HighLow(0).HorL = HighBinary
                    Case 2
                        m_GetData3HighLow(0).HorL = HighBinary
                End Select

            Next pinCount
            '----------

            dtpTime.Value = m_System_DateTimet


            ' True is returned only after all resets and the three initial pin levels are stored.
            TcmdStart_GO = True
        Catch Ex As Exception
            TcmdStart_GO = False
        End Try

    End Function

    ''' <summary>
    ''' Sets the play and data timers to the selected speed divided by m_ReturnFlg, so a larger
    ''' factor ticks faster. For example, speed 200 with factor 4 gives 50. A factor of 0 keeps the
    ''' plain speed.
    ''' </summary>
    Private Function TcmdRewsind_GO() As Boolean

        TcmdRewsind_GO = False
        Try

            If m_ReturnFlg = 0 Then
                tmrPlaySet.Interval = GetTcmbSpeed()
                tmrGetDate.Interval = GetTcmbSpeed()
            Else
                ' CInt rounds to the nearest integer, so 200 / 3 gives 67.
                tmrPlaySet.Interval = CInt(CDbl(GetTcmbSpeed()) / CDbl(m_ReturnFlg))
                tmrGetDate.Interval = CInt(CDbl(GetTcmbSpeed()) / CDbl(m_ReturnFlg))
            End If

            TcmdRewsind_GO = True
        Catch Ex As Exception
            TcmdRewsind_GO = False
        End Try

    End Function

    '-----------------------------------------------------
    'TcmdPlay_GO
    '引数   :
    '戻り値 :
    '機能説明: データ読み込み
    '
    '備考   :
    '-----------------------------------------------------
    Private Function TcmdPlay_GO(Optional ByVal p_Mode As Integer = 0, Optional ByVal FName As String = "") As Boolean


        ' Mode 0 loads a log and resets playback to its start. The log comes from FName, or from
        ' the dialog when FName is empty. Mode 1 seeks the loaded data to the time in dtpTime. Any
        ' other mode only sets the intervals and returns True.
        TcmdPlay_GO = False

        Try


            tmrPlaySet.Interval = GetTcmbSpeed()
            tmrGetDate.Interval = GetTcmbSpeed()


            ' TimePlayGoNo stays 0 unless mode 0 succeeds, in which case it takes m_TimeNo at the
            ' end.
            TimePlayGoNo = 0

            Select Case p_Mode
                Case 0

                    If FName = "" Then

                        'タイミングによってなる事があるらしい
                        ComResume = False

                        Dim strFileName As String
                        strFileName = "mon"
                        file_name = FIL_SelectFile(strFileName, "read", F_FILTER_MON)
                        If file_name = "" Then
                            TcmdPlay.Checked = False

                            Exit Function
                        End If
                        'もしオンラインでないならば、ファイルを選択している間に通信が切れたということ。
                        If ComResume Then
                            If GLB_CommType = EnumCommType.usewifi Then
                                MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                            Else
                                MsgBox(rm.GetString("CommunicationResumeError"))
                            End If
                            TcmdPlay.Checked = False

                            Exit Function
                        End If
                    Else
                        file_name = FName
                    End If

                    Dim fLogDirectory As String() = System.IO.Directory.GetFiles(System.IO.Path.GetDirectoryName(file_name))

                    '一番目のカッコ
                    If file_name.ToUpper.IndexOf(".MON5") = -1 Then
                        MsgBox(rm.GetString("FrmMonitor_FrmMonitor_FileKindNG").ToString)
                        TcmdPlay.Checked = False
                        Exit Function
                    Else
                        '********** CSV読み込み
                        'パスだけのファイル名
                        fPlay = True
                        ' Keeps the chosen path and clears the cursors, waveform, pins and grid
                        ' values before the file is read.
                        m_ReadInFiles = file_name

                        m_Data1Count = 0
                        m_Data2Count = 0
                        m_Data3Count = 0

                        '波形クリア
                        ClearPaintNo()

                        PinReSet()

                        ListSetFlg = True
                        m_ResetFlg = False

                        SubPicture1_Refresh()
                        dvgPinData.Rows(0).Cells(1).Value = 0
                        dvgPinData.Rows(1).Cells(1).Value = 0
                        dvgPinData.Rows(2).Cells(1).Value = 0
                        Dim MeiString As String = ""
                        ' CSV_MakeArray reads the file. If it fails, the select error is shown. If
                        ' it succeeds, MeiString is compared with GLB_SeriesMei, and a different
                        ' series needs the user's confirmation.
                        If CSV_MakeArray(MeiString) Then

                            If MeiString <> GLB_SeriesMei Then
                                ComResume = False
                                If uty.UTY_Sure(rm.GetString("FrmMonitor_FrmMonitor_FileSeriesNG").ToString, "よろしいですか？") = False Then
                                    TcmdPlay.Checked = False

                                    Exit Function
                                End If
                                'もしオンラインでないならば、ファイルを選択している間に通信が切れたということ。
                                If ComResume Then
                                    If GLB_CommType = EnumCommType.usewifi Then
                                        MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                                    Else
                                        MsgBox(rm.GetString("CommunicationResumeError"))
                                    End If
                                    TcmdPlay.Checked = False

                                    Exit Function
                                End If
                            End If

                            ' A fresh load starts playback at sample 0 with all timers at the
                            ' selected speed.
                            m_TimeNo = 0

                            tmrPlaySet.Interval = GetTcmbSpeed()
                            tmrPinSet.Interval = GetTcmbSpeed()
                            tmrGetDate.Interval = GetTcmbSpeed()

                            ' Each replay buffer is cut to one element with HorL -1. This value
                            ' differs from the 0 and 1 levels this file writes into HorL.
                            RedimDummy("m_SetData1", 0, 0, False)
                            m_SetData1(0).HorL = -1
                            RedimDummy("m_SetData2", 0, 0, False)
                            m_SetData2(0).HorL = -1
                            RedimDummy("m_SetData3", 0, 0, False)
                            m_SetData3(0).HorL = -1

                            ChkMatchFrameType(lblHedAmp.Text, MatchFrameCtrl.Monitor)

                            ' With signal conversion active, the current fPressEnable is saved in
                            ' fzPressEnable and then forced to True. The grids reload only if it
                            ' was False. TcmdStop_GO restores the saved value when playback stops.
                            If GLB_SignalConvCount > 0 Then
                                '変換したアドレスにおいて始めて採用されているときは表示させるためにpressを変更する
                                fzPressEnable = fPressEnable
                                fPressEnable = True
                                If fPressEnable <> fzPressEnable Then
                                    GetGridDIData(RT_PIN)
                                    GetGridAIData(RT_PIN)
                                    GetGridDOData(RT_PIN)
                                    GetGridPinData(RT_PIN, False)
                                End If
                            End If
                        Else
                            MsgBox(rm.GetString("FrmMonitor_FrmMonitor_SelectErr").ToString)
                            TcmdPlay.Checked = False
                            Exit Function
                        End If

                    End If



                Case 1  'グラフ時間選択での再生
                    'まず探してみまースタート地点
                    m_TimeNo = -1
                    ' A linear search finds the first sample at or after the chosen time, and all
                    ' three channel cursors start there. For samples at 10:00:00, 10:00:01 and
                    ' 10:00:02 and a chosen time of 10:00:01.5, the index is 2.
                    For Count As Long = 0 To GetDummyArrayLength("m_GetData1HighLow") - 1
                        If m_GetData1HighLow(Count).Time >= CDate(dtpTime.Text) Then
                            m_Data1Count = Count
                            m_Data2Count = m_Data1Count
                            m_Data3Count = m_Data1Count

                            m_TimeNo = Count

                            Exit For
                        End If
                    Next

                    If m_TimeNo = -1 And _
                    m_GetData1HighLow(0).Time > CDate(dtpTime.Text) Then
                        m_TimeNo = 0
                    End If

                    ' A value of -1 means the chosen time is later than every sample.
                    If m_TimeNo = -1 Then
                        MsgBox(rm.GetString("FrmMonitor_FrmMonitor_SelectErr").ToString)
                        TcmdPlay.Checked = False

                        Exit Function
                    End If

                    '波形クリア
                    ClearPaintNo()

                    ListSetFlg = True
                    m_ResetFlg = False
                    'システムモニター用に波形背景作成
                    SubPicture1_Refresh()

                    dvgPinData.Rows(0).Cells(1).Value = 0
                    dvgPinData.Rows(1).Cells(1).Value = 0
                    dvgPinData.Rows(2).Cells(1).Value = 0

                    ' Fills the replay buffers with the samples before the seek point.
                    SetRePlayData()

            End Select

            '再生ボタン押した時に通常モードであった場合、ファイル読み込みを行うのでその時にTimePlayGoNoに値を設定する
            If p_Mode = 0 Then
                ' After a successful load, m_TimeNo is 0, so playback restarts from the first
                ' sample.
                TimePlayGoNo = m_TimeNo
            End If

            TcmdPlay_GO = True
        Catch Ex As Exception

            TcmdPlay_GO = False
        End Try

    End Function


    ''' <summary>
    ''' Copies samples 0 to m_TimeNo - 1 of each channel into m_SetData1 to m_SetData3, so the part
    ''' before the seek point is already in place. A value of 0 copies nothing. The buffers are not
    ''' resized here, so they must already hold m_TimeNo entries, or the index error reaches
    ''' TcmdPlay_GO's handler.
    ''' </summary>
    Private Sub SetRePlayData()

        For Count As Long = 0 To m_TimeNo - 1

            m_SetData1(Count) = m_GetData1HighLow(Count)
            m_SetData2(Count) = m_GetData2HighLow(Count)
            m_SetData3(Count) = m_GetData3HighLow(Count)
        Next

    End Sub

    ''' <summary>
    ''' Same as the rewind speed, but divided by m_AdvanceFlg: speed 300 with factor 2 gives 150,
    ''' and 0 keeps the plain speed.
    ''' </summary>
    Private Function TcmdForward_GO() As Boolean

        TcmdForward_GO = False
        Try

            If m_AdvanceFlg = 0 Then
                tmrPlaySet.Interval = GetTcmbSpeed()
                tmrGetDate.Interval = GetTcmbSpeed()
            Else
                tmrPlaySet.Interval = CInt(CDbl(GetTcmbSpeed()) / CDbl(m_AdvanceFlg))
                tmrGetDate.Interval = CInt(CDbl(GetTcmbSpeed()) / CDbl(m_AdvanceFlg))
            End If


            TcmdForward_GO = True
        Catch Ex As Exception
            TcmdForward_GO = False
        End Try

    End Function


    ''' <summary>
    ''' TcmdMode.Text selects the branch: log writing closes pages and saves; the monitor-stop and
    ''' output-stop labels skip to the common reset; any other label ends playback. Every branch
    ''' that does not exit early then clears cursors, waveform and pins.
    ''' </summary>
    Private Function TcmdStop_GO() As Boolean

        TcmdStop_GO = False
        Try

            If TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_LogWrite").ToString Then
                tmrPinSet.Enabled = False

                Dim s As String = file_name


                ' In log mode, the first call only disables tmrPinSet, sets m_EndLogWrite and
                ' returns True. The page roll-over and save run on a later call, once the flag is
                ' already set.
                If m_EndLogWrite = False Then
                    m_EndLogWrite = True
                    TcmdStop_GO = True
                    Exit Function

                End If

                Dim SaveFlg As Boolean
                SaveFlg = False

                ' A full page rolls over. The sample at index m_MaxPageCount of each channel, its
                ' 57 m_HighLow rows and its encoder value are kept as the only element, so the
                ' next page continues from the last known state.
                If m_Data1Count >= m_MaxPageCount Then

                    SaveFlg = True

                    'ファイルを変える前のデータの終端にリセットの表示があった時、
                    'Trueが返ってくるまでの間に追加される表示があると、その分抜ける。
                    'そこで、ファイルを新規作成する時は、リセットをしてからとすることで、
                    'リセットがファイルデータの最初に来ることが確実となる。
                    m_ResetFlg = False
                    '最後のデータを取得
                    Dim TemHighLowData As GridHighLow
                    Dim TemHighLowData2 As GridHighLow
                    Dim TemHighLowData3 As GridHighLow

                    Dim TemHighLowData_High(56) As INAmplifier
                    Dim TemHighLowData_Low As Short

                    Dim Loop1 As Short

                    '最後のデータを取得
                    TemHighLowData = m_GetData1HighLow(m_MaxPageCount)
                    TemHighLowData2 = m_GetData2HighLow(m_MaxPageCount)
                    TemHighLowData3 = m_GetData3HighLow(m_MaxPageCount)

                    For Loop1 = 0 To 56

                        TemHighLowData_High(Loop1) = m_HighLow(Loop1, m_MaxPageCount)
                    Next

                    TemHighLowData_Low = m_GetAbsoluteEncoder(m_MaxPageCount)

                    '要素数を１にしておく
                    RedimDummy("m_GetData1HighLow", 0, 0, False)

                    m_GetData1HighLow(0) = TemHighLowData
                    RedimDummy("m_GetData2HighLow", 0, 0, False)
                    m_GetData2HighLow(0) = TemHighLowData2
                    RedimDummy("m_GetData3HighLow", 0, 0, False)
                    m_GetData3HighLow(0) = TemHighLowData3

                    RedimDummy("m_HighLow", 56, 0, False)
                    For Loop1 = 0 To 56
                        m_HighLow(Loop1, 0) = TemHighLowData_High(Loop1)
                    Next

                    RedimDummy("m_GetAbsoluteEncoder", 0, 0, False)
                    m_GetAbsoluteEncoder(0) = TemHighLowData_Low

                    ' The _ForPut copies roll over in the same way, but only while the Start
                    ' button is checked.
                    If TcmdStart.Checked = True Then

                        '要素数を１にしておく
                        Dim TemHighLowData_ForPut As GridHighLow
                        Dim TemHighLowData2_ForPut As GridHighLow
                        Dim TemHighLowData3_ForPut As GridHighLow

                        '最後のデータを取得
                        TemHighLowData_ForPut = m_GetData1HighLow_ForPut(m_MaxPageCount)
                        TemHighLowData2_ForPut = m_GetData2HighLow_ForPut(m_MaxPageCount)
                        TemHighLowData3_ForPut = m_GetData3HighLow_ForPut(m_MaxPageCount)
                        RedimDummy("m_GetData1HighLow_ForPut", 0, 0, False)
                        m_GetData1HighLow_ForPut(0) = TemHighLowData_ForPut
                        RedimDummy("m_GetData2HighLow_ForPut", 0, 0, False)
                        m_GetData2HighLow_ForPut(0) = TemHighLowData2_ForPut
                        RedimDummy("m_GetData3HighLow_ForPut", 0, 0, False)
                        m_GetData3HighLow_ForPut(0) = TemHighLowData3_ForPut
                    End If

                    m_Data1Count = 0
                    m_Data2Count = 0
                    m_Data3Count = 0

                    '波形クリア
                    ClearPaintNo()
                    SubPicture1_Refresh()
                    StopFlg = False

                    ' m_RecPage counts pages closed by roll-over and feeds the EndPage calculation
                    ' below.
                    m_RecPage += 1
                End If

                ' Splitting on "." and rejoining all parts but the last drops only the extension,
                ' so dots in folder names are kept.
                Dim tm() As String = Split(s, ".")

                ' EndPage is m_RecPage plus the pages needed for the remaining samples, rounded
                ' up. After a roll-over, m_RecPage 1 with one sample and m_MaxPageCount 1000 gives
                ' 1 + 0 + 1 = 2.
                Dim EndPage As Integer = m_RecPage + GetDummyArrayLength("m_GetData1HighLow") \ m_MaxPageCount

                If GetDummyArrayLength("m_GetData1HighLow") Mod m_MaxPageCount > 0 Then
                    EndPage += 1
                End If

                ' The name list only grows, and Preserve keeps names already built.
                If m_LogFileName.Length < EndPage Then
                    ReDim Preserve m_LogFileName(EndPage - 1)
                End If

                Dim Loop2 As Integer
                Dim Loop3 As Long
                ' Page 1 is named base.mon5 and every later page is base-NNN.mon5. For example,
                ' page 2 of "C:\d\log.mon5" is "C:\d\log-002.mon5", which is the pattern
                ' TcmdStart_GO deletes.
                For Loop2 = m_PageCount To EndPage
                    m_LogFileName(Loop2 - 1) = ""
                    For Loop3 = 0 To tm.Length - 2
                        If Loop3 > 0 Then
                            m_LogFileName(Loop2 - 1) += "."
                        End If
                        m_LogFileName(Loop2 - 1) += tm(Loop3)
                    Next
                    If Loop2 = 1 Then
                        m_LogFileName(Loop2 - 1) += ".mon5"
                    Else
                        m_LogFileName(Loop2 - 1) += "-" & CStr(Loop2).PadLeft(3, "0"c) & ".mon5"
                    End If
                Next

                If SaveFlg Then

                    Dim Loop1 As Integer

                    ' Creates or empties each page file from m_PageCount to EndPage. If UTY_ErrBox
                    ' returns nonzero, the function ends and returns False; otherwise the next
                    ' page is tried.
                    For Loop1 = m_PageCount To EndPage
                        Try
                            System.IO.File.Create(m_LogFileName(Loop1 - 1)).Close()
                        Catch ex As Exception
                            If uty.UTY_ErrBox(rm.GetString("FrmMonitor_FrmMonitor_SaveDataFileModel_Write").ToString) <> 0 Then
                                Exit Function
                            End If
                        End Try


                    Next
                    ' m_NewOrAdd is 0 when page files were just created and m_PageCount has
                    ' advanced, and 1 otherwise. With m_PageCount 1 and EndPage 2, both files are
                    ' created and pages 2 to 2 are saved.
                    m_NewOrAdd = 0
                    m_PageCount += 1

                Else

                    m_NewOrAdd = 1

                End If


                SaveDataFileModel("Data", m_PageCount, EndPage, True)

            ElseIf Not TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_MonitorStop").ToString _
            AndAlso Not TcmdMode.Text = rm.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPutStop").ToString Then
                ' LOG用のツールバーだけにする(停止)
                tmrPlaySet.Enabled = False
                ' Ending playback stops the play timer, sets the speed back to the monitor index,
                ' resets and disables the time bar, and resets the start time.
                TcmbSpeed.SelectedIndex = m_MonitorSpdIndex
                ScrTime.Value = 0
                ScrTime.Enabled = False

                '開始時間
                m_System_DateTimet = Format(Now, "yyyy/MM/dd HH:mm:ss")

                dtpTime.Value = m_System_DateTimet


                fPlay = False

                CheckExtMonitor()


                ' Restores the value that TcmdPlay_GO saved before forcing press display on.
                fPressEnable = fzPressEnable

                ' The grids reload for the current RT_PIN mode. GetGridPinData gets True as its
                ' second argument here and False when playback starts.
                If RT_PIN Then
                    GetGridDIData(True)
                    GetGridAIData(True)
                    GetGridDOData(True)
                    GetGridPinData(True, True)
                Else
                    GetGridDIData(False)
                    GetGridAIData(False)
                    GetGridDOData(False)
                    GetGridPinData(False, True)
                End If

            End If

            ' When m_RePlayStartFlg is set, each channel array is resized to its replay buffer's
            ' length and refilled from it.
            If m_RePlayStartFlg = True Then
                RedimDummy("m_GetData1HighLow", GetDummyArrayLength("m_SetData1") - 1, 0, False)
                For Count As Long = 0 To GetDummyArrayLength("m_SetData1") - 1
                    m_GetData1HighLow(Count) = m_SetData1(Count)
                Next

                RedimDummy("m_GetData2HighLow", GetDummyArrayLength("m_SetData2") - 1, 0, False)
                For Count As Long = 0 To GetDummyArrayLength("m_SetData2") - 1
                    m_GetData2HighLow(Count) = m_SetData2(Count)
                Next

                RedimDummy("m_GetData3HighLow", GetDummyArrayLength("m_SetData3") - 1, 0, False)
                For Count As Long = 0 To GetDummyArrayLength("m_SetData3") - 1
                    m_GetData3HighLow(Count) = m_SetData3(Count)
                Next
            End If

            ' Common reset for all three modes: cursors, waveform, pin colours and grid values go
            ' back to their starting state.
            m_Data1Count = 0
            m_Data2Count = 0
            m_Data3Count = 0

            '波形クリア
            ClearPaintNo()

            '停止ボタンを押した時に色をすべて消す
            PinReSet()

            ListSetFlg = True
            m_ResetFlg = False
            '初期波形背景作成
            SubPicture1_Refresh()

            dvgPinData.Rows(0).Cells(1).Value = 0
            dvgPinData.Rows(1).Cells(1).Value = 0
            dvgPinData.Rows(2).Cells(1).Value = 0

            ' True is also returned by the first log-mode call above, which exits before reaching
            ' this point.
            TcmdStop_GO = True
        Catch Ex As Exception
            TcmdStop_GO = False
        End Try

    End Function

End Class
End Namespace
