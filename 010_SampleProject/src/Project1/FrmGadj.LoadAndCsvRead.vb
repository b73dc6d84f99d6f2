' Sets up the gain tuning form when it loads, and reads the settings file named by m_UsrFileName
' into m_Default_Value and m_Extract_Para. The Load handler reads that file first. It then works
' out the damping column visibility flags and builds the columns of the four parameter grids and
' the monitor grid. After that it fills the grids, selects the default parameter, starts both
' timers and only then clears StopFlg. StopFlg is shared state: while it is True,
' CheckDispDampingRows and AllPrmZyuShin OR user-use flags into dgv2_SD_Enabled and
' dgv2_SW_Enabled, and the Filter grid reads those flags for its column visibility. The file
' reader walks named groups of comma-separated records and passes each data record to GetData
' together with the current group name.
Option Strict Off
Option Explicit On

Imports System.Text
Imports Project1.GLB15
Imports Gantry

Namespace Project1
Partial Friend Class FrmGadj
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The order of steps matters here. StopFlg stays True until the grids and timers are set up,
    ''' so CheckDispDampingRows does its flag accumulation before dvgParam_2 reads the flags.
    ''' Panaterm.ToolStrip1 stays disabled for the whole setup and is enabled again only at the end.
    ''' </summary>
    Private Sub FrmGadj_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim GadjInfoFile As String
        Dim stFName, stFullPath As String
        Dim i As Short


        Panaterm.ToolStrip1.Enabled = False

        ' ｴﾗｰによりｸﾛｰｽﾞする場合は、ｸﾛ-ｽﾞしないようにｸﾘｱ
        ErrorClose = False

        ' Both flags are raised for the duration of setup; StopFlg goes back to False only after
        ' both timers are enabled, which per its own comment lets the periodic processing run.
        LoadFlg = True
        StopFlg = True

        Dim ini_flg As Boolean

        StartPosition = FormStartPosition.Manual
        Location = New Point(0, 0)
        Icon = CType(rm.GetObject("IcoWELVAREX"), System.Drawing.Icon)

        tbExit.Image = ImageList1.Images(0)
        EEP.Image = ImageList1.Images(1)
        ScreenCap.Image = ImageList1.Images(2)
        tbInfo.Image = ImageList1.Images(3)
        Recv.Image = ImageList1.Images(4)

        ' If the settings file is missing, of the wrong type or throws while being read,
        ' m_Extract_Para is replaced by an empty list, so entries the reader added before a thrown
        ' exception are discarded too.
        If CSV_GetUserData(m_UsrFileName) = False Then
            m_Extract_Para = New List(Of Extract_Para)
        End If

        AddHandler Panaterm.MnuFil.DropDownOpening, AddressOf Me.MnuFil_Click
        ''-------------------------------------------------------------------------------------------------------------------
        ''ﾍﾙﾌﾟﾌｧｲﾙ
        stFName = "help\" & rm.GetString("defFileLanguage").ToString & "AutoTuning.pdf"
        ' The help PDF name is "help\" plus a language prefix from the resources plus
        ' "AutoTuning.pdf"; when that file is absent, F1 help is switched off for the form instead
        ' of pointing at a missing file.
        stFullPath = UTY_AppFullPath(stFName)
        If System.IO.File.Exists(stFullPath) Then
            HelpProvider1.HelpNamespace = stFullPath
            HelpProvider1.SetShowHelp(Me, True)
        Else
            HelpProvider1.HelpNamespace = ""
            HelpProvider1.SetShowHelp(Me, False)
        End If

        ''------------------------------------------------------------------------------------------------------------------
        GadjInfoFile = "ini\def\" & GLB_GetInfoFilePath(InfoFile.AutoGainTuning, True)
        ' The info toolbar button and its menu item are enabled or disabled together, depending
        ' only on whether the info file exists.
        If System.IO.File.Exists(UTY_AppDataFullPath(GadjInfoFile)) Then
            tbInfo.Enabled = True
            MnuGadjHelp.Enabled = True
        Else
            tbInfo.Enabled = False
            MnuGadjHelp.Enabled = False
        End If

        ''画面遷移前処理------------------------------------------------------------------------------------------------------
        CheckDispDampingRows()

        ''画面サイズが変わったらスクロールバー表示------------------------------------------------------------------------------------------------------
        ini_flg = AutoScrolEnable(Me.Name, Me.GetType)
        ' AutoScroll is only ever switched on here; a False result leaves the form's current
        ' setting as it is.
        If ini_flg Then
            Me.AutoScroll = True
        End If
        ''各グリッドビューの初期パラメータを設定---------------------------------------------------------------------------------------------------------
        ''cobParam選択時のﾊﾟﾗﾒｰﾀ用---------------------------------------------------------------
        With dvgParam_0
            .ColumnCount = 4
            .RowCount = 1
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.TopLeft
            .TopLeftHeaderCell.Value = ""
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            ' dvgParam_0 uses integer division, which truncates: on a 410-pixel grid, column 1
            ' gets 410*19\100 = 7790\100 = 77. The other grids use "/", whose Double result is
            ' rounded on implicit conversion under Option Strict Off, so 410*15/100 = 61.5 becomes
            ' 62.
            .RowHeadersWidth = .Width * 5 \ 100
            .RowHeadersVisible = False

            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .Columns(0).Name = rm.GetString("FrmGadj_dvgParam_0_Name").ToString
            .Columns(0).Width = .Width * 40 \ 100
            ' Only the name column is read-only; value, estimate and unit cells stay editable.
            .Columns(0).ReadOnly = True
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .Columns(1).Name = rm.GetString("FrmGadj_dvgParam_0_Value").ToString
            .Columns(1).Width = .Width * 19 \ 100
            .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .Columns(2).Name = rm.GetString("FrmGadj_dvgParam_0_Suitei").ToString
            .Columns(2).Width = .Width * 19 \ 100
            .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .Columns(3).Name = rm.GetString("FrmGadj_dvgParam_0_Unit").ToString
            .Columns(3).Width = .Width * 15 \ 100


            .Columns.Item(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(3).SortMode = DataGridViewColumnSortMode.NotSortable

            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .Columns.Item(0).Resizable = DataGridViewTriState.False
            .Columns.Item(1).Resizable = DataGridViewTriState.False
            .Columns.Item(2).Resizable = DataGridViewTriState.False
            .Columns.Item(3).Resizable = DataGridViewTriState.False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = False
        End With

        ''[Home]パラメータ選択時のﾊﾟﾗﾒｰﾀ用---------------------------------------------------------------
        With dvgParam_1
            .ColumnCount = 6
            .RowCount = 1
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.TopLeft
            .TopLeftHeaderCell.Value = ""
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .RowHeadersWidth = .Width * 5 / 100
            .RowHeadersVisible = False

            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .Columns(0).Name = rm.GetString("FrmGadj_dvgParam_1_No").ToString
            ' Widths are percentages of the grid's current width, so they follow the designer size
            ' at load time and are not recalculated here if the grid is resized later.
            .Columns(0).Width = .Width * 10 / 100
            .Columns(0).ReadOnly = True
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .Columns(1).Name = rm.GetString("FrmGadj_dvgParam_1_Setbtn").ToString
            .Columns(1).Width = .Width * 15 / 100
            .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .Columns(2).Name = rm.GetString("FrmGadj_dvgParam_1_Clrbtn").ToString
            .Columns(2).Width = .Width * 15 / 100
            .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .Columns(3).Name = rm.GetString("FrmGadj_dvgParam_1_Shuhasu").ToString
            .Columns(3).Width = .Width * 15 / 100
            .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .Columns(4).Name = rm.GetString("FrmGadj_dvgParam_1_Width").ToString
            .Columns(4).Width = .Width * 20 / 100
            .Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .Columns(5).Name = rm.GetString("FrmGadj_dvgParam_1_Hukasa").ToString
            .Columns(5).Width = .Width * 20 / 100

            .Columns.Item(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(3).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(4).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(5).SortMode = DataGridViewColumnSortMode.NotSortable

            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .Columns.Item(0).Resizable = DataGridViewTriState.False
            .Columns.Item(1).Resizable = DataGridViewTriState.False
            .Columns.Item(2).Resizable = DataGridViewTriState.False
            .Columns.Item(3).Resizable = DataGridViewTriState.False
            .Columns.Item(4).Resizable = DataGridViewTriState.False
            .Columns.Item(5).Resizable = DataGridViewTriState.False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
            .MultiSelect = False
        End With


        ''[Filter]パラメータ選択時のﾊﾟﾗﾒｰﾀ用--------------------------------------------------------------------
        With dvgParam_2
            .ColumnCount = 7
            .RowCount = 1
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.TopLeft
            .TopLeftHeaderCell.Value = ""
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .RowHeadersWidth = .Width * 5 / 100
            .RowHeadersVisible = False

            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .Columns(0).Name = rm.GetString("FrmGadj_dvgParam_2_No").ToString
            .Columns(0).Width = .Width * 11 / 100
            .Columns(0).ReadOnly = True
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .Columns(1).Name = rm.GetString("FrmGadj_dvgParam_2_Setbtn").ToString
            .Columns(1).Width = .Width * 18 / 100

            .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .Columns(2).Name = rm.GetString("FrmGadj_dvgParam_2_Clrbtn").ToString
            .Columns(2).Width = .Width * 18 / 100

            .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .Columns(3).Name = rm.GetString("FrmGadj_dvgParam_2_Shuhasu").ToString
            .Columns(3).Width = .Width * 23 / 100

            .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .Columns(4).Name = rm.GetString("FrmGadj_dvgParam_2_Filter").ToString
            .Columns(4).Width = .Width * 23 / 100

            .Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .Columns(5).Name = rm.GetString("FrmGadj_dvgParam_1_Hukasa").ToString
            .Columns(5).Width = .Width * 23 / 100
            ' Columns 5 and 6 are shown only if CheckDispDampingRows, run earlier in this handler,
            ' found a parameter of kind m_DvgKind(7) or m_DvgKind(8) in use. Their captions reuse
            ' dvgParam_1 resource keys.
            .Columns(5).Visible = dgv2_SD_Enabled

            .Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .Columns(6).Name = rm.GetString("FrmGadj_dvgParam_1_Width").ToString
            .Columns(6).Width = .Width * 23 / 100
            .Columns(6).Visible = dgv2_SW_Enabled

            .Columns.Item(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(3).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(4).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(5).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(6).SortMode = DataGridViewColumnSortMode.NotSortable

            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .Columns.Item(0).Resizable = DataGridViewTriState.False
            .Columns.Item(1).Resizable = DataGridViewTriState.False
            .Columns.Item(2).Resizable = DataGridViewTriState.False
            .Columns.Item(3).Resizable = DataGridViewTriState.False
            .Columns.Item(4).Resizable = DataGridViewTriState.False
            .Columns.Item(5).Resizable = DataGridViewTriState.False
            .Columns.Item(6).Resizable = DataGridViewTriState.False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = False
        End With

        ''[Damping]タブのパラメータ選択時のパラメータ用
        With dvgParam_3
            .ColumnCount = 3
            .RowCount = 1
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.TopLeft
            .TopLeftHeaderCell.Value = ""
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .RowHeadersWidth = .Width * 5 / 100
            .RowHeadersVisible = False

            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .Columns(0).Name = rm.GetString("FrmGadj_dvgParam_3_Kind").ToString
            .Columns(0).Width = .Width * 38 / 100
            .Columns(0).ReadOnly = True
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .Columns(1).Name = rm.GetString("FrmGadj_dvgParam_3_Value").ToString
            ' The Value and Unit columns both take m_BaseDateCount as a percentage of the grid
            ' width; for example, 30 on a 500-pixel grid gives 150 pixels each.
            .Columns(1).Width = .Width * m_BaseDateCount / 100
            .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .Columns(2).Name = rm.GetString("FrmGadj_dvgParam_3_Unit").ToString
            .Columns(2).Width = .Width * m_BaseDateCount / 100

            .Columns.Item(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(2).SortMode = DataGridViewColumnSortMode.NotSortable

            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .Columns.Item(0).Resizable = DataGridViewTriState.False
            .Columns.Item(1).Resizable = DataGridViewTriState.False
            .Columns.Item(2).Resizable = DataGridViewTriState.False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = False
        End With


        Dim j As Short
        Dim ColMax As Integer
        ''モニタフォーマットから最大列数を取得
        ColMax = 0
        ' ColMax becomes the largest Order among format entries of kind m_CmdFormatKind(0);
        ' entries with Order below 1 are ignored. For example, Orders 1, 2 and 4 give ColMax = 4.
        For i = LBound(GLB_RealtimeAutoTuningCommandFormat) To UBound(GLB_RealtimeAutoTuningCommandFormat)
            If GLB_RealtimeAutoTuningCommandFormat(i).Kind = m_CmdFormatKind(0) And GLB_RealtimeAutoTuningCommandFormat(i).Order >= 1 Then
                If ColMax < GLB_RealtimeAutoTuningCommandFormat(i).Order Then ColMax = GLB_RealtimeAutoTuningCommandFormat(i).Order
            End If
        Next i

        ''モニタフォーマットから列ヘッダー表示文字列を取得
        Dim dvgMonColHed(ColMax) As String
        ' Every header starts blank, so any column number that no format entry claims keeps an
        ' empty header and is hidden below.
        For i = LBound(dvgMonColHed) To UBound(dvgMonColHed)
            dvgMonColHed(i) = ""
        Next i

        For i = LBound(GLB_RealtimeAutoTuningCommandFormat) To UBound(GLB_RealtimeAutoTuningCommandFormat)
            If GLB_RealtimeAutoTuningCommandFormat(i).Kind = m_CmdFormatKind(0) And GLB_RealtimeAutoTuningCommandFormat(i).Order >= 1 Then
                ' Order is used directly as the column index. If two entries share an Order, the
                ' later one overwrites the header. The header shows the display name on one line
                ' and the unit in brackets on the next.
                dvgMonColHed(GLB_RealtimeAutoTuningCommandFormat(i).Order) = GLB_RealtimeAutoTuningCommandFormat(i).DispName & vbCrLf _
                            & " [" & GLB_RealtimeAutoTuningCommandFormat(i).Unit & "]"
            End If
        Next i

        ''各グリッドビューの初期パラメータを設定
        With dvgMon

            ' ColMax + 1 columns are needed because Orders start at 1 and index columns directly.
            ' Column 0 never gets a header and is always hidden. With Orders 1, 2 and 4 there are
            ' 5 columns, of which 0 and 3 are hidden; with no matching entry, ColMax stays 0 and
            ' the grid has one hidden column.
            .ColumnCount = ColMax + 1
            ' The monitor grid starts with no rows.
            .RowCount = 0
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight

            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.TopLeft
            .TopLeftHeaderCell.Value = ""
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .RowHeadersWidth = .Width * 5 / 100
            .RowHeadersVisible = False

            For j = 0 To ColMax
                .Columns(j).Width = .Width * 15 / 100
                ' Only columns with a header are named and made visible, so the hidden gaps keep
                ' their default names.
                If dvgMonColHed(j) = "" Then
                    .Columns(j).Visible = False
                Else
                    .Columns(j).Visible = True
                    .Columns(j).Name = dvgMonColHed(j)
                End If
                .Columns.Item(j).SortMode = DataGridViewColumnSortMode.NotSortable
            Next j
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing

        End With

        ''ラベルメッセージを設定
        GetLblMessage()
        ''ｺﾝﾎﾞﾎﾞｯｸｽの内容を更新
        GetcobParam()
        ''ｸﾞﾘｯﾄﾞﾋﾞｭｰの内容を更新
        GetdvgParam()

        ''デフォルト
        For i = LBound(GLB_GainTuningParameter) To UBound(GLB_GainTuningParameter)
            ' Looks for the gain parameter whose Assortment and No match the defaults from the
            ' settings file. The reader resets both to -1, so when the file sets neither, no entry
            ' matches (unless some parameter itself has those numbers) and
            ' GLB_GainTuningParameter_SelectIndex keeps its previous value.
            If m_Default_Value.Assortment = GLB_GainTuningParameter(i).Assortment And
                    m_Default_Value.No = GLB_GainTuningParameter(i).No Then
                GLB_GainTuningParameter_SelectIndex = i
                Exit For
            End If
        Next i

        ''ｸﾞﾘｯﾄﾞﾋﾞｭｰの内容を更新
        GetGridData(-1)

        InitMeasure()

        ''連続動作推定のビューアを初期化
        Call InitBar()
        Call DispBar()

        '振動の自動設定データを初期化
        Call InitFreqAuto()

        ' Both timers get Tag = False and the same GLB_AutoTuningCommandInterval period before
        ' they are enabled.
        Timer1.Tag = False
        Timer1.Interval = GLB_AutoTuningCommandInterval
        Timer1.Enabled = True

        Timer2.Tag = False
        Timer2.Interval = GLB_AutoTuningCommandInterval
        Timer2.Enabled = True

        TimScrCap.Enabled = False

        ''画面遷移前処理
        StopFlg = False 'False:定期処理を処理

        '2015/02/02 追加
        Select Case Tabstrip1.SelectedIndex
            ' For tabs 0 to 2, Recv is disabled and CmdMode_CheckedChanged is called directly for
            ' that tab's mode buttons, as if they had just changed. Tab 1 has two buttons, 1 and
            ' 2, handled in that order. Tab 3 enables Recv. Any other index leaves Recv unchanged
            ' and calls no handler.
            Case 0
                Recv.Enabled = False
                Call CmdMode_CheckedChanged(CmdMode(0), New System.EventArgs())
            Case 1
                Recv.Enabled = False
                Call CmdMode_CheckedChanged(CmdMode(1), New System.EventArgs())
                Call CmdMode_CheckedChanged(CmdMode(2), New System.EventArgs())
            Case 2
                Recv.Enabled = False
                Call CmdMode_CheckedChanged(CmdMode(3), New System.EventArgs())
            Case 3
                Recv.Enabled = True
        End Select

        ''画面遷移前処理
        Panaterm.ToolStrip1.Enabled = True

        Me.MenuScreen.Dispose()

    End Sub

    '全てのパラメータを取得

    Private Sub AllPrmZyuShin()

        Dim i, wCnt As Integer
        ' The array holds every gain parameter followed by every realtime parameter. With 3 gain
        ' and 2 realtime parameters, wPara(0..2) are gain entries and wPara(3..4) are realtime
        ' entries; if both counts are 0, the bound is -1 and the array is empty.
        Dim wPara(GLB_GainTuningParameterCount + GLB_RealtimeAutoTuningParameterCount - 1) As Para

        wCnt = 0
        For i = 0 To GLB_GainTuningParameterCount - 1
            wPara(wCnt).assortment = GLB_GainTuningParameter(i).Assortment
            wPara(wCnt).no = GLB_GainTuningParameter(i).No
            wCnt += 1
        Next i

        For i = 0 To GLB_RealtimeAutoTuningParameterCount - 1
            wPara(wCnt).assortment = GLB_RealtimeAutoTuningParameter(i).Assortment
            wPara(wCnt).no = GLB_RealtimeAutoTuningParameter(i).No
            wCnt += 1
            ' Damping Stiffness ,Filter Stiffness の利用パラメータ設定
            If StopFlg = True Then
                With GLB_RealtimeAutoTuningParameter(i)
                    If .Kind = m_DvgKind(7) Then
                        MSDA_RecvOneParaAtr(CShort(.Assortment), CShort(.No), True)
                        dgv2_SD_Enabled = dgv2_SD_Enabled Or GLB_user_use(.Assortment, .No)
                    ElseIf .Kind = m_DvgKind(8) Then
                        MSDA_RecvOneParaAtr(CShort(.Assortment), CShort(.No), True)
                        dgv2_SW_Enabled = dgv2_SW_Enabled Or GLB_user_use(.Assortment, .No)
                    End If
                End With
            End If
        Next i

        ' The whole assortment/number list is handed first to MSDA_RecvUserPara and then to
        ' PMT_SetUserUse.
        MSDA_RecvUserPara(wPara, True)
        PMT_SetUserUse(wPara, True)

    End Sub

    '画面遷移前処理
    Private Sub CheckDispDampingRows()
        ' Applies the same flag rule as AllPrmZyuShin, but reads GLB_user_use as it stands,
        ' without fetching attributes first. Does nothing when StopFlg is False.
        If StopFlg = True Then
            For i As Integer = 0 To GLB_RealtimeAutoTuningParameterCount - 1
                With GLB_RealtimeAutoTuningParameter(i)
                    If .Kind = m_DvgKind(7) Then
                        dgv2_SD_Enabled = dgv2_SD_Enabled Or GLB_user_use(.Assortment, .No)
                    ElseIf .Kind = m_DvgKind(8) Then
                        dgv2_SW_Enabled = dgv2_SW_Enabled Or GLB_user_use(.Assortment, .No)
                    End If
                End With
            Next i
        End If
    End Sub

    Private Function CSV_GetUserData(ByRef FName As String) As Boolean
        Dim UsrFullPath As String
        Dim oRet As Boolean
        Dim FullPath As String
        oRet = False

        ' The file lives under the application data folder: FName "abc" gives ini\abc.agc5. The
        ' result of the gain reader is passed straight back.
        FullPath = "ini\" & FName & ".agc5"
        UsrFullPath = UTY_AppDataFullPath(FullPath).ToString

        If CSV_GetUserGainData(UsrFullPath) = True Then
            oRet = True
        End If

        Return oRet
    End Function

    ''' <summary>
    ''' Returns False when the file is missing, cannot be opened, does not start with the
    ''' m_AutoFileIndex record, or throws; otherwise returns True once the group loop ends. When
    ''' EncordChange is True, the file is decoded with the encoding named by the EncordName resource
    ''' instead of UTF-16.
    ''' </summary>
    Private Function CSV_GetUserGainData(ByRef FName As String, Optional ByRef EncordChange As Boolean = False) As Boolean
        Dim ulDtNm As Integer
        Dim StreamRd As StreamReaderEx = Nothing
        Dim iRet As Boolean
        Dim stMsg() As String
        Dim CsvType As String
        ' "CSV END" ends the whole file, while "END" ends only the current group.
        Dim stEnd As String = "CSV END"
        Dim CsvEndWord As String = "END"
        Dim DiscernmentFlg As String
        iRet = False

        Try
            ' Clearing Err first means the Err.Number checks below only react to errors raised
            ' inside this reader.
            Err.Clear()

            If My.Computer.FileSystem.FileExists(FName) = False Then
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                Exit Function
            End If

            If EncordChange = True Then
                StreamRd = New StreamReaderEx(FName, Encoding.GetEncoding(rm.GetString("EncordName").ToString))
            Else
                StreamRd = New StreamReaderEx(FName, Encoding.GetEncoding("UTF-16"))
            End If

            If Err.Number <> 0 Then
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                Exit Function
            End If

            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName, 4)
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            '２行読込みグループを判定する
            CsvType = GetDiscernment(StreamRd)
            If Err.Number <> 0 Then
                Exit Function
            End If

            ' The first record acts as a file-type marker; any other value rejects the file before
            ' m_Default_Value or m_Extract_Para are touched.
            If CsvType <> m_AutoFileIndex Then
                Exit Function
            End If

            ' Defaults are reset before parsing so that any value the file leaves out does not
            ' carry over from an earlier read.
            m_Default_Value.Auto = False
            m_Default_Value.SelectMeasure = 0
            m_Default_Value.MeasureCount = 0
            m_Default_Value.MeasureTime = 0
            m_Default_Value.Assortment = -1
            m_Default_Value.No = -1
            m_Default_Value.FreqAuto = False

            m_Extract_Para = New List(Of Extract_Para)
            DiscernmentFlg = ""

            ' DiscernmentFlg drives the outer loop. "" reads the next record as a group name and
            ' stops on "CSV END". "F" reuses the marker record the inner loop just found as the
            ' group name. "CE" stops at once.
            Do
                If DiscernmentFlg = "F" Then

                ElseIf DiscernmentFlg = "CE" Then
                    Exit Do
                Else
                    ''２行読込みグループを判定する
                    CsvType = GetDiscernment(StreamRd)
                    If Err.Number <> 0 Then
                        Exit Do
                    End If
                    If CsvType = stEnd Then
                        Exit Do
                    End If
                End If

                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & CsvType, 1)
                DiscernmentFlg = ""
                ' Example trace: records "X", "a,1", "END", "CSV END" after the marker. The outer
                ' loop reads group "X", the inner loop sends "a,1" to GetData, "END" sets flag E,
                ' the outer loop then reads "CSV END" and stops.
                Do
                    stMsg = Split(GetDiscernment(StreamRd), ",")
                    If stMsg(0) = CsvEndWord Then
                        ' The checks are independent, so the flag reflects whichever marker the
                        ' first field matches; a data record leaves it "".
                        DiscernmentFlg = "E"
                    End If
                    If stMsg(0) = stEnd Then
                        DiscernmentFlg = "CE"
                    End If
                    ' An m_AutoSelection or m_ExtractParameter record starts a new group directly,
                    ' without a preceding "END" record.
                    If stMsg(0) = m_AutoSelection Then
                        DiscernmentFlg = "F"
                    End If
                    If stMsg(0) = m_ExtractParameter Then
                        DiscernmentFlg = "F"
                    End If

                    If DiscernmentFlg = "F" Then
                        CsvType = stMsg(0)
                        Exit Do
                    ElseIf DiscernmentFlg = "E" Then
                        Exit Do
                    ElseIf DiscernmentFlg = "CE" Then
                        Exit Do
                    End If

                    ' Any other record is passed, already split on commas, to GetData with the
                    ' current group name in CsvType.
                    GetData(stMsg, ulDtNm, CsvType, True)

                Loop While Err.Number = 0
            Loop
            iRet = True

        Catch ex As Exception
            iRet = False
        Finally
            ' The reader is closed and disposed whether parsing finished, left early or threw.
            If Not IsNothing(StreamRd) Then
                StreamRd.Close()
                StreamRd.Dispose()
            End If
        End Try
        ' Restores the normal cursor after a completed read or a caught exception.
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Return iRet
    End Function

End Class
End Namespace
