' Modal dialog for choosing what to save: Exec shows it, the OK handler turns the checked radio
' button into a keyword, and Exec returns that keyword.
Option Strict Off
Option Explicit On
Namespace Project1
Friend Class FrmWavSav
    Inherits System.Windows.Forms.Form

    Private PVT_SaveItem As String
    Private PVT_Ver As String

    ''' <summary>
    ''' The constructor fills indexes 0 to 2 from the designer's buttons, and the OK handler reads
    ''' them by index.
    ''' </summary>
    Public OptSaveMode(2) As System.Windows.Forms.RadioButton
    Public Sub New()
        MyBase.New()

        InitializeComponent()
        OptSaveMode(0) = _OptSaveMode_0
        OptSaveMode(1) = _OptSaveMode_1
        OptSaveMode(2) = _OptSaveMode_2
        Me.Font = AppFonts.MiddleFont(False)
    End Sub

    Function Exec(ByRef Ver As String) As String

        ' Stays "cancel" on Cancel, or on OK with no radio button checked.
        PVT_SaveItem = "cancel"

        ' No shown handler changes PVT_Ver, so Ver always comes back as "ver3".
        PVT_Ver = "ver3"

        Me.ShowDialog()

        Exec = PVT_SaveItem

        Ver = PVT_Ver

        ' The form is disposed after the dialog closes, so each Exec call needs a new instance.
        Me.Dispose()

    End Function

    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        'キャンセル
        Me.Close()
    End Sub

    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
        'SAVE 実行

        If OptSaveMode(0).Checked Then
            PVT_SaveItem = "result"
        End If
        If OptSaveMode(1).Checked Then
            PVT_SaveItem = "condition"
        End If
        If OptSaveMode(2).Checked Then
            PVT_SaveItem = "parameter"

        End If

        '新規csv出力
        If ChkVer2.CheckState = System.Windows.Forms.CheckState.Checked Then
        Else

        End If
        Me.Close()
    End Sub
    Private Sub FrmWavSav_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = GLB15.rm.GetObject("IcoWELVAREX")

    End Sub

End Class
End Namespace
