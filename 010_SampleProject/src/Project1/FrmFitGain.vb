' Declares the fields of a Windows Forms form that moves through numbered steps: a step grid with
' typed columns, per-step arrays of arrows, labels and panels, sets of step-4 controls, tag and
' count constants for data records, and flags and indices that hold the current selection and step
' progress. Option Strict Off allows late binding and implicit narrowing conversions throughout
' the class.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms.DataVisualization

#Region "FitGainを実施するフォーム"
Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class FrmFitGain
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblStep2_StaLbl As System.Windows.Forms.Label
    ''' <summary>
    ''' Its columns are declared below: several text columns, one checkbox column and one image
    ''' column.
    ''' </summary>
    Friend WithEvents dgvStep2 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvCDummy As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCState As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCContent As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCSelect As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents dgvCRank As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents dgvCRigidity As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCMode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCIndex1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCIndex2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCIndex3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCIndex4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tlpFlow As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlFitGain As System.Windows.Forms.Panel

#Region "メンバー変数"
    '描画制御
    Private StopFlg As Boolean
    Private fOnline As Boolean

    '通信コマンド
    Private Const m_CmdFormatKindEasyMonitor As String = "EM"

    Private Const m_FitGainFileIndex As String = "FitGainData"

    '登録するファイルに含まれるデータ数
    Private Const m_BaseDateCount As Integer = 13

    ''' <summary>
    ''' Each record tag is paired with a count constant giving its number of values, except FITGAIN
    ''' DATA, which has no count here.
    ''' </summary>
    Private Const m_FitGainCondition As String = "FITGAIN COND"
    Private Const m_FitGainConditionDateCount As Integer = 8    'Wiki掲載順
    Private Const m_FitGainData As String = "FITGAIN DATA"
    Private Const m_FitGainExtractionCondition As String = "FITGAIN EXTCOND"
    Private Const m_FitGainExtractionConditionDateCount As Integer = 6      'index001, ext(条件無無), 条件指定, Sort, Limit無, Limit=0
    Private Const m_FitGainExtractionData As String = "FITGAIN EXTDATA"
    Private Const m_FitGainExtractionDataDateCount As Integer = 6       'index001, 自軸x010 Level 最大, Sort, - Hz, 0 dB, 最小

    'テキストボックスにて現在表示している値を保持するための変数
    Private txtGousei_Minimum As Integer                                '制御量の下限
    Private txtGousei_Maximum As Integer                                '制御量の上限
    Private m_txtGousei_Value As Integer                                '制御量の現在値

    'FitGain通信による情報取得により取得している最新情報を保持するための変数
    Private m_InitParaValue As List(Of inipara)                                 '初期パラメータの制御量の値
    ''' <summary>
    ''' Like the list above, it is Nothing until a new list is assigned, so reading it first raises
    ''' a NullReferenceException.
    ''' </summary>
    Private m_InitFocedChange As List(Of Integer)               '初期パラメータの制御量のフォーカスが設定されているか否かを判別する


    ''' <summary>
    ''' The field has the same name as its type; inside this class that name in an expression refers
    ''' to the field, which is Nothing until assigned.
    ''' </summary>
    Private FrmFitGainSelect As FrmFitGainSelect                                'MT-ByR40-006 FitGainの選択指定を行うフォーム
    Private FrmFitGainEnd As FrmFitGainEnd                                      'FitGain完了フォームを表示

    Private Const m_StepMax As Integer = 3
    ''' <summary>
    ''' These arrays have no declared bounds and stay Nothing until they are sized; in VB, ReDim
    ''' a(m_StepMax) gives four elements, indexes 0 to 3.
    ''' </summary>
    Private picArrow() As PictureBox            '上部矢印チェック
    Private lblFlow() As Label                  '上部の文字（現在のstepに色をつける目的）
    Private pnlStep() As Panel                  'Stepごとの処理パネル
    ''' <summary>
    ''' Five parallel arrays, one for each kind of step-4 control, each declared without bounds.
    ''' </summary>
    Private pnlStep4_index() As Panel
    Private cobStep4_Index() As ComboBox
    Private cobStep4_Ext() As ComboBox
    Private cobStep4_Sort() As ComboBox
    Private nudStep4_LimVal() As NumericUpDown
    Private cobStep4_LimCond() As ComboBox

    ''' <summary>
    ''' Fixed names for chart elements from the imported Charting namespace.
    ''' </summary>
    Private Const m_Chart As String = "ChartArea"
    Private Const m_Range As String = "Range"
    Private Const m_Point As String = "Point"
    Private Const m_Time As String = "Time"

    Private SelectDataIndex As Integer
    Private SelectRigidity As Integer
    Private SelectMode As Integer
#End Region

#Region "色"
    'MT-ByR40-003
    Private m_StatusStep As StatusStep                      '状態パターン

#End Region

    Private InitLevel As Integer
    Private InitRigidity As Integer
    Private InitMode As Integer

    'インスタンスをここ定義して、FrmFitGainSelect.Visible指定の時に把握できるようにする
    Private move_pattern As FitGainChk                          'move_patternチェック
    Private fg_result As FitGainExe                             'FitGain初期パラメータ

    ''' <summary>
    ''' Integer fields start at 0, which is also the first valid row or list index, so an unset
    ''' selection cannot be told apart from the first entry.
    ''' </summary>
    Private sel_rg_index As Integer
    Private sel_md_index As Integer

    ''' <summary>
    ''' Both flags start False until something sets them.
    ''' </summary>
    Private Step3EndFlg As Boolean
    Private Step3ExeFlg As Boolean

    Private RgUnderFlg As Boolean

    ''' <summary>
    ''' Both lists are Nothing until assigned, like the lists above.
    ''' </summary>
    Private dgvStep4_Index_Header As List(Of indexdata)
    Private fg_choice As List(Of fgdata)

End Class
End Namespace
#End Region
