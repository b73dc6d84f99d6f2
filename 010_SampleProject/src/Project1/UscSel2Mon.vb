' A user control that offers two choices for one wizard panel, each as a radio button with a
' picture. The constructor stores the panel number and picks that panel's images. It then builds
' the parallel control arrays and fills the labels, images and monitor details from global tables,
' in that order, because each step needs the one before. After that, Monitor refreshes the live
' value on each call. Picking a radio button or clicking its picture makes it the only selection,
' records its index and raises SelectChanged.
Namespace Project1
Public Class UscSel2Mon
    Private m_PanelNo As Integer                        ' パネル番号
    Private m_SelectNo As Integer                       ' 選択されているインデックス
    Public ReadOnly Property PanelNo() As Integer       ' パネル番号
        Get
            Return (m_PanelNo)
        End Get
    End Property
    Public ReadOnly Property SelectNo() As Integer      ' 選択されているインデックス
        Get
            Return (m_SelectNo)
        End Get
    End Property
    ''' <summary>
    ''' Raised once for each new selection, carrying this control's panel number rather than the
    ''' chosen index, which callers read from SelectNo.
    ''' </summary>
    Public Event SelectChanged(ByVal panel_no As Integer)     ' 設定変更(選択)

    ''' <summary>
    ''' rbl and pbl are parallel: the same index names the radio button and its picture.
    ''' </summary>
    Private rbl() As RadioButton
    Private pbl() As PictureBox
    Private m_memmax As Integer
    Private ImageName() As String
    ''' <summary>
    ''' Index into GLB_Amplifier for the live value; SetDefine sets it to -1 when the panel has no
    ''' monitor entry.
    ''' </summary>
    Private MonNo As Integer                            ' モニタ番号

    ' ◆◆◆◆◆ 初期設定 ◆◆◆◆◆
    Private Sub InitControl()
        rbl = {RadioButton1, RadioButton2}
        pbl = {PictureBox1, PictureBox2}
        ' Last valid index, used as the inclusive loop bound everywhere (1 for two buttons).
        m_memmax = rbl.Length - 1
    End Sub

    ' ◆◆◆◆◆ パネルの定義 ◆◆◆◆◆
    Private Function SetPanelDefine() As Boolean

        ' Any panel number other than 2 or 4 returns False and leaves ImageName unset, so the
        ' constructor skips InitControl and SetDefine.
        SetPanelDefine = False

        Select Case m_PanelNo
            Case 2                                          ' 回転方向の設定
                ImageName = {"RotDir1.png", "RotDir2.png"}
            Case 4                                          ' 入力指令パルス形態
                ImageName = {"PulComIn1.png", "PulComIn2.png"}
            Case Else
                Exit Function
        End Select

        SetPanelDefine = True

    End Function


    ' ========================================================================================
    '   機能： コンストラクタ
    '   入力： no - パネル番号
    '   戻値： なし
    ' ========================================================================================
    Public Sub New(ByRef no As Integer, ByRef fOnline As Boolean)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Dim fSetName As Boolean = False

        ' Must be stored before SetPanelDefine, which selects the images by it.
        m_PanelNo = no

        ' パネルの定義
        If SetPanelDefine() Then
            ' 初期設定
            InitControl()

            ' 名称の設定
            fSetName = SetDefine()
        End If

        ' 名称の設定が成功した？
        If fSetName Then

            ' モニタの設定
            If (fOnline And (MonNo >= 0)) Then
                ' The monitor area shows only when the control starts online and a monitor entry
                ' was found.
                Panel4.Visible = True
            Else
                Panel4.Visible = False
            End If

        Else        ' 名称の設定が失敗した

            ' 非表示
            tlpStep.Visible = False

        End If


    End Sub

    ' ========================================================================================
    '   機能： パネル名称の設定
    '   形式： Private Function SetDefine() As Boolean
    '   引数： 
    '   戻値： [O] True:成功/False:失敗
    ' ========================================================================================
    Private Function SetDefine() As Boolean
        Dim i As Integer            ' カウンタ
        Dim ix1 As Integer = -1     ' 選択肢用インデックス
        Dim ix2 As Integer = -1     ' モニタ用インデックス
        Dim sPath As String         ' 画像用ファイルパス

        SetDefine = False

        Try

            ' 選択肢用のインデックスを取得
            For i = 0 To GLB_WizardStringCount - 1
                ' The first entry with this panel number wins; later duplicates are ignored.
                If GLB_WizardString(i).p_no = m_PanelNo Then
                    ix1 = i
                    Exit For
                End If
            Next
            ' No matching entry returns False before any control is changed.
            If (ix1 < 0) Then Exit Function

            ' 表示名称設定
            For i = 0 To m_memmax
                ' ラジオボタン表記
                rbl(i).Text = GLB_WizardString(ix1).sel_name(i)
                If rbl(i).Text = "" Then                            ' 選択肢無し
                    ' An empty label hides the button's parent container, which also makes the
                    ' button report itself as not visible to RadioButton_Checked.
                    rbl(i).Parent.Visible = False
                End If
                ' 画像設定
                sPath = GLB_GetImgFilePath(ImageName(i))
                If (sPath <> "") Then
                    ' The image is copied into a new Bitmap so that the file is released when the
                    ' Using block disposes the loaded image.
                    Using img As Image = Image.FromFile(sPath)
                        pbl(i).Image = New Bitmap(img)
                    End Using
                End If
            Next
            ' After the loop, i is m_memmax + 1, so with two buttons the message comes from
            ' sel_name(2), the entry after the choices.
            lblMessage.Text = GLB_WizardString(ix1).sel_name(i)
            If lblMessage.Text = "" Then
                lblMessage.Visible = False
            End If

            ' モニタ用のインデックスを取得
            For i = 0 To GLB_WizardMonitorCount - 1
                If GLB_WizardMonitor(i).p_no = m_PanelNo Then
                    ix2 = i
                    Exit For
                End If
            Next
            ' モニタ情報が設定されている場合
            If (ix2 >= 0) Then
                ' モニタ番号を記憶
                MonNo = GLB_WizardMonitor(ix2).mon_no
                ' オンライン表示用
                lblMonInfo.Text = GLB_WizardMonitor(ix2).mon_info
                lblMonName.Text = GLB_WizardMonitor(ix2).mon_name
                lblMonTitle.Text = rm.GetString("FrmWizard_OnlineCheck_Text") ' "オンライン情報"
            Else
                ' -1 turns off both the monitor area and Monitor's value updates.
                MonNo = -1
            End If

            ' 終了
            SetDefine = True

        Catch ex As Exception
            ' Any exception is logged and the function returns False, so the constructor hides the
            ' panel.
            System.Diagnostics.Trace.TraceError(ex.ToString())
        End Try

    End Function

    ' ========================================================================================
    '   機能： モニタ処理
    '   入力： fOnline - オンライン時:True/オフライン時:False
    '   戻値： なし
    ' ========================================================================================
    Public Sub Monitor(ByRef fOnline As Boolean)

        ' パネル名称とモニタ番号が設定されている場合
        If (tlpStep.Visible = True) AndAlso (MonNo >= 0) Then
            ' オンライン
            If (fOnline = True) Then
                ' モニタを表示
                lblMonVal.Text = GLB_Amplifier(MonNo).Value
            End If

            ' 表示切換(オンライン/オフライン)
            If (Panel4.Visible <> fOnline) Then
                ' Visibility is changed and redrawn only when the online state actually differs
                ' from what is shown.
                Panel4.Visible = fOnline
                Panel4.Refresh()
            End If
        End If

    End Sub

    ' ***************************************************************************************
    ' 機能：ラジオボタンのチェック処理
    ' 引数：index - [I]インデックス
    ' 戻値：無し
    ' ***************************************************************************************
    Public Sub RadioButton_Checked(ByRef index As Integer)
        ' インデックスの確認
        If ((index <= m_memmax) AndAlso (rbl(index).Visible = True)) Then
            ' 対象ラジオボタンの設定
            rbl(index).Checked = True
        Else
            ' 先頭ラジオボタンの設定
            If (RadioButton1.Visible = True) Then
                ' Fallback when the index is above m_memmax or the target is hidden. For example,
                ' index 3 checks RadioButton1, but only if RadioButton1 is itself visible.
                RadioButton1.Checked = True
            End If
        End If
    End Sub

    ' ***************************************************************************************
    ' 機能：ラジオボタンのチェックイベント処理 
    ' 引数：sender - [I]発行元オブジェクト
    ' 　　：e      - [I]イベントパラメータ
    ' 戻値：無し
    ' ***************************************************************************************
    Private Sub RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged, RadioButton1.CheckedChanged
        Dim rb As RadioButton = TryCast(sender, RadioButton)
        If rb IsNot Nothing Then
            ' CheckedChanged also fires when a button is unchecked; only the newly checked button
            ' does the work.
            If (rb.Checked = True) Then
                ' 他選択肢の更新
                Dim i As Integer
                Dim f As Boolean
                For i = 0 To m_memmax
                    ' The loop colors every button, highlighting only the sender.
                    f = rb.Equals(rbl(i))
                    UTY_ChangeControlColor(rbl(i), f)
                    If (f = True) Then
                        m_SelectNo = i
                    Else
                        ' Clears every other button in the array, whatever container it is in. The
                        ' CheckedChanged this causes is ignored by the check above.
                        rbl(i).Checked = False
                    End If
                Next

                RaiseEvent SelectChanged(m_PanelNo)
            End If
        End If
    End Sub

    ' ***************************************************************************************
    ' 機能：ピクチャーイベント処理 
    ' 引数：sender - [I]発行元オブジェクト
    ' 　　：e      - [I]イベントパラメータ
    ' 戻値：無し
    ' ***************************************************************************************
    Private Sub PictureBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox2.Click, PictureBox1.Click
        Dim pb As PictureBox = TryCast(sender, PictureBox)
        If pb IsNot Nothing Then

            ' 対象ピクチャーボックスの確認
            Dim ix As Integer
            For ix = 0 To m_memmax
                ' A picture is matched to its radio button by index. Checking that button then
                ' runs RadioButton_CheckedChanged, which records the index and raises the event.
                If (pb.Equals(pbl(ix)) = True) Then
                    ' 対象ラジオボタンの設定
                    rbl(ix).Checked = True
                    Exit For
                End If
            Next
        End If
    End Sub

End Class
End Namespace
