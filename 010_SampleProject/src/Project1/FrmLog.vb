Namespace Project1
Friend Class FrmLog
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Bitmask of enabled log levels: bit P is set when ChkLogMode(P) is checked. It starts at 0,
    ''' so log discards every message until a box is checked.
    ''' </summary>
    Dim PVT_LogMode As Short
    Public ChkLogMode(4) As System.Windows.Forms.CheckBox

    Public Sub New()

        MyBase.New()

        InitializeComponent()

        ' The array index of each check box is the bit position it controls in PVT_LogMode.
        ChkLogMode(0) = _ChkLogMode_0
        ChkLogMode(1) = _ChkLogMode_1
        ChkLogMode(2) = _ChkLogMode_2
        ChkLogMode(3) = _ChkLogMode_3
        ChkLogMode(4) = _ChkLogMode_4

        Dim i As Integer
        For i = 0 To ChkLogMode.Length - 1
            ' All five boxes share one handler, which rebuilds the whole mask whenever any box
            ' changes.
            AddHandler ChkLogMode(i).CheckStateChanged, AddressOf ChkLogMode_CheckStateChanged
        Next
    End Sub

    '************************************************************************************************
    '*
    '*   Description : ÉçÉOÉåÉxÉã(4Å`0ÅÀ2^4Å`2^0)Çã§ÇêUÇÈìÆçÏÇÃÇ©ÇÆÇ§Ç©
    '*
    '*   Parameters  : S ... ÉçÉOÉåÉxÉã
    '*               : mode ... ÉRÉÅÉìÉg
    '*
    '*   Returns     : 
    '*
    '*   Note        : 
    '*
    '************************************************************************************************
    Sub log(ByRef S As String, Optional ByRef mode As Short = 1)

        ' While the form is hidden, the message is dropped completely, including the UTY_Log call
        ' below.
        If Me.Visible = False Then
            Exit Sub
        End If

        ' mode is matched as a bitmask. For example, mode 4 passes only if ChkLogMode(2) is
        ' checked, and the default 1 needs ChkLogMode(0).
        If (mode And PVT_LogMode) = 0 Then
            Exit Sub
        End If

        ' Text is appended only while the box holds fewer than 2000 characters, so one append can
        ' go past that limit. After that, messages reach only UTY_Log.
        If Len(TxtLog.Text) < 2000 Then
            TxtLog.Text = TxtLog.Text + S + vbCrLf
            TxtLog.Refresh()
        End If

        Call UTY_Log(S, 1)

    End Sub

    Private Sub ChkLogMode_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        ' The mask is rebuilt from zero, so unchecked boxes clear their bits. For example, boxes 0
        ' and 3 checked give 1 Or 8 = 9.
        PVT_LogMode = 0
        Dim P As Short
        For P = 0 To 4
            If ChkLogMode(P).CheckState = System.Windows.Forms.CheckState.Checked Then
                PVT_LogMode = PVT_LogMode Or 2 ^ P
            End If
        Next
    End Sub
    '************************************************************************************************
    '*
    '*   Description : ÉNÉääJ
    '*
    '*   Parameters  :
    '*
    '*   Returns     : 
    '*
    '*   Note        : 
    '*
    '************************************************************************************************
    Private Sub CmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClear.Click

        TxtLog.Text = ""

        '---- Log file clear ----------------------------------------------------------
        On Error Resume Next
        ' A log file that is missing or locked raises no error here.
        Kill(UTY_AppDataFullPath("Log.txt"))
        On Error GoTo 0
        '------------------------------------------------------------------------------

    End Sub


    Private Sub CmdEdt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdEdt.Click

        ' The path is wrapped in quotes so a folder with spaces opens as one argument.
        Shell("c:\windows\notepad.exe """ + UTY_AppDataFullPath("Log.txt") + """", 1)

    End Sub

    Private Sub FrmLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Form = Me
        Dim [type] = Form.GetType()
        Dim AutoScrolEnable As Boolean
        ' AutoScroll is only ever switched on here, never off.
        AutoScrolEnable = GLB15.AutoScrolEnable(Form.Name, [type])
        If AutoScrolEnable Then
            Form.AutoScroll = True
        End If
    End Sub
End Class
End Namespace
