' Holds the shared state and construction logic of an MDI child form: two event-wired charts,
' colour sets for normal, selected, input-state and FFT-state display, and step and map images
' read from the `GLB15.rm` resource manager. The field initializers run when each instance is
' created, before the constructor body. The constructor then builds the designer controls and
' attaches the form to the `Panaterm` parent.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Threading
Imports System.ComponentModel

Namespace Project1
Partial Friend Class FrmFitGain
	Inherits System.Windows.Forms.Form

#Region "変数定義"
	Private LoadFlg As Boolean = False

	''' <summary>
	''' WithEvents lets `Handles` clauses on these charts take effect when a chart is assigned;
	''' while the field is Nothing, no chart events are handled.
	''' </summary>
	Private WithEvents rg_chart As Chart = Nothing
	Private WithEvents md_chart As Chart = Nothing
	' フォームのカラー定数
	Private m_SelectionBackColor As System.Drawing.Color = System.Drawing.SystemColors.Highlight
	Private m_SelectionForeColor As System.Drawing.Color = System.Drawing.SystemColors.HighlightText
	Private m_BackColor As System.Drawing.Color = System.Drawing.SystemColors.Control
	Private m_ForeColor As System.Drawing.Color = System.Drawing.SystemColors.ControlText

	' 入力項目カラー定数
	Private m_TextDataColor As System.Drawing.Color = Color.Black
	Private m_SelectionDataColor As System.Drawing.Color = Color.Red

	' background color by state [AvailableBackColor] [ErrorBackColor] [OverBackColor]
	Private m_AvailableBackColor As System.Drawing.Color = Color.White
	Private m_ErrorBackColor As System.Drawing.Color = Color.Fuchsia
	Private m_OverBackColor As System.Drawing.Color = Color.Red

	' background color by FFT
	Private m_RecommendBackColor As System.Drawing.Color = Color.Lime
	Private m_SuspendBackColor As System.Drawing.Color = Color.Silver
	Private m_UnavailableBackColor As System.Drawing.Color = Color.Gray
	Private m_DoingBackColor As System.Drawing.Color = Color.Yellow
	Private m_TimeColor As System.Drawing.Color = Color.Green

	''' <summary>
	''' Every new form instance repeats these resource lookups; a missing key leaves a Nothing entry
	''' in the array.
	''' </summary>
	Private picStep1() As Bitmap = {
		CType(GLB15.rm.GetObject("Step1_0"), Bitmap),
		CType(GLB15.rm.GetObject("Step1_1"), Bitmap),
		CType(GLB15.rm.GetObject("Step1_2"), Bitmap),
		CType(GLB15.rm.GetObject("Step1_3"), Bitmap)
	}

	''' <summary>
	''' These resources are stored as icons and converted to bitmaps, so a missing key fails here
	''' during construction.
	''' </summary>
	Private picMap() As Bitmap = {
		CType(GLB15.rm.GetObject("pentagon1"), System.Drawing.Icon).ToBitmap(),
		CType(GLB15.rm.GetObject("pentagon2"), System.Drawing.Icon).ToBitmap(),
		CType(GLB15.rm.GetObject("pentagon3"), System.Drawing.Icon).ToBitmap(),
		CType(GLB15.rm.GetObject("square"), System.Drawing.Icon).ToBitmap()
	}

#End Region

#Region "Windows フォーム デザイナーで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()

		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()

		' Runs after `InitializeComponent` so the controls exist before the form joins the parent;
		' `Show` makes sure the parent window is visible.
		Me.MdiParent = My.Forms.Panaterm
		My.Forms.Panaterm.Show()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Owned components are released only on an explicit Dispose, not during finalization.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
	Public WithEvents Timer1 As System.Windows.Forms.Timer
	Public WithEvents Timer2 As System.Windows.Forms.Timer
#End Region
End Class

End Namespace
