' Builds a panel of four selectable choices, each a radio button with a picture, for the wizard
' panel whose number is passed to the constructor. The constructor stores that number,
' SetPanelDefine picks the image files for it, InitControl gathers the buttons and pictures into
' parallel arrays, and SetDefine fills in captions and images from the global wizard string table.
' If any step fails, tlpStep is hidden. At run time, clicking a picture checks its button, and
' checking a button records its index in m_SelectNo and raises SelectChanged. Loaded images are
' released when the control is disposed.
Namespace Project1
Public Class UscSel4

    Private m_PanelNo As Integer                'パネル番号
    Private m_SelectNo As Integer               '選択番号

    ' コンストラクタ
    Public Sub New(ByRef no As Integer, ByRef fOnline As Boolean)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Dim fInit As Boolean = False

        ' パネル番号の記憶
        m_PanelNo = no

        ' InitControl and SetDefine run only for panel numbers that SetPanelDefine accepts; for
        ' any other number fInit stays False.
        If SetPanelDefine() = True Then

            ' コントロール初期化
            InitControl()

            ' ラジオボタンのテキスト表示、イメージの取り込み
            fInit = SetDefine()

        End If

        ' The step layout is hidden when the panel number is unknown, when no string definition is
        ' found, or when loading throws.
        If fInit = False Then
            tlpStep.Visible = False
        End If


    End Sub

    ' コントロール初期化
    Private Sub InitControl()
        ' ラジオボタン、イメージ表示用Pictureboxコントロールの取得
        rbl = New RadioButton() {RadioButton1, RadioButton2, RadioButton3, RadioButton4}
        ' The same index in rbl and pbl refers to the same choice; the click handlers and the
        ' disposal handler depend on this pairing.
        pbl = New PictureBox() {PictureBox1, PictureBox2, PictureBox3, PictureBox4}

        ' 有効項目の最大インデックス
        m_memmax = rbl.Length - 1

    End Sub

    ' パネル定義設定部
    Private Function SetPanelDefine() As Boolean
        Dim f As Boolean = False

        ' Only panels 0, 1, 7 and 18 are accepted; for example, 5 exits with a False result and
        ' leaves ImageName unset.
        Select Case m_PanelNo

            Case 1                   ' 0x01 NETIF/Conf/Cmd.Mod

                ImageName = New String() {"ConMod1.png", "ConMod2.png", "ConMod3.png", "ConMod4.png"}

            Case 7                   ' 0x07 Vel/FbOut/ComSel

                ImageName = New String() {"VelComSel1.png", "VelComSel2.png", "VelComSel3.png", "VelComSel4.png"}

            Case 0, 18               ' パラメータ読込元 / ウィザード終了（UscSelPara, UscWizFin：画像なし）
                ImageName = New String() {"", "", "", ""}

            Case Else
                Exit Function
        End Select

        f = True

        Return f

    End Function

    ' 定義設定
    ' 機能説明  ラジオボタン文字列の設定、イメージの取り込みを行う。
    '
    ' 返り値  True  : 正常終了
    '       　False : 異常終了
    Private Function SetDefine() As Boolean

        ' タイトル、ラジオボタン表示文字列
        Dim pn, i As Integer
        pn = -1

        SetDefine = False

        Try
            Dim filepath As String

            ' 文字列定義の検索
            For i = 0 To GLB_WizardStringCount - 1
                ' The first table entry with a matching p_no wins, and any later duplicates are
                ' ignored.
                If GLB_WizardString(i).p_no = m_PanelNo Then
                    pn = i
                    Exit For
                End If
            Next i

            ' Exit Try leaves SetDefine False, so the constructor hides tlpStep.
            If pn < 0 Then
                Exit Try
            End If

            ' ラジオボタン文字列の設定
            For i = 0 To m_memmax
                rbl(i).Text = GLB_WizardString(pn).sel_name(i)

                If rbl(i).Text = "" Then
                    ' Hiding the container also makes the button report Visible False, so
                    ' RadioButton_Checked will not select this choice.
                    rbl(i).Parent.Visible = False
                Else
                    ' イメージの取り込み
                    filepath = GLB_GetImgFilePath(ImageName(i))
                    ' An image is loaded only when GLB_GetImgFilePath returns a non-empty path.
                    If filepath <> "" Then
                        ' Image.FromFile keeps the file open until the image is disposed, which
                        ' happens in UscSel4_Disposed.
                        pbl(i).Image = Image.FromFile(filepath)
                    End If
                End If
            Next i

            ' 初期化済み
            SetDefine = True

        Catch ex As Exception
            ' The error is logged, and SetDefine stays False even if some captions were already
            ' set.
            System.Diagnostics.Trace.TraceError(ex.ToString())
        End Try

    End Function

    'オンライン時のモニタ
    Sub Monitor(ByRef fOnline As Boolean)

    End Sub


    ' ラジオボタン操作
    Public Sub RadioButton_Checked(ByRef index As Integer)

        ' An index of 5, a hidden target, or arrays that were never built all fall back to the
        ' first button, if it is visible.
        If rbl IsNot Nothing AndAlso index >= 0 AndAlso index <= m_memmax AndAlso rbl(index).Visible = True Then
            rbl(index).Checked = True
        Else
            If RadioButton1.Visible = True Then RadioButton1.Checked = True
        End If

    End Sub

    ' セレクトデリゲート(Eventを送る)
    Public Delegate Sub SelectChangedEventHandler(ByVal panel_no As Integer)
    ''' <summary>
    ''' The event carries the panel number, not the choice; handlers read SelectNo for the selected
    ''' index.
    ''' </summary>
    Public Event SelectChanged As SelectChangedEventHandler

    Public ReadOnly Property PanelNo() As Integer
        Get
            PanelNo = m_PanelNo
        End Get
    End Property

    Public ReadOnly Property SelectNo() As Integer
        Get
            SelectNo = m_SelectNo
        End Get
    End Property

    Private rbl() As RadioButton
    Private pbl() As PictureBox
    Private m_memmax As Integer
    Private ImageName() As String

    Private Sub RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged, RadioButton4.CheckedChanged, RadioButton3.CheckedChanged, RadioButton1.CheckedChanged
        Dim rb As RadioButton = TryCast(sender, RadioButton)

        ' 変更されたRadioButtonオブジェクトの取得
        If rb IsNot Nothing Then
            ' Unchecking also raises CheckedChanged, so only the newly checked button does the
            ' update.
            If rb.Checked Then
                ' セレクト選択変更処理
                Dim i As Integer
                Dim fSelect As Boolean

                For i = 0 To m_memmax
                    fSelect = rb.Equals(rbl(i))
                    uty.UTY_ChangeControlColor(rbl(i), fSelect)

                    If fSelect = True Then
                        m_SelectNo = i
                    Else
                        ' Unchecking the others explicitly keeps exactly one choice checked,
                        ' however the buttons are grouped in containers.
                        rbl(i).Checked = False
                    End If
                Next i

                ' セレクト変更イベント発生
                RaiseEvent SelectChanged(m_PanelNo)
            End If

        End If
    End Sub

    '   ラジオボタン動作
    Private Sub PictureBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click, PictureBox2.Click, PictureBox3.Click, PictureBox4.Click
        Dim pb As PictureBox = TryCast(sender, PictureBox)

        If pb IsNot Nothing Then

            Dim i As Integer
            For i = 0 To m_memmax
                If pb.Equals(pbl(i)) Then
                    ' Checking the button fires RadioButton_CheckedChanged, which updates SelectNo
                    ' and raises the event.
                    rbl(i).Checked = True
                    Exit Sub
                End If
            Next
        End If

    End Sub

    ' 破棄時にイメージを解放する
    Private Sub UscSel4_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' pbl is Nothing when InitControl never ran because the panel number was unknown.
        If pbl Is Nothing Then Exit Sub
        For Each pb As PictureBox In pbl
            If pb IsNot Nothing AndAlso pb.Image IsNot Nothing Then
                pb.Image.Dispose()
            End If
        Next
    End Sub

End Class
End Namespace
