' Holds the designer-generated fields of a Windows Forms form: toolbar buttons, timers, a help
' provider, a parameter grid with its columns, plus state for grid editing, damping frequencies,
' extraction parameters and automatic gain tuning. Dispose releases the designer's component
' container before the base form cleans up. No logic here reads or writes the state fields; they
' only fix their types, constants and defaults.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports Project1.CalcDampingFreq

Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FrmGadj
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "

    ''' <summary>
    ''' The container is released only on explicit disposal (Disposing True), and only when it is
    ''' not Nothing. The base call runs on both paths, so the form's own resources are always freed.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these timers' events; unlike most controls here
    ''' they are Public rather than Friend.
    ''' </summary>
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents MenuScreen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TBar As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' These separator fields are typed ToolStripLabel, not ToolStripSeparator, so they behave as
    ''' labels.
    ''' </summary>
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents EEP As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbInfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ScreenCap As System.Windows.Forms.ToolStripButton
    Friend WithEvents ChkFreqAuto As System.Windows.Forms.CheckBox
    Friend WithEvents PnlGadj As System.Windows.Forms.Panel
    Friend WithEvents tlpTabPage2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents _lblMessage_5 As System.Windows.Forms.Label
    ''' <summary>
    ''' Typed as the project's own DataGridViewEx2 rather than the stock DataGridView.
    ''' </summary>
    Friend WithEvents dvgData As Project1.DataGridViewEx2
    Friend WithEvents Recv As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents MnuPrmZyuShin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CmdUpdVal As System.Windows.Forms.Button
    Friend WithEvents cbxExtract As System.Windows.Forms.CheckBox
    Friend WithEvents dvgCExtract As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents dvgCName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCAssortment As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCMin_Max As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCMin As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCKigou As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCMax As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCUnit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIndexNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCScale As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TimScrCap As System.Windows.Forms.Timer
#End Region

	Dim StopFlg As Boolean
	Const MultiSelect As Boolean = False	'マルチセレクション
	Const UseGridColorDisp = False '表示アンマッチ色使用モード

	''' <summary>
	''' Declared with no bounds, the array is Nothing until a ReDim or assignment gives it elements.
	''' </summary>
	Dim GridData() As GridPara		'パラメータグリッド
	Dim GridPoolData As Double	 'グリッド内のデータコピー用
	Dim EditBuf As String		 '編集セル内の値を一時材のため用
	Dim EnterRow As Integer		 'デフォルト中の選択行メモリ
	Dim Paras_Gadj() As Para '機種毎の初期値

	''' <summary>
	''' DataGridView columns are zero-based, so 1 means the second column.
	''' </summary>
	Const m_ShikouNoOrder As Integer = 1 'データグリッド内の実行番号を表示する列番号
	''' <summary>
	''' Stays Nothing until a New list is assigned; calling Add before that throws
	''' NullReferenceException.
	''' </summary>
	Dim DFreqList As List(Of CalcDampingFreq)
	Dim oVfreq As Double

	Dim PnlShitaBar() As PnlBar
	Dim PnlUeBar() As PnlBar
	Dim FrmGadjSelect As FrmGadjSelect
	Dim dvgDataNameComboBox As DataGridViewComboBoxEditingControl 'コンボボックス追加

	''' <summary>
	''' Fixed counts: 8 values for the auto-selection set and 2 for the extract-parameter set.
	''' </summary>
	Const m_AutoSelectionDateCount As Integer = 8      '"AUTO SELECTION"のパラメータ数
	Const m_ExtractParameterDateCount As Integer = 2      '"EXT PARA"のパラメータ数
	Private m_Default_Value As Default_Value 'Default_Valueのデフォルト位置
	Private m_Extract_Para As List(Of Extract_Para)
	''' <summary>
	''' Two-dimensional and unsized, so it is Nothing until it is dimensioned.
	''' </summary>
	Dim m_autotune_data(,) As Integer '自動ゲイン調整用データ
	Dim m_autotune_data_Disp As Integer '自動ゲイン調整用データ
	Dim m_autotune_data_Recv As Integer '自動ゲイン調整データの選択
	''' <summary>
	''' These Integer fields start at 0, so minimum, maximum, step and value are all 0 until
	''' assigned.
	''' </summary>
	Dim txtGousei_Minimum As Integer
	Dim txtGousei_Maximum As Integer
	Dim txtGousei_Change As Integer
	Dim m_txtGousei_Value As Integer
End Class
End Namespace
