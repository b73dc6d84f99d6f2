' Switches the user-interface language for the main form, gates its toolbar items, and holds a few
' helper actions. A culture menu click picks a culture and pushes it into the shared GLB15
' settings and the thread defaults. It then reloads each menu, toolbar and status caption from the
' form's resources and reloads the definition CSV files. Toolbar and dropdown clicks are forwarded
' to the existing menu handlers, and SetToolStripEnable gates each toolbar item on a bit in the
' function-active mask and on the communication state. Other members confirm and run an amplifier
' reboot, stop and dispose the external viewer processes tracked by flags, and copy block
' parameters into the block editor's configuration list.
Option Strict Off
Option Explicit On
Imports DataGridViewNumericUpDownElements
Imports System.Threading
Imports System.IO
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports BlockEditor2
Imports Microsoft.VisualBasic.ApplicationServices

Namespace Project1
Partial Friend Class Panaterm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' メニュー選択によるフォームコードの変更
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    ''' <remarks></remarks>
    Public Sub MnuCulture_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        ' Fallback culture name, kept when the sender's name matches none of the four culture
        ' items below.
        Dim CultureName As String = "en-US"

        Dim t As Type
        Dim resourceNamespace As String

        '////// フォームのリソースマネージャを作成
        Dim OwnerFormResource As System.Resources.ResourceManager
        Dim strFilePath As String
        Dim str As String

        '-- MainMenuクリック防止
        Me.MainMenu1.Enabled = False
        '-- ToolStripクリック防止
        Me.ToolStrip1.Enabled = False


        '/// メニュー番号の特定(MnuClk_Index)
        Select Case DirectCast(eventSender, System.Windows.Forms.ToolStripMenuItem).Name
            ' The sender's Name, not its caption, picks the culture, so an item whose name is not
            ' listed here leaves CultureName at en-US. GLB_SetUICulture returns the culture name
            ' that the If chain below maps to a CultureInfo.
            Case "_MnuCulture_0"
                CultureName = Glb0.GLB_SetUICulture(Glb0.UICulture.ja)
            Case "_MnuCulture_1"
                CultureName = Glb0.GLB_SetUICulture(Glb0.UICulture.en)
            Case "_MnuCulture_2"
                CultureName = Glb0.GLB_SetUICulture(Glb0.UICulture.zh)
            Case "_MnuCulture_3"
                CultureName = Glb0.GLB_SetUICulture(Glb0.UICulture.ko)
        End Select

        ' Each branch builds a new CultureInfo with the second argument False, so user overrides
        ' from the Windows settings are not used and formats come from the culture's own defaults.
        ' Any name other than the four handled here falls back to en-US.
        If CultureName = "en-US" Then
            GLB15.culture = New System.Globalization.CultureInfo("en-US", False)
        ElseIf CultureName = "zh-CN" Then
            GLB15.culture = New System.Globalization.CultureInfo("zh-CN", False)
        ElseIf CultureName = "ko-KR" Then
            GLB15.culture = New System.Globalization.CultureInfo("ko-KR", False)
        ElseIf CultureName = "ja-JP" Then
            GLB15.culture = New System.Globalization.CultureInfo("ja-JP", False)
        Else
            GLB15.culture = New System.Globalization.CultureInfo("en-US", False)
        End If

        ' Sets both the process-wide defaults, which threads created later pick up, and the
        ' current UI thread, so this thread and later threads format values and load resources the
        ' same way.
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = GLB15.culture
        System.Globalization.CultureInfo.DefaultThreadCurrentUICulture = GLB15.culture
        Threading.Thread.CurrentThread.CurrentUICulture = GLB15.culture
        Threading.Thread.CurrentThread.CurrentCulture = GLB15.culture
        ' Read after the thread culture is set, so the cached separator reflects the newly chosen
        ' culture; en-US, for example, gives ".". It is taken from the currency format rather than
        ' the plain number format.
        GLB15.DecimalSeparator = Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.CurrencyDecimalSeparator

        ' A fixed ja-JP culture is kept alongside the chosen one, whatever the user selected.
        GLB15.JPNCulture = New System.Globalization.CultureInfo("ja-JP", False)

        t = Me.GetType()
        ' The shared string table is the resource set named "<form namespace>.MyStrings" in this
        ' assembly. GLB15.rm is replaced here, and GetString calls without a culture argument use
        ' the thread UI culture just set.
        resourceNamespace = t.Namespace & ".MyStrings"
        GLB15.rm = New System.Resources.ResourceManager(resourceNamespace,
                    t.Assembly)

        '////// オブジェクトのnamespaceを設定
        resourceNamespace = Me.GetType().Namespace & "." & Me.Name

        '////// フォームのリソースマネージャを作成
        OwnerFormResource = New System.Resources.ResourceManager(resourceNamespace, Me.GetType().Assembly)

        ' Any exception inside this Try is swallowed. A failing lookup or font call stops the
        ' remaining captions, but the data reload and the menu re-enable further down still run.
        Try
            Me.Font = AppFonts.MiddleFont(False)

            ' MainMenu1 gets the menu font, while the form and the toolbar get the middle font;
            ' each font call passes False.
            Me.MainMenu1.Font = AppFonts.MenuFont(False)

            '// Void MnuClk(MnuClk_Index As Short)に記述されているメニュー数のキャプションを変更
            Me._MnuSeTtei_0.Text = OwnerFormResource.GetString("_MnuSeTtei_0.Text", GLB15.culture)
            ' Each GetString passes GLB15.culture explicitly. Where that culture lacks a key, the
            ' ResourceManager falls back through parent cultures to the neutral resources, and it
            ' returns Nothing if none has the key, which blanks the caption. Keys are the control
            ' name plus ".Text" and must match the form's resources exactly.
            Me._MnuSeTtei_1.Text = OwnerFormResource.GetString("_MnuSeTtei_1.Text", GLB15.culture)
            Me._MnuSeTtei_2.Text = OwnerFormResource.GetString("_MnuSeTtei_2.Text", GLB15.culture)
            Me._MnuSeTtei_3.Text = OwnerFormResource.GetString("_MnuSeTtei_3.Text", GLB15.culture)
            Me._MnuSeTtei_4.Text = OwnerFormResource.GetString("_MnuSeTtei_4.Text", GLB15.culture)
            Me._MnuSeTtei_5.Text = OwnerFormResource.GetString("_MnuSeTtei_5.Text", GLB15.culture)
            Me._MnuSeTtei_6.Text = OwnerFormResource.GetString("_MnuSeTtei_6.Text", GLB15.culture)

            ' The culture items themselves are relabelled too, so the language menu follows the
            ' new language.
            Me._MnuCulture_0.Text = OwnerFormResource.GetString("_MnuCulture_0.Text", GLB15.culture)
            Me._MnuCulture_1.Text = OwnerFormResource.GetString("_MnuCulture_1.Text", GLB15.culture)
            Me._MnuCulture_2.Text = OwnerFormResource.GetString("_MnuCulture_2.Text", GLB15.culture)
            Me._MnuCulture_3.Text = OwnerFormResource.GetString("_MnuCulture_3.Text", GLB15.culture)

            Me._MnuHyouji_Oya_0.Text = OwnerFormResource.GetString("_MnuHyouji_Oya_0.Text", GLB15.culture)
            Me._MnuHyouji_0.Text = OwnerFormResource.GetString("_MnuHyouji_0.Text", GLB15.culture)
            Me._MnuHyouji_1.Text = OwnerFormResource.GetString("_MnuHyouji_1.Text", GLB15.culture)
            Me._MnuHyouji_2.Text = OwnerFormResource.GetString("_MnuHyouji_2.Text", GLB15.culture)
            Me._MnuHyouji_3.Text = OwnerFormResource.GetString("_MnuHyouji_3.Text", GLB15.culture)
            Me._MnuHyouji_4.Text = OwnerFormResource.GetString("_MnuHyouji_4.Text", GLB15.culture)
            Me._MnuHyouji_5.Text = OwnerFormResource.GetString("_MnuHyouji_5.Text", GLB15.culture)
            Me._MnuHyouji_6.Text = OwnerFormResource.GetString("_MnuHyouji_6.Text", GLB15.culture)
            Me._MnuHyouji_15.Text = OwnerFormResource.GetString("_MnuHyouji_15.Text", GLB15.culture)
            Me._MnuHyouji_7.Text = OwnerFormResource.GetString("_MnuHyouji_7.Text", GLB15.culture)
            ' Tooltip text is reloaded only where a ToolTipText key is read: this item,
            ' ToolStripButton7, ToolStripButton12 and ToolStripMenuItem7.
            Me._MnuHyouji_7.ToolTipText = OwnerFormResource.GetString("_MnuHyouji_7.ToolTipText", GLB15.culture)
            Me._MnuHyouji_9.Text = OwnerFormResource.GetString("_MnuHyouji_9.Text", GLB15.culture)
            Me._MnuHyouji_10.Text = OwnerFormResource.GetString("_MnuHyouji_10.Text", GLB15.culture)
            Me._MnuHyouji_11.Text = OwnerFormResource.GetString("_MnuHyouji_11.Text", GLB15.culture)
            Me._MnuHyouji_12.Text = OwnerFormResource.GetString("_MnuHyouji_12.Text", GLB15.culture)
            Me._MnuHyouji_13.Text = OwnerFormResource.GetString("_MnuHyouji_13.Text", GLB15.culture)
            Me._MnuHyouji_14.Text = OwnerFormResource.GetString("_MnuHyouji_14.Text", GLB15.culture)
            Me._MnuHyouji_16.Text = OwnerFormResource.GetString("_MnuHyouji_16.Text", GLB15.culture)
            Me._MnuHyouji_18.Text = OwnerFormResource.GetString("_MnuHyouji_18.Text", GLB15.culture)
            Me._MnuHyouji_19.Text = OwnerFormResource.GetString("_MnuHyouji_19.Text", GLB15.culture)
            Me._MnuHyouji_20.Text = OwnerFormResource.GetString("_MnuHyouji_20.Text", GLB15.culture)
            Me._MnuHyouji_21.Text = OwnerFormResource.GetString("_MnuHyouji_21.Text", GLB15.culture)
            Me._MnuHyouji_22.Text = OwnerFormResource.GetString("_MnuHyouji_22.Text", GLB15.culture)
            Me._MnuHyouji_23.Text = OwnerFormResource.GetString("_MnuHyouji_23.Text", GLB15.culture)
            Me._MnuHyouji_24.Text = OwnerFormResource.GetString("_MnuHyouji_24.Text", GLB15.culture)
            Me._MnuHyouji_25.Text = OwnerFormResource.GetString("_MnuHyouji_25.Text", GLB15.culture)
            Me._MnuHyouji_26.Text = OwnerFormResource.GetString("_MnuHyouji_26.Text", GLB15.culture)
            Me._MnuHyouji_27.Text = OwnerFormResource.GetString("_MnuHyouji_27.Text", GLB15.culture)
            Me._MnuHyouji_28.Text = OwnerFormResource.GetString("_MnuHyouji_28.Text", GLB15.culture)
            Me._MnuWin_0.Text = OwnerFormResource.GetString("_MnuWin_0.Text", GLB15.culture)
            Me._MnuWin_1.Text = OwnerFormResource.GetString("_MnuWin_1.Text", GLB15.culture)
            Me._MnuWin_2.Text = OwnerFormResource.GetString("_MnuWin_2.Text", GLB15.culture)

            ' Top-level menu captions come from the same form resource set as the items above.
            Me.MnuFil.Text = OwnerFormResource.GetString("MnuFil.Text", GLB15.culture)
            Me.MnuSeTteiOya.Text = OwnerFormResource.GetString("MnuSeTteiOya.Text", GLB15.culture)
            Me.MnuClose.Text = OwnerFormResource.GetString("MnuClose.Text", GLB15.culture)
            Me.MnuSyuuRyou.Text = OwnerFormResource.GetString("MnuSyuuRyou.Text", GLB15.culture)
            Me.MnuWindow.Text = OwnerFormResource.GetString("MnuWindow.Text", GLB15.culture)
            Me.MnuTool_Oya.Text = OwnerFormResource.GetString("MnuTool_Oya.Text", GLB15.culture)
            Me.MnuTool_0.Text = OwnerFormResource.GetString("MnuTool_0.Text", GLB15.culture)
            Me.MnuTool_1.Text = OwnerFormResource.GetString("MnuTool_1.Text", GLB15.culture)
            Me.MnuTool_2.Text = OwnerFormResource.GetString("MnuTool_2.Text", GLB15.culture)
            Me.MnuTool_3.Text = OwnerFormResource.GetString("MnuTool_3.Text", GLB15.culture)
            Me.MnuTool_4.Text = OwnerFormResource.GetString("MnuTool_4.Text", GLB15.culture)
            Me.MnuTool_5.Text = OwnerFormResource.GetString("MnuTool_5.Text", GLB15.culture)
            Me.MnuTool_6.Text = OwnerFormResource.GetString("MnuTool_6.Text", GLB15.culture)
            Me.MnuTool_7.Text = OwnerFormResource.GetString("MnuTool_7.Text", GLB15.culture)
            Me.MnuTool_8.Text = OwnerFormResource.GetString("MnuTool_8.Text", GLB15.culture)
            Me.MnuTool_9.Text = OwnerFormResource.GetString("MnuTool_9.Text", GLB15.culture)
            ' The INI's [ToolSetting] captions stand over the resource captions, as at the start.
            For i As Integer = 0 To GLB_ToolMenuCount
                ' The index runs from 0 to GLB_ToolMenuCount inclusive, so both GLB_ToolMenu and
                ' MnuTool need GLB_ToolMenuCount + 1 entries. An empty Menu keeps the resource
                ' caption, so this loop must follow the MnuTool assignments above.
                If GLB_ToolMenu(i).Menu <> "" Then MnuTool(i).Text = GLB_ToolMenu(i).Menu
            Next
            Me.MnuHelp.Text = OwnerFormResource.GetString("MnuHelp.Text", GLB15.culture)
            Me.MnuDspWelcome.Text = OwnerFormResource.GetString("MnuDspWelcome.Text", GLB15.culture)
            Me.MnuToClipBoard.Text = OwnerFormResource.GetString("MnuToClipBoard.Text", GLB15.culture)
            Me.MnuMelbetecHelp.Text = OwnerFormResource.GetString("MnuMelbetecHelp.Text", GLB15.culture)
            Me.MnuVerGrp.Text = OwnerFormResource.GetString("MnuVerGrp.Text", GLB15.culture)

            ' Toolbar captions below use the same form resource set and explicit culture as the
            ' menus.
            Me.ToolStrip1.Font = AppFonts.MiddleFont(False)

            Me.ToolStripButton1.Text = OwnerFormResource.GetString("ToolStripButton1.Text", GLB15.culture)
            Me.ToolStripButton2.Text = OwnerFormResource.GetString("ToolStripButton2.Text", GLB15.culture)
            Me.ToolStripButton3.Text = OwnerFormResource.GetString("ToolStripButton3.Text", GLB15.culture)
            Me.ToolStripButton4.Text = OwnerFormResource.GetString("ToolStripButton4.Text", GLB15.culture)
            Me.ToolStripButton5.Text = OwnerFormResource.GetString("ToolStripButton5.Text", GLB15.culture)
            Me.ToolStripButton6.Text = OwnerFormResource.GetString("ToolStripButton6.Text", GLB15.culture)
            Me.ToolStripButton7.Text = OwnerFormResource.GetString("ToolStripButton7.Text", GLB15.culture)
            Me.ToolStripButton7.ToolTipText = OwnerFormResource.GetString("ToolStripButton7.ToolTipText", GLB15.culture)
            Me.ToolStripButton8.Text = OwnerFormResource.GetString("ToolStripButton8.Text", GLB15.culture)
            Me.ToolStripButton9.Text = OwnerFormResource.GetString("ToolStripButton9.Text", GLB15.culture)
            Me.ToolStripButton10.Text = OwnerFormResource.GetString("ToolStripButton10.Text", GLB15.culture)
            Me.ToolStripButton11.Text = OwnerFormResource.GetString("ToolStripButton11.Text", GLB15.culture)
            Me.ToolStripButton12.Text = OwnerFormResource.GetString("ToolStripButton12.Text", GLB15.culture)
            Me.ToolStripButton12.ToolTipText = OwnerFormResource.GetString("ToolStripButton12.ToolTipText", GLB15.culture)
            Me.ToolStripDropDownButton1.Text = OwnerFormResource.GetString("ToolStripDropDownButton1.Text", GLB15.culture)
            Me.ToolStripMenuItem1.Text = OwnerFormResource.GetString("ToolStripMenuItem1.Text", GLB15.culture)
            Me.ToolStripMenuItem2.Text = OwnerFormResource.GetString("ToolStripMenuItem2.Text", GLB15.culture)
            Me.ToolStripMenuItem3.Text = OwnerFormResource.GetString("ToolStripMenuItem3.Text", GLB15.culture)
            Me.ToolStripMenuItem4.Text = OwnerFormResource.GetString("ToolStripMenuItem4.Text", GLB15.culture)
            Me.ToolStripMenuItem5.Text = OwnerFormResource.GetString("ToolStripMenuItem5.Text", GLB15.culture)
            Me.ToolStripMenuItem8.Text = OwnerFormResource.GetString("ToolStripMenuItem8.Text", GLB15.culture)
            Me.ToolStripMenuItem6.Text = OwnerFormResource.GetString("ToolStripMenuItem6.Text", GLB15.culture)
            Me.ToolStripMenuItem9.Text = OwnerFormResource.GetString("ToolStripMenuItem9.Text", GLB15.culture)
            Me.ToolStripMenuItem10.Text = OwnerFormResource.GetString("ToolStripMenuItem10.Text", GLB15.culture)
            Me.ToolStripMenuItem11.Text = OwnerFormResource.GetString("ToolStripMenuItem11.Text", GLB15.culture)
            Me.ToolStripMenuItem12.Text = OwnerFormResource.GetString("ToolStripMenuItem12.Text", GLB15.culture)
            Me.ToolStripMenuItem13.Text = OwnerFormResource.GetString("ToolStripMenuItem13.Text", GLB15.culture)
            Me.ToolStripMenuItem14.Text = OwnerFormResource.GetString("ToolStripMenuItem14.Text", GLB15.culture)
            Me.ToolStripMenuItem15.Text = OwnerFormResource.GetString("ToolStripMenuItem15.Text", GLB15.culture)
            Me.ToolStripMenuItem16.Text = OwnerFormResource.GetString("ToolStripMenuItem16.Text", GLB15.culture)
            Me.ToolStripMenuItem17.Text = OwnerFormResource.GetString("ToolStripMenuItem17.Text", GLB15.culture)
            Me.ToolStripMenuItem18.Text = OwnerFormResource.GetString("ToolStripMenuItem18.Text", GLB15.culture)
            Me.ToolStripMenuItem19.Text = OwnerFormResource.GetString("ToolStripMenuItem19.Text", GLB15.culture)
            Me.ToolStripMenuItem20.Text = OwnerFormResource.GetString("ToolStripMenuItem20.Text", GLB15.culture)
            Me.ToolStripMenuItem7.Text = OwnerFormResource.GetString("ToolStripMenuItem7.Text", GLB15.culture)
            Me.ToolStripMenuItem7.ToolTipText = OwnerFormResource.GetString("ToolStripMenuItem7.ToolTipText", GLB15.culture)

            Me.lblComStatus.Text = OwnerFormResource.GetString("lblComStatus.Text", GLB15.culture)
            Me.lblComStatus.Font = AppFonts.SmallFont(False)
            ' Status labels get their tooltips through the shared ToolTip1 component, with keys
            ' ending in ".ToolTip".
            ToolTip1.SetToolTip(Me.lblComStatus, OwnerFormResource.GetString("lblComStatus.ToolTip", GLB15.culture))

            Me.LblStat.Text = OwnerFormResource.GetString("LblStat.Text", GLB15.culture)
            Me.LblStat.Font = AppFonts.SmallFont(False)
            Me.lblMesText.Font = AppFonts.SmallFont(False)
            ToolTip1.SetToolTip(Me.LblStat, OwnerFormResource.GetString("LblStat.ToolTip", GLB15.culture))

            ToolTip1.SetToolTip(Me.PBar, OwnerFormResource.GetString("PBar.ToolTip", GLB15.culture))

            ' IDLE軸移動時改廃
            PdfProcessKill()

            '// 軸情報　初期表示
            For i As Integer = 0 To 31
                ' Clears all 32 axis status strings (indices 0 to 31) after the viewer processes
                ' have been stopped, so the axis display starts empty after the switch.
                Glb0.GLB_AxisStat(i) = ""
            Next

        Catch ex As Exception

        End Try

        ' From here on the data is reloaded outside the Try, so errors in these calls are not
        ' swallowed.
        Glb0.LoadF.Initialize()

        ' Built-in resource data is loaded before the file-based definitions that follow.
        CsvFil.FIL_LoadFromResources()
        '// 一覧メンテ用のCSVファイルを読み込む
        '// マイドキュメントにE_Error.csvが存在したらそっちを優先する
        strFilePath = "ini\def\"
        ' The path is "ini\def\" plus the file name from GLB_GetDefFilePath, resolved to a full
        ' path by UTY_AppDataFullPath. The read result is only stored in CSVFILEErrorDataLoaded,
        ' not checked here.
        str = strFilePath & Glb0.GLB_GetDefFilePath(Glb0.DefFilePrm.AlarmMessage, True)
        strFilePath = uty.UTY_AppDataFullPath(str)
        CsvFil.CSVFILEErrorDataLoaded = CsvFil.ErrorFileRead(strFilePath, False, False)

        strFilePath = "ini\def\"
        ' Same path pattern for the safety information file, with its success flag stored in
        ' CSVFILESafetyDataLoaded.
        str = strFilePath & Glb0.GLB_GetDefFilePath(Glb0.DefFilePrm.SafetyInfo, True)
        strFilePath = uty.UTY_AppDataFullPath(str)
        CsvFil.CSVFILESafetyDataLoaded = CsvFil.CSV_GetSafetyInfoData(strFilePath, False)

        '// ティーチングー中でもグラフメインメニュー表示を可能とするため
        Call CsvFil.FIL_LoadGrpMsrItm(Glb0.GLB_GetDefFilePath(Glb0.DefFilePrm.WaveFormGraphic, True))

        '// Encoderデータの読み込み
        'INIファイル読込(マスタデータ)
        Call CsvFil.FIL_LoadEncoder(Glb0.GLB_GetDefFilePath(Glb0.DefFilePrm.Encoder, True))

        '// CSVファイルを選択していなければ、その旨を伝える
        If Not CsvFil.CSV_GetMasterData(True, False, 0, True, False) Then
            ' Shown when CSV_GetMasterData returns False; the %FILE% placeholder in the second
            ' line is replaced with GLB_SeriesMei. In this case FrmMenu, the focus and the caption
            ' are left untouched.
            MsgBox(GLB15.rm.GetString("FrmType_FrmType_CmdOk_Click_CsvNotSelect").ToString & vbCrLf &
                   Replace(GLB15.rm.GetString("FrmType_FrmType_CmdOk_Click_File").ToString(), "%FILE%", Glb0.GLB_SeriesMei),
                   MsgBoxStyle.OkOnly, GLB15.rm.GetString("FrmType_FrmType_CmdOk_Click_CsvSelect").ToString())
        Else
            ' FrmMenu is refreshed only when UTY_IsLoad reports it loaded; otherwise the call is
            ' skipped.
            If uty.UTY_IsLoad("FrmMenu") Then FrmMenu.CultureChange()

            '-- メインメニューのフォーカスを表に..
            Me.BringToFront()

            '// タイトル表示(モーションライブラリの名称も一緒に表示をする)
            UpdCaption()
        End If

        ' Runs whether or not the master data loaded, just before the menu and toolbar are
        ' re-enabled.
        GlbVer.SetVersion()

        '-- 言語設定処理ここまで

        '-- MenuMainクリック防止解除
        Me.MainMenu1.Enabled = True
        '-- ToolStripクリック防止解除
        Me.ToolStrip1.Enabled = True

    End Sub

    ''' <summary>
    ''' Every toolbar item click goes to MnuHyouji_Click and then MnuSeTtei_Click, in that order.
    ''' Each receives the clicked item as sender, not the ToolStrip, along with the ItemClicked
    ''' event args.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        MnuHyouji_Click(e.ClickedItem, e)
        MnuSeTtei_Click(e.ClickedItem, e)
    End Sub

    ''' <summary>
    ''' All twenty listed menu items share this handler and reach MnuHyouji_Click only, with the
    ''' item itself as sender.
    ''' </summary>
    Private Sub ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click, ToolStripMenuItem2.Click, _
            ToolStripMenuItem3.Click, ToolStripMenuItem4.Click, ToolStripMenuItem5.Click, ToolStripMenuItem8.Click, _
            ToolStripMenuItem6.Click, ToolStripMenuItem9.Click, ToolStripMenuItem10.Click, ToolStripMenuItem7.Click, _
            ToolStripMenuItem11.Click, ToolStripMenuItem12.Click, ToolStripMenuItem13.Click, ToolStripMenuItem14.Click, _
            ToolStripMenuItem15.Click, ToolStripMenuItem16.Click, ToolStripMenuItem17.Click, ToolStripMenuItem18.Click, _
            ToolStripMenuItem19.Click, ToolStripMenuItem20.Click
        MnuHyouji_Click(sender, e)
    End Sub

    ''' <summary>
    ''' ツールバーの有効・無効をドキュメントの有無を設定し切り替える
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetToolStripEnable()
        ' Used only in the final file check that gates ToolStripMenuItem7.
        Dim fullPath As String
        Dim funcActive As Integer

        fullPath = uty.UTY_AppDataFullPath("ini\def\" & Glb0.GLB_GetInfoFilePath(Glb0.InfoFile.Welcom, True))

        ' Bit mask of available functions; each item below is enabled when its bit is set. For
        ' example, funcActive = &H5 enables ToolStripButton2 (&H1) and ToolStripButton1 (&H4) but
        ' disables ToolStripButton3 (&H2).
        funcActive = Glb0.GLB_GetFuncActive()

        ' IIf((mask And bit) = 0, False, True) just tests whether the bit is set. With Option
        ' Strict Off, the Object that IIf returns is converted to Boolean on assignment.
        Me.ToolStripButton2.Enabled = IIf((funcActive And &H1) = 0, False, True)
        Me.ToolStripButton3.Enabled = IIf((funcActive And &H2) = 0, False, True)
        Me.ToolStripButton1.Enabled = IIf((funcActive And &H4) = 0, False, True)
        Me.ToolStripButton6.Enabled = IIf((funcActive And &H10) = 0, False, True)
        ' Uses a named mask rather than a literal bit. If it holds several bits, any one of them
        ' being set enables the item.
        Me.ToolStripMenuItem5.Enabled = IIf((funcActive And ExtInputSignal_Limit) = 0, False, True)        '外部入力信号モニタ
        Me.ToolStripMenuItem3.Enabled = IIf((funcActive And &H10000) = 0, False, True)      '電源再投入
        Me.ToolStripButton8.Enabled = True                '目的機能選択(常にオン)
        Me.ToolStripButton11.Enabled = IIf((funcActive And &H400) = 0, False, True)     'モニタ

        ' The items below need communication. When GLB_ComEnable is PhaseStatus.Disable they are
        ' forced off whatever the mask says.
        If GLB_ComEnable <> PhaseStatus.Disable Then

            Me.ToolStripButton5.Enabled = IIf((funcActive And &H8) = 0, False, True)
            Me.ToolStripButton4.Enabled = IIf((funcActive And &H40000) = 0, False, True)     '9//24
            Me.ToolStripButton12.Enabled = IIf((funcActive And &H200000) = 0, False, True)   '試運転
            Me.ToolStripMenuItem1.Enabled = IIf((funcActive And &H20000) = 0, False, True)    'モード別パラメータ設定
            Me.ToolStripMenuItem4.Enabled = IIf((funcActive And &H80000) = 0, False, True)      'JOG運転
            Me.ToolStripMenuItem2.Enabled = IIf((funcActive And &H100000) = 0, False, True)   '/// 追加 か
            Me.ToolStripMenuItem8.Enabled = IIf((funcActive And &H400000) = 0, False, True)       'オートゲインチューニング 't9//16
            Me.ToolStripMenuItem10.Enabled = IIf((funcActive And &H800000) = 0, False, True)    '//'2020-8-17
            ' ToolStripMenuItem11 and ToolStripMenuItem18 test the same bit, &H1000000, so they
            ' are always enabled or disabled together.
            Me.ToolStripMenuItem11.Enabled = IIf((funcActive And &H1000000) = 0, False, True)       'ノッチフィルタ設定
            Me.ToolStripMenuItem18.Enabled = IIf((funcActive And &H1000000) = 0, False, True)       'ノッチフィルタ設定
            Me.ToolStripMenuItem19.Enabled = IIf((funcActive And &H2000) = 0, False, True)      'FFT

            Me.ToolStripMenuItem12.Enabled = IIf((funcActive And &H2000000) = 0, False, True)       'アラーム/ワーニングクリア
            Me.ToolStripMenuItem13.Enabled = IIf((funcActive And &H4000000) = 0, False, True)        'オートチューニング   't9//24
            Me.ToolStripMenuItem14.Enabled = IIf((funcActive And &H8000000) = 0, False, True)   '機種独自
            Me.ToolStripMenuItem15.Enabled = IIf((funcActive And &H10000000) = 0, False, True)   '機種独自
            Me.ToolStripMenuItem16.Enabled = IIf((funcActive And &H20000000) = 0, False, True)     '自動ノッチフィルタ生成  t9//16
            Me.ToolStripMenuItem17.Enabled = IIf((funcActive And &H40000000) = 0, False, True)     '2自由度制御調整  t9//16
            Me.ToolStripMenuItem20.Enabled = IIf((funcActive And &H4000) = 0, False, True)     '現在ゲインテスト か

        Else

            ' This branch clears exactly the eighteen items the branch above sets, so both
            ' branches cover the same set.
            Me.ToolStripButton5.Enabled = False
            Me.ToolStripButton4.Enabled = False     '9//24
            Me.ToolStripButton12.Enabled = False    '試運転
            Me.ToolStripMenuItem1.Enabled = False    'モード別パラメータ設定
            Me.ToolStripMenuItem4.Enabled = False      'JOG運転
            Me.ToolStripMenuItem2.Enabled = False
            Me.ToolStripMenuItem8.Enabled = False       'オートゲインチューニング 't9//16
            Me.ToolStripMenuItem10.Enabled = False    '//'2020-8-17
            Me.ToolStripMenuItem11.Enabled = False       'ノッチフィルタ設定
            Me.ToolStripMenuItem18.Enabled = False       'ノッチフィルタ設定
            Me.ToolStripMenuItem19.Enabled = False      'FFT

            Me.ToolStripMenuItem12.Enabled = False       'アラーム/ワーニングクリア
            Me.ToolStripMenuItem13.Enabled = False        'オートチューニング   't9//24
            Me.ToolStripMenuItem14.Enabled = False   '機種独自
            Me.ToolStripMenuItem15.Enabled = False   '機種独自
            Me.ToolStripMenuItem16.Enabled = False     '自動ノッチフィルタ生成  t9//16
            Me.ToolStripMenuItem17.Enabled = False     '2自由度制御調整  t9//16
            Me.ToolStripMenuItem20.Enabled = False
        End If

        ' These copies come after both branches so they read the final state. Menu items 6 and 9
        ' follow buttons 5 and 4, and buttons 9 and 10 follow menu items 5 and 3.
        Me.ToolStripMenuItem6.Enabled = Me.ToolStripButton5.Enabled     '//' 2020-8-17
        Me.ToolStripMenuItem9.Enabled = Me.ToolStripButton4.Enabled

        Me.ToolStripButton9.Enabled = Me.ToolStripMenuItem5.Enabled
        Me.ToolStripButton10.Enabled = Me.ToolStripMenuItem3.Enabled

        ' ToolStripMenuItem7 is enabled only when the file at fullPath exists; the early Exit Sub
        ' leaves it disabled.
        If Not System.IO.File.Exists(fullPath) Then
            '有効ドライブ且つファイルの存在チェック
            Me.ToolStripMenuItem7.Enabled = False
            Exit Sub
        End If

        Me.ToolStripMenuItem7.Enabled = True

    End Sub

    ''' <summary>
    ''' Asks whether to reboot the amplifier and returns True only when the reboot call succeeds;
    ''' choosing No, a set ComResume flag or a failed reboot all return False. CloseMode chooses the
    ''' exit or continue wording and, on success, triggers AllClose. Index = 2 adds the monitor line
    ''' to the message.
    ''' </summary>
    Public Function AmpResetMsgBox(ByVal CloseMode As Boolean, ByVal Index As Short) As Boolean

        AmpResetMsgBox = False
        Dim msgbuf As String
        Dim msgval As MsgBoxResult

        '////// 終了か中断かによって表示するメッセージを作成
        If CloseMode = True Then
            msgbuf = GLB15.rm.GetString("Welvarex_AmpResetMsgBox_Msg1_Exit").ToString & vbCrLf
        Else
            msgbuf = GLB15.rm.GetString("Welvarex_AmpResetMsgBox_Msg1_Continue").ToString & vbCrLf
        End If

        '////// 起動時の確認メッセージの場合のメッセージを作成
        If Index = 2 Then
            msgbuf = msgbuf & GLB15.rm.GetString("Welvarex_AmpResetMsgBox_Msg2_Monitor") & vbCrLf
        End If
        msgbuf = msgbuf & GLB15.rm.GetString("Welvarex_AmpResetMsgBox_Msg3").ToString
        ' Cleared before the modal prompt. If it reads True once Yes is chosen, the reboot is
        ' skipped and only the Wi-Fi or general resume error is shown.
        com.ComResume = False
        msgval = MsgBox(msgbuf, MsgBoxStyle.YesNo, GLB15.rm.GetString("Welvarex_AmpResetMsgBox_Cap").ToString)
        Select Case msgval
            Case MsgBoxResult.Yes
                If com.ComResume Then
                    If GLB_CommType = EnumCommType.usewifi Then
                        MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
                    Else
                        MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
                    End If
                Else
                    '-- 通信ポート再オープン
                    Dim m As Short = 0
                    Dim l As Short = 0
                    ' m starts at 0, so the test passes only if MSDZ_Reboot reports success and m
                    ' is still 0 afterwards. And does not short-circuit, so both sides are always
                    ' evaluated. l is passed but not read afterwards.
                    If msdZ_cmd.MSDZ_Reboot(l, m) And m = 0 Then
                        AmpResetMsgBox = True
                        ' In close mode, AllClose runs before the function returns True.
                        If CloseMode = True Then
                            Call AllClose(CShort(144))
                        End If
                        Exit Function
                    End If
                    '////// 再投入エラー
                    MsgBox(GLB15.rm.GetString("Welvarex_AmpResetMsgBox_AmpResetErrorMsg").ToString)
                End If

            ' No returns False without touching the device; a failed reboot also falls out of the
            ' Select with False.
            Case MsgBoxResult.No
                Exit Function
        End Select

    End Function


    ''' <summary>
    ''' Calls each of the three stop routines with close = True, so any process whose flag is set is
    ''' also disposed.
    ''' </summary>
    Private Sub PdfProcessKill()

        PdfProcessKill_Info(True)
        PdfProcessKill_ParaHelp(True)
        PdfProcessKill_Welcome(True)

    End Sub
    ''' <summary>
    ''' Kills the process only while PVT_InfoF is set and the process has not exited, clearing the
    ''' flag after the kill. With close = True the Process object is disposed as well. Any
    ''' exception, such as HasExited on a Process with no associated process, is swallowed.
    ''' </summary>
    Private Sub PdfProcessKill_Info(Optional ByVal close As Boolean = False)
        Try
            If PVT_InfoF = True Then
                If Not PVT_InfoProc.HasExited Then
                    PVT_InfoProc.Kill()
                    PVT_InfoF = False
                End If
                If close = True Then
                    PVT_InfoProc.Dispose()
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as PdfProcessKill_Info, but it works on the Glb0 flag and process and is
    ''' Public.
    ''' </summary>
    Public Sub PdfProcessKill_ParaHelp(Optional ByVal close As Boolean = False)        ' IDLE時影響（9/7改廃）

        Try
            If Glb0.GLB_ParaHelpF = True Then
                If Not Glb0.GLB_ParaHelpProc.HasExited Then
                    Glb0.GLB_ParaHelpProc.Kill()
                    Glb0.GLB_ParaHelpF = False
                End If

                If close = True Then
                    Glb0.GLB_ParaHelpProc.Dispose()
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same pattern for the welcome viewer process held in PVT_WelcomeProc and its flag
    ''' PVT_WelcomeF.
    ''' </summary>
    Private Sub PdfProcessKill_Welcome(Optional ByVal close As Boolean = False)        ' IDLE時影響（9/7改廃）

        Try
            If PVT_WelcomeF = True Then
                If Not PVT_WelcomeProc.HasExited Then
                    PVT_WelcomeProc.Kill()
                    PVT_WelcomeF = False
                End If

                If close = True Then
                    PVT_WelcomeProc.Dispose()
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the block editor's parameter list from GLB_GP_Para. The list is cleared first, then
    ''' one ParametersConfig is added, in array order, for each entry whose kind is "BP". With
    ''' GLB_GP_ParaCount = 0 the loop runs from 0 to -1 and the list stays empty.
    ''' </summary>
    Public Sub AddParametersConfigs()

        Dim pmaxO As Integer = GLB_GP_ParaCount - 1
        Dim i1 As Integer
        Dim i2 As Integer
        Dim pParom As BlockEditor2.Model.ParametersConfig

        dlgBlockEditor.ParametersConfigs.Clear()


        For i1 = 0 To pmaxO
            With GLB_GP_Para(i1)
                ' Entries of any other kind are skipped and add nothing to the list.
                If GLB_GP_Para(i1).kind = "BP" Then
                    pParom = New BlockEditor2.Model.ParametersConfig()


                    pParom.Assort = GLB_GP_Para(i1).Assort
                    pParom.No = GLB_GP_Para(i1).No
                    pParom.Name = GLB_GP_Para(i1).Name

                    ' Min and Max are copied for every entry, including those that become
                    ' selections.
                    pParom.NumericMin = GLB_GP_Para(i1).Min
                    pParom.NumericMax = GLB_GP_Para(i1).Max


                    ' Combo inputs become Selection. Names and values go into two parallel lists,
                    ' so position i2 in ParameterSelectionItems matches position i2 in
                    ' ParameterSelectionItemsValue. Example: Input = {(No 0, "Off"), (No 1, "On")}
                    ' gives items [Off, On] and values [0, 1].
                    If GLB_GP_Para(i1).InputType = Glb0.Para_InputType.Combo Then
                        pParom.ParameterType = BlockEditor2.Model.ParametersConfig.ValueTypes.Selection

                        pParom.ParameterSelectionItems.Clear()
                        pParom.ParameterSelectionItemsValue.Clear()
                        For i2 = 0 To (GLB_GP_Para(i1).Input.Length - 1)
                            pParom.ParameterSelectionItems.Add(GLB_GP_Para(i1).Input(i2).Name)
                            pParom.ParameterSelectionItemsValue.Add(GLB_GP_Para(i1).Input(i2).No)
                        Next
                    Else
                        ' Every other input type is treated as Numeric, bounded by the Min and Max
                        ' copied above.
                        pParom.ParameterType = BlockEditor2.Model.ParametersConfig.ValueTypes.Numeric
                    End If

                    ' Each config is added only after its type and selection lists are filled in.
                    dlgBlockEditor.ParametersConfigs.Add(pParom)
                End If

            End With
        Next

    End Sub


End Class
End Namespace
