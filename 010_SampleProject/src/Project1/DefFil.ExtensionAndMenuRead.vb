' Reads the fields of a definition-file stream, with one method for each kind of record. All the
' methods share the same signature: the reader, an index i that selects the target slot in a
' global table, and a Write flag. When Write is True, each field read through DEFFIL_GetVal or
' DEFFIL_GetStr is converted and stored in the global tables. When Write is False, the same number
' of fields is read in the same order and mostly discarded, so the reader still ends up at the
' start of the next record. Each method's read order must match the file's field order exactly,
' because one extra or missing read shifts every field that follows. GetPARAMENU and
' GetPOSPARA16MENU still store an English name in their Write = False branch, and several methods
' trap errors and return quietly.
Option Explicit On

Imports MoveNext.Win

Namespace Project1
Partial Module DefFil

    ''' <summary>
    ''' Five numeric fields, all converted with CShort. A value outside the Short range raises an
    ''' overflow error, and with no handler here that error reaches the caller.
    ''' </summary>
    Private Sub GetEXTENTIONVER25(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            GLB_485Enable = CShort(DEFFIL_GetVal(sr))                   ' Ver.2.5 basic.message 1300 用、RS-485 の有効／無効設定
            GLB_MaxPort = CShort(DEFFIL_GetVal(sr))                     ' Ver.2.5 basic.message 500 , 1000 , 2000 , 3000 , 4000 用、システムのポート数（0:1[COM1]  1:(COM1 /COM2)  2:(COM1/COM2/COM3)  3:(COM1/COM2/COM3/COM4)）
            GLB_PrintMode = CShort(DEFFIL_GetVal(sr))                   ' Ver.2.5 印刷方法（0:PCプリンタ  1:Viewerファイル  2:Binaryファイル
            GLB_WarnNoModelOnGetModel = CShort(DEFFIL_GetVal(sr))       ' Ver.2.5 ギャップイベント 1=サーボモデル選択なしの警告表示
            GLB_WarnNoModelOnLoadPrm = CShort(DEFFIL_GetVal(sr))        ' Ver.2.5 ギャップイベント 2=サーボモデル選択なしの警告表示
        Else
            ' Discards all five fields so the next record starts at the right place in the stream.
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
        End If
    End Sub
    ''' <summary>
    ''' Reads 13 numeric fields, then 3 string fields. In Write mode it also chooses which stored
    ''' step and parameter counts become active, based on the user level.
    ''' </summary>
    Private Sub GetEXTENTIONVER30(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        'Write = False の場合は検証ロードで格納しない
        If Write Then
            ' CBool and the comparison with 0 on the next line behave the same way: any nonzero
            ' value gives True, and 0 gives False.
            GLB_PopActive = CBool(DEFFIL_GetVal(sr))
            GLB_WfgCanSelect3By5 = (0 <> DEFFIL_GetVal(sr))
            ' The Top counts are stored here but never selected below, while the Usr or Sys counts
            ' are copied into the active counts.
            GLB_GraphMeasureItemCount = CShort(DEFFIL_GetVal(sr))
            GLB_WfgPocChkBit = CShort(DEFFIL_GetVal(sr))
            GLB_PopStepCountTop = CShort(DEFFIL_GetVal(sr))
            GLB_PopStepCountUsr = CShort(DEFFIL_GetVal(sr))
            GLB_PopStepCountSys = CShort(DEFFIL_GetVal(sr))
            GLB_PopParam16CountTop = CShort(DEFFIL_GetVal(sr))
            GLB_PopParam16CountUsr = CShort(DEFFIL_GetVal(sr))
            GLB_PopParam16CountSys = CShort(DEFFIL_GetVal(sr))
            GLB_PopParam32CountTop = CShort(DEFFIL_GetVal(sr))
            GLB_PopParam32CountUsr = CShort(DEFFIL_GetVal(sr))
            GLB_PopParam32CountSys = CShort(DEFFIL_GetVal(sr))
            ' GLB_UserLevel must already be set before this record is read. For example, a level
            ' of 2 makes the active counts the Sys values, and a level of 0 or 1 makes them the
            ' Usr values.
            If GLB_UserLevel > 1 Then
                GLB_PopStepCount = GLB_PopStepCountSys
                GLB_PopParam16Count = GLB_PopParam16CountSys
                GLB_PopParam32Count = GLB_PopParam32CountSys
            Else
                GLB_PopStepCount = GLB_PopStepCountUsr
                GLB_PopParam16Count = GLB_PopParam16CountUsr
                GLB_PopParam32Count = GLB_PopParam32CountUsr
            End If
            ' These values are read as text and converted with CDec, which follows the current
            ' culture's number format. Text that cannot be converted raises an error, and no
            ' handler here traps it.
            GLB_PositionMin = CDec(DEFFIL_GetStr(sr))               ' 絶対位置有り無しの場合の位置目標値の最小、最大
            GLB_PositionMax = CDec(DEFFIL_GetStr(sr))
            GLB_GrpMsrFraToolTip = DEFFIL_GetStr(sr)
        Else
            ' The skip branch reads in the same order as the Write branch: 13 values, then 3
            ' strings.
            DEFFIL_GetVal(sr)                                   'GLB_PopActive
            DEFFIL_GetVal(sr)                                   'GLB_WfgCanSelect3By5
            DEFFIL_GetVal(sr)                                   'GLB_GraphMeasureItemCount
            DEFFIL_GetVal(sr)                                   'GLB_WfgPocChkBit
            DEFFIL_GetVal(sr)                                   'GLB_PopStepCountTop
            DEFFIL_GetVal(sr)                                   'GLB_PopStepCountUsr
            DEFFIL_GetVal(sr)                                   'GLB_PopStepCountSys
            DEFFIL_GetVal(sr)                                   'GLB_PopParam16CountTop
            DEFFIL_GetVal(sr)                                   'GLB_PopParam16CountUsr
            DEFFIL_GetVal(sr)                                   'GLB_PopParam16CountSys
            DEFFIL_GetVal(sr)                                   'GLB_PopParam32CountTop
            DEFFIL_GetVal(sr)                                   'GLB_PopParam32CountUsr
            DEFFIL_GetVal(sr)                                   'GLB_PopParam32CountSys
            DEFFIL_GetStr(sr)                                   'GLB_PositionMin
            DEFFIL_GetStr(sr)                                   'GLB_PositionMax
            DEFFIL_GetStr(sr)                                   'GLB_GrpMsrFraToolTip
        End If
    End Sub
    ''' <summary>
    ''' Reads an enable flag and a value, and ties the value to the flag.
    ''' </summary>
    Private Sub GetEXTENTIONVER35(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        'Write = False の場合は検証ロードで格納しない
        If Write Then
            ' Only the lowest bit decides the flag. A raw value of 3 gives True, while 2 gives
            ' False.
            GLB_FftFceEnabled = CBool(DEFFIL_GetVal(sr) And 1)
            GLB_FftFceValue = CShort(DEFFIL_GetVal(sr))
            ' A disabled feature always keeps a value of 0. For example, the input pair 2 and 50
            ' is stored as False and 0.
            If GLB_FftFceEnabled = False Then GLB_FftFceValue = 0
        Else
            ' Skips the same two fields without changing the stored flag or value.
            DEFFIL_GetVal(sr)                                   'GLB_FftFceEnabled
            DEFFIL_GetVal(sr)                                   'GLB_FftFceValue
        End If
    End Sub
    ''' <summary>
    ''' A single numeric field makes up this record.
    ''' </summary>
    Private Sub GetEXTENTIONVER36(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        'Write = False の場合は検証ロードで格納しない
        If Write Then
            GLB_AutoMaxRigidity = CShort(DEFFIL_GetVal(sr))
        Else
            DEFFIL_GetVal(sr)                                       'GLB_AutoMaxRigidity
        End If
    End Sub
    ''' <summary>
    ''' Fills the measurement item at index i with four strings and one visibility number. Any
    ''' runtime error, such as an index outside the GLB_GrpMsrItm bounds, jumps to Err_Stop.
    ''' </summary>
    Private Sub GetMEASUREITEM(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        'Write = False の場合は検証ロードで格納しない
        On Error GoTo Err_Stop
        If Write Then
            GLB_GrpMsrItm(i).Name = DEFFIL_GetStr(sr)
            GLB_GrpMsrItm(i).ShortName = DEFFIL_GetStr(sr)
            GLB_GrpMsrItm(i).Unit = DEFFIL_GetStr(sr)
            GLB_GrpMsrItm(i).ToolTip = DEFFIL_GetStr(sr)
            GLB_GrpMsrItm(i).VisibleType = CInt(DEFFIL_GetVal(sr))
        Else
            Dim s As String
            s = DEFFIL_GetStr(sr)                                               'GLB_GrpMsrItm(i).Name
            s = DEFFIL_GetStr(sr)                                               'GLB_GrpMsrItm(i).ShortName
            s = DEFFIL_GetStr(sr)                                               'GLB_GrpMsrItm(i).Unit
            s = DEFFIL_GetStr(sr)                                               'GLB_GrpMsrItm(i).ToolTip
            ' The numeric field is read only to move the reader forward; the value kept in s is
            ' never used.
            s = DEFFIL_GetVal(sr)                                               'GLB_GrpMsrItm(i).VisibleType
        End If
        Exit Sub
' Return leaves the Sub without reporting the error. Fields assigned before the failure keep their
' new values, and the fields not yet read stay in the stream.
Err_Stop:
        Return
    End Sub
    ''' <summary>
    ''' The index i packs two array coordinates. The first is i \ 256 and the second is i Mod 256,
    ''' so i = 515 addresses entry (2, 3). Because i is a Short, the first coordinate can be at most
    ''' 127.
    ''' </summary>
    Private Sub GetPARAMENU(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            GLB_ParaMenu(i \ 256, i Mod 256).Name = DEFFIL_GetStr(sr)

            GLB_ParaMenu(i \ 256, i Mod 256).min_data = CInt(DEFFIL_GetVal(sr))

            GLB_ParaMenu(i \ 256, i Mod 256).max_data = CInt(DEFFIL_GetVal(sr))

            GLB_ParaMenu(i \ 256, i Mod 256).Attrib = CShort(DEFFIL_GetVal(sr))

            GLB_ParaMenu(i \ 256, i Mod 256).Type = CShort(DEFFIL_GetVal(sr))
            ' The message is built from four consecutive string fields.
            GLB_ParaMenu(i \ 256, i Mod 256).Message = DEFFIL_GetStr(sr)
            ' VB does not interpret escape sequences, so the separator added between parts is the
            ' literal two-character text backslash n.
            GLB_ParaMenu(i \ 256, i Mod 256).Message += "\n" & DEFFIL_GetStr(sr)
            GLB_ParaMenu(i \ 256, i Mod 256).Message += "\n" & DEFFIL_GetStr(sr)
            GLB_ParaMenu(i \ 256, i Mod 256).Message += "\n" & DEFFIL_GetStr(sr)

        Else
            ' Unlike most skip branches, this one still stores the name field, in a separate
            ' English-name table that uses the same split index. The other eight fields are only
            ' consumed.
            GLB_ParaMenu_En_Name(i \ 256, i Mod 256) = DEFFIL_GetStr(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
        End If
    End Sub
    ''' <summary>
    ''' Consumes one field and stores nothing in either mode; Write mode reads it as a string and
    ''' the other mode reads it as a value.
    ''' </summary>
    Private Sub GetPARATYPE(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            DEFFIL_GetStr(sr)
        Else
            DEFFIL_GetVal(sr)
        End If
    End Sub
    ''' <summary>
    ''' Both modes read three fields and discard them. Because i is passed ByRef, both modes also
    ''' add 1 to the caller's counter.
    ''' </summary>
    Private Sub GetDEFMODEL(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            VOID = DEFFIL_GetStr(sr)
            VOID = DEFFIL_GetVal(sr)
            VOID = DEFFIL_GetStr(sr)
            ' This increment changes the caller's variable, so any loop that passes its counter
            ' here moves one step further for each record.
            i += 1
        Else
            DEFFIL_GetStr(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetStr(sr)
            i += 1
        End If
    End Sub
    ''' <summary>
    ''' Fills the encoder table entry at index i from six fields read in file order: id, name, bit,
    ''' Ppr, IsAbso and StatusValid.
    ''' </summary>
    Private Sub GetDEFENCODER(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            GLB_DefEncTbl(i).id = CInt(DEFFIL_GetVal(sr))
            GLB_DefEncTbl(i).Name = DEFFIL_GetStr(sr)
            GLB_DefEncTbl(i).bit = CShort(DEFFIL_GetVal(sr))
            GLB_DefEncTbl(i).Ppr = CInt(DEFFIL_GetVal(sr))
            GLB_DefEncTbl(i).IsAbso = CBool(DEFFIL_GetVal(sr))
            GLB_DefEncTbl(i).StatusValid = CBool(DEFFIL_GetVal(sr))
            ' Enabled is not read from the file. Every entry loaded in Write mode becomes enabled,
            ' and skip mode leaves Enabled unchanged.
            GLB_DefEncTbl(i).Enabled = True
        Else
            DEFFIL_GetVal(sr)
            DEFFIL_GetStr(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
        End If
    End Sub
    ''' <summary>
    ''' Stores a pair of names, the H and L strings, at index i. The other two-string name records
    ''' below follow the same pattern.
    ''' </summary>
    Private Sub GetPOSINNAME(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            GLB_PosInNameH(i) = DEFFIL_GetStr(sr)
            GLB_PosInNameL(i) = DEFFIL_GetStr(sr)
        Else
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
        End If
    End Sub
    Private Sub GetPOSOUTNAME(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            GLB_PosOutNameH(i) = DEFFIL_GetStr(sr)
            GLB_PosOutNameL(i) = DEFFIL_GetStr(sr)
        Else
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
        End If
    End Sub
    Private Sub GetINMENU(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            InNameH(i) = DEFFIL_GetStr(sr)
            InNameL(i) = DEFFIL_GetStr(sr)
        Else
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
        End If
    End Sub
    Private Sub GetABSOMENU(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            GLB_AbsoNameH(i) = DEFFIL_GetStr(sr)
            GLB_AbsoNameL(i) = DEFFIL_GetStr(sr)
        Else
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
        End If
    End Sub
    ''' <summary>
    ''' This menu record holds a single string for each index.
    ''' </summary>
    Private Sub GetCTRLMODEMENU(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            GLB_CtrlModeName(i) = DEFFIL_GetStr(sr)
        Else
            DEFFIL_GetStr(sr)
        End If
    End Sub
    Private Sub GetOUTMENU(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            OutNameH(i) = DEFFIL_GetStr(sr)
            OutNameL(i) = DEFFIL_GetStr(sr)
        Else
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
        End If
    End Sub
    ''' <summary>
    ''' Both branches are the same: the field is consumed and never stored.
    ''' </summary>
    Private Sub GetUSERDATA(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            DEFFIL_GetStr(sr)
        Else
            DEFFIL_GetStr(sr)
        End If
    End Sub
    ''' <summary>
    ''' Both branches consume three strings and store nothing, so this record only advances the
    ''' reader.
    ''' </summary>
    Private Sub GetERRORDATA(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
        Else
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
        End If
    End Sub
    Private Sub GetWARNINGDATA(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
        Else
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
        End If
    End Sub
    ''' <summary>
    ''' One string is consumed in either mode, and nothing is stored.
    ''' </summary>
    Private Sub GetAUTOMESSAGE(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            DEFFIL_GetStr(sr)
        Else
            DEFFIL_GetStr(sr)
        End If
    End Sub
    ''' <summary>
    ''' The fields are read in the order flag, name, number; the flag is true for any nonzero value.
    ''' </summary>
    Private Sub GetAUTOPARA(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            Glb0.GLB_AutoPara(i).Valid = CBool(DEFFIL_GetVal(sr))
            Glb0.GLB_AutoPara(i).Name = DEFFIL_GetStr(sr)
            Glb0.GLB_AutoPara(i).No = CShort(DEFFIL_GetVal(sr))
        Else
            DEFFIL_GetVal(sr)
            DEFFIL_GetStr(sr)
            DEFFIL_GetVal(sr)
        End If
    End Sub
    ''' <summary>
    ''' Both version numbers are converted with CShort, so values outside the Short range raise an
    ''' error.
    ''' </summary>
    Private Sub GetDLLVERSION(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        'Write = False の場合は検証ロードで格納しない
        If Write Then
            GLB_VersionPTM = CShort(DEFFIL_GetVal(sr))                   ' システム定義の場合 199
            GLB_VersionFFT = CShort(DEFFIL_GetVal(sr))                   ' システム定義の場合 200
        Else
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
        End If
    End Sub
    ''' <summary>
    ''' The number of fields read is set by the bounds of WGDAT, not by the file. The file must hold
    ''' exactly one value per WGDAT element, or every later record is misread.
    ''' </summary>
    Private Sub GetGRAPHDATA(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        'Write = False の場合は検証ロードで格納しない
        If Write Then
            For k As Short = LBound(WGDAT) To UBound(WGDAT)
                WGDAT(k).ColPlot = CInt(DEFFIL_GetVal(sr))
            Next
        Else
            For k As Short = LBound(WGDAT) To UBound(WGDAT)
                DEFFIL_GetVal(sr)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Consumes two strings and one value in either mode without storing them.
    ''' </summary>
    Private Sub GetALART(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        'Write = False の場合は検証ロードで格納しない
        If Write Then
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
            DEFFIL_GetVal(sr)
        Else
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
            DEFFIL_GetVal(sr)
        End If
    End Sub
    ''' <summary>
    ''' The first field is not stored. It becomes the first array coordinate, and i gives the
    ''' second.
    ''' </summary>
    Private Sub GetPOSITIONINGCOMBO(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        'Write = False の場合は検証ロードで格納しない
        If Write Then
            Dim JG As Integer
            ' JG comes from the file, so a value outside GLB_PopCmb's first dimension raises an
            ' error here, and this method has no handler for it.
            JG = CInt(DEFFIL_GetVal(sr))
            GLB_PopCmb(JG, i).Name = DEFFIL_GetStr(sr)                        ' About 256 byte
            GLB_PopCmb(JG, i).Data = CInt(DEFFIL_GetVal(sr))
            GLB_PopCmb(JG, i).Cmnt = DEFFIL_GetStr(sr)                        ' About 256 byte
        Else
            DEFFIL_GetVal(sr)          'JG
            DEFFIL_GetStr(sr)          'GLB_PopCmb(JG, i).Name
            DEFFIL_GetVal(sr)          'GLB_PopCmb(JG, i).Data
            DEFFIL_GetStr(sr)          'GLB_PopCmb(JG, i).Cmnt
        End If
    End Sub
    ''' <summary>
    ''' Uses the same four-field layout as the positioning combo, but writes into GLB_HakeiCmb.
    ''' </summary>
    Private Sub GetHAKEICOMBO(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        'Write = False の場合は検証ロードで格納しない
        If Write Then
            Dim JG As Integer
            JG = CInt(DEFFIL_GetVal(sr))
            GLB_HakeiCmb(JG, i).Name = DEFFIL_GetStr(sr)                        ' About 256 byte
            GLB_HakeiCmb(JG, i).Data = CInt(DEFFIL_GetVal(sr))
            GLB_HakeiCmb(JG, i).Cmnt = DEFFIL_GetStr(sr)                        ' About 256 byte
        Else
            DEFFIL_GetVal(sr)          'JG
            DEFFIL_GetStr(sr)          'GLB_HakeiCmb(JG, i).Name
            DEFFIL_GetVal(sr)          'GLB_HakeiCmb(JG, i).Data
            DEFFIL_GetStr(sr)          'GLB_HakeiCmb(JG, i).Cmnt
        End If
    End Sub
    ''' <summary>
    ''' Uses the same four-field layout again, with JG read from the file as the first coordinate of
    ''' GLB_HakeiButton.
    ''' </summary>
    Private Sub GetHAKEIBUTTON(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        'Write = False の場合は検証ロードで格納しない
        If Write Then
            Dim JG As Integer
            JG = CInt(DEFFIL_GetVal(sr))
            GLB_HakeiButton(JG, i).Name = DEFFIL_GetStr(sr)                        ' About 256 byte
            GLB_HakeiButton(JG, i).Data = CInt(DEFFIL_GetVal(sr))
            GLB_HakeiButton(JG, i).Cmnt = DEFFIL_GetStr(sr)                        ' About 256 byte
        Else
            DEFFIL_GetVal(sr)          'JG
            DEFFIL_GetStr(sr)          'GLB_HakeiButton(JG, i).Name
            DEFFIL_GetVal(sr)          'GLB_HakeiButton(JG, i).Data
            DEFFIL_GetStr(sr)          'GLB_HakeiButton(JG, i).Cmnt
        End If
    End Sub
    ''' <summary>
    ''' In Write mode, the four fields are read as value, string, value and string and stored at
    ''' (JG, i).
    ''' </summary>
    Private Sub GetMONITORCOMBO(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        'Write = False の場合は検証ロードで格納しない
        If Write Then
            Dim JG As Integer
            JG = CInt(DEFFIL_GetVal(sr))
            GLB_MonitorCmb(JG, i).Name = DEFFIL_GetStr(sr)                        ' About 256 byte
            GLB_MonitorCmb(JG, i).Data = CInt(DEFFIL_GetVal(sr))
            GLB_MonitorCmb(JG, i).Cmnt = DEFFIL_GetStr(sr)                        ' About 256 byte
        Else
            ' Skip mode reads all four fields with DEFFIL_GetVal.
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
        End If
    End Sub

    ''' <summary>
    ''' Stores three strings at index i. The third is converted with Val, which parses any leading
    ''' numeric text and gives 0 instead of raising an error for text that is not a number.
    ''' </summary>
    Private Sub GetABSOLUTEENCORDERHANTEI(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        'Write = False の場合は検証ロードで格納しない
        On Error GoTo Err_Stop

        If Write Then
            GLB_AbsoluteEncorderHantei(i).assortment = DEFFIL_GetStr(sr)   ' About 256 byte
            GLB_AbsoluteEncorderHantei(i).no = DEFFIL_GetStr(sr)    ' About 256 byte
            GLB_AbsoluteEncorderHantei(i).Value = Val(DEFFIL_GetStr(sr))    ' About 256 byte
        Else
            Dim s As String
            s = DEFFIL_GetStr(sr)          'GLB_AbsoluteEncorderHantei(i).assortment
            s = DEFFIL_GetStr(sr)          'GLB_AbsoluteEncorderHantei(i).no
            s = DEFFIL_GetStr(sr)                                                      ' About 256 byte
        End If
        Exit Sub
Err_Stop:
        Return
    End Sub


    ''' <summary>
    ''' All three fields are stored as plain strings. Any runtime error, such as i being outside the
    ''' array bounds, ends the method quietly through Err_Stop.
    ''' </summary>
    Private Sub GetANALOGINPUTADJUSTMENT(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        'Write = False の場合は検証ロードで格納しない
        On Error GoTo Err_Stop
        If Write Then
            GLB_AnalogInputAdjustment(i).assortment = DEFFIL_GetStr(sr)
            GLB_AnalogInputAdjustment(i).no = DEFFIL_GetStr(sr)
            GLB_AnalogInputAdjustment(i).Tab = DEFFIL_GetStr(sr)
        Else
            Dim s As String
            s = DEFFIL_GetStr(sr)
            s = DEFFIL_GetStr(sr)
            s = DEFFIL_GetStr(sr)
        End If
        Exit Sub
Err_Stop:
        Return
    End Sub

    ''' <summary>
    ''' The third field is converted with CDbl. Non-numeric text raises an error that Err_Stop
    ''' swallows, so Value keeps its previous content and the first two fields are already assigned.
    ''' </summary>
    Private Sub GetSTARTPOINTSEARCH(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        'Write = False の場合は検証ロードで格納しない
        On Error GoTo Err_Stop
        If Write Then
            GLB_StartPointSearch(i).assortment = DEFFIL_GetStr(sr)
            GLB_StartPointSearch(i).no = DEFFIL_GetStr(sr)
            GLB_StartPointSearch(i).Value = CDbl(DEFFIL_GetStr(sr))
        Else
            Dim s As String
            s = DEFFIL_GetStr(sr)
            s = DEFFIL_GetStr(sr)
            s = DEFFIL_GetStr(sr)
        End If
        Exit Sub
Err_Stop:
        Return
    End Sub
    ''' <summary>
    ''' The minimum and maximum are kept as the raw strings from the file, with no numeric
    ''' conversion here.
    ''' </summary>
    Private Sub GetAUTOGAINTUNING(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        'Write = False の場合は検証ロードで格納しない
        On Error GoTo Err_Stop
        If Write Then
            Glb2.GLB_ParaAutoGainMinMax(i).Minimum = DEFFIL_GetStr(sr)
            Glb2.GLB_ParaAutoGainMinMax(i).Maximum = DEFFIL_GetStr(sr)
            Glb2.GLB_ParaAutoGainMinMax(i).Item = DEFFIL_GetStr(sr)
        Else
            Dim s As String
            s = DEFFIL_GetStr(sr)
            s = DEFFIL_GetStr(sr)
            s = DEFFIL_GetStr(sr)
        End If
        Exit Sub
Err_Stop:
        Return
    End Sub

    ''' <summary>
    ''' Write mode fills the entry at index i in GLB_PopParam16 with a name, four numbers and four
    ''' comment lines. Skip mode fills only the name, in the separate GLB_PopParam16_En table.
    ''' </summary>
    Private Sub GetPOSPARA16MENU(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            ' The entry is initialized before any field is set, and the Cmt assignments at indexes
            ' 0 to 3 come after that call.
            GlbPop.GLB_PopParam16(i).Initialize()
            GLB_PopParam16(i).Name = DEFFIL_GetStr(sr)                        ' About 256 byte
            GLB_PopParam16(i).Lower = CInt(DEFFIL_GetVal(sr))
            GLB_PopParam16(i).Upper = CInt(DEFFIL_GetVal(sr))
            GLB_PopParam16(i).Attrib = CInt(DEFFIL_GetVal(sr))
            GLB_PopParam16(i).Type = CInt(DEFFIL_GetVal(sr))
            GLB_PopParam16(i).Cmt(0) = DEFFIL_GetStr(sr)    ' About 256 byte
            GLB_PopParam16(i).Cmt(1) = DEFFIL_GetStr(sr)    ' About 256 byte
            GLB_PopParam16(i).Cmt(2) = DEFFIL_GetStr(sr)    ' About 256 byte
            GLB_PopParam16(i).Cmt(3) = DEFFIL_GetStr(sr)    ' About 256 byte
        Else
            ' This branch also initializes an entry and stores the name, in the English table. The
            ' remaining eight fields are consumed to keep the reader aligned.
            GlbPop.GLB_PopParam16_En(i).Initialize()
            GLB_PopParam16_En(i).Name = DEFFIL_GetStr(sr)                        ' About 256 byte
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetStr(sr)    ' About 256 byte
            DEFFIL_GetStr(sr)    ' About 256 byte
            DEFFIL_GetStr(sr)    ' About 256 byte
            DEFFIL_GetStr(sr)    ' About 256 byte
        End If
    End Sub
End Module
End Namespace
