' Declares the data shapes the fit-gain tuning form uses internally, plus a few helper routines
' for step timing, returning to the start position and confirming a reset. Structures hold
' compensation settings, keyed display strings, measured data series, friction samples and
' per-step timing records. MeasuringTime_Log adds elapsed time into the t_log record of the
' current step: Start clears that record and marks a start instant, Restart only re-marks the
' instant, and Finish adds the interval. DoStartReturn and CmdFitGain_EndMsg queue a step move
' back toward startPos through trd_InReserveCommand, and the two Change functions ask the user
' before resetting.
Imports Gantry
Imports FFTTuning

Namespace Project1
Partial Friend Class FrmFitGain2
	Inherits System.Windows.Forms.Form
#Region "Structure & Enum"
    ''' <summary>
    ''' Groups integer motion and timing settings with double load and friction values so the whole
    ''' set can be passed around and duplicated as one value.
    ''' </summary>
    Public Structure Comp_Value


        Public M_Mod As Integer
        Public M_Val As Integer
        Public Acc As Integer
        Public V_max As Integer
        Public T_Com As Integer
        Public T_Acc As Integer
        Public T_ALL As Integer
        Public T_FIR As Integer
        Public Inertia As Double
        Public OffsetLoad As Double
        Public DynamicFriction As Double
        Public ViscousFriction As Double


        ''' <summary>
        ''' Copies from Me into obj, so a.Copy(b) overwrites b with a's fields. ByRef is required
        ''' because a structure passed ByVal would be a copy, and the caller's variable would stay
        ''' unchanged.
        ''' </summary>
        Public Sub Copy(ByRef obj As Comp_Value)

            obj.M_Mod = M_Mod
            obj.M_Val = M_Val
            obj.Acc = Acc
            obj.V_max = V_max
            obj.T_Com = T_Com
            obj.T_Acc = T_Acc
            obj.T_ALL = T_ALL
            obj.T_FIR = T_FIR
            obj.Inertia = Inertia
            obj.OffsetLoad = OffsetLoad
            obj.DynamicFriction = DynamicFriction
            obj.ViscousFriction = ViscousFriction


        End Sub

    End Structure

    ' サマリー計測モード
    Private Enum MesModes
        EqRig       '剛性設定基準
        dvgStep
        Outer
    End Enum

    'イメージレイアウト
    Private Enum CheckImage
        Up
        Down
    End Enum

    '送りねじ方式時の方向
    Private Enum Dir
        Ccw
        Cw
    End Enum

    'ステップカウント状態保持
    Private Enum StatusStep
        None
        Step1
        Step2
        Step3
    End Enum

    '自動実行時の状態保持
    Private Enum StatusSenni
        None
        Step1_Kidou
        Step1_SrvOff
        Step2_SrvLock
        Step2_JogCcw
        Step2_JogCw
        Step3_StepMax
        Step3_StepMin
        Step3_Pause
        StepEx_Inertia
    End Enum
    ''' <summary>
    ''' None = -1 marks that no command is pending. SrvOff and SrvOn take the implicit values 0 and
    ''' 1, and Wait is fixed at 9.
    ''' </summary>
    Private Enum ReserveCommand
        None = -1
        SrvOff
        SrvOn
        Wait = 9
    End Enum

    ''' <summary>
    ''' フィットゲイン調整_Pnl感度着目
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum trdReserveCommand
        ''' <summary>
        ''' None = -1 is the empty marker. The rest count up from 0 in declaration order, so SrvStop
        ''' = 0 and StepMax = 5, StepMin = 6 and MesInertia = 8. DoStartReturn writes StepMax or
        ''' StepMin into trd_InReserveCommand.
        ''' </summary>
        None = -1
        SrvStop
        SrvOff
        SrvOn
        JogCcw
        JogCw
        StepMax
        StepMin
        ErrGet
        MesInertia
    End Enum

    ''' <summary>
    ''' The Key, Value and Format properties are read-only, but the backing fields are Public, so
    ''' callers can still assign them directly.
    ''' </summary>
    Private Structure indexdata

        Public Sub New(ByVal key As Integer, ByVal value As String, ByVal format As String)
            _key = key
            _value = value
            _format = format
        End Sub

        Public ReadOnly Property Key() As Integer
            Get
                Return (Me._key)
            End Get
        End Property
        Public _key As Integer

        Public ReadOnly Property Value() As String
            Get
                Return (Me._value)
            End Get
        End Property
        Public _value As String

        Public ReadOnly Property Format() As String
            Get
                Return (Me._format)
            End Get
        End Property
        Public _format As String

    End Structure

	Private Structure fgdata

		''' <summary>
		''' Data gets a new list built from dt, so later changes to the caller's list do not reach
		''' the stored copy. A Nothing dt makes the List constructor throw. This overload leaves
		''' Data2 as Nothing.
		''' </summary>
		Public Sub New(ByVal rg As Integer, ByVal md As Integer, ByVal pt As Integer, ByVal rp As Integer, ByVal dt As List(Of Double))
			Rigidity = rg
			Mode = md
			Pattern = pt
			Response = rp
			Data = New List(Of Double)(dt)
		End Sub

		''' <summary>
		''' Same as the single-series constructor, but it also copies dt2 into a separate Data2
		''' list.
		''' </summary>
		Public Sub New(ByVal rg As Integer, ByVal md As Integer, ByVal pt As Integer, ByVal rp As Integer, ByVal dt As List(Of Double), ByVal dt2 As List(Of Double))
			Rigidity = rg
			Mode = md
			Pattern = pt
			Response = rp
			Data = New List(Of Double)(dt)
			Data2 = New List(Of Double)(dt2)
		End Sub

		Public Rigidity As Integer
		Public Mode As Integer
		Public Pattern As Integer
		Public Response As Integer
		Public Data As List(Of Double)
		Public Data2 As List(Of Double)

	End Structure


    Private Structure opdata
        ''' <summary>
        ''' A structure cannot have a parameterless Sub New here, so paras stays Nothing until
        ''' Initialize runs. The numeric 0 is stored in the String field vib_freq_txt as "0" through
        ''' implicit conversion.
        ''' </summary>
        Public Sub Initialize()
            Enabled = False
            index = -1
            vib_freq_txt = 0
            paras = New List(Of Double)
        End Sub

        Public Enabled As Boolean
        Public index As Integer
        Public vib_freq_txt As String
        Public paras As List(Of Double)
    End Structure

    Private Structure actSettings
        Public actSpeed As Integer
        Public accTime As Integer
    End Structure
#End Region


#Region "Measuring Log Time"
    Private Structure t_log
        Dim StartTime As Date
        Dim EndTime As Date
        Dim Pass As TimeSpan

        ''' <summary>
        ''' A time-only string parses to midnight of the current date, so StartTime and EndTime are
        ''' reset to today 00:00:00. Pass is cleared to zero because Finish adds to it rather than
        ''' replacing it.
        ''' </summary>
        Public Sub Initialize()
            StartTime = DateTime.Parse("00:00:00")
            EndTime = DateTime.Parse("00:00:00")
            Pass = TimeSpan.Parse("00:00:00")
        End Sub
    End Structure

    Private Enum Step3Measure
        First
        Second
        FirstWait
    End Enum

    Private Enum Step4Measure
        Friction
        FricWait
        First
    End Enum
    '一度測定で一回推定までとるためのEnum
    'rev時に追加

    Private Enum MeasuringTimeMode
        Start
        Restart
        Finish
    End Enum

#End Region

    Private Enum Step4ActSelectType
        Inside
        Outside
    End Enum

    Private Structure inipara
        Dim old As Integer
        Dim init As Integer
    End Structure



#Region "保存フォルダを選択する際 SpFTL"

    Private Structure LCPara
        Dim Assortment As Integer
        Dim No As Integer
        Dim Value As Integer
    End Structure

#End Region

    Private Structure PnlBar
        Dim Left As Integer
        Dim Width As Integer

        Dim Top As Integer
        Dim Height As Integer

        Dim Color As Color
    End Structure




    ''' <summary>
    ''' Pairs one friction torque setting with the settling time measured for it.
    ''' </summary>
    Private Structure fricdata
        Public vfTrq As Integer
        Public settling_time As Double

        Sub New(friction As Integer, data As Double)
            Me.vfTrq = friction
            Me.settling_time = data
        End Sub
    End Structure

    Private Sub MeasuringTime_Log(ByVal mode As MeasuringTimeMode)
        ' Static locals keep their values between calls. st is the instant of the last Start or
        ' Restart, and sstep is the step that was active at that moment.
        Static st As Date = DateTime.Parse("00:00:00")
        Static sstep As FG_StepCondition = FG_StepCondition.None
        Dim et As Date

        Select Case mode

            Case MeasuringTimeMode.Start
                sstep = GLB_FG_StepCondition
                st = Date.Now

                ' The record is chosen by GLB_FG_StepCondition, and for steps 3 and 4 also by
                ' Step3Select or Step4Select. Any other step only sets st and sstep, and no record
                ' is touched.
                Select Case GLB_FG_StepCondition
                    Case FG_StepCondition.Step2
                        Step2TimeLog.Initialize()
                        Step2TimeLog.StartTime = st

                    Case FG_StepCondition.Step3
                        If Step3Select = Step3Measure.Second Then
                            Step3TimeLog2.Initialize()
                            Step3TimeLog2.StartTime = st
                        Else
                            Step3TimeLog1.Initialize()
                            Step3TimeLog1.StartTime = st
                        End If

                    Case FG_StepCondition.Step4
                        If Step4Select = Step4Measure.Friction Then
                            Step4TimeLogFric.Initialize()
                            Step4TimeLogFric.StartTime = st
                        Else
                            Step4TimeLog.Initialize()
                            Step4TimeLog.StartTime = st
                        End If

                    Case FG_StepCondition.Step5
                        Step5TimeLog.Initialize()
                        Step5TimeLog.StartTime = st

                End Select

            ' Restart does not call Initialize, so the next Finish adds a new interval on top of
            ' the existing Pass. Example: Start 10:00:00 and Finish 10:00:30 gives 30 s; Restart
            ' 10:01:00 and Finish 10:01:20 raises Pass to 50 s.
            Case MeasuringTimeMode.Restart
                sstep = GLB_FG_StepCondition
                st = Date.Now

            Case MeasuringTimeMode.Finish
                et = Date.Now

                ' If the step changed since the last Start or Restart, the interval is dropped.
                ' Step3Select and Step4Select are read again at Finish, so if they changed in
                ' between, the time goes to the record they select now.
                If sstep = GLB_FG_StepCondition Then
                    Select Case GLB_FG_StepCondition
                        Case FG_StepCondition.Step2
                            Step2TimeLog.EndTime = et
                            Step2TimeLog.Pass += et.Subtract(st)

                        Case FG_StepCondition.Step3
                            If Step3Select = Step3Measure.Second Then
                                Step3TimeLog2.EndTime = et
                                Step3TimeLog2.Pass += et.Subtract(st)
                            Else
                                Step3TimeLog1.EndTime = et
                                Step3TimeLog1.Pass += et.Subtract(st)
                            End If

                        Case FG_StepCondition.Step4
                            If Step4Select = Step4Measure.Friction Then
                                Step4TimeLogFric.EndTime = et
                                Step4TimeLogFric.Pass += et.Subtract(st)
                            Else
                                Step4TimeLog.EndTime = et
                                Step4TimeLog.Pass += et.Subtract(st)
                            End If

                        Case FG_StepCondition.Step5
                            Step5TimeLog.EndTime = et
                            Step5TimeLog.Pass += et.Subtract(st)

                    End Select
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Runs DoStartReturn first, which may set returnflg and queue a step. The flag is cleared only
    ''' once the message box returns Ok.
    ''' </summary>
    Private Sub CmdFitGain_EndMsg(ByVal SelectMove As Integer)
        Dim result As MsgBoxResult

        DoStartReturn(SelectMove)
        result = MsgBox(rm.GetString("FrmFitGain_CmdRetryAll_End"), MsgBoxStyle.OkOnly, Me.Text)
        If result = MsgBoxResult.Ok Then
            returnflg = False
        End If
    End Sub

    Private Sub DoStartReturn(ByVal SelectMove As Integer)

        ' The button click always happens, before the SelectMove check.
        btnStep3_ON.PerformClick()
        'このタイミングではまだテストモータ軸で動作しているはず。
        If SelectMove >= 2 Then
            Exit Sub

        End If
        ' When already at startPos, nothing is queued. Otherwise the direction comes from the
        ' comparison: with g_TesMotor = 100 and startPos = 250, 100 < 250, so StepMax is queued;
        ' with g_TesMotor = 300, StepMin is queued.
        If g_TesMotor = startPos Then
        Else
            returnflg = True
            If g_TesMotor < startPos Then
                trd_InReserveCommand = trdReserveCommand.StepMax
            Else
                trd_InReserveCommand = trdReserveCommand.StepMin
            End If
        End If

    End Sub
#Region "調整中にパラメータを変更"

    ''' <summary>
    ''' Returns True only when UTY_Sure confirms, and only in that case runs
    ''' btnReset_Click_Sub(True). On False nothing is reset, so the caller should keep the current
    ''' state.
    ''' </summary>
    Private Function ChangeDuringInterruption() As Boolean
        Dim msg As String
        Dim ttl As String
        Dim ret As Boolean

        msg = rm.GetString("FrmFitGain2_Change_During_Interruption_Msg")
        ttl = "よろしいですか？"

        If uty.UTY_Sure(msg, ttl) Then
            btnReset_Click_Sub(True)
            ret = True

        Else
            ret = False

        End If

        ChangeDuringInterruption = ret

    End Function
#End Region

#Region "Measurement End時にパラメータを変更"

    ''' <summary>
    ''' Follows the same confirm-then-reset flow as ChangeDuringInterruption and differs only in the
    ''' resource message shown.
    ''' </summary>
    Private Function ChangeMeasurementEnd() As Boolean
        Dim msg As String
        Dim ttl As String
        Dim ret As Boolean

        msg = rm.GetString("FrmFitGain2_Change_Measurement_End_Msg")
        ttl = "よろしいですか？"

        If uty.UTY_Sure(msg, ttl) Then
            btnReset_Click_Sub(True)
            ret = True

        Else
            ret = False

        End If

        ChangeMeasurementEnd = ret

    End Function

#End Region

End Class
End Namespace
