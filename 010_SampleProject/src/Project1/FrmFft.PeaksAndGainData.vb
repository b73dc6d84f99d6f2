' Implements the FFT form's cursor peak and dip search, scrollbar routing, connection-state
' handling and loading of the FFT tuning gain data. The peak and dip searches read GGD.YBuf and
' move the HScrCsr cursor. The cursor's scrollbar value is kept as 1000 times the base-10 log of a
' buffer index, so a value of 2000 means index 100. Gain data is read in three steps.
' CSV_GetGainData skips the read once Glb0.LoadF.FRTuning is set. CSV_GetGainParamData walks the
' workbook section by section. GetData stores each row in the GLB_FftTuning* globals chosen by the
' current section keyword.
Option Strict Off
Option Explicit On
Imports BlockEditor2
Imports FFTTUNING.FFTTUNING.net.Element
Imports Minas6Comm
Imports Minas6Comm.Axis
Imports Minas6Comm.Control

Namespace Project1
Partial Friend Class FrmFft
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hill-climbs from the cursor to a nearby maximum of GGD.YBuf. The start index is
    ''' 10^(HScrCsr.Value/1000), so a value of 2500 starts at index 316. It then tests a step of 3,
    ''' then 2, then 1, with 11 tries per step size. The cursor can therefore move by at most
    ''' 33+22+11 = 66 indices in total. Returns the final index.
    ''' </summary>
    Private Function LocalPeakF() As Short
        Dim ipk As Short
        Dim k As Short               'カーソル間の最大値インデックス
        Dim i As Short            'カーソル間の最大値インデックス
        Dim i1 As Short             '最大値インデックス
        Dim ix As Short
        Dim m0 As Short               'カーソル
        Dim iHaba As Short

        '最大値インデックス
        m0 = CShort(10 ^ (HScrCsr.Value / 1000))
        ' Coarse steps come first to get past small ripples, and the final unit steps settle on
        ' the exact local top.
        For iHaba = 3 To 1 Step -1
            For ipk = 0 To 10
                i = CShort(m0 - iHaba)
                k = CShort(m0 + iHaba)
                ' The probe indices are clamped to the plotted range Hajime..Owari, so near an
                ' edge both probes can land on the same index.
                If i < GGD.Hajime Then i = GGD.Hajime
                If k > GGD.Owari Then k = GGD.Owari

                ' Only the higher of the two neighbours is a candidate. On a tie the lower-index
                ' probe is chosen.
                If GGD.YBuf(k) > GGD.YBuf(i) Then
                    i1 = k
                Else
                    i1 = i
                End If

                ' The move is made only when the neighbour is strictly higher, so on a flat top m0
                ' stays where it is and the remaining tries do nothing.
                If GGD.YBuf(i1) > GGD.YBuf(m0) Then
                    m0 = i1
                End If

                ' The scrollbar is resynchronised after every try so the cursor follows the
                ' search. The upper clamp Maximum - LargeChange + 1 is the highest value a user
                ' can reach by scrolling. For example, Maximum 3000 with LargeChange 10 caps the
                ' value at 2991.
                ix = CShort(UTY_Log10(m0) * 1000)
                If ix < HScrCsr.Minimum Then ix = CShort(HScrCsr.Minimum)
                If ix > HScrCsr.Maximum - HScrCsr.LargeChange + 1 Then ix = CShort(HScrCsr.Maximum - HScrCsr.LargeChange + 1)
                HScrCsr.Value = ix


            Next ipk
        Next iHaba
        ' The returned index is not clamped, although the scrollbar value written above is.
        LocalPeakF = m0
    End Function

    ''' <summary>
    ''' The mirror of LocalPeakF. It descends from the cursor's index to a nearby minimum of
    ''' GGD.YBuf, trying steps of 3, 2 and 1 with 11 tries each.
    ''' </summary>
    Private Function LocalDipF() As Short
        Dim ipi As Short
        Dim k As Short               'カーソル間の最小値インデックス
        Dim i As Short            'カーソル間の最小値インデックス
        Dim ip As Short             '最小値インデックス
        Dim ix As Short
        Dim m0 As Short               'カーソル
        Dim iHaba As Short

        '最小値インデックス
        m0 = CShort(10 ^ (HScrCsr.Value / 1000))

        For iHaba = 3 To 1 Step -1
            For ipi = 0 To 10
                i = CShort(m0 - iHaba)
                k = CShort(m0 + iHaba)
                If i < GGD.Hajime Then i = GGD.Hajime
                If k > GGD.Owari Then k = GGD.Owari

                ' The lower neighbour by value wins. When the values are equal, the lower-index
                ' probe is taken.
                If GGD.YBuf(k) < GGD.YBuf(i) Then
                    ip = k
                Else
                    ip = i
                End If

                ' The cursor moves only on a strictly lower value, so a flat bottom stops the
                ' descent.
                If GGD.YBuf(ip) < GGD.YBuf(m0) Then
                    m0 = ip
                End If

                ix = CShort(UTY_Log10(m0) * 1000)
                If ix < HScrCsr.Minimum Then ix = CShort(HScrCsr.Minimum)
                If ix > HScrCsr.Maximum - HScrCsr.LargeChange + 1 Then ix = CShort(HScrCsr.Maximum - HScrCsr.LargeChange + 1)
                HScrCsr.Value = ix

            Next ipi
        Next iHaba
        LocalDipF = m0
    End Function

    ''' <summary>
    ''' The option buttons pick the search scope: OptAll uses MaxDipF/MaxPeakF and OptLoc uses the
    ''' local hill-climb. ChkPeak picks peak or dip. If neither option is checked, or ChkPeak is
    ''' indeterminate, Sreg keeps its default of 0.
    ''' </summary>
    Private Sub CmdPeak_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdPeak.Click
        Dim Sreg As Short
        Dim ret As Short

        If OptAll.Checked Then
            Select Case ChkPeak.CheckState
                Case CheckState.Unchecked          'Dip
                    Sreg = MaxDipF()
                Case CheckState.Checked       'peak
                    Sreg = MaxPeakF()
            End Select
        End If

        If OptLoc.Checked Then
            Select Case ChkPeak.CheckState
                Case CheckState.Unchecked          'Dip
                    Sreg = LocalDipF()
                Case CheckState.Checked       'peak
                    Sreg = LocalPeakF()
            End Select
        End If

        ' The found index is mapped back onto the scrollbar's log scale, as 1000 times UTY_Log10
        ' of the index, and clamped the same way as in the search loops.
        ret = CShort(UTY_Log10(Sreg) * 1000)
        If ret < HScrCsr.Minimum Then ret = CShort(HScrCsr.Minimum)
        If ret > HScrCsr.Maximum - HScrCsr.LargeChange + 1 Then ret = CShort(HScrCsr.Maximum - HScrCsr.LargeChange + 1)
        HScrCsr.Value = ret

    End Sub

    ''' <summary>
    ''' The button caption is loaded from the resource manager. Any state other than Checked,
    ''' including Indeterminate, shows the dip text.
    ''' </summary>
    Private Sub ChkPeak_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkPeak.CheckStateChanged
        Dim mstr As String
        If ChkPeak.CheckState = CheckState.Checked Then
            mstr = rm.GetString("FrmFFT_FrmFFT_ChkPeak_CheckStateChanged_peak").ToString
            CmdPeak.Text = mstr
        Else
            mstr = rm.GetString("FrmFFT_FrmFFT_ChkPeak_CheckStateChanged_dip").ToString
            CmdPeak.Text = mstr
        End If
    End Sub

    ''' <summary>
    ''' Both graph areas move up by the scroll amount while keeping a fixed 2600-unit gap between
    ''' them. For example, a scroll value of 200 puts GGD at 300 and PGD at 2900.
    ''' </summary>
    Private Sub VScrool_Change(ByVal newScrollValue As Integer)
        GGD.Top = 500 - newScrollValue
        PGD.Top = 3100 - newScrollValue
        Call RefreshGraph()
    End Sub

    ''' <summary>
    ''' Dragging and releasing the thumb both end up in the same layout update.
    ''' </summary>
    Private Sub VScrool_Scroll_Renamed(ByVal newScrollValue As Integer)
        VScrool_Change(newScrollValue)

    End Sub

    ''' <summary>
    ''' Only thumb dragging and the end of a scroll are passed on. Other scroll event types, such as
    ''' arrow clicks, are not handled here.
    ''' </summary>
    Private Sub HScrCsr_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles HScrCsr.Scroll
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.ThumbTrack
                HScrCsr_Scroll_Renamed(eventArgs.NewValue)
            Case System.Windows.Forms.ScrollEventType.EndScroll
                HScrCsr_Change(eventArgs.NewValue)
        End Select
    End Sub

    ''' <summary>
    ''' Thumb dragging and the end of a scroll both call VScrool_Change. Other scroll event types
    ''' are ignored.
    ''' </summary>
    Private Sub VScrool_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VScrool.Scroll
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.ThumbTrack
                VScrool_Scroll_Renamed(eventArgs.NewValue)
            Case System.Windows.Forms.ScrollEventType.EndScroll
                VScrool_Change(eventArgs.NewValue)
        End Select
    End Sub

    ''' <summary>
    ''' Stops tooltips from appearing over disabled controls.
    ''' </summary>
    Private Sub ToolTip1_Popup(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        Try
            ' Enabled is read through late binding, which Option Strict Off allows. If the window
            ' has no such member or the call fails, the exception is swallowed and the tooltip
            ' still shows.
            If CObj(e.AssociatedWindow).enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception
            'Nop
        End Try
    End Sub

    ''' <summary>
    ''' Acts only while this form is visible. It forwards the error to the measurement and analysis
    ''' child forms that exist. When PVT_ParaPopFlg is set, it also calls PMT_Push(0), which
    ''' ConnectResume pairs with PMT_Pop(0).
    ''' </summary>
    Public Sub ConnectError()
        If MyClass.Visible = True Then
            If Not FrmSokuTei Is Nothing Then
                FrmSokuTei.ConnectError()
            End If
            If Not FrmKaiSeki Is Nothing Then
                FrmKaiSeki.ConnectError()
            End If
            If PVT_ParaPopFlg = True Then
                PMT_Push(0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' This is not gated on visibility, so the pop happens whenever the flag is set, even if
    ''' ConnectError skipped the push.
    ''' </summary>
    Public Sub ConnectResume()
        If PVT_ParaPopFlg = True Then
            PMT_Pop(0)
            PMT_SetUserUse(True)
        End If
    End Sub
    ''' <summary>
    ''' Disables the measurement, analysis and mode-selection controls while the form is visible.
    ''' Nothing in this file enables them again.
    ''' </summary>
    Public Sub ConnectEnd()
        If MyClass.Visible = True Then
            SokuTei.Enabled = False
            MnuSokuTei.Enabled = False
            MesureGet.Enabled = False
            Kaiseki.Enabled = False
            MnuKaiseki.Enabled = False
            FramMode.Enabled = False
            RadioMode0.Enabled = False
            RadioMode1.Enabled = False
            RadioMode2.Enabled = False
            RadioMode3.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Cancels opening a drop-down whose owner menu item is disabled. If the sender is not a
    ''' ToolStripDropDown, or the drop-down has no owner item, e.Cancel is left unchanged.
    ''' </summary>
    Private Sub DropDown_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim mdd As ToolStripDropDown
        mdd = TryCast(sender, ToolStripDropDown)
        If mdd Is Nothing = False Then
            If mdd.OwnerItem Is Nothing = False Then
                e.Cancel = Not mdd.OwnerItem.Enabled
            End If
        End If
    End Sub

    ''' <summary>
    ''' The base file name that CSV_GetGainData's callers pass in. The file is resolved to
    ''' ini\def\GainData.XLS.
    ''' </summary>
    Private Const m_GainFileIndex As String = "GainData"

    ''' <summary>
    ''' Section header texts matched against the first cell of each row. A match switches which
    ''' global GetData fills with the rows that follow.
    ''' </summary>
    Private Const m_FftTuningInputParameter As String = "FFTTUNING INPUT PARAMETER"
    Private Const m_FftTuningInformation As String = "FFTTUNING INFORMATION"
    Private Const m_FftTuningInitialize As String = "FFTTUNING INITIALIZE"
    Private Const m_FftTuningOutputParameter As String = "FFTTUNING OUTPUT PARAMETER"
    Private Const m_FftTuningAboidParameter As String = "FFTTUNING ABOID PARAMETER"

    '----------------------------------------------------------------------------
    '                       ゲインデータＣＳＶデータ取得ルーチン
    '   機能：アプリケーションが所持するデータをＣＳＶファイルから取得する
    '                                           （データの有無を確認する）
    '   戻値：TRUE:データあり　FALSE:データなし
    '   備考：Glb0.LoadF.FRTuningに判定ＯＫで書き込み呼び出し元でクリアする
    '----------------------------------------------------------------------------
    Private Function CSV_GetGainData(ByRef FName As String) As Boolean
        ' When the flag is already set, the function returns True without touching the file or the
        ' globals.
        CSV_GetGainData = False
        ' The flag is set only after a successful parse, so a failed read is retried on the next
        ' call.
        If Not Glb0.LoadF.FRTuning Then
            Dim FullPath As String
            ' e.g. FName "GainData" reads ini\def\GainData.XLS under the application data path.
            FullPath = UTY_AppDataFullPath("ini\def\" + FName + ".XLS").ToString
            ' A False result leaves the flag clear and returns False.
            If False = CSV_GetGainParamData(FullPath) Then
                Exit Function
            End If
            Glb0.LoadF.FRTuning = True
        End If
        CSV_GetGainData = True
    End Function

    '----------------------------------------------------------------------------
    '   機能：ゲインデータＣＳＶデータファイルから取得する
    '         取得したデータを全て更新する
    '   備考：
    '----------------------------------------------------------------------------
    Private Function CSV_GetGainParamData(ByRef FName As String, Optional ByRef EncordChange As Boolean = False) As Boolean
        ' The parser object is late bound, so its method names are resolved at run time.
        Dim KeyWord As String, KeyCSVend As String, KeyEnd As String
        Dim Status As String
        Dim i As Integer
        Dim GetItem() As String
        Dim Obj = Nothing
        '
        KeyWord = "GainData"
        KeyCSVend = "CSV END"
        KeyEnd = "END"
        ' The result stays False on every early exit and on any exception. It becomes True only
        ' after the parse loop ends.
        CSV_GetGainParamData = False
        Try
            Err.Clear()
            'ファイル存在チェック
            If My.Computer.FileSystem.FileExists(FName) = False Then
                ' If the file is missing, GLB_ReGetDefFilePath is given a chance with the ByRef
                ' name. When it fails, the name is logged and the load is abandoned.
                If GLB_ReGetDefFilePath(FName) = False Then
                    Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString + FName, 4)
                    Exit Function
                End If
            End If
            'ファイルオープン
            Obj = New XlsFieldParser
            ' An open failure or a sheet-list failure returns False without logging.
            If Obj.XLSOpen(FName) = False Then Exit Function
            If Obj.GetSheetNemeList() = False Then Exit Function
            If Err.Number <> 0 Then
                Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString + FName, 4)
                Exit Function
            Else
                Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString + FName, 4)
            End If
            ' The wait cursor is shown during parsing and set back to the default after the Try
            ' block.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            If Err.Number <> 0 Then Exit Function

            '初期化
            GLB_FftTuningInputParameter.Initialize()
            ' Each list is reset to one initialised element with a count of 0. GetData then reuses
            ' element 0 for the first row, so the array length stays equal to the count once rows
            ' exist.
            ReDim GLB_FftTuningInformation(0)
            GLB_FftTuningInformationCount = 0 'インクリメント
            GLB_FftTuningInformation(0).Initialize()

            ReDim GLB_FftTuningInitialize(0)
            GLB_FftTuningInitializeCount = 0 'インクリメント
            GLB_FftTuningInitialize(0).Initialize()

            ReDim GLB_FftTuningOutputParameter(0)
            GLB_FftTuningOutputParameterCount = 0 'インクリメント
            GLB_FftTuningOutputParameter(0).Initialize()

            ReDim GLB_FftTuningAboidParameter(0)
            GLB_FftTuningAboidParameterCount = 0 'インクリメント
            GLB_FftTuningAboidParameter(0).Initialize()

            'データを見つける

            Status = ""
            ' On the first pass, and after END or CSV END, the parser is asked for the next group
            ' keyword. After a section header (status F), the header text itself becomes the
            ' keyword and no new group is requested.
            Do
                ' A keyword of CSV END ends the whole parse.
                If Status <> "F" Then
                    If "CE" = Status Then
                        Exit Do 'CSV END
                    End If
                    KeyWord = Obj.GetDataDiscernment()
                    If Err.Number <> 0 Then Exit Do
                    If KeyWord = KeyCSVend Then Exit Do 'CSV END
                End If
                Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString + KeyWord, 1)

                'データを読む
                Status = ""
                ' Reads rows until END, CSV END or a new section header. Every other row is passed
                ' to GetData under the current keyword.
                Do
                    GetItem = Obj.ReadFields()
                    ' Only the first cell is tested, so the rest of a marker row is ignored.
                    If GetItem(0) = KeyEnd Then Status = "E"         'データなし
                    If GetItem(0) = KeyCSVend Then Status = "CE"     'CSV ENDがきた
                    If GetItem(0) = m_FftTuningInputParameter Then Status = "F"
                    If GetItem(0) = m_FftTuningInformation Then Status = "F"
                    If GetItem(0) = m_FftTuningInitialize Then Status = "F"
                    If GetItem(0) = m_FftTuningOutputParameter Then Status = "F"
                    If GetItem(0) = m_FftTuningAboidParameter Then Status = "F"

                    ' The header row itself is not stored. Its text becomes p_Type for the rows
                    ' after it.
                    If Status = "F" Then
                        KeyWord = GetItem(0)
                        Exit Do
                    End If
                    If Status = "E" OrElse Status = "CE" Then Exit Do
                    ' Rows under a keyword that matches no section constant are read but stored
                    ' nowhere, because GetData's Select has no case for them.
                    Call GetData(GetItem, i, KeyWord)

                    If Err.Number <> 0 Then Exit Do
                Loop
                ' The status is cleared so that the next outer pass asks the parser for a new
                ' group.
                If Status = "CE" Then Status = ""
            Loop
            CSV_GetGainParamData = True

        Catch ex As Exception
            CSV_GetGainParamData = False
        Finally
            ' The parser is closed and disposed whenever it was created, including after early
            ' exits and exceptions.
            If IsNothing(Obj) = False Then
                Obj.Close()
                Obj.Dispose()
            End If
        End Try

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Function

    '----------------------------------------------------------------------------
    '   機能：項目から表示データを取得する、設定する
    '   Ｉ／Ｆ  ：GetItem   String ()   I  データバッファ
    '           ：i         Integer     O  読み込んだ項目数
    '           ：p_Type    String      I  抜き出すデータの種類
    '           ：Write     Boolean     I  True:データ読み込みの時
    '   戻値：なし
    '   備考：
    '----------------------------------------------------------------------------
    Private Sub GetData(ByRef GetItem() As String, ByRef i As Integer, ByVal p_Type As String, Optional ByRef Write As Boolean = True)
        ' Copies at most the first four cells of one row into the global chosen by p_Type. Extra
        ' cells are ignored, and missing cells keep the Initialize defaults. i returns the number
        ' of cells, or 0 on failure.
        Dim j, m As Integer
        Dim k As Integer
        Dim n As Integer

        n = 0
        Try
            m = CInt(GetItem.Length)

            ' With an empty row nothing is stored and i comes back 0.
            If m <= 0 Then
                Exit Try
            End If
            j = m - 1                     '配列インデックス番号は０～項目数－１を求める

            ' When Write is False nothing is stored, but i still receives the cell count.
            If Write = True Then
                Select Case p_Type
                    Case m_FftTuningInputParameter
                        ' Input parameter data is a single record that is reset on every row, so
                        ' the last row of that section wins.
                        GLB_FftTuningInputParameter.Initialize()
                        For k = 0 To j
                            Select Case k
                                '4行目以降の対象を変数GLB_FftTuningInputParameterに戻す
                                Case 0
                                    '4行目　コメント　
                                    GLB_FftTuningInputParameter.Comment = Trim(GetItem(k))
                                Case 1
                                    '4行目　分類　
                                    If IsNumeric(GetItem(k)) Then
                                        GLB_FftTuningInputParameter.Bunrui = CShort(GetItem(k))
                                    End If
                                Case 2
                                    '4行目　No　
                                    If IsNumeric(GetItem(k)) Then
                                        GLB_FftTuningInputParameter.No = CShort(GetItem(k))
                                    End If
                                Case 3
                                    '4行目　値　
                                    If IsNumeric(GetItem(k)) Then
                                        GLB_FftTuningInputParameter.Scaling = CDbl(GetItem(k))
                                    End If
                            End Select
                        Next
                    Case m_FftTuningInformation                                                 'FFTtuning情報
                        ' Grows the array to index Count. Because of the reset, the first row
                        ' reuses element 0 and the second row makes the length 2, so length and
                        ' count stay equal.
                        ReDim Preserve GLB_FftTuningInformation(GLB_FftTuningInformationCount)  '配列を増やす
                        GLB_FftTuningInformation(GLB_FftTuningInformationCount).Initialize()    '初期化
                        For k = 0 To j
                            Select Case k
                                Case 0
                                    'コメント　
                                    GLB_FftTuningInformation(GLB_FftTuningInformationCount).Comment = Trim(GetItem(k))
                                Case 1
                                    'Value　
                                    GLB_FftTuningInformation(GLB_FftTuningInformationCount).Value = Trim(GetItem(k))

                            End Select
                        Next
                        ' The count advances only after the row is fully stored. If a conversion
                        ' throws, the same slot is overwritten by the next row of this section.
                        GLB_FftTuningInformationCount = GLB_FftTuningInformationCount + 1
                    Case m_FftTuningInitialize                                                 'FFTTuning初期化用
                        ReDim Preserve GLB_FftTuningInitialize(GLB_FftTuningInitializeCount)  '配列を増やす
                        GLB_FftTuningInitialize(GLB_FftTuningInitializeCount).Initialize()    '初期化
                        For k = 0 To j
                            Select Case k
                                Case 0
                                    'コメント　
                                    GLB_FftTuningInitialize(GLB_FftTuningInitializeCount).Comment = Trim(GetItem(k))
                                Case 1
                                    '分類　
                                    If IsNumeric(GetItem(k)) Then
                                        GLB_FftTuningInitialize(GLB_FftTuningInitializeCount).Bunrui = CShort(GetItem(k))
                                    End If
                                Case 2
                                    'No　
                                    If IsNumeric(GetItem(k)) Then
                                        GLB_FftTuningInitialize(GLB_FftTuningInitializeCount).No = CShort(GetItem(k))
                                    End If
                                Case 3
                                    '値　
                                    If IsNumeric(GetItem(k)) Then
                                        ' CInt uses banker's rounding, so "2.5" becomes 2 and
                                        ' "3.5" becomes 4.
                                        GLB_FftTuningInitialize(GLB_FftTuningInitializeCount).Value = CInt(GetItem(k))
                                    End If
                            End Select
                        Next
                        GLB_FftTuningInitializeCount = GLB_FftTuningInitializeCount + 1
                    Case m_FftTuningOutputParameter                                                 'FFTtuning出力パラメータ用
                        ReDim Preserve GLB_FftTuningOutputParameter(GLB_FftTuningOutputParameterCount)  '配列を増やす
                        GLB_FftTuningOutputParameter(GLB_FftTuningOutputParameterCount).Initialize()    '初期化
                        For k = 0 To j
                            Select Case k
                                Case 0
                                    'コメント　
                                    GLB_FftTuningOutputParameter(GLB_FftTuningOutputParameterCount).Comment = Trim(GetItem(k))
                                Case 1
                                    '分類　
                                    If IsNumeric(GetItem(k)) Then
                                        GLB_FftTuningOutputParameter(GLB_FftTuningOutputParameterCount).Bunrui = CShort(GetItem(k))
                                    End If
                                Case 2
                                    'No　
                                    If IsNumeric(GetItem(k)) Then
                                        GLB_FftTuningOutputParameter(GLB_FftTuningOutputParameterCount).No = CShort(GetItem(k))
                                    End If
                                Case 3
                                    '値　
                                    If IsNumeric(GetItem(k)) Then
                                        GLB_FftTuningOutputParameter(GLB_FftTuningOutputParameterCount).Scaling = CDbl(GetItem(k))
                                    End If
                            End Select
                        Next
                        GLB_FftTuningOutputParameterCount = GLB_FftTuningOutputParameterCount + 1
                    Case m_FftTuningAboidParameter                                                 'FFTtuningアボイドパラメータ用
                        ' The avoid records have no comment column. Their cells are type, number,
                        ' value and kind, in that order.
                        ReDim Preserve GLB_FftTuningAboidParameter(GLB_FftTuningAboidParameterCount)  '配列を増やす
                        GLB_FftTuningAboidParameter(GLB_FftTuningAboidParameterCount).Initialize()    '初期化
                        For k = 0 To j
                            Select Case k
                                Case 0
                                    '種別　
                                    If IsNumeric(GetItem(k)) Then
                                        GLB_FftTuningAboidParameter(GLB_FftTuningAboidParameterCount).Assort = CShort(GetItem(k))
                                    End If
                                Case 1
                                    'No　
                                    If IsNumeric(GetItem(k)) Then
                                        GLB_FftTuningAboidParameter(GLB_FftTuningAboidParameterCount).No = CShort(GetItem(k))
                                    End If
                                Case 2
                                    '値　
                                    If IsNumeric(GetItem(k)) Then
                                        GLB_FftTuningAboidParameter(GLB_FftTuningAboidParameterCount).Value = CDbl(GetItem(k))
                                    End If
                                Case 3
                                    '種類　
                                    If IsNumeric(GetItem(k)) Then
                                        GLB_FftTuningAboidParameter(GLB_FftTuningAboidParameterCount).Kind = CInt(GetItem(k))
                                    End If
                            End Select
                        Next
                        GLB_FftTuningAboidParameterCount = GLB_FftTuningAboidParameterCount + 1
                End Select
            End If
            ' A completed row reports its full cell count, even when p_Type matched no section.
            n = m
            Exit Try

        Catch ex As Exception
            ' For example, CShort("40000") overflows and lands here. The row is dropped and i
            ' becomes 0.
            n = 0
        Finally
            ' i is written in Finally, so the caller always gets either the cell count or 0.
            i = n
        End Try
    End Sub

End Class
End Namespace
