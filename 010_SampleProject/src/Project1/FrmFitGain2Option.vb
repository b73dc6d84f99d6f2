' Shows a modal grid of optional tuning parameters taken from Glb0.GLB_FitGain2Step5Option, with a
' spin cell per row, and writes each edit to the drive as soon as it is made. Exec keeps a copy of
' the raw parameter values and then opens the dialog. Load builds the styles, the columns and the
' rows, in that order. CellValueChanged turns an edited display value back into a raw integer and
' passes it to CngPmtVal, which sends it. On Cancel, Exec restores the copy and sends it again;
' the depth-margin row is not a drive parameter and goes back only through the ByRef now_depth on
' OK.
Namespace Project1
Public Class FrmFitGain2Option
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stays False until Load has filled the grid, so CellValueChanged and CellClick ignore every
    ''' event raised while rows and spin cells are being created.
    ''' </summary>
    Private LoadFlg As Boolean = False
    Private StopFlg As Boolean = False

    ''' <summary>
    ''' Kind codes that are compared with each option's Kind: SetCellSpin picks spin limits by them,
    ''' and a DM row is kept as the local n_depth value rather than as a drive parameter.
    ''' </summary>
    Private Const m_OptionKindCommandResponse As String = "RS"
    Private Const m_OptionKindDepthMargin As String = "DM"
    Private Const m_OptionKind3rdScale As String = "TS"   '横分解能設定をする場合
    Private Const m_OptionKind2ndTFTime As String = "2T"   '2次フィルタ
    Private Const m_OptionKind2ndTFAttenuation As String = "2A"   '2次フィルタ

    Private m_DefStyle As DataGridViewCellStyle
    Private m_HeaderStyle As DataGridViewCellStyle
    Private m_ValueStyle As DataGridViewCellStyle
    Private m_ChangeStyle As DataGridViewCellStyle

    ''' <summary>
    ''' Copied in by Exec before the dialog opens; RecommParas is indexed by option position, the
    ''' same index used for Glb0.GLB_FitGain2Step5Option.
    ''' </summary>
    Private RecommParas As List(Of Double)
    Private Now_Rigidity As Integer
    Private Max_Rigidity As Integer
    ''' <summary>
    ''' Written only by the TS branch of SetCellSpin and read by the DM branch, so the DM maximum
    ''' depends on a TS row having been built earlier in the same DispGridData pass.
    ''' </summary>
    Private Rig_latitude As Double
    Private Now_ResponseNo As Integer
    ''' <summary>
    ''' Working copy of the depth margin: DispGridData clamps it into the DM spin range, edits
    ''' overwrite it, and Exec copies it back to the caller only on OK.
    ''' </summary>
    Private n_depth As Double

    ''' <summary>
    ''' Builds the shared cell styles; it must run before InitDataGridView and DispGridData, which
    ''' assign these objects to columns and cells.
    ''' </summary>
    Private Sub InitControl()
        Dim cBlack As Color = Color.Black
        Dim cWhite As Color = Color.White
        Dim cGray As Color = Color.LightGray
        Dim cBbgCol As Color = Color.FromArgb(255, 204, 255)

        'Default style
        m_DefStyle = New DataGridViewCellStyle()
        m_DefStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.True
        m_DefStyle.BackColor = cWhite
        m_DefStyle.ForeColor = cBlack

        'Header style
        m_HeaderStyle = New DataGridViewCellStyle()
        m_HeaderStyle.SelectionBackColor = cGray
        m_HeaderStyle.SelectionForeColor = cBlack
        m_HeaderStyle.BackColor = cGray
        m_HeaderStyle.ForeColor = cBlack
        m_HeaderStyle.Font = New Font(Me.dgvOption.Font, Me.dgvOption.Font.Style Or FontStyle.Bold)

        'Value style
        m_ValueStyle = New DataGridViewCellStyle(m_DefStyle)
        m_ValueStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        ' Copies the value style and changes only the background, so ChkCellColorChange can swap
        ' between the two styles without changing alignment or wrapping.
        m_ChangeStyle = New DataGridViewCellStyle(m_ValueStyle)
        m_ChangeStyle.BackColor = cBbgCol
    End Sub

    ''' <summary>
    ''' Sets up the columns by name with localized headers; dgvCIndex and dgvCKind are hidden and
    ''' hold the option index and kind code that the event handlers read back from each row.
    ''' </summary>
    Private Sub InitDataGridView()

        Dim dgcs As DataGridViewCellStyle
        dgcs = New DataGridViewCellStyle()
        dgcs.BackColor = SystemColors.Control
        dgcs.ForeColor = SystemColors.ControlText
        dgcs.SelectionBackColor = SystemColors.Control
        dgcs.SelectionForeColor = SystemColors.ControlText

        With Me.dgvOption
            .ColumnHeadersDefaultCellStyle = dgcs
            .DefaultCellStyle = m_DefStyle
            .RowCount = 0

            '名称列
            .Columns("dgvCName").HeaderText = GLB15.rm.GetString("FrmFitGain2_dgvStep4_Index_0_Name")
            .Columns("dgvCName").ReadOnly = False
            .Columns("dgvCName").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("dgvCName").Resizable = DataGridViewTriState.False

            '推奨値列
            .Columns("dgvCRecomm").HeaderText = GLB15.rm.GetString("FrmFitGain2Option_dgvOption_Recomm")
            .Columns("dgvCRecomm").ReadOnly = True
            .Columns("dgvCRecomm").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("dgvCRecomm").Resizable = DataGridViewTriState.False
            .Columns("dgvCRecomm").DefaultCellStyle = m_ValueStyle

            .Columns("dgvCIndex").ReadOnly = True
            .Columns("dgvCIndex").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("dgvCIndex").Resizable = DataGridViewTriState.False
            .Columns("dgvCIndex").Visible = False

            .Columns("dgvCKind").ReadOnly = True
            .Columns("dgvCKind").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("dgvCKind").Resizable = DataGridViewTriState.False
            .Columns("dgvCKind").Visible = False

            '新規値列
            .Columns("dgvCValue").HeaderText = GLB15.rm.GetString("FrmGadj_dvgParam_0_Value")
            .Columns("dgvCValue").ReadOnly = False
            .Columns("dgvCValue").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("dgvCValue").Resizable = DataGridViewTriState.False
            .Columns("dgvCValue").DefaultCellStyle = m_ValueStyle

            '単位列
            .Columns("dgvCUnit").HeaderText = GLB15.rm.GetString("FrmGadj_dvgParam_0_Unit")
            .Columns("dgvCUnit").ReadOnly = True
            .Columns("dgvCUnit").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("dgvCUnit").Resizable = DataGridViewTriState.False

            '目的列
            .Columns("dgvCObjective").HeaderText = GLB15.rm.GetString("FrmFitGain2_SetTextTrialSetting_Title")
            .Columns("dgvCObjective").ReadOnly = True
            .Columns("dgvCObjective").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("dgvCObjective").Resizable = DataGridViewTriState.False

            '注意列
            .Columns("dgvCCaution").HeaderText = GLB15.rm.GetString("DEFFIL_DEFFIL_GetWAVEGRAPHCONDITION_VER2_ToObs_Notice")
            .Columns("dgvCCaution").ReadOnly = True
            .Columns("dgvCCaution").SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns("dgvCCaution").Resizable = DataGridViewTriState.False

            ' Rows grow to fit wrapped objective and caution text; single full-row selection lets
            ' SelectSet find exactly one selected row.
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
        End With
    End Sub

    ''' <summary>
    ''' オプション調整を表示
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Exec(ByVal rigidity As Integer, ByVal m_rigidity As Integer, ByVal res_no As Integer, ByVal recom_paras As List(Of Double), ByRef now_depth As Double) As Boolean
        ' Returns True only when the user confirms with OK; every early exit and Cancel return
        ' False and leave now_depth unchanged.
        Dim RX As Integer
        Dim AY As Integer
        Dim i As Integer
        Dim buf_data() As Glb0.Para
        Dim currentPara As Glb0.Para = New Glb0.Para
        Dim paras As New List(Of Glb0.Para)
        Dim buf_datas As New List(Of Double)

        Now_Rigidity = rigidity
        Max_Rigidity = m_rigidity
        Now_ResponseNo = res_no
        RecommParas = recom_paras
        n_depth = now_depth

        ' Without recommended values the grid has nothing to compare against, so the dialog is
        ' never shown.
        If recom_paras Is Nothing OrElse recom_paras.Count <= 0 Then

            Return False
        End If

        '2019.02.01_横分解能　対応
        For i = 0 To Glb0.GLB_FitGain2Step5OptionCount - 1
            With Glb0.GLB_FitGain2Step5Option(i)
                If .Assortment >= 0 And .No >= 0 Then
                    currentPara.assortment = .Assortment
                    currentPara.no = .No
                    paras.Add(currentPara)
                End If
            End With
        Next

        ' GL-46チューニング時にモータパラメータの応答性No.が表示されず 2014/12/18
        com.ComResume = False

        '新規波形のためのパラメータ保存
        buf_data = paras.ToArray
        ' ComResume is cleared just before this receive and checked after it; a failed receive or
        ' a set flag ends Exec with False before any value is copied or the dialog opens.
        If (MSDA_cmd.MSDA_RecvUserPara(buf_data, True) = False) Or com.ComResume = True Then  ' 受信できない場合はGL-46限定と判断

            Return False
        End If

        ' Raw values are copied in the same order as paras, so Cancel can restore them by
        ' position.
        AY = paras.Count - 1
        For RX = 0 To AY
            buf_datas.Add(Glb0.GLB_user_data(paras(RX).assortment, paras(RX).no))
        Next RX

        ' Blocks until the form closes; edits made meanwhile are already sent by CngPmtVal, so
        ' Cancel must undo them on the drive and not only in memory.
        Me.ShowDialog()

        'キャンセル
        If Me.DialogResult = System.Windows.Forms.DialogResult.Cancel Then

            For RX = 0 To AY
                Glb0.GLB_user_data(paras(RX).assortment, paras(RX).no) = buf_datas.Item(RX)
            Next

            ' Sends the restored values in groups of at most 8, receiving each group back after
            ' sending it; for example, 19 parameters go out as 8, 8 and 3.
            Dim bufParas As New List(Of Glb0.Para)
            For RX = 0 To AY
                bufParas.Add(paras(RX))
                If bufParas.Count = 8 OrElse RX = AY Then
                    buf_data = bufParas.ToArray
                    MSDA_cmd.MSDA_SendUserPara(buf_data)   '新規波形のためのパラメータを送信
                    buf_data = bufParas.ToArray
                    MSDA_cmd.MSDA_RecvUserPara(buf_data, True)
                    bufParas.Clear()
                End If
            Next

            Return False
        Else
            ' Only the depth margin is returned here; drive parameters were already written during
            ' the dialog.
            now_depth = n_depth

            Return True
        End If
    End Function

    ''' <summary>
    ''' Grid データ表示
    ''' </summary>
    ''' <param name="InitFlg">初期化する場合は、True</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DispGridData(Optional ByVal InitFlg As Boolean = False) As Boolean
        ' Rebuilds every row from the option table: header rows are read-only grey separators, and
        ' data rows get a spin cell, the current value, the recommended value and a highlight when
        ' the two differ.
        Dim i As Integer = 0
        Dim optMax As Integer = Glb0.GLB_FitGain2Step5OptionCount - 1
        Dim ColIx As Integer
        Dim colMax As Integer = Me.dgvOption.ColumnCount - 1
        Dim buf_num As Double = 0.0
        Dim RowIx As Integer
        Dim pmtName As String = ""
        Dim formatStr As String = ""
        Dim cellSpin As DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell
        Dim assort As Integer
        Dim no As Integer
        Dim dRecomm As Double = 0.0

        With Me.dgvOption
            Me.dgvOption.SuspendLayout()
            .Rows.Clear()
            ' A header row is inserted when an option's Header is non-empty and differs from the
            ' previous one; i does not advance then, so the same option gets its data row on the
            ' next pass. Options 0 and 1 under header A and option 2 under B give rows A, 0, 1, B,
            ' 2.
            Do While i <= optMax
                Dim row As DataGridViewRow
                Me.dgvOption.RowCount += 1
                RowIx = Me.dgvOption.RowCount - 1      ' 負の整数を設定するとエラー
                row = Me.dgvOption.Rows(RowIx)

                If Glb0.GLB_FitGain2Step5Option(i).Header <> "" And Glb0.GLB_FitGain2Step5Option(i).Header <> pmtName Then
                    For ColIx = 0 To colMax
                        row.Cells(ColIx).Value = ""
                        row.Cells(ColIx).ReadOnly = True
                        row.Cells(ColIx).Style = m_HeaderStyle
                    Next

                    row.Cells("dgvCName").Value = Glb0.GLB_FitGain2Step5Option(i).Header
                    row.Cells("dgvCIndex").Value = "None"
                    row.Cells("dgvCKind").Value = ""
                    pmtName = Glb0.GLB_FitGain2Step5Option(i).Header

                Else
                    '名称列
                    row.Cells("dgvCName").Value = Glb0.GLB_FitGain2Step5Option(i).Name
                    row.Cells("dgvCIndex").Value = i
                    '目的列
                    row.Cells("dgvCObjective").Value = Glb0.GLB_FitGain2Step5Option(i).Adjust
                    '注意列
                    row.Cells("dgvCCaution").Value = Glb0.GLB_FitGain2Step5Option(i).Caution

                    row.Cells("dgvCKind").Value = Glb0.GLB_FitGain2Step5Option(i).Kind

                    assort = Glb0.GLB_FitGain2Step5Option(i).Assortment
                    no = Glb0.GLB_FitGain2Step5Option(i).No

                    ' Replacing the cell gives each value cell its own range, increment and
                    ' decimal places from SetCellSpin.
                    cellSpin = SetCellSpin(assort, no, i)

                    row.Cells("dgvCValue") = cellSpin

                    ' n_depth is clamped to the spin range before it is displayed, so Exec returns
                    ' the clamped value even if the user never edits the row.
                    If row.Cells("dgvCKind").Value = m_OptionKindDepthMargin Then
                        If Convert.ToDouble(cellSpin.Minimum) > n_depth Then
                            'MG-6以前の方をお持ちの方は制振制御を調整するとDD高度制振オプションを調整した時に、
                            '制振周波数幅が変わってしまう。本来は1Hz単位で変わるべきなのに0.5Hz単位で変わってしまう
                            n_depth = Convert.ToDouble(cellSpin.Minimum)

                        ElseIf Convert.ToDouble(cellSpin.Maximum) < n_depth Then
                            n_depth = Convert.ToDouble(cellSpin.Maximum)

                        End If

                        row.Cells("dgvCAssort").Value = ""
                        row.Cells("dgvCNo").Value = ""
                        row.Cells("dgvCUnit").Value = Glb0.GLB_FitGain2Step5Option(i).Unit
                        row.Cells("dgvCValue").Value = n_depth

                        ' The DM recommendation comes from Glb0.GLB_FitGainDepthMargin, not from
                        ' RecommParas.
                        dRecomm = Glb0.GLB_FitGainDepthMargin

                    Else
                        row.Cells("dgvCAssort").Value = assort
                        row.Cells("dgvCNo").Value = no
                        row.Cells("dgvCUnit").Value = Glb0.GLB_ParaMenu(assort, no).Unit

                        ' Display value = raw value × IncreaseValue, both rounded to
                        ' DecimalPlaces; raw 123 with IncreaseValue 0.1 and 1 decimal place shows
                        ' 12.3.
                        buf_num = Math.Round(CDbl(Glb0.GLB_ParaMenu(assort, no).IncreaseValue), CInt(Glb0.GLB_ParaMenu(assort, no).DecimalPlaces))
                        row.Cells("dgvCValue").Value = Math.Round(Glb0.GLB_user_data(assort, no) * buf_num, CInt(Glb0.GLB_ParaMenu(assort, no).DecimalPlaces))

                        dRecomm = Math.Round(RecommParas(i) * buf_num, CInt(Glb0.GLB_ParaMenu(assort, no).DecimalPlaces))
                    End If

                    '推奨値
                    If i < RecommParas.Count Then

                        ' One '#' for each character of the Maximum's text except the last, then
                        ' '0'; a Maximum of 250 gives "##0", and decimal places add '.', that many
                        ' zeros and a trailing '#'.
                        formatStr = "".PadRight(cellSpin.Maximum.ToString.Length - 1, "#"c) & "0"

                        If cellSpin.DecimalPlaces > 0 Then
                            formatStr &= ".".PadRight(cellSpin.DecimalPlaces + 1, "0"c) & "#"
                        End If

                        row.Cells("dgvCRecomm").Value = Format(dRecomm, formatStr)
                    End If

                    ' Compares displayed values, both already scaled, to choose the normal or
                    ' highlighted style.
                    ChkCellColorChange(CDec(CDbl(row.Cells("dgvCRecomm").Value)), CDec(CDbl(row.Cells("dgvCValue").Value)), RowIx)

                    ' i advances only here, after a data row, which is what lets a header row and
                    ' its option share one loop index.
                    i += 1
                End If
                row = Nothing
            Loop
            Me.dgvOption.ResumeLayout()
        End With

    End Function

    ''' <summary>
    ''' Grid セル生成（SPIN)
    ''' </summary>
    ''' <param name="assortment">グループ</param>
    ''' <param name="no">No</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetCellSpin(ByVal assortment As Integer, ByVal no As Integer, ByVal index As Integer) As DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell
        ' Builds a spin cell whose decimal places and increment come from the option's Scale;
        ' rigid becomes the Minimum and Rpoint the Maximum, both chosen by the option's Kind.
        Dim cellSpin As DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell = New DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell()
        Dim rigid As Double
        Dim Rpoint As Double

        '変更単位 refer FrmFitGain2Step3.setGridBody

        Dim n_scale As Double = 1
        ' A Scale that does not parse counts as 1, which gives an integer spin cell with step 1.
        If Double.TryParse(Glb0.GLB_FitGain2Step5Option(index).Scale, n_scale) = False Then
            n_scale = 1
        End If

        Dim decimalPlaces As String = n_scale.ToString
        ' InStr is 1-based, so a scale of 0.01 ("0.01", separator at 2, length 4) gives 2 decimal
        ' places.
        If InStr(decimalPlaces, GLB15.DecimalSeparator) > 0 Then
            cellSpin.DecimalPlaces = CInt(decimalPlaces.Length - InStr(decimalPlaces, GLB15.DecimalSeparator))
        Else
            cellSpin.DecimalPlaces = 0
        End If

        n_scale = Math.Round(n_scale, cellSpin.DecimalPlaces)
        cellSpin.Increment = CDec(n_scale)

        Select Case Glb0.GLB_FitGain2Step5Option(index).Kind

            ' A negative response number uses the option's own range; otherwise the maximum is the
            ' recommended value.
            Case m_OptionKindCommandResponse
                '応答性No.の場合(常に表示)

                If Now_ResponseNo < 0 Then
                    rigid = Glb0.GLB_FitGain2Step5Option(index).Area_from * n_scale
                    Rpoint = Glb0.GLB_FitGain2Step5Option(index).Area_to * n_scale
                Else
                    ' Now_ResponseNo 6 fixes the minimum at 0.1; otherwise the minimum is taken
                    ' from the response pattern of Now_Rigidity at position Now_ResponseNo + 1.
                    If Now_ResponseNo = 6 Then
                        rigid = 0.1
                    Else
                        rigid = Glb0.GLB_FitGainResponsePattern(Now_Rigidity).response(Now_ResponseNo + 1) * n_scale
                    End If
                    Rpoint = RecommParas(index) * n_scale
                End If

            Case m_OptionKindDepthMargin
                rigid = 0
                ' Math.Log is the natural log; Rig_latitude 150 with n_scale 0.5 gives 20·5.011 =
                ' 100.21, plus 0.5, halved is 50.36, floored to 50, divided by 0.5 is 100, times
                ' 0.5 gives a maximum of 50.
                Rpoint = CInt(Math.Floor((20 * Math.Log(Rig_latitude) + n_scale) / 2) / n_scale) * n_scale

            Case m_OptionKind3rdScale
                Dim len As Integer = Glb0.GLB_RealtimeAutoTuningGainTableCount - 1
                rigid = 100
                Dim i As Integer
                Dim Ras_Settings As Integer
                Dim Rax_Settings As Integer

                ' The scan stops at the first entry matching Max_Rigidity, so a Now_Rigidity match
                ' is taken only from entries up to and including that one.
                For i = 0 To len
                    If Glb0.GLB_RealtimeAutoTuningGainTable(i).RigiditySetting = Now_Rigidity Then
                        Ras_Settings = Glb0.GLB_RealtimeAutoTuningGainTable(i).SpeedFrequency
                    End If

                    If Glb0.GLB_RealtimeAutoTuningGainTable(i).RigiditySetting = Max_Rigidity Then
                        Rax_Settings = Glb0.GLB_RealtimeAutoTuningGainTable(i).SpeedFrequency
                        Exit For
                    End If
                Next
                ' For example, SpeedFrequency 400 at the maximum rigidity and 200 at the current
                ' one gives 1.235·2·100 = 247, which becomes the maximum when n_scale is 1.
                Rig_latitude = ((1.235 * Rax_Settings / Ras_Settings) * 100)

                Rpoint = n_scale * CInt(Math.Floor((Rig_latitude + n_scale / 2)) / n_scale)

            Case Else
                rigid = Glb0.GLB_FitGain2Step5Option(index).Area_from * n_scale
                Rpoint = Glb0.GLB_FitGain2Step5Option(index).Area_to * n_scale
        End Select

        ' Rounding to the cell's decimal places keeps the limits on the same step grid as the
        ' increment.
        cellSpin.Minimum = CDec(Math.Round(rigid, cellSpin.DecimalPlaces))

        cellSpin.Maximum = CDec(Math.Round(Rpoint, cellSpin.DecimalPlaces))
        Return cellSpin
    End Function


    ''' <summary>
    ''' Centres on Panaterm unless it is minimized, then builds styles, columns and rows, in that
    ''' order, because each step uses what the one before created.
    ''' </summary>
    Private Sub FrmFitGain2Option_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Panaterm.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
            Me.Left = CInt(Panaterm.Left + ((Panaterm.Width - Me.Width) / 2))
            Me.Top = CInt(Panaterm.Top + ((Panaterm.Height - Me.Height) / 2))
        End If

        Me.Icon = CType(GLB15.rm.GetObject("IcoPANATERM"), System.Drawing.Icon)
        Me.Font = AppFonts.MiddleFont(False)


        ' コントロール生成
        Call InitControl()

        ' Grid初期化
        Call InitDataGridView()

        ' Grid 表示
        Call DispGridData(True)

        ' Set only after the grid is filled, so value-change events raised while it was being
        ' populated were ignored.
        LoadFlg = True
        'フォームをアクティブにする
        Activate()

    End Sub

    ''' <summary>
    ''' Both buttons only close the form; Exec reads DialogResult afterwards, and a modal form
    ''' closed with no result set reports Cancel.
    ''' </summary>
    Private Sub Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click, CmdOK.Click

        '終了
        Me.Close()

    End Sub

    ''' <summary>
    ''' Turns an edited display value into a raw parameter, sends it when it differs, and puts the
    ''' old value back in the cell when the drive did not take it.
    ''' </summary>
    Private Sub dgvOption_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvOption.CellValueChanged

        If Not LoadFlg Then
            Return
        End If

        If StopFlg Then
            Return
        End If

        Dim RowIx As Integer = e.RowIndex
        Dim Index As Integer
        Dim assort As Integer
        Dim no As Integer
        Dim methodNo As String
        Dim chkbuf As Double
        Dim oval As Double
        Dim factor As Double

        ' Index が無いと変更前の値が分からない
        If IsNumeric(dgvOption.Rows(RowIx).Cells("dgvCIndex").Value) = False Then
            Return
        End If

        Index = CInt(dgvOption.Rows(RowIx).Cells("dgvCIndex").Value)
        chkbuf = CDbl(dgvOption.Rows(RowIx).Cells("dgvCValue").Value)
        methodNo = CStr(dgvOption.Rows(RowIx).Cells("dgvCKind").Value)

        ' The depth-margin row changes only n_depth; nothing is sent to the drive.
        If dgvOption.Rows(RowIx).Cells("dgvCKind").Value = m_OptionKindDepthMargin Then
            n_depth = chkbuf
            ChkCellColorChange(CDec(CDbl(dgvOption.Rows(RowIx).Cells("dgvCRecomm").Value)), CDec(chkbuf), RowIx)
            Return

        Else
            assort = Glb0.GLB_FitGain2Step5Option(Index).Assortment
            no = Glb0.GLB_FitGain2Step5Option(Index).No
            factor = Math.Round(CDbl(Glb0.GLB_ParaMenu(assort, no).IncreaseValue), CInt(Glb0.GLB_ParaMenu(assort, no).DecimalPlaces))

            oval = Glb0.GLB_user_data(assort, no)

            ' Display back to raw: 12.3 / 0.1 gives 123; CInt rounds to the nearest integer.
            chkbuf = CInt(chkbuf / factor)

            'サーボオフ中ドライブのパラメータだった場合、前回のページから戻った都合上、設定が反映されていない
            If oval <> chkbuf Then
                CngPmtVal(assort, no, chkbuf, oval)

                ' If the form was disposed while CngPmtVal ran, stop before touching the grid.
                If Me.IsDisposed = True Then

                    Return
                End If

                ' An unchanged global value means the write did not happen, so the cell is reset
                ' to the old display value.
                If Glb0.GLB_user_data(assort, no) = oval Then

                    dgvOption.Rows(RowIx).Cells("dgvCValue").Value = Math.Round(oval * factor, CInt(Glb0.GLB_ParaMenu(assort, no).DecimalPlaces))

                    Return
                End If
            End If
        End If
        ' Here the raw recommended value is compared with the raw new value, unlike DispGridData,
        ' which compares scaled display values.
        ChkCellColorChange(CDec(RecommParas.Item(Index)), CDec(chkbuf), RowIx)
    End Sub

    ''' <summary>
    ''' The highlight marks any value that differs from the recommendation, including one typed back
    ''' to the same number with a different rounding.
    ''' </summary>
    Private Sub ChkCellColorChange(recomm_value As Decimal, now_value As Decimal, rows As Integer)

        If recomm_value <> now_value Then
            dgvOption.Rows(rows).Cells("dgvCValue").Style = m_ChangeStyle
        Else
            dgvOption.Rows(rows).Cells("dgvCValue").Style = m_ValueStyle
        End If
    End Sub

    ''' <summary>
    ''' First refreshes the stored value: it is received from the drive when a port is open, or
    ''' reset to oV when none is; only if that differs from V is V stored and sent.
    ''' </summary>
    Private Sub CngPmtVal(ByVal IX As Integer, ByVal IY As Integer, ByRef V As Double, ByRef oV As Double)
        Dim buf As Integer
        Dim buff As String
        Dim SW As Boolean

        'サーボオフ中ドライブのパラメータの場合は、一番新しい設定を再受信
        If (com.GLB_Port <> com.enumPort.enumNone) Then
            ' Parameters with attribute 8 are received through the system-parameter call; all
            ' others through the single-parameter call.
            If pmt_Renamed.PMT_ChkAtr(IX, IY, 8) Then     'トルクドライブ　負荷ﾄﾞﾗｲﾌﾞかﾁｪｯｸ
                MSDA_cmd.MSDA_RecvOneSysPara(IX, IY)
            Else                                    '一般パラメータの場合
                MSDA_cmd.MSDA_RecvOnePara(IX, IY)   'パラメータ1個を受信
            End If
        Else
            Glb0.GLB_user_data(IX, IY) = oV
        End If

        ' buf keeps the refreshed value so a failed send can restore it.
        If Glb0.GLB_user_data(IX, IY) <> V Then
            buf = CInt(Glb0.GLB_user_data(IX, IY))

            ' With attribute 384 or 8 the new value is not stored at all, so the caller sees the
            ' refreshed value and reverts the cell.
            If (pmt_Renamed.PMT_ChkAtr(IX, IY, 384) = False) AndAlso (pmt_Renamed.PMT_ChkAtr(IX, IY, 8) = False) Then
                Glb0.GLB_user_data(IX, IY) = V

                '参照アドレスのパラメータ1個を送信
                If (com.GLB_Port <> com.enumPort.enumNone) Then
                    '変更中
                    buff = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting").ToString
                    SW = True
                    Call working(buff, SW)

                    'パラメータの送信
                    SW = True
                    buff = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString
                    ' The value is sent only after MSD_check passes, and read back after a
                    ' successful send; either failure restores buf and shows the failure message.
                    If (msd_cmd.MSD_check(SW, buff)) Then
                        If (MSDA_cmd.MSDA_SendOnePara(IX, IY)) Then
                            buff = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading").ToString
                            SW = True
                            Call working(buff, SW)      'working 中... 表示
                            MSDA_cmd.MSDA_RecvOnePara(IX, IY)  'パラメータ1個を受信

                            buff = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Change").ToString
                            SW = False
                            Call working(buff, SW)      'working OK 表示
                        Else
                            '変更に失敗しました。
                            Glb0.GLB_user_data(IX, IY) = buf
                            buff = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString

                            SW = False
                            Call working(buff, SW)
                        End If
                    Else
                        '変更に失敗しました。
                        Glb0.GLB_user_data(IX, IY) = buf
                        buff = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString
                        SW = False
                        Call working(buff, SW)
                    End If
                End If
            End If
        End If

    End Sub

    'ワーキング表示
    'msg:メッセージ、SW:True=ワーキング中"、False=ＯＫ
    Private Sub working(ByRef msg As String, ByRef SW As Boolean)

        'メニューを書き換える
        Panaterm.UpdStat(msg)

        ' SW True shows the wait cursor for an operation in progress; False restores the default
        ' cursor with the final message.
        If SW Then
            '"working中"表示で、カーソル変更
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Else
            'OKを表示してカーソルを戻す
            Cursor.Current = System.Windows.Forms.Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Clicking any cell jumps editing to the value cell of the selected row.
    ''' </summary>
    Private Sub dgvOption_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvOption.CellClick

        If Not LoadFlg Then
            Return
        End If

        If StopFlg Then
            Return
        End If

        SelectSet()
    End Sub

    ''' <summary>
    ''' Finds the one selected row, selects its value cell and starts editing it; read-only header
    ''' cells cannot be edited.
    ''' </summary>
    Private Function SelectSet() As Boolean
        Dim RowIx As Integer

        Dim retFlg As Boolean = True

        Try
            For RowIx = 0 To dgvOption.RowCount - 1
                Dim row As DataGridViewRow = Me.dgvOption.Rows(RowIx)
                If row.Selected Then
                    row.Cells("dgvCValue").Selected = True
                    Me.dgvOption.BeginEdit(True)
                    Exit For
                End If

                row = Nothing
            Next

        Catch ex As Exception
            ' Any exception during selection only turns the result False, and the click handler
            ' ignores the returned value.
            retFlg = False

        End Try

        Return retFlg
    End Function
End Class
End Namespace
