' Drives the main window's Help, Window, Tool and File/connection menus. MnuHelpVisible rebuilds
' the help dropdown from the active child form's name and the GLB_ComEnable mode. The click
' handlers open the PDF manual, the version dialog, an MDI layout or an external tool program.
' FormCheck reports whether any of a fixed set of operation forms is loaded. MnuFilEnable uses it
' to enable items when the File menu opens, MnuSeTtei_Click uses it to ask for confirmation before
' AllClose, and AllCloseForType uses it to decide whether to close everything.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.ControlChars
Imports BlockEditor2.Model
Imports VB = Microsoft.VisualBasic
Namespace Project1
Partial Friend Class Panaterm
    Inherits System.Windows.Forms.Form

    Public WithEvents _MnuSeTtei_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuSeTtei_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuSeTtei_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuSeTtei_3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuVerGrp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuHelp As System.Windows.Forms.ToolStripMenuItem

    '**********************************************************************************************
    '     Name           :  MnuHelpVisible
    '     Description    :  ヘルプメニューの表示設定
    '**********************************************************************************************
    Private Sub MnuHelpVisible(ByRef Frm As System.Object)

        ' True only for the forms listed below; it controls the clipboard item in both branches
        ' and the separator in the RS232C branch.
        Dim flg As Boolean

        If Frm Is Nothing Then

            flg = False

        Else

            Select Case Frm.Name
                Case "FrmPara", "FrmMonitor", "FrmAlm", "FrmGadj", "FrmGraph", _
                     "FrmFft", "FrmTrbl", "FrmAadj", "FrmPop", "FrmPom", _
                     "FrmObjectMonitor", "FrmFitGain2Result", "FrmBlockEditor", "FrmDtrDiag", "FrmRtexCom"
                    flg = True

                Case Else
                    flg = False

            End Select

        End If

        'ヘルプ初期化
        MnuHelp.DropDownItems.Clear()

        '通信可能の場合
        If GLB_ComEnable <> Glb0.EnumComEnable.UseRs232C Then

            ' In every mode except UseRs232C, the welcome item, the separator and the PDF manual
            ' item are shown; the clipboard item follows flg.
            SetVisibleToolStrip("MenuHelp", MnuDspWelcome, True)
            SetVisibleToolStrip("MenuHelp", MnuToClipBoard, flg)
            SetVisibleToolStrip("MenuHelp", MnuSepa_A, True)

            ' Form-specific help items come after the separator; the FrmGadj and FrmTrbl help
            ' items are offered only in this branch.
            If Frm IsNot Nothing Then
                Select Case Frm.Name
                    Case "FrmAlm"
                        SetVisibleToolStrip("MenuHelp", FrmAlm.MnuAlarmHelp, True)
                    Case "FrmAssign"
                        SetVisibleToolStrip("MenuHelp", FrmAssign.MnuAssignHelp, True)
                    Case "FrmGadj"
                        SetVisibleToolStrip("MenuHelp", FrmGadj.MnuGadjHelp, True)
                    Case "FrmMonitor"
                        SetVisibleToolStrip("MenuHelp", FrmMonitor.MnuMoniHelp, True)
                    Case "FrmTrbl"
                        SetVisibleToolStrip("MenuHelp", FrmTrbl.MnuTrblHelp, True)
                    Case Else
                End Select
            End If

            SetVisibleToolStrip("MenuHelp", MnuMelbetecHelp, True)

            '通信不可能の場合
        Else

            ' In UseRs232C mode the welcome and manual items are hidden, and the separator appears
            ' only when flg is True.
            SetVisibleToolStrip("MenuHelp", MnuDspWelcome, False)
            SetVisibleToolStrip("MenuHelp", MnuToClipBoard, flg)
            SetVisibleToolStrip("MenuHelp", MnuSepa_A, flg)

            If Frm IsNot Nothing Then
                Select Case Frm.Name
                    Case "FrmAlm"
                        SetVisibleToolStrip("MenuHelp", FrmAlm.MnuAlarmHelp, True)
                    Case "FrmAssign"
                        SetVisibleToolStrip("MenuHelp", FrmAssign.MnuAssignHelp, True)
                    Case "FrmMonitor"
                        SetVisibleToolStrip("MenuHelp", FrmMonitor.MnuMoniHelp, True)
                    Case Else
                End Select
            End If

            SetVisibleToolStrip("MenuHelp", MnuMelbetecHelp, False)
        End If

        ' The version item is set visible last in both branches, whatever form is active.
        SetVisibleToolStrip("MenuHelp", MnuVerGrp, True)

    End Sub

    Private Sub MnuDspWelcome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDspWelcome.Click

        ' Passes Checked as it stands, while the clipboard handler below passes its negation.
        Call GLB_SetNoDspWelcome(MnuDspWelcome.Checked)

    End Sub

    Private Sub MnuToClipBoard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuToClipBoard.Click

        Call GLB_SetToClipBoard(Not (MnuToClipBoard.Checked))

    End Sub

    Private Sub MnuPanaHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMelbetecHelp.Click

        Dim pdfFile As String
        Dim AppPDFPath As String

        ' The relative path is "help\", then the language prefix from the resource string
        ' "defFileLanguage", then the fixed file name.
        pdfFile = "help\" & rm.GetString("defFileLanguage").ToString & "PANATERMforA6.pdf"
        ' UTY_AppFullPath turns the relative path into the full path that is tested and opened.
        AppPDFPath = uty.UTY_AppFullPath(pdfFile)

        ' A missing file and an exception from ShowHelp both show the same message with the full
        ' path on a new line.
        Try
            If (System.IO.File.Exists(AppPDFPath)) Then
                Call Help.ShowHelp(Me, AppPDFPath, HelpNavigator.TableOfContents)
            Else
                MsgBox(rm.GetString("HelpOpenErrorForNone").ToString & vbCrLf & AppPDFPath)
            End If
        Catch ex As Exception
            MsgBox(rm.GetString("HelpOpenErrorForNone").ToString & vbCrLf & AppPDFPath)
        End Try

    End Sub

    Private Sub MnuVerGrp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuVerGrp.Click

        ' ShowDialog does not dispose a form when it closes, so Dispose is called explicitly
        ' afterwards.
        FrmVersion.ShowDialog()
        FrmVersion.Dispose()
    End Sub

#Region "ウィンドウメニュー"

    ''' <summary>
    ''' The sender's position in MnuWin selects the layout: 0 is cascade, 1 is tile horizontal and 2
    ''' is tile vertical.
    ''' </summary>
    Private Sub MnuWin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Dim Index As Short = Array.IndexOf(Me.MnuWin, eventSender)

        Dim ArrangeStyle() As System.Windows.Forms.MdiLayout = {System.Windows.Forms.MdiLayout.Cascade, _
                                         System.Windows.Forms.MdiLayout.TileHorizontal, _
                                         System.Windows.Forms.MdiLayout.TileVertical}

        Me.LayoutMdi(ArrangeStyle(Index))

    End Sub

#End Region

#Region "ツールメニュー"

    ''' <summary>
    ''' The sender's position in MnuTool indexes GLB_ToolMenu, so the two arrays must stay in the
    ''' same order.
    ''' </summary>
    Private Sub MnuTool_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try

            Dim Index As Short = Array.IndexOf(Me.MnuTool, eventSender)

            ' Dir returns an empty string when nothing exists at the configured path.
            If Dir(GLB_ToolMenu(Index).Path) = "" Then     '起動プログラムが存在しない場合
                Dim ToolName As String = ""
                ' Only the text before the first "&" is used as the display name, so "Viewer&V"
                ' gives "Viewer".
                If InStr(MnuTool(Index).Text, "&") > 0 Then
                    ToolName = Mid(MnuTool(Index).Text, 1, InStr(MnuTool(Index).Text, "&") - 1)
                Else
                    ToolName = MnuTool(Index).Text
                End If
                ' The %TOOL% placeholder in the resource text is replaced with the tool name.
                MsgBox(Replace(GLB15.rm.GetString("ToolOpenErrorForNotInstall").ToString, "%TOOL%", ToolName))
            Else
                ' A space and Param are appended only when Param is non-blank after trimming; the
                ' untrimmed Param is the one appended.
                Call Shell(GLB_ToolMenu(Index).Path & IIf(GLB_ToolMenu(Index).Param.Trim = "", "", " " & GLB_ToolMenu(Index).Param), vbNormalFocus)
            End If

        Catch ex As Exception
            ' Any exception in this handler, including a failing Shell, is shown only as its
            ' message text.
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

#Region "編集メニュー"

    ''' <summary>
    ''' Recomputes which MnuSeTtei items are enabled from the driver function mask and the open
    ''' forms. It is called each time the File menu opens.
    ''' </summary>
    Sub MnuFilEnable(ByRef Frm As System.Object)

        Dim FuncActive As Integer
        Dim FncDrv As Boolean

        '通信ドライバONのとき、実装関数の有効化
        If PTM = 0 Then
            ' When PTM is 0 the no-driver mask is used. Otherwise the mask follows GLB_CommType; a
            ' type matching none of the four cases leaves FuncActive at 0, which disables items 0
            ' and 1.
            FuncActive = GLB_FncActiveNoDriver
        Else
            Select Case GLB_CommType
                Case EnumCommType.use232
                    FuncActive = GLB_FncActive232Driver
                Case EnumCommType.use485
                    FuncActive = GLB_FncActive485Driver
                Case EnumCommType.useusb
                    FuncActive = GLB_FncActiveUsbDriver
                Case EnumCommType.usewifi
                    FuncActive = GLB_FncActiveWifiDriver
            End Select
        End If

        ' Items 2, 3 and 5 are enabled every time; item 6 only when PTM is not 0.
        MnuSeTtei(2).Enabled = True
        MnuSeTtei(3).Enabled = True
        MnuSeTtei(5).Enabled = True

        If PTM = 0 Then
            MnuSeTtei(6).Enabled = False
        Else
            MnuSeTtei(6).Enabled = True
        End If

        ' Bit 256 enables item 1 and bit 1024 enables item 0. For example, a mask of 1280 enables
        ' both, and 256 enables only item 1.
        FncDrv = ((FuncActive And 256) <> 0)
        MnuSeTtei(1).Enabled = FncDrv

        FncDrv = ((FuncActive And 1024) <> 0)
        MnuSeTtei(0).Enabled = FncDrv

        Dim FormCheckBool As Boolean = FormCheck()
        ' Item 4 is disabled while any form counted by FormCheck is open.
        MnuSeTtei(4).Enabled = Not FormCheckBool  '8:メニュー項目(編集)を使用不可に設定

    End Sub
    ''' <summary>
    ''' Returns True when any listed form is loaded, when the block editor window is visible, or
    ''' when ModMotorAutoSetup reports a visible window. The ElseIf chain stops at the first match,
    ''' but the result does not depend on which form matched.
    ''' </summary>
    Private Function FormCheck() As Boolean
        Dim Check As Boolean = False
        Dim FormName As String = "FrmAuto"

        If UTY_IsLoad("FrmAuto") Then
            Check = True

            '軸移動中の可能性があるため
        ElseIf UTY_IsLoad("FrmAlm") Then
            Check = True

        ElseIf UTY_IsLoad("FrmGraph") Then
            Check = True

            '軸移動中の可能性があるため
        ElseIf UTY_IsLoad("FrmPara") Then
            Check = True

        ElseIf UTY_IsLoad("FrmFft") Then
            Check = True

            'ユーティリティ面から動作可能・不可能が設定されているため（参照のみ？）
        ElseIf UTY_IsLoad("FrmPop") Then
            Check = True

            'ユーティリティ面から動作可能・不可能が設定されているため（参照のみ？）
        ElseIf UTY_IsLoad("FrmPom") Then
            Check = True

        ElseIf UTY_IsLoad("FrmAssign") Then
            Check = True

            '軸移動中の可能性があるため
        ElseIf UTY_IsLoad("FrmTrbl") Then
            Check = True

            '軸移動中の可能性があるため
        ElseIf UTY_IsLoad("FrmMonitor") Then
            Check = True

            '軸移動中の可能性があるため
        ElseIf UTY_IsLoad("FrmSelretiaSetting") Then
            Check = True

            '軸移動中の可能性があるため
        ElseIf UTY_IsLoad("FrmSelretia") Then
            Check = True

            '軸移動中の可能性があるため
        ElseIf UTY_IsLoad("FrmAadj") Then
            Check = True

        ElseIf UTY_IsLoad("FrmSpsr") Then
            Check = True

            '軸移動中の可能性があるため
        ElseIf UTY_IsLoad("FrmGadj") Then
            Check = True

            ' EasyOperation
        ElseIf UTY_IsLoad("FrmFitGain") Then
            Check = True

            ' EasyOperation
        ElseIf UTY_IsLoad("FrmFitGain2") Then
            Check = True

            ' EasyOperation
        ElseIf UTY_IsLoad("FrmFitGain2Result") Then
            Check = True

            ' EasyOperation
        ElseIf UTY_IsLoad("FrmFitGain2Load") Then
            Check = True

            '軸移動中の可能性があるため
        ElseIf UTY_IsLoad("FrmWizard") Then
            Check = True

            '軸移動中の可能性があるため
        ElseIf UTY_IsLoad("FrmObjectMonitor") Then
            Check = True

            '軸移動中の可能性があるため
        ElseIf UTY_IsLoad("FrmBlockEditor") Or BlockEditorManager.Instance.IsWindowVisible Then
            Check = True

            '軸移動中の可能性があるため
        ElseIf UTY_IsLoad("FrmBlockMonitor") Then
            Check = True

        ElseIf UTY_IsLoad("FrmProgMonitor") Then
            Check = True

            '軸移動中の可能性があるため
        ElseIf UTY_IsLoad("FrmBatteryRefresh") Then
            Check = True
        ElseIf UTY_IsLoad("FrmDtrDiag") Then
            Check = True
        ElseIf UTY_IsLoad("FrmRtexCom") Then
            Check = True
        ElseIf UTY_IsLoad("FrmMppeCopy") Then
            Check = True
        ElseIf UTY_IsLoad("FrmGantry") Then
            Check = True

        Else
            ' Reached only when none of the named forms is loaded.
            If ModMotorAutoSetup.IsWindowVisible() Then
                Check = True
            End If
        End If
        Return Check

    End Function
    ''' <summary>
    ''' Runs on DropDownOpening, so item states are refreshed from the current state just before the
    ''' menu is drawn.
    ''' </summary>
    Sub MnuFil_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFil.DropDownOpening

        MnuFilEnable(Me)

    End Sub

    ''' <summary>
    ''' Maps the sender's control name to a command index, so FrmMenu buttons, menu items and
    ''' toolbar buttons can share one handler.
    ''' </summary>
    Sub MnuSeTtei_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        'ClickされたButtonのNameから処理対象を選択
        Dim ClkMnu As String
        Dim Index As Short = 0

        ' TypeName gives the exact runtime class name, so a sender of any other type gets an empty
        ' name and the handler exits.
        If TypeName(eventSender) = "Button" Then
            ClkMnu = DirectCast(eventSender, System.Windows.Forms.Button).Name
        ElseIf TypeName(eventSender) = "ToolStripMenuItem" Then
            ClkMnu = DirectCast(eventSender, System.Windows.Forms.ToolStripMenuItem).Name
        ElseIf TypeName(eventSender) = "ToolStripButton" Then
            ClkMnu = DirectCast(eventSender, System.Windows.Forms.ToolStripButton).Name
        Else
            ClkMnu = ""
        End If

        ' Several controls map to one index, for example CmdSetuZoku, _MnuSeTtei_2 and
        ' ToolStripButton8 all give 2. Unmatched names exit without action.
        Select Case ClkMnu
            Case FrmMenu.CmdSetuZoku.Name, _
                 Me._MnuSeTtei_2.Name, _
                 Me.ToolStripButton8.Name
                Index = 2

            Case FrmMenu.CmdModel.Name, _
                 Me._MnuSeTtei_1.Name
                Index = 1

            Case FrmMenu.CmdAxis.Name, _
                 Me._MnuSeTtei_0.Name, _
                 Me.ToolStripButton11.Name
                Index = 0

            Case Me._MnuSeTtei_3.Name
                Index = 3

            Case Me._MnuSeTtei_5.Name
                Index = 5

            Case Me._MnuSeTtei_6.Name
                Index = 6

            Case Else
                Index = -1
                Exit Sub

        End Select

        'イベントごとの処理フロー
        Select Case Index
            ' Cases 1, 2, 3, 5 and 6 follow one pattern. A Yes/No confirmation appears only when
            ' FormCheck is True, and No returns before anything closes. Otherwise AllClose runs
            ' with the index, then the window is brought to the front and the caption is updated.
            Case 2   '通信接続

                If FormCheck() Then
                    If MsgBox(rm.GetString("Panaterm_CmdSetuZoku_Click_Confirm").ToString, MsgBoxStyle.YesNo, rm.GetString("Panaterm_CmdSetuZoku_Click").ToString) = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If

                Call AllClose(Index)                    'すべてのフォームをクローズ
                Me.BringToFront()
                Call UpdCaption()

            Case 3   '通信切断

                If FormCheck() Then
                    If MsgBox(rm.GetString("Panaterm_CmdTushin_Click_Confirm").ToString, MsgBoxStyle.YesNo, rm.GetString("Panaterm_CmdTushin_Click").ToString) = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If

                Call AllClose(Index)                    'すべてのフォームをクローズ
                Me.BringToFront()
                Call UpdCaption()

            Case 6 '通信設定
                If FormCheck() Then
                    If MsgBox(rm.GetString("Panaterm_CmdTushin_Click_Confirm").ToString, MsgBoxStyle.YesNo, rm.GetString("Panaterm_CmdTushin_Click").ToString) = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If

                Call AllClose(Index)                    'すべてのフォームをクローズ
                Me.BringToFront()
                Call UpdCaption()

            Case 5
                If FormCheck() Then
                    If MsgBox(rm.GetString("Panaterm_CmdSeries_Click_Confirm").ToString, MsgBoxStyle.YesNo, rm.GetString("Panaterm_CmdSeries_Click").ToString) = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If

                Call AllClose(Index)                    'すべてのフォームをクローズ
                Me.BringToFront()
                Call UpdCaption()

            Case 1   'シリーズ/型式変更

                If FormCheck() Then
                    If MsgBox(rm.GetString("Panaterm_CmdModel_Click_Confirm").ToString, MsgBoxStyle.YesNo, rm.GetString("Panaterm_CmdModel_Click").ToString) = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If
                Call AllClose(Index)                    'すべてのフォームをクローズ
                Me.BringToFront()
                Call UpdCaption()

            Case 0   '軸変更

                ' The series and model names are saved before FrmAxis.Exec so a change made in the
                ' dialog can be detected.
                GLB_oSeriesMei = GLB_SeriesMei
                GLB_oKiSyuMei = GLB_KiSyuMei

                ' Open forms are suspended and ComRetry is disabled before the axis dialog runs.
                Call AllSuspend()                       'フォームすべて一時停止
                ComRetry.Enabled = False                '異常通信を一時停止

                With FrmAxis
                    .Exec()
                End With

                ' Only the series name is compared. A change of GLB_KiSyuMei alone leads to
                ' AllResume rather than AllClose.
                If GLB_oSeriesMei <> GLB_SeriesMei Then
                    Call AllClose(Index)                     'すべてのフォームをクローズ
                Else
                    Call AllResume()
                End If

                Me.BringToFront()
                Call UpdCaption()

            Case Else
                Exit Sub

        End Select

    End Sub
#End Region



    ''' <summary>
    ''' When any form counted by FormCheck is open, shows an OK-only notice and then closes all
    ''' forms with index -1. The user cannot cancel, and nothing happens when no such form is open.
    ''' </summary>
    Public Sub AllCloseForType()
        If FormCheck() Then
            MsgBox(rm.GetString("FrmType_FrmType_CmdOk_Click_SelectChange"), MsgBoxStyle.OkOnly, rm.GetString("FrmType_FrmType_CmdOk_Click_Select").ToString)
            Call AllClose(CShort(-1))
        End If
    End Sub
End Class
End Namespace
