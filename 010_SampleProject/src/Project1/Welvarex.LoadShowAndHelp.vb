' Sets up the main MDI window at startup and keeps its menus and toolbar in step with a feature
' bit mask. Load reads up to ten external tool entries from the INI file into GLB_ToolMenu and the
' tool menu, initializes shared globals and lays out the status bar for the communication mode.
' Shown then repeats the search and port-selection dialogs until GLB_OK says to go on, and then
' offers the welcome PDF. SetVisibleCom and SetVisibleRS232 each read one mask from
' GLB_GetFuncVisible and rebuild every menu by clearing its parent and re-adding only the visible
' items through SetVisibleToolStrip, so menu order follows call order. PDFs open in the
' application associated with the file, which ready_pdf looks up and exePdfPath caches.
Option Strict Off
Option Explicit On

Imports System.Text
Namespace Project1
Partial Friend Class Panaterm
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' The order of steps matters: the tool menu is filled before its items are re-added,
	''' LblStat.Left is set for the mode before its width is computed, and FrmOpen is closed only
	''' after the setup above it.
	''' </summary>
	Private Sub Welvarex_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Icon = rm.GetObject("IcoWELVAREX")

        ' FFF drops trailing zeros of the milliseconds, so 120 ms is written as 12 and the string
        ' can be shorter than 17 digits.
        GLB_KidouTime = Format(DateAndTime.Now, "yyyyMMddHHmmssFFF")

        ' Full path of the INI file, reused for all thirty reads below.
        Dim f_dir As String = UTY_AppFullPath(strIniName)

        Dim i As Short
        Dim sTmp As String

        ' Starting at -1 makes the first increment give index 0, so entry i-1 holds the keys Menu
        ' i, Path i and Param i, for ten entries numbered 0 to 9.
        GLB_ToolMenuCount = -1
        ' Clearing the parent first means the tool menu ends up holding only the items re-added
        ' below; an entry whose menu text and path are both empty never appears.
        MnuTool_Oya.DropDownItems.Clear()
        For i = 1 To 10
            Dim strMnu As String = ""
            Dim strPath As String = ""
            Dim strParam As String = ""

            sTmp = ""
            IniFil.GetInifileString("ToolSetting", "Menu" & i, sTmp, f_dir, "")
            strMnu = sTmp

            sTmp = ""
            IniFil.GetInifileString("ToolSetting", "Path" & i, sTmp, f_dir, "")
            strPath = sTmp

            sTmp = ""
            IniFil.GetInifileString("ToolSetting", "Param" & i, sTmp, f_dir, "")
            strParam = sTmp

            'メニューカウントをインクリメント
            GLB_ToolMenuCount += 1
            ' The first pass allocates a one-element array, and each later pass grows it by one
            ' while Preserve keeps the earlier entries.
            If GLB_ToolMenuCount = 0 Then
                ReDim GLB_ToolMenu(GLB_ToolMenuCount)
            Else
                ReDim Preserve GLB_ToolMenu(GLB_ToolMenuCount)
            End If
            '新しいcountにメニューとパスを格納
            GLB_ToolMenu(GLB_ToolMenuCount).Menu = strMnu
            ' MnuTool is indexed like GLB_ToolMenu, so an empty text leaves that item's existing
            ' caption as it is.
            If strMnu <> "" Then MnuTool(GLB_ToolMenuCount).Text = strMnu

            If strPath <> "" Then
                If InStr(strPath, "%") > 0 Then
                    'ディレクトリを環境変数に置き換える
                    Dim j As Short
                    Dim pos(0) As Short
                    Dim k As Short = 0
                    j = 0
                    pos(0) = 0
                    ' Records the 1-based position of every % in order, and k ends as their count;
                    ' for "%APPDATA%\x.exe" this gives pos = {1, 9} and k = 2.
                    Do
                        j = InStr(j + 1, strPath, "%")
                        If j = 0 Then
                            Exit Do
                        End If
                        k = k + 1
                        ReDim Preserve pos(k - 1)
                        pos(k - 1) = j
                    Loop
                    ' At least two % signs are needed to form a pair, so a path with a single % is
                    ' left unexpanded.
                    If k > 1 Then
                        Dim orgPath As String = strPath
                        ' Odd j closes the pairs (0,1), (2,3) and so on; Mid(orgPath, 1, 9) gives
                        ' "%APPDATA%", which is replaced by its expansion. Positions come from
                        ' orgPath, so earlier replacements that change the length do not shift
                        ' them, and with an odd count the last % stays in the path.
                        For j = LBound(pos) To UBound(pos)
                            If j Mod 2 = 1 Then
                                strPath = Replace(strPath, Mid(orgPath, pos(j - 1), pos(j) - pos(j - 1) + 1), System.Environment.ExpandEnvironmentVariables(Mid(orgPath, pos(j - 1), pos(j) - pos(j - 1) + 1)))
                            End If
                        Next
                    End If
                End If

                ' A path with no drive colon and no root is taken as relative to the application
                ' folder. This runs after expansion, so a variable that yields an absolute path is
                ' kept as it is.
                If InStr(strPath, ":") <= 0 And Not System.IO.Path.IsPathRooted(strPath) Then
                    strPath = UTY_AppFullPath(strPath).ToString
                End If

            End If
            ' Path is stored even when empty. Param is stored exactly as read, with no variable
            ' expansion.
            GLB_ToolMenu(GLB_ToolMenuCount).Path = strPath
            GLB_ToolMenu(GLB_ToolMenuCount).Param = strParam

            ' The separator is added when index 3 (the fourth entry) is reached, whether or not
            ' any of the first three entries was shown.
            If GLB_ToolMenuCount = 3 Then
                SetVisibleToolStrip("MenuTool", MnuSepa_3, True)
            End If
            If strMnu <> "" Or strPath <> "" Then
                SetVisibleToolStrip("MenuTool", MnuTool(GLB_ToolMenuCount), True)
            End If

        Next
        ComHeartBeat.Enabled = False
        ' MdiChildRemoved runs each time a child form leaves the MDI client area; First() throws
        ' if the form has no MdiClient.
        AddHandler Controls.OfType(Of MdiClient)().First().ControlRemoved, AddressOf MdiChildRemoved

        GLB_PopStepInEEP.Initialize()

        ' The Double result is converted to Integer with round-half-to-even: a 1920-pixel screen
        ' and a 1001-pixel form give 960 - 500.5 = 459.5, which becomes 460.
        Left = Screen.PrimaryScreen.Bounds.Width / 2 - Width / 2
        Top = Screen.PrimaryScreen.Bounds.Height / 2 - Height / 2

        GLB_AutoMaxRigidity = 9
        ' Elements 0 to 16 are initialized one by one, so the array must hold at least 17 elements
        ' or an index exception is thrown here.
        GLB_PopStepInEEP(0).Initialize()
        GLB_PopStepInEEP(1).Initialize()
        GLB_PopStepInEEP(2).Initialize()
        GLB_PopStepInEEP(3).Initialize()
        GLB_PopStepInEEP(4).Initialize()
        GLB_PopStepInEEP(5).Initialize()
        GLB_PopStepInEEP(6).Initialize()
        GLB_PopStepInEEP(7).Initialize()
        GLB_PopStepInEEP(8).Initialize()
        GLB_PopStepInEEP(9).Initialize()
        GLB_PopStepInEEP(10).Initialize()
        GLB_PopStepInEEP(11).Initialize()
        GLB_PopStepInEEP(12).Initialize()
        GLB_PopStepInEEP(13).Initialize()
        GLB_PopStepInEEP(14).Initialize()
        GLB_PopStepInEEP(15).Initialize()
        GLB_PopStepInEEP(16).Initialize()


        FrmOpen.Close()

        ' In RS232 mode the progress bar moves to the left edge and the status label starts just
        ' to its right; the width calculation below depends on this Left.
        If GLB_ComEnable Then
            Call SetVisibleCom()
        Else
            Call SetVisibleRS232()
            PBar.Left = 0
            LblStat.Left = PBar.Width
            lblComStatus.Visible = False
        End If

		' The resource manager is named from the form's namespace and its Name and is looked up in
		' this form's own assembly.
		PVT_ResourceFrm = New System.Resources.ResourceManager(Me.GetType().Namespace & "." & Name, Me.GetType().Assembly)

        ' Fills the status area up to the label's right margin; for example, a PicStat width of
        ' 800, a Left of 200 and a right margin of 3 give a width of 597.
        LblStat.Width = PicStat.Width - LblStat.Left - LblStat.Margin.Right
        ' Left and Right are separate flag bits, so + combines them like Or, and the label then
        ' stretches when the window is resized.
        LblStat.Anchor = System.Windows.Forms.AnchorStyles.Left + System.Windows.Forms.AnchorStyles.Right

        FrmPanatermActive = True

        _MnuWin_1.Dispose()
        _MnuWin_2.Dispose()

    End Sub

    ''' <summary>
    ''' Runs once the form is first displayed, so the dialogs below open over the main window.
    ''' </summary>
    Private Sub Welvarex_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Try


            Do
                ' On each pass the current speed settings are saved as defaults before searching;
                ' Clone gives _def its own copy of the array, so later changes to GLB_ComSpeed do
                ' not change it.
                GLB_ComSpeedCnt_def = GLB_ComSpeedCnt
                GLB_ComSpeed_def = DirectCast(GLB_ComSpeed.Clone(), Integer())

                'フォームオープンで検索を行う
                If SKS_Search() = False Then
                    ' If the search fails, End stops the whole application at once, and forms are
                    ' not closed in the normal way.
                    MsgBox(rm.GetString("Welvarex_Welvarex_Welvarex_Shown_Mess").ToString, , rm.GetString("Welvarex_Welvarex_Welvarex_Shown_Title").ToString)
                    End
                End If

                Call DLL_Check()

                ' The flag is False only while the port dialog is open.
                GLB_FrmPortDarty = False

                If (GLB_ComEnable) Then

                    ' ShowDialog does not dispose the form when it closes, so it is disposed here
                    ' after each use.
                    FrmPortCom.ShowDialog()
                    FrmPortCom.Dispose()

                    ' The menus are rebuilt after the dialog, so they show the function mask as it
                    ' is after port selection.
                    Call SetVisibleCom()
                Else
                    FrmPort.ShowDialog()
                    FrmPort.Dispose()

                    Call SetVisibleRS232()
                End If

                GLB_FrmPortDarty = True


                ' 0 ends the application, 7 repeats the search and port selection from the top,
                ' and any other value leaves the loop.
                Select Case GLB_OK
                    Case 0
                        End
                    Case 7
                        Continue Do
                    Case Else
                        Exit Do
                End Select

            Loop

            ' With start True, a missing file or viewer is passed over silently and the no-display
            ' setting is honored.
            dsp_welcome(True)

        Catch ex As Exception
            ' An exception anywhere in the startup sequence is shown with its full text, and the
            ' window stays open.
            MsgBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Ties each toolbar button and menu item to one bit of the mask. On Wi-Fi with a user level
    ''' below 2, a few items are forced off whatever their bits say.
    ''' </summary>
    Private Sub SetVisibleCom()

        Dim ret As Integer

        ret = GLB_GetFuncVisible()


        If GLB_CommType = EnumCommType.usewifi And GLB_UserLevel < 2 Then
            ToolStripButton4.Visible = False
            ToolStripButton12.Visible = False
        Else
            ' For ret = &H40004, ToolStripButton4 (bit &H40000) and ToolStripButton1 (bit 4) are
            ' shown, while buttons 2, 3, 5 and 6 are hidden.
            ToolStripButton4.Visible = ((ret And &H40000) <> 0)
            ToolStripButton12.Visible = ((ret And &H200000) <> 0)
        End If

        ToolStripButton11.Visible = False
        ToolStripButton1.Visible = ((ret And 4) <> 0)
        ToolStripButton2.Visible = ((ret And 1) <> 0)
        ToolStripButton3.Visible = ((ret And 2) <> 0)
        ToolStripButton5.Visible = ((ret And 8) <> 0)
        ToolStripButton6.Visible = ((ret And 16) <> 0)
        ToolStripButton9.Visible = False
        ToolStripButton10.Visible = False

        ToolStripSeparator1.Visible = True
        ToolStripDropDownButton1.Visible = True
        ' Items that get False are skipped, not added, so clearing the parent first is what
        ' removes them.
        ToolStripDropDownButton1.DropDownItems.Clear()
        SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem6, False)
        SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem9, False)
        If GLB_CommType = EnumCommType.usewifi And GLB_UserLevel < 2 Then
            SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem5, False)
        Else
            SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem5, ((ret And 32) <> 0))
        End If

        SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem3, (ret And 65536) <> 0)
        SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem1, (ret And 131072) <> 0)
        SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem4, (ret And 524288) <> 0)
        If GLB_CommType = EnumCommType.usewifi And GLB_UserLevel < 2 Then
            SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem2, False)
        Else
            SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem2, ((ret And &H100000) <> 0))
        End If

        SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem8, ((ret And &H400000) <> 0))
        SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem10, ((ret And &H800000) <> 0))
        SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem14, ((ret And &H8000000) <> 0))
        ' ToolStripMenuItem11 and ToolStripMenuItem18 test the same bit, so they always appear
        ' together.
        SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem11, ((ret And &H1000000) <> 0))
        SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem18, ((ret And &H1000000) <> 0))
        SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem19, ((ret And &H2000) <> 0))
        SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem12, ((ret And &H2000000) <> 0))
        SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem13, ((ret And &H4000000) <> 0))
        SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem15, ((ret And &H10000000) <> 0))
        SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem16, ((ret And &H20000000) <> 0))
        SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem17, ((ret And &H40000000) <> 0))
        SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem20, ((ret And &H4000) <> 0))
        SetVisibleToolStrip("ToolSonohoka", ToolStripMenuItem7, True)

        ToolStripSeparator3.Visible = True
        ToolStripButton7.Visible = False

        ' The settings menu is filled in the order 0, 1, 2, 3, 6, 5, 4, because the call order
        ' sets the display order.
        MnuSeTteiOya.DropDownItems.Clear()
        SetVisibleToolStrip("MenuSeTtei", MnuSeTtei(0), False) 'リジッドテーブル環境設定
        SetVisibleToolStrip("MenuSeTtei", MnuSeTtei(1), (ret And 256) <> 0) '絶対位置センサ設定
        SetVisibleToolStrip("MenuSeTtei", MnuSeTtei(2), True) '通信設定
        SetVisibleToolStrip("MenuSeTtei", MnuSeTtei(3), True) 'ユーザ設定
        If (False And GLB_Model = 26) <> 0 Then
            SetVisibleToolStrip("MenuSeTtei", MnuSeTtei(6), True) '通信モニタリング
        Else
            SetVisibleToolStrip("MenuSeTtei", MnuSeTtei(6), False) '通信モニタリング
        End If
        SetVisibleToolStrip("MenuSeTtei", MnuSeTtei(5), True) 'ツールバー設定
        SetVisibleToolStrip("MenuSeTtei", MnuSeTtei(4), True) 'ステータスバー設定


        _MnuHyouji_Oya_0.DropDownItems.Clear()
        ' The user menu appears only at a user level of exactly 3.
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(0), GLB_UserLevel = 3) 'user menu
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(1), (ret And 4) <> 0) 'rs232
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(2), (ret And 1) <> 0) 'tuka
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(3), (ret And 2) <> 0) 'heartbeat
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(5), (ret And 8) <> 0) 'osci
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(4), (ret And 16) <> 0) 'trqmon
        If GLB_CommType = EnumCommType.usewifi And GLB_UserLevel < 2 Then
            SetVisibleToolStrip("MenuHyouji", MnuHyouji(12), False) 'jiku
            SetVisibleToolStrip("MenuHyouji", MnuHyouji(15), False) 'afr
            SetVisibleToolStrip("MenuHyouji", MnuHyouji(6), False) 'zanryo
        Else
            SetVisibleToolStrip("MenuHyouji", MnuHyouji(12), (ret And &H40000) <> 0) 'jiku
            SetVisibleToolStrip("MenuHyouji", MnuHyouji(15), (ret And &H200000) <> 0) 'afr
            SetVisibleToolStrip("MenuHyouji", MnuHyouji(6), (ret And 32) <> 0) 'zanryo
        End If
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(10), (ret And 65536) <> 0) 'io
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(11), (ret And 131072) <> 0) 'rio
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(13), (ret And 524288) <> 0) 'diagnosis

        If GLB_CommType = EnumCommType.usewifi And GLB_UserLevel < 2 Then
            SetVisibleToolStrip("MenuHyouji", MnuHyouji(14), False) 'keinojouhou
        Else
            SetVisibleToolStrip("MenuHyouji", MnuHyouji(14), (ret And 1048576) <> 0) 'keinojouhou
        End If

        ' These decimal masks are the same bits as the hex masks above; for example, 4194304 is
        ' &H400000, the bit that also shows ToolStripMenuItem8.
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(16), (ret And 4194304) <> 0) 'alarmhistory
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(18), (ret And 8388608) <> 0) 'servomonitor

        SetVisibleToolStrip("MenuHyouji", MnuHyouji(22), (ret And 134217728) <> 0) '控振

        SetVisibleToolStrip("MenuHyouji", MnuHyouji(19), (ret And 16777216) <> 0) 'gainlink
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(26), (ret And 16777216) <> 0) 'FR
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(27), (ret And 8192) <> 0) 'FR

        SetVisibleToolStrip("MenuHyouji", MnuHyouji(20), (ret And 33554432) <> 0)
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(21), (ret And 67108864) <> 0)
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(23), (ret And 268435456) <> 0)
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(24), (ret And 536870912) <> 0)
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(25), (ret And 1073741824) <> 0)

        SetVisibleToolStrip("MenuHyouji", MnuHyouji(28), (ret And 16384) <> 0) 'no direction
        SetVisibleToolStrip("MenuHyouji", _MnuHyouji_7, True)
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(9), True)

        MnuHelp.DropDownItems.Clear()
        SetVisibleToolStrip("MenuHelp", MnuDspWelcome, True)
        SetVisibleToolStrip("MenuHelp", MnuToClipBoard, True)
        SetVisibleToolStrip("MenuHelp", MnuSepa_A, True)
        SetVisibleToolStrip("MenuHelp", MnuMelbetecHelp, True)
        SetVisibleToolStrip("MenuHelp", MnuVerGrp, True)

        ' FrmMenu receives the same mask, so its items match this form's items.
        Call FrmMenu.SetVisibleCom(ret)

    End Sub

    ''' <summary>
    ''' In this layout the extra dropdown and its separators are hidden, bit 1024 controls a toolbar
    ''' button and the first settings item, and most view items are forced off whatever the mask
    ''' says.
    ''' </summary>
    Private Sub SetVisibleRS232()
        Dim ret As Integer
        ret = GLB_GetFuncVisible()

        ToolStripButton11.Visible = (ret And 1024) <> 0
        ToolStripButton1.Visible = (ret And 4) <> 0
        ToolStripButton2.Visible = (ret And 1) <> 0
        ToolStripButton3.Visible = (ret And 2) <> 0
        ToolStripButton5.Visible = False
        ToolStripButton6.Visible = (ret And 16) <> 0
        ToolStripButton4.Visible = False
        ToolStripButton12.Visible = False
        ' Here bit 32 shows ToolStripButton9, and bit 65536 shows ToolStripButton10; the same bits
        ' also show the zanryo and io view items.
        ToolStripButton9.Visible = (ret And 32) <> 0
        ToolStripButton10.Visible = (ret And 65536) <> 0

        ToolStripSeparator1.Visible = False
        ToolStripDropDownButton1.Visible = False
        ToolStripSeparator3.Visible = False
        ToolStripButton7.Visible = False

        MnuSeTteiOya.DropDownItems.Clear()
        SetVisibleToolStrip("MenuSeTtei", MnuSeTtei(0), (ret And 1024) <> 0) 'リジッドテーブル
        SetVisibleToolStrip("MenuSeTtei", MnuSeTtei(1), (ret And 256) <> 0) '絶対位置センサ設定
        SetVisibleToolStrip("MenuSeTtei", MnuSeTtei(2), True) '通信設定
        SetVisibleToolStrip("MenuSeTtei", MnuSeTtei(3), True) 'ユーザ設定
        SetVisibleToolStrip("MenuSeTtei", MnuSeTtei(6), False) '通信モニタリング
        SetVisibleToolStrip("MenuSeTtei", MnuSeTtei(5), True) 'ツールバー設定
        SetVisibleToolStrip("MenuSeTtei", MnuSeTtei(4), True) 'ステータスバー設定


        _MnuHyouji_Oya_0.DropDownItems.Clear()
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(0), GLB_UserLevel = 3) 'user menu
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(1), (ret And 4) <> 0) 'rs232
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(2), (ret And 1) <> 0) 'tuka
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(3), (ret And 2) <> 0) 'heartbeat
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(5), False) 'osci
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(4), (ret And 16) <> 0) 'trqmon
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(12), False) 'jiku
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(15), False) 'afr
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(6), ((ret And 32) <> 0)) 'zanryo
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(10), (ret And 65536) <> 0) 'io
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(11), False) 'rio
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(13), False) 'diagnosis
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(14), False) 'keinojouhou
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(16), False) 'alarmhistory
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(18), False) 'servomonitor
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(22), False) 'コウフリ
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(19), False) 'gainlink
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(26), False)
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(27), False)

        SetVisibleToolStrip("MenuHyouji", MnuHyouji(20), False) 'trajectory
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(21), False) 'genten

        SetVisibleToolStrip("MenuHyouji", MnuHyouji(23), False)
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(24), False)
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(25), False)
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(28), False) 'no direction

        SetVisibleToolStrip("MenuHyouji", _MnuHyouji_7, True) 'help
        SetVisibleToolStrip("MenuHyouji", MnuHyouji(9), True)

        MnuHelp.DropDownItems.Clear()
        ' In this mode the Help menu keeps only the clipboard and version items.
        SetVisibleToolStrip("MenuHelp", MnuDspWelcome, False)
        SetVisibleToolStrip("MenuHelp", MnuToClipBoard, True)
        SetVisibleToolStrip("MenuHelp", MnuSepa_A, False)
        SetVisibleToolStrip("MenuHelp", MnuMelbetecHelp, False)
        SetVisibleToolStrip("MenuHelp", MnuVerGrp, True)

        Call FrmMenu.SetVisibleRS232(ret)

    End Sub
    ''' <summary>
    ''' Mono undoes a child's merged menus only when no MDI child at all is left, and the hidden
    ''' function launcher (FrmMenu) stays one: they are undone here when no shown child is left.
    ''' </summary>
    Private Sub MdiChildRemoved(ByVal sender As Object, ByVal e As ControlEventArgs)
        ' Only ArgumentNullException is caught; any other exception from RevertMerge goes back to
        ' whatever raised ControlRemoved.
        Try
            If ActiveMdiChild Is Nothing Then ToolStripManager.RevertMerge(MainMenu1)
        Catch ex As ArgumentNullException ' Mono throws where nothing is merged
        End Try
    End Sub

    ''' <summary>
    ''' strKupun chooses the parent menu, and an unknown key adds nothing. The item is late-bound,
    ''' so it has to be a ToolStripItem or AddRange fails at run time.
    ''' </summary>
    Private Sub SetVisibleToolStrip(ByVal strKupun As String, ByVal item As Object, ByVal IsVisible As Boolean)
        ' Returning without adding is how callers hide an item, because they cleared its parent
        ' just before.
        If IsVisible <> True Then
            Return
        End If
        Select Case strKupun
            Case "ToolSonohoka"
                ToolStripDropDownButton1.DropDownItems.AddRange(New ToolStripItem() {item})

            Case "MenuSeTtei"
                MnuSeTteiOya.DropDownItems.AddRange(New ToolStripItem() {item})

            Case "MenuHyouji"
                _MnuHyouji_Oya_0.DropDownItems.AddRange(New ToolStripItem() {item})
            Case "MenuHelp"
                ' An open form's help item is still held by that form's own Help menu: Mono's Add
                ' leaves it there (drawn there, hidden) unless it is taken out first.
                If item.GetCurrentParent() IsNot Nothing AndAlso item.GetCurrentParent() IsNot MnuHelp.DropDown Then item.GetCurrentParent().Items.Remove(item)
                MnuHelp.DropDownItems.AddRange(New ToolStripItem() {item})
            Case "MenuTool"
                MnuTool_Oya.DropDownItems.AddRange(New ToolStripItem() {item})

        End Select

    End Sub

    ''' <summary>
    ''' With start True it is called at startup: it stays silent on errors and gives way to the
    ''' no-display setting. Called from the menu with start False, it reports problems and always
    ''' opens the file.
    ''' </summary>
    Private Sub dsp_welcome(Optional ByVal start As Boolean = False)
        Try

            Dim filename As String

            ' The welcome file is looked for in the ini\def folder under the application data
            ' path.
            filename = UTY_AppDataFullPath("ini\def\" & GLB_GetInfoFilePath(InfoFile.Welcom, True))

            If System.IO.File.Exists(filename) Then
                ' The viewer is looked up only until a lookup succeeds; after that the cached
                ' exePdfPath is used without checking it again.
                If exechkf = False Then
                    'pdfビュワー存在確認
                    exechkf = ready_pdf(filename, exePdfPath)
                End If
                If exePdfPath.Length <> 0 Then
                    ' The setting is a string, and only the exact text "True" stops the display,
                    ' and only at startup.
                    If GLB_CreateNoDspWelcome() = "True" Then
                        If start = True Then
                            Exit Sub
                        End If
                    End If

                    '同名のpdfを消しておく
                    Call PdfProcessKill_Welcome(False)
                    PVT_WelcomeF = True

                    'create process info
                    Dim psi As System.Diagnostics.ProcessStartInfo = _
                            New System.Diagnostics.ProcessStartInfo
                    PVT_WelcomeProc = New System.Diagnostics.Process

                    'ファイル名
                    psi.FileName = exePdfPath
                    ' The quotes keep a path that contains spaces as a single argument.
                    psi.Arguments = "/N """ & filename & """"

                    'ウィンドウ状態
                    psi.WindowStyle = System.Diagnostics.ProcessWindowStyle.Normal

                    PVT_WelcomeProc.StartInfo = psi

                    '開始
                    Call PVT_WelcomeProc.Start()

                Else
                    If start = False Then

                        MsgBox(rm.GetString("PdfOpenErrorForNotInstall").ToString)
                    End If
                End If

            Else
                If start = False Then
                    MsgBox(rm.GetString("HelpOpenErrorForNone").ToString & vbNewLine & filename)
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Works like dsp_welcome but uses its own process and flag, PVT_InfoProc and PVT_InfoF, so a
    ''' welcome viewer and a document viewer can be open at once, each replacing only its own
    ''' earlier viewer. Errors are always reported, and fileName is not changed.
    ''' </summary>
    Public Sub dsp_pdf(ByRef fileName As String)


        Try
            If System.IO.File.Exists(fileName) Then
                If exechkf = False Then
                    'pdfビュワー存在確認
                    exechkf = ready_pdf(fileName, exePdfPath)
                End If
                If exePdfPath.Length <> 0 Then
                    '同名のpdfを消しておく
                    Call PdfProcessKill_Info(False)
                    PVT_InfoF = True

                    'create process info
                    Dim psi As System.Diagnostics.ProcessStartInfo = _
                            New System.Diagnostics.ProcessStartInfo
                    PVT_InfoProc = New System.Diagnostics.Process

                    'ファイル名
                    psi.FileName = exePdfPath
                    psi.Arguments = "/N """ & fileName & """"

                    'ウィンドウ状態
                    psi.WindowStyle = System.Diagnostics.ProcessWindowStyle.Normal

                    PVT_InfoProc.StartInfo = psi

                    '開始
                    Call PVT_InfoProc.Start()

                Else
                    MsgBox(rm.GetString("PdfOpenErrorForNotInstall").ToString)
                End If

            Else
                MsgBox(rm.GetString("HelpOpenErrorForNone").ToString & vbNewLine & fileName)
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Asks the shell which executable is associated with the file and treats a result above 32 as
    ''' found. toolpath is written only on success, so when the lookup fails the caller's value
    ''' stays as it was.
    ''' </summary>
    Private Function ready_pdf(ByRef file As String, ByRef toolpath As String) As Boolean

        Dim rt As Boolean

        rt = False

        Try
            '通常使用するアプリケーションの登録を取得
            Dim apc As String = ""
            Dim sbApcExe As New StringBuilder(255)
            If FindExecutable(file, Nothing, sbApcExe) > 32 Then
                apc = sbApcExe.ToString
            End If

            'アプリケーション存在確認
            If apc <> "" AndAlso IO.File.Exists(apc) Then
                'あれば採用
                toolpath = apc
                ' True only when an associated path came back and that executable file exists.
                rt = True
            End If

        Catch ex As Exception

            MsgBox(ex.ToString)
        End Try

        Return rt
    End Function

	Public Sub MnuClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuClose.Click
		' When no child is active, ActiveMdiChild is Nothing; the error is ignored, so the menu
		' command does nothing.
		On Error Resume Next
		ActiveMdiChild.Close()
		On Error GoTo 0
	End Sub

    ''' <summary>
    ''' Runs each time the Help menu opens, so its check marks follow settings changed elsewhere.
    ''' </summary>
    Private Sub MnuHelp_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuHelp.DropDownOpening


        Dim toClipBoard As String

        Dim filename As String

        toClipBoard = GLB_CreateNoDspWelcome()

        filename = UTY_AppDataFullPath("ini\def\" & GLB_GetInfoFilePath(InfoFile.Welcom, True))

        ' A missing welcome file disables the item and is handled as "True", so the item also
        ' shows unchecked.
        If System.IO.File.Exists(filename) Then
            MnuDspWelcome.Enabled = True
        Else
            MnuDspWelcome.Enabled = False
            toClipBoard = "True"
        End If

        ' The check shows that the welcome will appear at startup, so it is the opposite of the
        ' no-display setting.
        If toClipBoard = "True" Then 'out
            MnuDspWelcome.Checked = False
        Else
            MnuDspWelcome.Checked = True
        End If


        ' The same variable is reused for the clipboard setting, and only the exact text "True"
        ' checks the item.
        toClipBoard = GLB_CreateToClipBoard()
        If toClipBoard = "True" Then
            MnuToClipBoard.Checked = True
        Else
            MnuToClipBoard.Checked = False
        End If

        ' Passes the active child form, which is Nothing when no child is open.
        MnuHelpVisible(ActiveMdiChild)

    End Sub

End Class
End Namespace
