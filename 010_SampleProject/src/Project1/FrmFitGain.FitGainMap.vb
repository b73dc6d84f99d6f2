' Drives the gain-fit map. The map is a DataGridView whose columns stand for rigidity values and
' whose rows stand for modes. It works together with rg_chart and md_chart, which plot results by
' rigidity and by mode. Status read from fg_result is written into the grid as cell colours,
' times, tool tips and rank marks, and the CellPainting handler turns rank marks into images once
' the step reaches Step3. SetRigidityAndMode is the only place that changes SelectRigidity and
' SelectMode; it moves the current cell through CurCellSet and, in Step4, redisplays results.
' Entering a grid cell or clicking a chart point goes through that same path, and the chart
' context menus reset zoom.
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting

Namespace Project1
Partial Friend Class FrmFitGain
    Inherits System.Windows.Forms.Form

#Region " 外観サイズ 変更依頼出力要「フォーム幅 = 1230」 "

#Region " フォーム定数定義 "

#End Region

#End Region

    '=== システム定数 =====================================================================

#Region " 画面データ保持クラス(ChartNoとそれぞれの軸に表示する担当剛性情報を保持する) "
    ''' <summary>
    ''' Rigidity takes the value 0 and Mode the value 1, following declaration order.
    ''' </summary>
    Private Enum ChartNo As Integer
        Rigidity
        Mode
    End Enum

#End Region

#Region " ステータス(MAPの状態遷移) "
    ''' <summary>
    ''' Numeric order matters: painting tests m_StatusStep &gt;= Step3, so Step4, StepMax and Step5
    ''' all count as at or past Step3, since Step5 is declared after StepMax and takes the value 6.
    ''' </summary>
    Private Enum StatusStep As Integer
        None                                            ' ステータスなし
        Step1                                           ' ステップ1（MAP内未チェック、走り開始待）
        Step2                                           ' ステップ2（MAP全体の一巡目解析結果）
        Step3                                           ' ステップ3（MAP全体の二巡目解析結果）
        Step4                                           ' ステップ4（選択中解析結果）
        StepMax                                         ' ステータスなし
        Step5                                           ' ステップ5（このフォームには無い：StepMax の後）
    End Enum

#End Region

    ''' <summary>
    ''' Pairs a previous value with an initial value; both are 0 until assigned.
    ''' </summary>
    Private Structure inipara
        Dim old As Integer
        Dim init As Integer
    End Structure

    ''' <summary>
    ''' The backing fields are Public, so the read-only properties do not stop direct writes to
    ''' _key, _value and _format.
    ''' </summary>
    Private Structure indexdata
        Public Sub New(key As Integer, value As String, format As String)
            _key = key
            _value = value
            _format = format
        End Sub
        Public _key As Integer
        Public _value As String
        Public _format As String

        Public ReadOnly Property Key() As Integer
            Get
                Return _key
            End Get
        End Property

        Public ReadOnly Property Value() As String
            Get
                Return _value
            End Get
        End Property

        Public ReadOnly Property Format() As String
            Get
                Return _format
            End Get
        End Property

    End Structure
    ''' <summary>
    ''' One result record: a rigidity, a mode and its series of values.
    ''' </summary>
    Private Structure fgdata
        Public Rigidity As Integer
        Public Mode As Integer
        Public Data As List(Of Double)
        Public Sub New(rg As Integer, md As Integer, dt As List(Of Double))
            Rigidity = rg
            Mode = md
            ' The list is copied, so later changes to the caller's list do not reach this record;
            ' passing Nothing makes the List constructor throw ArgumentNullException.
            Data = New List(Of Double)(dt)
        End Sub
    End Structure


#Region " ゲインフィットMAP表示共通コントロール（DataGridView)セル描画イベント処理 "

#Region "□ ゲインフィットMAP表示共通コントロール（DataGridView)のイベント処理 : dgvFitGainMap_CellPainting(20121030)"
    '''=========================================================================
    ''' <summary>ゲインフィットMAP表示共通コントロール（DataGridView)のイベント処理 : dgvFitGainMap_CellPainting</summary>
    ''' <remarks>
    ''' </remarks>
    '''=========================================================================
    Private Sub dgvFitGainMap_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles dgvFitGainMap.CellPainting

        ' 列ヘッダーと行ヘッダーは描画処理を抑止
        If (e.ColumnIndex < 0) OrElse (e.RowIndex < 0) Then Return
        ' セル描画範囲の背景描画
        If (e.PaintParts And DataGridViewPaintParts.Background) <> DataGridViewPaintParts.Background Then Return

        ' セル描画範囲の背景描画済みフラグ
        Dim paintParts As DataGridViewPaintParts = (e.PaintParts And (DataGridViewPaintParts.Background Or DataGridViewPaintParts.SelectionBackground))

        ' セル描画範囲の背景描画
        e.Paint(e.ClipBounds, paintParts)               '' Paint メソッドを使用して背景を描画します

        ' 選択中ルートのカレント行列を強調表示する
        If (e.ColumnIndex = GetMapIndex_Col(SelectRigidity)) AndAlso (e.RowIndex = GetMapIndex_Row(SelectMode)) Then
            ' Outlines the cell of the current selection; width and height are reduced by 2 so the
            ' outline stays inside the cell bounds.
            Dim p As New Pen(m_SelectionDataColor, 1.0)
            e.Graphics.DrawRectangle(p, e.CellBounds.X, e.CellBounds.Y, e.CellBounds.Width - 2, e.CellBounds.Height - 2)
            p.Dispose()
        End If
        ' テストランク数値描画
        If (m_StatusStep >= StatusStep.Step3) AndAlso (e.ErrorText <> Nothing) Then
            ' Centres an 18-pixel rank image in the cell using integer division. Example: a 60 by
            ' 22 cell at X=100, Y=40 places the image at 100+(42\2)=121 and 40+(4\2)=42.
            Dim imgLeft As Integer = e.CellBounds.X + ((e.CellBounds.Width - 18) \ 2)
            Dim imgTop As Integer = e.CellBounds.Y + ((e.CellBounds.Height - 18) \ 2)
            ' ErrorText serves only as the carrier for the rank set in SetFitGainMap_Chart: R0, R1
            ' and R2 choose picMap(0) to picMap(2), and any other text draws nothing extra.
            Select Case e.ErrorText
                Case "R0"
                    e.Graphics.DrawImage(picMap(0), imgLeft, imgTop)                          ' ゲインフィットＯＫ
                    ' Adding ContentForeground to the already-painted set removes it from the
                    ' second Paint call, so the cell's number text is not drawn over the image.
                    paintParts = paintParts Or DataGridViewPaintParts.ContentForeground '' Paint メソッドを使用して内容を描画しない（取り消し）
                Case "R1"
                    e.Graphics.DrawImage(picMap(1), imgLeft, imgTop)                          ' ゲインフィットＯＫ
                    paintParts = paintParts Or DataGridViewPaintParts.ContentForeground '' Paint メソッドを使用して内容を描画しない（取り消し）
                Case "R2"
                    e.Graphics.DrawImage(picMap(2), imgLeft, imgTop)                          ' ゲインフィットＯＫ
                    paintParts = paintParts Or DataGridViewPaintParts.ContentForeground '' Paint メソッドを使用して内容を描画しない（取り消し）
            End Select
        End If

        ' 背景以外を描画する
        Dim paintParts_Rest As DataGridViewPaintParts = (e.PaintParts And Not paintParts)
        ' Paints the remaining parts after the background, outline and image, so those sit
        ' underneath; setting Handled then stops the grid from painting the cell again by default.
        e.Paint(e.ClipBounds, paintParts_Rest)

        ' 処理済み
        e.Handled = True

    End Sub

#End Region

#Region "□ ゲインフィットMAP表示共通コントロール（DataGridView)のイベント処理 : dgvFitGainMap_CellEnter(20121030)"
    '''=========================================================================
    ''' <summary>ゲインフィットMAP表示共通コントロール（DataGridView)のイベント処理 : dgvFitGainMap_CellEnter</summary>
    ''' <remarks>
    ''' ゲインフィットMAP内でカーソルが 動けば反応する
    ''' </remarks>
    '''=========================================================================
    Private Sub dgvFitGainMap_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvFitGainMap.CellEnter
        ' StopFlg is raised for the whole handler and lowered at the end, even after an exception,
        ' because the Catch takes every Exception.
        StopFlg = True
        Try
            ' Cells in the unavailable (not run) or over (stopped) colour cannot be selected; for
            ' them, and for any exception, the redisplay timer is enabled instead.
            If dgvFitGainMap.Rows(e.RowIndex).Cells(e.ColumnIndex).InheritedStyle.BackColor <> m_UnavailableBackColor AndAlso
            dgvFitGainMap.Rows(e.RowIndex).Cells(e.ColumnIndex).InheritedStyle.BackColor <> m_OverBackColor Then
                ' Column and row indices are turned back into rigidity and mode values;
                ' SetRigidityAndMode updates SelectRigidity and SelectMode before the message
                ' below reads them.
                SetRigidityAndMode(GetMapRigidity(e.ColumnIndex), GetMapMode(e.RowIndex))
                Dim msg As String = dgvFitGainMap.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText
                If msg <> "" Then
                    ' Example: tool tip text T with rigidity 12 and mode 3 becomes T followed by
                    ' (chart 1 X title=12,chart 2 X title=3). An empty tool tip stays empty.
                    msg += " (" + rm.GetString("FrmFitGain_Chart1_AxisX_Title") + "=" + SelectRigidity.ToString + "," + rm.GetString("FrmFitGain_Chart2_AxisX_Title") + "=" + SelectMode.ToString + ")"
                End If
                ' flg is passed as False, and working receives the message even when it is empty.
                Dim flg As Boolean = False
                working(msg, flg)
            Else
                TimReDisp.Enabled = True
            End If
        Catch ex As Exception
            TimReDisp.Enabled = True
        End Try
        StopFlg = False
    End Sub
#End Region

#Region "□ ゲインフィットMAP内カレントセル設定 : CurCellSet(20121030)"
    '''=========================================================================
    ''' <summary>ゲインフィットMAP内カレントセル設定 : CurCellSet</summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' ＯＫで設定完了
    ''' 失敗でＮＧ（カレントセル設定不能エラー）
    ''' </remarks>
    '''=========================================================================
    Private Function CurCellSet(rigidity As Integer, mode As Integer) As Boolean
        ' The result stays False unless both indices are non-negative and the current cell is set
        ' without an exception; any exception is swallowed.
        CurCellSet = False
        Try
            Dim ColumnIndex As Integer = GetMapIndex_Col(rigidity)
            Dim RowIndex As Integer = GetMapIndex_Row(mode)
            ' Uses And, so both lookups are always evaluated; either index below zero leaves the
            ' grid untouched.
            If ColumnIndex >= 0 And RowIndex >= 0 Then
                '+++ 選択状態クリア+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                dgvFitGainMap.ClearSelection()
                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                Dim c As DataGridViewCell
                c = dgvFitGainMap.Rows(RowIndex).Cells(ColumnIndex)
                ' Clearing the selection first keeps only the new current cell highlighted.
                dgvFitGainMap.CurrentCell = c
                CurCellSet = True
            End If
        Catch ex As Exception
        End Try
    End Function

#End Region

#Region "□ 選択Rigidity/Mode描画 : SetRigidityAndMode(20121031)"
    '''=========================================================================
    ''' <summary>選択Rigidity/Mode描画 : SetRigidityAndMode)</summary>
    ''' <remarks></remarks>
    '''=========================================================================
    Private Sub SetRigidityAndMode(ByVal rigidity As Integer, ByVal mode As Integer)
        ' changed is set when either coordinate differs, so calling with the pair already selected
        ' does nothing at all.
        Dim changed As Boolean = False

        '' 前回選択剛性と異なっている場合
        If SelectRigidity <> rigidity Then
            ' 剛性設定
            SelectRigidity = rigidity
            changed = True
        End If
        '' 前回選択状態と異なっている場合
        If SelectMode <> mode Then
            ' 状態設定
            SelectMode = mode
            changed = True
        End If

        If changed = True Then

            ' The return value is ignored: if the pair has no cell, SelectRigidity and SelectMode
            ' still hold the new values while the current cell stays where it was.
            CurCellSet(rigidity, mode)

            Select Case m_StatusStep
                Case StatusStep.Step4 ' ステップ4（選択中解析結果）
                    ' In Step4 the analysis result for the new pair is redisplayed; in other steps
                    ' only the current cell moves.
                    Dim ReadFlag As Boolean = True
                    ReDispFitGain_Step4(ReadFlag)
            End Select
        End If

    End Sub

#End Region

#Region "□ ゲインフィットMAP初期化 : SetFitGainMap_Init(20121031)"
    '''=========================================================================
    ''' <summary>ゲインフィットMAP初期化 : SetFitGainMap_Init</summary>
    ''' <remarks></remarks>
    '''=========================================================================
    Private Sub SetFitGainMap_Init()
        ' Needs a current cell; with none, CurrentCell is Nothing and these assignments throw.
        ' Setting Style to Nothing lets the cell fall back to its column and row styles.
        dgvFitGainMap.CurrentCell.Value = ""
        dgvFitGainMap.CurrentCell.Style = Nothing
    End Sub

#End Region

#Region "□ ゲインフィットMAP未実行設定 : SetFitGainMap_Step1(20121031)"
    '''=========================================================================
    ''' <summary>ゲインフィットMAP未実行設定 : SetFitGainMap_Step1</summary>
    ''' <remarks></remarks>
    '''=========================================================================
    Private Sub SetFitGainMap_Step1()
        ' These styles are shared instances: every column left of the selection gets the same
        ' unavailable style object, and every held cell gets the same suspend style object.
        Dim dstyle_s As New DataGridViewCellStyle()
        dstyle_s.BackColor = m_UnavailableBackColor                                 ' 背景色
        dstyle_s.SelectionBackColor = m_UnavailableBackColor                        ' 背景色（選択時）

        Dim dstyle_suspend As New DataGridViewCellStyle()
        dstyle_suspend.BackColor = m_SuspendBackColor                               ' 背景色
        dstyle_suspend.SelectionBackColor = m_SuspendBackColor                      ' 背景色（選択時）

        ' Example: with the selection at column 2, row 1 in a 5 by 3 grid, columns 0 and 1 become
        ' unavailable. In columns 2 to 4, rows 0 and 2 get the suspend colour and row 1 stays
        ' normal.
        Dim selcolno As Integer = GetMapIndex_Col(SelectRigidity)                   ' 初期選択剛性
        Dim selrowno As Integer = GetMapIndex_Row(SelectMode)                       ' 初期選択モード（選択時）


        For ColumnIndex As Integer = 0 To dgvFitGainMap.ColumnCount - 1
            ' 選択剛性より低い剛性を全て未施行色に設定する
            If ColumnIndex < selcolno Then
                ' The colour comes from the column default, so each cell's value, tool tip and own
                ' style are cleared below to let that default show through.
                dgvFitGainMap.Columns(ColumnIndex).DefaultCellStyle = dstyle_s
                For RowIndex As Integer = 0 To dgvFitGainMap.RowCount - 1
                    dgvFitGainMap.Rows(RowIndex).Cells(ColumnIndex).Value = ""                                          ' 値クリア
                    dgvFitGainMap.Rows(RowIndex).Cells(ColumnIndex).ToolTipText = String.Empty
                    If dgvFitGainMap.Rows(RowIndex).Cells(ColumnIndex).HasStyle Then
                        dgvFitGainMap.Rows(RowIndex).Cells(ColumnIndex).Style = Nothing                                     ' 背景色クリア（通常色）
                    End If
                Next
            Else                 ' 選択剛性以上の剛性を全て保留色に設定する
                ' Columns at or right of the selection lose any column default, so the per-cell
                ' suspend style decides their colour.
                If dgvFitGainMap.Columns(ColumnIndex).HasDefaultCellStyle Then
                    dgvFitGainMap.Columns(ColumnIndex).DefaultCellStyle = Nothing                                       ' 背景色クリア
                End If
                For RowIndex As Integer = 0 To dgvFitGainMap.RowCount - 1
                    ' 選択モード以外の行は保留背景色を設定
                    dgvFitGainMap.Rows(RowIndex).Cells(ColumnIndex).Value = ""                                          ' 値クリア
                    dgvFitGainMap.Rows(RowIndex).Cells(ColumnIndex).ToolTipText = String.Empty
                    ' In these columns only the selected mode row keeps the normal colour.
                    If RowIndex <> selrowno Then
                        dgvFitGainMap.Rows(RowIndex).Cells(ColumnIndex).Style = dstyle_suspend                              ' 保留背景色
                    Else
                        If dgvFitGainMap.Rows(RowIndex).Cells(ColumnIndex).HasStyle Then
                            dgvFitGainMap.Rows(RowIndex).Cells(ColumnIndex).Style = Nothing                                 ' 背景色クリア（通常色）
                        End If
                    End If
                Next
            End If
        Next
    End Sub

#End Region

#Region "□ ゲインフィットMAP実行結果設定 : SetFitGainMap_Step2(20121030)"
    '''=========================================================================
    ''' <summary>ゲインフィットMAP実行結果設定 : SetFitGainMap_Step2(1巡目)（フィットゲイン実行後）</summary>
    ''' <param name="no">時分数（フィットゲイン実行時間)</param>
    ''' <param name="state">状態値</param>
    ''' <remarks></remarks>
    '''=========================================================================
    Private Sub SetFitGainMap_Step2(ByVal no As Integer, ByVal state As FG.Status)
        ' no is the elapsed run time; a negative value means no result, so the current cell is
        ' cleared instead of showing a time.
        If no < 0 Then
            dgvFitGainMap.CurrentCell.Value = ""
            dgvFitGainMap.CurrentCell.Style = Nothing
        Else
            ' Both writes go to the current cell, so the caller must already have placed it on the
            ' target pair.
            dgvFitGainMap.CurrentCell.Style = GetFitGainMapCellStyle(state)
            dgvFitGainMap.CurrentCell.Value = no.ToString()
        End If
    End Sub

#End Region

#Region "□ ゲインフィットMAP結果・状態表示 : SetFitGainMap_Chart(20121121)"

    ''' <summary>
    ''' Reads the latest status from fg_result and paints it into the grid. Status chooses the
    ''' colour and message, Data1 is the time shown in the cell, and Data2 is the rigidity of the
    ''' cell that a DOWN status is painted on. The DOWN branch returns early. Every other status
    ''' writes the current cell, may grey out the columns past the result once, and ends by
    ''' selecting move_pattern's rigidity and mode.
    ''' </summary>
    Private Sub SetFitGainMap_Chart()

        Dim Status As Integer
        Dim Data1 As Integer
        Dim Data2 As Integer
        Dim wi As Integer
        Dim wc As Integer
        Dim wi1 As Integer
        Dim wc1 As Integer
        Dim EndFlg As Boolean
        Dim workingmsg As String = String.Empty

        '' ゲインフィット実行処理クラスから状態取得
        If fg_result.GetStatus(Status, Data1, Data2) = True Then

            ' wc is the last row index, wi the row of the result's mode, wc1 the column of the
            ' rigidity in Data2, and wi1 the column of the result's rigidity.
            wc = dgvFitGainMap.RowCount - 1                                         ' 行数 
            wi = GetMapIndex_Row(fg_result.at_mode)                                 ' ゲインフィットMAP内選択行インデックス
            wc1 = GetMapIndex_Col(Data2)                                            ' ゲインフィットMAP内剛性インデックス
            wi1 = GetMapIndex_Col(fg_result.at_rigidity)                            ' ゲインフィットMAP内剛性インデックス

            '' 再表示パス
            Dim dstyle_suspend As New DataGridViewCellStyle()
            ' Despite its name this style uses the unavailable colour, so columns given it read as
            ' not run and CellEnter refuses to select their cells.
            dstyle_suspend.BackColor = m_UnavailableBackColor                       ' 背景色
            dstyle_suspend.SelectionBackColor = m_UnavailableBackColor              ' 背景色（選択時）

            Select Case Status
                Case CInt(FG.Status.DOWN)
                    EndFlg = False                                                  ' 処理中断の場合
                    ' The column reshaping runs only while Step3EndFlg is still False.
                    If Step3EndFlg = False Then
                        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                        ' モード単位別に保留色を消して未施行の塊を作る
                        For i As Integer = (dgvFitGainMap.ColumnCount - 1) To wi1 Step -1
                            ' Columns from wc1-1 up to the last one become unavailable and are
                            ' emptied. Example: with 10 columns, wi1=3 and wc1=6, columns 9 down
                            ' to 5 are reset, column 4 is emptied, and column 3 is left alone
                            ' because it equals wi1.
                            If i >= (wc1 - 1) Then
                                dgvFitGainMap.Columns(i).DefaultCellStyle = dstyle_suspend
                                ' 行単位
                                For r As Integer = 0 To wc
                                    dgvFitGainMap.Rows(r).Cells(i).Value = ""
                                    dgvFitGainMap.Rows(r).Cells(i).ToolTipText = String.Empty
                                    If dgvFitGainMap.Rows(r).Cells(i).HasStyle Then
                                        dgvFitGainMap.Rows(r).Cells(i).Style = Nothing                                          ' 背景色クリア（通常色）
                                    End If
                                Next
                            Else
                                If dgvFitGainMap.Columns(i).HasDefaultCellStyle Then
                                    ' A column that already has a default style marks the edge of
                                    ' an earlier grey block, so the scan stops there.
                                    Exit For
                                End If
                                If i <> wi1 Then
                                    ' 行単位
                                    For r As Integer = 0 To wc
                                        dgvFitGainMap.Rows(r).Cells(i).Value = ""
                                        dgvFitGainMap.Rows(r).Cells(i).ToolTipText = String.Empty
                                        ' Cells in the suspend colour keep it; other cells with
                                        ' their own style return to normal.
                                        If dgvFitGainMap.Rows(r).Cells(i).InheritedStyle.BackColor <> m_SuspendBackColor Then
                                            '' スキップ列を超える戻りの場合、通常色を設定する
                                            If dgvFitGainMap.Rows(r).Cells(i).HasStyle Then
                                                dgvFitGainMap.Rows(r).Cells(i).Style = Nothing
                                            End If
                                        End If
                                    Next
                                End If

                            End If
                        Next
                        ' Records the column index wc1, not a rigidity value.
                        txtGousei_Maximum = wc1

                        ' Example: with wc1=6 and move_pattern.at_rigidity=5, 6-2=4 is less than
                        ' 5, so the run is ended.
                        If (wc1 - 2) < move_pattern.at_rigidity Then
                            EndFlg = True
                        End If
                    End If

                    ' The stopped cell lies in the result's mode row but in the Data2 column. It
                    ' gets the over colour from GetFitGainMapCellStyle, which also makes CellEnter
                    ' skip it.
                    dgvFitGainMap.Rows(wi).Cells(wc1).Style = GetFitGainMapCellStyle(Status)
                    dgvFitGainMap.Rows(wi).Cells(wc1).Value = ""
                    dgvFitGainMap.Rows(wi).Cells(wc1).ToolTipText = rm.GetString("FrmFitGain_dgvFitGainMap_DOWN")
                    ' ステータスDOWNは全ての場合について当該状態を表示

                    SetRigidityAndMode(fg_result.at_rigidity, fg_result.at_mode)

                    ' On end, RgUnderFlg is raised, the fit-gain button is released with Tag and
                    ' Checked both False, and a message box shows that blocks until it is
                    ' dismissed; the DOWN branch then leaves the method.
                    If EndFlg Then
                        RgUnderFlg = True
                        CmdFitGain.Tag = False
                        CmdFitGain.Checked = False
                        MsgBox(rm.GetString("FrmFitGain_CmdFitGain_Reset_Msg"))


                    End If

                    ' Step3終了処理
                    Exit Sub
                ' UNDONE, DOING, ERRORSTOP and GAIN_RESONANCE_NORMAL leave workingmsg empty, so
                ' the cell gets no tool tip text.
                Case CInt(FG.Status.UNDONE)
                Case CInt(FG.Status.COMPLETE)
                    workingmsg = rm.GetString("FrmFitGain_Working_Ready")
                Case CInt(FG.Status.DOING)
                Case CInt(FG.Status.ERRORSTOP)
                Case CInt(FG.Status.OVER)
                    ' The first three entries of fg_choice get rank texts R0 to R2, which
                    ' CellPainting draws as images; the fourth has its rank cleared and the loop
                    ' stops. Example: with five entries, 0 to 2 are ranked, 3 is cleared and 4 is
                    ' untouched.
                    For i As Integer = 0 To fg_choice.Count - 1
                        If i < 3 Then
                            dgvFitGainMap.Rows(GetMapIndex_Row(fg_choice(i).Mode)).Cells(GetMapIndex_Col(fg_choice(i).Rigidity)).ErrorText = "R" + i.ToString
                        ElseIf i = 3 Then
                            dgvFitGainMap.Rows(GetMapIndex_Row(fg_choice(i).Mode)).Cells(GetMapIndex_Col(fg_choice(i).Rigidity)).ErrorText = Nothing
                        Else
                            Exit For
                        End If
                    Next

                Case CInt(FG.Status.UPGAIN_THRESHOLD_ERROR)
                    '' ２段階目の調整でエラーになった場合も保留色で残るため、MAP表示上無視して次の剛性/モードへ
                Case CInt(FG.Status.GAIN_RESONANCE_NORMAL)
                Case Else
                    ' Any other status takes its message from the Glb0.GLB_FitGainStep2 entry
                    ' indexed by Status.
                    workingmsg = Glb0.GLB_FitGainStep2(Status).Status
            End Select

            ' A negative time clears the current cell wherever it is, without moving it first.
            If Data1 < 0 Then
                dgvFitGainMap.CurrentCell.Value = ""
                dgvFitGainMap.CurrentCell.Style = Nothing
            Else
                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                ' パターンとランク数値の表示
                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                ' 剛性モード別のタイムを表示
                ' 未実行が残っていたら、ワーキングメッセージをして次へ
                If CurCellSet(fg_result.at_rigidity, fg_result.at_mode) = True Then
                    ' Reached only after the current cell has moved to the result's rigidity and
                    ' mode; if that move fails, nothing is written and working is not called.
                    dgvFitGainMap.CurrentCell.Style = GetFitGainMapCellStyle(Status)
                    dgvFitGainMap.CurrentCell.Value = Data1.ToString
                    dgvFitGainMap.CurrentCell.ToolTipText = workingmsg
                    If workingmsg <> "" Then
                        workingmsg = workingmsg + " (" + rm.GetString("FrmFitGain_Chart1_AxisX_Title") + "=" + fg_result.at_rigidity.ToString + "," + rm.GetString("FrmFitGain_Chart2_AxisX_Title") + "=" + fg_result.at_mode.ToString + ")"
                    End If
                    ' Unlike SetFitGainMap_Select, working is called here even with an empty
                    ' message.
                    Dim flg As Boolean = False
                    working(workingmsg, flg)
                End If
            End If

            '' 剛性一覧にない行である場合に保留条件にする
            If SelectMode <> move_pattern.at_mode Then
                ' This block runs when SelectMode differs from move_pattern.at_mode. The greying
                ' inside runs only once, because Step3EndFlg is then set.
                If Not Step3EndFlg Then
                    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                    ' モード単位別に保留色を消して未施行の塊を作る
                    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                    ' 行単位
                    If wi1 = wc1 Then
                        wc1 = wc1 + 1
                    End If
                    For i As Integer = (dgvFitGainMap.ColumnCount - 1) To wc1 Step -1
                        ' Only columns without a default style are greyed; in them,
                        ' suspend-coloured cells lose their own style so the grey column default
                        ' shows through.
                        If Not (dgvFitGainMap.Columns(i).HasDefaultCellStyle) Then   ' スキップ列（白塗り部分）に色がない場合
                            dgvFitGainMap.Columns(i).DefaultCellStyle = dstyle_suspend
                            For r As Integer = 0 To wc
                                If dgvFitGainMap.Rows(r).Cells(i).InheritedStyle.BackColor = m_SuspendBackColor Then
                                    '' スキップ列を超える戻りの場合、通常色を設定する
                                    dgvFitGainMap.Rows(r).Cells(i).Style = Nothing : End If
                            Next
                        End If
                    Next
                    Step3EndFlg = True
                End If

                ' While the fit-gain button is checked, suspend-coloured cells in the result's
                ' column return to normal.
                If CmdFitGain.Checked Then
                    For r As Integer = 0 To wc
                        If dgvFitGainMap.Rows(r).Cells(wi1).InheritedStyle.BackColor = m_SuspendBackColor Then
                            '' スキップ列を超える戻りの場合、通常色を設定する
                            dgvFitGainMap.Rows(r).Cells(wi1).Style = Nothing : End If
                    Next
                End If

            End If

            ' The selection then follows move_pattern, which moves the current cell and, in Step4,
            ' refreshes the displayed result.
            SetRigidityAndMode(move_pattern.at_rigidity, move_pattern.at_mode)                                 ' 剛性情報
        End If

    End Sub

#End Region

#Region "□ ゲインフィットMAP結果・状態表示 : SetFitGainMap_Select(20121121)"

    ''' <summary>
    ''' Shows the stored result for the pair that is currently selected, rather than the latest run;
    ''' a DOWN status leaves the grid untouched.
    ''' </summary>
    Private Sub SetFitGainMap_Select()

        Dim Status As Integer
        Dim Data1 As Integer
        Dim workingmsg As String = String.Empty

        '' ゲインフィット実行処理クラスから状態取得（引数：剛性/パターン）
        If fg_result.GetStatus_Specify(Status, Data1, SelectRigidity, SelectMode) = True Then

            If Status = CInt(FG.Status.DOWN) Then
                Exit Sub
            End If

            ''   状態判定

            Select Case Status
                ' OVER and UPGAIN_THRESHOLD_ERROR leave workingmsg empty; every other status
                ' except COMPLETE takes its text from Glb0.GLB_FitGainStep2.
                Case CInt(FG.Status.COMPLETE)
                    workingmsg = rm.GetString("FrmFitGain_Working_Ready")
                Case CInt(FG.Status.OVER)
                Case CInt(FG.Status.UPGAIN_THRESHOLD_ERROR)
                    '' ２段階目の調整でエラーになった場合も保留色で残るため、MAP表示上無視して次の剛性/モードへ
                Case Else
                    workingmsg = Glb0.GLB_FitGainStep2(Status).Status
            End Select

            If Data1 < 0 Then
                dgvFitGainMap.CurrentCell.Value = ""
                dgvFitGainMap.CurrentCell.Style = Nothing
            Else
                If CurCellSet(SelectRigidity, SelectMode) = True Then

                    ' Cells in the unavailable colour keep their look, but the message below is
                    ' still sent for them.
                    If dgvFitGainMap.CurrentCell.InheritedStyle.BackColor <> m_UnavailableBackColor Then
                        dgvFitGainMap.CurrentCell.Style = GetFitGainMapCellStyle(Status)
                        dgvFitGainMap.CurrentCell.Value = Data1.ToString
                        dgvFitGainMap.CurrentCell.ToolTipText = workingmsg

                    End If
                    ' Here working is called only with a non-empty message.
                    If workingmsg <> "" Then
                        workingmsg = workingmsg + " (" + rm.GetString("FrmFitGain_Chart1_AxisX_Title") + "=" + SelectRigidity.ToString + "," + rm.GetString("FrmFitGain_Chart2_AxisX_Title") + "=" + SelectMode.ToString + ")"
                        Dim flg As Boolean = False
                        working(workingmsg, flg)
                    End If
                End If
            End If

        End If

    End Sub

#End Region

#Region "□ ゲインフィットMAP背景色情報取得 : GetFitGainMapCellStyle(20121031)"
    '''=========================================================================
    ''' <summary>ゲインフィットMAP背景色情報取得 : GetFitGainMapCellStyle</summary>
    ''' <param name="state">状態値</param>
    ''' <returns>背景色情報</returns>
    ''' <remarks></remarks>
    '''=========================================================================
    Private Function GetFitGainMapCellStyle(ByRef state As FG.Status) As DataGridViewCellStyle
        ' cellForeColor stays Color.Empty unless set below, and an Empty colour lets the cell
        ' inherit its colour from its column and row.
        Dim cellColor As Color
        Dim cellForeColor As Color = Nothing

        Try
            ' If this lookup throws, the Catch leaves the back colour Empty.
            cellColor = Glb0.GLB_FitGainStep2(state).Color
            ' A running cell gets no back colour of its own, and an error cell gets the selection
            ' colour as its text colour.
            If cellColor = m_DoingBackColor Then
                cellColor = Color.Empty                                     ' 実行中の場合、色をクリア
            ElseIf cellColor = m_ErrorBackColor Then
                cellForeColor = m_SelectionDataColor                        ' エラーの場合は、選択用の色にする
            End If
        Catch ex As Exception
            cellColor = Color.Empty                                         ' 実行中及びエラー場合、色をクリア
        End Try

        ' These overrides run after the lookup: DOING always gets the selection colour as text,
        ' and DOWN always gets the over back colour, which CellEnter uses to refuse selection.
        If state = FG.Status.DOING Then
            cellForeColor = m_SelectionDataColor                            ' 実行中の場合は、選択用の色にする
        ElseIf state = FG.Status.DOWN Then
            cellColor = m_OverBackColor                          ' 中断の場合、色を背景色にする
        End If

        ' Selection colours copy the normal ones, so a selected cell still shows its state.
        GetFitGainMapCellStyle = New DataGridViewCellStyle()
        GetFitGainMapCellStyle.ForeColor = cellForeColor
        GetFitGainMapCellStyle.SelectionForeColor = cellForeColor
        GetFitGainMapCellStyle.BackColor = cellColor
        GetFitGainMapCellStyle.SelectionBackColor = cellColor
    End Function

#End Region

#Region "□ ゲインフィットMAP剛性ランク全消去 : ClrFitGainMapRank(20121120)"
    '''=========================================================================
    ''' <summary>ゲインフィットMAP剛性ランク全消去 : ClrFitGainMapRank</summary>
    ''' <remarks></remarks>
    '''=========================================================================
    Private Sub ClrFitGainMapRank()
        ' Clearing every ErrorText removes all rank marks, so CellPainting draws no rank images
        ' until SetFitGainMap_Chart sets them again.
        For c As Integer = 0 To dgvFitGainMap.ColumnCount - 1
            For r As Integer = 0 To dgvFitGainMap.RowCount - 1
                dgvFitGainMap.Rows(r).Cells(c).ErrorText = Nothing
            Next
        Next
    End Sub

#End Region

#Region "□ 軸範囲チェック : AxisXAreaChk(20121011)"
    '''=========================================================================
    ''' <summary>軸範囲チェック : AxisXAreaChk</summary>
    ''' <returns>True:範囲内, False:範囲外</returns>
    ''' <remarks></remarks>
    '''=========================================================================
    Private Function AxisXAreaCheck(ByVal kind As String, ByVal val As Integer) As Boolean
        ' Returns True when val lies between the smallest and largest X of series m_Range, bounds
        ' included. RS picks rg_chart and MS picks md_chart. Any other kind leaves the Try and
        ' returns the default False, and so does any exception.
        Try
            Dim ch As Chart
            If kind = "RS" Then
                ch = rg_chart                                                                   ' 剛性別処理済み剛性
            ElseIf kind = "MS" Then
                ch = md_chart                                                                   ' モード別処理済み剛性
            Else
                Exit Try
            End If
            ' X values are rounded by CInt. Example: points at X 4 to 20 give Min 4 and Max 20, so
            ' val 20 gives True and 21 gives False.
            Dim Min As Integer = CInt(ch.Series(m_Range).Points.FindMinByValue("X").XValue)        ' 開始剛性
            Dim Max As Integer = CInt(ch.Series(m_Range).Points.FindMaxByValue("X").XValue)        ' 終了剛性
            If val >= Min And val <= Max Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

#End Region

#Region "□ ゲインフィット剛性周波数グラフ軸範囲の最大最小の制御(Zoom解除のme.Refresh(運転中以外))"

    Private Sub rg_chart_AxisViewChanging(ByVal sender As Object, ByVal e As System.Windows.Forms.DataVisualization.Charting.ViewEventArgs) Handles rg_chart.AxisViewChanging
        '   Zoomしない場合
        '「AxisX.ScaleView.IsZoomed」
        '   ※ ScaleView のズームによって、軸の最大値、最小値が変更されるのは、仕様…。

        '   Zoom解除した場合    
        '   ScaleView.ZoomReset()　メソッドが呼ばれている。
        '   この時点では、まだ軸の最大値、最小値は変更されていない。
        '   目盛情報はChartクラスから取得できるので、初期化して表示する。
        If e.Axis.AxisName = AxisName.X Then                                                        ' X軸の場合
            ' Only an X-axis change that leaves the view unzoomed resets the tick spacing; zoomed
            ' views keep their own interval.
            If Not e.ChartArea.AxisX.ScaleView.IsZoomed Then                                        ' Zoom解除の場合
                ' After the zoom is cleared, the X axis goes back to its default tick interval.
                e.ChartArea.AxisX.Interval = 2.0
            End If
        End If
    End Sub


#End Region

#Region "□ 剛性モードMAP右クリックメニュー(RgUpperFlg ＝ False時)"

    Private Sub CmsRgChart_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CmsRgChart.Opening

        ' Uses Or, so both axes are checked; the reset items are enabled only when either axis is
        ' zoomed.
        If rg_chart.ChartAreas(0).AxisX.ScaleView.IsZoomed Or rg_chart.ChartAreas(0).AxisY.ScaleView.IsZoomed Then
            '↓ズームしていれば（どこか選択されている）
            CmnRgUnZoom.Enabled = True
            CmnRgUnAllZoom.Enabled = True
        Else
            '↓ズームでなければ(表示の初期状態)
            CmnRgUnZoom.Enabled = False
            CmnRgUnAllZoom.Enabled = False
        End If
    End Sub

#End Region

#Region "□ 第2次剛性モードMAP右クリックメニュー(RgUpperFlg=True時)"

    Private Sub CmsMdChart_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CmsMdChart.Opening

        ' Same rule as the rigidity chart menu, applied to md_chart.
        If md_chart.ChartAreas(0).AxisX.ScaleView.IsZoomed Or md_chart.ChartAreas(0).AxisY.ScaleView.IsZoomed Then
            '↓ズームしていれば（どこか選択されている）
            CmnMdUnZoom.Enabled = True
            CmnMdUnAllZoom.Enabled = True
        Else
            '↓ズームでなければ(表示の初期状態)
            CmnMdUnZoom.Enabled = False
            CmnMdUnAllZoom.Enabled = False
        End If
    End Sub

#End Region

#Region "□ 剛性モードMAP右クリックメニュー(項目「現在の表示状態から開く」選択イベント)"
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '   機 能： 現在の表示状態から開く
    '   引 数：
    '   戻り値：
    '   備 考：
    '+---------------------------------------------------------------------
    Private Sub CmnRgUnZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmnRgUnZoom.Click
        ' ズーム解除
        rg_chart.ChartAreas(0).AxisX.ScaleView.ZoomReset()
        ' ZoomReset with no argument undoes one zoom step, so after nested zooms the X axis may
        ' still be zoomed; the interval returns to 2.0 only once X is fully unzoomed.
        rg_chart.ChartAreas(0).AxisY.ScaleView.ZoomReset()
        ' Zoom 解除された場合
        If rg_chart.ChartAreas(0).AxisX.ScaleView.IsZoomed = False Then
            rg_chart.ChartAreas(0).AxisX.Interval = 2.0
        End If
    End Sub

#End Region

#Region "□ 第2次剛性モードMAP右クリックメニュー(項目「現在の表示状態から開く」選択イベント)"
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '   機 能： 現在の表示状態から開く
    '   引 数：
    '   戻り値：
    '   備 考：
    '+---------------------------------------------------------------------
    Private Sub CmnMdUnZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmnMdUnZoom.Click
        ' ズーム解除
        md_chart.ChartAreas(0).AxisX.ScaleView.ZoomReset()
        ' Undoes one zoom step on each axis of md_chart.
        md_chart.ChartAreas(0).AxisY.ScaleView.ZoomReset()
    End Sub

#End Region

#Region "□ 剛性モードMAP右クリックメニュー(項目「既定値に戻す」選択イベント)"
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '   機 能： 既定値に戻す
    '   引 数：
    '   戻り値：
    '   備 考：
    '+---------------------------------------------------------------------
    Private Sub CmnRgUnAllZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmnRgUnAllZoom.Click
        ' 全てのズームを解除し、既定値に戻す
        AllZoomReset(rg_chart)
        ' After all zooms are removed, the rigidity chart's X tick interval is set back to 2.0.
        rg_chart.ChartAreas(0).AxisX.Interval = 2.0
    End Sub

#End Region

#Region "□ 第2次剛性モードMAP右クリックメニュー(項目「既定値に戻す」選択イベント)"
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '   機 能： 既定値に戻す
    '   引 数：
    '   戻り値：
    '   備 考：
    '+---------------------------------------------------------------------
    Private Sub CmnMdUnAllZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmnMdUnAllZoom.Click
        ' 全てのズームを解除し、既定値に戻す
        AllZoomReset(md_chart)
    End Sub

#End Region

#Region "   クラスチャートの全てのズームを解除し、既定値に戻すサブルーチン"
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '   機 能：  クラスチャートの全てのズームを解除し、既定値に戻す
    '   引 数：
    '   戻り値：
    '   備 考：
    '+-------------------------------------------------------------------------------
    Private Sub AllZoomReset(ByRef targetChart As Chart)
        ' 全てのズームを解除し、既定値に戻す（通常通りの処理）
        targetChart.ChartAreas(0).AxisX.ScaleView.ZoomReset(0)
        ' ZoomReset(0) removes the whole zoom history, so both axes return to the full view.
        targetChart.ChartAreas(0).AxisY.ScaleView.ZoomReset(0)
    End Sub


#End Region

#Region "□ ゲインフィットMAP剛性モードMAP選択時制御"
    Private Sub rg_chart_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles rg_chart.MouseDown
        ' Choosing a point is allowed only in Step3, while Step3ExeFlg is False and after
        ' Step3EndFlg is set.
        If m_StatusStep <> StatusStep.Step3 OrElse Step3ExeFlg OrElse Not Step3EndFlg Then Exit Sub

        ' PointIndex is negative when the hit is not on a point; clicking the point that is
        ' already selected is ignored.
        Dim result As HitTestResult = rg_chart.HitTest(e.X, e.Y)            ' マウス位置のオブジェクト取得
        Dim PointIndex As Integer = result.PointIndex
        If PointIndex < 0 Or PointIndex = sel_rg_index Then Exit Sub        ' データポイント以外、もしくは選択中の個所をマウスダウンされた場合は処理なし
        ' OrElse stops before Series is read when the element is not a data point.
        If result.ChartElementType <> ChartElementType.DataPoint OrElse result.Series.Name <> m_Range Then Exit Sub ' データポイント以外、もしくは選択中の個所をマウスダウンされた場合は処理なし
        ' Layout is suspended while the point colour and selection change, and resumed at the end.
        Me.SuspendLayout()
        ' Setting the previous point's colour to Nothing returns it to the series colour.
        If sel_rg_index >= 0 Then
            ' 既に選択済みのポイントが存在した場合、色をもとに戻し
            rg_chart.Series(m_Range).Points(sel_rg_index).Color = Nothing
        End If

        sel_rg_index = PointIndex                                           ' 選択ポイント記憶
        Dim indexsave As Integer = Me.SelectRigidity                        ' 現在の剛性記憶		
        ' The clicked point's X value is the rigidity, converted to Integer for the call; the mode
        ' is kept.
        SetRigidityAndMode(rg_chart.Series(m_Range).Points(sel_rg_index).XValue, SelectMode)
        ' If the newly current cell is empty, that rigidity has not been run, so the previous
        ' rigidity is restored; sel_rg_index keeps the clicked point either way.
        If dgvFitGainMap.CurrentCell.Value = "" Then
            SetRigidityAndMode(indexsave, SelectMode)                       ' 未実行だった場合は戻す
        End If
        Me.ResumeLayout()
    End Sub
    Private Sub md_chart_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles md_chart.MouseDown
        ' Same rules as the rigidity chart, but here the clicked X value is the mode and the
        ' rigidity is kept.
        If m_StatusStep <> StatusStep.Step3 OrElse Step3ExeFlg OrElse Not Step3EndFlg Then Exit Sub

        Dim result As HitTestResult = md_chart.HitTest(e.X, e.Y)             ' マウス位置のオブジェクト取得
        Dim PointIndex As Integer = result.PointIndex
        If PointIndex < 0 Or PointIndex = sel_md_index Then Exit Sub         ' データポイント以外、もしくは選択中の個所をマウスダウンされた場合は処理なし
        If result.ChartElementType <> ChartElementType.DataPoint OrElse result.Series.Name <> m_Range Then Exit Sub ' データポイント以外、もしくは選択中の個所をマウスダウンされた場合は処理なし
        Me.SuspendLayout()
        If sel_md_index >= 0 Then
            ' 既に選択済みのポイントが存在した場合、色をもとに戻し
            md_chart.Series(m_Range).Points(sel_md_index).Color = Nothing
        End If
        sel_md_index = PointIndex
        Dim indexsave As Integer = Me.SelectMode                    ' 現在のモード記憶
        ' If this mode's cell is empty, the previous mode is restored, while sel_md_index keeps
        ' the clicked point.
        SetRigidityAndMode(SelectRigidity, md_chart.Series(m_Range).Points(sel_md_index).XValue)
        If dgvFitGainMap.CurrentCell.Value = "" Then
            SetRigidityAndMode(SelectRigidity, indexsave)             ' 未実行だった場合は戻す
        End If
        Me.ResumeLayout()
    End Sub

#End Region

#End Region
End Class
End Namespace
