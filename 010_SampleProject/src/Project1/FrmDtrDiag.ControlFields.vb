Namespace Project1
Partial Class FrmDtrDiag
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ImageList1 is Public, as are dgv_DiagMon_Torque and TimPolling, so code outside the assembly
    ''' can reach it. Most controls here are Friend, and the NumericUpDownEx2 fields are Private.
    ''' WithEvents lets the form's handlers attach to these fields through Handles clauses, and
    ''' assigning a new instance to a field moves those handlers to it.
    ''' </summary>
    Public WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents MenuScreen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Recv As System.Windows.Forms.ToolStripButton
    Friend WithEvents Send As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Both toolbar separators are declared as ToolStripLabel rather than ToolStripSeparator, so
    ''' any code using them must treat them as labels.
    ''' </summary>
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents EEP As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ScreenCap As System.Windows.Forms.ToolStripButton
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    ''' <summary>
    ''' The slider controls are grouped by the two-digit suffix 00 to 04. Each group has a name
    ''' label, a PicSlider panel, a unit label, and max and min limit labels, each paired with a
    ''' NumericUpDownEx2. Code that walks the groups must keep the suffixes matched.
    ''' </summary>
    Friend WithEvents Pnl_Diagnosis1 As System.Windows.Forms.Panel
    Friend WithEvents lblSliderName00 As System.Windows.Forms.Label
    Friend WithEvents PicSlider00 As Panel
    Friend WithEvents lblSliderUnit00 As System.Windows.Forms.Label
    Friend WithEvents lblLimitMax00 As System.Windows.Forms.Label
    ''' <summary>
    ''' Each limit spinner is Private, so only this form reads or writes the limit values, and its
    ''' WithEvents handlers run inside the form.
    ''' </summary>
    Private WithEvents nudLimitMax00 As NumericUpDownEx2
    Friend WithEvents lblLimitMin00 As System.Windows.Forms.Label
    Private WithEvents nudLimitMin00 As NumericUpDownEx2
    Friend WithEvents lblSliderName01 As System.Windows.Forms.Label
    Friend WithEvents PicSlider01 As System.Windows.Forms.Panel
    Friend WithEvents lblSliderUnit01 As System.Windows.Forms.Label
    Friend WithEvents lblLimitMax01 As System.Windows.Forms.Label
    Private WithEvents nudLimitMax01 As NumericUpDownEx2
    Friend WithEvents lblLimitMin01 As System.Windows.Forms.Label
    Private WithEvents nudLimitMin01 As NumericUpDownEx2
    Friend WithEvents lblSliderName02 As System.Windows.Forms.Label
    Friend WithEvents PicSlider02 As Panel
    Friend WithEvents lblSliderUnit02 As System.Windows.Forms.Label
    Friend WithEvents lblLimitMax02 As System.Windows.Forms.Label
    Private WithEvents nudLimitMax02 As NumericUpDownEx2
    Friend WithEvents lblLimitMin02 As System.Windows.Forms.Label
    Private WithEvents nudLimitMin02 As NumericUpDownEx2
    Friend WithEvents lblSliderName03 As System.Windows.Forms.Label
    Friend WithEvents PicSlider03 As System.Windows.Forms.Panel
    Friend WithEvents lblSliderUnit03 As System.Windows.Forms.Label
    Friend WithEvents lblLimitMax03 As System.Windows.Forms.Label
    Private WithEvents nudLimitMax03 As NumericUpDownEx2
    Friend WithEvents lblLimitMin03 As System.Windows.Forms.Label
    Private WithEvents nudLimitMin03 As NumericUpDownEx2
    Friend WithEvents lblSliderName04 As System.Windows.Forms.Label
    Friend WithEvents PicSlider04 As Panel
    Friend WithEvents lblLimitMax04 As System.Windows.Forms.Label
    Friend WithEvents lblSliderUnit04 As System.Windows.Forms.Label
    Private WithEvents nudLimitMax04 As NumericUpDownEx2
    Friend WithEvents lblLimitMin04 As System.Windows.Forms.Label
    Private WithEvents nudLimitMin04 As NumericUpDownEx2
    ''' <summary>
    ''' Declared Public WithEvents, so code beyond this form can read and replace the torque monitor
    ''' grid.
    ''' </summary>
    Public WithEvents dgv_DiagMon_Torque As DataGridViewEx
    Friend WithEvents grbInertia As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Sits beside grbInertia as the velocity input. Like the other spinners, it is Private to the
    ''' form.
    ''' </summary>
    Private WithEvents nudVelocity As NumericUpDownEx2
    Friend WithEvents lblVelocity As System.Windows.Forms.Label
    Friend WithEvents grbTorque As System.Windows.Forms.GroupBox
    Private WithEvents nudDecisionTime As NumericUpDownEx2
    Friend WithEvents lblDecisionTime As System.Windows.Forms.Label
    ''' <summary>
    ''' Public, so code outside the form can start or stop polling. Its Tick events reach a Handles
    ''' clause on this field.
    ''' </summary>
    Public WithEvents TimPolling As System.Windows.Forms.Timer
    Private WithEvents nudTorqueTime As NumericUpDownEx2
    Friend WithEvents lblTorqueTime As System.Windows.Forms.Label
    ''' <summary>
    ''' The slider layout panels are declared out of numeric order. That order has no effect,
    ''' because each is reached by name.
    ''' </summary>
    Friend WithEvents tblSlider01 As TableLayoutPanel
    Friend WithEvents tblSlider02 As TableLayoutPanel
    Friend WithEvents tblSlider04 As TableLayoutPanel
    Friend WithEvents tblSlider03 As TableLayoutPanel
    Friend WithEvents tblSlider00 As TableLayoutPanel
    Friend WithEvents grbSetting As GroupBox
    ''' <summary>
    ''' The enable and disable choices are kept as two separate fields, so code must check both to
    ''' read the setting.
    ''' </summary>
    Friend WithEvents rbtnDisable As RadioButton
    Friend WithEvents rbtnEnable As RadioButton
    ''' <summary>
    ''' Current-value labels exist only for groups 00, 03 and 04. Code that indexes by suffix must
    ''' not expect labels for groups 01 or 02.
    ''' </summary>
    Friend WithEvents lblNowValueTxt00 As Label
    Friend WithEvents lblNowValueTxt04 As Label
    Friend WithEvents lblNowValueTxt03 As Label
End Class
End Namespace
