' Edits a nickname in a modal dialog, trims input to letters, digits, hyphen and underscore, and
' on OK sends it to the device once for each entry of GLB_NickNamePara. Exec reports success only
' when the dialog closes with OK after a successful send. InitFlg blocks the input filter and OK
' handling while Load fills the box, and DspNickNameSetting stays True only while the form is
' open.
Namespace Project1
Friend Class FrmNickNameSetting
    Inherits System.Windows.Forms.Form



    Private UpdtFlg As Boolean = False '表示内容が更新されたかどうか
    Private InitFlg As Boolean = False 'コントロールの初期化中かどうか

    ''' <summary>
    ''' Returns True only if the dialog result is OK and CmdOk_Click set UpdtFlg after a successful
    ''' send. The form is disposed at the end, so each instance serves one call.
    ''' </summary>
    Public Function Exec() As Boolean

        Exec = False

        UpdtFlg = False
        ' Cancel disables the form before closing, so it is re-enabled here before it is shown.
        Me.Enabled = True

        ShowDialog()

        If Me.DialogResult = Windows.Forms.DialogResult.OK AndAlso _
           Me.UpdtFlg = True Then
            Exec = True
        End If

        Me.Dispose()

    End Function


    Private Sub FrmNickNameSetting_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        InitFlg = True

        If Panaterm.WindowState <> FormWindowState.Minimized Then

            ' Centres the dialog over Panaterm. For example, Left 100, Width 800 and a dialog
            ' width of 400 give 100 + (800 - 400) / 2 = 300. A minimised main window leaves the
            ' default position.
            Me.Left = CInt(Panaterm.Left + (Panaterm.Width - Me.Width) / 2)
            Me.Top = CInt(Panaterm.Top + (Panaterm.Height - Me.Height) / 2)
        End If

        Me.Icon = CType(GLB15.rm.GetObject("IcoPANATERM"), System.Drawing.Icon)

        Me.Font = AppFonts.MiddleFont(False)

        DspNickNameSetting = True

        ' Set while InitFlg is True, so the input filter does not trim the initial value.
        AmpNickName.Text = ExchgNickNameStr()

        'フォーカス設定
        CmdOk.Focus()
        InitFlg = False   'マウスに反応しなくなるコメントにするのと　上記のFocus設定は消さない

        Me.Activate()

    End Sub

    Private Sub FrmNickNameSetting_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed

        DspNickNameSetting = False

    End Sub

    Private Sub CmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdCancel.Click

        Me.Enabled = False

        Me.Close()

    End Sub

    Private Sub CmdOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdOk.Click

        If InitFlg = True Then Exit Sub
        Dim rc As Boolean
        Try
            rc = ActivateNickName() 'NickName変更
            If rc = False Then

                MsgBox(GLB15.rm.GetString("FrmNickNameSetting_FrmNickNameSetting_CmdOk_Click_NG_Msg"), vbOKOnly, GLB15.rm.GetString("FrmPortCom_FrmPortCom_GetNickNamePara_NG_Title"))
                ' Exit Sub inside Try still runs Finally, so the dialog closes after the error
                ' message as well as after success or an exception.
                Exit Sub
            Else
                UpdtFlg = True
            End If
        Catch ex As Exception

        Finally

            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Any exception from the send loop becomes a False result, so CmdOk_Click shows the error
    ''' message instead of catching it.
    ''' </summary>
    Private Function ActivateNickName() As Boolean

        ActivateNickName = False

        'Nick Name 送信
        Try
            If SetNickNamePara() = False Then
                Exit Function
            End If

            ActivateNickName = True
        Catch ex As Exception

        End Try
    End Function

    Private Function SetNickNamePara() As Boolean
        Dim i As Integer
        Dim ass As Integer
        Dim no As Integer


        SetNickNamePara = False
        Dim setQ As String

        setQ = AmpNickName.Text

        ' Sends the same text for every entry and runs ActivationNickNamePara after each one. The
        ' first failure stops the loop and returns False, and an empty table returns True with
        ' nothing sent.
        For i = 0 To GLB_NickNamePara.Length - 1
            ass = CInt(GLB_NickNamePara(i).assortment)
            no = CInt(GLB_NickNamePara(i).no)

            If Not MSDA_cmd.MSDA_SendWifiPara(com.WifiParaIndex.idxNickName, no, setQ) OrElse _
               ActivationNickNamePara() = False Then

                Exit Function

            End If


        Next
        SetNickNamePara = True
    End Function


    Private Sub AmpNickName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AmpNickName.TextChanged
        ' 入力できる文字を制限
        '0から9, A-Z, a-z, -, _  を許可する
        Dim buf As String
        Dim bufAns As String = ""
        Dim lp As Integer
        Dim data As Char
        If InitFlg = True Then Exit Sub

        buf = AmpNickName.Text

        ' Keeps only the leading run of allowed characters. For example, "Ab_1-x!yz" becomes
        ' "Ab_1-x", because everything from the "!" on is dropped.
        For lp = 0 To buf.Length - 1

            data = buf(lp)

            If data >= CChar("0") AndAlso data <= CChar("9") Then
                bufAns = bufAns & buf(lp)
            ElseIf (data >= CChar("a") AndAlso data <= CChar("z")) OrElse _
                   (data >= CChar("A") AndAlso data <= CChar("Z")) Then
                bufAns = bufAns & buf(lp)
            ElseIf data = "_"c OrElse data = "-"c Then
                bufAns = bufAns & buf(lp)
            Else
                'それ以外の文字以降はカット
                Exit For
            End If
        Next lp
        AmpNickName.Text = bufAns
    End Sub

    ''' <summary>
    ''' Closes the dialog through the cancel path, as if the user had pressed Cancel.
    ''' </summary>
    Public Sub ConnectError()

        CmdCancel_Click(CmdCancel, Nothing)

    End Sub
End Class
End Namespace
