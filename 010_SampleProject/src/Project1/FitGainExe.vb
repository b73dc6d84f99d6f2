' Runs a fit-gain search as a stepwise state machine and holds the per-step measurement records it
' produces. FitGainExe keeps an ordered list of FitGainChk entries, one per rigidity/mode pair,
' and each Execute call advances the newest entry, appends the next pair, or ends the run. The
' search first raises rigidity in the starting mode until the maximum or a detection. It then
' cycles through the other modes while stepping rigidity back down to the start. Measure,
' TransMode, Suspend and Resumed steer or restart that sequence, and the Get methods read the list
' and the latest snapshot for display. FitGainData2 extends FitGainData with a response value, six
' notch values and a growing list of parameter lists.
Namespace Project1
''' <summary>
''' A caller builds one instance per run and polls Execute until it returns True. Between polls it
''' may call TransMode, Measure, Suspend or Resumed to change the path, or any Get method to read
''' progress.
''' </summary>
Public Class FitGainExe    ' AllMode for Chudan
    'Position(Level) Count Mode     :   In Frequency Chudan
    'Rigidity               Rigidity:   In NF3(3oct)
    Private m_position As Integer           'Choice Position
    Private m_count As Integer              'Measure Count
    Private m_level As Integer              'Measure Level   0:High 1:Low 2:Super-Low
    Private m_mode As Integer               'Measure Mode   
    Private m_rigidity As Integer           'Measure Rigidity
    Private now_rigidity As Integer         'Now Measuring Rigidity
    Private max_rigidity As Integer         'Maximum Rigidity
    ''' <summary>
    ''' Counts detections during the rigidity phase. It is reset only when mes_rigidity runs with
    ''' initf True, so it carries over into REPLAY passes.
    ''' </summary>
    Private retryCT As Integer
    ''' <summary>
    ''' Counts error retries on the current entry in every phase. It goes back to 0 on construction
    ''' and each time it reaches 3.
    ''' </summary>
    Private tryCT As Integer
    ''' <summary>
    ''' Entries are appended in measuring order, so the last one is always the entry being measured.
    ''' The list is sorted by rigidity and mode only when a run finishes or Measure starts.
    ''' </summary>
    Private fg_list As List(Of FitGainChk)   'Master List of FitGain
    ''' <summary>
    ''' Queue of rigidity/mode pairs for a manual run. mes_manual removes the head after each
    ''' finished entry.
    ''' </summary>
    Private sel_data As List(Of FG.SelPara)
    Private StatusSenni As FGSenni = FGSenni.NONE
    ''' <summary>
    ''' Holds the last status returned by the current entry's Execute, compared against FG.Status
    ''' values. Measure, Suspend and Resumed set it to 0.
    ''' </summary>
    Private ChkState As Integer
    ''' <summary>
    ''' Snapshot of the newest measured entry that the public properties and Get methods report.
    ''' </summary>
    Private o_data As olddata

    'Return Old Information
    Private Structure olddata
        Public data As FitGainChk
        Public mode As Integer
        Public rigidity As Integer
        Public max_rigidity As Integer

        ''' <summary>
        ''' Sets -1 so that at_mode and at_rigidity read -1 until the first step records real
        ''' values.
        ''' </summary>
        Public Sub Initialize()
            mode = -1
            rigidity = -1
            max_rigidity = -1
        End Sub
    End Structure

    'FitGain State
    Private Enum FGSenni As Integer
        NONE = 0
        RIGIDITY
        REPLAY
        MODE
        MANUAL
        FINISH
    End Enum

    Public Sub New(ByVal position As Integer, ByVal count As Integer, ByVal rigidity As Integer, ByVal level As Integer, ByVal mode As Integer)
        m_position = position
        m_count = count
        m_rigidity = rigidity
        now_rigidity = rigidity
        m_level = level
        m_mode = mode
        ' The first entry measures the starting rigidity in the starting mode. It is the base of
        ' the rigidity sweep.
        Dim fgc As New FitGainChk(position, count, rigidity, level, mode)
        fg_list = New List(Of FitGainChk)
        fg_list.Add(fgc)
        o_data.Initialize()
        StatusSenni = FGSenni.RIGIDITY
        tryCT = 0
    End Sub

    Public ReadOnly Property at_mode As Integer
        Get
            Return o_data.mode
        End Get
    End Property

    ''' <summary>
    ''' Highest mode number, taken from entry 4 of Glb0.GLB_FitGainStep1. It falls back to 4 if that
    ''' read throws.
    ''' </summary>
    Private ReadOnly Property at_mode_max As Integer
        Get
            Dim max As Integer
            Try
                max = Glb0.GLB_FitGainStep1(4).max
            Catch ex As Exception
                max = 4                                            'At Error The Upper Limit Value Is Done
            End Try
            Return max
        End Get
    End Property

    Public ReadOnly Property at_rigidity As Integer
        Get
            Return o_data.rigidity
        End Get
    End Property

    ''' <summary>
    ''' Highest rigidity, taken from entry 3 of Glb0.GLB_FitGainStep1. It falls back to 31 if that
    ''' read throws.
    ''' </summary>
    Private ReadOnly Property at_rigidity_max As Integer
        Get
            Dim max As Integer
            Try
                max = Glb0.GLB_FitGainStep1(3).max
            Catch ex As Exception
                max = 31        'At Error The Upper Limit Value Is Done
            End Try
            Return max
        End Get
    End Property

    Public ReadOnly Property at_data As FitGainChk
        Get
            Return o_data.data
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list, so callers see entries being added and removed.
    ''' </summary>
    Public ReadOnly Property at_list() As List(Of FitGainChk)
        Get
            Return fg_list
        End Get
    End Property

    'FitGain Action
    Public Function Execute() As Boolean
        Dim finish As Boolean = False
        Select Case StatusSenni
            Case FGSenni.RIGIDITY
                StatusSenni = mes_rigidity(True)
            Case FGSenni.REPLAY
                StatusSenni = mes_rigidity(False)
            Case FGSenni.MODE
                StatusSenni = mes_mode()
            Case FGSenni.MANUAL
                StatusSenni = mes_manual()
        End Select
        If StatusSenni = FGSenni.FINISH Then
            finish = True
        End If
        Return finish                               'Give Back Whether Action Do End

    End Function

    'Propree to Transfer
    Public Sub TransMode()
        ' Acts only during the rigidity phase, when ChkState is 2 and the last recorded rigidity
        ' is one below now_rigidity. It then drops the newest entry and caps the maximum at
        ' now_rigidity. The run then continues the mode sweep from the recorded rigidity.
        If (StatusSenni = FGSenni.RIGIDITY Or StatusSenni = FGSenni.REPLAY) AndAlso ChkState = 2 And o_data.rigidity = now_rigidity - 1 Then
            Dim count As Integer = fg_list.Count - 1
            If count >= 0 Then
                fg_list.RemoveAt(count)
            End If

            o_data.max_rigidity = now_rigidity
            max_rigidity = now_rigidity
            now_rigidity = o_data.rigidity
            ' The mode sweep restarts at the recorded rigidity with the mode after the recorded
            ' one.
            Dim fgc As New FitGainChk(m_position, m_count, now_rigidity, m_level, next_mode(o_data.mode))
            fg_list.Add(fgc)
            StatusSenni = FGSenni.MODE

        End If

    End Sub

    'Manual Setting
    Public Function Measure(ByVal data As List(Of FG.SelPara)) As Boolean
        Dim result As Boolean = False
        ' An unfinished newest entry is discarded so that only completed results stay in the list.
        If fg_list(fg_list.Count - 1).GetStatus <> FG.Status.OK Then
            fg_list.RemoveAt(fg_list.Count - 1)
        End If
        fg_list.Sort(AddressOf sort_rigidity)

        Try
            For Each sel As FG.SelPara In data  'Delete Parameter Same To setting One
                ' d_rg and d_md are the inputs for the eql_rigidity_and_mode predicate and must be
                ' set before each RemoveAll.
                d_rg = sel.rigidity
                d_md = sel.mode
                fg_list.RemoveAll(AddressOf eql_rigidity_and_mode)
            Next
            sel_data = New List(Of FG.SelPara)(data)
            now_rigidity = sel_data(0).rigidity
            Dim fgc As New FitGainChk(m_position, m_count, now_rigidity, m_level, sel_data(0).mode)
            fg_list.Add(fgc)
            ChkState = 0
            o_data.data = fgc           'Return fgchk
            o_data.rigidity = now_rigidity
            o_data.mode = sel_data(0).mode

            StatusSenni = FGSenni.MANUAL
            result = True
        Catch ex As Exception

        End Try
        Return result
    End Function

    ''' <summary>
    ''' Asks the newest entry to suspend. On success it stores that entry in the snapshot so Resumed
    ''' can find it again by rigidity and mode.
    ''' </summary>
    Public Function Suspend() As Boolean
        Dim Susp As Boolean = False
        Dim count As Integer = fg_list.Count - 1
        If fg_list(count).Suspend = True Then
            ChkState = 0
            o_data.data = fg_list(count)            'Return fgchk
            o_data.rigidity = fg_list(count).at_rigidity
            o_data.mode = fg_list(count).at_mode
            Susp = True
        End If
        Return Susp
    End Function

    ''' <summary>
    ''' Finds the entry recorded at suspension. If it did not finish OK, it is replaced by a fresh
    ''' entry at the end of the list so the next Execute remeasures it.
    ''' </summary>
    Public Sub Resumed()
        d_rg = o_data.rigidity
        d_md = o_data.mode
        Dim index As Integer = fg_list.FindIndex(AddressOf eql_rigidity_and_mode)
        If fg_list(index).GetStatus <> FG.Status.OK Then
            fg_list.RemoveAt(index)             'Delete The First Rigidity To Re-Measure
            now_rigidity = d_rg
            Dim fgc As New FitGainChk(m_position, m_count, now_rigidity, m_level, d_md)
            fg_list.Add(fgc)

            ChkState = 0
            o_data.data = fgc           'Return fgchk
            o_data.rigidity = now_rigidity
            o_data.mode = d_md
        End If
    End Sub


    'Measuring Function(mode = 'Measure Base)
    'Rigidity Measure Mode
    Private Function mes_rigidity(ByVal initf As Boolean) As FGSenni
        Dim measuring As FGSenni = StatusSenni
        Dim count As Integer = fg_list.Count - 1
        ' Measures the newest entry and copies its rigidity and mode into the snapshot before
        ' deciding the next pair.
        ChkState = fg_list(count).Execute(False)
        o_data.data = fg_list(count)            'Return fgchk
        o_data.rigidity = fg_list(count).at_rigidity
        o_data.mode = fg_list(count).at_mode

        If initf Then
            retryCT = 0
            max_rigidity = at_rigidity_max()        'First Rigidity Gain To Max
        End If
        o_data.max_rigidity = max_rigidity

        Dim next_mode As Integer = Me.next_mode(o_data.mode)
        Select Case ChkState
            Case FG.Status.OK
                'Mode Changeover
                If now_rigidity < max_rigidity Then
                    now_rigidity += 1
                    next_mode = o_data.mode
                    Dim fgc As New FitGainChk(m_position, m_count, now_rigidity, m_level, next_mode)
                    fg_list.Add(fgc)
                Else
                    Dim fgc As New FitGainChk(m_position, m_count, now_rigidity, m_level, next_mode)
                    fg_list.Add(fgc)
                    measuring = FGSenni.MODE
                End If
                ' The entry just appended sits at count + 1 and is started immediately.
                fg_list(count + 1).Execute(False)
            Case FG.Status.DETECT     'Vibrate Detection
                retryCT += 1
                ' s_rg keeps the detecting rigidity, so greater_rigidity spares its entries during
                ' the removals below.
                s_rg = now_rigidity
                ' On the third detection the maximum becomes the recorded rigidity. Entries above
                ' it are dropped, except at s_rg, and the mode phase begins there.
                If retryCT >= 3 Then
                    '3Setting Stop
                    now_rigidity = o_data.rigidity
                    max_rigidity = now_rigidity
                    o_data.max_rigidity = max_rigidity + 1
                    Dim fgc As New FitGainChk(m_position, m_count, now_rigidity, m_level, next_mode)
                    d_rg = now_rigidity + 1
                    fg_list.RemoveAll(AddressOf greater_rigidity)   'ReList Maximum
                    fg_list.Add(fgc)
                    measuring = FGSenni.MODE
                Else
                    ' r_num is how far now_rigidity has moved past the recorded rigidity. For
                    ' example, with now 10 and recorded 10, r_num is 0 and max_rigidity becomes 8.
                    ' now_rigidity then drops to 8, entries at 9 and above except rigidity 10 are
                    ' removed, and the mode phase starts at 8.
                    Dim r_num As Integer = now_rigidity - o_data.rigidity
                    max_rigidity = now_rigidity - 2
                    Dim new_rg As Integer
                    o_data.max_rigidity = now_rigidity
                    If r_num <= 2 Then
                        '2Setting Stop
                        now_rigidity = max_rigidity
                        Dim fgc As New FitGainChk(m_position, m_count, now_rigidity, m_level, next_mode)
                        d_rg = max_rigidity + 1
                        fg_list.RemoveAll(AddressOf greater_rigidity)   'ReList Maximum
                        fg_list.Add(fgc)
                        measuring = FGSenni.MODE
                    ElseIf r_num >= 3 Then
                        new_rg = o_data.rigidity + 1
                        next_mode = o_data.mode
                        now_rigidity = new_rg
                        d_rg = new_rg
                        fg_list.RemoveAll(AddressOf greater_rigidity)   'ReList Maximum
                        Dim fgc As New FitGainChk(m_position, m_count, now_rigidity, m_level, next_mode)
                        fg_list.Add(fgc)
                        measuring = FGSenni.REPLAY
                    End If
                End If
                count = fg_list.Count - 1
                fg_list(count).Execute(False)
            Case FG.Status.NONE, FG.Status.DOING
            ' NONE, DOING, GAIN and VIB leave the list as it is, so the next Execute call checks the same
            ' entry again.
            Case FG.Status.GAIN     'Gain Down
            Case FG.Status.VIB          'No Vibrate
            ' Any other status is treated as an error. The entry is rebuilt and rerun up to twice.
            ' On the third error the entry is kept and the sweep advances exactly as for OK.
            Case Else                   'End Error
                tryCT += 1
                If tryCT >= 3 Then
                    tryCT = 0
                    count += 1
                    If now_rigidity < max_rigidity Then
                        now_rigidity += 1
                        next_mode = o_data.mode
                        Dim fgc As New FitGainChk(m_position, m_count, now_rigidity, m_level, next_mode)
                        fg_list.Add(fgc)
                    Else
                        Dim fgc As New FitGainChk(m_position, m_count, now_rigidity, m_level, next_mode)
                        fg_list.Add(fgc)
                        measuring = FGSenni.MODE
                    End If
                Else
                    fg_list.RemoveAt(count)                                'ReSet
                    next_mode = o_data.mode
                    Dim fgc As New FitGainChk(m_position, m_count, now_rigidity, m_level, next_mode)
                    fg_list.Add(fgc)
                End If
                ' In the retry branch the rebuilt entry takes the removed one's index, so
                ' fg_list(count) is the new entry. In the advance branch count was raised by one
                ' to reach the appended entry.
                fg_list(count).Execute(False)                   'Again Execute

        End Select            'Case State
        Return measuring                            'Give Back Status
    End Function

    'Mode Mumber Measure Mode
    Private Function mes_mode() As FGSenni
        Dim measuring As FGSenni = StatusSenni
        Dim count As Integer = fg_list.Count - 1
        ChkState = fg_list(count).Execute(False)
        o_data.data = fg_list(count)                'Return fgchk
        o_data.rigidity = fg_list(count).at_rigidity
        o_data.mode = fg_list(count).at_mode
        o_data.max_rigidity = max_rigidity
        Dim next_mode As Integer = Me.next_mode(o_data.mode)
        Dim execute As Boolean = True
        Select Case ChkState
            ' Waiting statuses leave execute False, so the same entry is polled again on the next
            ' call.
            Case FG.Status.NONE, FG.Status.DOING, FG.Status.VIB, FG.Status.GAIN
                execute = False
            Case FG.Status.DETECT     'Vibrate Detection

                o_data.max_rigidity = now_rigidity         'Maximum Rigidity
            Case FG.Status.OK

            Case Else                   'End Error

                tryCT += 1
                ' After the third error, tryCT is reset and execute stays True. The failed entry
                ' is kept and the sweep moves on.
                If tryCT >= 3 Then
                    tryCT = 0
                Else
                    fg_list.RemoveAt(count)                                'ReSet
                    next_mode = o_data.mode
                    Dim fgc As New FitGainChk(m_position, m_count, now_rigidity, m_level, next_mode)
                    fg_list.Add(fgc)
                    execute = False
                    fg_list(count).Execute(False)                   'Again Execute
                End If

        End Select            'Case State
        If execute = True Then
            ' next_mode equal to m_mode means every other mode at this rigidity is done.
            If next_mode <> m_mode Then
                Dim fgc As New FitGainChk(m_position, m_count, now_rigidity, m_level, next_mode)
                fg_list.Add(fgc)
                count = fg_list.Count - 1
                fg_list(count).Execute(False)
            ElseIf now_rigidity > m_rigidity Then
                now_rigidity -= 1
                next_mode = m_mode
                ' The lower rigidity starts at the mode after m_mode, because m_mode there was
                ' already measured in the rigidity phase.
                next_mode = Me.next_mode(next_mode)
                Dim fgc As New FitGainChk(m_position, m_count, now_rigidity, m_level, next_mode)
                fg_list.Add(fgc)
                count = fg_list.Count - 1
                fg_list(count).Execute(False)
            Else
                'Measure Conclusion
                fg_list.Sort(AddressOf sort_rigidity)
                measuring = FGSenni.FINISH
            End If
        End If
        Return measuring                            'Give Back Status
    End Function

    ''' <summary>
    ''' Measures the queued pairs from Measure in order and finishes when the queue is empty. Error
    ''' retries rebuild the entry with the head pair's mode.
    ''' </summary>
    Private Function mes_manual() As FGSenni
        Dim measuring As FGSenni = StatusSenni
        Dim execute As Boolean = True
        Dim count As Integer = fg_list.Count - 1
        ChkState = fg_list(count).Execute(False)
        o_data.data = fg_list(count)                'Return fgchk
        o_data.rigidity = fg_list(count).at_rigidity
        o_data.mode = fg_list(count).at_mode
        o_data.max_rigidity = max_rigidity
        Select Case ChkState
            Case FG.Status.NONE, FG.Status.DOING, FG.Status.VIB, FG.Status.GAIN
                execute = False
            Case FG.Status.DETECT     'Vibrate Detection

                o_data.max_rigidity = now_rigidity         'Maximum Rigidity
            Case FG.Status.OK

            Case Else                   'End Error

                tryCT += 1
                If tryCT >= 3 Then
                    tryCT = 0
                Else
                    fg_list.RemoveAt(count)                                'ReSet
                    Dim fgc As New FitGainChk(m_position, m_count, now_rigidity, m_level, sel_data(0).mode)
                    fg_list.Add(fgc)
                    execute = False
                    fg_list(count).Execute(False)                   'Again Execute
                End If

        End Select            'Case State
        If execute = True Then
            ' The head pair is finished, or was abandoned after three errors, so it leaves the
            ' queue before the next one starts.
            sel_data.RemoveAt(0)
            If sel_data.Count > 0 Then
                now_rigidity = sel_data(0).rigidity
                Dim fgc As New FitGainChk(m_position, m_count, now_rigidity, m_level, sel_data(0).mode)
                fg_list.Add(fgc)
                fg_list(count + 1).Execute(False)
            Else
                'Measure Conclusion
                fg_list.Sort(AddressOf sort_rigidity)
                measuring = FGSenni.FINISH
            End If
        End If


        Return measuring                            'Give Back Status
    End Function

    'Return Next Mode Variable
    Private Function next_mode(ByVal mode As Integer) As Integer
        Dim nxt As Integer = 1

        If mode < at_mode_max Then          'Inc Mode
            nxt = mode + 1          'NextMode=Mode+1
        End If

        Return nxt

    End Function

    ''' <summary>
    ''' Returns True as soon as any rigidity from the given value up to max_rigidity lacks an entry
    ''' for some mode. The inner loop visits each mode from m_mode until next_mode wraps back to
    ''' m_mode.
    ''' </summary>
    Private Function unget_check(ByVal now_rigidity As Integer) As Boolean
        Dim ukn_mode As Boolean = False
        d_rg = now_rigidity
        While d_rg <= max_rigidity
            d_md = m_mode
            Do
                If fg_list.Exists(AddressOf eql_rigidity_and_mode) = False Then
                    ukn_mode = True
                    Exit While
                End If
                d_md = next_mode(d_md)
            Loop While d_md <> m_mode
            d_rg += 1
        End While
        Return ukn_mode
    End Function

    ''' <summary>
    ''' d_rg, d_md and s_rg pass comparison values into the single-argument list predicates below.
    ''' Each caller assigns them just before the Find, FindIndex, Exists or RemoveAll call.
    ''' </summary>
    Dim d_rg As Integer
    Dim d_md As Integer
    Dim s_rg As Integer
    Private Function sort_rigidity(ByVal x As FitGainChk, ByVal y As FitGainChk) As Integer
        ' The sort key is rigidity * 10 + mode, so rigidity 3 mode 2 (32) sorts before rigidity 4
        ' mode 1 (41). The order holds by rigidity then mode only while modes stay below 10.
        Return x.at_rigidity * 10 + x.at_mode - (y.at_rigidity * 10 + y.at_mode)
    End Function

    Private Function eql_rigidity(ByVal list As FitGainChk) As Boolean
        Return (list.at_rigidity = d_rg)
    End Function

    Private Function greater_rigidity(ByVal list As FitGainChk) As Boolean
        ' Matches entries at or above d_rg, except those at s_rg.
        Return (list.at_rigidity >= d_rg) And (list.at_rigidity <> s_rg)
    End Function

    Private Function eql_rigidity_and_mode(ByVal list As FitGainChk) As Boolean
        Return (list.at_rigidity = d_rg) And (list.at_mode = d_md)
    End Function

    ''' <summary>
    ''' Appends the starting-mode entries to the caller's lists as rigidity against value at series
    ''' index. Each entry adds one range point with its max and min, and one scatter point per
    ''' sample. The result is True once measuring has started, even if the copy step throws.
    ''' </summary>
    Public Function GetRigidity(ByRef rangeX As List(Of Integer), ByRef maxList As List(Of Double), ByRef minList As List(Of Double),
                                  ByRef pointX As List(Of Integer), ByRef pointY As List(Of Double), ByVal index As Integer) As Boolean
        Dim result As Boolean = False
        If StatusSenni >= FGSenni.RIGIDITY Then
            Try
                Dim objList As New List(Of FitGainChk)(fg_list)
                If StatusSenni < FGSenni.FINISH Then
                    ' While running, the newest entry is left out when the snapshot's first
                    ' at_data value equals FG.ErrReason.Unknown.
                    If o_data.data.at_data(0) = FG.ErrReason.Unknown Then
                        objList.RemoveAt(objList.Count - 1)
                    End If
                End If
                For Each fgd As FitGainChk In objList
                    ' An entry whose data cannot be read at index is skipped without stopping the
                    ' loop.
                    Try
                        If fgd.data(index).Count > 0 Then           'Exist Measure Data
                            If fgd.at_mode = m_mode Then         'Same Mode
                                rangeX.Add(fgd.at_rigidity)  'Rigidity
                                maxList.Add(fgd.max(index))
                                minList.Add(fgd.min(index))
                                For Each point As Double In fgd.data(index)
                                    pointX.Add(fgd.at_rigidity)
                                    pointY.Add(point)
                                Next
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try
            result = True
        End If
        Return result
    End Function

    ''' <summary>
    ''' Works like GetRigidity but keeps entries at the given rigidity and uses mode as the X value.
    ''' It needs the mode phase or later, and it returns False if the outer copy step throws.
    ''' </summary>
    Public Function GetMode(ByRef rangeX As List(Of Integer), ByRef maxList As List(Of Double), ByRef minList As List(Of Double),
                                  ByRef pointX As List(Of Integer), ByRef pointY As List(Of Double),
                                  ByVal index As Integer, ByVal rigidity As Integer) As Boolean
        Dim result As Boolean = False

        If StatusSenni >= FGSenni.MODE Then
            Try
                Dim objList As New List(Of FitGainChk)(fg_list)
                If StatusSenni < FGSenni.FINISH Then
                    If o_data.data.at_data(0) = FG.ErrReason.Unknown Then
                        objList.RemoveAt(objList.Count - 1)
                    End If
                End If
                For Each fgd As FitGainChk In objList
                    Try
                        If fgd.data(index).Count > 0 Then           'Exist Measure Data
                            If fgd.at_rigidity = rigidity Then         'Same Rigidity
                                rangeX.Add(fgd.at_mode)  'Mode
                                maxList.Add(fgd.max(index))
                                minList.Add(fgd.min(index))
                                For Each point As Double In fgd.data(index)
                                    pointX.Add(fgd.at_mode)
                                    pointY.Add(point)
                                Next
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Next
                result = True
            Catch ex As Exception

            End Try

        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns the snapshot entry, which stays Nothing until a step, Measure, Suspend or Resumed
    ''' records one.
    ''' </summary>
    Public Function GetData(ByRef fgdata As FitGainChk) As Boolean

        Try
            fgdata = o_data.data
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' times is the snapshot's first at_data value. If that read throws, for example before any
    ''' entry is recorded, times is 0 and the call still returns True.
    ''' </summary>
    Public Function GetStatus(ByRef state As Integer, ByRef times As Integer, ByRef max As Integer) As Boolean
        Dim result As Boolean = False
        If StatusSenni > FGSenni.NONE Then
            Try
                state = ChkState
                max = o_data.max_rigidity
                times = o_data.data.at_data(0)

            Catch ex As Exception
                times = 0
            End Try
            result = True
        End If
        Return result
    End Function
    ''' <summary>
    ''' Looks up the entry for one rigidity/mode pair. If no entry matches or reading it throws,
    ''' state and times are reported as 0 and the result is False.
    ''' </summary>
    Public Function GetStatus_Specify(ByRef state As Integer, ByRef times As Integer, ByVal rigidity As Integer, ByVal mode As Integer) As Boolean
        Dim result As Boolean = False
        If StatusSenni > FGSenni.NONE Then
            Try

                d_rg = rigidity
                d_md = mode
                Dim fgc As FitGainChk = fg_list.Find(AddressOf eql_rigidity_and_mode)
                state = fgc.GetStatus
                times = fgc.at_data(0)
                result = True
            Catch ex As Exception
                state = 0   'This judgment data is not exist
                times = 0
            End Try

        End If
        Return result

    End Function

End Class
''' <summary>
''' Adds response, notch, parameter-list, detection, level and time data to FitGainData. Each Add
''' appends another parameter list while the scalar fields keep only the latest values.
''' </summary>
Public Class FitGainData2
    Inherits FitGainData

    Private fg_response As Integer
    ''' <summary>
    ''' Six notch values, filled either from the global parameter table or from a caller's array.
    ''' </summary>
    Private fg_notch() As Integer = New Integer(5) {}
    Private fg_para As List(Of List(Of Integer))        'One Measure Data
    Private fg_detection As Byte         'This Point Command
    Private fg_level As Integer          ' FitGain Level 
    Private fg_measuretime As Integer

    ''' <summary>
    ''' Notch values start at the InitNotch defaults. Save_NotchData then overwrites as many slots
    ''' as the global table provides.
    ''' </summary>
    Public Sub New(ByVal md As Integer, ByVal rg As Integer, ByVal rp As Integer, ByRef at_data As Integer(), ByRef para As List(Of Integer),
                   ByVal detection As Byte, ByVal level As Integer, ByVal time As Integer)
        MyBase.New(md, rg, at_data)
        fg_response = rp
        fg_para = New List(Of List(Of Integer))
        fg_para.Add(para)
        InitNotch()
        Save_NotchData()
        fg_detection = detection
        fg_level = level
        fg_measuretime = time
    End Sub

    '11014 ADD
    Public Sub New(ByRef at_data As Integer())
        ' Mode and rigidity are passed as -1. Only the base data and default notch values are set.
        MyBase.New(-1, -1, at_data)
        InitNotch()
    End Sub

    '11014 ADD
    Public Sub New(ByVal md As Integer, ByVal rg As Integer, ByVal rp As Integer, ByRef at_data As Integer(), ByRef at_notch As Integer(), ByRef para As List(Of Integer),
                 ByVal detection As Byte, ByVal level As Integer, ByVal time As Integer)
        MyBase.New(md, rg, at_data)
        fg_response = rp
        fg_para = New List(Of List(Of Integer))
        fg_para.Add(para)
        ' Copies at most six values. When at_notch is shorter, the remaining slots keep their
        ' initial 0 because InitNotch is not called here.
        For i As Integer = 0 To 5
            If i < at_notch.Length Then
                fg_notch(i) = at_notch(i)
            End If
        Next
        fg_detection = detection
        fg_level = level
        fg_measuretime = time
    End Sub

    Private Sub InitNotch()
        Try
            fg_notch(0) = 5000
            fg_notch(1) = 2
            fg_notch(2) = 0
            fg_notch(3) = 5000
            fg_notch(4) = 2
            fg_notch(5) = 0
        Catch ex As Exception

        End Try
    End Sub

    Public Sub Add(ByRef at_data As Integer(), ByRef paras As List(Of Integer),
                  ByVal detection As Byte, ByVal level As Integer, ByVal time As Integer)
        ' This overload reads the notch values again from the global table, so a later Add can
        ' change them.
        MyBase.Add(at_data)
        fg_para.Add(paras)
        Save_NotchData()
        fg_detection = detection
        fg_level = level
        fg_measuretime = time
    End Sub

    Public Sub Add(ByRef at_data As Integer(), ByRef at_notch As Integer(), ByRef paras As Integer(),
                  ByVal detection As Byte, ByVal level As Integer, ByVal time As Integer)
        MyBase.Add(at_data)
        ' The array is copied into a new list, so later changes to paras do not reach the stored
        ' parameters.
        Dim tmp As New List(Of Integer)(paras)
        fg_para.Add(tmp)

        For i As Integer = 0 To 5
            If i < at_notch.Length Then
                fg_notch(i) = at_notch(i)
            End If
        Next
        fg_detection = detection
        fg_level = level
        fg_measuretime = time
    End Sub

    ''' <summary>
    ''' Walks the global parameter table and copies the user value of each NF, NW or ND entry into
    ''' the next notch slot, stopping after six. Slots with no matching entry keep their earlier
    ''' values.
    ''' </summary>
    Private Sub Save_NotchData()
        Dim temp_notch_count As Integer = 0
        Dim psm As Integer = 6
        For line = 0 To Glb0.GLB_FitGain2ParameterCount - 1
            If Glb0.GLB_FitGain2Parameter(line).Kind = "NF" _
               OrElse Glb0.GLB_FitGain2Parameter(line).Kind = "NW" _
               OrElse Glb0.GLB_FitGain2Parameter(line).Kind = "ND" Then

                fg_notch(temp_notch_count) = Glb0.GLB_user_data(Glb0.GLB_FitGain2Parameter(line).assortment, Glb0.GLB_FitGain2Parameter(line).no)
                temp_notch_count += 1
                If temp_notch_count >= psm Then
                    Exit For
                End If
            End If
        Next


    End Sub

    Friend ReadOnly Property response As Integer
        Get
            Return fg_response
        End Get
    End Property
    ''' <summary>
    ''' Returns the internal array itself, so changes made by a caller alter this object's notch
    ''' values.
    ''' </summary>
    Friend ReadOnly Property notch() As Integer()
        Get
            Return fg_notch
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list, one inner list per constructor or Add call, in the order they were
    ''' made.
    ''' </summary>
    Friend ReadOnly Property para() As List(Of List(Of Integer))
        Get
            Return fg_para
        End Get
    End Property

    Friend ReadOnly Property detection() As Byte
        Get
            Return fg_detection
        End Get
    End Property

    Friend ReadOnly Property level() As Integer
        Get
            Return fg_level
        End Get
    End Property

    Friend ReadOnly Property measuretime() As Integer
        Get
            Return fg_measuretime
        End Get
    End Property

End Class
End Namespace
