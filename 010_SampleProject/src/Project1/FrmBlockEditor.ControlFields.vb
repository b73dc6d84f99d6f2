Namespace Project1
Partial Class FrmBlockEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The toolbar, its buttons and labels are declared WithEvents, so any method with a Handles
    ''' clause naming one of these fields is attached when the field is assigned and detached when
    ''' it is replaced or set to Nothing; renaming a field means updating those Handles clauses too.
    ''' </summary>
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents Read As System.Windows.Forms.ToolStripButton
    Friend WithEvents Write As System.Windows.Forms.ToolStripButton
    Friend WithEvents Recv As System.Windows.Forms.ToolStripButton
    Friend WithEvents Print As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ScreenCap As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    ''' <summary>
    ''' ImageList1 is Public, while the toolbar items around it are Friend, so code outside this
    ''' assembly can reach it.
    ''' </summary>
    Public WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Comment As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel5 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel6 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Send As System.Windows.Forms.ToolStripButton
    Friend WithEvents EEP As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handler can touch the grids and
    ''' menus directly, but a slow handler stalls the form.
    ''' </summary>
    Friend WithEvents TimReDisp As System.Windows.Forms.Timer
    ''' <summary>
    ''' The menu strip and its items are Public, unlike most other controls here, which are Friend;
    ''' changing that narrows who can reach them.
    ''' </summary>
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents MnuFil As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuPrmHoZonOya As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuPrmHoZon As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuPrmYomiDashiOya As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuPrmYomiDashi As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuTenSou As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuPrmZyuShin As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuPrmSoushin As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuEepromKakikomi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuScreen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuHensyu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuHensyuComment As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' This second timer has its own interval and Tick, separate from TimReDisp; starting or
    ''' stopping one leaves the other running as it was.
    ''' </summary>
    Friend WithEvents TimDispMessage As System.Windows.Forms.Timer
    Public WithEvents MnuInSatu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuPrmKiTeiChi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents PnlBlockEditor As System.Windows.Forms.Panel
    Friend WithEvents TabBlock As System.Windows.Forms.TabControl
    Friend WithEvents TabPBlockEdit As System.Windows.Forms.TabPage
    Friend WithEvents TabPProgEdit As System.Windows.Forms.TabPage
    Friend WithEvents TabPBlockPara As System.Windows.Forms.TabPage
    Friend WithEvents TabPCustom As System.Windows.Forms.TabPage
    ''' <summary>
    ''' These two grids are Private, so only this class can use them, unlike the Friend grids below.
    ''' </summary>
    Private WithEvents dgvProgEdit As System.Windows.Forms.DataGridView
    Private WithEvents dgvBlockEdit As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' These grids are typed as DataGridViewEx2 rather than a plain DataGridView.
    ''' </summary>
    Friend WithEvents dgvData_task As DataGridViewEx2
    Friend WithEvents dvgData As DataGridViewEx2
    ''' <summary>
    ''' The dvgC fields keep each text column reachable by name, so code can use a field instead of
    ''' a column index.
    ''' </summary>
    Friend WithEvents dvgCMain As DataGridViewTextBoxColumn
    Friend WithEvents dvgCSub As DataGridViewTextBoxColumn
    Friend WithEvents dvgCAssortment As DataGridViewTextBoxColumn
    Friend WithEvents dvgCNo As DataGridViewTextBoxColumn
    Friend WithEvents dvgCName As DataGridViewTextBoxColumn
    Friend WithEvents dvgCMin_Max As DataGridViewTextBoxColumn
    Friend WithEvents dvgCMin As DataGridViewTextBoxColumn
    Friend WithEvents dvgCMax As DataGridViewTextBoxColumn
    Friend WithEvents dvgCValue As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
End Namespace
