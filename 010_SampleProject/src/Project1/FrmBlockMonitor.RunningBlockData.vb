Namespace Project1
Partial Friend Class FrmBlockMonitor

    '実行中ブロックの番号をドライバから取得し（Fp コマンド）、そのブロックのコマンド・データ値を保持する
    Private Function GetBlockActData() As Boolean
        ' Gets the running block number from the driver, stores it, then reads that block's two
        ' user-data values through GridDataBCE. Returns False only if the driver call fails.
        Dim InData As UInteger
        Dim OutData As UInteger
        Dim BlkNo As Int32

        If Not MSDA_cmd.MSDA_BlockMonitor(InData, OutData, BlkNo) Then Return False
        P_blockno = BlkNo
        ' Each block has two entries, so block 3 uses entries 6 and 7 and needs a length of 8. If
        ' shorter, P_Value_C and P_Value_D keep their old values.
        If GridDataBCE IsNot Nothing AndAlso GridDataBCE.Length >= P_blockno * 2 + 2 Then
            With GridDataBCE(P_blockno * 2)
                P_Value_C = CInt(GLB_user_data(CInt(.assortment), CInt(.no)))
            End With
            With GridDataBCE(P_blockno * 2 + 1)
                P_Value_D = CInt(GLB_user_data(CInt(.assortment), CInt(.no)))
            End With
        End If
        Return True
    End Function

End Class
End Namespace
