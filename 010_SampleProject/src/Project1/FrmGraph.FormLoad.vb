Option Strict Off
Option Explicit On

Namespace Project1
Partial Friend Class FrmGraph

    '画面の初期化（スクロールバー配列、サンプリング設定、おまかせボタン、既定の測定項目）
    Private Sub FrmGraph_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The two designer scroll bars of each kind go into indexed arrays, so one Scroll handler
        ' and one ValueChanged handler serve both members of a pair.
        HScr(0) = _HScr_0
        HScr(1) = _HScr_1
        VScr(0) = _VScr_0
        VScr(1) = _VScr_1
        For idx As Integer = 0 To 1
            AddHandler HScr(idx).Scroll, AddressOf HScr_Scroll
            AddHandler HScr(idx).ValueChanged, AddressOf HScr_Change
            AddHandler VScr(idx).Scroll, AddressOf VScr_Scroll
            AddHandler VScr(idx).ValueChanged, AddressOf VScr_Change
        Next

        OmakaseButton = {OmakaseButton0, OmakaseButton1, OmakaseButton2, OmakaseButton3}
        ' Each WGD_MultX entry takes the factor at its own index, so step 3 gives 5x. If WGD_MultX
        ' has more than seven entries, mag(idx) throws.
        Dim mag() As Short = {1, 2, 4, 5, 8, 10, 20}     'X軸の拡大倍率（HScr(1) の段階 0..6、最大 20 倍）
        For idx As Integer = 0 To UBound(WGD_MultX)
            WGD_MultX(idx).MagnificationNo = CShort(idx)
            WGD_MultX(idx).Magnification = mag(idx)
        Next
        ' VScrValue is indexed by the same loop, so it must be at least as long as SldYOff.
        For idx As Integer = 0 To SldYOff.Length - 1     '信号番号ごとのＹ表示補正
            SldYOff(idx) = New Cls_SldYOff
            VScrValue(idx) = New Cls_VScrValue
        Next
        ' On a reopened form MesReq is already allocated, so the earlier measurement conditions
        ' and waveform arrays are kept rather than reset.
        If GLB_WaveMC.MesReq Is Nothing Then      '初回: 測定条件の配列を確保
            GLB_WaveMC.Initialize()
            For idx As Integer = 0 To 9
                GLB_WaveMCRef(idx).Initialize()
                ' The second dimension of WGDATRef is the channel, and the first dimension is the
                ' reference slot (0 to 9).
                For ch As Integer = 0 To UBound(WGDATRef, 2)
                    WGD_Init(WGDATRef(idx, ch))
                Next
            Next
            For ch As Integer = 0 To UBound(WGDAT)
                WGD_Init(WGDAT(ch))
            Next
        End If
        ' AddGridColumns returns early on a grid that already has columns, so running this load
        ' again does not duplicate them.
        AddGridColumns(Trg_Setting, "Item", "Setting")
        AddGridColumns(Sub_Setting, "SubCondition", "triggerObject", "Setting", "Value", "Unit", "Slope", "Delay", "ms")
        AddGridColumns(Result_Dsp, "Item", "Unit", "Cursor1", "Cursor2", "Cursor12", "Value", "Min", "Max", "Time")
        AddGridColumns(Style_Setting, "Item", "Display", "Setting", "Value")
        InitNumericUpDown()
        GetSamplingSettings()
        For idx As Integer = 0 To UBound(OmakaseButton)     'ボタンのファイル名（LoadOmakaseButton が Text から取る）
            OmakaseButton(idx).Text = m_OmakaseCondFile(idx)
        Next
        LoadOmakaseButton(0)        'BUTTON_SETTING_0
        SetDefaultMesItem()
        ' AndAlso means LoadOmakaseFile runs only when the file exists. A failed load falls
        ' through to the defaults, just like a missing file.
        If IO.File.Exists(m_UserCondFile) AndAlso LoadOmakaseFile(m_UserCondFile) Then    '前回終了時の条件
            BanNouHanEi("cond", m_UserCondFile)
        Else
            UpdZyouKen("cond")                      '既定の条件（GetSamplingSettings の値）を表示
        End If
        ' The three bitmaps take the picture box size at load time.
        Picture1Bitmap = New Bitmap(Picture1.Width, Picture1.Height)      '描画バッファ（TimReSize で作り直す）
        Picture1Bitmap_back = New Bitmap(Picture1.Width, Picture1.Height)
        Picture1Bitmap_boxback = New Bitmap(Picture1.Width, Picture1.Height)
        ' Only the resize timer is started, so the first redraw waits until TimReSize has laid out
        ' the form.
        FrmGraphActive = True
        TimReDraw.Enabled = False                 '描画は TimReSize の配置の後
        TimReSize.Enabled = True
    End Sub

    'グリッドの列（名前は列を名前で引く箇所のリソース文字列、列番号は各表示処理のセル番号）
    Private Sub AddGridColumns(ByVal grid As DataGridView, ByVal ParamArray keys() As String)
        ' Column indexes follow the order of the keys, so the callers' cell numbers depend on that
        ' argument order.
        If grid.ColumnCount > 0 Then Exit Sub
        grid.ColumnCount = keys.Length
        For i As Integer = 0 To keys.Length - 1
            grid.Columns(i).Name = rm.GetString("FrmGraphSelect_FrmGraph_" & keys(i)).ToString
            grid.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
    End Sub

    'ドラッグした枠で X 方向を拡大（右下へ）／縮小（左上へ）
    Private Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseUp
        ' MouseButtons.Left is &H100000 and Right is &H200000, so integer division gives 1 and 2.
        ' Other buttons match no case and are ignored.
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        Select Case Button
            Case 1    'left
                ' Values 0 to 2 end a cursor drag. Any other CurIndex means a zoom box was being
                ' dragged.
                Select Case CurIndex
                    Case 0, 1, 2
                        'カーソル移動の終了
                    Case Else
                        WGD.WGD_DrawBox(Picture1Bitmap, Picture1Bitmap_back, Picture1Bitmap_boxback, False, False, False, False)
                        Picture1.Invalidate()
                        ' The box is cleared even when zoom is disabled, so no rubber band is left
                        ' on screen.
                        If HScr(1).Enabled = False Then Exit Sub
                        ' Only a drag where both axes move the same way zooms. The width is
                        ' signed: a drag from (100,50) to (300,120) passes 200, and the reverse
                        ' drag passes -200.
                        If (CurMouseDownX < X And CurMouseDownY < Y) Or (CurMouseDownX > X And CurMouseDownY > Y) Then
                            XrangeUPDOWN(X - CurMouseDownX)
                        End If
                End Select
            Case 2    'right
                ' Right release ends mode 10 and puts back the default cursor.
                If CurIndex = 10 Then
                    Picture1.Cursor = GetPicture1DefaultCursor()
                    CurIndex = -1
                End If
        End Select
    End Sub

    '参照波形へ転送する前に、現在のスライダ位置（Y オフセット）とレンジ（Y スケール）を WGDAT に反映する
    Private Sub SaveRange()
        GetYOff()
        SetScaleY()
    End Sub

    '測定項目グリッド：選択中の表示対象の測定項目を並べ直す（列 0 は FrmGraph.TriggerAndMeasureSettings の working が書式を変える）
    Private Sub DispGrid()
        Dim i As Integer
        Dim cnt As Integer = 0

        ' Disabling the grid during the rebuild keeps selection events away from the half-filled
        ' rows.
        With Measuring_Select
            .ClearSelection()
            .Enabled = False
            .RowCount = 0
            If .ColumnCount = 0 Then
                .ColumnCount = 1
                .Columns.Item(0).Name = rm.GetString("FrmGraphSelect_FrmGraphSelect_SokuteiKoumoku").ToString '測定項目
                .Columns.Item(0).SortMode = DataGridViewColumnSortMode.NotSortable
            End If
            ' There are two passes: the first counts the visible, selected items so RowCount can
            ' be set before any row is written. For example, three matches give rows 0 to 2 in
            ' array order.
            For i = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                If GLB_GrpMsrItm(i).Visible And GLB_GrpMsrItm(i).Selected Then cnt += 1
            Next
            .RowCount = cnt
            cnt = 0
            For i = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                If GLB_GrpMsrItm(i).Visible And GLB_GrpMsrItm(i).Selected Then
                    .Rows(cnt).Cells(0).Value = GLB_GrpMsrItm(i).ShortName
                    cnt += 1
                End If
            Next
            .Enabled = True
        End With
    End Sub

End Class
End Namespace
