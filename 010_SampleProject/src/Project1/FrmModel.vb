' Shows a modal dialog that lists the models in the global model table whose type name equals
' TypeName_Renamed, and stores the chosen model name globally when OK is pressed. A caller sets
' TypeName_Renamed and then calls Exec. The Load handler fills List1 and fills List1_SelectIndex
' in the same order, so each row maps back to its table index. On OK the model name is saved and
' matched against the frame-type table, the COM settings are cleared, the port is closed and the
' dialog result becomes OK. Keystrokes on either button also feed a seven-character buffer that
' can change the global user level.
Option Strict Off
Option Explicit On
Namespace Project1
Friend Class FrmModel
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Must be set before the form loads, because Load filters the models by it and puts it at the
    ''' start of the title.
    ''' </summary>
    Public TypeName_Renamed As String '//NT8用
    Private PVT_Port As Short       'COMボートファイルから取得した値
    Private PVT_Baud As Integer     'COMボートファイルから取得した値
    ''' <summary>
    ''' For each List1 row, in the same order, holds that model's index in GLB_DefModel; it is
    ''' cleared and refilled together with List1.
    ''' </summary>
    Dim List1_SelectIndex As New List(Of Short)
    '///////////////////////////////////////////////////////
    '機能     :   機種選択画面起動
    '返り値   :   TRUE -  正常終了
    '           FALSE - エラー終了
    '機能説明 :   
    '備考     :  
    '///////////////////////////////////////////////////////
    Function Exec() As Boolean
        ' Returns True only when the dialog closed with OK, which only CmdOk_Click sets; Cancel or
        ' the window's close box leave False. The form is disposed after it is shown.
        Exec = False
        Me.Enabled = True
        Me.ShowDialog()
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            Exec = True
        End If
        MyBase.Dispose()
    End Function
    '///////////////////////////////////////////////////////
    '機能     :   キー入力チェック
    '//
    '返り値   :   なし
    '機能説明 :
    '備考     :
    '///////////////////////////////////////////////////////
    Private Sub CmdOK_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CmdOK.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Static bz As String

        ' The static buffer persists between keystrokes and keeps only the last seven characters,
        ' so a code matches whenever its final key arrives, even after earlier stray keys.
        bz = Microsoft.VisualBasic.Right(bz & Chr(KeyAscii), 7)
        ' A match sets GLB_UserLevel to 2, 3 or 1, tells the user, and empties the buffer so the
        ' same trailing characters cannot match again on the next key.
        Select Case bz
            Case "3470448"
                '内部保守モード
                GLB_UserLevel = 2
                MsgBox(rm.GetString("ModeInternal").ToString(), , rm.GetString("ModeSetting").ToString())
                bz = ""
            Case "0598292"
                '製造モード
                GLB_UserLevel = 3
                MsgBox(rm.GetString("ModeSE").ToString(), , rm.GetString("ModeSetting").ToString())
                bz = ""
            Case "0000000"
                '一般モード
                GLB_UserLevel = 1
                MsgBox(rm.GetString("ModeNormal").ToString(), , rm.GetString("ModeSetting").ToString())
                bz = ""
            Case Else
        End Select
        ' The character is written back unchanged; only a zero code marks the key as handled.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub CmdCancel_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CmdCancel.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Forwards the key to the OK handler so both buttons share one buffer; a new event-args
        ' object is passed, so nothing the OK handler does affects this event.
        CmdOK_KeyPress(CmdOK, New System.Windows.Forms.KeyPressEventArgs(Chr(KeyAscii)))

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    '///////////////////////////////////////////////////////
    '機能     :   強調プルダウンの初期化
    '返り値   :   なし
    '機能説明 :
    '備考     :
    '///////////////////////////////////////////////////////
    Private Sub FrmModel_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Object

        '言語リソースの取得
        Me.Icon = CType(rm.GetObject("IcoPANATERM"), System.Drawing.Icon)
        Me.Font = AppFonts.MiddleFont(False)

        '画面サイズを取得し、スクロールバーを設定する
        If AutoScrolEnable(Me.Name, Me.GetType) Then Me.AutoScroll = True
        List1.Items.Clear()
        List1_SelectIndex.Clear()
        ' Example: if table entries 0, 3 and 4 have the matching type, List1 shows three names and
        ' List1_SelectIndex holds 0, 3, 4.
        For i = 0 To GLB_DefModelCnt - 1
            If GLB_DefModel(i).TypeName_Renamed = TypeName_Renamed Then
                List1.Items.Add(UTY_AstToNul(GLB_DefModel(i).ModelName))
                List1_SelectIndex.Add(i)
            End If
        Next
        ' Selects the first row so OK works without a click; an empty list leaves SelectedIndex at
        ' -1.
        If List1.Items.Count <> 0 Then List1.SelectedIndex = 0

        Me.Text = UTY_AstToNul(TypeName_Renamed) & rm.GetString("FrmModel_FrmModel_FrmModel_Load_Select").ToString()
    End Sub

    '///////////////////////////////////////////////////////
    '機能     :   プロトコルの取得
    '返り値   :   なし
    '機能説明 :
    '備考     :
    '///////////////////////////////////////////////////////
    Private Function GetProt(ByRef Model As Short) As Short
        '2009.02
        Select Case Model
            ' Codes outside both groups leave the function's default of 0.
            Case 10, 11, 12
                GetProt = 1
            Case 20, 21, 22, 23, 24, 25, 26
                GetProt = 5
            Case Else
        End Select
    End Function

    '///////////////////////////////////////////////////////
    '機能     :   OKボタン押し下げ
    '返り値   :   なし
    '機能説明 :
    '備考     :
    '///////////////////////////////////////////////////////
    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOK.Click
        Dim Fin As Boolean
        Fin = False
        Try
            ' Stays disabled only if the dialog completes; Finally re-enables it after the early
            ' exit for no selection and after any exception, which is discarded.
            Me.Enabled = False

            'モーターが選択されていない場合
            If List1.SelectedIndex = -1 Then
                MsgBox(rm.GetString("FrmModel_FrmModel_CmdOk_Click_SelectModel").ToString(), , rm.GetString("FrmModel_FrmModel_CmdOk_Click_SetModel").ToString())
                Exit Sub
            End If
            '機種名称をグローバルに保持
            GLB_KiSyuMei = GLB_DefModel(List1_SelectIndex(List1.SelectedIndex)).ModelName

            'フレームタイプのチェック
            GetFrameTypeCheck(GLB_KiSyuMei)

            'COMポート関連のクリア。
            com.GLB_Port = 0
            com.GLB_Baud = 0    '2009.02
            com.COM_Close()
            Panaterm.SetHeartBeat(False) ' the port is closed: no heartbeat writes "Connected"

            'メニューの初期化
            If UTY_IsLoad("FrmMenu") Then FrmMenu.SetEnable()

            ' Setting DialogResult before Close is what makes Exec return True.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Fin = True
            Me.Close()
        Catch ex As Exception
        Finally
            If Fin = False Then
                Me.Enabled = True
            End If
        End Try
    End Sub

    '///////////////////////////////////////////////////////
    '機能     :   キャンセルボタン押し下げ
    '返り値   :   なし
    '機能説明 :
    '備考     :
    '///////////////////////////////////////////////////////
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        ' Restores the series name held in GLB_oSeriesMei; the dialog result is not OK, so Exec
        ' returns False.
        GLB_SeriesMei = GLB_oSeriesMei
        Me.Close()
    End Sub

    Private Sub GetFrameTypeCheck(ByRef kishumei As String)
        Try
            ' Becomes True only if the table loads and no exception occurs, so callers can tell
            ' whether GLB_MatchFrame is meaningful.
            GLB_LoadFrameType = False
            '一覧表（FrameType.txt）が読み込めなければ、判定処理は行わない
            If FIL_LoadFrameType("FrameType") = False Then Exit Sub
            GLB_LoadFrameType = True

            'kishumeiは機種名称_ケーブル長 という文字列になっているので
            '_以降を取り除く
            Dim i As Short
            Dim sTmp As String = kishumei
            ' Example: "ABC_3m" becomes "ABC"; a name with no underscore is used whole.
            Dim sIdx As Integer = kishumei.IndexOf("_")
            If sIdx >= 0 Then
                sTmp = kishumei.Substring(0, sIdx)
            End If
            ' Clears the previous match, so a name that matches no entry leaves both globals
            ' reset.
            GLB_MatchFrame.Initialize()
            GLB_MatchFrameType.Initialize()
            For i = 0 To GLB_FrameTypeCnt - 1
                ' Each pattern is anchored only at the start, so it acts as a prefix match; the
                ' first matching entry in table order wins.
                If System.Text.RegularExpressions.Regex.IsMatch(sTmp, "^" & GLB_FrameType(i).regexp) Then
                    GLB_MatchFrame = GLB_FrameType(i)
                    GLB_MatchFrameType.SetAll()
                    Exit For
                End If
            Next
        Catch ex As Exception
            GLB_LoadFrameType = False
        End Try
    End Sub

End Class
End Namespace
