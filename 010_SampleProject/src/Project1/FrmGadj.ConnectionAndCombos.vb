' Keeps the gain-adjustment form's grid cells and combo boxes in step with the parameter table
' GLB_RealtimeAutoTuningParameter, the stored values in GLB_user_data and the ranges in
' GLB_ParaMenu, and handles loss and return of the connection. Each routine walks the
' tuning-parameter table, picks entries by their Kind code, and uses each entry's Assortment and
' No to index GLB_user_data and GLB_ParaMenu. Combo indices map to values by offset from min_data,
' so index 0 stands for min_data. When the connection drops, both timers stop. On resume the
' combos are rebuilt, the timers restart and the selected tab's data is requested again.
Namespace Project1
Partial Friend Class FrmGadj
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' カスタム項目のパラメータ種別
    ''' </summary>
    ''' <remarks></remarks>
    Private Const m_CustomKind As String = "CS"





    ''' <summary>
    ''' 周波数のカットオフの値を更新
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateFreqAuto()												'2008/08/01 追加
        ' Nothing to refresh when the grid has no rows.
        If dvgParam_2.RowCount = 0 Then
            Exit Sub
        End If
        ' StopFlg stays True and the grid stays disabled for the whole rewrite; both are reset at
        ' the end.
        StopFlg = True
        dvgParam_2.Enabled = False
        Dim No As Integer
        Dim Assortment As Integer
        Dim i As Integer
        Dim ip As Integer
        ' One counter per m_DvgKind entry, indexed by the same ip as m_DvgKind; each counter gives
        ' the running row position within that kind's grid, in the order the kind appears in the
        ' parameter table.
        Dim List_Count As New List(Of Integer)
        For i = LBound(m_DvgKind) To UBound(m_DvgKind)
            List_Count.Add(0)
        Next
        For i = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
            ' Only kinds 5 to 8 are handled here. Example: the third entry whose Kind equals
            ' m_DvgKind(6) lands in GridDataFordvgParam(6, 2), and is written only if its
            ' AutoSetting is 1.
            For ip = 5 To 8
                If GLB_RealtimeAutoTuningParameter(i).Kind = m_DvgKind(ip) Then
                    List_Count(ip) += 1
                    ' Counting happens before the AutoSetting test, so entries without auto
                    ' setting still take up a row position.
                    If GLB_RealtimeAutoTuningParameter(i).AutoSetting = 1 Then
                        Assortment = GLB_RealtimeAutoTuningParameter(i).Assortment
                        No = GLB_RealtimeAutoTuningParameter(i).No
                        ' Writing only on a difference leaves cells whose value already matches
                        ' untouched.
                        If GridDataFordvgParam(ip, List_Count(ip) - 1).Value <> GLB_user_data(Assortment, No) Then
                            GridDataFordvgParam(ip, List_Count(ip) - 1).Value = GLB_user_data(Assortment, No)
                        End If
                    End If
                End If
            Next
        Next
        dvgParam_2.Enabled = True
        StopFlg = False
    End Sub


    ''' <summary>
    ''' コンボボックスのタグリストリストに合致する種別のパラメータ更新を行う
    ''' </summary>
    ''' <param name="pCobkind"></param>
    ''' <remarks></remarks>
    Private Sub Updata_Cob(pCobkind As Cobkind)
        ' The combo index is turned into a value by adding min_data; e.g. min_data 1 and
        ' SelectedIndex 2 give 3, passed as both value arguments of CngPmtVal. Every parameter of
        ' the combo's kind gets the same index.
        Dim No As Integer
        Dim Assortment As Integer
        For i As Integer = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
            If GLB_RealtimeAutoTuningParameter(i).Kind = m_CobKind(pCobkind) Then
                Assortment = GLB_RealtimeAutoTuningParameter(i).Assortment
                No = GLB_RealtimeAutoTuningParameter(i).No
                Dim Value As Integer = cobParam(pCobkind).SelectedIndex + GLB_ParaMenu(Assortment, No).min_data
                CngPmtVal(Assortment, No, Value, Value)
                ' Once the form is hidden, no further parameter is written and the combo is not
                ' touched again.
                If Me.Visible = False Then Exit For					'フォームが閉じたら抜ける  2010/05/19 add
                ' The selection is reset from GLB_user_data after the call, so the combo shows
                ' whatever value is stored for the parameter, not just the index that was picked.
                cobParam(pCobkind).SelectedIndex = GLB_user_data(Assortment, No) - GLB_ParaMenu(Assortment, No).min_data
            End If
        Next
    End Sub


    ''' <summary>
    ''' カスタム選択用
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Updata_Custom()
        ' Two passes: first every parameter of the custom kind "CS" gets
        ' GLB_RealtimeAutoTuningCustomValue, then the mode-select combo is pointed at
        ' GLB_RealtimeAutoTuningCustomNo.
        Dim No As Integer
        Dim Assortment As Integer
        Dim Value As Integer
        For i As Integer = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
            If GLB_RealtimeAutoTuningParameter(i).Kind = m_CustomKind Then
                Assortment = GLB_RealtimeAutoTuningParameter(i).Assortment
                No = GLB_RealtimeAutoTuningParameter(i).No
                Value = GLB_RealtimeAutoTuningCustomValue
                CngPmtVal(Assortment, No, Value, Value)
            End If
        Next

        For i As Integer = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
            If GLB_RealtimeAutoTuningParameter(i).Kind = m_CobKind(FrmGadj.Cobkind.ModeSelect) Then
                Assortment = GLB_RealtimeAutoTuningParameter(i).Assortment
                No = GLB_RealtimeAutoTuningParameter(i).No
                ' Index is the custom number less the mode-select parameter's min_data; e.g.
                ' CustomNo 5 with min_data 1 selects index 4.
                cobParam(FrmGadj.Cobkind.ModeSelect).SelectedIndex = _
                GLB_RealtimeAutoTuningCustomNo - GLB_ParaMenu(Assortment, No).min_data
            End If
        Next

    End Sub

    ''' <summary>
    ''' 吹き出しがONになる前に呼ばれるイベント
    ''' </summary>
    ''' <remarks>
    ''' 吹き出しを表示するかどうかの判定を行う
    ''' </remarks>
    Private Sub ToolTip1_Popup(sender As Object, e As PopupEventArgs) Handles ToolTip1.Popup


        ' AssociatedWindow is read late-bound through CObj, so any control with an Enabled
        ' property is checked; if the lookup throws, the exception is swallowed and the tooltip
        ' shows as normal.
        Try
            ' 表示するコントロールの使用可否を確認する
            ' 使用不可ならば吹き出しを表示しない。
            If (CObj(e.AssociatedWindow).enabled = False) Then
                ' 使用不可の場合、吹き出しは表示を行わない
                e.Cancel = True
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' 通信断 コールバック
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ConnectError()
        ' Both timers stop here and are restarted only by ConnectResume.
        Timer1.Enabled = False												'2010/03/19
        Timer2.Enabled = False
        ' The select form is told only when it exists.
        If FrmGadjSelect IsNot Nothing Then FrmGadjSelect.ConnectError()	'選択画面の表示更新を停止させる 2010/05/18 add
    End Sub

    ''' <summary>
    ''' 通信再開 コールバック
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ConnectResume()
        ' AllPrmZyuShin is called first; RedispResume then reads GLB_ParaMenu and GLB_user_data to
        ' rebuild the combos.
        Call AllPrmZyuShin()
        Me.RedispResume()
        ' The measurement toggle is cleared on resume.
        If Me.CmdMeasure.Checked = True Then Me.CmdMeasure.Checked = False
        Timer1.Enabled = True
        Timer2.Enabled = True
        ' Nothing tab-specific is done when no tab is selected.
        If Me.Tabstrip1.SelectedTab IsNot Nothing Then
            'タイマーを起動する時点でグリッドに取込んで表示するようにする。
            Call GetdvgParam()
            'タブのインデックスで判断させる隠れたタブコントロールだと、通信のパラメータとぶつかった時に値を取得できないため
            Select Case Me.Tabstrip1.SelectedIndex
                ' The CmdMode handlers are called directly with the matching button as sender, as
                ' if that mode button had been clicked: tab 0 uses button 0, tab 1 buttons 1 and
                ' 2, tab 2 button 3.
                Case 0
                    '通信が何らかの理由で切断されると、タイマーが止まりそのタブだけ情報が取得できなくなってしまう為。
                    Call Me.CmdMode_CheckedChanged(Me.CmdMode(0), New EventArgs)
                Case 1
                    '通信が何らかの理由で切断されると、タイマーが止まりそのタブだけ情報が取得できなくなってしまう為。
                    Call Me.CmdMode_CheckedChanged(Me.CmdMode(1), New EventArgs)
                    Call Me.CmdMode_CheckedChanged(Me.CmdMode(2), New EventArgs)
                Case 2
                    '通信が何らかの理由で切断されると、タイマーが止まりそのタブだけ情報が取得できなくなってしまう為。
                    Call Me.CmdMode_CheckedChanged(Me.CmdMode(3), New EventArgs)
                ' Tab 3 has no mode button; its grid is reloaded with GetGridData(-1). Other
                ' indices do nothing.
                Case 3
                    'グリッドデータは更新する。
                    Call GetGridData(-1)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' 再表示用のサブルーチン
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RedispResume()
        'コンボボックスの要素数を変更しなければならないのはインサーテム用、チューニングモード用等
        Dim i As Integer
        Dim n As Integer
        Dim cnt As Integer

        ' Voldiff is Long so max_data minus min_data cannot overflow before it is range-checked.
        Dim Voldiff As Long
        Dim Assortment As Integer
        Dim No As Integer

        ' Each parameter is either the text kind m_TxtKind(0), whose stored value goes into both
        ' txtGousei_Value and txtGousei_Change, or is matched against every combo kind.
        For i = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
            If GLB_RealtimeAutoTuningParameter(i).Kind = m_TxtKind(0) Then
                txtGousei_Value = GLB_user_data(GLB_RealtimeAutoTuningParameter(i).Assortment, GLB_RealtimeAutoTuningParameter(i).No)
                txtGousei_Change = txtGousei_Value


            Else
                For n = LBound(m_CobKind) To UBound(m_CobKind)
                    If GLB_RealtimeAutoTuningParameter(i).Kind = m_CobKind(n) Then
                        Assortment = GLB_RealtimeAutoTuningParameter(i).Assortment
                        No = GLB_RealtimeAutoTuningParameter(i).No

                        Voldiff = CLng(GLB_ParaMenu(Assortment, No).max_data) - CLng(GLB_ParaMenu(Assortment, No).min_data)

                        'コンボボックスの要素数とパラメーターのレンジが異なっていた場合コンボボックスの更新を行う(通信データにより)

                        If Voldiff <= Int32.MaxValue And Voldiff >= Int32.MinValue Then	'IF追加  2013/08/08 
                            ' A combo needs cnt + 1 items to cover min_data to max_data inclusive,
                            ' so it is rebuilt only when its item count minus one differs from
                            ' cnt.
                            cnt = Voldiff
                            If cobParam(n).Items.Count - 1 <> cnt Then
                                Dim strItems() As String
                                If GLB_ParaMenu(Assortment, No).InputType = Para_InputType.Combo Then
                                    ' Combo-type parameters reuse their Input texts; when Input
                                    ' has the wrong length, missing positions get numeric text.
                                    ' Example: min_data 0, max_data 3 and Input with 2 entries
                                    ' give Input(0), Input(1), "2", "3"; extra Input entries are
                                    ' dropped.
                                    If UBound(GLB_ParaMenu(Assortment, No).Input) = cnt Then
                                        strItems = GLB_ParaMenu(Assortment, No).Input.Clone()
                                    Else
                                        ReDim strItems(cnt)
                                        For I2 As Integer = 0 To cnt
                                            If I2 <= UBound(GLB_ParaMenu(Assortment, No).Input) Then
                                                strItems(I2) = GLB_ParaMenu(Assortment, No).Input(I2)
                                            Else
                                                strItems(I2) = GLB_ParaMenu(Assortment, No).min_data + I2
                                            End If
                                        Next
                                    End If
                                Else
                                    ' Other input types list plain numbers, e.g. min_data -2 and
                                    ' max_data 1 give "-2", "-1", "0", "1".
                                    ReDim strItems(cnt)
                                    For I2 As Integer = 0 To cnt
                                        strItems(I2) = GLB_ParaMenu(Assortment, No).min_data + I2
                                    Next
                                End If
                                cobParam(n).Items.Clear()							'コンボボックスの要素数を変える処理  2010/05/04 add
                                LoadCmb(cobParam(n), strItems)						'コンボボックスの要素数を変える処理  2010/05/04 add
                            End If
                        End If
                        ' A stored value outside min_data..max_data clears the selection (index
                        ' -1) instead of pointing at a wrong item; this is applied even when the
                        ' range check above skipped the rebuild.
                        If GLB_user_data(Assortment, No) > GLB_ParaMenu(Assortment, No).max_data _
                        OrElse GLB_user_data(Assortment, No) < GLB_ParaMenu(Assortment, No).min_data Then																'パラメータの異常値検出ロジック追加  2013/08/08 
                            cobParam(n).SelectedIndex = -1
                        Else
                            ' Index is value minus min_data, e.g. value 7 with min_data 5 selects
                            ' item 2.
                            cobParam(n).SelectedIndex = GLB_user_data(Assortment, No) - GLB_ParaMenu(Assortment, No).min_data
                        End If
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' 切断前に呼ばれる，切断が行われる前に行っている処理を停止
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ConnectEnd()
        ' Closing the form is the whole of this step.
        Close()
    End Sub


    ''' <summary>
    ''' 実時間半自動チューニングの説明一覧から該当する行の文字列を取得する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetLblMessage()
        Try
            For i As Integer = LBound(GLB_AutoTuningExplanationMessage) To UBound(GLB_AutoTuningExplanationMessage)
                ' The two-character sequence backslash n in each message becomes CR LF. Messages
                ' beyond the last label raise IndexOutOfRangeException, which ends the loop
                ' silently; labels already filled keep their text.
                lblMessage(i).Text = Replace(GLB_AutoTuningExplanationMessage(i).Message, "\n", vbCrLf)		   '解析領域にある¥ｎの部分を改行に変換する 2010/05/13 add
            Next
        Catch ex As IndexOutOfRangeException											'インデックスが範囲外 2010/07/07 add
        End Try
    End Sub

    ''' <summary>
    ''' 「ゲイン調整・コンボボックス」のパラメーター数をチェックする
    ''' </summary>
    ''' <remarks>
    ''' パラメーターの数によってコンボボックスの情報を更新する
    ''' 動的に追加・削除される項目の想定外表示を防止するための処理
    ''' </remarks>
    Private Sub GetcobParam()
        ' Same range-to-items logic as RedispResume, but run for every matching combo without
        ' comparing item counts first, and the list is passed to LoadCmb without clearing the
        ' combo here.
        Dim No As Integer
        Dim Assortment As Integer
        Dim cnt As Integer
        Dim No2 As Integer
        Dim Voldiff As Long

        For i As Integer = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
            For j As Integer = LBound(m_CobKind) To UBound(m_CobKind)
                If GLB_RealtimeAutoTuningParameter(i).Kind = m_CobKind(j) Then
                    Assortment = GLB_RealtimeAutoTuningParameter(i).Assortment
                    No = GLB_RealtimeAutoTuningParameter(i).No

                    Voldiff = CLng(GLB_ParaMenu(Assortment, No).max_data) - CLng(GLB_ParaMenu(Assortment, No).min_data)

                    'コンボボックスの要素数とパラメーターのレンジが異なっていた場合コンボボックスの更新を行う(通信データにより)
                    If Voldiff <= Int32.MaxValue And Voldiff >= Int32.MinValue Then	'IF追加  2013/08/08 
                        cnt = Voldiff
                        Dim strItems() As String
                        If GLB_ParaMenu(Assortment, No).InputType = Para_InputType.Combo Then
                            If UBound(GLB_ParaMenu(Assortment, No).Input) = cnt Then
                                ' When Input matches the range exactly, it is copied element by
                                ' element into a new array.
                                ReDim strItems(UBound(GLB_ParaMenu(Assortment, No).Input))
                                For No2 = 0 To UBound(GLB_ParaMenu(Assortment, No).Input)
                                    strItems(No2) = GLB_ParaMenu(Assortment, No).Input(No2)
                                Next
                            Else
                                ReDim strItems(cnt)
                                For No2 = 0 To cnt
                                    If No2 <= UBound(GLB_ParaMenu(Assortment, No).Input) Then
                                        strItems(No2) = GLB_ParaMenu(Assortment, No).Input(No2)
                                    Else
                                        strItems(No2) = GLB_ParaMenu(Assortment, No).min_data + No2
                                    End If
                                Next
                            End If
                        Else
                            ReDim strItems(cnt)
                            For No2 = 0 To cnt
                                strItems(No2) = GLB_ParaMenu(Assortment, No).min_data + No2
                            Next
                        End If

                        LoadCmb(cobParam(j), strItems)

                        ' Selection follows the same rule as RedispResume: out-of-range stored
                        ' values give index -1, otherwise value minus min_data.
                        If GLB_user_data(Assortment, No) > GLB_ParaMenu(Assortment, No).max_data _
                        OrElse GLB_user_data(Assortment, No) < GLB_ParaMenu(Assortment, No).min_data Then																'パラメータの異常値検出ロジック追加  2013/08/08 
                            cobParam(j).SelectedIndex = -1
                        Else
                            cobParam(j).SelectedIndex = GLB_user_data(Assortment, No) - GLB_ParaMenu(Assortment, No).min_data
                        End If
                    End If

                End If
            Next
        Next

    End Sub



End Class
End Namespace
