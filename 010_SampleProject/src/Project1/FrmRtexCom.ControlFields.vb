Namespace Project1
Partial Class FrmRtexCom
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each field is declared WithEvents, so any Handles clause in this class that names it is
    ''' bound to whatever instance the field currently holds. Assigning a new instance detaches the
    ''' handlers from the old one and attaches them to the new one. While a field is Nothing, none
    ''' of its handlers run.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents TBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Read As System.Windows.Forms.ToolStripButton
    Friend WithEvents Write As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Comment As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Recv As System.Windows.Forms.ToolStripButton
    Friend WithEvents Send As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents EEP As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel9 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Mesure As System.Windows.Forms.ToolStripButton
    Friend WithEvents Off As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' ImageList1 is Public, unlike most fields around it, so code outside the assembly that has a
    ''' reference to the form can read or replace it. Replacing it moves the WithEvents bindings to
    ''' the new list.
    ''' </summary>
    Public WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents TabRTEX As System.Windows.Forms.TabControl
    Friend WithEvents tpSetting As System.Windows.Forms.TabPage
    Friend WithEvents tpCycle As System.Windows.Forms.TabPage
    Friend WithEvents pnlCycle As System.Windows.Forms.Panel
    Friend WithEvents grbCycleInfo As System.Windows.Forms.GroupBox
    Friend WithEvents lblCycleTitle_1 As System.Windows.Forms.Label
    Friend WithEvents pnlBasic As System.Windows.Forms.Panel
    ''' <summary>
    ''' The cycle controls are grouped by the suffixes _1, _2 and _3. Each group has a
    ''' TableLayoutPanel plus title and data labels, and groups _1 and _2 also declare a unit label.
    ''' Keep the suffixes matched when adding or renaming controls so related controls stay
    ''' recognisable as one group.
    ''' </summary>
    Friend WithEvents tlpCycleSet_1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblCycleInfo As System.Windows.Forms.Label
    Friend WithEvents lblCycleUnit_1 As System.Windows.Forms.Label
    Friend WithEvents lblCycleData_1 As System.Windows.Forms.Label
    Friend WithEvents tlpCycleSet_3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblCycleData_3 As System.Windows.Forms.Label
    Friend WithEvents lblCycleTitle_3 As System.Windows.Forms.Label
    Friend WithEvents tlpCycleSet_2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblCycleUnit_2 As System.Windows.Forms.Label
    Friend WithEvents lblCycleData_2 As System.Windows.Forms.Label
    Friend WithEvents lblCycleTitle_2 As System.Windows.Forms.Label
    Friend WithEvents chbCycleAutoStop As System.Windows.Forms.CheckBox
    Friend WithEvents picCycleMon As System.Windows.Forms.Panel
    ''' <summary>
    ''' TimPolling, TimReDraw and TimMsg are Windows Forms timers, so their Tick events run on the
    ''' UI thread one at a time. A slow Tick handler delays the other timers and user input.
    ''' </summary>
    Friend WithEvents TimPolling As System.Windows.Forms.Timer
    ''' <summary>
    ''' MainMenu1 and the menu items down to MnuHenSyuComment are Public. The items declared after
    ''' that are Friend, so they are reachable only within the assembly.
    ''' </summary>
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip

    Public WithEvents MnuFil As System.Windows.Forms.ToolStripMenuItem

    Public WithEvents MnuHoZonOya As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuPrmHoZon As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuYomiDashiOya As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuPrmYomiDashi As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuTenSou As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuSokuTei As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuHenSyu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuHenSyuComment As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuPrmZyuShin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuPrmSouShin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEepromKakiKomi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimReDraw As System.Windows.Forms.Timer
    Friend WithEvents TimMsg As System.Windows.Forms.Timer
    Friend WithEvents lblCycleData_Now As System.Windows.Forms.Label
    Friend WithEvents lblComRate As System.Windows.Forms.Label
    Friend WithEvents cmbComRate As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' CmdUpdVal is Public, so outside code can call its PerformClick. That raises Click through
    ''' the same Handles-bound handlers a user click would.
    ''' </summary>
    Public WithEvents CmdUpdVal As System.Windows.Forms.Button
    Friend WithEvents MnuPrmKiTeiChi As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
