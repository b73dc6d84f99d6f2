Namespace Project1
Friend Class FrmCaution
    Inherits System.Windows.Forms.Form
    ' ******************************************************************************
    '  [名称]FrmCaution.frm
    ' ------------------------------------------------------------------------------
    '  機能
    '   This FORM displays the following
    '   1) Messages specific to the application
    '   2) A warning icon specific to the application
    '   3) 1 button to proceed
    '   4) A checkbox which can be checkmarked to "Remember the setting and NOT
    '      bother the user the next time"
    '  引数
    '   id     =  The index of GLB_Caution
    '  戻り値
    '   True:=Proceed,False:=Cancel
    '
    '  備考
    '
    ' ==============================================================================
    Private Number As Short 'GLB index of this class
    Private rc As Boolean
    ' ******************************************************************************
    '   処理概要：　初期設定
    '   関連説明：
    '   -----------------------------------------------------------------------------
    '   -----------------------------------------------------------------------------
    '   処理説明
    '      IDを設定しFrmCautionをShowダイアログする。
    '   -----------------------------------------------------------------------------
    '   戻り値
    '       true:   フォーム表示中にcmdOkを押された場合、または表示が無効の場合
    '       false:  フォーム表示中にCommand1を押された場合
    ' ******************************************************************************
    Function Exec(ByRef id As Short) As Boolean
        Exec = True
        ' Number must be set before CheckState is assigned, because that assignment can raise
        ' CheckStateChanged, which writes to GLB_Caution(Number).
        Number = id
        ' A warning already switched off skips the dialog, and Exec keeps its initial True, so
        ' callers proceed.
        If GLB_Caution(id).Void = 0 Then 'If this message is still being displayed,
            ChkVoid.Visible = GLB_Caution(id).Voidable <> 0
            ChkVoid.CheckState = GLB_Caution(id).Void ' Load properties specific to the id
            Text = GLB_Caution(id).cap
            LblMsg.Text = GLB_Caution(id).msg 'Load the cautionary message for "id"
            ' Reset on every call, so closing the window any way other than CmdOk returns False.
            rc = False ' Default result
            ShowDialog() 'Finally display the FORM
            Exec = rc 'Normal return : Showing form is hidden and then rc is set.
        End If
    End Function
    Private Sub ChkVoid_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkVoid.CheckStateChanged
        ' The setting is stored at once, so it stays even if the user then cancels.
        GLB_Caution(Number).Void = ChkVoid.CheckState
    End Sub
    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
        rc = True
        Me.Close()
    End Sub
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        rc = False
        Me.Close()
    End Sub
    Private Sub FrmCaution_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If My.Forms.Panaterm.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
            ' Centres on Welvarex, e.g. Left 100, Width 800, own Width 400 gives Left 300. Skipped
            ' while Welvarex is minimised.
            Me.Left = CInt(My.Forms.Panaterm.Left + (My.Forms.Panaterm.Width - Me.Width) / 2)
            Me.Top = CInt(My.Forms.Panaterm.Top + (My.Forms.Panaterm.Height - Me.Height) / 2)
        End If
        Me.Icon = rm.GetObject("IcoCaution")
        Font = AppFonts.MiddleFont(False)
        Activate()
    End Sub
    '【機能】各コントロールの説明文を表示する。ただし、メインフレームがDisableの時は表示しない
    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        Try
            ' Hides tips for disabled controls. A failed cast is ignored and the tip is shown.
            If CType(e.AssociatedWindow, System.Windows.Forms.Control).Enabled = False Then
                e.Cancel = True '説明文を表示しない。
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
