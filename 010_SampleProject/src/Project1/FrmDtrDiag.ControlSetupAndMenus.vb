' Sets up and runs the diagnosis screen. The designer controls of five slider rows are gathered
' into arrays indexed 0 to 4, labelled from the global parameter tables and wired to shared event
' handlers. Two monitor grids are filled from the monitor definitions and a bit mask, and drawing
' coordinates are computed for each slider panel. On close, the timers are stopped and parameters
' may be auto-saved. Toolbar buttons are routed to the menu handlers for parameter receive, send
' and EEPROM write, which disable the form's controls while they work and guard against re-entry
' with static flags.
Option Strict Off
Option Explicit On

Imports PARAM
Imports M6PDL
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D

Namespace Project1
Partial Friend Class FrmDtrDiag
    Inherits System.Windows.Forms.Form

    'ダイアグノーシス用コントロールの初期化
    Private Sub InitDiagnosisControl()
        ' Builds parallel control arrays so row ii of every array is one slider. Row ii's name
        ' comes from GLB_SignFacter(Indexlist(ii)) and its limit texts from Paras_UpperLimit(ii)
        ' and Paras_LowerLimit(ii), so these tables must line up with the rows by index. The
        ' method ends by filling both monitor grids and calling DispDiagMonitor.
        ' InitSliderCoordinate reads pnlSliderList, so it depends on this method having run first.
        Dim ii As Integer = 0
        Dim cntInertia As Integer
        Dim cntTorque As Integer
        Dim headerStyle As DataGridViewCellStyle

        ' ReDim with upper bound 4 gives five elements, 0 to 4, one for each designer control
        ' assigned below.
        ReDim tblSliderList(4)
        tblSliderList(0) = tblSlider00
        tblSliderList(1) = tblSlider01
        tblSliderList(2) = tblSlider02
        tblSliderList(3) = tblSlider03
        tblSliderList(4) = tblSlider04

        ReDim pnlSliderList(4)
        pnlSliderList(0) = PicSlider00
        pnlSliderList(1) = PicSlider01
        pnlSliderList(2) = PicSlider02
        pnlSliderList(3) = PicSlider03
        pnlSliderList(4) = PicSlider04
        ' All five panels share PicSlider_Paint, so that handler has to tell the rows apart
        ' through its sender.
        For ii = 0 To pnlSliderList.Length - 1
            AddHandler pnlSliderList(ii).Paint, AddressOf PicSlider_Paint
            pnlSliderList(ii).Font = m_SliderFont
            pnlSliderList(ii).BackColor = BackColor_Window
        Next

        ReDim PicSliderBitmap(4)
        PicSliderBitmap(0) = PicSliderBitmap00
        PicSliderBitmap(1) = PicSliderBitmap01
        PicSliderBitmap(2) = PicSliderBitmap02
        PicSliderBitmap(3) = PicSliderBitmap03
        PicSliderBitmap(4) = PicSliderBitmap04

        ReDim lblNameList(4)
        lblNameList(0) = lblSliderName00
        lblNameList(1) = lblSliderName01
        lblNameList(2) = lblSliderName02
        lblNameList(3) = lblSliderName03
        lblNameList(4) = lblSliderName04
        For ii = 0 To lblNameList.Length - 1
            ' Indexlist maps a row to its entry in GLB_SignFacter, so Indexlist needs at least
            ' five entries here.
            lblNameList(ii).Text = GLB_SignFacter(Indexlist(ii)).Name
            lblNameList(ii).Font = m_SliderFont
            lblNameList(ii).BackColor = BackColor_LightGray
        Next

        ReDim lblUnitList(4)
        lblUnitList(0) = lblSliderUnit00
        lblUnitList(1) = lblSliderUnit01
        lblUnitList(2) = lblSliderUnit02
        lblUnitList(3) = lblSliderUnit03
        lblUnitList(4) = lblSliderUnit04
        For ii = 0 To lblUnitList.Length - 1
            With Paras_UpperLimit(ii)
                ' The unit is looked up in GLB_ParaMenu using the assortment and number of the
                ' row's upper-limit parameter, and one unit label serves the whole row.
                lblUnitList(ii).Text = GLB_ParaMenu(CInt(.assortment), CInt(.no)).Unit
            End With
            lblUnitList(ii).Font = m_SliderFont
        Next

        ReDim lblNowValueTxtList(4)
        lblNowValueTxtList(0) = lblNowValueTxt00
        lblNowValueTxtList(1) = lblNowValueTxt01
        lblNowValueTxtList(2) = lblNowValueTxt02
        lblNowValueTxtList(3) = lblNowValueTxt03
        lblNowValueTxtList(4) = lblNowValueTxt04
        For ii = 0 To lblNowValueTxtList.Length - 1
            lblNowValueTxtList(ii).Text = rm.GetString("FrmTrbl_FrmTrbl_NowValue")
            lblNowValueTxtList(ii).BackColor = BackColor_LightGray
        Next

        ReDim lblNowValueList(4)
        lblNowValueList(0) = lblNowValue00
        lblNowValueList(1) = lblNowValue01
        lblNowValueList(2) = lblNowValue02
        lblNowValueList(3) = lblNowValue03
        lblNowValueList(4) = lblNowValue04

        '上限値
        ReDim lblUpperList(4)
        lblUpperList(0) = lblLimitMax00
        lblUpperList(1) = lblLimitMax01
        lblUpperList(2) = lblLimitMax02
        lblUpperList(3) = lblLimitMax03
        lblUpperList(4) = lblLimitMax04
        For ii = 0 To lblUpperList.Length - 1
            ' The label is the localized upper-limit text, a line break, then the parameter as
            ' "(Pr<assortment>.<no>)". For example, assortment 6 and number 5 give "(Pr6.5)".
            lblUpperList(ii).Text = rm.GetString("FrmTrbl_FrmTrbl_UpperLimit") & vbCrLf & "(Pr" & Paras_UpperLimit(ii).assortment.ToString() & "." & Paras_UpperLimit(ii).no.ToString() & ")"
            lblUpperList(ii).BackColor = BackColor_LightGray
        Next

        ReDim nudUpperList(4)
        nudUpperList(0) = nudLimitMax00
        nudUpperList(1) = nudLimitMax01
        nudUpperList(2) = nudLimitMax02
        nudUpperList(3) = nudLimitMax03
        nudUpperList(4) = nudLimitMax04
        For ii = 0 To nudUpperList.Length - 1
            nudUpperList(ii).BackColor = BackColor_Window
            ' Every upper-limit control raises its events into the same two handlers, so those
            ' handlers have to tell the rows apart through their sender.
            AddHandler nudUpperList(ii).ParaUpdate, AddressOf nudLimitMaxParaUpdate
            AddHandler nudUpperList(ii).ValueChanged, AddressOf nudLimitMax_ValueChanged
        Next

        '下限値
        ReDim lblLowerList(4)
        lblLowerList(0) = lblLimitMin00
        lblLowerList(1) = lblLimitMin01
        lblLowerList(2) = lblLimitMin02
        lblLowerList(3) = lblLimitMin03
        lblLowerList(4) = lblLimitMin04
        For ii = 0 To lblLowerList.Length - 1
            ' Built the same way as the upper-limit text, but from Paras_LowerLimit(ii).
            lblLowerList(ii).Text = rm.GetString("FrmTrbl_FrmTrbl_LowerLimit") & vbCrLf & "(Pr" & Paras_LowerLimit(ii).assortment.ToString() & "." & Paras_LowerLimit(ii).no.ToString() & ")"
            lblLowerList(ii).BackColor = BackColor_LightGray
        Next

        ReDim nudLowerList(4)
        nudLowerList(0) = nudLimitMin00
        nudLowerList(1) = nudLimitMin01
        nudLowerList(2) = nudLimitMin02
        nudLowerList(3) = nudLimitMin03
        nudLowerList(4) = nudLimitMin04
        For ii = 0 To nudLowerList.Length - 1
            nudLowerList(ii).BackColor = BackColor_Window
            AddHandler nudLowerList(ii).ParaUpdate, AddressOf nudLimitMinParaUpdate
            AddHandler nudLowerList(ii).ValueChanged, AddressOf nudLimitMin_ValueChanged
        Next

        '判定条件
        ReDim lblConditionList(GLB_SignConditionCount)
        lblConditionList(0) = lblDecisionTime
        lblConditionList(1) = lblVelocity
        lblConditionList(2) = lblTorqueTime
        For ii = 0 To lblConditionList.Length - 1
            With GLB_SignCondition(ii)
                ' The text is the condition name, its unit in brackets, a line break and the
                ' parameter. For example, a condition with assortment 7, number 2 and unit ms
                ' would read "Name[ms]" over "(Pr7.2)".
                lblConditionList(ii).Text = .Name & "[" & GLB_ParaMenu(.Assort, .No).Unit & "]" & vbCrLf & "(Pr" & .Assort.ToString() & "." & .No.ToString() & ")"
            End With
        Next

        ReDim nudConditionList(GLB_SignConditionCount)
        nudConditionList(0) = nudDecisionTime
        nudConditionList(1) = nudVelocity
        nudConditionList(2) = nudTorqueTime
        For ii = 0 To nudConditionList.Length - 1
            nudConditionList(ii).BackColor = BackColor_Window
            AddHandler nudConditionList(ii).ParaUpdate, AddressOf nudConditionParaUpdate
            AddHandler nudConditionList(ii).ValueChanged, AddressOf nudCondition_ValueChanged
        Next

        '警告表示
        ReDim lblWarnList(4)
        lblWarnList(0) = lblWarn00
        lblWarnList(1) = lblWarn01
        lblWarnList(2) = lblWarn02
        lblWarnList(3) = lblWarn03
        lblWarnList(4) = lblWarn04
        For ii = 0 To lblWarnList.Length - 1
            ' Each warning label starts with "---" on a light gray background.
            lblWarnList(ii).Text = "---"
            lblWarnList(ii).BackColor = BackColor_LightGray
        Next

        grbSetting.Text = rm.GetString("FrmDtrDiag_FrmDtrDiag_grbSettingText")
        grbInertia.Text = rm.GetString("FrmDtrDiag_FrmDtrDiag_grbInertiaText")
        ' A series name that contains "LINEAR" anywhere gets the thrust wording for the group box.
        ' Any other series gets the torque wording.
        If GLB_SeriesMei.IndexOf("LINEAR") >= 0 Then
            grbTorque.Text = rm.GetString("FrmDtrDiag_FrmDtrDiag_grbTorqueText_Thrust")
        Else
            grbTorque.Text = rm.GetString("FrmDtrDiag_FrmDtrDiag_grbTorqueText_Torque")
        End If
        rbtnEnable.Text = rm.GetString("FrmDtrDiag_FrmDtrDiag_rbtnEnabled")
        rbtnDisable.Text = rm.GetString("FrmDtrDiag_FrmDtrDiag_rbtnDisabled")

        'モニタ表のヘッダスタイル
        headerStyle = New DataGridViewCellStyle
        ' One style object is shared by both grids. Its selection colors equal its normal colors,
        ' so a selected header does not change appearance.
        With headerStyle
            .BackColor = System.Drawing.SystemColors.Control
            .ForeColor = System.Drawing.SystemColors.ControlText
            .SelectionBackColor = System.Drawing.SystemColors.Control
            .SelectionForeColor = System.Drawing.SystemColors.ControlText
        End With

        ' The grid has four columns: item name, bit number (hidden), item state text, and a
        ' True/False setting flag (hidden). Widths are fractions of the grid's width at this
        ' moment. For example, a 500-pixel grid gets visible columns of 330 and 150 pixels.
        With dgv_DiagMon_Torque
            .ColumnHeadersDefaultCellStyle = headerStyle
            .ColumnCount = 4
            .RowCount = 0
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .RowHeadersWidth = CInt(.Width * 0.05)
            .RowHeadersVisible = False
            .Font = m_MonitorFont
            .Columns(0).Name = rm.GetString("FrmDtrDiag_FrmDtrDiag_DeteriorationDiagnosisHeader")
            .Columns(0).Width = CInt(.Width * 0.66)
            .Columns(1).Name = rm.GetString("FrmBlockCSetIN_FrmBlockCSetIN_BitHeader").ToString
            .Columns(1).Width = CInt(.Width * 0.19)
            .Columns(1).Visible = False
            .Columns(2).Name = rm.GetString("FrmTrbl_FrmTrbl_Koumoku").ToString
            .Columns(2).Width = CInt(.Width * 0.3)
            .Columns(3).Name = rm.GetString("ModPopPrn_ModPopPrn_POP_InitPrint_Setting").ToString
            .Columns(3).Width = CInt(.Width * 0.19)
            .Columns(3).Visible = False
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(0).Resizable = DataGridViewTriState.True
            .Columns(1).Resizable = DataGridViewTriState.True
            .Columns(2).Resizable = DataGridViewTriState.True
            .Columns(3).Resizable = DataGridViewTriState.True
            .ScrollBars = ScrollBars.Both
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
        End With

        ' The inertia grid is laid out exactly like the torque grid, so any change to one layout
        ' should be made to both.
        With dgv_DiagMon_Inertia
            .ColumnHeadersDefaultCellStyle = headerStyle
            .ColumnCount = 4
            .RowCount = 0
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .RowHeadersWidth = CInt(.Width * 0.05)
            .RowHeadersVisible = False
            .Font = m_MonitorFont
            .Columns(0).Name = rm.GetString("FrmDtrDiag_FrmDtrDiag_DeteriorationDiagnosisHeader")
            .Columns(0).Width = CInt(.Width * 0.66)
            .Columns(1).Name = rm.GetString("FrmBlockCSetIN_FrmBlockCSetIN_BitHeader").ToString
            .Columns(1).Width = CInt(.Width * 0.19)
            .Columns(1).Visible = False
            .Columns(2).Name = rm.GetString("FrmTrbl_FrmTrbl_Koumoku").ToString
            .Columns(2).Width = CInt(.Width * 0.3)
            .Columns(3).Name = rm.GetString("ModPopPrn_ModPopPrn_POP_InitPrint_Setting").ToString
            .Columns(3).Width = CInt(.Width * 0.19)
            .Columns(3).Visible = False
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(0).Resizable = DataGridViewTriState.True
            .Columns(1).Resizable = DataGridViewTriState.True
            .Columns(2).Resizable = DataGridViewTriState.True
            .Columns(3).Resizable = DataGridViewTriState.True
            .ScrollBars = ScrollBars.Both
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
        End With

        'モニタ項目の登録
        cntInertia = 0
        cntTorque = 0
        For dt As Short = 0 To GLB_SignMonitorCount
            Select Case GLB_SignMonitor(dt).Type
                Case Type_M_Inertia
                    With dgv_DiagMon_Inertia
                        .RowCount = cntInertia + 1
                        .Rows(cntInertia).Cells(0).Value = GLB_SignMonitor(dt).Name
                        .Rows(cntInertia).Cells(0).Style = m_DefaultCellStyle
                        .Rows(cntInertia).Cells(0).ToolTipText = GLB_SignMonitor(dt).Message
                        .Rows(cntInertia).Cells(1).Value = GLB_SignMonitor(dt).Bit
                        .Rows(cntInertia).Cells(1).Style = m_DefaultCellStyle
                        ' The bit test shifts PVT_MonitorValue right by the item's Bit and keeps
                        ' the lowest bit. For example, a value of 5 (binary 101) with Bit 2 gives
                        ' 1, so the row gets the red style, CmbItem1 and flag True. With Bit 1 it
                        ' gives 0, so the row gets the rose style, CmbItem0 and flag False.
                        If ((PVT_MonitorValue >> GLB_SignMonitor(dt).Bit) And 1) <> 0 Then
                            .Rows(cntInertia).Cells(2).Style = m_CellStyle_Red
                            .Rows(cntInertia).Cells(2).Value = GLB_SignMonitor(dt).CmbItem1
                            .Rows(cntInertia).Cells(3).Value = True
                        Else
                            .Rows(cntInertia).Cells(2).Style = m_CellStyle_Rose
                            .Rows(cntInertia).Cells(2).Value = GLB_SignMonitor(dt).CmbItem0
                            .Rows(cntInertia).Cells(3).Value = False
                        End If
                        .Rows(cntInertia).Cells(2).ToolTipText = GLB_SignMonitor(dt).Message
                    End With
                    cntInertia += 1
                Case Type_M_Torque
                    With dgv_DiagMon_Torque
                        .RowCount = cntTorque + 1
                        .Rows(cntTorque).Cells(0).Value = GLB_SignMonitor(dt).Name
                        .Rows(cntTorque).Cells(0).Style = m_DefaultCellStyle
                        .Rows(cntTorque).Cells(0).ToolTipText = GLB_SignMonitor(dt).Message
                        .Rows(cntTorque).Cells(1).Value = GLB_SignMonitor(dt).Bit
                        .Rows(cntTorque).Cells(1).Style = m_DefaultCellStyle
                        If ((PVT_MonitorValue >> GLB_SignMonitor(dt).Bit) And 1) <> 0 Then
                            .Rows(cntTorque).Cells(2).Style = m_CellStyle_Red
                            .Rows(cntTorque).Cells(2).Value = GLB_SignMonitor(dt).CmbItem1
                            .Rows(cntTorque).Cells(3).Value = True
                        Else
                            .Rows(cntTorque).Cells(2).Style = m_CellStyle_Rose
                            .Rows(cntTorque).Cells(2).Value = GLB_SignMonitor(dt).CmbItem0
                            .Rows(cntTorque).Cells(3).Value = False
                        End If
                        .Rows(cntTorque).Cells(2).ToolTipText = GLB_SignMonitor(dt).Message
                    End With
                    cntTorque += 1
            End Select
        Next

        ' This runs only after both grids hold every monitor row.
        DispDiagMonitor()
    End Sub

#Region "FFTsetting"
    ''' <summary>
    ''' Runs once for each Indexlist entry. It grows PVT_SliderItem while keeping earlier items,
    ''' sizes each item from its matching panel, and derives pixel positions for the vertical line,
    ''' three horizontal lines, the ball and the limit box. Indexlist must not be longer than
    ''' pnlSliderList, which has five panels.
    ''' </summary>
    Private Sub InitSliderCoordinate()
        Dim tmp_Width As Short
        Dim tmp_Height As Short
        Dim Interval_x_short As Short
        Dim margin_x_short As Short
        Dim Interval_y_short As Short
        Dim Expand_y_short As Short
        ' These two fixed pixel offsets shift the text and shapes to the left. The one named for
        ' height is also subtracted from horizontal positions.
        Dim tmp_width_short As Short = 14
        Dim tmp_height_short As Short = 8

        For ii As Integer = 0 To Indexlist.Length - 1
            ReDim Preserve PVT_SliderItem(ii)
            PVT_SliderItem(ii).Initialize(pnlSliderList(ii).Width, pnlSliderList(ii).Height)

            With PVT_SliderItem(ii)
                '基本座標
                'Picture内の横幅
                tmp_Width = .Width - ((.x_margin * 2))
                'Picutre内の高さ
                tmp_Height = .Height - ((.y_margin * 2))

                'Picutureの横幅を6分割
                Interval_x_short = CShort((tmp_Width / 6))
                'Picutureの横幅を8分割
                margin_x_short = CShort((tmp_Width / 8))
                'Picutureの高さを2分割
                Interval_y_short = CShort((tmp_Height / 2))
                'Pictureの高さを16分割
                Expand_y_short = CShort((tmp_Height / 16))
                '下位３桁を10進数表記に変換するためのシフト量
                .x_shift = CShort((tmp_Width / 4))

                '文字の座標
                .Pos_Text = CShort((.Width - (((.Width - .line_width) / 2) - Interval_x_short) - .pen_width - .x_shift - tmp_width_short))

                '直線の座標
                'サーボ制御用として使用
                'V線
                .V_line_Ctr.pos_top = .y_margin
                ' As a worked example, take Width 200, Height 100, margins 10, line_width 2 and
                ' pen_width 1. Then tmp_Width is 180, tmp_Height is 80, Interval_y is 40, Expand_y
                ' is 5 and x_shift is 45. The vertical line runs from y 10 to 89, and its left
                ' edge is 99 - 45 - 8 = 46.
                .V_line_Ctr.pos_bottom = CShort(.Height - .y_margin - .pen_width)
                .V_line_Ctr.pos_left = CShort((((.Width - .line_width) / 2) - .x_shift - tmp_height_short))
                .V_line_Ctr.pos_right = CShort(.Width - ((.Width - .line_width) / 2) - .pen_width - .x_shift - tmp_height_short)
                .V_line_Ctr.col_sel = E_Col.Black
                'H線（基準）
                .H_line_Ref.pos_top = CShort((.y_margin + Interval_y_short))
                ' The reference line sits at half of the inner height below the top margin, which
                ' is 10 + 40 = 50 in the example. Its bottom is the top plus line_width minus
                ' pen_width.
                .H_line_Ref.pos_bottom = CShort(.H_line_Ref.pos_top + .line_width - .pen_width)
                ' The reference line extends further than the vertical line on each side by one
                ' eighth of the inner width. CShort rounds to even, so 180 / 8 = 22.5 becomes 22.
                .H_line_Ref.pos_left = CShort((((.Width - .line_width) / 2) - margin_x_short - .x_shift - tmp_height_short))
                .H_line_Ref.pos_right = CShort(.Width - (((.Width - .line_width) / 2) - margin_x_short) - .pen_width - .x_shift - tmp_height_short)
                .H_line_Ref.col_sel = E_Col.Black
                'H線（上限）
                .H_line_Upp.pos_top = CShort((.y_margin + Expand_y_short))
                ' The upper line sits one sixteenth of the inner height below the top margin, at
                ' 15 in the example. The lower line sits the same distance above the bottom
                ' margin, at 85.
                .H_line_Upp.pos_bottom = CShort(.H_line_Upp.pos_top + .line_width - .pen_width)
                ' The upper and lower lines reuse the reference line's horizontal extent, so all
                ' three horizontal lines align.
                .H_line_Upp.pos_left = CShort(.H_line_Ref.pos_left)
                .H_line_Upp.pos_right = CShort(.H_line_Ref.pos_right)
                .H_line_Upp.col_sel = E_Col.Black
                'H線（下限）
                .H_line_Low.pos_top = CShort(.y_margin + tmp_Height - Expand_y_short)
                .H_line_Low.pos_bottom = CShort(.H_line_Low.pos_top + .line_width - .pen_width)
                .H_line_Low.pos_left = .H_line_Ref.pos_left
                .H_line_Low.pos_right = .H_line_Ref.pos_right
                .H_line_Low.col_sel = E_Col.Black


                '中間股の座標を算出する。各位置は上と下の四角の位置ににする。
                '計算方法：半分の身長（LenHalf)を求める。
                '立つの中心位置（PosHalf）にLenHalfを追加及び減少する）
                '(PosTop & PosBtm)+-LenHalf
                .posTop = .H_line_Upp.pos_top
                ' The span runs from the top of the upper line to the bottom of the lower line,
                ' which is 15 to 86 in the example, a length of 71. lenHalf is CShort(35.5) = 36
                ' because of round-to-even, and posHalf is 86 - 36 = 50, measured up from the
                ' bottom.
                .posBtm = .H_line_Low.pos_bottom
                .lenHieght = .posBtm - .posTop
                .lenHalf = CShort(.lenHieght / 2)
                .posHalf = .posBtm - .lenHalf

                'ボール描画座標
                .Circle.pos_left = CShort(((.Width - .circle_width) / 2) - .x_shift - tmp_height_short)
                .Circle.pos_right = CShort(.Width - ((.Width - .circle_width) / 2) - (.pen_width * 2) - .x_shift - tmp_height_short)
                .Circle.col_sel = E_Col.Green

                '四角枠座標
                'サーボ制御用としてH線（基準）の座標を使用
                .Limit.pos_left = .H_line_Ref.pos_left
                .Limit.pos_right = .H_line_Ref.pos_right
                .Limit.col_sel = E_Col.LightBlue
            End With
        Next


    End Sub

    '指定されたダブル数値から小数点以下の長さを求める
    Private Function GetDecimalPlaces(ByVal Scaling As Double) As Integer
        ' Counts the characters after the first GLB15.DecimalSeparator in the value's string form.
        ' InStr is 1-based, so length minus position is the digit count. For example, "0.01" has
        ' length 4 with the separator at 2, giving 2. A value with no separator, such as "5",
        ' gives 0.
        Dim tmp_value As Integer

        If (InStr(Scaling.ToString, GLB15.DecimalSeparator) > 0) Then                  '小数点位置探す、Panelに表示する解発版の文字の小数点以下の数値を求める
            tmp_value = Scaling.ToString.Length - InStr(Scaling.ToString, GLB15.DecimalSeparator)
        Else
            tmp_value = 0
        End If
        Return tmp_value
    End Function

#End Region


    '終了
    Private Sub FrmDtrDiag_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' All four timers are stopped on close so that none of them ticks against the closing
        ' form.
        If TimPolling.Enabled = True Then
            TimPolling.Enabled = False
        End If
        If TimReDisp.Enabled = True Then
            TimReDisp.Enabled = False
        End If
        If TimShowData.Enabled = True Then
            TimShowData.Enabled = False
        End If
        If TimScrCap.Enabled = True Then
            TimScrCap.Enabled = False
        End If

        '自動セーブ
        Dim frm As New FrmEEP
        ' When GLB_ParaSync is True, FrmEEP runs its implicit-write command. The helper form is
        ' disposed whether or not it ran.
        If (GLB_ParaSync = True) Then
            frm.Exec("/USER/暗黙的に書込", False)
        End If
        frm.Dispose()

        Me.Visible = False
    End Sub

#Region "ツール・バー"

    ''' <summary>
    ''' ツール・バー処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Send.Click, Recv.Click, EEP.Click, ScreenCap.Click, tbExit.Click
        Dim key As Object

        ' The toolbar is refreshed before a handler that may take a long time runs.
        TBar.Refresh()

        ' Dispatch uses the late-bound sender.Name, which is allowed because Option Strict is Off.
        ' Renaming a button therefore changes its routing. ScreenCap only enables TimScrCap, and
        ' the capture itself happens on that timer's tick.
        key = sender.Name
        Select Case key

            Case "Recv"                                                                 '受信ボタン
                MnuPrmZyuShin_Click(MnuPrmZyuShin, New System.EventArgs())
            Case "Send"                                                                 '送信ボタン
                MnuUsrPrmSouShin_Click(MnuUsrPrmSouShin, New System.EventArgs())
            Case "EEP"
                MnuEepromKakiKomi_Click(MnuEepromKakiKomi, New System.EventArgs())
            Case "tbExit"                                                               '終了
                Call End_Click()
            Case "ScreenCap"
                TimScrCap.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' ツール・バー：終了
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub End_Click()

        ' Three timers are stopped here, and Close then raises FormClosed, which also stops
        ' TimShowData.
        TimPolling.Enabled = False
        TimReDisp.Enabled = False
        TimScrCap.Enabled = False

        Close()
    End Sub

#End Region

#Region "メニュー・バー：ファイル"
    '**アプリケーション初期設定
    Private Sub MnuFil_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFil.DropDownOpening
        ' The Panaterm form decides which File menu items are enabled, just before the dropdown
        ' opens.
        My.Forms.Panaterm.MnuFilEnable(Me)
    End Sub
#End Region

#Region "メニュー・バー：パラメータ・変換"

    ''' <summary>
    ''' ドライバダイアグノーシス用のパラメータデータの読み込み
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    ''' <remarks></remarks>
    Public Sub MnuPrmZyuShin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuPrmZyuShin.Click
        ' The static flag makes a second call return at once while a receive is already in
        ' progress, for example when a click arrives while the receive is still processing events.
        ' Finally clears the flag and re-enables the controls even after an exception or an early
        ' Exit Sub.
        Static CalledFirstFlag As Boolean = False
        If CalledFirstFlag = True Then
            Exit Sub
        End If

        Try
            CalledFirstFlag = True
            'コントロールの無効化
            EnabledSwitch(False)

            'ドライバダイアグノーシス用のパラメータデータの読み込み
            If RcvDiagnosisPara() = True Then

                'ドライバダイアグノーシス用のパラメータデータを設定
                UpdateDiagParaSet()

                '再描画
                RepaintPA()
            Else
                ' Exit Sub still runs the Finally block, so the flag is cleared here too.
                EnabledSwitch(True)

                Exit Sub
            End If
        Finally
            'コントロールの有効化
            EnabledSwitch(True)

            CalledFirstFlag = False
        End Try
    End Sub

    ''' <summary>
    ''' ドライバダイアグノーシス用のパラメータデータの書き込み
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    ''' <remarks></remarks>
    Public Sub MnuUsrPrmSouShin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuUsrPrmSouShin.Click
        ' This is the same re-entry guard as for receive, and Finally always clears the flag and
        ' restores the controls.
        Static InProgFlag As Boolean = False
        If InProgFlag = True Then
            Exit Sub
        End If

        Try
            InProgFlag = True
            'コントロールの無効化
            EnabledSwitch(False)

            MnuUsrPrmSouShin_ClickSub() 'データの書き込み
        Finally
            InProgFlag = False
            'コントロールの有効化
            EnabledSwitch(True)
        End Try
    End Sub
    ''' <summary>
    ''' The send sequence runs in this order: show the working indicator, check communication, send,
    ''' read the diagnosis parameters back, mark them as user-used, clear the indicator and repaint.
    ''' A failed send shows a failure message but still continues to the read-back.
    ''' </summary>
    Private Sub MnuUsrPrmSouShin_ClickSub()
        Dim dspMes As String
        Dim mBasInitFlag As Boolean

        dspMes = ""                                                                     '表示したいメッセージ
        mBasInitFlag = True                                                             '初期設定:初期設定が完了している場合、true
        working(dspMes, mBasInitFlag)                                                   '動作表示

        mBasInitFlag = True
        dspMes = rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send").ToString
        ' When MSD_check returns False, the interrupted message is shown with the flag False and
        ' nothing is sent.
        If (msd_cmd.MSD_check(mBasInitFlag, dspMes) = False) Then
            dspMes = rm.GetString("FrmPara_FrmPara_MnuPrmZyuShin_Click_interrupted").ToString
            mBasInitFlag = False
            working(dspMes, mBasInitFlag)
            Exit Sub
        End If

        If (SndDiagnosisPara() = False) Then
            dspMes = rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail")
            mBasInitFlag = False
            working(dspMes, mBasInitFlag)
        End If

        ' PMT_SetUserUse runs only when reading Paras_DiagPara back from the drive succeeds.
        If (MSDA_cmd.MSDA_RecvUserPara(Paras_DiagPara, True) = True) Then
            pmt_Renamed.PMT_SetUserUse(Paras_DiagPara, True)
        End If

        dspMes = ""                                                                     '表示したいメッセージ
        mBasInitFlag = False                                                            '初期設定:初期設定が完了している場合、true
        working(dspMes, mBasInitFlag)                                                   '動作表示

        RepaintPA()
    End Sub

    ''' <summary>
    ''' The communication check comes before the controls are disabled, so a failed check returns
    ''' with the form untouched. Otherwise FrmEEP runs its explicit-write command while the controls
    ''' are disabled, and afterwards every parameter is repainted.
    ''' </summary>
    Public Sub MnuEepromKakiKomi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuEepromKakiKomi.Click
        Dim frm As FrmEEP
        Dim mes As String
        Dim mBasInitFlag As Boolean

        mBasInitFlag = True
        mes = rm.GetString("WritingEEPROM").ToString

        If msd_cmd.MSD_check(mBasInitFlag, mes) = False Then
            Exit Sub
        End If

        'コントロール禁止
        EnabledSwitch(False)

        'EEPROM書込
        frm = New FrmEEP
        frm.Exec("/USER/明示的に書込", False)
        frm.Dispose()

        'コントロール禁止解除
        EnabledSwitch(True)

        '全てのパラメータを再表示
        RepaintPA()
    End Sub

#End Region

End Class
End Namespace
