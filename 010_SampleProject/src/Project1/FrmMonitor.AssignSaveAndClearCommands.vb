' Saves the monitor selection to a comma-separated settings file and handles the monitor form's
' reset toggle, multi-rotation clear, warning clear and Z-phase shift buttons. Saving runs in a
' fixed order: FIL_OpenCsv overwrites the file and writes a comment preamble, FIL_HeaderCsv writes
' the block header, FIL_PutCsv and PutMonDATA write the data rows, and FIL_CloseCsv is called
' first to end the block and then to finish the file. The command handlers share StopFlg to refuse
' a second command while one runs. After each confirmation dialog they check ComResume and drop
' the command if communication was resumed meanwhile. GetAmpliferScalingValue and
' GetExtAmpliferScalingValue turn raw amplifier readings, less any reset baseline, into the values
' shown in the grid.
Imports System.Globalization
Imports System.Threading
Imports Lorvolin.Serialcom
Imports System.Text

Namespace Project1
Partial Friend Class FrmMonitor
    Inherits System.Windows.Forms.Form

    '（モニタ設定ファイルロードフラグ)

    Public Function FIL_SaveAssignDataFile(ByRef p_FName As String _
                                 , ByRef p_DispName As String _
                                 , ByRef p_EncordChange As Boolean _
                                            ) As Boolean
        '******************************************************************************
        '機能説明　：パラメータファイル出力
        '引数　　　：p_FName    -> 出力先ファイル名
        '　　　　　：p_DispName -> 出力種別名称
        '　　　　　：p_EncordChange
        '戻り値　　：True       -> 正常
        '　　　　　：False      -> 異常
        '******************************************************************************

        Dim sw As StreamWriterEx = Nothing
        ' The name gets an ini folder prefix and the .moc5 extension, so "Mon" becomes
        ' ini\Mon.moc5. UTY_AppDataFullPath turns that into the path that is written.
        Dim strFile As String = "ini\" & p_FName & ".moc5"
        Dim strFullPath As String = uty.UTY_AppDataFullPath(strFile).ToString
        Dim strErr As String

        ' The result starts as False, so every early Exit Function reports failure.
        FIL_SaveAssignDataFile = False

        Try

            '*** ファイルオープン ***
            '通常ファイルオープン
            sw = FIL_OpenCsv(strFullPath, p_DispName, 13)

            'ファイルオープン失敗
            strErr = rm.GetString("CSVFIL_CSVFIL_Assign_SaveData_Open").ToString()
            ' When UTY_ErrBox returns True the save stops here and the function still returns
            ' False.
            If uty.UTY_ErrBox(strErr) Then
                Exit Function
            End If

            ' The wait cursor stays on while writing. The Finally block restores the default
            ' cursor on every exit path.
            Cursor.Current = Cursors.WaitCursor

            '*** ヘッダー出力 ***
            Call FIL_HeaderCsv(sw, 5, 5)

            '*** データー書込 ***
            Call FIL_PutCsv(sw, m_MonitorSelection, 0, 0, True)

            '*** クローズ ***
            Call FIL_CloseCsv(sw, 0, 5)
            ' Kind 0 ends the data block with a separator and an END line padded to 5 fields. Kind
            ' 1 hands the writer to CsvFil.FIL_CloseCsv with 13 columns. sw is cleared afterwards
            ' so the Catch block does not finish it a second time.
            Call FIL_CloseCsv(sw, 1, 13)
            sw = Nothing

            'Csvファイル書込失敗
            strErr = rm.GetString("CSVFIL_CSVFIL_Assign_SaveData_Write").ToString()
            ' A second UTY_ErrBox check after writing; True again leaves the result False.
            If uty.UTY_ErrBox(strErr) Then
                Exit Function
            End If

            ' Reached only when neither UTY_ErrBox check has exited.
            FIL_SaveAssignDataFile = True
        Catch ex As Exception
            FIL_SaveAssignDataFile = False
            ' An exception after opening but before the closing calls finishes the writer through
            ' kind 1 only, so no END line is written.
            If sw IsNot Nothing Then
                Call FIL_CloseCsv(sw, 1, 13)
                sw = Nothing
            End If
        Finally
            Cursor.Current = Cursors.Default
            ' Finally runs on every exit, including the early returns and the success path. It
            ' passes the write message to UTY_ErrBox once more and discards the result into Void.
            strErr = rm.GetString("CSVFIL_CSVFIL_Assign_SaveData_Write").ToString()
            Void = uty.UTY_ErrBox(strErr)
        End Try

    End Function

    ''' <summary>
    ''' p_ItemCount sets the column count of the preamble. Each line is padded with p_ItemCount - 1
    ''' commas so it has as many fields as the widest data rows; with 13 that is 12 commas.
    ''' </summary>
    Private Function FIL_OpenCsv(ByRef p_FName As String, ByRef p_DispName As String, ByVal p_ItemCount As Integer) As StreamWriterEx
        '--------------------------------------------------------------------------
        ' [機能]
        '   オープン処理
        ' [パラメータ]
        '   p_FName     : ファイル名
        '   p_DispName  : ヘッダー名
        ' [戻り値]
        '   書き込み用ストリーム
        '--------------------------------------------------------------------------

        Err.Clear()
        ' On Error Resume Next turns a failure to create the writer into a set Err instead of an
        ' exception. The writer below is created with append False, so an existing file is
        ' overwritten, using the encoding named by the EncordName resource.
        On Error Resume Next


        '--- 空のファイルで上書きする ---
        Dim sw As New StreamWriterEx(p_FName, False, System.Text.Encoding.GetEncoding(RM.GetString("EncordName").ToString()))
        ' On a creation error the path is logged at level 1 and the function returns Nothing, its
        ' default value.
        If Err.Number <> 0 Then
            FrmLog.log(RM.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_CantWrite").ToString() & p_FName & ".", 1)
            Exit Function
        End If

        '--- ヘッダー部出力 ---
        sw.PrintLine(p_DispName & "".PadRight(p_ItemCount - 1, ","c))
        sw.PrintLine("#" & "".PadRight(p_ItemCount - 1, ","c))

        ' The third preamble line depends on the current culture. For en-US and ja-JP it holds the
        ' file label resource, the full path and a closing parenthesis; any other culture repeats
        ' the display name.
        If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
            sw.PrintLine(("#" & RM.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_File").ToString() & p_FName & ")" & "".PadRight(p_ItemCount - 1, ","c))) '2019.02.06
        ElseIf System.Globalization.CultureInfo.CurrentCulture.Name = "ja-JP" Then
            sw.PrintLine(("#" & RM.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_File").ToString() & p_FName & ")" & "".PadRight(p_ItemCount - 1, ","c))) '2019.02.06
        Else
            sw.PrintLine("#" & p_DispName & "".PadRight(p_ItemCount - 1, ","c))
        End If
        ' The timestamp uses a fixed yyyy/MM/dd HH:mm:ss pattern with JPNCulture, so its form does
        ' not follow the user's culture.
        sw.PrintLine("#" & RM.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_Date").ToString() & Now.ToString("yyyy/MM/dd HH:mm:ss", JPNCulture) & "".PadRight(p_ItemCount - 1, ","c))
        sw.PrintLine("#" & "".PadRight(p_ItemCount - 1, ","c))

        '--- 返り値設定 ---
        FIL_OpenCsv = sw

    End Function

    ''' <summary>
    ''' p_Kubun picks the block: 0 writes the header for the m_Assign group and 5 the header for the
    ''' m_MonitorSelection group; any other value writes nothing. Only the first line is padded with
    ''' commas. On Error Resume Next lets a failed write fall through to the next line.
    ''' </summary>
    Private Sub FIL_HeaderCsv(ByRef sw As StreamWriterEx, ByVal p_Kubun As Integer, ByVal p_ItemCount As Integer)
        ' ---------------------------------------------------------------------
        '   機能      : ヘッダー部出力
        '   返り値    : 無し
        '   機能説明  :
        '   備考      :
        ' ---------------------------------------------------------------------
        On Error Resume Next

        '*** データ部ヘッダー ***
        Select Case p_Kubun
            Case 0
                sw.PrintLine(m_Assign & "".PadRight(p_ItemCount - 1, ","c))
                sw.PrintLine(("#" & rm.GetString("CSVFIL_CSVFIL_Assign_MainExplanation").ToString()))
                sw.PrintLine(("#" & rm.GetString("CSVFIL_CSVFIL_Assign_MainHeader").ToString()))
                sw.PrintLine("#----------------------------------------------")
            Case 5
                sw.PrintLine(m_MonitorSelection & "".PadRight(p_ItemCount - 1, ","c))
                sw.PrintLine(("#" & rm.GetString("CSVFIL_CSVFIL_Monitor_MainExplanation").ToString()))
                sw.PrintLine(("#" & rm.GetString("CSVFIL_CSVFIL_Monitor_MainHeader").ToString()))
                sw.PrintLine("#----------------------------------------------")
        End Select

    End Sub
    ''' <summary>
    ''' p_Kubun 0 ends a data block; 1 delegates finishing the file to CsvFil.FIL_CloseCsv; any
    ''' other value does nothing.
    ''' </summary>
    Private Sub FIL_CloseCsv(ByRef sw As StreamWriterEx, ByVal p_Kubun As Integer, ByVal p_ItemCount As Integer)
        ' ---------------------------------------------------------------------
        '   機能      : クローズ処理
        '   返り値    : 無し
        '   機能説明  :
        '   備考      :
        ' ---------------------------------------------------------------------
        Select Case p_Kubun

            Case 0
                Dim j As Integer
                On Error Resume Next

                '*** データブロック終端 ***
                j = p_ItemCount - 1
                ' The clamp keeps PadRight from getting a negative width, so a p_ItemCount of 0 or
                ' less still writes a bare END. A count of 5 gives "END,,,,".
                If j < 0 Then j = 0
                sw.PrintLine("#----------------------------------------------")
                sw.PrintLine("END" & "".PadRight(j, ","c))

            Case 1
                Call CsvFil.FIL_CloseCsv(sw, p_ItemCount)

        End Select
    End Sub

    ''' <summary>
    ''' Writes the p_Groupe block once for each number from p_NoFrom to p_NoTo. The save path passes
    ''' 0 and 0, so it makes exactly one pass.
    ''' </summary>
    Private Sub FIL_PutCsv(ByRef sw As StreamWriterEx, ByRef p_Groupe As String, ByRef p_NoFrom As Short, ByRef p_NoTo As Short, ByRef p_EncordChange As Boolean)
        ' ---------------------------------------------------------------------
        '   機能      : データー出力
        '   返り値    : 無し
        '   機能説明  :
        '   備考      :
        ' ---------------------------------------------------------------------
        Dim i As Integer

        '*** データーの出力
        For i = p_NoFrom To p_NoTo
            ' The status line shows the writing message with the group name on every pass.
            Panaterm.UpdStat(rm.GetString("CSVFIL_CSVFIL_Assign_PutCsv_FileWrite").ToString() & p_Groupe)    'ファイル書込み中
            Call PutMonDATA(sw, i, p_Groupe)
        Next

    End Sub


    ''' <summary>
    ''' Builds rows from the global tables, choosing the source by comparing p_Groupe with m_Assign
    ''' and m_MonitorSelection. A group matching neither writes nothing.
    ''' </summary>
    Private Sub PutMonDATA(ByRef sw As StreamWriterEx, ByRef i As Integer, ByVal p_Groupe As String)
        Dim j As Integer

        Dim sBuffer As New StringBuilder
        Select Case p_Groupe
            Case m_Assign
                ' Writes one row for each GLB_PinAssign entry, with 13 fields. They are pin
                ' number, communication kind, OK or NG from Irrever, set pin and point, then sign
                ' and name pairs for Position, Speed, Toruku and FullColse.
                For j = 0 To Glb0.GLB_PinAssign.Length - 1
                    sBuffer.Length = 0
                    sBuffer.Append(Glb0.GLB_PinAssign(j).PinNo.ToString())
                    sBuffer.Append(",")
                    sBuffer.Append(Glb0.GLB_PinAssign(j).CommunicationKind.ToString())
                    sBuffer.Append(",")
                    If Glb0.GLB_PinAssign(j).Irrever Then
                        sBuffer.Append("OK")
                    Else
                        sBuffer.Append("NG")
                    End If
                    sBuffer.Append(",")
                    ' A SetPinNo below 0 becomes an empty field, so the column count stays the
                    ' same.
                    If Glb0.GLB_PinAssign(j).SetPinNo > -1 Then
                        sBuffer.Append(Glb0.GLB_PinAssign(j).SetPinNo.ToString())
                    Else
                        sBuffer.Append("")
                    End If
                    sBuffer.Append(",")
                    sBuffer.Append(Glb0.GLB_PinAssign(j).Point.ToString())
                    sBuffer.Append(",")
                    sBuffer.Append(Glb0.GLB_PinAssign(j).Position.CommunicationSign.ToString())
                    sBuffer.Append(",")
                    sBuffer.Append(Glb0.GLB_PinAssign(j).Position.CommunicationName.ToString())
                    sBuffer.Append(",")
                    sBuffer.Append(Glb0.GLB_PinAssign(j).Speed.CommunicationSign.ToString())
                    sBuffer.Append(",")
                    sBuffer.Append(Glb0.GLB_PinAssign(j).Speed.CommunicationName.ToString())
                    sBuffer.Append(",")
                    sBuffer.Append(Glb0.GLB_PinAssign(j).Toruku.CommunicationSign.ToString())
                    sBuffer.Append(",")
                    sBuffer.Append(Glb0.GLB_PinAssign(j).Toruku.CommunicationName.ToString())
                    sBuffer.Append(",")
                    sBuffer.Append(Glb0.GLB_PinAssign(j).FullColse.CommunicationSign.ToString())
                    sBuffer.Append(",")
                    sBuffer.Append(Glb0.GLB_PinAssign(j).FullColse.CommunicationName.ToString())
                    ' Split on commas counts the fields built so far, and PadRight adds one space
                    ' per field short of 13. A full row splits into 13, so nothing is added.
                    sBuffer.Append("".PadRight(13 - Split(sBuffer.ToString, ",").Length))
                    sw.PrintLine(sBuffer.ToString, ","c)
                Next
            ' The monitor selection is a single row of 5 fields: a literal 0, the speed and three
            ' signal names. This matches the 5-field header and END lines written for this group.
            Case m_MonitorSelection
                sBuffer.Length = 0
                sBuffer.Append("0")
                sBuffer.Append(",")
                sBuffer.Append(Glb0.GLB_MonitorSelection.Speed.ToString)
                sBuffer.Append(",")
                sBuffer.Append(Glb0.GLB_MonitorSelection.ShingoName1.ToString)
                sBuffer.Append(",")
                sBuffer.Append(Glb0.GLB_MonitorSelection.ShingoName2.ToString)
                sBuffer.Append(",")
                sBuffer.Append(Glb0.GLB_MonitorSelection.ShingoName3.ToString)
                ' The same padding rule with a target of 5: "0,speed,a,b,c" splits into 5, so
                ' nothing is added.
                sBuffer.Append("".PadRight(5 - Split(sBuffer.ToString, ",").Length))
                sw.PrintLine(sBuffer.ToString, ","c)

        End Select

    End Sub

    ''' <summary>
    ''' Returns 1 when any row of GLB_AbsoluteEncorderHantei matches the current user data,
    ''' otherwise 0. Each row gives the two GLB_user_data indices (assortment, no) and a value. The
    ''' scan stops at the first row whose assortment is not numeric, so later rows are ignored. For
    ''' example, a row 6, 58, "1" returns 1 when GLB_user_data(6, 58) equals 1.0.
    ''' </summary>
    Private Function GetAbsoluteEncoderPara() As Short
        Dim gStrBuf As String
        Dim gostrBuf As String
        Dim StrVal As String
        Dim n As Short
        Dim chkPara As Boolean

        GetAbsoluteEncoderPara = 0
        For n = LBound(Glb2.GLB_AbsoluteEncorderHantei) To UBound(Glb2.GLB_AbsoluteEncorderHantei)
            gStrBuf = Glb2.GLB_AbsoluteEncorderHantei(n).assortment
            gostrBuf = Glb2.GLB_AbsoluteEncorderHantei(n).no
            StrVal = Glb2.GLB_AbsoluteEncorderHantei(n).Value
            If IsNumeric(gStrBuf) = False Then Exit For
            chkPara = False
            If Glb0.GLB_user_data(CShort(gStrBuf), CShort(gostrBuf)) = CDbl(StrVal) Then
                chkPara = True
            End If
            If chkPara = True Then
                GetAbsoluteEncoderPara = 1
                Exit For
            End If
        Next
    End Function

    Private Sub CmdReset_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdReset.CheckedChanged

        Dim pReset As Boolean

        ' sender is typed Object, so Checked is resolved by late binding at run time.
        pReset = sender.Checked

        For i As Integer = 0 To m_CommandmentCount - 1
            ' Each grid row maps to an amplifier number through GLB_GetScaleSelectionHensuNo with
            ' the current commandment key. Checking stores that amplifier's current Value as its
            ' Reset baseline; unchecking sets the baseline to 0. The row is then recomputed, and
            ' the scaling function subtracts Reset only for certain amplifiers.
            Dim no As Integer = GLB_GetScaleSelectionHensuNo(Me.m_CommandmentKey, i)
            If pReset = True Then
                GLB_Amplifier(no).Reset = GLB_Amplifier(no).Value
            Else
                GLB_Amplifier(no).Reset = 0
            End If
            Me.GridDataCommandment(i).Value = GetAmpliferScalingValue(no)
            dvgVoltagePI.Rows(i).Cells("dvgCIValuePI").Value = CStr(Me.GridDataCommandment(i).Value)
        Next
        If Me.fDispExtMonitor Then
            ' Extension rows follow the standard rows and appear only when fDispExtMonitor is set.
            ' With 8 standard and 3 extension rows, grid rows 8 to 10 map to extension entries 0
            ' to 2.
            For i As Integer = Me.m_CommandmentCount To Me.m_CommandmentCount + Me.m_ExtCommandmentCount - 1
                Dim no As Integer = GLB_GetExtScaleSelectionHensuNo(Me.m_CommandmentKey, i - Me.m_CommandmentCount)
                If pReset = True Then
                    GLB_ExtAmplifier(no).Reset = GLB_ExtAmplifier(no).Value
                Else
                    GLB_ExtAmplifier(no).Reset = 0
                End If
                Me.GridDataCommandment(i).Value = GetExtAmpliferScalingValue(no)
                dvgVoltagePI.Rows(i).Cells("dvgCIValuePI").Value = CStr(Me.GridDataCommandment(i).Value)
            Next
        End If

        ' The button colour shows whether the reset baselines are in force.
        If pReset = True Then
            CmdReset.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Else
            CmdReset.BackColor = System.Drawing.SystemColors.Control
        End If

    End Sub

    Private Sub CmdMultiRotationClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdMultiRotationClear.Click
        ' ---------------------------------------------------------------------
        '   機能      : 多回転クリア
        '   返り値    :
        '   機能説明  :
        '   備考      :
        ' ---------------------------------------------------------------------
        'コマンド実行中
        If StopFlg Then Exit Sub
        If LoadFlg = False Then Exit Sub
        ' Commands are ignored while StopFlg is set or LoadFlg is False. StopFlg is set before the
        ' Try, so the Finally block clears it on every later exit, including the Exit Sub calls
        ' inside the Try.
        StopFlg = True

        Dim bRet As Boolean
        Dim MsgBoxFlag As MsgBoxResult

        Try

            ' While Panaterm.IsValidBlockOpeFunc is True, the command is refused with a message.
            If Panaterm.IsValidBlockOpeFunc Then
                MsgBox(rm.GetString("Welvarex_Welvarex_FunctionExecuteError"))
                Exit Sub
            End If

            Dim frmc As New FrmCaution
            ' ComResume is cleared before the caution dialog, so True afterwards means it was set
            ' while the dialog was open. The clear is then refused with an error whose text
            ' depends on whether Wi-Fi is the communication type.
            ComResume = False
            If frmc.Exec(2) = True Then
                MsgBoxFlag = MsgBoxResult.Ok
            Else
                MsgBoxFlag = MsgBoxResult.Cancel
            End If
            frmc.Dispose()


            Select Case MsgBoxFlag
                Case MsgBoxResult.Ok
                    If ComResume = True Then
                        If GLB_CommType = EnumCommType.usewifi Then
                            MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                        Else
                            MsgBox(rm.GetString("CommunicationResumeError"))
                        End If
                    Else
                        '通信の確認をいれる
                        If CheckOnline() Then
                            ' MSDA_AbsoClr runs only when CheckOnline returns True; offline, the
                            ' clear is skipped without a message. A failed clear shows its message
                            ' and also skips the grid refresh below.
                            bRet = MSDA_AbsoClr(False)
                            If bRet = False Then
                                MsgBox(rm.GetString("FrmMonitor_FrmMonitor_MultiRotationClearErrorMsg").ToString()) '多回転クリアが失敗した場合
                                Exit Sub
                            End If
                        End If
                        ' When fCmdStop is set, GetGridAmpDODataSet refreshes the grid after the
                        ' attempt, including the offline case.
                        If fCmdStop Then GetGridAmpDODataSet()
                    End If
                Case MsgBoxResult.Cancel
            End Select
        Catch ex As Exception
        Finally
            StopFlg = False
        End Try

    End Sub
    ''' <summary>
    ''' Follows the same flow as the multi-rotation clear, with two differences. Confirmation comes
    ''' from UTY_Sure instead of the caution form, and IsValidBlockOpeFunc is not checked.
    ''' </summary>
    Private Sub CmdWarningClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdWarningClear.Click

        'コマンド実行中
        If StopFlg Then Exit Sub
        If LoadFlg = False Then Exit Sub
        StopFlg = True

        Dim bRet As Boolean
        Dim MsgBoxFlag As MsgBoxResult

        Try
            ComResume = False
            If UTY_Sure(RM.GetString("FrmMoni_FrmMoni_CmdBatClr_Click_Q").ToString(), "よろしいですか？") = True Then
                MsgBoxFlag = MsgBoxResult.Ok
            Else
                MsgBoxFlag = MsgBoxResult.Cancel
            End If

            Select Case MsgBoxFlag
                Case MsgBoxResult.Ok
                    If ComResume = True Then
                        If GLB_CommType = EnumCommType.usewifi Then
                            MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                        Else
                            MsgBox(rm.GetString("CommunicationResumeError"))
                        End If
                    Else
                        '通信の確認をいれる		'2019.09.11
                        If CheckOnline() Then

                            ' A failed MSDA_AbsoBatClr shows its message and skips the grid
                            ' refresh; the Finally block still clears StopFlg.
                            bRet = MSDA_AbsoBatClr(False)
                            If bRet = False Then
                                MsgBox(RM.GetString("FrmMonitor_FrmMonitor_WarningClearErrorMsg").ToString()) '警告クリアが失敗した場合
                                Exit Sub

                            End If
                        End If
                        If fCmdStop Then GetGridAmpDODataSet()
                    End If
                Case MsgBoxResult.Cancel
            End Select
        Catch ex As Exception
        Finally
            StopFlg = False
        End Try

    End Sub

    '（増幅器値　->　増幅器値（スケーリング）へ変換）
    Private Function GetAmpliferScalingValue(ByVal AmplifierNo As Integer) As Double
        ' Amplifiers 6, 7 and m_AmpOUTSIDEStart are shown relative to their Reset baseline; all
        ' others ignore Reset.
        Dim AmplifierValue As Integer
        Select Case AmplifierNo
            Case 6, 7, m_AmpOUTSIDEStart	 	' Ctrl/E,/W,OUTSIDE/S
                ' The difference Value - Reset is converted to bytes, and the first four bytes are
                ' read back as a 32-bit integer instead of going through CInt.
                AmplifierValue = BitConverter.ToInt32(BitConverter.GetBytes(GLB_Amplifier(AmplifierNo).Value - GLB_Amplifier(AmplifierNo).Reset), 0) ' Ctrl/E,/W,OUTSIDE/S
            Case Else
                AmplifierValue = CInt(GLB_Amplifier(AmplifierNo).Value)
        End Select

        Dim amp_scale As Double = GLB_Amplifier(AmplifierNo).Scale '増幅器値（スケーリングを掛ける前）
        Dim AmplifierValue_Scaling As Double = 0.0                 '増幅器値　->　増幅器値（スケーリングへ変換）

        ' All four conditions must hold for the match-frame path. Example: raw 3 with Scale 1.0
        ' and frame scale 2.5 gives 7.5, which rounds away from zero to 8. Otherwise the result is
        ' raw times Scale without rounding, e.g. 3 times 0.1 is about 0.3.
        If GLB_MatchFrameType.MON = True AndAlso GLB_ScaleSelection(AmplifierNo).DispDivision = m_MoTorKey AndAlso GLB_Amplifier(AmplifierNo).Unit = "V" AndAlso GLB_Amplifier(AmplifierNo).Scale = 1.0 Then
            amp_scale *= GLB_MatchFrame.scale
            AmplifierValue_Scaling = Math.Round(AmplifierValue * amp_scale, MidpointRounding.AwayFromZero)
        Else
            AmplifierValue_Scaling = AmplifierValue * amp_scale
        End If

        Return AmplifierValue_Scaling
    End Function

    '（増幅器値　->　増幅器値（スケーリング）へ変換）
    Private Function GetExtAmpliferScalingValue(ByVal AmplifierNo As Integer) As Double
        ' Only extension amplifier 4 subtracts its Reset baseline, using the same byte conversion.
        ' There is no match-frame adjustment, so the result is always the value times Scale.
        Dim AmplifierValue As Integer
        Select Case AmplifierNo
            Case 4	 	' Ctrl/E
                AmplifierValue = BitConverter.ToInt32(BitConverter.GetBytes(GLB_ExtAmplifier(AmplifierNo).Value - GLB_ExtAmplifier(AmplifierNo).Reset), 0) ' Ctrl/E
            Case Else
                AmplifierValue = CInt(GLB_ExtAmplifier(AmplifierNo).Value)
        End Select

        Dim amp_scale As Double = GLB_ExtAmplifier(AmplifierNo).Scale '増幅器値（スケーリングを掛ける前）
        Dim AmplifierValue_Scaling As Double = 0.0                 '増幅器値　->　増幅器値（スケーリングへ変換）

        AmplifierValue_Scaling = AmplifierValue * amp_scale
        Return AmplifierValue_Scaling
    End Function

    ''' <summary>
    ''' Writes the current absolute encoder position into user parameter (6, 58) and saves it to
    ''' EEPROM. The parameter is re-read first, and two confirmations must be passed.
    ''' </summary>
    Private Sub CmdZphaseShift_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdZphaseShift.Click
        ' ---------------------------------------------------------------------
        '   機能      : フェイズシフト
        '   返り値    :
        '   機能説明  :
        '   備考      :
        ' ---------------------------------------------------------------------
        Dim StrMsg As String
        Dim bRet As Boolean

        'コマンド実行中
        If StopFlg Then Exit Sub
        If LoadFlg = False Then Exit Sub
        StopFlg = True

        ' The position is read once, before any dialog, so the value confirmed and written is the
        ' one at the click. CInt rounds the scaled Double to the nearest integer, halves to even.
        Dim AbsoEncoderVal As Integer = CInt(GetAmpliferScalingValue(m_ScaleAbsPoint))

        Try

            'ユーザー定数　再読込
            bRet = MSDA_RecvOneParaAtr(6, 58, True)
            '再読み込みができない場合はエラー
            Dim Param_Name1 As String
            ' The parameter name is wrapped in parentheses for the messages. When it equals the
            ' not-in-use text, %NAME% is replaced by nothing.
            If GLB_ParaMenu(6, 58).Name <> rm.GetString("FrmPara_DispColorGrid_NotUse") Then
                Param_Name1 = "(" & GLB_ParaMenu(6, 58).Name & ")"
            Else
                Param_Name1 = ""
            End If
            ' The command stops when the re-read fails, COM_Err(128) is set, or PMT_ChkAtr reports
            ' True for 384.
            If bRet = False OrElse COM_Err(128) OrElse PMT_ChkAtr(6, 58, 384) Then
                StrMsg = Replace(rm.GetString("FrmMonitor_FrmMonitor_CmdZphaseShift_RcvErrorMsg"), "%NAME%", Param_Name1)
                MsgBox(StrMsg, , rm.GetString("ParameterReception")) '読み込めませんでした。
                Exit Sub
            End If
            '変更前確認メッセージ
            ComResume = False
            Dim frmc As New FrmCaution
            bRet = frmc.Exec(7)
            frmc.Dispose()
            ' If communication resumed during the caution form, a confirmation becomes a cancel
            ' with an error message; a cancel stays a cancel.
            If ComResume = True Then
                If bRet = True Then
                    If GLB_CommType = EnumCommType.usewifi Then
                        MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                    Else
                        MsgBox(rm.GetString("CommunicationResumeError"))
                    End If
                    bRet = False
                End If
            End If
            If bRet = False Then Exit Sub

            ' %ABSPOS% shows the exact position to be written, and the same ComResume rule applies
            ' to this second confirmation.
            StrMsg = Replace(rm.GetString("FrmMonitor_FrmMonitor_CmdZphaseShift_ChkWriteMsg"), "%ABSPOS%", AbsoEncoderVal)
            ComResume = False	'2022.06.27
            bRet = UTY_Sure(StrMsg, "よろしいですか？")
            If ComResume = True Then
                If bRet = True Then
                    If GLB_CommType = EnumCommType.usewifi Then
                        MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                    Else
                        MsgBox(rm.GetString("CommunicationResumeError"))
                    End If
                    bRet = False
                End If
            End If
            If bRet = False Then Exit Sub

            Dim WBuffer As Integer
            '不揮発性メモリに書き込みます。
            Panaterm.UpdStat(rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting")) '書込み中
            ' The old value is kept so that a failed send puts GLB_user_data(6, 58) back as it
            ' was.
            WBuffer = GLB_user_data(6, 58)
            GLB_user_data(6, 58) = AbsoEncoderVal
            bRet = MSDA_SendOnePara(6, 58)                              '該当パラメータ書込み
            If bRet = False OrElse COM_Err(128) Then
                GLB_user_data(6, 58) = WBuffer
                Panaterm.UpdStat(rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail")) '書込失敗
                MsgBox(rm.GetString("FrmPara_FrmPara_MnuUsrPrmSouShin_Click_16BitFailed"), , rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send")) '16ビット送信　失敗しました。
                Exit Sub
            End If

            ' The EEPROM write runs only after the send succeeded. If it fails, the in-memory
            ' value keeps the new position.
            bRet = MSDA_EepromOne(6, 58)                                'EEPROM書込み
            If bRet = False OrElse COM_Err(128) Then
                Panaterm.UpdStat(rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail")) '書込失敗
                MsgBox(rm.GetString("WritingEEPROM_ErrorMsg"), , rm.GetString("WritingEEPROM")) 'EEPROMの書込みに失敗しました。
                Exit Sub
            End If

            Panaterm.UpdStat(rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading")) '書込確認中

            '-- 確認の為、書き込んだユーザー定数を読み込む --
            bRet = MSDA_RecvOnePara(6, 58)                                   '該当パラメータ再読み込み
            ' The re-read value becomes the stored previous value for the current axis
            ' GLB_axis_no.
            GLB_PrevUserData(GLB_axis_no, 6, 58) = CInt(GLB_user_data(6, 58))
            Panaterm.UpdStat(rm.GetString("FrmPara_FrmPara_CngPmtVal_Change")) '書込完了
            StrMsg = Replace(rm.GetString("FrmMonitor_FrmMonitor_CmdZphaseShift_NextIndicationMsg"), "%NAME%", Param_Name1)
            MsgBox(StrMsg)
        Catch ex As Exception
            ' Any exception only shows the write-failure status, with no message box.
            Panaterm.UpdStat(rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail")) '書込失敗
        Finally
            ' Clears StopFlg so the next command can run, whichever path left the Try.
            StopFlg = False
        End Try

    End Sub

End Class
End Namespace
