' Partial class of the block editor form holding its grid column and parameter types, the
' double-click editing of the block/program, task and custom grids, the menu handlers, close
' handling and drag-and-drop loading of an .obj5 file. A double-click records the row in SendRowE,
' SendRowT or SendRowC, opens a modal input form, and on success passes the row's index and values
' to CngEditorVal and restarts TimReDisp. SetParameterStatus fills GLB_Blk_Status and the sync
' flags, and must run before ReadFromChange, which builds the title from ReadName. FormClosed
' reads GLB_ParaSync to decide whether FrmOdsEEP runs. Long operations are wrapped in
' SwitchingFormEnabled(False) and SwitchingFormEnabled(True).
Imports BlockEditor2
Imports System.IO

Namespace Project1
Partial Friend Class FrmBlockEditor
    Inherits System.Windows.Forms.Form

    '# コントロール

    '# 共通

    '# ブロック・プログラムエディタ
    '# タスクエディタ
    '# カスタムパラメータエディタ

    Private Enum ColItem
        ''' <summary>
        ''' Column positions in the block and program grids, counted from RowNo = 0: Settings 1,
        ''' Assort_C 2, No_C 3, Value_C 4, Index_C 5, Assort_D 6, No_D 7, Value_D 8, Index_D 9.
        ''' dgvEditor_CellDoubleClick uses these numbers as cell indexes, so inserting a member
        ''' moves every later column.
        ''' </summary>
        RowNo = 0
        Settings
        Assort_C
        No_C
        Value_C
        Index_C
        Assort_D
        No_D
        Value_D
        Index_D
    End Enum

    ''' <summary>
    ''' The enum is used as two integer constants, a width of 930 and a height of 575.
    ''' </summary>
    Private Enum Form_Size
        Width = 930
        Height = 575
    End Enum


    ''' <summary>
    ''' Cmd is 0 and Data is 1.
    ''' </summary>
    Private Enum GpIndex
        Cmd = 0
        Data
    End Enum

    ''' <summary>
    ''' One parameter row: display keys, limits, value and type. Kind is the field compared with
    ''' "CS" in dgvData_custom_CellDoubleClick to choose the input form.
    ''' </summary>
    Private Structure GridPara
        Dim main_index As String        ' アサイメント表記　メインインデックス
        Dim sub_index As String         ' アサイメント表記　サブインデックス
        Dim assortment As String        ' No表記　アサイメント
        Dim no As String                ' No表記　パラメータNo
        Dim Name As String              ' パラメータ名称
        Dim max_data As Integer         ' パラメータ上限
        Dim min_data As Integer         ' パラメータ下限
        Dim Value As String             ' 設定値
        Dim eep As Integer              ' 非電源再投入　1:有効　0:無効
        Dim Type As String              ' 種類　CMD/DAT
        Dim Attrib As Short             ' アトリビュート
        Dim Unit As String              ' 単位
        Dim Kind As String
        Dim Index As Integer
    End Structure

    ''' <summary>
    ''' New String(size) creates size + 1 slots, indexes 0 to size, so Initialize(3) gives four
    ''' empty strings. Count and Csel both start at -1.
    ''' </summary>
    Public Structure InputItemEdit
        Dim Count As Integer
        Dim Csel As Integer
        Dim Item() As String
        Sub Initialize(ByVal size As Integer)
            Me.Count = -1
            Me.Csel = -1
            Me.Item = New String(size) {}
            For i As Integer = LBound(Item) To UBound(Item)
                Me.Item(i) = ""
            Next
        End Sub
    End Structure

    ''' <summary>
    ''' Same layout as InputItemEdit without Csel: Initialize(size) makes size + 1 empty strings and
    ''' sets Count to -1.
    ''' </summary>
    Public Structure InputItemTask
        Dim Count As Integer
        Dim Item() As String
        Sub Initialize(ByVal size As Integer)
            Me.Count = -1
            Me.Item = New String(size) {}
            For i As Integer = LBound(Item) To UBound(Item)
                Me.Item(i) = ""
            Next
        End Sub
    End Structure

    '######################################################################
    'グリッド : 選択行のセル選択を設定
    '
    '   引数 : なし
    '
    '   戻値 : 成功時 True
    '
    '######################################################################
    Private Function SelectSetGP() As Boolean
        ' Finds the first selected row of dgvData and fixes the selected cell. If the current cell
        ' is in the RowNo column, the row's RowNo cell is selected. Otherwise the dgvCValue cell
        ' is selected. If that cell is already selected, dgvData_CellEnter is called directly so
        ' its enter handling still runs. Any exception, such as CurrentCell being Nothing, gives
        ' False.
        Dim bRet As Boolean

        '変数初期化
        bRet = True

        Try
            For i As Integer = 0 To dgvData.RowCount - 1
                With dgvData.Rows(i)
                    If .Selected = True Then
                        If dgvData.CurrentCell.ColumnIndex = ColItem.RowNo Then
                            .Cells(CInt(ColItem.RowNo)).Selected = True
                        Else
                            If .Cells("dgvCValue").Selected Then
                                dgvData_CellEnter(dgvData, Nothing)
                            Else
                                .Cells("dgvCValue").Selected = True
                            End If
                        End If
                        Exit For
                    End If
                End With
            Next

        Catch ex As Exception
            bRet = False
        End Try

        '関数値を返す
        SelectSetGP = bRet
    End Function


    ''' <summary>
    ''' Records where the parameters came from. ReadFrom takes State. ReadName takes fname for
    ''' toFile and a resource text for every other case. Only toAmp sets GLB_ParaSync and
    ''' GLB_ParaSyncSys to True; all other states clear both. FormClosed runs FrmOdsEEP only while
    ''' GLB_ParaSync is True.
    ''' </summary>
    Public Sub SetParameterStatus(ByVal State As Glb0.BlkSet, Optional ByVal fname As String = "")
        GLB_Blk_Status.ReadFrom = State
        Select Case State
            Case Glb0.BlkSet.toAmp
                GLB_Blk_Status.ReadName = GLB15.rm.GetString("ModPop_ModPop_POP_SetStat_FromAMP")
                GLB_ParaSync = True
                GLB_ParaSyncSys = True
            Case Glb0.BlkSet.toFile
                GLB_Blk_Status.ReadName = fname
                GLB_ParaSync = False
                GLB_ParaSyncSys = False
            Case Glb0.BlkSet.toDef
                GLB_Blk_Status.ReadName = GLB15.rm.GetString("ModPop_ModPop_POP_SetStat_Def")
                GLB_ParaSync = False
                GLB_ParaSyncSys = False
            Case Glb0.BlkSet.toBefore
                GLB_Blk_Status.ReadName = GLB15.rm.GetString("FrmAxis_FrmAxis_Set232Axis_ChangeID")
                GLB_ParaSync = False
                GLB_ParaSyncSys = False
            Case Else
                GLB_Blk_Status.ReadName = GLB15.rm.GetString("FrmMonitor_FrmMonitor_NoSelect")
                GLB_ParaSync = False
                GLB_ParaSyncSys = False
        End Select
    End Sub

    ''' <summary>
    ''' Sets the title to frmName &amp; "(" &amp; ReadName &amp; ")". For example, "Editor" and
    ''' "a.obj5" give "Editor(a.obj5)". It returns at once on a disposed form because it touches
    ''' controls and timers. TimDispMessage starts only when com.ComResume is False, and TimReDisp
    ''' starts only when StopFlg is False.
    ''' </summary>
    Private Sub ReadFromChange()              ' .obj5 or com.
        If Me.IsDisposed Then   'すでに打ち切られているなら何もしない
            Exit Sub
        End If
        Me.Text = Me.frmName & "(" & Glb0.GLB_Blk_Status.ReadName & ")"

        If com.ComResume = False Then                                  ' No errorist and Succeed Serial connect.   '
            Me.TimDispMessage.Enabled = True            ' このタイマーでCom.の切断を検出する
        End If
        If Me.StopFlg = False Then
            Me.TimReDisp.Enabled = True                 ' このタイマーでモニター状態を検出する
        End If
    End Sub

    '######################################################################
    '  機能：各パラメータウィンドウ共通の、他ウィンドウへの移動可・不可状態を設定します。
    ' 　引数：SetAble  FalseならばEnableをFalseにする
    '######################################################################
    Private Sub SwitchingFormEnabled(ByVal SetAble As Boolean)
        ' ツールバー フォルダ、保存、印刷等は、実行中は不可
        Me.ToolStrip1.Enabled = SetAble

        ' メニューバー　実行中は不可
        Panaterm.MainMenu1.Enabled = SetAble

        ' データグリッド
        If 0 < Count_BCE Then Me.dgvBlockEdit.Enabled = SetAble
        ' The block and program grids are switched only when their counts are above zero, so an
        ' empty grid keeps its current Enabled state.
        If 0 < Count_PCE Then Me.dgvProgEdit.Enabled = SetAble

        Me.dvgData.Enabled = SetAble
        Me.dgvData_task.Enabled = SetAble
        Me.dgvData_custom.Enabled = SetAble

        Me.dgvData.Enabled = SetAble

        ' Scrollbars are set back to Both only when enabling. Because the shared
        ' Panaterm.MainMenu1 is disabled here too, every False call needs a matching True call or
        ' the main menu stays off.
        If SetAble Then
            Me.dvgData.ScrollBars = ScrollBars.Both
            Me.dgvData_task.ScrollBars = ScrollBars.Both
            Me.dgvData_custom.ScrollBars = ScrollBars.Both
            Me.dgvData.ScrollBars = ScrollBars.Both
        End If
    End Sub

    '######################################################################
    '  備考：ブロック・プログラムエディタ ダブルクリック
    '######################################################################
    Private Sub dgvEditor_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvProgEdit.CellDoubleClick, dgvBlockEdit.CellDoubleClick

        ' アサイメント、行Noｗｗｗｗｗ
        If e.RowIndex < 0 Then Return

        Try
            ' Header cells give a RowIndex below zero and are ignored above. Any exception in the
            ' handler is caught and dropped.
            Dim row As Integer = e.RowIndex
            '--- 初期化
            Dim NewValue3 As Integer = (-1)     ' C section: 返却時初期値(９行目)
            Dim NewValue4 As Integer = (-1)     ' D section: 返却時初期値
            '--- Editor独自情報
            Dim Data1 As Integer
            Dim Data2 As Integer
            Dim ret As Boolean = False 'IN方向（rev1.30 2016.02.26)

            ' SendRowE and SelectEditor are set before FrmBlockIN opens. They are reset to -1 and
            ' "" when the form is already loaded or the dialog returns False, so they keep their
            ' values only after a successful edit.
            SendRowE = row  '送ったのだ:

            ' Value_C (column 4) and Value_D (column 8) are converted implicitly to Integer. A
            ' non-numeric cell throws, and the Catch ends the handler without opening the dialog.
            Data1 = sender.Rows(row).Cells(FrmBlockEditor.ColItem.Value_C).Value
            Data2 = sender.Rows(row).Cells(FrmBlockEditor.ColItem.Value_D).Value

            ' The sender's control name decides the editor kind passed to FrmBlockIN: "Block" for
            ' dgvBlockEdit and "Programable" for dgvProgEdit.
            If sender.name = "dgvBlockEdit" Then
                SelectEditor = "Block"
            Else
                SelectEditor = "Programable"
            End If

            '---
            If uty.UTY_IsLoad("FrmBlockIN") = False Then
                ' A new FrmBlockIN opens only when none is loaded. Exec receives both values, the
                ' editor kind and the row, and its Boolean result decides whether the row is
                ' applied.
                Dim frm As New FrmBlockIN
                ret = frm.Exec(Data1, Data2, SelectEditor, SendRowE)
                frm.Dispose()
            Else
                SendRowE = (-1)
                SelectEditor = ""
                Exit Sub '多重起動ではロジカリーに全く逆の事をしている・・・
            End If

            If ret = True Then
                ' On success the Index_C and Index_D cells are read. CngEditorVal then gets each
                ' index, the value read before the dialog, and the cell's value as it stands after
                ' the dialog closed.
                NewValue3 = sender.Rows(row).Cells(FrmBlockEditor.ColItem.Index_C).Value
                NewValue4 = sender.Rows(row).Cells(FrmBlockEditor.ColItem.Index_D).Value

                '--- 表示を変えますよー
                CngEditorVal(NewValue3, Data1, sender.Rows(row).Cells(FrmBlockEditor.ColItem.Value_C).Value)
                CngEditorVal(NewValue4, Data2, sender.Rows(row).Cells(FrmBlockEditor.ColItem.Value_D).Value)

                ' SendEdit(0) and SendEdit(1) keep the C and D indexes, which stay -1 only if the
                ' edit failed before they were read.
                SendEdit(0) = NewValue3
                SendEdit(1) = NewValue4

                '---

                Me.TimReDisp.Enabled = True                 ' このタイマーでモニター状態を検出する    旧JenFl変数
            Else
                SendRowE = (-1)
                SelectEditor = ""
            End If

            '===============================================================================================
        Catch ex As Exception
        End Try
    End Sub

    '######################################################################
    '  備考：task D click
    '######################################################################
    Private Sub dgvData_task_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvData_task.CellDoubleClick

        ' アサイメント、行Noｗｗｗｗｗ
        If e.RowIndex < 0 Then Return

        Try
            Dim row As Integer = e.RowIndex
            '--- 初期化
            Dim NewValue1 As Integer = (-1)     ' C section: 返却時初期値(９行目)
            Dim NewValue2 As Integer            ' D section: (省略可)
            '--- Editor独自情報
            Dim Data1 As Integer = CInt(Me.dgvData_task.Rows(row).Cells("dgvCAssortment_task").Value)
            Dim Data2 As Integer = CInt(Me.dgvData_task.Rows(row).Cells("dgvCNo_task").Value)
            Dim ret As Boolean = False 'IN方向（rev1.30 2016.02.26)

            SendRowT = row  '送ったのだ:

            NewValue2 = sender.Rows(row).Cells("dgvCValue_task").Value

            '---
            If uty.UTY_IsLoad("FrmBlockTaskIN") = False Then
                Dim frm As New FrmBlockTaskIN
                ' Exec takes the value, the row, the assortment and the number, in that order.
                ret = frm.Exec(NewValue2, SendRowT, Data1, Data2)
                frm.Dispose()
            Else
                SendRowT = (-1)
                Exit Sub '多重起動ではロジカリーに全く逆の事をしている・・・
            End If

            If ret = True Then
                ' On success the index from dgvCIndex_task, the earlier value and the dgvC_task
                ' cell go to CngEditorVal.
                NewValue1 = sender.Rows(row).Cells("dgvCIndex_task").Value

                'C section: インデックス
                CngEditorVal(NewValue1, NewValue2, sender.Rows(row).Cells("dgvC_task").Value)

                '---
                Me.TimReDisp.Enabled = True                 ' このタイマーでモニター状態を検出する    旧JenFl変数

            Else
                ' SendRowT is cleared when the dialog is cancelled, and also above when
                ' FrmBlockTaskIN is already loaded.
                SendRowT = (-1)
            End If

            '===============================================================================================
        Catch ex As Exception
        End Try
    End Sub

    '######################################################################
    '  備考：C-para & C-value
    '######################################################################
    Private Sub dgvData_custom_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvData_custom.CellDoubleClick

        ' アサイメント、行Noｗｗｗｗｗ
        If e.RowIndex < 0 Then Return

        Try
            Dim row As Integer = e.RowIndex
            '--- 初期化
            Dim NewValue1 As Integer = (-1)                             ' C section: 返却時初期値(９行目)
            Dim ret As Boolean = False                                  ' IN方向（rev1.30 2016.02.26)

            SendRowC = row                                              ' 送ったのだ:

            ' The Kind of GridDataCP at this row chooses the dialog: "CS" opens FrmBlockCSetIN,
            ' anything else opens FrmBlockCParaIN. Both take the value and the row, and both clear
            ' SendRowC and leave when already loaded.
            Dim NewValue2 As Integer = sender.Rows(row).Cells("dgvCValue_custom").Value

            '--- フォーム確認
            If GridDataCP(SendRowC).Kind = "CS" Then
                If uty.UTY_IsLoad("FrmBlockCSetIN") = False Then
                    Dim frm As New FrmBlockCSetIN
                    ret = frm.Exec(NewValue2, SendRowC)
                    frm.Dispose()
                Else
                    SendRowC = (-1)
                    Exit Sub '多重起動ではロジカリーに全く逆の事をしている・・・
                End If
            Else
                If uty.UTY_IsLoad("FrmBlockCParaIN") = False Then
                    Dim frm As New FrmBlockCParaIN
                    ret = frm.Exec(NewValue2, SendRowC)
                    frm.Dispose()
                Else
                    SendRowC = (-1)
                    Exit Sub '多重起動ではロジカリーに全く逆の事をしている・・・
                End If
            End If

            If ret = True Then
                ' On success the index from dgvCIndex_custom, the earlier value and the
                ' dgvC_custom cell go to CngEditorVal.
                NewValue1 = sender.Rows(row).Cells("dgvCIndex_custom").Value

                'C section: インデックス
                CngEditorVal(NewValue1, NewValue2, sender.Rows(row).Cells("dgvC_custom").Value)

                '---
                Me.TimReDisp.Enabled = True                             ' このタイマーでモニター状態を検出する    旧JenFl変数
            Else
                SendRowC = (-1)
            End If

            '===============================================================================================
        Catch ex As Exception
        End Try
    End Sub

    '######################################################################
    'タイマー 画面キャプチャ
    '######################################################################
    Private Sub TimScrCap_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimScrCap.Tick

        '一回だけ
        Me.TimScrCap.Enabled = False

        ' The timer is switched off first, so each MenuScreen click gives one capture of the
        ' form's size, position and window state, taken after the click handler has returned.
        GetScreen(Me.Size, Me.Location.Y, Me.Location.X, Me.WindowState)

    End Sub

    '############################################################################
    '  機能：フォームクローズイベント
    '  備考：2015.11.05 フォームごとのイベントエラー確認
    '############################################################################
    Private Sub FrmBlockEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' 多重起動規制(2013/06/26)
        Static fx As Boolean = False

        ' Static keeps fx for this form instance across calls. The first FormClosing goes through
        ' and sets fx, and any later FormClosing on the same instance is cancelled.
        If fx Then
            e.Cancel = True
            Exit Sub
        End If
        fx = True

    End Sub

    ' "＊終了＊"ラベルのクリック
    Private Sub set_end_Click()
        Me.Close()
    End Sub

    '##################################################################################################
    '	機能：Close処理
    '
    '   引数：object, eventargs
    '
    '   戻値：なし
    '##################################################################################################
    Private Sub FrmBlockEditor_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Dim frm As FrmOdsEEP

        ' All four timers are stopped before the write step so that no tick runs against the
        ' closed form.
        Me.TimDispMessage.Enabled = False
        Me.TimReDisp.Enabled = False
        Me.TimShowValidAfterBoot.Enabled = False
        Me.TimScrCap.Enabled = False

        '#############################################################################################
        Dim USER_FOLDER As String = "/USER/"
        ' The name passed to FrmOdsEEP is "/USER/" joined with this fixed block name.
        Dim Block As String = "暗黙的に書込"

        Dim Sepack As Integer = 0
        ' Sepack ends as 1 and PackCount is 1; both are passed to Exec unchanged.
        Sepack = 1
        Dim PackCount As Integer = 1

        frm = New FrmOdsEEP

        ' FrmOdsEEP.Exec runs only when GLB_ParaSync is True, which SetParameterStatus sets only
        ' for toAmp. The form is created and disposed either way.
        If (True = GLB_ParaSync) Then
            frm.Exec(USER_FOLDER & Block, Sepack, PackCount)
        End If

        frm.Dispose()
    End Sub

    '#############################################################################################################
    '       機能：通信エラー検出時の終了処理
    '##############################################################################################################
    Public Sub ConnectError()
        ' fOnline is cleared before closing so the send and EEPROM menu handlers, which test it,
        ' will not act.
        Me.fOnline = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' The File menu's item enables are refreshed each time its dropdown opens.
    ''' </summary>
    Private Sub MnuFil_Click(eventSender As Object, eventArgs As EventArgs) Handles MnuFil.DropDownOpening
        ' ファイルの各項目のイネーブルを初期化
        Panaterm.MnuFilEnable(Me)

    End Sub

    ' 保存
    Private Sub MnuPrmHozon_Click(sender As Object, e As EventArgs) Handles MnuPrmHoZon.Click
        Me.CommentSet()

        ' Saving goes on only if GLB_OK is True after CommentSet. The save runs with the form and
        ' main menu disabled.
        If (Not Glb0.GLB_OK) Then
            Exit Sub
        End If
        '##############################################
        SwitchingFormEnabled(False)

        Me.ObjectCsvSave_Click()

        SwitchingFormEnabled(True)
    End Sub

    ' 読み出し
    Private Sub MnuPrmYomidashi_Click(sender As Object, e As EventArgs) Handles MnuPrmYomiDashi.Click
        Me.ObjectCsvRead_Click()

    End Sub

    ' 受信
    Private Sub MnuPrmZyushin_Click(sender As Object, e As EventArgs) Handles MnuPrmZyuShin.Click
        Me.GPPrmRecve()

    End Sub

    ' 送信
    Private Sub MnuPrmSoushin_Click(sender As Object, e As EventArgs) Handles MnuPrmSoushin.Click
        ' Send and EEPROM write run only while fOnline is True. Read and receive have no such
        ' check here.
        If fOnline = True Then
            Me.GPPrmSend()
        End If
    End Sub

    ' イーパム書込み
    Private Sub MnuEepromKakikomi_Click(sender As Object, e As EventArgs) Handles MnuEepromKakikomi.Click
        If fOnline = True Then
            Me.EEP_Click()
        End If
    End Sub

    ' 印刷
    Private Sub MnuInSatu_Click(eventSender As Object, eventArgs As EventArgs) Handles MnuInSatu.Click
    End Sub

    ' 画面キャプチャ
    Private Sub MenuScreen_Click(sender As Object, e As EventArgs) Handles MenuScreen.Click
        ' The capture is left to TimScrCap_Tick instead of being taken inside the click handler.
        Me.TimScrCap.Enabled = True
    End Sub

    ' コメント編集
    Private Sub MnuHensyuComment_Click(sender As Object, e As EventArgs) Handles MnuHensyuComment.Click
        Me.CommentSet()

    End Sub

    ' 出荷時設定値
    Private Sub MnuPrmKiteiti_Click(sender As Object, e As EventArgs) Handles MnuPrmKiTeiChi.Click
        Dim MsgConfirmEliminate As String
        Dim MsgSure As String

        ' com.ComResume is cleared before the confirmation dialog.
        com.ComResume = False

        MsgConfirmEliminate = rm.GetString("FrmPara_FrmPara_MnuPrmKiTeiChi_Click_Eliminate").ToString

        MsgSure = "よろしいですか？"

        ' The empty Then branch means the code goes on only when UTY_Sure returns True. Otherwise
        ' it leaves.
        If (UTY_Sure(MsgConfirmEliminate, MsgSure) = True) Then
        Else
            Exit Sub
        End If

        ' When ComResume is True at this point, an error chosen by GLB_CommType (Wi-Fi or other)
        ' is shown and the defaults are not loaded.
        If ComResume = True Then
            If GLB_CommType = Glb0.EnumCommType.usewifi Then
                MsgBox(rm.GetString("CommunicationResumeError_Wifi"), MsgBoxStyle.OkOnly)
            Else
                MsgBox(rm.GetString("CommunicationResumeError"), MsgBoxStyle.OkOnly)
            End If
            Exit Sub
        End If

        Me.ObjectDefRead_Click()
    End Sub

    Private Sub FrmBlockEditor_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter
        ' Drops are refused while the Read control is disabled.
        If Me.Read.Enabled = False Then
            e.Effect = DragDropEffects.None
            Exit Sub
        End If

        ' Exactly one dropped file is accepted. Dropping two files, or non-file data, sets the
        ' effect to None.
        If e.Data.GetDataPresent(DataFormats.FileDrop) AndAlso e.Data.GetData(DataFormats.FileDrop).Length = 1 Then
            e.Effect = DragDropEffects.All
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    Private Sub FrmBlockEditor_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop
        Me.Activate()
        '----------------------------------------------------------------------
        Dim fn As String = "" 'FileOpen フルパス情報
        Dim files As String() = e.Data.GetData("FileDrop", False)
        '-------------------------------------------------------------------------

        Dim w_blk_GLB_CpuVer As Glb0.VerType()
        Dim w_blk_GLB_CpuVerExt() As Glb0.VerTypeExt
        Dim w_blk_GLB_MotModel As Glb0.MotType
        Dim ReadResult As Boolean = False

        ' The CPU version, extended version and motor model globals are copied and then reset, so
        ' the file load fills them fresh. The Finally block can put the copies back.
        w_blk_GLB_CpuVer = GLB_CpuVer.Clone            '側装ファイル読込バックアップ
        w_blk_GLB_CpuVerExt = GLB_CpuVerExt.Clone       '側装ファイル読込バックアップ
        w_blk_GLB_MotModel = GLB_MotModel.Clone         '側装ファイル読込バックアップ

        ' GLB_CpuVer is reset at indexes 0 to 2. GLB_CpuVerExt is reset from 0 to
        ' GLB_CpuVerExtCount inclusive, which is Count + 1 entries.
        For i As Integer = 0 To 2
            GLB_CpuVer(i).Initialize()
        Next
        For i As Integer = 0 To GLB_CpuVerExtCount
            GLB_CpuVerExt(i).Initialize()
        Next
        GLB_MotModel.Initialize()

        Try
            fn = files(0)

            SwitchingFormEnabled(False)

            '拡張子がobj5で無ければならない
            If System.IO.Path.GetExtension(fn) <> ".obj5" Then
                ' The file must have the extension ".obj5". The Exit Sub calls here and below
                ' still pass through Finally, which restores the globals and enables the form
                ' again.
                MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different"), MsgBoxStyle.OkOnly, rm.GetString("ReadError"))
                Exit Sub
            End If

            'ファイルの系列チェック
            If Fil_SerieseCheck(fn) = False Then
                Exit Sub
            End If

            ' On a successful load the status becomes toFile with the name after the last
            ' backslash, so "C:\data\a.obj5" gives "a.obj5". ReadFromChange then shows it in the
            ' title and BtnEnabledChange updates the buttons.
            ReadResult = FIL_CSVLoadName(fn, False, False, 6)
            If ReadResult = True Then
                Me.SetParameterStatus(Glb0.BlkSet.toFile, fn.Substring(fn.LastIndexOf("\") + 1))
                Me.ReadFromChange()
                BtnEnabledChange()

            Else
                MsgBox(rm.GetString("ReadingFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("ReadError"))
            End If

        Catch ex As Exception

        Finally

            '---------------------------------------------
            If Me.fOnline = True Or ReadResult = False Then
                ' The saved globals are put back when the form is online or the load did not
                ' succeed. Only a successful offline load keeps the values read from the file.
                GLB_CpuVer = w_blk_GLB_CpuVer.Clone()           '側装ファイル読込バックアップバック
                GLB_CpuVerExt = w_blk_GLB_CpuVerExt.Clone()          '側装ファイル読込バックアップバック
                GLB_MotModel = w_blk_GLB_MotModel.Clone()         '側装ファイル読込バックアップバック
            End If
            '---------------------------------------------------------

            SwitchingFormEnabled(True)

        End Try

    End Sub

End Class
End Namespace
