' Declares part of a Windows Forms form, holding public file, font, color and print dialog fields,
' a menu item, private fields for an active flag and two processes, and an import of the shell
' function FindExecutable.
Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class Panaterm
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナによって生成されたコード "

    'Windows フォーム デザイナで必要です。

    Public ComDlgOpen As System.Windows.Forms.OpenFileDialog
    Public ComDlgSave As System.Windows.Forms.SaveFileDialog
    Public ComDlgFont As System.Windows.Forms.FontDialog
    Public ComDlgColor As System.Windows.Forms.ColorDialog
    Public ComDlgPrint As System.Windows.Forms.PrintDialog
    Public CDHelpOpen As System.Windows.Forms.OpenFileDialog
    Public CDHelpSave As System.Windows.Forms.SaveFileDialog
    Public CDHelpFont As System.Windows.Forms.FontDialog
    Public CDHelpColor As System.Windows.Forms.ColorDialog
    Public CDHelpPrint As System.Windows.Forms.PrintDialog
    ''' <summary>
    ''' WithEvents lets methods of this class handle the menu item's events through Handles clauses.
    ''' </summary>
    Friend WithEvents MnuMelbetecHelp As System.Windows.Forms.ToolStripMenuItem

#End Region

    Private FrmWelvarexActive As Boolean
    Private PVT_WelcomeProc As System.Diagnostics.Process
    Private PVT_InfoProc As System.Diagnostics.Process

    ''' <summary>
    ''' FindExecutable writes the associated program's path into lpResult, so the StringBuilder
    ''' needs enough capacity first. A return value above 32 means success.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("shell32.dll", EntryPoint:="FindExecutable")>
    Public Shared Function FindExecutable(ByVal lpFile As String, ByVal lpDirectory As String, ByVal lpResult As System.Text.StringBuilder) As Integer
    End Function
End Class
End Namespace
