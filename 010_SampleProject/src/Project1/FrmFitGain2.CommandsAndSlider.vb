' Drives a stepwise tuning screen. Send_Command sends one queued motion or servo command to the
' drive through msd_cmd and reads back a status byte. It then rewrites the shared queue fields
' trd_InReserveCommand and m_ReserveCommand so the next call sends the follow-up command.
' CheckStepPatternErr turns the requested speed into a pulse rate and redirects over-limit
' requests to servo-on before anything is sent. The slider routines redraw one shared bitmap that
' the Paint handler copies onto three panels, scaling all drawing through grpX and grpY. CngPmtVal
' writes one drive parameter with read-back and rollback, while InitParameter and InitSysParameter
' build the parameter lists read from the drive when online.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Math
Imports System.Collections.Generic

Namespace Project1
Partial Friend Class FrmFitGain2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These three panels show one shared bitmap, and picStep2_Slider alone sets its size, so the
    ''' other panels are drawn at that size.
    ''' </summary>
    Private WithEvents picStep3_Slider As System.Windows.Forms.Panel
    Private WithEvents picStep4_Slider As System.Windows.Forms.Panel
    ''' <summary>
    ''' Its width sets the slider's side margins in Disp_Slider, at one third of the label width.
    ''' </summary>
    Private WithEvents lblStep2_Max As System.Windows.Forms.Label

    ' Fit_Gain簡単チューニング用

#Region "ｽﾚｯﾄﾞ用"

#End Region

#Region "ｺﾏﾝﾄﾞ送信"
    ''' <summary>
    ''' Returns True only if the drive call succeeded and the method ends without taking one of the
    ''' early exits for error bits, connection failure or an unrecognized status; the Finally block
    ''' runs in every case.
    ''' </summary>
    Private Function Send_Command() As Boolean
        Dim msg As String
        Dim ByteData As Int16
        Dim Kasoku_Toq As Boolean
        Dim acc As Int32
        Dim spd As Int32
        Dim tacc As Int32

        ByteData = 0
        ' Snapshot of the queued command; the rest of the method works on this copy, and both are
        ' rewritten together when an over-limit speed forces SrvOn.
        Dim bufCommand As trdReserveCommand = trd_InReserveCommand

        Kasoku_Toq = True     '特殊トルクなし
        ' Acceleration is read from m_MoveValue at the command's enum value plus one, rounded to
        ' an integer; e.g. a command value of 3 reads m_MoveValue(4).
        acc = System.Math.Round(m_MoveValue(CInt(bufCommand) + 1))
        spd = 0
        tacc = 0
        msg = ""
        Send_Command = False

        Try
            ' Only the speed is preloaded here so CheckStepPatternErr can test it; the second
            ' Select sets it again together with the acceleration time.
            Select Case bufCommand
                Case trdReserveCommand.JogCw, trdReserveCommand.JogCcw
                    spd = m_JogSpeed
                Case trdReserveCommand.MesInertia, trdReserveCommand.StepMax, trdReserveCommand.StepMin
                    spd = NowInput.V_max

            End Select


            ' When the speed exceeds LimitVel the motion is not sent: an inertia measurement is
            ' suspended and logged as finished, the start tag is cleared, and the queue is
            ' redirected to SrvOn for this call and later ones.
            If CheckStepPatternErr(bufCommand, spd) = True Then
                If bufCommand = trdReserveCommand.MesInertia Then
                    move_pattern.Suspend()
                    If ExeFlg Then
                        MeasuringTime_Log(MeasuringTimeMode.Finish)
                    End If
                    chkStep2_Start.Tag = False
                    If PVT_NoErr = False Then PVT_NoErr = True
                End If
                bufCommand = trdReserveCommand.SrvOn
                trd_InReserveCommand = trdReserveCommand.SrvOn
            End If

            ' Each branch calls one msd_cmd routine, and its result tells whether the call itself
            ' went through; ByteData is then read as the drive status.
            Select Case bufCommand
                Case trdReserveCommand.SrvOff
                    Kasoku_Toq = msd_cmd.MSD_StepModeEnd(ByteData) ' //ｽﾃｯﾌﾟモード終了
                Case trdReserveCommand.SrvOn
                    Kasoku_Toq = msd_cmd.MSD_StepSrvOn(ByteData)   ' //ｻｰﾎﾞON
                    ' The &H40 bit is forced into the status when all three global step values are
                    ' zero while a saved max/min or the saved motor travel is non-zero, so it
                    ' reaches the status-error handling below unless &H8 is also set.
                    If ((GLB_StepMaxValue = 0 And GLB_StepMinValue = 0 And GLB_StepNowValue = 0) And (m_StepMaxValue <> 0 Or m_StepMinValue <> 0 Or g_TesMotor <> 0)) Then
                        ByteData = ByteData Or &H40
                    End If
                Case trdReserveCommand.ErrGet
                    Kasoku_Toq = msd_cmd.MSD_StepErrGet(ByteData)  ' //エラー要因読み込み
                Case trdReserveCommand.SrvStop
                    Kasoku_Toq = msd_cmd.MSD_StepSrvStop(ByteData)
                Case trdReserveCommand.JogCcw
                    spd = m_JogSpeed
                    tacc = m_JogSpeedTime
                    Kasoku_Toq = msd_cmd.MSD_Ccw(ByteData, acc, spd, tacc)
                Case trdReserveCommand.JogCw
                    spd = m_JogSpeed
                    tacc = m_JogSpeedTime
                    Kasoku_Toq = msd_cmd.MSD_Cw(ByteData, acc, spd, tacc)
                Case trdReserveCommand.StepMax '押し当て(正転Max方向)
                    spd = NowInput.V_max
                    tacc = NowInput.T_Acc
                    Kasoku_Toq = msd_cmd.MSD_Ccw(ByteData, acc, spd, tacc)
                Case trdReserveCommand.StepMin '押し当て(正転Min方向)
                    spd = NowInput.V_max
                    tacc = NowInput.T_Acc
                    Kasoku_Toq = msd_cmd.MSD_Cw(ByteData, acc, spd, tacc)
                Case trdReserveCommand.MesInertia
                    ' DirSwitch(TurnDir) picks the direction: 0 sends MSD_Ccw and 1 sends MSD_Cw.
                    ' Any other value sends nothing, leaving Kasoku_Toq True and ByteData zero, so
                    ' it is handled like a successful call.
                    Select Case DirSwitch(TurnDir)
                        Case 0
                            spd = NowInput.V_max
                            tacc = NowInput.T_Acc
                            Kasoku_Toq = msd_cmd.MSD_Ccw(ByteData, acc, spd, tacc)
                        Case 1
                            spd = NowInput.V_max
                            tacc = NowInput.T_Acc
                            Kasoku_Toq = msd_cmd.MSD_Cw(ByteData, acc, spd, tacc)
                        Case Else
                    End Select
            End Select

            ' The globals are saved before the status is handled; on a later SrvOn call the &H40
            ' test checks whether these copies are non-zero.
            m_StepMaxValue = GLB_StepMaxValue '正転Max値退避
            m_StepMinValue = GLB_StepMinValue '正転Min値退避

            ' A failed call sets trd_EndReq and returns False; the Finally block still records the
            ' status and travel.
            If Not Kasoku_Toq Then
                'ERROR
                trd_EndReq = True
                Exit Function
            End If
            If ByteData = 0 Then
                'ステータスエラーなし
                If PVT_NoErr = False Then PVT_NoErr = True
                If m_Disp_Err = False Then m_ErrByt = 0
                ' A zero status advances the queue: SrvStop and ErrGet return to SrvOn, and motion
                ' commands queue ErrGet and set m_ReserveCommand to Wait, so every move is
                ' followed by an error read.
                Select Case bufCommand
                    Case trdReserveCommand.SrvStop
                        trd_InReserveCommand = trdReserveCommand.SrvOn
                    Case trdReserveCommand.SrvOff
                        m_ReserveCommand = ReserveCommand.SrvOff
                    Case trdReserveCommand.SrvOn
                        ' During the inertia step or the Step3 max/min steps, a successful SrvOn
                        ' leaves m_ReserveCommand unchanged.
                        If m_StatusSenni = StatusSenni.StepEx_Inertia Or m_StatusSenni = StatusSenni.Step3_StepMax Or m_StatusSenni = StatusSenni.Step3_StepMin Then
                            Exit Select
                        End If
                        m_ReserveCommand = ReserveCommand.SrvOn
                    Case trdReserveCommand.ErrGet
                        trd_InReserveCommand = trdReserveCommand.SrvOn

                    Case trdReserveCommand.JogCcw, trdReserveCommand.JogCw _
                        , trdReserveCommand.StepMax, trdReserveCommand.StepMin
                        trd_InReserveCommand = trdReserveCommand.ErrGet
                        m_ReserveCommand = ReserveCommand.Wait

                    Case trdReserveCommand.MesInertia
                        trd_InReserveCommand = trdReserveCommand.ErrGet
                        m_ReserveCommand = ReserveCommand.Wait
                        ' The inertia move also loads m_ReverseWaitCount from NowInput.T_ALL.
                        m_ReverseWaitCount = NowInput.T_ALL

                End Select

            ElseIf ByteData > 0 Then

                ' Bits are tested in order, so &H8 takes precedence over the error bits: with it
                ' set, only a SrvOn command changes state, and the method goes on to return True.
                If (ByteData And &H8) <> 0 Then
                    'サーボOFF中
                    If bufCommand = trdReserveCommand.SrvOn Then
                        m_ReserveCommand = ReserveCommand.SrvOn
                    End If
                ElseIf ((ByteData And &H1) <> 0 Or _
                    (ByteData And &H2) <> 0 Or _
                    (ByteData And &H20) <> 0 Or _
                    (ByteData And &H4) <> 0 Or _
                    (ByteData And &H40) <> 0) Then
                    'ステータスエラー

                    If m_Disp_MsgBox Then
                        ' While m_Disp_MsgBox is set, it returns at once without clearing the step
                        ' values or changing the queue.
                        Exit Function
                    End If
                    ' On a status error the step values are cleared and the queue goes to SrvOff.
                    ' PVT_NoErr lets Disp_Err run once per error, until a zero status sets it back
                    ' to True.
                    GLB_StepMaxValue = 0 '正転Max値退避
                    GLB_StepMinValue = 0 '正転Min値退避
                    GLB_StepNowValue = 0
                    m_ReserveCommand = ReserveCommand.None
                    trd_InReserveCommand = trdReserveCommand.SrvOff
                    m_ReserveChkOff = True
                    If PVT_NoErr = True Then
                        PVT_NoErr = False

                        ' msg is still empty here, so Disp_Err receives an empty title.
                        Disp_Err(msg, ByteData)
                    End If
                    Exit Function
                ElseIf (ByteData And &H10) <> 0 Then
                    'コネクションの失敗
                    Call ConnectError()
                    Exit Function
                Else
                    ' Any other positive status, with none of the tested bits set, ends the
                    ' worker.
                    trd_EndReq = True
                    Exit Function
                End If
            End If
            If Kasoku_Toq = True Then
                Send_Command = True
            End If

        Catch ex As Exception

            '検証課不具合
        Finally
            'スレッドで実行するメソッドの値を取得する時にはスレッド毎に取得する
            trd_OutErrByt = ByteData
            ' This Finally block also runs after the early exits and after exceptions. g_TesMax
            ' and g_TesMin widen in any stage other than Step3, inertia and Step4; in Step3 they
            ' widen once Step2Move reaches 2, and in inertia or Step4 once Step4Move reaches 2.
            ' For example, in Step3 with Step2Move = 1 they keep their old values.
            Select Case m_ReserveCommand
                Case ReserveCommand.Wait, ReserveCommand.SrvOn

                    Dim OVF As Boolean
                    With GLB_FG_StepCondition
                        Select Case GLB_FG_StepCondition
                            Case Glb0.FG_StepCondition.Step3
                                If Step2Move < 2 Then
                                    OVF = False
                                Else
                                    OVF = True
                                End If
                            Case Glb0.FG_StepCondition.StepEx_Inertia, Glb0.FG_StepCondition.Step4
                                If Step4Move < 2 Then
                                    OVF = False
                                Else
                                    OVF = True
                                End If
                            Case Else
                                OVF = True
                        End Select
                    End With

                    If OVF Then
                        If g_TesMax < GLB_StepMaxValue Then
                            g_TesMax = GLB_StepMaxValue '正転Max値退避
                        End If
                        If g_TesMin > GLB_StepMinValue Then
                            g_TesMin = GLB_StepMinValue '正転Min値退避
                        End If
                    End If
                    ' The travel is copied whenever the queue is in Wait or SrvOn, whether or not
                    ' the extremes changed; the &H40 test on SrvOn reads it.
                    g_TesMotor = GLB_StepNowValue   '移動量退避
            End Select
        End Try
    End Function

    ''' <summary>
    ''' Flags motion commands whose pulse rate exceeds LimitVel and sets m_Disp_ErrDialog for them;
    ''' SrvOn, SrvOff, SrvStop and ErrGet always return False.
    ''' </summary>
    Private Function CheckStepPatternErr(ByVal bufCommand As trdReserveCommand, ByVal bufVel As Integer) As Boolean
        Dim buf As Double = 0
        Dim flg As Boolean = False

        Select Case bufCommand
            Case trdReserveCommand.JogCcw, trdReserveCommand.JogCw, trdReserveCommand.StepMax, trdReserveCommand.StepMin, trdReserveCommand.MesInertia

                If GLB_FG2_MoterType = FG2_MoterType.Set_Linear Then

                    ' (r * 2 + 1) / 2 equals r + 0.5. Linear motors scale speed by 1e6 /
                    ' ScaleNmpP, rotary ones by EncPpr / 60, and both divide by CalcEGear; e.g.
                    ' rotary speed 3000, EncPpr 1000 and CalcEGear 1 give 50000.5.
                    buf = (bufVel * 1000000.0 / ScaleNmpP / CalcEGear * 2 + 1) / 2

                Else
                    buf = (CDbl(bufVel) * EncPpr / 60 / CalcEGear * 2 + 1) / 2

                End If

                If buf > LimitVel Then
                    flg = True
                    m_Disp_ErrDialog = True
                End If
        End Select

        Return flg
    End Function

    ''' <summary>
    ''' Online, it hands the title and status over through m_Title and m_ErrByt, then blocks,
    ''' pumping messages every 100 ms, until m_Disp_Err is cleared or the form is hidden; offline it
    ''' does nothing.
    ''' </summary>
    Private Sub Disp_Err(ByVal Title As String, ByVal ErrByt As Short)

        If fOnline = True Then
            m_Disp_Err = True
            m_Title = Title
            m_ErrByt = ErrByt
            ''once add display wait
            Do

                Sleep(100)
                System.Windows.Forms.Application.DoEvents()
            Loop While m_Disp_Err And Me.Visible
        End If
    End Sub

#End Region
    ''' <summary>
    ''' The bitmap is rebuilt on each activation so it follows the panel's current size.
    ''' </summary>
    Private Sub FrmFitGain2_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        RenewSliderBitmap()
    End Sub

    ''' <summary>
    ''' Replaces the shared slider bitmap with a new one at picStep2_Slider's current size,
    ''' releasing the old one, and draws the sliders on it.
    ''' </summary>
    Private Sub RenewSliderBitmap()
        ' The old bitmap is released before it is replaced, so repeated activations do not pile up
        ' images.
        If PicSliderBitmap IsNot Nothing Then PicSliderBitmap.Dispose()
        PicSliderBitmap = New Bitmap(Me.picStep2_Slider.Width, Me.picStep2_Slider.Height)
        Disp_Slider(PicSliderBitmap)
    End Sub

    ''' <summary>
    ''' Copies the shared bitmap unscaled at the origin onto whichever panel is painting; before the
    ''' first RenewSliderBitmap nothing is drawn.
    ''' </summary>
    Private Sub PicSlider_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles picStep3_Slider.Paint, picStep2_Slider.Paint, picStep4_Slider.Paint
        If Not (PicSliderBitmap Is Nothing) Then
            eventArgs.Graphics.DrawImage(PicSliderBitmap, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Inverse of GetTruthValue: for any non-zero Scaling, GetTruthValue(GetScalingValue(v, s), s)
    ''' gives back v; a zero Scaling makes the division yield infinity or NaN.
    ''' </summary>
    Private Function GetScalingValue(ByVal TruthValue As Double, ByVal Scaling As Double) As Double

        Return TruthValue * Scaling
    End Function

    Private Function GetTruthValue(ByVal ScalingValue As Double, ByVal Scaling As Double) As Double
        Return ScalingValue / Scaling
    End Function

    ''' <summary>
    ''' Resets the step panel's counters, flags and result list to their starting values, then shows
    ''' the first-step buttons.
    ''' </summary>
    Private Sub IniPnlStep()

        RenewSliderBitmap()

        returnflg = False
        startPos = 0

        RT_Seq_Count = -1
        MesFinish = 0
        RT_Mes_Count = 0

        TurnDir = True
        OverSPD = False '速度オーバーしたかをチェックするフラグ
        fOverAcc = False '加速度オーバーしたかどうかをチェックするフラグ
        fInertiaErr = False '慣性モーメント推定確定可能かどうか？
        ' EncPpr returns to the default resolution, which CheckStepPatternErr uses for rotary
        ' motors.
        EncPpr = GlbVer.GLB_DefEncPpr  'エンコーダパルス数 分解能

        m_MesFinish = 0
        MesResultCount = -1
        Limit_TAcc_Max = 0
        PVT_NoErr = True

        ScaleX = 1
        ScaleY = 1
        trd_Running = False
        m_ReserveChkOff = False

        MesInertiaResult = New List(Of List(Of Double))
        ' The offset adds two global counts and the constants 6 and 4; e.g. counts 10 and 20 give
        ' 40.
        MesResultAccNo = GLB_RealtimeAutoTuningCommandFormatCount + 6 + GLB_FG_UpdateParaCount + 4

        'ボタンまわりの更新
        Disp_ButtonStep(StatusSenni.Step1_Kidou)
    End Sub

    ''' <summary>
    ''' Draws two end posts, a rail between them and a red triangle marker placed by where
    ''' lblNow_Text lies between lblMin_Text and lblMax_Text, then invalidates all three panels.
    ''' </summary>
    Private Sub Disp_Slider(ByRef pic As Object)
        Dim value As Double = 0.5

        ' picStartX is the left margin, and x1 leaves the same margin on the right.
        Dim picStartX As Short = CShort(lblStep2_Max.Width / 3)

        Dim x1 As Short = pic.width - picStartX

        Dim y_top As Short = 5
        Dim y_bot As Short = 23
        Dim y1 As Short = 30

        Dim d As Short = 2

        If TypeName(pic) = "Bitmap" Then
            Dim bg As Graphics
            bg = Graphics.FromImage(pic)
            bg.Dispose()
        Else
            Dim bg As Graphics = pic.Graphics
        End If

        Dim p_defalt As New Pen(SystemColors.ControlText)
        p_defalt.Width = 1
        Dim mFont As New Font(AppFonts.MiddleFont(False).Name, 11, Drawing.FontStyle.Regular)

        DrawBox2(pic, picStartX, y_top, picStartX + d, y1, SystemColors.ControlText)

        DrawBox2(pic, x1 - d, y_top, x1, y1, SystemColors.ControlText)

        DrawBox2(pic, picStartX + d, y_bot, x1 - d, y_bot + d, SystemColors.ControlText)

        ' value is clamped to 0..1 whichever bound is larger and stays 0.5 when the bounds are
        ' equal; e.g. min 0, max 100 and now 25 give 0.25.
        If lblMax_Text <> lblMin_Text Then
            If lblMax_Text > lblMin_Text Then
                If lblNow_Text < lblMin_Text Then
                    value = 0
                ElseIf lblNow_Text > lblMax_Text Then
                    value = 1
                Else
                    value = (lblNow_Text - lblMin_Text) / (lblMax_Text - lblMin_Text)
                End If
            Else
                If lblNow_Text < lblMax_Text Then
                    value = 0
                ElseIf lblNow_Text > lblMin_Text Then
                    value = 1
                Else
                    value = (lblNow_Text - lblMax_Text) / (lblMin_Text - lblMax_Text)
                End If
            End If

        End If

        ' The marker moves right to left as value grows: with x1 = 200, picStartX = 20 and value
        ' 0.25, CShort(177 * 0.75) = 133, and adding 21 puts x2 at 154.
        Dim x2 As Short = CShort(((x1 - 1.5) - (picStartX + 1.5)) * (1 - value))
        x2 = x2 + picStartX + 1

        ' The triangle is 14 units wide around x2, with its base 10 units above y_bot and its tip
        ' on y_bot.
        DrawSankaku(pic, x2 - 7, y_bot - 10, x2 + 7, y_bot, Color.Red)

        mFont.Dispose()
        p_defalt.Dispose()
        picStep2_Slider.Invalidate()
        picStep3_Slider.Invalidate()
        picStep4_Slider.Invalidate()

    End Sub

    ''' <summary>
    ''' Draws a vertical line at x from Y to yy with a two-stroke head at yy, using the color that
    ''' uty.UTY_IntToColor converts from Col.
    ''' </summary>
    Private Sub DrawArrow(ByRef Dev As Object, ByRef x As Double, ByRef Y As Double, ByRef yy As Double, ByRef Col As Integer)
        Dim gra As System.Drawing.Graphics
        If TypeName(Dev) = "Bitmap" Then
            gra = System.Drawing.Graphics.FromImage(Dev)
        Else
            gra = (Dev.Graphics)
        End If

        Dim p As Drawing.Pen
        p = New Pen(uty.UTY_IntToColor(Col))

        gra.DrawLine(p, grpX(x), grpY(Y), grpX(x), grpY(yy))
        gra.DrawLine(p, grpX(x - 4), grpY(yy - 4), grpX(x), grpY(yy))
        gra.DrawLine(p, grpX(x + 4), grpY(yy - 4), grpX(x), grpY(yy))

    End Sub
    ''' <summary>
    ''' Fills a triangle whose base runs from x to xx at height Y and whose apex lies midway along
    ''' it, at height yy.
    ''' </summary>
    Private Sub DrawSankaku(ByRef Dev As Object, ByRef x As Double, ByRef Y As Double, ByRef xx As Double, ByRef yy As Double, ByRef Col As Color)
        Dim gra As System.Drawing.Graphics

        Dim p1 As New System.Drawing.PointF(grpX(x), grpY(Y)) ' スクリーン座標の始点
        Dim p2 As New System.Drawing.PointF(grpX(xx), grpY(Y))
        Dim p3 As New System.Drawing.PointF(grpX(x) + (grpX(xx - x) / 2), grpY(yy))

        Dim points As System.Drawing.PointF() = {p1, p2, p3}
        If TypeName(Dev) = "Bitmap" Then
            gra = System.Drawing.Graphics.FromImage(Dev)
        Else
            gra = (Dev.Graphics)
        End If

        Using br As New SolidBrush(Col)
            gra.FillPolygon(br, points, System.Drawing.Drawing2D.FillMode.Winding)
        End Using
        ' Only a Graphics created from a Bitmap is disposed here; one taken from Dev.Graphics is
        ' left to its owner.
        If TypeName(Dev) = "Bitmap" Then gra.Dispose()

    End Sub

    ''' <summary>
    ''' Fills the rectangle from (x, Y) to (xx, yy) using scaled differences as its size, so xx must
    ''' exceed x and yy exceed Y for anything to appear.
    ''' </summary>
    Private Sub DrawBox2(ByRef Dev As Object, ByRef x As Double, ByRef Y As Double, ByRef xx As Double, ByRef yy As Double, ByRef Col As Color)
        Dim gra As System.Drawing.Graphics
        If TypeName(Dev) = "Bitmap" Then
            gra = System.Drawing.Graphics.FromImage(Dev)
        Else
            gra = (Dev.Graphics)
        End If
        Using br As New SolidBrush(Col)
            gra.FillRectangle(br, grpX(x), grpY(Y), grpX(xx - x), grpY(yy - Y))
        End Using
        If TypeName(Dev) = "Bitmap" Then gra.Dispose()

    End Sub

    ''' <summary>
    ''' Outlines the rectangle from (x, Y) to (xx, yy) with four lines in the converted color.
    ''' </summary>
    Private Sub DrawBox(ByRef Dev As Object, ByRef x As Double, ByRef Y As Double, ByRef xx As Double, ByRef yy As Double, ByRef Col As Integer)
        Dim gra As System.Drawing.Graphics
        If TypeName(Dev) = "Bitmap" Then
            gra = System.Drawing.Graphics.FromImage(Dev)
        Else
            gra = (Dev.Graphics)
        End If

        Dim p As Drawing.Pen
        p = New Pen(uty.UTY_IntToColor(Col))

        gra.DrawLine(p, grpX(x), grpY(Y), grpX(x), grpY(yy))
        gra.DrawLine(p, grpX(xx), grpY(Y), grpX(xx), grpY(yy))
        gra.DrawLine(p, grpX(x), grpY(Y), grpX(xx), grpY(Y))
        gra.DrawLine(p, grpX(x), grpY(yy), grpX(xx), grpY(yy))
    End Sub

    ''' <summary>
    ''' Draws a rounded outline: a left half-ellipse, top and bottom lines inset 25 units from the
    ''' left and 30 from the right, and two quarter arcs that close the right side.
    ''' </summary>
    Private Sub DrawTerminal(ByRef Dev As Object, ByRef x As Double, ByRef Y As Double, ByRef xx As Double, ByRef yy As Double, ByRef Col As Integer)
        Dim gra As System.Drawing.Graphics
        If TypeName(Dev) = "Bitmap" Then
            gra = System.Drawing.Graphics.FromImage(Dev)
        Else
            gra = (Dev.Graphics)
        End If

        Dim p As Drawing.Pen
        p = New Pen(uty.UTY_IntToColor(Col))

        gra.DrawArc(p, grpX(x), grpY(Y), grpX(xx - x) / 2, grpY(yy - Y), 90, 180)

        gra.DrawLine(p, grpX(x + 25), grpY(Y), grpX(xx - 30), grpY(Y))
        gra.DrawLine(p, grpX(x + 25), grpY(yy), grpX(xx - 30), grpY(yy))

        gra.DrawArc(p, grpX(x) + grpX(xx - x) / 2, grpY(Y), grpX(xx - x) / 2, grpY(yy - Y), 0, 90)
        gra.DrawArc(p, grpX(x) + grpX(xx - x) / 2, grpY(Y), grpX(xx - x) / 2, grpY(yy - Y), 270, 90)
    End Sub

    ''' <summary>
    ''' Maps drawing units to pixels; with ScaleX and ScaleY at 1, as IniPnlStep sets them,
    ''' coordinates pass through unchanged.
    ''' </summary>
    Private Function grpX(ByVal x As Double) As Single
        Return ScaleX * CSng(x)
    End Function

    Private Function grpY(ByVal y As Double) As Single
        Return ScaleY * CSng(y)
    End Function

    ''' <summary>
    ''' Online, it first refreshes the current value from the drive; offline, it stores oV instead.
    ''' It then skips when V equals the stored value, falls outside min/max, or the parameter has
    ''' attribute 384 or 8. Otherwise V is stored and, online, sent and read back.
    ''' </summary>
    Private Sub CngPmtVal(ByVal IX As Integer, ByVal IY As Integer, ByRef V As Double, ByRef oV As Double)
        Dim iV As Integer
        If GLB_Port <> 0 Then
            If PMT_ChkAtr(IX, IY, 8) Then
                MSDA_cmd.MSDA_RecvOneSysPara(IX, IY)
            Else
                MSDA_cmd.MSDA_RecvOnePara(IX, IY)
            End If
        Else
            GLB_user_data(IX, IY) = oV
        End If

        If GLB_user_data(IX, IY) = V Then
            Exit Sub
        End If

        If (V < GLB_ParaMenu(IX, IY).min_data) Or (V > GLB_ParaMenu(IX, IY).max_data) Then
            Exit Sub
        End If

        '変更値確保
        iV = CInt(Math.Round(GLB_user_data(IX, IY)))

        If PMT_ChkAtr(IX, IY, 384) = True OrElse _
        PMT_ChkAtr(IX, IY, 8) = True Then
            Exit Sub
        End If
        ' The old value, kept in iV and rounded to an integer, is written back on both failure
        ' paths below.
        GLB_user_data(IX, IY) = V

        If GLB_Port <> 0 Then
            Dim ermsg As String
            Dim RetBoo As Boolean = True
            ermsg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting").ToString
            ' Each stage reports a localized message through working; RetBoo is True for the
            ' in-progress messages and False for the final change or failure message.
            working(ermsg, RetBoo)

            RetBoo = True
            ermsg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString
            If msd_cmd.MSD_check(RetBoo, ermsg) Then
                If MSDA_cmd.MSDA_SendOnePara(IX, IY) Then
                    ermsg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading").ToString
                    RetBoo = True
                    working(ermsg, RetBoo)

                    MSDA_cmd.MSDA_RecvOnePara(IX, IY)

                    ermsg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Change").ToString
                    RetBoo = False
                    working(ermsg, RetBoo)
                Else
                    '失敗したので値を元に戻す
                    GLB_user_data(IX, IY) = iV
                    ermsg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString
                    RetBoo = False
                    working(ermsg, RetBoo)
                End If
            Else
                '失敗したので値を元に戻す
                GLB_user_data(IX, IY) = iV
                ermsg = GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString

                RetBoo = False
                working(ermsg, RetBoo)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Collects each "ED" parameter with its default, then the two step INP parameters and, for
    ''' linear motors, five fixed group-9 entries. Online, these are read from the drive and marked
    ''' editable, and the old/default pairs go into m_InitParaValue.
    ''' </summary>
    Private Sub InitParameter()

        Dim idx, max As Integer

        Dim inipar As List(Of Para)
        inipar = New List(Of Para)
        Dim temp As Para
        temp = Nothing

        Dim defaultPara As List(Of Int32)
        defaultPara = New List(Of Int32)
        Dim initmp As inipara
        initmp = Nothing

        max = GLB_FitGain2ParameterCount - 1
        For idx = 0 To max
            With GLB_FitGain2Parameter(idx)
                ' Para is a structure, since members of temp are set after it is assigned Nothing,
                ' so each Add stores its own copy of temp.
                If .Kind = "ED" Then
                    temp.assortment = CStr(.assortment)
                    temp.no = CStr(.no)
                    inipar.Add(temp)
                    defaultPara.Add(.def)
                End If
            End With
        Next

        'MFKステップをいじる時
        With GLB_FitGain2Step1(FG.Step1.INP)
            temp.assortment = CStr(.assortment)
            temp.no = CStr(.no)
            inipar.Add(temp)
        End With

        'MFKステップをいじる時
        With GLB_FitGain2Step1(FG.Step1.INP_MFK)
            temp.assortment = CStr(.assortment)
            temp.no = CStr(.no)
            inipar.Add(temp)
        End With

        If GLB_FG2_MoterType = FG2_MoterType.Set_Linear Then

            temp.assortment = CStr(9)
            temp.no = CStr(m_FitGainExtractionDataDateCount)
            inipar.Add(temp)

            temp.assortment = CStr(9)
            temp.no = CStr(1)
            inipar.Add(temp)

            temp.assortment = CStr(9)
            temp.no = CStr(2)
            inipar.Add(temp)

            temp.assortment = CStr(9)
            temp.no = CStr(30)
            inipar.Add(temp)

            temp.assortment = CStr(9)
            temp.no = CStr(10)
            inipar.Add(temp)


        End If

        If fOnline Then
            MSDA_cmd.MSDA_RecvUserPara(inipar.ToArray, True)
            '編集対象パラメータとする
            PMT_SetUserUse(inipar.ToArray, True)
        End If

        m_InitParaValue = New List(Of inipara)

        ' Only the first defaultPara.Count entries, the "ED" ones, get an old/default pair.
        max = defaultPara.Count - 1
        For idx = 0 To max
            initmp.old = GLB_user_data(inipar(idx).assortment, inipar(idx).no)
            initmp.init = defaultPara(idx)
            m_InitParaValue.Add(initmp)
        Next

        'ソフトリミット用の最大/最小値設定
        txtGousei_Minimum = GLB_FitGain2Step1(FG.Step1.INP).min 'paraid.GLB_ST05_min_data
        ' The INP parameter's min and max become the soft limits.
        txtGousei_Maximum = GLB_FitGain2Step1(FG.Step1.INP).max 'paraid.GLB_ST05_max_data

        ' After the loop idx equals defaultPara.Count, which indexes the first appended entry, the
        ' INP parameter; e.g. with 5 "ED" entries, inipar(5) is INP.
        txtGousei_Value = GLB_user_data(inipar(idx).assortment, inipar(idx).no)

        Me.nudStep1_INP.Value = CDec(FGValue(FG.Step1.INP))

    End Sub

    ''' <summary>
    ''' Lists five group-16 system parameters (numbers 3, 11, 12, 13 and 14); only when online are
    ''' they read from the drive and marked editable.
    ''' </summary>
    Private Sub InitSysParameter()
        Dim inipar As List(Of Para)
        inipar = New List(Of Para)
        Dim temp As Para
        temp = Nothing
        'ロータリーエンコーダー分解能
        temp.assortment = CStr(16)
        temp.no = CStr(3)
        inipar.Add(temp)

        'FitGainデータ抽出用 START-1-10
        temp.assortment = CStr(16)
        temp.no = CStr(11)
        inipar.Add(temp)

        'Fit_Gain Real
        temp.assortment = CStr(16)
        temp.no = CStr(12)
        inipar.Add(temp)

        'EtherCATユーザー制限数
        temp.assortment = CStr(16)
        temp.no = CStr(13)
        inipar.Add(temp)

        'EtherCATユーザー制限数（劣化）
        temp.assortment = CStr(16)
        temp.no = CStr(14)
        inipar.Add(temp)

        If fOnline Then
            MSDA_cmd.MSDA_RecvSystemPara(inipar.ToArray, True)
            '編集対象パラメータとする
            PMT_SetUserUse(inipar.ToArray, True)
        End If

    End Sub

End Class
End Namespace
