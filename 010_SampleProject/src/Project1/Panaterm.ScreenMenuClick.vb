' Routes display-related clicks from the menu form's buttons, the toolbar and the main menu to the
' window each one opens. It works in two stages inside one handler. First the sender's control
' name becomes a menu number, so a button, toolbar item and menu item for the same window share
' one path. Then that number picks a branch that runs the window's display check and shows and
' activates the form. Many branches depend on shared state: com.PTM equal to zero takes the
' offline path, and the HyoujiWait flag blocks a second entry into the slower loading branches
' while one is running.
Option Strict Off
Option Explicit On
Namespace Project1
Partial Friend Class Panaterm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Only Button, ToolStripMenuItem and ToolStripButton senders are recognised, and only by their
    ''' Name, so a control whose name is missing from the first Select Case does nothing.
    ''' </summary>
    Public Sub MnuHyouji_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        '=========================================================================
        '機能：表示関連メニュー及びボタンのイベント処理
        '返送：なし
        '=========================================================================
        Dim statusFlag As Boolean
        ' Filled, together with statusFlag, by MSDA_ExtStatus in the fit gain branch; statusFlag
        ' starts False, so it stays False if the call leaves it unchanged.
        Dim statusValue As Integer
        ' Menu number chosen from the sender's name; -1 marks an unknown sender and matches no
        ' branch of the second Select Case.
        Dim menuNo As Short = 0
        Dim senderName As String

        ' TypeName returns the exact runtime class name, so a subclass of Button or any other
        ' control type falls through to the empty name.
        If TypeName(eventSender) = "Button" Then
            senderName = CType(eventSender, Button).Name
        ElseIf TypeName(eventSender) = "ToolStripMenuItem" Then
            senderName = CType(eventSender, ToolStripMenuItem).Name
        ElseIf TypeName(eventSender) = "ToolStripButton" Then
            senderName = CType(eventSender, ToolStripButton).Name
        Else
            senderName = ""
        End If

        ' The first matching Case wins, so a name listed under two numbers would take the earlier
        ' one. Referencing My.Forms.FrmMenu here creates that form's default instance if it does
        ' not exist yet.
        Select Case senderName
            Case My.Forms.FrmMenu._CmdGo_1.Name, ToolStripButton1.Name, _MnuHyouji_1.Name
                menuNo = 1
            Case My.Forms.FrmMenu._CmdGo_2.Name, ToolStripButton2.Name, _MnuHyouji_2.Name
                menuNo = 2
            Case My.Forms.FrmMenu._CmdGo_3.Name, ToolStripButton3.Name, _MnuHyouji_3.Name
                menuNo = 3
            Case My.Forms.FrmMenu._CmdGo_5.Name, ToolStripButton5.Name, ToolStripMenuItem6.Name, _MnuHyouji_5.Name
                menuNo = 5
            Case My.Forms.FrmMenu._CmdGo_15.Name, ToolStripButton12.Name, _MnuHyouji_15.Name
                menuNo = 15
            ' Button 4 on the menu form pairs with ToolStripButton6, not ToolStripButton4, which
            ' belongs to number 12.
            Case My.Forms.FrmMenu._CmdGo_4.Name, ToolStripButton6.Name, _MnuHyouji_4.Name
                menuNo = 4
            Case My.Forms.FrmMenu._CmdGo_6.Name, ToolStripButton9.Name, ToolStripMenuItem5.Name, _MnuHyouji_6.Name
                menuNo = 6
            Case My.Forms.FrmMenu._CmdGo_9.Name, _MnuHyouji_9.Name
                menuNo = 9
            Case My.Forms.FrmMenu._CmdGo_10.Name, ToolStripButton10.Name, ToolStripMenuItem3.Name, _MnuHyouji_10.Name
                menuNo = 10
            Case My.Forms.FrmMenu._CmdGo_11.Name, ToolStripMenuItem1.Name, _MnuHyouji_11.Name
                menuNo = 11
            Case My.Forms.FrmMenu._CmdGo_12.Name, ToolStripButton4.Name, ToolStripMenuItem9.Name, _MnuHyouji_12.Name
                menuNo = 12
            Case My.Forms.FrmMenu._CmdGo_13.Name, ToolStripMenuItem4.Name, _MnuHyouji_13.Name
                menuNo = 13
            Case My.Forms.FrmMenu._CmdGo_14.Name, ToolStripMenuItem2.Name, _MnuHyouji_14.Name
                menuNo = 14
            Case My.Forms.FrmMenu._CmdGo_16.Name, ToolStripMenuItem8.Name, _MnuHyouji_16.Name
                menuNo = 16
            ' _MnuHyouji_0 has no button or toolbar counterpart; it only brings the menu form
            ' back.
            Case _MnuHyouji_0.Name
                menuNo = 0
            ' The controls numbered 7 map to menu number 17, which shows the welcome display at
            ' the end of the second Select Case; no sender produces 7 or 8.
            Case ToolStripButton7.Name, ToolStripMenuItem7.Name, _MnuHyouji_7.Name
                menuNo = 17
            Case My.Forms.FrmMenu._CmdGo_18.Name, ToolStripMenuItem10.Name, _MnuHyouji_18.Name
                menuNo = 18
            Case My.Forms.FrmMenu._CmdGo_19.Name, ToolStripMenuItem11.Name, _MnuHyouji_19.Name
                menuNo = 19
            Case ToolStripMenuItem18.Name, _MnuHyouji_26.Name
                menuNo = 26
            Case ToolStripMenuItem19.Name, _MnuHyouji_27.Name
                menuNo = 27
            Case My.Forms.FrmMenu._CmdGo_20.Name, ToolStripMenuItem12.Name, _MnuHyouji_20.Name
                menuNo = 20
            Case My.Forms.FrmMenu._CmdGo_21.Name, ToolStripMenuItem13.Name, _MnuHyouji_21.Name
                menuNo = 21
            Case My.Forms.FrmMenu._CmdGo_22.Name, ToolStripMenuItem14.Name, _MnuHyouji_22.Name
                menuNo = 22
            Case My.Forms.FrmMenu._CmdGo_23.Name, ToolStripMenuItem15.Name, _MnuHyouji_23.Name
                menuNo = 23
            Case My.Forms.FrmMenu._CmdGo_24.Name, ToolStripMenuItem16.Name, _MnuHyouji_24.Name
                menuNo = 24
            Case My.Forms.FrmMenu._CmdGo_25.Name, ToolStripMenuItem17.Name, _MnuHyouji_25.Name
                menuNo = 25
            Case ToolStripMenuItem20.Name, _MnuHyouji_28.Name
                menuNo = 28
            ' Names not listed above get -1, so the click is ignored.
            Case Else
                menuNo = -1
        End Select

        ' Most branches run their own display check first, and a False result leaves the window
        ' unopened. FormShow followed by Activate displays the form and then gives it focus,
        ' whether it was already open or not.
        Select Case menuNo
            Case 0
                FormShow(My.Forms.FrmMenu)
                My.Forms.FrmMenu.Activate()

            Case 1
                ' HyoujiWait is set before the slow work and cleared after it, so a second click
                ' arriving while this branch runs is ignored instead of starting a second load.
                If MnuHyouji_Click_Para_DispChk() AndAlso Not HyoujiWait Then
                    HyoujiWait = True
                    ' The parameter tree CSV must load before the parameter window opens. On
                    ' failure, the message names the definition file by replacing %FILE% in the
                    ' resource text with the path from GLB_GetDefFileName, and no form is shown.
                    If Not CsvFil.CSV_GetTreeData(Not Glb0.LoadF.ParameterTree, 0) Then
                        MsgBox(Replace(GLB15.rm.GetString("FrmPara_FrmPara_Load_CsvFile").ToString(), "%FILE%", Glb0.GLB_GetDefFileName(Glb0.DefFilePrm.ParameterTree, True)), MsgBoxStyle.OkOnly, GLB15.rm.GetString("ReadParameter").ToString())
                    Else
                        ' When FrmPara is not yet loaded, its data is prepared first: through
                        ' PMT_SetRTEXtoPara when GLB_RtexComFlg is set, otherwise through the
                        ' FrmPmtLoad dialog. A False result from either leaves the form closed.
                        If Not uty.UTY_IsLoad("FrmPara") Then
                            If Glb0.GLB_RtexComFlg Then
                                If pmt_Renamed.PMT_SetRTEXtoPara() Then
                                    FormShow(My.Forms.FrmPara)
                                    My.Forms.FrmPara.Activate()
                                End If
                            ElseIf My.Forms.FrmPmtLoad.Exec() Then
                                FormShow(My.Forms.FrmPara)
                                My.Forms.FrmPara.Activate()
                            End If
                        Else
                            FormShow(My.Forms.FrmPara)
                            My.Forms.FrmPara.Activate()
                        End If
                    End If
                    ' Cleared on both the success and the failure path, so later clicks are
                    ' accepted again.
                    HyoujiWait = False
                End If

            Case 2
                If MnuHyouji_Click_Monitor_DispChk() Then
                    FormShow(My.Forms.FrmMonitor)
                    My.Forms.FrmMonitor.Activate()
                End If

            Case 3
                If MnuHyouji_Click_Alarm_DispChk() Then
                    ' With com.PTM zero, the value the block editor and motor setup branches treat
                    ' as offline, the alarm window needs the parameter tree and a parameter set;
                    ' otherwise it is shown directly.
                    If com.PTM = 0 Then
                        If Not HyoujiWait Then
                            HyoujiWait = True
                            If Not CsvFil.CSV_GetTreeData(Not Glb0.LoadF.ParameterTree, 0) Then
                                MsgBox(Replace(GLB15.rm.GetString("FrmPara_FrmPara_Load_CsvFile").ToString(), "%FILE%", Glb0.GLB_GetDefFileName(Glb0.DefFilePrm.ParameterTree, True)), MsgBoxStyle.OkOnly, GLB15.rm.GetString("ReadParameter").ToString())
                            Else
                                If uty.UTY_IsLoad("FrmAlm") Then
                                    FormShow(My.Forms.FrmAlm)
                                    My.Forms.FrmAlm.Activate()
                                ElseIf Not uty.UTY_IsLoad("FrmPara") Then
                                    If pmt_Renamed.PMT_LoadSelectPara() Then
                                        FormShow(My.Forms.FrmPara)
                                        FormShow(My.Forms.FrmAlm)
                                        My.Forms.FrmAlm.Activate()
                                    End If
                                Else
                                    FormShow(My.Forms.FrmAlm)
                                    My.Forms.FrmAlm.Activate()
                                End If
                            End If
                            HyoujiWait = False
                        End If
                    Else
                        FormShow(My.Forms.FrmAlm)
                        My.Forms.FrmAlm.Activate()
                    End If
                End If

            Case 15
                ' An open FrmFitGain2 is reused only while GLB_FitGain2Call is set. Otherwise the
                ' flag is cleared and the other fit gain windows are looked for in the order
                ' FrmFitGain, FrmFitGain2Result, FrmFitGain2Load, before any new one is opened.
                If uty.UTY_IsLoad("FrmFitGain2") And Glb0.GLB_FitGain2Call Then
                    FormShow(My.Forms.FrmFitGain2)
                    My.Forms.FrmFitGain2.Activate()
                Else
                    Glb0.GLB_FitGain2Call = False
                    If uty.UTY_IsLoad("FrmFitGain") Then
                        FormShow(My.Forms.FrmFitGain)
                        My.Forms.FrmFitGain.Activate()
                    ElseIf uty.UTY_IsLoad("FrmFitGain2Result") Then
                        FormShow(My.Forms.FrmFitGain2Result)
                        My.Forms.FrmFitGain2Result.Activate()
                    ElseIf uty.UTY_IsLoad("FrmFitGain2Load") Then
                        FormShow(My.Forms.FrmFitGain2Load)
                        My.Forms.FrmFitGain2Load.Activate()
                    Else
                        ' Offline, only the result window is reachable, and only when
                        ' FitGain2_DispChk returns 1 and LoadFunction_Sub succeeds.
                        If com.PTM = 0 Then
                            If MnuHyouji_Click_FitGain2_DispChk() = 1 AndAlso CsvFil.LoadFunction_Sub("") Then
                                FormShow(My.Forms.FrmFitGain2Result)
                                My.Forms.FrmFitGain2Result.Activate()
                            End If
                        ElseIf MSDA_cmd.MSDA_ExtStatus(0, 1, statusFlag, statusValue) Or com.COM_Err(128) Then
                            ' A False statusFlag goes to the first fit gain window. A True one
                            ' asks FitGain2_DispChk: 0 falls back to FrmFitGain, 1 opens
                            ' FrmFitGain2Load, and any other value opens nothing.
                            If Not statusFlag Then
                                If MnuHyouji_Click_FitGain_DispChk() Then
                                    FormShow(My.Forms.FrmFitGain)
                                    My.Forms.FrmFitGain.Activate()
                                End If
                            Else
                                Select Case MnuHyouji_Click_FitGain2_DispChk()
                                    Case 0
                                        If MnuHyouji_Click_FitGain_DispChk() Then
                                            FormShow(My.Forms.FrmFitGain)
                                            My.Forms.FrmFitGain.Activate()
                                        End If
                                    Case 1
                                        FormShow(My.Forms.FrmFitGain2Load)
                                        My.Forms.FrmFitGain2Load.Activate()
                                End Select
                            End If
                        End If
                    End If
                End If

            Case 5
                If MnuHyouji_Click_Gadj_DispChk() Then
                    FormShow(My.Forms.FrmGadj)
                    My.Forms.FrmGadj.Activate()
                End If

            Case 4
                If MnuHyouji_Click_Graph_DispChk() Then
                    FormShow(My.Forms.FrmGraph)
                    My.Forms.FrmGraph.Activate()
                End If

            Case 6
                If MnuHyouji_Click_FFT_DispChk() Then
                    FormShow(My.Forms.FrmFft)
                    My.Forms.FrmFft.Activate()
                End If

            Case 18
                If MnuHyouji_Click_Objm_DispChk() Then
                    ' The FrmObjLoad dialog must succeed only when FrmObjectMonitor is not already
                    ' loaded; an open one is just brought forward.
                    If Not uty.UTY_IsLoad("FrmObjectMonitor") Then
                        If My.Forms.FrmObjLoad.Exec() Then
                            FormShow(My.Forms.FrmObjectMonitor)
                            My.Forms.FrmObjectMonitor.Activate()
                        End If
                    Else
                        FormShow(My.Forms.FrmObjectMonitor)
                        My.Forms.FrmObjectMonitor.Activate()
                    End If
                End If

            Case 19
                ' Same re-entry guard as the parameter branch. The same display check also serves
                ' case 26, receiving 26 there and 19 here.
                If MnuHyouji_Click_Blke_DispChk(menuNo) AndAlso Not HyoujiWait Then
                    HyoujiWait = True
                    If Not uty.UTY_IsLoad("FrmBlockEditor") Then
                        If My.Forms.FrmBlkLoad.Exec() Then
                            FormShow(My.Forms.FrmBlockEditor)
                            My.Forms.FrmBlockEditor.Activate()
                        End If
                    Else
                        FormShow(My.Forms.FrmBlockEditor)
                        My.Forms.FrmBlockEditor.Activate()
                    End If
                    HyoujiWait = False
                End If

            Case 26
                If MnuHyouji_Click_Blke_DispChk(menuNo) Then
                    ' com.PTM zero starts the editor offline, any other value online.
                    Dim blockConnState As BlockEditor2.Model.BlockEditorManager.ConnectionState
                    If com.PTM = 0 Then
                        blockConnState = BlockEditor2.Model.BlockEditorManager.ConnectionState.Offline
                    Else
                        blockConnState = BlockEditor2.Model.BlockEditorManager.ConnectionState.Online
                    End If
                    If Not HyoujiWait Then
                        HyoujiWait = True
                        ' A hidden editor is prepared from scratch. FrmBlkLoad.Exec2 must succeed,
                        ' then the shared manager instance is kept in dlgBlockEditor and given the
                        ' values built by ReadMonitorData and the other builder functions. The
                        ' configuration calls follow, and Start comes last.
                        If Not BlockEditor2.Model.BlockEditorManager.Instance.IsWindowVisible Then
                            If My.Forms.FrmBlkLoad.Exec2() Then
                                dlgBlockEditor = BlockEditor2.Model.BlockEditorManager.Instance
                                dlgBlockEditor.PANATERM6ReadMonitorData = ReadMonitorData()
                                dlgBlockEditor.PANATERM6ReadParams = ReadBlockParams()
                                dlgBlockEditor.PANATERM6WriteParams = WriteBlockParams()
                                dlgBlockEditor.PANATERM6SaveParams = SaveBlockParams()
                                dlgBlockEditor.PANATERM6OpenParams = OpenBlockParams()
                                dlgBlockEditor.PANATERM6CommentSet = BlockCommentSet()
                                AddParametersConfigs()
                                AddPinsConfigs()
                                SetBlockVersions()
                                SetMotroTypes()
                                ' ReadFrom selects the start type FromAmp, FromFile or
                                ' FromDefault; a value outside these three leaves the editor
                                ' unstarted.
                                Select Case Glb0.GLB_Blk_Status.ReadFrom
                                    Case Glb0.BlkSet.toAmp
                                        dlgBlockEditor.Start(BlockEditor2.Model.BlockEditorManager.StartTypes.FromAmp, blockConnState)
                                    Case Glb0.BlkSet.toFile
                                        dlgBlockEditor.Start(BlockEditor2.Model.BlockEditorManager.StartTypes.FromFile, blockConnState)
                                    Case Glb0.BlkSet.toDef
                                        dlgBlockEditor.Start(BlockEditor2.Model.BlockEditorManager.StartTypes.FromDefault, blockConnState)
                                End Select
                            End If
                        Else
                            ' A visible editor is only brought forward, through the instance
                            ' stored when it was last started.
                            dlgBlockEditor.Activate()
                        End If
                        HyoujiWait = False
                    End If
                End If

            Case 27
                If MnuHyouji_Click_Gantry_DispChk() Then
                    ' A Device describing the drive is built for the gantry tool; offline it
                    ' carries only the product and the port number.
                    Dim gantryDevice As New Minas6Tools.Common.Device()
                    ModGantry.InitGantry()
                    Dim regexText As String = ""
                    If Glb0.GLB_ComType IsNot Nothing Then
                        ' regexText stays empty when GLB_ComType is Nothing or when Array.IndexOf
                        ' finds no element equal to GLB_SeriesMei.
                        Dim comTypeIndex As Integer = Array.IndexOf(Glb0.GLB_ComType, Glb0.GLB_SeriesMei)
                        If comTypeIndex <> -1 Then
                            regexText = Glb0.GLB_ComType(comTypeIndex).regexp
                        End If
                    End If
                    Dim product As New Minas6Tools.Common.Product With {.GantrySupport = True, .Name = Glb0.GLB_SeriesMei, .RegexString = regexText}
                    gantryDevice.Product = product
                    gantryDevice.UsbNo = com.GLB_Port
                    Dim isConnected As Boolean = False
                    ' Device identity, turn data and CPU versions are filled only online, and
                    ' isConnected records that for the suspend and resume calls below.
                    If com.PTM <> 0 Then
                        gantryDevice.Model = uty.UTY_AstToNul(Glb0.GLB_KiSyuMei)
                        gantryDevice.Serial = Glb0.GLB_SerialNo
                        isConnected = True
                        gantryDevice.NickName = Glb0.GLB_NickName
                        ' Single-turn data comes from amplifier entry 9 and multi-turn data from
                        ' MonitorIndex_MultiTurn; CInt raises an exception if a value cannot be
                        ' converted to an Integer.
                        gantryDevice.SingleTurnData = CInt(Glb0.GLB_Amplifier(9).Value)
                        gantryDevice.MultiTurnData = CInt(Glb0.GLB_Amplifier(MonitorIndex_MultiTurn).Value)
                        ' GLB_Model 26 with GLB_DefVerNameCount above -1 takes versions from the
                        ' extended table, entries 0 and 2. Otherwise each version is built from
                        ' the plain table's entries 0 and 1 as major, a dot and minor padded to
                        ' two digits, so major 1, minor 5 gives "1.05".
                        If Glb0.GLB_Model = 26 And Glb0.GLB_DefVerNameCount > -1 Then
                            gantryDevice.CPU1Version = Glb0.GLB_CpuVerExt(0).Version
                            gantryDevice.CPU1Revision = Glb0.GLB_CpuVerExt(0).Revision
                            gantryDevice.CPU2Version = Glb0.GLB_CpuVerExt(2).Version
                            gantryDevice.CPU2Revision = Glb0.GLB_CpuVerExt(2).Revision
                        Else
                            gantryDevice.CPU1Version = Glb0.GLB_CpuVer(0).major & "." & Glb0.GLB_CpuVer(0).minor.ToString("00")
                            gantryDevice.CPU1Revision = Glb0.GLB_CpuVer(0).revision.ToString()
                            gantryDevice.CPU2Version = Glb0.GLB_CpuVer(1).major & "." & Glb0.GLB_CpuVer(1).minor.ToString("00")
                            gantryDevice.CPU2Revision = Glb0.GLB_CpuVer(1).revision.ToString()
                        End If
                    End If
                    ' The device is suspended only while connected, just before StartGantry, and
                    ' resumed once StartGantry returns.
                    If isConnected Then
                        SuspendDeviceForGantry()
                    End If
                    ModGantry.StartGantry(gantryDevice)
                    If isConnected Then
                        ResumeDeviceForGantry()
                    End If
                End If

            Case 23
                ' AndAlso skips the diagnosis display check entirely when com.PTM is zero, so this
                ' window opens only online.
                If com.PTM <> 0 AndAlso MnuHyouji_Click_Diag_DispChk() Then
                    FormShow(My.Forms.FrmDtrDiag)
                    My.Forms.FrmDtrDiag.Activate()
                End If

            Case 24
                If MnuHyouji_Click_Rtex_DispChk() Then
                    ' Offline, the RTEX data comes from PMT_LoadSelectPara_RTEX; online, it comes
                    ' from MSD_RecvPara. A failure in either leaves the handler at once without
                    ' showing FrmRtexCom.
                    If com.PTM = 0 Then
                        If Not pmt_Renamed.PMT_LoadSelectPara_RTEX() Then
                            Exit Sub
                        End If
                    Else
                        Dim dataIndex As Integer = 0
                        If Not msd_cmd.MSD_RecvPara(True) Then
                            Exit Sub
                        End If
                        ' The form field is set before FormShow, with dataIndex passed as 0, so
                        ' the value is in place when the window is displayed.
                        My.Forms.FrmRtexCom.fCompCycleCmd = msd_cmd.MSD_GetRTEXComData(dataIndex, 1)
                    End If
                    FormShow(My.Forms.FrmRtexCom)
                    My.Forms.FrmRtexCom.Activate()
                End If

            Case 20
                If MnuHyouji_Click_Prgm_DispChk() Then
                    FormShow(My.Forms.FrmProgMonitor)
                    My.Forms.FrmProgMonitor.Activate()
                End If

            Case 21
                If MnuHyouji_Click_Blkm_DispChk() Then
                    FormShow(My.Forms.FrmBlockMonitor)
                    My.Forms.FrmBlockMonitor.Activate()
                End If

            Case 22
                If MnuHyouji_Click_Bate_DispChk() Then
                    FormShow(My.Forms.FrmBatteryRefresh)
                    My.Forms.FrmBatteryRefresh.Activate()
                End If

            Case 9
                ' Number 9 only runs AllClose with that number and opens nothing.
                AllClose(menuNo)

            Case 10
                ' Online, the assignment window opens after its check alone; offline, OrElse makes
                ' PMT_LoadSelectPara run, and it must succeed.
                If MnuHyouji_Click_Assign_DispChk() AndAlso (com.PTM <> 0 OrElse pmt_Renamed.PMT_LoadSelectPara()) Then
                    FormShow(My.Forms.FrmAssign)
                    My.Forms.FrmAssign.Activate()
                End If

            Case 11
                If MnuHyouji_Click_Trbl_DispChk() Then
                    ' Same shape as the alarm branch: offline needs the parameter tree and, if
                    ' FrmPara is closed, a selected parameter set that opens FrmPara ahead of
                    ' FrmTrbl.
                    If com.PTM = 0 Then
                        If Not HyoujiWait Then
                            HyoujiWait = True
                            If Not CsvFil.CSV_GetTreeData(Not Glb0.LoadF.ParameterTree, 0) Then
                                MsgBox(Replace(GLB15.rm.GetString("FrmPara_FrmPara_Load_CsvFile").ToString(), "%FILE%", Glb0.GLB_GetDefFileName(Glb0.DefFilePrm.ParameterTree, True)), MsgBoxStyle.OkOnly, GLB15.rm.GetString("ReadParameter").ToString())
                            Else
                                If uty.UTY_IsLoad("FrmTrbl") Then
                                    FormShow(My.Forms.FrmTrbl)
                                    My.Forms.FrmTrbl.Activate()
                                ElseIf Not uty.UTY_IsLoad("FrmPara") Then
                                    If pmt_Renamed.PMT_LoadSelectPara() Then
                                        FormShow(My.Forms.FrmPara)
                                        FormShow(My.Forms.FrmTrbl)
                                        My.Forms.FrmTrbl.Activate()
                                    End If
                                Else
                                    FormShow(My.Forms.FrmTrbl)
                                    My.Forms.FrmTrbl.Activate()
                                End If
                            End If
                            HyoujiWait = False
                        End If
                    Else
                        FormShow(My.Forms.FrmTrbl)
                        My.Forms.FrmTrbl.Activate()
                    End If
                End If

            Case 12
                ' An open tuning or tuning-setting window is brought forward without rerunning the
                ' checks. FrmSelretia is reached through Glb0.m_FrmSelretia, not the default instance.
                If uty.UTY_IsLoad("FrmSelretia") Then
                    FormShow(Glb0.m_FrmSelretia)
                    Glb0.m_FrmSelretia.Activate()
                ElseIf uty.UTY_IsLoad("FrmSelretiaSetting") Then
                    FormShow(My.Forms.FrmSelretiaSetting)
                    My.Forms.FrmSelretiaSetting.Activate()
                ElseIf MnuHyouji_Click_Selretia_DispChk() Then
                    If Glb0.GLB_CommType = Glb0.EnumCommType.usewifi Then
                        MsgBox(GLB15.rm.GetString("FrmSelretia_FrmSelretia_Warning").ToString(), MsgBoxStyle.OkOnly, GLB15.rm.GetString("FrmSelretia_FrmSelretia_Warning_Title").ToString())
                    End If
                    ' The execution right is requested and stored in GLB_ExecutionRight before
                    ' CheckActivateAtCom receives the menu button's caption. FrmSelretiaSetting
                    ' opens only if MSD_Selretia_Kidou_Check returns True, given this tool's two
                    ' resource messages.
                    Glb0.GLB_ExecutionRight = MSDA_cmd.MSDA_ExecutionRight(True)
                    CheckActivateAtCom(My.Forms.FrmMenu.CmdGo(12).Text)
                    If msd_cmd.MSD_Selretia_Kidou_Check(True, GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_Selretia"), GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_SelretiaExclusionError")) Then
                        FormShow(My.Forms.FrmSelretiaSetting)
                        My.Forms.FrmSelretiaSetting.Activate()
                    End If
                End If

            Case 13
                If MnuHyouji_Click_Aadj_DispChk() Then
                    FormShow(My.Forms.FrmAadj)
                    My.Forms.FrmAadj.Activate()
                End If

            Case 14
                ' Same sequence as case 12 without the Wi-Fi warning, using button 14's caption
                ' and the FrmSpsr resource strings; an open FrmSpsr is brought forward without any
                ' checks.
                If uty.UTY_IsLoad("FrmSpsr") Then
                    FormShow(My.Forms.FrmSpsr)
                    My.Forms.FrmSpsr.Activate()
                ElseIf MnuHyouji_Click_Spsr_DispChk() Then
                    Glb0.GLB_ExecutionRight = MSDA_cmd.MSDA_ExecutionRight(True)
                    CheckActivateAtCom(My.Forms.FrmMenu.CmdGo(14).Text)
                    If msd_cmd.MSD_Selretia_Kidou_Check(True, GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_Spsr"), GLB15.rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_SpsrExclusionError")) Then
                        FormShow(My.Forms.FrmSpsr)
                        My.Forms.FrmSpsr.Activate()
                    End If
                End If

            Case 16
                If MnuHyouji_Click_Wizard_DispChk() Then
                    FormShow(My.Forms.FrmWizard)
                    My.Forms.FrmWizard.Activate()
                End If

            Case 25
                If MnuHyouji_Click_Mppe_DispChk() Then
                    FormShow(My.Forms.FrmMppeCopy)
                    My.Forms.FrmMppeCopy.Activate()
                End If

            Case 28
                If MnuHyouji_Click_Moas_DispChk() Then
                    ' As in case 26, com.PTM zero selects the offline connection state.
                    Dim setupConnState As MotorAutoSetup.Model.ServoAmp.ConnectionState
                    If com.PTM = 0 Then
                        setupConnState = MotorAutoSetup.Model.ServoAmp.ConnectionState.Offline
                    Else
                        setupConnState = MotorAutoSetup.Model.ServoAmp.ConnectionState.Online
                    End If
                    ' A hidden setup window is initialised and started, so InitMotorAutoSetup runs
                    ' before each new start; a visible one is only activated.
                    If Not ModMotorAutoSetup.IsWindowVisible() Then
                        ModMotorAutoSetup.InitMotorAutoSetup()
                        ModMotorAutoSetup.StartMotorAutoSetup(setupConnState)
                    Else
                        ModMotorAutoSetup.Activate()
                    End If
                End If

            Case 17
                ' Number 17, reached from the controls numbered 7, shows the welcome display with
                ' False as its argument.
                dsp_welcome(False)
        End Select
    End Sub
End Class
End Namespace
