Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Globalization
Imports System.IO


Namespace Project1
''' <summary>
''' Picks files through the shared dialogs, remembers the last folder per key and reads and writes
''' tuning data files. Those files are UTF-16 text with flag bytes patched in at fixed byte offsets.
''' </summary>
Module Fil
	'Kind of Files.
	'****************

	'General format.
	Public F_FILTER_DEF As String = Replace(rm.GetString("Fil_Fil_Const_def").ToString, "[%]", "5")
	'Parameters (Drawing applied).
	Public F_FILTER_PRM As String = Replace(rm.GetString("Fil_Fil_Const_prm").ToString, "[%]", "5")
	'Parameters (Drawing not applied).
	Public F_FILTER_PRS As String = Replace(rm.GetString("Fil_Fil_Const_prs").ToString, "[%]", "5")
	'Parameters for Waveform graph.
	Public F_FILTER_PRW As String = Replace(rm.GetString("Fil_Fil_Const_prw").ToString, "[%]", "5")
	'Waveform DataGrid Images.
	Public F_FILTER_WGD As String = Replace(rm.GetString("Fil_Fil_Const_wgd").ToString, "[%]", "5")
	'Waveform Graph Images.
	Public F_FILTER_WGC As String = Replace(rm.GetString("Fil_Fil_Const_wgc").ToString, "[%]", "5")
	'Image for printing.
	Public F_FILTER_WGP As String = Replace(rm.GetString("Fil_Fil_Const_wgp").ToString, "[%]", "5")

	'Waveform DataGrid Images [Classics].
	Public F_FILTER_WGD_A6 As String = Replace(rm.GetString("Fil_Fil_Const_wgd").ToString, "[%]", "6")
	'Waveform Graph Images [Classics].
	Public F_FILTER_WGC_A6 As String = Replace(rm.GetString("Fil_Fil_Const_wgc").ToString, "[%]", "6")
	'Image for printing [Classics].
	Public F_FILTER_WGP_A6 As String = Replace(rm.GetString("Fil_Fil_Const_wgp").ToString, "[%]", "6")

	'RS-422/IDT protocol.
	Public F_FILTER_IDT As String = Replace(rm.GetString("Fil_Fil_Const_idt").ToString, "[%]", "5")
	'Frequency response DataGrid Images.
	Public F_FILTER_FCD As String = Replace(rm.GetString("Fil_Fil_Const_fcd").ToString, "[%]", "5")
	'Frequency response Graph Images.
	Public F_FILTER_FCC As String = Replace(rm.GetString("Fil_Fil_Const_fcc").ToString, "[%]", "5")
	'Image for printing of frequencey response graph.
	Public F_FILTER_FCP As String = Replace(rm.GetString("Fil_Fil_Const_fcp").ToString, "[%]", "5")
	'Torque notch filter parameters(Setconfirm).
	Public F_FILTER_NCP As String = Replace(rm.GetString("Fil_Fil_Const_ncp").ToString, "[%]", "5")
	'Monitor.
	Public F_FILTER_MON As String = Replace(rm.GetString("Fil_Fil_Const_mon").ToString, "[%]", "5")
	'CSV.
	Public F_FILTER_CSV As String = rm.GetString("Fil_Fil_Const_csv").ToString
	'Object file.
	Public F_FILTER_OBJ As String = Replace(rm.GetString("Fil_Fil_Const_obj").ToString, "[%]", "5")
	'Parameter sequence.
	Public F_FILTER_FIT As String = Replace(rm.GetString("Fil_Fil_Const_fit").ToString, "[%]", "5")

	'Save the latest folder attached to the file.
	Private Structure TypFandP
		Public Filter_Renamed As String 'Filter -Kind of Files.
		Public Path As String       'Default folder.
	End Structure
	''' <summary>
	''' Holds 21 slots, filled from index 0 with no gaps. When all slots hold other keys, a new key
	''' is silently not stored.
	''' </summary>
	Private PVT_FandP(20) As TypFandP 'Folder saved.

	'***************************************************************************
	'Name: FIL_SetDirForFilter
	'
	' Description:
	'   Save the fold attached to the selected filter.
	'
	' Arguments:
	'   Filter_Renamed - Specified using with ComDlg.
	'
	' Returns:
	'   String of the path.
	'***************************************************************************
	Public Sub FIL_SetDirForFilter(ByRef Filter_Renamed As String, ByRef Path As String)
		Dim i As Integer
		'Save the latest folder attached to the file.
		i = 0
		Do
			' Unset slots hold Nothing, which VB compares equal to "". So the first unused slot
			' ends the search.
			If PVT_FandP(i).Filter_Renamed = Filter_Renamed Then
				'Update the latest folder once already registered.
				PVT_FandP(i).Path = Path
				Exit Do
			ElseIf PVT_FandP(i).Filter_Renamed = "" Then
				'Store folders for the first time.
				PVT_FandP(i).Filter_Renamed = Filter_Renamed
				PVT_FandP(i).Path = Path
				Exit Do
			End If
			i = i + 1
		Loop While i <= 20
	End Sub

	'***************************************************************************
	'Name: FIL_GetDirForFilter
	'
	' Description:
	'   Get the fold attached to the selected filter.
	'
	' Arguments:
	'   Filter_Renamed - Specified using with ComDlg
	'
	' Returns:
	'   String of the path.
	'***************************************************************************
	Public Function FIL_GetDirForFilter(ByRef Filter_Renamed As String, ByRef DefaultPath As String) As String
		Dim i As Integer
		Dim ret As String
		ret = DefaultPath
		'If the folder does not exist, create it.
		If System.IO.Directory.Exists(DefaultPath) = False Then
			Try
				System.IO.Directory.CreateDirectory(DefaultPath)
			Catch ex As Exception
				ret = GLB_CopyMyDocuPath
			End Try
		End If
		i = 0
		Do
			If PVT_FandP(i).Filter_Renamed = Filter_Renamed Then
				ret = PVT_FandP(i).Path
				Exit Do
			ElseIf PVT_FandP(i).Filter_Renamed = "" Then
				Exit Do
			End If
			i = i + 1
		Loop While i <= 20
		'Return the latest folder.
		FIL_GetDirForFilter = ret
	End Function

	'***************************************************************************
	'Name: FIL_SelectFile
	'
	' Description:
	'   Select the file.
	'
	' Arguments:
	'   InitDir - the initial directory.
	'   Mode - how to use them ("read" or "write").
	'   Filter_Renamed - Kind of Files
	'
	' Returns:
	'   File path name.
	'***************************************************************************
	Public Function FIL_SelectFile(ByRef InitDir As String, ByRef mode As String, ByRef Filter_Renamed As String) As String
		Dim filepathname As String
		Dim CurrentDir As String
		Dim Path As String

		Dim pointpos As Integer
		Dim errn As Integer
		Dim IsChanged As Boolean
		Dim pointpos1 As Integer


		IsChanged = False

		CurrentDir = CurDir()	'Save the current folder.


		' InitDir, not the filter text, is the key for the remembered folder.
		Path = FIL_GetDirForFilter(InitDir, UTY_MyDocuFullPath(InitDir))
		On Error Resume Next
		Panaterm.ComDlgOpen.Filter = Filter_Renamed
		Panaterm.ComDlgSave.Filter = Filter_Renamed
		Panaterm.ComDlgOpen.InitialDirectory = Path
		Panaterm.ComDlgSave.InitialDirectory = Path
		Panaterm.ComDlgOpen.FileName = ""  ' <-- el ultimo nombre no se guarda.
		' The save name defaults to a 14-digit timestamp, so repeated saves do not collide by
		' default.
		Panaterm.ComDlgSave.FileName = Date.Now.ToString("yyyyMMddHHmmss")
		Panaterm.ComDlgOpen.FilterIndex = 0
		Panaterm.ComDlgSave.FilterIndex = 0

		'Select Case
		Select Case mode
			Case "read" 'Select the file which will be read.
				Panaterm.ComDlgOpen.ShowReadOnly = False
				Panaterm.ComDlgOpen.CheckFileExists = True
				Panaterm.ComDlgOpen.CheckPathExists = True

				Panaterm.ComDlgOpen.ShowDialog()
				Panaterm.ComDlgSave.FileName = Panaterm.ComDlgOpen.FileName
				'Save the folder for each filter in necessary.
				If Panaterm.ComDlgOpen.FileName <> "" Then
					IsChanged = True
					' Keeps the folder without its trailing backslash.
					Path = System.IO.Path.GetDirectoryName(Panaterm.ComDlgOpen.FileName)
				End If

			Case "write" 'Select the file which will be wriiten. -Can make a new file.
				Panaterm.ComDlgOpen.ShowReadOnly = False

				Panaterm.ComDlgSave.OverwritePrompt = False
				Do
					' DefaultExt is the text after the last "*.", e.g. "Data (*.prm)|*.prm" gives
					' "prm".
					pointpos = Filter_Renamed.LastIndexOf("*.")

					Panaterm.ComDlgSave.DefaultExt = Filter_Renamed.Substring(pointpos + 2)
					If Panaterm.ComDlgSave.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
						' Cancel clears the name, so the comma check below ends the loop. A name
						' containing a comma reopens the dialog.
						Panaterm.ComDlgSave.FileName = ""
					End If
					pointpos1 = InStr(Panaterm.ComDlgSave.FileName, ",")
				Loop While pointpos1 <> 0

				' From here on, ComDlgOpen.FileName holds the result for both modes.
				Panaterm.ComDlgOpen.FileName = Panaterm.ComDlgSave.FileName
				'Save the folder for each filter in necessary.
				If Panaterm.ComDlgSave.FileName <> "" Then
					IsChanged = True
					Path = System.IO.Path.GetDirectoryName(Panaterm.ComDlgSave.FileName)
				End If
		End Select
		' The error is captured before Err.Clear. Any error while handling the dialog makes the
		' result "" and leaves the remembered folder unchanged.
		errn = Err.Number
		If errn = 0 And IsChanged Then
			FIL_SetDirForFilter(InitDir, Path)
		End If
		Err.Clear()
		On Error GoTo 0

		On Error Resume Next
		' The dialog may change the current folder, so it is restored. If that fails, the start-up
		' folder is used.
		ChDir(CurrentDir)
		If Err.Number <> 0 Then ChDir(GLB_StartUpDir)
		Err.Clear()
		On Error GoTo 0


		If errn = 0 Then
			filepathname = Panaterm.ComDlgOpen.FileName
			If filepathname <> "" Then
				If mode = "write" And Right(filepathname, 4) <> Right(Filter_Renamed, 4) Then
					filepathname = filepathname & "." & Right(Filter_Renamed, 4)
				End If
			End If
		Else
			filepathname = ""
		End If
		Panaterm.Activate()

		FIL_SelectFile = filepathname
	End Function

	'***************************************************************************
	'Name: FIL_LoadFile
	'
	' Description:
	'  To load the parameters of the files.
	'
	' Arguments:
	'   RD - The parameters of the data for Autotuning .
	'   FName - The path name of the file.
	'
	' Returns:
	'   Error code.
	'***************************************************************************
	Public Function FIL_LoadFile(ByRef RD As RcvDat, ByRef FName As String) As Short
		Dim i As Short
		Dim g As String
		Dim v As Short
		Dim r As Byte
		Dim wPnt As Short
		Dim bin As BinaryReader

		' Returns a Short: False gives 0 on failure and True gives -1 on success.
		FIL_LoadFile = False

		If FName = "" Then
			Exit Function
		End If

		On Error Resume Next

		Dim RBuf(10) As Byte
		' The encoding only affects character reads. Read(RBuf, 0, 10) takes raw bytes 0 to 9.
		bin = New BinaryReader(File.Open(FName, FileMode.Open, FileAccess.Read), System.Text.Encoding.GetEncoding("UTF-16"))
		bin.Read(RBuf, 0, 10)

		If UTY_ErrBox(rm.GetString("readIDTFile").ToString) Then Exit Function

		r = RBuf(8)
		RD.BuI = Val(Chr(r)) And (Not 4)
		' Byte 8 is an ASCII digit, '0' (48) plus flags. '0' has bit 2 clear, so bit 2 of the byte
		' is bit 2 of the digit value, e.g. '5' (53) has it set.
		If (r And 4) = 4 Then
			' FceEnabled follows GLB_FftFceEnabled whatever the file holds. Only Fce comes from
			' the file.
			If GLB_FftFceEnabled Then
				RD.FceEnabled = True
			Else
				RD.FceEnabled = False
			End If
			RD.Fce = 1
		Else
			If GLB_FftFceEnabled Then
				RD.FceEnabled = True
			Else
				RD.FceEnabled = False
			End If
			RD.Fce = 0
		End If

		r = RBuf(9)
		RD.Smp = Val(Chr(r))

		If UTY_ErrBox(rm.GetString("readIDTFile").ToString) Then
			bin.Close()
			Exit Function
		End If

		bin.Close()

		If UTY_ErrBox(rm.GetString("readIDTFile").ToString) Then Exit Function


		Dim sr As New StreamReaderEx(FName, System.Text.Encoding.GetEncoding("UTF-16"))

		If UTY_ErrBox(rm.GetString("readIDTFile").ToString) Then
			sr.Close()
			sr.Dispose()
			Exit Function
		End If

		'Read the header.
		g = sr.LineInput
		RD.KisyuCode = Val("&h" & g)
		g = sr.LineInput
		' The second line is the "----" placeholder that FIL_SaveFile writes.
		g = sr.LineInput
		RD.Amp = Val("&h" & g)
		g = sr.LineInput
		RD.Off = Val("&h" & g)
		g = sr.LineInput
		RD.Pnt = Val("&h" & g)

		wPnt = RD.Pnt

		' The line count comes from the file's Pnt header, not from GLB_Points.
		For i = 0 To wPnt - 1
			g = sr.LineInput
			If Err.Number Then
				sr.Close()
				sr.Dispose()
				Exit Function
			End If
			v = Val("&h" & g)
			RD.RBuf(i) = v
			FrmLog.log(hex3(RD.RBuf(i) And &HFFS) & "," & hex3((RD.RBuf(i) And &HFF00) / (2 ^ 8)), 1)
		Next

		sr.Close()
		sr.Dispose()

		If Err.Number Then Exit Function
		If UTY_ErrBox(rm.GetString("readIDTFile").ToString) Then Exit Function
		' GLB_Points is set only after every line is read without error.
		GLB_Points = wPnt

		On Error GoTo 0

		FIL_LoadFile = True
	End Function

	'***************************************************************************
	'Name: FIL_SaveFile
	'
	' Description:
	'   To save the the parameters of the files.
	'
	' Arguments:
	'   RD - The parameters of the data for Autotuning.
	'   FName - The path name of the file.
	'
	' Returns:
	'   Error code.
	'***************************************************************************
	Public Function FIL_SaveFile(ByRef RD As RcvDat, ByRef FName As String) As Short
		Dim i As Short
		Dim bin As BinaryWriter
		Dim WBuf(0) As Byte
		Dim BuI As Byte

		If FName = "" Then
			Exit Function
		End If

		On Error Resume Next


		' Returns 0 on failure and -1 on success, as in FIL_LoadFile.
		FIL_SaveFile = False

		Dim sw As New StreamWriterEx(FName, False, System.Text.Encoding.GetEncoding("UTF-16"))

		If UTY_ErrBox(rm.GetString("writeIDTFile").ToString) Then
			Exit Function
		End If

		'Write the body.
		sw.PrintLine(0, Right("0000" & (Hex(RD.KisyuCode)), 4))
		sw.PrintLine(0, "----")
		sw.PrintLine(0, Right("0000" & (Hex(RD.Amp)), 4))
		sw.PrintLine(0, Right("0000" & (Hex(RD.Off)), 4))
		' The loader reads as many data lines as Pnt states, so RD.Pnt should equal GLB_Points
		' when saving.
		sw.PrintLine(0, Right("0000" & (Hex(RD.Pnt)), 4))
		For i = 0 To GLB_Points - 1
			' Each value becomes 4 hex digits, e.g. 26 gives "001A". Only the last 4 digits are
			' kept.
			sw.PrintLine(0, Right("0000" & Hex(RD.RBuf(i)), 4))
		Next

		sw.Flush()
		' The text must be complete and closed before the byte patch. Writing the text afterwards
		' with append False would replace the file and lose the patch.
		sw.Close()
		sw.Dispose()

		If Err.Number Then Exit Function

		' OpenOrCreate keeps the existing text and only overwrites the bytes written below.
		' Offsets 6 to 9 fall inside the first UTF-16 text line, so the text layout before them
		' must stay as written here.
		bin = New BinaryWriter(File.Open(FName, FileMode.OpenOrCreate), System.Text.Encoding.GetEncoding("UTF-16"))

		If UTY_ErrBox(rm.GetString("writeIDTFile").ToString) Then
			Exit Function
		End If

		On Error Resume Next
		WBuf(0) = Asc("0")
		bin.Seek(6, SeekOrigin.Begin)
		bin.Write(WBuf, 0, 1)
		bin.Seek(7, SeekOrigin.Begin)
		bin.Write(WBuf, 0, 1)
		If RD.Fce = 1 Then
			' E.g. BuI 1 with Fce 1 gives (4 Or 1) + 48 = 53, the character '5'.
			BuI = (4 Or RD.BuI) + 48
		Else
			BuI = (0 Or RD.BuI) + 48
		End If
		WBuf(0) = BuI
		bin.Seek(8, SeekOrigin.Begin)
		bin.Write(WBuf, 0, 1)

		WBuf(0) = RD.Smp + 48
		bin.Seek(9, SeekOrigin.Begin)
		bin.Write(WBuf, 0, 1)

		bin.Flush()
		bin.Close()
		If UTY_ErrBox(rm.GetString("writeIDTFile").ToString) Then
			Exit Function
		End If
		On Error GoTo 0

		FIL_SaveFile = True
	End Function

End Module

'Extension of StreamReader
Public Class StreamReaderEx
	Inherits StreamReader

    Dim eof As Boolean = False
    Public Sub New(ByVal path As String, encoding As System.Text.Encoding)
        MyBase.New(path, encoding)
    End Sub
    Public Shadows Function LineInput() As String
		Dim res As String

		res = ReadLine()
		' Only the end of the stream sets the eof flag; an empty line comes back as "".
		If res Is Nothing Then
			eof = True
			res = ""
		End If

		Return res
	End Function

    Public Function InputString(ByRef sr As Object, readCount As Short) As String
		Return InputString(readCount)
	End Function

	Public Function InputString(ByVal readCount As Short) As String
        ' The buffer has a fixed size. A short read returns the string with trailing null
        ' characters.
        Dim buff(readCount - 1) As Char
        Try
            If Me.Read(buff, 0, buff.Length) > 0 Then
                Return New String(buff)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
	End Function

	Public Function input(ByRef sr As Object, ByRef value As String) As Boolean
		Return input(value)
	End Function

	''' <summary>
	''' Reads one field. It returns True only at the end of the stream and False when a field ends
	''' at a comma, a CRLF or '#'. Quotes are dropped and toggle whether commas are kept. Tabs are
	''' dropped.
	''' </summary>
	Public Function input(ByRef value As String) As Boolean
		Dim data As String = ""
		Dim c As Char = ""
		Dim c2 As Char = ""
		Dim i As Integer = 0
		Dim in_dblquot As Boolean = False

		Try
			While True
				i = Me.Read()
				If i < 0 Then
					value = Trim(data)
					eof = True
					Return True
				Else
					c = Convert.ToChar(i)
					Select Case c
						Case ControlChars.Cr
							' A CR that is not followed by LF is kept in the field together with
							' the next character.
							c2 = Convert.ToChar(Me.Read())
							If c2 = ControlChars.Lf Then
								' If (Crlf)
								value = Trim(data)
								Return False
							Else
								data += c
								data += c2
							End If
						Case Convert.ToChar("""")
							in_dblquot = Not in_dblquot
						Case Convert.ToChar(ControlChars.Tab)
							' Ignore tab. please comment if you want to tab.
						Case Convert.ToChar(",")
							If in_dblquot Then
                                data += Convert.ToChar(c)
                            Else
                                value = Trim(data)
                                Return False
                            End If
						Case Convert.ToChar("#")
                            ' '#' takes the rest of the line into the field, including the '#'.
                            value = Trim(data + "#" + ReadLine())
                            Return False
                        Case Else
                            data += Convert.ToChar(c)
                    End Select

                End If
            End While
        Catch ex As Exception
            ' On a read error value is Nothing and the result is False, the same as a normal field
            ' end. Callers must check value.
            value = Nothing
        End Try
	End Function

    Public Function getEof() As Boolean
        Return eof
    End Function
End Class

'Extension of StreamWriter
Public Class StreamWriterEx
    Inherits StreamWriter

    ''' <summary>
    ''' A fixed culture keeps number formatting the same under any user locale.
    ''' </summary>
    Private culture As New System.Globalization.CultureInfo("ja-JP", False)

    Public Sub New(ByVal path As String, ByVal append As Boolean, encoding As System.Text.Encoding)
        MyBase.New(path, append, encoding)
        NewLine = ControlChars.CrLf ' the line end StreamReaderEx takes (Mono's default is LF)
    End Sub

    ''' <summary>
    ''' Output without \n
    ''' </summary>
    ''' <param name="s">Data to output</param>
    ''' <remarks></remarks>
    Public Sub print(ByVal s As String)
        ' write string without \n.
        MyBase.Write(s)
        ' flush to the stream because without \n flushing will be delay.
        MyBase.Flush()
    End Sub

    ''' <summary>
    ''' The file number is ignored; this overload only mirrors the old PrintLine call shape.
    ''' </summary>
    Public Overloads Sub PrintLine(ByVal filenumber As Integer, ByVal ParamArray Output() As Object)
        PrintLine(Output)
    End Sub
    ''' <summary>
    ''' Writes items in 15-wide columns. The first item is unpadded. After "001A" (4 chars), padding
    ''' is 14 - 4 = 10, so the next item starts at column 14.
    ''' </summary>
    Public Overloads Sub PrintLine(ByVal ParamArray Output() As Object)

        Dim defaultSpace As String = Space(15)
        Dim tabPosition As Integer = defaultSpace.Length - 1
        Dim maxColumn As New Integer
        Dim comma As Boolean = False
        Dim columnWidth As Integer = defaultSpace.Length
        Dim posInsert As Integer = tabPosition
        Dim diff As Integer = tabPosition
        Dim padding As Integer = tabPosition
        Dim s As String = ""
        Dim p_s As String = ""
        Dim p_double As Double = Nothing
        Dim p_integer As Integer = Nothing
        Dim p_single As Single = Nothing
        Dim p_short As Short = Nothing
        Dim dataType As System.Type
        Dim i As Integer

        For i = 0 To Output.Length - 1
            dataType = Output(i).GetType

            If dataType.Name = "TabInfo" Then
                ' A TabInfo item restarts the column count. Numbers that follow get a leading
                ' space where a minus sign would go.
                comma = True
                posInsert = 0
            Else
                maxColumn = posInsert \ columnWidth
                diff = posInsert Mod columnWidth
                padding = tabPosition - (maxColumn + diff) Mod columnWidth
                If padding < 1 AndAlso p_s <> "" Then
                    padding = defaultSpace.Length - 1
                End If

                Select Case dataType.Name
                    Case "Double"
                        p_double = CType(Output(i), Double)
                        p_s = p_double.ToString(culture)
                        If comma AndAlso p_double >= 0 Then
                            p_s = " " & p_s
                        End If
                    Case "Integer"
                        p_integer = CType(Output(i), Integer)
                        p_s = p_integer.ToString(culture)
                        If comma AndAlso p_integer >= 0 Then
                            p_s = " " & p_s
                        End If
                    Case "Single"
                        p_single = CType(Output(i), Single)
                        p_s = p_single.ToString(culture)
                        If comma AndAlso p_single >= 0 Then
                            p_s = " " & p_s
                        End If
                    Case "Short"
                        p_short = CType(Output(i), Short)
                        p_s = p_short.ToString(culture)
                        ' Unlike the other numeric types, a Short gets the space even when
                        ' negative.
                        If comma Then
                            p_s = " " & p_s
                        End If
                    Case Else
                        p_s = Output(i).ToString
                End Select
                s &= Mid(defaultSpace, 1, padding) & p_s
                posInsert = p_s.Length
                comma = False
            End If
        Next
        MyBase.WriteLine(s)
        MyBase.Flush()
    End Sub


End Class

End Namespace
