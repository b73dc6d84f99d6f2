' Rescales the raw samples of each measured and reference waveform whose signal appears in the
' changed-item list, then refreshes that waveform's unit label, range data, validity and Y range.
' The conversion reads the global item tables and rewrites the WGDAT and WGDATRef arrays in place.
' The remaining types are small holders used by the graph form: a difference record, a memory
' check result with its kinds, per-row grid information, and slider and scroll values whose
' numeric setters clamp to the Integer range. A NumericUpDown subclass adjusts its text before
' arrow-key stepping.
#Region "インポート"

Imports System.Math
Imports System.Text

#End Region

Namespace Project1
Partial Friend Class FrmGraph
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' グラフデータを登録してあるグローバル変数をコンバートする。
    ''' </summary>
    Private Sub ConvWGDAT()

        ' Walks the item table once with i while j points at the next changed entry. j moves only
        ' on a signal-number match, so the changed list must name its signals in the item table's
        ' order, or every entry after one that is out of order is never reached.
        Dim i As Integer
        Dim k As Integer
        Dim j As Integer
        Dim PutComment As String
        Dim ScaleSize As Double
        Dim SCaleOutput As Boolean

        j = 0
        ' 多機能データの保存枠外のため、最大数のLENの取得誤り # 2014.01.22
        For i = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            ' Stops once all GLB_CngMsrItmCount changed entries are matched; a count of zero
            ' converts nothing.
            If GLB_CngMsrItmCount <= j Then
                Exit For
            End If
            If GLB_GrpMsrItm(i).ShingouNo = GLB_CngMsrItm(j).ShingouNo Then
                PutComment = GLB_GrpMsrItm(i).ShortName & GLB_GrpMsrItm(i).Unit
                ' The frame scale is used only when the WFG frame type is active, the unit is
                ' exactly "[V]" and the item scaling is 1, and only that path rounds; every other
                ' case uses the item's own scaling unrounded.
                If GLB_MatchFrameType.WFG = True Then
                    If GLB_GrpMsrItm(i).Unit = "[V]" Then
                        If GLB_GrpMsrItm(i).Scaling = 1 Then
                            ScaleSize = GLB_GrpMsrItm(i).Scaling * GLB_MatchFrame.scale
                            SCaleOutput = True
                        Else
                            ScaleSize = GLB_GrpMsrItm(i).Scaling
                            SCaleOutput = False
                        End If
                    Else
                        ScaleSize = GLB_GrpMsrItm(i).Scaling
                        SCaleOutput = False
                    End If
                Else
                    ScaleSize = GLB_GrpMsrItm(i).Scaling
                    SCaleOutput = False
                End If
                For k = LBound(GLB_WaveMC.MesNo) To UBound(GLB_WaveMC.MesNo)

                    If GLB_GrpMsrItm(i).ShingouNo = GLB_WaveMC.MesNo(k) Then

                        Dim l As Integer
                        For l = LBound(WGDAT(k).NamaGraph) To UBound(WGDAT(k).NamaGraph)
                            If SCaleOutput = True Then
                                ' Raw samples pass through CInt first, so a fractional raw value
                                ' becomes an Integer before scaling. Example: raw 7 with frame
                                ' scale 0.5 gives 3.5, stored as 4; −3.5 would give −4.
                                WGDAT(k).Graph(l) = Round(CInt(WGDAT(k).NamaGraph(l)) * ScaleSize, MidpointRounding.AwayFromZero)
                            Else
                                ' Example: raw 25 with scaling 0.1 stores 2.5.
                                WGDAT(k).Graph(l) = CInt(WGDAT(k).NamaGraph(l)) * ScaleSize
                            End If
                        Next

                        WGDAT(k).YUnit = PutComment
                        ' ChangeYRange comes last, so it receives the channel after the samples,
                        ' the unit and the other calls have been applied.
                        SetRangeData(k, GLB_GrpMsrItm(i).ShingouSize, ScaleSize, SCaleOutput, 0)
                        ' 2013.11.14 目盛りの表示数や値を再設定するために処理を追加
                        DataIsValid(k, i, True)

                        ' グラフ表示域を算出 2013.10.08
                        ChangeYRange(WGDAT(k), GLB_WaveMC.MesNo(k), WGDAT(k).RangeIdx, False, False)

                    End If
                Next k
                ' The same conversion repeats for every reference set l and channel k with a
                ' matching signal number, so one item can update several measured and reference
                ' channels.
                For l = LBound(GLB_WaveMCRef) To UBound(GLB_WaveMCRef)
                    For k = LBound(GLB_WaveMCRef(l).MesNo) To UBound(GLB_WaveMCRef(l).MesNo)
                        If GLB_GrpMsrItm(i).ShingouNo = GLB_WaveMCRef(l).MesNo(k) Then
                            Dim m As Integer
                            For m = LBound(WGDATRef(l, k).NamaGraph) To UBound(WGDATRef(l, k).NamaGraph)
                                If SCaleOutput = True Then
                                    WGDATRef(l, k).Graph(m) = Round(CInt(WGDATRef(l, k).NamaGraph(m)) * ScaleSize, MidpointRounding.AwayFromZero)
                                Else
                                    WGDATRef(l, k).Graph(m) = CInt(WGDATRef(l, k).NamaGraph(m)) * ScaleSize
                                End If
                            Next m
                            WGDATRef(l, k).YUnit = PutComment
                            SetRangeRefData(l, k, GLB_GrpMsrItm(i).ShingouSize, ScaleSize, SCaleOutput, 0)
                            ' 2013.11.14 目盛りの表示数や値を再設定するために処理を追加
                            RefDataIsValid(l, k, i, True)

                            ' グラフ表示域を算出 2013.10.08
                            ChangeYRange(WGDATRef(l, k), GLB_WaveMCRef(l).MesNo(k), WGDATRef(l, k).RangeIdx, False, False)

                        End If
                    Next k
                Next l
                ' Advances after a match even when no channel used that signal.
                j = j + 1
            End If
        Next i
    End Sub

    ''' <summary>
    ''' 差し換えデータ一覧表示レコード
    ''' </summary>
    Public Structure DifFReadItem

        Public Cycle As Boolean      'サイクル
        Public Time As Boolean       '時間
        Public Limit As Boolean      '制限

        ''' <summary>
        ''' Clears all three flags so a reused record reports no difference.
        ''' </summary>
        Sub Initialize()
            Cycle = False
            Time = False
            Limit = False
        End Sub

        ''' <summary>
        ''' いずれかの項目に差異がある場合、True
        ''' </summary>
        Function CheckDiff() As Boolean
            ' True when at least one flag is set.
            Return Cycle Or Time Or Limit
        End Function

    End Structure

    ''' <summary>
    ''' メモリ容量超えの判定用変数
    ''' </summary>
    Private Structure CngVerStat
        Public Type As CngVerType                            ' メモリ判定結果種別
        Public ReadOnly Property Convertf() As Boolean
            Get
                ' Only Convert yields True; a new value, whose Type defaults to NoDefine (0),
                ' yields False.
                If Type = CngVerType.Convert Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' メモリ判定結果種別
    ''' </summary>
    Private Enum CngVerType
        NoDefine = 0        '未判定
        Offline = 1         'Offline
        Convert = 2         '閉ループ
        NoConvert = 3       '開ループ
    End Enum

    ''' <summary>
    ''' スタイルグリッドWGD情報
    ''' </summary>
    Public Structure Typ_StyleGridWgdInfo
        Dim fKansoku As Boolean     '観測：True
        Dim RefNo As Short          'Ref番号
        Dim Index As Double         'インデックス番号
        Dim fDataValid As Boolean   '表示データ有効
    End Structure

End Class

''' <summary>
''' Ｙ表示補正 用 class
''' </summary>
Public Class Cls_SldYOff
    ''' <summary>
    ''' Value, Maximum and Minimum are clamped by their setters; Visible and LargeChange are stored
    ''' unchanged.
    ''' </summary>
    Private aValue As Double      '移動距離
    Private aVisible As Boolean
    Private aMaximum As Double
    Private aMinimum As Double
    Private aLargeChange As Double

    Public Property Value() As Double
        Get
            Return aValue
        End Get
        Set(ByVal value As Double)
            ' The clamp is symmetric, so Integer.MinValue is never stored: 3e9 becomes 2147483647
            ' and −3e9 becomes −2147483647.
            If value > Integer.MaxValue Then           ' Integer.MaxValueはNG # 2014.01.31
                aValue = Integer.MaxValue
            ElseIf value < -Integer.MaxValue Then
                aValue = -Integer.MaxValue
            Else
                aValue = value
            End If
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return aVisible
        End Get
        Set(ByVal value As Boolean)
            aVisible = value
        End Set
    End Property

    Public Property Maximum() As Double
        Get
            Return aMaximum
        End Get
        Set(ByVal value As Double)
            If value > Integer.MaxValue Then           ' Integer.MaxValueはNG # 2014.01.31
                aMaximum = Integer.MaxValue
            ElseIf value < -Integer.MaxValue Then
                aMaximum = -Integer.MaxValue
            Else
                aMaximum = value
            End If
        End Set
    End Property

    Public Property Minimum() As Double
        Get
            Return aMinimum
        End Get
        Set(ByVal value As Double)
            If value > Integer.MaxValue Then           ' Integer.MaxValueはNG # 2014.01.31
                aMinimum = Integer.MaxValue
            ElseIf value < -Integer.MaxValue Then
                aMinimum = -Integer.MaxValue
            Else
                aMinimum = value
            End If
        End Set
    End Property

    Public Property LargeChange() As Double
        Get
            Return aLargeChange
        End Get
        Set(ByVal value As Double)
            aLargeChange = value
        End Set
    End Property

End Class

''' <summary>
''' Value0 is clamped like Cls_SldYOff.Value; the Integer delta in Value1 is stored without a check.
''' </summary>
Public Class Cls_VScrValue
    Private aValue0 As Double   ' VScr に設定される値
    Private aValue1 As Integer  ' Delta（次の位置の計算に使う）

    Public Property Value0() As Double
        Get
            Return aValue0
        End Get
        Set(ByVal value As Double)
            If value > Integer.MaxValue Then           ' Integer.MaxValueはNG # 2014.01.31
                aValue0 = Integer.MaxValue
            ElseIf value < -Integer.MaxValue Then
                aValue0 = -Integer.MaxValue
            Else
                aValue0 = value
            End If
        End Set
    End Property

    Public Property Value1() As Integer
        Get
            Return aValue1
        End Get
        Set(ByVal value As Integer)
            aValue1 = value
        End Set
    End Property

End Class

Public Class NumericUpDownEx
    Inherits NumericUpDown

    ''Up - Down key のりピート方向が異なるバグの修正 2013.09.27
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' Numeric text above Maximum is replaced by Maximum before the step, e.g. Maximum 100 with
        ' 150 typed shows 100; otherwise the text is reset to Value, discarding typed text not yet
        ' committed.
        If Keys.Up = keyData Then
            If IsNumeric(Text) AndAlso Val(Text) > Maximum Then
                Text() = Maximum
                Refresh()
            Else
                Text() = Value
                Refresh()
            End If
        ElseIf Keys.Down = keyData Then
            ' Same rule against Minimum: Minimum 0 with −5 typed shows 0 before stepping down.
            If IsNumeric(Text) AndAlso Val(Text) < Minimum Then
                Text() = Minimum
                Refresh()
            Else
                Text() = Value
            End If
        End If

        ' Every key still reaches the base handler, whose result is returned.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

End Class
End Namespace
