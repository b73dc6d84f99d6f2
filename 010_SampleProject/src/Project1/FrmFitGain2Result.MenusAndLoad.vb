' Runs the fit-gain result form's menus, toolbar, file drop and start-up. On load it locks the
' main tool strip and sets the toolbar icons, help file and online-only buttons. It then builds
' the control arrays and cell styles in InitControl, sets up the recommend panel and fills the
' steps through LoadDataReflect. Files are read either from the menu or by dropping a .fit5 file,
' and both paths go through CsvFil.LoadFunction_Sub and then LoadDataReflect. Toolbar buttons are
' matched by control name and sent to the same handlers the menus use, and screen capture is
' deferred to a timer tick.
Option Strict Off
Option Explicit On

Imports System.ComponentModel

Imports Gantry
Imports MotorAutoSetup


Namespace Project1
Partial Public Class FrmFitGain2Result
    Inherits System.Windows.Forms.Form

    Public WithEvents MnuFitGainSouShin As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents lbl_Over As System.Windows.Forms.Label
    Private WithEvents cobManual_Ext As System.Windows.Forms.ComboBox
    Private WithEvents dgvManual_Legend As System.Windows.Forms.DataGridView
    Private WithEvents dgvManual As System.Windows.Forms.DataGridView
    Private WithEvents cobManual_Index As System.Windows.Forms.ComboBox
    Private WithEvents lblManual As System.Windows.Forms.Label
    Public WithEvents ImageList1 As System.Windows.Forms.ImageList
    Private WithEvents TimReDisp As System.Windows.Forms.Timer

    ''' <summary>
    ''' DataGridViewのグリッド毎の色を設定
    ''' </summary>
    Private Sub InitControl()

        '実行条件リスト指定
        pnl_Index = {pnlIndex1, pnlIndex2, pnlIndex3, pnlIndex4}
        ' Each array holds the four matching controls in order 1 to 4, so one index picks the same
        ' condition row's panel, combo boxes and limit value from every array.
        cob_Index = {cobIndex1, cobIndex2, cobIndex3, cobIndex4}
        cob_Ext = {cobExt1, cobExt2, cobExt3, cobExt4}
        cob_Sort = {cobSort1, cobSort2, cobSort3, cobSort4}
        nud_LimVal = {nudLimVal1, nudLimVal2, nudLimVal3, nudLimVal4}
        cob_LimCond = {cobLimCond1, cobLimCond2, cobLimCond3, cobLimCond4}

        'm_RowStyles指定
        m_RowStyles = New List(Of DataGridViewCellStyle)

        ' These are pale ARGB tints. They are added to m_RowStyles in the order magenta, yellow,
        ' green, cyan, so indexes 0 to 3 map to those colours.
        Dim magenta = Color.FromArgb(255, 204, 255)
        Dim yellow = Color.FromArgb(255, 255, 204)
        Dim green = Color.FromArgb(204, 255, 204)
        Dim cyan = Color.FromArgb(204, 255, 255)

        Dim CStyle1 As DataGridViewCellStyle
        CStyle1 = New DataGridViewCellStyle
        CStyle1.BackColor = magenta
        CStyle1.ForeColor = m_TextDataColor
        ' Selection colours equal the normal colours, so a selected cell looks the same as an
        ' unselected one.
        CStyle1.SelectionBackColor = magenta
        CStyle1.SelectionForeColor = m_TextDataColor

        Dim CStyle2 As DataGridViewCellStyle
        CStyle2 = New DataGridViewCellStyle
        CStyle2.BackColor = yellow
        CStyle2.ForeColor = m_TextDataColor
        CStyle2.SelectionBackColor = yellow
        CStyle2.SelectionForeColor = m_TextDataColor

        Dim CStyle3 As DataGridViewCellStyle
        CStyle3 = New DataGridViewCellStyle
        CStyle3.BackColor = green
        CStyle3.ForeColor = m_TextDataColor
        CStyle3.SelectionBackColor = green
        CStyle3.SelectionForeColor = m_TextDataColor

        Dim CStyle4 As DataGridViewCellStyle
        CStyle4 = New DataGridViewCellStyle
        CStyle4.BackColor = cyan
        CStyle4.ForeColor = m_TextDataColor
        CStyle4.SelectionBackColor = cyan
        CStyle4.SelectionForeColor = m_TextDataColor

        m_RowStyles.Add(CStyle1)
        m_RowStyles.Add(CStyle2)
        m_RowStyles.Add(CStyle3)
        m_RowStyles.Add(CStyle4)

        '物理量除外の色設定
        Dim Color_INP As Color = Color.Yellow
        ' These strong colours back the Inp, Vib and Down styles. Those three styles set no Font,
        ' so their cells keep the font they would otherwise inherit.
        Dim Color_Vib As Color = Color.Cyan
        Dim Color_Down As Color = Color.Red

        'Def
        m_DefStyle = New DataGridViewCellStyle
        ' Only the Def and Ok styles take the form's Font explicitly.
        m_DefStyle.Font = Font
        m_DefStyle.BackColor = m_BackColor
        m_DefStyle.ForeColor = m_ForeColor
        m_DefStyle.SelectionBackColor = m_BackColor
        m_DefStyle.SelectionForeColor = m_ForeColor

        'Ok
        m_OkStyle = New DataGridViewCellStyle
        m_OkStyle.Font = Font
        m_OkStyle.BackColor = m_TextBackColor
        m_OkStyle.ForeColor = m_TextDataColor
        m_OkStyle.SelectionBackColor = m_TextBackColor
        m_OkStyle.SelectionForeColor = m_TextDataColor

        'Inp
        m_InpStyle = New DataGridViewCellStyle
        m_InpStyle.BackColor = Color_INP
        m_InpStyle.ForeColor = m_TextDataColor
        m_InpStyle.SelectionBackColor = Color_INP
        m_InpStyle.SelectionForeColor = m_TextDataColor

        'Vib
        m_VibStyle = New DataGridViewCellStyle
        m_VibStyle.BackColor = Color_Vib
        m_VibStyle.ForeColor = m_TextDataColor
        m_VibStyle.SelectionBackColor = Color_Vib
        m_VibStyle.SelectionForeColor = m_TextDataColor

        'Down
        m_DownStyle = New DataGridViewCellStyle
        m_DownStyle.BackColor = Color_Down
        m_DownStyle.ForeColor = m_TextDataColor
        m_DownStyle.SelectionBackColor = Color_Down
        m_DownStyle.SelectionForeColor = m_TextDataColor

    End Sub


    '---- メイン ----

#Region "メイン"

    ''' <summary>第１ステップ用FitGain値</summary>
    Default Friend ReadOnly Property FGValue(ByVal kind As FG.Step1) As Integer
        Get
            Try
                ' The value is looked up in GLB_user_data through the assortment/number pair
                ' stored for this step kind. Any failure, such as a bad index or a non-numeric
                ' value, returns -1 instead of raising.
                Return CInt(GLB_user_data(GLB_FitGain2Step1(kind).assortment, GLB_FitGain2Step1(kind).no))
            Catch ex As Exception
                Return -1
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Wave表示の倍率
    ''' </summary>
    Private Function GetScale(ByVal assort As Integer, ByVal no As Integer) As Double

        With GLB_ParaMenu(assort, no)
            ' IncreaseValue is converted with CDbl when it contains the decimal separator or is
            ' numeric, and anything else gives 1. For example, "0.1" gives 0.1 and "abc" gives 1.
            If InStr(.IncreaseValue, GLB15.DecimalSeparator) > 0 Then   '小数点が有れば通す
                GetScale = CDbl(.IncreaseValue)
            ElseIf IsNumeric(.IncreaseValue) Then
                GetScale = CDbl(.IncreaseValue)
            Else
                GetScale = 1
            End If
        End With

    End Function

#End Region

    ' --- ツールスリップのクリック ---
#Region "ツールスリップのクリック"
    ''' <summary>
    ''' A single handler serves five buttons and branches on sender.Name, so renaming one of these
    ''' controls makes its button do nothing. TBar.Refresh repaints the toolbar before a possibly
    ''' long handler runs.
    ''' </summary>
    Private Sub TBar_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EEP.Click, tbExit.Click, Read.Click, Send.Click, ScreenCap.Click
        TBar.Refresh()
        Select Case sender.Name
            Case "Read"
                ' The menu item is passed as the sender, so the menu handler runs exactly as if
                ' the menu had been clicked.
                MnuYomiDashi_Click(MnuYomiDashi, New System.EventArgs())
            Case "Send"
                MnuFitGainSouShin_Click(MnuFitGainSouShin, New System.EventArgs())
            Case "EEP"
                MnuEepromKakiKomi_Click(MnuEepromKakiKomi, New System.EventArgs())
            Case "tbExit"
                Me.Close()
            Case "ScreenCap"
                ' Capture is not taken here. It waits for the timer tick, after the click has
                ' returned and the screen has repainted.
                TimScrCap.Enabled = True
        End Select
    End Sub
#End Region
    ' --- ツールスリップのクリック ---

#Region "画面キャプチャ"
    Private Sub TimScrCap_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimScrCap.Tick
        ' The timer is switched off first, so each enable produces one capture.
        TimScrCap.Enabled = False
        Call GetScreen(Size, Location.Y, Location.X, WindowState)
    End Sub
#End Region

#Region "メニューFilの点滅"
    Private Sub MnuFil_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFil.DropDownOpening
        ' Enabling of the File menu's items is handed to Panaterm each time the menu opens.
        Panaterm.MnuFilEnable(Me)
    End Sub
#End Region

    '---- 読込 ----
#Region "ファイル読込み"
    Private Sub MnuYomiDashi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuYomiDashi.Click
        ' A Static flag blocks re-entry while a load is running. Finally clears it even after the
        ' early Return or an exception.
        Static SFlg As Boolean = False
        If SFlg Then Return
        Try
            SFlg = True
            ' An empty path is passed, and if LoadFunction_Sub returns False nothing is reflected.
            If Not CsvFil.LoadFunction_Sub("") Then
                Return
            End If

            Call LoadDataReflect()
        Finally
            SFlg = False
        End Try
    End Sub
#End Region


    '---- 送信 ----
#Region "データ送信"
    Private Sub MnuFitGainSouShin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuFitGainSouShin.Click
        Static SFlg As Boolean = False
        If SFlg = True Then Return
        Try
            SFlg = True
            '強制送信時の処理(選択されている行を取得して書き込み)
            If tabRecommend.SelectedIndex = 1 Then
                ' When tab 1 is selected, every dgvCSelect box is cleared and then only the row at
                ' GLB_FitGain2Step5Count is checked. A negative count leaves every row unchecked.
                ' Both branches then call Step5_Send_Click_Sub.
                For row As Integer = 0 To Me.dgvStep5.RowCount - 1
                    Me.dgvStep5.Rows(row).Cells("dgvCSelect").Value = False
                Next

                If GLB_FitGain2Step5Count >= 0 Then
                    Me.dgvStep5.Rows(GLB_FitGain2Step5Count).Cells("dgvCSelect").Value = True
                End If
                Call Step5_Send_Click_Sub()
            Else
                Call Step5_Send_Click_Sub()
            End If
        Finally
            SFlg = False
        End Try
    End Sub

#End Region

    '---- EEPROM書込み ----
#Region "EEPROM書込み"

    Private Sub MnuEepromKakiKomi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuEepromKakiKomi.Click
        ' If MSD_check returns False, the write is abandoned. Otherwise a FrmEEP runs the write
        ' and is disposed right away.
        If Not MSD_check(True, rm.GetString("WritingEEPROM").ToString) Then Return
        Dim w As FrmEEP
        w = New FrmEEP
        Call w.Exec("/USER/明示的に書込", False)
        w.Dispose()
    End Sub

#End Region

    '---- スクリーンキャプチャ ----
#Region "スクリーンキャプチャ"
    Private Sub MenuScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuScreen.Click
        TimScrCap.Enabled = True
    End Sub
#End Region

    '---- DropDown_Opening ----
#Region "DropDown_Opening"
    Private Sub DropDown_Opening(ByVal sender As Object, ByVal e As CancelEventArgs)

        Dim dropDown As ToolStripDropDown = TryCast(sender, ToolStripDropDown)
        If dropDown IsNot Nothing AndAlso dropDown.OwnerItem IsNot Nothing Then
            ' This handler is attached to MnuTenSou's dropdown in Load. Since MnuTenSou is
            ' disabled when offline, its submenu is then kept from opening.
            e.Cancel = Not dropDown.OwnerItem.Enabled
        End If
    End Sub
#End Region

    '---- ドラッグ＆ドロップ ----
#Region "ドラッグ＆ドロップ"
    Private Sub FrmFitGain2Result_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter

        'DropイベントのGetData()メソッドで取り出せるデータを作成する
        If e.Data.GetDataPresent(DataFormats.FileDrop) AndAlso e.Data.GetData(DataFormats.FileDrop).Length = 1 Then
            'コピーにする
            e.Effect = DragDropEffects.All
        Else
            ' A drop is accepted only when it carries exactly one file. Several files or non-file
            ' data are refused.
            e.Effect = DragDropEffects.None
        End If

    End Sub


    Private Sub FrmFitGain2Result_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop

        Activate()
        Dim tmp As String
        ' Only the first path in the dropped array is used.
        Dim ss() As String = e.Data.GetData("FileDrop", False)
        Dim Flg As Boolean = False

        Try
            Me.Enabled = False
            tmp = ss(0)
            ' The last five characters must be exactly ".fit5". The compare is case-sensitive, so
            ' "a.FIT5" is rejected.
            If Microsoft.VisualBasic.Right(tmp, 5) <> ".fit5" Then
                MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different").ToString, , rm.GetString("ReadError").ToString)
                Return
            End If

            If Not CsvFil.LoadFunction_Sub(tmp) Then Return
            ' Flg is set only after a successful load, so Finally reflects data only then. Finally
            ' also re-enables the form on every path, including the early Returns.
            Flg = True
        Catch ex As Exception
            Flg = False
            working(rm.GetString("ReadingFailed").ToString, False) ' "読み込みに失敗しました."の処理を行っている.
        Finally
            If Flg Then Call LoadDataReflect()
            Me.Enabled = True
        End Try
    End Sub
#End Region

    '---- Form_Load ----
#Region "Form_Load"
    Private Sub FrmFitGain2Result_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The main tool strip stays disabled until the end of load. StopFlg is likewise held True
        ' until then.
        Panaterm.ToolStrip1.Enabled = False

        ErrorClose = False
        LoadFlg = True

        StopFlg = True

        Me.StartPosition = FormStartPosition.Manual
        Me.Location = New Point(0, 0)
        Me.Icon = rm.GetObject("IcoWELVAREX")

        ' ImageList1 indexes 0 to 4 map to Send, Read, Exit, EEP and ScreenCap, so the image list
        ' order must not change.
        Me.Read.Image = ImageList1.Images(1)
        Me.Send.Image = ImageList1.Images(0)
        Me.tbExit.Image = ImageList1.Images(2)
        Me.EEP.Image = ImageList1.Images(3)
        Me.ScreenCap.Image = ImageList1.Images(4)

        '送信プルダウンに対するイベントハンドラを登録する
        AddHandler MnuTenSou.DropDown.Opening, AddressOf DropDown_Opening

        'ｸｲｯｸﾍﾙﾌﾟの読込み
        Dim strHelp As String = "help\" & rm.GetString("defFileLanguage") & "FitGain2.pdf"
        ' The help file name starts with the resource language prefix. If the file is missing, F1
        ' help is switched off for the form.
        strHelp = UTY_AppFullPath(strHelp)
        If System.IO.File.Exists(strHelp) Then
            HelpProvider1.HelpNamespace = strHelp
            HelpProvider1.SetShowHelp(Me, True) '追加
        Else
            HelpProvider1.HelpNamespace = "" '追加
            HelpProvider1.SetShowHelp(Me, False) '追加
        End If

        ' オンライン/オフラインのボタン設定
        fOnline = (PTM <> 0)

        ' fOnline is true when PTM is nonzero. The EEPROM, send button and transfer menu are
        ' enabled only when online.
        EEP.Enabled = fOnline
        Send.Enabled = fOnline
        MnuTenSou.Enabled = fOnline

        If AutoScrolEnable(Name, [GetType]()) Then
            Me.AutoScroll = True
        End If

        ' Control arrays and cell styles are built first, then the recommend panel, and then
        ' LoadDataReflect initialises the steps.
        Call InitControl()
        Call InitPnlRecommend()

        'ステップ初期化
        Call LoadDataReflect()

        TimScrCap.Enabled = False 'ｽｸﾘｰﾝｷｬﾌﾟﾁｬのﾀｲﾏｰ

        ' Clearing StopFlg and re-enabling the tool strip marks the end of loading.
        StopFlg = False

        Panaterm.ToolStrip1.Enabled = True

        ' The MenuScreen item is disposed after load, which leaves the ScreenCap toolbar button as
        ' the way to capture the screen.
        MenuScreen.Dispose()

    End Sub
#End Region

End Class
End Namespace
