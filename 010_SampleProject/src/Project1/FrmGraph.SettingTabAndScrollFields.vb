Namespace Project1
Partial Class FrmGraph
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each field is declared WithEvents, so handlers elsewhere in the class can bind to its events
    ''' through Handles clauses. Assigning a new control to one of these fields moves those bindings
    ''' to the new instance.
    ''' </summary>
    Public WithEvents ImageList1 As System.Windows.Forms.ImageList
    Public WithEvents TSPage As System.Windows.Forms.TabControl
    Public WithEvents KouMoku As System.Windows.Forms.TabPage
    Public WithEvents Jiku As System.Windows.Forms.TabPage
    Public WithEvents Cursor_setting As System.Windows.Forms.TabPage
    Public WithEvents Format As System.Windows.Forms.TabPage
    ''' <summary>
    ''' As a Windows Forms timer, TimReSize raises Tick on the form's UI thread, so a handler can
    ''' touch these controls directly; it fires only while enabled.
    ''' </summary>
    Public WithEvents TimReSize As System.Windows.Forms.Timer
    ''' <summary>
    ''' The TrackBar fields come in pairs ending in 0 and 1, and each is a separate control with its
    ''' own Value and Scroll event.
    ''' </summary>
    Public WithEvents _VScr_1 As System.Windows.Forms.TrackBar
    Public WithEvents _VScr_0 As System.Windows.Forms.TrackBar
    Public WithEvents LblBaiRitu1 As System.Windows.Forms.Label
    Public WithEvents LblIChi1 As System.Windows.Forms.Label
    Public WithEvents _HScr_1 As System.Windows.Forms.TrackBar
    Public WithEvents _HScr_0 As System.Windows.Forms.TrackBar
    Public WithEvents LblBaiRitu As System.Windows.Forms.Label
    Public WithEvents LblIChi As System.Windows.Forms.Label
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents LblDate As System.Windows.Forms.Label
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents SldSmp As System.Windows.Forms.TrackBar
    Public WithEvents LblSmpInt As System.Windows.Forms.Label
    Public WithEvents LblSmpTim As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Measuring_Select As DataGridViewEx
    Public WithEvents Trg_Setting As DataGridViewEx
    Public WithEvents Sub_Setting As DataGridViewEx
    Public WithEvents Result_Dsp As DataGridViewEx
    Public WithEvents Style_Setting As DataGridViewEx
    Public WithEvents Label9 As System.Windows.Forms.Label
    ''' <summary>
    ''' SelectedIndex stays -1 until an item is chosen, so any handler reading SelectObject must
    ''' allow for that.
    ''' </summary>
    Public WithEvents SelectObject As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Timer2 has its own interval and Enabled state, separate from TimReSize.
    ''' </summary>
    Public WithEvents Timer2 As System.Windows.Forms.Timer
End Class
End Namespace
