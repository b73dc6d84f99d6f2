' These are parameter-adjustment form handlers. Combo changes dispatch to Updata_Cob, and the
' filter-mode combo also re-reads the notch parameters. Check boxes stop automatic tuning or start
' and stop automatic damping-frequency setting, and menu items run the EEPROM write, full
' parameter reception, screen capture and help. LoadFlg gates several handlers, the combo handler
' also returns while StopFlg is set, and FAutoFlg records whether the frequency auto-setting is
' running.
Namespace Project1
Partial Friend Class FrmGadj
    Inherits System.Windows.Forms.Form

#Region "定数、変数、列挙体の定義"
    'ロードフラグ

#End Region

#Region "Windows フォーム デザイナで必要です。"
#End Region

#Region "項目値の読込み・書込み"

#End Region

#Region "データグリッドビューのイベント処理"

#End Region

    Private Sub cobParam_SelectedIndexChanged(sender As Object, e As EventArgs)
        If StopFlg = True Then Return
        If LoadFlg = False Then Return
        ' The handler dispatches on the control's Name, so all four parameter combos share it. The
        ' automatic check box stays usable only for mode indexes 1 to 4; otherwise it is unchecked
        ' before it is disabled.
        Select Case sender.Name
            Case "_cobParam_0"
                Call Updata_Cob(Cobkind.ModeSelect)
                If _cobParam_0.SelectedIndex >= 1 And _cobParam_0.SelectedIndex <= 4 Then
                    ChkAuto.Enabled = True
                Else
                    ChkAuto.Checked = False
                    ChkAuto.Enabled = False
                End If
            Case "_cobParam_1"
                Call Updata_Cob(Cobkind.CharacteristicChange)

            Case "_cobParam_2"
                Call Updata_Cob(Cobkind.AdjustmentFilterMode)

                ' This collects the assortment and number of each auto-tuning parameter whose Kind
                ' is notch frequency, width or depth, growing the array by one per match. It
                ' passes the list to MSDA_RecvUserPara and PMT_SetUserUse, then refreshes with
                ' Update_1. With no match, the array still holds its one initial element.
                Dim para(0) As Glb0.Para
                Dim k As Short = 0
                For i As Short = 0 To GLB_RealtimeAutoTuningParameter.Length - 1
                    If GLB_RealtimeAutoTuningParameter(i).Kind = m_DvgKind(DvgKind.NottiShuhasuu) Or _
                       GLB_RealtimeAutoTuningParameter(i).Kind = m_DvgKind(DvgKind.NottiHaba) Or _
                       GLB_RealtimeAutoTuningParameter(i).Kind = m_DvgKind(DvgKind.NottiHukasa) Then
                        ReDim Preserve para(k)
                        para(k).assortment = GLB_RealtimeAutoTuningParameter(i).Assortment
                        para(k).no = GLB_RealtimeAutoTuningParameter(i).No
                        k += 1
                    End If
                Next i
                Call MSDA_RecvUserPara(para, True)
                Call PMT_SetUserUse(para, True)
                Call Update_1(True, True)
            Case "_cobParam_3"
                Call Updata_Cob(Cobkind.SafControlSwitch)
        End Select

    End Sub

#Region "アクションイベント処理"
    '***************************************************************************
    '   名称：   アクションイベント処理
    '***************************************************************************

    Private Sub EEP_Click() Handles EEP.Click
        ' The EEPROM write runs only when MSD_check passes. The FrmEEP instance is disposed right
        ' after Exec, and then the panel is repainted.
        Dim Rtn As Boolean = True
        Dim lstr As String = GLB15.rm.GetString("WritingEEPROM").ToString
        If MSD_check(Rtn, lstr) = True Then
            Dim EepForm As FrmEEP
            EepForm = New FrmEEP
            lstr = "/USER/明示的に書込"
            EepForm.Exec(lstr, False)
            EepForm.Dispose()
            RepaintPA()
        End If
    End Sub

    Private Sub ChkAuto_CheckedChanged(sender As Object, e As EventArgs) Handles ChkAuto.CheckedChanged
        ' Turning automatic tuning off stops it and resets the maximum to the rigidity setting of
        ' the last gain-table entry. In both states, the change value is then synced to the
        ' current value and the bar is redrawn.
        If ChkAuto.Checked = False Then
            '自動チェック、応答レベル自動設定の停止
            Send_AutoCheckStop()
            txtGousei_Maximum = GLB_RealtimeAutoTuningGainTable(UBound(GLB_RealtimeAutoTuningGainTable)).RigiditySetting
        End If
        txtGousei_Change = txtGousei_Value
        DispBar()
    End Sub

    Private Sub ChkAutoLevel_ValueChanged(sender As Object, e As EventArgs) Handles ChkAutoLevel.ValueChanged
        If LoadFlg = False Then Return
        txtGousei_Maximum = GLB_RealtimeAutoTuningGainTable(UBound(GLB_RealtimeAutoTuningGainTable)).RigiditySetting
        txtGousei_Change = txtGousei_Value
    End Sub

    Private Sub ChkFreqAuto_CheckedChanged(sender As Object, e As EventArgs) Handles ChkFreqAuto.CheckedChanged
        If LoadFlg = False Then Return
        Try
            ' A rejected start sets Checked back to False from the checked state; this covers a
            ' cancelled confirmation, ComResume being set, or an exception. That re-raises this
            ' handler and runs the Else branch, which clears FAutoFlg and re-enables the combo and
            ' the mode button.
            If CBool(sender.Checked) Then
                ' In the confirmation text, %NONE% becomes the first item of _cobParam_3 and
                ' %PARA% becomes GetFreqAutoName().
                If MsgBox(Replace(Replace(GLB15.rm.GetString("FrmGadj_Seishin_AutoSet_Kakunin").ToString, "%NONE%", _cobParam_3.Items(0).ToString), "%PARA%", GetFreqAutoName()), MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    If com.ComResume Then
                        If GLB_CommType = EnumCommType.usewifi Then
                            MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
                        Else
                            MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
                        End If
                        sender.Checked = False
                    Else
                        StartFreqAuto()
                    End If
                Else
                    sender.Checked = False
                End If
            Else
                FAutoFlg = False
                _cobParam_3.Enabled = True
                _CmdMode_2.Enabled = True
            End If
        Catch ex As Exception
            sender.Checked = False
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub StartFreqAuto()
        _cobParam_3.SelectedIndex = 0
        _cobParam_3.Enabled = False
        _CmdMode_2.Checked = False
        Dim lstp As New List(Of Para)
        ' Each entry is initialized with the list size as its averaging count, so three entries
        ' give a weight of 8. Its shared slot is zeroed before its key joins the array sent by
        ' MSDA_SendUserPara.
        For i As Integer = 0 To DFreqList.Count - 1
            DFreqList(i).Initialize(DFreqList.Count)
            lstp.Add(DFreqList(i).DFreqPara)
        Next i
        Dim para As Para() = lstp.ToArray
        MSDA_SendUserPara(para)
        UpdateFreqAuto()

        oVfreq = 0
        _CmdMode_2.Enabled = False
        ' FAutoFlg is set only after oVfreq is cleared and the mode button is locked.
        FAutoFlg = True
    End Sub

#End Region

#Region "メニューバー"
    '***************************************************************************
    '   名称：   メニューバー
    '***************************************************************************
    Sub MnuFil_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' The menu item mirrors the enabled state of the receive button.
        MnuPrmZyuShin.Enabled = Recv.Enabled
    End Sub

    Private Sub MnuPrmZyuShin_Click(sender As Object, e As EventArgs) Handles MnuPrmZyuShin.Click, Recv.Click
        ' A static flag, shared by the menu item and the Recv button, blocks re-entry while a
        ' reception runs. Finally clears it even if the reception throws.
        Static _DAE As Boolean
        If _DAE = True Then Return
        Try
            _DAE = True
            MnuPrmZyuShin_ClickSub()
        Finally
            _DAE = False
        End Try
    End Sub
    Private Sub MnuPrmZyuShin_ClickSub()
        Dim Rtn As Boolean = True
        Dim lstr As String = GLB15.rm.GetString("ParameterReception").ToString
        ' On a failed check, only the interrupted message is shown. Otherwise, the busy indicator
        ' is switched on around AllPrmZyuShin and off again before repainting.
        If MSD_check(Rtn, lstr) = False Then
            lstr = GLB15.rm.GetString("FrmPara_FrmPara_MnuPrmZyuShin_Click_interrupted").ToString
            Call working(lstr, False)
            Exit Sub
        End If
        lstr = ""
        Call working(lstr, True)
        Call AllPrmZyuShin()
        lstr = ""
        Call working(lstr, False)
        Call RepaintPA()
        Exit Sub
    End Sub

    Private Sub MnuEepromKakiKomi_Click(sender As Object, e As EventArgs) Handles MnuEepromKakiKomi.Click
        EEP_Click()
    End Sub

    Private Sub MenuScreen_Click(sender As Object, e As EventArgs) Handles MenuScreen.Click, ScreenCap.Click
        ' This only enables the TimScrCap timer rather than capturing directly.
        TimScrCap.Enabled = True
    End Sub
    Private Sub MnuGadjHelp_Click(sender As Object, e As EventArgs) Handles MnuGadjHelp.Click, tbInfo.Click
        CmdInfomation_Click()
    End Sub
#End Region

#Region "Private Structure"
    Private Structure Extract_Para
        Public Assortment As Integer
        Public No As Integer
        Public Sub New(ByVal _assortment As Integer, ByVal _no As Integer)
            Assortment = _assortment
            No = _no
        End Sub
    End Structure
    Private Structure Default_Value
        Public [Auto] As Boolean
        Public SelectMeasure As Integer
        Public MeasureCount As Integer
        Public MeasureTime As Integer
        Public Assortment As Integer
        Public No As Integer
        Public FreqAuto As Boolean
    End Structure
    Private Structure GridPara
        Public IndexNo As Integer
        Public assortment As String
        Public no As String
        Public Name As String
        Public max_data As Integer
        Public min_data As Integer
        Public Value As Integer
        Public Message As String
        Public Attrib As Short
        Public [Type] As Short
        Public InputType As ParaInputType
        Public Input() As String
        Public IncreaseValue As String
        Public DecimalPlaces As String
        Public Unit As String
        Public Scale As Double
        Public Format As String
        Public NameInput() As String
        Public Extract As Boolean
    End Structure
    Private Structure PnlBar
        Public Left As Integer
        Public Width As Integer
        Public Top As Integer
        Public Height As Integer
        Public Color As System.Drawing.Color
    End Structure
#End Region

#Region "Private Enum"
    '***************************************************************************
    '   名称：   Private Enum
    '***************************************************************************
    Private Enum AutoKind
        None
        DampingFreq
    End Enum
    ''' <summary>
    ''' The members serve as indexes into m_DvgKind to get the Kind values that the auto-tuning
    ''' parameters are compared against.
    ''' </summary>
    Private Enum DvgKind
        HukaTokusei         '付加特性設定
        HukaSuitei          '負荷推定
        NottiShuhasuu       'ノッチ周波数
        NottiHaba           'ノッチ幅
        NottiHukasa         'ノッチ深さ
        SeishinShuhasuu     '制振周波数
        SeishinFilter       '制振フィルタ比
        SeishinDepth        '制振制振深さ
        SeishinWidth        '制振幅
        ShireiFilter        '指令フィルタ
    End Enum
    Private Enum Txtkind
        GouseiSettei        '剛性設定
    End Enum
    Private Enum CmdModeStatus
        Monitor
        Edit
    End Enum
    Private Enum CmdFormatKind
        EasyMonitor
        HukaSuitei
        KyousinShuhasuu
        ShindouShuhasuu
    End Enum
    Private Enum ParaInputType
        ''' <summary>
        ''' Numbering starts at 1, so a new GridPara with InputType 0 matches none of Spin, Combo or
        ''' Text.
        ''' </summary>
        Spin = 1
        Combo
        Text
    End Enum
    Private Enum Cobkind
        ModeSelect
        CharacteristicChange
        AdjustmentFilterMode
        SafControlSwitch
    End Enum
    Private Enum CmdMeasureStatus
        Sokutei
        Teishi
    End Enum
#End Region

End Class
End Namespace
