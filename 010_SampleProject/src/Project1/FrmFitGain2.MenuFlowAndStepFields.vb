Namespace Project1
Partial Class FrmFitGain2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds references to the controls of a form whose fields are grouped by numbered step
    ''' prefixes: a menu strip, a flow row of labels and arrow pictures, back and next buttons, step
    ''' panels, group boxes, a tab control and two timers. Every field is declared WithEvents, so
    ''' handlers elsewhere in the class can bind to these controls with Handles clauses. Assigning a
    ''' new instance to one of these fields moves those handlers to the new control. Nothing here
    ''' creates, sizes or places a control.
    ''' </summary>
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Private WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Private WithEvents MnuFil As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MnuHoZon As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MnuHoZonDat As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuScreen As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Five arrow pictures, numbered 0 to 4, are declared alternating with four flow labels,
    ''' numbered 1 to 4. PicArrow0 has no label with the same number, so the row has one more arrow
    ''' than label.
    ''' </summary>
    Private WithEvents PicArrow0 As System.Windows.Forms.PictureBox
    Private WithEvents lblFlow1 As System.Windows.Forms.Label
    Private WithEvents PicArrow1 As System.Windows.Forms.PictureBox
    Private WithEvents lblFlow2 As System.Windows.Forms.Label
    Private WithEvents PicArrow2 As System.Windows.Forms.PictureBox
    Private WithEvents lblFlow3 As System.Windows.Forms.Label
    Private WithEvents PicArrow3 As System.Windows.Forms.PictureBox
    Private WithEvents lblFlow4 As System.Windows.Forms.Label
    Private WithEvents PicArrow4 As System.Windows.Forms.PictureBox
    Private WithEvents BtnStepBack As System.Windows.Forms.Button
    Private WithEvents BtnStepNext As System.Windows.Forms.Button
    Private WithEvents lblStep As System.Windows.Forms.Label
    Private WithEvents pnlStep1 As System.Windows.Forms.Panel
    Private WithEvents pnlStep2 As System.Windows.Forms.Panel
    Private WithEvents pnlStep3 As System.Windows.Forms.Panel
    Private WithEvents gbxStep1_Index As System.Windows.Forms.GroupBox
    Private WithEvents chkStep3_Start As System.Windows.Forms.CheckBox
    Private WithEvents btnStep5_Stop As System.Windows.Forms.Button
    Private WithEvents tabStep5_Data As System.Windows.Forms.TabControl
    Private WithEvents tpStep5_Data_Cond As System.Windows.Forms.TabPage
    Private WithEvents tpStep5_Data_Setting As System.Windows.Forms.TabPage
    Private WithEvents lblStep5_Index As System.Windows.Forms.Label
    Private WithEvents lblStep5_Ext As System.Windows.Forms.Label
    Private WithEvents lblStep5_Sort As System.Windows.Forms.Label
    Private WithEvents lblStep5_Limit As System.Windows.Forms.Label
    Private WithEvents tlpStep5_Condition As System.Windows.Forms.TableLayoutPanel
    ''' <summary>
    ''' The four index panels are declared in the order 4, 3, 1, 2. Field order does not set their
    ''' cells in the table layout.
    ''' </summary>
    Private WithEvents pnlStep5_Index4 As System.Windows.Forms.Panel
    Private WithEvents pnlStep5_Index3 As System.Windows.Forms.Panel
    Private WithEvents pnlStep5_Index1 As System.Windows.Forms.Panel
    Private WithEvents pnlStep5_Index2 As System.Windows.Forms.Panel
    Private WithEvents tlpFlow As System.Windows.Forms.TableLayoutPanel
    Private WithEvents pnlFitGain As System.Windows.Forms.Panel
    Private WithEvents btnStep2_On As System.Windows.Forms.Button
    Private WithEvents lblStep2_Motor As System.Windows.Forms.Label
    Private WithEvents lblStep2_PosNow As System.Windows.Forms.Label
    Private WithEvents chkStep2_JogCcw As System.Windows.Forms.CheckBox
    Private WithEvents chkStep2_JogCw As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread, so their handlers can update these
    ''' controls without marshalling.
    ''' </summary>
    Private WithEvents SelretiaTimer1 As System.Windows.Forms.Timer
    Private WithEvents SelretiaTimer2 As System.Windows.Forms.Timer
    Private WithEvents chkStep2_Start As System.Windows.Forms.CheckBox
    Private WithEvents btnStep5_Save As System.Windows.Forms.Button
    Private WithEvents gbxStep1_Search As System.Windows.Forms.GroupBox
    Private WithEvents gbxStep1_Mach As System.Windows.Forms.GroupBox
    Private WithEvents gbxStep1_Mode As System.Windows.Forms.GroupBox
    Private WithEvents gbxStep2_Measure As System.Windows.Forms.GroupBox
    Private WithEvents lblStep2_AccMess As System.Windows.Forms.Label
    Private WithEvents lblStep2_Acc As System.Windows.Forms.Label
    Private WithEvents lblStep2_TrqMess As System.Windows.Forms.Label
    Private WithEvents lblStep2_Trq As System.Windows.Forms.Label
    Private WithEvents gbxStep2_AreaSetting As System.Windows.Forms.GroupBox
    Private WithEvents btnStep2_Stop As System.Windows.Forms.Button
End Class
End Namespace
