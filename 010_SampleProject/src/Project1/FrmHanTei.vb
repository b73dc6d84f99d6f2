' Modal dialog that searches serial ports and baud rates for a responding device, then opens the
' one it finds. Exec stores the requested port and rate and shows the form. Its Shown handler runs
' KiSyuHanTei, which tries ports through ChkBaud, which tries rates through HanTei. HanTei sets rc
' to -1 on success, and after the dialog closes Exec reads rc to either publish or clear GLB_Port
' and GLB_Baud.
Option Explicit On

Namespace Project1
Friend Class FrmHanTei
    Inherits System.Windows.Forms.Form

    Private Port As UShort '型未検定
    Private rc As Short '型未検定
    Private Baud As Integer '型未検定
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click

        ' Disabling the button is the cancel signal: HanTei checks CmdCancel.Enabled after
        ' DoEvents and returns False without probing, so the rest of the search ends quickly.
        CmdCancel.Enabled = False
    End Sub

    Public Sub Exec(ByRef P As UShort, ByRef B As Integer) '型未検定

        Glb0.GLB_OK = 0

        Port = P
        Baud = B
        rc = 0

        COM_Close()
        ShowDialog()

        ' Not on a Short is bitwise, so this is False only when rc is -1, the value HanTei sets on
        ' success; any other rc counts as failure.
        If Not rc Then
            rc = MsgBox(rm.GetString("FrmHanTei_FrmHanTei_Exec_CantCommunication").ToString(), MsgBoxStyle.OkOnly, rm.GetString("FrmHanTei_FrmHanTei_Exec_Test").ToString())
            COM_Close()
            P = 0
            B = 0
            GLB_Port = 0
            GLB_Baud = 0
        Else
            If GLB_CommType = Glb0.EnumCommType.use232 Then
                ' Only RS-232 connections ask the user to confirm; declining clears the port and
                ' rate the same way a failure does.
                If Not UTY_Sure(Replace(rm.GetString("FrmHanTei_FrmHanTei_Exec_connect").ToString(), "%PORT%", CStr(Port)), "よろしいですか？") Then '型未検定
                    P = 0
                    B = 0
                    GLB_Port = 0
                    GLB_Baud = 0
                    GoTo ExecEnd
                End If
            End If

            P = Port
            B = Baud
            Void = COM_Open(Port, Baud, True) '型未検定
            GLB_Port = Port
            GLB_Baud = Baud
            Panaterm.UpdCaption()
            Glb0.GLB_OK = -1
        End If

ExecEnd:
        Dispose()
    End Sub

    ''' <summary>
    ''' Runs on Shown, so the search starts once the form is visible; Close then ends ShowDialog and
    ''' returns control to Exec.
    ''' </summary>
    Private Sub FrmHanTei_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Shown
        Call KiSyuHanTei()
        Me.Close()
    End Sub

    Private Sub FrmHanTei_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        If Panaterm.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
            Me.Left = CInt(Panaterm.Left + (Panaterm.Width - Me.Width) / 2) '①
            Me.Top = CInt(Panaterm.Top + (Panaterm.Height - Me.Height) / 2) '①
        End If

        Me.Icon = CType(GLB15.rm.GetObject("IcoPANATERM"), System.Drawing.Icon)

        Me.Font = AppFonts.MiddleFont(False)

        CmdCancel.Enabled = True

        Me.Activate()

    End Sub

    Private Function HanTei(ByRef P As Short, ByRef B As Integer) As Boolean '型未検定

        Dim rval As Boolean

        rval = False
        System.Windows.Forms.Application.DoEvents()
        If CmdCancel.Enabled Then

            LblPort.Text = "COM" & CStr(P) & "  " & CStr(B) & GLB15.rm.GetString("FrmHantei_FrmHantei_LblPort_Unit").ToString()
            ' Refresh paints the new label before the probe runs.
            Me.Refresh()

            COM_Close()
            Me.rc = COM_OpenRaw(P, B)
            ' rc is overwritten at each step and becomes -1 only when the open, the driver access
            ' and COM_Err(128) all succeed.
            If rc Then

                Me.rc = COM_DriverAccess(0, 0, 0, 0, 1, -1, 0, 0)
                COM_Close()
                If rc Then
                    If COM_Err(128) = 0 Then '型未検定
                        rval = True
                        Me.rc = -1
                    End If
                End If
            End If

        End If
        HanTei = rval
    End Function

    Private Function ChkBaud(ByVal P As Short, ByVal B As Integer) As Boolean '型未検定

        Dim Ssp As Integer
        Dim i As Integer
        Dim sp As Integer
        Dim rval As Boolean

        FrmLog.log(Replace(Replace(rm.GetString("FrmHanTei_FrmHanTei_ChkBaud_Port").ToString(), "%PORT%", CStr(P)), "%RATE%", CStr(B)), 16)
        rval = False
        Ssp = 0
        ' Ssp is the requested rate's index, or 0 if it is not listed; the search starts there and
        ' wraps around, so with speeds 9600, 19200, 38400 and B = 19200 the order is 19200, 38400,
        ' 9600.
        sp = GLB_ComSpeedCnt - 1
        For i = 0 To sp
            If B = GLB_ComSpeed(i) Then Ssp = i
        Next
        For i = Ssp To sp
            If HanTei(P, GLB_ComSpeed(i)) Then
                Me.Baud = GLB_ComSpeed(i)
                rval = True
                GoTo ComChk
            End If
        Next

        For i = 0 To sp
            If i = Ssp Then Exit For
            If HanTei(P, GLB_ComSpeed(i)) Then
                Me.Baud = GLB_ComSpeed(i)
                rval = True
                Exit For
            End If
        Next

ComChk:
        ChkBaud = rval
    End Function

    Private Sub KiSyuHanTei()

        Dim j As Short
        Dim TmpStr As String

        ' A nonzero Port limits the search to that port; ChkBaud has already replaced Me.Baud with
        ' the working rate before it is saved.
        If Me.Port Then
            If ChkBaud(CShort(Me.Port), Me.Baud) Then Void = FIL_SaveJuncture(Me.Port, Me.Baud)
        Else
            TmpStr = "XXXX"
            ' A saved juncture supplies the port (entry 0) and starting rate (entry 2) to try
            ' first, then each other port; without one, every port from 1 is scanned.
            If FIL_LoadJuncture(TmpStr) Then
                Me.Port = CShort(GLB_ComJuncture(0))
                Me.Baud = CInt(GLB_ComJuncture(2))
                If ChkBaud(CShort(Me.Port), Me.Baud) Then Void = FIL_SaveJuncture(Me.Port, Me.Baud) : Exit Sub
                For j = 1 To GLB_MaxPort
                    If j <> CShort(Me.Port) Then If ChkBaud(j, Me.Baud) Then Me.Port = CUShort(j) : Void = FIL_SaveJuncture(Me.Port, Me.Baud) : Exit Sub
                Next
            Else
                For j = 1 To GLB_MaxPort
                    If ChkBaud(j, Me.Baud) Then Me.Port = CUShort(j) : Void = FIL_SaveJuncture(Me.Port, Me.Baud) : Exit Sub
                Next
            End If
        End If

    End Sub

    Public Sub ConnectError()

        ' Closing ends ShowDialog, so Exec continues with whatever rc the probes left.
        If Me.Visible = True Then
            Me.Close()
        End If

    End Sub
End Class
End Namespace
