' Shows a modal dialog for choosing the amplifier to talk to over USB or wireless LAN, or for
' choosing file mode with no drive. Load builds column descriptors for both grid layouts, starts a
' USB device watcher and arms Timer1. The timer's tick calls ComRecognition, which probes devices
' through DispSelectAmp and caches the records, so the radio buttons can redraw the grid through
' SetListAmpInfo without probing again. Row colours encode amplifier status, and SelectSet reads
' them back to enable buttons; CmdOk then hands off to OkUsb, OkWifi or OkFile. Several handlers
' swap the shared GLB_CommType and GLB_CurrCommType globals and restore them before returning.
Imports System.Threading
Imports System.Management
Imports Project1.Glb0
Imports Project1.GLB15
Imports Project1.MSDA_cmd
Imports Project1.com
Imports Project1.define
Imports Project1.uty

Namespace Project1
Partial Friend Class FrmPortCom
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set True when an existing link is torn down, by CmdOk_Click when GLB_FrmPortDarty is set or
    ''' by UpdateComAndSettings. FormClosing then asks for confirmation while GLB_OK is still 0, so
    ''' the user cannot silently leave with no link.
    ''' </summary>
    Private PVT_ComBroken As Boolean

    'パラメータ変更有
    Private PVT_InitFlag As Boolean = True

    ''' <summary>
    ''' Records from the last USB probe, in the order their rows were appended. The USB grid is
    ''' never sorted, so element i matches grid row i, and NickNameSetting relies on that. Nothing
    ''' means no amplifier was found, and the callers test for that before using it.
    ''' </summary>
    Private PVT_aListSelectAmpInfo() As ModAmpInfo.SelectAmpInfo = Nothing
    ''' <summary>
    ''' Records from the last wireless probe, in probe order. The grid is sorted by nickname after
    ''' filling, so a grid row index need not match an element here, and OkWifi therefore reads the
    ''' selected row's cells, not this array.
    ''' </summary>
    Private PVT_aListWifiAmpInfo() As ModAmpInfo.WifiAmpInfo = Nothing
    ''' <summary>
    ''' The discovery list returned by ModAmpInfo.GetWifiAmpInfo, fetched again on every wireless
    ''' probe. DispSelectAmp and TrdWifiSelectAmp both index it by the same PVT_TrdAmpIdx.
    ''' </summary>
    Private PVT_WifiAmpInfo() As ModAmpInfo.WifiAmpInfo = Nothing

    ''' <summary>
    ''' Header text and visibility for one grid column. Initialize leaves a nameless hidden column,
    ''' which is what a Select Case with no matching branch produces.
    ''' </summary>
    Private Structure PVT_ColItem
        Public Name As String
        Public Visible As Boolean
        Public Sub Initialize()
            Me.Name = ""
            Me.Visible = False
        End Sub
    End Structure

    ''' <summary>
    ''' Descriptors for one grid layout, plus the fraction of grid width used as each column's
    ''' minimum width.
    ''' </summary>
    Private Structure PVT_ColItemInfo
        Public ColItem() As PVT_ColItem 'こっちの構造体は無視してＯＫか・・・
        ''' <summary>
        ''' WidthRate is 0.95 divided by the number of visible columns. The USB layout has 6 of its
        ''' 7 columns visible, so each gets 0.95 / 6 ≈ 0.158 of the grid width.
        ''' </summary>
        Public WidthRate As Double
        Public Sub Initialize()
            Me.WidthRate = 0.0
        End Sub
    End Structure

    ''' <summary>
    ''' Column order of the USB layout. Cells 0 to 6 are written and read by hard-coded number in
    ''' DispSelectAmp, SetListAmpInfo, OkUsb, CmdDataCheck and NickNameSetting, so reordering
    ''' members here needs matching changes in all of them.
    ''' </summary>
    Private Enum PVT_ColUsb As Integer
        SeriesName = 0
        NickName
        AmpPrNo
        AmpSeNo
        MotPrNo
        MotSeNo
        ''' <summary>
        ''' AmpIndex is a hidden column holding AmpNo. OkUsb adds 1 to it to get a port number,
        ''' while CmdDataCheck and NickNameSetting pass it to COM_OpenRaw_Usb2 unchanged.
        ''' </summary>
        AmpIndex
    End Enum
    ''' <summary>
    ''' Column order of the wireless layout, with 9 members mapped to cells 0 to 8. NickName, index
    ''' 2, is the column the grid is sorted on.
    ''' </summary>
    Private Enum PVT_ColWlan As Integer
        IPAddr = 0
        SeriesName
        NickName
        AmpPrNo
        AmpSeNo
        MotPrNo
        MotSeNo
        ''' <summary>
        ''' SelretiaTOut and DongVer stay hidden. OkWifi copies their cell values into the com
        ''' timeout and dongle-version globals before opening the link.
        ''' </summary>
        SelretiaTOut
        DongVer
    End Enum

    ''' <summary>
    ''' Both descriptor sets are filled once by InitDataGridHeader during Load. SetDataGridHeader
    ''' chooses one of them each time the view changes.
    ''' </summary>
    Private PVT_ColItemUsb As PVT_ColItemInfo
    Private PVT_ColItemWlan As PVT_ColItemInfo

    ''' <summary>
    ''' Created in Load. Its events refresh the list only while this form is the active window.
    ''' </summary>
    Private PVT_UsbWatcher As UsbWatcher


    ''' <summary>
    ''' Checks the radio button that matches the current link before ShowDialog. Its CheckedChanged
    ''' handlers ignore this because PVT_InitFlag is still True until the first probe ends. The
    ''' outcome is left in globals such as GLB_OK and GLB_CommType, and the form is disposed after
    ''' the dialog returns.
    ''' </summary>
    Public Function Exec() As Boolean
        Me.Enabled = True
        Select Case GLB_CommType
            Case EnumCommType.useusb
                OptUsb.Checked = True
            Case EnumCommType.usewifi
                OptWifi.Checked = True
        End Select
        Me.ShowDialog()
        Me.Dispose()
    End Function


    Private Sub FrmPortCom_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim HelpFileName As String
        Dim HelpFileFullPath As String

        PVT_ComBroken = False

        'WIFI通信を不可視
        OptWifi.Visible = False
	LblWifiMsg.Visible = False
	' With the wireless option and its message hidden, the series checkbox, its label and the grid
	' are moved to fixed pixel positions, and the grid is sized to 728 by 243.
	ChkSeriesAutoSet.Location = New Drawing.Point(44,75)
	lblSeriesAutoSet.Location = New Drawing.Point(41,100)
	dvgSelectAmp.Location = New Drawing.Point(6,153)
	dvgSelectAmp.Size = New System.Drawing.Size(728, 243)

	'製品認識方法
	ChkSeriesAutoSet.Checked = GLB_CreateSeriesAutoSet()

        'USBコネクタ挿抜によるシリアルポートの調停を開始
        com.DspComPortConnection = True
        com.ComResume = False

        ' GLB_OK stays 0 until an Ok path succeeds. FormClosing reads it to decide whether leaving
        ' needs confirmation.
        GLB_OK = 0
        Me.Icon = rm.GetObject("IcoPANATERM")    'アイコン
        Me.Font = AppFonts.MiddleFont(False)
        ' Scrolling is turned on only when AutoScrolEnable approves this form's name and type.
        If AutoScrolEnable(Me.Name, Me.GetType) Then
            Me.AutoScroll = True
        End If

        'ヘルプコネクト読込み
        HelpFileName = "help\" + rm.GetString("defFileLanguage").ToString() + "UsbConnect.pdf"
        ' The help PDF name is built from a language prefix string. When the file is missing, help
        ' is switched off for the form so F1 does not open an empty path.
        HelpFileFullPath = uty.UTY_AppFullPath(HelpFileName)
        If System.IO.File.Exists(HelpFileFullPath) Then
            HelpProvider1.HelpNamespace = HelpFileFullPath
            HelpProvider1.SetShowHelp(Me, True)
        Else
            HelpProvider1.HelpNamespace = ""
            HelpProvider1.SetShowHelp(Me, False)
        End If

        'ＵＳＢコントロラー変動の関連付け(個々の製品に限るため)
        PVT_UsbWatcher = New UsbWatcher
	' Both delegate arguments receive USBEventHandler, so either kind of event leads to the same
	' vendor and product check. The TimeSpan passed is two seconds.
	PVT_UsbWatcher.AddUSBEventWatcher(AddressOf USBEventHandler, AddressOf USBEventHandler, New TimeSpan(0, 0, 2))

	'現在使われている通信方法初期値
	If PTM Then
            ' When PTM is nonzero, the grid starts in the layout of the current link; otherwise it
            ' starts in the USB layout.
            GLB_CurrCommType = GLB_CommType
        Else
            GLB_CurrCommType = EnumCommType.useusb
        End If

	Dim i As Integer

	'ユーザーニックネーム初期化
	ReDim GLB_NickNamePara(1)
	' Builds two nickname parameter descriptors, both with assortment "18", and with numbers "77"
	' and "78" for i = 0 and i = 1.
	For i = 0 To 1
		GLB_NickNamePara(i).assortment = CStr(18)
		GLB_NickNamePara(i).no = CStr(77 + i)
	Next

	'初期化
	InitDataGridHeader()
	' InitDataGridHeader must run first, because SetDataGridHeader clones the ColItem arrays it
	' creates; before that they are Nothing.
	SetDataGridHeader(dvgSelectAmp)

	'トップダイヤログボックスの制御初期化
	CmdOk.Enabled = False
	' The buttons stay disabled until a probe has filled the grid and SelectSet has judged the
	' selected row. The probe itself is left to Timer1 so the form can appear first.
	CmdDataCheck.Enabled = False
	CmdNickName.Enabled = False
	CmdUpdate.Enabled = False

	'製品接続状態取得
	Timer1.Enabled = True

    End Sub

    ''' <summary>
    ''' Acts only while this form is active and the view is USB, and only if some device in the
    ''' event has both ID values equal to GLB_ProductID and GLB_VendorID. It then refreshes exactly
    ''' as the Update button does.
    ''' </summary>
    Private Sub USBEventHandler(ByVal sender As Object, ByVal e As System.Management.EventArrivedEventArgs)
        Dim IsMotionUsbEvt As Boolean
        Dim vCurrComType As EnumCommType
        Dim vProdNo As Double
        Dim vVendorNo As Double

        IsMotionUsbEvt = False
        ' While a child dialog such as the nickname or PIN dialog is active, ActiveForm is not
        ' this form, so device events cannot start a reprobe underneath it.
        If Form.ActiveForm Is Me Then  'なんだか一度きりじゃないぞ！！
            vCurrComType = GLB_CurrCommType
            If vCurrComType = EnumCommType.useusb Then
                ' The IDs are compared as Double values. The first device that matches ends the
                ' scan.
                For Each oUsi As UsbWatcher.USBControllerDevice In PVT_UsbWatcher.WhoUSBControllerDevice(e)
                    vProdNo = oUsi.ProductID
                    vVendorNo = oUsi.VendorID
                    If vProdNo = GLB_ProductID AndAlso vVendorNo = GLB_VendorID Then
                        IsMotionUsbEvt = True
                        Exit For
                    End If
                Next
                If IsMotionUsbEvt Then  'なんだか一度きりじゃないぞ！！
                    ' The event can arrive off the UI thread. BeginInvoke queues the refresh on
                    ' the form's thread without blocking the watcher; otherwise the handler is
                    ' called directly.
                    If dvgSelectAmp.InvokeRequired Then
                        Me.BeginInvoke(New MethodInvoker(AddressOf InvokerUpdate))
                    Else
                        Me.CmdUpdate_Click(Me.CmdUpdate, New EventArgs)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A parameterless wrapper so the refresh fits the MethodInvoker delegate used by BeginInvoke.
    ''' </summary>
    Private Sub InvokerUpdate()
        Me.CmdUpdate_Click(Me.CmdUpdate, New EventArgs)
    End Sub

    ''' <summary>
    ''' Builds the two descriptor sets, one entry per enum member, with header text looked up by
    ''' key. Only columns explicitly set to Visible count toward the width share.
    ''' </summary>
    Private Sub InitDataGridHeader()
        Dim i As Integer
        Dim iCountUp As Integer
        Dim iColUMax As Integer
        Dim iColWMax As Integer
        Dim ColItemU(0) As PVT_ColItem
        Dim ColItemW(0) As PVT_ColItem

        ' The counts come from the enums: 7 for USB and 9 for wireless. A new enum member with no
        ' Case branch becomes a nameless hidden column.
        iColUMax = System.Enum.GetNames(GetType(PVT_ColUsb)).Length
        iColWMax = System.Enum.GetNames(GetType(PVT_ColWlan)).Length

        ' Copies the current header style, then gives the selection the same colours as normal, so
        ' clicking a header never looks highlighted.
        Dim c As New DataGridViewCellStyle(dvgSelectAmp.ColumnHeadersDefaultCellStyle)
        c.BackColor = System.Drawing.SystemColors.Control
        c.ForeColor = System.Drawing.SystemColors.ControlText
        c.SelectionBackColor = System.Drawing.SystemColors.Control
        c.SelectionForeColor = System.Drawing.SystemColors.ControlText
        dvgSelectAmp.ColumnHeadersDefaultCellStyle = c

        Me.PVT_ColItemUsb.Initialize()
        iCountUp = 0
        ' Replaces the one-slot placeholder with one slot per enum member, indices 0 to iColUMax -
        ' 1.
        ReDim ColItemU(iColUMax - 1)
        For i = 0 To iColUMax - 1
            With ColItemU(i)
                .Initialize()
                Select Case CType(i, PVT_ColUsb)
                    Case PVT_ColUsb.SeriesName
                        .Name = rm.GetString("FrmPortCom_FrmPortCom_AmpSeriesName")
                        .Visible = True
                    Case PVT_ColUsb.NickName
                        .Name = rm.GetString("FrmPortCom_FrmPortCom_NickName")
                        .Visible = True
                    Case PVT_ColUsb.AmpPrNo
                        .Name = rm.GetString("FrmPortCom_FrmPortCom_AmpProductNo")
                        .Visible = True
                    Case PVT_ColUsb.AmpSeNo
                        .Name = rm.GetString("FrmPortCom_FrmPortCom_AmpSerialNo")
                        .Visible = True
                    Case PVT_ColUsb.MotPrNo
                        .Name = rm.GetString("FrmPortCom_FrmPortCom_MotProductNo")
                        .Visible = True
                    Case PVT_ColUsb.MotSeNo
                        .Name = rm.GetString("FrmPortCom_FrmPortCom_MotSerialNo")
                        .Visible = True
                    ' AmpIndex gets a name but keeps Visible = False from Initialize. Its column
                    ' exists to carry AmpNo but is not shown and is left out of iCountUp.
                    Case PVT_ColUsb.AmpIndex
                        .Name = rm.GetString("FrmPortCom_FrmPortCom_AmpNo")
                End Select
                If .Visible Then
                    iCountUp += 1
                End If
            End With
        Next
        ' A clone is stored, so the field does not share the local array. With 6 visible columns
        ' counted, WidthRate becomes 0.95 / 6.
        Me.PVT_ColItemUsb.ColItem = CType(ColItemU.Clone, PVT_ColItem())
        'vbの仕様でグリッドビューのカラムサイズ制限できないもよう。pRateで調整があくまで設定値なので実値は保証できないようす
        Me.PVT_ColItemUsb.WidthRate = 0.95 / iCountUp

        ' The same steps for the wireless layout: 7 of 9 columns are visible, so WidthRate = 0.95
        ' / 7 ≈ 0.136.
        Me.PVT_ColItemWlan.Initialize()
        iCountUp = 0
        ReDim ColItemW(iColWMax - 1)
        For i = 0 To iColWMax - 1
            With ColItemW(i)
                .Initialize()
                Select Case CType(i, PVT_ColWlan)
                    Case PVT_ColWlan.IPAddr
                        .Name = rm.GetString("FrmPortCom_FrmPortCom_AmpIP")
                        .Visible = True
                    Case PVT_ColWlan.SeriesName
                        .Name = rm.GetString("FrmPortCom_FrmPortCom_AmpSeriesName")
                        .Visible = True
                    Case PVT_ColWlan.NickName
                        .Name = rm.GetString("FrmPortCom_FrmPortCom_NickName")
                        .Visible = True
                    Case PVT_ColWlan.AmpPrNo
                        .Name = rm.GetString("FrmPortCom_FrmPortCom_AmpProductNo")
                        .Visible = True
                    Case PVT_ColWlan.AmpSeNo
                        .Name = rm.GetString("FrmPortCom_FrmPortCom_AmpSerialNo")
                        .Visible = True
                    Case PVT_ColWlan.MotPrNo
                        .Name = rm.GetString("FrmPortCom_FrmPortCom_MotProductNo")
                        .Visible = True
                    Case PVT_ColWlan.MotSeNo
                        .Name = rm.GetString("FrmPortCom_FrmPortCom_MotSerialNo")
                        .Visible = True
                    ' The last two wireless columns take header text from other screens' keys and
                    ' stay hidden, like AmpIndex.
                    Case PVT_ColWlan.SelretiaTOut
                        .Name = rm.GetString("CSVFIL_CSVFIL_StepCommandSetting_MainExplanation")
                    Case PVT_ColWlan.DongVer
                        .Name = rm.GetString("FrmVersion_FrmVersion_DongleVersion")
                End Select
                If .Visible Then
                    iCountUp += 1
                End If
            End With
        Next
        Me.PVT_ColItemWlan.ColItem = CType(ColItemW.Clone, PVT_ColItem())
        'vbの仕様でグリッドビューのカラムサイズ制限できないもよう。pRateで調整があくまで設定値なので実値は保証できないようす
        Me.PVT_ColItemWlan.WidthRate = 0.95 / iCountUp

    End Sub

    ''' <summary>
    ''' Rebuilds the grid's columns for GLB_CurrCommType and wipes every row, so callers must refill
    ''' it afterwards with SetListAmpInfo or DispSelectAmp. For any other comm type, pIdxMax stays 1
    ''' and ColItem holds one default entry, giving a single nameless hidden column with zero
    ''' minimum width.
    ''' </summary>
    Public Sub SetDataGridHeader(ByVal dvgAmp As DataGridViewEx)
        Dim j As Integer
        Dim pIdxMax As Integer = 1
        Dim pWidthRate As Double
        Dim ColItem(0) As PVT_ColItem

        If GLB_CurrCommType = EnumCommType.useusb Then
            pWidthRate = PVT_ColItemUsb.WidthRate
            pIdxMax = PVT_ColItemUsb.ColItem.Length
            ColItem = CType(PVT_ColItemUsb.ColItem.Clone, PVT_ColItem())
        ElseIf GLB_CurrCommType = EnumCommType.usewifi Then
            pWidthRate = PVT_ColItemWlan.WidthRate
            pIdxMax = PVT_ColItemWlan.ColItem.Length
            ColItem = CType(PVT_ColItemWlan.ColItem.Clone, PVT_ColItem())
        End If
            
            ' Index of the last column, used as the loop bound below.
            Dim iColmMx As Integer = pIdxMax - 1
        With dvgAmp
            .Columns.Clear()
            .Rows.Clear()
            ' Setting ColumnCount creates the columns that the loop below indexes; without it,
            ' Columns(j) would be out of range.
            .ColumnCount = pIdxMax  'カラム数の定義は必須
            '文字列の折り返し。これ設定しないで.Visible=Falseでも列を移動するとそこにGridが描かれてしまう

            Dim a As New DataGridViewCellStyle(.DefaultCellStyle)
            ' Top-left alignment with wrapping, applied to every cell as the grid default.
            a.Alignment = DataGridViewContentAlignment.TopLeft
            a.WrapMode = DataGridViewTriState.True
            .DefaultCellStyle = a

            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight   'デフォルトの行ヘッダーの位置
            ' The row header gets 5% of the grid width, although it is hidden on the next line.
            .RowHeadersWidth = .Width * 0.05                                            '行ヘッダの幅調整
            .RowHeadersVisible = False                                                                     'このあたりはいらないか？？

            '高さを表示内容に合わせる
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

            For j = 0 To iColmMx
                .Columns(j).Name = ColItem(j).Name
                ' Minimum width is the grid width times the share; for the 728-pixel USB grid that
                ' is 728 × 0.158 ≈ 115 pixels. AutoResizeColumns later widens columns to their
                ' content.
                .Columns(j).MinimumWidth = .Width * pWidthRate
                .Columns(j).Visible = ColItem(j).Visible
                ' Users cannot sort by clicking a header. The wireless list is still sorted in
                ' code with Sort.
                .Columns(j).SortMode = DataGridViewColumnSortMode.NotSortable
                .Columns(j).Resizable = DataGridViewTriState.False
            Next
            ' Whole-row, single selection. Every handler scans for the first row with Selected set
            ' and assumes at most one is.
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
        End With
    End Sub

    ''' <summary>
    ''' A one-shot timer: it disables itself before probing, so each enable produces a single
    ''' ComRecognition call.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        ComRecognition()
    End Sub

    ''' <summary>
    ''' Probes devices and rebuilds the grid. The Static ComFree flag drops a call that arrives
    ''' while an earlier one is still inside. Because DispSelectAmp branches on GLB_CommType, that
    ''' global is temporarily set to the view's type and then restored, so it keeps describing the
    ''' real link.
    ''' </summary>
    Private Sub ComRecognition()
        Static ComFree As Boolean
        Dim vCommType As EnumCommType

        If Not ComFree Then
            ComFree = True

            'シリアル＆設定情報クリア
            'ボタンをグレイ
            CmdOk.Enabled = False
            CmdNickName.Enabled = False
            CmdDataCheck.Enabled = False
            CmdUpdate.Enabled = False

            ' Clearing the rows first means DispSelectAmp's wireless path starts counting from -1.
            Me.dvgSelectAmp.RowCount = 0

            ' Saves the link's comm type so it can be put back after the probe.
            vCommType = GLB_CommType
            If GLB_CurrCommType = EnumCommType.useusb Then
                GLB_CommType = EnumCommType.useusb
            Else
                GLB_CommType = EnumCommType.usewifi
            End If
            DispSelectAmp(dvgSelectAmp)

            ' An empty grid switches the dialog to the no-drive state and forgets both caches, so
            ' the radio handlers have nothing stale to redraw.
            If dvgSelectAmp.RowCount <= 0 Then
                GLB_CommType = EnumCommType.notuse
                PVT_aListSelectAmpInfo = Nothing
                PVT_aListWifiAmpInfo = Nothing
            End If

            ' Setting Checked here fires the option handlers only when the state actually changes,
            ' and they do nothing while PVT_InitFlag is True. EnableDrive then re-judges the
            ' buttons from the default row chosen by DispSelectAmp.
            Select Case GLB_CommType
                Case EnumCommType.useusb
                    Me.OptUsb.Checked = True
                    EnableDrive(True)
                Case EnumCommType.usewifi
                    Me.OptWifi.Checked = True
                    EnableDrive(True)
                Case Else
                    Me.OptNoDrv.Checked = True
                    EnableDrive(False)
            End Select
            ' Restores the saved link type. Only GLB_CurrCommType keeps tracking the view.
            GLB_CommType = vCommType

            ' From here on, the radio handlers respond to user changes, and the Update button
            ' works again.
            PVT_InitFlag = False
            CmdUpdate.Enabled = True
            ComFree = False
        End If
    End Sub
    ''' <summary>
    ''' Input and output for TrdWifiSelectAmp. DispSelectAmp sets the index before Start and reads
    ''' the result only after Join, so a single worker uses them at a time.
    ''' </summary>
    Private PVT_TrdAmpIdx As Integer = -1
    Private PVT_TrdRet As Boolean = False
    ''' <summary>
    ''' Worker body for one wireless amplifier. Any exception turns into a False result for that
    ''' amplifier.
    ''' </summary>
    Private Sub TrdWifiSelectAmp()
        Try
            Dim sel As ModAmpInfo.SelectAmpInfo = Nothing
            PVT_TrdRet = ModAmpInfo.GetSelectAmpInfo(CByte(PVT_TrdAmpIdx), sel, PVT_WifiAmpInfo(PVT_TrdAmpIdx))
        Catch ex As Exception
            PVT_TrdRet = False
            Thread.CurrentThread.Abort()
        End Try
    End Sub
    ''' <summary>
    ''' Fills the grid from live devices. USB tries indices 0 to 255 through GetSelectAmpInfo.
    ''' Wireless first fetches the discovered list, then queries each entry on a worker thread that
    ''' is joined at once. Each success appends a row and a cache entry, coloured by status;
    ''' wireless rows are then sorted by nickname, a default row is selected, and PTM is restored
    ''' from GLB_Baud when a link existed.
    ''' </summary>
    Public Sub DispSelectAmp(ByRef dvgSelectAmp As DataGridViewEx)
        Dim i As Integer
        Dim iRowMx As Integer
        Dim sts As Boolean
        Dim pAmpStatus As ModAmpInfo.AmpStatus
        Dim iCountUp As Integer = -1
        Dim iBackColorIdx As Integer = -1
        Dim sel As New ModAmpInfo.SelectAmpInfo
        Dim pSelAmpInfoW As New ModAmpInfo.WifiAmpInfo

        ' Any open port is closed before probing. The heartbeat is restarted from GLB_Baud at the
        ' end.
        COM_Close()

        If GLB_CommType = EnumCommType.useusb Then
            ' The USB upper bound of 255 gives 256 indices, all of which fit the CByte conversion
            ' below.
            iRowMx = 255
        ElseIf GLB_CommType = EnumCommType.usewifi Then
            ' Drops the previous discovery result before asking for a new one.
            If Not PVT_WifiAmpInfo Is Nothing Then PVT_WifiAmpInfo = Nothing
            ModAmpInfo.GetWifiAmpInfo(PVT_WifiAmpInfo)

            ' No wireless amplifiers were found: the grid is left as it is and PTM and the
            ' heartbeat are restored. ComRecognition then sees zero rows and clears the caches.
            If PVT_WifiAmpInfo Is Nothing Then
                If GLB_Baud <> 0 Then
                    PTM = GLB_Baud
                    Panaterm.SetHeartBeat(True)
                End If
                Exit Sub
            End If
            iRowMx = PVT_WifiAmpInfo.Length - 1
            ' Counting continues from the current last row; after ComRecognition has cleared the
            ' grid this is -1.
            iCountUp = dvgSelectAmp.RowCount - 1
        End If

        Cursor = Cursors.WaitCursor
        For i = 0 To iRowMx
            If GLB_CommType = EnumCommType.useusb Then
                sts = ModAmpInfo.GetSelectAmpInfo(CByte(i), sel, Nothing)
            ElseIf GLB_CommType = EnumCommType.usewifi Then
                ' Each wireless query runs on its own thread with the application culture. Join
                ' makes the queries sequential, so the next index is set only after the previous
                ' result has been read.
                PVT_TrdAmpIdx = i
                Dim thd As New Thread(AddressOf TrdWifiSelectAmp) With {.CurrentCulture = culture, .CurrentUICulture = culture}
                thd.Start() : thd.Join()
                pSelAmpInfoW = PVT_WifiAmpInfo(i)
                sts = PVT_TrdRet
            End If
            If sts = True Then
                Dim aBkColor As New DataGridViewCellStyle
                Dim dgvRadow As DataGridViewRow
                ' The grid and the cache grow together by one. Before the wireless sort, row
                ' iCountUp and cache element iCountUp describe the same amplifier.
                iCountUp += 1
                dvgSelectAmp.RowCount += 1
                dgvRadow = dvgSelectAmp.Rows(iCountUp)
                If GLB_CommType = EnumCommType.useusb Then
                    ' ReDim Preserve keeps the earlier entries while adding one slot at the new
                    ' index.
                    ReDim Preserve PVT_aListSelectAmpInfo(iCountUp)
                    PVT_aListSelectAmpInfo(iCountUp) = sel
                    dgvRadow.Cells(0).Value = SetAmpSeriesName(sel)
                    dgvRadow.Cells(1).Value = ModAmpInfo.SetDispNickName(sel.AmpNickName)
                    dgvRadow.Cells(2).Value = sel.AmpProductNo
                    dgvRadow.Cells(3).Value = sel.AmpSerialNo
                    dgvRadow.Cells(4).Value = sel.MotProductNo
                    dgvRadow.Cells(5).Value = sel.MotSerialNo
                    dgvRadow.Cells(6).Value = sel.AmpNo
                    pAmpStatus = sel.Status
                ElseIf GLB_CommType = EnumCommType.usewifi Then
                    ReDim Preserve PVT_aListWifiAmpInfo(iCountUp)
                    PVT_aListWifiAmpInfo(iCountUp) = pSelAmpInfoW
                    dgvRadow.Cells(0).Value = SetAmpIPAddress(pSelAmpInfoW)
                    dgvRadow.Cells(1).Value = pSelAmpInfoW.AmpSeriesName
                    dgvRadow.Cells(2).Value = ModAmpInfo.SetDispNickName(pSelAmpInfoW.AmpNickName)
                    dgvRadow.Cells(3).Value = pSelAmpInfoW.AmpProductNo
                    dgvRadow.Cells(4).Value = pSelAmpInfoW.AmpSerialNo
                    dgvRadow.Cells(5).Value = pSelAmpInfoW.MotProductNo
                    dgvRadow.Cells(6).Value = pSelAmpInfoW.MotSerialNo
                    dgvRadow.Cells(7).Value = String.Format("{0}", pSelAmpInfoW.SelretiaTimeOut)
                    dgvRadow.Cells(8).Value = pSelAmpInfoW.DongleVersion
                    pAmpStatus = pSelAmpInfoW.Status
                End If

                ' Forces the new row visible, since earlier layouts could leave rows hidden.
                dgvRadow.Visible = True '頭から表示中に駆動モードを変更できるようにしたので、ヘッダ有りのデータ行をＶＩＳを戻す必要がある

                ' The colours encode status. stsOk is white with the Highlight selection.
                ' stsAlreadyConneted is dark gray with the Highlight selection. stsAlreadyUsed and
                ' stsUnsupported are dark gray with a dark gray selection. Any other status keeps
                ' the default style. SelectSet and the default-selection loops read these colours
                ' back, so all three places must change together.
                Select Case pAmpStatus
                    Case ModAmpInfo.AmpStatus.stsOk
                        aBkColor.ForeColor = Color.Black
                        aBkColor.BackColor = Color.White
                        aBkColor.SelectionForeColor = System.Drawing.SystemColors.HighlightText
                        aBkColor.SelectionBackColor = System.Drawing.SystemColors.Highlight
                    Case ModAmpInfo.AmpStatus.stsAlreadyConneted
                        aBkColor.ForeColor = Color.Black
                        aBkColor.BackColor = Color.DarkGray
                        aBkColor.SelectionForeColor = System.Drawing.SystemColors.HighlightText
                        aBkColor.SelectionBackColor = System.Drawing.SystemColors.Highlight
                        ' Remembers that at least one already-connected row exists; after sorting,
                        ' only this flag is used, not its index.
                        If iBackColorIdx < 0 Then
                            iBackColorIdx = iCountUp
                        End If
                    Case ModAmpInfo.AmpStatus.stsAlreadyUsed
                        aBkColor.ForeColor = Color.Black
                        aBkColor.BackColor = Color.DarkGray
                        aBkColor.SelectionForeColor = System.Drawing.Color.Black
                        aBkColor.SelectionBackColor = System.Drawing.Color.DarkGray
                    Case ModAmpInfo.AmpStatus.stsUnsupported
                        aBkColor.ForeColor = Color.Black
                        aBkColor.BackColor = Color.DarkGray
                        aBkColor.SelectionForeColor = System.Drawing.Color.Black
                        aBkColor.SelectionBackColor = System.Drawing.Color.DarkGray
                End Select        
                dgvRadow.DefaultCellStyle = aBkColor
                dgvRadow = Nothing
            End If
        Next
        Cursor = Cursors.Default

        ' An empty result sets the matching cache to Nothing, so later Is Nothing tests treat it
        ' as empty.
        If dvgSelectAmp.RowCount = 0 Then
            If GLB_CommType = EnumCommType.useusb Then
                PVT_aListSelectAmpInfo = Nothing
            ElseIf GLB_CommType = EnumCommType.usewifi Then
                PVT_aListWifiAmpInfo = Nothing
            End If
        End If

        'ソート
        If GLB_CommType = EnumCommType.usewifi Then
            ' Sorts on column 2, the nickname. The grid row order then differs from the cache
            ' order.
            dvgSelectAmp.Sort(dvgSelectAmp.Columns(PVT_ColWlan.NickName), System.ComponentModel.ListSortDirection.Ascending)
        End If

        ' Default selection: with no already-connected row, the first white row; otherwise the
        ' first dark gray row with the Highlight selection, which is the connected amplifier. For
        ' rows [AlreadyUsed, Ok], row 1 is selected. If no row matches, none is selected.
        If iCountUp >= 0 Then
            Dim RowMx As Integer = dvgSelectAmp.RowCount - 1
            If iBackColorIdx < 0 Then
                For i = 0 To RowMx
                    If dvgSelectAmp.Rows(i).InheritedStyle.BackColor = Color.White Then
                        dvgSelectAmp.Rows(i).Selected = True
                        Exit For
                    End If
                Next
            Else
                For i = 0 To RowMx
                    If dvgSelectAmp.Rows(i).InheritedStyle.BackColor = Color.DarkGray _
															AndAlso dvgSelectAmp.Rows(i).InheritedStyle.SelectionBackColor = System.Drawing.SystemColors.Highlight Then 'マニュアル通信状態(WriteLogOnly=True)の場合の灰色背景色 
                        dvgSelectAmp.Rows(i).Selected = True
                        Exit For
                    End If
                Next
            End If
        End If

        dvgSelectAmp.Invalidate()   'このあたりは今いち不明
        ' Widens every column to fit its header and cell text.
        Me.dvgSelectAmp.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)

        'ホストから設定中だったらホストから切断してモーターＰＴＭを先意で設定
        If GLB_Baud <> 0 Then
            ' When a link existed (GLB_Baud nonzero), PTM is reset from it and the heartbeat is
            ' restarted, because probing began by closing the port.
            PTM = GLB_Baud
            Panaterm.SetHeartBeat(True)
        End If
    End Sub

    ''' <summary>
    ''' First-column text for USB rows: the series name when the status is stsOk, a localized status
    ''' message for the other listed statuses, and an empty string for stsNotFound or any unlisted
    ''' status.
    ''' </summary>
    Private Function SetAmpSeriesName(ByVal selAmpInfo As ModAmpInfo.SelectAmpInfo) As String
        Dim strSetRet As String = ""

        Select Case selAmpInfo.Status
            Case ModAmpInfo.AmpStatus.stsAlreadyConneted
                strSetRet = rm.GetString("FrmPortCom_FrmPortCom_AlreadyConnected")
            Case ModAmpInfo.AmpStatus.stsAlreadyUsed
                strSetRet = rm.GetString("FrmPortCom_FrmPortCom_AlreadyUsed")
            Case ModAmpInfo.AmpStatus.stsNotFound
                strSetRet = ""
            Case ModAmpInfo.AmpStatus.stsUnsupported
                strSetRet = rm.GetString("FrmPortCom_FrmPortCom_Unsupported")
            Case ModAmpInfo.AmpStatus.stsOk
                strSetRet = selAmpInfo.AmpSeriesName
        End Select
        Return strSetRet
    End Function

    ''' <summary>
    ''' The wireless equivalent, which shows the IP address when the status is stsOk.
    ''' </summary>
    Private Function SetAmpIPAddress(ByVal selAmpInfo As ModAmpInfo.WifiAmpInfo) As String
        Dim strSetRet As String = ""

        Select Case selAmpInfo.Status
            Case ModAmpInfo.AmpStatus.stsAlreadyConneted
                strSetRet = rm.GetString("FrmPortCom_FrmPortCom_AlreadyConnected")
            Case ModAmpInfo.AmpStatus.stsAlreadyUsed
                strSetRet = rm.GetString("FrmPortCom_FrmPortCom_AlreadyUsed")
            Case ModAmpInfo.AmpStatus.stsNotFound
                strSetRet = ""
            Case ModAmpInfo.AmpStatus.stsUnsupported
                strSetRet = rm.GetString("FrmPortCom_FrmPortCom_Unsupported")
            Case ModAmpInfo.AmpStatus.stsOk
                strSetRet = selAmpInfo.AmpIPAddr
        End Select
        Return strSetRet
    End Function

    ''' <summary>
    ''' Mouse clicks and CellEnter both recompute the button states, covering both mouse and
    ''' keyboard selection.
    ''' </summary>
    Private Sub dvgSelectAmp_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dvgSelectAmp.CellMouseClick
        SelectSet()
    End Sub

    ''' <summary>
    ''' Enables buttons from the selected row's colours. With USB or wireless checked, all three
    ''' buttons start disabled, and only a selected row can enable them. With no drive checked, only
    ''' OK is enabled. Returns False only if an exception occurs.
    ''' </summary>
    Public Function SelectSet() As Boolean
        Dim i As Integer
        Dim dgvs As DataGridViewRow
        Dim sts As Boolean = True

        Try
            If OptUsb.Checked Or OptWifi.Checked Then
                CmdOk.Enabled = False
                CmdDataCheck.Enabled = False
                CmdNickName.Enabled = False
                For i = 0 To dvgSelectAmp.RowCount - 1
                    dgvs = dvgSelectAmp.Rows(i)
                    If dgvs.Selected Then 'セルを選択してる
                        ' A dark gray selection marks AlreadyUsed or Unsupported, and everything
                        ' stays off. A dark gray back with Highlight selection marks the connected
                        ' amplifier: Check and Nickname are allowed, but OK is not. A white row
                        ' enables all three. In every case, Nickname is enabled only in the USB
                        ' view.
                        If dgvs.InheritedStyle.SelectionBackColor = Drawing.Color.DarkGray Then 'マニュアルモード通信（WriteLogOnly=True)状態(WriteLogOnly=True)の場合の灰色背景色 
                            CmdOk.Enabled = False
                            CmdDataCheck.Enabled = False
                            CmdNickName.Enabled = False
                        ElseIf dgvs.InheritedStyle.BackColor = Drawing.Color.DarkGray Then '使用中（ホストＰＣから接続中）
                            CmdOk.Enabled = False
                            CmdDataCheck.Enabled = True
                            CmdNickName.Enabled = OptUsb.Checked
                        Else
                            CmdOk.Enabled = True
                            CmdDataCheck.Enabled = True
                            CmdNickName.Enabled = OptUsb.Checked
                        End If
                        Exit For
                    End If
                    dgvs = Nothing
                Next
            Else
                CmdOk.Enabled = True
                CmdDataCheck.Enabled = False
                CmdNickName.Enabled = False
            End If

        Catch ex As Exception
            sts = False
        End Try
        Return sts
    End Function

    ''' <summary>
    ''' Enables or disables the grid and the series checkbox together, then re-judges the buttons
    ''' for the new state.
    ''' </summary>
    Private Sub EnableDrive(ByRef SW As Boolean)
        ChkSeriesAutoSet.Enabled = SW
        dvgSelectAmp.Enabled = SW
        SelectSet()
    End Sub

    ''' <summary>
    ''' Ignored until the first probe is done, and on the unchecking half of a switch. It moves the
    ''' view to USB, rebuilds the columns and redraws from the cache without touching devices.
    ''' </summary>
    Private Sub OptUsb_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptUsb.CheckedChanged
        If Not PVT_InitFlag AndAlso eventSender.Checked Then
            'パラメータ変更有
            GLB_CurrCommType = EnumCommType.useusb

            'カラム操作
            SetDataGridHeader(dvgSelectAmp)

            'データグリッドの初期化
            If Not PVT_aListSelectAmpInfo Is Nothing Then SetListAmpInfo(dvgSelectAmp)

            EnableDrive(True)
        End If
    End Sub

    Private Sub OptWifi_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptWifi.CheckedChanged
        If Not PVT_InitFlag AndAlso eventSender.Checked Then
            'パラメータ変更有
            GLB_CurrCommType = EnumCommType.usewifi

            'カラム操作
            SetDataGridHeader(dvgSelectAmp)

            'データグリッドの初期化
            If Not PVT_aListWifiAmpInfo Is Nothing Then SetListAmpInfo(dvgSelectAmp)

            EnableDrive(True)
        End If
    End Sub

    ''' <summary>
    ''' No-drive disables the grid and leaves the cached lists untouched for a later switch back.
    ''' </summary>
    Private Sub OptNoDrv_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptNoDrv.CheckedChanged
        If Not PVT_InitFlag AndAlso eventSender.Checked Then
            'パラメータ変更有
            EnableDrive(False)
        End If
    End Sub

    ''' <summary>
    ''' Connects over USB to the selected row. Port = AmpNo + 1, so AmpNo 0 opens port 1. After
    ''' opening, the previous port and baud are saved, then replaced. ChkDriverInfo confirms that
    ''' the device is still the one in the row. On mismatch, the port is closed, the old values come
    ''' back, GLB_OK returns to 0 and fClose stays False, so CmdOk_Click probes again.
    ''' </summary>
    Public Sub OkUsb(ByRef fClose As Boolean)
        Dim vPort As UInt16
        Dim vSio As Integer
        Dim ProductNo As String = ""
        Dim SerialNo As String = ""

        Dim i As Integer
        Dim sPortIdx As Short
        Dim cPort As UInt16
        Dim cSio As Integer
        Dim pResult As Boolean
        Dim m As System.Windows.Forms.DataGridViewRow = Nothing
        Try
            ' Value 1 marks the series as chosen in this form; OkFile uses 2.
            GLB_SelectSeriesAndModel = 1 'フォームで設定したので。。
            GLB_NickName = ""   '一旦クリア


            For i = 0 To dvgSelectAmp.RowCount - 1
                m = dvgSelectAmp.Rows(i)
                If m.Selected Then
                    ' If no row is selected, vPort stays 0 and the product and serial stay empty,
                    ' so identity verification cannot match.
                    vPort = CUShort(m.Cells(6).Value + 1)   'Indexに１加算がポート番号
                    GLB_AmpNickName = ModAmpInfo.SetRealNickName(m.Cells(1).Value)
                    ProductNo = m.Cells(2).Value
                    SerialNo = m.Cells(3).Value
                    Exit For
                End If
                m = Nothing
            Next

            COM_Close()

            GLB_OK = 0  '初期化
            ' vSio goes to COM_Open and is then stored into GLB_Baud once the open succeeds.
            pResult = COM_Open(vPort, vSio, True)

            If pResult Then
                cPort = GLB_Port
                cSio = GLB_Baud
                GLB_Port = vPort
                GLB_Baud = vSio
                Panaterm.UpdCaption(rm.GetString("FrmMonitor_FrmMonitor_NoSelect"), True)
                ' GLB_OK works as a flag: the test below only checks for nonzero, so True here and
                ' 123 from FormClosing both count.
                GLB_OK = True
            End If

            If GLB_OK <> 0 Then
                sPortIdx = 0
                ' Axis 0 is checked against the row's product and serial, so a different amplifier
                ' now on that port is rejected rather than adopted.
                pResult = ChkDriverInfo(sPortIdx, ProductNo, SerialNo)
                If pResult = False OrElse FrmAxis.SetComAxis(sPortIdx, ProductNo, SerialNo) = False Then
                    COM_Close()
                    GLB_Port = cPort
                    GLB_Baud = cSio
                    GLB_OK = 0
                Else
                    GLB_ExecutionRight = MSDA_ExecutionRight(True)
                    GLB_OK = True
                    Panaterm.UpdCaption()
                    Panaterm.SetHeartBeat(True)  ' the link is up: its heartbeat writes the status
                    fClose = True
                    Me.Enabled = True ' a disabled form ignores Close under Mono
                    Me.Close()
                End If

            End If

        Catch ex As Exception
            COM_Close()
            fClose = True
            Me.Enabled = True ' a disabled form ignores Close under Mono
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Connects over wireless LAN to the selected row. The IP address, timeout and dongle version
    ''' come from the row's cells, and the port value is fixed. The open follows the same
    ''' save-and-restore pattern as OkUsb, plus a PIN step and a parameter download before closing.
    ''' </summary>
    Private Sub OkWifi(ByRef fClose As Boolean)
        Dim vPort As UInt16
        Dim vSio As Integer

        Dim i As Integer
        Dim sPortIdx As Short
        Dim cPort As UInt16
        Dim cSio As Integer
        Dim pResult As Boolean
        Dim m As System.Windows.Forms.DataGridViewRow
        Dim ampProductNo As String = ""
        Dim ampSerialNo As String = ""
        Dim flg_pinSet As Boolean = False
        Dim dlgPinCode As FrmPinCode

        Try
            GLB_SelectSeriesAndModel = 1 'フォームで設定したので。。
            GLB_NickName = ""   '一旦クリア

            For i = 0 To dvgSelectAmp.RowCount - 1
                m = dvgSelectAmp.Rows(i)
                If m.Selected Then
                    com.GLB_IPAddr = m.Cells(0).Value
                    GLB_AmpNickName = ModAmpInfo.SetRealNickName(m.Cells(2).Value)
                    ampProductNo = m.Cells(3).Value
                    ampSerialNo = m.Cells(4).Value
                    com.GLB_TimeOutT1_Selretia = m.Cells(7).Value
                    com.GLB_DongleVersion = m.Cells(8).Value
                    Exit For
                End If
                m = Nothing
            Next

            ' The timeout is clamped to 1000 through 3000: 500 becomes 1000, 5000 becomes 3000,
            ' and 2000 is kept.
            vPort = 54321   ' Not Using
            If com.GLB_TimeOutT1_Selretia < 1000 Then
                com.GLB_TimeOutT1_Selretia = 1000
            ElseIf com.GLB_TimeOutT1_Selretia > 3000 Then
                com.GLB_TimeOutT1_Selretia = 3000
            End If

            COM_Close()

            GLB_OK = 0  '初期化

            ' A 100 ms pause separates closing any old link from opening the new one.
            Sleep(100)
            pResult = COM_Open(vPort, vSio, True)

            If pResult Then
                cPort = GLB_Port
                cSio = GLB_Baud
                GLB_Port = vPort
                GLB_Baud = vSio
                Panaterm.UpdCaption(rm.GetString("FrmMonitor_FrmMonitor_NoSelect"), True)
                GLB_OK = True
            End If

            If GLB_OK <> 0 Then
                ' An amplifier whose PIN is empty or equal to GLB_PinCodeData gets a warning and
                ' the connection is abandoned. Otherwise, the PIN dialog's result decides whether
                ' to continue.
                flg_pinSet = Me.CheckPinCodeSet()
                If flg_pinSet = False Then
                    MsgBox(rm.GetString("FrmPortCom_FrmPortCom_PinCodeWarning_Wifi").ToString, MsgBoxStyle.OkOnly, rm.GetString("PinCodeWarning").ToString)
                Else
                    dlgPinCode = New FrmPinCode
                    flg_pinSet = dlgPinCode.Exec
                    If Not dlgPinCode Is Nothing Then
                        dlgPinCode.Dispose()
                        dlgPinCode = Nothing
                    End If
                End If
                If flg_pinSet = False Then
                    COM_Close()
                    GLB_Port = cPort
                    GLB_Baud = cSio
                    GLB_OK = 0
                    Exit Sub
                End If


                sPortIdx = 0
                pResult = ChkDriverInfo(sPortIdx, ampProductNo, ampSerialNo)
                If pResult = False OrElse FrmAxis.SetComAxis(sPortIdx, ampProductNo, ampSerialNo) = False Then
                    COM_Close()
                    GLB_Port = cPort
                    GLB_Baud = cSio
                    GLB_OK = 0
                Else
                    GLB_ExecutionRight = MSDA_ExecutionRight(True)
                    GLB_OK = True
                    Panaterm.UpdCaption()
                    Panaterm.SetHeartBeat(True)  ' the link is up: its heartbeat writes the status


                    Me.Cursor = Cursors.WaitCursor
                    Dim iStart As Int16 = 0
                    Dim iEnd As Int16 = 15
                    ' After connecting, parameter series are read in blocks: user 0–15, then
                    ' system 16–31, then 32–76 either as system parameters when GLB_UserLevel > 1
                    ' or as user parameters otherwise. Each block runs only if the one before it
                    ' succeeded; a failure only stops the later reads.
                    If MSDA_RecvUserParaSeries(iStart, iEnd) Then
                        iEnd = 16   '前半
                        iStart = 31
                        If MSDA_RecvSystemParaSeries(iEnd, iStart) Then
                            If GLB_UserLevel > 1 Then
                                iStart = 32
                                iEnd = 76
                                MSDA_RecvSystemParaSeries(iStart, iEnd)
                            Else
                                iEnd = 32
                                iStart = 76
                                MSDA_RecvUserParaSeries(iEnd, iStart)
                            End If
                        End If
                    End If
                    Me.Cursor = Cursors.Default
                    fClose = True
                    Me.Enabled = True ' a disabled form ignores Close under Mono
                    Me.Close()
                End If

            End If

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            COM_Close()
            fClose = True
            Me.Enabled = True ' a disabled form ignores Close under Mono
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the PIN parameter into com.GLB_AmpPinCode. Returns True only when the read succeeded,
    ''' the value is non-empty and it differs from GLB_PinCodeData decoded with the system default
    ''' encoding. A value equal to that data is cleared and counts as not set.
    ''' </summary>
    Private Function CheckPinCodeSet() As Boolean
        Dim flg_result As Boolean = False
        Dim tempData As String = ""
        Dim tempStr As String = ""

        If MSDA_RecvWifiPara(com.WifiParaIndex.idxPinCode, tempData) Then
            com.GLB_AmpPinCode = tempData
        Else
            com.GLB_AmpPinCode = ""
        End If

        If com.GLB_AmpPinCode.Equals("") Then
            flg_result = False
        Else
            tempStr = System.Text.Encoding.Default.GetString(com.GLB_PinCodeData)
            If com.GLB_AmpPinCode.Equals(tempStr) Then
                com.GLB_AmpPinCode = ""
                flg_result = False
            Else
                flg_result = True
            End If
        End If
        Return flg_result
    End Function
    ''' <summary>
    ''' File mode: drops any link, zeroes port and baud, and opens the product-type dialog in mode
    ''' 2. Only a successful result refreshes the menu and closes this form; otherwise fClose stays
    ''' False and CmdOk_Click probes again.
    ''' </summary>
    Public Sub OkFile(ByRef fClose As Boolean)


        Dim oFrmType As FrmType


        COM_Close()
        GLB_Port = 0
        GLB_Baud = 0
        Panaterm.UpdCaption(rm.GetString("FrmMonitor_FrmMonitor_NoSelect"), False)

        'ファイルモードの場合ｼﾘｰｽﾞ選択
        GLB_SelectSeriesAndModel = 2
        oFrmType = FrmType
        ' The product-type dialog's result becomes GLB_OK, so a cancel leaves it 0.
        GLB_OK = oFrmType.Exec(False)

        If GLB_OK Then
            If uty.UTY_IsLoad("FrmMenu") Then
                FrmMenu.SetEnable()
            End If
            GLB_OK = True
            fClose = True
            Me.Enabled = True ' a disabled form ignores Close under Mono
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Disables the form during the connect attempt, so a second click cannot start another one.
    ''' With GLB_FrmPortDarty, it saves the old series and model names and marks the link broken.
    ''' GLB_CommType is set from the radio buttons, and identity data from any previous amplifier is
    ''' cleared before dispatching to the chosen Ok path.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
        Dim i As Integer
        Dim fClose As Boolean

        Me.Enabled = False
        fClose = False
        If GLB_FrmPortDarty Then
            PVT_ComBroken = True
            GLB_oSeriesMei = GLB_SeriesMei
            GLB_oKiSyuMei = GLB_KiSyuMei
        End If

        If OptUsb.Checked Then
            GLB_CommType = EnumCommType.useusb
        End If
        If OptWifi.Checked Then
            GLB_CommType = EnumCommType.usewifi
        End If
        If OptNoDrv.Checked Then
            '最終画面のままならCOM_CLOSEしても画面復帰に問題なし
            If PTM Then
                COM_Close()
            End If
            GLB_CommType = EnumCommType.notuse  'COM不要（????）
        End If

        ' Clears the three base CPU version entries, then the extended entries 0 through
        ' GLB_CpuVerExtCount inclusive.
        For i = 0 To 2
            GLB_CpuVer(i).Initialize()
        Next
        For i = 0 To GLB_CpuVerExtCount
            GLB_CpuVerExt(i).Initialize()
        Next
        GLB_MotModel.Initialize()
        GLB_SerialNo = ""
        GLB_AmpSerialNo = ""
        GLB_MotSerialNo = ""
        GLB_MonitorCmdMode = MonitorCmdMode.Monitor 'マニュアル通信初期

        Select Case GLB_CommType
            Case EnumCommType.notuse 'COM不要（????）
                OkFile(fClose)
            Case EnumCommType.useusb
                OkUsb(fClose)
            Case EnumCommType.usewifi
                OkWifi(fClose)
        End Select

        ' fClose stays False when the chosen path failed or was cancelled. The form is then
        ' re-enabled and the list probed again so it shows the current state.
        If fClose = False Then
            Me.Enabled = True
            ComRecognition()
        End If
    End Sub

    ''' <summary>
    ''' FormClosing may still veto this close.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click

        Me.Close()
    End Sub

    ''' <summary>
    ''' Keeps the last seven typed characters in a static buffer; Right trims it as each key
    ''' arrives. When the buffer equals one of three fixed digit sequences, GLB_UserLevel becomes 2,
    ''' 3 or 1, a mode message is shown and the buffer resets. OkWifi reads this level when choosing
    ''' the parameter range.
    ''' </summary>
    Private Sub FrmPortCom_KeyPress(ByVal sender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Static CheckStr As String
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        CheckStr = Strings.Right(CheckStr & Chr(KeyAscii), 7)

        Select Case CheckStr
            Case "3470448"
                GLB_UserLevel = 2
                MsgBox(rm.GetString("ModeInternal").ToString)
                CheckStr = ""
            Case "0598292"
                GLB_UserLevel = 3
                MsgBox(rm.GetString("ModeSE").ToString)
                CheckStr = ""
            Case "0000000"
                GLB_UserLevel = 1
                MsgBox(rm.GetString("ModeNormal").ToString)
                CheckStr = ""
        End Select

        ' The character is passed on unchanged; only a zero character is marked handled.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' F5 runs the same refresh as the Update button.
    ''' </summary>
    Private Sub FrmPortCom_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.F5 Then
            UpdateComAndSettings()
        End If
    End Sub

    ''' <summary>
    ''' Runs an amplifier check on the selected row without connecting permanently. Both comm-type
    ''' globals are swapped for the duration and restored exactly once: in Catch, where vRestored
    ''' prevents a second restore in Finally, or in Finally otherwise. The entry PTM is kept in c
    ''' and restored afterwards.
    ''' </summary>
    Private Sub CmdDataCheck_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdDataCheck.Click
        Dim vPort As UInt16
        Dim vSio As Double
        Dim sPortIdx As Int16
        Dim c As Double = 0.0
        Dim ex_IPAddr As String = ""
        Dim tmp_CurrCommType As EnumCommType = GLB_CurrCommType
        Dim vRestored As Boolean = False
        Dim ampProductNo As String = ""
        Dim ampSerialNo As String = ""

        If PTM Then
            c = PTM
        End If

        GLB_CurrCommType = GLB_CommType
        If OptUsb.Checked Then
            GLB_CommType = EnumCommType.useusb
        End If
        If OptWifi.Checked Then
            GLB_CommType = EnumCommType.usewifi
        End If

        Try
            For i As Integer = 0 To dvgSelectAmp.RowCount - 1
                If dvgSelectAmp.Rows(i).Selected Then
                    If GLB_CommType = EnumCommType.useusb Then
                        ' The USB port is AmpNo as stored, without OkUsb's +1; the wireless path
                        ' uses the fixed port value with the row's IP address.
                        vPort = CUShort(dvgSelectAmp.Rows(i).Cells(6).Value)
                        ampProductNo = CStr(dvgSelectAmp.Rows(i).Cells(2).Value)
                        ampSerialNo = CStr(dvgSelectAmp.Rows(i).Cells(3).Value)
                    ElseIf GLB_CommType = EnumCommType.usewifi Then
                        ex_IPAddr = CStr(dvgSelectAmp.Rows(i).Cells(0).Value)
                        vPort = CUShort(54321)
                        ampProductNo = CStr(dvgSelectAmp.Rows(i).Cells(3).Value)
                        ampSerialNo = CStr(dvgSelectAmp.Rows(i).Cells(4).Value)
                    End If
                    Exit For
                End If
            Next

            Dim sts As ULong = 0
            If GLB_CommType = EnumCommType.useusb Then
                sts = COM_OpenRaw_Usb2(vPort, vSio)
            ElseIf GLB_CommType = EnumCommType.usewifi Then
                sts = COM_OpenRaw_Wifi2(ex_IPAddr, vPort, vSio)
            End If
            Dim rtn As ComResultStatus
            Dim rtn2 As ComResultStatus
            Dim rtn3 As Int16

            Dim errMSg As String = ""
            ' A zero status means the raw open succeeded, so a temporary link is verified, locked,
            ' checked, unlocked and closed. A command error from the lock maps to the
            ' application-in-use message; a communication error maps to the failure message.
            If sts = 0 Or sts = 0 Then  'MOTOR使用中でない場合
                COM_SetTimeOutDefault()

                sPortIdx = 0

                If ChkDriverInfo(sPortIdx, ampProductNo, ampSerialNo) Then
                    ' The amplifier check runs between MSDA_SendLock(True) and
                    ' MSDA_SendLock(False) on the same axis index. When locking returns a command
                    ' or communication error, the check is skipped.
                    rtn = MSDA_SendLock(sPortIdx, True)
                    Select Case rtn
                        Case ComResultStatus.stsNG_CmdErr
                            errMSg = rm.GetString("com_com_COM_Open_AppUsing")
                        Case ComResultStatus.stsNG_ComErr
                            errMSg = rm.GetString("CommunicationFailed")
                        Case Else
                            rtn3 = 0
                            rtn2 = MSDA_SendAmpCheck(sPortIdx, rtn3)
                            If rtn2 = ComResultStatus.stsNG_ComErr Then
                                errMSg = rm.GetString("CommunicationFailed")
                            End If
                            MSDA_SendLock(sPortIdx, False)
                    End Select
                Else
                    errMSg = rm.GetString("CommunicationFailed")
                End If
                COM_Close()
            Else    'モーター使用中（ウィルコム）
                ' The raw open failed. If PTM is unchanged since entry, the amplifier is on this
                ' program's own link, so the check runs there on GLB_axis_no; otherwise the
                ' amplifier is reported as used by another application.
                If PTM Then    'モーター使用中（ウィルコム）
                    If PTM = c Then    'マニュアル通信中(WriteLogOnly=True)
                        'ロック
                        sPortIdx = GLB_axis_no
                        rtn = MSDA_SendLock(sPortIdx, True)

                        Select Case rtn
                            Case ComResultStatus.stsNG_CmdErr
                                errMSg = rm.GetString("com_com_COM_Open_AppUsing")
                            Case ComResultStatus.stsNG_ComErr
                                errMSg = rm.GetString("CommunicationFailed")
                            Case Else


                                rtn3 = 0
                                rtn2 = MSDA_SendAmpCheck(sPortIdx, rtn3)
                                If rtn2 = ComResultStatus.stsNG_ComErr Then
                                    errMSg = rm.GetString("CommunicationFailed")
                                End If

                                MSDA_SendLock(sPortIdx, False)
                        End Select
                    Else
                        errMSg = rm.GetString("com_com_COM_Open_AppUsing")
                    End If
                Else    'モーター使用中（ウィルコム）
                    errMSg = rm.GetString("com_com_COM_Open_AppUsing")
                End If
            End If

            If errMSg <> "" Then
                MsgBox(errMSg, MsgBoxStyle.OkOnly, CmdDataCheck.Text)
                ' After an error, the timer is re-armed so the list is probed again and reflects
                ' the device's current state.
                Timer1.Enabled = True
            End If

            ' A nonzero saved PTM is written back and the heartbeat restarted, since the raw open
            ' may have changed the link state.
            If c Then
                PTM = c
                Panaterm.SetHeartBeat(True)
            End If

        Catch ex As Exception
            COM_Close()
            If c Then
                PTM = c
                Panaterm.SetHeartBeat(True)
            End If
            ' On an exception, the port is closed, the globals are restored and the dialog closes.
            GLB_CommType = GLB_CurrCommType
            GLB_CurrCommType = tmp_CurrCommType
            vRestored = True
            Me.Close()
        Finally
            If Not vRestored Then
                GLB_CommType = GLB_CurrCommType
                GLB_CurrCommType = tmp_CurrCommType
            End If
        End Try
    End Sub
    Private Sub CmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUpdate.Click
        UpdateComAndSettings()
    End Sub

    ''' <summary>
    ''' If a link exists and the view's comm type differs from the link's, asks before dropping the
    ''' link. On yes, cached rows marked already connected in the link's list become stsOk, axis 0
    ''' is unlocked, the port is closed, baud and GLB_OK go to 0 and the link is marked broken. In
    ''' every case other than a refusal, the list is then probed again.
    ''' </summary>
    Private Sub UpdateComAndSettings()
        Dim strMsg1 As String
        Dim strMsg2 As String
        Dim i As Integer
        'コメ速度表示
        If (GLB_Baud <> 0) And (GLB_CommType <> GLB_CurrCommType) Then
            strMsg1 = rm.GetString("FrmPortCom_FrmPortCom_Switching_CommunicationMethod").ToString
            strMsg2 = "よろしいですか？"
            If uty.UTY_Sure(strMsg1, strMsg2) = False Then
                Exit Sub
            End If
            'キャッシュ情報を更新
            If GLB_CommType = EnumCommType.useusb AndAlso Not PVT_aListSelectAmpInfo Is Nothing Then
                ' The connected amplifier is about to be released, so its cached grey status is
                ' reset to stsOk for any redraw made from the cache.
                For i = 0 To PVT_aListSelectAmpInfo.Length - 1
                    If PVT_aListSelectAmpInfo(i).Status = ModAmpInfo.AmpStatus.stsAlreadyConneted Then
                        PVT_aListSelectAmpInfo(i).Status = ModAmpInfo.AmpStatus.stsOk
                    End If
                Next
            ElseIf GLB_CommType = EnumCommType.usewifi AndAlso Not PVT_aListWifiAmpInfo Is Nothing Then
                For i = 0 To PVT_aListWifiAmpInfo.Length - 1
                    If PVT_aListWifiAmpInfo(i).Status = ModAmpInfo.AmpStatus.stsAlreadyConneted Then
                        PVT_aListWifiAmpInfo(i).Status = ModAmpInfo.AmpStatus.stsOk
                    End If
                Next
            End If
            MSDA_SendLock(0, False)
            COM_Close()
            GLB_Baud = 0
            GLB_OK = 0
            PVT_ComBroken = True
            Panaterm.UpdCaption(rm.GetString("FrmMonitor_FrmMonitor_NoSelect"), False)
        End If
        ComRecognition()
    End Sub

    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        'このForm.Enabled=Trueの時はCancelを拒否
        Try
            ' The associated window is accessed late-bound. A tooltip for a disabled window is
            ' cancelled, and any error from that access is ignored.
            If CObj(e.AssociatedWindow).enabled = False Then
                e.Cancel = True
            End If
        Catch
        End Try

    End Sub

    Private Sub dvgSelectAmp_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgSelectAmp.CellEnter
        SelectSet()
    End Sub

    ''' <summary>
    ''' Turns off the connector-arbitration flag that Load turned on.
    ''' </summary>
    Private Sub FrmPortCom_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        'USBコネクタ挿抜によるシリアルポートの調停を終了
        com.DspComPortConnection = False
    End Sub

    Private Sub FrmPortCom_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'フォームを閉じるのをキャンセル（フォームを閉じるのを止める）
        'キャンセルするもの
        Dim Msg1 As String
        Dim Msg2 As String

        ' Asks only when no new connection exists and the previous one was broken. Yes sets GLB_OK
        ' to 123, so a repeat close does not ask again; No shows a reminder and cancels the close.
        If GLB_OK = 0 AndAlso PVT_ComBroken = True Then
            Msg1 = rm.GetString("FrmPort_FrmPort_CmdCancel_Click_NoCancel").ToString
            Msg2 = rm.GetString("FrmPort_FrmPort_CmdCancel_Click_SelectAMP").ToString   'この画面を閉じると通信できなくなります。
            If uty.UTY_Sure(Msg1, Msg2) Then
                GLB_OK = 123
            Else
                MsgBox(rm.GetString("FrmPort_FrmPort_CmdCancel_Click_SelectOK").ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmPort_FrmPort_CmdCancel_Click_SelectAMP").ToString)
                e.Cancel = True
            End If
        End If

    End Sub

    Public Sub ConnectEnd()
        '通信再開
        If Me.Enabled = True Then
            ' An outside caller triggers a reprobe only while the form is enabled, which is not
            ' the case during CmdOk_Click's connect attempt. When the product-type screen is
            ' showing, the call is forwarded to it.
            ComRecognition()
        End If
        '製品選択画面に切り替わっていた場合ファイルモードに更新
        If DspSeries = True Then
            If FrmType.Visible Then
                FrmType.ConnectEnd()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The series auto-set choice is saved each time the checkbox changes; Load reads it back.
    ''' </summary>
    Private Sub ChkSeriesAutoSet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkSeriesAutoSet.CheckedChanged
		GLB_SetSeriesAutoSet(Me.ChkSeriesAutoSet.Checked)
    End Sub

    ''' <summary>
    ''' Redraws the grid from the cached records without touching any device, using the same
    ''' colours, sort and default selection as DispSelectAmp, so the two must change together. A
    ''' cache set to Nothing leaves the grid empty.
    ''' </summary>
    Public Sub SetListAmpInfo(ByVal dvgSelectAmp As DataGridViewEx)
        Dim i As Integer
        Dim iRowMx As Integer
        Dim pAmpStatus As ModAmpInfo.AmpStatus
        Dim iCountUp As Integer = -1
        Dim iBackColorIdx As Integer = -1
        Dim iListMx As Integer = 1

        dvgSelectAmp.RowCount = 0

        Select Case GLB_CurrCommType
            Case EnumCommType.useusb
                If PVT_aListSelectAmpInfo Is Nothing Then
                    Exit Sub
                Else
                    iListMx = PVT_aListSelectAmpInfo.Length
                End If
            Case EnumCommType.usewifi
                If PVT_aListWifiAmpInfo Is Nothing Then
                    Exit Sub
                Else
                    iListMx = PVT_aListWifiAmpInfo.Length
                End If
        End Select

        ' The loop covers every cached element, so the grid gets exactly one row per record.
        iRowMx = iListMx - 1

        For i = 0 To iRowMx
            Dim aBkColor As New DataGridViewCellStyle
            Dim dgvRadow As DataGridViewRow
            iCountUp += 1
            dvgSelectAmp.RowCount += 1
            dgvRadow = dvgSelectAmp.Rows(iCountUp)
            If GLB_CurrCommType = EnumCommType.useusb Then
                dgvRadow.Cells(0).Value = SetAmpSeriesName(PVT_aListSelectAmpInfo(i))
                dgvRadow.Cells(1).Value = ModAmpInfo.SetDispNickName(PVT_aListSelectAmpInfo(i).AmpNickName)
                dgvRadow.Cells(2).Value = PVT_aListSelectAmpInfo(i).AmpProductNo
                dgvRadow.Cells(3).Value = PVT_aListSelectAmpInfo(i).AmpSerialNo
                dgvRadow.Cells(4).Value = PVT_aListSelectAmpInfo(i).MotProductNo
                dgvRadow.Cells(5).Value = PVT_aListSelectAmpInfo(i).MotSerialNo
                dgvRadow.Cells(6).Value = PVT_aListSelectAmpInfo(i).AmpNo
                pAmpStatus = PVT_aListSelectAmpInfo(i).Status
            ElseIf GLB_CurrCommType = EnumCommType.usewifi Then
                dgvRadow.Cells(0).Value = SetAmpIPAddress(PVT_aListWifiAmpInfo(i))
                dgvRadow.Cells(1).Value = PVT_aListWifiAmpInfo(i).AmpSeriesName
                dgvRadow.Cells(2).Value = ModAmpInfo.SetDispNickName(PVT_aListWifiAmpInfo(i).AmpNickName)
                dgvRadow.Cells(3).Value = PVT_aListWifiAmpInfo(i).AmpProductNo
                dgvRadow.Cells(4).Value = PVT_aListWifiAmpInfo(i).AmpSerialNo
                dgvRadow.Cells(5).Value = PVT_aListWifiAmpInfo(i).MotProductNo
                dgvRadow.Cells(6).Value = PVT_aListWifiAmpInfo(i).MotSerialNo
                dgvRadow.Cells(7).Value = String.Format("{0}", PVT_aListWifiAmpInfo(i).SelretiaTimeOut)
                dgvRadow.Cells(8).Value = PVT_aListWifiAmpInfo(i).DongleVersion
                pAmpStatus = PVT_aListWifiAmpInfo(i).Status
            End If

            dgvRadow.Visible = True '頭から表示中に駆動モードを変更できるようにしたので、ヘッダ有りのデータ行をＶＩＳを戻す必要がある

            Select Case pAmpStatus
                Case ModAmpInfo.AmpStatus.stsOk
                    aBkColor.ForeColor = Color.Black
                    aBkColor.BackColor = Color.White
                    aBkColor.SelectionForeColor = System.Drawing.SystemColors.HighlightText
                    aBkColor.SelectionBackColor = System.Drawing.SystemColors.Highlight
                Case ModAmpInfo.AmpStatus.stsAlreadyConneted
                    aBkColor.ForeColor = Color.Black
                    aBkColor.BackColor = Color.DarkGray
                    aBkColor.SelectionForeColor = System.Drawing.SystemColors.HighlightText
                    aBkColor.SelectionBackColor = System.Drawing.SystemColors.Highlight
                    If iBackColorIdx < 0 Then
                        iBackColorIdx = iCountUp
                    End If
                Case ModAmpInfo.AmpStatus.stsAlreadyUsed
                    aBkColor.ForeColor = Color.Black
                    aBkColor.BackColor = Color.DarkGray
                    aBkColor.SelectionForeColor = System.Drawing.Color.Black
                    aBkColor.SelectionBackColor = System.Drawing.Color.DarkGray
                Case ModAmpInfo.AmpStatus.stsUnsupported
                    aBkColor.ForeColor = Color.Black
                    aBkColor.BackColor = Color.DarkGray
                    aBkColor.SelectionForeColor = System.Drawing.Color.Black
                    aBkColor.SelectionBackColor = System.Drawing.Color.DarkGray
            End Select
            dgvRadow.DefaultCellStyle = aBkColor
            dgvRadow = Nothing
        Next

        If GLB_CurrCommType = EnumCommType.usewifi Then
            ' Wireless rows are sorted by nickname again, matching what DispSelectAmp showed.
            dvgSelectAmp.Sort(dvgSelectAmp.Columns(PVT_ColWlan.NickName), System.ComponentModel.ListSortDirection.Ascending)
        End If

        If iCountUp >= 0 Then
            Dim RowMx As Integer = dvgSelectAmp.RowCount - 1
            If iBackColorIdx < 0 Then
                For i = 0 To RowMx
                    If dvgSelectAmp.Rows(i).InheritedStyle.BackColor = Color.White Then
                        dvgSelectAmp.Rows(i).Selected = True
                        Exit For
                    End If
                Next
            Else
                For i = 0 To RowMx
                    If dvgSelectAmp.Rows(i).InheritedStyle.BackColor = Color.DarkGray _
    											AndAlso dvgSelectAmp.Rows(i).InheritedStyle.SelectionBackColor = System.Drawing.SystemColors.Highlight Then 'マニュアル通信中(WriteLogOnly=True)の場合の灰色背景色 
                        dvgSelectAmp.Rows(i).Selected = True
                        Exit For
                    End If
                Next
            End If
        End If

        dvgSelectAmp.Invalidate()   'このあたりは今いち不明
        Me.dvgSelectAmp.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)

    End Sub

    Private Sub CmdNickName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNickName.Click
        NickNameSetting()
    End Sub


    ''' <summary>
    ''' Changes the selected USB amplifier's nickname. GLB_CommType is forced to USB, and both
    ''' globals are restored in Catch or Finally as in CmdDataCheck. If the raw USB open succeeds,
    ''' identity is verified and a temporary link is used and closed. If the amplifier is on this
    ''' program's own link (PTM unchanged), that link is used and the caption nickname is updated
    ''' too.
    ''' </summary>
    Private Sub NickNameSetting()
        Dim vPort As UInt16     'オープン要所
        Dim vSio As Double      'パラメータが要求する仕様はDoubleなんざんす
        Dim selectpoint As Integer = 0
        Dim aliveAmpProductNo As String = ""
        Dim aliveAmpSerialNo As String = ""
        Dim c As Double = 0.0   'コメ速度保存
        Dim CommType As EnumCommType = GLB_CurrCommType
        Dim vRestored As Boolean = False

        If PTM Then
            c = PTM
        End If

        GLB_CurrCommType = GLB_CommType
        GLB_CommType = EnumCommType.useusb

        Try
            Dim msgstr As String
            With dvgSelectAmp
                For i As Integer = 0 To .RowCount - 1
                    If .Rows(i).Selected Then
                        selectpoint = i
                        vPort = CUShort(.Rows(i).Cells(6).Value)
                        aliveAmpProductNo = CStr(.Rows(i).Cells(2).Value)
                        aliveAmpSerialNo = CStr(.Rows(i).Cells(3).Value)
                        Exit For
                    End If
                Next
            End With

            ' Opens the selected row's AmpNo unchanged as the raw USB port; zero means the
            ' amplifier was free.
            Dim sts As ULong = COM_OpenRaw_Usb2(vPort, vSio)

            msgstr = ""
            If sts = 0 Then  'MOTOR使用中でない場合
                COM_SetTimeOutDefault()

                Dim sPortIdx As Int16 = 0 'usbの場合ポートは事実上１のみ

                If ChkDriverInfo(sPortIdx, aliveAmpProductNo, aliveAmpSerialNo) = True Then
                    If ChkUpdateNickName(msgstr) Then
                        Dim s As String = ModAmpInfo.ExchgNickNameStr
                        ' The selected grid row index doubles as the cache index, which holds
                        ' because the USB grid is never sorted.
                        PVT_aListSelectAmpInfo(selectpoint).AmpNickName = s
                        dvgSelectAmp.Rows(selectpoint).Cells(1).Value = ModAmpInfo.SetDispNickName(s)
                    End If
                Else
                    msgstr = rm.GetString("CommunicationFailed")
                End If
                COM_Close()
            ElseIf PTM AndAlso PTM = c Then    'マニュアル通信中(WriteLogOnly=True)
                If ChkUpdateNickName(msgstr) Then
                    Dim s As String = ModAmpInfo.ExchgNickNameStr
                    PVT_aListSelectAmpInfo(selectpoint).AmpNickName = s
                    dvgSelectAmp.Rows(selectpoint).Cells(1).Value = ModAmpInfo.SetDispNickName(s)
                    GLB_NickName = s
                    Panaterm.UpdCaption() 'GLB_NickNameはキャプション表示情報
                End If
            Else
                msgstr = rm.GetString("com_com_COM_Open_AppUsing")
            End If
            If msgstr <> "" Then
                MsgBox(msgstr, MsgBoxStyle.OkOnly, rm.GetString("FrmPortCom_FrmPortCom_GetNickNamePara_NG_Title"))
                Timer1.Enabled = True
            End If

            ' PTM and the heartbeat are restored only when both the saved and current PTM are
            ' nonzero.
            If c <> 0 And PTM <> 0 Then
                PTM = c
                Panaterm.SetHeartBeat(True)
            End If

        Catch ex As Exception
            COM_Close()
            If c <> 0 And PTM <> 0 Then
                PTM = c
                Panaterm.SetHeartBeat(True)
            End If
            GLB_CommType = GLB_CurrCommType
            GLB_CurrCommType = CommType
            vRestored = True
            Me.Close()
        Finally
            If Not vRestored Then
                GLB_CommType = GLB_CurrCommType
                GLB_CurrCommType = CommType
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Reads the nickname parameters. On stsOk it runs the nickname dialog and returns the dialog's
    ''' result. On a command error it shows its own message, leaves ErrMsg empty and returns False.
    ''' Any other status sets ErrMsg for the caller to show.
    ''' </summary>
    Private Function ChkUpdateNickName(ByRef ErrMsg As String) As Boolean
        Dim retSts As Boolean = False
        ErrMsg = ""
        Select Case ModAmpInfo.GetNickNamePara()
            Case ComResultStatus.stsOk
                Dim execRet As Boolean = FrmNickNameSetting.Exec()
                FrmNickNameSetting.Dispose()
                If execRet Then
                    retSts = True
                End If
            Case ComResultStatus.stsNG_CmdErr

                MsgBox(rm.GetString("FrmPortCom_FrmPortCom_GetNickNamePara_NG_Msg"), MsgBoxStyle.OkOnly, rm.GetString("FrmPortCom_FrmPortCom_GetNickNamePara_NG_Title"))
            Case Else
                ErrMsg = rm.GetString("CommunicationFailed")
        End Select
        Return retSts
    End Function

    ''' <summary>
    ''' Returns True only when ValidAxis gives back the same axis, both the product and serial reads
    ''' succeed, and they equal the row's values; the product is first passed through UTY_AstToNul.
    ''' </summary>
    Private Function ChkDriverInfo(ByVal axis As Short, ByRef product As String, ByVal serial As String) As Boolean
        Dim No As Byte
        Dim pAmpProductNo As String = ""
        Dim pAmpSerialNo As String = ""
        Dim rtn As Boolean = False

        If (ValidAxis(axis, No) = axis) AndAlso MSDA_RecvAmpProductNo(axis, pAmpProductNo) AndAlso MSDA_RecvAmpSerialNo(axis, pAmpSerialNo) Then
            ' A device serial of "00000000" counts as empty, so it matches a row whose serial cell
            ' is blank.
            If pAmpSerialNo = "00000000" Then pAmpSerialNo = ""
            If uty.UTY_AstToNul(pAmpProductNo) = product AndAlso pAmpSerialNo = serial Then
                rtn = True
            End If
        End If

        Return rtn

    End Function

End Class
End Namespace
