' Lets the user load a parameter file, either through a file dialog or by dropping one file on the
' form, shows the file's comment lines, and then writes one user parameter (group 18, number 9)
' from that file to the connected device. Both read paths go through ReadParameter, whose result
' decides whether Execute is enabled. The global CPU version and motor model data are saved before
' each read and put back afterwards. BtnExecute_Click compares the file value with the value read
' back from the device and writes only when they differ, while the shared com.ComResume flag
' decides whether the buttons are re-enabled when each handler finishes.
Namespace Project1
Public Class FrmMppeCopy

    ''' <summary>
    ''' Makes the form an MDI child of the main terminal form, which must be set up before the form
    ''' is shown.
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.MdiParent = Panaterm
        ' The form is hosted in Welvarex as an MDI child, so the parent is shown first.
        Panaterm.Show()
    End Sub
#Region "フォーム初期化"
    ''' <summary>
    ''' The parent's toolbar is disabled while the form sets itself up and is enabled again at the
    ''' end of this handler, and the form is pinned to the top-left corner of the MDI area.
    ''' </summary>
    Private Sub FrmMppeCopy_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Panaterm.ToolStrip1.Enabled = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Icon = GLB15.rm.GetObject("IcoWELVAREX")
        '---------------------------------------------------------------
        ' ヘルプ表示指定
        '---------------------------------------------------------------
        Dim helpfileName As String = "help\" & GLB15.rm.GetString("defFileLanguage") & "MppeCopy.pdf"
        ' The help file name is the language prefix from the resources followed by MppeCopy.pdf
        ' under help\, resolved against the application folder.
        Dim helpfilePath As String = UTY.UTY_AppFullPath(helpfileName)
        If (System.IO.File.Exists(helpfilePath)) Then
            HelpProvider1.HelpNamespace = helpfilePath
            HelpProvider1.SetShowHelp(Me, True)
        Else
            ' When the PDF is missing, the help namespace is cleared and help is turned off, so F1
            ' on this form does nothing.
            HelpProvider1.HelpNamespace = ""
            HelpProvider1.SetShowHelp(Me, False)
        End If
        '
        BtnExecute.Enabled = False          ' 実行ボタン使用不能
        Me.Focus()
        Panaterm.ToolStrip1.Enabled = True

    End Sub
#End Region
#Region " フォームへのドラッグアンドドロップ処理 "

    '=========================================================================================
    ' 機能：画面へのドラッグ開始時に呼ばれる
    '     ：画面上にオブジェクトがドラッグされた時に、そのオブジェクトがどうなるか制御する。
    ' 引数：sender   = イベント発生源
    '     ：e        = イベントデータ
    ' 戻値：なし
    '=========================================================================================
    Private Sub FrmMppeCopy_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' ドラッグ中のデータ形式の取得
        If e.Data.GetDataPresent(DataFormats.FileDrop) AndAlso e.Data.GetData(DataFormats.FileDrop).Length = 1 Then
            ' ドラッグカーソル設定
            e.Effect = DragDropEffects.All
        Else
            ' ドラッグカーソル設定
            e.Effect = DragDropEffects.None

        End If

    End Sub

    '=========================================================================================
    ' 機能：フォームにドロップ処理
    ' 引数：sender   = イベント発生源
    '     ：e        = イベントデータ
    ' 戻値：なし
    '=========================================================================================
    Private Sub FrmMppeCopy_DragDrop(ByVal sender As Object, _
                                ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop

        Dim dragFilePath As String
        Dim fileNames As String()
        ' ret stays False unless a read succeeds, and the Finally block uses it as the enabled
        ' state of the Execute button.
        Dim ret As Boolean = False
        Activate()                              ' 呼び出し元にフォーカスを移す
        '-----------------------------------------------------------------
        ' 使用するファイル名を取得する(ドラッグ＆ドロップ)
        '-----------------------------------------------------------------
        fileNames = CType(e.Data.GetData("FileDrop", False), String())

        '-----------------------------------------------------------------
        ' CPUバージョン情報の待避
        '-----------------------------------------------------------------
        Dim tmpGLB_CpuVer() As Glb0.VerType = DirectCast(GLB_CpuVer.Clone, Glb0.VerType())
        ' Loading a file can overwrite these globals, so copies are kept here and the Finally
        ' block restores them on every exit path, including Exit Sub and exceptions.
        Dim tmpGLB_CpuVerExt() As Glb0.VerTypeExt = DirectCast(GLB_CpuVerExt.Clone, Glb0.VerTypeExt())
        Dim tmpGLB_MotModel As Glb0.MotType = GLB_MotModel.Clone
        Try
            BtnRead.Enabled = False
            BtnExecute.Enabled = False
            '
            dragFilePath = fileNames(0)
            ' Reset before the read so the Finally block can tell whether a communication resume
            ' happened during it.
            com.ComResume = False
            '
            ' 拡張子がパラメータファイル(*.prm5)と一致しない場合
            '
            If dragFilePath.Substring(dragFilePath.Length - 5) <> ".prm5" Then
                ' The check compares the last five characters, so "a.prm" is rejected because its
                ' tail is "a.prm" and not ".prm5". Exit Sub still runs Finally, which leaves
                ' Execute disabled because ret is False.
                MsgBox(GLB15.rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different"), MsgBoxStyle.OkOnly, GLB15.rm.GetString("ReadError"))
                Exit Sub
            End If
            '-----------------------------------------------------------------
            ' シリーズチェック (TS-A213 , TS-A212の読み込み禁止)
            '-----------------------------------------------------------------
            If fil_SerieseCheck(dragFilePath) Then
                ' A file that fails the series check is never read, and ret stays False.
                ret = Me.ReadParameter(dragFilePath)
            End If
        Catch ex As Exception
            ret = False
            ' Any exception during the read ends up here with a failure status, and Finally still
            ' restores the globals.
            working(GLB15.rm.GetString("ReadingFailed"), False)
            Exit Sub
        Finally
            '-----------------------------------------------------------------
            ' CPUバージョン情報の戻し
            '-----------------------------------------------------------------
            GLB_CpuVer = DirectCast(tmpGLB_CpuVer.Clone, Glb0.VerType())
            GLB_CpuVerExt = DirectCast(tmpGLB_CpuVerExt.Clone, Glb0.VerTypeExt())
            GLB_MotModel = tmpGLB_MotModel.Clone
            ' Buttons are re-enabled only when no resume occurred; otherwise both stay disabled.
            If com.ComResume = False Then
                BtnRead.Enabled = True
                BtnExecute.Enabled = ret
            End If
        End Try

    End Sub
#End Region

#Region "PARAMETER READ処理"
    '==========================================================================================
    '   機能    :   Read処理
    '   備考    :   イベント処理から呼ばれる
    '   変更履歴    :   v4.8.17 (2019/04/16)
    '==========================================================================================
    Private Sub BtnRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRead.Click
        ' Same save, read and restore pattern as the drag-and-drop handler, but the file is chosen
        ' in the FrmPrmSel dialog.
        Dim FName As String
        Dim ret As Boolean = False

        '-----------------------------------------------------------------
        ' CPUバージョン情報の待避
        '-----------------------------------------------------------------
        Dim tmpGLB_CpuVer() As Glb0.VerType = DirectCast(GLB_CpuVer.Clone, Glb0.VerType())
        Dim tmpGLB_CpuVerExt() As Glb0.VerTypeExt = DirectCast(GLB_CpuVerExt.Clone, Glb0.VerTypeExt())
        Dim tmpGLB_MotModel As Glb0.MotType = GLB_MotModel.Clone
        Try

            BtnRead.Enabled = False
            BtnExecute.Enabled = False
            '
            Dim Dlg As New FrmPrmSel
            com.ComResume = False
            ' An empty name from the dialog is treated as a cancel, and no read happens.
            FName = Dlg.Exec("prm", "prm", "パラメータファイル", Glb0.PrmSelDefault.MyDocu)

            Dlg.Dispose()

            ' A communication resume during the dialog skips the read, and Finally then leaves the
            ' buttons disabled.
            If (com.ComResume = False) Then
                If (FName <> "") Then
                    ret = ReadParameter(FName)
                End If
            End If

        Catch ex As Exception
            ret = False
            working(GLB15.rm.GetString("ReadingFailed"), False)
            Exit Sub
        Finally
            '-----------------------------------------------------------------
            ' CPUバージョン情報の戻し
            '-----------------------------------------------------------------
            GLB_CpuVer = DirectCast(tmpGLB_CpuVer.Clone, Glb0.VerType())
            GLB_CpuVerExt = DirectCast(tmpGLB_CpuVerExt.Clone, Glb0.VerTypeExt())
            GLB_MotModel = tmpGLB_MotModel.Clone
            If com.ComResume = False Then
                BtnRead.Enabled = True
                BtnExecute.Enabled = ret
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the file loads and GLB_user_use(18, 9) is True afterwards. On a
    ''' failed load both text boxes are cleared, and in the second failing case a message is shown.
    ''' </summary>
    Private Function ReadParameter(FName As String) As Boolean
        Dim rtn As Boolean
        Dim r As Boolean
        TbxFileName.Text = FName
        working(GLB15.rm.GetString("FileLoading"), True)
        r = PMT_Load_Para(FName, GLB_Model, True, False)
        '
        If (r = True) Then
            ' r is reused here: after a successful load it now holds GLB_user_use(18, 9), which
            ' decides whether the loaded file can be used for Execute.
            r = GLB_user_use(18, 9)
            PMT_SetUserUse(True)
            ' The loaded file is recorded as the parameter source before the check, so this is set
            ' even when the check below fails.
            PMT_SetStat(EnumParaSource.PSfile, "", FName)
            working(GLB15.rm.GetString("FileReadingCompleted"), False)
            If (r = False) Then
                TbxFileName.Text = ""
                TbxComment.Text = ""
                MsgBox(GLB15.rm.GetString("FrmMppeCopy_BtnRead_Click_NoParameter"))
                rtn = False
            Else
                'コメント取得
                Dim str As String
                str = GLB_Comment(0, 0)
                For i As Integer = 1 To 19
                    If (GLB_Comment(0, i) <> "") Then str = str & vbNewLine & GLB_Comment(0, i)
                Next
                TbxComment.Text = str
                rtn = True
            End If
        Else
            ' A failed load clears both text boxes so no stale file name is shown.
            working(GLB15.rm.GetString("ReadingFailed"), False)
            TbxFileName.Text = ""
            TbxComment.Text = ""
            rtn = False
        End If
        Return rtn

    End Function

#End Region

    Private Sub BtnExecute_Click(sender As System.Object, e As System.EventArgs) Handles BtnExecute.Click
        Dim ret As Boolean = False
        Dim tmp As Double
        Dim ch(0) As Glb0.Para

        Try
            BtnRead.Enabled = False
            BtnExecute.Enabled = False

            Dim Dlg As New FrmCaution
            com.ComResume = False

            ' Execute proceeds only when the caution dialog (mode 8) returns True. Otherwise
            ' nothing is sent and no message is shown.
            ret = Dlg.Exec(8)
            Dlg.Dispose()

            If ret Then
                ' A resume during the dialog aborts with a message that depends on the link type,
                ' and Finally keeps both buttons disabled.
                If (com.ComResume) Then
                    If (GLB_CommType = EnumCommType.usewifi) Then
                        MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
                    Else
                        MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
                    End If
                    Exit Sub
                End If

                ' &H12 is 18, the same group checked in ReadParameter and written through ch
                ' below. tmp keeps the file value before the device read overwrites it.
                tmp = GLB_user_data(&H12, 9)
                working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading"), True)
                MSDA_RecvOneSysPara(&H12, 9)
                ' When the device already holds the file value, nothing is written and ret stays
                ' True. For example, with file value 3 and device value 5, the 3 is put back,
                ' written, then read back.
                If GLB_user_data(&H12, 9) <> tmp Then
                    ' ユーザパラメータ 変更確認
                    GLB_user_data(&H12, 9) = tmp
                    working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting"), True)
                    ' The write is attempted only when msd_check succeeds; otherwise the attempt
                    ' is reported as a failure.
                    If msd_check(True, GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing")) Then
                        ch(0).assortment = 18
                        ch(0).no = 9
                        ' The single-element ch array limits the EEPROM write to parameter 18/9.
                        If msd_eeprom_Indv(ch) = True Then
                            working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading"), True)
                            MSDA_RecvOneSysPara(&H12, 9)
                            ' The value read back after the write is stored as the previous value
                            ' for the current axis, converted to Integer.
                            GLB_PrevUserData(CInt(GLB_axis_no), &H12, 9) = CInt(GLB_user_data(&H12, 9))
                            working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Change"), False)
                        Else
                            working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail"), False)
                            ret = False
                        End If
                    Else
                        working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail"), False)
                        ret = False
                    End If
                End If
                If (ret) Then
                    MsgBox(GLB15.rm.GetString("FrmMppeCopy_BtnExecute_Click_Finish_Msg"))
                Else
                    MsgBox(GLB15.rm.GetString("FrmMppeCopy_BtnExecute_Click_Error_Msg"))

                End If
            End If
        Catch ex As Exception
            Dim mes As String = GLB15.rm.GetString("FrmMppeCopy_BtnExecute_Click_Error_Msg")
            ' The exception text is added only for user levels above 1.
            If (Glb0.GLB_UserLevel > 1) Then
                mes = mes & vbCrLf & ex.Message
            End If
            MsgBox(mes)
        Finally
            If com.ComResume = False Then
                BtnRead.Enabled = True
                ' Unlike the read handlers, Execute is re-enabled whatever the outcome, as long as
                ' no resume occurred.
                BtnExecute.Enabled = True
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Closes this form when called.
    ''' </summary>
    Public Sub ConnectError()
        Me.Close()
    End Sub

#Region " Working "

    '=========================================================================================
    '   機能      : 動作中マウスカーソル、メニュー項目利用可/不可設定＆動作状況表示
    '   返り値    :
    '   備考      :
    '=========================================================================================
    Private Sub working(ByRef msg As String, ByRef SW As Boolean)
        ' An empty message leaves the parent's status text unchanged. SW selects the wait cursor
        ' (True) or the default cursor (False).
        If msg <> "" Then Panaterm.UpdStat(msg)
        If SW = True Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub

#End Region
#Region "ToolTip1"
    '++++++++++++++++++++++++++++++++++++++++++++++++++
    'メインメニュー使用不可の仮対面           ReKi_01
    '++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        Try
            ' The enabled member is read late-bound from the window the tooltip belongs to, so
            ' disabled controls show no tooltip. If that read throws, the exception is ignored and
            ' the tooltip appears.
            If CObj(e.AssociatedWindow).enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception
            'NOP
        End Try
    End Sub
#End Region

End Class
End Namespace
