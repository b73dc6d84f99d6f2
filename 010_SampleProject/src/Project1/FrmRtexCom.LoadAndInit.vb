' Loads, initialises and closes the monitor form. Load disables the parent's toolbar, assigns the
' toolbar images and hooks up the help file if it exists. It then sets the online state from PTM
' and runs InitParaStruct, InitFormat and InitControl in that order, leaves every timer off and
' re-enables the parent's toolbar. InitParaStruct fills the shared GLB_RTEX_Para array, and
' InitFormat prepares grid cell styles and the rate identifiers. On closing, measurement stops and
' the timers are disabled; after closing, parameters may be written through FrmEEP.
Imports System.IO

Namespace Project1
Partial Friend Class FrmRtexCom
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set True at the very end of Load and back to False in FormClosed.
    ''' </summary>
    Private LoadFlg As Boolean = False

    Private FrmName As String = ""

    ''' <summary>
    ''' Starts at -1, which is not a valid row index.
    ''' </summary>
    Private dgvSelRow As Integer = -1



    Private pEditDisable As String = ""
    Private pEditEnable As String = ""

    ''' <summary>
    ''' Used as the polling timer interval when the form loads.
    ''' </summary>
    Private PVT_CyclelStart As Integer = mCycle_Time_500
    Private PVT_CyclelCom As Integer = mCycle_Time_1000

    Private MeasureMode As MeasurModeSeq = MeasurModeSeq.Finish
    Private CycleFormat As String = ""

    Private DetecComtErr As ComErrType = ComErrType.NotSet

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        MdiParent = Panaterm
        ' The form is made an MDI child before the parent is shown.
        Panaterm.Show()

    End Sub

#Region "フォーム制御"
    Private Sub FrmRtexCom_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            Dim eepForm As New FrmEEP

            ' The parameter array is passed to FrmEEP only when GLB_ParaSync is set, but the
            ' FrmEEP instance is created and disposed either way.
            If GLB_ParaSync = True Then
                eepForm.Exec_Indv("/暗黙的に書込", GLB_RTEX_Para)
            End If
            eepForm.Dispose()
            LoadFlg = False

            ' Load resets this flag to False, so this branch runs only if it was set True while
            ' the form was open; the form then hides and calls the parent's display handler as
            ' though ToolStripButton1 were clicked.
            If GLB_RtexComFlg = True Then
                Me.Visible = False
                Panaterm.MnuHyouji_Click(Panaterm.ToolStripButton1, Nothing)
            End If

        Catch ex As Exception
            ' The UI culture is set to the shared culture before the error text is shown.
            System.Threading.Thread.CurrentThread.CurrentUICulture = culture
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub FrmRtexCom_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Measurement is stopped first, then each timer is disabled, so no tick handler runs while
        ' the form closes.
        Me.StopMeasure()

        Me.TimPolling.Enabled = False
        Me.TimReDraw.Enabled = False
        Me.TimMsg.Enabled = False
        Me.TimShowInit.Enabled = False
        Me.TimShowDataSource.Enabled = False
        Me.TimShowNotSend.Enabled = False
        Me.TimReDisp.Enabled = False
        Me.TimScrCap.Enabled = False
    End Sub

    Private Sub FrmRtexCom_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        Dim strHelpPath As String

        ' The parent's toolbar stays disabled until the last line of Load.
        Panaterm.ToolStrip1.Enabled = False
        Me.StartPosition = FormStartPosition.Manual
        Me.Location = New Point(0, 0)
        Me.Icon = CType(rm.GetObject("IcoPANATERM"), Icon)
        ' StopFlg stays True during setup and is cleared only after the timers have been
        ' configured.
        StopFlg = True

        Write.Image = ImageList1.Images(0)
        Recv.Image = ImageList1.Images(2)
        Send.Image = ImageList1.Images(3)
        tbExit.Image = ImageList1.Images(4)
        EEP.Image = ImageList1.Images(5)
        Mesure.Image = ImageList1.Images(6)
        Off.Image = ImageList1.Images(7)
        ScreenCap.Image = ImageList1.Images(8)


        ' The help file name starts with a language prefix from resources; if that file is
        ' missing, F1 help is turned off for this form.
        strHelpPath = uty.UTY_AppFullPath("help\" & rm.GetString("defFileLanguage").ToString & "RTEXMonitor.pdf")
        If File.Exists(strHelpPath) Then
            HelpProvider1.HelpNamespace = strHelpPath
            HelpProvider1.SetShowHelp(Me, True)
        Else
            HelpProvider1.HelpNamespace = ""
            HelpProvider1.SetShowHelp(Me, False)
        End If

        LimitSettings = New List(Of String)
        FrmName = Me.Text

        GLB_RtexComFlg = False

        ' A PTM value of zero means offline; any other value means online.
        If PTM = 0 Then
            fOnline = False
        Else
            fOnline = True
        End If

        Call InitParaStruct()
        Call InitFormat()
        Call InitControl()

        TimPolling.Enabled = False
        ' The polling interval is set now, but the polling timer stays off here.
        TimPolling.Interval = PVT_CyclelStart

        TimReDraw.Enabled = False
        TimMsg.Enabled = False
        TimShowInit.Enabled = False
        TimShowDataSource.Enabled = False
        TimShowNotSend.Enabled = False
        TimReDisp.Enabled = False
        TimScrCap.Enabled = False

        StopFlg = False
        LoadFlg = True

        ' Called only after LoadFlg is True and StopFlg is False.
        ActiVateTimShowDataSource()
        Panaterm.ToolStrip1.Enabled = True

    End Sub
#End Region


#Region " ｺﾝﾄﾛｰﾙ初期ｾｯﾄ関係 "

    ''' <summary>
    ''' Builds GLB_RTEX_Para from the rate and setting tables; the item counts are last indices,
    ''' since the loops include them, and GLB_RTEX_ParaCount always holds the last index of the
    ''' array.
    ''' </summary>
    Private Sub InitParaStruct()
        Dim i As Integer

        Dim plstPara As List(Of Para)
        Dim plstel As Para

        GLB_RTEX_ParaCount = -1
        ReDim GLB_RTEX_Para(0)

        'レートのリストアップ
        For i = 0 To GLB_RtexRateItemCount
            With GLB_RtexRateItem(i)

                'テーブル表示はノーマル表示のみ
                If PMT_ChkAtr(.Assort, .No, 384) = False Then

                    GLB_RTEX_ParaCount += 1
                    ReDim Preserve GLB_RTEX_Para(GLB_RTEX_ParaCount)
                    GLB_RTEX_Para(GLB_RTEX_ParaCount).assortment = .Assort
                    GLB_RTEX_Para(GLB_RTEX_ParaCount).no = .No

                End If
            End With
        Next

        '設定項目のリストアップ
        For i = 0 To GLB_RtexSettingItemCount
            With GLB_RtexSettingItem(i)

                ' Setting entries with a zero or negative assortment or number are skipped.
                If .Assort > 0 And .No > 0 Then

                    'テーブル表示はノーマル表示のみ
                    If PMT_ChkAtr(.Assort, .No, 384) = False Then

                        GLB_RTEX_ParaCount += 1
                        ReDim Preserve GLB_RTEX_Para(GLB_RTEX_ParaCount)
                        GLB_RTEX_Para(GLB_RTEX_ParaCount).assortment = .Assort
                        GLB_RTEX_Para(GLB_RTEX_ParaCount).no = .No

                    End If

                End If
            End With
        Next

        '重複有
        plstPara = New List(Of Para)

        ' Contains uses Para's equality, so the first occurrence is kept in order; for example,
        ' rate (1,2) and settings (1,2),(3,4) give (1,2),(3,4) and a count of 1.
        For Each plstel In GLB_RTEX_Para
            If plstPara.Contains(plstel) Then
            Else
                plstPara.Add(plstel)
            End If
        Next

        GLB_RTEX_Para = plstPara.ToArray()
        GLB_RTEX_ParaCount = GLB_RTEX_Para.Length - 1

    End Sub

    Private Sub InitControl()

        InitControl_Setting()

        ' These menus are always removed, whatever the cycle check returns.
        MnuYomiDashiOya.Dispose()
        MnuPrmYomiDashi.Dispose()
        MnuHenSyu.Dispose()
        MnuHenSyuComment.Dispose()
        MnuPrmKiTeiChi.Dispose()

        ' MergeIndex values are renumbered so the remaining menus stay contiguous when the cycle
        ' menu is disposed.
        If ChkDisptpCycle() Then
            InitControl_Cycle()
            MnuHoZonOya.MergeIndex = 0
            MnuTenSou.MergeIndex = 1
            MnuSokuTei.MergeIndex = 2
            MenuScreen.MergeIndex = 3
        Else
            MnuSokuTei.Dispose()
            MnuHoZonOya.MergeIndex = 0
            MnuTenSou.MergeIndex = 1
            MenuScreen.MergeIndex = 2
            Mesure.Visible = False
            Off.Visible = False
            TabRTEX.TabPages.Remove(tpCycle)
        End If

        '203 
        With tpSetting
            ToolbarEnableFunction(.Name)

        End With

    End Sub

    Private Sub InitFormat()

        '1セル
        ValStyle_Init = New DataGridViewCellStyle()
        ValStyle_Init.ForeColor = Color.Black
        ValStyle_Init.BackColor = Color.Yellow
        ' The row style copies the value style before selection colours are set, so it keeps the
        ' default selection colours.
        RowStyle_Init = New DataGridViewCellStyle(ValStyle_Init)
        ValStyle_Init.SelectionForeColor = Color.Black
        ValStyle_Init.SelectionBackColor = Color.Yellow

        '2セル
        ValStyle_Normal = New DataGridViewCellStyle()
        ValStyle_Normal.ForeColor = Color.Black
        ValStyle_Normal.BackColor = Color.White
        RowStyle_Normal = New DataGridViewCellStyle(ValStyle_Normal)
        ValStyle_Normal.SelectionForeColor = Color.Black
        ValStyle_Normal.SelectionBackColor = Color.White

        '3セル
        ValStyle_Button = New DataGridViewCellStyle()
        ValStyle_Button.ForeColor = SystemColors.ControlText
        ValStyle_Button.BackColor = SystemColors.ButtonFace
        ValStyle_Button.SelectionForeColor = SystemColors.ControlText
        ValStyle_Button.SelectionBackColor = SystemColors.ButtonFace

        'タイトル行
        RowStyle_Title = New DataGridViewCellStyle()
        RowStyle_Title.SelectionBackColor = Color.LightGray  '選択項目の背景色
        RowStyle_Title.SelectionForeColor = Color.Black  '選択項目の文字色
        RowStyle_Title.BackColor = Color.LightGray
        RowStyle_Title.ForeColor = Color.Black

        ' Localised texts for the disabled and enabled edit states.
        pEditDisable = rm.GetString("FrmRtexCom_FrmRtexCom_dgvSetting_EnableValue_NG")
        pEditEnable = rm.GetString("FrmRtexCom_FrmRtexCom_dgvSetting_EnableValue_OK")

        ' Caches the assortment and number of the Def, Rate and Ext rate entries.
        pAssortDef = GLB_RtexRateItem(CycleRate.Def).Assort
        pNoDef = GLB_RtexRateItem(CycleRate.Def).No

        pAssortRate = GLB_RtexRateItem(CycleRate.Rate).Assort
        pNoRate = GLB_RtexRateItem(CycleRate.Rate).No

        pAssortExt = GLB_RtexRateItem(CycleRate.Ext).Assort
        pNoExt = GLB_RtexRateItem(CycleRate.Ext).No

    End Sub

#End Region


End Class
End Namespace
