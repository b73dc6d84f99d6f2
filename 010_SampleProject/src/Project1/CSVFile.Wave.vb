Option Strict Off
Option Explicit On

Namespace Project1
Partial Module CsvFil
    '≫
    ''' <summary>
    ''' 信号No.のインポート: field mj is the signal of channel mj - 1, up to SokuteiNum channels;
    ''' the others are cleared. no = 0 fills GLB_WaveMC, any other value GLB_WaveMCRef(no - 1). A
    ''' status row (IsStatus) names the signals whose data follow, so it also marks their data valid.
    ''' </summary>
    Private Sub GetWaveSignalNo(ByRef GetItem() As String, ByRef i As Short, ByRef no As Short,
                                ByVal IsStatus As Boolean, Optional ByRef Write As Boolean = True)
        Dim mj, mLast As Integer
        Dim k As Short
        k = 0
        Try
            If GetItem.Length <= 0 Then Exit Sub
            mLast = GetItem.Length
            If Write Then
                Dim MC As MesCond = If(no = 0, GLB_WaveMC, GLB_WaveMCRef(no - 1))
                For j As Integer = LBound(MC.MesNo) To UBound(MC.MesNo)
                    MC.MesNo(j) = 0
                    MC.MesReq(j) = False
                Next
                For mj = 1 To Math.Min(mLast - 1, UBound(MC.MesNo) + 1)
                    If mj > MC.SokuteiNum Then Exit For
                    MC.MesNo(mj - 1) = CShort(GetItem(mj))
                    MC.MesReq(mj - 1) = True
                Next mj
                If IsStatus Then
                    For j As Integer = 0 To UBound(WGDAT)
                        If no = 0 Then
                            WGDAT(j).DataValid = MC.MesReq(j)
                        Else
                            WGDATRef(no - 1, j).DataValid = MC.MesReq(j)
                        End If
                    Next
                End If
                If no = 0 Then
                    ' As the older reader does: only the signals the file names stay selected.
                    For j As Integer = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                        GLB_GrpMsrItm(j).Selected = Array.IndexOf(MC.MesNo, GLB_GrpMsrItm(j).ShingouNo, 0, mj - 1) >= 0
                    Next
                End If
                If no = 0 Then GLB_WaveMC = MC Else GLB_WaveMCRef(no - 1) = MC
            End If
            k = mLast
            Exit Sub
        Catch ex As Exception
            k = 0
        Finally
            i = k
        End Try
    End Sub

    ''' <summary>
    ''' The DISP, COLOR and BOLD rows: field mj goes to channel mj - 1 of WGDAT (no = 0) or of
    ''' WGDATRef(no - 1), up to the channel count that the NUM row gave.
    ''' </summary>
    Private Sub GetWaveDisplayItem(ByRef GetItem() As String, ByRef i As Short, ByVal no As Short, ByVal Write As Boolean, ByVal Item As Integer)
        Dim mj, mLast As Integer
        Dim k As Short
        k = 0
        Try
            If GetItem.Length <= 0 Then Exit Sub
            mLast = GetItem.Length
            If Write Then
                Dim cnt As Integer = If(no = 0, GLB_WaveMC.SokuteiNum, GLB_WaveMCRef(no - 1).SokuteiNum)
                For mj = 1 To Math.Min(mLast - 1, UBound(WGDAT) + 1)
                    If mj > cnt Then Exit For
                    Dim v As Integer = CInt(GetItem(mj))
                    If no = 0 Then
                        Select Case Item
                            Case 0 : WGDAT(mj - 1).ChkDsp = v
                            Case 1 : WGDAT(mj - 1).ColPlot = v
                            Case 2 : WGDAT(mj - 1).Thick = v
                        End Select
                    Else
                        Select Case Item
                            Case 0 : WGDATRef(no - 1, mj - 1).ChkDsp = v
                            Case 1 : WGDATRef(no - 1, mj - 1).ColPlot = v
                            Case 2 : WGDATRef(no - 1, mj - 1).Thick = v
                        End Select
                    End If
                Next mj
            End If
            k = mLast
            Exit Sub
        Catch ex As Exception
            k = 0
        Finally
            i = k
        End Try
    End Sub
    '≫
    ''' <summary>表示／非表示のインポート</summary>
    Private Sub GetWaveDisp(ByRef GetItem() As String, ByRef i As Short, ByRef no As Short, Optional ByRef Write As Boolean = True)
        GetWaveDisplayItem(GetItem, i, no, Write, 0)
    End Sub
    '≫
    ''' <summary>表色のインポート</summary>
    Private Sub GetWaveColor(ByRef GetItem() As String, ByRef i As Short, ByRef no As Short, Optional ByRef Write As Boolean = True)
        GetWaveDisplayItem(GetItem, i, no, Write, 1)
    End Sub
    '≫
    ''' <summary>細線／太線のインポート</summary>
    Private Sub GetWaveBold(ByRef GetItem() As String, ByRef i As Short, ByRef no As Short, Optional ByRef Write As Boolean = True)
        GetWaveDisplayItem(GetItem, i, no, Write, 2)
    End Sub
End Module
End Namespace
