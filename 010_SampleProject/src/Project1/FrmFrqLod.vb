' Shows a modal dialog that lets the user choose which items to load from a file and returns the
' choice as text. Exec reads the file's extension to preset and lock the check boxes, then waits
' in ShowDialog. CmdOk_Click turns the checked boxes into a space-separated keyword string, or
' CmdCancel_Click sets "cancel". Exec then returns that string. The ChkReference box switches
' between two overlaid frames: one with the normal load boxes and one with the reference load
' boxes.
Option Strict Off
Option Explicit On
Imports MotorAutoSetup

Namespace Project1
Friend Class FrmFrqLod
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Result handed back by Exec. It holds "cancel" until OK succeeds, then a keyword string with
    ''' a leading space.
    ''' </summary>
    Private PVT_LoadItem As String
    ''' <summary>
    ''' Index 0 to 3 map to the keywords result, condition, reference and parameter in CmdOk_Click.
    ''' ChkRefLoadMode uses the same order.
    ''' </summary>
    Public ChkLoadMode(3) As System.Windows.Forms.CheckBox
    Public ChkRefLoadMode(3) As System.Windows.Forms.CheckBox

    '------------------------------------------------------------------------------
    '    機能：コンストラクタ
    '  戻り値：なし
    '    引数：なし
    '------------------------------------------------------------------------------
    Public Sub New()
        ' この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' コントロール配列を設定
        ChkLoadMode(0) = _ChkLoadMode_0
        ChkLoadMode(1) = _ChkLoadMode_1
        ChkLoadMode(2) = _ChkLoadMode_2
        ChkLoadMode(3) = _ChkLoadMode_3
        ' イベントハンドラの追加
        For i As Integer = 0 To ChkLoadMode.Length - 1
            ' Only the normal load boxes get the dependency handler, so the reference boxes have
            ' no coupling between them.
            AddHandler ChkLoadMode(i).CheckStateChanged, AddressOf Me.ChkLoadMode_CheckStateChanged
        Next
        ChkRefLoadMode(0) = _ChkRefLoadMode_0
        ChkRefLoadMode(1) = _ChkRefLoadMode_1
        ChkRefLoadMode(2) = _ChkRefLoadMode_2
        ChkRefLoadMode(3) = _ChkRefLoadMode_3

        Me.Font = AppFonts.MiddleFont(False)
    End Sub

    '------------------------------------------------------------------------------
    '    機能：めーんルーチン
    '  戻り値：なし
    '    引数：FileName - 実施内容
    '          Caption  - 実行データ名称
    '------------------------------------------------------------------------------
    Public Function Exec(ByRef FileName As String, ByRef Caption As String) As String

        Me.Text = Caption

        ' Only the last four characters are compared, lowercased, so "data.FCD5" selects "fcd5".
        ' Any other ending matches no case, and the boxes keep their current state.
        Select Case LCase(Strings.Right(FileName, 4))
            Case "fcc5"
                Me.ChkReference.CheckState = 0
                Me.ChkReference.Enabled = False

                Me.ChkLoadMode(0).Enabled = False
                Me.ChkLoadMode(1).Enabled = True
                Me.ChkLoadMode(2).Enabled = False
                Me.ChkLoadMode(3).Enabled = False
                ' Setting CheckState here raises ChkLoadMode_CheckStateChanged. With 0 and 2
                ' cleared, that handler re-enables box 1.
                Me.ChkLoadMode(0).CheckState = 0
                Me.ChkLoadMode(1).CheckState = 1
                Me.ChkLoadMode(2).CheckState = 0
                Me.ChkLoadMode(3).CheckState = 0

                Me.ChkRefLoadMode(0).CheckState = 0
                Me.ChkRefLoadMode(1).CheckState = 0
                Me.ChkRefLoadMode(2).CheckState = 0
                Me.ChkRefLoadMode(3).CheckState = 0

            Case "fcd5"
                Me.ChkReference.CheckState = 0
                Me.ChkReference.Enabled = True

                Me.ChkLoadMode(0).Enabled = True
                Me.ChkLoadMode(1).Enabled = True
                Me.ChkLoadMode(2).Enabled = True
                Me.ChkLoadMode(3).Enabled = False
                ' Checking box 0 fires the handler, which checks box 1 and disables it. This
                ' overrides the Enabled = True set above, because the handler runs after it.
                Me.ChkLoadMode(0).CheckState = 1
                Me.ChkLoadMode(1).CheckState = 1
                Me.ChkLoadMode(2).CheckState = 1
                Me.ChkLoadMode(3).CheckState = 0

                Me.ChkRefLoadMode(0).CheckState = 1
                Me.ChkRefLoadMode(1).CheckState = 1
                Me.ChkRefLoadMode(2).CheckState = 0
                Me.ChkRefLoadMode(3).CheckState = 0

            Case "fcp5"
                Me.ChkReference.CheckState = 0
                Me.ChkReference.Enabled = True

                Me.ChkLoadMode(0).Enabled = True
                Me.ChkLoadMode(1).Enabled = True
                Me.ChkLoadMode(2).Enabled = True
                Me.ChkLoadMode(0).CheckState = 1
                Me.ChkLoadMode(1).CheckState = 1
                Me.ChkLoadMode(2).CheckState = 1

                Me.ChkRefLoadMode(0).CheckState = 1
                Me.ChkRefLoadMode(1).CheckState = 1
                Me.ChkRefLoadMode(2).CheckState = 0
                Me.ChkRefLoadMode(3).CheckState = 0

                ' The parameter item is offered, and preselected, only when CheckOpenParameter
                ' allows writing.
                If CheckOpenParameter() = False Then
                    Me.ChkLoadMode(3).Enabled = False
                    Me.ChkLoadMode(3).CheckState = 0
                Else
                    Me.ChkLoadMode(3).Enabled = True
                    Me.ChkLoadMode(3).CheckState = 1
                End If

        End Select

        ' Preset so that closing the window without a successful OK yields "cancel".
        Me.PVT_LoadItem = "cancel"
        ' Blocks until one of the handlers calls Close.
        Me.ShowDialog()
        Exec = Me.PVT_LoadItem
    End Function

    '------------------------------------------------------------------------------
    '    機能：パラメータ書き込み確認サブルーチン
    '  戻り値：True    - 書き込み可
    '          False   - 書き込み不可
    '    引数：なし
    '------------------------------------------------------------------------------
    Private Function CheckOpenParameter() As Boolean
        ' Each empty If branch leaves Ret False. Any of the first five forms being loaded blocks
        ' writing.
        Dim Ret As Boolean = False
        If uty.UTY_IsLoad("FrmGadj") Then
        ElseIf uty.UTY_IsLoad("FrmFitGain") Then
        ElseIf uty.UTY_IsLoad("FrmFitGain2Load") Then
        ElseIf uty.UTY_IsLoad("FrmObjectMonitor") Then
        ElseIf uty.UTY_IsLoad("FrmBlockEditor") Then
        Else
            ' If GLB_ComEnable is False, only FrmFft blocks writing. Otherwise, for a user level
            ' below 2, FrmFitGain2 or FrmFitGain2Result blocks it. Higher levels are always
            ' allowed at this point.
            If Glb0.GLB_ComEnable = False Then
                If uty.UTY_IsLoad("FrmFft") Then
                Else
                    Ret = True
                End If
            ElseIf Glb0.GLB_UserLevel < 2 Then
                If uty.UTY_IsLoad("FrmFitGain2") Then
                ElseIf uty.UTY_IsLoad("FrmFitGain2Result") Then
                Else
                    Ret = True
                End If
            Else
                Ret = True
            End If
        End If
        Return Ret
    End Function

    '------------------------------------------------------------------------------
    '    機能：モードが変わったとき
    '  戻り値：なし
    '    引数：なし
    '------------------------------------------------------------------------------
    Private Sub ChkLoadMode_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        'ゲインおよび偏差カウンタのローカルチェックボックスについて
        'いずれかチェックされていれば、ゲインを変更するため自動的にローカルゲインもチェック
        If Me.ChkLoadMode(0).CheckState Or Me.ChkLoadMode(2).CheckState Then
            ' The Or works on the CheckState values (Unchecked 0, Checked 1). For example, box 0
            ' Checked and box 2 Unchecked gives 1, which is treated as True, so box 1 is forced on
            ' and locked. When both are clear, box 1 is only unlocked and keeps its check.
            Me.ChkLoadMode(1).CheckState = CheckState.Checked
            Me.ChkLoadMode(1).Enabled = False
        Else
            Me.ChkLoadMode(1).Enabled = True
        End If
    End Sub

    '------------------------------------------------------------------------------
    '    機能：参照機種ありなしチェックボックスのCheckStateChanged
    '  戻り値：なし
    '    引数：なし
    '------------------------------------------------------------------------------
    Private Sub ChkReference_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkReference.CheckStateChanged
        ' Only one frame is visible at a time. FrmFrqLod_Load places both frames at the same
        ' position.
        Me.FraMeasure.Visible = Not (Me.ChkReference.CheckState = CheckState.Checked)
        Me.FraReference.Visible = Not Me.FraMeasure.Visible
    End Sub

    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        Me.PVT_LoadItem = "cancel"
        Me.Close()
    End Sub

    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click

        Me.PVT_LoadItem = ""

        ' A nonzero CheckState counts as True here, so an indeterminate box would count as
        ' checked.
        If Me.ChkReference.CheckState Then
            Me.PVT_LoadItem = Me.PVT_LoadItem & " " & "toref"
            If Me.ChkRefLoadMode(0).CheckState Then Me.PVT_LoadItem = Me.PVT_LoadItem & " " & "result"
            If Me.ChkRefLoadMode(1).CheckState Then Me.PVT_LoadItem = Me.PVT_LoadItem & " " & "condition"
            If Me.ChkRefLoadMode(2).CheckState Then Me.PVT_LoadItem = Me.PVT_LoadItem & " " & "reference"
            If Me.ChkRefLoadMode(3).CheckState Then Me.PVT_LoadItem = Me.PVT_LoadItem & " " & "parameter"
        Else
            ' For example, with boxes 0 and 1 checked, the string becomes " result condition".
            If Me.ChkLoadMode(0).CheckState Then Me.PVT_LoadItem = Me.PVT_LoadItem & " " & "result"
            If Me.ChkLoadMode(1).CheckState Then Me.PVT_LoadItem = Me.PVT_LoadItem & " " & "condition"
            If Me.ChkLoadMode(2).CheckState Then Me.PVT_LoadItem = Me.PVT_LoadItem & " " & "reference"
            If Me.ChkLoadMode(3).CheckState Then Me.PVT_LoadItem = Me.PVT_LoadItem & " " & "parameter"
        End If

        ' In reference mode the string starts with " toref", so " toref" alone means nothing was
        ' chosen. The dialog stays open.
        If Me.PVT_LoadItem = "" OrElse Me.PVT_LoadItem = " toref" Then
            MsgBox(GLB15.rm.GetString("FrmFrqLod_FrmFrqLod_CmdOk_Click_SetItem"), MsgBoxStyle.OkOnly, GLB15.rm.GetString("FrmFrqLod_FrmFrqLod_CmdOk_Click_SetFrequency"))
            Exit Sub
        End If
        If Me.ChkReference.CheckState = 0 Then
            ' Loading results without parameters needs confirmation through UTY_Sure. If the user
            ' declines, the dialog stays open, but PVT_LoadItem already holds the built string.
            If Me.ChkLoadMode(0).CheckState = CheckState.Checked AndAlso Me.ChkLoadMode(3).CheckState = 0 Then
                If uty.UTY_Sure(GLB15.rm.GetString("FrmFrqLod_FrmFrqLod_CmdOk_Click_Kakunin"), GLB15.rm.GetString("FrmFrqLod_FrmFrqLod_CmdOk_Click_SetFrequency")) Then
                    Me.Close()
                End If
            Else
                Me.Close()
            End If
        Else
            ' In reference mode, no confirmation is asked.
            Me.Close()
        End If

    End Sub

    Private Sub FrmFrqLod_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The height is fixed at run time regardless of the designer size.
        Me.Height = 220
        ' Stacks the reference frame on the measure frame so the toggle in
        ' ChkReference_CheckStateChanged swaps them in place.
        Me.FraReference.Left = Me.FraMeasure.Left
        Me.FraReference.Top = Me.FraMeasure.Top
        Me.Icon = GLB15.rm.GetObject("IcoWELVAREX")
    End Sub
    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        Try
            ' Suppresses tooltips for disabled controls. If the associated window cannot be cast
            ' to Control, the empty Catch lets the tooltip show.
            If CType(e.AssociatedWindow, System.Windows.Forms.Control).Enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception
        End Try

    End Sub
End Class
End Namespace
