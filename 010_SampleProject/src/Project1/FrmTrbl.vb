' Shows a troubleshooting window as an MDI child, with up to four grid tabs: not-rotating causes,
' life-assessment values with a coloured status, sub-CPU error lines and communication-error
' values. Load builds the tabs and grids. Online, it then starts Timer1; offline, it fills the
' life-assessment grid once from parameter data or zeros. Each Timer1 tick asks the command
' modules to refresh the global arrays, then redraws each shown grid through its Disp method. The
' shared flag bDispFlag stops those Disp methods while another redraw or a mouse press on a grid
' is in progress, and a four-entry selected-cell array remembers the last cell per grid so it can
' be reselected after each redraw.
Option Strict Off
Option Explicit On

Namespace Project1
''' <summary>
''' The four tab pages, panels and grids use a fixed index order of 0 to 3 set by Load, and the same
''' index is used in the selected-cell array and in each Disp method.
''' </summary>
Friend Class FrmTrbl
    Inherits System.Windows.Forms.Form

    Private LoadFlg As Boolean = False
    ''' <summary>
    ''' True only during the middle part of Load, from after the help and info-file checks until the
    ''' grids are configured.
    ''' </summary>
    Private StopFlg As Boolean
    Private Structure SelectCell			'選択セル位置
        Dim Col As Short				'列位置
        Dim Row As Short				  '行位置
    End Structure

    ''' <summary>
    ''' Holds one entry per grid, indexed 0 to 3 in tab order. Col and Row of -1 mean no cell has
    ''' been chosen yet, and Load puts every entry in that state.
    ''' </summary>
    Private m_Trbl_Grid_Error_SelectCell() As SelectCell
    ''' <summary>
    ''' Load increments this once per grid it configures, so a single Load brings it from 0 to 4 and
    ''' sizes the selected-cell array to indexes 0 to 3.
    ''' </summary>
    Private m_Trbl_Grid_Error_SelectCell_Cnt As Short = 0

    ''' <summary>
    ''' Guard shared by the four Disp methods and the grid mouse and cell handlers. While it is
    ''' True, any Disp call returns at once, so a timer redraw does not run during another redraw or
    ''' while a mouse button is held on a grid.
    ''' </summary>
    Private bDispFlag As Boolean

    ''' <summary>
    ''' Set once in Load from PTM. It decides whether Timer1 runs, which tabs remain and whether the
    ''' start/stop menu item is enabled.
    ''' </summary>
    Private fOnline As Boolean
    ''' <summary>
    ''' True only when sub-CPU entries exist, the form is online and GLB_UserLevel is above 1. It
    ''' gates the tab, the per-tick fetch and the redraw.
    ''' </summary>
    Private fDispErrInfo As Boolean
    ''' <summary>
    ''' True only when communication-error entries exist, the form is online and fCompRTEXComErr is
    ''' set. It gates the same three things for the fourth tab.
    ''' </summary>
    Private fDispRtexComErr As Boolean

    ''' <summary>
    ''' Load reads this public flag only while online and clears it when offline. It must therefore
    ''' be set before the form loads to have any effect.
    ''' </summary>
    Public fCompRTEXComErr As Boolean

    ''' <summary>
    ''' Holds the four designer panels, one per tab, so that Load can style them in a loop.
    ''' </summary>
    Public Frame4(3) As Panel

    ''' <summary>
    ''' Frame4 can only be filled after InitializeComponent has created the four panels.
    ''' </summary>
    Sub New()
        MyBase.New()
        '
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        '
        InitializeComponent()
        '
        ' InitializeComponent() の呼び出しまで初期化コードを追加する必要がある場合は、ここに追加してください。
        '
        Frame4(0) = _Frame4_0
        Frame4(1) = _Frame4_1
        Frame4(2) = _Frame4_2
        Frame4(3) = _Frame4_3
        ' Makes the form an MDI child of Welvarex; the parent is shown first.
        MdiParent = Panaterm
        Panaterm.Show()
    End Sub

    ''' <summary>
    ''' Runs once per form instance. It disables the parent toolbar, sets up help, and decides
    ''' online or offline state and which optional tabs apply. It then rebuilds the tab pages in a
    ''' fixed order and configures the grids. Finally it either starts polling or shows the offline
    ''' life-assessment data.
    ''' </summary>
    Private Sub FrmTrbl_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim i As Short, j As Short
        Dim tPath As String

        ' The toolbar is re-enabled at the end of this method, so it cannot be used while the form
        ' is being built.
        Panaterm.ToolStrip1.Enabled = False
        ' A manual start position is needed for the Location below to take effect. The form opens
        ' at the top-left of the parent's client area.
        Me.StartPosition = Windows.Forms.FormStartPosition.Manual
        Me.Location = New Point(0, 0)

        Me.Icon = rm.GetObject("IcoWELVAREX")

        ErrorClose = False

        ' Image indexes: 2 is the running-state start/stop image and 3 is the stopped one (see
        ' TBar_ButtonClick); 0 is exit, 4 is info and 1 is screen capture.
        StartStop.Image = ImageList1.Images(2)
        tbExit.Image = ImageList1.Images(0)
        tbInfo.Image = ImageList1.Images(4)
        ScreenCap.Image = ImageList1.Images(1)

        ' Each time the parent's File menu opens, MnuFil_Click updates the start/stop menu item.
        ' FormClosed removes this handler, and the two must stay paired or the parent menu would
        ' keep calling this form after it closes.
        AddHandler Panaterm.MnuFil.DropDownOpening, AddressOf MnuFil_Click

        ''ヘルプファイルがあれば、有効とする
        tPath = "help\" & rm.GetString("defFileLanguage").ToString & "TroubleShooting.pdf"

        ' The help PDF name is prefixed with a language string from resources. F1 help on the form
        ' is switched on only when that file exists under the application path.
        Dim st As String = UTY_AppFullPath(tPath)
        If System.IO.File.Exists(st) = True Then
            HelpProvider1.HelpNamespace = st
            HelpProvider1.SetShowHelp(Me, True)
        Else
            HelpProvider1.HelpNamespace = ""
            HelpProvider1.SetShowHelp(Me, False)
        End If

        ''情報ファイルがあれば、有効とする
        tPath = "ini\def\" & GLB_GetInfoFilePath(InfoFile.TroubleShooting, True)
        ' The information file is looked up under the application data path, unlike the help PDF.
        ' The toolbar button and the menu item that open it through CmdInfomation_Click are
        ' enabled only if it exists.
        If System.IO.File.Exists(UTY_AppDataFullPath(tPath)) Then
            tbInfo.Enabled = True
            MnuTrblHelp.Enabled = True
        Else
            tbInfo.Enabled = False
            MnuTrblHelp.Enabled = False
        End If

        LoadFlg = True

        StopFlg = True

        ' AutoScrolEnable decides per form name and type whether scrolling is turned on. Scrolling
        ' is never turned off here.
        If AutoScrolEnable(Me.Name, Me.GetType) Then
            Me.AutoScroll = True
        End If

        'オフラインか確認
        If PTM = 0 Then
            '                 OFFLINEの時
            fOnline = False
            ' Clearing this offline means the communication-error tab can only be requested while
            ' online.
            fCompRTEXComErr = False
        Else
            '                 ONLINEの時
            fOnline = True
        End If

        'SUB CPU情報表示可能性有無（FRACS専用）
        If GLB_SubCpuErrInfoCount >= 0 Then
            'SUB CPU情報表示可能性あり
            'オンライン中 AND ユーザレベル!=Standard 使用中
            If fOnline AndAlso GLB_UserLevel > 1 Then
                '表示する
                fDispErrInfo = True
            Else
                '表示しない
                fDispErrInfo = False
            End If
        Else
            ' The count is used as a last index elsewhere, so -1 means there are no sub-CPU
            ' entries and the tab is never shown.
            fDispErrInfo = False
        End If

        ' Same pattern for communication errors: -1 as the last index means no entries. For
        ' example, online with fCompRTEXComErr True and a count of 3 gives a shown tab with four
        ' rows.
        If GLB_RtexComErrInfoCount > -1 Then
            'RTEX通信エラータブ表示可能性あり
            If fOnline AndAlso fCompRTEXComErr = True Then
                fDispRtexComErr = True
            Else
                fDispRtexComErr = False
            End If
        Else
            fDispRtexComErr = False
        End If


        '-回転数  のイメージがウインドウズのシステム色になるように
        For j = 0 To Frame4.Length - 1
            With Frame4(j)
                .BackColor = System.Drawing.SystemColors.Control   ' OLE system colour 15 (button face); Mono's FromOle reads it as plain RGB
                ' These offsets are fixed values. Each panel is later docked with Fill on its tab
                ' page, which sizes and places it over the whole page.
                .Left = 8
                .Top = 82
            End With
        Next

        ' All designer tab pages are removed, counting down so the indexes stay valid. They are
        ' then rebuilt in the fixed order 0 not-rotating, 1 life assessment, 2 sub-CPU, 3
        ' communication, which matches the selected-cell indexes.
        For j = Tabstrip1.TabCount - 1 To 0 Step -1
            Tabstrip1.TabPages.RemoveAt(j)
        Next

        Dim oTabPage As TabPage
        oTabPage = New TabPage
        oTabPage.Controls.Add(_Frame4_0)
        _Frame4_0.Dock = DockStyle.Fill
        ' Right after Add, the last page index is the page just added, so the text, name and
        ' tooltip go onto that page.
        Tabstrip1.TabPages.Add(oTabPage)
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).Text = rm.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Load_Turn") ' 回転せず要因
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).Name = "NotRotation"
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).ToolTipText = rm.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Load_DispTurn") ' 回転せず要因表示
        Dim oTabPage1 As TabPage
        oTabPage1 = New TabPage
        oTabPage1.Controls.Add(_Frame4_1)
        _Frame4_1.Dock = DockStyle.Fill
        Tabstrip1.TabPages.Add(oTabPage1)
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).Text = rm.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Load_Life") ' 寿命予測
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).Name = "LifeAssessment"
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).ToolTipText = rm.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Load_DispLife") ' 寿命予測表示
        Dim oTabPage2 As TabPage
        oTabPage2 = New TabPage
        oTabPage2.Controls.Add(_Frame4_2)
        _Frame4_2.Dock = DockStyle.Fill
        Tabstrip1.TabPages.Add(oTabPage2)
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).Text = rm.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Load_ErrInfo") ' SUB CPUエラー
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).Name = "SubCpuErrInfo"
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).ToolTipText = rm.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Load_DispErrInfo") ' SUB CPUエラー表示

        Dim oTabPage3 As TabPage
        oTabPage3 = New TabPage
        oTabPage3.Controls.Add(_Frame4_3)
        _Frame4_3.Dock = DockStyle.Fill
        Tabstrip1.TabPages.Add(oTabPage3)
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).Text = rm.GetString("msdX_cmd_msdX_cmd_CommError") ' RTEX通信エラー
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).Name = "RtexComError"
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).ToolTipText = rm.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Load_DispComErr") ' RTEX通信エラー表示

        '-ラベルの設定
        LblComment_0.Text = auto_msg(40)
        ' auto_msg entries 40 to 43 supply the explanatory label for each of the four panels, in
        ' tab order.
        LblComment_1.Text = auto_msg(41)
        LblComment_2.Text = auto_msg(42)
        LblComment_3.Text = auto_msg(43)

        ' Column widths are fractions of the grid's design width and sum to 0.96. For a 1000-pixel
        ' grid they come to 80, 220, 230 and 430 pixels. Rows start at zero and are filled by
        ' DispNotRotation.
        With Trbl_Grid_0
            .ColumnCount = 4
            .RowCount = 0
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .RowHeadersWidth = .Width * 0.05
            .RowHeadersVisible = False
            .ColumnHeadersHeight = 40
            .Columns(0).Name = rm.GetString("FrmTrbl_FrmTrbl_Bangou").ToString
            .Columns(0).Width = .Width * 0.08
            .Columns(1).Name = rm.GetString("FrmTrbl_FrmTrbl_Koumoku").ToString
            .Columns(1).Width = .Width * 0.22
            .Columns(1).DefaultCellStyle.WrapMode = DataGridViewTriState.[True]
            .Columns(2).Name = rm.GetString("FrmTrbl_FrmTrbl_KanrenCtrlMode").ToString
            .Columns(2).Width = .Width * 0.23
            .Columns(3).DefaultCellStyle.WrapMode = DataGridViewTriState.[True]
            .Columns(3).Name = rm.GetString("FrmTrbl_FrmTrbl_Naiyou").ToString
            .Columns(3).Width = .Width * 0.43
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(0).Resizable = DataGridViewTriState.[True]
            .Columns(1).Resizable = DataGridViewTriState.[True]
            .Columns(2).Resizable = DataGridViewTriState.[True]
            .Columns(3).Resizable = DataGridViewTriState.[True]
            ' Single-cell selection without multi-select keeps the one remembered cell per grid
            ' meaningful.
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = False
        End With

        ' 回転せず要因選択セル
        m_Trbl_Grid_Error_SelectCell_Cnt = m_Trbl_Grid_Error_SelectCell_Cnt + 1

        ' Life-assessment grid with name, value, unit and a status column. The status column's
        ' default background is white, so cells without a judgement stay plain. Sort mode is not
        ' set here, unlike grids 0 and 2.
        With Trbl_Grid_1
            .ColumnCount = 4
            .RowCount = 0
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .RowHeadersWidth = .Width * 0.05
            .RowHeadersVisible = False
            .ColumnHeadersHeight = 40
            .Columns(0).Name = rm.GetString("FrmTrbl_FrmTrbl_Name").ToString
            .Columns(0).Width = .Width * 0.39
            .Columns(1).Name = rm.GetString("FrmTrbl_FrmTrbl_Value").ToString
            .Columns(1).Width = .Width * 0.19
            .Columns(1).DefaultCellStyle.WrapMode = DataGridViewTriState.[True]
            .Columns(2).Name = rm.GetString("FrmTrbl_FrmTrbl_Unit").ToString
            .Columns(2).Width = .Width * 0.19
            .Columns(3).DefaultCellStyle.WrapMode = DataGridViewTriState.[True]
            .Columns(3).DefaultCellStyle.BackColor = Color.White
            .Columns(3).Name = rm.GetString("FrmTrbl_FrmTrbl_Status").ToString
            .Columns(3).Width = .Width * 0.19
            .Columns(0).Resizable = DataGridViewTriState.[True]
            .Columns(1).Resizable = DataGridViewTriState.[True]
            .Columns(2).Resizable = DataGridViewTriState.[True]
            .Columns(3).Resizable = DataGridViewTriState.[True]
            .Columns(0).Resizable = DataGridViewTriState.[True]
            .Columns(1).Resizable = DataGridViewTriState.[True]
            .Columns(2).Resizable = DataGridViewTriState.[True]
            .Columns(3).Resizable = DataGridViewTriState.[True]
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = False
        End With

        ' 寿命予測選択セル
        m_Trbl_Grid_Error_SelectCell_Cnt += 1

        ' The sub-CPU grid has a single wrapping text column at 0.96 of the grid width, with one
        ' message per row.
        With Trbl_Grid_2
            .ColumnCount = 1
            .RowCount = 0
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .RowHeadersWidth = .Width * 0.05
            .RowHeadersVisible = False
            .ColumnHeadersHeight = 40
            .Columns(0).Name = rm.GetString("FrmTrbl_FrmTrbl_NowErrInfo")
            .Columns(0).Width = .Width * 0.96
            .Columns(0).DefaultCellStyle.WrapMode = DataGridViewTriState.[True]
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(0).Resizable = DataGridViewTriState.[True]
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = False
        End With

        ' ＳＵＢＣＰＵエラー選択セル
        m_Trbl_Grid_Error_SelectCell_Cnt += 1

        ' The communication-error grid uses the same four-column layout as the life-assessment
        ' grid, because DispRtexComErr fills it the same way.
        With Trbl_Grid_3
            .ColumnCount = 4
            .RowCount = 0
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .RowHeadersWidth = .Width * 0.05
            .RowHeadersVisible = False
            .ColumnHeadersHeight = 40
            .Columns(0).Name = rm.GetString("FrmTrbl_FrmTrbl_Name")
            .Columns(0).Width = .Width * 0.39
            .Columns(1).Name = rm.GetString("FrmTrbl_FrmTrbl_Value")
            .Columns(1).Width = .Width * 0.19
            .Columns(1).DefaultCellStyle.WrapMode = DataGridViewTriState.[True]
            .Columns(2).Name = rm.GetString("FrmTrbl_FrmTrbl_Unit")
            .Columns(2).Width = .Width * 0.19
            .Columns(3).DefaultCellStyle.WrapMode = DataGridViewTriState.[True]
            .Columns(3).DefaultCellStyle.BackColor = Color.White
            .Columns(3).Name = rm.GetString("FrmTrbl_FrmTrbl_Status")
            .Columns(3).Width = .Width * 0.19
            .Columns(0).Resizable = DataGridViewTriState.[True]
            .Columns(1).Resizable = DataGridViewTriState.[True]
            .Columns(2).Resizable = DataGridViewTriState.[True]
            .Columns(3).Resizable = DataGridViewTriState.[True]
            .Columns(0).Resizable = DataGridViewTriState.[True]
            .Columns(1).Resizable = DataGridViewTriState.[True]
            .Columns(2).Resizable = DataGridViewTriState.[True]
            .Columns(3).Resizable = DataGridViewTriState.[True]
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = False
        End With

        '  RTEX_エラー 選択セル
        m_Trbl_Grid_Error_SelectCell_Cnt += 1

        '--- 選択セル
        ReDim m_Trbl_Grid_Error_SelectCell(m_Trbl_Grid_Error_SelectCell_Cnt - 1)
        ' After the four increments above, the array has indexes 0 to 3. Every entry starts at
        ' -1/-1, so the first run of each Disp method selects cell (0,0).
        For i = 0 To m_Trbl_Grid_Error_SelectCell_Cnt - 1
            m_Trbl_Grid_Error_SelectCell(i).Col = -1
            m_Trbl_Grid_Error_SelectCell(i).Row = -1
        Next

        ' Both flags are cleared before any Disp call below, so the offline redraw is not skipped.
        bDispFlag = False
        StopFlg = False
        If fOnline Then
            ' Online polling starts with the designer interval; each tick then sets the interval
            ' to 3000 or 10000 ms.
            Timer1.Enabled = True
            ' Optional tabs are removed only after their grids are configured. A grid whose tab
            ' was removed is never filled, because its Disp call depends on the same flag.
            If fDispErrInfo = False Then
                '表示しない場合
                Tabstrip1.TabPages.Remove(oTabPage2)
            End If
            If fDispRtexComErr = False Then
                Tabstrip1.TabPages.Remove(oTabPage3)
            End If
        Else
            ' Offline, the life-assessment grid is filled once and polling and the start/stop
            ' button are turned off. Only the life-assessment tab remains; it is selected before
            ' the other tabs are removed.
            OfflineSetTrbl()
            Timer1.Enabled = False
            StartStop.Enabled = False
            Tabstrip1.SelectTab(oTabPage1)
            Tabstrip1.TabPages.Remove(oTabPage)
            Tabstrip1.TabPages.Remove(oTabPage2)
            Tabstrip1.TabPages.Remove(oTabPage3)
            Me.Activate()
        End If

        ' Screen capture is one-shot and is enabled only by the ScreenCap button or the screen
        ' menu.
        TimScrCap.Enabled = False

        Panaterm.ToolStrip1.Enabled = True

        MenuScreen.Dispose()

    End Sub

    ''' <summary>
    ''' オフライン設定処理関数
    ''' </summary>
    ''' <remarks>トラブル情報画面をオフラインに設定する為に各項目を設定する</remarks>
    Public Sub OfflineSetTrbl()
        ' Does nothing once the form is online, so calling it from outside has no effect then.
        If fOnline = False Then
            Call SetLifeAssessment()
            Call DispLifeAssesment()
        End If
    End Sub

    ''' <summary>
    ''' 寿命予測設定処理関数
    ''' </summary>
    ''' <remarks>寿命予測用のパラメータの表示単位・判定値単位を中間単位とし、中間値を表示単位に直して表示する</remarks>
    Private Sub SetLifeAssessment()
        ' Values are read from GLB_user_data only when a form named FrmPara is loaded. Otherwise
        ' every item becomes 0 before scaling.
        Dim il_Isoonline As Boolean = UTY_IsLoad("FrmPara")
        ' A local last index, one less than the array length, so the loop covers every
        ' life-assessment entry.
        Dim GLB_LifeAssessmentInformationCount As Integer = GLB_LifeAssessmentInformation.Length - 1
        For i As Integer = 0 To GLB_LifeAssessmentInformationCount
            Dim il_Value As Double
            If il_Isoonline = True Then
                ' Indexes 0 to 9 each map to fixed GLB_user_data positions. Index 0 is the sum of
                ' two words, and any index above 9 gets 0.
                Select Case i
                    Case 0
                        Dim Inv2_Data As Int32 = GLB_user_data(20, 0)
                        Dim Inv1_Data As Int32 = GLB_user_data(20, 1)
                        il_Value = Inv2_Data + Inv1_Data
                    Case 1
                        il_Value = GLB_user_data(20, 8)
                    Case 2
                        il_Value = GLB_user_data(20, 5)
                    Case 3
                        il_Value = GLB_user_data(20, 6)
                    Case 4
                        il_Value = GLB_user_data(20, 7)
                    Case 5
                        ' Integer division of one word by ten times another; the zero check avoids
                        ' dividing by zero. Example: 1000 \ (5*10) gives 20, and 1009 \ 50 also
                        ' gives 20 because the remainder is dropped.
                        If GLB_user_data(18, 22) <> 0 Then
                            il_Value = CLng(GLB_user_data(20, 38)) \ CLng(GLB_user_data(18, 22) * 10)
                        Else
                            il_Value = 0
                        End If
                    Case 6
                        ' The same ratio, using a different pair of positions.
                        If GLB_user_data(18, 25) <> 0 Then
                            il_Value = CLng(GLB_user_data(20, 39)) \ CLng(GLB_user_data(18, 25) * 10)
                        Else
                            il_Value = 0
                        End If

                    Case 7
                        il_Value = GLB_user_data(20, 4)
                    Case 8
                        il_Value = GLB_user_data(20, 9)
                    Case 9
                        il_Value = GLB_user_data(20, 51)
                    Case Else
                        il_Value = 0
                End Select
            Else
                il_Value = 0
            End If
            ' The raw value is multiplied by the entry's Scale and written back to the global
            ' array that DispLifeAssesment reads. Example: raw 20 with Scale 0.5 stores 10.
            GLB_LifeAssessmentInformation(i).Value = il_Value * GLB_LifeAssessmentInformation(i).Scale
        Next
    End Sub

    ''' <summary>
    ''' Stops both timers so no tick runs against the closing form, and detaches the parent-menu
    ''' handler added in Load. It also hides the form and logs the start and end.
    ''' </summary>
    Private Sub FrmTrbl_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Dim logMsg As String = "FrmTrblUnload-S"
        uty.UTY_Log(logMsg, 1)

        If Timer1.Enabled Then
            Timer1.Enabled = False
        End If

        If TimScrCap.Enabled = True Then
            TimScrCap.Enabled = False
        End If

        RemoveHandler Panaterm.MnuFil.DropDownOpening, AddressOf MnuFil_Click

        Me.Visible = False

        logMsg = "FrmTrblUnload-E"
        uty.UTY_Log(logMsg, 1)
    End Sub

    ''' <summary>
    ''' Stops both timers before closing. FormClosed stops them again, so either path leaves them
    ''' off.
    ''' </summary>
    Private Sub bye()
        Timer1.Enabled = False
        TimScrCap.Enabled = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' One handler serves the toolbar buttons and the start/stop menu item, dispatching on the
    ''' sender's Name. Renaming one of these controls means its case no longer matches.
    ''' </summary>
    Private Sub TBar_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles StartStop.Click, tbExit.Click, tbInfo.Click, ScreenCap.Click, MnuStartStop.Click
        Select Case sender.Name
            Case "tbExit"
                Call bye()
            Case "StartStop", "MnuStartStop"
                ' The button text is the only record of the running state. If it equals the Stop
                ' string, polling is running, so a click stops it and switches the image (3), the
                ' text and the menu text to the Run versions. Otherwise polling restarts at 3000
                ' ms.
                If StartStop.Text = rm.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Stop").ToString Then
                    StartStop.Image = ImageList1.Images.Item(3)
                    StartStop.Text = rm.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Run").ToString
                    Timer1.Enabled = False ''停止　から　稼動へ
                    MnuStartStop.Text = rm.GetString("FrmTrbl_FrmTrbl_FrmTrbl_MnuRun").ToString
                Else
                    StartStop.Image = ImageList1.Images.Item(2)
                    StartStop.Text = rm.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Stop").ToString
                    Timer1.Interval = 3000
                    Timer1.Enabled = True  '稼動から　停止へ
                    MnuStartStop.Text = rm.GetString("FrmTrbl_FrmTrbl_FrmTrbl_MnuStop").ToString
                End If
            Case "tbInfo"
                'トラブル情報ヘルプ
                Call CmdInfomation_Click()

            Case "ScreenCap"
                ' The capture happens on the next TimScrCap tick, not inside this click handler.
                TimScrCap.Enabled = True
        End Select
    End Sub

    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        Dim ll_ret As Short

        ' Disabled first so a long tick is not re-entered. If the form is hidden or closing,
        ' polling stays off.
        Timer1.Enabled = False
        If Me.Visible Then
            System.Windows.Forms.Application.DoEvents()
            '   終了処理中か
            If Panaterm.IsCloseGoing(Timer1) Then
                Exit Sub
            End If
            ' When ErrorClose is True the timer stays off. Load resets it to False.
            If Not ErrorClose Then
                Timer1.Enabled = True

                '通信メッセージバッファがLOCK中はトラブル関連の更新を行わない
                If com_IsLock Then
                    Timer1.Interval = 3000
                    Exit Sub
                End If
                ' A zero result skips every fetch and redraw for this tick and slows polling to 10
                ' seconds.
                If MSDA_cmd.MSDA_GetNotRotation() = 0 Then
                    Timer1.Interval = 10000
                    Exit Sub
                End If
                Timer1.Interval = 3000
                ll_ret = msdZ_cmd.MSDZ_RecvLifeInfo() ' オフライン時、スルー
                ' Only the fetches for tabs that are shown are requested, and each uses the same
                ' flag as its redraw below.
                If fDispErrInfo Then
                    ll_ret = msd_cmd.MSD_GetSubCpuErrInfo ' オフライン時、スルー
                End If

                If fDispRtexComErr = True Then
                    ll_ret = msd_cmd.MSDA_RecvRtexComErrorInfo()   ' オフライン時、スルー
                End If

                ' Visibility is checked again after the fetches, so no redraw happens on a hidden
                ' form.
                If Me.Visible Then
                    Call DispNotRotation()
                    Call DispLifeAssesment()
                    If fDispErrInfo Then
                        Call DispSubCpuErrInfo()
                    End If
                    If fDispRtexComErr Then
                        Call DispRtexComErr()
                    End If
                    Timer1.Interval = 3000
                    ' Disabling and re-enabling restarts the 3000 ms countdown from the end of the
                    ' redraw rather than from the start of the tick.
                    Timer1.Enabled = False
                    Timer1.Enabled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' One-shot tick: it disables itself, then passes the form's size, top, left and window state
    ''' to GetScreen. Afterwards it writes the size back to the form.
    ''' </summary>
    Private Sub TimScrCap_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimScrCap.Tick
        Dim si_form As Size
        Dim w As Integer
        Dim l As Integer
        Dim si_point As System.Drawing.Point
        Dim n As Integer

        TimScrCap.Enabled = False
        si_form = Me.Size
        w = Me.WindowState
        si_point = Me.Location
        l = si_point.Y
        n = si_point.X

        Call GetScreen(si_form, l, n, w)

        si_point.X = n
        si_point.Y = l
        Me.Size = si_form

    End Sub

    Private Sub DispNotRotation()
        Dim i As Integer
        Dim totalCount As Integer

        ' Skips this redraw when another Disp method or a mouse press on a grid holds the flag.
        If bDispFlag Then Exit Sub
        bDispFlag = True

        ' Works in two passes. The first counts entries whose Disp is True
        ' (GLB_NotRotationFactorCount is the last index) and sizes the grid; the second fills rows
        ' in the same order. Example: flags True, False, True give two rows holding entries 0 and
        ' 2.
        totalCount = 0
        For i = 0 To GLB_NotRotationFactorCount
            With Trbl_Grid_0
                If GLB_NotRotationFactor(i).Disp Then
                    totalCount = totalCount + 1
                End If
            End With
        Next

        Trbl_Grid_0.RowCount = totalCount

        totalCount = 0
        For i = 0 To GLB_NotRotationFactorCount
            With Trbl_Grid_0
                If GLB_NotRotationFactor(i).Disp Then
                    .Rows(totalCount).Cells(0).Value = GLB_NotRotationFactor(i).Bangou
                    .Rows(totalCount).Cells(1).Value = GLB_NotRotationFactor(i).Koumoku
                    .Rows(totalCount).Cells(2).Value = GLB_NotRotationFactor(i).KanrenCtrlMode
                    .Rows(totalCount).Cells(3).Value = GLB_NotRotationFactor(i).Naiyou
                    '行高さ自動調整
                    .Rows(totalCount).Height = .Rows(totalCount).GetPreferredHeight(totalCount, DataGridViewAutoSizeRowMode.AllCellsExceptHeader, True)
                    totalCount += 1
                End If
            End With
        Next


        '最後に選択した行の選択Set
        If Trbl_Grid_0.RowCount > 0 Then
            i = 0
            ' Index 0 is this grid's remembered cell. If nothing was chosen yet, (0,0) is stored
            ' and selected. The stored row is then clamped to the last row before reselecting, so
            ' a stored row 7 with only 5 rows becomes row 4.
            If (m_Trbl_Grid_Error_SelectCell(i).Col = -1 Or m_Trbl_Grid_Error_SelectCell(i).Row = -1) And Trbl_Grid_0.RowCount > 0 Then
                m_Trbl_Grid_Error_SelectCell(i).Col = 0
                m_Trbl_Grid_Error_SelectCell(i).Row = 0
                Trbl_Grid_0.Rows(0).Cells(0).Selected = True 'かわりに選択
            End If
            If (m_Trbl_Grid_Error_SelectCell(i).Col <> -1) And m_Trbl_Grid_Error_SelectCell(i).Row <> -1 Then
                If m_Trbl_Grid_Error_SelectCell(i).Row >= Trbl_Grid_0.RowCount Then
                    m_Trbl_Grid_Error_SelectCell(i).Row = Trbl_Grid_0.RowCount - 1
                End If
                Trbl_Grid_0.Rows(m_Trbl_Grid_Error_SelectCell(i).Row).Cells(m_Trbl_Grid_Error_SelectCell(i).Col).Selected = True
            End If
        End If

        bDispFlag = False

    End Sub

    ''' <summary>
    ''' 寿命予測情報表示処理関数
    ''' </summary>
    ''' <remarks>寿命予測情報表示処理</remarks>
    Private Sub DispLifeAssesment()
        Dim i As Integer
        Dim totalCount As Integer

        ' Same guard as DispNotRotation.
        If bDispFlag Then Exit Sub
        bDispFlag = True

        totalCount = 0

        ' Every entry is shown without filtering. GLB_LifeAssessmentInformationCount is the last
        ' index, so the grid gets one row per entry.
        Trbl_Grid_1.RowCount = GLB_LifeAssessmentInformationCount + 1

        ' Three styles are created on each call and shared by all rows of this redraw.
        Dim RedStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        RedStyle.BackColor = System.Drawing.Color.Red
        Dim YellowStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        YellowStyle.BackColor = System.Drawing.Color.Yellow
        Dim GreenStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        GreenStyle.BackColor = System.Drawing.Color.Green
        For i = 0 To GLB_LifeAssessmentInformationCount
            With Trbl_Grid_1
                .Rows(totalCount).Cells(0).Value = GLB_LifeAssessmentInformation(i).Name
                ' Each value is formatted with its entry's own Format string.
                .Rows(totalCount).Cells(1).Value = Format(GLB_LifeAssessmentInformation(i).Value, GLB_LifeAssessmentInformation(i).Format)
                .Rows(totalCount).Cells(2).Value = GLB_LifeAssessmentInformation(i).Unit
                ' With HanteiUmu set, the thresholds are checked from the highest: at or above
                ' KeikokuValue is red, else at or above ChuuiValue is yellow, else green. Example:
                ' thresholds 90 and 70 give yellow for 75 and red for 90. Without HanteiUmu the
                ' cell style is cleared, leaving the column's white default.
                If GLB_LifeAssessmentInformation(i).HanteiUmu Then
                    If GLB_LifeAssessmentInformation(i).Value >= GLB_LifeAssessmentInformation(i).KeikokuValue Then
                        .Rows(totalCount).Cells(3).Style = RedStyle
                    ElseIf GLB_LifeAssessmentInformation(i).Value >= GLB_LifeAssessmentInformation(i).ChuuiValue Then
                        .Rows(totalCount).Cells(3).Style = YellowStyle
                    Else
                        .Rows(totalCount).Cells(3).Style = GreenStyle
                    End If
                Else
                    .Rows(totalCount).Cells(3).Style = Nothing
                End If
            End With
            totalCount += 1

        Next

        '最後に選択した行の選択Set1
        If Trbl_Grid_1.RowCount > 0 Then
            ' Only the first-time (0,0) selection is made here; a stored cell is not reselected
            ' after this redraw.
            i = 1
            If (m_Trbl_Grid_Error_SelectCell(i).Col = -1 Or m_Trbl_Grid_Error_SelectCell(i).Row = -1) And Trbl_Grid_1.RowCount > 0 Then
                m_Trbl_Grid_Error_SelectCell(i).Col = 0
                m_Trbl_Grid_Error_SelectCell(i).Row = 0
                Trbl_Grid_1.Rows(0).Cells(0).Selected = True 'かわりに選択
            End If
        End If

        bDispFlag = False

    End Sub

    Private Sub DispSubCpuErrInfo()
        Dim i As Integer
        Dim totalCount As Integer

        If bDispFlag Then Exit Sub
        bDispFlag = True

        totalCount = 0
        ' Same count-then-fill passes as DispNotRotation, with one text column per entry.
        For i = 0 To GLB_SubCpuErrInfoCount
            With Trbl_Grid_2
                If GLB_SubCpuErrInfo(i).Disp Then
                    totalCount = totalCount + 1
                End If
            End With
        Next

        Trbl_Grid_2.RowCount = totalCount

        totalCount = 0
        For i = 0 To GLB_SubCpuErrInfoCount
            With Trbl_Grid_2
                If GLB_SubCpuErrInfo(i).Disp Then
                    .Rows(totalCount).Cells(0).Value = GLB_SubCpuErrInfo(i).Koumoku
                    totalCount += 1
                End If
            End With
        Next

        '最後に選択した行の選択Set2
        If Trbl_Grid_2.RowCount > 0 Then
            i = 2
            If (m_Trbl_Grid_Error_SelectCell(i).Col = -1 Or m_Trbl_Grid_Error_SelectCell(i).Row = -1) And Trbl_Grid_2.RowCount > 0 Then
                m_Trbl_Grid_Error_SelectCell(i).Col = 0
                m_Trbl_Grid_Error_SelectCell(i).Row = 0
                Trbl_Grid_2.Rows(0).Cells(0).Selected = True 'かわりに選択
            End If
            ' Clamped as in DispNotRotation, so a shrinking error list never indexes past the last
            ' row.
            If (m_Trbl_Grid_Error_SelectCell(i).Col <> -1) And m_Trbl_Grid_Error_SelectCell(i).Row <> -1 Then
                If m_Trbl_Grid_Error_SelectCell(i).Row >= Trbl_Grid_2.RowCount Then
                    m_Trbl_Grid_Error_SelectCell(i).Row = Trbl_Grid_2.RowCount - 1
                End If
                Trbl_Grid_2.Rows(m_Trbl_Grid_Error_SelectCell(i).Row).Cells(m_Trbl_Grid_Error_SelectCell(i).Col).Selected = True
            End If
        End If

        bDispFlag = False

    End Sub

    Private Sub DispRtexComErr()
        Dim i As Integer
        Dim totalCount As Integer

        If bDispFlag Then Exit Sub
        bDispFlag = True

        totalCount = 0

        ' One row per entry, with the same threshold colouring of column 3 as the life-assessment
        ' grid.
        Trbl_Grid_3.RowCount = GLB_RtexComErrInfoCount + 1

        Dim RedStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        RedStyle.BackColor = System.Drawing.Color.Red
        Dim YellowStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        YellowStyle.BackColor = System.Drawing.Color.Yellow
        Dim GreenStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        GreenStyle.BackColor = System.Drawing.Color.Green
        For i = 0 To GLB_RtexComErrInfoCount
            With Trbl_Grid_3
                .Rows(totalCount).Cells(0).Value = GLB_RtexComErrInfo(i).Name
                .Rows(totalCount).Cells(1).Value = Format(GLB_RtexComErrInfo(i).Value, GLB_RtexComErrInfo(i).Format)
                .Rows(totalCount).Cells(2).Value = GLB_RtexComErrInfo(i).Unit
                If GLB_RtexComErrInfo(i).HanteiUmu Then
                    If GLB_RtexComErrInfo(i).Value >= GLB_RtexComErrInfo(i).KeikokuValue Then
                        .Rows(totalCount).Cells(3).Style = RedStyle
                    ElseIf GLB_RtexComErrInfo(i).Value >= GLB_RtexComErrInfo(i).ChuuiValue Then
                        .Rows(totalCount).Cells(3).Style = YellowStyle
                    Else
                        .Rows(totalCount).Cells(3).Style = GreenStyle
                    End If
                Else
                    .Rows(totalCount).Cells(3).Style = Nothing
                End If
            End With
            totalCount += 1

        Next

        '最後に選択した行の選択Set
        If Trbl_Grid_3.RowCount > 0 Then
            ' As in DispLifeAssesment, only the first-time (0,0) selection is made.
            i = 3
            If (m_Trbl_Grid_Error_SelectCell(i).Col = -1 Or m_Trbl_Grid_Error_SelectCell(i).Row = -1) And Trbl_Grid_3.RowCount > 0 Then
                m_Trbl_Grid_Error_SelectCell(i).Col = 0
                m_Trbl_Grid_Error_SelectCell(i).Row = 0
                Trbl_Grid_3.Rows(0).Cells(0).Selected = True 'かわりに選択
            End If
        End If

        bDispFlag = False

    End Sub

    ''' <summary>
    ''' Keeps the red, yellow or green status visible when a status cell is selected, by giving it
    ''' selection colours equal to its normal colours.
    ''' </summary>
    Private Sub dvgData_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Trbl_Grid_1.SelectionChanged, Trbl_Grid_3.SelectionChanged
        Dim i As Integer
        Dim ColNo As Integer = 3
        Dim dg As DataGridView = Nothing

        Select Case sender.name
            Case "Trbl_Grid_1"
                dg = Trbl_Grid_1
            Case "Trbl_Grid_3"
                dg = Trbl_Grid_3
        End Select
        '選択反転の回避
        For i = dg.RowCount - 1 To 0 Step -1
            If dg.Rows(i).Cells(ColNo).Selected Then
                Exit For
            End If
        Next
        If i <> -1 Then
            ' InheritedStyle includes the red, yellow or green style set by the Disp methods, so a
            ' selected status cell looks unchanged.
            dg.Rows(i).Cells(ColNo).Style.SelectionBackColor = dg.Rows(i).Cells(ColNo).InheritedStyle.BackColor
            dg.Rows(i).Cells(ColNo).Style.SelectionForeColor = dg.Rows(i).Cells(ColNo).InheritedStyle.ForeColor
            dg.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Cancels tooltips for disabled controls. Enabled is read late-bound, which Option Strict Off
    ''' allows, and any failure simply lets the tooltip show.
    ''' </summary>
    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        Try
            If CObj(e.AssociatedWindow).enabled = False Then
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Switches the start/stop controls to the stopped state and stops polling, but only when they
    ''' currently show the running state.
    ''' </summary>
    Public Sub ConnectError()
        If StartStop.Text = rm.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Stop").ToString Then
            StartStop.Image = ImageList1.Images.Item(3)
            StartStop.Text = rm.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Run").ToString
            Timer1.Enabled = False ''停止　から　稼動へ
            MnuStartStop.Text = rm.GetString("FrmTrbl_FrmTrbl_FrmTrbl_MnuRun").ToString
        End If
    End Sub

    ''' <summary>
    ''' Returns to the running state unconditionally with a 3000 ms interval, mirroring the start
    ''' branch of TBar_ButtonClick.
    ''' </summary>
    Public Sub ConnectResume()
        StartStop.Image = ImageList1.Images.Item(2)
        StartStop.Text = rm.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Stop").ToString
        Timer1.Interval = 3000
        Timer1.Enabled = True  '稼動から　停止へ
        MnuStartStop.Text = rm.GetString("FrmTrbl_FrmTrbl_FrmTrbl_MnuStop").ToString
    End Sub

    ''' <summary>
    ''' Closing runs FormClosed, which stops the timers and detaches the menu handler.
    ''' </summary>
    Public Sub ConnectEnd()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles both CellClick and CellEnter, so keyboard moves and the Disp methods' own selections
    ''' are stored too. Header clicks (RowIndex -1) are ignored. Each grid writes to its own index
    ''' in the selected-cell array.
    ''' </summary>
    Private Sub Trbl_Grid_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Trbl_Grid_0.CellClick, Trbl_Grid_1.CellClick, _
                                                                                                         Trbl_Grid_0.CellEnter, Trbl_Grid_1.CellEnter, _
                                                                                                         Trbl_Grid_2.CellClick, Trbl_Grid_3.CellClick, _
                                                                                                         Trbl_Grid_2.CellEnter, Trbl_Grid_3.CellEnter
        If e.RowIndex >= 0 Then
            ' The flag is set around the store and then cleared whatever its earlier value, which
            ' also ends a hold taken by CellMouseDown.
            bDispFlag = True
            '  選択セル位置記憶
            Select Case sender.Name
                Case "Trbl_Grid_0"
                    m_Trbl_Grid_Error_SelectCell(0).Col = e.ColumnIndex
                    m_Trbl_Grid_Error_SelectCell(0).Row = e.RowIndex
                Case "Trbl_Grid_1"
                    m_Trbl_Grid_Error_SelectCell(1).Col = e.ColumnIndex
                    m_Trbl_Grid_Error_SelectCell(1).Row = e.RowIndex
                Case "Trbl_Grid_2"
                    m_Trbl_Grid_Error_SelectCell(2).Col = e.ColumnIndex
                    m_Trbl_Grid_Error_SelectCell(2).Row = e.RowIndex
                Case "Trbl_Grid_3"
                    m_Trbl_Grid_Error_SelectCell(3).Col = e.ColumnIndex
                    m_Trbl_Grid_Error_SelectCell(3).Row = e.RowIndex
            End Select
            bDispFlag = False
        End If
    End Sub

    Private Sub Trbl_Grid_CellMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Trbl_Grid_0.CellMouseDown, Trbl_Grid_1.CellMouseDown, _
                                                       Trbl_Grid_2.CellMouseDown, Trbl_Grid_3.CellMouseDown
        ' Holding a mouse button on a grid blocks timer redraws until the button is released or
        ' the cell is left, so rows do not change under the pointer.
        bDispFlag = True
    End Sub

    Private Sub Trbl_Grid_CellMouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Trbl_Grid_0.CellMouseUp, Trbl_Grid_1.CellMouseUp, _
                                                       Trbl_Grid_2.CellMouseUp, Trbl_Grid_3.CellMouseUp
        bDispFlag = False
    End Sub

    Private Sub Trbl_Grid_CellLeave(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Trbl_Grid_0.CellLeave, Trbl_Grid_1.CellLeave, _
                                                       Trbl_Grid_2.CellLeave, Trbl_Grid_3.CellLeave
        bDispFlag = False
    End Sub

    ''' <summary>
    ''' Attached in Load to the parent's File menu opening. Start/stop is usable only online.
    ''' </summary>
    Public Sub MnuFil_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        'オフラインか確認
        MnuStartStop.Enabled = fOnline
    End Sub

    Private Sub MenuScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuScreen.Click
        ' The same deferred capture as the ScreenCap button.
        TimScrCap.Enabled = True
    End Sub

    Private Sub MnuTrblHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuTrblHelp.Click
        'トラブル情報ヘルプ
        Call CmdInfomation_Click()
    End Sub

    ''' <summary>
    ''' Builds the same info-file path that Load checked to enable the button and menu, and asks the
    ''' parent to display it.
    ''' </summary>
    Private Sub CmdInfomation_Click()
        Dim tPath As String
        Dim fPath As String

        tPath = "ini\def\" & GLB_GetInfoFilePath(InfoFile.TroubleShooting, True)
        fPath = UTY_AppDataFullPath(tPath)

        Panaterm.dsp_pdf(fPath)

    End Sub

End Class
End Namespace
