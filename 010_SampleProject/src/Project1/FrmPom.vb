' Shows live servo monitor data on a timer: command and actual position, full-closed position,
' speed, torque, error, warnings, I/O ports and target or load values. FrmPom_Load rebuilds the
' tab strip and fills the captions, then Timer1_Tick reads the device in a fixed order of MSDA_
' calls. Any failed read shows a marker in LblWork and leaves the tick early. The selected tab
' decides which Frame4 panel is in front and which extra data the tick fetches. Warnings and I/O
' are drawn into off-screen bitmaps, which the *_Update methods copy to the screen after each
' redraw and again on every Paint.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility

Namespace Project1
Partial Friend Class FrmPom
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Off-screen bitmaps drawn by DispPort and DispAlart. Keeping the image here lets the Paint
    ''' handlers restore it after the control is covered or repainted.
    ''' </summary>
    Private Picture1Bitmap As Bitmap
    Private Picture2Bitmap As Bitmap
    Private PicAlartBitmap As Bitmap

    ''' <summary>
    ''' Indexes into LblTgtMsg of the captions for target position and target time. DispTarget
    ''' enables each caption together with its value label.
    ''' </summary>
    Private Const LBLTGT_POS As Short = 2
    Private Const LBLTGT_TIM As Short = 3

    ''' <summary>
    ''' Index into LblPom of the control-mode caption, whose visibility follows GLB_MonCtrlMode at
    ''' load.
    ''' </summary>
    Private Const LBLPOM_CTLMOD As Short = 1

    Private Sub FrmPom_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Short

        ' Cleared on each load, because Timer1_Tick stops polling for good while ErrorClose is
        ' True.
        ErrorClose = False
        Me.Icon = rm.GetObject("IcoPANATERM")
        tbExit.Image = ImageList1.Images(0)
        ScreenCap.Image = ImageList1.Images(1)

        If AutoScrolEnable(Me.Name, Me.GetType()) Then
            AutoScroll = True
        End If
        Timer1.Enabled = True
        ' The bitmaps take the control sizes at load time only, so later size changes of these
        ' controls are not followed.
        Picture1Bitmap = New Bitmap(Picture1.Width, Picture1.Height)
        Picture2Bitmap = New Bitmap(Picture2.Width, Picture2.Height)
        PicAlartBitmap = New Bitmap(PicAlart.Width, PicAlart.Height)
        '[XP]フレームの枠が消えないことへの対応
        For Each obj As Windows.Forms.Panel In Frame4
            obj.BackColor = System.Drawing.ColorTranslator.FromOle(&H8000000F) 'ボタンのフェース色
            obj.Left = 8
            obj.Top = 82
        Next obj
        Frame4(2).BringToFront()

        'ページが１頁ならタブを削除。以降todefaultタブとして頁１の表示
        For i = Tabstrip1.TabCount - 1 To 0 Step -1
            Tabstrip1.TabPages.RemoveAt(i)
        Next
        Dim TabPage As New TabPage
        Tabstrip1.TabPages.Add(TabPage)
        Tabstrip1.TabPages.Item(Tabstrip1.TabCount - 1).Text = rm.GetString("FrmPom_FrmPom_FrmPom_Load_Target").ToString
        Tabstrip1.TabPages.Item(Tabstrip1.TabCount - 1).Name = "Target"
        Tabstrip1.TabPages.Item(Tabstrip1.TabCount - 1).ToolTipText = rm.GetString("FrmPom_FrmPom_FrmPom_Load_DispTarget").ToString
        Dim TabPage1 As New TabPage
        Tabstrip1.TabPages.Add(TabPage1)
        Tabstrip1.TabPages.Item(Tabstrip1.TabCount - 1).Text = rm.GetString("FrmPom_FrmPom_FrmPom_Load_IO1").ToString
        Tabstrip1.TabPages.Item(Tabstrip1.TabCount - 1).Name = "PosIo1"
        Tabstrip1.TabPages.Item(Tabstrip1.TabCount - 1).ToolTipText = rm.GetString("FrmPom_FrmPom_FrmPom_Load_DispIO1").ToString
        Dim TabPage2 As New TabPage
        Tabstrip1.TabPages.Add(TabPage2)
        Tabstrip1.TabPages.Item(Tabstrip1.TabCount - 1).Text = rm.GetString("FrmPom_FrmPom_FrmPom_Load_IO2").ToString
        Tabstrip1.TabPages.Item(Tabstrip1.TabCount - 1).Name = "PosIo2"
        Tabstrip1.TabPages.Item(Tabstrip1.TabCount - 1).ToolTipText = rm.GetString("FrmPom_FrmPom_FrmPom_Load_DispIO2").ToString
        ' The Load tab exists only when GLB_MonPageLoad is set, so the "Load" branch of the tick
        ' can only run in that case.
        If GLB_MonPageLoad Then
            Dim TabPage3 As New TabPage
            Tabstrip1.TabPages.Add(TabPage3)
            Tabstrip1.TabPages.Item(Tabstrip1.TabCount - 1).Text = rm.GetString("FrmPom_FrmPom_FrmPom_Load_Load").ToString
            Tabstrip1.TabPages.Item(Tabstrip1.TabCount - 1).Name = "Load"
            Tabstrip1.TabPages.Item(Tabstrip1.TabCount - 1).ToolTipText = rm.GetString("FrmPom_FrmPom_FrmPom_Load_DispLoad").ToString
        End If

        Label7.Text = auto_msg(21)
        Label8(0).Text = auto_msg(22)
        'パルス数
        For i = 0 To 9
            LblTgtMsg(i).Text = GLB_LblTxt(0, i)
        Next
        For i = 0 To 9
            LblPom(i).Text = GLB_LblTxt(1, i)
        Next
        LblPom(LBLPOM_CTLMOD).Visible = GLB_MonCtrlMode

    End Sub

    Private Sub FrmPom_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        uty.UTY_Log("FrmPomUnload-S", 1)
        ' Stopping the timer and hiding the form makes any later tick leave at its Visible check.
        If Timer1.Enabled Then Timer1.Enabled = False
        Me.Visible = False
        uty.UTY_Log("FrmPomUnload-E", 1)
    End Sub

    Private Sub bye()
        ' The timer is stopped before Close so that no tick starts while the form is closing.
        Timer1.Enabled = False
        Me.Close()
    End Sub

    Private Sub LblTgtPos_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LblTgtPos.Click
        My.Computer.Clipboard.SetText(LblTgtPos.Text)
        If uty.UTY_IsLoad("FrmPop") Then FrmPop.Activate()
    End Sub

    Private Sub TBar_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbExit.Click, ScreenCap.Click

        ' Both toolbar buttons share this handler and are told apart by the late-bound Name of the
        ' sender.
        Select Case sender.Name
            Case "tbExit"
                bye()
            Case "ScreenCap"
                GetScreen(Me.Size, Me.Location.Y, Me.Location.X, Me.WindowState)
        End Select

    End Sub

    Private Sub Tabstrip1_Selected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles Tabstrip1.Selected

    End Sub

    Private Sub Tabstrip1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tabstrip1.SelectedIndexChanged

        ' SelectedTab can be Nothing while the tabs are being removed and re-added. Both I/O tabs
        ' share Frame4(0), and DispPort chooses the bit range from the tab name.
        If Tabstrip1.SelectedTab Is Nothing Then Exit Sub

        Select Case Tabstrip1.SelectedTab.Name
            Case "PosIo1"
                Frame4(0).BringToFront()
            Case "PosIo2"
                Frame4(0).BringToFront()
            Case "Load"
                Frame4(1).BringToFront()
            Case "Target"
                Frame4(2).BringToFront()
        End Select

    End Sub

    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick

        Dim Pos As Integer
        Dim ActPos As Integer
        Dim t As Double 'イベントの頻度をあげるため誤差エラーを取得
        Dim inp As Integer '1999.5.20 INからに変更 IOMONのみDO
        Dim out As Integer
        Dim spd As Double
        Dim trq As Double
        Dim iErr As Short '1999.5.20 ERRORからに変更
        Dim t3 As Short 'イベントの頻度をあげるためフルクローズを取得
        Dim spd2 As Integer 'フルクローズでのスピードを代入する
        Dim ioErr As Short
        Dim wrn As Short
        Dim PopMon As GlbPop.TypPopMon

        ' The timer is stopped before DoEvents so that a pending tick cannot re-enter this
        ' handler. It is turned back on only after the visible, closing and ErrorClose checks
        ' pass.
        Timer1.Enabled = False
        If Not Me.Visible Then Exit Sub
        System.Windows.Forms.Application.DoEvents()

        With Panaterm
            If .IsCloseGoing(Timer1) Then Exit Sub
        End With
        If ErrorClose Then Exit Sub
        Timer1.Enabled = True

        '通信中ならタイマーインターバルを延長して終わり
        If COM_IsLock() Then
            LblWork.Text = rm.GetString("FrmAlm_FrmAlm_Timer1_Tick_Kuromaru").ToString
            LblWork.Refresh()
            Timer1.Interval = 200
            Exit Sub
        End If

        ' A failed position read slows polling to 10 s. After one good read the interval goes back
        ' to 200 ms. PopMon is reused further down for the Target and I/O tabs.
        If MSDA_GetPosMon(PopMon) = 0 Then
            LblWork.Text = rm.GetString("FrmAlm_FrmAlm_Timer1_Tick_Kuromaru").ToString
            LblWork.Refresh()
            Timer1.Interval = 10000
            Exit Sub
        End If
        Timer1.Interval = 200

        LblCmdPos.Text = VB6.Format(PopMon.Pos, "0") & " " & rm.GetString("FrmPom_FrmPom_LblCmdPos_Unit").ToString
        If MSDA_GetActPos(ActPos) = 0 Then
            LblWork.Text = rm.GetString("FrmAlm_FrmAlm_Timer1_Tick_Kuromaru").ToString
            LblWork.Refresh()
            Timer1.Interval = 10000
            Exit Sub
        End If
        Timer1.Interval = 200
        LblActPos.Text = VB6.Format(ActPos, "0") & " " & rm.GetString("FrmPom_FrmPom_LblActPos_Unit").ToString

        ' The reads from here on leave the interval at the 200 ms set above when they fail, so a
        ' retry comes soon.
        If MSDA_IoMon(inp, out, ioErr, t3, wrn) = 0 Then
            LblWork.Text = rm.GetString("FrmAlm_FrmAlm_Timer1_Tick_Kuromaru").ToString
            LblWork.Refresh()
            Exit Sub
        End If
        DispAlart(wrn)

        If Not MSDA_fclose_mon(spd2, Pos) Then
            LblWork.Text = rm.GetString("FrmAlm_FrmAlm_Timer1_Tick_Kuromaru").ToString
            LblWork.Refresh()
            Exit Sub
        End If
        ' The full-closed labels are enabled on the first good full-closed read and then stay
        ' enabled.
        If LblPom(3).Enabled = False Then
            LblPom(3).Enabled = True
            LblFce.Enabled = True
        End If
        LblFce.Text = CStr(Pos) & " " & rm.GetString("FrmPom_FrmPom_LblFce_Unit").ToString

        If MSDA_ErrMon(iErr) = 0 Then
            LblWork.Text = rm.GetString("FrmAlm_FrmAlm_Timer1_Tick_Kuromaru").ToString
            LblWork.Refresh()
            Exit Sub
        End If
        DispError(iErr)

        If msdZ_cmd.MSDZ_MonSpd(spd, trq, t) = 0 Then
            LblWork.Text = rm.GetString("FrmAlm_FrmAlm_Timer1_Tick_Kuromaru").ToString
            LblWork.Refresh()
            Exit Sub
        End If
        speed.Text = CStr(spd) & " " & rm.GetString("FrmPom_FrmPom_speed_Unit").ToString
        LblTrq.Text = VB6.Format(trq, "0.0") & " " & rm.GetString("FrmPom_FrmPom_LblTrq_Unit").ToString
        LblErr.Text = VB6.Format(t, "0") & " " & rm.GetString("FrmPom_FrmPom_LblErr_Unit").ToString

        ' Only the data for the visible tab is fetched or drawn; the other tabs keep their last
        ' contents.
        Select Case Tabstrip1.SelectedTab.Name
            Case "Load"
                ' MSDA_etc_mon fills the GLB_ globals. The labels change only when it succeeds,
                ' otherwise the old values stay.
                If MSDA_etc_mon(GLB_CmdCnt, GLB_FBCnt, GLB_Load, GLB_Kaisei) Then
                    LblLoad.Text = VB6.Format(GLB_Load, "0.0") & " " & rm.GetString("FrmPom_FrmPom_LblLoad_Unit").ToString
                    LblKaisei.Text = VB6.Format(GLB_Kaisei, "0.0") & " " & rm.GetString("FrmPom_FrmPom_LblKaisei_Unit").ToString
                End If

            Case "PosIo1", "PosIo2"
                DispPort(PopMon.Inp, PopMon.Out)

            Case "Target"
                DispTarget(PopMon)

        End Select

        LblWork.Text = ""
        LblWork.Refresh()
        ' After a full pass the interval is scaled; for example, a factor of 3 gives 600 ms.
        ' Disabling and then enabling the timer restarts its countdown with the new interval.
        Timer1.Interval = 200 * TIM_GetJiKanZyouSu()
        Timer1.Enabled = False
        Timer1.Enabled = True
    End Sub

    Public Sub UpdAxis()

    End Sub

    '------------------------------------------------------------------------------
    'Function:戻り値 = ２進数（ペキジョウスウ）
    'Purpose:
    '------------------------------------------------------------------------------
    Public Function bit(ByRef B As Short) As Integer

        ' Returns 2 to the power B as an Integer; for example, B = 4 gives 16. B = 31 is handled
        ' apart because 2^31 does not fit in an Integer. Integer.MinValue has only bit 31 set, so
        ' masks built with it still test that bit.
        Select Case B
            Case 31 'XP .Net -0にならない
                bit = Integer.MinValue '-2147483648
            Case Else
                bit = Math.Pow(2, B)
        End Select

    End Function

    '------------------------------------------------------------------------------
    'Function name:DispAlart
    'Purpose:警報表示
    '------------------------------------------------------------------------------
    Private Sub DispAlart(ByRef Alart As Short)

        Dim s As Short
        Dim bp As Short
        Dim g As Drawing.Graphics
        Dim MySmallFont As System.Drawing.Font

        ' The font is created on every call and disposed at the end, as is the Graphics on the
        ' bitmap.
        g = Drawing.Graphics.FromImage(PicAlartBitmap)
        MySmallFont = New System.Drawing.Font(CStr(rm.GetObject("SmallFont").name), CSng(rm.GetObject("SmallFont").size), FontStyle.Regular)

        bp = 0
        ' Clearing with the form's BackColor removes the previous warnings before the current ones
        ' are drawn.
        g.Clear(BackColor)
        ' Each of the low 16 warning bits that is set draws its name from GLB_BitName row 10 at y
        ' = 7 + s*19; for example, bit 2 draws at y = 45. A nonzero And result counts as True.
        For s = 0 To 15
            If (Alart And bit(s)) Then
                'XP対応
                Call g.DrawString(GLB_BitName(10, s), MySmallFont, System.Drawing.Brushes.Black, CSng(12), CSng(7 + s * 19))
                bp += 1
            End If
        Next s

        'XP対応
        g.Dispose()
        ' Copies the bitmap to the screen at once instead of waiting for the next Paint.
        PicAlart_Update()
        MySmallFont.Dispose()

    End Sub

    '----------------------------------------------------------------------------
    'Function name:DispPort
    'Purpose:I/O表示
    '----------------------------------------------------------------------------
    Private Sub DispPort(ByRef PosInData As Integer, ByRef PosOutData As Integer)
        Dim s As Short
        Dim base As Short
        Dim pic1 As Drawing.Graphics
        Dim pic2 As Drawing.Graphics
        Dim MySmallFont As System.Drawing.Font

        pic1 = Drawing.Graphics.FromImage(Picture1Bitmap)
        pic2 = Drawing.Graphics.FromImage(Picture2Bitmap)
        '----------------------------------------------------------------------------
        'XP対応
        MySmallFont = New System.Drawing.Font(CStr(rm.GetObject("SmallFont").name), CSng(rm.GetObject("SmallFont").size), FontStyle.Regular)

        ' PosIo1 shows bits 0 to 15 and PosIo2 shows bits 16 to 31. So on PosIo2, row 3 tests bit
        ' 19 (524288), and row 15 reaches the Integer.MinValue case of bit.
        Select Case Tabstrip1.SelectedTab.Name
            Case "PosIo1"
                base = 0
            Case "PosIo2"
                base = 16
        End Select
        '----------------------------------------------------------------------------
        pic1.Clear(BackColor)
        pic2.Clear(BackColor)
        For s = 0 To 15
            ' A set bit draws the high-state name and a clear bit the low-state name, at y = 6 +
            ' s*18. Input goes to Picture1 and output to Picture2.
            If PosInData And bit(base + s) Then
                pic1.DrawString(GLB_PosInNameH(base + s), MySmallFont, System.Drawing.Brushes.Black, CSng(12), CSng(6 + s * 18))
            Else
                pic1.DrawString(GLB_PosInNameL(base + s), MySmallFont, System.Drawing.Brushes.Black, CSng(12), CSng(6 + s * 18))
            End If
            If PosOutData And bit(base + s) Then
                pic2.DrawString(GLB_PosOutNameH(base + s), MySmallFont, System.Drawing.Brushes.Black, CSng(12), CSng(6 + s * 18))
            Else
                pic2.DrawString(GLB_PosOutNameL(base + s), MySmallFont, System.Drawing.Brushes.Black, CSng(12), CSng(6 + s * 18))
            End If
        Next s

        'XP対応
        pic1.Dispose()
        pic2.Dispose()
        Picture1_Update()
        Picture2_Update()
        MySmallFont.Dispose()

    End Sub
    '-----------------------------------------------------------------------------
    'Function name:DispTarget
    'Purpose:フィールド関係の表示
    '-----------------------------------------------------------------------------
    Private Sub DispTarget(ByRef PopMon As GlbPop.TypPopMon)

        Dim boPos As Boolean

        LblTgtStp.Text = VB6.Format(PopMon.CurNo0, "0")
        LblTgtMod.Text = GlbPop.POP_Name(POPCMB_MOD, PopMon.CurCmdMod)
        ' Command mode 3 counts as time mode: CurStp goes to the time label and the position label
        ' is blanked. Any other mode puts CurStp in the position label instead. Enabled is only
        ' written when it differs from the target state.
        boPos = PopMon.CurCmdMod = 3
        If boPos Then
            If LblTgtTim.Enabled = False Then
                LblTgtTim.Enabled = True
                LblTgtMsg(LBLTGT_TIM).Enabled = True
            End If
            If LblTgtPos.Enabled = True Then
                LblTgtPos.Enabled = False
                LblTgtMsg(LBLTGT_POS).Enabled = False
            End If
            LblTgtPos.Text = ""
            LblTgtTim.Text = VB6.Format(PopMon.CurStp, "0")
        Else
            If LblTgtPos.Enabled = False Then
                LblTgtPos.Enabled = True
                LblTgtMsg(LBLTGT_POS).Enabled = True
            End If
            If LblTgtTim.Enabled = True Then
                LblTgtTim.Enabled = False
                LblTgtMsg(LBLTGT_TIM).Enabled = False    ' LblTgtPosとLblTgtTimでは小筺体のREMの色の設定が違う
            End If
            LblTgtPos.Text = VB6.Format(PopMon.CurStp, "0")
            LblTgtTim.Text = ""
        End If

        ' Called with the same states as the If block above. The parentheses around the first two
        ' arguments pass a copy of the property value.
        uty.UTY_SetIfNotSame((LblTgtPos.Enabled), Not boPos)
        uty.UTY_SetIfNotSame((LblTgtTim.Enabled), boPos)
        uty.UTY_SetIfNotSame(LblTgtMsg(LBLTGT_POS).Enabled, Not boPos)
        uty.UTY_SetIfNotSame(LblTgtMsg(LBLTGT_TIM).Enabled, boPos)

        LblTgtVel.Text = CStr(PopMon.Vel)
        LblTgtAcc.Text = CStr(PopMon.Acc)
        LblTgtDec.Text = CStr(PopMon.Dec)
        LblTgtAcS.Text = CStr(PopMon.AcS)
        LblTgtDeS.Text = CStr(PopMon.DeS)
        ' The numeric settings are shown as they are, and the POP_Name lookups turn the current
        ' selection indexes into display names.
        LblTgtVelNam.Text = GlbPop.POP_Name(POPCMB_VEL, PopMon.CurVelVel)
        LblTgtAccNam.Text = GlbPop.POP_Name(POPCMB_ACC, PopMon.CurVelAcc)
        LblTgtDecNam.Text = GlbPop.POP_Name(POPCMB_DEC, PopMon.CurVelDec)
        LblTgtAcSNam.Text = GlbPop.POP_Name(POPCMB_ACS, PopMon.CurVelAcc)
        LblTgtDeSNam.Text = GlbPop.POP_Name(POPCMB_DES, PopMon.CurVelDec)
        LblTgtBlk.Text = GlbPop.POP_Name(POPCMB_BLK, PopMon.CurCmdBlk)

    End Sub
    '------------------------------------------------------------------------------
    'Function name:DispError()
    'Purpose:故障表示関数
    '------------------------------------------------------------------------------
    Private Sub DispError(ByRef er As Short)
        Dim i As Short

        ' A nonzero er first shows the "undefined" text. The first entry of
        ' GLB_ErrorExplanationMain whose No matches replaces it with that entry's name. Str puts a
        ' leading space before a positive number.
        LblAlmMsgNow.Text = ""
        If er Then
            LblAlmMsgNow.Text = Str(er) & " " & rm.GetString("FrmAlm_FrmAlm_PicAlmMsgNow_Undefined").ToString
            For i = 0 To GLB_ErrorExplanationMain.Length - 1
                If GLB_ErrorExplanationMain(i).No = er Then
                    LblAlmMsgNow.Text = Str(er) & " " & GLB_ErrorExplanationMain(i).Name
                    Exit For
                End If
            Next i
            ' FromArgb with &HFFC00000 gives opaque dark red for an active error. Zero shows the
            ' normal-action text in a system colour.
            LblAlmMsgNow.ForeColor = Color.FromArgb(&HFFC00000)
        Else
            LblAlmMsgNow.Text = rm.GetString("FrmAlm_FrmAlm_PicAlmMsgNow_NormalAction").ToString
            LblAlmMsgNow.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        End If

    End Sub

    'XP対応
    Private Sub PicAlart_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicAlart.Paint
        PicAlart_Update()
    End Sub

    ''' <summary>
    ''' Draws only while the form is visible. The Nothing check covers a Paint that fires before
    ''' Load has created the bitmap.
    ''' </summary>
    Private Sub PicAlart_Update()
        If Me.Visible Then
            Dim g As System.Drawing.Graphics = PicAlart.CreateGraphics()
            If Not PicAlartBitmap Is Nothing Then
                g.DrawImage(PicAlartBitmap, 0, 0, PicAlartBitmap.Width, PicAlartBitmap.Height)
            End If
            g.Dispose()
        End If
    End Sub
    'XP対応
    Private Sub Picture1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Picture1.Paint
        Picture1_Update()
    End Sub

    Private Sub Picture1_Update()
        If Me.Visible Then
            Dim g As System.Drawing.Graphics = Picture1.CreateGraphics()
            If Not Picture1Bitmap Is Nothing Then
                g.DrawImage(Picture1Bitmap, 0, 0, Picture1Bitmap.Width, Picture1Bitmap.Height)
            End If
            g.Dispose()
        End If
    End Sub
    'XP対応
    Private Sub Picture2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Picture2.Paint
        Picture2_Update()
    End Sub

    Private Sub Picture2_Update()
        If Me.Visible Then
            Dim g As System.Drawing.Graphics = Picture2.CreateGraphics()
            If Not Picture2Bitmap Is Nothing Then
                g.DrawImage(Picture2Bitmap, 0, 0, Picture2Bitmap.Width, Picture2Bitmap.Height)
            End If
            g.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' ツールチップ制御
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>無効化している時には表示しない</remarks>
    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        ' Hides the tooltip when the associated window is disabled, read late-bound through
        ' enabled. Any exception is ignored, and the tooltip then shows.
        Try
            Dim w As Object = e.AssociatedWindow
            If w.enabled = False Then e.Cancel = True
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ConnectError()
        ' Public path to stop polling and close the form, doing the same as bye.
        Timer1.Enabled = False
        Me.Close()
    End Sub
End Class
End Namespace
