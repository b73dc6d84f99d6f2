Namespace Project1
Partial Friend Class FrmPop
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナ生成コード "

    ''' <summary>
    ''' Sixteen NumericUpDown fields follow, eight with the _TxtPVal_ prefix and eight with
    ''' _TxtPVal32_, suffixed 0 through 7. They are declared out of suffix order, so code that needs
    ''' a position should go by the suffix and not by declaration order.
    ''' </summary>
    Friend WithEvents _TxtPVal_0 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _TxtPVal_3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _TxtPVal_2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _TxtPVal_1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _TxtPVal_4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _TxtPVal32_0 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _TxtPVal_7 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _TxtPVal_6 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _TxtPVal_5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _TxtPVal32_7 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _TxtPVal32_6 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _TxtPVal32_5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _TxtPVal32_4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _TxtPVal32_3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _TxtPVal32_2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents _TxtPVal32_1 As System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread and only while Enabled is True.
    ''' </summary>
    Friend WithEvents TimTxtPValLeave As System.Windows.Forms.Timer
    Friend WithEvents TimTxtPVal32Leave As System.Windows.Forms.Timer
    ''' <summary>
    ''' A ToolBarButton raises no click of its own. The owning ToolBar raises ButtonClick, and a
    ''' handler can tell buttons apart by the event argument's Button property.
    ''' </summary>
    Friend WithEvents Sep5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep8 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep10 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep12 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep13 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep14 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep15 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep16 As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' These Public fields sit in a Friend class, so they are still reachable only within this
    ''' assembly.
    ''' </summary>
    Public WithEvents Toolbar1 As System.Windows.Forms.ToolBar
    Public WithEvents Read As System.Windows.Forms.ToolBarButton
    Public WithEvents Save As System.Windows.Forms.ToolBarButton
    Public WithEvents Sep3 As System.Windows.Forms.ToolBarButton
    Public WithEvents Cmnt As System.Windows.Forms.ToolBarButton
    Public WithEvents Recv As System.Windows.Forms.ToolBarButton
    Public WithEvents Send As System.Windows.Forms.ToolBarButton
    Public WithEvents Prnt As System.Windows.Forms.ToolBarButton
    Public WithEvents tbExit As System.Windows.Forms.ToolBarButton
    Public WithEvents EEP As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' An ImageList can supply toolbar button pictures by index, so reordering its images can
    ''' change which picture a button shows.
    ''' </summary>
    Public WithEvents ImageList1 As System.Windows.Forms.ImageList
    ''' <summary>
    ''' TabStrip1 is a TabControl despite its name, and TabPage1 is a TabPage.
    ''' </summary>
    Public WithEvents TabStrip1 As System.Windows.Forms.TabControl
    Public WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ScreenCap As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' Unlike the toolbar buttons, this ToolStripMenuItem raises its own Click event.
    ''' </summary>
    Friend WithEvents MenuScreen As System.Windows.Forms.ToolStripMenuItem
#End Region
End Class
End Namespace
