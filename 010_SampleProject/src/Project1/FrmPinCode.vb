' Modal PIN entry dialog. Exec shows the form and returns whether an entered PIN was accepted.
' Load resets the result flag, and OK checks the typed text with ValidPinCode. On success OK sets
' the flag and closes; otherwise the dialog stays open for another try. Cancel closes without
' touching the flag, so Exec returns False.
#Region "Namespace"
Namespace Project1
#End Region
Partial Friend Class FrmPinCode
    Inherits System.Windows.Forms.Form
#Region "Variables"
    ''' <summary>
    ''' Result read by Exec after the dialog closes; only a successful OK sets it to True.
    ''' </summary>
    Private PVT_PinCode_Correct As Boolean = False
#End Region
#Region "Method"
    Public Function Exec() As Boolean
        ''**************************************************************************
        ''*
        ''* Function   Exec
        ''*
        ''**************************************************************************

        ShowDialog()
        ' ShowDialog blocks until Close runs, so this reads the flag's final value for this
        ' showing.
        Exec = PVT_PinCode_Correct

    End Function
#End Region
#Region "Handles"
#Region "FRM"
    Private Sub FrmPinCode_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ''**************************************************************************
        ''*
        ''* Load_Form   
        ''*
        ''**************************************************************************

        Icon = GLB15.rm.GetObject("IcoPANATERM")

        Font = AppFonts.MiddleFont(False)

        ' Reset on every load so a reused form does not report an earlier success.
        PVT_PinCode_Correct = False

        AmpPINCode.Tag = com.GLB_AmpPinCode


        Me.Activate()

    End Sub
#End Region
#Region "CMD"
#Region "CMD_CMDOK"
    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
        ''**************************************************************************
        ''*
        ''* Button_CMDOK
        ''*
        ''**************************************************************************
        Dim Consistent As Boolean = False
        ' Any exception from validation counts as a failed attempt and keeps the dialog open.
        Try
            If ValidPinCode(AmpPINCode.Text) Then
                PVT_PinCode_Correct = True
                Consistent = True
            Else
                MsgBox(GLB15.rm.GetString("FrmPinCode_FrmPinCode_PinCode_Error").ToString)
            End If
        Catch ex As Exception
            Consistent = False
        Finally
            ' A failed or faulted attempt leaves the form open and enabled; only success closes it
            ' and returns control to Exec.
            If Not Consistent Then
                Enabled = True
            Else
                Close()
            End If
        End Try
    End Sub
#End Region
#Region "CMD_CMDCancel"
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        ''**************************************************************************
        ''*
        ''* Button_CMDCancel
        ''*
        ''**************************************************************************
        Close()
    End Sub
#End Region
#End Region
#End Region
End Class
End Namespace
