' Compares the connected device's user parameters with a second set of values and lists every
' entry that differs in a grid. The second set comes either from a parameter file or from values
' received through MSDA_cmd.MSDA_RecvUserDefPara. Exec builds the list with MakeGridData and shows
' the dialog only when at least one entry differs. The Load handler then fills the grid through
' GetGridData, which also fills SaveStrList, and sets the From and To labels before the header in
' slot 0 is built from them. CmdSave_Click writes the list as a text file under the "ParaCompare"
' marker. A dropped .csv file is read back through FIL_LoadStringList, GetDiscernment, GetHeader
' and GetData, which replace GridData and redraw the grid.
Imports System.Text
Imports System.IO
Namespace Project1
Friend Class FrmParaParallelItiran
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One entry per differing parameter: ValueF holds the connected side (GLB_user_data) and
    ''' ValueT the compared side, both raw integers before any scaling. Because this is a structure,
    ''' each List.Add stores a copy, so MakeGridData and FIL_LoadStringList can reuse one variable
    ''' for every row.
    ''' </summary>
    Private Structure GridPara   'グリッドビュー用のデータ構造体
        Public IndexNo As Integer   'index No.
        Public assortment As String    '分類Assort
        Public no As String       '番号no
        Public Name As String       '機能名
        Public ValueF As Integer       '変更前の値
        Public ValueT As Integer       '変化した値
        ''' <summary>
        ''' IncreaseValue and DecimalPlaces come from GLB_ParaMenu, or are "1" and "0" for rows read
        ''' from a file; cbxDspDecimal_CheckedChanged derives the display format and Scale from
        ''' them.
        ''' </summary>
        Public IncreaseValue As String      '開始位置
        Public DecimalPlaces As String       '小数点以下
        ''' <summary>
        ''' Scale stays 0 until cbxDspDecimal_CheckedChanged sets it to 1 or to the increment.
        ''' </summary>
        Public Scale As Double
        ''' <summary>
        ''' Holds 0, 1 or 2 by assortment range (0–15, 16–31, 32–76); GetGridData hides only rows
        ''' holding 1, and only when GLB_UserLevel is below 2.
        ''' </summary>
        Public Visble As Integer    'Assort単位の表示･非表示(C3用) 0:L2以上で表示 1:L1以上で表示 2:常に表示
        '-----------------------------------------------
        '機能：アイテム書き込み用文字列を作成する関数
        'パラメータ:なし
        'リターン値:文字列
        '-----------------------------------------------
        Public Function GetDataStr() As String
            ' Example: "3", "12", 100, 200 gives "3,12,100,200" padded with spaces to 23
            ' characters, then ",#" and the name. A reader splitting on commas finds four numeric
            ' fields and a fifth starting with "#"; GetData ignores the fifth and takes the name
            ' from GLB_ParaMenu. Padding only widens short text; longer text is kept whole.
            GetDataStr = (assortment & "," & no & "," & ValueF.ToString & "," & ValueT.ToString).PadRight(23, " ") & ",#" & Name
        End Function
    End Structure

    ''' <summary>
    ''' GetGridData keeps at least one element here (a blank one when nothing differs), so the grid
    ''' always has a row 0.
    ''' </summary>
    Private GridData() As GridPara  'グリッドビュー用のデータ
    ''' <summary>
    ''' Written as the first meaningful field of a saved file; FIL_LoadStringList refuses any file
    ''' whose first non-comment line starts otherwise.
    ''' </summary>
    Private Const m_ParaCompareIndex As String = "ParaCompare"
    ''' <summary>
    ''' First field of the two header lines that CmdSave_Click writes and FIL_LoadStringList
    ''' matches.
    ''' </summary>
    Private Const m_ParaFrom As String = "PARA COMP FROM"
    Private Const m_ParaTo As String = "PARA COMP TO"
    ''' <summary>
    ''' Slot 0 holds the header from GetHeaderStr, and slots 1 onward hold the GetDataStr line of
    ''' each grid row, in grid order.
    ''' </summary>
    Private SaveStrList() As String 'SaveStringを自動作成するための文字列
    ''' <summary>
    ''' Both series names go into the saved header lines, and GetHeader replaces them when a file is
    ''' loaded.
    ''' </summary>
    Private FromSeriesMei As String 'FROM 元のSeries型式
    Private ToSeriesMei As String 'TO 元のSeries型式
    '-----------------------------------------------
    '機能：比較データを作成して比較用画面を実現する
    'パラメータ:なし
    'リターン値:なし
    '-----------------------------------------------
    Public Sub Exec()
        ' The connected device's series is the From side; MakeGridData sets ToSeriesMei.
        FromSeriesMei = GLB_SeriesMei
        ' Cleared first so that an early exit from MakeGridData after a read failure leaves
        ' Nothing and the dialog stays hidden. This is distinct from an empty array, which means
        ' no differences.
        GridData = Nothing
        Call MakeGridData()
        If GridData Is Nothing Then Exit Sub
        If GridData.Length <= 0 Then
            MsgBox(rm.GetString("FrmParaParallelItiran_FrmParaParallelItiran_NoVariation").ToString)
            Exit Sub
        End If
        ShowDialog()
    End Sub
    '-----------------------------------------------
    '機能：自動で比較結果を保存する際のヘッダー文字列を作成する
    'パラメータ:なし
    'リターン値:なし
    '-----------------------------------------------
    Private Function GetHeaderStr() As String
        ' Begins with "#", so GetDiscernment skips this line when the file is read back; the From
        ' and To texts must already be set when this is called.
        GetHeaderStr = ("#" & rm.GetString("FrmParaParallelItiran_FIL_ParaCompareHeader") & txtCompareFrom.Text & "," & txtCompareTo.Text).PadRight(23, " ") & "," & rm.GetString("FrmPara_FrmPara_NameHeader")
    End Function
    '-----------------------------------------------
    '機能：フォームロード時の処理
    'パラメータ:なし
    'リターン値:なし
    '-----------------------------------------------
    Private Sub FrmParaPrn_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim FilNam As String
        Dim wk() As String
        '---フォント設定
        Me.Icon = CType(rm.GetObject("IcoWELVAREX"), System.Drawing.Icon)
        Me.Font = AppFonts.MiddleFont(False)
        Panel1.Font = AppFonts.SmallFont(False)
        ' Must run before the checkbox is set, because checking it raises CheckedChanged, which
        ' rewrites the value cells of rows that must already exist.
        Call GetGridData()  'グリッドデータを表画面に表示する
        If GLB_CreateDspDecimal() = "True" Then
            cbxDspDecimal.Checked = True
        End If
        ' Takes the last path segment and strips a ".prm5" extension in any letter case, then adds
        ' ".prm5" back in lowercase; for example "C:\data\abc.PRM5" and "C:\data\abc" both show as
        ' "abc.prm5". An empty GLB_ParallelFile splits into one empty element, which selects the
        ' device label instead.
        wk = Split(GLB_ParallelFile, "\")
        FilNam = wk((wk.Length - 1))
        If Strings.Right(FilNam, 4 + "5".Length).ToLower = ".prm5" Then
            FilNam = Strings.Left(FilNam, Len(FilNam) - 4 - "5".Length)
        End If
        If FilNam = "" Then
            txtCompareTo.Text = GLB_KiSyuMei & " " & GLB_SerialNo & "(" & rm.GetString("AmpUserDefArea").ToString & ")"
        Else
            txtCompareTo.Text = FilNam & ".prm5"
        End If
        txtCompareFrom.Text = GLB_UserDataStatFile  '比較元は接続機種と接続IDが表示される
        ' The header is built only now, after both text boxes are filled; SaveStrList is still
        ' Nothing when GetGridData found no rows.
        If Not SaveStrList Is Nothing Then
            SaveStrList(0) = GetHeaderStr()
        End If
        FrmParaParallel.Close() 'Parallel画面が表示中の場合に終了する
        ' Dropping is enabled last, once the grid and labels are ready.
        Me.AllowDrop = True
    End Sub

    '-----------------------------------------------
    '機能：OKボタンクリック時の処理
    'パラメータ:なし
    'リターン値:なし
    '-----------------------------------------------
    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
        Close()
    End Sub
    '-------------------------------------------------------------------------------
    '機能：比較データをグリッドビューに表示する形式に作成する
    '引数：なし
    '戻値：なし
    '-------------------------------------------------------------------------------
    Private Sub MakeGridData()
        Dim Selectitem As New TreeNode
        Dim i, j As Integer
        Dim k As Integer
        Dim x As Integer
        Dim theme As Integer
        Dim Layer As Integer
        Dim SetF As Integer 'リスト選択の開始行
        Dim SetT As Integer 'リスト選択の終了行
        Dim SetW As Integer
        Dim SetWork(,) As Integer
        Dim SEL_N(,) As Boolean
        Dim sw As Boolean  'CSV読込失敗=false
        Dim VerG() As Glb0.VerType
        Dim VerExt() As Glb0.VerTypeExt
        Dim MOT As Glb0.MotType

        '------------------------------------------------------------------------
        Dim winn11 As Integer
        Dim winn12 As Integer
        Dim wSelectitem As String
        Dim Pada As Integer, Padb As Integer
        Dim GridC As List(Of GridPara)
        Dim PARA_V As GridPara
        Dim CSV As String

        theme = FrmPara.cmbTheme.SelectedIndex
        Layer = FrmPara.trvFile.SelectedNode.Level
        wSelectitem = FrmPara.trvFile.SelectedNode.Text
        '選択されている内容が何処までかという処理
        winn11 = -1
        winn12 = -1
        For i = 0 To GLB_SetItemYCount
            If GLB_SetItem(theme, Layer + 1, i) = wSelectitem Then
                winn11 = i
                Exit For
            End If
        Next
        If winn11 = -1 Then
            winn11 = 0
        End If
        For i = 0 To GLB_SetItemYCount
            If winn11 < i Then
                If Not (GLB_SetItem(theme, Layer + 1, i) = wSelectitem) Then
                    winn12 = i - 1
                    Exit For
                End If
            End If
        Next
        If winn12 = -1 Then
            winn12 = GLB_SetItemYCount
        End If
        ' Comparing against a file: the ".prm5" extension is stripped from the path before it is
        ' passed to the reader.
        If GLB_ParallelFile <> "" Then
            CSV = GLB_ParallelFile
            If Strings.Right(CSV, 4 + "5".Length).ToLower = ".prm5" Then
                CSV = Strings.Left(CSV, Len(CSV) - 4 - "5".Length)
            End If
            ' The 77 by 257 bounds cover assortments 0–76 and numbers 0–256, the same bounds used
            ' throughout the comparison.
            ReDim SetWork(76, 256)
            ReDim SEL_N(76, 256)

            '--- 接続機種前情報を退避
            VerG = GLB_CpuVer.Clone
            VerExt = GLB_CpuVerExt.Clone
            MOT = GLB_MotModel.Clone
            For k = 0 To 76
                For winn11 = 0 To 256
                    SetWork(k, winn11) = CInt(GLB_user_data(k, winn11))
                    SEL_N(k, winn11) = GLB_user_use(k, winn11)
                Next
            Next

            sw = CsvFil.CSV_GetMasterDataParallel(CSV, True)

            GLB_CpuVer = VerG.Clone
            GLB_CpuVerExt = VerExt.Clone
            GLB_MotModel = MOT.Clone

            For k = 0 To 76
                For winn11 = 0 To 256
                    GLB_user_data(k, winn11) = SetWork(k, winn11)
                    GLB_user_use(k, winn11) = SEL_N(k, winn11)
                Next
            Next

            ' On a failed read the form is closed and GridData stays Nothing, so Exec does not
            ' show the dialog.
            If sw = False Then
                MsgBox(rm.GetString("ReadingFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("ReadParameter").ToString)		'20100512
                Call Me.Close()
                Exit Sub
            End If
            ToSeriesMei = GLB_SeriesMei2
            ' The range 0 to 2 compares all three assortment ranges.
            SetF = 0
            SetT = 2
        Else
            ' Comparing against the device: every entry of GLB_UserDataParallel is set to -1
            ' first, so any entry the receive leaves untouched holds -1.
            For i = 0 To 76
                For j = 0 To 256 Step 1
                    GLB_UserDataParallel(i, j) = -1 'AMP内パラメータとの比較のため初期化
                Next j
            Next i
            '---AMP内パラメータ情報取り込み---
            Dim rtn As Boolean
            Dim id As Short = 0
            Dim length As Short = 15
            ' A False return closes the form and leaves GridData Nothing.
            rtn = MSDA_cmd.MSDA_RecvUserDefPara(id, length)

            If rtn = False Then
                MsgBox(rm.GetString("AmpUserDefAreaFailed"), MsgBoxStyle.OkOnly, rm.GetString("ReadError"))		'20100512
                Me.Close()
                Exit Sub
            End If
            ' Both sides come from the same device, so the To series equals the From series.
            ToSeriesMei = FromSeriesMei
            ' Only range 0 (assortments 0–15) is compared in this mode.
            SetF = 0
            SetT = 0
        End If


        '---AMPパラ3データ比較でグリッドビュー用のデータに作成する
        PARA_V = New GridPara
        k = 0
        GridC = New List(Of GridPara)
        SetW = 0
        ' x picks the assortment range and becomes the row's Visble value: 0 covers 0–15, 1 covers
        ' 16–31 and 2 covers 32–76.
        For x = SetF To SetT
            If x = 0 Then
                ' Ｌ2
                Pada = 0
                Padb = 15
            ElseIf x = 1 Then
                ' Ｌ1
                Pada = 16
                Padb = 31
            Else
                ' Ｌ0
                Pada = 32
                Padb = 76
            End If
            For i = Pada To Padb
                For j = 0 To 256 Step 1
                    ' An entry is listed when the two values differ and PMT_ChkAtr with &H180S
                    ' returns False; both operands of And are evaluated. Example:
                    ' GLB_user_data(3,12) = 100 and GLB_UserDataParallel(3,12) = 200 give a row
                    ' with ValueF 100 and ValueT 200.
                    If (GLB_UserDataParallel(i, j) <> GLB_user_data(i, j)) And (Not PMT_ChkAtr(i, j, &H180S)) Then
                        ' IndexNo is the running count of listed entries, starting at 0, in range,
                        ' assortment and number order.
                        PARA_V.IndexNo = SetW
                        PARA_V.assortment = i
                        PARA_V.no = j
                        PARA_V.Name = GLB_ParaMenu(i, j).Name
                        PARA_V.ValueF = CInt(GLB_user_data(i, j))
                        PARA_V.ValueT = GLB_UserDataParallel(i, j)
                        PARA_V.IncreaseValue = GLB_ParaMenu(i, j).IncreaseValue
                        PARA_V.DecimalPlaces = GLB_ParaMenu(i, j).DecimalPlaces
                        PARA_V.Visble = x   'L2,L1,L0(0,1,2)
                        SetW += 1
                        GridC.Add(PARA_V)
                    End If
                Next j
            Next i
        Next x
        ' An empty array here means no differences, which Exec reports in a message instead of
        ' showing the form.
        GridData = GridC.ToArray
    End Sub
    '-----------------------------------------------
    '機能：グリッドデータを表画面に表示する
    'パラメータ:なし
    'リターン値:なし
    '-----------------------------------------------
    Private Sub GetGridData()
        Dim intCount As Integer
        Dim iRow As Integer
        Dim dvgcsty As DataGridViewCellStyle
        Dim colWidth As Integer
        ' The grid stays disabled while its rows and columns are rebuilt.
        dvgData.Enabled = False

        intCount = GridData.Length - 1
        ' With no rows, GridData becomes one blank element, so RowCount is 1 and Rows(0) exists
        ' for dvgData_Enter. The fill loop stops at that element because its assortment is
        ' Nothing, and saving is disabled.
        If intCount < 0 Then
            ReDim GridData(0)
            dvgData.Rows.Clear()
            CmdSave.Enabled = False
        Else
            CmdSave.Enabled = True
            ' One slot more than the row count, with slot 0 left for the header; for example, 3
            ' rows give slots 0 to 3.
            ReDim SaveStrList(intCount + 1)
            For iRow = 0 To intCount Step 1
                SaveStrList(iRow + 1) = GridData(iRow).GetDataStr
            Next
        End If
        ' colWidth sums the widths of the visible columns, and the grid is sized to that sum plus
        ' a fixed 21.
        colWidth = 0

        'カラムヘッダーの設定
        dvgcsty = New DataGridViewCellStyle
        dvgcsty.BackColor = SystemColors.Control
        dvgcsty.ForeColor = SystemColors.ControlText
        dvgcsty.SelectionBackColor = SystemColors.Control
        dvgcsty.SelectionForeColor = SystemColors.ControlText
        dvgcsty.Alignment = DataGridViewContentAlignment.MiddleCenter
        With dvgData
            .ColumnHeadersDefaultCellStyle = dvgcsty

            ' The row count is set before the cells are filled by index below.
            .RowCount = GridData.Length     '行数
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter 'データ方向
            With dvgCAssortment '文字列型
                .HeaderText = GLB15.rm.GetString("FrmParaParallelItiran_FrmParaParallelItiran_AssortmentHeader").ToString
                If .Visible Then colWidth += .Width
            End With
            With dvgCNo '文字列型
                .HeaderText = GLB15.rm.GetString("FrmParaParallelItiran_FrmParaParallelItiran_NoHeader").ToString
                If .Visible Then colWidth += .Width
            End With
            With dvgCName   '文字列型
                .HeaderText = GLB15.rm.GetString("FrmParaParallelItiran_FrmParaParallelItiran_NameHeader").ToString
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                If .Visible Then colWidth += .Width
            End With
            With dvgCFromValue  '数値型
                .HeaderText = GLB15.rm.GetString("FrmParaParallelItiran_FrmParaParallelItiran_FromHeader").ToString
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                If .Visible Then colWidth += .Width
            End With
            With dvgCToValue  '数値型
                .HeaderText = GLB15.rm.GetString("FrmParaParallelItiran_FrmParaParallelItiran_ToHeader").ToString
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                If .Visible Then colWidth += .Width
            End With
            With dvgCIndexNo  '文字列型
                .HeaderText = GLB15.rm.GetString("FrmParaParallelItiran_FrmParaParallelItiran_IndexNoHeader").ToString
                If .Visible Then colWidth += .Width
            End With
        End With
        dvgData.Width = colWidth + 21
        dvgData.Enabled = True

        'データをセット
        intCount = GridData.Length - 1
        For iRow = 0 To intCount Step 1
            If GridData(iRow).assortment Is Nothing Then Exit For
            ' The assortment is padded to two digits and the number to three, so "3" and "12" show
            ' as "03" and "012". Values show as raw integers until the decimal checkbox reformats
            ' them.
            dvgData.Rows(iRow).Cells("dvgCAssortment").Value = GridData(iRow).assortment.PadLeft(2, "0")
            dvgData.Rows(iRow).Cells("dvgCNo").Value = GridData(iRow).no.PadLeft(3, "0")
            dvgData.Rows(iRow).Cells("dvgCName").Value = GridData(iRow).Name
            dvgData.Rows(iRow).Cells("dvgCFromValue").Value = CStr(GridData(iRow).ValueF)
            dvgData.Rows(iRow).Cells("dvgCToValue").Value = CStr(GridData(iRow).ValueT)
            dvgData.Rows(iRow).Cells("dvgCIndexNo").Value = CStr(GridData(iRow).IndexNo)
            ' Rows from range 1 (assortments 16–31) are hidden below user level 2; all other rows
            ' are shown.
            If GridData(iRow).Visble <> 1 OrElse GLB_UserLevel >= 2 Then
                dvgData.Rows(iRow).Visible = True
            Else
                dvgData.Rows(iRow).Visible = False  'L1権限では非表示
            End If
        Next
    End Sub
    '-----------------------------------------------------------------------------
    '機能:グリッドビューでShift+Tabキー処理のTab制御
    '受数：KeyDown : sender Object
    '　　                e     [in]イベント発信元データ
    '戻値：なし
    '-----------------------------------------------------------------------------
    Private Sub dvgData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dvgData.KeyDown
        Dim i As Integer

        ' Tab is handled from the first selected row. Shift+Tab on row 0 and Tab on the last row
        ' move focus out of the grid. Otherwise Shift+Tab selects the number cell of the row
        ' above, and Tab selects the To value cell of the same row.
        Select Case e.KeyCode
            Case Keys.Tab
                For i = 0 To dvgData.RowCount - 1
                    If dvgData.Rows(i).Selected Then
                        If e.Shift Then
                            If i = 0 Then
                                Call Me.SelectNextControl(Me.ActiveControl, False, True, True, True)
                            Else
                                dvgData.Rows(i - 1).Cells("dvgCNo").Selected = True
                                Exit For
                            End If
                        Else
                            If i = dvgData.RowCount - 1 Then
                                Call Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                            Else
                                dvgData.Rows(i).Cells("dvgCToValue").Selected = True
                                Exit For
                            End If
                        End If
                    End If
                Next
        End Select
    End Sub
    '-----------------------------------------------------------------------------
    '機能:グリッドビューでコントロールEnter時に１行目を選択状態にする
    '受数：Enter : sender Object
    '　　            e     [in]イベント発信元データ
    '戻値：なし
    '-----------------------------------------------------------------------------
    Private Sub dvgData_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles dvgData.Enter
        ' Row 0 always exists because of GetGridData; SelectSet then narrows the selection to that
        ' row's assortment cell.
        dvgData.Rows(0).Selected = True
        SelectSet()
    End Sub

    '-----------------------------------------------------------------------------
    '機能:グリッドビューで選択されているセルを背景色に設定する
    '戻値：TRUE
    '-----------------------------------------------------------------------------
    Private Function SelectSet() As Boolean
        ' Returns False only if selecting raises an exception; dvgData_Enter ignores the result.
        SelectSet = True
        Try
            Dim i As Integer
            For i = 0 To dvgData.RowCount - 1
                With dvgData.Rows(i)
                    If .Selected Then
                        .Cells("dvgCAssortment").Selected = True
                        Exit For
                    End If
                End With
            Next
        Catch ex As Exception
            SelectSet = False
        End Try
    End Function

    '-----------------------------------------------------------------------------
    '機能:小数点表示チェックに表示された場合の動作
    '戻値：なし
    '-----------------------------------------------------------------------------
    Private Sub cbxDspDecimal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxDspDecimal.CheckedChanged
        Dim Fmt As String
        Dim Dcnt As Integer
        Dim Desc As Integer
        ' Each row starts from the "#0" format and a scale of 1, which is what remains when the
        ' box is unchecked, so raw integers are shown. This relies on the grid having one row per
        ' GridData element, as GetGridData sets up.
        For i As Integer = 0 To GridData.Length - 1
            Fmt = "#0"
            GridData(i).Scale = 1
            If cbxDspDecimal.Checked Then
                ' The decimal count comes from DecimalPlaces when it is numeric, otherwise from
                ' the digits after the separator in IncreaseValue. Padding "#0." with zeros to
                ' Desc+3 characters adds Desc zeros, so Desc 2 gives "#0.00". For IncreaseValue
                ' "0.01", length 4 minus separator position 2 also gives 2.
                If IsNumeric(GridData(i).DecimalPlaces) Then
                    Desc = CInt(GridData(i).DecimalPlaces)
                    Fmt = Fmt & "."
                    Fmt = Fmt.PadRight(Desc + 3, "0")
                ElseIf InStr(GridData(i).IncreaseValue, DecimalSeparator) > 0 Then
                    Desc = GridData(i).IncreaseValue.Length - InStr(GridData(i).IncreaseValue, DecimalSeparator)
                    Fmt = Fmt & "."
                    Fmt = Fmt.PadRight(Desc + 3, "0")
                End If
                '
                If InStr(GridData(i).IncreaseValue, DecimalSeparator) > 0 OrElse _
                        IsNumeric(GridData(i).IncreaseValue) Then
                    GridData(i).Scale = CDbl(GridData(i).IncreaseValue)
                End If

            End If
            dvgData.Rows(i).Cells("dvgCFromValue").Value = Format(GetScalingValue(GridData(i).ValueF, GridData(i).Scale), Fmt)
            dvgData.Rows(i).Cells("dvgCToValue").Value = Format(GetScalingValue(GridData(i).ValueT, GridData(i).Scale), Fmt)

        Next
    End Sub

    '-----------------------------------------------------------------------------
    '機能:スケーリング計算
    '戻値：計算値
    '-----------------------------------------------------------------------------
    Private Function GetScalingValue(Value As Integer, Scaling As Double) As Double
        ' The product of the raw value and the scale, e.g. 1234 * 0.01 = 12.34.
        GetScalingValue = Value * Scaling
    End Function


    '-----------------------------------------------------------------------------
    '機能:保存ボタン処理
    '受数：click : sender Object
    '　　            e     [in]イベント発信元データ
    '戻値：なし
    '-----------------------------------------------------------------------------
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Dim FILENAME As String
        Dim BUF(1) As String    '表示内容ファイル書き込み用文字列
        Dim m As System.Threading.Mutex
        Dim msg, process As String
        Dim sw As Boolean


        Try

            ' The flag is cleared before the file dialog and checked after it, to catch
            ' communication that resumed while the dialog was open. The same check follows
            ' DefFil.FIL_SaveYame; in both cases the save is abandoned with a message chosen by
            ' connection type.
            com.ComResume = False
            FILENAME = FIL_SelectFile("prm", "write", F_FILTER_CSV)
            If FILENAME = "" Then
                Exit Sub
            End If

            ' 保存操作を行っている間にHostモジュールとの通信が確立した場合
            If com.ComResume Then

                If GLB_CommType = Glb0.EnumCommType.usewifi Then
                    ' Wifi通信の場合はケーブルの抜き挿しができないため、別の文言を出す
                    MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(rm.GetString("CommunicationResumeError"))
                End If
                Exit Sub
            End If

            com.ComResume = False
            ' A True result from DefFil.FIL_SaveYame ends the save without writing the comparison.
            sw = DefFil.FIL_SaveYame(FILENAME)
            If sw Then
                Exit Sub
            End If

            ' 保存操作を行っている間にHostモジュールとの通信が確立した場合
            If com.ComResume Then

                If GLB_CommType = Glb0.EnumCommType.usewifi Then
                    ' Wifi通信の場合はケーブルの抜き挿しができないため、別の文言を出す
                    MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(rm.GetString("CommunicationResumeError"))
                End If
                Exit Sub
            End If

        Catch ex As Exception                           '例外が発行された時の処理
            ' Any exception during these checks cancels the save without a message.
            Exit Sub
        End Try

        process = rm.GetString("DEFFIL_DEFFIL_FIL_PutDef_FileWrite").ToString     '処理：ファイル書き込み中	'20100512
        ' The writing status and the wait cursor are shown before the file contents are built.
        sw = True
        Call working(process, sw)


        'File組み上げ
        BUF(0) = "PARA COMP FROM," & FromSeriesMei & ",""" & txtCompareFrom.Text & """,,"
        BUF(1) = "PARA COMP TO," & ToSeriesMei & ",""" & txtCompareTo.Text & """,,"

        ' A named mutex, visible to other processes, serializes this write. If it is not acquired
        ' within 1000 ms, the file is not written and no message appears.
        m = New System.Threading.Mutex(False, Application.ProductName & "USerPRC")
        Try
            If m.WaitOne(1000, False) Then  'もし、他のユーザーがいるならば、待機する
                ' Unless the encoding resource names UTF-16, the UI culture is switched to en-US
                ' for the write and then set back to culture.
                If rm.GetString("EncordName").ToString <> "UTF-16" Then
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US", False)
                    process = m_ParaCompareIndex
                    ' The marker, the two header lines and SaveStrList (the header comment, then
                    ' one line per row) are written together; FIL_LoadStringList expects this
                    ' layout.
                    Call DefFil.FIL_SaveStringList(FILENAME, process, BUF, SaveStrList)
                    System.Threading.Thread.CurrentThread.CurrentUICulture = culture
                Else
                    process = m_ParaCompareIndex
                    Call DefFil.FIL_SaveStringList(FILENAME, process, BUF, SaveStrList)
                End If
                m.ReleaseMutex()
            End If

        Finally
            m.Close()
        End Try
    End Sub
    '------------------------------------------------------------------------
    '機能：処理中
    'パラメータ:
    'メッセージ=表示文字
    'SW = True:処理中 False:処理終了
    'リターン値:なし
    '------------------------------------------------------------------------
    Private Sub working(ByRef msg As String, ByRef SW As Boolean)
        ' An empty message leaves the status text unchanged; SW only selects the wait cursor or
        ' the default cursor.
        If msg = "" Then
        Else
            Call Panaterm.UpdStat(msg)
        End If
        If SW = True Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Else
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    '-------------------------------------------------------------------------------
    '機能：Drag & Drop
    '引数：sender    : EventSender
    '      e         : DragEventArgs
    '戻値：なし
    '-------------------------------------------------------------------------------
    Private Sub FrmParaParallelItiran_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragEnter

        ' Only a drag of exactly one file is accepted.
        If e.Data.GetDataPresent(DataFormats.FileDrop) AndAlso e.Data.GetData(DataFormats.FileDrop).Length = 1 Then
            e.Effect = DragDropEffects.All
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    '-------------------------------------------------------------------------------
    '機能：Drop時の処理
    '引数：sender    : Eventsender
    '      e         : DragEventArgs
    '戻値：なし
    '-------------------------------------------------------------------------------
    Private Sub FrmParaParallelItiran_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragDrop
        Activate()
        Dim fs() As String  ' ファイル名配列
        fs = e.Data.GetData(DataFormats.FileDrop, False)

        Dim msg, FileNam As String
        Dim sw As Boolean
        Try
            ' Dropping is off while the file is handled and is turned back on in Finally, whatever
            ' the outcome.
            Me.AllowDrop = False

            FileNam = fs(0)

            Dim Ext = System.IO.Path.GetExtension(FileNam)
            ' Only a ".csv" extension, in any letter case, is read.
            If Ext.ToLower <> ".csv" Then
                MsgBox(GLB15.rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different"), MsgBoxStyle.OkOnly, GLB15.rm.GetString("ReadError"))
                Exit Sub
            End If

            msg = GLB15.rm.GetString("FileLoading").ToString         '処理：ＣＳＶファイル読込中
            sw = True                                        '処理中
            Call working(msg, sw)

            '-----------------------------------------------
            '機能：ＣＳＶファイル（パラメータ一覧）読み込み
            'パラメータ:ファイル名
            'リターン値:True=正常、False=ファイル読込失敗
            '-----------------------------------------------
            If FIL_LoadStringList(FileNam) Then     'データの読込
                ' Unchecking shows the new rows as raw values. If the box was already unchecked,
                ' no CheckedChanged occurs, but GetGridData has already written raw values.
                cbxDspDecimal.Checked = False
                msg = GLB15.rm.GetString("FileReadingCompleted")
                sw = False
                Call working(msg, sw)
            Else
                msg = GLB15.rm.GetString("ReadingFailed")     '読み込みに失敗しました
                sw = False
                Call working(msg, sw)
            End If

        Catch ex As Exception
            msg = GLB15.rm.GetString("ReadingFailed").ToString     '読み込みに失敗しました
            sw = False
            Call working(msg, sw)

        Finally
            Me.AllowDrop = True
        End Try


    End Sub

    '-------------------------------------------------------------------------------
    '機能：ＣＳＶファイル読み込み
    '引数：FName    : In : ファイルパス
    '戻値：False=読み込み失敗
    '-------------------------------------------------------------------------------
    Private Function FIL_LoadStringList(ByRef FName As String) As Boolean
        Dim sr As StreamReaderEx = Nothing
        ' Returns False unless the whole file is read. GridData and the grid stay as they were on
        ' every failure path, but the two labels are already cleared if an exception occurs after
        ' the marker check.
        FIL_LoadStringList = False      '昇りPOINT　初期化
        Dim wkbuf(), wkbuf2 As String
        Try
            If Not My.Computer.FileSystem.FileExists(FName) Then
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG") & FName, 4)   'ログに記載
                Exit Try
            End If
            ' The encoding is named by a resource string, the same one CmdSave_Click checks before
            ' writing.
            sr = New StreamReaderEx(FName, System.Text.Encoding.GetEncoding(rm.GetString("EncordName")))
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName, 4)   'ログに記載
            Cursor.Current = Cursors.WaitCursor             'マウスカーソルを砂時計に

            ' The first meaningful line must start with the marker; GetDiscernment returns that
            ' first field untrimmed, so leading spaces make the check fail.
            wkbuf = GetDiscernment(sr)
            If wkbuf(0) <> m_ParaCompareIndex Then
                Exit Try
            End If

            Me.txtCompareFrom.Text = ""
            Me.txtCompareTo.Text = ""
            Dim GridC As New Generic.List(Of GridPara)
            Dim PARA_V As GridPara
            Dim SetW As Integer = 0
            ' Reads until an END line or the end of the file, which GetDiscernment reports as "CSV
            ' END". Header lines go to GetHeader and every other line goes to GetData.
            Do
                wkbuf = GetDiscernment(sr)
                Select Case wkbuf(0)
                    Case "CSV END", "END"   'CSVファイルが終わった
                        Exit Do
                    Case m_ParaFrom
                        wkbuf2 = ""     ' 初期化必須!!
                        GetHeader(wkbuf, FromSeriesMei, wkbuf2) 'ヘッダーとして必要な情報を取得する（接続中機種型式、接続中のID）
                        txtCompareFrom.Text = wkbuf2
                    Case m_ParaTo
                        wkbuf2 = ""     ' 初期化必須!!
                        GetHeader(wkbuf, ToSeriesMei, wkbuf2) 'ヘッダーとして必要な情報を取得する（接続中機種型式、接続中のID）
                        txtCompareTo.Text = wkbuf2
                    Case Else
                        ' Reset to a default structure so that nothing from the previous row, such
                        ' as Scale, carries into the next one.
                        PARA_V = Nothing
                        If GetData(wkbuf, PARA_V) Then
                            PARA_V.IndexNo = SetW
                            ' File rows get an increment of "1" and no decimal places, so the
                            ' decimal display shows them unscaled; IndexNo is renumbered from 0 in
                            ' file order.
                            PARA_V.IncreaseValue = 1
                            PARA_V.DecimalPlaces = 0
                            SetW += 1
                            GridC.Add(PARA_V)
                        End If
                End Select
            Loop
            GridData = GridC.ToArray
            Call GetGridData()  'グリッドデータを表画面に表示する
            ' The header is rebuilt from the labels just read from the file, so a later save keeps
            ' them.
            If Not SaveStrList Is Nothing Then SaveStrList(0) = GetHeaderStr()
            FIL_LoadStringList = True   'すべて終わり
        Catch ex As Exception
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG") & FName, 4)   'ログに記載
        Finally
            If Not sr Is Nothing Then
                sr.Close()          'ストリームを閉じる
                sr.Dispose()
            End If
            Cursor.Current = Cursors.Default    'マウスカーソルを元に戻す
        End Try
    End Function

    '-------------------------------------------------------------------------------
    '機能：取り込むべく空白行等の識別処理
    '引数：sr    : In : ストリームリーダー
    '戻値なし
    '-------------------------------------------------------------------------------
    Private Function GetDiscernment(ByRef sr As StreamReaderEx) As String()
        ' Returns the comma-split fields of the next line whose first field, trimmed, is neither
        ' empty nor starts with "#". An END or CSV END line comes back as that single trimmed
        ' word. End of file, or an exception, gives a single "CSV END", which ends the caller's
        ' loop. Other lines keep their fields untrimmed.
        Dim wks() As String
        Try
            ' Checked before reading, so a finished stream returns the end marker without
            ' attempting a read.
            If sr.getEof Then           'ファイルの終了処理
                ReDim wks(0)
                wks(0) = "CSV END"
                Exit Try
            End If
            Do
                Dim wk As String
                wk = sr.LineInput()     '1行ずつ読込込み
                wks = Split(wk, ",") '区切り文字は　"、" 
                wk = Trim(wks(0))       '前スペース削除（必須）
                If wk = "" OrElse wk.Substring(0, 1) = "#" Then        'コメント「#分類」・空白行は解析不要
                Else                        '解析（有意義情報）
                    If wk <> "CSV END" AndAlso wk <> "END" Then
                        Exit Try
                    End If
                    ReDim wks(0)
                    wks(0) = wk
                    Exit Try
                End If
            Loop Until sr.getEof
            ReDim wks(0)
            wks(0) = "CSV END"
        Catch ex As Exception
            ReDim wks(0)
            wks(0) = "CSV END"
        End Try
        Return wks
    End Function

    '-------------------------------------------------------------------------------
    '機能：行全体から左端カンマを除き、必要な情報のみ整理する
    '引数：カンマ分けされた文字列(左から左記、ヘッダー、ヘッダー（値）
    '戻値：整理された文字列
    '-------------------------------------------------------------------------------
    Private Sub GetHeader(ByRef GetItem() As String, ByRef SeriesMei As String, ByRef FileName As String)
        ' Field 1 is the series name, and the file name starts at field 2. A name starting with a
        ' quote loses its first and last quote. While no closing quote is found, the following
        ' fields are appended with the comma restored. An unquoted name is taken as is. Finally hands
        ' back whatever was built, even after an error.
        Dim i, j, LastQuote As Integer
        ' Example: PARA COMP FROM,S1,"a,b.prm5",, splits into six fields. S1 becomes SeriesMei,
        ' and the opening quote starts the name "a". The next field is appended as a,b.prm5 with
        ' its closing quote removed, and the next pass stops. A line with fewer than two fields
        ' leaves SeriesMei unchanged and returns an empty name.
        Dim buf As String = ""
        Try
            j = 0
            For i = 1 To GetItem.Length - 1
                Select Case j
                    Case 0 '型式
                        SeriesMei = Trim(GetItem(i))
                        j += 1
                    Case 1 'ファイル名の判定
                        buf = LTrim(GetItem(i))
                        If buf.Length > 0 AndAlso buf.Substring(0, 1) = """" Then
                            '第1要素が「"」で始まる場合、第1要素から文字列を取り出して連結する
                            buf = buf.Substring(1)
                            LastQuote = buf.LastIndexOf("""")
                            If LastQuote >= 0 Then
                                '文字列内に「"」が存在する場合
                                buf = buf.Remove(LastQuote, 1)
                                ' Adding 2 jumps straight to the stop state when the closing quote
                                ' is in the same field.
                                j += 2
                            Else
                                j += 1
                            End If
                        Else
                            '第1要素に「"」が存在しない場合、バグ修正として読み込み処理は終了する
                            j += 2
                        End If
                    Case 2 'ファイル名のスペース対応
                        ' Each further field is appended with its comma restored, until one
                        ' contains a quote; that quote is removed and parsing stops.
                        buf &= "," & GetItem(i)
                        LastQuote = buf.LastIndexOf("""")
                        If LastQuote >= 0 Then
                            buf = buf.Remove(LastQuote, 1)
                            j += 1
                        End If
                    Case Else
                        Exit For    'パフォーマンス改善
                End Select
            Next
        Finally
            FileName = buf
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '機能：データ抽出で必要な情報を取得する
    '(1)分類・番号をアトリビュートに合わせる
    '(2)数値・小数点以下桁数・増減位置（これが文字列変換の妥当性検証に必要）
    '引数：sr    : In : ストリームリーダー
    '戻値なし
    '-------------------------------------------------------------------------------
    Private Function GetData(ByRef GetItem() As String, ByRef gData As GridPara) As Boolean
        ' Returns True only when all four fields parse within range and GLB_ParaMenu has a
        ' non-empty name for the entry. Any failure exits early with Name left empty, so the
        ' caller drops the line. Example: "3,12,100,200" gives assortment "3", Visble 0, no "12",
        ' ValueF 100 and ValueT 200.
        Dim value As Integer
        GetData = False
        gData.Name = ""
        For i As Integer = 0 To GetItem.Length - 1
            Select Case i
                Case 0
                    If Not Integer.TryParse(Trim(GetItem(i)), value) Then Exit For
                    ' The assortment sets Visble by the same ranges as MakeGridData: 15 or less
                    ' gives 0, 16–31 gives 1, and 32–76 gives 2. Anything above 76 drops the line.
                    If value <= 15 Then
                        gData.Visble = 0
                    ElseIf value <= 31 Then
                        gData.Visble = 1
                    ElseIf value <= 76 Then
                        gData.Visble = 2
                    Else
                        Exit For
                    End If
                    gData.assortment = value.ToString
                Case 1
                    ' Numbers above 256 drop the line.
                    If Not Integer.TryParse(Trim(GetItem(i)), value) OrElse value > 256 Then Exit For
                    gData.no = value.ToString
                Case 2
                    If Not Integer.TryParse(Trim(GetItem(i)), gData.ValueF) Then Exit For
                Case 3
                    If Not Integer.TryParse(Trim(GetItem(i)), gData.ValueT) Then Exit For
                    ' The name is looked up in GLB_ParaMenu rather than taken from the file's "#"
                    ' field; the assortment and number strings are converted back to integer
                    ' indexes here.
                    gData.Name = GLB_ParaMenu(gData.assortment, gData.no).Name  'パラメータ名は登録ファイルから設定するため、無効なパラメータがファイルにあっても妥当なデータとして扱うが表示はされないように仕様統一する
                Case Else
                    Exit For    'パフォーマンス改善
            End Select
        Next
        If gData.Name <> "" Then GetData = True
    End Function
End Class
End Namespace
