' Lets the user pick a USB-connected amplifier, or no drive, and records the choice in shared
' globals. Scans run on load, on F5, from the update button, from ConnectEnd and after a failed
' OK. Each scan goes through USbRecognition, which clears the grid and has DispSelectAmp probe amp
' numbers 0 to 255 through GetSelectAmpInfo. That function opens each amp raw, reads its model and
' serial numbers, tests whether it can be locked, and closes it again. Listed rows are coloured by
' status, and SelectSet reads those colours back to decide which buttons to enable. CmdOk_Click
' resets shared globals and hands off to OkUsb or OkFile, which set GLB_OK and close the form on
' success; FormClosing can refuse a close while communication is marked broken and nothing was
' chosen.
Option Explicit On
Imports Project1.Glb0
Imports Project1.CmnVer

Namespace Project1
Partial Friend Class FrmPortUsb
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Status of a probed amplifier; stsNotFound is only ever set together with a False result from
    ''' GetSelectAmpInfo, so such amps never reach the grid.
    ''' </summary>
    Private Enum AmpStatus As Integer
        stsOk = 0
        stsAlreadyConneted = 1
        stsAlreadyUsed = 2
        stsNotFound = 3
    End Enum

    ''' <summary>
    ''' Values for one grid row, filled by GetSelectAmpInfo; AmpNo goes into the hidden sixth column
    ''' and is read back by OkUsb and CmdDataCheck.
    ''' </summary>
    Private Structure SelectAmpInfo
        Public AmpNo As Byte
        Public AmpSeriesName As String
        Public AmpProductNo As String
        Public AmpSerialNo As String
        Public MotProductNo As String
        Public MotSerialNo As String
        Public Status As AmpStatus
    End Structure

    ''' <summary>
    ''' Set in CmdOk_Click when GLB_FrmPortDarty is true and read in FormClosing, where together
    ''' with GLB_OK = 0 it makes the form ask before closing.
    ''' </summary>
    Private PVT_ComBroken As Boolean

''' <summary>
''' Enables the form (CmdOk_Click disables it while working), shows it modally and disposes it once
''' it closes; the choice is left in shared globals such as GLB_OK.
''' </summary>
Public Function Exec() As Boolean
    Me.Enabled = True
    ShowDialog()
    Call Dispose()
End Function
    Private Sub FrmPortUsb_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim sHelpFile As String

        'COMポートセットUP
        PVT_ComBroken = False           '通信状態(true:通信が不調) 2005.02.18 追加
        ' DspComPortUsb stays True while the form is open and is cleared in FormClosed; GLB_OK
        ' starts at 0 so FormClosing can tell that no choice has been made yet.
        DspComPortUsb = True
        ComResume = False
        GLB_OK = 0

        Me.Icon = GLB15.rm.GetObject("IcoPANATERM")

        If GLB15.AutoScrolEnable(Me.Name, Me.GetType) Then Me.AutoScroll = True

        '------------------------------------------------------------
        '<2005.02.18> 追加
        sHelpFile = "help\" & GLB15.rm.GetString("defFileLanguage").ToString() & "UsbConnect.pdf"
        ' The help PDF name is prefixed by a language code from resources; when the file is
        ' missing, help is turned off for the form.
        sHelpFile = uty.UTY_AppFullPath(sHelpFile)
        If (System.IO.File.Exists(sHelpFile)) Then
            Me.HelpProvider1.HelpNamespace = sHelpFile
            Me.HelpProvider1.SetShowHelp(Me, True)
        Else
            Me.HelpProvider1.HelpNamespace = ""
            Me.HelpProvider1.SetShowHelp(Me, False)
        End If
        '------------------------------------------------------------

        '*** DataGridView設定 ***

        With dvgSelectAmp
            ' Six columns: five visible info columns and column 5, kept hidden, which stores the
            ' amp number each row was probed with.
            .ColumnCount = 6
            .RowCount = 0

            ' セルの内容は左上に揃える
            Dim dgvcsAlignment As New DataGridViewCellStyle
            dgvcsAlignment.Alignment = DataGridViewContentAlignment.TopLeft
            dgvcsAlignment.WrapMode = DataGridViewTriState.True
            .DefaultCellStyle = dgvcsAlignment

            ' 行見出しのテキストは右上に揃える
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight

            ' 行見出しの幅を狭くしておく
            .RowHeadersWidth = CInt(.Width * 0.05)
            ' 行見出しは表示しない
            .RowHeadersVisible = False

            ' 列見出しのセルの高さを列見出しの表示に合わせたサイズに変更し、カラムヘッダーの自動改行を行う
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

            ' カラムヘッダーの名前
            .Columns(0).Name = GLB15.rm.GetString("FrmPortUsb_FrmPortUsb_AmpSeriesName").ToString()
            .Columns(1).Name = GLB15.rm.GetString("FrmPortUsb_FrmPortUsb_AmpProductNo").ToString()
            .Columns(2).Name = GLB15.rm.GetString("FrmPortUsb_FrmPortUsb_AmpSerialNo").ToString()
            .Columns(3).Name = GLB15.rm.GetString("FrmPortUsb_FrmPortUsb_MotProductNo").ToString()
            .Columns(4).Name = GLB15.rm.GetString("FrmPortUsb_FrmPortUsb_MotSerialNo").ToString()
            .Columns(5).Name = GLB15.rm.GetString("FrmPortUsb_FrmPortUsb_AmpNo").ToString()

            ' Minimum widths are fractions of the grid width; with a 600-pixel grid the visible
            ' columns get 114, 120, 108, 120 and 108 pixels, 95 percent in total.
            .Columns(0).MinimumWidth = CInt(.Width * 0.19)
            .Columns(1).MinimumWidth = CInt(.Width * 0.2)
            .Columns(2).MinimumWidth = CInt(.Width * 0.18)
            .Columns(3).MinimumWidth = CInt(.Width * 0.2)
            .Columns(4).MinimumWidth = CInt(.Width * 0.18)
            .Columns(5).MinimumWidth = CInt(.Width * 0.18)

            .Columns(5).Visible = False
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(0).Resizable = DataGridViewTriState.[False]
            .Columns(1).Resizable = DataGridViewTriState.[False]
            .Columns(2).Resizable = DataGridViewTriState.[False]
            .Columns(3).Resizable = DataGridViewTriState.[False]
            .Columns(4).Resizable = DataGridViewTriState.[False]

            ' 行選択に設定
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            ' Single full-row selection lets SelectSet, OkUsb and CmdDataCheck treat the first
            ' selected row as the only choice.
            .MultiSelect = False

        End With

        ' The first scan runs during Load, before the form is displayed, so the list and button
        ' states are ready when it appears.
        USbRecognition()

    End Sub

    'USBアンプとの接続
    Private Sub USbRecognition()

        ' Static guard shared by every caller; a call that arrives while a scan is in progress
        ' returns at once instead of starting a second scan.
        Static bExecFlg As Boolean = False
        ' 再実行によるマルチスレッド動作を無効にする
        If bExecFlg = True Then Return
        bExecFlg = True

        '条件初期化

        CmdOk.Enabled = False           'モニタ開始ボタン
        CmdDataCheck.Enabled = False    'データチェックボタン
        CmdUpdate.Enabled = False       'アップデート

        '接続確認
        dvgSelectAmp.RowCount = 0
        ' The grid must be emptied first because DispSelectAmp only appends rows.
        DispSelectAmp()

        ' The value taken from GLB_CommType is always overwritten: USB mode is chosen exactly when
        ' at least one amp was listed, otherwise no-drive mode.
        Dim CommType As EnumCommType = GLB_CommType
        If dvgSelectAmp.RowCount > 0 Then
            CommType = EnumCommType.useusb
        Else
            CommType = EnumCommType.notuse
        End If

        With Me
            Select Case CommType

                'USB表示を選択している場合
                Case EnumCommType.useusb
                    .OptUsb.Checked = True
                    ' Setting Checked may also raise the option's CheckedChanged handler, which
                    ' calls EnableDrive as well; both calls set the same state.
                    .EnableDrive(True, EnumCommType.useusb)
                    'ドライブを使用する（使用できない）

                Case EnumCommType.notuse
                    .OptNoDrv.Checked = True
                    .EnableDrive(False, EnumCommType.notuse)
                    'ドライブを使用しない（使用できない）
            End Select
        End With

        '先頭行を選択行にする
        If dvgSelectAmp.RowCount > 0 Then
            ' Selecting row 0 gives SelectSet a row to evaluate; with an empty list the form is
            ' already in no-drive mode, where SelectSet enables OK and disables data check.
            dvgSelectAmp.Rows(0).Selected = True
        End If
        Call SelectSet()

        ' Update is re-enabled only after the whole scan has finished.
        CmdUpdate.Enabled = True        'アップデート 2007.07.26 追加

        ' Releasing the guard allows the next rescan.
        bExecFlg = False

    End Sub

    ''' <summary>
    ''' Appends one row for each amp number for which GetSelectAmpInfo returns True, styling it by
    ''' status so SelectSet can later infer the status from the row colours.
    ''' </summary>
    Private Sub DispSelectAmp()

        ' iRow starts at -1 and is raised before each append, so it always indexes the newest row.
        Dim iRow As Short
        ' i is Short rather than Byte so the loop can step past 255 and end; a Byte counter would
        ' overflow on the final increment.
        Dim i As Short      'AmpNo
        Dim AmpInf As SelectAmpInfo
        Dim sTmpPTM As Double       '2007.07.26 挿入
        Dim Ret As Boolean

        iRow = -1
        ' One structure is reused for every probe; each path that returns True assigns every
        ' field, so no shown row carries values from an earlier amp.
        AmpInf = New SelectAmpInfo()
        sTmpPTM = 0     '2007.07.26 挿入（PTMの退避）
        ' PTM is captured before probing and, when it was nonzero, written back after the loop
        ' with SetHeartBeat(True), so the scan ends with PTM as it began.
        If PTM <> 0 Then sTmpPTM = PTM

        For i = 0 To 255
            Ret = GetSelectAmpInfo(CByte(i), AmpInf)

            'アンプ情報を選択リストに表示する
            If Ret Then
                Dim style As New DataGridViewCellStyle
                iRow = iRow + 1S
                dvgSelectAmp.RowCount += 1
                dvgSelectAmp.Rows(iRow).Cells(0).Value = AmpInf.AmpSeriesName
                dvgSelectAmp.Rows(iRow).Cells(1).Value = AmpInf.AmpProductNo
                dvgSelectAmp.Rows(iRow).Cells(2).Value = AmpInf.AmpSerialNo
                dvgSelectAmp.Rows(iRow).Cells(3).Value = AmpInf.MotProductNo
                dvgSelectAmp.Rows(iRow).Cells(4).Value = AmpInf.MotSerialNo
                dvgSelectAmp.Rows(iRow).Cells(5).Value = AmpInf.AmpNo

                'アンプの状態に応じた行の色設定
                Select Case AmpInf.Status
                    ' stsAlreadyUsed is the only style with a DarkGray selection background;
                    ' stsAlreadyConneted has a DarkGray background but normal highlight when
                    ' selected; stsOk is white. SelectSet depends on exactly these colours.
                    Case AmpStatus.stsOk
                        style.ForeColor = Color.Black
                        style.BackColor = Color.White
                        style.SelectionForeColor = SystemColors.HighlightText
                        style.SelectionBackColor = SystemColors.Highlight
                    Case AmpStatus.stsAlreadyConneted
                        style.ForeColor = Color.Black
                        style.BackColor = Color.DarkGray
                        style.SelectionForeColor = SystemColors.HighlightText
                        style.SelectionBackColor = SystemColors.Highlight
                    Case AmpStatus.stsAlreadyUsed
                        style.ForeColor = Color.Black
                        style.BackColor = Color.DarkGray
                        style.SelectionForeColor = Color.Black
                        style.SelectionBackColor = Color.DarkGray
                End Select
                dvgSelectAmp.Rows(iRow).DefaultCellStyle = style
            End If
        Next i

        '表示されたコラムを自動的にサイズ調節（Widthにセルの内容が収まるように）
        dvgSelectAmp.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)

        If sTmpPTM <> 0 Then    '2007.07.26 挿入
            PTM = sTmpPTM
            Call Panaterm.SetHeartBeat(True)
        End If

    End Sub

    ''' <summary>
    ''' Clicking a row re-evaluates the buttons for the new selection.
    ''' </summary>
    Private Sub dvgSelectAmp_CellMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dvgSelectAmp.CellMouseClick
        Call SelectSet()
    End Sub

    '   機能      :選択されたアンプに応じたボタンの有効/無効設定
    '   返り値      :True=正常終了 False=例外発生
    Private Function SelectSet() As Boolean

        Dim I As Integer
        Dim Rtn As Boolean

        Rtn = True

        Try
            ' In USB mode both buttons start off and are set from the first selected row, so with
            ' no selection they stay off; outside USB mode OK is on and data check is off.
            If OptUsb.Checked = True Then
                CmdOk.Enabled = False
                CmdDataCheck.Enabled = False

                For I = 0 To dvgSelectAmp.RowCount - 1
                    With dvgSelectAmp.Rows(I)
                        ' InheritedStyle includes the row style set in DispSelectAmp. The
                        ' SelectionBackColor test must come first because already-used rows also
                        ' have a DarkGray background; the second test then catches only
                        ' already-connected rows.
                        If .Selected = True Then

                            '選択されているのが通信使用中の場合
                            If dvgSelectAmp.Rows(I).InheritedStyle.SelectionBackColor _
                            = System.Drawing.Color.DarkGray Then
                                CmdOk.Enabled = False
                                CmdDataCheck.Enabled = False
                                Exit For

                                '選択されているのが選択出来ないアンプの場合
                            ElseIf dvgSelectAmp.Rows(I).InheritedStyle.BackColor _
                                = System.Drawing.Color.DarkGray Then
                                CmdOk.Enabled = False
                                CmdDataCheck.Enabled = True
                                Exit For

                                '選択出来るアンプの場合
                            Else
                                CmdOk.Enabled = True
                                CmdDataCheck.Enabled = True
                                Exit For
                            End If
                        End If
                    End With
                Next I

            Else
                CmdOk.Enabled = True
                CmdDataCheck.Enabled = False
            End If
        Catch ex As Exception
            ' An exception leaves the buttons as they were at that moment and is reported only
            ' through the False result.
            Rtn = False
        End Try
        Return Rtn
    End Function

    ''' <summary>
    ''' Probes one amp number: opens it raw, reads its details on axis 0, tests the lock, closes it,
    ''' and reports through aSelectAmpInfo. Returns False on an unknown open code, a failed axis
    ''' check or any of the four failed reads, which keeps that amp out of the list.
    ''' </summary>
    Private Function GetSelectAmpInfo(ByVal AmpNo As Byte, ByRef aSelectAmpInfo As SelectAmpInfo) As Boolean

        Dim axis As Short
        Dim DspErr As ULong
        Dim ret As Boolean

        ret = True


        'Open Axis 1フェーズ
        DspErr = COM_OpenRaw_Usb2(AmpNo, 0)

        ' Zero means the amp opened. &HE0000004 is mapped to stsAlreadyConneted and still returns
        ' True, so that amp is listed greyed out. Every other code hides the amp.
        Select Case DspErr

            'アンプが存在してかつ、ロック中ではない
            Case 0UL
                aSelectAmpInfo.AmpNo = AmpNo        '画面に表示するNo
                ' Timeouts are reset to defaults before any command is sent on the new connection.
                Call COM_SetTimeOutDefault()

                ' ValidAxis(0) must return 0 for the amp to be read; any other value marks it not
                ' found.
                axis = CShort(ValidAxis(0))         'USBは0固定

                If axis <> 0 Then
                    ret = False
                    aSelectAmpInfo.AmpSeriesName = ""
                    aSelectAmpInfo.AmpProductNo = ""
                    aSelectAmpInfo.AmpSerialNo = ""
                    aSelectAmpInfo.MotProductNo = ""
                    aSelectAmpInfo.MotSerialNo = ""
                    aSelectAmpInfo.Status = AmpStatus.stsNotFound
                Else

                    Dim kishumei As String = ""
                    If Not MSDA_cmd.MSDA_RecvAmpProductNo(axis, kishumei) Then
                        'アンプ型式取得失敗
                        ret = False
                        aSelectAmpInfo.AmpProductNo = ""
                        aSelectAmpInfo.AmpSeriesName = ""

                    Else
                        'アンプ型式取得成功

                        Dim kishuClass As String
                        ' The series is looked up from the raw model string before it goes through
                        ' UTY_AstToNul for display; an empty result shows a resource text instead.
                        kishuClass = GetSeriesName(kishumei)
                        aSelectAmpInfo.AmpProductNo = uty.UTY_AstToNul(kishumei)
                        If kishuClass = "" Then
                            aSelectAmpInfo.AmpSeriesName = GLB15.rm.GetString( _
                            "FrmPortUsb_FrmPortUsb_Humei").ToString()

                        Else
                            aSelectAmpInfo.AmpSeriesName = kishuClass
                        End If

                    End If

                    ' A failed read blanks the field and hides the amp; a successful read of eight
                    ' zeros is blanked for display, the same rule as for the motor serial below.
                    If Not MSDA_cmd.MSDA_RecvAmpSerialNo(axis, aSelectAmpInfo.AmpSerialNo) Then
                        'アンプシリアルNo取得失敗
                        ret = False
                        aSelectAmpInfo.AmpSerialNo = ""

                    ElseIf aSelectAmpInfo.AmpSerialNo = "00000000" Then
                        'アンプシリアルNo取得成功
                        '2007.02.08 追加（初期値"00000000"の場合は空欄にする）
                        aSelectAmpInfo.AmpSerialNo = ""

                    End If

                    ' The empty Then branch means only failure acts; on success the value read
                    ' stays in the field.
                    If MSDA_cmd.MSDA_RecvMotProductNo(axis, aSelectAmpInfo.MotProductNo) Then
                    Else
                        'モーター型式取得失敗
                        ret = False
                        aSelectAmpInfo.MotProductNo = ""
                    End If

                    If Not MSDA_cmd.MSDA_RecvMotSerialNo(axis, aSelectAmpInfo.MotSerialNo) Then
                        'モータシリアルNo取得失敗
                        ret = False
                        aSelectAmpInfo.MotSerialNo = ""
                    ElseIf aSelectAmpInfo.MotSerialNo = "00000000" Then
                        'モータシリアルNo取得成功
                        '2007.02.08 追加（初期値"00000000"の場合は空欄にする）
                        aSelectAmpInfo.MotSerialNo = ""
                    End If

                    ' The lock test runs even after a failed read, but such rows are not shown. A
                    ' refused lock replaces the series name with an already-used text; a granted
                    ' lock is released straight away so probing leaves the amp unlocked.
                    If Not MSDA_cmd.MSDA_SendLock(axis, True) Then
                        'ロックできない場合は使用中
                        aSelectAmpInfo.AmpSeriesName = GLB15.rm.GetString("FrmPortUsb_FrmPortUsb_AlreadyUsed").ToString()
                        aSelectAmpInfo.Status = AmpStatus.stsAlreadyUsed
                    Else
                        'ロックできた場合、アンロックして表示
                        aSelectAmpInfo.Status = AmpStatus.stsOk
                        Void = MSDA_cmd.MSDA_SendLock(axis, False)
                    End If
                End If

                ' Every outcome of the zero case ends here, so each successful open is closed
                ' before the next amp is probed.
                Call COM_Close()

            Case &HE0000004UL
                aSelectAmpInfo.AmpNo = AmpNo
                aSelectAmpInfo.AmpSeriesName = GLB15.rm.GetString("FrmPortUsb_FrmPortUsb_AlreadyConnected").ToString()
                aSelectAmpInfo.AmpProductNo = ""
                aSelectAmpInfo.AmpSerialNo = ""
                aSelectAmpInfo.MotProductNo = ""
                aSelectAmpInfo.MotSerialNo = ""
                aSelectAmpInfo.Status = AmpStatus.stsAlreadyConneted

            Case Else
                ret = False
                aSelectAmpInfo.AmpNo = CByte(axis)
                aSelectAmpInfo.AmpSeriesName = ""
                aSelectAmpInfo.AmpProductNo = ""
                aSelectAmpInfo.AmpSerialNo = ""
                aSelectAmpInfo.MotProductNo = ""
                aSelectAmpInfo.MotSerialNo = ""
                aSelectAmpInfo.Status = AmpStatus.stsNotFound
        End Select

        Return ret

    End Function

    ''' <summary>
    ''' Maps a model string to a series name by matching it against the loaded series patterns;
    ''' returns an empty string when loading fails, no series are defined, nothing matches, or an
    ''' exception occurs.
    ''' </summary>
    Private Function GetSeriesName(ByRef kishumei As String) As String

        Dim i As Short
        Dim j As Integer

        Try
            GetSeriesName = ""
            ' The series definition is reloaded on every call, so during a scan it is read once
            ' per amp whose model was read; a load failure shows its message box each time.
            If DefFil.FIL_LoadSeriesType("SeriesType") = False Then
                MsgBox(GLB15.rm.GetString("FrmType_FrmType_CmdOk_Click_NotSelect").ToString() & vbCrLf & _
                         Replace(GLB15.rm.GetString("FrmType_FrmType_CmdOk_Click_CsvFile").ToString(), "%FILE%", "SeriesType.DEF5"), , _
                         GLB15.rm.GetString("FrmType_FrmType_CmdOk_Click_Select").ToString())
                Exit Function
            End If
            If GLB_ComSeriesCnt = 0 Then Exit Function

            Dim checkKishumei As String
            checkKishumei = kishumei

            '_に対応(*_M6台座タイプなど)
            j = kishumei.IndexOf("_")
            ' Only the part before the first underscore is matched, e.g. a model "ABC_M6" is
            ' checked as "ABC"; a string without an underscore is used whole.
            If j >= 0 Then
                checkKishumei = kishumei.Substring(0, j)
            End If

            For i = 0 To CShort(GLB_ComSeriesCnt - 1)
                ' Each pattern is wrapped in ^ and $ so the whole string must match; the first
                ' matching entry in GLB_ComType order wins.
                If System.Text.RegularExpressions.Regex.IsMatch(checkKishumei, "^" & _
                                                       GLB_ComType(i).regexp & "$") Then
                    GetSeriesName = GLB_ComType(i).name
                    Exit For
                End If
            Next i
        Catch ex As Exception
            ' An invalid pattern makes IsMatch throw and ends here with an empty name, which
            ' GetSelectAmpInfo shows as the unknown-series text.
            GetSeriesName = ""
        End Try

    End Function

    ''' <summary>
    ''' Enables or disables the amp grid by SW and refreshes the button states through SelectSet.
    ''' </summary>
    Private Sub EnableDrive(ByRef SW As Boolean, ByRef CommType As EnumCommType)

        With Me

            .dvgSelectAmp.Enabled = SW

            Call SelectSet()

        End With
    End Sub

    Private Sub OptUsb_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptUsb.CheckedChanged
        ' Only the option that became checked acts, so switching options runs EnableDrive once,
        ' not once per handler.
        If eventSender.Checked Then
            Call EnableDrive(True, EnumCommType.useusb)
        End If
    End Sub

    Private Sub OptNoDrv_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptNoDrv.CheckedChanged
        If eventSender.Checked Then
            Call EnableDrive(False, EnumCommType.notuse)
        End If
    End Sub

    ''' <summary>
    ''' Connects to the amp in the selected row. If axis setup succeeds, it takes the execution
    ''' right, sets fClose and closes the form. Otherwise the port is left closed and GLB_OK at 0,
    ''' so CmdOk_Click rescans.
    ''' </summary>
    Private Sub OkUsb(ByRef fClose As Boolean)

        Dim SerialNo As Short       '選択アンプNO.
        Dim TempBaud As Integer     'ＢＡＵＤＲＡＴＥ一時保持
        Dim I As Integer            'ループ条件

        Try

            GLB_SelectSeriesAndModel = 1

            With dvgSelectAmp
                ' The port number is the hidden amp number plus one, so amp 0 opens port 1; if no
                ' row is selected SerialNo stays 0.
                For I = 0 To .RowCount - 1
                    With dvgSelectAmp.Rows(I)
                        If .Selected = True Then
                            'アンプNo
                            SerialNo = CShort(.Cells(5).Value + 1)
                            Exit For
                        End If
                    End With
                Next
            End With

            ' Any connection left open is closed before the new one is opened.
            COM_Close()

            GLB_OK = 0
            ' GLB_OK becomes -1 only after the open succeeds and the port and baud are recorded.
            If COM_Open(SerialNo, TempBaud, True) Then
                GLB_Port = SerialNo         ' 記録（GLB_SetPort:Glb1.basのRestoreComSetting）
                GLB_Baud = TempBaud

                'ポート番号表示
                Call Panaterm.UpdCaption(GLB15.rm.GetString("FrmMonitor_FrmMonitor_NoSelect"), True)
                GLB_OK = -1
            End If

            If GLB_OK <> 0 Then
                ' If axis setup fails, the port is closed again and GLB_OK reset, so the form
                ' stays open for another choice.
                If FrmAxis.Set232Axis = False Then
                    Call COM_Close()
                    GLB_OK = 0
                Else

                    ' The execution right is requested only once the axis is set; GLB_OK is -1
                    ' before Close so FormClosing lets the close pass.
                    GLB_ExecutionRight = MSDA_cmd.MSDA_ExecutionRight(True)
                    GLB_OK = -1
                    Panaterm.UpdCaption()
                    fClose = True
                    Me.Close()
                End If
            End If

        Catch ex As Exception
            COM_Close()
            ' After an exception the form is closed rather than rescanned, unless the close is
            ' refused.
            Me.Close()
            ' A cancelled close of a modal form leaves DialogResult at None, so fClose is True
            ' only when the close went through.
            fClose = (Me.DialogResult <> System.Windows.Forms.DialogResult.None)
        End Try

    End Sub

    ''' <summary>
    ''' No-drive path: closes any connection, shows the no-selection caption and lets FrmType.Exec
    ''' choose series and model. A nonzero result clears the monitor and pin-assignment flags,
    ''' refreshes FrmMenu if loaded, and closes the form.
    ''' </summary>
    Private Sub OkFile(ByRef fClose As Boolean)

        Call COM_Close()

        Call Panaterm.UpdCaption(GLB15.rm.GetString("FrmMonitor_FrmMonitor_NoSelect"), False)

        GLB_SelectSeriesAndModel = 2
        ' GLB_OK takes FrmType.Exec's result as Short; only zero counts as no choice.
        GLB_OK = CShort(FrmType.Exec(False))

        If GLB_OK <> 0 Then
            LoadF.Monitor = False
            LoadF.PinAssign = False
            If uty.UTY_IsLoad("FrmMenu") Then FrmMenu.SetEnable()
            GLB_OK = -1
            fClose = True
            Me.Close()
        End If

    End Sub

    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click

        Dim FileSave As Boolean

        ' The form stays disabled while connecting; ConnectEnd skips its rescan while Enabled is
        ' False.
        Me.Enabled = False
        FileSave = False

        ' The current series and model names are copied to GLB_oSeriesMei and GLB_oKiSyuMei, and
        ' PVT_ComBroken makes a later close without a choice ask for confirmation.
        If GLB_FrmPortDarty Then
            PVT_ComBroken = True        '通信が不調の場合
            GLB_oSeriesMei = GLB_SeriesMei
            GLB_oKiSyuMei = GLB_KiSyuMei
        End If

        ' GLB_CommType follows the option buttons; if neither is checked it keeps its previous
        ' value.
        If OptUsb.Checked = True Then
            GLB_CommType = EnumCommType.useusb
        End If
        If OptNoDrv.Checked = True Then
            GLB_CommType = EnumCommType.notuse
        End If

        '読み込んだCPUバージョンを初期化

        GLB_CpuVer(0).major = 0
        GLB_CpuVer(0).minor = 0

        ' Motor model and serial numbers are cleared, like the CPU version above, so values from a
        ' previous amp cannot carry over into the new connection.
        GLB_MotModel.Model = ""

        'モニタオブジェクト削除のためデータがあればクリア
        GLB_SerialNo = ""
        GLB_AmpSerialNo = ""
        GLB_MotSerialNo = ""
        GLB_MonitorCmdMode = MonitorCmdMode.Monitor


        '2005.02.16 追加
        Select Case GLB_CommType
            ' FileSave is passed ByRef and becomes True only when the chosen path closed the form.
            Case EnumCommType.notuse
                OkFile(FileSave)

            Case EnumCommType.useusb
                OkUsb(FileSave)
        End Select

        ' When nothing closed the form it is re-enabled and rescanned, so a failed connection is
        ' followed by a fresh list.
        If FileSave = False Then
            Me.Enabled = True
            Call USbRecognition()
        End If

    End Sub

    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click

        ' Goes through FormClosing, which can still refuse the close.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Keeps the last seven typed characters in a Static buffer and compares them with fixed codes.
    ''' The codes set GLB_UserLevel to 2, 3 or 1 and show a message. The buffer is emptied after a
    ''' match so the next code starts fresh.
    ''' </summary>
    Private Sub FrmPortUsb_KeyPress(ByVal sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))


        Static passWord As String   'パスワード

        ' Right(..., 7) drops older characters; on the first key the Static string is Nothing,
        ' which concatenates as an empty string.
        passWord = Microsoft.VisualBasic.Right(passWord & Chr(KeyAscii), 7)

        Select Case passWord

            Case "3470448"      '内部レベル
                GLB_UserLevel = 2
                Call MsgBox(GLB15.rm.GetString("ModeInternal").ToString())
                passWord = ""

            Case "0598292"      'SEレベル
                GLB_UserLevel = 3
                Call MsgBox(GLB15.rm.GetString("ModeSE").ToString())
                passWord = ""

            Case "0000000"      '通常レベル
                GLB_UserLevel = 1
                Call MsgBox(GLB15.rm.GetString("ModeNormal").ToString())
                passWord = ""

        End Select

        ' The character is written back unchanged; the key is marked handled only for a NUL
        ' character.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub FrmPortUsb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyCode

            ' F5 rescans the amps like the update button.
            Case System.Windows.Forms.Keys.F5
                Call USbRecognition()

        End Select
    End Sub

    ''' <summary>
    ''' Sends a parameter check to the selected amp while holding its lock. A raw open is tried
    ''' first; if it fails but PTM is nonzero and unchanged, the check runs on axis 0 without
    ''' opening or closing. Otherwise an in-use message is shown and the list is rescanned.
    ''' </summary>
    Private Sub CmdDataCheck_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdDataCheck.Click

        Dim rc As Short
        Dim i As Integer          'ループ条件(カーソル行)
        Dim AmpNo As Byte           '表示されたアンプNo
        Dim sbTemp As Double        '2007.07.26 挿入
        Dim Uart As Double

        sbTemp = 0  '2007.07.26 挿入（PTMの退避）
        If PTM <> 0 Then sbTemp = PTM

        Try
            For i = 0 To dvgSelectAmp.RowCount - 1
                If dvgSelectAmp.Rows(i).Selected Then
                    ' If no row is selected the loop leaves AmpNo at 0.
                    AmpNo = CByte(dvgSelectAmp.Rows(i).Cells(5).Value)
                    Exit For
                End If
            Next

            '2005.02.04<change>
            If COM_OpenRaw_Usb2(AmpNo, Uart) = 0 Then
                Call COM_SetTimeOutDefault()
                rc = CShort(ValidAxis(0))
                If rc = 0 Then
                    ' A refused lock skips the check without a message; a granted lock is released
                    ' right after the check.
                    If Not MSDA_cmd.MSDA_SendLock(rc, True) Then
                        'ロックのときは別のアプリケーションと判断
                    Else
                        'パラメータチェック
                        Call MSDA_cmd.MSDA_SendAmpCheck(rc, 0)
                        Void = MSDA_cmd.MSDA_SendLock(rc, False)
                    End If
                End If
                Call COM_Close()
            ElseIf PTM <> 0 AndAlso PTM = sbTemp Then   '2007.07.26 挿入
                rc = CShort(ValidAxis(0))
                If rc = 0 Then
                    If Not MSDA_cmd.MSDA_SendLock(rc, True) Then
                        'ロックのときは別のアプリケーションと判断
                    Else
                        'パラメータチェック
                        Call MSDA_cmd.MSDA_SendAmpCheck(rc, 0)
                        Void = MSDA_cmd.MSDA_SendLock(rc, False)
                    End If
                End If
            Else
                Call MsgBox(GLB15.rm.GetString("com_com_COM_Open_AppUsing").ToString())
                Call USbRecognition()
            End If

            ' PTM and the heartbeat are restored on both the normal and the exception path
            ' whenever PTM was nonzero at the start.
            If sbTemp <> 0 Then    '2007.07.26 挿入（退避したPTMの返還）
                PTM = sbTemp
                Call Panaterm.SetHeartBeat(True)
            End If

        Catch ex As Exception
            COM_Close()
            If sbTemp <> 0 Then    '2007.07.26 挿入（退避したPTMの返還）
                PTM = sbTemp
                Call Panaterm.SetHeartBeat(True)
            End If
            ' After an exception the connection is closed and the form closes as well.
            Me.Close()
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Rescans on demand; USbRecognition disables this button while scanning and re-enables it at
    ''' the end.
    ''' </summary>
    Private Sub CmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUpdate.Click
        ' *** 2006.11.29 INSERT
        USbRecognition()
    End Sub

    ''' <summary>
    ''' Suppresses tooltips for disabled controls. Enabled is read late-bound, and any exception,
    ''' such as no associated window, leaves Cancel unset so the tooltip shows.
    ''' </summary>
    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        Try
            Dim con As Object = e.AssociatedWindow  ' コントロールを取得します。
            If con.enabled = False Then             ' コントロールが使用不可の場合は
                e.Cancel = True                     ' ToolTipを表示しないようにします。
            End If
        Catch ex As Exception
      
        End Try
    End Sub

    ''' <summary>
    ''' Moving the current cell by keyboard or mouse also re-evaluates the buttons.
    ''' </summary>
    Private Sub dvgSelectAmp_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgSelectAmp.CellEnter
        Call SelectSet()
    End Sub

    ''' <summary>
    ''' Clears the flag set in Load.
    ''' </summary>
    Private Sub FrmPortUsb_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        'USB通信かチェック・・・USBの時はtrue　それ以外の場合はFalse(非表示の時)
        DspComPortUsb = False
    End Sub

    ''' <summary>
    ''' Runs for every close. OkUsb and OkFile set GLB_OK to -1 first, so their closes pass. With no
    ''' choice made and PVT_ComBroken set, the user must confirm: confirming stores 123 in GLB_OK
    ''' and lets the close proceed, declining shows a message and cancels it.
    ''' </summary>
    Private Sub FrmPortUsb_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing


        '2005.02.18 追加

        If GLB_OK = 0 AndAlso PVT_ComBroken Then    'GLB_OK = 0 かつ 通信が不調の場合

            Dim msg1 As String
            msg1 = GLB15.rm.GetString("FrmPort_FrmPort_CmdCancel_Click_NoCancel").ToString()
            If Uty.UTY_Sure(msg1, _
                     GLB15.rm.GetString( _
                     "FrmPort_FrmPort_CmdCancel_Click_SelectAMP").ToString()) Then

                GLB_OK = 123
            Else
                Call MsgBox(GLB15.rm.GetString( _
                     "FrmPort_FrmPort_CmdCancel_Click_SelectOK").ToString(), , _
                     GLB15.rm.GetString( _
                     "FrmPort_FrmPort_CmdCancel_Click_SelectAMP").ToString())
                e.Cancel = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rescans only while the form is enabled, so nothing happens during CmdOk_Click processing,
    ''' and passes the call on to FrmType when DspSeries is set and that form is visible.
    ''' </summary>
    Public Sub ConnectEnd()
        If Me.Enabled Then
            USbRecognition()
        End If
        If DspSeries AndAlso FrmType.Visible Then
            FrmType.ConnectEnd()
        End If
    End Sub
End Class
End Namespace
