' Writes the sections of a settings and comments text file to a StreamWriterEx, one Put routine
' per record kind, reading only module-level state such as FileRD, FileFV, the GLB_ arrays and
' GlbPop. Value records go through PutValLine with a label from the resource manager rm. Table
' records go through sw.PrintLine as a "DATA" tag followed by fields that each carry a leading
' comma. Where a name follows, it sits after a ",#" field. Routines with an EncordChange or
' EncordChage flag take names from the *_En arrays when it is True and from the default Name
' fields otherwise.
Option Strict Off
Option Explicit On

Imports System.Runtime.Serialization.Formatters.Binary
Imports Gantry

Namespace Project1
Partial Module DefFil

	'****************************************************************
	'		ファイル書き込みサブルーチン群
	'****************************************************************
	'----------------------------------------------------------------
	'		FRQキャプチャ条件
	'----------------------------------------------------------------
	Private Sub PutFREQGRAPHCONDITION(ByRef sw As StreamWriterEx, ByRef i As Short)
		' Writes the seven capture-condition fields in a fixed order; i is not used, so the output
		' depends only on FileRD.
		PutValLine(sw, FileRD.Pnt, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_Points"))
		PutValLine(sw, FileRD.Smp, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_Sampling"))
		PutValLine(sw, FileRD.Amp, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_amplitude"))
		PutValLine(sw, FileRD.Off, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_offset"))
		PutValLine(sw, FileRD.BuI, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_Measuring"))
		PutValLine(sw, FileRD.KisyuCode, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_Model"))
		PutValLine(sw, FileRD.Mode, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_MeasureMode"))
	End Sub

	'----------------------------------------------------------------
	'		FRQ画面
	'----------------------------------------------------------------
	Private Sub PutFREQGRAPHVIEW(ByRef sw As StreamWriterEx, ByRef i As Short)
		' Writes the ten view fields in a fixed order; i is not used, so the output depends only
		' on FileFV.
		PutValLine(sw, FileFV.FrqPos, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_offsetFrequency"))
		PutValLine(sw, FileFV.FrqMag, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_MagniFrequency"))
		PutValLine(sw, FileFV.PsePos, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_OffsetPhase"))
		PutValLine(sw, FileFV.PseMag, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_MagniPhase"))
		PutValLine(sw, FileFV.TimPos, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_OffsetTime"))
		PutValLine(sw, FileFV.TimMag, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_MagniTime"))
		PutValLine(sw, FileFV.Smoothing, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_Smoothing"))
		PutValLine(sw, FileFV.CurSw, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_Cursor"))
		PutValLine(sw, FileFV.CurPos, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_PosCursor"))
		PutValLine(sw, FileFV.CovSw, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_Crossover"))
	End Sub

	'----------------------------------------------------------------
	'		パラメータSEファイル名
	'----------------------------------------------------------------
	Private Sub PutPARATYPE(ByRef sw As StreamWriterEx, ByRef i As Short, ByRef EncordChange As Boolean) 'ADD 20201021

		' The flag only picks which name is written; the Type field comes from GLB_ParaMenu in
		' both branches.
		If EncordChange = True Then 'ADD 20201021
			' The index i is split into a 256-wide row and column: i = 261 gives row 261 \ 256 = 1
			' and column 261 Mod 256 = 5, so the lookup is GLB_ParaMenu(1, 5).
			sw.PrintLine("DATA", "," & i, "," & GLB_ParaMenu(i \ 256, i Mod 256).Type, ",#" & GLB_ParaMenu_En_Name(i \ 256, i Mod 256))
		Else
			sw.PrintLine("DATA", "," & i, "," & GLB_ParaMenu(i \ 256, i Mod 256).Type, ",#" & GLB_ParaMenu(i \ 256, i Mod 256).Name)
		End If

	End Sub

	'----------------------------------------------------------------
	'		CPUバージョン
	'----------------------------------------------------------------
	Private Sub PutCPUVER(ByRef sw As StreamWriterEx, ByRef i As Short)

		' An inactive entry writes no DATA line, though the extension block below can still be
		' written.
		If GLB_CpuVer(i).Active = True Then
			' Major and minor are both formatted through UTY_0xHex2.
			sw.PrintLine("DATA", "," & i, "," & UTY_0xHex2(GLB_CpuVer(i).major), "," & UTY_0xHex2(GLB_CpuVer(i).minor))
		End If

		' The extension rows are written only when GLB_Model equals 26, and they depend on j, not
		' on i.
		If GLB_Model = 26 Then
			' The upper bound is inclusive, so GLB_CpuVerExt must hold GLB_CpuVerExtCount + 1
			' entries.
			For j As Integer = 0 To GLB_CpuVerExtCount
				' An active entry is skipped only when Version and Revision are both empty; one
				' non-empty field is enough to write it.
				If (GLB_CpuVerExt(j).Active = True) And Not (GLB_CpuVerExt(j).Version = "" And GLB_CpuVerExt(j).Revision = "") Then
					sw.PrintLine("CPU VER EXT", "," & j, "," & GLB_CpuVerExt(j).Version, "," & GLB_CpuVerExt(j).Revision)
				End If
			Next

		End If

	End Sub

	'----------------------------------------------------------------
	'		Motor Model
	'----------------------------------------------------------------
	Private Sub PutMOTORMODEL(ByRef sw As StreamWriterEx, ByRef i As Short)
		' Nothing is written when the motor model is inactive.
		If GLB_MotModel.Active = True Then
			sw.PrintLine("DATA", "," & i, "," & GLB_MotModel.Model, rm.GetString("DEFFIL_DEFFIL_PutMOTORMODEL_Model"))
		End If
	End Sub

	'----------------------------------------------------------------
	'		FRQキャプチャ条件
	'----------------------------------------------------------------
	Private Sub PutFREQGRAPHCONDITION_V35(ByRef sw As StreamWriterEx, ByRef i As Short)
		' fce holds the enabled flag as 1 or 0 for the first of the two value lines.
		Dim fce As Short

		'------------ Full Close Enable --> おそらく保存処理。更新の記述はない --------------
		If (GLB_FftFceEnabled) Then
			fce = 1
		Else
			fce = 0
			' Clearing FileRD.Fce makes the next line write 0. The cleared value stays in FileRD
			' after this routine returns.
			FileRD.Fce = 0
		End If
		' The enabled flag is written first, then the stored FileRD.Fce value.
		PutValLine(sw, fce, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_V35_FullClose"))
		PutValLine(sw, FileRD.Fce, rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_V35_DefFullClose"))

	End Sub

	'----------------------------------------------------------------
	'		User data
	'----------------------------------------------------------------
	Private Sub PutUSERDATA(ByRef sw As StreamWriterEx, ByRef i As Short, ByRef EncordChage As Boolean) 'ADD 20201027

		' The same row and column split of i as in PutPARATYPE selects both the user value and its
		' name.
		If EncordChage = True Then 'ADD 20201021
			' The index is written through UTY_0xHex4. The user value appears twice: once raw, and
			' once through CInt and UTY_0xHex4 inside brackets before the English name.
			sw.PrintLine("DATA", "," & UTY_0xHex4(i), "," & GLB_user_data(i \ 256, i Mod 256), ",#" & "[" & UTY_0xHex4(CInt(GLB_user_data(i \ 256, i Mod 256))) & "]:" & GLB_ParaMenu_En_Name(i \ 256, i Mod 256))
		Else
			sw.PrintLine("DATA", "," & UTY_0xHex4(i), "," & GLB_user_data(i \ 256, i Mod 256), ",#" & "[" & UTY_0xHex4(CInt(GLB_user_data(i \ 256, i Mod 256))) & "]:" & GLB_ParaMenu(i \ 256, i Mod 256).Name)
		End If
	End Sub

	'----------------------------------------------------------------
	'		位置決め連続運転用パラメータコメント
	'----------------------------------------------------------------
	Private Sub PutPOSPARA16(ByRef sw As StreamWriterEx, ByRef i As Short, ByRef EncordChage As Boolean) 'ADD 20201027

		' i indexes GLB_PopParam16 directly, with no row and column split. The index is formatted
		' through UTY_0xHex2.
		If EncordChage = True Then 'ADD 20201021
			' The value is written raw, then in brackets through UTY_0xHex4, followed by the
			' English name.
			sw.PrintLine("DATA", "," & UTY_0xHex2(i), "," & GlbPop.GLB_PopParam16(i).Value, ",#" & "[" & UTY_0xHex4(GlbPop.GLB_PopParam16(i).Value) & "]:" & GlbPop.GLB_PopParam16_En(i).Name)
		Else
			sw.PrintLine("DATA", "," & UTY_0xHex2(i), "," & GlbPop.GLB_PopParam16(i).Value, ",#" & "[" & UTY_0xHex4(GlbPop.GLB_PopParam16(i).Value) & "]:" & GlbPop.GLB_PopParam16(i).Name)
		End If
	End Sub

	'----------------------------------------------------------------
	'		位置決め連続運転用パラメータコメント
	'----------------------------------------------------------------
	Private Sub PutPOSPARA32(ByRef sw As StreamWriterEx, ByRef i As Short, ByRef EncordChage As Boolean)

		' Same layout as PutPOSPARA16, but it reads the GLB_PopParam32 tables.
		If EncordChage = True Then 'ADD 20201021
			sw.PrintLine("DATA", "," & UTY_0xHex2(i), "," & GlbPop.GLB_PopParam32(i).Value, ",#" & "[" & UTY_0xHex4(GlbPop.GLB_PopParam32(i).Value) & "]:" & GlbPop.GLB_PopParam32_En(i).Name)
		Else
			sw.PrintLine("DATA", "," & UTY_0xHex2(i), "," & GlbPop.GLB_PopParam32(i).Value, ",#" & "[" & UTY_0xHex4(GlbPop.GLB_PopParam32(i).Value) & "]:" & GlbPop.GLB_PopParam32(i).Name)
		End If
	End Sub

	'----------------------------------------------------------------
	'		位置決め　ステップテーブル用データ
	'----------------------------------------------------------------
	Private Sub PutSTEPDATA(ByRef sw As StreamWriterEx, ByRef i As Short)

		' Seven fields follow the index in the order Pos, Acc, Dec, Vel, Blk, PosMod, Cmt. Only
		' Cmt is wrapped in double quotes.
		sw.PrintLine("DATA", "," & UTY_0xHex2(i), "," & GlbPop.GLB_PopStep(i).Pos, "," & GlbPop.GLB_PopStep(i).Acc, "," & GlbPop.GLB_PopStep(i).Dec, "," & GlbPop.GLB_PopStep(i).Vel, "," & GlbPop.GLB_PopStep(i).Blk, "," & GlbPop.GLB_PopStep(i).PosMod, ",""" & GlbPop.GLB_PopStep(i).Cmt & """")

	End Sub

	'----------------------------------------------------------------
	'		デバイス/バージョン
	'----------------------------------------------------------------
	Private Sub PutMODEL(ByRef sw As StreamWriterEx, ByRef i As Short)
		' Writes the name from UTY_ModelName for GLB_Model, then GLB_KiSyuMei, then a resource
		' label.
		sw.PrintLine("DATA", "," & i, "," & UTY_ModelName(GLB_Model), "," & GLB_KiSyuMei, rm.GetString("TypeAndModel"))
	End Sub

	'----------------------------------------------------------------
	'		条件設定コメント
	'----------------------------------------------------------------
	Private Sub PutPARACOMMENT(ByRef sw As StreamWriterEx, ByRef i As Short)
		' The first index of GLB_Comment picks the category: 0 here, then 1, 2 and 3 in the three
		' routines below. The text is wrapped in double quotes.
		sw.PrintLine("DATA", "," & i, ",""" & GLB_Comment(0, i) & """", rm.GetString("OboeGaki"))
	End Sub

	'----------------------------------------------------------------
	'		トレースコメント
	'----------------------------------------------------------------
	Private Sub PutWAVECOMMENT(ByRef sw As StreamWriterEx, ByRef i As Short)
		' Category 1 of GLB_Comment, same line layout as PutPARACOMMENT.
		sw.PrintLine("DATA", "," & i, ",""" & GLB_Comment(1, i) & """", rm.GetString("OboeGaki"))
	End Sub

	'----------------------------------------------------------------
	'		周波数特性コメント
	'----------------------------------------------------------------
	Private Sub PutFREQCOMMENT(ByRef sw As StreamWriterEx, ByRef i As Short)
		' Category 2 of GLB_Comment, same line layout.
		sw.PrintLine("DATA", "," & i, ",""" & GLB_Comment(2, i) & """", rm.GetString("OboeGaki"))
	End Sub

	'----------------------------------------------------------------
	'		位置決めコメント
	'----------------------------------------------------------------
	Private Sub PutSTEPCOMMENT(ByRef sw As StreamWriterEx, ByRef i As Short)
		' Category 3 of GLB_Comment, same line layout.
		sw.PrintLine("DATA", "," & i, ",""" & GLB_Comment(3, i) & """", rm.GetString("OboeGaki"))
	End Sub


End Module
End Namespace
