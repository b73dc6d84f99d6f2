' Shows a two-choice selection panel whose radio buttons, pictures, headers and messages are
' filled from the Glb0.GLB_FitGainStart entry whose p_no matches the panel number given to the
' constructor. The constructor builds parallel control arrays, picks image files for the panel
' number, then fills the controls; if either step fails the tlpStep layout is hidden. A choice
' made directly, by clicking its picture, or through RadioButton_Checked records its index in
' SelectNo and raises SelectChanged.
Namespace Project1
''' <summary>
''' パネル表示型選択モードフォーム
''' </summary>
''' <remarks></remarks>
Public Class UscSel2

    ''' <summary>
    ''' Lookup key into GLB_FitGainStart, also passed out with SelectChanged.
    ''' </summary>
    Private m_PanelNo As Integer
    ''' <summary>
    ''' Index of the last checked choice, 0 or 1; stays 0 until a button is checked.
    ''' </summary>
    Private m_SelectNo As Integer
    Public ReadOnly Property PanelNo() As Integer
        Get
            Return m_PanelNo
        End Get
    End Property
    Public ReadOnly Property SelectNo() As Integer
        Get
            Return m_SelectNo
        End Get
    End Property

    ''' <summary>
    ''' Carries the panel number, not the chosen index; handlers read SelectNo for that.
    ''' </summary>
    Public Event SelectChanged(ByVal panel_no As Integer)

    '自動整形設定--------------------------------------
    Private rbl() As RadioButton
    Private pbl() As PictureBox
    Private lblHeader() As Label
    Private lblMessage() As Label
    Private m_memmax As Integer
    Private ImageName() As String

    ''' <summary>
    ''' Parallel arrays, so index i names the same choice's button, picture, header and message in
    ''' every loop.
    ''' </summary>
    Private Sub InitControl()
        rbl = New RadioButton() {RadioButton1, RadioButton2}
        pbl = New PictureBox() {PictureBox1, PictureBox2}
        lblHeader = New Label() {lblHeader1, lblHeader2}
        lblMessage = New Label() {lblMessage1, lblMessage2}
        ' Last valid index, 1 for two buttons; every loop runs 0 To m_memmax.
        m_memmax = rbl.Length - 1
    End Sub

    ''' <summary>
    ''' Any panel number other than 0 or 2 returns False, so SetDefine is skipped and tlpStep is
    ''' hidden.
    ''' </summary>
    Private Function SetPanelDefine() As Boolean
        Dim ret As Boolean = False

        Select Case m_PanelNo
            Case 0
                ImageName = New String() {"SelMod1.png", "SelMod2.png"}
            Case 2
                ImageName = New String() {"SelAct1.png", "SelAct2.png"}
            Case Else
                Return ret
        End Select

        ret = True

        Return ret
    End Function

    '--------------------------------------------------
    Public Sub New(ByRef no As Integer, ByRef fOnline As Boolean)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加してください。

        Dim ret As Boolean = False

        Me.m_PanelNo = no

        InitControl()
        ' SetDefine reads ImageName, so it runs only after SetPanelDefine has set it.
        If SetPanelDefine() <> False Then
            ret = SetDefine()
        End If

        If ret = False Then
            Me.tlpStep.Visible = False
        End If

    End Sub

    '------------------------------------------------------------------------------------
    '   機能    : フォーム初期化処理
    '------------------------------------------------------------------------------------
    '   機能説明: データベースパラメータよりフォーム情報を取り出し、初期化処理を行う
    '         : 本メソッドはフォームのコンストラクタで実行する
    '------------------------------------------------------------------------------------
    '   戻り値  :   True  : 対象パネル有り
    '           :   Flase : 対象パネル無し
    '           :   例外発生時は、False
    '------------------------------------------------------------------------------------
    '   備  考  :
    '------------------------------------------------------------------------------------
    Private Function SetDefine() As Boolean
        Dim ret As Boolean
        Dim i As Integer
        Dim p As Integer = -1

        '例外処理開始
        ret = False

        Try

            Dim s As String

            'ループ最大数分が正しいソースになるよう設定する
            For i = 0 To Glb0.GLB_FitGainStartCount - 1
                ' The first matching entry wins; with no match p stays -1 and the method returns
                ' False.
                If Glb0.GLB_FitGainStart(i).p_no = m_PanelNo Then
                    p = i
                    Exit For
                End If
            Next i

            'パネル定義情報無し時終了
            If p < 0 Then
                Exit Try '終了
            End If

            'ラジオボタン表示テキスト生成（ラジオボタン及びパラメータ数分繰り返し）
            For i = 0 To m_memmax

                rbl(i).Text = Glb0.GLB_FitGainStart(p).Title(i)
                ' An empty title hides the whole container of that choice, and its picture is not
                ' loaded.
                If rbl(i).Text = "" Then
                    rbl(i).Parent.Visible = False

                Else
                    '画像設定
                    s = Glb0.GLB_GetImgFilePath(ImageName(i))
                    If s <> "" Then
                        ' An empty path leaves the picture blank. A copy is shown, so the file
                        ' is not kept open.
                        Using img As Image = System.Drawing.Image.FromFile(s)
                            pbl(i).Image = New Bitmap(img)
                        End Using
                    End If
                End If

                '表題設定
                lblHeader(i).Text = Glb0.GLB_FitGainStart(p).Header(i)
                ' An empty header hides only its label; the choice itself stays shown.
                If lblHeader(i).Text = "" Then
                    lblHeader(i).Visible = False
                End If

                '説明文設定
                lblMessage(i).Text = Glb0.GLB_FitGainStart(p).Message(i)

            Next i

            ' Reached only when a matching entry was found and every control was filled; an
            ' exception part way leaves earlier controls set and returns False.
            ret = True

        Catch ex As Exception
            System.Diagnostics.Trace.TraceError(ex.ToString())
        End Try

        Return ret

    End Function

    Public Sub Monitor(ByRef fOnline As Boolean)
    End Sub

    ''' <summary>
    ''' Falls back to the first button when index is out of range or that choice is not visible;
    ''' e.g. index 5 exceeds m_memmax 1, so RadioButton1 is checked if visible.
    ''' </summary>
    Public Sub RadioButton_Checked(ByRef index As Integer)

        If index <= m_memmax Then
            If rbl(index).Visible = True Then
                rbl(index).Checked = True
                Exit Sub
            End If
        End If

        If RadioButton1.Visible = True Then
            RadioButton1.Checked = True
        End If

    End Sub

    ' ラジオボタン制御
    '---------------------------------------------------------------
    Private Sub RadioButton_CheckedChanged(ByVal sender As Object, _
                                           ByVal e As System.EventArgs) _
                                           Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged 'RadioButton2 Handles 文追記
        Dim rb As RadioButton = TryCast(sender, RadioButton)
        Dim i As Integer
        Dim s As Boolean

        If Not rb Is Nothing Then
            ' Only the newly checked button acts; clearing the others below raises this handler
            ' again with Checked False, which does nothing.
            If rb.Checked = True Then
                For i = 0 To m_memmax
                    s = rb.Equals(rbl(i))
                    UTY_ChangeControlColor(rbl(i), s)
                    If s = True Then
                        m_SelectNo = i
                    Else
                        ' The other buttons are cleared here so only one choice stays checked.
                        rbl(i).Checked = False
                    End If
                Next
                ' Raised once per selection, after SelectNo and the colours are updated.
                RaiseEvent SelectChanged(m_PanelNo)
            End If
        End If

    End Sub

    ' picturebox制御
    '---------------------------------------------------------------
    Private Sub PictureBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click, PictureBox2.Click

        Dim pb As PictureBox = TryCast(sender, PictureBox)
        Dim i As Integer

        If Not pb Is Nothing Then
            For i = 0 To m_memmax
                If pb.Equals(pbl(i)) Then
                    ' Setting Checked runs RadioButton_CheckedChanged, so a picture click has the
                    ' same effect as clicking its button.
                    rbl(i).Checked = True
                    Exit Sub
                End If
            Next
        End If

    End Sub

End Class
End Namespace
