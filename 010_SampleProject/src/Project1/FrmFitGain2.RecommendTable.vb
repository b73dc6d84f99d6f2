' Handles the Step5 stage of the fit-gain form. It loads and edits four condition slots, each with
' Ext, Sort, LimCond and Index combos and a limit box. It keeps a single-check selection in
' dgvStep5 and sends the checked row's rigidity, mode and response as parameters. It also draws
' and tracks a highlighted cell in dgvStep5_Manual. Checking a row runs dgvStep5_CellValueChanged,
' which unchecks the other rows and calls cobStep5_Condition_SelectedIndexChanged to load that
' row's stored condition. While tlpStep5_Condition is disabled, every slot handler returns at
' once, so code can set controls without triggering a refresh. Each control's Tag keeps the user's
' last manual choice, and manIX/manIY keep the tracked manual cell.
Namespace Project1
Partial Friend Class FrmFitGain2
    Inherits Form

    ''' <summary>
    ''' Step5条件設定
    ''' </summary>
    ''' <param name="index">条件index</param>
    Private Sub cobStep5_Condition_SelectedIndexChanged(ByVal index As Integer)
        Step5SelIndex = index

        ' Indices at or past GLB_FitGain2Step5DisplayCount have no stored condition, so the slots
        ' keep their current values and only the display is refreshed.
        If index >= GLB_FitGain2Step5DisplayCount Then
            ' The expression 1 = 1 evaluates to True, so every call written this way passes True.
            ReDispFitGain_Step5(1 = 1)

        ElseIf GLB_FitGain2Step5(index).Condition(0).Name <> "" Then
            ' Disabling the panel first makes each combo and limit change below return early from
            ' its own handler. The stored condition therefore loads without per-control refreshes
            ' or Tag overwrites. This branch leaves the panel disabled.
            tlpStep5_Condition.Enabled = False

            Dim lngDataGridColumn As Integer    'データグリッドのカラム
            lngDataGridColumn = dgvStep5.Columns("dgvCIndex1").Index

            ' Walks the four slots, 0 to 3, copying each slot's stored Ext, Sort, limit value,
            ' limit condition and Index.
            For lngj As Integer = 0 To 4 - 1
                cobStep5_Ext(lngj).SelectedIndex = fg_choice_ExtCond(index).Datalist(lngj).Ext
                cobStep5_Sort(lngj).SelectedIndex = fg_choice_ExtCond(index).Datalist(lngj).Sort

                'UDやリミットの境界条件変更のため、max/min参照は入れ替えない
                'UDの場合は本来のUDカラムを参照する
                'リミットの場合はfg_choice_ExtCond()で現在選択されてるカラムを参照する
                Dim intLimVal As Integer = fg_choice_ExtCond(index).Datalist(lngj).RestVal
                ' The range is widened before Value is set, because NumericUpDown throws when
                ' Value lies outside Minimum..Maximum. For example, a range of 0–100 with RestVal
                ' 150 raises Maximum to 150 first.
                If nudStep5_LimVal(lngj).Minimum > intLimVal Then
                    nudStep5_LimVal(lngj).Minimum = intLimVal
                End If
                If nudStep5_LimVal(lngj).Maximum < intLimVal Then
                    nudStep5_LimVal(lngj).Maximum = intLimVal
                End If
                nudStep5_LimVal(lngj).Value = intLimVal
                cobStep5_LimCond(lngj).SelectedIndex = fg_choice_ExtCond(index).Datalist(lngj).RestCond

                ' Index is set last. Passing False to cobStep5_Index_Sub updates only the header
                ' and format, so GetLimMinAndMax does not reset the limit range just restored.
                cobStep5_Index(lngj).SelectedIndex = fg_choice_ExtCond(index).Datalist(lngj).Index
                cobStep5_Index_Sub(lngj, False)
            Next
            ReDispFitGain_Step5(1 = 1)

        Else

            ' A row without a stored condition, where the first condition name is empty, restores
            ' every slot from the Tag values the handlers saved. If the panel is enabled at this
            ' point, each assignment can run the slot's handler, which rewrites the same Tag and
            ' refreshes.
            For cnti As Integer = 0 To 4 - 1
                cobStep5_Ext(cnti).SelectedItem = DirectCast(cobStep5_Ext(cnti).Tag, String)
                cobStep5_Sort(cnti).SelectedItem = DirectCast(cobStep5_Sort(cnti).Tag, String)
                cobStep5_LimCond(cnti).SelectedItem = DirectCast(cobStep5_LimCond(cnti).Tag, String)
                ' The Tag must hold a number; nudStep5_LimVal_ValueChanged stores the Decimal
                ' Value there.
                nudStep5_LimVal(cnti).Value = CDec(nudStep5_LimVal(cnti).Tag)

                '標準項目を選択
                cobStep5_Index(cnti).SelectedItem = DirectCast(cobStep5_Index(cnti).Tag, indexdata)
                ' True makes the limit range and the panel state be recomputed for the restored
                ' index.
                cobStep5_Index_Sub(cnti, True)
            Next
            ReDispFitGain_Step5(1 = 1)

            ' Unlike the stored-condition branch, this path unlocks the controls so the user can
            ' edit the conditions.
            tlpStep5_Condition.Enabled = True

            ' Switches the data tabs to the third page, index 2.
            tabStep5_Data.SelectedIndex = 2

        End If

        'マニュアルデータ表示
        ReDispFitGain_Step5Manual()

    End Sub

    ''' <summary>
    ''' Step5条件設定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cobStep5_Index1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cobStep5_Index1.SelectedIndexChanged, cobStep5_Ext1.SelectedIndexChanged, cobStep5_LimCond1.SelectedIndexChanged, cobStep5_Sort1.SelectedIndexChanged
        ' A disabled panel means the change came from code, either this handler pattern or the
        ' condition loader, so it is ignored.
        If tlpStep5_Condition.Enabled = False Then Return

        ' Disabled during the work so that nested change events raised below return at the guard.
        tlpStep5_Condition.Enabled = False

        Dim cob As ComboBox = DirectCast(sender, ComboBox)
        ' Keeps the user's pick, which the condition loader restores for rows without a stored
        ' condition.
        cob.Tag = cob.SelectedItem

        Dim booIndexFlg As Boolean = False
        ' Only the Index combo changes what the slot's column means, so only it sets the flag that
        ' recomputes the limits and panel. Ext, Sort and LimCond changes pass False.
        If cob.Name = "cobStep5_Index1" Then
            booIndexFlg = True      'カラム名を設定する必要あり
        End If

        ' Slot 0 belongs to the controls numbered 1; the three handlers below repeat this pattern
        ' for slots 1 to 3.
        cobStep5_Index_Sub(0, booIndexFlg)

        ReDispFitGain_Step5(1 = 1)

        tlpStep5_Condition.Enabled = True

    End Sub

    ''' <summary>
    ''' Step5条件設定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cobStep5_Index2_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cobStep5_Index2.SelectedIndexChanged, cobStep5_Ext2.SelectedIndexChanged, cobStep5_LimCond2.SelectedIndexChanged, cobStep5_Sort2.SelectedIndexChanged
        If tlpStep5_Condition.Enabled = False Then Return

        tlpStep5_Condition.Enabled = False

        Dim cob As ComboBox = DirectCast(sender, ComboBox)
        cob.Tag = cob.SelectedItem

        Dim booIndexFlg As Boolean = False
        If cob.Name = "cobStep5_Index2" Then
            booIndexFlg = True      'カラム名を設定する必要あり
        End If

        ' Slot 1, controls numbered 2.
        cobStep5_Index_Sub(1, booIndexFlg)

        ReDispFitGain_Step5(1 = 1)

        tlpStep5_Condition.Enabled = True

    End Sub

    ''' <summary>
    ''' Step5条件設定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cobStep5_Index3_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cobStep5_Index3.SelectedIndexChanged, cobStep5_LimCond3.SelectedIndexChanged, cobStep5_Ext3.SelectedIndexChanged, cobStep5_Sort3.SelectedIndexChanged
        If tlpStep5_Condition.Enabled = False Then Return

        tlpStep5_Condition.Enabled = False

        Dim cob As ComboBox = DirectCast(sender, ComboBox)
        cob.Tag = cob.SelectedItem

        Dim booIndexFlg As Boolean = False
        If cob.Name = "cobStep5_Index3" Then
            booIndexFlg = True      'カラム名を設定する必要あり
        End If

        ' Slot 2, controls numbered 3.
        cobStep5_Index_Sub(2, booIndexFlg)

        ReDispFitGain_Step5(1 = 1)

        tlpStep5_Condition.Enabled = True

    End Sub

    ''' <summary>
    ''' Step5条件設定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cobStep5_Index4_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cobStep5_Index4.SelectedIndexChanged, cobStep5_Ext4.SelectedIndexChanged, cobStep5_LimCond4.SelectedIndexChanged, cobStep5_Sort4.SelectedIndexChanged
        If tlpStep5_Condition.Enabled = False Then Return

        tlpStep5_Condition.Enabled = False

        Dim cob As ComboBox = DirectCast(sender, ComboBox)
        cob.Tag = cob.SelectedItem

        Dim booIndexFlg As Boolean = False
        If cob.Name = "cobStep5_Index4" Then
            booIndexFlg = True      'カラム名を設定する必要あり
        End If

        ' Slot 3, controls numbered 4.
        cobStep5_Index_Sub(3, booIndexFlg)

        ReDispFitGain_Step5(1 = 1)

        tlpStep5_Condition.Enabled = True

    End Sub

    ''' <summary>
    ''' 標準項目設定
    ''' </summary>
    ''' <param name="No">No</param>
    ''' <remarks></remarks>
    Private Sub cobStep5_Index_Sub(ByVal No As Integer, ByVal IndexFlg As Boolean)

        ' A negative value is treated as no index chosen for this slot.
        Dim intIndex As Integer = CType(cobStep5_Index(No).SelectedValue, Integer)

        '表示変数のカラム
        Dim lngDataGridColumn As Integer

        'データ表示カラム名を変更する
        If intIndex < 0 Then
            ' With no index, the column is cleared only on an Index change; an Ext or Sort change
            ' leaves the header as it was.
            If IndexFlg = True Then
                ' The four index columns lie next to each other starting at dgvCIndex1, so slot No
                ' maps to that column's position plus No. For example, dgvCIndex1 at position 5
                ' and No = 2 gives column 7.
                lngDataGridColumn = dgvStep5.Columns("dgvCIndex1").Index + No
                dgvStep5.Columns(lngDataGridColumn).HeaderText = ""
                dgvStep5.Columns(lngDataGridColumn).DefaultCellStyle.Format = Nothing
                pnlStep5_index(No).Enabled = False
            End If
        Else
            lngDataGridColumn = dgvStep5.Columns("dgvCIndex1").Index + No
            ' The header has two lines: the index text, then the Ext text in parentheses.
            dgvStep5.Columns(lngDataGridColumn).HeaderText = cobStep5_Index(No).Text + vbLf + "(" + cobStep5_Ext(No).Text + ")"
            '汎用項目データ表示フォーマット変更
            dgvStep5.Columns(lngDataGridColumn).DefaultCellStyle.Format = CStr(cobStep5_Index(No).SelectedItem.Format)

            ' The limit range is reset from GetLimMinAndMax only on an Index change, so Ext, Sort
            ' or restore calls keep the current range.
            If IndexFlg = True Then
                'リミット値変更(現在設定している値の範囲を基準とする)
                GetLimMinAndMax(intIndex, nudStep5_LimVal(No))
                pnlStep5_index(No).Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Step5リミット値変更
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub nudStep5_LimVal_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudStep5_LimVal1.ValueChanged, nudStep5_LimVal2.ValueChanged, nudStep5_LimVal3.ValueChanged, nudStep5_LimVal4.ValueChanged
        ' Uses the same panel-disabled guard as the combo handlers, so values set by the condition
        ' loader are ignored.
        If tlpStep5_Condition.Enabled = False Then Return

        tlpStep5_Condition.Enabled = False

        Dim nud As NumericUpDown = DirectCast(sender, NumericUpDown)
        ' Stored as Decimal; the condition loader reads it back with CDec.
        nud.Tag = nud.Value

        ReDispFitGain_Step5(1 = 1)

        tlpStep5_Condition.Enabled = True
    End Sub

    ''' <summary>
    ''' チェックのON/OFFを切り換えるため変更後をコミット
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub dgvStep5_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvStep5.CurrentCellDirtyStateChanged
        ' A checkbox edit does not raise CellValueChanged until it is committed. Committing as
        ' soon as the cell is dirty makes a click on dgvCSelect take effect at once.
        Dim CheckIndex As Integer = dgvStep5.Columns("dgvCSelect").Index
        If dgvStep5.CurrentCellAddress.X = CheckIndex Then
            If dgvStep5.IsCurrentCellDirty Then
                dgvStep5.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        End If
    End Sub

    ''' <summary>
    ''' チェックのON/OFF ONの場合、他の行の選択をなしにする
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub dgvStep5_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvStep5.CellValueChanged
        ' Any exception in the handler, including one from loading the condition, is swallowed.
        Try
            With dgvStep5
                'チェックボックスのカラムインデックスを取得。
                Dim CheckIndex As Integer = .Columns("dgvCSelect").Index

                If e.ColumnIndex = CheckIndex Then
                    ' Only checking a box acts; unchecking changes nothing here.
                    If CBool(.Rows(e.RowIndex).Cells("dgvCSelect").Value) Then
                        Dim clickIndex As Integer = e.RowIndex
                        Dim chkflg As Boolean = False
                        ' Leaves exactly one checked row. The clicked row becomes read-only so it
                        ' cannot be unchecked by clicking again, and every other checked row is
                        ' made editable and cleared. Each clear re-enters this handler, which
                        ' exits because the value is False.
                        For i As Integer = 0 To .RowCount - 1

                            If i = clickIndex Then
                                .Rows(i).Cells("dgvCSelect").ReadOnly = True
                                chkflg = True
                            Else
                                'クリックされたチェックボックス以外がチェックされていたら解除
                                If CBool(.Rows(i).Cells("dgvCSelect").Value) Then
                                    .Rows(i).Cells("dgvCSelect").ReadOnly = False   '解除
                                    .Rows(i).Cells("dgvCSelect").Value = False
                                End If
                            End If
                        Next

                        'Luna多重モニタから開かれた場合は選択されない
                        If Step4EndFlg = True And chkflg = True Then
                            ' The clicked row's condition is loaded only when Step4EndFlg is True.
                            cobStep5_Condition_SelectedIndexChanged(clickIndex)
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            '例外
        End Try
    End Sub

    ''' <summary>
    ''' マニュアルログデータテーブル描画
    ''' </summary>
    ''' <param name="sender">
    ''' イベントを発生したオブジェクト。
    ''' </param>
    ''' <param name="e">
    ''' イベントデータを格納している<see cref="DataGridViewCellPaintingEventArgs" />。
    ''' </param>
    Private Sub dgvStep5_Manual_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles dgvStep5_Manual.CellPainting

        ' Header cells, with index -1, and paint passes without a background keep the grid's
        ' default drawing.
        If e.ColumnIndex < 0 OrElse e.RowIndex < 0 OrElse (e.PaintParts And DataGridViewPaintParts.Background) <> DataGridViewPaintParts.Background Then
            Return
        End If

        '背景部分を描画する
        Dim selectionBackgroundExcludedParts As DataGridViewPaintParts = e.PaintParts And (DataGridViewPaintParts.Background Or DataGridViewPaintParts.SelectionBackground)
        ' Painting happens in layers: the first pass draws only the background parts, the
        ' rectangle goes on top, and the remaining parts follow. Text and borders are therefore
        ' not covered by the highlight.
        e.Paint(e.ClipBounds, selectionBackgroundExcludedParts)

        If e.ColumnIndex = manIX AndAlso e.RowIndex = manIY Then
            '現在の列の線の色で四角形を描画
            Dim linePen As New Pen(m_SelectionLineColor, 1)
            ' Drawn only at (manIX, manIY). Subtracting 2 from the width and height keeps the
            ' 1-pixel pen inside the cell bounds.
            e.Graphics.DrawRectangle(linePen, e.CellBounds.X, e.CellBounds.Y, e.CellBounds.Width - 2, e.CellBounds.Height - 2)
            linePen.Dispose()
        End If

        '枠以外の部分を描画
        Dim excludeSelectionBackground As DataGridViewPaintParts = CType(e.PaintParts And Not selectionBackgroundExcludedParts, DataGridViewPaintParts)
        ' Paints the complement of the first pass: content, borders and focus.
        e.Paint(e.ClipBounds, excludeSelectionBackground)
        ' Without Handled, the grid's default painting would draw over the rectangle.
        e.Handled = True

    End Sub

    ''' <summary>
    ''' マニュアルデータテーブルフォーカスOn
    ''' </summary>
    ''' <param name="sender">イベントを発生したオブジェクト</param>
    ''' <param name="e">イベントに関連するデータを格納している EventArgs オブジェクト</param>
    Private Sub dgvStep5_Manual_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvStep5_Manual.CellEnter
        ' A cell is tracked only when its inherited back color differs from all three style
        ' colors. Tracking means it becomes the highlighted cell at (manIX, manIY).
        Dim booStep4DataFlg As Boolean
        Try
            With dgvStep5_Manual.Rows(e.RowIndex).Cells(e.ColumnIndex)
                '色が薄いカーソルを当てない「Step4データ」項目は除外する
                If .InheritedStyle.BackColor = m_DefStyle.BackColor OrElse .InheritedStyle.BackColor = m_VibStyle.BackColor OrElse .InheritedStyle.BackColor = m_DownStyle.BackColor Then
                    booStep4DataFlg = False
                Else
                    booStep4DataFlg = True
                    manIX = e.ColumnIndex
                    manIY = e.RowIndex
                End If
            End With
        Catch ex As Exception
            ' A failed lookup, such as a negative row or column index, is treated as an untracked
            ' cell.
            booStep4DataFlg = False
        End Try

        If booStep4DataFlg = False Then
            ' Entering an untracked cell while a tracked position exists starts TimReDisp, whose
            ' Tick moves the current cell back to that position.
            If manIX >= 0 AndAlso manIY >= 0 Then
                TimReDisp.Enabled = True
                Return
            End If
        End If

        'Step5最新データが選択されている時、マニュアルデータ選択時にStep4データ選択に切り替える
        If GLB_FitGain2Step5Count >= 0 AndAlso CBool(dgvStep5.Rows(GLB_FitGain2Step5Count).Cells("dgvCSelect").Value) Then
            btnStep5_Send_Click(Nothing, Nothing)
        End If


    End Sub

    ''' <summary>
    ''' Clears every check, then checks row GLB_FitGain2Step5Count if it is not negative. That last
    ''' assignment raises CellValueChanged, which locks the row and may load its condition.
    ''' </summary>
    Private Sub btnStep5_Send_Click(sender As Object, e As EventArgs) Handles btnStep5_Send.Click

        With dgvStep5
            For i As Integer = 0 To .RowCount - 1
                .Rows(i).Cells("dgvCSelect").Value = False
            Next
            If GLB_FitGain2Step5Count >= 0 Then
                .Rows(GLB_FitGain2Step5Count).Cells("dgvCSelect").Value = True
            End If
        End With


    End Sub

    ''' <summary>
    ''' FG調整の実行（SEND処理）)
    ''' </summary>
    ''' <param name="clrf">true:オプション開かない/
    ''' EEPでクリックされる前に必要、btnStep5_ExecData_Clickは
    ''' オプションへ戻るのみのため押された操作時のイベントに限る
    ''' 
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Step5_Send_Click_Sub(ByVal clrf As Boolean) As Boolean

        ' Starts False so the early return for step condition 0 reports False. BooMsgResult starts
        ' True, so no checked row gives True.
        Dim BooResult As Boolean = False
        Dim BooMsgResult As Boolean = True
        Dim Step5Rigidity, Step5Mode, Step5Response As Integer
        Dim i As Integer
        Dim strMsg As String    'メッセージ兼表示変数
        Dim ResScale As Double

        Step5Rigidity = -1
        Step5Mode = -1
        Step5Response = -1

        ' The grid's pattern value is divided by this scale to get the response. For example,
        ' pattern 12 with scale 5 gives Truncate(2.4) = 2.
        ResScale = GetScale(GLB_FitGain2Step1(8).assortment, GLB_FitGain2Step1(8).no)

        ' Static locals keep the last sent values across calls, so calling again with the same row
        ' skips both the prompt and the send.
        Static s_rigidity As Integer = -1
        Static s_mode As Integer = -1
        Static s_response As Integer = -1

        'Step5以外の場合は前回の選択結果をクリアする
        If GLB_FG_StepCondition <> FG_StepCondition.Step5 Then
            s_rigidity = -1
            s_mode = -1
            s_response = -1
        End If


        '選択された行を取得
        With dgvStep5
            ' Takes the first checked row only. If none is checked, all three values stay -1 and
            ' the block below is skipped.
            For i = 0 To .RowCount - 1
                If CBool(.Rows(i).Cells("dgvCSelect").Value) Then
                    Step5Rigidity = .Rows(i).Cells("dgvCRigidity").Value
                    Step5Mode = .Rows(i).Cells("dgvCMode").Value
                    Step5Response = Math.Truncate(.Rows(i).Cells("dgvCPattern").Value / ResScale)

                    '1行のみ選択なので最初の１件
                    Exit For
                End If

            Next
        End With


        ' All three values must be non-negative for anything to be sent.
        If Step5Rigidity >= 0 And Step5Mode >= 0 And Step5Response >= 0 Then

            '終了オプションを開いていない場合、FG結果を選択された行の項目に設定する
            If OptionData.Enabled = True AndAlso clrf = False Then
                BooMsgResult = False   'SendFitGainParameterは実行しない
                Step5Rigidity = FGValue(FG.Step1.Rigidity)
                Step5Response = FGValue(FG.Step1.Response)

            ElseIf OptionData.Enabled = True OrElse Step5Rigidity <> s_rigidity OrElse Step5Mode <> s_mode OrElse Step5Response <> s_response Then

                '初回のSelect処理で発生しないように必要
                If GLB_FG_StepCondition = FG_StepCondition.Step5 Then
                    ' The message template has %RIGIDITY% and %RESPONSE% placeholders. Response is
                    ' shown scaled back up, for example 2 × 5 = 10.
                    strMsg = Replace(GLB15.rm.GetString("FrmFitGain2_EEP_Kakunin"), "%RIGIDITY%", CStr(Step5Rigidity))
                    strMsg = Replace(strMsg, "%RESPONSE%", CStr(Step5Response * ResScale))
                    BooMsgResult = uty.UTY_Sure(strMsg, "よろしいですか？")
                Else
                    BooMsgResult = True
                End If
            Else
                ' The same row as last time with options off sends nothing and does not prompt.
                BooMsgResult = False   'メッセージは表示しない
            End If


            ' Returns False before any send when the step condition is 0.
            If GLB_FG_StepCondition = 0 Then
                Return BooResult
            End If

            ' The s_ values are updated only after a send, so a declined confirmation leaves the
            ' previous values and the same row prompts again.
            If BooMsgResult = True Then
                'Step5表示終了時オプションが表示されるため
                'Step5表示解除時、一旦FGモードに設定するため、終了ボタン押し
                OptionData.Enabled = False
                ' 更新時の深度マージンを退避
                Step5DepthMargin = GLB_FitGainDepthMargin

                '選択された結果を保持　DGRIDを更新した場合比較されるため呼び側で対応
                d_rg = Step5Rigidity
                ' The chosen values are kept in d_rg, d_md and d_rp before the send.
                d_md = Step5Mode
                d_rp = Step5Response
                SendFitGainParameter(Step5Rigidity, Step5Mode, Step5Response)

                s_rigidity = Step5Rigidity
                s_mode = Step5Mode
                s_response = Step5Response

                'パラメータ読込み（監視）を行う
                RecvParameter()

                ' Runs after the send and RecvParameter, so the option list is built from the
                ' parameters as just read.
                SetOptionData(Step5Rigidity, Step5Mode, Step5Response)
            End If

            ' True when the current FG rigidity and response match the chosen row; mode is not
            ' compared.
            BooMsgResult = (FGValue(FG.Step1.Rigidity) = Step5Rigidity And FGValue(FG.Step1.Response) = Step5Response)
            'Step5表示中状態に制限
            btnStep5_Option.Enabled = True

        End If

        BooResult = BooMsgResult
        Return BooResult
    End Function

    ''' <summary>
    ''' Step4(5)調整の実行（SEND処理）
    ''' </summary>
    ''' <param name="rigidity"></param>
    ''' <param name="mode"></param>
    ''' <param name="response"></param>
    Private Sub SendFitGainParameter(ByVal rigidity As Integer, ByVal mode As Integer, ByVal response As Integer)

        ' The realtime flag is cleared for the whole write sequence and restored at the end.
        Dim BeforeRealtimeRecvFlg As Boolean = RealtimeRecvFlg
        RealtimeRecvFlg = False

        Dim tmp As Integer

        '結果項目のマニュアルモード切り替え
        fg_result_md.Holding(GetATCustom(False))

        ' Keeps the rigidity before the change. It decides the order of Send_NotchData and is
        ' passed as the old value to CngPmtVal.
        tmp = FGValue(FG.Step1.Rigidity)

        ' Mode 0 first writes 1. The real 0 is written only after the rigidity, ED parameters and
        ' response, so those are applied while the mode is 1.
        If mode = 0 Then
            With GLB_FitGain2Step1(4)

                CngPmtVal(.assortment, .no, 1, GLB_user_data(.assortment, .no))
            End With

            SelectMode = GLB_user_data(GLB_FitGain2Step1(4).assortment, GLB_FitGain2Step1(4).no)
        Else
            With GLB_FitGain2Step1(4)

                CngPmtVal(.assortment, .no, mode, GLB_user_data(.assortment, .no))
            End With

            SelectMode = GLB_user_data(GLB_FitGain2Step1(4).assortment, GLB_FitGain2Step1(4).no)
        End If


        '選択された剛性データをシャドウメモリに設定(Control)
        If rigidity >= tmp Then
            Send_NotchData(rigidity)
        End If

        With GLB_FitGain2Step1(3)
            CngPmtVal(.assortment, .no, rigidity, tmp)
        End With
        txtGousei_Value = GLB_user_data(GLB_FitGain2Step1(3).assortment, GLB_FitGain2Step1(3).no)

        'メモリの更新がおきていればシャドウメモリに設定(NotchControl)
        If rigidity < tmp Then
            Send_NotchData(rigidity)
        End If

        ' Each "ED" parameter receives the next m_InitParaValue entry. SelectDataIndex counts only
        ' ED entries, so that array must hold one value per ED parameter in the same order.
        Dim SelectDataIndex As Integer = 0
        For i As Integer = 0 To GLB_FitGain2ParameterCount - 1
            With GLB_FitGain2Parameter(i)
                If .Kind = "ED" Then
                    CngPmtVal(.assortment, .no, m_InitParaValue(SelectDataIndex).init, GLB_user_data(.assortment, .no))
                    SelectDataIndex += 1
                End If
            End With
        Next

        'レスポンス変更
        With GLB_FitGain2Step1(8)
            ' The response is written after the mode, rigidity and ED parameters.
            CngPmtVal(.assortment, .no, response, GLB_user_data(.assortment, .no))
        End With

        'fgsft用にUSER_SELの編集（選択された剛性に変換された値が必要）
        SelectResponse = GLB_user_data(GLB_FitGain2Step1(8).assortment, GLB_FitGain2Step1(8).no)

        '判断にしか使われないためGLB_user_data 全体にする必要なし
        If mode = 0 Then
            With GLB_FitGain2Step1(4)
                CngPmtVal(.assortment, .no, mode, GLB_user_data(.assortment, .no))
            End With
            SelectMode = GLB_user_data(GLB_FitGain2Step1(4).assortment, GLB_FitGain2Step1(4).no)
        End If

        ' 更新処理
        SendUpdatePara()

        'パラメータ読込み
        RecvParameter()

        ' Restores the flag saved at the start.
        RealtimeRecvFlg = BeforeRealtimeRecvFlg

    End Sub


    ''' <summary>
    '''  Step5オプション設定
    ''' </summary>
    ''' <param name="rigidity"></param>
    ''' <param name="mode"></param>
    ''' <param name="response"></param>
    ''' <remarks></remarks>
    Private Sub SetOptionData(ByVal rigidity As Integer, ByVal mode As Integer, ByVal response As Integer)
        ' Nothing is built when fg_result_md is Nothing; OptionData.paras then keeps its previous
        ' list.
        If fg_result_md Is Nothing = False Then
            'fg_result_mdのat_listリスト内total_resultセットの要素を探す。
            OptionData.index = fg_result_md.at_list.FindIndex(AddressOf eql_rigidity_and_mode_and_response)
            'fg_result_mdのat_listリスト内total_resultセットの順番番号を記憶

            OptionData.paras = New List(Of Double)

            Dim ratio As Double
            Dim tmpcnt As Integer

            ' Adds exactly one value per entry of GLB_FitGain2Step5Option, in that order, so list
            ' positions match option positions.
            For cnti As Integer = 0 To GLB_FitGain2Step5OptionCount - 1
                Select Case GLB_FitGain2Step5Option(cnti).Kind
                    Case m_OptionKindDepthMargin
                        OptionData.paras.Add(GLB_FitGainDepthMargin)

                    Case m_OptionKind3rdScale
                        OptionData.paras.Add(100)

                    Case m_OptionKind3rdTime
                        ' Twenty times the current response; for example, response 3 gives 60.
                        OptionData.paras.Add(FGValue(FG.Step1.Response) * 20)

                    Case m_OptionKindDampingFreq
                        '過去の共振周波数を平均する
                        ratio = 0
                        tmpcnt = 0
                        ' Averages the nonzero entries of dataNotch(21) for the matched result;
                        ' for example, 0, 400 and 600 give 500. With no match (index -1) or no
                        ' nonzero entries, 0 is added.
                        If OptionData.index >= 0 Then
                            With fg_result_md.at_list(OptionData.index).dataNotch(21)
                                For j As Integer = 0 To .Count - 1
                                    If .Item(j) <> 0 Then
                                        ratio = ratio + .Item(j)
                                        tmpcnt = tmpcnt + 1
                                    End If
                                Next
                            End With
                            If tmpcnt > 0 Then
                                ratio = ratio / tmpcnt
                            End If
                        End If
                        OptionData.paras.Add(ratio)
                    Case m_OptionKindDampingDepth
                        OptionData.paras.Add(0)

                    Case m_OptionKindDampingSetup
                        OptionData.paras.Add(0)

                    Case Else
                        ' Any other kind takes its current value from GLB_user_data.
                        OptionData.paras.Add(GLB_user_data(GLB_FitGain2Step5Option(cnti).Assortment, GLB_FitGain2Step5Option(cnti).No))
                End Select
            Next
        End If

    End Sub

    ''' <summary>
    ''' EEPへ書き込み
    ''' </summary>
    Private Sub BtnStep5_EEP_Click(sender As Object, e As EventArgs)
        EEP_Click()
    End Sub
    ''' <summary>
    ''' EEPへ書き込み
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EEP_Click()

        Dim BooResult As Boolean
        Dim strMsg As String

        ' Parameters are read before the write check.
        RecvParameter()

        '監視中のモードの場合、書き込みしない
        BooResult = True
        strMsg = GLB15.rm.GetString("WritingEEPROM").ToString
        ' The EEPROM write runs only when MSD_check returns True.
        If msd_cmd.MSD_check(BooResult, strMsg) = True Then

            Dim frmEEP As New FrmEEP
            strMsg = "/USER/明示的に書込"
            'パラメータ数が7を多く超えるため、前データが残らない
            'パラメータ数が7を少し超える（可能性がある）場合、削除する処理を考えた方がよい
            '(運転指令設定，ゲインチェンジ設定，EEPROM書込み設定は書き換える可能性がある)
            frmEEP.Exec(strMsg, False)
            ' The dialog is disposed as soon as Exec returns.
            frmEEP.Dispose()

        End If


    End Sub

    ''' <summary>
    ''' Returns True only when a row is checked and the current FG rigidity and response equal that
    ''' row's values after scaling. With no checked row it returns False, unlike
    ''' Step5_Send_Click_Sub.
    ''' </summary>
    Private Function EEP_Enabled() As Boolean

        Dim BooResult As Boolean

        Dim rigidity, mode, response As Integer

        Dim ResScale As Double

        rigidity = -1
        mode = -1
        response = -1
        ResScale = GetScale(GLB_FitGain2Step1(8).assortment, GLB_FitGain2Step1(8).no)

        BooResult = False

        '選択された行を取得
        With dgvStep5
            For i As Integer = 0 To .RowCount - 1
                If CBool(.Rows(i).Cells("dgvCSelect").Value) Then
                    rigidity = CInt(.Rows(i).Cells("dgvCRigidity").Value)
                    mode = CInt(.Rows(i).Cells("dgvCMode").Value)
                    response = Math.Truncate(.Rows(i).Cells("dgvCPattern").Value / ResScale)

                    '1行のみ選択なので最初の１件
                    Exit For
                End If

            Next
        End With

        If rigidity >= 0 And mode >= 0 And response >= 0 Then

            If FGValue(FG.Step1.Rigidity) = rigidity And FGValue(FG.Step1.Response) = response Then
                BooResult = True
            Else
                BooResult = False
            End If

        End If

        Return BooResult
    End Function

    ''' <summary>
    ''' Step5オプション表示
    ''' </summary>
    Private Sub btnStep5_Option_Click(sender As Object, e As EventArgs) Handles btnStep5_Option.Click

        Dim cnti As Integer
        Dim FitGainResult As Boolean
        Dim Rigidity, Response As Integer

        'Step5Execdataボタン実行時実行される内容
        If OptionData.index >= 0 Then
            '終了選択時OptionData.parasをGLB_user_data内容に設定
            '中止選択時OptionData.parasを表示ボタンシルバーパターンに戻す

            FrmFitGain2Option = New FrmFitGain2Option

            ' Rigidity comes from the matched result. The response argument is at_max_rigidity -
            ' 1, and cnti is the result's response pattern.
            Rigidity = fg_result_md.at_list(OptionData.index).at_rigidity
            Response = fg_result_md.at_max_rigidity - 1
            cnti = fg_result_md.at_list(OptionData.index).at_res_pattern

            ' Passes the list built by SetOptionData, so option data is complete only after a send
            ' has built it.
            FitGainResult = FrmFitGain2Option.Exec(Rigidity, Response, cnti, OptionData.paras, Step5DepthMargin)

            FrmFitGain2Option.Dispose()

            FrmFitGain2Option = Nothing
            If FitGainResult Then
                ' Marks option data as enabled, which changes how Step5_Send_Click_Sub handles the
                ' next call.
                OptionData.Enabled = True

                'Step5FrmOnでNowInput設定済
                'Inputの値から計算処理へ
                'シルバーデータをこの設定で再表示するためStep5Input更新

                'Step4/Step5FIR設定
                'Step4 / Step5以外ではNowInputそのもの
                If NowInput.T_FIR <> FGValue(FG.Step1.FIR) Then
                    ' A changed FIR is copied into NowInput and the timings are recomputed.
                    ' Otherwise only Step5EndFlg is cleared, which the recompute also does on
                    ' success.
                    NowInput.T_FIR = FGValue(FG.Step1.FIR)

                    'Step5Input更新
                    'NowInputから計算
                    Step5Fir_ValueChanged()
                Else
                    Step5EndFlg = False
                End If


            End If
        End If

    End Sub

    Private Sub Step5Fir_ValueChanged()

        Dim BeforeInput As Comp_Value
        Dim ResScale As Double

        ' ストップ中は何もしない
        If StopFlg = True Then
            ' Nothing is recomputed while stopped.
            Exit Sub
        End If
        ' Inputデータを退避
        NowInput.Copy(BeforeInput)
        Try
            ' Uses the scale of GLB_FitGain2Step1(9), not the response scale used elsewhere in
            ' this form.
            ResScale = GetScale(GLB_FitGain2Step1(9).assortment, GLB_FitGain2Step1(9).no)
            With NowInput
                ' The part of T_ALL that follows T_Com.
                Dim tmp As Integer = .T_ALL - .T_Com
                ' T_Com = truncate(2 × T_Acc + T_FIR × scale). For example, T_Acc 10, T_FIR 3 and
                ' scale 2.5 give 27.5, which becomes 27.
                .T_Com = CInt(Fix(2 * .T_Acc + .T_FIR * ResScale))
                ' The tail is never shorter than the new T_Com.
                If .T_Com > tmp Then
                    tmp = .T_Com
                End If
                ' For example, old T_ALL 100 and T_Com 40 give a tail of 60. A new T_Com of 27
                ' then makes T_ALL 87, while a new T_Com of 70 raises the tail to 70 and makes
                ' T_ALL 140.
                .T_ALL = .T_Com + tmp
            End With
            ' Step5Input is updated only when the whole recompute succeeds; a failure restores
            ' NowInput from the saved copy.
            NowInput.Copy(Step5Input)
            ' ストップされているので最終点まで描画
            Step5EndFlg = False
        Catch ex As Exception
            ' 途中でエラーが発生した場合は元に戻す
            BeforeInput.Copy(NowInput)
        End Try

    End Sub

    Private Sub cobStep5_Manual_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cobStep5_Manual_Index.SelectedIndexChanged, cobStep5_Manual_Ext.SelectedIndexChanged

        ' The grid's Enabled state serves as a re-entry guard while the manual data is redrawn.
        If dgvStep5_Manual.Enabled = True Then
            dgvStep5_Manual.Enabled = False

            'マニュアルデータ表示
            ReDispFitGain_Step5Manual()

            dgvStep5_Manual.Enabled = True

        End If
    End Sub

    '選択行移動
    Private Sub nudStep5_Count_ValueChanged(sender As Object, e As EventArgs) Handles nudStep5_Count.ValueChanged

        ' Converts only on a real change. Convert.ToInt32 rounds a fractional Decimal to the
        ' nearest even integer.
        If ((nudStep5_Count.Value - Step5Count) <> 0) Then

            Step5Count = Convert.ToInt32(nudStep5_Count.Value)

        End If
    End Sub

    'データタブ切替
    Private Sub tabStep5_Data_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabStep5_Data.SelectedIndexChanged


        ' Only the first tab refreshes, with False, and any exception from the refresh is ignored.
        If tabStep5_Data.SelectedIndex = 0 Then
            Try
                ReDispFitGain_Step5(False)
            Catch ex As Exception
                'ダミー
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Step5選択行について、再描画処理
    ''' 　現在表示切り替えのは上記btnStep5_ExecData_Click_Subが逐次実行設定
    '''   のため
    ''' </summary>
    Private Sub TimReDisp_Tick(sender As Object, e As EventArgs) Handles TimReDisp.Tick

        '再描画(遅延)
        TimReDisp.Enabled = False

        ' Nothing moves until LoadFlg is set.
        If LoadFlg Then

            Try
                '初期表示時、selectionchgイベントが入らないように改善する

                'データグリッド移動は移動後移動今を元にする(戻るは表示を消去する)

                If manIX >= 0 And manIY >= 0 Then
                    ' Setting CurrentCell raises CellEnter again. The tracked cell there does not
                    ' restart the timer.
                    dgvStep5_Manual.ClearSelection()
                    Dim cell As DataGridViewCell = dgvStep5_Manual.Rows(manIY).Cells(manIX)
                    dgvStep5_Manual.CurrentCell = cell
                End If
            Catch ex As Exception
                'ダミー
            End Try
        End If
    End Sub

End Class
End Namespace
