' Builds the parameter grids and moves general parameter values between the form, files and the
' connected device through msd_cmd and the FIL_ helpers. Receiving reloads GLB_GP_Para and calls
' ReadFromChange to refresh the display. Sending first range-checks each editable entry into
' GLB_user_data, then sends, then receives again so the grid shows what the device holds. Object
' CSV and default loads back up the global CPU version and motor model data, clear it, and restore
' it when the load fails or the form is online. Most operations disable the form with
' SwitchingFormEnabled(False) and re-enable it afterwards.
Imports System.Threading
Imports Project1.Glb0

Namespace Project1
Partial Friend Class FrmBlockEditor
    Inherits System.Windows.Forms.Form

#Region "許可変数"

    ''' <summary>
    ''' Filler byte written by UTY_StrToCode into each of the four slots that the text is too short
    ''' to fill.
    ''' </summary>
    Private Const BIT_MAX As Integer = 32       '4BYTE:32ビット

#Region "パラメータ設定タイプ"

#End Region

#Region " 変更を適用用変数 "
#End Region

#Region " テキストボックス入力時の変更値用変数 "

#End Region

#End Region

#Region "初期処理"

    ''' <summary>
    ''' Sets header texts and alignment for each grid whose feature flag is on, then fills the
    ''' parameter list. The three flag blocks are independent, so more than one grid can be set up
    ''' in one call.
    ''' </summary>
    Private Sub InitParaGridView()
        ' Normal and selected colors are identical, so column headers look the same whether or not
        ' they are selected; the one style object is shared by every grid set up below.
        Dim dgvSelectParamValueStyle As DataGridViewCellStyle = New DataGridViewCellStyle
        dgvSelectParamValueStyle.BackColor = SystemColors.Control
        dgvSelectParamValueStyle.ForeColor = SystemColors.ControlText
        dgvSelectParamValueStyle.SelectionBackColor = SystemColors.Control
        dgvSelectParamValueStyle.SelectionForeColor = SystemColors.ControlText
        dgvSelectParamValueStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        ' The dvg-prefixed grid is set up only when Enabled_BP is on.
        If (Enabled_BP) Then
            With dvgData
                '選択時と非選択時で背景色変更
                .ColumnHeadersDefaultCellStyle = dgvSelectParamValueStyle
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                dvgCAssortment.HeaderText = rm.GetString("FrmPara_FrmPara_AssortmentHeader").ToString
                dvgCNo.HeaderText = rm.GetString("FrmPara_FrmPara_NoHeader").ToString

                With dvgCName
                    .HeaderText = rm.GetString("FrmPara_FrmPara_NameHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                End With
                dvgCMin_Max.HeaderText = rm.GetString("FrmPara_FrmPara_MinMaxHeader").ToString
                With dvgCMin
                    .HeaderText = rm.GetString("FrmPara_FrmPara_MinHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End With
                With dvgCMax
                    .HeaderText = rm.GetString("FrmPara_FrmPara_MaxHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End With
                With dvgCValue
                    .HeaderText = rm.GetString("FrmPara_FrmPara_ValueHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    ' Unfreezing the value column lets it scroll horizontally with the other
                    ' columns.
                    .Frozen = False
                End With
                With dvgCUnit
                    .HeaderText = rm.GetString("FrmPara_FrmPara_UnitHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                End With
                dgvC.HeaderText = ""
            End With
        End If

        If (Enabled_TC) Then
            'タスク
            With dgvData_task
                '選択時と非選択時で背景色変更
                .ColumnHeadersDefaultCellStyle = dgvSelectParamValueStyle
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                dgvCAssortment_task.HeaderText = rm.GetString("FrmPara_FrmPara_AssortmentHeader").ToString
                dgvCNo_task.HeaderText = rm.GetString("FrmPara_FrmPara_NoHeader").ToString

                With dgvCName_task
                    .HeaderText = rm.GetString("FrmPara_FrmPara_NameHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                End With
                With dgvCMin_task
                    .HeaderText = rm.GetString("FrmPara_FrmPara_MinHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End With
                With dgvCMax_task
                    .HeaderText = rm.GetString("FrmPara_FrmPara_MaxHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End With
                With dgvCValue_task
                    .HeaderText = rm.GetString("FrmPara_FrmPara_ValueHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    ' The value, setting and index columns all take the Value header text and are
                    ' read-only, so cells in the task and custom grids can't be edited in place.
                    .ReadOnly = True
                End With
                With dgvCSetting_task
                    .HeaderText = rm.GetString("FrmPara_FrmPara_ValueHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    .ReadOnly = True
                End With
                With dgvCIndex_task
                    .HeaderText = rm.GetString("FrmPara_FrmPara_ValueHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    .ReadOnly = True
                End With
                dgvC_task.HeaderText = ""
            End With

            With dgvData_custom
                '選択時と非選択時で背景色変更
                .ColumnHeadersDefaultCellStyle = dgvSelectParamValueStyle
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                dgvCAssortment_custom.HeaderText = rm.GetString("FrmPara_FrmPara_AssortmentHeader").ToString
                dgvCNo_custom.HeaderText = rm.GetString("FrmPara_FrmPara_NoHeader").ToString

                With dgvCName_custom
                    .HeaderText = rm.GetString("FrmPara_FrmPara_NameHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                End With
                With dgvCMin_custom
                    .HeaderText = rm.GetString("FrmPara_FrmPara_MinHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End With
                With dgvCMax_custom
                    .HeaderText = rm.GetString("FrmPara_FrmPara_MaxHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End With
                With dgvCValue_custom
                    .HeaderText = rm.GetString("FrmPara_FrmPara_ValueHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .ReadOnly = True
                End With
                With dgvCSetting_custom
                    .HeaderText = rm.GetString("FrmPara_FrmPara_ValueHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    .ReadOnly = True
                End With
                With dgvCIndex_custom
                    .HeaderText = rm.GetString("FrmPara_FrmPara_ValueHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    .ReadOnly = True
                End With
                dgvC_custom.HeaderText = ""
            End With
        End If

        ' Same layout as the Enabled_BP block, but applied to the dgv-prefixed grid and its
        ' columns.
        If (Enabled_GP) Then
            With dgvData
                .ColumnHeadersDefaultCellStyle = dgvSelectParamValueStyle
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                dgvCAssortment.HeaderText = rm.GetString("FrmPara_FrmPara_AssortmentHeader").ToString
                dgvCNo.HeaderText = rm.GetString("FrmPara_FrmPara_NoHeader").ToString

                With dgvCName
                    .HeaderText = rm.GetString("FrmPara_FrmPara_NameHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                End With
                dgvCMin_Max.HeaderText = rm.GetString("FrmPara_FrmPara_MinMaxHeader").ToString
                With dgvCMin
                    .HeaderText = rm.GetString("FrmPara_FrmPara_MinHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End With
                With dgvCMax
                    .HeaderText = rm.GetString("FrmPara_FrmPara_MaxHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End With
                With dgvCValue
                    .HeaderText = rm.GetString("FrmPara_FrmPara_ValueHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .Frozen = False
                End With
                With dgvCUnit
                    .HeaderText = rm.GetString("FrmPara_FrmPara_UnitHeader").ToString
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                End With
                dgvC.HeaderText = ""
            End With
        End If
        ' Runs even when every flag is off, so the list is filled whatever grids were configured.
        DispDgvParameterList()
    End Sub

#End Region

#Region "パラメータ受取"

    ' 機能　: パラメータ受取
    Private Function GPPrmRecve() As Boolean
        ' Returns True once MSD_RecvGPParaBE reports success; it stays False when the device check
        ' or the receive fails.
        Dim RtnCode As Boolean = False

        SwitchingFormEnabled(False)
        Try
            RtnCode = False

            ' When the connection check fails, a message is shown and Exit Try skips the receive;
            ' the Finally block still re-enables the form.
            If msd_cmd.MSD_check(True, rm.GetString("ParameterReception").ToString) = False Then
                '「通信を行えませんでした」MsgBox
                MsgBox(rm.GetString("FrmPara_FrmPara_MnuPrmZyuShin_Click_interrupted").ToString, MsgBoxStyle.OkOnly, rm.GetString("ParameterReception").ToString)
                SwitchingFormEnabled(True)
                Exit Try
            End If

            ' On success the parameter status is set and ReadFromChange pushes the new values into
            ' the display.
            If msd_cmd.MSD_RecvGPParaBE() Then
                RtnCode = True

                SetParameterStatus(BlkSet.toAmp, "") 'Mk2対応

                ReadFromChange()
            End If
        Catch ex As Exception
            '「パラメータの受信に失敗したため、初期化を行います」MsgBox
            MsgBox(rm.GetString("GeneralParaFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("ParameterReception").ToString)
            ' After any exception every general parameter value is reset to "0", so the grid never
            ' shows a partly received set.
            For i As Integer = 0 To GLB_GP_ParaCount - 1
                GLB_GP_Para(i).Value = "0"
            Next i
        Finally
            ' Runs on every path, including the early Exit Try, so the form and buttons are always
            ' brought back.
            SwitchingFormEnabled(True)
            BtnEnabledChange()
        End Try
        Return RtnCode
    End Function

#End Region

#Region "コメント書込"

    '機能　：コメント書込
    Private Sub ObjectCsvSave_Click()
        '-----------------------------------
        '   ローカル変数定義
        '-----------------------------------
        Dim filename As String
        ' Saves the general parameters to an object file chosen by the user. The file gets a
        ' header made of the file name and the grid column titles, and the write is serialized by
        ' a named mutex.
        Dim i As Integer
        Dim rbuf(1) As String
        Dim rbuf1 As String

        ' Cleared before each FIL_ call so that a True value afterwards can only come from that
        ' call; a True value aborts the save with a Wi-Fi or general message chosen by
        ' GLB_CommType.
        ComResume = False

        '-----------------------------------
        'オブジェクト選択
        '-----------------------------------
        filename = FIL_SelectFile("obj", "write", F_FILTER_OBJ)
        ' An empty name from FIL_SelectFile ends the routine without writing anything.
        If filename <> "" Then

            If ComResume Then
                If GLB_CommType = EnumCommType.usewifi Then
                    MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(rm.GetString("CommunicationResumeError"))
                End If
                Exit Sub
            End If

            '-----------------------------------
            'ヘッダ書き込み
            '-----------------------------------
            ComResume = False
            ' The header and data are written only when FIL_SaveYame returns False.
            If Not FIL_SaveYame(filename) Then
                If ComResume Then
                    If GLB_CommType = EnumCommType.usewifi Then
                        MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                    Else
                        MsgBox(rm.GetString("CommunicationResumeError"))
                    End If
                    Exit Sub
                End If

                ' Keeps only the part after the last backslash; with no backslash LastIndexOf
                ' gives -1, so Substring(0) keeps the whole name.
                i = filename.LastIndexOf("\")
                rbuf1 = filename.Substring(i + 1)
                rbuf(0) = rbuf1
                '機能名称
                rbuf(1) = dvgData.Columns("dvgCMain").HeaderText & "," & dvgData.Columns("dvgCSub").HeaderText & "," & _
                                dvgData.Columns("dvgCName").HeaderText & "," & dvgData.Columns("dvgCValue").HeaderText & "," & _
                                dvgData.Columns("dvgCAssortment").HeaderText & "," & dvgData.Columns("dvgCNo").HeaderText
                '-----------------------------------
                'データ部書き込み
                '-----------------------------------
                Dim myMutex As System.Threading.Mutex = New System.Threading.Mutex(False, Application.ProductName & "USerPRC")
                ' The mutex name is built from Application.ProductName, so it is shared by every
                ' process with that product name. If it is not acquired within 1000 ms, nothing is
                ' written and no message is shown.
                Try
                    If myMutex.WaitOne(1000, False) Then
                        Try
                        'ページ単位にデータ書込み
                        If rm.GetString("EncordName").ToString() <> "UTF-16" Then
                            ' For encodings other than UTF-16 the UI culture is switched to en-US
                            ' only for the duration of the write, then set back to the stored
                            ' culture.
                            Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US", False)
                            FIL_SaveObjList(filename, m_ObjMoniIndex, rbuf, GLB_GP_Para, 6)
                            Thread.CurrentThread.CurrentUICulture = culture
                        Else
                            FIL_SaveObjList(filename, m_ObjMoniIndex, rbuf, GLB_GP_Para, 6)
                        End If
                        Finally
                            myMutex.ReleaseMutex()
                        End Try
                    End If
                Finally
                    myMutex.Close()
                End Try
            End If
        End If
        Exit Sub
    End Sub

    '機能　：コメント読込
    Private Function ObjectCsvRead_Click() As Boolean
        ' Loads parameters from an object CSV and returns True when FIL_CheckObjectCsv accepts the
        ' file. The global version and motor data are snapshotted first so a failed load leaves
        ' them unchanged.
        Dim resultflg As Boolean = False

        SwitchingFormEnabled(False)

        Dim CpuVerBak() As VerType
        Dim CpuVerExtBak() As VerTypeExt
        Dim MotModelBak As MotType

        ' These are clones rather than references, so the Initialize calls below do not alter the
        ' backups.
        CpuVerBak = GLB_CpuVer.Clone
        CpuVerExtBak = GLB_CpuVerExt.Clone
        MotModelBak = GLB_MotModel.Clone

        ' Only the first three CPU version entries are cleared. The extension loop runs from 0 to
        ' GLB_CpuVerExtCount inclusive, which touches GLB_CpuVerExtCount + 1 entries.
        For i As Integer = 0 To 2
            GLB_CpuVer(i).Initialize()
        Next
        For i As Integer = 0 To GLB_CpuVerExtCount
            GLB_CpuVerExt(i).Initialize()
        Next
        GLB_MotModel.Initialize()

        If FIL_CheckObjectCsv("FrmBlockEditor", 6) Then
            ReadFromChange()

            resultflg = True
            BtnEnabledChange()
        End If

        ' When online, the backup is restored even after a successful load, so the connected
        ' device's version and motor data stay in effect. When offline and the load succeeds, the
        ' values from the file are kept.
        If fOnline Or resultflg = False Then
            GLB_CpuVer = CpuVerBak.Clone
            GLB_CpuVerExt = CpuVerExtBak.Clone
            GLB_MotModel = MotModelBak.Clone
        End If

        SwitchingFormEnabled(True)

        Return resultflg
    End Function
    '機能　：デフォルト読込
    Private Function ObjectDefRead_Click() As Boolean
        ' Same backup, clear and restore sequence as ObjectCsvRead_Click, but the data comes from
        ' FIL_ReadDefaultObj instead of a user CSV.
        Dim resultflg As Boolean = False
        SwitchingFormEnabled(False)


        Dim CpuVerBak() As VerType
        Dim CpuVerExtBak() As VerTypeExt
        Dim MotModelBak As MotType

        CpuVerBak = GLB_CpuVer.Clone
        CpuVerExtBak = GLB_CpuVerExt.Clone
        MotModelBak = GLB_MotModel.Clone

        For i As Integer = 0 To 2
            GLB_CpuVer(i).Initialize()
        Next
        For i As Integer = 0 To GLB_CpuVerExtCount
            GLB_CpuVerExt(i).Initialize()
        Next
        GLB_MotModel.Initialize()

        If FIL_ReadDefaultObj("FrmBlockEditor") Then
            ReadFromChange()

            resultflg = True
            BtnEnabledChange()
        End If

        ' As with the CSV load, online mode or a failed read puts the saved version and motor data
        ' back.
        If fOnline Or resultflg = False Then
            GLB_CpuVer = CpuVerBak.Clone
            GLB_CpuVerExt = CpuVerExtBak.Clone
            GLB_MotModel = MotModelBak.Clone
        End If

        SwitchingFormEnabled(True)

        Return resultflg
    End Function

#End Region

    Private Sub CommentSet()
        Dim Frm As New FrmRem

        ' Opens the comment dialog with the same 6 that is passed to FIL_CheckObjectCsv and
        ' FIL_SaveObjList. The two resource strings supply its comment and send captions.
        Frm.Exec(6S, rm.GetString("FrmPara_FrmPara_MnuHenSyuComment_Click_Comment"), rm.GetString("FrmPara_FrmPara_MnuHenSyuComment_Click_Send"))

        '機能　：リソースの開放 
        Frm.Dispose()

    End Sub


#Region "パラメータ送信"

    ' 機能　: パラメータ送信
    Private Sub GPPrmSend()
        ' Static, so the flag survives between calls. A call that arrives while a send is running
        ' returns at once instead of starting a second one.
        Static InProgress As Boolean = False    '二重処理中チェック
        Dim V As Integer

        ' The Exit Sub inside the loop still runs the Finally block, so InProgress is cleared and
        ' the form is re-enabled even when a range check fails.
        If InProgress = False Then
            Try
                SwitchingFormEnabled(False)
                InProgress = True

                '全てのGLB_user_dataに値をセットしておく
                If GLB_Blk_Status.ReadFrom <> 0 Then
                    For idx As Integer = 0 To GLB_GP_ParaCount - 1
                        ' Entries with attribute 256 set are skipped and their GLB_user_data slot
                        ' is left as it is.
                        If Para_ChkAttrib(idx, 256) = False Then
                            Dim ast As Integer = GLB_GP_Para(idx).Assort
                            Dim No As Integer = GLB_GP_Para(idx).No
                            ' The first value outside its range stops the whole send. Any entries
                            ' already copied into GLB_user_data stay there, and nothing is sent to
                            ' the device.
                            If ChkExtentAll(idx, V) Then
                                GLB_user_data(ast, No) = V
                            Else
                                Exit Sub
                            End If
                        End If
                    Next
                End If

                ' The working indicator is shown only around the device send, not during the range
                ' checks.
                working("", True)
                If msd_cmd.MSD_SendGPParaBE() Then
                Else
                    ' エラーメッセージ表示
                    MsgBox(rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_GPFailed"), MsgBoxStyle.OkOnly, rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send"))
                End If

                working("", False)
                ' The device is read back whether or not the send succeeded, so the grid always
                ' reflects the device state.
                GPPrmRecve()    ' パラメータ受信

            Finally
                InProgress = False
                SwitchingFormEnabled(True)
            End Try
        End If
    End Sub

#End Region

#Region " 16進文字列変換 "
    ''' <summary>
    ''' テキストを文字コードの数値にする
    ''' </summary>
    ''' <param name="Text">テキスト</param>
    ''' <returns>文字コードの数値</returns>
    ''' <remarks>32bit以上は未対応</remarks>
    Private Function UTY_StrToCode(ByVal Text As String) As Integer
        ' Returns 0 for text longer than four characters, because the early Exit Function returns
        ' the default value.
        Dim Result As Integer = 0
        Dim i As Int16
        Dim var As Int16 = 3
        Dim ByteArray As New List(Of Byte)
        Dim textLen As Int16

        ' For example, text "AB" gives textLen = 1, and empty text gives -1, so all four slots are
        ' then filled with BIT_MAX.
        textLen = CShort(Text.Length - 1)
        If textLen > var Then
            Exit Function                            '4BYTEを超えていれば変換対象外
        End If

        'ビッグエンディアンで配列にセット
        For i = var To CShort(0) Step -1
            ' The list is filled from slot 3 down to slot 0, and positions past the end of the
            ' text get BIT_MAX. For "AB" the bytes are 32, 32, 'B', 'A'. BitConverter reads them
            ' in the machine's byte order, so on little-endian hardware 'A' becomes the most
            ' significant byte.
            If i > textLen Then
                '該当文字が存在しない
                ByteArray.Add(BIT_MAX)
            Else
                '文字コードをセット
                ByteArray.Add(CByte(Asc(Text.Chars(i))))
            End If
        Next

        'int32に変換
        Result = BitConverter.ToInt32(ByteArray.ToArray, 0)

        Return Result
    End Function
#End Region

#Region " 値チェック "
    ''' <summary>
    ''' 値チェック
    ''' </summary>
    ''' <param name="index">チェック対象のインデックス</param>
    ''' <returns>チェック結果</returns>
    ''' <remarks></remarks>
    Private Function ChkExtentAll(ByVal index As Integer, ByRef V As Integer) As Boolean
        ' Returns False only after showing a too-small or too-large message. Every other case
        ' returns True, including an index outside 0 to GLB_GP_ParaCount - 1, an entry not marked
        ' in GLB_user_use, and a value that does not parse. V carries back the raw integer that
        ' the caller stores in GLB_user_data.
        Dim min As Long
        Dim max As Long
        Dim value As Long

        ' Indexes outside the list are treated as passing, without any check.
        If index < 0 Or index >= GLB_GP_ParaCount Then
            Return True
        End If

        ChkExtentAll = False
        '選択されたデータの格納
        With GLB_GP_Para(index)
            ' Entries that GLB_user_use does not mark as in use are not checked; V is left as
            ' passed in.
            If GLB_user_use(.Assort, .No) Then
                ' VS entries hold text. Both V and the compared value come from the text's
                ' character code, and the limits are taken directly from GLB_ParaMenu.
                If .Type = "VS" Then
                    V = UTY_StrToCode(.Value)
                    min = GLB_ParaMenu(.Assort, .No).min_data
                    max = GLB_ParaMenu(.Assort, .No).max_data
                    value = UTY_StrToCode(.Value)
                Else
                    If Integer.TryParse(.Value, V) Then
                        ' Text limits are used only when both Min and Max parse as Long. If either
                        ' one fails, both limits are recomputed from GLB_ParaMenu through
                        ' UTY_ExchgDec.
                        If Not Long.TryParse(.Min, min) Or Not Long.TryParse(.Max, max) Then
                            min = uty.UTY_ExchgDec(GLB_ParaMenu(.Assort, .No).min_data, index)
                            max = uty.UTY_ExchgDec(GLB_ParaMenu(.Assort, .No).max_data, index)
                        End If
                        ' The value and the limits pass through the same UTY_ExchgDec conversion,
                        ' so they are compared on one scale.
                        value = uty.UTY_ExchgDec(V, index)
                    Else
                        ' Unparseable text is let through as passing; the range checks below are
                        ' skipped for it.
                        Return True
                    End If
                End If

                '範囲チェック
                If value < min Then
                    ' The message template gets the trimmed name and the main and sub indexes
                    ' substituted for %NAME%, %MAIN% and %SUB%.
                    MsgBox(Replace(Replace(Replace(rm.GetString("TooSmallObject"), "%NAME%", Trim(.Name)), "%MAIN%", .MainIndex), "%SUB%", .SubIndex), MsgBoxStyle.OkOnly, rm.GetString("ObjectValue"))
                    Exit Function       ' Min値エラー
                End If
                If value > max Then
                    MsgBox(Replace(Replace(Replace(rm.GetString("TooLargeObject"), "%NAME%", Trim(.Name)), "%MAIN%", .MainIndex), "%SUB%", .SubIndex), MsgBoxStyle.OkOnly, rm.GetString("ObjectValue"))
                    Exit Function       ' Max値エラー
                End If
            End If
        End With

        ' Reached only when both limit checks pass or the entry is not in use.
        ChkExtentAll = True

        Return True
    End Function
#End Region


#Region "EEP書き"

    Private Sub EEP_Click()

        ' Passed to FrmOdsEEP.Exec together with the "/USER/明示的に書込" path.
        Dim i As Integer = 1    '全書込

        SwitchingFormEnabled(False)
        If msd_cmd.MSD_check(True, rm.GetString("WritingEEPROM").ToString) Then
            Dim Frm As New FrmOdsEEP
            Frm.Exec("/USER/明示的に書込", i, 1)
            Frm.Dispose()
            ' A nonzero GLB_OK reloads the parameters, and GPPrmRecve re-enables the form itself.
            ' Otherwise the form is re-enabled here, so both paths leave it usable.
            If GLB_OK <> 0 Then
                GPPrmRecve()    '再表示
            Else
                SwitchingFormEnabled(True)
            End If
            Exit Sub
        End If
        SwitchingFormEnabled(True)

    End Sub

    ''' <summary>
    ''' 「%」入力時の動作を行う
    ''' </summary>
    ''' <remarks>PDC-SMT08-030-085</remarks>
    Private Sub dvgData_Block_CmdUpd() Handles dvgData.CmdUpd
        ' StopFlg stays True for the whole single-row send and is cleared before the redisplay
        ' timer restarts.
        StopFlg = True
        SwitchingFormEnabled(False)

        SendOneBP()

        StopFlg = False
        SwitchingFormEnabled(True)
        dvgData.Focus()
        ' Restarts periodic redisplay once the send is done and focus is back on the grid.
        TimReDisp.Enabled = True

        '「dvgData_CellEndEdit」でNullにならないようにここでは値を設定しない
        '２回連続で送信対象となる方のときのみセットする
        EditBufBP = ""               'テキストボックス入力時の変更値
    End Sub

    ''' <summary>
    ''' 「%」入力時の動作を行う
    ''' </summary>
    ''' <remarks>PDC-SMT08-030-085</remarks>
    Private Sub dgvData_Block_CmdUpd() Handles dgvData.CmdUpd
        ' GP counterpart of dvgData_Block_CmdUpd, using SendOneGP, dgvData and EditBufGP.
        StopFlg = True
        SwitchingFormEnabled(False)

        SendOneGP()

        StopFlg = False
        SwitchingFormEnabled(True)
        dgvData.Focus()
        TimReDisp.Enabled = True

        '「dgvData_CellEndEdit」でNullにならないようにここでは値を設定しない
        '２回連続で送信対象となる方のときのみセットする
        EditBufGP = ""               'テキストボックス入力時の変更値
    End Sub
#End Region


#Region " 変更を適用用処理 - Start PDC-SMT05-0063-045 "
    ''' <summary>
    ''' Set 2-3.1.5 Individual change function to parameters 
    ''' save value the parameter data.
    ''' </summary>
    ''' <remarks>Set 2-3.1.5 Individual change function to parameters</remarks>
    Private Sub SendOneBP()
        ' Only the first selected row in dvgData is used. When no row is selected nothing is sent
        ' and SendDataOneBP is left unchanged.
        Dim SelectRow As Integer                    '選択行位置   
        Dim Assortment As Integer                   ' アサインメント
        Dim No As Integer                           ' No.

        SelectRow = -1

        ' 現在選択されている行を取得する
        For Row As Integer = 0 To dvgData.RowCount - 1
            If dvgData.Rows(Row).Selected Then
                SelectRow = Row
                Exit For
            End If
        Next

        ' 一行も選択されていない場合は終了
        If SelectRow = -1 Then Exit Sub

        ' When the value cell holds a number, it is read into Assortment and the dvgC cell into
        ' No, and CngPmtVal works with GridDataBP and SendDataOneBP.
        If IsNumeric(dvgData.Rows(SelectRow).Cells("dvgCValue").Value) Then
            Assortment = dvgData.Rows(SelectRow).Cells("dvgCValue").Value
            No = dvgData.Rows(SelectRow).Cells("dvgC").Value

            ' インデックス取得
            CngPmtVal(SelectRow, Assortment, No, GridDataBP, SendDataOneBP)
        Else
            ' A non-numeric value cell skips CngPmtVal, and only the row index is stored.
            SendDataOneBP = SelectRow
        End If
    End Sub

    ''' <summary>
    ''' Set 2-3.1.5 Individual change function to parameters 
    ''' save value the parameter data.
    ''' </summary>
    ''' <remarks>Set 2-3.1.5 Individual change function to parameters</remarks>
    Private Sub SendOneGP()
        ' Same selection and numeric-value steps as SendOneBP, applied to dgvData, GridDataGP and
        ' SendDataOneGP.
        Dim SelectRow As Integer                    '選択行位置   
        Dim Assortment As Integer                   ' アサインメント
        Dim No As Integer                           ' No.

        SelectRow = -1

        ' 現在選択されている行を取得する
        For Row As Integer = 0 To dgvData.RowCount - 1
            If dgvData.Rows(Row).Selected Then
                SelectRow = Row
                Exit For
            End If
        Next

        ' 一行も選択されていない場合は終了
        If SelectRow = -1 Then Exit Sub

        If IsNumeric(dgvData.Rows(SelectRow).Cells("dgvCValue").Value) Then
            Assortment = dgvData.Rows(SelectRow).Cells("dgvCValue").Value
            No = dgvData.Rows(SelectRow).Cells("dgvC").Value

            ' インデックスを取得
            CngPmtVal(SelectRow, Assortment, No, GridDataGP, SendDataOneGP)
        Else
            ' Only the row index is recorded when the value cell is not numeric.
            SendDataOneGP = SelectRow
        End If
    End Sub

#End Region
End Class
End Namespace
