Namespace Project1
Partial Friend Class FrmPop
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		MdiParent = Panaterm
		Panaterm.Show()
		TxtPVal(0) = _TxtPVal_0
		TxtPVal(1) = _TxtPVal_1
		TxtPVal(2) = _TxtPVal_2
		TxtPVal(3) = _TxtPVal_3
		TxtPVal(4) = _TxtPVal_4
		TxtPVal(5) = _TxtPVal_5
		TxtPVal(6) = _TxtPVal_6
		TxtPVal(7) = _TxtPVal_7
		TxtPVal32(0) = _TxtPVal32_0
		TxtPVal32(1) = _TxtPVal32_1
		TxtPVal32(2) = _TxtPVal32_2
		TxtPVal32(3) = _TxtPVal32_3
		TxtPVal32(4) = _TxtPVal32_4
		TxtPVal32(5) = _TxtPVal32_5
		TxtPVal32(6) = _TxtPVal32_6
		TxtPVal32(7) = _TxtPVal32_7
	End Sub

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Public TxtPVal(7) As System.Windows.Forms.NumericUpDown
	Public TxtPVal32(7) As System.Windows.Forms.NumericUpDown
	Public WithEvents TimSldRefresh As System.Windows.Forms.Timer
	Public WithEvents VScrPrm32 As System.Windows.Forms.VScrollBar
	Public WithEvents CmdUpdVal32 As System.Windows.Forms.Button
	Public WithEvents _msg32_0 As System.Windows.Forms.Label
	Public WithEvents _msg32_1 As System.Windows.Forms.Label
	Public WithEvents _msg32_2 As System.Windows.Forms.Label
	Public WithEvents _msg32_3 As System.Windows.Forms.Label
	Public WithEvents Picture2 As System.Windows.Forms.Panel
	Public WithEvents _LblPMin32_0 As System.Windows.Forms.Label
	Public WithEvents _LblPMin32_1 As System.Windows.Forms.Label
	Public WithEvents _LblPMin32_2 As System.Windows.Forms.Label
	Public WithEvents _LblPMin32_3 As System.Windows.Forms.Label
	Public WithEvents _LblPMin32_4 As System.Windows.Forms.Label
	Public WithEvents _LblPMin32_5 As System.Windows.Forms.Label
	Public WithEvents _LblPMin32_6 As System.Windows.Forms.Label
	Public WithEvents _LblPMin32_7 As System.Windows.Forms.Label
	Public WithEvents _LblPKara32_0 As System.Windows.Forms.Label
	Public WithEvents _LblPNo32_0 As System.Windows.Forms.Label
	Public WithEvents _LblPName32_0 As System.Windows.Forms.Label
	Public WithEvents _LblPMax32_0 As System.Windows.Forms.Label
	Public WithEvents _LblPKara32_1 As System.Windows.Forms.Label
	Public WithEvents _LblPMax32_1 As System.Windows.Forms.Label
	Public WithEvents _LblPName32_1 As System.Windows.Forms.Label
	Public WithEvents _LblPNo32_1 As System.Windows.Forms.Label
	Public WithEvents _LblPKara32_2 As System.Windows.Forms.Label
	Public WithEvents _LblPMax32_2 As System.Windows.Forms.Label
	Public WithEvents _LblPName32_2 As System.Windows.Forms.Label
	Public WithEvents _LblPNo32_2 As System.Windows.Forms.Label
	Public WithEvents _LblPKara32_3 As System.Windows.Forms.Label
	Public WithEvents _LblPMax32_3 As System.Windows.Forms.Label
	Public WithEvents _LblPName32_3 As System.Windows.Forms.Label
	Public WithEvents _LblPNo32_3 As System.Windows.Forms.Label
	Public WithEvents _LblPKara32_4 As System.Windows.Forms.Label
	Public WithEvents _LblPMax32_4 As System.Windows.Forms.Label
	Public WithEvents _LblPName32_4 As System.Windows.Forms.Label
	Public WithEvents _LblPNo32_4 As System.Windows.Forms.Label
	Public WithEvents _LblPKara32_5 As System.Windows.Forms.Label
	Public WithEvents _LblPMax32_5 As System.Windows.Forms.Label
	Public WithEvents _LblPName32_5 As System.Windows.Forms.Label
	Public WithEvents _LblPNo32_5 As System.Windows.Forms.Label
	Public WithEvents _LblPKara32_6 As System.Windows.Forms.Label
	Public WithEvents _LblPMax32_6 As System.Windows.Forms.Label
	Public WithEvents _LblPName32_6 As System.Windows.Forms.Label
	Public WithEvents _LblPNo32_6 As System.Windows.Forms.Label
	Public WithEvents _LblPKara32_7 As System.Windows.Forms.Label
	Public WithEvents _LblPMax32_7 As System.Windows.Forms.Label
	Public WithEvents _LblPName32_7 As System.Windows.Forms.Label
	Public WithEvents _LblPNo32_7 As System.Windows.Forms.Label
	Public WithEvents FraPCtl32 As System.Windows.Forms.Panel
	Public WithEvents _LblPTitle_7 As System.Windows.Forms.Label
	Public WithEvents _LblPTitle_6 As System.Windows.Forms.Label
	Public WithEvents _LblPTitle_5 As System.Windows.Forms.Label
	Public WithEvents _LblPTitle_4 As System.Windows.Forms.Label
	Public WithEvents _LblMsgWrite_2 As System.Windows.Forms.Label
	Public WithEvents _FraPage_2 As System.Windows.Forms.Panel
	Public WithEvents TimMsgParaNotSend As System.Windows.Forms.Timer
	Public WithEvents TimDispDataSource As System.Windows.Forms.Timer
	Public WithEvents TimReShow As System.Windows.Forms.Timer
	Public WithEvents TimShowValidAfterBoot As System.Windows.Forms.Timer
	Public WithEvents TimLockOff As System.Windows.Forms.Timer
	Public WithEvents _LblPNo_7 As System.Windows.Forms.Label
	Public WithEvents _LblPName_7 As System.Windows.Forms.Label
	Public WithEvents _LblPMin_7 As System.Windows.Forms.Label
	Public WithEvents _LblPMax_7 As System.Windows.Forms.Label
	Public WithEvents _LblPKara_7 As System.Windows.Forms.Label
	Public WithEvents _LblPNo_6 As System.Windows.Forms.Label
	Public WithEvents _LblPName_6 As System.Windows.Forms.Label
	Public WithEvents _LblPMin_6 As System.Windows.Forms.Label
	Public WithEvents _LblPMax_6 As System.Windows.Forms.Label
	Public WithEvents _LblPKara_6 As System.Windows.Forms.Label
	Public WithEvents _LblPNo_5 As System.Windows.Forms.Label
	Public WithEvents _LblPName_5 As System.Windows.Forms.Label
	Public WithEvents _LblPMin_5 As System.Windows.Forms.Label
	Public WithEvents _LblPMax_5 As System.Windows.Forms.Label
	Public WithEvents _LblPKara_5 As System.Windows.Forms.Label
	Public WithEvents _LblPNo_4 As System.Windows.Forms.Label
	Public WithEvents _LblPName_4 As System.Windows.Forms.Label
	Public WithEvents _LblPMin_4 As System.Windows.Forms.Label
	Public WithEvents _LblPMax_4 As System.Windows.Forms.Label
	Public WithEvents _LblPKara_4 As System.Windows.Forms.Label
	Public WithEvents _LblPNo_3 As System.Windows.Forms.Label
	Public WithEvents _LblPName_3 As System.Windows.Forms.Label
	Public WithEvents _LblPMin_3 As System.Windows.Forms.Label
	Public WithEvents _LblPMax_3 As System.Windows.Forms.Label
	Public WithEvents _LblPKara_3 As System.Windows.Forms.Label
	Public WithEvents _LblPNo_2 As System.Windows.Forms.Label
	Public WithEvents _LblPName_2 As System.Windows.Forms.Label
	Public WithEvents _LblPMin_2 As System.Windows.Forms.Label
	Public WithEvents _LblPMax_2 As System.Windows.Forms.Label
	Public WithEvents _LblPKara_2 As System.Windows.Forms.Label
#End Region
End Class
End Namespace
