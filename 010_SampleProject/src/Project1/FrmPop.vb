#Region "Option"
Option Strict Off
Option Explicit On

#End Region

Imports System.Windows.Forms
Imports System.Drawing.Printing

Namespace Project1
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class FrmPop
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "
#Disable Warning BC42105 ' 関数は、すべてのコード パスに値を返すわけではない
#Disable Warning BC42105 ' 関数は、すべてのコード パスに値を返すわけではない
#Disable Warning BC42105 ' 関数は、すべてのコード パスに値を返すわけではない
#Disable Warning BC42105 ' 関数は、すべてのコード パスに値を返すわけではない
#Disable Warning BC42105 ' 関数は、すべてのコード パスに値を返すわけではない
#Disable Warning BC42105 ' 関数は、すべてのコード パスに値を返すわけではない
#Disable Warning BC42105 ' 関数は、すべてのコード パスに値を返すわけではない
#Disable Warning BC42106 ' プロパティは、すべてのコード パスに値を返すわけではない
#Disable Warning BC42106 ' プロパティは、すべてのコード パスに値を返すわけではない
#Disable Warning BC42106 ' プロパティは、すべてのコード パスに値を返すわけではない
#Disable Warning BC42106 ' プロパティは、すべてのコード パスに値を返すわけではない
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' These dialogs are not WithEvents, so code uses the result of ShowDialog rather than dialog
    ''' events.
    ''' </summary>
    Public printDialog1Print As System.Windows.Forms.PrintDialog
    Public fopenDialog1Open As System.Windows.Forms.OpenFileDialog
    Public fopenDialog1Save As System.Windows.Forms.SaveFileDialog
    Public fopenDialog1Font As System.Windows.Forms.FontDialog
    Public fopenDialog1Color As System.Windows.Forms.ColorDialog
    Public fopenDialog1Print As System.Windows.Forms.PrintDialog
#Enable Warning BC42105 ' 関数は、すべてのコード パスに値を返すわけではない
#Enable Warning BC42105 ' 関数は、すべてのコード パスに値を返すわけではない
#Enable Warning BC42105 ' 関数は、すべてのコード パスに値を返すわけではない
#Enable Warning BC42105 ' 関数は、すべてのコード パスに値を返すわけではない
#Enable Warning BC42105 ' 関数は、すべてのコード パスに値を返すわけではない
#Enable Warning BC42105 ' 関数は、すべてのコード パスに値を返すわけではない
#Enable Warning BC42105 ' 関数は、すべてのコード パスに値を返すわけではない
#Enable Warning BC42106 ' プロパティは、すべてのコード パスに値を返すわけではない
#Enable Warning BC42106 ' プロパティは、すべてのコード パスに値を返すわけではない
#Enable Warning BC42106 ' プロパティは、すべてのコード パスに値を返すわけではない
#Enable Warning BC42106 ' プロパティは、すべてのコード パスに値を返すわけではない
#End Region

#Region "内部変数"
    Private FrmPopActive As Boolean '終了処理中(アンロードされている)
    ''' <summary>
    ''' Starts False when the form is created.
    ''' </summary>
    Private ComError As Boolean 'システム通信用エラーフラグ
    ''' <summary>
    ''' Starts at 0.
    ''' </summary>
    Private PVT_HexBitValue As Integer   'Bit Hex Value

    ''' <summary>
    ''' These start as Nothing. Calling a String method on one before it is assigned throws
    ''' NullReferenceException.
    ''' </summary>
    Private PVT_PrevPages As String
    Private PVT_PrevPages32 As String
    Private PVT_PrevPagesStep As String
    ''' <summary>
    ''' These start at 0, which is also the first valid row index. No value marks "not yet indexed".
    ''' </summary>
    Private LastIndexedPrm32 As Short
    Private LastIndexedPrm As Short
    Private LastIndexedStp As Short

    ''' <summary>
    ''' Column codes for the step table, held in LastFocusedStpColumn, so each code must stay
    ''' distinct. Zero is StpColumnMod, which is also the value LastFocusedStpColumn has before
    ''' anything assigns it.
    ''' </summary>
    Const StpColumnMod As Short = 0
    Const StpColumnPos As Short = 1
    Const StpColumnVel As Short = 2
    Const StpColumnAcc As Short = 3
    Const StpColumnDec As Short = 4
    Const StpColumnBlk As Short = 5
    Const StpColumnCmt As Short = 6
    Private LastFocusedStpColumn As Short

#End Region

End Class
End Namespace
