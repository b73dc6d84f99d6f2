' Turns measured-item settings and waveform data into the text of printed grid cells, and draws
' the comment box of a waveform printout. It also declares the structures for measurement
' conditions, per-group display data, print layout, and cursor and zoom settings.
' GetCurGridFactorText finds the signal by its number, either in the current measurement (i = 0)
' or in reference i - 1. Its columns 7 to 9 reuse the module fields that column 6 passes to Scan.
' DrawCommentText draws from the running Y offset, which it advances for its caller. The array
' fields of MesCond and WavGrpDat stay Nothing until their Initialize is called.
Option Strict Off
Option Explicit On
Namespace Project1
Partial Module WGD

    ''' <summary>
    ''' Returns the text of one grid cell: j indexes GLB_GrpMsrItm, k is the column kind and i
    ''' selects the waveform (0 is the current data, n is reference n - 1). A lookup that finds no
    ''' matching MesNo leaves the empty string.
    ''' </summary>
    Private Function GetCurGridFactorText(ByRef PRD As PRD.PRDev, i As Integer, j As Short, k As Short) As String
        Dim ColText As String = ""
        ' Uses as many decimals as Scaling shows after the separator. For example, Scaling "0.01"
        ' with "." gives InStr 2 and pad width 4 - 2 + 3 = 5, so "#0." becomes "#0.00". Without a
        ' separator it stays "#0", which shows whole numbers.
        Dim ColTextFormat As String = "#0"
        If InStr(GLB_GrpMsrItm(j).Scaling, GLB15.DecimalSeparator) > 0 Then
            ColTextFormat = ColTextFormat & "."
            ColTextFormat = ColTextFormat.PadRight(CStr(GLB_GrpMsrItm(j).Scaling).Length - InStr(GLB_GrpMsrItm(j).Scaling, GLB15.DecimalSeparator) + 3, "0")
        End If

        ' Kinds 0 and 2 give the short name and unit, 3 to 5 give cursor readings, and 6 to 9 give
        ' waveform statistics.
        Select Case k
            Case 0 'WaveFormの目盛りは表示は名前と単位
                ColText = GLB_GrpMsrItm(j).ShortName '短い信号名
            Case 2
                ColText = GLB_GrpMsrItm(j).Unit '単位
            Case 3 'カーソルの1値
                ' Cursor columns are blank whenever the cursor check box on FrmGraph is not
                ' checked.
                If FrmGraph.ChkCsr.CheckState <> System.Windows.Forms.CheckState.Checked Then
                    ColText = ""
                    Exit Select
                End If

                'i = 0の時は現在の波形（最新のデータ）
                If i = 0 Then '現在の波形（最新のデータ）
                    Dim i1 As Short
                    ' Finds the data slot whose measurement number equals this item's signal
                    ' number; the first match is used.
                    For i1 = LBound(GLB_WaveMC.MesNo) To UBound(GLB_WaveMC.MesNo)
                        If GLB_WaveMC.MesNo(i1) = GLB_GrpMsrItm(j).ShingouNo Then
                            Dim k1 As Short = 0
                            ' Index 0 reads the first cursor.
                            ColText = Format(WGD_CursorValue(WGDAT(i1), k1), ColTextFormat)
                            Exit For
                        End If
                    Next i1
                Else '初期波形（リファレンス０）
                    Dim i1 As Short
                    ' Reference waveforms use slot i - 1 of the reference tables, so i = 1 means
                    ' reference 0.
                    For i1 = LBound(GLB_WaveMCRef(i - 1).MesNo) To UBound(GLB_WaveMCRef(i - 1).MesNo)
                        If GLB_WaveMCRef(i - 1).MesNo(i1) = GLB_GrpMsrItm(j).ShingouNo Then
                            Dim k1 As Short = 0
                            ColText = Format(WGD_CursorValue(WGDATRef(i - 1, i1), k1), ColTextFormat)
                            Exit For
                        End If
                    Next i1
                End If
            Case 4 'カーソルの2値
                If FrmGraph.ChkCsr.CheckState <> System.Windows.Forms.CheckState.Checked Then
                    ColText = ""
                    Exit Select
                End If
                'i = 0の時は現在の波形（最新のデータ）
                If i = 0 Then '現在の波形（最新のデータ）

                    Dim i1 As Short
                    For i1 = LBound(GLB_WaveMC.MesNo) To UBound(GLB_WaveMC.MesNo)
                        If GLB_WaveMC.MesNo(i1) = GLB_GrpMsrItm(j).ShingouNo Then
                            Dim k1 As Short = 1
                            ' Same lookup as column 3, but reads cursor index 1.
                            ColText = Format(WGD_CursorValue(WGDAT(i1), k1), ColTextFormat)
                            Exit For
                        End If
                    Next i1
                Else '初期波形（リファレンス０）

                    Dim i1 As Short
                    For i1 = LBound(GLB_WaveMCRef(i - 1).MesNo) To UBound(GLB_WaveMCRef(i - 1).MesNo)
                        If GLB_WaveMCRef(i - 1).MesNo(i1) = GLB_GrpMsrItm(j).ShingouNo Then
                            Dim k1 As Short = 1
                            ColText = Format(WGD_CursorValue(WGDATRef(i - 1, i1), k1), ColTextFormat)

                            Exit For
                        End If
                    Next i1
                End If
            Case 5 'カーソルの差値
                If FrmGraph.ChkCsr.CheckState <> System.Windows.Forms.CheckState.Checked Then
                    ColText = ""
                    Exit Select
                End If
                'i = 0の時は現在の波形（最新のデータ）
                If i = 0 Then '現在の波形（最新のデータ）
                    Dim i1 As Short
                    For i1 = LBound(GLB_WaveMC.MesNo) To UBound(GLB_WaveMC.MesNo)
                        If GLB_WaveMC.MesNo(i1) = GLB_GrpMsrItm(j).ShingouNo Then
                            Dim k0 As Short = 1
                            Dim TEMP As Double
                            ' The cell shows the cursor-1 reading minus the cursor-0 reading. For
                            ' example, cursor 0 at 1.25 and cursor 1 at 3.5 give 2.25, shown as
                            ' "2.25" with format "#0.00".
                            TEMP = WGD_CursorValue(WGDAT(i1), k0)
                            k0 = 0
                            ColText = Format(TEMP - WGD_CursorValue(WGDAT(i1), k0), ColTextFormat)
                            Exit For
                        End If
                    Next i1
                Else '初期波形（リファレンス０）
                    Dim i1 As Short
                    For i1 = LBound(GLB_WaveMCRef(i - 1).MesNo) To UBound(GLB_WaveMCRef(i - 1).MesNo)
                        If GLB_WaveMCRef(i - 1).MesNo(i1) = GLB_GrpMsrItm(j).ShingouNo Then
                            Dim k0 As Short = 1
                            Dim TEMP As Double
                            TEMP = WGD_CursorValue(WGDATRef(i - 1, i1), k0)
                            k0 = 0
                            ColText = Format(TEMP - WGD_CursorValue(WGDATRef(i - 1, i1), k0), ColTextFormat)
                            Exit For
                        End If
                    Next i1
                End If
            Case 6 '実行値（サーボパック）:Minと最大を求める。
                ' These module fields are zeroed first, so if no slot matches the signal, this
                ' cell shows 0 and columns 7 to 9 later read 0 too.
                MinYY = 0
                MaxYY = 0
                Hensa = 0
                Jikkou = 0
                'i = 0の時は現在の波形（最新のデータ）
                If i = 0 Then '現在の波形（最新のデータ）
                    Dim i1 As Short
                    For i1 = LBound(GLB_WaveMC.MesNo) To UBound(GLB_WaveMC.MesNo)
                        If GLB_WaveMC.MesNo(i1) = GLB_GrpMsrItm(j).ShingouNo Then
                            ' Scan receives MinYY, MaxYY, Hensa and Jikkou. Columns 7, 8 and 9
                            ' only format these module fields, so for a given i and j, column 6
                            ' has to be requested before them.
                            FrmGraph.Scan(WGDAT(i1), MinYY, MaxYY, Hensa, Jikkou)
                            Exit For
                        End If
                    Next i1
                Else '初期波形（リファレンス０）
                    Dim i1 As Short
                    For i1 = LBound(GLB_WaveMCRef(i - 1).MesNo) To UBound(GLB_WaveMCRef(i - 1).MesNo)
                        If GLB_WaveMCRef(i - 1).MesNo(i1) = GLB_GrpMsrItm(j).ShingouNo Then
                            FrmGraph.Scan(WGDATRef(i - 1, i1), MinYY, MaxYY, Hensa, Jikkou)
                            Exit For
                        End If
                    Next i1
                End If
                ColText = Format(Jikkou, ColTextFormat) '実行値
            Case 7
                ' Column 7 does no scan of its own; it shows what the latest column-6 call left.
                ColText = Format(MaxYY, ColTextFormat) '最大
            Case 8
                ColText = Format(MinYY, ColTextFormat) '最小
            Case 9 '振幅
                ' Forces at least one decimal for the amplitude, so Hensa 12.34 with format "#0"
                ' is shown as "12.3".
                If ColTextFormat = "#0" Then ColTextFormat = "#0.0"
                ColText = Hensa.ToString(ColTextFormat) '4 桁以内の精度
            ' Column 1 and any unknown kind return the empty string set at the start.
            Case 1 '信号名全文（デフォルト）
            Case Else
                ColText = ""
        End Select

        Return ColText
    End Function

    ''' <summary>
    ''' WaveformTrendのコメント印刷  24/6/11
    ''' </summary>
    ''' <param name="PRD"></param>
    ''' <param name="MC"></param>
    ''' <param name="WGD"></param>
    ''' <param name="DigitalNum"></param>
    ''' <param name="Y"></param>
    ''' <param name="morePage"></param>
    ''' <remarks></remarks>
    Private Sub DrawCommentText(ByRef PRD As PRD.PRDev, ByRef MC As MesCond, ByRef WGD As WavGrpDat, ByRef DigitalNum As Short, ByRef Y As Single, Optional ByVal morePage As Boolean = True)

        ' Draws a box CurLen wide: a light-gray header band with the resource title, then five
        ' comment lines from GLB_Comment(1, 0..4), then side and bottom borders. Y is ByRef and
        ' ends at the box's bottom edge, so the caller continues below it.
        Dim Graphics1 As System.Drawing.Graphics = PRD.Dev.Graphics
        Dim sb1 As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim ft As New Font(PRD.Fontname, PRD.Fontsize, FontStyle.Regular)
        Dim topp As Short
        ' When morePage is False, the box is placed relative to TopWright * 2 instead of the
        ' group's bottom line.
        If (morePage = False) Then
            topp = TopWright * 2
        Else
            topp = WGD.BotLine
        End If
        Try
            With PRD.Dev
                '下端のライン印刷
                Y = Y + PV_PrintCursor.GridSpace
                '枠印刷
                PRD.CurrentX = WGD.StartLine - PV_PrintCursor.offX
                PRD.CurrentY = topp + Y

                ' Heights are in device units of the print Graphics, converted to Integer, and a
                ' quarter of the line height is the gap. For example, height 20 gives ClearanceV 5
                ' and a 30-unit band (20 + 5 * 2). The title is drawn 5 below the top, and the
                ' next line falls at 5 + 25 = 30, the band's bottom.
                Dim ComHeight As Integer = ft.GetHeight(PRD.Dev.Graphics)
                Dim ClearanceV As Integer = ft.GetHeight(PRD.Dev.Graphics) / 4   '高さ/4を隙間とする

                ' The box's top edge is kept so the vertical borders can be drawn from it at the
                ' end.
                Dim DevCurrentY As Integer = PRD.CurrentY
                Graphics1.FillRectangle(System.Drawing.Brushes.LightGray,
                                        grpX(PRD.CurrentX), grpY(DevCurrentY),
                                        grpX(PV_PrintCursor.CurLen), grpY(ComHeight + ClearanceV * 2))   '塗りつぶし
                Graphics1.DrawLine(System.Drawing.Pens.Black,
                                   grpX(PRD.CurrentX), grpY(DevCurrentY),
                                   grpX(WGD.StartLine - PV_PrintCursor.offX + PV_PrintCursor.CurLen),
                                   grpY(DevCurrentY))

                Y = Y + ClearanceV
                PRD.CurrentY = topp + Y
                Graphics1.DrawString(GLB15.rm.GetString("Comment"), ft, sb1, grpX(PRD.CurrentX + 5), grpY(PRD.CurrentY))
                Y = Y + (ClearanceV + ComHeight)

                PRD.CurrentY = topp + Y
                Graphics1.DrawLine(System.Drawing.Pens.Black,
                                   grpX(PRD.CurrentX), grpY(PRD.CurrentY),
                                   grpX(WGD.StartLine - PV_PrintCursor.offX + PV_PrintCursor.CurLen), grpY(PRD.CurrentY))

                Y = Y + ClearanceV

                Dim comment As String
                PRD.CurrentY = topp + Y
                ' Each comment line passes through UTY_ResizeText with a size text read from
                ' resources, so the printed text depends on that string and the current font.
                comment = uty.UTY_ResizeText(GLB_Comment(1, 0), GLB15.rm.GetString("wgd_wgd_Print_Comment_Size").ToString, _
                                             ft, Graphics1)
                Graphics1.DrawString(comment, ft, sb1, grpX(PRD.CurrentX + 5), grpY(PRD.CurrentY))
                For i As Short = 1 To 4
                    Y = Y + (ClearanceV + ComHeight)
                    PRD.CurrentX = WGD.StartLine - PV_PrintCursor.offX
                    PRD.CurrentY = topp + Y

                    comment = uty.UTY_ResizeText(GLB_Comment(1, i), GLB15.rm.GetString("wgd_wgd_Print_Comment_Size").ToString,
                                      ft, Graphics1)
                    Graphics1.DrawString(comment, ft, sb1, grpX(PRD.CurrentX + 5), grpY(PRD.CurrentY))
                Next i

                ' Y ends one gap below the last comment line, which becomes the bottom edge of the
                ' box.
                Y = Y + ClearanceV
                '枠の線
                PRD.CurrentY = topp + Y
                ' Draws the left border, then the right border at StartLine - offX + CurLen, then
                ' the bottom border.
                Graphics1.DrawLine(System.Drawing.Pens.Black,
                                         grpX(PRD.CurrentX), grpY(DevCurrentY),
                                         grpX(PRD.CurrentX), grpY(PRD.CurrentY))
                Graphics1.DrawLine(System.Drawing.Pens.Black,
                                   grpX(WGD.StartLine - PV_PrintCursor.offX + PV_PrintCursor.CurLen), grpY(DevCurrentY),
                                   grpX(WGD.StartLine - PV_PrintCursor.offX + PV_PrintCursor.CurLen), grpY(PRD.CurrentY))
                Graphics1.DrawLine(System.Drawing.Pens.Black,
                                   grpX(PRD.CurrentX), grpY(PRD.CurrentY),
                                   grpX(WGD.StartLine - PV_PrintCursor.offX + PV_PrintCursor.CurLen), grpY(PRD.CurrentY))
                ' Records for the rest of the module that the comment box has been drawn.
                CommentPrint = True


            End With

            ' The font and brush created here are released on both the normal and the error path;
            ' the Graphics belongs to PRD.Dev and is not disposed.
            ft.Dispose()
            sb1.Dispose()

        Catch ex As Exception
            ft.Dispose()
            sb1.Dispose()
            ' Errors go to a message box instead of being thrown, so the caller carries on with Y
            ' wherever drawing stopped.
            Call MessageBox.Show(ex.ToString, GLB15.rm.GetString("WaveFormGraphic").ToString)
        End Try


    End Sub

    ''' <summary>
    ''' Holds measurement and trigger conditions; its three per-channel arrays exist only after
    ''' Initialize.
    ''' </summary>
    Public Structure MesCond
        Dim MesReq() As Boolean                 ' 測定要求0..18
        Dim MesNo() As Short                    ' 測定No0..18
        Dim MesCh() As Short                    ' 測定CH0..18
        Dim mes_item As Short                   ' 測定位置
        Dim sample_time As Short                ' サンプリング時間
        Dim triger_mode As Short                ' トリガモード
        Dim triger_position As Short            ' トリガ位置
        Dim sample_unit As Double                ' サンプル単位
        Dim sample_limit As Integer             ' サンプル制限時間
        Dim single_triger As Short              ' シングルトリガチェック
        Dim triger_condition As Short           ' トリガ条件
        Dim triger_averageing As Integer        ' トリガ平均化区間
        Dim triger_object_A As Short            ' トリガ対象制御CH
        Dim triger_filter_A As Short            ' トリガ対象フィルタCH
        Dim triger_level_A As Integer           ' トリガレベル
        Dim triger_slope_A As Short             ' トリガスロープ（立上/立下
        Dim triger_delay_A As Short             ' トリガ遅延単位

        Dim triger_object_B As Short            ' トリガ対象制御CH
        Dim triger_filter_B As Short            ' トリガ対象フィルタCH
        Dim triger_level_B As Integer           ' トリガレベル
        Dim triger_slope_B As Short             ' トリガスロープ（立上/立下
        Dim triger_delay_B As Short             ' トリガ遅延単位

        Dim SokuteiNum As Short                 ' サンプリング数（EEP変換用）15->19

        ''' <summary>
        '''  初期化: Form上部に表示する計測条件について初期化
        '''  = PV_TrgViewについて初期化
        ''' </summary>
        ''' <remarks></remarks>
        Sub Initialize()
            'トリガビュークリア
            SokuteiNum = 0
            ' ReDim with 18 gives indexes 0 to 18, 19 entries per channel array.
            ReDim MesReq(18)
            ReDim MesNo(18)
            ReDim MesCh(18)
        End Sub

    End Structure

    ''' <summary>
    ''' Holds the display and data state of one waveform group. VBFixedArray only sizes these arrays
    ''' for VB file I/O, so Initialize still has to allocate them.
    ''' </summary>
    Public Structure WavGrpDat
        'スケール関連パラメータ
        Dim RangeMax As Short                 'レンジMAX（DEFAULT:39）
        Dim RangeMin As Short                 'レンジMIN
        <VBFixedArray(39)> Dim Ranges() As Double               'レンジテーブル
        Dim YOff As Double               'Yバイアス値
        Dim YMag As Double               '倍率
        Dim RangeIdx As Short                 'レンジインデックス
        'グループ表示行関連
        Dim StartLine As Short                 '開始行
        Dim EndLine As Short
        Dim TopLine As Short                   '上部座標
        Dim CentLine As Short                  '中心座標
        Dim BotLine As Short                   '下部座標
        '表示関連
        Dim ChkDsp As Integer                 '指定計測No.表示／非表示
        Dim ColPlot As Integer                '指定計測No. 表色
        Dim Thick As Integer                  '指定計測No. 細線／太線
        Dim ColScale As Integer               '目盛の表色
        Dim ColFlame As Integer               '枠ＢＯＸの表色
        Dim LineWidth As Short               'プロットの線幅
        Dim LineStyle As Short               '実線、波線、点線の区分
        Dim YUnit As String                   '表示（左上単位）
        Dim YUnitPosX As Single              '表示（左上単位の表示位置ｘ座標）画像上　1.0cm単位
        Dim YUnitPosY As Single              '（左上単位の表示位置ｙ座標）画像上　1.0cm単位
        Dim ScalePosX As Single              '（指定位置ｘ座標）画像上　1.0cm単位（目盛針を表示するＸ座標）
        Dim ScaleDispSw As Short             '（目盛針の表示／非表示フラグ　目盛針を表示するか?）True/False
        Dim Active As Short                  'カレントグループ
        Dim DispDev As Single                '2007/12/17 表示偏差（目盛線との間隔）
        'データ値関連
        Dim DataValid As Boolean             'データ有効
        Dim OffY As Double                    'Y表示オフセット（0が1cmと換算）
        Dim ScaleY As Double                  'Y軸スケール値
        Dim OffX As Single                    'X表示オフセット（0が1cmと換算）
        Dim MultX As Single                   'X軸スケール値
        ''' <summary>
        ''' After Initialize, Graph, NamaGraph and YData hold 1025 values each, indexes 0 to 1024.
        ''' </summary>
        <VBFixedArray(1024)> Dim Graph() As Double                  'グラフデータ
        <VBFixedArray(1024)> Dim NamaGraph() As Double                  'グラフデータ
        <VBFixedArray(1024)> Dim YData() As Double                  'サンプリングデータ
        'デジタル関連
        Dim WBPoint As Single                 'ラインスケール　1ポインタは、ポイント数
        Dim WBPixel As Single                 'ラインスケール　1ポインタは、ピクセル数
        Dim Analog2DigitalHeight As Short     '１段の高さ
        Dim DigitalOneHeight As Short         'DisgitalNum　１段の高さ
        Dim DigitalLastHeight As Short        'デジタル値を表示する下段の座標
        Dim DigitalOnHeight As Short          ''デジタル値を表示する１段の座標
        Dim DigitalTitle() As String          'デジタルタイトル(DigitalNum最大15)
        Dim DigitalColPlot() As Integer      'デジタル表色配列番号DigitalNum(15)

        Dim HakeiPrint As Boolean             '波形印刷の状態　印刷(True),中断（False)
        Sub Initialize()
            ReDim Ranges(39)                        'レンジテーブル
            ReDim Graph(1024)                        'グラフデータ 2007/12/17
            ReDim YData(1024)                        'サンプリングデータ 2007/12/17
            ' RangeMax is the last index of the range table.
            RangeMax = 39                           'レンジMAX FFTグラフと同等 2007/12/17
            RangeMin = 0                            'レンジMIN（一旦0) 2007/12/17
            Dim D As Double = 0.0005                '2007/12/17
            Ranges(0) = D                           '2007/12/17
            ' Builds a 1-2-5 table: each step doubles, except every third index, which multiplies
            ' by 2.5. Values run 0.0005, 0.001, 0.002, 0.005, 0.01, a factor of 10 per three
            ' steps, ending at Ranges(39) = 0.0005 × 10^13 = 5,000,000,000.
            For i As Short = 1 To 39
                Select Case (i Mod 3)
                    Case 0
                        D = D * 2.5
                    Case Else
                        D = D * 2
                End Select
                Ranges(i) = D                       '2007/12/17
            Next i
            ReDim NamaGraph(1024)                    'グラフデータ 2007/12/17
            ' Digital titles and colours get 16 slots, indexes 0 to 15.
            ReDim DigitalTitle(15)                  'デジタルタイトル
            ReDim DigitalColPlot(15)                '15->16 0-15
        End Sub
    End Structure

    ''' <summary>
    ''' DrawCommentText reads GridSpace as the gap below the grid, offX as a left shift from
    ''' StartLine and CurLen as the box width.
    ''' </summary>
    Public Structure PrintCursor

        Dim strHei As Integer           '文字高さ
        Dim spaHei As Integer           '枠と文字の隙間
        Dim gridHei As Integer          '表示方法1（項目名、単位、カーソル値、Min、Max、交流実行値。なんでもいい）の高さ
        Dim offX As Integer             'Ｘオフセット
        Dim GridSpace As Integer        '下のライン
        Dim CurLen As Integer           '液晶の全ての項目の中で一番グリッド幅が長い液晶の長さを入れる
        Dim gridstartP As Integer       '印刷開始位置
        Dim ComHei As Integer           'コメント現在のY基点
        Dim RefCounts As Integer        'プリントされたのスキャン数

        Dim gridWidT As Integer       'グリッドヘッダー幅
        Dim gridWidU As Integer       '（コメント表示領域の幅)
        Dim gridWidCur As Integer     'グリッドヘッダが同数であったと仮定する（指定できるのでピークと幅は異なることもあるが）(縦線表示）
        Dim gridWidCol As Integer     '横線（表示方法の数+1)の長さ
        ''' <summary>
        ''' Not allocated inside the structure; it needs a ReDim before use.
        ''' </summary>
        Dim gridWidbox() As Integer   '縦線（表示方法の数+1)それぞれの長さ
    End Structure

    Public Structure WavGrpCur 'カーソル表示（複数表示）
        Dim XPosition As Short       '位置
        Dim color As Integer        '表示色
        Dim LineStyle As Short      '線の種類
        Dim Enabled As Boolean     'カーソル表示・非表示

    End Structure

    Public Structure WavMultXDat 'X軸の拡大倍率
        Dim MagnificationNo As Short  '倍率段階No.
        Dim Magnification As Short    '倍率値
        Dim DataNumber As Short       '1000(2000)個データ分のデータ数
        Dim OperationAmount As Short  '総画面移動量

    End Structure

End Module
End Namespace
