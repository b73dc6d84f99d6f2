' Shows, checks and stores the functions assigned to general-purpose input (DI) and output (DO)
' pins, using one grid for each. GetAmpData unpacks each pin's parameter value into position,
' speed and torque bytes and resolves them against the selection tables.
' GetGridINData/GetGridOUTData copy those pins into GridDataIN/GridDataOUT, and the *Data2 methods
' write them into the grids. Double-clicking a row publishes its pin through the shared g_Get*
' fields and opens an editing form, then FrmAssign_Activated redraws and reselects it. OK runs
' InputErrorCheck and OutputErrorCheck, writes the assignment CSV, then saves a parameter file
' offline or sends and stores the values online.
Namespace Project1
Partial Public Class FrmAssign
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Pin number of the input row last double-clicked, or -1 when none. It is Public Shared, so it
    ''' outlives this instance and is visible to other forms. GetDataRestoration uses it to reselect
    ''' that row after the grids are rebuilt.
    ''' </summary>
    Public Shared g_GetNo As Integer = -1
    ''' <summary>
    ''' Pin numbers of the output row last double-clicked, one per '/'-separated part of its display
    ''' name. For "3/4 (X)" it holds the pins for 3 and 4. Element 0 is -1 when no row matched, and
    ''' the field stays Nothing until the first output double-click.
    ''' </summary>
    Public Shared g_GetOUTNo As Integer()
    ''' <summary>
    ''' Text copy of g_GetOUTNo(0), set only when that value is a real pin. Blank means
    ''' GetDataRestoration has no output row to reselect.
    ''' </summary>
    Public Shared g_GetStrNo As String = ""

    ''' <summary>
    ''' Outer width and height set in the constructor, so the form always opens at 813 by 575
    ''' whatever the designer size is.
    ''' </summary>
    Private Enum Form_Size As Integer
        Width = 813
        Height = 575
    End Enum
    ''' <summary>
    ''' Column width bounds shared by both grids. min is given to every column as MinimumWidth. The
    ''' other members are floors applied after a width has been derived from the grid width, and the
    ''' output grid uses the dvgCO* members.
    ''' </summary>
    Private Enum dvgInpData_Min As Integer
        min = 5
        dvgCINo = 60
        dvgCIPoint = 60
        dvgCIPosition = 120
        dvgCISeed = 120
        dvgCIToruku = 120
        dvgCONo = 60
        dvgCOPosition = 120
        dvgCOSeed = 120
        dvgCOToruku = 120
    End Enum

#Region "フォーム値の更新 FrmAssign_Activated()"
    ''' <summary>
    ''' Redraws both grids after a child editing form closes. With p_ReDisp True the GridData arrays
    ''' are overwritten in place rather than rebuilt, so they must already hold an entry for every
    ''' shown pin from an earlier full build. StopFlg stays True throughout, so the CellEnter
    ''' handlers ignore the selection changes made here. GetDataRestoration then reselects the pin
    ''' recorded in the shared fields.
    ''' </summary>
    Private Sub FrmAssign_Activated()
        If Not StopFlg AndAlso LoadFlg Then
            StopFlg = True

            GetGridINData(True, True)
            GetGridINData2(True)
            GetGridOUTData(True, True)
            GetGridOUTData2(True)

            GetDataRestoration()
            CmdOk.Focus()
            StopFlg = False
        End If
    End Sub
#End Region

    ''' <summary>
    ''' One grid row of pin data, copied from GLB_PinAssign by GetGridINData/GetGridOUTData. PinNo
    ''' and SetPinNo of -1 mean no pin and no paired pin. Point is the contact kind that
    ''' GetGridINData2 shows as A, B or always text for 0, 1 and 2. Sign comes from
    ''' GLB_PhysicalSignal, not from GLB_PinAssign.
    ''' </summary>
    Private Structure GridPara
        Public PinNo As Integer             'ピン№
        Public DispPinNo As String          'ピンナンバー(表示用)
        Public Sign As String               'サイン名
        Public NoSetFlg As Boolean          '割付済フラグ
        Public CommunicationKind As String  '通信区分
        Public Irrever As Boolean           '汎用ピンか
        Public SetPinNo As Integer          '割付済みピン№
        Public DispSetPinNo As String       '割付済みピン№(表示用)
        Public Point As Integer             '機能重複している場合の機能番号
        Public Position As Glb0.PinNameSelection      '位置付け
        Public Speed As Glb0.PinNameSelection        '速度
        Public Toruku As Glb0.PinNameSelection       'トルク
        Public FullColse As Glb0.PinNameSelection    'フルクロ
        Public Value As Integer             '割付けられている機能
#Region "初期化処理 Initialize()"
        ''' <summary>
        ''' Resets a row to the empty state that the grid builders test for. A PinNo of -1 in entry
        ''' 0 leaves the grid disabled. Only the sign and name of the four function sub-records are
        ''' cleared; their No, Point and Value keep whatever they held.
        ''' </summary>
        Public Sub Initialize()
            PinNo = -1
            DispPinNo = ""
            Sign = ""
            NoSetFlg = True
            CommunicationKind = ""
            Irrever = False
            SetPinNo = -1
            DispSetPinNo = ""
            Point = -1
            Position.CommunicationSign = ""
            Position.CommunicationName = ""
            Speed.CommunicationSign = ""
            Speed.CommunicationName = ""
            Toruku.CommunicationSign = ""
            Toruku.CommunicationName = ""
            FullColse.CommunicationSign = ""
            FullColse.CommunicationName = ""
        End Sub
#End Region

    End Structure

    '新規追加
    Private m_GetInNo As Integer = -1                               '入力ピン選択フォーム遷移先（カレントレコード）
    Private m_GetOutNo As Integer = -1                              '出力ピン選択フォーム遷移先（カレントレコード）
    ''' <summary>
    ''' True from the start of FrmAssign_Load until FormClosed. While it is False the event handlers
    ''' and PrmYomiDashi's final redraw do nothing.
    ''' </summary>
    Private LoadFlg As Boolean = False      'フォームロード完了フラグ(True:ロード完了）
    ''' <summary>
    ''' Set True while the form fills or redraws the grids. CellEnter, KeyDown and SizeChanged then
    ''' return at once instead of recording selections of rows that are being rewritten.
    ''' </summary>
    Private StopFlg As Boolean
    ''' <summary>
    ''' 0 while DispPinData lays out the grids for the first time and 1 afterwards. When it is
    ''' non-zero the grid builders create two placeholder rows fewer (see GetGridINData).
    ''' </summary>
    Private GridStartFlg As Integer     'データグリッドビュー初期設定中フラグ
    ''' <summary>
    ''' TabFlg is set by the KeyDown handlers for Tab, MoveFlg for Left/Right. The next CellEnter
    ''' sees the flag, restores the row selection saved earlier instead of recording a new one, and
    ''' clears the flag.
    ''' </summary>
    Private TabFlg As Boolean           'Tabキーが押された場合:True
    Private MoveFlg As Boolean          'Left,Rightキーが押された場合:True
    ''' <summary>
    ''' Raised when an editing form is opened by double-click and cleared after a successful save or
    ''' send. While it is True, closing the form asks for confirmation.
    ''' </summary>
    Private ChangeFlg As Boolean = False        '編集後True

    ''' <summary>
    ''' Row index last recorded by GetGridActivateGet for each grid, -1 when no row was selected.
    ''' GetGridRestoration reselects this index.
    ''' </summary>
    Private m_InSet, m_OutSet As Integer    '選択位置（dvgInpData,dvgExpData)
    ''' <summary>
    ''' Holds "IN" or "OUT" after a key press in that grid and "" otherwise. CellEnter passes it to
    ''' the selection helpers, which ignore any other value. Bookkeeping therefore happens only for
    ''' cell changes that follow a key press, and every CellEnter resets it to "".
    ''' </summary>
    Private m_InOut As String           'IN :入力、OUT:出力更新中
    ''' <summary>
    ''' True when com.PTM was non-zero at load or after ConnectResume. It decides between sending
    ''' and file saving in CmdOk_Click, and whether GetAmpData and SetAmpData contact the device at
    ''' all.
    ''' </summary>
    Private fOnline As Boolean
    ''' <summary>
    ''' Copied from Glb0.LoadF.Monitor at load. When True, DispPinData fills the grids with pin
    ''' data; otherwise it only lays out the grids and resets both arrays to one cleared entry.
    ''' </summary>
    Private RT_PIN As Boolean   'リアルタイムモニタ中フラグ：True 'v1.2.3.0Add

    ''' <summary>
    ''' Rows of the DI grid in GLB_PinAssign order, built by GetGridINData. The error checks and the
    ''' double-click lookup read this array, not the grid cells.
    ''' </summary>
    Private GridDataIN() As GridPara        '入力用グリッドデータ
    Private GridDataOUT() As GridPara       '出力用グリッドデータ

    ''' <summary>
    ''' Base name of the assignment CSV that FIL_SaveAssignDataFile writes under the application
    ''' data ini folder with a .pac5 extension.
    ''' </summary>
    Private m_UsrFileName As String = "users"        'ユーザー設定パラメーター
    'ファイル名
    Private Const m_MonFileIndex As String = "PinData"
    ''' <summary>
    ''' Title written as the first line of the assignment CSV. CSV_GetMonAssignData requires it as
    ''' the first non-comment line when reading the file back.
    ''' </summary>
    Private Const m_PinFileIndex As String = "PinData"
    ''' <summary>
    ''' Resolved through Glb0.GLB_GetDefFilePath each time it is read.
    ''' </summary>
    Private ReadOnly Property m_PinFileName As String
        Get
            Return Glb0.GLB_GetDefFilePath(Glb0.DefFilePrm.PinAssign, False)
        End Get
    End Property

    '通信先使用文字列定数：CSV/DEF/etc
    Private Const m_InpCode As String = "DI"
    ''' <summary>
    ''' CommunicationKind values that mark a GLB_PinAssign entry as an input or output pin.
    ''' GetAmpData, SetAmpData and the grid builders skip entries of any other kind.
    ''' </summary>
    Private Const m_ExpCode As String = "DO"

    'ピンチェックエラー文字列格納用
    Private m_InvalidatyCode As String  '無効
    ''' <summary>
    ''' m_InvalidatyCode holds the localized text for the disabled choice, and columns with that
    ''' sign are exempt from the duplicate checks. m_NotDefined is the text used when a sign has no
    ''' entry in GLB_PinNameSelection. SetCommunicationSign turns such a sign into this text, and
    ''' both error checks reject a column that shows it.
    ''' </summary>
    Private m_NotDefined As String      '2018/01/30 RMH 対応

    'ファイル用
    Private Const m_NameSelection As String = "PIN NAME SELECTION"
    ''' <summary>
    ''' Section tags, each written on its own line before a block of the CSV and recognised by
    ''' GetDiscernment when reading it back.
    ''' </summary>
    Private Const m_DoSelection As String = "PIN DO SELECTION"
    Private Const m_DiException As String = "PIN DI EXCEPTION"
    Private Const m_DiSelection As String = "PIN DI SELECTION"
    Private Const m_Assign As String = "CN5 PIN ASSIGN"
    Private Const m_MonitorSelection As String = "MONITOR SELECTION"
    Private Const m_PosException As String = "POS EXCEPTION"
    Private Const m_PosInException As String = "POS IN EXCEPTION"
    Private Const m_PosInLogicException As String = "POS IN LOGIC EXCEPTION"
    Private Const m_PosOutException As String = "POS OUT EXCEPTION"
    Private Const m_PinInfomation As String = "PIN INFOMATION"
#Region "ファイルデータカウント数"
    '*********************************************************************
    '* [機能] CSVファイルのデータカウント数
    '*********************************************************************
    Private Const m_BaseDateCount As Integer = 13
    ''' <summary>
    ''' Columns per CSV line for each section. Every title, header and trailer line is padded with
    ''' count - 1 commas, so 13 gives 12 commas. m_AssignDateCount equals the 13 fields PutDATA
    ''' writes per pin.
    ''' </summary>
    Private Const m_AssignDateCount As Integer = 13
    Private Const m_DiSelectionDateCount As Integer = 4
    Private Const m_DiExceptionDateCount As Integer = 2
    Private Const m_DoSelectionDateCount As Integer = 4
    Private Const m_NameSelectionDateCount As Integer = 2
    Private Const m_MonitorSelectionDateCount As Integer = 5
#End Region

    ''' <summary>
    ''' Cell font for both grids, built once at load from AppFonts.SmallFont in regular style.
    ''' </summary>
    Private m_ItemFont As Font

    ''' <summary>
    ''' Blank owner forms created for each editing session. They are kept so that FormClosed and
    ''' ConnectError can close them, and are set back to Nothing after use.
    ''' </summary>
    Dim frmAssignInOwner As Form
    Dim frmAssignOutOwner As Form

#Region "コンストラクタ"
    ''' <summary>
    ''' Makes the form an MDI child of the main window and shows that window first. It then fixes
    ''' the size from Form_Size and gives the two header labels the largest application font.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Me.MdiParent = Panaterm
        Panaterm.Show()
        Me.Width = Form_Size.Width
        Me.Height = Form_Size.Height
        lblHedExp.Font = AppFonts.MaximumFont(True)
        lblHedInp.Font = AppFonts.MaximumFont(True)
    End Sub
#End Region

#Region "フォームを閉じる時の処理"
    ''' <summary>
    ''' Closes any owner form still open from a double-click session. Clearing LoadFlg makes any
    ''' handler reached afterwards return at once.
    ''' </summary>
    Private Sub FrmAssign_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If Not (Me.frmAssignInOwner Is Nothing) Then
            Me.frmAssignInOwner.Close()
            Me.frmAssignInOwner = Nothing
        End If
        If Not (Me.frmAssignOutOwner Is Nothing) Then
            Me.frmAssignOutOwner.Close()
            Me.frmAssignOutOwner = Nothing
        End If
        LoadFlg = False
    End Sub

    ''' <summary>
    ''' Asks only when ChangeFlg is set. The prompt joins the Cancel button's tooltip and a title
    ''' resource, and a False result from uty.UTY_Sure cancels the close.
    ''' </summary>
    Private Sub FrmAssign_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If ChangeFlg Then
            If Not uty.UTY_Sure(ToolTip1.GetToolTip(CmdCancel) & vbCrLf & rm.GetString("MsgBox_Title_Def"), "よろしいですか？") Then
                e.Cancel = True
            End If
        End If
    End Sub
#End Region

#Region "フォームロード"
    ''' <summary>
    ''' Order matters here. LoadFlg and StopFlg are set before any grid work so the handlers stay
    ''' quiet. Online state is decided before DispPinData because GetAmpData reads fOnline. StopFlg
    ''' is released only after focus is placed. The main tool strip is disabled for the whole load
    ''' so no other command runs in between.
    ''' </summary>
    Private Sub FrmAssign_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'ボタンの無効化
        Panaterm.ToolStrip1.Enabled = False
        ' Places the form at the top-left of the MDI client area.
        Me.StartPosition = FormStartPosition.Manual
        Me.Location = New Point(0, 0)
        Me.Icon = CType(rm.GetObject("IcoPANATERM"), System.Drawing.Icon)

        LoadFlg = True
        StopFlg = True

        Me.tbInfo.Image = Me.ImageList1.Images.Item(2)
        '無効
        m_InvalidatyCode = rm.GetString("FrmAssign_FrmAssign_m_InvalidatyCode").ToString
        '2018/01/30 RMH 対応 Start
        m_NotDefined = rm.GetString("FrmMonitor_FrmMonitor_NotDefined").ToString
        '2018/01/30 RMH 対応 End

        m_ItemFont = New Font(AppFonts.SmallFont.Name, AppFonts.SmallFont.Size, FontStyle.Regular, GraphicsUnit.Point, 128)


        'ヘルプ初期設定
        Dim strFileName As String
        ' The help file name gets a language prefix from a resource value. F1 help is enabled only
        ' when that PDF exists; otherwise help is switched off for the form.
        strFileName = uty.UTY_AppFullPath("help\" & rm.GetString("defFileLanguage").ToString & "PinAssign.pdf")
        If System.IO.File.Exists(strFileName) = True Then
            HelpProvider1.HelpNamespace = strFileName
            HelpProvider1.SetShowHelp(Me, True)
        Else
            HelpProvider1.HelpNamespace = ""
            HelpProvider1.SetShowHelp(Me, False)
        End If
        '解説書(英語）有無

        If System.IO.File.Exists(uty.UTY_AppDataFullPath("ini\def\" & Glb0.GLB_GetInfoFilePath(Glb0.InfoFile.PinAssign, True))) Then
            'ツールボタン有効化
            Me.tbInfo.Enabled = True
            Me.MnuAssignHelp.Enabled = True
        Else 'データが無ければボタン無効
            Me.tbInfo.Enabled = False
            Me.MnuAssignHelp.Enabled = False
        End If


        'v1.2.3.0Add↓
#Region "リアルタイムモニタ更新確認"
        ' Read once here, so a later change of the global is not seen until the form is opened
        ' again.
        RT_PIN = Glb0.LoadF.Monitor
#End Region
        'v1.2.3.0Add↑

        m_InOut = "" 'v1.2.1.1Add

        ' com.PTM of 0 counts as offline. The OK button is relabelled for saving and the caption
        ' shows the user data file name.
        If com.PTM = 0 Then
            fOnline = False
            SetOfflineString(Glb0.GLB_UserDataStatFile)
        Else
            fOnline = True
        End If

        '表示データセット
        DispPinData()

        CmdOk.Focus()  'フォーカスインは必ず最後に置く
        StopFlg = False
        'ボタンの無効化解除
        Panaterm.ToolStrip1.Enabled = True
    End Sub
#End Region

#Region "保存ボタンの文字列をOFF LINE用に書き換える"
    ''' <summary>
    ''' Switches the OK label and both tooltips to the save wording used without a device, then puts
    ''' Title into the caption.
    ''' </summary>
    Private Sub SetOfflineString(ByVal Title As String)
        CmdOk.Text = (rm.GetString("FrmAssign_CmdOk_Text_Save"))
        ToolTip1.SetToolTip(CmdOk, rm.GetString("FrmAssign_CmdOk_ToolTip_Save"))
        ToolTip1.SetToolTip(CmdCancel, rm.GetString("FrmAssign_CmdCancel_ToolTip_Save"))

        UpdCaption(Title)
    End Sub
#End Region

#Region "タイトル更新 UpdCaption(Name)"
    ''' <summary>
    ''' The caption comes from a resource template with %FILE% replaced by Name. For example,
    ''' template "Pin (%FILE%)" with Name "a.prm" gives "Pin (a.prm)".
    ''' </summary>
    Private Sub UpdCaption(ByRef Name As String)
        Text = Replace(rm.GetString("FrmAssign_UpdCaption_Param").ToString, "%FILE%", Name)
    End Sub
#End Region

#Region "ピンの数値を読み込んで自分の分だけ待避 GetAmpData()"
    ''' <summary>
    ''' Fills the per-function fields of GLB_PinAssign from packed parameter values. For each DI or
    ''' DO pin with Irrever set, it reads the parameter at (ParamAssortment, ParamNo) from
    ''' GLB_user_data, after optionally receiving it from the device, and splits it into three
    ''' bytes. Each byte is matched in the DI or DO selection table to get No, Point and
    ''' CommunicationSign. Each sign is then matched in GLB_PinNameSelection to get its name. Value
    ''' is finally repacked from the three bytes.
    ''' </summary>
    Private Sub GetAmpData()
        Dim i, j, Idx, Cnt As Integer
        Dim SelectPosition, SelectSpeed, SelectToruku As String
        Dim ChkAmp As Boolean
        Dim v As Integer
        Dim n, s, t As Integer
#Region "通信中かチェック"
        ' The device is queried only when the form is online and msd_cmd.MSD_check succeeds.
        ' Otherwise the values already in GLB_user_data are used as they are.
        If fOnline Then
            Dim f As Boolean = False
            ChkAmp = msd_cmd.MSD_check(f, "通信エラー")
        Else
            ChkAmp = False
        End If
#End Region

        '接続されている時にドライバからパラメータを取得する
        Idx = (GLB_PinAssign.Length - 1)
        Cnt = (GLB_PinNameSelection.Length - 1)
        For i = 0 To Idx
            If GLB_PinAssign(i).CommunicationKind = m_InpCode Or GLB_PinAssign(i).CommunicationKind = m_ExpCode Then
                If GLB_PinAssign(i).Irrever = True Then
                    '汎用ピンのみデータ取得
                    '----------------------- パラメータ読込処理 -----------------------
                    If Not GLB_PinAssign(i).ParamAssortment = -1 And Not GLB_PinAssign(i).ParamNo = -1 Then
                        ' A pin whose parameter location is -1 in either part keeps its previous
                        ' byte values and goes straight to the table lookups.
                        n = GLB_PinAssign(i).ParamAssortment
                        s = GLB_PinAssign(i).ParamNo
                        If ChkAmp = True Then
                            MSDA_cmd.MSDA_RecvOnePara(CShort(n), CShort(s))
                        End If
                        ' Packed layout: bits 16-23 torque, 8-15 speed, 0-7 position. For t =
                        ' 197121 (3*65536 + 2*256 + 1) this gives Toruku 3, Speed 2 and Position
                        ' 1.
                        t = CInt(GLB_user_data(n, s))
                        GLB_PinAssign(i).Toruku.Value = (t >> 16) And 255
                        GLB_PinAssign(i).Speed.Value = (t >> 8) And 255
                        GLB_PinAssign(i).Position.Value = t And 255
                    End If
                    '-------------------------------------------------------------------

                    If GLB_PinAssign(i).CommunicationKind = m_InpCode Then
                        ' The upper bound is inclusive, so GLB_PinDiSelectionPinCount + 1 table
                        ' rows are scanned. There is no Exit For, so when several rows hold the
                        ' same byte the last match wins. A byte of 0 always gets Point 0;
                        ' otherwise a ValueA match gives 1 and a ValueB match gives 2. If no row
                        ' matches, No, Point and the sign keep their earlier contents.
                        For j = 0 To Glb0.GLB_PinDiSelectionPinCount
                            v = GLB_PinAssign(i).Position.Value
                            ' The first index of GLB_PinDiSelection picks the table for the column
                            ' (0 position, 1 speed, 2 torque). All three tables are read at the
                            ' same row j.
                            If v = GLB_PinDiSelection(0, j).ValueA Or v = GLB_PinDiSelection(0, j).ValueB Then
                                GLB_PinAssign(i).Position.No = GLB_PinDiSelection(0, j).CommandNo
                                If v = 0 Then
                                    GLB_PinAssign(i).Position.Point = 0
                                ElseIf v = GLB_PinDiSelection(0, j).ValueA Then
                                    GLB_PinAssign(i).Position.Point = 1
                                Else
                                    GLB_PinAssign(i).Position.Point = 2
                                End If
                                GLB_PinAssign(i).Position.CommunicationSign = GLB_PinDiSelection(0, j).CommunicationSign
                            End If

                            v = GLB_PinAssign(i).Speed.Value
                            If v = GLB_PinDiSelection(1, j).ValueA Or v = GLB_PinDiSelection(1, j).ValueB Then
                                GLB_PinAssign(i).Speed.No = GLB_PinDiSelection(1, j).CommandNo
                                If v = 0 Then
                                    GLB_PinAssign(i).Speed.Point = 0
                                ElseIf v = GLB_PinDiSelection(1, j).ValueA Then
                                    GLB_PinAssign(i).Speed.Point = 1
                                Else
                                    GLB_PinAssign(i).Speed.Point = 2
                                End If
                                GLB_PinAssign(i).Speed.CommunicationSign = GLB_PinDiSelection(1, j).CommunicationSign
                            End If

                            v = GLB_PinAssign(i).Toruku.Value
                            If v = GLB_PinDiSelection(2, j).ValueA Or v = GLB_PinDiSelection(2, j).ValueB Then
                                GLB_PinAssign(i).Toruku.No = GLB_PinDiSelection(2, j).CommandNo
                                If v = 0 Then
                                    GLB_PinAssign(i).Toruku.Point = 0
                                ElseIf v = GLB_PinDiSelection(2, j).ValueA Then
                                    GLB_PinAssign(i).Toruku.Point = 1
                                Else
                                    GLB_PinAssign(i).Toruku.Point = 2
                                End If
                                GLB_PinAssign(i).Toruku.CommunicationSign = GLB_PinDiSelection(2, j).CommunicationSign
                            End If
                        Next
                    Else
                        ' Output tables hold one value per row, so Point is 0 for a zero byte and
                        ' 1 otherwise. The last-match rule applies here too.
                        For j = 0 To Glb0.GLB_PinDoSelectionPinCount
                            v = GLB_PinAssign(i).Position.Value
                            If v = GLB_PinDoSelection(0, j).Value Then
                                GLB_PinAssign(i).Position.No = GLB_PinDoSelection(0, j).CommandNo
                                If v = 0 Then
                                    GLB_PinAssign(i).Position.Point = 0
                                Else
                                    GLB_PinAssign(i).Position.Point = 1
                                End If
                                GLB_PinAssign(i).Position.CommunicationSign = GLB_PinDoSelection(0, j).CommunicationSign
                            End If

                            v = GLB_PinAssign(i).Speed.Value
                            If v = GLB_PinDoSelection(1, j).Value Then
                                GLB_PinAssign(i).Speed.No = GLB_PinDoSelection(1, j).CommandNo
                                If v = 0 Then
                                    GLB_PinAssign(i).Speed.Point = 0
                                Else
                                    GLB_PinAssign(i).Speed.Point = 1
                                End If
                                GLB_PinAssign(i).Speed.CommunicationSign = GLB_PinDoSelection(1, j).CommunicationSign
                            End If

                            v = GLB_PinAssign(i).Toruku.Value
                            If v = GLB_PinDoSelection(2, j).Value Then
                                GLB_PinAssign(i).Toruku.No = GLB_PinDoSelection(2, j).CommandNo
                                If v = 0 Then
                                    GLB_PinAssign(i).Toruku.Point = 0
                                Else
                                    GLB_PinAssign(i).Toruku.Point = 1
                                End If
                                GLB_PinAssign(i).Toruku.CommunicationSign = GLB_PinDoSelection(2, j).CommunicationSign
                            End If

                        Next
                    End If

                    ' Names default to the not-defined text, so a sign missing from
                    ' GLB_PinNameSelection ends up rejected by the error checks unless it is the
                    ' invalid-choice sign. Every name entry is scanned, so the last entry with a
                    ' matching sign supplies the name.
                    SelectPosition = m_NotDefined
                    SelectSpeed = m_NotDefined
                    SelectToruku = m_NotDefined
                    For j = 0 To Cnt
                        If GLB_PinNameSelection(j).CommunicationSign = GLB_PinAssign(i).Position.CommunicationSign Then
                            SelectPosition = GLB_PinNameSelection(j).CommunicationName
                        End If
                        If GLB_PinNameSelection(j).CommunicationSign = GLB_PinAssign(i).Speed.CommunicationSign Then
                            SelectSpeed = GLB_PinNameSelection(j).CommunicationName
                        End If
                        If GLB_PinNameSelection(j).CommunicationSign = GLB_PinAssign(i).Toruku.CommunicationSign Then
                            SelectToruku = GLB_PinNameSelection(j).CommunicationName
                        End If
                    Next
                    GLB_PinAssign(i).Position.CommunicationName = SelectPosition
                    GLB_PinAssign(i).Speed.CommunicationName = SelectSpeed
                    GLB_PinAssign(i).Toruku.CommunicationName = SelectToruku
                    'RAIO2S不要
                    v = (GLB_PinAssign(i).Toruku.Value And 255) << 16
                    v = v + ((GLB_PinAssign(i).Speed.Value And 255) << 8)
                    v = v + (GLB_PinAssign(i).Position.Value And 255)
                    GLB_PinAssign(i).Value = v
                End If
            End If
        Next
    End Sub
#End Region

#Region "ピンの数値データをセット SetAmpData() "
    ''' <summary>
    ''' Stores each DI/DO general-purpose pin's packed Value into GLB_user_data at its parameter
    ''' location. It also sends that parameter while the device check and all earlier sends have
    ''' succeeded. It returns True only when online, the check passed and every send succeeded.
    ''' Offline it always returns False after updating GLB_user_data, and the offline branch of
    ''' CmdOk_Click does not test the result.
    ''' </summary>
    Private Function SetAmpData() As Boolean
        Dim i As Integer
        Dim info As Integer
        Dim CheckAmpStatus As Boolean
        Dim buf As Integer
        Dim fValue As Integer
        Dim idx As Integer
        Dim cmd As Integer
        Dim n, s, t As Integer

#Region "通信中かチェック"
        If fOnline Then
            Dim fFlg As Boolean = False
            CheckAmpStatus = msd_cmd.MSD_check(fFlg, "通信エラー")
        Else
            CheckAmpStatus = False
        End If
#End Region

        For i = 0 To GLB_PinAssign.Length - 1
            If GLB_PinAssign(i).CommunicationKind = m_InpCode Or GLB_PinAssign(i).CommunicationKind = m_ExpCode Then
                If GLB_PinAssign(i).Irrever = True Then
                    '汎用ピンのみデータ更新
                    '----------------------- パラメータ書込処理 -----------------------
                    If Not GLB_PinAssign(i).ParamAssortment = -1 And Not GLB_PinAssign(i).ParamNo = -1 Then
                        n = GLB_PinAssign(i).ParamAssortment
                        s = GLB_PinAssign(i).ParamNo
                        t = GLB_PinAssign(i).Value
                        GLB_user_data(n, s) = t
                        ' After the first failed send no further sends are attempted, but later
                        ' pins are still stored in GLB_user_data.
                        If CheckAmpStatus = True Then
                            CheckAmpStatus = MSDA_cmd.MSDA_SendOnePara(CShort(n), CShort(s))
                        End If
                    End If
                    '-------------------------------------------------------------------
                End If
            End If
        Next
        SetAmpData = CheckAmpStatus
    End Function
#End Region

#Region "ピンの数値を読み込んで自分の分だけ待避し子ウィンドウに表示 DispPinData()"
    ''' <summary>
    ''' Full reload of the display. GetAmpData refreshes GLB_PinAssign, then both grids are rebuilt
    ''' from scratch with p_ReDisp False. The column headers get plain control colours and row 0 is
    ''' selected in each grid. GridStartFlg is 0 while the builders run and 1 afterwards, which
    ''' changes how many placeholder rows they create.
    ''' </summary>
    Private Sub DispPinData()

        'ピンの数値をまとめる
        GetAmpData()

        'データグリッドビューを初期設定
        GridStartFlg = 0

        'リアルタイムモニタ中の場合、RT_PINがTrueになり、INデータ抽出フラグは本体からの数値を代入する
        If RT_PIN = True Then
            GetGridINData(True, False)
            GetGridINData2(True)
            GetGridOUTData(True, False)
            GetGridOUTData2(True)
        Else
            GetGridINData(False, False)
            GetGridOUTData(False, False)
            ReDim GridDataIN(0)
            GridDataIN(0).Initialize()
            ReDim GridDataOUT(0)
            GridDataOUT(0).Initialize()
        End If

        GridStartFlg = 1

        ' Both grids share one header style. Its selection colours equal its normal colours, so a
        ' clicked header does not look highlighted.
        Dim _CellStyle As New System.Windows.Forms.DataGridViewCellStyle
        _CellStyle.BackColor = System.Drawing.SystemColors.Control
        _CellStyle.ForeColor = System.Drawing.SystemColors.ControlText
        _CellStyle.SelectionBackColor = System.Drawing.SystemColors.Control
        _CellStyle.SelectionForeColor = System.Drawing.SystemColors.ControlText
        dvgInpData.ColumnHeadersDefaultCellStyle = _CellStyle

        dvgInpData.Rows(0).Selected = True
        dvgInpData.Refresh()

        dvgExpData.ColumnHeadersDefaultCellStyle = _CellStyle
        dvgExpData.Rows(0).Selected = True
        dvgExpData.Refresh()


        dvgExpData.Focus()  '必要？
        ' The input grid is focused last, so it keeps the focus.
        dvgInpData.Focus()  '必要？
    End Sub
#End Region

#Region "INの処理"
#Region "INデータグリッドビューのカレントレコード操作"
    ''' <summary>
    ''' Keeps the saved row in step with keyboard navigation. Without a pending Tab or Left/Right,
    ''' it records the currently selected row into m_InSet/m_OutSet. After such a key it reselects
    ''' the saved row instead, so moving across columns does not change the chosen row. m_InOut is
    ''' cleared either way, so the next cell change without a key press does no bookkeeping.
    ''' </summary>
    Private Sub dvgInpData_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dvgInpData.CellEnter

        If StopFlg Then Exit Sub
        If Not LoadFlg Then Exit Sub
        Try
            If TabFlg = False And MoveFlg = False Then
                If dvgInpData.SelectedCells.Count > 0 Then
                    GetGridActivateGet(m_InOut)
                End If
            Else
                If MoveFlg = False Then
                    GetGridRestoration(m_InOut)
                    TabFlg = False
                Else
                    GetGridRestoration(m_InOut)
                    MoveFlg = False
                End If
            End If
            m_InOut = ""
        Catch ex As Exception
            Call MsgBox(rm.GetString("FrmAssign_FrmAssign_MouseDoubleClick_Err").ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the input editing form for the selected row. The pin cell reads like "12 (X)"; its
    ''' first space-separated word, "12", is mapped back to a pin number through GridDataIN's
    ''' DispPinNo. Header double-clicks (row -1) and rows that match no pin open nothing.
    ''' </summary>
    Private Sub dvgInpData_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dvgInpData.CellDoubleClick
        Try
            If e.RowIndex = -1 Then Exit Sub  'v1.2.6.0Add

            ' Reset first, so a failed match leaves -1 and no form opens. GetDataRestoration also
            ' treats -1 as nothing to reselect.
            g_GetNo = -1

#Region "受渡しデータ格納とフォーム遷移"
            For i As Integer = 0 To dvgInpData.RowCount - 1
                If dvgInpData.Rows.Item(i).Selected = True Then
                    Dim GetName = Split(Trim(dvgInpData.Rows.Item(i).Cells("dvgCIPinNo").Value.ToString))
                    If GetName.Length > 0 Then
                        g_GetNo = GetGridParaPinNo(GetName(0), GridDataIN)
                    End If
                    Exit For
                End If
            Next

            'フォーム再遷移 ・・・ 本当にフォームを作り直さないと正しく表示されないようです。
            If g_GetNo <> -1 Then
                ' Raised as soon as the editor opens, whether or not anything changes, so closing
                ' afterwards asks for confirmation.
                ChangeFlg = True
                Dim stfrmList As String = "FrmAssignIN"
                ' A new FrmAssignIN is created on each double-click, but only when uty.UTY_IsLoad
                ' reports none already loaded. Its Exec gets a new blank Form as owner. After Exec
                ' returns, the instance is disposed, the owner is closed, this form comes to the
                ' front, and FrmAssign_Activated redraws the grids and reselects the row.
                If uty.UTY_IsLoad(stfrmList) = False Then           'v1.2.7.0Mod 追加、変更
                    Me.frmAssignInOwner = New Form
                    With New FrmAssignIN
                        .Exec(Me.frmAssignInOwner)
                        .Dispose()
                    End With

                    If Not (Me.frmAssignInOwner Is Nothing) Then
                        Me.frmAssignInOwner.Close()
                        Me.frmAssignInOwner = Nothing
                        Me.BringToFront()
                        FrmAssign_Activated()
                    End If
                End If
            End If
#End Region

        Catch ex As Exception
            Call MsgBox(rm.GetString("FrmAssign_FrmAssign_MouseDoubleClick_Err").ToString)
        End Try
    End Sub
#End Region
#End Region

#Region "OUTの処理"
#Region "OUTデータグリッドビューのカレントレコード操作"
    Private Sub dvgExpData_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dvgExpData.CellEnter
        If StopFlg Then Exit Sub
        If Not LoadFlg Then Exit Sub
        Try
            If TabFlg = False And MoveFlg = False Then
                If dvgExpData.SelectedCells.Count > 0 Then
                    GetGridActivateGet(m_InOut)
                End If
            Else
                If MoveFlg = False Then
                    GetGridRestoration(m_InOut)
                    TabFlg = False
                Else
                    GetGridRestoration(m_InOut)
                    MoveFlg = False
                End If
            End If
            m_InOut = ""
        Catch ex As Exception
            Call MsgBox(rm.GetString("FrmAssign_FrmAssign_MouseDoubleClick_Err").ToString)
        End Try
    End Sub
    ''' <summary>
    ''' An output row may show a pin and its paired pin as "3/4 (X)". The first word is split on
    ''' '/', and each part is mapped to a pin number through GridDataOUT, giving one g_GetOUTNo
    ''' entry per part. g_GetOUTNo(0) decides whether the editor opens, and g_GetStrNo keeps it as
    ''' text for reselection.
    ''' </summary>
    Private Sub dvgExpData_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dvgExpData.CellDoubleClick
        Try
            If e.RowIndex = -1 Then Exit Sub  'v1.2.6.0Add

            ' Reset to a one-element array holding -1, so the test after the loop works even when
            ' no row is selected.
            g_GetOUTNo = New Integer(0) {}   'v1.2.6.0Add
            g_GetOUTNo(0) = -1      'v1.2.6.0Add
            g_GetStrNo = ""

#Region "受渡しデータ格納とフォーム遷移"
            For i As Integer = 0 To dvgExpData.RowCount - 1
                If dvgExpData.Rows.Item(i).Selected = True Then
                    Dim GetName = Split(Trim(dvgExpData.Rows.Item(i).Cells("dvgCOPinNo").Value.ToString))
                    If GetName.Length > 0 Then
                        GetName = Split(Trim(GetName(0)), "/")
                        If GetName.Length > 0 Then
                            Dim LenName As Integer
                            Dim iGet As Integer  'v1.2.6.0Add
                            LenName = GetName.Length - 1
                            ReDim g_GetOUTNo(LenName)
                            For iGet = 0 To LenName
                                g_GetOUTNo(iGet) = GetGridParaPinNo(GetName(iGet), GridDataOUT)
                            Next
                        End If
                    End If
                    Exit For
                End If
            Next

            'フォーム再遷移 ・・・ 本当にフォームを作り直さないと正しく表示されないようです。
            If g_GetOUTNo(0) <> -1 Then 'v1.2.0.6Mod g_GetNo を g_GetOUTNo(0) に変更
                g_GetStrNo = g_GetOUTNo(0).ToString 'v1.2.6.0Add実質g_GetNoを残すため

                ChangeFlg = True
                Dim stfrmList As String = "FrmAssignOUT"
                If uty.UTY_IsLoad(stfrmList) = False Then           'v1.2.7.0Mod 追加、変更
                    Me.frmAssignOutOwner = New Form
                    With New FrmAssignOUT
                        .Exec(Me.frmAssignOutOwner)
                        .Dispose()
                    End With

                    If Not (Me.frmAssignOutOwner Is Nothing) Then
                        Me.frmAssignOutOwner.Close()
                        Me.frmAssignOutOwner = Nothing
                        Me.BringToFront()
                        FrmAssign_Activated()
                    End If
                End If
            End If
#End Region

        Catch ex As Exception
            Call MsgBox(rm.GetString("FrmAssign_FrmAssign_MouseDoubleClick_Err").ToString)
        End Try
    End Sub
#End Region

#End Region

#Region "キャンセルボタン押下処理"
    ''' <summary>
    ''' Closing goes through FrmAssign_FormClosing, which asks for confirmation when ChangeFlg is
    ''' set.
    ''' </summary>
    Private Sub CmdCancel_Click(sender As Object, e As EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub
#End Region

#Region "OKボタン押下処理 ピン割付設定の書込・PMTファイルへの保存"
    ''' <summary>
    ''' The order is fixed. Both grid checks must pass before anything is written, then the
    ''' assignment CSV is saved, and only then is data sent or saved. Each failing step returns at
    ''' once. The Finally block re-enables the tool bar and the layout panel on every exit path,
    ''' including those early returns.
    ''' </summary>
    Private Sub CmdOk_Click(sender As Object, e As EventArgs) Handles CmdOk.Click
        Try
            TBar.Enabled = False
            Me.TableLayoutPanel3.Enabled = False

            Dim fInputCheck As Boolean
            fInputCheck = InputErrorCheck()
            If fInputCheck = False Then Exit Sub
            fInputCheck = OutputErrorCheck() '再作成
            If fInputCheck = False Then Exit Sub

            ' The assignment CSV is written online and offline alike. A False result stops here,
            ' before any parameter value is changed.
            fInputCheck = FIL_SaveAssignDataFile(m_UsrFileName, m_PinFileIndex, True) 'v1.2.1.6Mod
            If fInputCheck = False Then Exit Sub

            Dim fCheck As Boolean

            ' Offline path: pack the values into GLB_user_data, let the user save a parameter
            ' file, then load that file back. Cancelling the save leaves ChangeFlg set.
            If fOnline = False Then
                '==========================オフラインの場合=============================

                SetAmpData()	' データ更新    v1.2.1.6Add
                Dim filename As String = CmdPrmHoZon_Click()
                If filename = "" Then Exit Sub	' v1.2.6.2Add
                ChangeFlg = False
                ' PrmYomiDashi ends with DispPinData, so the globals and grids now reflect the
                ' file just saved.
                PrmYomiDashi(filename)
                Exit Sub
            End If

            '============================ONLINEの場合================================

            com.ComResume = False
            ' ComResume is cleared before this confirmation and tested after it. If it is True by
            ' then, the send is abandoned with a message chosen by connection type (Wi-Fi or
            ' other).
            Select Case MsgBox(rm.GetString("CSVFIL_CSVFIL_Assign_Send_Confirmation").ToString, MsgBoxStyle.OkCancel)
                Case MsgBoxResult.Ok
                Case MsgBoxResult.Cancel
                    Exit Sub
                Case Else
                    Exit Sub
            End Select

            Dim msg As String
            Dim sw As Boolean

            If com.ComResume = True Then
                'v1.2.2.1Mod 2017.01.24
                If Glb0.GLB_CommType = Glb0.EnumCommType.usewifi Then
                    MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(rm.GetString("CommunicationResumeError"))
                End If
                Exit Sub
            End If
            '----------------------- パラメータ書込処理 -----------------------
            If SetAmpData() = False Then
                ' A failed send is reported and written to the status line, and msd_cmd.MSD_eeprom
                ' is not called.
                MsgBox(rm.GetString("FrmPara_FrmPara_MnuUsrPrmSouShin_Click_16BitFailed"), MsgBoxStyle.OkOnly, rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send"))
                msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail")
                sw = False
                working(msg, sw)
                Exit Sub
            End If
            '-------------------- フラッシュROM書き込み処理 --------------------
            msg = rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_InWriteEEP")
            sw = False
            working(msg, sw)

            ' msd_cmd.MSD_eeprom is called with a zero flag. A False result stops before the
            ' checkpoint and before ChangeFlg is cleared.
            Dim fl As Integer = 0
            fCheck = msd_cmd.MSD_eeprom(fl)

            If fCheck = False Then
                MsgBox(rm.GetString("WritingEEPROM_ErrorMsg"))
                msg = rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_WriteEEPFail")
                sw = False
                working(msg, sw)
                Exit Sub
            End If

            msg = rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_CompWriteEEP")
            sw = False
            working(msg, sw)
            '----------------------- データチェックポイント -----------------------

            FrmEEP.CheckPoint("/強制設定/USER", False)
            ' Cleared only after the write succeeded, so a later close no longer asks for
            ' confirmation.
            ChangeFlg = False

            'フォーム再遷移 ・・・ ドライバ再起動時の不整合を解消するため
            Dim reset As Boolean = Panaterm.AmpResetMsgBox(True, 10)

            ' The form closes only when the reset prompt returns True; otherwise it stays open
            ' showing the values just sent.
            If reset Then
                Close()
            End If

        Finally
            Me.TBar.Enabled = True
            Me.TableLayoutPanel3.Enabled = True
        End Try

    End Sub
#End Region

#Region "ピンデータのエラーチェック入力 InputErrorCheck()"
    ''' <summary>
    ''' Checks GridDataIN row by row and stops at the first violation, showing a message and
    ''' returning the default False. For each row, the position, speed and torque columns are
    ''' checked for: not selected, duplicates on earlier rows, overlap pairs, pin-only signs, pins
    ''' that forbid a sign, required contact kind, and pin contact limits. The row as a whole is
    ''' then checked for all-or-nothing signs, matching contact kinds where command numbers agree,
    ''' and signs already used on other pins. Only after that are its signs recorded in AlreadySet.
    ''' </summary>
    Private Function InputErrorCheck() As Boolean
        Dim idx As Integer = GridDataIN.Length - 1  '移行元グレードデータ数
        Dim i As Integer                            '汎用インデックス
        Dim Save As Integer                         '汎用インデックス
        Dim Point As Integer                        'i番目移行元グレードインデックス
        Dim class_cnt As Integer                    '移行元グリッド：位置付け/速度/トルク
        Dim NamePinNo As String                     '移行元No
        Dim NameSign As String                  '移行元サイン名
        Dim TeisinName As String = ""             '位置付け・速度・トルク名(起動メッセージ用)
        Dim wkPinNo As Integer                  '移行先No
        Dim NameReason As String                 '起動メッセージ理由
        Dim Code(2) As Integer                      '接点
        Dim CommunicationKind(2) As String           'CommunicationKind
        Dim PointNo(2) As Integer
        Dim AlreadySet As New AlreadySet

        'In/Out情報取得
        For class_cnt = 0 To 2
            ' Arrays are indexed by column (0 position, 1 speed, 2 torque) and overwritten for
            ' every row, so after the column loop they hold the current row's values.
            Code(class_cnt) = 0    'In/Out初期化
            PointNo(class_cnt) = 0 'ポイントNo初期化
            CommunicationKind(class_cnt) = ""  'CommunicationKind初期化
        Next


#Region "全グレードのチェック"
        'ピンが設定されている分すべてに対して行う。
        For Point = 0 To idx

            ' Display name such as "12 (X)", used in every message about this row.
            NamePinNo = SetPinNoName(GridDataIN(Point), False)

            '----- 位置付け、速度、トルクでのチェック -----

            For class_cnt = 0 To 2

                ' Each case loads one column's command number, contact kind and sign. It also sets
                ' TeisinName to that column's header text for the messages.
                Select Case class_cnt

                    Case 0
                        PointNo(class_cnt) = GridDataIN(Point).Position.No
                        Code(class_cnt) = GridDataIN(Point).Position.Point
                        CommunicationKind(class_cnt) = GridDataIN(Point).Position.CommunicationSign
                        TeisinName = dvgCIPosition.HeaderText
                    Case 1
                        PointNo(class_cnt) = GridDataIN(Point).Speed.No
                        Code(class_cnt) = GridDataIN(Point).Speed.Point
                        CommunicationKind(class_cnt) = GridDataIN(Point).Speed.CommunicationSign
                        TeisinName = dvgCISpeed.HeaderText
                    Case 2
                        PointNo(class_cnt) = GridDataIN(Point).Toruku.No
                        Code(class_cnt) = GridDataIN(Point).Toruku.Point
                        CommunicationKind(class_cnt) = GridDataIN(Point).Toruku.CommunicationSign
                        TeisinName = dvgCIToruku.HeaderText
                    Case Else
                        Exit For
                End Select

                '----- グレードのPosition、Speed、ToruciのCommunicationSignをチェック -----
                If CommunicationKind(class_cnt) = m_NotDefined Then
                    ' A column still showing the not-defined text (see SetCommunicationSign)
                    ' blocks saving.
                    NameReason = Replace(rm.GetString("FrmAssign_CmdOk_NotSelectErr"), "%MODE%", TeisinName)
                    DuplicateErrMsgBox(NameReason, , NamePinNo)
                    Exit Function
                End If
                '無効
                If CommunicationKind(class_cnt) <> m_InvalidatyCode Then
                    '----- 重複チェック -----
                    wkPinNo = AlreadySet.FindIndex(class_cnt, CommunicationKind(class_cnt))
                    ' AlreadySet holds only signs added at the end of earlier rows, and a
                    ' non-negative result is used as an index into GridDataIN to name the other
                    ' pin. The invalid-choice sign skips this check, so any number of pins may be
                    ' disabled.
                    If 0 <= wkPinNo Then
                        NameSign = SetPinNoName(GridDataIN(wkPinNo), False)
                        NameReason = rm.GetString("CSVFIL_CSVFIL_Assign_DuplicateErr_In")
                        TeisinName = Replace(rm.GetString("CSVFIL_CSVFIL_Assign_DuplicateErr"), "%MODE%", TeisinName)
                        DuplicateErrMsgBox(NameReason, TeisinName, NameSign, NamePinNo)
                        Exit Function
                    End If
                End If

                '----- Overlapチェック -----
                'v1.2.0.4Add ↓

                For Save = 0 To (Glb0.GLB_PinOverlapCount - 1)
                    ' GLB_PinOverlap lists, for a sign, other signs that AlreadySet may not
                    ' already hold for this column. The first hit stops the check.
                    If CommunicationKind(class_cnt) = Glb0.GLB_PinOverlap(Save).CommunicationSign Then
                        For i = 0 To Glb0.GLB_PinOverlap(Save).OutSign.Count - 1
                            wkPinNo = AlreadySet.FindIndex(class_cnt, Glb0.GLB_PinOverlap(Save).OutSign(i))
                            If 0 <= wkPinNo Then
                                NameSign = SetPinNoName(GridDataIN(wkPinNo), False)
                                NameReason = Replace(rm.GetString("FrmAssign_CmdOk_OverlapErr"), "%SIGN1%", CommunicationKind(class_cnt))
                                NameReason = Replace(NameReason, "%SIGN2%", Glb0.GLB_PinOverlap(Save).OutSign(i))
                                TeisinName = Replace(rm.GetString("CSVFIL_CSVFIL_Assign_DuplicateErr"), "%MODE%", TeisinName)
                                DuplicateErrMsgBox(NameReason, TeisinName, NameSign, NamePinNo)
                                Exit Function
                            End If
                        Next

                    End If
                Next
                'v1.2.0.4Add ↑

                '----- 選択肢違反チェック -----
                'v1.2.0.4Add ↓

                For Save = 0 To (Glb0.GLB_PinDiExceptionPinCount - 1)

                    ' A sign listed in GLB_PinDiException may be placed only on the pin named
                    ' there. On any other pin, the message names the permitted pin through
                    ' SetPinNoName2.
                    If CommunicationKind(class_cnt) = Glb0.GLB_PinDiException(Save).CommunicationSign Then
                        If GridDataIN(Point).PinNo <> Glb0.GLB_PinDiException(Save).PinNo Then
                            NameSign = SetPinNoName2(GridDataIN, False, Glb0.GLB_PinDiException(Save).PinNo)
                            NameReason = Replace(rm.GetString("FrmAssign_CmdOk_SelectErr1"), "%SIGN%", CommunicationKind(class_cnt))
                            NameReason = Replace(NameReason, "%PIN%", NameSign)
                            TeisinName = Replace(rm.GetString("FrmAssign_CmdOk_SelectErr2"), "%SIGN%", CommunicationKind(class_cnt))
                            DuplicateErrMsgBox(NameReason, TeisinName, NamePinNo)
                            Exit Function
                        End If
                    End If
                Next
                'v1.2.0.4Add ↑

                '----- 選択肢排他チェック -----
                'v1.2.0.4Add ↓

                For Save = 0 To (Glb0.GLB_PinInhibitionCount - 1)

                    ' The reverse rule: a sign listed in GLB_PinInhibition may not be placed on
                    ' the pin listed with it.
                    If CommunicationKind(class_cnt) = Glb0.GLB_PinInhibition(Save).CommunicationSign Then
                        If GridDataIN(Point).PinNo = Glb0.GLB_PinInhibition(Save).PinNo Then
                            NameReason = Replace(rm.GetString("FrmAssign_CmdOk_SelectErr2"), "%SIGN%", CommunicationKind(class_cnt))
                            DuplicateErrMsgBox(NameReason, , NamePinNo)
                            Exit Function
                        End If
                    End If
                Next
                'v1.2.0.4Add ↑

                '----- 接続制限なしのチェック -----
                'v1.2.0.4Add ↓

                For Save = 0 To (Glb0.GLB_PinContactCount - 1)
                    ' A sign listed in GLB_PinContact needs one particular contact kind. Code
                    ' holds the Point decoded by GetAmpData (0, 1 or 2). When the required kind
                    ' has no name, because SetPointName returns "" for 0 and unknown values, the
                    ' generic point header text is used instead.
                    If CommunicationKind(class_cnt) = Glb0.GLB_PinContact(Save).CommunicationSign Then
                        If Code(class_cnt) <> Glb0.GLB_PinContact(Save).Point Then
                            NameSign = SetPointName(Glb0.GLB_PinContact(Save).Point)
                            If NameSign = "" Then
                                NameSign = rm.GetString("FrmAssign_FrmAssign_PointHeader")
                            End If
                            NameReason = Replace(rm.GetString("FrmAssign_CmdOk_ContactErr1"), "%SIGN%", CommunicationKind(class_cnt))
                            NameReason = Replace(NameReason, "%POINT%", NameSign)
                            TeisinName = Replace(rm.GetString("FrmAssign_CmdOk_ContactErr2"), "%MODE%", TeisinName)
                            DuplicateErrMsgBox(NameReason, TeisinName, NamePinNo)
                            Exit Function
                        End If
                    End If
                Next
                'v1.2.0.4Add ↑

                '----- 接続制限チェック -----
                'v1.2.0.4Add ↓

                For Save = 0 To (Glb0.GLB_PinJunctionCount - 1)
                    ' This rule is keyed on the pin, not the sign. A pin in GLB_PinJunction
                    ' accepts contact kind 0 or its listed Point only. With listed Point 1, Code 0
                    ' or 1 passes and Code 2 fails.
                    If GridDataIN(Point).PinNo = Glb0.GLB_PinJunction(Save).PinNo Then
                        If Code(class_cnt) <> 0 And Not Code(class_cnt) = Glb0.GLB_PinJunction(Save).Point Then
                            NameSign = SetPointName(Glb0.GLB_PinJunction(Save).Point)
                            If NameSign = "" Then
                                NameSign = rm.GetString("FrmAssign_FrmAssign_PointHeader")
                            End If
                            NameReason = Replace(rm.GetString("FrmAssign_CmdOk_ContactErr1"), "%SIGN%", NamePinNo)
                            NameReason = Replace(NameReason, "%POINT%", NameSign)
                            TeisinName = Replace(rm.GetString("FrmAssign_CmdOk_ContactErr2"), "%MODE%", TeisinName)
                            DuplicateErrMsgBox(NameReason, TeisinName, NamePinNo)
                            Exit Function
                        End If
                    End If
                Next
                'v1.2.0.4Add ↑
            Next
            '----- 同じ機能を設定する -----
            'v1.2.0.4Add ↓
            For i = 0 To Glb0.GLB_PinSameSetCount - 1
                ' Runs once per row after the column loop and looks at all three columns together.
                ' If a GLB_PinSameSet sign appears in any column of its listed pin, it must appear
                ' in all three. Signs (S, S, T) fail, while (S, S, S) pass.
                If GridDataIN(Point).PinNo = Glb0.GLB_PinSameSet(i).PinNo Then
                    If CommunicationKind(0) = Glb0.GLB_PinSameSet(i).CommunicationSign _
                        OrElse CommunicationKind(1) = Glb0.GLB_PinSameSet(i).CommunicationSign _
                        OrElse CommunicationKind(2) = Glb0.GLB_PinSameSet(i).CommunicationSign Then
                        If CommunicationKind(0) <> Glb0.GLB_PinSameSet(i).CommunicationSign _
                            OrElse CommunicationKind(1) <> Glb0.GLB_PinSameSet(i).CommunicationSign _
                            OrElse CommunicationKind(2) <> Glb0.GLB_PinSameSet(i).CommunicationSign Then

                            NameReason = Replace(rm.GetString("FrmAssign_CmdOk_DifferentSetErr"), "%SIGN%", Glb0.GLB_PinSameSet(i).CommunicationSign)
                            TeisinName = rm.GetString("FrmAssign_CmdOk_DifferentContactErr2")
                            DuplicateErrMsgBox(NameReason, TeisinName, NamePinNo)
                            Exit Function

                        End If
                    End If
                End If
            Next

            ' The same all-or-nothing rule for GLB_PinSameSign, applied on every pin rather than a
            ' listed one.
            For i = 0 To Glb0.GLB_PinSameSignCount - 1
                If (CommunicationKind(0) = Glb0.GLB_PinSameSign(i) _
                    OrElse CommunicationKind(1) = Glb0.GLB_PinSameSign(i) _
                    OrElse CommunicationKind(2) = Glb0.GLB_PinSameSign(i)) Then
                    If CommunicationKind(0) <> Glb0.GLB_PinSameSign(i) _
                        OrElse CommunicationKind(1) <> Glb0.GLB_PinSameSign(i) _
                        OrElse CommunicationKind(2) <> Glb0.GLB_PinSameSign(i) Then

                        NameReason = Replace(rm.GetString("FrmAssign_CmdOk_DifferentSetErr"), "%SIGN%", Glb0.GLB_PinSameSign(i))
                        TeisinName = rm.GetString("FrmAssign_CmdOk_DifferentContactErr2")
                        DuplicateErrMsgBox(NameReason, TeisinName, NamePinNo)
                        Exit Function
                    End If
                End If
            Next

            '----- 同じ機能を設定する(位置付、速度、トルク) -----
            'v1.2.0.4Add ↑

            If PointNo(0) = PointNo(1) Then
                ' Columns whose command numbers agree must also agree on contact kind, compared
                ' pairwise. No values (4, 4, 7) with Codes (1, 2, 1) fail on the first pair.
                If Code(0) <> Code(1) Then
                    NameReason = rm.GetString("FrmAssign_CmdOk_DifferentContactErr1")
                    TeisinName = rm.GetString("FrmAssign_CmdOk_DifferentContactErr2")
                    DuplicateErrMsgBox(NameReason, TeisinName, NamePinNo)
                    Exit Function
                End If
            End If
            If PointNo(0) = PointNo(2) Then
                If Code(0) <> Code(2) Then
                    NameReason = rm.GetString("FrmAssign_CmdOk_DifferentContactErr1")
                    TeisinName = rm.GetString("FrmAssign_CmdOk_DifferentContactErr2")
                    DuplicateErrMsgBox(NameReason, TeisinName, NamePinNo)
                    Exit Function
                End If
            End If
            If PointNo(1) = PointNo(2) Then
                If Code(1) <> Code(2) Then
                    NameReason = rm.GetString("FrmAssign_CmdOk_DifferentContactErr1")
                    TeisinName = rm.GetString("FrmAssign_CmdOk_DifferentContactErr2")
                    DuplicateErrMsgBox(NameReason, TeisinName, NamePinNo)
                    Exit Function
                End If
            End If
            '----- 位置付、速度、トルクの設定の違いチェック -----
            For class_cnt = 0 To 2
                '無効
                If CommunicationKind(class_cnt) <> m_InvalidatyCode Then
                    ' FindIndex is called with -1 in place of a column number. A non-negative
                    ' result is reported as the sign already being set on another pin, named from
                    ' GridDataIN. This runs after the per-column checks, so their more specific
                    ' messages come first.
                    wkPinNo = AlreadySet.FindIndex(-1, CommunicationKind(class_cnt))
                    If 0 <= wkPinNo Then
                        NameSign = SetPinNoName(GridDataIN(wkPinNo), False)
                        NameReason = Replace(rm.GetString("FrmAssign_CmdOk_DifferentPinErr1"), "%SIGN%", CommunicationKind(class_cnt))
                        TeisinName = rm.GetString("FrmAssign_CmdOk_DifferentPinErr2")
                        DuplicateErrMsgBox(NameReason, TeisinName, NameSign, NamePinNo)
                        Exit Function
                    End If
                End If
            Next
            '-------------------------------------------------
            For class_cnt = 0 To 2
                ' Signs are added only after all of this row's checks pass, so a row is never
                ' compared with its own signs.
                AlreadySet.Add(class_cnt, CommunicationKind(class_cnt))
            Next

        Next
#End Region

        ' Reached only when every row passed; every early exit leaves the default False.
        InputErrorCheck = True

    End Function
#End Region

#Region "ピンデータのエラーチェック出力"
    ''' <summary>
    ''' Output counterpart of InputErrorCheck, with fewer rules. Per column it checks for not
    ''' selected, pin-only signs and forbidden pins; per row it applies the all-or-nothing sign
    ''' rules. It has no duplicate, overlap, contact or command-number checks. The pin-only rule
    ''' also passes when the row's paired pin (SetPinNo) is the permitted one. Signs are added to
    ''' AlreadySet but not looked up in this method.
    ''' </summary>
    Private Function OutputErrorCheck() As Boolean
        Dim idx As Integer = GridDataOUT.Length - 1 '移行元グレードデータ数
        Dim i As Integer                            '汎用インデックス
        Dim Save As Integer                         '汎用インデックス
        Dim Point As Integer                        'i番目移行元グレードインデックス
        Dim Class_cnt As Integer                    '移行元グリッド：位置付け/速度/トルク
        Dim NamePinNo As String                     '移行元No
        Dim NamePoint As String                 '移行元PIN機能名
        Dim NameSign As String                  '移行元サイン名
        Dim TeisinName As String = ""             '位置付け・速度・トルク名(起動メッセージ用)
        Dim wkPinNo As String                   '移行先No
        Dim NameReason As String                 '起動メッセージ理由
        Dim PointNo(2) As Short
        Dim Code(2) As Short
        Dim CommunicationKind(2) As String
        Dim AlreadySet As New AlreadySet

        'CommunicationKind情報取得
        For Class_cnt = 0 To 2
            PointNo(Class_cnt) = 0 'ポイントNo初期化
            Code(Class_cnt) = 0    'In/Out初期化
            CommunicationKind(Class_cnt) = ""  'CommunicationKind初期化
        Next


#Region "全グレードのチェック"
        'ピンが設定されている分すべてに対して行う。
        For Point = 0 To idx

            ' True lets the name include the paired pin, as in "3/4 (X)".
            NamePinNo = SetPinNoName(GridDataOUT(Point), True)

            '----- 位置付け、速度、トルクでのチェック -----
            For class_cnt = 0 To 2

                Select Case class_cnt

                    Case 0
                        PointNo(class_cnt) = GridDataOUT(Point).Position.No
                        Code(class_cnt) = GridDataOUT(Point).Position.Point
                        CommunicationKind(class_cnt) = GridDataOUT(Point).Position.CommunicationSign
                        TeisinName = dvgCOPosition.HeaderText
                    Case 1
                        PointNo(class_cnt) = GridDataOUT(Point).Speed.No
                        Code(class_cnt) = GridDataOUT(Point).Speed.Point
                        CommunicationKind(class_cnt) = GridDataOUT(Point).Speed.CommunicationSign
                        TeisinName = dvgCOSpeed.HeaderText
                    Case 2
                        PointNo(class_cnt) = GridDataOUT(Point).Toruku.No
                        Code(class_cnt) = GridDataOUT(Point).Toruku.Point
                        CommunicationKind(class_cnt) = GridDataOUT(Point).Toruku.CommunicationSign
                        TeisinName = dvgCOToruku.HeaderText
                    Case Else
                        Exit For
                End Select

                '----- グレードのPosition、Speed、ToruciのCommunicationSignをチェック -----
                If CommunicationKind(class_cnt) = m_NotDefined Then
                    NameReason = Replace(rm.GetString("FrmAssign_CmdOk_NotSelectErr"), "%MODE%", TeisinName)
                    DuplicateErrMsgBox(NameReason, , NamePinNo)
                    Exit Function
                End If

                '----- ピン選択肢違反をチェック -----
                ' ４７ページより「出力信号は他の出力信号と重複使用可能」だが「(*2)出力信号名称の全ての組み合わせが選択可能な訳ではない。」 
                ' よって CommunicationKindがDOSELECTIONに入っているCNはまったく同じPinには割り当てられても、
                ' 違うCNが違うCNに「重複」して割り当てられることはない。
                ' なので、名前部分の重複を判定する場合は、異なるCNによる同じPin への割当よりも
                ' この選択肢違反チェックと排他チェックを優先する必要がある。

                For Save = 0 To (Glb0.GLB_PinDiExceptionPinCount - 1)
                    If CommunicationKind(class_cnt) = Glb0.GLB_PinDiException(Save).CommunicationSign Then
                        If GridDataOUT(Point).PinNo <> Glb0.GLB_PinDiException(Save).PinNo Then
                            If GridDataOUT(Point).SetPinNo <> Glb0.GLB_PinDiException(Save).PinNo Then
                                NameSign = SetPinNoName2(GridDataOUT, True, Glb0.GLB_PinDiException(Save).PinNo)
                                NameReason = Replace(rm.GetString("FrmAssign_CmdOk_SelectErr1"), "%SIGN%", CommunicationKind(class_cnt))
                                NameReason = Replace(NameReason, "%PIN%", NameSign)
                                TeisinName = Replace(rm.GetString("FrmAssign_CmdOk_SelectErr2"), "%SIGN%", CommunicationKind(class_cnt))
                                DuplicateErrMsgBox(NameReason, TeisinName, NamePinNo)
                                Exit Function
                            End If
                        End If
                    End If
                Next

                '----- 接続禁止なしのチェック -----
                For Save = 0 To (Glb0.GLB_PinInhibitionCount - 1)
                    If CommunicationKind(class_cnt) = Glb0.GLB_PinInhibition(Save).CommunicationSign Then
                        If GridDataOUT(Point).PinNo = Glb0.GLB_PinInhibition(Save).PinNo Then
                            NameReason = Replace(rm.GetString("FrmAssign_CmdOk_SelectErr2"), "%SIGN%", CommunicationKind(class_cnt))
                            DuplicateErrMsgBox(NameReason, , NamePinNo)
                            Exit Function
                        End If
                    End If
                Next

            Next

            '----- 同じ機能を設定する -----
            For i = 0 To Glb0.GLB_PinSameSetCount - 1
                If GridDataOUT(Point).PinNo = Glb0.GLB_PinSameSet(i).PinNo Then
                    If CommunicationKind(0) = Glb0.GLB_PinSameSet(i).CommunicationSign _
                        OrElse CommunicationKind(1) = Glb0.GLB_PinSameSet(i).CommunicationSign _
                        OrElse CommunicationKind(2) = Glb0.GLB_PinSameSet(i).CommunicationSign Then
                        If CommunicationKind(0) <> Glb0.GLB_PinSameSet(i).CommunicationSign _
                            OrElse CommunicationKind(1) <> Glb0.GLB_PinSameSet(i).CommunicationSign _
                            OrElse CommunicationKind(2) <> Glb0.GLB_PinSameSet(i).CommunicationSign Then
                            NameReason = Replace(rm.GetString("FrmAssign_CmdOk_DifferentSetErr"), "%SIGN%", Glb0.GLB_PinSameSet(i).CommunicationSign)
                            TeisinName = rm.GetString("FrmAssign_CmdOk_DifferentContactErr2")
                            DuplicateErrMsgBox(NameReason, TeisinName, NamePinNo)
                            Exit Function

                        End If
                    End If
                End If
            Next

            For i = 0 To Glb0.GLB_PinSameSignCount - 1
                If (CommunicationKind(0) = Glb0.GLB_PinSameSign(i) _
                    OrElse CommunicationKind(1) = Glb0.GLB_PinSameSign(i) _
                    OrElse CommunicationKind(2) = Glb0.GLB_PinSameSign(i)) Then
                    If CommunicationKind(0) <> Glb0.GLB_PinSameSign(i) _
                        OrElse CommunicationKind(1) <> Glb0.GLB_PinSameSign(i) _
                        OrElse CommunicationKind(2) <> Glb0.GLB_PinSameSign(i) Then
                        NameReason = Replace(rm.GetString("FrmAssign_CmdOk_DifferentSetErr"), "%SIGN%", Glb0.GLB_PinSameSign(i))
                        TeisinName = rm.GetString("FrmAssign_CmdOk_DifferentContactErr2")
                        DuplicateErrMsgBox(NameReason, TeisinName, NamePinNo)
                        Exit Function
                    End If
                End If
            Next

            '-------------------------------------------------
            For class_cnt = 0 To 2
                AlreadySet.Add(class_cnt, CommunicationKind(class_cnt).ToString)
            Next
            '-------------------------------------------------
        Next

#End Region

        OutputErrorCheck = True

    End Function
#End Region

#Region "ピンエラーメッセージボックス用 DuplicateErrMsgBox(Msg1,Msg2,PinNo1,PinNo2)"
    ''' <summary>
    ''' Builds one message box text: Msg1, then Msg2 on a new line if given, then the pin names in
    ''' parentheses. Msg1 "Dup", Msg2 "Position", PinNo1 "3 (A)" and PinNo2 "5 (B)" give "Dup", a
    ''' newline, then "Position (3 (A), 5 (B))". PinNo2 is ignored when PinNo1 is empty.
    ''' </summary>
    Private Sub DuplicateErrMsgBox(Msg1 As String, Optional Msg2 As String = "",
                                   Optional PinNo1 As String = "", Optional PinNo2 As String = "")
        Dim MsgPinNo As String
        Dim ErrMsg As String

        If PinNo1 = "" Then
            MsgPinNo = ""
        Else
            MsgPinNo = " (" & PinNo1
            If PinNo2 <> "" Then
                MsgPinNo = MsgPinNo & ", " & PinNo2
            End If
            MsgPinNo = MsgPinNo & ")"
        End If

        If Msg2 = "" Then
            ErrMsg = Msg1 & MsgPinNo
        Else
            ErrMsg = Msg1 & vbCrLf & Msg2 & MsgPinNo
        End If

        Call MsgBox(ErrMsg)
    End Sub
#End Region

#Region "データグリッドビューのキーが押された場合操作"
    ''' <summary>
    ''' Prepares the CellEnter that the key will cause. It marks this grid in m_InOut and sets
    ''' MoveFlg for Left/Right or TabFlg for Tab. Tab also selects the position cell of the selected
    ''' row and moves focus to the next control itself, or to the previous one with Shift.
    ''' </summary>
    Private Sub dvgInpData_KeyDown(sender As Object, e As KeyEventArgs) Handles dvgInpData.KeyDown
        If StopFlg Then Exit Sub
        If Not LoadFlg Then Exit Sub
        Dim i As Integer
        ' Scans from the bottom, so i ends at the highest-index selected row, or -1 when none is
        ' selected.
        i = dvgInpData.RowCount - 1
        Do While i >= 0
            If dvgInpData.Rows.Item(i).Selected = True Then Exit Do
            i -= 1
        Loop
        'v1.2.2.0Add 矢印追加　2017.2.3
        m_InOut = "IN"
        Select Case e.KeyCode
            Case Keys.Left      'v1.2.2.0Mod↓　4行追加
                MoveFlg = True
            Case Keys.Right
                MoveFlg = True
            Case Keys.Tab
                TabFlg = True
                dvgInpData.Rows.Item(i).Cells("dvgCIPosition").Selected = True
                If e.Shift = True Then
                    Me.SelectNextControl(Me.ActiveControl, False, True, True, True)
                Else
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                End If
        End Select

        StopFlg = False
    End Sub
    ''' <summary>
    ''' Same as dvgInpData_KeyDown, for the output grid and its dvgCOPosition cell.
    ''' </summary>
    Private Sub dvgExpData_KeyDown(sender As Object, e As KeyEventArgs) Handles dvgExpData.KeyDown
        If StopFlg Then Exit Sub
        If Not LoadFlg Then Exit Sub
        Dim i As Integer
        i = dvgExpData.RowCount - 1
        Do While i >= 0
            If dvgExpData.Rows.Item(i).Selected = True Then
                Exit Do
            End If
            i -= 1
        Loop
        'v1.2.2.0Add 矢印追加　2017.2.3
        m_InOut = "OUT"
        Select Case e.KeyCode
            Case Keys.Left      'v1.2.2.0Mod↓　4行追加
                MoveFlg = True
            Case Keys.Right
                MoveFlg = True
            Case Keys.Tab
                TabFlg = True
                dvgExpData.Rows.Item(i).Cells("dvgCOPosition").Selected = True
                If e.Shift = True Then
                    Me.SelectNextControl(Me.ActiveControl, False, True, True, True)
                Else
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                End If
        End Select

        StopFlg = False
    End Sub
#End Region

#Region "フォームのサイズ変更時の操作"
    ''' <summary>
    ''' The *Data2 methods rewrite the rows between saving and restoring each grid's selected row,
    ''' so the chosen row survives the rewrite. StopFlg/LoadFlg skip this during load and redraw.
    ''' </summary>
    Private Sub FrmPara_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        If StopFlg Then Exit Sub
        If Not LoadFlg Then Exit Sub

        '入力 or 出力のアクティブデータ取得
        GetGridActivateGet("IN")
        GetGridActivateGet("OUT")

        '入力 or 出力のグリッドの表示・非表示及び行数などの変更
        GetGridINData2(True)
        GetGridOUTData2(True)

        '入力 or 出力のアクティブデータ設定
        GetGridRestoration("IN")
        GetGridRestoration("OUT")

    End Sub
#End Region

#Region "データグリッドデータ復元"
    ''' <summary>
    ''' Reselects, after a rebuild, the rows for the pins chosen by the last double-clicks. The
    ''' input grid matches the first word of each row's pin cell against g_GetNo. The output grid
    ''' matches only the part before '/', so a paired row is found through its first pin.
    ''' </summary>
    Private Sub GetDataRestoration()        'ピン情報移行元フォームのアクティブ復元

        If g_GetNo > -1 Then
            For i As Integer = 0 To dvgInpData.RowCount - 1
                Dim GetName = Split(Trim(dvgInpData.Rows.Item(i).Cells("dvgCIPinNo").Value.ToString))
                If GetName.Length > 0 Then
                    If GetGridParaPinNo(GetName(0), GridDataIN) = g_GetNo Then
                        dvgInpData.Rows.Item(i).Selected = True
                        Exit For
                    End If
                End If
            Next
        End If

        ' Blank means no output row to reselect. Only an output double-click changes this field.
        If Trim(g_GetStrNo) <> "" Then
            For i As Integer = 0 To dvgExpData.RowCount - 1
                Dim GetName = Split(Trim(dvgExpData.Rows.Item(i).Cells("dvgCOPinNo").Value.ToString))
                If GetName.Length > 0 Then GetName = Split(Trim(GetName(0)), "/")
                If GetName.Length > 0 Then
                    ' CDbl turns the stored text back into a number so it can be compared with the
                    ' pin number. The text is always set from an Integer's ToString.
                    If GetGridParaPinNo(GetName(0), GridDataOUT) = CDbl(g_GetStrNo) Then
                        dvgExpData.Rows.Item(i).Selected = True
                        Exit For
                    End If
                End If
            Next
        End If

    End Sub
#End Region

#Region "INデータグリッドビューのレコード移行・復元 GetGridRestoration(p_StrInOut)"
    ''' <summary>
    ''' Clears every selected row of the named grid and reselects the index saved by
    ''' GetGridActivateGet. The saved index must still be below RowCount. Any p_StrInOut other than
    ''' "IN" or "OUT" does nothing.
    ''' </summary>
    Private Sub GetGridRestoration(ByVal p_StrInOut As String)

        Select Case p_StrInOut
            Case "IN"
                For i As Integer = 0 To dvgInpData.RowCount - 1
                    dvgInpData.Rows.Item(i).Selected = False
                Next
                If m_InSet > -1 Then
                    dvgInpData.Rows.Item(m_InSet).Selected = True
                End If

            Case "OUT"
                For i As Integer = 0 To dvgExpData.RowCount - 1
                    dvgExpData.Rows.Item(i).Selected = False
                Next
                If m_OutSet > -1 Then
                    dvgExpData.Rows.Item(m_OutSet).Selected = True
                End If
        End Select

    End Sub
#End Region

#Region "INデータグリッドビューのレコード移行・復元 GetGridActivateGet(p_StrInOut)"
    ''' <summary>
    ''' Records the highest-index selected row of the named grid (-1 if none) into m_InSet or
    ''' m_OutSet and leaves that row selected. Any other p_StrInOut, including "", does nothing.
    ''' </summary>
    Private Sub GetGridActivateGet(ByVal p_StrInOut As String)
        Dim i As Integer

        Select Case p_StrInOut
            Case "IN"
                i = dvgInpData.RowCount - 1
                While i >= 0
                    If dvgInpData.Rows.Item(i).Selected = True Then Exit While
                    i -= 1
                End While
                m_InSet = i

                If m_InSet > -1 Then
                    dvgInpData.Rows.Item(m_InSet).Selected = True
                End If

            Case "OUT"
                i = dvgExpData.RowCount - 1
                While i >= 0
                    If dvgExpData.Rows.Item(i).Selected = True Then Exit While
                    i -= 1
                End While
                m_OutSet = i

                If m_OutSet > -1 Then
                    dvgExpData.Rows.Item(m_OutSet).Selected = True
                End If
        End Select

    End Sub
#End Region

#Region "※※※ここからピンデータ更新処理、初期化処理※※※"

#Region "割付データを保存する SaveAssingDataFile(p_FName)"
    ''' <summary>
    ''' Writes the assignment CSV to ini\&lt;p_FName&gt;.pac5 in the application data folder. It
    ''' contains a title block named p_DispName, then the CN5 PIN ASSIGN section with one line per
    ''' GLB_PinAssign entry, its END line and the file trailer. A non-zero result from
    ''' uty.UTY_ErrBox after opening or after writing aborts with False. The Finally block restores
    ''' the cursor and calls uty.UTY_ErrBox once more on every path.
    ''' </summary>
    Public Function FIL_SaveAssignDataFile(ByRef p_FName As String, ByRef p_DispName As String,
                                        ByRef p_EncordChange As Boolean) As Boolean

        Dim Result As Boolean
        Dim cFName As String = uty.UTY_AppDataFullPath("ini\" & p_FName & ".pac5").ToString
        Dim msg As String

        Dim DestFile As StreamWriterEx

        FIL_SaveAssignDataFile = False

        Try

            '== オープン =================================================
            DestFile = FIL_OpenCsv(cFName, p_DispName, m_AssignDateCount)
            msg = rm.GetString("CSVFIL_CSVFIL_Assign_SaveData_Open").ToString
            If uty.UTY_ErrBox(msg) <> 0 Then Exit Function

            Cursor.Current = Cursors.WaitCursor


            '== パラメータ書込 ==========================================
            FIL_HeaderCsv(DestFile, 0, m_AssignDateCount)
            FIL_PutCsv(DestFile, (m_Assign), 0, 0, True)


            '== クローズ ================================================
            FIL_CloseCsv(DestFile, 0, m_AssignDateCount)
            ' The section END line comes first, then the file trailer from CsvFil.FIL_CloseCsv.
            ' CSV_GetMonAssignData ends a section when it reads END.
            FIL_CloseCsv(DestFile, 1, m_AssignDateCount)

            msg = rm.GetString("CSVFIL_CSVFIL_Assign_SaveData_Write").ToString
            If uty.UTY_ErrBox(msg) <> 0 Then Exit Function

            FIL_SaveAssignDataFile = True

        Catch ex As Exception
            FIL_SaveAssignDataFile = False
        Finally
            Cursor.Current = Cursors.Default
            msg = rm.GetString("CSVFIL_CSVFIL_Assign_SaveData_Write").ToString
            Glb1.Void = uty.UTY_ErrBox(msg)
        End Try

    End Function
#End Region

#Region "ファイルを開いてデータ書込の準備をする FIL_OpenCsv(p_FName)"
    ''' <summary>
    ''' Creates the writer with the encoding named by the EncordName resource and writes five title
    ''' lines, each padded to p_ItemCount columns. They are: the display name, a blank comment, a
    ''' file-name comment (en-US and ja-JP) or a display-name comment (other cultures), a timestamp
    ''' comment as yyyy/MM/dd HH:mm:ss in GLB15.JPNCulture, and a blank comment. If creating the
    ''' writer raises an error, it is logged and the writer is returned without title lines.
    ''' </summary>
    Private Function FIL_OpenCsv(ByRef p_FName As String, ByRef p_DispName As String,
                                 ByVal p_ItemCount As Integer) As StreamWriterEx

        'エラートラップ設定
        Err.Clear()
        On Error Resume Next

        Dim dest As New StreamWriterEx(p_FName, False, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString))

        If Err.Number <> 0 Then
            FrmLog.log((rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_CantWrite").ToString & p_FName & "."), 1)
            Return dest 'v1.2.6.0Add
        End If

        dest.PrintLine((p_DispName & "".PadRight(p_ItemCount - 1, ",")))
        dest.PrintLine(("#" & "".PadRight(p_ItemCount - 1, ",")))
        If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
            dest.PrintLine(("#" & rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_File").ToString & p_FName & ")" & "".PadRight(p_ItemCount - 1, ",")))
        ElseIf System.Globalization.CultureInfo.CurrentCulture.Name = "ja-JP" Then
            dest.PrintLine(("#" & rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_File").ToString & p_FName & ")" & "".PadRight(p_ItemCount - 1, ",")))
        Else
            dest.PrintLine(("#" & p_DispName & "".PadRight(p_ItemCount - 1, ",")))
        End If
        dest.PrintLine(("#" & rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_Date").ToString & Now.ToString _
           ("yyyy/MM/dd HH:mm:ss", GLB15.JPNCulture) & "".PadRight(p_ItemCount - 1, ",")))
        dest.PrintLine("#" & "".PadRight(p_ItemCount - 1, ","))

        Return dest

    End Function
#End Region

#Region "書込データのヘダー部分を書込 FIL_HeaderCsv(sw,div)"
    ''' <summary>
    ''' Writes a section opening: the tag padded to p_ItemCount columns, two comment lines from
    ''' resources and a dashed separator. p_Kubun 0 to 5 picks the section, and other values write
    ''' nothing. On Error Resume Next keeps write errors from surfacing.
    ''' </summary>
    Private Sub FIL_HeaderCsv(ByRef sw As StreamWriterEx, ByVal p_Kubun As Integer, p_ItemCount As Integer)
        'エラートラップ
        On Error Resume Next
        ''区分設定
        Select Case p_Kubun
            Case 0
                '汎用ピン割付設定（GroupeID:PinAssign)
                sw.PrintLine((m_Assign & "".PadRight(p_ItemCount - 1, ",")))
                sw.PrintLine(("#" & rm.GetString("CSVFIL_CSVFIL_Assign_MainExplanation").ToString))
                sw.PrintLine(("#" & rm.GetString("CSVFIL_CSVFIL_Assign_MainHeader").ToString))
                sw.PrintLine("#----------------------------------------------")
            Case 1
                '汎用ピン割付設定（GroupeID:PinDiSelection)
                sw.PrintLine((m_DiSelection & "".PadRight(p_ItemCount - 1, ",")))
                sw.PrintLine(("#" & rm.GetString("CSVFIL_CSVFIL_Assign_MainExplanation").ToString))
                sw.PrintLine(("#" & rm.GetString("CSVFIL_CSVFIL_Assign_MainHeader").ToString))
                sw.PrintLine("#----------------------------------------------")
            Case 2
                '汎用ピン割付設定（GroupeID:PinDiException)
                sw.PrintLine((m_DiException & "".PadRight(p_ItemCount - 1, ",")))
                sw.PrintLine(("#" & rm.GetString("CSVFIL_CSVFIL_Assign_DiExceptionExplanation").ToString))
                sw.PrintLine(("#" & rm.GetString("CSVFIL_CSVFIL_Assign_DiExceptionHeader").ToString))
                sw.PrintLine("#----------------------------------------------")
            Case 3
                '汎用ピン割付設定（GroupeID:PinDoSelection)
                sw.PrintLine((m_DoSelection & "".PadRight(p_ItemCount - 1, ",")))
                sw.PrintLine(("#" & rm.GetString("CSVFIL_CSVFIL_Assign_DoSelectionExplanation").ToString))
                sw.PrintLine(("#" & rm.GetString("CSVFIL_CSVFIL_Assign_DoSelectionHeader").ToString))
                sw.PrintLine("#----------------------------------------------")
            Case 4
                '汎用ピン割付設定（GroupeID:PinNameSelection)
                sw.PrintLine((m_NameSelection & "".PadRight(p_ItemCount - 1, ",")))
                sw.PrintLine(("#" & rm.GetString("CSVFIL_CSVFIL_Assign_NameSelectionExplanation").ToString))
                sw.PrintLine(("#" & rm.GetString("CSVFIL_CSVFIL_Assign_NameSelectionHeader").ToString))
                sw.PrintLine("#----------------------------------------------")
            Case 5
                '汎用ピン割付設定（GroupeID:MonitorSelection)
                sw.PrintLine((m_MonitorSelection & "".PadRight(p_ItemCount - 1, ",")))
                sw.PrintLine(("#" & rm.GetString("CSVFIL_CSVFIL_Monitor_MainExplanation").ToString))
                sw.PrintLine(("#" & rm.GetString("CSVFIL_CSVFIL_Monitor_MainHeader").ToString))
                sw.PrintLine("#----------------------------------------------")
        End Select
    End Sub
#End Region

#Region "書込データの終了部分を書込 FIL_CloseCsv(sw,div)"
    ''' <summary>
    ''' Kind 0 ends a section with a separator and "END" padded with commas; 13 columns gives "END"
    ''' and 12 commas. padCount is clamped so a column count of 0 still works. Kind 1 hands over to
    ''' CsvFil.FIL_CloseCsv.
    ''' </summary>
    Private Sub FIL_CloseCsv(ByRef sw As StreamWriterEx, ByVal p_Kubun As Integer, ByVal p_ItemCount As Integer)
        ''区分設定
        Select Case p_Kubun
            Case 0
                'エラートラップ
                On Error Resume Next
                Dim padCount As Integer = p_ItemCount - 1
                If padCount < 0 Then
                    padCount = 0
                End If
                sw.PrintLine("#----------------------------------------------")
                sw.PrintLine("END" & "".PadRight(padCount, ","c))
            Case 1
                CsvFil.FIL_CloseCsv(sw, p_ItemCount)
        End Select
    End Sub
#End Region

#Region "データ部の書込 FIL_PutCsv(sw,p_Groupe,p_NoFrom,p_NoTo,p_EncordChange)"
    ''' <summary>
    ''' Calls PutDATA once for each i from p_NoFrom to p_NoTo inclusive and updates the status bar
    ''' each time. The save passes 0 and 0, so the section is written once.
    ''' </summary>
    Private Sub FIL_PutCsv(ByRef sw As StreamWriterEx, ByRef p_Groupe As String,
                           ByRef p_NoFrom As Short, ByRef p_NoTo As Short, ByRef p_EncordChange As Boolean)
        Dim i As Integer

        For i = p_NoFrom To p_NoTo
            Panaterm.UpdStat(rm.GetString("CSVFIL_CSVFIL_Assign_PutCsv_FileWrite").ToString & p_Groupe)
            PutDATA(sw, i, p_Groupe)
        Next
    End Sub
#End Region

#Region "書込データのメイン部分を書込 PutDATA(&sw,&i,p_Groupe)"
    ''' <summary>
    ''' Writes the data lines of one section. For CN5 PIN ASSIGN, each GLB_PinAssign entry becomes
    ''' 13 comma-separated fields. They are: pin, kind, OK/NG for Irrever, paired pin (blank when
    ''' -1), Point, then sign and name for position, speed, torque and FullColse. GetData2 reads the
    ''' same positions back, so the two must change together.
    ''' </summary>
    Private Sub PutDATA(ByRef sw As StreamWriterEx, ByRef i As Integer, ByVal p_Groupe As String)
        Dim dood As Integer
        Dim dld As String
        Dim PutStr As New System.Text.StringBuilder

        Select Case p_Groupe
            Case m_Assign
                For dood = 0 To (GLB_PinAssign.Length - 1)
                    PutStr.Length = 0
                    PutStr.Append((GLB_PinAssign(dood).PinNo))
                    PutStr.Append(",")
                    PutStr.Append((GLB_PinAssign(dood).CommunicationKind))
                    PutStr.Append(",")
                    If GLB_PinAssign(dood).Irrever Then
                        PutStr.Append("OK")
                    Else
                        PutStr.Append("NG")
                    End If
                    PutStr.Append(",")
                    If GLB_PinAssign(dood).SetPinNo > -1 Then
                        PutStr.Append((GLB_PinAssign(dood).SetPinNo))
                    Else
                        PutStr.Append("")
                    End If
                    PutStr.Append(",")
                    PutStr.Append((GLB_PinAssign(dood).Point))
                    PutStr.Append(",")
                    PutStr.Append((GLB_PinAssign(dood).Position.CommunicationSign))
                    PutStr.Append(",")                                      'v1.2.3.1Mod "位置付け機能名"の後のカンマ追加
                    PutStr.Append((GLB_PinAssign(dood).Position.CommunicationName))
                    PutStr.Append(",")
                    PutStr.Append((GLB_PinAssign(dood).Speed.CommunicationSign))
                    PutStr.Append(",")                                      'v1.2.3.1Mod "速度付け機能名"の後のカンマ追加
                    PutStr.Append((GLB_PinAssign(dood).Speed.CommunicationName))
                    PutStr.Append(",")
                    PutStr.Append((GLB_PinAssign(dood).Toruku.CommunicationSign))
                    PutStr.Append(",")                                      'v1.2.3.1Mod "トルクヅケ機能名"の後のカンマ追加
                    PutStr.Append((GLB_PinAssign(dood).Toruku.CommunicationName))
                    PutStr.Append(",")
                    PutStr.Append((GLB_PinAssign(dood).FullColse.CommunicationSign))
                    PutStr.Append(",")
                    PutStr.Append((GLB_PinAssign(dood).FullColse.CommunicationName))
                    PutStr.Append("".PadRight(0, ","))
                    sw.PrintLine(PutStr.ToString())
                Next

            ' Each row holds the command number and position sign from table 0, the speed and
            ' torque signs from tables 1 and 2, then ValueA and ValueB of table 0 formatted by
            ' uty.UTY_0xHex2.
            Case m_DiSelection
                For dood = 0 To Glb0.GLB_PinDiSelectionPinCount
                    PutStr.Length = 0
                    PutStr.Append(GLB_PinDiSelection(0, dood).CommandNo)
                    PutStr.Append(",")
                    PutStr.Append(GLB_PinDiSelection(0, dood).CommunicationSign)
                    PutStr.Append(",")
                    PutStr.Append(GLB_PinDiSelection(1, dood).CommunicationSign)
                    PutStr.Append(",")
                    PutStr.Append(GLB_PinDiSelection(2, dood).CommunicationSign)
                    PutStr.Append(",")
                    PutStr.Append(uty.UTY_0xHex2(GLB_PinDiSelection(0, dood).ValueA))
                    PutStr.Append(",")
                    PutStr.Append(uty.UTY_0xHex2(GLB_PinDiSelection(0, dood).ValueB))
                    PutStr.Append("".PadRight(-2, ","))
                    sw.PrintLine(PutStr.ToString())
                Next
            Case m_DiException
                For dood = 0 To (Glb0.GLB_PinDiException.Length - 1)
                    PutStr.Length = 0
                    PutStr.Append(GLB_PinDiException(dood).CommunicationSign)
                    PutStr.Append(",")
                    PutStr.Append(GLB_PinDiException(dood).PinNo)
                    PutStr.Append("".PadRight(0, ","))
                    sw.PrintLine(PutStr.ToString())
                Next

            Case m_DoSelection
                For dood = 0 To GLB_PinDoSelectionPinCount
                    PutStr.Length = 0
                    PutStr.Append(GLB_PinDoSelection(0, dood).CommandNo)
                    PutStr.Append(",")
                    PutStr.Append(GLB_PinDoSelection(0, dood).CommunicationSign)
                    PutStr.Append(",")
                    PutStr.Append(GLB_PinDoSelection(1, dood).CommunicationSign)
                    PutStr.Append(",")
                    PutStr.Append(GLB_PinDoSelection(2, dood).CommunicationSign)
                    PutStr.Append(",")
                    PutStr.Append((uty.UTY_0xHex2(GLB_PinDoSelection(0, dood).Value)))
                    PutStr.Append("".PadRight(-1, ","))
                    sw.PrintLine(PutStr.ToString())
                Next
            Case m_NameSelection
                For dood = 0 To (GLB_PinNameSelection.Length - 1)
                    PutStr.Length = 0
                    PutStr.Append(GLB_PinNameSelection(dood).CommunicationSign)
                    PutStr.Append(",")
                    PutStr.Append(GLB_PinNameSelection(dood).CommunicationName)
                    PutStr.Append("".PadRight(0, ","))
                    sw.PrintLine(PutStr.ToString())
                Next
            ' A single line: a fixed 0, then GLB_MonitorSelection's speed and three signal names.
            Case m_MonitorSelection
                PutStr.Length = 0
                PutStr.Append("0")
                PutStr.Append(",")
                PutStr.Append(GLB_MonitorSelection.Speed)
                PutStr.Append(",")
                PutStr.Append(GLB_MonitorSelection.ShingoName1)
                PutStr.Append(",")
                PutStr.Append(GLB_MonitorSelection.ShingoName2)
                PutStr.Append(",")
                PutStr.Append(GLB_MonitorSelection.ShingoName3)
                PutStr.Append("".PadRight(0, ","))
                sw.PrintLine(PutStr.ToString())
        End Select
    End Sub
#End Region

#End Region

#Region "CSVデータファイルを読み込む CSVDataFileRead()"
    ''' <summary>
    ''' Reads ini\&lt;FName&gt;.pac5 from the application data folder through CSV_GetMonAssignData,
    ''' as UTF-16.
    ''' </summary>
    Private Function CSV_GetMonData(ByRef FName As String) As Boolean
        Dim Result As Boolean = False
        Dim defDir As String = uty.UTY_AppDataFullPath("ini\" & FName & ".pac5").ToString
        Result = CSV_GetMonAssignData(defDir, False)
        CSV_GetMonData = Result
    End Function
    ''' <summary>
    ''' Reads an assignment CSV back into GLB_PinAssign. The first non-comment line must be PinData,
    ''' or reading stops and False is returned. After that it walks the sections: GetDiscernment
    ''' reads each section tag, then data lines go to GetData2 until END, CSV END or end of file. It
    ''' returns True whenever the walk finishes without an exception, even if no line was applied.
    ''' </summary>
    Private Function CSV_GetMonAssignData(ByRef FName As String _
                                     , Optional ByRef EncordChange As Boolean = False) As Boolean

        Dim CsvResult As Boolean
        Dim srcFile As StreamReaderEx = Nothing
        Dim GroupID As String
        Dim state As String
        Dim Pos As Short
        Dim rec As Integer
        Dim CSVEND As String = "CSV END"
        Dim END_str As String = "END"

        CsvResult = False

        Try
            'エラートラップ初期化
            Err().Clear()

            '== ファイル存在チェック ==============================================
            If My.Computer.FileSystem.FileExists(FName) = False Then
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                Exit Function
            End If

            '== オープン ========================================================
            If (EncordChange = True) Then
                ' EncordChange picks the encoding named by the resource; otherwise the file is
                ' read as UTF-16, which is what CSV_GetMonData asks for.
                srcFile = New StreamReaderEx(FName, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString))
            Else
                srcFile = New StreamReaderEx(FName, System.Text.Encoding.GetEncoding("UTF-16"))
            End If

            If Err().Number <> 0 Then
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                Exit Function
            Else
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName, 4)
            End If

            Cursor.Current = Cursors.WaitCursor

            '== ヘダー部分読み込み =================================================
            GroupID = GetDiscernment(srcFile)
            If Err().Number <> 0 Then Exit Function
            '----- パラメータ「PinData」 -----
            If GroupID <> m_PinFileIndex Then Exit Function

            '== データ部取得 ===================================================
            state = ""
            ' state is "" while reading data, "E" at a section's END and "CE" at CSV END. It is
            ' "F" when a CN5 PIN ASSIGN tag turns up among data lines. With "F" the outer loop
            ' skips reading a header, because the tag just read is already the next GroupID. With
            ' "CE" the outer loop ends.
            Do
                If state <> "F" Then
                    'パラメータエンド
                    If state = "CE" Then Exit Do

                    'ヘダー部取得
                    GroupID = GetDiscernment(srcFile)
                    If Err().Number <> 0 OrElse GroupID = CSVEND Then Exit Do
                End If

                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & GroupID, 1)
                state = ""

                'データ部取得
                Do
                    ' GetDiscernment returns the whole line for data rows, so it is split into
                    ' fields here. A tag line yields just the tag as item(0).
                    Dim item As String() = Split(GetDiscernment(srcFile), ",")
                    If item(0) = END_str Then
                        state = "E"
                    End If

                    If item(0) = CSVEND Then
                        state = "CE"
                    End If
                    If item(0) = m_Assign Then
                        state = "F"             'info ヘダーで初期化
                    End If

                    If state <> "F" Then
                        If (state = "E") OrElse (state = "CE") Then
                            Exit Do                 'データ部を読み込まない
                        End If
                    Else
                        GroupID = item(0)       'ヘダーのセット
                        Exit Do
                    End If

                    '読み込みデータをデータ格納へ書き込み
                    GetData2(item, rec, GroupID)

                    If Err().Number <> 0 Then
                        Exit Do
                    End If

                Loop
            Loop

            CsvResult = True

        Catch ex As Exception
            CsvResult = False
        Finally
            ' ファイルクローズ
            If Not IsNothing(srcFile) Then
                srcFile.Close()
                srcFile.Dispose()
            End If
        End Try

        Cursor.Current = Cursors.Default
        Return CsvResult

    End Function
#End Region

#Region "CSV形式のファイルのヘダー部を取得 GetDiscernment(sr)"
    ''' <summary>
    ''' Returns the next line that is not a comment, skipping lines whose first field starts with
    ''' '#'. For a known section tag, END or CSV END it returns only the trimmed tag; for any other
    ''' line it returns the whole trimmed line, and an empty line comes back as "". At end of file
    ''' or on an exception it returns "CSV END", which callers treat as the end marker.
    ''' </summary>
    Private Function GetDiscernment(ByRef sr As StreamReaderEx) As String

        Dim Data As String = ""
        Dim w As String()

        Const CSVEND As String = "CSV END"

        Try
            If sr.getEof = True Then
                Data = CSVEND
                Return Trim(Data)
            End If

            ' コメント行を読み飛ばし、最初のデータ行を返す
            Do

                Data = sr.LineInput
                w = Split(Data, ",")
                If Strings.Left(Trim(w(0)), 1) <> "#" Then
                    Select Case Trim(w(0))
                        Case m_PinFileIndex 'PinData
                            Data = (Trim(w(0)))
                        Case m_Assign       'CN5 PIN ASSIGN
                            Data = (Trim(w(0)))
                        Case m_DiSelection  'PIN DI SELECTION
                            Data = (Trim(w(0)))
                        Case m_DiException  'PIN DI EXCEPTION
                            Data = (Trim(w(0)))
                        Case m_DoSelection  'PIN DO SELECTION
                            Data = (Trim(w(0)))
                        Case m_NameSelection  'PIN NAME SELECTION
                            Data = (Trim(w(0)))
                        Case m_MonitorSelection  'MONITOR SELECTION
                            Data = (Trim(w(0)))
                        Case m_PosInException  'POS IN EXCEPTION
                            Data = (Trim(w(0)))
                        Case m_PosInLogicException  'POS IN LOGIC EXCEPTION
                            Data = (Trim(w(0)))
                        Case m_PosOutException  'POS OUT EXCEPTION
                            Data = (Trim(w(0)))
                        Case CSVEND
                            Data = (Trim(w(0)))
                        Case "END"
                            Data = (Trim(w(0)))
                    End Select
                    Exit Do
                End If
                If sr.getEof = True Then
                    Data = CSVEND
                    Exit Do
                End If
            Loop
        Catch er As Exception
            Data = CSVEND
        End Try
        Return Trim(Data)
    End Function
#End Region

#Region "Valコマンドの代替 GetVal(S)"
    ''' <summary>
    ''' Parses decimal or 0x-prefixed hex text to an Integer. "0x1F" becomes "&amp;H1F" and then 31.
    ''' The prefix counts only when the text is longer than two characters, so "0x" alone is not
    ''' hex. Text that IsNumeric rejects is logged and 0 is returned.
    ''' </summary>
    Public Function GetVal(ByVal S As String) As Integer
        Dim v As Integer
        Dim i As Integer
        Dim fHex As Boolean
        Dim wS As String

        fHex = False
        v = 0

        If Len(S) > 2 Then
            Select Case Strings.Left(S, 2)
                Case "0x", "0X"
                    fHex = True
            End Select

        End If

        If (fHex = True) Then
            S = "&H" & Mid(S, 3)
        End If

        If IsNumeric(S) = False Then
            'エラー記録
            FrmLog.log(rm.GetString("DEFFIL_DEFFIL_DEFFIL_GetVal_Unknown").ToString & S, 1)
            Exit Function
        End If

        i = CInt(Val(S))

        v = i
        GetVal = v
    End Function
#End Region

#Region "アイテムの配列からパラメータを読み込み GetData2(ByRef GetItem(), ByRef i, p_Type, Write)"
    ''' <summary>
    ''' Applies one CN5 PIN ASSIGN line to GLB_PinAssign; other section types are ignored. Fields 0
    ''' and 3 may hold '/'-separated lists, walked in parallel, each pass rewriting fields 0 and 3
    ''' of GetItem. The pass stops unless field 0 is numeric, field 1 is DI or DO, and the pin
    ''' exists. Fields 5, 7 and 9 set the position, speed and torque signs, and names are looked up
    ''' again rather than taken from fields 6, 8 and 10. On return, i holds the field count, or 0
    ''' after an exception.
    ''' </summary>
    Private Sub GetData2(ByRef GetItem() As String, ByRef i As Integer, ByVal p_Type As String, Optional ByRef Write As Boolean = True)

        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim n As Integer
        Dim p As Integer
        Dim count As Integer
        Dim Index As Integer = -1
        Dim CHK As Integer = 0

        Try
            count = GetItem.Length  'データアイテムセット
            If count <= 0 Then Exit Sub

            If Write = True Then
                Select Case p_Type

                    Case m_Assign
                        Dim IndexPinNo As String() = Split(GetItem(0), "/")
                        Dim IndexSelectPin As String() = Split(GetItem(3), "/")

                        m = GLB_PinNameSelection.Length - 1
                        For j = LBound(IndexPinNo) To UBound(IndexSelectPin)
                            If IndexPinNo(j) = "" Then
                                Exit For
                            End If
                            GetItem(0) = IndexPinNo(j)
                            GetItem(3) = IndexSelectPin(j)

                            For k = 0 To count - 1
                                Select Case k
                                    Case 0
                                        If IsNumeric(GetItem(k)) = True Then
                                        Else
                                            Exit For
                                        End If
                                    Case 1
                                        If Trim(GetItem(k)) = m_InpCode Or Trim(GetItem(k)) = m_ExpCode Then
                                        Else
                                            Exit For
                                        End If
                                        For p = LBound(GLB_PinAssign) To UBound(GLB_PinAssign)
                                            ' Int(GetItem(0)) relies on the numeric test in case 0
                                            ' having passed. The first GLB_PinAssign entry with
                                            ' that PinNo is used.
                                            If Int(GetItem(0)) = GLB_PinAssign(p).PinNo Then
                                                Index = p
                                                Exit For
                                            End If
                                        Next
                                        If Index = -1 Then
                                            Exit For
                                        End If
                                    Case 2
                                        'pin irrev
                                    Case 3
                                        'set pin no
                                    Case 4
                                        'point
                                    Case 5
                                        '位置付け機能
                                        GLB_PinAssign(Index).Position.CommunicationSign = Trim(GetItem(k))

                                        ' Every name entry is scanned, so the last one with the
                                        ' same sign supplies the name. A sign with no entry keeps
                                        ' the previous name.
                                        For n = 0 To m
                                            If GLB_PinNameSelection(n).CommunicationSign = GLB_PinAssign(Index).Position.CommunicationSign Then
                                                GLB_PinAssign(Index).Position.CommunicationName = GLB_PinNameSelection(n).CommunicationName
                                            End If
                                        Next
                                    Case 6
                                        '位置付け機能名
                                    Case 7
                                        '速度機能
                                        GLB_PinAssign(Index).Speed.CommunicationSign = Trim(GetItem(k))

                                        For n = 0 To m
                                            If GLB_PinNameSelection(n).CommunicationSign = GLB_PinAssign(Index).Speed.CommunicationSign Then
                                                GLB_PinAssign(Index).Speed.CommunicationName = GLB_PinNameSelection(n).CommunicationName
                                            End If
                                        Next
                                    Case 8
                                        '速度機能名
                                    Case 9
                                        'トルク機能
                                        GLB_PinAssign(Index).Toruku.CommunicationSign = Trim(GetItem(k))

                                        For n = 0 To m
                                            If GLB_PinNameSelection(n).CommunicationSign = GLB_PinAssign(Index).Toruku.CommunicationSign Then
                                                GLB_PinAssign(Index).Toruku.CommunicationName = GLB_PinNameSelection(n).CommunicationName
                                            End If
                                        Next
                                    Case 10
                                    Case 11
                                    Case 12
                                    Case 13
                                    Case 14
                                    Case Else
                                        Exit For
                                End Select
                            Next

                        Next
                End Select


            End If

            '読み込んだアイテム数を返す
            CHK = count

            Exit Sub

        Catch ex As Exception
            CHK = 0
        Finally
            i = CHK
        End Try

    End Sub
#End Region

#Region "ピン割り付け設定データを格納 GetGridINData(p_SyoriFlg,p_ReDisp)"
    ''' <summary>
    ''' Two jobs. First it resets the DI grid: with p_ReDisp False it clears to one blank row, then
    ''' pads to placeholder rows based on grid height. Then, when p_SyoriFlg is True, it copies
    ''' every DI pin with Irrever set and NoSetFlg False into GridDataIN and adds each pin's
    ''' physical signal name. If the first entry holds a pin and p_ReDisp is False, it also sizes
    ''' the grid to the array and lays out the columns.
    ''' </summary>
    Private Function GetGridINData(ByVal p_SyoriFlg As Boolean, Optional ByVal p_ReDisp As Boolean = False) As Boolean
        Dim Gridrows As Integer 'グリッドデータ行数
        Dim DispCount As New TreeNode
        Dim pal_num As Integer
        Dim count As Integer
        Dim tmin As Integer
        Dim i, j, ki As Integer
        Dim z As Boolean
        ' Height is divided by 20 to estimate how many rows fit. A 300-pixel grid gives 15 - 1 =
        ' 14, or 13 once GridStartFlg is non-zero. The RowCount set below is then 14 on the first
        ' layout and 12 afterwards.
        Dim GetRowCount As Integer = dvgInpData.Height \ 20 - 1
        With dvgInpData
            If GridStartFlg <> 0 Then GetRowCount -= 1
            .Enabled = False
            If p_ReDisp = False Then
                .RowCount = 1
                Gridrows = 0

                .Rows(Gridrows).Cells("dvgCIPinNo").Value = ""
                .Rows(Gridrows).Cells("dvgCIPoint").Value = ""
                .Rows(Gridrows).Cells("dvgCIPosition").Value = ""
                .Rows(Gridrows).Cells("dvgCISpeed").Value = ""
                .Rows(Gridrows).Cells("dvgCIToruku").Value = ""

                'No,名称,位置付け,速度,トルク
                '空行を出す処理  'v1.1.8.0Add
                If GetRowCount > 0 Then
                    If GridStartFlg = 0 Then
                        .RowCount = GetRowCount
                    Else
                        .RowCount = GetRowCount - 1
                    End If
                    If .RowCount > 0 Then .Rows(0).Selected = True
                End If
            End If
        End With

        If p_SyoriFlg = True Then
            'データグリッドのリフレッシュ
            Gridrows = 0
            'グリッドのデータ
            If p_ReDisp = False Then
                ' With p_ReDisp False the array restarts at one cleared entry. With True the
                ' existing entries are overwritten in place, so the array must already be long
                ' enough for every pin copied below.
                ReDim GridDataIN(Gridrows)
                GridDataIN(Gridrows).Initialize()
            End If

            'ピンの数だけ処理を繰り返す
            count = GLB_PinAssign.Length - 1
            tmin = GLB_PhysicalSignal.Length - 1
            For i = 0 To count
                Select Case GLB_PinAssign(i).CommunicationKind
                    Case m_InpCode
                        If GLB_PinAssign(i).Irrever = True Then
                            If p_ReDisp = False Then
                                ' Gridrows advances only for pins with NoSetFlg False. A pin with
                                ' NoSetFlg True therefore gets a cleared slot, which the next
                                ' copied pin reuses.
                                ReDim Preserve GridDataIN(Gridrows)
                                GridDataIN(Gridrows).Initialize()
                            End If
                            If GLB_PinAssign(i).NoSetFlg = False Then
                                GridDataIN(Gridrows).PinNo = GLB_PinAssign(i).PinNo
                                GridDataIN(Gridrows).DispPinNo = GLB_PinAssign(i).DispPinNo
                                GridDataIN(Gridrows).NoSetFlg = GLB_PinAssign(i).NoSetFlg
                                GridDataIN(Gridrows).CommunicationKind = GLB_PinAssign(i).CommunicationKind
                                GridDataIN(Gridrows).Irrever = GLB_PinAssign(i).Irrever
                                GridDataIN(Gridrows).SetPinNo = GLB_PinAssign(i).SetPinNo
                                GridDataIN(Gridrows).DispSetPinNo = GLB_PinAssign(i).DispSetPinNo
                                GridDataIN(Gridrows).Point = GLB_PinAssign(i).Point
                                ' Signs pass through SetCommunicationSign, so a sign whose name is
                                ' the not-defined text is stored as that text and later rejected
                                ' by InputErrorCheck.
                                GridDataIN(Gridrows).Position.CommunicationSign = SetCommunicationSign(GLB_PinAssign(i).Position)
                                GridDataIN(Gridrows).Position.CommunicationName = GLB_PinAssign(i).Position.CommunicationName
                                GridDataIN(Gridrows).Speed.CommunicationSign = SetCommunicationSign(GLB_PinAssign(i).Speed)
                                GridDataIN(Gridrows).Speed.CommunicationName = GLB_PinAssign(i).Speed.CommunicationName
                                GridDataIN(Gridrows).Toruku.CommunicationSign = SetCommunicationSign(GLB_PinAssign(i).Toruku)
                                GridDataIN(Gridrows).Toruku.CommunicationName = GLB_PinAssign(i).Toruku.CommunicationName
                                GridDataIN(Gridrows).FullColse.CommunicationSign = SetCommunicationSign(GLB_PinAssign(i).FullColse)
                                GridDataIN(Gridrows).FullColse.CommunicationName = GLB_PinAssign(i).FullColse.CommunicationName
                                GridDataIN(Gridrows).Position.No = GLB_PinAssign(i).Position.No
                                GridDataIN(Gridrows).Speed.No = GLB_PinAssign(i).Speed.No
                                GridDataIN(Gridrows).Toruku.No = GLB_PinAssign(i).Toruku.No
                                GridDataIN(Gridrows).Value = GLB_PinAssign(i).Value
                                GridDataIN(Gridrows).Position.Point = GLB_PinAssign(i).Position.Point
                                GridDataIN(Gridrows).Position.Value = GLB_PinAssign(i).Position.Value
                                GridDataIN(Gridrows).Speed.Point = GLB_PinAssign(i).Speed.Point
                                GridDataIN(Gridrows).Speed.Value = GLB_PinAssign(i).Speed.Value
                                GridDataIN(Gridrows).Toruku.Point = GLB_PinAssign(i).Toruku.Point
                                GridDataIN(Gridrows).Toruku.Value = GLB_PinAssign(i).Toruku.Value
                                '物理信号名の取得
                                For j = 0 To tmin
                                    ' Sign takes the position sign of the first GLB_PhysicalSignal
                                    ' entry for the same pin, and appears in brackets in display
                                    ' names.
                                    If GLB_PhysicalSignal(j).PinNo = GridDataIN(Gridrows).PinNo Then
                                        GridDataIN(Gridrows).Sign = GLB_PhysicalSignal(j).Position.CommunicationSign
                                        Exit For
                                    End If
                                Next
                                Gridrows += 1
                            End If
                        End If
                End Select
            Next
            Gridrows = 0
            'データグリッドに設定
            If GridDataIN(Gridrows).PinNo >= 0 Then
                ' The grid is re-enabled only when the first entry holds a real pin; otherwise it
                ' stays disabled from the start of this method.
                dvgInpData.Enabled = True
                If p_ReDisp = False Then
                    pal_num = 0
                    With dvgInpData
                        ' Sized to the array so GetGridINData2 can write one row per entry;
                        ' GetGridINData2 then trims it to the rows actually written.
                        .RowCount = GridDataIN.Length   'v1.2.1.6Add
                        .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Dim CellStyle1 As New DataGridViewCellStyle(.DefaultCellStyle)
                        CellStyle1.Alignment = DataGridViewContentAlignment.MiddleLeft
                        CellStyle1.Font = m_ItemFont
                        .DefaultCellStyle = CellStyle1
                        GridStartFlg = 1

                        With dvgCIPinNo
                            .HeaderText = (rm.GetString("FrmAssign_FrmAssign_PinNoHeader").ToString)
                            .MinimumWidth = dvgInpData_Min.min
                            ' Widths are derived from the grid width, with floors from
                            ' dvgInpData_Min. For a 640-pixel grid the pin column is 640 \ 8 - 3 =
                            ' 77. Each function column is 640 \ 4 + 640 \ 8 \ 3 - 6 = 160 + 26 - 6
                            ' = 180.
                            .Width = dvgInpData.Width \ 8 - 3
                            If .Width < dvgInpData_Min.dvgCINo Then .Width = dvgInpData_Min.dvgCINo
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                            If .Visible Then pal_num += .Width
                        End With
                        'CApos
                        With dvgCIPosition
                            .HeaderText = (GLB_PinInfomation.PositionTitle)
                            .MinimumWidth = dvgInpData_Min.min
                            .Width = dvgInpData.Width \ 4 + dvgInpData.Width \ 8 \ 3 - 6
                            If .Width < dvgInpData_Min.dvgCIPosition Then .Width = dvgInpData_Min.dvgCIPosition
                            If .Visible Then pal_num += .Width
                        End With
                        'CAspe
                        With dvgCISpeed
                            .HeaderText = (GLB_PinInfomation.SpeedTitle)
                            .MinimumWidth = dvgInpData_Min.min
                            .Width = dvgInpData.Width \ 4 + dvgInpData.Width \ 8 \ 3 - 6
                            If .Width < dvgInpData_Min.dvgCISeed Then .Width = dvgInpData_Min.dvgCISeed
                            If .Visible Then pal_num += .Width
                        End With
                        'CAtor
                        With dvgCIToruku
                            .HeaderText = (GLB_PinInfomation.TorukuTitle)
                            .MinimumWidth = dvgInpData_Min.min
                            .Width = dvgInpData.Width \ 4 + dvgInpData.Width \ 8 \ 3 - 6
                            If .Width < dvgInpData_Min.dvgCIToruku Then .Width = dvgInpData_Min.dvgCIToruku
                            If .Visible Then pal_num += .Width
                        End With
                    End With
                End If
            End If

        End If

    End Function
#End Region
#Region "ピン割り付け設定データを格納(表示順を制御) GetGridINData2(p_SyoriFlg,p_ReDisp)"
    ''' <summary>
    ''' Writes GridDataIN into the DI grid. A row is skipped when its PinNo equals the SetPinNo of
    ''' any earlier row. Written rows are packed from row 0, and RowCount is then cut to the number
    ''' written, so the grid must already have at least that many rows. The contact column shows
    ''' Point 0, 1 or 2 as A, B or always text, otherwise blank. Each function cell is the sign plus
    ''' "_" and the SetPointName text when that is not empty.
    ''' </summary>
    Private Function GetGridINData2(ByVal p_SyoriFlg As Boolean) As Boolean
        Dim rows As Integer 'データフラグ
        Dim idx As Integer
        Dim Num As Integer
        Dim Name As String
        Dim i, j As Integer
        Dim FirstLindex As Boolean
        Dim ops As Integer = 0
        With dvgInpData
            For i = 0 To GridDataIN.Length - 1
                FirstLindex = True
                ' Only earlier rows are compared, so the first row of a pair is kept and the later
                ' one dropped.
                For j = 0 To i - 1
                    If GridDataIN(i).PinNo = GridDataIN(j).SetPinNo Then
                        'v1.1.8.0Add ↓
                        FirstLindex = False
                    End If
                    'v1.1.8.0Add ↑

                Next
                If FirstLindex Then
                    .Rows(ops).Cells("dvgCIPinNo").Value = SetPinNoName(GridDataIN(i), False)
                    Select Case GridDataIN(i).Point
                        Case 0
                            .Rows(ops).Cells("dvgCIPoint").Value = rm.GetString("FrmAssign_FrmAssign_GetGridINData2_A_CONN").ToString 'Privilege:A Connection
                        Case 1
                            .Rows(ops).Cells("dvgCIPoint").Value = rm.GetString("FrmAssign_FrmAssign_GetGridINData2_B_CONN").ToString 'Privilege:B Connection
                        Case 2
                            .Rows(ops).Cells("dvgCIPoint").Value = rm.GetString("FrmAssign_FrmAssign_GetGridINData2_ALWAYS").ToString 'Always
                        Case Else
                            .Rows(ops).Cells("dvgCIPoint").Value = ""
                    End Select
                    .Rows(ops).Cells("dvgCIPosition").Value = GridDataIN(i).Position.CommunicationSign
                    .Rows(ops).Cells("dvgCISpeed").Value = GridDataIN(i).Speed.CommunicationSign
                    .Rows(ops).Cells("dvgCIToruku").Value = GridDataIN(i).Toruku.CommunicationSign
                    Dim strValue As String = SetPointName(GridDataIN(i).Position.Point)
                    If strValue <> "" Then .Rows(ops).Cells("dvgCIPosition").Value &= ("_" & strValue)
                    strValue = SetPointName(GridDataIN(i).Speed.Point)
                    If strValue <> "" Then .Rows(ops).Cells("dvgCISpeed").Value &= ("_" & strValue)
                    strValue = SetPointName(GridDataIN(i).Toruku.Point)
                    If strValue <> "" Then .Rows(ops).Cells("dvgCIToruku").Value &= ("_" & strValue)
                    ops = ops + 1
                End If
            Next
            'v1.1.8.0Mod ↓
            .RowCount = ops
            'v1.1.8.0Mod ↑
        End With
    End Function
#End Region
#Region "ピン割り付け設定データを格納 GetGridOUTData(p_SyoriFlg,p_ReDisp)"
    ''' <summary>
    ''' Output twin of GetGridINData, for DO pins. It fills GridDataOUT and dvgExpData with the same
    ''' placeholder-row and column-width rules, and the same in-place overwrite when p_ReDisp is
    ''' True.
    ''' </summary>
    Private Function GetGridOUTData(ByVal p_SyoriFlg As Boolean, Optional ByVal p_ReDisp As Boolean = False) As Boolean
        Dim Gridrows As Integer 'グリッドデータ行数
        Dim DispCount As New TreeNode
        Dim pal_num As Integer
        Dim count As Integer
        Dim tmin As Integer
        Dim i, j, ki As Integer
        Dim Inflag As Boolean
        ' Same row estimate as GetGridINData: Height \ 20 - 1, one less once GridStartFlg is set.
        Dim GetRowCount As Integer = dvgExpData.Height \ 20 - 1
        With dvgExpData
            If GridStartFlg <> 0 Then GetRowCount -= 1
            .Enabled = False
            If p_ReDisp = False Then
                .RowCount = 1
                Gridrows = 0

                .Rows(Gridrows).Cells("dvgCOPinNo").Value = ""
                .Rows(Gridrows).Cells("dvgCOPosition").Value = ""
                .Rows(Gridrows).Cells("dvgCOSpeed").Value = ""
                .Rows(Gridrows).Cells("dvgCOToruku").Value = ""

                'No,名称,位置付け,速度,トルク
                '空行を出す処理  'v1.1.8.0Add
                If GetRowCount > 0 Then
                    If GridStartFlg = 0 Then
                        .RowCount = GetRowCount
                    Else
                        'v1.2.1.6Mod
                        .RowCount = GetRowCount - 1
                    End If
                    If .RowCount > 0 Then .Rows(0).Selected = True
                End If
            End If
        End With

        If p_SyoriFlg = True Then
            'データグリッドのリフレッシュ
            Gridrows = 0
            'グリッドのデータ
            If p_ReDisp = False Then
                ReDim GridDataOUT(Gridrows)
                GridDataOUT(Gridrows).Initialize()
            End If

            'ピンの数だけ処理を繰り返す
            count = GLB_PinAssign.Length - 1
            tmin = GLB_PhysicalSignal.Length - 1
            For i = 0 To count
                Select Case GLB_PinAssign(i).CommunicationKind
                    Case m_ExpCode
                        If GLB_PinAssign(i).Irrever = True Then
                            If p_ReDisp = False Then
                                ReDim Preserve GridDataOUT(Gridrows)
                                GridDataOUT(Gridrows).Initialize()
                            End If
                            If GLB_PinAssign(i).NoSetFlg = False Then
                                GridDataOUT(Gridrows).PinNo = GLB_PinAssign(i).PinNo
                                GridDataOUT(Gridrows).DispPinNo = GLB_PinAssign(i).DispPinNo
                                GridDataOUT(Gridrows).NoSetFlg = GLB_PinAssign(i).NoSetFlg
                                GridDataOUT(Gridrows).CommunicationKind = GLB_PinAssign(i).CommunicationKind
                                GridDataOUT(Gridrows).Irrever = GLB_PinAssign(i).Irrever
                                GridDataOUT(Gridrows).SetPinNo = GLB_PinAssign(i).SetPinNo
                                GridDataOUT(Gridrows).DispSetPinNo = GLB_PinAssign(i).DispSetPinNo
                                GridDataOUT(Gridrows).Point = GLB_PinAssign(i).Point
                                GridDataOUT(Gridrows).Position.CommunicationSign = SetCommunicationSign(GLB_PinAssign(i).Position)
                                GridDataOUT(Gridrows).Position.CommunicationName = GLB_PinAssign(i).Position.CommunicationName
                                GridDataOUT(Gridrows).Speed.CommunicationSign = SetCommunicationSign(GLB_PinAssign(i).Speed)
                                GridDataOUT(Gridrows).Speed.CommunicationName = GLB_PinAssign(i).Speed.CommunicationName
                                GridDataOUT(Gridrows).Toruku.CommunicationSign = SetCommunicationSign(GLB_PinAssign(i).Toruku)
                                GridDataOUT(Gridrows).Toruku.CommunicationName = GLB_PinAssign(i).Toruku.CommunicationName
                                GridDataOUT(Gridrows).FullColse.CommunicationSign = SetCommunicationSign(GLB_PinAssign(i).FullColse)
                                GridDataOUT(Gridrows).FullColse.CommunicationName = GLB_PinAssign(i).FullColse.CommunicationName
                                GridDataOUT(Gridrows).Position.No = GLB_PinAssign(i).Position.No
                                GridDataOUT(Gridrows).Speed.No = GLB_PinAssign(i).Speed.No
                                GridDataOUT(Gridrows).Toruku.No = GLB_PinAssign(i).Toruku.No
                                GridDataOUT(Gridrows).Value = GLB_PinAssign(i).Value
                                '物理信号名の取得
                                For j = 0 To tmin
                                    If GLB_PhysicalSignal(j).PinNo = GridDataOUT(Gridrows).PinNo Then
                                        GridDataOUT(Gridrows).Sign = GLB_PhysicalSignal(j).Position.CommunicationSign
                                        Exit For
                                    End If
                                Next
                                Gridrows += 1
                            End If
                        End If
                End Select
            Next
            Gridrows = 0
            'データグリッドに設定
            If GridDataOUT(Gridrows).PinNo >= 0 Then
                dvgExpData.Enabled = True
                If p_ReDisp = False Then
                    pal_num = 0
                    With dvgExpData
                        .RowCount = GridDataOUT.Length  'v1.2.1.6Add
                        .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Dim CellStyle2 As New DataGridViewCellStyle(.DefaultCellStyle)
                        CellStyle2.Alignment = DataGridViewContentAlignment.MiddleLeft
                        CellStyle2.Font = m_ItemFont
                        .DefaultCellStyle = CellStyle2
                        GridStartFlg = 1

                        With dvgCOPinNo
                            .HeaderText = (rm.GetString("FrmAssign_FrmAssign_PinNoHeader").ToString)
                            .MinimumWidth = dvgInpData_Min.min
                            .Width = dvgExpData.Width \ 8 - 3
                            If .Width < dvgInpData_Min.dvgCONo Then .Width = dvgInpData_Min.dvgCONo
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                            If .Visible Then pal_num += .Width
                        End With
                        'CApos
                        With dvgCOPosition
                            .HeaderText = (GLB_PinInfomation.PositionTitle)
                            .MinimumWidth = dvgInpData_Min.min
                            .Width = dvgExpData.Width \ 4 + dvgExpData.Width \ 8 \ 3 - 6
                            If .Width < dvgInpData_Min.dvgCOPosition Then .Width = dvgInpData_Min.dvgCOPosition
                            If .Visible Then pal_num += .Width
                        End With
                        'CAspe
                        With dvgCOSpeed
                            .HeaderText = (GLB_PinInfomation.SpeedTitle)
                            .MinimumWidth = dvgInpData_Min.min
                            .Width = dvgExpData.Width \ 4 + dvgExpData.Width \ 8 \ 3 - 6
                            If .Width < dvgInpData_Min.dvgCOSeed Then .Width = dvgInpData_Min.dvgCOSeed
                            If .Visible Then pal_num += .Width
                        End With
                        'CAtor
                        With dvgCOToruku
                            .HeaderText = (GLB_PinInfomation.TorukuTitle)
                            .MinimumWidth = dvgInpData_Min.min
                            .Width = dvgExpData.Width \ 4 + dvgExpData.Width \ 8 \ 3 - 6
                            If .Width < dvgInpData_Min.dvgCOToruku Then .Width = dvgInpData_Min.dvgCOToruku
                            If .Visible Then pal_num += .Width
                        End With
                    End With
                End If
            End If
        End If

    End Function
#End Region
#Region "ピン割り付け設定データを格納(表示順を制御) GetGridOUTData2(p_SyoriFlg,p_ReDisp)"
    ''' <summary>
    ''' Writes GridDataOUT into the DO grid like GetGridINData2, with the same rule for skipping
    ''' paired pins. Here the pin cell includes the paired pin, as in "3/4 (X)", and there is no
    ''' contact column or suffix. The double-click and restore handlers parse that cell format.
    ''' </summary>
    Private Function GetGridOUTData2(ByVal p_SyoriFlg As Boolean) As Boolean
        Dim rows As Integer 'データフラグ
        Dim idx As Integer
        Dim Num As Integer
        Dim Name As String
        Dim i, j As Integer
        Dim FirstLindex As Boolean
        Dim ops As Integer = 0
        With dvgExpData
            For i = 0 To GridDataOUT.Length - 1
                FirstLindex = True
                For j = 0 To i - 1
                    If GridDataOUT(i).PinNo = GridDataOUT(j).SetPinNo Then
                        'v1.1.8.0Add ↓
                        FirstLindex = False
                    End If
                    'v1.1.8.0Add ↑

                Next
                If FirstLindex Then
                    .Rows(ops).Cells("dvgCOPinNo").Value = SetPinNoName(GridDataOUT(i), True)
                    .Rows(ops).Cells("dvgCOPosition").Value = GridDataOUT(i).Position.CommunicationSign
                    .Rows(ops).Cells("dvgCOSpeed").Value = GridDataOUT(i).Speed.CommunicationSign
                    .Rows(ops).Cells("dvgCOToruku").Value = GridDataOUT(i).Toruku.CommunicationSign
                    ops = ops + 1
                End If
            Next
            'v1.1.8.0Mod ↓
            .RowCount = ops
            'v1.1.8.0Mod ↑
        End With
    End Function
#End Region
#Region "ピン割り付け設定候補選択CommunicationSign格納 SetCommunicationSign(pin)"
    ''' <summary>
    ''' Returns the not-defined text when the name lookup failed for a sign other than the
    ''' invalid-choice sign, and the sign itself otherwise. Sign "S" with name m_NotDefined gives
    ''' m_NotDefined; the invalid-choice sign with name m_NotDefined is returned unchanged.
    ''' </summary>
    Private Function SetCommunicationSign(ByRef pin As Glb0.PinNameSelection) As String
        '2018/01/30 RMH 対応
        If pin.CommunicationName = m_NotDefined AndAlso pin.CommunicationSign <> m_InvalidatyCode Then
            SetCommunicationSign = m_NotDefined
        Else
            SetCommunicationSign = pin.CommunicationSign
        End If
    End Function
#End Region

#Region "ピン表示名の作成 SetPinNoName(gData,EnableSetPinNo)"
    ''' <summary>
    ''' Display name for a row: DispPinNo, then "/" and DispSetPinNo when requested and a paired pin
    ''' exists, then the physical sign in brackets. With "3", "4" and "X" this gives "3/4 (X)" when
    ''' EnableSetPinNo is True and "3 (X)" otherwise.
    ''' </summary>
    Private Function SetPinNoName(ByRef gData As GridPara, ByRef EnableSetPinNo As Boolean) As String
        Dim strName As String
        If EnableSetPinNo AndAlso gData.SetPinNo > -1 Then
            strName = gData.DispPinNo & "/" & gData.DispSetPinNo
        Else
            strName = gData.DispPinNo
        End If
        strName = strName & " (" & gData.Sign & ")"
        Return strName
    End Function

    ''' <summary>
    ''' Returns the display name of the first row whose PinNo matches, or just the number as text
    ''' when no row has it.
    ''' </summary>
    Private Function SetPinNoName2(ByRef gDatas() As GridPara, ByRef EnableSetPinNo As Boolean, ByVal PinNo As Integer) As String
        Dim strName As String = CStr(PinNo)
        Dim i As Integer
        For i = 0 To gDatas.Length - 1
            If gDatas(i).PinNo = PinNo Then
                strName = SetPinNoName(gDatas(i), EnableSetPinNo)
                Exit For
            End If
        Next
        Return strName
    End Function
#End Region

#Region "接点名の取得 SetPointName(Point)"
    ''' <summary>
    ''' Contact suffix for a Point value. 1 and 2 have localized names; 0 and any other value give
    ''' "", which callers treat as no suffix.
    ''' </summary>
    Friend Function SetPointName(ByVal Point As Integer) As String
        Dim strName As String
        Select Case Point
            Case 1
                strName = rm.GetString("FrmAssign_FrmAssign_InPointName1")
            Case 2
                strName = rm.GetString("FrmAssign_FrmAssign_InPointName2")
            Case Else
                strName = ""
        End Select
        Return strName
    End Function
#End Region

#Region "表示用ピン番号からピン番号を取得 GetGridParaPinNo(DispPinNo,GridData)"
    ''' <summary>
    ''' Maps display text back to a pin number by exact match on DispPinNo, so "3" finds the row
    ''' shown as "3 (X)". It returns -1 when nothing matches, which the double-click handlers treat
    ''' as a reason not to open an editor.
    ''' </summary>
    Private Function GetGridParaPinNo(ByVal DispPinNo As String, ByVal GridData() As GridPara) As Integer
        Dim PinNo As Integer = -1
        Dim i As Integer
        For i = 0 To GridData.Length - 1
            If GridData(i).DispPinNo = DispPinNo Then
                PinNo = GridData(i).PinNo
                Exit For
            End If
        Next
        Return PinNo
    End Function
#End Region

#Region "通信状態の変化"
    ''' <summary>
    ''' Marks the form offline, closes any open editing-session owner form and disables
    ''' TableLayoutPanel3 until ConnectResume or ConnectEnd.
    ''' </summary>
    Public Sub ConnectError()
        fOnline = False
        If Not (Me.frmAssignInOwner Is Nothing) Then
            Me.frmAssignInOwner.Close()
            Me.frmAssignInOwner = Nothing
        End If
        If Not (Me.frmAssignOutOwner Is Nothing) Then
            Me.frmAssignOutOwner.Close()
            Me.frmAssignOutOwner = Nothing
        End If
        TableLayoutPanel3.Enabled = False
    End Sub

    ''' <summary>
    ''' Marks the form online and reloads everything through DispPinData, so GetAmpData may read
    ''' values from the device again, then re-enables the panel.
    ''' </summary>
    Public Sub ConnectResume()
        fOnline = True
        DispPinData()
        TableLayoutPanel3.Enabled = True
        CmdOk.Focus()
    End Sub

    ''' <summary>
    ''' Marks the form offline without reloading. It switches OK to its save wording and builds the
    ''' caption from a resource string instead of a file name.
    ''' </summary>
    Public Sub ConnectEnd()
        fOnline = False
        SetOfflineString(rm.GetString("FrmAxis_FrmAxis_Set232Axis_ChangeID"))
        TableLayoutPanel3.Enabled = True
        CmdOk.Focus()
    End Sub
#End Region

#Region "ステータス表示 working(msg,SW)"
    ''' <summary>
    ''' Status and cursor helper. An empty msg leaves the status bar unchanged; SW True shows the
    ''' wait cursor and False restores the default.
    ''' </summary>
    Private Sub working(ByRef msg As String, ByRef SW As Boolean)
        If msg <> "" Then
            Panaterm.UpdStat(msg)
        End If
        If SW Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub
#End Region

#Region "メニュー・ツールバー操作"
    ''' <summary>
    ''' Forwards to the same routine as the toolbar save button; the returned file name is discarded
    ''' here.
    ''' </summary>
    Private Sub MnuPrmHoZon_Click(sender As Object, e As EventArgs)
        CmdPrmHoZon_Click()
    End Sub

    Private Sub MnuPrmYomiDashi_Click(sender As Object, e As EventArgs)
        CmdPrmYomiDashi_Click()
    End Sub

    Private Sub MnuPrmZyuShin_Click(sender As Object, e As EventArgs)
        CmdPrmZyuShin_Click()
    End Sub

    Private Sub MnuAssignHelp_Click(sender As Object, e As EventArgs) Handles MnuAssignHelp.Click
        CmdInfomation_Click()
    End Sub

    ''' <summary>
    ''' Dispatches on the sender's Name, which is resolved at run time because sender is Object. It
    ''' is subscribed to tbInfo.Click, so that click reaches the tbInfo branch.
    ''' </summary>
    Private Sub TBar_ButtonClick(sender As Object, e As EventArgs) Handles tbInfo.Click
        Select Case sender.Name
            Case "tbRead"
                CmdPrmYomiDashi_Click()
            Case "tbSave"
                CmdPrmHoZon_Click()
            Case "tbRecv"
                CmdPrmZyuShin_Click()
            Case "tbInfo"
                CmdInfomation_Click()
        End Select
    End Sub
#End Region

#Region "パラメータファイル読込 CmdPrmYomiDashi_Click()"
    ''' <summary>
    ''' The Static fBusy keeps its value between calls and blocks re-entry while a load runs. The
    ''' main tool strip is disabled for the same span and re-enabled in Finally, even after a
    ''' failure.
    ''' </summary>
    Private Sub CmdPrmYomiDashi_Click()
        Static fBusy As Boolean = False
        If Not fBusy Then
            Try
                fBusy = True
                Panaterm.ToolStrip1.Enabled = False
                PrmYomiDashi("")
            Catch ex As Exception
            Finally
                Panaterm.ToolStrip1.Enabled = True
                fBusy = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loads a parameter file; "" asks for one through FrmPrmSel, while a given name skips the
    ''' dialog. The CPU version tables and motor model are kept by Clone first and put back on every
    ''' failure path, and also after a successful load while online. Before the file is read, device
    ''' parameters are received when com.GLB_Port is non-zero; otherwise master data is loaded. That
    ''' choice decides the PMT_SetUserUse flag. The outer Finally redraws the grids whenever the
    ''' form is loaded.
    ''' </summary>
    Private Sub PrmYomiDashi(Optional ByVal file_name As String = "")
        Try
            Dim fLoad As Boolean
            Dim fUser As Boolean
            Dim BakCpuVer() As Glb0.VerType
            Dim BakCpuVerExt() As Glb0.VerTypeExt
            Dim BakMotModel As Glb0.MotType
            Dim n As Integer
            Dim p As Integer
            Try
                BakCpuVer = CType(Glb0.GLB_CpuVer.Clone(), Glb0.VerType())
                BakCpuVerExt = CType(Glb0.GLB_CpuVerExt.Clone(), Glb0.VerTypeExt())
                BakMotModel = Glb0.GLB_MotModel.Clone()

                'ファイル選択
                If file_name = "" Then
                    Dim frmSel As New FrmPrmSel
                    file_name = frmSel.Exec("prm", "prm", "パラメータファイル", Glb0.PrmSelDefault.MyDocu)
                    frmSel.Dispose()
                End If

                If file_name = "" Then
                    Glb0.GLB_CpuVer = CType(BakCpuVer.Clone(), Glb0.VerType())
                    Glb0.GLB_CpuVerExt = CType(BakCpuVerExt.Clone(), Glb0.VerTypeExt())
                    Glb0.GLB_MotModel = BakMotModel.Clone()
                    Exit Sub
                End If

                working(rm.GetString("FileLoading"), True)

                ' Three CPU version entries and GLB_CpuVerExtCount + 1 extended entries are
                ' cleared before the receive or master load.
                For n = 0 To 2
                    Glb0.GLB_CpuVer(n).Initialize()
                Next
                For p = 0 To Glb0.GLB_CpuVerExtCount
                    Glb0.GLB_CpuVerExt(p).Initialize()
                Next
                Glb0.GLB_MotModel.Initialize()

                If com.GLB_Port <> 0 Then
                    If Not PrmZyuShin(False) Then
                        Glb0.GLB_CpuVer = CType(BakCpuVer.Clone(), Glb0.VerType())
                        Glb0.GLB_CpuVerExt = CType(BakCpuVerExt.Clone(), Glb0.VerTypeExt())
                        Glb0.GLB_MotModel = BakMotModel.Clone()
                        Exit Sub
                    End If
                    fUser = True
                Else
                    If Not CsvFil.CSV_GetMasterData(True, False, 0, True, False) Then
                        Glb0.GLB_CpuVer = CType(BakCpuVer.Clone(), Glb0.VerType())
                        Glb0.GLB_CpuVerExt = CType(BakCpuVerExt.Clone(), Glb0.VerTypeExt())
                        Glb0.GLB_MotModel = BakMotModel.Clone()
                        Exit Sub
                    End If
                    fUser = False
                End If

                fLoad = pmt_Renamed.PMT_Load_Para(file_name, Glb0.GLB_Model, True, False)

                ' Backups are restored when online as well as on failure. On success fOnline is
                ' then forced False; on failure it is recomputed from com.PTM.
                If fOnline OrElse Not fLoad Then
                    Glb0.GLB_CpuVer = CType(BakCpuVer.Clone(), Glb0.VerType())
                    Glb0.GLB_CpuVerExt = CType(BakCpuVerExt.Clone(), Glb0.VerTypeExt())
                    Glb0.GLB_MotModel = BakMotModel.Clone()
                End If

                If fLoad Then
                    pmt_Renamed.PMT_SetUserUse(fUser)
                    pmt_Renamed.PMT_SetStat(Glb0.EnumParaSource.PSfile, "", file_name)
                    working(rm.GetString("FileReadingCompleted"), False)
                    UpdCaption(Glb0.GLB_UserDataStatFile)
                    fOnline = False
                Else
                    working(rm.GetString("ReadingFailed"), False)
                    fOnline = Not (com.PTM = 0)
                End If
            Catch ex As Exception
                working(rm.GetString("ReadingFailed"), False)
            End Try
        Finally
            If LoadFlg Then
                DispPinData()
            End If
        End Try
    End Sub
#End Region

#Region "パラメータファイル保存 CmdPrmHoZon_Click()"
    ''' <summary>
    ''' Asks for a comment and a file name, then writes the parameter file. Returns the chosen path,
    ''' or "" when a dialog was cancelled, overwriting was declined, no file was written or an
    ''' exception was shown.
    ''' </summary>
    Private Function CmdPrmHoZon_Click() As String
        Dim strFileName As String = ""
        Try
            Dim frmRemark As New FrmRem
            Dim cmtNo As Object = CShort(0)
            frmRemark.Exec(cmtNo, rm.GetString("FrmPara_FrmPara_MnuHenSyuComment_Click_Comment").ToString, rm.GetString("FrmPara_FrmPara_MnuHenSyuComment_Click_Send").ToString)
            frmRemark.Dispose()
            If Not Glb0.GLB_OK Then Exit Try

            strFileName = Fil.FIL_SelectFile("prm", "write", Fil.F_FILTER_PRM)
            If strFileName = "" Then Exit Try
            If DefFil.FIL_SaveYame(strFileName) Then
                strFileName = ""
                Exit Try
            End If

            working(rm.GetString("DEFFIL_DEFFIL_FIL_PutDef_FileWrite"), True)

            ' When the encoding resource is not UTF-16, the UI culture is set to en-US for the
            ' write. It is restored from GLB15.culture afterwards, and also in the Catch block if
            ' the write throws. The third argument of CsvFil.FIL_SaveDataFile follows the same
            ' choice.
            If rm.GetString("EncordName").ToString <> "UTF-16" Then
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US", False)
                ' Only names ending in "prm5" are written. For any other name no file is
                ' written and "" is returned.
                If Strings.Right(strFileName, 4) = "prm5" Then
                    Glb1.Void = CsvFil.FIL_SaveDataFile(strFileName, "Data", True, 0)
                Else
                    strFileName = ""
                End If
                System.Threading.Thread.CurrentThread.CurrentUICulture = GLB15.culture
            Else
                If Strings.Right(strFileName, 4) = "prm5" Then
                    Glb1.Void = CsvFil.FIL_SaveDataFile(strFileName, "Data", False, 0)
                Else
                    strFileName = ""
                End If
            End If

            working(rm.GetString("FileWritingCompleted").ToString, False)
        Catch ex As Exception
            System.Threading.Thread.CurrentThread.CurrentUICulture = GLB15.culture
            MsgBox(ex.ToString)
            strFileName = ""
        Finally
            CmdPrmHoZon_Click = strFileName
        End Try
    End Function
#End Region

#Region "パラメータ受信 CmdPrmZyuShin_Click()"
    ''' <summary>
    ''' Receives parameters from the device, marks user data as in use and redraws, with the Static
    ''' fBusy blocking re-entry. DispPinData runs whatever PrmZyuShin returns.
    ''' </summary>
    Private Sub CmdPrmZyuShin_Click()
        Static fBusy As Boolean = False
        If Not fBusy Then
            Try
                fBusy = True
                PrmZyuShin(True)
                pmt_Renamed.PMT_SetUserUse(True)
                DispPinData()
            Finally
                fBusy = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Receives three parameter blocks: 0-15 as user parameters, 16-31 as system parameters, and
    ''' 32-76 as system parameters when GLB_UserLevel is above 1, user parameters otherwise. Each
    ''' failure is reported on its own and the remaining blocks are still received. The result is
    ''' True only when all three succeed. When msd_cmd.MSD_check fails nothing is received and False
    ''' is returned. fData is passed to every receive call.
    ''' </summary>
    Private Function PrmZyuShin(ByVal fData As Boolean) As Boolean
        Dim fResult As Boolean = False
        Dim fSys As Boolean = False
        Dim fUser2 As Boolean = False

        If Not msd_cmd.MSD_check(False, "通信エラー") Then
            working(rm.GetString("FrmPara_FrmPara_MnuPrmZyuShin_Click_interrupted"), False)
        Else
            working("", True)
            Dim fUser As Boolean = msd_cmd.MSD_RecvUserPara(0, 15, False, fData)
            If Not fUser Then
                MsgBox(rm.GetString("bit16UserParaFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("ParameterReception").ToString)
            End If

            working("", True)
            fSys = msd_cmd.MSD_RecvSystemPara(16, 31, fData)
            If Not fSys Then
                MsgBox(rm.GetString("bit16SysParaFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("ParameterReception").ToString)
            End If

            working("", True)
            If Glb0.GLB_UserLevel > 1 Then
                fUser2 = msd_cmd.MSD_RecvSystemPara(32, 76, fData)
            Else
                fUser2 = msd_cmd.MSD_RecvUserPara(32, 76, False, fData)
            End If
            If Not fUser2 Then
                MsgBox(rm.GetString("bit16UserParaFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("ParameterReception").ToString)
            End If

            If fUser AndAlso fSys AndAlso fUser2 Then
                fResult = True
            End If

            working("", False)
            ' The parameter source is set to the device even when some blocks failed.
            pmt_Renamed.PMT_SetStat(Glb0.EnumParaSource.psdriver, "", "")
        End If

        Return fResult
    End Function
#End Region

#Region "解説書表示 CmdInfomation_Click()"
    ''' <summary>
    ''' Opens the PinAssign information PDF from the application data ini\def folder. FrmAssign_Load
    ''' checks the same path before enabling the info button and menu item.
    ''' </summary>
    Private Sub CmdInfomation_Click()
        Dim strPath As String = uty.UTY_AppDataFullPath("ini\def\" & Glb0.GLB_GetInfoFilePath(Glb0.InfoFile.PinAssign, True))
        Panaterm.dsp_pdf(strPath)
    End Sub
#End Region

End Class
End Namespace
