' Shows the current alarm, the active alarm and warning bits, the alarm history and an optional
' safety-unit code in grids. Online, Timer1 polls ReadStatus, which fills the shared Glb0 alarm
' state, and DispStatus then redraws every grid from that state. Offline, OfflineSetAlm decodes
' the stored history from GLB_user_data once. Entering or clicking a row in the error, warning or
' history grid goes through SetDgvErrorCasus, which fills the matching cause/remedy grid and, for
' the first three history rows, the additional-information grid. bDispFlag blocks timer redraws
' while a cell is pressed or details are being filled, and ComError stops grid updates from
' ConnectError until ConnectResume.
Namespace Project1
''' <summary>
''' The designer-created grids, timers and toolbar items are used by name throughout; Load
''' configures them and removes the tabs that do not apply in the current mode.
''' </summary>
Friend Class FrmAlm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set by ConnectError and cleared by ConnectResume; while True, DispAlarmWarningInfo and
    ''' SetDgvErrorCasus return before touching any grid.
    ''' </summary>
    Private ComError As Boolean
    ''' <summary>
    ''' Set by ConnectErrorSerial when a read fails and GLB_ComEnable is 0. While True, history
    ''' detail reads are skipped. The next successful poll, or closing the form, clears the
    ''' status-bar message and resets this flag.
    ''' </summary>
    Private ComErrorSerial As Boolean = False

    ''' <summary>
    ''' Last selected row in dgvError, dgvWarning and dgvPastError respectively. -1 means nothing
    ''' has been selected yet, and each redraw clamps a stale index to 0 when its list has shrunk.
    ''' </summary>
    Private GLB_dgvErrorRow As Integer = -1
    Private GLB_dgvWarningRow As Integer = -1
    Private GLB_dgvPastErrorRow As Integer = -1
    ''' <summary>
    ''' 1 selects the system variants of the device commands and is set in Load for user levels
    ''' above 1; otherwise it is 0.
    ''' </summary>
    Private GLB_cmdSysParam As Short = 0
    ''' <summary>
    ''' Read in Load and on every poll, so the caller must set it before the form loads. False
    ''' removes the safety tab and skips the safety-unit read.
    ''' </summary>
    Public fSafetyDisp As Boolean
    ''' <summary>
    ''' True when PTM is nonzero at load. It decides between polling the device and decoding
    ''' GLB_user_data.
    ''' </summary>
    Private fOnline As Boolean
    ''' <summary>
    ''' Original lblError caption, kept so the 32- or 64-byte suffix can be appended to it afresh
    ''' each time instead of stacking up.
    ''' </summary>
    Private lblErrorText As String
    ''' <summary>
    ''' Current read width for the alarm bits. It starts from the size of GLB_ErrorBitDefinition and
    ''' only steps down (64, 32, 16) in ReadStatus when the device rejects the wider read, until
    ''' ConnectResume recomputes it.
    ''' </summary>
    Private ErrByteStatus As Glb0.ErrByte = Glb0.ErrByte.Byte16
    Private Const lblErrorTextExt64 As String = " (64Byte)"
    Private Const lblErrorTextExt32 As String = " (32Byte)"
    ''' <summary>
    ''' Hidden owner of the print dialog, kept in a field so FormClosed can close it if the form
    ''' closes while the dialog is still open.
    ''' </summary>
    Private frmPrnDlgOwner As Form
    ''' <summary>
    ''' Guard for both interaction and re-entrancy: DispStatus does nothing while this is True.
    ''' </summary>
    Private bDispFlag As Boolean


    ''' <summary>
    ''' Clears the alarm history after confirmation. ComResume is reset before the confirmation
    ''' dialog, so a True value afterwards means communication was resumed while the dialog was
    ''' open. In that case the command is abandoned and a message chosen by the connection type is
    ''' shown.
    ''' </summary>
    Private Sub CmdAlmAllClr_Click()
        com.ComResume = False
        If uty.UTY_Sure(GLB15.rm.GetString("FrmAlm_FrmAlm_CmdAlmAllClr_Click_Clear").ToString, "よろしいですか？") Then
            If com.ComResume Then
                If Glb0.GLB_CommType = Glb0.EnumCommType.usewifi Then
                    MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
                End If
                Exit Sub
            End If
            Dim result As Short = 0
            Dim ret As Boolean
            ' Users above level 1 (GLB_cmdSysParam = 1) get the system-history clear. A False
            ' return or a nonzero result code counts as failure.
            If GLB_cmdSysParam = 1 Then
                ret = CBool(MSDA_cmd.MSDA_SysAlmAllClr(result))
            Else
                ret = CBool(MSDA_cmd.MSDA_AlmAllClr(result))
            End If
            If Not ret Or result <> 0 Then
                MsgBox(GLB15.rm.GetString("FrmAlm_FrmAlm_CmdAlmAllClr_Fail").ToString())
            End If
        End If
    End Sub

    ''' <summary>
    ''' System-history clear with the same confirmation and resume check. A zero return value or a
    ''' nonzero result reports failure with the same message as the full clear.
    ''' </summary>
    Private Sub CmdAlmSystemClr_Click()
        com.ComResume = False
        If uty.UTY_Sure(GLB15.rm.GetString("FrmAlm_FrmAlm_CmdAlmSystemClr_Click_Clear").ToString, "よろしいですか？") Then
            If com.ComResume Then
                If Glb0.GLB_CommType = Glb0.EnumCommType.usewifi Then
                    MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
                End If
                Exit Sub
            End If
            Dim result As Short = 0
            If MSDA_cmd.MSDA_SysAlmAllClr(result) = 0 Or result <> 0 Then
                MsgBox(GLB15.rm.GetString("FrmAlm_FrmAlm_CmdAlmAllClr_Fail").ToString())
            End If

        End If
    End Sub

    ''' <summary>
    ''' Clears the current alarm. The command's return value is discarded into Void, so only a
    ''' nonzero result code reports failure.
    ''' </summary>
    Private Sub CmdAlmClr_Click()
        com.ComResume = False
        If uty.UTY_Sure(GLB15.rm.GetString("FrmAlm_FrmAlm_CmdAlmClr_Click_Clear").ToString, "よろしいですか？") Then
            If com.ComResume Then
                If Glb0.GLB_CommType = Glb0.EnumCommType.usewifi Then
                    MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
                End If
                Exit Sub
            End If
            Dim result As Short = 0
            Void = MSDA_cmd.MSDA_AlmClr(result)
            If result <> 0 Then
                MsgBox(GLB15.rm.GetString("FrmAlm_FrmAlm_CmdAlmClr_Fail").ToString())
            End If

        End If
    End Sub

    Private Sub CmdPrintAlarmClr_Click()
        ' Nothing happens when no printer is ready; otherwise the wait cursor stays up until the
        ' routine ends normally.
        If Not PRD.PRD_PrinterReady() Then
            Exit Sub
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Try
            If uty.UTY_ResourceIsShortForFileDialog() Then
                Exit Sub
            End If

            ' A throwaway owner form carrying this form's icon hosts the print dialog and is
            ' closed as soon as the dialog returns.
            frmPrnDlgOwner = New Form()
            frmPrnDlgOwner.Icon = CType(Me.Icon.Clone(), Icon)
            CmnDlgColPrint.Document = PRD.pdoc
            Dim Cansel As System.Windows.Forms.DialogResult = CmnDlgColPrint.ShowDialog(frmPrnDlgOwner)
            frmPrnDlgOwner.Close()
            frmPrnDlgOwner = Nothing
            ' Cancel leaves before any print table is touched.
            If Cansel = System.Windows.Forms.DialogResult.Cancel Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If

            'アラーム履歴転送 準備
            Dim i As Integer
            ' PT1 receives one row per current-alarm grid row, holding name and code; PT1DataCount
            ' records how many rows were written.
            For i = 0 To dgvError.RowCount - 1
                PT1Data(i, 0) = CStr(dgvError.Rows(i).Cells("dgvErrorCol1").Value)
                PT1Data(i, 1) = CStr(dgvError.Rows(i).Cells("dgvErrorCol2").Value)
            Next i
            PT1DataCount = CShort(dgvError.RowCount)

            'アラーム履歴転送 準備
            For i = 0 To dgvWarning.RowCount - 1
                ' PT2 mirrors the warning grid in the same way.
                PT2Data(i, 0) = CStr(dgvWarning.Rows(i).Cells("dgvWarningCol1").Value)
                PT2Data(i, 1) = CStr(dgvWarning.Rows(i).Cells("dgvWarningCol2").Value)
            Next i
            PT2DataCount = CShort(dgvWarning.RowCount)

            'アラーム履歴転送 準備
            Dim FrmGraph_Hifn3 As String = GLB15.rm.GetString("FrmGraphSelect_FrmGraph_Hifn3")
            ' PT4 columns are: 0 name, 1 current value, 2 to 4 the first three history entries, 5
            ' unit. The value columns start as the FrmGraphSelect_FrmGraph_Hifn3 text and are
            ' overwritten only when data is available, so unread slots keep that text.
            For i = 0 To Glb0.GLB_ErrorAdditionalInformation.Length - 1
                PT4Data(i, 0) = Glb0.GLB_ErrorAdditionalInformation(i).Name
                PT4Data(i, 1) = FrmGraph_Hifn3
                PT4Data(i, 2) = FrmGraph_Hifn3
                PT4Data(i, 3) = FrmGraph_Hifn3
                PT4Data(i, 4) = FrmGraph_Hifn3
                PT4Data(i, 5) = Glb0.GLB_ErrorAdditionalInformation(i).Unit
            Next
            PT4DataCount = CShort(Glb0.GLB_ErrorAdditionalInformation.Length)

            ' PT3 copies the four history columns. For the first three rows (z = 0..2) the
            ' additional information is also fetched and written to PT4 column z + 2.
            For z As Integer = 0 To dgvPastError.RowCount - 1
                PT3Data(z, 0) = CStr(dgvPastError.Rows(z).Cells("dgvPastErrorCol1").Value)
                PT3Data(z, 1) = CStr(dgvPastError.Rows(z).Cells("dgvPastErrorCol2").Value)
                PT3Data(z, 2) = CStr(dgvPastError.Rows(z).Cells("dgvPastErrorCol3").Value)
                PT3Data(z, 3) = CStr(dgvPastError.Rows(z).Cells("dgvPastErrorCol4").Value)
                If z <= 2 Then
                    If fOnline Then

                        ' Online, history slot z + 1 is read from the device, which fills
                        ' GLB_ErrorAdditionalInformation. A failed read calls ConnectErrorSerial;
                        ' once that sets ComErrorSerial, the remaining rows skip the read and keep
                        ' the default text.
                        Dim fRecv As Boolean = False
                        If ComErrorSerial = False Then
                            '履歴情報の読み込み
                            If msdZ_cmd.MSDZ_RecvErrInfo(GLB_cmdSysParam, CShort(z + 1)) Then
                                fRecv = True
                            Else
                                ConnectErrorSerial()
                            End If
                        End If
                        If fRecv Then
                            For j As Integer = 0 To Glb0.GLB_ErrorAdditionalInformation.Length - 1
                                PT4Data(j, z + 2) = Format(Glb0.GLB_ErrorAdditionalInformation(j).Value, Glb0.GLB_ErrorAdditionalInformation(j).Format)
                            Next
                        End If
                    Else
                        ' Offline, GLB_user_data(22, 0) selects a record in a ring of three
                        ' records of 35 values each, starting at index 2. Example with
                        ' GLB_user_data(22, 0) = 1: z = 0 gives k = 0 and HisAddr 2; z = 1 gives k
                        ' = -1 + 3 = 2 and HisAddr 72; z = 2 gives k = 1 and HisAddr 37.
                        ' SetDgvErrorCasus maps its rows to the same addresses.
                        Dim k As Integer = CInt(Glb0.GLB_user_data(22, 0) - (z + 1))
                        If k < 0 Then k += 3
                        Dim HisAddr As Integer = 2 + 35 * k 'ここが位置の場所
                        For j As Integer = 0 To Glb0.GLB_ErrorAdditionalInformation.Length - 1
                            ' When GLB_MatchFrameType.ALM is set, voltage entries with Scale 1 are
                            ' also multiplied by GLB_MatchFrame.scale and rounded half away from
                            ' zero. For example, raw 141 with frame scale 0.5 gives 70.5, stored
                            ' as 71. All other entries are raw value times Scale.
                            If Glb0.GLB_MatchFrameType.ALM AndAlso Glb0.GLB_ErrorAdditionalInformation(j).Unit = "V" AndAlso Glb0.GLB_ErrorAdditionalInformation(j).Scale = 1 Then
                                Glb0.GLB_ErrorAdditionalInformation(j).Value = Math.Round(Glb0.GLB_user_data(22, HisAddr + j) * Glb0.GLB_ErrorAdditionalInformation(j).Scale * Glb0.GLB_MatchFrame.scale, MidpointRounding.AwayFromZero)
                            Else
                                Glb0.GLB_ErrorAdditionalInformation(j).Value = Glb0.GLB_user_data(22, HisAddr + j) * Glb0.GLB_ErrorAdditionalInformation(j).Scale
                            End If
                            PT4Data(j, z + 2) = Format(Glb0.GLB_ErrorAdditionalInformation(j).Value, Glb0.GLB_ErrorAdditionalInformation(j).Format)
                        Next
                    End If
                End If

            Next
            PT3DataCount = CShort(dgvPastError.RowCount)
            ' Column 1 takes the current-alarm values already formatted in dgvNowErrorInfo, which
            ' is only filled while there is a current alarm. Rows are matched by position, so that
            ' grid must line up with GLB_ErrorAdditionalInformation.
            If dgvNowErrorInfo.RowCount > 0 Then
                For i = 0 To Glb0.GLB_ErrorAdditionalInformation.Length - 1
                    PT4Data(i, 1) = CStr(dgvNowErrorInfo.Rows(i).Cells("dgvNowErrorInfoCol2").Value)
                Next
            End If
            PMT_PrintParam01()
        Catch ex As Exception
            MsgBox(GLB15.rm.GetString("PrintError").ToString, , GLB15.rm.GetString("PrintAlarm").ToString)
        End Try
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub


    ''' <summary>
    ''' Opens the alarm information document from the ini\def folder of the application data through
    ''' Panaterm.dsp_pdf. Load disables both entry points when the file does not exist.
    ''' </summary>
    Private Sub CmdInfomation_Click()
        Dim AlarmPDFFullPath As String
        AlarmPDFFullPath = uty.UTY_AppDataFullPath("ini\def\" + Glb0.GLB_GetInfoFilePath(Glb0.InfoFile.Alarm, True))
        Panaterm.dsp_pdf(AlarmPDFFullPath)
    End Sub

    ''' <summary>
    ''' Prepares the form before it is first shown, with Panaterm's toolbar disabled until the end.
    ''' The mode decisions made here (online or offline, command level, read width, safety tab)
    ''' govern all later polling and display.
    ''' </summary>
    Private Sub FrmAlm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' ErrorClose is reset so that Timer1_Tick does not stop on its first tick.
        ErrorClose = False
        Panaterm.ToolStrip1.Enabled = False
        Me.StartPosition = FormStartPosition.Manual
        Me.Location = New Point(0, 0)
        Me.Icon = CType(rm.GetObject("IcoWELVAREX"), System.Drawing.Icon)
        ClearAlarm.Image = ImageList1.Images(12)
        ClearHistory.Image = ImageList1.Images(10)
        PrintAlarm.Image = ImageList1.Images(2)
        Escape.Image = ImageList1.Images(4)
        tbInfo.Image = ImageList1.Images(5)
        ScreenCap.Image = ImageList1.Images(14)
        ' The first handler keeps the Clear drop-down from opening while its owner item is
        ' disabled. The Panaterm File-menu handler is removed again in FormClosed, because that
        ' menu outlives this form.
        AddHandler MnuClear.DropDown.Opening, AddressOf DropDown_Opening
        AddHandler Panaterm.MnuFil.DropDownOpening, AddressOf MnuFil_Click
        ' The help document name is prefixed with the language code from the resources. F1 help is
        ' switched off when the file is missing.
        Dim Filepath As String = uty.UTY_AppFullPath("help\" + GLB15.rm.GetString("defFileLanguage").ToString() + "Alarm.pdf")
        If System.IO.File.Exists(Filepath) Then
            Me.HelpProvider1.HelpNamespace = Filepath
            Me.HelpProvider1.SetShowHelp(Me, True)
        Else
            Me.HelpProvider1.HelpNamespace = ""
            Me.HelpProvider1.SetShowHelp(Me, False)
        End If

        ' The info button and the help menu item are enabled only if the alarm information
        ' document exists.
        If System.IO.File.Exists(uty.UTY_AppDataFullPath("ini\def\" + Glb0.GLB_GetInfoFilePath(Glb0.InfoFile.Alarm, True))) Then
            tbInfo.Enabled = True
            MnuAlarmHelp.Enabled = True
        Else
            tbInfo.Enabled = False
            MnuAlarmHelp.Enabled = False
        End If

        GLB_ErrInfo.Initialize()
        lblErrorText = lblError.Text
        ' Read width follows the number of bit definitions. More than 256 bits need more than 32
        ' bytes, giving 64-byte mode; more than 128 bits give 32-byte mode; otherwise 16. For
        ' example, 300 definitions select Byte64. The label suffix is shown only at user level 3,
        ' and ConnectResume repeats this choice.
        If GLB_ErrorBitDefinition.Length > 256 Then
            If GLB_UserLevel = 3 Then
                lblError.Text = lblErrorText & lblErrorTextExt64
            End If
            ErrByteStatus = Glb0.ErrByte.Byte64
        ElseIf GLB_ErrorBitDefinition.Length > 128 Then
            If GLB_UserLevel = 3 Then
                lblError.Text = lblErrorText & lblErrorTextExt32
            End If
            ErrByteStatus = Glb0.ErrByte.Byte32
        Else
            ErrByteStatus = Glb0.ErrByte.Byte16
        End If

        ' GLB_cmdSysParam is passed to every status read and history fetch, and it picks the clear
        ' command variant.
        If GLB_UserLevel > 1 Then
            GLB_cmdSysParam = 1
        Else
            GLB_cmdSysParam = 0
        End If

        If PTM = 0 Then
            fOnline = False
        Else
            fOnline = True
        End If

        ' New DataGridViewCellStyle objects are built from the Casus grid's styles, so wrapping
        ' and neutral header colours can be shared by every grid below without changing that
        ' grid's own style objects.
        Dim DefaultStyle As DataGridViewCellStyle = New DataGridViewCellStyle(dgvErrorCasus.DefaultCellStyle)
        With DefaultStyle
            .WrapMode = DataGridViewTriState.True
        End With

        Dim HeaderDefaultStyle As DataGridViewCellStyle = New DataGridViewCellStyle(dgvErrorCasus.ColumnHeadersDefaultCellStyle)
        With HeaderDefaultStyle
            .BackColor = SystemColors.Control
            .ForeColor = SystemColors.ControlText
            .SelectionBackColor = SystemColors.Control
            .SelectionForeColor = SystemColors.ControlText
        End With

        dgvErrorCasus.DefaultCellStyle = DefaultStyle
        dgvWarningCasus.DefaultCellStyle = DefaultStyle
        dgvPastErrorCasus.DefaultCellStyle = DefaultStyle

        With dgvPastErrorCasus
            .ColumnHeadersDefaultCellStyle = HeaderDefaultStyle
            .ShowCellToolTips = False
            ' Two equal columns share the width left after the vertical scroll bar and the border.
            ' Example: width 600, scroll bar 17, border 2 gives (600 - 17) / 2 - 2 = 289.5, which
            ' CInt rounds to the even value 290. Fill mode lets the columns grow, and MinimumWidth
            ' stops them shrinking below their initial size.
            Dim Casuswidth As Integer = CInt((dgvPastErrorCasus.Width - SystemInformation.VerticalScrollBarWidth) / 2 - SystemInformation.Border3DSize.Width)
            .Columns("dgvPastErrorCasusCol1").Width = Casuswidth
            .Columns("dgvPastErrorCasusCol2").Width = Casuswidth
            .Columns("dgvPastErrorCasusCol1").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns("dgvPastErrorCasusCol2").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns("dgvPastErrorCasusCol1").MinimumWidth = Casuswidth
            .Columns("dgvPastErrorCasusCol2").MinimumWidth = Casuswidth
        End With

        With dgvErrorCasus
            .ColumnHeadersDefaultCellStyle = HeaderDefaultStyle
            .ShowCellToolTips = False
            Dim Casuswidth As Integer = CInt((dgvErrorCasus.Width - SystemInformation.VerticalScrollBarWidth) / 2 - SystemInformation.Border3DSize.Width)
            .Columns("dgvErrorCasusCol1").Width = Casuswidth
            .Columns("dgvErrorCasusCol2").Width = Casuswidth
            .Columns("dgvErrorCasusCol1").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns("dgvErrorCasusCol2").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns("dgvErrorCasusCol1").MinimumWidth = Casuswidth
            .Columns("dgvErrorCasusCol2").MinimumWidth = Casuswidth
        End With

        With dgvWarningCasus
            .ColumnHeadersDefaultCellStyle = HeaderDefaultStyle
            .ShowCellToolTips = False
            Dim Casuswidth As Integer = CInt((dgvWarningCasus.Width - SystemInformation.VerticalScrollBarWidth) / 2 - SystemInformation.Border3DSize.Width)
            .Columns("dgvWarningCasusCol1").Width = Casuswidth
            .Columns("dgvWarningCasusCol2").Width = Casuswidth
            .Columns("dgvWarningCasusCol1").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns("dgvWarningCasusCol2").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns("dgvWarningCasusCol1").MinimumWidth = Casuswidth
            .Columns("dgvWarningCasusCol2").MinimumWidth = Casuswidth
        End With

        dgvError.ColumnHeadersDefaultCellStyle = HeaderDefaultStyle
        dgvNowErrorInfo.ColumnHeadersDefaultCellStyle = HeaderDefaultStyle
        dgvWarning.ColumnHeadersDefaultCellStyle = HeaderDefaultStyle
        dgvPastError.ColumnHeadersDefaultCellStyle = HeaderDefaultStyle
        dgvPastErrorInfo.ColumnHeadersDefaultCellStyle = HeaderDefaultStyle


        ' The safety grids use one wrapped column filling the full width, with rows sized to their
        ' text. Without fSafetyDisp the safety tab is removed.
        If fSafetyDisp Then
            With dgvSafetyCauses
                .ColumnHeadersDefaultCellStyle = HeaderDefaultStyle
                .DefaultCellStyle = DefaultStyle
                .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
                .ShowCellToolTips = False
                Dim Casuswidth As Integer = dgvSafetyCauses.Width - SystemInformation.VerticalScrollBarWidth - SystemInformation.Border3DSize.Width
                .Columns("dgvSafetyCausesCol1").Width = Casuswidth
                .Columns("dgvSafetyCausesCol1").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .Columns("dgvSafetyCausesCol1").MinimumWidth = .Columns("dgvSafetyCausesCol1").Width
            End With
            With dgvSafetyTreatement
                .ColumnHeadersDefaultCellStyle = HeaderDefaultStyle
                .DefaultCellStyle = DefaultStyle
                .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
                .ShowCellToolTips = False
                Dim Casuswidth As Integer = dgvSafetyTreatement.Width - SystemInformation.VerticalScrollBarWidth - SystemInformation.Border3DSize.Width
                .Columns("dgvSafetyTreatementCol1").Width = Casuswidth
                .Columns("dgvSafetyTreatementCol1").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .Columns("dgvSafetyTreatementCol1").MinimumWidth = .Columns("dgvSafetyTreatementCol1").Width
            End With
        Else
            tcError.TabPages.Remove(TabPage3)
        End If
        ' When the change-version feature is enabled but, online, its GLB_user_use flag is off,
        ' entries 19 to 21 fall back to format ###0.0 and scale 0.2. OfflineSetAlm handles the
        ' offline case.
        If Not GLB_ErrorChangeVersion.Disabled AndAlso (fOnline And Not GLB_user_use(GLB_ErrorChangeVersion.Assort, GLB_ErrorChangeVersion.No)) Then
            'VRDB変更受信が有効でない場合は初期値
            For i As Integer = 19 To 21
                GLB_ErrorAdditionalInformation(i).Format = "###0.0"
                GLB_ErrorAdditionalInformation(i).Scale = 0.2
            Next
        End If

        ' Online, polling starts only once CsvFil reports that the error data is loaded. Offline,
        ' the history is decoded once, clearing and polling are disabled, and the current-alarm
        ' tab is removed, leaving the history tab selected.
        bDispFlag = False
        If fOnline Then

            If CsvFil.CSVFILEErrorDataLoaded Then Timer1.Enabled = True
        Else
            OfflineSetAlm()

            Timer1.Enabled = False
            ClearAlarm.Enabled = False
            ClearHistory.Enabled = False
            ClearSystemHistory.Enabled = False

            tcError.SelectTab("TabPage2")
            tcError.TabPages.Remove(TabPage1)
            Me.Activate()
        End If
        TimScrCap.Enabled = False

        Panaterm.ToolStrip1.Enabled = True

        ' MenuScreen and MnuClearSysHistory are disposed here, so their Click handlers cannot be
        ' reached after load.
        MenuScreen.Dispose()
        MnuClearSysHistory.Dispose()

    End Sub


    ''' <summary>
    ''' Stops both timers so no tick runs against a closed form, and detaches from Panaterm's File
    ''' menu. It also clears any communication-failure message this form put on the status bar and
    ''' closes a print-dialog owner that is still open.
    ''' </summary>
    Private Sub FrmAlm_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        If Timer1.Enabled Then Timer1.Enabled = False
        If TimScrCap.Enabled Then TimScrCap.Enabled = False
        RemoveHandler Panaterm.MnuFil.DropDownOpening, AddressOf MnuFil_Click
        If ComErrorSerial Then
            Panaterm.UpdStat("")
            ComErrorSerial = False
        End If
        Me.Visible = False
        If frmPrnDlgOwner IsNot Nothing Then
            frmPrnDlgOwner.Close()
            frmPrnDlgOwner = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Both timers stop before Close so that no tick fires during teardown.
    ''' </summary>
    Private Sub alm_end_Click()
        Timer1.Enabled = False
        TimScrCap.Enabled = False
        Close()
    End Sub

    ''' <summary>
    ''' Timer entry point for the redraw. bDispFlag makes it skip a cycle while a redraw is running
    ''' or a grid cell is pressed, so the selection is not replaced in the middle of a click.
    ''' </summary>
    Private Sub DispStatus()
        If bDispFlag Then Exit Sub
        bDispFlag = True

        DispAlarmWarningInfo()

        bDispFlag = False
    End Sub

    ''' <summary>
    ''' Offline-only display. When GLB_ChangeVerPrExist is set, entries 19 to 21 get their format
    ''' and scale back from GLB_ErrorAdditionalInfoBackup; otherwise they get the ###0.0 / 0.2
    ''' defaults. It then decodes the history and draws once, holding bDispFlag so no timer redraw
    ''' interleaves.
    ''' </summary>
    Public Sub OfflineSetAlm()
        If Not fOnline Then
            Me.bDispFlag = True

            If Not Glb0.GLB_ErrorChangeVersion.Disabled Then
                For i As Integer = 0 To 2
                    If Not GLB_ChangeVerPrExist Then
                        Glb0.GLB_ErrorAdditionalInformation(i + 19).Format = "###0.0"
                        Glb0.GLB_ErrorAdditionalInformation(i + 19).Scale = 0.2
                    Else
                        Glb0.GLB_ErrorAdditionalInformation(i + 19).Format = Glb0.GLB_ErrorAdditionalInfoBackup(i).Format
                        Glb0.GLB_ErrorAdditionalInformation(i + 19).Scale = Glb0.GLB_ErrorAdditionalInfoBackup(i).Scale
                    End If
                Next
            End If
            SetPastError()

            DispAlarmWarningInfo()

            Me.bDispFlag = False
        End If
    End Sub


    ''' <summary>
    ''' Attached to Panaterm's File menu in Load; the Clear submenu is usable only online.
    ''' </summary>
    Public Sub MnuFil_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        MnuClear.Enabled = fOnline
    End Sub
    ''' <summary>
    ''' The menu items forward to the same routines as the toolbar buttons.
    ''' </summary>
    Public Sub MnuClearGenZai_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuClearGenZai.Click
        CmdAlmClr_Click()
    End Sub
    Public Sub MnuClearHistory_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuClearHistory.Click
        CmdAlmAllClr_Click()
    End Sub
    Public Sub MnuClearSysHistory_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuClearSysHistory.Click
        CmdAlmSystemClr_Click()
    End Sub
    Public Sub MnuPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuPrint.Click
        CmdPrintAlarmClr_Click()
    End Sub
    ''' <summary>
    ''' The capture itself happens in TimScrCap_Tick, which disables the timer again after a single
    ''' capture.
    ''' </summary>
    Private Sub MenuScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuScreen.Click
        TimScrCap.Enabled = True

    End Sub
    Public Sub MnuAlarmHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuAlarmHelp.Click
        CmdInfomation_Click()
    End Sub
    ''' <summary>
    ''' Opening is cancelled whenever the owning menu item is disabled, which MnuFil_Click sets from
    ''' fOnline.
    ''' </summary>
    Private Sub DropDown_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs)
        Dim dropButton As ToolStripDropDown = TryCast(sender, ToolStripDropDown)
        If dropButton IsNot Nothing AndAlso dropButton.OwnerItem IsNot Nothing Then
            e.Cancel = Not dropButton.OwnerItem.Enabled
        End If
    End Sub

    ''' <summary>
    ''' Toolbar buttons are told apart by their control Name through late binding. Escape returns
    ''' before any other case runs.
    ''' </summary>
    Private Sub TBar_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAlarm.Click, ClearHistory.Click, PrintAlarm.Click, Escape.Click, ScreenCap.Click, tbInfo.Click
        Select Case sender.Name
            Case "Escape"
                alm_end_Click()
                Exit Sub
            Case "ClearAlarm"
                CmdAlmClr_Click()
            Case "ClearHistory"
                CmdAlmAllClr_Click()
            Case "ClearSystemHistory"
                CmdAlmSystemClr_Click()
            Case "PrintAlarm"
                CmdPrintAlarmClr_Click()
            Case "tbInfo"
                CmdInfomation_Click()
            Case "ScreenCap"
                TimScrCap.Enabled = True
        End Select
    End Sub


    ''' <summary>
    ''' Reads the current alarm state into the Glb0 globals, widest alarm-bit read first. It returns
    ''' False without reading when the port is locked, or as soon as any read fails. The exception
    ''' is a wide read that fails with flagAlarmErrChangeStatus set: that lowers ErrByteStatus and
    ''' falls through to the next narrower read in the same call. Example: if Byte64 is rejected
    ''' with the flag, a 32-byte read follows, and if that is rejected with the flag too, a 16-byte
    ''' read.
    ''' </summary>
    Private Function ReadStatus() As Boolean
        ReadStatus = False

        If Not COM_IsLock() Then
            '****アラーム情報の読み込み
            '初期エラーのモードによって読み込み方が代わる
            Dim flagAlarmErrChangeStatus As Boolean

            If ErrByteStatus = Glb0.ErrByte.Byte64 Then
                '64Byteモード
                flagAlarmErrChangeStatus = False
                If msdZ_cmd.MSDZ_RecvAlmInfoExt64(GLB_cmdSysParam, flagAlarmErrChangeStatus) = False Then
                    If Not flagAlarmErrChangeStatus Then Exit Function
                    '機能により 64モード非対応機種
                    If GLB_UserLevel = 3 Then lblError.Text = lblErrorText & lblErrorTextExt32
                    ErrByteStatus = Glb0.ErrByte.Byte32
                End If
            End If

            If ErrByteStatus = Glb0.ErrByte.Byte32 Then
                '32Byteモード
                flagAlarmErrChangeStatus = False
                If msdZ_cmd.MSDZ_RecvAlmInfoExt(GLB_cmdSysParam, flagAlarmErrChangeStatus) = False Then
                    If Not flagAlarmErrChangeStatus Then Exit Function
                    '機能により 32モード非対応機種
                    If GLB_UserLevel = 3 Then lblError.Text = lblErrorText
                    ErrByteStatus = Glb0.ErrByte.Byte16
                End If
            End If

            If ErrByteStatus = Glb0.ErrByte.Byte16 Then
                '16Byteモード
                If msdZ_cmd.MSDZ_RecvAlmInfo(GLB_cmdSysParam) = False Then Exit Function
            End If

            ' Error information slot 0 carries the current alarm's additional data. The
            ' safety-unit alarm is read only when the safety tab is shown, and every read must
            ' succeed for True.
            If msdZ_cmd.MSDZ_RecvErrInfo(GLB_cmdSysParam, 0) = False Then Exit Function
            If fSafetyDisp Then
                If msd_cmd.MSD_RecvSafetyUnitAlarm(False) = False Then
                    Exit Function
                End If
            End If

            ReadStatus = True
            '****アラーム情報の読み込み
        End If
    End Function


    '*****************************************************************************
    '&H1000010C: IDP_ALARM_NO1,IDP_ALARM_SUB_NO1
    '*****************************************************************************

    Private Sub SetPastError()
        ' Decodes the 14-entry alarm history ring in GLB_user_data(21, …). Index 0 holds the
        ' newest position (1 to 14), indexes 1 to 14 hold the alarm words and 15 to 28 the
        ' matching times. Walking backwards from the newest position fills GLB_ErrInfo entries 1
        ' to 14 newest first; position 3, for example, visits 3, 2, 1, 14, 13 and so on.
        Dim mid As Integer
        Dim i As Integer
        Dim Main As Integer, Sub_Renamed As Integer
        Dim Time As Integer

        mid = CInt(GLB_user_data(21, 0)) '前回の位置を取得

        GLB_ErrInfo.Initialize()

        For i = 1 To 14
            Dim AlmData As Integer = CInt(GLB_user_data(21, mid)) 'エラー種別
            Time = CInt(GLB_user_data(21, 14 + mid)) '発生時刻

            ' Words are decoded only for system-level users, or when the word is negative; other
            ' entries keep what GLB_ErrInfo.Initialize set. A negative word first has 32768 added.
            ' Bits 8 to 14 (mask 32512) then give the main number and the low byte the sub number.
            ' Example: -29439 + 32768 = 3329 (&H0D01) gives main 13, sub 1.
            If GLB_cmdSysParam = 1 OrElse AlmData < 0 Then
                '全てのアラームがあればメイン、サブを取得（拡張仕様）
                If AlmData < 0 Then AlmData += 32768
                Main = (AlmData And 32512) >> 8
                Sub_Renamed = AlmData And &HFF
                GLB_ErrInfo.AlmMain(i) = Main
                GLB_ErrInfo.AlmSub(i) = Sub_Renamed
                GLB_ErrInfo.AlmTime(i) = CStr(Time)
            End If

            ' Wrapping from 1 back to 14 keeps the walk inside the ring.
            mid = mid - 1
            If mid <= 0 Then mid = 14
        Next i

    End Sub

    ''' <summary>
    ''' One poll cycle. The timer is stopped on entry so DoEvents cannot start another tick inside
    ''' this one, and it is restarted on every path that keeps polling. A locked port retries after
    ''' 500 ms. A failed read calls ConnectErrorSerial and retries at the current interval, which is
    ''' 10 s once the failure is flagged. A good read clears a shown failure, redraws, and re-arms
    ''' at 500 ms times TIM_GetJiKanZyouSu().
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        If Me.Visible Then
            System.Windows.Forms.Application.DoEvents()
            ' Polling stops for good if the main window is closing this timer or an error close is
            ' pending; the timer is left disabled.
            If Panaterm.IsCloseGoing(Timer1) OrElse ErrorClose Then Exit Sub

            If COM_IsLock() Then
                Timer1.Interval = 500
                Timer1.Enabled = True
                Exit Sub
            End If
            If Not ReadStatus() Then
                ConnectErrorSerial()
                Timer1.Enabled = True
                Exit Sub
            Else
                If ComErrorSerial Then
                    Panaterm.UpdStat("")
                    ComErrorSerial = False
                End If
            End If
            If Me.Visible Then
                DispStatus()
                Timer1.Interval = CInt(500 * TIM_GetJiKanZyouSu())
                ' Switching Enabled off and on restarts the countdown with the new interval.
                Timer1.Enabled = False
                Timer1.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' One-shot tick: it disables itself, passes the form's size, position and window state to
    ''' GetScreen, and assigns the returned size back to the form.
    ''' </summary>
    Private Sub TimScrCap_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimScrCap.Tick
        TimScrCap.Enabled = False
        Dim size As System.Drawing.Size = Me.Size
        Dim pos = Me.Location
        Dim dy As Integer = pos.Y
        Dim dx As Integer = pos.X
        GetScreen(size, dy, dx, Me.WindowState)
        pos.X = dx : pos.Y = dy
        Me.Size = size
    End Sub

    ''' <summary>
    ''' Called from outside when the connection drops. It stops polling and sets ComError so that
    ''' grid updates return early.
    ''' </summary>
    Public Sub ConnectError()
        ComError = True
        Timer1.Enabled = False
    End Sub

    ''' <summary>
    ''' Acts only when GLB_ComEnable is 0. It flags the serial failure, pins a failure message on
    ''' Panaterm's status bar and slows polling to 10 s. The next successful ReadStatus clears both
    ''' the message and the flag.
    ''' </summary>
    Private Sub ConnectErrorSerial()
        If GLB_ComEnable = 0 Then
            ComErrorSerial = True

            Panaterm.UpdStatFix(GLB15.rm.GetString("CommunicationFailed"))
            Timer1.Interval = 10000
        End If
    End Sub

    ''' <summary>
    ''' Called when the connection returns. It recomputes ErrByteStatus from the bit-definition
    ''' count as Load does, so a width lowered by the ReadStatus fallback is tried again, then
    ''' clears ComError and restarts polling.
    ''' </summary>
    Public Sub ConnectResume()
        If GLB_ErrorBitDefinition.Length > 256 Then
            If GLB_UserLevel = 3 Then
                lblError.Text = lblErrorText & lblErrorTextExt64
            End If
            ErrByteStatus = Glb0.ErrByte.Byte64
        ElseIf GLB_ErrorBitDefinition.Length > 128 Then
            If GLB_UserLevel = 3 Then
                lblError.Text = lblErrorText & lblErrorTextExt32
            End If
            ErrByteStatus = Glb0.ErrByte.Byte32
        Else
            ErrByteStatus = Glb0.ErrByte.Byte16
        End If

        ComError = False
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Stops polling and closes the form when the connection is ended.
    ''' </summary>
    Public Sub ConnectEnd()
        Timer1.Enabled = False
        Close()
    End Sub

    ''' <summary>
    ''' Redraws every list from GLB_ErrInfo and the related globals: current alarm and active alarm
    ''' bits, current-alarm information, current warning and active warning bits, history, and the
    ''' safety code. Each list grows row by row and is then trimmed with RowCount, so rows left from
    ''' a previous redraw disappear. Any point that would add a row abandons the whole redraw if
    ''' ComError is set.
    ''' </summary>
    Private Sub DispAlarmWarningInfo()
        Dim ErrName As String = ""
        Dim Err_code As String = ""

        If ComError Then Exit Sub

        'アラーム情報の表示
        '最新のアラームを表示
        If dgvError.RowCount < 1 Then
            If ComError Then
                Exit Sub
            Else
                dgvError.Rows.Add()
            End If
        End If
        ' Row 0 always holds the current alarm, highlighted light yellow. An unknown main/sub pair
        ' shows the not-defined text with the raw code, for example 12.3.
        If GetErrData("sub", GLB_ErrInfo.AlmMain(0), GLB_ErrInfo.AlmSub(0), ErrName, Err_code) Then
            dgvError.Rows(0).Cells("dgvErrorCol1").Value = ErrName
            dgvError.Rows(0).Cells("dgvErrorCol2").Value = Err_code
            dgvError.Rows(0).DefaultCellStyle.BackColor = System.Drawing.Color.LightYellow
        Else
            dgvError.Rows(0).Cells("dgvErrorCol1").Value = GLB15.rm.GetString("FrmAlm_FrmAlm_NotDefinedError").ToString()
            dgvError.Rows(0).Cells("dgvErrorCol2").Value = GLB_ErrInfo.AlmMain(0).ToString() & "." & GLB_ErrInfo.AlmSub(0).ToString()
            dgvError.Rows(0).DefaultCellStyle.BackColor = System.Drawing.Color.LightYellow
        End If
        ' Each set bit in each AlmBit byte maps to definition index byte * 8 + bit; AlmBit(2) =
        ' &H05, for example, sets bits 0 and 2 and gives indexes 16 and 18. Definitions with No =
        ' 0 are skipped, as are codes equal to row 0, so the current alarm is not listed twice.
        Dim num_error As Integer = 1
        Dim buf As Integer = GLB_ErrInfo.AlmBit.Length - 1
        Dim i As Integer
        For i = 0 To buf
            If (GLB_ErrInfo.AlmBit(i) And &HFF) <> 0 Then
                Dim j As Integer
                For j = 0 To 7
                    If (GLB_ErrInfo.AlmBit(i) >> j And 1) Then
                        Dim err_bit As Integer = i * 8 + j
                        If CDbl(GLB_ErrorBitDefinition(err_bit).No) Then
                            If GetErrData("main", CInt(GLB_ErrorBitDefinition(err_bit).No), CInt(GLB_ErrorBitDefinition(err_bit).SubNo), ErrName, Err_code) Then
                                '現在アラームコードは最新のアラームの一覧には表示しない
                                If Err_code <> dgvError.Rows(0).Cells("dgvErrorCol2").Value Then
                                    If num_error + 1 > dgvError.RowCount Then
                                        If ComError Then
                                            Exit Sub
                                        Else
                                            dgvError.Rows.Add()
                                        End If

                                    End If
                                    dgvError.Rows(num_error).Cells("dgvErrorCol1").Value = ErrName
                                    dgvError.Rows(num_error).Cells("dgvErrorCol2").Value = Err_code
                                    num_error = num_error + 1
                                End If
                            End If
                        End If
                    End If
                Next j
            End If
        Next i
        ' The grid is trimmed to the rows written in this pass. On the first pass, with no
        ' remembered row, the current row's causes are shown. Afterwards the remembered row is
        ' reselected and its causes refreshed; it is reset to 0 if the list shrank below it.
        dgvError.RowCount = num_error
        If GLB_dgvErrorRow = -1 And dgvError.RowCount > 0 Then
            Dim eMessage As New System.Windows.Forms.DataGridViewCellEventArgs(0, dgvError.CurrentRow.Index)
            SetDgvErrorCasus(dgvError, eMessage)
        End If
        If dgvError.RowCount = 0 Then
            GLB_dgvErrorRow = -1
        ElseIf GLB_dgvErrorRow > dgvError.RowCount - 1 Then
            GLB_dgvErrorRow = 0
        End If
        If GLB_dgvErrorRow <> -1 Then
            dgvError.Rows(GLB_dgvErrorRow).Selected = True
            Dim eMessage As New System.Windows.Forms.DataGridViewCellEventArgs(0, GLB_dgvErrorRow)
            SetDgvErrorCasus(dgvError, eMessage)
        End If

        ' Err_code here holds the code from the last successful GetErrData call above, or stays
        ' empty if none matched. The value "0.0" clears the current-alarm information grid. Any
        ' other value grows the grid to one row per GLB_ErrorAdditionalInformation entry and
        ' writes each name, formatted value and unit.
        If Err_code <> "0.0" Then
            'アラーム時表示数とリストの行数を合わせる
            buf = Glb0.GLB_ErrorAdditionalInformation.Length
            If buf > dgvNowErrorInfo.RowCount Then
                If ComError Then
                    Exit Sub
                Else
                    dgvNowErrorInfo.RowCount = buf
                End If
            End If
            'アラーム時表示
            buf = buf - 1
            For i = 0 To buf
                dgvNowErrorInfo.Rows(i).Cells("dgvNowErrorInfoCol1").Value = Glb0.GLB_ErrorAdditionalInformation(i).Name
                dgvNowErrorInfo.Rows(i).Cells("dgvNowErrorInfoCol2").Value = Format(Glb0.GLB_ErrorAdditionalInformation(i).Value, GLB_ErrorAdditionalInformation(i).Format)
                dgvNowErrorInfo.Rows(i).Cells("dgvNowErrorInfoCol3").Value = Glb0.GLB_ErrorAdditionalInformation(i).Unit
            Next i
        Else
            dgvNowErrorInfo.Rows.Clear()
        End If

        'ワーニング情報の表示
        '最新のワーニングを表示
        If dgvWarning.RowCount < 1 Then
            If ComError Then
                Exit Sub
            Else
                dgvWarning.Rows.Add()
            End If
        End If
        ' The current warning WrnNo goes to row 0. After the search, i > buf means no explanation
        ' matched, because a For loop that ends without Exit For leaves its counter one past the
        ' end.
        buf = Glb0.GLB_WarningExplanation.Length - 1
        For i = 0 To buf
            If Glb0.GLB_WarningExplanation(i).No = GLB_ErrInfo.WrnNo Then
                dgvWarning.Rows(0).Cells("dgvWarningCol1").Value = Glb0.GLB_WarningExplanation(i).Name
                dgvWarning.Rows(0).Cells("dgvWarningCol2").Value = uty.UTY_Hex2(Glb0.GLB_WarningExplanation(i).No)
                Exit For
            End If
        Next i
        If i > buf Then
            dgvWarning.Rows(0).Cells("dgvWarningCol1").Value = GLB15.rm.GetString("FrmAlm_FrmAlm_NotDefinedWarning").ToString()
            dgvWarning.Rows(0).Cells("dgvWarningCol2").Value = uty.UTY_Hex2(GLB_ErrInfo.WrnNo)
        End If
        ' Active warning bits map through GLB_WarningDefinition(byte * 8 + bit).No. Zero numbers,
        ' and the code already in row 0, are skipped. Codes are compared and shown as the text
        ' from uty.UTY_Hex2, which SetDgvErrorCasus parses back as hexadecimal.
        num_error = 1
        buf = GLB_ErrInfo.WrnBit.Length - 1
        For i = 0 To buf
            If (GLB_ErrInfo.WrnBit(i) And &HFF) <> 0 Then
                For j As Integer = 0 To 7
                    If (GLB_ErrInfo.WrnBit(i) >> j And 1) Then
                        Dim err_bit As Integer = CInt(GLB_WarningDefinition(i * 8 + j).No)
                        If (err_bit <> 0) And (dgvWarning.Rows(0).Cells("dgvWarningCol2").Value <> uty.UTY_Hex2(err_bit)) Then
                            If num_error + 1 > dgvWarning.RowCount Then
                                If ComError Then
                                    Exit Sub
                                Else
                                    dgvWarning.Rows.Add()
                                End If

                            End If
                            Dim m As Integer
                            For m = 0 To Glb0.GLB_WarningExplanation.Length - 1
                                If Glb0.GLB_WarningExplanation(m).No = err_bit Then
                                    dgvWarning.Rows(num_error).Cells("dgvWarningCol1").Value = Glb0.GLB_WarningExplanation(m).Name
                                    dgvWarning.Rows(num_error).Cells("dgvWarningCol2").Value = uty.UTY_Hex2(err_bit)
                                    Exit For
                                End If
                            Next m
                            ' Same end-of-loop test as above: no explanation exists for this
                            ' number.
                            If m >= Glb0.GLB_WarningExplanation.Length Then
                                dgvWarning.Rows(num_error).Cells("dgvWarningCol1").Value = GLB15.rm.GetString("FrmAlm_FrmAlm_NotDefinedWarning").ToString()
                                dgvWarning.Rows(num_error).Cells("dgvWarningCol2").Value = uty.UTY_Hex2(err_bit)
                            End If
                            num_error = num_error + 1
                        End If
                    End If
                Next j
            End If
        Next i
        dgvWarning.RowCount = num_error
        If GLB_dgvWarningRow = -1 And dgvWarning.RowCount > 0 Then
            Dim eMessage As New System.Windows.Forms.DataGridViewCellEventArgs(0, dgvWarning.CurrentRow.Index)
            SetDgvErrorCasus(dgvWarning, eMessage)
        End If
        If dgvWarning.RowCount = 0 Then
            GLB_dgvWarningRow = -1
        ElseIf GLB_dgvWarningRow > dgvWarning.RowCount - 1 Then
            GLB_dgvWarningRow = 0
        End If
        If GLB_dgvWarningRow <> -1 Then
            dgvWarning.Rows(GLB_dgvWarningRow).Selected = True
            Dim eMessage As New System.Windows.Forms.DataGridViewCellEventArgs(0, GLB_dgvWarningRow)
            SetDgvErrorCasus(dgvWarning, eMessage)
        End If

        ' History lists the GLB_ErrInfo entries from index 1 on, since index 0 is the current
        ' alarm, and skips pairs that are both zero. Column 1 keeps the history index, so the
        ' numbering can have gaps. Time is the stored value times 0.5; for example, 7 shows as
        ' 3.5.
        num_error = 0
        buf = GLB_ErrInfo.AlmMain.Length - 1
        For i = 1 To buf

            If Not (GLB_ErrInfo.AlmMain(i) = 0 And GLB_ErrInfo.AlmSub(i) = 0) Then
                Dim name As String = GLB15.rm.GetString("FrmAlm_FrmAlm_NotDefinedError").ToString()
                Dim j As Integer
                For j = 0 To Glb0.GLB_ErrorExplanationSub.Length - 1
                    If (Glb0.GLB_ErrorExplanationSub(j).No = GLB_ErrInfo.AlmMain(i)) And (Glb0.GLB_ErrorExplanationSub(j).SubNo = GLB_ErrInfo.AlmSub(i)) Then
                        name = Glb0.GLB_ErrorExplanationSub(j).Name
                        Exit For
                    End If
                Next j
                If num_error + 1 > dgvPastError.RowCount Then
                    If ComError Then
                        Exit Sub
                    Else
                        dgvPastError.Rows.Add()
                    End If
                End If
                dgvPastError.Rows(num_error).Cells("dgvPastErrorCol1").Value = CStr(i)
                dgvPastError.Rows(num_error).Cells("dgvPastErrorCol2").Value = name
                dgvPastError.Rows(num_error).Cells("dgvPastErrorCol3").Value = CStr(GLB_ErrInfo.AlmMain(i)) & "." & CStr(GLB_ErrInfo.AlmSub(i))
                dgvPastError.Rows(num_error).Cells("dgvPastErrorCol4").Value = CStr(CDbl(GLB_ErrInfo.AlmTime(i)) * 0.5)
                num_error = num_error + 1
            End If
        Next i
        dgvPastError.RowCount = num_error
        ' With no remembered history row, the first row is made current and its details shown.
        ' With no rows at all, the cause and information grids are cleared.
        If GLB_dgvPastErrorRow = -1 And dgvPastError.RowCount > 0 Then
            dgvPastError.CurrentCell = dgvPastError.Rows(0).Cells(0)
            Dim enessage As New System.Windows.Forms.DataGridViewCellEventArgs(0, dgvPastError.CurrentRow.Index)
            SetDgvErrorCasus(dgvPastError, enessage)
        End If
        If dgvPastError.RowCount = 0 Then
            GLB_dgvPastErrorRow = -1
        ElseIf GLB_dgvPastErrorRow > dgvPastError.RowCount - 1 Then
            GLB_dgvPastErrorRow = 0
        End If
        If GLB_dgvPastErrorRow <> -1 Then
            dgvPastError.Rows(GLB_dgvPastErrorRow).Selected = True
            Dim enessage As New System.Windows.Forms.DataGridViewCellEventArgs(0, GLB_dgvPastErrorRow)
            SetDgvErrorCasus(dgvPastError, enessage)
        Else
            dgvPastErrorCasus.Rows.Clear()
            dgvPastErrorInfo.Rows.Clear()
        End If
        If fSafetyDisp Then
            ' The safety code is shown as its last five hex digits, padded with zeros (&H1A3 gives
            ' 001A3). It is matched against GLB_SafetyExplanation entries 0 through
            ' GLB_SafetyExplanationCount inclusive.
            Dim SafeErrCode As Integer = GLB_SafetyUnitInfo(0).Value
            Dim SafeErrNo As Integer = -1
            Dim errorCode As String = ""
            dgvSafetyCauses.SuspendLayout()
            dgvSafetyTreatement.SuspendLayout()
            buf = GLB_SafetyExplanationCount
            errorCode = Strings.Right("00000" & Hex(SafeErrCode), 5)

            For i = 0 To buf
                If errorCode = GLB_SafetyExplanation(i).Code Then
                    SafeErrNo = i
                    Exit For
                End If
            Next

            lblSafetyCode.Text = errorCode
            ' Setting RowCount to 0 and then 1 leaves exactly one fresh row for the cause text and
            ' one for the remedy text.
            dgvSafetyCauses.RowCount = 0
            dgvSafetyCauses.RowCount = 1
            dgvSafetyTreatement.RowCount = 0
            dgvSafetyTreatement.RowCount = 1
            If SafeErrNo > -1 Then
                lblSafetyMessage.Text = GLB_SafetyExplanation(SafeErrNo).Message
                dgvSafetyCauses.Rows(0).Cells("dgvSafetyCausesCol1").Value = GLB_SafetyExplanation(SafeErrNo).Casus
                dgvSafetyTreatement.Rows(0).Cells("dgvSafetyTreatementCol1").Value = GLB_SafetyExplanation(SafeErrNo).Remedy
            Else
                lblSafetyMessage.Text = GLB15.rm.GetString("FrmAlm_FrmAlm_NotDefinedError")
                dgvSafetyCauses.Rows(0).Cells("dgvSafetyCausesCol1").Value = GLB15.rm.GetString("FrmAlm_FrmAlm_NotDefinedErrorCasus")
                dgvSafetyTreatement.Rows(0).Cells("dgvSafetyTreatementCol1").Value = GLB15.rm.GetString("FrmAlm_FrmAlm_NotDefinedDispose")
            End If
            dgvSafetyCauses.ResumeLayout()
            dgvSafetyTreatement.ResumeLayout()
        End If

    End Sub


    ''' <summary>
    ''' Looks up an error by main and sub number in GLB_ErrorExplanationSub. On the first match it
    ''' sets ErrName and ErrCode and returns True; otherwise both are left untouched. In "sub" mode
    ''' ErrCode is built from GLB_ErrInfo's current alarm, not from the arguments; in "main" mode it
    ''' comes from the matched entry. Any other Mode returns False.
    ''' </summary>
    Public Function GetErrData(ByVal Mode As String, ByVal No As Integer, ByVal SubNo As Integer, ByRef ErrName As String, ByRef ErrCode As String) As Boolean
        Dim i As Integer

        GetErrData = False

        Select Case Mode
            Case "sub"
                For i = 0 To Glb0.GLB_ErrorExplanationSub.Length - 1
                    If Glb0.GLB_ErrorExplanationSub(i).No = No And Glb0.GLB_ErrorExplanationSub(i).SubNo = SubNo Then
                        ErrName = Glb0.GLB_ErrorExplanationSub(i).Name
                        ErrCode = Glb0.GLB_ErrInfo.AlmMain(0).ToString + "." + Glb0.GLB_ErrInfo.AlmSub(0).ToString
                        GetErrData = True
                        Exit For
                    End If
                Next i

            Case "main"
                For i = 0 To Glb0.GLB_ErrorExplanationSub.Length - 1
                    If (Glb0.GLB_ErrorExplanationSub(i).No = No And Glb0.GLB_ErrorExplanationSub(i).SubNo = SubNo) Then
                        ErrName = Glb0.GLB_ErrorExplanationSub(i).Name
                        ErrCode = Glb0.GLB_ErrorExplanationSub(i).No.ToString + "." + Glb0.GLB_ErrorExplanationSub(i).SubNo.ToString
                        GetErrData = True
                        Exit For
                    End If
                Next i
        End Select


    End Function


    ''' <summary>
    ''' Fills the cause/remedy grid for the clicked or entered row of the error, warning or history
    ''' list. It records that row as the list's remembered selection and holds bDispFlag while
    ''' filling. Header rows (negative index) are ignored.
    ''' </summary>
    Private Sub SetDgvErrorCasus(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvWarning.CellClick, dgvWarning.CellEnter, dgvError.CellClick, dgvError.CellEnter, dgvPastError.CellClick, dgvPastError.CellEnter
        Dim Main As Integer = 0, sub_no As Integer = 0
        Dim err_buf() As String, line As Integer
        If ComError Then Exit Sub

        If e.RowIndex < 0 Then Exit Sub
        bDispFlag = True
        ' The grids' Tag values must equal these names, otherwise nothing is filled.
        Select Case sender.tag
            Case "dgvError"
                GLB_dgvErrorRow = e.RowIndex
                ' A row showing the not-defined text gets one row of generic cause and remedy
                ' text. Otherwise the main.sub code in column 2 is split at the dot, and the
                ' explanation's Casus/Dispose pairs are copied until both are empty. RowCount then
                ' drops rows left from a longer earlier explanation; with no matching explanation
                ' the grid stays as it was.
                If dgvError.Rows(e.RowIndex).Cells("dgvErrorCol1").Value = rm.GetString("FrmAlm_FrmAlm_NotDefinedError").ToString() Then
                    dgvErrorCasus.RowCount = 0
                    dgvErrorCasus.Rows.Add()
                    dgvErrorCasus.Rows(0).Cells("dgvErrorCasusCol1").Value = rm.GetString("FrmAlm_FrmAlm_NotDefinedErrorCasus").ToString()
                    dgvErrorCasus.Rows(0).Cells("dgvErrorCasusCol2").Value = rm.GetString("FrmAlm_FrmAlm_NotDefinedDispose").ToString()
                    dgvErrorCasus.AutoResizeRow(0)
                Else
                    err_buf = Split(CType(dgvError.Rows(e.RowIndex).Cells("dgvErrorCol2").Value, String), ".")
                    If err_buf.Length >= 1 And err_buf(0) <> "" Then Main = CInt(Val(err_buf(0)))
                    If err_buf.Length >= 2 Then sub_no = CInt(err_buf(1))
                    For line = 0 To Glb0.GLB_ErrorExplanationSub.Length - 1
                        If (Glb0.GLB_ErrorExplanationSub(line).No = Main And Glb0.GLB_ErrorExplanationSub(line).SubNo = sub_no) Then
                            Dim i As Integer = 0
                            Do
                                If Glb0.GLB_ErrorExplanationSub(line).Casus(i) = "" And Glb0.GLB_ErrorExplanationSub(line).Dispose(i) = "" Then
                                    Exit Do
                                Else
                                    If i + 1 > dgvErrorCasus.RowCount Then
                                        If ComError Then
                                            Exit Sub
                                        Else
                                            dgvErrorCasus.Rows.Add()
                                        End If
                                    End If
                                    dgvErrorCasus.Rows(i).Cells("dgvErrorCasusCol1").Value = Glb0.GLB_ErrorExplanationSub(line).Casus(i)
                                    dgvErrorCasus.Rows(i).Cells("dgvErrorCasusCol2").Value = Glb0.GLB_ErrorExplanationSub(line).Dispose(i)
                                    dgvErrorCasus.AutoResizeRow(i)
                                End If
                                i = i + 1
                            Loop
                            dgvErrorCasus.RowCount = i
                            Exit For
                        End If
                    Next line
                End If
            Case "dgvWarning"
                GLB_dgvWarningRow = e.RowIndex
                If dgvWarning.Rows(e.RowIndex).Cells("dgvWarningCol1").Value = rm.GetString("FrmAlm_FrmAlm_NotDefinedWarning").ToString() Then
                    dgvWarningCasus.RowCount = 0
                    dgvWarningCasus.Rows.Add()
                    dgvWarningCasus.Rows(0).Cells("dgvWarningCasusCol1").Value = rm.GetString("FrmAlm_FrmAlm_NotDefinedWarningCasus").ToString()
                    dgvWarningCasus.Rows(0).Cells("dgvWarningCasusCol2").Value = rm.GetString("FrmAlm_FrmAlm_NotDefinedDispose").ToString()
                    dgvWarningCasus.AutoResizeRow(0)
                Else
                    ' Warning codes are hexadecimal text, so "&H" is prepended before Val converts
                    ' them; "1A", for example, becomes 26.
                    Main = CInt(Val("&H" & dgvWarning.Rows(e.RowIndex).Cells("dgvWarningCol2").Value))
                    For line = 0 To Glb0.GLB_WarningExplanation.Length - 1
                        If Glb0.GLB_WarningExplanation(line).No = Main Then
                            Dim i As Integer = 0
                            Do
                                If Glb0.GLB_WarningExplanation(line).Casus(i) = "" And Glb0.GLB_WarningExplanation(line).Dispose(i) = "" Then
                                    Exit Do
                                Else
                                    If i + 1 > dgvWarningCasus.RowCount Then
                                        If ComError Then
                                            Exit Sub
                                        Else
                                            dgvWarningCasus.Rows.Add()
                                        End If
                                    End If
                                    dgvWarningCasus.Rows(i).Cells("dgvWarningCasusCol1").Value = Glb0.GLB_WarningExplanation(line).Casus(i)
                                    dgvWarningCasus.Rows(i).Cells("dgvWarningCasusCol2").Value = Glb0.GLB_WarningExplanation(line).Dispose(i)
                                    dgvWarningCasus.AutoResizeRow(i)
                                End If
                                i = i + 1
                            Loop
                            dgvWarningCasus.RowCount = i
                            Exit For
                        End If
                    Next line
                End If

            Case "dgvPastError"
                GLB_dgvPastErrorRow = e.RowIndex '選択している行を覚えて置く
                ' History rows take their code from column 3, with the same fill rules as the
                ' error case.
                If dgvPastError.Rows(e.RowIndex).Cells("dgvPastErrorCol2").Value = (rm.GetString("FrmAlm_FrmAlm_NotDefinedError")).ToString() Then
                    dgvPastErrorCasus.RowCount = 0
                    dgvPastErrorCasus.Rows.Add()
                    dgvPastErrorCasus.Rows(0).Cells("dgvPastErrorCasusCol1").Value = rm.GetString("FrmAlm_FrmAlm_NotDefinedErrorCasus").ToString()
                    dgvPastErrorCasus.Rows(0).Cells("dgvPastErrorCasusCol2").Value = rm.GetString("FrmAlm_FrmAlm_NotDefinedDispose").ToString()
                    dgvPastErrorCasus.AutoResizeRow(0)
                Else
                    err_buf = Split(CType(dgvPastError.Rows(e.RowIndex).Cells("dgvPastErrorCol3").Value, String), ".")
                    If err_buf.Length >= 1 And err_buf(0) <> "" Then Main = CInt(err_buf(0))
                    If err_buf.Length >= 2 Then sub_no = CInt(err_buf(1))
                    For line = 0 To Glb0.GLB_ErrorExplanationSub.Length - 1
                        If (Glb0.GLB_ErrorExplanationSub(line).No = Main And Glb0.GLB_ErrorExplanationSub(line).SubNo = sub_no) Then
                            Dim i As Integer = 0
                            Do
                                If Glb0.GLB_ErrorExplanationSub(line).Casus(i) = "" And Glb0.GLB_ErrorExplanationSub(line).Dispose(i) = "" Then
                                    Exit Do
                                Else
                                    If i + 1 > dgvPastErrorCasus.RowCount Then
                                        If ComError Then
                                            Exit Sub
                                        Else
                                            dgvPastErrorCasus.Rows.Add()
                                        End If
                                    End If
                                    dgvPastErrorCasus.Rows(i).Cells("dgvPastErrorCasusCol1").Value = Glb0.GLB_ErrorExplanationSub(line).Casus(i)
                                    dgvPastErrorCasus.Rows(i).Cells("dgvPastErrorCasusCol2").Value = Glb0.GLB_ErrorExplanationSub(line).Dispose(i)
                                    dgvPastErrorCasus.AutoResizeRow(i)
                                End If
                                i = i + 1
                            Loop
                            dgvPastErrorCasus.RowCount = i
                            Exit For
                        End If
                    Next line

                End If
                ' Only the first three history rows have additional information. Online, slot
                ' RowIndex + 1 is read unless a serial failure is flagged, and a failed read flags
                ' it and clears the grid. Offline, the values are rebuilt from GLB_user_data(22,
                ' …) with the same ring mapping and voltage rounding as the print routine. Rows 3
                ' and beyond clear the grid.
                If e.RowIndex >= 0 And e.RowIndex <= 2 Then

                    If fOnline Then
                        If Not ComErrorSerial Then
                            If msdZ_cmd.MSDZ_RecvErrInfo(GLB_cmdSysParam, CShort(e.RowIndex + 1)) Then
                                'アラーム時情報 表示
                                For line = 0 To Glb0.GLB_ErrorAdditionalInformation.Length - 1
                                    If line + 1 > dgvPastErrorInfo.RowCount Then
                                        If ComError Then
                                            Exit Sub
                                        Else
                                            dgvPastErrorInfo.Rows.Add()
                                        End If
                                    End If
                                    dgvPastErrorInfo.Rows(line).Cells("dgvPastErrorInfoCol1").Value = Glb0.GLB_ErrorAdditionalInformation(line).Name
                                    dgvPastErrorInfo.Rows(line).Cells("dgvPastErrorInfoCol2").Value = Format(Glb0.GLB_ErrorAdditionalInformation(line).Value, GLB_ErrorAdditionalInformation(line).Format)
                                    dgvPastErrorInfo.Rows(line).Cells("dgvPastErrorInfoCol3").Value = Glb0.GLB_ErrorAdditionalInformation(line).Unit
                                Next line
                                dgvPastErrorInfo.RowCount = line
                            Else
                                ConnectErrorSerial()
                                dgvPastErrorInfo.Rows.Clear()
                            End If
                        Else
                            dgvPastErrorInfo.Rows.Clear()
                        End If
                    Else
                        ' Here k runs 1 to 3 and HisAddr uses k - 1. For example,
                        ' GLB_user_data(22, 0) = 1 with row 1 gives k = 0 + 3 = 3 and HisAddr 72.
                        Dim k As Integer = CInt(GLB_user_data(22, 0) - e.RowIndex)
                        If k <= 0 Then k = k + 3
                        Dim HisAddr As Integer = 2 + 35 * (k - 1) 'ここが位置の場所
                        For line = 0 To Glb0.GLB_ErrorAdditionalInformation.Length - 1
                            If line + 1 > dgvPastErrorInfo.RowCount Then
                                dgvPastErrorInfo.Rows.Add()
                            End If
                            If Glb0.GLB_MatchFrameType.ALM AndAlso Glb0.GLB_ErrorAdditionalInformation(line).Unit = "V" AndAlso Glb0.GLB_ErrorAdditionalInformation(line).Scale = 1 Then
                                Glb0.GLB_ErrorAdditionalInformation(line).Value = Math.Round(Glb0.GLB_user_data(22, HisAddr + line) * Glb0.GLB_ErrorAdditionalInformation(line).Scale * Glb0.GLB_MatchFrame.scale, MidpointRounding.AwayFromZero)
                            Else
                                Glb0.GLB_ErrorAdditionalInformation(line).Value = Glb0.GLB_user_data(22, HisAddr + line) * Glb0.GLB_ErrorAdditionalInformation(line).Scale
                            End If

                            dgvPastErrorInfo.Rows(line).Cells("dgvPastErrorInfoCol1").Value = Glb0.GLB_ErrorAdditionalInformation(line).Name
                            dgvPastErrorInfo.Rows(line).Cells("dgvPastErrorInfoCol2").Value = Format(Glb0.GLB_ErrorAdditionalInformation(line).Value, GLB_ErrorAdditionalInformation(line).Format)
                            dgvPastErrorInfo.Rows(line).Cells("dgvPastErrorInfoCol3").Value = Glb0.GLB_ErrorAdditionalInformation(line).Unit
                        Next line
                        dgvPastErrorInfo.RowCount = line
                    End If
                Else
                    dgvPastErrorInfo.Rows.Clear()
                End If

        End Select
        bDispFlag = False
    End Sub

    ''' <summary>
    ''' On resize the two columns are split evenly again using the Load formula, and row heights are
    ''' recomputed for the new wrap width; an empty grid is left alone.
    ''' </summary>
    Private Sub dgvErrorCasus_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvErrorCasus.Resize
        If dgvErrorCasus.Rows.Count <> 0 Then
            Dim eWidth As Integer = CInt((dgvErrorCasus.Width - SystemInformation.VerticalScrollBarWidth) / 2 - SystemInformation.Border3DSize.Width)
            dgvErrorCasus.Columns("dgvErrorCasusCol1").Width = eWidth
            dgvErrorCasus.Columns("dgvErrorCasusCol2").Width = eWidth
            dgvErrorCasus.AutoResizeRows()
        End If
    End Sub

    ''' <summary>
    ''' Same even split and row refit for the warning cause grid.
    ''' </summary>
    Private Sub dgvWarningCasus_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvWarningCasus.Resize
        If dgvWarningCasus.Rows.Count <> 0 Then
            Dim eWidth As Integer = CInt((dgvWarningCasus.Width - SystemInformation.VerticalScrollBarWidth) / 2 - SystemInformation.Border3DSize.Width)
            dgvWarningCasus.Columns("dgvWarningCasusCol1").Width = eWidth
            dgvWarningCasus.Columns("dgvWarningCasusCol2").Width = eWidth
            dgvWarningCasus.AutoResizeRows()
        End If
    End Sub

    ''' <summary>
    ''' Same even split and row refit for the history cause grid.
    ''' </summary>
    Private Sub dgvPastErrorCasus_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvPastErrorCasus.Resize
        If dgvPastErrorCasus.Rows.Count <> 0 Then
            Dim eWidth As Integer = CInt((dgvPastErrorCasus.Width - SystemInformation.VerticalScrollBarWidth) / 2 - SystemInformation.Border3DSize.Width)
            dgvPastErrorCasus.Columns("dgvPastErrorCasusCol1").Width = eWidth
            dgvPastErrorCasus.Columns("dgvPastErrorCasusCol2").Width = eWidth
            dgvPastErrorCasus.AutoResizeRows()
        End If
    End Sub

    ''' <summary>
    ''' Pressing a cell suspends timer redraws until the button is released or the cell is left, so
    ''' the list does not change under the pointer.
    ''' </summary>
    Private Sub dgvError_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvPastError.CellMouseDown, dgvError.CellMouseDown, dgvWarning.CellMouseDown
        bDispFlag = True
    End Sub

    Private Sub dgvError_CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvPastError.CellMouseUp, dgvError.CellMouseUp, dgvWarning.CellMouseUp
        bDispFlag = False
    End Sub
    Private Sub dgvPastError_RowLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvPastError.CellLeave, dgvError.CellLeave, dgvWarning.CellLeave
        bDispFlag = False
    End Sub
    ''' <summary>
    '''　アラーム/ワーニングの表の幅の調整用 アラーム表サイズ（縦）で調整
    ''' </summary>
    Private Sub SplitContainer3_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplitContainer3.SplitterMoved
        'アラーム表サイズ（縦）の調整
        If SplitContainer15.Height = SplitContainer3.Height AndAlso SplitContainer15.SplitterDistance <> SplitContainer3.SplitterDistance Then SplitContainer15.SplitterDistance = SplitContainer3.SplitterDistance
    End Sub
    ''' <summary>
    '''　アラーム/ワーニングの表の幅の調整用 エラー内容表サイズ（縦）で調整
    ''' </summary>
    Private Sub SplitContainer15_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplitContainer15.SplitterMoved
        'アラーム表サイズ（縦）の調整
        If SplitContainer3.Height = SplitContainer15.Height AndAlso SplitContainer3.SplitterDistance <> SplitContainer15.SplitterDistance Then SplitContainer3.SplitterDistance = SplitContainer15.SplitterDistance
    End Sub
End Class

End Namespace
