' Declares the designer-side half of a partial form that shows editable parameter tables in data
' grids and holds the state those grids share. Dispose releases the designer's component container
' and then lets the base form clean up. A main grid, a task grid and a custom grid each get their
' own column set. Arrays of GridPara records and public input-item lists, each with its own count,
' hold the data behind them. Flags for online state, loading and writing record what the form is
' doing at the moment.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Gantry
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.CompilerServices

Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FrmBlockEditor
	Inherits System.Windows.Forms.Form
	'=========================================================================
	' パラメータ・モニタフォ－ム基本
	'   共通で使うサブル－チン
	'=========================================================================

	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' Try/Finally makes sure the base Dispose still runs if disposing the components throws,
		' so the form's own window handle and controls are released either way.
		Try
			' Components are disposed only on an explicit Dispose call, when disposing is True,
			' and only if the designer created the container. During finalization, other managed
			' objects may already be gone.
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' WithEvents lets handlers in the other half of this partial class attach to these controls
	''' with Handles clauses, and keeps those handlers attached when a field is reassigned.
	''' </summary>
	Friend WithEvents dvgCUnit As DataGridViewTextBoxColumn
	Friend WithEvents dvgC As DataGridViewTextBoxColumn
	Friend WithEvents PnlTabPCustom As Panel
	Friend WithEvents TabPGMEdit As TabPage
	Friend WithEvents SplitContainer1 As SplitContainer
	Friend WithEvents PnlTaskSetting As Panel
	Friend WithEvents PnlCustom As Panel
	Friend WithEvents dgvData_custom As DataGridViewEx2
	Friend WithEvents dgvCMain_task As DataGridViewTextBoxColumn
	Friend WithEvents dgvCSub_task As DataGridViewTextBoxColumn
	Friend WithEvents dgvCAssortment_task As DataGridViewTextBoxColumn
	Friend WithEvents dgvCNo_task As DataGridViewTextBoxColumn
	Friend WithEvents dgvCName_task As DataGridViewTextBoxColumn
	Friend WithEvents dgvCMin_task As DataGridViewTextBoxColumn
	Friend WithEvents dgvCMax_task As DataGridViewTextBoxColumn
	Friend WithEvents dgvCValue_task As DataGridViewTextBoxColumn
	Friend WithEvents dgvCSetting_task As DataGridViewTextBoxColumn
	Friend WithEvents dgvCIndex_task As DataGridViewTextBoxColumn
	Friend WithEvents dgvC_task As DataGridViewTextBoxColumn
	Friend WithEvents dgvCMain_custom As DataGridViewTextBoxColumn
	Friend WithEvents dgvCSub_custom As DataGridViewTextBoxColumn
	Friend WithEvents dgvCAssortment_custom As DataGridViewTextBoxColumn
	Friend WithEvents dgvCNo_custom As DataGridViewTextBoxColumn
	Friend WithEvents dgvCName_custom As DataGridViewTextBoxColumn
	Friend WithEvents dgvCMin_custom As DataGridViewTextBoxColumn
	Friend WithEvents dgvCMax_custom As DataGridViewTextBoxColumn
	Friend WithEvents dgvCValue_custom As DataGridViewTextBoxColumn
	Friend WithEvents dgvCSetting_custom As DataGridViewTextBoxColumn
	Friend WithEvents dgvCIndex_custom As DataGridViewTextBoxColumn
	Friend WithEvents dgvC_custom As DataGridViewTextBoxColumn
	Friend WithEvents PnlMemoryEdit As Panel
	Friend WithEvents dgvData As DataGridViewEx3
	Friend WithEvents dgvCMain As DataGridViewTextBoxColumn
	Friend WithEvents dgvCSub As DataGridViewTextBoxColumn
	Friend WithEvents dgvCAssortment As DataGridViewTextBoxColumn
	Friend WithEvents dgvCNo As DataGridViewTextBoxColumn
	Friend WithEvents dgvCName As DataGridViewTextBoxColumn
	Friend WithEvents dgvCMin_Max As DataGridViewTextBoxColumn
	Friend WithEvents dgvCMin As DataGridViewTextBoxColumn
	Friend WithEvents dgvCMax As DataGridViewTextBoxColumn
	Friend WithEvents dgvCValue As DataGridViewTextBoxColumn
	Friend WithEvents dgvCUnit As DataGridViewTextBoxColumn
	Friend WithEvents dgvC As DataGridViewTextBoxColumn
	''' <summary>
	''' Being WithEvents, this timer's Tick events reach any method declared with a Handles clause
	''' for it elsewhere in the class.
	''' </summary>
	Friend WithEvents TimScrCap As Timer

	' モニタオブジェクトのインデックスプロパティ設定時のメッセージ送信先番号
	Const m_ObjMoniIndex As String = "ObjectMonitor"

	Dim frmName As String

	'   外部変数定義
	Dim fOnline As Boolean     ' オンライン状態(T-On)
	Dim LoadFlg As Boolean ' 画面の入力データロード中(T-中)
	Dim StopFlg As Boolean '書き込み中に他の動作を禁止するフラグ

	'ブロックエディタ用

	Dim GridDataBCE() As FrmBlockEditor.GridPara
	Dim GridDataPCE() As FrmBlockEditor.GridPara
	Dim GridDataBP() As FrmBlockEditor.GridPara '40
	Dim GridDataTP() As FrmBlockEditor.GridPara '40
	Dim GridDataCP() As FrmBlockEditor.GridPara '40
	Dim GridDataGP() As FrmBlockEditor.GridPara

	' 上位変数定義
	Public P_EditINListBCCount As Integer
	''' <summary>
	''' Each public input list is paired with a separate count field, so whoever fills an array must
	''' also set its count to match.
	''' </summary>
	Public P_EditINListBC() As InputItemEdit
	Public P_EditINListPCCount As Integer
	Public P_EditINListPC() As InputItemEdit
	Public P_TaskINListCount As Integer
	Public P_TaskINList() As InputItemTask

	Public P_CstmINListCount As Integer
	Public P_CstmINList() As InputItemEdit

	Dim SendRowE As Integer

	Dim SendDataOneBP As Integer
	Dim SendDataOneGP As Integer
	Dim SendRowT As Integer
	Dim SendRowC As Integer

	Dim EditBufBP As String
	Dim EditBufGP As String

	''' <summary>
	''' A DataGridViewTextBoxEditingControl is the text box a grid shows while a text cell is in
	''' edit mode. Keeping a reference lets key or text events on the cell being typed into be
	''' watched.
	''' </summary>
	Private m_EditingControl As DataGridViewTextBoxEditingControl

	''' <summary>
	''' As form-level fields, these four indexes keep their values between event handlers instead of
	''' being recomputed on each call.
	''' </summary>
	Dim Acc_Index As Integer
	Dim Dec_Index As Integer
	Dim Press_Index As Integer
	Dim Depress_Index As Integer
End Class
End Namespace
