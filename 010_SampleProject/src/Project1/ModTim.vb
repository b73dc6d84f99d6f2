Namespace Project1
''' <summary>
''' Turns the number of open monitor-type forms, counted on the calling thread, into a scaling
''' factor.
''' </summary>
Module ModTim

    '******************************************************************************
    '* 機能     :[モニタ設定前チェック]
    '******************************************************************************
    Public Function TIM_GetJiKanZyouSu() As Double
        'Fix PANATERM-3_Signal353
        Dim mon_Count As Integer = 0
        Try
            For Each f As Form In Application.OpenForms
                ' Forms owned by another thread are not counted.
                If f.InvokeRequired = False Then
                    Dim cnt As String = f.Name
                    Select Case cnt
                        ' A form counts only if its Name matches one of these strings exactly.
                        Case "FrmMoni", "FrmMonitor", "FrmPom", "FrmAlm", "FrmTrbl", "FrmGadj", "FrmFitGain", "FrmFitGain2"
                            mon_Count += 1
                    End Select
                End If
            Next
        Catch ex As Exception
            ' On any exception, the count stays at whatever was reached before it.
            Exit Try
        End Try

        ' Each form adds 0.5, with one form giving 1.0. Three forms give 1 + 2/2 = 2.0, and no
        ' forms give 0.5.
        Dim rtn As Double = 1.0# + ((mon_Count - 1) / 2.0#)
        Return (rtn)
    End Function

End Module
End Namespace
