' Shows, edits and writes the analog input adjustment parameters of the current axis in three
' tabbed grids, each listing the entries of GLB_AnalogInputAdjustment whose Tab matches its page
' name. Load copies the parameter list into Paras_Aadj, receives its values, rebuilds the three
' tabs and fills the selected tab's grid through GetGridData. GetGridData turns each raw value
' into its displayed form with a per-row scale or combo list. The update buttons run Send, which
' turns each row back into a raw value and hands it to CngPmtVal for sending and EEPROM storage.
' The auto buttons start an automatic adjustment; Timer1 then waits for the drive before
' reloading, refilling the grid and calling SendEep. The per-tab grids, columns and buttons are
' reached through properties keyed on the selected tab index, and GridPoolData and EditBuf carry
' the selected row's raw value and the typed digits between the grid's event handlers.
Option Strict Off
Option Explicit On

Namespace Project1
''' <summary>
''' Each instance becomes an MDI child of Panaterm in its constructor. The grids, columns, buttons
''' and panels come in threes, suffixed _0, _1 and _2, one set per tab.
''' </summary>
Friend Class FrmAadj
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Set True in Load. Together with StopFlg it gates FrmAadj_SizeChanged, so resizing runs only
    ''' once the form has loaded.
    ''' </summary>
    Dim LoadFlg As Boolean = False
    ''' <summary>
    ''' True while Load runs. The key, click and size handlers return at once while it is set, so
    ''' they never act on a half-built grid; Load clears it after the first grid fill.
    ''' </summary>
    Dim StopFlg As Boolean

    Const MultiSelect As Boolean = False
    Const UseGridColorDisp As Boolean = False

    '''<summary>グリッド表示内容を格納する構造体</summary>
    Private Structure GridPara
        ''' <summary>
        ''' Position of this entry in GridData, shown in the hidden IndexNo column. It differs from
        ''' the grid row index once unused or hidden entries are skipped.
        ''' </summary>
        Dim IndexNo As Integer
        Dim assortment As String
        Dim no As String
        Dim Name As String
        Dim max_data As Integer
        Dim min_data As Integer
        ''' <summary>
        ''' Raw value taken from GLB_user_data, before any scaling.
        ''' </summary>
        Dim Value As Integer
        Dim Message As String
        ''' <summary>
        ''' -1 marks an unused parameter or the empty placeholder, and such entries get no grid row.
        ''' Bit 8 hides the row from users below level 2, and bits 128 or 256 (mask 384) give a
        ''' read-only text cell.
        ''' </summary>
        Dim Attrib As Short
        Dim Type As Short
        ''' <summary>
        ''' Spin or Combo after GetGridData's checks. It can differ from GLB_ParaMenu's input type
        ''' when the combo list does not fit the value range.
        ''' </summary>
        Dim InputType As Glb0.Para_InputType
        ''' <summary>
        ''' Combo texts, where index i stands for the value min_data + i. For Spin entries it holds
        ''' a single empty string.
        ''' </summary>
        Dim Input() As String
        ''' <summary>
        ''' Step text. When it contains the decimal separator it also sets the scale and the decimal
        ''' places, e.g. 0.01 gives scale 0.01 and two places.
        ''' </summary>
        Dim IncreaseValue As String
        Dim DecimalPlaces As String
        Dim Unit As String

        ''' <summary>
        ''' Multiplier from raw to displayed value. It is IncreaseValue when that is numeric, and 1
        ''' otherwise.
        ''' </summary>
        Dim Scale As Double 'For Gns Value
    End Structure
    '''<summary>グリッドを構成する構造体</summary>
    Private GridData() As GridPara
    '''<summary>３タブパネル</summary>
    Public Frame4(2) As System.Windows.Forms.Panel
    ''' <summary>
    ''' Raw, unscaled value of the selected row, or of row 0 after a default refill. GetGridData,
    ''' RowEnter and the Tab key handler keep it up to date, and CngPmtVal uses it as the stored
    ''' value when GLB_Port is off.
    ''' </summary>
    Private GridPoolData As Double          'プール
    ''' <summary>
    ''' Digits and minus signs typed into the current value cell, at most 11 characters. It is
    ''' cleared on each RowEnter, so typing in a new row starts fresh.
    ''' </summary>
    Private EditBuf As String
    Dim m_HeaderFont As System.Drawing.Font

    ''' <summary>
    ''' The three designer panels go into Frame4, so code can reach a tab's panel by tab index. The
    ''' form is made an MDI child of Panaterm, which is shown here.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Frame4(0) = _Frame4_0
        Frame4(1) = _Frame4_1
        Frame4(2) = _Frame4_2
        Me.MdiParent = Panaterm
        Panaterm.Show()
    End Sub

    ''' <summary>
    ''' Blocks the main toolbar, loads the parameters from the drive, rebuilds the tabs and fills
    ''' the first grid, and only then lets the handlers act.
    ''' </summary>
    Private Sub FrmAadj_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The main toolbar stays disabled until the end of Load, so no other command runs while
        ' parameters are being received.
        Panaterm.ToolStrip1.Enabled = False

        'Load時に使用するデータをLoad前に設定して、
        'モーダレスでも起動された毎に常に動作内容を変化させられるようにする
        Me.StartPosition = Windows.Forms.FormStartPosition.Manual
        Me.Location = New Point(0, 0)

        ' ErrorClose is reset here. Timer1_Tick tests it and skips its follow-up work while it is
        ' True.
        ErrorClose = False
        ' StopFlg stays True until the first grid has been filled, so KeyDown, CellMouseClick and
        ' SizeChanged ignore events raised while the grid is built.
        LoadFlg = True
        StopFlg = True

        '↓[A5-005]
        Me.Icon = CType(rm.GetObject("IcoPANATERM"), System.Drawing.Icon)
        tbExit.Image = ImageList1.Images(0)                             'イメージリストからイメージを取得
        ScreenCap.Image = ImageList1.Images(1)
        '↑[A5-005]

        'Quick help
        Dim ax As Short
        Dim n As Short
        Dim MdlFullPath As String
        Dim ResFullPath As String

        'Quick Help path
        ResFullPath = "help\" & rm.GetString("defFileLanguage").ToString & "AnalogInputAdj.pdf"
        ' The help path is relative and carries a language prefix from the resources (help\ +
        ' prefix + AnalogInputAdj.pdf); it is resolved against the application folder. When that
        ' file is absent, F1 help is switched off instead of pointing at a missing file.
        MdlFullPath = UTY_AppFullPath(ResFullPath)
        If System.IO.File.Exists(MdlFullPath) Then              'PDFヘルプファイル指定時
            HelpProvider1.HelpNamespace = MdlFullPath
            HelpProvider1.SetShowHelp(Me, True)
        Else
            HelpProvider1.HelpNamespace = ""
            HelpProvider1.SetShowHelp(Me, False)
        End If

        ' Paras_Aadj gets one entry per GLB_AnalogInputAdjustment row, with only assortment and
        ' number copied. The same MSDA_RecvUserPara and PMT_SetUserUse pair runs again in
        ' Timer1_Tick and ConnectResume before each refill.
        ReDim Paras_Aadj(UBound(GLB_AnalogInputAdjustment))
        For n = LBound(GLB_AnalogInputAdjustment) To UBound(GLB_AnalogInputAdjustment)
            Paras_Aadj(n).assortment = GLB_AnalogInputAdjustment(n).assortment
            Paras_Aadj(n).no = GLB_AnalogInputAdjustment(n).no
        Next

        Call MSDA_RecvUserPara(Paras_Aadj, True)
        Call PMT_SetUserUse(Paras_Aadj, True)


        '--- オートスクロールバー設定
        If AutoScrolEnable(Me.Name, Me.GetType) Then
            Me.AutoScroll = True
        End If

        'set backcolor of panel
        For Each fm As Panel In Frame4
            ' All three panels share one position, (15, 82), so they are stacked and BringToFront
            ' decides which one is seen.
            With fm
                .BackColor = SystemColors.Control   ' OLE system colour 15 (button face); Mono's FromOle reads it as plain RGB
                .Left = 15
                .Top = 82
            End With
        Next fm

        ' Tab order starts on the first tab's controls, matching the panel brought to the front
        ' next.
        Call SetTabStop(0)
        Frame4(0).BringToFront()

        ' Designer tab pages are removed back to front so each RemoveAt index stays valid. The
        ' three pages are then added afresh.
        For ax = CShort(Tabstrip1.TabCount - 1) To 0 Step -1
            Tabstrip1.TabPages.RemoveAt(ax)
        Next ax
        Dim TAT2 As TabPage = New TabPage()
        Tabstrip1.TabPages.Add(TAT2)
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).Text = rm.GetString("FrmAadj_FrmAadj_FrmAadj_Load_Sspr").ToString
        ' GetGridData compares this page Name with GLB_AnalogInputAdjustment(n).Tab, so the three
        ' names decide which parameters each tab lists. SprInput is the first tab, index 0.
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).Name = "SprInput"
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).ToolTipText = rm.GetString("FrmAadj_FrmAadj_FrmAadj_Load_DispSspr").ToString
        Dim TAT As TabPage = New TabPage()
        Tabstrip1.TabPages.Add(TAT)
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).Text = rm.GetString("FrmAadj_FrmAadj_FrmAadj_Load_Ccwtl").ToString
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).Name = "CcwtlInput"
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).ToolTipText = rm.GetString("FrmAadj_FrmAadj_FrmAadj_Load_DispCcwtl").ToString
        Dim TAT3 As TabPage = New TabPage()
        Tabstrip1.TabPages.Add(TAT3)
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).Text = rm.GetString("FrmAadj_FrmAadj_FrmAadj_Load_Cwtl").ToString
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).Name = "CwtlInput"
        Tabstrip1.TabPages(Tabstrip1.TabCount - 1).ToolTipText = rm.GetString("FrmAadj_FrmAadj_FrmAadj_Load_DispCwtl").ToString

        ' Fills the grid of the first tab (GetGridData -1: the first row sets GridPoolData) and sets its
        ' buttons, as a tab switch does.
        Tabstrip1_SelectedIndexChanged(Tabstrip1, EventArgs.Empty)

        ' Handlers are released only now. Timer2 runs the resize once on its first tick, after
        ' Load has returned, and the capture timer stays off until the ScreenCap button enables
        ' it.
        StopFlg = False
        Timer2.Enabled = True
        TimScrCap.Enabled = False

        Panaterm.ToolStrip1.Enabled = True
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' One-shot: the timer disables itself before resizing, so the panels and grids are sized
        ' once after Load.
        Timer2.Enabled = False

        FrmAadj_ResizeSub()
    End Sub

    Private Sub TimScrCap_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimScrCap.Tick
        ' Also one-shot. The ScreenCap button only enables this timer, and the capture of the
        ' form's size, position and window state runs on its tick, outside the click handler.
        TimScrCap.Enabled = False

        GetScreen(Size, Location.Y, Location.X, WindowState)

    End Sub

    ''' <summary>
    ''' True when any bit of the mask is set in Attrib, not only when all are. For example, Attrib
    ''' 256 with mask 384 (256 + 128) gives True, while Attrib 8 with mask 384 gives False.
    ''' </summary>
    Public Function ChkAttrib(ByVal Attrib As Short, ByVal bit As Short) As Boolean
        If (Attrib And bit) <> 0 Then
            ChkAttrib = True
        Else
            ChkAttrib = False
        End If
    End Function

    ''' <summary>
    ''' Adds the items in order and stops at the first empty string, so entries after a blank one
    ''' never reach the combo. Cmb is late-bound and only needs an Items.Add member.
    ''' </summary>
    Private Sub LoadCmb(ByRef Cmb As Object, ByVal Item() As String)
        Dim i As Short
        For i = LBound(Item) To UBound(Item)
            If Item(i) = "" Then Exit For
            Cmb.Items.Add(Item(i))
        Next
    End Sub

    '''<summary>グリッド内容をレシーブしたデータに更新する</summary>
    '''<param name="p_SelectRow">選択行を明示的に指定する場合の行番号（標準は-1で未指定）</param>
    Private Function GetGridData(Optional ByVal p_SelectRow As Integer = -1) As Boolean
        ' Rebuilds the selected tab's grid: it collects the tab's parameters into GridData,
        ' chooses spin or combo input per entry, sets up the columns, then writes one row per
        ' shown entry. GridDataIndex walks GridData while GridDataIndex2 walks visible rows, and
        ' the hidden IndexNo column links them. p_SelectRow picks which visible row's raw value
        ' goes into GridPoolData; with -1 it is row 0.
        GetGridData = False
        Dim GridDataIndex As Integer = -1

        Dim ax As Integer   'X GLB_ParaMenu的意味の添字１つめ
        Dim ay As Short     'Y GLB_ParaMenu的意味の添字２つめ
        Dim loop1 As Integer
        Dim i As Integer
        Dim rtn As Boolean

        ' Cell lookups use column names suffixed with the tab index (for example, dvgCValue_1 on
        ' the second tab), since each tab's grid has its own columns.
        Dim dvgCurrentIndex As Integer = dvgDataIndex
        ' Static, so it survives between calls. There is one flag per tab, and it records that the
        ' tab's columns have had their starting widths set; after that, widths the user changed
        ' are left alone.
        Static flgAutoSized(2) As Boolean

        'load時は接客等で表示幅の再変更が効かないのでAutoSizeMode = Falseにしている（Edge8で要 比較チェック）
        '一度resize(AutoSize = False)が実行されたら（タブ切り替え時含む）、AutoSize = Trueとする
        rtn = True
        If flgAutoSized(dvgCurrentIndex) = False Then
            rtn = False
        End If

        dvgData.EditMode = DataGridViewEditMode.EditOnEnter

        dvgData.Enabled = False '処理中はdvgDataを操作不能にする
        ' The grid starts with one blank row and GridData with one placeholder marked Attrib -1.
        ' If no parameter matches the tab, that placeholder is all there is: it is counted out
        ' below, the grid ends with zero rows, and the tab's buttons are disabled.
        dvgData.RowCount = 1
        GridDataIndex = 0
        ReDim GridData(GridDataIndex)
        GridData(GridDataIndex).Attrib = -1
        dvgData.SelectionMode = DataGridViewSelectionMode.CellSelect

        For ay = LBound(GLB_AnalogInputAdjustment) To UBound(GLB_AnalogInputAdjustment)
            ' Only entries whose Tab equals the selected page's Name are listed. ax and loop1
            ' index GLB_ParaMenu, GLB_user_data and GLB_user_use.
            If GLB_AnalogInputAdjustment(ay).Tab = Tabstrip1.SelectedTab.Name Then
                ax = GLB_AnalogInputAdjustment(ay).assortment
                loop1 = GLB_AnalogInputAdjustment(ay).no

                ' The grid grows by one row per match, and every cell is blanked first. The real
                ' values are written in the second loop below.
                dvgData.RowCount = GridDataIndex + 1

                'minimum width of the blank information panel
                dvgData.Rows(GridDataIndex).Cells("dvgCAssortment_" & dvgCurrentIndex).Value = ""
                dvgData.Rows(GridDataIndex).Cells("dvgCNo_" & dvgCurrentIndex).Value = ""
                dvgData.Rows(GridDataIndex).Cells("dvgCName_" & dvgCurrentIndex).Value = ""
                dvgData.Rows(GridDataIndex).Cells("dvgCMin_Max_" & dvgCurrentIndex).Value = ""
                dvgData.Rows(GridDataIndex).Cells("dvgCMax_" & dvgCurrentIndex).Value = ""
                dvgData.Rows(GridDataIndex).Cells("dvgCKigou_" & dvgCurrentIndex).Value = ""
                dvgData.Rows(GridDataIndex).Cells("dvgCMin_" & dvgCurrentIndex).Value = ""
                dvgData.Rows(GridDataIndex).Cells("dvgCUnit_" & dvgCurrentIndex).Value = ""
                dvgData.Rows(GridDataIndex).Cells("dvgCIndexNo_" & dvgCurrentIndex).Value = ""
                dvgData.Rows(GridDataIndex).Cells("dvgCScale_" & dvgCurrentIndex).Value = ""
                dvgData.Rows(0).Selected = True

                ' The first match replaces the placeholder with a fresh array; later matches keep
                ' what has already been collected.
                If GridDataIndex = 0 Then
                    ReDim GridData(GridDataIndex)
                Else
                    ReDim Preserve GridData(GridDataIndex)
                End If
                GridData(GridDataIndex).IndexNo = GridDataIndex
                GridData(GridDataIndex).assortment = ax
                GridData(GridDataIndex).no = loop1
                GridData(GridDataIndex).Name = GLB_ParaMenu(ax, loop1).Name
                GridData(GridDataIndex).max_data = GLB_ParaMenu(ax, loop1).max_data
                GridData(GridDataIndex).min_data = GLB_ParaMenu(ax, loop1).min_data
                GridData(GridDataIndex).Value = GLB_user_data(ax, loop1)
                GridData(GridDataIndex).Message = GLB_ParaMenu(ax, loop1).Message

                ' There are three cases. An unused parameter is marked -1 and left out of the
                ' grid. One whose attribute has bit 128 gets only the sign bit and the full
                ' Integer range as limits, both written back to GLB_ParaMenu. Any other parameter
                ' keeps its own attribute. The first two cases also reset GLB_ParaMenu to spin
                ' input with step 1 and no decimals.
                If GLB_user_use(ax, loop1) = False Then
                    GridData(GridDataIndex).Attrib = -1
                    GLB_ParaMenu(ax, loop1).InputType = Glb0.Para_InputType.Spin
                    GLB_ParaMenu(ax, loop1).IncreaseValue = 1
                    GLB_ParaMenu(ax, loop1).DecimalPlaces = 0
                ElseIf PMT_ChkAtr(ax, loop1, 128) Then
                    GridData(GridDataIndex).Attrib = -32768   'アトリビュートは読み取り専用とする
                    ' Assortments 16 and above also get bit 8 (for example, -32768 + 8 = -32760),
                    ' so the row is shown only to users at level 2 or higher.
                    If ax >= 16 Then GridData(GridDataIndex).Attrib = GridData(GridDataIndex).Attrib + 8   'Amp Type
                    GridData(GridDataIndex).max_data = Integer.MaxValue
                    GridData(GridDataIndex).min_data = Integer.MinValue

                    GLB_ParaMenu(ax, loop1).Attrib = GridData(GridDataIndex).Attrib
                    GLB_ParaMenu(ax, loop1).max_data = GridData(GridDataIndex).max_data
                    GLB_ParaMenu(ax, loop1).min_data = GridData(GridDataIndex).min_data
                    GLB_ParaMenu(ax, loop1).InputType = Glb0.Para_InputType.Spin
                    GLB_ParaMenu(ax, loop1).IncreaseValue = 1
                    GLB_ParaMenu(ax, loop1).DecimalPlaces = 0
                Else    'case of permission
                    GridData(GridDataIndex).Attrib = GLB_ParaMenu(ax, loop1).Attrib
                End If

                GridData(GridDataIndex).Type = GLB_ParaMenu(ax, loop1).Type

                ' A combo is kept only when its list has exactly one entry per value in
                ' min_data..max_data and the current value lies in that range. For example, min 0
                ' and max 3 need Input(0) to Input(3) and a value from 0 to 3. The span is
                ' computed in Long so that Integer.MinValue to Integer.MaxValue cannot overflow,
                ' and a span too wide for Integer also falls back to spin.
                If GLB_ParaMenu(ax, loop1).InputType = Para_InputType.Combo Then
                    Dim ll As Long = CLng(GLB_ParaMenu(ax, loop1).max_data) - CLng(GLB_ParaMenu(ax, loop1).min_data)
                    If (ll > 2147483647) Or (ll < -2147483648) Then
                        GridData(GridDataIndex).InputType = Glb0.Para_InputType.Spin
                        GridData(GridDataIndex).IncreaseValue = 1
                        GridData(GridDataIndex).DecimalPlaces = 0
                    Else
                        Dim ii As Integer = CInt(ll)
                        If (UBound(GLB_ParaMenu(ax, loop1).Input) = ii) And _
                           (GLB_user_data(ax, loop1) >= GLB_ParaMenu(ax, loop1).min_data) And _
                           (GLB_user_data(ax, loop1) <= GLB_ParaMenu(ax, loop1).max_data) Then
                            GridData(GridDataIndex).InputType = Para_InputType.Combo
                        Else
                            GridData(GridDataIndex).InputType = Glb0.Para_InputType.Spin
                            GridData(GridDataIndex).IncreaseValue = 1
                            GridData(GridDataIndex).DecimalPlaces = 0
                        End If
                    End If
                Else
                    GridData(GridDataIndex).InputType = GLB_ParaMenu(ax, loop1).InputType
                End If

                ' Spin entries take their step, decimals and unit from GLB_ParaMenu and get a
                ' one-item empty Input. Combo entries copy the whole text list.
                If GridData(GridDataIndex).InputType = Glb0.Para_InputType.Spin Then
                    GridData(GridDataIndex).IncreaseValue = GLB_ParaMenu(ax, loop1).IncreaseValue
                    GridData(GridDataIndex).DecimalPlaces = GLB_ParaMenu(ax, loop1).DecimalPlaces
                    GridData(GridDataIndex).Unit = GLB_ParaMenu(ax, loop1).Unit
                    ReDim GridData(GridDataIndex).Input(0)
                    GridData(GridDataIndex).Input(0) = ""

                Else
                    ReDim GridData(GridDataIndex).Input(UBound(GLB_ParaMenu(ax, loop1).Input))
                    For i = 0 To UBound(GLB_ParaMenu(ax, loop1).Input)
                        GridData(GridDataIndex).Input(i) = GLB_ParaMenu(ax, loop1).Input(i)
                    Next

                End If
                GridDataIndex = GridDataIndex + 1
            End If
        Next

        GridDataIndex = 0
        If IsNothing(GridData(GridDataIndex).assortment) And _
            IsNothing(GridData(GridDataIndex).no) And _
            IsNothing(GridData(GridDataIndex).Name) And _
            IsNothing(GridData(GridDataIndex).max_data) And _
            IsNothing(GridData(GridDataIndex).min_data) And _
            IsNothing(GridData(GridDataIndex).Value) And _
            IsNothing(GridData(GridDataIndex).IndexNo) Then Exit Function

        dvgData.Enabled = True

        Dim dvgColWidth As Integer = 0  'レコード０スタート

        ' Columns get fixed starting widths only on a tab's first fill, while flgAutoSized is
        ' still False. Later calls only reset header text and behaviour.
        With dvgData
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False

            If (flgAutoSized(dvgCurrentIndex) = False) Then
                .ColumnHeadersHeight = 20           '起動時は未だ画面が表示されていないためか１行目がずれる。この問題を避ける対応
            End If
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize     'AutoSizeMode(Allcell/AutoSize)の違いが表示されるため再設定必要

            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .ColumnHeadersDefaultCellStyle.Font = m_HeaderFont

        End With
        ' dvgColWidth adds up column widths for the provisional grid width that is set after the
        ' column setup.
        With dvgCAssortment
            .HeaderText = rm.GetString("FrmPara_FrmPara_AssortmentHeader").ToString
            .MinimumWidth = 50
            If flgAutoSized(dvgCurrentIndex) = False Then .Width = 50
            .MaxInputLength = 2
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Resizable = DataGridViewTriState.True
            .ReadOnly = True
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .Visible = True
            dvgColWidth += .Width
        End With
        With dvgCNo
            .HeaderText = rm.GetString("FrmPara_FrmPara_NoHeader").ToString
            .MinimumWidth = 50
            If flgAutoSized(dvgCurrentIndex) = False Then .Width = 50
            .MaxInputLength = 3
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Resizable = DataGridViewTriState.True
            .ReadOnly = True
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .Visible = True
            dvgColWidth += .Width
        End With
        With dvgCName
            .HeaderText = rm.GetString("FrmPara_FrmPara_NameHeader").ToString
            .MinimumWidth = 160
            If flgAutoSized(dvgCurrentIndex) = False Then .Width = 280
            .MaxInputLength = 100
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Resizable = DataGridViewTriState.True
            .ReadOnly = True
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .Visible = True
            dvgColWidth += .Width
        End With
        ' Min_Max, Min, Kigou, Max and IndexNo are set up but hidden, yet their cells are still
        ' filled for each row. RowEnter and the Tab key handler read IndexNo to tell real rows
        ' from blank ones.
        With dvgCMin_Max
            .HeaderText = rm.GetString("FrmPara_FrmPara_MinMaxHeader").ToString
            .MinimumWidth = 50
            If flgAutoSized(dvgCurrentIndex) = False Then .Width = 210
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Resizable = DataGridViewTriState.True
            .ReadOnly = True
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .Visible = False 'dll表示幅が足りない時に削除する項目。
            '                '　Weverでは計算で表示幅が求められている。事前に組込み時の最大幅を考慮して決める事。
        End With
        With dvgCMin
            .HeaderText = rm.GetString("FrmPara_FrmPara_MinHeader").ToString
            .MinimumWidth = 105
            If flgAutoSized(dvgCurrentIndex) = False Then .Width = 105
            .MaxInputLength = 11
            .FillWeight = 10
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Resizable = DataGridViewTriState.True
            .ReadOnly = True
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .Visible = False 'dll表示幅が足りない時に削除する項目。
            '                '　Weverでは計算で表示幅が求められている。事前に組込み時の最大幅を考慮して決める事。
        End With
        With dvgCKigou
            .HeaderText = ""
            .MinimumWidth = 20
            If flgAutoSized(dvgCurrentIndex) = False Then .Width = 20
            .MaxInputLength = 1
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Resizable = DataGridViewTriState.False
            .ReadOnly = True
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .Visible = False    '表示/非表示切替
        End With
        With dvgCMax
            .HeaderText = rm.GetString("FrmPara_FrmPara_MaxHeader").ToString
            .MinimumWidth = 105
            If flgAutoSized(dvgCurrentIndex) = False Then .Width = 105
            .MaxInputLength = 10
            .FillWeight = 10
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Resizable = DataGridViewTriState.True
            .ReadOnly = True
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .Visible = False 'dll表示幅が足りない時に削除する項目。
            '                '　Weverでは計算で表示幅が求められている。事前に組込み時の最大幅を考慮して決める事。
        End With
        ' Every column is ReadOnly here. Editability is set per cell and per row in the fill loop
        ' below, which overrides this for value cells.
        With dvgCValue
            .HeaderText = rm.GetString("FrmPara_FrmPara_ValueHeader").ToString
            .MinimumWidth = 105
            If flgAutoSized(dvgCurrentIndex) = False Then .Width = 105
            .MaxInputLength = 11
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Resizable = DataGridViewTriState.True
            .ReadOnly = True
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .Visible = True
            dvgColWidth += dvgCValue.Width  '//10.01.27
        End With
        With dvgCUnit
            .HeaderText = rm.GetString("FrmPara_FrmPara_UnitHeader").ToString
            .MinimumWidth = 50
            If flgAutoSized(dvgCurrentIndex) = False Then .Width = 98
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Resizable = DataGridViewTriState.True
            .ReadOnly = True
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .Visible = True
            dvgColWidth += dvgCValue.Width  '//10.01.27
        End With
        With dvgCIndexNo
            .HeaderText = rm.GetString("FrmPara_FrmPara_IndexNoHeader").ToString
            .MinimumWidth = 50
            If flgAutoSized(dvgCurrentIndex) = False Then .Width = 50
            .MaxInputLength = 4
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Resizable = DataGridViewTriState.False
            .ReadOnly = True
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .Visible = False
        End With
        ' dvgC is a 2-pixel column with no header. Shift+Tab in dvgData_KeyDown moves the
        ' selection onto it in the row above.
        With dvgC
            .HeaderText = ""                            'Header None。背景色で代用
            .MinimumWidth = 2
            .Width = 2
            .MaxInputLength = 4
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Resizable = DataGridViewTriState.False
            .ReadOnly = True
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.None     '//12.20.12
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .Visible = True                         'for hidden font width considerations
            dvgColWidth += dvgCValue.Width          '//10.01.27
        End With
        flgAutoSized(dvgCurrentIndex) = True

        ' Rows are counted by the same rule the fill loop uses: entries marked -1 drop out, and
        ' entries with bit 8 drop out for users below level 2. For example, five entries with one
        ' unused and one carrying bit 8 give three rows at level 1 and four at level 2.
        Dim numberOfRows As Integer
        numberOfRows = GridData.Length
        For GridDataIndex = 0 To GridData.Length - 1
            With GridData(GridDataIndex)
                If .Attrib = -1 Then
                    numberOfRows -= 1
                ElseIf (.Attrib And 8) <> 0 Then
                    If GLB_UserLevel < 2 Then
                        numberOfRows -= 1
                    End If
                End If
            End With
        Next
        dvgData.RowCount = numberOfRows
        ' FrmAadj_ResizeSub, called at the end of this function, sets the grid width again from
        ' the tab size.
        dvgData.Width = dvgColWidth + 21  '仮値
        ' GridDataIndex2 starts at -1 and is raised before each row is written, so it always names
        ' the grid row being filled.
        Dim GridDataIndex2 As Integer = -1
        For GridDataIndex = 0 To GridData.Length - 1
            With GridData(GridDataIndex)
                If .Attrib <> -1 Then
                    ' cs, used for the value cell, gets selection colours equal to its normal
                    ' colours, so a selected value cell does not change colour. cs2 is copied from
                    ' cs before that change, so the rest of the row keeps the usual selection
                    ' highlight.
                    Dim cs As DataGridViewCellStyle = New DataGridViewCellStyle()
                    Dim cs2 As DataGridViewCellStyle = New DataGridViewCellStyle(cs)
                    'Non-editable and Blank Cell back color
                    cs.SelectionForeColor = cs.ForeColor
                    cs.SelectionBackColor = cs.BackColor   'Infragistics UltrgGrid style

                    If ChkAttrib(.Attrib, 8) = False Or GLB_UserLevel >= 2 Then
                        GridDataIndex2 += 1

                        ' Assortment and number are zero-padded to 2 and 3 digits, so 5 and 12
                        ' become 05 and 012. Send and CngPmtVal turn them back into numbers.
                        dvgData.Rows(GridDataIndex2).Cells("dvgCAssortment_" & dvgCurrentIndex).Value = .assortment.PadLeft(2, CChar("0"))
                        dvgData.Rows(GridDataIndex2).Cells("dvgCNo_" & dvgCurrentIndex).Value = .no.PadLeft(3, CChar("0"))
                        dvgData.Rows(GridDataIndex2).Cells("dvgCName_" & dvgCurrentIndex).Value = .Name
                        dvgData.Rows(GridDataIndex2).Cells("dvgCMin_Max_" & dvgCurrentIndex).Value = CStr(.min_data).PadLeft(11, CChar(Space(1))) & "-" & CStr(.max_data).PadLeft(11, CChar(Space(1)))
                        dvgData.Rows(GridDataIndex2).Cells("dvgCMax_" & dvgCurrentIndex).Value = CStr(.max_data)
                        dvgData.Rows(GridDataIndex2).Cells("dvgCKigou_" & dvgCurrentIndex).Value = "-"
                        dvgData.Rows(GridDataIndex2).Cells("dvgCMin_" & dvgCurrentIndex).Value = CStr(.min_data)
                        dvgData.Rows(GridDataIndex2).Cells("dvgCIndexNo_" & dvgCurrentIndex).Value = CStr(.IndexNo)

                        ' Bits 128 or 256 make the row read-only. The value cell is replaced by a
                        ' plain text cell, so no spin or combo control appears, and the value is
                        ' shown as text.
                        If ChkAttrib(.Attrib, 384) = True Then
                            dvgData.Rows(GridDataIndex2).Cells("dvgCValue_" & dvgCurrentIndex).ReadOnly = True

                            Dim NumericCell As DataGridViewTextBoxCell = New DataGridViewTextBoxCell()
                            dvgData.Rows(GridDataIndex2).Cells("dvgCValue_" & dvgCurrentIndex) = NumericCell   'For Enable Tab Key Fix 101004
                            ' The format string gets one zero per decimal place, so DecimalPlaces
                            ' 2 gives #0.00. Without DecimalPlaces, IncreaseValue 0.001 (separator
                            ' at position 2, length 5) gives 3 places and #0.000; otherwise the
                            ' format stays #0.
                            If .InputType = Glb0.Para_InputType.Spin Then
                                Dim ss As String = "#0"
                                Dim d As Integer
                                If IsNumeric(.DecimalPlaces) Then
                                    d = CInt(.DecimalPlaces)
                                    ss = ss & "."
                                    ss = ss.PadRight(d + 3, CChar("0"))
                                ElseIf InStr(.IncreaseValue, DecimalSeparator) > 0 Then
                                    d = .IncreaseValue.Length - InStr(.IncreaseValue, DecimalSeparator)
                                    ss = ss & "."
                                    ss = ss.PadRight(d + 3, CChar("0"))
                                Else
                                    d = 0
                                End If

                                ' Scale is IncreaseValue itself when that is decimal or other
                                ' numeric text, and 1 for non-numeric text. For example, scale
                                ' 0.01 shows raw 1234 as 12.34.
                                If InStr(.IncreaseValue, DecimalSeparator) > 0 Then
                                    .Scale = .IncreaseValue
                                Else
                                    If IsNumeric(.IncreaseValue) Then
                                        .Scale = CDbl(.IncreaseValue)
                                    Else
                                        .Scale = 1
                                    End If
                                End If
                                dvgData.Rows(GridDataIndex2).Cells("dvgCValue_" & dvgCurrentIndex).Value = CStr(GetScalingValue(.Value, .Scale))
                                dvgData.Rows(GridDataIndex2).Cells("dvgCMin_Max_" & dvgCurrentIndex).Value = Format(GetScalingValue(.min_data, .Scale), ss).PadLeft(11, CChar(Space(1))) & "-" & Format(GetScalingValue(.max_data, .Scale), ss).PadLeft(11, CChar(Space(1)))
                                dvgData.Rows(GridDataIndex2).Cells("dvgCScale_" & dvgCurrentIndex).Value = CStr(.Scale)
                                If .Unit.Trim = "" Then
                                    dvgData.Rows(GridDataIndex2).Cells("dvgCUnit_" & dvgCurrentIndex).Value = StrDup(3, "-")
                                Else
                                    dvgData.Rows(GridDataIndex2).Cells("dvgCUnit_" & dvgCurrentIndex).Value = .Unit
                                End If
                            Else                                                    'combo
                                ' Combo text is looked up by offset from min_data: min 1 and value
                                ' 3 show Input(2), and a value outside the list shows Input(0).
                                ' The Scale cell holds COMBO, which makes Send and SendEep map the
                                ' text back instead of dividing by a scale.
                                If (LBound(.Input) <= (.Value - .min_data)) And _
                                   (UBound(.Input) >= (.Value - .min_data)) Then
                                    dvgData.Rows(GridDataIndex2).Cells("dvgCValue_" & dvgCurrentIndex).Value = .Input(.Value - .min_data)
                                Else
                                    dvgData.Rows(GridDataIndex2).Cells("dvgCValue_" & dvgCurrentIndex).Value = .Input(0)
                                End If
                                cs.Alignment = DataGridViewContentAlignment.MiddleLeft
                                dvgData.Rows(GridDataIndex2).Cells("dvgCMin_Max_" & dvgCurrentIndex).Value = StrDup(23, "-")
                                dvgData.Rows(GridDataIndex2).Cells("dvgCScale_" & dvgCurrentIndex).Value = "COMBO"
                                dvgData.Rows(GridDataIndex2).Cells("dvgCUnit_" & dvgCurrentIndex).Value = StrDup(3, "-")
                            End If
                            dvgData.Rows(GridDataIndex2).ReadOnly = True
                        Else    'Input for value
                            dvgData.Rows(GridDataIndex2).Cells("dvgCValue_" & dvgCurrentIndex).ReadOnly = False

                            ' Editable spin rows get a numeric up-down cell whose limits and step
                            ' are in displayed units. For example, min -1000, max 1000 and step
                            ' 0.1 give a range of -100 to 100, stepping by 0.1 and formatted #0.0.
                            If .InputType = Glb0.Para_InputType.Spin Then
                                Dim NumericCell As DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell = New DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell()
                                Dim ss As String = "#0"
                                ' Scale is reset before the decimal and scale rules, which are the
                                ' same as those in the read-only branch above.
                                .Scale = 1
                                If IsNumeric(.DecimalPlaces) Then
                                    NumericCell.DecimalPlaces = CInt(.DecimalPlaces)
                                    ss = ss & "."
                                    ss = ss.PadRight(NumericCell.DecimalPlaces + 3, CChar("0"))
                                ElseIf InStr(.IncreaseValue, DecimalSeparator) > 0 Then
                                    NumericCell.DecimalPlaces = .IncreaseValue.Length - InStr(.IncreaseValue, DecimalSeparator)
                                    ss = ss & "."
                                    ss = ss.PadRight(NumericCell.DecimalPlaces + 3, CChar("0"))
                                Else
                                    NumericCell.DecimalPlaces = 0
                                End If

                                If InStr(.IncreaseValue, DecimalSeparator) > 0 Then
                                    .Scale = .IncreaseValue
                                Else
                                    If IsNumeric(.IncreaseValue) Then
                                        .Scale = CDbl(.IncreaseValue)
                                    Else
                                        .Scale = 1
                                    End If
                                End If
                                NumericCell.Style.Format = ss
                                If IsNumeric(.IncreaseValue) Then
                                    NumericCell.Increment = CDec(CDbl(.IncreaseValue))
                                Else
                                    NumericCell.Increment = 1
                                End If
                                Dim vv As Integer
                                If IsNumeric(.min_data) Then
                                    vv = .min_data
                                    If vv < Integer.MinValue Then
                                        vv = Integer.MinValue
                                    End If
                                Else
                                    vv = Integer.MinValue
                                End If
                                ' Minimum and Maximum are the raw limits times the scale,
                                ' converted to Decimal for the cell.
                                NumericCell.Minimum = CType(GetScalingValue(vv, .Scale), Decimal)

                                Dim ww As Integer
                                If IsNumeric(IsNumeric(.max_data)) Then
                                    ww = .max_data
                                    If ww > Integer.MaxValue Then
                                        ww = Integer.MaxValue
                                    End If
                                Else
                                    ww = Integer.MaxValue
                                End If
                                NumericCell.Maximum = CType(GetScalingValue(ww, .Scale), Decimal)

                                ' The new cell replaces the column's default cell before ReadOnly
                                ' and Value are set, so both apply to the numeric cell.
                                dvgData.Rows(GridDataIndex2).Cells("dvgCValue_" & dvgCurrentIndex) = NumericCell
                                dvgData.Rows(GridDataIndex2).Cells("dvgCValue_" & dvgCurrentIndex).ReadOnly = False
                                dvgData.Rows(GridDataIndex2).Cells("dvgCValue_" & dvgCurrentIndex).Value = GetScalingValue(.Value, .Scale)
                                dvgData.Rows(GridDataIndex2).Cells("dvgCMin_Max_" & dvgCurrentIndex).Value = Format(GetScalingValue(.min_data, .Scale), ss).PadLeft(11, CChar(Space(1))) & "-" & Format(GetScalingValue(.max_data, .Scale), ss).PadLeft(11, CChar(Space(1)))
                                ' Here Scale is stored as a number, while the read-only branch
                                ' stores it as text. Send and SendEep read it back either way,
                                ' through Double.TryParse or IsNumeric.
                                dvgData.Rows(GridDataIndex2).Cells("dvgCScale_" & dvgCurrentIndex).Value = .Scale
                                If .Unit.Trim = "" Then
                                    dvgData.Rows(GridDataIndex2).Cells("dvgCUnit_" & dvgCurrentIndex).Value = StrDup(3, "-")
                                Else
                                    dvgData.Rows(GridDataIndex2).Cells("dvgCUnit_" & dvgCurrentIndex).Value = .Unit
                                End If
                            Else
                                ' Editable combo rows get a flat combo cell filled from Input. The
                                ' displayed limits are the raw min and max, unscaled.
                                Dim ComboBoxCell As DataGridViewComboBoxCell = New DataGridViewComboBoxCell()
                                ComboBoxCell.FlatStyle = FlatStyle.Flat
                                LoadCmb(ComboBoxCell, .Input)
                                dvgData.Rows(GridDataIndex2).Cells("dvgCValue_" & dvgCurrentIndex) = ComboBoxCell   'For Enable Tab Key Fix 101004

                                If (LBound(.Input) <= (.Value - .min_data)) And _
                                   (UBound(.Input) >= (.Value - .min_data)) Then
                                    dvgData.Rows(GridDataIndex2).Cells("dvgCValue_" & dvgCurrentIndex).Value = .Input(.Value - .min_data)
                                Else
                                    dvgData.Rows(GridDataIndex2).Cells("dvgCValue_" & dvgCurrentIndex).Value = .Input(0)
                                End If
                                cs.Alignment = DataGridViewContentAlignment.MiddleLeft
                                dvgData.Rows(GridDataIndex2).Cells("dvgCMin_Max_" & dvgCurrentIndex).Value = .min_data.ToString.PadLeft(11, CChar(Space(1))) & "-" & .max_data.ToString.PadLeft(11, CChar(Space(1)))
                                dvgData.Rows(GridDataIndex2).Cells("dvgCScale_" & dvgCurrentIndex).Value = "COMBO"
                                dvgData.Rows(GridDataIndex2).Cells("dvgCUnit_" & dvgCurrentIndex).Value = StrDup(3, "-")
                            End If
                            dvgData.Rows(GridDataIndex2).ReadOnly = False
                        End If
                        ' The value cell takes cs, aligned MiddleLeft for combos, and the other
                        ' cells take the row default cs2. Each cell's tooltip is copied from its
                        ' column's tooltip.
                        dvgData.Rows(GridDataIndex2).Cells("dvgCValue_" & dvgCurrentIndex).Style = cs
                        dvgData.Rows(GridDataIndex2).DefaultCellStyle = cs2
                        dvgData.Rows(GridDataIndex2).Cells("dvgCAssortment_" & dvgCurrentIndex).ToolTipText = dvgCAssortment.ToolTipText
                        dvgData.Rows(GridDataIndex2).Cells("dvgCNo_" & dvgCurrentIndex).ToolTipText = dvgCNo.ToolTipText
                        dvgData.Rows(GridDataIndex2).Cells("dvgCName_" & dvgCurrentIndex).ToolTipText = dvgCName.ToolTipText
                        dvgData.Rows(GridDataIndex2).Cells("dvgCMin_Max_" & dvgCurrentIndex).ToolTipText = dvgCMin_Max.ToolTipText
                        dvgData.Rows(GridDataIndex2).Cells("dvgCMax_" & dvgCurrentIndex).ToolTipText = dvgCMax.ToolTipText
                        dvgData.Rows(GridDataIndex2).Cells("dvgCKigou_" & dvgCurrentIndex).ToolTipText = dvgCKigou.ToolTipText
                        dvgData.Rows(GridDataIndex2).Cells("dvgCMin_" & dvgCurrentIndex).ToolTipText = dvgCMin.ToolTipText
                        dvgData.Rows(GridDataIndex2).Cells("dvgCValue_" & dvgCurrentIndex).ToolTipText = dvgCValue.ToolTipText
                        dvgData.Rows(GridDataIndex2).Cells("dvgCUnit_" & dvgCurrentIndex).ToolTipText = dvgCUnit.ToolTipText

                        '20120612
                        '画面表示にかかわるデータが変更になったらGridPoolData値も変更すべし
                        'ダブルクリック発生前にカーソル生存中キー長押し（CursorUP/DOWN）する必要があるためこの措置
                        If p_SelectRow = -1 Then
                            If GridDataIndex2 = 0 Then GridPoolData = .Value
                        Else
                            If GridDataIndex2 = p_SelectRow Then GridPoolData = .Value
                        End If
                    End If
                End If
            End With
        Next
        ' Resizing last sets all three panels and grids from the tab size, which overrides the
        ' provisional width set above.
        FrmAadj_ResizeSub()

    End Function

    ''' <summary>
    ''' Starts the drive's automatic adjustment for the current axis and the selected tab index.
    ''' When the call succeeds with attr bit 1 set, an error message is shown and nothing more
    ''' happens; otherwise Timer1 starts to wait for the drive and then reload. A failed call does
    ''' nothing further.
    ''' </summary>
    Private Sub Auto()
        Dim Ya As Integer = dvgDataIndex
        Dim Result As Short
        Dim axino As Short = GLB_axis_no
        Dim attr As Short
        Result = MSD_SendAIAutoAdjustment(axino, Ya, attr)
        If Result Then
            If (attr And 1) <> 0 Then      ' KARIBUN Protection Phase4
                MsgBox(rm.GetString("FrmAadj_Auto_OtherUsedError").ToString, , rm.GetString("FrmAadj_AutoError").ToString)
                Exit Sub
            Else
                Timer1.Enabled = True     'Cpu Reset's Time Consuming Response
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes every grid row back through CngPmtVal, in row order. Spin rows (numeric Scale cell)
    ''' are unscaled with GetTruthValue, so 12.34 at scale 0.01 gives 1234, and combo rows (Scale
    ''' COMBO) map the chosen text back to its value. The loop stops at the first Failure.
    ''' </summary>
    Private Sub Send()
        Dim ax As Integer
        Dim Ya As Integer = dvgDataIndex
        Dim V_Scale As Double
        Dim V_MMF As Double
        Dim ch_prm As Change_Parameter = Change_Parameter.None
        Dim anySuccess As Boolean = False
        Dim TAssort As Object
        Dim TNo As Object

        For ax = 0 To dvgData.RowCount - 1
            ' FormClosed sets Visible to False, so this check ends the loop once the form has been
            ' closed during the sends and message boxes.
            If Me.Visible = False Then Exit Sub

            ' A Scale cell that fails to parse, such as COMBO, sends the row to the combo branch.
            ' A numeric Scale with an unparsable value skips the row.
            If Double.TryParse(dvgData.Rows(ax).Cells("dvgCScale_" & Ya).Value, V_Scale) Then
                If Double.TryParse(dvgData.Rows(ax).Cells("dvgCValue_" & Ya).Value, V_MMF) Then
                    TAssort = dvgData.Rows(ax).Cells("dvgCAssortment_" & Ya).Value
                    TNo = dvgData.Rows(ax).Cells("dvgCNo_" & Ya).Value

                    ' CngPmtVal takes assortment and number ByRef, so the cell values are written
                    ' back after the call.
                    ch_prm = CngPmtVal(TAssort, TNo, GetTruthValue(V_MMF, V_Scale))
                    If ch_prm = Change_Parameter.Success Then anySuccess = True
                    dvgData.Rows(ax).Cells("dvgCNo_" & Ya).Value = TNo
                    dvgData.Rows(ax).Cells("dvgCAssortment_" & Ya).Value = TAssort

                    If ch_prm = Change_Parameter.Failure Then
                        Exit For
                    End If
                End If
            Else
                ' Combo text is mapped back by its position in GLB_ParaMenu's Input list; for
                ' example, the third item with min 1 gives 3.
                V_MMF = Get_GLB_user_dataFromCmbItem(dvgData.Rows(ax).Cells("dvgCAssortment_" & Ya).Value, _
                                                 dvgData.Rows(ax).Cells("dvgCNo_" & Ya).Value, _
                                                 dvgData.Rows(ax).Cells("dvgCValue_" & Ya).Value)
                TNo = dvgData.Rows(ax).Cells("dvgCAssortment_" & Ya).Value
                TAssort = dvgData.Rows(ax).Cells("dvgCNo_" & Ya).Value

                ch_prm = CngPmtVal(TNo, TAssort, V_MMF)
                If ch_prm = Change_Parameter.Success Then anySuccess = True
                dvgData.Rows(ax).Cells("dvgCNo_" & Ya).Value = TAssort
                dvgData.Rows(ax).Cells("dvgCAssortment_" & Ya).Value = TNo

                If ch_prm = Change_Parameter.Failure Then
                    Exit For
                End If
            End If
        Next

        ' ch_prm is overwritten for every row, so FrmPara is told to refresh when any row handled
        ' ended in Success.
        If anySuccess Then
            If UTY_IsLoad("FrmPara") Then
                FrmPara.UpdOnePara(rm.GetString("FrmAadj_Timer1_Tick_Value"))
            End If
        End If

    End Sub
    ''' <summary>許容値にさせるためのパラメーター検査</summary>
    ''' <param name="Assort">アサート</param>
    ''' <param name="No">パラメータ番号</param>
    ''' <param name="V">設定値</param>
    ''' <returns>条件を満たした（許容範囲）結果を返す</returns>
    ''' <remarks>パラメータの許容範囲が特殊のためにこの挙動を定義する</remarks>
    Private Function CngPmtVal(ByRef Assort As Object, ByRef No As Object, ByRef V As Double) As Change_Parameter
        ' Only the low 8 bits of assortment and number are used. Cell text such as 05 converts to
        ' 5 under late binding before the mask is applied.
        Dim assortment As Short = CShort(Assort And &HFFS)
        Dim paraNo As Short = CShort(No And &HFFS)

        ' Returns None when nothing was written: the value was unchanged, bits 384 or 8 protect
        ' the parameter, GLB_Port is off, MSD_check refused, or the send failed. It returns
        ' Failure only when the EEPROM write fails, and Success after send, read-back and EEPROM
        ' write have all finished.
        CngPmtVal = Change_Parameter.None

        ' When GLB_Port is on, the parameter is read again from the drive before comparing, as a
        ' system parameter if bit 8 is set. Otherwise the pooled grid value stands in as the
        ' stored value of the selected row.
        If GLB_Port Then
            If PMT_ChkAtr(assortment, paraNo, 8) Then
                MSDA_RecvOneSysPara(assortment, paraNo)
            Else
                MSDA_RecvOnePara(assortment, paraNo)
            End If
        Else
            'At local testing environment must be compare reciving value.
            'I need do not know it because of too compilicated control source.
            If IsPoolRow(assortment, paraNo) Then
                GLB_user_data(assortment, paraNo) = GridPoolData
            End If
        End If

        ' A write needs a changed value and neither bits 128/256 nor bit 8. Without GLB_Port even
        ' a changed value is only compared, never written.
        If (GLB_user_data(assortment, paraNo) <> V) AndAlso _
            (Not PMT_ChkAtr(assortment, paraNo, 384)) AndAlso _
            (Not PMT_ChkAtr(assortment, paraNo, 8)) Then
            If GLB_Port Then

                ' The steps run in this order: status and wait cursor, MSD_check, store V in
                ' GLB_user_data, send, read back, write EEPROM, then record GLB_user_data in
                ' GLB_PrevUserData for this axis. Every exit after the first step calls working
                ' with False, so the cursor returns to default.
                Call working(rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting").ToString, True)
                If MSD_check(True, rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString) = False Then
                    Call working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
                    Exit Function
                End If

                GLB_user_data(assortment, paraNo) = V
                If MSDA_SendOnePara(assortment, paraNo) = True Then
                    Call working(rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading").ToString, True)
                    MSDA_RecvOnePara(assortment, paraNo)

                    If MSDA_EepromOne(assortment, paraNo) = True Then
                        Call working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Change").ToString, False)
                        GLB_PrevUserData(GLB_axis_no, assortment, paraNo) = CInt(GLB_user_data(assortment, paraNo))
                        CngPmtVal = Change_Parameter.Success
                    Else
                        Call working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
                        MsgBox(rm.GetString("WritingEEPROM_ErrorMsg")) '//Writing again
                        CngPmtVal = Change_Parameter.Failure
                    End If
                Else
                    ' After a failed send the parameter is received again before the message is
                    ' shown.
                    MSDA_RecvOnePara(assortment, paraNo)
                    MsgBox(rm.GetString("FrmPara_FrmPara_MnuUsrPrmSouShin_Click_16BitFailed")) '//Minimal error for setting range
                    Call working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
                End If
            End If
        End If

    End Function
    ''' <summary>
    ''' True only when the first selected row carries this assortment and number. With no row
    ''' selected it returns False.
    ''' </summary>
    Private Function IsPoolRow(ByVal assortment As Short, ByVal paraNo As Short) As Boolean
        Dim Ya As Integer = dvgDataIndex
        For Each r As DataGridViewRow In dvgData.Rows
            If r.Selected Then
                Return CInt(r.Cells("dvgCAssortment_" & Ya).Value) = assortment AndAlso CInt(r.Cells("dvgCNo_" & Ya).Value) = paraNo
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Failure is 0, so a zero result reads as Failure. Send and SendEep stop their loops only on
    ''' Failure.
    ''' </summary>
    Private Enum Change_Parameter
        Failure = 0
        Success = 1
        None = 2
    End Enum

    ''' <summary>
    ''' Runs from Timer1_Tick after an automatic adjustment. It walks the rows in order and asks
    ''' CngPmtValEep to store each one in EEPROM, stopping at the first Failure. Rows with a numeric
    ''' Scale cell are unscaled; the others are mapped from combo text.
    ''' </summary>
    Private Sub SendEep()
        Dim ax As Integer
        Dim Ya As Integer = dvgDataIndex
        Dim ch_prm As Change_Parameter
        Dim Temp As Integer
        Dim c1 As Object
        Dim c2 As Object
        Dim c3 As Object

        For ax = 0 To dvgData.RowCount - 1
            If IsNumeric(dvgData.Rows(ax).Cells("dvgCScale_" & Ya).Value) Then
                c1 = dvgData.Rows(ax).Cells("dvgCAssortment_" & Ya).Value
                c2 = dvgData.Rows(ax).Cells("dvgCNo_" & Ya).Value
                c3 = GetTruthValue(dvgData.Rows(ax).Cells("dvgCValue_" & Ya).Value, dvgData.Rows(ax).Cells("dvgCScale_" & Ya).Value)

                ch_prm = CngPmtValEep(c1, c2, c3)
                dvgData.Rows(ax).Cells("dvgCNo_" & Ya).Value = c2
                dvgData.Rows(ax).Cells("dvgCAssortment_" & Ya).Value = c1

                If ch_prm = Change_Parameter.Failure Then Exit Sub
            Else
                Temp = Get_GLB_user_dataFromCmbItem(dvgData.Rows(ax).Cells("dvgCAssortment_" & Ya).Value, dvgData.Rows(ax).Cells("dvgCNo_" & Ya).Value, dvgData.Rows(ax).Cells("dvgCValue_" & Ya).Value)
                c1 = dvgData.Rows(ax).Cells("dvgCAssortment_" & Ya).Value
                c2 = dvgData.Rows(ax).Cells("dvgCNo_" & Ya).Value
                c3 = Temp

                ch_prm = CngPmtValEep(c1, c2, c3)
                dvgData.Rows(ax).Cells("dvgCNo_" & Ya).Value = c2
                dvgData.Rows(ax).Cells("dvgCAssortment_" & Ya).Value = c1

                If ch_prm = Change_Parameter.Failure Then Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Stores the parameter in EEPROM through MSDA_EepromOne unless bits 128/256 or 8 protect it.
    ''' Returns None for protected parameters, Failure with a message when the write fails, and
    ''' Success after recording GLB_user_data in GLB_PrevUserData.
    ''' </summary>
    Private Function CngPmtValEep(ByRef pag As Object, ByRef Cur As Object, ByRef V As Object) As Change_Parameter
        Dim assortment As Short = CShort(pag And &HFFS)
        Dim no As Short = CShort(Cur And &HFFS)

        CngPmtValEep = Change_Parameter.None

        If PMT_ChkAtr(assortment, no, 384) = False AndAlso _
            PMT_ChkAtr(assortment, no, 8) = False Then
            If MSDA_EepromOne(assortment, no) = False Then
                MsgBox(rm.GetString("WritingEEPROM_ErrorMsg"))  '//Writing again
                CngPmtValEep = Change_Parameter.Failure
            Else
                GLB_PrevUserData(GLB_axis_no, assortment, no) = CInt(GLB_user_data(assortment, no))
                CngPmtValEep = Change_Parameter.Success
            End If
        End If
    End Function

    ''' <summary>
    ''' Shows msg in Panaterm's status bar unless it is empty, then sets the wait cursor for True or
    ''' the default cursor for False. CngPmtVal follows each True call with a later False.
    ''' </summary>
    Private Sub working(ByRef msg As String, ByRef SW As Boolean)
        If msg <> "" Then
            Panaterm.UpdStat(msg)
        End If

        If SW = True Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Else
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    Private Sub FrmAadj_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' Ignored during Load (StopFlg) and before it (LoadFlg False). After that, every size
        ' change resizes all three tabs.
        If StopFlg = False Then
            If LoadFlg = True Then
                FrmAadj_ResizeSub()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sizes everything from the tab control's size with fixed margins; a 600 by 500 tab control
    ''' gives 589 by 471 panels and 564 by 357 grids. All three tabs are sized, not only the
    ''' selected one, so switching tabs needs no resize.
    ''' </summary>
    Private Sub FrmAadj_ResizeSub()

        Frame4(0).Height = Tabstrip1.Height - 29
        dvgData_0.Height = Tabstrip1.Height - 143

        Frame4(0).Width = Tabstrip1.Width - 11
        dvgData_0.Width = Tabstrip1.Width - 36

        Frame4(1).Height = Tabstrip1.Height - 29
        dvgData_1.Height = Tabstrip1.Height - 143

        Frame4(1).Width = Tabstrip1.Width - 11
        dvgData_1.Width = Tabstrip1.Width - 36

        Frame4(2).Height = Tabstrip1.Height - 29
        dvgData_2.Height = Tabstrip1.Height - 143

        Frame4(2).Width = Tabstrip1.Width - 11
        dvgData_2.Width = Tabstrip1.Width - 36

    End Sub


    ''' <summary>
    ''' Stops Timer1 and the capture timer and hides the form, logging start and end. Send,
    ''' CmdUpdate_Click and Timer1_Tick test Visible and stop once it is False.
    ''' </summary>
    Private Sub FrmAadj_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim SBUF As String
        Dim j As Short

        SBUF = "FrmAadjUnload-S"
        j = 1
        Call UTY_Log(SBUF, j)

        If Timer1.Enabled Then Timer1.Enabled = False
        If TimScrCap.Enabled Then TimScrCap.Enabled = False

        Me.Visible = False
        SBUF = "FrmAadjUnload-E"
        j = 1
        Call UTY_Log(SBUF, j)
    End Sub

    ''' <summary>
    ''' Both timers are stopped before closing, so no auto-adjust poll or capture tick runs on a
    ''' closing form.
    ''' </summary>
    Private Sub bye()
        Timer1.Enabled = False
        TimScrCap.Enabled = False
        Me.Close()
    End Sub

    Private Sub TBar_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbExit.Click, ScreenCap.Click
        ' Both toolbar buttons share this handler and are told apart by Name.
        Select Case sender.Name
            Case "tbExit"
                bye()
            Case "ScreenCap"
                TimScrCap.Enabled = True
        End Select
    End Sub

    Private Sub CmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdClose.Click
        bye()
    End Sub

    Private Sub CmdAuto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAuto_0.Click, CmdAuto_1.Click, CmdAuto_2.Click
        Auto()
    End Sub

    ''' <summary>
    ''' The grid is refilled after sending, so it shows the values as CngPmtVal left them. The
    ''' refill is skipped when the form was closed during Send.
    ''' </summary>
    Private Sub CmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUpdate_0.Click, CmdUpdate_1.Click, CmdUpdate_2.Click
        Send()
        If Me.Visible = False Then Exit Sub
        Call GetGridData()
    End Sub

    ''' <summary>
    ''' Moves the cell selection to the value cell of the first selected row. It returns False only
    ''' when that throws.
    ''' </summary>
    Private Function SelectSet() As Boolean
        Dim ax As Integer
        Dim Ya As Integer

        Ya = dvgDataIndex

        SelectSet = True

        Try
            For ax = 0 To dvgData.RowCount - 1
                With dvgData.Rows(ax)
                    If .Selected Then
                        .Cells("dvgCValue_" & Ya).Selected = True
                        Exit For
                    End If
                End With
            Next
        Catch ex As Exception
            SelectSet = False
        End Try
    End Function

    Private Function GetScalingValue(ByVal TruthValue As Double, ByVal Scaling As Double) As Double
        ' Raw to displayed value; for example, 250 at scale 0.1 gives 25.
        Return TruthValue * Scaling
    End Function

    ''' <summary>スケーリングされた値を元の値に戻す（非整数への対処）</summary>
    ''' <param name="ScalingValue">スケーリングされた値</param>
    ''' <param name="Scaling">スケーリング値</param>
    ''' <returns>非スケーリング値</returns>
    Private Function GetTruthValue(ByVal ScalingValue As Double, ByVal Scaling As Double) As Double
        ' CInt rounds to the nearest integer, with halves going to even. This absorbs
        ' floating-point error: 12.34 / 0.01 may come out a hair below 1234 and still gives 1234.
        Return CInt(ScalingValue / Scaling)
    End Function

    ''' <summary>
    ''' Returns min_data plus the position of Item in GLB_ParaMenu's Input list, so min 1 with items
    ''' A, B, C gives 3 for C. When no item matches, the count runs to the end and the result is
    ''' min_data plus the list length.
    ''' </summary>
    Private Function Get_GLB_user_dataFromCmbItem(ByVal IX As Integer, ByVal IY As Integer, ByVal Item As String) As Integer
        Dim loop1 As Short
        Dim Dat As Integer = GLB_ParaMenu(IX, IY).min_data

        For loop1 = LBound(GLB_ParaMenu(IX, IY).Input) To UBound(GLB_ParaMenu(IX, IY).Input)
            If GLB_ParaMenu(IX, IY).Input(loop1) = Item Then
                Exit For
            End If
            Dat += 1
        Next

        Return Dat
    End Function

    ''' <summary>
    ''' Up and Down move the selection to the value cell. Tab and Shift+Tab are handled per row, so
    ''' focus can leave the grid at its first or last row.
    ''' </summary>
    Private Sub dvgData_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dvgData_0.KeyDown, dvgData_1.KeyDown, dvgData_2.KeyDown
        Dim ax As Integer
        Dim Ya As Integer
        Ya = dvgDataIndex

        If StopFlg Then Exit Sub

        Select Case e.KeyCode

            Case System.Windows.Forms.Keys.Up
                SelectSet()
            Case System.Windows.Forms.Keys.Down
                SelectSet()
            Case System.Windows.Forms.Keys.Tab
                For ax = 0 To dvgData.RowCount - 1
                    If dvgData.Rows(ax).Selected Then
                        If e.Shift Then 'Unable to go to the previous Tab card with Key operation only
                            ' Shift+Tab on the first row moves focus to the previous control; on
                            ' any other row it selects the narrow dvgC cell of the row above.
                            If ax = 0 Then
                                SelectNextControl(Me.ActiveControl, False, True, True, True)
                            Else
                                dvgData.Rows(ax - 1).Cells("dvgC_" & Ya).Selected = True
                                Return
                            End If
                        Else
                            ' Tab on the last row moves focus to the next control, selects row 0
                            ' and recomputes GridPoolData for it the same way RowEnter does.
                            If ax = dvgData.RowCount - 1 Then
                                SelectNextControl(Me.ActiveControl, True, True, True, True)
                                dvgData.Rows(0).Selected = True

                                With dvgData.Rows(0)
                                    If .Cells("dvgCIndexNo_" & Ya).Value <> "" Then
                                        If IsNumeric(.Cells("dvgCScale_" & Ya).Value) Then
                                            GridPoolData = GetTruthValue(.Cells("dvgCValue_" & Ya).Value, .Cells("dvgCScale_" & Ya).Value)
                                        Else
                                            GridPoolData = Get_GLB_user_dataFromCmbItem(CInt(.Cells("dvgCAssortment_" & Ya).Value), CInt(.Cells("dvgCNo_" & Ya).Value), .Cells("dvgCValue_" & Ya).Value)
                                        End If
                                    Else
                                        GridPoolData = 0
                                    End If
                                End With

                            Else
                                ' A cell is visible only when its column is, so while the Max
                                ' column stays hidden, as GetGridData leaves it, this takes the
                                ' Exit For path and Tab is left to the grid.
                                If dvgData.Rows(ax + 1).Cells("dvgCMax_" & Ya).Visible = True Then
                                    dvgData.Rows(ax + 1).Cells("dvgCMax_" & Ya).Selected = True
                                    Return
                                Else
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next ax
        End Select
    End Sub

    Private Sub dvgData_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dvgData_0.KeyPress, dvgData_1.KeyPress, dvgData_2.KeyPress
        'Direct editing is not possible because of cell combination.
        Dim Ya As Integer = dvgDataIndex

        ' Keystrokes are swallowed unless the current cell is an editable value cell. An empty
        ' grid has no current cell, so it is tested first.
        If dvgData.Rows.Count = 0 Then
            e.Handled = True
        ElseIf dvgData.CurrentCell.ColumnIndex <> dvgData.Columns("dvgCValue_" & Ya).Index Then
            e.Handled = True
        ElseIf dvgData.CurrentCell.ReadOnly = True Then
            e.Handled = True
        Else
            Select Case e.KeyChar.ToString
                ' Digits and minus are appended to EditBuf up to 11 characters and Backspace
                ' removes the last one, with the cell showing EditBuf. Escape restores the stored
                ' value from GLB_user_data, scaled for spin rows.
                Case "0" To "9", "-"
                    If Len(EditBuf) < 11 Then
                        EditBuf = EditBuf & e.KeyChar.ToString
                    End If
                    dvgData.CurrentCell.Value = EditBuf

                Case Chr(Keys.Back)
                    If Len(EditBuf) > 0 Then
                        EditBuf = Strings.Left(EditBuf, Len(EditBuf) - 1)
                    End If
                    dvgData.CurrentCell.Value = EditBuf

                Case Chr(Keys.Escape)
                    If IsNumeric(dvgData.CurrentRow.Cells("dvgCScale_" & Ya).Value) Then
                        dvgData.CurrentCell.Value = GetScalingValue(GLB_user_data(dvgData.CurrentRow.Cells("dvgCAssortment_" & Ya).Value, dvgData.CurrentRow.Cells("dvgCNo_" & Ya).Value), dvgData.CurrentRow.Cells("dvgCScale_" & Ya).Value)
                    Else
                        dvgData.CurrentCell.Value = GLB_user_data(dvgData.CurrentRow.Cells("dvgCAssortment_" & Ya).Value, dvgData.CurrentRow.Cells("dvgCNo_" & Ya).Value)
                    End If

            End Select
        End If
    End Sub

    Private Sub dvgData_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dvgData_0.CellMouseClick, dvgData_1.CellMouseClick, dvgData_2.CellMouseClick
        ' Ignored during Load; otherwise a click moves the selection to the value cell of the
        ' selected row.
        If StopFlg Then Exit Sub

        SelectSet()
    End Sub

    Private Sub dvgData_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgData_0.RowEnter, dvgData_1.RowEnter, dvgData_2.RowEnter
        ' Recomputes GridPoolData from the selected row: the raw value for spin rows, list
        ' position plus min_data for combo rows, and 0 when IndexNo is blank. EditBuf is emptied
        ' so typing starts over.
        Dim Ya As Integer
        Ya = dvgDataIndex

        Dim ax As Integer
        For ax = 0 To dvgData.RowCount - 1
            With dvgData.Rows(ax)
                If .Selected Then
                    If .Cells("dvgCIndexNo_" & Ya).Value <> "" Then
                        If IsNumeric(.Cells("dvgCScale_" & Ya).Value) Then
                            GridPoolData = GetTruthValue(.Cells("dvgCValue_" & Ya).Value, .Cells("dvgCScale_" & Ya).Value)
                        Else
                            GridPoolData = Get_GLB_user_dataFromCmbItem(CInt(.Cells("dvgCAssortment_" & Ya).Value), CInt(.Cells("dvgCNo_" & Ya).Value), .Cells("dvgCValue_" & Ya).Value)
                        End If
                    Else
                        GridPoolData = 0
                    End If
                    Exit For
                End If
            End With
        Next
        EditBuf = ""
    End Sub

    Private Sub Tabstrip1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tabstrip1.SelectedIndexChanged
        ' Also called directly at the end of Load, and returns when no tab is selected. It refills
        ' the grid for the selected tab and enables its Auto and Update buttons only when the grid
        ' has rows. It then moves tab order and the front panel to that tab.
        If Tabstrip1.SelectedTab Is Nothing Then Exit Sub
        Call GetGridData()

        If dvgData.RowCount > 0 Then
            CmdAuto.Enabled = True
            CmdUpdate.Enabled = True
        Else
            CmdAuto.Enabled = False
            CmdUpdate.Enabled = False
        End If

        Call SetTabStop(Tabstrip1.SelectedIndex)
        Frame4(Tabstrip1.SelectedIndex).BringToFront()
    End Sub

    ''' <summary>
    ''' Only the grid and buttons of the given tab take part in tab order. Any index other than 1 or
    ''' 2 counts as the first tab.
    ''' </summary>
    Private Sub SetTabStop(ByVal Index As Integer)
        Select Case Index
            Case 1
                dvgData_0.TabStop = False
                dvgData_1.TabStop = True
                dvgData_2.TabStop = False

                CmdAuto_0.TabStop = False
                CmdAuto_1.TabStop = True
                CmdAuto_2.TabStop = False

                CmdUpdate_0.TabStop = False
                CmdUpdate_1.TabStop = True
                CmdUpdate_2.TabStop = False

            Case 2
                dvgData_0.TabStop = False
                dvgData_1.TabStop = False
                dvgData_2.TabStop = True

                CmdAuto_0.TabStop = False
                CmdAuto_1.TabStop = False
                CmdAuto_2.TabStop = True

                CmdUpdate_0.TabStop = False
                CmdUpdate_1.TabStop = False
                CmdUpdate_2.TabStop = True
            Case Else
                dvgData_0.TabStop = True
                dvgData_1.TabStop = False
                dvgData_2.TabStop = False

                CmdAuto_0.TabStop = True
                CmdAuto_1.TabStop = False
                CmdAuto_2.TabStop = False

                CmdUpdate_0.TabStop = True
                CmdUpdate_1.TabStop = False
                CmdUpdate_2.TabStop = False

        End Select
    End Sub

    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        ' Polls after an automatic adjustment. While COM_IsLock reports a lock, the timer re-arms
        ' itself every 3000 ms; once the lock clears, it sets the interval back to 500 ms for the
        ' next run. It then receives the parameters again, refreshes FrmPara when loaded, refills
        ' the grid and stores the rows in EEPROM through SendEep.
        Timer1.Enabled = False
        ' Pending window messages are handled before the checks below, which can include a close
        ' of this form.
        System.Windows.Forms.Application.DoEvents()

        If Panaterm.IsCloseGoing(Timer1) = False Then
            If ErrorClose = False Then

                'Cpu Reset's Time Consuming Response
                If COM_IsLock() Then
                    Timer1.Interval = 3000
                    Timer1.Enabled = True
                Else
                    Timer1.Interval = 500
                    MSDA_RecvUserPara(Paras_Aadj, True)
                    PMT_SetUserUse(Paras_Aadj, True)
                    If UTY_IsLoad("FrmPara") Then
                        FrmPara.UpdOnePara(rm.GetString("FrmAadj_Timer1_Tick_Value"))
                    End If

                    If Me.Visible = False Then Exit Sub
                    Call GetGridData()
                    SendEep()
                End If

            End If
        End If

    End Sub

    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        ' Suppresses tooltips of disabled controls. AssociatedWindow is read late-bound, and a
        ' window without an enabled member raises an exception that is ignored.
        Try
            If CObj(e.AssociatedWindow).enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ConnectError()
        ' Stops the auto-adjust poll, so Timer1_Tick no longer reloads or writes EEPROM.
        Timer1.Enabled = False
    End Sub

    Public Sub ConnectResume()
        ' Receives the parameter list again and refills the selected tab's grid, as Timer1_Tick
        ' does, but without the EEPROM writes.
        MSDA_RecvUserPara(Paras_Aadj, True)
        PMT_SetUserUse(Paras_Aadj, True)
        Call GetGridData()
    End Sub

    Public Sub ConnectEnd()
        Me.Close()
    End Sub

    Private ReadOnly Property dvgDataIndex() As Integer
        Get
            ' Every per-tab property below switches on this index. Any value other than 1 or 2,
            ' including -1 when no tab is selected, gives the first tab's control.
            Return Tabstrip1.SelectedIndex
        End Get
    End Property

    Private ReadOnly Property dvgData() As DataGridViewEx2
        Get
            ' The grid of the selected tab. The handlers shared by all three grids act through
            ' this property, not through their sender.
            Select Case dvgDataIndex
                Case 1
                    Return dvgData_1
                Case 2
                    Return dvgData_2
                Case Else
                    Return dvgData_0
            End Select
        End Get
    End Property

    Private ReadOnly Property dvgCAssortment() As System.Windows.Forms.DataGridViewTextBoxColumn
        Get
            Select Case dvgDataIndex
                Case 1
                    Return dvgCAssortment_1
                Case 2
                    Return dvgCAssortment_2
                Case Else
                    Return dvgCAssortment_0
            End Select
        End Get
    End Property

    Private ReadOnly Property dvgCNo() As System.Windows.Forms.DataGridViewTextBoxColumn
        Get
            Select Case dvgDataIndex
                Case 1
                    Return dvgCNo_1
                Case 2
                    Return dvgCNo_2
                Case Else
                    Return dvgCNo_0
            End Select
        End Get
    End Property

    Private ReadOnly Property dvgCName() As System.Windows.Forms.DataGridViewTextBoxColumn
        Get
            Select Case dvgDataIndex
                Case 1
                    Return dvgCName_1
                Case 2
                    Return dvgCName_2
                Case Else
                    Return dvgCName_0
            End Select
        End Get
    End Property

    Private ReadOnly Property dvgCMin_Max() As System.Windows.Forms.DataGridViewTextBoxColumn
        Get
            Select Case dvgDataIndex
                Case 1
                    Return dvgCMin_Max_1
                Case 2
                    Return dvgCMin_Max_2
                Case Else
                    Return dvgCMin_Max_0
            End Select
        End Get
    End Property

    Private ReadOnly Property dvgCMin() As System.Windows.Forms.DataGridViewTextBoxColumn
        Get
            Select Case dvgDataIndex
                Case 1
                    Return dvgCMin_1
                Case 2
                    Return dvgCMin_2
                Case Else
                    Return dvgCMin_0
            End Select
        End Get
    End Property

    Private ReadOnly Property dvgCMax() As System.Windows.Forms.DataGridViewTextBoxColumn
        Get
            Select Case dvgDataIndex
                Case 1
                    Return dvgCMax_1
                Case 2
                    Return dvgCMax_2
                Case Else
                    Return dvgCMax_0
            End Select
        End Get
    End Property

    Private ReadOnly Property dvgC() As System.Windows.Forms.DataGridViewTextBoxColumn
        Get
            Select Case dvgDataIndex
                Case 1
                    Return dvgC_1
                Case 2
                    Return dvgC_2
                Case Else
                    Return dvgC_0
            End Select
        End Get
    End Property

    Private ReadOnly Property dvgCIndexNo() As System.Windows.Forms.DataGridViewTextBoxColumn
        Get
            Select Case dvgDataIndex
                Case 1
                    Return dvgCIndexNo_1
                Case 2
                    Return dvgCIndexNo_2
                Case Else
                    Return dvgCIndexNo_0
            End Select
        End Get
    End Property

    Private ReadOnly Property dvgCKigou() As System.Windows.Forms.DataGridViewTextBoxColumn
        Get
            Select Case dvgDataIndex
                Case 1
                    Return dvgCKigou_1
                Case 2
                    Return dvgCKigou_2
                Case Else
                    Return dvgCKigou_0
            End Select
        End Get
    End Property

    Private ReadOnly Property dvgCUnit() As System.Windows.Forms.DataGridViewTextBoxColumn
        Get
            Select Case dvgDataIndex
                Case 1
                    Return dvgCUnit_1
                Case 2
                    Return dvgCUnit_2
                Case Else
                    Return dvgCUnit_0
            End Select
        End Get
    End Property

    Private ReadOnly Property dvgCValue() As System.Windows.Forms.DataGridViewTextBoxColumn
        Get
            Select Case dvgDataIndex
                Case 1
                    Return dvgCValue_1
                Case 2
                    Return dvgCValue_2
                Case Else
                    Return dvgCValue_0
            End Select
        End Get
    End Property

    Private ReadOnly Property CmdAuto() As System.Windows.Forms.Button
        Get
            Select Case dvgDataIndex
                Case 1
                    Return CmdAuto_1
                Case 2
                    Return CmdAuto_2
                Case Else
                    Return CmdAuto_0
            End Select
        End Get
    End Property

    Private ReadOnly Property CmdUpdate() As System.Windows.Forms.Button
        Get
            Select Case dvgDataIndex
                Case 1
                    Return CmdUpdate_1
                Case 2
                    Return CmdUpdate_2
                Case Else
                    Return CmdUpdate_0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Parameter list for this form, one entry per GLB_AnalogInputAdjustment row. It is filled in
    ''' Load and passed to MSDA_RecvUserPara and PMT_SetUserUse on each reload.
    ''' </summary>
    Private Paras_Aadj() As Para
End Class
End Namespace
