' Sends fixed-format requests to the connected drive and decodes the replies into out parameters
' or shared tables in Glb0. Every method writes the shared com fields (d_axis, d_cmd, d_mode, d_N,
' d_RN and send_buf) and then calls com.COM_DriverAccess. It then reads com.rcv_buf, so all header
' fields and payload words must be set again just before each call. Most methods bracket the
' exchange with MSDA_cmd.MSDA_Lock(True) and MSDA_Lock(False), and several first check
' Glb0.GLB_ExtCmdSupported. Multi-byte values are read with define.UTY_BtoL or UTY_BtoS, and
' written with UTY_LtoB, passing the bytes from the highest buffer index down to the lowest.
Option Explicit On
Namespace Project1
Module MSDA6_cmd

	Private Function GetVerExt(ByRef buf As Glb0.VerTypeExt, ByVal main As Integer, ByVal Chain As Boolean) As Boolean
		GetVerExt = False
		Dim sub_x As String = ""
		Dim count As Integer = 1
		' A chained item may have up to six revision parts; any other item has one.
		If (Chain) Then count = 6
		Try
			' The Finally block clears this flag on every exit, including the early Returns and
			' success, so it is True only while the queries run.
			com.ChkA6Supported = True

			com.d_axis = Glb0.GLB_axis_no
			com.d_cmd = 0
			com.d_mode = 12
			com.d_N = 2
			com.d_RN = 8
			' Word 0 selects the item and word 1 selects the part: 0 asks for the main version and
			' 1..count ask for the revision parts.
			com.send_buf(0) = main
			com.send_buf(1) = 0

			' Only a result of -1 counts as success here. The version text comes from rcv_buf
			' through UTY_BufToStr and then UTY_AstToNul.
			If (com.COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, -1, 0, &H80S) = -1) Then
				buf.Version = uty.UTY_AstToNul(uty.UTY_BufToStr(com.rcv_buf, 2, 6))
			Else
				' If the first query fails, both strings become "0.00" and the method returns
				' False, leaving Active as Initialize set it.
				buf.Version = "0.00"
				buf.Revision = "0.00"
				Return GetVerExt
			End If

			For i As Integer = 1 To count
				com.d_axis = Glb0.GLB_axis_no
				com.d_cmd = 0
				com.d_mode = 12
				com.d_N = 2
				com.d_RN = 8
				com.send_buf(0) = main
				com.send_buf(1) = i

				If (com.COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, -1, 0, &H80S) = -1) Then
					sub_x = uty.UTY_AstToNul(uty.UTY_BufToStr(com.rcv_buf, 2, 6))
					' A reply of "00.00" ends the chain early and is not appended.
					If (sub_x = "00.00") Then Exit For
					buf.Revision &= sub_x & "."
				Else
					' If a revision query fails, any parts already gathered are replaced by "0.00"
					' and the method returns False, even though Version was read.
					buf.Revision = "0.00"
					com.ChkA6Supported = False
					Return GetVerExt
				End If
			Next
			buf.Revision = buf.Revision.TrimEnd("."c)
			buf.Active = True
			GetVerExt = True
		Catch ex As Exception
			com.ChkA6Supported = False
		Finally
			com.ChkA6Supported = False
		End Try
	End Function

	''' <summary>
	''' Fills one VerTypeExt for each entry of GLB_DefVerName and returns True if at least one query
	''' succeeded.
	''' </summary>
	Public Function MSDA6_VerExt(ByRef CpuVerExt() As Glb0.VerTypeExt) As Boolean
		'CPUバージョン詳細取得
		MSDA6_VerExt = False
		Dim ok As Boolean = False
		Dim l As Integer
		Dim item As Glb0.VerTypeExt
		' GLB_DefVerNameCount is used as an upper bound, so the ReDim and the loop cover Count+1
		' entries.
		Glb0.GLB_CpuVerExtCount = Glb0.GLB_DefVerNameCount
		ReDim CpuVerExt(Glb0.GLB_DefVerNameCount)
		item = Nothing
		For l = 0 To Glb0.GLB_DefVerNameCount
			CpuVerExt(l).Initialize()
			' The single `item` is reset before each query so that a failed query cannot carry
			' data over from the previous entry. Entries that fail stay in their initialized
			' state.
			item.Initialize()
			If (GetVerExt(item, Glb0.GLB_DefVerName(l).No, Glb0.GLB_DefVerName(l).Chain)) Then
				CpuVerExt(l) = item
				ok = True
			Else
				' If COM_Err(&H80) is False, the whole scan stops and the method returns False,
				' with no message and no change to GLB_Model. Otherwise the next entry is tried.
				If com.COM_Err(&H80) = False Then GoTo ErrExit
			End If
		Next

		' This branch runs only when every query failed. It sets GLB_Model and shows a
		' communication error, and the method still returns False.
		If ok = False Then
			Glb0.GLB_Model = 25
			MsgBox(GLB15.rm.GetString("MSDA6_cmd_MSDA_cmd6_MSDA6_VerExt_Fail").ToString, MsgBoxStyle.OkOnly, GLB15.rm.GetString("CommunicationError").ToString)
		Else
			MSDA6_VerExt = True
		End If

		Exit Function

ErrExit:
	End Function

	''' <summary>
	''' Sends the single word `para` to the axis passed in, not to the global axis. It returns 0 if
	''' the send is not treated as an error or if the lock cannot be taken, and -1 on the error
	''' branch.
	''' </summary>
	Public Function MSDA6_SendAIAutoAdjustment(ByVal axis_no As Short, ByRef para As Short, ByRef ErrByt As Short) As Short
		MSDA6_SendAIAutoAdjustment = 0
		Dim r As Short
		Dim d_axis As Short
		Dim d_cmd As Short
		Dim d_mode As Short
		Dim d_N As Short
		Dim d_RN As Short

		'ロック状態確認＆ロック
		If Not MSDA_cmd.MSDA_Lock(True) Then Exit Function

		'-------------------------------
		'パラメタデータ送信
		'-------------------------------
		d_axis = axis_no
		d_cmd = &H3S
		d_mode = &H0S
		d_N = &H1S
		d_RN = &H1S
		com.send_buf(0) = para

		r = com.COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, &H0S)

		' A non-zero result takes the error branch: ErrByt gets the code from COM_GetErr, the lock
		' is released and the method returns -1.
		If (r <> 0) Then
			ErrByt = com.COM_GetErr(&H0)
			MSDA6_SendAIAutoAdjustment = -1
			Void = MSDA_cmd.MSDA_Lock(False)
			Exit Function
		End If
		Void = MSDA_cmd.MSDA_Lock(False)

	End Function

	''' <summary>
	''' Reads 32 blocks of 32 four-byte samples for measurement `Item`, which is 1024 samples in
	''' all. It stores each sample scaled in DatBuf and raw in NamaDatBuf, and returns -1 on success
	''' or 0 on failure.
	''' </summary>
	Public Function MSDA6_trans_graph32(ByRef DatBuf() As Double, ByRef NamaDatBuf() As Double, ByRef Item As Short, Optional ByVal Scaling As Double = 1) As Short
		MSDA6_trans_graph32 = 0
		Dim Dummy(10000) As Byte
		Dim block_cnt As Short = 0
		Dim i As Short
		Dim r As Short

		Do
			Panaterm.UpdStat(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_trans_graph_Block").ToString & block_cnt)
			Panaterm.UpdPbar(block_cnt, 15)

			'コマンド設定
			com.d_axis = Glb0.GLB_axis_no
			com.d_cmd = &HAS
			com.d_mode = &H6S
			com.d_N = &H2S
			com.d_RN = &H83S
			' Word 0 carries the block number and word 1 the item, so the blocks are requested in
			' order 0 to 31.
			com.send_buf(0) = block_cnt
			com.send_buf(1) = Item

			FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_trans_graph_DataBlock").ToString _
			   & block_cnt & GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_trans_graph_ReTry").ToString _
			   & i & GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_trans_graph_Time").ToString, 1)

			r = com.COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, -1, &HAS, &H80S)

			' A result of 0 shows a message, logs the failure and returns 0. Both arrays keep the
			' blocks already written.
			If (Not (r <> 0)) Then
				MsgBox(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_trans_graph_ReciveFail").ToString, MsgBoxStyle.OkOnly, GLB15.rm.GetString("CommunicationError").ToString)
				FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_trans_graph_ReciveError").ToString, 1)
				GoTo MSDA6_trans_graph32_Err
			End If

			'受けたデータから格納
			For i = 0 To 31
				' With blocks 0 to 31 and i from 0 to 31, the highest index is 31*32+31 = 1023, so
				' this test always passes. Both arrays need an upper bound of at least 1023.
				If ((block_cnt * 32 + i) < 1024) Then
					' Sample i of a block is in rcv_buf(4i+2) through rcv_buf(4i+5). For block 2
					' and i 3, bytes 14 to 17 go to index 67.
					DatBuf(block_cnt * 32 + i) = (define.UTY_BtoL(com.rcv_buf(i * 4 + 5), com.rcv_buf(i * 4 + 4), com.rcv_buf(i * 4 + 3), com.rcv_buf(i * 4 + 2))) * Scaling
					NamaDatBuf(block_cnt * 32 + i) = define.UTY_BtoL(com.rcv_buf(i * 4 + 5), com.rcv_buf(i * 4 + 4), com.rcv_buf(i * 4 + 3), com.rcv_buf(i * 4 + 2))
				End If
			Next

			block_cnt += 1

		Loop While (block_cnt <= 31)

		MSDA6_trans_graph32 = -1
		Exit Function
MSDA6_trans_graph32_Err:
	End Function

	''' <summary>
	''' Builds a five-word request: word 0 is 0 and words 1 to 4 are signal numbers. It also writes
	''' each chosen item's zero-based slot into its Ch field, so graph data can be mapped back to
	''' items. It returns -1 on a -1 driver result and 0 otherwise.
	''' </summary>
	Public Function MSDA6_SendMesItem(ByRef ErrByt As Short) As Short
		MSDA6_SendMesItem = 0
		Dim r_cmd As Short
		Dim i As Short
		Dim AnalogCnt As Short
		Dim FirstAnalogIdx As Short
		Dim AnalogComp As Boolean
		Dim DigitalComp As Boolean
		Dim DigitalPackage As Short
		Dim DigitalCnt As Short
		Dim CountDigit As Integer

		com.d_axis = Glb0.GLB_axis_no
		com.d_cmd = &HAS
		com.d_mode = &H7S
		com.d_N = &H5S
		com.d_RN = &H6S

		'項目コマンド送信
		com.send_buf(0) = 0
		' The first pass takes visible, selected analog items of size 16 or 32 in table order,
		' stopping at four slots. FirstAnalogIdx ends as the number of the last 16-bit item taken,
		' or, if there was none, the last 32-bit item.
		AnalogCnt = 0
		FirstAnalogIdx = 0
		AnalogComp = False
		For i = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
			If ((Glb0.GLB_GrpMsrItm(i).Visible = True) And _
			   (Glb0.GLB_GrpMsrItm(i).Selected = True)) Then
				If (Glb0.GLB_GrpMsrItm(i).Syurui = Glb0.GrpMsrItmSyurui.AnalogSignal) Then
					If (Glb0.GLB_GrpMsrItm(i).ShingouSize = 16) Then
						Glb0.GLB_GrpMsrItm(i).Ch = AnalogCnt
						AnalogCnt += 1
						com.send_buf(AnalogCnt) = Glb0.GLB_GrpMsrItm(i).ShingouNo
						AnalogComp = True
						FirstAnalogIdx = Glb0.GLB_GrpMsrItm(i).ShingouNo
					ElseIf (Glb0.GLB_GrpMsrItm(i).ShingouSize = 32) Then
						Glb0.GLB_GrpMsrItm(i).Ch = AnalogCnt
						AnalogCnt += 1
						com.send_buf(AnalogCnt) = Glb0.GLB_GrpMsrItm(i).ShingouNo
						If (AnalogComp = False) Then FirstAnalogIdx = Glb0.GLB_GrpMsrItm(i).ShingouNo
					End If
				End If
			End If
			If (AnalogCnt >= 4) Then Exit For
		Next

		' Digital signals share one slot, which carries the number of the first
		' DigitalSignalPackage entry in the table. That entry is found without checking visibility
		' or selection.
		If (AnalogCnt < 4) Then
			DigitalComp = False
			For i = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
				If ((Glb0.GLB_GrpMsrItm(i).Visible = True) And _
				(Glb0.GLB_GrpMsrItm(i).Selected = True)) Then
					If (Glb0.GLB_GrpMsrItm(i).Syurui = Glb0.GrpMsrItmSyurui.DigitalSignal) Then
						DigitalComp = True
						Exit For
					End If
				End If
			Next
			If (DigitalComp = True) Then
				DigitalPackage = -1
				For i = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
					If (Glb0.GLB_GrpMsrItm(i).Syurui = Glb0.GrpMsrItmSyurui.DigitalSignalPackage) Then
						DigitalPackage = Glb0.GLB_GrpMsrItm(i).ShingouNo
						Exit For
					End If
				Next

				If (DigitalPackage > -1) Then
					DigitalCnt = 0
					For i = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
						If ((Glb0.GLB_GrpMsrItm(i).Visible = True) And _
						   (Glb0.GLB_GrpMsrItm(i).Selected = True)) Then
							If (Glb0.GLB_GrpMsrItm(i).Syurui = Glb0.GrpMsrItmSyurui.DigitalSignal) Then
								DigitalCnt += 1
								' A new package slot is opened on the 1st, 17th and so on selected
								' digital item, and every digital item gets that slot's zero-based
								' index as Ch.
								CountDigit = DigitalCnt Mod 16
								If (CountDigit = 1) Then
									AnalogCnt += 1
									com.send_buf(AnalogCnt) = DigitalPackage
									If (AnalogComp = False) Then FirstAnalogIdx = DigitalPackage
								End If
								Glb0.GLB_GrpMsrItm(i).Ch = AnalogCnt - 1
							End If
						End If
						' And binds tighter than OrElse here. The DigitalCnt >= 16 clause stops
						' after 16 digital items, so at most one package slot is added and any
						' further digital items keep their old Ch.
						If (AnalogCnt >= 4 And DigitalCnt Mod 16 = 0 OrElse _
						DigitalCnt >= 16) Then
							Exit For
						End If
					Next
				End If
			End If
		End If

		' Unused slots repeat FirstAnalogIdx. For example, one 16-bit item with number 7 gives
		' 0,7,7,7,7, and nothing selected gives all zeros.
		If (AnalogCnt < 4) Then
			For i = (AnalogCnt + 1) To 4
				com.send_buf(i) = FirstAnalogIdx
			Next
		End If

		r_cmd = com.COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, -1, 0, 0)
		' This method does not call MSDA_Lock(True). It calls MSDA_Lock(False) only on the
		' non-error branch.
		If (r_cmd = -1) Then
			ErrByt = com.COM_GetErr(&H0)
			MSDA6_SendMesItem = -1
		Else
			MSDA6_SendMesItem = 0
			Void = MSDA_cmd.MSDA_Lock(False)
		End If

	End Function

	''' <summary>
	''' Reads one 32-bit setting with selector words 1 and 8. Cycle is 0 and the result is False
	''' when extended commands are unsupported, the lock fails, the driver returns 0 or
	''' COM_Err(&amp;H80) is set.
	''' </summary>
	Public Function MSDA6_GetSamplingCycle(ByRef Cycle As Integer) As Boolean
		Cycle = 0
		Dim r As Boolean = False
		If (Glb0.GLB_ExtCmdSupported = False) Then Exit Function

		If Not MSDA_cmd.MSDA_Lock(True) Then Exit Function
		com.d_axis = Glb0.GLB_axis_no
		com.d_cmd = &H3S
		com.d_mode = &H4S
		com.d_N = &H5S
		com.d_RN = &H6S

		com.send_buf(0) = &H1S
		com.send_buf(1) = &H8S
		com.send_buf(2) = &H0S
		com.send_buf(3) = &H0S
		com.send_buf(4) = &H0S

		If (com.COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, -1, 0, &H38S) = 0) Then
			Void = MSDA_cmd.MSDA_Lock(False)
			Exit Function
		End If
		If (com.COM_Err(&H80) = True) Then
			Void = MSDA_cmd.MSDA_Lock(False)
			Exit Function
		End If
		' The value is taken from rcv_buf(1) through rcv_buf(4).
		Cycle = define.UTY_BtoL(com.rcv_buf(4), com.rcv_buf(3), com.rcv_buf(2), com.rcv_buf(1))
		Void = MSDA_cmd.MSDA_Lock(False)
		r = True
		Return r
	End Function

	''' <summary>
	''' Same exchange as MSDA6_GetSamplingCycle, except that word 0 is 2. Limit stays 0 on any
	''' failure.
	''' </summary>
	Public Function MSDA6_GetSamplingLimit(ByRef Limit As Integer) As Boolean
		Limit = 0
		Dim r As Boolean = False
		If (Glb0.GLB_ExtCmdSupported = False) Then Exit Function

		If Not MSDA_cmd.MSDA_Lock(True) Then Exit Function
		com.d_axis = Glb0.GLB_axis_no
		com.d_cmd = &H3S
		com.d_mode = &H4S
		com.d_N = &H5S
		com.d_RN = &H6S

		com.send_buf(0) = &H2S
		com.send_buf(1) = &H8S
		com.send_buf(2) = &H0S
		com.send_buf(3) = &H0S
		com.send_buf(4) = &H0S

		If (com.COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, -1, 0, &H38S) = 0) Then
			Void = MSDA_cmd.MSDA_Lock(False)
			Exit Function
		End If
		If (com.COM_Err(&H80) = True) Then
			Void = MSDA_cmd.MSDA_Lock(False)
			Exit Function
		End If
		Limit = define.UTY_BtoL(com.rcv_buf(4), com.rcv_buf(3), com.rcv_buf(2), com.rcv_buf(1))
		Void = MSDA_cmd.MSDA_Lock(False)
		r = True
		Return r
	End Function

	''' <summary>
	''' Same exchange again with word 0 set to 3. The reply value goes to Enable, which stays 0 on
	''' failure.
	''' </summary>
	Public Function MSDA6_GetSamplingFilter(ByRef Enable As Integer) As Boolean
		Enable = 0
		Dim r As Boolean = False
		If (Glb0.GLB_ExtCmdSupported = False) Then Exit Function

		If Not MSDA_cmd.MSDA_Lock(True) Then Exit Function
		com.d_axis = Glb0.GLB_axis_no
		com.d_cmd = &H3S
		com.d_mode = &H4S
		com.d_N = &H5S
		com.d_RN = &H6S

		com.send_buf(0) = &H3S
		com.send_buf(1) = &H8S
		com.send_buf(2) = &H0S
		com.send_buf(3) = &H0S
		com.send_buf(4) = &H0S

		If (com.COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, -1, 0, &H38S) = 0) Then
			Void = MSDA_cmd.MSDA_Lock(False)
			Exit Function
		End If
		If (com.COM_Err(&H80) = True) Then
			Void = MSDA_cmd.MSDA_Lock(False)
			Exit Function
		End If
		Enable = define.UTY_BtoL(com.rcv_buf(4), com.rcv_buf(3), com.rcv_buf(2), com.rcv_buf(1))
		Void = MSDA_cmd.MSDA_Lock(False)
		r = True
		Return r
	End Function

	''' <summary>
	''' Walks GLB_GP_Para, skipping kind "PM" and any Assort outside 0 to 76. It collects indices
	''' into batches of eight: Assort 0 to 15 go to Paras (Type 0) and 16 to 76 go to Paras2 (Type
	''' 1). Each full batch is sent to MSDA6_RecvGPPara2BE, and the first failure returns False.
	''' </summary>
	Public Function MSDA6_RecvGPParaBE() As Boolean
		MSDA6_RecvGPParaBE = False
		Dim Paras(7) As Integer
		Dim Paras2(7) As Integer
		Dim Paras3() As Integer
		Dim Pos As Integer = -1
		Dim Pos2 As Integer = -1
		Dim Idx As Integer
		Dim Assort As Integer

		For Idx = 0 To Glb0.GLB_GP_ParaCount - 1
			' Leaves with False as soon as com.PTM is 0, checked before each parameter.
			If (com.PTM = 0) Then Exit Function
			Panaterm.UpdStat(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvGPParaBE_32_ReceivPage"))
			Panaterm.UpdPbar(CShort(Idx), CShort(Glb0.GLB_GP_ParaCount + 1))
			If (Glb0.GLB_GP_Para(Idx).kind <> "PM") Then
				Assort = Glb0.GLB_GP_Para(Idx).Assort
				Select Case Assort
					Case 0 To 15
						Pos += 1
						Paras(Pos) = Idx
						If (Pos = 7) Then
							If (MSDA6_RecvGPPara2BE(Paras, 0) = False) Then Exit Function
							Pos = -1
							' Gives the UI a chance to run after each full batch.
							Glb0.GLB_SelretiaDoEvents()
						End If
					Case 16 To 31, 32 To 76
						Pos2 += 1
						Paras2(Pos2) = Idx
						If (Pos2 = 7) Then
							If (MSDA6_RecvGPPara2BE(Paras2, 1) = False) Then Exit Function
							Pos2 = -1
							Glb0.GLB_SelretiaDoEvents()
						End If
				End Select
			End If
		Next Idx

		' A partial batch is copied into an array sized to its length, so the helper's UBound is
		' count−1 and it pads the unused slots. For example, 11 parameters with Assort 0 to 15
		' make one batch of 8 and then one of 3.
		If (Pos > -1) Then
			ReDim Paras3(Pos)
			Array.Copy(Paras, Paras3, Pos + 1)
			If (MSDA6_RecvGPPara2BE(Paras3, 0) = False) Then Exit Function
		End If

		If (Pos2 > -1) Then
			ReDim Paras3(Pos2)
			Array.Copy(Paras2, Paras3, Pos2 + 1)
			If (MSDA6_RecvGPPara2BE(Paras3, 1) = False) Then Exit Function
		End If

		MSDA6_RecvGPParaBE = True
	End Function

	''' <summary>
	''' Asks for up to eight parameters in one request and falls back to one request per parameter.
	''' Each reply record sets the GLB_user_data value, the GLB_ParaMenu min, max and Attrib,
	''' GLB_user_use and the GLB_GP_Para Value text.
	''' </summary>
	Private Function MSDA6_RecvGPPara2BE(ByRef Paras() As Integer, ByVal Type As Integer) As Boolean
		MSDA6_RecvGPPara2BE = False
		Dim r_cmd As Short
		Dim Idx As Short
		Dim Off As Short
		Dim intIX As Integer
		Dim intIY As Integer

		If (Type = 0) Then
			com.d_axis = Glb0.GLB_axis_no
			com.d_cmd = &H7S
			com.d_mode = &H7S
		Else
			com.d_axis = Glb0.GLB_axis_no
			com.d_cmd = &H7S
			com.d_mode = &HAS
		End If
		com.d_N = &H10S
		com.d_RN = &H81S

		' The request has eight pairs of page and number, 16 words in all. Missing slots are
		' padded with &HFF, &HFF.
		For Idx = 0 To 7
			If (Idx <= UBound(Paras)) Then
				com.send_buf(2 * Idx) = Glb0.GLB_GP_Para(Paras(Idx)).Assort
				com.send_buf(2 * Idx + 1) = Glb0.GLB_GP_Para(Paras(Idx)).No
			Else
				com.send_buf(2 * Idx) = &HFFS
				com.send_buf(2 * Idx + 1) = &HFFS
			End If
		Next
		r_cmd = com.COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, -1, 0, &H80S)
		FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive") & r_cmd, 1)
		' Not is applied bitwise to the Short result, so only -1 gives 0 and takes the bulk
		' branch. A result of 0 or any other value uses the one-at-a-time path.
		If (Not r_cmd) Then
			For Idx = 0 To UBound(Paras)
				If (Type = 0) Then
					com.d_axis = Glb0.GLB_axis_no
					com.d_cmd = &H7S
					com.d_mode = &H6S
				Else
					com.d_axis = Glb0.GLB_axis_no
					com.d_cmd = &H7S
					com.d_mode = &H9S
				End If
				com.d_N = &H2S
				com.d_RN = &H11S

				com.send_buf(0) = Glb0.GLB_GP_Para(Paras(Idx)).Assort
				com.send_buf(1) = Glb0.GLB_GP_Para(Paras(Idx)).No

				r_cmd = com.COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, -1, 0, &H80S)
				If (r_cmd <> 0) Then
					Off = 0
					' The row written comes from the reply's own page and number bytes, not from
					' Paras. A record is page, number, a 4-byte value, a 4-byte min, a 4-byte max
					' and a 2-byte Attrib.
					intIX = com.rcv_buf(Off)
					intIY = com.rcv_buf(Off + 1)
					Off += 2
					Glb0.GLB_user_data(intIX, intIY) = define.UTY_BtoL(com.rcv_buf(Off + 3), com.rcv_buf(Off + 2), com.rcv_buf(Off + 1), com.rcv_buf(Off))
					If (Glb0.GLB_GP_Para(Paras(Idx)).Type = "VS") Then
						Glb0.GLB_GP_Para(Paras(Idx)).Value = uty.UTY_BufToStrEx(com.rcv_buf, Off + 3, 4).TrimEnd()
					Else
						Glb0.GLB_GP_Para(Paras(Idx)).Value = Glb0.GLB_user_data(intIX, intIY).ToString
					End If
					Off += 4
					Glb0.GLB_ParaMenu(intIX, intIY).min_data = define.UTY_BtoL(com.rcv_buf(Off + 3), com.rcv_buf(Off + 2), com.rcv_buf(Off + 1), com.rcv_buf(Off))
					Off += 4
					Glb0.GLB_ParaMenu(intIX, intIY).max_data = define.UTY_BtoL(com.rcv_buf(Off + 3), com.rcv_buf(Off + 2), com.rcv_buf(Off + 1), com.rcv_buf(Off))
					Off += 4
					Glb0.GLB_ParaMenu(intIX, intIY).Attrib = define.UTY_BtoS(com.rcv_buf(Off + 1), com.rcv_buf(Off))
					' Only pages up to 31 copy the attribute back into the GLB_GP_Para entry.
					If (intIX <= 31) Then
						Glb0.GLB_GP_Para(Paras(Idx)).Attrib = Glb0.GLB_ParaMenu(intIX, intIY).Attrib
					End If
					Off += 2
					Glb0.GLB_user_use(intIX, intIY) = Check_GLB_ParaMenu_NotUse(CShort(intIX), CShort(intIY))
				Else
					' If COM_Err(&H8) is False, the batch aborts with False. Otherwise this
					' parameter is marked with Value "0" and Attrib -1, and the loop goes on.
					If (com.COM_Err(&H8) = False) Then GoTo ErrExit2
					Glb0.GLB_GP_Para(Paras(Idx)).Value = "0"
					Glb0.GLB_ParaMenu(Glb0.GLB_GP_Para(Paras(Idx)).Assort, Glb0.GLB_GP_Para(Paras(Idx)).No).Attrib = -1
				End If
			Next Idx
		Else
			' Bulk records are 16 bytes each and follow one another, so record k starts at
			' rcv_buf(16k). The third record, for example, is bytes 32 to 47.
			Off = 0
			For Idx = 0 To 7
				If (Idx <= UBound(Paras)) Then
					intIX = com.rcv_buf(Off)
					intIY = com.rcv_buf(Off + 1)
					Off += 2
					Glb0.GLB_user_data(intIX, intIY) = define.UTY_BtoL(com.rcv_buf(Off + 3), com.rcv_buf(Off + 2), com.rcv_buf(Off + 1), com.rcv_buf(Off))
					If (Glb0.GLB_GP_Para(Paras(Idx)).Type = "VS") Then
						Glb0.GLB_GP_Para(Paras(Idx)).Value = uty.UTY_BufToStrEx(com.rcv_buf, Off + 3, 4).TrimEnd()
					Else
						Glb0.GLB_GP_Para(Paras(Idx)).Value = Glb0.GLB_user_data(intIX, intIY).ToString
					End If
					Off += 4
					Glb0.GLB_ParaMenu(intIX, intIY).min_data = define.UTY_BtoL(com.rcv_buf(Off + 3), com.rcv_buf(Off + 2), com.rcv_buf(Off + 1), com.rcv_buf(Off))
					Off += 4
					Glb0.GLB_ParaMenu(intIX, intIY).max_data = define.UTY_BtoL(com.rcv_buf(Off + 3), com.rcv_buf(Off + 2), com.rcv_buf(Off + 1), com.rcv_buf(Off))
					Off += 4
					Glb0.GLB_ParaMenu(intIX, intIY).Attrib = define.UTY_BtoS(com.rcv_buf(Off + 1), com.rcv_buf(Off))
					Off += 2
					Glb0.GLB_user_use(intIX, intIY) = Check_GLB_ParaMenu_NotUse(CShort(intIX), CShort(intIY))
				End If
			Next Idx
		End If

		MSDA6_RecvGPPara2BE = True
		Exit Function

ErrExit2:
	End Function

	''' <summary>
	''' Returns True when bit &amp;H80 of the stored Attrib is clear. For example, Attrib &amp;H01
	''' gives True and &amp;H81 gives False.
	''' </summary>
	Private Function Check_GLB_ParaMenu_NotUse(ByVal Page As Short, ByVal intIY As Short) As Boolean
		Check_GLB_ParaMenu_NotUse = False

		If (Glb0.GLB_ParaMenu(Page, intIY).Attrib And &H80S) Then
			Check_GLB_ParaMenu_NotUse = False
		Else
			Check_GLB_ParaMenu_NotUse = True
		End If
	End Function

	''' <summary>
	''' Groups parameters exactly as MSDA6_RecvGPParaBE does. It also skips entries for which
	''' PMT_ChkAtr(Assort, No, &amp;H180) is True and entries of Type "VS", and it makes no com.PTM
	''' check.
	''' </summary>
	Public Function MSDA6_SendGPParaBE() As Boolean
		MSDA6_SendGPParaBE = False
		Dim Paras(7) As Integer
		Dim Paras2(7) As Integer
		Dim Paras3() As Integer
		Dim Pos As Integer = -1
		Dim Pos2 As Integer = -1
		Dim Idx As Integer
		Dim Assort As Integer
		Dim No As Integer

		For Idx = 0 To Glb0.GLB_GP_ParaCount - 1
			Panaterm.UpdStat(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendSystemPara_32_SendPage"))
			Panaterm.UpdPbar(CShort(Idx), CShort(Glb0.GLB_GP_ParaCount + 1))
			If (Glb0.GLB_GP_Para(Idx).kind <> "PM") Then
				Assort = Glb0.GLB_GP_Para(Idx).Assort
				No = Glb0.GLB_GP_Para(Idx).No
				If ((pmt_Renamed.PMT_ChkAtr(Assort, No, &H180S)) = False) Then
					If (Glb0.GLB_GP_Para(Idx).Type <> "VS") Then
						Select Case Assort
							Case 0 To 15
								Pos += 1
								Paras(Pos) = Idx
								If (Pos = 7) Then
									If (MSDA6_SendGPPara2BE(Paras, 0) = False) Then Exit Function
									Pos = -1
									Glb0.GLB_SelretiaDoEvents()
								End If
							Case 16 To 31, 32 To 76
								Pos2 += 1
								Paras2(Pos2) = Idx
								If (Pos2 = 7) Then
									If (MSDA6_SendGPPara2BE(Paras2, 1) = False) Then Exit Function
									Pos2 = -1
									Glb0.GLB_SelretiaDoEvents()
								End If
						End Select
					End If
				End If
			End If
		Next Idx

		If (Pos > -1) Then
			ReDim Paras3(Pos)
			Array.Copy(Paras, Paras3, Pos + 1)
			If (MSDA6_SendGPPara2BE(Paras3, 0) = False) Then Exit Function
		End If

		If (Pos2 > -1) Then
			ReDim Paras3(Pos2)
			Array.Copy(Paras2, Paras3, Pos2 + 1)
			If (MSDA6_SendGPPara2BE(Paras3, 1) = False) Then Exit Function
		End If

		MSDA6_SendGPParaBE = True
	End Function

	''' <summary>
	''' Writes up to eight parameters in one locked request. Each slot is six words: page, number
	''' and the 4-byte value from GLB_user_data after UTY_ClampToInt. That makes d_N 48 for 8 slots.
	''' </summary>
	Private Function MSDA6_SendGPPara2BE(ByRef Paras() As Integer, ByVal Type As Integer) As Boolean
		MSDA6_SendGPPara2BE = False
		Dim r_cmd As Short
		Dim Idx As Short
		Dim Assort As Integer
		Dim No As Integer

		If Not MSDA_cmd.MSDA_Lock(True) Then Exit Function

		If (Type = 0) Then
			com.d_axis = Glb0.GLB_axis_no
			com.d_cmd = &H7S
			com.d_mode = &H8S
		Else
			com.d_axis = Glb0.GLB_axis_no
			com.d_cmd = &H7S
			com.d_mode = &HBS
		End If
		com.d_N = &H30S
		com.d_RN = &H11S
		For Idx = 0 To 7
			If (Idx <= UBound(Paras)) Then
				Assort = Glb0.GLB_GP_Para(Paras(Idx)).Assort
				No = Glb0.GLB_GP_Para(Paras(Idx)).No
				com.send_buf(6 * Idx) = Assort
				com.send_buf(6 * Idx + 1) = No
				Void = define.UTY_LtoB(UTY_ClampToInt(Glb0.GLB_user_data(Assort, No)), com.send_buf(6 * Idx + 5), com.send_buf(6 * Idx + 4), com.send_buf(6 * Idx + 3), com.send_buf(6 * Idx + 2))
			Else
				' Padding slots use page and number &HFF with a zero value.
				com.send_buf(6 * Idx) = &HFFS
				com.send_buf(6 * Idx + 1) = &HFFS
				Void = define.UTY_LtoB(0, com.send_buf(6 * Idx + 5), com.send_buf(6 * Idx + 4), com.send_buf(6 * Idx + 3), com.send_buf(6 * Idx + 2))
			End If
		Next

		r_cmd = com.COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, 0, 0, &H7ES)

		FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive") & r_cmd, 1)
		' COM_Err(&H1) only shows a message. The return value depends only on r_cmd being
		' non-zero.
		If (com.COM_Err(&H1) = True) Then
			MsgBox(GLB15.rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, MsgBoxStyle.OkOnly, GLB15.rm.GetString("CommunicationError").ToString)
		End If
		If (r_cmd <> 0) Then MSDA6_SendGPPara2BE = True

		Void = MSDA_cmd.MSDA_Lock(False)
	End Function

	''' <summary>
	''' Reads a 16-bit value for `target` into `value`. It returns True only when the driver result
	''' is non-zero and COM_Err(&amp;HFF) is False.
	''' </summary>
	Public Function MSDA6_Get_BlockActNo(ByRef target As Short, ByRef value As Integer) As Boolean
		MSDA6_Get_BlockActNo = False
		If Glb0.GLB_ExtCmdSupported = False Then Exit Function

		com.d_axis = Glb0.GLB_axis_no
		com.d_cmd = &H3S
		com.d_mode = &H4S
		com.d_N = &H5S
		com.d_RN = &H6S

		com.send_buf(0) = &H0S
		com.send_buf(1) = &H6S
		' The target is split low byte first. For example, &H0123 puts &H23 in word 2 and &H01 in
		' word 3.
		com.send_buf(2) = CByte(target And &HFFS)
		com.send_buf(3) = CByte(((target >> 8) And &HFFS))
		com.send_buf(4) = &H0S

		If (com.COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, -1, 0, &H38S) <> 0) Then
			If (com.COM_Err(&HFF)) Then
				Void = MSDA_cmd.MSDA_Lock(False)
				Exit Function
			End If
			value = define.UTY_BtoS(com.rcv_buf(2), com.rcv_buf(1))
			MSDA6_Get_BlockActNo = True
		End If
	End Function

	''' <summary>
	''' Issues one request per element of `target` under a single lock and stores each 32-bit reply
	''' in value at the same index. `value` needs at least target.Length elements.
	''' </summary>
	Public Function MSDA6_Get_GPMemoryData(ByRef target() As Integer, ByRef value() As Integer) As Short
		MSDA6_Get_GPMemoryData = 0
		If Glb0.GLB_ExtCmdSupported = False Then Exit Function

		If Not MSDA_cmd.MSDA_Lock(True) Then Exit Function

		For idx As Integer = 0 To target.Length - 1
			com.d_axis = Glb0.GLB_axis_no
			com.d_cmd = &H3S
			com.d_mode = &H4S
			com.d_N = &H5S
			com.d_RN = &H6S

			' CByte throws OverflowException for a target outside 0 to 255.
			com.send_buf(0) = CByte(target(idx))
			com.send_buf(1) = &H5S
			com.send_buf(2) = &H0S
			com.send_buf(3) = &H0S
			com.send_buf(4) = &H0S

			' A 0 result returns 0, with the earlier entries of `value` already filled. An empty
			' `target` sends nothing and returns -1.
			If (com.COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, -1, 0, &H38S) = 0) Then
				Void = MSDA_cmd.MSDA_Lock(False)
				Exit Function
			End If
			value(idx) = define.UTY_BtoL(com.rcv_buf(4), com.rcv_buf(3), com.rcv_buf(2), com.rcv_buf(1))
		Next

		Void = MSDA_cmd.MSDA_Lock(False)

		MSDA6_Get_GPMemoryData = -1
	End Function

	''' <summary>
	''' Sends FuncNo with mode 6. On a 0 result or COM_Err(&amp;HFF), ErrByt gets the code from
	''' COM_GetErr(0) and the result is False. On success ErrByt is set to 0.
	''' </summary>
	Public Function MSDA6_Ext2CommandData(ByRef FuncNo As Byte, ByRef ErrByt As Short) As Boolean
		MSDA6_Ext2CommandData = False
		Dim r_cmd As Short

		If Not MSDA_cmd.MSDA_Lock(True) Then Exit Function

		com.d_axis = Glb0.GLB_axis_no
		com.d_cmd = &H3S
		com.d_mode = &H6S
		com.d_N = &H5S
		com.d_RN = &H6S
		com.send_buf(0) = FuncNo
		com.send_buf(1) = &H0S
		com.send_buf(2) = &H0S
		com.send_buf(3) = &H0S
		com.send_buf(4) = &H0S

		r_cmd = com.COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, -1, 0, &H38S)

		If (r_cmd = 0) Then
			ErrByt = com.COM_GetErr(0)
			Void = MSDA_cmd.MSDA_Lock(False)
			Exit Function
		Else
			If (com.COM_Err(&HFF)) Then
				ErrByt = com.COM_GetErr(0)
				Void = MSDA_cmd.MSDA_Lock(False)
				Exit Function
			End If
		End If

		ErrByt = 0
		Void = MSDA_cmd.MSDA_Lock(False)
		MSDA6_Ext2CommandData = True
	End Function

	''' <summary>
	''' DataErr is True when extended commands are unsupported or COM_Err(&amp;H40) is set. A
	''' COM_Err(&amp;H80) failure or a 0 result returns False with DataErr still False.
	''' </summary>
	Public Function MSDA6_ChkInitComp(ByRef value As Integer, ByRef DataErr As Boolean) As Boolean
		'初期設定状態取得
		MSDA6_ChkInitComp = False

		DataErr = False
		value = 0
		If Glb0.GLB_ExtCmdSupported = False Then
			DataErr = True
			Exit Function
		End If

		If Not MSDA_cmd.MSDA_Lock(True) Then Exit Function

		com.d_axis = Glb0.GLB_axis_no
		com.d_cmd = &H3S
		com.d_mode = &H4S
		com.d_N = &H5S
		com.d_RN = &H6S
		com.send_buf(0) = &H4S
		com.send_buf(1) = &H1S
		com.send_buf(2) = &H0S
		com.send_buf(3) = &H0S
		com.send_buf(4) = &H0S

		If (com.COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, -1, 0, &H38S) <> 0) Then
			If (com.COM_Err(&H40)) Then
				DataErr = True
				Void = MSDA_cmd.MSDA_Lock(False)
				Exit Function
			End If
			If (com.COM_Err(&H80)) Then
				Void = MSDA_cmd.MSDA_Lock(False)
				Exit Function
			End If
			value = define.UTY_BtoL(com.rcv_buf(4), com.rcv_buf(3), com.rcv_buf(2), com.rcv_buf(1))
			Void = MSDA_cmd.MSDA_Lock(False)
			MSDA6_ChkInitComp = True
		Else
			Void = MSDA_cmd.MSDA_Lock(False)
		End If
	End Function

	''' <summary>
	''' Refreshes the Disp flag of each GLB_SubCpuErrInfo entry from a reply bitmap.
	''' GLB_SubCpuErrInfoCount is used as the last index.
	''' </summary>
	Public Function MSDA6_GetSubCpuErrInfo() As Boolean
		MSDA6_GetSubCpuErrInfo = False
		If Glb0.GLB_ExtCmdSupported = False Then Exit Function
		Dim dat_idx As Integer

		If Not MSDA_cmd.MSDA_Lock(True) Then Exit Function

		com.d_axis = Glb0.GLB_axis_no
		com.d_cmd = &H3S
		com.d_mode = &H4S
		com.d_N = &H5S
		com.d_RN = &H6S
		com.send_buf(0) = &H2S
		com.send_buf(1) = &H4S
		com.send_buf(2) = &H0S
		com.send_buf(3) = &H0S
		com.send_buf(4) = &H0S
		If (com.COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, -1, 0, &H38S) <> 0) Then
			If (com.COM_Err(&HFF)) Then
				Void = MSDA_cmd.MSDA_Lock(False)
				Exit Function
			End If
			For dat_idx = 0 To Glb0.GLB_SubCpuErrInfoCount
				' Mod binds before <<, so entry Bangou reads byte Bangou\8+1, bit Bangou Mod 8.
				' Bangou 13, for example, tests rcv_buf(2) with mask &H20.
				If (com.rcv_buf(Glb0.GLB_SubCpuErrInfo(dat_idx).Bangou \ 8 + 1) And (1 << Glb0.GLB_SubCpuErrInfo(dat_idx).Bangou Mod 8)) Then
					Glb0.GLB_SubCpuErrInfo(dat_idx).Disp = True
				Else
					Glb0.GLB_SubCpuErrInfo(dat_idx).Disp = False
				End If
			Next
			Void = MSDA_cmd.MSDA_Lock(False)
			MSDA6_GetSubCpuErrInfo = True
		Else
			Void = MSDA_cmd.MSDA_Lock(False)
		End If
	End Function

	''' <summary>
	''' Fills GLB_RtexComErrInfo without checking GLB_ExtCmdSupported and without taking the lock.
	''' </summary>
	Public Function MSDA6_RecvRtexComErrorInfo() As Boolean
		MSDA6_RecvRtexComErrorInfo = False
		Dim Base As Integer = 1
		Dim Idx As Integer

		com.d_axis = Glb0.GLB_axis_no
		com.d_cmd = &H9S
		com.d_mode = &HFS
		com.d_N = &H2S
		com.d_RN = &H52S

		com.send_buf(0) = &H3S
		com.send_buf(1) = &H0S
		' Not is applied bitwise, so decoding goes on only when the driver returns -1.
		If (Not com.COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, 0, &H0S, &HFFS)) Then
			Exit Function
		End If

		' A first reply byte of &HFF marks valid data. Fields are read in table order from
		' rcv_buf(1), each taking Size bytes and multiplied by Scale. Sizes 1, 2 and 4 occupy
		' bytes 1, 2–3 and 4–7.
		If (com.rcv_buf(0) = &HFFS) Then
			For Idx = 0 To Glb0.GLB_RtexComErrInfo.Length - 1
				' Any size other than 1, 2 or 4 leaves that entry unchanged and does not advance
				' Base.
				Select Case Glb0.GLB_RtexComErrInfo(Idx).Size
					Case 1
						Glb0.GLB_RtexComErrInfo(Idx).Value = (com.rcv_buf(Base) * Glb0.GLB_RtexComErrInfo(Idx).Scale)
						Base += 1
					Case 2
						Glb0.GLB_RtexComErrInfo(Idx).Value = (define.UTY_BtoS(com.rcv_buf(Base + 1), com.rcv_buf(Base)) * Glb0.GLB_RtexComErrInfo(Idx).Scale)
						Base += 2
					Case 4
						Glb0.GLB_RtexComErrInfo(Idx).Value = (define.UTY_BtoL(com.rcv_buf(Base + 3), com.rcv_buf(Base + 2), com.rcv_buf(Base + 1), com.rcv_buf(Base)) * Glb0.GLB_RtexComErrInfo(Idx).Scale)
						Base += 4
				End Select
			Next Idx
			MSDA6_RecvRtexComErrorInfo = True
		Else
			' Without the &HFF marker, every value is reset to 0 and the result is False.
			For Idx = 0 To Glb0.GLB_RtexComErrInfo.Length - 1
				Glb0.GLB_RtexComErrInfo(Idx).Value = 0
			Next Idx
		End If
	End Function

	''' <summary>
	''' Reads a 32-bit diagnosis value chosen by FuncNo, using selector word 9. A 0 result or
	''' COM_Err(&amp;H40) calls COM_GetErr(0), ignores its value and returns False.
	''' </summary>
	Public Function MSDA6_GetDiagnosisData(ByRef FuncNo As Byte, ByRef Data As Integer) As Boolean
		MSDA6_GetDiagnosisData = False
		If Glb0.GLB_ExtCmdSupported = False Then Exit Function

		If Not MSDA_cmd.MSDA_Lock(True) Then Exit Function

		com.d_axis = Glb0.GLB_axis_no
		com.d_cmd = &H3S
		com.d_mode = &H4S
		com.d_N = &H5S
		com.d_RN = &H6S

		com.send_buf(0) = FuncNo
		com.send_buf(1) = &H9S
		com.send_buf(2) = &H0S
		com.send_buf(3) = &H0S
		com.send_buf(4) = &H0S

		If (com.COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, -1, 0, &H38S) = 0) Then
			com.COM_GetErr(0)
			Void = MSDA_cmd.MSDA_Lock(False)
			Exit Function
		Else
			If (com.COM_Err(&H40)) Then
				com.COM_GetErr(0)
				Void = MSDA_cmd.MSDA_Lock(False)
				Exit Function
			End If
		End If

		Data = define.UTY_BtoL(com.rcv_buf(4), com.rcv_buf(3), com.rcv_buf(2), com.rcv_buf(1))

		Void = MSDA_cmd.MSDA_Lock(False)
		MSDA6_GetDiagnosisData = True
	End Function

	''' <summary>
	''' Uses selector word &amp;HA with Target in word 0, so Target must lie in 0 to 255 for CByte.
	''' Only Cycle is written from the reply.
	''' </summary>
	Public Function MSDA6_GetRTEXComData(ByRef Cycle As Integer, ByRef Target As Integer) As Boolean
		MSDA6_GetRTEXComData = False
		If Glb0.GLB_ExtCmdSupported = False Then Exit Function

		If Not MSDA_cmd.MSDA_Lock(True) Then Exit Function

		com.d_axis = Glb0.GLB_axis_no
		com.d_cmd = &H3S
		com.d_mode = &H4S
		com.d_N = &H5S
		com.d_RN = &H6S

		com.send_buf(0) = CByte(Target)
		com.send_buf(1) = &HAS
		com.send_buf(2) = &H0S
		com.send_buf(3) = &H0S
		com.send_buf(4) = &H0S

		If (com.COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, -1, 0, &H38S) = 0) Then
			com.COM_GetErr(0)
			Void = MSDA_cmd.MSDA_Lock(False)
			Exit Function
		Else
			If (com.COM_Err(&H40)) Then
				com.COM_GetErr(0)
				Void = MSDA_cmd.MSDA_Lock(False)
				Exit Function
			End If
		End If

		Cycle = define.UTY_BtoL(com.rcv_buf(4), com.rcv_buf(3), com.rcv_buf(2), com.rcv_buf(1))

		Void = MSDA_cmd.MSDA_Lock(False)
		MSDA6_GetRTEXComData = True
	End Function

	''' <summary>
	''' Reads the safety unit table with word 0 set to 4. EMask picks 0 instead of &amp;HFF as the
	''' last driver argument.
	''' </summary>
	Public Function MSDA6_RecvSafetyUnitAlarm(Optional ByVal EMask As Boolean = False) As Boolean
		MSDA6_RecvSafetyUnitAlarm = False
		Dim Base As Integer = 1
		Dim Idx As Integer
		Dim Ret As Short

		com.d_axis = Glb0.GLB_axis_no
		com.d_cmd = &H9S
		com.d_mode = &HFS
		com.d_N = &H2S
		com.d_RN = &H52S

		com.send_buf(0) = &H4S
		com.send_buf(1) = &H0S
		If (EMask) Then
			Ret = com.COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, 0, &H0S, &H0S)
		Else
			Ret = com.COM_DriverAccess(com.d_axis, com.d_cmd, com.d_mode, com.d_N, com.d_RN, 0, &H0S, &HFFS)
		End If

		' Ret is a Short, so Not Ret is 0 only for -1. For example, Ret 1 gives -2, which leaves
		' the method.
		If Not Ret Then Exit Function

		If (com.rcv_buf(0) = &HFFS) Then
			For Idx = 0 To Glb0.GLB_SafetyUnitInfo.Length - 1
				Select Case Glb0.GLB_SafetyUnitInfo(Idx).Size
					Case 1
						' CInt rounds the scaled product to an integer, rounding it if it is
						' fractional.
						Glb0.GLB_SafetyUnitInfo(Idx).Value = CInt(com.rcv_buf(Base) * Glb0.GLB_SafetyUnitInfo(Idx).Scale)
						Base += 1
					Case 2
						Glb0.GLB_SafetyUnitInfo(Idx).Value = CInt(define.UTY_BtoS(com.rcv_buf(Base + 1), com.rcv_buf(Base)) * Glb0.GLB_SafetyUnitInfo(Idx).Scale)
						Base += 2
					Case 4
						Glb0.GLB_SafetyUnitInfo(Idx).Value = CInt(define.UTY_BtoL(com.rcv_buf(Base + 3), com.rcv_buf(Base + 2), com.rcv_buf(Base + 1), com.rcv_buf(Base)) * Glb0.GLB_SafetyUnitInfo(Idx).Scale)
						Base += 4
					' An unknown size stores 0 but still skips Size bytes, so later fields stay
					' aligned.
					Case Else
						Glb0.GLB_SafetyUnitInfo(Idx).Value = 0
						Base += Glb0.GLB_SafetyUnitInfo(Idx).Size
				End Select
			Next Idx
			MSDA6_RecvSafetyUnitAlarm = True
		Else
			For Idx = 0 To Glb0.GLB_SafetyUnitInfo.Length - 1
				Glb0.GLB_SafetyUnitInfo(Idx).Value = 0
			Next Idx
		End If
	End Function

End Module
End Namespace
