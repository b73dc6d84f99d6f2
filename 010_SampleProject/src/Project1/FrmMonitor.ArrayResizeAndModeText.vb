' Keeps logical sizes for a fixed set of named buffers in companion counter fields, so callers can
' set an array's size by name without reallocating it, and reads those sizes back as a length or
' an upper bound. RedimDummy is the single writer of the counters. RedimPreserveDummy goes through
' it with reallocation turned off, and the two getters read the counters. The last two functions
' turn the command-mode setting and the stop flag into localized toolbar text.
Option Strict On
Option Explicit On

Imports System.Threading
Imports SigType = Monitor.Glb_Dll.SignalType

Namespace Project1
Partial Friend Class FrmMonitor
    Inherits System.Windows.Forms.Form

#Region "宣言"

#End Region
#Region "Dim関連"
    ''' <summary>
    ''' A preserving call changes only the counter. A non-preserving call also replaces the array
    ''' with a fresh one of fixed upper bound 10000 (10001 elements), discarding its contents,
    ''' whatever size was asked for. A name with no case does nothing at all.
    ''' </summary>
    Private Sub RedimDummy(ByVal ArrayName As String, ByVal Number1 As Integer, Optional ByVal Number2 As Integer = 0, Optional ByVal Preserve As Boolean = False)

        Select Case ArrayName
            ' For the one-dimensional names the recorded bound is Number1, and Number2 is ignored.
            Case "m_SetData1"
                m_SetData1_Redim = Number1
                If Preserve = False Then
                    ReDim m_SetData1(10000)
                End If
            Case "m_SetData2"
                m_SetData2_Redim = Number1
                If Preserve = False Then
                    ReDim m_SetData2(10000)
                End If
            Case "m_SetData3"
                m_SetData3_Redim = Number1
                If Preserve = False Then
                    ReDim m_SetData3(10000)
                End If
            Case "m_HighLow"
                ' For the two-dimensional arrays the first dimension comes from Number1 and is
                ' reallocated on each non-preserving call, while the recorded bound is Number2.
                ' For example, (5, 3) gives a 6 by 10001 array and records 3.
                m_HighLow_Redim = Number2
                If Preserve = False Then
                    ReDim m_HighLow(Number1, 10000)
                End If
            Case "m_ExtHighLow"
                m_ExtHighLow_Redim = Number2
                If Preserve = False Then
                    ReDim m_ExtHighLow(Number1, 10000)
                End If
            Case "m_ExtMonHighLow"
                m_ExtMonHighLow_Redim = Number2
                If Preserve = False Then
                    ReDim m_ExtMonHighLow(Number1, 10000)
                End If
            Case "m_GetData1HighLow"
                m_GetData1HighLow_Redim = Number1
                If Preserve = False Then
                    ReDim m_GetData1HighLow(10000)
                End If
            Case "m_GetData2HighLow"
                m_GetData2HighLow_Redim = Number1
                If Preserve = False Then
                    ReDim m_GetData2HighLow(10000)
                End If
            Case "m_GetData3HighLow"
                m_GetData3HighLow_Redim = Number1
                If Preserve = False Then
                    ReDim m_GetData3HighLow(10000)
                End If
            Case "m_GetData1HighLow_ForPut"
                m_GetData1HighLow_ForPut_Redim = Number1
                If Preserve = False Then
                    ReDim m_GetData1HighLow_ForPut(10000)
                End If
            Case "m_GetData2HighLow_ForPut"
                m_GetData2HighLow_ForPut_Redim = Number1
                If Preserve = False Then
                    ReDim m_GetData2HighLow_ForPut(10000)
                End If
            Case "m_GetData3HighLow_ForPut"
                m_GetData3HighLow_ForPut_Redim = Number1
                If Preserve = False Then
                    ReDim m_GetData3HighLow_ForPut(10000)
                End If
            Case "m_GetAbsoluteEncoder"
                m_GetAbsoluteEncoder_Redim = Number1
                If Preserve = False Then
                    ReDim m_GetAbsoluteEncoder(10000)
                End If
        End Select
    End Sub
    Private Sub RedimPreserveDummy(ByVal ArrayName As String, ByVal Number1 As Integer, Optional ByVal Number2 As Integer = 0)
        ' Passes True, so the array and its contents stay as they are and only the recorded bound
        ' moves. This path therefore never grows the real storage beyond the 10001 elements set by
        ' the last non-preserving call.
        RedimDummy(ArrayName, Number1, Number2, True)
    End Sub

    ''' <summary>
    ''' Lengths come from the recorded bounds, not from the physical arrays. A bound of 4 reports 5
    ''' even though 10001 slots exist. Names without a case fall out of the Select, and the function
    ''' returns 0, the Integer default.
    ''' </summary>
    Private Function GetDummyArrayLength(ByVal ArrayName As String) As Integer
        Select Case ArrayName
            Case "m_SetData1"
                Return m_SetData1_Redim + 1
            Case "m_SetData2"
                Return m_SetData2_Redim + 1
            Case "m_SetData3"
                Return m_SetData3_Redim + 1
            Case "m_HighLow"
                ' The count is 57 rows times the recorded bound plus one, so callers get the last
                ' column as count \ 57 - 1. For example, a recorded bound of 2 gives 57 * 3 = 171.
                Return (m_HighLow_Redim + 1) * 57
            Case "m_GetData1HighLow"
                Return m_GetData1HighLow_Redim + 1
            Case "m_GetData2HighLow"
                Return m_GetData2HighLow_Redim + 1
            Case "m_GetData3HighLow"
                Return m_GetData3HighLow_Redim + 1
            Case "m_GetData1HighLow_ForPut"
                Return m_GetData1HighLow_ForPut_Redim + 1
            Case "m_GetData2HighLow_ForPut"
                Return m_GetData2HighLow_ForPut_Redim + 1
            Case "m_GetData3HighLow_ForPut"
                Return m_GetData3HighLow_ForPut_Redim + 1
            Case "m_GetAbsoluteEncoder"
                Return m_GetAbsoluteEncoder_Redim + 1
        End Select
    End Function

    ''' <summary>
    ''' Returns the value last recorded by RedimDummy for that name. For the one-dimensional names
    ''' this is one less than GetDummyArrayLength. Unlisted names give 0.
    ''' </summary>
    Private Function GetDummyArrayUbound(ByVal ArrayName As String) As Integer
        Select Case ArrayName
            Case "m_SetData1"
                Return m_SetData1_Redim
            Case "m_SetData2"
                Return m_SetData2_Redim
            Case "m_SetData3"
                Return m_SetData3_Redim
            Case "m_HighLow"
                Return m_HighLow_Redim
            Case "m_GetData1HighLow"
                Return m_GetData1HighLow_Redim
            Case "m_GetData2HighLow"
                Return m_GetData2HighLow_Redim
            Case "m_GetData3HighLow"
                Return m_GetData3HighLow_Redim
            Case "m_GetData1HighLow_ForPut"
                Return m_GetData1HighLow_ForPut_Redim
            Case "m_GetData2HighLow_ForPut"
                Return m_GetData2HighLow_ForPut_Redim
            Case "m_GetData3HighLow_ForPut"
                Return m_GetData3HighLow_ForPut_Redim
            Case "m_GetAbsoluteEncoder"
                Return m_GetAbsoluteEncoder_Redim

        End Select
    End Function
#End Region

    Private Function GetCmdModeText() As String
        ' A mode of zero selects the output text, and any other mode value selects the amp-reset
        ' text.
        If GLB_MonitorCmdMode = 0 Then
            'Out
            Return rm.GetString("FrmMonitor_FrmMonitor_CmdMode_Output").ToString
        Else
            'Amp
            Return rm.GetString("FrmMonitor_FrmMonitor_CmdMode_AmpReset").ToString
        End If
    End Function

    ''' <summary>
    ''' The mode picks the monitoring family of texts or the outputting family, and fCmdStop picks
    ''' the stopped variant within it, giving four possible strings.
    ''' </summary>
    Private Function GetTcmdModeText() As String
        If GLB_MonitorCmdMode = 0 Then
            If fCmdStop Then
                'モニタ中指令0
                Return rm.GetString("FrmMonitor_FrmMonitor_ToolBer_MonitorStop").ToString
            Else
                'モニタ中
                Return rm.GetString("FrmMonitor_FrmMonitor_ToolBer_Monitor").ToString
            End If
        Else
            ' Any nonzero mode lands here. The stop flag is read the same way as in the monitoring
            ' branch, so both branches switch to their stopped text together.
            If fCmdStop Then
                '出力中指令0
                Return rm.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPutStop").ToString
            Else
                '出力中
                Return rm.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPut").ToString
            End If
        End If
    End Function
End Class
End Namespace
