' Declares the controls of a Windows Forms window as fields of the Panaterm partial class: a
' progress bar, a timer, menu items, separators, labels, picture boxes, a tool strip with buttons
' and a drop-down, and a help provider. Each field is declared WithEvents, so any part of this
' partial class can attach handlers to it with a Handles clause instead of calling AddHandler. No
' field is assigned here, so each one stays Nothing until the class assigns it.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Resources

Namespace Project1
Partial Friend Class Panaterm
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Public members of a Friend class can still be reached only from code that can see the class,
	''' so Public here widens access no further than the assembly.
	''' </summary>
	Public WithEvents PBar As ProgressBar
	''' <summary>
	''' A Windows Forms Timer raises Tick on the thread that owns the form, so its handlers can
	''' update labels and pictures directly without Invoke.
	''' </summary>
	Friend WithEvents ComHeartBeat As System.Windows.Forms.Timer
	''' <summary>
	''' The order of these declarations does not set the order of the menu items. The order of the
	''' collection that the items are added to sets it, so the numbers in their names need not match
	''' their screen positions.
	''' </summary>
	Public WithEvents _MnuHyouji_10 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _MnuHyouji_11 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _MnuHyouji_12 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MnuTool_Oya As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MnuTool_1 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MnuTool_2 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MnuTool_3 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MnuTool_4 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MnuTool_5 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MnuTool_6 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MnuTool_7 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MnuTool_8 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MnuTool_9 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MnuTool_0 As System.Windows.Forms.ToolStripMenuItem
	''' <summary>
	''' Separators are held as fields like the menu items, so the class can show or hide a separator
	''' together with the items next to it.
	''' </summary>
	Friend WithEvents MnuSepa_0 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents MnuSepa_1 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents MnuSepa_2 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents MnuSepa_3 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents MnuSepa_4 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents MnuSepa_5 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents MnuSepa_6 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents MnuSepa_7 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents MnuSepa_8 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents MnuSepa_9 As System.Windows.Forms.ToolStripSeparator
	Public WithEvents lblComStatus As System.Windows.Forms.Label
	Public WithEvents lblMesText As System.Windows.Forms.Label
	''' <summary>
	''' Two picture boxes sit side by side as fields, so the class can show one and hide the other
	''' to reflect a state.
	''' </summary>
	Friend WithEvents PicComConnect As System.Windows.Forms.PictureBox
	Friend WithEvents PicComDisconnect As System.Windows.Forms.PictureBox
	Friend WithEvents _MnuSeTtei_4 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents _MnuCulture_0 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents _MnuCulture_1 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents _MnuCulture_2 As System.Windows.Forms.ToolStripMenuItem
	''' <summary>
	''' A ToolStrip holds its buttons, separators and drop-down in its own Items collection. Each
	''' button raises its own Click, apart from any menu item with a similar role.
	''' </summary>
	Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
	Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
	Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
	Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
	Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
	Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
	Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
	Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
	''' <summary>
	''' A ToolStripDropDownButton opens a list of the ToolStripMenuItems in its DropDownItems when
	''' clicked. Each of those items raises its own Click.
	''' </summary>
	Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
	Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
	Public WithEvents MnuPanaHelp As System.Windows.Forms.ToolStripMenuItem
	''' <summary>
	''' A HelpProvider attaches help strings, keywords or files to individual controls through its
	''' Set methods and shows them when the user presses F1 on that control.
	''' </summary>
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
	Public WithEvents MnuDspWelcome As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MnuSepa_A As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents _MnuCulture_3 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _MnuHyouji_15 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _MnuHyouji_13 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _MnuHyouji_14 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
	Public WithEvents _MnuHyouji_16 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
