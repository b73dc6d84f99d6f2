Option Strict Off
Option Explicit On

Namespace Project1
Partial Module DefFil

	'----------------------------------------------------------------
	'   機能：    設定ファイル（DEF形式）へ1グループを書き込む
	'             グループ名とブロック数, ブロックごとに DATA 行, 最後に END
	'             （FIL_LoadName が DEFFIL_GetDataGroupe / DATA / END の順に読む）
	'----------------------------------------------------------------
	Private Sub FIL_PutDef(ByRef sw As StreamWriterEx, ByVal Groupe As String, _
	                       ByVal NoFrom As Short, ByVal NoTo As Short, ByVal EncordChange As Boolean)

		Dim ii As Short
		Dim i As Short

		sw.PrintLine("#----------------------------------------------")
		' The header line carries the group name and the index count NoTo - NoFrom + 1; for
		' example NoFrom 0 and NoTo 9 give 10.
		sw.PrintLine(Groupe, "," & CStr(NoTo - NoFrom + 1))

		For i = NoFrom To NoTo
			ii = ii + 1
			' ii reaches 11 on the 11th index, resets to 0 and calls GLB_SelretiaDoEvents, so the
			' call comes once every 11 indexes.
			If 10 < ii Then
				ii = 0
				GLB_SelretiaDoEvents()
			End If

			' A group name with no matching case writes nothing per index, but the header and END
			' lines are still written.
			Select Case Groupe
				' Only this case writes the DATA line itself before calling its writer.
				Case "DEBUG STATE"
					sw.PrintLine("DATA", "," & i)
					PutDEBUGSTATE(sw, i)
				Case "MODEL"
					PutMODEL(sw, i)
				Case "CPU VER"
					PutCPUVER(sw, i)
				Case "MOTOR MODEL"
					PutMOTORMODEL(sw, i)
				Case "PARA COMMENT", "COMMENT"
					PutPARACOMMENT(sw, i)
				Case "STEP COMMENT"
					PutSTEPCOMMENT(sw, i)
				Case "STEP DATA"
					PutSTEPDATA(sw, i)
				Case "PARA TYPE"
					PutPARATYPE(sw, i, EncordChange)
				Case "USER DATA"
					PutUSERDATA(sw, i, EncordChange)
				Case "POS PARA 16"
					PutPOSPARA16(sw, i, EncordChange)
				Case "POS PARA 32"
					PutPOSPARA32(sw, i, EncordChange)
				Case "JUNCTURE"
					PutJuncture(sw, i)
				Case "IPADDRESS"
					PutIoTIPAddress(sw, i)
			End Select
		Next i

		sw.PrintLine("END")
		CtUpPbar(0)

	End Sub

End Module
End Namespace
