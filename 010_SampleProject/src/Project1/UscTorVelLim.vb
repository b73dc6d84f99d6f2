' A wizard panel control offers up to three radio-button choices, captioned limit values with
' units and a preview image, and reports selection and value changes to its host through events.
' The constructor stores the panel number, SetPanelDefine accepts only the torque/velocity limit
' wizard panel, InitControl builds the button and panel arrays, and SetDefine fills captions from
' the global wizard string tables. If any step fails, tlpStep is hidden. Checking a button enables
' only its matching member panel, records the index in SelectNo and raises SelectChanged.
' NumericUpDown changes become ValueChanged events only while the public LoadFlg is True.
Namespace Project1
Public Class UscTorVelLim

#Region "変数定義"
    ''' <summary>Panelの番号</summary>
    ''' <remarks></remarks>
    Private m_PanelNo As Integer

    ''' <summary>選択された項目（LABEL、RadioButtonのインデックス）</summary>
    ''' <remarks></remarks>
    Private m_SelectNo As Integer

    ''' <summary>初期データを読み込み中フラグ</summary>
    ''' <remarks></remarks>
    Public LoadFlg As Boolean

#End Region

#Region "プロパティ"
    ''' <summary>Panelの番号</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PanelNo() As Integer
        Get
            Return m_PanelNo
        End Get
    End Property

    ''' <summary>選択された項目（LABEL、RadioButtonのインデックス）</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectNo() As Integer
        Get
            Return m_SelectNo
        End Get
    End Property
#End Region

#Region "イベント"
    ''' <summary>選択項目変更イベント</summary>
    ''' <remarks></remarks>
    Public Event SelectChanged(ByVal panel_no As Integer)

    ''' <summary>値変更イベント</summary>
    ''' <remarks></remarks>
    Public Event ValueChanged(ByVal nud As NumericUpDown, ByVal panel_no As Integer)
#End Region

#Region "フォーム・コントロール"
    ''' <summary>
    ''' Holds three buttons, while pml holds two panels, so index 2 (RadioButton3) has no panel; the
    ''' i &lt; 2 checks below rely on this.
    ''' </summary>
    Private rbl() As RadioButton
    Private pml() As Panel

    '''--------------------------------------------------------------------------------
    '''<summary>
    '''    コントロールの初期化。</summary>
    '''<remarks></remarks>
    '''--------------------------------------------------------------------------------
    Private Sub InitControl()
        rbl = New RadioButton() {RadioButton1, RadioButton2, RadioButton3}
        pml = New Panel() {pnlMember1, pnlMember2}

        ' Highest valid rbl index (3 buttons gives 2), used as the loop bound by SetDefine,
        ' RadioButton_Checked and the CheckedChanged handler, so InitControl must run before them.
        m_memmax = rbl.Length - 1
    End Sub

#End Region

#Region "初期設定"
    Private m_memmax As Integer

    Private ImageName As String
    ''' <summary>
    ''' Returns False for every panel number except the torque/velocity limit wizard, and the
    ''' constructor then skips building the controls.
    ''' </summary>
    Private Function SetPanelDefine() As Boolean
        SetPanelDefine = False
        Select Case m_PanelNo
            Case Glb0.E_DBPANELNO.v_preview_torque_vel_limit_wizard
                ImageName = "VelComSel1.png"

            Case Else
                Exit Function
        End Select
        SetPanelDefine = True
    End Function


    Public Sub New(ByRef no As Integer, ByRef fOnline As Boolean)

        Call InitializeComponent()

        Dim fRet As Boolean = False
        Dim fStart As Boolean = False

        m_PanelNo = no
        fStart = SetPanelDefine()
        ' InitControl has to come before SetDefine because SetDefine indexes rbl up to m_memmax.
        If fStart = True Then
            Call InitControl()
            fRet = SetDefine()
        End If

        ' On success LoadFlg is set False; on failure it keeps its default of False and the step
        ' layout is hidden.
        If fRet Then
            '初期化完了
            LoadFlg = False
        Else
            '初期化失敗
            Me.tlpStep.Visible = False
        End If
    End Sub

    Private Function SetDefine() As Boolean
        Dim i As Integer
        Dim WizNo As Integer = -1

        SetDefine = False

        Try
            'ウィザード用文字列取得
            For i = 0 To Glb0.GLB_WizardStringCount - 1
                ' Takes the first entry whose p_no matches; if none matches, WizNo stays -1 and
                ' SetDefine returns False.
                If Glb0.GLB_WizardString(i).p_no = m_PanelNo Then
                    WizNo = i
                    Exit For
                End If
            Next
            If WizNo < 0 Then Exit Try

            'Radioボタン表示名称を設定する
            For i = 0 To m_memmax
                rbl(i).Text = Glb0.GLB_WizardString(WizNo).sel_name(i)
                '項目が設定されていないときは，非表示にする
                If rbl(i).Text = "" Then
                    ' Hides the button's parent container rather than the button, e.g. an empty
                    ' sel_name(2) hides RadioButton3's container.
                    rbl(i).Parent.Visible = False
                End If
            Next

            Dim ValArr() As Label = New Label() {lbl1Lim, lbl2LimPos, lbl2LimNeg}
            Dim UnitArr() As Label = New Label() {lbl1PpsUnit, lbl2LimPosUnit, lbl2LimNegUnit}

            ' The three label pairs are fixed; if the limit string table has only 2 entries, the
            ' third name and unit are blanked.
            For i = 0 To 2 '必要な配列数のみ
                If Glb0.GLB_WizardTorqueVelocityLimitStringCount > i Then
                    ValArr(i).Text = Glb0.GLB_WizardTorqueVelocityLimitString(i).name
                    UnitArr(i).Text = Glb0.GLB_WizardTorqueVelocityLimitString(i).unit

                Else
                    ValArr(i).Text = ""
                    UnitArr(i).Text = ""
                End If

            Next

            Dim PicPath As String = Glb0.GLB_GetImgFilePath(ImageName)
            If PicPath <> "" Then
                'イメージ設定
                Using img As Image = Image.FromFile(PicPath)
                    ' Copies into a new Bitmap so the Using block can dispose the file-loaded
                    ' image without the PictureBox depending on it.
                    PictureBox3.Image = New Bitmap(img)
                End Using
            End If
            SetDefine = True

        Catch ex As Exception
            ' Any exception is logged and SetDefine stays False, which makes the constructor hide
            ' tlpStep.
            System.Diagnostics.Trace.TraceError(ex.ToString())
        End Try

    End Function

#End Region

#Region "公開メソッド"
    Public Sub Monitor(ByRef fOnline As Boolean)
    End Sub

    ''' <summary>
    ''' Falls back to RadioButton1 when index exceeds m_memmax or the target button is not visible,
    ''' including when SetDefine hid its container.
    ''' </summary>
    Public Sub RadioButton_Checked(ByRef index As Integer)
        If index <= m_memmax Then
            If rbl(index).Visible Then
                rbl(index).Checked = True
                Exit Sub
            End If
        End If

        If Me.RadioButton1.Visible Then
            Me.RadioButton1.Checked = True
        End If
    End Sub

#End Region

#Region "コントロールイベント"

    Private Sub RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged
        Dim rb As RadioButton = TryCast(sender, RadioButton)
        If rb Is Nothing Then Exit Sub

        '１つのRadioButtonにのみ反応
        If rb.Checked = True Then

            '選択された項目より、表示を切り替える
            Dim i As Integer
            Dim fSelect As Boolean
            ' E.g. checking RadioButton3 disables both panels, unchecks buttons 0 and 1 and sets
            ' m_SelectNo to 2; the CheckedChanged events from those unchecks are ignored by the
            ' Checked test above.
            For i = 0 To m_memmax
                fSelect = rb.Equals(rbl(i))
                UTY_ChangeControlColor(rbl(i), fSelect)
                If fSelect Then
                    '選択された項目の場合、表示と数値増減UpDnをEnableにする
                    If i < 2 Then
                        pml(i).Enabled = True
                    End If
                    m_SelectNo = i
                Else
                    If i < 2 Then
                        pml(i).Enabled = False
                    End If
                    rbl(i).Checked = False
                End If
            Next

            '外部にイベント送信
            RaiseEvent SelectChanged(m_PanelNo)
        End If
    End Sub

    ''' <summary>イメージクリックイベントによって、RadioButtonをクリックされたことにする</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PictureBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox3.Click
        ' Clicking the preview image selects the third option.
        If TypeOf sender Is PictureBox Then
            RadioButton3.Checked = True
        End If
    End Sub

    Private Sub nud_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles nud1LimVal.Leave, nud2LimPosVal.Leave, nud2LimNegVal.Leave
        ' Late-bound access; if the user cleared the box, its text is restored from the current
        ' Value on leaving.
        If sender.text = "" Then
            sender.text = sender.value
        End If
    End Sub

    Private Sub nud_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nud1LimVal.ValueChanged, nud2LimPosVal.ValueChanged, nud2LimNegVal.ValueChanged
        If LoadFlg = True Then
            Dim nud As NumericUpDown = TryCast(sender, NumericUpDown)
            ' Boxes inside a disabled member panel, or disabled themselves, raise nothing.
            If nud Is Nothing OrElse nud.Enabled = False Then Exit Sub
            '外部にイベント送信
            RaiseEvent ValueChanged(nud, m_PanelNo)
        End If
    End Sub

#End Region

End Class
End Namespace
