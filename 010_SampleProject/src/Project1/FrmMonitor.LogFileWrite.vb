' Writes monitor log data to CSV files and fills the DI grid on the monitor form. FIL_OpenCsv
' opens the file chosen by index, and for a new file it writes the setting and header sections
' followed by a column-title line. FIL_PutCsv goes through a range of file numbers, writes data
' rows through PutDATA and closes each file; SaveDataFileModel drives it and checks for errors
' before and after. Every line is padded with trailing commas to a fixed field count, so the
' column choices in FIL_OpenCsv, PutStatusDispHeader and PutDATA must stay the same. GetGridDIData
' sizes the DI DataGridView and fills its rows from GridDataDI according to g_Mode.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic


Namespace Project1
Partial Friend Class FrmMonitor
	Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "
#End Region

#Region "「FrmMonitor」―フォーム・モジュール変数宣言"


	'【DI】
	
	'画面ロードフラグ
	
	'**************************************************************************
	'CreateForm用Ctrlインデックス
	'**************************************************************************
	'**************************************************************************
	
	'**************************************************************************
	'CSV書込み用インデックス
	'**************************************************************************
	
	'ログファイル名
	
	'ログデータ1最大数
	
	'データ1項目数
	'**************************************************************************
	
	'**************************************************************************
	'タイマ設定バッファ
	'**************************************************************************
	'**************************************************************************
	
	'デジタル入出力
	
	
	
	Private ca As Integer
#End Region
	
#Region "「サブルーチン」―CSVファイルOPEN"
	''' <summary>
	''' Gets the file name from m_LogFileName by index and opens it with the encoding named in
	''' resources. If opening fails, it logs the message and still returns sw, which may be Nothing,
	''' so callers must check for errors themselves.
	''' </summary>
	Private Function FIL_OpenCsv(ByRef p_LogFileNameIndex As Integer, ByVal p_ItemCount As Integer) As StreamWriterEx
		Dim sw As StreamWriterEx
		Dim procCount As Integer
		Dim FileName As String
		Dim line As String
		
		FileName = m_LogFileName(p_LogFileNameIndex)
		'************************************************
		'OpenするCSVファイル設定
		'************************************************
		Err.Clear()
		' Stays active for the rest of the function, so errors in the header writes below are
		' skipped silently. Err.Number is checked only once, right after the stream is created.
		On Error Resume Next
		
		' A value of 0 overwrites the file and writes all headers. Any other value appends, and
		' then only data rows are added with no headers repeated.
		If m_NewOrAdd = 0 Then
			sw = New StreamWriterEx(FileName, False, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString))
		Else
			sw = New StreamWriterEx(FileName, True, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString))
		End If
		
		'************************************************
		'書き込み可能だったらヘッダ書き込み
		'************************************************
		
		If Err.Number <> 0 Then
			FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_CantWrite").ToString & FileName & ".", 1)
			FIL_OpenCsv = sw
		Else
			If m_NewOrAdd = 0 Then
				
				' m_LogFileIndex is passed as the header text; with Option Strict Off the number
				' is turned into a string.
				Call PutHeader(sw, m_LogFileIndex)
				Call PutDispSetting(sw)
				Call PutMonitorDispHeader(sw)
				Call PutStatusDispHeader(sw)
				Call PutHeader(sw, "[Log Data]")
				
				' Builds the column-title line. The slot rules here must match PutDATA and
				' PutStatusDispHeader, or titles and values will fall under different columns.
				line = "#" & rm.GetString("FrmMonitor_FrmMonitor_Motor_LogHeader").ToString
				
				For idx As Long = 0 To 55 ' MAX_AMPLIFIER - 1
					' A slot with Size 0 gets a column only when extension signals exist. Any
					' other slot gets one only when its index is below GLB_ScaleSelectionCount.
					If GLB_Amplifier(idx).Size = 0 Then
						If GLB_ExtSignalCount > 0 Then
							line = line & "," & rm.GetString("FrmMonitor_FrmMonitor_MakerUse_Name").ToString
						End If
					Else
						If idx < GLB_ScaleSelectionCount Then
							line = line & "," & GLB_Amplifier(idx).Name
						End If
					End If
				Next
				
				If GLB_ExtSignalCount > 0 Then
					line = line & "," & rm.GetString("ExtSignalInStatus").ToString
					line = line & "," & rm.GetString("ExtSignalOutStatus").ToString
				End If
				
				'表示されている場合にヘッダを保存する
				If fCompExtMonitor = True Then
					' Adds 17 titles (0 to 16), with %NO% replaced by the index. PutDATA writes
					' the matching 17 values.
					For idx As Long = 0 To 16
						line = line & "," & Replace(rm.GetString("FrmMonitor_FrmMonitor_ExtMonitorData"), "%NO%", idx)
					Next
				End If
				
				' The number of commas is cnt.Length - 1, and the shortfall from p_ItemCount is
				' appended. Example: p_ItemCount 10 and a line with 4 commas gives 6 more commas,
				' so 11 fields. A line that already has more commas gets no padding.
				Dim cnt() As String = Split(line, ",")
				procCount = p_ItemCount - (cnt.Length - 1)
				If procCount <= 0 Then
					procCount = 0
				End If
				
				sw.PrintLine(line & "".PadRight(procCount, ","))
			End If
			FIL_OpenCsv = sw
		End If
	End Function
#End Region
	
#Region "「サブルーチン」―CSVファイルCLOSE"
	''' <summary>
	''' Closes, disposes and sets the caller's variable to Nothing through ByRef. With On Error
	''' Resume Next, a stream that is already Nothing causes no exception.
	''' </summary>
	Private Sub FIL_CloseCsv(ByRef sw As StreamWriterEx, ByVal p_ItemCount As Integer)
		'************************************************
		'CLOSEするCSVファイル設定
		'************************************************
		On Error Resume Next
		sw.Close()
		sw.Dispose()
		sw = Nothing
	End Sub
#End Region
	
#Region "「サブルーチン」―CSVファイルPUT"
	''' <summary>
	''' NoFrom and NoTo are 1-based file numbers, so FileIndex starts at NoFrom - 1. The first pass
	''' uses the stream the caller opened, and later passes open the next file. Every pass closes
	''' its stream, so sw is Nothing on return.
	''' </summary>
	Private Sub FIL_PutCsv(ByRef sw As StreamWriterEx, ByRef Groupe As String, ByRef NoFrom As Integer, ByRef NoTo As Integer, ByRef EncordChange As Boolean, ByVal p_ItemCount As Integer)
		Dim PointCount As Integer
		Dim No As Integer
		Dim SetCount As Long
		Dim idx As Integer
		Dim FileIndex As Integer
		
		FileIndex = NoFrom - 1
		' SetCount is the next row address; PutDATA advances it ByRef. It is saved back into
		' m_SetCount after each file, so the next file continues the numbering.
		If m_SetCount = FileIndex * m_MaxPageCount Then
			SetCount = FileIndex * m_MaxPageCount
		Else
			SetCount = m_SetCount
		End If
		
		For idx = NoFrom To NoTo
			'キーフレームインデックスコピー
			If NoFrom <> idx Then
				sw = FIL_OpenCsv(FileIndex, p_ItemCount)
			End If
			PointCount = PointCount + 1
			' The status text is updated once PointCount goes past m_MaxPointCount, and then the
			' counter restarts at zero.
			If PointCount > m_MaxPointCount Then PointCount = 0 : Panaterm.UpdStat(rm.GetString("CSVFIL_CSVFIL_FIL_PutCsv_FileWrite").ToString & Groupe & ":" & idx)
			
			
			' Both group names write the same rows. Any other group opens and closes the file with
			' no data rows.
			Select Case Groupe
				Case "Data"
					PutDATA(sw, SetCount, p_ItemCount)
					
				Case "Wave form graphic"
					PutDATA(sw, SetCount, p_ItemCount)
			End Select

			m_SetCount = SetCount
			Call FIL_CloseCsv(sw, p_ItemCount)
			FileIndex = FileIndex + 1
		Next 
	End Sub
#End Region
	
#Region "「サブルーチン」―ヘッダデータ書き込み"
	''' <summary>
	''' Writes one line padded to 5 commas. Example: "[Log Data]" has no commas, so 5 are added,
	''' giving 6 fields.
	''' </summary>
	Private Sub PutHeader(ByRef sw As StreamWriterEx, ByVal Header As String)
		Dim procCount As Integer
		Dim line As String
		
		line = Header
		
		'データ数に合わせる
		Dim ItemCount As Long
		Dim cnt() As String
		ItemCount = 5
		cnt = Split(line, ",")
		procCount = CInt(ItemCount - (cnt.Length - 1))
		If procCount <= 0 Then
			procCount = 0
		End If
		
		sw.PrintLine(line & "".PadRight(procCount, ","))
	End Sub
#End Region

#Region "「サブルーチン」―ディスプレイ設定データ書き込み"
	''' <summary>
	''' Writes the [Disp Setting] block: amplifier name, interval, CPU versions, motor model,
	''' encoder, scale, application information and the list of setting files.
	''' </summary>
	Private Sub PutDispSetting(ByRef sw As StreamWriterEx)
		Dim line As String
		Dim procCount As Integer
		Dim InvertorSerialNo As String
		Dim MotorSerial As String
		Dim ItemCount As Long
		Dim cnt() As String
		Dim idx As Integer
		
		line = ""
		
		ItemCount = 5
		'ヘッダ
		line = "[Disp Setting]"
		cnt = Split(line, ",")
		procCount = CInt(ItemCount - (cnt.Length - 1))
		If procCount <= 0 Then
			procCount = 0
		End If
		'書き込み
		sw.PrintLine(line & "".PadRight(procCount, ","))
		
		'################################################################################
		
		'アンプ名
		line = "Amp Name," & Trim(lblHedAmp.Text) & "," & GLB_SeriesMei
		cnt = Split(line, ",")
		procCount = CInt(ItemCount - (cnt.Length - 1))
		If procCount <= 0 Then
			procCount = 0
		End If
		'書き込み
		sw.PrintLine(line & "".PadRight(procCount, ","))
		
		'視点間隔指定
		line = "Interval,"
		Dim Interval As Short
		Interval = 0
		
		Interval = GetTcmbSpeed()
		line = line & Interval.ToString
		cnt = Split(line, ",")
		procCount = CInt(ItemCount - (cnt.Length - 1))
		If procCount <= 0 Then
			procCount = 0
		End If
		'書き込み 
		sw.PrintLine(line & "".PadRight(procCount, ","))
		
		'CPU VERSION追加
		'2019/12/14 CPUVER追加
		line = "#CPU VER"
		' Each of the 3 CPU slots gives two columns in hex through uty.UTY_0xHex2. A slot that is
		' inactive, or whose major and minor are both 0, gives two empty fields. With the trailing
		' comma the line always has 7 commas.
		For idx = 0 To 2
			If GLB_CpuVer(idx).Active = True And (GLB_CpuVer(idx).major <> 0 Or GLB_CpuVer(idx).minor <> 0) Then
				line = line & "," & uty.UTY_0xHex2(GLB_CpuVer(idx).major) & "," & uty.UTY_0xHex2(GLB_CpuVer(idx).minor)
			Else
				line = line & ",,"
			End If
		Next
		sw.PrintLine(line & ",")
		
		'モータ型式(番号)
		line = "#MOTOR MODEL," & GLB_MotModel.Model & "," & GLB_MotSerialNo
		' The padding here is a fixed 2 commas and is not counted from the line, so commas inside
		' Model or the serial number change the field count.
		procCount = CInt(ItemCount - 3)
		If procCount <= 0 Then
			procCount = 0
		End If
		'書き込み 
		sw.PrintLine(line & "".PadRight(procCount, ","))
		
		'エンコーダ種類追加
		If GlbVer.GLB_DefEncName <> "" Then
			line = "#" & GlbVer.GLB_DefEncName & "(" & GlbVer.GLB_DefEncPpr & ")"
		procCount = CInt(ItemCount - 1)
		If procCount <= 0 Then
			procCount = 0
		End If
		'書き込み
		sw.PrintLine(line & "".PadRight(procCount, ","))
		End If
		
		'2023/09/08 計装スケール
		If GlbVer.GLB_DefScaleEnabled = True Then
			If GlbVer.GLB_DefScaleName <> "" Then
				line = "#" & GlbVer.GLB_DefScaleName & "(" & GlbVer.GLB_DefScaleID & ")"
				procCount = CInt(ItemCount - 1)
				If procCount <= 0 Then
					procCount = 0
				End If
				'書き込み
				sw.PrintLine(line & "".PadRight(procCount, ","))
			End If
		End If
		
		
		'アプリケーション情報
		procCount = CInt(ItemCount - 3)
		If procCount < 0 Then
			procCount = 0
		End If
		sw.PrintLine("#" & Application.ProductName & ", " & Application.ProductVersion & ", " & CStr(System.IO.File.GetLastWriteTime(Application.ExecutablePath)) & "".PadRight(procCount, ","))
		
		' Writes one line per setting-file entry, up to Glb0.GLB_SettingFileListCount. A count of
		' zero writes nothing.
		For idx = 0 To Glb0.GLB_SettingFileListCount - 1
			line = "#" & GLB_SettingFileList(idx).Name & ", " & GLB_SettingFileList(idx).Version & ", " & GLB_SettingFileList(idx).DateTime
			sw.PrintLine(line & "".PadRight(procCount, ","))
		Next
		
	End Sub
#End Region
	
#Region "「サブルーチン」―モニタ表示項目ヘッダ書き込み"
	''' <summary>
	''' Writes the [Monitor Disp Header] block: a title, a resource header line, then one row for
	''' each of pins 0 to 2. Each row holds the pin number, the first cell of the dvgPinData row and
	''' the HorL flag of the matching m_GetDataNHighLow array.
	''' </summary>
	Private Sub PutMonitorDispHeader(ByRef sw As StreamWriterEx)
		Dim line As String
		Dim procCount As Integer
		Dim ItemCount As Long
		Dim cnt() As String
		Dim PinNo As Long
		Dim FrameNo As Long
		Dim address As Short
		
		line = ""
		ItemCount = 0
		'ヘッダ
		'書き込み
		ItemCount = 5
		line = "[Monitor Disp Header]"
		cnt = Split(line, ",")
		procCount = CInt(ItemCount - (cnt.Length - 1))
		If procCount <= 0 Then
			procCount = 0
		End If
		sw.PrintLine(line & "".PadRight(procCount, ","))
		
		line = "#" & rm.GetString("FrmMonitor_FrmMonitor_MonitorDispHeader").ToString
		cnt = Split(line, ",")
		procCount = CInt(ItemCount - (cnt.Length - 1))
		If procCount <= 0 Then
			procCount = 0
		End If
		sw.PrintLine(line & "".PadRight(procCount, ","))
		
		
		For PinNo = 0 To 2
			line = ""
			line = line & PinNo
			' dvgPinData must have at least 3 rows here.
			line &= "," & dvgPinData.Rows(PinNo).Cells(0).Value
			Select Case PinNo
				Case 0
					' FrameNo is never assigned in this method, so element 0 is read for each pin.
					line = line & "," & m_GetData1HighLow(FrameNo).HorL
				Case 1
					line = line & "," & m_GetData2HighLow(FrameNo).HorL
				Case 2
					line = line & "," & m_GetData3HighLow(FrameNo).HorL
				Case Else
					line = line & "," & -1
			End Select
			
			cnt = Split(line, ",")
			procCount = CInt(ItemCount - (cnt.Length - 1))
			If procCount <= 0 Then
				procCount = 0
			End If
			sw.PrintLine(line & "".PadRight(procCount, ","))
		Next PinNo
	End Sub
#End Region
	
#Region "「サブルーチン」―ステータス表示項目ヘッダ書き込み"
	''' <summary>
	''' Writes one descriptive row per log column (No, name, code, unit, size, internal name). The
	''' same slot rules as the column titles decide which amplifiers appear.
	''' </summary>
	Private Sub PutStatusDispHeader(ByRef sw As StreamWriterEx)
		Dim line As String
		Dim procCount As Integer
		Dim ItemCount As Long
		Dim cnt() As String
		Dim idx As Long
		
		line = ""
		ItemCount = 0
		'ヘッダ
		'書き込み
		ItemCount = 5
		line = "[Status Disp Header]"
		cnt = Split(line, ",")
		procCount = CInt(ItemCount - (cnt.Length - 1))
		If procCount <= 0 Then
			procCount = 0
		End If
		sw.PrintLine(line & "".PadRight(procCount, ","))
		
		line = "#" & rm.GetString("FrmMonitor_FrmMonitor_StatusDispHeader").ToString
		cnt = Split(line, ",")
		procCount = CInt(ItemCount - (cnt.Length - 1))
		If procCount <= 0 Then
			procCount = 0
		End If
		sw.PrintLine(line & "".PadRight(procCount, ","))
		
		For idx = 0 To 55 ' MAX_AMPLIFIER - 1
			If GLB_Amplifier(idx).Size = 0 Then
				If GLB_ExtSignalCount > 0 Then
					line = ""
					line = line & GLB_Amplifier(idx).No
					line = line & "," & rm.GetString("FrmMonitor_FrmMonitor_MakerUse_Name").ToString & ",,," & 0 & ","
				Else
					' Skips the slot without printing, the same way the column title and data
					' value are skipped.
					GoTo NextIndex
				End If
			Else
				If idx < GLB_ScaleSelectionCount Then
					line = ""
					line = line & GLB_Amplifier(idx).No
					line = line & "," & GLB_Amplifier(idx).Name
					line = line & "," & GLB_Amplifier(idx).Code
					line = line & "," & GLB_Amplifier(idx).Unit
					line = line & "," & GLB_Amplifier(idx).Size
					line = line & "," & GLB_Amplifier(idx).InSideName
				Else
					GoTo NextIndex
				End If
			End If
			cnt = Split(line, ",")
			procCount = CInt(ItemCount - (cnt.Length - 1))
			If procCount <= 0 Then
				procCount = 0
			End If
			sw.PrintLine(line & "".PadRight(procCount, ","))
NextIndex: 
		Next 
		
		If GLB_ExtSignalCount > 0 Then
			' The extension input and output rows use the fixed numbers 56 and 57 and size 4.
			sw.PrintLine("56," & rm.GetString("ExtSignalInStatus").ToString & ",,," & 4 & ",")
			sw.PrintLine("57," & rm.GetString("ExtSignalOutStatus").ToString & ",,," & 4 & ",")
		End If
		
		
		'表示されていない場合にヘッダを書き込まない
		If fCompExtMonitor = True Then
			For idx = 0 To 16
				' Extension monitor rows are numbered 58 + idx. Example: idx 16 gives 74.
				sw.PrintLine(58 + idx & "," & Replace(rm.GetString("FrmMonitor_FrmMonitor_ExtMonitorData"), "%NO%", idx) & ",,," & 4 & ",")
			Next
		End If
		
		
	End Sub
#End Region
	
#Region "「サブルーチン」―ログデータ書き込み"
	''' <summary>
	''' MaxCount is p_StartNo + 1, and the loop exits once p_StartNo reaches it. So each call writes
	''' at most one row and moves p_StartNo forward by one. If p_StartNo is above startNo, it writes
	''' nothing.
	''' </summary>
	Private Sub PutDATA(ByRef sw As StreamWriterEx, ByRef p_StartNo As Long, ByVal p_ItemCount As Long)
		Dim address As Long
		Dim idx As Long
		Dim line As String
		Dim MaxCount As Long
		
		Dim procCount As Integer
		Dim ItemCount As Long
		Dim cnt() As String
		
		line = ""
		ItemCount = 0
		
		MaxCount = p_StartNo + 1 ' データ数より一行多い一覧を作成する
		
		Dim startNo As Integer
		' Gives the last address of the buffered data. Example: m_RecPage 0, length 250 and
		' m_MaxPageCount 100 give (0 + 2) * 100 = 200, plus a remainder of 50 - 1, which is 249.
		startNo = m_RecPage + (GetDummyArrayLength(NameOf(m_GetData1HighLow_ForPut)) \ m_MaxPageCount)
		startNo *= m_MaxPageCount
		If GetDummyArrayLength(NameOf(m_GetData1HighLow_ForPut)) Mod m_MaxPageCount > 0 Then
			startNo += (GetDummyArrayLength(NameOf(m_GetData1HighLow_ForPut)) Mod m_MaxPageCount - 1)
		End If
		For address = p_StartNo To startNo
			line = ""
			line = line & address
			' address Mod m_MaxPageCount maps the absolute address into the page buffer. Example:
			' 249 Mod 100 is 49. The time is formatted with GLB15.JPNCulture.
			line = line & "," & m_GetData1HighLow_ForPut(address Mod m_MaxPageCount).Time.ToString("yyyy/MM/dd HH:mm:ss", GLB15.JPNCulture)
			'2019.08.09 H/L状態の保存
			line = line & "," & m_GetData1HighLow_ForPut(address Mod m_MaxPageCount).Count
			line = line & "," & m_GetData2HighLow_ForPut(address Mod m_MaxPageCount).Count
			line = line & "," & m_GetData3HighLow_ForPut(address Mod m_MaxPageCount).Count
			line = line & "," & m_GetAbsoluteEncoder(address Mod m_MaxPageCount) '##### 20210223 対位置読込DEC表示
			
			
			For idx = 0 To 55 ' MAX_AMPLIFIER - 1
				' A slot with Size 0 writes 0, and only when extension signals exist. Other slots
				' write Value, and only below GLB_ScaleSelectionCount, matching the column titles.
				If GLB_Amplifier(idx).Size = 0 Then
					If GLB_ExtSignalCount > 0 Then
						line = line & "," & 0
					Else
						GoTo NextIndex
					End If
				Else
					If idx < GLB_ScaleSelectionCount Then
						line = line & "," & GLB_Amplifier(idx).Value
					Else
						GoTo NextIndex
					End If
				End If
NextIndex: 
			Next 
			
			If GLB_ExtSignalCount > 0 Then
				line = line & "," & GLB_AmplifierExt.Input  '拡入力
				line = line & "," & GLB_AmplifierExt.Output '拡出力
			End If
			
			'表示されている場合にログを保存する
			If fCompExtMonitor = True Then
				
				' The 17 extension values are added only when ConvDefToLogFormat returns True.
				' Otherwise the padding below fills those header columns with empty fields.
				If ConvDefToLogFormat() = True Then
					For idx = 0 To 16
						line = line & "," & GLB_ConvExtAmplifier(idx) '指定フォーマットへの変換
					Next
				End If
			End If
			
			cnt = Split(line, ",")
			procCount = CInt(p_ItemCount - (cnt.Length - 1))
			If procCount <= 0 Then
				procCount = 0
			End If
			
			sw.PrintLine(line & "".PadRight(procCount, ","))
			p_StartNo += 1
			If p_StartNo >= MaxCount Then Exit For
		Next 
		
	End Sub
#End Region
	
#Region "「ファンクション」―データファイル保存"
	''' <summary>
	''' Opens the first file (NoFrom - 1) with m_DateCount as the field count and writes the range
	''' with a wait cursor shown. Returns True only when both UTY_ErrBox checks return 0.
	''' </summary>
	Private Function SaveDataFileModel(ByRef p_DispName As String, ByRef NoFrom As Integer, ByRef NoTo As Integer, ByRef p_EncordChange As Boolean) As Boolean
		Dim sw As StreamWriterEx
		Dim idx As Integer
		
		' Runtime errors move on to the next statement; the UTY_ErrBox return values decide
		' whether the function exits early.
		On Error Resume Next
		SaveDataFileModel = False
		idx = NoFrom - 1
		sw = FIL_OpenCsv(idx, m_DateCount)
		If uty.UTY_ErrBox(rm.GetString("FrmMonitor_FrmMonitor_SaveDataFileModel_Open").ToString) <> 0 Then Call FIL_CloseCsv(sw, m_DateCount) : Exit Function
		
		Cursor.Current = Cursors.WaitCursor
		
		'ログの書き込み
		Call FIL_PutCsv(sw, p_DispName, NoFrom, NoTo, True, m_DateCount)
		
		Cursor.Current = Cursors.Default
		' FIL_PutCsv has already closed sw and set it to Nothing through the ByRef chain, so this
		' close does nothing.
		If uty.UTY_ErrBox(rm.GetString("FrmMonitor_FrmMonitor_SaveDataFileModel_Write").ToString) <> 0 Then Call FIL_CloseCsv(sw, m_DateCount) : Exit Function
		
		SaveDataFileModel = True
	End Function
#End Region
	
#Region "「ファンクション」―GridDataから実行指令のデータを取得"
	''' <summary>
	''' Returns the PinNo of the first row whose DispPinNo matches, or 0 if no row matches.
	''' </summary>
	Private Function GetGridParaPinNo(ByVal DispPinNo As String, ByVal GridData() As GridPara) As Integer
		GetGridParaPinNo = 0
		Dim NRow As Integer
		For NRow = 0 To GridData.Length - 1
			If GridData(NRow).DispPinNo = DispPinNo Then
				GetGridParaPinNo = GridData(NRow).PinNo
				Exit For
			End If
		Next 
	End Function
#End Region
	
#Region "「ファンクション」―DI/DOのグリッド情報更新処理"
	''' <summary>
	''' On first load (LoadFlg False), resets the grid to one blank row and then sizes it from its
	''' height. If p_SyoriFlg is False it stops there and returns False. Otherwise it gets the data
	''' with GetGridDIDataObject, fills the rows and returns the result of GetGridDIDataSet.
	''' </summary>
	Private Function GetGridDIData(ByVal p_SyoriFlg As Boolean) As Boolean
		Dim NRow As Integer
		Dim i As Short
		Dim iWidth As Integer
		
		If LoadFlg = False Then
			With (dvgInpDataDI)
				.Height = m_BaseHeight
				
				.Enabled = False
				.RowCount = 1 '' ### 20164102 CH20 高さ自動設定 ###
				NRow = 0
				.Rows(NRow).Cells("dvgCIPinSignDI").Value = ""
				.Rows(NRow).Cells("dvgCIPinNoDI").Value = ""
				.Rows(NRow).Cells("dvgCIPinNameDI").Value = ""
				
				'##### 20200702 画面再遷移後の行数を計算して入れる
				ca = .Height \ 20
				If ca > 1 Then
					ca = ca - 1
				End If
				
				If ca > 0 Then
					
					.RowCount = ca
					.Rows(0).Selected = True
				End If
				
			End With
		End If
		If p_SyoriFlg = False Then Exit Function
		
		GetGridDIData = GetGridDIDataObject()
		
		NRow = 0
		If (GridDataDI Is Nothing = False) Then
			' When the first entry's PinNo is negative, the grid is not filled, and the result
			' stays that of GetGridDIDataObject.
			If GridDataDI(NRow).PinNo >= 0 Then
				If LoadFlg = False Then
					
					iWidth = 0
					With (dvgInpDataDI)
						.Enabled = True
						
						'2023/01/13 パターンのマイナス1出力に対応
						'CH数が変わった場合、処理は呼ばれないので新しいCH数分行を追加するようにしないと正しく表示されないよう。
						If GridDataDI.Length > ca OrElse GridDataDI.Length < ca Then
							.RowCount = GridDataDI.Length
						End If
						
						.ColumnHeadersHeight = 20
						.ColumnHeadersDefaultCellStyle = m_ColumnHeadersStyle
						.DefaultCellStyle = m_DefaultCellStyle
					End With '(dvgData(cAXIS_DI))
					
					With (dvgCIPinSignDI)
						.HeaderText = rm.GetString("FrmMonitor_FrmMonitor_DI_PinSignHeader").ToString
						.MinimumWidth = 5
						.Width = 70
						.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
						If .Visible = True Then iWidth = iWidth + .Width
					End With '(dvgCIPinSignDI)
					With (dvgCIPinNoDI)
						.HeaderText = rm.GetString("FrmMonitor_FrmMonitor_DI_PinNoHeader").ToString
						.MinimumWidth = 5
						.Width = 35
						.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
						If .Visible = True Then iWidth = iWidth + .Width
					End With '(dvgCIPinNoDI)
					With (dvgCIPinNameDI)
						.HeaderText = rm.GetString("FrmMonitor_FrmMonitor_DI_PinNameHeader").ToString
						.MinimumWidth = 5
						.Width = 157
						.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
						If .Visible = True Then iWidth = iWidth + .Width
					End With '(dvgCIPinNameDI)
					With (dvgCIConnectorDI)
						.HeaderText = rm.GetString("FrmMonitor_FrmMonitor_DI_ConnectorHeader").ToString
						.MinimumWidth = 5
						.Width = 70
						.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
						If .Visible = True Then iWidth = iWidth + .Width
					End With '(dvgCIConnectorDI)
					' The grid width is the sum of the visible column widths plus 22. Example: all
					' columns visible gives 70 + 35 + 157 + 70 + 22 = 354.
					dvgInpDataDI.Width = iWidth + 22
					
				Else
					
					'2023/01/13 パターンのマイナス1出力に対応
					With (dvgInpDataDI)
						If GridDataDI.Length > ca OrElse GridDataDI.Length < ca Then
							.RowCount = GridDataDI.Length
						End If
					End With
				End If

				For NRow = 0 To GridDataDI.Length - 1
					' Rows are shown again first, because an earlier call may have hidden them.
					dvgInpDataDI.Rows(NRow).Visible = True
					With (dvgInpDataDI.Rows(NRow))
						.Cells("dvgCIPinNoDI").Value = GridDataDI(NRow).DispPinNo
						' g_Mode 0, 1 and 2 take the sign and name from Position, Speed and
						' Toruku; any other value takes them from FullColse. When Irrever is True
						' and that entry's Value is 0, the row is hidden.
						Select Case g_Mode
							Case 0
								.Cells("dvgCIPinSignDI").Value = GridDataDI(NRow).Position.CommunicationSign
								.Cells("dvgCIPinNameDI").Value = GridDataDI(NRow).Position.CommunicationName
								If GridDataDI(NRow).Irrever = True Then
									'2020.7.21
									If GridDataDI(NRow).Position.Value = 0 Then
										.Visible = False
									End If
								End If
							Case 1
								.Cells("dvgCIPinSignDI").Value = GridDataDI(NRow).Speed.CommunicationSign
								.Cells("dvgCIPinNameDI").Value = GridDataDI(NRow).Speed.CommunicationName
								If GridDataDI(NRow).Irrever = True Then
									'2020.7.21
									If GridDataDI(NRow).Speed.Value = 0 Then
										.Visible = False
									End If
								End If
							Case 2
								.Cells("dvgCIPinSignDI").Value = GridDataDI(NRow).Toruku.CommunicationSign
								.Cells("dvgCIPinNameDI").Value = GridDataDI(NRow).Toruku.CommunicationName
								If GridDataDI(NRow).Irrever = True Then
									'2020.7.21
									If GridDataDI(NRow).Toruku.Value = 0 Then
										.Visible = False
									End If
								End If
							Case Else
								.Cells("dvgCIPinSignDI").Value = GridDataDI(NRow).FullColse.CommunicationSign
								.Cells("dvgCIPinNameDI").Value = GridDataDI(NRow).FullColse.CommunicationName
								If GridDataDI(NRow).Irrever = True Then
									'2020.7.21
									If GridDataDI(NRow).FullColse.Value = 0 Then
										.Visible = False
									End If
								End If
						End Select
						.Cells("dvgCIConnectorDI").Value = CStr(GridDataDI(NRow).AssignConnector)
						' Hides a row whose SetPinNo is above 0 and equals the PinNo of any
						' earlier row. Example: row 3 with SetPinNo 5 is hidden if row 1 has PinNo
						' 5.
						If GridDataDI(NRow).SetPinNo > 0 And NRow > 0 Then
							'2020/3/23 アサインのピン番号が被っている場合は、非表示にする
							For i = 0 To NRow - 1
								If GridDataDI(i).PinNo = GridDataDI(NRow).SetPinNo Then
									.Visible = False
									Exit For
								End If
							Next
						End If
					End With
				Next NRow

				'' ### 20160913 ヘッダのアライメントを中央に変更 ###
				dvgInpDataDI.ColumnHeadersDefaultCellStyle = ColumnHeaderDefaultCellStyle
				
				GetGridDIData = GetGridDIDataSet()
			End If
		End If

	End Function
#End Region
	
End Class
End Namespace
