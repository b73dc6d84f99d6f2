Namespace Project1
Partial Class FrmMonitor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each control field is declared WithEvents, so any handler bound to it with a Handles clause
    ''' follows the field: assigning a different instance moves those handlers to the new control,
    ''' and assigning Nothing detaches them.
    ''' </summary>
    Friend WithEvents TLPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TLPanelDown As System.Windows.Forms.TableLayoutPanel
    ''' <summary>
    ''' This grid and the five other dvg fields are typed as Project1.DataGridViewEx rather than the
    ''' stock DataGridView, so any instance assigned to them must be that type or derive from it.
    ''' </summary>
    Friend WithEvents dvgPinData As Project1.DataGridViewEx
    Friend WithEvents TLPanelDownRight As System.Windows.Forms.TableLayoutPanel
    ''' <summary>
    ''' Picture1 is the only Public field here, while every other control is Friend, so only
    ''' Picture1 can be reached from outside the assembly.
    ''' </summary>
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Friend WithEvents scbPicture1 As System.Windows.Forms.HScrollBar
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents dvgExpDataDO As Project1.DataGridViewEx
    Friend WithEvents dvgInpDataAI As Project1.DataGridViewEx
    Friend WithEvents dvgInpDataDI As Project1.DataGridViewEx
    Friend WithEvents lblHedAmp As System.Windows.Forms.Label
    Friend WithEvents dvgVoltageEtc As Project1.DataGridViewEx
    Friend WithEvents dvgVoltageDO As Project1.DataGridViewEx
    Friend WithEvents dvgVoltagePI As Project1.DataGridViewEx
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents dvgMotor As Project1.DataGridViewEx
    Friend WithEvents TcmdForward As System.Windows.Forms.ToolStripButton
    Friend WithEvents TlblSpace5 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TlblSpace6 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TcmdPlay As System.Windows.Forms.ToolStripButton
    Friend WithEvents dtpTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents TcmdStop As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TlblSpace1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TcmbSpeed As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents TlblSpace2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TcmdStart As System.Windows.Forms.ToolStripButton
    Friend WithEvents TlblSpace3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TcmdRewsind As System.Windows.Forms.ToolStripButton
    Friend WithEvents TlblSpace4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TlblSpace7 As System.Windows.Forms.ToolStripLabel
    ''' <summary>
    ''' These five are Windows Forms timers, whose Tick events are raised on the UI thread through
    ''' the message loop, so their handlers can touch these controls directly, but a slow handler
    ''' freezes the form and delays the other timers' ticks.
    ''' </summary>
    Friend WithEvents tmrPinSet As System.Windows.Forms.Timer
    Friend WithEvents tmrGetDate As System.Windows.Forms.Timer
    Friend WithEvents tmrPlaySet As System.Windows.Forms.Timer
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
    Friend WithEvents tmrCloseCheck As System.Windows.Forms.Timer
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents TcmdPlayDummy1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TcmdPlayDummy2 As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' A TabPage field does not fix which TabControl owns it; that is set when the page is added to
    ''' a control's TabPages collection.
    ''' </summary>
    Friend WithEvents tcInpData As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents tcExpData As System.Windows.Forms.TabControl
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' The order of these declarations has no effect on layout or z-order, which come from the
    ''' order controls are added to their parents.
    ''' </summary>
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
End Class
End Namespace
