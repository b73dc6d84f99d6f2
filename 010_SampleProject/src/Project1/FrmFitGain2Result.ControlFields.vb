Namespace Project1
Partial Class FrmFitGain2Result
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every control field is declared WithEvents, so handlers can bind to it through Handles
    ''' clauses; assigning a different control to a field detaches those handlers from the old
    ''' instance and attaches them to the new one.
    ''' </summary>
    Friend WithEvents grbRecommend As System.Windows.Forms.GroupBox
    Friend WithEvents tabRecommend As System.Windows.Forms.TabControl
    Friend WithEvents tpData As System.Windows.Forms.TabPage
    Friend WithEvents dgvStep5 As System.Windows.Forms.DataGridView
    Friend WithEvents tpSetting As System.Windows.Forms.TabPage
    Friend WithEvents lblIndex As System.Windows.Forms.Label
    Friend WithEvents lblExt As System.Windows.Forms.Label
    Friend WithEvents lblSort As System.Windows.Forms.Label
    Friend WithEvents lblLimit As System.Windows.Forms.Label
    ''' <summary>
    ''' The condition controls form four numbered sets, each with an index combo, a panel, an
    ''' extension combo, a sort combo, a limit value and a limit condition combo; code that picks a
    ''' set by its number must keep the suffixes 1 to 4 matched across all six fields.
    ''' </summary>
    Friend WithEvents tlpCondition As System.Windows.Forms.TableLayoutPanel
    ''' <summary>
    ''' In each set, the limit value is a NumericUpDown and the other choices are ComboBoxes.
    ''' </summary>
    Friend WithEvents cobIndex1 As System.Windows.Forms.ComboBox
    Friend WithEvents pnlIndex1 As System.Windows.Forms.Panel
    Friend WithEvents cobExt1 As System.Windows.Forms.ComboBox
    Friend WithEvents cobSort1 As System.Windows.Forms.ComboBox
    Friend WithEvents nudLimVal1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents cobLimCond1 As System.Windows.Forms.ComboBox
    Friend WithEvents cobIndex2 As System.Windows.Forms.ComboBox
    Friend WithEvents pnlIndex2 As System.Windows.Forms.Panel
    Friend WithEvents cobExt2 As System.Windows.Forms.ComboBox
    Friend WithEvents cobSort2 As System.Windows.Forms.ComboBox
    Friend WithEvents nudLimVal2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents cobLimCond2 As System.Windows.Forms.ComboBox
    Friend WithEvents cobIndex3 As System.Windows.Forms.ComboBox
    Friend WithEvents pnlIndex3 As System.Windows.Forms.Panel
    Friend WithEvents cobExt3 As System.Windows.Forms.ComboBox
    Friend WithEvents cobSort3 As System.Windows.Forms.ComboBox
    Friend WithEvents nudLimVal3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents cobLimCond3 As System.Windows.Forms.ComboBox
    Friend WithEvents cobIndex4 As System.Windows.Forms.ComboBox
    Friend WithEvents pnlIndex4 As System.Windows.Forms.Panel
    Friend WithEvents cobExt4 As System.Windows.Forms.ComboBox
    Friend WithEvents cobSort4 As System.Windows.Forms.ComboBox
    Friend WithEvents nudLimVal4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents cobLimCond4 As System.Windows.Forms.ComboBox
    Friend WithEvents nud_Time As System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' lbl_Time is Private, unlike the other controls, so only code in this class can reach it,
    ''' while Friend fields are open to the whole assembly.
    ''' </summary>
    Private WithEvents lbl_Time As System.Windows.Forms.Label
    Friend WithEvents txtTrial As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The menu fields are Public, so code outside the assembly can also reach them, and replacing
    ''' one rewires its WithEvents handlers.
    ''' </summary>
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents MnuFil As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuYomiDashi As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuTenSou As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuEepromKakiKomi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuScreen As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Read, Send and EEP are the clickable buttons on this toolbar.
    ''' </summary>
    Friend WithEvents TBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Read As System.Windows.Forms.ToolStripButton
    Friend WithEvents Send As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents EEP As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
End Class
End Namespace
