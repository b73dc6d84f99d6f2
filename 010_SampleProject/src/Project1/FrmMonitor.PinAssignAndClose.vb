' This code refreshes the monitor form's pin-assignment display data from user parameters, decides
' whether the external scale amp monitor is shown, and saves state when the form closes.
' GetAmpData works on GLB_PinAssign_Press or GLB_PinAssign. For each qualifying entry it unpacks a
' three-byte word into Toruku, Speed and Position values, maps each byte through the DI or DO
' selection tables, looks up display names, and repacks the word. The close handler first raises
' fReq_ThreadEnd and stops every timer. It then copies the monitor selections into
' GLB_MonitorSelection and writes the assignment file while holding a named mutex.
Namespace Project1
Partial Friend Class FrmMonitor
    Inherits System.Windows.Forms.Form

    '''<summary>
    '''ピン割付の表示情報をユーザーパラメータから更新する
    '''</summary>
    Private Sub GetAmpData()
        Dim idx_Press As Integer
        Dim idx_Max As Integer
        Dim idx_Name As Integer

        Dim toruku_ParamAssortment As Integer
        Dim toruku_ParamNo As Integer
        Dim toruku_Value As Integer
        Dim toruku_Reg_Value As Integer
        Dim idx_Select As Integer

        Dim Position_Name As String
        Dim Speed_Name As String
        Dim Torque_Name As String
        Dim wCnt2 As Integer

        ' The press table is used only when signal-conversion entries exist and fPressEnable is
        ' False; in every other case the Else branch below runs the same steps on GLB_PinAssign
        ' instead.
        If GLB_SignalConvCount > 0 AndAlso fPressEnable = False Then    'Enable時に表示しない
            ' Both bounds are inclusive upper indexes, so an empty array gives -1 and the loop
            ' body never runs.
            idx_Max = GLB_PinAssign_Press.Length - 1
            idx_Name = GLB_PinNameSelection.Length - 1

            'DI,DO 表示情報更新
            For idx_Press = 0 To idx_Max
                'カレントポート切り替えの場合(※ユーザー割付２でのDI切り替え処理)
                If (GLB_PinAssign_Press(idx_Press).CommunicationKind = m_InpCode1 Or GLB_PinAssign_Press(idx_Press).CommunicationKind = m_ExpCode1) AndAlso GLB_PinAssign_Press(idx_Press).Irrever Then
                    'ユーザー割付がある場合
                    If GLB_PinAssign_Press(idx_Press).ParamAssortment <> -1 And GLB_PinAssign_Press(idx_Press).ParamNo <> -1 Then
                        ' User data is read only when both ParamAssortment and ParamNo are set
                        ' (neither is -1); otherwise the Value fields already held by the entry
                        ' are mapped and repacked unchanged.
                        toruku_ParamAssortment = GLB_PinAssign_Press(idx_Press).ParamAssortment
                        toruku_ParamNo = GLB_PinAssign_Press(idx_Press).ParamNo
                        ' The parameter holds three bytes: bits 16-23 for Toruku, 8-15 for Speed
                        ' and 0-7 for Position; for example &H030201 unpacks to Toruku 3, Speed 2,
                        ' Position 1, and anything above bit 23 is dropped by the masks.
                        toruku_Value = CInt(GLB_user_data(toruku_ParamAssortment, toruku_ParamNo))
                        GLB_PinAssign_Press(idx_Press).Toruku.Value = (toruku_Value >> 16) And &HFFS
                        GLB_PinAssign_Press(idx_Press).Speed.Value = (toruku_Value >> 8) And &HFFS
                        GLB_PinAssign_Press(idx_Press).Position.Value = toruku_Value And &HFFS
                    End If
                    '通常の入力信号状態変更
                    If GLB_PinAssign_Press(idx_Press).CommunicationKind = m_InpCode1 Then
                        ' Rows 0, 1 and 2 of GLB_PinDiSelection serve Position, Speed and Toruku;
                        ' the loop runs to GLB_PinDiSelectionPinCount inclusive and never exits
                        ' early, so when several entries match, the last one decides No, Point and
                        ' CommunicationSign, and when none match those fields keep their earlier
                        ' values.
                        For idx_Select = 0 To GLB_PinDiSelectionPinCount
                            toruku_Value = GLB_PinAssign_Press(idx_Press).Position.Value
                            If toruku_Value = GLB_PinDiSelection(0, idx_Select).ValueA Or toruku_Value = GLB_PinDiSelection(0, idx_Select).ValueB Then
                                GLB_PinAssign_Press(idx_Press).Position.No = GLB_PinDiSelection(0, idx_Select).CommandNo
                                ' Point is 0 for a zero value even when zero equals ValueA, 1 for
                                ' a ValueA match and 2 otherwise (a ValueB match); e.g. value 5
                                ' equal to an entry's ValueB gives Point 2 with that entry's
                                ' CommandNo.
                                If toruku_Value = 0 Then
                                    GLB_PinAssign_Press(idx_Press).Position.Point = 0
                                ElseIf toruku_Value = GLB_PinDiSelection(0, idx_Select).ValueA Then
                                    GLB_PinAssign_Press(idx_Press).Position.Point = 1
                                Else
                                    GLB_PinAssign_Press(idx_Press).Position.Point = 2
                                End If
                                GLB_PinAssign_Press(idx_Press).Position.CommunicationSign = GLB_PinDiSelection(0, idx_Select).CommunicationSign
                            End If
                            toruku_Value = GLB_PinAssign_Press(idx_Press).Speed.Value
                            If toruku_Value = GLB_PinDiSelection(1, idx_Select).ValueA Or toruku_Value = GLB_PinDiSelection(1, idx_Select).ValueB Then
                                GLB_PinAssign_Press(idx_Press).Speed.No = GLB_PinDiSelection(1, idx_Select).CommandNo
                                If toruku_Value = 0 Then
                                    GLB_PinAssign_Press(idx_Press).Speed.Point = 0
                                ElseIf toruku_Value = GLB_PinDiSelection(1, idx_Select).ValueA Then
                                    GLB_PinAssign_Press(idx_Press).Speed.Point = 1
                                Else
                                    GLB_PinAssign_Press(idx_Press).Speed.Point = 2
                                End If
                                GLB_PinAssign_Press(idx_Press).Speed.CommunicationSign = GLB_PinDiSelection(1, idx_Select).CommunicationSign
                            End If
                            toruku_Value = GLB_PinAssign_Press(idx_Press).Toruku.Value
                            If toruku_Value = GLB_PinDiSelection(2, idx_Select).ValueA Or toruku_Value = GLB_PinDiSelection(2, idx_Select).ValueB Then
                                GLB_PinAssign_Press(idx_Press).Toruku.No = GLB_PinDiSelection(2, idx_Select).CommandNo
                                If toruku_Value = 0 Then
                                    GLB_PinAssign_Press(idx_Press).Toruku.Point = 0
                                ElseIf toruku_Value = GLB_PinDiSelection(2, idx_Select).ValueA Then
                                    GLB_PinAssign_Press(idx_Press).Toruku.Point = 1
                                Else
                                    GLB_PinAssign_Press(idx_Press).Toruku.Point = 2
                                End If
                                GLB_PinAssign_Press(idx_Press).Toruku.CommunicationSign = GLB_PinDiSelection(2, idx_Select).CommunicationSign
                            End If
                        Next
                    Else
                        'DOの場合
                        For idx_Select = 0 To GLB_PinDoSelectionPinCount
                            ' DO entries carry a single Value per selection; Point becomes 0 for a
                            ' zero value and 1 for any other match, and as with DI the last
                            ' matching entry wins.
                            If GLB_PinAssign_Press(idx_Press).Position.Value = GLB_PinDoSelection(0, idx_Select).Value Then
                                GLB_PinAssign_Press(idx_Press).Position.No = GLB_PinDoSelection(0, idx_Select).CommandNo
                                ' IIf returns an Object, so the 0 or 1 is converted on assignment
                                ' to Point.
                                GLB_PinAssign_Press(idx_Press).Position.Point = IIf(GLB_PinAssign_Press(idx_Press).Position.Value = 0, 0, 1)
                                GLB_PinAssign_Press(idx_Press).Position.CommunicationSign = GLB_PinDoSelection(0, idx_Select).CommunicationSign
                            End If
                            If GLB_PinAssign_Press(idx_Press).Speed.Value = GLB_PinDoSelection(1, idx_Select).Value Then
                                GLB_PinAssign_Press(idx_Press).Speed.No = GLB_PinDoSelection(1, idx_Select).CommandNo
                                GLB_PinAssign_Press(idx_Press).Speed.Point = IIf(GLB_PinAssign_Press(idx_Press).Speed.Value = 0, 0, 1)
                                GLB_PinAssign_Press(idx_Press).Speed.CommunicationSign = GLB_PinDoSelection(1, idx_Select).CommunicationSign
                            End If
                            If GLB_PinAssign_Press(idx_Press).Toruku.Value = GLB_PinDoSelection(2, idx_Select).Value Then
                                GLB_PinAssign_Press(idx_Press).Toruku.No = GLB_PinDoSelection(2, idx_Select).CommandNo
                                GLB_PinAssign_Press(idx_Press).Toruku.Point = IIf(GLB_PinAssign_Press(idx_Press).Toruku.Value = 0, 0, 1)
                                GLB_PinAssign_Press(idx_Press).Toruku.CommunicationSign = GLB_PinDoSelection(2, idx_Select).CommunicationSign
                            End If
                        Next
                    End If
                    'RAM側情報更新 0.05修正
                    Position_Name = m_NotDefined
                    ' All three names start as m_NotDefined so a sign with no entry in
                    ' GLB_PinNameSelection still shows a defined text.
                    Speed_Name = m_NotDefined
                    Torque_Name = m_NotDefined
                    ' Every name entry is compared with no early exit, so the last entry whose
                    ' CommunicationSign matches supplies the name.
                    For wCnt2 = 0 To idx_Name
                        If GLB_PinNameSelection(wCnt2).CommunicationSign = GLB_PinAssign_Press(idx_Press).Position.CommunicationSign Then Position_Name = GLB_PinNameSelection(wCnt2).CommunicationName
                        If GLB_PinNameSelection(wCnt2).CommunicationSign = GLB_PinAssign_Press(idx_Press).Speed.CommunicationSign Then Speed_Name = GLB_PinNameSelection(wCnt2).CommunicationName
                        If GLB_PinNameSelection(wCnt2).CommunicationSign = GLB_PinAssign_Press(idx_Press).Toruku.CommunicationSign Then Torque_Name = GLB_PinNameSelection(wCnt2).CommunicationName
                    Next

                    'RAM側情報更新
                    GLB_PinAssign_Press(idx_Press).Position.CommunicationName = Position_Name
                    GLB_PinAssign_Press(idx_Press).Speed.CommunicationName = Speed_Name
                    GLB_PinAssign_Press(idx_Press).Toruku.CommunicationName = Torque_Name
                    ' Repacking mirrors the unpacking above: with Toruku 3, Speed 2, Position 1
                    ' the sum is &H030201 (197121); because each part is masked to one byte the
                    ' shifted parts cannot overlap, so the additions act like a bitwise Or.
                    toruku_Reg_Value = (GLB_PinAssign_Press(idx_Press).Toruku.Value And &HFFS) << 16
                    toruku_Reg_Value = toruku_Reg_Value + ((GLB_PinAssign_Press(idx_Press).Speed.Value And &HFFS) << 8)
                    toruku_Reg_Value = toruku_Reg_Value + (GLB_PinAssign_Press(idx_Press).Position.Value And &HFFS)
                    ' The repacked word is stored only in the entry's Value here; GLB_user_data is
                    ' not written back by this method.
                    GLB_PinAssign_Press(idx_Press).Value = toruku_Reg_Value
                    ' FullColse is given the same No, sign, name and value as Position, so it
                    ' always reflects the Position byte after this refresh.
                    GLB_PinAssign_Press(idx_Press).FullColse.No = GLB_PinAssign_Press(idx_Press).Position.No
                    GLB_PinAssign_Press(idx_Press).FullColse.CommunicationSign = GLB_PinAssign_Press(idx_Press).Position.CommunicationSign
                    GLB_PinAssign_Press(idx_Press).FullColse.CommunicationName = GLB_PinAssign_Press(idx_Press).Position.CommunicationName
                    GLB_PinAssign_Press(idx_Press).FullColse.Value = GLB_PinAssign_Press(idx_Press).Position.Value
                End If
            Next
        Else
            ' This branch repeats the press-table logic line for line on GLB_PinAssign; a change
            ' to the mapping in one branch has to be made in the other as well or the two tables
            ' will be decoded differently.
            idx_Max = GLB_PinAssign.Length - 1
            idx_Name = GLB_PinNameSelection.Length - 1

            'DI,DO 表示情報更新
            For idx_Press = 0 To idx_Max
                'カレントポート切り替えの場合(※ユーザー割付２でのDI切り替え処理)
                If (GLB_PinAssign(idx_Press).CommunicationKind = m_InpCode1 Or GLB_PinAssign(idx_Press).CommunicationKind = m_ExpCode1) AndAlso GLB_PinAssign(idx_Press).Irrever Then
                    'ユーザー割付がある場合
                    If GLB_PinAssign(idx_Press).ParamAssortment <> -1 And GLB_PinAssign(idx_Press).ParamNo <> -1 Then
                        toruku_ParamAssortment = GLB_PinAssign(idx_Press).ParamAssortment
                        toruku_ParamNo = GLB_PinAssign(idx_Press).ParamNo
                        ' Same byte layout as the press branch: Toruku in bits 16-23, Speed in
                        ' 8-15, Position in 0-7.
                        toruku_Value = CInt(GLB_user_data(toruku_ParamAssortment, toruku_ParamNo))
                        GLB_PinAssign(idx_Press).Toruku.Value = (toruku_Value >> 16) And &HFFS
                        GLB_PinAssign(idx_Press).Speed.Value = (toruku_Value >> 8) And &HFFS
                        GLB_PinAssign(idx_Press).Position.Value = toruku_Value And &HFFS
                    End If
                    '通常の入力信号状態変更
                    If GLB_PinAssign(idx_Press).CommunicationKind = m_InpCode1 Then
                        ' The DI mapping rules match those of the press branch: Point 0 for zero,
                        ' 1 for ValueA, 2 for ValueB, and the last matching entry wins.
                        For idx_Select = 0 To GLB_PinDiSelectionPinCount
                            toruku_Value = GLB_PinAssign(idx_Press).Position.Value
                            If toruku_Value = GLB_PinDiSelection(0, idx_Select).ValueA Or toruku_Value = GLB_PinDiSelection(0, idx_Select).ValueB Then
                                GLB_PinAssign(idx_Press).Position.No = GLB_PinDiSelection(0, idx_Select).CommandNo
                                If toruku_Value = 0 Then
                                    GLB_PinAssign(idx_Press).Position.Point = 0
                                ElseIf toruku_Value = GLB_PinDiSelection(0, idx_Select).ValueA Then
                                    GLB_PinAssign(idx_Press).Position.Point = 1
                                Else
                                    GLB_PinAssign(idx_Press).Position.Point = 2
                                End If
                                GLB_PinAssign(idx_Press).Position.CommunicationSign = GLB_PinDiSelection(0, idx_Select).CommunicationSign
                            End If
                            toruku_Value = GLB_PinAssign(idx_Press).Speed.Value
                            If toruku_Value = GLB_PinDiSelection(1, idx_Select).ValueA Or toruku_Value = GLB_PinDiSelection(1, idx_Select).ValueB Then
                                GLB_PinAssign(idx_Press).Speed.No = GLB_PinDiSelection(1, idx_Select).CommandNo
                                If toruku_Value = 0 Then
                                    GLB_PinAssign(idx_Press).Speed.Point = 0
                                ElseIf toruku_Value = GLB_PinDiSelection(1, idx_Select).ValueA Then
                                    GLB_PinAssign(idx_Press).Speed.Point = 1
                                Else
                                    GLB_PinAssign(idx_Press).Speed.Point = 2
                                End If
                                GLB_PinAssign(idx_Press).Speed.CommunicationSign = GLB_PinDiSelection(1, idx_Select).CommunicationSign
                            End If
                            toruku_Value = GLB_PinAssign(idx_Press).Toruku.Value
                            If toruku_Value = GLB_PinDiSelection(2, idx_Select).ValueA Or toruku_Value = GLB_PinDiSelection(2, idx_Select).ValueB Then
                                GLB_PinAssign(idx_Press).Toruku.No = GLB_PinDiSelection(2, idx_Select).CommandNo
                                If toruku_Value = 0 Then
                                    GLB_PinAssign(idx_Press).Toruku.Point = 0
                                ElseIf toruku_Value = GLB_PinDiSelection(2, idx_Select).ValueA Then
                                    GLB_PinAssign(idx_Press).Toruku.Point = 1
                                Else
                                    GLB_PinAssign(idx_Press).Toruku.Point = 2
                                End If
                                GLB_PinAssign(idx_Press).Toruku.CommunicationSign = GLB_PinDiSelection(2, idx_Select).CommunicationSign
                            End If
                        Next
                    Else
                        'DOの場合
                        For idx_Select = 0 To GLB_PinDoSelectionPinCount
                            ' The DO mapping also matches the press branch: one Value per entry,
                            ' Point 0 for zero and 1 otherwise.
                            If GLB_PinAssign(idx_Press).Position.Value = GLB_PinDoSelection(0, idx_Select).Value Then
                                GLB_PinAssign(idx_Press).Position.No = GLB_PinDoSelection(0, idx_Select).CommandNo
                                GLB_PinAssign(idx_Press).Position.Point = IIf(GLB_PinAssign(idx_Press).Position.Value = 0, 0, 1)
                                GLB_PinAssign(idx_Press).Position.CommunicationSign = GLB_PinDoSelection(0, idx_Select).CommunicationSign
                            End If
                            If GLB_PinAssign(idx_Press).Speed.Value = GLB_PinDoSelection(1, idx_Select).Value Then
                                GLB_PinAssign(idx_Press).Speed.No = GLB_PinDoSelection(1, idx_Select).CommandNo
                                GLB_PinAssign(idx_Press).Speed.Point = IIf(GLB_PinAssign(idx_Press).Speed.Value = 0, 0, 1)
                                GLB_PinAssign(idx_Press).Speed.CommunicationSign = GLB_PinDoSelection(1, idx_Select).CommunicationSign
                            End If
                            If GLB_PinAssign(idx_Press).Toruku.Value = GLB_PinDoSelection(2, idx_Select).Value Then
                                GLB_PinAssign(idx_Press).Toruku.No = GLB_PinDoSelection(2, idx_Select).CommandNo
                                GLB_PinAssign(idx_Press).Toruku.Point = IIf(GLB_PinAssign(idx_Press).Toruku.Value = 0, 0, 1)
                                GLB_PinAssign(idx_Press).Toruku.CommunicationSign = GLB_PinDoSelection(2, idx_Select).CommunicationSign
                            End If
                        Next
                    End If
                    'RAM側情報更新 0.05修正
                    Position_Name = m_NotDefined
                    Speed_Name = m_NotDefined
                    Torque_Name = m_NotDefined
                    ' The name lookup falls back to m_NotDefined when no sign matches, as in the
                    ' press branch.
                    For wCnt2 = 0 To idx_Name
                        If GLB_PinNameSelection(wCnt2).CommunicationSign = GLB_PinAssign(idx_Press).Position.CommunicationSign Then Position_Name = GLB_PinNameSelection(wCnt2).CommunicationName
                        If GLB_PinNameSelection(wCnt2).CommunicationSign = GLB_PinAssign(idx_Press).Speed.CommunicationSign Then Speed_Name = GLB_PinNameSelection(wCnt2).CommunicationName
                        If GLB_PinNameSelection(wCnt2).CommunicationSign = GLB_PinAssign(idx_Press).Toruku.CommunicationSign Then Torque_Name = GLB_PinNameSelection(wCnt2).CommunicationName
                    Next

                    'RAM側情報更新
                    GLB_PinAssign(idx_Press).Position.CommunicationName = Position_Name
                    GLB_PinAssign(idx_Press).Speed.CommunicationName = Speed_Name
                    GLB_PinAssign(idx_Press).Toruku.CommunicationName = Torque_Name
                    ' The Value is rebuilt from the three masked bytes in the same order used for
                    ' unpacking.
                    toruku_Reg_Value = (GLB_PinAssign(idx_Press).Toruku.Value And &HFFS) << 16
                    toruku_Reg_Value = toruku_Reg_Value + ((GLB_PinAssign(idx_Press).Speed.Value And &HFFS) << 8)
                    toruku_Reg_Value = toruku_Reg_Value + (GLB_PinAssign(idx_Press).Position.Value And &HFFS)
                    GLB_PinAssign(idx_Press).Value = toruku_Reg_Value
                    ' FullColse copies the Position fields here too.
                    GLB_PinAssign(idx_Press).FullColse.No = GLB_PinAssign(idx_Press).Position.No
                    GLB_PinAssign(idx_Press).FullColse.CommunicationSign = GLB_PinAssign(idx_Press).Position.CommunicationSign
                    GLB_PinAssign(idx_Press).FullColse.CommunicationName = GLB_PinAssign(idx_Press).Position.CommunicationName
                    GLB_PinAssign(idx_Press).FullColse.Value = GLB_PinAssign(idx_Press).Position.Value
                End If
            Next
        End If

    End Sub

    '''<summary>外部スケールAMPモニタを表示するか？</summary>
    Private Sub CheckExtMonitor()

        ' The outcome depends on three flags: with no external scale selections the monitor is
        ' hidden; offline it is always shown; online it is shown only when fCompExtMonitor is
        ' True.
        If GLB_ExtScaleSelectionCount > 0 Then
            If fOnline Then
                If fCompExtMonitor Then
                    fDispExtMonitor = True
                Else
                    fDispExtMonitor = False
                End If
            Else
                fDispExtMonitor = True
            End If
        Else
            fDispExtMonitor = False
        End If

    End Sub

    '''<summary>
    '''フォームがクローズした際に
    '''エラーフラグがあった場合エラーフラグを消すのとユーザーファイルに割付データを保存する
    '''</summary>
    Private Sub FrmMonitor_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.Closed

        Dim muAps As System.Threading.Mutex
        ' The thread-end request is raised before timers are stopped and data is saved, so it is
        ' set even if a later step throws.
        fReq_ThreadEnd = True

        '//0.16ADD (V1.07T) 2009/1/21 Start ------------------------------
        If tmrGetDate.Enabled = True Then
            tmrGetDate.Enabled = False
        End If
        If tmrPinSet.Enabled = True Then
            tmrPinSet.Enabled = False
        End If
        If tmrPlaySet.Enabled = True Then
            tmrPlaySet.Enabled = False
        End If
        If tmrRefresh.Enabled = True Then
            tmrRefresh.Enabled = False
        End If
        If tmrScrCap.Enabled = True Then
            tmrScrCap.Enabled = False
        End If
        If tmrFrmClose.Enabled = True Then
            tmrFrmClose.Enabled = False
        End If
        '//0.16ADD (V1.07T) 2009/1/21 End ------------------------------

        'エラーフラグがあったら消すようにする
        If ComErrFlg Then
            ' The status update runs only after a communication error was flagged, and the flag is
            ' cleared so the clear happens once.
            Panaterm.UpdStat("")
            ComErrFlg = False
        End If

        ' The selections are copied into GLB_MonitorSelection before the file is saved, so the
        ' save that follows can include them.
        GLB_MonitorSelection.Speed = GetTcmbSpeed()

        ' The first cell of grid rows 0 to 2 supplies the three signal names; the grid must hold
        ' at least three rows at this point, since Rows(n) on a missing row throws.
        GLB_MonitorSelection.ShingoName1 = dvgPinData.Rows(0).Cells(0).Value
        GLB_MonitorSelection.ShingoName2 = dvgPinData.Rows(1).Cells(0).Value
        GLB_MonitorSelection.ShingoName3 = dvgPinData.Rows(2).Cells(0).Value

        ' A named mutex is visible system-wide, so every process using the same product name and
        ' suffix contends for this one lock around the user file write.
        muAps = New System.Threading.Mutex(False, Application.ProductName & "USerWGC")
        Try
            ' The wait is limited to 1000 ms; if the mutex cannot be taken in that time the save
            ' is skipped and closing continues.
            If muAps.WaitOne(1000, False) Then
                Try
                ' When the resource value differs from "UTF-16", the UI culture is switched to
                ' en-US around the save and the third argument is True; it is restored to the
                ' stored culture afterwards.
                If rm.GetString("EncordName").ToString <> "UTF-16" Then
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("en-US", False)
                    FIL_SaveAssignDataFile(m_UsrFileName, m_MonFileIndex, True)
                    System.Threading.Thread.CurrentThread.CurrentUICulture = culture
                Else
                    FIL_SaveAssignDataFile(m_UsrFileName, m_MonFileIndex, False)
                End If

                Finally
                    ' Release sits in the inner Finally so it runs only when WaitOne succeeded;
                    ' releasing a mutex the thread does not own raises an exception.
                    muAps.ReleaseMutex()
                End Try
            End If
        Finally
            ' Close frees the mutex handle whether or not it was acquired or the save threw.
            muAps.Close()
        End Try

        ' The form is hidden before the graph picture box is disposed.
        Me.Visible = False
        picgraph.Dispose()

    End Sub

End Class
End Namespace
