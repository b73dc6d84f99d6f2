' Applies edits from the settings grid to the parameter table GLB_user_data and redraws the grid
' and the rate combo box from that table. One-shot timers defer message boxes and redraws, and
' menu handlers save, receive and send the parameters. An edit flows from UpdateOnePara, which
' turns the selected row into a raw new value and an old value, into CngPmtVal. CngPmtVal reloads
' the current value when a port is open, writes and sends the new one, reads it back, then
' rewrites the row's Value and oValue cells. ReDisp_DataGridView later rebuilds every row by the
' same rules, using the same lookup and scaling helpers so that shown and stored values map both
' ways. The ActiVate helpers switch a timer on only while the settings tab is present and the
' timer is idle, and each Tick handler switches its own timer off first, so repeated requests
' collapse into one run.
Option Explicit On

Imports System.Runtime.InteropServices

Namespace Project1
Partial Friend Class FrmRtexCom
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Converts the row at dgvSelRow into a raw new value and a raw old value and passes both to
    ''' CngPmtVal. newValue is read only for code rows. Any exception is swallowed, so an error
    ''' before CngPmtVal is reached means nothing is written.
    ''' </summary>
    Private Sub UpdateOnePara(Optional ByVal newValue As Integer = 0)

        Try
            Dim Index As Integer
            Dim wkVal As Double, wkOVal As Double
            Dim DefAssort As Integer, DefNo As Integer, DefBit As Integer

            'データグリッドビューの行がない場合
            If dgvSetting.RowCount = 0 Then Exit Sub
            'データグリッドビューが選択されていない場合
            If dgvSetting.CurrentCell.RowIndex < 0 Then Exit Sub

            '初期化
            DefAssort = 0
            DefNo = 0
            DefBit = 0

            ' Rows are addressed by dgvSelRow; the checks above only confirm that the grid has
            ' rows and a current cell.
            With dgvSetting.Rows(dgvSelRow)

                Select Case .Cells(ColItem.Kind).Value
                    Case KIND_COMBO

                        ' wkVal is still 0 here, so if CmbItemToValue finds no entry whose text
                        ' matches the shown item, the new value stays 0.
                        Dim wkIntVal As Integer = CInt(wkVal)
                        Call CmbItemToValue(wkIntVal, CStr(.Cells(ColItem.Name).Value), CStr(.Cells(ColItem.Value).FormattedValue))
                        wkVal = CDbl(wkIntVal)
                        wkOVal = CDbl(.Cells(ColItem.oValue).Value)

                        ' For a bit row both values become the whole stored word. The old value is
                        ' the word as it is now, and the new value is that word with bit Cells(ColItem.Bit)
                        ' set or cleared.
                        If .Cells(ColItem.Type).Value = TYPE_BIT Then
                            DefAssort = CInt(.Cells(ColItem.Assort).Value)
                            DefNo = CInt(.Cells(ColItem.No).Value)
                            wkOVal = CInt(GLB_user_data(DefAssort, DefNo))
                            DefBit = CInt(.Cells(ColItem.Bit).Value)
                            ' Example: for bit 3 of a stored word of 5, a combo value of 1 gives
                            ' 13 and a value of 0 gives 5 again.
                            If CInt(wkVal) = 1 Then
                                wkVal = SetParaBit(DefAssort, DefNo, DefBit, BitSet.bitON)
                            Else
                                wkVal = SetParaBit(DefAssort, DefNo, DefBit, BitSet.bitOFF)
                            End If
                        End If

                    ' Spin rows show a scaled number; dividing by the row's scale gives the raw
                    ' integer for both values, e.g. a shown 12.5 with scale 0.1 becomes 125.
                    Case KIND_SPIN
                        'コントロールの現在の値を物理に変換する
                        wkVal = GetTruthValue(CDbl(.Cells(ColItem.Value).Value), CDbl(.Cells(ColItem.Scale).Value))
                        wkOVal = GetTruthValue(CDbl(.Cells(ColItem.oValue).Value), CDbl(.Cells(ColItem.Scale).Value))

                    ' Code rows take the raw value from the caller and compare it with the raw
                    ' code kept in oValue.
                    Case KIND_CODE
                        wkVal = newValue
                        wkOVal = CDbl(.Cells(ColItem.oValue).Value)
                    ' Title rows carry no parameter, so nothing is written and limits are not
                    ' rechecked.
                    Case KIND_TITLE
                        Exit Sub
                End Select

            End With

            Call CngPmtVal(dgvSelRow, wkVal, wkOVal)

            ' Runs after every write attempt, including one where CngPmtVal returned early because
            ' the value was unchanged.
            SetLimitSetting()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes the raw value Val to the parameter behind grid row Index, sends it when a port is
    ''' open, then redraws that row from GLB_user_data. Without a port the table is first reset to
    ''' oVal, so the comparison below tests the edit against the value shown before it. With a port,
    ''' the current value is read from the device instead. If the value already equals Val, the
    ''' method returns before anything is written or redrawn. A failed check or send puts back the
    ''' value held before the write, rounded to an Integer.
    ''' </summary>
    Private Sub CngPmtVal(ByVal Index As Object, ByVal Val As Object, ByVal oVal As Object)


        Try
            Dim Assort As Short = CShort(dgvSetting.Rows(CInt(Index)).Cells(ColItem.Assort).Value)
            Dim No As Short = CShort(dgvSetting.Rows(CInt(Index)).Cells(ColItem.No).Value)
            Dim OldVal As Integer
            Dim SendToDriver As Boolean
            Dim wkVal As Double

            ' User level 2 or above is needed before a system parameter is written at all; the
            ' flag is also passed to the group-parameter receive and send calls.
            If GLB_UserLevel >= 2 Then
                SendToDriver = True
            Else
                SendToDriver = False
            End If

            '書込実行
            If GLB_Port = False Then
                GLB_user_data(Assort, No) = CDbl(oVal)
            Else
                ' Attribute 8 selects the system-parameter receive call; every other parameter is
                ' read through the group-parameter call.
                If PMT_ChkAtr(Assort, No, 8) Then    'システムパラメータ 
                    Call MSDA_cmd.MSDA_RecvOneSysPara(Assort, No)
                Else                                        'アプリケーションパラメータ
                    Call MSDA_cmd.MSDA_RecvOneGpPara(Assort, No, SendToDriver)
                End If
            End If

            '変更された値と今の値を比べ同じだったら終り
            If GLB_user_data(Assort, No) = Val Then Exit Sub

            'OKマークをつけた時にNGだったら戻すために退避しておく   ---------（1/20）
            OldVal = CInt(GLB_user_data(Assort, No))

            'パラメータ個別の書込み転送
            '.Read_Onlyを除く
            If Not PMT_ChkAtr(Assort, No, 384) Then

                ' System parameters, marked by attribute 8, are written only when SendToDriver is
                ' set; application parameters are written at every user level.
                If PMT_ChkAtr(Assort, No, 8) Then
                    'パンタシステムパラメータ書込
                    If SendToDriver Then

                        ' PMT_SetValue runs whether or not a port is open; only the send below
                        ' depends on GLB_Port.
                        Void = PMT_SetValue(Assort, No, CDbl(Val))

                        If GLB_Port <> False Then

                            Dim bWhCmd As Boolean = True
                            Dim strWh As String = rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString
                            If MSD_check(bWhCmd, strWh) Then
                                ' After a successful send the parameter is read back, so the table
                                ' holds what the device returned. Parameters with attribute 16
                                ' also arm TimShowInit, which shows a notice later.
                                If MSDA_cmd.MSDA_SendOneSysPara(Assort, No) Then

                                    'ゲイン読直し                                        
                                    Call MSDA_cmd.MSDA_RecvOneSysPara(Assort, No)

                                    '内部ゲインのチェック
                                    If (PMT_ChkAtr(Assort, No, 16)) Then
                                        ActiVateTimShowInit()
                                    End If
                                Else

                                    '2014.10.29変更
                                    GLB_user_data(Assort, No) = OldVal

                                End If
                            Else

                                '2014.10.29変更
                                GLB_user_data(Assort, No) = OldVal

                            End If
                        End If
                    End If
                Else
                    'パンタアプリケーションパラメータ書込
                    Void = PMT_SetValue(Assort, No, CDbl(Val))

                    ' Same check, send, read-back and restore sequence as for system parameters,
                    ' except that the group calls also take SendToDriver.
                    If GLB_Port <> False Then

                        Dim bWhCmd As Boolean = True
                        Dim strWh As String = rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString
                        If MSD_check(bWhCmd, strWh) Then

                            If MSDA_cmd.MSDA_SendOneGpPara(Assort, No, SendToDriver) Then

                                'ゲイン読直し                                        
                                Call MSDA_cmd.MSDA_RecvOneGpPara(Assort, No, SendToDriver)

                                '内部ゲインのチェック
                                If (PMT_ChkAtr(Assort, No, 16)) Then
                                    ActiVateTimShowInit()
                                End If
                            Else

                                '2014.10.29変更
                                GLB_user_data(Assort, No) = OldVal
                            End If
                        Else
                            '2014.10.29変更
                            GLB_user_data(Assort, No) = OldVal
                        End If
                    End If


                End If

            End If

            '表示データの書換え
            With dgvSetting.Rows(CInt(Index))

                ' Reached only when the value differed from Val, so a failed send shows the
                ' restored old value here.
                Select Case .Cells(ColItem.Kind).Value

                    Case KIND_COMBO
                        Dim wkIntVal As Integer = 0
                        Dim wkStrVal As String = ""
                        '（１）コンボボックスへの反映
                        If .Cells(ColItem.Type).Value = TYPE_BIT Then

                            ' Cells(ColItem.oValue) keeps the value as it is displayed: 0 or 1 for a bit row,
                            ' the raw value for other combo and code rows, and the scaled value
                            ' for spin rows. UpdateOnePara reads it back on the same terms.
                            If ChkParaBit(GLB_user_data(Assort, No), CInt(.Cells(ColItem.Bit).Value)) = BitSet.bitON Then
                                .Cells(ColItem.oValue).Value = 1
                                wkIntVal = 1
                            Else
                                .Cells(ColItem.oValue).Value = 0
                                wkIntVal = 0
                            End If
                        Else
                            .Cells(ColItem.oValue).Value = GLB_user_data(Assort, No)
                            wkIntVal = CInt(GLB_user_data(Assort, No))
                        End If


                        ' Turns the stored number back into the combo text; if no entry has that
                        ' SetValue, the cell is set to an empty string.
                        Call ValueToCmbItem(wkStrVal, CStr(.Cells(ColItem.Name).Value), CStr(wkIntVal))
                        .Cells(ColItem.Value).Value = wkStrVal

                    ' Spin rows show raw times scale, e.g. raw 125 with scale 0.1 shows 12.5, and
                    ' oValue receives the same scaled number.
                    Case KIND_SPIN
                        '（２）スピンコントロールへの反映
                        .Cells(ColItem.Value).Value = GetScalingValue(GLB_user_data(Assort, No), CDbl(.Cells(ColItem.Scale).Value))
                        .Cells(ColItem.oValue).Value = .Cells(ColItem.Value).Value

                    ' Code rows show the looked-up name and unit but keep the raw code in oValue
                    ' for the next comparison.
                    Case KIND_CODE
                        .Cells(ColItem.Value).Value = GetRTEXTypeCodeText(CInt(GLB_user_data(Assort, No)))
                        .Cells(ColItem.oValue).Value = GLB_user_data(Assort, No)

                    Case KIND_TITLE
                        '処理なし

                End Select

            End With

        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Finds the grid row whose Index cell equals tIndex by a linear scan. It returns True with
    ''' retIndex set for the first match. When nothing matches or the grid is empty, it returns
    ''' False and leaves retIndex as it was.
    ''' </summary>
    Private Function GetIndexOfDGV(ByVal tIndex As Integer, ByRef retIndex As Integer) As Boolean
        Dim i As Integer
        Dim bRet As Boolean = False

        For i = 0 To dgvSetting.RowCount - 1
            If tIndex = dgvSetting.Rows(i).Cells(ColItem.Index).Value Then
                retIndex = i
                bRet = True
                Exit For
            End If
        Next
        Return bRet
    End Function

    ''' <summary>
    ''' Returns the name and unit of the first GLB_TypeCodeItem entry, scanning 0 through
    ''' GLB_TypeCodeItemCount inclusive, whose Code or CCode equals Value, or the not-defined text
    ''' if none does. CCode is compared only for a nonzero Value, so 0 can match only a Code.
    ''' </summary>
    Private Function GetRTEXTypeCodeText(ByVal Value As Integer) As String
        Dim ret As String = rm.GetString("FrmMonitor_FrmMonitor_NotDefined")
        Dim item As Integer

        For item = 0 To GLB_TypeCodeItemCount
            With GLB_TypeCodeItem(item)
                If .Code = Value Then

                    ret = .Name & " " & .Unit
                    Exit For
                ElseIf (Value <> 0) And .CCode = Value Then

                    ret = .Name & " " & .Unit
                    Exit For
                End If
            End With
        Next

        Return ret
    End Function
    ''' <summary>
    ''' Maps combo text to its number: finds the GLB_RtexSettingItem named Name, then the input
    ''' whose Name equals StrTarget, and writes its SetValue to RetValue. If an item with that name
    ''' lacks the text, later items with the same name are still tried. The function returns False
    ''' and leaves RetValue untouched when nothing matches.
    ''' </summary>
    Private Function CmbItemToValue(ByRef RetValue As Integer, ByVal Name As String, ByVal StrTarget As String) As Boolean
        Dim ret As Boolean = False
        Dim i As Integer, j As Integer
        Dim bLoopExit As Boolean = False

        For i = 0 To GLB_RtexSettingItemCount
            If GLB_RtexSettingItem(i).Name = Name Then
                For j = 0 To GLB_RtexSettingItem(i).Input.Length - 1
                    If GLB_RtexSettingItem(i).Input(j).Name = StrTarget Then
                        RetValue = GLB_RtexSettingItem(i).Input(j).SetValue
                        bLoopExit = True
                        Exit For
                    End If
                Next
            End If
            If bLoopExit Then Exit For
        Next
        ret = bLoopExit
        Return ret
    End Function

    ''' <summary>
    ''' Reverse of CmbItemToValue: finds the input of item Name whose SetValue equals valTarget and
    ''' returns its text in RetStr. Callers pass the number as a string, which is parsed back with
    ''' CDbl before comparing. RetStr is left as it was when nothing matches.
    ''' </summary>
    Private Function ValueToCmbItem(ByRef RetStr As String, ByVal Name As String, ByVal valTarget As String) As Boolean
        Dim ret As Boolean = False
        Dim i As Integer, j As Integer
        Dim bLoopExit As Boolean = False

        For i = 0 To GLB_RtexSettingItemCount
            If GLB_RtexSettingItem(i).Name = Name Then
                For j = 0 To GLB_RtexSettingItem(i).Input.Length - 1
                    If GLB_RtexSettingItem(i).Input(j).SetValue = CDbl(valTarget) Then
                        RetStr = GLB_RtexSettingItem(i).Input(j).Name
                        bLoopExit = True
                        Exit For
                    End If
                Next
            End If
            If bLoopExit Then Exit For
        Next
        ret = bLoopExit
        Return ret
    End Function

    ''' <summary>
    ''' Returns the word stored at (Assort, No) with bit Bit set or cleared; the result is not
    ''' written back to the table.
    ''' </summary>
    Private Function SetParaBit(ByVal Assort As Integer, ByVal No As Integer, ByVal Bit As Integer, ByVal State As BitSet) As Double
        Dim retVal As Double
        Dim lngTarget As Long = 1 << Bit

        '符号付きパラメータの着を処理
        If lngTarget > GLB_ParaMenu(Assort, No).max_data Then
            ' A mask above the parameter's max_data means the parameter is treated as signed, and
            ' negating the mask sets or clears that bit and every bit above it. Example: Bit 15
            ' with max_data 32767 gives a mask of -32768; setting it on 5 yields -32763, and
            ' clearing it on -32763 gives 5 again.
            lngTarget = -lngTarget
        End If

        ' CLng rounds the stored Double to a whole number before the bitwise operation.
        If State = BitSet.bitON Then
            retVal = CLng(GLB_user_data(Assort, No)) Or lngTarget
        Else
            retVal = CLng(GLB_user_data(Assort, No)) And (Not lngTarget)
        End If

        SetParaBit = retVal

    End Function
    ''' <summary>
    ''' Reports whether bit Bit is set in Value after rounding it to a Long. Negative values are
    ''' tested in two's complement, so -32763 reports bit 15 as on.
    ''' </summary>
    Private Function ChkParaBit(ByVal Value As Double, ByVal Bit As Integer) As BitSet
        Dim _ChkParaBit As BitSet
        Dim lngTarget As Long = 1 << Bit

        If (CLng(Value) And lngTarget) <> 0 Then
            _ChkParaBit = BitSet.bitON
        Else
            _ChkParaBit = BitSet.bitOFF
        End If

        Return _ChkParaBit
    End Function
    ''' <summary>
    ''' Converts a raw value to its displayed form by multiplying by the row's scale.
    ''' </summary>
    Private Function GetScalingValue(ByVal TruthValue As Double, ByVal Scaling As Double) As Double
        Return TruthValue * Scaling
    End Function

    ''' <summary>
    ''' Converts a displayed value back to a raw integer by dividing by the scale, clamping the
    ''' quotient to the Integer range and rounding with CInt, which sends halves to the even
    ''' neighbour. Example: 12.5 with scale 0.1 gives 125, while 2.5 and 3.5 with scale 1 give 2 and
    ''' 4. A zero scale with a nonzero value gives an infinite quotient, which is clamped.
    ''' </summary>
    Private Function GetTruthValue(ByVal ScalingValue As Double, ByVal Scaling As Double) As Double
        Dim ret As Double
        ret = ScalingValue / Scaling    '--MOD START 2005.02.16

        'オーバーフローチェック
        If ret > Integer.MaxValue Then
            ret = Integer.MaxValue
        ElseIf ret < Integer.MinValue Then
            ret = Integer.MinValue
        End If

        ret = CInt(ret)                 '--MOD END 2005.02.16

        Return ret

    End Function
    ''' <summary>
    ''' Arms TimShowInit only while the settings tab is present and the timer is idle, so a notice
    ''' already pending is not queued twice.
    ''' </summary>
    Private Sub ActiVateTimShowInit()
        '更新確認が出ているときは、新しく表示しない
        '2015.2.16
        If TabRTEX.TabPages.Contains(tpSetting) And Not TimShowInit.Enabled Then
            TimShowInit.Enabled = True
        End If
    End Sub
    Private Sub ActiVateTimShowDataSource()

        If TabRTEX.TabPages.Contains(tpSetting) And Not TimShowDataSource.Enabled Then
            TimShowDataSource.Enabled = True
        End If
    End Sub

    Private Sub ActivateTimShowNotSend()
        If TabRTEX.TabPages.Contains(tpSetting) And Not TimShowNotSend.Enabled Then
            TimShowNotSend.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' A redraw requested while one is already pending is absorbed by that pending tick.
    ''' </summary>
    Private Sub ActivateTimReDisp()
        If TabRTEX.TabPages.Contains(tpSetting) And Not TimReDisp.Enabled Then
            TimReDisp.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Shows the notice requested through ActiVateTimShowInit; switching the timer off first makes
    ''' each request fire once.
    ''' </summary>
    Private Sub TimShowInit_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimShowInit.Tick
        TimShowInit.Enabled = False

        MsgBox(rm.GetString("FrmPara_FrmPara_TimShowValidAfterBoot_Tick_Mess").ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmPara_FrmPara_TimShowValidAfterBoot_Tick_Title").ToString) 'Added 2004.03.12

    End Sub
    ''' <summary>
    ''' Always requests a grid redraw, and requests the not-sent notice only when ComResume is
    ''' False.
    ''' </summary>
    Private Sub TimShowDataSource_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimShowDataSource.Tick

        TimShowDataSource.Enabled = False

        '再描画
        ActivateTimReDisp()

        '通信中は送信完了メッセージを阻止
        If ComResume Then Exit Sub

        ActivateTimShowNotSend()
    End Sub

    ''' <summary>
    ''' Shows the not-sent notice when GLB_ParaSync is False and PTM is nonzero. It then shows each
    ''' queued limit message once and empties LimitSettings.
    ''' </summary>
    Private Sub TimShowNotSend_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimShowNotSend.Tick

        TimShowNotSend.Enabled = False
        ' bLimitMsg keeps its value between ticks; while the message boxes are open it stops a
        ' tick that runs during them from showing the same list again.
        Static bLimitMsg As Boolean = False

        ' Not applies to the whole comparison here, so the second test reads as PTM <> 0.
        If Not GLB_ParaSync And Not PTM = 0 Then 'added 2009.03.13
            MsgBox(rm.GetString("FrmPara_FrmPara_TimMsgParaNotSend_Tick_Mess").ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmPara_FrmPara_TimMsgParaNotSend_Tick_Title").ToString)
        End If

        If LimitSettings.Count > 0 And Not bLimitMsg Then
            bLimitMsg = True
            Dim ctr As Integer
            For ctr = 0 To LimitSettings.Count - 1
                MsgBox(LimitSettings.Item(ctr), MsgBoxStyle.OkOnly, rm.GetString("FrmRtexCom_FrmRtexCom_TimShowNotSend_Tick_LimitPara_Title"))
            Next
            LimitSettings.Clear()
            bLimitMsg = False
        End If
    End Sub

    ''' <summary>
    ''' Redraws the rate combo box and every grid row from GLB_user_data. StopFlg keeps a second
    ''' redraw from starting while one runs, and nothing is drawn before LoadFlg is set or after the
    ''' form is disposed.
    ''' </summary>
    Private Sub TimReDisp_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimReDisp.Tick
        TimReDisp.Enabled = False
        If StopFlg Then Exit Sub
        If Not LoadFlg Then Exit Sub
        If IsDisposed Then Exit Sub

        StopFlg = True
        '操作不能にする。
        Call EnabledSwitch(False)

        Call ReDisp_ComboBox()
        Call ReDisp_DataGridView()

        '操作を可能にする。
        Call EnabledSwitch(True)
        StopFlg = False

    End Sub

    ''' <summary>
    ''' Selects the rate entry whose stored values match the current parameters. The loop never
    ''' exits early, so the last matching entry wins, and entry 0 is chosen when none matches.
    ''' </summary>
    Private Sub ReDisp_ComboBox()
        Dim Carrier As Integer
        Dim MinCarrier As Integer = 0

        For Carrier = 0 To GLB_RtexRateDataCount

            With GLB_RtexRateData(Carrier)
                ' For GLB_Model 26, a negative value in the pAssortDef/pNoDef parameter switches
                ' the match from that parameter against SetValue(0) to the pAssortExt/pNoExt
                ' parameter against SetValue(2).
                If GLB_Model = 26 Then
                    If CInt(GLB_user_data(pAssortDef, pNoDef)) > -1 Then
                        If CInt(GLB_user_data(pAssortDef, pNoDef)) = .SetValue(0) And CInt(GLB_user_data(pAssortRate, pNoRate)) = .SetValue(1) Then
                            MinCarrier = Carrier
                        End If
                    Else
                        If CInt(GLB_user_data(pAssortExt, pNoExt)) = .SetValue(2) And CInt(GLB_user_data(pAssortRate, pNoRate)) = .SetValue(1) Then
                            MinCarrier = Carrier
                        End If
                    End If
                Else
                    If CInt(GLB_user_data(pAssortDef, pNoDef)) = .SetValue(0) And CInt(GLB_user_data(pAssortRate, pNoRate)) = .SetValue(1) Then
                        MinCarrier = Carrier
                    End If
                End If
            End With
        Next

        cmbComRate.SelectedIndex = MinCarrier

    End Sub

    ''' <summary>
    ''' Refreshes every row's Value and oValue cells by the same rules CngPmtVal uses for one row,
    ''' then rechecks limits, repaints and restores the selection.
    ''' </summary>
    Private Sub ReDisp_DataGridView()

        Try
            Dim j As Integer, Max As Integer
            Dim wkAssort As Integer
            Dim wkNo As Integer
            Dim bNoUse As Boolean
            Dim tmpIntVal As Integer = 0
            Dim tmpStrVal As String = ""

            Max = dgvSetting.RowCount - 1

            For j = 0 To Max
                With dgvSetting.Rows(j)
                    wkAssort = CInt(.Cells(ColItem.Assort).Value)
                    wkNo = CInt(.Cells(ColItem.No).Value)

                    If .Cells(ColItem.Value).IsInEditMode Then
                        .Cells(ColItem.Value).ReadOnly = True
                        bNoUse = True
                    Else
                        bNoUse = False
                    End If

                    Select Case .Cells(ColItem.Kind).Value

                        Case KIND_COMBO
                            '（１）コンボボックスへの反映
                            If .Cells(ColItem.Type).Value = TYPE_BIT Then
                                If ChkParaBit(GLB_user_data(wkAssort, wkNo), CInt(.Cells(ColItem.Bit).Value)) = BitSet.bitON Then
                                    .Cells(ColItem.oValue).Value = 1
                                    tmpIntVal = 1
                                Else
                                    .Cells(ColItem.oValue).Value = 0
                                    tmpIntVal = 0
                                End If
                            Else
                                .Cells(ColItem.oValue).Value = GLB_user_data(wkAssort, wkNo)
                                tmpIntVal = CInt(GLB_user_data(wkAssort, wkNo))
                            End If

                            Call ValueToCmbItem(tmpStrVal, CStr(.Cells(ColItem.Name).Value), CStr(tmpIntVal))
                            .Cells(ColItem.Value).Value = tmpStrVal

                        Case KIND_SPIN
                            '（２）スピンコントロールへの反映
                            .Cells(ColItem.Value).Value = GetScalingValue(GLB_user_data(wkAssort, wkNo), CDbl(.Cells(ColItem.Scale).Value))
                            .Cells(ColItem.oValue).Value = .Cells(ColItem.Value).Value

                        Case KIND_CODE
                            .Cells(ColItem.Value).Value = GetRTEXTypeCodeText(CInt(GLB_user_data(wkAssort, wkNo)))
                            .Cells(ColItem.oValue).Value = GLB_user_data(wkAssort, wkNo)

                        Case KIND_TITLE
                            '処理なし

                    End Select

                    ' Only cells that were in edit mode at the start are made editable again;
                    ' cells read-only for other reasons stay read-only.
                    If .Cells(ColItem.Value).ReadOnly Then
                        If bNoUse Then
                            .Cells(ColItem.Value).ReadOnly = False
                        End If
                    End If

                End With

            Next

            SetLimitSetting()
            dgvSetting.Refresh()
        Catch ex As Exception
        Finally

            ' Runs even after an error. When the grid is disabled and dgvSelRow is a valid row, it
            ' re-enables the grid, reselects that row and calls SelectSet. Otherwise CmdUpdVal is
            ' switched off.
            If Not dgvSetting.Enabled And dgvSetting.RowCount > dgvSelRow AndAlso dgvSelRow >= 0 Then
                dgvSetting.Enabled = True
                dgvSetting.Rows(dgvSelRow).Selected = True
                SelectSet()

                If dgvSetting.Rows(dgvSelRow).Cells(ColItem.Kind).Value = KIND_CODE _
                    Or dgvSetting.Rows(dgvSelRow).Cells(ColItem.Kind).Value = KIND_TITLE Then

                    CmdUpdVal.Enabled = False
                End If
            Else
                CmdUpdVal.Enabled = False
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation. On OK it sends GLB_RTEX_Para if fOnline is set, raises GLB_RtexComFlg
    ''' and closes the form. Cancel only restores the controls.
    ''' </summary>
    Private Sub MnuPrmHoZon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPrmHoZon.Click
        Static bActive As Boolean = False

        If Not bActive Then
            Try
                Call EnabledSwitch(False)
                Select Case MsgBox(rm.GetString("FrmRtexCom_FrmRtexCom_Para_Confirm"), MsgBoxStyle.OkCancel)
                    Case MsgBoxResult.Ok

                        If fOnline Then
                            Call SendRTEXPara(GLB_RTEX_Para, True)
                        End If

                        GLB_RtexComFlg = True
                        Call Me.Close()
                    Case MsgBoxResult.Cancel
                End Select
            Catch ex As Exception
            Finally
                Call EnabledSwitch(True)
                bActive = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reads the parameters with ReadRTEXPara while the controls are disabled; any error is
    ''' swallowed.
    ''' </summary>
    Private Sub MnuPrmYomiDashi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Static bActive As Boolean = False

        If Not bActive Then
            Try
                Call EnabledSwitch(False)
                Call ReadRTEXPara()
            Catch ex As Exception
            Finally
                Call EnabledSwitch(True)
                bActive = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' tyuu blocks a second receive while one is running. With no Catch, an error from RcvRTEXPara
    ''' still reaches the caller after the controls are re-enabled.
    ''' </summary>
    Private Sub MnuPrmZyuShin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPrmZyuShin.Click
        Static tyuu As Boolean = False

        If Not tyuu Then
            Try
                tyuu = True
                Call EnabledSwitch(False)

                Call RcvRTEXPara(GLB_RTEX_Para, True)
            Finally
                Call EnabledSwitch(True)
                tyuu = False
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Sends GLB_RTEX_Para behind the same re-entry flag as the receive handler, but errors are
    ''' swallowed here.
    ''' </summary>
    Private Sub MnuPrmSouShin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPrmSouShin.Click
        Static tyuu As Boolean = False

        If Not tyuu Then
            Try
                tyuu = True
                EnabledSwitch(False)

                Call SendRTEXPara(GLB_RTEX_Para, True)
            Catch
            Finally
                EnabledSwitch(True)
                tyuu = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sen blocks a nested WriteToEEP call; the controls are not disabled here, and errors are
    ''' swallowed.
    ''' </summary>
    Private Sub MnuEepromKakiKomi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuEepromKakiKomi.Click
        Static Sen As Boolean = False

        If Not Sen Then
            Try
                Sen = True
                Call WriteToEEP()
            Catch ex As Exception
            Finally
                Sen = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Calls StartMeasure directly, without the re-entry flag that the other menu handlers use.
    ''' </summary>
    Private Sub MnuSokuTei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSokuTei.Click

        Call StartMeasure()

    End Sub

End Class
End Namespace
