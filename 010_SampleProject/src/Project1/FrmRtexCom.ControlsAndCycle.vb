' Builds and drives the form's parameter grid, its communication-rate combo box and its
' cycle-monitor area. InitControl_Setting fills the rate combo first, then lays out the grid
' columns and loads rows through DispGridData. InitControl_Cycle wires the five cycle panels to
' their labels, draws the blue and red lamp bitmaps and shows the current cycle time through
' SetRTEXCycleData. The event handlers write edits back into GLB_user_data and, when online, send
' them on. StopFlg is the shared busy flag: each handler sets it while working and returns at once
' if another handler already holds it, which keeps nested control events from running the same
' write twice.
Option Explicit On

Imports System.ComponentModel

Namespace Project1
Partial Friend Class FrmRtexCom
    Inherits Form

#Region "コントロールの初期化"
    '==========================================================================================
    '	機能	:	画面項目の初期化依頼
    '	引数	:	なし
    '	戻り値	:	なし
    '==========================================================================================
    Private Sub InitControl_Setting()

        ' The combo is filled before the grid is touched, and DispGridData runs last because it
        ' needs every ColItem column to exist and be configured first.
        Dim HeaderStyle As DataGridViewCellStyle
        HeaderStyle = Nothing

        'コントロール初期化
        InitControl_ComboBox()                                                              'データグリッドビューにアイテムを作成

        'ヘッダ部のスタイルを設定
        HeaderStyle = New DataGridViewCellStyle
        ' Selection colours match the normal colours, so the column header cells never change
        ' colour when a cell or row is selected.
        With HeaderStyle
            .BackColor = SystemColors.Control
            .ForeColor = SystemColors.ControlText
            .SelectionBackColor = SystemColors.Control
            .SelectionForeColor = SystemColors.ControlText
        End With

        With dgvSetting
            .ColumnHeadersDefaultCellStyle = HeaderStyle
            .DefaultCellStyle.WrapMode = DataGridViewTriState.[False]

            'ジャンプコード設定用グリッドの設定
            .ColumnCount = System.Enum.GetNames(GetType(ColItem)).Length

            ' Clearing the rows here leaves the grid empty until DispGridData adds the parameter
            ' rows at the end of this method.
            .RowCount = 0

            ' ヘッダーのテキストの位置を調整する
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.TopLeft
            .TopLeftHeaderCell.Value = ""
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter


            ' This gives the row header five percent of the grid width, for example 700 px gives
            ' 35 px, though the next line hides the row header anyway.
            .RowHeadersWidth = (.Width * 5) \ 100
            .RowHeadersVisible = False

            ' Columns are always reached by their ColItem position, never by Name, so the columns
            ' given the same resource string as their Name stay distinct for the code.
            .Columns(ColItem.Index).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(ColItem.Index).Name = "Index"
            .Columns(ColItem.Index).Width = 50    ' インデックス
            .Columns(ColItem.Index).MinimumWidth = 50
            .Columns(ColItem.Index).ReadOnly = True
            .Columns(ColItem.Index).Visible = False

            .Columns(ColItem.Name).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(ColItem.Name).Name = rm.GetString("FrmPara_FrmPara_NameHeader")        'パラメータ名              '項目名
            .Columns(ColItem.Name).Width = 320
            .Columns(ColItem.Name).MinimumWidth = 160
            .Columns(ColItem.Name).ReadOnly = True
            .Columns(ColItem.Name).Visible = True

            .Columns(ColItem.Value).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(ColItem.Value).Name = rm.GetString("FrmPara_FrmPara_ValueHeader")        '設定値                 '項目名
            .Columns(ColItem.Value).Width = 265
            .Columns(ColItem.Value).MinimumWidth = 110
            ' Value is the only column left editable; every other column is read-only, and the
            ' hidden ones carry per-row data that the RowLeave handler reads back.
            .Columns(ColItem.Value).ReadOnly = False
            .Columns(ColItem.Value).Visible = True

            ' Enable stays hidden but holds the flag that RowLeave compares with pEditEnable to
            ' decide whether a row may be written back at all.
            .Columns(ColItem.Enable).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(ColItem.Enable).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(ColItem.Enable).Name = rm.GetString("FrmRtexCom_FrmRtexCom_dgvSetting_EnableHeader")    '有効            '項目名
            .Columns(ColItem.Enable).Width = 70
            .Columns(ColItem.Enable).MinimumWidth = 70
            .Columns(ColItem.Enable).ReadOnly = True
            .Columns(ColItem.Enable).Visible = False

            .Columns(ColItem.Assort).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(ColItem.Assort).Name = rm.GetString("FrmPara_FrmPara_AssortmentHeader")  '大分類        '項目名
            .Columns(ColItem.Assort).Width = 50
            .Columns(ColItem.Assort).MinimumWidth = 40
            .Columns(ColItem.Assort).ReadOnly = True
            .Columns(ColItem.Assort).Visible = True

            .Columns(ColItem.No).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(ColItem.No).Name = rm.GetString("FrmPara_FrmPara_NoHeader")             'パラメータNo    '項目名
            .Columns(ColItem.No).Width = 50
            .Columns(ColItem.No).MinimumWidth = 40
            .Columns(ColItem.No).ReadOnly = True
            .Columns(ColItem.No).Visible = True

            .Columns(ColItem.Min).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(ColItem.Min).Name = rm.GetString("FrmPara_FrmPara_MinHeader")           '最小値            '項目名
            .Columns(ColItem.Min).Width = 50
            .Columns(ColItem.Min).MinimumWidth = 5
            .Columns(ColItem.Min).ReadOnly = True
            .Columns(ColItem.Min).Visible = False

            .Columns(ColItem.Max).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(ColItem.Max).Name = rm.GetString("FrmPara_FrmPara_MaxHeader")           '最大値           '項目名
            .Columns(ColItem.Max).Width = 50
            .Columns(ColItem.Max).MinimumWidth = 5
            .Columns(ColItem.Max).ReadOnly = True
            .Columns(ColItem.Max).Visible = False

            .Columns(ColItem.Attrib).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Attrib, Kind, Type, Scale, DecPl and oValue are hidden data columns. RowLeave picks
            ' its action from Kind, the cell style from Attrib, and the stored value from oValue,
            ' Type, Bit or Scale.
            .Columns(ColItem.Attrib).Name = rm.GetString("FrmPara_FrmPara_IndexNoHeader") '比較レジスタインデックス番号    '項目名
            .Columns(ColItem.Attrib).Width = 50
            .Columns(ColItem.Attrib).MinimumWidth = 5
            .Columns(ColItem.Attrib).ReadOnly = True
            .Columns(ColItem.Attrib).Visible = False

            .Columns(ColItem.Kind).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(ColItem.Kind).Name = rm.GetString("FrmPara_FrmPara_IndexNoHeader")     '表示形態    '項目名
            .Columns(ColItem.Kind).Width = 50
            .Columns(ColItem.Kind).MinimumWidth = 5
            .Columns(ColItem.Kind).ReadOnly = True
            .Columns(ColItem.Kind).Visible = False

            .Columns(ColItem.Type).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(ColItem.Type).Name = rm.GetString("FrmPara_FrmPara_IndexNoHeader")     '型    '項目名
            .Columns(ColItem.Type).Width = 50
            .Columns(ColItem.Type).MinimumWidth = 5
            .Columns(ColItem.Type).ReadOnly = True
            .Columns(ColItem.Type).Visible = False

            .Columns(ColItem.Bit).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(ColItem.Bit).Name = rm.GetString("FrmBlockCSetIN_FrmBlockCSetIN_BitHeader")  'ビット番号    '項目名
            .Columns(ColItem.Bit).Width = 50
            .Columns(ColItem.Bit).MinimumWidth = 40
            .Columns(ColItem.Bit).ReadOnly = True
            .Columns(ColItem.Bit).Visible = True

            .Columns(ColItem.Scale).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(ColItem.Scale).Name = rm.GetString("FrmPara_FrmPara_IndexNoHeader")   '実効値    '項目名
            .Columns(ColItem.Scale).Width = 50
            .Columns(ColItem.Scale).MinimumWidth = 5
            .Columns(ColItem.Scale).ReadOnly = True
            .Columns(ColItem.Scale).Visible = False

            .Columns(ColItem.DecPl).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(ColItem.DecPl).Name = rm.GetString("FrmBlockCSetIN_FrmBlockCSetIN_BitHeader")   'ビット    '項目名
            .Columns(ColItem.DecPl).Width = 50
            .Columns(ColItem.DecPl).MinimumWidth = 5
            .Columns(ColItem.DecPl).ReadOnly = True
            .Columns(ColItem.DecPl).Visible = False

            .Columns(ColItem.oValue).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(ColItem.oValue).Name = rm.GetString("FrmPara_FrmPara_ValueHeader")    '内部設定値    '項目名
            .Columns(ColItem.oValue).Width = 50
            .Columns(ColItem.oValue).MinimumWidth = 5
            .Columns(ColItem.oValue).ReadOnly = True
            .Columns(ColItem.oValue).Visible = False

            ' With sorting turned off, rows keep the order DispGridData wrote, so a saved row
            ' index such as dgvSelRow still points at the same parameter after an update.
            .Columns(ColItem.Index).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Name).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Value).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Enable).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Assort).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.No).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Min).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Max).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Attrib).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Kind).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Type).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Bit).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Scale).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.DecPl).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.oValue).SortMode = DataGridViewColumnSortMode.NotSortable

            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .Columns(ColItem.Enable).Resizable = DataGridViewTriState.[False]
            ' Full-row selection with MultiSelect off leaves at most one row marked Selected, and
            ' that is the row the RowLeave loop looks for.
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .ShowCellToolTips = False
            .MultiSelect = False
        End With

        ' Rows are loaded only after the column layout above is complete.
        DispGridData()

    End Sub

    '==========================================================================================
    '	機能	:   コンボボックスのアイテム項目を初期化する
    '	引数	:	なし
    '	戻り値	:	なし
    '==========================================================================================
    Private Sub InitControl_ComboBox()

        '一旦クリア
        cmbComRate.Items.Clear()

        '作業用変数
        Dim Ai As Integer
        ' A one-column table named "Display" backs the combo. Its rows follow the order of
        ' GLB_RtexRateData, so a combo index is also an index into that array.
        Dim SrcTable As DataTable = New DataTable
        ' If no entry matches the current parameters, the combo falls back to the first entry,
        ' index 0.
        Dim SetNo As Integer = 0
        '作業用変数初期化
        Ai = 0
        SetNo = 0
        SrcTable.Columns.Add("Display", GetType(String))


        ' The upper bound is inclusive, so GLB_RtexRateDataCount + 1 rows are added. There is no
        ' Exit For, so when several entries match, the last match sets SetNo.
        For Ai = 0 To GLB_RtexRateDataCount
            With GLB_RtexRateData(Ai)
                SrcTable.Rows.Add(.Name)
                ' For model 26, the parameter at pAssortDef/pNoDef decides which pair is compared.
                ' When it is -1 or less, the extension parameter is compared with SetValue(2) in
                ' place of SetValue(0).
                If GLB_Model = 26 Then
                    'TZ381では、空間高調波と通常妨害は定数なので
                    If CType(GLB_user_data(pAssortDef, pNoDef), Integer) > -1 Then
                        If CType(GLB_user_data(pAssortDef, pNoDef), Integer) = .SetValue(0) And CType(GLB_user_data(pAssortRate, pNoRate), Integer) = .SetValue(1) Then
                            SetNo = Ai
                        End If
                    Else
                        ' Example: with the default parameter at -1, the extension parameter at
                        ' 300 and the rate parameter at 2, an entry with SetValue(2) = 300 and
                        ' SetValue(1) = 2 becomes the selection.
                        If CType(GLB_user_data(pAssortExt, pNoExt), Integer) = .SetValue(2) And CType(GLB_user_data(pAssortRate, pNoRate), Integer) = .SetValue(1) Then
                            SetNo = Ai
                        End If
                    End If

                Else
                    ' Example: with the default parameter at 5 and the rate parameter at 2, the
                    ' entry whose SetValue(0) is 5 and SetValue(1) is 2 is chosen.
                    If CType(GLB_user_data(pAssortDef, pNoDef), Integer) = .SetValue(0) And CType(GLB_user_data(pAssortRate, pNoRate), Integer) = .SetValue(1) Then
                        SetNo = Ai
                    End If
                End If
            End With
        Next


        cmbComRate.DisplayMember = "Display"

        ' DropDownList allows only entries from the table, so SelectedIndex always maps back to a
        ' GLB_RtexRateData entry.
        cmbComRate.DropDownStyle = ComboBoxStyle.DropDownList
        ' DisplayMember is set before DataSource, so the entries show their Display text at once.
        ' Binding and then setting SelectedIndex can raise SelectedValueChanged, which runs
        ' cmbComRate_SelectedValueChanged unless StopFlg is set.
        cmbComRate.DataSource = SrcTable
        cmbComRate.SelectedIndex = SetNo

    End Sub
#End Region

#Region "Cycle監視関連"
    '==========================================================================================
    '	機能	:	RTEX周期設定モニタ実行中判定
    '	引数	:	なし
    '	戻り値	:	STRUCT       モニタ実行中判定  True:実行中  False:未実行中
    '==========================================================================================
    Private Function ChkDisptpCycle() As Boolean

        '戻り値初期化
        ChkDisptpCycle = False

        '通信確立していれば周期設定中かをチェック
        If fOnline Then
            ' Offline the result is always False, whatever fCompCycleCmd holds.
            ChkDisptpCycle = fCompCycleCmd
        End If

    End Function

    '==========================================================================================
    '	機能	:	RTEX周期画面アイテムの初期化
    '	引数	:	なし
    '	戻り値	:	なし
    '==========================================================================================
    Private Sub InitControl_Cycle()
        Dim Ai As Integer = 0

        ' "0." padded to five characters gives "0.000", a format with three decimal places.
        CycleFormat = "0.".PadRight(5, "0"c)

        ' CycleData gets one slot for each name in CycleDataIs, and each slot starts at zero.
        ReDim CycleData(System.Enum.GetNames(GetType(CycleDataIs)).Length - 1)
        For Ai = 0 To CycleData.Length - 1
            CycleData(Ai) = 0
        Next

        ' The five designer controls of each kind are gathered into arrays so that index Ai covers
        ' panel, title, data and unit together. The title and unit loops read
        ' GLB_RtexCyclicItem(0) to (4), so that array needs at least five entries.
        ReDim tlpCycleSet(4)
        tlpCycleSet(0) = tlpCycleSet_1
        tlpCycleSet(1) = tlpCycleSet_2
        tlpCycleSet(2) = tlpCycleSet_3
        tlpCycleSet(3) = tlpCycleSet_4
        tlpCycleSet(4) = tlpCycleSet_5

        ReDim lblCycleTitle(4)
        lblCycleTitle(0) = lblCycleTitle_1
        lblCycleTitle(1) = lblCycleTitle_2
        lblCycleTitle(2) = lblCycleTitle_3
        lblCycleTitle(3) = lblCycleTitle_4
        lblCycleTitle(4) = lblCycleTitle_5
        For Ai = 0 To lblCycleTitle.Length - 1
            lblCycleTitle(Ai).Text = GLB_RtexCyclicItem(Ai).Name & ":"
        Next

        ReDim lblCycleData(4)
        lblCycleData(0) = lblCycleData_1
        lblCycleData(1) = lblCycleData_2
        lblCycleData(2) = lblCycleData_3
        lblCycleData(3) = lblCycleData_4
        lblCycleData(4) = lblCycleData_5
        For Ai = 0 To lblCycleData.Length - 1
            ' The first three values use CycleFormat, so a zero shows as "0.000". The last two
            ' show as plain integers, so a zero shows as "0".
            If Ai < 3 Then
                lblCycleData(Ai).Text = CInt(CycleData(Ai)).ToString(CycleFormat)
            Else
                lblCycleData(Ai).Text = CInt(CycleData(Ai)).ToString()
            End If
            ' Every data label starts with black text on light grey before any monitor value
            ' arrives.
            lblCycleData(Ai).ForeColor = Color.Black
            lblCycleData(Ai).BackColor = Color.LightGray
        Next

        ReDim lblCycleUnit(4)
        lblCycleUnit(0) = lblCycleUnit_1
        lblCycleUnit(1) = lblCycleUnit_2
        lblCycleUnit(2) = lblCycleUnit_3
        lblCycleUnit(3) = lblCycleUnit_4
        lblCycleUnit(4) = lblCycleUnit_5
        For Ai = 0 To lblCycleUnit.Length - 1
            lblCycleUnit(Ai).Text = GLB_RtexCyclicItem(Ai).Unit
        Next

        ' Items 0 and 1 of GLB_RtexCyclicSet are kept as the start and communication settings for
        ' the cycle monitor.
        PVT_CyclelStart = GLB_RtexCyclicSet(0)          '周期時間
        PVT_CyclelCom = GLB_RtexCyclicSet(1)            '同期動作状態

        ' The Invalidate call at the end of this method makes the picture box repaint through this
        ' handler.
        AddHandler Me.picCycleMon.Paint, AddressOf PicCycleMon_Paint                                        'デフォルト状態で設定
        ' This bitmap is only a placeholder. It is disposed further down and replaced by the blue
        ' normal bitmap.
        PicCyclelMonitor = New Bitmap(Me.picCycleMon.Width, Me.picCycleMon.Height)
        'Bitmap作成、デフォルト(青色)
        PicCyclelMonitor_Normal = New Bitmap(Me.picCycleMon.Width, Me.picCycleMon.Height)
        Dim normalCnvt01 As Graphics
        normalCnvt01 = Graphics.FromImage(PicCyclelMonitor_Normal)
        ' The fill is drawn first and the black outline on top of it, so the ring covers the
        ' fill's edge. The red warning bitmap is built the same way.
        DrawCircleFill(PicCyclelMonitor_Normal, Me.picCycleMon.Width, Me.picCycleMon.Height, Color.Blue)
        DrawCircle(PicCyclelMonitor_Normal, Me.picCycleMon.Width, Me.picCycleMon.Height, Color.Black)
        normalCnvt01.Dispose()
        'Bitmap作製、警告閾値越え＆エラー状態(赤色)
        PicCyclelMonitor_Warn = New Bitmap(Me.picCycleMon.Width, Me.picCycleMon.Height)
        Dim warnCnvt01 As Graphics
        warnCnvt01 = Graphics.FromImage(PicCyclelMonitor_Warn)
        DrawCircleFill(PicCyclelMonitor_Warn, Me.picCycleMon.Width, Me.picCycleMon.Height, Color.Red)
        DrawCircle(PicCyclelMonitor_Warn, Me.picCycleMon.Width, Me.picCycleMon.Height, Color.Black)
        warnCnvt01.Dispose()
        PicCyclelMonitor.Dispose()
        ' After this assignment PicCyclelMonitor and PicCyclelMonitor_Normal refer to the same
        ' bitmap.
        PicCyclelMonitor = PicCyclelMonitor_Normal
        picCycleMon.Invalidate()

        '周期設定情報から表示する項目を抽出
        SetRTEXCycleData()

    End Sub
    ''' <summary>
    ''' Finds the current cycle time from the communication parameters and shows it with the unit
    ''' text from lblCycleUnit(0). That label must already be filled, which InitControl_Cycle does
    ''' before calling this method.
    ''' </summary>
    Private Sub SetRTEXCycleData()
        Dim Ai As Integer = 0
        Dim cycleTime As Integer = 0

        ' The time is reset on every call. Offline it stays 0 and the label text is left as it
        ' was.
        pCycle_Time = 0

        '通信確立していればCycle値を反映
        If fOnline Then

            'Ex_In_Time0からこの時間をRTEX_Com24　時の値を取得する
            For Ai = 0 To GLB_RtexRateItem(0).Input.Length - 1
                ' The entries are scanned in order, and Exit For stops at the first one whose
                ' SetValue equals the stored parameter for the current axis.
                With GLB_RtexRateItem(0)
                    'GLB_PrevUserDataではなくGLB_user_dataを参照すると、周期時間1秒と周期時間10秒の切り替え時に0秒に戻ってしまう障害に対応する
                    If GLB_PrevUserData(CInt(GLB_axis_no), pAssortDef, pNoDef) = .Input(Ai).SetValue Then
                        ' When the entry name is numeric it is the time itself. For example, a
                        ' name of "10" gives 10, shown as "10.000" followed by the unit.
                        If Integer.TryParse(.Input(Ai).Name, cycleTime) Then
                            pCycle_Time = cycleTime
                            Exit For
                        Else
                            ' When the name is not numeric, the time comes from the extension
                            ' parameter divided by 1000. For example, 2500 gives 2.5, shown as
                            ' "2.500".
                            pCycle_Time = GLB_PrevUserData(CInt(GLB_axis_no), pAssortExt, pNoExt) / 1000
                            Exit For
                        End If
                    End If
                End With
            Next

            '表示
            lblCycleData_Now.Text = rm.GetString("FrmRtexCom_FrmRtexCom_tpCycle_lblCycleData_Now") & " = " & pCycle_Time.ToString(CycleFormat) & " " & lblCycleUnit(0).Text

        End If

    End Sub
    '==========================================================================================
    '	機能	:	円の描画(塗りつぶし)サブ
    '	引数	:	Object      Dev     表示先オブジェクト
    '				Int         Width   表示幅
    '				Int         Height  表示高さ
    '				Color       Col     表示色
    '	戻り値	:	なし
    '==========================================================================================
    Private Sub DrawCircleFill(ByRef Dev As Object,
                               ByRef Width As Integer,
                               ByRef Height As Integer,
                               ByRef Col As Color)
        ' Dev is either a Bitmap or, through late binding, any object with a Graphics property,
        ' such as the arguments of a Paint event.
        Dim CnvtByRef As Graphics           'Control/Graphics変換用
        Dim PenInfo As Pen                  '書く度に生成するので

        'Graphicsオブジェクトの生成
        If TypeName(Dev) = "Bitmap" Then
            ' Only a Graphics object created here from a Bitmap is disposed at the end. A Graphics
            ' taken from Dev belongs to the caller and is left open.
            CnvtByRef = Graphics.FromImage(Dev)
        Else
            CnvtByRef = Dev.Graphics
        End If

        'Graphicsオブジェクトの描画関数呼び出し
        PenInfo = New Pen(Col)
        ' The pen is used only for its width here. The ellipse is shrunk by 2 so that it lines up
        ' with the 2 px outline from DrawCircle. For example, a 20x20 box gives an 18x18 ellipse
        ' at 0,0.
        PenInfo.Width = 2
        Using BrushInfo As New SolidBrush(Col)
            CnvtByRef.FillEllipse(BrushInfo, 0, 0, Width - PenInfo.Width, Height - PenInfo.Width)
        End Using
        PenInfo.Dispose()
        If TypeName(Dev) = "Bitmap" Then
            CnvtByRef.Dispose()
        End If
    End Sub
    '==========================================================================================
    '	機能	:	円の描画(輪郭のみ)サブ
    '	引数	:	Object      Dev     表示先オブジェクト
    '				Int         Width   表示幅
    '				Int         Height  表示高さ
    '				Color       Col     表示色
    '	戻り値	:	なし
    '==========================================================================================
    Private Sub DrawCircle(ByRef Dev As Object,
                           ByRef Width As Integer,
                           ByRef Height As Integer,
                           ByRef Col As Color)
        Dim CnvtByRef As Graphics           'Control/Graphics変換用
        Dim PenInfo As Pen                  '書く度に生成するので

        'Graphicsオブジェクトの生成
        If TypeName(Dev) = "Bitmap" Then
            CnvtByRef = Graphics.FromImage(Dev)
        Else
            CnvtByRef = Dev.Graphics
        End If

        'Graphicsオブジェクトの描画関数呼び出し
        PenInfo = New Pen(Col)
        PenInfo.Width = 2
        ' The outline uses the same rectangle as DrawCircleFill, Width and Height minus the 2 px
        ' pen width, so the ring sits on the edge of the fill.
        CnvtByRef.DrawEllipse(PenInfo, 0, 0, Width - PenInfo.Width, Height - PenInfo.Width)
        PenInfo.Dispose()
        If TypeName(Dev) = "Bitmap" Then
            CnvtByRef.Dispose()
        End If
    End Sub
#End Region

#Region "コントロールイベント"
    Private Sub cmbComRate_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbComRate.SelectedValueChanged
        ' Static keeps the last handled index between calls. Because it starts at -1, the first
        ' selection is always handled, and choosing the same entry again does nothing.
        Static preIndex As Integer = -1
        Dim Ai As Integer
        Dim Bi As Integer

        Ai = 0
        Bi = 0

        ' StopFlg blocks reentry while this handler or a grid handler is writing parameters.
        If StopFlg = False Then
            If preIndex <> cmbComRate.SelectedIndex Then

                StopFlg = True

                Ai = cmbComRate.SelectedIndex
                With GLB_RtexRateData(Ai)

                    ' The inclusive loop writes GLB_RtexRateItemCount + 1 items. Item 2 is skipped
                    ' when the entry's SetValue(0) is above -1.
                    For Bi = 0 To GLB_RtexRateItemCount
                        '最後のレートフラグの項目[2] のみ実効減速比対応する
                        If (.SetValue(0) > -1) And (Bi = 2) Then
                        Else
                            ' Example: an entry with SetValue {5, 2, 300} writes 5 and 2 to items
                            ' 0 and 1 and leaves item 2 alone. With SetValue(0) = -1, the 300 is
                            ' written as well.
                            GLB_user_data(GLB_RtexRateItem(Bi).Assort, GLB_RtexRateItem(Bi).No) = .SetValue(Bi)
                        End If
                    Next
                End With


                '通信確立していれば値の反映
                If fOnline Then
                    ' The refresh timer starts only when sending succeeds. A failed send leaves
                    ' GLB_user_data changed but not reloaded.
                    If SendRTEXPara(GLB_RTEX_Para, False) Then
                        'RTEXパラメータ送信OKならタイマ起動
                        'パラメータの再取得と再表示
                        ActiVateTimShowInit()
                    End If
                End If

                '選択されたセットNOからモニタリミットを設定する
                SetLimitSetting()

                ' preIndex is updated only after the write, send and limit setting have all run.
                preIndex = Ai

                StopFlg = False
            End If
        End If
    End Sub
    '==========================================================================================
    '	機能	:	データグリッドビュー更新
    '	引数	:	なし
    '	戻り値	:	なし
    '==========================================================================================
    Private Sub dgvSetting_Update() Handles dgvSetting.CmdUpd

        Try
            ' This returns at once if another handler holds StopFlg, so a grid update never
            ' overlaps a combo change or a row write-back.
            If StopFlg Then
                Exit Sub
            End If

            StopFlg = True

            ' The row is remembered so the same row's Value cell can be selected again after
            ' UpdateOnePara.
            dgvSelRow = dgvSetting.CurrentCell.RowIndex                                         '選択Ros番号取得

            ' With focus on the update button, a RowLeave raised by the focus change finds the
            ' active control named CmdUpdVal and StopFlg set, so it writes nothing back.
            Me.ActiveControl = CmdUpdVal                                                        '更新ボタンをアクティブ化
            'パラメータ変更
            UpdateOnePara(0)

            'パラメーターセル範囲選択実施
            Me.ActiveControl = dgvSetting                                                       'DものGridをアクティブ化
            ' The row index saved in dgvSelRow must still exist after UpdateOnePara.
            dgvSetting.CurrentCell = dgvSetting.Rows(dgvSelRow).Cells(ColItem.Value)                        '再選択

            ' StopFlg is cleared only after the grid has been refocused and its cell reselected.
            StopFlg = False
        Catch ex As Exception
            ' Any failure, such as a missing current cell or a row that no longer exists, is
            ' swallowed. Clearing the flag keeps the other handlers working.
            StopFlg = False

        End Try

    End Sub
    '==========================================================================================
    '	機能	:	データグリッドビューの行からフォーカスオフ
    '	引数	:	なし
    '	戻り値	:	なし
    '==========================================================================================
    Private Sub dgvSetting_RowLeave(sender As Object,
                               e As DataGridViewCellEventArgs) Handles dgvSetting.RowLeave

        '作業用変数
        Dim Ai As Integer
        Dim Bi As Integer

        ' Ai is declared outside the Try, so the Finally block can still see which row the loop
        ' stopped on.
        Ai = 0                                                                          '一時保存行数初期化
        Bi = 0                                                                          '最終行数

        '閉じるのボタンを押したときは無視
        If Me.ActiveControl IsNot Nothing Then
            ' Pressing the update button, or any time StopFlg is set, skips the whole write-back,
            ' because the button's own handler performs the update.
            If Me.ActiveControl.Name <> "CmdUpdVal" AndAlso Not StopFlg Then
                StopFlg = True

                Dim Updated As Boolean = False
                Try
                    'データグリッドビューの全行を操作
                    Bi = dgvSetting.RowCount - 1
                    ' On an empty grid Bi is -1, the loop body never runs, and the Finally block
                    ' finds Ai greater than Bi.
                    For Ai = 0 To Bi
                        With dgvSetting.Rows(Ai)
                            '選択されてない行は飛ばす
                            If .Selected Then
                                '初期値が異なる項目のみ
                                If (.Cells(ColItem.Enable).Value = pEditEnable) Then
                                    '表示形態で処理を除ける
                                    Select Case .Cells(ColItem.Kind).Value
                                        Case KIND_COMBO
                                            ' Rebuilds the shown text from oValue, so an
                                            ' unconfirmed edit in the Value cell is dropped when
                                            ' the row is left.
                                            Dim VisiVal As Integer = 0                      'データ格納位置のデータを一時格納
                                            Dim RetVal As String = ""                       '復帰値設定
                                            VisiVal = CType(.Cells(ColItem.oValue).Value, Integer)
                                            ValueToCmbItem(RetVal, CType(.Cells(ColItem.Name).Value, String), CType(VisiVal, String))
                                            .Cells(ColItem.Value).Value = CObj(RetVal)
                                            ' Exit Try jumps straight to Finally with Ai still on
                                            ' this row, so that row's value is written back there.
                                            Updated = True
                                            Exit Try
                                        Case KIND_SPIN
                                            ' A spin row gets its Value reset to oValue, so
                                            ' leaving the row drops an unconfirmed edit.
                                            .Cells(ColItem.Value).Value = .Cells(ColItem.oValue).Value
                                            Updated = True
                                            Exit Try
                                        ' A code row does not exit early. The loop goes on, and
                                        ' after a complete loop Ai equals Bi + 1.
                                        Case KIND_CODE
                                            Dim incomingText As String = CType(.Cells(ColItem.Value).Value, String)

                                            '入力された値を戻す
                                            Dim HexDataCell As New DataGridViewTextBoxCell
                                            ' A new text cell replaces the old one, and the typed
                                            ' text is put back into it. When bit 16 of Attrib
                                            ' is set, the row gets the ValStyle_Init style;
                                            ' otherwise it gets ValStyle_Normal.
                                            .Cells(ColItem.Value) = HexDataCell
                                            If .Cells.Count > .DataGridView.ColumnCount Then .Cells.RemoveAt(3) ' Mono inserts the cell rather than replacing it

                                            ' The mask tests the value 16. For example, Attrib 18
                                            ' gives 18 And 16 = 16 and the init style, while
                                            ' Attrib 2 gives 0 and the normal style.
                                            If .Cells(ColItem.Attrib).Value And 16S Then
                                                .Cells(ColItem.Value).Style = ValStyle_Init
                                            Else
                                                .Cells(ColItem.Value).Style = ValStyle_Normal
                                            End If

                                            .Cells(ColItem.Value).Value = CObj(incomingText)
                                            ' Tag is cleared on the new cell so it carries nothing
                                            ' over from the replaced one.
                                            .Cells(ColItem.Value).Tag = ""
                                        Case KIND_TITLE
                                    End Select
                                Else
                                    '有効でない場合即抜け
                                    Exit Sub
                                End If
                            End If
                        End With
                    Next
                Catch ex As Exception
                Finally
                    ' RefreshEdit reloads the cell being edited from the value just restored, so
                    ' the editor shows it in place of the discarded input.
                    If Updated Then dgvSetting.RefreshEdit()

                    '作業用変数
                    Dim ControlAssort As Integer = 0                                    'コントロール用変数
                    Dim ControlNo As Integer = 0

                    '選択行位置の初期化
                    '該当行のデータ取得
                    If Ai <= Bi Then
                        With dgvSetting.Rows(Ai)
                            ControlAssort = CType(.Cells(ColItem.Assort).Value, Integer)    'コントロール位置チェック
                            ControlNo = CType(.Cells(ColItem.No).Value, Integer)
                            ' The editable check runs again because the Exit Sub path for a
                            ' non-editable row also arrives here, and such a row must write
                            ' nothing.
                            If .Cells(ColItem.Enable).Value = pEditEnable Then
                                Select Case .Cells(ColItem.Kind).Value
                                    Case KIND_COMBO
                                        ' Bit-type combo rows change only the Bit column's bit of the
                                        ' parameter through SetParaBit. The other bits of the
                                        ' stored value are kept. Other combo rows replace the
                                        ' whole value with oValue.
                                        If .Cells(ColItem.Type).Value = TYPE_BIT Then
                                            If .Cells(ColItem.oValue).Value = BitSet.bitON Then
                                                GLB_user_data(ControlAssort, ControlNo) = SetParaBit(ControlAssort, ControlNo, CType(.Cells(ColItem.Bit).Value, Integer), BitSet.bitON)
                                            Else
                                                GLB_user_data(ControlAssort, ControlNo) = SetParaBit(ControlAssort, ControlNo, CType(.Cells(ColItem.Bit).Value, Integer), BitSet.bitOFF)
                                            End If
                                        Else
                                            GLB_user_data(ControlAssort, ControlNo) = CType(.Cells(ColItem.oValue).Value, Double)
                                        End If
                                    Case Else
                                        ' Spin and code rows store the shown Value, converted with
                                        ' Scale through GetTruthValue.
                                        GLB_user_data(ControlAssort, ControlNo) = GetTruthValue(CType(.Cells(ColItem.Value).Value, Double), CType(.Cells(ColItem.Scale).Value, Double))
                                End Select
                            End If
                        End With
                    End If

                    ' StopFlg is always released here, even after an exception swallowed by the
                    ' empty Catch or an early Exit Sub.
                    StopFlg = False
                End Try
            End If
        End If

    End Sub

    '==========================================================================================
    '	機能	:	パラメータのセットボタン押下処理
    '	引数	:	object  sender  : 飛んできたオブジェクト
    '				EventArgs   e   : イベントオブジェクト
    '	戻り値	:	なし
    '==========================================================================================
    Private Sub CmdUpdVal_Click(sender As Object,
                                e As EventArgs) Handles CmdUpdVal.Click

        Try
            ' Setting StopFlg first makes the RowLeave and update handlers ignore the focus
            ' changes this click causes.
            StopFlg = True                                                                      '操作停止設定
            CmdUpdVal.Enabled = False                                                           'ボタンを無効

            ' The row index is saved for use after UpdateOnePara. A grid without a current cell
            ' throws here, which lands in the Catch.
            dgvSelRow = dgvSetting.CurrentCell.RowIndex                                         '選択Ros番号取得

            'パラメータ変更
            UpdateOnePara(0)

            ' The flag is released before the redisplay timer starts, so later handlers are not
            ' blocked. On success the button is still disabled when this method returns.
            StopFlg = False                                                                     '操作開始設定

            'パラメータの再取得と再表示
            ActivateTimReDisp()

        Catch ex As Exception
            ' A failure re-enables the button at once so the user can try the update again.
            StopFlg = False
            CmdUpdVal.Enabled = True

        End Try

    End Sub

    '==========================================================================================
    '	機能	:	データグリッドビューの行にフォーカス処理
    '	引数	:	Object      sender      : イベントの発生したオブジェクトへの参照
    '				EventArgs   e           : イベントのデータを格納しているオブジェクト
    '	戻り値	:	なし
    '==========================================================================================
    Private Sub dgvSetting_Enter(sender As Object,
                                   e As EventArgs) Handles dgvSetting.Enter

    End Sub

    '==========================================================================================
    '	機能	:	データグリッドビューのキー押下処理
    '	引数	:	object      sender  : イベントの発生したオブジェクトへの参照
    '				KeyEventArgs e      : イベントのデータを格納しているオブジェクト
    '	戻り値	:	なし
    '==========================================================================================
    Private Sub dgvSetting_KeyDown(sender As Object,
                                   e As System.Windows.Forms.KeyEventArgs) Handles dgvSetting.KeyDown

        ' Key presses are ignored while another handler holds StopFlg.
        If StopFlg Then
            Exit Sub
        End If

        ' Only Up and Down call SelectSet. Tab, Left, Right and every other key get no extra
        ' handling here and are left to the grid.
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Tab
            Case System.Windows.Forms.Keys.Left
            Case System.Windows.Forms.Keys.Right
            Case System.Windows.Forms.Keys.Up
                SelectSet()
            Case System.Windows.Forms.Keys.Down
                SelectSet()
            Case Else
        End Select

    End Sub
#End Region


End Class
End Namespace
