' Builds the window as a child of Panaterm and shows that parent, and releases designer components
' on disposal. The fields hold display colours, per-channel Step2 and Step3 settings in two-slot
' arrays (index 0 and 1), the Step2 input list, and per-control mouse-down flags.
Imports System.Windows.Forms.DataVisualization


Namespace Project1
Partial Friend Class FrmFitGain2
    Inherits System.Windows.Forms.Form
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.MdiParent = Panaterm

        ' Shows the parent after MdiParent is set, so this form can appear inside it.
        Panaterm.Show()

    End Sub
    'フォームオーバーライドでコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Components are released only on an explicit Dispose call; components stays Nothing when
        ' the designer added none.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is disposed whether Disposing is True or False.
        MyBase.Dispose(Disposing)
    End Sub

    Dim LoadFlg As Boolean = False

    ''' <summary>
    ''' These four defaults follow the system theme colours.
    ''' </summary>
    Private m_SelectionBackColor As System.Drawing.Color = SystemColors.Highlight
    Private m_SelectionForeColor As System.Drawing.Color = SystemColors.HighlightText
    Private m_BackColor As System.Drawing.Color = SystemColors.Control
    Private m_ForeColor As System.Drawing.Color = SystemColors.ControlText

    ''' <summary>編集可能オブジェクトのForeColor(入力値)</summary>
    Private m_TextDataColor As System.Drawing.Color = Color.Black
    ''' <summary>編集可能オブジェクトのBackColor(入力値)</summary>
    Private m_TextBackColor As System.Drawing.Color = Color.White
    Private m_SelectionLineColor As System.Drawing.Color = Color.Red
    Private m_ButtonEnableColor As Color = Color.Red
    Private m_ButtonDisableColor As Color = Color.DarkRed

    'Step3のAdaptiveフィルタ値　[CH]
    Dim Step3Adaptive(1) As Integer
    '[CH]
    Dim Step3DepthMode(1) As Integer
    ''' <summary>
    ''' Step2での入力値
    ''' </summary>
    ''' <remarks></remarks>
    Public InputListStep2 As New List(Of Comp_Value)
    ''' <summary>
    ''' Step2での計測方向<br/>
    ''' <para>0:CH1方向</para>
    ''' <para>1:CH2方向</para>
    ''' </summary>
    ''' <remarks></remarks>
    Dim DirPattern(1) As Integer
    ''' <summary>
    ''' CH1の前回のHzを記憶
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_kioku(8) As Double
    ''' <summary>
    ''' Declared with upper bound 5, so it holds six flags, indices 0 to 5.
    ''' </summary>
    Private MouseDownFlg(5) As Boolean
End Class
End Namespace
