Namespace Project1
Partial Class FrmPara
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Unlike most fields here, this one is Public, so code outside the assembly can reach it;
    ''' WithEvents lets any partial part of FrmPara attach handlers to it through a Handles clause.
    ''' </summary>
    Public WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents MenuScreen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmbTheme As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' TreeViewEx is named without a namespace, so it resolves through Project1 or an imported
    ''' namespace rather than System.Windows.Forms.
    ''' </summary>
    Friend WithEvents trvFile As TreeViewEx
    ''' <summary>
    ''' dvgData uses DataGridViewEx2 while Color_Grid uses DataGridViewEx, so code written for one
    ''' grid's members cannot assume the other grid has them.
    ''' </summary>
    Friend WithEvents dvgData As DataGridViewEx2
    Friend WithEvents cbxRangeOut As System.Windows.Forms.CheckBox
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    ''' <summary>
    ''' Color_Grid is Public, like ImageList1 and CmdUpdVal, so it is reachable from outside the
    ''' assembly; the Friend fields stay within it.
    ''' </summary>
    Public WithEvents Color_Grid As DataGridViewEx
    Friend WithEvents TBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Read As System.Windows.Forms.ToolStripButton
    Friend WithEvents Write As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Comment As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Recv As System.Windows.Forms.ToolStripButton
    Friend WithEvents Send As System.Windows.Forms.ToolStripButton
    Friend WithEvents Sends As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Print As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Despite its name, this field is a ToolStripLabel rather than a ToolStripSeparator, and so is
    ''' ToolStripSeparator2, so both behave as label items.
    ''' </summary>
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel5 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents EEP As System.Windows.Forms.ToolStripButton
    Friend WithEvents EEPs As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ScreenCap As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel9 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Parallel As System.Windows.Forms.ToolStripButton
    Friend WithEvents Primal As System.Windows.Forms.ToolStripButton
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents cbxFrontProtect As System.Windows.Forms.CheckBox
    Friend WithEvents cbxDspDecimal As System.Windows.Forms.CheckBox
    Friend WithEvents dvgCAssortment As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCNo As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' This is the only column field declared as a checkbox column; every other dvgC column here is
    ''' a text box column.
    ''' </summary>
    Friend WithEvents dvgCFrontProtect As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents dvgCName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCMin_Max As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCMin As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCKigou As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCMax As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCUnit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIndexNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCScale As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new control to one moves its Handles-clause
    ''' handlers to the new object, and assigning Nothing detaches them.
    ''' </summary>
    Friend WithEvents InputBitValue As System.Windows.Forms.ToolStripButton
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Public WithEvents CmdUpdVal As System.Windows.Forms.Button
    Friend WithEvents txbMsg As System.Windows.Forms.TextBox
    ''' <summary>
    ''' SplitContainer1 is the last control field declared here.
    ''' </summary>
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
End Class
End Namespace
