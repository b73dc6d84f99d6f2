' Runs a multi-phase tuning search as a chain of FitGainChk2 measurements in fg_list, where the
' newest entry is the one being measured. A caller first prepares a phase with one of these:
' StartRigidity then StartRigidityParameter, StartFriction, StartResponse then
' StartResponseParameter, Measure, or AddData for offline replay. It then polls Execute, which
' passes each poll to the mes_ routine of the current phase. Each mes_ routine runs the active
' check once and copies its results into the o_data snapshot that the at_ properties and GetStatus
' read. It then waits, retries by replacing the active check, or advances by appending a new one.
' The retry and acceptance rules share the tryCT and cngCT counters, and Suspend, Resumed and
' Finish work on the same list and snapshot.
Namespace Project1
''' <summary>
''' Keeps the settings given to the constructor (m_ fields) apart from the working values (now_
''' fields) that each phase moves while it searches.
''' </summary>
Public Class FitGainExe2
    '''<summary>フィットゲインデータ</summary>
    Private m_position As Integer       '振動抑制部位
    ''' <summary>
    ''' Once cngCT reaches this count, a RESONATED result is accepted and the phase moves on; below
    ''' it the same setting is measured again.
    ''' </summary>
    Private m_count As Integer          '共振検出回数
    Private m_level As Integer          '振幅レベル
    Private m_mode As Integer           '固有振動数モード
    Private m_rigidity As Integer       '剛性
    Private m_adaptive As Integer       ''適応型ノッチ
    ''' <summary>
    ''' Detection value passed to every new check; AddData overwrites it with the value of each
    ''' replayed sample set.
    ''' </summary>
    Private m_detection As Integer
    ''' <summary>
    ''' Set by StartRigidity; GetMaxRigidity derives a new limit from notch frequency only when this
    ''' is ResonanceFreq.
    ''' </summary>
    Private m_rigidity_end_condition As Glb0.Step3SearchMode
    ''' <summary>
    ''' Rigidity the current check runs at; the rigidity phase raises it by one per accepted step,
    ''' and set_end_rigidity lowers it to the final result.
    ''' </summary>
    Private now_rigidity As Integer
    ''' <summary>
    ''' Exclusive upper limit for now_rigidity: the rigidity phase advances only while now_rigidity
    ''' is below it and ends at max_rigidity - 1.
    ''' </summary>
    Private max_rigidity As Integer

    Private retryCT As Integer
    ''' <summary>
    ''' Counts unexpected results at one setting, with 3 allowed before moving on; the friction and
    ''' response phases also use it to mark that a first DOWN was already seen.
    ''' </summary>
    Private tryCT As Integer
    ''' <summary>
    ''' Counts RESONATED results at one setting and is compared against m_count.
    ''' </summary>
    Private cngCT As Integer

    '''<summary>FitGainデータ管理クラス</summary>
    Private fg_list As List(Of FitGainChk2)
    ''' <summary>
    ''' Selections still to be measured in the response phase; the head is the one in progress and
    ''' is removed once its patterns are done.
    ''' </summary>
    Private sel_data As List(Of FG.SelPara2)

    ''' <summary>
    ''' Base measurement time; now_mestime starts from it, is set to 2000 after an ERR_TACK result
    ''' and is restored when rigidity rises.
    ''' </summary>
    Private m_mestime As Integer
    Private now_mestime As Integer
    ''' <summary>
    ''' Response pattern of the newest check, read back from the check after each SetResponsePattern
    ''' call so that later checks and next_res_pattern continue from the value the check accepted.
    ''' </summary>
    Private now_res_pattern As Integer
    ''' <summary>
    ''' Rigidity passed with every SetResponsePattern call; the response phase sets it to the
    ''' highest rigidity among the selections.
    ''' </summary>
    Private response_rigidity As Integer
    ''' <summary>
    ''' 0 when GLB_FitGainTables has entries and -1 when it is empty; at -1 GetMaxRigidity skips the
    ''' table search.
    ''' </summary>
    Private gain_index As Integer
    ''' <summary>
    ''' Constant factor from CalcInputVibration_FixedValue, computed by StartResponseParameter (when
    ''' initf is set) or by Measure, and then scaled by CalcInputVibration.
    ''' </summary>
    Private calc_fixed_value As Double
    ''' <summary>
    ''' Friction values the friction phase steps through; SendFriction sends the one at fric_index.
    ''' </summary>
    Private fricList As List(Of Integer)
    Private fric_index As Integer
    ''' <summary>
    ''' Copied into err_tack_enabled on each new check; the start routines and Measure set it True.
    ''' </summary>
    Private ErrTackFlag As Boolean
    ''' <summary>
    ''' When set, new checks also get SetTwpStageTorqueFilter, and set_next_sel_data runs two extra
    ''' preliminary checks.
    ''' </summary>
    Private f_HighRes As Boolean
    ''' <summary>
    ''' Current phase; Execute dispatches on it, and GetStatus reports nothing while it is NONE.
    ''' </summary>
    Private StatusSenni As FGSenni = FGSenni.NONE
    ''' <summary>
    ''' Result of the most recent check run, returned by Execute and GetStatus.
    ''' </summary>
    Private ChkState As FG.Status
    ''' <summary>
    ''' Snapshot of the last check's results, copied after each check run and exposed by the at_
    ''' properties. Initialize sets every number to -1 but leaves data as it was.
    ''' </summary>
    Private Structure olddata
        Dim data As FitGainChk2
        Dim mode As Integer
        Dim rigidity As Integer
        Dim max_rigidity As Integer
        Dim response As Integer
        Dim res_pattern As Integer
        Sub Initialize()
            mode = -1
            rigidity = -1
            max_rigidity = -1
            response = -1
            res_pattern = -1
        End Sub
    End Structure
    Private o_data As olddata
    ''' <summary>
    ''' Phases of the run: NONE until a start routine picks one, and FINISH once a phase ends, which
    ''' makes Execute return True.
    ''' </summary>
    Private Enum FGSenni
        NONE = 0
        RIGIDITY = 1
        FRICTION = 2
        RESPONSE = 3
        MANUAL = 4
        FINISH = 5
    End Enum


    '''<summary>コンストラクタ（初期化）</summary>
    '''<param name="position">振動抑制部位</param>
    '''<param name="count">共振検出回数</param>
    '''<param name="rigidity">剛性</param>
    '''<param name="level">振幅レベル</param>
    '''<param name="mode">固有振動数モード</param>
    Public Sub New(position As Integer, count As Integer, rigidity As Integer, level As Integer, mode As Integer, adaptive As Integer, MesTime As Integer, detection As Byte, need_ini As Boolean)
        ' Stores the settings and creates the first check from them, so fg_list holds one entry
        ' before any phase starts.
        Me.m_position = position
        Me.m_count = count
        Me.m_rigidity = rigidity
        Me.now_rigidity = rigidity
        Me.m_level = level
        Me.m_mode = mode
        Me.m_adaptive = adaptive
        Me.m_detection = detection
        ' Both start at -1 until a phase sets them.
        Me.now_res_pattern = -1
        Me.response_rigidity = -1
        Me.m_mestime = MesTime
        Me.now_mestime = MesTime
        Me.ErrTackFlag = False
        Me.f_HighRes = False
        Dim new_chk As FitGainChk2 = New FitGainChk2(position, count, rigidity, level, mode, adaptive, MesTime, detection, need_ini)
        Me.fg_list = New List(Of FitGainChk2)
        Me.fg_list.Add(new_chk)

        ' The snapshot starts with -1 values, so at_mode, at_rigidity and the other at_ values
        ' read -1 until a check result has been copied.
        Me.o_data.Initialize()
        Me.StatusSenni = FGSenni.NONE
        Me.tryCT = 0
        Me.cngCT = 0
        Dim off As Integer
        If Glb0.GLB_FG2_MoterType = Glb0.FG2_MoterType.Set_Linear Then        '2015.08.24
            off = CInt(Glb0.GLB_user_data(9, 11))
        Else
            off = CInt(Glb0.GLB_user_data(16, 3))
        End If

        ' With no fit gain tables loaded, gain_index is -1 and GetMaxRigidity keeps the current
        ' limit.
        If (Glb0.GLB_FitGainTables.Count - 1) < 0 Then
            gain_index = -1
        Else
            gain_index = 0
        End If
    End Sub

    ''' <summary>
    ''' The at_ properties read the o_data snapshot, so they show the last check that was run,
    ''' suspended or resumed, not the settings of the check that will run next.
    ''' </summary>
    Public ReadOnly Property at_mode As Integer
        Get
            Return Me.o_data.mode
        End Get
    End Property
    ''' <summary>
    ''' Upper limit taken from step-1 entry 4, falling back to 4 if the entry cannot be read.
    ''' </summary>
    Private ReadOnly Property at_mode_max As Integer
        Get
            Dim mx As Integer
            Try
                mx = Glb0.GLB_FitGain2Step1(4).max
            Catch ex As Exception
                mx = 4
            End Try
            Return mx
        End Get
    End Property
    Public ReadOnly Property at_rigidity As Integer
        Get
            Return Me.o_data.rigidity
        End Get
    End Property
    ''' <summary>
    ''' Upper limit taken from step-1 entry 3, falling back to 31; GetMaxRigidity clamps its result
    ''' to this value.
    ''' </summary>
    Private ReadOnly Property at_rigidity_max As Integer
        Get
            Dim mx As Integer
            Try
                mx = Glb0.GLB_FitGain2Step1(3).max
            Catch ex As Exception
                mx = 31
            End Try
            Return mx
        End Get
    End Property
    Public ReadOnly Property at_response As Integer
        Get
            Return Me.o_data.response
        End Get
    End Property
    Public ReadOnly Property at_res_pattern As Integer
        Get
            Return Me.o_data.res_pattern
        End Get
    End Property
    ''' <summary>
    ''' Base time from the constructor; next_mestime gives the time the next check will use, which
    ''' is 2000 after an ERR_TACK result.
    ''' </summary>
    Public ReadOnly Property at_mestime As Integer
        Get
            Try
                at_mestime = Me.m_mestime
            Catch ex As Exception
                at_mestime = 1000
            End Try
        End Get
    End Property
    Public ReadOnly Property next_mestime As Integer
        Get
            Try
                next_mestime = Me.now_mestime
            Catch ex As Exception
                next_mestime = 1000
            End Try
        End Get
    End Property
    Public ReadOnly Property at_data As FitGainChk2
        Get
            Return Me.o_data.data
        End Get
    End Property
    ''' <summary>
    ''' Hands out the live list, so a caller that changes it changes the check sequence the phases
    ''' work on.
    ''' </summary>
    Public ReadOnly Property at_list As List(Of FitGainChk2)
        Get
            Return Me.fg_list
        End Get
    End Property
    Public ReadOnly Property at_max_rigidity
        Get
            Return max_rigidity
        End Get
    End Property
    ''' <summary>
    ''' Read only while checks are being created, so it must be set before a phase starts to affect
    ''' that phase's checks.
    ''' </summary>
    Public Property at_HighRes As Boolean
        Get
            Return Me.f_HighRes
        End Get
        Set(value As Boolean)
            Me.f_HighRes = value
        End Set
    End Property
    ''' <summary>
    ''' d_rg, d_md, d_rp and s_rg hold the values the eql_ and greater_ predicates compare against,
    ''' because List.FindIndex passes only the element; set them before each search.
    ''' </summary>
    Private d_rg As Integer           'IF 剛性
    Private s_rg As Integer
    Private d_md As Integer
    Private d_rp As Integer
    ''' <summary>
    ''' Replays stored results offline. A settings index that differs from the previous call starts
    ''' a new check built from GLB_Load_FG_DATARES(settings), and a repeated index feeds the sample
    ''' to the newest check. For the sequence 0, 0, 1: the list is cleared and one check is created,
    ''' then that check receives a sample, then a second check is created.
    ''' </summary>
    Public Sub AddData(ByRef index() As Integer, ByRef notch() As Integer, ByRef paras() As Integer, detection As Byte, status As Integer, settings As Integer, level As Integer, time As Integer)
        ' The static local keeps the previous settings index between calls on this instance; its
        ' start value of -1 makes the first call start a new check.
        Static before As Integer = -1
        If before <> settings Then
            ' Index 0 starts a replay, so earlier checks, including the one from the constructor,
            ' are dropped; any other index appends.
            If settings = 0 Then
                Me.fg_list.Clear()
            End If
            ' One above the rigidity of the last stored entry, matching its use as an exclusive
            ' limit.
            Me.max_rigidity = Glb0.GLB_Load_FG_DATARES(Glb0.GLB_Load_FG_DATARES.Count - 1).Index1 + 1
            Me.now_rigidity = Glb0.GLB_Load_FG_DATARES(settings).Index1
            Me.response_rigidity = max_rigidity
            Dim mode As Integer = Glb0.GLB_Load_FG_DATARES(settings).Index2
            Dim res_pattern As Integer = Glb0.GLB_Load_FG_DATARES(settings).Index3
            Dim res_frequency As Double = Glb0.GLB_Load_FG_DATARES(settings).Index4
            Me.now_mestime = Me.m_mestime
            Me.m_detection = detection
            Dim new_chk As FitGainChk2
            ' Built with the stored condition, the entry's sample count as its count, fixed values
            ' 3 and 1000 for adaptive and time, and no initialization.
            new_chk = New FitGainChk2(Glb0.GLB_Load_FG_COND.INP, Glb0.GLB_Load_FG_DATARES(settings).Datas.Count, Me.now_rigidity, Glb0.GLB_Load_FG_COND.Level, mode, 3, 1000, CByte(Me.m_detection), False)
            new_chk.at_response = res_pattern
            Me.now_res_pattern = new_chk.at_res_pattern
            new_chk.at_input_vibration = res_frequency
            Me.ErrTackFlag = True
            new_chk.err_tack_enabled = Me.ErrTackFlag
            ' Offline_Execute consumes this first sample; later samples with the same settings go
            ' through the Else branch.
            new_chk.Offline_Execute(index, notch, paras, detection, status, level, time)
            Me.fg_list.Add(new_chk)
            ' Puts the run into the response phase so that Execute polls mes_response.
            Me.StatusSenni = FGSenni.RESPONSE
            before = settings
        Else
            Dim idx As Integer = Me.fg_list.Count - 1
            Me.fg_list(idx).AddData(index, notch, paras, detection, status, level, time)
        End If
    End Sub
    ''' <summary>
    ''' Advances the current phase by one step and returns True once it has reached FINISH. In NONE
    ''' or FINISH nothing runs, and state repeats the last check result. Call it repeatedly until it
    ''' returns True.
    ''' </summary>
    Public Function Execute(ByRef state As FG.Status) As Boolean
        Dim ret As Boolean = False
        Select Case Me.StatusSenni
            Case FGSenni.RIGIDITY
                Me.StatusSenni = mes_rigidity()
            Case FGSenni.FRICTION
                Me.StatusSenni = mes_friction()
            Case FGSenni.RESPONSE
                Me.StatusSenni = mes_response()
            Case FGSenni.MANUAL
                Me.StatusSenni = mes_manual()
        End Select
        state = Me.ChkState
        If Me.StatusSenni = FGSenni.FINISH Then
            ret = True
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Prepares the existing newest check for the rigidity search without running it;
    ''' StartRigidityParameter must follow to run it and enter the RIGIDITY phase. The first limit
    ''' is m_rigidity + 10 (for example, 5 gives 15) until GetMaxRigidity refines it.
    ''' </summary>
    Friend Sub StartRigidity(ByVal end_condition As Glb0.Step3SearchMode)
        Me.retryCT = 0
        Me.max_rigidity = Me.m_rigidity + 10
        Me.m_rigidity_end_condition = end_condition
        Dim idx As Integer = Me.fg_list.Count - 1
        Me.response_rigidity = Me.m_rigidity
        ' Uses pattern 0 with the starting rigidity as response rigidity; the value the check
        ' keeps is read back below.
        Me.fg_list(idx).SetResponsePattern(0, Me.response_rigidity)
        If f_HighRes Then
            fg_list(idx).SetTwpStageTorqueFilter(response_rigidity)
        End If
        Me.now_res_pattern = Me.fg_list(idx).at_res_pattern
        Me.ErrTackFlag = True
        Me.fg_list(idx).err_tack_enabled = Me.ErrTackFlag
    End Sub
    ''' <summary>
    ''' Runs the prepared check once and hands further polling to mes_rigidity.
    ''' </summary>
    Friend Sub StartRigidityParameter()
        Dim idx As Integer = Me.fg_list.Count - 1
        Me.fg_list(idx).Execute()
        Me.StatusSenni = FGSenni.RIGIDITY
    End Sub
    ''' <summary>
    ''' Starts the friction phase at the current rigidity with the last response pattern, sends the
    ''' first friction value, and lets mes_friction step through the rest. frics needs at least one
    ''' value, because SendFriction reads index 0.
    ''' </summary>
    Public Sub StartFriction(ByVal res_rigidity As Integer, ByVal old_rigidity As Integer, ByRef frics As List(Of Integer))
        Me.fricList = frics
        Me.fric_index = 0
        Me.retryCT = 0
        ' Limit one above now_rigidity, reported through o_data until a DOWN result replaces it.
        Me.max_rigidity = Me.now_rigidity + 1
        Me.response_rigidity = res_rigidity
        ' When rigidity did not fall below old_rigidity, notch data goes out before the check
        ' runs; when it fell, it goes out after both the check and the first friction value.
        ' Measure and set_next_sel_data use the same ordering.
        If Me.now_rigidity >= old_rigidity Then
            If Not (My.Forms.m_FrmFitGain2 Is Nothing) Then
                My.Forms.FrmFitGain2.Send_NotchData(Me.now_rigidity)
            End If
        End If
        Dim idx As Integer = Me.fg_list.Count - 1
        Me.fg_list(idx).SetResponsePattern(Glb0.GLB_FitGainResponsePatternNoCount - 1, Me.response_rigidity)
        Me.now_res_pattern = Me.fg_list(idx).at_res_pattern
        Me.ErrTackFlag = True
        Me.fg_list(idx).err_tack_enabled = Me.ErrTackFlag
        Me.fg_list(idx).Execute()
        SendFriction()
        If Me.now_rigidity < old_rigidity Then
            If Not (My.Forms.m_FrmFitGain2 Is Nothing) Then
                My.Forms.FrmFitGain2.Send_NotchData(Me.now_rigidity)
            End If
        End If
        StatusSenni = FGSenni.FRICTION
    End Sub
    ''' <summary>
    ''' Writes fricList(fric_index) into the user data slot named by step-1 entry 11, sends that one
    ''' parameter and reads it back.
    ''' </summary>
    Private Sub SendFriction()
        With Glb0.GLB_FitGain2Step1(11)
            Glb0.GLB_user_data(.assortment, .no) = fricList(fric_index)
            MSDA_cmd.MSDA_SendOnePara(.assortment, .no)
            MSDA_cmd.MSDA_RecvOnePara(.assortment, .no)
        End With
    End Sub
    ''' <summary>
    ''' Drops the newest check left from the previous phase, keeps a copy of the selections, and
    ''' sets response_rigidity to their highest rigidity. Returns True only when that rigidity lies
    ''' within the min to max of step-1 entry 3; for example, rigidities 12, 15 and 13 give 15 and a
    ''' limit of 16. With an empty list the check is still removed and False is returned.
    ''' </summary>
    Friend Function StartResponse(ByVal data As List(Of FG.SelPara2), ByVal old_rigidity As Integer) As Boolean
        Dim ret As Boolean = False
        Dim idx As Integer = Me.fg_list.Count - 1
        If idx >= 0 Then
            Me.fg_list.RemoveAt(idx)
        End If
        If data.Count > 0 Then
            ' A new list, so removing finished selections in mes_response leaves the caller's list
            ' untouched.
            Me.sel_data = New List(Of FG.SelPara2)(data)
            Me.response_rigidity = Me.sel_data(0).rigidity
            For i As Integer = 1 To data.Count - 1
                If Me.response_rigidity < Me.sel_data(i).rigidity Then
                    Me.response_rigidity = Me.sel_data(i).rigidity
                End If
            Next
            If Me.response_rigidity >= Glb0.GLB_FitGain2Step1(3).min AndAlso Me.response_rigidity <= Glb0.GLB_FitGain2Step1(3).max Then
                Me.max_rigidity = Me.response_rigidity + 1
                Me.now_mestime = Me.m_mestime
                Me.ErrTackFlag = True
                ret = True
            End If
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Starts the first selection kept by StartResponse, which must have returned True so that
    ''' sel_data(0) exists; initf also recomputes the fixed input-vibration factor.
    ''' </summary>
    Friend Sub StartResponseParameter(ByVal initf As Boolean)
        Me.set_next_sel_data(Me.sel_data(0), True)
        If initf Then
            Me.calc_fixed_value = Me.CalcInputVibration_FixedValue
        End If
        Me.StatusSenni = FGSenni.RESPONSE
    End Sub
    ''' <summary>
    ''' Builds the part of the input-vibration value that does not depend on response: a pulse
    ''' factor from gear or encoder settings, a position-cycle ratio, and user scaling. Any
    ''' exception yields 0.
    ''' </summary>
    Private Function CalcInputVibration_FixedValue() As Double
        Dim rtn As Double = 0
        Try
            Dim pulse_factor_deno As Double
            Dim posicycle As Double
            If Glb0.GLB_FG2_UseObjEGear = True Then
                Dim enc_gear_numer As Double = Glb0.GLB_user_data(34, 55)
                Dim enc_gear_deno As Double = Glb0.GLB_user_data(34, 56)
                Dim load_gear_numer As Double = Glb0.GLB_user_data(34, 61)
                Dim load_gear_deno As Double = Glb0.GLB_user_data(34, 62)
                Dim ccw_encoder_numer As Double = Glb0.GLB_user_data(34, 64)
                Dim ccw_encoder_deno As Double = Glb0.GLB_user_data(34, 65)
                Dim range32 As Double = Math.Pow(2, 32)
                ' Gear values are read as signed; a negative value is taken as its unsigned 32-bit
                ' form, so -1 becomes 4294967295.
                If enc_gear_numer < 0 Then enc_gear_numer = range32 + enc_gear_numer
                If enc_gear_deno < 0 Then enc_gear_deno = range32 + enc_gear_deno
                If load_gear_numer < 0 Then load_gear_numer = range32 + load_gear_numer
                If load_gear_deno < 0 Then load_gear_deno = range32 + load_gear_deno
                If ccw_encoder_numer < 0 Then ccw_encoder_numer = range32 + ccw_encoder_numer
                If ccw_encoder_deno < 0 Then ccw_encoder_deno = range32 + ccw_encoder_deno

                ' Combined ratio: encoder gear times load gear, divided by the ccw encoder ratio,
                ' each taken as numerator over denominator.
                Dim pulse_factor_numer As Double = enc_gear_numer / enc_gear_deno * (load_gear_numer / load_gear_deno) / (ccw_encoder_numer / ccw_encoder_deno)

                If Glb0.GLB_FG2_MoterType = Glb0.FG2_MoterType.Set_Linear Then         '2015.08.24
                    pulse_factor_deno = pulse_factor_numer / Glb0.GLB_user_data(9, 1)
                Else
                    pulse_factor_deno = GlbVer.GLB_DefEncPpr * pulse_factor_numer
                End If
            Else

                ' Without the object gear, user data slots decide the factor, and a zero in a
                ' checked slot selects the branch that does not divide by that slot.
                If Glb0.GLB_FG2_MoterType = Glb0.FG2_MoterType.Set_Linear Then         '2015.08.24
                    If Glb0.GLB_user_data(0, 9) = 0.0 Then
                        pulse_factor_deno = 1.0 / Glb0.GLB_user_data(9, 1)
                    Else
                        pulse_factor_deno = Glb0.GLB_user_data(0, 10) / Glb0.GLB_user_data(0, 9) / Glb0.GLB_user_data(9, 1)
                    End If
                Else
                    If Glb0.GLB_user_data(0, 8) = 0.0 Then
                        If Glb0.GLB_user_data(0, 9) = 0.0 Then
                            pulse_factor_deno = Glb0.GLB_user_data(0, 10)
                        Else
                            pulse_factor_deno = GlbVer.GLB_DefEncPpr * Glb0.GLB_user_data(0, 10) / Glb0.GLB_user_data(0, 9)
                        End If
                    Else
                        pulse_factor_deno = Glb0.GLB_user_data(0, 8)
                    End If
                End If
            End If


            ' Ratio of user data (2,23)/10000 to the position control cycle, held at 1 or more, so
            ' 0.5 is raised to 1.
            posicycle = Glb0.GLB_user_data(2, 23) / 10000.0 / Glb0.GLB_PosControlCycle
            If posicycle < 1.0 Then
                posicycle = 1.0
            End If
            ' Both forms divide by the position cycle twice and by posicycle, then scale by (100 +
            ' user(0,4))/100 (20 gives 1.2) and by user(16,12). The linear form uses
            ' 1/pulse_factor_deno with 10^-9; the rotary form uses 2π/pulse_factor_deno with
            ' 10^-6.
            If Glb0.GLB_FG2_MoterType = Glb0.FG2_MoterType.Set_Linear Then        '2015.08.24
                rtn = (1.0 / pulse_factor_deno) * Math.Pow(10, -9) / Glb0.GLB_PosControlCycle / posicycle / Glb0.GLB_PosControlCycle * (100 + Glb0.GLB_user_data(0, 4)) / 100 * Glb0.GLB_user_data(16, 12) * Math.Pow(10, -4) * 100.0
            Else
                rtn = (Math.PI * 2 / pulse_factor_deno) / Glb0.GLB_PosControlCycle / posicycle / Glb0.GLB_PosControlCycle * (100 + Glb0.GLB_user_data(0, 4)) / 100 * Glb0.GLB_user_data(16, 12) * Math.Pow(10, -6) * 100.0
            End If
        Catch ex As Exception
            rtn = 0
        End Try
        CalcInputVibration_FixedValue = rtn
    End Function

    ''' <summary>
    ''' Runs one manual measurement at the given response on the newest check and enters the MANUAL
    ''' phase; with an empty list it does nothing. The snapshot and fixed factor are refreshed here
    ''' so that mes_manual and CalcInputVibration have them before the first poll.
    ''' </summary>
    Public Sub Measure(ByVal response As Integer)
        Dim idx As Integer = Me.fg_list.Count - 1
        If idx >= 0 Then
            Me.fg_list(idx).at_response = response
            Me.now_res_pattern = Me.fg_list(idx).at_res_pattern
            Me.ErrTackFlag = True
            Me.fg_list(idx).err_tack_enabled = Me.ErrTackFlag
            Me.max_rigidity = Me.m_rigidity + 1

            ' The rigidity stored in the user data slot of step-1 entry 3 decides whether notch
            ' data goes before or after the run.
            Dim nowidx As Integer = CInt(Glb0.GLB_user_data(Glb0.GLB_FitGain2Step1(3).assortment, Glb0.GLB_FitGain2Step1(3).no))
            If Me.now_rigidity >= nowidx Then
                If Not (My.Forms.m_FrmFitGain2 Is Nothing) Then
                    My.Forms.FrmFitGain2.Send_NotchData(Me.now_rigidity)
                End If
            End If
            Me.fg_list(idx).Execute()
            If Me.now_rigidity < nowidx Then
                If Not (My.Forms.m_FrmFitGain2 Is Nothing) Then
                    My.Forms.FrmFitGain2.Send_NotchData(Me.now_rigidity)
                End If
            End If

            ' Clears the previous result so that pollers do not see a stale status before
            ' mes_manual runs.
            Me.ChkState = FG.Status.NONE
            Me.o_data.data = Me.fg_list(idx)
            Me.o_data.rigidity = Me.now_rigidity
            Me.o_data.mode = Me.fg_list(idx).at_mode
            Me.o_data.response = Me.fg_list(idx).at_response
            Me.o_data.res_pattern = Me.now_res_pattern
            Me.calc_fixed_value = Me.CalcInputVibration_FixedValue
            Me.StatusSenni = FGSenni.MANUAL
        End If
    End Sub

    ''' <summary>
    ''' Returns True when there is no check to stop, or when the newest check agrees to stop, after
    ''' saving its results in o_data. False leaves the check and the snapshot as they were.
    ''' </summary>
    Public Function Suspend() As Boolean
        Dim ret As Boolean = False
        Dim idx As Integer = Me.fg_list.Count - 1
        If idx < 0 Then
            Me.ChkState = FG.Status.NONE
            Me.o_data.Initialize()
            ret = True
        Else
            If Me.fg_list(idx).Suspend Then
                Me.ChkState = FG.Status.NONE
                Me.o_data.data = Me.fg_list(idx)
                Me.o_data.rigidity = Me.fg_list(idx).at_rigidity
                Me.o_data.mode = Me.fg_list(idx).at_mode
                Me.o_data.response = Me.fg_list(idx).at_response
                Me.o_data.res_pattern = Me.fg_list(idx).at_res_pattern
                ret = True
            End If
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Finds the check that matches the snapshot's rigidity, mode and pattern. A match with status
    ''' OK is kept as is; any other match is removed and re-measured by a new check with the same
    ''' settings, appended at the end. No match resets the snapshot.
    ''' </summary>
    Public Sub Resumed()
        Me.d_rg = Me.o_data.rigidity
        Me.d_md = Me.o_data.mode
        Me.d_rp = Me.o_data.res_pattern
        ' The d_ fields feed the predicate, so they are set first.
        Dim idx As Integer = Me.fg_list.FindIndex(AddressOf eql_rigidity_and_mode_and_respattern)
        If idx < 0 Then
            Me.ChkState = FG.Status.NONE
            Me.o_data.Initialize()
        Else
            If Me.fg_list(idx).GetStatus <> FG.Status.OK Then
                Me.fg_list.RemoveAt(idx)
                Me.now_rigidity = Me.d_rg
                Dim new_chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, Me.d_md, Me.m_adaptive, Me.now_mestime, Me.m_detection, False)
                new_chk.SetResponsePattern(Me.d_rp, Me.response_rigidity)
                If f_HighRes Then
                    new_chk.SetTwpStageTorqueFilter(Me.now_rigidity)
                End If
                Me.now_res_pattern = new_chk.at_res_pattern
                new_chk.err_tack_enabled = Me.ErrTackFlag
                Me.fg_list.Add(new_chk)
                Me.fg_list(Me.fg_list.Count - 1).Execute()

                Me.ChkState = FG.Status.NONE
                Me.o_data.data = new_chk
                Me.o_data.rigidity = Me.now_rigidity
                Me.o_data.mode = Me.d_md
                Me.o_data.response = new_chk.at_response
                Me.o_data.res_pattern = Me.now_res_pattern
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stops the newest check. If it stops, that unfinished check is removed, and the snapshot and
    ''' status move to the check before it. The list is then sorted, and the phase becomes FINISH
    ''' even when the check refused to stop.
    ''' </summary>
    Public Sub Finish()
        Dim idx As Integer = Me.fg_list.Count - 1
        If idx >= 0 Then
            If Me.fg_list(idx).Suspend Then
                Me.fg_list.RemoveAt(idx)

                If idx > 0 Then
                    Me.ChkState = Me.fg_list(idx - 1).GetStatus()
                    Me.o_data.data = Me.fg_list(idx - 1)
                    Me.o_data.rigidity = Me.fg_list(idx - 1).at_rigidity
                    Me.o_data.mode = Me.fg_list(idx - 1).at_mode
                    Me.o_data.response = Me.fg_list(idx - 1).at_response
                    Me.o_data.res_pattern = Me.fg_list(idx - 1).at_res_pattern
                Else
                    Me.ChkState = FG.Status.NONE
                    Me.o_data.Initialize()
                End If

            End If
            Me.fg_list.Sort(AddressOf sort_rigidity)
        End If
        Me.StatusSenni = FGSenni.FINISH
    End Sub

    ''' <summary>
    ''' One poll of the rigidity search. It raises now_rigidity by one after each accepted result
    ''' until the limit or a DOWN result is reached. It retries a setting on resonance (until
    ''' m_count) or on unexpected results (until 3). It then picks the final rigidity with
    ''' set_end_rigidity.
    ''' </summary>
    Private Function mes_rigidity() As FGSenni
        Dim rtn As FGSenni = Me.StatusSenni
        Dim idx As Integer = Me.fg_list.Count - 1
        Me.ChkState = Me.fg_list(idx).Execute()
        Me.o_data.data = Me.fg_list(idx)
        Me.o_data.rigidity = Me.fg_list(idx).at_rigidity_last
        Me.o_data.mode = Me.fg_list(idx).at_mode
        Me.o_data.response = Me.fg_list(idx).at_response
        Me.o_data.res_pattern = Me.fg_list(idx).at_res_pattern
        Me.o_data.max_rigidity = max_rigidity

        ' Mode found by the current check, carried into the next checks so that the search keeps
        ' it.
        Dim state As Integer = Me.o_data.mode
        Dim paraChanged As Boolean = False

        Select Case Me.ChkState
            Case FG.Status.RESONATED
                Me.cngCT += 1
                ' With m_count 3, the first two RESONATED results re-measure the same rigidity;
                ' the third is accepted, and cngCT restarts at 0.
                If Me.cngCT >= Me.m_count Then
                    Me.tryCT = 0
                    Me.cngCT = 0
                    ' idx now points at the slot the new check takes after Add.
                    idx += 1
                    ' The limit is refreshed from the snapshot before deciding to go up, so this
                    ' must come after o_data.data was set above.
                    Me.max_rigidity = GetMaxRigidity()
                    Me.o_data.max_rigidity = Me.max_rigidity
                    If Me.now_rigidity < Me.max_rigidity Then
                        Me.now_rigidity += 1
                        Me.now_mestime = Me.m_mestime
                        Dim new_chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, state, Me.m_adaptive, Me.now_mestime, Me.m_detection, paraChanged)
                        new_chk.SetResponsePattern(Me.now_res_pattern, Me.response_rigidity)
                        If f_HighRes Then
                            new_chk.SetTwpStageTorqueFilter(Me.now_rigidity)
                        End If
                        Me.now_res_pattern = new_chk.at_res_pattern
                        new_chk.err_tack_enabled = Me.ErrTackFlag
                        Me.fg_list.Add(new_chk)
                        Me.fg_list(idx).Execute()
                    Else
                        ' now_rigidity becomes the highest allowed value; set_end_rigidity then
                        ' lowers it to an OK result at or below it.
                        Me.now_rigidity = Me.max_rigidity - 1
                        Me.set_end_rigidity()
                        rtn = FGSenni.FINISH
                    End If
                Else
                    ' Retry: the failed check is replaced by a fresh one at the same rigidity, so
                    ' the newest index stays idx.
                    Me.fg_list.RemoveAt(idx)
                    Dim new_chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, state, Me.m_adaptive, Me.now_mestime, Me.m_detection, False)
                    new_chk.SetResponsePattern(Me.now_res_pattern, Me.response_rigidity)
                    Me.now_res_pattern = new_chk.at_res_pattern
                    new_chk.err_tack_enabled = Me.ErrTackFlag
                    Me.fg_list.Add(new_chk)
                    Me.fg_list(idx).Execute()
                End If
            Case FG.Status.OK, FG.Status.VIVRATION
                Me.tryCT = 0
                Me.cngCT = 0
                Me.max_rigidity = Me.GetMaxRigidity()
                Me.o_data.max_rigidity = Me.max_rigidity
                If Me.now_rigidity < Me.max_rigidity Then
                    Me.now_rigidity += 1
                    Me.now_mestime = Me.m_mestime
                    Dim new_chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, state, Me.m_adaptive, Me.now_mestime, Me.m_detection, False)
                    new_chk.SetResponsePattern(Me.now_res_pattern, Me.response_rigidity)
                    If f_HighRes Then
                        new_chk.SetTwpStageTorqueFilter(Me.now_rigidity)
                    End If
                    Me.now_res_pattern = new_chk.at_res_pattern
                    new_chk.err_tack_enabled = Me.ErrTackFlag
                    Me.fg_list.Add(new_chk)
                    Me.fg_list(idx + 1).Execute()
                Else
                    Me.now_rigidity = Me.max_rigidity - 1
                    Me.set_end_rigidity()
                    rtn = FGSenni.FINISH
                End If
            ' Ends the search below the current rigidity. For example, at 14 the limit becomes 13,
            ' 14 is reported as the maximum, and set_end_rigidity starts from 12.
            Case FG.Status.DOWN
                Me.tryCT = 0
                Me.cngCT = 0
                Me.max_rigidity = Me.now_rigidity - 1
                Me.o_data.max_rigidity = Me.now_rigidity
                Me.now_rigidity = Me.max_rigidity - 1
                Me.set_end_rigidity()
                rtn = FGSenni.FINISH
            ' Re-measures the same rigidity with a time of 2000; no counter limits these retries.
            Case FG.Status.ERR_TACK
                Me.now_mestime = 2000
                Me.fg_list.RemoveAt(idx)
                Dim new_chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, state, Me.m_adaptive, Me.now_mestime, Me.m_detection, False)
                new_chk.SetResponsePattern(Me.now_res_pattern, Me.response_rigidity)
                Me.now_res_pattern = new_chk.at_res_pattern
                new_chk.err_tack_enabled = Me.ErrTackFlag
                Me.fg_list.Add(new_chk)
                Me.fg_list(idx).Execute()
            ' The check is still in progress, so the next poll runs it again.
            Case FG.Status.NONE, FG.Status.DOING, FG.Status.UP
            ' Any other result, including PARACHANGED, counts toward 3 tries; PARACHANGED also
            ' passes True as the last constructor argument of the next check.
            Case Else
                If Me.ChkState = FG.Status.PARACHANGED Then
                    paraChanged = True
                End If
                Me.tryCT += 1
                If Me.tryCT >= 3 Then
                    Me.tryCT = 0
                    Me.cngCT = 0
                    idx += 1
                    Me.max_rigidity = GetMaxRigidity()
                    Me.o_data.max_rigidity = Me.max_rigidity
                    If Me.now_rigidity < Me.max_rigidity Then
                        Me.now_rigidity += 1
                        Me.now_mestime = Me.m_mestime
                        Dim new_chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, state, Me.m_adaptive, Me.now_mestime, Me.m_detection, paraChanged)
                        new_chk.SetResponsePattern(Me.now_res_pattern, Me.response_rigidity)
                        If f_HighRes Then
                            new_chk.SetTwpStageTorqueFilter(Me.now_rigidity)
                        End If
                        Me.now_res_pattern = new_chk.at_res_pattern
                        new_chk.err_tack_enabled = Me.ErrTackFlag
                        Me.fg_list.Add(new_chk)
                        Me.fg_list(idx).Execute()
                    Else
                        Me.now_rigidity = Me.max_rigidity - 1
                        Me.set_end_rigidity()
                        rtn = FGSenni.FINISH
                    End If
                Else
                    Me.fg_list.RemoveAt(idx)
                    Dim new_chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, state, Me.m_adaptive, Me.now_mestime, Me.m_detection, paraChanged)
                    new_chk.SetResponsePattern(Me.now_res_pattern, Me.response_rigidity)
                    Me.now_res_pattern = new_chk.at_res_pattern
                    new_chk.err_tack_enabled = Me.ErrTackFlag
                    Me.fg_list.Add(new_chk)
                    Me.fg_list(idx).Execute()
                End If
        End Select
        Return rtn
    End Function

    ''' <summary>
    ''' Sorts by rigidity and scans from the top for OK checks at or below now_rigidity, stopping at
    ''' the second. The result is the second-highest such rigidity, or the only one, or now_rigidity
    ''' unchanged if there are none; for example, OK at 8, 10 and 11 with now 12 gives 10. It then
    ''' runs one final check there with the constructor mode, which is not added to fg_list, and
    ''' sends notch data.
    ''' </summary>
    Private Sub set_end_rigidity()
        Me.fg_list.Sort(AddressOf sort_rigidity)
        Dim ok_ct As Integer = 0
        For i As Integer = Me.fg_list.Count - 1 To 0 Step -1
            ' now_rigidity drops as matches are found, so each later match must be at or below the
            ' previous one.
            If Me.fg_list(i).GetStatus() = FG.Status.OK AndAlso fg_list(i).at_rigidity <= Me.now_rigidity Then
                Me.now_rigidity = Me.fg_list(i).at_rigidity
                ok_ct += 1
                If ok_ct >= 2 Then
                    Exit For
                End If
            End If
        Next
        Dim new_chk21 As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, Me.m_mode, Me.m_adaptive, Me.now_mestime, Me.m_detection, False)
        new_chk21.SetResponsePattern(Me.now_res_pattern, Me.response_rigidity)
        If f_HighRes Then
            new_chk21.SetTwpStageTorqueFilter(Me.now_rigidity)
        End If
        new_chk21.err_tack_enabled = Me.ErrTackFlag
        new_chk21.Execute()

        If Not (My.Forms.m_FrmFitGain2 Is Nothing) Then
            My.Forms.FrmFitGain2.Send_NotchData(Me.now_rigidity)
        End If
    End Sub


    ''' <summary>
    ''' With gain tables and the ResonanceFreq end condition, derives a limit from the lowest notch
    ''' frequency of the snapshot's check and its load inertia. Otherwise, or if no table row fits,
    ''' it returns the current max_rigidity.
    ''' </summary>
    Private Function GetMaxRigidity() As Integer
        Dim new_max_rigidity As Integer = Me.max_rigidity
        If Me.gain_index >= 0 AndAlso Me.m_rigidity_end_condition = Glb0.Step3SearchMode.ResonanceFreq Then
            Dim tmp1val As Integer = -1
            ' notch(0) counts when notch(2) is 0, and notch(3) when notch(5) is 0; the lower of
            ' the two is used, or -1 if neither counts.
            If Me.o_data.data.dataNotch.notch(2) = 0 Then           '0:無効
                tmp1val = Me.o_data.data.dataNotch.notch(0)
            End If
            If Me.o_data.data.dataNotch.notch(5) = 0 Then           '0:無効
                If tmp1val < 0 OrElse Me.o_data.data.dataNotch.notch(3) < tmp1val Then
                    tmp1val = Me.o_data.data.dataNotch.notch(3)
                End If
            End If
            If tmp1val >= 0 Then
                Dim frqidx As Integer = -1
                ' Takes the last row whose NotchFrequency is not above the frequency, stopping at
                ' the first higher row. Rows 100, 200 and 400 with a frequency of 250 give row 1;
                ' a frequency below the first row leaves -1.
                For i As Integer = 0 To Glb0.GLB_FitGainTables(gain_index).Table.Count - 1
                    If tmp1val < Glb0.GLB_FitGainTables(gain_index).Table(i).NotchFrequency Then
                        Exit For
                    End If
                    frqidx = i
                Next
                If frqidx >= 0 Then
                    Dim inertia As Double = Me.o_data.data.dataNotch.latest_data(Glb0.Gainchk_list.gc_LoadInertia)
                    Dim speedFrequency As Integer
                    ' Picks the speed frequency of the first inertia column that the inertia does
                    ' not exceed, or of the last column when it exceeds them all.
                    For i As Integer = 0 To Glb0.GLB_FitGainTables(gain_index).Inertia.Count - 1
                        speedFrequency = Glb0.GLB_FitGainTables(gain_index).Table(frqidx).SpeedFrequency(i)
                        If inertia <= Glb0.GLB_FitGainTables(gain_index).Inertia(i) Then
                            Exit For
                        End If
                    Next
                    ' Scans the realtime table from its last entry down and takes the first entry
                    ' whose SpeedFrequency is not above the chosen value; its RigiditySetting + 1
                    ' becomes the new exclusive limit.
                    For i As Integer = Glb0.GLB_RealtimeAutoTuningGainTableCount - 1 To 0 Step -1
                        If speedFrequency >= Glb0.GLB_RealtimeAutoTuningGainTable(i).SpeedFrequency Then
                            new_max_rigidity = Glb0.GLB_RealtimeAutoTuningGainTable(i).RigiditySetting + 1
                            Exit For
                        End If
                    Next
                    If new_max_rigidity > Me.at_rigidity_max Then
                        new_max_rigidity = Me.at_rigidity_max
                    End If
                End If
            End If
        End If
        Return new_max_rigidity
    End Function


    ''' <summary>
    ''' One poll of the friction phase. Each accepted result moves to the next friction value at the
    ''' same rigidity, and the phase ends after the last value. Checks here use the constructor mode
    ''' m_mode, not the mode carried in the rigidity phase.
    ''' </summary>
    Private Function mes_friction() As FGSenni
        Dim rtn As FGSenni = Me.StatusSenni
        Dim idx As Integer = Me.fg_list.Count - 1
        Me.ChkState = Me.fg_list(idx).Execute()
        Me.o_data.data = Me.fg_list(idx)
        Me.o_data.rigidity = Me.fg_list(idx).at_rigidity_last
        Me.o_data.mode = Me.fg_list(idx).at_mode
        Me.o_data.response = Me.fg_list(idx).at_response
        Me.o_data.res_pattern = Me.fg_list(idx).at_res_pattern
        Me.o_data.max_rigidity = max_rigidity
        ' index_up stays True unless a branch decides to wait or retry; True means the current
        ' friction value is done.
        Dim index_up As Boolean = True
        Dim paraChanged As Boolean = False

        Select Case Me.ChkState
            Case FG.Status.NONE, FG.Status.DOING, FG.Status.UP
                index_up = False
            Case FG.Status.RESONATED
                Me.cngCT += 1
                If Me.cngCT >= Me.m_count Then
                    Me.tryCT = 0
                    Me.cngCT = 0
                Else
                    Me.fg_list.RemoveAt(idx)
                    Dim new_chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, Me.m_mode, Me.m_adaptive, Me.now_mestime, Me.m_detection, False)
                    new_chk.SetResponsePattern(Me.now_res_pattern, Me.response_rigidity)
                    Me.now_res_pattern = new_chk.at_res_pattern
                    new_chk.err_tack_enabled = Me.ErrTackFlag
                    Me.fg_list.Add(new_chk)
                    index_up = False
                    Me.fg_list(idx).Execute()
                End If
            ' A first DOWN records the current rigidity as the reported maximum and keeps polling
            ' the same check, with tryCT as a marker; a second DOWN clears the state to NONE and
            ' moves on.
            Case FG.Status.DOWN
                If Me.tryCT = 0 Then
                    Me.o_data.max_rigidity = Me.now_rigidity
                    Me.tryCT += 1
                    index_up = False
                Else
                    Me.ChkState = FG.Status.NONE
                    Me.tryCT = 0
                    Me.cngCT = 0
                End If
            Case FG.Status.ERR_TACK
                Me.now_mestime = 2000
                Me.fg_list.RemoveAt(idx)
                Dim new_chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, Me.m_mode, Me.m_adaptive, Me.now_mestime, Me.m_detection, False)
                new_chk.SetResponsePattern(Me.now_res_pattern, Me.response_rigidity)
                Me.now_res_pattern = new_chk.at_res_pattern
                new_chk.err_tack_enabled = Me.ErrTackFlag
                Me.fg_list.Add(new_chk)
                index_up = False
                Me.fg_list(idx).Execute()
            ' OK and VIVRATION accept the value at once.
            Case FG.Status.OK
            Case FG.Status.VIVRATION
            Case Else
                If Me.ChkState = FG.Status.PARACHANGED Then
                    paraChanged = True
                End If
                Me.tryCT += 1
                If Me.tryCT >= 3 Then
                    Me.tryCT = 0
                    Me.cngCT = 0
                Else
                    Me.fg_list.RemoveAt(idx)
                    Dim new_chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, Me.m_mode, Me.m_adaptive, Me.now_mestime, Me.m_detection, paraChanged)
                    new_chk.SetResponsePattern(Me.now_res_pattern, Me.response_rigidity)
                    Me.now_res_pattern = new_chk.at_res_pattern
                    new_chk.err_tack_enabled = Me.ErrTackFlag
                    Me.fg_list.Add(new_chk)
                    index_up = False
                    Me.fg_list(idx).Execute()
                End If
        End Select
        ' tryCT and cngCT restart for each value; a fric_index past the end of the list finishes
        ' the phase.
        If index_up Then
            Me.fric_index += 1
            Me.tryCT = 0
            Me.cngCT = 0
            If Me.fric_index < Me.fricList.Count Then
                Me.SendFriction()
                Dim new_chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, Me.m_mode, Me.m_adaptive, Me.now_mestime, Me.m_detection, False)
                new_chk.SetResponsePattern(Me.now_res_pattern, Me.response_rigidity)
                Me.now_res_pattern = new_chk.at_res_pattern
                new_chk.err_tack_enabled = Me.ErrTackFlag
                Me.fg_list.Add(new_chk)
                Me.fg_list(idx + 1).Execute()
            Else
                rtn = FGSenni.FINISH
            End If
        End If
        Return rtn
    End Function

    ''' <summary>
    ''' One poll of the response phase. After each accepted result, the check's input vibration is
    ''' stored and the next response pattern is tried. When the patterns wrap to 0, the next
    ''' selection starts, and the phase ends when no selections remain.
    ''' </summary>
    Private Function mes_response() As FGSenni
        Dim rtn As FGSenni = Me.StatusSenni
        Dim idx As Integer = Me.fg_list.Count - 1
        Me.ChkState = Me.fg_list(idx).Execute()
        Me.o_data.data = Me.fg_list(idx)
        Me.o_data.rigidity = Me.fg_list(idx).at_rigidity_last
        Me.o_data.mode = Me.fg_list(idx).at_mode
        Me.o_data.max_rigidity = max_rigidity
        Me.o_data.response = Me.fg_list(idx).at_response
        Me.o_data.res_pattern = Me.fg_list(idx).at_res_pattern
        Dim index_up As Boolean = True
        Dim paraChanged As Boolean = False

        Select Case Me.ChkState
            Case FG.Status.NONE, FG.Status.DOING, FG.Status.UP
                index_up = False
            Case FG.Status.RESONATED
                Me.cngCT += 1
                If Me.cngCT >= Me.m_count Then
                    Me.tryCT = 0
                    Me.cngCT = 0
                Else
                    Me.fg_list.RemoveAt(idx)
                    Dim new_chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, Me.m_mode, Me.m_adaptive, Me.now_mestime, Me.m_detection, False)
                    new_chk.SetResponsePattern(Me.now_res_pattern, Me.response_rigidity)
                    Me.now_res_pattern = new_chk.at_res_pattern
                    new_chk.err_tack_enabled = Me.ErrTackFlag
                    Me.fg_list.Add(new_chk)
                    index_up = False
                    Me.fg_list(idx).Execute()
                End If
            Case FG.Status.DOWN
                If Me.tryCT = 0 Then
                    Me.o_data.max_rigidity = Me.now_rigidity
                    Me.tryCT += 1
                    index_up = False
                Else
                    Me.ChkState = FG.Status.NONE
                    Me.tryCT = 0
                    Me.cngCT = 0
                End If
            Case FG.Status.ERR_TACK
                Me.now_mestime = 2000
                Me.fg_list.RemoveAt(idx)
                Dim new_chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, Me.m_mode, Me.m_adaptive, Me.now_mestime, Me.m_detection, False)
                new_chk.SetResponsePattern(Me.now_res_pattern, Me.response_rigidity)
                Me.now_res_pattern = new_chk.at_res_pattern
                new_chk.err_tack_enabled = Me.ErrTackFlag
                Me.fg_list.Add(new_chk)
                index_up = False
                Me.fg_list(idx).Execute()
            Case FG.Status.OK
            Case FG.Status.VIVRATION
            Case Else
                If Me.ChkState = FG.Status.PARACHANGED Then
                    paraChanged = True
                End If
                Me.tryCT += 1
                If Me.tryCT >= 3 Then
                    Me.tryCT = 0
                    Me.cngCT = 0
                Else
                    Me.fg_list.RemoveAt(idx)
                    Dim new_chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, Me.m_mode, Me.m_adaptive, Me.now_mestime, Me.m_detection, paraChanged)
                    new_chk.SetResponsePattern(Me.now_res_pattern, Me.response_rigidity)
                    Me.now_res_pattern = new_chk.at_res_pattern
                    new_chk.err_tack_enabled = Me.ErrTackFlag
                    Me.fg_list.Add(new_chk)
                    index_up = False
                    Me.fg_list(idx).Execute()
                End If
        End Select
        If index_up Then
            Me.fg_list(idx).at_input_vibration = Me.CalcInputVibration(Me.fg_list(idx).at_response)
            Me.tryCT = 0
            Me.cngCT = 0
            ' With 4 patterns, 1 moves to 2 while 3 wraps to 0, which ends the current selection;
            ' -1 (no patterns) also ends it.
            Dim new_pattern As Integer = Me.next_res_pattern(Me.now_res_pattern)
            If new_pattern > 0 Then
                ' The new pattern check stays at the same rigidity and keeps the mode the previous
                ' check found.
                Dim new_chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, Me.o_data.mode, Me.m_adaptive, Me.now_mestime, Me.m_detection, paraChanged)
                new_chk.SetResponsePattern(new_pattern, Me.response_rigidity)
                Me.now_res_pattern = new_chk.at_res_pattern
                new_chk.err_tack_enabled = Me.ErrTackFlag
                Me.fg_list.Add(new_chk)
                Me.fg_list(idx + 1).Execute()
            Else
                Me.sel_data.RemoveAt(0)
                If Me.sel_data.Count > 0 Then
                    ' paraChanged is passed as initf, so a PARACHANGED result also sets initf for
                    ' the next selection's checks.
                    Me.set_next_sel_data(Me.sel_data(0), paraChanged)
                Else
                    Me.fg_list.Sort(AddressOf sort_rigidity)
                    rtn = FGSenni.FINISH
                End If
            End If
        End If
        Return rtn
    End Function
    ''' <summary>
    ''' Scales calc_fixed_value by two factors of the form 1 - exp(-cycle / value): one uses the
    ''' position cycle and response, the other the velocity cycle and user data (1,4). The result is
    ''' then truncated toward zero to two decimals, so 3.14159 becomes 3.14. Exceptions give 0.
    ''' </summary>
    Private Function CalcInputVibration(ByVal response As Integer) As Double
        Dim rtn As Double = 0
        Try
            rtn = Me.calc_fixed_value * (1.0 - Math.Exp(-Glb0.GLB_PosControlCycle / response * 10000.0)) * (1.0 - Math.Exp(-Glb0.GLB_VelControlCycle / Glb0.GLB_user_data(1, 4) * 100000.0))
            rtn = Math.Truncate(rtn * 100.0) / 100.0
        Catch ex As Exception
            rtn = 0
        End Try
        CalcInputVibration = rtn
    End Function
    ''' <summary>
    ''' One poll of a Measure run. Retries keep the response value from the snapshot, and the first
    ''' accepted result stores its input vibration, sorts the list and ends the phase.
    ''' </summary>
    Private Function mes_manual() As FGSenni
        Dim rtn As FGSenni = Me.StatusSenni
        Dim idx As Integer = Me.fg_list.Count - 1
        Me.ChkState = Me.fg_list(idx).Execute()
        Me.o_data.data = Me.fg_list(idx)
        Me.o_data.rigidity = Me.fg_list(idx).at_rigidity_last
        Me.o_data.mode = Me.fg_list(idx).at_mode
        Me.o_data.max_rigidity = max_rigidity
        Me.o_data.response = Me.fg_list(idx).at_response
        Me.o_data.res_pattern = Me.fg_list(idx).at_res_pattern
        Dim index_up As Boolean = True
        Dim paraChanged As Boolean = False
        Select Case Me.ChkState
            Case FG.Status.NONE, FG.Status.DOING, FG.Status.UP
                index_up = False
            Case FG.Status.RESONATED
                Me.cngCT += 1
                If Me.cngCT >= Me.m_count Then
                    Me.tryCT = 0
                    Me.cngCT = 0
                Else
                    Me.fg_list.RemoveAt(idx)
                    Dim new_chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, Me.m_mode, Me.m_adaptive, Me.now_mestime, Me.m_detection, False)
                    ' o_data.response was just taken from the failed check, so the retry keeps the
                    ' requested response.
                    new_chk.at_response = Me.o_data.response
                    Me.now_res_pattern = new_chk.at_res_pattern
                    new_chk.err_tack_enabled = Me.ErrTackFlag
                    Me.fg_list.Add(new_chk)
                    index_up = False
                    Me.fg_list(idx).Execute()
                End If
            ' Unlike the friction and response phases, DOWN only records the reported maximum and
            ' is accepted at once.
            Case FG.Status.DOWN
                Me.o_data.max_rigidity = Me.now_rigidity
            Case FG.Status.ERR_TACK
                Me.now_mestime = 2000
                Me.fg_list.RemoveAt(idx)
                Dim new_chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, Me.m_mode, Me.m_adaptive, Me.now_mestime, Me.m_detection, False)
                new_chk.at_response = Me.o_data.response
                Me.now_res_pattern = new_chk.at_res_pattern
                new_chk.err_tack_enabled = Me.ErrTackFlag
                Me.fg_list.Add(new_chk)
                index_up = False
                Me.fg_list(idx).Execute()
            Case FG.Status.OK
            Case FG.Status.VIVRATION
            Case Else
                If Me.ChkState = FG.Status.PARACHANGED Then
                    paraChanged = True
                End If
                Me.tryCT += 1
                If Me.tryCT >= 3 Then
                    Me.tryCT = 0
                    Me.cngCT = 0
                Else
                    Me.fg_list.RemoveAt(idx)
                    Dim new_chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, Me.m_mode, Me.m_adaptive, Me.now_mestime, Me.m_detection, paraChanged)
                    new_chk.at_response = Me.o_data.response
                    Me.now_res_pattern = new_chk.at_res_pattern
                    new_chk.err_tack_enabled = Me.ErrTackFlag
                    Me.fg_list.Add(new_chk)
                    index_up = False
                    Me.fg_list(idx).Execute()
                End If
        End Select
        If index_up Then
            Me.tryCT = 0
            Me.cngCT = 0
            Me.fg_list(idx).at_input_vibration = Me.CalcInputVibration(Me.fg_list(idx).at_response)
            Me.fg_list.Sort(AddressOf sort_rigidity)
            rtn = FGSenni.FINISH
        End If
        Return rtn
    End Function
    ''' <summary>
    ''' Writes adj_val to step-1 entry 14 only when the table has more than 14 entries, then
    ''' res_value to entry 8; each is sent and read back.
    ''' </summary>
    Private Sub SendAdjustAndResponse(ByVal adj_val As Integer, ByVal res_value As Integer)
        If Glb0.GLB_FitGain2Step1Count > 14 Then
            With Glb0.GLB_FitGain2Step1(14)
                Glb0.GLB_user_data(.assortment, .no) = adj_val
                MSDA_cmd.MSDA_SendOnePara(.assortment, .no)
                MSDA_cmd.MSDA_RecvOnePara(.assortment, .no)
            End With
        End If
        With Glb0.GLB_FitGain2Step1(8)
            Glb0.GLB_user_data(.assortment, .no) = res_value
            MSDA_cmd.MSDA_SendOnePara(.assortment, .no)
            MSDA_cmd.MSDA_RecvOnePara(.assortment, .no)
        End With
    End Sub
    ''' <summary>
    ''' Switches to a selection's rigidity, mode and pattern and starts its check. With HighRes and
    ''' either a rigidity change or initf, two preliminary checks run first (mode 1, then the
    ''' selection's mode), neither kept in the list, and the adjust and response parameters are then
    ''' set to 0.
    ''' </summary>
    Private Sub set_next_sel_data(ByVal sel_data As FG.SelPara2, ByVal initf As Boolean)
        Dim fn_rigidity As Integer = Me.now_rigidity
        Me.now_rigidity = sel_data.rigidity
        If Me.now_rigidity >= fn_rigidity Then
            If Not (My.Forms.m_FrmFitGain2 Is Nothing) Then
                My.Forms.FrmFitGain2.Send_NotchData(Me.now_rigidity)
            End If
            ' The measurement time is restored only when rigidity did not fall.
            Me.now_mestime = Me.m_mestime
        End If
        If f_HighRes AndAlso ((Me.now_rigidity <> fn_rigidity) Or initf) Then
            Dim new_chk0 As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, 1, Me.m_adaptive, Me.now_mestime, Me.m_detection, initf)
            new_chk0.SetResponsePattern(sel_data.res_pattern, Me.response_rigidity)
            new_chk0.Execute()
            Dim new_chk1 As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, sel_data.mode, Me.m_adaptive, Me.now_mestime, Me.m_detection, initf)
            new_chk1.SetResponsePattern(sel_data.res_pattern, Me.response_rigidity)
            new_chk1.Execute()
            SendAdjustAndResponse(0, 0)
        End If

        Dim new_chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, sel_data.mode, Me.m_adaptive, Me.now_mestime, Me.m_detection, initf)
        new_chk.SetResponsePattern(sel_data.res_pattern, Me.response_rigidity)
        If f_HighRes Then
            new_chk.SetTwpStageTorqueFilter(Me.now_rigidity)
        End If
        Me.now_res_pattern = new_chk.at_res_pattern
        new_chk.err_tack_enabled = Me.ErrTackFlag
        new_chk.Execute()
        ' Appended after Execute, so mes_response polls this check from its next call.
        Me.fg_list.Add(new_chk)
        If Me.now_rigidity < fn_rigidity Then
            If Not (My.Forms.m_FrmFitGain2 Is Nothing) Then
                My.Forms.FrmFitGain2.Send_NotchData(Me.now_rigidity)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Steps to the next response pattern and wraps to 0 after the last one; returns -1 when no
    ''' patterns are defined.
    ''' </summary>
    Private Function next_res_pattern(ByVal res_pattern As Integer) As Integer
        Dim rtn As Integer
        Dim maxval As Integer = Glb0.GLB_FitGainResponsePatternNoCount - 1
        If maxval < 0 Then
            rtn = -1
        Else
            If res_pattern < maxval Then
                rtn = res_pattern + 1
            Else
                rtn = 0
            End If
        End If
        Return rtn
    End Function

    ''' <summary>
    ''' Builds a throwaway check at the current settings and returns its Holding result without
    ''' adding anything to fg_list; the second overload differs only in the detection value.
    ''' </summary>
    Public Function Holding() As Boolean
        Dim chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, Me.m_mode, Me.m_adaptive, Me.now_mestime, Me.m_detection, False)
        Return chk.Holding()
    End Function
    Public Function Holding(ByVal detection As Byte) As Boolean
        Dim chk As FitGainChk2 = New FitGainChk2(Me.m_position, Me.m_count, Me.now_rigidity, Me.m_level, Me.m_mode, Me.m_adaptive, Me.now_mestime, detection, False)
        Return chk.Holding()
    End Function

    ''' <summary>
    ''' Orders by rigidity ascending, then mode descending, then response descending; (10, mode 2),
    ''' (10, mode 1) and (9, mode 1) sort as (9,1), (10,2), (10,1).
    ''' </summary>
    Private Function sort_rigidity(ByVal x As FitGainChk2, ByVal y As FitGainChk2) As Integer
        Dim order As Integer
        If y.at_rigidity < x.at_rigidity Then
            order = 1
        ElseIf y.at_rigidity > x.at_rigidity Then
            order = -1
        ElseIf y.at_mode > x.at_mode Then
            order = 1
        ElseIf y.at_mode < x.at_mode Then
            order = -1
        ElseIf y.at_response > x.at_response Then
            order = 1
        ElseIf y.at_response < x.at_response Then
            order = -1
        Else
            order = 0
        End If
        Return order
    End Function
    Private Function eql_rigidity(ByVal list As FitGainChk2) As Boolean
        Return list.at_rigidity = Me.d_rg
    End Function
    ''' <summary>
    ''' True for rigidities at or above d_rg except exactly s_rg.
    ''' </summary>
    Private Function greater_rigidity(ByVal list As FitGainChk2) As Boolean
        Return (list.at_rigidity >= Me.d_rg) And (Not (list.at_rigidity = Me.s_rg))
    End Function
    ''' <summary>
    ''' True for rigidities from d_rg up to but not including s_rg.
    ''' </summary>
    Private Function greater_rigidity_under(ByVal list As FitGainChk2) As Boolean
        Return (list.at_rigidity >= Me.d_rg) And (list.at_rigidity < Me.s_rg)
    End Function
    Private Function eql_rigidity_and_mode(ByVal list As FitGainChk2) As Boolean
        Return (list.at_rigidity = Me.d_rg) And (list.at_mode = Me.d_md)
    End Function
    Private Function eql_rigidity_and_mode_and_respattern(ByVal list As FitGainChk2) As Boolean
        Return (list.at_rigidity = Me.d_rg) And (list.at_mode = Me.d_md) And (list.at_res_pattern = Me.d_rp)
    End Function
    ''' <summary>
    ''' Returns the snapshot's check, which is Nothing until a check result has been copied.
    ''' </summary>
    Public Function GetData(ByRef fgdata As FitGainChk2) As Boolean
        Dim rtn As Boolean
        Try
            fgdata = Me.o_data.data
            rtn = True
        Catch ex As Exception
            rtn = False
        End Try
        Return rtn
    End Function
    ''' <summary>
    ''' Fills state and max and returns the snapshot's check only once a phase has been chosen;
    ''' while StatusSenni is NONE it returns Nothing and leaves state and max as passed.
    ''' </summary>
    Public Function GetStatus(ByRef state As Integer, ByRef max As Integer) As FitGainChk2
        Dim data As FitGainChk2 = Nothing
        If CInt(Me.StatusSenni) > 0 Then
            Try
                state = CInt(Me.ChkState)
                max = Me.o_data.max_rigidity
                data = Me.o_data.data
            Catch
            End Try
        End If
        Return data
    End Function
    ''' <summary>
    ''' Returns the notch array of the first check at the given rigidity. When none exists,
    ''' FindIndex gives -1, the indexing throws, and a clone of the notch array of a FitGainData2
    ''' built from a one-element array is returned instead.
    ''' </summary>
    Public Function GetNotch(ByVal rigidity As Integer) As Integer()
        Dim notch() As Integer
        Try
            Me.d_rg = rigidity
            Dim idx As Integer = Me.fg_list.FindIndex(AddressOf eql_rigidity)
            notch = Me.fg_list(idx).dataNotch.notch
        Catch ex As Exception
            Dim tmp(0) As Integer
            Dim fgd As FitGainData2 = New FitGainData2(tmp)
            notch = CType(fgd.notch.Clone, Integer())
        End Try
        Return notch
    End Function

End Class
End Namespace
