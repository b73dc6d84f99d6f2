' Reads a sectioned definition file and hands each data block to a loader chosen by the block's
' group name. FIL_LoadName opens one StreamReaderEx and alternates between reading a group header
' and reading the commands inside that group. END closes the group, DATA carries a block number
' that is passed with the shared reader to the group's handler, and any other command aborts the
' load. Errors are trapped with On Error Resume Next and checked through Err.Number after each
' read. The DEFFILEParaLoaded and DEFFILEPosLoaded flags are cleared on entry and read only after
' a clean finish at DEF END, where they decide which status updates name this file as their
' source.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Text

Namespace Project1
Partial Module DefFil
    ''' <summary>
    ''' Returns True only when parsing reaches the DEF END group with no error pending. On any
    ''' failure it returns False, except when EndByError is True: it then shows two message boxes
    ''' and ends the whole program with End instead of returning. EncordChange selects the file's
    ''' text encoding.
    ''' </summary>
    Public Function FIL_LoadName(ByRef FName As String, Optional ByRef EndByError As Boolean = False, Optional ByRef EncordChange As Boolean = False) As Boolean
        ' One reader is shared by the group read, the command read, the block-number read and
        ' every handler, and each call advances it. The order of calls in this function must
        ' therefore follow the file's layout exactly.
        Dim DefFileDt As StreamReaderEx
        Dim DataGroupe As String
        Dim CommandName As String
        ' Holds the number from the most recent DATA line. It is shown in the progress text and in
        ' the failure message, so after an error it names the last block reached.
        Dim BlockNumber As Short
        Dim NumberOfBlock As Short
        ' Counts DATA lines across the whole file and is never reset when a new group starts.
        ' Being a Short, it starts at zero.
        Dim Cnt As Short


        ' Cleared so that if a failure happens before any command is read, the failure message
        ' shows an empty command rather than an undefined value.
        CommandName = ""
        ' Both flags start False on every call, so the status updates after the loop reflect only
        ' this load.
        DEFFILEParaLoaded = False
        DEFFILEPosLoaded = False
        ' Set to False before anything else so that every early Exit Function, and both failure
        ' paths, return False without assigning it again.
        FIL_LoadName = False
        ' Err.Clear stops an error left over from the caller from tripping the first check. Resume
        ' Next makes each failing statement set Err and carry on instead of throwing, which is why
        ' Err.Number is tested after every read below.
        Err.Clear() : On Error Resume Next

        ' A missing file is logged and returns False before the reader is created or the cursor is
        ' changed, so there is nothing to clean up.
        If Not My.Computer.FileSystem.FileExists(FName) Then
            FrmLog.log(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_NG").ToString & FName, 4)
            Exit Function
        End If

        ' With EncordChange, the encoding name comes from a looked-up string. Otherwise the file
        ' is read as UTF-16, which .NET resolves to little-endian Unicode.
        If EncordChange Then
            DefFileDt = New StreamReaderEx(FName, Encoding.GetEncoding(rm.GetString("EncordName").ToString))
        Else
            DefFileDt = New StreamReaderEx(FName, Encoding.GetEncoding("UTF-16"))
        End If
        ' Catches a failure from either GetEncoding (for example an unknown encoding name) or the
        ' reader's constructor. The cursor has not been changed yet, so returning here needs no
        ' restore.
        If Err.Number <> 0 Then
            FrmLog.log(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_NG").ToString & FName, 4)
            Exit Function
        End If

        FrmLog.log(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_OK").ToString & FName, 4)
        ' Every path out of the function after this point sets the cursor back to Default before
        ' returning.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
' Target of the GoTo jumps from the inner loop. Jumping here leaves the inner Do loop and restarts
' the outer While, so the next thing read is a group header.
RefileBlock:
        While True

            ' NumberOfBlock is passed on every group read. Reading the header here also positions
            ' the reader at that group's first command.
            DataGroupe = DEFFIL_GetDataGroupe(DefFileDt, NumberOfBlock, True)
            ' A failed header read leaves the loop with Err still set, so the check after the loop
            ' treats the whole load as failed. An error carried in by a GoTo also lands here if it
            ' is still set after this read.
            If Err.Number <> 0 Then
                Exit While
            Else
                FrmLog.log(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_DataGroup").ToString & DataGroupe, 1)
                ' DEF END is the only group name that ends the loop normally, and it must match
                ' the whole string exactly.
                If DataGroupe = "DEF END" Then
                    Exit While
                Else
                    ' Runs once per command line of the current group. It has no condition of its
                    ' own and is left only through one of the GoTo jumps.
                    Do While True '全行読み込み
                        ' The result decides the branch below: END, DATA or anything else.
                        CommandName = DEFFIL_GetCmd(DefFileDt)
                        If Err.Number <> 0 Then
                            GoTo RefileBlock
                        Else
                            ' END finishes the current group. Err is zero on this path, so the
                            ' jump simply reads the next header.
                            If CommandName = "END" Then
                                GoTo RefileBlock
                            Else
                                ' Each DATA line is followed by a block number, and then by
                                ' whatever the group's handler reads from the shared reader.
                                If CommandName = "DATA" Then '行データ
                                    ' Under Option Strict Off, the returned value is implicitly
                                    ' converted to Short. If it cannot fit, the conversion error
                                    ' sets Err, and the check below sends control back to the
                                    ' group read.
                                    BlockNumber = DEFFIL_GetVal(DefFileDt)
                                    ' Trace: Cnt rises 1, 2, … and on the 31st DATA line reaches
                                    ' 31, resets to 0, and shows "group:block". Because Cnt
                                    ' carries across groups, 20 DATA lines in one group plus 11 in
                                    ' the next trigger an update that names the second group.
                                    Cnt = Cnt + 1
                                    If Cnt > 30 Then
                                        Cnt = 0
                                        Panaterm.UpdStat(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_File").ToString & FName & rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Read").ToString & DataGroupe & ":" & BlockNumber)
                                        ' The bar's maximum is NumberOfBlock, which this function
                                        ' never assigns except by passing it to
                                        ' DEFFIL_GetDataGroupe. GLB_SelretiaDoEvents runs only once
                                        ' per update, so its cost stays at one call per 31 blocks.
                                        Panaterm.UpdPbar(BlockNumber, NumberOfBlock) : GLB_SelretiaDoEvents()
                                    End If
                                    ' Catches failures from the block-number read and from the
                                    ' status and progress updates just above.
                                    If Err.Number <> 0 Then
                                        GoTo RefileBlock
                                    Else
                                        ' Selects by exact match on the whole group name, so
                                        ' overlapping names such as POS PARA 16 and POS PARA 16
                                        ' MENU are distinct cases and their order does not matter.
                                        ' Each handler receives the reader positioned just after
                                        ' the block number, together with BlockNumber and True.
                                        Select Case DataGroupe
                                            Case "USB ENABLE"
                                                GetUSBENABLE(DefFileDt, BlockNumber, True)
                                            Case "WIFI ENABLE"
                                                GetWIFIENABLE(DefFileDt, BlockNumber, True)
                                            Case "PACKAGE REVISION"
                                                GetPACKAGEREVISION(DefFileDt, BlockNumber, True)
                                            Case "EXTENTION V5.0.4"
                                                GetEXTENTIONVER504(DefFileDt, BlockNumber, True)
                                            Case "EXTENTION V6.0.1"
                                                GetEXTENTIONVER601(DefFileDt, BlockNumber, True)
                                            Case "EXTENTION WIFI ENABLE"
                                                GetEXTENTIONWIFIENABLE(DefFileDt, BlockNumber, True)
                                            Case "EXTENTION WIFI VISIBLE"
                                                GetEXTENTIONWIFIVISIBLE(DefFileDt, BlockNumber, True)
                                            Case "EXTENTION V3.7"
                                                GetEXTENTIONVER37(DefFileDt, BlockNumber, True)
                                            Case "MOTOR MODEL"
                                                GetMOTORMODEL(DefFileDt, BlockNumber, True)
                                            Case "EXTENTION V3.5"
                                                GetEXTENTIONVER35(DefFileDt, BlockNumber, True)
                                            Case "EXTENTION V3.6"
                                                GetEXTENTIONVER36(DefFileDt, BlockNumber, True)
                                            Case "FREQ GRAPH CONDITION V3.5"
                                                GetFREQGRAPHCONDITION_V35(DefFileDt, BlockNumber, True)
                                            Case "POS PARA 16 MENU"
                                                GetPOSPARA16MENU(DefFileDt, BlockNumber, True)
                                            Case "POS PARA 32 MENU"
                                                GetPOSPARA32MENU(DefFileDt, BlockNumber, True)
                                            Case "POS PARA 16"
                                                GetPOSPARA16(DefFileDt, BlockNumber, True)
                                            Case "POS PARA 32"
                                                GetPOSPARA32(DefFileDt, BlockNumber, True)
                                            Case "STEP DATA"
                                                GetSTEPDATA(DefFileDt, BlockNumber, True)
                                            Case "POSITIONING COMBO"
                                                GetPOSITIONINGCOMBO(DefFileDt, BlockNumber, True)
                                            Case "HAKEI COMBO"
                                                GetHAKEICOMBO(DefFileDt, BlockNumber, True)
                                            Case "HAKEI BUTTON"
                                                GetHAKEIBUTTON(DefFileDt, BlockNumber, True)
                                            Case "MONITOR COMBO"
                                                GetMONITORCOMBO(DefFileDt, BlockNumber, True)
                                            Case "ABSOLUTE ENCORDER HANTEI"
                                                GetABSOLUTEENCORDERHANTEI(DefFileDt, BlockNumber, True)
                                            Case "ANALOG INPUT ADJUSTMENT"
                                                GetANALOGINPUTADJUSTMENT(DefFileDt, BlockNumber, True)
                                            Case "START POINT SEARCH"
                                                GetSTARTPOINTSEARCH(DefFileDt, BlockNumber, True)
                                            Case "AUTO GAIN TUNING"
                                                GetAUTOGAINTUNING(DefFileDt, BlockNumber, True)
                                            Case "DEF ENCODER"
                                                GetDEFENCODER(DefFileDt, BlockNumber, True)
                                            Case "FREQ GRAPH VIEW"
                                                GetFREQGRAPHVIEW(DefFileDt, BlockNumber, True)
                                            Case "FREQ GRAPH STAT"
                                                GetFREQGRAPHSTAT(DefFileDt, BlockNumber, True)
                                            Case "FREQ GRAPH CONDITION"
                                                GetFREQGRAPHCONDITION(DefFileDt, BlockNumber, True)
                                            Case "FREQ GRAPH DATA"
                                                GetFREQGRAPHDATA(DefFileDt, BlockNumber, True)
                                            Case "FREQ GRAPH REF"
                                                GetFREQGRAPHREF(DefFileDt, BlockNumber, True)
                                            Case "FFT GRAPH DATA"
                                                GetFFTGRAPHDATA(DefFileDt, BlockNumber, True)
                                            Case "FFT GRAPH REF"
                                                GetFFTGRAPHREF(DefFileDt, BlockNumber, True)
                                            Case "EXTENTION V3.0"
                                                GetEXTENTIONVER30(DefFileDt, BlockNumber, True)
                                            Case "MEASURE ITEM"
                                                GetMEASUREITEM(DefFileDt, BlockNumber, True)
                                            Case "EXTENTION V2.5"
                                                GetEXTENTIONVER25(DefFileDt, BlockNumber, True)
                                            Case "PARA COMMENT"
                                                GetPARACOMMENT(DefFileDt, BlockNumber, True)
                                            Case "WAVE COMMENT"
                                                GetWAVECOMMENT(DefFileDt, BlockNumber, True)
                                            Case "FREQ COMMENT"
                                                GetFREQCOMMENT(DefFileDt, BlockNumber, True)
                                            Case "STEP COMMENT"
                                                GetSTEPCOMMENT(DefFileDt, BlockNumber, True)
                                            Case "MODEL"
                                                GetMODEL(DefFileDt, BlockNumber, True)
                                            Case "CPU VER"
                                                GetCPUVER(DefFileDt, BlockNumber, True)
                                            Case "PARTICULAR APPLICATION"
                                                GetPARTICULARAPPLICATION(DefFileDt, BlockNumber, True)
                                            Case "VERSION"
                                                GetVERSION(DefFileDt, BlockNumber, True)
                                            Case "FILE VERSION"
                                                GetFILEVERSION(DefFileDt, BlockNumber, True)
                                            Case "WAVE GRAPH VERSION"
                                                GetWAVEGRAPHVERSION(DefFileDt, BlockNumber, True)
                                            Case "WAVE GRAPH STATUS"
                                                GetWAVEGRAPHSTATUS(DefFileDt, BlockNumber, True)
                                            Case "WAVE REF GRAPH STATUS"
                                                GetWAVEREFGRAPHSTATUS(DefFileDt, BlockNumber, True)
                                            Case "WAVE REF01 GRAPH STATUS"
                                                ' The numbered reference groups REF01 to REF10 map
                                                ' to the zero-based indexes 0 to 9. For example,
                                                ' WAVE REF03 GRAPH STATUS passes 2 and REF10 passes
                                                ' 9.
                                                GetWAVEREFGRAPHSTATUS_VER50(DefFileDt, BlockNumber, 0, True)
                                            Case "WAVE REF02 GRAPH STATUS"
                                                GetWAVEREFGRAPHSTATUS_VER50(DefFileDt, BlockNumber, 1, True)
                                            Case "WAVE REF03 GRAPH STATUS"
                                                GetWAVEREFGRAPHSTATUS_VER50(DefFileDt, BlockNumber, 2, True)
                                            Case "WAVE REF04 GRAPH STATUS"
                                                GetWAVEREFGRAPHSTATUS_VER50(DefFileDt, BlockNumber, 3, True)
                                            Case "WAVE REF05 GRAPH STATUS"
                                                GetWAVEREFGRAPHSTATUS_VER50(DefFileDt, BlockNumber, 4, True)
                                            Case "WAVE REF06 GRAPH STATUS"
                                                GetWAVEREFGRAPHSTATUS_VER50(DefFileDt, BlockNumber, 5, True)
                                            Case "WAVE REF07 GRAPH STATUS"
                                                GetWAVEREFGRAPHSTATUS_VER50(DefFileDt, BlockNumber, 6, True)
                                            Case "WAVE REF08 GRAPH STATUS"
                                                GetWAVEREFGRAPHSTATUS_VER50(DefFileDt, BlockNumber, 7, True)
                                            Case "WAVE REF09 GRAPH STATUS"
                                                GetWAVEREFGRAPHSTATUS_VER50(DefFileDt, BlockNumber, 8, True)
                                            Case "WAVE REF10 GRAPH STATUS"
                                                GetWAVEREFGRAPHSTATUS_VER50(DefFileDt, BlockNumber, 9, True)
                                            Case "WAVE GRAPH CONDITION"
                                                GetWAVEGRAPHCONDITION(DefFileDt, BlockNumber, True)
                                            Case "WAVE REF01 CONDITION"
                                                ' Uses the same mapping as the status groups above:
                                                ' the two-digit suffix minus one gives the index,
                                                ' from 0 for REF01 to 9 for REF10.
                                                GetWAVEGRAPHCONDITION_VER50_REF(DefFileDt, BlockNumber, 0, True)
                                            Case "WAVE REF02 CONDITION"
                                                GetWAVEGRAPHCONDITION_VER50_REF(DefFileDt, BlockNumber, 1, True)
                                            Case "WAVE REF03 CONDITION"
                                                GetWAVEGRAPHCONDITION_VER50_REF(DefFileDt, BlockNumber, 2, True)
                                            Case "WAVE REF04 CONDITION"
                                                GetWAVEGRAPHCONDITION_VER50_REF(DefFileDt, BlockNumber, 3, True)
                                            Case "WAVE REF05 CONDITION"
                                                GetWAVEGRAPHCONDITION_VER50_REF(DefFileDt, BlockNumber, 4, True)
                                            Case "WAVE REF06 CONDITION"
                                                GetWAVEGRAPHCONDITION_VER50_REF(DefFileDt, BlockNumber, 5, True)
                                            Case "WAVE REF07 CONDITION"
                                                GetWAVEGRAPHCONDITION_VER50_REF(DefFileDt, BlockNumber, 6, True)
                                            Case "WAVE REF08 CONDITION"
                                                GetWAVEGRAPHCONDITION_VER50_REF(DefFileDt, BlockNumber, 7, True)
                                            Case "WAVE REF09 CONDITION"
                                                GetWAVEGRAPHCONDITION_VER50_REF(DefFileDt, BlockNumber, 8, True)
                                            Case "WAVE REF10 CONDITION"
                                                GetWAVEGRAPHCONDITION_VER50_REF(DefFileDt, BlockNumber, 9, True)
                                            Case "WAVE GRAPH DATA"
                                                GetWAVEGRAPHDATA(DefFileDt, BlockNumber, True)
                                            Case "WAVE REF GRAPH DATA"
                                                GetWAVEREFGRAPHDATA(DefFileDt, BlockNumber, True)
                                            Case "WAVE REF01 GRAPH DATA"
                                                ' Uses the same suffix-minus-one index as the status
                                                ' and condition groups, so a reference's status,
                                                ' condition and data all share one index.
                                                GetWAVEREFGRAPHDATA_VER50(DefFileDt, BlockNumber, 0, True)
                                            Case "WAVE REF02 GRAPH DATA"
                                                GetWAVEREFGRAPHDATA_VER50(DefFileDt, BlockNumber, 1, True)
                                            Case "WAVE REF03 GRAPH DATA"
                                                GetWAVEREFGRAPHDATA_VER50(DefFileDt, BlockNumber, 2, True)
                                            Case "WAVE REF04 GRAPH DATA"
                                                GetWAVEREFGRAPHDATA_VER50(DefFileDt, BlockNumber, 3, True)
                                            Case "WAVE REF05 GRAPH DATA"
                                                GetWAVEREFGRAPHDATA_VER50(DefFileDt, BlockNumber, 4, True)
                                            Case "WAVE REF06 GRAPH DATA"
                                                GetWAVEREFGRAPHDATA_VER50(DefFileDt, BlockNumber, 5, True)
                                            Case "WAVE REF07 GRAPH DATA"
                                                GetWAVEREFGRAPHDATA_VER50(DefFileDt, BlockNumber, 6, True)
                                            Case "WAVE REF08 GRAPH DATA"
                                                GetWAVEREFGRAPHDATA_VER50(DefFileDt, BlockNumber, 7, True)
                                            Case "WAVE REF09 GRAPH DATA"
                                                GetWAVEREFGRAPHDATA_VER50(DefFileDt, BlockNumber, 8, True)
                                            Case "WAVE REF10 GRAPH DATA"
                                                GetWAVEREFGRAPHDATA_VER50(DefFileDt, BlockNumber, 9, True)
                                            Case "DEBUG STATE"
                                                GetDEBUGSTATE(DefFileDt, BlockNumber, True)
                                            Case "COM PORT"
                                                GetCOMPORT(DefFileDt, BlockNumber, True)
                                            Case "USB PORT"
                                                GetUSBPORT(DefFileDt, BlockNumber, True)
                                            Case "WIFI PORT"
                                                GetWIFIPORT(DefFileDt, BlockNumber, True)
                                            Case "MAX ITEM"
                                                GetMAXITEM(DefFileDt, BlockNumber, True)
                                            Case "PARA MENU"
                                                GetPARAMENU(DefFileDt, BlockNumber, True)
                                            Case "PARA TYPE"
                                                GetPARATYPE(DefFileDt, BlockNumber, True)
                                            Case "CTRL MODE MENU"
                                                GetCTRLMODEMENU(DefFileDt, BlockNumber, True)
                                            Case "ABSO MENU"
                                                GetABSOMENU(DefFileDt, BlockNumber, True)
                                            Case "IN MENU"
                                                GetINMENU(DefFileDt, BlockNumber, True)
                                            Case "OUT MENU"
                                                GetOUTMENU(DefFileDt, BlockNumber, True)
                                            Case "POS IN NAME"
                                                GetPOSINNAME(DefFileDt, BlockNumber, True)
                                            Case "POS OUT NAME"
                                                GetPOSOUTNAME(DefFileDt, BlockNumber, True)
                                            Case "USER DATA"
                                                GetUSERDATA(DefFileDt, BlockNumber, True)
                                            Case "ERROR DATA"
                                                GetERRORDATA(DefFileDt, BlockNumber, True)
                                            Case "WARNING DATA"
                                                GetWARNINGDATA(DefFileDt, BlockNumber, True)
                                            Case "AUTO MESSAGE"
                                                GetAUTOMESSAGE(DefFileDt, BlockNumber, True)
                                            Case "AUTO PARA"
                                                GetAUTOPARA(DefFileDt, BlockNumber, True)
                                            Case "GRAPH DATA"
                                                GetGRAPHDATA(DefFileDt, BlockNumber, True)
                                            Case "ALART"
                                                GetALART(DefFileDt, BlockNumber, True)
                                            Case "BIT NAME EXT"
                                                GetBITNAMEEXT(DefFileDt, BlockNumber, True)
                                            Case "DLL VERSION"
                                                GetDLLVERSION(DefFileDt, BlockNumber, True)
                                            Case "DEF MODEL"
                                                GetDEFMODEL(DefFileDt, BlockNumber, True)
                                            Case "FULL CLOSE ENABLE MODE"
                                                GetFCE_MODE(DefFileDt, BlockNumber, True)
                                            Case "JUNCTURE"
                                                GetJuncture(DefFileDt, BlockNumber, True)
                                            Case "IPADDRESS"
                                                ' The group name in the file (IPADDRESS, SERIES
                                                ' CODE, FRAME CODE) differs from the handler's name.
                                                ' When adding a case, match the text exactly as it
                                                ' appears in the file.
                                                GetIoTIPAddress(DefFileDt, BlockNumber, True)
                                            Case "SERIES CODE"
                                                GetSeriesType(DefFileDt, BlockNumber, True)
                                            Case "FRAME CODE"
                                                GetFrameType(DefFileDt, BlockNumber, True)
                                            Case "FFTTUNING DEFAULT"
                                                GetFFTTUNINGDEFAULT(DefFileDt, BlockNumber, True)
                                            ' An unknown group name is only logged, and no handler
                                            ' is called. The inner loop then reads the next
                                            ' command from wherever the reader stands.
                                            Case Else
                                                FrmLog.log(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Error").ToString & DataGroupe, 1)
                                        End Select
                                    End If
                                Else
                                    ' Any command other than END or DATA abandons the load through
                                    ' the abort path. That path closes the reader itself, since it
                                    ' skips the cleanup after the loop.
                                    GoTo RefileBlock2
                                End If
                                ' An error raised inside a handler sends control back to the group
                                ' read. If the error is still set after that read, the outer loop
                                ' exits and the load fails.
                                If Err.Number <> 0 Then GoTo RefileBlock
                            End If
                        End If
                    Loop
                End If
            End If
        End While

        ' Reached either after DEF END or after a failed group read. Under Resume Next, a failing
        ' Close or Dispose also sets Err, and the check below then counts it as a failed load.
        DefFileDt.Close() 'fermeture du fichier
        DefFileDt.Dispose()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' Any error still set at this point means the file was not fully parsed, so the status
        ' updates are skipped.
        If Err.Number <> 0 Then
            ' When EndByError is True, the first box is critical, the second lists the file,
            ' group, block and last command, and End then stops the program without returning to
            ' the caller.
            If EndByError Then
                MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_ReInstall").ToString, MsgBoxStyle.Critical, rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_CantExecute").ToString)
                ' These values are whatever the last successful reads left, so they point to the
                ' place in the file where parsing stopped.
                MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_File2").ToString & FName & rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Group").ToString & DataGroupe & rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Block").ToString & BlockNumber & rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Extension").ToString & CommandName, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_info").ToString)
                End
            End If
            ' Clears the error so the caller does not see it after a non-fatal failure. The
            ' function still returns False.
            Err.Clear()

        Else

            ' Runs only after a clean DEF END, and only if a handler set the flag during this
            ' load. It records the file as the parameter source.
            If DEFFILEParaLoaded Then
                Call pmt_Renamed.PMT_SetStat(Glb0.EnumParaSource.PSfile, "", FName)
            End If

            If DEFFILEPosLoaded Then
                ' Runs in the same way as the parameter update above, using the position flag and
                ' passing an empty second argument.
                Call ModPop.POP_SetStat(Glb0.EnumParaSource.PSfile, "")
            End If

            ' The only place the function returns True.
            FIL_LoadName = True
        End If
        ' Keeps the success path from falling through into the abort code below.
        Exit Function

' Reached only from the jump for an unexpected command. Err may be zero here, so this path does
' not test it.
RefileBlock2:
        DefFileDt.Close() 'fermeture du fichier
        DefFileDt.Dispose()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' Both branches show the same two messages. They differ only in that EndByError ends the
        ' program, while the other branch returns False to the caller.
        If EndByError Then
            MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_InstWelvarex").ToString, MsgBoxStyle.Critical, rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_CantExecute").ToString)
            MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_File2").ToString & FName & rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Group").ToString & DataGroupe & rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Block").ToString & BlockNumber & rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Extension").ToString & CommandName, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_info").ToString)
            End
        Else
            ' In this non-fatal case the user is still told about the unexpected command, and the
            ' caller then receives False.
            MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_InstWelvarex").ToString, MsgBoxStyle.Critical, rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_CantExecute").ToString)
            MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_File2").ToString & FName & rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Group").ToString & DataGroupe & rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Block").ToString & BlockNumber & rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Extension").ToString & CommandName, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_info").ToString)
        End If
        Exit Function

    End Function

End Module
End Namespace
