' A user control for choosing an encoder type from a drop-down and exposing the chosen resolution.
' The constructor binds the list, sets a default resolution and then applies the online or offline
' display. Online, the resolution is read from the connected device and the matching list entry is
' selected with the list locked. Offline, the user picks freely and each selection change writes
' the item's numeric "No" value into the resolution.
Namespace Project1
Public Class UscEncTyp

    Private m_PanelNo As Integer
    Public ReadOnly Property PanelNo() As Integer
        Get
            Return m_PanelNo
        End Get
    End Property

    Private Resolution As Integer
    Public ReadOnly Property EncoderResolution() As Integer
        Get
            Return Resolution
        End Get
    End Property

    ''' <summary>
    ''' SetDefine must run before SetDispType, because SetResolution selects indices in the bound
    ''' list; the default assigned below can then be replaced by the online lookup.
    ''' </summary>
    Public Sub New(ByRef no As Integer, ByRef fOnline As Boolean)
        ' このサポートは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で、初期化を追加します。
        m_PanelNo = no
        SetDefine()

        Resolution = 10000      '交換条件のデフォルトはPR8-2

        SetDispType(fOnline)

    End Sub

#Region "デフォルトで一覧に表示する項目を登録します"
    Private Sub SetDefine()

        If 0 < GLB_WizardEncoderTypeCount Then              'デザイナ上で間違って指定されると、連番にならない可能性がある

            cobType.DisplayMember = "Disp"
            cobType.ValueMember = "No"
            cobType.DataSource = GLB_WizardEncoderType
            ' Selecting index 0 raises SelectedIndexChanged, which sets Resolution from that
            ' item's value, but the constructor overwrites it with the default right afterwards.
            cobType.SelectedIndex = 0

        End If

    End Sub
#End Region

#Region "表示するモードを選択します"
    Public Sub Monitor(ByRef fOnline As Boolean)
        If tlpStep.Visible Then             'なんだかんだで静的関数なので
            ' lblTypeNoOn's visibility mirrors the last applied mode, so the device is queried
            ' again only when the mode actually changes.
            If lblTypeNoOn.Visible <> fOnline Then      'オンラインならTrue
                SetDispType(fOnline)
            End If
        End If
    End Sub

    Private Sub SetDispType(ByVal fOnline As Object)
        If CBool(fOnline) Then
            lblInfo.Text = GLB_WizardEncoderTypeString.online
            lblTypeNoOn.Text = GLB_MotModel.Model
            SetResolution()
            cobType.Enabled = False
        Else
            lblInfo.Text = GLB_WizardEncoderTypeString.offline
            lblTypeNoOff.Text = GLB_WizardEncoderTypeString.sumple_model
            cobType.Enabled = True
        End If
        lblTypeNoOn.Visible = fOnline
        lblTypeNoOff.Visible = Not fOnline

    End Sub

    Private Sub SetResolution()
        Void = MSDA_cmd.MSDA_AbsoMon(GLB_AbsoUse, GLB_AbsoStat, GLB_AbsoPosS, GLB_AbsoPosM)
        Resolution = UTY_SearchEncoder(GLB_AbsoUse).Ppr

        ' Index 0 is never matched. When nothing matches, the selection stays as it was and
        ' Resolution keeps the device value. When the index changes, the selection handler
        ' replaces Resolution with the item's "No" value.
        For i As Integer = GLB_WizardEncoderTypeCount - 1 To 1 Step -1
            If Resolution = GLB_WizardEncoderType(i).value Then
                cobType.SelectedIndex = i
                Return

            End If
        Next

    End Sub
#End Region

    Private Sub cobType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cobType.SelectedIndexChanged
        Dim i As Integer
        If TypeOf sender Is ComboBox Then

            Dim co As ComboBox = DirectCast(sender, ComboBox)
            ' A missing or non-numeric value leaves Resolution unchanged.
            If Integer.TryParse(CStr(co.SelectedValue), i) Then
                Resolution = i
            End If

        End If
    End Sub
End Class
End Namespace
