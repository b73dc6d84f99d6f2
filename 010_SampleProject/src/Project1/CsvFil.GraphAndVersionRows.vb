' Turns rows of an already split CSV file into module and global state: per-channel waveform
' samples, frequency-graph conditions, view settings, readiness flags and sample buffers, CPU
' version numbers, a motor model string and a range-out flag. Every routine keeps one contract:
' GetItem holds one row's fields with field 0 never stored, Write = False stores nothing yet still
' reports the count, and the ByRef i receives GetItem.Length on success or 0 when the array is
' empty or a conversion throws. Where a routine takes no, 0 selects the main buffers (WGDAT,
' FileRD) and any other value selects a reference set. Condition rows are written into both FileRD
' and FileRefRD, so main and reference data share one set of conditions.
Option Strict Off
Option Explicit On

Namespace Project1
Partial Module CsvFil

#Region "[ﾃﾞｰﾀ取得ｻﾌﾞﾙｰﾁﾝ]"

    ''' <summary>
    ''' Stores one waveform sample row: GetItem(1) is the 1-based sample position and each field
    ''' from index 2 on is one channel's raw value, so field j lands in channel j - 2 at Graph and
    ''' NamaGraph index GetItem(1) - 1. For example the row "x,5,100,200" writes sample index 4 of
    ''' channels 0 and 1. no = 0 writes WGDAT, checked against GLB_WaveMC.SokuteiNum; no = n writes
    ''' WGDATRef(n - 1, ...), checked against GLB_WaveMCRef(n - 1).
    ''' </summary>
    Private Sub GetWaveData(ByRef GetItem() As String, ByRef i As Short, ByRef no As Short, Optional ByRef Write As Boolean = True)
        Dim j As Integer
        Dim err_ret As Short

        err_ret = 0

        Try

            ' Exit Sub still runs the Finally block, so an empty row reports i = 0 because err_ret
            ' was never changed.
            If GetItem.Length <= 0 Then
                Exit Sub
            End If

            Dim utmp As Integer = GetItem.Length

            If Write = True Then
                For j = 0 To utmp
                    Select Case j
                        ' Columns 0 and 1 carry no channel value, and columns beyond UBound(MesNo)
                        ' + 2 have no signal number to map to, so those columns store nothing.
                        Case 0, 1
                            '補正なし
                        Case Is < LBound(WGD.GLB_WaveMC.MesNo) + 2
                            '補正なし
                        Case Is > UBound(WGD.GLB_WaveMC.MesNo) + 2
                            '補正なし
                        Case Else
                            ' The gain stays 1.0 when no measurement item carries this channel's
                            ' signal number or the matching item is not an analog signal.
                            Dim ゲイン As Double = 1.0
                            Dim flg_Wfg_Ppu As Boolean = False

                            ' Only the first item whose ShingouNo equals the channel's MesNo is
                            ' used; Exit For leaves after it whatever its kind.
                            For p As Short = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
                                If (Glb0.GLB_GrpMsrItm(p).ShingouNo = WGD.GLB_WaveMC.MesNo(j - 2)) Then
                                    If (Glb0.GLB_GrpMsrItm(p).Syurui = Glb0.GrpMsrItmSyurui.AnalogSignal) Then
                                        ' The frame scale is used only for a WFG frame, a "[V]"
                                        ' unit and a Scaling of exactly 1.0; that case also sets
                                        ' flg_Wfg_Ppu, which selects the rounded store below. Any
                                        ' other analog item uses its own Scaling as the gain.
                                        If (Glb0.GLB_MatchFrameType.WFG = True) Then
                                            If (Glb0.GLB_GrpMsrItm(p).Unit = "[V]") Then
                                                If (Glb0.GLB_GrpMsrItm(p).Scaling = 1.0) Then
                                                    ゲイン = Glb0.GLB_GrpMsrItm(p).Scaling * Glb0.GLB_MatchFrame.scale
                                                    flg_Wfg_Ppu = True
                                                End If
                                            End If
                                        End If
                                        If (flg_Wfg_Ppu = False) Then
                                            ゲイン = Glb0.GLB_GrpMsrItm(p).Scaling
                                        End If
                                    End If
                                    Exit For
                                End If
                            Next

                            Dim flg_PoNum_Err As Boolean

                            ' With the frame scale, the scaled value is rounded half away from
                            ' zero: raw 7 with gain 0.5 gives 3.5 and stores 4, raw -7 stores -4.
                            ' NamaGraph keeps the unscaled raw value in both branches.
                            If flg_Wfg_Ppu = True Then
                                Select Case no
                                    Case 0
                                        ' j - 1 is the 1-based channel number, so channel j - 2 is
                                        ' written only while it is within SokuteiNum; the first
                                        ' column past it sets flg_PoNum_Err and ends the loop, so
                                        ' later columns are dropped.
                                        If (j - 1) <= WGD.GLB_WaveMC.SokuteiNum Then
                                            WGD.WGDAT(j - 2).Graph(CInt(GetItem(1)) - 1) = Math.Round(CInt(GetItem(j)) * ゲイン, MidpointRounding.AwayFromZero)
                                            WGD.WGDAT(j - 2).NamaGraph(CInt(GetItem(1)) - 1) = CInt(GetItem(j))
                                        Else
                                            flg_PoNum_Err = True
                                        End If
                                    Case Else
                                        ' Reference set no - 1 is checked against its own
                                        ' SokuteiNum and addressed through the first dimension of
                                        ' WGDATRef.
                                        If (j - 1) <= WGD.GLB_WaveMCRef(no - 1).SokuteiNum Then
                                            WGD.WGDATRef(no - 1, j - 2).Graph(CInt(GetItem(1)) - 1) = Math.Round(CInt(GetItem(j)) * ゲイン, MidpointRounding.AwayFromZero)
                                            WGD.WGDATRef(no - 1, j - 2).NamaGraph(CInt(GetItem(1)) - 1) = CInt(GetItem(j))
                                        Else
                                            flg_PoNum_Err = True
                                        End If
                                End Select
                            Else


                                Select Case no
                                    Case 0
                                        If (j - 1) <= WGD.GLB_WaveMC.SokuteiNum Then
                                            ' Without the frame scale the product is assigned with
                                            ' no explicit rounding.
                                            WGD.WGDAT(j - 2).Graph(CInt(GetItem(1)) - 1) = CInt(GetItem(j)) * ゲイン
                                            WGD.WGDAT(j - 2).NamaGraph(CInt(GetItem(1)) - 1) = CInt(GetItem(j))
                                        Else
                                            flg_PoNum_Err = True
                                        End If
                                    Case Else
                                        If (j - 1) <= WGD.GLB_WaveMCRef(no - 1).SokuteiNum Then
                                            WGD.WGDATRef(no - 1, j - 2).Graph(CInt(GetItem(1)) - 1) = CInt(GetItem(j)) * ゲイン
                                            WGD.WGDATRef(no - 1, j - 2).NamaGraph(CInt(GetItem(1)) - 1) = CInt(GetItem(j))
                                        Else
                                            flg_PoNum_Err = True
                                        End If
                                End Select
                            End If
                            If flg_PoNum_Err = True Then
                                Exit For
                            End If
                    End Select
                Next j
            End If

            ' i reports the full field count even when columns were skipped or the loop stopped
            ' early on flg_PoNum_Err.
            err_ret = utmp
        Catch ex As Exception
            ' A non-numeric field or an index outside a buffer lands here and reports 0; values
            ' already written earlier in the row stay in place.
            err_ret = 0
        Finally
            i = err_ret
        End Try
    End Sub

    ''' <summary>
    ''' Reads the frequency-graph conditions into FileRD and copies each one into FileRefRD right
    ''' away, so main and reference data always share the same point count, sampling, offset and
    ''' mode settings.
    ''' </summary>
    Private Sub GetFreqGraphCondition(ByRef GetItem() As String, ByRef i As Short, Optional ByRef Write As Boolean = True)
        Dim j As Integer
        Dim err_ret As Short

        err_ret = 0

        Try

            If GetItem.Length <= 0 Then
                Exit Sub
            End If

            Dim utmp As Integer = GetItem.Length

            If Write = True Then
                For j = 0 To utmp
                    Select Case j
                        Case 0
                            '補正なし
                        Case 1
                            FileRD.Pnt = CInt(GetItem(j))
                            FileRefRD.Pnt = FileRD.Pnt
                        Case 2
                            FileRD.Smp = CShort(GetItem(j))
                            FileRefRD.Smp = FileRD.Smp
                        Case 4
                            FileRD.Off = CInt(GetItem(j))
                            FileRefRD.Off = FileRD.Off
                        Case 5
                            FileRD.BuI = CShort(GetItem(j))
                            FileRefRD.BuI = FileRD.BuI
                        Case 6
                            FileRD.KisyuCode = CInt(GetItem(j))
                            FileRefRD.KisyuCode = FileRD.KisyuCode
                        Case 7
                            FileRD.Mode = CShort(GetItem(j))
                            FileRefRD.Mode = FileRD.Mode
                            ' Field 3 is read only here, once Mode from field 7 is known: Mode 0
                            ' stores it as Amp and any other Mode as Trq, leaving the other of the
                            ' two unchanged.
                            If FileRD.Mode = 0 Then
                                FileRD.Amp = CInt(GetItem(3))
                                FileRefRD.Amp = FileRD.Amp
                            Else
                                FileRD.Trq = CInt(GetItem(3))
                                FileRefRD.Trq = FileRD.Trq
                            End If
                    End Select
                Next j
            End If

            err_ret = utmp
        Catch ex As Exception
            err_ret = 0
        Finally
            i = err_ret
        End Try
    End Sub

    ''' <summary>
    ''' Reads the extended condition row, where field 2 supplies the Fce value.
    ''' </summary>
    Private Sub GetFreqGraphConditionV35(ByRef GetItem() As String, ByRef i As Short, Optional ByRef Write As Boolean = True)
        Dim j As Integer
        Dim err_ret As Short

        err_ret = 0

        Try

            If GetItem.Length <= 0 Then
                Exit Sub
            End If

            Dim utmp As Integer = GetItem.Length

            If Write = True Then
                Dim Temp_Fce As Short
                For j = 0 To utmp
                    Select Case j
                        Case 0
                            '補正なし
                        Case 1
                            If (CShort(GetItem(j)) And &H1) <> 0 Then
                            Else
                            End If
                        Case 2
                            Temp_Fce = CShort(GetItem(j))
                            ' The value from the row is kept only when GLB_FftFceEnabled is set;
                            ' otherwise Fce is forced to 0 and marked disabled, whatever the file
                            ' holds. Either result is mirrored into FileRefRD.
                            If GLB_FftFceEnabled = True Then
                                FileRD.FceEnabled = True
                                FileRD.Fce = Temp_Fce
                            Else
                                FileRD.FceEnabled = False
                                FileRD.Fce = 0
                            End If
                            FileRefRD.FceEnabled = FileRD.FceEnabled
                            FileRefRD.Fce = FileRD.Fce

                    End Select
                Next j
            End If

            err_ret = utmp
        Catch ex As Exception
            err_ret = 0
        Finally
            i = err_ret
        End Try
    End Sub


    ''' <summary>
    ''' Fields 1 to 10 fill FileFV's view settings in fixed order, each converted with CShort;
    ''' unlike the condition rows, nothing is copied to a reference set.
    ''' </summary>
    Private Sub GetFreqGraphView(ByRef GetItem() As String, ByRef i As Short, Optional ByRef Write As Boolean = True)
        Dim j As Integer
        Dim err_ret As Short

        err_ret = 0

        Try

            If GetItem.Length <= 0 Then
                Exit Sub
            End If

            Dim utmp As Integer = GetItem.Length

            If Write = True Then
                For j = 0 To utmp
                    Select Case j
                        Case 0
                            '補正なし
                        Case 1
                            FileFV.FrqPos = CShort(GetItem(j))
                        Case 2
                            FileFV.FrqMag = CShort(GetItem(j))
                        Case 3
                            FileFV.PsePos = CShort(GetItem(j))
                        Case 4
                            FileFV.PseMag = CShort(GetItem(j))
                        Case 5
                            FileFV.TimPos = CShort(GetItem(j))
                        Case 6
                            FileFV.TimMag = CShort(GetItem(j))
                        Case 7
                            FileFV.Smoothing = CShort(GetItem(j))
                        Case 8
                            FileFV.CurSw = CShort(GetItem(j))
                        Case 9
                            FileFV.CurPos = CShort(GetItem(j))
                        Case 10
                            FileFV.CovSw = CShort(GetItem(j))
                    End Select
                Next j
            End If

            err_ret = utmp
        Catch ex As Exception
            err_ret = 0
        Finally
            i = err_ret
        End Try
    End Sub


    Private Sub GetFreqGraphStat(ByRef GetItem() As String, ByRef i As Short, Optional ByRef Write As Boolean = True)
        Dim j As Integer
        Dim err_ret As Short

        err_ret = 0

        Try

            If GetItem.Length <= 0 Then
                Exit Sub
            End If

            Dim utmp As Integer = GetItem.Length

            If Write = True Then
                For j = 0 To utmp
                    Select Case j
                        Case 0
                            '補正なし
                        Case 1
                            ' A skip flag leaves the current DataReady untouched; Exit Select only
                            ' skips this field, so field 2 is still read. Any nonzero number
                            ' counts as ready, so "2" gives True and "0" gives False.
                            If GLB_DEFFIL_SkipFrqDat Then Exit Select
                            FileRD.DataReady = (CShort(GetItem(j)) <> 0)
                        Case 2
                            If GLB_DEFFIL_SkipFrqRefDat Then Exit Select
                            FileRefRD.DataReady = (CShort(GetItem(j)) <> 0)
                    End Select
                Next j
            End If

            err_ret = utmp
        Catch ex As Exception
            err_ret = 0
        Finally
            i = err_ret
        End Try
    End Sub

    ''' <summary>
    ''' Stores one frequency sample: field 1 is the 1-based buffer index, field 2 an offset A1 and
    ''' field 3 a value that is doubled and added to A1. For example "x,10,1,100" stores 201 at
    ''' RBuf(9). no = 0 writes FileRD.RBuf, any other no writes FileRefRD.RBuf.
    ''' </summary>
    Private Sub GetFreqGraphData(ByRef GetItem() As String, ByRef i As Short, ByRef no As Short, Optional ByRef Write As Boolean = True)
        Dim j As Integer
        Dim err_ret As Short
        Dim y As Short
        Dim A1 As Short
        Dim A2 As Integer

        err_ret = 0

        Try

            If GetItem.Length <= 0 Then
                Exit Sub
            End If

            Dim utmp As Integer = GetItem.Length

            If Write = True Then
                For j = 0 To utmp
                    Select Case j
                        Case 0
                            '補正なし
                        Case 1
                            '補正なし
                        Case 2
                            A1 = CShort(GetItem(j))
                        Case 3
                            ' This relies on field 2 having set A1 earlier in the same pass, which
                            ' the ascending loop guarantees; A1 starts at 0 for each call.
                            y = CShort(GetItem(j)) * 2 + A1
                            A2 = CInt(GetItem(1)) - 1
                            Select Case no
                                Case 0
                                    FileRD.RBuf(A2) = y
                                Case Else
                                    FileRefRD.RBuf(A2) = y
                            End Select
                    End Select
                Next j
            End If

            err_ret = utmp
        Catch ex As Exception
            err_ret = 0
        Finally
            i = err_ret
        End Try
    End Sub

    Private Sub GetFftGraphData(ByRef GetItem() As String, ByRef i As Short, ByRef no As Short, Optional ByRef Write As Boolean = True)
        Dim j As Integer
        Dim err_ret As Short

        err_ret = 0

        Try

            If GetItem.Length <= 0 Then
                Exit Sub
            End If

            Dim utmp As Integer = GetItem.Length

            If Write = True Then
                For j = 0 To utmp
                    Select Case j
                        Case 0
                            '補正なし
                    End Select
                Next j
            End If

            err_ret = utmp
        Catch ex As Exception
            err_ret = 0
        Finally
            i = err_ret
        End Try
    End Sub

    ''' <summary>
    ''' Reads up to three major/minor version pairs into GLB_CpuVer(0) to GLB_CpuVer(2): each odd
    ''' field is a major and the following even field its minor, after which j2 moves to the next
    ''' entry. For example "x,0x01,0x02,0x03,0x04" sets entry 0 to 1.2 and entry 1 to 3.4.
    ''' </summary>
    Private Sub GetCPUVER(ByRef GetItem() As String, ByRef i As Short, Optional ByRef Write As Boolean = True)
        Dim j As Integer
        Dim err_ret As Short
        Dim j2 As Integer

        err_ret = 0

        Try

            If GetItem.Length <= 0 Then
                Exit Sub
            End If

            Dim utmp As Integer = GetItem.Length

            If Write = True Then
                j2 = 0
                For j = 0 To utmp
                    Select Case j
                        Case 0
                            '補正なし
                        Case Else
                            ' Reading stops at the first empty field or once three pairs are
                            ' stored, so a later pair never overwrites an entry.
                            If j2 > 2 OrElse GetItem(j) = "" Then Exit For
                            If j Mod 2 > 0 Then
                                ' The "0x" prefix is rewritten to "&H" so Val reads the text as
                                ' hexadecimal: "0x1A" becomes "&H1A" and yields 26, while a plain
                                ' "12" stays decimal 12.
                                GLB_CpuVer(j2).major = CShort(Val(Replace(GetItem(j), "0x", "&H")))
                            Else
                                GLB_CpuVer(j2).minor = CShort(Val(Replace(GetItem(j), "0x", "&H")))
                                j2 = j2 + 1
                            End If
                    End Select
                Next j
            End If

            err_ret = utmp
        Catch ex As Exception
            err_ret = 0
        Finally
            i = err_ret
        End Try
    End Sub


    Private Sub GetCPUVEREXT(ByRef GetItem() As String, ByRef i As Short, Optional ByRef Write As Boolean = True)
        Dim err_ret As Short
        Dim verNo As Integer

        err_ret = 0

        Try

            If GetItem.Length <= 0 Then
                Exit Sub
            End If
            ' For any other model this exits before touching GLB_CpuVerExt, and since err_ret is
            ' still 0 the Finally reports i = 0 rather than the field count.
            If Glb0.GLB_Model <> 26 Then Exit Sub

            Dim utmp As Integer = GetItem.Length

            If Write = True Then
                ' Field 1 is the entry index; a non-integer index stores nothing yet still reports
                ' success. Fields 2 and 3 are kept as raw strings without conversion.
                If Integer.TryParse(GetItem(1), verNo) = True Then
                    GLB_CpuVerExt(verNo).Version = GetItem(2)
                    GLB_CpuVerExt(verNo).Revision = GetItem(3)
                End If

            End If

            err_ret = utmp
        Catch ex As Exception
            err_ret = 0
        Finally
            i = err_ret
        End Try
    End Sub

    Private Sub GetMOTORMODEL(ByRef GetItem() As String, ByRef i As Short, Optional ByRef Write As Boolean = True)
        Dim j As Integer
        Dim err_ret As Short
        Dim retModelNo As String

        err_ret = 0

        Try

            If GetItem.Length <= 0 Then
                Exit Sub
            End If

            Dim utmp As Integer = GetItem.Length

            If Write = True Then

                retModelNo = ""
                For j = 0 To utmp
                    Select Case j
                        Case 0
                            '補正なし
                        Case 1
                            retModelNo = GetItem(j)
                        Case 2
                            '補正なし
                    End Select
                Next j

                ' Field 1 becomes the motor model exactly as read, without trimming; field 2 is
                ' never stored.
                Glb0.GLB_MotModel.Model = retModelNo
            End If

            err_ret = utmp
        Catch ex As Exception
            err_ret = 0
        Finally
            i = err_ret
        End Try
    End Sub

    Private Sub GetPARTICULARAPPLICATION(ByRef GetItem() As String, ByRef i As Short, Optional ByRef Write As Boolean = True)
        Dim j As Integer
        Dim err_ret As Short
        Dim retSelect As String

        err_ret = 0

        Try

            If GetItem.Length <= 0 Then
                Exit Sub
            End If

            Dim utmp As Integer = GetItem.Length

            If Write = True Then

                retSelect = ""
                For j = 0 To utmp
                    Select Case j
                        Case 0
                            '補正なし
                        Case 1
                            retSelect = GetItem(j)
                        Case 2
                            '補正なし
                    End Select
                Next j

                ' Only the exact text "1" turns range-out on; "0", "01" or " 1" all turn it off.
                If retSelect = "1" Then
                    GLB_RangeOut = True
                Else
                    GLB_RangeOut = False
                End If

            End If


            err_ret = utmp
        Catch ex As Exception
            err_ret = 0
        Finally
            i = err_ret
        End Try

    End Sub

#End Region


End Module
End Namespace
