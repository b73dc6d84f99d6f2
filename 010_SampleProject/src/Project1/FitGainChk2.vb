' Drives a measurement sequence as a state machine that Execute advances one step per call: INIT
' writes the tuning parameters and reads them back, MONITOR starts measuring, CHECK adds each new
' sample, and FINISH holds the last result. Each step calls MSDA_cmd.MSDA_AutoTuning with
' AutoParam and the short list in fg_paras, snapshots GLB_autotune_data into o_data, and updates
' fg_data, which holds the collected samples. err_check turns the latest sample into a status plus
' three display strings that callers read through GetStatus. Before every transition, a drop in
' the device's "RS" value or a changed "3G" parameter ends the run. Suspend returns a running
' sequence to INIT, and Offline_Execute or AddData fill fg_data without stepping the machine.
Option Strict On
Option Explicit On

Namespace Project1
Public Class FitGainChk2
    ''' <summary>
    ''' Steps of the Execute state machine; FINISH has no case in Execute, so once reached, each
    ''' call only returns the stored status.
    ''' </summary>
    Private Enum FGSenni
        NONE = 0
        INIT = 1
        MONITOR = 2
        CHECK = 3
        FINISH = 4
    End Enum
    ''' <summary>
    ''' Measurement request passed to every MSDA_AutoTuning call; only MeasureMode changes after
    ''' construction.
    ''' </summary>
    Private AutoParam As Glb0.AutoTuningParam
    ''' <summary>
    ''' Last raw sample plus three display strings that GetStatus hands out; the strings are
    ''' rewritten by err_check, down_check and SetOldData.
    ''' </summary>
    Private Structure olddata
        Public data() As Integer
        Public box1 As String
        Public box2 As String
        Public box3 As String
    End Structure
    Private Const MODE_NONE As Integer = 0
    Private Const MODE_P_START As Integer = 1
    ''' <summary>
    ''' Parameters sent with each AutoTuning call, at most 8 of those marked recv; cleared when the
    ''' sequence finishes.
    ''' </summary>
    Private fg_paras As List(Of Glb0.Para)
    Private fg_data As FitGainData2
    Private o_data As olddata
    ''' <summary>
    ''' Notch values from the previous sample, used by Check_Notch to detect a change; a one-element
    ''' array marks that no baseline is set yet.
    ''' </summary>
    Private old_notch() As Integer
    Private atpara_mode As Integer
    Private atpara_rigidity As Integer
    Private atpara_rigidity_last As Integer
    Private atpara_position As Integer
    Private atpara_response As Integer
    Private atpara_adaptive As Integer
    Private fg_res_pattern As Integer
    Private input_vibration As Double

    ''' <summary>
    ''' Selects the full, order-grouped parameter write in InitPara; it is cleared after the first
    ''' successful init, so a re-init after Suspend writes only MS and RS.
    ''' </summary>
    Private InitFlag As Boolean ' 初期化フラグ
    ''' <summary>
    ''' Only when set can err_check report ERR_TACK.
    ''' </summary>
    Private ErrTackFlag As Boolean
    Private StatusSenni As FGSenni = FGSenni.NONE
    ''' <summary>
    ''' Status returned by Execute and GetStatus; doing_check also reads it as the previous call's
    ''' status.
    ''' </summary>
    Private mes_status As FG.Status

    Sub New(ByVal position As Integer, ByVal count As Integer, ByVal rigidity As Integer, ByVal level As Integer, ByVal mode As Integer, ByVal adaptive As Integer, ByVal MesTime As Integer, ByVal detection As Byte, ByVal need_ini As Boolean)

        ' Start from a default value, so fields not set below keep their defaults.
        AutoParam = Nothing
        AutoParam.MeasureMode = Glb0.E_MeasureMode.Initialization
        AutoParam.MeasureCount = count
        AutoParam.MeasureTime = MesTime
        AutoParam.AutoDetection = detection ' 試し打ち
        ' The level is scaled by ten, for example level 3 gives 30.
        AutoParam.AutoDetectionLevel = level * 10

        atpara_mode = mode
        atpara_rigidity = rigidity
        atpara_rigidity_last = rigidity
        atpara_position = position
        atpara_adaptive = adaptive
        ' -1 means no response pattern is chosen, so InitPara only reads the response back and
        ' does not write it.
        fg_res_pattern = -1
        input_vibration = 0
        ' The starting response is whatever GLB_user_data holds at entry 8 of GLB_FitGain2Step1.
        atpara_response = CInt(Glb0.GLB_user_data(Glb0.GLB_FitGain2Step1(8).assortment, Glb0.GLB_FitGain2Step1(8).no))
        ' One-element arrays keep Clone and the length test in Check_Notch working before the
        ' first measurement.
        ReDim o_data.data(0)
        ReDim old_notch(0)

        StatusSenni = FGSenni.INIT

        mes_status = FG.Status.NONE
        InitFlag = need_ini
        ErrTackFlag = False

    End Sub

    ''' <summary>
    ''' Picks the response from a per-rigidity table; a pattern number past
    ''' GLB_FitGainResponsePatternNoCount falls back to 0, for example count 3 with pattern 5 gives
    ''' 0.
    ''' </summary>
    Friend Sub SetResponsePattern(ByVal pattern_no As Integer, ByVal rigidity As Integer)
        If GLB_FitGainResponsePattern.Count > 0 Then
            If GLB_FitGainResponsePatternNoCount > pattern_no Then fg_res_pattern = pattern_no Else fg_res_pattern = 0
            ' A negative pattern number survives the check above, so it sets the response to 0 and
            ' leaves the pattern negative.
            If fg_res_pattern < 0 Then atpara_response = 0 : Exit Sub
            atpara_response = GLB_FitGainResponsePattern(rigidity).response(fg_res_pattern)
        End If

    End Sub

    ''' <summary>
    ''' Copies the table's time and term for this rigidity into entries 15 and 16 of
    ''' GLB_FitGain2Step1, then sends and reads back each one; the count test above makes sure both
    ''' entries exist.
    ''' </summary>
    Friend Sub SetTwpStageTorqueFilter(ByVal rigidity As Integer)

        Dim index As Integer

        If (GLB_FitGainTwoStageTorqueFilterCount > 0) And (GLB_FitGain2Step1Count > 16) Then
            If rigidity < GLB_FitGainTwoStageTorqueFilterCount Then
                index = 15
                With GLB_FitGain2Step1(index)
                    GLB_user_data(.assortment, .no) = GLB_FitGainTwoStageTorqueFilter(rigidity).time
                    Call MSDA_cmd.MSDA_SendOnePara(CShort(.assortment), CShort(.no))
                    Call MSDA_cmd.MSDA_RecvOnePara(CShort(.assortment), CShort(.no))
                End With
                index = 16
                With GLB_FitGain2Step1(index)
                    GLB_user_data(.assortment, .no) = GLB_FitGainTwoStageTorqueFilter(rigidity).term
                    Call MSDA_cmd.MSDA_SendOnePara(CShort(.assortment), CShort(.no))
                    Call MSDA_cmd.MSDA_RecvOnePara(CShort(.assortment), CShort(.no))
                End With
            End If
        End If
    End Sub
    ''' <summary>
    ''' Looks up the first parameter of the given Kind; the getter returns -1 and the setter does
    ''' nothing when no entry has that Kind.
    ''' </summary>
    Private Property para_data(ByVal kind As String) As Integer
        Get
            para_data = -1
            For Each para1 As Glb0.FitGainParameter In GLB_FitGain2Parameter
                If para1.Kind = kind Then para_data = CInt(GLB_user_data(para1.assortment, para1.no)) : Exit For
            Next
        End Get
        Set(ByVal value As Integer)
            For Each para1 As Glb0.FitGainParameter In GLB_FitGain2Parameter
                If para1.Kind = kind Then GLB_user_data(para1.assortment, para1.no) = value : Exit For
            Next
        End Set
    End Property
    Public ReadOnly Property at_mode As Integer
        Get
            Return atpara_mode
        End Get
    End Property
    Public ReadOnly Property at_rigidity As Integer
        Get
            Return atpara_rigidity
        End Get
    End Property
    Public ReadOnly Property at_rigidity_last As Integer
        Get
            Return atpara_rigidity_last
        End Get
    End Property
    ''' <summary>
    ''' Setting the response directly clears the pattern to -1, so InitPara then reads the device
    ''' value back instead of writing this one.
    ''' </summary>
    Public Property at_response() As Integer
        Get
            Return atpara_response
        End Get
        Set(ByVal value As Integer)
            atpara_response = value
            fg_res_pattern = -1
        End Set
    End Property

    Public ReadOnly Property at_res_pattern As Integer
        Get
            Return fg_res_pattern
        End Get
    End Property
    Public ReadOnly Property at_adaptive As Integer
        Get
            Return atpara_adaptive
        End Get
    End Property
    ''' <summary>
    ''' These views pass straight through to fg_data, so they work only once mon_start,
    ''' Offline_Execute or pat_check has created it.
    ''' </summary>
    Friend ReadOnly Property data(ByVal index As Integer) As List(Of Double)
        Get
            Return fg_data.data(index)
        End Get
    End Property
    Friend ReadOnly Property max(ByVal index As Integer) As Double
        Get
            Return fg_data.max(index)
        End Get
    End Property
    Friend ReadOnly Property min(ByVal index As Integer) As Double
        Get
            Return fg_data.min(index)
        End Get
    End Property
    Friend ReadOnly Property avg(ByVal index As Integer) As Double
        Get
            Return fg_data.avg(index)
        End Get
    End Property
    Friend ReadOnly Property stdv(ByVal index As Integer) As Double
        Get
            Return fg_data.stdv(index)
        End Get
    End Property
    Public ReadOnly Property at_data() As Integer()
        Get
            Try
                ' Hands out a copy so callers cannot change the stored sample; on failure it
                ' returns a one-element array.
                Return CType(o_data.data.Clone(), Integer())
            Catch ex As Exception
                Return New Integer(0) {}
            End Try
        End Get
    End Property
    Friend ReadOnly Property dataNotch() As FitGainData2
        Get
            Return fg_data
        End Get
    End Property
    Public Property at_input_vibration As Double
        Get
            Return input_vibration
        End Get
        Set(ByVal value As Double)
            input_vibration = value
        End Set
    End Property
    Friend WriteOnly Property err_tack_enabled() As Boolean
        Set(ByVal value As Boolean)
            ErrTackFlag = value
        End Set
    End Property
    ''' <summary>
    ''' Appends one sample to the existing fg_data and records the status; any exception gives
    ''' False.
    ''' </summary>
    Public Function AddData(ByRef index() As Integer, ByRef notch() As Integer, ByRef paras() As Integer, ByVal detection As Byte, ByVal status As Integer, ByVal level As Integer, ByVal time As Integer) As Boolean
        AddData = True
        Try
            fg_data.Add(index, notch, paras, detection, level, time)
            mes_status = CType(status, FG.Status)

        Catch ex As Exception
            AddData = False
        End Try

    End Function
    ''' <summary>
    ''' Builds fg_data from caller-supplied arrays without talking to the device; the state machine
    ''' is not advanced.
    ''' </summary>
    Public Function Offline_Execute(ByRef index() As Integer, ByRef notch() As Integer, ByRef paras() As Integer, ByVal detection As Byte, ByVal status As Integer, ByVal level As Integer, ByVal time As Integer) As Boolean
        Offline_Execute = True
        Try
            Call SetOldData()

            Dim listparas As New List(Of Integer)(paras)
            fg_data = New FitGainData2(Me.at_mode, Me.at_rigidity, Me.at_response, index, notch, listparas, detection, level, time)
            mes_status = CType(status, FG.Status)

        Catch ex As Exception
            Offline_Execute = False
        End Try

    End Function

    ''' <summary>
    ''' Call repeatedly; each call does one step and returns the status for that step.
    ''' </summary>
    Public Function Execute() As FG.Status

        Select Case StatusSenni
            Case FGSenni.INIT
                ' If InitPara fails, the state stays INIT and the next call tries again.
                If InitPara() Then
                    InitFlag = False
                    ' The first measurement is started here, but its status is not used; old_notch
                    ' is set from its notch values as the baseline.
                    Call mon_start()
                    ' A rigidity drop or a changed 3G parameter keeps the state at INIT, so
                    ' initialization repeats until neither holds.
                    If Not cng_3rd_check() AndAlso Not down_check() Then
                        If fg_data IsNot Nothing Then old_notch = CType(fg_data.notch.Clone, Integer())
                        StatusSenni = FGSenni.MONITOR
                    End If
                End If
                mes_status = FG.Status.NONE

            Case FGSenni.MONITOR
                ' MONITOR calls mon_start every time, which replaces fg_data with a fresh
                ' single-sample set until a status appears.
                Dim sta As FG.Status = mon_start()
                ' Checks run in order of precedence: a rigidity drop wins over a 3G change, and
                ' both win over the measured status.
                If down_check() Then
                    sta = FG.Status.DOWN
                    StatusSenni = FGSenni.FINISH
                    fg_paras.Clear()
                ElseIf cng_3rd_check() Then
                    sta = FG.Status.PARACHANGED
                    StatusSenni = FGSenni.FINISH
                    fg_paras.Clear()
                ElseIf sta <> FG.Status.NONE Then
                    ' A final status such as OK, RESONATED or an error goes to FINISH; DOING moves
                    ' on to CHECK to collect further samples.
                    If doing_check(sta) Then
                        StatusSenni = FGSenni.FINISH
                        fg_paras.Clear()
                    Else
                        StatusSenni = FGSenni.CHECK
                    End If
                End If
                mes_status = sta

            Case FGSenni.CHECK
                ' In CHECK, samples are added to the existing fg_data instead of restarting it.
                Dim sta As FG.Status = pat_check()
                If down_check() Then
                    sta = FG.Status.DOWN
                    StatusSenni = FGSenni.FINISH
                    fg_paras.Clear()
                ElseIf cng_3rd_check() Then
                    sta = FG.Status.PARACHANGED
                    StatusSenni = FGSenni.FINISH
                    fg_paras.Clear()
                ElseIf (doing_check(sta)) Then
                    StatusSenni = FGSenni.FINISH
                    fg_paras.Clear()
                End If
                mes_status = sta

        End Select

        Return mes_status
    End Function

    ''' <summary>
    ''' セレクトポイント
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>めちゃくちゃやり辛い！！！</remarks>
    Public Function Suspend() As Boolean
        ' Works only while measuring; in any other state it returns False and changes nothing.
        Suspend = False
        Select Case StatusSenni
            Case FGSenni.MONITOR, FGSenni.CHECK

                mes_status = FG.Status.NONE

                AutoParam.MeasureMode = Glb0.E_MeasureMode.Initialization
                ' Here a nonzero result triggers the snapshot, unlike the other calls, which test
                ' the result with (Not r) = 0.
                If MSDA_cmd.MSDA_AutoTuning(AutoParam, fg_paras.ToArray) <> 0 Then
                    Call SetOldData() ' データ更新
                    ' A one-element notch array makes the next Check_Notch only set a new
                    ' baseline, as long as fg_data.notch has a different length.
                    ReDim old_notch(0) ' ノッチをクリア
                End If

                ' Going back to INIT makes the next Execute call re-run InitPara; by then InitFlag
                ' is normally False, so only MS and RS are rewritten.
                StatusSenni = FGSenni.INIT
                Suspend = True
        End Select

    End Function


    ''' <summary>
    ''' パラメータの初期化
    ''' </summary>
    ''' <returns>成否</returns>
    ''' <remarks></remarks>
    Private Function InitPara() As Boolean
        ' Every GoTo end_proc below therefore returns False; a write counts as done only when the
        ' read-back value equals the value sent.
        InitPara = False

        'ここは新しいやり方
        Dim paralist As New List(Of Glb0.Para)
        Dim oldlist As New List(Of Double)
        Dim para As Glb0.Para

        fg_paras = New List(Of Glb0.Para)
        Dim value As Integer
        Dim paraindex As Integer
        Dim index As Integer = 1
        Dim index2 As Integer
        para = Nothing

        ' Only parameters flagged recv are sent with the measurement, up to the first 8 of them.
        For paraindex = 0 To GLB_FitGain2ParameterCount - 1
            para.assortment = CStr(GLB_FitGain2Parameter(paraindex).assortment)
            para.no = CStr(GLB_FitGain2Parameter(paraindex).no)
            If GLB_FitGain2Parameter(paraindex).recv AndAlso fg_paras.Count < 8 Then fg_paras.Add(para)
        Next

        AutoParam.MeasureMode = Glb0.E_MeasureMode.Initialization
        ' Not is bitwise on an Integer, so (Not r) = 0 holds only when r is -1; any other result
        ' skips initialization.
        If (Not MSDA_cmd.MSDA_AutoTuning(AutoParam, CType(fg_paras.ToArray, Glb0.Para()))) = 0 Then
            'ここからMS、RSの初期化
            For paraindex = 0 To GLB_FitGain2ParameterCount - 1
                para.assortment = CStr(GLB_FitGain2Parameter(paraindex).assortment)
                para.no = CStr(GLB_FitGain2Parameter(paraindex).no)
                If Not InitFlag Then
                    ' Pending values are flushed once two are queued, before the next one is
                    ' added; with one MS and one RS entry, both go out in the final flush below.
                    If paralist.Count >= 2 Then
                        '一旦クリアする
                        If MSDA_cmd.MSDA_SendUserPara(paralist.ToArray) Then
                            If Not MSDA_cmd.MSDA_RecvUserPara(paralist.ToArray, True) Then GoTo end_proc
                            For index2 = 0 To paralist.Count - 1
                                ' Compare each read-back value with the value written; a mismatch
                                ' aborts the init.
                                If GLB_user_data(CInt(paralist(index2).assortment), CInt(paralist(index2).no)) <> oldlist(index2) Then GoTo end_proc
                            Next
                            paralist.Clear()
                            oldlist.Clear()
                        Else
                            GoTo end_proc
                        End If
                    End If
                    If GLB_FitGain2Parameter(paraindex).Kind = "MS" Then
                        value = atpara_mode
                        GLB_user_data(CInt(para.assortment), CInt(para.no)) = value
                        paralist.Add(para)
                        oldlist.Add(CDbl(value))
                    ElseIf GLB_FitGain2Parameter(paraindex).Kind = "RS" Then
                        value = atpara_rigidity
                        GLB_user_data(CInt(para.assortment), CInt(para.no)) = value
                        paralist.Add(para)
                        oldlist.Add(CDbl(value))
                    End If
                Else
                    ' Parameters are sent in groups by their order field, and index tracks the
                    ' current group; when the order changes, the pending group is flushed and
                    ' index rises by one, for example orders 1,1,2 send the first two together.
                    If index <> GLB_FitGain2Parameter(paraindex).order Then
                        If MSDA_cmd.MSDA_SendUserPara(paralist.ToArray) Then
                            If Not MSDA_cmd.MSDA_RecvUserPara(paralist.ToArray, True) Then GoTo end_proc
                            For index2 = 0 To paralist.Count - 1
                                If GLB_user_data(CInt(paralist(index2).assortment), CInt(paralist(index2).no)) <> oldlist(index2) Then GoTo end_proc
                            Next
                            paralist.Clear()
                            oldlist.Clear()
                            index += 1
                        Else
                            GoTo end_proc
                        End If
                    End If
                    ' Entries with order 0 are never written.
                    If GLB_FitGain2Parameter(paraindex).order <> 0 Then
                        If GLB_FitGain2Parameter(paraindex).Kind = "MS" Then
                            value = atpara_mode
                            GLB_user_data(CInt(para.assortment), CInt(para.no)) = value
                            paralist.Add(para)
                            oldlist.Add(CDbl(value))
                        ElseIf GLB_FitGain2Parameter(paraindex).Kind = "RS" Then
                            value = atpara_rigidity
                            GLB_user_data(CInt(para.assortment), CInt(para.no)) = value
                            paralist.Add(para)
                            oldlist.Add(CDbl(value))
                        ElseIf GLB_FitGain2Parameter(paraindex).Kind = "PS" Then
                            value = atpara_position
                            GLB_user_data(CInt(para.assortment), CInt(para.no)) = value
                            paralist.Add(para)
                            oldlist.Add(CDbl(value))
                        ElseIf GLB_FitGain2Parameter(paraindex).Kind = "AF" Then
                            value = atpara_adaptive
                            GLB_user_data(CInt(para.assortment), CInt(para.no)) = value
                            paralist.Add(para)
                            oldlist.Add(CDbl(value))
                        ElseIf (GLB_FitGain2Parameter(paraindex).Kind = "3G") OrElse CInt(GLB_FG_StepCondition) < FG.StepConditionLevel.Level4 Then
                            If IsNumeric(GLB_FitGain2Parameter(paraindex).def) Then
                                value = GLB_FitGain2Parameter(paraindex).def
                                GLB_user_data(CInt(para.assortment), CInt(para.no)) = value
                                paralist.Add(para)
                                oldlist.Add(CDbl(value))
                            End If
                        End If
                    End If
                End If
            Next
            ' Flush whatever is still queued when the loop ends.
            If paralist.Count > 0 Then
                If MSDA_cmd.MSDA_SendUserPara(paralist.ToArray) Then
                    If Not MSDA_cmd.MSDA_RecvUserPara(paralist.ToArray, True) Then GoTo end_proc
                    For index2 = 0 To paralist.Count - 1
                        If GLB_user_data(CInt(paralist(index2).assortment), CInt(paralist(index2).no)) <> oldlist(index2) Then GoTo end_proc
                    Next
                    paralist.Clear()
                    oldlist.Clear()
                Else
                    GoTo end_proc
                End If
            End If

            ' Entry 8 of GLB_FitGain2Step1 locates the response parameter; a fixed location is
            ' used when the table is shorter.
            If GLB_FitGain2Step1Count > 8 Then
                para.assortment = CStr(GLB_FitGain2Step1(8).assortment)
                para.no = CStr(GLB_FitGain2Step1(8).no)
            Else
                para.assortment = CStr(2)
                para.no = CStr(22)
            End If
            If fg_res_pattern >= 0 Then
                GLB_user_data(CInt(para.assortment), CInt(para.no)) = atpara_response
                Call MSDA_cmd.MSDA_SendOnePara(CShort(para.assortment), CShort(para.no))
            End If
            ' Read back in every case, so atpara_response always ends up holding the device's
            ' current value.
            Call MSDA_cmd.MSDA_RecvOnePara(CShort(para.assortment), CShort(para.no))
            atpara_response = CInt(GLB_user_data(CInt(para.assortment), CInt(para.no)))

            InitPara = True
        End If
end_proc:
    End Function
    ''' <summary>
    ''' Starts a monitoring measurement and rebuilds fg_data from the snapshot plus the current
    ''' update parameters; it only evaluates a status once the sample counter in latest_data(0) is
    ''' above zero, so it returns NONE until then.
    ''' </summary>
    Private Function mon_start() As FG.Status
        mon_start = FG.Status.NONE

        AutoParam.MeasureMode = Glb0.E_MeasureMode.Monitoring
        If (Not MSDA_cmd.MSDA_AutoTuning(AutoParam, CType(fg_paras.ToArray, Glb0.Para()))) = 0 Then
            SetOldData() ' データ更新

            Dim listData As New List(Of Integer)

            RecvUpdatePara(listData) ' パラメータの現在値

            'データ代入
            fg_data = New FitGainData2(Me.at_mode, Me.at_rigidity, Me.at_response _
                                    , o_data.data, listData _
                                    , AutoParam.AutoDetection, AutoParam.AutoDetectionLevel, AutoParam.MeasureTime)

            If fg_data.latest_data(0) > 0 Then
                mon_start = err_check() ' チェック
            End If

        End If

    End Function
    ''' <summary>
    ''' Adds a sample only when the counter in GLB_autotune_data(0) differs from the last one
    ''' stored, so repeated calls with no new sample return NONE.
    ''' </summary>
    Private Function pat_check() As FG.Status
        pat_check = FG.Status.NONE

        If (Not MSDA_cmd.MSDA_AutoTuning(AutoParam, CType(fg_paras.ToArray, Glb0.Para()))) = 0 Then
            SetOldData() ' データ更新

            If fg_data.latest_data(0) <> GLB_autotune_data(0) Then

                Dim listData As New List(Of Integer)

                Call RecvUpdatePara(listData) ' パラメータの現在値

                fg_data.Add(GLB_autotune_data, listData _
                                    , AutoParam.AutoDetection, AutoParam.AutoDetectionLevel, AutoParam.MeasureTime)
                pat_check = err_check() ' チェック

            End If
        End If
    End Function
    ''' <summary>
    ''' Rules are tested in priority order, and the first match sets the status and the three
    ''' display strings; for example counter 3 with MeasureCount 5 gives DOING, "3", "" and "5".
    ''' </summary>
    Private Function err_check() As FG.Status

        err_check = FG.Status.NONE

        If Check_Notch() Then
            err_check = FG.Status.RESONATED
            o_data.box1 = fg_data.latest_data(0).ToString
            o_data.box2 = ""
            o_data.box3 = AutoParam.MeasureCount.ToString
            'ノッチ判定へ
        ElseIf GLB_FG_StepCondition > FG.StepConditionLevel.Level2 AndAlso fg_data.latest_data(22) >= GLB_FitGainVibrationTimes Then
            err_check = FG.Status.VIVRATION
            o_data.box1 = CStr(fg_data.latest_data(3))
            o_data.box2 = ""
            o_data.box3 = CStr(fg_data.latest_data(22))
            '特定条件下におけるエラートラック
        ElseIf ErrTackFlag AndAlso (AutoParam.MeasureTime < 2000) AndAlso fg_data.latest_data(5) = fg_data.latest_data(1) Then
            err_check = FG.Status.ERR_TACK
            o_data.box1 = fg_data.max(5).ToString
            o_data.box2 = fg_data.avg_str(5)
            o_data.box3 = fg_data.min(5).ToString
        ElseIf fg_data.latest_data(0) >= AutoParam.MeasureCount Then
            ' When the sample target is reached, ERR_FRICTION is reported if values 16 to 19 are
            ' the same in every sample (min equals max); otherwise OK.
            If fg_data.min(16) = fg_data.max(16) And _
               fg_data.min(17) = fg_data.max(17) And _
               fg_data.min(18) = fg_data.max(18) And _
               fg_data.min(19) = fg_data.max(19) Then
                err_check = FG.Status.ERR_FRICTION
            Else
                err_check = FG.Status.OK
            End If
            o_data.box1 = fg_data.latest_data(0).ToString
            o_data.box2 = ""
            o_data.box3 = AutoParam.MeasureCount.ToString
        Else
            err_check = FG.Status.DOING
            o_data.box1 = fg_data.latest_data(0).ToString
            o_data.box2 = ""
            o_data.box3 = AutoParam.MeasureCount.ToString
        End If

    End Function
    ''' <summary>
    ''' Reports a change only when the old and new notch arrays have the same length and any element
    ''' differs; it always stores the new array as the next baseline.
    ''' </summary>
    Private Function Check_Notch() As Boolean
        Check_Notch = False
        If old_notch.Length = fg_data.notch.Length Then
            For index As Integer = 0 To fg_data.notch.Length - 1
                If old_notch(index) <> fg_data.notch(index) Then Check_Notch = True : Exit For
            Next
        End If
        old_notch = CType(fg_data.notch.Clone, Integer())
    End Function
    ''' <summary>
    ''' True as soon as any 3G parameter differs from its default; with no 3G entries it returns
    ''' False.
    ''' </summary>
    Private Function cng_3rd_check() As Boolean
        cng_3rd_check = True
        For index_3 As Integer = 0 To GLB_FitGain2ParameterCount - 1
            With GLB_FitGain2Parameter(index_3)
                If .Kind = "3G" Then
                    If GLB_user_data(.assortment, .no) <> .def Then Exit Function
                End If
            End With
        Next
        cng_3rd_check = False
    End Function
    ''' <summary>
    ''' Maps a step's status to whether the sequence should finish, and may rewrite it: DOING
    ''' becomes OK when the previous status was OK, and ERR_FRICTION is reported as OK.
    ''' </summary>
    Private Function doing_check(ByRef Sta As FG.Status) As Boolean
        Select Case Sta
            Case FG.Status.NONE
                ' NONE and DOING keep measuring; every other status finishes.
                doing_check = False
            Case FG.Status.DOING
                If mes_status = FG.Status.OK Then
                    Sta = FG.Status.OK
                End If
                doing_check = False
            Case FG.Status.OK
                doing_check = True
            Case FG.Status.ERR_FRICTION
                Sta = FG.Status.OK
                doing_check = True
            Case Else
                doing_check = True
        End Select
    End Function
    ''' <summary>
    ''' Reports a drop when the device's RS value is below the requested rigidity, for example 12
    ''' requested and 10 read gives true, and at_rigidity_last becomes 10; -1 from a missing RS
    ''' entry never counts as a drop.
    ''' </summary>
    Private Function down_check() As Boolean
        down_check = False
        Dim rs As Integer = para_data("RS")
        If rs >= 0 AndAlso rs < atpara_rigidity Then
            o_data.box1 = atpara_rigidity.ToString
            o_data.box2 = ""
            o_data.box3 = rs.ToString
            atpara_rigidity_last = rs
            down_check = True
        End If
    End Function
    ''' <summary>
    ''' 現在のパラメータ値の取得
    ''' </summary>
    ''' <param name="paraVal"></param>
    ''' <remarks></remarks>
    Private Sub RecvUpdatePara(ByRef paraVal As List(Of Integer))

        Dim value As Integer
        Dim para As Glb0.Para = Nothing
        Dim paralist As New List(Of Glb0.Para)

        ' The caller's list is replaced by a new one, so it never keeps values from an earlier
        ' call.
        paraVal = New List(Of Integer)
        For index As Integer = 0 To GLB_FG_UpdateParaCount - 1
            para.assortment = CStr(GLB_FG_UpdatePara(index).Assortment)
            para.no = CStr(GLB_FG_UpdatePara(index).No)
            paralist.Add(para)
        Next

        If paralist.Count > 0 Then
            ' All update parameters are read in one call, and its result is not checked; the
            ' values are then taken from GLB_user_data in table order.
            Call MSDA_cmd.MSDA_RecvUserPara(paralist.ToArray, True)
            paralist.Clear()
        End If

        For index As Integer = 0 To GLB_FG_UpdateParaCount - 1
            value = CInt(GLB_user_data(GLB_FG_UpdatePara(index).Assortment, GLB_FG_UpdatePara(index).No))
            paraVal.Add(value)
        Next

    End Sub

    ''' <summary>
    ''' Sends the same recv list as InitPara in Initialization mode without changing state or
    ''' writing parameters; True only when the call returns -1.
    ''' </summary>
    Public Function Holding() As Boolean
        Holding = False

        fg_paras = New List(Of Glb0.Para)

        Dim para As Glb0.Para = Nothing
        Dim index As Integer

        For index = 0 To GLB_FitGain2ParameterCount - 1

            para.assortment = CStr(GLB_FitGain2Parameter(index).assortment)
            para.no = CStr(GLB_FitGain2Parameter(index).no)
            If GLB_FitGain2Parameter(index).recv AndAlso fg_paras.Count < 8 Then fg_paras.Add(para)

        Next
        AutoParam.MeasureMode = Glb0.E_MeasureMode.Initialization
        If 0 = (Not MSDA_cmd.MSDA_AutoTuning(AutoParam, fg_paras.ToArray)) Then
            Holding = True
        End If
    End Function
    Public Function GetStatus() As FG.Status
        Return mes_status
    End Function
    ''' <summary>
    ''' Returns the status together with the three display strings set by the last check.
    ''' </summary>
    Public Overridable Function GetStatus(ByRef box1 As String, ByRef box2 As String, ByRef box3 As String) As FG.Status

        Dim tmp As FG.Status = mes_status
        box1 = o_data.box1
        box2 = o_data.box2
        box3 = o_data.box3
        Return tmp

    End Function
    ''' <summary>
    ''' Copies the latest device sample; the display strings are reset to counter and target only
    ''' while no status has been reported yet.
    ''' </summary>
    Private Sub SetOldData()
        o_data.data = CType(GLB_autotune_data.Clone, Integer())
        If mes_status = FG.Status.NONE Then
            o_data.box1 = GLB_autotune_data(0).ToString
            o_data.box2 = ""
            o_data.box3 = AutoParam.MeasureCount.ToString
        End If
    End Sub

End Class
End Namespace
