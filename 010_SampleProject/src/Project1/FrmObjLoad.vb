' A modal dialog for choosing where object data is loaded from: the connected drive, the default
' object, or an ".obj5" file. Exec shows the dialog and returns LoadOk. CmdOk_Click runs OkDrv,
' OkDefault or OkFile depending on the checked option, and closes the dialog only if that loader
' succeeds. ComOk is shared state: each loader sets it True before talking to the drive, and
' ConnectError clears it, so a loader's later check of ComOk fails.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace Project1
Friend Class FrmObjLoad
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' The value Exec returns; it is set True only after the chosen loader reports success.
	''' </summary>
	Dim LoadOk As Boolean
    Private ComOk As Boolean


    ''' <summary>
    ''' The result is read before Dispose, because a form shown with ShowDialog is not disposed when
    ''' it closes.
    ''' </summary>
    Public Function Exec() As Boolean
        GLB_Obj_Status.Initialize()
        Me.Enabled = True

        LoadOk = False

        ShowDialog()

        Exec = LoadOk

        Dispose()

    End Function

    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click

        Dim ret As Boolean = False
        ' This is captured before the form is disabled, because a WinForms child reports Enabled
        ' as False while its parent form is disabled.
        Dim comEnable As Boolean = OptDrv.Enabled ' バックアップ

        Try

            Me.Enabled = False

            ' Clears columns 0 to 19 of row 4 in both comment tables before any load is tried.
            For i As Integer = 0 To 19
                GLB_Comment_Back(4, i) = ""
                GLB_Comment(4, i) = ""
            Next i
            '-----------------------------------------------------------
            If OptDrv.Checked Then
                ' Exit Sub leaves ret False, so Finally re-enables the form and the dialog stays
                ' open for another attempt.
                If Not OkDrv() Then Exit Sub
                LoadOk = True
            ElseIf OptDefault.Checked Then
                If Not OkDefault(comEnable) Then Exit Sub
                LoadOk = True
            ElseIf OptFil.Checked Then
                If Not OkFile(comEnable) Then Exit Sub
                LoadOk = True
            Else
                LoadOk = False
            End If

            ret = True
            Me.Enabled = True ' a disabled form ignores Close under Mono
            Me.Close()

        Catch ex As Exception
            LoadOk = False
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, rm.GetString("ReadError"))
        Finally
            If Not ret Then Me.Enabled = True
        End Try

    End Sub

    Private Function OkDrv() As Boolean
        OkDrv = False
        ComOk = True
        Dim _initComPhase As Integer = 0
        ' AndAlso stops at the first failed receive; ComOk is tested last so that a ConnectError
        ' raised during the receives still fails the load.
        If MSD_RecvGPPara() AndAlso MSDA_RecvRTEXCmdData(_initComPhase) AndAlso ComOk Then
            OkDrv = True
            FrmObjectMonitor.SetObjectStatus(ObjSet.toAmp, "")
            FrmObjectMonitor.initComPhase = _initComPhase
        End If
    End Function

    ''' <summary>
    ''' デフォルトオブジェクト読込
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function OkDefault(ByVal OptDrv_Enabled As Boolean) As Boolean

        Dim ret As Boolean = False

        ComOk = True
        ' These are snapshots of the version and model globals, restored below unless the default
        ' load should keep its own values.
        Dim verBak() As VerType = GLB_CpuVer.Clone()
        Dim verExtBak() As VerTypeExt = GLB_CpuVerExt.Clone()
        Dim mtBak As MotType = GLB_MotModel.Clone()

        'フラグ初期化
        Dim _initComPhase As Integer = 0
        ' This parses as Not enabled OrElse ((recv And recv) AndAlso ComOk). With the drive option
        ' disabled no communication happens; otherwise "And" runs both receives even if the first
        ' fails.
        If Not OptDrv_Enabled OrElse (MSD_RecvGPPara() And MSDA_RecvRTEXCmdData(_initComPhase)) AndAlso ComOk Then

            'バージョン初期化
            For i As Integer = 0 To 2
                GLB_CpuVer(i).Initialize()
            Next

            'バージョン初期化(拡張用)
            For i As Integer = 0 To GLB_CpuVerExtCount
                GLB_CpuVerExt(i).Initialize()
            Next

            'ヴァージョン初期化
            GLB_MotModel.Initialize()

            If DefFil.FIL_ReadDefaultObj("FrmObjLoad") = True Then
                ret = True

                If OptDrv_Enabled Then
                    FrmObjectMonitor.initComPhase = _initComPhase
                End If
            End If

            ' Only a successful load with the drive option disabled keeps the values left by the
            ' default read; a failure or a drive-backed load restores the snapshot.
            If OptDrv_Enabled Or ret = False Then
                GLB_CpuVer = verBak.Clone
                GLB_CpuVerExt = verExtBak.Clone
                GLB_MotModel = mtBak.Clone()
            End If
        End If

        Return ret

    End Function

    Private Function OkFile(ByVal OptDrv_Enabled As Boolean) As Boolean

        Dim ret As Boolean = False

        ComOk = True
        Dim verBak() As VerType = GLB_CpuVer.Clone()
        Dim verExtBak() As VerTypeExt = GLB_CpuVerExt.Clone()
        Dim mtBak As MotType = GLB_MotModel.Clone()

        Try
            Dim Fil As String = ""
            Dim _initComPhase As Integer = 0
            ' It is cleared before the file dialog so that a resume flagged while choosing the
            ' file aborts the load.
            ComResume = False

            Fil = FIL_SelectFile("obj", "read", F_FILTER_OBJ)

            ' An empty name means no file was chosen, so ret stays False.
            If Fil = "" Then Exit Try

            If ComResume Then
                If GLB_CommType = EnumCommType.usewifi Then
                    MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(rm.GetString("CommunicationResumeError"))
                End If
                Exit Try
            End If


            ' GetExtension includes the dot and the comparison is case-sensitive, so "a.OBJ5" is
            ' rejected.
            If System.IO.Path.GetExtension(Fil) <> ".obj5" Then
                MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different"), MsgBoxStyle.OkOnly, rm.GetString("ReadError"))
                Exit Try
            End If

            If OptDrv_Enabled Then
                If Not (MSD_RecvGPPara() And MSDA_RecvRTEXCmdData(_initComPhase)) OrElse Not ComOk Then
                    Exit Try
                End If
            End If

            'バージョン初期化
            For i As Integer = 0 To 2
                GLB_CpuVer(i).Initialize()
            Next

            'バージョン初期化(拡張用)
            For i As Integer = 0 To GLB_CpuVerExtCount
                GLB_CpuVerExt(i).Initialize()
            Next

            GLB_MotModel.Initialize()
            If DefFil.Fil_SerieseCheck(Fil) = False Then Exit Try

            If CsvFil.FIL_CSVLoadName(Fil, False, False, 4) Then
                ' For "C:\x\a.obj5" the name shown is "a.obj5". With no backslash, LastIndexOf
                ' gives -1 and the whole string is kept.
                FrmObjectMonitor.SetObjectStatus(ObjSet.toFile, Fil.Substring(Fil.LastIndexOf("\") + 1))
                ret = True

                If OptDrv_Enabled Then
                    FrmObjectMonitor.initComPhase = _initComPhase
                End If
            Else
                MsgBox(rm.GetString("ReadingFailed").ToString(), MsgBoxStyle.OkOnly, rm.GetString("ReadError"))
            End If
        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.OkOnly, rm.GetString("ReadError"))
        Finally
            ' Runs on every exit path, including caught exceptions.
            If OptDrv_Enabled Or ret = False Then
                GLB_CpuVer = verBak.Clone()
                GLB_CpuVerExt = verExtBak.Clone()
                GLB_MotModel = mtBak.Clone()
            End If
        End Try

        Return ret
    End Function

    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click

        LoadOk = False

        Me.Close()

    End Sub

    Private Sub FrmObjLoad_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        DspObjLoad = False

    End Sub

    Private Sub FrmObjLoad_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        If Panaterm.WindowState <> FormWindowState.Minimized Then
            ' This centres the dialog on Panaterm. For example, Left 100, Width 800 and a dialog
            ' width of 400 give 100 + 200 = 300.
            Me.Left = System.Convert.ToInt32(Panaterm.Left + (Panaterm.Width - Me.Width) / 2)
            Me.Top = System.Convert.ToInt32(Panaterm.Top + (Panaterm.Height - Me.Height) / 2)
        End If


        'フォームにアイコンをセット
        Me.Icon = rm.GetObject("IcoWELVAREX")

        '''''''''''''''''''''''''''''''''''''''''''
        ''    フォント
        Me.Font = AppFonts.MiddleFont(False)

        ' Cleared again in FormClosed, so it is True only while this dialog is loaded.
        DspObjLoad = True

        'PTMがONでない場合の施策
        Call SetEnabled()

        Me.Activate()

    End Sub

    '**********************************************************************
    '   機能      :PTM未接続時は上位計算機からのロードのみ可とする
    '   入力      :なし
    '*********************************************************************
    Private Sub SetEnabled()
	
        ' If PTM is zero, the drive option is disabled and the file option is preselected.
        If PTM <> 0 Then
            OptDrv.Enabled = True
            OptDrv.Checked = True
        Else
            OptDrv.Enabled = False
            OptFil.Checked = True
        End If
        CmdOk.Focus()
    End Sub

    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        Try
            ' Tooltips for disabled controls are suppressed; a failed cast is swallowed and the
            ' tooltip shows normally.
            If CType(e.AssociatedWindow, System.Windows.Forms.Control).Enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Clearing ComOk makes any loader still running fail its ComOk check, and the cancel path sets
    ''' LoadOk False and closes the dialog.
    ''' </summary>
    Public Sub ConnectError()
        ComOk = False
        CmdCancel_Click(Me.CmdCancel, Nothing)
    End Sub

End Class
End Namespace
