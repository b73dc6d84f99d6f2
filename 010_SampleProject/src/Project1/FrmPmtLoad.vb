' Shows a modal dialog where the user picks where parameters are loaded from: the connected
' driver, the default master data, or a parameter file. Exec resets the result flag, shows the
' dialog and returns whether a load finished, while CmdOk_Click sends the work to OkDrv, OkDefault
' or OkFile according to the checked option. OkDefault and OkFile take cloned snapshots of the
' version and model data in Glb0 before clearing it, and put clones of those snapshots back when
' the load fails, throws, or runs with the driver option enabled. SetEnabled, called on Load,
' picks the starting option from PTM and GLB_Port, and the option handlers keep the two receive
' checkboxes in step. DspPmtLoad is True from Load until the form closes.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace Project1
Friend Class FrmPmtLoad
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Becomes True only after the checked option's load succeeds, and Exec hands it back once the
	''' dialog has closed.
	''' </summary>
	Private LoadOk As Boolean
    ''' <summary>
    ''' The form is disposed after ShowDialog returns, so each instance supports one call to Exec.
    ''' </summary>
    Public Function Exec() As Boolean
        Me.Enabled = True
        ' Reset here so that closing the dialog any way other than a successful OK returns False.
        LoadOk = False
        Me.ShowDialog()
        Exec = LoadOk
        Me.Dispose()
    End Function

    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
        Dim b_ModalOk As Boolean = False
        ' This captured value is what OkDefault and OkFile later use to decide whether to read
        ' from the driver and whether to restore the saved globals.
        Dim drvEnabled As Boolean = Me.OptDrv.Enabled  ' Ok後にドライブ読込ボタンの有効化/無効化が変わるので避難しておく

        Try
            ' Disabling the form blocks repeated OK clicks while a load runs, and Finally
            ' re-enables it unless the close path was reached.
            Me.Enabled = False
            GLB_RangeOut = False
            GLB_RangeOut_LOCK = False

            Dim i As Integer
            ' Clears entries 0 through 19 of row 0 in both comment arrays before any source is
            ' loaded.
            For i = 0 To 19
                GLB_Comment_Back(0, i) = ""
                GLB_Comment(0, i) = ""
            Next i

            ' If the chosen load fails, Exit Sub leaves b_ModalOk False, so Finally re-enables the
            ' form and the dialog stays open for another attempt, with LoadOk still False.
            If Me.OptDrv.Checked Then
                If Not OkDrv() Then Exit Sub
                LoadOk = True
            End If
            If Me.OptDefault.Checked Then
                If Not OkDefault(drvEnabled) Then Exit Sub
                LoadOk = True
            End If
            If Me.OptFil.Checked Then
                If Not OkFile(drvEnabled) Then Exit Sub ' Ok終了分岐
                LoadOk = True
            End If

            b_ModalOk = True

            Me.Enabled = True ' a disabled form ignores Close under Mono
            Me.Close()
        Catch ex As Exception
            LoadOk = False
        Finally
            If b_ModalOk = False Then
                Me.Enabled = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reads parameters from the driver and, if that read fails, returns False before the user-use
    ''' flag or the load status is changed.
    ''' </summary>
    Private Function OkDrv() As Boolean
        OkDrv = False
        If MSD_RecvPara(True) = False Then Exit Function
        PMT_SetUserUse(True)
        PMT_SetStat(EnumParaSource.psdriver, "", "")
        GLB_RangeOut = False
        OkDrv = True
    End Function

    Private Function OkDefault(ByVal OptDrv_Enabled As Boolean) As Boolean
        OkDefault = False
        ' 2018.06.05 LeftStation設定配列・構造体クローン化 ここから
        Dim GLB_CpuVer = DirectCast(Glb0.GLB_CpuVer.Clone(), VerType())
        Dim GLB_CpuVerExt = DirectCast(Glb0.GLB_CpuVerExt.Clone(), VerTypeExt())
        Dim GLB_MotModel = Glb0.GLB_MotModel.Clone()
        ' 2018.06.05 LeftStation設定配列・構造体クローン化 ここまで
        Try
            Dim IsCommNotUse As Boolean
            Dim b_RsltSt As Boolean


            For i As Integer = 0 To 2        'FFT DBバージョン取得
                Glb0.GLB_CpuVer(i).Initialize()
            Next
            ' The upper bound is inclusive, so GLB_CpuVerExtCount + 1 entries are cleared.
            For i As Integer = 0 To Glb0.GLB_CpuVerExtCount     '空でないことが条件   FFTトレース軸情報追加
                Glb0.GLB_CpuVerExt(i).Initialize()
            Next
            Glb0.GLB_MotModel.Initialize()

            GLB_RangeOut = False

            Dim ComType As Boolean
            ' With the driver enabled, ComType is False and IsCommNotUse is True; otherwise
            ' ComType is True and IsCommNotUse is False only when GLB_CommType is notuse.
            If OptDrv_Enabled Then
                If MSD_RecvPara(False) = False Then
                    Glb0.GLB_CpuVer = DirectCast(GLB_CpuVer.Clone(), VerType())
                    Glb0.GLB_CpuVerExt = DirectCast(GLB_CpuVerExt.Clone(), VerTypeExt())
                    Glb0.GLB_MotModel = GLB_MotModel.Clone()
                    Exit Function
                End If
                ComType = False
                IsCommNotUse = True
            Else
                ComType = True
                If GLB_CommType = EnumCommType.notuse Then
                    IsCommNotUse = False
                Else
                    IsCommNotUse = True
                End If
            End If

            b_RsltSt = CSV_GetMasterData(ComType, True, 0, ComType, IsCommNotUse)

            ' Even after a successful read, the previous version and model data is put back
            ' whenever the driver option was enabled.
            If OptDrv_Enabled OrElse b_RsltSt = False Then
                ' 2018.06.05 LeftStation設定配列・構造体クローン化 ここから
                Glb0.GLB_CpuVer = DirectCast(GLB_CpuVer.Clone(), VerType())
                Glb0.GLB_CpuVerExt = DirectCast(GLB_CpuVerExt.Clone(), VerTypeExt())
                Glb0.GLB_MotModel = GLB_MotModel.Clone()
                ' 2018.06.05 LeftStation設定配列・構造体クローン化 ここまで
                GLB_RangeOut = False
            End If

            If b_RsltSt = False Then
                MsgBox(rm.GetString(("pmt_pmt_PMT_LoadDefaultPara_Nofile").ToString), MsgBoxStyle.OkOnly, rm.GetString(("ReadError").ToString))
                Exit Function
            End If

            PMT_SetUserUse(OptDrv_Enabled)
            PMT_SetStat(EnumParaSource.PSdefault, "", "")

            ' The frame-type check runs only when PTM is zero, the same condition under which
            ' SetEnabled disables the driver option.
            If PTM = 0.0# Then                  'FFT標準化対応 フレームタイプの対応チェック
                Call DefFil.ChkMatchFrameType(GLB_KiSyuMei2, MatchFrameCtrl.Alarm)
            End If

            OkDefault = True
        Catch ex As Exception
            Glb0.GLB_CpuVer = DirectCast(GLB_CpuVer.Clone(), VerType())
            Glb0.GLB_CpuVerExt = DirectCast(GLB_CpuVerExt.Clone(), VerTypeExt())
            Glb0.GLB_MotModel = GLB_MotModel.Clone()
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, rm.GetString(("ReadError").ToString))
        End Try
    End Function

    Private Function OkFile(ByVal OptDrv_Enabled As Boolean) As Boolean
        OkFile = False
        ' Uses the same snapshot-and-restore pattern as OkDefault.
        Dim GLB_CpuVer = DirectCast(Glb0.GLB_CpuVer.Clone(), VerType())
        Dim GLB_CpuVerExt = DirectCast(Glb0.GLB_CpuVerExt.Clone(), VerTypeExt())
        Dim GLB_MotModel = Glb0.GLB_MotModel.Clone()
        Try
            Dim SelFile As String
            Dim b_RsltSt As Boolean
            Dim obj As New FrmPrmSel
            SelFile = obj.Exec("prm", "prm", "パラメータファイル", PrmSelDefault.MyDocu)
            obj.Dispose()
            ' An empty path is treated as a cancelled selection: the globals are restored and the
            ' function returns False without a message.
            If SelFile = "" Then
                Glb0.GLB_CpuVer = DirectCast(GLB_CpuVer.Clone(), VerType())
                Glb0.GLB_CpuVerExt = DirectCast(GLB_CpuVerExt.Clone(), VerTypeExt())
                Glb0.GLB_MotModel = GLB_MotModel.Clone()

                Me.LoadOk = False
                Exit Function
            End If

            For i As Integer = 0 To 2        'FFT DBバージョン取得
                Glb0.GLB_CpuVer(i).Initialize()
            Next
            For i As Integer = 0 To Glb0.GLB_CpuVerExtCount     '空でないことが条件   FFTトレース軸情報追加
                Glb0.GLB_CpuVerExt(i).Initialize()
            Next
            Glb0.GLB_MotModel.Initialize()
            GLB_RangeOut = False

            ' The parameter file is loaded only if this first step, either the driver read or the
            ' master data read, succeeded.
            If OptDrv_Enabled = True Then
                b_RsltSt = MSD_RecvPara(False)
            Else
                b_RsltSt = CSV_GetMasterData(True, False, 0, True, False)
            End If

            'プログラムスコープ 2003/02/13
            If b_RsltSt Then b_RsltSt = PMT_Load_Para(SelFile, Glb0.GLB_Model, True, False)

            If OptDrv_Enabled OrElse b_RsltSt = False Then              ' 2018.06.14 TestAutoCommand([2] ﾊﾟﾗﾒｰﾀﾌｧｲﾙ操作) 対応
                ' 2018.06.05 LeftStation設定配列・構造体クローン化 ここから
                Glb0.GLB_CpuVer = DirectCast(GLB_CpuVer.Clone(), VerType())
                Glb0.GLB_CpuVerExt = DirectCast(GLB_CpuVerExt.Clone(), VerTypeExt())
                Glb0.GLB_MotModel = GLB_MotModel.Clone()
                ' 2018.06.05 LeftStation設定配列・構造体クローン化 ここまで
                GLB_RangeOut = False
            End If


            ' A failed load jumps past the status update, so the function returns False; the label
            ' sits inside the Try block, just before Catch.
            If b_RsltSt = False Then GoTo Exit_OkFile

            PMT_SetUserUse(OptDrv_Enabled)
            PMT_SetStat(EnumParaSource.PSfile, "", SelFile)

            OkFile = True
Exit_OkFile:
        Catch ex As Exception
            Glb0.GLB_CpuVer = DirectCast(GLB_CpuVer.Clone(), VerType())
            Glb0.GLB_CpuVerExt = DirectCast(GLB_CpuVerExt.Clone(), VerTypeExt())
            Glb0.GLB_MotModel = GLB_MotModel.Clone()
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, rm.GetString(("ReadError").ToString))
        End Try
    End Function

    ''' <summary>
    ''' Cancels the dialog, so Exec returns False.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.LoadOk = False
        Me.Close()
    End Sub

    Private Sub FrmPmtLoad_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        DspPmtLoad = False
    End Sub

    Private Sub FrmPmtLoad_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If Panaterm.WindowState <> FormWindowState.Minimized Then
            ' Centers the dialog over Panaterm unless Panaterm is minimized; the Double from the
            ' division is converted implicitly to an Integer coordinate.
            Me.Left = Panaterm.Left + (Panaterm.Width - Me.Width) / 2
            Me.Top = Panaterm.Top + (Panaterm.Height - Me.Height) / 2
        End If

        Me.Icon = CType(rm.GetObject(("IcoWELVAREX").ToString), System.Drawing.Icon)
        Me.Font = AppFonts.MiddleFont(False)

        DspPmtLoad = True

        Call SetEnabled()

        Me.Activate()
    End Sub

    Private Sub SetEnabled()
        ' The receive checkboxes can only be used when GLB_Port is nonzero.
        Me.ChkRecvByAxis.Enabled = (GLB_Port <> 0)
        Me.ChkRecvByPage.Enabled = (GLB_Port <> 0)

        ' A nonzero PTM makes the driver the default choice with both checkboxes checked;
        ' otherwise the driver option is disabled and file loading is selected.
        If PTM <> 0.0# Then
            Me.OptDrv.Enabled = True
            Me.OptDrv.Checked = True
            Me.ChkRecvByPage.CheckState = CheckState.Checked
            Me.ChkRecvByAxis.CheckState = CheckState.Checked
        Else
            Me.OptDrv.Enabled = False
            Me.OptFil.Checked = True
            Me.ChkRecvByPage.CheckState = CheckState.Unchecked
            Me.ChkRecvByAxis.CheckState = CheckState.Unchecked
        End If

        Me.CmdOk.Focus()
    End Sub

    Private Sub OptDefault_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptDefault.CheckedChanged
        ' The late-bound Checked call relies on Option Strict Off, and choosing default data
        ' always turns both receive checkboxes off.
        If eventSender.Checked Then
            ChkRecvByAxis.Enabled = False
            ChkRecvByPage.Enabled = False
            ChkRecvByPage.CheckState = CheckState.Unchecked
            ChkRecvByAxis.CheckState = CheckState.Unchecked
        End If
    End Sub

    Private Sub OptDrv_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptDrv.CheckedChanged
        If eventSender.Checked Then
            Dim defVal As Boolean
            defVal = (GLB_Port <> 0)
            ChkRecvByAxis.Enabled = defVal
            ChkRecvByPage.Enabled = defVal
            ' True is -1 in VB, so -1 And 1 gives 1, which is Checked; False gives 0, which is
            ' Unchecked.
            ChkRecvByPage.CheckState = defVal And 1
            ChkRecvByAxis.CheckState = defVal And 1
        End If
    End Sub

    Private Sub OptFil_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptFil.CheckedChanged
        If eventSender.Checked Then
            Dim defVal As Boolean
            defVal = (GLB_Port <> 0)
            ChkRecvByAxis.Enabled = False
            ChkRecvByPage.Enabled = False
            ChkRecvByPage.CheckState = CheckState.Unchecked
            ChkRecvByAxis.CheckState = CheckState.Unchecked
        End If
    End Sub

    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup

        Try
            ' The late-bound Enabled check cancels tooltips for disabled controls; if the check
            ' throws, the error is swallowed and the tooltip is shown.
            If CObj(e.AssociatedWindow).enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    'ｵｰﾄｾｯﾄｱｯﾌﾟ対応
    ''' <summary>
    ''' 接続失敗：終了に制御移行
    ''' </summary>
    Public Sub ConnectError()
        ' 強制終了
        Command1_Click(Command1, Nothing)
    End Sub
End Class
End Namespace
