' Dialog for changing a PIN: it checks the typed current PIN against com.GLB_AmpPinCode, then
' takes a new PIN and stores its EncryUserdata result in com.GLB_NewPinCode. The three TextChanged
' handlers filter each box as the user types, and the new-PIN handler also sets three
' character-class flags that ok_Click requires before it accepts anything. Load stores each box's
' starting text in its Tag so that Escape can restore it. Late-bound calls such as eventSender.Tag
' and CObj(...).enabled compile only because Option Strict is Off.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Namespace Project1
Partial Friend Class FrmPinCodeSetting
	Inherits System.Windows.Forms.Form

    Private Sub FrmPinCodeSetting_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' 이 폼의 화면을 중앙으로 이동
        If Panaterm.WindowState <> FormWindowState.Minimized Then
            ' Centres the dialog over Welvarex; when Welvarex is minimized, the designer position is
            ' kept.
            Me.Left = CInt(Panaterm.Left + ((Panaterm.Width - Me.Width) / 2))
            Me.Top = CInt(Panaterm.Top + ((Panaterm.Height - Me.Height) / 2))
        End If

        Icon = rm.GetObject("IcoWELVAREX")                 'ICON 파일 변경

        Font = AppFonts.MiddleFont(False)

        Dim FileNm As String
        ' The help file name is the language prefix from the resources followed by ComSetup.pdf,
        ' looked up under the application's help folder; if the file is missing, F1 help is
        ' switched off for this form.
        FileNm = uty.UTY_AppFullPath("help\" & rm.GetString("defFileLanguage") & "ComSetup.pdf")
        If System.IO.File.Exists(FileNm) Then
            HelpProvider1.HelpNamespace = FileNm
            HelpProvider1.SetShowHelp(Me, True)
        Else
            HelpProvider1.HelpNamespace = ""
            HelpProvider1.SetShowHelp(Me, False)
        End If

        ' These Tags are the values that tbx_KeyPress restores on Escape until tbx_Enter
        ' overwrites them.
        AmpPINCode.Tag = com.GLB_AmpPinCode
        NewPINCode.Tag = NewPINCode.Text
        ConfirmPINCode.Tag = ConfirmPINCode.Text

        Activate()

    End Sub

    ''' <summary>
    ''' Every failed check returns inside the Try with Compled still False, so Finally re-enables
    ''' the form and leaves it open; the form closes only after all checks pass and EncryUserdata
    ''' returns without throwing.
    ''' </summary>
    Private Sub ok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OK.Click
        Dim Compled As Boolean = False

        Try
            ' With no stored PIN, the current-PIN box must also be empty.
            If com.GLB_AmpPinCode.Equals("") Then
                If com.GLB_AmpPinCode.Equals(AmpPINCode.Text) = False Then
                    '기존에 PIN코드가 없는 경우 '0'만 입력 가능
                    MsgBox(rm.GetString("FrmPinCodeSetting_AmpPINCode_Input_error").ToString)
                    Return
                End If
            Else
                Dim byteAmpCode(0) As Byte
                byteAmpCode = System.Text.Encoding.Default.GetBytes(com.GLB_AmpPinCode)
                ' A stored PIN that encodes to exactly one zero byte is treated as unset, so the
                ' box must be left empty; any other stored PIN goes to ValidPinCode.
                If Not (byteAmpCode Is Nothing) And
                    byteAmpCode.Length = 1 And
                    byteAmpCode(0) = 0 Then
                    '설정된 경우

                    If Not String.IsNullOrEmpty(AmpPINCode.Text) Then
                        MsgBox(rm.GetString("FrmPinCodeSetting_AmpPINCode_Input_error").ToString)
                        Return
                    End If
                Else
                    If ValidPinCode(AmpPINCode.Text) = False Then
                        MsgBox(rm.GetString("FrmPinCodeSetting_AmpPINCode_Input_error").ToString)
                        Return
                    End If
                End If
            End If


            ' The new PIN needs at least one digit, one lowercase and one uppercase ASCII letter,
            ' so an empty new PIN always fails here; for example, "abc12345" fails because it has
            ' no uppercase letter.
            If PVT_PINCodeNum = False Or PVT_PINCodeLit = False Or PVT_PINCodeBig = False Then
                PVT_PINCodeNum = False
                PVT_PINCodeLit = False
                PVT_PINCodeBig = False
                MsgBox(rm.GetString("FrmPinCodeSetting_NewPINCode_Input_error").ToString)
                Return
            End If

            Dim byteNewCode(0) As Byte
            byteNewCode = System.Text.Encoding.Default.GetBytes(NewPINCode.Text)
            If Not (byteNewCode Is Nothing) AndAlso
                byteNewCode.Length = 1 AndAlso
                byteNewCode(0) = 0 Then
                '설정된 경우

                If Not String.IsNullOrEmpty(NewPINCode.Text) Then
                    MsgBox(rm.GetString("FrmPinCodeSetting_NewPINCode_Input_error").ToString)
                    Return
                End If
            Else
                ' Only ASCII letters and digits get past NewAmpPinCode_TextChanged, so each one
                ' encodes to one byte and the PIN must be exactly 8 characters; "Abc12345" gives 8
                ' bytes and passes.
                If byteNewCode.Length <> 8 Then
                    MsgBox(rm.GetString("FrmPinCodeSetting_NewPINCode_Input_error").ToString)
                    Return
                End If
            End If

            ' String.Equals is case-sensitive, so "Abc12345" and "abc12345" do not match.
            If Not ConfirmPINCode.Text.Equals(NewPINCode.Text) Then
                MsgBox(rm.GetString("FrmPinCodeSetting_NewPINCode_Input_error").ToString)
                Return
            End If

            ' Compled is set before encryption so that an exception from EncryUserdata resets it
            ' in the Catch and the form stays open.
            Compled = True

            Dim AmpPinCodeRSP As String = ""
            EncryUserdata(NewPINCode.Text, com.UserdataID.idPinCodeData, AmpPinCodeRSP)
            ' GLB_NewPinCode is written only when the encrypted result differs from the stored
            ' code; otherwise it keeps its previous value.
            If com.GLB_AmpPinCode.Equals(AmpPinCodeRSP) = False Then
                com.GLB_NewPinCode = AmpPinCodeRSP
            End If
        Catch ex As Exception
            Compled = False
        Finally
            If Compled = False Then
                Me.Enabled = True
            Else
                Me.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Closes without touching either global PIN value.
    ''' </summary>
    Private Sub cancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cancel.Click
        Me.Close()
    End Sub

    Private Sub tbx_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        eventSender.Tag = eventSender.Text
    End Sub

    Private Sub tbx_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        ' Escape puts back the text saved in Tag; a key code of 0 is swallowed.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 27 Then 'ESC
            eventSender.Text = eventSender.Tag
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub tbx_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub

    Private Sub ToolTip1_Popup(sender As Object, e As PopupEventArgs) Handles ToolTip1.Popup
        Try
            ' Late-bound Enabled check hides tooltips on disabled controls; the exception is
            ' ignored for any window without that member.
            If CObj(e.AssociatedWindow).enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Keeps only the leading run of ASCII digits and letters, so "ab-12" becomes "ab" and accented
    ''' letters also end the run.
    ''' </summary>
    Private Sub AmpPinCode_TextChanged(sender As Object, e As EventArgs) Handles AmpPINCode.TextChanged
        Dim tmpStr As String = ""
        Dim Val As String = AmpPINCode.Text
        Dim i As Integer
        For i = 0 To Val.Length - 1
            If Val(i) >= "0"c AndAlso Val(i) <= "9"c Then
                tmpStr = tmpStr & Val(i)
            ElseIf Val(i) >= "a"c AndAlso Val(i) <= "z"c Then
                tmpStr = tmpStr & Val(i)
            ElseIf Val(i) >= "A"c AndAlso Val(i) <= "Z"c Then
                tmpStr = tmpStr & Val(i)
            Else
                Exit For
            End If
        Next
        AmpPINCode.Text = tmpStr
    End Sub

    ''' <summary>
    ''' Set by NewAmpPinCode_TextChanged for digit, lowercase and uppercase respectively, and read
    ''' by ok_Click.
    ''' </summary>
    Private PVT_PINCodeNum As Boolean = False
    Private PVT_PINCodeLit As Boolean = False
    Private PVT_PINCodeBig As Boolean = False

    Private Sub NewAmpPinCode_TextChanged(sender As Object, e As EventArgs) Handles NewPINCode.TextChanged
        Dim tmpStr As String = ""

        Dim Val As String = NewPINCode.Text
        Dim i As Integer
        ' Keeps only the leading run of ASCII digits and letters and drops everything from the
        ' first other character onward. The three flags are recomputed here from the current
        ' text and are also cleared by ok_Click.
        PVT_PINCodeNum = False
        PVT_PINCodeLit = False
        PVT_PINCodeBig = False
        For i = 0 To Val.Length - 1
            If Val(i) >= "0"c AndAlso Val(i) <= "9"c Then
                PVT_PINCodeNum = True
                tmpStr = tmpStr & Val(i)
            ElseIf Val(i) >= "a"c AndAlso Val(i) <= "z"c Then
                PVT_PINCodeLit = True
                tmpStr = tmpStr & Val(i)
            ElseIf Val(i) >= "A"c AndAlso Val(i) <= "Z"c Then
                PVT_PINCodeBig = True
                tmpStr = tmpStr & Val(i)
            Else
                ' One message is shown per edit that contains a disallowed character, and the rest
                ' of the text after it is discarded.
                MsgBox(rm.GetString("FrmPinCodeSetting_NewPINCode_Input_error").ToString)
                Exit For
            End If
        Next
        NewPINCode.Text = tmpStr
    End Sub

    ''' <summary>
    ''' Same filter as the new-PIN box but with no flags or message; ok_Click compares the result
    ''' with the new PIN.
    ''' </summary>
    Private Sub ConfirmAmpPinCode_TextChanged(sender As Object, e As EventArgs) Handles ConfirmPINCode.TextChanged
        Dim tmpStr As String = ""
        Dim Val As String = ConfirmPINCode.Text
        Dim i As Integer
        For i = 0 To Val.Length - 1
            If Val(i) >= "0"c AndAlso Val(i) <= "9"c Then
                tmpStr = tmpStr & Val(i)
            ElseIf Val(i) >= "a"c AndAlso Val(i) <= "z"c Then
                tmpStr = tmpStr & Val(i)
            ElseIf Val(i) >= "A"c AndAlso Val(i) <= "Z"c Then
                tmpStr = tmpStr & Val(i)
            Else
                Exit For
            End If
        Next
        ConfirmPINCode.Text = tmpStr
    End Sub

End Class
End Namespace
