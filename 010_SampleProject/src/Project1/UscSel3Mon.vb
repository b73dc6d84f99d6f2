' A user control that offers three image-backed radio choices and one checkbox for a single panel
' number, with an optional live monitor value. The constructor runs SetPanelDefine (image names
' exist only for panels 5 and 13), then InitControl, then SetDefine, which fills labels and
' monitor data from the global wizard tables; if any step fails, the step layout is hidden.
' Picture clicks and RadioButton_Checked both go through the radio handler, which records SelectNo
' and raises SelectChanged. Checkbox changes swap the image set and raise CheckedChanged. Monitor
' copies the amplifier value into the label when it is called.
Imports System.ComponentModel

Namespace Project1
Public Class UscSel3Mon
    ''' <summary>
    ''' アナログ入力度群パネル番号
    ''' </summary>
    Public ReadOnly Property PanelNo() As Integer
        Get
            Return m_PanelNo
        End Get
    End Property
    Dim m_PanelNo As Integer
    ''' <summary>
    ''' ラジオボタン選択インデックス取得
    ''' </summary>
    Public ReadOnly Property SelectNo() As Integer
        Get
            Return m_SelectNo
        End Get
    End Property
    Dim m_SelectNo As Integer
    ''' <summary>
    ''' ラジオボタン選択イベント
    ''' </summary>
    Public Event SelectChanged(ByVal panel_no As Integer)
    ''' <summary>
    ''' チェックボックスチェックイベント
    ''' </summary>
    Public Event CheckedChanged(ByVal panel_no As Integer, ByVal chk_no As Integer)
    ''' <summary>
    ''' ラジオボタンリスト
    ''' </summary>
    Dim rbl() As RadioButton
    ''' <summary>
    ''' 画像リスト
    ''' </summary>
    Dim pbl() As PictureBox
    ''' <summary>
    ''' m_memmax is the highest valid index into rbl and pbl, which is 2 for three buttons, and
    ''' every loop uses it as its upper bound.
    ''' </summary>
    Dim m_memmax As Integer

    ''' <summary>
    ''' コントロール初期化
    ''' </summary>
    Private Sub InitControl()
        rbl = New RadioButton() {RadioButton1, RadioButton2, RadioButton3}
        pbl = New PictureBox() {PictureBox1, PictureBox2, PictureBox3}
        m_memmax = rbl.Length - 1
    End Sub
    ''' <summary>
    ''' 画像ファイル名定義
    ''' </summary>
    Dim ImageName0() As String
    ''' <summary>
    ''' ImageName0 is used while the checkbox is unchecked and ImageName1 while it is checked, and
    ''' entry i belongs to picture box i.
    ''' </summary>
    Dim ImageName1() As String
    ''' <summary>
    ''' モニタ番号
    ''' </summary>
    Dim MonNo As Integer
    ''' <summary>
    ''' パネル定義に合わせて
    ''' </summary>
    Private Function SetPanelDefine() As Boolean
        ' Only panel numbers 5 and 13 have image sets, so any other number returns False and the
        ' constructor skips all further setup.
        SetPanelDefine = False
        Select Case m_PanelNo
            Case 5
                ImageName0 = New String() {"PulComMod10.png", "PulComMod20.png", "PulComMod30.png"}
                ImageName1 = New String() {"PulComMod11.png", "PulComMod21.png", "PulComMod31.png"}
            Case 13
                ImageName0 = New String() {"ScaTyp1.png", "ScaTyp2.png", "ScaTyp30.png"}
                ImageName1 = New String() {"ScaTyp1.png", "ScaTyp2.png", "ScaTyp31.png"}
            Case Else
                Exit Function
        End Select
        SetPanelDefine = True
    End Function
    ''' <summary>
    ''' インスタンス生成
    ''' </summary>
    Public Sub New(ByRef no As Integer, ByRef fOnline As Boolean)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Dim fOK As Boolean = False
        ' m_PanelNo must be set before SetPanelDefine and SetDefine, because both select on it.
        m_PanelNo = no
        ' パネル定義に合わせる *
        If SetPanelDefine() Then
            InitControl()
            fOK = SetDefine()
        End If
        If fOK Then
            ' Calling the handler directly with CheckBox4 loads the initial image set and raises
            ' CheckedChanged once with the starting state.
            CheckBox_CheckedChanged(CheckBox4, Nothing)
            ' The monitor panel shows only when online and SetDefine found a monitor entry;
            ' otherwise MonNo is -1.
            If (fOnline And MonNo >= 0) Then
                pnlMonitor.Visible = True
            Else
                pnlMonitor.Visible = False
            End If
        Else
            tlpStep.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' チェックボックスとラジオボタンの入力内容定義
    ''' </summary>
    Private Function SetDefine() As Boolean
        Dim i, iPanel, iMon As Integer
        iPanel = -1
        iMon = -1
        SetDefine = False
        ' Any exception in the lookups leaves the result False, so the constructor hides tlpStep.
        Try
            ' パネル定義を検索
            For i = 0 To GLB_WizardStringCount - 1
                If GLB_WizardString(i).p_no = m_PanelNo Then
                    iPanel = i
                    Exit For
                End If
            Next
            ' 一致するものが無ければ無視 *
            If iPanel < 0 Then
                Exit Function
            End If
            ' モニタ定義を検索
            For i = 0 To GLB_WizardMonitorCount - 1
                If GLB_WizardMonitor(i).p_no = m_PanelNo Then
                    iMon = i
                    Exit For
                End If
            Next
            ' Without a monitor entry MonNo becomes -1, which turns Monitor into a no-op.
            If iMon >= 0 Then
                MonNo = GLB_WizardMonitor(iMon).mon_no
                lblMonInfo.Text = GLB_WizardMonitor(iMon).mon_info
                lblMonName.Text = GLB_WizardMonitor(iMon).mon_name
            Else
                MonNo = -1
            End If
            ' ラジオボタンの文字列変更
            For i = 0 To m_memmax
                rbl(i).Text = GLB_WizardString(iPanel).sel_name(i)
                ' テキストが無ければ*
                If rbl(i).Text = "" Then
                    ' Hiding the parent also makes rbl(i).Visible read False, which
                    ' RadioButton_Checked relies on to reject hidden choices.
                    rbl(i).Parent.Visible = False
                End If
            Next
            ' チェックボックスの文字列変更 *
            CheckBox4.Text = GLB_WizardString(iPanel).sel_name(i)
            If CheckBox4.Text = "" Then
                ' Detaching the checkbox from its container removes it from the layout, and the
                ' monitor panel then fills the freed space.
                CheckBox4.Parent = Nothing
                pnlMonitor.Dock = DockStyle.Fill
            End If
            lblMonTitle.Text = rm.GetString("FrmWizard_OnlineCheck_Text")
            SetDefine = True
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' モニタ表示
    ''' </summary>
    Public Sub Monitor(ByRef fOnline As Boolean)
        If tlpStep.Visible AndAlso MonNo >= 0 Then
            If fOnline Then
                lblMonVal.Text = CStr(GLB_Amplifier(MonNo).Value)
            End If
            ' Visibility is changed and the panel refreshed only when the online state flips, not
            ' on every call.
            If pnlMonitor.Visible <> fOnline Then
                pnlMonitor.Visible = fOnline
                pnlMonitor.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' 設定値からラジオボタンのチェックを設定
    ''' </summary>
    Public Sub RadioButton_Checked(ByRef index As Integer)

        ' An index above 2, or one whose button is hidden, falls back to RadioButton1; if that
        ' button is also hidden, nothing is checked. For example, index 1 with a visible second
        ' button checks RadioButton2.
        If (index <= m_memmax AndAlso rbl(index).Visible) Then
            rbl(index).Checked = True
            Exit Sub
        End If
        ' デフォルト初期値を設定 *
        If RadioButton1.Visible Then RadioButton1.Checked = True

    End Sub

    ''' <summary>
    ''' ラジオボタンのチェック状態が変化した
    ''' </summary>
    Private Sub RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged
        Dim rb As RadioButton = TryCast(sender, RadioButton)

        If rb IsNot Nothing Then
            ' Unchecking a button also fires this handler, so only the newly checked button goes
            ' on.
            If rb.Checked Then
                Dim i As Integer
                Dim fOK As Boolean
                'ラジオボタンが変化した時、選択された項目の色を変化させる。
                For i = 0 To m_memmax
                    ' Each button is recoloured by whether it is the sender, and the other buttons
                    ' are unchecked explicitly, so one stays selected even if the buttons sit in
                    ' different containers.
                    fOK = rb.Equals(rbl(i))
                    UTY_ChangeControlColor(rbl(i), fOK)
                    If fOK Then
                        m_SelectNo = i
                    Else
                        rbl(i).Checked = False
                    End If
                Next

                ' SelectChanged carries only the panel number, so listeners read SelectNo for the
                ' chosen index.
                RaiseEvent SelectChanged(m_PanelNo)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 画像クリック時、ラジオボタンのチェック状態変化
    ''' </summary>
    Private Sub PictureBox_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click, PictureBox2.Click, PictureBox3.Click
        Dim pb As PictureBox = TryCast(sender, PictureBox)

        If pb IsNot Nothing Then
            Dim i As Integer
            For i = 0 To m_memmax
                If pb.Equals(pbl(i)) Then
                    ' Checking the matching button fires RadioButton_CheckedChanged, so a picture
                    ' click behaves like a button click.
                    rbl(i).Checked = True
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' チェックボックスのチェックが変化時
    ''' </summary>
    Private Sub CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox4.CheckedChanged
        Dim cb As CheckBox = TryCast(sender, CheckBox)

        If cb IsNot Nothing Then
            Dim i As Integer
            Dim v As Integer
            ' v is 0 or 1 and is reported as chk_no.
            Dim f(-1) As String
            If cb.Checked Then
                v = 1
                f = ImageName1
            Else
                v = 0
                f = ImageName0
            End If
            Dim file As String
            RaiseEvent CheckedChanged(m_PanelNo, v)

            For i = 0 To m_memmax
                ' 定義数がもっと少ないかもしれない *
                If f.Length <= i Then
                    Exit For
                End If
                file = GLB_GetImgFilePath(f(i))
                ' An empty path leaves the current picture in place.
                If file <> "" Then
                    Dim old As Image = pbl(i).Image
                    ' Copying into a new Bitmap lets the loaded image be disposed at once, so the
                    ' file is not held open; the previous image is disposed only after the
                    ' replacement has been assigned.
                    Using img As Image = Image.FromFile(file)
                        pbl(i).Image = New Bitmap(img)
                    End Using
                    If old IsNot Nothing Then old.Dispose()
                End If
            Next

        End If
    End Sub

End Class
End Namespace
