' Handles the parameter form's option checkboxes and Enter-key commits in its parameter grid, with
' two helpers and two control subclasses that reroute keyboard and mouse input. The range-out,
' front-protect and decimal-display handlers act only when StopFlg is clear and LoadFlg is set.
' They update global settings, talk to the driver when parameters are synchronized over a port,
' then reload the grid through GetGridData and reselect the previously selected row.
' DataGridViewEx2 turns Enter in the editable value column into a CmdUpd event, which the form's
' CmdUpd answers by sending that one parameter and redisplaying. TreeViewEx raises its own event
' on a left double-click before the tree processes it.
Option Strict Off
Option Explicit On

Imports System.Text

Namespace Project1
Partial Friend Class FrmPara
	Inherits System.Windows.Forms.Form

	'Key名格納用
	Private Structure GridPara
		Dim IndexNo As Integer 'ソートデータ分母
		Dim assortment As String 'グループ番号
		Dim no As String 'パラメータ番号
        Dim Name As String 'パラメータ名
		Dim max_data As Integer '最大値
		Dim min_data As Integer '最小値
		Dim Value As Integer '設定値
		Dim Message As String '設定単位
		Dim Attrib As Short '属性
        Dim Type As Short 'アトリビュート(0:通常数値、1:数値テーブル、2:名称テーブル)
        Dim InputType As Glb0.Para_InputType  '実コンにおけるパラメータタイプorコンボボックス選択リスト
		Dim Input() As String '選択肢
		Dim IncreaseValue As String '変化量
		Dim DecimalPlaces As String '小数点位置
		Dim Unit As String '単位
		Dim Scale As Double '換算値
	End Structure

	Private Sub cbxRangeOut_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbxRangeOut.CheckedChanged
		Dim Assort As Short
		Dim No As Short
        Dim Gpn As Short
        ' The two start/end pairs select parameter groups 0–15 and 32–76, so groups 16–31 are left
        ' out of the clamping below.
        Dim ixStart() As Short = New Short() {0, 32}
        Dim ixEnd() As Short = New Short() {15, 76}
		Dim ix As Short

		If Not StopFlg Then
			If LoadFlg Then
				' The global flag is set before either branch, so it changes even when a later
				' MSD_check or send aborts the handler.
				GLB_RangeOut = cbxRangeOut.Checked
				' Turning the option off pulls stored values back inside their menu limits;
				' turning it on changes no parameter data.
				If cbxRangeOut.Checked = False Then
					Dim i As Integer
					Dim DataWrk As Integer
                    Dim ModFlag As Boolean

					Dim ParaSync As Boolean
					'同期の場合
					ParaSync = False
					' Synchronized mode needs all three conditions: sync enabled, the driver as
					' parameter source and a nonzero port; otherwise only the local copy is
					' corrected.
					If GLB_ParaSync Then
						If GLB_ParaSource = Glb0.EnumParaSource.psdriver Then
							If GLB_Port <> 0 Then
								ParaSync = True
							End If
						End If
					End If

					If ParaSync = False Then
                        ' Parameter numbers 0 through 255 are scanned within each group.
                        Gpn = 255
						ModFlag = False
                        For ix = LBound(ixStart) To UBound(ixStart)
                            For Assort = ixStart(ix) To ixEnd(ix)
                                For No = 0 To Gpn
                                    ' Parameters with attribute 256 set while 128 is clear are
                                    ' skipped, and so are those with attribute 8 set on the next
                                    ' line; only the rest are clamped.
                                    If Not (pmt_Renamed.PMT_ChkAtr(Assort, No, 256) And Not pmt_Renamed.PMT_ChkAtr(Assort, No, 128)) Then
                                        If pmt_Renamed.PMT_ChkAtr(Assort, No, 8) = False Then
                                            ' Non-numeric entries bypass the limit test; otherwise
                                            ' the value is clamped, e.g. with min 0 and max 100 a
                                            ' stored 150 becomes 100, -5 becomes 0 and 40 stays
                                            ' 40.
                                            If Not IsNumeric(GLB_user_data(Assort, No)) Then
                                                DataWrk = GLB_user_data(Assort, No)
                                            ElseIf GLB_ParaMenu(Assort, No).min_data > GLB_user_data(Assort, No) Then
                                                DataWrk = GLB_ParaMenu(Assort, No).min_data
                                            ElseIf GLB_ParaMenu(Assort, No).max_data < GLB_user_data(Assort, No) Then
                                                DataWrk = GLB_ParaMenu(Assort, No).max_data
                                            Else
                                                DataWrk = GLB_user_data(Assort, No)
                                            End If
                                            ' Only a real change is written back and sets ModFlag,
                                            ' which decides whether RepaintPA runs after the grid
                                            ' reload.
                                            If DataWrk <> GLB_user_data(Assort, No) Then
                                                GLB_user_data(Assort, No) = DataWrk
                                                ModFlag = True
                                            End If
                                        End If
                                    End If
                                Next
                            Next
                        Next

                        ' The first selected row is remembered so it can be reselected after
                        ' GetGridData rebuilds the grid with the corrected values.
                        If dvgData.RowCount > 0 Then
                            Dim sRow As Integer = -1
                            For i = 0 To dvgData.RowCount - 1
                                If dvgData.Rows(i).Selected = True Then
                                    sRow = i
                                    Exit For
                                End If
                            Next

                            ' Focus is moved off the grid onto the checkbox before the grid is
                            ' refreshed and reloaded.
                            cbxRangeOut.Focus()
                            dvgData.Refresh()
                            Call GetGridData(True, False, sRow)
                            If dvgData.RowCount > 0 AndAlso sRow >= 0 Then
                                dvgData.Rows(sRow).Selected = True
                                Call SelectSet()
                                dvgData.RefreshEdit()
                                dvgData.Focus()
                            End If
                        End If

                        ' With nothing clamped RepaintPA is skipped; the grid has already been
                        ' reloaded above.
                        If ModFlag = False Then
                            Exit Sub
                        End If

                        '184  16.12.8  パラメータ許容範囲外設定機能はチェックすると
                        'パラメータの変更、読込みを行った時同時にモータに送られるようにして下さい
                    Else
                        ' MSD_check must succeed before anything is clamped or sent; on failure
                        ' the interrupted message is shown and no stored value has been changed
                        ' yet.
                        Call working("", True)
                        If MSD_check(True, rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send").ToString()) = False Then
                            Call working(rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_interrupted").ToString(), False)
                            Exit Sub
                        End If
                        Dim Idx As Integer
                        Gpn = 255
                        ModFlag = False
                        ' Changed parameters are collected here and sent in batches of eight; Idx
                        ' is the last filled slot, and -1 means the batch is empty.
                        Dim Para() As Glb0.Para = {}
                        Idx = -1
                        For ix = LBound(ixStart) To UBound(ixStart)
                            For Assort = ixStart(ix) To ixEnd(ix)
                                For No = 0 To Gpn
                                    If Not (pmt_Renamed.PMT_ChkAtr(Assort, No, 256) And Not pmt_Renamed.PMT_ChkAtr(Assort, No, 128)) Then
                                        If pmt_Renamed.PMT_ChkAtr(Assort, No, 8) = False Then
                                            If Not IsNumeric(GLB_user_data(Assort, No)) Then
                                                DataWrk = GLB_user_data(Assort, No)
                                            ElseIf GLB_ParaMenu(Assort, No).min_data > GLB_user_data(Assort, No) Then
                                                DataWrk = GLB_ParaMenu(Assort, No).min_data
                                            ElseIf GLB_ParaMenu(Assort, No).max_data < GLB_user_data(Assort, No) Then
                                                DataWrk = GLB_ParaMenu(Assort, No).max_data
                                            Else
                                                DataWrk = GLB_user_data(Assort, No)
                                            End If
                                            If DataWrk <> GLB_user_data(Assort, No) Then
                                                GLB_user_data(Assort, No) = DataWrk
                                                Idx = Idx + 1
                                                ' Idx 0 starts a fresh one-element array without
                                                ' Preserve, dropping the batch that was just sent;
                                                ' every other index grows the array and keeps
                                                ' earlier entries.
                                                Select Case Idx
                                                    Case 0
                                                        ReDim Para(Idx)
                                                    Case 7
                                                        ReDim Preserve Para(Idx)
                                                    Case Else
                                                        ReDim Preserve Para(Idx)
                                                End Select
                                                ' Only group and number go into the batch entry; the
                                                ' clamped value itself has already been written to
                                                ' GLB_user_data.
                                                Para(Idx).assortment = GLB_ParaMenu(Assort, No).assortment
                                                Para(Idx).no = GLB_ParaMenu(Assort, No).no
                                                ' Filling slot 7 means eight entries, so the batch
                                                ' is sent, e.g. 19 changes go out as 8 and 8 here
                                                ' and the last 3 after the loops; a failed send
                                                ' stops the scan, so parameters not yet reached keep
                                                ' their old values.
                                                If Idx = 7 Then
                                                    If MSD_SendUserPara(Para) = False Then
                                                        Call MsgBox(rm.GetString("FrmPara_FrmPara_MnuUsrPrmSouShin_Click_16BitFailed").ToString(), MsgBoxStyle.OkOnly, rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send").ToString())
                                                        Call working("", False)
                                                        Exit Sub
                                                    Else
                                                        ModFlag = True
                                                        Idx = -1
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Next No
                            Next Assort
                        Next ix
                        ' Sends the final partial batch when entries remain after the last full
                        ' one.
                        If Idx > -1 Then
                            If MSD_SendUserPara(Para) = False Then
                                Call MsgBox(rm.GetString("FrmPara_FrmPara_MnuUsrPrmSouShin_Click_16BitFailed").ToString(), MsgBoxStyle.OkOnly, rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send").ToString())
                                Call working("", False)
                                Exit Sub
                            Else
                                ModFlag = True
                            End If
                        End If
                        ' After a successful send, group 0–15 is read back as user parameters, and
                        ' 32–76 as system or user parameters depending on whether GLB_UserLevel
                        ' exceeds 1.
                        If ModFlag = True Then
                            Call MSD_RecvUserPara(0, 15, False, True)
                            If GLB_UserLevel > 1 Then
                                Call MSD_RecvSystemPara(32, 76, True)
                            Else
                                Call MSD_RecvUserPara(32, 76, False, True)
                            End If
                            Call working("", False)
                            ' A communication error during the read-back switches synchronization
                            ' off; a clean read keeps it on.
                            If ComError = True Then
                                GLB_ParaSync = False
                            Else
                                GLB_ParaSync = True
                            End If
                        Else
                            Call working("", False)
                            Exit Sub
                        End If
                    End If
                    Call RepaintPA()
                Else
					' While synchronized, enabling the option only sets GLB_RangeOut and returns
					' without reloading the grid.
					If GLB_ParaSync Then
						If GLB_ParaSource = Glb0.EnumParaSource.psdriver Then
							If GLB_Port <> 0 Then
								Exit Sub
							End If
						End If
					End If
					' Offline, the grid is reloaded under the new setting and the first selected
					' row is reselected.
					If dvgData.RowCount > 0 Then
                        Dim sRow As Integer = -1
                        For i As Integer = 0 To dvgData.RowCount - 1
                            If dvgData.Rows(i).Selected = True Then
                                sRow = i
                                Exit For
                            End If
                        Next
                        cbxRangeOut.Focus()
                        dvgData.Refresh()
                        Call GetGridData(True, False, sRow)
                        If sRow >= 0 Then
                            dvgData.Rows(sRow).Selected = True
                            Call SelectSet()
                            dvgData.RefreshEdit()
                            dvgData.Focus()
                        End If
                    End If
                End If
			End If
		End If
	End Sub


	Private Sub cbxFrontProtect_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbxFrontProtect.CheckedChanged
		' The Static flag persists between calls and turns nested CheckedChanged events into
		' no-ops while the previous change is still being processed.
		Static FromExitFlg As Boolean = False
		If FromExitFlg Then
			Exit Sub
		End If
		Try
			FromExitFlg = True
			'再入を禁止する
			cbxFrontProtect.Enabled = False

            cbxFrontProtect_CheckedChangedSub()
        Finally
			' Runs in Finally so the flag is cleared and the checkbox re-enabled even if the work
			' throws.
			FromExitFlg = False
			cbxFrontProtect.Enabled = True
		End Try
	End Sub
	
	Private Sub cbxFrontProtect_CheckedChangedSub()
		If Not StopFlg Then
			If LoadFlg Then
				Dim ParaSync As Boolean
				'同期の場合
				ParaSync = False
				If GLB_ParaSync Then
					If GLB_ParaSource = Glb0.EnumParaSource.psdriver Then
						If GLB_Port <> 0 Then
							ParaSync = True
						End If
					End If
				End If

				' When synchronized, the new protection state is sent and groups 0–15, 16–31 and
				' 32–76 are read back; a failed read shows a message but the remaining reads still
				' run.
				If ParaSync Then
                    MSD_SendAllFrontProtect(cbxFrontProtect.Checked)
                    Call working("", True)
					If MSD_RecvUserPara(0, 15, False, True) = False Then
                        Call MsgBox(rm.GetString("bit16UserParaFailed").ToString(), MsgBoxStyle.OkOnly, rm.GetString("ParameterReception").ToString())
                    End If
                    If MSD_RecvSystemPara(16, 31, True) = False Then
                        Call MsgBox(rm.GetString("bit16SysParaFailed").ToString(), MsgBoxStyle.OkOnly, rm.GetString("ParameterReception").ToString())
                    End If

                    If GLB_UserLevel > 1 Then
						If MSD_RecvSystemPara(32, 76, True) = False Then
                            Call MsgBox(rm.GetString("bit16UserParaFailed").ToString(), MsgBoxStyle.OkOnly, rm.GetString("ParameterReception").ToString())
                        End If
                    Else
						If MSD_RecvUserPara(32, 76, False, True) = False Then
                            Call MsgBox(rm.GetString("bit16UserParaFailed").ToString(), MsgBoxStyle.OkOnly, rm.GetString("ParameterReception").ToString())
                        End If
                    End If
                    Call working("", False)
                End If

                ' The grid is reloaded in both synchronized and offline cases, restoring the first
                ' selected row, with focus parked on cbxRangeOut rather than this checkbox.
                If dvgData.RowCount > 0 Then
                    Dim sRow As Integer = -1
                    For i As Integer = 0 To dvgData.RowCount - 1
                        If dvgData.Rows(i).Selected = True Then
                            sRow = i
                            Exit For
                        End If
                    Next
                    cbxRangeOut.Focus()
                    dvgData.Refresh()
                    Call GetGridData(True, False, sRow)
                    If sRow >= 0 Then
                        dvgData.Rows(sRow).Selected = True
                        Call SelectSet()
                        dvgData.RefreshEdit()
                        dvgData.Focus()
                    End If
                End If
            End If

		End If
	End Sub

	Private Sub cbxDspDecimal_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbxDspDecimal.CheckedChanged
		If Not StopFlg Then
			If LoadFlg Then
				' The whole grid is reloaded with row index -1, whereas the other handlers pass
				' the currently selected row.
				GLB_SetDspDecimal(cbxDspDecimal.Checked)
                '２行目以降の許容範囲が再設定されないバグ対応
                GetGridData(True, False, -1)
            End If
		End If
	End Sub
	
	'***********************************************************
	' マニュアル変更による、マニュアル変更ボタンon処理
	' 動作条件  :
	' 返り値    :
	' 機能説明  : なし
	' 備考      : 前処理：マニュアル変更
	'***********************************************************
    Public Sub CmdUpd() Handles dvgData.CmdUpd
        ' TreeDoubleClick更新ここから
        EnterRow = -1 'エンターされた行

        ' Only the first selected row counts; with no selection EnterRow stays -1 and nothing is
        ' sent.
        Dim i As Integer
        For i = 0 To dvgData.RowCount - 1
            If dvgData.Rows(i).Selected = True Then
                EnterRow = i
                Exit For
            End If
        Next i

        If EnterRow <> -1 Then
            '選択状態受付停止
            StopFlg = True
            dvgData.Enabled = False
            ' SendOne and SetFocusPA both take Cursor_Renamed, not EnterRow; the selected row only
            ' decides whether they run.
            Call SendOne(Cursor_Renamed)
            Call SetFocusPA(Cursor_Renamed)
            StopFlg = False
            dvgData.Focus()

            '再表示
            Call TimReDisp_Tick(New Object(), New System.EventArgs)

            ' After the forced redisplay the edit buffer is emptied and GridPoolData takes the
            ' post-send value stored for CurrentRow's group and number cells.
            EditBuf = ""

            'V5.10 V5.06迄「GridPoolData=GLB_user_data(dvgData.CurrentRow.Cells("dvgCAssortment").Value, _
            'dvgData.CurrentRow.Cells("dvgCNo").Value)」を「GridPoolData=GLB_user_data(マニュアル変更時と同一)」へ'予定通り反映
            GridPoolData = GLB_user_data(dvgData.CurrentRow.Cells("dvgCAssortment").Value, _
                                            dvgData.CurrentRow.Cells("dvgCNo").Value)
        End If

        'TreeDoubleClick更新ここまで
    End Sub

    Declare Function FindExecutable Lib "shell32.dll" (ByVal lpFile As String, ByVal lpDirectory As String, ByVal lpResult As System.Text.StringBuilder) As Integer
    ''' <summary>
    ''' Asks the shell for the program associated with fileName's type; the 255-character buffer
    ''' receives the path, and result keeps its initial value unless the call succeeds.
    ''' </summary>
    Private Function GetExecutablePath(ByVal fileName As String) As String
        Dim result As String = ""
        'StringBuilderを作成
        Dim sb As New StringBuilder(255)
        '実行ファイルのパスを取得する
        Dim status As Integer = FindExecutable(fileName, Nothing, sb)
        '32より大きい値が返れば、成功
        If status > 32 Then
            result = sb.ToString
        End If
        Return result
    End Function

    Private Sub ToolTip1_Popup(sender As Object, e As PopupEventArgs) Handles ToolTip1.Popup
        Try
            ' Under Option Strict Off, Enabled is read late-bound from the tooltip's window; a
            ' disabled control gets no tooltip, and any failure reading it is swallowed, leaving
            ' e.Cancel unchanged.
            If CObj(e.AssociatedWindow).Enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception

        End Try

    End Sub

End Class

    ''' <summary>
    ''' Grid that keeps Enter from moving to the next row and, on the instance named dvgData, turns
    ''' Enter in the editable value column into a CmdUpd event.
    ''' </summary>
    Public Class DataGridViewEx2
        Inherits DataGridView


        Private EditBuf As String

        Public Event CmdUpd()

        Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
            ' Modifiers are masked off, so Shift+Enter or Ctrl+Enter also count; returning False
            ' leaves the key unhandled here so it reaches ProcessDialogKey.
            If (keyData And Keys.KeyCode) = Keys.Enter Then
                ProcessCmdKey = False
            Else
                ProcessCmdKey = MyBase.ProcessCmdKey(msg, keyData)
            End If
        End Function
        Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
            ' Only an instance named dvgData gets the commit behavior; other instances hand Enter
            ' to the base dialog-key handling.
            If (keyData And Keys.KeyCode) = Keys.Enter And Me.Name = "dvgData" Then
                If RowCount <> 0 Then
                    If CurrentCell.ColumnIndex = Columns("dvgCValue").Index AndAlso _
                            CurrentCell.ReadOnly = False Then

                        ' The editor's text is copied into the cell before raising CmdUpd, so the
                        ' handler reads the typed value even though editing has not been
                        ' committed.
                        Rows(CurrentRow.Index).Cells("dvgCValue").Value = EditingControl.Text
                        RaiseEvent CmdUpd()
                    End If
                End If
                ' Returning False without calling the base skips the default Enter handling, so
                ' the current cell does not move down.
                Return False
            Else
                Return MyBase.ProcessDialogKey(keyData)
            End If
        End Function
        Protected Overrides Function ProcessDataGridViewKey(ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean
            ' Enter is also blocked when the grid is not in edit mode, so it does not advance the
            ' row there either.
            If e.KeyCode = Keys.Enter Then
                Return False
            Else
                Return MyBase.ProcessDataGridViewKey(e)
            End If
        End Function
    End Class


    Public Class TreeViewEx
        Inherits Windows.Forms.TreeView

        Private Const WM_LBUTTONDBLCLK As Integer = &H203

        Event DoubleClickBeforeExpand As System.EventHandler

        ''' <summary>
        ''' The message is checked before MyBase.WndProc, so DoubleClickBeforeExpand subscribers run
        ''' before the TreeView's own double-click handling toggles the node.
        ''' </summary>
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            Select Case m.Msg
                Case WM_LBUTTONDBLCLK
                    RaiseEvent DoubleClickBeforeExpand(Me, System.EventArgs.Empty)
            End Select

            MyBase.WndProc(m)
        End Sub
    End Class


End Namespace
