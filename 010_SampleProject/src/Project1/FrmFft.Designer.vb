Namespace Project1
Partial Class FrmFft
    Inherits System.Windows.Forms.Form

    Public WithEvents HScrCsr As System.Windows.Forms.HScrollBar
    Public WithEvents LblLblCurPos As System.Windows.Forms.Label
    Public WithEvents LblLblFrq As System.Windows.Forms.Label
    Public WithEvents LblLblGin As System.Windows.Forms.Label
    Public WithEvents LblLblPas As System.Windows.Forms.Label
    Public WithEvents LblFrq As System.Windows.Forms.Label
    Public WithEvents LblPas As System.Windows.Forms.Label
    Public WithEvents LblGin As System.Windows.Forms.Label
    Public WithEvents FramCsr As System.Windows.Forms.GroupBox
    Public WithEvents LblFce As System.Windows.Forms.Label
    Public WithEvents _Lbl1_0 As System.Windows.Forms.Label
    Public WithEvents LblBaiRitu As System.Windows.Forms.Label
    Public WithEvents LblIChi As System.Windows.Forms.Label
    Public WithEvents LblBaiRitu1 As System.Windows.Forms.Label
    Public WithEvents LblIChi1 As System.Windows.Forms.Label
    Public WithEvents LblOff As System.Windows.Forms.Label
    Public WithEvents LblAmp As System.Windows.Forms.Label
    Public WithEvents LblSmp As System.Windows.Forms.Label
    Public WithEvents LblBui As System.Windows.Forms.Label
    Public WithEvents _Lbl1_6 As System.Windows.Forms.Label
    Public WithEvents _Lbl1_5 As System.Windows.Forms.Label
    Public WithEvents _Lbl1_4 As System.Windows.Forms.Label
    Public WithEvents _Lbl1_3 As System.Windows.Forms.Label
    Public WithEvents LblKsy As System.Windows.Forms.Label
    Public WithEvents _Lbl1_2 As System.Windows.Forms.Label

    Public WithEvents MnuHoZonDat As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuHoZonCnd As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuHoZonPrm As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuHoZon As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuYomiKomiDat As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuYomiKomiCnd As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuYomiKomiPrm As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuYomiKomi As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuTenSouSanSyou As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuSokuTei As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuInSatu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _MnuFil_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuHenSyuComment As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuHenSyu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuCov As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuDspRef As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuSyoShiki As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
End Class
End Namespace
