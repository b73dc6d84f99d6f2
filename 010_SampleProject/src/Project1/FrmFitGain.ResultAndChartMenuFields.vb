Namespace Project1
Partial Class FrmFitGain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declares the controls for the form's fourth step (a tabbed grid view and four rows of
    ''' condition controls), two chart context menus and the second step's statistic labels. Each
    ''' field is Friend WithEvents, so code in the form's other partial files can attach handlers
    ''' with Handles clauses. Assigning a new control to a field moves those handlers onto it.
    ''' </summary>
    Friend WithEvents BtnStep4_Send As Button
    Friend WithEvents BtnStep4_Save As Button
    Friend WithEvents Tabstrip2 As TabControl
    Friend WithEvents TabPage5 As TabPage
    Friend WithEvents dgvStep4 As DataGridView
    Friend WithEvents TabPage6 As TabPage
    Friend WithEvents lblStep4_Index As Label
    Friend WithEvents lblStep4_Ext As Label
    Friend WithEvents lblStep4_Sort As Label
    Friend WithEvents lblStep4_Limit As Label
    ''' <summary>
    ''' Rows 1 to 4 each pair a panel with index, extraction, sort and limit-condition combo boxes
    ''' plus a limit-value NumericUpDown. The order of these field declarations has no effect on
    ''' layout or tab order.
    ''' </summary>
    Friend WithEvents tlpStep4_Condition As TableLayoutPanel
    Friend WithEvents PnlStep4_Index4 As Panel
    Friend WithEvents cobStep4_Ext4 As ComboBox
    Friend WithEvents cobStep4_LimCond4 As ComboBox
    Friend WithEvents cobStep4_Sort4 As ComboBox
    Friend WithEvents nudStep4_LimVal4 As NumericUpDown
    Friend WithEvents cobStep4_Index4 As ComboBox
    Friend WithEvents cobStep4_Index3 As ComboBox
    Friend WithEvents PnlStep4_Index3 As Panel
    Friend WithEvents cobStep4_LimCond3 As ComboBox
    Friend WithEvents nudStep4_LimVal3 As NumericUpDown
    Friend WithEvents cobStep4_Ext3 As ComboBox
    Friend WithEvents cobStep4_Sort3 As ComboBox
    Friend WithEvents cobStep4_Index2 As ComboBox
    Friend WithEvents PnlStep4_Index1 As Panel
    Friend WithEvents cobStep4_Ext1 As ComboBox
    Friend WithEvents cobStep4_LimCond1 As ComboBox
    Friend WithEvents cobStep4_Sort1 As ComboBox
    Friend WithEvents nudStep4_LimVal1 As NumericUpDown
    Friend WithEvents cobStep4_Index1 As ComboBox
    Friend WithEvents PnlStep4_Index2 As Panel
    Friend WithEvents cobStep4_Ext2 As ComboBox
    Friend WithEvents cobStep4_LimCond2 As ComboBox
    Friend WithEvents cobStep4_Sort2 As ComboBox
    Friend WithEvents nudStep4_LimVal2 As NumericUpDown
    ''' <summary>
    ''' The Md and Rg prefixes group each context menu with the two items declared after it.
    ''' </summary>
    Friend WithEvents CmsMdChart As ContextMenuStrip
    Friend WithEvents CmnMdUnZoom As ToolStripMenuItem
    Friend WithEvents CmnMdUnAllZoom As ToolStripMenuItem
    Friend WithEvents CmsRgChart As ContextMenuStrip
    Friend WithEvents CmnRgUnZoom As ToolStripMenuItem
    Friend WithEvents CmnRgUnAllZoom As ToolStripMenuItem
    ''' <summary>
    ''' Each of the Min, Avg and Max labels has a matching Lbl-suffixed field declared below.
    ''' </summary>
    Friend WithEvents lblStep2_Min As Label
    Friend WithEvents lblStep2_Avg As Label
    Friend WithEvents lblStep2_Max As Label
    Friend WithEvents lblStep2_Sta As Label
    Friend WithEvents lblStep2_MinLbl As Label
    Friend WithEvents lblStep2_AvgLbl As Label
    Friend WithEvents lblStep2_MaxLbl As Label
End Class
End Namespace
