' Routes communication requests to command routines chosen by model. Most functions first check
' GLB_Protocol; when it is 1 they exit at once and return their type's default, False or 0.
' Otherwise they read GLB_Model and send models 25 and 26 to MSDA_ or MSDA6_ routines, and other
' models to MSDZ_ routines, -1 or True. Link checks show localized dialogs through GLB15.rm.
' EEPROM writes switch the com timeout to its write value before any command and restore the
' default afterwards. The Selretia checks send a step-mode-end command and turn the returned error
' bits into one message.
Option Strict Off
Option Explicit On

Namespace Project1
Module msd_cmd

  ''===============================================================================
  ''　機能：通信メインルーチン
  ''  引数：なし
  ''  戻値：True  : 応答あり
  ''　　　：False : 応答なし
  ''===============================================================================
  Public Function MSD_check(Optional ByRef ShowErrorDialog As Boolean = False, Optional ByRef Tytle As String = "通信エラー") As Boolean

    ' Starting at False makes every early exit, including the port-mode check below, report no
    ' response without showing a dialog.
    MSD_check = False
    ' Tytle is ByRef, so a caller that passes the default Japanese text gets its own variable
    ' replaced by the localized CommunicationError title. A custom title passes through unchanged.
    If Tytle = "通信エラー" Then Tytle = GLB15.rm.GetString("CommunicationError").ToString

    '通信ポートが無効の場合は処理しない
    If PTM = PortMode.None Then Exit Function

    ' A link-check result of 0 means no response. Any other value counts as success, and no dialog
    ' is shown then.
    If MSDZ_check_rs232c() = 0 Then
      If ShowErrorDialog = True Then
        ' COM_Err is consulted only when a dialog is requested. It decides which of the two
        ' localized failure messages appears.
        If COM_Err(16) = True Then '通信ポート関連のエラー？
          MsgBox(GLB15.rm.GetString("msd_cmd_msd_cmd_485Error").ToString, , Tytle)
        Else
          MsgBox(GLB15.rm.GetString("msd_cmd_msd_cmd_Fail").ToString, , Tytle)
        End If
      End If
    Else
      MSD_check = True
    End If

  End Function

  '==============================================================================
  '　機能：　通信メインルーチン
  '　引数：  なし
  '　戻値：  True  : 応答あり
  '      ：  False : 応答なし
  '==============================================================================
  Public Function MSD_checkForSelretia(Optional ByRef ShowErrorDialog As Boolean = False, Optional ByRef Tytle As String = "通信エラー") As Boolean

    ' The same initial-False and title-replacement rules apply as in MSD_check.
    MSD_checkForSelretia = False
    If Tytle = "通信エラー" Then Tytle = GLB15.rm.GetString("CommunicationError").ToString

    '通信ポートが無効の場合は処理しない
    If PTM = PortMode.None Then Exit Function

    ' This is the same as MSD_check but uses the ForSelretia link check. The dialog rules are the
    ' same.
    If MSDZ_check_rs232cForSelretia() = 0 Then
      If ShowErrorDialog = True Then
        If COM_Err(16) = True Then '通信ポート関連のエラー？
          MsgBox(GLB15.rm.GetString("msd_cmd_msd_cmd_485Error").ToString, , Tytle)
        Else
          MsgBox(GLB15.rm.GetString("msd_cmd_msd_cmd_Fail").ToString, , Tytle)
        End If
      End If
    Else
      MSD_checkForSelretia = True
    End If

  End Function

  '==============================================================================
  '  機能：CPUのバージョンを読み出す
  '  引数：CpuVer 0 - 7
  '  戻値： True : 終了
  '       ： False : 通信エラー
  '==============================================================================
  Public Function MSD_Ver(ByRef CpuVer() As VerType) As Boolean
    ' Only indices 0 to 2 are reset, so the caller's array must hold at least three elements.
    Dim i As Short

    For i = 0 To 2
      CpuVer(i).Initialize()
    Next

    ' Under protocol 1 the entries are already reset, but nothing is read and False is returned.
    If GLB_Protocol = 1 Then Exit Function

    MSD_Ver = MSDZ_ver(CpuVer)

    ' Model 26 needs a second, extended read into the global GLB_CpuVerExt. It runs only after the
    ' base read succeeded, and its result replaces the return value, so a failure in either read
    ' gives False.
    If MSD_Ver = True AndAlso GLB_Model = 26 Then
      MSD_Ver = MSDA6_VerExt(GLB_CpuVerExt)
    End If

  End Function

  '==============================================================================
  '  機能  : ＩＯ　ＷＡＴＣＨ
  '  引数  : 入力データ　ポインタ
  '  戻り値: 0     : OK
  '        : Not 0 : Error
  '==============================================================================
  Public Function MSD_io_mon(ByRef InData As Integer, ByRef OutData As Integer, ByRef CtrlMode As Short, ByRef Stat As Short, ByRef Alart As Short) As Short

    ' Under protocol 1 nothing is exchanged and 0, the Short default, is returned, which the
    ' header counts as OK.
    If GLB_Protocol = 1 Then Exit Function

    ' Models 25 and 26 fill all five outputs. Other models fill only InData and OutData and leave
    ' CtrlMode, Stat and Alart as the caller passed them.
    Select Case GLB_Model
      Case 25, 26
        MSD_io_mon = MSDA_IoMon(InData, OutData, CtrlMode, Stat, Alart)

      Case Else
        MSD_io_mon = MSDZ_io_mon(InData, OutData)
    End Select

  End Function


  '==============================================================================
  '機能：拡張アラームコードを取得する
  '引数：tCmdError ... [Out]コマンドが未定義の場合True,タイムアウトのときFalse
  '戻値：正常終了Ture
  '==============================================================================
  Public Function MSD_ExtMonitor(ByRef tCmdError As Boolean) As Boolean

    ' Under protocol 1, tCmdError is left untouched and False is returned.
    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model

      Case 25, 26
        MSD_ExtMonitor = MSDA_ExtMonitor(tCmdError)

      Case Else
        ' Models without the extended alarm command report it as undefined, returning False with
        ' tCmdError True. The caller can tell this apart from a timeout, which leaves tCmdError
        ' False.
        MSD_ExtMonitor = False
        tCmdError = True

    End Select

  End Function

  '==============================================================================
  '  機能： 故障コード　ＷＡＴＣＨ
  '  引数： なし
  '  戻値； 故障コード　応答なしの時 ERROR (<0) が返る
  '==============================================================================
  Public Function MSD_err_mon() As Short

    ' Under protocol 1 this returns 0 and not a negative error value, so the caller sees it as a
    ' fault code of 0.
    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model
      Case 25, 26
        MSD_err_mon = MSDA_err_mon()

      Case Else
        MSD_err_mon = MSDZ_err_mon()
    End Select

  End Function

  '==============================================================================
  '  機能： マーカータイプ	 ＷＡＴＣＨ
  '  引数： なし
  '  戻値； タイプ
  '           1   ： 0L.......1L_____のタイプ
  '       2   :  0H...................1H_____のタイプ
  '==============================================================================
  Public Function MSD_mkr_mon() As Short

    If GLB_Protocol = 1 Then Exit Function

    ' Only models 25 and 26 are queried. Every other model, and protocol 1, return 0, which is
    ' neither marker type 1 nor type 2.
    Select Case GLB_Model
      Case 25, 26
        MSD_mkr_mon = MSDA_mkr_mon()

    End Select

  End Function

  '=========================================================================
  '  機能：履歴表の読み出し
  '  引数：なし
  '  戻値：True  : 応答あり
  '        False : 応答なし
  '=========================================================================
  Public Function MSD_hist() As Short

    ' The result is a Short passed through from the model routine, not a Boolean. Protocol 1 gives
    ' 0.
    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model
      Case 25, 26
        MSD_hist = MSDA_hist()
      Case Else
        MSD_hist = MSDZ_hist()
    End Select

  End Function

  '=========================================================================
  '機能  : 演算子システム履歴表の読み出し
  '引数  : なし
  '戻り値: True  : 応答あり
  '      : False : 応答なし
  '=========================================================================
  Public Function MSD_SysHist() As Short

    If GLB_Protocol = 1 Then Exit Function

    ' Only models 25 and 26 have this read. Other models return 0 without communicating.
    Select Case GLB_Model
      Case 25, 26
        MSD_SysHist = MSDA_SysHist()

    End Select

  End Function


  '**********************************************************************
  '機能：動作時の接点状態を確認する

  '引数：ShowErrorDialog ... True:エラーダイアログを表示する
  '   ：Title ........... BOX用 Title
  '   ：Message ......... ダイアログの追加メッセージ
  '戻値：正常終了でTrue
  '**********************************************************************
  Public Function MSD_Selretia_Kidou_Check(ByVal ShowErrorDialog As Boolean, ByVal Title As String, ByVal Message As String) As Boolean

    ' The step-mode-end command fills this bit pattern. It stays 0 when no command is sent.
    Dim tCheckErrPat As Short
    Dim Ret As Boolean

    Dim CheckMsg As String

    MSD_Selretia_Kidou_Check = False
    ' Ret starts True, so under protocol 1 or an unlisted model no command is sent, the pattern
    ' stays 0 and the check passes.
    Ret = True
    If (GLB_Protocol <> 1) Then

      Select Case GLB_Model
        Case 25, 26
          ' A zero return from the step-mode-end command counts as a communication failure. The
          ' function then returns False and shows no dialog, whatever ShowErrorDialog says.
          Ret = (MSDA_StepModeEnd(tCheckErrPat) <> 0)
      End Select

    End If

    If (Ret = True) Then

      CheckMsg = ""

      ' When no dialog is requested, no message is shown, but a nonzero error pattern still fails
      ' the check below.
      If (ShowErrorDialog = True) Then

        ' Bits are tested in the order &H4, &H2, &H1, so only one message appears. For example, a
        ' pattern of &H6 gives the &H4 message. A pattern with none of these three bits, such as
        ' &H8, falls through to the generic failure text.
        If (tCheckErrPat <> 0) Then
          If (tCheckErrPat And &H4) <> 0 Then
            CheckMsg = GLB15.rm.GetString("msd_cmd_msd_cmd_OtherSrvOnError") & Chr(13) & Chr(10) & Message
          ElseIf (tCheckErrPat And &H2) <> 0 Then
            CheckMsg = GLB15.rm.GetString("msd_cmd_msd_cmd_NotSrvReadyError") & Chr(13) & Chr(10) & Message
          ElseIf (tCheckErrPat And &H1) <> 0 Then
            ' Only this message leaves out the caller's extra Message text.
            CheckMsg = GLB15.rm.GetString("msd_cmd_msd_cmd_SelretiaOtherUsedError")
          Else
            CheckMsg = GLB15.rm.GetString("msd_cmd_msd_cmd_Fail") & Chr(13) & Chr(10) & Message
          End If
        End If

        If (CheckMsg <> "") Then

          ' A non-empty message always comes from a nonzero pattern, so the function exits here
          ' with False after the dialog.
          MsgBox(CheckMsg, , Title)

          Exit Function

        End If

      End If

      If (tCheckErrPat <> 0) Then Exit Function

      MSD_Selretia_Kidou_Check = True

    End If

  End Function

  '**********************************************************************
  '機能：動作時の接点状態を確認する

  '引数：ShowErrorDialog ... True:エラーダイアログを表示する
  '   ：Title ........... BOX用 Title
  '   ：Message ......... ダイアログの追加メッセージ
  '戻値：正常終了でTrue
  '　　　SERVOOFF(bit3)に該当するときは、検出とならない
  '**********************************************************************
  Public Function MSD_Selretia_SrvOff(ByVal ShowErrorDialog As Boolean, ByVal Title As String, ByVal Message As String) As Boolean

    Dim tCheckErrPat As Short
    Dim Ret As Boolean

    Dim CheckMsg As String

    MSD_Selretia_SrvOff = False
    Ret = True
    If (GLB_Protocol <> 1) Then

      Select Case GLB_Model
        Case 25, 26
          ' This uses the same command and failure rule as MSD_Selretia_Kidou_Check: a zero return
          ' gives False with no dialog.
          Ret = (MSDA_StepModeEnd(tCheckErrPat) <> 0)
      End Select

    End If

    If (Ret = True) Then

      CheckMsg = ""

      If (ShowErrorDialog = True) Then

        If (tCheckErrPat <> 0) Then

          ' Bit &H8 masks the whole pattern. &H9 or &HC produce no message and pass, while &H4
          ' alone fails with the &H4 message. Below this test the bit priority matches
          ' MSD_Selretia_Kidou_Check.
          If ((tCheckErrPat And &H8) = 0) Then

            If (tCheckErrPat And &H4) <> 0 Then
              CheckMsg = GLB15.rm.GetString("msd_cmd_msd_cmd_OtherSrvOnError") & Chr(13) & Chr(10) & Message
            ElseIf (tCheckErrPat And &H2) <> 0 Then
              CheckMsg = GLB15.rm.GetString("msd_cmd_msd_cmd_NotSrvReadyError") & Chr(13) & Chr(10) & Message
            ElseIf (tCheckErrPat And &H1) <> 0 Then
              CheckMsg = GLB15.rm.GetString("msd_cmd_msd_cmd_SelretiaOtherUsedError")
            Else
              CheckMsg = GLB15.rm.GetString("msd_cmd_msd_cmd_Fail") & Chr(13) & Chr(10) & Message
            End If

          End If

        End If

        If (CheckMsg <> "") Then

          ' DefaultDesktopOnly shows the warning on the active desktop. This differs from the
          ' MsgBox used in MSD_Selretia_Kidou_Check.
          System.Windows.Forms.MessageBox.Show(CheckMsg, Title, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
          Exit Function

        End If

      End If

      ' Without a dialog the same error pattern still fails the check.
      If (tCheckErrPat <> 0) AndAlso ((tCheckErrPat And &H8) = 0) Then Exit Function

      ' This point is reached when the pattern is 0 or includes bit &H8.
      MSD_Selretia_SrvOff = True

    End If

  End Function


  '==============================================================================
  '  機能：通信にアドレスが設定されている場合にパラメータを読み込む
  '  引数：fData True:データ使用可能
  '  戻値：True  : 応答あり
  '       ： False : 応答なし
  '  補足：RSモード時にパラメータが読み込めない場合メッセージを出力
  '==============================================================================
  Public Function MSD_RecvPara(ByVal fData As Boolean) As Boolean

    Dim no As Boolean
    Dim st As String

    ' Starting at False means a failed link check, protocol 1 and unlisted models all return
    ' False.
    MSD_RecvPara = False

    no = False
    ' st is passed ByRef, so MSD_check replaces this default text with the localized title. Only
    ' no matters here, because it suppresses MSD_check's own dialog.
    st = "通信エラー"

    '通信ができているかどうか
    If Not MSD_check(no, st) Then
      ' MSD_check runs with its dialog off, so this function shows its own parameter-reception
      ' failure message in place of the generic one.
      MsgBox(GLB15.rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_CommunicationFailed").ToString, , GLB15.rm.GetString("ParameterReception").ToString)
      '通信できていない
      Exit Function
    End If

    ' The protocol test comes after the link check, so under protocol 1 a dead link still shows
    ' the message before False is returned.
    If (GLB_Protocol = 1) Then
      Exit Function
    End If

    ' Models other than 25 and 26 return False even when the link is up.
    Select Case GLB_Model
      Case 25, 26
        MSD_RecvPara = MSDA_RecvPara(fData)
    End Select

  End Function

  '==============================================================================
  '機能  : ＥＥPRom書き込みパラメータコマンド
  '引数  :
  '      : ExecOption
  '         0 ...監視データ書きこみ
  '         1 ...システムパラメータ書き込み
  '         2 ...拡張ステータス取得
  '         3 ...監視データ書き込み  拡張ステータス取得
  '         4 ...システムパラメータ書き込み 監視データ書き込み
  '戻り値: True  : 応答あり
  '      : False : 応答なし
  '==============================================================================
  Public Function MSD_eeprom(ByRef ExecOption As Integer) As Boolean
    MSD_eeprom = False

    Dim ret As Boolean

    ret = False
    Try

      ' The timeout switches to the EEPROM-write value before any command. The Finally block
      ' switches it back, so an exception cannot leave the write timeout in place.
      Call com.COM_SetTimeEepWrite()

      ' Any ExecOption outside 0 to 4 sends nothing and returns False.
      Select Case ExecOption

        Case 0
          ' MSDZ_eeprom returns a number, and any nonzero value counts as success.
          ret = (MSDZ_eeprom() <> 0)
        Case 1
          ret = MSDZ_eepromsys()
        Case 2
          ret = MSDA_ExtStatus(1, 2, False, 0)
        Case 3
          ' Both steps run even when the first one fails. The result is True only if both succeed:
          ' extended status False and EEPROM True gives False.
          Dim wret As Boolean = MSDA_ExtStatus(1, 2, False, 0)
          ret = (MSDZ_eeprom() <> 0)
          If wret = False Then
            ret = False
          End If
        Case 4
          ' This combines the same way as option 3, with the system-parameter write first and the
          ' monitor-data write second.
          Dim waret As Boolean = MSDZ_eepromsys()
          ret = (MSDZ_eeprom() <> 0)
          If waret = False Then
            ret = False
          End If
      End Select

    Catch ex As Exception
      ret = False
    Finally

      ' The default timeout is restored only when a port mode is set.
      If PTM <> PortMode.None Then
        Call com.COM_SetTimeOutDefault()
      End If

      ' Assigning the result inside Finally makes every path return ret, including one that ends
      ' in an exception.
      MSD_eeprom = ret

    End Try

  End Function


  '************************************************************************************
  '機能  : ＥＥPRom書き込みパラメータコマンド
  '引数  : なし
  '戻り値: True  : 応答あり
  '      : False : 応答なし
  '************************************************************************************
  Function MSD_eeprom_Indv(ByRef tPara() As Para)

    Dim ret As Boolean
    Dim i As Integer

    ret = False
    Try

      ' The timeout is handled as in MSD_eeprom: write value for the loop, default restored in
      ' Finally.
      Call com.COM_SetTimeEepWrite()

      ' ret stays True only while every element's write succeeds. An empty array skips the loop
      ' and returns False.
      For i = 0 To tPara.Length - 1
        With tPara(i)

          ' Attribute bit &H8 sends a parameter through the system-parameter write, and all others
          ' through the group write. MSD_RecvOneParaAtr makes the same split with the value 8.
          If (PMT_ChkAtr(CShort(.assortment), CShort(.no), &H8) = True) Then
            ' The write call is evaluated before And, so a failed element does not stop later ones
            ' from being written. For example, results True, False, True give ret as True, False,
            ' False.
            ret = MSDA_EepromOneSys(CShort(.assortment), CShort(.no)) And (i = 0 OrElse ret)
          Else
            ret = MSDA_EepromOne(CShort(.assortment), CShort(.no)) And (i = 0 OrElse ret)
          End If

        End With

      Next

    Catch ex As Exception
      ' An exception ends the loop early, for instance an overflowing CShort conversion of
      ' assortment or no. False is then returned after the timeout is restored.
      ret = False
    Finally

      If PTM <> PortMode.None Then
        Call com.COM_SetTimeOutDefault()
      End If

      MSD_eeprom_Indv = ret

    End Try

  End Function

  '==============================================================================
  '機能  : ステップモードの終了
  'ステップを終了するためのコマンド

  '引数  : NetCtrl
  '              :出力データ[Out]
  '              :上位コントローラへのステータス出力データ
  '      : NetStat
  '              :入力データ[Out]
  '              :上位コントローラへのステータス入力データ
  '戻り値: Not -1: Normal End
  '      :     -1: Error End
  '==============================================================================
  Public Function MSD_StepModeEnd(ByRef ErrByt As Short) As Short

    ' Under protocol 1 this returns 0, which the header counts as a normal end, not -1.
    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model
      Case 25, 26
        MSD_StepModeEnd = MSDA_StepModeEnd(ErrByt)
      Case Else
        ' Other models get -1 without any command being sent, and callers read that as an error
        ' end.
        MSD_StepModeEnd = -1
    End Select

  End Function

  '==============================================================================
  '機能  : ステップサーボオン
  'ステップサーボオンコマンド

  '引数  :NetCtrl
  '             :出力データ[Out]
  '             :上位コントローラへのステータス出力データ
  '戻り値: Not -1: Normal End
  '      :     -1 Error End
  '==============================================================================
  Public Function MSD_StepSrvOn(ByRef ErrByt As Short) As Short

    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model
      Case 25, 26
        ' ErrByt is filled only by the model routine. Under protocol 1 or for other models it
        ' keeps the caller's value.
        MSD_StepSrvOn = MSDA_StepSrvOn(ErrByt)
      Case Else
        MSD_StepSrvOn = -1
    End Select

  End Function

  '==============================================================================
  '機能  : ステップエラー取得
  'アラームタイプ２のアラームに対するコマンド

  '引数  : なし
  '戻り値: Not -1: アラームコード
  '       :  -1  : 選択なし
  '==============================================================================
  Public Function MSD_StepErrGet(ByRef ErrByt As Short) As Short

    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model
      Case 25, 26
        MSD_StepErrGet = MSDA_StepErrGet(ErrByt)

      Case Else
        ' A -1 here tells the caller that no alarm was selected.
        MSD_StepErrGet = -1
    End Select

  End Function

  '==============================================================================
  '機能  : ステップサーボオフ
  'ステップサーボオフコマンド

  '引数  :NetCtrl
  '             :出力データ[Out]
  '             :上位コントローラへのステータス出力データ
  '戻り値: Not -1: Normal End
  '      :     -1: Error End
  '==============================================================================
  Public Function MSD_StepSrvStop(ByRef ErrByt As Short) As Short

    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model
      Case 25, 26
        ' The dispatch is the same as for the other step commands: models 25 and 26 are forwarded,
        ' other models get -1 and protocol 1 gets 0.
        MSD_StepSrvStop = MSDA_StepSrvStop(ErrByt)
      Case Else
        MSD_StepSrvStop = -1
    End Select

  End Function


  '==============================================================================
  '機能  : ＣＣＷジョグコマンド
  'ＣＣＷジョグコマンド

  '引数  : goal  ：移動量
  '              :<プラスを設定してください>
  '      : speed ：移動速度
  '戻り値: Not -1: Normal End
  '      :     -1: Error End
  '==============================================================================
  Public Function MSD_Ccw(ByRef ErrByt As Short, ByVal MoveValue As Integer, ByVal JogSpeed As Integer, ByVal JogSpeedime As Integer) As Short

    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model
      Case 25, 26
        ' MoveValue and both speeds go to the model routine unchanged. Nothing here checks their
        ' sign or range, so the header's positive-value rule is up to the caller.
        MSD_Ccw = MSDA_Ccw(ErrByt, MoveValue, JogSpeed, JogSpeedime)

      Case Else
        MSD_Ccw = -1
    End Select

  End Function

  '==============================================================================
  '機能  : CWジョグコマンド
  'CWジョグコマンド

  '引数  :goal
  '      :speed
  '戻り値: Not -1: Normal End
  '      :     -1: Error End
  '==============================================================================
  Public Function MSD_Cw(ByRef ErrByt As Short, ByVal MoveValue As Integer, ByVal JogSpeed As Integer, ByVal JogSpeedime As Integer) As Short

    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model
      Case 25, 26
        ' This mirrors MSD_Ccw, with the same arguments and result rules.
        MSD_Cw = MSDA_Cw(ErrByt, MoveValue, JogSpeed, JogSpeedime)

      Case Else
        MSD_Cw = -1
    End Select

  End Function

  '==============================================================================
  '機能  : ロックコマンド
  'ＣＣＷジョグ/ＣＷジョグ時の中間ロック

  '引数  : False
  '戻り値: Not -1: 通信中
  '      :     -1: 通信中でない
  '==============================================================================
  Public Function MSD_Lock(ByRef su As Boolean) As Short

    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model
      Case 25, 26
        ' su is passed ByRef straight to the model routine. Other models return -1 without
        ' touching it.
        MSD_Lock = MSDA_Lock(su)

      Case Else
        MSD_Lock = -1
    End Select

  End Function


  '==============================================================================
  '機能  : 計測アイテムの送信
  '引数  : なし
  '戻り値: Not -1: Normal End
  '      :     -1: Error End
  '==============================================================================
  Public Function MSD_SendMesItem(ByRef ErrByt As Short) As Short
    ' The empty Then branch leaves the result at 0 under protocol 1.
    If GLB_Protocol = 1 Then
    Else
      Select Case GLB_Model
        ' Models 25 and 26 use separate item-sending routines here, unlike most functions, where
        ' both share the MSDA_ routine.
        Case 25
          MSD_SendMesItem = MSDA_SendMesItem(ErrByt)
        Case 26
          MSD_SendMesItem = MSDA6_SendMesItem(ErrByt)
        Case Else
          MSD_SendMesItem = -1
      End Select
    End If
  End Function

  '****デジタルオシロ用****
  Public Function MSD_SendDigitalMesItem(ByRef Ch As Short, ByRef ErrByt As Short) As Short
    If GLB_Protocol = 1 Then
    Else
      Select Case GLB_Model
        Case 25, 26
          ' Ch is passed ByRef to the model routine together with ErrByt.
          MSD_SendDigitalMesItem = MSDA_SendDigitalMesItem(Ch, ErrByt)
        Case Else
          MSD_SendDigitalMesItem = -1
      End Select
    End If
  End Function

  Public Function MSD_RecvMesItem() As Integer
    If GLB_Protocol = 1 Then
    Else
      Select Case GLB_Model
        Case 25, 26
          ' Under protocol 1 the Integer result stays 0, and other models get -1.
          MSD_RecvMesItem = MSDA_RecvMesItem()
        Case Else
          MSD_RecvMesItem = -1
      End Select
    End If
  End Function
  '****デジタルオシロ用****
  Public Function MSD_RecvDigitalMesItem() As Integer
    If GLB_Protocol = 1 Then
    Else
      Select Case GLB_Model
        Case 25, 26
          MSD_RecvDigitalMesItem = MSDA_RecvDigitalMesItem()
        Case Else
          MSD_RecvDigitalMesItem = -1
      End Select
    End If
  End Function

  Public Function MSD_SendTrigerPlural(ByRef MC As MesCond, ByRef ErrByt As Short) As Short
    If GLB_Protocol = 1 Then
    Else
      Select Case GLB_Model
        Case 25, 26
          MSD_SendTrigerPlural = MSDA_SendTrigerPlural(MC, ErrByt)
        Case Else
          ' Other models ignore MC and ErrByt and send the trigger built from the global
          ' GLB_WaveMC.
          MSD_SendTrigerPlural = MSDZ_triger(GLB_WaveMC)
      End Select
    End If
  End Function


  '********************************************************************************
  '機能  : 計測データの読み込み
  '引数  : データ取り込み
  '戻り値: Not -1: Read Ok
  '      :      1: Error End
  '********************************************************************************
  Public Function MSD_RecvTrigerPlural(ByRef MC As MesCond) As Integer

    ' Protocol 1 falls through and returns 0, which the header counts as a successful read.
    If GLB_Protocol = 1 Then

    Else
      Select Case GLB_Model
        Case 25, 26
          MSD_RecvTrigerPlural = MSDA_RecvTrigerPlural(MC)
        Case Else
          MSD_RecvTrigerPlural = -1
      End Select
    End If

  End Function

  '==============================================================================
  '機能  : 計測データの取り込み

  '引数  :DatBuf() 波形表示用データバッファ
  '戻り値: Not -1: Nomal End
  '      :     -1: Error End
  '==============================================================================
  Public Function MSD_trans_graph(ByRef DatBuf() As Double, ByRef NamaDatBuf() As Double, ByRef Item As Short, Optional ByVal ShingouSize As Short = 16, Optional ByVal Scaling As Double = 1) As Short

    ' Unlike most functions here, there is no protocol check. Any ShingouSize other than 16 uses
    ' the *_trans_graph32 readers, chosen separately for models 25 and 26. Other models return 0
    ' from this path without reading.
    If ShingouSize <> 16 Then
      Select Case GLB_Model
        Case 25
          MSD_trans_graph = MSDA_trans_graph32(DatBuf, NamaDatBuf, Item, Scaling)
        Case 26
          MSD_trans_graph = MSDA6_trans_graph32(DatBuf, NamaDatBuf, Item, Scaling)
      End Select
      Exit Function
    End If

    Select Case GLB_Model
      Case 25, 26
        ' With the default size of 16, both models share one reader, and Item and Scaling are
        ' passed through unchanged.
        MSD_trans_graph = MSDA_trans_graph(DatBuf, NamaDatBuf, Item, Scaling)

      Case Else
        ' Other models ignore DatBuf, NamaDatBuf, Item and Scaling and read through the global
        ' GLB_WaveMC.
        MSD_trans_graph = MSDZ_trans_graph(GLB_WaveMC)
    End Select

  End Function

  '==============================================================================
  '機能  : 計測スタート
  '戻り値： Nomal Start
  '      :  1   : Error Start
  '==============================================================================
  Public Function MSD_measure(ByRef ErrByt As Short) As Short

    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model

      Case 25, 26
        MSD_measure = MSDA_measure(ErrByt)
      Case Else
        ' Other models start measurement without an ErrByt output, so ErrByt keeps its previous
        ' value.
        MSD_measure = MSDZ_measure()
    End Select

  End Function


  '==============================================================================
  '機能：ユーザパラメータの読み込み
  '引数：Assort ... グループ
  '　　：No     ... NO.
  ' 　　　　 　　　　　　 系     ... No. (0-based)
  '　　　　　　　　　　　　 電流優先系 ... No.(0 - 0xF)
  '戻値：True : 正常データ
  '　　：False: 異常データ
  '==============================================================================
  Public Function MSD_RecvOneParaAtr(Assort As Short, No As Short) As Boolean
    '引数：Assort ... グループ
    '　　：No     ... NO.

    Dim mExMode As Boolean

    ' User level 2 or higher turns on extended mode, and only the group-parameter read below uses
    ' it.
    If (GLB_UserLevel >= 2) Then
      mExMode = True
    Else
      mExMode = False
    End If

    ' The level is computed first but has no effect under protocol 1, where False is returned.
    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model

      Case 25, 26
        ' Attribute bit 8 sends the read to the system-parameter routine, and everything else goes
        ' to the group routine. Both receive True as their last argument.
        If PMT_ChkAtr(Assort, No, 8) = True Then
          MSD_RecvOneParaAtr = MSDA_RecvOneSysParaAtr(Assort, No, True)
        Else
          MSD_RecvOneParaAtr = MSDA_RecvOneGpParaAtr(Assort, No, mExMode, True)
        End If

      Case Else
        ' Other models report the parameter as valid without reading it.
        MSD_RecvOneParaAtr = True

    End Select

  End Function


  '==============================================================================
  '機能      : ユーザ・パラメータの読み込み
  '引数      :
  '    PageFrom: 読み出しを開始するパラメータのページ
  '    PageTo  : 読み出しを終了するパラメータのページ
  'GetRangeOut: True: 範囲外パラメータの転送を要求する
  '     fData: True: Mapへのデータ展開を行う
  '戻り値     : True    : 不明なイベントの発生
  '          :　False   ：イベントの発生
  '==============================================================================
  Public Function MSD_RecvUserPara(ByRef PageFrom As Short, ByRef PageTo As Short, Optional ByVal GetRangeOut As Boolean = False, Optional ByVal fData As Boolean = True) As Boolean

    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model

      Case 25, 26
        ' The page range is passed ByRef along with the range-out and map-expansion flags.
        MSD_RecvUserPara = MSDA_RecvUserPara(PageFrom, PageTo, GetRangeOut, fData)
      Case Else
        ' Models other than 25 and 26 return True without communicating, and protocol 1 returns
        ' False.
        MSD_RecvUserPara = True
    End Select

  End Function

  '==============================================================================
  '機能      : ユーザー・パラメータの読み込み
  '引数      : 対象PageNoと Map座標の対応付けのメモリブロックのアドレスを指定
  '    Paras : 読み込むパラメータのPageNoの含まれた Map座標の対応付けのメモリブロック
  'GetRangeOut: True: 範囲外パラメータの転送を要求する
  '    fData : True: Mapへのデータ展開を行う(使用予定はない)
  '戻り値     : True    : 不明なイベントの発生
  '           : False   : イベントの発生
  '==============================================================================
  Public Function MSD_RecvUserPara(ByRef Paras() As Para, Optional ByVal fData As Boolean = True) As Boolean

    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model
      Case 25, 26
        ' In this overload the Paras entries pick the parameters instead of a page range, and no
        ' range-out flag is passed.
        MSD_RecvUserPara = MSDA_RecvUserPara(Paras, fData)
      Case Else
        MSD_RecvUserPara = True
    End Select

  End Function


  '==============================================================================
  '機能  : システムパラメータの読み込み
  '引数  : PageFrom, PageTo
  '  GetRangeOut:  True: 範囲外パラメータの転送を要求する
  '        fData:  True: Mapへのデータ展開を行う
  '戻り値: True  :不明なイベントの発生
  '      : False :イベントの発生
  '==============================================================================
  Public Function MSD_RecvSystemPara(ByRef PageFrom As Short, ByRef PageTo As Short, Optional ByVal fData As Boolean = True) As Boolean

    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model
      Case 25, 26
        ' The page range and fData are forwarded. Other models return True.
        MSD_RecvSystemPara = MSDA_RecvSystemPara(PageFrom, PageTo, fData)
      Case Else
        MSD_RecvSystemPara = True
    End Select

  End Function

  '==============================================================================
  '機能      : システム パラメータの読み込み
  '引数      : 対象PageNoとmap座標の対応付けのメモリブロックのアドレスを指定
  '    Paras : 読み込むパラメータのPageNoの含まれたMap座標の対応付けのメモリブロック
  'fGetRangeOut : True: 範囲外パラメータの転送を要求する
  '     fData   : True: Mapへのデータ展開を行う(使用予定はない)
  '戻り値     : True    : 不明なイベントの発生
  '          : False   : イベントの発生
  '==============================================================================
  Public Function MSD_RecvSystemPara(ByRef Paras() As Para, Optional ByVal fData As Boolean = True) As Boolean

    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model
      Case 25, 26
        ' Unlike the page-range overload, models other than 25 and 26 return False here.
        MSD_RecvSystemPara = MSDA_RecvSystemPara(Paras, fData)
    End Select

  End Function

  '==============================================================================
  '機能  : G.P.パラメータの読み込み
  '          : 対象Pageはbit[68,69,70]で決定する
  '引数  : なし
  '戻り値: True  : 不明なイベントの発生
  '      : False : イベントの発生
  '==============================================================================
  Public Function MSD_RecvGPPara() As Boolean

    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model
      Case 25, 26
        ' Models 25 and 26 share the MSDA_ routine, and other models return True.
        MSD_RecvGPPara = MSDA_RecvGPPara()
      Case Else
        MSD_RecvGPPara = True
    End Select

  End Function

  Public Function MSD_RecvGPParaBE() As Boolean
    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model
      Case 25, 26
        ' Both models use the MSDA6_ routine for this variant.
        MSD_RecvGPParaBE = MSDA6_RecvGPParaBE()
      Case Else
        MSD_RecvGPParaBE = True
    End Select
  End Function


  '==============================================================================
  '機能  : アルファの送信
  'アルファの書き込みパラメータのコマンド

  '引数  : PageFrom, PageTo (or)Paras() : Map座標の対応付けのメモリブロック
  '戻り値: True  : 不明なイベントの発生
  '      : False : イベントの発生
  '==============================================================================
  Public Function MSD_SendUserPara(ByRef PageFrom As Short, ByRef PageTo As Short) As Boolean

    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model

      Case 25, 26
        ' The page range is passed ByRef. Other models return True without sending.
        MSD_SendUserPara = MSDA_SendUserPara(PageFrom, PageTo)
      Case Else
        MSD_SendUserPara = True
    End Select

  End Function

  '==============================================================================
  '機能       : ユーザ・パラメータの送信
  '引数       : 対象PageNoとmap座標の対応付けのメモリブロックのアドレスを指定
  '    　　　　: 先頭要素の指定 If Nothing Then 終了
  '   Paras() :  書き込むパラメータのPageNoの含まれたmap座標の対応付けのメモリブロック
  '戻り値     : True    : 不明なイベントの発生
  '           : False   : イベントの発生
  '引数の追加パラメータ
  '戻り値に論理を持たせる(值は同じ)
  '==============================================================================
  Public Function MSD_SendUserPara(ByRef Paras() As Para) As Boolean

    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model
      Case 25, 26
        ' The Paras array is forwarded ByRef. Other models return True.
        MSD_SendUserPara = MSDA_SendUserPara(Paras)
      Case Else
        MSD_SendUserPara = True

    End Select

  End Function
  '==============================================================================
  '機能   : システムパラメータの送信
  '引数   : PageFrom, PageTo or Paras() 書き込むパラメータのPageNoの
  '            含まれたMap座標の対応付けのメモリブロック
  '戻り値 : True  : 不明なイベントの発生
  '       : False : イベントの発生
  '==============================================================================
  Public Function MSD_SendSystemPara(ByRef PageFrom As Short, ByRef PageTo As Short) As Boolean

    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model
      Case 25, 26
        ' The page range is passed ByRef. Other models return True without sending.
        MSD_SendSystemPara = MSDA_SendSystemPara(PageFrom, PageTo)
      Case Else
        MSD_SendSystemPara = True
    End Select

  End Function

  '==============================================================================
  '機能   : システムパラメータの送信
  '引数   : PageFrom, PageTo or Paras() 書き込むパラメータのPageNoの
  '                 含まれたMap座標の対応付けのメモリブロック
  '戻り値 : True  : 不明なイベントの発生
  '       : False : イベントの発生
  '==============================================================================
  Public Function MSD_SendSystemPara(ByRef Paras() As Para) As Boolean

    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model
      Case 25, 26
        MSD_SendSystemPara = MSDA_SendSystemPara(Paras)
      Case Else
        MSD_SendSystemPara = True
    End Select

  End Function


  '==============================================================================
  '機能  : G.P. Paraの送信
  '          : 対象Pageはbit[68,69,70]で決定する
  '引数  : なし
  '戻り値: True  : 不明なイベントの発生
  '      : False : イベントの発生
  '==============================================================================
  Public Function MSD_SendGPPara() As Boolean

    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model
      Case 25, 26
        ' Models 25 and 26 share the MSDA_ routine, and other models return True.
        MSD_SendGPPara = MSDA_SendGPPara()
      Case Else
        MSD_SendGPPara = True
    End Select

  End Function

  Public Function MSD_SendGPParaBE() As Boolean
    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model
      Case 25, 26
        ' As with MSD_RecvGPParaBE, both models use the MSDA6_ routine.
        MSD_SendGPParaBE = MSDA6_SendGPParaBE()
      Case Else
        MSD_SendGPParaBE = True
    End Select
  End Function

  Public Function MSD_SendAllFrontProtect(ByRef V As Object) As Boolean
    ' There is no protocol or model check: the call always goes to MSDZ_SendAllFrontProtect with V
    ' as given.
    MSD_SendAllFrontProtect = MSDZ_SendAllFrontProtect(V)
  End Function

  '==============================================================================
  '機能  : スペシャルサーチサーボオン
  '引数  : NetCtrl
  '             : 出力データ[Out]
  '             : 上位コントローラへのステータス出力データ
  '      : NetStat
  '             : 入力データ[Out]
  '             : 上位コントローラへのステータス入力データ
  '戻り値: Not -1: Normal End
  '      :     -1: Error End
  '==============================================================================
  Public Function MSD_SpSearchSrvOn(ByRef ErrByt As Short) As Short
    Dim su As Boolean

    If GLB_Protocol <> 1 Then

      Select Case GLB_Model
        Case 25, 26
          ' Models 25 and 26 forward ErrByt. Other models get -1, and protocol 1 leaves the result
          ' at 0.
          MSD_SpSearchSrvOn = MSDA_SpSearchSrvOn(ErrByt)

        Case Else
          MSD_SpSearchSrvOn = -1
      End Select

    End If

    ' The lock call with su False runs after every call, even under protocol 1 or for other
    ' models. Its result is discarded into Void and does not change the return value.
    su = False
    Void = t_MSDA_Lock(su)

  End Function

  '==============================================================================
  '機能  : スペシャルサーチコマンド
  '引数  : goal
  '      : speed
  '戻り値: Not -1: Normal End
  '      :     -1 Error End
  '==============================================================================
  Public Function MSD_SpSearch(ByRef ErrByt As Short, ByVal MoveValue As Integer, ByVal JogSpeed As Integer, ByVal JogSpeedTime As Integer) As Short

    If GLB_Protocol = 1 Then Exit Function

    Select Case GLB_Model
      Case 25, 26
        ' Movement and speed arguments go to the model routine unchanged.
        MSD_SpSearch = MSDA_SpSearch(ErrByt, MoveValue, JogSpeed, JogSpeedTime)

      Case Else
        MSD_SpSearch = -1
    End Select

  End Function

  '==============================================================================
  '機能   :   [ AIオートアジャストメント J-3 ]
  '引数   : パラメータ
  '               0  ... 全チャンネル
  '             1- 8 ... 指定チャンネルのA/Iオフセット
  '戻り値 : Not -1: Normal End
  '       :     -1: Error End
  '==============================================================================
  Public Function MSD_SendAIAutoAdjustment(ByVal axis_no As Short, ByRef para As Short, ByRef ErrByt As Short) As Short
    If GLB_Protocol = 1 Then
    Else
      Select Case GLB_Model
        Case 25
          ' Models 25 and 26 each have their own adjustment routine. axis_no and para are
          ' forwarded without a range check.
          MSD_SendAIAutoAdjustment = MSDA_SendAIAutoAdjustment(axis_no, para, ErrByt)
        Case 26
          MSD_SendAIAutoAdjustment = MSDA6_SendAIAutoAdjustment(axis_no, para, ErrByt)
        Case Else
          MSD_SendAIAutoAdjustment = -1
      End Select
    End If
  End Function

  Public Function MSD_Get_BlockActNo(ByRef target As Short, ByRef value As Integer) As Short
    If GLB_Protocol = 1 Then
    Else
      Select Case GLB_Model
        Case 26
          ' Only model 26 is supported. CShort narrows the MSDA6_ result and throws if the value
          ' falls outside the Short range.
          MSD_Get_BlockActNo = CShort(MSDA6_Get_BlockActNo(target, value))
        Case Else
          MSD_Get_BlockActNo = -1
      End Select
    End If
  End Function

  Public Function MSD_Get_GPMemoryData(ByRef target() As Integer, ByRef value() As Integer) As Short
    If GLB_Protocol = 1 Then
    Else
      Select Case GLB_Model
        Case 26
          ' Only model 26 is supported. Both arrays are passed ByRef to the reader.
          MSD_Get_GPMemoryData = MSDA6_Get_GPMemoryData(target, value)
        Case Else
          MSD_Get_GPMemoryData = -1
      End Select
    End If
  End Function

  Public Function MSDA_Ext2CommandData(ByRef FuncNo As Byte, ByRef ErrByt As Short) As Short
    If GLB_Protocol = 1 Then
    Else
      Select Case GLB_Model
        Case 26
          ' Only model 26 is supported, and its result is narrowed with CShort.
          MSDA_Ext2CommandData = CShort(MSDA6_Ext2CommandData(FuncNo, ErrByt))
        Case Else
          MSDA_Ext2CommandData = -1
      End Select
    End If
  End Function

  Public Function MSD_ChkInitComp(ByRef value As Integer, ByRef DataErr As Boolean) As Boolean
    If GLB_Protocol = 1 Then
    Else
      Select Case GLB_Model
        Case 25, 26
          ' Both models use the MSDA6_ routine. Other models report True without checking.
          MSD_ChkInitComp = MSDA6_ChkInitComp(value, DataErr)
        Case Else
          MSD_ChkInitComp = True
      End Select
    End If
  End Function

  Public Function MSD_GetSubCpuErrInfo() As Boolean
    If GLB_Protocol = 1 Then
    Else
      Select Case GLB_Model
        Case 26
          ' Only model 26 sends the request. Model 25 returns True like any other model.
          MSD_GetSubCpuErrInfo = MSDA6_GetSubCpuErrInfo()
        Case Else
          MSD_GetSubCpuErrInfo = True
      End Select
    End If
  End Function

  Public Function MSDA_RecvRtexComErrorInfo() As Boolean
    If GLB_Protocol = 1 Then
    Else
      Select Case GLB_Model
        Case 25, 26
          ' Both models use the MSDA6_ routine, and other models return True.
          MSDA_RecvRtexComErrorInfo = MSDA6_RecvRtexComErrorInfo()
        Case Else
          MSDA_RecvRtexComErrorInfo = True
      End Select
    End If
  End Function

  Public Function MSDA_GetDiagnosisData(ByRef FuncNo As Byte, ByRef Data As Integer) As Short
    If GLB_Protocol = 1 Then
    Else
      Select Case GLB_Model
        Case 25, 26
          ' CShort narrows the MSDA6_ result. Other models get -1.
          MSDA_GetDiagnosisData = CShort(MSDA6_GetDiagnosisData(FuncNo, Data))
        Case Else
          MSDA_GetDiagnosisData = -1
      End Select
    End If
  End Function

  Public Function MSD_GetRTEXComData(ByRef Cycle As Integer, ByRef Target As Integer) As Boolean
    If GLB_Protocol = 1 Then
    Else
      Select Case GLB_Model
        Case 25, 26
          ' Cycle and Target are passed ByRef to the MSDA6_ routine. Other models return True.
          MSD_GetRTEXComData = MSDA6_GetRTEXComData(Cycle, Target)
        Case Else
          MSD_GetRTEXComData = True
      End Select
    End If
  End Function

  Public Function MSD_GetNowAlarmData(ByRef MainNo As Integer, ByRef SubNo As Integer) As Boolean
    If GLB_Protocol = 1 Then
    Else
      Select Case GLB_Model
        Case 25, 26
          ' The model routine fills MainNo and SubNo. Other models return True and leave both
          ' unchanged.
          MSD_GetNowAlarmData = MSDA_GetNowAlarmData(MainNo, SubNo)
        Case Else
          MSD_GetNowAlarmData = True
      End Select
    End If
  End Function

  Public Function MSD_RecvSafetyUnitAlarm(Optional ByVal EMask As Boolean = False) As Boolean
    If GLB_Protocol = 1 Then
    Else
      Select Case GLB_Model
        Case 25, 26
          ' EMask is passed to the reader unchanged. Other models return True.
          MSD_RecvSafetyUnitAlarm = MSDA6_RecvSafetyUnitAlarm(EMask)
        Case Else
          MSD_RecvSafetyUnitAlarm = True
      End Select
    End If
  End Function

  ''==============================================================================
  ''   機能：パラメータの読み込み
  ''   引数：Paras ...読み込んだパラメータセット
  ''        Paras.Length...読み込みパラメータ数
  ''        paraType ...読み込みパラメータタイプ
  ''                  MCG_PARA...MCGパラメータ
  ''                  MCD_PARA...MCDパラメータ
  ''                  MCI_PARA...MCIパラメータ
  ''                  LAPPTH_PARA...10-13 ～ 10-15,10-0,10-1,10-1E,10-1F,10-2E,10-2F
  ''                  DIS_PARA...MADパラメータ
  ''                  MCJ_PARA...MCJパラメータ
  ''   引数：False... 異常終了
  ''==============================================================================
  Public Function MSD_RecvParasForMoas(ByRef Paras() As Glb0.Para, ByVal ParaType As Integer) As Boolean
    ' The result starts at False, but only a failed read on model 25 or 26 leaves it there.
    MSD_RecvParasForMoas = False

    ' Under protocol 1 or for other models nothing is read and True is returned. Most functions
    ' here return False under protocol 1 instead.
    If GLB_Protocol <> 1 Then

      Select Case GLB_Model
        Case 25, 26
          If (Not MSDA_RecvParasForMoas(Paras, ParaType)) Then
            Exit Function
          End If

        Case Else

      End Select

    End If
    ' Success is reported when the read succeeded or when nothing needed reading.
    MSD_RecvParasForMoas = True

  End Function

  ''==============================================================================
  ''   機能：パラメータの送信
  ''   引数：Paras ...送信パラメータセット
  ''        Paras.Length...送信パラメータ数
  ''        paraType ...送信パラメータタイプ
  ''                  MCG_PARA...MCGパラメータ
  ''                  MCD_PARA...MCDパラメータ
  ''                  MCI_PARA...MCIパラメータ(MCI1, MCI2の各パラメータのみ）
  ''                  LAPPTH_PARA...10-11 ～ 10-15,10-0,10-1,10-1E,10-1F,10-2E,10-2F
  ''                  DIS_PARA...MADパラメータ
  ''                  MCJ_PARA...MCJパラメータ
  ''   引数：False... 異常終了
  ''==============================================================================
  Public Function MSD_SendParasForMoas(ByRef Paras() As Para, ByVal paraType As Integer) As Boolean
    ' This follows the same rule as MSD_RecvParasForMoas: True unless the send on model 25 or 26
    ' fails.
    MSD_SendParasForMoas = False

    ' Protocol 1 skips sending and still reaches the True assignment.
    If GLB_Protocol <> 1 Then

      Select Case GLB_Model
        Case 25, 26
          If (Not MSDA_SendParasForMoas(Paras, paraType)) Then
            Exit Function
          End If

        Case Else

      End Select

    End If
    MSD_SendParasForMoas = True

  End Function

End Module
End Namespace
