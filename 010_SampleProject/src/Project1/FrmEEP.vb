Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace Project1
'---------------------------------------------------------------------------
'   EEPROM書込み画面（パラメータ）
'   前回の書込み時点(GLB_PrevUserData)から変わったパラメータを一覧し、
'   OKで EEPROM に書き込む。書込み・送信・画面はオブジェクト版 FrmOdsEEP のもの。
'---------------------------------------------------------------------------
Friend Class FrmEEP
    Inherits FrmOdsEEP

    ''' <summary>
    ''' ExecOption: /ALL, /SYSTEM, /USER, /GP で対象を選び、/明示的に書込 は変更が無くても確認して
    ''' 書き込む。/初期化 は既定値との差を一覧し、チェックした行を送信してから書き込む。
    ''' </summary>
    Overloads Sub Exec(ByVal ExecOption As String, Optional ByVal GPwriteFlg As Boolean = False)
        If Panaterm.TimFrmEEPDisable.Enabled = True Then Exit Sub
        ' GLB_OK starts at 0, so every early exit below reports that nothing was written; later
        ' this method sets it to 234 only when no parameter differs and no explicit write was
        ' requested.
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
        ' In /初期化 mode the change-flag column gets 4/32 of the list width and rows get checkboxes
        ' so the user can choose what to send; otherwise width 0 hides it. For example, a 640 px
        ' list gives 640 / 32 * 4 = 80 px.
        If VB.InStr(ExecOption, "/初期化") <> 0 Then
            Me.ListView1.Columns.Add(GLB15.rm.GetString("ChangeFlag"), CInt(ListView1.Width / 32 * 4), HorizontalAlignment.Center)
            Me.ListView1.CheckBoxes = True
        Else
            Me.ListView1.Columns.Add(GLB15.rm.GetString("ChangeFlag"), 0, HorizontalAlignment.Center)
            Me.ListView1.CheckBoxes = False
        End If
        Me.ListView1.Columns.Add(GLB15.rm.GetString("FrmPara_FrmPara_AssortmentHeader"), CInt(ListView1.Width / 32 * 3), HorizontalAlignment.Center)
        ' The saved indexes follow the order in which columns are added: change flag is 0, type is
        ' numMain = 1, number is numSub = 2, and the after-value is numAfter = 5.
        numMain = ListView1.Columns.Count - 1       'FrmOdsEEP_Load はこの列（種別）で並べる
        Me.ListView1.Columns.Add(GLB15.rm.GetString("FrmPara_FrmPara_NoHeader"), CInt(ListView1.Width / 32 * 3), HorizontalAlignment.Center)
        numSub = ListView1.Columns.Count - 1
        Me.ListView1.Columns.Add(GLB15.rm.GetString("FrmPara_FrmPara_NameHeader"), CInt(ListView1.Width / 32 * 14), HorizontalAlignment.Left)
        Me.ListView1.Columns.Add(GLB15.rm.GetString("ChangeBefore"), CInt(ListView1.Width / 32 * 4), HorizontalAlignment.Right)
        Me.ListView1.Columns.Add(GLB15.rm.GetString("ChangeAfter"), CInt(ListView1.Width / 32 * 4), HorizontalAlignment.Right)
        numAfter = ListView1.Columns.Count - 1
        Me.ListView1.Items.Clear()

        '対象の種別範囲（ユーザ 0-15, システム 16-31, GP 32-76）
        Dim Ranges As New List(Of Integer())
        ' Only the first option found counts, checked in the order /ALL, /SYSTEM, /USER, /GP. If
        ' none is present, Ranges stays empty and no row is listed. /USER with the GP flag lists
        ' two ranges: 0 to 15, then 32 to GLB_ParaX.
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

        ' Every GLB_UserDataParallel entry is set to -1 first, so the list loop below skips any
        ' entry still at -1 after the receive and the optional MakePara. This reset covers
        ' GLB_ParaY, but the list loop stops at GLB_ParaY - 1.
        If VB.InStr(ExecOption, "/初期化") <> 0 Then
            For ax As Integer = 0 To GLB_ParaX
                For pr As Integer = 0 To GLB_ParaY
                    GLB_UserDataParallel(ax, pr) = -1
                Next
            Next
            ' If the receive fails, the form closes with GLB_OK still 0.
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
                    If Not GLB_user_use(ax, pr) Then Continue For
                    If Not Get_GLB_PrevUserData_Disp(GLB_axis_no, ax, pr, ExecOption) Then Continue For
                    Dim formerWork As Integer, laterWork As Integer
                    ' In /初期化 mode the roles are swapped: the current value is shown as "before"
                    ' and the value from Get_GLB_PrevUserData as "after". For example, current 300
                    ' and returned 100 give a row 300 → 100.
                    If VB.InStr(ExecOption, "/初期化") <> 0 Then
                        If GLB_UserDataParallel(ax, pr) = -1 Then Continue For
                        formerWork = GLB_user_data(ax, pr)
                        laterWork = Get_GLB_PrevUserData(GLB_axis_no, ax, pr, ExecOption)
                    Else
                        formerWork = Get_GLB_PrevUserData(GLB_axis_no, ax, pr, ExecOption)
                        laterWork = GLB_user_data(ax, pr)
                    End If
                    ' Equal values add no row, so listCount counts only differing parameters.
                    If formerWork = laterWork Then Continue For
                    Dim item As ListViewItem = Me.ListView1.Items.Add("")
                    ' Rows start checked only in /初期化 mode, the only mode that shows checkboxes.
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

        ' ComResume is cleared before the dialog or confirmation, so the check after UTY_Sure sees
        ' only a resume flagged during this run.
        COM.ComResume = False
        ' When rows exist, the modal dialog's buttons decide the outcome. Otherwise the form is
        ' closed here without showing it.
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
                        ' After confirmation, the OK handler runs directly even though no row
                        ' differs.
                        CmdOk_Click(CmdOK, New System.EventArgs)
                    End If
                Else
                    GLB_OK = 0
                End If
            Else
                ' The value 234 separates "nothing to write" from 0, which means cancelled or
                ' failed.
                GLB_OK = 234
            End If
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' 指定したパラメータだけを EEPROM に書き込む（RTEX 設定画面）。
    ''' </summary>
    Sub Exec_Indv(ByVal ExecOption As String, ByRef tPara() As Para)
        ' GLB_OK stays 0 for an empty or missing array, a declined confirmation, a failed check or
        ' a failed write; it becomes -1 only after a successful write.
        GLB_OK = 0
        If tPara Is Nothing OrElse tPara.Length = 0 Then Exit Sub
        If VB.InStr(ExecOption, "/明示的に書込") <> 0 Then
            If UTY_Sure(GLB15.rm.GetString("WritingEEPROM"), GLB15.rm.GetString("WritingEEPROM")) = False Then Exit Sub
        End If
        Dim uflg As Boolean = False
        If Not msd_cmd.MSD_check(uflg, ("通信エラー")) Then Exit Sub
        ' COM_Lock(16) is taken only after every early exit, and both the success and failure
        ' paths reach COM_UnLock(16).
        Call COM_Lock(16)
        Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_InWriteEEP"))
        If msd_cmd.MSD_eeprom_Indv(tPara) Then
            Panaterm.UpdStat(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_CompWriteEEP"))
            ' After a successful write, each written parameter's current value is copied into
            ' GLB_PrevUserData for the current axis, so a later Exec no longer lists it as
            ' changed.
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

End Class
End Namespace
