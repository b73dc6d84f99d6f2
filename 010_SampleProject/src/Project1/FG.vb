' Runs a measurement session against a drive and collects its sample data. FitGainChk is a state
' machine advanced one step per Execute call, moving from INIT through MONITOR and CHECK to
' FINISH. INIT writes grouped parameters and verifies their readback. MONITOR and CHECK poll
' MSDA_AutoTuning, copy GLB_autotune_data into o_data and feed each new sample into a FitGainData.
' FitGainData keeps one series per array element with running max, min and sum, and applies
' GLB_RealtimeAutoTuningCommandFormat(index).Scale when read. err_check turns the latest sample
' into a status plus three display strings, which GetStatus hands back to callers.
Namespace Project1

    '-----------------------------------------------------------------------------------
    '   フィットゲインのデータを取得するクラス
    '-----------------------------------------------------------------------------------
    Public Class FitGainData

        ''' <summary>
        ''' Holds the mode and rigidity values passed in at construction; they are only reported
        ''' back and play no part in the statistics.
        ''' </summary>
        Private fg_mode As Integer
        Private fg_rigidity As Integer
        ''' <summary>
        ''' Holds one series per channel, where channel N is element N of each incoming array. The
        ''' channel count is fixed by the first array, and every series holds raw, unscaled
        ''' integers.
        ''' </summary>
        Private fg_data As List(Of List(Of Integer))
        Private fg_max As List(Of Integer)
        Private fg_min As List(Of Integer)
        ''' <summary>
        ''' The sums are Long so that long runs of large Integer samples can add up without
        ''' overflowing; avg and stdv divide them by the series length.
        ''' </summary>
        Private fg_sum As List(Of Long)

        ''' <summary>
        ''' Seeds each channel with its first value, so each series starts with Count 1 and max =
        ''' min = sum = that value. An empty array gives zero channels.
        ''' </summary>
        Friend Sub New(ByVal md As Integer, ByVal rg As Integer, ByRef at_data() As Integer)

            Dim dat As List(Of Integer)

            fg_mode = md
            fg_rigidity = rg
            fg_data = New List(Of List(Of Integer))
            fg_max = New List(Of Integer)
            fg_min = New List(Of Integer)
            fg_sum = New List(Of Long)

            For Each val As Integer In at_data
                dat = New List(Of Integer)
                dat.Add(val)

                fg_data.Add(dat)
                fg_max.Add(val)
                fg_min.Add(val)
                fg_sum.Add(val)
            Next

        End Sub

        ''' <summary>
        ''' Appends one sample per channel and updates the running max, min and sum. Elements beyond
        ''' the channel count are ignored. If the array is shorter, the index exception is
        ''' swallowed: channels before the missing index are already updated and the rest are left
        ''' as they were.
        ''' </summary>
        Friend Sub Add(ByRef at_data() As Integer)

            Dim ix As Integer

            Try
                For ix = 0 To fg_data.Count - 1
                    fg_data(ix).Add(at_data(ix))

                    If fg_max(ix) < at_data(ix) Then fg_max(ix) = at_data(ix)
                    If fg_min(ix) > at_data(ix) Then fg_min(ix) = at_data(ix)

                    fg_sum(ix) += at_data(ix)
                Next
            Catch ex As Exception

            End Try

        End Sub

        Friend ReadOnly Property mode As Integer
            Get
                Return fg_mode
            End Get
        End Property

        Friend ReadOnly Property rigidity As Integer
            Get
                Return fg_rigidity
            End Get
        End Property

        ''' <summary>
        ''' Default property, so err_check can write fg_data(5). Returns a new scaled copy of the
        ''' series; for example, raw 1234 with Scale 0.1 gives 123.4. If reading the format entry
        ''' throws, the raw value is used instead.
        ''' </summary>
        Default Friend ReadOnly Property data(ByVal index As Integer) As List(Of Double)
            Get
                Dim res As New List(Of Double)
                Dim fval As Double

                For Each val As Integer In fg_data(index)
                    Try
                        fval = val * GLB_RealtimeAutoTuningCommandFormat(index).Scale
                    Catch ex As Exception
                        fval = val
                    End Try
                    res.Add(fval)
                Next
                Return res
            End Get
        End Property

        Friend ReadOnly Property latest_data(index As Integer) As Double
            Get
                Dim val As Integer
                Dim fval As Double

                ' Takes the last stored sample. An index past the channel count throws here,
                ' outside the Try.
                val = fg_data(index)(fg_data(index).Count - 1)
                Try
                    fval = val * GLB_RealtimeAutoTuningCommandFormat(index).Scale
                Catch ex As Exception
                    fval = val
                End Try
                Return fval
            End Get
        End Property

        Friend ReadOnly Property max(index As Integer) As Double
            Get
                ' Scales the stored raw extreme. If the format lookup throws, the Catch falls
                ' through and the unscaled value is returned.
                Try
                    Return fg_max(index) * GLB_RealtimeAutoTuningCommandFormat(index).Scale
                Catch ex As Exception
                End Try
                Return fg_max(index)
            End Get
        End Property

        Friend ReadOnly Property min(index As Integer) As Double
            Get
                Try
                    Return fg_min(index) * GLB_RealtimeAutoTuningCommandFormat(index).Scale
                Catch ex As Exception
                End Try
                Return fg_min(index)
            End Get
        End Property

        Friend ReadOnly Property avg(index As Integer) As Double
            Get
                Dim val As Double
                ' Division with / in Visual Basic is floating point, so a sum of 30 over 3 samples
                ' gives 10.0; with Scale 0.1 that becomes 1.0.
                val = fg_sum(index) / fg_data(index).Count
                Try
                    val = val * GLB_RealtimeAutoTuningCommandFormat(index).Scale
                Catch ex As Exception
                End Try
                Return val
            End Get
        End Property

        Friend ReadOnly Property avg_str(index As Integer) As String
            Get
                Dim val As Double = Me.avg(index)
                Try
                    ' The format string is the channel's Format text with "0" appended. If that
                    ' throws, the default ToString is used.
                    Return val.ToString(GLB_RealtimeAutoTuningCommandFormat(index).Format & "0")
                Catch ex As Exception
                End Try
                Return val.ToString()
            End Get
        End Property

        ''' <summary>
        ''' Population standard deviation: it divides by n, not n-1, and is computed on the raw
        ''' values before scaling. For samples 2, 4 and 6 the mean is 4, the squared deviations sum
        ''' to 8, 8/3 is about 2.667, and the square root is about 1.633.
        ''' </summary>
        Friend ReadOnly Property stdv(index As Integer) As Double
            Get
                Dim val As Double
                Dim x0 As Double


                val = fg_sum(index) / fg_data(index).Count
                x0 = 0
                For Each x As Integer In fg_data(index)
                    x0 = x0 + (x - val) * (x - val)                 'X^2
                Next
                val = Math.Sqrt(x0 / fg_data(index).Count)          'R = Root(Σx^2/n)
                Try
                    val = val * GLB_RealtimeAutoTuningCommandFormat(index).Scale
                Catch ex As Exception
                End Try
                Return val
            End Get
        End Property

        Friend ReadOnly Property stdv_str(index As Integer) As String
            Get
                ' Formats the stdv result the same way avg_str formats the average.
                Dim val As Double = Me.stdv(index)
                Try
                    Return val.ToString(GLB_RealtimeAutoTuningCommandFormat(index).Format & "0")
                Catch ex As Exception
                End Try
                Return val.ToString()
            End Get
        End Property

    End Class

    '-----------------------------------------------------------------------------------
    '   フィットゲイン計測用クラス
    '-----------------------------------------------------------------------------------
    Public Class FitGainChk

        ''' <summary>
        ''' One parameter block is reused for every MSDA_AutoTuning call, so the MeasureMode set in
        ''' one method stays in force for the calls that follow it.
        ''' </summary>
        Private AutoParam As AutoTuningParam            'オートチューニング用パラメータ設定(RAM),
        Private Const MODE_NONE As Integer = 0          'Measure Mode : None
        Private Const MODE_P_START As Integer = 1       'Measure Mode : Profile start, 
        ''' <summary>
        ''' Lists the parameters read back during measurement. InitPara builds it with at most 8
        ''' entries, and it is cleared whenever the session reaches FINISH.
        ''' </summary>
        Private fg_paras As List(Of Para)               'プロファイルをデータリストに含めるため、一時保管
        ''' <summary>
        ''' Stays Nothing until mon_start receives its first sample, and is replaced with a new
        ''' object each time MONITOR succeeds.
        ''' </summary>
        Private fg_data As FitGainData                  '計測結果
        ''' <summary>
        ''' Holds a copy of the last raw sample array plus the three display strings returned by
        ''' GetStatus.
        ''' </summary>
        Private o_data As olddata                       '前回値
        Private atpara_mode As Integer                  '計測モード
        Private atpara_rigidity As Integer              '剛性設定
        Private atpara_position As Integer              '位置設定
        Private StatusSenni As FGSenni = FGSenni.NONE   'フィットゲイン状態遷移
        Private mes_status As FG.Status                 '計測状態

        ''' <summary>
        ''' Execute relies on the numeric values: the rigidity-drop check runs only for states
        ''' strictly between 0 and 4, that is INIT, MONITOR and CHECK.
        ''' </summary>
        Private Enum FGSenni As Integer
            NONE = 0
            INIT = 1
            MONITOR = 2
            CHECK = 3
            FINISH = 4
        End Enum

        Friend Sub New(ByVal position As Integer, _
                       ByVal count As Integer, _
                       ByVal rigidity As Integer, _
                       ByVal level As Integer, _
                       ByVal mode As Integer)
            Me.AutoParam = New AutoTuningParam()
            Me.AutoParam.MeasureMode = MODE_NONE                'Measure Mode : None,
            Me.AutoParam.MeasureCount = count                   'Sampling Number
            Me.AutoParam.MeasureTime = 2000
            Me.AutoParam.AutoDetection = 1
            ' For example, level 5 is stored as 50.
            Me.AutoParam.AutoDetectionLevel = level * 10        '0.1[rpm]単位
            Me.atpara_mode = mode
            Me.atpara_rigidity = rigidity
            Me.atpara_position = position
            ' A one-element array, so at_data has something to clone before any sample arrives.
            Me.o_data.data = New Integer(0) {}
            Me.StatusSenni = FGSenni.INIT
            Me.mes_status = FG.Status.NONE
        End Sub

        '-----------------------------------------------------------------------------------
        '   パラメータ用インデクサ
        '-----------------------------------------------------------------------------------
        Private Property para_data(ByVal kind As String) As Integer

            Get
                ' Returns -1 when no table entry has the given Kind; down_check uses this to skip
                ' its comparison. Only the first matching entry is used.
                Dim res As Integer = -1

                For Each para As FitGainParameter In GLB_FitGainParameter
                    If para.Kind = kind Then
                        res = CInt(GLB_user_data(para.assortment, para.no))
                        Exit For
                    End If
                Next

                Return res
            End Get

            Set(ByVal value As Integer)
                ' If no entry matches, the assignment does nothing.
                For Each para As FitGainParameter In GLB_FitGainParameter
                    If para.Kind = kind Then
                        GLB_user_data(para.assortment, para.no) = value
                        Exit For
                    End If
                Next
            End Set
        End Property

        '-----------------------------------------------------------------------------------
        '   計測モード
        '-----------------------------------------------------------------------------------
        Public ReadOnly Property at_mode As Integer
            Get
                Return atpara_mode
            End Get
        End Property

        '-----------------------------------------------------------------------------------
        '   剛性設定
        '-----------------------------------------------------------------------------------
        Public ReadOnly Property at_rigidity As Integer
            Get
                Return atpara_rigidity
            End Get
        End Property

        '-----------------------------------------------------------------------------------
        '   計測結果の内データをフィットゲイングラフに渡すためのインデクサ
        '-----------------------------------------------------------------------------------
        Friend ReadOnly Property data(ByVal index As Integer) As List(Of Double)
            Get
                ' Delegates to FitGainData's default property, so this fails until mon_start has
                ' created fg_data.
                Return fg_data(index)
            End Get
        End Property

        '-----------------------------------------------------------------------------------
        '   計測結果の最大値 インデクサ
        '-----------------------------------------------------------------------------------
        Friend ReadOnly Property max(ByVal index As Integer) As Double
            Get
                Return fg_data.max(index)
            End Get
        End Property

        '-----------------------------------------------------------------------------------
        '   計測結果の最小値 インデクサ
        '-----------------------------------------------------------------------------------
        Friend ReadOnly Property min(ByVal index As Integer) As Double
            Get
                Return fg_data.min(index)
            End Get
        End Property

        '-----------------------------------------------------------------------------------
        '   計測結果の平均値 インデクサ
        '-----------------------------------------------------------------------------------
        Friend ReadOnly Property avg(ByVal index As Integer) As Double
            Get
                Return fg_data.avg(index)
            End Get
        End Property

        '-----------------------------------------------------------------------------------
        '   計測結果の標準偏差 インデクサ
        '-----------------------------------------------------------------------------------
        Friend ReadOnly Property stdv(ByVal index As Integer) As Double
            Get
                Return fg_data.stdv(index)
            End Get
        End Property

        '-----------------------------------------------------------------------------------
        '
        '   計測結果
        '
        '-----------------------------------------------------------------------------------
        Public ReadOnly Property at_data As Integer()
            Get
                Try
                    ' Returns a copy, so callers cannot change the stored sample. If cloning
                    ' fails, a one-element zero array is returned instead.
                    Return CType(Me.o_data.data.Clone, Integer())
                Catch ex As Exception
                End Try

                Return New Integer(0) {}
            End Get
        End Property

        '-----------------------------------------------------------------------------------
        '   パケット実行
        '       ただし、オートチューニング状態遷移
        '-----------------------------------------------------------------------------------
        Public Function Execute(Optional ChkFlg As Boolean = True) As FG.Status
            ' Each call does one state step. In INIT, a failed InitPara leaves the state
            ' unchanged, so the whole parameter setup is retried on the next call.
            Select Case Me.StatusSenni

                Case FGSenni.INIT
                    If Me.InitPara Then
                        Me.StatusSenni = FGSenni.MONITOR
                    End If

                Case FGSenni.MONITOR
                    Dim sts As FG.Status = Me.mon_start()
                    ' mon_start returns NONE until a sample with a positive counter arrives. A
                    ' status of OK from an earlier round is kept rather than overwritten.
                    If sts <> FG.Status.NONE Then
                        If Me.mes_status <> FG.Status.OK Then
                            Me.mes_status = sts
                        End If
                        Me.StatusSenni = FGSenni.CHECK
                    End If

                Case FGSenni.CHECK
                    Dim sts As FG.Status = Me.pat_check()
                    ' doing_check may rewrite sts through ByRef, and returns True once the status
                    ' is final. With ChkFlg the session goes back to INIT to measure again.
                    ' Without it, ERR_FRICTION is reported as OK and the session ends.
                    If doing_check(sts) Then
                        If ChkFlg Then
                            Me.StatusSenni = FGSenni.INIT
                        Else
                            If FG.Status.ERR_FRICTION = sts Then
                                sts = FG.Status.OK
                            End If
                            Me.StatusSenni = FGSenni.FINISH
                            Me.fg_paras.Clear()
                        End If
                    End If
                    Me.mes_status = sts


            End Select

            ' After the state step, a drop in the rigidity parameter below the value held here
            ' ends the session with DOWN, overriding whatever status the step produced.
            If Me.StatusSenni > 0 And Me.StatusSenni < 4 Then
                If down_check() Then
                    Me.mes_status = FG.Status.DOWN
                    Me.StatusSenni = FGSenni.FINISH
                    Me.fg_paras.Clear()
                End If
            End If
            Return Me.mes_status

        End Function

        '-----------------------------------------------------------------------------------
        '
        '   実行中断
        '
        '-----------------------------------------------------------------------------------
        Public Function Suspend() As Boolean
            Dim sts As Boolean = False

            ' Only a running measurement can be suspended. The device is told to stop by resending
            ' with MeasureMode NONE, and the next Execute starts over from INIT and reinitializes
            ' the parameters.
            Select Case Me.StatusSenni
                Case FGSenni.MONITOR, FGSenni.CHECK
                    ' Cleared before SetOldData is called, so SetOldData refills the display
                    ' strings with progress values.
                    Me.mes_status = FG.Status.NONE
                    Me.AutoParam.MeasureMode = MODE_NONE
                    If MSDA_AutoTuning(Me.AutoParam, Me.fg_paras.ToArray()) <> 0 Then
                        Me.SetOldData()
                    End If
                    Me.StatusSenni = FGSenni.INIT

                    sts = True

            End Select

            Return sts
        End Function

        '-----------------------------------------------------------------------------------
        '   パラメータの初期設定
        '-----------------------------------------------------------------------------------
        Private Function InitPara() As Boolean
            Dim fl_ok As Boolean = False
            Dim w_para As New List(Of Para)            'Para Send data
            Dim c_para As New List(Of Double)          'Para Chk data
            Dim c_val As Integer
            Dim wp As Para
            Dim ix As Integer
            Dim num As Integer

            Me.fg_paras = New List(Of Para)            'Data Receive, Data Display

            wp = New Para

            ' Walks the parameter table in order and batches consecutive entries that share the
            ' same order value. When the order changes, the pending batch is sent, read back and
            ' compared. For example, orders 1, 1, 2 send the first two entries together when the
            ' third is reached; the third goes out after the loop. Any failure returns False.
            For num = 0 To GLB_FitGainParameterCount - 1
                ' データ送信
                If num > 0 AndAlso GLB_FitGainParameter(num - 1).order <> GLB_FitGainParameter(num).order Then
                    If MSDA_SendUserPara(w_para.ToArray()) = False Then
                        Exit Function
                    End If

                    If MSDA_RecvUserPara(w_para.ToArray(), True) = False Then
                        Exit Function
                    End If

                    For ix = 0 To w_para.Count() - 1
                        ' Each readback value in GLB_user_data must equal the value sent in the
                        ' same position of c_para; any mismatch aborts the setup.
                        If GLB_user_data(CInt(w_para(ix).assortment), CInt(w_para(ix).no)) <> c_para(ix) Then
                            Exit Function
                        End If
                    Next
                    w_para.Clear()
                    c_para.Clear()
                End If

                ' Entries with order 0 are never written. They still trigger a flush when they
                ' follow an entry with a different order.
                If GLB_FitGainParameter(num).order <> 0 Then
                    wp.assortment = GLB_FitGainParameter(num).assortment
                    wp.no = GLB_FitGainParameter(num).no

                    ' The MS, RS and PS kinds take the constructor's mode, rigidity and position.
                    ' Other kinds use the table default when it is numeric, and 0 otherwise.
                    If GLB_FitGainParameter(num).Kind = "MS" Then
                        c_val = Me.atpara_mode
                    ElseIf GLB_FitGainParameter(num).Kind = "RS" Then
                        c_val = Me.atpara_rigidity
                    ElseIf GLB_FitGainParameter(num).Kind = "PS" Then
                        c_val = Me.atpara_position
                    ElseIf IsNumeric(GLB_FitGainParameter(num).def) Then
                        c_val = GLB_FitGainParameter(num).def
                    Else
                        c_val = 0
                    End If

                    'ローカル変数に設定
                    GLB_user_data(GLB_FitGainParameter(num).assortment, GLB_FitGainParameter(num).no) = c_val

                    w_para.Add(wp)
                    c_para.Add(c_val)
                End If

                ' Entries marked recv are recorded for MSDA_AutoTuning to return. Entries beyond
                ' the first 8 are dropped without notice.
                If GLB_FitGainParameter(num).recv Then
                    wp.assortment = GLB_FitGainParameter(num).assortment
                    wp.no = GLB_FitGainParameter(num).no
                    'Data save
                    If Me.fg_paras.Count < 8 Then
                        Me.fg_paras.Add(wp)
                    End If
                End If
            Next

            '残りのデータを送信
            If w_para.Count > 0 Then
                If MSDA_SendUserPara(w_para.ToArray()) = False Then
                    Exit Function
                End If

                If MSDA_RecvUserPara(w_para.ToArray(), True) = False Then
                    Exit Function
                End If

                For ix = 0 To w_para.Count() - 1
                    If GLB_user_data(CInt(w_para(ix).assortment), CInt(w_para(ix).no)) <> c_para(ix) Then
                        Exit Function
                    End If
                Next
                w_para.Clear()
                c_para.Clear()
            End If

            '***********************************************************************************
            'オートチューニング処理  設定 
            Me.AutoParam.MeasureMode = MODE_NONE

            ' Setup counts as successful only when the idle-mode call returns -1.
            If MSDA_AutoTuning(Me.AutoParam, Me.fg_paras.ToArray()) = -1 Then
                fl_ok = True
            End If
            Return fl_ok
        End Function

        '-----------------------------------------------------------------------------------
        '   計測開始
        '-----------------------------------------------------------------------------------
        Private Function mon_start() As FG.Status
            Dim sts As FG.Status = FG.Status.NONE

            ' Switches to measurement mode. AutoParam keeps this setting, so later pat_check calls
            ' poll in the same mode.
            Me.AutoParam.MeasureMode = MODE_P_START

            If MSDA_AutoTuning(Me.AutoParam, Me.fg_paras.ToArray()) = -1 Then
                Me.SetOldData()
                ' Each successful start replaces any earlier results with a fresh series built
                ' from the first sample.
                fg_data = New FitGainData(Me.at_mode, Me.at_rigidity, o_data.data)
                ' Channel 0 acts as the sample counter: err_check compares it with MeasureCount
                ' and with the stored sample count. Until it is positive, the status stays NONE
                ' and Execute remains in MONITOR.
                If fg_data.latest_data(0) > 0 Then
                    sts = Me.err_check()
                End If
            End If

            Return sts
        End Function

        '-----------------------------------------------------------------------------------
        '   実行中の状態チェック
        '-----------------------------------------------------------------------------------
        Private Function pat_check() As FG.Status
            Dim sts As FG.Status = FG.Status.NONE

            If MSDA_AutoTuning(Me.AutoParam, Me.fg_paras.ToArray()) = -1 Then
                Me.SetOldData()
                ' A sample is added only when channel 0 differs from the last stored value, so
                ' repeated polls that return the same sample are not counted twice.
                If fg_data.latest_data(0) <> GLB_autotune_data(0) Then
                    fg_data.Add(GLB_autotune_data)
                    sts = Me.err_check()
                End If
            End If

            Return sts
        End Function

        '-----------------------------------------------------------------------------------
        '   エラーチェックと実行状況判定
        '-----------------------------------------------------------------------------------
        Private Function err_check() As FG.Status
            Dim sts As FG.Status = FG.Status.NONE

            'エラーかチェック
            If fg_data.latest_data(4) >= 80.0 Then
                sts = FG.Status.ERR_LOADFACTOR
                o_data.box1 = fg_data.max(4).ToString()
                o_data.box2 = fg_data.avg_str(4)
                o_data.box3 = fg_data.min(4).ToString()
            ElseIf (fg_data.latest_data(5) < 1500.0 OrElse fg_data(5).Count <> fg_data.latest_data(0)) Then
                sts = FG.Status.ERR_TACK
                o_data.box1 = fg_data.max(5).ToString()
                o_data.box2 = fg_data.avg_str(5)
                o_data.box3 = fg_data.min(5).ToString()
            ElseIf fg_data.latest_data(6) < 100.0 Then
                sts = FG.Status.ERR_INST_TIME
                o_data.box1 = fg_data.max(6).ToString()
                o_data.box2 = fg_data.avg_str(6)
                o_data.box3 = fg_data.min(6).ToString()
            ElseIf fg_data.latest_data(6) + fg_data.latest_data(1) >= fg_data.latest_data(5) Then
                sts = FG.Status.ERR_STABILIZATION
                o_data.box1 = ""
                o_data.box2 = ""
                o_data.box3 = ""
            ElseIf fg_data.latest_data(8) < 500.0 And fg_data.latest_data(9) > -500.0 Then
                sts = FG.Status.ERR_INST_SPEED
                o_data.box1 = fg_data.latest_data(8).ToString()
                o_data.box2 = ""
                o_data.box3 = fg_data.latest_data(9).ToString()
            ElseIf fg_data.latest_data(10) < 500.0 And fg_data.latest_data(11) > -500.0 Then
                sts = FG.Status.ERR_MOTOR_SPEED
                o_data.box1 = fg_data.latest_data(10).ToString()
                o_data.box2 = ""
                o_data.box3 = fg_data.latest_data(11).ToString()
            ElseIf fg_data.latest_data(12) >= GLB_user_data(GLB_FitGainStep1(5).assortment, GLB_FitGainStep1(5).no) OrElse _
                   fg_data.latest_data(13) <= -GLB_user_data(GLB_FitGainStep1(5).assortment, GLB_FitGainStep1(5).no) Then
                sts = FG.Status.ERR_TORQUE
                o_data.box1 = fg_data.latest_data(12).ToString()
                o_data.box2 = ""
                o_data.box3 = fg_data.latest_data(13).ToString()
            ElseIf fg_data.latest_data(0) >= Me.AutoParam.MeasureCount Then
                If fg_data.min(16) = fg_data.max(16) And fg_data.min(17) = fg_data.max(17) And fg_data.min(18) = fg_data.max(18) And fg_data.min(19) = fg_data.max(19) Then
                    sts = FG.Status.ERR_FRICTION
                Else
                    sts = FG.Status.OK
                End If
                o_data.box1 = fg_data.latest_data(0).ToString()
                o_data.box2 = ""
                o_data.box3 = Me.AutoParam.MeasureCount.ToString()
            Else
                ' Still measuring. The display shows progress: at 3 of 10 samples, box1 is "3" and
                ' box3 is "10".
                sts = FG.Status.DOING
                o_data.box1 = fg_data.latest_data(0).ToString()
                o_data.box2 = ""
                o_data.box3 = Me.AutoParam.MeasureCount.ToString()
            End If

            Return sts
        End Function


        ''' <summary>
        ''' Returns True when the status is final. NONE, meaning no new sample, is replaced by the
        ''' current status so that Execute keeps reporting it. DOING is raised to OK if an earlier
        ''' round already finished OK.
        ''' </summary>
        Private Function doing_check(ByRef Sta As FG.Status) As Boolean
            ' A Static local in an instance method lasts for the life of this object. Once any
            ' round ends OK, every later ERR_FRICTION on this object is reported as OK, and the
            ' flag is never reset.
            Static fl_chg As Boolean = False
            Dim res As Boolean = False

            Select Case Sta
                Case FG.Status.NONE
                    Sta = Me.mes_status
                    res = False

                Case FG.Status.DOING
                    If Me.mes_status = FG.Status.OK Then Sta = FG.Status.OK
                    res = False

                Case FG.Status.OK
                    fl_chg = True
                    res = True

                Case FG.Status.ERR_FRICTION
                    If fl_chg Then Sta = FG.Status.OK
                    res = True


                Case Else
                    res = True

            End Select

            Return res
        End Function


        Private Function down_check() As Boolean
            Dim res As Boolean = False
            ' Reads the current rigidity parameter from GLB_user_data; -1 means the table has no
            ' RS entry.
            Dim rgd As Integer = Me.para_data("RS")

            If rgd >= 0 Then
                If rgd < Me.atpara_rigidity Then
                    o_data.box1 = Me.atpara_rigidity.ToString()
                    o_data.box2 = ""
                    o_data.box3 = rgd.ToString()
                    ' The new, lower value is stored, so a single drop is reported as DOWN only
                    ' once. The display strings show the old value and the new one.
                    Me.atpara_rigidity = rgd
                    res = True

                End If
            End If
            Return res
        End Function

        '-----------------------------------------------------------------------------------
        '   計測状態の取得
        '-----------------------------------------------------------------------------------
        Public Function GetStatus() As FG.Status
            Return Me.mes_status
        End Function

        '-----------------------------------------------------------------------------------
        '   計測状態の取得
        '-----------------------------------------------------------------------------------
        Public Overridable Function GetStatus(ByRef box1 As String, ByRef box2 As String, ByRef box3 As String) As FG.Status
            ' The three strings are the ones set by the last err_check, down_check or SetOldData
            ' call.
            Dim sts As FG.Status = Me.mes_status

            box1 = Me.o_data.box1
            box2 = Me.o_data.box2
            box3 = Me.o_data.box3

            Return sts
        End Function

        '-----------------------------------------------------------------------------------
        '   現在値を前回値にセット
        '-----------------------------------------------------------------------------------
        Private Sub SetOldData()

            ' Copies the sample, so later updates to GLB_autotune_data do not change the stored
            ' values.
            Me.o_data.data = CType(GLB_autotune_data.Clone(), Integer())
            ' Progress text is written only while no status is held, so it never overwrites an
            ' error or result display.
            If Me.mes_status = FG.Status.NONE Then
                o_data.box1 = GLB_autotune_data(0).ToString()
                o_data.box2 = ""
                o_data.box3 = Me.AutoParam.MeasureCount.ToString()
            End If
        End Sub


        ''' <summary>
        ''' Because this is a structure, o_data is a value field, and its members can be assigned
        ''' directly without creating an instance first.
        ''' </summary>
        Private Structure olddata
            Dim data As Integer()
            Dim box1 As String
            Dim box2 As String
            Dim box3 As String
        End Structure


    End Class

End Namespace
