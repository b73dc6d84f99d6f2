' Builds the parameter form on load and handles loading, saving and printing parameter files,
' EEPROM writes and the out-of-range warning. Load disables the form and the parent's close menu
' and toolbar, fills the grids and menus, and then starts TimDispDataSource; its tick refreshes
' the caption, level and range-out list and may start TimMsgParaNotSend to show messages.
' Drag-and-drop and the read menu follow the same steps: snapshot GLB_CpuVer, GLB_CpuVerExt and
' GLB_MotModel, reset them, read from the port or the master CSV, load the file with
' PMT_Load_Para, and restore or keep the snapshot. WarningDspRangeOut fills RangeOutParas, which
' the message timer later reads, and long operations run between EnabledSwitch(False) and
' EnabledSwitch(True).
Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.IO

Namespace Project1
Partial Friend Class FrmPara
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "
#End Region

    ''' <summary>
    ''' The form, the parent's close menu and its toolbar stay disabled from here until the end of
    ''' Load, so the user cannot act on a half-built screen; all three are enabled again only after
    ''' the grid is filled.
    ''' </summary>
    Private Sub FrmPara_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        Dim iniPath As String
        Dim Size As Size

        LoadFlg = True
        Me.Enabled = False
        Panaterm.MnuClose.Enabled = False
        Panaterm.ToolStrip1.Enabled = False

        ' The start position must be Manual, or WinForms ignores the Location set on the next
        ' line.
        Me.StartPosition = FormStartPosition.Manual
        Me.Location = New Point(0, 0)

        Me.Icon = GLB15.rm.GetObject("IcoWELVAREX")

        ' Each toolbar button takes a fixed index in ImageList1, and Read and Write share one
        ' image, so reordering the image list changes every button.
        Read.Image = ImageList1.Images(1)
        Write.Image = ImageList1.Images(1)
        Comment.Image = ImageList1.Images(10)
        Recv.Image = ImageList1.Images(5)
        Send.Image = ImageList1.Images(0)
        Sends.Image = ImageList1.Images(7)
        Print.Image = ImageList1.Images(4)
        tbExit.Image = ImageList1.Images(8)
        EEP.Image = ImageList1.Images(11)
        EEPs.Image = ImageList1.Images(6)
        ScreenCap.Image = ImageList1.Images(12)
        Parallel.Image = ImageList1.Images(13)
        Primal.Image = ImageList1.Images(14)
        InputBitValue.Image = ImageList1.Images(15)

        ' The language prefix from the resource is joined straight onto "Parameter.pdf" with no
        ' separator, inside the help folder next to the application.
        Dim HelpPath As String = "help\" & GLB15.rm.GetString("defFileLanguage").ToString & "Parameter.pdf"

        'ＦＭといたとき、ヘルプファイルがあるときはヘルプを有効にする
        Dim FullPath As String = UTY_AppFullPath(HelpPath)

        ' F1 help is switched on only when the PDF exists; otherwise the namespace is cleared so
        ' no help request points at a missing file.
        If File.Exists(FullPath) Then
            Me.HelpProvider1.HelpNamespace = FullPath
            Me.HelpProvider1.SetShowHelp(Me, True)
        Else
            Me.HelpProvider1.HelpNamespace = ""
            Me.HelpProvider1.SetShowHelp(Me, False)
        End If

        '最小サイズの設定
        iniPath = UTY_AppFullPath(strIniName)

        ' The minimum size comes from the Parameter section of the ini file, with DefMinWidth and
        ' DefMinHeight passed as the fallback values.
        Size.Width = IniFil.GetInifileInt("Parameter", "MinWidth", iniPath, DefMinWidth)
        Size.Height = IniFil.GetInifileInt("Parameter", "MinHeight", iniPath, DefMinHeight)
        Me.MinimumSize = Size

        '画面イメージの表示色
        DispColorGrid()

        ' StopFlg stays True while the data and the grid are built, and it is cleared only after
        ' the first row is selected and focused.
        Me.StopFlg = True

        CSV_GetData()
        ' GLB_CreateDspDecimal returns a string, and only the exact text "True" checks the box;
        ' any other value leaves the designer state unchanged.
        If GLB_CreateDspDecimal() = "True" Then
            cbxDspDecimal.Checked = True
        End If

        SetCmb(0)

        GridStartFlg = 0

        '既にツリービューが存在する場合は、設定をセットする
        If SetNode() = False Then
            GetGridData(False, True, -1)
        Else
            GetGridData(True, True, -1)
        End If

        ' Menu availability depends on the user level and on whether a port is open (GLB_Port not
        ' zero).
        SetLevel(GLB_UserLevel, com.GLB_Port <> 0)

        ' A PTM of exactly 0.0 is treated as offline, and the alarm and trouble forms get their
        ' offline setup.
        If com.PTM = 0.0# Then
            OfflineSetScreen()
        End If

        'レンジ外キャプションを表示
        WarningDspRangeOut()

        Me.Enabled = True
        Me.Visible = True

        ' The first row is selected only when rows exist, because Rows(0) on an empty grid would
        ' throw.
        If dvgData.RowCount > 0 Then
            dvgData.Rows(0).Selected = True
        End If
        dvgData.Refresh()
        dvgData.Focus()

        StopFlg = False
        ' DispDataSource only enables TimDispDataSource, so the caption and level refresh runs on
        ' a later tick after Load has returned.
        DispDataSource() 'FrmAlm,FrmTrbl描画のため遅延処理

        TimScrCap.Enabled = False
        Panaterm.MnuClose.Enabled = True
        Panaterm.ToolStrip1.Enabled = True

        MenuScreen.Dispose()
    End Sub
    'UPGRADE_WARNING: Event FrmPara.DragEnter may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub FrmPara_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        '画面がスタックしている時にD&Dするとエラーになるため処理を抜ける
        If Read.Enabled = False Then
            ' A disabled Read button serves as the busy sign, and while it is off every drop is
            ' refused.
            e.Effect = System.Windows.Forms.DragDropEffects.None
            Exit Sub
        End If
        ' Only a drop of exactly one file is accepted; two or more files give None. The Length
        ' call is late-bound, which Option Strict Off allows.
        If e.Data.GetDataPresent(System.Windows.Forms.DataFormats.FileDrop) AndAlso e.Data.GetData(System.Windows.Forms.DataFormats.FileDrop).Length = 1 Then
            e.Effect = System.Windows.Forms.DragDropEffects.All
        Else
            e.Effect = System.Windows.Forms.DragDropEffects.None
        End If
    End Sub
    'UPGRADE_WARNING: Event FrmPara.DragDrop may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub FrmPara_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop 'パラメータファイルをドロップした場合
        'アクティベーションを合わせDispDataSource()からのForm_Activateでの処理をカバー 20130313
        Activate()
        Dim filedropinfo() As String
        Dim FFTchk As Boolean

        ' DragEnter let through only single-file drops, so the handler uses element 0 only.
        filedropinfo = CType(e.Data.GetData("FileDrop", False), String())   'ドラッグアンドドロップしたファイルの情報
        Dim loadResult As Boolean = False
        Dim fname As String

        Try

            ' The Finally block turns these controls back on, and it runs even after the Exit Sub
            ' calls inside the Try.
            CmdUpdVal.Enabled = False   '20130129
            dvgData.Enabled = False

            '死に体になるのを防ぐため
            EnabledSwitch(False)


            'COMプロパティを読み込み中ECHOが帰ってきた場合は読み込みが正しく行われていない可能性「ECHOが帰ってきていることが必須条件」のため
            'この時点でコピーを取っておかないとタイミングによってはヤバい.
            Dim cpu_ver() As VerType
            Dim cpu_Ver_Ext() As VerTypeExt
            Dim mot_Model As MotType

            ' The snapshot is taken before any value is reset, so the restore further down has the
            ' earlier values to fall back on.
            cpu_ver = DirectCast(GLB_CpuVer.Clone(), VerType())
            cpu_Ver_Ext = DirectCast(GLB_CpuVerExt.Clone(), VerTypeExt())
            mot_Model = GLB_MotModel.Clone()

            fname = filedropinfo(0)
            ' The extension test is case-sensitive and looks at the last five characters: "a.prm5"
            ' passes and "a.PRM5" is rejected.
            If Microsoft.VisualBasic.Right(fname, 5) <> ".prm5" Then
                MsgBox(GLB15.rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different").ToString, MsgBoxStyle.OkOnly, GLB15.rm.GetString("ReadError").ToString)
                Exit Sub
            End If

            '連番チェック
            If (Not DefFil.Fil_SerieseCheck(fname)) Then Exit Sub

            Dim msg As String = GLB15.rm.GetString("FileLoading").ToString
            working(msg, True)

            ' The first loop resets entries 0 to 2 of GLB_CpuVer. The second runs to
            ' GLB_CpuVerExtCount inclusive, so GLB_CpuVerExt must hold GLB_CpuVerExtCount + 1
            ' elements.
            For loopindex = 0 To 2
                GLB_CpuVer(loopindex).Initialize()
            Next

            For loopindex As Integer = 0 To GLB_CpuVerExtCount
                GLB_CpuVerExt(loopindex).Initialize()
            Next

            GLB_MotModel.Initialize()

            ' When a port is open, the values are first read with PrmZyuShin; otherwise the master
            ' CSV is read. A failure in either exits before the file is loaded.
            If com.GLB_Port <> 0 Then
                If (Not PrmZyuShin(False)) Then Exit Sub

                FFTchk = True
            Else
                If (Not CSV_GetMasterData(True, False, 0, True, False)) Then Exit Sub

                FFTchk = False
            End If

            loadResult = PMT_Load_Para(fname, GLB_Model, True, False)
            ' GLB_RangeOut is copied from the checkbox after the load, not before it.
            GLB_RangeOut = cbxRangeOut.Checked

            ' The snapshot is restored when the port path was used or the load failed. Only a
            ' successful load with no port keeps the values set during reading: port open and
            ' success gives restore, no port and success keeps the new values, and any failure
            ' gives restore.
            If FFTchk = True OrElse (loadResult = False) Then   'パラロード失敗
                GLB_CpuVer = DirectCast(cpu_ver.Clone(), VerType())
                GLB_CpuVerExt = DirectCast(cpu_Ver_Ext.Clone(), VerTypeExt())
                GLB_MotModel = mot_Model.Clone()
            End If

            If loadResult = True Then
                ' FFTchk tells PMT_SetUserUse which path supplied the data, and SetModeAndStat
                ' then records the file as the source and rebuilds the grid.
                PMT_SetUserUse(FFTchk)
                SetModeAndStat(fname)
                msg = GLB15.rm.GetString("FileReadingCompleted").ToString
                working(msg, False)
            Else
                msg = GLB15.rm.GetString("ReadingFailed").ToString
                working(msg, False)
            End If


        Catch ex As Exception
            loadResult = False
            Dim msg As String = GLB15.rm.GetString("ReadingFailed").ToString
            working(msg, False)
        Finally
            ' On failure, a cell still in edit mode is made read-only, and GridPoolData takes the
            ' stored value at the current row's dvgCAssortment and dvgCNo. The grid is then
            ' rebuilt so it shows the stored data again.
            If Not loadResult = True Then
                If dvgData.IsCurrentCellInEditMode = True Then
                    dvgData.CurrentCell.ReadOnly = True
                    GridPoolData = GLB_user_data(CType(dvgData.CurrentRow.Cells("dvgCAssortment").Value, Integer), CType(dvgData.CurrentRow.Cells("dvgCNo").Value, Integer))
                End If
                GetGridData(True, False, -1)
            End If
            CmdUpdVal.Enabled = True    '20130129
            dvgData.Enabled = True

            EnabledSwitch(True)

        End Try

    End Sub

    ''' <summary>
    ''' Builds a 2 by 3 legend in which each cell pairs a localized label with its background
    ''' colour. The grid is disabled at the end so it cannot be selected.
    ''' </summary>
    Private Sub DispColorGrid()
        Dim cstyle As DataGridViewCellStyle
        Dim gr As DataGridViewEx

        gr = Color_Grid
        gr.ColumnHeadersVisible = False
        gr.RowHeadersVisible = False
        gr.ColumnCount = 3
        gr.RowCount = 2
        cstyle = New DataGridViewCellStyle(gr.DefaultCellStyle)
        cstyle.Alignment = DataGridViewContentAlignment.TopLeft
        cstyle.ForeColor = Drawing.Color.Black
        gr.DefaultCellStyle = cstyle
        ' The column widths are integer thirds, so up to 2 pixels can be left over; a 200 pixel
        ' grid gives three columns of 66.
        gr.Columns(0).Width = gr.Width \ 3
        gr.Columns(1).Width = gr.Width \ 3
        gr.Columns(2).Width = gr.Width \ 3

        gr.Rows(0).Cells(0).Value = GLB15.rm.GetString("FrmPara_DispColorGrid_ReadOnly").ToString
        gr.Rows(0).Cells(0).Style.BackColor = Drawing.Color.Orange
        gr.Rows(0).Cells(1).Value = GLB15.rm.GetString("FrmPara_DispColorGrid_NotUse").ToString
        gr.Rows(0).Cells(1).Style.BackColor = Drawing.Color.DarkGray
        gr.Rows(0).Cells(2).Value = GLB15.rm.GetString("FrmPara_DispColorGrid_Reset").ToString
        gr.Rows(0).Cells(2).Style.BackColor = Drawing.Color.Yellow
        gr.Rows(1).Cells(0).Value = GLB15.rm.GetString("FrmPara_DispColorGrid_System").ToString
        gr.Rows(1).Cells(0).Style.BackColor = Drawing.Color.Pink
        gr.Rows(1).Cells(1).Value = GLB15.rm.GetString("FrmPara_DispColorGrid_Other").ToString
        gr.Rows(1).Cells(1).Style.BackColor = Drawing.Color.Gray
        gr.Rows(1).Cells(2).Value = GLB15.rm.GetString("FrmPara_DispColorGrid_Normal").ToString
        gr.Rows(1).Cells(2).Style.BackColor = Drawing.Color.White
        gr.ClearSelection()
        gr.Enabled = False

        gr = Nothing
    End Sub

    Private Sub SetLevel(ByRef level As Short, ByRef UseCom As Boolean)
        Dim EnaEEP As Boolean = level >= 2

        ' The dropdown is cleared first because SetLevel runs both on Load and on every
        ' TimDispDataSource tick, and adding again would duplicate the items.
        MnuTenSou.DropDownItems.Clear()

        ' Level 2 or higher adds the system send and system EEPROM items and shows the EEPs and
        ' Sends buttons.
        If EnaEEP = True Then

            MnuTenSou.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuPrmZyuShin, Me.MnuUsrPrmSouShin, Me.MnuSysPrmSouShin, Me.MnuEepromKakiKomi, Me.MnuSysEepromKakiKomi})
        Else

            MnuTenSou.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuPrmZyuShin, Me.MnuUsrPrmSouShin, Me.MnuEepromKakiKomi})
        End If

        EEPs.Visible = EnaEEP
        Sends.Visible = EnaEEP

        ' With no port open, every transfer item is disabled. With a port open, the EEPROM writes
        ' also need GLB_ParaSync, and the system EEPROM write needs GLB_ParaSyncSys. For example,
        ' level 1 with a port open and GLB_ParaSync True enables EEP, while EEPs stays hidden and
        ' disabled.
        If UseCom = True Then
            MnuPrmZyuShin.Enabled = True
            MnuSysPrmSouShin.Enabled = EnaEEP
            MnuSysEepromKakiKomi.Enabled = EnaEEP And GLB_ParaSyncSys
            MnuUsrPrmSouShin.Enabled = True
            MnuEepromKakiKomi.Enabled = GLB_ParaSync
            EEPs.Enabled = EnaEEP And GLB_ParaSyncSys
            EEP.Enabled = GLB_ParaSync
            Sends.Enabled = EnaEEP
            Send.Enabled = True
            Recv.Enabled = True
            Primal.Enabled = True
        Else
            MnuPrmZyuShin.Enabled = False
            MnuSysPrmSouShin.Enabled = False
            MnuSysEepromKakiKomi.Enabled = False
            MnuUsrPrmSouShin.Enabled = False
            MnuEepromKakiKomi.Enabled = False
            EEPs.Enabled = False
            EEP.Enabled = False
            Sends.Enabled = False
            Send.Enabled = False
            Recv.Enabled = False
            Primal.Enabled = False
        End If
    End Sub

    Public Sub UpdCaption(ByRef UDS As String)

        ' The %FILE% placeholder in the localized caption template is replaced with the given
        ' status text.
        Me.Text = Replace(GLB15.rm.GetString("FrmPara_FrmPara_UpdCaption_Param").ToString, "%FILE%", UDS)

    End Sub

    Public Sub MnuEepromKakiKomi_Click(eventSender As Object, eventArgs As EventArgs) Handles MnuEepromKakiKomi.Click '「ＥＥＰＲＯＭ書込」メニュー
        Dim eepFrm As FrmEEP

        ' The write goes ahead only after MSD_check passes. The form stays disabled while the
        ' modal FrmEEP runs, and RepaintPA then redraws the grid with the result.
        If (Not MSD_check(True, GLB15.rm.GetString("WritingEEPROM").ToString)) Then Exit Sub

        EnabledSwitch(False)

        eepFrm = New FrmEEP
        eepFrm.Exec("/USER/明示的に書込", False)
        eepFrm.Dispose()

        EnabledSwitch(True)
        RepaintPA()

    End Sub


    Public Sub MnuHenSyuComment_Click(eventSender As Object, eventArgs As EventArgs) Handles MnuHenSyuComment.Click '「コメントの編集」メニュー
        Dim CommentFrm As FrmRem

        CommentFrm = New FrmRem
        'UPGRADE_WARNING: Couldn't resolve default property of object CommentFrm.Exec(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        CommentFrm.Exec(CShort(0), GLB15.rm.GetString("FrmPara_FrmPara_MnuHenSyuComment_Click_Comment").ToString, GLB15.rm.GetString("FrmPara_FrmPara_MnuHenSyuComment_Click_Send").ToString)
        CommentFrm.Dispose()

    End Sub

    Public Sub MnuSysEepromKakiKomi_Click(eventSender As Object, eventArgs As EventArgs) Handles MnuSysEepromKakiKomi.Click '「システムＥＥＰＲＯＭ書込」メニュー
        Dim eepFrm As FrmEEP

        ' The system write first needs GLB_ParaSyncSys and shows a message when it is False; the
        ' user write has no such check.
        If (Not GLB_ParaSyncSys) Then
            MsgBox(GLB15.rm.GetString("FrmPara_FrmPara_MnuSysEepromKakiKomi_Click_Mess").ToString, MsgBoxStyle.OkOnly, GLB15.rm.GetString("WritingEEPROM").ToString)
            Exit Sub
        End If

        If (Not MSD_check(True, GLB15.rm.GetString("WritingEEPROM").ToString)) Then Exit Sub

        EnabledSwitch(False)

        eepFrm = New FrmEEP
        eepFrm.Exec("/SYSTEM/明示的に書込", True)
        eepFrm.Dispose()

        EnabledSwitch(True)

        RepaintPA()

    End Sub

    ''' <summary>
    ''' This handles DropDownOpening rather than Click, so Panaterm resets the file items each time
    ''' the menu opens.
    ''' </summary>
    Public Sub MnuFil_Click(eventSender As Object, eventArgs As EventArgs) Handles MnuFil.DropDownOpening 'パラメータファイル転送
        Panaterm.MnuFilEnable(Me)

    End Sub

    Public Sub MnuInSatu_Click(eventSender As Object, eventArgs As EventArgs) Handles MnuInSatu.Click
        Dim msg As String, res As DialogResult, cmd As String = "para00"

        If Not PRD_PrinterReady() Then Exit Sub

        ' From here on, errors do not throw. A cancelled dialog clears Err, and Err.Number is read
        ' once after printing, so any error raised since the dialog closed ends in the PrintError
        ' box.
        On Error Resume Next

        If UTY_ResourceIsShortForFileDialog() Then Exit Sub

        printDialog1Print.Document = PRD.pdoc
        res = printDialog1Print.ShowDialog()

        If (res = Windows.Forms.DialogResult.Cancel) Then
            Err.Clear()
            Exit Sub
        End If

        msg = GLB15.rm.GetString("InPrinting").ToString
        working(msg, True)
        If InStr(cmd, "para00") Then
            PMT_PrintParam00()
        End If
        If Err.Number <> 0 Then
            Err.Clear()
            msg = GLB15.rm.GetString("PrintError").ToString
            MsgBox(msg, MsgBoxStyle.OkOnly, GLB15.rm.GetString("PrintParameter").ToString)
        End If

        msg = GLB15.rm.GetString("PrintCompleted").ToString
        working(msg, False)

        Exit Sub

    End Sub

    Public Sub MnuPrmHoZon_Click(eventSender As Object, eventArgs As EventArgs) Handles MnuPrmHoZon.Click
        Dim FileName As String
        Dim varstring As String
        Dim ycode As String
        Dim Temp As String

        Try

            ' The user range check runs only when out-of-range values are not allowed; with the
            ' box ticked, it is skipped.
            If cbxRangeOut.Checked = False Then
                If PMT_ChkExtentUsr() = False Then
                    'ユーザー拡張にエラーがある場合は処理を抜ける
                    Exit Sub
                End If
            End If

            GLB_RangeOut = cbxRangeOut.Checked

            Dim CommentFrm As FrmRem

            CommentFrm = New FrmRem
            ' The comment dialog comes first, and GLB_OK is read right after it closes to decide
            ' whether saving continues.
            CommentFrm.Exec(CShort(0), GLB15.rm.GetString("FrmPara_FrmPara_MnuHenSyuComment_Click_Comment").ToString, GLB15.rm.GetString("FrmPara_FrmPara_MnuHenSyuComment_Click_Send").ToString)
            CommentFrm.Dispose()

            If GLB_OK = True Then
                EnabledSwitch(False)
                ' ComResume is cleared before the file dialog and checked after the choice and
                ' again after FIL_SaveYame. If it was set in between, the save stops with a
                ' message that depends on whether Wi-Fi is the link.
                ComResume = False

                'ファイル選択画面表示
                FileName = Fil.FIL_SelectFile("prm", "write", Fil.F_FILTER_PRM)

                If FileName = "" Then
                    Exit Sub
                End If

                If (ComResume) Then
                    If (GLB_CommType = EnumCommType.usewifi) Then
                        MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
                    Else
                        MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
                    End If
                    Exit Sub
                Else
                    ComResume = False
                End If

                'ファイル書込関数
                If (FIL_SaveYame(FileName)) Then
                    Exit Sub
                End If

                If (ComResume) Then
                    If (GLB_CommType = EnumCommType.usewifi) Then
                        MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
                    Else
                        MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
                    End If
                    Exit Sub
                End If

                'メッセージの書き込み
                Temp = GLB15.rm.GetString("DEFFIL_DEFFIL_FIL_PutDef_FileWrite").ToString
                working(Temp, True)

                'CSVの書き込み
                If GLB15.rm.GetString("EncordName").ToString <> "UTF-16" Then
                    ' When the encoding is not UTF-16, the UI culture is set to en-US only for the
                    ' write and then put back; the Catch also restores it if the write throws.
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-US", False)
                    ' Only names ending in "prm5" are written; Right takes four characters, so
                    ' "x.prm5" gives "prm5". The third argument is True or False depending on the
                    ' encoding.
                    varstring = Microsoft.VisualBasic.Right(FileName, 4)
                    If varstring = "prm5" Then
                        ycode = "Data"
                        Void = FIL_SaveDataFile(FileName, ycode, True, 0)
                    End If
                    System.Threading.Thread.CurrentThread.CurrentUICulture = GLB15.culture
                Else
                    varstring = Microsoft.VisualBasic.Right(FileName, 4)
                    If varstring = "prm5" Then
                        ycode = "Data"
                        Void = FIL_SaveDataFile(FileName, ycode, False, 0)
                    End If
                End If

                Temp = GLB15.rm.GetString("FileWritingCompleted").ToString
                working(Temp, False)
            End If
        Catch ex As Exception
            System.Threading.Thread.CurrentThread.CurrentUICulture = GLB15.culture
            MsgBox(ex.ToString)
        Finally
            ' Finally runs even after the early exits, such as an empty file name, so the form is
            ' always enabled again.
            EnabledSwitch(True)
        End Try
        Exit Sub

    End Sub

    Private Sub TimDispDataSource_Tick(eventSender As Object, eventArgs As EventArgs) Handles TimDispDataSource.Tick
        ' The timer runs once: it disables itself first and does the deferred refresh that Load
        ' left for after the form is shown.
        TimDispDataSource.Enabled = False

        UpdCaption(GLB_UserDataStat)
        SetLevel(GLB_UserLevel, com.GLB_Port <> 0)

        RepaintPA()

        'レンジ外キャプションを表示
        WarningDspRangeOut()

        'COM未結線状態で最初にフォーム表示の時タイマー起動(0.6)秒
        If Not com.ComResume Then
            TimMsgParaNotSend.Enabled = True
        End If

        '画面の状態が変わっている
        Me.AllowDrop = True

    End Sub

    Public Sub DispDataSource()
        Me.TimDispDataSource.Enabled = True
    End Sub

    Private Sub TimMsgParaNotSend_Tick(eventSender As Object, eventArgs As EventArgs) Handles TimMsgParaNotSend.Tick
        ' The timer runs once and shows two separate messages: the out-of-range list that
        ' WarningDspRangeOut gathered, and a not-sent notice when the device is online (PTM not
        ' zero) and GLB_ParaSync is False.
        TimMsgParaNotSend.Enabled = False

        If RangeOutParas <> "" Then
            MsgBox(Replace(GLB15.rm.GetString("FrmPara_FrmPara_TimMsgParaNotSend_Tick_RangeOut"), "%PARA%", RangeOutParas), MsgBoxStyle.OkOnly, GLB15.rm.GetString("ParamGLB_ParaYBit"))
        End If
        'パラメータ未送信のメッセージを表示（通信中とかオフラインは表示しない）
        If GLB_ParaSync = False And com.PTM <> 0.0# Then
            MsgBox(GLB15.rm.GetString("FrmPara_FrmPara_TimMsgParaNotSend_Tick_Mess").ToString, MsgBoxStyle.OkOnly, GLB15.rm.GetString("FrmPara_FrmPara_TimMsgParaNotSend_Tick_Title").ToString)
        End If
    End Sub

    Public Sub UpdForRecv(ByRef msg As String)

        ' ComError decides whether the status source is the error state or the driver.
        If ComError Then
            pmt_Renamed.PMT_SetStat(EnumParaSource.PSError, msg, "")
        Else
            pmt_Renamed.PMT_SetStat(EnumParaSource.psdriver, msg, "")
        End If
    End Sub


    Public Sub MnuPrmYomiDashi_Click(eventSender As Object, eventArgs As EventArgs) Handles MnuPrmYomiDashi.Click
        ' The Static flag stops re-entry: a second click while PrmYomiDashi is still running
        ' returns at once, and Finally clears the flag even if an exception occurs.
        Static cs As Boolean = False
        If cs Then
            Exit Sub
        End If
        Try
            cs = True
            PrmYomiDashi()
        Finally
            cs = False
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps as the drag-and-drop load, but the file comes from FrmPrmSel; see
    ''' that handler for the restore rules.
    ''' </summary>
    Private Sub PrmYomiDashi()
        Dim FileName As String
        Dim RetValue As Boolean

        Dim FFTchk As Boolean
        Try

            EnabledSwitch(False)
            CmdUpdVal.Enabled = False   '20130129
            dvgData.Enabled = False

            Dim cpu_ver() As VerType
            Dim cpu_Ver_Ext() As VerTypeExt

            Dim mot_Model As MotType

            cpu_ver = DirectCast(GLB_CpuVer.Clone(), VerType())
            cpu_Ver_Ext = DirectCast(GLB_CpuVerExt.Clone(), VerTypeExt())
            mot_Model = GLB_MotModel.Clone()

            Dim PrmSelFrm As FrmPrmSel
            PrmSelFrm = New FrmPrmSel
            'UPGRADE_WARNING: Couldn't resolve default property of object PrmSelFrm.Exec(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            FileName = PrmSelFrm.Exec("prm", "prm", "パラメータファイル", PrmSelDefault.MyDocu)
            PrmSelFrm.Dispose()

            ' If the selection is cancelled, the snapshot is put back and the method exits.
            ' RetValue is still False, so Finally rebuilds the grid.
            If FileName = "" Then

                GLB_CpuVer = DirectCast(cpu_ver.Clone(), VerType())
                GLB_CpuVerExt = DirectCast(cpu_Ver_Ext.Clone(), VerTypeExt())
                GLB_MotModel = mot_Model.Clone()

                Exit Sub
            End If

            'Load中にCOMPropertyログを実行中にパラメータ読込が発生した場合タイミング合わせの為
            Dim msg As String = GLB15.rm.GetString("FileLoading").ToString
            working(msg, True)

            For loopindex = 0 To 2
                GLB_CpuVer(loopindex).Initialize()
            Next

            For loopindex As Integer = 0 To GLB_CpuVerExtCount
                GLB_CpuVerExt(loopindex).Initialize()
            Next

            GLB_MotModel.Initialize()

            If com.GLB_Port <> 0 Then
                If (Not PrmZyuShin(False)) Then Exit Sub

                FFTchk = True
            Else
                If (Not CSV_GetMasterData(True, False, 0, True, False)) Then Exit Sub

                FFTchk = False
            End If

            RetValue = PMT_Load_Para(FileName, GLB_Model, True, False)
            GLB_RangeOut = cbxRangeOut.Checked

            If FFTchk = True OrElse (RetValue = False) Then   'パラロード失敗
                GLB_CpuVer = DirectCast(cpu_ver.Clone(), VerType())
                GLB_CpuVerExt = DirectCast(cpu_Ver_Ext.Clone(), VerTypeExt())
                GLB_MotModel = mot_Model.Clone()
            End If

            If RetValue = True Then
                PMT_SetUserUse(FFTchk)
                SetModeAndStat(FileName)
                msg = GLB15.rm.GetString("FileReadingCompleted").ToString
                working(msg, False)
            Else
                msg = GLB15.rm.GetString("ReadingFailed").ToString
                working(msg, False)
            End If


        Catch ex As Exception
            RetValue = False
            Dim msg As String = GLB15.rm.GetString("ReadingFailed").ToString
            working(msg, False)
        Finally
            If RetValue <> True Then
                If dvgData.IsCurrentCellInEditMode = True Then
                    dvgData.CurrentCell.ReadOnly = True
                    GridPoolData = GLB_user_data(CType(dvgData.CurrentRow.Cells("dvgCAssortment").Value, Integer), CType(dvgData.CurrentRow.Cells("dvgCNo").Value, Integer))
                End If
                GetGridData(True, False, -1)
            End If

            CmdUpdVal.Enabled = True    '20130129
            dvgData.Enabled = True

            EnabledSwitch(True)
        End Try

    End Sub

    Public Overloads Sub SetModeAndStat(ByRef FName As String)

        ' Records the file name as the parameter source, commits the cell being edited in the same
        ' way as the failure path, and rebuilds the grid.
        PMT_SetStat(EnumParaSource.PSfile, "", FName)

        If dvgData.IsCurrentCellInEditMode = True Then
            dvgData.CurrentCell.ReadOnly = True
            GridPoolData = GLB_user_data(CType(dvgData.CurrentRow.Cells("dvgCAssortment").Value, Integer), CType(dvgData.CurrentRow.Cells("dvgCNo").Value, Integer))
        End If
        GetGridData(True, False, -1)

        If com.PTM = 0.0# Then
            OfflineSetScreen()

        End If

    End Sub

    Private Sub OfflineSetScreen()
        Dim FormName As String

        FormName = "FrmAlm"
        ' Each form is updated only when UTY_IsLoad reports it loaded under that name, so unopened
        ' forms are not created.
        If UTY_IsLoad(FormName) Then
            FrmAlm.OfflineSetAlm()
        End If
        FormName = "FrmTrbl"
        If UTY_IsLoad(FormName) Then
            FrmTrbl.OfflineSetTrbl()
        End If

    End Sub

    'レンジ外キャプション表示
    Private Sub WarningDspRangeOut()
        Dim loopindex, loopindex1, MaxLoop, maxindex As Integer
        Dim RangeOutstr As String

        ' Scans 16 groups of 256 numbers each and checks only entries marked in GLB_user_use. A
        ' value is out of range when it is below min_data or above max_data in GLB_ParaMenu, and
        ' it is listed in the form "Pr3.07", with the number padded to two digits.
        maxindex = 255
        RangeOutstr = ""

        For loopindex = 0 To 15

            MaxLoop = maxindex

            For loopindex1 = 0 To MaxLoop

                If GLB_user_use(loopindex, loopindex1) Then
                    'ReadOnlyでないかつ、RangeOutである
                    If Not PMT_ChkAtr(CShort(loopindex), CShort(loopindex1), 128) Then
                        If GLB_user_data(loopindex, loopindex1) < GLB_ParaMenu(loopindex, loopindex1).min_data Then
                            RangeOutstr = RangeOutstr & ", Pr" & loopindex.ToString() & "." & loopindex1.ToString("D2")
                        ElseIf GLB_user_data(loopindex, loopindex1) > GLB_ParaMenu(loopindex, loopindex1).max_data Then
                            RangeOutstr = RangeOutstr & ", Pr" & loopindex.ToString() & "." & loopindex1.ToString("D2")
                        End If
                    End If
                End If
            Next
        Next

        ' Each entry is added with a leading ", ", and Substring(2) removes the first one: ",
        ' Pr0.05, Pr3.12" becomes "Pr0.05, Pr3.12". When nothing is found, an empty string is
        ' stored, which TimMsgParaNotSend_Tick treats as no message.
        If RangeOutstr <> "" Then

            RangeOutParas = RangeOutstr.Substring(2)
        Else
            RangeOutParas = ""
        End If

    End Sub

End Class
End Namespace
