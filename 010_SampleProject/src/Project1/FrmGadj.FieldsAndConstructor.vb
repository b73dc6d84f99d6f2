' Builds the form's control arrays and lookup tables and wires their events, so that the rest of
' the partial class can work with indexed arrays of designer controls. The constructor must call
' InitializeComponent first, because every array slot is filled from a designer-created control.
' One shared handler serves each array, and the handler uses the sender to tell the controls
' apart. The clamped offset property keeps the text box and the bar in step. The form attaches
' itself as an MDI child of Panaterm.
Namespace Project1
Partial Friend Class FrmGadj
    Inherits System.Windows.Forms.Form

    Public WithEvents Label6 As Label
    Public WithEvents MainMenu1 As MenuStrip
    Public WithEvents MnuFil As ToolStripMenuItem
    Public WithEvents MnuHelp As ToolStripMenuItem
    Public WithEvents MnuGadjHelp As ToolStripMenuItem
    Public WithEvents MnuTenSou As ToolStripMenuItem
    Public WithEvents MnuEepromKakiKomi As ToolStripMenuItem
    Private WithEvents ToolTip1 As ToolTip


    '現在のテストメッセージの表示方法を踏襲しておく
    Private lblMessage(0 To 5) As Label

    'パラメータコンボボックス
    Private cobParam(0 To 3) As ComboBox

    'パラメータコマンドモード
    Private CmdMode(0 To 3) As CheckBox

    'パラメータコマンド送信ボタン
    Private CmdSend(0 To 3) As Button

    ''' <summary>
    ''' The first dimension has 10 slots, the same count as the codes in m_DvgKind. The second has
    ''' 256 entries per slot.
    ''' </summary>
    Private GridDataFordvgParam(0 To 9, 0 To 255) As GridPara

    Private LoadFlg As Boolean = False
    Private FAutoFlg As Boolean = False

    'offset値変更
    Private Property txtGousei_Value As Integer
        Get
            Return m_txtGousei_Value
        End Get
        Set(Value As Integer)
            ' Clamps the value to the allowed range. For example, with a maximum of 100, a value
            ' of 150 is stored as 100.
            If Value > txtGousei_Maximum Then
                m_txtGousei_Value = txtGousei_Maximum
            ElseIf Value < txtGousei_Minimum Then
                m_txtGousei_Value = txtGousei_Minimum
            Else
                m_txtGousei_Value = Value
            End If
            ' This relies on an implicit Integer-to-String conversion. DispBar then redraws from
            ' the clamped value.
            txtGousei.Text = m_txtGousei_Value
            DispBar()
        End Set
    End Property

    Private m_CobKind As String() = {"MS", "CC", "AF", "SC"}
    ''' <summary>
    ''' Holds ten codes, in the same order as the column numbers below.
    ''' </summary>
    Private m_DvgKind As String() = {"LC", "LS", "NF", "NW", "ND", _
                                     "SF", "SS", "SD", "SW", "IF"}


    Private dgv2_SW_Enabled As Boolean = False
    Private dgv2_SD_Enabled As Boolean = False
    '----dvgData2---------------------
    Private m_DvgKindColumnNo() As Integer = {1, 2, 3, 4, 5, 3, 4, 5, 6, 1}

    Private m_CmdFormatKind As String() = {"EM", "LS", "KF", "BF"}
    Private m_TxtKind As String() = {"RS"}

#Region "ダイレクト"
    Private m_UsrFileName As String = "users"
#End Region

    ''' <summary>
    ''' Returns the product of the two values. For example, 2.5 with a scaling of 10 gives 25.
    ''' </summary>
    Private Function GetScalingValue(TruthValue As Double, Scaling As Double) As Double
        Return TruthValue * Scaling
    End Function

    Public Sub New()
        InitializeComponent()
        lblMessage(0) = _lblMessage_0
        lblMessage(1) = _lblMessage_1
        lblMessage(2) = _lblMessage_2
        lblMessage(3) = _lblMessage_3
        lblMessage(4) = _lblMessage_4
        lblMessage(5) = _lblMessage_5
        cobParam(0) = _cobParam_0
        cobParam(1) = _cobParam_1
        cobParam(2) = _cobParam_2
        cobParam(3) = _cobParam_3
        ' All four combo boxes share one handler, so the handler must identify the box through its
        ' sender.
        For i As Integer = 0 To cobParam.Length - 1
            AddHandler cobParam(i).SelectedIndexChanged, AddressOf cobParam_SelectedIndexChanged
        Next
        CmdMode(0) = _CmdMode_0
        CmdMode(1) = _CmdMode_1
        CmdMode(2) = _CmdMode_2
        CmdMode(3) = _CmdMode_3
        For i As Integer = 0 To CmdMode.Length - 1
            AddHandler CmdMode(i).CheckedChanged, AddressOf CmdMode_CheckedChanged
        Next
        CmdSend(0) = _CmdSend_0
        CmdSend(1) = _CmdSend_1
        CmdSend(2) = _CmdSend_2
        CmdSend(3) = _CmdSend_3
        For i As Integer = 0 To CmdSend.Length - 1
            AddHandler CmdSend(i).Click, AddressOf CmdSend_Click
        Next
        txtGousei.Font = AppFonts.SelectFont(15.75F, True)
        cmdGouseiDown.Font = AppFonts.SelectFont(8.25F, False)
        cmdGouseiUp.Font = AppFonts.SelectFont(8.25F, False)
        ' The form becomes a child of the default Panaterm instance, which is then shown.
        MdiParent = My.Forms.Panaterm
        My.Forms.Panaterm.Show()
    End Sub

    Private Function GetCmdModeStatus(sender As Object) As CmdModeStatus
        Dim HStatus As CmdModeStatus
        ' Checked is read late-bound, so a sender without that member fails at run time. True maps
        ' to Edit and false to Monitor.
        If (sender.Checked) Then
            HStatus = CmdModeStatus.Edit
        Else
            HStatus = CmdModeStatus.Monitor
        End If
        Return HStatus
    End Function

    Private Function GetCmdMeasureStatus(sender As Object) As CmdMeasureStatus
        Dim HStatus As CmdMeasureStatus
        ' Uses the same late-bound read. True maps to Sokutei and false to Teishi.
        If (sender.Checked) Then
            HStatus = CmdMeasureStatus.Sokutei
        Else
            HStatus = CmdMeasureStatus.Teishi
        End If
        Return HStatus
    End Function
End Class
End Namespace
