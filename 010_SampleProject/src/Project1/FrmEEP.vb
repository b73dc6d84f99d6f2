Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace Project1
'---------------------------------------------------------------------------
'   EEPROM書込み画面（パラメータ）
'   前回の書込み時点(GLB_PrevUserData)から変わったパラメータを一覧し、
'   OKで EEPROM に書き込む。オブジェクト版は FrmOdsEEP。
'---------------------------------------------------------------------------
Friend Class FrmEEP
    Inherits System.Windows.Forms.Form
    Dim PVT_ExecOption As String
    Private pPara() As Glb0.Para
    Private pParaValid As Boolean
    Dim numBefore As Integer = 0
    Dim numAfter As Integer = 0
    Dim PVT_GPwriteFlg As Boolean = True

    Public Sub New()
        InitializeComponent()
        Me.Font = AppFonts.MiddleFont(False)
        ListView1.Font = AppFonts.SmallFont(False)
    End Sub

    ''' <summary>
    ''' ExecOption: /ALL, /SYSTEM, /USER, /GP で対象を選び、/明示的に書込 は変更が無くても確認して
    ''' 書き込む。/初期化 は既定値との差を一覧し、チェックした行を送信してから書き込む。
    ''' </summary>
    Sub Exec(ByVal ExecOption As String, Optional ByVal GPwriteFlg As Boolean = False)
        If Panaterm.TimFrmEEPDisable.Enabled = True Then Exit Sub
        GLB_OK = 0
        PVT_ExecOption = ExecOption
        PVT_GPwriteFlg = GPwriteFlg

        Dim uChk As Boolean = False
        If Not msd_cmd.MSD_check(uChk, ("通信エラー")) Then
            GLB_OK = 0
            Me.Close()
            Exit Sub
        End If

        Me.ListView1.Columns.Clear()
        If VB.InStr(ExecOption, "/初期化") <> 0 Then
            Me.ListView1.Columns.Add(GLB15.rm.GetString("ChangeFlag"), CInt(ListView1.Width / 32 * 4), HorizontalAlignment.Center)
            Me.ListView1.CheckBoxes = True
        Else
            Me.ListView1.Columns.Add(GLB15.rm.GetString("ChangeFlag"), 0, HorizontalAlignment.Center)
            Me.ListView1.CheckBoxes = False
        End If
        Me.ListView1.Columns.Add(GLB15.rm.GetString("FrmPara_FrmPara_AssortmentHeader"), CInt(ListView1.Width / 32 * 3), HorizontalAlignment.Center)
        Me.ListView1.Columns.Add(GLB15.rm.GetString("FrmPara_FrmPara_NoHeader"), CInt(ListView1.Width / 32 * 3), HorizontalAlignment.Center)
        Me.ListView1.Columns.Add(GLB15.rm.GetString("FrmPara_FrmPara_NameHeader"), CInt(ListView1.Width / 32 * 14), HorizontalAlignment.Left)
        Me.ListView1.Columns.Add(GLB15.rm.GetString("ChangeBefore"), CInt(ListView1.Width / 32 * 4), HorizontalAlignment.Right)
        numBefore = ListView1.Columns.Count - 1
        Me.ListView1.Columns.Add(GLB15.rm.GetString("ChangeAfter"), CInt(ListView1.Width / 32 * 4), HorizontalAlignment.Right)
        numAfter = ListView1.Columns.Count - 1
        Me.ListView1.Items.Clear()

        '対象の種別範囲（ユーザ 0-15, システム 16-31, GP 32-76）
        Dim Ranges As New List(Of Integer())
        If VB.InStr(ExecOption, "/ALL") <> 0 Then
            Ranges.Add(New Integer() {0, GLB_ParaX})
        ElseIf VB.InStr(ExecOption, "/SYSTEM") <> 0 Then
            Ranges.Add(New Integer() {16, GLB_ParaX})
        ElseIf VB.InStr(ExecOption, "/USER") <> 0 Then
            Ranges.Add(New Integer() {0, 15})
            If PVT_GPwriteFlg Then Ranges.Add(New Integer() {32, GLB_ParaX})
        ElseIf VB.InStr(ExecOption, "/GP") <> 0 Then
            Ranges.Add(New Integer() {32, GLB_ParaX})
        End If

        If VB.InStr(ExecOption, "/初期化") <> 0 Then
            For ax As Integer = 0 To GLB_ParaX
                For pr As Integer = 0 To GLB_ParaY
                    GLB_UserDataParallel(ax, pr) = -1
                Next
            Next
            If MSDA_cmd.MSDA_RecvUserDefPara(0, 15) = False Then
                GLB_OK = 0
                Me.Close()
                Exit Sub
            End If
            If VB.InStr(ExecOption, "/選択分のみ") <> 0 Then
                MakePara()
            End If
        End If

        Dim listCount As Integer = 0
        For Each rng As Integer() In Ranges
            For ax As Integer = rng(0) To rng(1)
                For pr As Integer = 0 To GLB_ParaY - 1
                    If GLB_ParaMenu(ax, pr).Name = "" Then Continue For
                    If Not Get_GLB_PrevUserData_Disp(GLB_axis_no, ax, pr, ExecOption) Then Continue For
                    Dim formerWork As Integer, laterWork As Integer
                    If VB.InStr(ExecOption, "/初期化") <> 0 Then
                        If GLB_UserDataParallel(ax, pr) = -1 Then Continue For
                        formerWork = GLB_user_data(ax, pr)
                        laterWork = Get_GLB_PrevUserData(GLB_axis_no, ax, pr, ExecOption)
                    Else
                        formerWork = Get_GLB_PrevUserData(GLB_axis_no, ax, pr, ExecOption)
                        laterWork = GLB_user_data(ax, pr)
                    End If
                    If formerWork = laterWork Then Continue For
                    Dim item As ListViewItem = Me.ListView1.Items.Add("")
                    item.Checked = (VB.InStr(ExecOption, "/初期化") <> 0)
                    item.SubItems.Add(VB.Format(ax, "00"))
                    item.SubItems.Add(VB.Format(pr, "000"))
                    item.SubItems.Add(GLB_ParaMenu(ax, pr).Name)
                    item.SubItems.Add(CStr(formerWork))
                    item.SubItems.Add(CStr(laterWork))
                    listCount += 1
                Next
            Next
        Next

        COM.ComResume = False
        If listCount <> 0 Then
            Me.ShowDialog()
        Else
            If VB.InStr(ExecOption, "/明示的に書込") <> 0 Then
                If UTY_Sure(GLB15.rm.GetString("FrmEEP_FrmEEP_Exec_NoChange"), GLB15.rm.GetString("WritingEEPROM")) Then
                    If COM.ComResume = True Then
                        If GLB_CommType = EnumCommType.usewifi Then
                            MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
                        Else
                            MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
                        End If
                        GLB_OK = 0
                    Else
                        CmdOk_Click(CmdOK, New System.EventArgs)
                    End If
                Else
                    GLB_OK = 0
                End If
            Else
                GLB_OK = 234
            End If
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' 指定したパラメータだけを EEPROM に書き込む（RTEX 設定画面）。
    ''' </summary>
    Sub Exec_Indv(ByVal ExecOption As String, ByRef tPara() As Para)
        GLB_OK = 0
        If tPara Is Nothing OrElse tPara.Length = 0 Then Exit Sub
        If VB.InStr(ExecOption, "/明示的に書込") <> 0 Then
            If UTY_Sure(GLB15.rm.GetString("WritingEEPROM"), GLB15.rm.GetString("WritingEEPROM")) = False Then Exit Sub
        End If
        Dim uflg As Boolean = False
        If Not msd_cmd.MSD_check(uflg, ("通信エラー")) Then Exit Sub
        Call COM_Lock(16)
        Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_InWriteEEP"))
        If msd_cmd.MSD_eeprom_Indv(tPara) Then
            Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_CompWriteEEP"))
            For i As Integer = 0 To tPara.Length - 1
                GLB_PrevUserData(GLB_axis_no, CInt(tPara(i).assortment), CInt(tPara(i).no)) = CInt(GLB_user_data(CInt(tPara(i).assortment), CInt(tPara(i).no)))
            Next
            GLB_OK = -1
        Else
            MsgBox(GLB15.rm.GetString("WritingEEPROM_ErrorMsg"))
        End If
        Call COM_UnLock(16)
    End Sub

    ''' <summary>
    ''' 前回の EEPROM 書込み時点の値(GLB_PrevUserData)を、まだ読んでいなければドライブから読む。
    ''' </summary>
    Public Sub ChkeckDataToUserData()
        CheckPoint("/未だなら読む/USER", False)
    End Sub

    Private Function Get_GLB_PrevUserData(ByVal axis_no As Integer, ByVal ParaX As Integer, ByVal ParaY As Integer, Optional ByVal ExecOption As String = "") As Integer
        ' In "/初期化" mode the value comes from GLB_UserDataParallel, which has no axis dimension,
        ' so axis_no is not used.
        If VB.InStr(ExecOption, "/初期化") <> 0 Then
            Get_GLB_PrevUserData = GLB_UserDataParallel(ParaX, ParaY)
        Else
            Get_GLB_PrevUserData = GLB_PrevUserData(axis_no, ParaX, ParaY)
        End If
    End Function

    ''' <summary>
    ''' A key may be listed always outside "/初期化", always for "/初期化" without "/選択分のみ", and otherwise
    ''' only if MakePara found it; when pParaValid is False nothing is listed.
    ''' </summary>
    Private Function Get_GLB_PrevUserData_Disp(ByVal axis_no As Integer, ByVal ParaX As Integer, ByVal ParaY As Integer, Optional ByVal ExecOption As String = "") As Boolean
        Dim bRv As Boolean = False      'セット済みの戻り値
        If VB.InStr(ExecOption, "/初期化") <> 0 Then    '初期化時(ELCH006_0026)は変更の有りだけを初期化
            If VB.InStr(ExecOption, "/選択分のみ") <> 0 Then
                'グループフレームのコントロール選択時(ELCH006_0026)は選択したコントロールを表示
                If pParaValid Then
                    For ix = LBound(pPara) To UBound(pPara)
                        ' MakePara stores assortment and no as strings, so they are converted back
                        ' for the comparison.
                        If (ParaX = CDbl(pPara(ix).assortment)) And ParaY = CDbl(pPara(ix).no) Then
                            bRv = True
                            Exit For
                        End If
                    Next
                End If
            Else
                '選択すべきコントロールがない場合（ELCH006_0046）
                '全てを表示
                bRv = True
            End If
        Else
            '通常処理時（初期化以外の時）
            bRv = True
        End If
        Return bRv
    End Function

    ''' <summary>
    ''' Collects into pPara the keys of the data rows under the node selected in FrmPara;
    ''' FrmPara.trvFile must have a selected node or SelectedNode.Level fails.
    ''' </summary>
    Private Sub MakePara()
        Dim CurrentNode As New TreeNode()  ' リストタグの全てのノード
        Dim nKind As Integer               ' FrmParaのツリービューのインデックス
        Dim w_name As String               ' 選択されているノードのテキスト
        Dim i As Integer, w_L As Integer
        Dim j As Integer, w_C As Integer
        Dim nSttRow As Integer = -1, nEndRow As Integer = -1
        Dim w_PrmLvl As Integer
        Dim w_doAdd As Boolean
        Dim SelectedNode As TreeNode
        nKind = FrmPara.cmbTheme.SelectedIndex
        SelectedNode = FrmPara.trvFile.SelectedNode
        w_PrmLvl = SelectedNode.Level
        w_name = SelectedNode.Text

        ' The block starts at the first row whose name one level below the node matches its text,
        ' and falls back to row 0.
        For i = 0 To GLB_SetItemYCount
            If GLB_SetItem(nKind, w_PrmLvl + 1, i) = w_name Then
                nSttRow = i
                Exit For
            End If
        Next i
        If nSttRow = -1 Then
            nSttRow = 0
        End If
        ' It ends just before the first later row whose name differs, or at the last row.
        For i = 0 To GLB_SetItemYCount
            If nSttRow < i Then
                If GLB_SetItem(nKind, w_PrmLvl + 1, i) <> w_name Then
                    nEndRow = i - 1
                    Exit For
                End If
            End If
        Next i
        If nEndRow = -1 Then
            nEndRow = GLB_SetItemYCount
        End If
        w_doAdd = False
        w_C = 0
        ' pPara always has at least one element, so pParaValid, not the array length, says whether
        ' it holds any key.
        ReDim pPara(w_C)
        For i = nSttRow To nEndRow
            Select Case GLB_SetItem(nKind, 0, i)
                Case "D" 'Data行
                    If IsNumeric(GLB_SetItem(nKind, 4, i)) And IsNumeric(GLB_SetItem(nKind, 5, i)) Then
                        Dim ax As Integer
                        Dim pr As Integer
                        ax = CInt(GLB_SetItem(nKind, 4, i))
                        pr = CInt(GLB_SetItem(nKind, 5, i))
                        ' Only indexes inside the 0-76 by 0-256 tables are kept, and items with
                        ' attribute 8 are left out.
                        If (ax >= 0 And ax <= 76 And pr >= 0 And pr <= 256) Then
                            If PMT_ChkAtr(ax, pr, 8) = False Then
                                ReDim Preserve pPara(w_C)
                                pPara(w_C).assortment = CStr(ax)
                                pPara(w_C).no = CStr(pr)
                                w_C = w_C + 1
                                w_doAdd = True
                            End If
                        End If
                    End If
            End Select
        Next i
        pParaValid = w_doAdd
    End Sub

    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        GLB_OK = 0
        Me.Close()
        Panaterm.TimFrmEEPDisable.Enabled = True
    End Sub

    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOK.Click
        Dim uflg As Boolean
        Dim ax As Integer
        Dim pr As Integer
        ' Disabled so a second click cannot start another write while this one runs; it is enabled
        ' again only after a failed EEPROM write.
        Me.CmdOK.Enabled = False
        If Not msd_cmd.MSD_check(uflg, ("通信エラー")) Then
            MsgBox(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_CommunicationFailed").ToString, MsgBoxStyle.OkOnly, GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_WriteEEP").ToString)
            Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_WriteEEPFail").ToString)
            GLB_OK = 0
            Exit Sub
        End If
        Dim sts As Boolean
        If COM.ComResume = True Then
            If GLB_CommType = EnumCommType.usewifi Then
                MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
            Else
                MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
            End If
            GLB_OK = 0
        Else
            ' COM_Lock(16) and COM_UnLock(16) bracket the whole write; no exit may be placed
            ' between them or the lock stays held.
            Call COM_Lock(16)
            If VB.InStr(PVT_ExecOption, "/ALL") <> 0 Then
                If VB.InStr(PVT_ExecOption, "/初期化") <> 0 Then
                    ' In "/初期化" mode the checked rows are sent to the drive first, so the EEPROM
                    ' command below stores the reset values.
                    SendAll()
                End If
                Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_InWriteEEPSU").ToString)
                sts = msd_cmd.MSD_eeprom(4)
                If sts = False Then
                    MsgBox(GLB15.rm.GetString("WritingEEPROM_ErrorMsg"))
                Else
                    Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_CompWriteEEPSU").ToString)
                    CheckPoint("/強制設定/ALL", True)
                End If
            ElseIf VB.InStr(PVT_ExecOption, "/SYSTEM") <> 0 Then
                If VB.InStr(PVT_ExecOption, "/初期化") <> 0 Then
                    SendAll()
                End If
                Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_InWriteEEPS").ToString)
                sts = msd_cmd.MSD_eeprom(1)
                If sts = False Then
                    MsgBox(GLB15.rm.GetString("WritingEEPROM_ErrorMsg"))
                Else
                    Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_CompWriteEEPS").ToString)
                    CheckPoint("/強制設定/SYSTEM", True)
                End If
            ElseIf VB.InStr(PVT_ExecOption, "/USER") <> 0 Then
                If VB.InStr(PVT_ExecOption, "/初期化") <> 0 Then
                    SendAll()
                End If
                Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_InWriteEEP").ToString)
                If PVT_GPwriteFlg = True Then
                    sts = msd_cmd.MSD_eeprom(3)
                Else
                    sts = msd_cmd.MSD_eeprom(0)
                End If
                If sts = False Then
                    MsgBox(GLB15.rm.GetString("WritingEEPROM_ErrorMsg"))
                Else
                    Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_CompWriteEEP").ToString)
                    CheckPoint("/強制設定/USER", PVT_GPwriteFlg)
                End If
            ElseIf VB.InStr(PVT_ExecOption, "/GP") <> 0 Then
                If VB.InStr(PVT_ExecOption, "/初期化") <> 0 Then
                    SendAll()
                End If
                Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_InWriteEEP").ToString)
                sts = msd_cmd.MSD_eeprom(2)
                If sts = False Then
                    MsgBox(GLB15.rm.GetString("WritingEEPROM_ErrorMsg"))
                Else
                    Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_CompWriteEEP").ToString)
                    CheckPoint("/強制設定/GP", True)
                End If
            End If
            Call COM_UnLock(16)
            ' sts stays False when no option key matched, which is handled like a failed write and
            ' keeps the dialog open.
            If sts = True Then
                GLB_OK = -1
            Else
                Me.CmdOK.Enabled = True
                GLB_OK = 0
                Exit Sub
            End If
        End If
        Me.Close()
        Panaterm.TimFrmEEPDisable.Enabled = True
    End Sub

    ''' <summary>
    ''' Reads the parameter blocks back from the drive after a write; with "/未だなら読む" it reads only
    ''' when the axis has no valid copy yet.
    ''' </summary>
    Public Sub CheckPoint(ByRef Order As String, ByVal GPwriteFlg As Boolean)
        If VB.InStr(Order, "/未だなら読む") = 0 OrElse GLB_PrevUserDataValid(GLB_axis_no) = False Then
            ' Marked valid before the communication check, so a failed check still leaves the flag
            ' True.
            GLB_PrevUserDataValid(GLB_axis_no) = True
            Dim uflg As Boolean
            If msd_cmd.MSD_check(uflg, ("通信エラー")) = True Then
                If VB.InStr(Order, "/ALL") <> 0 Then
                    ' Blocks 0-15 are read as user data and 16-31 and 32-76 as system data,
                    ' matching the key ranges used in Exec.
                    Void = MSDA_cmd.MSDA_RecvUserParaData(0, 15, GLB_axis_no)
                    Void = MSDA_cmd.MSDA_RecvSystemParaData(16, 31, GLB_axis_no)
                    Void = MSDA_cmd.MSDA_RecvSystemParaData(32, 76, GLB_axis_no)
                    GLB_ParaSync = True
                    GLB_ParaSyncSys = True
                ElseIf VB.InStr(Order, "/SYSTEM") <> 0 Then
                    Void = MSDA_cmd.MSDA_RecvSystemParaData(16, 31, GLB_axis_no)
                    Void = MSDA_cmd.MSDA_RecvSystemParaData(32, 76, GLB_axis_no)
                    GLB_ParaSyncSys = True
                ElseIf VB.InStr(Order, "/USER") <> 0 Then
                    Void = MSDA_cmd.MSDA_RecvUserParaData(0, 15, GLB_axis_no)
                    If GPwriteFlg = True Then
                        Void = MSDA_cmd.MSDA_RecvSystemParaData(32, 76, GLB_axis_no)
                        GLB_ParaSyncSys = True
                    End If
                    GLB_ParaSync = True
                ElseIf VB.InStr(Order, "/GP") <> 0 Then
                    Void = MSDA_cmd.MSDA_RecvSystemParaData(32, 76, GLB_axis_no)
                    GLB_ParaSyncSys = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends every checked row, or every row when the list has no checkboxes.
    ''' </summary>
    Private Sub SendAll()
        For ListIndex As Integer = 0 To ListView1.Items.Count - 1
            Dim newElement As New ListViewItem
            newElement = ListView1.Items(ListIndex)
            Dim w_doCng As Boolean
            If ListView1.CheckBoxes = True Then
                If newElement.Checked = True Then
                    w_doCng = True
                Else
                    w_doCng = False
                End If
            Else
                w_doCng = True
            End If
            If w_doCng = True Then
                ' Subitems 1 and 2 hold the zero-padded first and second index and numAfter holds
                ' the after value, so this parse depends on the column order built in Exec.
                CngPmtVal(CInt(newElement.SubItems(1).Text), CInt(newElement.SubItems(2).Text), CInt(newElement.SubItems(numAfter).Text))
            End If
        Next ListIndex
    End Sub

    ''' <summary>
    ''' The current value is read from the drive first so the comparison with V uses the drive's
    ''' value; nothing is sent when they are equal.
    ''' </summary>
    Private Sub CngPmtVal(ByVal pag As Integer, ByVal Cur As Integer, ByVal V As Integer)
        ' Only the low 8 bits are used, so an index above 255 wraps.
        Dim ax As Short = CShort(pag And 255)
        Dim pr As Short = CShort(Cur And 255)
        Dim uflg As Boolean
        If (V > Integer.MaxValue) Then V = Integer.MaxValue
        If (V < Integer.MinValue) Then V = Integer.MinValue

        If PMT_ChkAtr(ax, pr, 8) Then
            If Not MSDA_cmd.MSDA_RecvOneSysPara(ax, pr) Then  ' ｴﾗｰ(ﾊﾟﾗﾒｰﾀ読込み ｴﾗｰﾒｯｾｰｼﾞ) ?
                working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
                Exit Sub
            End If
        ElseIf Not MSDA_cmd.MSDA_RecvOneGpPara(ax, pr, PVT_GPwriteFlg) Then  ' ｴﾗｰ?
            working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
            Exit Sub
        End If
        If GLB_user_data(ax, pr) = V Then
        Else
            Dim OldV As Integer = GLB_user_data(ax, pr)
            ' Items with either bit of 384 set are never changed here; items with attribute 8 also
            ' need GLB_UserLevel of at least 2.
            If Not PMT_ChkAtr(ax, pr, 384) Then
                If PMT_ChkAtr(ax, pr, 8) Then
                    If GLB_UserLevel >= 2 Then
                        Void = PMT_SetValue(ax, pr, V)
                        If GLB_ParaSource = EnumParaSource.psdriver Then
                            If COM.GLB_Port Then
                                working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting").ToString, True)
                                uflg = True
                                If Not msd_cmd.MSD_check(uflg, GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString) Then
                                    ' PMT_SetValue already changed the local copy, so it is put
                                    ' back when the write fails.
                                    GLB_user_data(ax, pr) = OldV
                                    working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
                                    Exit Sub
                                End If
                                If Not MSDA_cmd.MSDA_SendOneSysPara(ax, pr) Then
                                    GLB_user_data(ax, pr) = OldV
                                    working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
                                    Exit Sub
                                End If
                                working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading").ToString, True)
                                ' Read back so the local copy holds what the drive accepted.
                                MSDA_cmd.MSDA_RecvOneSysPara(ax, pr)
                                working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Change").ToString, False)
                            End If
                        Else
                            ' Without a driver source the value changes only locally and the sync
                            ' flag is cleared.
                            GLB_ParaSyncSys = False
                        End If
                    End If
                Else
                    Void = PMT_SetValue(ax, pr, V)
                    If GLB_ParaSource = EnumParaSource.psdriver Then
                        If COM.GLB_Port Then
                            working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting").ToString, True)
                            uflg = True
                            If Not msd_cmd.MSD_check(uflg, GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString) Then
                                GLB_user_data(ax, pr) = OldV
                                working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
                                Exit Sub
                            End If

                            If Not MSDA_cmd.MSDA_SendOneGpPara(ax, pr, PVT_GPwriteFlg) Then
                                GLB_user_data(ax, pr) = OldV
                                working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
                                Exit Sub
                            End If
                            working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading").ToString, True)
                            MSDA_cmd.MSDA_RecvOneGpPara(ax, pr, PVT_GPwriteFlg)
                            working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Change").ToString, False)
                        End If
                    Else
                        ' Same as above for the non-system branch, clearing GLB_ParaSync instead.
                        GLB_ParaSync = False
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub working(ByRef msg As String, ByRef SW As Boolean)
        If msg <> "" Then
            Panaterm.UpdStat(msg)
        End If
        If SW = True Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub

    Private Sub FrmEEP_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Visible = False
    End Sub

    Private Sub FrmEEP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Icon = CType(GLB15.rm.GetObject("IcoWELVAREX"), System.Drawing.Icon)
        If GLB15.AutoScrolEnable(Me.Name, Me.GetType) = True Then
            Me.AutoScroll = True
        End If
    End Sub

End Class
End Namespace
