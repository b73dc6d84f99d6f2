Namespace Project1
Partial Class FrmFitGain2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every field here is declared WithEvents, so the form can attach handlers to it with Handles
    ''' clauses. Assigning a new control to such a field detaches those handlers from the old
    ''' instance and attaches them to the new one.
    ''' </summary>
    Private WithEvents lblFlow5 As Label
    Private WithEvents PicArrow5 As PictureBox
    Private WithEvents lblStep1_Search As Label
    Private WithEvents lblStep1_Mode As Label
    Private WithEvents lblStep1_Mach As Label

    ''' <summary>
    ''' These fields are only declarations. Each one stays Nothing until it is assigned, and its
    ''' Handles-based handlers do nothing until then.
    ''' </summary>
    Private WithEvents lblStep2_Rotary As Label
    Private WithEvents lblStep2_Move As Label
    Private WithEvents lblStep2_AccTime As Label
    Private WithEvents lblStep2_Velocity As Label
    Private WithEvents tlpStep2_Result As TableLayoutPanel
    Private WithEvents tlpStep2_Measure As TableLayoutPanel
    Private WithEvents lblStep4_Rotary_Unit As Label
    Private WithEvents lblStep4_Rotary As Label
    Private WithEvents lblStep4_Move As Label
    Private WithEvents tlpStep4_Setting As TableLayoutPanel
    Private WithEvents lblStep4_Wait_Unit As Label
    Private WithEvents lblStep4_Velocity_Unit As Label
    Private WithEvents lblStep4_AccTime_Unit As Label
    Private WithEvents lblStep3_FirTime_Unit As Label
    Private WithEvents lblStep3_FirTime As Label
    Private WithEvents lblStep4_AccTime As Label
    Private WithEvents lblStep4_Velocity As Label
    Private WithEvents lblStep4_Wait As Label
    Private WithEvents lblStep2_Count As Label
    Private WithEvents tlpStep3_Count As TableLayoutPanel
    Private WithEvents lblStep3_Count_Unit As Label
    Private WithEvents lblStep3_Count As Label
    Private WithEvents tlpStep4_Count As TableLayoutPanel
    Private WithEvents lblStep4_Count_Unit As Label
    Private WithEvents lblStep4_Count As Label
    Private WithEvents tlpStep5_Main As TableLayoutPanel
    Private WithEvents lblStep2_AccTime_Unit As Label
    Private WithEvents lblStep2_Velocity_Unit As Label
    Private WithEvents btnStep5_Option As Button
    Private WithEvents lblStep1_INP_Message As Label
    Private WithEvents pnlStep5 As Panel
    Private WithEvents lblStep5_Data_Setting As Label
    Private WithEvents lblStep2_Area_txt As Label
    Private WithEvents lblStep2_Measure_txt As Label
    ''' <summary>
    ''' dgvStep5, dgvStep5_Manual and dgvStep5_Legend are three separate grids. A handler that names
    ''' one field receives only that grid's events.
    ''' </summary>
    Private WithEvents dgvStep5 As DataGridView
    Private WithEvents lblStep5_Data_Cond As Label
    Private WithEvents pnlStep5_Trial As Panel
    Private WithEvents lblStep5_Trial As Label
    Private WithEvents btnStep2_Reset As Button
    Private WithEvents btnStep3_Reset As Button
    Private WithEvents btnStep4_Reset As Button
    Private WithEvents lblStep4_Status As Label
    ''' <summary>
    ''' A ProgressBar accepts Value only between its Minimum and Maximum, which default to 0 and
    ''' 100. Setting Value outside that range throws ArgumentOutOfRangeException.
    ''' </summary>
    Private WithEvents pgbStep4_Status As ProgressBar
    Private WithEvents tpStep5_Data_Manual As TabPage
    Private WithEvents btnStep5_Send As Button

    Private WithEvents dgvStep5_Manual As DataGridView
    Private WithEvents dgvStep5_Legend As DataGridView
    Private WithEvents lblStep5_Data_Manual As Label
    Private WithEvents lblStep4_VibHz_Title As Label
    Private WithEvents lblStep4_VibHz_Unit As Label
    Private WithEvents lblStep4_VibHz_Value As Label


    ''' <summary>
    ''' This field holds a grid column rather than a control. A Handles clause on it can still catch
    ''' the column's own events, such as Disposed.
    ''' </summary>
    Private WithEvents dgvCResponse As DataGridViewTextBoxColumn
    Private WithEvents tlpStep5_Count As TableLayoutPanel
    Private WithEvents lblStep5_Count As Label
    Private WithEvents lblStep5_Count_Unit As Label
    ''' <summary>
    ''' Unlike the Private fields above, this Friend field and the three OFF buttons below can be
    ''' reached by other code in the same assembly. WithEvents still binds their handlers to
    ''' whatever instance each field holds.
    ''' </summary>
    Friend WithEvents TimReDisp As Timer
    Friend WithEvents btnStep2_OFF As Button
    Friend WithEvents btnStep3_OFF As Button
    Friend WithEvents btnStep4_OFF As Button
End Class
End Namespace
