' Keeps a backup copy of the step table and the 16- and 32-bit parameter tables in shared pool
' arrays, clamps edits into each parameter's limits, checks whole tables and loads parameter sets
' from files. POP_Push copies the working tables into the pools and POP_Pop copies them back, so a
' Push must come first for a Pop to restore anything. The check functions stop at the first bad
' entry, show a message and return 0, and return -1 when every entry passes. POP_LoadDefaultPara
' ends by recording the source through POP_SetStat, which also sets the shared sync flag.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace Project1
Module ModPop
	Public Sub POP_Push()
		Dim i As Short
		
		' The bounds here are the CountSys values, not the working counts that the check functions
		' below loop over.
		For i = 0 To GLB_PopStepCountSys - 1
			GLB_PopStepPool(i) = GLB_PopStep(i)
		Next 
		
		For i = 0 To GLB_PopParam16CountSys - 1
			GLB_PopParam16Pool(i) = GLB_PopParam16(i)
		Next 
		For i = 0 To GLB_PopParam32CountSys - 1
			GLB_PopParam32Pool(i) = GLB_PopParam32(i)
		Next 
		
	End Sub
	
	Public Sub POP_Pop()
		Dim i As Short
		
		For i = 0 To GLB_PopStepCountSys - 1
			' Steps are restored by assigning whole elements, but the parameter loops below copy
			' back only .Value, so limits, attributes and names in the working arrays are left as
			' they are.
			GLB_PopStep(i) = GLB_PopStepPool(i)
		Next 
		
		For i = 0 To GLB_PopParam16CountSys - 1
			GLB_PopParam16(i).Value = GLB_PopParam16Pool(i).Value
		Next 
		For i = 0 To GLB_PopParam32CountSys - 1
			GLB_PopParam32(i).Value = GLB_PopParam32Pool(i).Value
		Next 
		
	End Sub
	
	''' <summary>
	''' SourceType is passed ByRef but only read. Sync is set True only for the driver source; a
	''' value outside the three cases leaves status and sync unchanged but still updates
	''' GLB_PopSource.
	''' </summary>
	Public Sub POP_SetStat(ByRef SourceType As EnumParaSource, Optional ByRef msg As String = "")
		
		GLB_PopSource = SourceType
		
		Select Case SourceType
			Case EnumParaSource.PSdefault
				GLB_PopStatus = rm.GetString("ModPop_ModPop_POP_SetStat_Def").ToString
				GLB_PopSync = False
			Case EnumParaSource.PSfile
				GLB_PopStatus = rm.GetString("ModPop_ModPop_POP_SetStat_FromFile").ToString
				GLB_PopSync = False
			Case EnumParaSource.psdriver
				GLB_PopStatus = rm.GetString("ModPop_ModPop_POP_SetStat_FromAMP").ToString 
				GLB_PopSync = True
		End Select
		
		' A non-empty msg replaces the resource text, while the sync flag chosen above is kept.
		If msg <> "" Then
			GLB_PopStatus = msg
		End If
	End Sub
	
	''' <summary>
	''' bit is a mask, and any overlap counts: Attrib &amp;H88 tested with &amp;H8 gives &amp;H8,
	''' which is not 0, so the result is True. No is not range-checked.
	''' </summary>
	Public Function POP_ChkAtr(ByVal No As Short, ByVal bit As Short) As Boolean
		If (GLB_PopParam16(No).Attrib And bit) <> 0 Then
			POP_ChkAtr = True
		Else
			POP_ChkAtr = False
		End If
	End Function
	
	Public Function POP_ChkAtr32(ByVal No As Short, ByVal bit As Short) As Boolean
		If (GLB_PopParam32(No).Attrib And bit) <> 0 Then
			POP_ChkAtr32 = True
		Else
			POP_ChkAtr32 = False
		End If
	End Function
	
	''' <summary>
	''' Same mask test as POP_ChkAtr, applied to the Type field instead of Attrib.
	''' </summary>
	Private Function POP_ChkTyp(ByVal No As Short, ByVal bit As Short) As Boolean
		If (GLB_PopParam16(No).Type And bit) <> 0 Then
			POP_ChkTyp = True
		Else
			POP_ChkTyp = False
		End If
	End Function
	
	''' <summary>
	''' Attribute &amp;H8 with a user level below 2 returns the stored value untouched. Attribute
	''' &amp;H80 forces the value to 0 whatever Data is. Otherwise Data is clamped: with Lower -10
	''' and Upper 100, Data 150 stores 100 and Data -20 stores -10.
	''' </summary>
	Public Function POP_SetValue(ByVal No As Short, ByVal Data As Short) As Short
		' Both operands of And are evaluated, so POP_ChkAtr runs even when the user level alone
		' would decide the outcome.
		If POP_ChkAtr(No, &H8S) And GLB_UserLevel < 2 Then
			'ユーザーレベル以下でリード変数
			POP_SetValue = CShort(GLB_PopParam16(No).Value)
			Exit Function
		End If
		
		If POP_ChkAtr(No, &H80S) Then
			'PLC変数
			GLB_PopParam16(No).Value = 0
		Else
			If Data < GLB_PopParam16(No).Lower Then
				GLB_PopParam16(No).Value = GLB_PopParam16(No).Lower
			Else
				If Data > GLB_PopParam16(No).Upper Then
					GLB_PopParam16(No).Value = GLB_PopParam16(No).Upper
				Else
					GLB_PopParam16(No).Value = Data
				End If
			End If
		End If
		' The caller gets the stored value, which may differ from Data after clamping or forcing.
		POP_SetValue = CShort(GLB_PopParam16(No).Value)
	End Function
	
	''' <summary>
	''' Same rules as POP_SetValue, applied to the 32-bit table, and the stored value is returned
	''' without conversion.
	''' </summary>
	Public Function POP_SetValue32(ByVal No As Short, ByVal Data As Integer) As Integer
		If POP_ChkAtr32(No, &H8S) And GLB_UserLevel < 2 Then
			'ユーザーレベル以下でリード変数
			POP_SetValue32 = GLB_PopParam32(No).Value
			Exit Function
		End If
		
		If POP_ChkAtr32(No, &H80S) Then
			'PLC変数
			GLB_PopParam32(No).Value = 0
		Else
			If Data < GLB_PopParam32(No).Lower Then
				GLB_PopParam32(No).Value = GLB_PopParam32(No).Lower
			Else
				If Data > GLB_PopParam32(No).Upper Then
					GLB_PopParam32(No).Value = GLB_PopParam32(No).Upper
				Else
					GLB_PopParam32(No).Value = Data
				End If
			End If
		End If
		POP_SetValue32 = GLB_PopParam32(No).Value
	End Function
	
	Public Function POP_ChkExtentStep() As Short
		' i is declared Object, so under Option Strict Off it is late-bound when used as an index
		' and passed to UTY_Hex2.
		Dim i As Object
		
		POP_ChkExtentStep = 0
		' For each step, the velocity, acceleration, deceleration, mode and block indices must
		' select a combo entry whose Name is not empty, and Pos must lie within GLB_PositionMin to
		' GLB_PositionMax inclusive. The message shows the step number through UTY_Hex2.
		For i = 0 To GLB_PopStepCount - 1
			If GLB_PopCmb(POPCMB_VEL, GLB_PopStep(i).Vel).Name = "" Then
				MsgBox(rm.GetString("ModPop_ModPop_POP_ChkExtentStep_StepNo").ToString & UTY_Hex2(i) & rm.GetString("ModPop_ModPop_POP_ChkExtentStep_Vel").ToString, MsgBoxStyle.OkOnly, rm.GetString("ModPop_ModPop_POP_ChkExtentStep_StepVal").ToString)
				Exit Function
			End If
			If GLB_PopCmb(POPCMB_ACC, GLB_PopStep(i).Acc).Name = "" Then
				MsgBox(rm.GetString("ModPop_ModPop_POP_ChkExtentStep_StepNo").ToString & UTY_Hex2(i) & rm.GetString("ModPop_ModPop_POP_ChkExtentStep_acc").ToString, MsgBoxStyle.OkOnly, rm.GetString("ModPop_ModPop_POP_ChkExtentStep_StepVal").ToString)
				Exit Function
			End If
			If GLB_PopCmb(POPCMB_DEC, GLB_PopStep(i).Dec).Name = "" Then
				MsgBox(rm.GetString("ModPop_ModPop_POP_ChkExtentStep_StepNo").ToString & UTY_Hex2(i) & rm.GetString("ModPop_ModPop_POP_ChkExtentStep_dec").ToString, MsgBoxStyle.OkOnly, rm.GetString("ModPop_ModPop_POP_ChkExtentStep_StepVal").ToString)
				Exit Function
			End If
			If GLB_PopCmb(POPCMB_MOD, GLB_PopStep(i).PosMod).Name = "" Then
				MsgBox(rm.GetString("ModPop_ModPop_POP_ChkExtentStep_StepNo").ToString & UTY_Hex2(i) & rm.GetString("ModPop_ModPop_POP_ChkExtentStep_mod").ToString, MsgBoxStyle.OkOnly, rm.GetString("ModPop_ModPop_POP_ChkExtentStep_StepVal").ToString)
				Exit Function
			End If
			If GLB_PopCmb(POPCMB_BLK, GLB_PopStep(i).Blk).Name = "" Then
				MsgBox(rm.GetString("ModPop_ModPop_POP_ChkExtentStep_StepNo").ToString & UTY_Hex2(i) & rm.GetString("ModPop_ModPop_POP_ChkExtentStep_blk").ToString, MsgBoxStyle.OkOnly, rm.GetString("ModPop_ModPop_POP_ChkExtentStep_StepVal").ToString)
				Exit Function
			End If
			
			If GLB_PopStep(i).Pos < GLB_PositionMin Then
				MsgBox(rm.GetString("ModPop_ModPop_POP_ChkExtentStep_StepNo").ToString & UTY_Hex2(i) & rm.GetString("ModPop_ModPop_POP_ChkExtentStep_small").ToString, MsgBoxStyle.OkOnly, rm.GetString("ModPop_ModPop_POP_ChkExtentStep_StepVal").ToString)
				Exit Function
			End If
			
			If GLB_PopStep(i).Pos > GLB_PositionMax Then
				MsgBox(rm.GetString("ModPop_ModPop_POP_ChkExtentStep_StepNo").ToString & UTY_Hex2(i) & rm.GetString("ModPop_ModPop_POP_ChkExtentStep_large").ToString, MsgBoxStyle.OkOnly, rm.GetString("ModPop_ModPop_POP_ChkExtentStep_StepVal").ToString)
				Exit Function
			End If
			
		Next 
		
		POP_ChkExtentStep = -1
	End Function
	
	Public Function POP_ChkExtent16() As Short
		Dim i As Object
		
		POP_ChkExtent16 = 0
		' Each parameter's Value must lie within its own Lower to Upper range, inclusive. The
		' message names the parameter by its trimmed Name and its index through UTY_Hex2.
		For i = 0 To GLB_PopParam16Count - 1
			If GLB_PopParam16(i).Value < GLB_PopParam16(i).Lower Then
				MsgBox(Trim(GLB_PopParam16(i).Name) & "(No" & UTY_Hex2(i) & ")" & rm.GetString("ModPop_ModPop_POP_ChkExtentStep_small").ToString, MsgBoxStyle.OkOnly, rm.GetString("ModPop_ModPop_POP_POP_ChkExtent16_ParamVal").ToString)
				Exit Function
			End If
			If GLB_PopParam16(i).Value > GLB_PopParam16(i).Upper Then
				MsgBox(Trim(GLB_PopParam16(i).Name) & "(No" & UTY_Hex2(i) & ")" & rm.GetString("ModPop_ModPop_POP_ChkExtentStep_large").ToString, MsgBoxStyle.OkOnly, rm.GetString("ModPop_ModPop_POP_POP_ChkExtent16_ParamVal").ToString)
				Exit Function
			End If
		Next 
		
		POP_ChkExtent16 = -1
	End Function
	
	Public Function POP_ChkExtent32() As Short
		Dim i As Object
		
		POP_ChkExtent32 = 0
		' Same range test as POP_ChkExtent16, applied to the 32-bit table under its own message
		' title.
		For i = 0 To GLB_PopParam32Count - 1
			If GLB_PopParam32(i).Value < GLB_PopParam32(i).Lower Then
				MsgBox(Trim(GLB_PopParam32(i).Name) & "(No" & UTY_Hex2(i) & ")" & rm.GetString("ModPop_ModPop_POP_ChkExtentStep_small").ToString, MsgBoxStyle.OkOnly, rm.GetString("ModPop_ModPop_POP_ChkExtent32_ParamVal").ToString)
				Exit Function
			End If
			If GLB_PopParam32(i).Value > GLB_PopParam32(i).Upper Then
				MsgBox(Trim(GLB_PopParam32(i).Name) & "(No" & UTY_Hex2(i) & ")" & rm.GetString("ModPop_ModPop_POP_ChkExtentStep_large").ToString, MsgBoxStyle.OkOnly, rm.GetString("ModPop_ModPop_POP_ChkExtent32_ParamVal").ToString)
				Exit Function
			End If
		Next 
		
		POP_ChkExtent32 = -1
	End Function
	
	''' <summary>
	''' With no declared return type the function returns Object. It holds False for an empty name,
	''' without calling FIL_LoadName, and otherwise holds whatever FIL_LoadName returned. The name
	''' is logged before the empty check.
	''' </summary>
	Public Function POP_Load(ByRef FName As String, ByRef Model As Short, Optional ByRef DispError As Boolean = True)
		FrmLog.log("POP_Load:" & FName, 1)

		POP_Load = False
		If FName = "" Then Exit Function
		
		POP_Load = FIL_LoadName(FName, False, False)
		' Passing DispError as False suppresses the message but still returns the failed result.
		If Not POP_Load And DispError Then
			MsgBox(rm.GetString("ReadingFailed").ToString(), MsgBoxStyle.OkOnly, rm.GetString("ModPop_ModPop_POP_Load_Error").ToString)
			Exit Function
		End If
		
	End Function
	
	''' <summary>
	''' Reads up to three files in order: the series file, then the model file named by Kisyu, then
	''' the model file with the UTY_VerFName suffix. Only a series failure aborts, with a message
	''' and a False result.
	''' </summary>
	Public Function POP_LoadDefaultPara(ByRef Kisyu As String, ByRef ToReport As Boolean) As Boolean
		Dim RdSet As Boolean
		Dim IniFnameX As String
		Dim BasFname As String
		Dim bvoid As Boolean
		
		POP_LoadDefaultPara = False
		RdSet = False
		
		IniFnameX = UTY_AppDataFullPath("ini\def\" & GLB_SeriesMei & "\" & GLB_SeriesMei)
		BasFname = "NCP"
		bvoid = False
		If LoadParaS(IniFnameX, BasFname, bvoid) Then
			POP_LoadDefaultPara = True
		Else
			MsgBox(rm.GetString("ModPop_ModPop_POP_LoadDefaultPara_SeriesCantRead").ToString, MsgBoxStyle.OkOnly, rm.GetString("ModPop_ModPop_POP_LoadDefaultPara_DefRead").ToString)
			Exit Function
		End If
		IniFnameX = UTY_AppDataFullPath("ini\def\" & GLB_SeriesMei & "\" & Kisyu)
		BasFname = "NCP"
		bvoid = False
		' A missing model file is reported only when ToReport and GLB_WarnNoModelOnLoadPrm are
		' both True, and loading continues either way.
		If Not LoadParaS(IniFnameX, BasFname, bvoid) Then
			If ToReport Then
				If GLB_WarnNoModelOnLoadPrm Then
					MsgBox(Replace(rm.GetString("ModPop_ModPop_POP_LoadDefaultPara_ModelCantRead").ToString, "%SERIES%", GLB_SeriesMei), MsgBoxStyle.OkOnly, rm.GetString("ModPop_ModPop_POP_LoadDefaultPara_DefRead").ToString)
				End If
			End If
		End If
		
		IniFnameX = UTY_AppDataFullPath("ini\def\" & GLB_SeriesMei & "\" & Kisyu & UTY_VerFName())
		BasFname = "NCP"
		bvoid = False
		' The result of this versioned load is stored in Void and never tested.
		Void = LoadParaS(IniFnameX, BasFname, bvoid)
		
		' Marks the data as defaults and clears sync, even when the model files could not be read.
		POP_SetStat(EnumParaSource.PSdefault)

		POP_LoadDefaultPara = True
	End Function
	
	Public Sub POP_ClearStepComment(ByRef AskSure As Boolean)
		Dim i As Short
		
		' With AskSure False the comments are cleared without a prompt.
		If AskSure Then
			If Not UTY_Sure(rm.GetString("ModPop_ModPop_POP_ClearStepComment_Clear").ToString, "よろしいですか？") Then Exit Sub
		End If
		
		' The bound is fixed at 512, so 513 entries are cleared whatever the step counts are, and
		' GLB_PopStep must hold at least that many.
		For i = 0 To 512
			GLB_PopStep(i).Cmt = ""
		Next 
	End Sub
End Module
End Namespace
