' This partial form saves fit-gain tuning results to a CSV file and runs the timers that poll the
' tuning steps and redraw the form. FIL_SaveFitGainDataFile calls FIL_OpenCsv to write the file's
' preamble and get an open writer. It then writes four sections, and for each one FIL_HeaderCsv
' writes the name and comment lines, FIL_PutCsv writes the rows and FIL_CloseCsv(…, 0, …) writes
' an END line. A last FIL_CloseCsv(…, 1, …) hands the writer to CsvFil. Timer1 drives
' RealtimeRecvFitGain and Timer2 drives ReDispFitGain, and both use their Tag flags, StopFlg and
' m_StatusStep to keep polling and drawing from overlapping.
Option Strict Off
Option Explicit On

Imports System.Text

Namespace Project1
Partial Friend Class FrmFitGain
    Inherits Form

#Region "ファイル関連"
    ''=========================================================================
    ''機能：実測データファイル保存
    ''引数：P_FName    (INP) 出力ファイル名
    ''      p_DispName (INP) Dialog Titleに表示するファイル名
    ''      p_EncordChange (INP) True=Encoderが更新された/False=更新されていない
    ''戻値：True=保存成功/False=失敗
    ''
    ''備考：
    ''=========================================================================
    Public Function FIL_SaveFitGainDataFile(ByRef p_FName As String, ByRef p_DispName As String, ByRef p_EncordChange As Boolean) As Boolean
        ' bRet is set to True only after every section has been written and the final close check
        ' passes, so any early exit or exception returns False.
        Dim bRet As Boolean = False
        Dim strMsg As String
        Dim sw As StreamWriterEx = Nothing

        Try

            ' The column count passed here is the same m_BaseDateCount later given to the final
            ' FIL_CloseCsv, so the preamble and the closing rows pad to the same width.
            sw = FIL_OpenCsv(p_FName, p_DispName, m_BaseDateCount)
            strMsg = GLB15.rm.GetString("CSVFIL_CSVFIL_Auto_SaveData_Open").ToString
            ' A nonzero UTY_ErrBox result ends the save with False, but Exit Function still runs
            ' the Finally block below.
            If UTY_ErrBox(strMsg) <> 0 Then
                Exit Function
            End If

            Cursor.Current = Cursors.WaitCursor

            '使用したYgain同定条件
            FIL_HeaderCsv(sw, m_FitGainCondition, 8)
            ' Eight columns match the eight values FIL_PutCsv writes for the condition row: INP,
            ' count, level, rigidity, mode, time and the two TRUE/FALSE check-box flags.
            FIL_PutCsv(sw, m_FitGainCondition, 8)
            FIL_CloseCsv(sw, 0, 2)  '区切り線


            'dataは根付式ごとなので項目数を計算する
            FIL_HeaderCsv(sw, m_FitGainData, CInt(Me.nudStep1_Count.Value) + 4)
            ' Each data row holds rigidity, mode, max and min, then the sample values, so the
            ' width is the step-1 count plus 4. For example, a count of 10 gives 14 columns.
            FIL_PutCsv(sw, m_FitGainData, CInt(Me.nudStep1_Count.Value) + 4)
            FIL_CloseCsv(sw, 0, 2)  '区切り線

            '抽出(おすすめ)条件
            FIL_HeaderCsv(sw, m_FitGainExtractionCondition, 6)
            ' The extraction-condition data rows have six fields: rule number, three selected
            ' indices, limit value and limit-condition index.
            FIL_PutCsv(sw, m_FitGainExtractionCondition, 6)
            FIL_CloseCsv(sw, 0, 2)  '区切り線
            '抽出(おすすめ)情報
            FIL_HeaderCsv(sw, m_FitGainExtractionData, 6)
            ' Six columns leave room for rigidity, mode and up to four recommendation values per
            ' row.
            FIL_PutCsv(sw, m_FitGainExtractionData, 6)
            FIL_CloseCsv(sw, 0, 2)  '区切り線


            ' Kubun 1 is the final close and must come after every section, because it passes the
            ' writer to CsvFil.FIL_CloseCsv.
            FIL_CloseCsv(sw, 1, m_BaseDateCount)
            strMsg = GLB15.rm.GetString("CSVFIL_CSVFIL_Auto_SaveData_Write").ToString
            If UTY_ErrBox(strMsg) <> 0 Then
                Exit Function
            End If

            bRet = True

        Catch ex As Exception
            ' The writer is closed here so that a section that throws, such as the rethrow in the
            ' fit-gain data section, does not leave the file open.
            If sw IsNot Nothing Then
                sw.Close()
            End If
            FIL_SaveFitGainDataFile = False
            Exit Function

        Finally
            ' Finally runs on every path, including the early Exit Function and Catch paths, so
            ' the cursor is always restored and the write message is passed to UTY_ErrBox each
            ' time.
            Cursor.Current = Cursors.Default
            strMsg = GLB15.rm.GetString("CSVFIL_CSVFIL_Auto_SaveData_Write").ToString
            Void = UTY_ErrBox(strMsg)
        End Try

        Return (bRet)

    End Function

    ''=================================================================================================
    ''機能 ：パラメータ定義
    ''     ：1行目:ｸﾞﾙｰﾌﾟ名,2行目:項目名,3行目:単位,4行目:パラメータ内容,...
    ''     ：
    ''     ：
    ''引数 ：p_FName (INP)ファイルパス
    ''       p_ItemCount (INP)項目数
    ''戻り値： 出力先
    ''
    ''備考 ：
    ''=================================================================================================
    Private Function FIL_OpenCsv(ByRef p_FName As String, ByRef p_DispName As String, ByVal p_ItemCount As Integer) As StreamWriterEx
        ' On Error Resume Next makes every later failing statement in this function be skipped
        ' instead of raised, so the preamble is written as far as it can be.
        Err.Clear()
        On Error Resume Next

        ' The encoding name comes from the resource string "EncordName", so the file encoding
        ' follows the resource set in use.
        Dim sw As New StreamWriterEx(p_FName, False, System.Text.Encoding.GetEncoding(GLB15.rm.GetString("EncordName").ToString))
        ' Under Option Strict Off a nonzero Err.Number counts as True. On an open error the path
        ' is logged and the writer is returned at once, with no preamble written.
        If Err.Number Then
            FrmLog.log(GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_CantWrite").ToString & p_FName & ".", 1)
            Return sw
        End If

        'SELECT NAME
        sw.PrintLine(p_DispName & "".PadRight(p_ItemCount - 1, ","c))


        'GAIN SELECT
        Dim cnt As Integer = 0  '項目数


        'MODEL,SERIAL
        'kfunc.inc FIL_OpenCsv MODEL
        cnt = 0     '項目数0
        ' cnt is 0, so the padding adds nothing and the row is "MODEL" followed by the series,
        ' model and serial fields.
        sw.PrintLine("MODEL," & GLB_SeriesMei & "," & GLB_KiSyuMei & "," & GLB_SerialNo & "".PadRight(cnt, ","c))

        'kfunc.inc FIL_OpenCsv CpuVer
        Dim sbuf As New StringBuilder
        sbuf.Append("CPU VER")
        ' The three CPU version slots each take two columns. An inactive slot, or one whose
        ' version is 0.0, writes ",," so later slots keep their column positions.
        For i As Integer = 0 To 2
            If GLB_CpuVer(i).Active And Not (GLB_CpuVer(i).major = 0 And GLB_CpuVer(i).minor = 0) Then

                sbuf.Append(",")
                sbuf.Append(UTY_0xHex2(GLB_CpuVer(i).major))
                sbuf.Append(",")
                sbuf.Append(UTY_0xHex2(GLB_CpuVer(i).minor))
            Else
                sbuf.Append(",,")
            End If
        Next i
        ' The trailing comma closes the row after the three two-column slots.
        sbuf.Append(",")
        sw.PrintLine(sbuf.ToString)
        ' Extended CPU version rows are written only when GLB_Model equals 26.
        If GLB_Model = 26 Then  'CONST_EQP_GTR2
            Dim i As Integer
            ' The loop runs up to and including GLB_CpuVerExtCount, so it writes one more row than
            ' that value. Each row has five fields whether the entry is filled ("CPU VER
            ' EXT,i,Version,Revision,") or empty ("CPU VER EXT,,,,").
            For i = 0 To GLB_CpuVerExtCount
                If GLB_CpuVerExt(i).Active And Not (GLB_CpuVerExt(i).Version = "" And GLB_CpuVerExt(i).Revision = "") Then
                    ' Setting Length to 0 empties the one StringBuilder so it can be reused for
                    ' each row.
                    sbuf.Length = 0
                    sbuf.Append("CPU VER EXT")
                    sbuf.Append(",")
                    sbuf.Append(i)
                    sbuf.Append(",")
                    sbuf.Append(GLB_CpuVerExt(i).Version)
                    sbuf.Append(",")
                    sbuf.Append(GLB_CpuVerExt(i).Revision)
                    sbuf.Append(",")
                    sw.PrintLine(sbuf.ToString)
                Else
                    sbuf.Length = 0
                    sbuf.Append("CPU VER EXT")
                    sbuf.Append(",,,,")
                    sw.PrintLine(sbuf.ToString)
                End If
            Next i
        End If

        'MOTOR MODEL,MOTOR MODEL,SERIAL
        'kfunc.inc FIL_OpenCsv MOT MODEL
        If GLB_MotModel.Active Then
            ' With one padding comma, "MOTOR MODEL,model,serial," has four fields. The inactive
            ' branch pads with three commas, which also gives four fields.
            cnt = 1
            sw.PrintLine("MOTOR MODEL," & GLB_MotModel.Model & "," & GLB_MotSerialNo & "".PadRight(cnt, ","c))
            ' The encoder note line starts with "#" and is written only when an encoder name is
            ' set.
            If GlbVer.GLB_DefEncName <> "" Then
                sw.PrintLine("#" & GlbVer.GLB_DefEncName & "(" & GlbVer.GLB_DefEncPpr & ")" & "".PadRight(3, ","c))
            End If
        Else
            cnt = 3
            sw.PrintLine("MOTOR MODEL" & "".PadRight(cnt, ","c))
        End If

        ' The scale note is written only when the scale is enabled and has a name.
        If GlbVer.GLB_DefScaleEnabled Then
            'kfunc.inc FIL_OpenCsv Scale
            If GlbVer.GLB_DefScaleName <> "" Then
                sw.PrintLine("#" & GlbVer.GLB_DefScaleName & "(" & GlbVer.GLB_DefScaleID & ")" & "".PadRight(3, ","c))
            End If
        End If


        'kfunc.inc FIL_OpenCsv FileName
        sw.PrintLine("#" & "".PadRight(p_ItemCount - 1, ","c))
        ' The en-US and ja-JP cultures write the same resource prefix and file path. Any other
        ' culture writes the display name instead.
        If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
            '日本語の名前をコメントに記説する
            sw.PrintLine("#" & GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_File").ToString & p_FName & ")" & "".PadRight(p_ItemCount - 1, ","c))
        ElseIf System.Globalization.CultureInfo.CurrentCulture.Name = "ja-JP" Then
            '英語の名前をコメントに記説する
            sw.PrintLine("#" & GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_File").ToString & p_FName & ")" & "".PadRight(p_ItemCount - 1, ","c))
        Else
            sw.PrintLine("#" & p_DispName & "".PadRight(p_ItemCount - 1, ","c))
        End If

        'kfunc.inc FIL_OpenCsv
        sw.PrintLine("#" & GLB15.rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_Date").ToString & Now.ToString("yyyy/MM/dd HH:mm:ss", GLB15.JPNCulture) & "".PadRight(p_ItemCount - 1, ","c))
        ' This blank "#" line closes the preamble before the first section header.
        sw.PrintLine("#" & "".PadRight(p_ItemCount - 1, ","c))

        ' The writer is returned still open. The caller owns it and ends it through FIL_CloseCsv
        ' with kubun 1.
        Return (sw)
    End Function

    ''=========================================================================
    ''機能：見出し出力
    ''引数：sw    (INP) OUTPUT
    ''     p_Groupe (INP) header
    ''戻値：なし
    ''
    ''備考：1行目:ｸﾞﾙｰﾌﾟ名,2行目:項目名,3行目:単位,4行目:パラメータ内容,...
    ''=========================================================================
    Private Sub FIL_HeaderCsv(ByRef sw As StreamWriterEx, ByRef p_Groupe As String, ByVal p_ItemCount As Integer)
        ' Errors while writing the header lines are ignored, so a failed header does not stop the
        ' rows from being written.
        On Error Resume Next
        ' Padding with p_ItemCount - 1 commas makes the group-name row span the section width. For
        ' example, 8 gives the name followed by 7 commas.
        sw.PrintLine(p_Groupe & "".PadRight(p_ItemCount - 1, ","c))

        ' The group string is compared with the section-name fields. A group that matches none of
        ' them gets no explanation or column-header lines.
        Select Case p_Groupe
            Case m_FitGainCondition
                sw.PrintLine("#" & GLB15.rm.GetString("CSVFIL_CSVFIL_Auto_FitGainCondExplanation"))
                sw.PrintLine("#" & GLB15.rm.GetString("CSVFIL_CSVFIL_Auto_FitGainCondHeader"))

            Case m_FitGainData
                sw.PrintLine("#" & GLB15.rm.GetString("CSVFIL_CSVFIL_Auto_FitGainDataExplanation"))
                sw.PrintLine("#" & GLB15.rm.GetString("CSVFIL_CSVFIL_Auto_FitGainDataHeader"))

            Case m_FitGainExtractionCondition
                sw.PrintLine("#" & GLB15.rm.GetString("CSVFIL_CSVFIL_Auto_FitGainExtCondExplanation"))
                sw.PrintLine("#" & GLB15.rm.GetString("CSVFIL_CSVFIL_Auto_FitGainExtCondHeader"))

            Case m_FitGainExtractionData
                sw.PrintLine("#" & GLB15.rm.GetString("CSVFIL_CSVFIL_Auto_FitGainExtDataExplanation"))
                sw.PrintLine("#" & GLB15.rm.GetString("CSVFIL_CSVFIL_Auto_FitGainExtDataHeader"))

        End Select
        ' This separator ends the header block. FIL_CloseCsv writes the same line before END, so
        ' each section's rows sit between two separators.
        sw.PrintLine("#----------------------------------------------")

    End Sub

    ''=========================================================================
    ''機能：引数の書込を行う
    ''引数：sw    (INP) OUTPUT
    ''     p_Groupe (INP) header
    ''戻値：なし
    ''
    ''備考：
    ''=========================================================================
    Private Sub FIL_PutCsv(ByRef sw As StreamWriterEx, ByRef p_Groupe As String, ByVal p_ItemCount As Integer)
        Dim sbuf As New StringBuilder
        Dim buf As String
        Dim sts As Integer
        Dim dItem As Double

        ' The group name is shown in the status bar while its rows are written.
        Panaterm.UpdStat(GLB15.rm.GetString("CSVFIL_CSVFIL_Assign_PutCsv_FileWrite").ToString & p_Groupe)

        Select Case p_Groupe
            ' The condition section is one row. Its padding of p_ItemCount - 8 commas adds nothing
            ' when the width is 8.
            Case m_FitGainCondition
                With Me
                    sbuf.Length = 0
                    sbuf.Append(nudStep1_INP.Value)
                    sbuf.Append(",")
                    sbuf.Append(nudStep1_Count.Value)
                    sbuf.Append(",")
                    sbuf.Append(InitLevel)
                    sbuf.Append(",")
                    sbuf.Append(InitRigidity)
                    sbuf.Append(",")
                    sbuf.Append(InitMode)
                    sbuf.Append(",")
                    sbuf.Append(nudStep1_Time.Value)
                    sbuf.Append(",")
                    If cbxStep1_INP.Checked = True Then
                        buf = "TRUE"
                    Else
                        buf = "FALSE"
                    End If
                    sbuf.Append(buf)
                    sbuf.Append(",")
                    If cbxStep1_Over.Checked = True Then
                        buf = "TRUE"
                    Else
                        buf = "FALSE"
                    End If
                    sbuf.Append(buf)
                    sbuf.Append("".PadRight(p_ItemCount - 8, ","c))
                    sw.PrintLine(sbuf.ToString)
                End With

            ' For each command format from index 1 to the array's upper bound (index 0 is
            ' skipped), a "#" heading with name and unit is written, then one row per result in
            ' fg_result.at_list.
            Case m_FitGainData
                Try
                    'realtime auto tuning command
                    For sts = 1 To UBound(GLB_RealtimeAutoTuningCommandFormat)
                        sw.PrintLine("#----------------------------------------------")
                        sw.PrintLine("# " & GLB_RealtimeAutoTuningCommandFormat(sts).Name & " [" & GLB_RealtimeAutoTuningCommandFormat(sts).Unit & "]")
                        sw.PrintLine("#----------------------------------------------")
                        For Each result As FitGainChk In fg_result.at_list
                            Dim itemcnt As Integer = 0
                            ' If reading a result fails partway, the inner Finally still pads and
                            ' prints whatever was built so far, so every result yields exactly one
                            ' row.
                            Try

                                sbuf.Length = 0
                                sbuf.Append(result.at_rigidity)
                                sbuf.Append(",")
                                itemcnt += 1
                                sbuf.Append(result.at_mode)
                                sbuf.Append(",")
                                itemcnt += 1

                                sbuf.Append(result.max(sts))
                                sbuf.Append(",")
                                itemcnt += 1
                                sbuf.Append(result.min(sts))
                                sbuf.Append(",")
                                itemcnt += 1
                                For Each dItem In result.data(sts)
                                    sbuf.Append(dItem)
                                    sbuf.Append(",")
                                    itemcnt += 1
                                Next
                            Catch ex As Exception
                            Finally
                                ' Each value is followed by a comma, so after itemcnt values the
                                ' padding brings the total to p_ItemCount commas. For example, a
                                ' width of 14 with 4 fixed fields and 10 values needs no padding.
                                sbuf.Append("".PadRight(p_ItemCount - itemcnt, ","c))
                                sw.PrintLine(sbuf.ToString)
                            End Try
                        Next
                    Next sts

                Catch ex As Exception
                    ' The rethrow reaches FIL_SaveFitGainDataFile's Catch, which closes the file
                    ' and returns False.
                    Throw
                End Try

            Case m_FitGainExtractionCondition
                ' Four extraction rules are written, one per index of the cobStep4 and nudStep4
                ' control arrays. Each rule gives a "#No" comment row with the displayed texts,
                ' then a data row with the selected indices.
                For sts = 0 To 3
                    sbuf.Length = 0
                    sbuf.Append("#No" & ",")
                    sbuf.Append(cobStep4_Index(sts).Text)
                    sbuf.Append(",")
                    sbuf.Append(cobStep4_Ext(sts).Text)
                    sbuf.Append(",")
                    sbuf.Append(cobStep4_Sort(sts).Text)
                    sbuf.Append(",")
                    sbuf.Append(nudStep4_LimVal(sts).Value)
                    sbuf.Append(",")
                    sbuf.Append(cobStep4_LimCond(sts).Text)
                    sw.PrintLine(sbuf.ToString)

                    sbuf.Length = 0
                    sbuf.Append(sts)
                    sbuf.Append(",")
                    sbuf.Append(cobStep4_Index(sts).SelectedIndex)
                    sbuf.Append(",")
                    sbuf.Append(cobStep4_Ext(sts).SelectedIndex)
                    sbuf.Append(",")
                    sbuf.Append(cobStep4_Sort(sts).SelectedIndex)
                    sbuf.Append(",")
                    sbuf.Append(nudStep4_LimVal(sts).Value)
                    sbuf.Append(",")
                    sbuf.Append(cobStep4_LimCond(sts).SelectedIndex)
                    ' The data row has six fields joined by five commas, so a width of 6 adds no
                    ' padding.
                    sbuf.Append("".PadRight(p_ItemCount - 6, ","c))
                    sw.PrintLine(sbuf.ToString)
                Next

            Case m_FitGainExtractionData
                ' The outer Catch is empty, so an error in this section is dropped and the save
                ' goes on to the END line.
                Try
                    ' An empty fg_choice writes no rows, leaving only the header and the END line.
                    If fg_choice.Count > 0 Then
                        For Each result As fgdata In fg_choice
                            Dim itemcnt As Integer = 0
                            Try
                                sbuf.Length = 0
                                sbuf.Append(result.Rigidity)
                                ' Commas go before each value here, so itemcnt counts fields. For
                                ' example, with a width of 6 and two values, itemcnt is 4 and two
                                ' commas are added, giving "r,m,a,b,,".
                                itemcnt += 1
                                sbuf.Append(",")
                                sbuf.Append(result.Mode)
                                itemcnt += 1

                                For Each dItem In result.Data
                                    sbuf.Append(",")
                                    sbuf.Append(dItem)
                                    itemcnt += 1
                                Next

                            Catch ex As Exception
                            Finally
                                sbuf.Append("".PadRight(p_ItemCount - itemcnt, ","c))
                                sw.PrintLine(sbuf.ToString)
                            End Try
                        Next
                    End If

                Catch ex As Exception
                End Try

        End Select
    End Sub

    ''=================================================================================================
    ''機能 ：逆変換終了処理(必ず最後にCALLすること)
    ''     ：1行目:ｸﾞﾙｰﾌﾟ名,2行目:項目名,3行目:単位,4行目:パラメータ内容,...
    ''     ：m_BaseDateCount個のデータがあること
    ''     ：
    ''引数 ：p_Kubun  (INP)0=区切り出力/1=通常終了
    ''       p_ItemCount (INP)項目数
    ''戻り値： なし
    ''
    ''備考 ：
    ''=================================================================================================
    Private Sub FIL_CloseCsv(ByRef sw As StreamWriterEx, ByVal p_Kubun As Integer, ByVal p_ItemCount As Integer)
        ' Kubun 0 writes the separator and END line that close a section. Kubun 1 passes the
        ' writer to the shared CsvFil.FIL_CloseCsv with the total item count.
        Select Case p_Kubun
            Case 0
                '終了コーディング/レコードの終了をCURTER(,)１個残り出力される仕様なので対向処置
                On Error Resume Next
                Dim cnt As Integer
                ' cnt is clamped at 0 so PadRight never gets a negative count. For example, a
                ' width of 2 gives "END,".
                cnt = p_ItemCount - 1
                If cnt < 0 Then
                    cnt = 0
                End If

                sw.PrintLine("#----------------------------------------------")
                sw.PrintLine("END" & "".PadRight(cnt, ","c))

            Case 1
                Call CsvFil.FIL_CloseCsv(sw, p_ItemCount)

        End Select

    End Sub
#End Region

#Region "イベントメソッド"
    ''' <summary>
    ''' Both timers are stopped before Close so that no tick runs against a form that is closing.
    ''' </summary>
    Private Sub bye()
        Timer1.Enabled = False
        Timer2.Enabled = False
        Me.Close()
    End Sub

    Private Sub CmdInfomation_Click()
        Dim tmp As String = "ini\def\"
        ' The info PDF path is built from the "ini\def\" folder plus the fit-gain info file name,
        ' then expanded by UTY_AppDataFullPath.
        Dim pdfname As String = UTY_AppDataFullPath(tmp + GLB_GetInfoFilePath(Glb0.InfoFile.FitGain, True))
        Panaterm.dsp_pdf(pdfname)
    End Sub
#End Region

#Region "ボトムレイヤ"
    Private Sub RepaintPA()
        ' The redraw is deferred: enabling TimReDisp lets its tick do the work after the current
        ' event finishes.
        Me.TimReDisp.Enabled = True
    End Sub

    Private Sub TimReDisp_Tick(eventSender As Object, eventArgs As EventArgs) Handles TimReDisp.Tick
        ' TimReDisp acts as a one-shot timer. The current cell is set only when loading is done
        ' and ReDispFitGain is not running (StopFlg).
        TimReDisp.Enabled = False
        If Not StopFlg AndAlso LoadFlg Then
            CurCellSet(SelectRigidity, SelectMode)
        End If
    End Sub
#End Region

#Region "リアルタイムオートチューニング実行"
    Private Sub Timer1_Tick(eventSender As Object, eventArgs As EventArgs) Handles Timer1.Tick

        ' The timer is stopped while it works so a nested tick cannot start, for example during
        ' DoEvents. The early returns for a hidden form, a closing form or an error leave it
        ' stopped for good.
        Timer1.Enabled = False
        If Not Me.Visible Then Return

        ' DoEvents handles pending messages, so other handlers can run before the polling step.
        Application.DoEvents()

        If Panaterm.IsCloseGoing(Timer1) Then Exit Sub
        If GLB15.ErrorClose Then Exit Sub

        ' While communication is locked, the tick just re-arms itself and tries again on the next
        ' interval.
        If COM_IsLock() Then
            Timer1.Enabled = True
            Exit Sub
        End If

        RealtimeRecvFitGain()

        Timer1.Enabled = True
    End Sub

    Private Sub RealtimeRecvFitGain()
        Dim ext As Boolean = False

        ' Clearing Timer1.Tag matters because Timer2 skips its redraw for as long as this flag is
        ' True.
        If Timer1.Tag Then
            Timer1.Tag = False
        End If

        ' Step1 and Step5 do nothing here. Step2 runs the movement pattern, Step3 runs the
        ' fit-gain measurement while Step3ExeFlg is set, and Step4 reads back parameters.
        Select Case m_StatusStep
            Case StatusStep.Step1
            Case StatusStep.Step2
                move_pattern.Execute(True)
            Case StatusStep.Step3
                If Step3ExeFlg Then
                    ' A True result from Execute marks the measurement run as finished. The
                    ' recommendation for the current data is still recorded below in the same
                    ' pass.
                    If fg_result.Execute() Then
                        ext = True
                    End If

                    Dim lw As New List(Of Double)
                    ' SetRecommData fills lw. When it succeeds, a candidate is added and the list
                    ' is sorted again, so fg_choice stays ordered after every insert.
                    If SetRecommData(fg_result.at_data, lw) Then
                        fg_choice.Add(New fgdata(fg_result.at_data.at_rigidity, fg_result.at_data.at_mode, lw))
                        fg_choice.Sort(AddressOf SortRecommData)
                    End If

                    ' At the end of the run, Step3EndFlg is set and Step3ExeFlg is cleared, which
                    ' stops later ticks from executing. Until then, TransMode is called once at
                    ' least one candidate exists.
                    If ext Then
                        Step3EndFlg = True
                        Step3ExeFlg = False
                    ElseIf Not Step3EndFlg AndAlso fg_choice.Count > 0 Then
                        fg_result.TransMode()
                    End If
                End If
            Case StatusStep.Step4
                RecvParameter()
            Case StatusStep.Step5
        End Select
    End Sub
#End Region

#Region "再表示処理 1/23"
    Private Sub Timer2_Tick(eventSender As Object, eventArgs As EventArgs) Handles Timer2.Tick
        Timer2.Enabled = False
        If Not Me.Visible Then Return

        Application.DoEvents()

        ' While Timer1.Tag is True, no redraw happens and the timer just re-arms. A True
        ' Timer2.Tag is used up to skip exactly one redraw cycle.
        If Timer1.Tag = True Then
            '実行中には表示処理を行わない
            Timer2.Enabled = True
        ElseIf Timer2.Tag = True Then
            Timer2.Tag = False
            Timer2.Enabled = True
        Else
            If Panaterm.IsCloseGoing(Timer2) Then Exit Sub
            ' When GLB15.ErrorClose is set, the timer is not re-armed, so redisplay stops.
            If Not GLB15.ErrorClose Then
                If COM_IsLock() Then
                    Timer2.Enabled = True
                    Exit Sub
                End If
                ' Visibility is checked again because DoEvents and the lock check come between
                ' here and the first check.
                If Not Me.Visible Then Exit Sub
                ReDispFitGain()
                Timer2.Enabled = True
            End If
        End If
    End Sub

    '------------------------------------------------------------------------------------
    '   機能： Display更新
    '   
    '   引数： なし
    '  
    '   戻値： なし
    '------------------------------------------------------------------------------------
    Private Sub ReDispFitGain()
        ' StopFlg keeps ReDispFitGain from running twice at once. TimReDisp_Tick also reads it, so
        ' cell selection waits while a redraw is in progress.
        If StopFlg Then Exit Sub
        StopFlg = True

        '各種ステータス項目の設定
        Select Case m_StatusStep
            Case StatusStep.Step2
                ReDispFitGain_Step2()
            Case StatusStep.Step3
                ' After a run ends, each checked command button causes one chart redraw and is
                ' then unchecked, so the next tick does not redraw again. After CmdFitGain,
                ' CmdRetryAll.Tag is set True.
                If Step3ExeFlg Then
                    ReDispFitGain_Chart()
                ElseIf CmdFitGain.Checked Then
                    ReDispFitGain_Chart()
                    CmdFitGain.Tag = False
                    CmdRetryAll.Tag = True
                    CmdFitGain.Checked = False
                ElseIf CmdRetry.Checked Then
                    ReDispFitGain_Chart()
                    CmdRetry.Tag = False
                    CmdRetry.Checked = False
                ElseIf CmdRetryAll.Checked Then
                    ReDispFitGain_Chart()
                    CmdRetryAll.Enabled = False
                    CmdRetryAll.Checked = False
                Else
                    ReDispFitGain_Select()
                End If
            Case StatusStep.Step4
            ' Every step other than Step2, Step3 and Step4 redraws the initial parameter map.
            Case Else
                SetFitGainMap_Init()       'パラメータマップ反映
        End Select

        StopFlg = False
    End Sub

    Private Sub ReDispFitGain_Step2()
        Dim status As FG.Status
        Dim max As String = ""
        Dim avg As String = ""
        Dim min As String = ""

        ' GetStatus fills max, avg and min through ByRef arguments and returns the status. Cast to
        ' an integer, the status indexes both GLB_FitGainStep2 and the rows of dgvStep2.
        status = move_pattern.GetStatus(max, avg, min)

        SetRigidityAndMode(move_pattern.at_rigidity, move_pattern.at_mode)

        SetFitGainMap_Step2(move_pattern.at_data(0), status)

        lblStep2_Sta.Text = GLB_FitGainStep2(CInt(status)).Status
        Try
            ' If no color can be read for this status, the label falls back to Color.Empty.
            lblStep2_Sta.BackColor = GLB_FitGainStep2(CInt(status)).Color
        Catch ex As Exception
            'エラー色がない場合デフォルトに戻す
            lblStep2_Sta.BackColor = Color.Empty
        End Try

        ' When a box caption is empty, the caption label is cleared and the value shows the blank
        ' resource text instead of the measured string.
        If GLB_FitGainStep2(CInt(status)).Box1 <> "" Then
            lblStep2_MaxLbl.Text = GLB_FitGainStep2(CInt(status)).Box1
            lblStep2_Max.Text = max
        Else
            lblStep2_MaxLbl.Text = ""
            lblStep2_Max.Text = GLB15.rm.GetString("FrmFitGain_lblStep2_Blank")
        End If
        If GLB_FitGainStep2(CInt(status)).Box2 <> "" Then
            lblStep2_AvgLbl.Text = GLB_FitGainStep2(CInt(status)).Box2
            lblStep2_Avg.Text = avg
        Else
            lblStep2_AvgLbl.Text = ""
            lblStep2_Avg.Text = GLB15.rm.GetString("FrmFitGain_lblStep2_Blank")
        End If
        If GLB_FitGainStep2(CInt(status)).Box3 <> "" Then
            lblStep2_MinLbl.Text = GLB_FitGainStep2(CInt(status)).Box3
            lblStep2_Min.Text = min
        Else
            lblStep2_MinLbl.Text = ""
            lblStep2_Min.Text = GLB15.rm.GetString("FrmFitGain_lblStep2_Blank")
        End If
        ' Only the grid row whose index equals the status stays visible.
        For i As Integer = 0 To dgvStep2.RowCount - 1
            If i = CInt(status) Then
                dgvStep2.Rows(i).Visible = True
            Else
                dgvStep2.Rows(i).Visible = False
            End If
        Next
        ' This scans GLB_FitGainStep1(3) from the end for the first No below the current
        ' rigidity. If none matches, InitRigidity is unchanged. The pattern is then rebuilt from
        ' the new initial values.
        If status = FG.Status.DOWN Then
            ' 限界になった場合は1つ前の剛性に変更
            With GLB_FitGainStep1(3)
                ' For example, with input numbers 10, 12 and 14 and a current rigidity of 14, the
                ' scan skips 14 and picks 12.
                For i As Integer = .input.Length - 1 To 0 Step -1
                    If .input(i).No < move_pattern.at_rigidity Then
                        InitRigidity = .input(i).No
                        Exit For
                    End If
                Next
            End With
            InitRigidityAndMode()
            ' Replacing move_pattern with a new FitGainChk built from the lowered InitRigidity
            ' makes the next Step2 Execute start from the new rigidity.
            move_pattern = New FitGainChk(CInt(nudStep1_INP.Value), CInt(nudStep1_Count.Value), InitRigidity, InitLevel, InitMode)
        End If
    End Sub

    Private Sub ReDispFitGain_Chart()
        Dim rgl As New List(Of Integer)
        Dim mdl As New List(Of Integer)
        Dim rgmin As New List(Of Double)
        Dim rgmax As New List(Of Double)
        Dim rgavg As New List(Of Double)
        ' axcnt is the key of the selected Y-axis item. Only a key of 1 shows the time annotation,
        ' placed at nudStep1_Time.
        Dim axcnt As Int32 = cobStep3_AxisY.Items(SelectDataIndex).Key

        Disp_GraphTitleAndLabel()

        ' The range series plots each rigidity in rgl against its min and max, and the point
        ' series plots mdl against the averages. When GetRigidity returns False, the chart data is
        ' left as it was.
        If fg_result.GetRigidity(rgl, rgmin, rgmax, mdl, rgavg, axcnt) Then
            rg_chart.Series(m_Range).Points.DataBindXY(rgl, rgmin, rgmax)
            rg_chart.Series(m_Point).Points.DataBindXY(mdl, rgavg)
        End If

        Try
            If sel_rg_index >= 0 Then
                ' The old highlight is cleared before the new index is found by looking up the
                ' current rigidity value in rgl. An out-of-range index or any exception resets the
                ' selection to -1.
                rg_chart.Series(m_Range).Points(sel_rg_index).Color = Nothing
            End If
            sel_rg_index = rgl.IndexOf(Me(FG.Step1.Rigidity))
            If sel_rg_index >= rg_chart.Series(m_Range).Points.Count Then
                sel_rg_index = -1
            End If
        Catch ex As Exception
            sel_rg_index = -1
        End Try
        If axcnt = 1 AndAlso rg_chart.Series(m_Range).Points.Count > 0 Then
            rg_chart.Annotations(m_Time).AnchorY = nudStep1_Time.Value
            rg_chart.Annotations(m_Time).Visible = True
        Else
            rg_chart.Annotations(m_Time).Visible = False
        End If

        ' The mode chart is filled only after the step-3 run has ended, using the selected
        ' rigidity. Before that it is cleared and its selection reset.
        If Step3EndFlg Then
            rgl.Clear()
            rgmin.Clear()
            rgmax.Clear()
            mdl.Clear()
            rgavg.Clear()
            If fg_result.GetMode(rgl, rgmin, rgmax, mdl, rgavg, axcnt, SelectRigidity) Then
                md_chart.Series(m_Range).Points.DataBindXY(rgl, rgmin, rgmax)
                md_chart.Series(m_Point).Points.DataBindXY(mdl, rgavg)
            End If

            Try
                If sel_md_index >= 0 Then
                    md_chart.Series(m_Range).Points(sel_md_index).Color = Nothing
                End If
                sel_md_index = rgl.IndexOf(Me(FG.Step1.Mode))
                If sel_md_index >= md_chart.Series(m_Range).Points.Count Then
                    sel_md_index = -1
                End If
            Catch ex As Exception
                sel_md_index = -1
            End Try
            If axcnt = 1 AndAlso md_chart.Series(m_Range).Points.Count > 0 Then
                md_chart.Annotations(m_Time).AnchorY = nudStep1_Time.Value
                md_chart.Annotations(m_Time).Visible = True
            Else
                md_chart.Annotations(m_Time).Visible = False
            End If
        Else
            ClrChartSeriesData(ChartNo.Mode)
            sel_md_index = -1
        End If

        ' Rebinding replaces the chart points, so the selection highlight is set again only after
        ' all binding and the map update are done.
        SetFitGainMap_Chart()

        If sel_rg_index >= 0 Then
            rg_chart.Series(m_Range).Points(sel_rg_index).Color = m_SelectionDataColor
        End If
        If sel_md_index >= 0 Then
            md_chart.Series(m_Range).Points(sel_md_index).Color = m_SelectionDataColor
        End If

    End Sub

#End Region

End Class
End Namespace
