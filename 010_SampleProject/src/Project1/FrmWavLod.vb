' Shows a modal dialog that asks which parts of a waveform file to load and returns the choice as
' one keyword string. Exec sets the title, enables and pre-checks the four load-mode boxes
' according to the file extension, then blocks on ShowDialog and returns PVT_LoadItem. While the
' dialog is open, CmdOk_Click builds that string from the normal or the reference box set, chosen
' by ChkReference, and CmdCancel_Click resets it to "cancel". For position-response files,
' CheckOpenParameter offers the parameter option only when none of a fixed list of other forms is
' loaded.
Namespace Project1
Friend Class FrmWavLod
    '********************************************************************************
    '   波形データ読み込み
    '
    '   ファイル名: FrmWavLod.frm
    '   作成日  : 12/05/16 MS4000ソースを移植
    '   変更履歴: 
    '********************************************************************************
    Private PVT_LoadItem As String          '読み込み対象
    ''' <summary>
    ''' Declared with upper bound 4, giving five slots; the constructor fills indices 0 to 3, which
    ''' CmdOk_Click reads as result, condition, reference and parameter in that order.
    ''' </summary>
    Public ChkLoadMode(4) As CheckBox
    Public ChkRefLoadMode(4) As CheckBox


    Public Sub New()
        MyBase.New()

        'この呼び出しはデザイナーで必要です。
        InitializeComponent()

        '初期化を InitializeComponent() 呼び出しの後で追加します。
        ChkLoadMode(0) = _ChkLoadMode_0
        ChkLoadMode(1) = _ChkLoadMode_1
        ChkLoadMode(2) = _ChkLoadMode_2
        ChkLoadMode(3) = _ChkLoadMode_3

        ' The reference-mode boxes use the same index order. Exec never changes them, so they keep
        ' their designer state.
        ChkRefLoadMode(0) = _ChkRefLoadMode_0
        ChkRefLoadMode(1) = _ChkRefLoadMode_1
        ChkRefLoadMode(2) = _ChkRefLoadMode_2
        ChkRefLoadMode(3) = _ChkRefLoadMode_3

        Me.Font = AppFonts.MiddleFont(False)
    End Sub

    '****************************************************************
    '   関数名  : Exec
    '
    '   機能    :　読み込み対象の選択
    '
    '   引数    : FileName  : ファイル名  (I/O)
    '             Caption   : タイトル名  (I)
    '
    '   返り値  : 読み込み対象
    '****************************************************************
    Public Function Exec(ByRef FileName As String, ByRef Caption As String, _
                                                    ByVal fChkReference As Boolean) As String
        Dim Ext As String

        Me.Text = Caption

        ' Takes the last four characters in lower case, so "data.WGD5" gives "wgd5". For an
        ' extension that matches no Case, the boxes keep whatever state they already had.
        Ext = LCase(Microsoft.VisualBasic.Right(FileName, 4))
        Select Case Ext
            ' Only the condition option can be loaded here: it is forced checked and is the only
            ' enabled box, and reference mode is disabled whatever fChkReference says.
            Case "wgc5", "wgc6"
                '--------------------------------------
                '更新ファイルなし
                '　※条件、リファレンスは更新が含まれる
                '--------------------------------------
                Me.ChkReference.Enabled = False

                ChkLoadMode(0).Enabled = False
                ChkLoadMode(1).Enabled = True
                ChkLoadMode(2).Enabled = False
                ChkLoadMode(3).Enabled = False

                ChkLoadMode(0).CheckState = System.Windows.Forms.CheckState.Unchecked
                ChkLoadMode(1).CheckState = System.Windows.Forms.CheckState.Checked
                ChkLoadMode(2).CheckState = System.Windows.Forms.CheckState.Unchecked
                ChkLoadMode(3).CheckState = System.Windows.Forms.CheckState.Unchecked
            ' Result, condition and reference are offered and pre-checked. The parameter box is
            ' disabled and unchecked, and reference mode follows the caller's flag.
            Case "wgd5", "wgd6"
                '--------------------------------------
                '速度応答ファイル
                '--------------------------------------
                Me.ChkReference.Enabled = fChkReference

                ChkLoadMode(0).Enabled = True
                ChkLoadMode(1).Enabled = True
                ChkLoadMode(2).Enabled = True
                ChkLoadMode(3).Enabled = False

                ChkLoadMode(0).CheckState = System.Windows.Forms.CheckState.Checked
                ChkLoadMode(1).CheckState = System.Windows.Forms.CheckState.Checked
                ChkLoadMode(2).CheckState = System.Windows.Forms.CheckState.Checked
                ChkLoadMode(3).CheckState = System.Windows.Forms.CheckState.Unchecked
            Case "wgp5", "wgp6"
                '-----------------------------------------------
                '位置応答ファイル
                ' パラメータが更新できない場合は読み込まない。
                '-----------------------------------------------
                '前日追加  $1-1
                Me.ChkReference.Enabled = fChkReference

                ChkLoadMode(0).Enabled = True
                ChkLoadMode(1).Enabled = True
                ChkLoadMode(2).Enabled = True

                ChkLoadMode(0).CheckState = System.Windows.Forms.CheckState.Checked
                ChkLoadMode(1).CheckState = System.Windows.Forms.CheckState.Checked
                ChkLoadMode(2).CheckState = System.Windows.Forms.CheckState.Checked

                ' The parameter box is enabled and pre-checked only when CheckOpenParameter
                ' reports that parameters may be updated.
                If CheckOpenParameter() = False Then
                    'パラメータの更新が認められない場合
                    ChkLoadMode(3).Enabled = False
                    ChkLoadMode(3).CheckState = System.Windows.Forms.CheckState.Unchecked
                Else
                    ChkLoadMode(3).Enabled = True
                    ChkLoadMode(3).CheckState = System.Windows.Forms.CheckState.Checked
                End If
        End Select

        ' Reset before every show so a result from an earlier Exec cannot carry over. Only
        ' CmdOk_Click and CmdCancel_Click change it while the dialog is open.
        PVT_LoadItem = "cancel"
        Me.ShowDialog()


        ' ShowDialog blocks, so this runs only after the form has closed and returns whatever the
        ' buttons left in PVT_LoadItem.
        Exec = PVT_LoadItem

    End Function

    '********************************************************************************
    '   関数名：CheckOpenParameter()
    '
    '   機能　：パラメータ更新可能かonlineの状態を返す
    '
    '   引数　:なし
    '
    '   返り値 :Boolean型(True or False)
    '               Ture    ：パラメータ更新可能onlineの場合
    '               False   ：パラメータ更新不可
    '********************************************************************************
    Private Function CheckOpenParameter() As Boolean
        Dim FormName As String

        ' Each Exit Function below returns this False. Reaching the last line is the only way to
        ' get True.
        CheckOpenParameter = False      'Falseで初期化

        FormName = "FrmGadj"
        If UTY_IsLoad(FormName) = True Then Exit Function
        FormName = "FrmFitGain"
        If UTY_IsLoad(FormName) = True Then Exit Function
        FormName = "FrmFitGain2Load"
        If UTY_IsLoad(FormName) = True Then Exit Function
        FormName = "FrmObjectMonitor"
        If UTY_IsLoad(FormName) = True Then Exit Function
        FormName = "FrmBlockEditor"
        If UTY_IsLoad(FormName) = True Then Exit Function

        ' The extra forms that block updates depend on the mode: under RS232C communication FrmFft
        ' blocks. Otherwise FrmFitGain2 and FrmFitGain2Result block, but only when GLB_UserLevel
        ' is below 2.
        If GLB_ComEnable = Glb0.EnumComEnable.UseRs232C Then
            'オフライン
            FormName = "FrmFft"
            If UTY_IsLoad(FormName) = True Then Exit Function
        Else
            'オンライン
            If GLB_UserLevel < 2 Then
                FormName = "FrmFitGain2"
                If UTY_IsLoad(FormName) = True Then Exit Function
                FormName = "FrmFitGain2Result"
                If UTY_IsLoad(FormName) = True Then Exit Function
            End If
        End If
        CheckOpenParameter = True       'パラメータ更新可能な場合
    End Function

    ''' <summary>
    ''' When result (index 0) is checked, condition (index 1) is forced checked and locked.
    ''' Otherwise condition is unlocked but keeps its current state. Index is not used.
    ''' </summary>
    Private Sub xxChkLoadMode_Click(ByRef Index As Short)
        If ChkLoadMode(0).CheckState = System.Windows.Forms.CheckState.Checked Then
            ChkLoadMode(1).CheckState = System.Windows.Forms.CheckState.Checked
            ChkLoadMode(1).Enabled = False
        Else
            ChkLoadMode(1).Enabled = True
        End If
    End Sub

    Private Sub ChkReference_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkReference.CheckStateChanged

        '選択条件のチェックボックスが選択されているときの処理
        FraMeasure.Visible = Not (ChkReference.CheckState = System.Windows.Forms.CheckState.Checked)
        ' The two frames are placed on the same spot in FrmWavLod_Load, so exactly one box set is
        ' visible at a time.
        FraReference.Visible = Not FraMeasure.Visible

    End Sub

    '---------------------------------
    '閉じて、キャンセル（展開しない）
    '---------------------------------
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        PVT_LoadItem = "cancel"
        Me.Close()
    End Sub

    '---------------------------------
    '閉じて、選択結果の返却
    '---------------------------------
    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
        ' Keywords are appended in fixed order, and a box counts unless it is Unchecked, so
        ' Indeterminate also selects. Example: reference checked with ref boxes 0 and 2 set gives
        ' "torefresultreference". Normal mode with boxes 0 and 1 set gives "resultcondition".
        PVT_LoadItem = ""

        If ChkReference.CheckState = System.Windows.Forms.CheckState.Checked Then
            'リファレンスの場合
            PVT_LoadItem = PVT_LoadItem & "toref"
            If ChkRefLoadMode(0).CheckState <> System.Windows.Forms.CheckState.Unchecked Then
                PVT_LoadItem = PVT_LoadItem & "result"
            End If
            If ChkRefLoadMode(1).CheckState <> System.Windows.Forms.CheckState.Unchecked Then
                PVT_LoadItem = PVT_LoadItem & "condition"
            End If
            If ChkRefLoadMode(2).CheckState <> System.Windows.Forms.CheckState.Unchecked Then
                PVT_LoadItem = PVT_LoadItem & "reference"
            End If
            If ChkRefLoadMode(3).CheckState <> System.Windows.Forms.CheckState.Unchecked Then
                PVT_LoadItem = PVT_LoadItem & "parameter"
            End If
        Else
            If ChkLoadMode(0).CheckState <> System.Windows.Forms.CheckState.Unchecked Then
                PVT_LoadItem = PVT_LoadItem & "result"
            End If
            If ChkLoadMode(1).CheckState <> System.Windows.Forms.CheckState.Unchecked Then
                PVT_LoadItem = PVT_LoadItem & "condition"
            End If
            If ChkLoadMode(2).CheckState <> System.Windows.Forms.CheckState.Unchecked Then
                PVT_LoadItem = PVT_LoadItem & "reference"
            End If
            If ChkLoadMode(3).CheckState <> System.Windows.Forms.CheckState.Unchecked Then
                PVT_LoadItem = PVT_LoadItem & "parameter"
            End If
        End If

        ' In reference mode the string starts with "toref", so "toref" alone means nothing was
        ' chosen.
        If PVT_LoadItem = "" OrElse PVT_LoadItem = "toref" Then
            'なにも選択されてない場合のメッセージの表示
            MsgBox(rm.GetString("FrmWavLod_FrmWavLod_CmdOk_Click_ReadItem").ToString, (MsgBoxStyle.OkOnly), rm.GetString("FrmWavLod_FrmWavLod_CmdOk_Click_ReadGra").ToString)

        Else
            ' The form closes only when at least one item was chosen. Otherwise the message is
            ' shown and the dialog stays open for another try.
            Me.Close()
        End If
    End Sub

    Private Sub FrmWavLod_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        '---------------------
        '初期設定
        '---------------------
        Me.Icon = CType(rm.GetObject("IcoPANATERM"), System.Drawing.Icon)

        ' Scrolling is turned on only when AutoScrolEnable approves this form by name and type.
        If AutoScrolEnable(Me.Name, Me.GetType) = True Then
            Me.AutoScroll = True
        End If


        ' The height is fixed at 220, and FraReference is moved onto FraMeasure so
        ' ChkReference_CheckStateChanged swaps them in place.
        Me.Height = 220
        '2006.11.17 レイアウト変更
        FraReference.Left = FraMeasure.Left
        FraReference.Top = FraMeasure.Top
    End Sub

    '2006.12.08
    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        'INVALIDなコントロール上にマウスを持っていった時に InitialDelay が有効になる問題への対応
        Try
            ' If the associated window cannot be cast to Control, the exception is swallowed and
            ' the tooltip shows normally.
            If CType(e.AssociatedWindow, System.Windows.Forms.Control).Enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
