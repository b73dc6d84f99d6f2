Option Strict Off
Option Explicit On
Namespace Project1
''' <summary>
''' FrmType is a modal picker for the device series definition. When a selection succeeds, it loads
''' the series definition files and master data into globals and queries the connected device; when
''' a selection fails, it restores the previously active series held in GLB_oSeriesMei.
''' </summary>
Friend Class FrmType
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When True, the list shows only GLB_DefTypeName entries whose own ExtFlg is set.
    ''' DispDefTypeNameList resets this field to False if that filtered list comes out empty.
    ''' </summary>
    Private ExtFlg As Boolean
    ''' <summary>
    ''' Shows the form modally and returns True only when it closed with DialogResult.OK, which only
    ''' CmdOk_Click sets. The form is disposed after the dialog returns, whatever the result.
    ''' </summary>
    Function Exec(Optional ByRef extf As Boolean = False) As Boolean
        Dim flg As Boolean = False
        ExtFlg = extf
        Me.Enabled = True

        Me.ShowDialog()
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            flg = True
        End If
        Me.Dispose()
        Return flg
    End Function

    ''' <summary>
    ''' Rolling buffer of the last seven characters typed while the OK or Cancel button has focus.
    ''' </summary>
    Dim dp As String
    Private Sub CmdOK_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CmdOK.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Right(...,7) keeps the buffer at most seven characters long. For example, after eight
        ' keystrokes only the last seven are compared below.
        dp = Microsoft.VisualBasic.Right(dp & Chr(KeyAscii), 7)
        ' A match with one of the three fixed sequences sets GLB_UserLevel to 2, 3 or 1 and clears
        ' the buffer, so the next sequence must be typed in full.
        Select Case dp
            Case "3470448"
                GLB_UserLevel = 2
                MsgBox(rm.GetString("ModeInternal").ToString, , rm.GetString("ModeSetting").ToString)
                dp = ""
            Case "0598292"
                GLB_UserLevel = 3
                MsgBox(rm.GetString("ModeSE").ToString, , rm.GetString("ModeSetting").ToString)
                dp = ""

            Case "0000000"
                GLB_UserLevel = 1
                MsgBox(rm.GetString("ModeNormal").ToString, , rm.GetString("ModeSetting").ToString)
                dp = ""
        End Select
        ' The character is written back unchanged. Handled is set only when the key was the NUL
        ' character.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub CmdCancel_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CmdCancel.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Forwards the key to the OK handler with fresh event args, so both buttons feed the same
        ' buffer. Whatever that handler sets on the forwarded args is discarded.
        CmdOK_KeyPress(CmdOK, New System.Windows.Forms.KeyPressEventArgs(Chr(KeyAscii)))
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub FrmType_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' DspSeries is True only between Load and FormClosed of this dialog.
        DspSeries = False
    End Sub

    Private Sub FrmType_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'AutoScroll
        If AutoScrolEnable(Name, Me.GetType) Then
            AutoScroll = True
        End If

        Icon = rm.GetObject("IcoPANATERM")

        Font = AppFonts.MiddleFont(False)

        ' The search is skipped when ExtFlg is set, because GetTypeDef has already run SKS_Search
        ' and marked entries' ExtFlg before calling Exec(True).
        DspSeries = True
        If Not ExtFlg Then
            Void = SKS_Search()
        End If
        List1.Items.Clear()
        Call DispDefTypeNameList()

    End Sub

    ''' <summary>
    ''' The form is disabled while the choice is applied. Finally re-enables it unless flg was
    ''' cleared because the form is closing with OK.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOK.Click
        Dim flg As Boolean
        Dim isOk As Boolean

        flg = True
        isOk = False
        Try
            Me.Enabled = False
            If List1.SelectedIndex = -1 Then
                MsgBox(rm.GetString("FrmType_FrmType_CmdOk_Click_CsvPleaseSelect").ToString, , rm.GetString("FrmType_FrmType_CmdOk_Click_CsvSelect").ToString)
                Exit Sub
            End If

            ' List items are bound typedata values, so the late-bound key is the index into
            ' GLB_DefTypeName.
            GLB_SeriesMei = GLB_DefTypeName(List1.SelectedItem.key).Series
            GLB_ChkActiveAtCom = True

            ' Mode 2 adds a model-selection dialog. Cancelling it leaves isOk False, which takes
            ' the revert path below.
            If GLB_SelectSeriesAndModel = 2 Then
                FrmModel.TypeName_Renamed = GLB_DefTypeName(List1.SelectedItem.key).Series
                isOk = FrmModel.Exec
            Else
                isOk = True
            End If

            If isOk Then
                ' Passes True only when the chosen series differs from the previously active one,
                ' so the definition files are reloaded only on a change.
                isOk = ReadSeriesDefine(GLB_oSeriesMei <> GLB_SeriesMei)
            End If

            Panaterm.UpdCaption()

            ' With no communication in use, master data comes from CSV. On failure, Exit Sub still
            ' runs Finally, so the form stays open and enabled for another choice.
            If GLB_CommType = EnumCommType.notuse Then
                If isOk AndAlso Not CSV_GetMasterData(False, True, 0, True, False) Then

                    MsgBox(rm.GetString("FrmType_FrmType_CmdOk_Click_CsvNotSelect").ToString & vbCrLf & Replace(rm.GetString("FrmType_FrmType_CmdOk_Click_File").ToString, "%FILE%", GLB_SeriesMei), , rm.GetString("FrmType_FrmType_CmdOk_Click_CsvSelect").ToString)
                    Exit Sub
                End If
            End If

            If isOk Then
                isOk = SetVersion()
                Call CheckExtCmdSupported()
            End If

            If isOk Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                flg = False
                Me.Close()
            ElseIf GLB_oSeriesMei <> "" Then
                If GLB_oSeriesMei <> GLB_SeriesMei Then
                    GLB_SeriesMei = GLB_oSeriesMei
                    Call ReadSeriesDefine(True)
                End If
            End If
        Catch ex As Exception
        Finally
            If flg Then : Me.Enabled = True : End If
        End Try
    End Sub
    ''' <summary>
    ''' Derives the series from the model name and decides whether the picker must be shown. fCansel
    ''' ends True on every path that does not reach Me.Close.
    ''' </summary>
    Public Sub GetTypeDef(ByRef Kishumei As String, ByRef fCansel As Boolean)

        Dim flg As Boolean = False
        Dim SeriesKey As Boolean

        fCansel = False

        GLB_SeriesMei = GetSeriesName(Kishumei)
        GLB_ChkActiveAtCom = True


        ' When resuming, the previous series wins. When automatic setting is off, the name is
        ' cleared, which forces the unfiltered picker.
        If ComResume Then
            GLB_SeriesMei = GLB_oSeriesMei
        ElseIf GLB_SeriesAutoSet = False Then
            GLB_SeriesMei = ""
        End If

        Call GetFrameTypeCheck(Kishumei)

        ' With no series known, the full list is shown (Exec(False) lets Load run SKS_Search).
        If GLB_SeriesMei = "" Then
            SeriesKey = False
            flg = Exec(SeriesKey)

        ElseIf Not System.IO.Directory.Exists(uty.UTY_AppDataFullPath("ini\def\" & GLB_SeriesMei)) Then

            ' The series has no definition folder under ini\def, so every entry whose series name
            ' contains it as a substring is marked and the filtered list is shown.
            Void = SKS_Search()

            Dim i As Integer
            For i = 0 To GLB_DefTypeCnt - 1
                If GLB_DefTypeName(i).Series.IndexOf(GLB_SeriesMei) >= 0 Then
                    GLB_DefTypeName(i).ExtFlg = True
                End If
            Next

            SeriesKey = True
            flg = Exec(SeriesKey)

        Else

            Void = SKS_Search()

            ' The counter starts at -1, so it ends at 0 for exactly one candidate. One exact match
            ' gives 0 and is used without the dialog; no candidate stays at -1 and shows the full
            ' list; two or more give a positive count and show the filtered list.
            Dim TargetCnt As Integer = -1
            Dim i As Integer
            For i = 0 To GLB_DefTypeCnt - 1
                If GLB_DefTypeName(i).SetAble Then
                    If GLB_DefTypeName(i).Series = GLB_SeriesMei Then
                        GLB_DefTypeName(i).ExtFlg = True
                        TargetCnt += 1
                    Else
                        ' Names formed by the series plus "-Ver" or a space count as candidates.
                        ' If such a name is itself a series in GLB_ComType, the mark and the count
                        ' are undone.
                        If GLB_DefTypeName(i).Series.IndexOf(GLB_SeriesMei & "-Ver") >= 0 OrElse _
                            GLB_DefTypeName(i).Series.IndexOf(GLB_SeriesMei & " ") >= 0 Then

                            Dim j As Integer
                            GLB_DefTypeName(i).ExtFlg = True
                            TargetCnt += 1
                            For j = 0 To GLB_ComSeriesCnt - 1
                                If GLB_ComType(j).name = GLB_DefTypeName(i).Series Then
                                    GLB_DefTypeName(i).ExtFlg = False
                                    TargetCnt -= 1
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            Next

            Select Case TargetCnt
                Case Is < 0
                    SeriesKey = False
                    flg = Exec(SeriesKey)

                Case Is > 0
                    SeriesKey = True
                    flg = Exec(SeriesKey)

                ' Exactly one candidate, so it is applied directly, mirroring CmdOk_Click.
                Case Else
                    If GLB_SelectSeriesAndModel = 2 Then
                        FrmModel.TypeName_Renamed = GLB_SeriesMei
                        flg = FrmModel.Exec
                    Else
                        flg = True
                    End If
                    If flg Then
                        flg = ReadSeriesDefine(GLB_oSeriesMei <> GLB_SeriesMei)
                    End If

            End Select

        End If

        ' This runs on every successful path, including after Exec, where CmdOk_Click has already
        ' run the same two steps.
        If flg Then
            flg = SetVersion()
            Call CheckExtCmdSupported()
        End If

        ' On success the form is closed and fCansel stays False. Otherwise the previous series is
        ' restored and fCansel is set True.
        If flg Then :
            Me.Close()
            Exit Sub
        ElseIf GLB_oSeriesMei <> "" Then
            If GLB_oSeriesMei <> GLB_SeriesMei Then
                GLB_SeriesMei = GLB_oSeriesMei : Call ReadSeriesDefine(True)
            End If
        End If
        fCansel = True
    End Sub
    ''' <summary>
    ''' Maps a model name to a series name. Text from the first underscore onward is dropped (for
    ''' example "ABC_01" is tested as "ABC"), and the name of the first GLB_ComType entry whose
    ''' pattern matches is returned. The result is "" if loading fails, the table is empty, nothing
    ''' matches, or an exception occurs.
    ''' </summary>
    Private Function GetSeriesName(ByRef kishumei As String) As String
        Dim sSeriesMei As String

        Try
            sSeriesMei = ""

            If Not FIL_LoadSeriesType("SeriesType") Then
                MsgBox(rm.GetString("FrmType_FrmType_CmdOk_Click_NotSelect").ToString & vbCrLf & Replace(rm.GetString("FrmType_FrmType_CmdOk_Click_CsvFile").ToString, "%FILE%", "SeriesType.DEF5"), _
                    , rm.GetString("FrmType_FrmType_CmdOk_Click_Select").ToString)
                Return sSeriesMei
            End If

            If GLB_ComSeriesCnt = 0 Then Return sSeriesMei

            Dim bFil As String = kishumei
            Dim pos As Integer = kishumei.IndexOf("_")
            If pos >= 0 Then
                bFil = kishumei.Substring(0, pos)
            End If


            Dim i As Short
            For i = 0 To GLB_ComSeriesCnt - 1

                ' The pattern is anchored at both ends, so it must match the whole prefix.
                If System.Text.RegularExpressions.Regex.IsMatch(bFil, "^" & GLB_ComType(i).regexp & "$") Then
                    sSeriesMei = GLB_ComType(i).name
                    Exit For

                End If
            Next i

        Catch ex As Exception
            sSeriesMei = ""
        End Try

        Return sSeriesMei

    End Function

    ''' <summary>
    ''' Same prefix rule as GetSeriesName, but the pattern is anchored only at the start, so a frame
    ''' pattern may match the beginning of the prefix. GLB_LoadFrameType is True only when the file
    ''' loaded and no exception followed.
    ''' </summary>
    Private Sub GetFrameTypeCheck(ByRef kishumei As String)


        Try
            GLB_LoadFrameType = False
            If Not FIL_LoadFrameType("FrameType") Then
                Exit Sub
            End If

            GLB_LoadFrameType = True
            Dim bFil As String = kishumei
            Dim pos As Integer = kishumei.IndexOf("_")
            If pos >= 0 Then
                bFil = kishumei.Substring(0, pos)

            End If

            ' Previous match results are cleared first, so a model with no match leaves both in
            ' their initialized state.
            GLB_MatchFrame.Initialize()
            GLB_MatchFrameType.Initialize()

            Dim i As Short
            For i = 0 To GLB_FrameTypeCnt - 1
                If System.Text.RegularExpressions.Regex.IsMatch(bFil, "^" & GLB_FrameType(i).regexp) Then
                    GLB_MatchFrame = GLB_FrameType(i)
                    GLB_MatchFrameType.SetAll()
                    Exit For
                End If
            Next
        Catch ex As Exception
            GLB_LoadFrameType = False
        End Try

    End Sub

    ''' <summary>
    ''' Restores the previous series name. DialogResult is not set to OK here, so Exec returns
    ''' False.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click

        Try
            Me.Enabled = False

            GLB_SeriesMei = GLB_oSeriesMei
        Catch ex As Exception
        End Try

        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True only when master data loads. On a series change it first reloads the name
    ''' series, alarm data and waveform items, showing a message and returning False at the first
    ''' failure. Failed device parameter reads do not change the result.
    ''' </summary>
    Private Function ReadSeriesDefine(ByRef ChangeSeries As Boolean) As Boolean
        ReadSeriesDefine = False

        GLB_StartTime = Date.MinValue

        If ChangeSeries Then

            ' On a series change, the model and the per-driver function visibility are reset to
            ' the INI defaults before the new files load.
            GLB_Model = 25
            GLB_FncVisible232Driver = GLB_FncVisibleINI
            GLB_FncVisible485Driver = GLB_FncVisibleINI
            GLB_FncVisibleNoDriver = GLB_FncVisibleINI
            GLB_FncVisibleUsbDriver = GLB_FncVisibleINI

            If Not FIL_LoadNameSeries(GLB_SeriesMei) Then
                MsgBox(rm.GetString("FrmType_FrmType_CmdOk_Click_NotSelect").ToString & vbCrLf & Replace(rm.GetString("FrmType_FrmType_CmdOk_Click_CsvFile").ToString, "%FILE%", GLB_SeriesMei & ".DEF5") _
                 , , rm.GetString("FrmType_FrmType_CmdOk_Click_Select").ToString)
                Exit Function
            End If

            If Not CSVFILEErrorDataLoaded Then
                MsgBox(rm.GetString("FrmType_FrmType_CmdOk_Click_NotSelect").ToString & vbCrLf & Replace(rm.GetString("FrmType_FrmType_CmdOk_Click_CsvFile").ToString, "%FILE%", GLB_GetDefFileName(DefFilePrm.AlarmMessage, True)), _
                    , rm.GetString("FrmType_FrmType_CmdOk_Click_Select").ToString)
                Exit Function
            End If

            If Not FIL_LoadGrpMsrItm(GLB_GetDefFilePath(DefFilePrm.WaveFormGraphic, True)) Then
                MsgBox(rm.GetString("FrmType_FrmType_CmdOk_Click_NotSelect").ToString & vbCrLf & Replace(rm.GetString("FrmType_FrmType_CmdOk_Click_CsvFile").ToString, "%FILE%", GLB_GetDefFileName(DefFilePrm.WaveFormGraphic, True)), _
                    , rm.GetString("FrmType_FrmType_CmdOk_Click_Select").ToString)
                Exit Function
            End If

            ' Other windows are closed only after all three definition loads succeed.
            Panaterm.AllCloseForType()

        End If

        If Not CSV_GetMasterData(True, False, 0, True, False) Then

            MsgBox(rm.GetString("FrmType_FrmType_CmdOk_Click_CsvNotSelect").ToString & vbCrLf & Replace(rm.GetString("FrmType_FrmType_CmdOk_Click_File").ToString, "%FILE%", GLB_SeriesMei), , rm.GetString("FrmType_FrmType_CmdOk_Click_CsvSelect").ToString)
        Else
            ' Parameters are read from the device in ranges 0–15, then 16–31, each step only if
            ' the previous succeeded. Range 32–76 is read as system parameters when GLB_UserLevel
            ' is above 1, otherwise as user parameters.
            If (com.GLB_Port <> 0) And GLB_CommType <> EnumCommType.usewifi Then
                If MSDA_RecvUserParaSeries(0, 15) Then
                    If MSDA_RecvSystemParaSeries(16, 31) Then
                        If GLB_UserLevel > 1 Then
                            Call MSDA_RecvSystemParaSeries(32, 76)
                        Else
                            Call MSDA_RecvUserParaSeries(32, 76)
                        End If
                    End If
                End If
            End If

            ' Runs only after a series change.
            If ChangeSeries Then : LoadF.Initialize() : End If

            ReadSeriesDefine = True
        End If

    End Function
    ''' <summary>
    ''' GLB_ExtCmdSupported ends True only when PTM is set, the status query succeeds and it reports
    ''' Stat True.
    ''' </summary>
    Private Sub CheckExtCmdSupported()
        GLB_ExtCmdSupported = False
        Dim Stat As Boolean
        Dim Rev As Integer
        If PTM Then
            If MSDA_ExtStatus(0, 1, Stat, Rev) Then
                GLB_ExtCmdSupported = Stat
            End If
        End If
    End Sub
    ''' <summary>
    ''' Takes the same path as pressing Cancel. The handler does not use its event args, so Nothing
    ''' is passed.
    ''' </summary>
    Public Sub ConnectEnd()
        CmdCancel_Click(CmdCancel, Nothing)
    End Sub
    ''' <summary>
    ''' Immutable pair bound to List1: Key is the index into GLB_DefTypeName, and Value is the
    ''' series text shown.
    ''' </summary>
    Private Structure typedata
        Dim _key As Integer
        Dim _value As String
        Public Sub New(ByVal index As Integer, str As String)
            _key = index
            _value = str
        End Sub
        Public ReadOnly Property Key As Integer
            Get
                Return _key
            End Get
        End Property
        Public ReadOnly Property Value As String
            Get
                Return _value
            End Get
        End Property
    End Structure
    Dim DefTypeNameList As List(Of typedata)
    ''' <summary>
    ''' Builds the list in at most two passes. The first honours the ExtFlg filter; if it finds
    ''' nothing, ExtFlg is cleared and the second pass lists every settable entry. For example, a
    ''' restricted call with no marked entries shows the unfiltered list, and later refreshes stay
    ''' unfiltered.
    ''' </summary>
    Private Sub DispDefTypeNameList()
        Dim ind As Integer
        DefTypeNameList = New List(Of typedata)
        For i As Integer = 0 To 1
            For ind = 0 To GLB_DefTypeCnt - 1
                If (Not ExtFlg) OrElse GLB_DefTypeName(ind).ExtFlg Then
                    If GLB_DefTypeName(ind).SetAble Then
                        ' With Wi-Fi communication, only entries whose series text contains the
                        ' fixed name are offered.
                        If GLB_CommType = EnumCommType.usewifi Then
                            If uty.UTY_AstToNul(GLB_DefTypeName(ind).Series).Contains("MINAS-A6") Then
                                DefTypeNameList.Add(New typedata(ind, uty.UTY_AstToNul(GLB_DefTypeName(ind).Series)))
                            End If
                        Else
                            DefTypeNameList.Add(New typedata(ind, uty.UTY_AstToNul(GLB_DefTypeName(ind).Series)))
                        End If
                    End If
                End If
            Next
            If DefTypeNameList.Count > 0 Then Exit For
            ExtFlg = False
        Next

        If DefTypeNameList.Count > 0 Then
            List1.DisplayMember = "Value"
            List1.ValueMember = "Key"
            ' A new list is bound on each call, replacing the previous contents, and the first
            ' item is preselected so OK has a selection.
            List1.DataSource = DefTypeNameList
            List1.SelectedIndex = 0
        Else
            ' With no entries at all, OK is disabled and only Cancel can close the form.
            CmdOK.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' After the series dialog closes, the list is rebuilt so it reflects any change to the
    ''' definition table. Exceptions are ignored.
    ''' </summary>
    Private Sub BtnSeries_Click(sender As Object, e As EventArgs) Handles BtnSeries.Click
        Try
            Dim seriesForm As New FrmSeries
            FrmSeries.ShowDialog()
            FrmSeries.Dispose()
            Call DispDefTypeNameList()
        Catch ex As Exception
        End Try


    End Sub
End Class
End Namespace
