Namespace Project1
Partial Class FrmMonitor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These column fields are declared WithEvents, so any handler in the partial class with a
    ''' Handles clause naming one of them attaches when the field is assigned. Reassigning a field
    ''' moves those handlers to the new object. Declaring a column field does not add it to any
    ''' grid; the shared suffixes are only a naming pattern.
    ''' </summary>
    Friend WithEvents dvgCMStem As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCMValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCMUnit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCICountPI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIValuePI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIUnitPI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCOCountETC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCOValueETC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCOUnitETC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCOCountDO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCOValueDO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCOUnitDO As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' This field is Public rather than Friend, so code outside the assembly can read or replace
    ''' the track bar. A TrackBar keeps its Value within its Minimum and Maximum.
    ''' </summary>
    Public WithEvents ScrTime As System.Windows.Forms.TrackBar
    ''' <summary>
    ''' Typed as DataGridViewEx rather than the stock grid, so members of that type are reachable
    ''' through this field without a cast.
    ''' </summary>
    Friend WithEvents dvgInpDataLI As DataGridViewEx
    Friend WithEvents CmdMode As System.Windows.Forms.Button
    Friend WithEvents dvgExpDataLO As DataGridViewEx
    Friend WithEvents TcmdMode As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents CmdWarningClear As System.Windows.Forms.Button
    Friend WithEvents CmdMultiRotationClear As System.Windows.Forms.Button
    ''' <summary>
    ''' CmdReset is a CheckBox despite the Cmd prefix the buttons use, so it keeps a checked state
    ''' between clicks and raises CheckedChanged as well as Click.
    ''' </summary>
    Friend WithEvents CmdReset As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' A HelpProvider shows help only for controls given settings through its Set methods;
    ''' declaring it attaches nothing.
    ''' </summary>
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents TcmdInfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents TlblSpace8 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents dvgCIPinNameDI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIPinNoDI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIPinSignDI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIConnectorDI As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' This is the only check-box column here; its cells hold a checked value rather than text, and
    ''' a user's tick is committed to the cell value only when the edit is committed or ends.
    ''' </summary>
    Friend WithEvents dvgCOChkDO As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents dvgCOPinNameDO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCOPinNoDO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCOPinSignDO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCOConnectorDO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIPinNameAI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIPinNoAI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIPinSignAI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIValueAI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIUnitAI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIPinNameLI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIPinNoLI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIPinSignLI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIPinNameLO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIPinNoLO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIPinSignLO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TlblSpace9 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TcmdScreen As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' MainMenu1 and the two help items below are Public, unlike the other menu items, so outside
    ''' code can reach them while MnuOperate and its items stay within the assembly.
    ''' </summary>
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents MnuHelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuMoniHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuOperate As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Declaring these items does not nest them; a ToolStripMenuItem appears under MnuOperate only
    ''' once added to that item's DropDownItems.
    ''' </summary>
    Friend WithEvents MnuStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuRewsind As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuPlay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuForward As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuStop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CmdZphaseShift As System.Windows.Forms.Button
    ''' <summary>
    ''' A tab page is shown only after it is added to a TabControl's TabPages collection.
    ''' </summary>
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
End Class
End Namespace
