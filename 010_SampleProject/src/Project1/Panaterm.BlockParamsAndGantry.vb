' Prepares dlgBlockEditor from global tables, supplying its pin lists, block version and motor
' type, and hands it Func delegates for reading monitor data, reading, writing, saving and opening
' block parameters, and editing a block comment. Parameter values pass between three stores: the
' Params object the editor supplies, the GLB_GP_Para list and the GLB_user_data table. A read
' fills Params from GLB_GP_Para after a device receive. A RAM write copies Params into
' GLB_user_data before sending, a save copies Params into GLB_GP_Para before writing the file, and
' an open loads a file into the globals and rebuilds ParamsDic from them. The gantry pair at the
' end suspends the communication line and later tries to resume it.
Imports Minas6ToolComm

Namespace Project1
Partial Friend Class Panaterm
    Inherits Form

#Region "外部端子"
    ''' <summary>
    '''　外部端子を追加する
    ''' </summary>
    Public Sub AddPinsConfigs()
        ' Inclusive upper index for the loop below, so every entry of GLB_ExtSignal is visited
        ' once.
        Dim iGLB_ExtSignalMax As Integer = GLB_ExtSignalCount - 1
        Dim lLength As Integer
        Dim lCode As Integer
        Dim strKekka As String

        dlgBlockEditor.PinsConfigs.Clear()
        For lPinSpec = 0 To iGLB_ExtSignalMax Step 1
            ' Entries with an empty CommunicationSign are skipped, so positions in PinsConfigs do
            ' not match positions in GLB_ExtSignal.
            If GLB_ExtSignal(lPinSpec).Position.CommunicationSign <> "" Then
                Dim PinsConfig As New BlockEditor2.Model.PinsConfig
                PinsConfig.Name = GLB_ExtSignal(lPinSpec).Position.CommunicationSign
                PinsConfig.Symbol = GLB_ExtSignal(lPinSpec).Position.CommunicationName
                ' Indices at or above ExtInputSignal_Limit are outputs, and their mask bit counts
                ' from that limit. With a limit of 10, entry 12 becomes a DigitalOut with mask 4
                ' (bit 2), while entry 2 becomes a DigitalIn with the same mask 4.
                If lPinSpec >= ExtInputSignal_Limit Then
                    PinsConfig.Type = BlockEditor2.Model.PinsConfig.PinTypes.DigitalOut
                    PinsConfig.Mask = 1UI << (lPinSpec - ExtInputSignal_Limit)
                Else
                    PinsConfig.Type = BlockEditor2.Model.PinsConfig.PinTypes.DigitalIn
                    PinsConfig.Mask = 1UI << lPinSpec
                End If

                dlgBlockEditor.PinsConfigs.Add(PinsConfig)
            End If
        Next

        ' Glb0.GLB_PinNameSelection の MaxLength 取得
        lLength = GLB_PinNameSelection.Length - 1

        '-------------------------------------------------------------------------------
        ' 入力 のラベルとデータを設定
        '-------------------------------------------------------------------------------
        dlgBlockEditor.WatchPinsConfigs.Clear()
        ' Builds one input watch entry for each slot from 1 to MonitorIndex_MultiTurn. Slots past
        ' GLB_InPointCount still get an entry, filled with the invalid-code and not-defined texts,
        ' so the list length does not depend on how many inputs are defined.
        For lPinSpec = 1 To MonitorIndex_MultiTurn
            Dim PinsConfig As New BlockEditor2.Model.PinsConfig
            PinsConfig.Type = BlockEditor2.Model.PinsConfig.PinTypes.DigitalIn
            If lPinSpec > GLB_InPointCount Then
                ' Monitor Index(内部デジタル入力)
                '		定義数以降、無効化
                PinsConfig.Symbol = rm.GetString("FrmAssign_FrmAssign_m_InvalidatyCode")
                PinsConfig.Name = rm.GetString("FrmMonitor_FrmMonitor_NotDefined")	'未定義
            Else
                ' 結果を代入
                lCode = GLB_user_data(GLB_InPoint(lPinSpec - 1).ParamAssortment, GLB_InPoint(lPinSpec - 1).ParamNo)
                '------------------
                '  ﾃﾞｼﾞﾀﾙ入力端子ｺｰﾄﾞ
                '  bit0～7 = 端子指定
                '-----------------------
                ' 下位 8 ビットをマスクする
                lCode = lCode And &HFFI

                strKekka = ""
                ' The upper bound is inclusive, so GLB_PinDiSelectionPinCount is the last index
                ' searched rather than the number of entries.
                For lLoop = 0 To GLB_PinDiSelectionPinCount
                    ' A code can match either the A or the B value of a selection entry. Which one
                    ' matched picks the suffix text added to the symbol below.
                    If lCode = GLB_PinDiSelection(0, lLoop).ValueA _
                            Or lCode = GLB_PinDiSelection(0, lLoop).ValueB Then
                        PinsConfig.Symbol = GLB_PinDiSelection(0, lLoop).CommunicationSign
                        ' A zero code takes the symbol but leaves strKekka empty, so no A/B text
                        ' is chosen.
                        If lCode = 0 Then
                            Exit For
                        End If

                        If lCode = GLB_PinDiSelection(0, lLoop).ValueA Then
                            strKekka = rm.GetString("FrmAssign_FrmAssign_GetGridINData2_A_CONN")
                        Else
                            strKekka = rm.GetString("FrmAssign_FrmAssign_GetGridINData2_B_CONN")
                        End If
                        Exit For
                    End If
                Next lLoop
                ' Name stays at the not-defined text unless the symbol is found in
                ' GLB_PinNameSelection. Only a match renames the entry and adds the "_" suffix to
                ' the symbol.
                PinsConfig.Name = rm.GetString("FrmMonitor_FrmMonitor_NotDefined")	'未定義
                For lLoop = 0 To lLength
                    If GLB_PinNameSelection(lLoop).CommunicationSign = PinsConfig.Symbol Then
                        PinsConfig.Name = GLB_PinNameSelection(lLoop).CommunicationName
                        PinsConfig.Symbol &= "_" & strKekka
                        Exit For
                    End If
                Next lLoop
            End If
            dlgBlockEditor.WatchPinsConfigs.Add(PinsConfig)
        Next lPinSpec

        '-------------------------------------------------------------------------------
        ' 端子割り付けの出力機能選択
        '-------------------------------------------------------------------------------
        For lPinSpec = 1 To 6
            ' Output watch entries are fixed at six slots and are appended after the input
            ' entries, so WatchPinsConfigs holds all inputs first and then the six outputs. Slots
            ' past GLB_OutPointCount get the invalid placeholders.
            Dim PinsConfig As New BlockEditor2.Model.PinsConfig
            PinsConfig.Type = BlockEditor2.Model.PinsConfig.PinTypes.DigitalOut
            If lPinSpec > GLB_OutPointCount Then
                ' Monitor Index(内部デジタル出力)
                '		定義数以降、無効化
                PinsConfig.Symbol = rm.GetString("FrmAssign_FrmAssign_m_InvalidatyCode")
                PinsConfig.Name = rm.GetString("FrmMonitor_FrmMonitor_NotDefined")	'未定義
            Else
                ' 結果を代入
                lCode = GLB_user_data(GLB_OutPoint(lPinSpec - 1).ParamAssortment, GLB_OutPoint(lPinSpec - 1).ParamNo)
                '-----------------------
                '  出力端子
                '  bit0～7 = 端子指定
                '-------------------------------------
                ' 下位 8 ビットをマスクする
                lCode = lCode And &HFFI

                ' Outputs match a single Value, with no A/B distinction, and below only the name
                ' is filled in, with no suffix added to the symbol.
                For lLoop = 0 To GLB_PinDoSelectionPinCount
                    If lCode = GLB_PinDoSelection(0, lLoop).Value Then
                        PinsConfig.Symbol = GLB_PinDoSelection(0, lLoop).CommunicationSign
                        Exit For
                    End If
                Next lLoop
                PinsConfig.Name = rm.GetString("FrmMonitor_FrmMonitor_NotDefined") '未定義

                For lLoop = 0 To lLength
                    If GLB_PinNameSelection(lLoop).CommunicationSign = PinsConfig.Symbol Then
                        PinsConfig.Name = GLB_PinNameSelection(lLoop).CommunicationName
                        Exit For
                    End If
                Next lLoop
            End If
            dlgBlockEditor.WatchPinsConfigs.Add(PinsConfig)
        Next lPinSpec

    End Sub
#End Region

#Region "ブロック版数"
    ''' <summary>
    ''' ブロック版数設定
    ''' </summary>
    Public Sub SetBlockVersions()

        ' ブロックバージョン情報
        Dim lLoop As Integer = 0
        ' Last index of GLB_BlockVersionDef, used as the inclusive bound of the search.
        Dim lLength As Integer = GLB_BlockVersionDef.Count - 1
        ' Fallback result, used when the CPU version is inactive or no table row matches it.
        Dim iBlockVersionMax As Integer = GLB_BlockVersionMax
        Dim lBlockMain As Integer = 0
        Dim lBlockSub As Integer = 0

        '-----------------------------------------------------
        ' CPU版数(Main)とCPU版数(Sub)より
        ' 対応するブロック版数を取得する
        '-----------------------------------------------------
        If GLB_CpuVer(0).Active Then
            ' The first row whose BlockMain/BlockSub equal major/minor of GLB_CpuVer(0) decides
            ' the version. Later duplicate rows are never reached.
            For lLoop = 0 To lLength
                lBlockMain = GLB_BlockVersionDef(lLoop).BlockMain
                lBlockSub = GLB_BlockVersionDef(lLoop).BlockSub
                If lBlockMain = GLB_CpuVer(0).major And lBlockSub = GLB_CpuVer(0).minor Then
                    iBlockVersionMax = GLB_BlockVersionDef(lLoop).BlockVersion
                    Exit For
                End If
            Next
        End If
        ' 該当なしの場合は登録されているバージョンのMax値
        GLB_BlockVersion = iBlockVersionMax

        ' The chosen value is stored both in GLB_BlockVersion and in the dialog.
        ' SaveBlockParams_Sub later writes GLB_BlockVersion into the file header.
        dlgBlockEditor.BlockVersion = GLB_BlockVersion
    End Sub
#End Region

#Region "Motor Types"
    ''' <summary>
    ''' モータタイプ設定  LinearとRotationをサポート(BlockEditorで使用)
    ''' </summary>
    Public Sub SetMotroTypes()
        ' IndexOf with a String argument is a case-sensitive, culture-aware search, so only the
        ' upper-case "LINEAR" inside GLB_SeriesMei selects Linear. Any other series gets Rotation.
        If GLB_SeriesMei.IndexOf("LINEAR") >= 0 Then
            '--------------------------------------
            '  シリーズ名にリニアがある?
            '--------------------------------------
            dlgBlockEditor.MotorType = BlockEditor2.Model.BlockEditorManager.MotorTypes.Linear
        Else
            dlgBlockEditor.MotorType = BlockEditor2.Model.BlockEditorManager.MotorTypes.Rotation
        End If
    End Sub
#End Region

#Region "Monitor"
    ''' <summary>
    ''' Block editor データ読込サブルーチン。
    ''' </summary>
    Public Function ReadMonitorData() As Func(Of BlockEditor2.Model.MonitorData, Boolean)
        ' Returns ReadMonitorData_Sub as a delegate, so the holder of the Func can call it with a
        ' MonitorData to fill.
        Return AddressOf ReadMonitorData_Sub
    End Function

    ''' <summary>
    '''　データ読込処理
    ''' </summary>
    ''' <param name="mon_data">データを格納するクラス</param>
    ''' <returns>True: OK , False : NG</returns>
    Public Function ReadMonitorData_Sub(ByVal mon_data As BlockEditor2.Model.MonitorData) As Boolean
        Dim lRet As Boolean = False
        Dim SignalInData As UInt32 = 0
        Dim SignalOutData As UInt32 = 0
        Dim BlockNumber As Integer = 0

        ' The three locals receive the monitor result and are copied into mon_data only when the
        ' call returns True. On False, mon_data is left untouched and False is returned.
        If MSDA_cmd.MSDA_BlockMonitor(SignalInData, SignalOutData, BlockNumber) Then
            mon_data.SignalInData = SignalInData
            mon_data.SignalOutData = SignalOutData
            mon_data.BlockNumber = BlockNumber
            lRet = True
        End If
        Return lRet
    End Function
#End Region

#Region "Parameters"
    Public Function ReadBlockParams() As Func(Of BlockEditor2.Model.Params, Boolean)
        Return AddressOf ReadBlockParams_Sub
    End Function

    ''' <summary>
    ''' ブロックパラメータ読み込み処理
    ''' </summary>
    ''' <returns>True: OK , False : NG</returns>
    Public Function ReadBlockParams_Sub(ByVal p As BlockEditor2.Model.Params) As Boolean
        Dim lRet As Boolean = False

        ' Unless MSD_RecvOneParaAtr(3, 29) succeeds, nothing is received and False is returned
        ' with p unchanged.
        If MSD_RecvOneParaAtr(3, 29) Then
            ' 通信 OK
            If Not MSD_RecvGPParaBE() Then
                ' When the GP receive fails, every GP value is reset to "0" before False is
                ' returned, so no partial values remain in GLB_GP_Para.
                For lLoop As Integer = 0 To GLB_GP_ParaCount - 1
                    GLB_GP_Para(lLoop).Value = "0"
                Next lLoop
                Return False
            End If

            Dim iValue As Integer
            '-----------------------------------------------------
            '	上位装置インターフェース
            '-----------------------------------------------------
            If Not PMT_ChkAtr(3, 39, 128) Then
                ' Parameter 3/39 is passed on only when PMT_ChkAtr(3, 39, 128) returns False, and
                ' its value comes from GLB_user_data rather than GLB_GP_Para.
                iValue = GLB_user_data(3, 39)
                p.SetValue(3, 39, iValue)
            End If

            For lLoop As Integer = 0 To GLB_GP_ParaCount - 1
                ' CType converts the stored value to Integer and throws InvalidCastException if
                ' the value is not numeric text.
                iValue = CType(GLB_GP_Para(lLoop).Value, Integer)
                p.SetValue(GLB_GP_Para(lLoop).Assort, GLB_GP_Para(lLoop).No, iValue)
            Next lLoop
            lRet = True
        End If

        Return lRet
    End Function

    ''' <summary>
    ''' パラメータ書込関数デリゲート
    ''' </summary>
    Public Function WriteBlockParams() As Func(Of BlockEditor2.Model.Params, BlockEditor2.Model.Params.WriteTypes, Boolean)
        Return AddressOf WriteBlockParams_Sub
    End Function

    ''' <summary>
    ''' ブロックパラメータ書込
    ''' </summary>
    ''' <param name="p"></param>
    ''' <param name="type"></param>
    ''' <returns></returns>
    Public Function WriteBlockParams_Sub(ByVal p As BlockEditor2.Model.Params, ByVal type As BlockEditor2.Model.Params.WriteTypes) As Boolean
        Dim lRet As Boolean = False

        ' Only the RAM and EEP write types are handled. Any other type leaves lRet False.
        Select Case type
            Case BlockEditor2.Model.Params.WriteTypes.RAM
                '-------------------
                '   GP Params
                '-------------------
                For lLoop As Integer = 0 To GLB_GP_ParaCount - 1
                    ' All GP values are copied from p into GLB_user_data first, so that
                    ' MSD_SendGPParaBE sends the edited values.
                    Dim lAssort As Integer = GLB_GP_Para(lLoop).Assort
                    Dim lNo As Integer = GLB_GP_Para(lLoop).No
                    Dim iValue As Integer = p.GetValue(GLB_GP_Para(lLoop).Assort, GLB_GP_Para(lLoop).No)
                    GLB_user_data(lAssort, lNo) = iValue
                Next lLoop

                ' If the GP send fails, Exit Function returns the Boolean default, False, and the
                ' per-parameter sends below are skipped.
                If MSD_SendGPParaBE() Then
                    Dim tmp_user_data As New List(Of Para)
                    Dim lst As New List(Of BlockEditor2.Model.ParametersConfig)
                    ' GP（0..15)
                    lst = dlgBlockEditor.ParametersConfigs.FindAll(Function(x)
                                                                       Return x.Assort <= 15
                                                                   End Function)

                    For Each param As BlockEditor2.Model.ParametersConfig In lst
                        Dim lAssort As Integer = param.Assort
                        Dim lNo As Integer = param.No
                        tmp_user_data.Add(New Para With {.assortment = lAssort, .no = lNo, .Attrib = 0})

                        Dim iValue As Integer = p.GetValue(lAssort, lNo)
                        GLB_user_data(lAssort, lNo) = iValue
                        ' Parameters are sent in batches of eight. For 19 entries, two full
                        ' batches are sent inside the loop and the last three are sent after it. A
                        ' failed batch returns False, and batches already sent are not undone.
                        If tmp_user_data.Count = 8 Then
                            If MSDA_cmd.MSDA_SendUserPara(tmp_user_data.ToArray) = False Then
                                ' NG
                                Exit Function
                            End If
                            tmp_user_data.Clear()
                        End If
                    Next
                    If tmp_user_data.Count > 0 Then
                        If MSDA_cmd.MSDA_SendUserPara(tmp_user_data.ToArray) = False Then
                            Exit Function
                        End If
                    End If
                Else
                    Exit Function
                End If
                lRet = True

            Case BlockEditor2.Model.Params.WriteTypes.EEP
                ' The EEP type sends no values from p. It only issues the EEPROM write through
                ' WriteBlockParamEEP.
                lRet = WriteBlockParamEEP()
        End Select

        Return lRet

    End Function

    ''' <summary>
    ''' ブロックパラメータ EEPROM 書込
    ''' </summary>
    ''' <returns></returns>
    Private Function WriteBlockParamEEP() As Boolean
        Dim lRet As Boolean = False

        '----------------------------------------------
        '   EEPROM ﾗｲﾄ中
        '----------------------------------------------

        Dim bCheck As Boolean = False
        Dim strCheck As String = "通信エラー"
        Dim strKekka As String

        Dim lParam As Integer
        ' When MSD_check fails, the failure text is shown and False is returned before the lock is
        ' taken, so no unlock is needed on this path.
        If Not MSD_check(bCheck, strCheck) Then
            ' 通信 NG
            strKekka = rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_WriteEEPFail").ToString 'EEPROM への書き込みに失敗しました。
            UpdStat(strKekka)
            Return lRet
        End If

        ' COM_Lock(&H10) is paired with COM_UnLock(&H10) further down, which is reached after both
        ' the failure and the success branch.
        com.COM_Lock(&H10I)
        strKekka = rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_InWriteEEP").ToString 'EEPROMへの書き込み中・・・
        UpdStat(strKekka)
        '----------------------------------------------
        '  EEPライト
        '----------------------------------------------
        lParam = 3 'EEP Write
        ' On failure the status text is updated and a message box is shown as well. lRet stays
        ' False.
        If Not MSD_eeprom(lParam) Then
            strKekka = rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_WriteEEPFail").ToString 'EEPROM への書き込みに失敗しました。
            UpdStat(strKekka)
            MsgBox(rm.GetString("WritingEEPROM_ErrorMsg"))
        Else
            ' 成功メッセージ
            strKekka = rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_CompWriteEEP").ToString 'EEPROMへの書込みを完了。
            UpdStat(strKekka)

            lRet = True
        End If
        com.COM_UnLock(&H10I)
        Return lRet
    End Function

    ''' <summary>
    ''' パラメータ保存 デリゲート
    ''' </summary>
    Public Function SaveBlockParams() As Func(Of BlockEditor2.Model.Params, String, Boolean)
        Return AddressOf SaveBlockParams_Sub
    End Function

    ''' <summary>
    ''' ブロックパラメータ保存
    ''' </summary>
    ''' <param name="p"></param>
    ''' <param name="path"></param>
    ''' <returns></returns>
    Public Function SaveBlockParams_Sub(ByVal p As BlockEditor2.Model.Params, ByVal path As String) As Boolean
        Dim bRet As Boolean = False
        '------------------------------
        'Glb0.GLB_GP_Paraへ
        '　セーブする為バッファを初期化する
        '------------------------------
        For lLoop As Integer = 0 To GLB_GP_ParaCount - 1
            ' Copies each GP value from p into GLB_GP_Para, because FIL_SaveObjList writes the
            ' file from that list.
            Dim lValue As Integer = p.GetValue(GLB_GP_Para(lLoop).Assort, GLB_GP_Para(lLoop).No)
            GLB_GP_Para(lLoop).Value = lValue
        Next

        '-------------------------------------------------------------
        ' OBJデフォルトデータ生成
        ' Item2以降作成
        '-------------------------------------------------------------
        Dim res As Integer
        Dim x_strFileName As String 'remained only filename
        ' LastIndexOf returns -1 when the path has no backslash, so Substring(0) keeps the whole
        ' string. "dir\a.obj5" gives "a.obj5".
        res = path.LastIndexOf("\")
        x_strFileName = path.Substring(res + 1) 'filename added extension
        Dim x_csvReadName() As String

        ' Two header items are passed to the save routine: the bare file name, then the six-column
        ' header row built next.
        ReDim x_csvReadName(1)
        x_csvReadName(0) = x_strFileName
        x_csvReadName(1) = "Main-Index,Sub-Index," & rm.GetString("FrmPara_FrmPara_NameHeader") & "," & rm.GetString("FrmPara_FrmPara_ValueHeader") & "," & rm.GetString("FrmPara_FrmPara_AssortmentHeader") & "," & rm.GetString("FrmPara_FrmPara_NoHeader")

        Dim m_strMessage As String
        m_strMessage = ""
        ' The first line of the file carries the block version, so version 3 yields
        ' "ObjectMonitor,3".
        m_strMessage = "ObjectMonitor," & GLB_BlockVersion.ToString

        ' A named mutex is shared by every process that opens the same name, so saves from
        ' separate program instances take turns.
        Dim mt = New System.Threading.Mutex(False, "PANATERM BlockEditor2USerPRC")
        Dim owned As Boolean = False
        Try
            ' HeartBeat_WIFI doubles as a 1000 ms wait for the named mutex, which other processes
            ' can hold too. On timeout the file is not written and the function returns False.
            If (mt.WaitOne(HeartBeat_WIFI, False) = False) Then
                Return False
            End If
            ' The owned flag ensures ReleaseMutex is called only after a successful wait.
            ' ReleaseMutex on a mutex the thread does not own throws ApplicationException.
            owned = True
            '------------------------------------------------
            ' Windows7対応のエンコード設定
            ' En指定の場合、エンコードを変更する
            '------------------------------------------------
            If rm.GetString("EncordName").ToString <> "UTF-16" Then
                ' When the looked-up EncordName is not "UTF-16", the UI culture is switched to
                ' en-US for the duration of the save and then set back to culture.
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US", False)
                bRet = FIL_SaveObjList(path, m_strMessage, x_csvReadName, GLB_GP_Para, 6)
                System.Threading.Thread.CurrentThread.CurrentUICulture = culture
            Else
                bRet = FIL_SaveObjList(path, m_strMessage, x_csvReadName, GLB_GP_Para, 6)
            End If
        Finally
            If owned Then mt.ReleaseMutex()
            ' Close frees this process's handle to the mutex whether or not the wait succeeded.
            mt.Close()
        End Try
        Return bRet

    End Function

    ''' <summary>
    ''' Blockパラメータ開く
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>保留パラメータ処理</remarks>
    Public Function OpenBlockParams() As Func(Of BlockEditor2.Model.Params, String, Integer)
        Return AddressOf OpenBlockParams_Sub
    End Function

    ''' <summary>
    ''' Blockパラメータ開く
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>保留パラメータ処理</remarks>
    Public Function OpenBlockParams_Sub(ByVal p As BlockEditor2.Model.Params, ByVal path As String) As Integer
        ' Return codes are 0 on success, 2 when the series check fails, and 1 for every other
        ' failure: an empty path, a wrong extension, a failed receive or a failed load.
        Dim iRet As Integer = 1

        Dim DefFilVerTyp() As VerType
        Dim DefFilVerExtTyp() As VerTypeExt
        Dim DefFilMotMdl As MotType
        If path = "" Then
            Return iRet
        End If
        ' The literal "DefaultPath" is mapped to DefaultObjectData.obj5 under
        ' ini\def\<GLB_SeriesMei>. This route skips both the extension check and the series check.
        If path = "DefaultPath" Then
            Dim lpath As String = "ini\def\" & GLB_SeriesMei + "\DefaultObjectData.obj5"
            path = UTY_AppDataFullPath(lpath)
        ElseIf System.IO.Path.GetExtension(path) <> ".obj5" Then
            Return iRet
        Else
            If DefFil.Fil_SerieseCheck(path) = False Then
                iRet = 2
                Return iRet
            End If
        End If

        '----------------------------------------------
        '   接続された機種チェック
        '----------------------------------------------
        Dim paramValue As Integer
        Dim paramKey As Integer
        ' GP parameters are received only when com.PTM is non-zero. A failed receive returns 1
        ' before any global is changed.
        If com.PTM <> 0 Then
            If Not MSD_RecvGPParaBE() Then
                Return iRet
            End If
        End If

        ' Snapshots the CPU versions and motor model before they are cleared, so that a failed
        ' load can restore them.
        DefFilVerTyp = CType(GLB_CpuVer.Clone, VerType())
        DefFilVerExtTyp = CType(GLB_CpuVerExt.Clone, VerTypeExt())
        DefFilMotMdl = GLB_MotModel.Clone
        '-----------------------------------------------------
        '   版数クリア
        '-----------------------------------------------------
        For lmdx = 0 To 2
            ' Only the first three CPU version entries are cleared, while the extension loop runs
            ' inclusively up to GLB_CpuVerExtCount.
            GLB_CpuVer(lmdx).Initialize()
        Next lmdx
        For imdx = 0 To GLB_CpuVerExtCount
            GLB_CpuVerExt(imdx).Initialize()
        Next imdx
        GLB_MotModel.Initialize()

        Dim FILE_EnccordTyp As Boolean = False
        Dim Set_updown As Boolean = False
        ' If the load fails, the snapshots are copied back and 1 is returned, and p.ParamsDic is
        ' left as it was.
        If CsvFil.FIL_CSVLoadName(path, FILE_EnccordTyp, Set_updown, 6) = False Then
            '読込み失敗
            GLB_CpuVer = CType(DefFilVerTyp.Clone, VerType())
            GLB_CpuVerExt = CType(DefFilVerExtTyp.Clone, VerTypeExt())
            GLB_MotModel = DefFilMotMdl.Clone
            Return iRet
        End If
        'パラメータのデータ,属性を更新
        p.ParamsDic.Clear()
        '-----------------------------------------------------
        '	上位装置インターフェース
        '-----------------------------------------------------
        If Not PMT_ChkAtr(3, 39, 128) Then
            ' Keys are assortment times 256 plus number, so 3/39 becomes 768 + 39 = 807.
            ' Dictionary.Add throws ArgumentException if the same key is added again.
            paramKey = 3 * &H100 + 39
            paramValue = GLB_user_data(3, 39)
            p.ParamsDic.Add(paramKey, paramValue)
        End If
        For LoopCount = 0 To GLB_GP_ParaCount - 1
            paramKey = GLB_GP_Para(LoopCount).Assort * &H100 + GLB_GP_Para(LoopCount).No
            paramValue = CType(GLB_GP_Para(LoopCount).Value, Integer)
            p.ParamsDic.Add(paramKey, paramValue)
        Next LoopCount
        ' Success is reported only after ParamsDic has been rebuilt from GLB_user_data and
        ' GLB_GP_Para.
        iRet = 0
        Return iRet
    End Function

    ''' <summary>
    ''' ブロックコメント設定ダイアログ
    ''' </summary>
    Public Function BlockCommentSet() As Func(Of Boolean)
        Return AddressOf BlockCommentSet_Sub
    End Function
    ''' <summary>
    ''' ブロックコメント設定ダイアログ
    ''' </summary>
    ''' <returns></returns>
    Public Function BlockCommentSet_Sub() As Boolean
        Dim isOK As Boolean = False
        ' The dialog runs through Exec and is disposed before its outcome is checked. The result
        ' is read from the global GLB_OK rather than from the dialog object.
        Dim x_dlgREm As New FrmRem()
        x_dlgREm.Exec(CShort(6), rm.GetString("FrmPara_FrmPara_MnuHenSyuComment_Click_Comment"), rm.GetString("FrmPara_FrmPara_MnuHenSyuComment_Click_Send"))
        x_dlgREm.Dispose()
        If GLB_OK = True Then
            isOK = True
        End If
        Return isOK
    End Function

#End Region

#Region "Gantry Control"

    ''' <summary>
    ''' ガントリ用のデバイスのCOMライン解放
    ''' </summary>
    Private Sub SuspendDeviceForGantry()
        ' Besides calling CommunicationFail_forGantry, it shows the waiting picture and the wait
        ' status text.
        com.CommunicationFail_forGantry()
        Me.PicComWaiting.Visible = True
        Me.lblComStatus.Text = rm.GetString("Panaterm_lblComStatus_WAIT")
    End Sub

    ''' <summary>
    ''' ガントリ用のデバイスのCOMライン復帰
    ''' </summary>
    Public Sub ResumeDeviceForGantry()
        ' Runs the ComRetry tick handler once at once, without waiting for the timer.
        ' CommunicationResume_forGantry is called only if the ComRetry timer is still enabled
        ' after that call.
        ComRetry_Tick(Me.ComRetry, New EventArgs())
        If Me.ComRetry.Enabled Then
            com.CommunicationResume_forGantry()
        End If
    End Sub

#End Region
End Class
End Namespace
