' Lets the user pick the block that a block-operation parameter points to, and writes that choice
' to the drive. Exec clears the result flag and shows the dialog modally. Load builds the combo
' list with GetComboItem and preselects the value held in Pr6.28. Each selection change updates
' CurrentPara, and OK writes CurrentPara to the shared user-data table, sends it, commits it to
' EEPROM and reads it back, leaving SelectRT as the result Exec returns.
Namespace Project1
Friend Class FrmBlkChk
    Inherits System.Windows.Forms.Form
    Dim at As FrmBlkChk
    Dim SelectRT As Boolean
    ''' <summary>ブロック先頭パラメータ番号</summary>
    Dim CurrentPara As Integer

    ''' <summary>
    ''' Returns True only when OK both sent the value and wrote it to EEPROM; Cancel or closing the
    ''' window leaves the False set here.
    ''' </summary>
    Public Function Exec() As Boolean
        SelectRT = False
        ShowDialog()
        Return SelectRT
    End Function

    Private Sub FrmBlkChk_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        Dim item As Object

        Me.Icon = CType(rm.GetObject("IcoWELVAREX"), Icon)
        Font = AppFonts.MiddleFont(False)

        'コンボボックスの項目準備　「0:未使用」
        item = GetComboItem()

        'ブロック先頭パラメータを取得
        LblStartPara.Text = CStr(item(GLB_BlockEditC.blk))

        '配列にコンボボックス内容を貼り付け
        CbSelect.Items.AddRange(item)

        '現在のパラメタを選択状態に
        CurrentPara = CInt(GLB_user_data(6, 28))
        ' The combo list starts at min_data, so the stored value is shifted down to find its
        ' entry; for example, min_data 1 and value 3 select the third entry.
        CbSelect.SelectedText = CStr(item(CurrentPara - GLB0.GLB_ParaMenu(GLB0.GLB_BlockOpeParameter(0).Assort, GLB0.GLB_BlockOpeParameter(0).No).min_data))
        LblParaName.Text = "Pr6.28 " & ChrW(&H300C) & GLB0.GLB_ParaMenu(GLB0.GLB_BlockOpeParameter(0).Assort, GLB0.GLB_BlockOpeParameter(0).No).Name & ChrW(&H300D)

        'Pr6.28が該当のブロック設定なら
        If CurrentPara = GLB_BlockEditC.blk Then
            CmdOk.Enabled = False
        End If
    End Sub

    Private Function GetComboItem() As String()
        Dim item() As String
        Dim num As Integer
        With GLB0.GLB_ParaMenu(GLB0.GLB_BlockOpeParameter(0).Assort, GLB0.GLB_BlockOpeParameter(0).No)
            '表示データ数　ここを基にしないと最後の番号が表示されない場合がある(さしあたってのFFT調整用)
            num = .max_data - .min_data
            '番号と値が数値合わせばあいはそのままコピー
            If UBound(.Input) = num Then
                item = CType(.Input.Clone, String())
            Else
                Dim list(num) As String
                'テキスト状の数値は番号で置き換える
                Dim temp(.Input.Length - 1) As Integer
                Dim separators() As Char = {":"c, "："c}
                Dim pos As Integer
                Dim code As Integer
                For i As Integer = 0 To .Input.Length - 1
                    '数値部の長さは不定、またデータはPAD無し　に起因するが汚いコードだよな(汗)
                    temp(i) = CInt(Strings.Left(.Input(i), .Input(i).IndexOfAny(separators)))
                Next i
                pos = 0
                code = 0
                ' This fills the gaps in the range. With min 0, max 3 and Input {"0:A","2:B"}, the
                ' list becomes "0:A", "1:"+resource text, "2:B", "3:"+resource text.
                For i As Integer = .min_data To .max_data
                    code = System.Array.IndexOf(temp, i)
                    If code = -1 Then
                        '該当なしの番号を表示する場合
                        list(pos) = i & ":" & rm.GetString("FrmMonitor_FrmMonitor_MakerUse_Name")
                    Else
                        list(pos) = .Input(code)
                    End If
                    pos += 1
                Next i
                item = CType(list.Clone, String())
            End If
        End With
        Return item
    End Function
    Private Sub CbSelect_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CbSelect.SelectedValueChanged
        ' This reverses the offset used in Load: the entry index plus min_data gives the parameter
        ' value.
        CurrentPara = CbSelect.SelectedIndex + GLB0.GLB_ParaMenu(GLB0.GLB_BlockOpeParameter(0).Assort, GLB0.GLB_BlockOpeParameter(0).No).min_data
        If CurrentPara = GLB_BlockEditC.blk Then
            CmdOk.Enabled = False
        Else
            CmdOk.Enabled = True
        End If
    End Sub

    Private Sub working(ByRef msg As String, ByRef SW As Boolean)
        If msg <> "" Then Panaterm.UpdStat(msg)
        If SW Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub

    Private Sub CmdOk_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles CmdOk.Click
        Dim msg As String
        Dim item As BlockOpeParameter = GLB0.GLB_BlockOpeParameter(0)
        ' The old value is kept so it can be put back if the send fails.
        Dim bUserData As Integer = CInt(GLB_user_data(item.Assort, item.No))

        '書き込む
        GLB_user_data(item.Assort, item.No) = CurrentPara
        msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting").ToString
        working(msg, True)
        SelectRT = MSDA_cmd.MSDA_SendOnePara(CShort(item.Assort), CShort(item.No))

        If SelectRT Then
            msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString
            working(msg, True)
            msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading").ToString
            working(msg, True)
            ' The send does not save the value by itself; this EEPROM write does, and its result
            ' becomes the dialog's result.
            SelectRT = MSDA_cmd.MSDA_EepromOne(CShort(item.Assort), CShort(item.No))
            If SelectRT Then
                MSDA_cmd.MSDA_RecvOnePara(CShort(item.Assort), CShort(item.No))
                msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Change").ToString
                working(msg, False)
                Glb0.GLB_PrevUserData(Glb0.GLB_axis_no, item.Assort, item.No) = CInt(Glb0.GLB_user_data(item.Assort, item.No))
            Else
                ' If the EEPROM write fails, the new value stays in the user-data table; only the
                ' send-failure branch restores it.
                msg = rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_WriteEEPFail")
                working(msg, False)
                MsgBox(rm.GetString("WritingEEPROM_ErrorMsg"), MsgBoxStyle.OkOnly, rm.GetString("WritingEEPROM"))
            End If
        Else
            'パラメータ送信失敗から、データを取り消す
            GLB_user_data(item.Assort, item.No) = bUserData
            msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString
            working(msg, False)
            MsgBox(rm.GetString("FrmPara_FrmPara_MnuUsrPrmSouShin_Click_16BitFailed"), MsgBoxStyle.OkOnly, rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send"))
        End If
        item = Nothing
        ' The dialog closes after every outcome, so Exec returns once OK finishes.
        Me.Close()
    End Sub

    Private Sub CmdCancel_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub
End Class
End Namespace
