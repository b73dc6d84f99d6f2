' Loads a definition file of named data groups into program state, reading it as group headers,
' each followed by DATA blocks and closed by END, until a DEF END group. FIL_LoadName_EN opens the
' file with the encoding named by the EncordName resource. For each DATA block it hands the shared
' reader and the block number to a per-group reader chosen by group name, then expects the next
' command. Errors are trapped with On Error Resume Next and tested through Err.Number after each
' step. On success it records the file as the parameter or position source when the corresponding
' flags were set during the load; a failure either returns False or, with EndByError set, shows
' messages and ends the application.
Option Explicit On

Imports System.IO

Namespace Project1
Partial Module DefFil

    ''' <summary>
    ''' Returns True only when the file is read up to DEF END with no error recorded. FName and
    ''' EndByError are only read here, although both are ByRef.
    ''' </summary>
    Public Function FIL_LoadName_EN(ByRef FName As String, Optional ByRef EndByError As Boolean = False) As Boolean
        Dim CmdName As String = ""
        Dim BlocNum As Short = 0
        Dim DataNum As Short = 0
        Dim ReadStr As StreamReaderEx
        Dim DataGroup As String
        Dim TmpVal As Short

        ' Both flags are cleared first so that, after the load, they describe only this file; the
        ' success branch reads them to decide which source status to update.
        DEFFILEParaLoaded = False
        DEFFILEPosLoaded = False
        FIL_LoadName_EN = False

        Err.Clear()
        ' With Resume Next a failing statement does not throw, and execution moves on. Each
        ' reading step is therefore followed by an Err.Number test, and an error from an untested
        ' statement is carried to the next test.
        On Error Resume Next

        ' A missing file is only logged at level 4 and returns False; no message box is shown and
        ' the application is not ended, whatever EndByError says.
        If My.Computer.FileSystem.FileExists(FName) = False Then
            My.Forms.FrmLog.log(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_NG").ToString() + FName, 4)
            FIL_LoadName_EN = False
            Exit Function
        End If
        ' The encoding name comes from resources. If it is unknown, or the file cannot be opened,
        ' the constructor fails, Err is set, and the function logs the same NG text and returns
        ' False.
        ReadStr = New StreamReaderEx(FName, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString()))
        If Err.Number Then
            My.Forms.FrmLog.log(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_NG").ToString() + FName, 4)
            Exit Function
        End If

        My.Forms.FrmLog.log(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_OK").ToString() + FName, 4)

        ' The wait cursor is restored on both later exits, ResumeEnd and FormatError. The early
        ' exits above never set it, so they do not need to restore it.
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
ResumeRead:
        Do While True
            ' Each pass of the outer loop reads one group header. An error here, including one
            ' still recorded when control jumps back to ResumeRead, leaves the outer loop and is
            ' treated as a failed load at ResumeEnd.
            DataGroup = DEFFIL_GetDataGroupe(ReadStr, BlocNum, True)
            If Err.Number Then Exit Do
            My.Forms.FrmLog.log(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_DataGroup").ToString + DataGroup, 1)
            ' DEF END is the only way the outer loop ends without an error.
            If DataGroup = "DEF END" Then Exit Do
            ' Reads the commands of the current group one at a time until END closes the group.
            Do While True
                CmdName = DEFFIL_GetCmd(ReadStr)
                ' GoTo does not clear Err, so an error recorded here is seen again by the check
                ' after the next header read.
                If Err.Number Then GoTo ResumeRead
                ' END closes the group and returns to reading the next header. For example, a PARA
                ' MENU header followed by DATA 1, DATA 2 and END dispatches two blocks and then
                ' reads the next group name.
                If CmdName = "END" Then GoTo ResumeRead
                ' Any other command, such as a misspelled keyword, goes to FormatError, which
                ' always shows messages.
                If CmdName <> "DATA" Then GoTo FormatError

                ' DataNum is the number following DATA. It is passed to the group reader and also
                ' appears in the status text and in the error messages.
                DataNum = DEFFIL_GetVal(ReadStr)
                ' TmpVal counts DATA blocks across the whole file and wraps after passing 30. The
                ' status text, progress bar and GLB_SelretiaDoEvents therefore run once every 31
                ' blocks (blocks 31, 62, 93, ...). The progress bar is driven by DataNum against
                ' BlocNum.
                TmpVal = TmpVal + 1
                If (TmpVal > 30) Then
                    TmpVal = 0
                    My.Forms.Panaterm.UpdStat(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_File").ToString + FName + rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Read").ToString + DataGroup + ":" & DataNum)
                    My.Forms.Panaterm.UpdPbar(DataNum, BlocNum)
                    GLB_SelretiaDoEvents()
                End If
                ' Catches an error from reading the block number or from the status and progress
                ' updates before any reader runs.
                If Err.Number Then GoTo ResumeRead
                ' Selects the reader by exact group name. The third argument differs between
                ' groups (True for the combo, button, tuning and code groups) and is passed
                ' through unchanged for the reader to act on.
                Select Case DataGroup
                    Case "USB ENABLE"
                        GetUSBENABLE(ReadStr, DataNum, False)
                    Case "WIFI ENABLE"
                        GetWIFIENABLE(ReadStr, DataNum, False)
                    Case "PACKAGE REVISION"
                        GetPACKAGEREVISION(ReadStr, DataNum, False)
                    Case "EXTENTION V5.0.4"
                        GetEXTENTIONVER504(ReadStr, DataNum, False)
                    Case "EXTENTION V6.0.1"
                        GetEXTENTIONVER601(ReadStr, DataNum, False)
                    Case "EXTENTION WIFI ENABLE"
                        GetEXTENTIONWIFIENABLE(ReadStr, DataNum, False)
                    Case "EXTENTION WIFI VISIBLE"
                        GetEXTENTIONWIFIVISIBLE(ReadStr, DataNum, False)
                    Case "EXTENTION V3.7"
                        GetEXTENTIONVER37(ReadStr, DataNum, False)
                    Case "MOTOR MODEL"
                        GetMOTORMODEL(ReadStr, DataNum, False)
                    Case "EXTENTION V3.5"
                        GetEXTENTIONVER35(ReadStr, DataNum, False)
                    Case "EXTENTION V3.6"
                        GetEXTENTIONVER36(ReadStr, DataNum, False)
                    Case "FREQ GRAPH CONDITION V3.5"
                        GetFREQGRAPHCONDITION_V35(ReadStr, DataNum, False)

                    Case "POS PARA 16 MENU"
                        GetPOSPARA16MENU(ReadStr, DataNum, False)
                    Case "POS PARA 32 MENU"
                        GetPOSPARA32MENU(ReadStr, DataNum, False)

                    Case "POS PARA 16"
                        GetPOSPARA16(ReadStr, DataNum, False)
                    Case "POS PARA 32"
                        GetPOSPARA32(ReadStr, DataNum, False)
                    Case "STEP DATA"
                        GetSTEPDATA(ReadStr, DataNum, False)

                    Case "POSITIONING COMBO"
                        GetPOSITIONINGCOMBO(ReadStr, DataNum, False)
                    Case "HAKEI COMBO"
                        GetHAKEICOMBO(ReadStr, DataNum, True)
                    Case "HAKEI BUTTON"
                        GetHAKEIBUTTON(ReadStr, DataNum, True)
                    Case "MONITOR COMBO"
                        GetMONITORCOMBO(ReadStr, DataNum, True)
                    Case "ABSOLUTE ENCORDER HANTEI"
                        GetABSOLUTEENCORDERHANTEI(ReadStr, DataNum, True)
                    Case "ANALOG INPUT ADJUSTMENT"
                        GetANALOGINPUTADJUSTMENT(ReadStr, DataNum, True)
                    Case "START POINT SEARCH"
                        GetSTARTPOINTSEARCH(ReadStr, DataNum, True)
                    Case "AUTO GAIN TUNING"
                        GetAUTOGAINTUNING(ReadStr, DataNum, True)

                    Case "DEF ENCODER"
                        GetDEFENCODER(ReadStr, DataNum, False)

                    Case "FREQ GRAPH VIEW"
                        GetFREQGRAPHVIEW(ReadStr, DataNum, False)
                    Case "FREQ GRAPH STAT"
                        GetFREQGRAPHSTAT(ReadStr, DataNum, False)
                    Case "FREQ GRAPH CONDITION"
                        GetFREQGRAPHCONDITION(ReadStr, DataNum, False)
                    Case "FREQ GRAPH DATA"
                        GetFREQGRAPHDATA(ReadStr, DataNum, False)
                    Case "FREQ GRAPH REF"
                        GetFREQGRAPHREF(ReadStr, DataNum, False)

                    Case "FFT GRAPH DATA"
                        GetFFTGRAPHDATA(ReadStr, DataNum, False)
                    Case "FFT GRAPH REF"
                        GetFFTGRAPHREF(ReadStr, DataNum, False)

                    Case "EXTENTION V3.0"
                        GetEXTENTIONVER30(ReadStr, DataNum, False)
                    Case "MEASURE ITEM"
                        GetMEASUREITEM(ReadStr, DataNum, False)
                    Case "EXTENTION V2.5"
                        GetEXTENTIONVER25(ReadStr, DataNum, False)
                    Case "PARA COMMENT"
                        GetPARACOMMENT(ReadStr, DataNum, False)
                    Case "WAVE COMMENT"
                        GetWAVECOMMENT(ReadStr, DataNum, False)
                    Case "FREQ COMMENT"
                        GetFREQCOMMENT(ReadStr, DataNum, False)
                    Case "STEP COMMENT"
                        GetSTEPCOMMENT(ReadStr, DataNum, False)
                    Case "MODEL"
                        GetMODEL(ReadStr, DataNum, False)
                    Case "CPU VER"
                        GetCPUVER(ReadStr, DataNum, False)
                    Case "PARTICULAR APPLICATION"
                        GetPARTICULARAPPLICATION(ReadStr, DataNum, False)
                    Case "VERSION"
                        GetVERSION(ReadStr, DataNum, False)
                    Case "FILE VERSION"
                        GetFILEVERSION(ReadStr, DataNum, False)
                    Case "WAVE GRAPH VERSION"
                        GetWAVEGRAPHVERSION(ReadStr, DataNum, False)
                    Case "WAVE GRAPH STATUS"
                        GetWAVEGRAPHSTATUS(ReadStr, DataNum, False)
                    Case "WAVE REF GRAPH STATUS"
                        GetWAVEREFGRAPHSTATUS(ReadStr, DataNum, False)
                    Case "WAVE GRAPH CONDITION"
                        GetWAVEGRAPHCONDITION(ReadStr, DataNum, False)
                    Case "WAVE REF01 CONDITION"
                        ' The ten WAVE REF CONDITION groups share one reader and differ only in a
                        ' zero-based slot, which is the two-digit number minus one. For example,
                        ' WAVE REF03 CONDITION passes 2 and WAVE REF10 CONDITION passes 9.
                        GetWAVEGRAPHCONDITION_VER50_REF(ReadStr, DataNum, 0, False)
                    Case "WAVE REF02 CONDITION"
                        GetWAVEGRAPHCONDITION_VER50_REF(ReadStr, DataNum, 1, False)
                    Case "WAVE REF03 CONDITION"
                        GetWAVEGRAPHCONDITION_VER50_REF(ReadStr, DataNum, 2, False)
                    Case "WAVE REF04 CONDITION"
                        GetWAVEGRAPHCONDITION_VER50_REF(ReadStr, DataNum, 3, False)
                    Case "WAVE REF05 CONDITION"
                        GetWAVEGRAPHCONDITION_VER50_REF(ReadStr, DataNum, 4, False)
                    Case "WAVE REF06 CONDITION"
                        GetWAVEGRAPHCONDITION_VER50_REF(ReadStr, DataNum, 5, False)
                    Case "WAVE REF07 CONDITION"
                        GetWAVEGRAPHCONDITION_VER50_REF(ReadStr, DataNum, 6, False)
                    Case "WAVE REF08 CONDITION"
                        GetWAVEGRAPHCONDITION_VER50_REF(ReadStr, DataNum, 7, False)
                    Case "WAVE REF09 CONDITION"
                        GetWAVEGRAPHCONDITION_VER50_REF(ReadStr, DataNum, 8, False)
                    Case "WAVE REF10 CONDITION"
                        GetWAVEGRAPHCONDITION_VER50_REF(ReadStr, DataNum, 9, False)

                    Case "WAVE GRAPH DATA"
                        GetWAVEGRAPHDATA(ReadStr, DataNum, False)
                    Case "WAVE REF GRAPH DATA"
                        GetWAVEREFGRAPHDATA(ReadStr, DataNum, False)
                    Case "DEBUG STATE"
                        GetDEBUGSTATE(ReadStr, DataNum, False)
                    Case "VERSION"
                        GetVERSION(ReadStr, DataNum, False)
                    Case "COM PORT"
                        GetCOMPORT(ReadStr, DataNum, False)
                    Case "USB PORT"
                        GetUSBPORT(ReadStr, DataNum, False)
                    Case "WIFI PORT"
                        GetWIFIPORT(ReadStr, DataNum, False)
                    Case "MAX ITEM"
                        GetMAXITEM(ReadStr, DataNum, False)
                    Case "PARA MENU"
                        GetPARAMENU(ReadStr, DataNum, False)
                    Case "PARA TYPE"
                        GetPARATYPE(ReadStr, DataNum, False)
                    Case "CTRL MODE MENU"
                        GetCTRLMODEMENU(ReadStr, DataNum, False)
                    Case "ABSO MENU"
                        GetABSOMENU(ReadStr, DataNum, False)
                    Case "IN MENU"
                        GetINMENU(ReadStr, DataNum, False)
                    Case "OUT MENU"
                        GetOUTMENU(ReadStr, DataNum, False)
                    Case "POS IN NAME"
                        GetPOSINNAME(ReadStr, DataNum, False)
                    Case "POS OUT NAME"
                        GetPOSOUTNAME(ReadStr, DataNum, False)
                    Case "USER DATA"
                        GetUSERDATA(ReadStr, DataNum, False)
                    Case "ERROR DATA"
                        GetERRORDATA(ReadStr, DataNum, False)
                    Case "WARNING DATA"
                        GetWARNINGDATA(ReadStr, DataNum, False)
                    Case "AUTO MESSAGE"
                        GetAUTOMESSAGE(ReadStr, DataNum, False)
                    Case "AUTO PARA"
                        GetAUTOPARA(ReadStr, DataNum, False)
                    Case "GRAPH DATA"
                        GetGRAPHDATA(ReadStr, DataNum, False)
                    Case "ALART"
                        GetALART(ReadStr, DataNum, False)
                    Case "BIT NAME EXT"
                        GetBITNAMEEXT(ReadStr, DataNum, False)
                    Case "DLL VERSION"
                        GetDLLVERSION(ReadStr, DataNum, False)
                    Case "DEF MODEL"
                        GetDEFMODEL(ReadStr, DataNum, False)
                    Case "FULL CLOSE ENABLE MODE"
                        GetFCE_MODE(ReadStr, DataNum, False)
                    Case "JUNCTURE"
                        GetJuncture(ReadStr, DataNum, True) ' with False it would empty the port and baud just read
                    Case "IPADDRESS"
                        GetIoTIPAddress(ReadStr, DataNum, False)
                    Case "SERIES CODE"
                        GetSeriesType(ReadStr, DataNum, True)
                    Case "FRAME CODE"
                        GetFrameType(ReadStr, DataNum, True)
                    Case "FFTTUNING DEFAULT"
                        GetFFTTUNINGDEFAULT(ReadStr, DataNum, True)
                    Case Else
                        ' An unknown group name is only logged at level 1, and no reader consumes
                        ' the block. The next DEFFIL_GetCmd then reads from wherever the stream
                        ' currently stands.
                        My.Forms.FrmLog.log(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Error").ToString + DataGroup, 1)
                End Select
                ' An error raised inside a reader abandons the rest of this group through
                ' ResumeRead.
                If Err.Number Then GoTo ResumeRead
            Loop
        Loop 'EndFile
ResumeEnd:
        ' Reached when the outer loop ends, either at DEF END or on an error. The reader is closed
        ' before the outcome is judged, so the file is released on both outcomes.
        ReadStr.Close()
        ReadStr.Dispose()
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        ' An error recorded during the loop makes the load fail even if many groups were already
        ' handed to their readers.
        If Err.Number Then
            If EndByError Then
                ' With EndByError set, two messages follow: the first asks for reinstallation, the
                ' second names the file, group, block number and last command. End then stops the
                ' whole application, so the caller never receives a result.
                MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_ReInstall").ToString, MsgBoxStyle.Critical, rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_CantExecute").ToString)
                MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_File2").ToString + FName + rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Group").ToString + DataGroup + rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Block").ToString & DataNum & rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Extension").ToString + CmdName, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_info").ToString)
                End
            End If

            ' Without EndByError the error is cleared so the caller starts with an empty Err, and
            ' the function returns the False set at entry; no message is shown on this path.
            Err.Clear()
        Else
            ' PMT_SetStat receives the file name along with the file source, while POP_SetStat
            ' receives only the source.
            If DEFFILEParaLoaded Then Call pmt_Renamed.PMT_SetStat(Glb0.EnumParaSource.PSfile, "", FName)
            If DEFFILEPosLoaded Then Call ModPop.POP_SetStat(Glb0.EnumParaSource.PSfile, "")

            FIL_LoadName_EN = True
        End If
        Exit Function

' Reached only from a command other than DATA or END. Unlike the read-error path, it shows both
' messages whether or not EndByError is set.
FormatError:
        ReadStr.Close()
        ReadStr.Dispose()
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        ' With EndByError set, the messages are followed by End, which terminates the application.
        If EndByError Then
            MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_InstWelvarex").ToString, MsgBoxStyle.Critical, rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_CantExecute").ToString)
            MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_File2").ToString + FName + rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Group").ToString + DataGroup + rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Block").ToString & DataNum & rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Extension").ToString + CmdName, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_info").ToString)
            End
            Exit Function
        End If
        ' Without EndByError the function shows the messages and returns False. Groups read before
        ' the bad command have already been passed to their readers, but no source status is
        ' updated.
        MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_InstWelvarex").ToString, MsgBoxStyle.Critical, rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_CantExecute").ToString)
        MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_File2").ToString + FName + rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Group").ToString + DataGroup + rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Block").ToString & DataNum & rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Extension").ToString + CmdName, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_info").ToString)

    End Function

End Module
End Namespace
