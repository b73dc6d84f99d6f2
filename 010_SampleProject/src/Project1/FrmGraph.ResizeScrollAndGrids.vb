' Lays out and maintains the graph form and its setting grids. Connect and disconnect handlers
' switch the conversion mode and menus. A timer-driven resize pass recomputes every control's size
' from the client area and recreates the drawing bitmaps. The scroll bars feed offset and
' magnification into the shared Glb2.GGD and WGD data. The grid handlers edit trigger rows in
' Sub_Setting and line style, colour and visibility in Style_Setting. Nearly every change ends in
' ResrveDrawGraph(False, False), so the graph is redrawn from the shared state these methods
' update.
Option Strict Off
Option Explicit On
Imports DataGridViewNumericUpDownElements

Namespace Project1
Partial Friend Class FrmGraph
	Inherits System.Windows.Forms.Form

    '// 通信接続後の処理
    Public Sub ConnectResume()
        Dim fStart As Boolean
        Dim fStop As Boolean

        '// 変換モードの設定
        If PVT_CngVerType.Type <> CngVerType.NoDefine Then
            '// 表示セットアップ更新
            MSD_RecvOneParaAtr(GLB_CngMsrItmPara.Assort, GLB_CngMsrItmPara.No)

            ' PMT_ChkAtr is asked about attribute value 128 on the conversion item only after
            ' MSD_RecvOneParaAtr has re-read that item's attributes, so the choice between Convert
            ' and NoConvert reflects the newly connected device.
            If PMT_ChkAtr(GLB_CngMsrItmPara.Assort, GLB_CngMsrItmPara.No, 128) Then
                PVT_CngVerType.Type = CngVerType.Convert
            Else
                PVT_CngVerType.Type = CngVerType.NoConvert
            End If
        End If

        ' Data is only re-fetched when the measurement menu is disabled; working(False, False) is
        ' the same call the measuring-item dialog uses to reload and redraw.
        If Mesure.Enabled = False Then
            fStart = False
            fStop = False
            working(fStart, fStop)
        End If

    End Sub

    '// 通信断後の処理
    Public Sub ConnectEnd()

        ' A mode that was never defined stays NoDefine, so ConnectResume will keep skipping the
        ' attribute check for it.
        If PVT_CngVerType.Type <> CngVerType.NoDefine Then
            PVT_CngVerType.Type = CngVerType.Offline
        End If

        MnuSokuTei.Enabled = False
        Mesure.Enabled = False
        '// マルチメータ追加
        MnuSokuTei.Enabled = False
        Off.Enabled = False
        TrigerSet.Enabled = False
        TrigerGet.Enabled = False
        MesureGet.Enabled = False

    End Sub

    Private Sub MnuScreen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuScreen.Click

        TimScrCap.Enabled = True

    End Sub

    Private Sub FrmGraph_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' The layout work is deferred to TimReSize, so a burst of Resize events while dragging
        ' collapses into timer ticks instead of a full relayout per event; nothing happens before
        ' FrmGraphActive is set.
        If (FrmGraphActive = True) Then TimReSize.Enabled = True

    End Sub

    Private Sub TimReSize_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimReSize.Tick

        ' wVal and hVal are the usable width and height of the area above the page-information
        ' strip, after clamping.
        Dim wVal As Double
        Dim hVal As Double
        Dim PageInfBody As Double
        Dim iCount As Integer

        '// 念の為

        TimReSize.Enabled = False

        '// ページ情報部高さ

        If TsPageDisp = False Then
            ' The page-information strip is 22 high when collapsed and 217 when shown, and that
            ' height is taken out of the graph area below.
            TSPage.Height = 22
        Else
            TSPage.Height = 217
        End If

        '// 本体ウインドウの基本寸法

        hVal = Me.ClientRectangle.Height - TSPage.Height
        wVal = Me.ClientRectangle.Width
        ' Below 400 by 266 the layout is computed as if the client area were that size, so the
        ' arithmetic below does not give controls smaller or negative sizes; the form then simply
        ' clips.
        If wVal < 400 Then
            '// 400以下の時は暫定的な判断
            wVal = 400
        End If
        If hVal < 266 Then
            '// 266以下の時は暫定的な判断
            hVal = 266
        End If

        '// 水平スクロールバーの位置合せ

        HScr(0).Top = (hVal - HScr(0).Height) - 3
        HScr(1).Top = (hVal - HScr(0).Height) - 3

        '// タイトル

        LblIChi.Top = HScr(0).Top + 7
        LblBaiRitu.Top = HScr(0).Top + 7

        '// グラフウインドウの寸法と位置合せ

        Picture1.Width = wVal - Picture1.Left - 7
        ' The graph fills from its top down to the scroll bars, which sit 3 above hVal. HScr(0)
        ' then takes the left half next to LblIChi, and HScr(1) the right half starting at
        ' LblBaiRitu, which is placed at Picture1's midpoint.
        Picture1.Height = HScr(0).Top - Picture1.Top
        TSPage.Width = wVal - TSPage.Left - 7
        HScr(0).Width = Picture1.Width / 2 - LblIChi.Width - 7
        HScr(1).Width = Picture1.Width / 2 - LblBaiRitu.Width - 7
        LblBaiRitu.Left = Picture1.Left + Picture1.Width / 2
        HScr(1).Left = LblBaiRitu.Left + LblBaiRitu.Width
        VScr(0).Top = Picture1.Top + LblIChi.Height
        VScr(1).Top = Picture1.Top + LblBaiRitu.Height
        VScr(0).Height = Picture1.Height - LblIChi.Height
        VScr(1).Height = Picture1.Height - LblBaiRitu.Height
        ' The three off-screen bitmaps must match Picture1's new size, so they are disposed and
        ' recreated only after Picture1 has been resized; drawing code that blits them assumes the
        ' same dimensions.
        Picture1Bitmap.Dispose()
        Picture1Bitmap = New Bitmap(Picture1.Width, Picture1.Height)
        Picture1Bitmap_back.Dispose()
        Picture1Bitmap_back = New Bitmap(Picture1.Width, Picture1.Height)
        Picture1Bitmap_boxback.Dispose()
        Picture1Bitmap_boxback = New Bitmap(Picture1.Width, Picture1.Height)

        '// ページ情報部の寸法と位置

        PageInfBody = PicPage(1).Top - TSPage.Top

        TSPage.Top = LblIChi.Top + LblIChi.Height + 4
        TSPageUpDown.Top = TSPage.Top
        TSPageUpDown.Left = TSPage.Left + TSPage.Width - TSPageUpDown.Width
        For iCount = 1 To 5
            PicPage(iCount).Top = TSPage.Top + PageInfBody
            ' Each of the five page panels gets the full usable width less its own left offset,
            ' the strip's left and a 7-pixel margin.
            PicPage(iCount).Width = wVal - (PicPage(iCount).Left + TSPage.Left) - 7
        Next

        '// 複数チャンネル表示のグループボックスの位置と寸法

        GroupBox2.Width = wVal - (GroupBox2.Left + TSPage.Left + PicPage(1).Left) - 19
        ' The nested grids subtract every containing left offset and a fixed margin (19 or 23), so
        ' their right edges stay inside the page panel that holds them.
        Sub_Setting.Width = wVal - (Sub_Setting.Left + GroupBox2.Left + TSPage.Left + PicPage(1).Left) - 23

        GroupBox3.Width = wVal - (GroupBox3.Left + TSPage.Left + PicPage(2).Left) - 19
        Result_Dsp.Width = wVal - (Result_Dsp.Left + TSPage.Left + PicPage(3).Left) - 19
        Style_Setting.Width = wVal - (Style_Setting.Left + TSPage.Left + PicPage(4).Left) - 19
        ' Redraw runs last, after the bitmaps and every size are current.
        ResrveDrawGraph(False, False)

    End Sub

    ''' <summary>
    ''' Recomputes the X axis from both horizontal bars: HScr(0) is position and HScr(1) is
    ''' magnification. For example, magnification 5 and position 200 give XOff = 5 * 200 / 1000 =
    ''' 1.0 and XMag = 5.
    ''' </summary>
    Private Sub HScrUpd()

        '// トレンドグラフのX軸の補正

        Glb2.GGD.XOff = (HScr(1).Value * HScr(0).Value) / 1000.0F
        Glb2.GGD.XMag = HScr(1).Value

        '// 拡大率の補正

        SetXRange(WGD.WGD_MultX(HScr(1).Value).Magnification)

    End Sub

    ''' <summary>
    ''' The sender is not used, so a change on either bar produces the same full X-axis update.
    ''' </summary>
    Private Sub HScr_Change(ByVal sender As Object, ByVal e As System.EventArgs)

        '// X軸位置の更新
        HScrUpd()

        '// 再描画
        ResrveDrawGraph(False, False)

    End Sub

    Private Sub HScr_Scroll(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Index As Integer

        ' The sender must be one of the HScr bars; its element is looked up and passed on so both
        ' scroll paths share HScr_Change.
        Index = Array.IndexOf(HScr, sender)
        HScr_Change(HScr(Index), New System.EventArgs())

    End Sub

    ''' <summary>
    ''' Applies VScr(0) as a negated Y offset and VScr(1) as a percentage magnification. For
    ''' example, 150 gives YMag 1.5. It also pushes both values into the selected measuring item's
    ''' saved state and its waveforms.
    ''' </summary>
    Private Sub VScrUpd()
        Dim DelPoint As Short
        Dim No2 As Short
        Dim Index As Short
        Dim No As Short

        '// トレンドグラフのY軸の補正
        Glb2.GGD.YOff = -VScr(0).Value
        Glb2.GGD.YMag = VScr(1).Value / 100

        '// オフセット補正

        DelPoint = -VScr(1).Value

        '// コンテキストメニューで変更する為に必要
        No2 = GetCmbGrpMsrItmValue2No(SelectObject.Text)
        ' A negative No2 means SelectObject's text matched no measuring item, so only the global
        ' offset and magnification above are changed.
        If (No2 >= 0) Then
            VScrValue(No2).Value0 = VScr(0).Value
            VScrValue(No2).Value1 = VScr(1).Value

            ' The slider mirrors the offset with the same negation as GGD.YOff, so both controls
            ' show one value.
            SldYOff(No2).Value = -VScr(0).Value

            '//メインデータ
            For Index = LBound(WGD.GLB_WaveMC.MesNo) To UBound(WGD.GLB_WaveMC.MesNo)
                ' Only the first valid main waveform with this item number is updated, because
                ' Exit For leaves the loop after it.
                If (WGD.GLB_WaveMC.MesNo(Index) = No2) And (WGD.WGDAT(Index).DataValid = True) Then
                    DelPoint = -VScr(1).Value
                    WGD.WGDAT(Index).YOff = Glb2.GGD.YOff
                    ChangeYRange(WGD.WGDAT(Index), WGD.GLB_WaveMC.MesNo(Index), DelPoint, False, True)
                    Exit For
                End If
            Next 'Index

            '//リファレンスデータ
            For No = 0 To 9           '//MAX_RefNo
                ' Each of the ten reference sets is searched separately. Exit For leaves only this
                ' inner loop, so at most one waveform per reference set is changed.
                For Index = LBound(WGD.GLB_WaveMCRef(No).MesNo) To UBound(WGD.GLB_WaveMCRef(No).MesNo)
                    If (WGD.GLB_WaveMCRef(No).MesNo(Index) = No2) And (WGD.WGDATRef(No, Index).DataValid = True) Then
                        DelPoint = -VScr(1).Value
                        WGD.WGDATRef(No, Index).YOff = Glb2.GGD.YOff
                        ChangeYRange(WGD.WGDATRef(No, Index), WGD.GLB_WaveMCRef(No).MesNo(Index), DelPoint, False, True)
                        Exit For
                    End If
                Next 'Index
            Next 'RefNo
        End If

    End Sub

    Private Sub VScr_Change(ByVal sender As Object, ByVal e As System.EventArgs)

        '// Y軸補正
        VScrUpd()

        '// 再描画
        ResrveDrawGraph(False, False)

    End Sub

    Private Sub VScr_Scroll(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Index As Integer

        ' As with HScr_Scroll, the sender must belong to the VScr array.
        Index = Array.IndexOf(VScr, sender)
        VScr_Change(VScr(Index), New System.EventArgs())

    End Sub

    ''' <summary>
    ''' The grid reuses its editing controls, so each handler is attached when editing starts and
    ''' detached in CellEndEdit; otherwise a reused control would collect duplicate handlers and
    ''' fire them repeatedly.
    ''' </summary>
    Private Sub Sub_Setting_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles Sub_Setting.EditingControlShowing
        Dim Combo As DataGridViewComboBoxEditingControl
        Dim txt_cont As DataGridViewTextBoxEditingControl

        Combo = TryCast(e.Control, DataGridViewComboBoxEditingControl)
        If Combo IsNot Nothing Then
            ' The trigger-object column is matched by its localized name, while the level column
            ' below is matched by index 3.
            If DirectCast(sender, DataGridView).CurrentCell.OwningColumn.Name = rm.GetString("FrmGraphSelect_FrmGraph_triggerObject").ToString Then
                SubSettingtriggerObjectComboBox = DirectCast(e.Control, DataGridViewComboBoxEditingControl)
                AddHandler SubSettingtriggerObjectComboBox.SelectedIndexChanged, AddressOf SubSettingtriggerObjectComboBox_SelectedIndexChanged
            End If
            Exit Sub
        End If

        txt_cont = TryCast(e.Control, DataGridViewTextBoxEditingControl)
        If txt_cont IsNot Nothing Then
            If DirectCast(sender, DataGridView).CurrentCell.ColumnIndex = 3 Then
                SubSettingtriggerLevelTextBox = DirectCast(e.Control, DataGridViewTextBoxEditingControl)
                AddHandler SubSettingtriggerLevelTextBox.KeyPress, AddressOf SubSettingtriggerLevelTextBox_KeyPress
            End If
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Keys are blocked entirely when the grid has no rows or the current cell is read-only.
    ''' </summary>
    Private Sub SubSettingtriggerLevelTextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        If Sub_Setting.Rows.Count = 0 Then
            e.Handled = True
            Exit Sub
        End If

        '読み取り専用の場合
        If Sub_Setting.CurrentCell.ReadOnly Then
            e.Handled = True
            Exit Sub
        End If

        ' Only minus, digits and backspace pass through; any other character is replaced by
        ' Chr(0), so nothing is inserted. The string range "0" To "9" works because each KeyChar
        ' is one character.
        Select Case e.KeyChar.ToString
            Case "-"
            Case "0" To "9"
            Case ControlChars.Back
            Case Else
                e.KeyChar = Chr(0)
        End Select
    End Sub

    Private Sub DataGridView1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Sub_Setting.CellEndEdit

        ' Both references are cleared after detaching, so the next EditingControlShowing starts
        ' from Nothing and never removes a handler twice.
        If SubSettingtriggerObjectComboBox IsNot Nothing Then
            RemoveHandler SubSettingtriggerObjectComboBox.SelectedIndexChanged, AddressOf SubSettingtriggerObjectComboBox_SelectedIndexChanged
            SubSettingtriggerObjectComboBox = Nothing
        End If

        If SubSettingtriggerLevelTextBox IsNot Nothing Then
            RemoveHandler SubSettingtriggerLevelTextBox.KeyPress, AddressOf SubSettingtriggerLevelTextBox_KeyPress
            SubSettingtriggerLevelTextBox = Nothing
        End If

    End Sub

    Private Sub SubSettingtriggerObjectComboBox_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim Cmb As DataGridViewComboBoxEditingControl = DirectCast(sender, DataGridViewComboBoxEditingControl)
        Dim GrpNo As Integer
        Dim index As Integer

        Console.WriteLine(Cmb.SelectedItem)

        ' The combo's selected index is mapped through CmbGrpMsrItmIndex(0, …) to a GLB_GrpMsrItm
        ' index, which the row rebuild below uses.
        GrpNo = CmbGrpMsrItmIndex(0, Cmb.SelectedIndex)
        If ChkInvCngVerFlg() Then
            ' The measuring items are converted once, and only when the selected item's signal
            ' number appears among the conversion items.
            For index = LBound(GLB_CngMsrItm) To UBound(GLB_CngMsrItm)

                If GLB_CngMsrItm(index).ShingouNo = GLB_GrpMsrItm(GrpNo).ShingouNo Then
                    ConvertMesItm(PVT_CngVerType.Convertf)
                    Exit For
                End If

            Next
        End If


        ' Passing -1 rebuilds the grid's current row, which is the row being edited.
        DispSubGridRow(GrpNo, -1)
    End Sub

    ''' <summary>
    ''' Rebuilds columns 2 to 4 of one Sub_Setting row from GLB_GrpMsrItm(Index). Column 2 holds the
    ''' value, column 3 the level and column 4 the unit. Each cell is replaced with a new cell of
    ''' the right type, rather than having its value changed.
    ''' </summary>
    Private Sub DispSubGridRow(ByVal Index As Short, Optional Row As Short = -1)
        Dim Combo As DataGridViewComboBoxCell
        Dim Style As String
        Dim Cell As Object
        Dim ComboCount As Short
        Dim txt_cont As DataGridViewTextBoxCell

        If Row = -1 Then
            Row = Sub_Setting.CurrentRow.Index
        End If

        '値
        If (GLB_GrpMsrItm(Index).Filter) Then
            'デジタル
            Combo = New DataGridViewComboBoxCell
            Combo.FlatStyle = FlatStyle.Flat
            Cell = Combo
            ComboCount = 3
            LoadCmb(Cell, ComboCount)
            Combo = DirectCast(Cell, DataGridViewComboBoxCell)
            Sub_Setting.Rows.Item(Row).Cells(2) = Combo
            ' Mono inserts the new cell before the old one instead of replacing it: the old one goes.
            If Sub_Setting.Rows.Item(Row).Cells.Count > Sub_Setting.ColumnCount Then Sub_Setting.Rows.Item(Row).Cells.RemoveAt(3)
            Sub_Setting.Rows.Item(Row).Cells(2).ReadOnly = False
            ComboCount = 3
            Style = GetCmbIndex2Value(ComboCount, GLB_GrpMsrItm(Index).AverageNum)
            If (Style <> "") Then Sub_Setting.Rows.Item(Row).Cells(2).Value = Style
        Else
            'アナログ
            txt_cont = New DataGridViewTextBoxCell
            txt_cont.Value = rm.GetString("FrmGraphSelect_FrmGraph_Hifn3").ToString
            Sub_Setting.Rows.Item(Row).Cells(2) = txt_cont
            If Sub_Setting.Rows.Item(Row).Cells.Count > Sub_Setting.ColumnCount Then Sub_Setting.Rows.Item(Row).Cells.RemoveAt(3)
            Sub_Setting.Rows.Item(Row).Cells(2).ReadOnly = True
        End If

        'レベル
        Select Case GLB_GrpMsrItm(Index).TrgLevelKey
            Case "ERROR DATA"
                Combo = New DataGridViewComboBoxCell
                Combo.FlatStyle = FlatStyle.Flat
                Cell = Combo
                LoadCmbErr(Cell)
                Combo = DirectCast(Cell, DataGridViewComboBoxCell)
                Combo.Value = GetCmbErrNo2Value(0)
                Sub_Setting.Rows.Item(Row).Cells(3) = Combo
                If Sub_Setting.Rows.Item(Row).Cells.Count > Sub_Setting.ColumnCount Then Sub_Setting.Rows.Item(Row).Cells.RemoveAt(4)
                Sub_Setting.Rows.Item(Row).Cells(3).ReadOnly = False
            Case "WARNING DATA"
                Combo = New DataGridViewComboBoxCell
                Combo.FlatStyle = FlatStyle.Flat
                Cell = Combo
                LoadCmbWarning(Cell)
                Combo = DirectCast(Cell, DataGridViewComboBoxCell)
                Combo.Value = GetCmbWarningNo2Value(0)
                Sub_Setting.Rows.Item(Row).Cells(3) = Combo
                If Sub_Setting.Rows.Item(Row).Cells.Count > Sub_Setting.ColumnCount Then Sub_Setting.Rows.Item(Row).Cells.RemoveAt(4)
                Sub_Setting.Rows.Item(Row).Cells(3).ReadOnly = False
            Case Else
                If (GLB_GrpMsrItm(Index).ShingouSize = 1) Then
                    Combo = New DataGridViewComboBoxCell
                    Combo.FlatStyle = FlatStyle.Flat
                    Cell = Combo
                    ComboCount = 1
                    LoadCmb(Cell, ComboCount)
                    Combo = DirectCast(Cell, DataGridViewComboBoxCell)
                    Combo.Value = GLB_HakeiCmb(1, 0).Cmnt
                    Sub_Setting.Rows.Item(Row).Cells(3) = Combo
                    If Sub_Setting.Rows.Item(Row).Cells.Count > Sub_Setting.ColumnCount Then Sub_Setting.Rows.Item(Row).Cells.RemoveAt(4)
                    Sub_Setting.Rows.Item(Row).Cells(3).ReadOnly = False

                Else
                    Dim nud As New DataGridViewNumericUpDownCell
                    Dim textFormat As String = "#0"
                    Dim keta As Double = 1

                    ' Decimal places are counted from the scaling's string. For example, 0.01
                    ' gives length 4 minus separator position 2, so 2 places and format "#0.00". A
                    ' 16-bit signal then ranges over -327.68 to 327.67 in steps of 0.01.
                    If InStr(GLB_GrpMsrItm(Index).Scaling.ToString, GLB15.DecimalSeparator) > 0 Then
                        nud.DecimalPlaces = GLB_GrpMsrItm(Index).Scaling.ToString.Length - InStr(GLB_GrpMsrItm(Index).Scaling.ToString, GLB15.DecimalSeparator)
                        keta = GLB_GrpMsrItm(Index).Scaling
                        textFormat += "."
                        textFormat = textFormat.PadRight(nud.DecimalPlaces + 3, "0"c)
                    Else
                        nud.DecimalPlaces = 0
                        keta = GLB_GrpMsrItm(Index).Scaling
                    End If
                    nud.Style.Format = textFormat

                    nud.Increment = GLB_GrpMsrItm(Index).Scaling

                    ' ShingouSize 16 selects the 16-bit integer range; every other size gets the
                    ' full 32-bit range before scaling.
                    Dim Min As Integer = IIf(GLB_GrpMsrItm(Index).ShingouSize = 16, -32768, -2147483648)
                    nud.Minimum = GetScalingValue(Min, keta)

                    Dim Max As Integer = IIf(GLB_GrpMsrItm(Index).ShingouSize = 16, 32767, Integer.MaxValue)
                    nud.Maximum = GetScalingValue(Max, keta)
                    nud.Value = 0
                    Sub_Setting.Rows.Item(Row).Cells(3) = nud
                    If Sub_Setting.Rows.Item(Row).Cells.Count > Sub_Setting.ColumnCount Then Sub_Setting.Rows.Item(Row).Cells.RemoveAt(4)
                    Sub_Setting.Rows.Item(Row).Cells(3).ReadOnly = False

                End If
        End Select
        '単位
        Sub_Setting.Rows.Item(Row).Cells(4).Value = GLB_GrpMsrItm(Index).Unit

    End Sub
    ''' <summary>
    ''' Multiplying a raw integer by the scaling gives the displayed value; GetTruthValue divides it
    ''' back, so a zero scaling would make that division fail.
    ''' </summary>
    Private Function GetScalingValue(ByVal TruthValue As Double, ByVal Scaling As Double) As Double
        GetScalingValue = TruthValue * Scaling
    End Function

    Private Function GetTruthValue(ByVal ScalingValue As Double, ByVal Scaling As Double) As Double
        GetTruthValue = ScalingValue / Scaling
    End Function

    Private Sub Measuring_Select_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Measuring_Select.DoubleClick
        Dim No As Short
        Dim No2 As Short
        Dim fStart As Boolean
        Dim fStop As Boolean
        Dim tmpCngVerFlg As Boolean

        ' Nothing happens unless pMeasure_Select is set.
        If pMeasure_Select Then


            '// モニタとサーボの表示を切り替える暫定措置

            '// 画面選択が虫ができている為、初期値移行時にＮＧになるのでここに記述

            tmpCngVerFlg = GLB_CngVerFlg

            If ChkInvCngVerFlg() Then ConvertMesItm(PVT_CngVerType.Convertf)

            '// ここで観測項目選択画面を表示
            FrmGraphSelect.ShowDialog()
            Call FrmGraphSelect.Dispose()
            ' After OK, all 19 main waveform slots and the 19 slots of each of the 10 reference
            ' sets are reset and marked invalid before get_mes_item repopulates them, so no stale
            ' data survives a new selection.
            If GLB_OK Then

                '// 観測項目、画面データの初期化
                WGD.GLB_WaveMC.Initialize()
                For No2 = 0 To 18     'MAX_DataNum - 1
                    WGD.WGDAT(No2).Initialize()
                    '// ビット演算対応
                    WGD.WGDAT(No2).DataValid = False
                Next
                For No = 0 To 9 'MAX_RefNo - 1
                    WGD.GLB_WaveMCRef(No).Initialize()
                    For No2 = 0 To 18 'MAX_DataNum - 1
                        WGD.WGDATRef(No, No2).Initialize()
                        '// ビット演算対応
                        WGD.WGDATRef(No, No2).DataValid = False
                    Next
                Next

                '// 観測項目設定

                get_mes_item(WGD.GLB_WaveMC)

                '// セレクトボックス、カーソルの再設定
                DispGrid()

                '// セレクトボックスの表示
                LoadCmbGrpMsrItm(SelectObject, 1, 1, 1, GrpMsrItmSyurui.AnalogSignal)

                '// 観測項目が１つも登録されていない場合を有効とし最初を選択します。
                If SelectObject.Items.Count > 0 Then
                    ' Selecting index 0 picks the first analog item whenever the list is not
                    ' empty.
                    SelectObject.SelectedIndex = 0
                End If

                ResrveDrawGraph(False, False)

                '// データを再取り込し再描画

                fStart = False
                fStop = False
                working(fStart, fStop)

            Else
                ConvertMesItm(tmpCngVerFlg)
            End If
        End If

    End Sub

    Private Function GetDigitalNum() As Short
        Dim walkPtr As Short
        Dim DigitalNum As Short

        DigitalNum = 0
        ' Counts items that are selected, visible and digital; an item missing any one of these is
        ' not counted.
        For walkPtr = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            If GLB_GrpMsrItm(walkPtr).Selected And GLB_GrpMsrItm(walkPtr).Visible And GLB_GrpMsrItm(walkPtr).Syurui = GrpMsrItmSyurui.DigitalSignal Then
                DigitalNum += 1
            End If
        Next

        GetDigitalNum = DigitalNum

    End Function

    ''' <summary>
    ''' Computes the height of the digital area from a freshly initialised WavGrpDat's defaults.
    ''' With per-item height 30, three items, last height 20 and gap 40, the result is 90 + 20 + 40
    ''' - 50 = 100 on screen, or 45 + 20 + 40 - 50 = 55 when printing. With no digital items it is
    ''' 0.
    ''' </summary>
    Private Function GetDigitalHeight(Optional ByVal fPrint As Boolean = False) As Short
        Dim DigitalNum As Short
        Dim DigitalAllHeight As Short
        Dim GGDBuf(0) As WavGrpDat
        Dim PrtScale As Short

        PrtScale = 2

        DigitalNum = GetDigitalNum()
        DigitalAllHeight = 0

        WGD_Init(GGDBuf(0))

        If (DigitalNum > 0) Then
            If fPrint Then
                ' Only the per-item part is divided by PrtScale 2 when printing; the fixed heights
                ' are kept as they are.
                DigitalAllHeight = ((GGDBuf(0).DigitalOneHeight * DigitalNum) / PrtScale) + GGDBuf(0).DigitalLastHeight + GGDBuf(0).Analog2DigitalHeight - 50
            Else
                DigitalAllHeight = (GGDBuf(0).DigitalOneHeight * DigitalNum) + GGDBuf(0).DigitalLastHeight + GGDBuf(0).Analog2DigitalHeight - 50
            End If
        End If

        GetDigitalHeight = DigitalAllHeight

    End Function

    ''' <summary>
    ''' The cursor area takes 50 when the cursor box is checked and nothing otherwise.
    ''' </summary>
    Private Function GetCurHeight() As Short

        If (ChkCsr.Checked = False) Then
            GetCurHeight = 0
        Else
            GetCurHeight = 50
        End If

    End Function

    Private Sub Style_Setting_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Style_Setting.DoubleClick
        ' The DoubleClick argument is treated as mouse data so the click position can be
        ' hit-tested; only left double-clicks on a cell act.
        Dim MouseData As System.Windows.Forms.MouseEventArgs = CType(e, System.Windows.Forms.MouseEventArgs)
        Dim ht As System.Windows.Forms.DataGridView.HitTestInfo = Style_Setting.HitTest(MouseData.X, MouseData.Y)
        Dim ColorF As Short
        Dim ColorV As Integer

        If ht.Type = DataGridViewHitTestType.Cell Then

            '// マウス左クリックの時

            If MouseData.Button = System.Windows.Forms.MouseButtons.Left Then

                If Style_Setting.RowCount <> 0 Then
                    If Style_Setting.CurrentCell IsNot Nothing Then
                        If Style_Setting.CurrentCell.RowIndex >= 0 Then

                            '// 線種
                            If Style_Setting.CurrentCell.ColumnIndex = 3 Then
                                Style_Setting_LineChange()
                            End If

                            '// 色
                            If Style_Setting.CurrentCell.ColumnIndex = 2 Then
                                ' StyleGridWgdInfo maps a grid row either to a main waveform
                                ' WGDAT(Index), when fKansoku is set, or to reference waveform
                                ' WGDATRef(RefNo, Index).
                                If StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).fKansoku Then
                                    ' EditColor's Boolean result becomes -1 or 0. ColPlot is read
                                    ' after it returns, and the cell colour is updated only when
                                    ' the result is true.
                                    ColorF = IIf(EditColor(WGD.WGDAT(StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).Index).ColPlot), -1, 0)
                                    ColorV = WGD.WGDAT(StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).Index).ColPlot
                                Else
                                    ColorF = IIf(EditColor(WGD.WGDATRef(StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).RefNo, StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).Index).ColPlot), -1, 0)
                                    ColorV = WGD.WGDATRef(StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).RefNo, StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).Index).ColPlot
                                End If


                                If ColorF Then
                                    ' ColPlot is an OLE colour integer, so FromOle converts it for
                                    ' both the normal and the selected back colour, keeping the
                                    ' cell coloured while it is selected.
                                    Style_Setting.Rows.Item(Style_Setting.CurrentCell.RowIndex).Cells(2).Style.BackColor = System.Drawing.ColorTranslator.FromOle(ColorV)
                                    Style_Setting.Rows.Item(Style_Setting.CurrentCell.RowIndex).Cells(2).Style.SelectionBackColor = System.Drawing.ColorTranslator.FromOle(ColorV)

                                    Style_Setting.Refresh()

                                    ' The flag is set before the redraw, as in every style edit in
                                    ' this file.
                                    fStyleSettingNotRenew = True

                                    ResrveDrawGraph(False, False)

                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggles the line thickness of the row's waveform between 0 and 1 and shows the matching
    ''' image, so the grid image always follows Thick.
    ''' </summary>
    Private Sub Style_Setting_LineChange()
        If Style_Setting.CurrentCell.RowIndex >= 0 Then
            If Style_Setting.CurrentCell.ColumnIndex = 3 Then
                If StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).fKansoku Then
                    If WGD.WGDAT(StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).Index).Thick = 0 Then
                        WGD.WGDAT(StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).Index).Thick = 1
                        Style_Setting.CurrentCell.Value = ImgSenFuTo.Image
                    Else
                        WGD.WGDAT(StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).Index).Thick = 0
                        Style_Setting.CurrentCell.Value = ImgSenHoSo.Image
                    End If
                Else
                    If WGD.WGDATRef(StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).RefNo, StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).Index).Thick = 0 Then
                        WGD.WGDATRef(StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).RefNo, StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).Index).Thick = 1
                        Style_Setting.CurrentCell.Value = ImgSenFuTo.Image
                    Else
                        WGD.WGDATRef(StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).RefNo, StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).Index).Thick = 0
                        Style_Setting.CurrentCell.Value = ImgSenHoSo.Image
                    End If
                End If

                fStyleSettingNotRenew = True
                ResrveDrawGraph(False, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Check-box edits in column 1 are committed immediately, so CellValueChanged fires on the
    ''' click itself instead of when the cell loses focus.
    ''' </summary>
    Private Sub Style_Setting_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Style_Setting.CurrentCellDirtyStateChanged
        If Style_Setting.RowCount <> 0 Then
            If Style_Setting.CurrentCell IsNot Nothing Then
                If Style_Setting.CurrentCell.RowIndex >= 0 Then
                    If StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).fDataValid Then
                        '// 表示
                        If Style_Setting.CurrentCell.ColumnIndex = 1 Then
                            If Style_Setting.IsCurrentCellDirty Then
                                Style_Setting.CommitEdit(DataGridViewDataErrorContexts.Commit)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub Style_Setting_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Style_Setting.CellContentClick
        ' Mono's check box cell toggles only its editing value and never reports itself dirty: that value commits.
        Dim cel As DataGridViewCheckBoxCell = TryCast(Style_Setting.CurrentCell, DataGridViewCheckBoxCell)
        ' The guard commits only when the edited value differs, so each click yields at most one
        ' value change.
        If cel IsNot Nothing AndAlso Not cel.ReadOnly AndAlso Not Object.Equals(cel.Value, cel.EditingCellFormattedValue) Then cel.Value = cel.EditingCellFormattedValue
    End Sub
    ''' <summary>
    ''' Visibility is flipped rather than read from the cell, so ChkDsp and the check box must agree
    ''' when the grid is filled; each committed change inverts ChkDsp once.
    ''' </summary>
    Private Sub Style_Setting_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Style_Setting.CellValueChanged
        If Style_Setting.RowCount <> 0 Then
            If Style_Setting.CurrentCell IsNot Nothing Then
                If Style_Setting.CurrentCell.RowIndex >= 0 Then
                    If StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).fDataValid Then
                        '// 表示
                        If Style_Setting.CurrentCell.ColumnIndex = 1 Then
                            If StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).fKansoku Then
                                If WGD.WGDAT(StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).Index).ChkDsp = True Then
                                    WGD.WGDAT(StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).Index).ChkDsp = False
                                Else
                                    WGD.WGDAT(StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).Index).ChkDsp = True
                                End If
                            Else
                                If WGD.WGDATRef(StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).RefNo, StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).Index).ChkDsp = True Then
                                    WGD.WGDATRef(StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).RefNo, StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).Index).ChkDsp = False
                                Else
                                    WGD.WGDATRef(StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).RefNo, StyleGridWgdInfo(Style_Setting.CurrentCell.RowIndex).Index).ChkDsp = True
                                End If
                            End If

                            fStyleSettingNotRenew = True
                            ResrveDrawGraph(False, False)
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub CmbWindow_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbWindow.ValueChanged
        ' With Option Strict Off, Value is read late-bound from the sender and stored as the
        ' smoothing count before the redraw.
        WGD.GLB_SmoothingCount = sender.Value
        ResrveDrawGraph(False, False)
    End Sub


End Class
End Namespace
