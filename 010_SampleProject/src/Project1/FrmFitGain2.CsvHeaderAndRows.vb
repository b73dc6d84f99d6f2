' Writes the FitGain2 tuning conditions, parameter lists and measurement results to a CSV file,
' one named group at a time. For each group name, FIL_HeaderCsv writes the group title row and any
' timing and ACCEL INDEX lines, and FIL_PutCsv writes that group's body rows. Most rows are padded
' with commas toward p_ItemCount so the sheet keeps a fixed width. SetAccelIndexData turns a
' Comp_Value into an ACCEL INDEX row, and the two name builders produce "#"-prefixed title lines.
' Step3SelectResult decides in both subs which rigidity result is the main block and which is the
' sub block, so headers and data stay paired.
Option Explicit On
Option Strict Off

Imports System.Windows
Imports System.Windows.Forms.DataVisualization.Charting
Imports my_list = System.Collections.Generic.List(Of Double)
Imports my_color = System.Drawing.Color
Imports my_array = System.Array
Imports System.Math
Imports Lorvolin.Drive.Comm
Imports Minas6ToolComm
Imports System.Resources
Imports FFTTuning
Imports System.Text

Namespace Project1
Partial Friend Class FrmFitGain2
    Inherits System.Windows.Forms.Form

    '* FitGain2パラメータ(Step1 #1)

    '* FitGain2パラメータ(Step5)

    '* FitGain2パラメータ

    '/////////////////////////////////////////////////////////////////////////////////
    '   Step1～4の選択状態哲轍辞導分可能な状態に戻す
    '/////////////////////////////////////////////////////////////////////////////////
    '20210628 調整モード変更
    ' 一旦このまま、選択ボタンをクリック時に別途パラメータ設定
    ' 設定する場所はまた後で検討
    '20220119 初期設定にタイミングは変える

    '最小ニ乗法での静摩擦計算用のセット


    '/////////////////////////////////////////////////////////////////////////////////
    '   測定結果の保存用 !!結果の表示は前パートのmom_1と統一
    '   fg_result_1st:Adaptive Low-omega　First条件でのmom識別結果
    '   fg_result_2nd:Adaptive Low-omega　Second条件でのmom識別結果
    '   fg_result_fric:静止摩擦測定結果
    '   fg_result_md:応答データ測定結果
    '/////////////////////////////////////////////////////////////////////////////////
    'Traditional type

    '/////////////////////////////////////////////////////////////////////////////////
    '   #2-1-6の動作時間記録用
    '/////////////////////////////////////////////////////////////////////////////////

    '/////////////////////////////////////////////////////////////////////////////////
    '   Step5～Step3の応答データ（モード別）
    '/////////////////////////////////////////////////////////////////////////////////

    '/////////////////////////////////////////////////////////////////////////////////
    '   Step5～Step2のImcの値保存用
    '/////////////////////////////////////////////////////////////////////////////////

    ''' <summary>
    ''' SaveParameterについては値保存を実施
    ''' </summary>
    Private Sub FIL_HeaderCsv(ByRef sw As StreamWriterEx, ByRef p_Groupe As String,
                                ByVal p_ItemCount As Integer)

        ' Any statement that raises an error is skipped and the next one runs, so a failed header
        ' line is simply missing from the file and the sub does not stop.
        On Error Resume Next
        Dim Buff As String
        ' The group name fills the first cell and p_ItemCount - 1 commas fill the rest; with
        ' p_ItemCount = 5 this gives "FITGAIN DATA,,,,", which is five cells.
        sw.PrintLine(p_Groupe & "".PadRight(p_ItemCount - 1, ","c))
        Select Case p_Groupe
            Case "FITGAIN COND"

            Case "FITGAIN SAVE PARAMETER"
                'Nop
            Case "FITGAIN DATA"
                ' The timing line is start time, end time and elapsed time. The elapsed TimeSpan
                ' ticks are turned into a DateTime so they print as a clock value, so 75 seconds
                ' prints as "00:01:15", and "HH" wraps for durations of a day or more.
                sw.PrintLine("#" & Step2TimeLog.StartTime.ToString("HH:mm:ss") & ",   " &
                                        Step2TimeLog.EndTime.ToString("HH:mm:ss") & ",   " &
                                        New DateTime(Step2TimeLog.Pass.Ticks).ToString("HH:mm:ss"))

                ' The %MOVEMENT% placeholder in the localized title is replaced with Step2Rotary's
                ' text before the title is written as a comment row.
                Buff = Replace(rm.GetString("CSVFIL_CSVFIL_FitGain2_FitGainDataHeader"), "%MOVEMENT%", Step2Rotary.ToString)
                sw.PrintLine("#" & Buff)  'タイトル出力

            Case "FITGAIN DATA RIGIDITY"

                ' When the second Step 3 measurement is selected, the main rigidity block shows
                ' the second time log. The SUB case below uses the other log, matching the
                ' fg_result_2nd/fg_result_1st swap in FIL_PutCsv.
                If Step3SelectResult = Step3Measure.Second Then
                    sw.PrintLine("#" & Step3TimeLog2.StartTime.ToString("HH:mm:ss") & ",   " &
                                            Step3TimeLog2.EndTime.ToString("HH:mm:ss") & ",   " &
                                            New DateTime(Step3TimeLog2.Pass.Ticks).ToString("HH:mm:ss"))
                Else
                    sw.PrintLine("#" & Step3TimeLog1.StartTime.ToString("HH:mm:ss") & ",   " &
                                            Step3TimeLog1.EndTime.ToString("HH:mm:ss") & ",   " &
                                            New DateTime(Step3TimeLog1.Pass.Ticks).ToString("HH:mm:ss"))
                End If
                ' Both rigidity blocks print the same Step3Input acceleration settings, because
                ' only the time logs differ between the main and sub results.
                sw.PrintLine(SetAccelIndexData(Step3Input))
            Case "FITGAIN DATA RIGIDITY SUB"
                If Step3SelectResult = Step3Measure.Second Then
                    sw.PrintLine("#" & Step3TimeLog1.StartTime.ToString("HH:mm:ss") & ",   " &
                        Step3TimeLog1.EndTime.ToString("HH:mm:ss") & ",   " &
                                            New DateTime(Step3TimeLog1.Pass.Ticks).ToString("HH:mm:ss"))
                Else
                    sw.PrintLine("#" & Step3TimeLog2.StartTime.ToString("HH:mm:ss") & ",   " &
                                            Step3TimeLog2.EndTime.ToString("HH:mm:ss") & ",   " &
                                            New DateTime(Step3TimeLog2.Pass.Ticks).ToString("HH:mm:ss"))
                End If
                sw.PrintLine(SetAccelIndexData(Step3Input))
            ' Friction and response blocks both take their acceleration settings from Step4Input
            ' but use separate time logs, Step4TimeLogFric and Step4TimeLog.
            Case "FITGAIN DATA FRICTION"
                sw.PrintLine("#" & Step4TimeLogFric.StartTime.ToString("HH:mm:ss") & ",   " &
                                        Step4TimeLogFric.EndTime.ToString("HH:mm:ss") & ",   " &
                                        New DateTime(Step4TimeLogFric.Pass.Ticks).ToString("HH:mm:ss"))
                sw.PrintLine(SetAccelIndexData(Step4Input))

            Case "FITGAIN EST FRIC"
                'Nop
            Case "FITGAIN DATA RESPONSE"
                sw.PrintLine("#" & Step4TimeLog.StartTime.ToString("HH:mm:ss") & ",   " &
                                        Step4TimeLog.EndTime.ToString("HH:mm:ss") & ",   " &
                                        New DateTime(Step4TimeLog.Pass.Ticks).ToString("HH:mm:ss"))
                sw.PrintLine(SetAccelIndexData(Step4Input))
            Case "FITGAIN DATA CHECK"
                sw.PrintLine("#" & Step5TimeLog.StartTime.ToString("HH:mm:ss") & ",   " &
                                        Step5TimeLog.EndTime.ToString("HH:mm:ss") & ",   " &
                                        New DateTime(Step5TimeLog.Pass.Ticks).ToString("HH:mm:ss"))
                sw.PrintLine(SetAccelIndexData(Step5Input))
            Case "FITGAIN EXTCOND"

            Case "FITGAIN EXTDATA"

            Case "PARA DATA"
                'Nop

        End Select
    End Sub
    ''' <summary>
    ''' Builds a title row "#,Name[Unit],Name[Unit],...,&lt;last header&gt;" from the first
    ''' GLB_FG_SettingCount entries of GLB_FG_TeuSetting. With two settings it gives
    ''' "#,A[u1],B[u2],&lt;last&gt;", and with zero settings it gives "#,&lt;last&gt;".
    ''' </summary>
    Private Function SetAccelIndexName() As String
        Dim Buff As New System.Text.StringBuilder
        Buff.Length = 0
        Buff.Append("#")
        For i = 0 To GLB_FG_SettingCount - 1
            Buff.Append(",")
            Buff.Append(GLB_FG_TeuSetting(i).ItemName)
            Buff.Append("[")
            Buff.Append(GLB_FG_TeuSetting(i).Unit)
            Buff.Append("]")
        Next
        Buff.Append(",")
        Buff.Append(rm.GetString("CSVFIL_CSVFIL_FitGain2_FitGainDataLastHeader"))

        Return Buff.ToString

    End Function
    ''' <summary>
    ''' Formats one ACCEL INDEX row with seven cells: the label, M_Val, T_ALL, V_max, T_Acc, the
    ''' scaled T_FIR and Acc. It is not padded to any item count, and oldInput is only read, never
    ''' changed.
    ''' </summary>
    Private Function SetAccelIndexData(ByRef oldInput As Comp_Value) As String
        Dim Buff As New System.Text.StringBuilder
        Dim buf2 As String = ""
        Dim scale As Double
        '200ms/sの読み替えは UserCS 測定前のコントロールゲイン設定内で行っている

        With GLB_FitGain2Step1(9)
            ' The scale comes from the parameter that entry 9 of GLB_FitGain2Step1 points to, and
            ' only T_FIR is multiplied by it. For example, T_FIR = 20 with scale = 0.1 is written
            ' as "2".
            scale = GetScale(.assortment, .no)
        End With

        Buff.Length = 0
        Buff.Append("ACCEL INDEX")
        Buff.Append(",")
        Buff.Append(oldInput.M_Val)
        Buff.Append(",")
        Buff.Append(oldInput.T_ALL)
        Buff.Append(",")
        Buff.Append(oldInput.V_max)
        Buff.Append(",")
        Buff.Append(oldInput.T_Acc)
        Buff.Append(",")
        ' Only this value is formatted with "g" and JPNCulture; the other fields go through
        ' StringBuilder.Append with its default formatting.
        buf2 = (oldInput.T_FIR * scale).ToString("g", JPNCulture)
        Buff.Append(buf2)
        Buff.Append(",")
        Buff.Append(oldInput.Acc)


        Return Buff.ToString
    End Function

    ''' <summary>
    ''' Builds a "#"-prefixed column-title row. It lists the command-format display names, then the
    ''' names of NF/NW/ND-kind parameters, then the update parameters, then two localized titles. No
    ''' comma follows "#", so "#" shares a cell with the first display name.
    ''' </summary>
    Private Function SetIndexAndParameterName() As String
        Dim Buff As New System.Text.StringBuilder
        Buff.Length = 0
        Buff.Append("#")
        For j = 0 To GLB_RealtimeAutoTuningCommandFormatCount - 1
            Buff.Append(GLB_RealtimeAutoTuningCommandFormat(j).DispName)
            Buff.Append(",")
        Next

        For i = 0 To GLB_FitGain2ParameterCount - 1
            With GLB_FitGain2Parameter(i)
                ' This is the same NF/NW/ND filter that FIL_PutCsv uses for "FITGAIN SAVE
                ' PARAMETER", so these names come in the same order as those saved parameter rows.
                If .Kind = "NF" OrElse .Kind = "NW" OrElse .Kind = "ND" Then
                    Buff.Append(GLB_ParaMenu(.assortment, .no).Name)
                    Buff.Append(",")
                End If

            End With
        Next

        For i = 0 To GLB_FG_UpdateParaCount - 1
            Buff.Append(GLB_FG_UpdatePara(i).Name)
            Buff.Append(",")
        Next

        Buff.Append(rm.GetString("CSVFIL_CSVFIL_FitGain2_SetIndexAndParameterName"))
        Buff.Append(",")
        Buff.Append(rm.GetString("FrmTrbl_FrmTrbl_Status"))

        Return Buff.ToString
    End Function

    ''' <summary>
    ''' SaveParameterについては値保存を実施
    ''' </summary>
    Private Sub FIL_PutCsv(ByRef sw As StreamWriterEx, ByRef p_Groupe As String,
                            ByVal p_ItemCount As Integer)

        Dim Buff As New System.Text.StringBuilder

        ' size counts the cells or commas already written, so the padding step can add only what
        ' is still needed to reach p_ItemCount.
        Dim size = 0

        ''ステータスバーへ出力内容表示
        Panaterm.UpdStat(rm.GetString("CSVFIL_CSVFIL_Assign_PutCsv_FileWrite").ToString & p_Groupe)

        Select Case p_Groupe
            Case "FITGAIN COND"  '{Formが異なるので注意 ***
                ' The Finally block pads and writes the row even if reading a value throws partway
                ' through, so a partial condition row still appears.
                Try
                    Buff.Length = 0
                    size = 0

                    Buff.Append(Step2Move)
                    Buff.Append(",")
                    size = size + 1

                    Buff.Append(Limit_Vel_MAX)
                    Buff.Append(",")
                    size = size + 1

                    Buff.Append(Step1INP)
                    Buff.Append(",")
                    size = size + 1

                    Buff.Append(Step1Level)
                    Buff.Append(",")
                    size = size + 1

                    Buff.Append(InitRigidity)
                    Buff.Append(",")
                    size = size + 1

                    Buff.Append(InitMode)
                    Buff.Append(",")
                    size = size + 1

                    Buff.Append(Step5Overshoot)
                    Buff.Append(",")
                    size = size + 1

                    Buff.Append(Step5Stabilization)
                    Buff.Append(",")
                    size = size + 1

                    Buff.Append(GLB_RealtimeAutoTuningCommandFormatCount)
                    Buff.Append(",")
                    size = size + 1

                    ' Step3Adaptive is indexed by the selected Step 3 measurement, so only the
                    ' adaptive setting of the chosen result is recorded.
                    Buff.Append(Step3Adaptive(Step3SelectResult))
                    Buff.Append(",")
                    size = size + 1

                    Buff.Append(Step4Search)
                    Buff.Append(",")
                    size = size + 1

                    Buff.Append(Step5ComLevel)
                    Buff.Append(",")
                    size = size + 1

                    ' The last value has no trailing comma, so the row has 13 cells. With
                    ' p_ItemCount = 20 the Finally block adds 7 commas, giving 20 cells, and with
                    ' p_ItemCount of 13 or less nothing is added.
                    Buff.Append(Step5DepthMargin)
                    size = size + 1

                Catch ex As Exception
                Finally
                    ' After this line size holds the number of padding commas rather than the
                    ' count of written cells.
                    size = p_ItemCount - size
                    If size > 0 Then
                        Buff.Append("".PadRight(size, ","c))
                    End If
                    sw.PrintLine(Buff.ToString)
                End Try

                ' Every case jumps to NO_PUTFIL, which is at the end of the sub, so this works
                ' like leaving the Select.
                GoTo NO_PUTFIL
            Case "FITGAIN SAVE PARAMETER"
                'パラメータ値をそのまま吐く→Readでも同じ..

                Dim ItemID As Integer
                ' Only the assortment and number that identify each NF/NW/ND-kind parameter are
                ' written, as "assortment,no," followed by p_ItemCount - 2 padding commas.
                For ItemID = 0 To GLB_FitGain2ParameterCount - 1
                    With GLB_FitGain2Parameter(ItemID)

                        If .Kind = "NF" OrElse .Kind = "NW" OrElse .Kind = "ND" Then


                            Buff.Length = 0
                            Buff.Append(.assortment)
                            Buff.Append(",")
                            Buff.Append(.no)
                            Buff.Append(",")

                            size = p_ItemCount - 2
                            If size > 0 Then
                                Buff.Append("".PadRight(size, ","c))
                            End If

                            sw.PrintLine(Buff.ToString)

                        End If

                    End With
                Next


                ' The update parameters are written after the FitGain2 parameters in the same
                ' two-cell form, matching the name order from SetIndexAndParameterName.
                For ItemID = 0 To GLB_FG_UpdateParaCount - 1
                    Buff.Length = 0
                    Buff.Append(GLB_FG_UpdatePara(ItemID).Assortment)
                    Buff.Append(",")
                    Buff.Append(GLB_FG_UpdatePara(ItemID).No)
                    Buff.Append(",")

                    size = p_ItemCount - 2
                    If size > 0 Then
                        Buff.Append("".PadRight(size, ","c))
                    End If
                    sw.PrintLine(Buff.ToString)
                Next

                GoTo NO_PUTFIL

            Case "FITGAIN DATA"
                'イナーシャ測定データ

                Try
                    '応答データ測定事に,測定時間を吐く
                    Dim testk As Integer = 0
                    Dim x1 As Integer
                    Dim x2 As Double
                    Dim inputIndex As Integer = 0
                    Dim Buff1 As String = ""
                    ' Column MesResultAccNo of each result row holds that row's
                    ' acceleration-setting number; only the columns before it are written as data.
                    Dim accelindex As Integer = MesResultAccNo - 1
                    Dim num As Integer = MesResultCount
                    ' The upper bound is MesResultCount itself, so MesResultCount + 1 rows are
                    ' read.
                    For i = 0 To num
                        x1 = MesInertiaResult(i)(MesResultAccNo)
                        ' An ACCEL INDEX row is emitted whenever the acceleration number changes,
                        ' taking the next entry of InputListStep2. With numbers 1,1,2, entry 0 is
                        ' written before row 0 and entry 1 before row 2. Because testk starts at
                        ' 0, rows numbered 0 at the start get no index row.
                        If testk <> x1 Then
                            sw.PrintLine(SetAccelIndexData(InputListStep2(inputIndex)))
                            testk = x1
                            inputIndex = inputIndex + 1
                        End If
                        Buff.Length = 0
                        size = 0
                        For j = 0 To accelindex
                            ' If one cell fails, the Finally still appends its comma, so the later
                            ' cells keep their columns.
                            Try 'V 5.0.13.8
                                x2 = MesInertiaResult(i)(j)
                                Buff1 = x2.ToString("g", JPNCulture)
                                Buff.Append(Buff1)

                            Catch ex As Exception
                            Finally
                                Buff.Append(",")
                                size = size + 1
                            End Try
                        Next
                        ' Every data cell already carries a trailing comma, so the padding is
                        ' counted in commas: p_ItemCount minus the number of cells written.
                        size = p_ItemCount - size
                        If size > 0 Then
                            Buff.Append("".PadRight(size, ","c))
                        End If

                        sw.PrintLine(Buff.ToString)
                    Next
                Catch ex As Exception
                End Try

                GoTo NO_PUTFIL

            Case "FITGAIN DATA RIGIDITY"
                Try
                    ' When the second measurement is selected, its result list is the main
                    ' rigidity block and the first result goes to the SUB block; otherwise the two
                    ' are swapped. This matches the time logs chosen in FIL_HeaderCsv.
                    If Step3SelectResult = Step3Measure.Second Then
                        SetFitGainResultData(sw, p_ItemCount, fg_result_2nd.at_list)
                    Else
                        SetFitGainResultData(sw, p_ItemCount, fg_result_1st.at_list)
                    End If


                Catch ex As Exception
                End Try
                GoTo NO_PUTFIL

            Case "FITGAIN DATA RIGIDITY SUB"
                Try
                    If Step3SelectResult = Step3Measure.Second Then
                        SetFitGainResultData(sw, p_ItemCount, fg_result_1st.at_list)
                    Else
                        SetFitGainResultData(sw, p_ItemCount, fg_result_2nd.at_list)
                    End If


                Catch ex As Exception
                End Try
                GoTo NO_PUTFIL

            Case "FITGAIN DATA FRICTION"
                Try
                    SetFitGainResultData(sw, p_ItemCount, fg_result_fric.at_list)

                Catch ex As Exception
                End Try
                GoTo NO_PUTFIL

            ' This case has no Try, and the sub has no On Error, so an exception here reaches the
            ' caller. An empty fricChoice writes no rows.
            Case "FITGAIN EST FRIC"
                '静摩擦測定前の摩擦力データ
                Dim fricnum As Integer = fricChoice.Count - 1
                Dim buf1 As String = ""
                Dim buf2 As Double
                Dim buf3 As Double
                For j = 0 To fricnum
                    Buff.Length = 0
                    ' The stored torque is converted with the scale of the parameter referenced by
                    ' LS_vfTrq, while settling_time is written unscaled.
                    buf2 = GetScalingValue(fricChoice(j).vfTrq, GetScale(LS_vfTrq.Assortment, LS_vfTrq.No))

                    buf1 = buf2.ToString("g", JPNCulture)
                    Buff.Append(buf1)
                    Buff.Append(",")
                    buf3 = fricChoice(j).settling_time
                    buf1 = buf3.ToString("g", JPNCulture)
                    Buff.Append(buf1)
                    ' The row has two cells (torque and settling time) with no trailing comma, so
                    ' p_ItemCount - 2 commas complete the row.
                    size = p_ItemCount - 2
                    If size > 0 Then
                        Buff.Append("".PadRight(size, ","c))
                    End If

                    sw.PrintLine(Buff.ToString)
                Next

                GoTo NO_PUTFIL

            Case "FITGAIN DATA RESPONSE"
                'ADRES継続判定用データ記録
                Try
                    '応答データ(モード毎の全応答データ)測定事に,測定時間を吐く
                    SetFitGainResultData(sw, p_ItemCount, fg_result_md.at_list)
                Catch ex As Exception
                End Try
                GoTo NO_PUTFIL
            Case "FITGAIN DATA CHECK"
                'ADRES毎
                Try
                    SetFitGainResultData(sw, p_ItemCount, fg_result_chk.at_list)
                Catch ex As Exception
                End Try
                GoTo NO_PUTFIL

            Case "FITGAIN EXTCOND"

                '追加条件の設定値

                If fg_choice_ExtCond.Count <= 0 Then
                    Exit Sub
                Else
                    Dim EXTCOND_loop = fg_choice_ExtCond.Count - 1
                    For Index1 = 0 To EXTCOND_loop
                        '条件文字列出力
                        sw.PrintLine("COND HEADER" & "," & fg_choice_ExtCond(Index1).Header)

                        ' Each condition writes exactly four Datalist rows, indexes 0 to 3, so
                        ' every Datalist needs at least four entries.
                        For index2 = 0 To 3
                            Buff.Length = 0
                            Buff.Append(fg_choice_ExtCond(Index1).Datalist(index2).No)
                            Buff.Append(",")
                            Buff.Append(fg_choice_ExtCond(Index1).Datalist(index2).Index)
                            Buff.Append(",")
                            Buff.Append(fg_choice_ExtCond(Index1).Datalist(index2).Ext)
                            Buff.Append(",")
                            Buff.Append(fg_choice_ExtCond(Index1).Datalist(index2).Sort)
                            Buff.Append(",")
                            Buff.Append(fg_choice_ExtCond(Index1).Datalist(index2).RestVal)
                            Buff.Append(",")
                            Buff.Append(fg_choice_ExtCond(Index1).Datalist(index2).RestCond)

                            ' Each row has six cells without a trailing comma, so six is
                            ' subtracted from the item count for padding.
                            size = p_ItemCount - 6
                            If size > 0 Then
                                Buff.Append("".PadRight(size, ","c))
                            End If
                            sw.PrintLine(Buff.ToString)
                        Next

                    Next
                End If

                GoTo NO_PUTFIL

            Case "FITGAIN EXTDATA"
                '追加条件の測定データ

                If fg_choice_md_List.Count <= 0 Then
                    Exit Sub
                Else
                    Dim num = GLB_FitGain2Step5DisplayCount - 1
                    Dim EXTCOND_loop = fg_choice_md_List.Count - 1
                    Dim buf1 As String = ""

                    '【応答データ】
                    'fgdata型
                    For index1 = 0 To EXTCOND_loop

                        '条件文字列出力
                        sw.PrintLine("COND HEADER" & "," & fg_choice_ExtCond(index1).Header)

                        For Each item As fgdata In fg_choice_md_List(index1)
                            size = 0
                            Try
                                Buff.Length = 0
                                Buff.Append(item.Rigidity)
                                Buff.Append(",")
                                Buff.Append(item.Mode)
                                Buff.Append(",")
                                Buff.Append(item.Response)

                                ' The three fixed cells are deducted first, then each Data and
                                ' Data2 value deducts one more. With p_ItemCount = 10, three Data
                                ' values and two Data2 values, 2 padding commas remain.
                                size = p_ItemCount - 3
                                For Each elem As Double In item.Data
                                    buf1 = elem.ToString("g", JPNCulture)
                                    Buff.Append(",")
                                    Buff.Append(buf1)
                                    size = size - 1
                                Next
                                For Each elem As Double In item.Data2
                                    buf1 = elem.ToString("g", JPNCulture)
                                    Buff.Append(",")
                                    Buff.Append(buf1)
                                    size = size - 1
                                Next

                            Catch ex As Exception
                            Finally
                                ' Padding and writing happen in Finally, so a record whose values
                                ' fail partway is still written with whatever cells were built.
                                If size > 0 Then
                                    Buff.Append("".PadRight(size, ","c))
                                End If
                                sw.PrintLine(Buff.ToString)
                            End Try
                        Next
                    Next
                End If

                GoTo NO_PUTFIL
            Case "PARA DATA"
                ' Every position flagged in GLB_user_use is written as its two indexes and the
                ' GLB_user_data value; unflagged positions produce no row.
                For i = 0 To 76
                    For j = 0 To 256
                        If GLB_user_use(i, j) Then
                            sw.PrintLine(i & "," & j & "," & GLB_user_data(i, j), ",#" & GLB_ParaMenu(i, j).Name)
                        End If
                    Next
                Next
                GoTo NO_PUTFIL
        End Select
' Jump target for every case. Nothing follows it, so reaching it just ends the sub.
NO_PUTFIL:

    End Sub
End Class
End Namespace
