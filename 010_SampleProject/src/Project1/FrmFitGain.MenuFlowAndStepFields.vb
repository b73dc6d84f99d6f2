Namespace Project1
Partial Class FrmFitGain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Because the timer is declared WithEvents, any Handles clause on its Tick event binds to
    ''' whichever Timer instance is assigned to this field, and assigning Nothing detaches those
    ''' handlers.
    ''' </summary>
    Public WithEvents TimReDisp As System.Windows.Forms.Timer
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents MnuFil As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' These menu items are Private, so only code inside this class can reach them, unlike the
    ''' Public MnuFil and MainMenu1, which code outside the class can also reach.
    ''' </summary>
    Private WithEvents MnuHoZon As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MnuHoZonDat As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MnuTenSou As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MnuEepromKakiKomi As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MnuFitGainPrmSouShin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuScreen As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PicArrow0 As System.Windows.Forms.PictureBox
    Friend WithEvents lblFlow1 As System.Windows.Forms.Label
    Friend WithEvents PicArrow1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblFlow2 As System.Windows.Forms.Label
    Friend WithEvents PicArrow2 As System.Windows.Forms.PictureBox
    Friend WithEvents lblFlow3 As System.Windows.Forms.Label
    Friend WithEvents PicArrow3 As System.Windows.Forms.PictureBox
    Friend WithEvents lblFlow4 As System.Windows.Forms.Label
    Friend WithEvents PicArrow4 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Cell and selection events of this grid reach Handles clauses in this class only while this
    ''' field holds the grid instance.
    ''' </summary>
    Friend WithEvents dgvFitGainMap As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Handlers for these two buttons are raised through the WithEvents fields.
    ''' </summary>
    Friend WithEvents BtnStepBack As System.Windows.Forms.Button
    Friend WithEvents BtnStepNext As System.Windows.Forms.Button
    Friend WithEvents lblStep_Time As System.Windows.Forms.Label
    ''' <summary>
    ''' A NumericUpDown exposes its Value as a Decimal that stays within its Minimum and Maximum, so
    ''' integer or Double uses need an explicit conversion.
    ''' </summary>
    Friend WithEvents nudStep_Time As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblStep As System.Windows.Forms.Label
    Friend WithEvents pnlStep1 As System.Windows.Forms.Panel
    Friend WithEvents pnlStep2 As System.Windows.Forms.Panel
    Friend WithEvents pnlStep3 As System.Windows.Forms.Panel
    Friend WithEvents pnlStep4 As System.Windows.Forms.Panel
    Friend WithEvents btnStep1_Other As System.Windows.Forms.Button
    Friend WithEvents gbxStep1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' These check boxes report their state through Checked, a Boolean, and raise CheckedChanged on
    ''' each change.
    ''' </summary>
    Friend WithEvents cbxStep1_Over As System.Windows.Forms.CheckBox
    Friend WithEvents cbxStep1_INP As System.Windows.Forms.CheckBox
    Friend WithEvents nudStep1_Time As System.Windows.Forms.NumericUpDown
    Private WithEvents lblStep1_Time As System.Windows.Forms.Label
    Friend WithEvents nudStep1_Count As System.Windows.Forms.NumericUpDown
    Private WithEvents lblStep1_Count As System.Windows.Forms.Label
    Friend WithEvents nudStep1_INP As System.Windows.Forms.NumericUpDown
    Private WithEvents lblStep1_INP As System.Windows.Forms.Label
    Friend WithEvents pnlStep1_Info As System.Windows.Forms.Panel
    Friend WithEvents lblStep1_Info As System.Windows.Forms.Label
    Friend WithEvents lblStep1_Info_Pos As System.Windows.Forms.Label
    Friend WithEvents lblStep1_Info_Time As System.Windows.Forms.Label
    Friend WithEvents lblStep1_Info_Spe As System.Windows.Forms.Label
    Friend WithEvents lblStep1_Info_INP As System.Windows.Forms.Label
    Friend WithEvents PicStep1_Info As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' These commands are CheckBox controls rather than Buttons, so each keeps a Checked state
    ''' between clicks and can act as an on/off toggle.
    ''' </summary>
    Friend WithEvents CmdFitGain As System.Windows.Forms.CheckBox
    Friend WithEvents CmdRetry As System.Windows.Forms.CheckBox
    Friend WithEvents CmdRetryAll As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' SelectedIndex is -1 while nothing is selected, so code reading it should allow for that
    ''' value.
    ''' </summary>
    Friend WithEvents cobStep3_AxisY As System.Windows.Forms.ComboBox
    Friend WithEvents tlpChart As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblStep4_Condition As System.Windows.Forms.Label
    ''' <summary>
    ''' Like cobStep3_AxisY, this combo box reports no selection as SelectedIndex -1.
    ''' </summary>
    Friend WithEvents cobStep4_Condition As System.Windows.Forms.ComboBox
    Friend WithEvents BtnStep4_EEP As System.Windows.Forms.Button
End Class
End Namespace
