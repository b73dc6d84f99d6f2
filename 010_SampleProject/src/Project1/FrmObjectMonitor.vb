' Shows every object in GLB_GP_Para in a grid, filtered either by a tree built from GLB_OBJ_Tree
' or by a user-ticked extraction list, and lets the user edit values and move them between the
' connected device, files, defaults and EEPROM. Load builds the tree, evaluates the communication
' phase, fills the grid and restores the saved extraction ticks. After any operation changes the
' data source, one-shot timers redraw the grid and show warnings. Edits go from the grid's editing
' control through CellEndEdit or the update button into SendOne and CngPmtVal, which clamp, send
' and read back one value. Methods share fOnline and fComPhase (which gate buttons and edit
' rights), StopFlg (which suppresses handlers during programmatic changes), checksNum and the
' global sync flags GLB_ParaSync and GLB_ParaSyncSys.
Namespace Project1
Friend Class FrmObjectMonitor
    Inherits System.Windows.Forms.Form
#Region "メンバー変数"
    ''' <summary>
    ''' Column positions inside each GLB_PDS entry: stWord (0) is the bit-pattern text that
    ''' SetPdsCondition matches against, and pdsState (1) is the description shown when it matches.
    ''' </summary>
    Private Enum PdsSet
        stWord     'PLSステータスの全角文字
        pdsState   'PLSステータス文字説明
    End Enum
    ''' <summary>
    ''' The text box the grid uses while a value cell is edited. EditingControlShowing sets it and
    ''' attaches the key handlers; CellEndEdit detaches them and clears it. It is therefore
    ''' non-Nothing only during a value-cell edit of a non-VS row.
    ''' </summary>
    Private m_EditingControl As DataGridViewTextBoxEditingControl
    ''' <summary>
    ''' Count of ticked extraction boxes. CellClick and SetExtractionObj("Read") raise it, CellClick
    ''' lowers it, and DispObjectList resets it to 0 because rebuilt rows start unticked. A count of
    ''' 0 makes read and send on the Extraction node stop with a message.
    ''' </summary>
    Private checksNum As Integer = 0                         '選択メニュー数
    ''' <summary>
    ''' Latest value text of the row whose main index is 6041h, captured by the display methods.
    ''' "-", or any text that does not parse as an integer, makes SetPdsCondition show "-".
    ''' </summary>
    Private pdsStr As String = "-"
    ''' <summary>
    ''' Fixed width and height that the constructor applies to the form.
    ''' </summary>
    Private Enum Form_Size
        Width = 930
        Height = 575
    End Enum
    ''' <summary>
    ''' INI section name that ObjectCsvSave_Click passes to FIL_SaveObjList.
    ''' </summary>
    Private Const m_ObjMoniIndex As String = "ObjectMonitor"   'INIファイルセクション
    Private frmName As String                              'フォームの名称
    ''' <summary>
    ''' Set from PTM at Load and cleared by ConnectEnd. It decides whether SetEsmCondition queries
    ''' the device and which controls BtnEnabledChange and SwitchingFormEnabled enable.
    ''' </summary>
    Private fOnline As Boolean                             'オンライン(通信中?)
    ''' <summary>
    ''' Result of the last SetEsmCondition call. It is True when read, write and compare are allowed
    ''' in the current phase, and it is always True offline. It decides whether value cells are
    ''' editable and gates send, EEPROM write and home set.
    ''' </summary>
    Private fComPhase As Boolean                           '通信フェーズが設定通り
    ''' <summary>
    ''' Phase value that SetEsmCondition(True) uses during Load instead of querying the device. It
    ''' is public, and this form only reads it.
    ''' </summary>
    Public initComPhase As Integer = 0                   'INIT時通信フェーズ
    ''' <summary>
    ''' Held while the code itself changes the grid or tree. While it is set, CellEditStart,
    ''' CellLeave, CellMouseClick, KeyDown and AfterSelect return at once. It also stops
    ''' ReadFromChange from starting TimReDisp, which matters during Load.
    ''' </summary>
    Private StopFlg As Boolean                             'イベント中断
    Private Const m_AllText As String = "All object"       '全オブジェクト用表示
    Private Const m_ExtText As String = "Extraction"       '抽出リスト用表示
    ''' <summary>
    ''' True when GLB_OBJ_Tree was empty and the All object node was added instead. SetObjVisible
    ''' then shows every row for that node.
    ''' </summary>
    Private NoTree As Boolean                              'ツリーなし
    Private NodeFlg As Boolean = False                     'ノード変更の操作中
    Private Const ESM_INIT = 2                             '通信フェーズ「INIT」用ESM値
    Private Const m_InitText = "INIT"                      'INIT表示
    Private Const m_OtherInitText = "other than INIT"      '他通信フェーズ表示
    ''' <summary>
    ''' Bare digits of the cell being edited, stored by CellEditStart after the b or h suffix is
    ''' removed. Escape restores this text, and a non-empty value tells CellEndEdit that an edit
    ''' must be sent. It is cleared after sending or cancelling.
    ''' </summary>
    Private EditBuf As String                              '編集中の値を保持
    ''' <summary>
    ''' Grid row index last handled by CngPmtVal. While it is 0 or more, TimReDisp_Tick refreshes
    ''' only that row; DispObjectOne then resets it to -1.
    ''' </summary>
    Private SendObjOne As Integer                          '1オブジェクトのみ送信時のINDEX
#End Region
#Region "プロパティー"
    Private ReadOnly Property m_UserExtractionFile() As String
        Get
            If GLB_SeriesMei = "MINAS-A5" Then
                m_UserExtractionFile = UTY_AppDataFullPath("ini\user.ods5")
            Else
                m_UserExtractionFile = UTY_AppDataFullPath("ini\def\" & GLB_SeriesMei & "\user.ods5")
            End If
            Return m_UserExtractionFile
        End Get
    End Property

#End Region

    '========================================================================================
    '機能　：利用可能なデータ（オブジェクト）の一覧を表示する
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'フォームが表示されないため追加
        Me.MdiParent = Panaterm
        Panaterm.Show()
        'フォームサイズ指定
        Me.Width = Form_Size.Width
        Me.Height = Form_Size.Height

        'SpritContainerの設定
        Me.SplitContainer2.IsSplitterFixed = False
        ' Minimum pane sizes of 100 and 500 and a splitter at 122 keep the tree and grid usable.
        ' btnTreeView_Click restores these same values when the tree is shown again.
        Me.SplitContainer2.Panel1MinSize = 100
        Me.SplitContainer2.Panel2MinSize = 500
        Me.SplitContainer2.SplitterDistance = 122

        ' The caption at construction time is kept in frmName. ReadFromChange always rebuilds the
        ' title from it plus the source name, so the title does not grow with each change.
        frmName = Text   '言語チェンジに便利な用に追加
        NoTree = False
    End Sub


    Private Sub FrmObjectMonitor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load runs with StopFlg set and the menus and controls locked, so no handler reacts to
        ' the setup. The order of steps matters: DispObjectList needs the base index from
        ' SetTSCmbBox and fComPhase from SetEsmCondition, and extraction ticks can only be
        ' restored after the rows exist.
        StopFlg = True
        Panaterm.MainMenu1.Enabled = False
        Panaterm.ToolStrip1.Enabled = False
        SwitchingFormEnabled(False)

        txtPdsDisp.ReadOnly = True
        txtPdsDisp.BackColor = Color.White
        txtPdsDisp.ForeColor = Color.Black
        txtEsmDisp.ReadOnly = True
        txtEsmDisp.BackColor = Color.White
        txtEsmDisp.ForeColor = Color.Black

        'ホームポジションがある場合、セット
        If GLB_OBJ_HomeOffsetCount > 2 Then
            ' The home-set button needs more than two home offset entries, because
            ' CalcHomeOffsetValue reads GLB_OBJ_HomeOffset(0), (1) and (2). With 2 or fewer
            ' entries, the button and its separator are hidden.
            ToolStripSeparator2.Visible = True
            HomeSet.Visible = True
        Else
            ToolStripSeparator2.Visible = False
            HomeSet.Visible = False
        End If

        'フォーム位置を左上にする
        Me.StartPosition = FormStartPosition.Manual
        Me.Location = New Point(0, 0)
        Me.Icon = CType(rm.GetObject("IcoWELVAREX"), System.Drawing.Icon)

        'Toolbar初期化処理
        Me.Read.Image = ImageList1.Images(1)
        Me.Write.Image = ImageList1.Images(1)
        Me.Comment.Image = ImageList1.Images(10)
        Me.Recv.Image = ImageList1.Images(5)
        Me.Send.Image = ImageList1.Images(0)
        Me.Print.Image = ImageList1.Images(4)
        Me.tbExit.Image = ImageList1.Images(8)
        Me.EEP.Image = ImageList1.Images(11)
        Me.ScreenCap.Image = ImageList1.Images(12)
        Me.Parallel.Image = ImageList1.Images(13)

        'Helpファイルを指定する(Netの場合)
        Dim helpFile As String
        ' The help file name is the language prefix from the resources plus ObjectEditor.pdf,
        ' under the help folder. When the file is missing, help is switched off for the form
        ' rather than pointing at an absent file.
        helpFile = UTY_AppFullPath("help\" & rm.GetString("defFileLanguage") & "ObjectEditor.pdf")

        If System.IO.File.Exists(helpFile) Then
            '指定したHelpファイルを表示する
            Me.HelpProvider1.HelpNamespace = helpFile
            Me.HelpProvider1.SetShowHelp(Me, True)
        Else
            Me.HelpProvider1.HelpNamespace = ""
            Me.HelpProvider1.SetShowHelp(Me, False)
        End If

        SetTSCmbBox()               'Dec,Hex,Bin用コンボボックスセット

        ' The tree is built before DispObjectList creates any rows, so the SetObjVisible call
        ' inside InitObjectTreeView stops at its empty-grid check. Because StopFlg is held, the
        ' resulting selection change is also ignored by AfterSelect.
        InitObjectTreeView()        'オブジェクトツリー編集

        ' Online state is taken once, from PTM: any nonzero value means communicating.
        If PTM <> 0 Then
            fOnline = True
        Else
            fOnline = False        '通信していない場合
        End If
        ' Passing True makes SetEsmCondition use initComPhase instead of a device query. fComPhase
        ' must be set before DispObjectList decides which value cells are editable.
        SetEsmCondition(True)
        ' Sets the title only. StopFlg is still set, so no redisplay timer is started; Load draws
        ' the grid itself below.
        ReadFromChange()                                    'FormTitle変更
        ' -1 means no single pending row, so the first TimReDisp tick does a full refresh.
        SendObjOne = -1
        InitDataGridView()          'DataGridView初期化

        DispObjectList()            'オブジェクトリスト表示
        '初期化処理ここまで

        '抽出リスト処理
        Dim UserMutex As New Threading.Mutex(False, Application.ProductName & "USerODS")
        Dim userOwned As Boolean = False
        Try
            userOwned = UserMutex.WaitOne(1000, False)
            If userOwned Then
                Dim userExt As String = m_UserExtractionFile
                If My.Computer.FileSystem.FileExists(userExt) Then
                    If DefFil.FIL_LoadExtraction(userExt) Then
                        ' Read mode ticks the rows listed in the loaded extraction list and adds
                        ' them to checksNum.
                        SetExtractionObj("Read")
                    End If
                End If
            End If
        Finally
            If userOwned Then UserMutex.ReleaseMutex()
            UserMutex.Close()
        End Try
        TimScrCap.Enabled = False
        SwitchingFormEnabled(True)
        ' StopFlg is cleared only after everything is built, so user events from now on are
        ' handled normally.
        StopFlg = False

        Panaterm.MainMenu1.Enabled = True
        Panaterm.ToolStrip1.Enabled = True
        ' The screen-capture and print menu items are disposed. Screen capture stays reachable
        ' through the ScreenCap toolbar button, which enables TimScrCap.
        MenuScreen.Dispose()
        MnuInSatu.Dispose()
    End Sub


    '========================================================================================
    '機能　：Dec/Hex/Bin表示切替用コンボボックス設定
    '引数　：
    '戻り値：なし
    '========================================================================================
    Private Sub SetTSCmbBox()
        ' The item order fixes the index meaning used throughout the form: 0 is Bin, 1 is Dec, 2
        ' is Hex. DNtoHN, MakeRangeText, SendOne, CellEditStart, CellEndEdit and the key filter
        ' all switch on these indices. Hex (2) is the initial display.
        Me.TSCmbExchg.Items.Add("Bin")
        Me.TSCmbExchg.Items.Add("Dec")
        Me.TSCmbExchg.Items.Add("Hex")
        Me.TSCmbExchg.SelectedIndex = 2
    End Sub


    '========================================================================================
    '機能　：DataGridViewの初期設定
    '引数　：
    '戻り値：なし
    '========================================================================================
    Private Sub InitDataGridView()
        ' Inserting the check box at position 0 shifts the designer columns right. Every Cells(0)
        ' and dvgData(0, row) reference in this form therefore means this extraction check box.
        Dim check As New DataGridViewCheckBoxColumn
        dvgData.Columns.Insert(0, check)
        dvgData.Columns(0).Width = 22
        dvgData.Columns(0).MinimumWidth = 22

        ' Header selection colours are set equal to the normal ones, so clicking a header does not
        ' change its look.
        Dim BackColorStyle As New DataGridViewCellStyle
        BackColorStyle.BackColor = SystemColors.Control
        BackColorStyle.ForeColor = SystemColors.ControlText
        BackColorStyle.SelectionBackColor = SystemColors.Control
        BackColorStyle.SelectionForeColor = SystemColors.ControlText
        dvgData.ColumnHeadersDefaultCellStyle = BackColorStyle

        Dim NumStyle As New DataGridViewCellStyle
        Dim StringStyle As New DataGridViewCellStyle
        NumStyle.Alignment = DataGridViewContentAlignment.MiddleRight   'xls用出力データ(CSVFIL)との数値並びを合わせるため右寄せ
        NumStyle.ForeColor = Color.Black
        NumStyle.BackColor = Color.White
        StringStyle.Alignment = DataGridViewContentAlignment.MiddleLeft 'xls用出力データ(CSVFIL)との数値並びを合わせるため左寄せ
        StringStyle.ForeColor = Color.Black
        StringStyle.BackColor = Color.White

        '数値項目は右寄せ
        Me.dvgCMain.DefaultCellStyle = NumStyle
        Me.dvgCSub.DefaultCellStyle = NumStyle
        '文字項目は左寄せ
        Me.dvgCParaItem.DefaultCellStyle = StringStyle
        Me.dvgCName.DefaultCellStyle = StringStyle
        ' The value column uses the right-aligned numeric style, even for rows that show VS text.
        Me.dvgCValue.DefaultCellStyle = NumStyle
        Me.dvgCType.DefaultCellStyle = StringStyle
        Me.dvgCAttrib.DefaultCellStyle = StringStyle
        Me.dvgCUnit.DefaultCellStyle = StringStyle
    End Sub


    '========================================================================================
    '機能　：オブジェクトTreeView編集
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Private Sub InitObjectTreeView()
        Dim lR As Integer
        Dim tNodesTitle As Integer
        Dim tNodesParent As Integer
        Dim tNodesLine As Integer
        Dim tNodes As New TreeNode
        Dim tNodesChild As New TreeNode

        ' Builds up to three levels from the GLB_OBJ_Tree rows, in order. An N row with only Node1
        ' adds a top node; with Node2 it adds a child under the latest top node; with Node3 it
        ' adds a grandchild under the latest child. tNodesParent and tNodesLine hold the index of
        ' the latest top node and of its latest child; a new top node resets tNodesLine to -1.
        trvObject.Nodes.Clear()
        tNodesTitle = -1
        tNodesParent = -1
        tNodesLine = -1
        For lR = 0 To GLB_OBJ_Tree.Count - 1
            Select Case GLB_OBJ_Tree.Item(lR).Mode
                Case "T"
                    tNodesTitle = tNodesTitle + 1
                Case "N"
                    If Trim(GLB_OBJ_Tree.Item(lR).Node1) <> "" And Trim(GLB_OBJ_Tree.Item(lR).Node2) = "" And Trim(GLB_OBJ_Tree.Item(lR).Node3) = "" Then
                        trvObject.Nodes.Add(GLB_OBJ_Tree.Item(lR).Node1)
                        tNodesParent = tNodesParent + 1
                        tNodesLine = -1
                    ElseIf Trim(GLB_OBJ_Tree.Item(lR).Node2) <> "" And Trim(GLB_OBJ_Tree.Item(lR).Node3) = "" Then
                        ' A Node2 row that arrives before any top node first creates one, from its
                        ' own Node1 or as a NoData placeholder when Node1 is blank, so the child
                        ' has a parent.
                        If tNodesParent = -1 Then
                            If Trim(GLB_OBJ_Tree.Item(lR).Node1) <> "" Then
                                trvObject.Nodes.Add(GLB_OBJ_Tree.Item(lR).Node1)
                            Else
                                trvObject.Nodes.Add("NoData")
                            End If
                            tNodesParent = tNodesParent + 1
                        End If
                        tNodes = trvObject.Nodes.Item(tNodesParent)
                        tNodes.Nodes.Add(GLB_OBJ_Tree.Item(lR).Node2)
                        tNodesLine = tNodesLine + 1
                    ElseIf Trim(GLB_OBJ_Tree.Item(lR).Node3) <> "" Then
                        ' A Node3 row with no child yet under the current top node first creates
                        ' that child, from Node2 or as NoData. Example: rows N(A,,) then N(,,x)
                        ' add top node A, then child NoData under A, then x under NoData.
                        If tNodesLine = -1 Then
                            tNodes = trvObject.Nodes.Item(tNodesParent)
                            If Trim(GLB_OBJ_Tree.Item(lR).Node2) <> "" Then
                                tNodes.Nodes.Add(GLB_OBJ_Tree.Item(lR).Node2)
                            Else
                                tNodes.Nodes.Add("NoData")
                            End If
                            tNodesLine = tNodesLine + 1
                        End If
                        ' When tNodesLine is already set, tNodes still refers to the top node
                        ' taken by an earlier Node2 or Node3 row of the same parent.
                        tNodes.Nodes(tNodesLine).Nodes.Add(GLB_OBJ_Tree.Item(lR).Node3)
                    End If
                Case "D"
                    'データ無し
                Case Else
                    'ここに来てしまう場合には、バグなので作りなおし
            End Select
        Next lR

        ' With no tree rows at all, a single All object node is added and NoTree is set, so
        ' SetObjVisible shows every row for it.
        If GLB_OBJ_Tree.Count - 1 < 0 Then
            'ツリーデータ無し（全オブジェクト表示のみ出来るようにした）
            trvObject.Nodes.Add(m_AllText)
            tNodesParent = tNodesParent + 1
            NoTree = True
        End If
        '抽出リスト用のTreeView
        trvObject.Nodes.Add(m_ExtText)
        ' The Extraction node is appended last whether or not tree data existed. Read, send and
        ' display code compare the selected node's text with m_ExtText to switch to
        ' ticked-rows-only behaviour.
        tNodesParent = tNodesParent + 1

        trvObject.ExpandAll()
        ' With HideSelection off, the selected node stays highlighted while focus is in the grid.
        trvObject.HideSelection = False
        If tNodesParent >= 0 Then
            trvObject.SelectedNode = trvObject.Nodes.Item(0)
            SetObjVisible()
        End If

    End Sub

    Private Sub SetPdsCondition()
        Dim DispStr As String = txtPdsDisp.Text
        Dim iPDS As Integer = 0
        ' Shows the description of the first GLB_PDS pattern that the current 6041h value matches.
        ' pdsStr is parsed as a decimal integer. If parsing fails, if there are no patterns, or if
        ' the value is "-", the display shows "-".
        If Not Integer.TryParse(pdsStr, iPDS) Then
            txtPdsDisp.Text = "-"
            Exit Sub
        End If
        If GLB_PDS.Count = 0 Or pdsStr = "-" Then
            txtPdsDisp.Text = "-"
            Exit Sub
        End If

        Dim iR As Integer
        Dim iC As Integer
        Dim iT As Integer
        Dim tmpPDS As String
        Dim tmpPDSBin As String
        Dim tmpMaskBin As String
        Dim iP As UInt32
        Dim iI As UInt32
        Dim blIsDef As Boolean = False

        For iR = 0 To GLB_PDS.Count - 1
            tmpMaskBin = ""
            tmpPDSBin = ""
            ' Each pattern is read with spaces removed. Every digit position gives mask bit 1 and
            ' pattern bit 0 for '0' or 1 for any other digit; every non-digit gives 0 in both.
            ' Example: "1x0" gives mask 101 (5) and pattern 100 (4). A value of 6 (110) And 5 = 4
            ' matches; a value of 7 gives 5 and does not match.
            tmpPDS = GLB_PDS(iR)(PdsSet.stWord).Replace(" ", "")
            For iC = 0 To tmpPDS.Length - 1
                If Integer.TryParse(tmpPDS.Substring(iC, 1), iT) Then
                    tmpMaskBin = tmpMaskBin & "1"
                    tmpPDSBin = tmpPDSBin & IIf((CDbl(tmpPDS.Substring(iC, 1)) = 0), "0", "1")
                Else
                    tmpMaskBin = tmpMaskBin & "0"
                    tmpPDSBin = tmpPDSBin & "0"
                End If
            Next iC
            ' The leftmost pattern character becomes the highest bit. Both binary strings are
            ' converted as 16-bit values before the masked comparison.
            iP = CUInt(iPDS And System.Convert.ToUInt16(tmpMaskBin, 2))
            iI = Convert.ToUInt16(tmpPDSBin, 2)
            If iP = iI Then
                DispStr = GLB_PDS(iR)(PdsSet.pdsState)
                blIsDef = True
                Exit For
            End If
        Next iR
        ' No pattern matched, so the fixed text "Not defined" replaces whatever was shown.
        If blIsDef = False Then DispStr = "Not defined"
        txtPdsDisp.Text = DispStr
    End Sub

    '========================================================================================
    '機能　：ステータスフェーズに応じて读取・写入・比较が可能かどうかを設定する
    '引数　：なし
    '戻り値：可能：true　不可：false
    '========================================================================================
    Private Function SetEsmCondition(Optional ByVal fLoad As Boolean = False) As Boolean
        ' Decides from the communication phase whether read, write and compare are allowed, stores
        ' the result in fComPhase and shows the phase text. Offline always gives True with text
        ' "-". Online, the phase comes from initComPhase when fLoad is True and otherwise from
        ' MSDA_RecvRTEXCmdData. A failed or throwing query leaves the result False.
        SetEsmCondition = False
        Dim EsmText As String = "-"    '表示する内容
        Dim ConEsm As Boolean = False   '読込・書込・比較が可能可能かを示すフラグ
        Dim rtnEsm As Integer = 0      '通信フェイズ値を格納する
        Dim lR As Integer

        Try
            If fOnline = False Then 'オンラインではない時
                ConEsm = True
                'フォーム表示時はオフラインでも取得したPhase値を利用する
                GoTo PhaseChk
            End If
            If fLoad = True Then
                rtnEsm = initComPhase
            ElseIf MSDA_RecvRTEXCmdData(rtnEsm) = False Then
                'Phase値読込みFalseだった場合は処理から抜ける
                GoTo PhaseChk
            End If

            ' With no GLB_ESM table, only phase value 2 (ESM_INIT) is allowed, shown as INIT; any
            ' other value shows "other than INIT" and is refused. With a table, the first entry
            ' whose Phase equals the value supplies the text and the permission. A value missing
            ' from the table keeps "-" and False.
            If GLB_ESM_Count - 1 < 0 Then
                If rtnEsm = ESM_INIT Then
                    'INITのみGLB_ESM未定義なのでここでテキストを表示
                    EsmText = m_InitText
                    ConEsm = True
                Else
                    EsmText = m_OtherInitText
                End If
            Else
                For lR = 0 To GLB_ESM_Count - 1
                    If rtnEsm = GLB_ESM(lR).Phase Then
                        EsmText = GLB_ESM(lR).Text
                        ConEsm = GLB_ESM(lR).Contact
                        Exit For
                    End If
                Next lR
            End If
' The jump target lies inside the Try, so the early exits still pass through Finally. Finally
' always copies ConEsm into fComPhase and shows EsmText, even when an exception was swallowed.
PhaseChk:
        Catch ex As Exception
            'Phase取得ができなかった場合は処理をぬける
        Finally
            fComPhase = ConEsm
            txtEsmDisp.Text = EsmText
        End Try
        'フェイズや通信状態に応じた可変ボタン制御
        BtnEnabledChange()
        ' Returns fComPhase after BtnEnabledChange has applied it to the controls.
        SetEsmCondition = fComPhase
    End Function

    '========================================================================================
    '機能　：AMP -> PC  への読込を行う
    '引数　：なし
    '戻り値：True-成功、False-失敗
    '========================================================================================
    Private Function GPPrmRecve() As Boolean
        ' Reads values from the device into the global object data. Normally every object is read
        ' through MSD_RecvGPPara; on the Extraction node only ticked rows, plus the 6041h row, are
        ' read through GPPrmRecveSelect. On success the source becomes the device, and
        ' ReadFromChange schedules a redisplay. Finally always unlocks the form and queries the
        ' phase again.
        Dim RtnCode As Boolean = False

        SwitchingFormEnabled(False)
        Try
            RtnCode = False
            Dim blPrmRtn As Boolean = False
            ' MSD_check must pass before any transfer. On failure a message is shown and False is
            ' returned; the Finally still unlocks the form and re-evaluates the phase.
            If MSD_check(True, rm.GetString("ParameterReception").ToString) = False Then
                MsgBox(rm.GetString("FrmPara_FrmPara_MnuPrmZyuShin_Click_interrupted").ToString, , rm.GetString("ParameterReception").ToString)

                SwitchingFormEnabled(True)
                Exit Function
            End If

            If Me.trvObject.SelectedNode.Text <> m_ExtText Then
                blPrmRtn = MSD_RecvGPPara()
            Else
                ' On the Extraction node with nothing ticked there is nothing to read, so the user
                ' is told and the row filter is reapplied.
                If checksNum > 0 Then
                    blPrmRtn = GPPrmRecveSelect()
                Else
                    MsgBox(rm.GetString("FrmObjectMonitor_NoExtraction_Error_Msg"), 0 + 0, rm.GetString("ObjectReception").ToString)
                    SetObjVisible()
                    blPrmRtn = False
                End If
            End If
            If blPrmRtn = True Then
                RtnCode = True
                ' SetObjectStatus(toAmp) sets both sync flags True, except when the form is
                ' visible with the Extraction node selected, since then only part of the data was
                ' read.
                SetObjectStatus(ObjSet.toAmp)

                ReadFromChange()    'form　Title変更
            End If
        Catch ex As Exception
            MsgBox(rm.GetString("ObjectDataFailed").ToString, 0 + 0, rm.GetString("ObjectReception").ToString)
            ' Any exception during the read resets every object value to "-", so no partly read
            ' value is shown as current.
            For lR As Integer = 0 To GLB_GP_ParaCount - 1
                'サーボパックがAMPの場合、最初に「読込」するとGLB_GP_Para[].Valueに"-"が
                'セットされ、[読込]すると文字列型へのセットができないとエラーが発生するため追加
                'もしくはM3データだった場合に発生
                GLB_GP_Para(lR).Value = "-"
            Next
        Finally
            SwitchingFormEnabled(True)
            SetEsmCondition()                               'ESM値取得および通信実行可否の設定
        End Try
        Return RtnCode
    End Function

    '========================================================================================
    '機能　：抽出リストのみの読込
    '引数　：なし
    '戻り値：True-成功　False-失敗
    '========================================================================================
    Private Function GPPrmRecveSelect() As Boolean
        Dim RtnCode As Boolean = False
        Dim idx As Integer = 0

        ' The collected indices are grid row indices. These equal GLB_GP_Para indices because
        ' DispObjectList creates one row per entry, in order.
        Dim PGPGP As New List(Of Integer)
        '配列要素数分チェックを確認し、チェックが付いている場合該当オブジェクトを送信用配列に入れる
        For idx = 0 To GLB_GP_ParaCount - 1
            ' The 6041h row is added even when unticked, so SetPdsCondition has a fresh value
            ' after an extraction read.
            If dvgData.Rows(idx).Cells(0).Value = True Then
                PGPGP.Add(idx)
            Else
                '標準状態で表示されないがうっかり抽出に設定してしまう場合があるので必須と判断
                If dvgData.Rows(idx).Cells("dvgCMain").Value = "6041h" Then PGPGP.Add(idx)
            End If
        Next
        If MSDA_RecvGPParaSelect(PGPGP) = True Then
            RtnCode = True
        End If
        Return RtnCode
    End Function

    '========================================================================================
    '機能　：オブジェクトコメントをCSVファイルに保存する
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Private Sub ObjectCsvSave_Click()
        Dim FileName As String
        Dim dotPos As Integer
        Dim dpFile As String
        Dim RtnCode As Boolean
        Dim outList(1) As String

        ' com.ComResume is cleared before the file dialog and checked after it and again after
        ' FIL_SaveYame. If it became True in between, communication resumed meanwhile: the save is
        ' abandoned with a Wi-Fi or a general message, depending on GLB_CommType.
        com.ComResume = False
        'ファイル選択
        FileName = FIL_SelectFile("obj", "write", F_FILTER_OBJ)           ' In         書込みファイル名取得

        If FileName <> "" Then
            '通信フェーズ確認
            If com.ComResume = True Then
                If GLB_CommType = EnumCommType.usewifi Then
                    MsgBox(rm.GetString("CommunicationResumeError_Wifi"), , Nothing)
                Else
                    MsgBox(rm.GetString("CommunicationResumeError"), , Nothing)
                End If
                Exit Sub
            End If
            com.ComResume = False
            '書込み
            RtnCode = FIL_SaveYame(FileName)                                 ' In         保留データ書込み
            If RtnCode = False Then
                '通信フェーズ確認
                If com.ComResume = True Then
                    If GLB_CommType = EnumCommType.usewifi Then
                        MsgBox(rm.GetString("CommunicationResumeError_Wifi"), , Nothing)
                    Else
                        MsgBox(rm.GetString("CommunicationResumeError"), , Nothing)
                    End If
                    Exit Sub
                End If
                ' outList(0) is the file name after the last backslash; for example, dir\a.obj
                ' gives a.obj. outList(1) is a comma-joined line of six grid column headers. Both
                ' are passed with GLB_GP_Para to FIL_SaveObjList.
                dotPos = FileName.LastIndexOf("\")
                dpFile = FileName.Substring(dotPos + 1)
                outList(0) = dpFile
                outList(1) = dvgData.Columns("dvgCMain").HeaderText + "," + dvgData.Columns("dvgCSub").HeaderText + "," + dvgData.Columns("dvgCName").HeaderText + "," + dvgData.Columns("dvgCValue").HeaderText + "," + dvgData.Columns("dvgCAssort").HeaderText + "," + dvgData.Columns("dvgCNo").HeaderText
                ' The object list is written only if the named mutex is obtained within 1000 ms.
                ' Otherwise nothing is written and no message is shown.
                Dim EmlMutex As New Threading.Mutex(False, Application.ProductName & "USerPRC")
                Dim emlOwned As Boolean = False
                Try
                    emlOwned = EmlMutex.WaitOne(1000, False)
                    If emlOwned Then
                        ' When the EncordName resource is not UTF-16, the UI culture is switched
                        ' to en-US for the save and then set back to the shared culture value.
                        ' With UTF-16, the current culture is kept.
                        If rm.GetString("EncordName").ToString <> "UTF-16" Then
                            Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US", False)
                            FIL_SaveObjList(FileName, m_ObjMoniIndex, outList, GLB_GP_Para, 4)            ' Out/In      オブジェクト保存
                            Threading.Thread.CurrentThread.CurrentUICulture = culture
                        Else
                            FIL_SaveObjList(FileName, m_ObjMoniIndex, outList, GLB_GP_Para, 4)            ' Out/In      オブジェクト保存
                        End If
                    End If
                Finally
                    If emlOwned Then EmlMutex.ReleaseMutex()
                    EmlMutex.Close()
                End Try
            End If
        End If
    End Sub

    '========================================================================================
    '機能　：データ（オブジェクト）をCSVファイルから読み込む
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Private Function ObjectCsvRead_Click() As Boolean
        ObjectCsvRead_Click = False
        SwitchingFormEnabled(False)
        ' The version and motor-model globals are copied, then cleared so that the file check can
        ' fill them from the loaded data. They are put back when online, so the connected device's
        ' versions stay in force, and also when the load failed.
        Dim tmpCpuVer() As VerType = GLB_CpuVer.Clone()                 ' In         データ用CPUバージョン
        Dim tmpCpuVerExt() As VerTypeExt = GLB_CpuVerExt.Clone()        ' In         データ用CPUバージョン(GPPは0Xから何Xまで)
        Dim tmpMotModel As MotType = GLB_MotModel.Clone()               ' In         CPUバージョンに対応するモータモデル

        For lR As Integer = 0 To 2 '0～2
            GLB_CpuVer(lR).Initialize()                                 ' In         データ用CPUバージョン
        Next
        ' This loop runs to GLB_CpuVerExtCount inclusive, so GLB_CpuVerExt needs at least
        ' GLB_CpuVerExtCount + 1 elements.
        For lR As Integer = 0 To GLB_CpuVerExtCount
            GLB_CpuVerExt(lR).Initialize()                              ' In         データ用CPUバージョン
        Next
        GLB_MotModel.Initialize()                                       ' In         CPUバージョンに対応するモータモデル

        '取込
        If FIL_CheckObjectCsv("FrmObjectMonitor", 4) = True Then        ' In Out/In  オブジェクトCSV取込・チェック
            ' Only a successful import updates the title and schedules the redisplay, sets the
            ' True return and re-evaluates the phase.
            ReadFromChange()
            ObjectCsvRead_Click = True
            SetEsmCondition()                                           'ESM値取得および通信実行可否の設定
        End If

        If fOnline = True Or ObjectCsvRead_Click = False Then
            ' オンライン時には 読込後バージョンを元に戻す
            GLB_CpuVer = tmpCpuVer.Clone()                              ' Out        データ用CPUバージョン
            GLB_CpuVerExt = tmpCpuVerExt.Clone()                        ' In         データ用CPUバージョン(GPPは0Xから何Xまで)
            GLB_MotModel = tmpMotModel.Clone()                          ' Out        CPUバージョンに対応するモータモデル
        End If
        SwitchingFormEnabled(True)
    End Function

    '========================================================================================
    '機能　：データ（オブジェクト）をデフォルト化する
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Private Function ObjectDefRead_Click() As Boolean
        ObjectDefRead_Click = False
        SwitchingFormEnabled(False)

        Dim tmpCpuVer() As VerType = GLB_CpuVer.Clone()                 ' In         データ用CPUバージョン
        Dim tmpCpuVerExt() As VerTypeExt = GLB_CpuVerExt.Clone()        ' In         データ用CPUバージョン(GPPは0Xから何Xまで)
        Dim tmpMotModel As MotType = GLB_MotModel.Clone()               ' In         CPUバージョンに対応するモータモデル

        For lR As Integer = 0 To 2 '0～2
            GLB_CpuVer(lR).Initialize()                                 ' In         データ用CPUバージョン
        Next
        For lR As Integer = 0 To GLB_CpuVerExtCount
            GLB_CpuVerExt(lR).Initialize()                              ' In         データ用CPUバージョン
        Next
        GLB_MotModel.Initialize()                                       ' In         CPUバージョンに対応するモータモデル

        '取込
        If FIL_ReadDefaultObj("FrmObjectMonitor") = True Then           ' In Out/In  オブジェクトCSV取込・チェック
            ' Same backup, clear and restore sequence as ObjectCsvRead_Click, but the data comes
            ' from FIL_ReadDefaultObj.
            ReadFromChange()
            ObjectDefRead_Click = True
            SetEsmCondition()                                           'ESM値取得および通信実行可否の設定
        End If

        If fOnline = True Or ObjectDefRead_Click = False Then
            ' オンライン時には 読込後バージョンを元に戻す
            GLB_CpuVer = tmpCpuVer.Clone()                              ' Out        データ用CPUバージョン
            GLB_CpuVerExt = tmpCpuVerExt.Clone()                        ' In         データ用CPUバージョン(GPPは0Xから何Xまで)
            GLB_MotModel = tmpMotModel.Clone()                          ' Out        CPUバージョンに対応するモータモデル
        End If
        SwitchingFormEnabled(True)
    End Function

    '========================================================================================
    '機能　：オブジェクトエディタ画面のコメント編集
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Private Sub CommentSet()
        ' Opens the comment dialog in mode 4 with localized title and save captions.
        ' MnuObjHozon_Click reads GLB_OK after this returns to decide whether to continue saving.
        Dim frmRem1 As New FrmRem
        frmRem1.Exec(4,
            rm.GetString("FrmObjectMonitor_MnuHenSyuComment_Click_Comment"),
            rm.GetString("FrmObjectMonitor_MnuHenSyuComment_Click_save"))
        frmRem1.Dispose()
    End Sub

    '========================================================================================
    '機能　：抽出リストをユーザ関連データをINIファイルのODSファイルに保存する
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Public Sub SaveExtractionFunc()
        ' Called from FormClosed. The ticks are first copied into ExtractionList and then written
        ' to the user file under a named mutex (waiting at most 1000 ms, skipped if not obtained).
        ' The third argument to FIL_SaveExtraction is True only on the branch that switched the
        ' culture to en-US.
        SetExtractionObj("Write")

        Dim UserODSMutex As New Threading.Mutex(False, Application.ProductName & "USerWGC")
        Dim odsOwned As Boolean = False
        ' The display base index (0 Bin, 1 Dec, 2 Hex) is passed on to the EEPROM dialog.
        Dim WriValue As Integer = TSCmbExchg.SelectedIndex    'DEC,HEXの表示をDEC or HEXで記憶
        Try
            odsOwned = UserODSMutex.WaitOne(1000, False)
            If odsOwned Then
                If rm.GetString("EncordName").ToString <> "UTF-16" Then
                    Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US", False)
                    DefFil.FIL_SaveExtraction(m_UserExtractionFile, "ObjectData", True)
                    Threading.Thread.CurrentThread.CurrentUICulture = culture
                Else
                    DefFil.FIL_SaveExtraction(m_UserExtractionFile, "ObjectData", False)
                End If
            End If
        Finally
            If odsOwned Then UserODSMutex.ReleaseMutex()
            UserODSMutex.Close()
        End Try
        Dim OE1 As New FrmOdsEEP
        ' The implicit EEPROM write runs only when the phase allows it and GLB_ParaSync is True.
        ' This form sets that flag after a full device read or a successful send.
        If fComPhase = True Then
            If GLB_ParaSync = True Then
                OE1.Exec("/USER/暗黙的に書込", WriValue, 0)
            End If
        End If
        OE1.Dispose()
        ' The form is hidden once the extraction list is saved.
        Me.Visible = False
    End Sub

    '========================================================================================
    '機能　：保存していた抽出リストを利用して表示・非表示を変更する
    '引数　：ARG1     -       in　読込みだけなら"Read"、書き込みだけなら"Write"
    '戻り値：なし
    '========================================================================================
    Private Sub SetExtractionObj(ByVal mode As String)
        Dim lR As Integer
        Dim lGL As Integer
        Dim idxVisi As Integer = 0
        '抽出リスト用チェックBOXにチェックを入れる
        Try
            ' Read: for each ExtractionList entry, finds the row with the same MainIndex,
            ' SubIndex, Assort and No, ticks it, shades its box dark grey and counts it. Write:
            ' rebuilds ExtractionList from the ticked rows in row order. Any exception is
            ' swallowed, leaving whatever was done up to that point.
            Select Case mode
                Case "Read"
                    If ExtractionList.Length = 0 Then Exit Sub
                    For lR = 0 To ExtractionList.Length - 1
                        ' Each search starts at idxVisi, the row of the previous match, and
                        ' idxVisi drops to 0 whenever a row does not match. If the list is in grid
                        ' order, each search continues where the last one stopped; an entry that
                        ' is not found makes the next search start from row 0. Example: entries
                        ' matching rows 3 and 7 scan rows 0 to 3, then 3 to 7.
                        For lGL = idxVisi To GLB_GP_ParaCount - 1
                            If GLB_GP_Para(lGL).MainIndex = ExtractionList(lR).MainIndex And _
                               GLB_GP_Para(lGL).SubIndex = ExtractionList(lR).SubIndex And _
                               GLB_GP_Para(lGL).Assort = ExtractionList(lR).Assort And _
                               GLB_GP_Para(lGL).No = ExtractionList(lR).No Then
                                Me.dvgData.Rows(lGL).Cells(0).Value = True
                                Me.dvgData(0, lGL).Style.BackColor = Color.DarkGray
                                checksNum += 1
                                idxVisi = lGL
                                Exit For
                            Else
                                idxVisi = 0
                            End If
                        Next lGL
                    Next lR
                Case "Write"
                    ' Write starts from a one-element initialised array with count 0, and that is
                    ' what remains when no row is ticked. Each ticked row grows the array by one
                    ' with ReDim Preserve and copies the four keys.
                    ExtractionListCount = 0
                    ReDim ExtractionList(0)
                    ExtractionList(0).Initialize()
                    '抽出リストに該当アイテム分を設定する
                    For lR = 0 To GLB_GP_ParaCount - 1
                        If Me.dvgData.Rows(lR).Cells(0).Value = True Then
                            ReDim Preserve ExtractionList(ExtractionListCount)
                            ExtractionList(ExtractionListCount).Initialize()
                            ExtractionList(ExtractionListCount).MainIndex = GLB_GP_Para(lR).MainIndex
                            ExtractionList(ExtractionListCount).SubIndex = GLB_GP_Para(lR).SubIndex
                            ExtractionList(ExtractionListCount).Assort = GLB_GP_Para(lR).Assort
                            ExtractionList(ExtractionListCount).No = GLB_GP_Para(lR).No
                            ExtractionListCount = ExtractionListCount + 1
                        End If
                    Next lR
                Case Else
            End Select
        Catch ex As Exception

        End Try
    End Sub

    '========================================================================================
    '機能　：１画面分のオブジェクトの値を送る
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Private Sub GPPrmSend()           ' In         １画面分パラメータ送信
        ' The Static flag blocks re-entry while a send is in progress; Finally clears it and
        ' unlocks the form.
        Static blLock As Boolean = False
        If blLock = True Then Exit Sub

        Dim Index As Integer
        Dim Number As Integer
        Dim outdata As Integer

        Try
            SwitchingFormEnabled(False)
            blLock = True

            '値取得
            If GLB_Obj_Status.ReadFrom <> ObjSet.toAmp Then
                ' When the data did not come from the device, each writable row is range-checked
                ' by ChkExtentAll and its numeric value is copied into GLB_user_data; on the
                ' Extraction node only ticked rows are processed. The first failing row ends the
                ' whole send, after ChkExtentAll has shown its message. Data read from the device
                ' is sent as it stands.
                If trvObject.SelectedNode.Text <> m_ExtText Then
                    For lR As Integer = 0 To GLB_GP_ParaCount - 1
                        If OBJ_ChkAtr_ReadOnly(lR) = False Then
                            Index = GLB_GP_Para(lR).Assort
                            Number = GLB_GP_Para(lR).No
                            If ChkExtentAll(lR, outdata) Then
                                GLB_user_data(Index, Number) = outdata
                            Else
                                Exit Sub
                            End If
                        End If
                    Next lR
                Else
                    For lR As Integer = 0 To GLB_GP_ParaCount - 1
                        If dvgData.Rows(lR).Cells(0).Value = True Then
                            If OBJ_ChkAtr_ReadOnly(lR) = False Then
                                Index = GLB_GP_Para(lR).Assort
                                Number = GLB_GP_Para(lR).No
                                If ChkExtentAll(lR, outdata) Then
                                    GLB_user_data(Index, Number) = outdata
                                Else
                                    Exit Sub
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            'データ送信
            working("", True)              ' In         処理中表示
            ' Outside the Extraction node everything is sent through MSD_SendGPPara; on that node
            ' only ticked rows are sent. Success sets both sync flags True, which BtnEnabledChange
            ' uses to allow the EEPROM write.
            If Me.trvObject.SelectedNode.Text <> m_ExtText Then
                If MSD_SendGPPara() = False Then
                    MsgBox(rm.GetString("FrmObjectMonitor_MnuObjSouShin_Click_Failed"), 0 + 0, rm.GetString("FrmObjectMonitor_MnuObjSouShin_Click_Send"))
                Else
                    GLB_ParaSync = True
                    GLB_ParaSyncSys = True
                End If
            Else
                ' Nothing is ticked: the user is told, the filter is reapplied and the send ends.
                If checksNum > 0 Then
                    If GPPrmSendSelect() = False Then
                        MsgBox(rm.GetString("FrmObjectMonitor_MnuObjSouShin_Click_Failed"), 0 + 0, rm.GetString("FrmObjectMonitor_MnuObjSouShin_Click_Send"))
                    Else
                        GLB_ParaSync = True
                        GLB_ParaSyncSys = True
                    End If
                Else
                    MsgBox(rm.GetString("FrmObjectMonitor_NoExtraction_Error_Msg"), 0 + 0, rm.GetString("FrmObjectMonitor_MnuObjSouShin_Click_Send").ToString)
                    SetObjVisible()
                    Exit Sub
                End If
            End If
            ' After sending, GPPrmRecve reads the values back so that the grid shows what the
            ' device holds.
            working("", False)             ' In         待機中表示
            '入力監視画面(モニタ画面から開いた場合)更新
            GPPrmRecve()              ' In         パラメータ読込み
        Finally
            blLock = False
            SwitchingFormEnabled(True)
        End Try

    End Sub

    '========================================================================================
    '機能　：抽出リストに設定になっているオブジェクトの値を送る
    '引数　：
    '戻り値：なし
    '========================================================================================
    Private Function GPPrmSendSelect() As Boolean
        Dim RtnCode As Boolean = False
        Dim idx As Integer = 0

        ' Unlike GPPrmRecveSelect, only ticked rows are sent; the 6041h row is not added.
        Dim PGPGP As New List(Of Integer)
        '配列要素数分チェックを確認し、チェックが付いている場合該当オブジェクトを送信用配列に入れる
        For idx = 0 To GLB_GP_ParaCount - 1
            If dvgData.Rows(idx).Cells(0).Value = True Then
                PGPGP.Add(idx)
            End If
        Next
        If MSDA_SendGPParaSelect(PGPGP) = True Then
            RtnCode = True
        End If
        Return RtnCode
    End Function

    '========================================================================================
    '機能　：4文字以内の文字列を数値コードに変換する
    '引数　：ARG1     -      in 文字列
    '戻り値：数値コード（5文字以上の場合は0）
    '========================================================================================
    Private Function UTY_StrToCode(ByVal Text As String) As Integer
        Dim rtnValue As Integer = 0
        Dim Array As New List(Of Byte)
        Dim lR As Int16
        Dim lM As Int16
        Dim lT As Int16
        ' Packs up to four characters into one Integer. Positions 3 down to 0 are appended in
        ' turn, with a missing position written as a space (&H20), so byte 0 holds the fourth
        ' character and byte 3 the first. BitConverter uses the machine's byte order. Example on
        ' little-endian hardware: "AB" gives bytes 20, 20, 42, 41 and the value &H41422020; an
        ' empty string gives &H20202020. Five or more characters return 0.
        lM = 3
        lT = Text.Length - 1
        'Array(0)を最下位として設定する
        If lT > lM Then Exit Function
        For lR = lM To 0 Step -1
            If lR > lT Then
                Array.Add(&H20)
            Else
                Array.Add(CByte(Asc(Text(lR))))
            End If
        Next
        rtnValue = BitConverter.ToInt32(Array.ToArray, 0)

        UTY_StrToCode = rtnValue
    End Function

    '========================================================================================
    '機能　：オブジェクトの値が範囲内かを確認する
    '引数　：ARG1     -      in  データ（オブジェクト）の位置
    '　　　：ARG2     -      out 数値に変換した値
    '戻り値：範囲内:True　範囲外:False
    '========================================================================================
    Private Function ChkExtentAll(ByVal index As Integer, ByRef V As Integer) As Boolean

        ' An index outside the object list counts as in range. For a user-usable object, the value
        ' is written to V and compared with a minimum and maximum. Out of range shows a TooSmall
        ' or TooLarge message naming the object and returns False. Objects the user cannot use,
        ' and values that are neither VS nor an integer, pass unchecked.
        If (index < 0) OrElse (index >= GLB_GP_ParaCount) Then Return True

        ChkExtentAll = False

        Dim min As Long
        Dim max As Long
        Dim chkValue As Long

        With GLB_GP_Para(index)
            If GLB_user_use(.Assort, .No) = True Then 'ユーザーが使用可能なデータかチェック
                ' VS text is compared in its packed code form against the GLB_ParaMenu limits, and
                ' V receives that same code.
                If .Type = "VS" Then
                    '数値に変換する。
                    V = UTY_StrToCode(.Value)
                    min = GLB_ParaMenu(.Assort, .No).min_data
                    max = GLB_ParaMenu(.Assort, .No).max_data
                    chkValue = UTY_StrToCode(.Value)
                ElseIf Integer.TryParse(.Value, V) = True Then
                    ' Integer values use the object's own Min and Max text when both parse as
                    ' Long, and otherwise the GLB_ParaMenu limits converted by UTY_ExchgDec. The
                    ' value itself is also passed through UTY_ExchgDec with the object index
                    ' before the comparison.
                    If (Long.TryParse(.Min, min) = False) Or (Long.TryParse(.Max, max) = False) Then
                        min = UTY_ExchgDec(CStr(GLB_ParaMenu(.Assort, .No).min_data), index)
                        max = UTY_ExchgDec(CStr(GLB_ParaMenu(.Assort, .No).max_data), index)
                    End If
                    chkValue = UTY_ExchgDec(CStr(V), index)
                Else
                    '数値に変換できなかった場合は範囲チェックを行わない
                    ChkExtentAll = True
                    Exit Function
                End If

                If (chkValue < min) Then
                    ' The resource text has %NAME%, %MAIN% and %SUB% replaced by the trimmed
                    ' object name and its main and sub indices.
                    MsgBox(Replace(Replace(Replace(rm.GetString("TooSmallObject"), "%NAME%", Trim(.Name)), "%MAIN%", .MainIndex), "%SUB%", .SubIndex), 0 + 0, rm.GetString("ObjectValue"))
                    Exit Function
                ElseIf (chkValue > max) Then
                    MsgBox(Replace(Replace(Replace(rm.GetString("TooLargeObject"), "%NAME%", Trim(.Name)), "%MAIN%", .MainIndex), "%SUB%", .SubIndex), 0 + 0, rm.GetString("ObjectValue"))
                    Exit Function
                End If
            End If
        End With

        ChkExtentAll = True
    End Function

    '========================================================================================
    '機能　：PLSステータスの確認し、EEPROMへの書込み確認を行う
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Private Sub EEP_Click()
        Dim WriValue As Integer     'EEPROM書込み時に現在表示されている値の形式を渡す

        WriValue = TSCmbExchg.SelectedIndex    'DEC,HEXの表示をDEC or HEXで記憶
        ' The form stays locked through the EEPROM write. If GLB_OK is nonzero afterwards,
        ' GPPrmRecve re-reads the values and unlocks the form in its own Finally, which is why
        ' that branch returns before the unlock at the end. A failed MSD_check skips the write and
        ' only unlocks.
        SwitchingFormEnabled(False)      'フォームのロック

        'F-02.通信環境チェック
        If MSD_check(True, rm.GetString("WritingEEPROM").ToString) = True Then
            'オブジェクトエディタ画面にて現在のオブジェクト値をフラッシュメモリに書込む命令を送る。
            Dim OE1 As New FrmOdsEEP
            OE1.Exec("/USER/明示的に書込", WriValue, 0)

            OE1.Dispose()
            'パラメータ再読
            If GLB_OK <> 0 Then
                GPPrmRecve()
                Exit Sub
            End If
        End If
        SwitchingFormEnabled(True)
    End Sub

    '========================================================================================
    '機能　：DataGridイベント（DataGridの値を変更した際）に発生するメソッドを記載する
    '引数　：　なし
    '戻り値：なし
    '========================================================================================
    Private Sub dvgData_CmdUpd() Handles dvgData.CmdUpd
        ' Handles the grid's CmdUpd event. The selected row's value is sent with StopFlg held and
        ' the grid disabled, then TimReDisp is enabled so the redraw happens after this handler
        ' returns, and EditBuf is cleared.
        StopFlg = True
        CmdUpdVal.Enabled = False
        dvgData.Enabled = False
        SendOne()
        StopFlg = False
        dvgData.Focus()
        Me.TimReDisp.Enabled = True
        EditBuf = ""
    End Sub

    '========================================================================================
    '機能　：１オブジェクトの値を送る
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Private Sub SendOne()
        ' Works on the first selected row; if that row is a VS row, nothing is sent. Both the
        ' edited text and the saved old text are converted to integers by StrToInt, in the base of
        ' the current display: 2 for Bin, 16 for Hex, 10 otherwise.
        Dim index As Integer = -1

        For lR As Integer = 0 To dvgData.RowCount - 1
            If dvgData.Rows(lR).Selected = True Then
                If dvgData.Rows(lR).Cells("dvgCType").Value = "VS" Then Exit For
                index = lR
                Exit For
            End If
        Next
        If index = -1 Then Exit Sub

        Dim NewValue As String = CStr(dvgData.Rows(index).Cells("dvgCValue").Value)
        Dim OldValue As String = CStr(dvgData.Rows(index).Cells("dvgCOldValue").Value)

        Dim NewDec As Integer
        Dim OldDec As Integer
        Select Case TSCmbExchg.SelectedIndex
            Case 0  'Bin
                NewDec = StrToInt(NewValue, index, 2, EditBuf)
                OldDec = StrToInt(OldValue, index, 2, EditBuf)
            Case 2  'Hex
                NewDec = StrToInt(NewValue, index, 16, EditBuf)
                OldDec = StrToInt(OldValue, index, 16, EditBuf)
            Case Else 'Dec
                NewDec = StrToInt(NewValue, index, 10, EditBuf)
                OldDec = StrToInt(OldValue, index, 10, EditBuf)
        End Select

        '通信中なら送信前に通信の状態取得
        If fOnline = True Then
            ' Online, the phase is read again right before sending. If it no longer allows
            ' writing, the cell gets back the old value as a plain decimal number and nothing is
            ' sent.
            If SetEsmCondition() = False Then
                dvgData.Rows(index).Cells("dvgCValue").Value = OldDec
                Exit Sub
            End If
        End If

        'フェーズを取得した上で値の変更を行う
        CngPmtVal(index, NewDec, OldDec)

    End Sub

    '========================================================================================
    '機能　：１オブジェクトの値を変更し、オンライン時はサーボへ送信する
    '引数　：index
    '戻り値：なし
    '========================================================================================
    Private Sub CngPmtVal(ByVal index As Integer, ByVal V As Integer, ByVal oV As Integer)
        Dim Assort As Integer
        Dim Number As Integer
        ' Sets one object to V and, when the data is the device's and a port is open, sends it and
        ' reads it back. oV is the old value, used to restore on failure. An index outside the
        ' list does nothing.
        If index < 0 OrElse index >= GLB_GP_ParaCount Then Exit Sub

        Assort = GLB_GP_Para(index).Assort
        Number = GLB_GP_Para(index).No

        'データ取得
        If GLB_Obj_Status.ReadFrom = ObjSet.toAmp Then
            ' With device data, the current value is fetched first; attribute bit 8 chooses the
            ' system or the general read. The comparison with V then uses the device's value. With
            ' other data, GLB_user_data is first reset to oV.
            If GLB_Port <> 0 Then
                If PMT_ChkAtr(Assort, Number, 8) = True Then
                    MSDA_RecvOneSysPara(Assort, Number)           ' 1パラメータ データ取得
                Else
                    MSDA_RecvOneGpPara(Assort, Number, True)      ' 1パラメータ データ取得
                End If
            End If
        Else
            GLB_user_data(Assort, Number) = oV
        End If
        ' Recorded before any early return, so TimReDisp_Tick refreshes just this row even when
        ' nothing was sent.
        SendObjOne = index

        ' Nothing is done when the value is unchanged, for virtual objects (attribute bit 128) and
        ' for read-only ones.
        If GLB_user_data(Assort, Number) <> V Then
            '範囲をチェックする
            If PMT_ChkAtr(Assort, Number, 128) Then Exit Sub   '仮想領域の場合は送信しない
            If OBJ_ChkAtr_ReadOnly(index) = True Then       'Read onlyの範囲なら何もせず終了
                Exit Sub
            Else
                ' Out-of-range values are clamped, not refused. With min_data 0 and max_data 100,
                ' V = 150 stores 100 and V = -5 stores 0.
                If V < GLB_ParaMenu(Assort, Number).min_data Then
                    GLB_user_data(Assort, Number) = GLB_ParaMenu(Assort, Number).min_data
                ElseIf V > GLB_ParaMenu(Assort, Number).max_data Then
                    GLB_user_data(Assort, Number) = GLB_ParaMenu(Assort, Number).max_data
                Else
                    GLB_user_data(Assort, Number) = V
                End If
            End If
            GLB_GP_Para(index).Value = GLB_user_data(Assort, Number)
            ' Device data with an open port goes through MSD_check and is then sent by the system
            ' or the general routine, chosen by bit 8. On success the value is read back, so the
            ' shown value is the device's. A failed send or check restores oV in both
            ' GLB_user_data and the object value.
            If GLB_Obj_Status.ReadFrom = ObjSet.toAmp Then
                If GLB_Port <> 0 Then
                    working(rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting"), True)
                    If MSD_check(True, rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing")) = True Then
                        If PMT_ChkAtr(Assort, Number, 8) = True Then
                            Select Case MSDA_SendOneSysPara(Assort, Number)
                                Case True
                                    working(rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading"), True)
                                    MSDA_RecvOneSysPara(Assort, Number)      ' 1パラメータ データ取得
                                    GLB_GP_Para(index).Value = GLB_user_data(Assort, Number)
                                    working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Change"), False)
                                Case Else
                                    GLB_user_data(Assort, Number) = oV
                                    GLB_GP_Para(index).Value = oV
                                    working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail"), False)
                            End Select
                        Else
                            Select Case MSDA_SendOneGpPara(Assort, Number, True)
                                Case True
                                    working(rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading"), True)
                                    MSDA_RecvOneGpPara(Assort, Number, True) ' 1パラメータ データ取得
                                    GLB_GP_Para(index).Value = GLB_user_data(Assort, Number)
                                    working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Change"), False)
                                Case Else
                                    GLB_user_data(Assort, Number) = oV
                                    GLB_GP_Para(index).Value = oV
                                    working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail"), False)
                            End Select
                        End If
                    Else
                        GLB_user_data(Assort, Number) = oV
                        GLB_GP_Para(index).Value = oV
                        working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
                    End If
                Else
                    ' Device data without an open port: only the object value shown in the grid is
                    ' updated.
                    GLB_GP_Para(index).Value = GLB_user_data(Assort, Number)
                End If
            Else
                ' For file or default data, the object value keeps the clamped new value while
                ' GLB_user_data goes back to oV. The sync flag for the Assort range is cleared: 0
                ' to 15 clears GLB_ParaSync, 16 to 76 clears GLB_ParaSyncSys, and any other value
                ' clears both. Example: Assort 20 clears only GLB_ParaSyncSys.
                GLB_user_data(Assort, Number) = oV
                Select Case Assort
                    Case 0 To 15
                        GLB_ParaSync = False
                    Case 16 To 31, 32 To 76
                        GLB_ParaSyncSys = False
                    Case Else
                        GLB_ParaSync = False
                        GLB_ParaSyncSys = False
                End Select
            End If
        End If
    End Sub

    '========================================================================================
    '機能　：Read Onlyかどうかを判定する
    '引数　：パラメータの配列位置（項目一覧の一番上を”0”とする）
    '戻り値：Read Only=True、それ以外=False
    '========================================================================================
    Private Function OBJ_ChkAtr_ReadOnly(ByVal index As Integer) As Boolean
        ' Read-only means bit 256 is set in the object's Attrib: Attrib 257 is read-only, 255 is
        ' not.
        OBJ_ChkAtr_ReadOnly = False            ' 書込み可能

        'Read Onlyかどうか判定
        If (GLB_GP_Para(index).Attrib And 256) <> 0 Then
            OBJ_ChkAtr_ReadOnly = True        ' 書込み保護
            Exit Function
        End If
    End Function

    '========================================================================================
    '機能　：オブジェクトデータをDataGridViewに表示する
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Private Sub DispObjectVal()
        Dim lR As Integer
        Dim lA As Long
        Dim imax As Integer = GLB_GP_ParaCount - 1
        ' Refreshes values, attribute text and edit rights in the existing rows without rebuilding
        ' them. On the Extraction node only ticked rows are rewritten, so hidden rows keep their
        ' text. The 6041h value is still taken from every row, which keeps the PDS text current.
        If trvObject.SelectedNode.Text = m_ExtText Then
            For lR = 0 To imax
                If Me.dvgData.Rows(lR).Cells(0).Value = True Then
                    dvgData.Rows(lR).Cells("dvgCValue").Value = DNtoHN(GLB_GP_Para(lR).Value, lR, True)   '数値データをDec/Hex/Binに変換
                    dvgData.Rows(lR).Cells("dvgCOldValue").Value = dvgData.Rows(lR).Cells("dvgCValue").Value   'Cancel時用に記憶
                    dvgData.Rows(lR).Cells("dvgCAttrib").Value = AttribInfo(lR)
                    ' A value cell is editable only when the value parses as a number, the object
                    ' is not read-only and the phase allows writing. Non-numeric text such as "-"
                    ' always locks the cell.
                    If Long.TryParse(GLB_GP_Para(lR).Value, lA) = True Then
                        If Not OBJ_ChkAtr_ReadOnly(lR) AndAlso fComPhase = True Then
                            dvgData.Rows(lR).Cells("dvgCValue").ReadOnly = False          '通信中にロックされている可能性があるため書込み可能にする
                        Else
                            dvgData.Rows(lR).Cells("dvgCValue").ReadOnly = True           '通信中にロックされている可能性に該当
                        End If
                    Else
                        dvgData.Rows(lR).Cells("dvgCValue").ReadOnly = True
                    End If
                    'データの重複がないか確認して"VS"が連続している場合は非表示にする
                    If CheckIndexReduplication(lR) = True Then
                        dvgData.Rows(lR).Visible = False
                    End If
                End If  '抽出のところで非表示となっているものについては値を上書きしない
                If GLB_GP_Para(lR).MainIndex = "6041h" Then
                    pdsStr = GLB_GP_Para(lR).Value
                End If
            Next
        Else
            For lR = 0 To imax
                dvgData.Rows(lR).Cells("dvgCValue").Value = DNtoHN(GLB_GP_Para(lR).Value, lR, True)   '数値データをDec/Hex/Binに変換
                dvgData.Rows(lR).Cells("dvgCOldValue").Value = dvgData.Rows(lR).Cells("dvgCValue").Value   'Cancel時用に記憶
                dvgData.Rows(lR).Cells("dvgCAttrib").Value = AttribInfo(lR)
                If Long.TryParse(GLB_GP_Para(lR).Value, lA) = True Then
                    If Not OBJ_ChkAtr_ReadOnly(lR) AndAlso fComPhase = True Then
                        dvgData.Rows(lR).Cells("dvgCValue").ReadOnly = False          '通信中にロックされている可能性があるため書込み可能にする
                    Else
                        dvgData.Rows(lR).Cells("dvgCValue").ReadOnly = True           '通信中にロックされている可能性に該当
                    End If
                Else
                    dvgData.Rows(lR).Cells("dvgCValue").ReadOnly = True
                End If
                'データの重複がないか確認して"VS"が連続している場合は非表示にする
                If CheckIndexReduplication(lR) = True Then
                    dvgData.Rows(lR).Visible = False
                End If
                If GLB_GP_Para(lR).MainIndex = "6041h" Then
                    pdsStr = GLB_GP_Para(lR).Value
                End If
            Next
        End If
        SetPdsCondition()
    End Sub

    '========================================================================================
    '機能　：オブジェクトデータをDataGridViewに表示する
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Private Sub DispObjectList()
        Dim Index As Integer
        'データグリッドビューの設定
        dvgData.SuspendLayout() '処理中のレイアウト処理を中止'
        ' Setting RowCount to 0 and then to GLB_GP_ParaCount discards all rows, including their
        ' ticks, and creates one row per object. Row index therefore equals object index
        ' throughout this form.
        dvgData.RowCount = 0
        dvgData.RowCount = GLB_GP_ParaCount
        'データ表示
        Dim lA As Long
        For index = 0 To GLB_GP_ParaCount - 1

            With dvgData.Rows(index)
                .Cells("dvgCMain").Value = GLB_GP_Para(index).MainIndex
                .Cells("dvgCSub").Value = GLB_GP_Para(index).SubIndex
                .Cells("dvgCAssort").Value = GLB_GP_Para(index).Assort
                .Cells("dvgCNo").Value = GLB_GP_Para(index).No
                .Cells("dvgCParaItem").Value = GLB_GP_Para(index).ParaItem
                .Cells("dvgCName").Value = GLB_GP_Para(index).Name
                .Cells("dvgCType").Value = GLB_GP_Para(index).Type
                .Cells("dvgCAttrib").Value = AttribInfo(index)
                ' The range text is built from the object's Min and Max strings in the current
                ' display base.
                .Cells("dvgCMin_Max").Value = RangeInfo(GLB_GP_Para(index).Min, GLB_GP_Para(index).Max, index)

                .Cells("dvgCValue").Value = DNtoHN(GLB_GP_Para(index).Value, index, True)   '数値データをDec/Hex/Binに変換
                .Cells("dvgCOldValue").Value = .Cells("dvgCValue").Value   'Cancel時用に記憶
                .Cells("dvgCUnit").Value = GLB_GP_Para(index).Unit

                If Long.TryParse(GLB_GP_Para(index).Value, lA) = True Then
                    If Not OBJ_ChkAtr_ReadOnly(index) AndAlso fComPhase = True Then
                        .Cells("dvgCValue").ReadOnly = False          '通信中にロックされている可能性があるため書込み可能にする
                    Else
                        .Cells("dvgCValue").ReadOnly = True           '通信中にロックされている可能性に該当
                    End If
                Else
                    .Cells("dvgCValue").ReadOnly = True
                End If
                If GLB_GP_Para(index).MainIndex = "6041h" Then
                    pdsStr = GLB_GP_Para(index).Value
                End If
                'データの重複がないか確認して"VS"が連続している場合は非表示にする
                If CheckIndexReduplication(index) = True Then
                    dvgData.Rows(index).Visible = False
                End If
                '表示非表示をすべて不可に変更
                If (GLB_ParaMenu(GLB_GP_Para(index).Assort, GLB_GP_Para(index).No).Attrib And 128) <> 0 Then
                    ' Objects whose GLB_ParaMenu attribute has bit 128 set are hidden.
                    ' SetObjVisible keeps them hidden for tree nodes too.
                    dvgData.Rows(index).Visible = False
                End If
            End With
        Next index
        '通常表示でデータが非表示になってしまう不具合を回避
        checksNum = 0
        'データグリッドビューの設定
        dvgData.ResumeLayout()
        ' checksNum was reset because the rebuilt rows start unticked. The PDS display uses the
        ' 6041h value captured in the loop.
        SetPdsCondition()
    End Sub

    '========================================================================================
    '機能　：オブジェクトデータをDataGridViewに表示する
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Private Sub DispObjectOne()
        ' Refreshes only the row that CngPmtVal recorded, then clears SendObjOne so the next tick
        ' does a full refresh. An index outside the list does nothing.
        If SendObjOne < 0 Or SendObjOne >= GLB_GP_ParaCount Then Exit Sub
        Dim lA As Long
        dvgData.Rows(SendObjOne).Cells("dvgCValue").Value = DNtoHN(GLB_GP_Para(SendObjOne).Value, SendObjOne, True)   '数値データをDec/Hex/Binに変換
        dvgData.Rows(SendObjOne).Cells("dvgCOldValue").Value = dvgData.Rows(SendObjOne).Cells("dvgCValue").Value   'Cancel時用に記憶
        dvgData.Rows(SendObjOne).Cells("dvgCAttrib").Value = AttribInfo(SendObjOne)

        If Long.TryParse(GLB_GP_Para(SendObjOne).Value, lA) = True Then
            If Not OBJ_ChkAtr_ReadOnly(SendObjOne) AndAlso fComPhase = True Then
                dvgData.Rows(SendObjOne).Cells("dvgCValue").ReadOnly = False          '通信中にロックされている可能性があるため書込み可能にする
            Else
                dvgData.Rows(SendObjOne).Cells("dvgCValue").ReadOnly = True           '通信中にロックされている可能性に該当
            End If
        Else
            dvgData.Rows(SendObjOne).Cells("dvgCValue").ReadOnly = True
        End If
        If GLB_GP_Para(SendObjOne).MainIndex = "6041h" Then
            pdsStr = GLB_GP_Para(SendObjOne).Value
        End If
        SendObjOne = -1
    End Sub

    '========================================================================================
    '機能　：オブジェクトデータの表示範囲設定
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Private Sub SetObjVisible()
        Dim Level As Integer
        Dim TreeName As String
        Dim lR As Integer
        Dim lG As Integer
        Dim tCN As Integer
        Dim tObjSort As New List(Of OBJ_Tree)
        Dim tDataGridView As DataGridView

        ' Shows only the rows that belong to the selected node and scrolls to the first one,
        ' tracked in tCN. The ParaItem column is shown only if a visible row's main index starts
        ' with 3. An empty grid returns at once.
        If dvgData.RowCount <= 0 Then Exit Sub  'データがなければ終了

        Level = 0
        TreeName = ""
        tCN = GLB_GP_ParaCount - 1
        Level = trvObject.SelectedNode.Level
        TreeName = trvObject.SelectedNode.Text

        tDataGridView = dvgData
        tDataGridView.SuspendLayout()
        dvgCParaItem.Visible = False
        '抽出リスト、全オブジェクト、ノード指定の場合
        If TreeName = m_ExtText Then
            ' Extraction node: exactly the ticked rows are shown, whatever their attributes.
            For lR = 0 To GLB_GP_ParaCount - 1
                'チェックボックスがONのデータのみ表示
                If tDataGridView(0, lR).Value = True Then
                    tDataGridView.Rows(lR).Visible = True
                    If Microsoft.VisualBasic.Left(tDataGridView.Rows(lR).Cells("dvgCMain").Value.ToString(), 1) = "3" Then
                        dvgCParaItem.Visible = True
                    End If
                    If tCN > lR Then tCN = lR
                Else
                    tDataGridView.Rows(lR).Visible = False
                End If
            Next
        ElseIf NoTree = True AndAlso TreeName = m_AllText Then  '全オブジェクト
            For lR = 0 To GLB_GP_ParaCount - 1
                tDataGridView.Rows(lR).Visible = True
            Next
            tCN = 0
        Else
            Dim tree As OBJ_Tree
            ' A tree node selects GLB_OBJ_Tree entries by text at its own level only (Node1 for
            ' level 0, Node2 for 1, Node3 for 2). Equal names under different parents therefore
            ' select the entries of both.
            For Each tree In GLB_OBJ_Tree
                'Treeレベルに応じたソート
                Select Case Level
                    Case 0
                        If tree.Node1 = TreeName Then tObjSort.Add(tree)
                    Case 1
                        If tree.Node2 = TreeName Then tObjSort.Add(tree)
                    Case 2
                        If tree.Node3 = TreeName Then tObjSort.Add(tree)
                End Select
            Next

            For lR = 0 To GLB_GP_ParaCount - 1
                tDataGridView.Rows(lR).Visible = False
                For lG = 0 To tObjSort.Count - 1
                    ' Only D entries name objects. A row becomes visible when some D entry has the
                    ' same four keys and its GLB_ParaMenu attribute lacks bit 128. VS continuation
                    ' rows stay hidden.
                    If tObjSort(lG).Mode = "D" Then '最後の行
                        '重複したVSの2行目でかつデータの連番が同じ場合非表示にする
                        If CheckIndexReduplication(lR) = True Then
                            tDataGridView.Rows(lR).Visible = False
                            Exit For
                        End If
                        If tObjSort(lG).MainIndex = GLB_GP_Para(lR).MainIndex And _
                            tObjSort(lG).SubIndex = GLB_GP_Para(lR).SubIndex And _
                            tObjSort(lG).Assort = GLB_GP_Para(lR).Assort And _
                            tObjSort(lG).No = GLB_GP_Para(lR).No And _
                            (GLB_ParaMenu(tObjSort(lG).Assort, tObjSort(lG).No).Attrib And 128) = 0 Then
                            tDataGridView.Rows(lR).Visible = True
                            If Microsoft.VisualBasic.Left(GLB_GP_Para(lR).MainIndex, 1) = "3" Then
                                dvgCParaItem.Visible = True
                            End If
                            If tCN > lR Then
                                tCN = lR
                            End If
                            Exit For
                        End If
                    End If
                Next lG
            Next lR
        End If

        ' The All object node never shows the ParaItem column.
        If (TreeName = m_AllText) Then
            dvgCParaItem.Visible = False
        End If

        '表示開始位置設定
        If tCN <> GLB_GP_ParaCount - 1 Then
            ' tCN starts at the last index, so no scroll is made when no earlier row became
            ' visible, for example when nothing matched.
            tDataGridView.FirstDisplayedScrollingRowIndex = tCN
        End If

        '描画再開
        tDataGridView.ResumeLayout()

    End Sub

    '========================================================================================
    '機能　：データ（オブジェクト）のテキストを変換する
    '引数　：ARG1     -      in テキスト      
    '      　ARG2     -      in テキストのインデックス
    '      　ARG3     -      in サフィックス付き:true
    '戻り値：変換したテキスト
    '========================================================================================
    Private Function DNtoHN(ByRef Text As String, ByVal i As Integer, ByVal suffix As Boolean) As String   ' 数値データをDEC/HEX/BIN変換
        ' VS objects are shown as joined text whatever the base. Other objects are converted by
        ' the base index: 1 decimal, 2 hex, 0 binary; suffix is passed to the hex and binary
        ' converters. An unselected index (-1) gives empty text. CellEditStart strips a trailing h
        ' or b before editing.
        Dim tmpText As String
        If GLB_GP_Para(i).Type = "VS" Then
            tmpText = ExchgObjText(Text, i)
        ElseIf TSCmbExchg.SelectedIndex = 1 Then
            tmpText = UTY_ExchgDec(Text, i)
        ElseIf TSCmbExchg.SelectedIndex = 2 Then
            tmpText = UTY_ExchgHex(Text, i, suffix)
        ElseIf TSCmbExchg.SelectedIndex = 0 Then
            tmpText = UTY_ExchgBit(Text, i, suffix)
        Else
            tmpText = ""
        End If
        DNtoHN = tmpText
    End Function

    '========================================================================================
    '機能　：VSデータで設定されているテキストを変換する
    '引数　：ARG1     -      in テキスト      
    '　　　：ARG2     -      in テキストのインデックス
    '戻り値：変換したテキスト
    '========================================================================================
    Private Function ExchgObjText(ByVal Text As String, ByVal Index As Integer) As String
        Dim lthOI As Integer
        Dim strBuf As String
        Dim iC As Integer
        strBuf = Text
        lthOI = GLB_GP_ParaCount - 1
        ' Joins the text of the following rows that are VS and share this row's MainIndex and
        ' SubIndex, skipping "-" parts. Example: if rows 5, 6 and 7 hold "AB", "CD" and "-" with
        ' the same indices, row 5 shows "ABCD". If every part is "-", the result is "-". The last
        ' row of the list returns its own text.
        iC = Index + 1
        If iC > lthOI Then Return strBuf
        If strBuf = "-" Then strBuf = ""
        While ((GLB_GP_Para(iC).Type = "VS"))
            If (GLB_GP_Para(iC).MainIndex = GLB_GP_Para(Index).MainIndex And GLB_GP_Para(iC).SubIndex = GLB_GP_Para(Index).SubIndex) Then
                If GLB_GP_Para(iC).Value <> "-" Then strBuf = strBuf + GLB_GP_Para(iC).Value
                iC = iC + 1
                If iC > lthOI Then
                    Exit While
                End If
            Else
                Exit While
            End If
        End While
        If strBuf = "" Then strBuf = "-"

        ExchgObjText = strBuf
    End Function

    '========================================================================================
    '機能　：データ（オブジェクト）のデータタイプがVSの場合、1つ前の値が同じか確認する
    '引数　：ARG1     -      in データ（オブジェクト）の位置      
    '戻り値：同じ:true　違う:false
    '========================================================================================
    Private Function CheckIndexReduplication(ByVal Index As Integer) As Boolean
        ' True for every VS row that shares MainIndex and SubIndex with the row before it. Callers
        ' hide such rows so only the first row of a run, with the joined text, is visible. Row 0
        ' never counts as a duplicate.
        Dim prevIndex As Integer = Index - 1
        CheckIndexReduplication = False
        If prevIndex >= 0 Then
            If (GLB_GP_Para(Index).Type = "VS") AndAlso _
               (GLB_GP_Para(Index).MainIndex = GLB_GP_Para(prevIndex).MainIndex And GLB_GP_Para(Index).SubIndex = GLB_GP_Para(prevIndex).SubIndex) Then
                '1つ前が存在する＆今の項目がVS＆ひとつ前の項目と中項目、小項目が同じの場合
                CheckIndexReduplication = True
            End If
        End If
    End Function

    '========================================================================================
    '機能　：データ（オブジェクト）の範囲を表示用にテキスト化
    '引数　：ARG1     -      in データ（オブジェクト）の範囲最小      
    '　　　：ARG2     -      in データ（オブジェクト）の範囲最大     
    '　　　：ARG3     -      in データ（オブジェクト）の位置   
    '戻り値：変換したテキスト
    '========================================================================================
    Private Function MakeRangeText(ByVal min As String, ByVal max As String, ByVal i As Integer) As String
        '最小データポインタ
        Dim StrMin As String
        '最大データポインタ
        Dim StrMax As String
        ' VS objects have no range. Dec shows both limits in decimal; Bin and Hex both show them
        ' in hex. Equal limits show one value; otherwise each is padded left to 11 characters and
        ' joined with "-". Example: 0 and 100 in Dec give ten spaces and 0, a dash, then eight
        ' spaces and 100.
        If GLB_GP_Para(i).Type = "VS" Then
            MakeRangeText = "-"
            Exit Function
        End If
        Select Case TSCmbExchg.SelectedIndex
            Case 1  'Dec
                StrMin = UTY_ExchgDec(min, i)
                StrMax = UTY_ExchgDec(max, i)
                If StrMin = StrMax Then
                    MakeRangeText = StrMin
                Else
                    MakeRangeText = StrMin.PadLeft(11, Space(1)) & "-" & StrMax.PadLeft(11, Space(1))
                End If
            Case 0, 2  'Hex,BIN
                StrMin = UTY_ExchgHex(min, i, True)
                'VS対応　Exchg追加
                StrMax = UTY_ExchgHex(max, i, True)
                If StrMin = StrMax Then
                    MakeRangeText = StrMin
                Else
                    MakeRangeText = StrMin.PadLeft(11, Space(1)) & "-" & StrMax.PadLeft(11, Space(1)) 'xls用出力データ(CSVFIL)との数値並びを合わせるためPadLeft(11, Space(1))に変更
                End If
            Case Else
                MakeRangeText = ""
        End Select
        MakeRangeText = MakeRangeText

    End Function

    '========================================================================================
    '機能　：Attribテキスト名
    '引数　：ARG1     -      in データ（オブジェクト）の位置   
    '戻り値：変換したテキスト
    '========================================================================================
    Private Function AttribInfo(ByVal index As Integer) As String
        ' RO when bit 256 is set, otherwise RW.
        AttribInfo = ""
        If OBJ_ChkAtr_ReadOnly(index) = True Then
            AttribInfo = "RO"
        Else
            AttribInfo = "RW"
        End If
    End Function

    '========================================================================================
    '機能　：データ（オブジェクト）の範囲の文字列作成
    '引数　：ARG1     -      in  範囲最小
    '　　　：ARG2     -      in  範囲最大
    '　　　：ARG3     -      in  データ（オブジェクト）の位置  
    '戻り値：変換したテキスト
    '========================================================================================
    Private Function RangeInfo(ByVal min As String, ByVal max As String, ByVal index As Integer) As String
        ' The range text is built only when both limit strings parse as Long. Otherwise the result
        ' is "-"; for example, an empty Min gives "-".
        RangeInfo = ""
        Dim lMin As Long
        Dim lMax As Long
        If Long.TryParse(min, lMin) = True AndAlso Long.TryParse(max, lMax) = True Then
            RangeInfo = MakeRangeText(min, max, index)
        Else
            RangeInfo = "-"
        End If
    End Function

    '========================================================================================
    '機能　：Status処理中に設定
    '引数　：ARG1     -      in/out処理の中身　
    '　　　：ARG2     -      in/out処理中状態  
    '戻り値：None
    '========================================================================================
    Private Sub working(ByRef msg As String, ByRef SW As Boolean)
        ' msg is shown in the main window's status only when it is not empty. SW True sets the
        ' wait cursor; False sets the default cursor.
        If msg <> "" Then
            Panaterm.UpdStat(msg)
        End If
        If SW = True Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub

    '========================================================================================
    '機能　：表示を更新するタイマー
    '引数　：ARG1     -      in イベントの発生元        
    '　　　：ARG2     -      in 発生したイベント  
    '戻り値：なし
    '========================================================================================
    Private Sub TimReDisp_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimReDisp.Tick
        ' One-shot refresh: the timer disables itself, so each enable gives one pass after the
        ' current handler finishes. A pending SendObjOne refreshes one row, device data refreshes
        ' values in place, and any other source rebuilds the grid.
        TimReDisp.Enabled = False
        If Not Me.IsDisposed Then
            '１オブジェクトのみ出力の場合
            If 0 <= SendObjOne Then
                DispObjectOne()
            Else
                If GLB_Obj_Status.ReadFrom = ObjSet.toAmp Then
                    DispObjectVal()                                             'オブジェクトデータをDataGridViewに表示
                    SetObjVisible()
                Else
                    ' Rebuilding the rows loses their ticks, so the ticks are saved to
                    ' ExtractionList first and restored last. In between, the first node is
                    ' selected and the row filter is reapplied.
                    SetExtractionObj("Write")
                    DispObjectList()
                    Me.trvObject.SelectedNode = trvObject.Nodes(0)
                    SetObjVisible()
                    SetExtractionObj("Read")
                End If
            End If
        End If
    End Sub

    '========================================================================================
    '機能　：メッセージを表示するタイマー
    '引数　：ARG1     -      in イベントの発生元        
    '　　　：ARG2     -      in 発生したイベント  
    '戻り値：なし
    '========================================================================================
    Private Sub TimDispMessage_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimDispMessage.Tick
        ' One-shot warnings. One appears when file or default data is shown, a port is open and
        ' GLB_ParaSync is False. The other appears when online with a phase that refuses access.
        TimDispMessage.Enabled = False
        If Not Me.IsDisposed Then
            If GLB_ParaSync = False And (GLB_Port <> 0) And (GLB_Obj_Status.ReadFrom <> ObjSet.toAmp) Then
                MsgBox(rm.GetString("FrmObjectMonitor_ReadFile_Online_Mess"), 0 + 0, rm.GetString("FrmObjectMonitor_ReadFile_Online_Title"))
            End If
            If fOnline = True AndAlso fComPhase = False Then
                MsgBox(rm.GetString("FrmObjectMonitor_Online_PhaseCheck_Msg"), 0 + 0, rm.GetString("CommunicationError"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Online, value editing, the update button and the contact picture follow fComPhase, and a
    ''' refused phase also starts the warning timer; offline, all three are enabled. Receive needs
    ''' online; send and home set need online plus an allowed phase; EEPROM needs both sync flags
    ''' plus an allowed phase.
    ''' </summary>
    Private Sub BtnEnabledChange()
        If Me.IsDisposed Then
            Exit Sub
        End If

        If fOnline = True Then
            dvgData.Columns("dvgCValue").ReadOnly = Not fComPhase
            CmdUpdVal.Enabled = fComPhase
            If fComPhase = False Then
                TimDispMessage.Enabled = True
            End If
            picContact.Visible = fComPhase
        Else
            dvgData.Columns("dvgCValue").ReadOnly = fOnline
            CmdUpdVal.Enabled = (Not fOnline)
            picContact.Visible = (Not fOnline)
        End If
        Recv.Enabled = fOnline
        MnuObjZyushin.Enabled = fOnline
        Send.Enabled = fOnline And fComPhase
        MnuObjSoushin.Enabled = fOnline And fComPhase
        EEP.Enabled = GLB_ParaSync And GLB_ParaSyncSys And fComPhase
        MnuEepromKakikomi.Enabled = GLB_ParaSync And GLB_ParaSyncSys And fComPhase
        HomeSet.Enabled = fOnline And fComPhase
    End Sub

    '========================================================================================
    '機能　：各ボタンを選択した場合のイベント
    '引数　：ARG1     -      in イベントの発生元        
    '   　　：ARG2     -      in 　発生したイベント
    '戻り値：なし
    '========================================================================================
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles Read.Click, Write.Click, Comment.Click, Recv.Click, _
    Send.Click, Print.Click, tbExit.Click, EEP.Click, _
    ScreenCap.Click, Parallel.Click, HomeSet.Click
        Me.ToolStrip1.Refresh()
        '作業中のDataGridViewの値を直接保存する
        For lR As Integer = 0 To dvgData.RowCount - 1
            ' Before dispatching, each selected row's value cell takes the text shown in its
            ' editor, so a button pressed mid-edit acts on the typed value.
            If dvgData.Rows(lR).Selected = True Then
                dvgData.Rows(lR).Cells("dvgCValue").Value = dvgData.Rows(lR).Cells("dvgCValue").EditedFormattedValue
            End If
        Next
        ' Dispatch goes by the clicked item's Name, so renaming a toolbar item breaks its action.
        ' ScreenCap only enables TimScrCap; the capture is taken on the timer tick.
        Select Case sender.Name
            Case "Read" ' Amp->PC読込
                Call MnuObjYomidashi_Click(MnuObjYomidashi, New System.EventArgs) 'In/Out    Amp->PC読込      

            Case "Write" 'PC->Ampファイル書込
                Call MnuObjHozon_Click(MnuObjHozon, New System.EventArgs)       'In/Out    PC->Ampファイル書込

            Case "Comment"  ''コメント編集
                Call MnuHensyuComment_Click(MnuHensyuComment, New System.EventArgs)         'In/Out    コメント編集

            Case "Recv" ' Amp->PC読込
                Call MnuObjZyushin_Click(MnuObjZyushin, New System.EventArgs) 'In/Out    Amp->PC読込

            Case "Send" ' PC-> Amp送信
                Call MnuObjSoushin_Click(MnuObjSoushin, New System.EventArgs) 'In        PC-> Amp送信

            Case "EEP"  'EEPROM書込
                Call MnuEepromKakikomi_Click(MnuEepromKakikomi, New System.EventArgs)        'In        EEPROM書込

            Case "Parallel" 'パラレル設定
                Call Parallel_Sub()                                   'In        パラレル設定

            Case "ScreenCap" ' 画面キャプチャ
                TimScrCap.Enabled = True                              ' In       タイマー処理有効化。

            Case "Print"    '印刷
                Call MnuInSatu_Click(MnuInSatu, New System.EventArgs)     ' In/Out   印刷

            Case "tbExit"   '終了
                Call set_end_Click()                                  ' In       終了

            Case "HomeSet"  'アブソーリセット
                Call HomeSet_Click()                                  ' In        アブソリセット

        End Select  'Case の終了
    End Sub

    '========================================================================================
    '機能　：データグリッドセルクリック時のイベント処理
    '引数　：ARG1     -      in イベントの発生元        
    '   　　：ARG2     -      in 　発生したイベント
    '戻り値：なし
    '========================================================================================
    Private Sub dvgData_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgData.CellClick
        ' Clicking column 0 toggles the tick. An unticked box becomes ticked, shaded dark grey and
        ' counted. A ticked box is cleared, turned white and uncounted only when the cell is not
        ' read-only. Header clicks (row -1) and other columns are ignored.
        If e.RowIndex > -1 Then
            'クリックした場所がチェックBOXの場合BOX内にチェックを入れカウント＋１
            'チェックBOXがクリックされた場合、BOXのチェック状態に応じてカウントを＋１－１する
            If e.ColumnIndex = 0 Then
                If dvgData.Item(e.ColumnIndex, e.RowIndex).Value = False Then
                    dvgData.Item(0, e.RowIndex).Value = True
                    dvgData.Item(0, e.RowIndex).Style.BackColor = Color.DarkGray
                    checksNum += 1
                Else
                    If dvgData.Item(0, e.RowIndex).ReadOnly = False Then
                        dvgData.Item(0, e.RowIndex).Value = False
                        dvgData.Item(0, e.RowIndex).Style.BackColor = Color.White
                        checksNum -= 1
                    End If
                End If
            End If
        End If
    End Sub

    '========================================================================================
    '機能　：データグリッドのセルを編集した後にEnterKey押されたときのイベント処理
    '引数　：ARG1     -      in イベントの発生元        
    '   　　：ARG2     -      in 　発生したイベント
    '戻り値：なし
    '========================================================================================
    Private Sub dvgData_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgData.CellEndEdit
        ' Runs its work only after a value-cell edit with a hooked editor. The key handlers are
        ' removed at once so they are not attached twice on the next edit. A non-empty EditBuf
        ' means an edit was started, so SendOne sends it with StopFlg held and a redisplay is
        ' scheduled.
        If m_EditingControl Is Nothing = False Then
            Dim tmpValue As String = m_EditingControl.Text
            RemoveHandler m_EditingControl.KeyPress, AddressOf m_EditingControl_KeyPress
            RemoveHandler m_EditingControl.PreviewKeyDown, AddressOf m_EditingControl_PreviewKeyDown
            m_EditingControl = Nothing

            '値が変わった時だけ保存処理
            If EditBuf <> "" Then
                StopFlg = True

                Select Case TSCmbExchg.SelectedIndex
                    Case 0  'Bin
                        tmpValue = tmpValue & "b"
                    Case 2  'Hex
                        tmpValue = tmpValue & "h"
                End Select
                SendOne()
                EditBuf = ""
                StopFlg = False
                If Me.IsDisposed = False Then
                    Me.TimReDisp.Enabled = True
                End If
            End If
        End If

    End Sub

    '========================================================================================
    '機能　：データグリッドのセルにFocusが来たときのイベント処理
    '引数　：ARG1     -      in イベントの発生元        
    '   　　：ARG2     -      in 　発生したイベント
    '戻り値：なし
    '========================================================================================
    Private Sub dvgData_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgData.CellEnter
        ' The editor opens on entry only for editable value cells of non-VS rows. KeyDown and
        ' SelectSet also call this handler with Nothing arguments, which it never reads.
        If Me.ActiveControl Is Nothing Then Exit Sub
        If dvgData.CurrentCell Is Nothing Then Exit Sub
        If dvgData.CurrentCell.ColumnIndex = dvgData.Columns("dvgCValue").Index AndAlso dvgData.CurrentCell.ReadOnly = False Then
            Dim i As Integer = dvgData.CurrentCell.RowIndex
            If dvgData.Rows(i).Cells("dvgCType").Value <> "VS" Then
                'データ名がVSでないもの(値がテキストでないもの)は編集モードにする
                CellEditStart()
            End If
        End If
    End Sub

    '========================================================================================
    '機能　：データグリッドのセルを編集モードにする共通処理
    '　　　　（セルへFocus＆マウスクリックの場合）
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Private Sub CellEditStart()
        ' StopFlg keeps this from running again while the cell value is rewritten. The trailing b
        ' (Bin) or h (Hex) is removed so the user edits digits only, for example 1Fh becomes 1F;
        ' the same text is kept in EditBuf.
        If StopFlg = True Then Exit Sub
        StopFlg = True

        Dim oldValue As String
        oldValue = dvgData.CurrentCell.Value
        Select Case TSCmbExchg.SelectedIndex
            Case 0  'Bin
                If oldValue.LastIndexOf("b") = oldValue.Length - 1 Then
                    oldValue = oldValue.Substring(0, oldValue.Length - 1)
                End If
            Case 2  'Hex
                If oldValue.LastIndexOf("h") = oldValue.Length - 1 Then
                    oldValue = oldValue.Substring(0, oldValue.Length - 1)
                End If
        End Select
        dvgData.CurrentCell.Value = oldValue
        EditBuf = oldValue

        dvgData.BeginEdit(True)       '追加変更(クリック２回しないでも入力エリア表示される）

        StopFlg = False
    End Sub

    '========================================================================================
    '機能　：データグリッドのセルからFocusが抜けた時のイベント処理
    '引数　：ARG1     -      in イベントの発生元        
    '   　　：ARG2     -      in 　発生したイベント
    '戻り値：なし
    '========================================================================================
    Private Sub dvgData_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgData.CellLeave
        If Me.ActiveControl Is Nothing Then Exit Sub        '汎用的に必須の記述
        ' Leaving towards the update button keeps the edit so that the button can send it. Leaving
        ' a non-VS value cell anywhere else cancels an open edit, puts back the dvgCOldValue text
        ' and clears EditBuf.
        If Me.ActiveControl.Name = "CmdUpdVal" Then Exit Sub     '送信ボタンを押下
        If dvgData.CurrentCell Is Nothing Then Exit Sub
        If dvgData.CurrentCell.ColumnIndex = dvgData.Columns("dvgCValue").Index Then
            Dim i As Integer = dvgData.CurrentCell.RowIndex
            If dvgData.Rows(i).Cells("dvgCType").Value <> "VS" Then
                '値の変更
                If StopFlg = True Then Exit Sub
                StopFlg = True
                If dvgData.IsCurrentCellInEditMode = True Then
                    dvgData.CancelEdit()
                    dvgData.CurrentCell.Value = dvgData.Rows(i).Cells("dvgCOldValue").Value
                    EditBuf = ""
                End If
                StopFlg = False
            End If
        End If
    End Sub

    '========================================================================================
    '機能　：データグリッドのセルをクリックした時のイベント処理
    '引数　：ARG1     -      in イベントの発生元        
    '   　　：ARG2     -      in 　発生したイベント
    '戻り値：なし
    '========================================================================================
    Private Sub dvgData_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dvgData.CellMouseClick
        ' Ignored while StopFlg is set. Otherwise SelectSet moves the selection to the value cell
        ' or opens the editor.
        If StopFlg = True Then Exit Sub
        SelectSet()
    End Sub

    '========================================================================================
    '機能　：データグリッドのある行が編集モードに入った場合
    '引数　：ARG1     -      in イベントの発生元        
    '   　　：ARG2     -      in 　発生したイベント
    '戻り値：なし
    '========================================================================================
    Private Sub dvgData_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dvgData.EditingControlShowing
        ' Key filtering is hooked only for the value column of non-VS rows. The grid reuses its
        ' editing control, so CellEndEdit must remove the handlers each time.
        If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then
            If dvgData.CurrentCell.ColumnIndex = dvgData.Columns("dvgCValue").Index AndAlso dvgData.CurrentRow.Cells("dvgCType").Value <> "VS" Then
                m_EditingControl = CType(e.Control, DataGridViewTextBoxEditingControl)
                AddHandler m_EditingControl.KeyPress, AddressOf m_EditingControl_KeyPress
                AddHandler m_EditingControl.PreviewKeyDown, AddressOf m_EditingControl_PreviewKeyDown
            End If
        End If
    End Sub

    '========================================================================================
    '機能　：dvgDataがクリックされた時の処理
    '引数　：ARG1     -      in イベントの発生元        
    '   　　：ARG2     -      in 　発生したイベント
    '戻り値：なし
    '========================================================================================
    Private Sub dvgData_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles dvgData.Enter
        ' Entering the grid enables the update button, except when online with a phase that
        ' refuses access.
        If fOnline = True And fComPhase = False Then Exit Sub
        CmdUpdVal.Enabled = True
    End Sub

    '========================================================================================
    '機能　：dvgDataでKeyが押された時の処理
    '引数　：ARG1     -      in イベントの発生元        
    '   　　：ARG2     -      in 　発生したイベント
    '戻り値：なし
    '========================================================================================
    Private Sub dvgData_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dvgData.KeyDown
        ' Up and Down re-run SelectSet; Enter and F2 try to open the editor through CellEnter. All
        ' keys are ignored while StopFlg is set.
        If StopFlg = True Then Exit Sub
        Select Case e.KeyCode
            'カーソルの上下による移動
            Case Keys.Up, Keys.Down
                SelectSet()
            Case Keys.Enter, Keys.F2
                dvgData_CellEnter(dvgData, Nothing)
        End Select
    End Sub

    '========================================================================================
    '機能　：データグリッドにKeyを押された時の処理
    '引数　：ARG1     -      in イベントの発生元        
    '   　　：ARG2     -      in 　発生したイベント
    '戻り値：なし
    '========================================================================================
    Private Sub m_EditingControl_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Which characters are allowed depends on the base: 0 Bin accepts 0 and 1; 1 Dec accepts
        ' digits and minus; 2 Hex accepts digits and A to F in either case. Backspace is accepted
        ' when text exists; every other character is refused. The length limit iMax is 32 for Bin,
        ' 8 for Hex and 11 for Dec, compared with the text before the key is added.
        Dim i As Integer = dvgData.CurrentCell.RowIndex
        Dim iMode As Integer = TSCmbExchg.SelectedIndex
        Dim iMax As Integer
        Select Case iMode
            Case 0  'Bin
                iMax = &H20
            Case 2  'Hex
                iMax = 8
            Case Else  'Dec
                iMax = 11   '最大値の桁数
        End Select
        Dim c As DataGridViewTextBoxEditingControl = DirectCast(sender, DataGridViewTextBoxEditingControl)
        Select Case e.KeyChar.ToString()
            Case "0", "1"
                If c.Text.Length > iMax Then
                    e.Handled = True
                End If
            Case "2" To "9"
                If iMode = 0 OrElse c.Text.Length > iMax Then
                    e.Handled = True
                End If
            Case "-"
                If iMode <> 1 OrElse c.Text.Length > iMax Then
                    e.Handled = True
                End If
            Case "A" To "F", "a" To "f"
                If iMode <> 2 OrElse c.Text.Length > iMax Then
                    e.Handled = True
                End If
            Case vbBack
                If c.Text.Length = 0 Then
                    e.Handled = True
                End If
            Case Else
                e.Handled = True
        End Select
    End Sub

    '========================================================================================
    '機能　：データグリッド内キーコードがReturn・Escapeだった場合の処理
    '引数　：ARG1     -      in イベントの発生元        
    '   　　：ARG2     -      in 　発生したイベント
    '戻り値：なし
    '========================================================================================
    Private Sub m_EditingControl_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        ' Return ends the edit, which raises CellEndEdit and sends the value. Escape puts back
        ' EditBuf, the digits present when editing began.
        If e.KeyCode = Windows.Forms.Keys.Return Then
            dvgData.EndEdit()
            Exit Sub
        End If
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            m_EditingControl.Text = EditBuf
        End If
    End Sub

    ''' <summary>
    ''' Looks at the first selected row. If the current cell is in the check box column, that cell
    ''' is selected. If the value cell is already selected, the editor is opened; otherwise the
    ''' value cell is selected. Returns False only when an exception was caught, such as when there
    ''' is no current cell.
    ''' </summary>
    Private Function SelectSet() As Boolean
        SelectSet = True
        Try
            For lR As Integer = 0 To dvgData.RowCount - 1
                With dvgData.Rows(lR)
                    If .Selected = True Then
                        If dvgData.CurrentCell.ColumnIndex = 0 Then
                            .Cells(0).Selected = True
                        ElseIf .Cells("dvgCValue").Selected = True Then
                            dvgData_CellEnter(dvgData, Nothing)
                        Else
                            .Cells("dvgCValue").Selected = True
                        End If
                        Exit For
                    End If
                End With
            Next
        Catch ex As Exception
            SelectSet = False
        End Try
    End Function

    '========================================================================================
    '機能　：dvgDataの表示をDec/Hex/Binのいずれかに変更する
    '引数　：ARG1     -      in イベントの発生元        
    '   　　：ARG2     -      in 　発生したイベント
    '戻り値：なし
    '========================================================================================
    Private Sub TSCmbExchg_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSCmbExchg.DropDownClosed
        ' Changing the base cancels any open edit and redraws every row's value and range in the
        ' new base. It also resets dvgCOldValue, so a later cancel or StrToInt call sees text in
        ' the same base.
        If dvgData.IsCurrentCellInEditMode = True Then dvgData.CancelEdit()
        For lR As Integer = 0 To GLB_GP_ParaCount - 1
            dvgData.Rows(lR).Cells("dvgCValue").Value = DNtoHN(GLB_GP_Para(lR).Value, lR, True)   '数値データをDec/Hex/Binに変換
            dvgData.Rows(lR).Cells("dvgCMin_Max").Value = RangeInfo(GLB_GP_Para(lR).Min, GLB_GP_Para(lR).Max, lR)  'Dec, Hexの表示変更（最大最小)
            dvgData.Rows(lR).Cells("dvgCOldValue").Value = dvgData.Rows(lR).Cells("dvgCValue").Value   'Cancel時用に記憶
        Next lR
        dvgData.Focus()
    End Sub

    '========================================================================================
    '機能　：ReadFromプロパティのセット処理
    '引数　：ARG1　    -　セットする状態
    '　　　：ARG2　    -　セットする際のファイル名（ObjSet.toFileの場合のみ使用する）
    '戻り値：なし
    '========================================================================================
    Public Sub SetObjectStatus(ByVal State As ObjSet, Optional ByVal fname As String = "")
        'Status変更のため全ての処理で使用したい内容を含める
        GLB_Obj_Status.ReadFrom = State
        ' Any source other than the device clears both sync flags. The device source sets them
        ' only when the form is hidden or a node other than Extraction is selected, since an
        ' extraction read covers only ticked rows. ReadName is the text ReadFromChange puts in the
        ' title.
        Select Case State
            Case ObjSet.toAmp
                GLB_Obj_Status.ReadName = rm.GetString("ModPop_ModPop_POP_SetStat_FromAMP")
                'フォーム非表示中、または抽出リスト以外のノードを表示中は同期済みとする
                If Me.Visible = False OrElse trvObject.SelectedNode.Text <> m_ExtText Then
                    GLB_ParaSync = True
                    GLB_ParaSyncSys = True
                End If
            Case ObjSet.toFile
                GLB_Obj_Status.ReadName = fname
                GLB_ParaSync = False
                GLB_ParaSyncSys = False
            Case ObjSet.toDef
                GLB_Obj_Status.ReadName = rm.GetString("ModPop_ModPop_POP_SetStat_Def")
                GLB_ParaSync = False
                GLB_ParaSyncSys = False
            Case ObjSet.toBefore
                GLB_Obj_Status.ReadName = rm.GetString("FrmAxis_FrmAxis_Set232Axis_ChangeID")
                GLB_ParaSync = False
                GLB_ParaSyncSys = False
            Case Else
                GLB_Obj_Status.ReadName = rm.GetString("FrmMonitor_FrmMonitor_NoSelect")
                GLB_ParaSync = False
                GLB_ParaSyncSys = False
        End Select

    End Sub

    '========================================================================================
    '機能　：ReadFromに変更があった時のJOB
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Private Sub ReadFromChange()
        If Me.IsDisposed = True Then
            Exit Sub
        End If

        ' The title is frmName followed by the source name in parentheses. The warning timer is
        ' skipped when ComResume is set. The redisplay timer is not started while StopFlg is held,
        ' as during Load.
        Me.Text = frmName & "(" & GLB_Obj_Status.ReadName & ")"
        If com.ComResume = False Then
            TimDispMessage.Enabled = True
        End If
        If StopFlg = False Then TimReDisp.Enabled = True '< onload で処理する
    End Sub

    '========================================================================================
    '機能　：ツリー表示・非表示ボタン押下時の処理
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Private Sub btnTreeView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTreeView.Click
        ' The Static SplitterDistance keeps the tree width between hide and show, starting at 122
        ' like the constructor. Hiding sets the minimum and the distance to 0, uses a 1-pixel
        ' fixed splitter and saves the width. Showing restores the constructor values and the
        ' saved width. The button text records the current state.
        Static SplitterDistance As Integer = 122
        If btnTreeView.Text = "Disp TreeView" Then
            SplitContainer2.IsSplitterFixed = False
            SplitContainer2.Panel1MinSize = 100
            SplitContainer2.Panel2MinSize = 500
            SplitContainer2.SplitterWidth = 4
            SplitContainer2.SplitterDistance = SplitterDistance
            btnTreeView.Text = "Close TreeView"
        Else
            SplitterDistance = SplitContainer2.SplitterDistance
            SplitContainer2.Panel1MinSize = 0
            SplitContainer2.SplitterDistance = 0
            SplitContainer2.SplitterWidth = 1
            SplitContainer2.IsSplitterFixed = True
            btnTreeView.Text = "Disp TreeView"
        End If
    End Sub

    '========================================================================================
    '機能　：ツリー選択がかわった時の処理
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Private Sub trvObject_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvObject.AfterSelect
        ' Re-applies the row filter for the new node. StopFlg blocks re-entry while the grid
        ' changes, and selections made by code while StopFlg is already set are ignored.
        If StopFlg = True Then Exit Sub
        StopFlg = True
        SetObjVisible()         'オブジェクトデータの表示範囲設定
        dvgData.Refresh()
        trvObject.Focus()
        StopFlg = False
    End Sub

    '========================================================================================
    '機能　：操作ロック処理
    '引数　：TRUE:ロック解除  FALSE:ロック
    '戻り値：なし
    '========================================================================================
    Private Sub SwitchingFormEnabled(ByVal SetAble As Boolean)
        ' Locks or unlocks the toolbar, main menu, tree, grid and tree button together. When
        ' online, the update button also requires fComPhase.
        ToolStrip1.Enabled = SetAble
        Panaterm.MainMenu1.Enabled = SetAble
        If fOnline = True Then
            CmdUpdVal.Enabled = fComPhase And SetAble
        Else
            CmdUpdVal.Enabled = SetAble
        End If
        btnTreeView.Enabled = SetAble
        trvObject.Enabled = SetAble
        dvgData.Enabled = SetAble
    End Sub

    '========================================================================================
    '機能　：画面キャプチャ処理
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Private Sub TimScrCap_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimScrCap.Tick

        ' Disabled first, so one press produces one capture of the form's size, position and
        ' window state.
        Me.TimScrCap.Enabled = False ' 呼ばれた度に無効にする

        GetScreen(Me.Size, Me.Location.Y, Me.Location.X, Me.WindowState)
    End Sub

    '========================================================================================
    '機能　：終了確認処理
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Private Sub FrmObjectMonitor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' The Static flag is kept per form instance: the first close request passes and sets it,
        ' and any later request on this instance is cancelled.
        Static cancel1 As Boolean = False

        If cancel1 = True Then
            e.Cancel = True
            Exit Sub
        End If

        cancel1 = True

    End Sub

    '========================================================================================
    '機能　：終了確認処理
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Private Sub set_end_Click()
        Me.Close()                         ' In       終了
    End Sub

    'フォームが外部要因で閉じられる場合のFormClosingEventのキャンセルが不可のため
    '一部処理をFormClosedに移動
    '========================================================================================
    '機能　：終了処理
    '引数　：なし
    '戻り値：なし
    '========================================================================================
    Private Sub FrmObjectMonitor_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The timers are stopped before saving, so none fires on the closing form. The extraction
        ' list is then saved, which may also trigger the implicit EEPROM write.
        TimDispMessage.Enabled = False
        TimReDisp.Enabled = False
        TimScrCap.Enabled = False
        SaveExtractionFunc()                    'ユーザーファイルに抽出リストを保存  
    End Sub

    Public Sub ConnectError()
        ' On a connection error, the ticked rows are copied into ExtractionList so that a later
        ' rebuild can restore them.
        SetExtractionObj("Write")
    End Sub
    Public Sub ConnectEnd()
        ' After disconnection the form is offline with fComPhase True, so editing stays allowed.
        ' The source becomes toBefore, which clears the sync flags; the phase display resets to
        ' "-", and the grid is redrawn by the timer.
        fComPhase = True
        fOnline = False
        'オンラインじゃなくなった場合読込方法を変更する
        SetObjectStatus(ObjSet.toBefore)
        SetEsmCondition()                                           'ESM値取得および通信実行可否の設定
        ReadFromChange()
    End Sub

    Public Sub ConnectResume()
        ' On resume, device data is read again. Any other source is relabelled toBefore and the
        ' title is updated.
        If GLB_Obj_Status.ReadFrom <> ObjSet.toAmp Then
            SetObjectStatus(ObjSet.toBefore)
            ReadFromChange()    'form　Title変更
        Else
            GPPrmRecve()              ' In         パラメータ読込み
        End If
    End Sub

#Region "メニュー処理"
    '========================================================================================
    '機能　：「ファイル」を押した場合に発生するメソッドを記載する
    '引数　：　イベントの発生元 
    '戻り値：なし
    '========================================================================================
    Private Sub MnuFil_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFil.DropDownOpening
        ' The main window sets the File menu items for this form as the menu opens.
        Panaterm.MnuFilEnable(Me)
    End Sub

    '========================================================================================
    '機能　：「保存」を押した場合に発生するメソッドを記載する
    '引数　：　イベントの発生元 
    '戻り値：なし
    '========================================================================================
    Private Sub MnuObjHozon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuObjHozon.Click
        ' Saving first asks for a comment; the save goes on only if the test on GLB_OK below
        ' passes.
        Call CommentSet()                                                         'In         コメント設定
        ' Not is applied to GLB_OK before converting, so only True (or -1) lets the save continue;
        ' 0 or False stops it.
        If CBool(Not GLB_OK) Then Exit Sub
        SwitchingFormEnabled(False)                                               'In         操作停止
        Call ObjectCsvSave_Click()                                                'In         オブジェクトコメント保存
        SwitchingFormEnabled(True)                                                'In         操作実行可
    End Sub

    '========================================================================================
    '機能　：「読込」を押した場合に発生するメソッドを記載する
    '引数　：　イベントの発生元 
    '戻り値：なし
    '========================================================================================
    Private Sub MnuObjYomidashi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuObjYomidashi.Click
        Call ObjectCsvRead_Click()        ' In/Out    オブジェクトコメント読込み
    End Sub

    '========================================================================================
    '機能　：「サーボ-＞PC」を押した場合に発生するメソッドを記載する
    '引数　：　イベントの発生元 
    '戻り値：なし
    '========================================================================================
    Private Sub MnuObjZyushin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuObjZyushin.Click
        Call GPPrmRecve()         ' GPパラメータ読込み
    End Sub

    '========================================================================================
    '機能　：「PC-＞サーボソフト」を押した場合に発生するメソッドを記載する
    '引数　：　イベントの発生元 
    '戻り値：なし
    '========================================================================================
    Private Sub MnuObjSoushin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuObjSoushin.Click
        ' The phase is checked again just before sending; a refused phase stops the send.
        If SetEsmCondition() = False Then Exit Sub 'In         PC->サーボ転送前通信状態確認
        GPPrmSend()       'In         サーボ全GPパラメータ転送
    End Sub

    '========================================================================================
    '機能　：「サーボソフト-＞EEPROM書込」を押した場合に発生するメソッドを記載する
    '引数　：　イベントの発生元 
    '戻り値：なし
    '========================================================================================
    Private Sub MnuEepromKakikomi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuEepromKakikomi.Click
        ' The EEPROM write is likewise refused unless the phase, read again now, allows it.
        If SetEsmCondition() = False Then Exit Sub
        Call EEP_Click()             'In         EEPROM書込み
    End Sub

    '印刷
    Private Sub MnuInSatu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuInSatu.Click
    End Sub
    '========================================================================================
    '機能　：「画面キャプチャ」を押した場合に発生するメソッドを記載する
    '引数　：　イベントの発生元 
    '戻り値：なし
    '========================================================================================
    Private Sub MenuScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuScreen.Click
        TimScrCap.Enabled = True                                              ' 画面キャプチャ
    End Sub
    '========================================================================================
    '機能　：「コメント編集」を押した場合に発生するメソッドを記載する
    '引数　：　イベントの発生元 
    '戻り値：なし
    '========================================================================================
    Private Sub MnuHensyuComment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuHensyuComment.Click
        Call CommentSet()         ' In       コメント設定
    End Sub

    '========================================================================================
    '機能　：「規定値」を押した場合に発生するメソッドを記載する
    '引数　：　イベントの発生元 
    '戻り値：なし
    '========================================================================================
    Private Sub MnuObjKiteiti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuObjKiteiti.Click
        ' ComResume is cleared before the confirmation, so a communication resume during the
        ' dialog is detected. Defaults are then loaded through ObjectDefRead_Click.
        com.ComResume = False
        If (Not UTY_Sure(rm.GetString("FrmPara_FrmPara_MnuPrmKiTeiChi_Click_Eliminate").ToString, "よろしいですか？")) Then Exit Sub
        '通信フェーズ確認

        If com.ComResume = True Then
            If GLB_CommType = EnumCommType.usewifi Then
                MsgBox(rm.GetString("CommunicationResumeError_Wifi"), , Nothing)
            Else
                MsgBox(rm.GetString("CommunicationResumeError"), , Nothing)
            End If
            Exit Sub
        End If
        ObjectDefRead_Click()
    End Sub

    '========================================================================================
    '機能　：「ホームポジション確認」を押した場合に発生するメソッドを記載する
    '引数　：　イベントの発生元 
    '戻り値：なし
    '========================================================================================
    Private Sub HomeSet_Click()
        Dim norgVal As Integer
        Dim nindex As Integer

        '確認操作
        If Not (UTY_Sure(rm.GetString("FrmObjectMonitor_MnuObjZyuShin_Click_Eliminate"), "よろしいですか？")) Then Exit Sub
        '制御画面でオブジェクトエディット押下場合はノードの位置を先頭へ
        If trvObject.SelectedNode.Text = m_ExtText Then
            ' Leaving the Extraction node makes GPPrmRecve read every object, so the three home
            ' offset objects are fresh whether ticked or not.
            trvObject.SelectedNode = trvObject.Nodes(0)
        End If
        'サーボ操作
        GPPrmRecve()         ' GPパラメータ読込み

        Dim msgText As String
        ' The new value is computed only if the read left the phase usable. On failure,
        ' CalcHomeOffsetValue's message is shown and nothing is sent.
        If fComPhase = True Then
            msgText = ""    'エラーメッセージ
            If CalcHomeOffsetValue(nindex, norgVal, msgText) = False Then
                MsgBox(msgText)
                Exit Sub
            End If
            '最終確認
            msgText = rm.GetString("FrmObjectMonitor_HomeSet_ValueCheck_Msg")
            msgText = Replace(msgText, "%MAIN%", GLB_GP_Para(nindex).MainIndex)
            msgText = Replace(msgText, "%SUB%", GLB_GP_Para(nindex).SubIndex)
            msgText = Replace(msgText, "%VALUE%", norgVal)

            '警告＆最終確認
            com.ComResume = False
            If UTY_Sure(msgText, "よろしいですか？") = True Then
                ' ComResume was cleared before the final confirmation. A resume during it, or
                ' being offline, aborts the send.
                If com.ComResume = True Or fOnline = False Then
                    MsgBox(rm.GetString("CommunicationResumeError"))
                    Exit Sub
                End If

                'データ設定
                dvgData.Rows(nindex).Cells("dvgCValue").Value = DNtoHN(norgVal.ToString(), nindex, True)    '数値データをDec/Hex/Binに変換
                ' The value is written into the grid cell in the current display base and the row
                ' is selected, because SendOne reads and converts the first selected row's text.
                dvgData.Rows(nindex).Selected = True

                'サーボ操作（サーボ通信処理関数）
                SendOne()

                If fComPhase = True AndAlso Me.IsDisposed = False Then 'フォームが破棄されていない場合
                    TimReDisp.Enabled = True                           'データグリッドビューにて表示更新
                End If
            End If
        End If
    End Sub

    '========================================================================================
    '機能　：アブソリセット目標値再計算処理
    '引数　：　ARG1 - idx  : VS先頭データのIndex 
    '     　：  ARG2 - Val  : 再計算後の目標値
    '　　　：  ARG3 - errMsg : エラーメッセージ
    '戻り値：エラーがなければ:true　あればFalse
    '========================================================================================
    Private Function CalcHomeOffsetValue(ByRef ret_index As Integer, ByRef ret_value As Integer, ByRef errMsg As String) As Boolean
        Dim ni As Integer
        Dim CngV As Long
        Dim orgV As Long
        Dim setV As Long
        Dim maxV As Long
        Dim minV As Long
        Dim indexV As Integer = -1
        Dim indexI As Integer = -1
        Dim indexO As Integer = -1

        'Indexを取得
        For ni = 0 To GLB_GP_ParaCount - 1
            ' Finds the rows matching GLB_OBJ_HomeOffset entries 0, 1 and 2 by their four keys,
            ' keeping the first match for each and stopping once all three are found. If any is
            ' missing, an error message is returned.
            With GLB_OBJ_HomeOffset(0)
                If indexV < 0 AndAlso GLB_GP_Para(ni).MainIndex = .MainIndex And GLB_GP_Para(ni).SubIndex = .SubIndex And GLB_GP_Para(ni).Assort = .Assort And GLB_GP_Para(ni).No = .No Then
                    indexV = ni
                End If
            End With
            With GLB_OBJ_HomeOffset(1)
                If indexI < 0 AndAlso GLB_GP_Para(ni).MainIndex = .MainIndex And GLB_GP_Para(ni).SubIndex = .SubIndex And GLB_GP_Para(ni).Assort = .Assort And GLB_GP_Para(ni).No = .No Then
                    indexI = ni
                End If
            End With
            With GLB_OBJ_HomeOffset(2)
                If indexO < 0 AndAlso GLB_GP_Para(ni).MainIndex = .MainIndex And GLB_GP_Para(ni).SubIndex = .SubIndex And GLB_GP_Para(ni).Assort = .Assort And GLB_GP_Para(ni).No = .No Then
                    indexO = ni
                End If
            End With
            If indexV > -1 And indexI > -1 And indexO > -1 Then
                Exit For
            End If
        Next

        If indexV < 0 Or indexI < 0 Or indexO < 0 Then
            errMsg = rm.GetString("FrmObjectMonitor_HomeSet_TargetObj_Error_Msg")
            Return False
        End If

        'リニアスケールを使用し、2相パルスを選択している場合警告を出す
        If GLB_OBJ_HomeOffset(2).Index = 2 Then
            ' The Index of entry 2 selects a check on that object's value. For Index 2, a value of
            ' "1" is refused. For Index 3, only "2", "6", "8" or "9" are accepted. Other Index
            ' values skip the check.
            If GLB_GP_Para(indexO).Value = "1" Then
                errMsg = rm.GetString("FrmObjectMonitor_HomeSet_EncSetup_Error_Msg")
                errMsg = Replace(errMsg, "%MAIN%", GLB_GP_Para(indexO).MainIndex)
                errMsg = Replace(errMsg, "%SUB%", GLB_GP_Para(indexO).SubIndex)
                Return False
            End If
        ElseIf GLB_OBJ_HomeOffset(2).Index = 3 Then
            If Not (GLB_GP_Para(indexO).Value = "2" Or GLB_GP_Para(indexO).Value = "6" Or GLB_GP_Para(indexO).Value = "8" Or GLB_GP_Para(indexO).Value = "9") Then
                errMsg = rm.GetString("FrmObjectMonitor_HomeSet_LinearSetup_Error_Msg")
                errMsg = Replace(errMsg, "%MAIN%", GLB_GP_Para(indexO).MainIndex)
                errMsg = Replace(errMsg, "%SUB%", GLB_GP_Para(indexO).SubIndex)
                Return False
            End If
        End If

        'ホームポジションオフセットの値とエンコーダフィードバックパルス数を取得
        orgV = CLng(GLB_GP_Para(indexV).Value)
        ' The target is entry 0's value minus entry 1's value.
        setV = CLng(GLB_GP_Para(indexI).Value)

        'ホームポジションオフセットの境界値を取得し、境界値を超える場合、その分を折り返す
        maxV = CLng(GLB_GP_Para(indexV).Max)
        ' A difference beyond entry 0's Min and Max is wrapped once. With Min -1000 and Max 1000,
        ' 500 - (-800) = 1300 becomes -1000 + 300 = -700, and -1300 becomes 1000 - 300 = 700.
        minV = CLng(GLB_GP_Para(indexV).Min)
        CngV = orgV - setV
        If CngV > maxV Then CngV = minV + (CngV - maxV)
        If CngV < minV Then CngV = maxV + (CngV - minV)

        '送信するインデックスと目標値を取得
        ret_index = indexV
        ret_value = CngV
        Return True
    End Function

    'PCへのデータドロップを許可
    Private Sub FrmObjectMonitor_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragEnter
        'ファイルのドラッグのときは、ドロップを許可する
        If Read.Enabled = False Then 'AMP接続がない場合無効にする
            ' A drop is accepted only while the Read button is enabled and exactly one file is
            ' dragged.
            e.Effect = DragDropEffects.None
            Exit Sub
        End If
        If e.Data.GetDataPresent(DataFormats.FileDrop) AndAlso e.Data.GetData(DataFormats.FileDrop).Length = 1 Then
            e.Effect = DragDropEffects.All
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    'PCへのデータドロップ即時反映
    Private Sub FrmObjectMonitor_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragDrop
        Me.Activate()

        Dim fileName As String = ""
        Dim fileNames() As String
        Dim tmpCpuVer() As VerType
        Dim tmpCpuVerExt() As VerTypeExt
        Dim tmpMotModel As MotType
        Dim resultRead As Boolean = False

        'ドロップされたすべてのファイル名を取得する
        fileNames = e.Data.GetData("FileDrop", False)
        '複数ファイルが多重実行された場合、バージョンがCloneで戻らないため常に全初期にするように変更
        tmpCpuVer = GLB_CpuVer.Clone()                                       ' In         データ用CPUバージョン
        tmpCpuVerExt = GLB_CpuVerExt.Clone()                                 ' In         データ用CPUバージョン(GPPは0Xから何Xまで)
        tmpMotModel = GLB_MotModel.Clone()                                   ' In         CPUバージョンに対応するモータモデル

        ' The version and motor-model globals are backed up and cleared, as in
        ' ObjectCsvRead_Click. The Finally restores them when online or when the load did not
        ' succeed, including the early exits for a wrong extension or series, and always unlocks
        ' the form.
        For lR As Integer = 0 To 2 '0～2
            GLB_CpuVer(lR).Initialize()                                         ' In         データ用CPUバージョン
        Next
        For lR As Integer = 0 To GLB_CpuVerExtCount
            GLB_CpuVerExt(lR).Initialize()                                      ' In         データ用CPUバージョン
        Next
        GLB_MotModel.Initialize()
        Try
            'ファイル選択
            fileName = fileNames(0)
            SwitchingFormEnabled(False)                                          ' In         操作停止

            ' Only the .obj5 extension is accepted; any other shows a read error.
            If System.IO.Path.GetExtension(fileName) <> ".obj5" Then             '正しい拡張子（*.obj5）であるか
                'ファイル読込エラー
                MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different"), , rm.GetString("ReadError"))
                Exit Sub
            End If

            ' When Fil_SerieseCheck returns False, the load stops; the Finally still restores the
            ' globals and unlocks the form.
            If Not DefFil.Fil_SerieseCheck(fileName) Then Exit Sub       'In         シリーズチェック（シリーズが異なった場合は中断する）

            '書込み
            Dim BakCommentFlg As Boolean = False
            resultRead = CsvFil.FIL_CSVLoadName(fileName, False, BakCommentFlg, 4) 'In        TRUEで 読込だけ, FALSEで 読込み＆コメント表示
            If resultRead = True Then
                ' The source label is the file name after the last backslash.
                SetObjectStatus(ObjSet.toFile, fileName.Substring(fileName.LastIndexOf("\") + 1))
                'オンライン以外の処理
                ReadFromChange()    'form　Title変更
                SetEsmCondition()                                           'ESM値取得および通信実行可否の設定
            Else
                MsgBox(rm.GetString("ReadingFailed").ToString, 0 + 0, rm.GetString("ReadError"))
            End If

            'resultReadがTrue:読み込み成功,false:読み込み失敗
            'オンライン時にファイルを開いても、元データに戻さず表示されるため、失敗した時のみ下記の確認を行う

        Catch ex As Exception
            MsgBox(rm.GetString("ReadingFailed").ToString, 0 + 0, rm.GetString("ReadError"))
        Finally
            '取得した初期化バージョンを戻す
            If fOnline = True Or resultRead = False Then
                GLB_CpuVer = tmpCpuVer.Clone()                                       ' Out        データ用CPUバージョン
                GLB_CpuVerExt = tmpCpuVerExt.Clone()                                 ' In         データ用CPUバージョン
                GLB_MotModel = tmpMotModel.Clone()                                   ' Out        CPUバージョンに対応するモータモデル
            End If
            SwitchingFormEnabled(True)                                           ' In         操作実行可
        End Try

    End Sub

    '========================================================================================
    '機能　：「パラレル設定」を押した場合に発生するメソッドを記載する
    '引数　：　イベントの発生元 
    '戻り値：なし
    '========================================================================================
    Private Sub Parallel_Sub()
        ' On Error Resume Next makes any error in this routine continue at the next statement. The
        ' chosen path is stored in GLB_OBJ_File rather than passed to the list dialog.
        On Error Resume Next                 'メディアオープン時キャンセル時,例外メッセージが起きるため追加
        com.ComResume = False

        Dim Path1 As String
        Dim frmPrmSel1 As New FrmPrmSel
        Path1 = frmPrmSel1.Exec("obj", "obj", rm.GetString("FrmObjectMonitor_FrmPrmSel_Exec_FileType"), PrmSelDefault.MyDocu)
        frmPrmSel1.Dispose()
        ' An empty path means the chooser was cancelled.
        If Path1 = "" Then Exit Sub
        GLB_OBJ_File = Path1                                        '注)そのままパラメータとして呼び出すとファイル名が取得できない

        ' ComResume was cleared before the chooser opened. A resume during it aborts with a Wi-Fi
        ' or a general message, depending on GLB_CommType.
        If com.ComResume = True Then
            If GLB_CommType = EnumCommType.usewifi Then
                MsgBox(rm.GetString("CommunicationResumeError_Wifi"), , Nothing)
            Else
                MsgBox(rm.GetString("CommunicationResumeError"), , Nothing)
            End If
            Exit Sub
        End If

        SwitchingFormEnabled(False)

        ' The parallel list dialog runs modally while this form is locked.
        Dim FrmObjectParallelItiran1 As New FrmObjectParallelItiran
        FrmObjectParallelItiran1.Exec()
        FrmObjectParallelItiran1.Dispose()

        SwitchingFormEnabled(True)

    End Sub

#End Region

End Class
End Namespace
