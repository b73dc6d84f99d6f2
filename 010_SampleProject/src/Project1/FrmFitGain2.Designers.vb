' Declares, as one part of a Windows Forms form class, the private control fields for its numbered
' step areas, footer layout, step-number label and menu items. The fields are only declared here;
' each stays Nothing until other code of the class creates and assigns it, so handlers that read
' one must run after that.
Namespace Project1
    Partial Class FrmFitGain2
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' WithEvents lets methods of the class bind to these controls with Handles clauses;
        ''' assigning a new control to a field moves those handlers onto it and off the old one.
        ''' </summary>
        Private WithEvents lblStep2_TrqMess_Unit As Label
        Private WithEvents lblStep3_Outou As Label
        Private WithEvents lblStep3_OutouMess As Label
        Private WithEvents lblStep3_RigidityMess As Label
        Private WithEvents gbxStep3_Measure As GroupBox
        Private WithEvents lblStepNo As Label
        Private WithEvents tlpFooter As TableLayoutPanel
        Private WithEvents pnlStep4 As Panel
        Private WithEvents gbxStep1_Solution As GroupBox
        Private WithEvents lblStep2_PosMin As Label
        Private WithEvents lblStep2_PosMax As Label
        Private WithEvents lblStep3_PosMin As Label
        Private WithEvents lblStep3_PosMax As Label
        Private WithEvents lblStep3_Motor As Label
        Private WithEvents lblStep3_PosNow As Label
        Private WithEvents rbStep4_Outside As RadioButton
        Private WithEvents rbStep4_Inside As RadioButton
        Private WithEvents gbxStep4_AreaSetting As GroupBox
        Private WithEvents gbxStep4_Measure As GroupBox
        Private WithEvents dgvStep4_Index As DataGridView
        Private WithEvents lblStep4_PosMax As Label
        Private WithEvents lblStep4_PosNo As Label
        Private WithEvents lblStep4_Motor As Label
        Private WithEvents lblStep4_PosMin As Label
        Private WithEvents gbxStep5_Recommend As GroupBox
        Private WithEvents dgvStep5_Index As DataGridView
        Private WithEvents lblStep4_EndRigidity As Label
        Private WithEvents lblStep2_Min As Label
        Private WithEvents lblStep3_Min As Label
        Private WithEvents lblStep3_Max As Label
        Private WithEvents lblStep4_Min As Label
        Private WithEvents lblStep4_Max As Label
        ''' <summary>
        ''' The menu items are WithEvents too, so their events can be bound through Handles rather
        ''' than AddHandler.
        ''' </summary>
        Private WithEvents MnuTenSou As ToolStripMenuItem
        Private WithEvents MnuFitGainPrmSouShin As ToolStripMenuItem
        Private WithEvents MnuEepromKakiKomi As ToolStripMenuItem
    End Class
End Namespace
