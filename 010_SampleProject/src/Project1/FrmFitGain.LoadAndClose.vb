' Implements the fit-gain wizard form's setup, shutdown and parameter restore. Load builds the
' control arrays, the help link and the timers, and Shown then snapshots the parameters the wizard
' may change. On closing, EndCheck_FitGain decides whether the form may close, and
' FitGainParameter_Update writes the snapshot or the chosen values back through CngPmtVal. That
' write goes to the device when a port is open and to local data otherwise. The parameter order
' built in InitParameter must match the order FitGainParameter_Update walks, because the two are
' paired by position.
#Region "Imports"
Imports Project1.FG

#End Region

Namespace Project1
Partial Friend Class FrmFitGain
    Inherits System.Windows.Forms.Form

#Region "変数定義"

    ''' <summary>
    ''' Setting the value clamps it to txtGousei_Minimum..txtGousei_Maximum; with a range of 0 to
    ''' 31, assigning 40 stores 31 and assigning -3 stores 0.
    ''' </summary>
    Private Property txtGousei_Value As Integer
        Get
            Return m_txtGousei_Value
        End Get
        Set(value As Integer)
            If value > txtGousei_Maximum Then
                m_txtGousei_Value = txtGousei_Maximum
            Else
                If value < txtGousei_Minimum Then
                    m_txtGousei_Value = txtGousei_Minimum
                Else
                    m_txtGousei_Value = value
                End If
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Groups the designer's per-step controls into arrays so other code can reach step N or Step4
    ''' row N by index 0 to 3.
    ''' </summary>
    Private Sub InitControl()

        ' Flow制御用オブジェクトの初期化().
        picArrow = New PictureBox() {PicArrow1, PicArrow2, PicArrow3, PicArrow4}
        lblFlow = New Label() {lblFlow1, lblFlow2, lblFlow3, lblFlow4}
        pnlStep = New Panel() {pnlStep1, pnlStep2, pnlStep3, pnlStep4}

        ' Step4ボタン用オブジェクトの初期化().
        pnlStep4_index = New Panel() {PnlStep4_Index1, PnlStep4_Index2, PnlStep4_Index3, PnlStep4_Index4}
        cobStep4_Index = New ComboBox() {cobStep4_Index1, cobStep4_Index2, cobStep4_Index3, cobStep4_Index4}
        cobStep4_Ext = New ComboBox() {cobStep4_Ext1, cobStep4_Ext2, cobStep4_Ext3, cobStep4_Ext4}
        cobStep4_Sort = New ComboBox() {cobStep4_Sort1, cobStep4_Sort2, cobStep4_Sort3, cobStep4_Sort4}
        nudStep4_LimVal = New NumericUpDown() {nudStep4_LimVal1, nudStep4_LimVal2, nudStep4_LimVal3, nudStep4_LimVal4}
        cobStep4_LimCond = New ComboBox() {cobStep4_LimCond1, cobStep4_LimCond2, cobStep4_LimCond3, cobStep4_LimCond4}

    End Sub

    ''' <summary>
    ''' Default indexed property: looks up the user-data slot named by the Step1 entry for kind and
    ''' returns -1 if any part of the lookup throws.
    ''' </summary>
    Default Friend ReadOnly Property FGValue(ByVal kind As Step1) As Integer
        Get
            Try
                Return GLB_user_data(GLB_FitGainStep1(kind).assortment, GLB_FitGainStep1(kind).no)
            Catch ex As Exception
                Return -1
            End Try
        End Get
    End Property

#Region "マップサイズ"
    ''' <summary>
    ''' Converts a rigidity value to a map column by offsetting from Step1 entry 3's minimum; with
    ''' min 1, rigidity 5 gives column 4. Returns -1 if the lookup throws.
    ''' </summary>
    Private Function GetMapIndex_Col(rigidity As Integer) As Integer
        Try
            Return (rigidity - GLB_FitGainStep1(3).min)
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Inverse of GetMapIndex_Col: with min 1, column 4 gives rigidity 5.
    ''' </summary>
    Private Function GetMapRigidity(columnIndex As Integer) As Integer
        Try
            Return (columnIndex + GLB_FitGainStep1(3).min)
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Same offset scheme as the column mapping, but uses Step1 entry 4's minimum for the mode
    ''' axis.
    ''' </summary>
    Private Function GetMapIndex_Row(mode As Integer) As Integer
        Try
            Return (mode - GLB_FitGainStep1(4).min)
        Catch ex As Exception
            Return -1
        End Try
    End Function

    Private Function GetMapMode(rowindex As Integer) As Integer
        Try
            Return (rowindex + GLB_FitGainStep1(4).min)
        Catch ex As Exception
            Return -1
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Applies the limit range of the given realtime auto-tuning command format entry to nud. The
    ''' control adjusts Value itself if it falls outside the new range, so Tag is then re-synced to
    ''' the possibly moved Value. Any exception is ignored, which leaves whatever was assigned
    ''' before it.
    ''' </summary>
    Private Sub GetLimMinAndMax(index As Integer, ByRef nud As NumericUpDown)
        Try
            nud.Minimum = GLB_RealtimeAutoTuningCommandFormat(index).LimitFrom
            nud.Maximum = GLB_RealtimeAutoTuningCommandFormat(index).LimitTo

            If nud.Value <> CDec(nud.Tag) Then
                nud.Tag = nud.Value
            End If
        Catch ex As Exception

        End Try

    End Sub

#Region "イベントハンドラ"
    Private Sub FrmFitGain_Load(eventSender As System.Object, eventArgs As System.EventArgs) Handles MyBase.Load
        ' The main toolbar stays disabled until FrmFitGain_Shown has finished reading parameters.
        My.Forms.Panaterm.ToolStrip1.Enabled = False

        ' StopFlg stays True through Load and is cleared only at the end of Shown.
        ErrorClose = False
        LoadFlg = True
        StopFlg = True

        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Icon = rm.GetObject("IcoWELVAREX")

        '20200708 AddHandler追加
        'メニュー項目使用时と、メニュー項目使用中でない旨、接続状态を調べておく
        AddHandler MnuHoZon.DropDown.Opening, AddressOf DropDown_Opening
        ' The same handler serves both menu drop-downs.
        AddHandler MnuTenSou.DropDown.Opening, AddressOf DropDown_Opening
        AddHandler My.Forms.Panaterm.MnuFil.DropDownOpening, AddressOf MnuFil_Click

        ' The help PDF path is prefixed with the language folder from resources. Help is turned
        ' off when that file is absent, so F1 never points to a missing file.
        Dim fn_def As String = ("help\" & rm.GetString("defFileLanguage").ToString) & "FitGain.pdf"
        Dim fn As String = uty.UTY_AppFullPath(fn_def)
        If System.IO.File.Exists(fn) Then
            HelpProvider1.HelpNamespace = fn
            HelpProvider1.SetShowHelp(Me, True)
        Else
            HelpProvider1.HelpNamespace = ""
            HelpProvider1.SetShowHelp(Me, False)
        End If
        ' オンライン
        fOnline = (com.PTM <> 0)

        If AutoScrolEnable(Me.Name, Me.GetType) = True Then
            Me.AutoScroll = True
        End If

        ' The control arrays are built before InitFitGain and before the timers start.
        InitControl()

        InitFitGain()

        ' タイマ初期設定
        With Me.Timer1
            ' Tag is used as a per-timer busy flag and starts False.
            .Tag = False        ' 処理中フラグ
            .Interval = GLB_AutoTuningCommandInterval
            .Enabled = True
        End With

        With Me.Timer2
            .Tag = False        ' 処理中フラグ
            .Interval = GLB_AutoTuningCommandInterval
            .Enabled = True
        End With

        MenuScreen.Dispose()

    End Sub

    Private Sub FrmFitGain_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' Runs after the form is visible; InitParameter records each parameter's current value
        ' before the wizard changes anything.
        InitForcedChange()
        InitParameter()

        StopFlg = False
        My.Forms.Panaterm.ToolStrip1.Enabled = True

    End Sub

    ''' <summary>
    ''' Sets parameter (IX, IY) to V unless its attributes forbid it. The parameter number is IX *
    ''' 256 + IY, so IX 2 and IY 5 give 517. When a port is open, the current value is first read
    ''' from the device, and oV is ignored. Offline, oV is taken as the current value and only local
    ''' data changes.
    ''' </summary>
    Private Sub CngPmtVal(ByVal IX As Integer, ByVal IY As Integer, ByRef V As Double, ByRef oV As Double)

        Dim nPmtNo As Integer = IX * 256 + IY
        If GLB_Port <> 0 Then
            ' Attribute bit 8 picks the system-parameter read instead of the ordinary one.
            If PMT_ChkAtr(nPmtNo, 8) Then
                MSDZ_RecvOneSysPara(nPmtNo)
            Else
                MSDZ_RecvOnePara(nPmtNo)
            End If
        Else
            GLB_user_data(IX, IY) = oV
        End If

        ' Writing happens only when the value really differs and none of attribute bits 128, 256
        ' or 8 is set.
        If GLB_user_data(IX, IY) <> V Then
            Dim oval As Integer = GLB_user_data(IX, IY)
            If PMT_ChkAtr(nPmtNo, 128) = False And PMT_ChkAtr(nPmtNo, 256) = False AndAlso PMT_ChkAtr(nPmtNo, 8) = False Then
                GLB_user_data(IX, IY) = V
                If GLB_Port <> 0 Then
                    Dim msg As String = rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting").ToString
                    working(msg, True)
                    msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString
                    If msd_check(True, msg) Then
                        ' On success the value is read back so local data matches the device. On a
                        ' failed send, or a failed msd_check, the previous value oval is restored.
                        If MSDZ_SendOnePara(nPmtNo) Then
                            msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading").ToString
                            working(msg, True)
                            MSDZ_RecvOnePara(nPmtNo)
                            msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Change").ToString
                            working(msg, False)
                        Else
                            GLB_user_data(IX, IY) = oval
                            msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString
                            working(msg, False)
                        End If
                    Else
                        GLB_user_data(IX, IY) = oval
                        msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString
                        working(msg, False)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the list of parameters to snapshot: every ED-kind fit-gain parameter, in table order,
    ''' followed by Step1 entries 3 and 7. Only ED entries add a default to vallist.
    ''' </summary>
    Private Sub InitParameter()

        Dim inc As Integer
        Dim formatline As New List(Of Para)
        Dim format As New Para
        Dim vallist As New List(Of Integer)
        Dim initlist As New inipara
        '初期パラメータ変更
        For inc = 0 To GLB_FitGainParameterCount - 1
            With GLB_FitGainParameter(inc)
                If .Kind = "ED" Then
                    format.assortment = .assortment
                    format.no = .no
                    formatline.Add(format)

                    vallist.Add(.def)
                End If
            End With
        Next
        With GLB_FitGainStep1(3)
            format.assortment = .assortment
            format.no = .no
            formatline.Add(format)
        End With
        With GLB_FitGainStep1(7)
            format.assortment = .assortment
            format.no = .no
            formatline.Add(format)
        End With
        ' Online, the listed parameters are first refreshed from the device so the snapshot
        ' reflects the drive.
        If fOnline Then
            'READ EEPROM
            MSDA_cmd.MSDA_RecvUserPara(formatline.ToArray, True)
            pmt_Renamed.PMT_SetUserUse(formatline.ToArray, True)
        End If

        ' Each snapshot pairs the current value (old) with the table default (init), index-aligned
        ' with the ED entries. FitGainParameter_Update relies on this alignment through its
        ' indexhold counter.
        m_InitParaValue = New List(Of inipara)
        For inc = 0 To vallist.Count - 1
            initlist.old = GLB_user_data(formatline(inc).assortment, formatline(inc).no)

            initlist.init = vallist(inc)
            m_InitParaValue.Add(initlist)

        Next

        txtGousei_Minimum = GLB_FitGainStep1(3).min
        txtGousei_Maximum = GLB_FitGainStep1(3).max
        ' After the loop, inc equals vallist.Count, which is the position of the Step1 entry 3
        ' item appended after the ED items. With 3 ED entries, formatline(3) is that entry.
        txtGousei_Value = GLB_user_data(formatline(inc).assortment, formatline(inc).no)


    End Sub
    ''' <summary>
    ''' Online only: reads all gain-tuning parameters plus every fit-gain parameter flagged recv
    ''' from the device in one request.
    ''' </summary>
    Private Sub RecvParameter()

        If fOnline Then
            Dim formatline As New List(Of Para)
            Dim format As New Para
            For inc As Integer = 0 To GLB_GainTuningParameter.Length - 1
                format.assortment = GLB_GainTuningParameter(inc).Assortment
                format.no = GLB_GainTuningParameter(inc).No
                formatline.Add(format)
            Next

            For inc As Integer = 0 To GLB_FitGainParameter.Length - 1
                If GLB_FitGainParameter(inc).recv = True Then
                    format.assortment = GLB_FitGainParameter(inc).assortment
                    format.no = GLB_FitGainParameter(inc).no
                    formatline.Add(format)
                End If
            Next

            'READ EEPROM
            MSDA_cmd.MSDA_RecvUserPara(formatline.ToArray, True)
            pmt_Renamed.PMT_SetUserUse(formatline.ToArray, True)
        End If
    End Sub
    ''' <summary>
    ''' Shows msg in the main form's status bar, with a wait cursor while SW is True and the default
    ''' cursor otherwise.
    ''' </summary>
    Private Sub working(ByRef msg As String, ByRef SW As Boolean)

        My.Forms.Panaterm.UpdStat(msg)
        If SW = True Then
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Else
            Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Closing is cancelled when the pre-check refuses. Otherwise the wizard's parameters are
    ''' restored or kept before the form goes.
    ''' </summary>
    Private Sub FrmFitGain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If EndCheck_FitGain() = False Then
            e.Cancel = True
        Else
            FitGainParameter_Update()
        End If
    End Sub

    ''' <summary>
    ''' 終了前事前チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function EndCheck_FitGain() As Boolean
        ' Returns True by default, so closing from Step1 or no step goes ahead without asking. Any
        ' exception returns False and keeps the form open.
        EndCheck_FitGain = True

        Try
            Select Case m_StatusStep
                Case StatusStep.Step2, StatusStep.Step3
                    '選択のキャンセル
                    If uty.UTY_Sure(rm.GetString("FrmFitGain_Close_Kakunin"), "よろしいですか？") = False Or m_StatusStep = StatusStep.None Then
                        EndCheck_FitGain = False
                    End If

                Case StatusStep.Step4
                    '選択のキャンセル
                    If BtnStep4_Send.Enabled = True Then
                        Step4_Send_Click_Sub(True)
                    End If

                    If m_StatusStep = StatusStep.None Then
                        EndCheck_FitGain = False
                    Else

                        Me.FrmFitGainEnd = New FrmFitGainEnd
                        Dim value As String
                        value = Me.FrmFitGainEnd.Exec
                        Me.FrmFitGainEnd.Dispose()
                        Me.FrmFitGainEnd = Nothing

                        Select Case value
                            Case "exit"
                                If m_StatusStep = StatusStep.None Then
                                    EndCheck_FitGain = False
                                Else
                                    EndCheck_FitGain = True
                                End If
                            ' "gadj" sets GLB_FromWizardFlg, which FrmFitGain_FormClosed checks
                            ' after the form closes.
                            Case "gadj"
                                If m_StatusStep = StatusStep.None Then
                                    EndCheck_FitGain = False
                                Else
                                    GLB_FromWizardFlg = True
                                    EndCheck_FitGain = True
                                End If
                            ' "step1" restarts the wizard in place: it writes back and saves
                            ' parameters, takes a new snapshot, clears the flags, charts and
                            ' buttons, and returns False so the form stays open.
                            Case "step1"

                                FitGainParameter_Update()
                                EEP_Write()
                                InitParameter()
                                Step3EndFlg = False
                                RgUnderFlg = False
                                CmdFitGain.Checked = False      'ゲイン調整中判定無し
                                CmdRetry.Checked = False
                                CmdRetryAll.Checked = False
                                ClrChartSeriesData(ChartNo.Rigidity)
                                ClrChartSeriesData(ChartNo.Mode)
                                InitRigidityAndMode()
                                Disp_Button(StatusStep.Step1)
                                EndCheck_FitGain = False
                            Case Else
                                EndCheck_FitGain = False
                        End Select
                    End If
            End Select

        Catch ex As Exception
            EndCheck_FitGain = False
        End Try

    End Function

    ''' <summary>
    ''' Does nothing when no step is active. Otherwise each ED parameter goes to its default (Step4
    ''' with Next enabled) or to its snapshot value, each RS parameter goes to txtGousei_Value, and
    ''' forced-change parameters go back to their saved values. RecvParameter then re-reads the
    ''' device.
    ''' </summary>
    Private Sub FitGainParameter_Update()

        If m_StatusStep <> StatusStep.None Then

            Dim initialvalue As Integer
            Dim nowvalue As Integer
            Dim indexhold As Integer = 0

            For inc As Integer = 0 To GLB_FitGainParameterCount - 1
                With GLB_FitGainParameter(inc)
                    If .Kind = "ED" Then

                        '写值
                        nowvalue = GLB_user_data(.assortment, .no)

                        '初期値変更
                        If m_StatusStep = StatusStep.Step4 AndAlso BtnStepNext.Enabled = True Then
                            initialvalue = m_InitParaValue(indexhold).init
                        Else
                            initialvalue = m_InitParaValue(indexhold).old
                        End If

                        CngPmtVal(.assortment, .no, initialvalue, nowvalue)
                        ' indexhold counts only ED entries, which matches the order
                        ' m_InitParaValue was filled in.
                        indexhold += 1

                    ElseIf .Kind = "RS" Then
                        nowvalue = GLB_user_data(.assortment, .no)

                        CngPmtVal(.assortment, .no, txtGousei_Value, nowvalue)

                    End If
                End With
            Next

            If GLB_FitGainForcedChangeCount > 0 Then
                '-----------------------------------------
                '初期パラメータ変更
                '-----------------------------------------
                For inc As Integer = 0 To GLB_FitGainForcedChangeCount - 1
                    With GLB_FitGainForcedChange(inc)
                        ' The loop stops early when fewer forced-change values were saved than
                        ' GLB_FitGainForcedChangeCount.
                        If m_InitFocedChange.Count - 1 < inc Then Exit For

                        initialvalue = CInt(m_InitFocedChange(inc))
                        CngPmtVal(.assortment, .no, initialvalue, GLB_user_data(.assortment, .no))
                    End With
                Next
            End If

            RecvParameter()
        End If

    End Sub

    ''' <summary>
    ''' After msd_check succeeds, runs the EEPROM write through FrmEEP with the user-area command
    ''' string.
    ''' </summary>
    Private Sub EEP_Write()

        Dim SW As Boolean
        Dim msg As String

        SW = True
        msg = rm.GetString("WritingEEPROM").ToString
        If msd_check(SW, msg) Then
            Dim EEP As New FrmEEP
            msg = "/USER/暗黙的に書込"
            Call EEP.Exec(msg, False)
            EEP.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Timers are stopped first, so no tick runs against a closing form.
    ''' </summary>
    Private Sub FrmFitGain_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call UTY_Log("FrmFitGainUnload-S", 1)

        'タイマー終了
        If Timer1.Enabled Then Timer1.Enabled = False
        If Timer2.Enabled Then Timer2.Enabled = False
        If TimReDisp.Enabled Then TimReDisp.Enabled = False

        Dim EEP As New FrmEEP
        ' Parameters are written to EEPROM on close only when GLB_ParaSync is set.
        If GLB_ParaSync Then
            Call EEP.Exec("/USER/暗黙的に書込", False)
        End If
        EEP.Dispose()
        Me.Visible = False
        ' Set by the "gadj" choice in EndCheck_FitGain: this opens the main form's display through
        ' its own menu handler.
        If GLB_FromWizardFlg Then
            My.Forms.Panaterm.MnuHyouji_Click(My.Forms.Panaterm.ToolStripButton5, Nothing)
        End If
        Call UTY_Log("FrmFitGainUnload-E", 1)
        Exit Sub

    End Sub

#End Region

End Class
End Namespace
