' Loads and saves frequency-characteristic data files for the FFT form and redraws the graphs
' after a load. A menu item, the load button or a single dropped file supplies a path. The file is
' checked, and FrmFrqLod asks which items to read. The live buffers RD and RefRD are copied into
' FileRD and FileRefRD, and global skip flags are set for the items not chosen. FIL_LoadFreq runs,
' and the results are copied back into the live or reference set before HanEi refreshes the
' display. Saving copies the live buffers and scroll positions into the File copies before
' writing. FileLoad.Enabled marks a load or save in progress.
Option Strict Off
Option Explicit On

Imports DataGridViewNumericUpDownElements
Imports System.Globalization
Imports System.Threading
Imports Microsoft.VisualBasic.FileIO
Imports VB = Microsoft.VisualBasic

Namespace Project1
Partial Class FrmFft
	Inherits System.Windows.Forms.Form

	' Smoothing

	Private Function YomiKomi(ByRef Extentions As String, ByRef TypeName_Renamed As String, ByRef FileName As String) As String
		' Holds the keyword string from FrmFrqLod. It is returned to the caller only when the load
		' succeeds.
		Dim LoadItem As String
		' Every early exit leaves "cancel" as the result, so LoadGraph skips HanEi.
		YomiKomi = "cancel"
		Dim Result As Short
		With New FrmPrmSel
			' FileName is ByRef, so LoadGraph receives the chosen path and later passes it to
			' HanEi.
			FileName = .Exec("idt", Extentions, TypeName_Renamed, PrmSelDefault.MyDocu)
			.Dispose()
		End With

		' An empty name means the user cancelled the dialog.
		If FileName = "" Then
			' Canceled at dialog box.
			Exit Function
		End If

		' Runs before any buffer is touched, so a rejected file leaves all four data sets as they
		' were.
		If CheckFreqCondition(FileName) = False Then
			Exit Function
		End If

		' All four Fce fields are cleared before the load, including when the extension is later
		' rejected.
		RD.Fce = 0
		RefRD.Fce = 0

		FileRD.Fce = 0

		FileRefRD.Fce = 0 ' @@@

		' Compares only the last four characters, lowercased, so "Run.FCD5" gives "fcd5" and is
		' accepted.
		Select Case LCase(VB.Right(FileName, 4))
		Case "fcc5", "fcp5", "fcd5"
			Dim FrmFrq As New FrmFrqLod
			' The returned string is searched for keywords such as "param", "cond", "result",
			' "reference" and "toref". InStr gives a position, and any nonzero position counts as
			' found.
			LoadItem = FrmFrq.Exec(FileName, rm.GetString("FrmFFT_FrmFFT_ReadData_Read").ToString)
			FrmFrq.Dispose()

			If InStr(LoadItem, "cancel") Then Exit Function
			If LoadItem = "" Then Exit Function

			Panaterm.UpdStatFix(rm.GetString("FrmFFT_FrmFFT_ReadBuf").ToString)

			' Seeds FileRD from the live data before FIL_LoadFreq runs. After a successful load,
			' FileRD is the source copied back into RD or RefRD.
			FileRD = RD
			FileRD.Initialize()
			Dim k As Integer

			' Copies indices 0 to 4106, which is 4107 elements per buffer, and calls
			' GLB_SelretiaDoEvents after each element.
			For k = 0 To 4106
				FileRD.RBuf(k) = RD.RBuf(k)
				FileRD.IBuf(k) = RD.IBuf(k)
				FileRD.OBuf(k) = RD.OBuf(k)
				GLB_SelretiaDoEvents()
			Next k

			'ACC Frq AsuGuchi
			FileRefRD = RefRD
			FileRefRD.Initialize() ' @@@
			For k = 0 To 4106
				' Each reference buffer is tested for Nothing because RefRD may have none. The RD
				' buffers above are copied without this test.
				If RefRD.RBuf IsNot Nothing Then
					FileRefRD.RBuf(k) = RefRD.RBuf(k)
				End If
				If RefRD.IBuf IsNot Nothing Then
					FileRefRD.IBuf(k) = RefRD.IBuf(k)
				End If
				If RefRD.OBuf IsNot Nothing Then
					FileRefRD.OBuf(k) = RefRD.OBuf(k)
				End If
				GLB_SelretiaDoEvents()
			Next k

			Panaterm.UpdStatFix(rm.GetString("FrmFFT_FrmFFT_ReadData_Read").ToString)

			' These flags are in force only during the FIL_LoadFreq call and are all cleared
			' afterwards. For example, if LoadItem contains only "param" and "result", then
			' SkipFrqCnd, SkipFrqViw and SkipFrqRefDat become True.
			If InStr(LoadItem, "param") = 0 Then GLB_DEFFIL_SkipPrm = True
			If InStr(LoadItem, "cond") = 0 Then
				GLB_DEFFIL_SkipFrqCnd = True
				GLB_DEFFIL_SkipFrqViw = True
			End If
			If InStr(LoadItem, "result") = 0 Then GLB_DEFFIL_SkipFrqCmt = True
			If InStr(LoadItem, "result") = 0 Then GLB_DEFFIL_SkipFrqDat = True
			If InStr(LoadItem, "reference") = 0 Then GLB_DEFFIL_SkipFrqRefDat = True
			' "toref" sets the comment skip even when "result" was chosen.
			If InStr(LoadItem, "toref") <> 0 Then GLB_DEFFIL_SkipFrqCmt = True

			' Result is a Short, and any nonzero value is treated as success by the If tests
			' below.
			Result = FIL_LoadFreq(FileName)

			If Result Then
				If InStr(LoadItem, "param") <> 0 Then
					' If FrmPara is already loaded, it takes the new state directly. Otherwise the
					' state is recorded and PVT_ParaPopFlg is raised; HanEi clears that flag when
					' it shows the form.
					If UTY_IsLoad("FrmPara") Then
						FrmPara.SetModeAndStat(FileName)
					Else
						PMT_SetStat(EnumParaSource.PSfile, "", FileName)
						PVT_ParaPopFlg = True
					End If
				End If
				' With "toref", only the reference set is replaced and RD keeps its data.
				' Otherwise both RD and RefRD are rebuilt from the File copies.
				If InStr(LoadItem, "toref") <> 0 Then
					RefRD = FileRD
					RefRD.Initialize()
					For k = 0 To 4106
						RefRD.RBuf(k) = FileRD.RBuf(k)
						RefRD.IBuf(k) = FileRD.IBuf(k)
						RefRD.OBuf(k) = FileRD.OBuf(k)
						GLB_SelretiaDoEvents()
					Next k
				Else
					RD = FileRD
					RD.Initialize()
					For k = 0 To 4106
						RD.RBuf(k) = FileRD.RBuf(k)
						RD.IBuf(k) = FileRD.IBuf(k)
						RD.OBuf(k) = FileRD.OBuf(k)
						GLB_SelretiaDoEvents()
					Next k

					'ACC Frq AsuGuchi
					RefRD = FileRefRD
					RefRD.Initialize()
					For k = 0 To 4106
						RefRD.RBuf(k) = FileRefRD.RBuf(k)
						RefRD.IBuf(k) = FileRefRD.IBuf(k)
						RefRD.OBuf(k) = FileRefRD.OBuf(k)
						GLB_SelretiaDoEvents()
					Next k

				End If
			End If
			' The flags are cleared whether or not the load succeeded, so the next load starts
			' with no skips.
			GLB_DEFFIL_SkipPrm = False
			GLB_DEFFIL_SkipFrqCnd = False
			GLB_DEFFIL_SkipFrqViw = False
			GLB_DEFFIL_SkipFrqDat = False
			GLB_DEFFIL_SkipFrqRefDat = False
			GLB_DEFFIL_SkipFrqCmt = False

			If Result Then
				Panaterm.UpdStat(rm.GetString("FileReadingCompleted"))
			Else
				Panaterm.UpdStat(rm.GetString("uty_uty_UTY_UTY_ErrBox_error"))
			End If
		' Any other extension gets a message, and Result 0 makes the function return "cancel".
		Case Else
			Panaterm.UpdStat("")
			MsgBox(rm.GetString("WrongFile").ToString, , rm.GetString("ReadError").ToString)
			Result = 0
		End Select

		If Result Then
			YomiKomi = LoadItem
		End If

	End Function

	Private Function CheckFreqCondition(ByRef FName As String) As Boolean
		' While RadioMode3 is visible, every file passes without a check.
		If RadioMode3.Visible = True Then
			CheckFreqCondition = True
		Else
			CheckFreqCondition = False
			' These values are saved because the Finally block restores FileRD and FileRefRD on
			' every path, including success. Any change made by Fil_ConditionCheck is therefore
			' undone.
			Dim wFileRD As RcvDat = FileRD
			Dim wFileRefRD As RcvDat = FileRefRD
			Try
				' If the check fails, or throws (the exception is swallowed), the function returns
				' False.
				If Not Fil_ConditionCheck(FName) Then Exit Function ' @@@ Ret = FALSE

				' Reads the Mode values as they stand after Fil_ConditionCheck, before Finally
				' restores them. Mode 3 in either set rejects the file.
				If FileRD.Mode = 3 Or FileRefRD.Mode = 3 Then
					MsgBox(rm.GetString("ReadingFailed").ToString, , rm.GetString("ReadError"))
					Exit Function
				End If

				CheckFreqCondition = True
			Catch ex As Exception
				' do nothing
			Finally
				FileRD = wFileRD
				FileRefRD = wFileRefRD
			End Try
		End If
	End Function

	'Graph plot
	Private Sub HanEi(ByRef LoadItem As String, ByRef FileName As String)

		' Runs first, before the DataReady tests below read the reference state.
		ReflectDataReady()

		If InStr(LoadItem, "toref") <> 0 Then
			If RefRD.DataReady Then
				' Checked is cleared before the click handler is called, so the handler always
				' starts from the unchecked state.
				MnuDspRef.Checked = False
				MnuDspRef_Click(MnuDspRef, New System.EventArgs())
			End If
			DoRefFFT(False)
		Else
			' This tests for "condition", not "cond". Control positions are restored from FileFV
			' before DoFFT runs.
			If InStr(LoadItem, "condition") <> 0 Then
				LoadCtrl(FileFV)
				ConditionIsReady = True
			End If

			DoFFT(False)
			DoRefFFT(False)

			' Or combines the two InStr positions bitwise. For example, 0 Or 5 gives 5, which is
			' nonzero and so True.
			If (InStr(LoadItem, "reference") Or InStr(LoadItem, "toref")) Then
				If RefRD.DataReady Then
					MnuDspRef.Checked = False
					MnuDspRef_Click(MnuDspRef, New System.EventArgs())
				End If
			End If
		End If

		' Reference plots are recoloured to RGB(255,127,127) after every load.
		RefGGD.PlotCol = RGB(255, 127, 127)
		RefPGD.PlotCol = RGB(255, 127, 127)

		RefreshCondition(True)
		RefreshGraph()

		' The parameter tree is read and FrmPara is shown only if that form is not already loaded.
		' A CSV read failure shows the default file name in place of %FILE% and returns. Any
		' exception is swallowed.
		If InStr(LoadItem, "param") <> 0 Then
			GLB_RecvByAxis = False
			GLB_RecvByPage = False

			'UPGRADE_WARNING: Couldn't resolve default property of object CSV_GetTreeData(). Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			Try
				If UTY_IsLoad("FrmPara") = False Then
					If CSV_GetTreeData(LoadF.ParameterTree, 0) = False Then
						MsgBox(Replace(rm.GetString("FrmPara_FrmPara_Load_CsvFile").ToString, "%FILE%", GLB_GetDefFileName(DefFilePrm.ParameterTree, True)), , rm.GetString("ReadParameter").ToString)
						Exit Sub
					End If

					If com.ComResume Then
						' load
						PMT_SetStat(EnumParaSource.PSfile, "", FileName)
					Else
						' PcEdit
					End If
					FrmPara.Show()

					PVT_ParaPopFlg = False
				End If
			Catch ex As Exception
				' do nothing (関数実行からのコードのコピー)
			End Try
		End If
	End Sub

	Private Sub LoadGraph(ByRef Extentions As String, ByRef TypeName_Renamed As String)
		Dim LoadItem As String
		Dim LoadFileName As String = String.Empty

		' Stays disabled during the whole load. FrmFft_DragEnter also refuses drops while it is
		' disabled.
		FileLoad.Enabled = False

		LoadItem = YomiKomi(Extentions, TypeName_Renamed, LoadFileName)

		' HanEi runs only when the result does not contain "cancel".
		If InStr(LoadItem, "cancel") = 0 Then HanEi(LoadItem, LoadFileName)

		FileLoad.Enabled = True
	End Sub

	Public Sub MnuYomiKomiCnd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuYomiKomiCnd.Click
		LoadGraph("fcc", rm.GetString("FrmFFT_FrmFFT_MnuYomiKomiCnd_Click_Title").ToString)
	End Sub

	Public Sub MnuYomiKomiDat_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuYomiKomiDat.Click
		LoadGraph("fcd", rm.GetString("FrmFFT_FrmFFT_MnuYomiKomiDat_Click_Title").ToString)
	End Sub

	Public Sub MnuYomiKomiPrm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuYomiKomiPrm.Click
		LoadGraph("fcp", rm.GetString("FrmFFT_FrmFFT_MnuYomiKomiPrm_Click_Title").ToString)
	End Sub

	Private Sub BtnYomiKomi()
		' Passes the three extensions joined into one string, so the dialog offers all three file
		' types.
		LoadGraph("fcdfccfcp", rm.GetString("FrmFFT_FrmFFT_BtnYomiKomi_Title").ToString)
	End Sub

	Public Function Fil_LoadFile_FCS(ByRef FName As String) As Boolean
		Dim DoOk As Boolean

		' An empty name or any extension other than ".fcs5" returns False without a message.
		Fil_LoadFile_FCS = False

		If FName <> "" Then
			If LCase(VB.Right(FName, 5)) = ".fcs5" Then
				' Cleared before the load and tested after it. If the load sets it, the result is
				' treated as failure even when DoOk was True.
				com.ComResume = False
				DoOk = CsvFil.FIL_CSVLoadFrequencySetting(FName, PVT_Smoothing)
				If com.ComResume Then
					MsgBox(rm.GetString("CommunicationResumeError"))
					DoOk = False
				ElseIf DoOk = False Then
					MsgBox(rm.GetString("ReadingFailed").ToString, , rm.GetString("ReadError"))
				End If
				If DoOk Then
					Fil_LoadFile_FCS = True
				End If
			End If
		End If
	End Function

	Private Sub FrmFft_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
		' Refuses drops while a load or save is running.
		If FileLoad.Enabled = False Then
			e.Effect = System.Windows.Forms.DragDropEffects.None
			Exit Sub
		End If

		' Accepts exactly one dropped file. Under Option Strict Off, Length is resolved at run
		' time on the returned object.
		If e.Data.GetDataPresent(System.Windows.Forms.DataFormats.FileDrop) AndAlso e.Data.GetData(System.Windows.Forms.DataFormats.FileDrop).Length = 1 Then
			e.Effect = System.Windows.Forms.DragDropEffects.All
		Else
			e.Effect = System.Windows.Forms.DragDropEffects.None
		End If

	End Sub

    Private Sub FrmFft_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Me.Activate()
        Dim LoadItem As String
        Dim LoadFileName As String = String.Empty
        Dim Files As String()
        LoadItem = Nothing
        ' DragEnter allowed only one file, so Files(0) is the dropped file.
        Files = e.Data.GetData(DataFormats.FileDrop, False)
        LoadFileName = Files(0)
        Dim Result As Boolean

        ' Fce is cleared here before the extension and condition checks. YomiKomi clears it only
        ' after CheckFreqCondition passes.
        RD.Fce = 0
        FileRD.Fce = 0
        RefRD.Fce = 0
        FileRefRD.Fce = 0

        Select Case LCase(VB.Right(LoadFileName, 4))
        Case "fcc5", "fcp5", "fcd5"

            ' Drops get an extra Fil_SerieseCheck before the same CheckFreqCondition that YomiKomi
            ' uses.
            If DefFil.Fil_SerieseCheck(LoadFileName) = False Then Exit Sub

            If CheckFreqCondition(LoadFileName) = False Then
                Exit Sub
            End If

            Dim FrmFrq As New FrmFrqLod
            LoadItem = FrmFrq.Exec(LoadFileName, rm.GetString("FrmFFT_FrmFFT_ReadData_Read").ToString)
            FrmFrq.Dispose()

            If InStr(LoadItem, "cancel") Then Exit Sub
            If LoadItem = "" Then Exit Sub

            Panaterm.UpdStatFix(rm.GetString("FrmFFT_FrmFFT_ReadBuf").ToString)

            FileRD = RD
            FileRD.Initialize()
            Dim k As Integer

            For k = 0 To 4106
                FileRD.RBuf(k) = RD.RBuf(k)
                FileRD.IBuf(k) = RD.IBuf(k)
                FileRD.OBuf(k) = RD.OBuf(k)
                GLB_SelretiaDoEvents()
            Next k

            'ACC Frq AsuGuchi
            FileRefRD = RefRD
            FileRefRD.Initialize() ' @@@
            For k = 0 To 4106
                If RefRD.RBuf IsNot Nothing Then
                    FileRefRD.RBuf(k) = RefRD.RBuf(k)
                End If
                If RefRD.IBuf IsNot Nothing Then
                    FileRefRD.IBuf(k) = RefRD.IBuf(k)
                End If
                If RefRD.OBuf IsNot Nothing Then
                    FileRefRD.OBuf(k) = RefRD.OBuf(k)
                End If
                GLB_SelretiaDoEvents()
            Next k

            Panaterm.UpdStatFix(rm.GetString("FrmFFT_FrmFFT_ReadData_Read").ToString)

            ' Same flag rules as in YomiKomi: each flag stays set only for the DefFil.FIL_LoadFreq
            ' call.
            If InStr(LoadItem, "param") = 0 Then GLB_DEFFIL_SkipPrm = True
            If InStr(LoadItem, "cond") = 0 Then
                GLB_DEFFIL_SkipFrqCnd = True
                GLB_DEFFIL_SkipFrqViw = True
            End If
            If InStr(LoadItem, "result") = 0 Then GLB_DEFFIL_SkipFrqCmt = True
            If InStr(LoadItem, "result") = 0 Then GLB_DEFFIL_SkipFrqDat = True
            If InStr(LoadItem, "reference") = 0 Then GLB_DEFFIL_SkipFrqRefDat = True
            If InStr(LoadItem, "toref") <> 0 Then GLB_DEFFIL_SkipFrqCmt = True

            Result = DefFil.FIL_LoadFreq(LoadFileName)

            If Result Then
                If InStr(LoadItem, "param") <> 0 Then
                    If UTY_IsLoad("FrmPara") Then
                        FrmPara.SetModeAndStat(LoadFileName)
                    Else
                        PMT_SetStat(EnumParaSource.PSfile, "", LoadFileName)
                        PVT_ParaPopFlg = True
                    End If
                End If
                If InStr(LoadItem, "toref") <> 0 Then
                    RefRD = FileRD
                    RefRD.Initialize()
                    For k = 0 To 4106
                        RefRD.RBuf(k) = FileRD.RBuf(k)
                        RefRD.IBuf(k) = FileRD.IBuf(k)
                        RefRD.OBuf(k) = FileRD.OBuf(k)
                        GLB_SelretiaDoEvents()
                    Next k
                Else
                    RD = FileRD
                    RD.Initialize()
                    For k = 0 To 4106
                        RD.RBuf(k) = FileRD.RBuf(k)
                        RD.IBuf(k) = FileRD.IBuf(k)
                        RD.OBuf(k) = FileRD.OBuf(k)
                        GLB_SelretiaDoEvents()
                    Next k

                    'ACC Frq AsuGuchi
                    RefRD = FileRefRD
                    RefRD.Initialize()
                    For k = 0 To 4106
                        RefRD.RBuf(k) = FileRefRD.RBuf(k)
                        RefRD.IBuf(k) = FileRefRD.IBuf(k)
                        RefRD.OBuf(k) = FileRefRD.OBuf(k)
                        GLB_SelretiaDoEvents()
                    Next k

                End If
            End If
            GLB_DEFFIL_SkipPrm = False
            GLB_DEFFIL_SkipFrqCnd = False
            GLB_DEFFIL_SkipFrqViw = False
            GLB_DEFFIL_SkipFrqDat = False
            GLB_DEFFIL_SkipFrqRefDat = False
            GLB_DEFFIL_SkipFrqCmt = False
            If Result Then
                Panaterm.UpdStat(rm.GetString("FileReadingCompleted"))
            Else
                Panaterm.UpdStat(rm.GetString("uty_uty_UTY_UTY_ErrBox_error"))
            End If
        Case Else
            Panaterm.UpdStat("")
            MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different").ToString, , rm.GetString("ReadError").ToString)
            ' Result is a Boolean here, so 0 becomes False and HanEi is skipped.
            Result = 0
        End Select
        ' The drop path calls HanEi itself, with the keywords and the file name.
        If Result Then HanEi(LoadItem, LoadFileName)
    End Sub

    Private Sub SaveCtrl(ByRef FV_Renamed As TypeFrqView)
        With FV_Renamed
            ' The vertical bars are stored negated, and LoadCtrl negates them back. For example,
            ' VScr(0).Value 30 is stored as FrqPos -30 and restored as 30.
            .FrqPos = 0 - VScr(0).Value
            .FrqMag = 0 - VScr(1).Value
            .PsePos = 0 - VScr(2).Value
            .PseMag = 0 - VScr(3).Value

            .TimPos = HScr(0).Value
            .TimMag = HScr(1).Value

            .Smoothing = CmbWindow.Value

            .CurSw = ChkCsr.CheckState
            .CurPos = HScrCsr.Value
            .CovSw = ChkCov.CheckState
        End With
    End Sub

    Private Sub LoadCtrl(ByRef FV_Renamed As TypeFrqView)
        ' Each stored value goes through fRound together with that bar's Minimum and Maximum
        ' before it is assigned.
        VScr(0).Value = fRound(-FV_Renamed.FrqPos, VScr(0).Minimum, VScr(0).Maximum)
        VScr(1).Value = fRound(-FV_Renamed.FrqMag, VScr(1).Minimum, VScr(1).Maximum)
        VScr(2).Value = fRound(-FV_Renamed.PsePos, VScr(2).Minimum, VScr(2).Maximum)
        VScr(3).Value = fRound(-FV_Renamed.PseMag, VScr(3).Minimum, VScr(3).Maximum)

        HScr(0).Value = fRound(FV_Renamed.TimPos, HScr(0).Minimum, HScr(0).Maximum)
        HScr(1).Value = fRound(FV_Renamed.TimMag, HScr(1).Minimum, HScr(1).Maximum)

        ' CDec converts the stored smoothing value to Decimal for the CmbWindow control.
        CmbWindow.Value = CDec(FV_Renamed.Smoothing)

        HScrCsr.Value = fRound(FV_Renamed.CurPos, HScrCsr.Minimum, HScrCsr.Maximum)
        ChkCsr.CheckState = FV_Renamed.CurSw
        ChkCov.CheckState = FV_Renamed.CovSw
    End Sub

    Private Sub MnuHoZon_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuHoZon.DropDownOpening
        ' Saving data is offered only while RD.Mode is 0.
        If RD.Mode = 0 Then
            MnuHoZonDat.Enabled = True
        Else
            MnuHoZonDat.Enabled = False
        End If
    End Sub

    Public Sub MnuHoZonDat_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuHoZonDat.Click
        ' The Finally block re-enables FileLoad on every exit, including the early returns.
        FileLoad.Enabled = False

        Try
            Dim FileName As String

            ' フレンドリ情報のコメントの入力
            With New FrmRem
                .Exec(2S, rm.GetString("FrmFFT_FrmFFT_MnuHenSyuComment_Click_Comment").ToString, rm.GetString("FrmFFT_FrmFFT_MnuHenSyuComment_Click_save").ToString)
                .Dispose()
            End With

            ' Result = OK かどうかをテストする
            If Not GLB_OK Then
                Exit Sub
            End If

            'UPGRADE_WARNING: Couldn't resolve default property of object FIL_SelectFile(). Cliquez ici pour plus d'informations : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            FileName = Fil.FIL_SelectFile("idt", "write", F_FILTER_FCD)

            If FileName = "" Then
                Exit Sub
            End If

            ' A name without the "fcd" extension stops the save.
            If GLB_CheckExtension(FileName, "fcd", False) = False Then
                Exit Sub
            End If

            ' Copies the live buffers into the File copies and then the scroll positions into
            ' FileFV, before DefFil.FIL_SaveFreq writes them.
            FileRD = RD
            FileRD.Initialize()

            Dim i As Integer

            For i = 0 To 4106
                FileRD.RBuf(i) = RD.RBuf(i)
                FileRD.IBuf(i) = RD.IBuf(i)
                FileRD.OBuf(i) = RD.OBuf(i)
            Next i

            FileRefRD = RefRD
            FileRefRD.Initialize()

            For i = 0 To 4106
                If RefRD.RBuf IsNot Nothing Then
                    FileRefRD.RBuf(i) = RefRD.RBuf(i)
                End If
                If RefRD.IBuf IsNot Nothing Then
                    FileRefRD.IBuf(i) = RefRD.IBuf(i)
                End If
                If RefRD.OBuf IsNot Nothing Then
                    FileRefRD.OBuf(i) = RefRD.OBuf(i)
                End If
            Next i

            SaveCtrl(FileFV)
            ' A True result from FIL_SaveYame stops the save here.
            If FIL_SaveYame(FileName) Then
                Exit Sub
            End If

            ' When the resource encoding is not UTF-16, the UI culture is set to en-US for the
            ' write and the last argument is True. The UTF-16 branch keeps the culture and passes
            ' False.
            If (rm.GetString("EncordName").ToString <> "UTF-16") Then
                Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-US", False)

                If DefFil.FIL_SaveFreq(FileName, True, True, True, False, "Frequency characteristics", True) = False Then
                    ' The culture is restored before the message box, so the message appears in
                    ' the user's culture. The line after the If restores it again in both
                    ' outcomes.
                    Thread.CurrentThread.CurrentUICulture = culture
                    MsgBox(rm.GetString("NotSaved").ToString, , rm.GetString("FrmFFT_FrmFFT_WriteData_save").ToString)
                End If

                Thread.CurrentThread.CurrentUICulture = culture
            Else
                If DefFil.FIL_SaveFreq(FileName, True, True, True, False, "Frequency characteristics", False) = False Then
                    Thread.CurrentThread.CurrentUICulture = culture
                    MsgBox(rm.GetString("NotSaved").ToString, , rm.GetString("FrmFFT_FrmFFT_WriteData_save").ToString)
                End If
            End If

        Finally
            FileLoad.Enabled = True
        End Try

    End Sub

End Class
End Namespace
