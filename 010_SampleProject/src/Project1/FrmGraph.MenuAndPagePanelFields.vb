Namespace Project1
Partial Class FrmGraph
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each control is a Public WithEvents field, so any procedure in this class whose Handles
    ''' clause names the field is wired to it automatically. Assigning a new instance to the field
    ''' moves those handlers to the new control, and assigning Nothing detaches them.
    ''' </summary>
    Public WithEvents _LblCsrName_1 As System.Windows.Forms.Label
    Public WithEvents _LblCsrName_0 As System.Windows.Forms.Label
    ''' <summary>
    ''' These Panel fields are separate variables rather than an array, so code that walks over them
    ''' must name each one.
    ''' </summary>
    Public WithEvents _PicPage_3 As System.Windows.Forms.Panel
    Public WithEvents CmdAuto As System.Windows.Forms.Button
    Public WithEvents CmdGenTen As System.Windows.Forms.Button
    Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Public WithEvents _PicPage_2 As System.Windows.Forms.Panel
    Public WithEvents _PicPage_5 As System.Windows.Forms.Panel
    Public WithEvents _PicPage_1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Windows Forms timers raise Tick on the form's UI thread, so their handlers may update these
    ''' controls without marshalling calls.
    ''' </summary>
    Public WithEvents TimReDraw As System.Windows.Forms.Timer
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents ImgSenHoSo As System.Windows.Forms.PictureBox
    Public WithEvents ImgSenFuTo As System.Windows.Forms.PictureBox
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents CmdObsCol As System.Windows.Forms.Button
    Public WithEvents CmdRefCol As System.Windows.Forms.Button
    ''' <summary>
    ''' A ToolStripMenuItem appears only after it is added to a parent item's DropDownItems or to
    ''' MainMenu1's Items collection.
    ''' </summary>
    Public WithEvents MnuObsCol As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuRefCol As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuKeKKaHoZon As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuZyouKenHoZon As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuKeKKaPrmHoZon As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuHoZon As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuKeKKaYomiDashi As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuZyouKenYomiDashi As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuKeKKaPrmYomiDashi As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuYomiDashi As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents SanSyouTenSou As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuSokuTei As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents g_print As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuFil As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuHenSyuComment As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuHenSyu As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' MainMenu1 is shown only once it is added to the form's Controls collection.
    ''' </summary>
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
End Class
End Namespace
