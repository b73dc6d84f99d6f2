Namespace Project1
	Partial Class FrmPop
		Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナーで生成されたコード "
		''' <summary>
		''' Declared Public WithEvents so that other parts of this partial class can attach handlers
		''' with Handles clauses, and code outside the form can read or replace these controls.
		''' Assigning a new control to a WithEvents field moves those handlers from the old instance
		''' to the new one.
		''' </summary>
		Public WithEvents Label4 As System.Windows.Forms.Label
		Public WithEvents Label3 As System.Windows.Forms.Label
		Public WithEvents Label2 As System.Windows.Forms.Label
		Public WithEvents Label1 As System.Windows.Forms.Label
		''' <summary>
		''' These individual controls are declared separately from the array fields, so whether they
		''' are registered in an array depends on code outside these declarations.
		''' </summary>
		Public WithEvents _LblNo_1 As System.Windows.Forms.Label
		Public WithEvents _FraPage_0 As System.Windows.Forms.Panel
		''' <summary>
		''' Each Compatibility.VB6 array type groups several controls under one field and gives each
		''' control an integer index. One handler can then serve every member and ask the array for
		''' the sender's index to tell which control raised the event.
		''' </summary>
		Public WithEvents CmbAcc As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
		Public WithEvents CmbBlk As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
		Public WithEvents CmbDec As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
		Public WithEvents CmbMod As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
		Public WithEvents CmbVel As Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray
		''' <summary>
		''' FraPage and the label arrays below follow the same rule: a member is reachable by index
		''' only after it has been registered in the array.
		''' </summary>
		Public WithEvents FraPage As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
		Public WithEvents Label5 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
		Public WithEvents LblMsgStep As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
		Public WithEvents LblMsgWrite As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
		Public WithEvents LblNo As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
		Public WithEvents LblPKara As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
		Public WithEvents LblPKara32 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
		Public WithEvents LblPMax As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
		Public WithEvents LblPMax32 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
		Public WithEvents LblPMin As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
		Public WithEvents LblPMin32 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
		Public WithEvents LblPName As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
		Public WithEvents LblPName32 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
		Public WithEvents LblPNo As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
		Public WithEvents LblPNo32 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
		Public WithEvents LblPTitle As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
		Public WithEvents LblSNo As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
		''' <summary>
		''' Menu items can be grouped the same way, so a single Click handler on MnuSeTtei can cover
		''' every indexed item and branch on the index.
		''' </summary>
		Public WithEvents MnuSeTtei As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
		Public WithEvents TxtPos As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
		''' <summary>
		''' These lowercase names are used as declared, and the label arrays follow the same
		''' indexing rules as the other LabelArray fields.
		''' </summary>
		Public WithEvents msg As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
		Public WithEvents msg16 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
		Public WithEvents msg32 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
		''' <summary>
		''' From here on, each menu item is a plain field, so it needs its own handler rather than
		''' sharing one through an index.
		''' </summary>
		Public WithEvents MnuPrmHoZon As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents MnuPrmHoZonOya As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents MnuPrmYomiDashi As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents MnuPrmYomiDashiOya As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents MnuPrmKiTeiChi As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents MnuPrmZyuShin As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents MnuPrmSouShin As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents MnuEepromKakiKomi As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents MnuTenSou As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents MnuInSatu As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents _MnuSeTtei_0 As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents _MnuSeTtei_1 As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents _MnuSeTtei_2 As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents _MnuSeTtei_3 As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents MnuSeTteiOya As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents MnuTojiru As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents MnuSyuuRyou As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents MnuFil As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents MnuHenSyuComment As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents MnuHenSyu As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents bit_value As System.Windows.Forms.ToolStripMenuItem
		Public WithEvents MnuInput As System.Windows.Forms.ToolStripMenuItem
		''' <summary>
		''' The menu items declared above appear on this MenuStrip only after they are added to its
		''' item collections, and these declarations alone do not do that.
		''' </summary>
		Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
#End Region
	End Class
End Namespace
