Namespace Project1
Partial Friend Class FrmPara
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナーで必要です。"
    Public WithEvents MnuSysPrmSouShin As System.Windows.Forms.ToolStripMenuItem
#End Region

    Public WithEvents MnuEepromKakiKomi As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuSysEepromKakiKomi As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuTenSou As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuInSatu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuFil As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuHenSyuComment As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuHenSyu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuInputBitValue As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuInput As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
End Class
End Namespace
