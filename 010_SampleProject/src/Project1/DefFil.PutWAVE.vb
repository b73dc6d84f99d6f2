' Writes the wave-graph measurement conditions to a text stream as a fixed run of labelled lines,
' each value paired with a localized label fetched from the resource manager by key.
' PVT_WavVersion picks the layout: two versions go to their own writers, and any other value falls
' through to the inline layout below. The inline layout reads shared state from Glb0, WGD and the
' FrmGraph menu arrays, so those must already hold the current graph's settings when it runs. The
' order of the calls is the order of the lines in the output, so moving, adding or removing a call
' changes the layout for this version.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace Project1
Partial Module DefFil
	''' <summary>
	''' The index i is only passed on to the version-specific writers; the inline layout below never
	''' reads it.
	''' </summary>
	Private Sub PutWAVEGRAPHCONDITION(ByRef sw As StreamWriterEx, ByRef i As Short)

		' Each version branch returns right after delegating, so the inline lines are never
		' appended after a version-specific block.
		If PVT_WavVersion = EnumWaveFileVersion.GCTONE_DatVer5 Then
			PutWAVEGRAPHCONDITIONVER5(sw, i)
			Return
		ElseIf PVT_WavVersion = EnumWaveFileVersion.GCTONE_DatVer2 Then
			PutWAVEGRAPHCONDITIONVER2(sw, i)
			Return
		End If

		' The date uses a fixed pattern and the Japanese culture object, so the text does not
		' change with the machine's regional settings; HH is a 24-hour clock, so a 3 PM hour is
		' written as 15.
		PutStrLine(sw, Glb0.GLB_GraphMesureDate.ToString("yyyy/MM/dd HH:mm:ss",
								 GLB15.JPNCulture), GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DateTime").ToString()) 		'{計測日時}
		PutStrLine(sw, Glb0.GLB_KiSyuMei, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Model").ToString()) 	'{機種名}

		' The six measurement flags go out in MesReq index order 0 to 5, one line each; indices 4
		' and 5 carry no Japanese comment but follow the same pattern.
		PutValLine(sw, WGD.GLB_WaveMC.MesReq(0), GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_MeasureActual").ToString()) 	'{計測データ有り：速度実測}
		PutValLine(sw, WGD.GLB_WaveMC.MesReq(1), GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_MeasureTorque").ToString()) 	'{計測データ有り：トルク}
		PutValLine(sw, WGD.GLB_WaveMC.MesReq(2), GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_MeasurePosition").ToString()) 	'{計測データ有り：位置偏差}
		PutValLine(sw, WGD.GLB_WaveMC.MesReq(3), GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_MeasureCommandedspeed").ToString()) 	'{計測データ有り：速度指令}
		PutValLine(sw, WGD.GLB_WaveMC.MesReq(4), GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_FullClose").ToString())
		PutValLine(sw, WGD.GLB_WaveMC.MesReq(5), GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_position").ToString())

		' The sampling unit is written before the sampling period, and both come straight from the
		' shared measurement conditions.
		PutValLine(sw, WGD.GLB_WaveMC.sample_unit, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_UnitSampling").ToString()) 	'{サンプリング単位}
		PutValLine(sw, WGD.GLB_WaveMC.sample_time, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Sampling").ToString()) 	'{サンプリング周期}

		'トリガ設定
		PutValLine(sw, WGD.GLB_WaveMC.triger_mode, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_TriggerMode").ToString()) 	'{トリガ設定：モード}
		' Of the trigger settings, only the level and slope fields ending in _A are written,
		' placed between the mode and the position.
		PutValLine(sw, WGD.GLB_WaveMC.triger_level_A, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_TriggerLevel").ToString()) 	'{トリガ設定：レベル}
		PutValLine(sw, WGD.GLB_WaveMC.triger_position, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Triggerposition").ToString()) 	'{トリガ設定：位相}
		PutValLine(sw, WGD.GLB_WaveMC.triger_slope_A, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Triggerslope").ToString()) 	'{トリガ設定：勾配}

		'オフセット
		PutValLine(sw, WGD.WGDAT(0).OffY, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Offsetactual").ToString()) 	'{オフセット：速度実測}
		' The offset block and the range block below each write only WGDAT entries 0, 1, 2 and 5
		' and skip 3 and 4, so each block is four lines rather than six.
		PutValLine(sw, WGD.WGDAT(1).OffY, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Offsettorque").ToString()) 	'{オフセット：トルク}
		PutValLine(sw, WGD.WGDAT(2).OffY, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_OffsetSpeed").ToString()) 	'{オフセット：速度指令}
		PutValLine(sw, WGD.WGDAT(5).OffY, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_offsetPosition").ToString()) 	'{オフセット：位置偏差}

		'レンジ
		PutValLine(sw, WGD.WGDAT(0).RangeIdx, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_rangeSpeed").ToString()) 	'{レンジ：速度実測}
		PutValLine(sw, WGD.WGDAT(1).RangeIdx, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_rangeTorque").ToString()) 	'{レンジ：トルク}
		PutValLine(sw, WGD.WGDAT(2).RangeIdx, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_rangePosition").ToString()) 	'{レンジ：速度指令}
		PutValLine(sw, WGD.WGDAT(5).RangeIdx, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_RangePosition").ToString()) 	'{レンジ：位置偏差}

		'時間軸
		PutValLine(sw, WGD.WGDAT(0).OffX, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Offsettime").ToString()) 	'{編集操作：時間軸オフセット}
		' The time-axis offset and multiplier come from WGDAT(0) only, so one time-axis setting is
		' saved for all channels, followed by the scroll position.
		PutValLine(sw, WGD.WGDAT(0).MultX, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_RateTime").ToString()) 	'{編集操作：時間軸倍率}
		PutValLine(sw, WGD.TimeScr_Position, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_slidePosition").ToString()) 	'{編集操作：時間軸スライド}

		'波形カラー
		PutValLine(sw, WGD.WGDAT(0).ColPlot, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_ColorSpeed").ToString()) 	'{波形:カラー:速度実測}
		' The colour block, unlike the offset and range blocks, covers all six WGDAT entries 0 to
		' 5 in order.
		PutValLine(sw, WGD.WGDAT(1).ColPlot, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Colortorque").ToString()) 	'{波形:カラー:トルク}
		PutValLine(sw, WGD.WGDAT(2).ColPlot, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Colorposition").ToString()) 	'{波形:カラー:位置偏差}
		PutValLine(sw, WGD.WGDAT(3).ColPlot, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_ColorcommandedSpeed").ToString()) 	'{波形:カラー:速度指令}
		PutValLine(sw, WGD.WGDAT(4).ColPlot, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_ColorFullClose").ToString())
		PutValLine(sw, WGD.WGDAT(5).ColPlot, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_ColorPosition").ToString())

		'波形カラー
		PutValLine(sw, WGD.WGDATRef(0, 0).ColPlot, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFColorSpeed").ToString()) 	'{波形:カラー:速度実測}
		' The reference colours come from the first row of WGDATRef only, columns 0 to 5, in the
		' same channel order as the live colours above.
		PutValLine(sw, WGD.WGDATRef(0, 1).ColPlot, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFColortorque").ToString()) 	'{波形:カラー:トルク}
		PutValLine(sw, WGD.WGDATRef(0, 2).ColPlot, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFColorposition").ToString()) 	'{波形:カラー:位置偏差}
		PutValLine(sw, WGD.WGDATRef(0, 3).ColPlot, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFColorcommandedSpeed").ToString()) 	'{波形:カラー:速度指令}
		PutValLine(sw, WGD.WGDATRef(0, 4).ColPlot, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_REFColorFullClose").ToString())
		PutValLine(sw, WGD.WGDATRef(0, 5).ColPlot, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_REFColorPosition").ToString())

		'ライン太さ
		PutValLine(sw, FrmGraph.MnuThick(0).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Linespeed").ToString()) 	'{波形:ライン太さ:速度実測}
		' Line thickness is saved as each menu item's Checked state, a Boolean, rather than a
		' width; the text written for it depends on PutValLine.
		PutValLine(sw, FrmGraph.MnuThick(1).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Linetorque").ToString()) 	'{波形:ライン太さ:トルク}
		PutValLine(sw, FrmGraph.MnuThick(2).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Lineposition").ToString()) 	'{波形:ライン太さ:位置偏差}
		PutValLine(sw, FrmGraph.MnuThick(3).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Linecommanded").ToString()) 	'{波形:ライン太さ:速度指令}
		PutValLine(sw, FrmGraph.MnuThick(4).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_lineFullClose").ToString())
		PutValLine(sw, FrmGraph.MnuThick(5).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_linePosition").ToString())

		'ライン太さ
		PutValLine(sw, FrmGraph.MnuRefThick(0).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_RefLinespeed").ToString()) 	'{波形:ライン太さ:速度実測}
		' The reference thickness block mirrors the live one, reading MnuRefThick items 0 to 5 in
		' the same order.
		PutValLine(sw, FrmGraph.MnuRefThick(1).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFLinetorque").ToString()) 	'{波形:ライン太さ:トルク}
		PutValLine(sw, FrmGraph.MnuRefThick(2).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFLineposition").ToString()) 	'{波形:ライン太さ:位置偏差}
		PutValLine(sw, FrmGraph.MnuRefThick(3).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFLinecommanded").ToString()) 	'{波形:ライン太さ:速度指令}
		PutValLine(sw, FrmGraph.MnuRefThick(4).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_lineRefFullClose").ToString())
		PutValLine(sw, FrmGraph.MnuRefThick(5).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_lineRefPosition").ToString())

		'表示軸
		PutValLine(sw, FrmGraph.MnuDsp(0).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DispSpeed").ToString()) 	'{表示軸：速度実測}
		' The display-axis checks close the section, so whatever follows this call in the stream
		' begins right after the MnuDsp(5) line.
		PutValLine(sw, FrmGraph.MnuDsp(1).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DispTorque").ToString()) 	'{表示軸：トルク}
		PutValLine(sw, FrmGraph.MnuDsp(2).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DispPosition").ToString()) 	'{表示軸：位置偏差}
		PutValLine(sw, FrmGraph.MnuDsp(3).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DispCommanded").ToString()) 	'{表示軸：速度指令}
		PutValLine(sw, FrmGraph.MnuDsp(4).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_DataFullClose").ToString())
		PutValLine(sw, FrmGraph.MnuDsp(5).Checked, GLB15.rm.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_DataPosition").ToString())

	End Sub

End Module
End Namespace
