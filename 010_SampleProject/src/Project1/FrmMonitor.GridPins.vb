' Builds and drives the three-row pin monitor grid on this form and keeps the amplifier values and
' high/low history behind it. GetGridPinData lays out the grid, fills the pin drop-down from the
' pin assignment tables and records each entry as a GridDrop, so pin numbers and list positions
' can be mapped to each other. GetGridPinDataSet then selects the entry matching each g_GetPin
' value, shows amplifier values 23 to 25 and can reset the history. GetAmpValue is the polling
' path: it sends the three selected pins, decodes rcv_buf into GLB_Amplifier and refreshes the
' value column, while PinReSet reseeds the history. GetInformationByte formats the safety byte
' label as binary or hex, and the two change buttons switch between those formats.
Option Strict Off
Option Explicit On

Namespace Project1
Partial Friend Class FrmMonitor
    Inherits System.Windows.Forms.Form

#Region "変数定義"
    '---------------------------------------------------------------------------------------------
    ' Moudule level work variables
    '---------------------------------------------------------------------------------------------

    ' 再生モード用ワークフラグ

    ' 圧入位置決め制御時, ダンパ受信データ利用可能判定用フラグ 2009.01.06-2

    '----------------------------------------------------
    '   高低データ系
    '----------------------------------------------------

#End Region

#Region "PINデータ処理系"
    ''' <summary>
    ''' グリットのプロパティの初期設定、PIN№の取得
    ''' </summary>
    ''' <param name="p_SyoriFlg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetGridPinData(ByVal p_SyoriFlg As Boolean, Optional ByVal HighLowCkear As Boolean = True) As Boolean

        ' Static, so the row count worked out during the layout pass (LoadFlg False) is still
        ' there on later calls with p_SyoriFlg True, where it is compared with GridDataPin.Length.
        Static wGridRowCount As Integer
        Dim intRow As Integer

        Dim RET As Boolean
        Dim ColList As New List(Of GridDrop)

        ' Layout happens only while LoadFlg is False. The grid is placed at the top-left, disabled
        ' and sized from m_BasePinHeight, then given one blank row before the real row count is
        ' set.
        If Not LoadFlg Then

            '---------------------------------------------------------------
            '   行の追加なし
            '---------------------------------------------------------------
            With dvgPinData
                .Left = 0
                .Top = 0
                .Height = m_BasePinHeight

                .Enabled = False
                .RowCount = 1

                intRow = 0
                .Rows(intRow).Cells("dvgCPin").Value = ""
                .Rows(intRow).Cells("dvgCCount").Value = ""

                ' Rows are taken as 30 pixels tall, and one row is given up for the header when
                ' more than one fits. Example: height 125 gives 125\30 = 4, minus 1 = 3 rows.
                ' Height 45 gives 1, which stays 1.
                wGridRowCount = .Height \ 30
                If wGridRowCount > 1 Then wGridRowCount -= 1

                If wGridRowCount > 0 Then
                    .RowCount = wGridRowCount
                    .Rows(0).Selected = True
                End If

                ' Picture1 follows the grid's top edge and is 2 pixels shorter than the grid.
                Picture1.Top = .Top
                Picture1.Height = .Height - 2

            End With
        End If
        ' Columns and the drop-down are rebuilt only when p_SyoriFlg is True. Otherwise the
        ' function ends without assigning a result, so it returns the Boolean default, False.
        If p_SyoriFlg Then

            '---------------------
            '   2008/01/08
            '---------------------
            RET = GetGridPinDataObject()
            Dim wMonitorWidth As Integer = 0

            '---------------------
            '   2008/01/08
            '---------------------
            With dvgPinData
                .Enabled = True
                ' This is a plain inequality test: the row count is replaced by GridDataPin.Length
                ' (3) whenever the layout pass left a different number of rows.
                If Me.GridDataPin.Length > wGridRowCount OrElse Me.GridDataPin.Length < wGridRowCount Then
                    .RowCount = Me.GridDataPin.Length
                End If

                .ColumnHeadersHeight = 30
                .ColumnHeadersDefaultCellStyle = m_ColumnHeadersStyle
                .DefaultCellStyle = m_DefaultCellStyle
            End With
            '--------------------------------------------------------------------------
            '   モニタPIN１
            '--------------------------------------------------------------------------
            With dvgCPin
                .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_PIN_NoHeader").ToString
                .MinimumWidth = 5
                .Width = 100
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .ReadOnly = dvgPinData_ReadOnlyF
                .DropDownWidth = 100
                .MaxDropDownItems = 6
                ' Item 0 is always the localized no-selection text and maps to pin 0 in ColList. A
                ' pin that cannot be found later falls back to this entry.
                .Items.Clear()
                Dim WDataName As String = rm.GetString("FrmMonitor_FrmMonitor_NoSelect").ToString
                Dim WItemId As Integer = 0
                .Items.Insert(WItemId, WDataName)

                ' Items.Insert at WItemId and the GridDrop id use the same counter, so the combo
                ' item index and the position in GridDataDropDown stay equal.
                ColList.Add(New GridDrop(WItemId, 0, ""))
                WItemId += 1
                '------------------------------------------------------
                '   振動圧入
                '------------------------------------------------------
                Dim wPinData As String
                ' Uses the press assignment table when Glb_SignalConvCount > 0 and fPressEnable is
                ' False, otherwise GLB_PinAssign. Both branches apply the same filter and
                ' labelling.
                If Glb_SignalConvCount > 0 AndAlso Me.fPressEnable = False Then
                    For wCount As Integer = 0 To GLB_PinAssign_Press.Length - 1
                        wPinData = GLB_PinAssign_Press(wCount).CommunicationKind
                        ' Only pins whose CommunicationKind equals m_InpCode1 or m_ExpCode1 are
                        ' offered.
                        If wPinData = m_InpCode1 OrElse wPinData = m_ExpCode1 Then
                            ' g_Mode picks which CommunicationSign must be non-blank: 0 Position,
                            ' 1 Speed, 2 Toruku, any other value FullColse. Pins blank in that
                            ' field are skipped. Outside playback the label is DispPinNo followed
                            ' by the sign in parentheses, e.g. "12" and "X1" give "12(X1)". In
                            ' playback (fPlay) it is DispPinNo alone.
                            Select Case Me.g_Mode
                                Case 0
                                    If GLB_PinAssign_Press(wCount).Position.CommunicationSign.Trim = "" Then Continue For
                                    If Me.fPlay Then
                                        WDataName = GLB_PinAssign_Press(wCount).DispPinNo
                                    Else
                                        WDataName = GLB_PinAssign_Press(wCount).DispPinNo & "(" & GLB_PinAssign_Press(wCount).Position.CommunicationSign & ")"
                                    End If
                                    .Items.Insert(WItemId, WDataName)
                                    ' WItemId moves on only when an entry is added, so ids stay
                                    ' gap-free. GetGridPinDataSet relies on this when it uses a
                                    ' found position as a combo item index.
                                    ColList.Add(New GridDrop(WItemId, GLB_PinAssign_Press(wCount).PinNo, WDataName))
                                    WItemId += 1
                                Case 1
                                    If GLB_PinAssign_Press(wCount).Speed.CommunicationSign.Trim = "" Then Continue For
                                    If Me.fPlay Then
                                        WDataName = GLB_PinAssign_Press(wCount).DispPinNo
                                    Else
                                        WDataName = GLB_PinAssign_Press(wCount).DispPinNo & "(" & GLB_PinAssign_Press(wCount).Speed.CommunicationSign & ")"
                                    End If
                                    .Items.Insert(WItemId, WDataName)
                                    ColList.Add(New GridDrop(WItemId, GLB_PinAssign_Press(wCount).PinNo, WDataName))
                                    WItemId += 1
                                Case 2
                                    If GLB_PinAssign_Press(wCount).Toruku.CommunicationSign.Trim = "" Then Continue For
                                    If Me.fPlay Then
                                        WDataName = GLB_PinAssign_Press(wCount).DispPinNo
                                    Else
                                        WDataName = GLB_PinAssign_Press(wCount).DispPinNo & "(" & GLB_PinAssign_Press(wCount).Toruku.CommunicationSign & ")"
                                    End If
                                    .Items.Insert(WItemId, WDataName)
                                    ColList.Add(New GridDrop(WItemId, GLB_PinAssign_Press(wCount).PinNo, WDataName))
                                    WItemId += 1
                                Case Else
                                    If GLB_PinAssign_Press(wCount).FullColse.CommunicationSign.Trim = "" Then Continue For
                                    If Me.fPlay Then
                                        WDataName = GLB_PinAssign_Press(wCount).DispPinNo
                                    Else
                                        WDataName = GLB_PinAssign_Press(wCount).DispPinNo & "(" & GLB_PinAssign_Press(wCount).FullColse.CommunicationSign & ")"
                                    End If
                                    .Items.Insert(WItemId, WDataName)
                                    ColList.Add(New GridDrop(WItemId, GLB_PinAssign_Press(wCount).PinNo, WDataName))
                                    WItemId += 1
                            End Select
                        End If
                    Next
                Else
                    '------------------------------------------------------
                    '   （通常）
                    '------------------------------------------------------
                    For wCount As Integer = 0 To GLB_PinAssign.Length - 1
                        ' Same filtering and labelling as the press branch, applied to the normal
                        ' assignment table.
                        wPinData = GLB_PinAssign(wCount).CommunicationKind
                        If wPinData = m_InpCode1 OrElse wPinData = m_ExpCode1 Then
                            Select Case Me.g_Mode
                                Case 0
                                    If GLB_PinAssign(wCount).Position.CommunicationSign.Trim = "" Then Continue For
                                    If Me.fPlay Then
                                        WDataName = GLB_PinAssign(wCount).DispPinNo
                                    Else
                                        WDataName = GLB_PinAssign(wCount).DispPinNo & "(" & GLB_PinAssign(wCount).Position.CommunicationSign & ")"
                                    End If
                                    .Items.Insert(WItemId, WDataName)
                                    ColList.Add(New GridDrop(WItemId, GLB_PinAssign(wCount).PinNo, WDataName))
                                    WItemId += 1
                                Case 1
                                    If GLB_PinAssign(wCount).Speed.CommunicationSign.Trim = "" Then Continue For
                                    If Me.fPlay Then
                                        WDataName = GLB_PinAssign(wCount).DispPinNo
                                    Else
                                        WDataName = GLB_PinAssign(wCount).DispPinNo & "(" & GLB_PinAssign(wCount).Speed.CommunicationSign & ")"
                                    End If
                                    .Items.Insert(WItemId, WDataName)
                                    ColList.Add(New GridDrop(WItemId, GLB_PinAssign(wCount).PinNo, WDataName))
                                    WItemId += 1
                                Case 2
                                    If GLB_PinAssign(wCount).Toruku.CommunicationSign.Trim = "" Then Continue For
                                    If Me.fPlay Then
                                        WDataName = GLB_PinAssign(wCount).DispPinNo
                                    Else
                                        WDataName = GLB_PinAssign(wCount).DispPinNo & "(" & GLB_PinAssign(wCount).Toruku.CommunicationSign & ")"
                                    End If
                                    .Items.Insert(WItemId, WDataName)
                                    ColList.Add(New GridDrop(WItemId, GLB_PinAssign(wCount).PinNo, WDataName))
                                    WItemId += 1
                                Case Else
                                    If GLB_PinAssign(wCount).FullColse.CommunicationSign.Trim = "" Then Continue For
                                    If Me.fPlay Then
                                        WDataName = GLB_PinAssign(wCount).DispPinNo
                                    Else
                                        WDataName = GLB_PinAssign(wCount).DispPinNo & "(" & GLB_PinAssign(wCount).FullColse.CommunicationSign & ")"
                                    End If
                                    .Items.Insert(WItemId, WDataName)
                                    ColList.Add(New GridDrop(WItemId, GLB_PinAssign(wCount).PinNo, WDataName))
                                    WItemId += 1
                            End Select
                        End If
                    Next
                End If
                ' The finished list is stored in GridDataDropDown. GetGridPinDataSet and
                ' GetHighLowPinNo search it to turn pin numbers into list entries and back.
                Me.GridDataDropDown = ColList.ToArray.Clone
                ' wMonitorWidth adds up the widths of the visible columns (100 + 57 = 157 when
                ' both are visible). Together with m_WidthBasePoint it sizes the first column of
                ' TLPanelDown so the panel fits the grid.
                If .Visible Then wMonitorWidth += .Width
            End With
            '------------------------------------------------------------------
            '   モニタ値"
            '-----------------------------------------------------------------
            With dvgCCount
                .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_PIN_ValueHeader").ToString
                .MinimumWidth = 5
                .Width = 57
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                If .Visible Then wMonitorWidth += .Width
            End With

            dvgPinData.ColumnHeadersDefaultCellStyle = ColumnHeaderDefaultCellStyle
            TLPanelDown.ColumnStyles(0).Width = wMonitorWidth + m_WidthBasePoint
            ' The row count is fixed at three, whatever the sizing above produced, because
            ' GetGridPinDataSet fills exactly rows 0 to 2.
            dvgPinData.RowCount = 3
            ' HighLowCkear is passed on, so the caller decides whether the high/low history and
            ' counters are reset along with the rebuild.
            Return GetGridPinDataSet(HighLowCkear)
        End If
    End Function
    ''' <summary>
    ''' 2008/01/08
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetGridPinDataObject() As Boolean
        Dim i As Integer
        ' Resizes GridDataPin to indexes 0..m_MonitorMax (three entries) and blanks Code, Name,
        ' Value and Unit on each. Any exception is turned into a False result.
        Const m_MonitorMax As Integer = 2

        Try

            If m_MonitorMax < 0 Then
                ReDim GridDataPin(0)
            Else
                ReDim GridDataPin(m_MonitorMax)
            End If

            With GridDataPin(0)
                .Code = ""
                .Name = ""
                .Value = 0
                .Unit = ""

            End With

            ' The loop bound 2 matches m_MonitorMax, so every entry of the resized array is
            ' blanked.
            For i = 0 To 2
                With GridDataPin(i)
                    .Code = ""
                    .Name = ""
                    .Value = 0
                    .Unit = ""

                End With
            Next

            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function
    ''' <summary>
    ''' Sets each of the three rows' drop-down cell to the entry for g_GetPin(i) and its value cell
    ''' from GLB_Amplifier. With HighLowClear it also resets counters and history buffers, reseeds
    ''' m_HighLow, reloads absolute encoder parameters and refreshes Picture1. Any exception gives
    ''' False.
    ''' </summary>
    Private Function GetGridPinDataSet(Optional ByVal HighLowClear As Boolean = True) As Boolean
        Dim i As Integer
        Dim j As Integer

        Try

            For i = 0 To 2
                ' LoadFlg対応 10.23
                With dvgPinData
                    ' Searches backwards for an entry whose PinNo equals g_GetPin(i). If none
                    ' matches, the For loop leaves j at -1, which becomes 0, the no-selection
                    ' item. Example: entry pins 0, 5, 7 and g_GetPin = 7 give j = 2; g_GetPin = 9
                    ' gives -1, then 0.
                    For j = GridDataDropDown.Length - 1 To 0 Step -1
                        If GridDataDropDown(j).PinNo = g_GetPin(i) Then
                            Exit For
                        End If
                    Next j
                    If j = -1 Then j = 0
                    With .Rows(i)
                        .Cells("dvgCPin").Value = dvgCPin.Items(j)
                        ' The "0" written first is overwritten at once, because i only runs from 0
                        ' to 2. Rows 0, 1 and 2 show amplifier entries 23, 24 and 25, the same
                        ' mapping GetAmpValue uses for the value column.
                        .Cells("dvgCCount").Value = "0"
                        '2012/10/31　再生モード時は、装置からデータが来ないため、ゼロを固定にしてはならない。
                        Select Case i
                            Case 0
                                .Cells("dvgCCount").Value = GLB_Amplifier(23).Value
                            Case 1
                                .Cells("dvgCCount").Value = GLB_Amplifier(24).Value
                            Case 2
                                .Cells("dvgCCount").Value = GLB_Amplifier(25).Value
                        End Select
                    End With
                End With
            Next

            ' m_ResetFlg is cleared on every successful pass, even when HighLowClear is False.
            m_ResetFlg = False
            If HighLowClear Then

                m_Data1Count = 0
                m_Data2Count = 0
                m_Data3Count = 0

                ClearPaintNo()

                ' Each monitor's history is cut to one element marked HorL = -1, so drawing starts
                ' from an empty state for each of the three monitors.
                RedimDummy("m_GetData1HighLow", 0, 0, False)
                m_GetData1HighLow(0).HorL = -1

                RedimDummy("m_GetData2HighLow", 0, 0, False)
                m_GetData2HighLow(0).HorL = -1

                RedimDummy("m_GetData3HighLow", 0, 0, False)
                m_GetData3HighLow(0).HorL = -1

                'D-000　再生モード時はアンプデータがないのでここで初期化
                RedimDummy("m_HighLow", 56, 0, False)
                ' Column 0 of m_HighLow receives every descriptive field and the current value of
                ' all 56 amplifier entries. PinReSet does the same, except that it zeroes entries
                ' 23 to 25.
                For i = 0 To 55
                    With GLB_Amplifier(i)
                        m_HighLow(i, 0).No = .No            'アンプインプットNO
                        m_HighLow(i, 0).Name = .Name        '名称
                        m_HighLow(i, 0).Code = .Code        'コード
                        m_HighLow(i, 0).Unit = .Unit        '単位
                        m_HighLow(i, 0).Size = .Size        'バイト数
                        m_HighLow(i, 0).InSideName = .InSideName    'アンプ作成時の内部処理名
                        m_HighLow(i, 0).HighLow = .HighLow  '０の場合５進数０と１の場合４進数
                        m_HighLow(i, 0).Value = .Value      '値
                    End With
                Next

                '------------------------------------------------------------------------------------
                '   アブソリュートデータ
                '------------------------------------------------------------------------------------
                RedimDummy("m_GetAbsoluteEncoder", 0, 0, False)
                ' The one-element m_GetAbsoluteEncoder is refilled from GetAbsoluteEncoderPara at
                ' reset time.
                m_GetAbsoluteEncoder(0) = GetAbsoluteEncoderPara() '2007/02/20
            End If
            ' Picture1 is redrawn only when the history was actually cleared.
            If HighLowClear Then SubPicture1_Refresh()
            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Pin№から高低データのPIN№を求める
    ''' 2011/10/06
    ''' </summary>
    ''' <param name="DispPinNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetHighLowPinNo(ByVal DispPinNo As String) As Integer
        Dim i As Integer
        ' Linear search of GridDataDropDown by display label. Outside playback this is the label
        ' with the sign in parentheses. Returns the first match's PinNo, or 0 if nothing matches,
        ' the same pin as the no-selection entry.
        Dim pin As Integer = 0

        For i = 0 To Me.GridDataDropDown.Length - 1
            If GridDataDropDown(i).Name = DispPinNo Then
                pin = GridDataDropDown(i).PinNo
                Exit For
            End If
        Next
        Return pin

    End Function
    ''' <summary>
    ''' Shows GLB_SafetyUnitInfo(1) in lblSafetyByte, in binary with a "b" suffix or hex with an "h"
    ''' suffix depending on SafetyDispMode, or "---" in playback. Returns True only when fSafetyDisp
    ''' is set; otherwise the label is left untouched and False is returned.
    ''' </summary>
    Private Function GetInformationByte(Optional fPlayMode As Boolean = False) As Boolean
        'フルクローズ対応：安全項目表示追加
        Dim wByteMAX As Integer = 2
        Dim wCode As String = ""
        Dim wInfo As Integer

        GetInformationByte = False
        If fSafetyDisp Then
            If fPlayMode Then
                '再生モードの場合
                wCode = "---"
            Else
                wInfo = GLB_SafetyUnitInfo(1).Value
                Select Case SafetyDispMode
                    Case sDispMode.Bin
                        ' Digit count depends on range: values 0 to 255 get 8 binary or 2 hex
                        ' digits, anything else 16 or 4. Example: 5 becomes "00000101b" or "05h",
                        ' and 300 in hex becomes "012Ch", because Right$ keeps the last digits of
                        ' the zero-padded text.
                        If wInfo > 255 Or wInfo < 0 Then
                            wByteMAX = 16
                        Else
                            wByteMAX = 8
                        End If
                        wCode = Microsoft.VisualBasic.Right$("00000000" & Convert.ToString(wInfo, 2), wByteMAX) & "b"
                    Case Else
                        If wInfo > 255 Or wInfo < 0 Then
                            wByteMAX = 4
                        Else
                            wByteMAX = 2
                        End If
                        wCode = Microsoft.VisualBasic.Right$("0000" & Hex(wInfo), wByteMAX) & "h"
                End Select

            End If
            lblSafetyByte.Text = wCode
            Return True
        End If
    End Function

    ''' <summary>
    ''' One handler serves both format buttons. It does nothing until LoadFlg is set, then redraws
    ''' the safety label using fSaisei as the playback flag.
    ''' </summary>
    Private Sub btnChg_Click(
            sender As System.Object,
            e As System.EventArgs) Handles btnChgHex.Click, btnChgBin.Click

        '2014/10/10⑩-02　配置(viewも)はボタンでも中身はチェックボックスなので
        '                02-37と同じ処理方法をとる必要がある。
        If LoadFlg Then
            ' The Static wExecuting flag makes nested clicks return at once while a switch is
            ' being processed. It is cleared once the label has been redrawn.
            Static wExecuting As Boolean = False
            If wExecuting = True Then Exit Sub
            wExecuting = True

            ' sender.Name is resolved late-bound under Option Strict Off. Any sender other than
            ' btnChgBin selects Hex.
            If sender.Name = "btnChgBin" Then
                SafetyDispMode = sDispMode.Bin
            Else
                SafetyDispMode = sDispMode.Hex
            End If

            Call GetInformationByte(fSaisei)

            wExecuting = False
        End If

    End Sub

#End Region

#Region "グリッド設定処理系"

    ''' <summary>
    ''' Clears the selection on each of the nine I/O, voltage and motor grids. Update repaints them
    ''' straight away instead of waiting for the next paint message.
    ''' </summary>
    Private Sub GetGridSelctOut()

        ' 選択状態を解除、Update() 追加 2013/03/08
        dvgInpDataDI.ClearSelection()
        dvgInpDataDI.Update()
        dvgInpDataAI.ClearSelection()
        dvgInpDataAI.Update()
        dvgExpDataDO.ClearSelection()
        dvgExpDataDO.Update()
        dvgVoltagePI.ClearSelection()
        dvgVoltagePI.Update()
        dvgVoltageDO.ClearSelection()
        dvgVoltageDO.Update()
        dvgVoltageEtc.ClearSelection()
        dvgVoltageEtc.Update()
        dvgMotor.ClearSelection()
        dvgMotor.Update()
        dvgInpDataLI.ClearSelection()
        dvgInpDataLI.Update()
        dvgExpDataLO.ClearSelection()
        dvgExpDataLO.Update()

    End Sub

    ''' <summary>
    ''' Refreshes GLB_Amplifier for one poll. Offline, entries 0 to 55, plus extended entries 0 to
    ''' 67 when fDispExtMonitor is set, get No = i and Value = 0. Online, it sends the selected
    ''' pins, decodes rcv_buf, and updates the grid, digital I/O, safety alarm, extended monitor and
    ''' absolute encoder data. Any failing step makes the result False.
    ''' </summary>
    Private Function GetAmpValue() As Boolean

        '------------------------------------------------------------------------------------
        '   アンプ様インプットデータ
        '------------------------------------------------------------------------------------

        Dim ArrayIndex As Integer = 0
        Dim i As Integer
        ' Indexes 0 to 3 exist but only 0 to 2 are copied from g_GetPin, so index 3 stays 0.
        ' Working on a copy means pin conversion never changes g_GetPin itself.
        Dim SetPinNo() As Short = New Short(3) {}
        Const gValueLenMonitor As Integer = 2

        GetAmpValue = True
        ' 通常モニタのPINをコピー 10.18
        For i = 0 To gValueLenMonitor
            SetPinNo(i) = g_GetPin(i)
        Next

        If CheckOnline() = False Then
            For i = 0 To 25
                ArrayIndex = i * 4
                With GLB_Amplifier(i)
                    .No = i                                           'アンプインプットNO
                    .Value = 0                                        'アンプ値
                End With
            Next i

            ArrayIndex = 104
            For i = 26 To 55
                With GLB_Amplifier(i)
                    .No = i                                           'アンプインプットNO
                    .Value = 0                                        'アンプ値
                End With
                ArrayIndex += 1
            Next i
            ' 拡張モニタ用クリア
            If Me.fDispExtMonitor Then
                For i = 0 To 67
                    With GLB_ExtAmplifier(i)
                        .No = i                                           'アンプインプットNO
                        .Value = 0                                        'アンプ値
                    End With
                Next i
            End If
        Else
            ' ConversionFlg is only ever set to True here, during the first online poll before
            ' LoadFlg. Once set, it stays set for the later polls shown here.
            If LoadFlg = False Then
                '----------------------------------------------------------
                '   オンライン状態にて、通信ＰＩＮの変換が必要な場合
                '----------------------------------------------------------
                If GLB_PinConversionCount > 0 And GLB_PinInfomation.CriteriaPinNo > 0 Then
                    If MSDA_CheckIOConversion(GLB_PinInfomation.CriteriaPinNo) Then
                        ConversionFlg = True
                    End If
                End If
            End If

            If ConversionFlg Then
                '----------------------------------------------------------
                '   オンライン状態にて、通信ＰＩＮの変換処理
                '----------------------------------------------------------
                For ArrayIndex = 0 To gValueLenMonitor
                    For i = 0 To GLB_PinConversionCount - 1
                        If SetPinNo(ArrayIndex) = GLB_PinConversion(i).RealPin Then
                            SetPinNo(ArrayIndex) = GLB_PinConversion(i).SendPin
                            Exit For
                        End If
                    Next i
                Next
            End If

            Dim fSignal As Boolean = False
            If MSDA_Monitor(SetPinNo, fSignal) = False Then
                ' Error 144 is treated as a rejected pin selection and handled here; any other
                ' failure jumps to Err_Exit. Bits 2, 4 and 8 of COM_GetErr(128) flag rows 0, 1 and
                ' 2. Each flagged row goes back to no-selection, its pin to 0, and its old name
                ' joins a comma list. Example: 10 resets rows 0 and 2.
                If COM_ErrExcept(144) Then

                    Dim ErrDetail As String = rm.GetString("FrmMonitor_FrmMonitor_dvgPinData_PinSetError_Msg")


                    Dim wRtn As Byte = COM_GetErr(128)
                    Dim strErr As String = ""
                    If (wRtn And (2)) Then
                        strErr = dvgPinData.Item(0, 0).Value
                        GLB_MonitorSelection.ShingoName1 =
                                rm.GetString("FrmMonitor_FrmMonitor_NoSelect").ToString
                        dvgPinData.Item(0, 0).Value = GLB_MonitorSelection.ShingoName1
                        g_GetPin(0) = 0
                    End If
                    If (wRtn And (4)) Then
                        If strErr = "" Then
                            strErr = dvgPinData.Item(0, 1).Value
                        Else
                            strErr = strErr + "," + dvgPinData.Item(0, 1).Value
                        End If
                        GLB_MonitorSelection.ShingoName2 =
                                rm.GetString("FrmMonitor_FrmMonitor_NoSelect").ToString
                        dvgPinData.Item(0, 1).Value = GLB_MonitorSelection.ShingoName2
                        g_GetPin(1) = 0
                    End If
                    If (wRtn And (8)) Then
                        If strErr = "" Then
                            strErr = dvgPinData.Item(0, 2).Value
                        Else
                            strErr = strErr + "," + dvgPinData.Item(0, 2).Value
                        End If
                        GLB_MonitorSelection.ShingoName3 =
                                rm.GetString("FrmMonitor_FrmMonitor_NoSelect").ToString
                        dvgPinData.Item(0, 2).Value = GLB_MonitorSelection.ShingoName3
                        g_GetPin(2) = 0
                    End If
                    ' The comma-joined names replace %Pin% in the localized message. Polling then
                    ' continues with the decode below.
                    MsgBox(Replace(ErrDetail, "%Pin%", strErr))
                Else
                    GoTo Err_Exit
                End If
            End If
            ' Entries 0 to 25 each take four bytes of rcv_buf starting at i*4, passed to UTY_BtoL
            ' highest offset first (entry 2 reads bytes 8 to 11). Entry 25 ends at byte 103, which
            ' is why the single-byte entries start at 104.
            For i = 0 To 25
                ArrayIndex = i * 4
                With GLB_Amplifier(i)
                    .No = i                                           'アンプインプットNO
                    .Value = UTY_BtoL(rcv_buf(ArrayIndex + 3), rcv_buf(ArrayIndex + 2),
                                        rcv_buf(ArrayIndex + 1), rcv_buf(ArrayIndex))
                End With
            Next i
            ' 通信でＰＩＮのデータを取得したらモニタバーを更新する  2011/09/23
            If dvgPinData.RowCount > 0 Then
                '--- モニタ1
                If GetDummyArrayUbound("m_GetData1HighLow") <= 1 Then
                    dvgPinData.Item(1, 0).Value = GLB_Amplifier(23).Value
                End If
                '--- モニタ2
                If GetDummyArrayUbound("m_GetData2HighLow") <= 1 Then
                    dvgPinData.Item(1, 1).Value = GLB_Amplifier(24).Value
                End If
                '--- モニタ3
                If GetDummyArrayUbound("m_GetData3HighLow") <= 1 Then
                    dvgPinData.Item(1, 2).Value = GLB_Amplifier(25).Value
                End If
            End If

            ArrayIndex = 104
            For i = 26 To 55
                With GLB_Amplifier(i)
                    .No = i                                           'アンプインプットNO
                    ' Entries 26 to 55 each take one byte as the lowest byte, with the upper three
                    ' passed as zero.
                    .Value = UTY_BtoL(0, 0, 0, rcv_buf(ArrayIndex))
                End With
                ArrayIndex += 1
            Next i

            '---------------------------------------------------------------------
            '	無線スーパー増設　デジタル入出力取得
            '	2014-03-16
            '---------------------------------------------------------------------
            If MSDA_IOStatus() = True Then
                With GLB_AmplifierExt
                    ' Input is built from rcv_buf bytes 13, m_AmpOUTSIDEStart, 11 and 10, and
                    ' Output from bytes 25 to 22. The digital I/O is read only when MSDA_IOStatus
                    ' succeeds; failure just clears the result.
                    .Input = UTY_BtoL(rcv_buf(13), rcv_buf(m_AmpOUTSIDEStart), rcv_buf(11), rcv_buf(10))
                    .Output = UTY_BtoL(rcv_buf(25), rcv_buf(24), rcv_buf(23), rcv_buf(22))
                End With
            Else
                GetAmpValue = False
            End If
            ' 安全ユニット情報おえらー
            If fSafetyDisp Then
                ' A failed safety alarm read only makes the result False. The extended monitor and
                ' encoder steps below still run.
                If msd_cmd.MSD_RecvSafetyUnitAlarm(False) = False Then
                    GetAmpValue = False
                End If
            End If
            '----------------------------------------------------------------------
            ' 拡張モニタデータ取得
            '   Flg の設定は MSD_ExtMonitor0() から戻った時に設定する  2016.05.13
            '----------------------------------------------------------------------
            If fCompExtMonitor Then
                Dim fSignal1 As Boolean = False
                If msd_cmd.MSD_ExtMonitor(fSignal1) = False Then
                    GetAmpValue = False
                    ' When the extended monitor read fails and reports fSignal1, fCompExtMonitor
                    ' is turned off, so later polls skip this step.
                    If fSignal1 Then fCompExtMonitor = False
                End If
            End If


            '----------------------------------------------------------------------
            ' 絶対位置情報を求める
            '----------------------------------------------------------------------
            ' 2006/02/20
            AbsoluteEncoder = GetAbsoluteEncoderPara()

        End If
        ' Keeps the normal path from falling through into Err_Exit.
        Exit Function

Err_Exit:
        ' Reached only through the GoTo. Both amplifier decode loops and the I/O, safety and
        ' encoder updates are skipped for this poll.
        GetAmpValue = False
        Exit Function

    End Function

    ''' <summary>
    ''' Resets all six history buffers (three normal, three for pressing) to one element with HorL =
    ''' -1, stamped with m_System_DateTimet. Resizes m_HighLow and m_ExtHighLow, reseeds m_HighLow
    ''' from GLB_Amplifier, clears each entry's Reset and unchecks CmdReset.
    ''' </summary>
    Public Sub PinReSet()

        RedimDummy("m_GetData1HighLow", 0, 0, False)
        m_GetData1HighLow(0).HorL = -1
        m_GetData1HighLow(0).Time = m_System_DateTimet

        RedimDummy("m_GetData2HighLow", 0, 0, False)
        m_GetData2HighLow(0).HorL = -1
        m_GetData2HighLow(0).Time = m_System_DateTimet

        RedimDummy("m_GetData3HighLow", 0, 0, False)
        m_GetData3HighLow(0).HorL = -1
        m_GetData3HighLow(0).Time = m_System_DateTimet
        '----------------------------------------------
        '  圧入用
        '----------------------------------------------
        RedimDummy("m_GetData1HighLow_ForPut", 0, 0, False)
        m_GetData1HighLow_ForPut(0).HorL = -1
        m_GetData1HighLow_ForPut(0).Time = m_System_DateTimet

        RedimDummy("m_GetData2HighLow_ForPut", 0, 0, False)
        m_GetData2HighLow_ForPut(0).HorL = -1
        m_GetData2HighLow_ForPut(0).Time = m_System_DateTimet

        RedimDummy("m_GetData3HighLow_ForPut", 0, 0, False)
        m_GetData3HighLow_ForPut(0).HorL = -1
        m_GetData3HighLow_ForPut(0).Time = m_System_DateTimet
        '----------------------------------------------
        '   高低データ
        '----------------------------------------------
        RedimDummy("m_HighLow", 56, 0, False)
        RedimDummy("m_ExtHighLow", 2, 0, False)

        For i As Integer = 0 To 55
            With GLB_Amplifier(i)
                m_HighLow(i, 0).No = .No            'アンプインプットNO
                m_HighLow(i, 0).Name = .Name        '名称
                m_HighLow(i, 0).Code = .Code        'コード
                m_HighLow(i, 0).Unit = .Unit        '単位
                m_HighLow(i, 0).Size = .Size        'バイト数
                m_HighLow(i, 0).InSideName = .InSideName    'アンプ作成時の内部処理名
                m_HighLow(i, 0).HighLow = .HighLow  '０の場合５進数０と１の場合４進数
                ' Entries 23 to 25 feed the three grid monitors and start from 0 instead of their
                ' current value. GetGridPinDataSet copies all 56 values unchanged.
                Select Case i
                    Case 23 '2010/9/30
                        m_HighLow(i, 0).Value = 0
                    Case 24
                        m_HighLow(i, 0).Value = 0
                    Case 25
                        m_HighLow(i, 0).Value = 0
                    Case Else
                        m_HighLow(i, 0).Value = .Value      '値
                End Select
                ' The per-entry Reset marker is cleared on each of the 56 amplifier entries while
                ' reseeding.
                .Reset = 0
            End With
        Next i

        ' Unchecking CmdReset leaves the reset control off once the buffers have been rebuilt.
        CmdReset.Checked = False

    End Sub


#End Region

End Class
End Namespace
